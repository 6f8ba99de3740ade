' Wires the main form's toolbar and menu actions to data-entry popups, online tax-portal actions
' and a bulk XML export. ITRDataEntry validates first, then shows a popup menu and either shows it
' again or goes on to the details click. Form26AS picks a browser route from a mode byte and
' builds a marker-delimited string for a login helper. The menu-array handlers forward the clicked
' item's Tag to one shared handler. PrepareXMLFiles converts each file listed in a grid into an
' XML file in a new timestamped folder, using form-level flags (ExportDataToTDS, can_pro,
' XMLSavePath) while it runs, and resets them on both the normal and the error exit.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports Microsoft.VisualBasic.PowerPacks
Imports System.IO
Imports System.Collections.Generic
Imports System.Threading
Imports Microsoft.Win32
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class frmmain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' SetXYForPopup chooses where the menu appears: False uses the mouse position and True a point
    ''' under toolbar item 4. If the popup leaves Showagain at 1, the sub calls itself with the same
    ''' arguments, so the menu keeps reappearing until a choice leaves Showagain at 0, and only then
    ''' does toolbar_enterdetailsclick run.
    ''' </summary>
    Sub ITRDataEntry(Optional ByRef SetXYForPopup As Boolean = False, Optional ByRef ITROpened As Boolean = False)
        On Error GoTo ErrHandler
        If ProcessBeforeToolBarClick(1) = False Then Exit Sub
        Dim ctrl1Text As String
        ' Removes "FORM" case-insensitively and trims, so "form ITR-1" becomes "ITR-1".
        ctrl1Text = Trim(Replace(itr_alreadyentered, "FORM", "", , , vbTextCompare))

        Dim cerrorlist As String
        cerrorlist = itr_form_validation_new("", "", "")
        ' A True result means DirectOrPopup dealt with the action itself, so no popup is shown.
        If DirectOrPopup(1, ctrl1Text, cerrorlist, ITROpened) = True Then
            Exit Sub
        End If
        mnuheadingtoolbarbutton.Text = "Data Entry - ITRs"

        Call set_popupitr_visibleproperty(ctrl1Text, cerrorlist)
        Toolbar_options = 1
        fbtflag = 0
        ' Showagain is cleared before the popup, so only a change made while the popup is open
        ' causes the re-display below.
        Showagain = 0
        If SetXYForPopup = False Then
            ShowPopupMenu(Control.MousePosition.X, Control.MousePosition.Y, Me, mnuTbEret, False)
        Else
            ' Places the menu 24 pixels below the bottom edge of toolbar item 4, offset
            ' horizontally by setleftpos.
            ShowPopupMenu(Toolbar.Item(4).Left + setleftpos(Toolbar.Item(4), 1), Toolbar.Item(4).Top + Toolbar.Item(4).Height + 24, Me, mnuTbEret, False)
        End If
        If Showagain = 1 Then
            ITRDataEntry(SetXYForPopup, ITROpened)
        Else
            toolbar_enterdetailsclick(False, ITROpened, "")
        End If
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "ITRDataEntry", False, True)
    End Sub


    ''' <summary>
    ''' is26ASview selects the action: 0 downloads for the current assessment year, 2 views the next
    ''' year, 3 downloads the next year, and 1 or any other value views the current year. Only mode
    ''' 1 consults the stored default browser, which can block the action or route it to the
    ''' embedded web view.
    ''' </summary>
    Private Sub Form26AS(Optional ByRef is26ASview As Byte = 0)
        On Error GoTo ErrHandler
        Dim strURL As String
        Dim UsebrowserFlag As Boolean = False
        Dim winHWND As String = ""
        Dim NewBrowserFlag As Boolean
        Dim attachburl As Boolean = False
        Dim ChromeStatus As Boolean
        Dim FullPath26asBulk As String
        Dim GetWebMethod As String = ""

        If BlockOnlineFeatures("FORM26AS", "") = True Then Exit Sub

        Dim WebViewbrowser As String

        WebViewbrowser = ""
        If is26ASview = 1 Then
            ' True means the feature is blocked or already dealt with.
            If Decide_browser_or_block("26ASVIEW_DEFAULT_BROWSER_NEW", "FORM26ASVIEW", WebViewbrowser) = True Then
                Exit Sub
            End If
        End If

        Dim validChromeVersion As Boolean

        ' Modes 0 and 3 skip the browser version check. Mode 1 with the embedded browser also
        ' skips it once can_continue_in_Webview confirms that component is present, and sets flags
        ' to attach to an existing window matched by winHWND.
        If is26ASview = 0 Or is26ASview = 3 Then
            validChromeVersion = True
        ElseIf is26ASview = 1 AndAlso WebViewbrowser = "WELREZO BROWSER 2.0" AndAlso can_continue_in_Webview() = True Then
            NewBrowserFlag = False
            winHWND = "incometax.gov.in"
            UsebrowserFlag = True
            attachburl = True
            validChromeVersion = True
        Else
            ' Every other case, including mode 2 and mode 1 when the web view is unavailable,
            ' proceeds only if the browser version check passes.
            validChromeVersion = ChromeVersionValid(1, False, ChromeStatus, False, "", False, False, False)
        End If

        If validChromeVersion Then
            If is26ASview = 0 Or is26ASview = 3 Then
                ' Download modes need an automation method first, because that method is written
                ' into the command string.
                If GetMethodForAutomation(GetWebMethod, "AUTOMATION_DEFAULT_METHOD_26AS", False) = False Then Exit Sub

                'this is new addition as we do not want to see 26as download in M1
                If CheckWebfeatureBlocked_new("CAERP_MENU_BLOCK", "FORM26ASDOWNLOAD", False, GetWebMethod) = True Then Exit Sub

            End If
            ' The download path is computed for every mode, but only modes 0 and 3 put it into the
            ' string.
            FullPath26asBulk = CreatePathForChrom26asDown()

            If is26ASview = 0 Then
                ' Each value sits between paired markers such as "$AY%...$AY%" so the receiving
                ' program can cut it out. If AssYear were "2024-2025", Mid(AssYear, 8, 2) would
                ' give "25" for the profile year.
                strURL = "$AY%" & AssYear & "$AY%" + "$ZIPPATH%" & FullPath26asBulk & "$ZIPPATH%" + ChromeCmdlineformat(ay_First_part & "-" & Mid(AssYear, 8, 2), "PRFL_AY", "") + ChromeCmdlineformat(GetWebMethod, "AUTOMATION_METHOD", "")
                ' Option Strict Off makes Mid(...) - 1 numeric, and & binds after -, so "25"
                ' becomes 24 in the previous-year field.
                strURL = strURL & ChromeCmdlineformat("TEXT", "TYPE", "") & ChromeCmdlineformat(ay_First_part - 1 & "-" & Mid(AssYear, 8, 2) - 1, "PRFL_PREV_AY", "")
                LoginToIT_Chrom("FORM26AS", strURL, False, NewBrowserFlag, "", False, "", False)
            ElseIf is26ASview = 2 Then
                ' The next year is built arithmetically: with AssYear "2024-2025",
                ' Mid(Trim(AssYear), 6, 4) + 1 gives 2026 before it is concatenated.
                LoginToIT_Chrom("FORM26ASVIEW", "$AY%" & CStr(ay_First_part + 1) & "-" & Mid(Trim(AssYear), 6, 4) + 1 & "$AY%" & ChromeCmdlineformat("HTML", "TYPE", ""), False, NewBrowserFlag, "", UsebrowserFlag, winHWND, attachburl)
            ElseIf is26ASview = 3 Then
                strURL = "$AY%" & CStr(ay_First_part + 1) & "-" & Mid(Trim(AssYear), 6, 4) + 1 & "$AY%$ZIPPATH%" & FullPath26asBulk & "$ZIPPATH%" + ChromeCmdlineformat(GetWebMethod, "AUTOMATION_METHOD", "")
                strURL = strURL & ChromeCmdlineformat("TEXT", "TYPE", "")
                LoginToIT_Chrom("FORM26AS_NXTAY_XL", strURL, False, NewBrowserFlag, "", False, "", False)
            Else
                LoginToIT_Chrom("FORM26ASVIEW", "$AY%" & AssYear & "$AY%" & ChromeCmdlineformat("HTML", "TYPE", ""), False, NewBrowserFlag, "", UsebrowserFlag, winHWND, attachburl)
            End If
        End If
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "Form26AS", False, True)
    End Sub
    ''' <summary>
    ''' Returns True only when the .NET check passes and the web-view folder already exists. If the
    ''' folder is missing, it shows a message, starts the downloader for that folder and returns
    ''' False, so Form26AS falls back to the browser version check.
    ''' </summary>
    Function can_continue_in_Webview() As Boolean
        Try
            Dim Webviewappfolder = "webview_109.0.1518.140"

            Dim versioncheck = check_dotnetver_4point5()
            If versioncheck = True Then
                Dim folderexist As Boolean
                ' The parent folder is created first so the downloader has a destination.
                If Not My.Computer.FileSystem.DirectoryExists(curdir1 & "\Webview\Application") Then
                    CreateFolderRecursive(curdir1 & "\Webview\Application")
                End If
                folderexist = My.Computer.FileSystem.DirectoryExists(curdir1 & "\Webview\Application\" & Webviewappfolder)

                If folderexist = True Then
                    Return True
                Else
                    'case handling the Error message No#92
                    ShowPopUpMsg("#MsgID$360|", False, "", "")
                    Call CheckAndShell(curdir1 & "\update\OtherDownload.exe", "SARAL*#OTHERFEATURE#" & batchno & "||WEBVIEW||DOWNLOAD||HIDE||" & _
                                                                  curdir1 & "\Webview\Application\webview_109.0.1518.140||", False, AppWinStyle.NormalFocus, -1, "")
                    Return False
                End If
            Else
                Return False
            End If
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "can_continue_in_Webview", False, True)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Each menu item carries its action key in Tag, and the shared handler dispatches on that
    ''' value rather than on Index.
    ''' </summary>
    Public Sub mnuOnlineArray_Click(ByRef Index As Integer)
        On Error GoTo ErrHandler
        mnuHelpArray_Click_event(MDIItax.mnuOnlineArray.Item(Index).Tag)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "mnuOnlineArray_Click", False, True)
    End Sub

    Public Sub mnuOnlineCA_UDIN_Array_Click(ByRef Index As Integer)
        On Error GoTo ErrHandler
        ' Appends ">aa" to proc_stack before dispatching, as other steps in this file append their
        ' own markers.
        proc_stack += ">aa"
        mnuHelpArray_Click_event(MDIItax.mnuOnlineCA_UDIN_Array.Item(Index).Tag)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "mnuOnlineCA_UDIN_Array_Click", False, True)
    End Sub

    Public Sub mnuOtherArray_Click(ByRef Index As Integer)
        On Error GoTo ErrHandler
        mnuHelpArray_Click_event(MDIItax.mnuOtherArray.Item(Index).Tag)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "mnuOtherArray_Click", False, True)
    End Sub

    ''' <summary>
    ''' Runs the blank-forms dialog with impcon set to 13, then releases lock 5 and deletes its lock
    ''' file. It exits early if the feature check fails (made only for setup option 2), if closing
    ''' the current file returns 1, or if CheckFileLock reports the lock.
    ''' </summary>
    Private Sub mnuExporttoTds_Click()

        On Error GoTo ErrHandler
        If InstalledSetupOption = 2 Then
            If ChkFeatureAvailable(Me, "OTHERS", True, False) = False Then Exit Sub
        End If
        If imgclosefile_ClickEvent = 1 Then Exit Sub
        If CheckFileLock(5, False, False, "") = True Then Exit Sub


        ' impcon is set before the modal dialog opens, so the dialog and the after-close step both
        ' see 13.
        impcon = 13

        frmblankforms.ShowDialog()

        If IsFormLoaded("frmblankforms", "") = False Then
            Disposeforms(frmblankforms)
        End If
        proc_stack += ">ab"
        after_blankform_close_process()

        ' The lock handle is closed before the file is deleted, since an open handle would keep
        ' the file in use.
        If ifreeLockfile(5) <> 0 Then
            FileClose(ifreeLockfile(5))
        End If
        DeleteFileNew(data_folder_path & "\OtherData\ConExportTDSLock.txt", "mnuExporttoTds_Click", "")

        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "mnuExporttoTds_Click", False, True)
    End Sub


    ''' <summary>
    ''' Column 0 of msfg holds full file paths and column 1 receives "PWD" for files the converter
    ''' returns that way. The first pass tries every row, and the second pass, run after the user
    ''' confirms, retries only the rows marked "PWD".
    ''' </summary>
    Public Sub PrepareXMLFiles(ByRef msfg As AxwingridCAERPV1.Axwingrid)

        On Error GoTo ErrHandler
        Dim errmessage As String
        Dim ref_yr As String
        Dim FileOK As Boolean
        Dim i As Integer, DupCtr As Integer
        Dim FullPath As String
        Dim FileName As String
        Dim ImportDataFolder As String

        Dim fsys As New Scripting.FileSystemObject
        Dim consecfilecount As Integer
        Dim ans As String

        Dim grd_name As String

        ' A temporary grid collects failures as file name, parent folder and reason. It is removed
        ' on both exit paths.
        grd_name = "msfgXMLExportResult"
        ans = ""

        If Not addGridControl(Me, grd_name) Then Exit Sub

        With CObj(Controls.Item(grd_name))
            .rows = 1
            .cols = 3
            .set_TextMatrix(0, 0, "File Name")
            .set_TextMatrix(0, 1, "File path")
            .set_TextMatrix(0, 2, "Failure Reasons ")
        End With

        ref_yr = AssYear

        ImportDataFolder = fGetSpecialFolder(0, Me)
        ' "HH" is the 24-hour clock, so runs twelve hours apart on one day get different folder
        ' names.
        ImportDataFolder = fsys.BuildPath(ImportDataFolder, "TDSXML_" & Format(Now, "dd-MMM-yyyy HH.mm.ss"))

        ' An existing folder with the same timestamped name is deleted first, so the export always
        ' starts empty.
        If fsys.FolderExists(ImportDataFolder) Then fsys.DeleteFolder(ImportDataFolder, True)
        fsys.CreateFolder(ImportDataFolder)

        CmdCancelMI.Text = "Cancel Export"

        CmdCancelMI.Visible = True
        Label2.Item(5).Text = "Note: You can minimize this window and work on other programs. After completion of the process, this window will be maximized automatically."
        Label2.Item(5).Visible = True
        LblMassImport.Text = "Generating XML files for export of data to Welrezo TDS software is going on. It may take a few minutes. Please Wait......."

        ' The bar is widened to fit the label, then bar, label, note and button are centred on the
        ' primary screen in twips and converted back to pixels.
        If VB6.PixelsToTwipsX(LblMassImport.Width) > VB6.PixelsToTwipsX(PbarMassImport.Item(0).Width) Then
            PbarMassImport.Item(0).Width = LblMassImport.Width
        End If

        PbarMassImport.Item(0).Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Screen.PrimaryScreen.Bounds.Width) / 2 - VB6.PixelsToTwipsX(PbarMassImport.Item(0).Width) / 2)
        LblMassImport.Left = PbarMassImport.Item(0).Left
        Label2.Item(5).Left = PbarMassImport.Item(0).Left
        CmdCancelMI.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Screen.PrimaryScreen.Bounds.Width) / 2 - VB6.PixelsToTwipsX(CmdCancelMI.Width) / 2)

        PbarMassImport.Item(0).Style = ProgressBarStyle.Marquee
        ' Maximum equals the row count, and each non-"PWD" result advances the bar by one.
        PbarMassImport.Item(0).Maximum = msfg.rows

        FraMassImport.Visible = True
        PbarMassImport.Item(1).Visible = False
        FraMassImport.BringToFront()
        Me.Refresh()

        PbarMassImport.Item(0).Value = 0

        Dim OldTimerFlag As Boolean

        ' Timer1 is switched off for the export and restored to its previous state on both exit
        ' paths.
        OldTimerFlag = Timer1.Enabled
        ExportDataToTDS = 1
        ' can_pro is the cancel flag; the DoEvents calls let the cancel button set it, and it is
        ' checked before each pass and each file.
        can_pro = False
        Timer1.Enabled = False
        ref_table_name = ""

        Dim t As Byte

        For t = 1 To 2
            System.Windows.Forms.Application.DoEvents()
            If can_pro = True Then Exit For
            If t = 2 Then
                ' consecfilecount counts the "PWD" results from pass 1. If any exist, the user is
                ' asked how to proceed: No ends the export, otherwise the count is reset for pass
                ' 2.
                If consecfilecount > 0 Then
                    Label2.Item(5).Visible = False
                    If MDIItax.WindowState = FormWindowState.Minimized Then
                        MDIItax.WindowState = FormWindowState.Normal
                    End If

                    If MsgWelrezo("21", "filecount", CStr(consecfilecount), "") = MsgBoxResult.No Then
                        Exit For
                    Else
                        consecfilecount = 0
                    End If
                End If
            End If
            For i = 0 To msfg.rows - 1
                System.Windows.Forms.Application.DoEvents()

                If can_pro = True Then Exit For
                FileOK = False
                ' Pass 1 accepts every row; pass 2 accepts only rows whose column 1 reads "PWD".
                If t = 1 Then FileOK = True Else If msfg.get_TextMatrix(i, 1) = "PWD" Then FileOK = True
                If FileOK = True Then

                    FullPath = msfg.get_TextMatrix(i, 0)
                    If fsys.FileExists(FullPath) Then
                        FileName = fsys.GetFile(FullPath).Name
                        ' Keeps the name up to and including its last dot and adds "xml", so
                        ' "a.b.txt" becomes "a.b.xml".
                        XMLSavePath = fsys.BuildPath(ImportDataFolder, Mid(FileName, 1, InStrRev(FileName, ".", , vbBinaryCompare)) & "xml")

                        DupCtr = 0
                        ' Name clashes get a numeric suffix, for example "a.xml" becomes
                        ' "a_1.xml", then "a_2.xml", until the name is free.
                        Do While fsys.FileExists(XMLSavePath)
                            DupCtr = DupCtr + 1
                            XMLSavePath = fsys.BuildPath(ImportDataFolder, Mid(FileName, 1, InStrRev(FileName, ".", , vbBinaryCompare) - 1) & "_" & DupCtr & ".xml")
                        Loop

                        proc_stack += ">ac"
                        errmessage = ExportDataToXML(FullPath, ref_yr, t)

                        ' "PWD" marks the row for pass 2 and does not move the bar. An empty
                        ' result is a success, and any other text is recorded as the failure
                        ' reason.
                        If errmessage = "PWD" Then
                            msfg.set_TextMatrix(i, 1, errmessage)
                            consecfilecount = consecfilecount + 1
                        Else
                            If errmessage <> "" Then
                                With CType(Controls.Item(grd_name), AxwingridCAERPV1.Axwingrid)
                                    .rows = .rows + 1
                                    .set_TextMatrix(.rows - 1, 0, FileName)
                                    .set_TextMatrix(.rows - 1, 1, fsys.GetParentFolderName(msfg.get_TextMatrix(i, 0)))
                                    .set_TextMatrix(.rows - 1, 2, errmessage)
                                End With
                            End If
                            pBarIncrement(PbarMassImport.Item(0), 1)
                        End If
                    End If
                    ' XMLSavePath is cleared after every accepted row, so no path carries over to
                    ' the next file.
                    XMLSavePath = ""

                End If

            Next
        Next

        PbarMassImport.Item(0).Value = PbarMassImport.Item(0).Maximum

        If MDIItax.WindowState = FormWindowState.Minimized Then
            MDIItax.WindowState = FormWindowState.Normal
        End If

        If can_pro = False Then

            ' More than one row means at least one failure below the header. A title row is
            ' inserted on top before the grid is sent to the spreadsheet report.
            If CObj(Controls.Item(grd_name)).rows > 1 Then
                ans = "The Files from which data could not be exported are reported in an Excel file.."

                CObj(Controls.Item(grd_name)).AddItem("Data from the following files could not be exported.", 0)
                GetErrReportInXl(Controls.Item(grd_name), "", 2)
            End If


            ' Errors are ignored around the folder checks: an empty output folder is deleted,
            ' otherwise the import instructions go before any failure note and the folder is
            ' opened in the shell.
            On Error Resume Next
            If fsys.GetFolder(ImportDataFolder).Size = 0 Then
                fsys.DeleteFolder(ImportDataFolder, False)
            Else
                ans = "The 'xml' file created for import to Welrezo TDS software is saved in '" & ImportDataFolder & "'." & vbCrLf & vbCrLf & _
                        "Now, open Welrezo TDS software -> select Q4 of appropriate financial year, go to 'File' menu -> 'Import salary details' -> 'Import' -> Select the folder which contains 'xml' files and click 'OK'." & vbCrLf & vbCrLf & _
                        ans

                ShellExecute(Handle.ToInt32, "OPEN", ImportDataFolder, "", "", 1)
            End If

            On Error GoTo ErrHandler
        End If

        If ans <> "" Then
            ' The text goes to the external message program with "##" separating the message from
            ' the window title.
            Call CheckAndShell(curdir1 & "\SupportPrg\Msg\Msg.exe", ans & "##Welrezo CA-ERP", False, AppWinStyle.NormalFocus, -1, "")
        End If

        ExportDataToTDS = 0

        can_pro = False
        XMLSavePath = ""
        Timer1.Enabled = OldTimerFlag
        Me.Controls.Remove(Me.Controls.Item(grd_name))

        FraMassImport.Visible = False
        CmdCancelMI.Visible = True
        PbarMassImport.Item(1).Visible = True
        Me.Refresh()

        setflags_forfile_edit(True)
        ' After the export, the file-edit flags are set and the currently open file is closed.
        Call imgclosefile_ClickEvent()

        Exit Sub
' The error path resets the same flags, timer and controls as the normal exit, but shows no
' summary and does not close the open file.
ErrHandler:
        ExportDataToTDS = 0
        can_pro = False
        Timer1.Enabled = OldTimerFlag
        XMLSavePath = ""
        Me.Controls.Remove(Me.Controls.Item(grd_name))
        FraMassImport.Visible = False
        PbarMassImport.Item(1).Visible = True
        msglog(Err.Description & Space(10) & "PrepareXMLFiles", False, True)
    End Sub


End Class
