' Forwards clicks on frmfbt's annual menu items and mouse-wheel events on two combo boxes to
' shared routines on the form. Each handler wraps its single call in Try/Catch, so any exception
' is logged through msglog instead of reaching the caller.
Option Strict Off
Option Explicit On

Partial Class frmfbt
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Handles _mnutallymainimpannual_3 despite its name, and passes that item's Tag with an empty
    ''' second argument.
    ''' </summary>
    Private Sub mnutallyannualhelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _mnutallymainimpannual_3.Click
        Try
            mnutallyimpmain_Click_event(_mnutallymainimpannual_3.Tag, "")
        Catch ex As Exception
            ' Builds the log text from Err.Description, ten spaces, then the form name joined to
            ' the handler name.
            msglog(Err.Description & Space(10) & Me.Name & "mnutallyannualhelp_Click", False, True)
        End Try
    End Sub

    ''' <summary>
    ''' Passes the combo box itself as well as the sender to the shared wheel routine.
    ''' </summary>
    Private Sub cmbCriter_MouseWheel(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmbCriter.MouseWheel
        Try
            cmb_mousewheel_event(cmbCriter, sender, e)
        Catch ex As Exception
            ' Unlike the menu handlers, this log text omits the form name.
            msglog(Err.Description & Space(10) & "cmbCriter_MouseWheel", False, True)
        End Try
    End Sub

    Private Sub cmbreconcile_MouseWheel(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmbreconcile.MouseWheel
        Try
            cmb_mousewheel_event(cmbreconcile, sender, e)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "cmbreconcile_MouseWheel", False, True)
        End Try
    End Sub

    ''' <summary>
    ''' Differs from the 2B handler only in the second string passed, GETDATA2A_ANNUAL.
    ''' </summary>
    Private Sub mnu_gstr2A_data_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_gstr2A_data.Click
        Try
            mnuGSTRereturnArr_Click_Event("GSTR9", "GETDATA2A_ANNUAL", "", False)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & Me.Name & "mnu_gstr2A_data_Click", False, True)
        End Try
    End Sub

    Private Sub mnu_gstr2B_data_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_gstr2B_data.Click
        Try
            mnuGSTRereturnArr_Click_Event("GSTR9", "GETDATA2B_ANNUAL", "", False)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & Me.Name & "mnu_gstr2B_data_Click", False, True)
        End Try
    End Sub

End Class
