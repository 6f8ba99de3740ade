Option Strict Off
Option Explicit On

Partial Friend Class frmfbt
    Inherits System.Windows.Forms.Form

    ' The option numbers of change_option (0 industry, 1 consolidated), also no_rwcl_chg's states.
    Private Const IS0 As Byte = 0
    Private Const IS1 As Byte = 1

    ' GST_Software of the GST build, whose returns are prepared through Excel workbooks.
    Private Enum Software As Byte
        Excel = 1
    End Enum

    ' The list's own key presses, relayed with the flag off.
    Private Sub lstsalaryitems_KeyPressRelay(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles lstsalaryitems.KeyPress
        lstsalaryitems_KeyPress(eventSender, eventArgs, False)
    End Sub
End Class
