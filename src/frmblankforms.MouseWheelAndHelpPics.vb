' Handles keyboard, mouse-wheel and picture-click events for the frmblankforms form. Each handler
' catches its own errors and logs them through msglog, tagged with its own name. The key-press
' routine closes the form on Escape unless the search list is showing, and on Enter it acts
' according to the impcon value. The combo handlers all pass wheel events to one shared routine.
' The picture clicks launch a help program or open a folder typed into a text box.
Option Strict Off
Option Explicit On
Partial Friend Class frmblankforms
    Inherits System.Windows.Forms.Form
#Region "Variable Declarations"
#End Region
    ''' <summary>
    ''' KeyAscii is passed by reference but never changed here. Escape (27) and Return (13) are
    ''' compared with their Keys values, which equal those ASCII codes.
    ''' </summary>
    Public Sub FormKeyPressEvent(ByRef KeyAscii As Integer)
        On Error GoTo ErrHandler
        Dim blnExit As Boolean
        If KeyAscii = Keys.Escape Then
            ' A visible search list absorbs the first Escape: the list is hidden and the form
            ' stays open, so a second Escape is needed to close the form.
            If lstsearch.Visible = True Then
                lstsearch.Visible = False
                Exit Sub
            End If
            ' Only impcon 22, 23 or 28 set IsEsc to 1 before closing; any other value leaves IsEsc
            ' unchanged.
            If impcon = 22 Or impcon = 23 Or impcon = 28 Then
                IsEsc = 1
            End If
            ' blnExit stays true only while form_closed_in_code is raised for this close. If Close
            ' fails, the error handler sees blnExit still set and clears form_closed_in_code
            ' again.
            blnExit = True
            form_closed_in_code = True
            If Not Me.IsHandleCreated Then Me.Select()
            Me.Close()
            blnExit = False
            Exit Sub
        ElseIf KeyAscii = Keys.Return Then
            ' Enter does something only when impcon is 34 or 37; for any other value the key is
            ' ignored.
            If impcon = 34 Then
                BtnusernameOK_Click(BtnusernameOK, New System.EventArgs())
            ElseIf impcon = 37 Then
                ShowDesktopBasedOnlstGridValue()
            End If
        End If
        Exit Sub
ErrHandler:
        Dim str1 As String
        ' The log text is the error description, then ten spaces, then the routine name.
        str1 = Err.Description & Space(10) & "frmblankforms_FormKeyPressEvent"
        msglog(str1, False, True)
        If blnExit Then form_closed_in_code = False
    End Sub

    Private Sub picImpHelp_Click(sender As Object, e As EventArgs) Handles picImpHelp.Click
        Try
            ' Runs WinHelp.exe from the ST Help folder under curdir1. The link passed to it is the
            ' GC_HelpLink_tallyImport global constant, looked up with an empty string as the
            ' default.
            CheckAndShell(curdir1 & "\ST Help\WinHelp.exe", ModProcessFormula.GetGlobalConstantValue("GC_HelpLink_tallyImport", ""), False, AppWinStyle.NormalFocus, -1, "")
        Catch ex As Exception
            Dim strMsg As String = Err.Description & Space(10) & "picImpHelp_Click"
            msglog(strMsg, False, True)
        End Try
    End Sub

    Private Sub cmbDSC_MouseWheel(sender As Object, e As MouseEventArgs) Handles cmbDSC.MouseWheel
        Try
            ' Every combo wheel handler passes itself and the event arguments to
            ' cmb_mousewheel_event; only the control and the logged routine name differ.
            cmb_mousewheel_event(cmbDSC, sender, e)
        Catch ex As Exception
            Dim strMsg As String = Err.Description & Space(10) & "cmbDSC_MouseWheel"
            msglog(strMsg, False, True)
        End Try
    End Sub

    Private Sub cmbEmailid_MouseWheel(sender As Object, e As MouseEventArgs) Handles cmbEmailid.MouseWheel
        Try
            cmb_mousewheel_event(cmbEmailid, sender, e)
        Catch ex As Exception
            Dim strMsg As String = Err.Description & Space(10) & "cmbEmailid_MouseWheel"
            msglog(strMsg, False, True)
        End Try
    End Sub

    Private Sub CmbAy_MouseWheel(sender As Object, e As MouseEventArgs) Handles CmbAy.MouseWheel
        Try
            cmb_mousewheel_event(CmbAy, sender, e)
        Catch ex As Exception
            Dim strMsg As String = Err.Description & Space(10) & "CmbAy_MouseWheel"
            msglog(strMsg, False, True)
        End Try
    End Sub

    Private Sub cmbCAName_MouseWheel(sender As Object, e As MouseEventArgs) Handles cmbCAName.MouseWheel
        Try
            cmb_mousewheel_event(cmbCAName, sender, e)
        Catch ex As Exception
            Dim strMsg As String = Err.Description & Space(10) & "cmbCAName_MouseWheel"
            msglog(strMsg, False, True)
        End Try
    End Sub

    Private Sub CMBAUTHENTICATION_MouseWheel(sender As Object, e As MouseEventArgs) Handles CMBAUTHENTICATION.MouseWheel
        Try
            cmb_mousewheel_event(CMBAUTHENTICATION, sender, e)
        Catch ex As Exception
            Dim strMsg As String = Err.Description & Space(10) & "CMBAUTHENTICATION_MouseWheel"
            msglog(strMsg, False, True)
        End Try
    End Sub

    Private Sub cmbdbname_MouseWheel(sender As Object, e As MouseEventArgs) Handles cmbdbname.MouseWheel
        Try
            cmb_mousewheel_event(cmbdbname, sender, e)
        Catch ex As Exception
            Dim strMsg As String = Err.Description & Space(10) & "cmbdbname_MouseWheel"
            msglog(strMsg, False, True)
        End Try
    End Sub

    Private Sub pic_DmApp_Click(sender As Object, e As EventArgs) Handles pic_DmApp.Click
        Try
            Dim fs As New Scripting.FileSystemObject
            ' The folder is opened through ShellExecute with show command 1 only when it exists;
            ' otherwise message 1364 is shown and nothing is launched.
            If fs.FolderExists(txtDMpath.Text) Then
                ShellExecute(Me.Handle.ToInt32, "Open", txtDMpath.Text, "", "", 1)
            Else
                MsgWelrezo("1364", "", "", "")
            End If
            fs = Nothing
        Catch ex As Exception
            Dim strMsg As String = Err.Description & Space(10) & "pic_DmApp_Click"
            msglog(strMsg, False, True)
        End Try
    End Sub
    Private Sub picDMdatapath_Click(sender As Object, e As EventArgs) Handles picDMdatapath.Click
        Try
            Dim fs As New Scripting.FileSystemObject
            ' Same existence check and fallback message as pic_DmApp_Click, applied to the data
            ' path text box.
            If fs.FolderExists(txtdmDatapath.Text) Then
                ShellExecute(Me.Handle.ToInt32, "Open", txtdmDatapath.Text, "", "", 1)
            Else
                MsgWelrezo("1364", "", "", "")
            End If
            fs = Nothing
        Catch ex As Exception
            Dim strMsg As String = Err.Description & Space(10) & "picDMdatapath_Click"
            msglog(strMsg, False, True)
        End Try
    End Sub
End Class
