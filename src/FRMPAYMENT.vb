' Shows the text of "read me.txt" from the curdir1 folder in a text box, colored with
' form2dcolorin, and closes on OK or Escape. Load hands off to form_load_manual, which records the
' form in the loaded-forms list and sets the shared IsfrmpaymentLoad flag to 1 so a repeat load
' skips setup. FormClosed clears that flag and removes the form from the list, so the next load
' rebuilds the contents. Each handler logs failures through msglog with its procedure name
' appended after ten spaces.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility

Partial Friend Class frmpayment
	Inherits System.Windows.Forms.Form

	Private Sub Cmdok_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdok.Click
        On Error GoTo ErrorHandler

        If Not Me.IsHandleCreated Then Me.Select()
        Me.Close()

        Exit Sub
ErrorHandler:
        Dim strerror As String = Err.Description & Space(10) & "cmdok_Click"
        msglog(strerror, False, True)
	End Sub


	Private Sub frmpayment_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        On Error GoTo ErrorHandler
        If KeyAscii = System.Windows.Forms.Keys.Escape Then
            If Not Me.IsHandleCreated Then Me.Select()
            Me.Close()
        End If

        GoTo eventexitsub
ErrorHandler:
        Dim strerror As String = Err.Description & Space(10) & "frmpayment_KeyPress"
        msglog(strerror, False, True)
eventexitsub:
        ' Writes the key code back to the event; a zero code marks the key as handled so it goes
        ' no further.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
	End Sub

	Public Sub frmpayment_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error GoTo ErrorHandler
        form_load_manual()
        Exit Sub
ErrorHandler:
        Dim strerror As String = Err.Description & Space(10) & "frmpayment_Load"
        msglog(strerror, False, True)
	End Sub


	Private Sub frmpayment_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed


        On Error GoTo ErrorHandler
        IsfrmpaymentLoad = 0
        Unset_loadedformslist(Me.Name)
        Exit Sub
ErrorHandler:
        Dim strerror As String = Err.Description & Space(10) & "frmpayment_Unload"
        msglog(strerror, False, True)
    End Sub


	Public Function FormComponents() As System.ComponentModel.ComponentCollection
		Return components.Components
	End Function

    Sub form_load_manual()

        On Error GoTo ErrorHandler
        set_loadedformslist(Me.Name)

        ' The flag is set only below and cleared only in FormClosed, so while it is 1 the layout
        ' and file read are skipped, though the name is still registered above.
        If IsfrmpaymentLoad = 1 Then Exit Sub

        IsfrmpaymentLoad = 1


        ' 3255 twips is converted to pixels for the screen's vertical resolution.
        txtlic.Height = VB6.TwipsToPixelsY(3255)
        Image1.Image = ImageFromFile(curdir1 & "\Icons\ico7ico.ico")

        Dim accessfilehandle As Integer
        Dim accessFileIn As Integer
        Dim lic As String

        If check_folder_create_if_not(curdir1, False, "read me.txt") Then
            accessfilehandle = FreeFile()

            FileOpen(accessfilehandle, curdir1 & "\read me.txt", OpenMode.Input, OpenAccess.Default, OpenShare.Shared)
            ' Mirrors the open handle so the error handler knows a file is open; it returns to 0
            ' after FileClose.
            accessFileIn = accessfilehandle
            Do While Not EOF(accessfilehandle)
                lic = LineInput(accessfilehandle)
                ' The first line is assigned directly so no leading break appears; lines "a" and
                ' "b" give "a" & vbCrLf & "b".
                If txtlic.Text <> "" Then
                    txtlic.Text = txtlic.Text & vbCrLf & lic
                Else
                    txtlic.Text = lic
                End If
                 
            Loop
            FileClose(accessfilehandle)
            accessFileIn = 0
        Else
            ' When the check returns False no text is loaded, so the form is shortened and the OK
            ' button moved up, both given in twips.
            Me.Height = VB6.TwipsToPixelsY(2355)
            cmdok.Top = VB6.TwipsToPixelsY(1320)
        End If
        Me.BackColor = System.Drawing.ColorTranslator.FromOle(form2dcolorin)
        txtlic.BackColor = System.Drawing.ColorTranslator.FromOle(form2dcolorin)
        cmdok.BackColor = System.Drawing.ColorTranslator.FromOle(form2dcolorin)

        Me.CenterToScreen()
        Me.Icon = New System.Drawing.Icon(curdir1 & "\icons\ico7ico.ico")

        Exit Sub
ErrorHandler:
        Dim strerror As String = Err.Description & Space(10) & "frmpayment_form_load_manual"
        msglog(strerror, False, True)
        ' Closes the file only if the error struck between opening and closing it.
        If accessFileIn <> 0 Then FileClose(accessFileIn)
    End Sub
End Class
