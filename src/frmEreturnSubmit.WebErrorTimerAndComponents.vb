' Reacts to a web page navigation error by showing one popup message through the helper program,
' and opens a help link on a label click. PageNavError set to 2 stops the message from repeating.
Imports ADODB.DataTypeEnum
Partial Friend Class frmEreturnSubmit
    Inherits System.Windows.Forms.Form
    Private login_done As Integer

    Private Sub tmr_webPage_error_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tmr_webPage_error.Tick

        On Error GoTo err_timer1
        ' The timer is stopped first, so each error triggers at most one tick.
        tmr_webPage_error.Enabled = False
        If PageNavError = 2 Then Exit Sub
        If PageNavError <> 2 Then
            ' Only while CurTaskFlag is 2, the upload is not done and login_done is 0 is the retry
            ' toolbar item shown, with a different message argument.
            If CurTaskFlag = 2 And UploadDone = False And login_done = 0 Then
                modTB.CheckAndShell(curdir1 & "\SupportPrg\Welrezo_PopUpMsg\Welrezo_PopUpMsg.exe", "`ST``I`23`I`", False, AppWinStyle.NormalFocus, -1, "")
                picToolBar(2).Visible = True
                RetryVisibleOnce = True
            Else
                modTB.CheckAndShell(curdir1 & "\SupportPrg\Welrezo_PopUpMsg\Welrezo_PopUpMsg.exe", "`ST``I`14`I`", False, AppWinStyle.NormalFocus, -1, "")
            End If
            PageNavError = 2
        End If
        Exit Sub
err_timer1:
        ' The timer is stopped again here, since an error may come before the first stop.
        tmr_webPage_error.Enabled = False
        msglog(Err.Description & Space(10) & "FrmEret_tmr_webPage_error_Timer", False, True)
    End Sub
    Private Sub LbldecessedFile_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles LbldecessedFile.Click
        On Error GoTo ErrHandler
        ' If the global constant is absent, an empty link is passed.
        modTB.Show_help(Me, "", "", "", GetGlobalConstantValue("DeceasedassesseHelpLink", ""))
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "FrmEret_LbldecessedFile_Click", False, True)
    End Sub
    Public Function FormComponents() As System.ComponentModel.ComponentCollection
        Return components.Components
    End Function
End Class
