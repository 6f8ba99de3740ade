' Lays out one shared form as several separate panels: a password-import frame, GST registration
' or login assessee fields, a GST return upload status window, a GST username frame, a
' remote-desktop option list and a mobile OTP verification frame. Most setup methods make their
' frame visible, bring it to the front at the form's origin and size the form to it, so whichever
' setup ran last is the panel on top. The upload window and its Next button both pass the details
' held in GSTuploadDetails to JSONREQ_ImportVAldtn, advancing the progress bar by 5 before and
' after. The list's OK button, double-click and Enter key all go through one handler, which opens
' the chosen option through frmmain and closes the form.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Imports System.Windows.Forms
Partial Friend Class frmblankforms
	Inherits System.Windows.Forms.Form
	Private Sub LoadPasswordImport_LoadFrame()
		'Loads frme password import for The login credential entry
		On Error GoTo Errorhandler

		timeruserbtns.Enabled = True
		Me.Text = "E-filing password import"
		FraImportPassword.Visible = True
		FraImportPassword.BringToFront()
		FraImportPassword.Left = 0
		FraImportPassword.Top = 0
		' The form takes the frame's size before centring, so the centring below works from the
		' frame's dimensions.
		Me.Width = FraImportPassword.Width
		Me.Height = FraImportPassword.Height

		' Centring converts to twips, halves the leftover space and converts back. For example, a
		' 1920 px screen and a 600 px form give Left = (1920 - 600) / 2 = 660 px.
		Me.Left = System.Math.Round(VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width) - VB6.PixelsToTwipsX(Me.Width)) / 2))
		Me.Top = System.Math.Round(VB6.TwipsToPixelsY((VB6.PixelsToTwipsY(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height) - VB6.PixelsToTwipsY(Me.Height)) / 2))

		lblPWdetails.Text = "You can import IT login details of many assessees at once to the software database. The imported login details of the Assessee will be auto-filled by the software while logging in to IT e-filing website."
		lblPWtemplate.Text = "1. Export Excel Format."
		lblTofillExcelPW.Text = "2. Fill the IT login details in the Excel file."
		lblPWexcl.Text = "3. Browse the filled Excel file."

		lblPWexcl.Visible = True
		lblPWtemplate.Visible = True
		lblPWdetails.Visible = True
		lblstepsPW.Visible = True
		lblTofillExcelPW.Visible = True
		txtPWdetails.Visible = True

		' Buttons 6, 7 and 9 share a width of 2100 twips. Button 8 keeps its designed width but is
		' still made visible.
		PicUserBtns(6).Width = VB6.TwipsToPixelsX(2100)
		PicUserBtns(7).Width = PicUserBtns(6).Width
		PicUserBtns(9).Width = PicUserBtns(6).Width

		PicUserBtns(6).Visible = True
		PicUserBtns(7).Visible = True
		PicUserBtns(8).Visible = True
		PicUserBtns(9).Visible = True

		Exit Sub
Errorhandler:
		Call msglog(Err.Description & Space(10) & "LoadPasswordImport_LoadFrame", False, True)
	End Sub
	''' <summary>
	''' A non-blank frmmain.txtname(11) means a current assessee exists. Its GSTIN (index 11) and
	''' legal name (index 12) are then shown as read-only labels instead of the entry textboxes.
	''' </summary>
	Private Sub loadGSTRegisterNlogin()
		On Error GoTo Errorhandler
		timeruserbtns.Enabled = True
		If Trim(frmmain.txtname(11).Text) <> "" Then
			lbl_AssesseeName.Text = frmmain.txtname(12).Text
			LblGSTPANnum.Text = frmmain.txtname(11).Text
			optexistAssessee.Visible = True
			optexistAssessee.Checked = True
			lblGSTAssesseeName.Text = "Legal Name"
			lblpannumber.Text = "GSTIN"
			LblGSTPANnum.Visible = True
			lbl_AssesseeName.Visible = True
			txtassesseename.Visible = False
			txtPANnum.Visible = False

			' impcon 32 gives the registration caption and 33 gives the login caption. Any other
			' value leaves the caption as designed.
			If impcon = 32 Then
				LblGSTlogintxt.Text = "Registration of"
			ElseIf impcon = 33 Then
				LblGSTlogintxt.Text = "Login for"

			End If
		Else
			' Both option buttons are hidden, but optdiffAssessee is checked. Anything reading the
			' options therefore sees the different-assessee path while the user types a name and
			' PAN.
			optdiffAssessee.Visible = False
			optexistAssessee.Visible = False
			optdiffAssessee.Checked = True
			txtassesseename.Visible = True
			txtPANnum.Visible = True
			LblGSTPANnum.Visible = False
			lbl_AssesseeName.Visible = False
			LblGSTlogintxt.Visible = False
		End If
		Exit Sub
Errorhandler:
		Call msglog(Err.Description & Space(10) & "loadGSTRegisterNlogin", False, True)
	End Sub

	''' <summary>
	''' isfrmload 3 only sizes and centres the window. Value 2 also lays out the frame and starts
	''' the upload at once. Any other value lays out the frame without uploading.
	''' </summary>
	Public Sub showGST_Upload_StatusWindow(Optional ByRef isfrmload As Byte = 0)

		On Error GoTo Errorhandler
		Me.Text = "GST Return upload status"
		FraGSTupload.Visible = True
		Me.WindowState = System.Windows.Forms.FormWindowState.Normal
		' Both height and width are derived from the screen height. A 1080 px high screen gives
		' about 1080 / 4.2 ≈ 257 px tall and 1080 / 1.65 ≈ 655 px wide.
		Me.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY((System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height)) / 4.2)
		Me.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsY((System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height)) / 1.65)

		Me.Top = System.Math.Round(VB6.TwipsToPixelsY((VB6.PixelsToTwipsY(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height) - VB6.PixelsToTwipsY(Me.Height)) / 2))
		Me.Left = System.Math.Round(VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width) - VB6.PixelsToTwipsX(Me.Width)) / 2))

		If isfrmload = 3 Then Exit Sub '29-Apr-2024 for Export of the Form, this function is not required as the size and location may not match. 
		' The frame is offset by 10 twips but still given the form's full size.
		FraGSTupload.Top = VB6.TwipsToPixelsY(10)
		FraGSTupload.Left = VB6.TwipsToPixelsX(10)
		FraGSTupload.Width = Me.Width
		FraGSTupload.Height = Me.Height

		prgbar_GST.Left = VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(FraGSTupload.Left) + 100))
		lblGSTuploadStatus.Left = VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(FraGSTupload.Left) + 100))
		' The Next button sits 500 twips in from the frame's right edge and 600 twips up from the
		' form's bottom. The progress bar is then centred vertically on the button and stretched
		' to stop 500 twips short of it.
		cmdGSTnext.Left = VB6.TwipsToPixelsX(((VB6.PixelsToTwipsX(FraGSTupload.Width) - VB6.PixelsToTwipsX(cmdGSTnext.Width)) - 500))
		cmdGSTnext.Top = VB6.TwipsToPixelsY(((VB6.PixelsToTwipsY(Me.Height) - VB6.PixelsToTwipsY(cmdGSTnext.Height)) - 600))
		prgbar_GST.Top = VB6.TwipsToPixelsY((VB6.PixelsToTwipsY(cmdGSTnext.Top) + ((VB6.PixelsToTwipsY(cmdGSTnext.Height) / 2) - (VB6.PixelsToTwipsY(prgbar_GST.Height) / 2))))
		lblGSTuploadStatus.Top = VB6.TwipsToPixelsY((VB6.PixelsToTwipsY(FraGSTupload.Top) + 100))
		lblGSTuploadStatus.Width = VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(FraGSTupload.Width) - 100))
		' The status label runs from its top down to the button's top. txt_response covers the
		' label exactly, except that it is 100 twips narrower.
		lblGSTuploadStatus.Height = cmdGSTnext.Top - lblGSTuploadStatus.Top
		txt_response.Width = VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(lblGSTuploadStatus.Width) - 100))
		txt_response.Height = lblGSTuploadStatus.Height
		txt_response.Left = lblGSTuploadStatus.Left
		txt_response.Top = lblGSTuploadStatus.Top
		prgbar_GST.Width = VB6.TwipsToPixelsX(((VB6.PixelsToTwipsX(cmdGSTnext.Left) - VB6.PixelsToTwipsX(prgbar_GST.Left)) - 500))
		FraGSTupload.BringToFront()
		FraGSTupload.Visible = True

		' The bar is only advanced while visible; cmdGSTnext_Click is what makes it visible.
		If prgbar_GST.Visible Then
			Call increment_progreessbar_GSP(5)
		End If
		If isfrmload = 2 Then
			Call show_response_GSP("GST return upload ", False)
			' Each argument is looked up by key in GSTuploadDetails through getArgColVal. This is
			' the same call the Next button makes.
			JSONREQ_ImportVAldtn(0, getArgColVal("jsonfilepath", GSTuploadDetails), 0, getArgColVal("isSaveType", GSTuploadDetails), getArgColVal("FormName", GSTuploadDetails), "", "", "", "", False, "", 0, False, False, "", "", False, "", False, False, "")

		End If
		' The second step of 5 is applied only if frmblankforms is still reported as loaded after
		' the upload call returns.
		If IsFormLoaded("frmblankforms", "") Then
			If prgbar_GST.Visible Then
				Call increment_progreessbar_GSP(5)
			End If
		End If
		Exit Sub
Errorhandler:
		Call msglog(Err.Description & Space(10) & "FrmEret_showGST_Upload_StatusWindow", False, True)
	End Sub

	''' <summary>
	''' Next disables itself while the upload runs and is re-enabled only if the form is still
	''' loaded afterwards. The upload is skipped when isSaveType is empty.
	''' </summary>
	Public Sub cmdGSTnext_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdGSTnext.Click
		On Error GoTo Errorhandler
		cmdGSTnext.Enabled = False
		prgbar_GST.Visible = True
		If prgbar_GST.Visible Then
			Call increment_progreessbar_GSP(5)
		End If

		If getArgColVal("isSaveType", GSTuploadDetails) <> "" Then
			JSONREQ_ImportVAldtn(0, getArgColVal("jsonfilepath", GSTuploadDetails), 0, getArgColVal("isSaveType", GSTuploadDetails), getArgColVal("FormName", GSTuploadDetails), "", "", "", "", False, "", 0, False, False, "", "", False, "", False, False, "")
		End If

		If IsFormLoaded("frmblankforms", "") Then
			cmdGSTnext.Enabled = True
			If prgbar_GST.Visible Then
				Call increment_progreessbar_GSP(5)
			End If
		End If
		Exit Sub
Errorhandler:
		Call msglog(Err.Description & Space(10) & "cmdGSTnext_Click", False, True)
	End Sub
	''' <summary>
	''' The username frame has a fixed size of 5000 × 3500 twips, with the OK button at (1800,
	''' 2300). The form is then centred using the frame's size.
	''' </summary>
	Public Sub setFraGSTUsername()
		On Error GoTo Errorhandler
		FraGSTUsername.Visible = True
		FraGSTUsername.BringToFront()
		FraGSTUsername.Left = 0
		FraGSTUsername.Top = 0
		FraGSTUsername.Height = VB6.TwipsToPixelsY(3500)
		FraGSTUsername.Width = VB6.TwipsToPixelsX(5000)
		BtnusernameOK.Left = VB6.TwipsToPixelsX(1800)
		BtnusernameOK.Top = VB6.TwipsToPixelsY(2300)
		BtnusernameOK.Height = VB6.TwipsToPixelsY(400)
		BtnusernameOK.Width = VB6.TwipsToPixelsX(1000)
		Me.Width = FraGSTUsername.Width
		Me.Height = FraGSTUsername.Height
		Me.Top = System.Math.Round(VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height) / 2 - VB6.PixelsToTwipsY(FraGSTUsername.Height) / 2))
		Me.Left = System.Math.Round(VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width) / 2 - VB6.PixelsToTwipsX(FraGSTUsername.Width) / 2))
		' FontChangeBold returns a bold copy of the font, which is assigned back to the button.
		BtnusernameOK.Font = VB6.FontChangeBold(BtnusernameOK.Font, True)
		Exit Sub
Errorhandler:
		Call msglog(Err.Description & Space(10) & "setFraGSTUsername", False, True)

	End Sub

	Private Sub cmdshwOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdshwOK.Click
		On Error GoTo Errorhandler
		ShowDesktopBasedOnlstGridValue()
		Exit Sub
Errorhandler:
		Call msglog(Err.Description & Space(10) & "cmdshwOK_Click", False, True)

	End Sub

	Private Sub lstShwDsktp_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstShwDsktp.DoubleClick
		On Error GoTo Errorhandler
		ShowDesktopBasedOnlstGridValue()
		Exit Sub
Errorhandler:
		Call msglog(Err.Description & Space(10) & "lstShwDsktp_DblClick", False, True)

	End Sub

	''' <summary>
	''' Enter arrives as KeyAscii 13, which equals Keys.Return. On exit the character is written
	''' back, and it would be marked handled only if KeyAscii were 0; nothing here sets it to 0.
	''' </summary>
	Private Sub lstShwDsktp_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles lstShwDsktp.KeyPress
		Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
		On Error GoTo Errorhandler
		If KeyAscii = Keys.Return Then
			ShowDesktopBasedOnlstGridValue()
		End If
		GoTo EventExitSub
Errorhandler:
		Call msglog(Err.Description & Space(10) & "lstShwDsktp_KeyPress", False, True)
EventExitSub:
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then eventArgs.Handled = True

	End Sub
	''' <summary>
	''' The list items are " 1", " 2" and " 3", so Trim is what lets "1" match. An empty or
	''' unmatched selection opens nothing, but the form still closes.
	''' </summary>
	Private Sub ShowDesktopBasedOnlstGridValue()
		On Error GoTo Errorhandler
		If UCase(Trim(lstShwDsktp.Text)) = "1" Then
			frmmain.mnuHelpArray_Click_event("OPENZOHOEXE")
		ElseIf UCase(Trim(lstShwDsktp.Text)) = "2" Then
			frmmain.mnuHelpArray_Click_event("ULTRAVNC")
		ElseIf UCase(Trim(lstShwDsktp.Text)) = "3" Then
			frmmain.mnuHelpArray_Click_event("TEAM_VIEWER")
		End If
		' The flag is initialised only when this line runs. If an error is raised earlier, it is
		' still False, so the handler leaves form_closed_in_code untouched.
		Dim blnunloadme As Boolean = True
		' form_closed_in_code is set before Close. If Close raises an error, the handler resets it
		' to False, because blnunloadme is still True at that point.
		form_closed_in_code = True
		If Not Me.IsHandleCreated Then
			Me.Select()
		End If
		Me.Close()
		blnunloadme = False
		Exit Sub
Errorhandler:
		Call msglog(Err.Description & Space(10) & "ShowDesktopBasedOnlstGridValue", False, True)
		If blnunloadme = True Then
			form_closed_in_code = False
		End If
	End Sub


	''' <summary>
	''' Each call adds three more items, so calling it twice lists each option twice. The list
	''' height is fixed at 800 twips.
	''' </summary>
	Public Sub ShwDsktpDesignChngs()
		On Error GoTo Errorhandler
		lstShwDsktp.Items.Add(" 1")
		lstShwDsktp.Items.Add(" 2")
		lstShwDsktp.Items.Add(" 3")

		lstShwDsktp.Height = VB6.TwipsToPixelsY(800)
		lblShwdesktp.Text = "Select an option to enable Welrezo Customer Care to access your PC"
		FraShwDsktp.Visible = True
		FraShwDsktp.BringToFront()
		FraShwDsktp.Left = 0
		FraShwDsktp.Top = 0
		Me.Width = FraShwDsktp.Width
		Me.Height = FraShwDsktp.Height
		Exit Sub
Errorhandler:
		Call msglog(Err.Description & Space(10) & "ShwDsktpDesignChngs", False, True)
	End Sub
	''' <summary>
	''' The icon is loaded from curdir1\Icons\GST_win.ico. If loading it fails, control jumps to the
	''' handler and none of the layout below runs.
	''' </summary>
	Private Sub ShwotpvaldesChngs()
		On Error GoTo Errorhandler
		Dim GSPverify_mobno As String
		GSPverify_mobno = ""
		Me.Icon = New System.Drawing.Icon(curdir1 & "\Icons\GST_win.ico")
		fraotpval.BringToFront()
		fraotpval.Left = 0
		fraotpval.Top = 0
		fraotpval.Width = VB6.TwipsToPixelsX(9000)
		fraotpval.Height = VB6.TwipsToPixelsY(4700)
		lblCapOtp.Top = VB6.TwipsToPixelsY(200)
		lblCapOtp.Height = VB6.TwipsToPixelsY(800)
		lblCapOtp.Width = VB6.TwipsToPixelsX(8500)
		lblCapOtp.Left = VB6.TwipsToPixelsX(250)
		lblentermno.Width = VB6.TwipsToPixelsX(2000)
		lblentermno.Height = VB6.TwipsToPixelsY(300)
		lblentermno.Left = VB6.TwipsToPixelsX(250)
		lblentermno.Top = VB6.TwipsToPixelsY(1400)
		lblenterotp.Top = VB6.TwipsToPixelsY(2500)
		txtentermno.Height = VB6.TwipsToPixelsY(405)
		lblenterotp.Left = lblentermno.Left
		lblenterotp.Height = lblentermno.Height
		lblenterotp.Width = lblentermno.Width
		txtenterotp.Height = txtentermno.Height
		txtentermno.Width = lblentermno.Width
		txtenterotp.Width = txtentermno.Width
		' Each textbox starts 400 twips right of its label and 400 twips below the label's top.
		' Each button starts 400 twips past its textbox's right edge.
		txtentermno.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(lblentermno.Left) + 400)
		txtenterotp.Left = txtentermno.Left
		txtentermno.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(lblentermno.Top) + 400)
		txtenterotp.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(lblenterotp.Top) + 400)
		cmdgenotp.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(txtentermno.Left) + VB6.PixelsToTwipsX(txtentermno.Width) + 400)
		cmdvalotp.Left = cmdgenotp.Left
		cmdgenotp.Top = txtentermno.Top
		cmdvalotp.Top = txtenterotp.Top
		cmdgenotp.Height = txtentermno.Height
		cmdvalotp.Height = cmdgenotp.Height

		Me.Width = fraotpval.Width
		Me.Height = fraotpval.Height
		fraotpval.Visible = True
		lblentermno.Text = "Enter Mobile number"
		lblenterotp.Text = "Enter OTP"
		cmdgenotp.Text = "S&end OTP"
		cmdvalotp.Text = "&Submit"
		Me.Text = "GSP user verification             Welrezo GST"
		lblCapOtp.Text = "GSTN insists on high level of security for data integrity while offering GSP services. Therefore, enter your mobile number for verification through OTP by Welrezo. This verification need to be done only once and is valid for all users using the same data-path."
		' The mobile number is looked up under GSP_OTP_MOBNO in MDIItax.Msfg_ServerSetting. If
		' GSPverify_mobno comes back non-empty, it pre-fills the mobile textbox.
		GetCompInfoFromGrid(MDIItax.Msfg_ServerSetting, "GSP_OTP_MOBNO", GSPverify_mobno, "", Nothing)
		If GSPverify_mobno <> "" Then
			txtentermno.Text = GSPverify_mobno
		End If
		Exit Sub
Errorhandler:
		Call msglog(Err.Description & Space(10) & "ShwotpvaldesChngs", False, True)
	End Sub

End Class
