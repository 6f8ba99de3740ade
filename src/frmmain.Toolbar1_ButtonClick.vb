' Runs the action for a clicked main-window toolbar button, chosen by the button's Tag text. Each
' action calls an existing menu handler, popup or helper. The button is disabled while the action
' runs and is enabled again on the way out. The e-return and paper-return paths store state in the
' shared flags Toolbar_options and Showagain. If a popup sets Showagain to 1, the routine calls
' itself again to reopen the popup. Any runtime error is logged by the handler at the end, which
' also re-enables the button.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility

Partial Friend Class frmmain
    Inherits System.Windows.Forms.Form

    '------------------------------------< ADD MENU SELECTION IN MAIN CASE STATEMENT >------------------------------------------

    Public Sub Toolbar1_ButtonClick(ByVal Button As System.Windows.Forms.ToolStripButton, Optional ByRef SetXYForPopup As Boolean = False, Optional ByRef NotThismenu As Boolean = False)
        ' Errors jump to ErrHandler, which logs the failure and re-enables the button so it cannot
        ' stay greyed out.
        On Error GoTo ErrHandler
        Dim Selectedstr As String
        Dim returnvar As String
        Dim strtoolbutname As String
        ' If this pre-check fails, the routine leaves before the button is disabled, so nothing
        ' needs restoring.
        If ProcessBeforeToolBarClick(1) = False Then Exit Sub


        ' The button's position is found in its owner strip but the item is taken from
        ' Toolbar.Item(1), so the button is expected to belong to that strip. Callers pass
        ' NotThismenu = True to leave the button enabled.
        If Not NotThismenu Then Toolbar.Item(1).Items(Button.Owner.Items.IndexOf(Button)).Enabled = False

        ' The Tag is trimmed and upper-cased before matching, so a Tag of " save " selects the
        ' SAVE case.
        strtoolbutname = UCase(Trim(CStr(Button.Tag)))

        Select Case strtoolbutname

            Case "NEW"
                mnunew_Click(mnunew, New System.EventArgs())
            Case "OPEN"
                ' A marker is added to proc_stack before the open handler runs.
                proc_stack = proc_stack & ">n1"
                mnuopengrid_Click()
                If PrevYear_PermInfo_Loaded = 1 Then 'READ PERMANENT INFO FROM LAST YEAR IF PAN MATCED AND CURRENT YEAR PERMANENT INFO IS NOT AVAILABLE IN CASE OF "NEW" FILE
                    mnusubviews_Click_event("PERMANENT INFO")
                End If
            Case "SAVE"
                mnusave_Click()
            Case "PRINTPREV"
                mnuprint_Click(mnuprint, New System.EventArgs())
            Case "HOME"
                ' When fullmode is False, only message 518 is shown and no navigation happens.
                If fullmode = False Then
                    MsgWelrezo("518")
                Else
                    Call picNext_Click(picNext(0), New System.EventArgs())
                End If
            Case "EXCELEXPORT"
                ' In the GST_Software = 1 mode, export goes through frmfbt. If that form is not
                ' active, navigation is tried once. If it is still not active, the button is
                ' re-enabled and the routine exits.
                If GST_Software = 1 Then
                    If CurActiveForm <> "FRMFBT" Then
                        Call picNext_Click(1, New System.EventArgs())
                        If CurActiveForm <> "FRMFBT" Then
                            Toolbar.Item(1).Items(Button.Owner.Items.IndexOf(Button)).Enabled = True
                            Exit Sub
                        End If
                    End If

                    frmfbt.mnuexportexcel_Click(Nothing, New System.EventArgs())

                Else
                    mnuexporttoexcel_Click(mnuexporttoexcel, New System.EventArgs())
                End If

            Case "LOCK"
                mnulock_Click()
            Case "PYIMPORT"
                proc_stack = proc_stack & ">n2"
                mnuyrchange_Click()
            Case "ERETURN"

                If GST_Software = 1 Then
                    E_RTN_Icon_Mnus(False)

                Else
                    ' Every early Exit Sub skips the shared re-enable at the bottom, so each exit
                    ' re-enables the button itself.
                    If e_return_block(True) = True Then
                        MsgWelrezo("3060")
                        Toolbar.Item(1).Items(Button.Owner.Items.IndexOf(Button)).Enabled = True
                        Exit Sub
                    End If

                    If CheckReadOnlyFile() = True Then
                        Toolbar.Item(1).Items(Button.Owner.Items.IndexOf(Button)).Enabled = True
                        Exit Sub
                    End If
                    ' "FORM" is removed without regard to case and the result is trimmed; for
                    ' example, "Form 3" becomes "3".
                    returnvar = Trim(Replace(itr_alreadyentered, "FORM", "", 1, , CompareMethod.Text))
                    Selectedstr = itr_form_validation_new("", "", "")
                    ' When DirectOrPopup returns False, the popup menu is built and shown here
                    ' instead of going straight to an action.
                    If DirectOrPopup(2, returnvar, Selectedstr, False) = False Then
                        '"Now change the name of the menu if it has been cpatured
                        mnuheadingtoolbarbutton.Text = "e-Returns"
                        '"Now make the headings visible who are need
                        set_popupitr_visibleproperty(returnvar, Selectedstr)
                        '"And change the toolbar option to shriek,electronic and eventually call this option earlier now with
                        Toolbar_options = 2
                        ' Showagain is cleared before the popup opens. If a popup handler sets it
                        ' to 1, the routine calls itself again to reopen the popup.
                        Showagain = 0
                        ShowPopupMenu(Toolbar.Item(1).Left + setleftpos(Toolbar.Item(1), toolbar_index(Toolbar.Item(1), "ERETURN")), Toolbar.Item(1).Top + Toolbar.Item(1).Height + 24, Me, mnuTbEret)
                        If Showagain = 1 Then
                            ' The repeat call disables and later re-enables the button itself.
                            ' Exit Sub stops this outer call from doing the same work after it.
                            Toolbar1_ButtonClick(Toolbar.Item(1).Items(toolbar_index(Toolbar.Item(1), "ERETURN")), False, False)
                            Exit Sub
                        Else
                            '   Now call this procedure if some new return was made.
                            toolbar_enterdetailsclick()
                        End If
                    End If
                End If
            ' Same flow as ERETURN with Toolbar_options 3, but without the block check and the
            ' read-only check.
            Case "PAPERRETURN"
                If GST_Software = 1 Then
                    PAPER_RTN_Icon_Mnus(False)


                Else
                    returnvar = Trim(Replace(itr_alreadyentered, "FORM", "", 1, , CompareMethod.Text))
                    Selectedstr = itr_form_validation_new("", "", "")
                    If DirectOrPopup(3, returnvar, Selectedstr, False) = False Then

                        '"Now change the name of the menu if it has been cpatured
                        mnuheadingtoolbarbutton.Text = "Paper Returns"
                        '"Now make the headings visible who are need
                        set_popupitr_visibleproperty(returnvar, Selectedstr)
                        '"And change the toolbar option to shriek,electronic and eventually call this option earlier now with
                        Toolbar_options = 3
                        Showagain = 0
                        ShowPopupMenu(Toolbar.Item(1).Left + setleftpos(Toolbar.Item(1), toolbar_index(Toolbar.Item(1), "PAPERRETURN")), Toolbar.Item(1).Top + Toolbar.Item(1).Height + 24, Me, mnuTbEret)
                        If Showagain = 1 Then
                            Toolbar1_ButtonClick(Toolbar.Item(1).Items(toolbar_index(Toolbar.Item(1), "PAPERRETURN")), False, False)
                            Exit Sub
                        Else
                            '   Now call this procedure if some new return was made.
                            toolbar_enterdetailsclick()
                        End If
                    End If
                End If
            Case "26AS"
                If CheckReadOnlyFile() = False Then
                    ' Both name fields 3 and 6 must be filled in; otherwise message 2524 is shown.
                    If Trim(txtname.Item(3).Text) = "" Or Trim(txtname.Item(6).Text) = "" Then
                        MsgWelrezo("2524")
                    Else
                        ' If today falls strictly between the two cut-off days built from
                        ' ay_First_part (the second one in the next year), a popup is shown. On
                        ' any other day, Form26AS opens directly.
                        If (DateDiff(DateInterval.Day, CDate("30-Nov-" & ay_First_part), CDate(VB6.Format(Now, "dd-mmm-yyyy"))) > 0) And (DateDiff(DateInterval.Day, CDate("01-Apr-" & ay_First_part + 1), CDate(VB6.Format(Now, "dd-mmm-yyyy"))) < 0) Then
                            MDIItax.mnutbform26as.Tag = ""
                            ShowPopupMenu(Toolbar.Item(1).Left + setleftpos(Toolbar.Item(1), toolbar_index(Toolbar.Item(1), "26AS")), Toolbar.Item(1).Top + Toolbar.Item(1).Height + 24, MDIItax, MDIItax.mnutbform26as)
                            ' The menu's Tag carries the popup's choice back to this code. It is
                            ' cleared before the popup opens and again after use, so an old choice
                            ' is never reused.
                            If Trim(CStr(MDIItax.mnutbform26as.Tag)) <> "" Then mnuHelpArray_Click_event(UCase(MDIItax.mnutbform26as.Tag)) : MDIItax.mnutbform26as.Tag = ""
                        Else
                            FromToolbar26AS = 1
                            Form26AS()
                        End If
                    End If
                End If
            Case "UNDO"
                FrmMainUndoEvent(1)
            Case "REDO"
                FrmMainRedoEvent(1)
            Case "COMPAREPY"
                ' fbtflag is 13 only while menu_sw_save runs and is reset to 0 afterwards.
                fbtflag = 13      ' undo flag
                menu_sw_save(ModProcessFormula.GetGlobalConstantValue("ComparePYIncomeIndex"), Nothing, False)
                fbtflag = 0

            Case "ITRV"
                If CheckReadOnlyFile() = False Then
                    If openSavedITRV(True) = False Then 'If user  had already openned downloaded file then dont go to popups
                        '------< Blocking of ITR-V from Login Popup >----------

                        Dim strWebfeautreName As String = ""
                        Dim AUTOMATION_METHOD As String = ""
                        ' Both checks must pass: an automation method must be found, and the
                        ' feature must not be blocked. If either fails, the button is re-enabled
                        ' and the routine exits.
                        If GetMethodForAutomation(AUTOMATION_METHOD, "DEFAULT_AUTOMATION_METHOD_ITRV", False) = True Then
                            If CheckWebfeatureBlocked_new("CAERP_MENU_BLOCK", "ITRV", False, AUTOMATION_METHOD) = False Then

                            Else
                                Toolbar.Item(1).Items(Button.Owner.Items.IndexOf(Button)).Enabled = True
                                Exit Sub
                            End If

                        Else
                            Toolbar.Item(1).Items(Button.Owner.Items.IndexOf(Button)).Enabled = True
                            Exit Sub

                        End If


                        '------< END Blocking of ITR-V from Login Popup >----------
                        If AUTOMATION_METHOD = "API" Then
                            ' For API automation, the last segment of CurUserAPPpath is used; for
                            ' example, "C:\a\Prof" gives "Prof".
                            strWebfeautreName = Mid(CurUserAPPpath, InStrRev(CurUserAPPpath, "\") + 1) 'User defined browser flow
                        End If

                        ' The command-line argument string is built by joining the assessment-year
                        ' markers with each ChromeCmdlineformat segment.
                        LoginToIT_Chrom("ITRVDOWNLOAD", "$AY%" & AssYear & "$AY%" & ChromeCmdlineformat("ITR-", "GC_ITRROWIDENTITYINWEB") & ChromeCmdlineformat(AUTOMATION_METHOD, "AUTOMATION_METHOD") & ChromeCmdlineformat(strWebfeautreName, "userdataname") & ChromeCmdlineformat("2024-2025", "H_AY"))

                        ' The button is re-enabled here and again by the shared re-enable below;
                        ' doing it twice has no further effect.
                        Toolbar.Item(1).Items(Button.Owner.Items.IndexOf(Button)).Enabled = True
                    End If
                End If
            Case "HELPFAQ"
                Show_Assessee_IT_Help()
            Case "TRAININGVIDEO"
                mnuHelpArray_Click_event("TRAININGVIDEO")
            Case "NOTIFICATION"
                ' ±YEAR± is replaced with characters 3–4 and 8–9 of AssYear; for example,
                ' "1234-5678" gives "3478".
                ShellExecute(Me.Handle.ToInt32, "Open", Replace(GetGlobalConstantValue("NotificationDoc_link"), "±YEAR±", Mid(AssYear, 3, 2) & Mid(AssYear, 8, 2)), "", "", SW_NORMAL)


        End Select
        ' UNDO, REDO and HOME are not re-enabled here. The IsDisposed check guards against an
        ' action that closed the toolbar.
        If (Button.Tag <> "REDO" And Button.Tag <> "UNDO" And Button.Tag <> "HOME") AndAlso Toolbar.Item(1).IsDisposed = False Then
            Toolbar.Item(1).Items(Button.Owner.Items.IndexOf(Button)).Enabled = True
        End If

        Exit Sub

ErrHandler:
        ' The error text is logged together with this routine's name so the log shows where the
        ' failure happened.
        msglog((Err.Description & Space(10) & "Toolbar1_ButtonClick"), False, True)

        ' The same disposal guard is used as on the normal path, since the failure may have torn
        ' the toolbar down.
        If Toolbar.Item(1).IsDisposed = False Then
            Toolbar.Item(1).Items(Button.Owner.Items.IndexOf(Button)).Enabled = True
        End If

    End Sub
End Class
