Option Strict Off
Option Explicit On

' The handler that the leaving of the employer, CIT and Part B boxes of the Form 16 window reaches.
Partial Friend Class frmform16
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Leaving a box hides the PAN tool tip that typing in employer box 3 shows, and that PAN box
    ''' is checked at once (IS_PAN), as closing the window checks it.
    ''' </summary>
    Private Sub txtemployernam_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtemployernam.Leave, txtCIT.Leave, txtemployernam_16B.Leave
        On Error GoTo eHandler
        pictooltip.Visible = False
        lbltooltip.Visible = False
        If eventSender Is txtemployernam(3) Then IS_PAN(txtemployernam(3))
        Exit Sub
eHandler:
        msglog(Err.Description & Space(10) & "txtemployernam_Leave", False, True)
    End Sub

End Class
