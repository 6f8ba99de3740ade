' Decides whether a client tax file may be opened by checking its extension, then reading its
' fixed-length records with FileGet and decoding fields through Encrypt(…, 1). The checks run in a
' fixed order: extension, header marker, assessment-year age, installed old-AY data, exact AY for
' export and imports, status type, file version, PAN and lock state, child file, then password;
' the first failing check ends the call with False. How a failure is reported depends on the
' shared mode flags ExportDataToTDS and importall and on FirmImport and PanFilesearch: a message
' string, a row in an import or restore grid, a dialog, or nothing. The shared flag caniE is saved
' on entry, cleared while fields are decoded and put back, while ChkFile tracks the open file
' number so err1 can close it. Side results such as PanNum, FirmDetails, childfilepath,
' recreationReqd and FileInUse come back through ByRef parameters.
Imports System.Security.Cryptography.RIPEMD160
Imports System.ServiceModel
Imports System.Security.Cryptography
Imports System.ServiceModel.Security
Imports System.IO
Imports System.Security.Permissions
Imports System.Data.OleDb
Imports ADODB
Imports Microsoft.Win32
Imports SARALLibrary
Imports SARALTaxService
Imports TelvaNix.ModFilter
Partial Friend Class frmmain
    Inherits System.Windows.Forms.Form

#Region "Checking file for Open"
    ''' <summary>
    ''' Returns True when the file passes every check that applies to the current mode. FirmImport
    ''' and PanFilesearch make the checks silent and open the file shared; frm_recreatemis with
    ''' mispangrd and Efilpangrd checks the file's PAN; ShowPasswordWindow = 1 defers the password
    ''' prompt to the caller; a non-zero AvoidPasswordChk skips the password step.
    ''' </summary>
    Function checkFileforOpen(ByVal filename As String, ByRef sav_dlg_clkd As String, ByRef Silent As Boolean, _
          Optional ByRef ShowPasswordWindow As Byte = 0, Optional ByRef MsgString As String = "", _
          Optional ByRef FirmImport As Boolean = False, _
          Optional ByRef FirmDetails As Object = Nothing, _
          Optional ByVal AvoidPasswordChk As Byte = 0, _
          Optional ByRef PanFilesearch As Boolean = False, Optional ByRef PanNum As String = "", _
          Optional ByRef FileInUse As Boolean = False, _
          Optional ByVal aychange As Boolean = False, Optional ByVal frm_openselect As Boolean = False, Optional ByRef childfilepath As String = "", _
          Optional ByRef tflag As Boolean = False, _
          Optional ByVal frm_recreatemis As Boolean = False, Optional ByRef mispangrd As winhidegrid = Nothing, _
          Optional ByRef Efilpangrd As winhidegrid = Nothing, Optional ByRef recreationReqd As Boolean = False, Optional eFilingTbl As String = "") As Boolean
        ' Any runtime error, including a failed FileOpen on a locked file, jumps to err1, which
        ' reports it by mode and returns False.
        On Error GoTo err1
        Dim next_str, tmp_val As String
        ' cli_info is the single record buffer that every FileGet fills; btempclientinfo keeps the
        ' record read before the extra skips so it can be restored for the password step.
        Dim cli_info, btempclientinfo As client_info
        cli_info = New client_info
        Dim str_val, temp, temp1, MISCategoryStr As String
        Dim tml, ChkFile, RetVal, InstFileIdx As Integer
        Dim old_status As Boolean
        Dim tmp_AYstr As String
        Dim Fsoprocessfile As Scripting.FileSystemObject
        Dim FreeFileIdx As Integer
        Dim MCDGrd As AxwingridCAERPV1.Axwingrid
        Dim grdRowFlag As Byte
        Dim RowIndex As Integer
        Fsoprocessfile = New Scripting.FileSystemObject
        MISCategoryStr = ""
        ' The incoming caniE is kept so it can be put back after the code turns it off to decode
        ' fields, both on the normal path and in err1.
        old_status = caniE

        '***For encryption
        FreeFileIdx = FreeFile()
        Dim AppName As String
        ' AppName is only used in the update prompts of the version check.
        If GST_Software = 1 Then
            AppName = "Welrezo GST"
        Else
            AppName = "Welrezo CA-ERP"
        End If
        '*****
        '********Code added for BULK IMPORT utility
        checkFileforOpen = True
        ' The bulk import grid is looked up once; it is written only when importall is 2 or 3,
        ' with the reason in column 1 of the current row and "1" in column 2.
        MCDGrd = Me.Controls("PyMassImprtGrd")
        ' A path containing AutorecoverStr skips the extension test and goes straight to the
        ' header checks.
        If InStr(1, filename, AutorecoverStr, vbTextCompare) = 0 Then
            ' The extension must match the build: the GST build (GST_Software = 1) accepts only
            ' .wgst, the income-tax build rejects .wgst. And binds tighter than Or, so each half
            ' pairs one build with its rule. Example: report.tax is refused in the GST build, and
            ' client.wgst is refused in the income-tax build.
            If ((GST_Software = 1 And (UCase(Trim(Fsoprocessfile.GetExtensionName(filename))) <> UCase("wgst"))) Or _
                GST_Software = 0 And (UCase(Trim(Fsoprocessfile.GetExtensionName(filename))) = UCase("wgst"))) Then
                ' Firm import and PAN search refuse silently; every other mode gets the reason
                ' where it reads it.
                If FirmImport = False And PanFilesearch = False Then
                    If ExportDataToTDS = 1 Then
                        If GST_Software = 1 Then
                            MsgString = "Not a valid Welrezo GST file!"
                        Else
                            MsgString = "Not a valid Welrezo income-tax file!"
                        End If
                    Else
                        ' importall selects the calling utility: 2 or 3 writes to the bulk grid, 5
                        ' to the XML file list (column 3 set to 1), 8 appends a row to the restore
                        ' grid, 9 fills MsgString; any other value is an interactive open.
                        If importall = 2 Or importall = 3 Then
                            If GST_Software = 1 Then
                                MCDGrd.set_TextMatrix(MCDGrd.Row, 1, "Not a valid Welrezo GST file!")
                            Else
                                MCDGrd.set_TextMatrix(MCDGrd.Row, 1, "Not a valid Welrezo income-tax file!")
                            End If
                            MCDGrd.set_TextMatrix(MCDGrd.Row, 2, "1")
                        ElseIf importall = 5 Then
                            If GST_Software = 1 Then
                                MsfgInter(grdXMLFileList).set_TextMatrix(MsfgInter(grdXMLFileList).Row, 2, "Not a valid GST file!")
                            Else
                                MsfgInter(grdXMLFileList).set_TextMatrix(MsfgInter(grdXMLFileList).Row, 2, "Not a valid CA-ERP file!")
                            End If
                            MsfgInter(grdXMLFileList).set_TextMatrix(MsfgInter(grdXMLFileList).Row, 3, 1)
                        ElseIf importall = 8 Then
                            ' The restore grid gets a new empty row each time, and the reason goes
                            ' into column 1 of that last row.
                            frmmisrestore.MSFG_dele_Rows.AddItem("")
                            If GST_Software = 1 Then
                                frmmisrestore.MSFG_dele_Rows.set_TextMatrix(frmmisrestore.MSFG_dele_Rows.Rows - 1, 1, "Not a valid Welrezo GST file!")
                            Else
                                frmmisrestore.MSFG_dele_Rows.set_TextMatrix(frmmisrestore.MSFG_dele_Rows.Rows - 1, 1, "Not a valid Welrezo income-tax file!")
                            End If
                        ElseIf importall = 9 Then   '******Code added for LMS utility
                            If GST_Software = 1 Then
                                MsgString = "Not a valid GST file!"
                            Else
                                MsgString = "Not a valid CA-ERP file!"
                            End If
                        Else
                            ' Only a .tax file in the GST build or a .wgst file in the income-tax
                            ' build gets the offer to open it in a separate process from curdir1;
                            ' the .wgst case passes the name with the "#Type$GST|" prefix. Other
                            ' wrong extensions are refused with no dialog.
                            If GST_Software = 1 Then
                                If UCase(Trim(Fsoprocessfile.GetExtensionName(filename))) = UCase("tax") Then
                                    RetVal = MsgWelrezo("1674", "", "", "")
                                    ' 6 is the Yes answer. The file is handed to a new TelvaNix.exe
                                    ' process instead of being opened here.
                                    If RetVal = vbYes Then
                                        Call ShellExecute(Me.Handle.ToInt32, "Open", curdir1 & "\TelvaNix.exe", filename, "", SW_SHOWNORMAL)
                                    End If
                                End If
                            Else
                                If UCase(Trim(Fsoprocessfile.GetExtensionName(filename))) = UCase("wgst") Then
                                    RetVal = MsgWelrezo("1675", "", "", "")
                                    If RetVal = vbYes Then
                                        Call ShellExecute(Me.Handle.ToInt32, "Open", curdir1 & "\TelvaNix.exe", "#Type$GST|" & filename, "", SW_SHOWNORMAL)
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
                ' Every early exit follows the same cleanup: return False, restore caniE, close
                ' the file number and, when sav_dlg_clkd is "no", call setflags_forfile_edit(0).
                checkFileforOpen = False
                caniE = old_status
                FileClose(FreeFileIdx)
                If sav_dlg_clkd = "no" Then setflags_forfile_edit(0)
                Exit Function
            End If
        End If

        ' Firm import and PAN search open the file shared; a normal open uses LockWrite, so a
        ' conflicting lock makes FileOpen fail and the error is handled in err1. The record length
        ' is Len(cli_info), so each FileGet with -1 reads the next whole record.
        If FirmImport = True Or PanFilesearch = True Then
            FileOpen(FreeFileIdx, filename, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared, Len(cli_info))
        Else
            FileOpen(FreeFileIdx, filename, OpenMode.Binary, OpenAccess.Read, OpenShare.LockWrite, Len(cli_info))
        End If
        ' ChkFile mirrors the open file number and is set back to 0 whenever the file is closed,
        ' so err1 never closes it a second time.
        ChkFile = FreeFileIdx
        '******
        FileGet(FreeFileIdx, cli_info, -1)
        caniE = False
        ' The decoded header marker must contain CLIENT or WELREZO. Any other file is rejected as
        ' not a tax file.
        If InStr(1, UCase(Trim(Encrypt(cli_info.windowname, 1))), "CLIENT") <= 0 And InStr(1, UCase(Trim(Encrypt(cli_info.windowname, 1))), "WELREZO") <= 0 Then     'For Losing  C/CA/DIR   sign
            If FirmImport = False And PanFilesearch = False Then
                If ExportDataToTDS = 1 Then
                    MsgString = "Not a valid Welrezo income-tax file!"
                Else
                    If importall = 2 Or importall = 3 Then  '******Code added for BULK IMPORT utility
                        MCDGrd.set_TextMatrix(MCDGrd.Row, 1, "Not a valid Welrezo income-tax file!")
                        MCDGrd.set_TextMatrix(MCDGrd.Row, 2, "1")
                    ElseIf importall = 5 Then   '******Code added for EFILING IMPORT utility
                        MsfgInter(grdXMLFileList).set_TextMatrix(MsfgInter(grdXMLFileList).Row, 2, "Not a valid CA-ERP file!")
                        MsfgInter(grdXMLFileList).set_TextMatrix(MsfgInter(grdXMLFileList).Row, 3, 1)
                    ElseIf importall = 8 Then   '****Code added for tax file restore
                        frmmisrestore.MSFG_dele_Rows.AddItem("")
                        frmmisrestore.MSFG_dele_Rows.set_TextMatrix(frmmisrestore.MSFG_dele_Rows.Rows - 1, 1, "Not a valid Welrezo income-tax file!")
                    ElseIf importall = 9 Then   '******Code added for LMS utility
                        MsgString = "Not a valid CA-ERP file!"
                    Else
                        MsgWelrezo("572", "", "", "")
                    End If
                End If
            End If
            checkFileforOpen = False
            caniE = old_status
            FileClose(FreeFileIdx)
            ChkFile = 0
            If sav_dlg_clkd = "no" Then setflags_forfile_edit(0)
            Exit Function
        Else
            '*************
            tml = Val(Mid(Encrypt(cli_info.formulaflow, 1), 1, 4))

            '****Code modified for BULK IMPORT utility and EFILING UTILITY
            If (aychange = False And Val(Mid("2024-2025", 1, 4)) - Val(Mid(Encrypt(cli_info.formulaflow, 1), 1, 4)) >= 10) Or _
                (aychange = True And Val(Mid("2024-2025", 1, 4)) - Val(Mid(Encrypt(cli_info.formulaflow, 1), 1, 4)) >= 11) Then
                If FirmImport = False And PanFilesearch = False Then
                    ' tmp_AYstr is the oldest AY named in message 1018: 2024 - 9 and 2025 - 9 give
                    ' "2015-2016".
                    tmp_AYstr = CStr(Val(Mid("2024-2025", 1, 4)) - 9) & "-" & CStr(Val(Mid("2024-2025", 6)) - 9)
                    ' Year 0 means the field did not decode to a year, so the file is reported as
                    ' invalid rather than as an old AY; e-filing import (importall 5) gets no grid
                    ' message in that case.
                    If Val(Mid(Encrypt(cli_info.formulaflow, 1), 1, 4)) = 0 Then
                        If ExportDataToTDS = 1 Then
                            MsgString = "Not a valid Welrezo income-tax file!"
                        Else
                            If importall = 2 Or importall = 3 Then
                                MCDGrd.set_TextMatrix(MCDGrd.Row, 1, "Not a valid Welrezo income-tax file!")
                                MCDGrd.set_TextMatrix(MCDGrd.Row, 2, "1")
                            ElseIf importall = 8 Then   '****Code added for tax file restore
                                frmmisrestore.MSFG_dele_Rows.AddItem("")
                                frmmisrestore.MSFG_dele_Rows.set_TextMatrix(frmmisrestore.MSFG_dele_Rows.Rows - 1, 1, "Not a valid Welrezo income-tax file!")
                            ElseIf importall = 9 Then   '******Code added for LMS utility
                                MsgString = "Not a valid CA-ERP file!"
                            Else
                                MsgWelrezo("572", "", "", "")
                            End If
                        End If
                    Else
                        If ExportDataToTDS = 1 Then
                            MsgString = "Tax file is of different AY - " & Encrypt(cli_info.formulaflow, 1)
                        Else
                            If importall = 5 Then   '******Code added for EFILING IMPORT utility
                                MsfgInter(grdXMLFileList).set_TextMatrix(MsfgInter(grdXMLFileList).Row, 2, "Tax file is of different AY - " & Encrypt(cli_info.formulaflow, 1))
                                MsfgInter(grdXMLFileList).set_TextMatrix(MsfgInter(grdXMLFileList).Row, 3, 1)
                            Else
                                If importall = 2 Or importall = 3 Then  '******Code added for BULK IMPORT utility
                                    ' Bulk import reports the expected year from ay_First_part and
                                    ' AssYear rather than the file's own AY.
                                    MCDGrd.set_TextMatrix(MCDGrd.Row, 1, "The file is not of the A.Y. " & ay_First_part - 1 & _
                                                    ". Only files of A.Y." & Val(Mid(AssYear, 6)) - 1 & " can be Imported.")
                                    MCDGrd.set_TextMatrix(MCDGrd.Row, 2, "1")
                                ElseIf importall = 9 Then   '******Code added for LMS utility
                                    MsgString = "Tax file is of different AY - " & Encrypt(cli_info.formulaflow, 1)
                                Else
                                    MsgWelrezo("1018", "L_AY", tmp_AYstr, "")
                                End If
                            End If
                        End If
                    End If
                End If
                ' This exit runs for both the invalid-year and old-AY outcomes, and also for firm
                ' import and PAN search, which show nothing.
                checkFileforOpen = False
                caniE = old_status
                FileClose(FreeFileIdx)
                ChkFile = 0
                If sav_dlg_clkd = "no" Then setflags_forfile_edit(0)
                Exit Function
            End If
            ' Only interactive opens reach this: with setup option 2 and the OLD_AY feature
            ' unavailable, a file whose AY has no main database starts CheckAndCallFeatureExe and
            ' is refused; setflags_forfile_edit is not called on this exit.
            If ExportDataToTDS = 0 And importall <> 5 And importall <> 8 And FirmImport = False And importall <> 9 And PanFilesearch = False Then
                If InstalledSetupOption = 2 Then
                    If ChkFeatureAvailable(Me, "OLD_AY", False, False) = False Then
                        If DbMainIsMissing(Encrypt(cli_info.formulaflow, 1)) Then
                            CheckAndCallFeatureExe(Me, "OLD_AY", False, False)
                            checkFileforOpen = False
                            caniE = old_status
                            FileClose(FreeFileIdx)
                            ChkFile = 0
                            Exit Function
                        End If
                    End If
                End If
            End If

            ' Export, e-filing import, firm import and LMS need the file's AY to equal AssYear
            ' exactly, e.g. a "2023-2024" file is refused when AssYear is "2024-2025". Firm import
            ' refuses without a message.
            If ExportDataToTDS = 1 Or importall = 5 Or FirmImport = True Or importall = 9 Then   ' check the ay during export and efiling import
                tmp_val = Trim(Encrypt(cli_info.formulaflow, 1))
                If tmp_val <> AssYear Then    ' check for all ays
                    If FirmImport = False Then
                        '******Code added for EFILING IMPORT utility
                        If importall = 5 Then
                            MsfgInter(grdXMLFileList).set_TextMatrix(MsfgInter(grdXMLFileList).Row, 2, "CA-ERP file is of different AY " & tmp_val)
                            MsfgInter(grdXMLFileList).set_TextMatrix(MsfgInter(grdXMLFileList).Row, 3, 1)
                        Else
                            MsgString = "Tax file is of different AY - " & tmp_val
                        End If
                    End If
                    checkFileforOpen = False
                    caniE = old_status
                    FileClose(FreeFileIdx)
                    ChkFile = 0
                    If sav_dlg_clkd = "no" Then setflags_forfile_edit(0)
                    Exit Function
                End If
            End If

            '******Code added for EFILING IMPORT utility
            If importall = 5 Then   'added for individual and firms
                temp = Encrypt(cli_info.messages, 1)
                If UCase(Trim(temp)) <> "INDIVIDUAL" Then
                    '******Code added for EFILING IMPORT utility
                    MsfgInter(grdXMLFileList).set_TextMatrix(MsfgInter(grdXMLFileList).Row, 2, "Not an 'Individual' status file.")
                    MsfgInter(grdXMLFileList).set_TextMatrix(MsfgInter(grdXMLFileList).Row, 3, 2)
                    checkFileforOpen = False
                    caniE = old_status
                    FileClose(FreeFileIdx)
                    ChkFile = 0
                    If sav_dlg_clkd = "no" Then setflags_forfile_edit(0)
                    Exit Function
                End If
            End If
            ' Firm import proceeds only for files whose status is PARTNERSHIP FIRM and refuses
            ' silently otherwise.
            If FirmImport = True Then
                If UCase(Trim(Encrypt(cli_info.messages, 1))) <> "PARTNERSHIP FIRM" Then
                    checkFileforOpen = False
                    caniE = old_status
                    FileClose(FreeFileIdx)
                    ChkFile = 0
                    Exit Function
                End If
            End If
            ' The file version is the part of reportcolumnorder after the first hyphen with dots
            ' removed, compared as a number with Fileversion_Info without dots. Example: "X-3.2.1"
            ' gives 321; running 3.1.9 gives 319, so the file counts as newer and is refused. With
            ' no hyphen InStr gives 0 and the whole string is used.
            temp = Encrypt(cli_info.reportcolumnorder, 1)
            ' caniE is restored here, after the last header decode, so the version-refusal exit
            ' below does not restore it again.
            caniE = old_status
            temp = Mid(Trim(temp), InStr(1, Trim(temp), "-") + 1)
            temp = Replace(temp, ".", "")

            temp1 = Replace(Fileversion_Info, ".", "")
            If Val(temp1) < Val(temp) Then
                If PanFilesearch = False Then
                    If FirmImport = False Then
                        If ExportDataToTDS = 1 Then
                            MsgString = "The file you are trying to open is of new version. You are running old version of 'Welrezo CA-ERP'. Hence it is not exported."
                        Else
                            If importall = 2 Or importall = 3 Then  '******Code added for BULK IMPORT utility
                                MCDGrd.set_TextMatrix(MCDGrd.Row, 1, "The file you are trying to open is of new version. You are running old version of 'Welrezo CA-ERP'. If the file is opened, it will be corrupted.")
                                MCDGrd.set_TextMatrix(MCDGrd.Row, 2, "1")
                            ElseIf importall = 5 Then   '******Code added for EFILING IMPORT utility
                                MsfgInter(grdXMLFileList).set_TextMatrix(MsfgInter(grdXMLFileList).Row, 2, "The file you are trying to open is of new version. You are running old version of 'Welrezo CA-ERP'. If the file is opened, it will be corrupted.")
                                MsfgInter(grdXMLFileList).set_TextMatrix(MsfgInter(grdXMLFileList).Row, 3, 2)
                            ElseIf importall = 8 Then           '****code added for opening tax file(are in different path) for tax file restore
                                frmmisrestore.MSFG_dele_Rows.AddItem("")
                                frmmisrestore.MSFG_dele_Rows.set_TextMatrix(frmmisrestore.MSFG_dele_Rows.Rows - 1, 1, "The file you are trying to open is of new version. You are running old version of 'Welrezo CA-ERP'.")
                            ElseIf importall = 9 Then   '******Code added for LMS utility
                                MsgString = "The file is of new version and cannot be opened in the current copy of 'Welrezo CA-ERP' which is of old version."
                            Else
                                ' Silent suppresses only the update prompts; the refusal still
                                ' happens.
                                If Silent = False Then
                                    ' When ChkInst.txt exists in curdir1, its first line picks the
                                    ' update folder: an empty line or empty file gives
                                    ' data_folder_path\ReF, any text gives curdir1\ReF. The
                                    ' message and file name are then passed to the install prompt
                                    ' routine.
                                    If Fsoprocessfile.FileExists(curdir1 & "\ChkInst.txt") = True Then
                                        InstFileIdx = FreeFile()
                                        FileOpen(InstFileIdx, curdir1 & "\ChkInst.txt", OpenMode.Input, , OpenShare.Shared)
                                        If Not EOF(InstFileIdx) Then
                                            next_str = LineInput(InstFileIdx)
                                        End If
                                        FileClose(InstFileIdx)
                                        If next_str = "" Then
                                            str_val = data_folder_path & "\ReF"
                                        Else
                                            str_val = curdir1 & "\ReF"
                                        End If
                                        next_str = "The file you are trying to open is of new version. You are running old version of '" & AppName & "'. " & _
                                        "If the file is opened it will get corrupted." & vbCrLf & "An update of the software is found in '" & str_val & _
                                        "'. If you install the update it might be possible for you to open the file." & vbCrLf & vbCrLf & "Click" & vbCrLf & "Yes - to close the software and install the update." & vbCrLf & _
                                        "No - to install later." & vbCrLf & vbCrLf & "Note: This update was downloaded by another copy of 'Welrezo CA-ERP'."
                                        B4InstallingSaralTax(next_str, filename)
                                    Else
                                        ' Without ChkInst.txt the user is asked to download the
                                        ' update, and Yes calls mnuUpDate_click.
                                        next_str = "The file you are trying to open is of new version. You are using old version of " & AppName & "." & _
                                        Chr(13) & Chr(10) & "If the file is opened, it will get corrupted. Therefore, please update the software." & _
                                        Chr(13) & Chr(10) & "Do you want to download the update from the website?"
                                        If MsgBoxvb6(next_str, vbYesNo + vbInformation, "File Open") = MsgBoxResult.Yes Then
                                            mnuUpDate_click()
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
                ' A newer file ends the check with False in every mode, including firm import and
                ' PAN search, which show nothing.
                FileClose(FreeFileIdx)
                ChkFile = 0
                If sav_dlg_clkd = "no" Then setflags_forfile_edit(0)
                checkFileforOpen = False
                Exit Function
            End If

        End If
        ' Two more reads move to record 3, which holds the PAN (display field) in the income-tax
        ' build and the lock flag used by e-filing import.
        FileGet(FreeFileIdx, cli_info, -1)
        FileGet(FreeFileIdx, cli_info, -1)
        ' In the GST build the PAN is not read here; PAN search takes it from the 0.08 record
        ' further down, and a MIS recreation uses whatever PanNum the caller passed.
        If (PanFilesearch = True Or frm_recreatemis = True) And GST_Software = 0 Then
            caniE = False
            PanNum = UCase(Trim(Encrypt(cli_info.display, 1)))
            caniE = old_status
        End If

        ' MIS recreation: a PAN found in mispangrd is marked Y in column 2; if it is also in
        ' Efilpangrd, True is returned at once, otherwise grdRowFlag = 1 makes the code below copy
        ' the file's category into the e-filing table. A PAN missing from mispangrd returns True
        ' with recreationReqd set; an empty PAN adds a restore-grid row and returns False.
        If frm_recreatemis = True Then
            If Trim(PanNum) <> "" Then
                ' A result of -1 from SearchKeyStr3 is taken as the PAN not being in rows 0 to the
                ' last row of the grid.
                RowIndex = SearchKeyStr3(PanNum, mispangrd, 0, mispangrd.Rows - 1, -1, 0)
                If RowIndex <> -1 Then
                    mispangrd.set_TextMatrix(RowIndex, 2, "Y")
                    RowIndex = SearchKeyStr3(PanNum, Efilpangrd, 0, Efilpangrd.Rows - 1, -1, 0)
                    If RowIndex <> -1 Then
                        recreationReqd = False
                        checkFileforOpen = True
                        FileClose(FreeFileIdx)
                        ChkFile = 0
                        Exit Function
                    End If
                    grdRowFlag = 1
                    recreationReqd = False
                Else
                    recreationReqd = True
                    checkFileforOpen = True
                    FileClose(FreeFileIdx)
                    ChkFile = 0
                    Exit Function
                End If
            Else
                frmmisrestore.MSFG_dele_Rows.AddItem("")
                frmmisrestore.MSFG_dele_Rows.set_TextMatrix(frmmisrestore.MSFG_dele_Rows.Rows - 1, 1, "PAN not saved in File...")
                checkFileforOpen = False
                FileClose(FreeFileIdx)
                ChkFile = 0
                Exit Function
            End If
        End If
        ' E-filing import refuses a file whose record 3 reportrowhide field decodes to TRUE,
        ' reporting it as locked.
        If importall = 5 Then   'for locked file
            caniE = False
            temp = Encrypt(cli_info.reportrowhide, 1)
            caniE = old_status
            If UCase(temp) = "TRUE" Then
                MsfgInter(grdXMLFileList).set_TextMatrix(MsfgInter(grdXMLFileList).Row, 2, "File is locked!")
                MsfgInter(grdXMLFileList).set_TextMatrix(MsfgInter(grdXMLFileList).Row, 3, 2)
                checkFileforOpen = False
                FileClose(FreeFileIdx)
                ChkFile = 0
                If sav_dlg_clkd = "no" Then setflags_forfile_edit(0)
                Exit Function
            End If
        End If

        ' Record 4 comes next; on a normal open it is the record saved in btempclientinfo, whose
        ' col4, col5 and subwindowvalue1 feed the password step at the end.
        FileGet(FreeFileIdx, cli_info, -1)
        '***************
        If FirmImport = True Then
            caniE = False
            '******Code modified for Firm import
            If Trim(Encrypt(cli_info.in_dex, 1)) = "0.02.00.00.00.00" And (cli_info.col4 <> "") Then
                FirmDetails(4) = "YES"
            Else
                ' The scan stops at the FirmDetails(0) record, so FirmDetails(6) is only filled
                ' when its record comes earlier; with no match the loop runs to EOF and both
                ' outputs stay as they were.
                Do While Not EOF(FreeFileIdx)
                    FileGet(FreeFileIdx, cli_info, -1)
                    If Trim(Encrypt(cli_info.in_dex, 1)) = FirmDetails(0) Then
                        FirmDetails(5) = GetFileValueGivenColNum(cli_info, Val(FirmDetails(1)))
                        Exit Do
                    ElseIf Trim(Encrypt(cli_info.in_dex, 1)) = FirmDetails(2) Then
                        FirmDetails(6) = GetFileValueGivenColNum(cli_info, FirmDetails(3))
                    End If
                Loop
            End If
            caniE = old_status
        End If
        ' GST PAN search uses the same 0.02 test, else scans to the first record indexed
        ' 0.08.00.00.00.00 and takes its upper-cased rowhide field as the PAN.
        If GST_Software = 1 And PanFilesearch = True Then   '*** Pan search index 8 is added for reading PAN field.
            caniE = False
            If Trim(Encrypt(cli_info.in_dex, 1)) = "0.02.00.00.00.00" And (cli_info.col4 <> "") Then
                FirmDetails(4) = "YES"
            Else
                Do While Not EOF(FreeFileIdx)
                    FileGet(FreeFileIdx, cli_info, -1)
                    If Trim(Encrypt(cli_info.in_dex, 1)) = "0.08.00.00.00.00" Then
                        PanNum = UCase(Trim(Encrypt(cli_info.rowhide, 1)))
                        Exit Do
                    End If
                Loop
            End If
            caniE = old_status
        End If

        ' The current record is saved so cli_info can be put back after the extra reads below; the
        ' password step uses this saved record.
        btempclientinfo = cli_info
        '***********************
        If frm_openselect = True Then   '*** TelvaNix module
            If GST_Software = 0 Then
                If Not tml < 2022 Then
                    If importall = 0 And aychange = False And sampleclick = False And FirmImport = False And tflag = False Then
                        ' Seven more reads move from record 4 to record 11, which must carry index
                        ' 0.09.00.00.00.00 for its formulaflow to be used.
                        FileGet(FreeFileIdx, cli_info, -1) : FileGet(FreeFileIdx, cli_info, -1)
                        FileGet(FreeFileIdx, cli_info, -1) : FileGet(FreeFileIdx, cli_info, -1) : FileGet(FreeFileIdx, cli_info, -1) : FileGet(FreeFileIdx, cli_info, -1)
                        FileGet(FreeFileIdx, cli_info, -1)
                        caniE = False
                        If Trim(Encrypt(cli_info.in_dex, 1)) = "0.09.00.00.00.00" And (cli_info.formulaflow <> "") Then
                            ' When check_childfile_created succeeds and returns a non-empty
                            ' childfilepath, the check ends with False and the path stays in
                            ' childfilepath, except during export, where it is cleared.
                            If check_childfile_created(1, Trim(Encrypt(cli_info.formulaflow, 1)), childfilepath, MsgString, "") Then
                                If childfilepath <> "" Then
                                    checkFileforOpen = False
                                    FileClose(FreeFileIdx)
                                    ChkFile = 0
                                    If sav_dlg_clkd = "no" Then setflags_forfile_edit(0)
                                    caniE = old_status
                                    If ExportDataToTDS = 1 Then
                                        childfilepath = ""
                                    End If
                                    Exit Function
                                End If
                            End If
                        End If
                        caniE = old_status
                    End If
                End If
            End If
        Else
            ' grdRowFlag is only 1 after a MIS recreation found the PAN in mispangrd but not in
            ' Efilpangrd; the same seven reads reach record 11, and its decoded category, when
            ' present, is inserted into eFilingTbl through insert_to_efilingtable.
            If grdRowFlag = 1 Then
                If GST_Software = 0 Then
                    FileGet(FreeFileIdx, cli_info, -1) : FileGet(FreeFileIdx, cli_info, -1) : FileGet(FreeFileIdx, cli_info, -1) : FileGet(FreeFileIdx, cli_info, -1) : FileGet(FreeFileIdx, cli_info, -1)
                    FileGet(FreeFileIdx, cli_info, -1) : FileGet(FreeFileIdx, cli_info, -1)
                    caniE = False
                    If Trim(Encrypt(cli_info.in_dex, 1)) = "0.09.00.00.00.00" And (cli_info.category <> "") Then
                        MISCategoryStr = Trim(Encrypt(cli_info.category, 1))
                    End If
                    caniE = old_status
                    If Trim(MISCategoryStr) <> "" Then
                        insert_to_efilingtable(ConCommonMIS, MISCategoryStr, eFilingTbl)
                    End If
                End If
            End If
        End If
        ' cli_info goes back to the saved record before the password step, and the file is closed,
        ' so later failures leave no open file.
        cli_info = btempclientinfo
        FileClose(FreeFileIdx)
        ChkFile = 0
        ' The password step is skipped for firm import, PAN search and a non-zero
        ' AvoidPasswordChk; filepassword is cleared before it.
        If FirmImport = False And AvoidPasswordChk = 0 And PanFilesearch = False Then
            ''''this avoids Password check if file was previously opened from PAN search or BULK Import module

            filepassword = ""

            ' ShowPasswordWindow = 1 defers the prompt: a non-empty col4 returns False with
            ' MsgString "PWD" unless a message is already set, while an empty col4 falls through
            ' as success.
            If ShowPasswordWindow = 1 Then
                If cli_info.col4 <> "" Then
                    If MsgString = "" Then
                        MsgString = "PWD"
                    End If
                    Return False
                End If

            Else
                ' Otherwise ShowPasswordForm gets the stored col4, col5, subwindowvalue1 and
                ' index; a False result fails the check, and for export a default message is
                ' filled in when none was given.
                If ShowPasswordForm(cli_info.col4, cli_info.col5, cli_info.subwindowvalue1, filename, cli_info.in_dex, MsgString) = False Then
                    checkFileforOpen = False
                    If ExportDataToTDS = 1 Then
                        If MsgString = "" Then
                            MsgString = "Password protected file. Correct password was not entered."
                        End If
                    End If
                    Exit Function
                End If
            End If

        End If


        ' Reaching here means every applicable check passed, so the True set at the start is
        ' returned.
        Exit Function
err1:
        ' caniE is restored first because the error may have been raised while it was off.
        caniE = old_status
        ' Runtime errors 55, 70, 75 and 5 are handled as a failure to open or read the file; any
        ' other error falls to the logging path below.
        If Err.Number = 55 Or Err.Number = 70 Or Err.Number = 75 Or Err.Number = 5 Then
            ' For an interactive income-tax open, an error described as "Non-negative number
            ' required" leads to message 3118; on Yes only the name after the last backslash goes
            ' to runfindfilesexe. filename is ByVal, so the caller's value is unchanged.
            If importall = 0 And GST_Software = 0 And InStr(Err.Description, "Non-negative number required", vbTextCompare) > 0 Then
                If MsgWelrezo("3118", "", "", "") = vbYes Then
                    If InStr(filename, "\") > 0 Then
                        filename = Mid(filename, InStrRev(filename, "\") + 1)
                    End If
                    FileClose(FreeFileIdx)
                    ChkFile = 0
                    '***Code is added for deleting currpointers in find file table
                    runfindfilesexe(filename, True, True)

                End If
            Else
                ' Other cases are reported as "in use" by mode; an interactive open only sets
                ' FileInUse for the caller. Here export is tested after importall 2, 3, 5 and 8.
                If PanFilesearch = False Then
                    If FirmImport = False Then
                        If importall = 2 Or importall = 3 Then  '******Code added for BULK IMPORT utility
                            MCDGrd.set_TextMatrix(MCDGrd.Row, 1, "File already in use.")
                            MCDGrd.set_TextMatrix(MCDGrd.Row, 2, "1")
                        ElseIf importall = 5 Then   '******Code added for EFILING IMPORT utility
                            MsfgInter(grdXMLFileList).set_TextMatrix(MsfgInter(grdXMLFileList).Row, 2, "File already in use!")
                            MsfgInter(grdXMLFileList).set_TextMatrix(MsfgInter(grdXMLFileList).Row, 3, 2)
                        ElseIf importall = 8 Then   '****Code added for tax file restore
                            frmmisrestore.MSFG_dele_Rows.AddItem("")
                            frmmisrestore.MSFG_dele_Rows.set_TextMatrix(frmmisrestore.MSFG_dele_Rows.Rows - 1, 1, "File already in use.")
                        ElseIf ExportDataToTDS = 1 Then
                            MsgString = "File cannot be opened for export as it is in use in another PC."
                        ElseIf importall = 9 Then   '******Code added for LMS utility
                            MsgString = "File in use by another application!"
                        Else
                            FileInUse = True
                        End If
                    End If
                End If
            End If
            ' The file is closed only if ChkFile shows it is still open.
            If ChkFile <> 0 Then
                FileClose(ChkFile)
                ChkFile = 0
            End If
            checkFileforOpen = False
            Exit Function
        End If
        ' Any other error is logged with the function name, the file is closed if still open, and
        ' the check ends with False.
        msglog(Err.Description & Space(10) & "checkFileforOpen", False, True)
        If ChkFile <> 0 Then
            FileClose(ChkFile)
        End If
        checkFileforOpen = False
    End Function
#End Region


End Class
