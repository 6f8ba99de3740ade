' Handles the form's grid and toolbar events. A grid selection change goes to a shared module
' routine, and the help button starts an external help program with a bookmark built from the
' button's Tag. Activation reads layout settings from header cells of grid row 0 and rebuilds the
' grid while it is hidden, and wheel messages move the grid's top row within bounds. Toolbar
' clicks are dispatched on the button Tag, with the button disabled while its action runs. Each
' routine traps errors with On Error and logs them through msglog under a routine name, and
' several steps set and later reset module-level flags such as swLoading, no_rwcl_chg and
' movehere.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class frmforms
    Inherits System.Windows.Forms.Form

    Private Sub msfg_fbt_SelChange(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles msfg_fbt.SelChange

        ' Any error in the shared selection routine is logged rather than raised out of the grid
        ' event.
        On Error GoTo grid_selchange_event_Error

        ' Passes both the grid and this form, so the module routine works on this form's controls.
        modFunction.grid_selchange_event(msfg_fbt, Me)

        Exit Sub

grid_selchange_event_Error:

        modFunction.msglog(Err.Description & Space(10) & "MSFG1_SelChange")

    End Sub

    ''' <summary>
    ''' Help opens only when the grid is visible and inchildwindow is set; otherwise the click does
    ''' nothing.
    ''' </summary>
    Private Sub cmdTooltip_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdTooltip.Click
        Dim tempstring, tempst, tempstr As String
        On Error GoTo cmdTooltip_Click_Error

        If msfg_fbt.Visible And inchildwindow Then

            ' With setup option 2, help depends on ChkFeatureAvailable for "ST_HELP", and a False
            ' result ends the handler.
            If InstalledSetupOption = 2 Then
                If ChkFeatureAvailable(Me, "ST_HELP", True) = False Then Exit Sub
            End If

            ' A Tag such as "Name|a.htm|b.htm" splits at its first bar: the suffix "|a.htm|b.htm"
            ' keeps the bar, and the prefix "Name" becomes the bookmark.
            If InStr(1, CStr(cmdTooltip.Tag), "|") > 0 Then
                tempstring = Mid(CStr(cmdTooltip.Tag), InStr(1, CStr(cmdTooltip.Tag), "|"))
                ' The suffix is first found at the first bar, so subtracting one gives the prefix
                ' length; "Name|a.htm" yields 4 and "Name".
                tempst = Mid$(CStr(cmdTooltip.Tag), 1, InStr(1, CStr(cmdTooltip.Tag), tempstring, vbTextCompare) - 1)
                tempstr = "BKM" & SpecialCharsreplaceForSWHelp(tempst, "")
                ' The program receives the BKM bookmark followed directly by the Tag's own page
                ' list.
                CheckAndShell(curdir1 & "\ST Help\WinHelp.exe", tempstr & tempstring)
            Else
                ' A Tag without a bar is used whole as the bookmark and gets the fixed
                ' "|SWR.htm|SWMain.htm" page list.
                tempstr = "BKM" & SpecialCharsreplaceForSWHelp(CStr(cmdTooltip.Tag), "")
                CheckAndShell(curdir1 & "\ST Help\WinHelp.exe", tempstr & "|SWR.htm|SWMain.htm")
            End If
        End If

        Exit Sub
cmdTooltip_Click_Error:
        msglog(Err.Description & Space(10) & "cmdTooltip_Click")
    End Sub

    ''' <summary>
    ''' Rebuilds the grid while it is hidden, reads scroll and origin settings from row 0, then
    ''' shows it and places the input box. No return value is assigned, so callers get Nothing.
    ''' </summary>
    Public Function form_activate_event(ByRef msfg As AxwingridCAERPV1.Axwingrid, Optional ByRef childwinflag As Boolean = False)
        On Error GoTo form_activate_event_Error
        Dim cmsfgrow, cmsfgcol As Integer
        ' swLoading is raised only from year 2015 on, and the same test lowers it at the end and
        ' in the handler, so the three must stay matched.
        If (ay_First_part < 2015) Then
        Else
            swLoading = 1
        End If
        ' Held at 1 while the grid is rearranged and cleared before nextinputbox and in the
        ' handler, so it is never left set.
        no_rwcl_chg = 1

        msfg.Visible = False

        ' The fixed grid colour is applied only when currentcolorbit is 8 or less.
        If (currentcolorbit > 8) Then
        Else
            msfg.GridColor = System.Drawing.ColorTranslator.FromOle(&HA8A8A8)
        End If
        SetColWidth(msfg)

        ' Cell (0,10) is searched case-insensitively for W, then R, then B, so text holding both R
        ' and W gives "W".
        If InStr(1, UCase(msfg.get_TextMatrix(0, 10)), "W") > 0 Then
            scrolltype = "W"
        ElseIf InStr(1, UCase(msfg.get_TextMatrix(0, 10)), "R") > 0 Then
            scrolltype = "R"
        ElseIf InStr(1, UCase(msfg.get_TextMatrix(0, 10)), "B") > 0 Then
            scrolltype = "B"
        Else
            scrolltype = ""
        End If

        ' Cell (0,19) carries a column between the first two backslashes and a row after the last
        ' one: "\3\5" gives lfcol 3 and tprow 5.
        If InStr(1, msfg.get_TextMatrix(0, 19), "\") > 0 Then
            If IsNumeric(Mid(msfg.get_TextMatrix(0, 19), 2, InStr(2, msfg.get_TextMatrix(0, 19), "\") - 2)) Then
                lfcol = CShort(Mid(msfg.get_TextMatrix(0, 19), 2, InStr(2, msfg.get_TextMatrix(0, 19), "\") - 2))
            Else
                lfcol = 0
            End If

            If IsNumeric(Mid(msfg.get_TextMatrix(0, 19), InStrRev(msfg.get_TextMatrix(0, 19), "\") + 1)) Then
                tprow = CShort(Mid(msfg.get_TextMatrix(0, 19), InStrRev(msfg.get_TextMatrix(0, 19), "\") + 1))
                ' The stored row counts from 1, so "\3\5" ends with tprow 4; a stored 0 stays 0.
                If tprow > 0 Then
                    tprow = tprow - 1
                End If
            Else
                tprow = 0
            End If
        Else
            lfcol = 0
            tprow = 0
        End If

        ' The column count is the text of cell (0,31) before its first backslash, so "12\..."
        ' gives 12, and Val turns non-numeric text into 0.
        totalsubwindowcolumns = CInt(Val(Trim$(Mid$(Trim$(msfg.get_TextMatrix(0, 31)), 1, InStr(1, Trim$(msfg.get_TextMatrix(0, 31)), "\") - 1))))

        traverseflag = True

        ' The zeroed selection is what nextinputbox later receives.
        rowsel = 0
        colsel = 0
        If (childwinflag = True) Then
            Call setcombopic(msfg)
        End If
        ' Runs over every row, from 0 to Rows - 1.
        showrowswhilefromulaprocess(msfg, 0, msfg.Rows - 1)
        ' Not applies to the whole comparison, so the height increase is skipped only when
        ' xml_err_view Mod 15 is 1: 16 skips, 15 does not.
        If Not xml_err_view Mod 15 = 1 Then
            IncreaseSubSubwindowHeight(msfg)
        End If

        'Set Row header width
        fraset(msfg)
        msfg.Visible = True

        msfg.TopRow = 0 : msfg.LeftCol = 0
        ' Stored as "LeftCol!TopRow" only when empty; after the reset above it reads "0!0".
        If lfcoltoprow = "" Then lfcoltoprow = CStr(msfg.LeftCol) & "!" & CStr(msfg.TopRow)
        ' In child windows, cell (0,0) gets a foreground equal to the background so its text does
        ' not show, and the current cell is then restored.
        If childwinflag = True Then
            cmsfgrow = msfg.Row : cmsfgcol = msfg.Col
            msfg.Row = 0 : msfg.RowSel = 0 : msfg.Col = 0 : msfg.CellForeColor = msfg.CtlBackColor
            msfg.Row = cmsfgrow : msfg.Col = cmsfgcol
        End If

        no_rwcl_chg = 0
        ' Called only after no_rwcl_chg is back to 0, with the zeroed row and column.
        nextinputbox(msfg, txtinput, rowsel, colsel)


        ' Paste state from earlier work is dropped on each activation.
        pastecheck = ""
        pastestr = ""

        LockWindowUpdate(-1)

        ' Sets the top row to 0 again after nextinputbox has run.
        msfg.TopRow = 0

        Me.pictooltip.Visible = False
        Me.lbltooltip.Visible = False

        If lfcoltoprow = "" Then lfcoltoprow = CStr(msfg.LeftCol) & "!" & CStr(msfg.TopRow)
        If (ay_First_part < 2015) Then
        Else
            swLoading = 0
        End If
        setPosof_all_icons()
        Exit Function
' Restores swLoading, no_rwcl_chg and visibility, so a failed activation does not leave the grid
' hidden.
form_activate_event_Error:
        If (ay_First_part < 2015) Then
        Else
            swLoading = 0
        End If
        msglog(Err.Description & Space(10) & "form_activate_event")
        no_rwcl_chg = 0
        msfg.Visible = True

    End Function

    ''' <summary>
    ''' Message 26 is ignored; any other message scrolls only when InBounds accepts the position in
    ''' lp.
    ''' </summary>
    Private Sub common_mouse_scroll(ByVal msg As Integer, ByVal wp As Integer, ByVal lp As Integer, ByRef Result As Integer, ByRef msfg As AxwingridCAERPV1.Axwingrid)

        On Error GoTo common_mouse_scroll_EH

        Dim mouVal As Integer, curscrline As Integer
        Select Case msg
            Case 26
            Case Else
                If InBounds(lp, Me, msfg) Then

                    If WHEEL_SCROLL_LINES = -1 Then
                        ' With -1, a notch moves 14 rows.
                        curscrline = 14
                    Else
                        ' The step is capped at 14 rows, so a setting of 20 moves 14 and a setting
                        ' of 3 moves 3.
                        If WHEEL_SCROLL_LINES > 14 Then
                            curscrline = 14
                        Else
                            curscrline = WHEEL_SCROLL_LINES
                        End If
                    End If
                    ' wp / Abs(wp) is the sign of wp, so a positive wp moves the top row up.
                    mouVal = msfg.TopRow - (wp / System.Math.Abs(wp)) * curscrline

                    ' Clamped to the valid row range: from top row 2 a step of 3 upward gives 0,
                    ' not -1.
                    If mouVal < 0 Then mouVal = 0
                    If mouVal > msfg.Rows - 1 Then mouVal = msfg.Rows - 1

                    ' A negative step goes to grid_scrol with False and a positive one with True,
                    ' and its result replaces the target row.
                    If ((wp / System.Math.Abs(wp)) * curscrline) < 0 Then
                        mouVal = grid_scrol(CShort(mouVal), msfg, False)
                    Else
                        mouVal = grid_scrol(CShort(mouVal), msfg, True)
                    End If

                    If mouVal < 0 Then mouVal = 0

                    ' Both sides are in twips. When every row fits in the grid, the top row is set
                    ' only for a result of 0, and the scroll event is then fired; otherwise the
                    ' result is applied directly.
                    If sumheight(msfg, msfg.Rows - 1) < VB6.PixelsToTwipsY(msfg.Height) Then
                        If mouVal = 0 Then
                            msfg.TopRow = mouVal
                            If msfg.TopRow = 0 Then
                                grid_Scroll_event(msfg)
                            End If
                        End If
                    Else
                        msfg.TopRow = mouVal
                    End If

                End If
        End Select

        Exit Sub
common_mouse_scroll_EH:
        msglog(Err.Description & Space(10) & "common_mouse_scroll_EH")
    End Sub

    ''' <summary>
    ''' Adds row heights from 0 through uptorow, or column widths when colflag is True: three
    ''' 240-twip rows with uptorow 2 give 720. A negative uptorow gives 0, and after an error the
    ''' partial sum is returned.
    ''' </summary>
    Private Function sumheight(ByRef msfg As AxwingridCAERPV1.Axwingrid, ByVal uptorow As Integer, Optional ByRef colflag As Boolean = False) As Integer
        On Error GoTo sumheight_EH
        Dim e, F As Integer
        If colflag = False Then
            For F = 0 To uptorow
                sumheight = sumheight + msfg.get_RowHeight(F)
            Next
        Else
            For e = 0 To uptorow
                sumheight = sumheight + msfg.get_ColWidth(e)
            Next
        End If
        Exit Function
sumheight_EH:
        msglog(Err.Description & Space(10) & "sumheight")
    End Function

    ''' <summary>
    ''' The Tag, trimmed and upper-cased, picks the action.
    ''' </summary>
    Private Sub Toolbar1_ButtonClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Toolbar1_Button1.Click, _Toolbar1_Button2.Click, _Toolbar1_Button3.Click, _Toolbar1_Button4.Click, _Toolbar1_Button5.Click, _Toolbar1_Button6.Click, _Toolbar1_Button7.Click, _Toolbar1_Button8.Click, _Toolbar1_Button9.Click
        Dim Button As System.Windows.Forms.ToolStripItem = CType(eventSender, System.Windows.Forms.ToolStripItem)
        On Error GoTo Toolbar1_ButtonClick_Error

        Dim tempString As String = ""
        Dim sb2_response As Byte
        Dim Form_gen_response As Byte
        Dim retflagvar As Boolean
        ' The clicked button is disabled while it runs, except CALLMANAGER.
        If UCase(Trim(CStr(Button.Tag))) <> "CALLMANAGER" Then
            Toolbar1.Items.Item(Button.Owner.Items.IndexOf(Button)).Enabled = False
        End If

        Select Case UCase(Trim(CStr(Button.Tag)))
            ' Builds the mnuOther popup at the mouse position, hides items that do not belong to
            ' export, and picks labels by status "T" and year 2022.
            Case "EXPORT"
                If UCase(mnuimport.Tag) = "DISABLE" Then
                    mnuimport.Visible = False
                    mnuexport.Visible = False
                Else
                    If UCase(CurStatus_Char) = "T" And ay_First_part >= 2022 Then
                        mnuexport.Text = "&Export B/S"
                        mnuimport.Text = "&Import B/S"
                    Else
                        ' A doubled ampersand shows one literal "&" in the menu text.
                        mnuexport.Text = "&Export  P&&L A/c and B/S"
                        mnuimport.Text = "&Import P&&L A/c and B/S"
                    End If
                    mnuexport.Visible = True
                    mnuimport.Visible = True
                End If
                mnuexportvalues.Visible = True
                mnu_convert_input.Visible = False
                mnu_convert_output.Visible = False
                mnusepbar2.Visible = False
                mnucpy.Visible = False
                mnupst.Visible = False
                mnuExcelImportRC.Visible = False
                mnuExcelImportRC1.Visible = False
                mnuOpenpath.Visible = False
                ShowPopupMenu(System.Windows.Forms.Control.MousePosition.X, System.Windows.Forms.Control.MousePosition.Y, Me, mnuOther)
            Case "SAVE"
                lstsalaryitems.Visible = False
                ' Any pending edit in the input box is committed before the unload check.
                If txtinput.Visible Then
                    txtinput_Leave(txtinput, New System.EventArgs())
                End If
                makeinvisible()
                ' movehere is set to 5 before the unload check, and saving goes on only if it is
                ' still 5 afterwards.
                movehere = 5
                Call form_queryunload_event(False, 0, 1)
                If movehere = 5 Then
                    ' Applies to a Revised or Updated Return file that is open on disk and started
                    ' from an original.
                    If (frmmain.msfg1.get_TextMatrix(2, 3) = "Revised" Or frmmain.msfg1.get_TextMatrix(2, 3) = "Updated Return") And Old_Is_Original And curfile <> "" Then
                        frmmain.msfg1.set_TextMatrix(2, 19, "")
                        setflags_forfile_edit()
                        ' Before 2022 the user is asked, and a response of 6 closes the file and
                        ' clears curfile so the save goes to a new file. From 2022 a separate file
                        ' named by the return type is written, unless Newfileonmenuclick is set.
                        If (ay_First_part < 2022) Then
                            If (frmmain.msfg1.get_TextMatrix(2, 3) = "Revised") Then
                                sb2_response = CByte(MsgWelrezo("295"))
                            Else
                                sb2_response = CByte(MsgWelrezo("2551"))
                            End If
                            If sb2_response = 6 Then
                                ' -120 means no open file number, and it is set again after
                                ' closing so the file is not closed twice.
                                If openfnumber <> -120 Then
                                    FileClose(openfnumber)
                                    openfnumber = -120
                                End If
                                curfile = ""
                                setflags_forfile_edit()
                            End If
                        Else
                            If Newfileonmenuclick = 0 Then
                                If (frmmain.msfg1.get_TextMatrix(2, 3) = "Updated Return") Then
                                    saveseparatefile("Updated return")
                                Else
                                    saveseparatefile("Revised")
                                End If
                            Else
                                frmmain.saveselect(False)
                            End If

                        End If
                    ElseIf (ForRectifiedReturn > 0 And curfile <> "") Then
                        If (ay_First_part < 2022) Then
                            If ForRectifiedReturn = 1 Then
                                sb2_response = CByte(MsgWelrezo("630"))
                            ElseIf ForRectifiedReturn = 2 Then
                                sb2_response = CByte(MsgWelrezo("1068"))
                            End If
                            If sb2_response = 6 Then
                                If openfnumber <> -120 Then
                                    FileClose(openfnumber)
                                    openfnumber = -120
                                End If
                                curfile = ""
                                setflags_forfile_edit()
                            End If
                        Else
                            If Newfileonmenuclick = 0 Then
                                If ForRectifiedReturn = 1 Then
                                    tempString = "Rectified"
                                ElseIf ForRectifiedReturn = 2 Then
                                    tempString = "Defect rectified"
                                End If
                                saveseparatefile(tempString)
                            Else
                                setflags_forfile_edit()
                                frmmain.saveselect(False)
                            End If
                        End If
                        ' Cleared so that the next save does not treat the file as rectified
                        ' again.
                        ForRectifiedReturn = 0
                    End If
                    ' The save runs after whichever branch above was taken.
                    Call process_save(frmmain.CommonDialog1Save, frmmain.msfg1, False)
                    ' Clearing Old_Is_Original means a later save skips the revised-return branch.
                    If (frmmain.msfg1.get_TextMatrix(2, 3) = "Revised" Or frmmain.msfg1.get_TextMatrix(2, 3) = "Updated Return") And Old_Is_Original Then
                        Old_Is_Original = False
                    End If
                End If
                movehere = 0
            Case "PAPER"
                ' The close reason (1 for paper, 2 for e-return) is set before return_gen. A
                ' response of 1 returns without re-enabling the button.
                frmformsCloseFor = 1
                Call return_gen(False, "", Form_gen_response, 0)
                If Form_gen_response = 1 Then Return

            Case "ERET"
                ' Blocked or read-only cases re-enable the button themselves, because they return
                ' before the common re-enable.
                If e_return_block(False) Then
                    MsgWelrezo("3060")
                    Toolbar1.Items.Item(Button.Owner.Items.IndexOf(Button)).Enabled = True
                    Return
                End If
                If CheckReadOnlyFile() = True Then
                    Toolbar1.Items.Item(Button.Owner.Items.IndexOf(Button)).Enabled = True
                    Return
                End If

                frmformsCloseFor = 2
                Call return_gen(False, "", Form_gen_response, 0)
                If Form_gen_response = 1 Then Return

            Case "HOME"
                ' retflagvar marks that form_closed_in_code was set here, so the error handler can
                ' reset it.
                movehere = 5
                retflagvar = True
                form_closed_in_code = True
                isfprmsfrmclosed_forcefully = 0
                ' AvoidfrmActivated is raised only around the Select call.
                AvoidfrmActivated = 1
                If IsHandleCreated = False Then
                    Me.Select()
                End If
                AvoidfrmActivated = 0
                Close()
                ' The close handler is called directly after Close, and the main form's close
                ' follows only if movehere is still 5.
                frmforms_FormClosed(Nothing, Nothing)
                retflagvar = False
                If movehere = 5 Then
                    frmmain.cmdclose_Click_Event()
                    If fullmode Then frmmain.modechange()
                End If
                movehere = 0
            Case "UNDO"
                frmFormsUndoEvent()
            Case "REDO"
                frmFormsRedoEvent()
            Case "CALLMANAGER"

                frmmain.mnuWelrezoService_clickEvent(True, "", "", True, Nothing, False, "", False, "")

            Case "HELPFAQ"
                Call Show_ITR_3CD_Help()

        End Select
        ' Re-enables the button once the form is still loaded and the toolbar is not disposed.
        ' UNDO and REDO are compared against the raw Tag and stay disabled here.
        If IsFormLoaded("Frmforms") AndAlso Not Toolbar1.IsDisposed Then
            If Button.Tag <> "UNDO" And Button.Tag <> "REDO" Then
                Toolbar1.Items.Item(Button.Owner.Items.IndexOf(Button)).Enabled = True
            End If
        End If
        Exit Sub
Toolbar1_ButtonClick_Error:
        msglog(Err.Description & Space(10) & "Toolbar1_ButtonClick")
        ' form_closed_in_code is reset only when the HOME branch had set it.
        If retflagvar = True Then form_closed_in_code = False
        If IsFormLoaded("Frmforms") AndAlso Not Toolbar1.IsDisposed Then
            If Button.Tag <> "UNDO" And Button.Tag <> "REDO" Then
                Toolbar1.Items.Item(Button.Owner.Items.IndexOf(Button)).Enabled = True
            End If
        End If
    End Sub
End Class
