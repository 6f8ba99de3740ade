' Compares an old and a new grid row by row and writes the outcome to two new worksheets in the
' given Excel workbook: "Differences" for modified, deleted and new rows, and "Matched" for
' unchanged rows. Rows are paired on the key columns listed in the settings grid MSFGsw. Hidden
' and skipped columns are first dropped from MsfgPR_New. The results are built in two temporary
' grids on frmmain, then copied cell by cell into Excel with their colours and bold headings.
' While comparing, the shared rowsel is changed and the full-view switch in MSFGsw is toggled, and
' both are restored afterwards. Option Strict Off allows the late-bound Excel calls on xlWB.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Module ModFilter
	
    Public Sub GST_PRgrids_compare(ByRef MsfgPR_Old As AxwingridCAERPV1.Axwingrid, ByRef MsfgPR_New As AxwingridCAERPV1.Axwingrid, ByRef MSFGsw As AxwingridCAERPV1.Axwingrid, ByRef xlWB As Object, ByRef HeadingRows As Integer)
        On Error GoTo L0
        '===============================================================================================
        Dim flag_mod As Boolean 'TO CHECK IF ANY ROW HAS BEEN MODIFIED OR NOT
        Dim flag_match As Boolean, flaghidden As Boolean, flag_key As Byte, flag_diff As Byte
        Dim arrcolsnewgrid() As String, intelement2 As Integer, Cntcol As Integer
        Dim sKIPCOLEXPOTGRID As String, CNTLN As Integer
        Dim rowselsave As Integer
        Dim widths() As String, ubound_cols As Integer
        Dim ay As Integer, j As Integer, primarykey As String, ubound_key As Integer
        Dim ennum As Integer, ay_FULLVIEWcolno As Integer
        Dim Sr_Ln As Integer, arrper_ln As Integer, arrstm_ln As Integer
        Dim errorstr As String, logitwt As Boolean
        primarykey = ""
        sKIPCOLEXPOTGRID = ""
        widths = Nothing
        arrcolsnewgrid = Nothing
        ay_FULLVIEWcolno = -1
        ' Two grids are registered on frmmain under fixed names, fetched back by those names
        ' below, and removed both at the end and in the error handler.
        addGridControl(frmmain, "GST_PRGRIDSCOMPR_DIFF")
        addGridControl(frmmain, "GST_PRGRIDSCOMPR_MATCH")

        Dim MSFGdif As AxwingridCAERPV1.Axwingrid, MSFGmatch As AxwingridCAERPV1.Axwingrid, MSFGcompare As AxwingridCAERPV1.Axwingrid
        Dim excelApp As Object, xlSheet As Object, Cells_diff As Object, Cells_match As Object
        Dim arr_range() As String, Range_diff As Object
        Dim arrayold(,) As String, ubound_rows As Integer
        MSFGdif = frmmain.Controls("GST_PRGRIDSCOMPR_DIFF")
        MSFGmatch = frmmain.Controls("GST_PRGRIDSCOMPR_MATCH")
        ' Repainting is off while rows are added; these grids are only used as buffers for the
        ' Excel output.
        MSFGdif.Redraw = False
        MSFGmatch.Redraw = False
        ' rowsel is shared state that the full-view steps overwrite, so it is saved here and
        ' restored at the end and in the error handler.
        rowselsave = rowsel
        ' When ay_First_part is below 2020, the full-view switch is a marker written into cell
        ' (1,6). Otherwise it is a marker appended to the settings text in (0,27). The switch is
        ' undone after the comparison.
        If ay_First_part < 2020 Then
            If InStr(1, MSFGsw.get_TextMatrix(0, 13), "$%FULLVIEW$%", CompareMethod.Text) > 0 Then
                MSFGsw.set_TextMatrix(1, 6, "$%FULLVIEW$%")
                rowsel = 0
                processformula(MSFGsw, rowsel, True, False, False, False, False, False, "", 0)
            End If
        Else
            If InStr(1, MSFGsw.get_TextMatrix(0, 27), "$%ApplyFullView$%", CompareMethod.Text) > 0 Then
                MSFGsw.set_TextMatrix(0, 27, MSFGsw.get_TextMatrix(0, 27) & "$%FULLVIEW$%YES$%FULLVIEW$%")
                Dim str As String
                ' Mid drops the first two and last two characters of "$%ApplyFullView$%" (Mid(s,
                ' 3, 17 - 4)), leaving the bare key name ApplyFullView to look up.
                str = getSpaceColSpecialStringValues(MSFGsw.get_TextMatrix(0, 27), Mid("$%ApplyFullView$%", 3, Len("$%ApplyFullView$%") - 4), 0)
                ay_FULLVIEWcolno = searchforindex(MSFGsw, str, 0, 0, False, 1, "")
                If ay_FULLVIEWcolno <> -1 Then
                    rowsel = ay_FULLVIEWcolno
                    processformula(MSFGsw, rowsel, True, False, False, False, False, False, "", 0)
                End If
            End If
        End If
        ' The backslash-separated column width list from cell (1,31) supplies the Excel column
        ' widths below.
        arr_range = Split(MSFGsw.get_TextMatrix(1, 31), "\")
        If MSFGsw.get_TextMatrix(1, 31) = "" Then
            intelement2 = -1
        Else
            intelement2 = UBound(arr_range)
        End If
        ' Cntcol is used here as a row index into MSFGsw. The search walks upward from the
        ' category row to the nearest row marked ±X± in column 20, and that row's column 27 gives
        ' the comma list of columns to skip.
        Cntcol = searchforcategory(MSFGsw, MsfgPR_New.get_TextMatrix(HeadingRows, 14), 0, 0, "")
        For j = Cntcol To 0 Step -1
            If InStr(1, MSFGsw.get_TextMatrix(j, 20), "±X±", CompareMethod.Text) > 0 Then
                sKIPCOLEXPOTGRID = getSpaceColSpecialStringValues(MSFGsw.get_TextMatrix(j, 27), "SKIPCOLEXPOTGRID", 0)
                Exit For
            End If
        Next
        ' The key columns are a comma list of column indices. With an empty list ubound_key is -1,
        ' so the key loop below runs zero times and every old row pairs with the first new row
        ' that is not yet completed.
        If InStr(1, MSFGsw.get_TextMatrix(0, 27), "$%PRIMARYKEY$%", CompareMethod.Text) > 0 Then
            primarykey = getSpaceColSpecialStringValues(Trim(MSFGsw.get_TextMatrix(0, 27)), "PRIMARYKEY", 0)
            If InStr(1, primarykey, "!") > 0 Then primarykey = Replace(primarykey, "!", "")
            widths = Split(primarykey, ",")
            If primarykey = "" Then
                ubound_key = -1
            Else
                ubound_key = UBound(widths)
            End If
        End If
        ' Columns are visited right to left, so removing one never shifts a column that is still
        ' to be visited.
        For Cntcol = MSFGsw.Cols - 1 To 0 Step -1
            flaghidden = False
            If MSFGsw.get_ColWidth(Cntcol) = 0 Then
                flaghidden = True
            ElseIf InStr(1, "," & sKIPCOLEXPOTGRID & ",", "," & CStr(Cntcol) & ",", CompareMethod.Binary) > 0 Then
                flaghidden = True
            ElseIf Cntcol = 0 Then
                flaghidden = True
            End If
            If flaghidden Then
                ' Removing a column shifts every later column one place left, so key indices above
                ' it are reduced. With keys "2,5", hiding column 3 turns them into 2 and 4.
                For j = 0 To CInt(IIf(ubound_key <> -2, ubound_key, UBound(widths)))
                    If Val(widths(j)) > Cntcol Then
                        widths(j) = Val(widths(j)) - 1
                    End If
                Next
                ' Moving the column to the last position and then lowering Cols drops it from the
                ' new grid.
                MsfgPR_New.set_ColPosition(Cntcol, MsfgPR_New.Cols - 1)
                MsfgPR_New.Cols -= 1
            Else
                ' The array grows one entry per visible column, and CNTLN ends as the count of
                ' visible columns.
                ReDim Preserve arrcolsnewgrid(CNTLN)
                ' The width list starts at column 1, and columns from 30 on are read 31 places
                ' back, as everywhere this list is read. A stored width of 3000 becomes 28.43.
                ' Widths are collected last column first.
                arrcolsnewgrid(CNTLN) = Val(arr_range(IIf(Cntcol >= 30, Cntcol - 31, Cntcol - 1))) * 28.43 / 3000
                CNTLN += 1
            End If
        Next
        'IF LAST ROW IN GUI GRID IS MODIFIED OR NOT COMPLETED THEN CODE WILL SHOW IT AS NEW

        'To write the old grid heading,col names of the matched and unmatched grids
        MSFGdif.Cols = MsfgPR_New.Cols + 2
        MSFGmatch.Cols = MsfgPR_New.Cols + 2
        ' Each heading row is joined with tabs so that AddItem spreads it across columns.
        ' primarykey is only reused here as a text buffer. The last heading row also labels the
        ' two extra columns that follow the data.
        For Sr_Ln = 0 To HeadingRows - 1
            primarykey = ""
            For arrper_ln = 0 To MsfgPR_New.Cols - 1
                primarykey = primarykey & MsfgPR_New.get_TextMatrix(Sr_Ln, arrper_ln) & vbTab
            Next
            MSFGdif.AddItem(primarykey & IIf(Sr_Ln = HeadingRows - 1, "Row Type" & vbTab & "Row No." & vbTab, ""))
            MSFGmatch.AddItem(primarykey & IIf(Sr_Ln = HeadingRows - 1, "Old Row No." & vbTab & "New Row No." & vbTab, ""))
        Next
        ' From here flaghidden records whether any unchanged pair was found, which decides whether
        ' the Matched sheet is written.
        flaghidden = False
        ' Cntcol now marks the first data row of the difference grid, where the "Modified Rows"
        ' heading is inserted later.
        Cntcol = MSFGdif.Rows
        For Sr_Ln = HeadingRows To MsfgPR_Old.Rows - 1
            flag_match = False
            For arrstm_ln = HeadingRows To MsfgPR_New.Rows - 1
                ' The last column of each source grid serves as a status column. "Completed" there
                ' means the new row is already paired, so each new row pairs with at most one old
                ' row.
                If MsfgPR_New.get_TextMatrix(arrstm_ln, MsfgPR_New.Cols - 1) = "Completed" Then GoTo nextarrstm_ln
                flag_key = 1
                ' Key cells are compared trimmed and case-insensitively. Any mismatch clears
                ' flag_key and moves on to the next new row.
                For j = LBound(widths) To CInt(IIf(ubound_key <> -2, ubound_key, UBound(widths)))
                    'flag_key is set here so that if all column data do not mathch then it goes to next line
                    If UCase(Trim(MsfgPR_Old.get_TextMatrix(Sr_Ln, widths(j)))) <> UCase(Trim(MsfgPR_New.get_TextMatrix(arrstm_ln, widths(j)))) Then
                        flag_key = 0
                        Exit For
                    End If
                Next
                If flag_key = 1 Then
                    'Now this means that a row has been found in the New grid which has matching similar data as the primary key
                    flag_diff = 0
                    ' The full-row comparison is exact, with no trim and case-sensitive. On a
                    ' difference, ay is left at the first differing column, which is coloured
                    ' below.
                    For ay = 0 To MsfgPR_Old.Cols - 1
                        If MsfgPR_Old.get_TextMatrix(Sr_Ln, ay) <> MsfgPR_New.get_TextMatrix(arrstm_ln, ay) Then
                            'This checks whether this row is modified or not
                            flag_diff = 1
                            Exit For
                        End If
                    Next
                    If flag_diff = 1 Then
                        'New row is modified
                        MSFGcompare = MSFGdif
                        flag_mod = True
                    Else
                        'No modification in the latest row
                        MSFGcompare = MSFGmatch
                        flaghidden = True
                    End If
                    ' A row is appended to whichever grid was chosen, and the old row's cells are
                    ' copied into it, up to the old grid's width.
                    MSFGcompare.Rows += 1
                    ennum = MSFGcompare.Rows - 1
                    ubound_cols = MsfgPR_Old.Cols
                    For arrper_ln = 0 To MSFGcompare.Cols - 1
                        If arrper_ln >= ubound_cols Then Exit For
                        MSFGcompare.set_TextMatrix(ennum, arrper_ln, MsfgPR_Old.get_TextMatrix(Sr_Ln, arrper_ln))
                    Next
                    If flag_diff = 1 Then
                        MSFGcompare.Row = MSFGcompare.Rows - 1
                        MSFGcompare.Col = ay
                        MSFGcompare.CellForeColor = Color.Blue
                    End If
                    If flag_diff = 1 Then
                        ' In the difference grid, the old row of a pair is labelled "Old" with its
                        ' 1-based row number.
                        MSFGcompare.set_TextMatrix(MSFGcompare.Rows - 1, MSFGcompare.Cols - 1, CStr(Sr_Ln + 1))
                        MSFGcompare.set_TextMatrix(MSFGcompare.Rows - 1, MSFGcompare.Cols - 2, "Old")
                    Else
                        ' In the match grid, column Cols-2 holds the old row number and Cols-1 the
                        ' new one, both 1-based, matching the headings. Old index 4 paired with
                        ' new index 6 gives "5" and "7".
                        MSFGcompare.set_TextMatrix(MSFGcompare.Rows - 1, MSFGcompare.Cols - 1, CStr(arrstm_ln + 1))
                        MSFGcompare.set_TextMatrix(MSFGcompare.Rows - 1, MSFGcompare.Cols - 2, CStr(Sr_Ln + 1))
                    End If
                    If flag_diff = 1 Then
                        'That means the row has to be shown in the grid
                        MSFGcompare.Rows += 1
                        ennum = MSFGcompare.Rows - 1
                        ubound_rows = MsfgPR_New.Cols
                        For arrper_ln = 0 To MSFGcompare.Cols - 1
                            If arrper_ln >= ubound_rows Then Exit For
                            MSFGcompare.set_TextMatrix(ennum, arrper_ln, MsfgPR_New.get_TextMatrix(arrstm_ln, arrper_ln))
                        Next
                        If flag_diff = 1 Then
                            MSFGcompare.Row = MSFGcompare.Rows - 1
                            MSFGcompare.Col = ay
                            MSFGcompare.CellForeColor = Color.Blue
                        End If
                        MSFGcompare.set_TextMatrix(MSFGcompare.Rows - 1, MSFGcompare.Cols - 1, CStr(arrstm_ln + 1))
                        MSFGcompare.set_TextMatrix(MSFGcompare.Rows - 1, MSFGcompare.Cols - 2, "Modified")
                        ' Cols-3 stops before the two label columns. Every differing cell is
                        ' coloured blue in both rows of the pair.
                        For ay = 0 To MSFGcompare.Cols - 3
                            'Colouring the modified columns in the new row which doesn't match with the old row
                            If MSFGcompare.get_TextMatrix(MSFGcompare.Rows - 1, ay) <> MSFGcompare.get_TextMatrix(MSFGcompare.Rows - 2, ay) Then
                                MSFGcompare.Row = MSFGcompare.Rows - 2
                                MSFGcompare.Col = ay
                                MSFGcompare.CellForeColor = Color.Blue
                                MSFGcompare.Row = MSFGcompare.Rows - 1
                                MSFGcompare.Col = ay
                                MSFGcompare.CellForeColor = Color.Blue
                            End If
                        Next
                        ' An empty row separates each modified pair from the next.
                        MSFGcompare.Rows += 1
                    End If
                    flag_match = True
                    Exit For
                End If
nextarrstm_ln:
            Next
            ' Because of the Exit For, arrstm_ln still points at the paired new row here, so both
            ' sides of the pair are marked done.
            If flag_match = True Then
                MsfgPR_Old.set_TextMatrix(Sr_Ln, MsfgPR_Old.Cols - 1, "Completed")
                MsfgPR_New.set_TextMatrix(arrstm_ln, MsfgPR_New.Cols - 1, "Completed")
            End If
        Next
        'Till here we have identified the rows with data modification as B. below this changes are to be made
        If flag_mod = True Then
            ' Inserting at the saved index puts the bold heading above all modified pairs.
            MSFGdif.AddItem("Modified Rows", Cntcol)
            MSFGdif.Row = Cntcol
            MSFGdif.Col = 0
            MSFGdif.CellFontBold = True
        End If
        'Here we have put the heading for the modified rows 
        'Giving the row top as modified to show it was previously not present in the OO spreadsheet
        Cntcol = MSFGdif.Rows
        flag_match = False
        ' With repeat fill, setting CellForeColor colours the whole selection from Row/Col to
        ' RowSel/ColSel. This lets each deleted or new row turn red in one step.
        MSFGdif.FillStyle = wingridCAERPV1.FlexFillStyleConstants.flexFillRepeat
        For Sr_Ln = HeadingRows To MsfgPR_Old.Rows - 1
            If MsfgPR_Old.get_TextMatrix(Sr_Ln, MsfgPR_Old.Cols - 1) = "Completed" Then GoTo nextarmt_ln
            ' Deleted rows count as differences too, so the Differences sheet is written even when
            ' no pair was modified.
            flag_mod = True
            flag_match = True
            primarykey = ""

            MSFGdif.Rows += 1
            For ay = 0 To MsfgPR_Old.Cols - 1
                MSFGdif.set_TextMatrix(MSFGdif.Rows - 1, ay, MsfgPR_Old.get_TextMatrix(Sr_Ln, ay))
            Next ay
            MSFGdif.set_TextMatrix(MSFGdif.Rows - 1, MSFGdif.Cols - 1, CStr(Sr_Ln + 1))
            MSFGdif.set_TextMatrix(MSFGdif.Rows - 1, MSFGdif.Cols - 2, "Old")
            MSFGdif.Row = MSFGdif.Rows - 1
            MSFGdif.Col = 0
            MSFGdif.RowSel = MSFGdif.Rows - 1
            MSFGdif.ColSel = MSFGdif.Cols - 3
            MSFGdif.CellForeColor = Color.Red
nextarmt_ln:
        Next Sr_Ln
        If flag_match = True Then
            ' The blank row is inserted at the same index after the heading, so it lands above the
            ' heading and separates this block from the one before.
            MSFGdif.AddItem("Deleted rows", Cntcol)
            MSFGdif.Row = Cntcol
            MSFGdif.Col = 0
            MSFGdif.CellFontBold = True
            MSFGdif.AddItem("", Cntcol)
        End If
        Cntcol = MSFGdif.Rows
        flag_match = False
        ' New-grid rows never paired with an old row are listed as new, in red, in the same way as
        ' the deleted rows.
        For arrstm_ln = HeadingRows To MsfgPR_New.Rows - 1
            If MsfgPR_New.get_TextMatrix(arrstm_ln, MsfgPR_New.Cols - 1) = "Completed" Then GoTo nextarstm_ln
            flag_mod = True
            flag_match = True
            MSFGdif.Rows += 1
            For arrper_ln = 0 To MsfgPR_New.Cols - 1
                MSFGdif.set_TextMatrix(MSFGdif.Rows - 1, arrper_ln, MsfgPR_New.get_TextMatrix(arrstm_ln, arrper_ln))
            Next
            MSFGdif.set_TextMatrix(MSFGdif.Rows - 1, MSFGdif.Cols - 1, CStr(arrstm_ln + 1))
            MSFGdif.set_TextMatrix(MSFGdif.Rows - 1, MSFGdif.Cols - 2, "New")
            MSFGdif.Row = MSFGdif.Rows - 1
            MSFGdif.Col = 0
            MSFGdif.RowSel = MSFGdif.Rows - 1
            MSFGdif.ColSel = MSFGdif.Cols - 3
            MSFGdif.CellForeColor = Color.Red
nextarstm_ln:
        Next arrstm_ln
        If flag_match = True Then
            MSFGdif.AddItem("New rows", Cntcol)
            MSFGdif.Row = Cntcol
            MSFGdif.Col = 0
            MSFGdif.CellFontBold = True
            MSFGdif.AddItem("", Cntcol)
        End If
        ' Fill style goes back to single cell, so later colour reads and sets act on one cell.
        MSFGdif.FillStyle = wingridCAERPV1.FlexFillStyleConstants.flexFillSingle
        ' The full-view switch set at the start is undone, and processformula is run again on the
        ' same settings row.
        If ay_First_part < 2020 Then
            If InStr(1, MSFGsw.get_TextMatrix(0, 13), "$%FULLVIEW$%", CompareMethod.Text) > 0 Then
                MSFGsw.set_TextMatrix(1, 6, "")
                rowsel = 0
                processformula(MSFGsw, rowsel, True, False, False, False, False, False, "", 0)
            End If
        Else
            MSFGsw.set_TextMatrix(0, 27, Replace(MSFGsw.get_TextMatrix(0, 27), "$%FULLVIEW$%YES$%FULLVIEW$%", ""))
            If ay_FULLVIEWcolno <> -1 Then
                rowsel = ay_FULLVIEWcolno
                processformula(MSFGsw, rowsel, True, False, False, False, False, False, "", 0)
            End If
        End If
        rowsel = rowselsave
        excelApp = xlWB.Application
        For j = 1 To 2
            ' And binds tighter than Or, so the Differences sheet needs flag_mod and the Matched
            ' sheet needs flaghidden.
            If j = 1 And flag_mod Or j = 2 And flaghidden Then
                ' Each sheet is added after the last existing worksheet.
                xlSheet = xlWB.Worksheets.add(After:=xlWB.Worksheets(xlWB.Worksheets.count))
                xlSheet.Name = IIf(j = 1, "Differences", "Matched")
                If j = 1 Then
                    MSFGcompare = MSFGdif
                Else
                    MSFGcompare = MSFGmatch
                End If
                With MSFGcompare
                    ReDim arrayold(.Rows - 1, .Cols - 1)
                    ' Union needs a starting range, so both colour sets start from one cell at
                    ' column Cols+10, outside the written block. That cell is cleared afterwards.
                    Cells_diff = xlSheet.Cells(1, .Cols + 10)
                    Cells_match = xlSheet.Cells(1, .Cols + 10)

                    ' The bold range starts as the whole heading block, so headings are bold even
                    ' without a bold flag on their grid cells.
                    Range_diff = xlSheet.Range(xlSheet.Cells(1, 1), xlSheet.Cells(HeadingRows, .Cols))
                    For Sr_Ln = 0 To .Rows - 1
                        For ay = 0 To .Cols - 1
                            ' A grid cell's colour and font can only be read after Row and Col
                            ' point at it.
                            .Row = Sr_Ln
                            .Col = ay
                            If .CellForeColor.Equals(Color.Blue) Then
                                'Writing modified rows in different color
                                Cells_diff = excelApp.Union(Cells_diff, xlSheet.Cells(Sr_Ln + 1, ay + 1))
                            ElseIf .CellForeColor.Equals(Color.Red) Then
                                'Writing deleted and new rows
                                Cells_match = excelApp.Union(Cells_match, xlSheet.Cells(Sr_Ln + 1, ay + 1))
                            End If
                            If .CellFontBold Then
                                'Writing heading in different format
                                Range_diff = excelApp.Union(Range_diff, xlSheet.Cells(Sr_Ln + 1, ay + 1))
                            End If
                            arrayold(Sr_Ln, ay) = .get_TextMatrix(Sr_Ln, ay)
                        Next ay
                    Next Sr_Ln
                    ' The whole block is written in one assignment from a 2-D array instead of
                    ' cell by cell.
                    xlSheet.Range(xlSheet.Cells(1, 1), xlSheet.Cells(1 + UBound(arrayold), 1 + UBound(arrayold, 2))).value = VB6.CopyArray(arrayold) 'Copying the new grid values into excel from the new array
                    'Writing differently formatted cells
                    Cells_diff.Font.color = ColorTranslator.ToOle(Color.Blue)
                    'Writing deleted and new rows
                    Cells_match.Font.color = ColorTranslator.ToOle(Color.Red)
                    'Writing heading in different format
                    Range_diff.Font.Bold = True

                    ' Clearing the seed cell removes the formatting the unions gave it.
                    xlSheet.Cells(1, .Cols + 10).Clear()
                    xlSheet.Cells(1, .Cols + 10).Clear()
                    ' Widths were collected last column first, so they are read back in reverse to
                    ' put the first visible column's width on Excel column 1.
                    For CNTLN = 0 To UBound(arrcolsnewgrid) 'Copying the column widths of the second sheet from the column widths of the first master sheet
                        xlSheet.columns(CNTLN + 1).columnwidth = arrcolsnewgrid(UBound(arrcolsnewgrid) - CNTLN)
                    Next CNTLN
                    xlSheet.Select()
                    ' Freezing with the cell below the headings selected keeps the heading rows in
                    ' view while scrolling.
                    xlSheet.Cells(HeadingRows + 1, 1).Select()
                    excelApp.ActiveWindow.FreezePanes = True
                    arrayold = Nothing
                End With
            End If
        Next j
        ' The temporary grids are taken off frmmain, and the references below are released.
        frmmain.Controls.Remove(frmmain.Controls("GST_PRGRIDSCOMPR_DIFF"))
        frmmain.Controls.Remove(frmmain.Controls("GST_PRGRIDSCOMPR_MATCH"))
        MSFGdif = Nothing
        MSFGmatch = Nothing
        excelApp = Nothing
        Cells_diff = Nothing
        Cells_match = Nothing
        Range_diff = Nothing
        arrayold = Nothing
        'entry of error in the error log file
        Exit Sub
' Restores rowsel, takes the temporary grids off frmmain, clears the full-view marker (from
' 2020) and logs the error with the procedure name.
L0:
        rowsel = rowselsave
        frmmain.Controls.Remove(frmmain.Controls("GST_PRGRIDSCOMPR_DIFF"))
        frmmain.Controls.Remove(frmmain.Controls("GST_PRGRIDSCOMPR_MATCH"))
        If ay_First_part >= 2020 Then
            MSFGsw.set_TextMatrix(0, 27, Replace(MSFGsw.get_TextMatrix(0, 27), "$%FULLVIEW$%YES$%FULLVIEW$%", ""))
        End If
        ' The message is the error description, then ten spaces, then the procedure name.
        errorstr = Err.Description & Space(10) & "GST_PRgrids_compare"
        logitwt = False
        msglog(errorstr, logitwt, True)
    End Sub
End Module
