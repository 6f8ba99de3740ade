Option Strict Off
Option Explicit On

Partial Friend Class frmblankforms
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' While a name (boxes 0 to 2, 125 characters) or address (boxes 3 to 6, 50) is typed on the
    ''' home page or address screen, a text past its length is told at once under the box, as
    ''' CheckLenAndRetMsg words it on saving.
    ''' </summary>
    Private Sub TxtMainName_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TxtMainName.TextChanged
        Dim Index As Integer = TxtMainName.GetIndex(eventSender)
        Dim msg As String = ""
        Dim saved As Byte
        Dim names() As String = {"First name", "Middle name", "Last name", "Door number", "Building name", "Road name", "Area name"}
        On Error GoTo PROC_ERR
        If IsInitializing = True Then Exit Sub
        If Not (impcon = 22 Or impcon = 23) Then Exit Sub
        CheckLenAndRetMsg("", TxtMainName(Index).Text, IIf(Index <= 2, 125, 50), msg, saved, names(Index), True)
        If msg = "" Then
            lbltooltip.Visible = False
            Exit Sub
        End If
        lbltooltip.Text = "  " & Replace(msg, vbNewLine, " ")
        lbltooltip.AutoSize = True
        lbltooltip.Left = TxtMainName(Index).Left
        lbltooltip.Top = TxtMainName(Index).Top + TxtMainName(Index).Height
        If Not lbltooltip.Parent Is TxtMainName(Index).Parent Then
            lbltooltip.Location = lbltooltip.Parent.PointToClient(TxtMainName(Index).Parent.PointToScreen(lbltooltip.Location))
        End If
        lbltooltip.Visible = True
        lbltooltip.BringToFront()
        Exit Sub
PROC_ERR:
        msglog(Err.Description & Space(10) & "TxtMainName_TextChanged", False, True)
    End Sub
End Class
