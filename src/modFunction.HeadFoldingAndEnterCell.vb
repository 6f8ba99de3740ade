' Manages collapsible heading blocks in the wingrid sheets. foldunfold hides or reshows the child
' rows under a heading row and strips or restores their cell icons, releasesub closes the
' subwindows linked to a range of rows, and removehead deletes a range of rows. Row state lives in
' grid columns: column 8 holds a dotted heading code, column 18 a per-row hide counter, column 17
' a subwindow link after a "+", and column 27 key-tagged settings. Behaviour branches on the
' owning form's name and on GST_Software, and each routine reports its errors through msglog
' instead of raising them.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility

Partial Module modFunction
    ''' <summary>
    ''' Deletes grid rows hstart through hend inclusive; when hend is less than hstart nothing is
    ''' checked or removed.
    ''' </summary>
    Public Sub removehead(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal hstart As Integer, ByVal hend As Integer)

        On Error GoTo geterrs
        Dim j As Integer

        ' ChkRemovalRow is consulted once, for the first row of the range, before any row is taken
        ' out.
        If hstart <= hend Then
            ChkRemovalRow(msfg1, hstart, "removehead")
        End If

        ' RemoveItem always targets index hstart because each removal shifts the following rows
        ' up, so hstart 4 and hend 6 removes the rows originally at 4, 5 and 6.
        For j = hstart To hend
            msfg1.RemoveItem(hstart)
        Next

        ' For grids on forms other than FRMFORMS and FRMFBT, the heading start rows are recomputed
        ' on the main form's grid, not on the msfg1 argument.
        If UCase(msfg1.FindForm.Name) <> "FRMFORMS" And UCase(msfg1.FindForm.Name) <> "FRMFBT" Then
            getheadstartrows(frmmain.msfg1, False)
        End If
        Exit Sub
geterrs:
        msglog(Err.Description & " removehead ", False, True)
    End Sub
    ''' <summary>
    ''' Closes the subwindow tied to each row from hstart to hend inclusive, clearing the file edit
    ''' flags after each closed link.
    ''' </summary>
    Public Sub releasesub(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal hstart As Integer, ByVal hend As Integer)

        On Error GoTo geterrs
        Dim j, hchk, i As Integer

        For i = hstart To (hend)
            j = 0
            ' Column 17 carries the subwindow number after a "+": "x+3" gives j = 3, while text
            ' without "+", or with nothing numeric after it, leaves j at 0 and the row is skipped.
            hchk = InStr(1, Trim(msfg1.TextMatrix(i, 17)), "+")
            If hchk > 0 Then j = Val(Mid(Trim(msfg1.TextMatrix(i, 17)), hchk + 1))

            If j > 0 Then

                ' On the other forms the subwindow is an indexed control on frmmain and is
                ' unloaded by number; on FRMFORMS and FRMFBT the child rows of row i are deleted
                ' from the grid instead.
                If UCase(msfg1.FindForm.Name) <> "FRMFORMS" And UCase(msfg1.FindForm.Name) <> "FRMFBT" Then
                    'Here the unloading of the respective subwindow takes place
                    frmmain.MSFGsw.Unload(j)
                Else
                    delete_childgrid_rows_in_sunbwindow(i, msfg1)
                End If

                setflags_forfile_edit(False)
            End If
        Next i

        Exit Sub
geterrs:
        msglog(Err.Description & " releasesub ", False, True)
    End Sub
    ''' <summary>
    ''' Collapses (plusminus "-") or expands (plusminus "+") the rows belonging to the heading at
    ''' row hstart-1; skipRow picks which row above hstart gets the marker in column 0.
    ''' </summary>
    Public Sub foldunfold(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal hstart As Integer, ByVal plusminus As String, ByVal skipRow As Integer)

        On Error GoTo geterrs
        Dim i As Integer
        Dim j, l As Integer
        Dim tempcode, astr As String
        ' The heading's column 14 decides how much of its column 8 code defines the block: a "*"
        ' in first position keeps one character, otherwise the code is cut two characters past the
        ' "*", so column 14 "ab*" keeps 5 characters and "1.03.07" becomes "1.03." with l = 5.
        If InStr(1, Trim(msfg1.TextMatrix(hstart - 1, 14)), "*") = 1 Then
            l = 1
            tempcode = Trim(Mid(Trim(msfg1.TextMatrix(hstart - 1, 8)), 1, l))
        Else
            j = InStr(1, Trim(msfg1.TextMatrix(hstart - 1, 14)), "*")
            tempcode = Trim(Mid(Trim(msfg1.TextMatrix(hstart - 1, 8)), 1, j + 2))
            l = Len(tempcode)
        End If

        ' Scans down to the first row whose code prefix compares greater, as a string, than the
        ' heading's prefix; if none does, the loop ends with i = Rows and the block runs to the
        ' last row.
        For i = hstart To msfg1.Rows - 1
            If Trim(Mid(Trim(msfg1.TextMatrix(i, 8)), 1, l)) > tempcode Then
                Exit For
            End If
        Next i
        ' j is the last row that did not compare greater; the lines below trim it by two rows for
        ' "2.02.01." and by one row whenever l is above 1.
        j = i - 1

        'IF tempcode="2.02.01" then J=J-2,
        'the reason for this code of deducting o,therea reason :
        'in the grid if the list is collapsed both parent and child items are  removed so that to increase the speed of updation and to make sure that last 2 nested windows are not added when a window is open then only this code is commented
        If tempcode = "2.02.01." Then
            j = j - 2
        Else
            If l > 1 Then
                j = j - 1
            End If
        End If

        If plusminus = "-" Then
            '----------Extra Code added for those cases in which the Window is opened through its Parent---------
            For i = hstart To j
                ' Column 18 counts how many folds currently hide the row, so a row under two
                ' folded headings holds 2 and stays hidden until both are unfolded.
                msfg1.TextMatrix(i, 18) = Val(Trim(msfg1.TextMatrix(i, 18))) + 1
                'Code Added on 26 Jun 07 to prevent the Heading removed message from generating
                If (Trim(msfg1.TextMatrix(i, 18))) <> "0" Then
                    ' A non-zero count hides the row by giving it zero height; its data stays in
                    ' place.
                    msfg1.RowHeight(i) = 0
                End If
            Next i
            '----------End of Extra Code---------

            For i = hstart To j
                ' Only hidden rows lose their icons; Row and Col are moved to each target cell
                ' because CellPicture acts on the current cell.
                If (Trim(msfg1.TextMatrix(i, 18))) <> "0" Then
                    msfg1.Row = i

                    ' "XL" in column 16 marks a column-3 icon, and a real link in column 17 marks
                    ' a column-1 icon; both are cleared.
                    If (Trim(msfg1.TextMatrix(i, 16)) <> "-") And (Trim(msfg1.TextMatrix(i, 16)) <> "") And InStr(1, UCase(Trim(msfg1.TextMatrix(i, 16))), "XL") > 0 Then
                        msfg1.Col = 3
                        msfg1.CellPicture = ""
                    End If

                    If (Trim(msfg1.TextMatrix(i, 17)) <> "-") And (Trim(msfg1.TextMatrix(i, 17)) <> "") Then
                        msfg1.Col = 1
                        msfg1.CellPicture = ""
                    End If
                    ' On the GST build, each column 27 key present on an FRMFBT row names an icon
                    ' cell, either a fixed column or the column number stored as the key's value,
                    ' and that picture is cleared.
                    If GST_Software = 1 Then
                        If UCase(msfg1.FindForm.Name) = "FRMFBT" And getSpaceColSpecialStringValues(msfg1.TextMatrix(i, 27), "SHOWXLXPORT", 0) <> "" Then
                            msfg1.Col = 1
                            msfg1.CellPicture = ""
                        End If
                        If UCase(msfg1.FindForm.Name) = "FRMFBT" And getSpaceColSpecialStringValues(msfg1.TextMatrix(i, 27), "XLSUM_ANUAL", 0) <> "" Then
                            msfg1.Col = Val(getSpaceColSpecialStringValues(msfg1.TextMatrix(i, 27), "XLSUM_ANUAL", 0))
                            msfg1.CellPicture = ""
                        End If
                        If UCase(msfg1.FindForm.Name) = "FRMFBT" And getSpaceColSpecialStringValues(msfg1.TextMatrix(i, 27), "CRE_LIA", 0) <> "" Then
                            msfg1.Col = Val(getSpaceColSpecialStringValues(msfg1.TextMatrix(i, 27), "CRE_LIA", 0))
                            msfg1.CellPicture = ""
                        End If
                        If UCase(msfg1.FindForm.Name) = "FRMFBT" And getSpaceColSpecialStringValues(msfg1.TextMatrix(i, 27), "XLSUM3B_ANUAL", 0) <> "" Then
                            msfg1.Col = Val(getSpaceColSpecialStringValues(msfg1.TextMatrix(i, 27), "XLSUM3B_ANUAL", 0))
                            msfg1.CellPicture = ""
                        End If
                        If UCase(msfg1.FindForm.Name) = "FRMFBT" And getSpaceColSpecialStringValues(msfg1.TextMatrix(i, 27), "JSONGRPID", 0) <> "" And UCase(Trim(getSpaceColSpecialStringValues(msfg1.TextMatrix(i, 27), "JSONICON", 0))) <> "YES" Then
                            msfg1.Col = 3
                            msfg1.CellPicture = ""
                        End If
                        If UCase(msfg1.FindForm.Name) = "FRMFBT" And getSpaceColSpecialStringValues(msfg1.TextMatrix(i, 27), "GETDATA", 0) <> "" Then
                            ' GETDATA holds "column|period": "5|ANNUAL" clears the picture in
                            ' column 5, and other periods leave the row alone.
                            astr = getSpaceColSpecialStringValues(msfg1.TextMatrix(i, 27), "GETDATA", 0)
                            If UCase(Trim(Mid(astr, InStr(1, astr, "|") + 1))) = "ANNUAL" Then
                                msfg1.Col = Val(Mid(astr, 1, InStr(1, astr, "|") - 1))
                                msfg1.CellPicture = ""
                            End If
                        End If
                    End If

                    ' Notification icons NI and WI are switched off, plus FRM16 on the main form
                    ' of the non-GST build; SetUnsetHelpPic gets True here and False when
                    ' unfolding.
                    set_unset_notifyicon_forcell(msfg1, i, False, "NI", "")
                    set_unset_notifyicon_forcell(msfg1, i, False, "WI", "")
                    If GST_Software = 0 Then
                        If UCase(msfg1.FindForm.Name) = "FRMMAIN" Then
                            set_unset_notifyicon_forcell(msfg1, i, False, "FRM16", "")
                        End If
                    End If
                    SetUnsetHelpPic(msfg1, i, True, "")
                    ' A "±E±" in column 20, as returned by remove_imported_sw_identity and matched
                    ' without regard to case, or a "$%LW$%" tag in column 27, marks a column-1
                    ' picture to clear.
                    If InStr(1, Trim(remove_imported_sw_identity(msfg1.TextMatrix(i, 20))), "±E±", CompareMethod.Text) > 0 Then
                        msfg1.Col = 1
                        msfg1.CellPicture = ""
                    End If
                    If InStr(1, Trim(msfg1.TextMatrix(i, 27)), "$%LW$%", CompareMethod.Text) > 0 Then
                        msfg1.Col = 1
                        msfg1.CellPicture = ""
                    End If
                    ' A "C" anywhere in column 10 marks control columns for the row, which
                    ' RemControl_Cols takes down.
                    If InStr(1, UCase(msfg1.TextMatrix(i, 10)), "C") > 0 Then
                        RemControl_Cols(msfg1, "C", i)
                    End If
                End If  'If (Trim(msfg1.TextMatrix(i, 18)) <> "0") Then
            Next i
            ' Row and Col were moved for each picture change, so the saved rowsel/colsel is put
            ' back; the heading then shows "+" for the next click to expand it.
            msfg1.Row = rowsel
            msfg1.Col = colsel
            msfg1.TextMatrix(hstart - skipRow, 0) = "+"

        ElseIf plusminus = "+" Then
            '----------Extra Code added for those cases in which the Child Heading is first hide if Parent Heading is hide and deleted from Grid---------
            For i = hstart To j
                ' Unfolding removes one level of hiding, and the count is never taken below zero.
                If Val(Trim(msfg1.TextMatrix(i, 18))) > 0 Then
                    msfg1.TextMatrix(i, 18) = Val(Trim(msfg1.TextMatrix(i, 18))) - 1
                End If
                ' A row returns to the standard rowheight only when no fold still hides it and
                ' column 33 is 0 or empty; other rows keep zero height.
                If (Trim(msfg1.TextMatrix(i, 18)) = "0") And ((Trim(msfg1.TextMatrix(i, 33)) = "0") Or (Trim(msfg1.TextMatrix(i, 33)) = "")) Then
                    'If Code Snippet added to prevent Heading from Hiding from Row 11 to Row 13 after unfolding is Resolved
                    msfg1.RowHeight(i) = rowheight
                End If
            Next i
            '---------------End of Extra Code--------------

            For i = hstart To j
                ' Icons are rebuilt for exactly the rows made visible above, mirroring the fold
                ' branch: the subwindow indicator in column 1 and, on FRMFBT under GST, the Excel,
                ' summary and json images at the cells named by the column 27 keys.
                If ((Trim(msfg1.TextMatrix(i, 18)) = "0") And ((Trim(msfg1.TextMatrix(i, 33)) = "0") Or (Trim(msfg1.TextMatrix(i, 33)) = ""))) Then
                    msfg1.Row = i

                    If (Trim(msfg1.TextMatrix(i, 17)) <> "-") And (Trim(msfg1.TextMatrix(i, 17)) <> "") Then
                        msfg1.Col = 1
                        msfg1.CellPictureAlignment = wingridCAERPV1.FlexPictureAlignmentConstants.flexAlignRightCenter
                        msfg1.CellPicture = WingridCellPicture(subwindowindicationpicture, 0, 0, 0, 0)
                    End If

                    If GST_Software = 1 Then
                        If UCase(msfg1.FindForm.Name) = "FRMFBT" And getSpaceColSpecialStringValues(msfg1.TextMatrix(i, 27), "SHOWXLXPORT", 0) <> "" Then
                            msfg1.Col = 1
                            msfg1.CellPictureAlignment = wingridCAERPV1.FlexPictureAlignmentConstants.flexAlignRightCenter
                            msfg1.CellPicture = WingridCellPicture(curdir1 & "\Icons\Excel.ico", 0, 0, 0, 0)
                        End If
                        If UCase(msfg1.FindForm.Name) = "FRMFBT" And getSpaceColSpecialStringValues(msfg1.TextMatrix(i, 27), "XLSUM_ANUAL", 0) <> "" Then
                            msfg1.Col = Val(getSpaceColSpecialStringValues(msfg1.TextMatrix(i, 27), "XLSUM_ANUAL", 0))
                            msfg1.CellPictureAlignment = wingridCAERPV1.FlexPictureAlignmentConstants.flexAlignRightCenter
                            msfg1.CellPicture = WingridCellPicture(curdir1 & "\Icons\GST_SUM.ico", 0, 0, 0, 0)
                        End If
                        If UCase(msfg1.FindForm.Name) = "FRMFBT" And getSpaceColSpecialStringValues(msfg1.TextMatrix(i, 27), "CRE_LIA", 0) <> "" Then
                            msfg1.Col = Val(getSpaceColSpecialStringValues(msfg1.TextMatrix(i, 27), "CRE_LIA", 0))
                            msfg1.CellPictureAlignment = wingridCAERPV1.FlexPictureAlignmentConstants.flexAlignRightCenter
                            msfg1.CellPicture = WingridCellPicture(curdir1 & "\Icons\json.bmp", 0, 0, 0, 0)
                        End If
                        If UCase(msfg1.FindForm.Name) = "FRMFBT" And getSpaceColSpecialStringValues(msfg1.TextMatrix(i, 27), "XLSUM3B_ANUAL", 0) <> "" Then
                            msfg1.Col = Val(getSpaceColSpecialStringValues(msfg1.TextMatrix(i, 27), "XLSUM3B_ANUAL", 0))
                            msfg1.CellPictureAlignment = wingridCAERPV1.FlexPictureAlignmentConstants.flexAlignRightCenter
                            msfg1.CellPicture = WingridCellPicture(curdir1 & "\Icons\GST_SUM.ico", 0, 0, 0, 0)
                        End If
                        ' The json icon is drawn only when JSONICON is YES, the counterpart of the
                        ' fold branch, which clears column 3 only when it is not YES.
                        If UCase(msfg1.FindForm.Name) = "FRMFBT" And (Trim(getSpaceColSpecialStringValues(msfg1.TextMatrix(i, 27), "JSONGRPID", 0)) <> "") And UCase(Trim(getSpaceColSpecialStringValues(msfg1.TextMatrix(i, 27), "JSONICON", 0))) = "YES" Then
                            msfg1.Col = 3
                            msfg1.CellPictureAlignment = wingridCAERPV1.FlexPictureAlignmentConstants.flexAlignRightCenter
                            msfg1.CellPicture = WingridCellPicture(curdir1 & "\Icons\json.bmp", 0, 0, 0, 0)

                        End If
                        If UCase(msfg1.FindForm.Name) = "FRMFBT" And getSpaceColSpecialStringValues(msfg1.TextMatrix(i, 27), "GETDATA", 0) <> "" Then
                            astr = getSpaceColSpecialStringValues(msfg1.TextMatrix(i, 27), "GETDATA", 0)
                            If UCase(Trim(Mid(astr, InStr(1, astr, "|") + 1))) = "ANNUAL" Then
                                msfg1.Col = Val(Mid(astr, 1, InStr(1, astr, "|") - 1))
                                msfg1.CellPictureAlignment = wingridCAERPV1.FlexPictureAlignmentConstants.flexAlignRightCenter
                                msfg1.CellPicture = WingridCellPicture(curdir1 & "\Icons\json.bmp", 0, 0, 0, 0)
                            End If
                        End If
                    End If

                    set_unset_notifyicon_forcell(msfg1, i, True, "NI", "")
                    set_unset_notifyicon_forcell(msfg1, i, True, "WI", "")
                    If GST_Software = 0 Then
                        If UCase(msfg1.FindForm.Name) = "FRMMAIN" Then set_unset_notifyicon_forcell(msfg1, i, True, "FRM16", "")
                    End If
                    SetUnsetHelpPic(msfg1, i, False, "")
                    ' The Excel marker for "±E±" rows is aligned left, unlike the right-aligned
                    ' icons above.
                    If InStr(1, Trim(remove_imported_sw_identity(msfg1.TextMatrix(i, 20))), "±E±") > 0 Then
                        msfg1.Col = 1
                        msfg1.CellPictureAlignment = wingridCAERPV1.FlexPictureAlignmentConstants.flexAlignLeftCenter
                        msfg1.CellPicture = WingridCellPicture(curdir1 & "\Icons\Excel.ico", 0, 0, 0, 0)
                    End If
                    If InStr(1, UCase(msfg1.TextMatrix(i, 10)), "C") > 0 Then
                        SetControl_Cols(msfg1, "C", i)
                    End If

                End If
            Next i
            msfg1.Row = rowsel
            msfg1.Col = colsel
            ' The heading now shows "-" so the next click folds the block again.
            msfg1.TextMatrix(hstart - skipRow, 0) = "-"
        End If
        'This is necessary for the disappearance of the picture of subwindow indication
        msfg1.Refresh()
        Exit Sub
geterrs:
        msglog(Err.Description & " foldunfold ", False, True)
    End Sub
    ''' <summary>
    ''' Resets a grid's layout: only column 0 stays visible at width 200, every other column is
    ''' zeroed, then the folder columns, SetColWidth and setcombopic reshape it.
    ''' </summary>
    Public Sub form1_grid_settings(ByRef msfg1 As AxwingridCAERPV1.Axwingrid)

        On Error GoTo geterrs
        Dim i As Integer

        msfg1.BackColorBkg = ColorTranslator.FromOle(RGB(166, 166, 166))
        msfg1.ColWidth(0) = 200
        For i = 1 To msfg1.Cols - 1
            msfg1.ColWidth(i) = 0
        Next i

        '--------Extra Code from 16 to form the Columns Containing Folders
        If totalsubwindowcolumns > 5 Then
            ' Columns after 35 hold folders, one per subwindow column beyond five:
            ' totalsubwindowcolumns 8 widens columns 36, 37 and 38.
            For i = 1 To totalsubwindowcolumns - 5
                msfg1.ColWidth(35 + i) = 1150
            Next
        End If
        '---------Extra Code upto this point

        If ColorTranslator.ToOle(msfg1.BackColorSel) <> 16769505 Then
            ' These selection colours are the same pair grid_entercell_event applies, so the two
            ' routines must change together.
            msfg1.BackColorSel = ColorTranslator.FromOle(16769505)
        End If
        If ColorTranslator.ToOle(msfg1.ForeColorSel) <> 225 Then
            msfg1.ForeColorSel = ColorTranslator.FromOle(225)
        End If
        i = 0
        ' The grid line colour changes only when currentcolorbit is 8 or less.
        If currentcolorbit <= 8 Then
            msfg1.GridColor = System.Drawing.ColorTranslator.FromOle(RGB(168, 168, 168))
        End If
        SetColWidth(msfg1, 0, "", False)
        ' totalsubwindowcolumns comes from the number before the first "\" in header column 31, so
        ' "8\..." gives 8; as it is read after the widening loop, that loop uses the value left by
        ' the previous call.
        totalsubwindowcolumns = Val(Trim(Mid(Trim(msfg1.TextMatrix(0, 31)), 1, InStr(1, Trim(msfg1.TextMatrix(0, 31)), "\") - 1)))

        setcombopic(msfg1, False)
        Exit Sub
geterrs:
        msglog(Err.Description & Space(10) & "form1_grid_settings", False, True)
    End Sub
    ''' <summary>
    ''' Runs when the current cell changes: it applies the pending selection colour, turns a
    ''' column-0 entry into a whole-row selection, and redraws the combo picture and, under GST, the
    ''' active-cell border.
    ''' </summary>
    Public Sub grid_entercell_event(ByRef msfg1 As AxwingridCAERPV1.Axwingrid)

        On Error GoTo geterrs
        Dim premp As Boolean

        ' A no_rwcl_chg of 1 makes the handler do nothing at all.
        If no_rwcl_chg = 1 Then Exit Sub
        ' Gridfocus is saved so it can be put back after the temporary change below and in the
        ' error handler.
        premp = Gridfocus
        ' The remainder of xml_err_view modulo 15 is a one-shot state: 2 applies colour 14675967
        ' and drops the remainder to 1 while keeping the quotient, so 17 becomes 16; at 1 the
        ' normal colour 16769505 is restored.
        If xml_err_view Mod 15 = 2 Then

            If System.Drawing.ColorTranslator.ToOle(msfg1.BackColorSel) <> 14675967 Then msfg1.BackColorSel = System.Drawing.ColorTranslator.FromOle(14675967)
            xml_err_view = (15 * (xml_err_view \ 15)) + 1

        Else
            If xml_err_view Mod 15 = 1 Then
                If System.Drawing.ColorTranslator.ToOle(msfg1.BackColorSel) <> 16769505 Then msfg1.BackColorSel = System.Drawing.ColorTranslator.FromOle(16769505)
            End If
        End If
        If msfg1.Col = 0 Then 'Added on 3 Dec 2012 as Edit Mode In Column 0 was causing an Infinite Loop
            ' A column-0 entry on a row whose column 9 is "0" extends ColSel to the last column so
            ' the whole row appears selected.
            If msfg1.TextMatrix(msfg1.Row, 9) = "0" Then
                Gridfocus = True
                msfg1.ColSel = msfg1.Cols - 1

                If System.Drawing.ColorTranslator.ToOle(msfg1.BackColorSel) <> 16769505 Then msfg1.BackColorSel = System.Drawing.ColorTranslator.FromOle(16769505)
                If System.Drawing.ColorTranslator.ToOle(msfg1.ForeColorSel) <> 225 Then msfg1.ForeColorSel = System.Drawing.ColorTranslator.FromOle(RGB(225, 0, 0))

                ' Gridfocus is True only during the colour changes; afterwards the GST build
                ' restores the saved value and the other build clears it.
                If GST_Software = 1 Then
                    Gridfocus = (premp)
                Else

                    Gridfocus = False
                End If
            End If
        End If

        FlexRowCurCellComboPicSet(msfg1, False)
        If GST_Software = 1 Then
            frmfbt.setborder4activecell(msfg1, False)
        End If

        Exit Sub
geterrs:
        ' The saved focus flag is restored before logging, so a failure cannot leave Gridfocus set
        ' by the column-0 branch.
        Gridfocus = (premp)
        msglog(Err.Description & Space(10) & "grid_entercell_event", False, True)
    End Sub

End Module
