' Shows Toolbar4 on the given form and, when GST_Software is 1, hides and disables the IT, ITR,
' 3CD, TB, PL and BS buttons and shows annual return only in qualifying cases; otherwise it hides
' annual return.
Partial Module modFunction3

    ''' <summary>
    ''' frm is late-bound and must expose a Toolbar4 whose items carry the keys used below.
    ''' </summary>
    Public Sub Icon_Visible(ByVal frm)
        On Error GoTo ErrHandler

        If GST_Software = 1 Then
            frm.Toolbar4.Visible = True
            frm.Toolbar4.Items.Item(ModFilter.toolbar_index(frm.Toolbar4, "IT")).Visible = False
            frm.Toolbar4.Items.Item(ModFilter.toolbar_index(frm.Toolbar4, "ITR")).Visible = False
            frm.Toolbar4.Items.Item(ModFilter.toolbar_index(frm.Toolbar4, "3CD")).Visible = False
            frm.Toolbar4.Items.Item(ModFilter.toolbar_index(frm.Toolbar4, "TB")).Visible = False
            frm.Toolbar4.Items.Item(ModFilter.toolbar_index(frm.Toolbar4, "PL")).Visible = False
            frm.Toolbar4.Items.Item(ModFilter.toolbar_index(frm.Toolbar4, "BS")).Visible = False

            ' They are disabled as well, so showing them again elsewhere does not by itself make
            ' them usable.
            frm.Toolbar4.Items.Item(ModFilter.toolbar_index(frm.Toolbar4, "IT")).Enabled = False
            frm.Toolbar4.Items.Item(ModFilter.toolbar_index(frm.Toolbar4, "ITR")).Enabled = False
            frm.Toolbar4.Items.Item(ModFilter.toolbar_index(frm.Toolbar4, "3CD")).Enabled = False
            frm.Toolbar4.Items.Item(ModFilter.toolbar_index(frm.Toolbar4, "TB")).Enabled = False
            frm.Toolbar4.Items.Item(ModFilter.toolbar_index(frm.Toolbar4, "PL")).Enabled = False
            frm.Toolbar4.Items.Item(ModFilter.toolbar_index(frm.Toolbar4, "BS")).Enabled = False
            ' And binds tighter than Or: the button is hidden when CMP-08 is present and
            ' ay_First_part exceeds the configured year, or whenever Label1(28) reads TAX
            ' DEDUCTOR.
            If FormIn_FormsTextbox("CMP-08", False, "") = True And ay_First_part > Val(GetGlobalConstantValue("GSTR4Annual_HIGHEST_ENABLED_FY", "")) Or UCase(Trim(frmmain.Label1(28).Text)) = "TAX DEDUCTOR" Then

                frm.Toolbar4.Items.Item(ModFilter.toolbar_index(frm.Toolbar4, "ANNUALRETURN")).Visible = False
            Else
                frm.Toolbar4.Items.Item(ModFilter.toolbar_index(frm.Toolbar4, "ANNUALRETURN")).Visible = True
            End If
        Else
            frm.Toolbar4.Visible = True
            frm.Toolbar4.Items.Item(ModFilter.toolbar_index(frm.Toolbar4, "ANNUALRETURN")).Visible = False


        End If
        Exit Sub
ErrHandler:
        ' Any failure above skips the remaining updates and is logged with this routine's name.
        msglog(Err.Description & Space(TokenStatistics) & "Icon_Visible", False, True)
    End Sub
End Module
