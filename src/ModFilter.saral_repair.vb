' Handles a failure identified by solnum. It either starts the AutoRepair.exe tool in curdir1 with
' a query string describing the failure, or it shows the user steps to fix the problem by hand,
' and many paths then close the program through endProg. When InstalledSetupOption is 2, some
' failures are first routed to CheckAndCallFeatureExe if a required feature is missing. The
' description is then logged, and a repeat check and the AutoRepairOption setting decide whether a
' repair may run. Module-level state ties the steps together: ExeRunningInHiddenMode 4 or 8 hides
' every message box, and bRepair_started keeps a second call from starting another repair while
' one is under way.
Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports Microsoft.Win32

Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Module ModFilter


    ''' <summary>
    ''' solnum picks the branch both in the feature block and in the main Select Case. show_saral
    ''' and saral_desc are joined into the query string, and saral_desc is also logged. CheckedTwice
    ''' is an output: it is set True only when the repeat check blocks the repair. ForITRVDownload
    ''' hides the repeated-failure message and changes the wait argument for case 46. avoid_endprgm
    ''' is read only by case 4. frm is passed through to the feature and shortcut checks.
    ''' </summary>
    Public Sub saral_repair(ByRef solnum As Int32, ByRef frm As Object, ByRef saral_desc As String, ByRef show_saral As String, Optional ByRef CheckedTwice As Boolean = False, Optional ByVal ForITRVDownload As Boolean = False, Optional ByVal avoid_endprgm As Boolean = False)

        ' Any run-time error, including one raised inside the called helpers, jumps to ErrHandler.
        ' That handler clears bRepair_started, so the guard does not stay at 1 after a failure.
        On Error GoTo ErrHandler


        Dim sForm As String
        Dim sQuerystring As String
        Dim sQS As String

        Dim RepairEXEName As String
        Dim myfolder, windir, win87path, fsolid, fbasicsolid, DP1, OSVersion2 As String
        Dim strFormattedData, strFormattedData2 As String
        Dim DiskName As String
        Dim Solops As String
        Dim DiskNamestr As String
        Dim Posdollar, Len_DiskName As Integer
        Dim temp_DP1, lentemp_DP1, strextract As String
        Dim ff, DiskNameCheck As String
        Dim bNoRepair As Boolean

        ' Most of the declared locals are used only by cases 6 and 56, so these start values
        ' matter only on those paths.
        bNoRepair = False
        temp_DP1 = ""
        strextract = ""
        DiskNameCheck = ""

        ' Returns at once for any positive hidden mode other than 4 or 8. With modes 4 and 8 the
        ' routine still runs, but each MsgBoxvb6 is skipped. With zero or a negative value it runs
        ' with messages. For example, mode 2 exits here, while mode 8 repairs silently.
        If ExeRunningInHiddenMode > 0 And ExeRunningInHiddenMode <> 4 And ExeRunningInHiddenMode <> 8 Then Exit Sub

        ' A zero AutoRepairOption triggers AutoRepair_Option_Get(False). This must happen before
        ' the tests against 2 below and in every case of the main Select Case.
        If AutoRepairOption = 0 Then
            Call AutoRepair_Option_Get(False)
        End If
        ' InstalledSetupOption is filled in the same way, because only the value 2 turns on the
        ' feature checks that follow.
        If InstalledSetupOption = 0 Then
            Call CheckIfLiteVersion(True)
        End If

        ' Each listed solnum checks two features. If either one is missing, CheckAndCallFeatureExe
        ' is called for one of them. When both features are present, execution falls through to
        ' the normal logging and repair path.
        If InstalledSetupOption = 2 Then
            Select Case solnum
                ' REF1 or REF2 missing: REF2 is installed and the routine returns. Nothing is
                ' logged, the guard is untouched, and the program stays open.
                Case CSIDL_USERAPPDATA
                    If (Not ChkFeatureAvailable(frm, "REF1", False, False)) Or (Not ChkFeatureAvailable(frm, "REF2", False, False)) Then
                        If Not ((ExeRunningInHiddenMode = 4) Or (ExeRunningInHiddenMode = 8)) Then
                            MsgBoxvb6("A serious error has occurred while generating print preview. The software will now download and install the repair tool. On installation of the repair tool, the software will be automatically repaired and a message will be shown after completion of repair.", MsgBoxStyle.Critical, "Welrezo's Auto Repair")
                        End If
                        Call CheckAndCallFeatureExe(frm, "REF2", True, False)
                        Exit Sub
                    End If
                ' Same pattern as the case above, using the DLL and CRYSTREP features, with DLL
                ' being installed.
                Case 17
                    If (Not ChkFeatureAvailable(frm, "DLL", False, False)) Or (Not ChkFeatureAvailable(frm, "CRYSTREP", False, False)) Then
                        If Not ((ExeRunningInHiddenMode = 4) Or (ExeRunningInHiddenMode = 8)) Then
                            MsgBoxvb6("A serious error has occurred while generating print preview. The software will now download and install the repair tool. On installation of the repair tool, the software will be automatically repaired and a message will be shown after completion of repair.", MsgBoxStyle.Critical, "Welrezo's Auto Repair")
                        End If
                        Call CheckAndCallFeatureExe(frm, "DLL", True, False)
                        Exit Sub
                    End If
                ' The fourth argument is True here and endProg follows. Unlike the two cases
                ' above, there is no Exit Sub after endProg.
                Case 2, CSIDL_ALLUSER_PROGRAMS, 11, 14, 55, 64
                    If (Not ChkFeatureAvailable(frm, "REF1", False, False)) Or (Not ChkFeatureAvailable(frm, "REF2", False, False)) Then
                        If Not ((ExeRunningInHiddenMode = 4) Or (ExeRunningInHiddenMode = 8)) Then
                            MsgBoxvb6("A serious error has occurred while trying to open 'Welrezo CA-ERP'. 'Welrezo CA-ERP' has to be closed now. 'Welrezo CA-ERP' will download and install the repair tool. On installation of the repair tool, 'Welrezo CA-ERP' will be automatically repaired and a message will be shown after completion of repair.", MsgBoxStyle.Critical, "Welrezo's Auto Repair")
                        End If
                        Call CheckAndCallFeatureExe(frm, "REF1", True, True)
                        Call endProg("saral_repair", False, False)
                    End If
                ' If the description contains the phrase, compared without regard to case, this is
                ' handled as a print-preview problem: the fourth argument is False and the routine
                ' exits. Any other description closes the program the same way the previous case
                ' does.
                Case 22
                    If (Not ChkFeatureAvailable(frm, "DLL", False, False)) Or (Not ChkFeatureAvailable(frm, "CRYSTREP", False, False)) Then
                        If InStr(1, saral_desc, "PHYSICAL DATABASE NOT FOUND", CompareMethod.Text) > 0 Then 'In vista the exe and dll are available but permission restriction has caused the print problem.
                            If Not ((ExeRunningInHiddenMode = 4) Or (ExeRunningInHiddenMode = 8)) Then
                                MsgBoxvb6("A serious error has occurred while generating print preview. The software will now download and install the repair tool. On installation of the repair tool, the software will be automatically repaired and a message will be shown after completion of repair.", MsgBoxStyle.Critical, "Welrezo's Auto Repair")
                            End If
                            Call CheckAndCallFeatureExe(frm, "DLL", True, False)
                            Exit Sub
                        End If
                        If Not ((ExeRunningInHiddenMode = 4) Or (ExeRunningInHiddenMode = 8)) Then
                            MsgBoxvb6("A serious error has occurred while trying to open 'Welrezo CA-ERP'. 'Welrezo CA-ERP' needs to be closed now. 'Welrezo CA-ERP' will now download and install the repair tool. On installation of the repair tool, 'Welrezo CA-ERP' will be automatically repaired and a message will be shown after completion of repair.", MsgBoxStyle.Critical, "Welrezo's Auto Repair")
                        End If
                        Call CheckAndCallFeatureExe(frm, "DLL", True, True)
                        Call endProg("saral_repair2", False, False)
                    End If
            End Select
        End If

        ' Logging happens before the repeat check, so a failure is recorded even when the repair
        ' is then refused.
        Call msglog(saral_desc, False, True) 'errorlog

        ' The result is compared as a number. For example, 2 blocks the repair and sets
        ' CheckedTwice, while 0 or 1 lets it go ahead.
        Dim bIsRepairoccured As Integer
        ' With AutoRepairOption at 2 the repeat check is skipped entirely, and the user is offered
        ' the chance to turn repair on instead.
        If AutoRepairOption <> 2 Then
            bIsRepairoccured = Chk_Repair_Occured_Sameday_Twice(solnum)

            If bIsRepairoccured > 1 Then

                ' ForITRVDownload hides only this message. bNoRepair is still set, so the repair
                ' is refused either way.
                If Not ForITRVDownload Then
                    If Not ((ExeRunningInHiddenMode = 4) Or (ExeRunningInHiddenMode = 8)) Then
                        MsgBoxvb6("Welrezo's Software has encountered a problem. The software has already tried to fix the problem but could not fix it." & vbNewLine _
                                  & "Contact Welrezo's Customer Care for further assistance.", MsgBoxStyle.Critical, ProductTitle)
                    End If
                End If
                ' Both flags are set together. bNoRepair ends this call at the next check, and
                ' CheckedTwice reports the refusal to the caller through ByRef.
                bNoRepair = True
                CheckedTwice = True
            End If

        Else
            ' In modes 4 and 8 repair is enabled without asking. Otherwise a Yes answer does the
            ' same thing, and a No answer leaves the option at 2. Because the cases below test
            ' AutoRepairOption <> 2, enabling it here changes which branch runs in this same call.
            If ExeRunningInHiddenMode = 4 Or ExeRunningInHiddenMode = 8 Then
                AutoRepairOption = 1
                Call AutoRepair_Option_Get(True)
            ElseIf MsgBoxvb6("Welrezo's Software has encountered a problem. This problem can be fixed through 'Welrezo's Auto Repair' utility which is currently disabled." & vbNewLine & vbNewLine & "Do you want to enable 'Welrezo's Auto Repair' now?", MsgBoxStyle.YesNo + MsgBoxStyle.Critical, "Welrezo") = MsgBoxResult.Yes Then
                AutoRepairOption = 1
                Call AutoRepair_Option_Get(True)
            End If
        End If

        ' Returning here, before the guard is touched, leaves bRepair_started exactly as it was.
        If bNoRepair Then Exit Sub
        ' bRepair_started is a re-entry guard. A call made while it is 1 does nothing more. It is
        ' cleared at the normal exit, on the early exit for case 22, and in ErrHandler.
        If bRepair_started = 1 Then Exit Sub
        bRepair_started = 1

        ' The query string format is solnum, then '#', then show_saral, then '$', then the
        ' description. For example, solnum 7, show_saral "Y" and description "X" give "7#Y$X".
        ' Cases 27 and 56 add a prefix before this.
        sQS = CStr(solnum) & "#" & show_saral & "$" & saral_desc

        ' Every launch below starts this same executable, with the working folder taken from
        ' curdir1.
        RepairEXEName = curdir1 & "\" & "AutoRepair.exe"

        ' Any solnum not listed here, such as 3, does nothing more than reach the guard reset at
        ' the end. Most cases pass -1 as the fifth argument of CheckAndShell; cases 46 and 54 can
        ' pass 10000 instead.
        Select Case solnum
            ' Whether the repair tool was started or only instructions were shown, case 2 always
            ' ends with endProg.
            Case 2
                If AutoRepairOption <> 2 Then
                    If Not ((ExeRunningInHiddenMode = 4) Or (ExeRunningInHiddenMode = 8)) Then
                        MsgBoxvb6("The software has encountered a problem. The software will fix the problem using 'Repair' tool automatically. The software needs to be closed now.", MsgBoxStyle.Critical, "Welrezo's Auto Repair")
                    End If
                    Call CheckAndShell(RepairEXEName, sQS, True, AppWinStyle.NormalFocus, -1, "")
                Else
                    If Not ((ExeRunningInHiddenMode = 4) Or (ExeRunningInHiddenMode = 8)) Then
                        MsgBoxvb6("There is a serious error, which will cause loss of data. Hence 'Welrezo CA-ERP' will close now." & vbNewLine & _
                                "To solve this problem:" & vbNewLine & _
                                "-> Please go to 'Welrezo CA ERP' folder (Right click on 'Welrezo CA ERP' icon in the desktop -> Properties -> Find Target)." & vbNewLine & _
                                "-> Open '.exe' file 'Auto Repair'." & vbNewLine & _
                                "-> Click on 'Repair' option." & vbNewLine & _
                                "-> Double click on 'Install JET'." & vbNewLine & _
                                "-> Click 'Yes'.", MsgBoxStyle.Critical, "Welrezo")
                    End If
                End If
                Call endProg("saral_repair3", False, False)

                '*********************************************************
            Case 17, 26
                ' When AutoRepairOption is 2, cases 17 and 26 show nothing, start nothing and do
                ' not close the program.
                If AutoRepairOption <> 2 Then
                    If Not ((ExeRunningInHiddenMode = 4) Or (ExeRunningInHiddenMode = 8)) Then
                        MsgBoxvb6("The software has encountered a problem while generating print preview. The software will fix the problem using 'Repair' tool automatically.", MsgBoxStyle.Critical, "Welrezo's Auto Repair")
                    End If
                    Call CheckAndShell(RepairEXEName, sQS, True, AppWinStyle.NormalFocus, -1, "")
                End If
                '*********************************************************
            Case 11, 22, 23, 24, 55, 64
                ' When repair is enabled there are three message paths. All of them except the
                ' first reach the shared launch below.
                If AutoRepairOption <> 2 Then
                    ' The search runs on sQS, which also holds show_saral, so a match there
                    ' triggers this path too. This path resets the guard and returns without
                    ' calling endProg, so the program keeps running.
                    If InStr(1, sQS, "PHYSICAL DATABASE NOT FOUND", CompareMethod.Text) > 0 And solnum = 22 Then  'Vista vsflex bug
                        If Not ((ExeRunningInHiddenMode = 4) Or (ExeRunningInHiddenMode = 8)) Then
                            MsgBoxvb6("The software has encountered a problem while generating print preview. The software will fix the problem using 'Repair' tool automatically.", MsgBoxStyle.Critical, "Welrezo's Auto Repair")
                        End If
                        Call CheckAndShell(RepairEXEName, sQS, True, AppWinStyle.NormalFocus, -1, "")
                        ' The guard is cleared here because this Exit Sub skips the reset at the
                        ' end of the routine.
                        bRepair_started = 0
                        Exit Sub
                    ElseIf solnum = 22 Or solnum = 11 Or solnum = 55 Or solnum = 64 Then
                        ' The wording differs by whether WelrezoShortcutinStartMenu succeeds, but
                        ' the repair starts either way at the call after this If.
                        If Not WelrezoShortcutinStartMenu(frm, True) Then
                            If Not ((ExeRunningInHiddenMode = 4) Or (ExeRunningInHiddenMode = 8)) Then
                                MsgBoxvb6("You are running the program in this PC for the first time. Therefore, essential operating system files, which are not available in this system, will have to be installed now for the smooth running of the program." & vbNewLine & _
                                            "After completion of the installation, program will be opened automatically.", MsgBoxStyle.Critical, "Welrezo CA-ERP")
                            End If
                        Else
                            If Not ((ExeRunningInHiddenMode = 4) Or (ExeRunningInHiddenMode = 8)) Then
                                MsgBoxvb6("Essential operating system files, which are required to run this program, are missing. The software will be closed now to fix the problem automatically using 'Repair' tool available in the software." & vbNewLine & _
                                        "After completion of the installation, program will be opened automatically.", MsgBoxStyle.OkOnly, ProductTitle)
                            End If
                        End If
                    Else
                        ' Only solnums 23 and 24 reach this message. 22 without the phrase, along
                        ' with 11, 55 and 64, take the shortcut branch above.
                        If Not ((ExeRunningInHiddenMode = 4) Or (ExeRunningInHiddenMode = 8)) Then
                            MsgBoxvb6("The software has encountered a problem. The software will fix the problem using 'Repair' tool automatically. The software needs to be closed now.", MsgBoxStyle.Critical, "Welrezo's Auto Repair")
                        End If
                    End If
                    ' A single launch serves all three message paths above. The only exception is
                    ' the early exit for case 22.
                    Call CheckAndShell(RepairEXEName, sQS, True, AppWinStyle.NormalFocus, -1, "")
                Else
                    ' With repair disabled, each solnum gets its own set of manual steps. Solnum
                    ' 23 has no branch here, so it closes the program without any message.
                    If solnum = 11 Then
                        If Not ((ExeRunningInHiddenMode = 4) Or (ExeRunningInHiddenMode = 8)) Then
                            MsgBoxvb6("There is a serious error which will not allow 'Welrezo CA-ERP' to function properly. Hence 'Welrezo CA-ERP' will close now." & vbNewLine & _
                                "To solve this problem:" & vbNewLine & _
                                "-> Please go to 'Welrezo CA ERP' folder (Right click on 'Welrezo CA ERP' icon in the desktop -> Properties -> Find Target)." & vbNewLine & _
                                "-> Open 'Auto Repair'." & vbNewLine & _
                                "-> Click on 'Repair' option." & vbNewLine & _
                                "-> Double click on 'Install MSFLEXGRID OCX File'." & vbNewLine & _
                                "-> Click 'Yes'.", MsgBoxStyle.Critical, "Welrezo")
                        End If
                    ElseIf solnum = 64 Then

                        If Not ((ExeRunningInHiddenMode = 4) Or (ExeRunningInHiddenMode = 8)) Then
                            MsgBoxvb6("There is a serious error which will not allow 'Welrezo CA-ERP' to function properly. Hence 'Welrezo CA-ERP' will close now." & vbNewLine & _
                                "To solve this problem:" & vbNewLine & _
                                "-> Please go to 'Welrezo CA ERP' folder (Right click on 'Welrezo CA ERP' icon in the desktop -> Properties -> Find Target)." & vbNewLine & _
                                "-> Open 'Auto Repair'." & vbNewLine & _
                                "-> Click on 'Repair' option." & vbNewLine & _
                                "-> Double click on 'Install wingrid OCX File'." & vbNewLine & _
                                "-> Click 'Yes'.", MsgBoxStyle.Critical, "Welrezo")
                        End If
                    ElseIf solnum = 55 Then

                        If Not ((ExeRunningInHiddenMode = 4) Or (ExeRunningInHiddenMode = 8)) Then
                            MsgBoxvb6("There is a serious error which will not allow 'Welrezo CA-ERP' to function properly. Hence 'Welrezo CA-ERP' will close now." & vbNewLine & _
                                "To solve this problem:" & vbNewLine & _
                                "-> Please go to 'Welrezo CA ERP' folder (Right click on 'Welrezo CA ERP' icon in the desktop -> Properties -> Find Target)." & vbNewLine & _
                                "-> Open 'Auto Repair'." & vbNewLine & _
                                "-> Click on 'Repair' option." & vbNewLine & _
                                "-> Double click on 'Install MSHFLEXGRID OCX File'." & vbNewLine & _
                                "-> Click 'Yes'.", MsgBoxStyle.Critical, "Welrezo")
                        End If
                    ElseIf solnum = CSIDL_ALLUSER_PROGRAMS Then
                        If Not ((ExeRunningInHiddenMode = 4) Or (ExeRunningInHiddenMode = 8)) Then
                            MsgBoxvb6("There is a serious error which will not allow 'Welrezo CA-ERP' to function properly. Hence 'Welrezo CA-ERP' will close now." & vbNewLine & _
                                "To solve this problem:" & vbNewLine & _
                                "-> Please go to 'Welrezo CA ERP' folder (Right click on 'Welrezo CA ERP' icon in the desktop -> Properties -> Find Target)." & vbNewLine & _
                                "-> Open 'Auto Repair'." & vbNewLine & _
                                "-> Click on 'Repair' option." & vbNewLine & _
                                "-> Double click on 'Download Update Repair'." & vbNewLine & _
                                "-> Click 'Yes'.", MsgBoxStyle.Critical, "Welrezo")
                        End If
                    ElseIf solnum = 22 Then
                        If Not ((ExeRunningInHiddenMode = 4) Or (ExeRunningInHiddenMode = 8)) Then
                            MsgBoxvb6("There is a serious error which will not allow 'Welrezo CA-ERP' to function properly. Hence 'Welrezo CA-ERP' will close now." & vbNewLine & _
                                "To solve this problem:" & vbNewLine & _
                                "-> Please go to 'Welrezo CA ERP' folder (Right click on 'Welrezo CA ERP' icon in the desktop -> Properties -> Find Target)." & vbNewLine & _
                                "-> Open 'Auto Repair'." & vbNewLine & _
                                "-> Click on 'Repair' option." & vbNewLine & _
                                "-> Double click on 'For Network'." & vbNewLine & _
                                "-> Click 'Yes'.", MsgBoxStyle.Critical, "Welrezo")
                        End If
                    ElseIf solnum = 24 Then
                        If Not ((ExeRunningInHiddenMode = 4) Or (ExeRunningInHiddenMode = 8)) Then
                            MsgBoxvb6("There is a serious error which will not allow 'Welrezo CA-ERP' to function properly. Hence 'Welrezo CA-ERP' will close now." & vbNewLine & _
                                "To solve this problem:" & vbNewLine & _
                                "-> Please go to 'Welrezo CA ERP' folder (Right click on 'Welrezo CA ERP' icon in the desktop -> Properties -> Find Target)." & vbNewLine & _
                                "-> Open 'Auto Repair'." & vbNewLine & _
                                "-> Click on 'Repair' option." & vbNewLine & _
                                "-> Double click on 'Open User Accounts Control in Windows Vista'. " & vbNewLine & _
                                "-> Click on 'Turn User Accounts Control On or Off' in the 'User Accounts' window displayed" & vbNewLine & _
                                "-> Uncheck 'Use User Account Control (UAC) to help protect your computer' by removing the tick." & vbNewLine & _
                                "-> Then click 'OK'." & vbNewLine & _
                                "-> Restart the computer.", MsgBoxStyle.Critical, "Welrezo")
                        End If
                    End If
                End If
                ' This runs for every path of the case except the early exit for case 22, so case
                ' 23 also closes here.
                Call endProg("saral_repair4", False, False)
            ' Case 6 only shows a message. It starts no repair and does not close the program.
            Case 6
                If AutoRepairOption <> 2 Then
                    ' The test for a doubled backslash looks anywhere in curdir1, not only at the
                    ' start. If curdir1 has none, Solops, DiskName and sQuerystring stay unset,
                    ' and the message begins with an empty drive name.
                    If InStr(1, curdir1, "\\") > 0 Then
                        Dim Posdollar1, Lendiskname1 As Integer
                        ' This parses a UNC path. For "\\PC1\D\App", the next backslash after
                        ' position 3 is at 6, so Posdollar1 is 7. The next one after 8 is at 8, so
                        ' the length is 1 and DiskName is "D". The computer name is Mid(3, 3),
                        ' which is "PC1", and Solops is Mid(1, 7), which is "\\PC1\D".
                        Posdollar1 = InStr(3, curdir1, "\") + 1
                        ' If there is no backslash after the share name, InStr returns 0 and the
                        ' length becomes negative. Mid then raises an error, and control passes to
                        ' ErrHandler.
                        Lendiskname1 = InStr(Posdollar1 + 1, curdir1, "\")
                        Len_Diskname = Lendiskname1 - Posdollar1
                        DiskName = UCase(Mid(curdir1, Posdollar1, Len_Diskname))
                        sQuerystring = UCase(Mid(curdir1, 3, Posdollar1 - 4)) 'Computer Name
                        Solops = UCase(Mid(curdir1, 1, Posdollar1))
                    End If
                    If Not ((ExeRunningInHiddenMode = 4) Or (ExeRunningInHiddenMode = 8)) Then
                        MsgBoxvb6(Solops & " drive is 'readonly' shared." & _
                                   vbNewLine & vbNewLine & "If Windows Xp is installed in " & sQuerystring & vbNewLine & "Right click to " & DiskName & " drive." & vbNewLine & "Click 'Sharing'." & vbNewLine & "Below 'Network Sharing and Security' click 'Allow network users to change my files'" & vbNewLine & "click 'OK' " & vbNewLine & vbNewLine & "Else if Windows 98 is installed in " & sQuerystring & vbNewLine & "Right click to " & DiskName & " drive." & vbNewLine & _
                                   "Click 'Sharing'." & vbNewLine & "Below 'Access Type' click 'Full'" & vbNewLine & "click 'OK'   ", MsgBoxStyle.Information, ProductTitle)
                    End If
                End If
            ' Case 7 starts the tool but leaves the program open.
            Case 7
                If AutoRepairOption <> 2 Then
                    If Not ((ExeRunningInHiddenMode = 4) Or (ExeRunningInHiddenMode = 8)) Then
                        MsgBoxvb6("The software has encountered a problem. The software will fix the problem using 'Repair' tool automatically. The software needs to be closed now.", MsgBoxStyle.Critical, "Welrezo's Auto Repair")
                    End If
                    Call CheckAndShell(RepairEXEName, sQS, True, AppWinStyle.NormalFocus, -1, "")
                End If
            Case 27

                If AutoRepairOption <> 2 Then
                    If Not ((ExeRunningInHiddenMode = 4) Or (ExeRunningInHiddenMode = 8)) Then
                        MsgBoxvb6("The software has encountered a problem. The software will fix the problem using 'Repair' tool automatically. The software needs to be closed now.", MsgBoxStyle.Critical, "Welrezo's Auto Repair")
                    End If

                    ' The data folder path is placed before the standard query string, separated
                    ' by "<<". For example, with data folder C:\Data the result is
                    ' "C:\Data<<27#Y$X".
                    sQS = data_folder_path & "<<" & CStr(solnum) & "#" & show_saral & "$" & saral_desc

                    Call CheckAndShell(RepairEXEName, sQS, True, AppWinStyle.NormalFocus, -1, "")
                End If

            ' Case 36 closes the program on both paths. When repair is disabled it only advises a
            ' restart.
            Case 36


                If AutoRepairOption <> 2 Then

                    If Not ((ExeRunningInHiddenMode = 4) Or (ExeRunningInHiddenMode = 8)) Then
                        MsgBoxvb6("The software has encountered a problem. The software will fix the problem using 'Repair' tool automatically. The software needs to be closed now.", MsgBoxStyle.Critical, "Welrezo's Auto Repair")
                    End If

                    Call CheckAndShell(RepairEXEName, sQS, True, AppWinStyle.NormalFocus, -1, "")
                Else
                    If Not ((ExeRunningInHiddenMode = 4) Or (ExeRunningInHiddenMode = 8)) Then
                        MsgBoxvb6("The software has encountered a problem. Hence 'Welrezo CA-ERP' will close now. Please restart your computer and then open 'Welrezo CA-ERP'.", MsgBoxStyle.Critical, "Welrezo CA-ERP")
                    End If

                End If

                Call endProg("saral_repair5", False, False)
            ' Case 14 starts the tool without any message and then always closes the program.
            Case 14
                If AutoRepairOption <> 2 Then
                    Call CheckAndShell(RepairEXEName, sQS, True, AppWinStyle.NormalFocus, -1, "")
                Else

                    If Not ((ExeRunningInHiddenMode = 4) Or (ExeRunningInHiddenMode = 8)) Then
                        MsgBoxvb6("There is a serious error which will not allow 'Welrezo CA-ERP' to function properly. Hence 'Welrezo CA-ERP' will close now." & vbNewLine & _
                                "To solve this problem:" & vbNewLine & _
                                "-> Please go to 'Welrezo CA ERP' folder (Right click on 'Welrezo CA ERP' icon in the desktop -> Properties -> Find Target)." & vbNewLine & _
                                "-> Open 'Auto Repair'." & vbNewLine & _
                                "-> Click on 'Repair' option." & vbNewLine & _
                                "-> Double click on 'Install MSSTDFMT.DLL File'." & vbNewLine & _
                                "-> Click 'Yes'.", MsgBoxStyle.Critical, "Welrezo")
                    End If

                End If

                Call endProg("saral_repair6", False, False)
            Case 4
                If AutoRepairOption <> 2 Then

                    Call CheckAndShell(RepairEXEName, sQS, True, AppWinStyle.NormalFocus, -1, "")

                Else
                    ' The OS name gets two kinds of test. "WINDOWS 7" and "WINDOWS 8" are
                    ' substring matches that ignore case, while Vista must match the whole name
                    ' after UCase. For example, "Windows 8.1" matches and gets the 'Format:'
                    ' wording, and only "WINDOWS VISTA" gets the 'Current format:' wording.
                    windir = get_OS_Version("")
                    If InStr(1, windir, "WINDOWS 7", CompareMethod.Text) > 0 Or _
                        UCase(windir) = "WINDOWS VISTA" Or _
                               InStr(1, windir, "WINDOWS 8", CompareMethod.Text) > 0 Then
                        OSVersion2 = IIf(UCase(windir) = "WINDOWS VISTA", "-> Select 'English (United States)' under 'Current format:' and then Click 'Ok'", "-> Select 'English (United States)' under 'Format:' and then Click 'Ok'")
                        win87path = "-> 'Open file location'"
                    Else
                        OSVersion2 = "-> Select 'English (United States)' under 'Standards and formats' and then Click 'Ok'"
                        win87path = "-> Find Target. Now a folder will be opened. "
                    End If

                    If Not ((ExeRunningInHiddenMode = 4) Or (ExeRunningInHiddenMode = 8)) Then
                        MsgBoxvb6("There is a serious error in the system which will not allow 'Welrezo CA-ERP' to function properly. Hence 'Welrezo CA-ERP' will close now." & vbNewLine & _
                                "To solve this problem, right click on 'Welrezo CA ERP' icon in the desktop -> Properties " & vbNewLine & _
                                 win87path & vbNewLine & _
                                "-> Open 'AutoRepair.exe'" & vbNewLine & _
                                "-> Click on 'Repair' option" & vbNewLine & _
                                "-> Double click on ""Regional Setting""." & vbNewLine & _
                                OSVersion2, MsgBoxStyle.Critical, "Welrezo CA-ERP")

                    End If
                End If


                ' This is the only place avoid_endprgm is read. It lets case 4 return to its
                ' caller with the program still open.
                If Not avoid_endprgm Then
                    Call endProg("saral_repair7", False, False)
                End If


            ' Case 40 closes the program on every path. The OS test only chooses which set of
            ' instructions to show.
            Case 40
                If AutoRepairOption <> 2 Then

                    If Not ((ExeRunningInHiddenMode = 4) Or (ExeRunningInHiddenMode = 8)) Then
                        MsgBoxvb6("The software has encountered a problem. The software will fix the problem using 'Repair' tool automatically. The software needs to be closed now.", MsgBoxStyle.Critical, "Welrezo's Auto Repair")
                    End If
                    Call CheckAndShell(RepairEXEName, sQS, True, AppWinStyle.NormalFocus, -1, "")
                Else
                    windir = get_OS_Version("")
                    ' The "WINDOWS 8" test here uses CompareMethod.Text, like the other two
                    ' tests, so it ignores case.
                    If InStr(1, windir, "WINDOWS 7", CompareMethod.Text) > 0 Or _
                       UCase(windir) = "WINDOWS VISTA" Or _
                              InStr(1, windir, "WINDOWS 8", CompareMethod.Text) > 0 Then

                        If Not ((ExeRunningInHiddenMode = 4) Or (ExeRunningInHiddenMode = 8)) Then
                            MsgBoxvb6("There is a serious error which will not allow 'Welrezo CA-ERP' to function properly. Hence 'Welrezo CA-ERP' will close now." & vbNewLine & _
                                "To solve this problem:" & vbNewLine & _
                                "-> Please go to The 'Welrezo CA ERP' (Right click on 'Welrezo CA ERP' icon in the desktop -> Open file location) " & vbNewLine & _
                                "-> Open 'Auto Repair'" & vbNewLine & _
                                "-> Click on 'Repair' option" & vbNewLine & _
                                "-> Double click on ""Open 'Advanced Regional Settings' window""." & vbNewLine & _
                                "-> Click on 'Change system locale…' button" & vbNewLine & _
                                "-> Select 'English (United States)' and then Click 'Ok'.", MsgBoxStyle.Critical, "Welrezo CA-ERP")
                        End If

                    Else

                        If Not ((ExeRunningInHiddenMode = 4) Or (ExeRunningInHiddenMode = 8)) Then
                            MsgBoxvb6("There is a serious error which will not allow 'Welrezo CA-ERP' to function properly. Hence 'Welrezo CA-ERP' will close now." & vbNewLine & _
                                "To solve this problem:" & vbNewLine & _
                                "-> Please go to The 'Welrezo CA ERP' (Right click on 'Welrezo CA ERP' icon in the desktop -> Properties -> Find Target) " & vbNewLine & _
                                "-> Open 'Auto Repair'" & vbNewLine & _
                                "-> Click on 'Repair' option" & vbNewLine & _
                                "-> Double click on ""Open 'Advanced Regional Settings' window""." & vbNewLine & _
                                "-> Select 'English (United States)' under 'Language for non-Unicode programs' and then Click 'Ok'", MsgBoxStyle.Critical, "Welrezo CA-ERP")
                        End If
                    End If
                End If
                Call endProg("saral_repair8", False, False)

            ' Case 65 launches the tool whatever AutoRepairOption holds, shows no message, and
            ' closes the program.
            Case 65
                Call CheckAndShell(RepairEXEName, sQS, True, AppWinStyle.NormalFocus, -1, "")
                Call endProg("saral_repair9", False, False)
            ' Case 46 also ignores AutoRepairOption and does not close the program.
            ' ForITRVDownload switches the fifth CheckAndShell argument from -1 to 10000.
            Case 46

                If Not ForITRVDownload Then
                    Call CheckAndShell(RepairEXEName, sQS, True, AppWinStyle.NormalFocus, -1, "")
                Else
                    Call CheckAndShell(RepairEXEName, sQS, True, AppWinStyle.NormalFocus, 10000, "")
                End If

            Case 56
                'temp path error and other temp files are not generated error during printpreview.
                Dim NetworkFolder As String
                ' A result of "NETWORK" maps the data path through GetLocalPath. Any other result
                ' asks CommonObj for the path's UNC name. A blank result leaves out the second
                ' entry.
                NetworkFolder = isNetworkfold(data_folder_path)
                If NetworkFolder = "NETWORK" Then
                    DP1 = GetLocalPath(data_folder_path, 0)
                Else
                    DP1 = CommonObj.GetGivenPathUNCname_InDll(data_folder_path)
                End If
                If Trim(DP1) = "" Then
                    strFormattedData = "#DataPath$" & data_folder_path & "|"
                Else
                    strFormattedData = "#DataPath$" & data_folder_path & "|" & "#AnotherDP$" & DP1 & "|"
                End If
                ' With data folder D:\Data and DP1 X:\Data, sQS becomes
                ' "#DataPath$D:\Data|#AnotherDP$X:\Data|<<56#Y$X".
                sQS = strFormattedData & "<<" & sQS

                Call CheckAndShell(RepairEXEName, sQS, True, AppWinStyle.NormalFocus, -1, "")

            ' Cases 60 and 54 ignore AutoRepairOption and leave the program open. They differ only
            ' in the fifth argument passed to CheckAndShell.
            Case 60
                Call CheckAndShell(RepairEXEName, sQS, True, AppWinStyle.NormalFocus, -1, "")
            Case 54
                Call CheckAndShell(RepairEXEName, sQS, True, AppWinStyle.NormalFocus, 10000, "")



        End Select

        ' Clearing the guard on a normal exit lets a later failure start a repair again.
        bRepair_started = 0
        Exit Sub


' The error is logged and not raised again, so the caller carries on as if the routine had
' returned normally. For example, an "Overflow" error is logged as "Overflow" followed by ten
' spaces and "saral_repair".
ErrHandler:
        bRepair_started = 0


        Dim qs As String
        qs = Err.Description & Space(10) & "saral_repair"
        Call msglog(qs, False, True) 'errorlog
    End Sub
End Module
