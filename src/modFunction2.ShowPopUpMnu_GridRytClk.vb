' Builds, shows and then acts on the right-click menu for a cell of a grid on one of several
' forms. A click on column 0 gives a row-level menu: insert, paste, cut, copy and delete for rows
' whose column 9 is "0", or expand/collapse and delete for other rows. A click on any other column
' gives a cell-level menu for copy, paste, open path, sort, filter, conversion and return-specific
' items. Which items are visible or enabled depends on hidden columns of the clicked row, the
' clipboard, the form passed in and module-level flags such as GST_Software and inchildwindow.
' After ShowPopupMenu returns, the code reads the chosen item from a menu's Tag and runs it,
' reporting back through the ByRef flags TxtBoxPlaced and ExitProc.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.Math
Imports adodb
Imports System.IO
Partial Module modFunction2
	
	''' <summary>
	''' trow and tCol are the clicked cell and crow becomes the grid's top row. FromMenuKey anchors
	''' the menu at the cell's bottom-right corner instead of at the mouse. ExitProc and
	''' TxtBoxPlaced are outputs for the caller.
	''' </summary>
	Public Sub ShowPopUpMnu_GridRytClk(ByRef frm As Object, ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef txtinput As System.Windows.Forms.TextBox, ByRef trow As Integer, ByRef tCol As Integer, ByRef crow As Integer, Optional ByVal FromMenuKey As Boolean = False, Optional ByRef TxtBoxPlaced As Boolean = False, Optional ByRef ExitProc As Boolean = False, Optional ByVal multipleRowselected As Boolean = False)
        On Error GoTo ErrHandler
        Dim chkcolpos As Integer
        Dim flag As Boolean
        Dim Gridfocus_IsTrue As Boolean
        Dim Argstr As String
        Dim Teststr As String
        Dim GotSuccess As Boolean
        Dim MenuVisible As Boolean
        Dim AllRowsSelected As Boolean
        Dim CurCol As Integer

        ' Keeps the incoming Gridfocus value so the error handler and the failed-copy exit can put
        ' it back after this routine changes it.
        Gridfocus_IsTrue = Gridfocus

        msfg1.TopRow = crow

        ' With several rows selected, Row is left alone so the existing selection range is not
        ' collapsed to the clicked row.
        If multipleRowselected = False Then
            msfg1.Row = trow
        End If

        ' Counts as a whole-row block only when the selection spans more than one row and reaches
        ' the last column. For example, Row 3, RowSel 7 and ColSel equal to Cols-1 give True,
        ' which later disables every item except delete.
        If GST_Software = 1 Then
            If msfg1.Row <> msfg1.RowSel Then
                If msfg1.ColSel = (msfg1.Cols - 1) Then
                    AllRowsSelected = True
                End If
            End If
        End If

        If tCol = 0 Then
            ' Grids of Tally-imported data get no row menu at all.
            If IsTallyImport = 1 Then Exit Sub
            ' Only rows whose column 9 is "0" get the edit menu. Other rows fall to the
            ' expand/collapse and delete branch further down.
            If msfg1.get_TextMatrix(trow, 9) = "0" Then
                Gridfocus = True
                msfg1.Focus()
                If GST_Software = 1 Then
                    ' CurCol actually holds RowSel. It is saved before Col and ColSel change and
                    ' restored afterwards so the selected row range survives the column changes.
                    CurCol = msfg1.RowSel
                End If
                msfg1.Col = 0
                msfg1.ColSel = msfg1.Cols - 1
                If GST_Software = 1 Then
                    msfg1.RowSel = CurCol
                End If
                ' Records the clicked row in the shared rowsel for use by the menu item handlers.
                rowsel = trow
                Gridfocus = False

                If frm Is My.Forms.m_frmforms Then
                    If Not (inchildwindow And (frm.msfg_fbt.Visible = True)) Then
                        If InStr(1, remove_imported_sw_identity(msfg1.get_TextMatrix(1, 20)), "±E±", CompareMethod.Text) > 0 Then
                            'This is excel imported file
                            frm.mnuExcelImportRC.Visible = True
                        Else
                            frm.mnuExcelImportRC.Visible = False

                        End If
                    End If
                End If

                If GST_Software = 1 Then
                    If UCase(Trim(frm.Name)) = "FRMFBT" Then frm.SetExcelVisibilityForUploadedSW(True)
                End If

                frm.lstsalaryitems.Visible = False 'In FBT Form Selection of Values is avoided.To avoid Copy,paste while selecting more than 1 rowByVal mode.
                txtinput.Visible = False

                'Allow Insert when right-clicking on the numbering column(0) for new row insertion at rowsel
                frm.mnurcinsert.Enabled = True

                ' Paste is offered only when something has been copied and this row's column 14
                ' matches pastecheck after trimming both.
                If Trim(pastecheck) = Trim(msfg1.get_TextMatrix(trow, 14)) And pastestr <> "" Then
                    frm.mnurcpaste.Enabled = True
                Else
                    frm.mnurcpaste.Enabled = False
                End If
                'Should be enabled only for 2 consecutive rows

                If msfg1.get_TextMatrix(trow, 14) = msfg1.get_TextMatrix(trow + 1, 14) And msfg1.get_TextMatrix(trow + 1, 9) = "0" Then
                    ' Reaching here means the next row has the same column-14 value and is also a
                    ' column-9 "0" row. flag then decides whether cut, copy and delete may be
                    ' enabled.
                    flag = True

                    If GST_Software = 1 Then
                        If frm Is My.Forms.m_frmfbt Then
                            ' A "$%NOEDIT$%" marker in column 27 of row rowselsub of the frmfbt
                            ' grid disables cut, copy, delete and insert, and clears flag.
                            If InStr(1, frmfbt.msfg1.get_TextMatrix(rowselsub, 27), "$%NOEDIT$%", CompareMethod.Text) > 0 Then
                                frm.mnurccut.Enabled = False
                                frm.mnurccopy.Enabled = False
                                frm.mnurcdelete.Enabled = False
                                frm.mnurcinsert.Enabled = False
                                flag = False
                            End If
                        End If
                    End If

                    If flag Then

                        frm.mnurcdelete.Enabled = True

                        ' For a whole-row block only delete stays enabled. Excel import, paste,
                        ' cut, copy and insert are all turned off.
                        If AllRowsSelected Then
                            'cut ,copy and insert options should bee disabled
                            frm.mnurcinsert.Enabled = False
                            frm.mnuExcelImportRC.Enabled = False
                            frm.mnurcpaste.Enabled = False
                            frm.mnurccut.Enabled = False
                            frm.mnurccopy.Enabled = False
                        Else

                            frm.mnurccut.Enabled = True
                            frm.mnurccopy.Enabled = True

                            'Check arg and the sign in the cell left to see if copying is allowed or not

                            If frm Is My.Forms.m_frmSal1 Then
                                ' On frmSal1 a "±U±" marker in column 20 blocks copying. Other
                                ' forms block it when column 17 contains "+".
                                If InStr(1, msfg1.get_TextMatrix(trow, 20), "±U±") > 0 Then
                                    frm.mnurccopy.Enabled = False
                                End If
                            Else
                                If InStr(1, Trim(msfg1.get_TextMatrix(trow, 17)), "+") > 0 Then
                                    frm.mnurccopy.Enabled = False
                                End If
                            End If
                        End If
                    End If

                Else
                    ' A row without a same-key editable row after it allows delete only when whole
                    ' rows are selected. Cut and copy are always off in this case.
                    If AllRowsSelected = False Then
                        'i.e Return form is not opened and only 1 row is selected
                        frm.mnurcdelete.Enabled = False
                    Else
                        'If rt form opened and AllRowsSelected
                        frm.mnurcinsert.Enabled = False
                        frm.mnurcdelete.Enabled = True

                    End If

                    'Insert ,cut copy are not allowed if delete is possible and permission is only on 1 row

                    frm.mnurccut.Enabled = False
                    frm.mnurccopy.Enabled = False
                End If

                ' Cleared before the popup so a "DEL" left over from an earlier menu is not taken
                ' as this click's choice.
                frmmain.mnurightclick.Tag = ""

                If FromMenuKey = True Then
                    ' CellLeft and CellWidth are twips, so they are converted to pixels and added
                    ' to the grid's offset. The menu then opens at the current cell's bottom-right
                    ' corner.
                    ShowPopupMenu(CInt(msfg1.Left + VB6.TwipsToPixelsX(msfg1.CellLeft) + VB6.TwipsToPixelsX(msfg1.CellWidth)), CInt(msfg1.Top + VB6.TwipsToPixelsY(msfg1.CellTop) + VB6.TwipsToPixelsY(msfg1.CellHeight)), frm, frm.mnurightclick, False)
                Else
                    ShowPopupMenu(CInt(frm.MousePosition.X), CInt(frm.MousePosition.Y), frm, frm.mnurightclick, False)
                End If

                ' "DEL" in the Tag after the popup signals a deletion. The Tag is reset and
                ' ExitProc tells the caller to stop its own processing.
                If frmmain.mnurightclick.Tag = "DEL" Then
                    frmmain.mnurightclick.Tag = ""
                    ExitProc = True
                End If

            Else
                ' Rows whose column 9 is not "0" get a menu only on frmmain or on frmfbt when not
                ' in a child window.
                If frm Is My.Forms.m_frmmain Or (frm Is My.Forms.m_frmfbt And inchildwindow = False) Then
                    If frm Is My.Forms.m_frmmain Then
                        ' Expand/collapse is shown only in fullmode while unlocked. A "-" in
                        ' column 0 shows Collapse, "+" shows Expand, and any other value leaves
                        ' the item hidden.
                        If fullmode = True And islocked = False Then
                            frm.mnuexpndCollapse(0).Visible = False
                            If Trim(msfg1.get_TextMatrix(trow, 0)) = "-" Then
                                frm.mnuexpndCollapse(0).Text = "Collapse"
                                frm.mnuexpndCollapse(0).Visible = True
                            ElseIf Trim(msfg1.get_TextMatrix(trow, 0)) = "+" Then
                                frm.mnuexpndCollapse(0).Text = "Expand"
                                frm.mnuexpndCollapse(0).Visible = True
                            End If
                        End If
                    End If
                    ' A "D" in column 19 offers the delete menu, but only after UnlockWithMsg
                    ' succeeds. If unlocking is refused, no menu appears.
                    If InStr(1, Trim(msfg1.get_TextMatrix(trow, 19)), "D") > 0 Then
                        Dim Frm_D As Object = msfg1.FindForm
                        Dim Caller_D As Byte = 0 'For Mnu Coll Supplement data CO-OP
                        Dim MI_D As Boolean = True 'For MiddleInt
                        If UnlockWithMsg(Frm_D, Caller_D, MI_D, False) = True Then
                            Call source_all_rowsandcols_selection(msfg1, trow)
                            frm.lstsalaryitems.Visible = False
                            txtinput.Visible = False
                            frm.dl.Visible = True
                            If FromMenuKey = True Then
                                ShowPopupMenu(CInt(msfg1.Left + VB6.TwipsToPixelsX(msfg1.CellLeft) + VB6.TwipsToPixelsX(msfg1.CellWidth)), CInt(msfg1.Top + VB6.TwipsToPixelsY(msfg1.CellTop) + VB6.TwipsToPixelsY(msfg1.CellHeight)), frm, frm.del, False)
                            Else
                                ShowPopupMenu(CInt(frm.MousePosition.X), CInt(frm.MousePosition.Y), frm, frm.del, False)
                            End If
                        End If

                    Else
                        ' Without the "D" marker only frmmain shows the del menu, with its dl item
                        ' hidden.
                        If frm Is My.Forms.m_frmmain Then

                            frm.dl.Visible = False
                            If FromMenuKey = True Then
                                ShowPopupMenu(CInt(msfg1.Left + VB6.TwipsToPixelsX(msfg1.CellLeft) + VB6.TwipsToPixelsX(msfg1.CellWidth)), CInt(msfg1.Top + VB6.TwipsToPixelsY(msfg1.CellTop) + VB6.TwipsToPixelsY(msfg1.CellHeight)), frm, frm.del, False)
                            Else
                                ShowPopupMenu(System.Windows.Forms.Control.MousePosition.X, System.Windows.Forms.Control.MousePosition.Y, frm, frm.del, False)
                            End If
                        End If
                    End If
                End If
            End If
        Else
            'condition added for multipleRowselection 3rd Jan 2020
            If multipleRowselected = False Then
                ' Col follows the clicked column except during a multi-row selection, where moving
                ' it would reshape the selection.
                msfg1.Col = tCol
            End If

            ' flag is always True at this point, so the cell-menu block below always runs.
            flag = True
            If frm Is My.Forms.m_frmmain Or frm Is My.Forms.m_frmfbt Then
                ' oldrwsel and oldcolsel keep the grid position for frmmain and frmfbt.
                oldrwsel = msfg1.Row
                oldcolsel = msfg1.Col
            End If

            If flag = True Then
                If frm Is My.Forms.m_frmSal1 Or frm Is My.Forms.m_frmforms Or frm Is My.Forms.m_frmfbt Or frm Is My.Forms.m_frmmain Then
                    frm.mnuOpenpath.Visible = False
                    ' Open path appears only when column 0 yields a non-empty valid path.
                    If extractAndCheck_Pathisvalid(msfg1, 0) <> "" Then frm.mnuOpenpath.Visible = True
                End If

                frm.mnucpy.Visible = True
                frm.mnupst.Visible = True
                If frm Is My.Forms.m_frmforms Then
                    'hide import excel , excel description
                    frm.mnuexportvalues.Visible = False
                    frm.mnuexport.Visible = False
                    frm.mnuimport.Visible = False
                    frm.mnusepbar2.Visible = False

                    If Not (inchildwindow) Then
                        If UCase(frm.mnuimport.Tag) <> "DISABLE" Then
                            ' In item text, "&&" shows a literal ampersand and a single "&" marks
                            ' the access key. With status "T" and a first year of 2022 or later,
                            ' only B/S is named.
                            If UCase(CurStatus_Char) = "T" And ay_First_part >= 2022 Then
                                frm.mnuexport.Text = "&Export B/S"
                                frm.mnuimport.Text = "&Import B/S"
                            Else
                                frm.mnuexport.Text = "&Export  P&&L A/c and B/S"
                                frm.mnuimport.Text = "&Import P&&L A/c and B/S"
                            End If

                            frm.mnuexport.Visible = True
                            frm.mnuimport.Visible = True
                        End If

                        frm.mnuexportvalues.Visible = True
                        frm.mnusepbar2.Visible = True
                    End If

                End If

                Set_XlImport_RightClickMnu_Visibility(frm, msfg1, trow)

                'Implemented new icon and menu De/EnCrypt
                frm.mnu_convert_input.Visible = False
                frm.mnu_convert_output.Visible = False

                Dim ConversionReq As String
                ' IOMenuMakeVisible returns "I", "O" or empty. "I" shows the convert-to-output
                ' item and "O" the convert-to-input item, and either records the cell in rowsel
                ' and colsel.
                ConversionReq = IOMenuMakeVisible(msfg1, trow, tCol)

                If ConversionReq <> "" Then
                    rowsel = trow
                    colsel = tCol
                    If ConversionReq = "I" Then
                        frm.mnu_convert_output.Visible = True
                    ElseIf ConversionReq = "O" Then
                        frm.mnu_convert_input.Visible = True
                    End If
                End If


                ' Paste starts disabled. It is enabled only when column 11 mentions tCol,
                ' checkwhetherinputposition confirms tCol, and the clipboard holds text.
                frm.mnupst.Enabled = False

                ' InStr matches substrings: column 11 "12" passes for tCol 1 or 2.
                ' checkwhetherinputposition is the check that pins down the exact column.
                If InStr(1, Trim(msfg1.get_TextMatrix(trow, 11)), CStr(tCol)) > 0 Then
                    chkcolpos = checkwhetherinputposition(msfg1, trow, tCol)
                    If chkcolpos = tCol Then

                        If ClipBoardText("ShowPopUpMnu_GridRytClk", 0, 0) <> "" Then
                            frm.mnupst.Enabled = True
                        End If

                    End If
                End If

                ' Copy needs a non-blank cell, and a whole-row block turns both copy and paste off
                ' again.
                If Trim(msfg1.get_TextMatrix(trow, tCol)) <> "" Then
                    frm.mnucpy.Enabled = True
                Else
                    frm.mnucpy.Enabled = False
                End If
                If AllRowsSelected Then
                    frm.mnucpy.Enabled = False
                    frm.mnupst.Enabled = False
                End If

                ' Cleared so the dispatch below sees only the choice made in this popup.
                frm.mnuOther.Tag = ""
                If FromMenuKey = True Then
                    ShowPopupMenu(CInt(msfg1.Left + VB6.TwipsToPixelsX(msfg1.CellLeft) + VB6.TwipsToPixelsX(msfg1.CellWidth)), CInt(msfg1.Top + VB6.TwipsToPixelsY(msfg1.CellTop) + VB6.TwipsToPixelsY(msfg1.CellHeight)), frm, frm.mnuOther, False)
                Else
                    ' On the top-level frmfbt main grid in GST mode from 2020, a row whose column
                    ' 4 is "e-Payment (PMT-06)" opens the GSTR3B monthly payment directly.
                    ' GotSuccess then leaves MenuVisible False, so no menu is shown.
                    If GST_Software = 1 And ay_First_part >= 2020 _
                        And UCase(Trim(frm.Name)) = "FRMFBT" And inchildwindow = False And UCase(Trim(msfg1.Name)) = "MSFG1" _
                        Then

                        If UCase(Trim(frmfbt.msfg1.get_TextMatrix(frmfbt.msfg1.Row, 4))) = UCase(Trim("e-Payment (PMT-06)")) Then
                            Call mnuGSTRereturnArr_Click_Event("GSTR3B", "PMT_MONTHPAY", "", False)
                            GotSuccess = True
                        End If
                    End If

                    If GotSuccess = False Then
                        MenuVisible = True
                        If GST_Software = 1 And UCase(Trim(frm.Name)) = "FRMFBT" Then
                            ' On frmfbt in GST mode MenuVisible is passed to the return-step
                            ' check. Without GST, frmfbt gets every item enabled by passing True.
                            MEnuVisibltyBasdOnRTNstp(msfg1.Row, MenuVisible)
                        ElseIf GST_Software = 0 And UCase(Trim(frm.Name)) = "FRMFBT" Then
                            'Enable all for FBT Form
                            MEnuVisibltyBasdOnRTNstp(msfg1.Row, True)
                        End If
                    End If
                    If MenuVisible Then
                        ShowPopupMenu(CInt(frm.MousePosition.X), CInt(frm.MousePosition.Y), frm, frm.mnuOther, False)
                    End If
                End If

                '   DONE HERE TO AVOID THE OCCURENCE OF LOGIC ERROR OR NULL VALUE TRAPPED BEFORE PLACING THE TEXT BOX DUE TO INTERVENTION OF LOGIC IN BETWEEN
                '   THESE LOGICS ARE NOT DULPLICATED INSIDE THE SECTION WHERE (A) THE COPY, PASTE AND OTHER OPTIONS ARE PICKED FROM RIGHT CLICK MENU
                '   AND (B) WHERE THE OPTIONS FROM RIGHT CLICK ARE NOT PICKED AND THE COPY ,PASTE AND OTHER OPTIONS ARE PICKED FROM THE MENU DIRECTLY
                If frm.mnuOther.Tag <> "" Then
                    ' The Tag holds the Name of the chosen item, so each branch compares it with
                    ' an item's Name.
                    If frm.mnuOther.Tag = frm.mnupst.Name Then
                        ' Pasting first needs the form to be unlocked. A multi-row selection on
                        ' the MSFG_FBT grid goes to MultiplecellPaste, and anything else pastes
                        ' through the text box.
                        If UnlockWithMsg(frm, 1, False, False) = True Then
                            'if non textbox type and single cell selection is not present
                            If GST_Software = 1 And UCase(Trim(getGridname(msfg1))) = "MSFG_FBT" And msfg1.Row <> msfg1.RowSel Then
                                Call System.Windows.Forms.Application.DoEvents()
                                Call MultiplecellPaste(frm, msfg1, txtinput, CType(frm.pictooltip, PictureBox), CType(frm.lbltooltip, Label), True)
                            Else
                                ' The text box is placed on the cell and given F4 (key code 115 in
                                ' the generic call) before TextBoxPaste runs. DoEvents lets the
                                ' placement finish first.
                                Call placetxtinput(msfg1, txtinput, trow, tCol)
                                If frm Is My.Forms.m_frmmain Then
                                    frmmain.txtinput_KeyDown(Nothing, New KeyEventArgs(Keys.F4))
                                ElseIf frm Is My.Forms.m_frmSal1 Then
                                    frmSal1.txtinput_KeyDown(Nothing, New KeyEventArgs(Keys.F4))
                                Else
                                    Call textbox_KeyDown_event(115, 0, frm, msfg1, txtinput)
                                End If
                                Call System.Windows.Forms.Application.DoEvents()
                                Call TextBoxPaste(frm, msfg1, txtinput, CType(frm.pictooltip, PictureBox), CType(frm.lbltooltip, Label), True, False)
                            End If
                            ' Tells the caller the text box now sits on the grid.
                            TxtBoxPlaced = True
                        End If
                    ElseIf frm.mnuOther.Tag = frm.mnucpy.Name Then
                        ' Copies the trimmed cell text. If setting the clipboard fails, Gridfocus
                        ' is restored and the routine ends.
                        If CommonObj.SetClipboardText(Trim(msfg1.get_TextMatrix(trow, tCol))) = False Then
                            Gridfocus = Gridfocus_IsTrue
                            Exit Sub
                        End If
                    ElseIf frm.mnuOther.Tag = frm.mnuOpenpath.Name Then
                        Call OpenLinkOrPath(msfg1, 0, frm)
                    ElseIf frm.mnuOther.Tag = frm.mnuRemSort.Name Then
                        Call RemoveSort(msfg1)
                    ElseIf frm.mnuOther.Tag = frm.mnusortdesc.Name Then
                        Call GST_Sort(msfg1, True)
                    ElseIf frm.mnuOther.Tag = frm.mnuSortAsc.Name Then
                        Call GST_Sort(msfg1, False)
                    ElseIf frm.mnuOther.Tag = frm.mnuFilterRC.Name Then
                        ' Centres the search frame over the grid. For example, a grid height of
                        ' 400 and a frame height of 100 give a top of 150, in pixels after the
                        ' twips round-trip.
                        frm.FraSearch.Top = VB6.TwipsToPixelsY((VB6.PixelsToTwipsY(CDbl(msfg1.Height)) - VB6.PixelsToTwipsY(frm.FraSearch.Height)) / 2)
                        frm.FraSearch.Left = VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(CDbl(msfg1.Width)) - VB6.PixelsToTwipsX(frm.FraSearch.Width)) / 2)
                        frm.FraSearch.Visible = True
                        frm.FraSearch.BringToFront()
                        frm.cmbCriter.Focus()
                    ElseIf frm.mnuOther.Tag = frm.mnuFilterCurValRC.Name Then
                        ' Filters on the exact value of the current cell.
                        frm.GST_Filter("EQUALS", msfg1.get_TextMatrix(msfg1.Row, msfg1.Col))
                    ElseIf frm.mnuOther.Tag = frm.mnuFilterCurRC.Name Then
                        ' Removes only the current filter here. The next branch removes all
                        ' filters.
                        Call RemoveFilter(msfg1, False, False)
                    ElseIf frm.mnuOther.Tag = frm.mnuFilterAllRC.Name Then
                        Call RemoveFilter(msfg1, True, False)
                    ElseIf InStr(1, frm.mnuOther.Tag, "Menutag", CompareMethod.Text) > 0 Then
                        ' the argument and mainform have been selected
                        Teststr = getArgColVal("Menutag", frm.mnuOther.Tag)
                        ' Menutag and GSTRtag values are extracted from the composite Tag. The Tag
                        ' is cleared at once because this branch exits before the clearing at the
                        ' end.
                        Argstr = getArgColVal("GSTRtag", frm.mnuOther.Tag)
                        frm.mnuOther.Tag = ""
                        Call GSTR_mnuVISIBLITY(False, Nothing)
                        Call set_menusfor_quaterlypaymnt(Nothing)

                        ' Composition software strips "GSTRCMP" from the argument. GSTR4 under
                        ' annual software passes True as the last argument, and every other case
                        ' passes False.
                        If UCase(Trim(special_sw_name)) = "GSTCOMPOSITION" Then
                            'open annual
                            Call mnuGSTRereturnArr_Click_Event("GSTRCMP", Teststr, Replace(Argstr, "GSTRCMP", ""), False)
                        ElseIf (UCase(Trim(Argstr)) = "GSTR4" And UCase(Trim(special_sw_name)) = "GSTANNUAL") Then
                            ' 'open annual
                            Call mnuGSTRereturnArr_Click_Event(Argstr, Teststr, "", True)
                        Else
                            Call mnuGSTRereturnArr_Click_Event(Argstr, Teststr, "", False)
                        End If
                        Exit Sub
                    End If
                    ' Resets the Tag after any other handled choice so a later call does not
                    ' repeat it.
                    frm.mnuOther.Tag = ""
                End If
            End If
        End If

        Exit Sub


ErrHandler:
        ' Any runtime error restores Gridfocus and logs the error description followed by this
        ' routine's name, then returns without rethrowing.
        Gridfocus = Gridfocus_IsTrue
        Dim ErrStr As String

        ErrStr = Err.Description & Space(10) & "ShowPopUpMnu_GridRytClk"
        msglog(ErrStr, False, True)
        Exit Sub
    End Sub
End Module
