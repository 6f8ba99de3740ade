' Decides which annual GST return menu entries and toolbar buttons are shown, based on a caption
' read from the main grid through a configured formula and on the assessment year. GSTR9_visible
' first calls GSTR_All_False to hide the GST form menu items and toolbar buttons. It then turns
' back on only the entries that match the caption, and reports through its ByRef flags when the
' year lies past the configured highest enabled year. Both routines log any runtime error under
' their own name instead of raising it, so the first failing lookup skips every later step.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Module modFunction3

    Public Sub GSTR9_visible(Optional ByRef avoid_gstr9 As Boolean = False, Optional ByRef open_prvfile As Boolean = False, Optional ByVal frm As Object = Nothing)
        On Error GoTo errHandler
        ' Highest financial year for which the annual return is enabled, read from a global
        ' constant and trimmed before Val converts it to a number below.
        Dim gstr9_enabled_fy_sw As String = Trim(GetGlobalConstantValue("GSTR9_HIGHEST_ENABLED_FY_SW", ""))

        ' The reset must come first because the code below only turns items on, and without it
        ' entries left over from an earlier call would stay visible.
        Call GSTR_All_False(frm)
        If get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GC_GSTR9_9A_CAPTION", "")) = "GSTR-9/9C" Then
            ' With a switch value of 2023, a year of 2023 or earlier shows the menu, 2024 sets
            ' open_prvfile, and 2025 or later sets avoid_gstr9. The same test appears in the
            ' GSTR-9A branch.
            If ay_First_part <= Val(gstr9_enabled_fy_sw) Then
                frmmain.mnusubGstForms.Item(menu_index(frmmain.mnusubGstForms, "GSTR9")).Visible = True
                frmmain.mnusubGstForms.Item(menu_index(frmmain.mnusubGstForms, "GSTR9")).Text = "GSTR-9"
                frmmain.mnusubGstForms.Item(menu_index(frmmain.mnusubGstForms, "GSTR9")).Enabled = True
                ' The buttons on frm's Toolbar1 are shown only while frmfbt is loaded and the
                ' matching GSTR9 submenu entry is Available. In that case the caller must pass
                ' that form, since frm is accessed late-bound.
                If IsFormLoaded("frmfbt", "") Then
                    If frmmain.mnusubGSTR9.Item(menu_index(frmmain.mnusubGSTR9, "PAPR_RTRN_FULL")).Available Then
                        frm.Toolbar1.Items.Item(toolbar_index(frm.Toolbar1, "PAPER")).Visible = True
                    End If
                    If frmmain.mnusubGSTR9.Item(menu_index(frmmain.mnusubGSTR9, "SAVE")).Available Then
                        frm.Toolbar1.Items.Item(toolbar_index(frm.Toolbar1, "ERETURN")).Visible = True
                    End If
                End If
            ElseIf ay_First_part - 1 = Val(gstr9_enabled_fy_sw) Then
                ' This flag and avoid_gstr9 are only ever set to True here and never cleared, so
                ' callers should pass them in as False.
                open_prvfile = True
            Else
                avoid_gstr9 = True
            End If
        ElseIf get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GC_GSTR9_9A_CAPTION", "")) = "GSTR-9A" Then
            If ay_First_part <= Val(gstr9_enabled_fy_sw) Then
                frmmain.mnusubGstForms.Item(menu_index(frmmain.mnusubGstForms, "GSTR9")).Visible = True
                frmmain.mnusubGstForms.Item(menu_index(frmmain.mnusubGstForms, "GSTR9")).Enabled = True
                frmmain.mnusubGstForms.Item(menu_index(frmmain.mnusubGstForms, "GSTR9")).Text = "GSTR-9A"
                ' GSTR_All_False never touches GSTR9C, so this branch and the GSTR-4 branch hide
                ' it explicitly, while the GSTR-9/9C branch leaves it as it was.
                frmmain.mnusubGstForms.Item(menu_index(frmmain.mnusubGstForms, "GSTR9C")).Visible = False
                If IsFormLoaded("frmfbt", "") Then
                    If frmmain.mnusubGSTR9.Item(menu_index(frmmain.mnusubGSTR9, "PAPR_RTRN_FULL")).Available Then
                        frm.Toolbar1.Items.Item(toolbar_index(frm.Toolbar1, "PAPER")).Visible = True
                    End If
                    If frmmain.mnusubGSTR9.Item(menu_index(frmmain.mnusubGSTR9, "SAVE")).Available Then
                        frm.Toolbar1.Items.Item(toolbar_index(frm.Toolbar1, "ERETURN")).Visible = True
                    End If
                End If
            ElseIf ay_First_part - 1 = Val(gstr9_enabled_fy_sw) Then
                open_prvfile = True
            Else
                avoid_gstr9 = True
            End If
        ElseIf UCase(get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GC_GSTR9_9A_CAPTION", ""))) = "GSTR-4" Then
            frmmain.mnusubGstForms.Item(menu_index(frmmain.mnusubGstForms, "GSTR4ANNUAL")).Visible = True
            frmmain.mnusubGstForms.Item(menu_index(frmmain.mnusubGstForms, "GSTR9C")).Visible = False

            If IsFormLoaded("frmfbt", "") Then
                If frmmain.mnusubGSTR4Annual_Arr.Item(menu_index(frmmain.mnusubGSTR4Annual_Arr, "PAPR_RTRN_FULL")).Available Then
                    frm.Toolbar1.Items.Item(toolbar_index(frm.Toolbar1, "PAPER")).Visible = True
                End If
                If frmmain.mnusubGSTR4Annual_Arr.Item(menu_index(frmmain.mnusubGSTR4Annual_Arr, "SAVE")).Available Then
                    frm.Toolbar1.Items.Item(toolbar_index(frm.Toolbar1, "ERETURN")).Visible = True
                End If
            End If
        End If
        ' From 2022 onward, ITC_FILEONLINE reappears when the grid cell at row 7, column 19
        ' matches one of three supplier categories, ignoring case and surrounding spaces.
        ' Otherwise it stays hidden from the reset.
        If ay_First_part >= 2022 Then

            If UCase(Trim(frmmain.msfg1.get_TextMatrix(7, 19))) = "REGULAR SUPPLIER" Or _
                UCase(Trim(frmmain.msfg1.get_TextMatrix(7, 19))) = "COMPOSITION SUPPLIER" Or UCase(Trim(frmmain.msfg1.get_TextMatrix(7, 19))) = "SUPPLIER TAXABLE AT 6%" Then
                frmmain.mnusubGstForms.Item(menu_index(frmmain.mnusubGstForms, "ITC_FILEONLINE")).Visible = True
            End If

        End If


        ' Runs whatever the caption was, so item 26 of the GSTR9 submenu is visible and enabled
        ' exactly when the year is 2022 or later.
        If ay_First_part >= 2022 Then
            frmmain._mnusubGSTR9_26.Visible = True
            frmmain._mnusubGSTR9_26.Enabled = True
        Else
            frmmain._mnusubGSTR9_26.Visible = False
            frmmain._mnusubGSTR9_26.Enabled = False
        End If

        Exit Sub
errHandler:
        ' The error is logged with the routine name appended rather than raised again, so the
        ' caller receives the flags as set up to the point of failure.
        msglog(Err.Description & Space(TokenStatistics) & "GSTR9_visible", False, True)
    End Sub

    ''' <summary>
    ''' Hides each listed GST form menu item, the online-menu entries on MDIItax, and the e-return
    ''' and paper-return toolbar buttons, leaving callers to re-show what applies.
    ''' </summary>
    Sub GSTR_All_False(Optional ByVal frm As Object = Nothing)
        On Error GoTo errHandler
        frmmain.mnusubGstForms.Item(menu_index(frmmain.mnusubGstForms, "GSTR1_ERET_WEB")).Visible = False
        frmmain.mnusubGstForms.Item(menu_index(frmmain.mnusubGstForms, "GSTR2_ERET_WEB")).Visible = False
        frmmain.mnusubGstForms.Item(menu_index(frmmain.mnusubGstForms, "GSTR3B_PREPAREONLINE")).Visible = False
        frmmain.mnusubGstForms.Item(menu_index(frmmain.mnusubGstForms, "TDS_TCS_CREDITFILE")).Visible = False
        frmmain.mnusubGstForms.Item(menu_index(frmmain.mnusubGstForms, "ITC_FILEONLINE")).Visible = False
        frmmain._mnusubGstForms_21.Visible = False
        frmmain.mnusubGstForms.Item(menu_index(frmmain.mnusubGstForms, "GSTR1A_ERET_WEB")).Visible = False
        frmmain.mnusubGstForms.Item(menu_index(frmmain.mnusubGstForms, "GSTR9")).Visible = False

        frmmain.mnusubGstForms.Item(menu_index(frmmain.mnusubGstForms, "GSTR4ANNUAL")).Visible = False
        frmmain.mnusubGstForms.Item(menu_index(frmmain.mnusubGstForms, "GSTR3_ERET_WEB")).Visible = False


        frmmain.mnusubGstForms.Item(menu_index(frmmain.mnusubGstForms, "GSTR4_ERET_WEB")).Visible = False
        frmmain.mnusubGstForms.Item(menu_index(frmmain.mnusubGstForms, "GSTR5_ERET_WEB")).Visible = False
        frmmain.mnusubGstForms.Item(menu_index(frmmain.mnusubGstForms, "GSTR6_ERET_WEB")).Visible = False
        frmmain.mnusubGstForms.Item(menu_index(frmmain.mnusubGstForms, "GSTR7_ERET_WEB")).Visible = False
        MDIItax.mnuOnlineArray.Item(menu_index(MDIItax.mnuOnlineArray, "GSTR_CREDIT_STATEMENT")).Visible = False


        frmmain.mnusubGstForms.Item(menu_index(frmmain.mnusubGstForms, "OPT_QUARTER")).Visible = False
        frmmain.mnusubGstForms.Item(menu_index(frmmain.mnusubGstForms, "DOWNLOAD_GSTR2B_EXCEL")).Visible = False
        frmmain.mnuGSTR2ereturnArr.Item(menu_index(frmmain.mnuGSTR2ereturnArr, "DOWNLOAD_GSTR2B_QRTR_EXCEL")).Visible = False
        frmmain.mnuGSTR2ereturnArr.Item(menu_index(frmmain.mnuGSTR2ereturnArr, "2BQRTR_GETDATAGSTN")).Visible = False
        MDIItax.mnuOnlineArray.Item(menu_index(MDIItax.mnuOnlineArray, "APPLICATION_REFUND")).Visible = False
        ' Builds the keys GSTRCMP1_ERET_WEB through GSTRCMP4_ERET_WEB.
        For i As Integer = 1 To 4
            frmmain.mnusubGstForms.Item(menu_index(frmmain.mnusubGstForms, "GSTRCMP" & i & "_ERET_WEB")).Visible = False
        Next i
        frmmain._mnusubGstForms_21.Visible = False
        frmmain.mnusubGstForms.Item(menu_index(frmmain.mnusubGstForms, "GSTR1E_ERET_WEB")).Visible = False
        ' These buttons sit on the main form's first toolbar, separate from the buttons on frm
        ' handled below.
        frmmain.Toolbar(1).Items(toolbar_index(frmmain.Toolbar(1), "ERETURN")).Visible = False
        frmmain.Toolbar(1).Items(toolbar_index(frmmain.Toolbar(1), "PAPERRETURN")).Visible = False
        ' frm's toolbar is touched only while frmfbt is loaded, so frm may be Nothing when that
        ' form is closed.
        If IsFormLoaded("frmfbt", "") Then
            frm.Toolbar1.Items.Item(toolbar_index(frm.Toolbar1, "PAPER")).Visible = False
            frm.Toolbar1.Items.Item(toolbar_index(frm.Toolbar1, "ERETURN")).Visible = False
        End If
        Exit Sub
errHandler:
        msglog(Err.Description & Space(TokenStatistics) & "GSTR_All_False", False, True)
    End Sub
End Module
