' Finds the first existing GST data file among candidate paths, maps month names to and from
' financial-year order, stores encrypted e-filing credentials, purges old non-ITR rows from the
' Efiling2122 table, and records upload transaction IDs. Most routines read or write cells of the
' main form's msfg1 grid, with cell (1,17) holding credentials and rows 5 to 7 holding transaction
' IDs, dates and extra info. Switches in filemodule, such as GST_Software and ay_First_part,
' choose the branches. Errors are logged through msglog and not raised, so callers receive
' whatever result was assigned before the failure.
Imports TelvaNix.Form131TDWeb.Service
Imports Microsoft.VisualBasic.DateAndTime
Imports Microsoft.VisualBasic.Strings
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Module modFunction3

    ''' <summary>
    ''' Joins the three inputs with "|", turns each doubled separator into one, and replaces the
    ''' $DataPath$ token case-insensitively with the GST data folder. It then returns the first
    ''' entry that exists as a file, so the order of the arguments sets the priority; if none
    ''' exists, it returns "".
    ''' </summary>
    Public Function GST_Filepath_from_MIS(ByVal filepath1 As String, ByVal filepath2 As String, ByVal filepath3 As String) As String
        Dim pathList() As String
        Dim upperBound As Integer
        Dim fso As Scripting.FileSystemObject
        GST_Filepath_from_MIS = ""
        On Error GoTo L0
        fso = New Scripting.FileSystemObject
        Dim idx As Integer
        Dim pathText As String
        ' At least one input must be non-blank; if all three are blank, the function returns ""
        ' without touching the file system.
        If Not Trim(filepath1) = "" Or Not Trim(filepath2) = "" Or Not Trim(filepath3) = "" Then
            pathText = filepath1 & "|" & filepath2 & "|" & filepath3
            ' A single pass collapses one pair, so inputs "", "", "x" give "||x" and then "|x".
            ' The empty first element this leaves is skipped by the non-empty check in the loop.
            pathText = Replace(pathText, "||", "|")
            pathText = Replace(pathText, "$DataPath$", filemodule.GSTdata_folder_path, , , CompareMethod.Text)
            pathList = Split(pathText, "|")
            If pathText = "" Then
                upperBound = -1
            Else
                upperBound = UBound(pathList)
            End If
            For idx = LBound(pathList) To upperBound
                If pathList(idx) <> "" Then
                    ' An entry written as "host?path" is machine-specific: the part after "?" is
                    ' used only when the part before it matches this PC's name, trimmed and
                    ' compared case-insensitively.
                    If InStr(1, pathList(idx), "?") > 0 Then
                        pathText = Mid(pathList(idx), 1, InStr(1, pathList(idx), "?") - 1)
                        If Trim(UCase(modTB.pcname())) = Trim(UCase(pathText)) Then
                            pathText = Mid(pathList(idx), InStr(1, pathList(idx), "?") + 1)
                        End If
                    Else
                        pathText = pathList(idx)
                    End If
                    ' The loop stops at the first hit, so a later candidate is checked only when
                    ' every earlier one is missing.
                    If fso.FileExists(pathText) Then
                        GST_Filepath_from_MIS = pathText
                        Exit Function
                    End If
                End If
            Next
        End If
        Exit Function
L0:
        modFunction.msglog(Err.Description & Space(10) & "GST_Filepath_from_MIS", False, True)
    End Function

    ''' <summary>
    ''' Converts a month name to its position in an April-to-March year: April gives 1, December
    ''' gives 9, January gives 10 and March gives 12. For example "Jun" parses to month 6 and
    ''' returns 3. Smonth must be text that CDate accepts inside "01-&lt;month&gt;-2018"; otherwise
    ''' the error is logged and 0 is returned.
    ''' </summary>
    Public Function Gstgetmonthpriority(ByVal Smonth As String) As Integer
        On Error GoTo L0
        Dim monthNo As Integer = Month(CDate("01-" & Smonth & "-2018"))
        If monthNo > 3 Then
            monthNo = monthNo - 3
        Else
            monthNo = monthNo + 9
        End If
        Gstgetmonthpriority = monthNo
        Exit Function
L0:
        modFunction.msglog(Err.Description & Space(10) & "Gstgetmonthpriority", False, True)
    End Function

    ''' <summary>
    ''' Reverses the month priority. For example 10 gives 10 Mod 12 = 10, which is above 9, so month
    ''' 1, January. 12 gives 0, which plus 3 is March, and 1 gives April. Values above 12 wrap
    ''' around through the Mod.
    ''' </summary>
    Private Function Gstgetmonthnamefrompriority(ByRef Smonthno As Integer) As String
        On Error GoTo L0
        Dim monthNo As Integer = Smonthno Mod 12
        If Not monthNo > 9 Then
            monthNo = monthNo + 3
        Else
            monthNo = monthNo - 9
        End If
        Gstgetmonthnamefrompriority = MonthName(monthNo, False)
        Exit Function
L0:
        modFunction.msglog(Err.Description & Space(10) & "Gstgetmonthnamefrompriority", False, True)
    End Function

    ''' <summary>
    ''' The passed PAN or GSTIN must match the identifier shown on the main form before anything is
    ''' stored; avoid_password_save can stop the save entirely. Values are written through
    ''' password_encryption mode 0 and read back through mode 1 before being compared with the plain
    ''' input.
    ''' </summary>
    Public Sub SaveEfilingPWinFile(ByVal pass_wd As String, ByVal pan_or_gstin As String, Optional ByVal User_id As String = "", Optional ByVal is_e_way_site As Boolean = False, Optional ByVal is_e_invoice_site As Boolean = False)
        On Error GoTo L0
        If avoid_password_save(False) Then
            Exit Sub
        End If
        If filemodule.GST_Software = 0 Then
            ' With GST_Software 0, the identifier is compared with txtname(6), and the password
            ' alone replaces the whole of cell (1,17).
            If UCase(Trim(pan_or_gstin)) = Trim(UCase(Replace(My.Forms.frmmain.txtname(6).Text, " ", ""))) Then
                If pass_wd <> "" Then
                    My.Forms.frmmain.msfg1.set_TextMatrix(1, 17, password_encryption(pass_wd, 0))
                End If
                setflags_forfile_edit(False)
            End If
        Else
            ' Otherwise cell (1,17) is a "|"-separated store of tagged entries, and the identifier
            ' is compared with txtname(11), with spaces removed on both sides.
            If UCase(Trim(Replace(pan_or_gstin, " ", ""))) = UCase(Trim(Replace(My.Forms.frmmain.txtname(11).Text, " ", ""))) Then
                If Trim(pass_wd) <> "" Then
                    ' The e-invoice flag takes precedence over the e-way flag; when neither is
                    ' set, the GST portal tags are used.
                    If is_e_invoice_site Then
                        ' Each tag is rewritten only when its decoded stored value differs from
                        ' the trimmed input, so saving unchanged credentials leaves the cell as it
                        ' is.
                        If Trim(password_encryption(ModProcessFormula.GetOrSetArgValue(My.Forms.frmmain.msfg1.get_TextMatrix(1, 17), "#E_INVOICE_USERID$", "|", "", False, ""), 1)) <> Trim(User_id) Then
                            My.Forms.frmmain.msfg1.set_TextMatrix(1, 17, ModProcessFormula.GetOrSetArgValue(My.Forms.frmmain.msfg1.get_TextMatrix(1, 17), "#E_INVOICE_USERID$", "|", "", True, password_encryption(User_id, 0)))
                        End If
                        If Trim(password_encryption(ModProcessFormula.GetOrSetArgValue(My.Forms.frmmain.msfg1.get_TextMatrix(1, 17), "#E_INVOICE_PASS$", "|", "", False, ""), 1)) <> Trim(pass_wd) Then
                            My.Forms.frmmain.msfg1.set_TextMatrix(1, 17, ModProcessFormula.GetOrSetArgValue(My.Forms.frmmain.msfg1.get_TextMatrix(1, 17), "#E_INVOICE_PASS$", "|", "", True, password_encryption(pass_wd, 0)))
                        End If
                    Else
                        If Not is_e_way_site Then
                            If Trim(password_encryption(ModProcessFormula.GetOrSetArgValue(My.Forms.frmmain.msfg1.get_TextMatrix(1, 17), "#GST_USERID$", "|", "", False, ""), 1)) <> Trim(User_id) Then
                                My.Forms.frmmain.msfg1.set_TextMatrix(1, 17, ModProcessFormula.GetOrSetArgValue(My.Forms.frmmain.msfg1.get_TextMatrix(1, 17), "#GST_USERID$", "|", "", True, password_encryption(User_id, 0)))
                            End If
                            If Trim(password_encryption(ModProcessFormula.GetOrSetArgValue(My.Forms.frmmain.msfg1.get_TextMatrix(1, 17), "#GST_PASS$", "|", "", False, ""), 1)) <> Trim(pass_wd) Then
                                My.Forms.frmmain.msfg1.set_TextMatrix(1, 17, ModProcessFormula.GetOrSetArgValue(My.Forms.frmmain.msfg1.get_TextMatrix(1, 17), "#GST_PASS$", "|", "", True, password_encryption(pass_wd, 0)))
                            End If
                        Else
                            If Trim(password_encryption(ModProcessFormula.GetOrSetArgValue(My.Forms.frmmain.msfg1.get_TextMatrix(1, 17), "#E_WAY_USERID$", "|", "", False, ""), 1)) <> Trim(User_id) Then
                                My.Forms.frmmain.msfg1.set_TextMatrix(1, 17, ModProcessFormula.GetOrSetArgValue(My.Forms.frmmain.msfg1.get_TextMatrix(1, 17), "#E_WAY_USERID$", "|", "", True, password_encryption(User_id, 0)))
                            End If
                            If Trim(password_encryption(ModProcessFormula.GetOrSetArgValue(My.Forms.frmmain.msfg1.get_TextMatrix(1, 17), "#E_WAY_PASS$", "|", "", False, ""), 1)) <> Trim(pass_wd) Then
                                My.Forms.frmmain.msfg1.set_TextMatrix(1, 17, ModProcessFormula.GetOrSetArgValue(My.Forms.frmmain.msfg1.get_TextMatrix(1, 17), "#E_WAY_PASS$", "|", "", True, password_encryption(pass_wd, 0)))
                            End If
                        End If
                    End If
                End If
                ' Runs whenever the identifier matches, even when the password is blank and
                ' nothing was written.
                setflags_forfile_edit(False)
            End If
        End If
        Exit Sub
L0:
        modFunction.msglog(Err.Description & Space(10) & "FrmEret_SaveEfilingPWinFile", False, True)
    End Sub

    ''' <summary>
    ''' Does nothing with GST_Software 1. Otherwise it needs a non-blank batch value below 1249 and
    ''' an existing Efiling2122 table.
    ''' </summary>
    Public Sub delete_unwanted_otherformrows_from_efiling_table(ByVal ibatch As String, ByVal TempConMIS As ADODB.Connection)
        Dim backupDone As Boolean
        On Error GoTo L0
        If filemodule.GST_Software = 1 Then
            Exit Sub
        End If
        Dim fso As Scripting.FileSystemObject = New Scripting.FileSystemObject
        Dim backupPath, sourcePath, sql As String
        Dim rs As ADODB.Recordset
        If Not Trim(ibatch) = "" And Val(ibatch) < 1249 Then
            If modTB.CheckTableExist(TempConMIS, "Efiling2122", 0) Then
                ' Bit 1 of DatabaseType selects the SQL dialect: the first query uses instr and
                ' the second uses LIKE to pick rows lacking the "ITR-" marker.
                If Not (modFunction2.DatabaseType And 1) = 1 Then
                    sql = "select * from [Efiling2122] where instr(1,ITR,'ITR-')= 0"
                Else
                    sql = "select * from [Efiling2122] where [ITR] not like 'ITR-%'"
                End If
                rs = New ADODB.Recordset
                rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
                rs.Open(sql, TempConMIS, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
                If Not rs.EOF Then
                    rs.MoveFirst()
                    Do While Not rs.EOF
                        If Not IsDBNull(rs.Fields("FilingDate").Value) Then
                            If rs.Fields("FilingDate").Value <> "" Then
                                ' A negative day difference means the filing date falls before 1
                                ' April 2021. For example, 31-Mar-2021 gives -1 and the row is
                                ' deleted, while 01-Apr-2021 gives 0 and the row is kept. Rows
                                ' with a null or empty FilingDate are never deleted.
                                If DateDiff(DateInterval.Day, CDate(VB6.Format("01-Apr-2021", "dd-mmm-yyyy")), CDate(modFunction.datevalidity(rs.Fields("FilingDate").Value, 0, 0))) < 0 Then
                                    ' Taken lazily, so no backup is made when nothing qualifies,
                                    ' and at most one per call. It copies CommonMIS.mdb only when
                                    ' DatabaseType bit 1 is clear, under a timestamped name.
                                    If Not backupDone Then
                                        backupDone = True
                                        If Not (modFunction2.DatabaseType And 1) = 1 Then
                                            sourcePath = filemodule.data_folder_path & "\OtherData\CommonMIS.mdb"
                                            backupPath = filemodule.data_folder_path & "\OtherData\CommonMIS_EFILE2122_" & Format(Now, "ddMMMyyyy_hhmmsstt") & ".bkup"
                                            If fso.FileExists(sourcePath) Then
                                                modTB.CopyFileNew(sourcePath, backupPath, True, "delete_unwanted_otherformrows_from_efiling_table", 3)
                                            End If
                                        End If
                                    End If
                                    ' Deletes through the client-side, optimistically locked
                                    ' recordset; MoveNext then continues past the deleted row.
                                    rs.Delete(ADODB.AffectEnum.adAffectCurrent)
                                End If
                            End If
                        End If
                        rs.MoveNext()
                    Loop
                End If
                rs.Close()
            End If
        End If
        rs = Nothing
        fso = Nothing
        Exit Sub
L0:
        fso = Nothing
        modFunction.msglog(Err.Description & Space(10) & "delete_unwanted_otherformrows_from_efiling_table", False, True)
        ' The error path also releases the recordset, which may still be open when the failure
        ' occurs mid-loop.
        close_recordsetcommon(rs, 0, 0, True)
    End Sub

    ''' <summary>
    ''' Records the upload transaction IDs and dates for a form in the grid, then saves the file and
    ''' notifies the web service. When DiffAssesseUpdate is True, the grid is left untouched and
    ''' only the common MIS step at the end can run.
    ''' </summary>
    Public Sub SaveTransID_Chrome(ByRef DiffAssesseUpdate As Boolean, ByRef RevisedFile_Other_Forms As Boolean, ByRef SaveStr As String, ByRef sFormname As String, ByRef FormNameNavGrid As String, ByRef AssessePanNavGrd As String, ByRef assesse_name As String)
        On Error GoTo L0
        ' SaveStr is ByRef, so the caller also sees the "&" separators turned into "|".
        SaveStr = Replace(SaveStr, "&", "|")
        Dim addlInfo, revisedTransIds, transIds As String
        If Not DiffAssesseUpdate Then
            ' Form 3CA and 3CB keep IDs in fixed cells: (5,7) and (6,6) for an original filing. A
            ' revised filing uses the "%S%form%M%...%E%" segments in (6,13) and (6,14), with the
            ' IDs comma-separated.
            If Trim(UCase(Replace(FormNameNavGrid, " ", ""))) = "FORM3CA" Or Trim(UCase(Replace(FormNameNavGrid, " ", ""))) = "FORM3CB" Then
                If Not RevisedFile_Other_Forms Then
                    My.Forms.frmmain.msfg1.set_TextMatrix(5, 7, SaveStr)
                    My.Forms.frmmain.msfg1.set_TextMatrix(6, 6, VB6.Format(Now, "dd-mmm-yyyy"))
                Else
                    revisedTransIds = Replace(SaveStr, "|", ",")
                    My.Forms.frmmain.msfg1.set_TextMatrix(6, 13, ModProcessFormula.GetOrSetArgValue(My.Forms.frmmain.msfg1.get_TextMatrix(6, 13), "%S%" & sFormname & "%M%", "%E%", "", True, revisedTransIds))
                    My.Forms.frmmain.msfg1.set_TextMatrix(6, 14, ModProcessFormula.GetOrSetArgValue(My.Forms.frmmain.msfg1.get_TextMatrix(6, 14), "%S%" & sFormname & "%M%", "%E%", "", True, VB6.Format(Now, "dd-MMM-yyyy")))
                End If
                If Not filemodule.ay_First_part < 2017 Then
                    ' Strips the word FORM from the name before passing it, so "Form3CA" becomes
                    ' "3CA"; the result is appended to (7,16) with a "|" terminator.
                    addlInfo = modFunction4.save_addl_info(Replace(UCase(FormNameNavGrid), "FORM", ""), False, 0, 0)
                    My.Forms.frmmain.msfg1.set_TextMatrix(7, 16, My.Forms.frmmain.msfg1.get_TextMatrix(7, 16) & addlInfo & "|")
                End If
                modFunction4.SendDetailsToWebService(sFormname)
                setflags_forfile_edit(False)
                If filemodule.curfile <> "" Then
                    My.Forms.frmmain.saveselect(False, "", "", False)
                End If
                ' From assessment year 2018, the 3CD step is deferred through a flag when frmforms
                ' is open; otherwise it is started at once.
                If Not filemodule.ay_First_part < 2018 Then
                    If modTB.IsFormLoaded("frmforms", "") Then
                        filemodule.form3cd_flow_after_upload = True
                    Else
                        My.Forms.frmmain.ChkandCallProcessIndexes("FORM_3CD_UPLOAD", False, "", False)
                    End If
                End If
            Else
                ' Any other form is recorded only when the grid's form name matches sFormname;
                ' original IDs go to (6,7) and their date to (5,13).
                If Trim(UCase(Replace(FormNameNavGrid, " ", ""))) = Trim(UCase(sFormname)) Then
                    transIds = Replace(SaveStr, "|", ",")
                    If Not RevisedFile_Other_Forms Then
                        My.Forms.frmmain.msfg1.set_TextMatrix(6, 7, ModProcessFormula.GetOrSetArgValue(My.Forms.frmmain.msfg1.get_TextMatrix(6, 7), "%S%" & sFormname & "%M%", "%E%", "", True, transIds))
                        My.Forms.frmmain.msfg1.set_TextMatrix(5, 13, ModProcessFormula.GetOrSetArgValue(My.Forms.frmmain.msfg1.get_TextMatrix(5, 13), "%S%" & sFormname & "%M%", "%E%", "", True, VB6.Format(Now, "dd-mmm-yyyy")))
                    Else
                        My.Forms.frmmain.msfg1.set_TextMatrix(6, 13, ModProcessFormula.GetOrSetArgValue(My.Forms.frmmain.msfg1.get_TextMatrix(6, 13), "%S%" & sFormname & "%M%", "%E%", "", True, transIds))
                        My.Forms.frmmain.msfg1.set_TextMatrix(6, 14, ModProcessFormula.GetOrSetArgValue(My.Forms.frmmain.msfg1.get_TextMatrix(6, 14), "%S%" & sFormname & "%M%", "%E%", "", True, VB6.Format(Now, "dd-mmm-yyyy")))
                    End If
                    If Not filemodule.ay_First_part < 2017 Then
                        addlInfo = modFunction4.save_addl_info(Replace(UCase(FormNameNavGrid), "FORM", ""), False, 0, 0)
                        My.Forms.frmmain.msfg1.set_TextMatrix(7, 16, My.Forms.frmmain.msfg1.get_TextMatrix(7, 16) & addlInfo & "|")
                    End If
                    modFunction4.SendDetailsToWebService(sFormname)
                    setflags_forfile_edit(False)
                    If filemodule.curfile <> "" Then
                        My.Forms.frmmain.saveselect(False, "", "", False)
                    End If
                End If
            End If
        End If
        ' Wrapping both sides in "|" makes this an exact, case-insensitive list check, so
        ' "FORM10B" does not match inside "FORM10BB". It runs whatever the DiffAssesseUpdate flag.
        If InStr(1, "|FORM3CA|FORM3CB|FORM29B|FORM10B|FORM3CEB|FORM10BB|FORM29C|", "|" & sFormname & "|", CompareMethod.Text) > 0 Then
            modFunction2.SaveUploadDetailsInOtherEfilingComMIS(SaveStr, DiffAssesseUpdate, assesse_name, False, RevisedFile_Other_Forms, True)
        End If
        Exit Sub
L0:
        modFunction.msglog(Err.Description & Space(10) & "FrmEret_SaveTransID_Chrome", False, True)
    End Sub
End Module
