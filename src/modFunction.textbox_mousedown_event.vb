' Hides any visible tooltip on the form and, on a right click, opens the text box's context menu
' for the selected grid cell, logging any runtime error.
Partial Module modFunction

    Public Sub textbox_mousedown_event(ByRef Button As Integer, ByRef Shift As Integer, ByRef X As Single, ByRef Y As Single, ByRef frm As Object, ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef txtinput As System.Windows.Forms.TextBox)

        Dim msg As String
        On Error GoTo errhandler
        ' Skips both steps when the selected row is past the grid's row count.
        If rowsel > msfg1.Rows Then
            Exit Sub
        ElseIf frm.pictooltip.Visible = True Then
            frm.pictooltip.Visible = False
            frm.lbltooltip.visible = False
            lstsalaryitems_position(0, frm.lbltooltip)
        End If
        ' Button value 2 means the right mouse button.
        If Button = 2 Then
            Call ShowPopUpMnu_TxtBoxRytClk(frm, msfg1, txtinput, rowsel, colsel, False, False, False)
        End If
        Exit Sub

errhandler:
        msg = Err.Description & Space(10) & "textbox_mousedown_event"
        Call msglog(msg, False, True)

    End Sub

End Module
