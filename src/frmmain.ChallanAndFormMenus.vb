' Handles the main form's menu commands: online login menus, challan forms, input/output
' conversion, help files, the utilities launcher, Form 10IE, Form 29B/29C e-returns and Form 3CEB.
' Each handler sets an On Error trap that logs the error with msglog and the handler's name, then
' returns normally. The three challan functions share one sequence: compulsory() must return 1,
' dataforchallan fills MDIItax.MSFGforms, and then frmchallan0021 is either shown modally or, when
' Online is True, run through its activation procedure and closed. Online features pass
' BlockOnlineFeatures and ChromeVersionValid before LoginToIT_Chrom is called.
Option Strict Off
Option Explicit On
Imports ADODB
Imports VB = Microsoft.VisualBasic
Imports System.IO.Directory
Partial Friend Class frmmain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Dispatches on the Tag of the clicked MDIItax.mnu_GST_array item. Each of the two known tags
    ''' passes BlockOnlineFeatures and then opens GSTShowLoginWindow with its own code (32 or 33).
    ''' Any other tag does nothing.
    ''' </summary>
    Public Sub mnu_GST_array_Click(ByRef Index As Integer)
        On Error GoTo ErrHandler


        Select Case MDIItax.mnu_GST_array.Item(Index).Tag


            Case "GST_REGISTER"

                If BlockOnlineFeatures("GST_REG") = True Then Exit Sub

                GSTShowLoginWindow(32)

            Case "GST_LOGIN"

                If BlockOnlineFeatures("GST_LOGIN") = True Then Exit Sub

                GSTShowLoginWindow(33)

        End Select
        ' Keeps the normal path from falling into ErrHandler.
        Exit Sub

ErrHandler:
        ' Errors are only logged and never re-raised, so the caller cannot tell that a click
        ' failed.
        msglog((Err.Description) & Space(10) & "mnu_GST_array_Click")

    End Sub

    ''' <summary>
    ''' Routes representative menu items by Tag. Each online case first passes BlockOnlineFeatures
    ''' and ChromeVersionValid, and only then calls LoginToIT_Chrom with its feature key.
    ''' </summary>
    Public Sub mnu_Representative_Array_Click(ByRef Index As Integer)
        On Error GoTo ErrHandler
        Dim Result As String
        Select Case MDIItax.mnu_Representative_Array.Item(Index).Tag

            Case "ANOTHERPERSON_REPRESENTATIVE"
                If BlockOnlineFeatures("ANOTHERPERSON_REPRESENTATIVE") = True Then Exit Sub
                Dim Readonly1 As Boolean
                Dim SkipChromeVercheck As Boolean = False
                If ChromeVersionValid(VP_DIRECT_LOGIN, SkipChromeVercheck, Readonly1, False, "", False, , ) = True Then


                    ' The formula compares the first four characters of one grid value with 2015
                    ' and picks one of two other grid values accordingly. The result is passed as
                    ' the representative value in the next call.
                    Result = get_result_from_formula(msfg1, "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2015)?[REPLACE([FORM1GETVALF(@6.55.04.00.00.00IN2)]|&| |&|)]:[REPLACE([FORM1GETVALF(@1.00.17.09.00.00IN4)]|&| |&|)]]")

                    ' The value is wrapped in "$REP_PAN%" markers on both sides, so a result X is
                    ' sent as "$REP_PAN%X$REP_PAN%".
                    LoginToIT_Chrom("ANOTHERPERSON_REPRESENTATIVE", "$REP_PAN%" & Result & "$REP_PAN%")

                End If

            Case "YOURSELF_REPRESENTATIVE"
                If BlockOnlineFeatures("YOURSELF_REPRESENTATIVE") = True Then Exit Sub
                Dim Readonly1 As Boolean
                Dim SkipChromeVercheck As Boolean = False
                If ChromeVersionValid(VP_DIRECT_LOGIN, SkipChromeVercheck, Readonly1) = True Then

                    LoginToIT_Chrom("YOURSELF_REPRESENTATIVE")

                End If

            Case "ACT_ON_BEHALF"
                ' The Tag here is ACT_ON_BEHALF, but the block key and the login key are both
                ' "ACT_ON_OTHERS_BEHALF", so these must change together.
                If BlockOnlineFeatures("ACT_ON_OTHERS_BEHALF") = True Then Exit Sub
                Dim SkipChromeVercheck As Boolean = False
                If ChromeVersionValid(VP_DIRECT_LOGIN, SkipChromeVercheck) = True Then


                    LoginToIT_Chrom("ACT_ON_OTHERS_BEHALF")
                End If

            Case "HELP"
                ' The help case needs no online check. It launches WinHelp.exe from the install
                ' folder with a bookmark read from a global constant.
                CheckAndShell(curdir1 & "\ST Help\WinHelp.exe", GetGlobalConstantValue("Representative_Help_Bookmark"))

        End Select

        Exit Sub
ErrHandler:
        msglog((Err.Description) & Space(10) & "mnu_Representative_Array_Click")
    End Sub

    Public Sub mnu9genannualreport_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnu9genannualreport.Click

        ' GetIndex runs before the error trap is set, so a failure here is not caught by
        ' ErrHandler.
        Dim Index As Integer = mnu9genannualreport.GetIndex(eventSender)

        On Error GoTo ErrHandler

        ' The Tag is trimmed and upper-cased first, so spacing or letter case in the menu Tag does
        ' not change which annual report is generated.
        GSTR9Annualreturn(UCase(Trim(mnu9genannualreport(Index).Tag)))

        Exit Sub
ErrHandler:

        msglog((Err.Description) & Space(10) & "mnu9genannualreport_Click")

    End Sub

    Public Sub mnucon_input_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnucon_input.Click
        On Error GoTo ErrHandler
        ' Runs the input conversion against the main grid msfg1 with the "MAIN" context. The
        ' output handler below does the same for output conversion.
        mnuinputconv_click(msfg1, "MAIN")
        Exit Sub
ErrHandler:
        msglog((Err.Description) & Space(10) & "mnucon_input_Click")
    End Sub

    Public Sub mnucon_output_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnucon_output.Click
        On Error GoTo ErrHandler
        mnuconoutput_click(msfg1, "MAIN")
        Exit Sub
ErrHandler:
        msglog((Err.Description) & Space(10) & "mnucon_output_Click")
    End Sub
    Private Sub mnuabout_Click()
        On Error GoTo ErrHandler
        frmAbout.ShowDialog()
        ' After the modal dialog returns, the form is disposed only if it is no longer loaded.
        If IsFormLoaded("frmAbout") = False Then frmAbout.Dispose()
        Exit Sub
ErrHandler:
        msglog((Err.Description) & Space(10) & "mnuabout_Click")
    End Sub

    Public Sub mnuadvtaxchallan_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuadvtaxchallan.Click
        On Error GoTo ErrHandler

        mnuadvtaxchallan_Click_event()

        Exit Sub

ErrHandler:
        msglog((Err.Description) & "mnuadvtaxchallan_Click")

    End Sub
    ''' <summary>
    ''' Returns True only when compulsory() gives 1. Any other value reaches Exit Function and
    ''' returns the default False, and so does an error. Online is passed by reference into
    ''' dataforchallan.
    ''' </summary>
    Private Function mnuadvtaxchallan_Click_event(Optional ByRef Online As Boolean = False) As Boolean
        On Error GoTo ErrHandler
        Dim taxtype As String
        Dim CompulsoryHeader As Byte
        CompulsoryHeader = compulsory()

        If CompulsoryHeader = 1 Then
            frmchallan0021.Text = "Advance Tax Challan"
            ' Fills MDIItax.MSFGforms with the challan data before the form is shown or activated,
            ' because frmchallan0021 works from that grid.
            dataforchallan(MDIItax.MSFGforms, 1, Online)
            If Online = False Then
                frmchallan0021.ShowDialog()
                ' After the dialog closes, the form is disposed unless it is still loaded. The
                ' grid is then cleared so the next challan starts empty.
                If IsFormLoaded("frmchallan0021") = False Then Disposeforms(frmchallan0021)
                cleargrid(MDIItax.MSFGforms)
            Else
                ' The online path never shows the dialog. It runs the activation procedure
                ' directly and then closes the form.
                frmchallan0021.frmchallan0021_Activated_event_proc()
                If IsFormLoaded("frmchallan0021") = True Then
                    ' Avoidfrmactivated is held at 1 only around the Select call, which runs only
                    ' when the form has no window handle yet. It is reset before Close. The grid
                    ' is not cleared on this path.
                    Avoidfrmactivated = 1
                    If frmchallan0021.IsHandleCreated = False Then frmchallan0021.Select()
                    Avoidfrmactivated = 0
                    frmchallan0021.Close()
                End If

            End If
            Return True
        End If
        Exit Function
ErrHandler:
        msglog((Err.Description) & "mnuadvtaxchallan_Click_event")
    End Function


    ''' <summary>
    ''' Opens the debate-issues help file. When InstalledSetupOption is 2, a feature check must pass
    ''' first.
    ''' </summary>
    Private Sub mnudebate_issues_Click()

        On Error GoTo ErrHandler

        Dim PersonalFolder As String


        Dim fileObj As Scripting.FileSystemObject

        fileObj = New Scripting.FileSystemObject
        ''''''''''BLOCK FEATURE IF THIS BUTTON IS NOT HIDDEN IN USER DEFIINE

        If InstalledSetupOption = 2 Then
            If ChkFeatureAvailable(Me, "ST_HELP", True, False) = False Then Exit Sub
        End If

        Dim ChkNetWork As String
        ChkNetWork = isNetworkfold(curdir1)

        ' An empty isNetworkfold result means the install folder is local, so the help file opens
        ' in place. Otherwise it is copied to the temp folder and opened there, and if the copy
        ' fails the file in the install folder is opened instead.
        If Trim(ChkNetWork) = "" Then
            CheckAndShellExecute(Me, "Open", curdir1 & "\ST Help\DebIssue.chm", "", "", 1, True, 0)
        Else
            PersonalFolder = fileObj.GetSpecialFolder(Scripting.SpecialFolderConst.TemporaryFolder).Path

            If CopyFileNew(curdir1 & "\ST Help\DebIssue.chm", PersonalFolder & "\DebIssue.chm", True, "mnudebate_issues_Click", 3) = True Then

                CheckAndShellExecute(Me, "Open", PersonalFolder & "\DebIssue.chm", "", "", 1, True, 0)
            Else
                CheckAndShellExecute(Me, "Open", curdir1 & "\ST Help\DebIssue.chm", "", "", 1, True, 0)
            End If

        End If

        fileObj = Nothing


        Exit Sub

ErrHandler:
        msglog((Err.Description) & Space(10) & "mnudebate_issues_Click")
    End Sub

    Public Sub mnudivtaxchallan_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        On Error GoTo ErrHandler

        mnudivtaxchallan_Click_event()

        Exit Sub

ErrHandler:
        msglog((Err.Description) & "mnudivtaxchallan_Click")
    End Sub
    ''' <summary>
    ''' Follows the same sequence as the advance tax challan; only the title differs.
    ''' </summary>
    Private Function mnudivtaxchallan_Click_event(Optional ByRef Online As Boolean = False) As Boolean
        On Error GoTo ErrHandler
        Dim taxtype As String
        Dim CompulsoryHeader As Byte
        CompulsoryHeader = compulsory()

        If CompulsoryHeader = 1 Then
            frmchallan0021.Text = "Dividend Tax Challan"
            dataforchallan(MDIItax.MSFGforms, 1, Online)
            If Online = False Then
                frmchallan0021.ShowDialog()
                If IsFormLoaded("frmchallan0021") = False Then Disposeforms(frmchallan0021)
                cleargrid(MDIItax.MSFGforms)
            Else
                frmchallan0021.frmchallan0021_Activated_event_proc()
                If IsFormLoaded("frmchallan0021") = True Then
                    Avoidfrmactivated = 1
                    If frmchallan0021.IsHandleCreated = False Then frmchallan0021.Select()
                    Avoidfrmactivated = 0
                    frmchallan0021.Close()
                End If

            End If
            Return True
        End If
        Exit Function
ErrHandler:
        msglog((Err.Description) & "mnudivtaxchallan_Click_event")
    End Function

    Public Sub mnuFbtSelf_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFbtSelf.Click
        On Error GoTo ErrHandler

        mnuFbtSelf_Click_event()

        Exit Sub
ErrHandler:
        msglog((Err.Description) & Space(10) & "mnuFbtSelef_Cick")
    End Sub
    ''' <summary>
    ''' Follows the same sequence as the other challans but is Public, so code outside this class
    ''' can call it with Online set.
    ''' </summary>
    Public Function mnuFbtSelf_Click_event(Optional ByRef Online As Boolean = False) As Boolean

        On Error GoTo ErrHandler
        Dim CompulsoryHeader As Byte
        CompulsoryHeader = compulsory()

        If CompulsoryHeader = 1 Then
            frmchallan0021.Text = "FBT Self Assessment Tax Challan"
            dataforchallan(MDIItax.MSFGforms, 1, Online)
            If Online = False Then
                frmchallan0021.ShowDialog()
                If IsFormLoaded("frmchallan0021") = False Then Disposeforms(frmchallan0021)
                cleargrid(MDIItax.MSFGforms)
            Else
                frmchallan0021.frmchallan0021_Activated_event_proc()
                If IsFormLoaded("frmchallan0021") = True Then
                    Avoidfrmactivated = 1
                    If frmchallan0021.IsHandleCreated = False Then frmchallan0021.Select()
                    Avoidfrmactivated = 0
                    frmchallan0021.Close()
                End If
            End If
            Return True
        End If
        Exit Function
ErrHandler:
        msglog((Err.Description) & Space(10) & "mnuFbtSelf_Click_event")
    End Function
    ''' <summary>
    ''' Builds a parameter string of "#Key$Value|" entries and launches Autorepair.exe with it.
    ''' </summary>
    Private Sub mnuUtilities_Click()
        On Error GoTo ErrHandler
        Dim anotherdp As String
        Dim params As String
        Dim IsNetWork As String
        Dim StrServerType As String = ""
        Dim StrServerName As String = ""
        Dim StrUsername As String = ""
        Dim StrDataPath As String = ""


        IsNetWork = isNetworkfold(data_folder_path)

        ' If the data folder is on the network, the other path sent is its local path; otherwise
        ' it is the folder's UNC name. This gives Autorepair.exe both forms of the path when one
        ' can be found.
        If IsNetWork = "NETWORK" Then
            anotherdp = GetLocalPath(data_folder_path)
        Else
            anotherdp = CommonObj.GetGivenPathUNCname_InDll(Data_Folder_Path)

        End If

        ' The #AnotherDP entry is left out when no alternative path was found.
        If Trim(anotherdp) = "" Then
            params = "#DataPath$" & Data_Folder_Path & "|#Utilities$TRUE|"
        Else
            params = "#DataPath$" & data_folder_path & "|#AnotherDP$" & anotherdp & "|#Utilities$TRUE|"
        End If


        If GST_Software = 1 Then
            params = params & "#GST_SOFTWARE$1|"
        End If

        params = params & "#BATCHNO$" & batchno & "|"
        params = params & "#CUST_SLNO$&" & Label1(13).Text & "|"
        ' Sends the numeric window handle of txtname(10).
        params = params & "#FRMMAINTXTHWND$" & txtname(10).Handle.ToInt32 & "|"

        ' Prefixes the string with "*~*", the user app path with curdir1 removed
        ' (case-insensitive), and "**". For example, curdir1 "C:\App" and CurUserAPPpath
        ' "C:\App\U1" give "*~*\U1**#DataPath$...".
        params = "*~*" & Replace(CurUserAPPpath, curdir1, "", , , CompareMethod.Text) & "**" & params

        Dim DotnetVersion As String = Getdotnetversion()

        params = params & "#DOTNETVER_SARAL$" & DotnetVersion & "|"

        Get_Dmfo(StrServerType, StrServerName, StrUsername, StrDataPath)


        ' This value holds vbCrLf line breaks inside one entry; only the final "|" ends the entry.
        params = params & "#DM_Info$Server Type :" & StrServerType & vbCrLf & "Server Name :" & StrServerName & vbCrLf & "SQL User Name :" & StrUsername & vbCrLf & "DM Data Path :" & StrDataPath & "|"

        CheckAndShellExecute(Me, "open", "Autorepair.exe", params, "", 1, False, 0)

        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "mnuUtilities_Click")
    End Sub
    Public Sub mnuform10IE_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuform10IE.Click
        On Error GoTo ErrHandler
        Dim res As String
        Dim formname As String = ""
        If BlockOnlineFeatures("FORMS_10IE") = True Then Exit Sub

        ' A non-empty result from the 115BAC_OPTION formula is treated as a message, shown to the
        ' user, and ends the command.
        res = Trim(get_result_from_formula(msfg1, GetGlobalConstantValue("115BAC_OPTION")))

        If Trim(res) <> "" Then
            MsgWelrezo(res)
            Exit Sub
        End If

        ' Assessment years before 2024 use FORMS_10IE; 2024 and later use FORMS_10IEA.
        If ay_First_part < 2024 Then
            formname = "FORMS_10IE"
        Else
            formname = "FORMS_10IEA"
        End If
        If ChromeVersionValid(VP_DIRECT_LOGIN) = True Then

            ' Builds the year from characters 1–5 and 8–9 of AssYear. For example, "2024-2025"
            ' becomes "2024-" & "25" = "2024-25".
            LoginToIT_Chrom(formname, "$AY%" & VB.Mid(AssYear, 1, 5) & VB.Mid(AssYear, 8, 2) & "$AY%")

        End If
        Exit Sub
ErrHandler:

        msglog((Err.Description) & Space(10) & "mnuform10IE_Click")
    End Sub

    Public Sub mnuform29bcereturn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuform29bcereturn.Click
        On Error GoTo ErrHandler

        If check_Form29B29CBlock() Then Exit Sub

        If CheckReadOnlyFile() = True Then Exit Sub

        ' A domestic company is checked for the 29B feature; every other status is checked for
        ' 29C.
        If UCase(Trim(select_status)) = "DOMESTIC COMPANY" Then
            If ThisFeatureApplicable("29B") = False Then Exit Sub
        Else
            If ThisFeatureApplicable("29C") = False Then Exit Sub
        End If


        ' The menu item stays disabled while the return is generated. It is re-enabled on every
        ' exit: block, normal end and ErrHandler.
        mnuform29bcereturn.Enabled = False

        If UCase(select_status) = "DOMESTIC COMPANY" Then

            If BlockFeatures("29BERETURN", "29B", True) = True Then
                mnuform29bcereturn.Enabled = True
                Exit Sub
            End If

            ' Before 2017, Form 29B goes through frmEreturnSubmit and Ereturn_Formname_Save(4,
            ' ...). From 2017 on, it goes through OtherFormEReturnGeneration.
            If ay_First_part < 2017 Then

                ChkAndUnload_frmEreturnSubmitform()
                ' Avoidformloadforvarref is 1 only while FormNametoUpload is assigned. ErrHandler
                ' also resets it, so a failure cannot leave it raised.
                Avoidformloadforvarref = 1
                frmEreturnSubmit.FormNametoUpload = "FORM29B"
                Avoidformloadforvarref = 0
                Me.FrmXML.Tag = "FORM29B"
                Ereturn_Formname_Save(4, xml_file_path)
            Else
                OtherFormEReturnGeneration("FORM29B")
            End If

        Else

            ' For non-company statuses: after 2016 the return goes through
            ' OtherFormEReturnGeneration; exactly 2016 uses the older frmEreturnSubmit route and
            ' shows that form; earlier years only show message "1057".
            If ay_First_part > 2016 Then

                If BlockFeatures("29CERETURN", "29C", True) = True Then

                    mnuform29bcereturn.Enabled = True

                    Exit Sub
                End If

                OtherFormEReturnGeneration("FORM29C")

            ElseIf ay_First_part = 2016 Then

                If BlockFeatures("29CERETURN", "29C", True) = True Then

                    mnuform29bcereturn.Enabled = True

                    Exit Sub
                End If


                ChkAndUnload_frmEreturnSubmitform()

                Avoidformloadforvarref = 1
                frmEreturnSubmit.FormNametoUpload = "FORM29C"
                Avoidformloadforvarref = 0
                Me.FrmXML.Tag = "FORM29C"
                Ereturn_Formname_Save(4, xml_file_path)
                frmEreturnSubmit.Show()

            Else
                MsgWelrezo("1057")
            End If
        End If

        mnuform29bcereturn.Enabled = True

        Exit Sub
ErrHandler:

        ' Resets the shared flag and re-enables the menu before logging, so a failed run leaves
        ' both as they were.
        Avoidformloadforvarref = 0

        mnuform29bcereturn.Enabled = True

        msglog((Err.Description) & Space(10) & "mnuform29bcereturn_Click")
    End Sub
    Public Sub mnuform3CDeR_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuform3CDeR.Click
        On Error GoTo ErrHandler

        mnuform3CDeR_Click_Event()


        Exit Sub
ErrHandler:

        msglog((Err.Description) & Space(10) & "mnuform3CDeR_Click")
    End Sub

    Public Sub mnuForm3CEB_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuForm3CEB.Click
        ' As in the annual report handler, the index is read before the error trap is set.
        Dim Index As Integer = mnuForm3CEB.GetIndex(eventSender)
        On Error GoTo ErrHandler

        ' The 3CEB applicability check applies to every item in this menu array before the Tag is
        ' examined.
        If ThisFeatureApplicable("3CEB") = False Then Exit Sub

        Select Case UCase(mnuForm3CEB(Index).Tag)

            Case "3CEB_DATA_ENTRY"
                If BlockFeatures("3CEBDATAENTRY", "3CEB", True) = True Then Exit Sub
                ' Data entry only sets fbtflag to 14 here; nothing is opened in this handler.
                fbtflag = 14

            Case "3CEB_PAPERRET"

                ' A True result from GotoSplSWAndGenRet_4VC means the request was handled
                ' elsewhere, so the built-in paper or e-return step is skipped.
                If GotoSplSWAndGenRet_4VC("3CEB", "3CEB_PAPERRET") = True Then Exit Sub

                mnuForm3CEB_Paperreturn()

            Case "3CEB_ERETURN"

                ' Only the e-return item refuses a read-only file; the paper return is still
                ' allowed.
                If CheckReadOnlyFile() = True Then Exit Sub

                If GotoSplSWAndGenRet_4VC("3CEB", "3CEB_ERETURN") = True Then Exit Sub

                mnuForm3CEB_eReturn()
        End Select


        Exit Sub
ErrHandler:

        msglog((Err.Description) & Space(10) & "mnuForm3CEB_Click")
    End Sub
End Class
