' Handles several main-form menu commands: an XML import that runs through a modal blank-form
' dialog, an "others" menu that sends each tagged item to a browser login, a web page or the
' e-return submit form, and a check that decides whether mail should be downloaded automatically.
' Global state links the steps. impcon tells frmblankforms which job to do, xml_submit_cur_task
' tells frmEreturnSubmit its task, and lock file 3 plus a temporary import file must be released
' once the import has begun. Each routine logs its own errors through msglog instead of raising
' them.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility

Partial Friend Class frmmain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' A chain of checks runs first: registration, feature applicability, online availability,
    ''' closing the open file and taking lock 3. If any check fails, the routine exits before impcon
    ''' or the lock file are touched.
    ''' </summary>
    Private Sub mnuXmlImport_Click()
        On Error GoTo L
        Dim sData As String, sData1 As String, sData2 As String, sData3 As String
        ' Tells the error handler whether impcon, lock 3 and the temporary file need cleanup.
        ' Errors raised before the dialog stage leave them alone.
        Dim bImportStarted As Boolean = False

        ' Unregistered copies get message code "250" and stop here.
        If UnRegister = True Then
            sData = "250"
            sData1 = ""
            sData2 = ""
            sData3 = ""
            MsgWelrezo(sData, sData1, sData2, sData3)
            Exit Sub
        End If

        sData = "SAVE"
        Dim CheckFeature As Boolean = False
        sData3 = ""
        ' CheckFeature goes in as False, and a False result ends the import.
        If ThisFeatureApplicable(sData, CheckFeature, sData3) = False Then
            Exit Sub
        End If

        ' Only setup option 2 also checks that the OTHERS feature is available.
        If InstalledSetupOption = 2 Then
            'online setup
            If ChkFeatureAvailable(Me, "OTHERS", True, False) = False Then
                Exit Sub
            End If
        End If

        ' A return value of 1 means the open file was not closed, so the import is abandoned.
        If imgclosefile_ClickEvent() = 1 Then Exit Sub

        ' A True result means lock 3 could not be taken.
        If CheckFileLock(3, False, False, "") = True Then Exit Sub

        ' Category window show
        impcon = 16
        ' Set before ShowDialog so that an error raised inside the dialog still triggers cleanup
        ' in the handler.
        bImportStarted = True
        frmblankforms.ShowDialog()
        ' The form is disposed only when it no longer reports as loaded after the dialog closes.
        If IsFormLoaded("frmblankforms", "") = False Then
            Disposeforms(frmblankforms)
        End If

        ' Appends a marker to the global proc_stack trail before the post-dialog processing.
        proc_stack = proc_stack & ">ae"

        ' Runs before impcon is reset to zero.
        Call after_blankform_close_process()
        impcon = 0
        ' Lock file 3 is closed and the import's temporary file deleted after the import has
        ' finished, and by the error handler once the import has started.
        If ifreeLockfile(3) Then FileClose(ifreeLockfile(3))
        DeleteFileNew(data_folder_path & "\OtherData\ConTDSxmlImpo.txt", "mnuXmlImport_Click", "")

        Exit Sub

L:
        ' Every handler here logs the error text, ten spaces, then the routine's name.
        sData3 = Err.Description & Space(10) & "mnuXmlImport_Click"
        msglog(sData3, False, True)
        ' Repeats the normal-exit cleanup, but only once the dialog stage was reached.
        If bImportStarted Then
            impcon = 0
            If ifreeLockfile(3) Then FileClose(ifreeLockfile(3))
            DeleteFileNew(data_folder_path & "\OtherData\ConTDSxmlImpo.txt", "mnuXmlImport_Click", "")
        End If
    End Sub

    ''' <summary>
    ''' Chooses the action from the Tag of the clicked MDIItax menu item. The tag is uppercased, so
    ''' tag case does not matter, and a tag with no matching case does nothing.
    ''' </summary>
    Public Sub mnuOnlineArray_Others_Click(ByRef Index As Integer)
        Dim blnVProfileLater As Boolean
        On Error GoTo L

        Select Case UCase(MDIItax.mnuOnlineArray_Others(Index).Tag)
            Case "DEMANDSTATUS"
                SetXmlTaskAndShow("DEMANDSTATUS")
            Case "REFUNDREISSUE"
                If BlockOnlineFeatures("REFUNDREISSUE", "") = True Then Exit Sub
                If ChromeVersionValid(2, False, blnVProfileLater, False, "", False, False, False) = True Then
                    ' The assessment year is wrapped in $AY% markers on both sides.
                    LoginToIT_Chrom("REFUNDREISSUE", "$AY%" & AssYear & "$AY%", False, False, "", False, "", False)
                Else
                    If blnVProfileLater = True Then Exit Sub
                End If
            Case "REQ_INTIMATION"
                If BlockOnlineFeatures("REQ_INTIMATION", "") = True Then Exit Sub
                ' REQ_INTIMATION goes through the Chrome login only when the DEFAULT_BROWSER
                ' setting read from MsfgInter(0) is CHROME. Otherwise nothing happens.
                If UCase(Trim(GetCurSetting(MsfgInter(0), "DEFAULT_BROWSER", 0, False, "", False))) = "CHROME" Then
                    If ChromeVersionValid(2, False, blnVProfileLater, False, "", False, False, False) = True Then
                        LoginToIT_Chrom("REQ_INTIMATION", "$AY%" & AssYear & "$AY%", False, False, "", False, "", False)
                    Else
                        If blnVProfileLater = True Then Exit Sub
                    End If
                End If

            Case "OUTSTANDING_TAX_DEMAND"
                If BlockOnlineFeatures("OUTSTANDING_TAX_DEMAND", "") = True Then Exit Sub
                If ChromeVersionValid(2, False, blnVProfileLater, False, "", False, False, False) = True Then
                    LoginToIT_Chrom("OUTSTANDING_TAX_DEMAND", "", False, False, "", False, "", False)
                End If
                If blnVProfileLater = True Then Exit Sub
            Case "DOWNLD_XML_PRE_FILE"
                SetXmlTaskAndShow("DOWNLD_XML_PRE_FILE")
            Case "JURISDICTIONAO"
                If BlockOnlineFeatures("JURISDICTIONAO", "") = True Then Exit Sub
                If ChromeVersionValid(1, False, blnVProfileLater, False, "", False, False, False) = True Then
                    LoginToIT_Chrom("JURISDICTIONAO", "", False, False, "", False, "", False)
                Else
                    If blnVProfileLater = True Then Exit Sub
                End If
                'view ITR profile opens
            Case "VIEW_PROFILE_IT"
                If BlockOnlineFeatures("VIEW_PROFILE_IT", "") = True Then Exit Sub
                ' This case passes a literal False where the other cases pass blnVProfileLater.
                If ChromeVersionValid(2, False, False, False, "", False, False, False) = True Then
                    LoginToIT_Chrom("VIEW_PROFILE_IT", "", False, False, "", False, "", False)
                End If
                'view ITR profile end
            Case "PAN_APPLICATION_STATUS"    'open pan tracking in the default browser
                ' The shell opens the page in the default browser. The last argument, 1, is the
                ' normal-window show mode.
                ShellExecute(Me.Handle.ToInt32(), "Open", "https://tin.tin.nsdl.com/pantan/StatusTrack.html", "", "", 1)
            Case "KNOW_YOUR_PAN"
                If BlockOnlineFeatures("KNOW_YOUR_PAN", "") = True Then Exit Sub
                ' The page is not opened when the site check reports it blocked.
                If CheckIncometaxwebsiteBlocked("https://portal.incometaxindiaefiling.gov.in/e-Filing/Services/KnowYourPanLinkGS.html") = True Then Exit Sub
                ShellExecute(Me.Handle.ToInt32(), "Open", "https://portal.incometaxindiaefiling.gov.in/e-Filing/Services/KnowYourPanLinkGS.html", "", "", 1)
            Case "SEC_CONTACT"
                ' An empty permanent-info email list shows message 1406. Any other list opens the
                ' blank-form dialog in mode 27.
                Select Case Trim(Get_PermInfo_EmailList(False, ""))
                    Case ""
                        MsgWelrezo("1406", "", "", "")
                    Case Else
                        impcon = 27
                        frmblankforms.ShowDialog()
                        If IsFormLoaded("frmblankforms", "") = False Then
                            Disposeforms(frmblankforms)
                        End If
                End Select
            Case "E_PROCEEDINGS"
                If BlockOnlineFeatures("E_PROCEEDINGS", "") = True Then Exit Sub
                If ChromeVersionValid(2, False, blnVProfileLater, False, "", False, False, False) = True Then
                    LoginToIT_Chrom("E_PROCEEDINGS", "", False, False, "", False, "", False)
                Else
                    If blnVProfileLater = True Then Exit Sub
                End If
        End Select
        Exit Sub
L:
        msglog(Err.Description & Space(10) & "mnuOnlineArray_Others_Click", False, True)
    End Sub

    ''' <summary>
    ''' Exits early if the task is blocked. Otherwise it unloads any existing submit form, passes
    ''' the membership number and task, then shows the form modelessly.
    ''' </summary>
    Public Sub SetXmlTaskAndShow(ByVal task As String, Optional ByVal sMembershipnum As String = "")
        On Error GoTo L
        If BlockOnlineFeatures(task, "") Then Exit Sub
        ChkAndUnload_frmEreturnSubmitform()
        ' Raised only around the property assignment. It is reset right after and in the error
        ' handler, so it never stays at 1.
        Avoidformloadforvarref = 1
        frmEreturnSubmit.MemNumCA_ToLogin = sMembershipnum
        Avoidformloadforvarref = 0
        ' Set before Show so the task is in place when the form is displayed.
        xml_submit_cur_task = task
        frmEreturnSubmit.Show()
        Exit Sub
L:
        Avoidformloadforvarref = 0
        msglog(Err.Description & Space(10) & "SetXmlTaskAndShow", False, True)
    End Sub

    ''' <summary>
    ''' Looks up this machine's row in the auto-mail settings file. It turns the row's frequency
    ''' into a number of days and starts the mail download once that many days have passed since the
    ''' stored date.
    ''' </summary>
    Private Sub AutoDownloadMailProcess()
        Dim down_day As Integer
        On Error GoTo L
        Dim i As Integer
        Dim n As Integer
        Dim data(25) As String
        Dim filesys As New Scripting.FileSystemObject

        If filesys.FileExists(data_folder_path & "\OtherData\Auto_MailSettings.txt") Then
            ' Loads a new control-array grid one index past the current highest as scratch space.
            ' It is unloaded before the routine ends.
            n = MsfgInter.UBound + 1
            MsfgInter.Load(n)
            MsfgInter(n).Name = getArrayGridname(MsfgInter(n).Name, n)
            FileReadWrite(data_folder_path & "\OtherData\Auto_MailSettings.txt", True, 25, "", "RA", data, "", MsfgInter(n), 0, "", False, False, "AutoDownloadMailProcess", False, Nothing)

            For i = 0 To MsfgInter(n).Rows - 1
                ' Column 0 must read AUTODOWNLOAD and column 2 must match this PC's name. Exit For
                ' means only the first matching row is used.
                If UCase(Trim(MsfgInter(n).get_TextMatrix(i, 0))) = "AUTODOWNLOAD" And UCase(Trim(MsfgInter(n).get_TextMatrix(i, 2))) = UCase(Trim(pcname())) Then
                    ' Column 3 sets the interval: DAILY is 1, WEEKLY 7, MONTHLY 30 and DONT
                    ' DOWNLOAD 0. Any other text leaves down_day unchanged, which is 0 for the
                    ' first match.
                    If InStr(1, UCase(Trim(MsfgInter(n).get_TextMatrix(i, 3))), "DAILY") > 0 Then
                        down_day = 1
                    ElseIf InStr(1, UCase(Trim(MsfgInter(n).get_TextMatrix(i, 3))), "WEEKLY") > 0 Then
                        down_day = 7
                    ElseIf InStr(1, UCase(Trim(MsfgInter(n).get_TextMatrix(i, 3))), "MONTHLY") > 0 Then
                        down_day = 30
                    ElseIf InStr(1, UCase(Trim(MsfgInter(n).get_TextMatrix(i, 3))), "DONT DOWNLOAD") > 0 Then
                        down_day = 0
                    End If

                    If MsfgInter(n).get_TextMatrix(i, 4) <> "" And down_day > 0 Then
                        ' Example: the stored date is 1 Jan and the frequency is WEEKLY. On 7 Jan
                        ' DateDiff is 6, which is below 7, so nothing happens. On 8 Jan it is 7,
                        ' so the mails in column 1 are downloaded.
                        If Not (DateDiff(DateInterval.Day, CDate(datevalidity(MsfgInter(n).get_TextMatrix(i, 4), 0, 0)), CDate(VB6.Format(Today, "dd-MMM-yyyy"))) < down_day) Then
                            mnuintimations_ClickEvent("AUTODOWNLOADMAILS", True, MsfgInter(n).get_TextMatrix(i, 1))
                        End If
                    End If
                    Exit For
                End If
            Next i
            MsfgInter.Unload(n)
        End If

        filesys = Nothing
        Exit Sub
L:
        msglog(Err.Description & Space(10) & "AutoDownloadMailProcess", False, True)
        ' Unloads only when the scratch element was created and is still the highest index.
        If n > 0 And n = MsfgInter.UBound Then MsfgInter.Unload(n)
    End Sub
End Class
