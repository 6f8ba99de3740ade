' Exports one grid to a free Excel worksheet as a data-entry sheet and can then read it back. Grid
' rows marked with $%XLFXD$% become sheet rows from row 7 down, and their visible input columns
' become sheet columns from column 6. The shared INTER sheet and hidden rows 1–5 hold the metadata
' that the import reads. Global grid state (rowsel, colsel, frow, no_rwcl_chg, Gridfocus) and any
' temporary full-view formula pass are changed during the export. Both the normal exit and ProcErr
' put them back.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Module modFunction2
    ''' <summary>
    ''' msfg is written only by the full-view passes, which are undone at the end. xlShSub receives
    ''' the finished sheet only when fromGroupExport is set. MainSheetXlRow of -1 and a blank
    ''' SubwindowIndex leave their metadata cells empty.
    ''' </summary>
    Public Sub ExportGridDesign_Fxd(ByRef msfg As AxwingridCAERPV1.Axwingrid, ByRef subwindowname As String, ByVal xlapp As Object, ByVal xlWB As Object, ByRef ExportExistingData As Boolean, ByRef lstsalaryitems As WinListBox, Optional ByRef fromDataEntryMain As Boolean = False, Optional ByRef fromGroupExport As Boolean = False, Optional ByRef xlShSub As Object = Nothing, Optional ByVal MainSheetXlRow As Integer = -1, Optional ByVal SubwindowIndex As String = "", Optional ByVal for_3ceb As Boolean = False)
        Dim i As Integer
        Dim tablesheetindex As Integer
        Dim Xlrow As Integer
        Dim Xlcol As Integer
        Dim mdrow As Boolean
        Dim tbsplit() As String
        Dim tbcount As Integer
        Dim datavaltext As String
        Dim completeflag As Boolean
        On Error GoTo ProcErr
        Dim ary() As String
        ' Keeps the entry value of no_rwcl_chg, which is set to 1 during the export and restored
        ' on both exit paths.
        Dim focusborderhide As Byte = no_rwcl_chg
        Dim samecaptionlink As String = ""
        Dim cs As Byte
        Dim ab As Integer
        Dim CurRowCaptions As Integer
        Dim lastrow As Integer
        Dim listrow As Integer
        Dim sr As Integer
        Dim colid() As String
        Dim Values() As Boolean
        Dim col() As Boolean
        Dim sbwidth() As Integer
        Dim OldFcol As Integer
        Dim xlRowValue As Integer
        Dim show As Boolean
        Dim SaveFrow As Integer
        Dim rowspname As String
        Dim xlScrCompacity As Boolean
        Dim ColorIndex1 As Double
        Dim ColorIndex2 As Double
        Dim fullview As Boolean
        Dim ColWidth As Integer
        Dim tbparentcellvalue As String
        Dim xlSheet As Object
        Dim xlInterSheet As Object
        ' ab stays -1 unless a full-view row is found, and both restore paths skip the formula
        ' re-run in that case.
        ab = -1
        Dim saveGridfocus As Boolean = Gridfocus
        Dim chkSelected As Boolean = False
        Dim fullviewApplied As Boolean = False
        ' -1 tells the error handler that frow has not yet been replaced, so it must not restore
        ' it.
        OldFcol = -1
        ReDim colid(msfg.Cols - 1)
        ReDim Values(msfg.Cols - 1)
        ReDim col(msfg.Cols - 1)
        ReDim sbwidth(msfg.Cols - 1)
        ' Remembers Excel's screen-updating state so both exit paths can restore it after the
        ' sheet is built with updating off.
        xlScrCompacity = xlapp.ScreenUpdating
        xlapp.ScreenUpdating = False
        Dim tmprow As Integer
        Dim tmpcol As String
        tmpcol = colsel
        tmprow = rowsel
        ' For group exports of a grid flagged $%SW_FLOW$% in row 0 column 27, the sub-window
        ' formulas run once before anything is read.
        If (GST_Software = 1 Or for_3ceb = True) Then
            If fromGroupExport And InStr(1, msfg.TextMatrix(0, 27), "$%SW_FLOW$%", vbTextCompare) > 0 Then
                processformulasub(msfg, 0, False)
            End If
        End If
        ' Full view has two forms. With GST_Software 1 and a year part before 2020, cell (1,6) is
        ' marked and row 0's formula is run. Otherwise the marker is appended to (0,27) and the
        ' formula runs on the row that searchforindex finds. Both forms are reversed at the end.
        If GST_Software = 1 And ay_First_part < 2020 Then
            If InStr(1, msfg.TextMatrix(0, 13), "$%FULLVIEW$%", vbTextCompare) > 0 Then
                msfg.TextMatrix(1, 6) = "$%FULLVIEW$%"
                fullviewApplied = True
                SaveFrow = rowsel
                rowsel = 0
                processformula(msfg, rowsel, True, False, False, False, False, False, "", 0)

                rowsel = SaveFrow

            End If
        Else

            'fullview
            If InStr(1, msfg.TextMatrix(0, 27), "$%ApplyFullView$%", vbTextCompare) > 0 Then
                msfg.TextMatrix(0, 27) = msfg.TextMatrix(0, 27) & "$%FULLVIEW$%YES$%FULLVIEW$%"
                fullviewApplied = True
                ' The full-view row caption is read from (0,27) under the key ApplyFullView, which
                ' is the marker with its two-character delimiters stripped by Mid(…, 3, Len - 4).
                CurRowCaptions = CShort(getSpaceColSpecialStringValues(msfg.TextMatrix(0, 27), Mid("$%ApplyFullView$%", 3, Len("$%ApplyFullView$%") - 4), 0))
                ab = searchforindex(msfg, CurRowCaptions, 0, 0, False, 1, "")
                If Not ab = -1 Then
                    SaveFrow = rowsel
                    rowsel = ab

                    processformula(msfg, rowsel, True, False, False, False, False, False, "", 0)

                    rowsel = SaveFrow
                End If
            End If
        End If
        ' show decides the mode. When it is true, row 2 receives IDs from colid, columns flagged
        ' in col are skipped, and sbwidth supplies widths missing from the grid's stored width
        ' list.
        show = prepare_for_id_based_xlimport(msfg, 0, colid, Values, col, sbwidth)
        ' Takes the first worksheet whose code name starts with SHDATA and whose A1 is blank, and
        ' leaves the last two sheets out of the search.
        For i = 1 To xlWB.Worksheets.count - 2
            If InStr(1, xlWB.Worksheets(i).codename, "SHDATA", vbTextCompare) = 1 Then
                If Trim(xlWB.Worksheets(i).Cells(1, 1).value) = "" Then
                    tablesheetindex = i
                    Exit For
                End If
            End If
        Next

        xlSheet = xlWB.Worksheets(tablesheetindex)
        xlInterSheet = xlWB.Worksheets("INTER")
        ' The INTER sheet is formatted as text so that the version, batch and year values are
        ' stored exactly as written.
        xlInterSheet.Cells.NumberFormat = "@"
        xlInterSheet.Cells(1, 1).value = "$WiNsArAlXlImPoRt$"
        xlInterSheet.Cells(1, 2).value = Fileversion_Info
        xlInterSheet.Cells(1, 3).value = batchno
        xlInterSheet.Cells(1, 4).value = AssYear
        xlInterSheet.Cells(1, 5).value = CurStatus_Char
        Dim spacesInTextMatrix As String
        Dim tempInt As Integer
        If fromDataEntryMain Then
            i = 1
        Else
            i = 0
        End If
        ' Takes the text between the first and last $%V$% markers. For example, "a$%V$%x,y$%V$%b"
        ' gives "x,y", and cell 6 then gains "#Sub1$x,y|" for a sub-window named Sub1. Each
        ' exported grid appends its own entry.
        spacesInTextMatrix = Trim(msfg.TextMatrix(i, 27))
        tempInt = InStr(1, spacesInTextMatrix, "$%V$%", vbTextCompare)
        If (tempInt > 0) Then
            spacesInTextMatrix = Mid(spacesInTextMatrix, tempInt + Len("$%V$%"))
            spacesInTextMatrix = Mid(spacesInTextMatrix, 1, InStrRev(spacesInTextMatrix, "$%V$%", , vbTextCompare) - 1)
            xlInterSheet.Cells(1, 6).value = xlInterSheet.Cells(1, 6).value & "#" & subwindowname & "$" & spacesInTextMatrix & "|"
        End If
        If ay_First_part >= 2021 Then
            xlInterSheet.Cells(1, 7).value = "1"
        End If
        no_rwcl_chg = 1
        Gridfocus = True
        ' Called with False here and with True on both exit paths. ary carries whatever is needed
        ' between the two calls, and chkSelected tells the error handler whether the second call
        ' is due.
        SelectChkBoxesForXlImport(msfg, ary, False)
        chkSelected = True
        'with subwindow name given in column of masterwindow Check if column exist and any subform is attached to it.

        If fromDataEntryMain Then
            If Trim(msfg.TextMatrix(2, 31)) <> "-" And Trim(msfg.TextMatrix(2, 31)) <> "" Then

                tbsplit = Split(Trim(msfg.TextMatrix(2, 31)), "\")
                If Trim(msfg.TextMatrix(2, 31)) = "" Then
                    tbcount = -1
                Else
                    tbcount = UBound(tbsplit)
                End If
            End If
        Else
            If Trim(msfg.TextMatrix(1, 31)) <> "-" And Trim(msfg.TextMatrix(1, 31)) <> "" Then

                tbsplit = Split(Trim(msfg.TextMatrix(1, 31)), "\")
                If Trim(msfg.TextMatrix(1, 31)) = "" Then
                    tbcount = -1
                Else
                    tbcount = UBound(tbsplit)
                End If
            End If
        End If

        ' Workbooks from Excel version 12 or later get one pair of interior colours and older ones
        ' get another. ColorIndex2 fills the sentinel row and column and ColorIndex1 fills the
        ' XlCendcmd range.
        If xlSheet.Application.version >= 12 Then
            ColorIndex2 = 15921906
            ColorIndex1 = 15663103
        Else
            ColorIndex2 = 12632256
            ColorIndex1 = 13434879
        End If

        Dim Xlcmd, XlCols, XlCendcmd, XlCends, xlRownocmd, xlRowno, xlTopcmd As Object


        ' Every range variable starts as the same scratch cell past the grid's last column, so
        ' each Union that extends it has a non-empty start. The scratch cell is cleared once
        ' formatting is applied.
        Xlcmd = xlSheet.Cells(1, msfg.Cols + 15)
        XlCols = xlSheet.Cells(1, msfg.Cols + 15)
        XlCendcmd = xlSheet.Cells(1, msfg.Cols + 15)
        XlCends = xlSheet.Cells(1, msfg.Cols + 15)
        xlRownocmd = xlSheet.Cells(1, msfg.Cols + 15)
        xlRowno = xlSheet.Cells(1, msfg.Cols + 15)
        xlTopcmd = xlSheet.Cells(1, msfg.Cols + 15)

        Dim rowcount As Integer = 0
        Dim r1 As Integer = 7

        'Hide all existing sheets
        SetXlSheetVisibility(xlSheet, -1)
        ' The sheet name comes from the XLFXD value in row 0 column 27. CheckForSheetNameConflict
        ' is called before the rename, which would fail if the name were already in use.
        rowspname = getSpaceColSpecialStringValues(msfg.TextMatrix(rowcount, 27), "XLFXD", 0)
        CheckForSheetNameConflict(xlSheet, xlWB, rowspname)
        xlSheet.Name = rowspname
        If fromGroupExport Then xlShSub = xlSheet

        xlSheet.Cells.NumberFormat = "@"

        xlSheet.Cells.rowheight = 15

        'Set column reference in column of excel for each row of flexgrid
        'And add visibility parameters for  each cell and disable data entry if no access
        xlSheet.Range(xlSheet.rows(1), xlSheet.rows(4)).Insert(Shift:=-4121)
        xlSheet.Range(xlSheet.rows(1), xlSheet.rows(5)).EntireRow.Hidden = True
        xlSheet.Range(xlSheet.columns(1), xlSheet.columns(5)).EntireColumn.Hidden = True
        xlSheet.rows(6).rowheight = 27.75


        ' Row 1 metadata: sub-window name, sheet name, first data row (7), the $%XLFXD$% marker,
        ' and optionally the main-sheet row (column 7) and sub-window index (column 8). Column 9
        ' later gets the first input cell's address.
        xlSheet.Cells(1, 1).value = Trim(subwindowname)
        xlSheet.Cells(1, 2).value = rowspname
        xlSheet.Cells(1, 3).value = 7
        xlSheet.Cells(1, 4).value = "$%XLFXD$%"
        If Not MainSheetXlRow = -1 Then
            xlSheet.Cells(1, 7).value = MainSheetXlRow
        End If
        If Trim(SubwindowIndex) <> "" Then
            xlSheet.Cells(1, 8).value = Trim(SubwindowIndex)
        End If

        OldFcol = frow

        ' frow is set to each grid row in turn because the formula and format helpers called below
        ' read it.
        Do While Not rowcount > msfg.Rows - 1
            frow = rowcount
            'when headsettingcolumn have $%XLFXD$% string  export to xl(only)
            If InStr(1, msfg.TextMatrix(rowcount, 27), "$%XLFXD$%", vbTextCompare) > 0 Then
                fullview = False
                If InStr(1, msfg.TextMatrix(rowcount, 27), "$%XPRTRW2XL$%", vbTextCompare) > 0 Then
                    fullview = True
                Else
                    ' A row is exported when it carries $%XPRTRW2XL$% or when its column-22
                    ' formula does not evaluate to HIDE (case-insensitive).
                    If UCase(Trim(get_result_from_formula(msfg, msfg.TextMatrix(rowcount, 22)))) <> "HIDE" Then
                        fullview = True
                    End If
                End If

                If fullview Then
                    rowsel = rowcount

                    ' Despite its name, Xlrow is the Excel column. It restarts at 6 for each grid
                    ' row, so every sheet row lines its visible grid columns up from column 6.
                    Xlrow = 6

                    ' The first row for dropdown list values is the INTER sheet's used-range
                    ' result plus 6. The values are written into the target sheet below the data,
                    ' in the cell's own column.
                    xlRowValue = get_TextUsedRangeRowCol(xlInterSheet, False, False, True, False) + 6

                    completeflag = False
                    For Xlcol = 1 To msfg.Cols - 1
                        ' Only columns with a positive grid width take an Excel column. In show
                        ' mode, columns flagged in col are also skipped, so the header IDs and
                        ' widths stay in step with what was written.
                        If msfg.ColWidth(Xlcol) > 0 Then
                            mdrow = True
                            If show Then
                                If col(Xlcol) = True Then
                                    mdrow = False
                                End If
                            End If
                            If mdrow = True Then
                                'moved here for new xl import
                                colsel = Xlcol

                                datavaltext = checkfordatavalidity(Trim(msfg.TextMatrix(rowcount, 11)), Trim(msfg.TextMatrix(rowcount, 15)), -1)


                                ' Input cells get a row-2 header (colid in show mode, otherwise
                                ' the grid column number) and numeric formatting. Existing data is
                                ' copied into them only when ExportExistingData is set. Cells
                                ' without input only receive their non-blank grid text as a label.
                                If checkwhetherinputexists(msfg, rowcount, Xlcol) <> -1 Then
                                    If show Then
                                        xlSheet.Cells(2, Xlrow).value = colid(Xlcol)
                                    Else
                                        xlSheet.Cells(2, Xlrow).value = Xlcol
                                    End If
                                    Call FormatExcelNumeric(msfg, xlSheet, Xlrow, datavaltext, r1)
                                    completeflag = True

                                    If ExportExistingData = True And Not Trim(msfg.TextMatrix(rowcount, Xlcol)) = "" Then
                                        xlSheet.Cells(r1, Xlrow).value = msfg.TextMatrix(rowcount, Xlcol)

                                    End If
                                    ' The first input cell's address is kept, written to row 1
                                    ' column 9, and selected at the end.
                                    If samecaptionlink = "" Then
                                        samecaptionlink = xlSheet.Cells(r1, Xlrow).address
                                    End If
                                Else
                                    If Not Trim(msfg.TextMatrix(rowcount, Xlcol)) = "" Then
                                        xlSheet.Cells(r1, Xlrow).value = msfg.TextMatrix(rowcount, Xlcol)
                                    End If
                                End If

                                GetXlCellFormat_DataEntryExport(msfg, rowcount, Xlcol, r1, Xlrow, xlSheet, Xlcmd, XlCols, XlCendcmd, XlCends, xlRownocmd, xlRowno, "", "")
                                ' For columns with a "P" control, the list items are loaded,
                                ' written down the column, and named
                                ' "Sheet_<index>_ListRowCol_<row>_<col>" (for example
                                ' Sheet_3_ListRowCol_7_6). That name feeds a list validation (Type
                                ' 3, Operator 1) on the cell.
                                If ThisColHasControl(msfg.TextMatrix(rowcount, 10), "P", Xlcol, "", False) Then

                                    selectfromlist(msfg, "", lstsalaryitems, rssublist, rowcount, Xlcol, False, False, False, False)

                                    listrow = xlRowValue
                                    cs = 0
                                    tbparentcellvalue = ""
                                    'dropdown validation on excel

                                    For sr = 0 To lstsalaryitems.Items.Count - 1
                                        xlSheet.Cells(listrow, Xlrow).value = Trim(lstsalaryitems.Items(sr))
                                        ' A list item containing ":" changes the alert style from
                                        ' 1 (stop) to 2 (warning), so values outside the list can
                                        ' still be kept. The error text is set to match.
                                        If InStr(1, lstsalaryitems.Items(sr), ":") > 0 Then
                                            If cs = 0 Then
                                                cs = 2
                                                tbparentcellvalue = "Entered value is not found in the list!"
                                            End If
                                        End If
                                        listrow = listrow + 1
                                    Next sr

                                    lastrow = listrow - 1

                                    ' -4131 is xlLeft, applied to the written list values.
                                    xlSheet.Range(xlSheet.Cells(xlRowValue, Xlrow), xlSheet.Cells(lastrow, Xlrow)).HorizontalAlignment = -4131

                                    xlWB.Names.add(Name:="Sheet_" & tablesheetindex & "_ListRowCol_" & r1 & "_" & Xlrow _
                                                   , RefersToR1C1:="=" & xlSheet.Name & "!R" & xlRowValue & "C" & Xlrow & ":R" & lastrow & "C" & Xlrow)
                                    With xlSheet.Cells(r1, Xlrow).Validation
                                        .Delete()
                                        .add(Type:=CByte(3), _
                                             AlertStyle:=IIf(cs <> 0, cs, CByte(1)), _
                                             Operator:=CByte(1), _
                                             Formula1:="=Sheet_" & tablesheetindex & "_ListRowCol_" & r1 & "_" & Xlrow)
                                        .IgnoreBlank = True
                                        .InCellDropdown = True
                                        .InputTitle = ""
                                        .ErrorTitle = ""
                                        .InputMessage = ""
                                        .ErrorMessage = IIf(tbparentcellvalue <> "", tbparentcellvalue, "Please select from the list.")
                                        .ShowInput = True
                                        .ShowError = True
                                    End With

                                End If
                                ' Widths are taken only while the first data row (7) is being
                                ' written. Stored widths are in hundredths: 1500 becomes 15. In
                                ' show mode, a stored width of 0 falls back to sbwidth.
                                If r1 = 7 Then

                                    If Xlcol >= 30 Then
                                        ColWidth = Val(tbsplit(Xlcol - 31))
                                    Else
                                        ColWidth = Val(tbsplit(Xlcol - 1))
                                    End If
                                    If ColWidth = 0 And show Then
                                        ColWidth = sbwidth(Xlcol)
                                    End If
                                    ColWidth = ColWidth / 100
                                    xlSheet.columns(Xlrow).ColumnWidth = ColWidth

                                End If
                                Xlrow = Xlrow + 1
                            End If
                        End If
                    Next Xlcol
                    ' Column 1 gets the row key from grid column 8 only when the row had at least
                    ' one input cell. r1 still advances for every exported row.
                    If completeflag Then
                        xlSheet.Cells(r1, 1).value = msfg.TextMatrix(rowcount, 8)
                    End If
                    r1 = r1 + 1

                End If
            End If
            rowcount = rowcount + 1
        Loop
        frow = OldFcol
        ' The LASTROW and LASTCOL sentinels mark the end of the data rows and columns for the
        ' import. The ranges beside them are shaded with ColorIndex2.
        xlSheet.Cells(r1, 1).value = "LASTROW"
        xlSheet.Cells(2, Xlrow).value = "LASTCOL"

        XlCols = xlSheet.Application.Union(XlCols, xlSheet.Range(xlSheet.Cells(r1, 1), xlSheet.Cells(r1, Xlrow)), xlSheet.Range(xlSheet.Cells(7, Xlrow), xlSheet.Cells(r1, Xlrow)))

        Xlcmd.Font.Bold = True
        XlCols.Interior.color = ColorIndex2
        XlCendcmd.Interior.color = ColorIndex1

        ' -4152, -4108 and -4131 are xlRight, xlCenter and xlLeft.
        XlCends.HorizontalAlignment = -4152
        xlRownocmd.HorizontalAlignment = -4108
        xlRowno.HorizontalAlignment = -4131


        xlSheet.Cells(1, msfg.Cols + 15).Clear()
        If Not samecaptionlink = "" Then
            xlSheet.Cells(1, 9).value = samecaptionlink
            xlSheet.Select()
            xlSheet.Range(samecaptionlink).Select()
        End If


        colsel = tmpcol
        rowsel = tmprow

        ' Redraw is set back to True here and in ProcErr.
        msfg.Redraw = True

        Cursor.Current = System.Windows.Forms.Cursors.Arrow

        no_rwcl_chg = focusborderhide
        Gridfocus = saveGridfocus
        If Not fromGroupExport Then SetBackFocus(msfg)

        ' Restores the checkbox state selected before the export, then undoes the full-view change
        ' the same way it was applied.
        SelectChkBoxesForXlImport(msfg, ary, True)
        ary = Nothing
        If (GST_Software = 1 And ay_First_part < 2020) Then
            If InStr(1, msfg.TextMatrix(0, 13), "$%FULLVIEW$%", vbTextCompare) > 0 Then
                msfg.TextMatrix(1, 6) = ""
                SaveFrow = rowsel
                rowsel = 0
                processformula(msfg, rowsel, True, False, False, False, False, False, "", 0)

                rowsel = SaveFrow
            End If
        Else
            ' In show mode, the column loop undoes the full view: columns flagged in Values that
            ' have a positive sbwidth are set back to zero width.
            If show Then
                For i = LBound(sbwidth) To UBound(sbwidth)
                    If Values(i) = True Then
                        If sbwidth(i) > 0 Then
                            msfg.ColWidth(i) = 0
                        End If
                    End If
                Next
            Else
                ' Otherwise the appended $%FULLVIEW$%YES$%FULLVIEW$% marker is removed. The
                ' full-view row's formula is re-run so the grid returns to its normal layout.
                msfg.TextMatrix(0, 27) = Replace(msfg.TextMatrix(0, 27), "$%FULLVIEW$%YES$%FULLVIEW$%", "")
                If Not ab = -1 Then
                    SaveFrow = rowsel
                    rowsel = ab

                    processformula(msfg, rowsel, True, False, False, False, False, False, "", 0)

                    rowsel = SaveFrow
                End If
            End If

        End If
        ' Restores screen updating and releases the COM range and sheet references. The arrays are
        ' also reset to Nothing.
        xlapp.ScreenUpdating = xlScrCompacity
        xlSheet = Nothing
        Xlcmd = Nothing
        XlCols = Nothing
        XlCendcmd = Nothing
        XlCends = Nothing
        xlRownocmd = Nothing
        xlRowno = Nothing
        xlTopcmd = Nothing
        colid = Nothing
        Values = Nothing
        col = Nothing
        sbwidth = Nothing
        Exit Sub


' Restores the same globals as the normal exit and logs the error with the procedure name. It
' repeats the checkbox and full-view undo only when those steps had already run, as shown by
' chkSelected and fullviewApplied.
ProcErr:

        xlapp.ScreenUpdating = xlScrCompacity
        msfg.Redraw = True

        Cursor.Current = System.Windows.Forms.Cursors.Arrow
        no_rwcl_chg = focusborderhide
        colsel = tmpcol
        rowsel = tmprow
        If Not OldFcol = -1 Then frow = OldFcol
        xlSheet = Nothing
        Gridfocus = saveGridfocus
        Dim myerror = Err.Description & Space(10) & "ExportGridDesign_Fxd"
        msglog(myerror, False, True)
        If chkSelected Then SelectChkBoxesForXlImport(msfg, ary, True)
        If fullviewApplied Then
            If (GST_Software = 1 And ay_First_part < 2020) Then
                msfg.TextMatrix(1, 6) = ""
                SaveFrow = rowsel
                rowsel = 0
                processformula(msfg, rowsel, True, False, False, False, False, False, "", 0)
                rowsel = SaveFrow
            ElseIf Not show Then
                msfg.TextMatrix(0, 27) = Replace(msfg.TextMatrix(0, 27), "$%FULLVIEW$%YES$%FULLVIEW$%", "")
                If Not ab = -1 Then
                    SaveFrow = rowsel
                    rowsel = ab
                    processformula(msfg, rowsel, True, False, False, False, False, False, "", 0)
                    rowsel = SaveFrow
                End If
            End If
        End If
    End Sub
End Module
