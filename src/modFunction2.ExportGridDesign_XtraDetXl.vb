' Exports the layout of each grid section marked with "$%MOREDET_XL_SHEET$%" to its own worksheet
' in an open workbook. The "INTER" sheet gets identifying values in row 1 and, further down, the
' drop-down item lists. Each list gets a workbook name, and the detail sheet's list validation
' points to that name. Worksheets are taken by index, starting at 1 and moving to the next index
' for each marked section. Redraw, focus flags, the selected column and the progress bar are
' changed during the run and put back on both the normal exit and the error exit.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports System.Data.OleDb
Imports ADODB
Partial Module modFunction2
	
    ''' <summary>
    ''' Rows are scanned top to bottom. For each marked row, the code walks down to the section's
    ''' first detail row and builds the list ranges on "INTER". It then copies the visible rows from
    ''' the marked row up to that detail row into the next worksheet, with formats, widths,
    ''' validation and hidden columns. Visible grid columns map to consecutive sheet columns, so
    ''' sheet column 1 is the first grid column with a nonzero width.
    ''' </summary>
    Public Sub ExportGridDesign_XtraDetXl(ByRef msfg As AxwingridCAERPV1.Axwingrid, ByRef subwindowname As String, ByRef xlapp As Object, ByRef xlWB As Object, ByRef lstsalaryitems As WinListBox, ByRef PBExportDesign As ProgressBar)
        '-----------------------------------------------------------------------------------------------
        '17/09/2012 : To Export XtraDetail Xl Sheets Design format
        '-----------------------------------------------------------------------------------------------
        On Error GoTo LABELERR
        Dim colcount, xlrowcount, rowno1, xlcolcount As Integer
        Dim advancecollistformas() As String
        Dim colwidth As Integer
        Dim listpos() As listposition
        Dim listposcount As Integer
        Dim listItemNo As Integer
        Dim slistarray() As String
        Dim datavalidity As String
        Dim xlrowno, Excelcolcount As Integer
        Dim xliaddedrowscount As Integer
        Dim xlcolumncount, startrowno As Integer
        Dim listStartRow, listEndRow As Integer
        Dim xlSheetPosition As Integer
        Dim columnSelPos As Boolean
        Dim xlSheetHiddenCols() As String
        Dim xlSheetHiddenColsCount As Integer
        Dim xlcurrentsheet As Object
        Dim posStartFld, posEndFld As Integer
        Dim stmpHotList As String
        Dim oldProgressBarVisible As Boolean
        Dim gridfocussave As Boolean
        Dim chkBoxesCleared As Boolean


        slistarray = Nothing
        advancecollistformas = Nothing

        Dim oldnorwcl_chg As Byte
        ' The grid flags and the selected column are saved so that both exit paths can restore
        ' them.
        oldnorwcl_chg = no_rwcl_chg
        gridfocussave = Gridfocus
        oldProgressBarVisible = PBExportDesign.Visible
        Dim TempColSel As String
        TempColSel = colsel

        Dim sHotItemList As String

        Dim IntCol As Integer
        Dim rowno As Integer


        ' Cells A1 to E1 of "INTER" receive a fixed marker string, Fileversion_Info and three
        ' filemodule values, so the workbook carries them for a later read.
        xlcurrentsheet = xlWB.Worksheets("INTER")
        xlcurrentsheet.Cells(1, 1).value = "$WinSaralXtraDetXl$"
        xlcurrentsheet.Cells(1, 2).value = Fileversion_Info
        xlcurrentsheet.Cells(1, 3).value = filemodule.batchno
        xlcurrentsheet.Cells(1, 4).value = filemodule.AssYear
        xlcurrentsheet.Cells(1, 5).value = filemodule.CurStatus_Char

        'Hot enabled list implementation
        sHotItemList = Trim(msfg.TextMatrix(0, 27))
        ' Column 27 of row 0 may hold a list between "$%V$%" markers. The text between the first
        ' and last marker is appended to F1 as "#window$list|", so exports from different windows
        ' add up. Example: "x$%V$%A,B$%V$%" appends "#name$A,B|".
        IntCol = InStr(1, sHotItemList, "$%V$%", CompareMethod.Text)
        If IntCol > 0 Then
            sHotItemList = Mid(sHotItemList, (IntCol + Len("$%V$%")))
            sHotItemList = Mid(sHotItemList, 1, InStrRev(sHotItemList, "$%V$%", , CompareMethod.Text) - 1)
            xlcurrentsheet.Cells(1, 6).value = xlcurrentsheet.Cells(1, 6).value & "#" & subwindowname & "$" & sHotItemList & "|"
        End If

        'column count of xlinter sheet
        xlcolumncount = (TextUsedRangeRowCol(xlcurrentsheet, False, False, True, False) + 6)


        ' Both flags stay set while the code moves msfg.Row and msfg.Col many times; both exits
        ' restore the saved values.
        no_rwcl_chg = 1
        Gridfocus = True

        'desellect the check box
        SelectChkBoxesForXlImport(msfg, slistarray, False)
        ' The error path re-selects the check boxes only once this flag shows they were cleared.
        chkBoxesCleared = True

        ' Column 31 of row 1 holds the per-column widths separated by "\". With "-" or empty,
        ' advancecollistformas stays Nothing.
        If (Trim(msfg.TextMatrix(1, 31)) <> "-") And (Trim(msfg.TextMatrix(1, 31)) <> "") Then
            advancecollistformas = Split(Trim(msfg.TextMatrix(1, 31)), "\")
            If (Trim(msfg.TextMatrix(1, 31)) = "") Then
                listposcount = -1
            Else
                listposcount = UBound(advancecollistformas)
            End If
        End If

        xlrowcount = 0

        'this code is added for progress bar
        oldProgressBarVisible = PBExportDesign.Visible
        ' The bar is a quarter of the grid's width and 400 twips tall, placed from the grid's
        ' position and size. Its maximum equals the grid row count, which is the last value
        ' xlrowcount reaches.
        PBExportDesign.Value = 0
        PBExportDesign.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(msfg.Width) / 4)
        PBExportDesign.Height = VB6.TwipsToPixelsY(400)
        PBExportDesign.Top = VB6.TwipsToPixelsY((VB6.PixelsToTwipsY(msfg.Top) + VB6.PixelsToTwipsY(msfg.Height) - VB6.PixelsToTwipsY(PBExportDesign.Height)) / 2)
        PBExportDesign.Left = VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(msfg.Left) + VB6.PixelsToTwipsX(msfg.Width) - VB6.PixelsToTwipsX(PBExportDesign.Width)) / 2)
        PBExportDesign.Visible = True
        PBExportDesign.BringToFront()
        PBExportDesign.Maximum = (msfg.Rows)
        'this code is added for progress bar

        xliaddedrowscount = 1

        ' xlrowcount is also moved inside the body, to the section's first detail row, so the rows
        ' between a marked row and its detail rows are not scanned again for markers.
        While xlrowcount <= (msfg.Rows - 1)

            If InStr(1, msfg.TextMatrix(xlrowcount, 27), ("$%MOREDET_XL_SHEET$%"), CompareMethod.Text) > 0 Then

                'GET Template detial sheet position
                rowno1 = xlrowcount

                ' The worksheet is chosen by index xliaddedrowscount, which starts at 1 and grows
                ' by one per marked section.
                SetXlSheetVisibility(xlWB.Worksheets(xliaddedrowscount), -1)

                'GET first row no in one group of details row
                Do Until msfg.TextMatrix(xlrowcount, 9) = "0"
                    ' The walk stops at the first row whose column 9 is "0". If the marked row
                    ' itself has "0", it becomes the start row and no header rows are copied.
                    xlrowcount = xlrowcount + 1
                Loop
                startrowno = xlrowcount
                ' xlrowno is the row whose columns 11 and 15 decide the number formats; it
                ' defaults to the start row.
                xlrowno = startrowno

                If GST_Software = 1 Then
                    'does current row item group has a empty row
                    'to check is entire group has empty rows
                    modTB.checkForEmptyRows(msfg, False)
                    ' The search stays inside the group whose column 14 equals the start row's,
                    ' and takes the first row with the "±A±EMPTY±A±" marker in column 20. It stops
                    ' at the first row of another group.
                    For rowno = startrowno To (msfg.Rows - 1)
                        If (msfg.TextMatrix(rowno, 14) = msfg.TextMatrix(startrowno, 14)) Then
                            If InStr(1, msfg.TextMatrix(rowno, 20), "±A±EMPTY±A±", CompareMethod.Text) > 0 Then
                                xlrowno = rowno
                                Exit For
                            End If
                        Else
                            Exit For
                        End If
                    Next
                End If

                ' Excelcolcount counts the columns that receive a list and indexes listpos.
                Excelcolcount = 0

                'prepare for required data validation
                xlSheetPosition = 1
                ' xlSheetPosition counts visible grid columns from 1, so it equals the sheet
                ' column each grid column occupies. It grows even for columns without a list.
                xlcurrentsheet = xlWB.Worksheets("INTER")

                For colcount = 1 To (msfg.Cols - 1)

                    If msfg.ColWidth(colcount) > 0 Then
                        colsel = colcount
                        ' Each list starts one row below xlcolumncount, down column
                        ' xlSheetPosition of "INTER". Afterwards xlcolumncount rises to one past
                        ' the last written row. Example: xlcolumncount 10 and three items fill
                        ' rows 11 to 13; xlcolumncount becomes 14 and the next list starts at row
                        ' 15.
                        xlcolcount = xlcolumncount + 1
                        columnSelPos = True

                        'code is added on 24/06/00 to skip the detail 46 column input from xl import
                        'in 45 column mode
                        If InStr(1, msfg.TextMatrix(startrowno, 28), "ßLß" & colcount & "^", CompareMethod.Binary) > 0 Then columnSelPos = False

                        ' A list is built only when ThisColHasControl reports a "P" control for
                        ' this column in column 10 of the start row, and the column was not
                        ' excluded just above.
                        If ThisColHasControl(msfg.TextMatrix(startrowno, 10), "P", colcount, "", False) And columnSelPos Then

                            ReDim Preserve listpos(Excelcolcount)
                            ' selectfromlist fills lstsalaryitems for this cell. Each item is
                            ' trimmed and written left-aligned (-4131 is Excel's left alignment).
                            selectfromlist((msfg), "", lstsalaryitems, rssublist, startrowno, colcount, False, False, False, False)
                            listpos(Excelcolcount).col = xlSheetPosition
                            listStartRow = xlcolcount
                            For listItemNo = 0 To lstsalaryitems.Items.Count - 1
                                xlcurrentsheet.Cells(xlcolcount, xlSheetPosition).value = Trim(lstsalaryitems.Items(listItemNo))

                                'validation list storing - item 2 of the add method
                                If (InStr(1, lstsalaryitems.Items(listItemNo), ":", CompareMethod.Binary) > 0) Then
                                    ' An item containing ":" switches the column to the warning
                                    ' alert style 2, which accepts values outside the list.
                                    ' Otherwise the validation below uses stop style 1 and its
                                    ' default message.
                                    If listpos(Excelcolcount).AlertStyle = 0 Then
                                        listpos(Excelcolcount).AlertStyle = 2
                                        listpos(Excelcolcount).ErrorMessage = "Entered value is not found in the list!"
                                    End If
                                End If
                                xlcurrentsheet.Cells(xlcolcount, xlSheetPosition).HorizontalAlignment = -4131
                                xlcolcount = xlcolcount + 1
                            Next
                            listEndRow = xlcolcount - 1
                            'validation list storing
                            'add method - item 1 of the add method
                            xlWB.Names.Add(Name:="Sheet_" & xliaddedrowscount & "_ListCol_" & xlSheetPosition, RefersToR1C1:="=" & xlcurrentsheet.Name & "!R" & listStartRow & "C" & xlSheetPosition & ":R" & listEndRow & "C" & xlSheetPosition)
                            ' The name refers to this list's R1C1 range on "INTER". Its number is
                            ' the worksheet index, so names stay distinct across sections.
                            ' Example: worksheet 2, sheet column 3, rows 11 to 13 give
                            ' Sheet_2_ListCol_3 for INTER!R11C3:R13C3.
                            listpos(Excelcolcount).sourcename = "Sheet_" & xliaddedrowscount & "_ListCol_" & xlSheetPosition

                            'increment no of col under list
                            Excelcolcount = Excelcolcount + 1
                            If xlcolcount > xlcolumncount Then
                                xlcolumncount = xlcolcount
                            End If
                        End If
                        'increment listcol position
                        xlSheetPosition = xlSheetPosition + 1
                    End If
                Next


                'GET Template detial sheet position
                posStartFld = InStr(1, msfg.TextMatrix(rowno1, 27), ("$%MOREDET_XL_SHEET$%"), CompareMethod.Text)
                posEndFld = InStr(posStartFld + 1, msfg.TextMatrix(rowno1, 27), ("$%MOREDET_XL_SHEET$%"), CompareMethod.Text)
                ' The sheet name is the text between the first two "$%MOREDET_XL_SHEET$%" markers
                ' in column 27 of the marked row. It is also written to B1 and A3.
                stmpHotList = Mid(msfg.TextMatrix(rowno1, 27), (posStartFld + Len("$%MOREDET_XL_SHEET$%")), (posEndFld - posStartFld - Len("$%MOREDET_XL_SHEET$%")))

                'set xlcurrentsheet to added p75sheet
                xlcurrentsheet = xlWB.Worksheets(xliaddedrowscount)

                'chage the name of new sheet aupto PN form feed
                xlcurrentsheet.Name = stmpHotList

                'insert the UID and period and towards detail
                xlcurrentsheet.Cells(1, 1).value = Trim(subwindowname)
                ' Rows 1 and 2 are hidden later, so A1 and B1 only store values, while A3 shows
                ' the name.
                xlcurrentsheet.Cells(1, 2).value = stmpHotList
                xlcurrentsheet.Cells(3, 1).value = stmpHotList

                'columns to be hidden
                posStartFld = InStr(1, msfg.TextMatrix(rowno1, 27), ("$%MOREDET_XL_HIDECOLS$%"), CompareMethod.Text)
                posEndFld = InStr(posStartFld + 1, msfg.TextMatrix(rowno1, 27), ("$%MOREDET_XL_HIDECOLS$%"), CompareMethod.Text)
                ' Columns to hide are comma-separated sheet column numbers between the
                ' "$%MOREDET_XL_HIDECOLS$%" markers. Empty text sets the count to -1, so the
                ' hiding loop at the end does nothing.
                stmpHotList = Mid(msfg.TextMatrix(rowno1, 27), (posStartFld + Len("$%MOREDET_XL_HIDECOLS$%")), (posEndFld - posStartFld - Len("$%MOREDET_XL_HIDECOLS$%")))
                xlSheetHiddenCols = Split(stmpHotList, ",")
                If stmpHotList = "" Then
                    xlSheetHiddenColsCount = -1
                Else
                    xlSheetHiddenColsCount = UBound(xlSheetHiddenCols)
                End If

                ' The index is raised after the name and worksheet for this section are fixed, so
                ' the next marked section uses the following worksheet.
                xliaddedrowscount = xliaddedrowscount + 1
                'formating the cells of the entire sheet as text
                xlcurrentsheet.Cells.NumberFormat = "@"

                ' Header rows are written from sheet row 4 down, one sheet row per visible grid
                ' row.
                xlcolcount = 4

                For rowno = rowno1 To (startrowno - 1)
                    If msfg.RowHeight(rowno) > 0 Then

                        xlSheetPosition = 1

                        For colcount = 1 To (msfg.Cols - 1)
                            If msfg.ColWidth(colcount) > 0 Then

                                ' Column-wide settings are made once, on the first header row, and
                                ' are taken from the start row's cells.
                                If rowno = rowno1 Then
                                    msfg.Row = startrowno
                                    msfg.Col = colcount

                                    ' Grid alignments 0 to 2 map to Excel left (-4131), 3 to 5 to
                                    ' center (-4108), and the rest to right (-4152).
                                    If msfg.CellAlignment >= 0 And msfg.CellAlignment <= 2 Then
                                        xlcurrentsheet.columns(ExcelCol(xlSheetPosition) & ":" & ExcelCol(xlSheetPosition)).HorizontalAlignment = -4131
                                    ElseIf msfg.CellAlignment >= 3 And msfg.CellAlignment <= 5 Then
                                        xlcurrentsheet.columns(ExcelCol(xlSheetPosition) & ":" & ExcelCol(xlSheetPosition)).HorizontalAlignment = -4108
                                    Else
                                        xlcurrentsheet.columns(ExcelCol(xlSheetPosition) & ":" & ExcelCol(xlSheetPosition)).HorizontalAlignment = -4152
                                    End If

                                    'Code is added on 13/08/1999 to initialise user inputcells color from default
                                    If (checkwhetherinputexists(msfg, startrowno, colcount) = -1) Then
                                        ' A column gets grey fill (ColorIndex 15) when
                                        ' checkwhetherinputexists returns -1 for the start row's
                                        ' cell.
                                        xlcurrentsheet.columns(xlSheetPosition).Interior.ColorIndex = 15
                                    End If

                                    colsel = msfg.Col

                                    ' A leading N, M, J or B in the result gives a whole-number
                                    ' format with right alignment, and D a date format. Other
                                    ' codes keep the sheet-wide text format.
                                    datavalidity = checkfordatavalidity(Trim(msfg.TextMatrix(xlrowno, 11)), Trim(msfg.TextMatrix(xlrowno, 15)), -1)

                                    If Mid(Trim(datavalidity), 1, 1) = "N" OrElse Mid(Trim(datavalidity), 1, 1) = "M" OrElse Mid(Trim(datavalidity), 1, 1) = "J" OrElse Mid(Trim(datavalidity), 1, 1) = "B" Then
                                        xlcurrentsheet.columns(ExcelCol(xlSheetPosition) & ":" & ExcelCol(xlSheetPosition)).NumberFormat = "0"
                                        xlcurrentsheet.columns(xlSheetPosition).HorizontalAlignment = -4152
                                    ElseIf Mid(Trim(datavalidity), 1, 1) = "D" Then
                                        xlcurrentsheet.columns(ExcelCol(xlSheetPosition) & ":" & ExcelCol(xlSheetPosition)).NumberFormat = "[$-409]d/mmm/yyyy;@"
                                    End If

                                    ' Widths are read from advancecollistformas at index
                                    ' colcount-1, or colcount-31 from column 30 on. After scaling
                                    ' by 28.43/3000 the value is stored in an Integer and rounded:
                                    ' 1500 gives 14.215, stored as 14.
                                    If colcount >= 30 Then
                                        colwidth = Val(advancecollistformas(colcount - 31))
                                    Else
                                        colwidth = Val(advancecollistformas(colcount - 1))
                                    End If
                                    colwidth = ((colwidth * 28.43) / 3000)
                                    xlcurrentsheet.Cells(xlcolcount, xlSheetPosition).columnwidth = colwidth

                                    ' Row 2 records each sheet column's grid column number,
                                    ' linking sheet columns back to grid columns after hidden grid
                                    ' columns are skipped.
                                    xlcurrentsheet.Cells(2, xlSheetPosition).value = colcount
                                End If

                                msfg.Row = rowno
                                msfg.Col = colcount

                                ' Each header cell gets grey fill, font ColorIndex 9, the grid
                                ' text, and the alignment of its own grid cell.
                                xlcurrentsheet.Cells(xlcolcount, xlSheetPosition).Interior.ColorIndex = 15
                                xlcurrentsheet.Cells(xlcolcount, xlSheetPosition).Font.ColorIndex = 9
                                xlcurrentsheet.Cells(xlcolcount, xlSheetPosition).value = msfg.TextMatrix(rowno, colcount)

                                If msfg.CellAlignment >= 0 And msfg.CellAlignment <= 2 Then
                                    xlcurrentsheet.Cells(xlcolcount, xlSheetPosition).HorizontalAlignment = -4131
                                ElseIf msfg.CellAlignment >= 3 And msfg.CellAlignment <= 5 Then
                                    xlcurrentsheet.Cells(xlcolcount, xlSheetPosition).HorizontalAlignment = -4108
                                Else
                                    xlcurrentsheet.Cells(xlcolcount, xlSheetPosition).HorizontalAlignment = -4152
                                End If

                                xlSheetPosition = xlSheetPosition + 1
                            End If

                        Next colcount

                        'to display the details in which the option is selected
                        If rowno = rowno1 Then
                            ' Column A of the first copied row gets font ColorIndex 11.
                            xlcurrentsheet.Cells(xlcolcount, 1).Font.ColorIndex = 11
                        End If

                        ' Only visible grid rows take a sheet row, so hidden rows leave no gaps.
                        xlcolcount = xlcolcount + 1

                    End If
                Next rowno

                ' Rows 1 and 2 hold the stored values as text and are hidden.
                xlcurrentsheet.Range(xlcurrentsheet.rows(1), xlcurrentsheet.rows(2)).NumberFormat = "@"
                xlcurrentsheet.Range(xlcurrentsheet.rows(1), xlcurrentsheet.rows(2)).EntireRow.Hidden = True
                ' The row just below the headers gets zero height; it is later filled with "-"
                ' across the used columns.
                xlcurrentsheet.Cells(xlcolcount, xlSheetPosition).rowheight = 0

                ' The sheet is selected first because FreezePanes acts on the active window.
                ' Freezing at column B of the first data row keeps the headers and column A in
                ' view.
                xlcurrentsheet.Select()
                xlcurrentsheet.Range("B" & (xlcolcount + 1)).Select()
                xlapp.Application.ActiveWindow.FreezePanes = True
                xlcurrentsheet.Range("A" & (xlcolcount + 1)).Select()

                ' C1 keeps the first data row number and D1 the section's group key from column 14
                ' of the start row.
                xlcurrentsheet.Cells(1, 3).value = xlcolcount + 1
                xlcurrentsheet.Cells(1, 4).value = Trim(msfg.TextMatrix(startrowno, 14))

                ' Each list column is validated from the zero-height row down to row 25000. Type 3
                ' is a list whose source is the workbook name made earlier; any previous
                ' validation is deleted first.
                If Excelcolcount > 0 Then
                    Excelcolcount = 0
                    For Excelcolcount = 0 To UBound(listpos)
                        With xlcurrentsheet.Range(ExcelCol(listpos(Excelcolcount).col) & xlcolcount & ":" & ExcelCol(listpos(Excelcolcount).col) & 25000).validation
                            .delete()
                            .add(Type:=CByte(3), AlertStyle:=IIf(listpos(Excelcolcount).AlertStyle <> 0, listpos(Excelcolcount).AlertStyle, CByte(1)), Operator:=CByte(1), Formula1:="=" & listpos(Excelcolcount).sourcename)
                            .IgnoreBlank = True
                            .InCellDropdown = True
                            .InputTitle = ""
                            .ErrorTitle = ""
                            .InputMessage = ""
                            .ErrorMessage = IIf(listpos(Excelcolcount).ErrorMessage <> "", listpos(Excelcolcount).ErrorMessage, "Please select from the list.")
                            .ShowInput = True
                            .ShowError = True
                        End With
                    Next
                End If
                ' Clearing listpos lets the next section start with an empty set of list columns.
                listpos = Nothing

                ' After the column loop, xlSheetPosition is one past the last used column, so this
                ' fills the four columns to its right with a fixed color.
                xlcurrentsheet.Range(xlcurrentsheet.columns(xlSheetPosition), xlcurrentsheet.columns(xlSheetPosition + 3)).Interior.color = 15853019
                xlcurrentsheet.Range(xlcurrentsheet.Cells(xlcolcount, 1), xlcurrentsheet.Cells(xlcolcount, xlSheetPosition)).value = "'-"

                ' Val turns each entry into a column number to hide.
                For Excelcolcount = LBound(xlSheetHiddenCols) To xlSheetHiddenColsCount
                    xlcurrentsheet.columns(Val(xlSheetHiddenCols(Excelcolcount))).EntireColumn.Hidden = True
                Next

            End If

            xlrowcount = xlrowcount + 1
            ' The bar tracks xlrowcount, which jumps ahead when a section's header rows are
            ' skipped.
            PBExportDesign.Value = xlrowcount

        End While

        ' On the normal exit the bar is filled and its earlier visibility restored.
        PBExportDesign.Value = PBExportDesign.Maximum
        PBExportDesign.Visible = oldProgressBarVisible

        'selecting list item icons
        SelectChkBoxesForXlImport(msfg, slistarray, True)
        ' The check boxes are re-selected from slistarray before it is released.
        slistarray = Nothing

        ' colsel is restored from the string copy taken at the start.
        colsel = CShort(TempColSel)
        msfg.Redraw = True
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Arrow
        no_rwcl_chg = oldnorwcl_chg
        Gridfocus = gridfocussave
        SetBackFocus(msfg)
        xlcurrentsheet = Nothing
        Exit Sub
' The error exit restores the same state as the normal exit. It then logs the message with this
' procedure's name and re-selects the check boxes only if they were cleared.
LABELERR:
        msfg.Redraw = True
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Arrow
        no_rwcl_chg = oldnorwcl_chg
        xlcurrentsheet = Nothing
        Gridfocus = gridfocussave
        PBExportDesign.Visible = oldProgressBarVisible
        colsel = CShort(TempColSel)
        msglog(Err.Description & Space(10) & "ExportGridDesign_XtraDetXl", False, True)
        If chkBoxesCleared Then SelectChkBoxesForXlImport(msfg, slistarray, True)

    End Sub
  
End Module
