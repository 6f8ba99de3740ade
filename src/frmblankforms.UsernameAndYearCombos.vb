' Handles the GST username OK button and the email-id and assessment-year combo boxes on this
' form. The OK button keeps a non-blank username in the shared gst_username_for_gsp, then raises
' form_closed_in_code before closing the form. All three combos swallow keystrokes, so values come
' only from list picks or the shared mouse-wheel helper. Text that matches no item is reset: to
' blank for email ids, to the first item for the year combos. Each handler logs its errors to
' msglog with its own name appended.
Option Strict Off
Option Explicit On


Imports Microsoft
Imports VB = Microsoft.VisualBasic
Partial Friend Class frmblankforms
	Inherits System.Windows.Forms.Form

    Private Sub BtnusernameOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BtnusernameOK.Click
        On Error GoTo fileError
        Dim pan As String = Replace(get_result_from_formula(frmmain.msfg1, "[GETVALF(@0.08.00.00.00.00IN22)]"), " ", "")

        ' A blank or all-space entry leaves the previously stored username unchanged; a non-blank
        ' one is stored untrimmed.
        If Trim(TxtGSTUsername.Text) <> "" Then
            gst_username_for_gsp = TxtGSTUsername.Text
        End If

        ' frm_closed is False until this line runs. An error before here leaves
        ' form_closed_in_code alone, and an error during Close resets it to False in the handler
        ' below.
        Dim frm_closed As Boolean = True
        form_closed_in_code = True
        If Not Me.IsHandleCreated Then
            Me.Select()
        End If
        Me.Close()
        ' Reaching this line means Close returned normally, so the error path must not undo the
        ' flag.
        frm_closed = False
        Exit Sub
fileError:
        msglog(Err.Description & Space(10) & "BtnusernameOK_Click", False, True)
        If frm_closed Then form_closed_in_code = False
    End Sub

    Private Sub cmbCAName_DropDown(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbCAName.DropDown
        On Error GoTo Err_Prop

        cmbCAName.ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
        Exit Sub
Err_Prop:
        msglog(Err.Description & Space(10) & "cmbCAName_DropDown", False, True)
    End Sub

    Private Sub cmbEmailid_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbEmailid.TextChanged
        On Error GoTo Err_Description
        Dim i As Integer
        Dim flg As Boolean
        If IsInitializing Then
            Exit Sub
        End If
        For i = 0 To cmbEmailid.Items.Count - 1 Step 1
            If UCase(Trim(cmbEmailid.Text)) = UCase(Trim(cmbEmailid.Items.Item(i))) Then
                flg = True
            End If
        Next
        ' Unmatched text is cleared rather than kept, so the combo only ever holds a listed
        ' address or nothing. MobNo_ChkBox_Disply still runs afterwards in both cases.
        If Not flg Then
            cmbEmailid.Text = ""
        End If
        MobNo_ChkBox_Disply()
        GoTo EventExitSub
Err_Description:
        msglog(Err.Description & Space(10) & "cmbEmailid_Change", False, True)
EventExitSub:

    End Sub

    Private Sub cmbEmailid_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbEmailid.SelectedIndexChanged
        On Error GoTo Err_Description
        MobNo_ChkBox_Disply()
        GoTo EventExitSub
Err_Description:
        msglog(Err.Description & Space(10) & "cmbEmailid_Click", False, True)
EventExitSub:

    End Sub

    Private Sub cmbEmailid_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles cmbEmailid.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        On Error GoTo Err_Description
        ' Zeroing every key makes Handled True below, so typing never changes the text and only
        ' list selection does.
        KeyAscii = 0
        GoTo EventExitSub
Err_Description:
        msglog(Err.Description & Space(10) & "cmbEmailid_KeyPress", False, True)
EventExitSub:
        ' Runs on both the normal and the error path, so a logged error still suppresses the key.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub cmbImportAY_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmbImportAY.MouseWheel
        Try
            ' The combo itself is passed with the event data so one shared routine can handle
            ' wheel scrolling for every combo.
            cmb_mousewheel_event(cmbImportAY, sender, e)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "cmbImportAY_MouseWheel", False, True)
        End Try
    End Sub

    Private Sub cmbImportAY_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbImportAY.TextChanged
        On Error GoTo Err_Description
        Dim i As Integer
        If IsInitializing Then
            Exit Sub
        End If
        For i = 0 To cmbImportAY.Items.Count - 1 Step 1
            ' Unlike the email check, this comparison is exact and case-sensitive; any matching
            ' item leaves the text as typed or chosen.
            If cmbImportAY.Text = cmbImportAY.Items.Item(i) Then
                Exit Sub
            End If
        Next
        ' Non-matching text falls back to the first item, for example a stray value becomes
        ' Items(0). With an empty list this raises and the error is only logged.
        cmbImportAY.Text = cmbImportAY.Items.Item(0).ToString
        cmbImportAY.SelectedIndex = 0
        Exit Sub
Err_Description:
        msglog(Err.Description & "cmbImportAY_Change", False, True)
    End Sub

    Private Sub cmbImportAY_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles cmbImportAY.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        On Error GoTo Err_Description
        KeyAscii = 0
        GoTo EventExitSub
Err_Description:
        msglog(Err.Description & Space(10) & "cmbImportAY_KeyPress", False, True)
EventExitSub:
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub cmbXMLay_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmbXMLay.MouseWheel
        Try
            cmb_mousewheel_event(cmbXMLay, sender, e)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "cmbXMLay_MouseWheel", False, True)
        End Try
    End Sub

    Private Sub cmbXMLay_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbXMLay.TextChanged
        On Error GoTo Err_Description
        Dim i As Integer
        If IsInitializing Then
            Exit Sub
        End If
        For i = 0 To cmbXMLay.Items.Count - 1 Step 1
            If cmbXMLay.Text = cmbXMLay.Items.Item(i) Then
                Exit Sub
            End If
        Next
        ' Same fallback as the import-year combo: unmatched text reverts to the first list item
        ' and selects index 0.
        cmbXMLay.Text = cmbXMLay.Items.Item(0).ToString
        cmbXMLay.SelectedIndex = 0
        Exit Sub
Err_Description:
        msglog(Err.Description & "cmbXMLay_Change", False, True)
    End Sub

    Private Sub cmbXMLay_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles cmbXMLay.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        On Error GoTo Err_Description
        KeyAscii = 0
        GoTo EventExitSub
Err_Description:
        msglog(Err.Description & Space(10) & "cmbXMLay_KeyPress", False, True)
EventExitSub:
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

End Class
