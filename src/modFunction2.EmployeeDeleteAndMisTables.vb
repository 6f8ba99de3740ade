' Removes employee-related rows from the main and salary grids and keeps MIS database tables in
' step with grid contents. delete_selected_empdata makes three bottom-up passes over
' frmMain.msfg1. For each matching row it sets the shared rowsel/colsel and the grid Row/Col
' before calling frmMain.textitemchange(8, 0), so the selection must be in place first.
' AddRowsfrmTbltoGrid fills PAN and path columns of a winhidegrid; Delete_Rows_MIS reads that same
' column layout to choose PANs to delete in batches. Each routine catches its own errors and logs
' the message, with its name appended, through msglog.
Option Strict Off
Option Explicit On

Partial Module modFunction2

    ''' <summary>
    ''' Each pass scans from the last row upward, so if a call removes the current row, the rows
    ''' still to be visited keep their indexes. The whole routine does nothing when GST_Software is
    ''' 1.
    ''' </summary>
    Sub delete_selected_empdata(ByRef MsfgConvrtFormula As AxwingridCAERPV1.Axwingrid)
        On Error GoTo err_handler
        Dim strArg_name_Value As String, temp_strargvalue As String, tempstr As String, dummy_str As String
        Dim tempstr11 As String, strArgvalue_valueOnly As String
        Dim h As Integer, i As Integer, j As Integer, k As Integer
        Dim searchEmpTxt As String
        Dim specialcharpos As Byte

        Dim searchEmpColVal As String
        Dim BrkSignatory_array() As String

        If GST_Software = 1 Then Exit Sub
        tempstr = ""

        ' find_hstart_hend returns the row bounds i and h for salaryhead. The loop below runs from
        ' h - 1 down to i + 1, so neither bound row itself is examined.
        frmMain.find_hstart_hend(salaryhead.Value, i, h)
        i = i + 1

        strArg_name_Value = "Impt_of_emp_frm16"
        temp_strargvalue = getArgColVal(strArg_name_Value, frmMain.msfg1.TextMatrix(8, 29))
        ' Keeps the text after the first comma, e.g. "A,07" gives "07". With no comma InStr
        ' returns 0, so the whole value is kept.
        searchEmpTxt = Mid(temp_strargvalue, InStr(1, temp_strargvalue, ",") + 1)
        For j = h - 1 To i Step -1
            ' Compares the two characters starting at position 6 of column 14 with that text.
            If Mid(Trim(frmMain.msfg1.TextMatrix(j, 14)), 6, 2) = searchEmpTxt Then
                ' A row is acted on only if column 19 holds no "D", column 9 is "0" and column 1
                ' is not blank.
                If InStr(1, Trim(frmMain.msfg1.TextMatrix(j, 19)), "D") = 0 Then
                    If frmMain.msfg1.TextMatrix(j, 9) = "0" Then
                        If Trim(frmMain.msfg1.TextMatrix(j, 1)) <> "" Then
                            rowsel = j
                            frmMain.msfg1.Row = j
                            colsel = 1
                            frmMain.msfg1.Col = colsel
                            frmMain.textitemchange(8, 0)
                        End If

                    End If
                End If
            End If
        Next

        strArg_name_Value = "investment80c_category"
        searchEmpTxt = GetGlobalConstantValue(strArg_name_Value, "")
        ' Second pass: from the last row down to the row where the configured category begins.
        i = searchforcategory(frmMain.msfg1, searchEmpTxt, 0, 0, "")
        For j = frmMain.msfg1.Rows - 1 To i Step -1
            If Trim(frmMain.msfg1.TextMatrix(j, 14)) = searchEmpTxt Then
                If frmMain.msfg1.TextMatrix(j, 9) = "0" Then
                    ' Set only on a row that is acted on. After that, the first row with a
                    ' different column 14 ends the loop, so only the contiguous tagged block is
                    ' processed. Non-matching rows seen before any match are simply skipped.
                    specialcharpos = 1
                    rowsel = j
                    frmMain.msfg1.Row = j
                    colsel = 1
                    frmMain.msfg1.Col = colsel
                    frmMain.textitemchange(8, 0)
                End If
            Else
                If specialcharpos = 1 Then Exit For
            End If
        Next

        ' Third pass: every MsfgConvrtFormula row whose column 13 contains "#SECT_DEL$YES|",
        ' compared case-insensitively, is handled either through a subwindow row or through a
        ' category search.
        For j = 0 To MsfgConvrtFormula.Rows - 1

            If InStr(1, MsfgConvrtFormula.TextMatrix(j, 13), "#SECT_DEL$YES|", CompareMethod.Text) > 0 Then
                searchEmpColVal = getArgColVal("DELSELEMP", MsfgConvrtFormula.TextMatrix(j, 13))
                temp_strargvalue = MsfgConvrtFormula.TextMatrix(j, 6)
                ' h stays -1 when column 6 is blank. Both -1 and 0 are treated as "no row found"
                ' and send control to the category-search branch.
                h = -1
                If Trim(temp_strargvalue) <> "" Then
                    h = searchforsubwindow(frmMain.msfg1, 17, temp_strargvalue, -1, -1, True)
                End If
                If h <> -1 And h <> 0 Then
                    ' Only rows marked "*" in column 9 are handled; any other row only gets a log
                    ' message.
                    If frmMain.msfg1.TextMatrix(h, 9) = "*" Then
                        If InStr(1, frmMain.msfg1.TextMatrix(h, 17), "+") > 0 Then
                            If Trim(searchEmpColVal) <> "" Then
                                ' importall is 14 only for the duration of gotosubwindow and is
                                ' set to 13 afterwards; proc_stack gains ">fo" before the call.
                                importall = 14
                                frmMain.msfg1.Row = h
                                frmMain.msfg1.Col = 1
                                colsel = frmMain.msfg1.Col
                                rowsel = frmMain.msfg1.Row
                                tempstr = Trim(frmMain.msfg1.TextMatrix(rowsel, 17))
                                If InStr(1, tempstr, "+") > 0 Then     '04-jul-2008
                                    ' Keeps the text before the first "+", e.g. "ABC+2" becomes
                                    ' "ABC".
                                    tempstr = Mid(tempstr, 1, InStr(1, tempstr, "+") - 1)
                                End If
                                proc_stack = proc_stack & ">fo"
                                gotosubwindow(frmMain.msfg1, searchEmpColVal, tempstr)
                                importall = 13

                            Else
                                rowsel = h
                                frmMain.msfg1.Row = h
                                ' Takes the column number after the last comma of column 11, e.g.
                                ' "2,5,7" gives 7. The string converts implicitly because Option
                                ' Strict is Off.
                                colsel = Mid(frmMain.msfg1.TextMatrix(rowsel, 11), InStrRev(frmMain.msfg1.TextMatrix(rowsel, 11), ",") + 1)
                                frmMain.msfg1.Col = colsel
                                frmMain.textitemchange(8, 0)
                            End If

                        Else
                            '27-sept-2007 multiple column displayed,add condn
                            BrkSignatory_array = Split(frmMain.msfg1.TextMatrix(h, 11), ",")
                            Dim uboundimpstr As Integer
                            ' Forcing the upper bound to -1 when column 11 is empty makes the loop
                            ' below run zero times.
                            If frmMain.msfg1.TextMatrix(h, 11) = "" Then
                                uboundimpstr = -1
                            Else
                                uboundimpstr = UBound(BrkSignatory_array)
                            End If
                            For k = LBound(BrkSignatory_array) To uboundimpstr
                                If Trim(BrkSignatory_array(k)) <> "" Then
                                    ' Each non-blank comma-separated entry of column 11 is passed
                                    ' to checkAndInputData, and row h is then recomputed through
                                    ' processformula.
                                    checkAndInputData(frmMain.msfg1, "", h, Trim(BrkSignatory_array(k)), frmMain.txtinput, False, "MAIN", "$%ImpForm16$%", 0, 0, True, -1, False, "")
                                    processformula(frmMain.msfg1, h, False, True, False, False, False, False, "", 0)
                                End If
                            Next
                        End If
                    Else
                        dummy_str = "flexible rows subtable- delete option not given,Please inform coding department to check" & Space(10) & "delete_selected_empdata3"
                        msglog(dummy_str, False, True)
                    End If
                Else
                    '27-sept-2007
                    tempstr = MsfgConvrtFormula.TextMatrix(j, 2)
                    dummy_str = "SEC_NAME"
                    ' The SEC_NAME argument from column 13 is the prefix that rows must start with
                    ' to be acted on.
                    tempstr11 = Trim(getArgColVal(dummy_str, MsfgConvrtFormula.TextMatrix(j, 13)))

                    If tempstr <> "" And tempstr11 <> "" Then
                        ' A column 2 value containing "[" is evaluated as a formula; any other
                        ' value is used as the category text directly.
                        If InStr(1, tempstr, "[") > 0 Then
                            strArgvalue_valueOnly = get_result_from_formula(frmMain.msfg1, tempstr)
                        Else
                            strArgvalue_valueOnly = tempstr
                        End If
                        ' Only category texts containing "*" are searched; any other value is
                        ' logged instead.
                        If InStr(1, strArgvalue_valueOnly, "*") > 0 Then
                            i = searchforcategory(frmMain.msfg1, strArgvalue_valueOnly, 0, 0, "")
                            If i > 0 Then
                                For k = frmMain.msfg1.Rows - 1 To i Step -1
                                    If Trim(frmMain.msfg1.TextMatrix(k, 14)) = strArgvalue_valueOnly Then
                                        ' InStr returning 1 means column 1 starts with the
                                        ' SEC_NAME text, ignoring case, e.g. "Rent" matches "Rent
                                        ' paid" but not "House rent".
                                        If InStr(1, frmMain.msfg1.TextMatrix(k, 1), tempstr11, CompareMethod.Text) = 1 Then
                                            rowsel = k
                                            frmMain.msfg1.Row = k
                                            colsel = 1
                                            frmMain.msfg1.Col = colsel
                                            frmMain.textitemchange(8, 0)
                                        End If
                                    End If
                                Next
                            End If

                        Else
                            dummy_str = "Index search and delete option not given,Please inform coding department to check" & Space(10) & "delete_selected_empdata2"
                            msglog(dummy_str, False, True)
                        End If
                    End If

                End If       'option not given           '27-sept-2007
            End If
        Next

        Exit Sub

err_handler:
        dummy_str = Err.Description & Space(10) & "delete_selected_empdata"
        msglog(dummy_str, False, True)

    End Sub

    ''' <summary>
    ''' Expects "category,column,prefix", e.g. "12,3,`v`-A" with txtval "K" gives category "12",
    ''' column 3 and prefix "K-A". Rows in frmSal1.msfg1 that have "0" in column 9, that category in
    ''' column 14 and that prefix (ignoring case) in the given column are deleted. The scan runs
    ''' bottom-up so deletions do not shift rows still to be visited.
    ''' </summary>
    Sub delete_beforepdfimport(ByVal del_selected_emp_detls As String)
        On Error GoTo err_handler

        Dim txtval As String
        Dim emp_num As String
        Dim tempstr As String
        Dim temp_len As Short
        Dim strArg_name_Value As String, temp_strargvalue As String
        Dim sp_category As Integer

        strArg_name_Value = "Impt_of_emp_frm16"
        temp_strargvalue = getArgColVal(strArg_name_Value, frmMain.msfg1.TextMatrix(8, 29))
        ' txtval is the text before the first comma, or the whole value when there is no comma; it
        ' replaces every "`v`" in the prefix.
        If InStr(1, temp_strargvalue, ",") > 0 Then
            txtval = Mid(temp_strargvalue, 1, InStr(1, temp_strargvalue, ",") - 1)
        Else
            txtval = temp_strargvalue
        End If

        ' Fewer than two commas gives Mid a negative length, and the resulting error goes to the
        ' handler before any row is deleted.
        emp_num = Mid(del_selected_emp_detls, 1, InStr(1, del_selected_emp_detls, ",") - 1)
        del_selected_emp_detls = Mid(del_selected_emp_detls, InStr(1, del_selected_emp_detls, ",") + 1)
        temp_len = Mid(del_selected_emp_detls, 1, InStr(1, del_selected_emp_detls, ",") - 1)
        tempstr = Mid(del_selected_emp_detls, InStr(1, del_selected_emp_detls, ",") + 1)
        tempstr = UCase(Trim(Replace(tempstr, "`v`", txtval, 1, , CompareMethod.Text)))

        For sp_category = frmSal1.msfg1.Rows - 1 To 0 Step -1
            If Trim(frmSal1.msfg1.TextMatrix(sp_category, 9)) = "0" Then
                If Trim(frmSal1.msfg1.TextMatrix(sp_category, 14)) = emp_num Then              '14 is the value of cat_tag
                    If InStr(1, frmSal1.msfg1.TextMatrix(sp_category, temp_len), tempstr, CompareMethod.Text) = 1 Then
                        frmSal1.msfg1.Row = sp_category
                        rightclick_delete_row(frmSal1.msfg1, "SUB")
                    End If
                End If
            End If
        Next


        Exit Sub
err_handler:
        tempstr = Err.Description & Space(10) & "delete_beforepdfimport"
        msglog(tempstr, False, True)


    End Sub
    ''' <summary>
    ''' Appends one grid row per non-null Pan, keeping any rows already present. Pan goes in column
    ''' 0 and, in the default mode, Filepath1 goes in column 1 when it is not null. In eFilingTbl
    ''' mode, only distinct PANs that have a non-empty AckNo are loaded.
    ''' </summary>
    Sub AddRowsfrmTbltoGrid(ByVal tblName As String, ByRef Pangrid As winhidegrid, ByVal ConDatapathMIs As ADODB.Connection, Optional ByVal eFilingTbl As Boolean = False)

        'old_code, sub to add rows in Pangrid to delete ,if the table already contains all field values for Pan 
        Dim rsImportTbl As ADODB.Recordset
        Dim strsql As String
        Dim XCurr As Integer

        On Error GoTo err_handler
        rsImportTbl = New ADODB.Recordset
        ' A client-side cursor (3) is needed for the recordset Sort used below.
        rsImportTbl.CursorLocation = 3
        If eFilingTbl = False Then
            rsImportTbl.Open("select Pan,Filepath1 from " & tblName, ConDatapathMIs, 2, 3, ADODB.CommandTypeEnum.adCmdText)
            If Not rsImportTbl.EOF Then
                rsImportTbl.Sort = "Pan"
                rsImportTbl.MoveFirst()
                While Not rsImportTbl.EOF
                    If Not IsDBNull(rsImportTbl.Fields(0).Value) Then
                        Pangrid.Rows = Pangrid.Rows + 1
                        XCurr = Pangrid.Rows - 1
                        Pangrid.TextMatrix(XCurr, 0) = rsImportTbl.Fields(0).Value
                        If Not IsDBNull(rsImportTbl.Fields(1).Value) Then
                            Pangrid.TextMatrix(XCurr, 1) = rsImportTbl.Fields(1).Value
                        End If
                    End If

                    rsImportTbl.MoveNext()
                End While
            End If
        Else
            rsImportTbl.Open("select distinct(Pan) from " & tblName & " where AckNo <>'' and AckNo is not null", ConDatapathMIs, 2, 3, ADODB.CommandTypeEnum.adCmdText)
            If Not rsImportTbl.EOF Then
                rsImportTbl.Sort = "Pan"
                rsImportTbl.MoveFirst()
                While Not rsImportTbl.EOF
                    If Not IsDBNull(rsImportTbl.Fields(0).Value) Then
                        Pangrid.Rows = Pangrid.Rows + 1
                        XCurr = Pangrid.Rows - 1
                        Pangrid.TextMatrix(XCurr, 0) = rsImportTbl.Fields(0).Value
                    End If
                    rsImportTbl.MoveNext()
                End While
            End If
        End If

        rsImportTbl.Close()
        rsImportTbl = Nothing
        Exit Sub
err_handler:

        strsql = Err.Description & Space(10) & "AddRowsfrmTbltoGrid"
        msglog(strsql, False, True)
        close_recordsetcommon(rsImportTbl, 0, 0, True)
    End Sub

    ''' <summary>
    ''' EfilingDtls starts with a two-character marker, and the acknowledgement number runs from
    ''' position 3 to the next "$%", e.g. "$%123$%..." gives "123". That number is used to fetch a
    ''' pipe-separated list whose first seven fields are read by position.
    ''' </summary>
    Sub insert_to_efilingtable(ByRef TempConMIS As ADODB.Connection, ByVal EfilingDtls As String, ByVal tblAY As String)
        On Error GoTo err_handler
        Dim tempstr As String
        Dim EFiling_Name As String, ackno As String, filingdate As String
        Dim ITR As String, DigiSign As String, Efiling_pan As String
        Dim EFiling_ReturnType As String
        Dim strsql As String
        Dim rsEfiling As ADODB.Recordset
        Dim dest As String, strColValue As String
        Dim array_Efiling() As String
        Dim strArgvalue_valueOnly As String
        Dim Usubscript As Integer

        If GST_Software = 1 Then Exit Sub

        If InStr(1, EfilingDtls, "$%", CompareMethod.Text) > 0 Then
            ackno = Mid(EfilingDtls, 3, InStr(3, EfilingDtls, "$%") - 3)
            strArgvalue_valueOnly = getSpaceColSpecialStringValues(EfilingDtls, ackno, 0)
            array_Efiling = Split(strArgvalue_valueOnly, "|")
            If strArgvalue_valueOnly = "" Then
                Usubscript = -1
            Else
                Usubscript = UBound(array_Efiling)
            End If

            EFiling_Name = array_Efiling(0)
            dest = array_Efiling(1)
            filingdate = array_Efiling(2)
            Efiling_pan = array_Efiling(3)
            EFiling_ReturnType = array_Efiling(4)
            DigiSign = array_Efiling(5)
            ' Uppercases and renames the form, e.g. "Form1" becomes "ITR-1".
            ITR = Replace(UCase(array_Efiling(6)), "FORM", "ITR-")
            tblAY = "Efiling" & tblAY

            Efiling_pan = Replace(Efiling_pan, " ", "")
            ' Strips spaces and regroups the PAN as 5, 4 and 1 characters, e.g. "AAAAA9999A"
            ' becomes "AAAAA 9999 A", the form used both for lookup and storage.
            strColValue = Mid(Efiling_pan, 1, 5) & " " & Mid(Efiling_pan, 6, 4) & " " & Mid(Efiling_pan, 10, 1)
            strsql = "select * from [" & tblAY & "]" & " where [PAN]" & "= " & "'" & Replace(Trim(strColValue), "'", "''") & "'"
            rsEfiling = New ADODB.Recordset
            rsEfiling.Open(strsql, TempConMIS, 2, 3)

            ' A record is added only when none exists for this PAN; an existing record is left
            ' unchanged. Blank values leave their fields unset.
            If rsEfiling.EOF Then
                rsEfiling.AddNew()
                If Trim(EFiling_Name) <> "" Then
                    rsEfiling.Fields("Name").Value = EFiling_Name
                End If

                If Trim(filingdate) <> "" Then
                    rsEfiling.Fields("FilingDate").Value = filingdate
                End If

                If Trim(strColValue) <> "" Then
                    rsEfiling.Fields("PAN").Value = strColValue
                End If

                If Trim(ackno) <> "" Then
                    rsEfiling.Fields("AckNo").Value = ackno
                End If

                If Trim(EFiling_ReturnType) <> "" Then
                    rsEfiling.Fields("returnType").Value = EFiling_ReturnType
                End If

                If Trim(ITR) <> "" Then
                    rsEfiling.Fields("ITR").Value = ITR
                End If

                If Trim(DigiSign) <> "" Then
                    rsEfiling.Fields("DigitalSignature").Value = DigiSign
                End If

                If Trim(dest) <> "" Then
                    rsEfiling.Fields("Status").Value = dest
                End If
                ' The timestamp is stored as formatted text such as "05-Mar-2021 14:07:09".
                rsEfiling.Fields("Date_time").Value = Format(Now, "dd-MMM-yyyy HH:mm:ss")
                rsEfiling.Update()
            End If
            rsEfiling.Close()
            rsEfiling = Nothing
        End If
        Exit Sub

err_handler:
        tempstr = Err.Description & Space(10) & "insert_to_efilingtable"
        msglog(tempstr, False, True)
        close_recordsetcommon(rsEfiling, 0, 0, True)
    End Sub
    ''' <summary>
    ''' Copies all rows of tblName from the common MIS database into the existing table. It then
    ''' creates the Efiling table for tblAY with SELECT INTO, which errors if that table already
    ''' exists. An error in the first statement skips the second.
    ''' </summary>
    Sub InsertInto_RecreateMIS_From_CommonMISDB(ByVal tblName As String, ByVal recreatemiscon As ADODB.Connection, ByVal tblAY As String)
        On Error GoTo err_handler
        recreatemiscon.Execute("Insert into [" & tblName & "] select * from [" & MIS_SQLDbName & "].dbo.[" & tblName & "]")
        recreatemiscon.Execute("select * into [" & "Efiling" & tblAY & "] from [" & MIS_SQLDbName & "].dbo.[" & "Efiling" & tblAY & "]")
        Exit Sub
err_handler:
        tblName = Err.Description & Space(10) & "InsertInto_RecreateMIS_From_CommonMISDB"
        msglog(tblName, False, True)
    End Sub

    ''' <summary>
    ''' A grid row's PAN is chosen when column 2 is blank and column 1 is blank or contains
    ''' "$DataPath$".
    ''' </summary>
    Sub Delete_Rows_MIS(ByVal ConDatapathMIs As ADODB.Connection, ByRef mispangrd As winhidegrid, ByVal tblName As String)

        Dim str_pans As String, PanCodes As String
        Dim strArgvalue_valueOnly As String
        Dim startPosToGetstr As Integer
        Dim Xrow As Integer
        On Error GoTo err_handler
        str_pans = ""
        For Xrow = 0 To mispangrd.Rows - 1
            If Trim(mispangrd.TextMatrix(Xrow, 2)) = "" Then
                If InStr(1, mispangrd.TextMatrix(Xrow, 1), "$DataPath$", CompareMethod.Text) > 0 Or Trim(mispangrd.TextMatrix(Xrow, 1)) = "" Then
                    str_pans = str_pans & mispangrd.TextMatrix(Xrow, 0) & ","
                End If
            End If
        Next

        If Trim(str_pans) <> "" Then
            str_pans = Mid(str_pans, 1, Len(str_pans) - 1)
            ' The list is cut at the first comma at or after position 1299, and each piece is
            ' deleted in one statement. For example, a 3000-character list becomes about three
            ' DELETE statements, the last one issued after the loop for the remainder.
            startPosToGetstr = 1299
            While Len(str_pans) > startPosToGetstr
                If InStr(startPosToGetstr, str_pans, ",") = 0 Then Exit While
                PanCodes = Mid(str_pans, 1, InStr(startPosToGetstr, str_pans, ","))
                PanCodes = Mid(PanCodes, 1, Len(PanCodes) - 1)
                str_pans = Mid(str_pans, InStr(startPosToGetstr, str_pans, ",") + 1)
                ' Doubling quotes and turning commas into "','" produces an IN list such as
                ' ('P1','P2').
                ConDatapathMIs.Execute("delete from " & tblName & " where PAN in ('" & Replace(Replace(PanCodes, "'", "''"), ",", "','") & "')")
            End While
            If Trim(str_pans) <> "" Then
                ConDatapathMIs.Execute("delete from " & tblName & " where PAN in ('" & Replace(Replace(str_pans, "'", "''"), ",", "','") & "')")
            End If
        End If
        Exit Sub

err_handler:
        strArgvalue_valueOnly = Err.Description & Space(10) & "Delete_Rows_MIS"
        msglog(strArgvalue_valueOnly, False, True)
    End Sub

End Module
