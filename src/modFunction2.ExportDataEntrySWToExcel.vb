' Copies the detail rows behind one summary row of a source grid into a temporary grid and writes
' them to Excel worksheets. The detail grid is added to a control array on frmmain or frmfbt,
' filled from the source grid, formatted, and passed to ExportDataEntryValuesToExcel. For a single
' export it makes one new sheet with a back-link, and records that link in clxnHyperLinks. For an
' all-month export it finds or creates one sheet per category, or one fixed-name sheet. The grid
' is unloaded from the same form it was loaded on, both on success and in the error handler.
Imports Microsoft.VisualBasic.Compatibility
Imports System.Math
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports ADODB

Partial Module modFunction2

    ''' <summary>
    ''' Exports the detail rows behind summary row mainRow into worksheets of mainCell's workbook.
    ''' Rows are first copied into a grid added to a control array, which is unloaded on every
    ''' exit. Any error jumps to SW, where it is logged.
    ''' </summary>
    Public Sub ExportDataEntrySWToExcel(ByRef Maingrid As AxwingridCAERPV1.Axwingrid, ByRef mainCell As Object, ByRef mainRow As Integer, ByRef clxnHyperLinks As Collection, Optional ByVal gstallmonthexport As Boolean = False, Optional ByVal Gstcurmonth As String = "", Optional ByVal pb As System.Windows.Forms.ProgressBar = Nothing, Optional ByVal amendmentsexport As Boolean = False, Optional ByVal OnlyHeaderExport As Boolean = False, Optional ByVal Smonth As Integer = 0)
        On Error GoTo SW

        Dim shtNamesplit() As String, gridid As Integer, ExcelSheetCount As Integer, AddRows As Integer
        Dim j As Integer, k As Integer, L As Integer, colscount As Integer, gridobj As AxwingridCAERPV1.Axwingrid, colscount1 As Integer
        Dim shtNM As String = "", xlsht As Object, gstfilterstr As String, amendmentcategorylist As String, amendmentcategory As String, gstfilterAllmonths As String
        Dim tr_colname As String, xy As Boolean, RowNodeValue As String

        xlsht = Nothing
        gstfilterstr = ""
        amendmentcategorylist = ""
        amendmentcategory = ""
        ' The form that hosts the temporary grid depends on GST_Software and gstallmonthexport,
        ' and both unload blocks repeat the same choice.
        If GST_Software = 1 Then
            If gstallmonthexport Then
                If OnlyHeaderExport Then
                    xy = False
                    RowNodeValue = ay_First_part
                    ' The list is read as comma-separated name^month entries, such as
                    ' GSTR1_HSN^May, chosen by getArgColVal for the year in ay_First_part.
                    gstfilterAllmonths = Trim(getArgColVal(RowNodeValue, "#2020$GSTR1_CRDR_NonRecon^Aug,GSTR1_CRDR^Aug|#2021$GSTR1_HSN^May|"))
                    tr_colname = Trim(Maingrid.TextMatrix(mainRow, 17))
                    ' The key in column 17 is cut at its first "+". If it has no "+", Mid gets a
                    ' length of -1 and raises an error before any grid is loaded, so the handler
                    ' unloads nothing.
                    tr_colname = Trim(Mid(tr_colname, 1, InStr(1, tr_colname, "+") - 1))
                    If InStr(1, "," & gstfilterAllmonths, "," & tr_colname & "^", CompareMethod.Text) > 0 Then
                        gstfilterAllmonths = Mid("," & gstfilterAllmonths, InStr(1, "," & gstfilterAllmonths, "," & tr_colname & "^", CompareMethod.Text) + Len("," & tr_colname & "^"))
                        If InStr(1, gstfilterAllmonths, ",") > 0 Then
                            gstfilterAllmonths = Mid(gstfilterAllmonths, 1, InStr(1, gstfilterAllmonths, ",") - 1)
                        End If
                        gstfilterAllmonths = RetrunMonthNumber(gstfilterAllmonths)
                        ' For months 5 to 12, export goes ahead when Smonth is at or past that
                        ' month or below 4. With Aug (8), Smonth 9 or 2 passes and Smonth 5 stops
                        ' the export. For any other month, Smonth must be both at least that month
                        ' and below 4.
                        If (Val(gstfilterAllmonths) > 4 And Val(gstfilterAllmonths) <= 12) Then
                            If Smonth >= Val(gstfilterAllmonths) Or Smonth < 4 Then
                                xy = True
                            End If
                        Else
                            If Smonth >= Val(gstfilterAllmonths) And Smonth < 4 Then
                                xy = True
                            End If
                        End If
                    End If
                    If Not xy Then
                        Exit Sub
                    End If
                End If
                ' Each call appends a new grid one past the array's current upper bound, so
                ' earlier grids are not reused.
                gridid = My.Forms.frmmain.MsfgInter.UBound + 1
                My.Forms.frmmain.MsfgInter.Load(CShort(gridid))
                My.Forms.frmmain.MsfgInter(gridid).Name = getArrayGridname(My.Forms.frmmain.MsfgInter(gridid).Name, gridid)
                gridobj = My.Forms.frmmain.MsfgInter(gridid)
            Else
                gridid = My.Forms.frmfbt.MsfgInter.UBound + 1
                My.Forms.frmfbt.MsfgInter.Load(CShort(gridid))
                My.Forms.frmfbt.MsfgInter(gridid).Name = getArrayGridname(My.Forms.frmfbt.MsfgInter(gridid).Name, gridid)
                gridobj = My.Forms.frmfbt.MsfgInter(gridid)
            End If
        Else
            gridid = My.Forms.frmmain.MsfgInter.UBound + 1
            My.Forms.frmmain.MsfgInter.Load(CShort(gridid))
            My.Forms.frmmain.MsfgInter(gridid).Name = getArrayGridname(My.Forms.frmmain.MsfgInter(gridid).Name, gridid)
            gridobj = My.Forms.frmmain.MsfgInter(gridid)

        End If

        ' The grid starts with no rows or columns, so its columns come only from the child grid
        ' load calls below.
        gridobj.Rows = 0
        gridobj.Cols = 0

        tr_colname = Trim(Maingrid.TextMatrix(mainRow, 17))
        If GST_Software <> 1 Then
            If ay_First_part > 2018 Then
                For j = mainRow + 1 To (Maingrid.Rows - 1)
                    If Maingrid.TextMatrix(j, 0) = tr_colname Then
                        ' The sub-window column count is the text before "\" in column 31 of the
                        ' first later row whose column 0 equals the full key. For "12\x" it is 12.
                        totalsubwindowcolumns = Val(Trim(Mid(Trim(Maingrid.TextMatrix(j, 31)), 1, InStr(1, Trim(Maingrid.TextMatrix(j, 31)), "\") - 1)))
                        Exit For
                    End If
                Next j
            End If

            My.Forms.frmforms.child_grid_load(gridobj)
        End If

        ''''''SWIINVOICES
        With gridobj
            If GST_Software = 1 Then
                For j = mainRow + 1 To (Maingrid.Rows - 1)
                    If Maingrid.TextMatrix(j, 0) = tr_colname Then
                        totalsubwindowcolumns = Val(Trim(Mid(Trim(Maingrid.TextMatrix(j, 31)), 1, InStr(1, Trim(Maingrid.TextMatrix(j, 31)), "\") - 1)))
                        child_grid_load_new(gridobj, gstallmonthexport)
                        Exit For
                    End If
                Next j
            End If

            colscount = .Cols
            colscount1 = Maingrid.Cols
            ' Rows are scanned from the bottom. The scan stops at the first row whose column 0 has
            ' no "+", or at the first non-matching row once something has been copied, so only one
            ' contiguous block of matching rows is taken.
            For j = (Maingrid.Rows - 1) To 1 Step -1
                If InStr(1, Maingrid.TextMatrix(j, 0), "+") = 0 Then Exit For
                If Maingrid.TextMatrix(j, 0) = tr_colname Then
                    ''''''''It is necessary sincei it is first Row
                    .AddItem("")
                    ' Each match is written into row 0 with column 0 blanked. Only columns that
                    ' exist in both grids are copied, and each copied row is formatted as a sub
                    ' row.
                    If colscount > 0 Then .TextMatrix(0, 0) = ""
                    For k = 1 To (colscount - 1)
                        If Not (k < colscount1) Then Exit For
                        .TextMatrix(0, k) = Maingrid.TextMatrix(j, k)
                    Next k

                    formatgrid(gridobj, 0, "SUB")
                Else
                    If .Rows > 0 Then Exit For
                End If
            Next j
        End With
        ' From here on the key is only the part before "+", so "ABC+1" becomes "ABC". It serves as
        ' the fallback sheet name and the amendment lookup key.
        tr_colname = Trim(Mid(tr_colname, 1, InStr(1, tr_colname, "+") - 1))
        SetColWidth(gridobj, 0)
        If gstallmonthexport = False Then

            showrowswhilefromulaprocess(gridobj, 0, gridobj.Rows - 1)
        End If
        If gstallmonthexport = False Then
            xlsht = mainCell.Parent.Parent.Worksheets.add(After:=mainCell.Parent.Parent.Worksheets(mainCell.Parent.Parent.Worksheets.count))
            ' Sheet-name sources are tried in order: the XLSHNM marker in column 20, then the
            ' XLFXD marker in column 27, then the ±E± marker in cleaned column 20. The last two
            ' apply only when GST_Software is 1.
            If InStr(1, gridobj.TextMatrix(0, 20), "±$%XLSHNM$%", CompareMethod.Text) > 0 Then
                shtNM = Trim(midstr("MIDSTR(" & gridobj.TextMatrix(0, 20) & ",,±$%XLSHNM$%,,±$%XLSHNM$%,,0"))
            Else
                If GST_Software = 1 And InStr(1, gridobj.TextMatrix(0, 27), "$%XLFXD$%", CompareMethod.Text) > 0 Then
                    shtNM = Trim(midstr("MIDSTR(" & gridobj.TextMatrix(0, 27) & ",,$%XLFXD$%,,$%XLFXD$%,,0"))
                Else
                    If GST_Software = 1 And InStr(1, remove_imported_sw_identity(gridobj.TextMatrix(0, 20)), "±E±", CompareMethod.Text) > 0 Then
                        shtNM = Trim(midstr("MIDSTR(" & remove_imported_sw_identity(gridobj.TextMatrix(0, 20)) & ",,±E±,,±E±,,0"))
                    End If
                End If
            End If
            If shtNM = "" Then
                shtNM = tr_colname
            End If
            ' Each listed character is removed from the name before the conflict check, which may
            ' change shtNM before it is assigned.
            shtNM = findall_and_replace(shtNM, "/\:?*""<>|", "")
            Call CheckForSheetNameConflict(xlsht, xlsht.Parent, shtNM)
            xlsht.Name = shtNM
            ExportDataEntryValuesToExcel(gridobj, xlsht, True, , False, "", -1, "", "")

            ' Single quotes in the sheet name are doubled so the reference stays valid for quoted
            ' sheet names. An empty address makes it a link within the workbook.
            xlsht.Hyperlinks.add(Anchor:=xlsht.Cells(1, 1), address:="", SubAddress:="'" & Replace(mainCell.Parent.Name, "'", "''") & "'!" & mainCell.address, TextToDisplay:="Back to """ & mainCell.Parent.Name & """")
            xlsht.Cells(1, 1).VerticalAlignment = -4108
            xlsht.Cells(1, 1).HorizontalAlignment = -4131

            ' Each entry pairs the source cell with the new sheet's A1 reference, so the caller
            ' can later link forward to the sheet.
            clxnHyperLinks.Add(New Object() {mainCell, "'" & Replace(xlsht.Name, "'", "''") & "'!" & xlsht.Cells(1, 1).address})

        Else

            If amendmentsexport Then
                getamendmentcolnum(tr_colname, "", amendmentcategory)
                ' An amendment category is used only if searchforcategory finds it in the grid. It
                ' then overrides the fixed-sheet route below.
                If amendmentcategory <> "" Then
                    If searchforcategory(gridobj, amendmentcategory, 0, 0) > 0 Then
                        amendmentcategorylist = amendmentcategory
                    End If
                End If
            End If

            If InStr(1, gridobj.TextMatrix(0, 27), "$%XLFXD$%", CompareMethod.Text) > 0 And amendmentcategorylist = "" Then
                shtNM = Trim(midstr("MIDSTR(" & gridobj.TextMatrix(0, 27) & ",,$%XLFXD$%,,$%XLFXD$%,,0"))
                ' FindXLSheet either returns an existing sheet in xlsht, or the sheet is appended
                ' at the end of the workbook and named.
                If Not FindXLSheet(mainCell.Parent.Parent, xlsht, shtNM, tr_colname) Then

                    xlsht = mainCell.Parent.Parent.Worksheets.add(After:=mainCell.Parent.Parent.Worksheets(mainCell.Parent.Parent.Worksheets.count))

                    CheckForSheetNameConflict(xlsht, xlsht.Parent, shtNM)
                    xlsht.Name = shtNM
                End If

                ExportDataEntryValuesToExcel(gridobj, xlsht, True, pb, False, "", -1, "", "", False, gstallmonthexport, "", Gstcurmonth, "", tr_colname, amendmentsexport, OnlyHeaderExport, Smonth)

            Else
                If amendmentcategorylist = "" Then
                    amendmentcategorylist = GetFlexRowCategories(gridobj, 0, gridobj.Rows - 1, "")
                End If
                ' Split of an empty string gives one empty element. ExcelSheetCount -1 therefore
                ' keeps the loop from running, and no sheet is written.
                shtNamesplit = Split(amendmentcategorylist, ";")

                If amendmentcategorylist = "" Then
                    ExcelSheetCount = -1
                Else
                    ExcelSheetCount = UBound(shtNamesplit)
                End If
                For AddRows = LBound(shtNamesplit) To ExcelSheetCount
                    shtNM = ""
                    ' Starting just above the category row, the scan walks up to row 0 for the
                    ' first ±X± marker in column 20. Every row index it visits is appended to
                    ' gstfilterstr, which is not cleared between categories.
                    For L = searchforcategory(gridobj, shtNamesplit(AddRows), 0, 0) - 1 To 0 Step -1
                        gstfilterstr = gstfilterstr & "," & L
                        If InStr(1, gridobj.TextMatrix(L, 20), "±X±", CompareMethod.Text) > 0 Then
                            shtNM = Trim(gridobj.TextMatrix(L, 20))
                            ' The name is the text between the first two ±X± markers, after any
                            ' "|". For "a±X±P|Sales±X±" it is "Sales".
                            shtNM = Mid(shtNM, InStr(1, shtNM, "±X±", CompareMethod.Text) + Len("±X±"))
                            shtNM = Mid(shtNM, 1, InStr(1, shtNM, "±X±", CompareMethod.Text) - 1)
                            If InStr(1, shtNM, "|") > 0 Then
                                shtNM = Mid(shtNM, (InStr(1, shtNM, "|") + 1))
                            End If
                            Exit For
                        End If
                    Next L
                    If shtNM = "" Then shtNM = tr_colname
                    If Not FindXLSheet(mainCell.Parent.Parent, xlsht, shtNM, shtNamesplit(AddRows)) Then

                        xlsht = mainCell.Parent.Parent.Worksheets.add(After:=mainCell.Parent.Parent.Worksheets(mainCell.Parent.Parent.Worksheets.count))

                        CheckForSheetNameConflict(xlsht, xlsht.Parent, shtNM)
                        xlsht.Name = shtNM

                    Else
                        If GST_Software = 1 Then
                            If gstallmonthexport Then
                                If Not OnlyHeaderExport Then
                                    RowNodeValue = ay_First_part
                                    gstfilterAllmonths = Trim(getArgColVal(RowNodeValue, "#2020$GSTR1_CRDR_NonRecon^Aug,GSTR1_CRDR^Aug|#2021$GSTR1_HSN^May|"))
                                    If InStr(1, "," & gstfilterAllmonths, "," & tr_colname & "^", CompareMethod.Text) > 0 Then
                                        ' Entry count is commas plus one. With two entries and
                                        ' SheetsInNewWorkbook of 1, a reused sheet at index 3 or
                                        ' lower is moved to the end.
                                        If xlsht.Index <= Val(CStr(Len(gstfilterAllmonths) - Len(Replace(gstfilterAllmonths, ",", "")))) + 1 + xlsht.Application.SheetsInNewWorkbook Then
                                            xlsht.Move(After:=mainCell.Parent.Parent.Worksheets(mainCell.Parent.Parent.Worksheets.count))
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                    ' Each category's rows go to its own sheet, along with the collected row
                    ' filter, the month values and the trimmed key.
                    ExportDataEntryValuesToExcel(gridobj, xlsht, True, pb, False, "", -1, "", shtNamesplit(AddRows), False, gstallmonthexport, gstfilterstr, Gstcurmonth, "", tr_colname, amendmentsexport, OnlyHeaderExport, Smonth)
                Next AddRows
            End If
        End If

        If GST_Software = 1 Then
            If gstallmonthexport Then
                ' The grid's index is looked up again from the object, so the unload hits the same
                ' array slot that was loaded.
                My.Forms.frmmain.MsfgInter.Unload(CShort(GetGridIndex(gridobj)))
            Else
                My.Forms.frmfbt.MsfgInter.Unload(CShort(GetGridIndex(gridobj)))
            End If
        Else
            My.Forms.frmmain.MsfgInter.Unload(CShort(GetGridIndex(gridobj)))
        End If
        xlsht = Nothing
        Exit Sub
SW:
        ' Errors are logged, not raised, so the caller gets no exception and may find no new sheet
        ' or link.
        RowNodeValue = Err.Description & Space(10) & "ExportDataEntrySWToExcel"
        xy = False
        msglog(RowNodeValue, xy)
        ' The check skips unloading when the error came before a grid was loaded.
        If Not gridobj Is Nothing Then
            If GST_Software = 1 Then
                If gstallmonthexport Then
                    My.Forms.frmmain.MsfgInter.Unload(CShort(GetGridIndex(gridobj)))
                Else
                    My.Forms.frmfbt.MsfgInter.Unload(CShort(GetGridIndex(gridobj)))
                End If
            Else
                My.Forms.frmmain.MsfgInter.Unload(CShort(GetGridIndex(gridobj)))
            End If
        End If
    End Sub

End Module
