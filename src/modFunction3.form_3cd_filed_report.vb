' Builds an Excel report of the tax-audit assessees for one assessment year, split by whether
' their audit report is on record. Each MIS row marked for tax audit and holding a PAN is first
' looked up in the Others_Efiling table. If it is not settled there, it is looked up in the
' Efiling table. The result is a status of 1, 2 or 3, and that status picks one of three hidden
' grids. The grids are added to frmmain.MsfgInter before the scan and copied into worksheets 1 to
' 3 of an Excel template afterwards. Every query runs on ConCommonMIS, and each table name is
' built from characters of the year string.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports System.ServiceModel
Imports Scripting

Partial Module modFunction3
    ''' <summary>
    ''' An empty or blank report_asst_year falls back to AssYear. When is_auto_show_report is True,
    ''' a popup follows the shown workbook and nothing is said when no rows are found. When it is
    ''' False, a message is shown only when no rows are found.
    ''' </summary>
    Public Sub form_3cd_filed_report(Optional ByVal report_asst_year As String = "", Optional ByVal is_auto_show_report As Boolean = False)
        On Error GoTo errHandler
        Dim microapprove As String, movename As String, PanNo As String
        Dim r As Integer, c As Integer
        Dim gridarr(,) As String = Nothing
        Dim Extra_fromat As String, fpath As String, fpath1 As String, fpath2 As String, fpath3 As String, ITR As String
        Dim objEfolder As FileSystemObject = New FileSystemObject()
        Dim SelectGridIndex As String, Mobile_No As String
        Dim grid2 As AxwingridCAERPV1.Axwingrid, fp As AxwingridCAERPV1.Axwingrid, grid1 As AxwingridCAERPV1.Axwingrid
        Dim already_filed As Byte
        Dim RS_ITR As Recordset, RS_Mis As Recordset, RS_CA_Form As Recordset
        Dim ca As String, ReturnType As String, microform As String, microformCA As String, microformITR As String
        Dim RefNorAck As Byte
        Dim conn As ADODB.Connection
        Dim indexLoad As Integer
        Dim itrTime As String, htmlPath As String
        Dim xlapp As Object = Nothing
        Dim sheet1 As Object
        Dim xlbk As Object = Nothing
        Dim cmdCA As ADODB.Command, cmdITR As ADODB.Command

        conn = New ADODB.Connection
        RS_Mis = New ADODB.Recordset
        RS_CA_Form = New ADODB.Recordset
        RS_ITR = New ADODB.Recordset
        conn = ConCommonMIS

        ''---------------------------------------'''
        indexLoad = frmmain.MsfgInter.UBound + 1
        ' The first new grid (fp, four columns) collects status 3 cases, where neither table has a
        ' matching form; it goes to worksheet 1.
        frmmain.MsfgInter.Load(indexLoad)
        frmmain.MsfgInter(indexLoad).Name = getArrayGridname(frmmain.MsfgInter(indexLoad).Name, indexLoad)
        fp = frmmain.MsfgInter(indexLoad)
        ' Starting at zero rows lets each AddItem append a row that Rows - 1 then addresses, and
        ' lets the later Rows > 0 tests tell whether a grid received anything.
        fp.Rows = 0
        fp.Cols = 4

        ' Collects the grid indexes as a comma list for UnloadInterGrids; if UBound was 4
        ' beforehand, the three grids get 5, 6 and 7 and the list ends as "5,6,7".
        SelectGridIndex = CStr(indexLoad)

        indexLoad = frmmain.MsfgInter.UBound + 1
        ' The second grid (grid1, eight columns) collects status 2 cases, where a form row exists
        ' but has no WorkListApprove text; it goes to worksheet 2.
        frmmain.MsfgInter.Load(indexLoad)
        frmmain.MsfgInter(indexLoad).Name = getArrayGridname(frmmain.MsfgInter(indexLoad).Name, indexLoad)
        grid1 = frmmain.MsfgInter(indexLoad)
        grid1.Rows = 0
        grid1.Cols = 8

        SelectGridIndex = SelectGridIndex & "," & indexLoad

        indexLoad = frmmain.MsfgInter.UBound + 1
        ' The third grid (grid2, seven columns) collects status 1 cases, which are approved or
        ' found in Efiling; it goes to worksheet 3.
        frmmain.MsfgInter.Load(indexLoad)
        frmmain.MsfgInter(indexLoad).Name = getArrayGridname(frmmain.MsfgInter(indexLoad).Name, indexLoad)
        grid2 = frmmain.MsfgInter(indexLoad)
        grid2.Rows = 0
        grid2.Cols = 7

        SelectGridIndex = SelectGridIndex & "," & indexLoad
        ''---------------------------------------'''

        Mobile_No = ""
        If Trim(report_asst_year) = "" Then
            report_asst_year = AssYear
        End If

        ' The table name takes characters 4 and 9 of the year, so a value shaped like 2021-2022
        ' gives MIS12.
        microform = "Select * from MIS" & Mid(report_asst_year, 4, 1) & Mid(report_asst_year, 9, 1) & " where [Tax_Audit] = 'Yes'"
        RS_Mis.Open(microform, ConCommonMIS, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockReadOnly)

        ' EOF and BOF both False means the recordset has at least one row.
        If RS_Mis.EOF = False And RS_Mis.BOF = False Then
            RS_Mis.MoveFirst()
            Do While RS_Mis.EOF = False
                ' Every per-row value is cleared here, because fields that are null in this row
                ' are skipped below and would otherwise carry over from the previous assessee.
                already_filed = 0
                movename = ""
                PanNo = ""
                fpath = ""
                Extra_fromat = ""
                ITR = ""
                itrTime = ""
                ReturnType = ""
                ca = ""
                microapprove = ""
                fpath1 = ""
                fpath2 = ""
                fpath3 = ""
                RefNorAck = 0
                Mobile_No = ""

                If IsDBNull(RS_Mis.Fields("PAN").Value) = False Then
                    PanNo = RS_Mis.Fields("PAN").Value
                    If Trim(PanNo) <> "" Then
                        ' Here characters 3-4 and everything from character 8 are used, so
                        ' 2021-2022 gives Others_Efiling2122.
                        microformCA = "Select * from Others_Efiling" & Mid(report_asst_year, 3, 2) & Mid(report_asst_year, 8) & " where [AssesseePAN] = ? and ([FormName]='FORM3CB' or [FormName]='FORM3CA')"
                        ' The recordset object is reused for every assessee, and ADO raises an
                        ' error when Open is called on a recordset that is already open.
                        If RS_CA_Form.State = 1 Then
                            RS_CA_Form.Close()
                        End If
                        cmdCA = New ADODB.Command
                        cmdCA.ActiveConnection = ConCommonMIS
                        cmdCA.CommandText = microformCA
                        ' This lookup strips all spaces from the PAN, while the Efiling lookup
                        ' below only trims it.
                        cmdCA.Parameters.Append(cmdCA.CreateParameter("AssesseePAN", DataTypeEnum.adVarWChar, ParameterDirectionEnum.adParamInput, 50, Replace(Trim(PanNo), " ", "")))
                        RS_CA_Form.Open(cmdCA, , CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockReadOnly)
                        ' Only the first matching row is read. Non-empty WorkListApprove text
                        ' gives status 1; a null or blank value gives status 2.
                        If RS_CA_Form.EOF = False And RS_CA_Form.BOF = False Then
                            If IsDBNull(RS_CA_Form.Fields("WorkListApprove").Value) = False Then
                                microapprove = RS_CA_Form.Fields("WorkListApprove").Value
                                If Trim(microapprove) <> "" Then
                                    already_filed = 1
                                Else
                                    already_filed = 2
                                End If
                            Else
                                already_filed = 2
                            End If
                            ' RefNorAck 1 marks RS_CA_Form as the source of the form name, time,
                            ' return type and CA for this row.
                            RefNorAck = 1
                        End If
                        ' Efiling is searched only when no approved form was found, so a status 2
                        ' case can still be promoted to 1.
                        If already_filed <> 1 Then
                            microformITR = "Select * from Efiling" & Mid(report_asst_year, 3, 2) & Mid(report_asst_year, 8) & " where [PAN] = ? and ([ITR]='FORM 3CB' or [ITR]='FORM 3CA' or [ITR]='Form 3CA-3CD' or [ITR]='Form 3CB-3CD')"
                            If RS_ITR.State = 1 Then
                                RS_ITR.Close()
                            End If
                            cmdITR = New ADODB.Command
                            cmdITR.ActiveConnection = ConCommonMIS
                            cmdITR.CommandText = microformITR
                            cmdITR.Parameters.Append(cmdITR.CreateParameter("PAN", DataTypeEnum.adVarWChar, ParameterDirectionEnum.adParamInput, 50, Trim(PanNo)))
                            RS_ITR.Open(cmdITR, , CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockReadOnly)
                            ' Any matching Efiling row sets status 1 and switches the detail
                            ' source to RS_ITR (RefNorAck 2). It uses "-" in place of an approval
                            ' value.
                            If RS_ITR.EOF = False And RS_ITR.BOF = False Then
                                already_filed = 1
                                RefNorAck = 2
                                microapprove = "-"
                            Else
                                ' No Efiling match keeps status 2 when a form row was found, and
                                ' turns the untouched 0 into 3 when none was.
                                If already_filed <> 2 Then
                                    already_filed = 3
                                End If
                            End If
                        End If

                        ' Within this branch the steps above have left the status at 1, 2 or 3.
                        If already_filed = 1 Or already_filed = 2 Or already_filed = 3 Then
                            movename = RS_Mis.Fields("Name").Value
                            If already_filed = 1 Or already_filed = 2 Then
                                If RefNorAck = 1 Then
                                    If IsDBNull(RS_CA_Form.Fields("FormName").Value) = False Then
                                        ITR = RS_CA_Form.Fields("FormName").Value
                                    End If
                                    If IsDBNull(RS_CA_Form.Fields("uploaddatetime").Value) = False Then
                                        itrTime = RS_CA_Form.Fields("uploaddatetime").Value
                                    End If
                                    If IsDBNull(RS_CA_Form.Fields("File_type").Value) = False Then ReturnType = RS_CA_Form.Fields("File_type").Value
                                    ' Only the exact all-capitals ORIGINAL is rewritten; any other
                                    ' casing or value is shown as stored.
                                    If ReturnType = "ORIGINAL" Then ReturnType = "Original"
                                    If IsDBNull(RS_CA_Form.Fields("CAName").Value) = False Then ca = RS_CA_Form.Fields("CAName").Value
                                Else
                                    If IsDBNull(RS_ITR.Fields("ITR").Value) = False Then
                                        ' Removing spaces, upper-casing and then dropping "-3CD"
                                        ' without regard to case turns "Form 3CA-3CD" into FORM3CA
                                        ' and "FORM 3CB" into FORM3CB.
                                        ITR = UCase(Trim(Replace(RS_ITR.Fields("ITR").Value, " ", "")))
                                    End If
                                    ITR = Replace(ITR, "-3CD", "", 1, -1, CompareMethod.Text)
                                    If IsDBNull(RS_ITR.Fields("filingDate").Value) = False AndAlso Trim(RS_ITR.Fields("filingDate").Value) <> "" Then
                                        ' Blank or null filing dates leave itrTime empty; others
                                        ' are formatted like 05-Oct-2021.
                                        itrTime = VB6.Format(RS_ITR.Fields("filingDate").Value, "DD-MMM-YYYY")
                                    End If
                                    If IsDBNull(RS_ITR.Fields("returnType").Value) = False Then ReturnType = RS_ITR.Fields("returnType").Value
                                    ca = "-"
                                End If
                            End If
                            ' Cases not yet approved also carry a file path taken from the three
                            ' MIS path columns.
                            If already_filed = 2 Or already_filed = 3 Then
                                If IsDBNull(RS_Mis.Fields("filepath1").Value) = False Then
                                    fpath1 = RS_Mis.Fields("filepath1").Value
                                End If
                                If IsDBNull(RS_Mis.Fields("filepath2").Value) = False Then
                                    fpath2 = RS_Mis.Fields("filepath2").Value
                                End If
                                If IsDBNull(RS_Mis.Fields("filepath3").Value) = False Then
                                    fpath3 = RS_Mis.Fields("filepath3").Value
                                End If
                                ' Extra_fromat is handed to Get_Filepath_from_MIS together with
                                ' the three paths, and whatever it holds afterwards fills the
                                ' extra column.
                                fpath = Get_Filepath_from_MIS(fpath1, fpath2, fpath3, Extra_fromat)
                            End If
                            ' Status 1 rows go to grid2, status 2 rows to grid1 and status 3 rows
                            ' to fp, in the column order their worksheets expect.
                            If already_filed = 1 Then
                                grid2.AddItem("")
                                grid2.set_TextMatrix(grid2.Rows - 1, 0, movename)
                                grid2.set_TextMatrix(grid2.Rows - 1, 1, PanNo)
                                grid2.set_TextMatrix(grid2.Rows - 1, 2, ITR)
                                grid2.set_TextMatrix(grid2.Rows - 1, 3, itrTime)
                                grid2.set_TextMatrix(grid2.Rows - 1, 4, ReturnType)
                                grid2.set_TextMatrix(grid2.Rows - 1, 5, ca)
                                grid2.set_TextMatrix(grid2.Rows - 1, 6, microapprove)
                            ElseIf already_filed = 2 Then
                                grid1.AddItem("")
                                grid1.set_TextMatrix(grid1.Rows - 1, 0, movename)
                                grid1.set_TextMatrix(grid1.Rows - 1, 1, PanNo)
                                grid1.set_TextMatrix(grid1.Rows - 1, 2, ITR)
                                grid1.set_TextMatrix(grid1.Rows - 1, 3, itrTime)
                                grid1.set_TextMatrix(grid1.Rows - 1, 4, ReturnType)
                                grid1.set_TextMatrix(grid1.Rows - 1, 5, ca)
                                grid1.set_TextMatrix(grid1.Rows - 1, 6, fpath)
                                grid1.set_TextMatrix(grid1.Rows - 1, 7, Extra_fromat)
                            ElseIf already_filed = 3 Then
                                fp.AddItem("")
                                fp.set_TextMatrix(fp.Rows - 1, 0, movename)
                                fp.set_TextMatrix(fp.Rows - 1, 1, PanNo)
                                ' The column layout must match the template chosen after the scan,
                                ' which uses the same year test. From 2021 the columns are mobile
                                ' number then path; earlier years use path then Extra_fromat.
                                If Val(Mid(report_asst_year, 1, 4)) >= 2021 Then
                                    If IsDBNull(RS_Mis.Fields("Mobile_Number").Value) = False Then
                                        Mobile_No = RS_Mis.Fields("Mobile_Number").Value
                                    End If
                                    fp.set_TextMatrix(fp.Rows - 1, 2, Mobile_No)
                                    fp.set_TextMatrix(fp.Rows - 1, 3, fpath)
                                Else
                                    fp.set_TextMatrix(fp.Rows - 1, 2, fpath)
                                    fp.set_TextMatrix(fp.Rows - 1, 3, Extra_fromat)
                                End If
                            End If
                        End If
                    End If
                End If
                ' MoveNext runs for every row, including those skipped for a missing PAN, so the
                ' loop always advances to EOF.
                RS_Mis.MoveNext()
            Loop
        End If

        If RS_CA_Form.State = 1 Then
            RS_CA_Form.Close()
        End If
        If RS_Mis.State = 1 Then
            RS_Mis.Close()
        End If

        Call close_recordsetcommon(RS_ITR, 0, 0, True)
        RS_CA_Form = Nothing : RS_Mis = Nothing

        ' A report is built if at least one grid holds a row; otherwise the no-data message branch
        ' runs.
        If grid2.Rows > 0 Or grid1.Rows > 0 Or fp.Rows > 0 Then
            If Val(Mid(report_asst_year, 1, 4)) >= 2021 Then
                htmlPath = curdir1 & "\docs\3CD not filed report_2122.xlt"
            Else
                htmlPath = curdir1 & "\docs\3CD not filed report.xlt"
            End If
            ' A missing template logs the file name, unloads the three grids through
            ' SelectGridIndex and leaves without opening Excel.
            If objEfolder.FileExists(htmlPath) = False Then
                Call msglog("GenerateReportinXl Report Excel Template Not Found - FileName: " & htmlPath, False, True)
                objEfolder = Nothing
                UnloadInterGrids(SelectGridIndex)
                Exit Sub
            End If

            Call CreateExcelappObject(xlapp)
            ' The workbook caption uses characters 3-4 and 8-9 of the year, so 2021-2022 yields
            ' the suffix 21-22.
            Call AddExcelWorkBook(htmlPath, xlapp, xlbk, "3CD e-Report not filed cases_" & Mid(report_asst_year, 3, 2) & "-" & Mid(report_asst_year, 8, 2), "", False)

            ' The code relies on the workbook just added being the first workbook of this Excel
            ' instance.
            xlbk = xlapp.Workbooks(1)
            With fp
                If .Rows > 0 Then
                    sheet1 = xlbk.Worksheets(1)
                    ' The array mirrors the grid, so 5 rows by 4 columns give gridarr(4, 3).
                    ReDim gridarr(.Rows - 1, .Cols - 1)
                    For r = 0 To .Rows - 1
                        For c = 0 To .Cols - 1
                            gridarr(r, c) = .get_TextMatrix(r, c)
                        Next
                    Next
                    ' One range assignment writes the whole block from row 3, column 1; in the 5
                    ' by 4 example that is cells (3,1) to (7,4), below the template's header rows.
                    sheet1.Range(sheet1.Cells(3, 1), sheet1.Cells(3 + UBound(gridarr, 1), 1 + UBound(gridarr, 2))).value = VB6.CopyArray(gridarr)
                    Array.Clear(gridarr, 0, gridarr.Length)
                End If
            End With

            With grid1
                If .Rows > 0 Then
                    sheet1 = xlbk.Worksheets(2)
                    ReDim gridarr(.Rows - 1, .Cols - 1)
                    For r = 0 To .Rows - 1
                        For c = 0 To .Cols - 1
                            gridarr(r, c) = .get_TextMatrix(r, c)
                        Next
                    Next
                    sheet1.Range(sheet1.Cells(3, 1), sheet1.Cells(3 + UBound(gridarr, 1), 1 + UBound(gridarr, 2))).value = VB6.CopyArray(gridarr)
                    Array.Clear(gridarr, 0, gridarr.Length)
                End If

            End With

            With grid2
                If .Rows > 0 Then
                    sheet1 = xlbk.Worksheets(3)
                    ReDim gridarr(.Rows - 1, .Cols - 1)
                    For r = 0 To .Rows - 1
                        For c = 0 To .Cols - 1
                            gridarr(r, c) = .get_TextMatrix(r, c)
                        Next
                    Next
                    sheet1.Range(sheet1.Cells(3, 1), sheet1.Cells(3 + UBound(gridarr, 1), 1 + UBound(gridarr, 2))).value = VB6.CopyArray(gridarr)
                    Array.Clear(gridarr, 0, gridarr.Length)
                End If
            End With

            ' The first non-empty sheet is selected, in the order fp, grid1, grid2, so the opened
            ' workbook shows a sheet with data.
            If fp.Rows > 0 Then
                xlbk.Worksheets(1).Select()
            ElseIf grid1.Rows > 0 Then
                xlbk.Worksheets(2).Select()
            ElseIf grid2.Rows > 0 Then
                xlbk.Worksheets(3).Select()
            End If
            xlapp.Visible = True

            If is_auto_show_report = True Then
                Call ShowPopUpMsg("#MsgID$126|", False, "", "")
            End If
        Else
            If is_auto_show_report = False Then
                ' The year is shown as the first four characters plus characters 8-9, so 2021-2022
                ' appears as 2021-22.
                Call MsgWelrezo("2070", "AY", Mid(report_asst_year, 1, 4) & "-" & Mid(report_asst_year, 8, 2), "")
            End If
        End If
        objEfolder = Nothing
        Exit Sub
errHandler:
        ' Any runtime error in the method lands here. The error text is logged, padded with
        ' Space(TokenStatistics), followed by the method name, and all three recordsets are then
        ' passed to close_recordsetcommon.
        Call msglog(Err.Description & Space(TokenStatistics) & "form_3cd_filed_report", False, True)
        Call close_recordsetcommon(RS_Mis, 0, 0, True)
        Call close_recordsetcommon(RS_ITR, 0, 0, True)
        Call close_recordsetcommon(RS_CA_Form, 0, 0, True)
    End Sub
End Module
