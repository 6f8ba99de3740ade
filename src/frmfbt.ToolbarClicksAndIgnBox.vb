' Handles clicks on the form's two toolbars and the key and leave events of the txtIgn box.
' Toolbar1 buttons are routed by their Tag text to save, export, print, navigation, undo/redo and
' import actions. Its Tally import branch sets which import menu entries are visible and what they
' say, shows that menu, and passes the chosen entry to mnutallyimpmain_Click_event. Toolbar2
' buttons are routed by position and mostly open popup menus under the toolbar, taken from this
' form, frmmain or MDIItax depending on GST_Software. Both toolbar handlers stop early when a
' child window is open or the grid fails validation, mark the clicked button while working, and
' restore it only if the form is still loaded afterwards; each handler in the file logs errors
' through msglog under its own name.
Partial Friend Class frmfbt
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' The clicked item arrives as eventSender, and its Tag, trimmed and upper-cased, picks the
    ''' action. A Tag must therefore match a Case label apart from letter case and surrounding
    ''' spaces, or the click only disables and re-enables the button.
    ''' </summary>
    Private Sub Toolbar1_ButtonClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Toolbar1_Button13.Click, _Toolbar1_Button11.Click, _Toolbar1_Button12.Click, _Toolbar1_Button10.Click, _Toolbar1_Button9.Click, _Toolbar1_Button8.Click, _Toolbar1_Button7.Click, _Toolbar1_Button6.Click, _Toolbar1_Button5.Click, _Toolbar1_Button4.Click, _Toolbar1_Button3.Click, _Toolbar1_Button2.Click, _Toolbar1_Button1.Click
        Dim tbbuttons As System.Windows.Forms.ToolStripItem = eventSender
        On Error GoTo ErrHandler
        Dim msgstring As String
        ' These checks come before any button is disabled, so a rejected click leaves the toolbar
        ' unchanged.
        If inchildwindow = True Then Exit Sub
        If sinputvalidations(msfg1) = False Then Exit Sub
        ' In GST mode the error view flag is reset and frmmain's close routine runs before the
        ' chosen action.
        If GST_Software = 1 Then
            xml_err_view = 0
            frmmain.cmdclose_Click_Event(False)
        End If
        makeinvisible()
        ' The clicked button is disabled for the duration of the action to block repeat clicks;
        ' CALLMANAGER stays enabled throughout.
        If UCase(Trim(tbbuttons.Tag)) <> "CALLMANAGER" Then Toolbar1.Items(tbbuttons.Owner.Items.IndexOf(tbbuttons)).Enabled = False
        Select Case UCase(Trim(tbbuttons.Tag))
            Case "SAVE"
                Call mnusave_Click(mnusave, New System.EventArgs)
            Case "EXPORT"
                ' Outside "92E" this goes straight to Excel export; for "92E" a popup is shown
                ' only when ay_First_part is 2020 or later, so earlier years do nothing.
                If special_sw_name <> "92E" Then
                    Call mnuexportexcel_Click(mnuexportexcel, New System.EventArgs)
                Else
                    If ay_First_part >= 2020 Then
                        SetExcelVisibilityForUploadedSW(False)
                        ' Popups on this toolbar open 24 pixels below its bottom edge, shifted
                        ' right by setleftpos for the button's position.
                        Call ShowPopupMenu(Toolbar1.Left + setleftpos(Toolbar1, 3), Toolbar1.Top + Toolbar1.Height + 24, Me, Me.mnuSwXlImport, False)
                    End If
                End If
            Case "PRINT"
                ' Printing happens only outside GST mode and not for "92E".
                If GST_Software <> 1 Then
                    If special_sw_name <> "92E" Then
                        Call mnuprint_Click(mnuprint, New System.EventArgs)
                    End If
                End If
            Case "HOME"
                Call Picexit_Click(Picexit, New System.EventArgs)
                ' After leaving through Picexit_Click, frmmain switches mode only when the form
                ' was hidden and full mode is on.
                If FormHide = True Then
                    If fullmode = True Then
                        Call frmmain.modechange()
                    End If
                End If
            Case "PAPER"
                If GST_Software = 1 Then
                    Call PAPER_RTN_Icon_Mnus(False)
                Else
                    Call formGenCommon(0)
                End If
            Case "UNDO"
                Call FrmFbtUndoEvent(msfg1)
            Case "REDO"
                Call FrmFbtRedoEvent(msfg1)
            Case "CALLMANAGER"
                Call frmmain.mnuWelrezoService_clickEvent(True)
            Case "ERETURN"
                If GST_Software = 1 Then
                    Call GSTR_mnuVISIBLITY(False) 'V4.3.7
                    Call set_menusfor_quaterlypaymnt(Me)
                    Call E_RTN_Icon_Mnus(False)
                Else
                    Call formGenCommon(1)
                End If
            Case "NEW"
                If GST_Software = 1 Then
                    ' When this form is current, it first tries to exit. If CurActiveForm is still
                    ' FRMFBT afterwards, the exit did not happen, so the button is re-enabled here
                    ' before returning, because Exit Sub skips the re-enable at the end. Outside
                    ' GST mode NEW and OPEN do nothing.
                    If UCase(Trim(CurActiveForm)) = "FRMFBT" Then
                        Call Picexit_Click(Picexit, New System.EventArgs)
                        If UCase(Trim(CurActiveForm)) = "FRMFBT" Then
                            Toolbar1.Items(tbbuttons.Owner.Items.IndexOf(tbbuttons)).Enabled = True
                            Exit Sub
                        End If
                    End If
                    Call frmmain.newselect(False, False)
                End If
            Case "OPEN"
                If GST_Software = 1 Then
                    If UCase(Trim(CurActiveForm)) = "FRMFBT" Then
                        Call Picexit_Click(Picexit, New System.EventArgs)
                        If UCase(Trim(CurActiveForm)) = "FRMFBT" Then
                            Toolbar1.Items(tbbuttons.Owner.Items.IndexOf(tbbuttons)).Enabled = True
                            Exit Sub
                        End If
                    End If
                    frmmain.mnuopengrid_Click()
                End If
            Case "HELPFAQ"
                If GST_Software = 1 Then
                    Call frmmain.mnuHelpArray_Click_event("HELPTOPIC")
                End If
            Case "TALLYIMPORT"
                Dim gstr2bImport As Boolean = False
                ' GSTANNUAL from 2022 on gets its own annual import popup; every other case builds
                ' and shows mnutallyimpmain below.
                If special_sw_name = "GSTANNUAL" And ay_First_part >= 2022 Then gstr2bImport = True
                If gstr2bImport = True Then
                    Call ShowPopupMenu(Toolbar1.Left + setleftpos(Toolbar1, toolbar_index(Toolbar1, "TALLYIMPORT")), Toolbar1.Top + Toolbar1.Height + 24, Me, Me.mnutallyimpmainannual, False)
                Else
                    ' The purchase entry is made visible first and then hidden for years before
                    ' 2020 or exactly 2024. For example 2023 shows it, while 2019 and 2024 hide
                    ' it.
                    mnutallymainimp(menu_index(mnutallymainimp, "TALLY_GSTR2_PURCHASE")).Visible = True
                    If ay_First_part < 2020 Or ay_First_part = 2024 Then
                        mnutallymainimp(menu_index(mnutallymainimp, "TALLY_GSTR2_PURCHASE")).Visible = False
                    End If
                    ' The purchase caption depends on cell (7, 19) of frmmain's grid and on the
                    ' month that the GetGSTCurMonth formula returns.
                    If UCase(Trim(frmmain.msfg1.TextMatrix(7, 19))) = "REGULAR SUPPLIER" Then
                        Dim GSTR_Month As String
                        GSTR_Month = (UCase(Trim(get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GetGSTCurMonth")))))
                        ' And binds tighter than Or, so this reads: not GSTANNUAL and (year 2022
                        ' or later, or year 2021 with January to March). For example 2021 with
                        ' FEBRUARY gives the 2B caption and 2021 with DECEMBER gives 2A.
                        If special_sw_name <> "GSTANNUAL" And (ay_First_part >= 2022 Or ay_First_part = 2021 And (GSTR_Month = "JANUARY" Or GSTR_Month = "FEBRUARY" Or GSTR_Month = "MARCH")) Then  'V4.3.7
                            mnutallymainimp(menu_index(mnutallymainimp, "TALLY_GSTR2_PURCHASE")).Text = "GSTR-2B (Purchases)"
                            If ay_First_part >= 2020 Then
                                ' The inner year test always holds on this path. The 2B entry is
                                ' still hidden when the GSTR2B_tallymenuhide formula evaluates to
                                ' YES.
                                If UCase(Trim(get_result_from_formula(msfg1, GetGlobalConstantValue("GSTR2B_tallymenuhide")))) = "YES" Then
                                    mnutallymainimp(menu_index(mnutallymainimp, "TALLY_GSTR2_PURCHASE")).Visible = False
                                End If
                            End If
                        Else
                            'V4.3.7
                            mnutallymainimp(menu_index(mnutallymainimp, "TALLY_GSTR2_PURCHASE")).Text = "GSTR-2A (Purchases)"
                        End If
                    Else
                        mnutallymainimp(menu_index(mnutallymainimp, "TALLY_GSTR2_PURCHASE")).Text = "GSTR-2A (Purchases)"
                    End If
                    ' Tag is cleared before the popup and read after ShowPopupMenu returns, so
                    ' only a Tag set while the menu was open is dispatched.
                    mnutallyimpmain.Tag = ""
                    mnutallymainimp(menu_index(mnutallymainimp, "TALLY_GSTR_SALES")).Visible = True
                    ' For GSTANNUAL from 2020 on, the sales entry is hidden.
                    If special_sw_name = "GSTANNUAL" Then
                        If ay_First_part >= 2020 Then
                            mnutallymainimp(menu_index(mnutallymainimp, "TALLY_GSTR_SALES")).Visible = False
                        End If
                    End If
                    Call ShowPopupMenu(Toolbar1.Left + setleftpos(Toolbar1, toolbar_index(Toolbar1, "TALLYIMPORT")), Toolbar1.Top + Toolbar1.Height + 24, Me, Me.mnutallyimpmain, False)
                    If mnutallyimpmain.Tag <> "" Then
                        Call mnutallyimpmain_Click_event(UCase(mnutallyimpmain.Tag))
                        ' The chosen import may close this form, so Tag is cleared again only if
                        ' the form is still loaded.
                        If IsFormLoaded("frmfbt") = True Then mnutallyimpmain.Tag = ""
                    End If
                End If
        End Select
        ' Actions such as HOME can unload the form, so re-enabling needs the form to be loaded
        ' with strFormTag and Toolbar1 not disposed. UNDO and REDO are left out of this step.
        If IsFormLoaded("frmfbt", strFormTag) = True Then
            If UCase(Trim(tbbuttons.Tag)) <> "UNDO" And UCase(Trim(tbbuttons.Tag)) <> "REDO" Then
                If Not Toolbar1.IsDisposed Then Toolbar1.Items(tbbuttons.Owner.Items.IndexOf(tbbuttons)).Enabled = True
            End If
        End If
        Exit Sub
ErrHandler:
        msgstring = Err.Description & Space(10) & "Toolbar1_ButtonClick"
        Call msglog(msgstring, False)
    End Sub
    ''' <summary>
    ''' strtag selects the import step, and FormName tells GSTR2B apart from other purchase sources.
    ''' Unknown tags fall through the Select and do nothing.
    ''' </summary>
    Private Sub mnutallyimpmain_Click_event(ByRef strtag As String, Optional ByVal FormName As String = "")
        On Error GoTo ErrHandler
        Dim gstr1rate As Integer
        Select Case UCase(strtag)
            Case "EXTRACT_TALLY"
                ' When blockTallyDataImport returns True, the import stops before any state
                ' changes.
                If blockTallyDataImport() = True Then Exit Sub
                ' Both wizard-style cases follow the same order: simulate a click on Toolbar3's
                ' first item, set impcon, show frmblankforms modally, dispose it if it is no
                ' longer loaded, then advance with frmmain.picNext_Click.
                Call Toolbar3_ButtonClick(Toolbar3.Items(0), New System.EventArgs)
                impcon = 44
                frmblankforms.ShowDialog() 'V4.1.5
                If IsFormLoaded("frmblankforms") = False Then Disposeforms(frmblankforms)
                Call frmmain.picNext_Click(Nothing, New System.EventArgs) 'V4.1.6_9
            Case "TALLYIMP_HELP"
                Call Show_help(Me, , , , GetGlobalConstantValue("TallytoGST_Help"))
            Case "IMPORT_TO_SOFTWARE" '2021-05-03
                'V4.2.1
                If blockTallyDataImport() = True Then Exit Sub
                ' The grid row moves and the OVERWRITE import entry runs only when GETRowNum_Group
                ' returns a row other than -1; IsTallyImport is reset to 0 afterwards.
                gstr1rate = -1
                gstr1rate = GETRowNum_Group("GSTR1") 'V4.1.9
                If gstr1rate <> -1 Then
                    msfg1.Row = gstr1rate
                    Call mnuGSTimport_Click(mnuGSTimport(menu_index(mnuGSTimport, "OVERWRITE")), New System.EventArgs)
                    IsTallyImport = 0 'V4.3.6
                End If
            Case "PURCHASESIMP_STEP1"
                ' impcon becomes 51 for GSTANNUAL with GSTR2B, 48 for GSTANNUAL otherwise, and 45
                ' for every other software.
                If special_sw_name = "GSTANNUAL" Then 'V3.7
                    If FormName = "GSTR2B" Then
                        impcon = 51
                    Else
                        impcon = 48
                    End If
                Else
                    impcon = 45
                End If
                Call Toolbar3_ButtonClick(Toolbar3.Items(0), New System.EventArgs)
                frmblankforms.ShowDialog() 'V4.1.5
                If IsFormLoaded("frmblankforms") = False Then Disposeforms(frmblankforms)
                Call frmmain.picNext_Click(Nothing, New System.EventArgs) 'V4.1.6_9
            Case "PURCHASESIMPEXCEL"
                gstr1rate = -1
                ' The FormName check ignores case and spaces. " gstr2b " looks up group GSTR2B,
                ' and any other value looks up GSTR2.
                If UCase(Trim(FormName)) = "GSTR2B" Then
                    gstr1rate = GETRowNum_Group(UCase(Trim(FormName))) 'V4.1.9
                Else
                    gstr1rate = GETRowNum_Group("GSTR2") 'V4.1.9
                End If
                If gstr1rate <> -1 Then
                    msfg1.Row = gstr1rate
                    Call mnuGSTimport_Click(mnuGSTimport(menu_index(mnuGSTimport, "OVERWRITE")), New System.EventArgs)
                    IsTallyImport = 0 'V4.3.6
                End If
        End Select
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "mnutallyimpmain_Click_event", False)
    End Sub
    ''' <summary>
    ''' Buttons are routed by their index in the owner's item list, so reordering Toolbar2 changes
    ''' what each button does. The button shows as checked while its popup is open and is unchecked
    ''' at the end if the form is still loaded.
    ''' </summary>
    Private Sub Toolbar2_ButtonClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Toolbar2_Button7.Click, _Toolbar2_Button6.Click, _Toolbar2_Button5.Click, _Toolbar2_Button4.Click, _Toolbar2_Button3.Click, _Toolbar2_Button2.Click, _Toolbar2_Button1.Click
        Dim tbbuttons As System.Windows.Forms.ToolStripItem = eventSender
        On Error GoTo ErrHandler
        If inchildwindow = True Then Exit Sub
        If sinputvalidations(msfg1) = False Then Exit Sub
        Call makeinvisible()
        CType(Toolbar2.Items(tbbuttons.Owner.Items.IndexOf(tbbuttons)), System.Windows.Forms.ToolStripButton).Checked = True
        If GST_Software = 1 Then
            xml_err_view = 0
            frmmain.cmdclose_Click_Event(False)
        End If
        Select Case tbbuttons.Owner.Items.IndexOf(tbbuttons)
            Case 0
                If GST_Software = 1 Then
                    ' The first popup opens at the toolbar's left edge; in GST mode the File menu
                    ' comes from frmmain instead of this form.
                    ShowPopupMenu(Toolbar2.Left, Toolbar2.Top + Toolbar2.Height + 24, frmmain, frmmain.mnufile, False)
                Else
                    ShowPopupMenu(Toolbar2.Left, Toolbar2.Top + Toolbar2.Height + 24, Me, Me.mnufile, False)
                End If
            Case 1
                If GST_Software = 1 Then
                    MDIItax.mnuview.Tag = "" 'V351
                    ' Popup positions assume every button is as wide as the first. For example,
                    ' index 3 is placed at Left + 3 × width; outside GST mode the forms popup
                    ' is placed after the visible buttons before it.
                    ShowPopupMenu(Toolbar2.Left + (1 * Toolbar2.Items(0).Width), Toolbar2.Top + Toolbar2.Height + 24, MDIItax, MDIItax.mnuview, False)
                    'V4.4.5
                    If MDIItax.mnuview.Tag <> "" Then
                        Call frmmain.mnusubviews_Click_event(MDIItax.mnuview.Tag)
                        MDIItax.mnuview.Tag = ""
                    End If
                Else
                    ShowPopupMenu(Toolbar2.Left + (1 * Toolbar2.Items(0).Width), Toolbar2.Top + Toolbar2.Height + 24, Me, Me.mnuview, False)
                End If
            Case 2
                If GST_Software = 1 Then
                    ShowPopupMenu(Toolbar2.Left + (2 * Toolbar2.Items(0).Width), Toolbar2.Top + Toolbar2.Height + 24, MDIItax, MDIItax.mnutools, False)
                Else
                    ShowPopupMenu(Toolbar2.Left + (2 * Toolbar2.Items(0).Width), Toolbar2.Top + Toolbar2.Height + 24, Me, Me.mnutools, False)
                End If
            Case 3
                If GST_Software = 1 Then
                    Call GSTR_mnuVISIBLITY(False) 'V4.3.7
                    Call set_menusfor_quaterlypaymnt(Me)
                    ShowPopupMenu(Toolbar2.Left + (3 * Toolbar2.Items(0).Width), Toolbar2.Top + Toolbar2.Height + 24, frmmain, frmmain.mnuforms, False)
                Else
                    ShowPopupMenu(Toolbar2.Left + setleftpos(Toolbar2, 3), Toolbar2.Top + Toolbar2.Height + 24, Me, mnuforms, False)
                End If
            Case 4
                ' Online and Help always use MDIItax's menus, whatever GST_Software is.
                ShowPopupMenu(Toolbar2.Left + (4 * Toolbar2.Items(0).Width), Toolbar2.Top + Toolbar2.Height + 24, MDIItax, MDIItax.mnuonline, False)
            Case 5
                ShowPopupMenu(Toolbar2.Left + (5 * Toolbar2.Items(0).Width), Toolbar2.Top + Toolbar2.Height + 24, MDIItax, MDIItax.mnuhelp, False)
            Case 6 'V3.9
                ' The last button opens a web address through CheckAndShellExecute instead of
                ' showing a menu.
                Call CheckAndShellExecute(MDIItax, "open", "https://vendor.example/redirect/") 'V4.2.4-H 'V4.3.8
        End Select
        If IsFormLoaded("frmfbt", strFormTag) = True Then
            If Toolbar2.IsDisposed = False Then CType(Toolbar2.Items(tbbuttons.Owner.Items.IndexOf(tbbuttons)), System.Windows.Forms.ToolStripButton).Checked = False
        End If
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "Toolbar2_ButtonClick", False)
    End Sub
    Private Sub txtIgn_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtIgn.KeyPress
        ' Enter (13) moves focus to msfg_fbt; every other key goes through
        ' special_keypress_validations with the "N99" rule.
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        On Error GoTo ErrHandler
        If KeyAscii = System.Windows.Forms.Keys.Return Then
            msfg_fbt.Focus()
        Else
            Call special_keypress_validations(txtIgn, KeyAscii, "N99", msfg_fbt)
        End If
        GoTo EventExitSub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "txtIgn_KeyPress", False)
EventExitSub:
        ' This also runs after an error, because the error handler falls through to EventExitSub.
        ' The possibly changed code is written back, and 0 suppresses the keystroke.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub txtIgn_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtIgn.Leave
        On Error GoTo ErrHandler
        ' The IGN tax difference is checked each time focus leaves the box, whether by Enter or
        ' otherwise.
        Call validate_IGNTAXDiff()
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "txtIgn_LostFocus", False)
    End Sub
End Class
