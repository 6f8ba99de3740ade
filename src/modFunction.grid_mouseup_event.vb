' Handles a mouse-up on one of the program's grids and turns it into an action chosen by where the
' click landed and by marker text stored in hidden columns of the clicked row. The pixel
' coordinates are first converted to twips, because every later hit test compares them with the
' grid's twip-based cell geometry. Column 17 marks rows that open a subwindow, column 27 carries
' $%..$% markers and keyed tags (JSONGRPID, DATFILE, XLSUM_ANUAL and others), column 20 marks
' imported rows and column 10 describes per-column controls. These lead to subwindow navigation,
' linked windows, popup menus, help display or selection changes on the GST forms. The code shares
' state with the rest of the module through globals such as rowsel, colsel, proc_stack,
' inchildwindow and ay_First_part, and it logs rather than raises any runtime error.
Option Strict Off
Option Explicit On

Imports ADODB
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic.Compatibility.VB6

Imports System.Runtime.InteropServices
Imports System.IO

Partial Module modFunction

    ''' <summary>
    ''' X and Y are passed ByRef and are overwritten with twip values below, so the caller's
    ''' variables hold twips after this returns. sform selects the form-specific behaviour: 1 and 2
    ''' take the subwindow paths, 3 and 4 take the fbt child-window paths.
    ''' </summary>
    Sub grid_mouseup_event(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef Button As Integer, ByRef Shift As Integer, ByRef X As Single, ByRef Y As Single, ByRef sform As Byte)
      ' Any runtime error, such as a missing late-bound member on the parent form or a failed
      ' CShort, jumps to L0, where it is logged and the routine exits. Menu changes already made
      ' before the error stay in place.
      On Error GoTo L0
      Dim k, s As String
      ' frm is late-bound (Option Strict Off), so lblgtooltip, txtinput, msfg_fbt and
      ' makeinvisible are resolved at run time. A parent form that lacks one of them ends up in
      ' the error handler.
      Dim frm As Object
      Dim txtinput As System.Windows.Forms.TextBox
      Dim ctle_lbl As System.Windows.Forms.Label, ctle_pic As System.Windows.Forms.PictureBox
      Dim grid_ctl As AxwingridCAERPV1.Axwingrid
      Dim imenu As ToolStripMenuItem, frm_name As String
      Dim JSONGRPID As String
      Dim get2Bcur_mnthOrdata As String
      ' Passed as the fourth argument of IsGSTRAlreadyUploaded and read afterwards to choose which
      ' message to show.
      Dim forcestop As Boolean
      forcestop = False

      Dim cellleft, celltop As Integer
      frm = msfg1.FindForm() 'Search for parent form
      s = ""
      k = ""
      ' CellLeft, CellTop, CellWidth and CellHeight are in twips, so the mouse point is converted
      ' once here. At 15 twips per pixel, X = 10 becomes 150.
      X = Microsoft.VisualBasic.Compatibility.VB6.PixelsToTwipsX(X)
      Y = Microsoft.VisualBasic.Compatibility.VB6.PixelsToTwipsY(Y)

      ' The grid tooltip label is hidden on every mouse-up before any branch runs.
      frm.lblgtooltip.visible = False
      ' The NI and WI markers are tested independently, so a row carrying both can show both
      ' notifications. Each is shown only when the current cell has a picture.
      If InStr(1, msfg1.TextMatrix(msfg1.Row, 27), "$%NI$%", CompareMethod.Text) > 0 Then
        If msfg1.CellPicture <> "" Then
          Call show_notification_help(msfg1, msfg1.Row, msfg1.Col, X, Y, msfg1.FindForm(), "NI")
        End If
      End If

      If InStr(1, msfg1.TextMatrix(msfg1.Row, 27), "$%WI$%", CompareMethod.Text) > 0 Then
        If msfg1.CellPicture <> "" Then
          Call show_notification_help(msfg1, msfg1.Row, msfg1.Col, X, Y, msfg1.FindForm(), "WI")
        End If
      End If

      txtinput = frm.txtinput
      ' Column 17 holds the subwindow reference of the row; blank or "-" means the row has none.
      ' Only a click in column 1 can open a subwindow.
      If (Trim(msfg1.TextMatrix(msfg1.Row, 17)) <> "" And Trim(msfg1.TextMatrix(msfg1.Row, 17)) <> "-" And msfg1.Col = 1) Then
        If msfg1.CellPicture <> "" Then
          ' The indicator picture is reassigned before measuring, so CellPictureWidth below
          ' reflects that image.
          msfg1.CellPicture = WingridCellPicture(subwindowindicationpicture, 0, 0, 0, 0)
          ' The clickable icon zone starts at the cell's right edge, minus the picture width in
          ' twips, plus the picture width times TwipsPerPixel squared divided by 33.88. For a cell
          ' at 1000 with width 2000, a 16 px picture and 15 twips per pixel: 3000 - 240 +
          ' 3600/33.88 ≈ 2866, so only X between about 2866 and 3000 counts.
          cellleft = msfg1.CellLeft + msfg1.CellWidth - msfg1.CellPictureWidth * Microsoft.VisualBasic.Compatibility.VB6.Support.TwipsPerPixelX() + msfg1.CellPictureWidth * Microsoft.VisualBasic.Compatibility.VB6.Support.TwipsPerPixelX() * Microsoft.VisualBasic.Compatibility.VB6.Support.TwipsPerPixelX() / 33.88
          celltop = msfg1.CellTop
          ' All comparisons are strict, so a click exactly on a cell border does not count as a
          ' hit.
          If cellleft < X And msfg1.CellWidth + msfg1.CellLeft > X And celltop < Y And celltop + msfg1.CellHeight > Y Then
            ' rowsel and colsel are shared module state, set here before the subwindow routines
            ' below are called.
            rowsel = msfg1.Row
            If Trim(msfg1.TextMatrix(rowsel, 17)) <> "-" Then
              If sform = 1 Or sform = 2 Then
                ' For sform 1 and 2 the column comes from the last character of column 11. For
                ' example, "1,4" gives 4. A non-digit last character makes CShort fail and the
                ' error handler runs.
                colsel = CShort(Mid(msfg1.TextMatrix(rowsel, 11), Len(msfg1.TextMatrix(rowsel, 11))))
                ' modified for abnormality detection 183
              Else
                ' For the other forms, the text after the last comma is used: "2,14" gives 14.
                ' With no comma, InStrRev returns 0 and the whole string is used; Val of
                ' non-numeric text gives 0.
                colsel = Val(Mid(msfg1.TextMatrix(rowsel, 11), InStrRev(msfg1.TextMatrix(rowsel, 11), ",") + 1))
              End If
              ' The fbt forms hide the input box before navigating, so no editor stays over the
              ' grid while the child subwindow opens from msfg_fbt.
              If sform = 3 Or sform = 4 Then
                txtinput.Visible = False
                grid_ctl = frm.msfg_fbt
                Call gotochildsubwindow(msfg1, grid_ctl)
              Else
                If sform = 1 Then
                  txtinput.Visible = False
                  ' Any "+" suffix is dropped from the reference, so "ABC+2" is passed as "ABC".
                  s = Trim(msfg1.TextMatrix(rowsel, 17))
                  If InStr(1, s, "+") > 0 Then
                    s = Mid(s, 1, InStr(1, s, "+") - 1)
                  End If
                  ' Each navigation branch appends its own marker to proc_stack (">dw", ">dx",
                  ' ">dy") before the navigation call.
                  proc_stack = proc_stack & ">dw"
                  Call gotosubwindow(msfg1, "", s)
                Else
                  If sform = 2 Then
                    ' k is read from header row 0, falling back to row 1 when that is blank, and
                    ' is used only in the log line below.
                    If Trim(msfg1.TextMatrix(0, 1)) <> "" Then
                      k = Trim(msfg1.TextMatrix(0, 1))  ' for multiselect subtable in frmsal1
                    Else
                      k = Trim(msfg1.TextMatrix(1, 1))  ' for multiselect subtable in frmsal1
                    End If
                    'navigation logging
                    SpecialErrorMsgLog("Subtable opening inside Subtable for frmsal1", "grid_mouseup_event", "Subtable Opened grid value: " & k & ", rowselmain= " & rowselmain & ", colselmain= " & colselmain & ", rowsel= " & rowsel & ", colsel= " & colsel & ", msfg1.row= " & msfg1.Row & ", msfg1.col= " & msfg1.Col & ", importall= " & importall & ", LinkedwindowOpen= " & LinkedwindowOpen & ", Firm2ParterImport_SubtblnavgnFlg= " & Firm2ParterImport_SubtblnavgnFlg, msfg1, True, False, False, False, -1)
                    proc_stack = proc_stack & ">dx"
                    ' For sform 2, gotosubwindow gets empty names, unlike the sform 1 path, which
                    ' passes the trimmed reference s.
                    Call gotosubwindow(msfg1, "", "")
                  End If
                End If
              End If
            End If
          End If
        End If
      Else
        ' This branch is reached when the row has no subwindow reference or the click was not in
        ' column 1. The $%LW$% marker enables a linked-window icon in column 1, but only for forms
        ' other than 1 and 2.
        If (sform <> 1 And sform <> 2) And InStr(1, Trim(msfg1.TextMatrix(msfg1.Row, 27)), "$%LW$%", CompareMethod.Text) > 0 And (msfg1.Col = 1) Then
          If msfg1.CellPicture <> "" Then
            ' The icon is reloaded from the Icons folder under curdir1 before the zone below is
            ' measured.
            msfg1.CellPicture = WingridCellPicture(curdir1 & "\Icons\linkedsw.ico", 0, 0, 0, 0)
            ' This uses the same right-edge zone as the subwindow icon, with divisor 33.78. That
            ' changes the start of the zone by only a fraction of a twip.
            cellleft = msfg1.CellLeft + msfg1.CellWidth - msfg1.CellPictureWidth * Microsoft.VisualBasic.Compatibility.VB6.Support.TwipsPerPixelX() + msfg1.CellPictureWidth * Microsoft.VisualBasic.Compatibility.VB6.Support.TwipsPerPixelX() * Microsoft.VisualBasic.Compatibility.VB6.Support.TwipsPerPixelX() / 33.78
            celltop = msfg1.CellTop
            If cellleft < X And msfg1.CellWidth + msfg1.CellLeft > X And celltop < Y And celltop + msfg1.CellHeight > Y Then
              ' Rows are loaded before the grid is prepared to locate the linked entry. Exit Sub
              ' then skips the FRM16 notification check at the end.
              Call load3cdlinkwindowrows(msfg1)
              proc_stack = proc_stack & ">dy"
              LinkdedWindow_PrepareGridToLocate(Trim(msfg1.TextMatrix(msfg1.Row, 27)), False)
              Exit Sub
            End If
          End If
        ElseIf (sform <> 1 And sform <> 2) And InStr(1, Trim(remove_imported_sw_identity(msfg1.TextMatrix(msfg1.Row, 20))), "±E±") > 0 And (msfg1.Col = 1) Then
          ' For rows whose column 20 carries the ±E± import marker, the hit zone is the picture at
          ' the left edge of the cell. For a cell at 1000 and a 16 px picture at 15 twips per
          ' pixel, that is X from 1000 to 1240.
          If msfg1.CellPicture <> "" Then
            If X > msfg1.CellLeft And X < msfg1.CellLeft + msfg1.CellPictureWidth * Microsoft.VisualBasic.Compatibility.VB6.Support.TwipsPerPixelX() And (Y > msfg1.CellTop And Y < msfg1.CellTop + msfg1.CellHeight) Then
              imenu = frm.mnuSwXlImport
              ' This popup is placed at the form's current mouse position, while the GST popups
              ' further down are placed relative to the cell.
              Call ShowPopupMenu(frm.MousePosition.X, frm.MousePosition.Y, frm, imenu, False)
            End If
          End If

        ElseIf ThisColHasControl(msfg1.TextMatrix(msfg1.Row, 10), "P", msfg1.Col, "", False) Then
          ' This branch is reached when column 10 reports a "P" control for the clicked column. In
          ' an fbt child window with the editor open, clicking another data row moves the
          ' selection there and hides the editor. Clicking a fixed row keeps the current row.
          If sform = 3 Or sform = 4 Then 'fbt
            If GST_Software = 1 And inchildwindow Then
              If txtinput.Visible Then
                ' When MouseRow equals Row, neither condition holds and the editor stays visible.
                If msfg1.Row <> msfg1.MouseRow And msfg1.MouseRow >= msfg1.FixedRows Then
                  msfg1.RowSel = msfg1.MouseRow
                  frm.makeinvisible()
                  msfg1.Focus()
                ElseIf msfg1.MouseRow < msfg1.FixedRows Then
                  msfg1.RowSel = msfg1.Row
                  frm.makeinvisible()
                  msfg1.Focus()
                End If
              End If
            End If

          End If
          If msfg1.CellPicture <> "" Then
            ' The cell picture is replaced with the combo icon, but only when the cell already
            ' shows a picture.
            msfg1.CellPicture = WingridCellPicture(curdir1 & "\Icons\cmb1.ico", 0, 0, 0, 0)
          End If
          ' Every form except sform 1 refreshes the tooltip picture and label for the clicked
          ' input column through first_inputcol_blank.
          If sform <> 1 Then
            ctle_lbl = frm.lbltooltip
            ctle_pic = frm.pictooltip
            Call first_inputcol_blank(msfg1, msfg1.Row, msfg1.Col, ctle_pic, ctle_lbl, True, "")
          End If

        Else
          ' A help click is checked first. When it hits, help is displayed and every GST icon
          ' check below is skipped.
          If Check_HelpClicked(msfg1, X, Y) Then
            Call DisplayHelp(msfg1, msfg1.Col, msfg1.Row)
          Else
            ' The GST icon handling below applies only when GST_Software is 1 and the grid sits on
            ' the form named FRMFBT.
            If GST_Software = 1 And UCase(msfg1.FindForm().Name) = "FRMFBT" Then
              If getSpaceColSpecialStringValues(msfg1.TextMatrix(msfg1.Row, 27), "SHOWXLXPORT", 0) <> "" Then
                If msfg1.CellPicture <> "" And msfg1.Col = 1 Then
                  cellleft = msfg1.CellLeft + msfg1.CellWidth - msfg1.CellPictureWidth * Microsoft.VisualBasic.Compatibility.VB6.Support.TwipsPerPixelX() + msfg1.CellPictureWidth * Microsoft.VisualBasic.Compatibility.VB6.Support.TwipsPerPixelX() * Microsoft.VisualBasic.Compatibility.VB6.Support.TwipsPerPixelX() / 33.88
                  celltop = msfg1.CellTop
                  If cellleft < X And msfg1.CellWidth + msfg1.CellLeft > X And celltop < Y And celltop + msfg1.CellHeight > Y Then

                    ' For GSTR1 rows whose column 4 reads COMPLETED, and only at this
                    ' ay_First_part value, one of two messages is shown and the routine stops
                    ' without a menu. Which message appears depends on
                    ' isGST_UploadinvoiceIFF_selected.
                    If ay_First_part = 2022 Then
                      If UCase(Trim(getSpaceColSpecialStringValues(msfg1.TextMatrix(msfg1.Row, 27), "JSONGRPID", 0))) = "GSTR1" Then
                        If UCase(Trim(msfg1.TextMatrix(msfg1.Row, 4))) = "COMPLETED" Then
                          If isGST_UploadinvoiceIFF_selected(False, Nothing) = True Then
                            MsgWelrezo("2545", "", "", "")
                          Else
                            MsgWelrezo("2532", "", "", "")
                          End If
                          Exit Sub
                        End If
                      End If
                    End If

                    ' The upload-lock check runs for every group except GSTR1 beyond the
                    ' threshold. A GSTR1 row at the threshold that is not COMPLETED is still
                    ' checked, while a GSTR1 row above the threshold skips straight to the menu.
                    If UCase(Trim(getSpaceColSpecialStringValues(msfg1.TextMatrix(msfg1.Row, 27), "JSONGRPID", 0))) <> "GSTR1" Or ay_First_part <= 2022 Then
                      ' A row tagged $%AvoidLock$% bypasses the already-uploaded check entirely.
                      If InStr(1, msfg1.TextMatrix(msfg1.Row, 27), "$%AvoidLock$%", Microsoft.VisualBasic.CompareMethod.Text) = 0 Then
                        ' The File and Category arguments are both parsed out of the row's DATFILE
                        ' tag.
                        If frmfbt.IsGSTRAlreadyUploaded(ModProcessFormula.getArgColVal("File", getSpaceColSpecialStringValues(Trim(msfg1.TextMatrix(msfg1.Row, 27)), "DATFILE", 0)), ModProcessFormula.getArgColVal("Category", getSpaceColSpecialStringValues(Trim(msfg1.TextMatrix(msfg1.Row, 27)), "DATFILE", 0)), True, forcestop, Nothing) = True Then
                          ' When forcestop is still False, the message depends on the group: one
                          ' for GSTR7, another for all other groups. When forcestop is True,
                          ' message 1772 is shown instead. Either way, the menu is not shown.
                          If forcestop = False Then
                            If UCase(Trim(getSpaceColSpecialStringValues(msfg1.TextMatrix(msfg1.Row, 27), "JSONGRPID", 0))) = "GSTR7" Then
                              MsgWelrezo("2009", "", "", "")
                            Else
                              MsgWelrezo("1659", "", "", "")
                            End If

                          Else
                            MsgWelrezo(1772, "", "", "")
                          End If
                          Exit Sub
                        End If
                      End If
                    End If
                    ' Menu item visibility is set for this row before the popup opens.
                    Call SetExpttoXlMenuVisiblty(msfg1, msfg1.Row)
                    ' The popup opens just left of the cell's right edge and half a cell height
                    ' below the cell. For grid Left 10, Top 20, CellLeft and CellWidth of 1500
                    ' twips each (100 px) and CellTop 300 / CellHeight 240 twips: x =
                    ' 10+100+100-5.5 = 204.5, which CInt rounds to 204, and y = 20+20+24 = 64.
                    Call ShowPopupMenu(CInt(msfg1.Left + Microsoft.VisualBasic.Compatibility.VB6.TwipsToPixelsX(msfg1.CellLeft) + Microsoft.VisualBasic.Compatibility.VB6.TwipsToPixelsX(msfg1.CellWidth) - 5.5), CInt(msfg1.Top + Microsoft.VisualBasic.Compatibility.VB6.TwipsToPixelsY(msfg1.CellTop) + 1.5 * Microsoft.VisualBasic.Compatibility.VB6.TwipsToPixelsY(msfg1.CellHeight)), frmfbt, frmfbt.mnuGSTXlExpt, False)

                    Exit Sub
                  End If
                End If
              End If
              ' The XLSUM_ANUAL tag value is the column number of the icon. From the threshold
              ' ay_First_part onward the frmfbt annual-summary menu opens; below it, the frmmain
              ' GSTR9 export menu opens.
              If getSpaceColSpecialStringValues(msfg1.TextMatrix(msfg1.Row, 27), "XLSUM_ANUAL", 0) <> "" Then
                If msfg1.CellPicture <> "" And msfg1.Col = Val(getSpaceColSpecialStringValues(msfg1.TextMatrix(msfg1.Row, 27), "XLSUM_ANUAL", 0)) Then
                  cellleft = msfg1.CellLeft + msfg1.CellWidth - msfg1.CellPictureWidth * Microsoft.VisualBasic.Compatibility.VB6.Support.TwipsPerPixelX() + msfg1.CellPictureWidth * Microsoft.VisualBasic.Compatibility.VB6.Support.TwipsPerPixelX() * Microsoft.VisualBasic.Compatibility.VB6.Support.TwipsPerPixelX() / 33.88
                  celltop = msfg1.CellTop
                  If cellleft < X And msfg1.CellWidth + msfg1.CellLeft > X And celltop < Y And celltop + msfg1.CellHeight > Y Then
                    If ay_First_part >= 2022 Then
                      Call ShowPopupMenu(CInt(msfg1.Left + Microsoft.VisualBasic.Compatibility.VB6.TwipsToPixelsX(msfg1.CellLeft) + Microsoft.VisualBasic.Compatibility.VB6.TwipsToPixelsX(msfg1.CellWidth) - 5.5), CInt(msfg1.Top + Microsoft.VisualBasic.Compatibility.VB6.TwipsToPixelsY(msfg1.CellTop) + 1.5 * Microsoft.VisualBasic.Compatibility.VB6.TwipsToPixelsY(msfg1.CellHeight)), frmfbt, frmfbt.mnuannualsummary, False)
                    Else
                      Call ShowPopupMenu(CInt(msfg1.Left + Microsoft.VisualBasic.Compatibility.VB6.TwipsToPixelsX(msfg1.CellLeft) + Microsoft.VisualBasic.Compatibility.VB6.TwipsToPixelsX(msfg1.CellWidth) - 5.5), CInt(msfg1.Top + Microsoft.VisualBasic.Compatibility.VB6.TwipsToPixelsY(msfg1.CellTop) + 1.5 * Microsoft.VisualBasic.Compatibility.VB6.TwipsToPixelsY(msfg1.CellHeight)), frmmain, frmmain.mnuGstr9ExcelExport, False)
                    End If
                    Exit Sub
                  End If
                End If
              End If
              ' CRE_LIA works the same way: its tag gives the icon column, and a hit runs
              ' frmmain's help-array handler with GSTR_CREDIT_STATEMENT.
              If getSpaceColSpecialStringValues(msfg1.TextMatrix(msfg1.Row, 27), "CRE_LIA", 0) <> "" Then
                If msfg1.CellPicture <> "" And msfg1.Col = Val(getSpaceColSpecialStringValues(msfg1.TextMatrix(msfg1.Row, 27), "CRE_LIA", 0)) Then
                  cellleft = msfg1.CellLeft + msfg1.CellWidth - msfg1.CellPictureWidth * Microsoft.VisualBasic.Compatibility.VB6.Support.TwipsPerPixelX() + msfg1.CellPictureWidth * Microsoft.VisualBasic.Compatibility.VB6.Support.TwipsPerPixelX() * Microsoft.VisualBasic.Compatibility.VB6.Support.TwipsPerPixelX() / 33.88
                  celltop = msfg1.CellTop
                  If cellleft < X And msfg1.CellWidth + msfg1.CellLeft > X And celltop < Y And celltop + msfg1.CellHeight > Y Then
                    frmmain.mnuHelpArray_Click_event("GSTR_CREDIT_STATEMENT")
                    Exit Sub
                  End If
                End If
              End If

              ' The XLSUM3B_ANUAL icon opens the FORMGSTR9SUMMARY3B form through formGenCommon.
              If getSpaceColSpecialStringValues(msfg1.TextMatrix(msfg1.Row, 27), "XLSUM3B_ANUAL", 0) <> "" Then
                If msfg1.CellPicture <> "" And msfg1.Col = Val(getSpaceColSpecialStringValues(msfg1.TextMatrix(msfg1.Row, 27), "XLSUM3B_ANUAL", 0)) Then
                  cellleft = msfg1.CellLeft + msfg1.CellWidth - msfg1.CellPictureWidth * Microsoft.VisualBasic.Compatibility.VB6.Support.TwipsPerPixelX() + msfg1.CellPictureWidth * Microsoft.VisualBasic.Compatibility.VB6.Support.TwipsPerPixelX() * Microsoft.VisualBasic.Compatibility.VB6.Support.TwipsPerPixelX() / 33.88
                  celltop = msfg1.CellTop
                  If cellleft < X And msfg1.CellWidth + msfg1.CellLeft > X And celltop < Y And celltop + msfg1.CellHeight > Y Then
                    frmfbt.formGenCommon(2, "FORMGSTR9SUMMARY3B", -1, 0, True)
                    Exit Sub
                  End If
                End If
              End If


              ' The JSON request menu applies only to rows with a JSONGRPID tag and JSONICON set
              ' to YES, with the icon in column 3.
              If getSpaceColSpecialStringValues(msfg1.TextMatrix(msfg1.Row, 27), "JSONGRPID", 0) <> "" And UCase(Trim(getSpaceColSpecialStringValues(msfg1.TextMatrix(msfg1.Row, 27), "JSONICON", 0))) = "YES" Then
                If msfg1.CellPicture <> "" And msfg1.Col = 3 Then  ''amendment icon
                  cellleft = msfg1.CellLeft + msfg1.CellWidth - msfg1.CellPictureWidth * Microsoft.VisualBasic.Compatibility.VB6.Support.TwipsPerPixelX() + msfg1.CellPictureWidth * Microsoft.VisualBasic.Compatibility.VB6.Support.TwipsPerPixelX() * Microsoft.VisualBasic.Compatibility.VB6.Support.TwipsPerPixelX() / 33.88
                  celltop = msfg1.CellTop
                  If cellleft < X And msfg1.CellWidth + msfg1.CellLeft > X And celltop < Y And celltop + msfg1.CellHeight > Y Then

                    ' Tags are reassigned by fixed index on every click. The menu_index lookups
                    ' below find items by these tags, so the assignments must come first.
                    frmfbt.mnusubGSTJson(0).Tag = "JSONBRWSE_RPT"
                    frmfbt.mnusubGSTJson(1).Tag = "DOWNLDANDIMPORT"
                    frmfbt.mnusubGSTJson(2).Tag = "2BGETDATAGSTN"
                    frmfbt.mnusubGSTJson(3).Tag = "2BQRTR_GETDATAGSTN"
                    frmfbt.mnusubGSTJson(4).Tag = "BROWSEANDIMPORT"
                    frmfbt.mnusubGSTJson(5).Tag = "4AGET_PAPRRTN"
                    frmfbt.mnusubGSTJson(6).Tag = "4AGETDATAGSTN"
                    frmfbt.mnusubGSTJson(7).Tag = "4ABROWSEANDIMPORT"
                    frmfbt.mnusubGSTJson(8).Tag = "BROWSEIMPORT_MSWORD"
                    frmfbt.mnusubGSTJson(9).Tag = "2BBROWSEANDIMPORT"

                    ' Visibility is reset to a default on every click because the menu items keep
                    ' their state between clicks and earlier clicks may have changed it.
                    frmfbt.mnusubGSTJson(menu_index(frmfbt.mnusubGSTJson, "2BQRTR_GETDATAGSTN")).Visible = False
                    frmfbt.mnusubGSTJson(menu_index(frmfbt.mnusubGSTJson, "DOWNLDANDIMPORT")).Visible = True
                    frmfbt.mnusubGSTJson(menu_index(frmfbt.mnusubGSTJson, "BROWSEANDIMPORT")).Visible = False
                    frmfbt.mnusubGSTJson(menu_index(frmfbt.mnusubGSTJson, "2BBROWSEANDIMPORT")).Visible = False
                    frmfbt.mnusubGSTJson(menu_index(frmfbt.mnusubGSTJson, "2BGETDATAGSTN")).Visible = False
                    frmfbt.mnusubGSTJson(menu_index(frmfbt.mnusubGSTJson, "JSONBRWSE_RPT")).Visible = True
                    ' The form name comes from the DATFILE File argument of frmfbt.msfg1's current
                    ' row, with "Form_" removed case-insensitively and the result uppercased. For
                    ' example, "Form_gstr4" becomes GSTR4.
                    frm_name = UCase(Trim(Replace(ModProcessFormula.getArgColVal("File", getSpaceColSpecialStringValues(Trim(frmfbt.msfg1.TextMatrix(frmfbt.msfg1.Row, 27)), "DATFILE", 0)), "Form_", "", 1, -1, CompareMethod.Text)))
                    ' When BlockGSTR1_1A returns True, the routine exits before the popup; the
                    ' visibility already set stays.
                    If BlockGSTR1_1A(frm_name) = True Then

                      Exit Sub
                    End If
                    ''json download menu as per user access.
                    If UCase(Trim(getSpaceColSpecialStringValues(msfg1.TextMatrix(msfg1.Row, 27), "BROWSEJSON", 0))) = "YES" Then
                      frmfbt.mnusubGSTJson(menu_index(frmfbt.mnusubGSTJson, "BROWSEANDIMPORT")).Visible = True
                    End If

                    ' For GSTR4, the 4A items appear only when the matching items of frmmain's
                    ' GSTR4 e-return menu are Available.
                    If frm_name = "GSTR4" Then
                      frmfbt.mnusubGSTJson(menu_index(frmfbt.mnusubGSTJson, "JSONBRWSE_RPT")).Text = "Download GSTR-4 data - MS word"
                      frmfbt.mnusubGSTJson(menu_index(frmfbt.mnusubGSTJson, "DOWNLDANDIMPORT")).Text = Space(42) & "- Import to software "
                      frmfbt.mnusubGSTJson(menu_index(frmfbt.mnusubGSTJson, "BROWSEANDIMPORT")).Text = "Browse and import"
                      If frmmain.mnuGSTR4ereturnArr(menu_index(frmmain.mnuGSTR4ereturnArr, "4AGET_PAPRRTN")).Available Then
                        frmfbt.mnusubGSTJson(menu_index(frmfbt.mnusubGSTJson, "4AGET_PAPRRTN")).Visible = True
                      End If
                      If frmmain.mnuGSTR4ereturnArr(menu_index(frmmain.mnuGSTR4ereturnArr, "4AGETDATAGSTN")).Available Then
                        frmfbt.mnusubGSTJson(menu_index(frmfbt.mnusubGSTJson, "4AGETDATAGSTN")).Visible = True
                      End If

                    Else
                      ' And binds tighter than Or, so this reads: GSTR2, or GSTR2B when
                      ' special_sw_name is GSTANNUAL.
                      If frm_name = "GSTR2" Or frm_name = "GSTR2B" And special_sw_name = "GSTANNUAL" Then

                        ' With the GSTR-9/9C caption in the annual software, XLGRPID GSTR2A or
                        ' GSTR2B runs frmmain's matching annual get-data handler and exits. Any
                        ' other XLGRPID falls through to the GST check and the popup below.
                        If (special_sw_name = "GSTANNUAL" And ModProcessFormula.get_result_from_formula(frmmain.msfg1, ModProcessFormula.GetGlobalConstantValue("GC_GSTR9_9A_CAPTION", "")) = "GSTR-9/9C") Then
                          If getSpaceColSpecialStringValues(msfg1.TextMatrix(msfg1.Row, 27), "XLGRPID", 0) = "GSTR2A" Then
                            frmmain.mnusubGSTR9_Click(frmmain.mnusubGSTR9(menu_index(frmmain.mnusubGSTR9, "GETDATA2A_ANNUAL")), New System.EventArgs())
                            Exit Sub
                          ElseIf getSpaceColSpecialStringValues(msfg1.TextMatrix(msfg1.Row, 27), "XLGRPID", 0) = "GSTR2B" Then
                            frmmain.mnusubGSTR9_Click(frmmain.mnusubGSTR9(menu_index(frmmain.mnusubGSTR9, "GETDATA2B_ANNUAL")), New System.EventArgs())
                            Exit Sub
                          End If
                        Else
                          'menu text change
                          If ay_First_part >= 2021 Then
                            frmfbt.mnusubGSTJson(menu_index(frmfbt.mnusubGSTJson, "JSONBRWSE_RPT")).Visible = False
                            ' In ToolStripMenuItem text, "&&" displays a single ampersand.
                            frmfbt.mnusubGSTJson(menu_index(frmfbt.mnusubGSTJson, "DOWNLDANDIMPORT")).Text = "Download && import to software -  GSTR-2A"
                            frmfbt.mnusubGSTJson(menu_index(frmfbt.mnusubGSTJson, "2BGETDATAGSTN")).Visible = True
                            frmmain.Setgstr2b_Qrtrmenu(True)

                            ' The current month comes from a formula held in a global constant,
                            ' trimmed and uppercased for the comparisons below.
                            get2Bcur_mnthOrdata = UCase(Trim(ModProcessFormula.get_result_from_formula(frmmain.msfg1, ModProcessFormula.GetGlobalConstantValue("GetGSTCurMonth", ""))))

                            ' The GSTR-2B item replaces the 2A download from the threshold onward,
                            ' or in the year before it for JANUARY to MARCH. For example, 2021
                            ' with FEBRUARY hides DOWNLDANDIMPORT, while 2021 with APRIL keeps
                            ' both items.
                            If ay_First_part >= 2022 Or (ay_First_part = 2021 And (get2Bcur_mnthOrdata = "JANUARY" Or get2Bcur_mnthOrdata = "FEBRUARY" Or get2Bcur_mnthOrdata = "MARCH")) Then

                              frmfbt.mnusubGSTJson(menu_index(frmfbt.mnusubGSTJson, "DOWNLDANDIMPORT")).Visible = False
                              frmfbt.mnusubGSTJson(menu_index(frmfbt.mnusubGSTJson, "2BGETDATAGSTN")).Text = "Download && import - GSTR-2B"

                              frmfbt.mnusubGSTJson(menu_index(frmfbt.mnusubGSTJson, "2BQRTR_GETDATAGSTN")).Text = Space(36) & "- GSTR-2B Quarterly"

                            Else

                              frmfbt.mnusubGSTJson(menu_index(frmfbt.mnusubGSTJson, "DOWNLDANDIMPORT")).Visible = True
                              frmfbt.mnusubGSTJson(menu_index(frmfbt.mnusubGSTJson, "2BGETDATAGSTN")).Text = Space(56) & "-  GSTR-2B"
                            End If
                          Else
                            frmfbt.mnusubGSTJson(menu_index(frmfbt.mnusubGSTJson, "JSONBRWSE_RPT")).Text = "Download GSTR-2A data - MS Word"
                            frmfbt.mnusubGSTJson(menu_index(frmfbt.mnusubGSTJson, "DOWNLDANDIMPORT")).Text = Space(45) & "- Import to software"
                          End If
                        End If

                        ' With special_sw_name GST, BROWSEANDIMPORT is hidden even if the
                        ' BROWSEJSON tag showed it above.
                        If special_sw_name = "GST" Then
                          frmfbt.mnusubGSTJson(menu_index(frmfbt.mnusubGSTJson, "BROWSEANDIMPORT")).Visible = False
                          If ay_First_part >= 2023 Then
                            frmfbt.mnusubGSTJson(menu_index(frmfbt.mnusubGSTJson, "2BGETDATAGSTN")).Text = "Download && import - GSTR-2B"
                            frmfbt.mnusubGSTJson(menu_index(frmfbt.mnusubGSTJson, "2BBROWSEANDIMPORT")).Visible = True
                            ' This item's text is set through the _mnusubGSTJson_9 field, while
                            ' the other items are reached by tag through menu_index.
                            frmfbt._mnusubGSTJson_9.Text = "Import JSON file from tally"

                          End If
                        End If
                      Else

                        ' GSTR9A, GSTR9 and GSTR9C run the get-data handler directly and exit, so
                        ' no popup opens for them.
                        If UCase(frm_name) = "GSTR9A" Or UCase(frm_name) = "GSTR9" Or UCase(frm_name) = "GSTR9C" Then
                          mnuGSTRereturnArr_Click_Event(UCase(frm_name), "GETDATAGSTN", "", False)

                          Exit Sub
                        Else
                          frmfbt.mnusubGSTJson(menu_index(frmfbt.mnusubGSTJson, "JSONBRWSE_RPT")).Text = "Download data - MS Word"
                          frmfbt.mnusubGSTJson(menu_index(frmfbt.mnusubGSTJson, "DOWNLDANDIMPORT")).Text = Space(28) & "- Import to software"

                        End If

                      End If
                      ' Every path other than GSTR4 that reaches this point hides the three 4A
                      ' items.
                      frmfbt.mnusubGSTJson(menu_index(frmfbt.mnusubGSTJson, "4AGET_PAPRRTN")).Visible = False
                      frmfbt.mnusubGSTJson(menu_index(frmfbt.mnusubGSTJson, "4AGETDATAGSTN")).Visible = False
                      frmfbt.mnusubGSTJson(menu_index(frmfbt.mnusubGSTJson, "4ABROWSEANDIMPORT")).Visible = False
                    End If
                    ' The popup opens at the same cell-relative position as the export menu above.
                    Call ShowPopupMenu(CInt(msfg1.Left + Microsoft.VisualBasic.Compatibility.VB6.TwipsToPixelsX(msfg1.CellLeft) + Microsoft.VisualBasic.Compatibility.VB6.TwipsToPixelsX(msfg1.CellWidth) - 5.5), CInt(msfg1.Top + Microsoft.VisualBasic.Compatibility.VB6.TwipsToPixelsY(msfg1.CellTop) + 1.5 * Microsoft.VisualBasic.Compatibility.VB6.TwipsToPixelsY(msfg1.CellHeight)), frmfbt, frmfbt.mnuGstJsonReq, False)
                    Exit Sub
                  End If
                End If
              End If

              ' The GETDATA tag has the form "column|suffix". For "5|ANNUAL", the icon must be in
              ' column 5 and the suffix must read ANNUAL.
              If getSpaceColSpecialStringValues(msfg1.TextMatrix(msfg1.Row, 27), "GETDATA", 0) <> "" Then
                JSONGRPID = getSpaceColSpecialStringValues(msfg1.TextMatrix(msfg1.Row, 27), "GETDATA", 0)

                If UCase(Trim(Mid(JSONGRPID, InStr(1, JSONGRPID, "|") + 1))) = "ANNUAL" Then
                  If msfg1.CellPicture <> "" And msfg1.Col = Val(Mid(JSONGRPID, 1, InStr(1, JSONGRPID, "|") - 1)) Then ''GETDATA
                    cellleft = msfg1.CellLeft + msfg1.CellWidth - msfg1.CellPictureWidth * Microsoft.VisualBasic.Compatibility.VB6.Support.TwipsPerPixelX() + msfg1.CellPictureWidth * Microsoft.VisualBasic.Compatibility.VB6.Support.TwipsPerPixelX() * Microsoft.VisualBasic.Compatibility.VB6.Support.TwipsPerPixelX() / 33.88
                    celltop = msfg1.CellTop
                    If cellleft < X And msfg1.CellWidth + msfg1.CellLeft > X And celltop < Y And celltop + msfg1.CellHeight > Y Then
                      ' The caption formula decides which frmmain handler runs; any other caption
                      ' does nothing. This path has no Exit Sub, so the child-window handling
                      ' below still runs.
                      If ModProcessFormula.get_result_from_formula(frmmain.msfg1, ModProcessFormula.GetGlobalConstantValue("GC_GSTR9_9A_CAPTION", "")) = "GSTR-9/9C" Then
                        frmmain.mnusubGetData_Click(frmmain.mnusubGetData(menu_index(frmmain.mnusubGetData, "GETDATAGSTR1")), New System.EventArgs())
                      ElseIf ModProcessFormula.get_result_from_formula(frmmain.msfg1, ModProcessFormula.GetGlobalConstantValue("GC_GSTR9_9A_CAPTION", "")) = "GSTR-9A" Then
                        frmmain.mnusubGSTR9_Click(frmmain.mnusubGSTR9(menu_index(frmmain.mnusubGSTR9, "GSTR4_GETDATA")), New System.EventArgs())
                      End If
                    End If
                  End If
                End If
              End If

              ' In a child window, a click on another data row with the editor open moves the
              ' selection there and hides the editor. With the editor closed, a column 0 click in
              ' GST mode selects the clicked row up to the last column.
              If inchildwindow Then
                If txtinput.Visible Then
                  If msfg1.Row <> msfg1.MouseRow And msfg1.MouseRow >= msfg1.FixedRows Then
                    msfg1.RowSel = msfg1.MouseRow
                    frm.makeinvisible()
                    msfg1.Focus()
                  ElseIf msfg1.MouseRow < msfg1.FixedRows Then
                    msfg1.RowSel = msfg1.Row
                    frm.makeinvisible()
                    msfg1.Focus()
                  End If
                Else
                  If msfg1.Col = 0 And GST_Software = 1 Then
                    If msfg1.Row <> msfg1.MouseRow And msfg1.MouseRow >= msfg1.FixedRows Then
                      msfg1.RowSel = msfg1.MouseRow
                      ' ColSel set to Cols - 1 extends the selection across the whole row.
                      msfg1.ColSel = msfg1.Cols - 1
                      frm.makeinvisible()
                      msfg1.Focus()
                    ElseIf msfg1.MouseRow < msfg1.FixedRows Then
                      msfg1.RowSel = msfg1.Row
                      msfg1.ColSel = msfg1.Cols - 1
                      frm.makeinvisible()
                      msfg1.Focus()
                    End If
                  End If
                End If
              End If
            End If
          End If 'of Check_HelpClicked
        End If
      End If
      ' Reached only by paths that did not exit early. For the non-GST main grid (sform 1), a row
      ' containing FRM16 in column 27 gets a notification on frmmain. InStr with compare 1 is
      ' case-insensitive.
      If GST_Software = 0 And sform = 1 Then
        If InStr(1, msfg1.TextMatrix(msfg1.Row, 27), "FRM16", 1) > 0 Then
          Call show_notification_help(msfg1, msfg1.Row, msfg1.Col, X, Y, frmmain, "FRM16")
        End If
      End If
      Exit Sub
L0:
      ' The error description and routine name are logged, and the routine exits without
      ' rethrowing.
      msglog(Err.Description & Space(10) & "grid_mouseup_event", False, True)
      Exit Sub
    End Sub

End Module
