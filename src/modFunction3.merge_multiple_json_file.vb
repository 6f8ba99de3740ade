' Merges the monthly JSON downloads recorded for a GST form into one annual file and imports it.
' The status string in grid cell (7, 31) of frmmain.msfg1, stored under the form's GETALL key, is
' parsed into parallel lists of file paths and entry names. Each file is then read and checked
' against the expected GSTIN, month and year. A file that passes is queued for merging; a file
' that fails, or is missing, has its entry marked REQUESTED or NOTDOWNLOADED again. The queued
' lists go to a control file that JsonToDat.exe reads to build the merged file, which in GSTANNUAL
' mode is imported into the matching return row before the status is saved with GSTSave.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Module modFunction3
	
    ''' <summary>
    ''' form_name selects the GETALL status key and the merge mode. notimported becomes True when a
    ''' listed file is missing or fails the GSTIN or period check. gstr4a_annual_xl_report switches
    ''' to the GSTR4A path, which leaves out files that have no b2b, cdnr, b2ba or cdnra section.
    ''' </summary>
    Public Sub merge_multiple_json_file(ByVal form_name As String, Optional ByRef notimported As Boolean = False, Optional ByVal gstr4a_annual_xl_report As Boolean = False)
        Dim filecnt1 As Integer
        Dim filcnt2_imp As Integer
        ' Every failure jumps to ErrHandler, which closes a file still open through inum and logs
        ' the error instead of raising it.
        On Error GoTo ErrHandler
        Dim formfile_path As String
        Dim json_merge_full_file_path As String
        Dim actual_file_path As String
        Dim infile As String
        ' inum holds the number of the file currently open and is set back to 0 after each close,
        ' so ErrHandler only closes a file that is really open.
        Dim inum As Integer
        Dim curline As String
        ' File_Paths and FpNames are pipe-joined lists kept in step: the n-th path belongs to the
        ' n-th entry name.
        Dim File_Paths As String = ""
        Dim FpNames As String = ""
        Dim field As String
        Dim DoFile As String
        Dim commandArry As String
        Dim Fso As Scripting.FileSystemObject
        Dim filecnt As Integer
        Dim fildCnt As Integer
        ' Reused as the line buffer while reading files and as the month list shown in NORECORD
        ' messages.
        Dim DoneFiles As String = ""
        ' Set once any collected entry is in DOWNLOADED state; annual GSTR2B exits without merging
        ' when only IMPORTED entries were collected.
        Dim ab_special_case As Boolean
        Dim formfile_arry() As String
        Dim file_arry() As String
        Dim FileAryValue As String
        Dim fileAryCnt As Integer
        Dim u1 As Integer
        Dim t1 As Integer
        Dim st2 As String
        Dim en2 As String
        Dim FpNamesBAL As String
        Dim doFilearry() As String
        Dim FnFileAry() As String
        Dim fileno As Integer
        Dim fileimported As Object
        Dim dataArry() As String
        Dim BalCnt As Integer
        ' Collects names of report files with no invoice sections; these are marked IMPORTED
        ' without being merged.
        Dim DataTo As String
        Fso = New Scripting.FileSystemObject
        File_Paths = ""
        DataTo = ""
        ab_special_case = False
        Dim GSTR2B_advance_ref_no As Object
        ' Expected GSTIN, read from a grid formula with all spaces removed; each file's gstin
        ' field must equal it.
        GSTR2B_advance_ref_no = VB.Replace(get_result_from_formula(frmmain.msfg1, "[GETVALF(@0.08.00.00.00.00IN22)]"), " ", "")
        ' Status string for this form: entries of the form #name$state,...,path separated by '|',
        ' where the state is the first comma field and the file path the third.
        formfile_path = getSpaceColSpecialStringValues(frmmain.msfg1.TextMatrix(7, 31), UCase(Trim(form_name)) & "GETALL", 0)
        ' Text comparison makes the test case-insensitive; any entry still waiting on a request
        ' stops the whole merge before a file is read.
        If (InStr(1, formfile_path, "$REQUESTED", 1) > 0) Or (InStr(1, formfile_path, "$NOTREQUESTED", 1) > 0) Then
            notimported = True
            If gstr4a_annual_xl_report = True Then
                MsgWelrezo("2113", "", "", "")
            Else
                MsgWelrezo("2006", "Formtag", Mid(UCase(Trim(form_name)), 5, 2), "")
            End If
            Exit Sub
        End If


        If Trim(formfile_path) <> "" Then
            formfile_arry = Split(formfile_path, "|")
            If formfile_path = "" Then
                u1 = -1
            Else
                u1 = UBound(formfile_arry)
            End If
            For t1 = LBound(formfile_arry) To u1
                If Trim(formfile_arry(t1)) <> "" Then
                    ' st2 and en2 bound the entry name between '#' and '$': for #AB$DOWNLOADED,...
                    ' st2 is 2, en2 is 4 and the name is AB.
                    st2 = CStr(InStr(1, formfile_arry(t1), "#") + 1)
                    en2 = CStr(InStr(1, formfile_arry(t1), "$"))
                    FpNamesBAL = Mid(formfile_arry(t1), st2, en2 - st2)
                    If Trim(FpNamesBAL) <> "" Then
                        ' A trailing '|' is added so the last entry's value also has an end
                        ' marker; the False flag is the read form, while the True calls further
                        ' down store a new value.
                        FileAryValue = Trim(GetOrSetArgValue(formfile_arry(t1) & "|", "#" & FpNamesBAL & "$", "|", "", False, ""))
                        file_arry = Split(FileAryValue, ",")
                        If FileAryValue = "" Then
                            fileAryCnt = -1
                        Else
                            fileAryCnt = UBound(file_arry)
                        End If

                        ' DOWNLOADED entries are merged, and annual GSTR2B also takes IMPORTED
                        ' ones; the entry needs at least three comma fields so index 2 holds the
                        ' path.
                        If (UCase(Trim(file_arry(0))) = "DOWNLOADED") Or (UCase(form_name) = "GSTR2B" And UCase(Trim(special_sw_name)) = "GSTANNUAL" And (UCase(Trim(file_arry(0))) = "IMPORTED")) Then
                            If fileAryCnt >= 2 Then
                                If UCase(Trim(file_arry(0))) = "DOWNLOADED" Then
                                    ab_special_case = True
                                End If

                                If File_Paths = "" Then
                                    File_Paths = file_arry(2)
                                    FpNames = FpNamesBAL
                                Else
                                    File_Paths = File_Paths & "|" & file_arry(2)
                                    FpNames = FpNames & "|" & FpNamesBAL
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        End If
        ' Splitting an empty string still yields one element, so the count is forced to -1 to make
        ' the later loops run zero times.
        doFilearry = Split(File_Paths, "|")
        If File_Paths = "" Then
            filecnt = -1
        Else
            filecnt = UBound(doFilearry)
        End If

        FnFileAry = Split(FpNames, "|")
        If FpNames = "" Then
            fildCnt = -1
        Else
            fildCnt = UBound(FnFileAry)
        End If

        ' Nothing to merge: the import frame is hidden, and annual GSTR2B lists the months
        ' recorded as NORECORD instead of showing the generic message.
        If Trim(File_Paths) = "" Then
            If IsFormLoaded("frmfbt", "") Then
                frmfbt.fragetimport.Visible = False
            End If

            If UCase(form_name) = "GSTR2B" And UCase(Trim(special_sw_name)) = "GSTANNUAL" And InStr(formfile_path, "NORECORD", CompareMethod.Text) > 0 Then
                DoneFiles = GetMonthBasedOnstage(form_name, "NORECORD")
                If Trim(DoneFiles) <> "" Then
                    MsgWelrezo("3073", "NoRecondMonth", DoneFiles, "")
                End If
            Else
                MsgWelrezo("2037", "", "", "")
            End If
            Exit Sub
        End If

        ' Annual GSTR2B with only IMPORTED entries is not merged again; the same NORECORD handling
        ' applies.
        If UCase(form_name) = "GSTR2B" And UCase(Trim(special_sw_name)) = "GSTANNUAL" And ab_special_case = False Then
            If InStr(formfile_path, "NORECORD", CompareMethod.Text) > 0 Then
                DoneFiles = GetMonthBasedOnstage(form_name, "NORECORD")
                If Trim(DoneFiles) <> "" Then
                    MsgWelrezo("3073", "NoRecondMonth", DoneFiles, "")
                End If
            Else
                MsgWelrezo("2037", "", "", "")
            End If
            Exit Sub
        End If

        ' Report mode rebuilds both lists inside the loop from files that carry invoice sections,
        ' while doFilearry and FnFileAry keep the full set.
        If gstr4a_annual_xl_report Then
            File_Paths = ""
            FpNames = ""
        End If

        ' Each pass reads one file, pulls the period and gstin by plain text search, and then
        ' queues the file, diverts it to DataTo, or marks its entry for another request.
        For t1 = LBound(doFilearry) To filecnt
            DoneFiles = ""
            ' Declared with initializers inside the loop, these are reset on every pass, so values
            ' from one file do not carry into the next.
            Dim JsonStartDate As String = ""
            Dim Monthcode As Object = ""
            Dim m_yrcode As Object = ""
            Dim JsonData As String = ""
            Dim gstin As Object = ""
            Dim annualfilecnt As Integer = 0
            infile = doFilearry(t1)

            If Fso.FileExists(infile) = True Then
                filecnt1 = filecnt1 + 1
                fileno = FreeFile()
                FileOpen(fileno, infile, OpenMode.Input, OpenAccess.Default, OpenShare.Shared)
                inum = fileno
                ' LineInput drops line breaks, so JsonData is the file's text joined into one line
                ' and the key searches below do not depend on line layout.
                Do While Not EOF(fileno)
                    DoneFiles = LineInput(fileno)
                    JsonData = JsonData & DoneFiles
                Loop

                FileClose(fileno)
            Else
                ' Missing file: its entry is rewritten as NOTDOWNLOADED (annual GSTR2B) or
                ' REQUESTED with the current time and saved at once, and the run later stops at
                ' the notimported check.
                fileimported = getSpaceColSpecialStringValues(frmmain.msfg1.TextMatrix(7, 31), UCase(Trim(form_name)) & "GETALL", 0)
                If UCase(form_name) = "GSTR2B" And UCase(Trim(special_sw_name)) = "GSTANNUAL" Then
                    fileimported = GetOrSetArgValue(CStr(fileimported), "#" & FnFileAry(t1) & "$", "|", "", True, "NOTDOWNLOADED," & Format(VB.Now, "dd-MMM-yyyy hh:mm:ss"))
                Else
                    fileimported = GetOrSetArgValue(CStr(fileimported), "#" & FnFileAry(t1) & "$", "|", "", True, "REQUESTED," & Format(VB.Now, "dd-MMM-yyyy HH:mm:ss"))
                End If
                frmmain.msfg1.TextMatrix(7, 31) = SetSpaceColSpecialStringValues(frmmain.msfg1.TextMatrix(7, 31), UCase(Trim(form_name)) & "GETALL", CStr(fileimported), 0)
                notimported = True
                GSTSave()
            End If
            inum = 0
            If JsonData <> "" Then
                If UCase(Trim(form_name)) = "GSTR2A" Then
                    ' Exit Sub leaves the whole merge, not just this file, and entries re-marked
                    ' in earlier passes stay saved.
                    If InStr(1, JsonData, """tcs_data"":[", 1) > 0 Then 'New Enhancement 2019 message
                        MsgWelrezo("3061", "", "", "")
                        Exit Sub
                    End If
                End If

                ' The value after fp is split as two month digits and the rest: for "fp":"052019"
                ' Monthcode is 05 and m_yrcode 2019.
                If InStr(1, JsonData, """fp"":""", 1) > 0 Then
                    JsonStartDate = Mid(JsonData, InStr(1, JsonData, """fp"":""", 1) + Len("""fp"":"""))
                    JsonStartDate = Trim(Mid(JsonStartDate, 1, InStr(1, JsonStartDate, """", 0) - 1))
                    Monthcode = Trim(Mid(JsonStartDate, 1, 2))
                    m_yrcode = Trim(Mid(JsonStartDate, 3))
                End If

                If InStr(1, JsonData, """gstin"":""", 1) > 0 Then
                    gstin = Mid(JsonData, InStr(1, JsonData, """gstin"":""", 1) + Len("""gstin"":"""))
                    ' The closing-quote search runs on the text after the opening quote, so gstin
                    ' becomes everything up to the next quote.
                    gstin = Trim(Mid(CStr(gstin), 1, InStr(1, CStr(gstin), """", 1) - 1))
                End If

                ' For annual GSTR2B, rtnprd replaces fp as the period source when it is present.
                If UCase(Trim(form_name)) = "GSTR2B" And UCase(Trim(special_sw_name)) = "GSTANNUAL" Then
                    If InStr(1, JsonData, """rtnprd"":""", 1) > 0 Then
                        JsonStartDate = Mid(JsonData, InStr(1, JsonData, """rtnprd"":""", 1) + Len("""rtnprd"":"""))
                        JsonStartDate = Trim(Mid(JsonStartDate, 1, InStr(1, JsonStartDate, """", 0) - 1))
                        Monthcode = Trim(Mid(JsonStartDate, 1, 2))
                        m_yrcode = Trim(Mid(JsonStartDate, 3))
                    End If
                End If

                ' Months 1 to 3 expect the following year: with ay_First_part 2019, month 02
                ' expects 2020 and month 05 expects 2019. A file with no period gives Val 0 and so
                ' also expects the following year.
                If Val(Monthcode) < 4 Then
                    annualfilecnt = ay_First_part + 1
                Else
                    annualfilecnt = ay_First_part
                End If
                Dim FnFile As String = ""
                ' Entry names may carry a prefix before '-'; only the part after it is turned into
                ' a month number.
                If InStr(1, FnFileAry(t1), "-", 0) > 0 Then
                    FnFile = Mid(FnFileAry(t1), InStr(1, FnFileAry(t1), "-", 0) + 1)
                Else
                    FnFile = FnFileAry(t1)
                End If

                ' A file is accepted only if GSTIN, month and year all match; otherwise its entry
                ' is re-marked like a missing file and notimported is set.
                If GSTR2B_advance_ref_no <> gstin Or Not (Val(Monthcode) = Val(RetrunMonthNumber(Trim(FnFile)))) Or Not (Val(Trim(CStr(m_yrcode))) = annualfilecnt) Then
                    fileimported = getSpaceColSpecialStringValues(frmmain.msfg1.TextMatrix(7, 31), UCase(Trim(form_name)) & "GETALL", 0)
                    If UCase(form_name) = "GSTR2B" And UCase(Trim(special_sw_name)) = "GSTANNUAL" Then
                        fileimported = GetOrSetArgValue(CStr(fileimported), "#" & FnFileAry(t1) & "$", "|", "", True, "NOTDOWNLOADED," & Format(VB.Now, "dd-MMM-yyyy hh:mm:ss"))
                    Else
                        fileimported = GetOrSetArgValue(CStr(fileimported), "#" & FnFileAry(t1) & "$", "|", "", True, "REQUESTED," & Format(VB.Now, "dd-MMM-yyyy HH:mm:ss"))
                    End If
                    frmmain.msfg1.TextMatrix(7, 31) = SetSpaceColSpecialStringValues(frmmain.msfg1.TextMatrix(7, 31), UCase(Trim(form_name)) & "GETALL", CStr(fileimported), 0)
                    GSTSave()
                    notimported = True
                Else
                    If gstr4a_annual_xl_report = True Then
                        ' A report file with none of these four section keys is counted in
                        ' filcnt2_imp and kept out of the merge lists.
                        If InStr(1, JsonData, """b2b"":", 1) = 0 And InStr(1, JsonData, """cdnr"":", 1) = 0 And InStr(1, JsonData, """b2ba"":", 1) = 0 And InStr(1, JsonData, """cdnra"":", 1) = 0 Then
                            filcnt2_imp = filcnt2_imp + 1
                            If Trim(DataTo) = "" Then
                                DataTo = FnFileAry(t1)
                            Else
                                DataTo = DataTo & "|" & FnFileAry(t1)
                            End If
                        Else
                            If Trim(File_Paths) = "" Then
                                File_Paths = doFilearry(t1)
                            Else
                                File_Paths = File_Paths & "|" & doFilearry(t1)
                            End If
                            If Trim(FpNames) = "" Then
                                FpNames = FnFileAry(t1)
                            Else
                                FpNames = FpNames & "|" & FnFileAry(t1)
                            End If
                        End If
                    End If
                End If
            End If
        Next
        ' notimported is not reset at entry, so a True passed in by the caller also ends the run
        ' here.
        If notimported = True Then
            If gstr4a_annual_xl_report = True Then
                MsgWelrezo("2113", "", "", "")
            Else
                MsgWelrezo("2006", "Formtag", Mid(UCase(Trim(form_name)), 5, 2), "")
            End If
            Exit Sub
        End If

        ' Report files without invoice sections are marked IMPORTED in a single write. If every
        ' file found on disk was of that kind, message 2118 ends the run, since nothing is left to
        ' merge.
        If gstr4a_annual_xl_report = True Then
            If filecnt1 > 0 Then
                If filcnt2_imp > 0 Then
                    dataArry = Split(DataTo, "|")
                    If DataTo = "" Then

                        BalCnt = -1
                    Else
                        BalCnt = UBound(dataArry)
                    End If
                    formfile_path = ""
                    formfile_path = getSpaceColSpecialStringValues(frmmain.msfg1.TextMatrix(7, 31), UCase(Trim(form_name)) & "GETALL", 0)
                    For t1 = LBound(dataArry) To BalCnt
                        formfile_path = GetOrSetArgValue(formfile_path, "#" & dataArry(t1) & "$", "|", "", True, "IMPORTED," & Format(VB.Now, "dd-MMM-yyyy hh:mm:ss"))
                    Next
                    frmmain.msfg1.TextMatrix(7, 31) = SetSpaceColSpecialStringValues(frmmain.msfg1.TextMatrix(7, 31), UCase(Trim(form_name)) & "GETALL", formfile_path, 0)
                    formfile_path = ""
                    GSTSave()

                    If filecnt1 = filcnt2_imp Then
                        MsgWelrezo("2118", "", "", "")
                        Exit Sub
                    End If
                End If
            End If
        End If

        ' The first occurrence of the first entry name in the first file path, compared without
        ' case, is replaced by Annual: C:\d\AB\AB.json with name AB gives C:\d\Annual\AB.json.
        json_merge_full_file_path = VB.Replace(doFilearry(LBound(doFilearry)), FnFileAry(LBound(FnFileAry)), "Annual", 1, , CompareMethod.Text)
        ' Removing an old output lets the existence check after the external run tell whether this
        ' run produced the file.
        If Fso.FileExists(json_merge_full_file_path) Then
            Fso.DeleteFile(json_merge_full_file_path, False)
        End If
        If Not Fso.FolderExists(Fso.GetParentFolderName(json_merge_full_file_path)) Then
            CreateFolderRecursive(Fso.GetParentFolderName(json_merge_full_file_path))
        End If

        ' Control file for JsonToDat.exe, holding one line with the path list and the name list
        ' separated by %$%.
        actual_file_path = Miscdb_Folder_Path & "\JSONTODAT_2amerge.txt"
        If Fso.FileExists(actual_file_path) Then
            Fso.DeleteFile(actual_file_path, False)
        End If

        fileno = FreeFile()
        FileOpen(fileno, actual_file_path, OpenMode.Output, OpenAccess.Write, OpenShare.Shared)
        inum = fileno
        PrintLine(fileno, File_Paths & "%$%" & FpNames)
        FileClose(fileno)
        inum = 0
        ' Arguments are pipe-separated: control file, merge mode, output path, then form-specific
        ' fields. GSTR2B adds the start year and ANNUAL, and GSTR2A from 2019 on adds an empty
        ' field and the year.
        If gstr4a_annual_xl_report = True Then
            commandArry = actual_file_path & "|" & "GSTR2A_MERGE" & "|" & json_merge_full_file_path & "|" & "GSTR4A"
        Else
            If UCase(form_name) = "GSTR2B" Then
                commandArry = actual_file_path & "|" & "MERGE_METHOD_2" & "|" & json_merge_full_file_path & "|" & "GSTR2B" & "|" & ay_First_part & "|" & "ANNUAL"
            Else
                If ay_First_part >= 2019 Then
                    commandArry = actual_file_path & "|" & "GSTR2A_MERGE" & "|" & json_merge_full_file_path & "|" & "" & "|" & ay_First_part
                Else
                    commandArry = actual_file_path & "|" & "GSTR2A_MERGE" & "|" & json_merge_full_file_path
                End If
            End If
        End If
        ' The converter runs hidden, and its success is judged only by whether the output file
        ' exists afterwards.
        CheckAndShell(curdir1 & "\SupportPrg\JsonToDat\JsonToDat.exe", commandArry, False, VB.AppWinStyle.Hide, 300000, "")

        If Fso.FileExists(json_merge_full_file_path) = True Then
            If IsFormLoaded("frmfbt", "") Then
                frmfbt.fragetimport.Visible = False
                ' Import runs only in GSTANNUAL mode with frmfbt loaded, and form names map to
                ' their return rows: GSTR2A to GSTR2 and GSTR4A to GSTR4.
                If special_sw_name = "GSTANNUAL" Then
                    Dim FormATuRN As String = ""
                    If UCase(Trim(form_name)) = "GSTR2A" Then
                        FormATuRN = "GSTR2"
                    ElseIf UCase(Trim(form_name)) = "GSTR2B" Then
                        FormATuRN = "GSTR2B"
                    ElseIf UCase(Trim(form_name)) = "GSTR4A" Then
                        FormATuRN = "GSTR4"
                    End If

                    Dim j As Integer = -1
                    j = GETRowNum_Group(FormATuRN, Nothing, "", Nothing)
                    ' -1 means no matching row; nothing is imported then, but the status update
                    ' below still runs.
                    If j <> -1 Then
                        If gstr4a_annual_xl_report = True Then
                            ImportGSTAllSubtable_fromJson(j, UCase(Trim(FormATuRN)), "", "WebDownAndImport", Trim(json_merge_full_file_path), False, 0, True, False, False, True, DataTo, False, False, Nothing)
                        Else
                            If UCase(Trim(form_name)) = "GSTR2B" Then
                                ' Only this call passes FnFileAry, while the report-mode call
                                ' passes DataTo with its flags set.
                                ImportGSTAllSubtable_fromJson(j, UCase(Trim(FormATuRN)), "", "WebDownAndImport", Trim(json_merge_full_file_path), False, 0, False, False, False, False, "", False, False, FnFileAry) 'voldate is used for gstr1 original month and old fp MONTH hence all are passsed false
                            Else
                                ImportGSTAllSubtable_fromJson(j, UCase(Trim(FormATuRN)), "", "WebDownAndImport", Trim(json_merge_full_file_path), False, 0, False, False, False, False, "", False, False, Nothing) 'voldate is used for gstr1 original month and old fp MONTH hence all are passsed false
                            End If
                        End If
                    End If

                    ' GSTR2B entries keep their state here. For other forms every original entry
                    ' in FnFileAry is stamped IMPORTED, including report files already marked for
                    ' having no sections.
                    If UCase(Trim(form_name)) <> "GSTR2B" Then

                        formfile_path = getSpaceColSpecialStringValues(frmmain.msfg1.TextMatrix(7, 31), UCase(Trim(form_name)) & "GETALL", 0)
                        For t1 = LBound(FnFileAry) To fildCnt
                            formfile_path = GetOrSetArgValue(formfile_path, "#" & FnFileAry(t1) & "$", "|", "", True, "IMPORTED," & Format(VB.Now, "dd-MMM-yyyy hh:mm:ss"))
                        Next
                        frmmain.msfg1.TextMatrix(7, 31) = SetSpaceColSpecialStringValues(frmmain.msfg1.TextMatrix(7, 31), UCase(Trim(form_name)) & "GETALL", formfile_path, 0)
                        GSTSave()
                    End If
                End If
            End If
        Else
            ' The converter produced no output file, so nothing is imported and no status changes.
            MsgWelrezo("3071", "form_name", UCase(Trim(form_name)), "")
        End If
        Exit Sub
' Fso is released and any open file closed before the error is logged with the method name, and
' the caller sees no exception.
ErrHandler:
        Fso = Nothing
        If inum <> 0 Then
            FileClose(inum)
        End If
        msglog(Err.Description & Space(TokenStatistics) & "merge_multiple_json_file", False, True)
    End Sub

End Module
