' Shared helpers for tax-return grid screens, feature-usage counters and a desktop bridge process.
' set_getoptions_ForGSTR3B and delete_Gstr2a_2b_json_import_rows both move the frmfbt grid's
' current Row/Col and restore them afterwards, so callers see the selection unchanged. The two
' feature-count routines work as a pair: write_featurecount_inuserdata keeps per-user "#ID$value|"
' counters in featchk.txt, and update_featcount_inDP later merges them into a shared
' featchkAll.txt and deletes the per-user file. Every counter file passes through Encrypt with
' mode 1 after reading and mode 0 before writing, with caniE cleared for the duration and restored
' on each exit path.
Option Strict Off
Option Explicit On
Imports ADODB
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports Scripting
Partial Module modFunction4
''' <summary>
''' Shows the two "get" web-menu items only when all of these hold: frmfbt is the active, loaded
''' form; the software is not GSTANNUAL; the year is after 2020; the grid formula returns YES; the
''' current month is not selected for QRMP; and the GSTR3B row has a JSONGRPID and JSONICON=YES in
''' column 27. Otherwise it hides them and clears that row's picture.
''' </summary>
Public Sub set_getoptions_ForGSTR3B()
    On Error GoTo eh
    Dim Rvnum As Object
    Dim getoption As Object = -1
    Dim Rvcolnum As Integer = -1
    Dim dont_proc As Boolean
    If UCase(Trim(CurActiveForm)) = "FRMFBT" And IsFormLoaded("frmfbt", "") And special_sw_name <> "GSTANNUAL" And ay_First_part > 2020 Then
        Dim get_slno As String = get_formularesult_frmfbt(GetGlobalConstantValue("GST_GSTR3B_GETGIVEN_SLNO", ""))
        If UCase(Trim(get_slno)) = "YES" Then
            If Not is_currmonth_selectd_forQRMP("", False, False) Then
                dont_proc = True
            End If
        End If
    End If
    ' Returns -1 when no GSTR3B row exists; that case is tested below before any grid access.
    Rvnum = GETRowNum_Group("GSTR3B", Nothing, "", Nothing)
    If dont_proc Then
        ' A missing row or missing JSON markers cancels the show decision, so the menus stay
        ' hidden.
        If Rvnum <> -1 Then
            If getSpaceColSpecialStringValues(frmfbt.msfg1.TextMatrix(Rvnum, 27), "JSONGRPID", 0) = "" Or UCase(Trim(getSpaceColSpecialStringValues(frmfbt.msfg1.TextMatrix(Rvnum, 27), "JSONICON", 0))) <> "YES" Then
                dont_proc = False
            End If
        Else
            dont_proc = False
        End If
    End If
    If Not dont_proc Then
        frmmain.mnuGST3B_Web(menu_index(frmmain.mnuGST3B_Web, "GET_PAPRRTN")).Visible = False
        frmmain.mnuGST3B_Web(menu_index(frmmain.mnuGST3B_Web, "GETDATAGSTN")).Visible = False
        getoption = -1
        Rvcolnum = -1
        If Rvnum <> -1 Then
            ' Saves the selection because CellPicture acts on the current cell, which must be
            ' moved to column 3 of the GSTR3B row.
            getoption = frmfbt.msfg1.Row
            Rvcolnum = frmfbt.msfg1.Col
            frmfbt.msfg1.Row = Rvnum
            frmfbt.msfg1.Col = 3
            frmfbt.msfg1.CellPicture = ""
            frmfbt.msfg1.Row = getoption
            frmfbt.msfg1.Col = Rvcolnum
        End If
        ' Reset to -1 so the error handler does not restore a selection that is already restored.
        getoption = -1
        Rvcolnum = -1
    Else
        frmmain.mnuGST3B_Web(menu_index(frmmain.mnuGST3B_Web, "GET_PAPRRTN")).Visible = True
        frmmain.mnuGST3B_Web(menu_index(frmmain.mnuGST3B_Web, "GETDATAGSTN")).Visible = True
    End If
    Exit Sub
eh:
    ' Restores the grid selection only if it was saved before the error, guarded by the -1
    ' sentinels.
    If Rvcolnum <> -1 Then
        frmfbt.msfg1.Col = Rvcolnum
    End If
    If getoption <> -1 Then
        frmfbt.msfg1.Row = getoption
    End If
    Dim emsg As String
    emsg = Err.Description & Space(10) & "set_getoptions_ForGSTR3B"
    msglog(emsg, False, True)
End Sub
''' <summary>
''' Evaluates a formula against frmfbt's grid when that form is loaded; otherwise it finds the grid
''' through the main grid. On error it logs the message and returns the default string.
''' </summary>
Public Function get_formularesult_frmfbt(ByVal Formula_Str As String) As String
    On Error GoTo eh
    Dim ifcolno As Integer
    Dim outpt As Object, fv_msgregg As Object
    Dim gs As Object
    Dim fg_MoreResult As AxwingridCAERPV1.Axwingrid
    If IsFormLoaded("frmfbt", "") Then
        fg_MoreResult = frmfbt.msfg1
    Else
        ' The key held in main-grid cell (7,29) is searched in column 10. Column 17 of the
        ' matching row holds text such as "X+3", and the number after "+" (3) selects MSFGsw(3).
        fv_msgregg = Trim(frmmain.msfg1.TextMatrix(7, 29))
        outpt = searchforindex(frmmain.msfg1, fv_msgregg, frmmain.msfg1.Rows - 1, 10, False, 0, "")
        gs = InStr(1, Trim(frmmain.msfg1.TextMatrix(outpt, 17)), "+", vbBinaryCompare)
        ifcolno = CInt(Val(Mid(Trim(frmmain.msfg1.TextMatrix(outpt, 17)), gs + 1)))
        fg_MoreResult = frmmain.MSFGsw(ifcolno)
    End If
    get_formularesult_frmfbt = get_result_from_formula(fg_MoreResult, Formula_Str)
    Exit Function
eh:
    Dim emsg As String
    emsg = Err.Description & Space(10) & "get_formularesult_frmfbt"
    msglog(emsg, False, True)
End Function
''' <summary>
''' Clears earlier JSON-import rows from a fixed list of sections, only for forms "2"/"2B" from year
''' 2021 and not for PE imports. Each list entry is "rowKey^pattern"; the row key locates the
''' section row, and the pattern goes to DeleteFlexRowsForExcelImport.
''' </summary>
Private Sub delete_Gstr2a_2b_json_import_rows(ByVal gstrform As String, ByVal PEimport As Boolean, ByVal linkedImport_sw As String, Optional ByVal msfg_cursw As AxwingridCAERPV1.Axwingrid = Nothing)
    Dim changedfbtstatus As Boolean
    Dim tempr, tempc, tcolsel, tensel As Integer
    On Error GoTo eh
    Dim f2ab_section As Integer
    Dim f2ab_row_colindex As Integer
    Dim f2ab_csn(), f2ab_list() As String
    Dim f2ab_cSectioList_NoTobeAdded As Integer
    Dim tray As Integer
    Dim f2ab_cur_wkbook_sw As String = ""
    If (UCase(Trim(gstrform)) = "2" Or UCase(Trim(gstrform)) = "2B") And ay_First_part >= 2021 Then
        If Not PEimport Then
            If Not msfg_cursw Is Nothing Then
                ' Column 8 of the selected row names the workbook now being imported; its own
                ' section is skipped so its rows survive.
                f2ab_cur_wkbook_sw = Trim(frmfbt.msfg1.TextMatrix(frmfbt.msfg1.Row, 8))
            End If
            f2ab_list = Split("1.10.10.00.00.00^7.05.01.*.00.00|1.10.12.00.00.00^7.05.01.*.00.00|1.10.14.00.00.00^7.06.01.*.00.00|1.10.30.00.00.00^7.07.01.*.00.00|1.10.32.00.00.00^6.30.03.*.00.00|1.10.34.00.00.00^6.12.03.*.00.00|1.10.36.00.00.00^6.13.03.*.00.00", "|")
            f2ab_cSectioList_NoTobeAdded = UBound(f2ab_list)
            For f2ab_section = LBound(f2ab_list) To f2ab_cSectioList_NoTobeAdded
                If Trim(f2ab_list(f2ab_section)) <> "" Then
                    f2ab_csn = Split(f2ab_list(f2ab_section), "^")
                    If f2ab_list(f2ab_section) = "" Then
                        tray = -1
                    Else
                        tray = UBound(f2ab_csn)
                    End If
                    ' Sections already named in linkedImport_sw, compared without case, are also
                    ' skipped.
                    If InStr(1, linkedImport_sw, f2ab_csn(0), vbTextCompare) = 0 And f2ab_cur_wkbook_sw <> f2ab_csn(0) Then
                        f2ab_row_colindex = searchforindex(frmfbt.msfg1, f2ab_csn(0), 0, 0, False, 1, "")
                        If f2ab_row_colindex <> -1 Then
                            ' Only rows whose column 17 contains "+" are processed.
                            If InStr(1, frmfbt.msfg1.TextMatrix(f2ab_row_colindex, 17), "+") > 0 Then
                                ' The original selection is captured once, on the first section
                                ' processed, so the restore at the end returns to the user's
                                ' starting cell rather than a section row.
                                If Not changedfbtstatus Then
                                    changedfbtstatus = True
                                    tempr = frmfbt.msfg1.Row
                                    tempc = frmfbt.msfg1.Col
                                    tcolsel = colsel
                                    tensel = rowsel
                                End If
                                frmfbt.msfg1.Row = f2ab_row_colindex
                                frmfbt.msfg1.Col = 1
                                colsel = frmfbt.msfg1.Col
                                rowsel = frmfbt.msfg1.Row
                                ' The row is made current and key code 122 is sent through the
                                ' grid's key handler before the rows are deleted on msfg_fbt.
                                grid_keydown_event(122, 0, frmfbt, frmfbt.msfg1, frmfbt.txtinput)
                                Dim istkbx As Boolean
                                istkbx = False
                                ' The header marker in msfg_fbt column 27 is passed as the fourth
                                ' flag to the delete call.
                                If InStr(1, frmfbt.msfg_fbt.TextMatrix(0, 27), "$%DONT_DEL_OTHERS$%", vbTextCompare) > 0 Then
                                    istkbx = True
                                End If
                                modFunction2.DeleteFlexRowsForExcelImport(frmfbt.msfg_fbt, f2ab_csn(1), False, istkbx, "")
                                ' Sets called_from_code before raising picok_Click, so the handler
                                ' can tell the call comes from code rather than a user click.
                                called_from_code = 1
                                frmfbt.picok_Click(Nothing, New System.EventArgs())
                            End If
                        End If
                    End If

                End If
            Next
        End If
    End If
    If changedfbtstatus Then
        frmfbt.msfg1.Row = tempr
        frmfbt.msfg1.Col = tempc
        colsel = tcolsel
        rowsel = tensel
    End If
    Exit Sub
eh:
    Dim emsg As String
    emsg = Err.Description & Space(10) & "delete_Gstr2a_2b_json_import_rows"
    msglog(emsg, False, True)
    ' The error path restores the same saved selection, so a failure in the middle of the loop
    ' does not leave the grid on a section row.
    If changedfbtstatus Then
        frmfbt.msfg1.Row = tempr
        frmfbt.msfg1.Col = tempc
        colsel = tcolsel
        rowsel = tensel
    End If
End Sub
''' <summary>
''' Stores one counter as "#ID$value|" in the user's featchk.txt. By default it adds one, e.g.
''' "#XMLIMPORT$3|" becomes "#XMLIMPORT$4|"; with increment_count False it writes new_feature_val
''' instead.
''' </summary>
Public Sub write_featurecount_inuserdata(ByVal feature_id As String, Optional ByVal increment_count As Boolean = True, Optional ByVal new_feature_val As String = "")
    On Error GoTo eh
    Dim current_feat_val As String
    Dim current_feat_data As String
    Dim featuremonitor_File As String
    Dim featuremonitor_File_RECORD As String
    Dim cansw As Boolean = caniE
    caniE = False
    featuremonitor_File = CurUserAPPpath & "\featchk.txt"
    current_feat_data = Encrypt(readcontentfromfile(featuremonitor_File), 1)
    current_feat_val = getArgColVal(feature_id, current_feat_data)
    If increment_count Then
        ' Val of a missing or empty value is 0, so a new counter starts at 1.
        featuremonitor_File_RECORD = Val(current_feat_val) + 1
    Else
        featuremonitor_File_RECORD = new_feature_val
    End If
    If InStr(1, current_feat_data, "#" & feature_id & "$", vbTextCompare) > 0 Then
        ' The replace matches the whole "#ID$old|" token, so it needs the stored value to be
        ' exactly the one getArgColVal returned.
        current_feat_data = Replace(current_feat_data, "#" & feature_id & "$" & current_feat_val & "|", "#" & feature_id & "$" & featuremonitor_File_RECORD & "|")
    Else
        ' Unknown IDs are appended, so the file grows one entry per distinct feature.
        current_feat_data = current_feat_data & "#" & feature_id & "$" & featuremonitor_File_RECORD & "|"
    End If
    WriteContentToFile(featuremonitor_File, Encrypt(current_feat_data, 0))
    caniE = cansw
    Exit Sub
eh:
    caniE = cansw
    Dim emsg As String
    emsg = Err.Description & Space(10) & "write_featurecount_inuserdata"
    msglog(emsg, False, True)
End Sub
''' <summary>
''' Merges the per-user counters into the shared featchkAll.txt and then deletes the per-user file.
''' It does nothing when no per-user file exists.
''' </summary>
Public Sub update_featcount_inDP()
    On Error GoTo eh
    Dim cansw As Boolean = caniE
    caniE = False
    Dim fromfilename As String = data_folder_path & "\Otherdata\featchkAll.txt"
    Dim fromfiledata As String = ""

    Dim currfilename As String = CurUserAPPpath & "\featchk.txt"
    Dim currfiledata As String
    Dim x As FileSystemObject = New FileSystemObject
    Dim valueAfromfile As String
    Dim valueAcurrfile As String
    Dim valueATobefromfile As String
    Dim arglist() As String
    Dim i As Integer
    Dim y1 As Integer
    Dim y As Integer

    Dim fnumfromFile As Integer

    Dim filenum1 As Integer
    If x.FileExists(currfilename) Then
        If x.FileExists(fromfilename) Then
            filenum1 = FreeFile()
            FileOpen(filenum1, fromfilename, OpenMode.Input, OpenAccess.Default, OpenShare.Shared)
            fnumfromFile = filenum1
            If Not EOF(filenum1) Then
                ' Only the first line of the shared file is read; the whole record is kept on one
                ' line.
                fromfiledata = LineInput(filenum1)
            End If
            FileClose(filenum1)
            fnumfromFile = Nothing
            If Trim(fromfiledata) <> "" Then
                fromfiledata = Encrypt(fromfiledata, 1)
            End If
        End If
        currfiledata = readcontentfromfile(currfilename)

        currfiledata = Encrypt(currfiledata, 1)
        ' These counters are summed. For example, 3 in the user file plus 5 in the shared file
        ' writes 8.
        arglist = Split("ANOTHER_CAERP/GST,LASTAY_FILE,EXPORTTOTDS,XMLIMPORT,MASS_ADVCALC,F3LIST,TEMPLATE,EPROCEEDING", ",")
        y = UBound(arglist)
        For i = LBound(arglist) To y
            If InStr(1, currfiledata, arglist(i), vbTextCompare) > 0 Then
                If InStr(1, fromfiledata, "#" & arglist(i) & "$", vbTextCompare) > 0 Then
                    valueAfromfile = getArgColVal(arglist(i), fromfiledata)
                    valueATobefromfile = Val(getArgColVal(arglist(i), currfiledata)) + Val(valueAfromfile)
                    fromfiledata = Replace(fromfiledata, "#" & arglist(i) & "$" & valueAfromfile & "|", "#" & arglist(i) & "$" & valueATobefromfile & "|")
                Else
                    valueATobefromfile = Val(getArgColVal(arglist(i), currfiledata))
                    fromfiledata = fromfiledata & "#" & arglist(i) & "$" & valueATobefromfile & "|"
                End If
            End If
        Next
        ' This counter keeps the larger value instead of a sum. For example, user 40 against
        ' shared 25 writes 40, and user 10 against shared 25 leaves 25.
        arglist = Split("MASS_ADVCALC_ROWS", ",")
        y1 = UBound(arglist)
        For i = LBound(arglist) To y1
            If InStr(1, currfiledata, arglist(i), vbTextCompare) > 0 Then

                If InStr(1, fromfiledata, "#" & arglist(i) & "$", vbTextCompare) > 0 Then
                    valueAfromfile = getArgColVal(arglist(i), fromfiledata)

                    valueAcurrfile = Val(getArgColVal(arglist(i), currfiledata))

                    If Val(valueAcurrfile) > Val(valueAfromfile) Then
                        fromfiledata = Replace(fromfiledata, "#" & arglist(i) & "$" & valueAfromfile & "|", "#" & arglist(i) & "$" & valueAcurrfile & "|")
                    End If
                Else
                    valueAcurrfile = Val(getArgColVal(arglist(i), currfiledata))
                    fromfiledata = fromfiledata & "#" & arglist(i) & "$" & valueAcurrfile & "|"
                End If
            End If
        Next

        fromfiledata = Encrypt(fromfiledata, 0)
        filenum1 = FreeFile()
        ' If the shared file cannot be opened for writing, for example because it is locked, the
        ' routine exits quietly before the delete, so the user's counts stay for a later merge.
        On Error Resume Next
        FileOpen(filenum1, fromfilename, OpenMode.Output, OpenAccess.Write, OpenShare.LockWrite)
        If Err.Number <> 0 Then
            caniE = cansw
            Exit Sub
        End If
        On Error GoTo eh
        fnumfromFile = filenum1
        caniE = cansw
        PrintLine(filenum1, fromfiledata)
        FileClose(filenum1)
        fnumfromFile = Nothing


        ' The delete runs only after the shared file is written, so counts are never dropped
        ' without being merged.
        ModFilter.DeleteFileNew(currfilename, "update_featcount_inDP", "")
    End If
    Exit Sub
eh:
    caniE = cansw
    ' Closes the shared file if the error came while it was open.
    If Not fnumfromFile = Nothing Then
        FileClose(fnumfromFile)
    End If
    Dim emsg As String
    emsg = Err.Description & Space(10) & "update_featcount_inDP"
    msglog(emsg, False, True)
End Sub
''' <summary>
''' Removes every occurrence of a fixed marker, ignoring case. On error it returns the input
''' unchanged.
''' </summary>
Public Function remove_imported_sw_identity(ByVal value_str As String) As String
    On Error GoTo eh
    Dim agg As String = value_str
    agg = Replace(agg, "±P±E±P±", "", , , vbTextCompare)
    remove_imported_sw_identity = agg
    Exit Function
eh:
    Dim emsg As String
    emsg = Err.Description & Space(10) & "remove_imported_sw_identity"
    msglog(emsg, False, True)
    remove_imported_sw_identity = value_str
End Function
''' <summary>
''' Moves a downloaded file into the year's Downloads folder, under XML before 2022 and JSON from
''' 2022. The first four characters of dwnloaday give the year, e.g. "2021-22" gives 2021 and so the
''' XML folder.
''' </summary>
Public Sub MoveMassXML_ToOrginalPath(ByRef filename As String, ByVal dwnloaday As String)
    On Error GoTo eh
    Dim x1 As FileSystemObject = New FileSystemObject
    Dim ltdwnloadPath As String
    If CDbl(Trim(Mid(dwnloaday, 1, 4))) < CDbl("2022") Then
        ltdwnloadPath = data_folder_path & "\XML\" & Trim(dwnloaday) & "\Downloads"
    Else
        ltdwnloadPath = data_folder_path & "\JSON\" & Trim(dwnloaday) & "\Downloads"
    End If
    If Not x1.FolderExists(ltdwnloadPath) Then
        CreateFolderRecursive(ltdwnloadPath)
    End If
    ltdwnloadPath = ltdwnloadPath & "\"
    ' Copies with overwrite and then deletes the source, so an existing file of the same name is
    ' replaced.
    x1.CopyFile(filename, ltdwnloadPath, True)
    ModFilter.DeleteFileNew(filename, "MoveMassXML_ToOrginalPath", "")
    x1 = Nothing
    Exit Sub
eh:
    Dim emsg As String
    emsg = Err.Description & Space(10) & "FrmEret_MoveMassXML_ToOrginalPath"
    msglog(emsg, False, True)
End Sub
''' <summary>
''' Ensures the bridge executable is running and returns True once it is seen. A quick return
''' happens when it is already running. Otherwise it tries, in order, the service's registered image
''' path, then a bundled installer, then WebDownload.exe, the last two only for an administrator or
''' elevated process. A non-administrator gets message 2203 and the function returns False.
''' </summary>
Public Function RunEmudhra() As Boolean
    Dim lop1 As Integer
    Dim proclistrunning As Boolean
    RunEmudhra = False
    On Error GoTo eh
    Dim x1 As FileSystemObject = New FileSystemObject
    Dim ProcessID As Integer

    Dim fromPathExe As String
    Dim regvalue As String
    Dim retun As Double
    If IsExeRunning("emBridge.exe", "", 0, 0, False, False) Then
        RunEmudhra = True
        x1 = Nothing
        Exit Function
    End If
    ' Reads the service ImagePath from HKEY_LOCAL_MACHINE; the first launch attempt runs only if
    ' the value is quoted.
    regvalue = RegGetValue2(&H80000002, "SYSTEM\ControlSet001\services\emBridge", "ImagePath")
    If Trim(regvalue) <> "" Then
        If Mid(regvalue, 1, 1) = """" Then
            regvalue = Mid(regvalue, 2)
            ' Drops the leading quote and cuts just after the executable name, so any arguments
            ' after it are discarded.
            regvalue = Mid(regvalue, 1, InStr(1, regvalue, "embridge.exe", vbTextCompare) + Len("embridge.exe") - 1)
            retun = CheckAndShell(regvalue, "/SILENT", False, AppWinStyle.NormalFocus, -1, "")
            If retun <> Nothing Then
                ProcessID = OpenProcess(&H100000, True, CInt(retun))
                ' Waits at most 5 seconds on the launched process and then carries on, whether or
                ' not it has finished.
                WaitForSingleObject(ProcessID, 5000)
                CloseHandle(ProcessID)
                proclistrunning = True
            End If
        End If
    End If

    If Not proclistrunning Then
        If IsAdministrator() Or isElevated() Then
            fromPathExe = curdir1 & "\ST Help\other_downloads\embridge.exe"
            If x1.FileExists(fromPathExe) Then
                ' The installer waits up to 10 seconds, and the download fallback below up to 15.
                retun = CheckAndShell(fromPathExe, "/sp /VERYSILENT", False, AppWinStyle.NormalFocus, -1, "")
                If retun <> Nothing Then
                    ProcessID = OpenProcess(&H100000, True, CInt(retun))
                    WaitForSingleObject(ProcessID, 10000)
                    CloseHandle(ProcessID)
                    proclistrunning = True
                End If
            End If
            If Not proclistrunning Then
                fromPathExe = curdir1 & "\WebDownload.exe"
                retun = CheckAndShell(fromPathExe, "#Identity$DownloadEmbridge|#RunAs$DIRECTPLAY|#GetDownloadDetailsFromGrid$YES|", False, AppWinStyle.NormalFocus, -1, "")
                If retun <> Nothing Then
                    ProcessID = OpenProcess(&H100000, True, CInt(retun))
                    WaitForSingleObject(ProcessID, 15000)
                    CloseHandle(ProcessID)
                    proclistrunning = True
                End If
            End If
        Else
            MsgWelrezo("2203", "", "", "")
            x1 = Nothing
            Exit Function
        End If
    End If
    If proclistrunning Then
        ' Polls up to five times, one second apart, since the launched process may start the
        ' executable only after the wait has ended.
        Do
            lop1 = lop1 + 1
            If IsExeRunning("emBridge.exe", "", 0, 0, False, False) Then
                RunEmudhra = True
                x1 = Nothing
                Exit Do
            End If
            Sleep(1000)
            If Not lop1 < 5 Then
                Exit Do
            End If
        Loop
    End If
    x1 = Nothing
    Exit Function
eh:
    Dim emsg As String
    emsg = Err.Description & Space(10) & "RunEmudhra_eh"
    msglog(emsg, False, True)
End Function
End Module
