' Hides the main form's salary-item list and input box, then calls foldunfold with "+" on the row
' after RowNo.
Option Strict Off
Option Explicit On
Imports ADODB
Imports VB = Microsoft.VisualBasic
Imports Scripting
Partial Module modFunction
    Private Sub unfoldwhenaddemployers(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByRef RowNo As Integer)
        On Error GoTo ErrHandler
        frmmain.lstsalaryitems.Visible = False
        frmmain.txtinput.Visible = False
        foldunfold(msfg1, RowNo + 1, "+", 1)
        Exit Sub
ErrHandler:
        ' Errors go to msglog with this routine's name appended and are not raised to the caller.
        msglog(Err.Description & " unfoldwhenaddemployers ", False, True)
    End Sub

End Module
