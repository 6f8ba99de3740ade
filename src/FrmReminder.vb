' Shows a renewal reminder whose content and options come from public fields set before the form
' loads. A message containing ".pdf" opens in the browser control, one containing ".jpg" goes to
' the picture box, and any other text goes to the text box. Load calls form_load_manual, which
' registers the form, fills the period combo through showMsgFrm and scales the form, and then
' calls Resize to centre the labels. Shown lays out the controls relative to the primary screen,
' while Activated and the timer use tags on lblHurry to toggle visibility. The shared
' IsFrmReminderLoad flag gates the one-time setup and Resize; on close, the chosen period is saved
' with today's date.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class FrmReminder
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set to 1 at the end of Load and reset to 0 by the first Activated that passes its checks, so
    ''' Activated's body runs once per completed load.
    ''' </summary>
    Dim FrmReminder_loadcompleted As Byte = 0
    ''' <summary>
    ''' Tested case-insensitively for ".pdf" or ".jpg" anywhere in the string; otherwise it is
    ''' treated as display text.
    ''' </summary>
    Public MessageToShow As String
    Public UnknownType As Boolean
    Public UserFreqPeriod As Integer
	''' <summary>
	''' Preselected in the combo only when it is nonzero and not greater than CmbFreqPeriod.
	''' </summary>
	Public OrgFreqPeriod As Integer
	Public LableMsg As String
	Public LabelDiscount As String
	''' <summary>
	''' Upper bound of the period list; at 1 or below the combo items are left untouched.
	''' </summary>
	Public CmbFreqPeriod As Integer
	''' <summary>
	''' Once 1, Activated exits early; it is public, so the caller decides when to reset it.
	''' </summary>
	Public frmRemactivated As Byte

    ''' <summary>
    ''' Re-entrancy guard for Resize, because moving labels and rescaling can raise Resize again.
    ''' </summary>
    Dim ap As Boolean

	Sub  FrmReminder_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        On Error GoTo Errhand


        Call form_load_manual()

        ' Called directly so the labels are centred right after form_load_manual sets
        ' IsFrmReminderLoad; Resize does nothing while that flag is 0.
        Call FrmReminder_Resize(eventSender, eventArgs)
        'completion of the load
        FrmReminder_loadcompleted = 1


Exit Sub

Errhand:
	    Dim ErrDesc As String = Err.Description + Space(10) + "frmReminder_Load"
	    msglog(ErrDesc, False, True)
	End Sub
	Private Sub showMsgFrm()
		On Error GoTo ErrorHandler
        Dim i As Integer
		
		If CmbFreqPeriod > 1 Then
			CmbRem.Items.Clear()
			CmbRem.ResetText()
			' Counts down, keeping values above 7 only if they are 14, 21, 30 or the maximum; for
			' example, 35 gives 35, 30, 21, 14, 7, 6, 5, 4, 3, 2, 1.
			For i = CmbFreqPeriod To 1 Step -1
				If i > 7 Then 
					If i = 14 Or i = 21 Or i = 30 Or i = CmbFreqPeriod Then
                            CmbRem.Items.Add(CStr(i))
                    End If
                Else
                    CmbRem.Items.Add(CStr(i))
                End If
			Next i
			' The Integer is used as a Boolean, so a zero value means no preselection.
			If OrgFreqPeriod Then
				If Not (CmbFreqPeriod < OrgFreqPeriod) Then CmbRem.Text = OrgFreqPeriod
			End If
		End If
		
		
		framsg.Visible = True 
		PicRenewal.Visible = False
		pnlrenewal.Visible = False
		' The PDF test comes first, so a message containing both extensions goes to the browser.
		If InStr(1, MessageToShow, ".pdf", CompareMethod.Text) > 0 Then
			PDFBrowser.Navigate(New Uri(MessageToShow))
			txtmsg.Visible = False
		ElseIf InStr(1, MessageToShow, ".jpg", CompareMethod.Text) > 0 Then
			PicRenewal.Image = ImageFromFile(MessageToShow)
			PDFBrowser.Visible = False
			txtmsg.Visible = False
			pnlrenewal.Visible = True
			PicRenewal.Visible = True
		Else
			' Each "¡" in the message becomes a line break.
			txtmsg.Text = Replace(MessageToShow, "¡", vbCrLf)
			PDFBrowser.Visible = False
		End If
		
		
		' The period controls appear only with at least two items; the first item is the default
		' when nothing was preselected.
		If CmbRem.Items.Count > 1 Then
			If CmbRem.Text = "" Then CmbRem.Text = CmbRem.Items(0)
			lblrem.Visible = True 
			CmbRem.Visible = True 
			lblmsg.Visible = True 
		Else
			lblrem.Visible = False
			CmbRem.Visible = False
			lblmsg.Visible = False
			
		End If
		If Not LableMsg = "" Then
			lblHeadMsg.Text = LableMsg
			lblHeadMsg.Visible = True 
		End If
		
		If Not LabelDiscount = "" Then
			LblDiscount.Text = LabelDiscount
			LblDiscount.Visible = True 
			' The timer starts only when a discount text is given, since its tick works on the
			' discount label.
			RemindTimer.Enabled = True 
		End If
		
        If UnknownType Then CmdReneval.Visible = False
		' The renewal button is also hidden when the RENEWALPRICE help menu entry is not
		' available.
		If MDIItax.mnuHelpArray(menu_index(MDIItax.mnuHelpArray, "RENEWALPRICE")).Available = False Then CmdReneval.Visible = False

		Exit Sub
ErrorHandler: 
		Dim ErrDesc As String = Err.Description + Space(10) + "showMsgFrm"
        msglog(ErrDesc, False, True)
    End Sub
    Private Sub CmdPaymentOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdPaymentOk.Click
        On Error GoTo ErrorHandler
        ' Raised around Select so that any activation it triggers exits early in
        ' FrmReminder_Activated.
        AvoidfrmActivated = 1
        If Me.IsHandleCreated = False Then Me.Select()
        AvoidfrmActivated = 0
        Me.Close()
        Exit Sub
ErrorHandler: 
		Dim ErrDesc As String = Err.Description + Space(10) + "CmdPaymentOk_Click"
        msglog(ErrDesc, False, True)
    End Sub
    Private Sub CmdReneval_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdReneval.Click
        On Error GoTo ErrorHandler
        ' The PriceCalExe flag is set before the price calculator runs, and then the form closes
        ' the same way as the OK button.
        PriceCalExe = 1
        RunPriceCalculator(False, True)
        AvoidfrmActivated = 1
        If Me.IsHandleCreated = False Then Me.Select()
        AvoidfrmActivated = 0
        Me.Close()
        Exit Sub
ErrorHandler: 
		Dim ErrDesc As String = Err.Description + Space(10) + "CmdReneval_Click"
        msglog(ErrDesc, False, True)
    End Sub
    Private Sub FrmReminder_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated

        On Error GoTo Errhand

        ' Order matters: the checks for the suppress flag and for load completion come before the
        ' completion flag is cleared.
        If AvoidfrmActivated = 1 Then Exit Sub
        If FrmReminder_loadcompleted = 0 Then Exit Sub
        'If reloading is not complete, you cannot call the form activated code. 
        'When form is activated 
        FrmReminder_loadcompleted = 0

        If frmRemactivated = 1 Then Exit Sub
        frmRemactivated = 1
        If CmbRem.Items.Count > 1 Then
            ' A HIDE value in lblHurry's tag suppresses the period choice even when the list has
            ' entries.
            If UCase(Trim(getArgColVal("HIDE", lblHurry.Tag))) = "HIDE" Then
                lblrem.Visible = False
                CmbRem.Visible = False
                lblmsg.Visible = False
            Else
                If CmbRem.Text = "" Then CmbRem.Text = CmbRem.Items(0)
                lblrem.Visible = True
                CmbRem.Visible = True
                lblmsg.Visible = True
            End If
        Else
            lblrem.Visible = False
            CmbRem.Visible = False
            lblmsg.Visible = False

        End If


        Exit Sub

Errhand:  'Upon Error

        Dim ErrDesc As String = Err.Description + Space(10) + "frmReminder_Form_Activate"
        msglog(ErrDesc, False, True)


    End Sub

    Private Sub FrmReminder_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
        On Error GoTo Errhand

        ' Resize before setup, or after close has reset the flag, does nothing.
        If IsFrmReminderLoad = 0 Then Exit Sub

        If IsInitializing Then Exit Sub

        'avoids react to resize
        If ap Then Exit Sub
        'If you don't avoid the resize of the form , then entire screen is flickering 

        ap = True 'avoids react to resize

        'Screen Resloution (TO SET THE VALUES OF DIFFRANT SCREEN RESLOTIONS) 
        Dim scrResWid As Integer

        ' Converting to twips and dividing by twips per pixel gives back the pixel width; at 640
        ' the resolution adjustment is skipped.
        scrResWid = VB6.PixelsToTwipsX(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width) \ VB6.TwipsPerPixelX()

        If Not scrResWid = 640 Then
            Call resolutionsetings("FrmReminder", Me, False)
        End If
        ' Centres the label on Frame1 in twips, plus 50; for example, a frame of 6000 and a label
        ' of 2000 give 3000 - 1000 + 50 = 2050 twips.
        LblDiscount.Left = VB6.TwipsToPixelsX(((VB6.PixelsToTwipsX(Frame1.Width) / 2) - (VB6.PixelsToTwipsX(LblDiscount.Width) / 2) + 50))
        ' Places lblHurry so that it ends 500 twips before the discount label's left edge.
        lblHurry.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(LblDiscount.Left) - VB6.PixelsToTwipsX(lblHurry.Width) - 500)
        lblHeading.Left = VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(Frame1.Width) / 2) - (VB6.PixelsToTwipsX(lblHeading.Width) / 2) + 50)

        lblHeadMsg.Left = VB6.TwipsToPixelsX(((VB6.PixelsToTwipsX(Frame1.Width) / 2) - (VB6.PixelsToTwipsX(lblHeadMsg.Width) / 2) + 50))

        ap = False 'avoids react to resize	

        Exit Sub

Errhand:  'Upon Error
        Dim ErrDesc As String = Err.Description + Space(10) + "frmReminder_Resize"
        msglog(ErrDesc, False, True)
    End Sub
	Private Sub RemindTimer_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RemindTimer.Tick
		
		'PURPOSE:       To show hurry sign & message in the Payment Reminder
        On Error GoTo Errhand
		
		
		' On each tick with the HURRY tag set to SHOW, the hurry picture and label swap
		' visibility, which makes them flash.
		If LblDiscount.Visible Then
			If UCase(Trim(getArgColVal("HURRY", lblHurry.Tag))) = "SHOW" Then
				If lblHurry.Visible Then
					PicHurry.Visible = True
					lblHurry.Visible = False
				Else
                    PicHurry.Visible = False
                    lblHurry.Visible = True
                End If
			End If
		End If
		Exit Sub

Errhand:  'Upon Error

        Dim ErrDesc As String = Err.Description + Space(10) + "RemindTimer_Timer"
        msglog(ErrDesc, False, True)

    End Sub
	
    Private Sub FrmReminder_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed

        On Error GoTo errhand


        ' Clearing the shared flag lets a later instance run the one-time setup again.
        IsFrmReminderLoad = 0

        'Releasing the renewal picture
        If PicRenewal.Image IsNot Nothing Then
            ' The image is detached before it is disposed, so the picture box never holds a
            ' disposed image.
            Dim renewalImage As Image = PicRenewal.Image
            PicRenewal.Image = Nothing
            renewalImage.Dispose()
        End If

        'Un-setting the form name in the converted_loaded_list
        Unset_loadedformslist(Me.Name)


        'Saving the selected reminder period
        SaveCompInfoToGrid(MDIItax.Msfg_AppInfo, "PaymentRem", VB6.Format(Today, "dd-mmm-yyyy"), CmbRem.Text, Nothing, False, False, False)
        Exit Sub

errhand:
        Dim errdesc As String
        errdesc = Err.Description + Space(10) + "frmReminder_Unload"
        msglog(errdesc, False, True)
    End Sub
    ''' <summary>
    ''' Exposes the components held in the designer's component container.
    ''' </summary>
    Public Function FormComponents() As System.ComponentModel.ComponentCollection
        Return components.Components
    End Function
    Public Sub form_load_manual()

        On Error GoTo errhand


        'Setting the form name in the converted_loaded_list
        Call set_loadedformslist(Me.Name)


        ' One-time setup; while the shared flag is still 1, a later call only re-registers the
        ' form name.
        If Not IsFrmReminderLoad = 1 Then
            IsFrmReminderLoad = 1


            'Screen Resloution

            Dim scrResWid As Integer

            scrResWid = VB6.PixelsToTwipsX(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width) \ VB6.TwipsPerPixelX()
            ' Runs before scaling, so the visibility and content choices exist when SetResForform
            ' resizes the form.
            showMsgFrm()
            Me.Text = "Renewal Reminder"


            If Not scrResWid = 640 Then

                Call SetResForform("FrmReminder", Me)
            End If


            Me.CenterToScreen()

            'setting the icon path for reminder form
            Me.Icon = New System.Drawing.Icon(curdir1 + "\icons\ico7ico.ico")
        End If

        Exit Sub

errhand:

        Dim ErrDesc As String

        ErrDesc = Err.Description + Space(10) + "frmreminder_form_load_manual"

        msglog(ErrDesc, False, True)

    End Sub
	
    Private Sub CmbRem_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles CmbRem.MouseWheel
        Try
            cmb_mousewheel_event(CmbRem, sender, e)
        Catch ex As Exception
            Dim ErrDesc As String
            ErrDesc = Err.Description + Space(10) + "CmbRem_MouseWheel"
            msglog(ErrDesc, False, True)
        End Try
    End Sub

    Private Sub FrmReminder_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Try

            ' Scales a 562 by 672 design size from a 1024 by 768 screen; a 1280-wide screen gives
            ' a width of 562 * 1.25 = 702.5.
            Me.Width = 562 * (System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width / 1024)
            Me.Height = 672 * (System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height / 768)
            ' Centres the form horizontally on the primary screen and moves it 50 units below
            ' where it was placed.
            Me.Left = ((System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width) / 2) - (Me.Width / 2)
            Me.Top = Me.Top + 50
            framsg.Width = Me.Width
            framsg.Left = 0
            ' Frame1 takes three quarters of the message area and is centred; a width of 800 gives
            ' 600 at left 100.
            Frame1.Width = framsg.Width - (framsg.Width / 4)
            Frame1.Left = (framsg.Width - Frame1.Width) / 2
            Shape4.Width = Frame1.Width + 2
            Shape4.Left = Frame1.Left - 2
            Shape4.BringToFront()
            pnlrenewal.Width = Frame1.Width
            pnlrenewal.Left = Frame1.Left
            PicRenewal.Width = Frame1.Width
            PicRenewal.Left = 0
            ' These labels are centred using Frame1's width only, without adding Frame1's left
            ' offset.
            LblDiscount.Left = (Frame1.Width - LblDiscount.Width) / 2
            lblHeadMsg.Left = (Frame1.Width - lblHeadMsg.Width) / 2

            lblHeading.Left = (Frame1.Width - lblHeading.Width) / 2

            ' The combo and the message label are chained to the right of lblrem.
            CmbRem.Left = lblrem.Width + lblrem.Left

            lblmsg.Left = CmbRem.Width + CmbRem.Left

            ' With the period controls shown, the buttons follow lblmsg in a row; otherwise they
            ' sit at a third and near three quarters of Frame1.
            If lblmsg.Visible Then
                CmdPaymentOk.Left = lblmsg.Left + (1.5 * lblmsg.Width)
            Else
                CmdPaymentOk.Left = Frame1.Left + (Frame1.Width / 3)
            End If

            If lblmsg.Visible Then
                CmdReneval.Left = CmdPaymentOk.Left + (1.5 * CmdPaymentOk.Width)
            Else
                CmdReneval.Left = Frame1.Left + Frame1.Width - (Frame1.Width / 4) - CmdReneval.Width
            End If

            ' The buttons sit below Frame1 with a gap of 3% of the frame's bottom coordinate, and
            ' the period controls share that row.
            CmdPaymentOk.Top = Frame1.Top + Frame1.Height + ((Frame1.Top + Frame1.Height) * 0.03)
            CmdReneval.Top = CmdPaymentOk.Top
            CmbRem.Top = CmdPaymentOk.Top
            lblmsg.Top = CmbRem.Top
            lblrem.Top = CmbRem.Top
            CmdPaymentOk.Height = CmbRem.Height * 1.15
            CmdReneval.Height = CmdPaymentOk.Height
            lblHurry.Left = Frame1.Left - 10
            PicHurry.Left = Frame1.Left
            ' The hurry picture is 13% of Frame1's width and 1.5 times as tall as it is wide.
            PicHurry.Width = 0.26 * (Frame1.Width / 2)
            PicHurry.Height = 1.5 * PicHurry.Width
            PicHurry.Top = Frame1.Top

            ' Brings the headings and lblrem in front of the controls laid out above.
            lblHeadMsg.BringToFront()
            LblDiscount.BringToFront()
            lblrem.BringToFront()
        Catch ex As Exception
            Dim ErrDesc As String
            ErrDesc = Err.Description + Space(10) + "FrmReminder_Shown"
            msglog(ErrDesc, False, True)
        End Try
    End Sub
End Class
