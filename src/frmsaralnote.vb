' Runs a dialog for editing two notes held in frmmain.msfg1: cell (0,31) is shown in txtnote and
' cell (1,9) in TxtCurrentnote. Attach (button or F12) writes both back and closes; Cancel or
' Escape closes without writing. The IsfrmsaralnoteLoad flag ties the handlers together:
' form_load_manual sets it, Resize does nothing while it is 0, and FormClosed clears it. Load runs
' form_load_manual first and then Resize, so the layout is applied once the flag is set. Every
' handler logs errors through msglog, tagged with its own name.
Option Strict Off
Option Explicit On

Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6.Support

Partial Friend Class frmsaralnote
	Inherits System.Windows.Forms.Form
	
	Private Sub cmdattach_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdattach.Click
		
		On Error GoTo ErrHandler
		' Tab characters are replaced with spaces, so the stored cell text never contains a tab.
		frmmain.msfg1.set_TextMatrix(0, 31, Replace(txtnote.Text, Chr(9), " "))
		frmmain.msfg1.set_TextMatrix(1, 9, Replace(TxtCurrentnote.Text, Chr(9), " "))
		setflags_forfile_edit((False))
		If Me.IsHandleCreated = False Then Me.Select()
		Me.Close()
		Exit Sub
ErrHandler: 
		
		msglog(Err.Description & Space(10) & "cmdattach_Click")
	End Sub
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdcancel.Click
		
		On Error GoTo ErrHandler
		
		If Me.IsHandleCreated = False Then Me.Select()
		Me.Close()
		Exit Sub
ErrHandler: 
		
		msglog(Err.Description & Space(10) & "cmdcancel_Click")
	End Sub
	
	Private Sub frmsaralnote_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
		Dim KeyCode As Integer = eventArgs.KeyCode
		' The modifier flags sit above bit 16 of KeyData, so dividing by &H10000 isolates them;
		' Shift+F12 gives &H1007B \ &H10000 = 1.
		Dim Shift As Integer = eventArgs.KeyData \ &H10000
		
		
		On Error GoTo ErrHandler
		' F12 runs the same path as the attach button, saving both notes and closing the form.
		If KeyCode = System.Windows.Forms.Keys.F12 Then
			cmdattach_Click(cmdattach, New System.EventArgs())
			KeyCode = 0
			eventArgs.Handled = True
		End If
		Exit Sub
ErrHandler: 
		
		msglog(Err.Description & Space(10) & "frmsaralnote_KeyDown")
	End Sub
	
	Private Sub frmsaralnote_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
		Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
		
		On Error GoTo ErrHandler
		' Keys.Escape is 27, the same value as the ESC character code, so a key character can be
		' compared against it.
		If KeyAscii = System.Windows.Forms.Keys.Escape Then
			If Me.IsHandleCreated = False Then Me.Select()
			Me.Close()
		End If
		GoTo EventExitSub
ErrHandler: 
		
		msglog(Err.Description & Space(10) & "frmsaralnote_KeyPress")
EventExitSub: 
		
		' KeyAscii is never changed here, so the character is written back as received and Handled
		' stays False.
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	Public Sub frmsaralnote_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Load
		
		On Error GoTo ErrHandler
		form_load_manual()
		
		frmsaralnote_Resize(eventSender, eventArgs) 'resize form according to the monitor
		Exit Sub
ErrHandler: 
		
		msglog(Err.Description & Space(10) & "frmsaralnote_Load")
	End Sub
	
	Private Sub frmsaralnote_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
		
		On Error GoTo ErrHandler
		' Layout is skipped during designer initialisation and until form_load_manual has set the
		' load flag.
		If IsInitializing Then
			Exit Sub
		End If
		If IsfrmsaralnoteLoad = 0 Then
			Exit Sub
		End If
		
		
		' Setting Height or Width below raises Resize again, and this static flag stops that
		' re-entry. It is cleared on both the normal path and the error path.
		Static inside_resize As Boolean
		If inside_resize Then
			Exit Sub
		End If
		inside_resize = True
		' The form is held to a minimum of 1700 twips high and 2900 twips wide.
		If VB6.PixelsToTwipsY(Me.Height) < 1700 Then 
			Me.Height = VB6.TwipsToPixelsY(1700)
		End If
		If VB6.PixelsToTwipsX(Me.Width) < 2900 Then 
			Me.Width = VB6.TwipsToPixelsX(2900)
		End If

		Dim height_ As Integer
		' The two text boxes split the height that is left after the button, both labels and 1000
		' twips of margins. For example, (6000 - 400 - 200 - 200 - 1000) / 2 = 2100.
		height_ = (VB6.PixelsToTwipsY(Me.Height) - VB6.PixelsToTwipsY(cmdattach.Height) - VB6.PixelsToTwipsY(lblCurrentYear.Height) - VB6.PixelsToTwipsY(lblPermanent.Height) - 1000) / 2

		Dim width_ As Integer
		' This leaves a 250-twip margin on each side, matching lblleft.
		width_ = VB6.PixelsToTwipsX(Me.Width) - 500

		Dim lblleft As Integer
		lblleft = 250

		lblCurrentYear.Top = VB6.TwipsToPixelsY(150)
		lblCurrentYear.Left = VB6.TwipsToPixelsX(lblleft)
		TxtCurrentnote.Width = VB6.TwipsToPixelsX(width_)
		TxtCurrentnote.Height = VB6.TwipsToPixelsY(height_)
		TxtCurrentnote.Left = VB6.TwipsToPixelsX(lblleft)

		' The controls stack from the top: label, 50-twip gap, box, 150-twip gap, label, 50-twip
		' gap, box, 120-twip gap, then the buttons.
		TxtCurrentnote.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(lblCurrentYear.Top) + VB6.PixelsToTwipsY(lblCurrentYear.Height) + 50)
		lblPermanent.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(TxtCurrentnote.Top) + VB6.PixelsToTwipsY(TxtCurrentnote.Height) + 150)
		lblPermanent.Left = VB6.TwipsToPixelsX(lblleft)
		txtnote.Width = VB6.TwipsToPixelsX(width_)
		txtnote.Height = VB6.TwipsToPixelsY(height_)
		txtnote.Left = VB6.TwipsToPixelsX(lblleft)

		txtnote.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(lblPermanent.Top) + VB6.PixelsToTwipsY(lblPermanent.Height) + 50)

		cmdcancel.Width = cmdattach.Width
		cmdattach.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(txtnote.Top) + VB6.PixelsToTwipsY(txtnote.Height) + 120)
		cmdcancel.Top = cmdattach.Top
		' Cancel's right edge sits 120 twips left of the form's centre, and attach starts 120
		' twips after Cancel. With a width of 6000 and buttons of 1200, Cancel is at 1680 and
		' attach at 3000.
		cmdcancel.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.Width) / 2 - VB6.PixelsToTwipsX(cmdattach.Width) - 120)
		cmdattach.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(cmdcancel.Left) + VB6.PixelsToTwipsX(cmdcancel.Width) + 120)

		inside_resize = False
		Exit Sub
ErrHandler: 
		inside_resize = False
		
		msglog(Err.Description & Space(10) & "frmsaralnote_Resize")
	End Sub
	
	Private Sub txtnote_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtnote.TextChanged
		
		On Error GoTo ErrHandler
		If IsInitializing Then
			Exit Sub
		End If
		' Every edit of txtnote makes the same setflags_forfile_edit(False) call that attach
		' makes.
		setflags_forfile_edit((False))
		
		Exit Sub
ErrHandler: 
		
		msglog(Err.Description & Space(10) & "txtnote_Change")
	End Sub
	
	
	Private Sub frmsaralnote_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		
		On Error GoTo ErrHandler
		' Clearing the flag lets a reopened form run form_load_manual's setup again and keeps
		' Resize inert until then.
		IsfrmsaralnoteLoad = 0
		Unset_loadedformslist((Me.Name))
		
		'---Formunload -->please write only unloading staffs here
		Exit Sub
ErrHandler: 
		
		msglog(Err.Description & Space(10) & "frmsaralnote_Unload")
	End Sub
	
	Public Function FormComponents() As System.ComponentModel.ComponentCollection
		Return components.Components
	End Function
	
	Public Sub form_load_manual()
		
		On Error GoTo ErrHandler
		' The form is registered in the loaded-forms list before the flag check, so a repeat call
		' still registers it.
		Set_loadedformslist((Me.Name))
		If IsfrmsaralnoteLoad = 1 Then
			Exit Sub
		End If
		IsfrmsaralnoteLoad = 1
		
		
		TxtCurrentnote.Height = VB6.TwipsToPixelsY(2775)
		txtnote.Height = VB6.TwipsToPixelsY(2775)
		
		Me.BackColor = System.Drawing.ColorTranslator.FromOle(form2dcolorin)
		cmdcancel.BackColor = System.Drawing.ColorTranslator.FromOle(form2dcolorin)
		cmdattach.BackColor = System.Drawing.ColorTranslator.FromOle(form2dcolorin)
		txtnote.Text = frmmain.msfg1.get_TextMatrix(0, 31)
		' The caret is placed at the end of the loaded text.
		txtnote.SelectionStart = Len(txtnote.Text)
		TxtCurrentnote.Text = frmmain.msfg1.get_TextMatrix(1, 9)
		TxtCurrentnote.SelectionStart = Len(TxtCurrentnote.Text)
		Me.Icon = New System.Drawing.Icon(curdir1 & "\icons\saralnote.ico")
		Exit Sub
ErrHandler: 
		
		msglog(Err.Description & Space(10) & "frmsaralnoteloaded_form_load_manual")
	End Sub
End Class
