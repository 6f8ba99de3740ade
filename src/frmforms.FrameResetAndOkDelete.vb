' Opens a framed panel around a sub-window grid and handles that panel's OK and Delete buttons.
' fraset takes the grid, locks the header area, sizes fradummy around the grid, draws its four
' border lines and places the toolbar pictures relative to one another. It then sets import,
' tooltip and note state from markers in the header cells. flags_reset copies a mode letter, the
' scroll position and a column count from a grid into form-level fields. picdelete_Click and
' picok_Click act on MSFGform1(gridid) and do nothing while a batch counter is positive; each
' method logs trapped errors through msglog with its own name.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class frmforms
    Inherits System.Windows.Forms.Form

    Private Sub fraset(ByRef msfg As AxwingridCAERPV1.Axwingrid)
        On Error GoTo L0
        frahead.Enabled = False
        VScroll1.Enabled = False
        fradummy.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(frahead.Top) + VB6.PixelsToTwipsY(frahead.Height))
        ' The frame starts 200 twips left of the grid and is 400 twips wider, leaving a 200-twip
        ' margin on each side.
        fradummy.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(msfg.Left) - 200)
        fradummy.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(msfg.Width) + 400)
        ' The frame is 1700 twips taller than the grid and the grid sits 800 twips below the frame
        ' top, which leaves 900 twips under the grid.
        fradummy.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(msfg.Height) + 1700)
        msfg.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(fradummy.Top) + 800)
        ' Back color of fradummy
        fradummy.BackColor = Me.BackColor
        ' Line
        linetop.X1 = 0
        ' The border lines are chained: the bottom line takes its Y from the left line's end, and
        ' the right line takes its X from the bottom line's end, so changing one moves the ones
        ' after it.
        linetop.X2 = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(fradummy.Width) - 10)
        linetop.Y1 = VB6.TwipsToPixelsY(10)
        linetop.Y2 = VB6.TwipsToPixelsY(10)
        ' Line
        lblchild.Top = VB6.TwipsToPixelsY(40)
        lblchild.Left = VB6.TwipsToPixelsX(30)
        lblchild.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(fradummy.Width) - 60)
        ' Centres the close button vertically on lblchild and aligns its right edge with the
        ' label's right edge.
        cmdcloseframe.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(lblchild.Top) + VB6.PixelsToTwipsY(lblchild.Height) / 2 - VB6.PixelsToTwipsY(cmdcloseframe.Height) / 2)
        cmdcloseframe.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(lblchild.Left) + VB6.PixelsToTwipsX(lblchild.Width) - VB6.PixelsToTwipsX(cmdcloseframe.Width))
        ' Line
        Lineleft.X1 = 0
        Lineleft.X2 = 0
        Lineleft.Y1 = 0
        Lineleft.Y2 = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(fradummy.Height) - 20)
        ' Line
        Linebottom.X1 = 0
        Linebottom.X2 = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(linetop.X2))
        Linebottom.Y1 = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Lineleft.Y2))
        Linebottom.Y2 = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Linebottom.Y1))
        ' Line
        Lineright.X1 = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Linebottom.X2))
        Lineright.X2 = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Lineright.X1))
        Lineright.Y1 = 0
        Lineright.Y2 = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Lineleft.Y2))
        picLeftedge.Left = VB6.TwipsToPixelsX(30)
        picLeftedge.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(fradummy.Height) - 470)
        picRightedge.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(fradummy.Height) - 470)
        picRightedge.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(fradummy.Width) - VB6.PixelsToTwipsX(picRightedge.Width) - 50)
        picok.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(fradummy.Height) - 700)
        ' Centres OK horizontally; for a 6000-twip frame and a 400-twip picture, Left = 3000 - 200
        ' = 2800.
        picok.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(fradummy.Width) / 2 - VB6.PixelsToTwipsX(picok.Width) / 2)

        picdelete.Top = fradummy.Top
        ' Delete sits 1000 twips right of OK's right edge; with OK at 2800 and 400 wide it lands
        ' at 4200.
        picdelete.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(picok.Left) + VB6.PixelsToTwipsX(picok.Width) + 1000)
        picPrev.Top = picdelete.Top
        picNext.Top = picPrev.Top
        ' Next is kept 200 twips inside the frame's right edge, and Prev goes directly left of it
        ' using Next's width as the step.
        picNext.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(fradummy.Left) + VB6.PixelsToTwipsX(fradummy.Width) - VB6.PixelsToTwipsX(picNext.Width) - 200)
        picPrev.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(picNext.Left) - VB6.PixelsToTwipsX(picNext.Width))
        cmdTooltip.Top = picdelete.Top
        ' Tooltip sits one OK-width plus 500 twips left of OK, Redo directly left of Tooltip, and
        ' Undo one Redo-width plus 200 twips further left.
        cmdTooltip.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(picok.Left) - VB6.PixelsToTwipsX(picok.Width) - 500)
        ImgRedo.Top = picdelete.Top
        ImgRedo.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(cmdTooltip.Left) - VB6.PixelsToTwipsX(ImgRedo.Width))
        ImgUndo.Top = ImgRedo.Top
        ImgUndo.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(ImgRedo.Left) - VB6.PixelsToTwipsX(ImgRedo.Width) - 200)
        Pic_QM.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(ImgUndo.Left) + VB6.PixelsToTwipsX(ImgUndo.Width) + 1000)
        Pic_QM.Top = ImgUndo.Top

        ' Visible the Import button in afresh Balance sheet
        If InStr(1, remove_imported_sw_identity(msfg_fbt.get_TextMatrix(0, 20)), "±E±", CompareMethod.Text) > 0 Then
            picExcelImport.Top = ImgUndo.Top
            ' Places the import button the same distance right of Redo as Undo is left of it.
            picExcelImport.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(ImgRedo.Left) + VB6.PixelsToTwipsX(ImgRedo.Left) - VB6.PixelsToTwipsX(ImgUndo.Left))
            picExcelImport.Visible = True
            mnuExcelImportRC.Visible = True
            mnuExcelImportRC1.Visible = True
        Else
            If InStr(1, msfg_fbt.get_TextMatrix(0, 27), "$%XLFXD$%", CompareMethod.Text) > 0 Then
                picExcelImport.Top = ImgUndo.Top
                picExcelImport.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(ImgRedo.Left) + VB6.PixelsToTwipsX(ImgRedo.Left) - VB6.PixelsToTwipsX(ImgUndo.Left))
                picExcelImport.Visible = True
                mnuExcelImportRC.Visible = False
                mnuExcelImportRC1.Visible = False
                ' mnuImportAdd is changed only in this branch and keeps its previous visibility in
                ' the other two.
                mnuImportAdd.Visible = False
            Else
                picExcelImport.Visible = False
                mnuExcelImportRC.Visible = False
                mnuExcelImportRC1.Visible = False
            End If
        End If
        picprint.Top = cmdTooltip.Top
        'Shift the print button for younger screen
        picprint.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(picdelete.Left) + (VB6.PixelsToTwipsX(picdelete.Left) - VB6.PixelsToTwipsX(picok.Left)))
        picprint.Height = picdelete.Height
        picprint.Width = picdelete.Width
        fradummy.Visible = True
        ' The frame is raised first so that the grid and the salary list raised after it stay on
        ' top of it.
        fradummy.BringToFront()
        msfg.BringToFront()
        lstsalaryitems.BringToFront()

        Call Disable_NextPrev(Me, MSFGform1(gridid), False)
        Dim i As Integer
        ' Every grid in MSFGform1 is disabled while the frame is open.
        For i = 0 To MSFGform1.Count() - 1
            MSFGform1(i).Enabled = False
        Next
        Dim childval As String
        childval = MSFGform1(gridid).get_TextMatrix(rowselsub, 17)
        If InStr(1, childval, "+") > 0 Then
            childval = Trim(Mid(childval, 1, InStr(1, childval, "+") - 1))
        End If

        ' Val returns 0 for an empty or non-numeric result, so the tooltip button is shown only
        ' when the "±H±" argument holds a positive number.
        If Val(GetOrSetArgValue(UCase(msfg.get_TextMatrix(0, 20)), "±H±", "±H±", "", False, "")) > 0 Then
            cmdTooltip.Visible = True
            If InStr(1, msfg.get_TextMatrix(0, 27), "$%SWHLP$%", CompareMethod.Text) > 0 Then
                cmdTooltip.Tag = getSpaceColSpecialStringValues(msfg.get_TextMatrix(0, 27), "SWHLP", 0)
            End If
        Else
            cmdTooltip.Visible = False
        End If
        ' These tags are reset before ShowNote runs, so it starts from a cleared note state.
        Pic_Note.Tag = "READY"
        lbl_Note.Tag = ""
        ShowNote(msfg)
        ' Exit Sub keeps the normal path from running into the error handler.
        Exit Sub
L0:
        msglog(Err.Description & Space(10) & "fraset", False, True)
    End Sub

    Private Sub flags_reset(ByRef msfg As AxwingridCAERPV1.Axwingrid)
        On Error GoTo L0
        ' The letters are tested in the order W, R, B, so a header such as "RB" gives "R".
        If InStr(1, UCase(msfg.get_TextMatrix(0, 10)), "W") > 0 Then 'W = Data will come from header
            scrolltype = "W"
        ElseIf InStr(1, UCase(msfg.get_TextMatrix(0, 10)), "R") > 0 Then 'R = Data will be cleared when user start enter from upper row .
            scrolltype = "R"
        ElseIf InStr(1, UCase(msfg.get_TextMatrix(0, 10)), "B") > 0 Then 'B = after choosing show prev. year data,user start writing from upper rows
            scrolltype = "B"
        Else
            scrolltype = ""
        End If
        ' The first call stores only "LeftCol!TopRow", e.g. "2!5"; later calls append the current
        ' cell, e.g. "2!5^7~3".
        If lfcoltoprow = "" Then
            lfcoltoprow = msfg.LeftCol & "!" & msfg.TopRow
        Else
            lfcoltoprow = msfg.LeftCol & "!" & msfg.TopRow & "^" & msfg.Row & "~" & msfg.Col
        End If
        ' Total cell with respect to subwindow
        totalsubwindowcolumns = Val(Trim(Mid(Trim(msfg.get_TextMatrix(1, 31)), 1, InStr(1, Trim(msfg.get_TextMatrix(1, 31)), "\") - 1)))
        Exit Sub
L0:
        msglog(Err.Description & Space(10) & "flags_reset", False, True)
    End Sub

    Private Sub picdelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles picdelete.Click
        On Error GoTo L1
        Dim blmsgcommondelete As Boolean
        Dim facode As Byte
        ' While any of these batch counters is positive, a Delete click does nothing.
        If importall > 0 OrElse ExportDataToTDS > 0 Then
            blmsgcommondelete = False
        ElseIf Mult_cell_Auto_proc > 0 Then
            blmsgcommondelete = False
        Else
            blmsgcommondelete = True
        End If

        If blmsgcommondelete = False Then
            Exit Sub
        End If

        ' If UnlockWithMsg returns False, the delete stops before any prompt.
        If UnlockWithMsg(Me, 1, False, False) = False Then Return
        ' For BalanceSheet, if the user deletes a row then the previous year A/c code (17th column) should be cleared
        facode = 0
        ' facode becomes 1 only when the main flag is "YES", the form is a balance sheet or profit
        ' and loss account, the row lacks the "NO_TB_IMP" marker and the user does not answer No
        ' to message 678.
        If UCase(Trim(frmmain.msfg1.get_TextMatrix(1, 16))) = "YES" Then
            If UCase(Trim(MSFGform1(gridid).get_TextMatrix(1, 16))) = UCase("BalanceSheet") Or UCase(Trim(MSFGform1(gridid).get_TextMatrix(1, 16))) = UCase("ProfitAndLossAccount") Then
                If InStr(1, MSFGform1(gridid).get_TextMatrix(rowsel, 27), "$%NO_TB_IMP$%", CompareMethod.Text) = 0 Then
                    If MsgWelrezo("678", "msgStr", "", "") = vbNo Then
                        Exit Sub
                    End If
                    facode = 1
                End If
            End If
        End If

        ' Nothing is deleted unless the user answers Yes to message 282 and msfg_fbt is visible.
        If MsgWelrezo("282", "", "", "") = vbYes Then
            If msfg_fbt.Visible = True Then

                ' Add into Last100Events grid
                AddToLast100EventsGrid("PicDLT")

                '$STAR$ Transferring Main Subwindows Values (Start).

                If ay_First_part >= 2023 AndAlso GST_Software = 0 Then
                    ' Sub-window values are copied back into the main grid before deletion, but
                    ' only when ay_First_part is at least 2023 and GST_Software is 0.
                    subwindowtomain(MSFGform1(gridid), msfg_fbt, rowselsub, colselsub, True, 0)
                End If

                '$STAR$ Transferring Main Subwindows Values (End).

                common_del_child(MSFGform1(gridid))

                If facode = 1 Then
                    ' Clearing the "YES" flag means later deletes skip message 678 until the flag
                    ' is set to "YES" again.
                    frmmain.msfg1.set_TextMatrix(1, 16, "")
                End If
            End If
        End If
        Exit Sub
L1:
        msglog(Err.Description & Space(10) & "picdelete_Click", False, True)
    End Sub

    Public Sub picok_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles picok.Click
        On Error GoTo L1

        ' While a batch counter is positive, only a call made with called_from_code set gets
        ' through.
        If importall > 0 OrElse ExportDataToTDS > 0 OrElse Mult_cell_Auto_proc > 0 Then
            If called_from_code = 0 Then
                Exit Sub
            End If
        End If
        ' The flag is reset before going back, so a later user click during a batch is blocked
        ' again.
        called_from_code = 0
        backtosubwindow(MSFGform1(gridid), False)
        Exit Sub
L1:
        msglog(Err.Description & Space(10) & "picok_Click", False, True)
    End Sub
End Class
