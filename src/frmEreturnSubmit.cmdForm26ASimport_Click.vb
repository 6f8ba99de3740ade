' Reads a downloaded Form 26AS text file and either imports its data into the main form's tables
' or copies it out for an Excel export, guided by a rules grid. The file is read into a temporary
' intermediate grid and passed to Add_Form26as_BackendData, which fills a section grid and the
' rulesGrid; formatForm26AS_Grid then builds form26ASgrid. Rows whose start column holds a dash
' are paired with a matching row and both are removed. Each section's start and end rows are
' copied into the rules grid, and the PAN and assessment year are checked. For each selected
' table, existing rows are deleted and a key-down event is sent to MSFG1_KeyDownEvent_proc, which
' shares filemodule.rowsel, colsel and SwRowNumLoopIndx with this loop; every exit path re-enables
' the popup's buttons.
#Region "Imports"
Imports System.Windows.Forms
#End Region

Partial Friend Class frmEreturnSubmit
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' bResult, xlapp and bPartASectionValueNull are ByRef outputs or shared objects. bResult is
    ''' set to False on a PAN or year mismatch, a blank Part A section, a missing checkbox choice,
    ''' or an error. bPartASectionValueNull is set only in quarter mode with TDS checked. xlapp is
    ''' used only when ExportSWtoExcel is 1. When IS_ERI_Import is True, form26ASgrid is not added
    ''' here. ExtractedTxtFileName is only passed on to formatForm26AS_Grid.
    ''' </summary>
    Sub cmdForm26ASimport_Click(ByVal ExtractedTxtFileName As String, Optional ByRef bResult As Boolean = True, Optional ByRef xlapp As Object = Nothing, Optional ByRef bPartASectionValueNull As Boolean = False, Optional ByRef IS_ERI_Import As Boolean = False)
        ' bImproperFormat is raised when a dash row finds no partner. bImportDone is raised once
        ' any table's import has been started, and it picks which closing message is shown.
        Dim bQuarterBased As Boolean, bDataFound As Boolean, bImproperFormat As Boolean, bImportDone As Boolean
        Dim DateOfDepositCol As Integer
        ' bUserDeclined keeps the "no data available" message from appearing after the user has
        ' refused a deletion prompt. bRemarksDash records that some dash row had "-" in its
        ' Remarks column.
        Dim bUserDeclined As Boolean, bRemarksDash As Boolean
        ' From here on, any runtime error jumps to Err_Handler. The handler unloads the
        ' intermediate grids, removes the added grid controls and restores the saved selection.
        On Error GoTo Err_Handler
        ' Filled by splitting rules grid columns 8 and 9 on ":". Index N of each array forms one
        ' start/end pair, so both columns must hold the same number of entries.
        Dim arrEndRows() As String
        Dim EndRowsCount As Integer
        Dim arrStartRows() As String
        Dim StartRowsCount As Integer
        ' Set when form26ASgrid grows past the row or cell limits checked below. When set for
        ' assessment year 2022 or later, all range, validation and import work is skipped.
        Dim bGridLimitExceeded As Boolean
        Dim aycol As Integer
        Dim aycoldata As String
        Dim pancol As Integer, TempGridIndx As Integer, EndRow As Integer
        Dim bHasRows As Boolean
        ' Filled only for Excel export when the file's year matches the software. The date becomes
        ' part of the new workbook's name.
        Dim FileCreationDate As String = ""
106:    frmVbBrowserPopUp.PicUserBtns(3).Enabled = False
        ' The export icon is disabled for the whole run. Each return path, the Remove_Grids block
        ' and the error handler turn it back on.
        frmVbBrowserPopUp.imgXlExport.Enabled = False
        Dim bProceed As Boolean, bLastRowHasData As Boolean
        Dim grdForm26AS As AxwingridCAERPV1.Axwingrid
        Dim rowIdx As Integer, StartCol As Integer, rowA As Integer
        ' Set by formatForm26AS_Grid. The value 3 aborts straight to cleanup. The values 1 and 2
        ' only add extra text to the final message in the direct-import task for assessment year
        ' 2023 or later.
        Dim FormatResult As Byte
        Dim rowIdx2 As Integer, StartIdx As Integer, PartCEndRow As Integer, PartCStartRow As Integer
        Dim SelfAssessmentdataImportMsg As String, CurrValue As String
        Dim bColsMatch As Boolean
        Dim arrDashCols() As String
        Dim DashColsCount As Integer
        Dim arrDashColIndxs() As Integer
        Dim dashIdx As Integer
        Dim ConfirmMsg As String
        ' Receives the lines read by FileReadWrite. Its upper bound matches the 25 passed to that
        ' call.
        Dim arrFileData(25) As String
        Dim PanInForm26 As String
        Dim PartACount As Integer
        Dim bKeyColsMatch As Boolean
        Dim arrKeyCols() As String
        Dim KeyColsCount As Integer
        Dim arrKeyColIndxs() As Integer
        Dim keyIdx As Integer, rowC As Integer, InterGridIndx As Integer
        Dim RemarksValue As String
        Dim RemarksCol As Integer, cmpRow As Integer
        Dim SortCols As String
        Dim arrSortCols() As String
        Dim SortColsCount As Integer, PanRow As Integer
        Dim grdRules As AxwingridCAERPV1.Axwingrid
        Dim StartRow As Integer
        Dim sSwName As String = ""
145:    ConfirmMsg = ""
170:    SelfAssessmentdataImportMsg = ""
172:    FormatResult = 0
        ' These counters are reset before the Part A count and the grid-limit check further down.
        bGridLimitExceeded = False
        rowA = 0
        PartACount = 0
        Dim TableName As String
        Dim SwRowNumLocal As Integer
        Dim TanSpaceColdata As String
        Dim colnum As Integer, tempcolsel As Integer
173:
        ' The caller's selection in the main grid is saved here. It is put back on the early exits
        ' and in Err_Handler, because the import loop moves filemodule.rowsel and colsel onto each
        ' table's row.
        Dim temprowsel As Integer = filemodule.rowsel
174:    tempcolsel = filemodule.colsel
        Dim ProperCaseColdata As String
        Dim rangeIdx As Integer, rulesRow As Integer, partARow As Integer, ruleRow2 As Integer
        ' Bound only when exporting. It gets a full copy of form26ASgrid before sorting and TAN
        ' spacing change that grid.
        Dim Msfg26ASTempDetailed As AxwingridCAERPV1.Axwingrid
        Dim SectionCol As Integer
        Dim SwIndex As String, TemplatePath As String

187:    If filemodule.ExportSWtoExcel = 0 Then
188:        If Not modTB.UnlockWithMsg(frmmain, 4, False, False) Then
194:            frmVbBrowserPopUp.PicUserBtns(3).Enabled = True
                ' No grids have been created yet on this exit, so re-enabling the buttons is the
                ' only cleanup needed.
                frmVbBrowserPopUp.imgXlExport.Enabled = True
195:            Exit Sub
            End If
        End If
198:    If frmVbBrowserPopUp.Optquarter.Checked Then
            ' The value is passed to Add_Form26as_BackendData. The same Optquarter option also
            ' gates the Part A blank-section check below.
            bQuarterBased = True
        End If

218:    TempGridIndx = frmmain.MsfgInter.UBound + 1
219:    frmmain.MsfgInter.Load(TempGridIndx)
        ' The newly loaded control-array element is renamed through getArrayGridname using its
        ' index. This keeps it from clashing with other loaded MsfgInter elements.
        frmmain.MsfgInter(TempGridIndx).Name = modFunction3.getArrayGridname(frmmain.MsfgInter(TempGridIndx).Name, TempGridIndx)
220:    frmmain.MsfgInter(TempGridIndx).Rows = 0
221:    frmmain.MsfgInter(TempGridIndx).Cols = 0

224:    InterGridIndx = frmmain.MsfgInter.UBound + 1
225:    frmmain.MsfgInter.Load(InterGridIndx)
        ' This second intermediate grid holds one row per section. Later code reads column 0 as
        ' the section id, column 1 as the sort columns, 2 as the key columns and 3 as the dash
        ' columns. Column 4 holds arguments, and columns 5 and 6 hold the section's start and end
        ' rows in form26ASgrid.
        frmmain.MsfgInter(InterGridIndx).Name = modFunction3.getArrayGridname(frmmain.MsfgInter(InterGridIndx).Name, InterGridIndx)
226:    frmmain.MsfgInter(InterGridIndx).Rows = 0
227:    frmmain.MsfgInter(InterGridIndx).Cols = 0

232:    If Not ModFilter.addGridControl(frmmain, "rulesGrid") Then
            ' Both intermediate grids are unloaded here because they were already loaded before
            ' the rules grid failed to be added.
            frmmain.MsfgInter.Unload(TempGridIndx)
            frmmain.MsfgInter.Unload(InterGridIndx)
233:        filemodule.rowsel = temprowsel
234:        filemodule.colsel = tempcolsel
235:        frmVbBrowserPopUp.fraFrm26ASDwnLd.Visible = False
236:        frmVbBrowserPopUp.PicUserBtns(3).Enabled = True
            ' The error handler is not used on this path, so the rowsel/colsel restore and the
            ' button state are undone by hand.
            frmVbBrowserPopUp.imgXlExport.Enabled = True
237:        Exit Sub
        End If

239:    If IS_ERI_Import = False Then
245:        If Not ModFilter.addGridControl(frmmain, "form26ASgrid") Then
                ' The rulesGrid was added successfully before this point, so it must also be
                ' removed when form26ASgrid cannot be added.
                frmmain.MsfgInter.Unload(TempGridIndx)
                frmmain.MsfgInter.Unload(InterGridIndx)
                RemoveGridControl("rulesGrid")
246:            filemodule.rowsel = temprowsel
247:            filemodule.colsel = tempcolsel
248:            frmVbBrowserPopUp.fraFrm26ASDwnLd.Visible = False
249:            frmVbBrowserPopUp.PicUserBtns(3).Enabled = True
                ' This exit leaves nothing loaded behind: both MsfgInter elements and the
                ' rulesGrid are removed above.
                frmVbBrowserPopUp.imgXlExport.Enabled = True
250:            Exit Sub
            End If
            ' For assessment year 2022 or later, islimited is switched off on the newly added
            ' grid. The row-count checks further down apply to the same years.
            If filemodule.ay_First_part >= 2022 Then
                CObj(frmmain.Controls("form26ASgrid")).islimited = False
            End If
        End If

        ' The detailed copy grid is needed only in export mode, where the unsorted data is copied
        ' into it before formatting.
        If filemodule.ExportSWtoExcel > 0 Then
            ' Unlike the other early exits, this one does not unload the two MsfgInter elements or
            ' remove the rulesGrid and form26ASgrid.
            If Not ModFilter.addGridControl(frmmain, "Msfg26ASTempDetailed") Then
                filemodule.rowsel = temprowsel
                filemodule.colsel = tempcolsel
                frmVbBrowserPopUp.fraFrm26ASDwnLd.Visible = False
                frmVbBrowserPopUp.PicUserBtns(3).Enabled = True
                frmVbBrowserPopUp.imgXlExport.Enabled = True
                Exit Sub
            End If
            ' Same islimited switch as for form26ASgrid, applied to the export copy.
            If filemodule.ay_First_part >= 2022 Then
                CObj(frmmain.Controls("Msfg26ASTempDetailed")).islimited = False
            End If
        End If

        'read the downloaded Form 26AS text file into the temporary grid
259:    If Not modTB.FileReadWrite(filemodule.curdir1 & "\miscdb\Form26AS.txt", True, 25, "", "RA", arrFileData, "", frmmain.MsfgInter(TempGridIndx), "", "", False, False, "cmdForm26ASimport_Click", False, Nothing) Then
            ' If the text file cannot be read, everything added so far is torn down in reverse
            ' order. The selection is restored and the popup buttons are re-enabled.
            frmmain.MsfgInter.Unload(TempGridIndx)
            frmmain.MsfgInter.Unload(InterGridIndx)
            If filemodule.ExportSWtoExcel > 0 Then
                RemoveGridControl("Msfg26ASTempDetailed")
            End If
            RemoveGridControl("form26ASgrid")
            RemoveGridControl("rulesGrid")
            filemodule.rowsel = temprowsel
            filemodule.colsel = tempcolsel
            frmVbBrowserPopUp.fraFrm26ASDwnLd.Visible = False
            frmVbBrowserPopUp.PicUserBtns(3).Enabled = True
            frmVbBrowserPopUp.imgXlExport.Enabled = True
            Exit Sub
        End If
        ' This call consumes the raw file grid and fills the section grid and the rulesGrid. The
        ' code after it unloads the raw grid and removes row 0 from both filled grids, so it
        ' expects each to start with a row that is not data.
        modFunction4.Add_Form26as_BackendData(IS_ERI_Import, TempGridIndx, InterGridIndx, bQuarterBased, False, "")

282:    frmmain.MsfgInter.Unload(TempGridIndx)
285:    frmmain.MsfgInter(InterGridIndx).RemoveItem(0)
286:    CObj(frmmain.Controls("rulesGrid")).RemoveItem(0)
289:    CObj(frmmain.Controls("rulesGrid")).cols = 10

        'remove the last row of the rules grid when it is blank
293:    bLastRowHasData = False
295:    grdRules = frmmain.Controls("rulesGrid")
        ' The loop variable walks columns here, not rows. The rules grid was widened to 10 columns
        ' just before. If any cell in the last row is non-blank, the row is kept; an all-blank
        ' last row is removed.
        For rowIdx = 0 To CObj(frmmain.Controls("rulesGrid")).cols - 1
296:        If Trim(grdRules.get_TextMatrix(grdRules.Rows - 1, rowIdx)) <> "" Then
297:            bLastRowHasData = True
298:            Exit For
            End If
        Next
302:    If Not bLastRowHasData Then
303:        grdRules.RemoveItem(grdRules.Rows - 1)
        End If

307:    CObj(frmmain.Controls("rulesGrid")).col = 0
308:    CObj(frmmain.Controls("rulesGrid")).Sort = wingridCAERPV1.FlexSortConstants.flexSortGenericAscending
309:    For rowIdx = 0 To CObj(frmmain.Controls("rulesGrid")).rows - 1
            ' Only the first rule carrying the #ForOnlyDateImport$YES| marker is handled (note the
            ' Exit For below). After the sort on column 0, that row is moved to the last position
            ' in its group of rows that share the same software name.
            If CObj(frmmain.Controls("rulesGrid")).get_TextMatrix(rowIdx, 5) <> "" Then
                If InStr(1, CObj(frmmain.Controls("rulesGrid")).get_TextMatrix(rowIdx, 5), "#ForOnlyDateImport$YES|", CompareMethod.Text) > 0 Then
                    ' The scan stops at the first row with a different name and steps back one
                    ' row. Example: rows 3 to 6 are named "X" and row 7 is not. The marker on row
                    ' 3 gives rowIdx2 = 7 - 1 = 6, so the row moves from 3 to 6.
                    For rowIdx2 = rowIdx + 1 To CObj(frmmain.Controls("rulesGrid")).rows - 1
                        If grdRules.get_TextMatrix(rowIdx, 0) <> grdRules.get_TextMatrix(rowIdx2, 0) Then
                            rowIdx2 = rowIdx2 - 1
                            Exit For
                        End If
                    Next
                    ' When no later row differs, the For loop finishes with its counter one past
                    ' the limit, which equals Rows. It is therefore clamped to the last row index.
                    If rowIdx2 = grdRules.Rows Then
                        rowIdx2 = grdRules.Rows - 1
                    End If
                    ' If the marked row is already last in its group, nothing is moved. Otherwise
                    ' it is moved so that the first row of the group, which the import loop reads
                    ' for start and end rows, is an ordinary rule.
                    If rowIdx <> rowIdx2 Then
                        CObj(frmmain.Controls("rulesGrid")).set_RowPosition(rowIdx, rowIdx2)
                    End If
                    Exit For
                End If
            End If
        Next

311:    formatForm26AS_Grid(frmmain.Controls("form26ASgrid"), frmmain.MsfgInter(InterGridIndx), ExtractedTxtFileName, bResult, FormatResult)
        ' A result of 3 from formatting skips all processing and goes straight to grid cleanup.
        If FormatResult = 3 Then
            GoTo Remove_Grids
        End If
        ' A failed format aborts only when Form26asTxtImprt is at least 1. Otherwise processing
        ' continues with whatever was formatted.
        If bResult = False And filemodule.Form26asTxtImprt >= 1 Then
            GoTo Remove_Grids
        End If

        'merge start rows with the matching end rows
315:    grdForm26AS = frmmain.Controls("form26ASgrid")
        ' This loop pairs dash rows with their partners. Only sections with key columns (column 2)
        ' take part. StartRow is the section's header row, so data rows run from StartRow + 1 to
        ' EndRow, and the scan walks upward from EndRow.
        For rowIdx = 0 To frmmain.MsfgInter(InterGridIndx).Rows - 1
316:        If frmmain.MsfgInter(InterGridIndx).get_TextMatrix(rowIdx, 2) <> "" Then
318:            arrKeyCols = Split(frmmain.MsfgInter(InterGridIndx).get_TextMatrix(rowIdx, 2), "^")
                ' UBound gives the last index, so "PAN^TAN" yields a count of 1 and the key loop
                ' runs for indexes 0 and 1.
                If frmmain.MsfgInter(InterGridIndx).get_TextMatrix(rowIdx, 2) = "" Then KeyColsCount = -1 Else KeyColsCount = UBound(arrKeyCols)
319:            arrDashCols = Split(frmmain.MsfgInter(InterGridIndx).get_TextMatrix(rowIdx, 3), "^")
                ' The first dash column doubles as StartCol. A row counts as a dash row when that
                ' column's text contains "-".
                If frmmain.MsfgInter(InterGridIndx).get_TextMatrix(rowIdx, 3) = "" Then DashColsCount = -1 Else DashColsCount = UBound(arrDashCols)
321:            StartRow = CInt(Val(frmmain.MsfgInter(InterGridIndx).get_TextMatrix(rowIdx, 5)))
322:            EndRow = CInt(Val(frmmain.MsfgInter(InterGridIndx).get_TextMatrix(rowIdx, 6)))
324:            StartCol = ModProcessFormula.getcolnum(arrDashCols(0), frmmain.Controls("form26ASgrid"), StartRow, "", True)
325:            rowIdx2 = EndRow
327:            ReDim arrKeyColIndxs(KeyColsCount)
328:            For keyIdx = 0 To KeyColsCount
330:                arrKeyColIndxs(keyIdx) = ModProcessFormula.getcolnum(arrKeyCols(keyIdx), frmmain.Controls("form26ASgrid"), StartRow, "", True)
                Next
333:            ReDim arrDashColIndxs(DashColsCount)
334:            For dashIdx = 0 To DashColsCount
336:                arrDashColIndxs(dashIdx) = ModProcessFormula.getcolnum(arrDashCols(dashIdx), frmmain.Controls("form26ASgrid"), StartRow, "", True)
                Next
339:            Do While rowIdx2 > StartRow
344:                EndRow = CInt(Val(frmmain.MsfgInter(InterGridIndx).get_TextMatrix(rowIdx, 6)))
347:                bKeyColsMatch = False
348:                bColsMatch = False
350:                If InStr(1, CObj(frmmain.Controls("form26ASgrid")).get_TextMatrix(rowIdx2, StartCol), "-") > 0 Then
353:                    RemarksCol = ModProcessFormula.getcolnum(UCase("Remarks"), frmmain.Controls("form26ASgrid"), StartRow, "", True)
                        ' Without a Remarks column the value is set to "NA", which can never equal
                        ' "-". bRemarksDash then stays False for this section.
                        If RemarksCol <> -1 Then
                            RemarksValue = Trim(CObj(frmmain.Controls("form26ASgrid")).get_TextMatrix(rowIdx2, RemarksCol))
                        Else
                            RemarksValue = "NA"
                        End If
356:                    If RemarksValue = "-" Then
357:                        bRemarksDash = True
                        End If
361:                    For cmpRow = EndRow To StartRow + 1 Step -1
362:                        If cmpRow <> rowIdx2 Then
364:                            bKeyColsMatch = False
366:                            For keyIdx = 0 To UBound(arrKeyColIndxs)
367:                                If UCase(Trim(grdForm26AS.get_TextMatrix(cmpRow, arrKeyColIndxs(keyIdx)))) = UCase(Trim(grdForm26AS.get_TextMatrix(rowIdx2, arrKeyColIndxs(keyIdx)))) Then
368:                                    bKeyColsMatch = True
                                    Else
370:                                    bKeyColsMatch = False
371:                                    Exit For
                                    End If
                                Next
376:                            If bKeyColsMatch Then
377:                                bColsMatch = False
378:                                For dashIdx = 0 To UBound(arrDashColIndxs)
                                        ' Dashes are stripped from the dash row's value before
                                        ' comparing. For example, "-1500" becomes "1500" and
                                        ' matches a row holding "1500" in the same column. The
                                        ' match is case-insensitive and ignores surrounding
                                        ' spaces.
                                        CurrValue = Replace(CObj(frmmain.Controls("form26ASgrid")).get_TextMatrix(rowIdx2, arrDashColIndxs(dashIdx)), "-", "")
381:                                    If UCase(Trim(CObj(frmmain.Controls("form26ASgrid")).get_TextMatrix(cmpRow, arrDashColIndxs(dashIdx)))) = UCase(Trim(CurrValue)) Then
382:                                        bColsMatch = True
                                        Else
384:                                        bColsMatch = False
385:                                        Exit For
                                        End If
                                    Next
                                End If
390:                            If bKeyColsMatch And bColsMatch Then
391:                                If rowIdx2 > cmpRow Then
392:                                    CObj(frmmain.Controls("form26ASgrid")).RemoveItem(rowIdx2)
393:                                    modFunction4.decrementStartEndRows(rowIdx2, frmmain.MsfgInter(InterGridIndx), 5, 6)
394:                                    CObj(frmmain.Controls("form26ASgrid")).RemoveItem(cmpRow)
395:                                    modFunction4.decrementStartEndRows(cmpRow, frmmain.MsfgInter(InterGridIndx), 5, 6)
396:                                    rowIdx2 = rowIdx2 - 1
                                    Else
398:                                    CObj(frmmain.Controls("form26ASgrid")).RemoveItem(cmpRow)
399:                                    modFunction4.decrementStartEndRows(cmpRow, frmmain.MsfgInter(InterGridIndx), 5, 6)
400:                                    CObj(frmmain.Controls("form26ASgrid")).RemoveItem(rowIdx2)
401:                                    modFunction4.decrementStartEndRows(rowIdx2, frmmain.MsfgInter(InterGridIndx), 5, 6)
                                    End If
403:                                Exit For
                                End If
                            End If
                        Next
409:                    If Not bKeyColsMatch Or bKeyColsMatch And Not bColsMatch Then
412:                        bImproperFormat = True
                        End If
                    End If
416:                rowIdx2 = rowIdx2 - 1
                Loop
            End If
        Next

421:    Erase arrKeyCols
422:    Erase arrDashCols
423:    Erase arrKeyColIndxs
424:    Erase arrDashColIndxs

427:    modFunction4.form26as_mergemultiplesrows(InterGridIndx)
428:    PartACount = 0
        ' From assessment year 2022 on, rows whose column 0 reads ID=PARTA are counted so that
        ' they can be excluded from the row limit.
        If filemodule.ay_First_part >= 2022 Then
            For rowA = 0 To CObj(frmmain.Controls("form26ASgrid")).Rows - 1
                If UCase(Trim(CObj(frmmain.Controls("form26ASgrid")).get_TextMatrix(rowA, 0))) = "ID=PARTA" Then
                    PartACount = PartACount + 1
                End If
            Next
            ' Example: 33,000 rows with 400 Part A rows gives 32,600, which is at least 32767, so
            ' the limit flag is raised and no import takes place.
            If Val(CObj(frmmain.Controls("form26ASgrid")).Rows - PartACount) >= 32767 Then
                bGridLimitExceeded = True
                modTB.MsgWelrezo("3153", "", "", "")
            Else
                ' In export mode a second limit applies to the full grid. Either 32767 rows or
                ' 3,000,000 cells triggers it; for example, 25,000 rows × 120 columns is exactly
                ' 3,000,000 and is flagged.
                If filemodule.ExportSWtoExcel > 0 Then
                    If CObj(frmmain.Controls("form26ASgrid")).rows >= 32767 OrElse Val(CObj(frmmain.Controls("form26ASgrid")).rows * CObj(frmmain.Controls("form26ASgrid")).cols) >= 3000000 Then
                        bGridLimitExceeded = True
                        modTB.MsgWelrezo("3154", "", "", "")
                    End If
                End If
            End If
        End If

        ' When the limit is exceeded for assessment year 2022 or later, control drops straight to
        ' Remove_Grids without any further message.
        If Not (filemodule.ay_First_part >= 2022 AndAlso bGridLimitExceeded = True) Then
            'store start and end rows of each section in the rules grid
430:        For rowIdx = 0 To frmmain.MsfgInter(InterGridIndx).Rows - 1
431:            For rowIdx2 = 0 To CObj(frmmain.Controls("rulesGrid")).rows - 1
                    ' A rule whose column 6 contains ":" covers several sections, matched by
                    ' substring. Each matching section's rows are appended with ":". For example,
                    ' "10" becomes "10:40" and end "25" becomes "25:60". This keeps the two lists
                    ' index-aligned for the import loop.
                    If InStr(1, CObj(frmmain.Controls("rulesGrid")).get_TextMatrix(rowIdx2, 6), ":") > 0 Then
                        If InStr(1, UCase(Trim(CObj(frmmain.Controls("rulesGrid")).get_TextMatrix(rowIdx2, 6))), UCase(Trim(frmmain.MsfgInter(InterGridIndx).get_TextMatrix(rowIdx, 0)))) <> 0 Then
                            If CObj(frmmain.Controls("rulesGrid")).get_TextMatrix(rowIdx2, 8) = "" Then
                                CObj(frmmain.Controls("rulesGrid")).set_TextMatrix(rowIdx2, 8, frmmain.MsfgInter(InterGridIndx).get_TextMatrix(rowIdx, 5))
                                CObj(frmmain.Controls("rulesGrid")).set_TextMatrix(rowIdx2, 9, frmmain.MsfgInter(InterGridIndx).get_TextMatrix(rowIdx, 6))
                            Else
                                ' Both columns are appended together, so start and end entries
                                ' stay paired.
                                grdRules.set_TextMatrix(rowIdx2, 8, grdRules.get_TextMatrix(rowIdx2, 8) & ":" & frmmain.MsfgInter(InterGridIndx).get_TextMatrix(rowIdx, 5))
                                grdRules.set_TextMatrix(rowIdx2, 9, grdRules.get_TextMatrix(rowIdx2, 9) & ":" & frmmain.MsfgInter(InterGridIndx).get_TextMatrix(rowIdx, 6))
                            End If
                        End If
                    Else
432:                    If UCase(Trim(CObj(frmmain.Controls("rulesGrid")).get_TextMatrix(rowIdx2, 6))) = UCase(Trim(frmmain.MsfgInter(InterGridIndx).get_TextMatrix(rowIdx, 0))) Then
433:                        CObj(frmmain.Controls("rulesGrid")).set_TextMatrix(rowIdx2, 8, frmmain.MsfgInter(InterGridIndx).get_TextMatrix(rowIdx, 5))
434:                        CObj(frmmain.Controls("rulesGrid")).set_TextMatrix(rowIdx2, 9, frmmain.MsfgInter(InterGridIndx).get_TextMatrix(rowIdx, 6))
                        End If
                    End If
                Next
            Next

440:        If frmVbBrowserPopUp.Optquarter.Checked Then
                ' Only the first rule with section id "id=parta" is checked. The column is located
                ' from its SectionColName argument, and its data rows run from start + 1 to end.
                If frmVbBrowserPopUp.chkTDS.CheckState = CheckState.Checked Then
                    For rulesRow = 0 To CObj(frmmain.Controls("rulesGrid")).rows - 1
                        If UCase(CObj(frmmain.Controls("rulesGrid")).get_TextMatrix(rulesRow, 6)) = UCase("id=parta") Then
                            SectionCol = ModProcessFormula.getcolnum(ModProcessFormula.getArgColVal("SectionColName", grdRules.get_TextMatrix(rulesRow, 5)), grdForm26AS, grdRules.get_TextMatrix(rulesRow, 8), "", False)
                            If SectionCol >= 0 Then
                                For partARow = grdRules.get_TextMatrix(rulesRow, 8) + 1 To grdRules.get_TextMatrix(rulesRow, 9)
                                    ' A section cell holding "NULL", "-" or nothing sets the flag.
                                    ' In import mode this later stops the import with bResult =
                                    ' False.
                                    If UCase(Trim(grdForm26AS.get_TextMatrix(partARow, SectionCol))) = "NULL" Or Trim(UCase(grdForm26AS.get_TextMatrix(partARow, SectionCol))) = "-" Or Trim(grdForm26AS.get_TextMatrix(partARow, SectionCol)) = "" Then
                                        bPartASectionValueNull = True
                                        Exit For
                                    End If
                                Next
                            End If
                            Exit For
                        End If
                    Next
                End If
            End If

            'sort part C rows on date of deposit
441:        PartCStartRow = -1
            ' Part C rows are sorted by date of deposit in place inside form26ASgrid. Column 1 of
            ' the data rows serves as a temporary numeric sort key.
            PartCEndRow = -1
            For rowC = 0 To CObj(frmmain.Controls("form26ASgrid")).rows - 1
                ' The first "id=partc" row with a non-blank column 1 is treated as the header. The
                ' deposit-date column is looked up on that row and data starts on the next row.
                If UCase(Trim(CObj(frmmain.Controls("form26ASgrid")).get_TextMatrix(rowC, 0))) = UCase("id=partc") Then
                    If Trim(CObj(frmmain.Controls("form26ASgrid")).get_TextMatrix(rowC, 1)) <> "" Then
                        PartCStartRow = rowC + 1
                        DateOfDepositCol = ModProcessFormula.getcolnum("Date of  Deposit", frmmain.Controls("form26ASgrid"), rowC, "", False)
                        Exit For
                    End If
                End If
            Next
            If PartCStartRow <> -1 Then
                ' The block ends at the last row in an unbroken run of "id=partc" rows. Example:
                ' header at 50, Part C rows 51 to 58, a different id at 59 gives a block of 51 to
                ' 58.
                For rowC = PartCStartRow To CObj(frmmain.Controls("form26ASgrid")).rows - 1
                    If UCase(Trim(CObj(frmmain.Controls("form26ASgrid")).get_TextMatrix(rowC, 0))) = UCase("id=partc") Then
                        PartCEndRow = rowC
                    Else
                        Exit For
                    End If
                Next
            End If
            ' A sort is done only when the block has at least two rows.
            If PartCStartRow <> -1 And PartCEndRow <> -1 And PartCStartRow <> PartCEndRow Then
                For rowC = PartCStartRow To PartCEndRow
                    ' Each date is written as a number into column 1 so that a numeric ascending
                    ' sort puts the rows in date order.
                    grdForm26AS.set_TextMatrix(rowC, 1, ModFilter.DateToNumber(grdForm26AS.get_TextMatrix(rowC, DateOfDepositCol), 0, 0))
                Next
                CObj(frmmain.Controls("form26ASgrid")).col = 1
                CObj(frmmain.Controls("form26ASgrid")).row = PartCStartRow
                CObj(frmmain.Controls("form26ASgrid")).rowsel = PartCEndRow
                ' Setting col, row and rowsel limits the sort to the Part C block. After the sort,
                ' column 1 is cleared again so the temporary keys do not remain in the data.
                CObj(frmmain.Controls("form26ASgrid")).Sort = wingridCAERPV1.FlexSortConstants.flexSortNumericAscending
                For rowC = PartCStartRow To PartCEndRow
                    CObj(frmmain.Controls("form26ASgrid")).set_TextMatrix(rowC, 1, "")
                Next
            End If

442:        If CObj(frmmain.Controls("form26ASgrid")).rows = 0 Then
                ' The message is shown only when URLchangeCheck returns False.
                If Not modFunction2.URLchangeCheck(Me, "FORM26AS ERROR3", False, TmrURLchange, "No rows in Form 26AS grid", "cmdForm26ASimport_Click") Then
444:                If filemodule.ExportSWtoExcel > 0 Then
                        ' From assessment year 2023 a different message code is used. The same
                        ' "var" text tells the user whether an import or an export was attempted.
                        If filemodule.ay_First_part >= 2023 Then
                            modTB.MsgWelrezo("2998", "var", "export", "")
                        Else
445:                        modTB.MsgWelrezo("267", "var", "export", "")
                        End If
                    Else
449:                    If filemodule.ay_First_part >= 2023 Then
                            modTB.MsgWelrezo("2998", "var", "import", "")
                        Else
450:                        modTB.MsgWelrezo("267", "var", "import", "")
                        End If
                    End If
                End If
            ElseIf frmVbBrowserPopUp.chkTDS.CheckState = CheckState.Checked Or frmVbBrowserPopUp.chkAdvSelfASSMNT.CheckState = CheckState.Checked Then
455:            PanRow = ModProcessFormula.getArgColVal("row", CObj(frmmain.Controls("rulesGrid")).get_TextMatrix(0, 5))
456:            pancol = CShort(ModProcessFormula.getArgColVal("pancol", CObj(frmmain.Controls("rulesGrid")).get_TextMatrix(0, 5)))
457:            aycol = CShort(ModProcessFormula.getArgColVal("aycol", CObj(frmmain.Controls("rulesGrid")).get_TextMatrix(0, 5)))
                ' The PAN and the assessment-year text are read from the row and columns given by
                ' the "row", "pancol" and "aycol" arguments of the first rules row.
                PanInForm26 = CObj(frmmain.Controls("form26ASgrid")).get_TextMatrix(PanRow, pancol)
                aycoldata = CObj(frmmain.Controls("form26ASgrid")).get_TextMatrix(PanRow, aycol)
                ' With export mode 1, a workbook is prepared in xlapp before any validation
                ' happens.
                If filemodule.ExportSWtoExcel = 1 Then
                    TemplatePath = filemodule.curdir1 & "\Docs\importsw_1112A.xlt"
                    ' The first four characters of the year text give the year, so "2023-24"
                    ' becomes 2023. When it differs from the software's year, a plain one-sheet
                    ' workbook is added instead of the template.
                    If Val(Mid(aycoldata, 1, 4)) <> filemodule.ay_First_part Then
                        xlapp.SheetsInNewWorkbook = 1
                        xlWorkBookObj = xlapp.Workbooks.add
                    Else
                        FileCreationDate = modTB.GetForm26ASRelatedTopRowInfo("FileCreationdatecol")
                        ' The file creation date is reformatted as dd-MMM-yyyy and becomes part of
                        ' the workbook name "Form 26AS_" plus that date.
                        FileCreationDate = Format(CDate(FileCreationDate), "dd-MMM-yyyy")
                        ModFilter.AddExcelWorkBook(TemplatePath, xlapp, xlWorkBookObj, Trim(frmmain.txtname(0).Text), "Form 26AS_" & FileCreationDate, False)
                    End If
                End If

473:            If UCase(Replace(PanInForm26, " ", "")) <> UCase(Trim(Replace(frmmain.txtname(6).Text, " ", ""))) Then
                    ' The PAN check ignores spaces and case, and applies in both import and export
                    ' mode.
                    bResult = False
474:                If Not modFunction2.URLchangeCheck(Me, "FORM26AS ERROR4", False, TmrURLchange, "PAN entered in the software does not match with the PAN in Form 26AS.", "cmdForm26ASimport_Click") Then
475:                    If filemodule.ExportSWtoExcel > 0 Then
476:                        modTB.MsgWelrezo("269", "var", "exported to Excel", "")
                        Else
481:                        modTB.MsgWelrezo("269", "var", "imported to the software", "")
                        End If
                    End If
                ElseIf Val(Mid(aycoldata, 1, 4)) <> filemodule.ay_First_part And filemodule.ExportSWtoExcel = 0 Then
485:                bResult = False
                    ' A year mismatch blocks only an import (ExportSWtoExcel = 0). An export
                    ' carries on with the mismatched year.
                    If Not modFunction2.URLchangeCheck(Me, "FORM26AS ERROR5", False, TmrURLchange, "Asst. year in the software does not match with the Asst. year in Form 26AS page.", "cmdForm26ASimport_Click") Then
491:                    modTB.MsgWelrezo("271", "", "", "")
                    End If
                ElseIf bPartASectionValueNull And filemodule.ExportSWtoExcel = 0 Then
                    ' A blank Part A section found earlier stops the import. It is not checked for
                    ' export.
                    modTB.MsgWelrezo("1182", "", "", "")
                    bResult = False
                Else
497:                If Not filemodule.fullmode Then
498:                    frmmain.modechange()
                    End If
500:                If filemodule.fullmode Then
501:                    If filemodule.ExportSWtoExcel = 1 Then
                            ' The detailed grid gets a cell-by-cell copy of form26ASgrid, taken
                            ' before the sorting, TAN spacing and proper-casing below.
                            Msfg26ASTempDetailed = frmmain.Controls("Msfg26ASTempDetailed")
                            Msfg26ASTempDetailed.Rows = CObj(frmmain.Controls("form26ASgrid")).rows
                            Msfg26ASTempDetailed.Cols = CObj(frmmain.Controls("form26ASgrid")).cols
                            For rowIdx = 0 To CObj(frmmain.Controls("form26ASgrid")).rows - 1
                                For rowIdx2 = 0 To CObj(frmmain.Controls("form26ASgrid")).cols - 1
                                    Msfg26ASTempDetailed.set_TextMatrix(rowIdx, rowIdx2, CObj(frmmain.Controls("form26ASgrid")).get_TextMatrix(rowIdx, rowIdx2))
                                Next
                            Next
                            ' A year mismatch during export switches the mode to 2. Later tests on
                            ' ExportSWtoExcel > 0 still treat this as export, but tests for
                            ' exactly 1 no longer match.
                            If Val(Mid(aycoldata, 1, 4)) <> filemodule.ay_First_part Then
                                filemodule.ExportSWtoExcel = 2
                            End If
                        End If

                        'sort, space TAN and proper-case the columns of each section
505:                    For rowIdx = 1 To frmmain.MsfgInter(InterGridIndx).Rows - 1
506:                        If IS_ERI_Import = False Or frmmain.MsfgInter(InterGridIndx).get_TextMatrix(rowIdx, 5) <> -1 Then
507:                            SortCols = frmmain.MsfgInter(InterGridIndx).get_TextMatrix(rowIdx, 1)
509:                            If Val(frmmain.MsfgInter(InterGridIndx).get_TextMatrix(rowIdx, 5)) < Val(frmmain.MsfgInter(InterGridIndx).get_TextMatrix(rowIdx, 6)) Then
510:                                If SortCols <> "" Then
511:                                    arrSortCols = Split(SortCols, "^")
                                        ' The last argument is False when the section's arguments
                                        ' include a non-blank QuarterBased value, and True
                                        ' otherwise. Sorting is skipped for sections with no data
                                        ' rows or no sort columns.
                                        If SortCols = "" Then SortColsCount = -1 Else SortColsCount = UBound(arrSortCols)
                                        If Trim(ModProcessFormula.getArgColVal("QuarterBased", frmmain.MsfgInter(InterGridIndx).get_TextMatrix(rowIdx, 4))) <> "" Then
                                            SortRoundoff_Differentcolumns(frmmain.Controls("form26ASgrid"), CInt(Val(frmmain.MsfgInter(InterGridIndx).get_TextMatrix(rowIdx, 5))), CInt(Val(frmmain.MsfgInter(InterGridIndx).get_TextMatrix(rowIdx, 6))), frmmain.MsfgInter(InterGridIndx).get_TextMatrix(rowIdx, 4), arrSortCols, SortColsCount, False)
                                        Else
                                            SortRoundoff_Differentcolumns(frmmain.Controls("form26ASgrid"), CInt(Val(frmmain.MsfgInter(InterGridIndx).get_TextMatrix(rowIdx, 5))), CInt(Val(frmmain.MsfgInter(InterGridIndx).get_TextMatrix(rowIdx, 6))), frmmain.MsfgInter(InterGridIndx).get_TextMatrix(rowIdx, 4), arrSortCols, SortColsCount, True)
                                        End If
                                    End If
                                End If
                                ' The TANSPACE argument names a column. SpaceForTan is applied to
                                ' that column from the row after the header down to the section's
                                ' end row.
                                TanSpaceColdata = ModProcessFormula.getArgColVal("TANSPACE", frmmain.MsfgInter(InterGridIndx).get_TextMatrix(rowIdx, 4))
                                If Trim(TanSpaceColdata) <> "" Then
                                    colnum = ModProcessFormula.getcolnum(TanSpaceColdata, frmmain.Controls("form26ASgrid"), frmmain.MsfgInter(InterGridIndx).get_TextMatrix(rowIdx, 5), "", True)
                                    If colnum <> -1 Then
                                        ModFilter.SpaceForTan(frmmain.Controls("form26ASgrid"), colnum, CInt(Val(frmmain.MsfgInter(InterGridIndx).get_TextMatrix(rowIdx, 5)) + 1), CInt(Val(frmmain.MsfgInter(InterGridIndx).get_TextMatrix(rowIdx, 6))))
                                    End If
                                End If
                                ' The ProperCase argument names a column whose data rows are
                                ' converted to proper case, so "ABC LTD" becomes "Abc Ltd".
                                ProperCaseColdata = ModProcessFormula.getArgColVal("ProperCase", frmmain.MsfgInter(InterGridIndx).get_TextMatrix(rowIdx, 4))
                                If Trim(ProperCaseColdata) <> "" Then
                                    colnum = ModProcessFormula.getcolnum(ProperCaseColdata, frmmain.Controls("form26ASgrid"), frmmain.MsfgInter(InterGridIndx).get_TextMatrix(rowIdx, 5), "", True)
                                    If colnum <> -1 Then
                                        For rowIdx2 = CInt(Val(frmmain.MsfgInter(InterGridIndx).get_TextMatrix(rowIdx, 5)) + 1) To CInt(Val(frmmain.MsfgInter(InterGridIndx).get_TextMatrix(rowIdx, 6)))
                                            grdForm26AS.set_TextMatrix(rowIdx2, colnum, StrConv(grdForm26AS.get_TextMatrix(rowIdx2, colnum), VbStrConv.ProperCase))
                                        Next
                                    End If
                                End If
                            End If
                        Next

525:                    Erase arrSortCols

                        'import the data of each selected table
527:                    For rowIdx = 1 To CObj(frmmain.Controls("rulesGrid")).rows - 1
528:                        bProceed = True
529:                        If Trim(CObj(frmmain.Controls("rulesGrid")).get_TextMatrix(rowIdx, 4)) <> "" Then
530:                            If frmVbBrowserPopUp.chkTDS.CheckState = CheckState.Checked And UCase(Trim(grdRules.get_TextMatrix(rowIdx, 4))) = Trim(frmVbBrowserPopUp.chkTDS.Tag) Or frmVbBrowserPopUp.chkAdvSelfASSMNT.CheckState = CheckState.Checked And Trim(grdRules.get_TextMatrix(rowIdx, 4)) = Trim(frmVbBrowserPopUp.chkAdvSelfASSMNT.Tag) Then
531:                                If sSwName <> UCase(Trim(CObj(frmmain.Controls("rulesGrid")).get_TextMatrix(rowIdx, 0))) Then
533:                                    Erase arrStartRows, arrEndRows
                                        ' Columns 8 and 9 of this rule hold the colon-joined start
                                        ' and end rows collected earlier. Only the first rule row
                                        ' of each software name is used for this, because sSwName
                                        ' then blocks its following rows.
                                        arrStartRows = Split(CObj(frmmain.Controls("rulesGrid")).get_TextMatrix(rowIdx, 8), ":")
                                        If CObj(frmmain.Controls("rulesGrid")).get_TextMatrix(rowIdx, 8) = "" Then StartRowsCount = -1 Else StartRowsCount = UBound(arrStartRows)
                                        arrEndRows = Split(CObj(frmmain.Controls("rulesGrid")).get_TextMatrix(rowIdx, 9), ":")
                                        If CObj(frmmain.Controls("rulesGrid")).get_TextMatrix(rowIdx, 9) = "" Then EndRowsCount = -1 Else EndRowsCount = UBound(arrEndRows)
                                        bHasRows = False
                                        ' A range has data only when its end row is past its start
                                        ' (header) row. Example: "10:40" and "12:40" gives 12 > 10
                                        ' on the first pair. With empty column 8 the count is -1
                                        ' and the loop does not run.
                                        For rangeIdx = LBound(arrStartRows) To StartRowsCount
                                            If Val(arrEndRows(rangeIdx)) > Val(arrStartRows(rangeIdx)) Then
                                                bHasRows = True
                                                Exit For
                                            End If
                                        Next
                                        If bHasRows Then
534:                                        sSwName = UCase(Trim(CObj(frmmain.Controls("rulesGrid")).get_TextMatrix(rowIdx, 0)))
535:                                        SwRowNumLocal = ModProcessFormula.GetSwRowNum(sSwName, False, 0)
536:                                        frmmain.msfg1.Row = SwRowNumLocal
537:                                        filemodule.rowsel = SwRowNumLocal
538:                                        filemodule.SwRowNumLoopIndx = rowIdx
539:                                        If filemodule.ExportSWtoExcel = 0 Then
541:                                            bDataFound = False
542:                                            If UCase(Trim(CObj(frmmain.Controls("rulesGrid")).get_TextMatrix(rowIdx, 4))) <> UCase(Trim(frmVbBrowserPopUp.chkTDS.Tag)) Then
543:                                                If Trim(CObj(frmmain.Controls("rulesGrid")).get_TextMatrix(rowIdx, 2)) <> "" Then
544:                                                    For StartIdx = LBound(arrStartRows) To StartRowsCount
545:                                                        For rangeIdx = CInt(Val(arrStartRows(StartIdx)) + 1) To CInt(Val(arrEndRows(StartIdx)))
546:                                                            If modTB.CheckConditionForm26As(grdForm26AS, CObj(frmmain.Controls("rulesGrid")).get_TextMatrix(rowIdx, 2), rangeIdx, -1) Then
547:                                                                bDataFound = True
548:                                                                Exit For
                                                                End If
                                                            Next
                                                            ' Once any row in any range meets the rule's column
                                                            ' 2 condition, both loops stop. A TDS rule, or a
                                                            ' rule with no condition, counts as having data.
                                                            If bDataFound Then
                                                                Exit For
                                                            End If
                                                        Next
                                                    Else
552:                                                    bDataFound = True
                                                    End If
                                                Else
556:                                                bDataFound = True
                                                End If

560:                                            If InStr(1, frmmain.msfg1.get_TextMatrix(frmmain.msfg1.Row, 17), "+") > 0 Then
584:                                                TableName = Trim(frmmain.msfg1.get_TextMatrix(SwRowNumLocal, 1))
585:                                                If InStr(1, TableName, ":") > 0 Then TableName = Mid(TableName, 1, InStr(1, TableName, ":") - 1)
                                                ' The message is reset for each table, so a blank
                                                ' result means no confirmation is asked and the
                                                ' deletion goes ahead.
                                                ConfirmMsg = ""
588:                                                If Not bDataFound Then
589:                                                    ConfirmMsg = "There is no data in Form 26AS to be imported to " & TableName & " table. Do you want to delete the existing data in " & TableName & " table?"
                                                    Else
                                                        ' The TDS table and the self-assessment table (from
                                                        ' 2022) each get their own wording. All other tables
                                                        ' get the generic wording.
                                                        If UCase(Trim(TableName)) = "TDS" Then
                                                            ConfirmMsg = "All data (except Unclaimed TDS/ TCS) existing in the " & TableName & "  table will be deleted and fresh data will be imported from Form 26AS. Do you want to continue?"
                                                        ElseIf filemodule.ay_First_part >= 2022 AndAlso UCase(Trim(TableName)) = "SELF-ASSESSMENT TAX PAID" Then
                                                            ' Two formulas evaluated on the main grid pick the
                                                            ' wording. If the first does not return "1",
                                                            ' ConfirmMsg stays empty, so no prompt is shown and
                                                            ' the deletion proceeds.
                                                            If UCase(Trim(ModProcessFormula.get_result_from_formula(frmmain.msfg1, "[IF([MSGETVALF(SAChallan,@1.02.15.00.00.00IN6)]>1)?1:]"))) = "1" Then
                                                                If UCase(Trim(ModProcessFormula.get_result_from_formula(frmmain.msfg1, "[IF([SGETSTRCS(`JS``JS`@2.01.*.00.00.00DN1,«14»2.01.*.00.00.00,SAChallan)]=)?:1]"))) = "1" Then
                                                                    ConfirmMsg = "Data existing in the " & TableName & " table (except Regular assessment tax paid details) will be deleted and fresh data will be imported from Form 26AS. Do you want to continue?"
                                                                Else
                                                                    ConfirmMsg = "Data existing in the " & TableName & " table will be deleted and fresh data will be imported from Form 26AS. Do you want to continue?"
                                                                End If
                                                            End If
                                                        Else
591:                                                        ConfirmMsg = "Data existing in the " & TableName & " table will be deleted and fresh data will be imported from Form 26AS. Do you want to continue?"
                                                        End If
                                                    End If

594:                                                If Trim(ConfirmMsg) <> "" Then
595:                                                    If modTB.MsgWelrezo("3125", "Nodatatoimport_Msg", ConfirmMsg, "") = vbNo Then
602:                                                        bProceed = False
603:                                                        bUserDeclined = True
                                                        End If
                                                    End If

606:                                                If bProceed Then
607:                                                    filemodule.colsel = CShort(Mid(frmmain.msfg1.get_TextMatrix(filemodule.rowsel, 11), Len(frmmain.msfg1.get_TextMatrix(filemodule.rowsel, 11))))
608:                                                    frmmain.msfg1.Col = filemodule.colsel
                                                        ' The software grid index is the number after "+" in
                                                        ' column 17 of the table's row, so "abc+3" gives
                                                        ' MSFGsw(3).
                                                        SwIndex = frmmain.msfg1.get_TextMatrix(SwRowNumLocal, 17)
                                                        SwIndex = Val(Trim(Mid(SwIndex, InStr(1, SwIndex, "+") + 1)))
                                                        modFunction3.Processformula_calledproc = "cmdForm26ASimport_Click"
                                                        ' Starting at the current rule, every non-date-only
                                                        ' rule with the same software name deletes its
                                                        ' column 1 rows and then re-runs processformula on
                                                        ' the table's row. The first such rule with a
                                                        ' different name ends the loop, while date-only
                                                        ' rules are skipped.
                                                        For ruleRow2 = rowIdx To CObj(frmmain.Controls("rulesGrid")).rows - 1
                                                            If InStr(1, CObj(frmmain.Controls("rulesGrid")).get_TextMatrix(ruleRow2, 5), "#ForOnlyDateImport$YES|", CompareMethod.Text) = 0 Then
                                                                If UCase(Trim(CObj(frmmain.Controls("rulesGrid")).get_TextMatrix(ruleRow2, 0))) = sSwName Then
                                                                    modFunction2.DeleteFlexRowsForExcelImport(frmmain.MSFGsw(SwIndex), CObj(frmmain.Controls("rulesGrid")).get_TextMatrix(ruleRow2, 1), True, False, "")
                                                                    filemodule.rowsel = SwRowNumLocal
                                                                    modFunction.processformula(frmmain.msfg1, SwRowNumLocal, False, False, False, False, False, False, "", 0)
                                                                Else
                                                                    Exit For
                                                                End If
                                                            End If
                                                        Next
                                                        ' The calling-procedure marker is set only around
                                                        ' the delete and recalc calls, and is cleared
                                                        ' afterwards.
                                                        modFunction3.Processformula_calledproc = ""
                                                    End If
                                                End If
                                            End If

613:                                        If bProceed And (bDataFound Or filemodule.ExportSWtoExcel > 0) Then
614:                                            bImportDone = True
615:                                            frmmain.msfg1.Row = SwRowNumLocal
616:                                            filemodule.rowsel = SwRowNumLocal
617:                                            frmmain.msfg1.Col = 1
618:                                            filemodule.colsel = 1
                                                ' An error while bringing the popup forward is
                                                ' logged only. It does not stop the import of this
                                                ' table.
                                                On Error Resume Next
619:                                            If frmVbBrowserPopUp.Visible Then frmVbBrowserPopUp.Activate()
                                                If Err.Description <> "" Then
                                                    modTB.SpecialErrorMsgLog(Err.Description, "cmdForm26ASimport_Click -1", "ErrNumber: " & Err.Number & "SwName: " & sSwName & "SWrow: " & SwRowNumLocal, Nothing, True, False, False, False, -1)
                                                End If
                                                On Error GoTo Err_Handler
                                                ' The ">dt" marker is appended to proc_stack just
                                                ' before the key-down call that performs the import.
                                                modFunction3.proc_stack &= ">dt"
620:                                            frmmain.MSFG1_KeyDownEvent_proc(Nothing, New AxwingridCAERPV1.__wingrid_KeyDownEvent(122, 0))
621:                                            rowIdx = filemodule.SwRowNumLoopIndx
                                            End If
                                        End If
                                    End If
                                End If
                            End If
627:                        modTB.IncrmtProgressBar(frmmain.PbarMassImport(0), 2, Nothing)
                            ' The progress bar advances once for each rules row, whether or not
                            ' that row caused an import.
                            frmmain.PbarMassImport(0).Refresh()
                        Next
634:                    filemodule.SwRowNumLoopIndx = 0
638:                    frmmain.makeinvisible()
639:                    If bImportDone And filemodule.ExportSWtoExcel = 0 Then
641:                        If (bImproperFormat Or bRemarksDash) And Trim(ErrMsgForm26ASImport) = "" Then
642:                            SelfAssessmentdataImportMsg = " However, some portion of the data in Form 26AS is not in proper format. Therefore, please check the imported data in the computation table."
                            ElseIf (bImproperFormat Or bRemarksDash) And Trim(ErrMsgForm26ASImport) <> "" Then
                                ' After it is folded into the message, ErrMsgForm26ASImport is
                                ' cleared so the next run starts without stale table names.
                                SelfAssessmentdataImportMsg = " However, some portions of the data in Form 26AS are not in the proper format. Further, some portions of the data are not imported for " &
                                    ErrMsgForm26ASImport & " table as these portions of the data were not valid. Therefore, please check the imported data in the " &
                                    ErrMsgForm26ASImport & " table. Where data could not be imported, the corresponding cells or rows are kept blank."
                                ErrMsgForm26ASImport = ""
                            ElseIf ErrMsgForm26ASImport <> "" Then
                                SelfAssessmentdataImportMsg = " However, some portions of the data are not imported for " &
                                    ErrMsgForm26ASImport & " table as these portions of data were not valid. Therefore, please check the imported data in the " &
                                    ErrMsgForm26ASImport & " table. Where data could not be imported, the corresponding cells or rows are kept blank."
                                ErrMsgForm26ASImport = ""
                            End If

                            ''''''' Focus on pan or tan box
644:                        On Error Resume Next
                            ' Errors from setting focus are ignored. The error handler is
                            ' reinstated right after.
                            If frmVbBrowserPopUp.chkTDS.Visible Then frmVbBrowserPopUp.chkTDS.Focus()
                            On Error GoTo Err_Handler

                            ' The summary message is shown only for the Form26ASDirectImport task.
                            ' Otherwise the import ends silently.
                            If filemodule.xml_submit_cur_task = "Form26ASDirectImport" Then
                                If filemodule.ay_First_part >= 2021 Then
                                    If Form26as_gstr3b_appl_case Then
                                        SelfAssessmentdataImportMsg &= vbCrLf & "Details of Turnover as per GSTR-3B is available in Form 26AS. To view, either import Form 26AS data to Excel or download the Form 26AS PDF."
                                    End If
                                End If
                                ' From 2023, a FormatResult of 1 or 2 adds the matching
                                ' global-constant text to the summary.
                                If filemodule.ay_First_part >= 2023 Then
                                    If FormatResult = 1 Then
                                        SelfAssessmentdataImportMsg = SelfAssessmentdataImportMsg & vbCrLf & Trim(ModProcessFormula.GetGlobalConstantValue("Form26_Prefill_Pan_mismatch_msg", ""))
                                    ElseIf FormatResult = 2 Then
                                        SelfAssessmentdataImportMsg = SelfAssessmentdataImportMsg & vbCrLf & Trim(ModProcessFormula.GetGlobalConstantValue("Form26_Prefill_data_empty_msg", ""))
                                    End If
                                    modTB.MsgWelrezo("2999", "msgadd", SelfAssessmentdataImportMsg, "")
                                Else
645:                                modTB.MsgWelrezo("274", "msgadd", SelfAssessmentdataImportMsg, "")
                                End If
                            End If
                        Else
                            ' A user who declined deletion gets no "no data" message. Other cases
                            ' with nothing imported report it, unless URLchangeCheck returns True.
                            If Not bImportDone And Not bUserDeclined Then
                                If Not modFunction2.URLchangeCheck(Me, "FORM26AS ERROR6", False, TmrURLchange, "Data for import is not available in Form 26AS.", "cmdForm26ASimport_Click") Then
                                    If filemodule.ay_First_part >= 2023 Then
                                        If filemodule.ExportSWtoExcel > 0 Then
                                            modTB.MsgWelrezo("2998", "", "", "")
                                        Else
                                            modTB.MsgWelrezo("2997", "", "", "")
                                        End If
                                    Else
647:                                    modTB.MsgWelrezo("275", "", "", "")
                                    End If
                                End If
                            End If
                        End If

649:                    If bImportDone Then
                            ' The feature is recorded as used only when at least one table was
                            ' actually imported or exported.
                            ModFilter.StoreUsedFeatureInFile("Form 26AS", False)
                        End If
                    Else
653:                    If filemodule.ExportSWtoExcel > 0 Then
                            ' Reached when fullmode is still False after modechange. Nothing is
                            ' imported or exported in this case.
                            modTB.MsgWelrezo("276", "impex", "exported to Excel", "")
                        Else
659:                        modTB.MsgWelrezo("276", "impex", "imported to the software", "")
                        End If
                    End If
                End If
            Else
                ' Reached when form26ASgrid has rows but neither the TDS nor the
                ' advance/self-assessment box is checked.
                bResult = False
667:            If filemodule.ExportSWtoExcel > 0 Then
                    If filemodule.ay_First_part < 2023 Then
668:                    modTB.MsgWelrezo("278", "impex", "for exporting data to Excel", "")
                    Else
                        modTB.MsgWelrezo("2600", "impex", "for exporting data to Excel", "")
                    End If
                Else
672:                If filemodule.ay_First_part < 2023 Then
673:                    modTB.MsgWelrezo("278", "impex", ", and then click on 'Import'", "")
                    Else
                        modTB.MsgWelrezo("2600", "impex", ", and then click on 'Import'", "")
                    End If
                End If
            End If
        End If

' Both normal completion and the FormatResult/bResult aborts land here. The raw file grid was
' already unloaded, so only the added grids and the section grid are removed.
Remove_Grids:
        If filemodule.ExportSWtoExcel > 0 Then
            RemoveGridControl("Msfg26ASTempDetailed")
        End If
679:    RemoveGridControl("form26ASgrid")
680:    RemoveGridControl("rulesGrid")
681:    frmmain.MsfgInter.Unload(InterGridIndx)

684:    frmVbBrowserPopUp.PicUserBtns(3).Enabled = True
685:    frmVbBrowserPopUp.fraFrm26ASDwnLd.Visible = False
        frmVbBrowserPopUp.imgXlExport.Enabled = True
686:    Erase arrStartRows, arrEndRows
        ' Exit Sub keeps normal flow out of the error handler below.
        Exit Sub

' Resetting SwRowNumLoopIndx and the selection undoes what the import loop may have changed before
' the error.
Err_Handler:
        filemodule.SwRowNumLoopIndx = 0
        filemodule.rowsel = temprowsel
        filemodule.colsel = tempcolsel
        frmVbBrowserPopUp.fraFrm26ASDwnLd.Visible = False
        modTB.SpecialErrorMsgLog(Err.Description, "cmdForm26ASimport_Click-2", "SwName: " & sSwName & "SWrow: " & SwRowNumLocal & "Erl: " & Erl, Nothing, True, False, False, False, -1)
        ' On Error GoTo -1 clears the active exception so that Resume Next can take effect. Then
        ' each cleanup call runs even if its grid is already gone.
        On Error GoTo -1
        On Error Resume Next
        ' The indexes are still 0 if the error came before loading. TempGridIndx may already have
        ' been unloaded, and any error from that is ignored.
        If TempGridIndx > 0 Then frmmain.MsfgInter.Unload(TempGridIndx)
        If InterGridIndx > 0 Then frmmain.MsfgInter.Unload(InterGridIndx)
        If filemodule.ExportSWtoExcel > 0 Then RemoveGridControl("Msfg26ASTempDetailed")
        RemoveGridControl("form26ASgrid")
        RemoveGridControl("rulesGrid")
        frmVbBrowserPopUp.PicUserBtns(3).Enabled = True
        frmVbBrowserPopUp.imgXlExport.Enabled = True
        ' An error always ends with bResult set to False for the caller.
        bResult = False
    End Sub
End Class
