' Decides whether to open the profile-edit page and keeps the GST quarterly-return controls
' consistent with the assessment year. show_myprofile_oncein_FiveYrs checks a configured date
' window and the cached last-modified date through CheckModfdDateWithinFiveYrs. It spreads web
' queries across the window by serial-number digit, then refreshes that date through
' GetDetailsFromWeb. Both dates are shared through keys in MDIItax.Msfg_ServerSetting.
' GetAppropriateURL builds the service address, falling back to a configured primary host. The GST
' handlers toggle the quarter textbox, relabel the checkboxes by year and fill the quarter combo,
' using Gridfocus to hold back grid writes.
Imports CommonUpdate
Imports ADODB
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class frmmain
    Inherits System.Windows.Forms.Form

    Public Sub show_myprofile_oncein_FiveYrs()
        On Error GoTo ErrHandler
        Dim CheckWebserverData As Boolean
        Dim ResultforShowMyProfile As Boolean
        Dim lastModifiedDate As String : lastModifiedDate = ""
        Dim nochange As String : nochange = ""
        Dim Auto_show_profile As String : Auto_show_profile = ""
        Dim SlNO As String
        Dim ShownDate As String : ShownDate = ""
        If Trim(Label1(13).Text) = "" Then Exit Sub
        ' Drops the last character of the trimmed label text; what remains must be numeric,
        ' because CDbl on it below otherwise jumps to the error handler.
        SlNO = Mid(Label1(13).Text, 1, Len(Trim(Label1(13).Text)) - 1)
        Dim fromdate As String
        Dim todate As String
        fromdate = datevalidity(GetGlobalConstantValue("ShowProfile_Fromdate", ""), 0, 0)
        todate = datevalidity(GetGlobalConstantValue("ShowProfile_Todate", ""), 0, 0)
        Dim TodayDate As String : TodayDate = VB6.Format(VB.Today, "dd-mmm-yyyy")
        If Trim(fromdate) <> "" And Trim(todate) <> "" Then
            ' Proceeds only when today lies inside the window, with both ends inclusive; a blank
            ' bound leaves ResultforShowMyProfile False, so nothing is shown.
            If DateDiff(DateInterval.Day, CDate(fromdate), CDate(TodayDate)) >= 0 And DateDiff(DateInterval.Day, CDate(todate), CDate(TodayDate)) <= 0 Then
                GetCompInfoFromGrid(MDIItax.Msfg_ServerSetting, "PROFILESHOWNDATE", ShownDate, "", Nothing)
                If ShownDate <> "" Then
                    ' Stops here if the page was already shown today, so it opens at most once per
                    ' day.
                    If DateDiff(DateInterval.Day, CDate(datevalidity(ShownDate, 0, 0)), CDate(TodayDate)) = 0 Then Exit Sub
                End If
                GetCompInfoFromGrid(MDIItax.Msfg_ServerSetting, "PROFILE_LASTMODIFIEDDATE", lastModifiedDate, "", Nothing)
                If Trim(lastModifiedDate) <> "" Then
                    ' CheckModfdDateWithinFiveYrs only ever sets its flag to True, so the False
                    ' default here stands when the cached date is recent.
                    CheckModfdDateWithinFiveYrs(ResultforShowMyProfile, lastModifiedDate, fromdate, todate)
                Else                    'lastmodifieddate wriiten in the webserver is blank
                    ResultforShowMyProfile = True
                End If
            End If
        End If
        If ResultforShowMyProfile Then
            ' Only month numbers are compared, not years, so every serial number queries the
            ' server during the month that todate falls in.
            If Trim(Month(CDate(TodayDate))) = Trim(Month(CDate(todate))) Then
                CheckWebserverData = True
            Else
                '1)If the Start date month and current month are same and if the no check box for the serial no is checked and the above condition is also checked then go to webserver
                '2)If the days from start date to current date is less than one month then the show profile needs to be displayed only once
                If DateDiff(DateInterval.Month, CDate(fromdate), CDate(TodayDate)) = 0 And (CDbl(SlNO) Mod 10 <= 1) Then
                    CheckWebserverData = True
                Else
                    If DateDiff(DateInterval.Month, CDate(fromdate), CDate(TodayDate)) = 1 And (CDbl(SlNO) Mod 10 <= 3) Then
                        CheckWebserverData = True
                    Else
                        If DateDiff(DateInterval.Month, CDate(fromdate), CDate(TodayDate)) = 2 And (CDbl(SlNO) Mod 10 <= 5) Then
                            CheckWebserverData = True
                        Else
                            If DateDiff(DateInterval.Month, CDate(fromdate), CDate(TodayDate)) = 3 And (CDbl(SlNO) Mod 10 <= 7) Then
                                CheckWebserverData = True
                            Else
                                If DateDiff(DateInterval.Month, CDate(fromdate), CDate(TodayDate)) = 4 And (CDbl(SlNO) Mod 10 <= 9) Then
                                    CheckWebserverData = True
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            If CheckWebserverData = True Then
                If IsInternetAvailable(True) = True Then
                    ' The full label text is sent, not the trimmed SlNO.
                    Call GetDetailsFromWeb(Label1(13).Text, lastModifiedDate, "", nochange, Auto_show_profile)
                    ' Resets the flag so that only the freshly fetched web data decides whether
                    ' the page opens.
                    ResultforShowMyProfile = False
                    ' The server must flag YES; any other value suppresses the page even if the
                    ' date qualifies.
                    If UCase(Trim(Auto_show_profile)) = "YES" Then
                        If lastModifiedDate <> "" Then
                            ' A blank date from the web leaves the flag False, unlike the
                            ' cached-date path above, which treats blank as show.
                            CheckModfdDateWithinFiveYrs(ResultforShowMyProfile, lastModifiedDate, fromdate, todate)
                        End If
                        If ResultforShowMyProfile Then
                            EditPfofilePageNavigate(-1, False, True, 0)
                            ' Recording today here is what makes the same-day check near the top
                            ' exit on later calls.
                            SaveCompInfoToGrid(MDIItax.Msfg_ServerSetting, "PROFILESHOWNDATE", TodayDate, "", Nothing, False, False, False)
                        End If
                    End If
                End If
            End If
        End If

        Exit Sub
ErrHandler: msglog(Err.Description & Space(10) & "show_myprofile_oncein_FiveYrs", False, True)
    End Sub

    Sub GetDetailsFromWeb(ByVal SerialNo As String, Optional ByRef profile_lastmodifiedDate As String = "", Optional ByRef CorrectionDoneDate As String = "", Optional ByRef Profile_Nochanges As String = "", Optional ByRef AUTO_Profile_Show As String = "")
        On Error GoTo ErrHandler
        Dim ResponseContent As String

        ' Every output comes from keyed values parsed out of this one response, so a failed call
        ' yields blank outputs instead of raising.
        ResponseContent = ProfileDetails_Webservice(SerialNo, "PROFILE_DETAILS_FROMWEB")
        profile_lastmodifiedDate = getArgColVal("LastmodifiedDate", ResponseContent)
        ' The cache is written only for a non-empty response, so a failed request does not wipe
        ' the stored date.
        If ResponseContent <> "" Then
            SaveCompInfoToGrid(MDIItax.Msfg_ServerSetting, "PROFILE_LASTMODIFIEDDATE", profile_lastmodifiedDate, "", Nothing, False, False, False)
        End If
        CorrectionDoneDate = getArgColVal("CorrectionDoneDate", ResponseContent)
        Profile_Nochanges = getArgColVal("Profile_Nochanges", ResponseContent)
        AUTO_Profile_Show = getArgColVal("AUTO_Profile_Show", ResponseContent)
        Exit Sub
ErrHandler: msglog(Err.Description & Space(10) & "GetDetailsFromWeb", False, True)
    End Sub

    Public Function GetAppropriateURL() As String
        On Error GoTo ErrHandler

        ' A blank result from the secondary service means it was unreachable or returned nothing,
        ' and the configured primary host is used instead.
        GetAppropriateURL = GetURLfromWebService()
        If GetAppropriateURL = "" Then
            GetAppropriateURL = GetGlobalConstantValue("Service_Primary_Webname", "") & "/GeneralWebService.asmx"
        Else
            GetAppropriateURL = GetAppropriateURL & "/GeneralWebService.asmx"
        End If
        If UCase(Trim(GetHTTPpart(""))) = "HTTP://" Then
            GetAppropriateURL = Replace(GetAppropriateURL, "https://", "http://", 1, 1, CompareMethod.Text)
        End If
        Exit Function
ErrHandler: 'updating error log in tax file from here is not possible since MSFG_GLOBALTABLE table is not updated completely
        msglog(Err.Description & Space(10) & "GetAppropriateURL", False, True)
        ' The error path rebuilds the same fallback, so callers still receive a usable address.
        GetAppropriateURL = GetGlobalConstantValue("Service_Primary_Webname", "") & "/GeneralWebService.asmx"
        If UCase(Trim(GetHTTPpart(""))) = "HTTP://" Then
            GetAppropriateURL = Replace(GetAppropriateURL, "https://", "http://", 1, 1, CompareMethod.Text)
        End If

    End Function

    Function GetURLfromWebService() As String
        Dim result As String : result = ""
        Dim wcfObject As ServiceWelrezoSecondary.NavigateServerSoapClient
        Dim reqres As ServiceWelrezoSecondary.ReqResult
        Dim ex As Exception
        Try
            wcfObject = New ServiceWelrezoSecondary.NavigateServerSoapClient
            ' Caps the call at 10 seconds so an unreachable service does not stall startup for
            ' long.
            wcfObject.InnerChannel.OperationTimeout = New TimeSpan(0, 0, 10)
            reqres = wcfObject.ReturnUrl
            If Trim(reqres.RETURNVAL) <> "" Then
                result = reqres.RETURNVAL
            End If
        Catch ex
            msglog(Err.Description & Space(10) & "GetURLfromWebService", False, True)
        Finally
            ' The client is closed whether or not the call succeeded; any exception leaves result
            ' as "".
            CloseServiceClient(wcfObject)
        End Try
        Return result
    End Function

    Sub CheckModfdDateWithinFiveYrs(ByRef showProfile As Boolean, ByVal profile_lastmodifiedDate As String, ByVal Fromdate As String, ByVal Todate As String)
        On Error GoTo ErrHandler
        Dim TodayDate As String : TodayDate = VB6.Format(VB.Today, "dd-mmm-yyyy")
        ' The incoming strings are normalised to dd-mmm-yyyy before CDate, so differently
        ' formatted dates compare consistently.
        profile_lastmodifiedDate = VB6.Format(profile_lastmodifiedDate, "dd-mmm-yyyy")
        Fromdate = datevalidity(Fromdate, 0, 0)
        Todate = datevalidity(Todate, 0, 0)
        ' 1826 days is five years plus one leap day; anything at least that old always triggers
        ' the page.
        If DateDiff(DateInterval.Day, CDate(profile_lastmodifiedDate), CDate(TodayDate)) >= 1826 Then
            showProfile = True
            Exit Sub
        Else
            ' Between 1461 days (four years plus a leap day) and five years, the page is due only
            ' when the fifth anniversary of the edit falls inside the window. For example, an
            ' anniversary 20 days after fromdate and before todate sets the flag. Anything younger
            ' leaves showProfile untouched.
            If DateDiff(DateInterval.Day, CDate(profile_lastmodifiedDate), CDate(TodayDate)) >= 1461 Then
                Dim lastModifiedDate_fromWeb_pluFiveYrs As String
                lastModifiedDate_fromWeb_pluFiveYrs = DateAdd(DateInterval.Year, CDbl("5"), CDate(profile_lastmodifiedDate))
                If (DateDiff(DateInterval.Day, CDate(Fromdate), CDate(lastModifiedDate_fromWeb_pluFiveYrs)) >= 0 And DateDiff(DateInterval.Day, CDate(Todate), CDate(lastModifiedDate_fromWeb_pluFiveYrs)) <= 0) Then
                    showProfile = True
                End If
            End If
        End If

        Exit Sub
ErrHandler: msglog(Err.Description & Space(10) & "CheckModfdDateWithinFiveYrs", False, True)
    End Sub

    Private Sub chkGSTQuarter_Click()
        On Error GoTo ErrHandler
        ' During user clicks, chkQuarterMonthvalEnterd can veto the toggle; grid-driven loads skip
        ' that check.
        If Not Gridfocus Then If chkQuarterMonthvalEnterd() Then Exit Sub
        ' The quarter textbox applies only while checkbox 9 is ticked and the year taken from the
        ' first four characters of txtname(2) is 2020 or earlier.
        If ChkArray(9).CheckState = System.Windows.Forms.CheckState.Checked And Val(Mid(txtname(2).Text, 1, 4)) <= 2020 Then
            Label1(31).Visible = True
            txtname(18).Visible = True
            ShpGSTTXTBorder(18).Visible = True
            Picasstyear1(2).Visible = True
            picQuarterHelp.Visible = True
            Picasstyear1(2).BackColor = fraGSTdetail.BackColor
            picQuarterHelp.BackColor = fraGSTdetail.BackColor
        Else
            Label1(31).Visible = False
            txtname(18).Visible = False
            ShpGSTTXTBorder(18).Visible = False
            Picasstyear1(2).Visible = False
            ' Clears the hidden text so a stale quarter value is not carried into the grid.
            txtname(18).Text = ""
            picQuarterHelp.Visible = False
        End If
        Quarter_chkboxVsblty()
        ' Writes the form back to the grid only for user actions, not while the grid itself is
        ' populating the form.
        If Not Gridfocus Then formtogrid(Me, msfg1, -1, -1)

        Exit Sub
ErrHandler: msglog(Err.Description & "chkGSTQuarter_Click", False, True)
    End Sub

    Sub Quarter_chkboxVsblty()
        On Error GoTo ErrHandler
        Dim FormName As String
        Dim arrFrm As System.Windows.Forms.Form
        ' Only regular suppliers see either quarterly option; any other type hides both
        ' checkboxes.
        If UCase(Trim(Label1(28).Text)) = UCase(Trim("Regular Supplier")) Then
            ' Before 2020 only the plain quarterly option appears, 2020 shows both with
            ' split-period labels, and later years show only checkbox 10.
            If Val(Mid(txtname(2).Text, 1, 4)) < 2020 Then
                ChkArray(9).Visible = False
                ChkArray(10).Visible = False
                ChkArray(9).Text = "GSTR-1 Quarterly Return filing"
                ChkArray(9).Visible = True
            Else
                If Val(Mid(txtname(2).Text, 1, 4)) = 2020 Then
                    ChkArray(9).Visible = False
                    ChkArray(10).Visible = False
                    ChkArray(9).Text = "GSTR-1 Quarterly Return filing (up to Dec-2020)"
                    ChkArray(9).Visible = True
                    ChkArray(10).Text = "GSTR-1, 3B - Quarterly Return && Monthly Payment (from Jan-2021)"
                    ChkArray(10).Visible = True
                Else
                    ' Both boxes are hidden first and then the one needed is shown, so the layout
                    ' refresh below sees the final state.
                    ChkArray(10).Visible = False
                    ChkArray(9).Visible = False
                    ChkArray(10).Text = "GSTR-1, 3B - Quarterly Return && Monthly Payment"
                    ChkArray(10).Visible = True
                    ' Checkbox 10 takes checkbox 9's slot so no gap remains where the hidden box
                    ' was.
                    ChkArray(10).Top = ChkArray(9).Top
                End If
            End If
            FormName = "frmmain"
            arrFrm = Me
            resolutionsetings(FormName, arrFrm, True)
        Else
            ChkArray(9).Visible = False
            ChkArray(10).Visible = False
        End If
        Exit Sub
ErrHandler: msglog(Err.Description & "Quarter_chkboxVsblty", False, True)
    End Sub
    Sub load_Quartermonth_combo(ByRef cmb_passed_stat As Object)
        On Error GoTo errHandler

        Dim Gridfocus_Ini As Boolean
        Gridfocus_Ini = Gridfocus
        ' Raising Gridfocus while the items change makes handlers that test it, such as
        ' chkGSTQuarter_Click, skip their grid writes; the saved value is restored on both exit
        ' paths.
        Gridfocus = True

        cmb_passed_stat.items.Clear()
        cmb_passed_stat.ResetText()

        ' 2017 starts at Aug-Sep and 2020 omits Jan-Mar. So 2017 gives Aug-Sep, Oct-Dec, Jan-Mar;
        ' 2020 gives Apr-Jun, Jul-Sep, Oct-Dec; other years give all four.
        If (ay_First_part = 2017) Then
            cmb_passed_stat.items.Add("Aug-Sep")
        Else
            cmb_passed_stat.items.Add("Apr-Jun")
            cmb_passed_stat.items.Add("Jul-Sep")
        End If
        cmb_passed_stat.items.Add("Oct-Dec")
        If ay_First_part <> 2020 Then
            cmb_passed_stat.items.Add("Jan-Mar")
        End If

        ' The first quarter is always preselected, so the combo never starts empty.
        cmb_passed_stat.Text = cmb_passed_stat.items(0).ToString
        cmb_passed_stat.Selectedindex = 0

        cmb_passed_stat.Focus()

        Gridfocus = Gridfocus_Ini

        Exit Sub
errHandler: Gridfocus = Gridfocus_Ini
        msglog(Err.Description & Space(10) & "load_Quartermonth_combo", False, True)
    End Sub
End Class
