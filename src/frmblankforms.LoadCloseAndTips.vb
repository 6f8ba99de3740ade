' Partial form code that loads and closes a general-purpose form and reacts to its buttons, labels
' and option controls. A tip-of-the-day panel reads tips from a database table into a hidden list
' box and uses the list box Tag as the id of the tip last shown. The Next button advances through
' that list, and closing the form with impcon 3 saves the Tag and the never-show checkbox back to
' the user settings grid. The shared impcon value decides which cleanup the close handler runs.
' Every handler logs errors through msglog instead of raising them.
Option Strict Off
Option Explicit On

Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class frmblankforms
	Inherits System.Windows.Forms.Form

	Private Sub frmblankforms_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
		' The key is handled as an integer code so that FormKeyPressEvent can change it; setting
		' it to 0 cancels the keystroke.
		Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
		On Error GoTo ER
		
		FormKeyPressEvent(KeyAscii)
		
		' Both the normal path and the error path reach EventExitSub, so any change
		' FormKeyPressEvent made to KeyAscii is always written back to the event.
		GoTo EventExitSub
ER: 
		msglog((Err.Description & Space(10)) & "frmblankforms_KeyPress")
		
EventExitSub: 
		eventArgs.KeyChar = Chr(KeyAscii)
		' A code of 0 marks the key as handled, so the form swallows it.
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	Public Sub frmblankforms_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		On Error GoTo ErrHandler
		
		form_load_manual()
		' The resize runs after the manual load so that it lays out controls the load has already
		' set up.
		frmblankforms_Resize(eventSender, eventArgs)
        ' The completion flag is set only when both steps succeed; an error jumps past it and
        ' leaves the flag unchanged.
        frmblankforms_loadcompleted = 1
        Exit Sub
ErrHandler: 
        msglog(Err.Description & Space(10) & "frmblankforms_Load")
	End Sub
	
	Private Sub display_tip_of_the_day_setting()
		On Error GoTo ErrHandler
		Dim tip_shown_id As String
		Dim thetipText, Query As String
		Dim rs As ADODB.Recordset
		rs = New ADODB.Recordset
		
		Query = ""
		
        ' Sizes are given in twips and converted to pixels: the form is 5000 twips high and 7500
        ' twips wide, and the tip frame fills it.
        Me.Height = VB6.TwipsToPixelsY(5000)
        Me.Width = VB6.TwipsToPixelsX(7500)
		Me.Text = "Welrezo - Tip of the Day"
		
        fratipofday.Left = 0
        fratipofday.Top = -5
		fratipofday.Text = ""
		fratipofday.Height = Me.Height
		fratipofday.Width = Me.Width
		fratipofday.BackColor = System.Drawing.ColorTranslator.FromOle(form2dcolorin)
		fratipofday.Visible = True
		
        ' The close button sits 900 twips above the bottom edge and 200 twips in from the right
        ' edge, and the Next button sits 100 twips to its left.
        cmdtipclose.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Me.Height) - 900)
		
        cmdnexttip.Top = cmdtipclose.Top
		cmdtipclose.BackColor = System.Drawing.ColorTranslator.FromOle(form2dcolorin)
		cmdnexttip.BackColor = System.Drawing.ColorTranslator.FromOle(form2dcolorin)
		cmdtipclose.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.Width) - (VB6.PixelsToTwipsX(cmdtipclose.Width) + 200))
		cmdnexttip.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(cmdtipclose.Left) - (VB6.PixelsToTwipsX(cmdnexttip.Width) + 100))
		
		chknever.Left = VB6.TwipsToPixelsX(120)
        chknever.Width = VB6.TwipsToPixelsX(2175)
        chknever.Height = VB6.TwipsToPixelsY(255)
		
        ' The checkbox goes 100 twips below the top of the buttons, and the side bands below are
        ' sized from this position, so it must be placed first.
        chknever.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(cmdnexttip.Top) + 100)
		chknever.BackColor = System.Drawing.ColorTranslator.FromOle(form2dcolorin)
		
		lblvert.Text = ""
		lblhori.Text = ""
		
        lblvert.Top = VB6.TwipsToPixelsY(600)
		
        lblvert.Left = VB6.TwipsToPixelsX(120)
		
		' The grey band runs from 600 twips down to 1000 twips above the checkbox and is 600 twips
		' wide; the white strip beside it is half that width, 300 twips.
		lblvert.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(chknever.Top) - 1000)
		
        lblvert.Width = VB6.TwipsToPixelsX(600)
		lblvert.BackColor = System.Drawing.ColorTranslator.FromOle(&H808080)
		
        lblvertical2.Top = lblvert.Top
		lblvertical2.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(lblvert.Left) + VB6.PixelsToTwipsX(lblvert.Width))
		lblvertical2.Height = lblvert.Height
		lblvertical2.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(lblvert.Width) / 2)
		lblvertical2.BackColor = System.Drawing.Color.White
		
        lblverright.Width = lblvertical2.Width
        lblverright.Top = lblvertical2.Top
		lblverright.Height = lblvertical2.Height
        lblverright.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.Width) - (VB6.PixelsToTwipsX(lblverright.Width) + 200))
		
		lblhori.Font = VB6.FontChangeSize(lblhori.Font, 12)
		lblhori.Font = VB6.FontChangeBold(lblhori.Font, True)
		lblhori.Text = "Do you know..."
		lblhori.Top = lblvert.Top
		
		lblhori.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(lblvertical2.Left) + VB6.PixelsToTwipsX(lblvertical2.Width))
		lblhori.Height = VB6.TwipsToPixelsY(350)
		
        ' The header label stretches from the white strip to about 200 twips short of the right
        ' edge of the form.
        lblhori.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.Width) - (200 + VB6.PixelsToTwipsX(lblhori.Left) + VB6.PixelsToTwipsX(lblvertical2.Width)) + VB6.PixelsToTwipsX(lblvertical2.Width))
		
        lblhori.BackColor = System.Drawing.Color.White
        lblhori.ForeColor = System.Drawing.Color.Black
        lblhori.TextAlign = ContentAlignment.TopLeft
		
		
		lblline.Text = ""
		
        ' The 50-twip grey rule sits right under the header and spans the header plus one strip
        ' width.
        lblline.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(lblhori.Top) + VB6.PixelsToTwipsY(lblhori.Height))
		lblline.Left = lblvertical2.Left
        lblline.Height = VB6.TwipsToPixelsY(50)
		lblline.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(lblhori.Width) + VB6.PixelsToTwipsX(lblvertical2.Width))
		lblline.BackColor = System.Drawing.ColorTranslator.FromOle(&H808080)
		
		
		' The right strip is moved again here, now measured from the header's right end, so it
		' overrides the Left set earlier; its height then leaves out the header and the rule.
		lblverright.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(lblhori.Left) + VB6.PixelsToTwipsX(lblhori.Width) - VB6.PixelsToTwipsX(lblvertical2.Width))
        lblverright.Width = lblvertical2.Width
		
        lblverright.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(lblline.Top) + VB6.PixelsToTwipsY(lblline.Height))
		
		lblverright.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(lblvertical2.Height) - (VB6.PixelsToTwipsY(lblhori.Height) + VB6.PixelsToTwipsY(lblline.Height)))
		
		lbltips.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(lblhori.Width) - VB6.PixelsToTwipsX(lblverright.Width))
		lbltips.Left = lblhori.Left
		lbltips.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(lblline.Top) + VB6.PixelsToTwipsY(lblline.Height))
		lbltips.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(lblvert.Height) - (VB6.PixelsToTwipsY(lblhori.Height) + VB6.PixelsToTwipsY(lblline.Height)))
		lbltips.BackColor = System.Drawing.Color.White
		
		' 120 + (600 / 2 - 250) gives a left edge of 170 twips inside the grey band; the image is
		' loaded but stays hidden.
		Image1.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(lblvert.Left) + (VB6.PixelsToTwipsX(lblvert.Width) / 2 - 250))
		Image1.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(lblvert.Top) + 250)
		Image1.Image = ImageFromFile(curdir1 & "\Icons\tips.bmp")
		Image1.BringToFront()
		Image1.Visible = False
		
		GetCompInfoFromGrid(MDIItax.Msfg_UserInfo, "TIPOFDAY", Query)
		' A stored TIPOFDAY value of 1 checks the never-show box, and a missing value leaves it
		' unchecked.
		If Val(Trim(Query)) = 1 Then
			chknever.CheckState = System.Windows.Forms.CheckState.Checked
		End If
		
		tip_shown_id = ""
		GetCompInfoFromGrid(MDIItax.Msfg_UserInfo, "LAST_SHOWN_TIP_ID", tip_shown_id)
		' With no stored last tip id, the search starts at id 1.
		If Trim(tip_shown_id) = "" Then
			tip_shown_id = "1"
		End If
		
		' The Tag holds the id of the last tip shown; displaytips reads it and moves it forward.
		lstrecords.Tag = tip_shown_id
		
		thetipText = "Press F6 to change the assessment year and Status."
        rs.Open("select * from tips", conothers, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
        
		' When the tips table has no rows, a fixed default tip is shown and the list is left
		' empty.
		If rs.EOF Then
			lbltips.Text = thetipText
			rs.Close()
            rs = Nothing
            Exit Sub
        End If
		
		rs.MoveFirst()
        
		Do While rs.EOF <> True
			If Not IsDBNull(rs.Fields("tiptext").value) Then
                If Trim(rs.Fields("tiptext").value) <> "" Then
                    ' Each entry is stored as "id:text" so displaytips can split it at the first
                    ' colon; rows whose text is null or blank are skipped.
                    lstrecords.Items.Add(rs.Fields("tipID").value.ToString & ":" & rs.Fields("tiptext").value.ToString)
                End If
            End If
			
			rs.MoveNext()
        Loop
        
        displaytips()
		rs.Close()
        rs = Nothing
        
        Exit Sub
ErrHandler: 
		msglog((Err.Description & Space(10)) & "display_tip_of_the_day_setting")
		close_recordsetcommon(rs)
	End Sub
	
	Private Sub cmdnexttip_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdnexttip.Click
		On Error GoTo ErrHandler
		displaytips()
		Exit Sub
ErrHandler: 
		msglog((Err.Description & Space(10)) & "cmdnexttip_Click")
	End Sub
	
	''' <summary>
	''' Shows the tip after the one whose id matches the Tag, wrapping to the first entry. For
	''' entries 3, 5 and 9 with Tag 5, it shows tip 9 and sets Tag 9; the next call wraps to tip 3.
	''' If no id matches (Tag 4), the "Blank" marker stays set and the first entry, tip 3, is shown.
	''' </summary>
	Private Sub displaytips()
		On Error GoTo ErrHandler
		'IN THIS FUNCTION I USE LISTBOX TAG AS A TEMP VARIABLES TO GET NEXT TIP
		Dim li As Integer
		lbltips.Text = "Blank"
		For li = 0 To lstrecords.Items.Count - 1
			If Val(Mid(lstrecords.Items(li), 1, InStr(1, lstrecords.Items(li), ":") - 1)) = Val(lstrecords.Tag) Then
                If li = lstrecords.Items.Count - 1 Then
                    ' Only the text after the first colon is shown, so colons inside the tip text
                    ' itself are kept.
                    lbltips.Text = vbCrLf & Mid(lstrecords.Items.Item(0), InStr(1, lstrecords.Items.Item(0), ":") + 1)
                    lstrecords.Tag = Val(Mid(lstrecords.Items.Item(0), 1, InStr(1, lstrecords.Items.Item(0), ":") - 1))
                Else
                    lbltips.Text = vbCrLf & Mid(lstrecords.Items.Item(li + 1), InStr(1, lstrecords.Items.Item(li + 1), ":") + 1)
                    lstrecords.Tag = Val(Mid(lstrecords.Items.Item(li + 1), 1, InStr(1, lstrecords.Items.Item(li + 1), ":") - 1))
                End If
                Exit For
            End If
		Next 
		' "Blank" serves as a marker meaning no entry matched, and it triggers the fall back to
		' the first entry.
		If UCase(Trim(lbltips.Text)) = "BLANK" Then
			If lstrecords.Items.Count > 0 Then
				lbltips.Text = vbCrLf & Mid(lstrecords.Items.Item(0), InStr(1, lstrecords.Items.Item(0), ":") + 1)
				lstrecords.Tag = Val(Mid(lstrecords.Items.Item(0), 1, InStr(1, lstrecords.Items.Item(0), ":") - 1))
			End If
		End If
		lbltips.BringToFront()
		Exit Sub
ErrHandler: 
		msglog((Err.Description & Space(10)) & "displaytips")
	End Sub
	
	Private Sub cmdtipclose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdtipclose.Click
        ' Resume1 stays True until Close returns, so the handler can tell whether the failure
        ' happened during closing.
        Dim Resume1 As Boolean
        On Error GoTo ErrHandler

        Resume1 = True
        
        ' The flag is raised before Close so that it is already set while the close runs; the
        ' error path lowers it again if closing fails.
        form_closed_in_code = True
        
        If Me.IsHandleCreated = False Then
            Me.Select()
        End If
        Me.Close()
        Resume1 = False
        Exit Sub

ErrHandler:
        msglog((Err.Description & Space(10)) & "cmdtipclose_Click")
        If Resume1 = True Then form_closed_in_code = False
    End Sub

    Public Sub frmblankforms_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error GoTo ErrHandler

        ' The form is marked as not loaded and removed from the loaded-forms list before any
        ' mode-specific cleanup.
        IsFrmBlankFormsLoad = 0

        Unset_loadedformslist(Me.Name)

        If impcon = 2 Then
            If Not impc Is Nothing Then
                If impc.State = ADODB.ObjectStateEnum.adStateOpen Then
                    ' The import connection is closed only when it exists and is still open, so a
                    ' second close is avoided.
                    impc.Close()
                End If
            End If
            PANimageshow("MAIN", frmmain.txtname(6).Text)
            Is_3cdjsonImport = 0
        ElseIf impcon = 3 Then
            ' Saves the tip position and the checkbox state. Checked is stored as 1, which is the
            ' value the tip setup reads back as never-show.
            SaveCompInfoToGrid(MDIItax.Msfg_UserInfo, "LAST_SHOWN_TIP_ID", _
            lstrecords.Tag)
            SaveCompInfoToGrid(MDIItax.Msfg_UserInfo, "TIPOFDAY", chknever.CheckState)
        ElseIf impcon = 10 Then
            'reset so that the cursor shows again in frmlicensing
            impcon = 0

        ElseIf impcon = 27 Then '*** 27 for pan registration
            If xml_submit_cur_task = "PANREGISTRATION" Then
                ' Unless secUpdation is 1, a default entry with the box unchecked and a
                ' blank-email marker is stored for this task.
                If secUpdation <> 1 Then
                    SaveCompInfoToGrid(MDIItax.Msfg_AppInfo, _
                     "SEC_EMAILID_REG", _
                    "#ChkBox$FALSE|#Email$" & "BlankEmail|")
                End If
            End If
        ElseIf impcon = 36 Then
            GSTuploadFinalise = 0
            impcon = 0
            GSTuploadDetails = ""
        ElseIf impcon = 34 Then
            impcon = 0
        End If

        ' This check runs after the earlier chain, so modes 22 and 23 get only this step.
        If (impcon = 22 Or impcon = 23) Then
            If (UnlockedTheForm) Then
                '* called to save some unsaved work we done earlier like setting groupneval + preparing graph related data
                ProcessAfterUnlocking(False)
            End If
        End If

        If impcon = 44 Then
            IsTallyImport = 0
        End If

        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "frmblankforms_Unload")
    End Sub
	
	Private Sub imghelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles imghelp.Click
        On Error GoTo ErrHandler
        Dim helpfilename As String
        helpfilename = ""
        ' The help target comes from a global constant lookup and is passed on to Show_help.
        Show_help(Me, "", "", "", GetGlobalConstantValue("TallytoGST_Help", helpfilename))
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "imghelp_Click")
    End Sub

    Private Sub ImgClickhere_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ImgClickhere.Click
        On Error GoTo ErrHandler

        Dim ZIPPATH, methodName As String
        Dim wwwlink, strTemp As String
        wwwlink = ""
        strTemp = ""
        methodName = ""

        Dim impdate As String
        ' The cell at row 8, column 26 of the main grid holds a keyed argument string that
        ' getArgColVal reads from.
        impdate = Trim(frmmain.msfg1.get_TextMatrix(8, 26))

        '*** for automation of name
        If (UCase(Trim(getArgColVal("NAME_FILLED_FROM_JSON", impdate))) = "YES") Then
            strTemp = Trim(getArgColVal("IMP_DT", impdate))

            If (strTemp <> "") Then
                If (MsgWelrezo("3059", "IMP_DT", Format(CDate(strTemp), "dd-MMM-yyyy")) = vbNo) Then
                    Exit Sub
                End If
            Else
                If (MsgWelrezo("2227") = vbNo) Then
                    Exit Sub
                End If
            End If
        End If

        '*** openweb function for getting username from site
        wwwlink = wwwlink & ChromeCmdlineformat(ay_First_part & "-" & Mid(AssYear, 8, 2), "AY")
        ' Arithmetic runs before concatenation, so an ay_First_part of 2024 yields "2023-24" for
        ' the previous year.
        wwwlink = wwwlink & ChromeCmdlineformat(ay_First_part - 1 & "-" & Mid(ay_First_part, 3, 2), "PREV_AY")

        ' A missing automation method or a blocked feature stops the action before any browser is
        ' launched.
        If (GetMethodForAutomation(methodName, "DEFAULT_AUTOMATION_METHOD_GENERAL", False) = False) Then Exit Sub

        If CheckWebfeatureBlocked_new("CAERP_MENU_BLOCK", "USERNAME_IMPORT_FROMSITE", False, methodName) Then Exit Sub

        ZIPPATH = frmmain.CreatePathForChrom26asDown()
        wwwlink = wwwlink & ChromeCmdlineformat(ZIPPATH, "ZIPPATH")

        wwwlink = wwwlink & ChromeCmdlineformat(methodName, "AUTOMATION_METHOD")
        ' The collected arguments (years, download path and method) are passed as one command line
        ' to the browser login routine.
        LoginToIT_Chrom("UPDATEUSERNAMEFROMSITE", wwwlink, False, False, "", False, "", False)

        Exit Sub

ErrHandler:
        msglog(Err.Description & Space(10) & "ImgClickhere_Click")
    End Sub
    Private Sub LblUpgrdExl_msg_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles LblUpgrdExl_msg.Click
        '* GET THE INDEX USING THE SENDER !
        Dim Index As Integer = LblUpgrdExl_msg.GetIndex(eventSender)
        
        On Error GoTo ErrHandler
        If (Index = 1) Then
            ShellExecute(Me.Handle.ToInt32, "open", "https://support.globalsign.com/code-signing/upcoming-changes-to-codesigning#:~:text=change%20or%20Impact", "", "", SW_SHOWNORMAL)
        ElseIf (Index = 2) Then
            ShellExecute(Me.Handle.ToInt32, "open", "https://docs.microsoft.com/en-us/lifecycle/announcements/sha-1-signed-content-retired", "", "", SW_SHOWNORMAL)
        End If
        Exit Sub

ErrHandler:
        msglog(Err.Description & Space(10) & "LblUpgrdExl_msg_Click")
    End Sub

    Private Sub optdiffAssessee_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optdiffAssessee.CheckedChanged
        ' The handler acts only when the option becomes checked, and it is ignored while the form
        ' is still initializing.
        If eventSender.Checked Then
            On Error GoTo ErrHandler
            If IsInitializing Then Exit Sub
            ' The captions switch to legal name and GSTIN, and the name and number inputs are
            ' shown.
            lblGSTAssesseeName.Text = "Legal Name"
            lblpannumber.Text = "GSTIN"
            lbl_AssesseeName.Visible = False
            lbl_PANcompulsory.Visible = True
            txtassesseename.Visible = True
            txtPANnum.Visible = True

            Exit Sub
ErrHandler:
            msglog(Err.Description & Space(10) & "optdiffAssessee_Click")
        End If
    End Sub


End Class
