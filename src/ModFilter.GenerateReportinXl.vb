Option Strict Off
Option Explicit On

Imports ADODB
Partial Module ModFilter

    ''' <summary>
    ''' strID is matched against grid column 0, and strQvars/strQvals feed ReplaceVariables for the
    ''' SQL and Excel-version text. AutoGen_Year replaces AssYear when it is given. The result is
    ''' either a visible Excel workbook or, when no sheet received data, an optional no-data
    ''' message.
    ''' </summary>
    Public Sub GenerateReportinXl(ByVal strID As Integer, Optional ByRef strQvars As String = "", Optional ByRef strQvals As String = "", Optional ByRef Msg_AfterReport As String = "", Optional ByRef NoDataMsgNeeded As Boolean = True, Optional ByRef PriorityReqd As Boolean = False, Optional ByVal AutoGen_Year As String = "")


        On Error GoTo Err_Handler

        Dim strCriteria As String
        Dim strClientDB As String
        Dim fPriority As String
        Dim strSQL As String
        Dim ExcelVer As String
        Dim FirstTime, ReportFileExist As Boolean
        Dim FullPath_Excel As String
        Dim FullPath_Clientdb As String
        Dim xlApp As Object
        Dim xlBook As Object
        Dim xlSheet As Object
        xlBook = Nothing
        xlSheet = Nothing
        FullPath_Excel = ""
        Dim fld() As String
        Dim FileName_Clnt As String
        Dim FileName_Mig As String
        Dim strMisName As String
        Dim cnt As Integer
        Dim SelCnt_Rows As Integer
        fld = New String(25) {}
        FileName_Clnt = ""
        strMisName = ""
        SelCnt_Rows = -1
        Dim Sort_Priority_Pos As Integer
        ' Despite its name, this holds the index of the MISNAME column in the current recordset,
        ' or -1 when there is none.
        Sort_Priority_Pos = -1
        Dim rsRotation As Recordset
        Dim conMISDB As Connection
        Dim fso As Scripting.FileSystemObject

        Dim strStr, year_folder_Chk As String


        ' strStr is the table suffix. For a year text like "2016-2017", Mid(…,4,1) gives "6" and
        ' Mid(…,9) gives "7", so the table used is MIS67. year_folder_Chk keeps the full text for
        ' the year checks below.
        If AutoGen_Year = "" Then
            strStr = Mid(AssYear, 4, 1) + Mid(AssYear, 9)
            year_folder_Chk = AssYear
        Else
            strStr = Mid(AutoGen_Year, 4, 1) + Mid(AutoGen_Year, 9)
            year_folder_Chk = AutoGen_Year
        End If

        conMISDB = New Connection
        rsRotation = New Recordset
        fso = New Scripting.FileSystemObject
        CreateExcelappObject(xlApp)

        ' The report definitions are read from the Miscdb folder only when the grid has no rows or
        ' columns, so later calls reuse the loaded grid.
        If (MDIItax.msfgXlReport.Rows = 0 Or MDIItax.msfgXlReport.Cols = 0) Then
            FileReadWrite((curdir1 & "\Miscdb\ReportInXL.txt"), True, CSIDL_ALLUSER_DESKTOP, "", "RA", fld, "", MDIItax.msfgXlReport, "", "", False, False, "GenerateReportinXl", False, Nothing)
        End If


        ' Bit 1 of DatabaseType clear means file-database mode. That mode selects grid column 1
        ' for SQL, uses Access-style expressions and works on a private copy. Bit 1 set means the
        ' shared connection and grid column 7.
        If Not (DatabaseType And 1) = 1 Then

            FullPath_Clientdb = Miscdb_Folder_Path & "\" & MISMDBname 'Main Mis Database
            ' The copy name carries the date and time to the minute. The Update statements below
            ' therefore change only the copy, never the main MIS file.
            FileName_Mig = "CommonMIS(" & Format(Now, "dd-MMM-yyyy hh-mm tt") & ").mdb"
            FileName_Clnt = Miscdb_Folder_Path & "\" & FileName_Mig 'Migrating Database
            CopyFileNew(FullPath_Clientdb, FileName_Clnt, True, "GenerateReportinXl", 0)
            strClientDB = FileName_Clnt


            ' If the copy cannot be opened, Excel is quit and the copy is deleted before leaving,
            ' since nothing has been opened yet.
            If OpenDBConnection_Common(conMISDB, strClientDB, False, False, -1, True, 0, False, False, "GenerateReportinXl") = False Then
                conMISDB = Nothing
                rsRotation = Nothing
                xlApp.Quit()
                xlApp = Nothing
                xlBook = Nothing
                xlSheet = Nothing
                fso = Nothing

                DeleteFileNew(FileName_Clnt, "GenerateReportinXl", "")
                Exit Sub
            End If

        Else


            ' In this mode there is no copy, so the priority updates below are written to the
            ' shared database itself.
            conMISDB = ConCommonMIS ' Database
        End If

        ' The priority block must run before any report SQL, because the queries read
        ' case_priority_temp and sort_priority_temp.
        If PriorityReqd Then

            ' The first four characters of the year are compared with a number through implicit
            ' conversion. Each of these two years gets one fixed due-date rewrite in its own
            ' table.
            If Mid(year_folder_Chk, 1, 4) = 2016 Then
                conMISDB.Execute("Update [MIS67] set [Due_date]='17-Oct-2016' where [Due_date] ='30-Sep-2016'")
            End If
            If Mid(year_folder_Chk, 1, 4) = 2017 Then
                conMISDB.Execute("Update [MIS78] set [Due_date]='05-Aug-2017' where [Due_date] ='31-Jul-2017'")
            End If

            ' UpdateLatestDuedate runs only for year texts whose first four characters are 2017 or
            ' later.
            If Mid(year_folder_Chk, 1, 4) >= 2017 Then
                UpdateLatestDuedate(conMISDB, strStr, year_folder_Chk)
            End If
            fPriority = GetGlobalConstantValue("CasePriority_Description", "")

            ' Blank due dates are set to null so the date expression below does not have to handle
            ' empty strings.
            If Not (DatabaseType And 1) = 1 Then
                conMISDB.Execute("Update [MIS" & strStr & "] set [due_date]=null where trim([due_date])=''")
            End If
            ' The order of these five statements matters. Start from case_priority, then mark
            ' still-due cases with '1'. Overwrite every other row with category, copy the sort
            ' order, and finally replace the '1' marker with the description and sort value '4'. A
            ' row whose case_priority is already '1' keeps the marker, so it also receives the
            ' description.
            conMISDB.Execute("Update [MIS" & strStr & "] set case_priority_temp=case_priority")
            If Not (DatabaseType And 1) = 1 Then
                ' A null due date is mapped to a far-past date, so it never counts as due. Both
                ' sides are formatted to yyyy-MM-dd, so only the date part is compared.
                ' case_priority > '1' is a text comparison.
                conMISDB.Execute("Update [MIS" & strStr & "] set case_priority_temp='1' where cDate(Format(iif(isnull([due_date]),'01-jan-0001',[due_date]),'yyyy-MM-dd'))>= cDate(Format(date(),'yyyy-MM-dd')) and case_priority > '1' and due_date<>'' and due_date is not null")
            Else
                ' The server-side form compares the due date directly with getdate(), the current
                ' date and time.
                conMISDB.Execute("Update [MIS" & strStr & "] set case_priority_temp='1' where [due_date] >= getdate() and case_priority > '1' and due_date<>'' and due_date is not null")
            End If
            conMISDB.Execute("Update [MIS" & strStr & "] set case_priority_temp=category where case_priority_temp <> '1'")
            conMISDB.Execute("Update [MIS" & strStr & "] set sort_priority_temp=sort_priority")
            ' Single quotes in the description are doubled so the SQL literal stays valid.
            conMISDB.Execute("Update [MIS" & strStr & "] set case_priority_temp='" & Replace(fPriority, "'", "''") & "',sort_priority_temp='4' where case_priority_temp='1'")
        End If

        ' Several grid rows may share one ID. The template opens only on the first match, and the
        ' later rows fill further sheets of the same workbook.
        FirstTime = True
        With MDIItax.msfgXlReport
            ' Row 0 of the grid is skipped as the header.
            For cnt = 1 To .Rows - 1
                If Val(.TextMatrix(cnt, 0)) = strID Then

                    If FirstTime Then
                        ' Column 3 holds the template path relative to curdir1.
                        FullPath_Excel = curdir1 & Trim(.TextMatrix(cnt, 3))

                        ' With a missing template, no workbook is open yet, so only the
                        ' connection, copy and Excel are released.
                        If Not fso.FileExists(FullPath_Excel) Then
                            msglog(" GenerateReportinXl Report Excel Template Not Found - FileName: " + FullPath_Excel, False, True)

                            If Not (DatabaseType And 1) = 1 Then
                                close_adodbconnection_common(conMISDB, True)
                                DeleteFileNew(FileName_Clnt, "GenerateReportinXl", "")
                            End If
                            conMISDB = Nothing
                            rsRotation = Nothing
                            fso = Nothing
                            xlApp.Quit()
                            xlApp = Nothing
                            xlBook = Nothing
                            xlSheet = Nothing

                            Exit Sub
                        End If

                        ' Column 6, after variable replacement, is the Excel version passed to
                        ' AddExcelWorkBook.
                        ExcelVer = ReplaceVariables(Trim(.TextMatrix(cnt, 6)), strQvars, strQvals)

                        'Start the Excel
                        AddExcelWorkBook(FullPath_Excel, xlApp, xlBook, ExcelVer, "")
                        FirstTime = False
                    End If
                    If (DatabaseType And 1) = 1 Then
                        strSQL = ReplaceVariables(Trim(.TextMatrix(cnt, 7)), strQvars, strQvals)
                    Else
                        strSQL = ReplaceVariables(Trim(.TextMatrix(cnt, 1)), strQvars, strQvals)
                    End If
                    ' The same recordset object is reused for every grid row. It is closed after
                    ' each row, so this Open can succeed again.
                    rsRotation.Open(strSQL, conMISDB, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockReadOnly)
                    If Not rsRotation.EOF And Not rsRotation.BOF Then
                        rsRotation.MoveFirst()
                        ' Column 4 names the target sheet, and xlSheet is the sheet written to
                        ' below. When the sheet is missing, the row is only logged.
                        If XlSheetExists(xlSheet, xlBook, Trim(.TextMatrix(cnt, 4)), True) Then

                            ' This flag records that at least one sheet got data, which decides at
                            ' the end whether Excel is shown or quit.
                            ReportFileExist = True


                            strCriteria = ""
                            Dim fileflag As Boolean
                            Dim FinalFile As String
                            Dim strFilePath As String

                            ' Column 5 is a zero-based start offset. For example "2" becomes row
                            ' 3, since Excel cells are numbered from 1.
                            SelCnt_Rows = Val(Trim(.TextMatrix(cnt, 5))) + 1 'From the third row. incrementing by 1 since the cells select property begins from 1 instead of 0
                            Sort_Priority_Pos = -1
                            For ColIndex As Integer = 0 To rsRotation.Fields.Count - 1
                                If UCase(Trim(rsRotation.Fields(ColIndex).Name)) = "MISNAME" Then
                                    Sort_Priority_Pos = ColIndex
                                    Exit For
                                End If
                            Next

                            ' Each record becomes one text line, with one tab after every written
                            ' value.
                            Do While Not rsRotation.EOF = True
                                ' fileflag makes the first existing file among File_Path, FileName
                                ' and FilePath3 win. Later path columns in the same record are
                                ' then ignored.
                                fileflag = False  'To find multiple occurence of file
                                FinalFile = ""
                                For colIndex As Integer = 0 To rsRotation.Fields.Count - 1
                                    If UCase(Trim(rsRotation.Fields(colIndex).Name)) = UCase(Trim("File_Path")) Then
                                        If Not IsDBNull(rsRotation.Fields(colIndex).Value) Then
                                            strFilePath = CStr(rsRotation.Fields(colIndex).Value)
                                            ' File_Path has the form "machine?path" and is used
                                            ' only when the machine part equals pcname, ignoring
                                            ' case. $DataPath$ is replaced with data_folder_path
                                            ' in any letter case.
                                            If InStr(1, strFilePath, "?") > 0 Then
                                                Dim machinename As String
                                                machinename = Mid(strFilePath, 1, InStr(1, strFilePath, "?") - 1)
                                                If UCase(Trim(pcname)) = UCase(Trim(machinename)) Then
                                                    strFilePath = Mid(strFilePath, InStr(1, strFilePath, "?") + 1)
                                                    If InStr(1, strFilePath, "$DataPath$", CompareMethod.Text) > 0 Then
                                                        strFilePath = Replace(strFilePath, "$DataPath$", data_folder_path, 1, -1, vbTextCompare)
                                                    End If
                                                    If fso.FileExists(strFilePath) Then
                                                        FinalFile = fso.GetFileName(strFilePath)
                                                        fileflag = True
                                                        ' From year 2021 on, one column holds the full path.
                                                        ' Earlier years write two columns: full path, then
                                                        ' file name.
                                                        If Val(Mid(year_folder_Chk, 1, 4)) >= 2021 Then
                                                            strCriteria = strCriteria & strFilePath & vbTab
                                                        Else
                                                            strCriteria = strCriteria & strFilePath & vbTab & FinalFile & vbTab
                                                        End If

                                                    End If
                                                End If
                                            End If


                                        End If

                                    ElseIf UCase(Trim(rsRotation.Fields(colIndex).Name)) = UCase(Trim("FileName")) Then
                                        If Not IsDBNull(rsRotation.Fields(colIndex).Value) Then

                                            If Not fileflag Then
                                                strFilePath = CStr(rsRotation.Fields(colIndex).Value)
                                                If Trim(strFilePath) <> "" Then
                                                    If InStr(1, strFilePath, "$DataPath$", CompareMethod.Text) > 0 Then
                                                        strFilePath = Replace(strFilePath, "$DataPath$", data_folder_path, 1, -1, vbTextCompare)
                                                    End If
                                                    If fso.FileExists(strFilePath) Then
                                                        FinalFile = fso.GetFileName(strFilePath)
                                                        fileflag = True
                                                        If Val(Mid(year_folder_Chk, 1, 4)) >= 2021 Then
                                                            strCriteria = strCriteria & strFilePath & vbTab
                                                        Else
                                                            strCriteria = strCriteria & strFilePath & vbTab & FinalFile & vbTab
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If

                                    ElseIf UCase(Trim(rsRotation.Fields(colIndex).Name)) = UCase(Trim("FilePath3")) Then
                                        If Not IsDBNull(rsRotation.Fields(colIndex).Value) Then

                                            If Not fileflag Then
                                                strFilePath = CStr(rsRotation.Fields(colIndex).Value)
                                                If Trim(strFilePath) <> "" Then
                                                    If InStr(1, strFilePath, "$DataPath$", CompareMethod.Text) > 0 Then
                                                        strFilePath = Replace(strFilePath, "$DataPath$", data_folder_path, 1, -1, vbTextCompare)
                                                    End If
                                                    If fso.FileExists(strFilePath) Then
                                                        FinalFile = fso.GetFileName(strFilePath)
                                                        fileflag = True

                                                        If Val(Mid(year_folder_Chk, 1, 4)) >= 2021 Then
                                                            strCriteria = strCriteria & strFilePath & vbTab
                                                        Else
                                                            strCriteria = strCriteria & strFilePath & vbTab & FinalFile & vbTab
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If

                                        ' If no existing file was found by the time FilePath3 is
                                        ' read, empty placeholders are written. That is one tab
                                        ' from 2021 on and two before, so later columns keep their
                                        ' positions.
                                        If Not fileflag Then
                                            If Val(Mid(year_folder_Chk, 1, 4)) >= 2021 Then
                                                strCriteria = strCriteria & vbTab
                                            Else
                                                strCriteria = strCriteria & vbTab & vbTab
                                            End If

                                        End If

                                    ElseIf UCase(Trim(rsRotation.Fields(colIndex).Name)) = UCase(Trim("MISNAME")) Then

                                    ElseIf UCase(Trim(rsRotation.Fields(colIndex).Name)) = UCase(Trim("sort_priority_temp")) Then

                                    Else
                                        ' MISNAME and sort_priority_temp fall into empty branches
                                        ' above and are never written. When a MISNAME column
                                        ' exists and holds non-blank text, a column named NAME is
                                        ' written with the MISNAME value instead.
                                        If Sort_Priority_Pos <> -1 Then
                                            If UCase(Trim(rsRotation.Fields(colIndex).Name)) = "NAME" Then
                                                If Not IsDBNull(rsRotation.Fields(Sort_Priority_Pos).Value) Then
                                                    If Trim(rsRotation.Fields(Sort_Priority_Pos).Value) <> "" Then
                                                        strMisName = CStr(rsRotation.Fields(Sort_Priority_Pos).Value)

                                                    End If

                                                End If
                                            End If
                                        End If
                                        If Trim(strMisName) <> "" Then
                                            strCriteria = strCriteria & strMisName & vbTab
                                        Else
                                            If IsDBNull(rsRotation.Fields(colIndex).Value) Then
                                                strCriteria = strCriteria & vbTab
                                            Else
                                                strCriteria = strCriteria & rsRotation.Fields(colIndex).Value & vbTab
                                            End If

                                        End If
                                        ' Cleared after every column so a MISNAME substitution
                                        ' cannot leak into the next column.
                                        strMisName = ""
                                    End If
                                Next 'The Fields ColIndex
                                ' strCriteria grows across all records and is pasted in one
                                ' operation.
                                strCriteria = strCriteria + vbCrLf

                                rsRotation.MoveNext()
                            Loop

                            ' If the text cannot be placed on the clipboard, the workbook is
                            ' closed unsaved, everything is released and nothing is shown.
                            If CommonObj.SetClipboardText(strCriteria) = False Then

                                If Not (DatabaseType And 1) = 1 Then
                                    close_adodbconnection_common(conMISDB, True)
                                    DeleteFileNew(FileName_Clnt, "GenerateReportinXl", "")
                                End If
                                conMISDB = Nothing
                                close_recordsetcommon(rsRotation, 0, 0, True)
                                xlBook.Close(False)
                                xlApp.Quit()
                                xlApp = Nothing
                                xlBook = Nothing
                                xlSheet = Nothing
                                fso = Nothing
                                Exit Sub

                            End If
                            xlSheet.Select()
                            ' The paste lands at column A of the computed start row.
                            xlSheet.Cells(SelCnt_Rows, 1).Select()

                            ' PasteSpecial_Retry pastes the clipboard as Text. On failure it takes
                            ' the same unsaved close-and-release path as a clipboard failure.
                            If Not PasteSpecial_Retry(xlSheet, Nothing, xlSheet, 0, 0, "Text") Then

                                If Not (DatabaseType And 1) = 1 Then
                                    close_adodbconnection_common(conMISDB, True)
                                    DeleteFileNew(FileName_Clnt, "GenerateReportinXl", "")
                                End If
                                conMISDB = Nothing
                                close_recordsetcommon(rsRotation, 0, 0, True)
                                xlBook.Close(False)
                                xlApp.Quit()
                                xlApp = Nothing
                                xlBook = Nothing
                                xlSheet = Nothing
                                fso = Nothing
                                Exit Sub

                            End If
                            ' The start cell is selected again after the paste.
                            xlSheet.Cells(SelCnt_Rows, 1).Select()

                        Else

                            msglog("GenerateReportinXl -Report Excel Sheet Not Found - FileName: " + FullPath_Excel + ", SheetName: " + Trim(.TextMatrix(cnt, 4)), False, True)
                        End If
                    End If ' For rsrotation.EOF=False
                    ' This Close runs for every matched row, whether or not it returned data.
                    rsRotation.Close()
                End If
            Next cnt
        End With
        ' The clipboard is cleared so the report text does not stay there after the run.
        My.Computer.Clipboard.Clear()
        If ReportFileExist Then
            ' The first worksheet is activated before Excel is shown, whichever sheet was last
            ' filled.
            xlSheet = xlBook.Worksheets(1)
            xlSheet.Activate()
            If Trim(Msg_AfterReport) <> "" Then
                ' The optional message is shown by Msg.exe from SupportPrg\Msg before Excel
                ' becomes visible.
                CheckAndShell(curdir1 & "\SupportPrg\Msg\Msg.exe", Msg_AfterReport, False, AppWinStyle.NormalFocus, -1, "")
            End If
            xlApp.Visible = True
        Else
            ' With no data written anywhere, Excel is quit without ever being shown.
            xlApp.Quit()
            If NoDataMsgNeeded Then
                ' The no-data message is shown only for these five report IDs.
                If strID = 1 Or strID = 3 Or strID = 4 Or strID = 5 Or strID = 6 Then
                    ' The year shown is built from AssYear, even when AutoGen_Year was given. Two
                    ' characters from position 8 are used, so "2016-2017" gives "17".
                    MsgWelrezo("1013", "AY", ay_First_part & "-" & Mid(AssYear, 8, 2), "")
                End If

            End If

        End If

        'Release the Objects
        If Not (DatabaseType And 1) = 1 Then
            ' Only a connection this routine opened is closed. The shared connection is merely
            ' dropped here.
            close_adodbconnection_common(conMISDB, True)
        Else
            conMISDB = Nothing
        End If
        rsRotation = Nothing
        xlApp = Nothing
        xlBook = Nothing
        xlSheet = Nothing
        fso = Nothing
        If Not (DatabaseType And 1) = 1 Then
            ' The temporary copy is deleted after its connection is closed.
            DeleteFileNew(FileName_Clnt, "GenerateReportinXl", "")
        End If

        Exit Sub
' Any runtime error closes the workbook unsaved, quits Excel and logs the description with the
' routine name.
Err_Handler:
        If Not xlBook Is Nothing Then xlBook.Close(False)
        If Not xlApp Is Nothing Then xlApp.Quit()
        xlApp = Nothing
        xlBook = Nothing
        xlSheet = Nothing
        fso = Nothing
        msglog(Err.Description & Space(10) & "GenerateReportinXl", False, True)
        If Not (DatabaseType And 1) = 1 Then
            close_adodbconnection_common(conMISDB, True)
            ' FileName_Clnt is checked because the error may come before the copy name was set.
            If FileName_Clnt <> "" Then DeleteFileNew(FileName_Clnt, "GenerateReportinXl", "")
        Else
            conMISDB = Nothing
        End If
        ' The recordset is passed to close_recordsetcommon whether or not it is open.
        close_recordsetcommon(rsRotation, 0, 0, True)
    End Sub


End Module
