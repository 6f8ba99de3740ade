' Starts the program behind a splash screen. A direct start is handed to the launcher executable
' and the process ends; only a start whose command line carries LAUNCHER*# or SELF*# goes on. Load
' sets the culture, install folder, run mode and mode-specific file names from command-line
' markers, then sets frmSplash_loadcompleted. Shown then runs frmsplash_Part2_load, which sets up
' the per-user data folder, logs, support objects and colours, and after it frmSplash_Activated1.
' That method runs only once Load has finished and shows the main windows. It then calls
' loadingmainform, which hides the splash; clicking, a key press or the timer can also call it,
' but it does its work once.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.PowerPacks

Partial Friend Class frmSplash
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' False at the end of frmsplash_Part2_load and True once frmSplash_Activated1 has shown the
    ''' main windows, so that work is not repeated on a later call.
    ''' </summary>
    Dim foc As Boolean
    ''' <summary>
    ''' 1 only for a one-time-process run under the SYSTEM account; it silences Isfileexist's
    ''' message and makes Part2 read the licence file.
    ''' </summary>
    Dim bCalledFromService As Byte
    ''' <summary>
    ''' 1 only after Load has finished its normal path; Part2 clears it when a required folder is
    ''' missing, and Activated1 clears it on entry, so Activated1 acts at most once per setting.
    ''' </summary>
    Dim frmSplash_loadcompleted As Byte = 0
    ''' <summary>
    ''' loadingmainform sets 0; FormClosed disposes the form only while it is not 1 and then sets 1,
    ''' so a close raised during Dispose does not dispose again.
    ''' </summary>
    Dim issplashfrmclosed_forcefully As Byte
    ''' <summary>
    ''' Result of IsAppOneTime, read once in Load; it shows the first-time label, allows the
    ''' SYSTEM-account service branch and allows MatchCRC in Part2.
    ''' </summary>
    Dim bAppOTP As Boolean
    ''' <summary>
    ''' Passes the whole original command line on to the launcher, prefixed with FROM, the scan
    ''' option and OPEN*#, and then quits this process. For example, "#Type$GST|x" becomes the
    ''' argument "FROMGSTOPEN*##Type$GST|x".
    ''' </summary>
    Private Sub run_launcherexe()
        Dim source As String
        Dim sScanOption As String
        Try
            source = ""
            sScanOption = ""
            ' A text comparison, so the marker is found in any letter case; every other command
            ' line uses the second option.
            If InStr(VB.Command(), "#Type$GST|", CompareMethod.Text) > 0 Then
                sScanOption = "GST"
            Else
                sScanOption = "SARAL"
            End If
            ' A trailing backslash is removed so that appending "\Welrezo_Launcher.exe" does not
            ' produce a doubled separator.
            If Mid(My.Application.Info.DirectoryPath, Len(My.Application.Info.DirectoryPath)) = "\" Then
                source = Mid(My.Application.Info.DirectoryPath, 1, Len(My.Application.Info.DirectoryPath) - 1)
            Else
                source = My.Application.Info.DirectoryPath
            End If
            ' The quotes keep a folder path with spaces as one argument. The launcher is started
            ' hidden and this process does not wait for it.
            Shell(Chr(34) & Trim(source & "\Welrezo_Launcher.exe") & Chr(34) & " " & Trim("FROM" & sScanOption & "OPEN*#" & VB.Command), AppWinStyle.Hide)
            System.Windows.Forms.Application.Exit()
        Catch ex As Exception
            ' Only logged; Load still ends the process with End after this returns.
            Call msglog((Err.Description & Space(10) & "run_launcherexe"), False, True)
        End Try
    End Sub

    ''' <summary>
    ''' Runs before the form is shown. It returns early on a second load (frmsplashLoaded) and sets
    ''' frmSplash_loadcompleted only on its full path. Errors go to err1, where the error number
    ''' picks between ending, continuing and repair.
    ''' </summary>
    Public Sub frmSplash_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
On Error GoTo err1
        Dim launcherchk As Integer
        ' A start without either marker was not made through the launcher; launcherchk 1 sends it
        ' there and End stops this process at once.
        If InStr(1, Command(), "LAUNCHER*#", CompareMethod.Text) <> 0 Or InStr(1, Command(), "SELF*#", CompareMethod.Text) <> 0 Then
            launcherchk = 0
        Else
            launcherchk = 1
        End If
        If launcherchk Then
            run_launcherexe()
            End
        End If
        ' The file name holds the machine and user names, and False overwrites any earlier file,
        ' so each successful start leaves a "Success" marker.
        My.Computer.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\Execresult-" & My.Computer.Name & "_" & Get_PC_UserName() & ".txt", "Success", False)
        ' With the AutoClose setting "Y", the program only starts the pop-up message helper with
        ' fixed arguments and ends without showing anything.
        If UCase(My.Settings.AutoClose) = "Y" Then
            Call CheckAndShell(My.Application.Info.DirectoryPath & "\SupportPrg\Welrezo_PopUpMsg\Welrezo_PopUpMsg.exe", "`ST``I`334`I`", False, AppWinStyle.NormalFocus, -1, "")
            End
        Else
            CenterToScreen()
            If frmsplashLoaded = 1 Then Exit Sub
            frmsplashLoaded = 1
            flagautorecover = False
            batchno = "1450"
            ' Dates read and print as dd-MMM-yyyy. Two-digit years map up to nine years ahead, so
            ' in a year ending 20 the input 29 reads as that century and 30 as the one before.
            Dim cultureInfoDwo = New Globalization.CultureInfo("en-us")
            cultureInfoDwo.DateTimeFormat.ShortDatePattern = "dd-MMM-yyyy"
            cultureInfoDwo.Calendar.TwoDigitYearMax = Year(Now) + 9
            ' The currency format has no symbol and no decimals, with groups of 3 then 2; the
            ' final 0 leaves remaining digits ungrouped. With a comma separator, 1234567890 prints
            ' as 123,45,67,890, and a negative amount takes the pattern-1 form with a leading
            ' minus.
            Dim numFormat() = {3, 2, 2, 0}
            cultureInfoDwo.NumberFormat.CurrencyDecimalDigits = 0
            cultureInfoDwo.NumberFormat.CurrencySymbol = ""
            cultureInfoDwo.NumberFormat.CurrencyGroupSizes = numFormat
            cultureInfoDwo.NumberFormat.CurrencyNegativePattern = 1
            cultureInfoDwo.NumberFormat.CurrencyPositivePattern = 0
            cultureInfoDwo.DateTimeFormat.LongDatePattern = "dd-MMM-yyyy hh:mm:ss"
            cultureInfoDwo.DateTimeFormat.ShortTimePattern = "hh:mm"
            cultureInfoDwo.DateTimeFormat.LongTimePattern = "hh:mm:ss"
            cultureInfoDwo.DateTimeFormat.TimeSeparator = ":"
            ' Replaces the application's culture, so every later date, number and currency
            ' conversion in this thread follows these patterns.
            System.Windows.Forms.Application.CurrentCulture = cultureInfoDwo
            ' Like run_launcherexe, a trailing backslash is removed, because every later path is
            ' built as curdir1 & "\...".
            If Mid(My.Application.Info.DirectoryPath, Len(My.Application.Info.DirectoryPath)) = "\" Then
                curdir1 = Mid(My.Application.Info.DirectoryPath, 1, Len(My.Application.Info.DirectoryPath) - 1)
            Else
                curdir1 = My.Application.Info.DirectoryPath
            End If
            msfgswindex = -1
            ' A non-empty path from GetLocalPath replaces curdir1 only when it holds an executable
            ' with this assembly's name, so the program never switches to a folder without its own
            ' copy.
            Dim sCopyNew As String = GetLocalPath(curdir1, 0)
            If sCopyNew <> "" Then
                If Mid(sCopyNew, Len(sCopyNew)) = "\" Then sCopyNew = Mid(sCopyNew, 1, Len(sCopyNew) - 1)
                If Dir(sCopyNew & "\" & My.Application.Info.AssemblyName & ".exe") <> "" Then
                    curdir1 = sCopyNew
                End If
            End If
            curdir1 = ConvertToLongPath(curdir1, True)
            If InStr(1, Command(), "#Type$GST|", CompareMethod.Text) > 0 Then
                GST_Software = 1
            End If
            If InStr(1, Command(), "#DonotReopen$YES", CompareMethod.Text) > 0 Then
                NWERR_reopen = True
            End If
            bAppOTP = IsAppOneTime()
            PC_UserName = Get_PC_UserName()
            ' Only the first matching marker in this ElseIf chain sets the mode. A line with both
            ' #AUTOREG$ and #Type$UPDATEMIS| gets 2, and a one-time run as SYSTEM skips all
            ' markers after that branch.
            If InStr(1, Command(), "#Type$ITRVMASSDOWN|", CompareMethod.Text) > 0 Then
                ExeRunningInHiddenMode = 1
            ElseIf InStr(1, Command(), "#AUTOREG$", CompareMethod.Text) > 0 Then
                ExeRunningInHiddenMode = 2
            ElseIf Command() = "LOSS_REP_GENERATED" Then
                ExeRunningInHiddenMode = 3
            ElseIf InStr(1, Command(), "#Type$UPDATEMIS|", CompareMethod.Text) > 0 Then
                ExeRunningInHiddenMode = 5
            ElseIf InStr(1, Command(), "#Type$AUTORESUMERECREATEMIS|", CompareMethod.Text) > 0 Then
                RecreateMISAutoContinue = True
            ElseIf InStr(1, Command(), "#Type$SURRENDERFRMFORMATWIZ|", CompareMethod.Text) > 0 Then
                ExeRunningInHiddenMode = 10
            ElseIf bAppOTP And UCase(Trim(PC_UserName)) = "SYSTEM" Then
                bCalledFromService = 1
            ElseIf InStr(1, Command(), "#FOROTHERINFOUPDATE$YES|", CompareMethod.Text) > 0 Then
                ExeRunningInHiddenMode = 6
            ElseIf InStr(1, Command(), "#dbconvert$YES|", CompareMethod.Text) > 0 Then
                ExeRunningInHiddenMode = 7
            ElseIf InStr(1, Command(), "#Type$EPROCEEDINGDOWNLOAD|", CompareMethod.Text) > 0 Then
                ExeRunningInHiddenMode = 11
            ElseIf InStr(1, Command(), "#TYPE$SUBTABLE_ERROR_HIDDEN|", CompareMethod.Text) > 0 Then
                ExeRunningInHiddenMode = 12
            End If
            ' These two checks sit outside the chain and override it; a line with both markers
            ' ends in mode 9.
            If InStr(1, Command(), "#IS_SILENT$YES|", CompareMethod.Text) > 0 Then
                ExeRunningInHiddenMode = 8
            End If
            If InStr(1, Command(), "#Saveparentfile$", CompareMethod.Text) > 0 Then
                ExeRunningInHiddenMode = 9
            End If
            ' The GST mode and the default mode each choose a full set of file extension, recovery
            ' name, formula table, MIS database names, FAQ command and key field. Later code
            ' builds its paths from these globals.
            If GST_Software = 1 Then
                File_Extnsn = "wgst"
                AutorecoverStr = "autorecoverGST"
                Formula_Tbl = "FormulaGST"
                MISMDBname = "GSTMIS.mdb"
                TempMISMDBname = "TempGSTMIS.mdb"
                MIS_SQLDbName_Default = "GST_MIS"
                CommandForFAQ = "`PROGID`GST"
                MISRenameTxt = "GSTMISRename.txt"
                PrimaryKey = "GSTIN"
            Else
                File_Extnsn = "tax"
                AutorecoverStr = "autorecover"
                Formula_Tbl = "Formula"
                MISMDBname = "CommonMIS.mdb"
                TempMISMDBname = "TempCommonMIS.mdb"
                MIS_SQLDbName_Default = "CA-ERP_MIS"
                CommandForFAQ = "`PROGID`CAERP"
                MISRenameTxt = "CommonMISRename.txt"
                PrimaryKey = "PAN"
            End If
            StaticMIS_SQLDbName_Default = "STATIC_MIS"

            If GST_Software = 1 Then
                ProductTitle = "Welrezo GST"
            Else
                ProductTitle = "Welrezo CA-ERP"
            End If
            ' The label is first brought to the hyphenated form, so the GST replacement below
            ' always finds the text it replaces.
            lblfirsttime.Text = Replace(lblfirsttime.Text, "CA ERP", "CA-ERP", , , vbTextCompare)
            If GST_Software = 1 Then
                Me.BackColor = ColorTranslator.FromOle(RGB(225, 88, 72))
                Lbl1.ForeColor = System.Drawing.Color.White
                Lbl2.ForeColor = System.Drawing.Color.White
                Lbl3.ForeColor = System.Drawing.Color.White
                lblfirsttime.ForeColor = System.Drawing.Color.White
                Line1.BorderColor = System.Drawing.Color.White
                lblfirsttime.Text = Replace(lblfirsttime.Text, "CA-ERP", "GST", , , vbTextCompare)
            End If
            If bAppOTP Then
                ShowFirstTimeLabel()
            End If
            ' Part2 raises this to 2 when the user's log file is already locked by another open
            ' copy.
            IsFirtsCopyOpen = 1
            If GST_Software = 1 Then
                Me.BackgroundImageLayout = ImageLayout.None
                Me.BackgroundImage = ImageFromFile(curdir1 & "\icons\splashGST.bmp")
            Else
                Me.BackgroundImageLayout = ImageLayout.None
                Me.BackgroundImage = ImageFromFile(curdir1 & "\icons\splash.bmp")
            End If
            ' Set only here, so frmSplash_Activated1 does nothing after the AutoClose path, an
            ' early return or an error.
            frmSplash_loadcompleted = 1
        End If
        Exit Sub
err1:
        ' Error 70 (permission denied) is taken as another running copy. If endProg returns, the
        ' number is still 70 and the read-only check below also runs.
        If Err.Number = 70 Then
            Call Chk_SARALsupportdll_Version()
            If ExeRunningInHiddenMode = 0 Then MsgBoxvb6("Welrezo CA-ERP is currently running", MsgBoxStyle.Exclamation, "Welrezo")
            endProg("FrmSplash_Form_Load", True, False)
        End If
        If Err.Number = 53 Then
            If ExeRunningInHiddenMode = 0 Then MsgBoxvb6(Err.Description & ". Reinstall 'Welrezo CA-ERP' to fix problem", MsgBoxStyle.Critical + MsgBoxStyle.ApplicationModal, "Welrezo")
            ' Error 53 (file not found) is shown only in interactive mode 0, and Load resumes
            ' after the failing line.
            Resume Next
        End If
        ' For access errors (75, 70, 5), a read-only install folder starts repair 6; any other
        ' error is only logged.
        If Err.Number = 75 Or Err.Number = 70 Or Err.Number = 5 Then
            If read_only_check(curdir1) Then
                saral_repair(6, Me, Err.Description & Space(10) & "frmSplash_Load", "NO", False, False, False)
            Else
                Call msglog(Err.Description & Space(10) & "frmSplash_Load", False, True)
            End If
        Else
            Call msglog(Err.Description & Space(10) & "frmSplash_Load", False, True)
        End If
    End Sub
    ''' <summary>
    ''' Returns the second field of the first record in ServerInfo.txt whose first field is "PU". It
    ''' tries to recover that file first, and if it is still missing reads the first line of
    ''' PowerUser.txt. On any error it returns what it had so far, usually "".
    ''' </summary>
    Private Function GetPowerUserName() As String
        Dim userpath As String
        ' Holds the open file number while a file is open and 0 otherwise, so the error handler
        ' closes only a file that is really open.
        Dim r As Integer
        GetPowerUserName = ""
        Dim fhandle As Integer
        On Error GoTo fileerr
        Dim aparr() As String
        ReDim aparr(7)
        Dim fso As New Scripting.FileSystemObject
        If fso.FileExists(curdir1 & "\Server\ServerInfo.txt") = False Then
            Call RecoverServerFiles(curdir1 & "\Server\ServerInfo.txt", "ServerInfo.txt", True)
        End If

        If fso.FileExists(curdir1 & "\Server\ServerInfo.txt") Then
            fhandle = FreeFile()
            FileOpen(fhandle, curdir1 & "\Server\ServerInfo.txt", OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)
            r = fhandle
            While Not EOF(fhandle)
                ' Each FileGet reads one record into the eight-element array, so a file with no
                ' "PU" record runs to EOF and leaves the result "".
                FileGet(fhandle, aparr)
                If UCase(Trim(aparr(0))) = "PU" Then
                    GetPowerUserName = aparr(1)
                    Exit While
                End If
            End While
            FileClose(fhandle)
            r = 0
        Else
            userpath = curdir1 & "\Server\PowerUser.txt"
            fhandle = FreeFile()
            FileOpen(fhandle, userpath, OpenMode.Input, OpenAccess.Default, OpenShare.Shared)
            r = fhandle
            GetPowerUserName = LineInput(fhandle)
            FileClose(fhandle)
            r = 0
        End If
        fso = Nothing
        Exit Function
fileerr:
        fso = Nothing
        If r <> 0 Then FileClose(r)
        Exit Function
    End Function
    ''' <summary>
    ''' True when the install folder is on this PC. For a UNC folder such as "\\ACCT01\App", InStr
    ''' finds the backslash at 9, so Mid(…, 3, 6) gives "ACCT01", which is compared with pcname
    ''' ignoring case. Any error returns False.
    ''' </summary>
    Function CheckAppOpenedInstalledPC() As Boolean
        On Error GoTo err1
        Dim serverpcname, serverpath As String
        serverpath = curdir1
        If Mid(serverpath, 1, 2) = "\\" Then
            serverpcname = Mid(serverpath, 3, InStr(3, serverpath, "\") - 3)
        Else
            ' A mapped or local path is first turned into its UNC name; when no backslash is found
            ' from position 3 on, the path counts as this PC.
            serverpcname = CommonObj.GetGivenPathUNCname_InDll(serverpath, , True)
            If InStr(3, serverpcname, "\") > 0 Then
                serverpcname = Mid(serverpcname, 3, InStr(3, serverpcname, "\") - 3)
            Else
                CheckAppOpenedInstalledPC = True
                Exit Function
            End If
        End If
        If UCase(Trim(serverpcname)) = UCase(Trim(pcname)) Then
            CheckAppOpenedInstalledPC = True
        Else
            CheckAppOpenedInstalledPC = False
        End If
        Exit Function
err1:
    End Function

    ''' <summary>
    ''' The static counter persists across ticks, so from the third tick onward each tick calls
    ''' loadingmainform. Only its first call does anything, and that call also stops the timer.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer1.Tick
        On Error GoTo err1
        Static iTick As Integer
        iTick = iTick + 1
        If iTick >= 3 Then
            Call loadingmainform()
        End If
        Exit Sub
err1:
        Call msglog(Err.Description & Space(10) & "Timer1_Timer", False, True)
    End Sub
    ''' <summary>
    ''' Runs its body once per process (loadingmainformcalled): it stops the timer and hides the
    ''' splash. If a recovery start is flagged and auto_bool is False, it sets a recovery title on
    ''' the main window and sets the panel from the shortcut menu check. Outside hidden runs it
    ''' shows pop-up message 108, and then clears both recovery flags.
    ''' </summary>
    Sub loadingmainform()
        On Error GoTo err1
        If loadingmainformcalled Then Exit Sub
        loadingmainformcalled = True
        Timer1.Enabled = False
        ' Re-arms FormClosed so a later close of the splash still disposes it.
        issplashfrmclosed_forcefully = 0
        Me.Visible = False
        If flagautorecover Then
            If auto_bool = False Then
                If GST_Software = 1 Then
                    MDIItax.Text = "Autorecover - GST - Home Page"
                Else
                    MDIItax.Text = "Autorecover - Tax Computation - Home Page"
                End If
                ' menu_index looks up the "SHORTC" item among the view submenu items; its Checked
                ' state decides whether the main panel is shown.
                Call frmmain.panelvisible(MDIItax.mnusubviews.Item(menu_index(MDIItax.mnusubviews, "SHORTC")).Checked)
                If ExeRunningInHiddenMode = 0 And RecreateMISAutoContinue = False Then Call ShowPopUpMsg("#MsgID$108|", False, "", "")
            End If
            auto_bool = False
            flagautorecover = False
        End If
        Exit Sub
err1:
        Call msglog(Err.Description & Space(10) & "loadingmainform", False, True)
    End Sub
    ''' <summary>
    ''' A click, like the key handlers below, skips the wait for the timer and goes to the main form
    ''' at once.
    ''' </summary>
    Private Sub frmSplash_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Click
        On Error GoTo err1
        Call loadingmainform()
        Exit Sub
err1:
        Call msglog(Err.Description & Space(10) & "frmSplash_click", False, True)
    End Sub

    Private Sub frmSplash_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        On Error GoTo err1
        Call loadingmainform()
        If KeyCode = 0 Then eventArgs.Handled = True
        Exit Sub
err1:
        Call msglog(Err.Description & Space(10) & "frmSplash_KeyDown", False, True)
    End Sub
    Private Sub frmSplash_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        On Error GoTo err1
        Call loadingmainform()
        GoTo finish
err1:
        Call msglog(Err.Description & Space(10) & "frmSplash_KeyPress", False, True)
finish:
        ' The character is written back unchanged; the key is only marked handled when it is
        ' character 0.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then eventArgs.Handled = True
    End Sub
    ''' <summary>
    ''' Dispose inside this handler can lead to a second close event; the flag makes that second run
    ''' return at once.
    ''' </summary>
    Private Sub frmSplash_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        On Error GoTo err1
        If issplashfrmclosed_forcefully = 1 Then Exit Sub
        issplashfrmclosed_forcefully = 1
        Me.Dispose()
        Exit Sub
err1:
        Call msglog(Err.Description & Space(10) & "frmSplash_Unload", False, True)
    End Sub


    ''' <summary>
    ''' Shows the three extra labels and a bold first-time message. Any error jumps to the end, so a
    ''' failure here never stops loading.
    ''' </summary>
    Private Sub ShowFirstTimeLabel()
        On Error GoTo stderr3
        Lbl1.Visible = True
        Lbl2.Visible = True
        Lbl3.Visible = True
        lblfirsttime.Text = vbCrLf & vbCrLf & "                       First-time Process is being done."
        lblfirsttime.Font = VB6.FontChangeBold(lblfirsttime.Font, True)
stderr3:
    End Sub
    ''' <summary>
    ''' True only when the file exists. If the scripting object cannot be created (error 429 or that
    ''' HRESULT), the first failure re-registers the scripting runtime DLL and Resume retries the
    ''' failing line. A second failure shows a message, except for service runs and mode 8, and ends
    ''' the program. Other errors return False.
    ''' </summary>
    Function Isfileexist(ByVal filename As String, ByRef bfromServiceflag As Byte) As Boolean
        Dim fso As Scripting.FileSystemObject
        On Error GoTo passerr
        Dim ncount As Integer
        fso = New Scripting.FileSystemObject
        If fso.FileExists(filename) Then
            Isfileexist = True
        End If
        fso = Nothing
        Exit Function
passerr:
        If Err.Number = 429 Or Err.Number = &H8007007E Then
            ' ncount keeps its value across Resume because Resume stays in this same call, so the
            ' count reaches 2 only on a repeated failure.
            ncount = ncount + 1
            If ncount > 1 Then
                If bfromServiceflag = 0 And ExeRunningInHiddenMode <> 8 Then
                    MsgBoxvb6("'Welrezo CA-ERP' has encountered a problem. 'Welrezo CA-ERP' has already tried to fix the problem but could not fix it. Hence, 'Welrezo CA-ERP' can't open now." & vbCrLf & vbCrLf & "Contact Welrezo's Customer Care for further assistance.", MsgBoxStyle.Critical + MsgBoxStyle.ApplicationModal, ProductTitle)
                End If
                endProg("IsFileExist", False, False)
            Else
                DllCopyAndRegister(Me, Err.Description, "IsFileExist", "SCRRUN.DLL", True)
                Resume
            End If
        End If
    End Function
    Public Sub Registrwingridocx_Sysotp()
        Dim wingrid_sysotpdllpath As String
        Dim downlcopied, kpmg As Boolean
        Dim fso As Scripting.FileSystemObject
        On Error GoTo err1
        fso = New Scripting.FileSystemObject
        ' The whole check is skipped once the stored batch number equals batchno, which Load sets;
        ' an absent registry value reads as "" and never matches.
        If batchno = Trim(GetSetting("TelvaNix", "SysOTP", "Batch_Num", "")) Then Exit Sub
        wingrid_sysotpdllpath = fso.GetSpecialFolder(Scripting.SpecialFolderConst.SystemFolder).Path
        ' A missing ref copy is first fetched by CopyFileFromRef; if it is still missing, the
        ' register step is skipped and only the final version check runs.
        If fso.FileExists(curdir1 & "\ref\wingridCAERPV1.OCX") = False Then Call CopyFileFromRef(curdir1 & "\ref\wingridCAERPV1.OCX", "")
        If fso.FileExists(curdir1 & "\ref\wingridCAERPV1.OCX") Then
            If fso.FileExists(wingrid_sysotpdllpath & "\wingridCAERPV1.OCX") = False Then
                kpmg = True
                kpmg = False
            Else
                If IsFileVersionNewer(fso.GetFileVersion(curdir1 & "\ref\wingridCAERPV1.OCX"), fso.GetFileVersion(wingrid_sysotpdllpath & "\wingridCAERPV1.OCX")) Then kpmg = True
            End If
            If kpmg = True Then
                DllCopyAndRegister(Me, "", "Registrwingridocx_Sysotp", "wingridCAERPV1.OCX", True)
                ' Checked again after registering: a system copy that is still missing or still
                ' older means registering failed. Outside modes 4 and 8 the user is told, with
                ' advice on administrator rights when the program is not elevated, and the program
                ' ends.
                If fso.FileExists(wingrid_sysotpdllpath & "\wingridCAERPV1.OCX") = False Then
                    downlcopied = True
                ElseIf IsFileVersionNewer(fso.GetFileVersion(curdir1 & "\ref\wingridCAERPV1.OCX"), fso.GetFileVersion(wingrid_sysotpdllpath & "\wingridCAERPV1.OCX")) Then
                    downlcopied = True
                End If
                If downlcopied = True Then
                    If ExeRunningInHiddenMode <> 4 And ExeRunningInHiddenMode <> 8 Then
                        If IsUserAnAdmin() <> 1 Then
                            MsgBoxvb6("Software has encountered a problem. Please run the software as 'Administrator'. If still error persists, contact Welrezo's Customer Care for further assistance.", CInt(CDbl(CStr(0) & CStr(&H10))), "Welrezo")
                        Else
                            MsgBoxvb6("Welrezo Software has encountered a problem. Please contact Welrezo's Customer Care for further assistance.", CInt(CDbl(CStr(0) & CStr(&H10))), "Welrezo")
                        End If
                    End If
                    endProg("Registrwingridocx_Sysotp", False, False)
                End If
            End If
        End If
        If fso.FileExists(wingrid_sysotpdllpath & "\wingridCAERPV1.OCX") Then
            ' This is a string comparison of version texts, not a numeric one.
            If fso.GetFileVersion(wingrid_sysotpdllpath & "\wingridCAERPV1.OCX") < "1.0.0.0" Then
                MsgBoxvb6("Welrezo Software has encountered a problem. Please contact Welrezo's Customer Care for further assistance.", CInt(CDbl(CStr(0) & CStr(&H10))), "Welrezo")
                endProg("Registrwingridocx_Sysotp2", False, False)
            End If
        End If
        fso = Nothing
        Exit Sub
err1:
        Call msglog(Err.Description & Space(10) & "Registrwingridocx_Sysotp", False, True)
        fso = Nothing
    End Sub

    Private Function IsFileVersionNewer(ByVal sNewVer As String, ByVal sOldVer As String) As Boolean
        Dim vNew As System.Version = Nothing
        Dim vOld As System.Version = Nothing
        If System.Version.TryParse(sNewVer, vNew) AndAlso System.Version.TryParse(sOldVer, vOld) Then Return vNew > vOld
        Return sNewVer > sOldVer
    End Function

    Public Function FormComponents() As System.ComponentModel.ComponentCollection
        ' Hands out the component container's collection, so callers can reach the form's
        ' non-visual components.
        FormComponents = components.Components
    End Function
    ' 1 when the program runs with administrator rights, otherwise 0 (the shell's IsUserAnAdmin).
    Private Function IsUserAnAdmin() As Integer
        Try
            Return IIf(New System.Security.Principal.WindowsPrincipal(System.Security.Principal.WindowsIdentity.GetCurrent()).IsInRole(System.Security.Principal.WindowsBuiltInRole.Administrator), 1, 0)
        Catch ex As Exception
            ' A failure to read the current identity counts as not an administrator, which leads
            ' to the advice to run as administrator.
            Return 0
        End Try
    End Function

    ' The user's regional format (its language name) must be one the program reads dates and
    ' amounts in (GC_RegionalSettingsAllowList). Any other starts the regional-settings repair,
    ' which ends the program; one of GC_RegionalSettingsChangeList only shows how to change it.
    ' A format that cannot be read is left alone.
    Private Sub RegionalSettings_check(ByRef frm As Form)
        Dim lang As String = Trim(getRegionalSettingsString(False))
        If lang = "" Then Exit Sub
        ' Commas are added on both sides of the list and the name, so only a whole list item
        ' matches. A name "en" is not found in ",en-IN,en-GB,".
        If InStr(1, "," & GC_RegionalSettingsAllowList & ",", "," & lang & ",", CompareMethod.Text) > 0 Then Exit Sub
        ' The last argument is True only when the name is in the change list; it is passed to
        ' saral_repair.
        saral_repair(Regional_set_repair, frm, "Regional Settings error (Language-" & lang & ")", "SHOW", False, False, InStr(1, "," & GC_RegionalSettingsChangeList & ",", "," & lang & ",", CompareMethod.Text) > 0)
    End Sub

    ''' <summary>
    ''' Called from Shown after Load. It needs curdir1, PC_UserName, the run mode and batchno set by
    ''' Load. It takes a per-user data folder and holds its BlackBox.LOG on file number 255 and
    ''' Used.cnt on 254. It then creates the update and support objects, checks required folders,
    ''' picks colours and checks the grid control. A missing folder clears frmSplash_loadcompleted
    ''' and closes the form.
    ''' </summary>
    Private Sub frmsplash_Part2_load()
        Dim cnt As Byte
        Dim ssTmpName(25) As String
        On Error GoTo err2
        ' This replaces err2 at once, so the folder and log steps below continue past errors and
        ' test Err.Number themselves.
        On Error Resume Next
        ' With DomainUser.txt present the folder is named by user only; otherwise user and machine
        ' name, so one user on two PCs gets two folders.
        If Isfileexist(curdir1 & "\DomainUser.txt", bCalledFromService) Then
            CurUserAPPpath = curdir1 & "\UserData\" & PC_UserName
        Else
            CurUserAPPpath = curdir1 & "\UserData\" & PC_UserName & "_" & pcname()
        End If
        If IsFolderExist(curdir1 & "\UserData") = False Then
            MkDir(curdir1 & "\UserData")
        End If
        If IsFolderExist(CurUserAPPpath) = False Then
            MkDir(CurUserAPPpath)
            newUserdataCreated = 1
        End If
        Call CheckFirstCopyOpen()
        lastopenfileinfotxt = CurUserAPPpath & "\LastfileBeforeupdate.txt"
        ' The file stays open with writes locked to this process, so a second copy using the same
        ' folder fails here and Err.Number is set.
        FileOpen(255, CurUserAPPpath & "\BlackBox.LOG", OpenMode.Random, OpenAccess.ReadWrite, OpenShare.LockWrite, 500)
        If Err.Number Then
            IsFirtsCopyOpen = 2
            ' Tries folders _#2, _#3 and so on. The first one that does not exist is created and
            ' used. An existing one is used when its log can still be opened, meaning no running
            ' copy holds it.
            For cnt = 2 To 255
                If IsFolderExist(CurUserAPPpath & "_#" & cnt) = False Then
                    CurUserAPPpath = CurUserAPPpath & "_#" & cnt
                    MkDir(CurUserAPPpath)
                    FileOpen(255, CurUserAPPpath & "\BlackBox.LOG", OpenMode.Random, OpenAccess.ReadWrite, OpenShare.LockWrite, 500)
                    newUserdataCreated = 2
                    Exit For
                Else
                    ' The new On Error statement clears Err, so the test below reflects only this
                    ' FileOpen.
                    On Error GoTo err2
                    On Error Resume Next
                    FileOpen(255, CurUserAPPpath & "_#" & cnt & "\BlackBox.LOG", OpenMode.Random, OpenAccess.ReadWrite, OpenShare.LockWrite, 500)
                    If Err.Number = 0 Then
                        CurUserAPPpath = CurUserAPPpath & "_#" & cnt
                        Exit For
                    End If
                End If
            Next
        End If
        ' The first-time label appears only when the base user folder was new (1), not when a
        ' numbered spare folder was created (2).
        If newUserdataCreated = 1 Then ShowFirstTimeLabel()
        On Error GoTo err2
        If bCalledFromService = 1 Then
            ' For service runs the licence file is read into ssTmpName; a positive third field
            ' switches to mode 4 before the interactive checks below.
            Call FileReadWrite(curdir1 & "\Update\SrvrLicInfo.txt", False, 25, "0", "R", ssTmpName, "", Nothing, "0", "", False, False, "frmsplash_Form_Load", False, Nothing)
            If Val(ssTmpName(2)) > 0 Then ExeRunningInHiddenMode = 4
            Array.Clear(ssTmpName, 0, ssTmpName.Length)
        End If
        Call RegionalSettings_check(Me)
        If IsNWCopy(curdir1, True) Then STaxRunInNW = True
        CommonUpdate = New Global.CommonUpdate.Class1
        Call CommonUpdate.loadReqdforms(frmmodule.lbl)

        On Error Resume Next
        ' If the support object cannot be created, the error is logged. In mode 0 the user may
        ' choose to report it, which starts the launcher hidden with an auto-query argument. The
        ' program then ends either way.
        CommonObj = New SARALsupport.Class1
        If Err.Number Then
            CommonObj = Nothing
            Call msglog("SARALsupport Dll initialise error.Check 'SaralSupportErr.Log' file.", False, True)
            If ExeRunningInHiddenMode = 0 Then
                If IsUserAnAdmin() <> 1 Then
                    If MsgBoxvb6("Error No.: 3485" & vbCrLf & vbCrLf & ProductTitle & " has encountered a problem. Please run the software as 'Administrator'.  If problem persists, please report the problem to us." & vbCrLf & vbCrLf & "(Please refer above mentioned Error id, if sending query to us using 'Query manager' option given in our website)" & vbCrLf & vbCrLf & "Do you want to report this problem to Welrezo now?", MsgBoxStyle.Critical + MsgBoxStyle.YesNo + MsgBoxStyle.ApplicationModal, "Welrezo CA ERP") = MsgBoxResult.Yes Then
                        Call CheckAndShell(curdir1 & "\Welrezo_Launcher.exe", "#Send_autoqry$YES|#PRODUCT$" & ProductTitle & "|", False, AppWinStyle.Hide, -1, "")
                    End If
                Else
                    If MsgBoxvb6("Error No.: 3485" & vbCrLf & vbCrLf & ProductTitle & " has encountered a problem. Do you want to report this problem to Welrezo?" & vbCrLf & vbCrLf & "(Please refer above mentioned Error id, if sending query to us using 'Query manager' option given in our website)", MsgBoxStyle.Critical + MsgBoxStyle.YesNo + MsgBoxStyle.ApplicationModal, "Welrezo CA ERP") = MsgBoxResult.Yes Then
                        Call CheckAndShell(curdir1 & "\Welrezo_Launcher.exe", "#Send_autoqry$YES|#PRODUCT$" & ProductTitle & "|", False, AppWinStyle.Hide, -1, "")
                    End If
                End If
            End If
            End
        End If
        Call Chk_SARALsupportdll_Version()
        Call fillencdictionary()
        Call CommonObj.loadReqdforms(frmmain._Label1_0, frmmodule.lbl, MDIItax.Label1)
        ' CRC, lite-version and batch-number checks run only in modes 0, 4 and 8 and not during an
        ' automatic MIS recreate.
        If (ExeRunningInHiddenMode = 0 Or ExeRunningInHiddenMode = 4 Or ExeRunningInHiddenMode = 8) And RecreateMISAutoContinue = False Then
            If InstalledSetupOption = 0 Then Call CheckIfLiteVersion(False)
            If bAppOTP And InstalledSetupOption = 1 Then Call MatchCRC(False)
            If Isfileexist(curdir1 & "\Ref\MatchRefCRC.txt", bCalledFromService) Then Call MatchCRC(True)
            Call CheckAndAddMinorBatchNumber()
        End If
        On Error GoTo err2
        ' Used.cnt is held with the same write lock as the log; from here on errors go to err2.
        FileOpen(254, CurUserAPPpath & "\Used.cnt", OpenMode.Random, OpenAccess.ReadWrite, OpenShare.LockWrite, 500)
        Call msglog("    Program opening time : " & Now, False, False)
        ' The same steps repeat for each of Icons, dbmain and Miscdb. A message is shown only in
        ' interactive runs, and clearing frmSplash_loadcompleted makes Activated1 skip the main
        ' windows before the form closes.
        If check_folder_create_if_not(curdir1 & "\Icons", False, "Nothing") = False Then
            If ExeRunningInHiddenMode = 0 And RecreateMISAutoContinue = False Then MsgBoxvb6("'Icons' Folder does not exist.", MsgBoxStyle.Information, "Program ending.")
            frmSplash_loadcompleted = 0
            If Me.IsHandleCreated = False Then
                Me.Select()
            End If
            Me.Close()
            Exit Sub
        End If
        If check_folder_create_if_not(curdir1 & "\dbmain", False, "Nothing") = False Then
            If ExeRunningInHiddenMode = 0 And RecreateMISAutoContinue = False Then MsgBoxvb6("'dbmain' Folder does not exist. Re-install 'Welrezo CA-ERP' to fix the problem.", MsgBoxStyle.Critical + MsgBoxStyle.ApplicationModal, "Welrezo")
            frmSplash_loadcompleted = 0
            If Me.IsHandleCreated = False Then
                Me.Select()
            End If
            Me.Close()
            Exit Sub
        End If
        If check_folder_create_if_not(curdir1 & "\Miscdb", False, "Nothing") = False Then
            If ExeRunningInHiddenMode = 0 And RecreateMISAutoContinue = False Then MsgBoxvb6("'Miscdb' Folder does not exist.", MsgBoxStyle.Information, "Program ending.")
            frmSplash_loadcompleted = 0
            If Me.IsHandleCreated = False Then
                Me.Select()
            End If
            Me.Close()
            Exit Sub
        End If
        ' The screen's bits per pixel. More than 8 selects the fuller palette, and 8 or fewer
        ' selects flatter colours.
        currentcolorbit = Screen.PrimaryScreen.BitsPerPixel
        If currentcolorbit > 8 Then
            ' Both branches pick the creation colour by mode in the same way; only form2dcolorin,
            ' colorin and colorHeading differ with colour depth.
            subwindowcreatdedindication = 15466495
            If GST_Software = 1 Then subwindowcreatdedindication = 15794175
            form2dcolorin = 14278109
            colorFront = 8421504
            colorin = 13883874
            colorHeading = 4718592
            colorsubHeading = 4194304
        Else
            subwindowcreatdedindication = 15466495
            If GST_Software = 1 Then subwindowcreatdedindication = 15794175
            form2dcolorin = 12632256
            colorFront = 8421504
            colorin = 12632256
            colorHeading = 8958608
            colorsubHeading = 4194304
        End If
        foc = False
        ' Runs last, after the palette is set, and may end the program.
        Call Registrwingridocx_Sysotp()
        Exit Sub
err2:
        ' Same handling as Load's err1, with this method's name in messages and logs.
        If Err.Number = 70 Then
            Call Chk_SARALsupportdll_Version()
            If ExeRunningInHiddenMode = 0 Then MsgBoxvb6("Welrezo CA-ERP is currently running", MsgBoxStyle.Exclamation, "Welrezo")
            endProg("frmsplash_load_Part2", True, False)
        End If
        If Err.Number = 53 Then
            If ExeRunningInHiddenMode = 0 Then MsgBoxvb6(Err.Description & ". Reinstall 'Welrezo CA-ERP' to fix problem", MsgBoxStyle.Critical + MsgBoxStyle.ApplicationModal, "Welrezo")
            Resume Next
        End If
        If Err.Number = 75 Or Err.Number = 70 Or Err.Number = 5 Then
            If read_only_check(curdir1) Then
                saral_repair(6, Me, Err.Description & Space(10) & "frmsplash_load_Part2", "NO", False, False, False)
            Else
                Call msglog(Err.Description & Space(10) & "frmsplash_load_Part2", False, True)
            End If
        Else
            Call msglog(Err.Description & Space(10) & "frmsplash_load_Part2", False, True)
        End If
    End Sub
    ''' <summary>
    ''' Does its work once after a complete load. It starts the timer as a fallback, shows the main
    ''' windows and centres the offer frame on toolbar 4, minus 160 twips. It hides the toolbars
    ''' while they are resized to 23 pixels, then calls loadingmainform, which hides the splash.
    ''' </summary>
    Private Sub frmSplash_Activated1()
        On Error GoTo ErrHandler
        If frmSplash_loadcompleted = 0 Then Exit Sub
        frmSplash_loadcompleted = 0
        If foc = False Then
            Timer1.Enabled = True 'not thru startup path so starting timer
            MDIItax.Show()
            Call frmmain.Select()
            ' setleftpos gives an offset within toolbar 4; half the frame's width is taken off so
            ' the frame's middle sits at that point.
            frmmain.Fraoffer.Left = frmmain.Toolbar(4).Left + setleftpos(frmmain.Toolbar(4), 6) - frmmain.Fraoffer.Width / 2 - VB6.TwipsToPixelsX(160)
            frmmain.Refresh()
            With frmmain
                .Toolbar(1).Visible = False
                .Toolbar(2).Visible = False
                .Toolbar(3).Visible = False
                .Toolbar(4).Visible = False
                .picNext(0).Visible = False
                .Toolbar(0).Height = 23
                .Toolbar(1).Height = 23
                .Toolbar(2).Height = 23
                .Toolbar(3).Height = 23
                .Toolbar(4).Height = 23
                .Toolbar(5).Height = 23
                .picdummy.Height = 23
                .Toolbar(1).Visible = True
                .Toolbar(2).Visible = True
                .Toolbar(3).Visible = True
                .Toolbar(4).Visible = True
                .picNext(0).Visible = True
            End With
            Me.BringToFront()
            loadingmainform()
            foc = True
        End If
        Exit Sub
ErrHandler:
        ' The error picks the repair: 339 (component not registered or missing) or any message
        ' naming the grid control gives repair 22; the class-not-registered message for that
        ' component gives repair 70; anything else is only logged.
        If Err.Number = 339 Then
            'Message for Read-only folder or restricted user
            saral_repair(22, Me, Err.Description & Space(10) & " frmSplash_Activate", "SHOW", False, False, False)
        ElseIf InStr(1, UCase(Err.Description), "WINGRIDCAERPV1.OCX") > 0 Then
            saral_repair(22, Me, Err.Description & Space(10) & " frmSplash_Activate", "SHOW", False, False, False)
        ElseIf InStr(1, UCase(Err.Description), "Retrieving the COM class factory for component with CLSID {0865EBB0-AA5B-4367-A730-EFFBB69236C1} failed due to the following error: 80040154 Class not registered (Exception from HRESULT: 0x80040154", CompareMethod.Text) > 0 Then
            saral_repair(70, Me, Err.Description & Space(10) & "frmSplash_Activate", "SHOW", False, False, False)
        Else
            Call msglog(Err.Description & Space(10) & " frmSplash_Activate", False, True)
        End If
    End Sub

    ''' <summary>
    ''' Fixes the order Part2 then Activated1 after the form is first displayed. Hidden runs hide
    ''' the splash first, and the refresh paints the splash before the slow Part2 work starts.
    ''' </summary>
    Private Sub frmSplash_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try
            If ExeRunningInHiddenMode > 0 Then Me.Hide()
            Me.Refresh()
            frmsplash_Part2_load()
            frmSplash_Activated1()
        Catch ex As Exception
            Call msglog(Err.Description & Space(10) & " frmSplash_Shown", False, True)
        End Try
    End Sub
End Class
