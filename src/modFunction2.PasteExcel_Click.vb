' Pastes tab-separated lines of text, or the rows of a second grid `msfg` when the text is empty,
' into the grid `msfg1`, one cell at a time through `PasteStrToGrdCell`. The paste starts at the
' last row of the current category block. First it builds the `ExcelImporting` array, which
' describes each target column: its input column, its type or formula, and its locked, skip and
' list-item settings. In GST mode it can add the needed rows in advance, drop lines whose primary
' key is already in the grid, and collect per-cell errors. It then writes those errors and
' duplicate rows back onto the worksheet behind `importRange`. After pasting it reruns
' `processformula` over the imported block and applies column locks. It then restores the
' `filemodule` selection and flags it changed; the `L1` handler restores most of them on failure.
Imports System.Windows.Forms
Imports Microsoft.VisualBasic.Compatibility
Partial Module modFunction2

    Public Sub PasteExcel_Click(ByVal InputStr As String, ByVal strID As String, ByRef Form1 As Object, ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef txtinput As TextBox, ByRef txtdummy As TextBox, ByRef lstsalaryitems As WinListBox, ByRef Prg1 As ProgressBar, Optional ByRef msfg As AxwingridCAERPV1.Axwingrid = Nothing, Optional ByRef ToColOrder As String = "", Optional ByRef FromColOrder As String = "", Optional ByRef flgErr As Boolean = False, Optional ByRef startCol As Integer = -1, Optional ByRef PEimport As Boolean = False, Optional ByRef GivenCollection As Collection = Nothing, Optional ByRef ImportStartRow As Integer = 0, Optional ByVal AllChildTablesImport As Boolean = False, Optional ByRef TempGrdGSTN As Object = Nothing, Optional ByVal xlOriginCol As Integer = -1, Optional ByRef importRange As Object = Nothing, Optional ByVal str_col_ids As String = "", Optional ByVal xlOriginInterCol As Integer = -1, Optional ByRef flagP As Boolean = False, Optional ByRef gstrform As String = "")
        Dim skipGstnList, avoidLock, colTypesDone, rowHasErr, dupRowsFound, errRowsFound, isGstFlex, keyMatched, nameBlank, isReconcile, hasUnionRows As Boolean
        Dim doImportRow, includeCol, hasErr, originMatches, rowPasted, savedRedraw As Boolean
        Dim colIdMapped, savedFlgExcelImport, savedNoRwclChg, savedSwLoading As Byte
        Dim pkStartRow, chksumCol, xlHeaderRow, errRowsMoved, xlRowNum, errCount, impIdx, lckColCount, originCol, givenRow, xlColNum, xlRowOffset, gstinCol, nameCol, uploadedCol As Integer
        Dim flexCount, flexPartCount, catFirstRow, catCount, colIdPairCount, mapCtr, savedColsel, errXlCol, errXlRow, firstColState, formulaPartCount, lineCellCount, keyColCount, keyValueCount As Integer
        Dim ctr, flexIdx, fsPos, fsEndPos, fsCol, ctr1, ctr2, lineCount, totalRows, errIdx, keyIdxCount, colIdsCount, modifiedCol, savedRowsel, importStartPos, orderCount, tmpRowsel, gridIdx, lineUb, fullViewRow As Integer
        ' `gridPkColCount`, `primaryKeyCount` and `colIdCount` start at -2, which marks a count
        ' that was never computed; -1 marks an empty list after a `Split`. The `str_col_ids` loop
        ' relies on this to tell whether the COLID mapping already set `colIdCount`.
        Dim gridPkColCount As Integer = -2
        Dim primaryKeyCount As Integer = -2
        Dim colIdCount As Integer = -2
        Dim disp, str1, str_type, typ_col, ignoreFrmlaCols, skipCols, categoriesStr, curCategory, dtypeStr, changedTextStr, lockColsStr, colWidthStr, formulaStr, errText, cellErrMsg As String
        Dim gridPkCols, gstnStatus, rowFormula, id1A2A, fullViewKey, keyValues, rowTypeStr, errRowsList, rowSpecialStr, uploadLockCols, keyIdxStr, originFormula, originStr, colIdsStr As String
        Dim PrimaryKey, eRetRefId, prsrId, reconOrigin, curRowCategory, colTypeStr, colTypeSubStr, fsStr, headerSpecial, headerSpecial1, givenCategory, sortType, sortTypeSub As String
        Dim inputText, lineStr, cellValue, errFormName, colIdName, colIdStr As String
        Dim flexParts(), flexItems(), arrCategories(), chkBoxSel(), colIdPairs(), pkColTypes(), arrGridPkCols(), formulaParts(), lineCells(), keyCols(), arrKeyValues() As String
        Dim colMap(), arr_col_ids(), arrUploadLockCols(), arrKeyIdx(), arrColIds(), arrTemp1(), arr_PrimaryKey(), arrTemp2(), colDtypes(), arrOrder(), lineArray() As String
        Dim flexCols() As Integer
        Dim arr_data(,) As String
        ' One entry per target column, built before the paste loop. Without a COLID mapping the
        ' entry index equals the tab position of the value in an input line, so entries must stay
        ' in input order.
        Dim ExcelImporting() As ExcelImport
        Dim dupRow, xlApp, unionRange, xlSheet As Object

        ' Any runtime error jumps to `L1`. `L1` puts back `swLoading`, `rowsel`, `colsel`,
        ' `no_rwcl_chg` and `Redraw`, removes the FULLVIEW marker, logs the message and unloads a
        ' temporary `MsfgInter` grid if one is still loaded.
        On Error GoTo L1
        ' `rowsel` and `colsel` are used below as the write cursor and as the current cell for
        ' type and list lookups. The values saved here are put back at the end and in `L1`.
        savedRowsel = filemodule.rowsel
        savedColsel = filemodule.colsel
        ExcelImporting = Nothing
        firstColState = 0
        str1 = ""
        str_type = ""
        disp = ""
        typ_col = ""
        skipCols = ""
        chkBoxSel = Nothing
        reconOrigin = ""
        fullViewRow = -1
        cellErrMsg = ""
        arr_data = Nothing
        colMap = Nothing
        flexCols = Nothing
        eRetRefId = ""
        ' When pasting from a worksheet, cell C1 of `importRange`'s sheet holds the sheet row
        ' where the imported data starts. That number is reused for row offsets, the sort and
        ' clear ranges, and the error row list.
        If importRange IsNot Nothing Then
            xlApp = importRange.Application
            xlHeaderRow = CInt(importRange.Worksheet.Cells(1, 3).value)
        End If
        ' `swLoading` is forced to 1 for the whole paste. It is restored on each exit path: the
        ' empty-input exit, the normal end and `L1`.
        savedSwLoading = filemodule.swLoading
        filemodule.swLoading = 1
        ' Only for form `m_frmfbt` in GST mode: when row 0 column 27 marks RECONCILE_TBL as YES,
        ' `reconOrigin` becomes the upper-cased PRSR_ID value from the grid's origin string. Lines
        ' are later filtered against it when `xlOriginCol` and `xlOriginInterCol` are given.
        If filemodule.GST_Software = 1 And Form1 Is My.Forms.m_frmfbt Then
            headerSpecial = msfg1.get_TextMatrix(0, 27)
            If InStr(1, headerSpecial, "$%RECONCILE_TBL$%", CompareMethod.Text) > 0 Then
                If UCase(Trim(modFunction4.getSpaceColSpecialStringValues(Trim(headerSpecial), "RECONCILE_TBL", 0))) = "YES" Then
                    If modFunction3.get_origin_str(reconOrigin, msfg1, 1, -1, False) Then
                        reconOrigin = UCase(Trim(ModProcessFormula.getArgColVal("PRSR_ID", reconOrigin)))
                    End If
                End If
            End If
        End If
        keyCols = Nothing
        keyIdxStr = ""
        keyValues = ""
        arrKeyIdx = Nothing
        originStr = ""
        prsrId = ""
        uploadLockCols = ""
        arrUploadLockCols = Nothing
        ignoreFrmlaCols = ""
        ' The current `Redraw` state is kept so that both the normal exit and `L1` can put it back
        ' after drawing is switched off below.
        savedRedraw = msfg1.Redraw
        arr_col_ids = Nothing
        colWidthStr = ""
        catFirstRow = -1
        inputText = InputStr
        ' Blank text with no source grid leaves nothing to paste. The method returns after
        ' restoring `swLoading`, before `no_rwcl_chg`, `Redraw` or the progress bar have been
        ' touched.
        If Trim(inputText) = "" Then
            If msfg Is Nothing Then
                filemodule.swLoading = savedSwLoading
                Exit Sub
            End If
        End If
        ' `no_rwcl_chg` is held at 1 for the duration and restored from this saved value at the
        ' end and in `L1`.
        savedNoRwclChg = filemodule.no_rwcl_chg
        filemodule.no_rwcl_chg = 1
        ' The row count only sizes the progress bar. For text it is the number of carriage
        ' returns: "a<TAB>b<CR><LF>c<CR><LF>" gives 2. For a source grid it is `msfg.Rows`, header
        ' row included.
        If msfg Is Nothing Then
            totalRows = Len(inputText) - Len(Replace(inputText, vbCr, ""))
        Else
            totalRows = msfg.Rows
        End If
        ' The progress bar is shown unless `importall` is 11 or 12. Its maximum is 100, or the row
        ' count when that is between 1 and 99. The twips conversions round-trip pixels, so the bar
        ' is placed at `picExcelImport`'s top and `msfg1`'s left.
        If Not filemodule.importall = 11 And Not filemodule.importall = 12 Then
            Prg1.Value = 0
            Prg1.Top = CInt(VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(CDbl(Form1.picExcelImport.Top))))
            Prg1.Left = CInt(VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(msfg1.Left)))
            Prg1.BringToFront()
            Prg1.Visible = True
            Prg1.Maximum = 100
            If totalRows < 100 And totalRows > 0 Then
                Prg1.Maximum = totalRows
            End If
        End If
        Cursor.Current = Cursors.WaitCursor
        ' `bDontDisplayListBox` stays at 1 until the end of the paste and is reset to 0 on both
        ' exit paths.
        modFunction.bDontDisplayListBox = 1
        ' Drawing is switched off during the many cell writes and put back to the saved state at
        ' the end.
        msfg1.Redraw = False
        txtinput.Visible = False
        If filemodule.GST_Software = 1 Then
            msfg1.set_TextMatrix(0, 6, "")
        End If
        ' Before 2020 in GST mode, a FULLVIEW header tag sets FULLVIEW in row 1 column 6 and
        ' reruns row 0's formula. Otherwise an ApplyFullView tag appends FULLVIEW YES to row 0's
        ' special string and recalculates the row found by its key. Both blocks are undone after
        ' the paste and in `L1`, so setup and teardown must stay paired.
        If filemodule.GST_Software = 1 And filemodule.ay_First_part < 2020 Then
            If InStr(1, msfg1.get_TextMatrix(0, 13), "$%FULLVIEW$%", CompareMethod.Text) > 0 Then
                msfg1.set_TextMatrix(1, 6, "$%FULLVIEW$%")
                tmpRowsel = filemodule.rowsel
                filemodule.rowsel = 0
                ' The recalculation is skipped for `PEimport` or `flagP` calls, as is every other
                ' `processformula` call in the paste.
                If Not (PEimport OrElse flagP) Then
                    modFunction.processformula(msfg1, filemodule.rowsel, True, False, False, False, False, False, "", 0)
                End If
                filemodule.rowsel = tmpRowsel
            End If
        Else
            headerSpecial = msfg1.get_TextMatrix(0, 27)
            If InStr(1, headerSpecial, "$%ApplyFullView$%", CompareMethod.Text) > 0 Then
                msfg1.set_TextMatrix(0, 27, headerSpecial & "$%FULLVIEW$%YES$%FULLVIEW$%")
                ' The `Mid` call drops the "$%" at each end of the tag, so the lookup name is
                ' ApplyFullView. The value stored under it is the key whose row is searched for
                ' next.
                fullViewKey = modFunction4.getSpaceColSpecialStringValues(msfg1.get_TextMatrix(0, 27), Mid("$%ApplyFullView$%", 3, Len("$%ApplyFullView$%") - 4), 0)
                fullViewRow = modFunction.searchforindex(msfg1, fullViewKey, 0, 0, False, 1, "")
                ' `fullViewRow` stays -1 when no row has the key. The matching teardown then skips
                ' its recalculation as well.
                If Not fullViewRow = -1 Then
                    If filemodule.GST_Software = 0 Or Not (PEimport OrElse flagP) Then
                        tmpRowsel = filemodule.rowsel
                        filemodule.rowsel = fullViewRow
                        modFunction.processformula(msfg1, filemodule.rowsel, True, False, False, False, False, False, "", 0)
                        filemodule.rowsel = tmpRowsel
                    End If
                End If
            End If
        End If
        ' Called with False here and again with True and the same `chkBoxSel` after the paste, so
        ' the two calls bracket the whole import.
        SelectChkBoxesForXlImport(msfg1, chkBoxSel, False)
        curRowCategory = msfg1.get_TextMatrix(filemodule.rowsel, 14)
        ' When the header asks for the supplier list (GETFRMSUPLST) or the customer list
        ' (GETCUSTMRLST), the GSTIN column and the matching name column of the current category
        ' are located. Both stay -1 otherwise, which later turns off the blank-name check and the
        ' copying of names into `TempGrdGSTN`. If both tags are YES, the customer columns win
        ' because they are looked up second.
        If filemodule.GST_Software = 1 Then
            gstinCol = -1
            nameCol = -1
            headerSpecial = msfg1.get_TextMatrix(0, 27)
            If UCase(Trim(modFunction4.getSpaceColSpecialStringValues(Trim(headerSpecial), "GETFRMSUPLST", 0))) = "YES" Then
                ctr = modFunction.searchforcategory(msfg1, curRowCategory, 0, 0, "")
                If ctr > 0 Then
                    gstinCol = modFunction4.GetGSTColnum(msfg1, "", "GSTIN", -1, ctr)
                    nameCol = modFunction4.GetGSTColnum(msfg1, "", "Supplier Name", -1, ctr)
                End If
            End If
            If UCase(Trim(modFunction4.getSpaceColSpecialStringValues(Trim(headerSpecial), "GETCUSTMRLST", 0))) = "YES" Then
                ctr = modFunction.searchforcategory(msfg1, curRowCategory, 0, 0, "")
                If ctr > 0 Then
                    gstinCol = modFunction4.GetGSTColnum(msfg1, "", "GSTIN", -1, ctr)
                    nameCol = modFunction4.GetGSTColnum(msfg1, "", "Customer Name", -1, ctr)
                End If
            End If
        End If
        ' Walks up from the current row. It records `catFirstRow`, the first row of the current
        ' category (the column 14 value), and stops at the nearest row whose column 20 holds ±X±,
        ' ±AIS± or, after 2023, ±X26AS±. That row's column 27 supplies `skipCols`,
        ' `ignoreFrmlaCols` and the COLID mapping. If the marker row is met before the category
        ' changes, `catFirstRow` stays -1.
        For ctr = filemodule.rowsel To 0 Step -1
            If catFirstRow = -1 AndAlso msfg1.get_TextMatrix(ctr, 14) <> curRowCategory Then
                catFirstRow = ctr + 1
            End If
            rowTypeStr = msfg1.get_TextMatrix(ctr, 20)
            If InStr(1, rowTypeStr, "±X±", CompareMethod.Text) > 0 OrElse InStr(1, rowTypeStr, "±AIS±", CompareMethod.Text) > 0 OrElse (filemodule.ay_First_part > 2023 AndAlso InStr(1, rowTypeStr, "±X26AS±", CompareMethod.Text) > 0) Then
                rowSpecialStr = msfg1.get_TextMatrix(ctr, 27)
                skipCols = modFunction4.getSpaceColSpecialStringValues(rowSpecialStr, "SKIPCOLEXPOTGRID", 0)
                If filemodule.GST_Software = 1 Then
                    ' Only for more than 200 input lines, counted as CRLF characters divided by
                    ' two, and when the AUTOFILL_PROCESS_FORMULA setting is NO. The row's
                    ' IGNR_FRMLA_COLS list is then handed to the recalculation through
                    ' `avoid_processformula_xlimport`.
                    If (Len(inputText) - Len(Replace(inputText, vbCrLf, ""))) / 2 > 200 Then
                        If Trim(UCase(ModProcessFormula.GetCurSetting(My.Forms.frmmain.MsfgInter(0), "AUTOFILL_PROCESS_FORMULA", 0, False, "", False))) = "NO" Then
                            ignoreFrmlaCols = modFunction4.getSpaceColSpecialStringValues(rowSpecialStr, "IGNR_FRMLA_COLS", 0)
                        End If
                    End If
                End If
                ' With column ids given and COLID on the marker row, the first line of
                ' `str_col_ids` is read as Excel header names. Each COLID pair has the form
                ' "gridcol|header". Example: headers "Name<TAB>GSTIN" and pairs "5|GSTIN,3|Name"
                ' turn the line into "3<TAB>5" and give `colMap` {"1","0"}, the input positions in
                ' pair order.
                If str_col_ids <> "" Then
                    If InStr(1, rowSpecialStr, "$%COLID$%", CompareMethod.Text) > 0 Then
                        colIdMapped = 1
                        lineArray = Split(Mid(str_col_ids, 1, InStr(1, str_col_ids, vbCrLf) - 1), vbTab)
                        If Mid(str_col_ids, 1, InStr(1, str_col_ids, vbCrLf) - 1) = "" Then
                            lineUb = -1
                        Else
                            lineUb = UBound(lineArray)
                        End If
                        ' `colMap` gets one slot per header cell. Slots not filled by a matched
                        ' pair are set to -1 afterwards, and the paste loop stops at the first -1.
                        ReDim colMap(lineUb)
                        mapCtr = 0
                        For ctr1 = LBound(lineArray) To lineUb
                            lineArray(ctr1) = Trim(lineArray(ctr1))
                        Next
                        ' Wrapping the line in tabs lets the `Replace` below match a whole header
                        ' cell only, so "Name" is not replaced inside "Supplier Name".
                        str_col_ids = vbTab & Join(lineArray, vbTab) & vbTab
                        colIdStr = modFunction4.getSpaceColSpecialStringValues(rowSpecialStr, "COLID", 0)
                        colIdPairs = Split(colIdStr, ",")
                        If colIdStr = "" Then
                            colIdPairCount = -1
                        Else
                            colIdPairCount = UBound(colIdPairs)
                        End If
                        For ctr1 = LBound(colIdPairs) To colIdPairCount
                            ' Each header named in a pair is replaced by its grid column number,
                            ' case-insensitively. A header that no pair names stays as text and
                            ' later gets an unfilled `ExcelImporting` slot.
                            str_col_ids = Replace(str_col_ids, vbTab & Trim(Split(colIdPairs(ctr1), "|")(1)) & vbTab, vbTab & Trim(Split(colIdPairs(ctr1), "|")(0)) & vbTab, 1, -1, CompareMethod.Text)
                            colIdName = UCase(Trim(Split(colIdPairs(ctr1), "|")(1)))
                            ' Finds the first header cell equal to the pair's header, ignoring
                            ' case. A pair whose header is absent adds nothing to `colMap`, so
                            ' later pairs move up one slot.
                            For ctr2 = LBound(lineArray) To lineUb
                                If Trim(lineArray(ctr2)) <> "" Then
                                    If colIdName = UCase(lineArray(ctr2)) Then
                                        colMap(mapCtr) = CStr(ctr2)
                                        mapCtr = mapCtr + 1
                                        Exit For
                                    End If
                                End If
                            Next
                        Next
                        For mapCtr = mapCtr To UBound(colMap)
                            colMap(mapCtr) = CStr(-1)
                        Next
                        ' Removes the wrapping tabs again. `arr_col_ids` then holds one entry per
                        ' input position and `colIdCount` its upper bound, which marks the mapping
                        ' as done.
                        str_col_ids = Mid(str_col_ids, 2, Len(str_col_ids) - 2)
                        arr_col_ids = Split(str_col_ids, vbTab)
                        If str_col_ids = "" Then
                            colIdCount = -1
                        Else
                            colIdCount = UBound(arr_col_ids)
                        End If
                    End If
                End If
                Exit For
            End If
        Next
        ' Walks down to the last row of the current category, or to `Rows`-1 if the category runs
        ' to the end. The paste starts at that row.
        For ctr = filemodule.rowsel To msfg1.Rows - 2
            If msfg1.get_TextMatrix(ctr, 14) <> msfg1.get_TextMatrix(ctr + 1, 14) Then
                Exit For
            End If
        Next
        ' For a PSEUDOFLEX row whose block is only this row and the next, and neither holds input,
        ' the paste starts on the current row instead. The empty current row is then filled rather
        ' than left above the data.
        If InStr(1, msfg1.get_TextMatrix(filemodule.rowsel, 27), "$%PSEUDOFLEX$%", CompareMethod.Text) > 0 Then
            If ctr = filemodule.rowsel + 1 Then
                If Not modFunction3.isRowhasinput_readall(msfg1, ctr) Then
                    If Not modFunction3.isRowhasinput_readall(msfg1, filemodule.rowsel) Then
                        ctr = filemodule.rowsel
                    End If
                End If
            End If
        End If
        importStartPos = ctr
        modifiedCol = modFunction4.GetGSTColnum(msfg1, msfg1.get_TextMatrix(importStartPos, 14), "Modified", -1, -1)
        ' Precedence reads this as GST and ((`importall` 11 and not `PEimport`) or `flagP`). This
        ' collects what the later row locking and upload marking need: the Origin column, PRSR_ID,
        ' the upload lock columns, the chksum and Uploaded columns, the AvoidLock flag and, for
        ' `flagP`, the e-return JSON reference id.
        If filemodule.GST_Software = 1 And (filemodule.importall = 11 And Not PEimport Or flagP) Then
            originCol = modFunction4.GetGSTColnum(msfg1, msfg1.get_TextMatrix(importStartPos, 14), "Origin", -1, -1)
            If modFunction3.get_origin_str(originStr, msfg1, 1, -1, False) Then
                prsrId = Trim(ModProcessFormula.getArgColVal("PRSR_ID", originStr))
            End If
            categoriesStr = modFunction4.GetFlexRowCategories(msfg1, -1, -1, "")
            arrCategories = Split(categoriesStr, ";")
            If categoriesStr = "" Then
                catCount = -1
            Else
                catCount = UBound(arrCategories)
            End If
            If InStr(1, msfg1.get_TextMatrix(1, 27), "$%UPLD_LCK_CL$%", CompareMethod.Text) > 0 Then
                uploadLockCols = modFunction4.getSpaceColSpecialStringValues(Trim(msfg1.get_TextMatrix(1, 27)), "UPLD_LCK_CL", 0)
                arrUploadLockCols = Split(uploadLockCols, ";")
                If uploadLockCols = "" Then
                    lckColCount = -1
                Else
                    lckColCount = UBound(arrUploadLockCols)
                End If
            End If
            ' UPLD_LCK_CL holds one ';'-separated entry per category when the counts match. The
            ' entry at the current category's position is then used; otherwise the first entry
            ' applies. Example: categories "B2B;B2C" with "3,4;5" give "5" for a B2C block, while
            ' "3,4" alone gives "3,4" for any block.
            If Trim(uploadLockCols) <> "" Then
                If lckColCount = catCount Then
                    For ctr1 = LBound(arrCategories) To catCount
                        If Trim(arrCategories(ctr1)) = Trim(msfg1.get_TextMatrix(importStartPos, 14)) Then
                            uploadLockCols = arrUploadLockCols(ctr1)
                            Exit For
                        End If
                    Next
                Else
                    uploadLockCols = arrUploadLockCols(0)
                End If
            End If
            If UCase(Trim(modFunction4.getSpaceColSpecialStringValues(Trim(msfg1.get_TextMatrix(0, 27)), "RECONCILE_TBL", 0))) = "YES" Then
                isReconcile = True
            End If
            chksumCol = modFunction4.GetGSTColnum(msfg1, Trim(msfg1.get_TextMatrix(importStartPos, 14)), "chksum", -1, -1)
            uploadedCol = modFunction4.GetGSTColnum(msfg1, Trim(msfg1.get_TextMatrix(importStartPos, 14)), "Uploaded", -1, -1)
            arrUploadLockCols = Nothing
            arrCategories = Nothing
            ' `avoidLock` comes from the group row of `frmfbt`'s grid at `rowselsub`. When True it
            ' prevents clearing Modified and locking in both the `flagP` marking and the
            ' JSONIMPORT pass.
            avoidLock = modFunction4.findidentification_fromgstgrouprow(My.Forms.frmfbt.msfg1, filemodule.rowselsub, "$%AvoidLock$%", 27, "$%DATFILE$%", 27)
            If flagP Then
                eRetRefId = Trim(modFunction4.SetAndGetGST_EreturnStatus("R", "GSTR" & gstrform, "JSONREFID", "", -1, "", Nothing, 0, False))
            End If
        End If
        lineStr = msfg1.get_TextMatrix(filemodule.rowsel, 11) & ","
        ' From here `rowsel` is the write cursor. It starts at the import start row and moves down
        ' one row each time a line is pasted.
        filemodule.rowsel = ctr
        ' Precedence groups this as (GST and `flgExcelImport`) or (`flgExcelImport`, non-GST and
        ' software 92E). The grid grows by the number of input lines, and the rows below the start
        ' row are rotated to the bottom, leaving fresh rows just after it. Example: 10 rows, start
        ' 5, 3 lines: rows 6 to 9 move to 9 to 12 and new rows sit at 6 to 8.
        If filemodule.GST_Software = 1 And flgExcelImport > 0 Or flgExcelImport > 0 And filemodule.GST_Software = 0 And filemodule.special_sw_name = "92E" Then
            ctr2 = msfg1.Rows - 1 - ctr
            ' Counts CRLF pairs. A final line without a trailing CRLF is not counted, which
            ' matches the paste loop, since that loop only takes lines that end in CRLF.
            lineCount = CInt((Len(inputText) - Len(Replace(inputText, vbCrLf, ""))) / 2)
            msfg1.Rows = msfg1.Rows + lineCount
            For ctr1 = 1 To ctr2
                msfg1.set_RowPosition(ctr + 1, msfg1.Rows - 1)
            Next
            If InStr(1, msfg1.get_TextMatrix(filemodule.rowsel, 27), "$%PSEUDOFLEX$%", CompareMethod.Text) > 0 Then
                filemodule.rowsel = filemodule.rowsel + 1
            End If
            ' `addrow` is called once per input line with the cursor stepping down; for PSEUDOFLEX
            ' it starts one row lower. The cursor is then put back to the start row.
            For ctr1 = 1 To lineCount
                modTB.addrow(msfg1, 0, False, False, False)
                filemodule.rowsel = filemodule.rowsel + 1
            Next
            filemodule.rowsel = ctr
            ' `flgExcelImport` is cleared while `ArrDType` is filled and then restored. `ArrDType`
            ' holds the validity type of columns 1 to Cols-1, with the row's column 11 and column
            ' 15 type strings in its last two slots.
            savedFlgExcelImport = flgExcelImport
            flgExcelImport = 0
            ModFilter.ArrDType = New Object(msfg1.Cols + 1) {}
            colTypeStr = Trim(msfg1.get_TextMatrix(filemodule.rowsel, 11))
            colTypeSubStr = Trim(msfg1.get_TextMatrix(filemodule.rowsel, 15))
            ModFilter.ArrDType(UBound(ModFilter.ArrDType) - 1) = colTypeStr
            ModFilter.ArrDType(UBound(ModFilter.ArrDType)) = colTypeSubStr
            For ctr = 1 To msfg1.Cols - 1
                ModFilter.ArrDType(ctr) = modFunction.checkfordatavalidity(colTypeStr, colTypeSubStr, ctr)
            Next
            flgExcelImport = savedFlgExcelImport
            ' `formatgrid` is applied to the new range from the start row to start plus line
            ' count, except during an all-child-tables import.
            If Not AllChildTablesImport Then
                modFunction.formatgrid(msfg1, filemodule.rowsel, "ADDROW", filemodule.rowsel + lineCount)
            End If
        End If
        ' `ExcelImporting` is built from `str_col_ids`, from every visible column not in
        ' `skipCols`, or from `ToColOrder`. For a column that accepts input, the type is the
        ' formula found in column 28's changed-text string if there is one, else the
        ' `checkfordatavalidity` result. `Locked` is set when that result starts with L.
        If ToColOrder = "" Then
            If str_col_ids <> "" Then
                colTypeStr = Trim(msfg1.get_TextMatrix(filemodule.rowsel, 11))
                colTypeSubStr = Trim(msfg1.get_TextMatrix(filemodule.rowsel, 15))
                ' Without a COLID mapping, the first tab-separated line of `str_col_ids` is taken
                ' as grid column numbers in input order.
                If arr_col_ids Is Nothing Then
                    arr_col_ids = Split(Split(str_col_ids, vbCrLf)(0), vbTab)
                End If
                ' `colIdCount` still at -2 means no COLID mapping ran, so the upper bound of the
                ' split is used instead.
                For ctr = LBound(arr_col_ids) To CInt(IIf(colIdCount <> -2, colIdCount, UBound(arr_col_ids)))
                    ' Entries containing * get no slot, so later entries shift one position. A
                    ' non-numeric entry still gets a slot, but none of its fields are set.
                    If InStr(1, arr_col_ids(ctr), "*") = 0 Then
                        ReDim Preserve ExcelImporting(impIdx)
                        If IsNumeric(arr_col_ids(ctr)) Then
                            ' `colsel` is pointed at the target column before the type and list
                            ' lookups, which are given -1 or `filemodule.colsel` rather than a
                            ' column taken from this loop.
                            filemodule.colsel = CInt(Val(arr_col_ids(ctr)))
                            dtypeStr = modFunction.checkfordatavalidity(colTypeStr, colTypeSubStr, -1)
                            If modFunction.checkwhetherinputexists(msfg1, filemodule.rowsel, CInt(Val(arr_col_ids(ctr)))) <> -1 Then
                                ExcelImporting(impIdx).InputCol = CStr(Val(arr_col_ids(ctr)))
                                formulaStr = modFunction3.Getformulafromchangedtextcol(msfg1.get_TextMatrix(filemodule.rowsel, 28), CStr(Val(arr_col_ids(ctr))))
                                If Trim(formulaStr) <> "" Then
                                    ExcelImporting(impIdx).dtype = formulaStr
                                Else
                                    ExcelImporting(impIdx).dtype = dtypeStr
                                End If
                                ExcelImporting(impIdx).Locked = CBool(IIf(Mid(Trim(dtypeStr), 1, 1) = "L", True, False))
                                ExcelImporting(impIdx).Skip = False
                                ' For `importall` 5, 11, 12 or 13, or a converter import, each
                                ' input column's dropdown items are captured when there are any;
                                ' otherwise only locked columns get them. Items are stored with
                                ' "?!" on both sides of each one, e.g. items A and B give
                                ' "?!A?!B?!". The list box is emptied after each capture so the
                                ' next column starts clean.
                                If filemodule.importall = 11 Or filemodule.importall = 12 Or filemodule.importall = 5 Or modFunction4.IsConvertorImport() Or filemodule.importall = 13 Then
                                    modTB.selectfromlist(msfg1, "", lstsalaryitems, filemodule.rssublist, filemodule.rowsel, filemodule.colsel, False, False, False, False)
                                    If lstsalaryitems.Items.Count > 0 Then
                                        ExcelImporting(impIdx).lst_items = "?!"
                                        For ctr1 = 0 To lstsalaryitems.Items.Count - 1
                                            ExcelImporting(impIdx).lst_items = ExcelImporting(impIdx).lst_items & Trim(CStr(lstsalaryitems.Items(ctr1))) & "?!"
                                        Next
                                        lstsalaryitems.Items.Clear()
                                        lstsalaryitems.ResetText()
                                    End If
                                Else
                                    If ExcelImporting(impIdx).Locked Then
                                        modTB.selectfromlist(msfg1, "", lstsalaryitems, filemodule.rssublist, filemodule.rowsel, filemodule.colsel, False, False, False, False)
                                        ExcelImporting(impIdx).lst_items = "?!"
                                        For ctr1 = 0 To lstsalaryitems.Items.Count - 1
                                            ExcelImporting(impIdx).lst_items = ExcelImporting(impIdx).lst_items & Trim(CStr(lstsalaryitems.Items(ctr1))) & "?!"
                                        Next
                                        lstsalaryitems.Items.Clear()
                                        lstsalaryitems.ResetText()
                                    End If
                                End If
                                ' A zero-width target column is widened to 1150 so its values can
                                ' be seen. If the header has COLWIDTH, row 1 column 31 is
                                ' remembered; `SetColWidth` runs afterwards only when that cell is
                                ' unchanged at the end.
                                If msfg1.get_ColWidth(CInt(Val(arr_col_ids(ctr)))) = 0 Then
                                    msfg1.set_ColWidth(CInt(Val(arr_col_ids(ctr))), 1150)
                                    If Trim(colWidthStr) = "" Then
                                        If InStr(1, msfg1.get_TextMatrix(0, 13), "COLWIDTH", CompareMethod.Text) > 0 Then
                                            colWidthStr = msfg1.get_TextMatrix(1, 31)
                                        End If
                                    End If
                                End If
                            Else
                                ExcelImporting(impIdx).InputCol = CStr(Val(arr_col_ids(ctr)))
                                ExcelImporting(impIdx).dtype = dtypeStr
                                ExcelImporting(impIdx).Locked = CBool(IIf(Mid(Trim(dtypeStr), 1, 1) = "L", True, False))
                                ExcelImporting(impIdx).Skip = True
                            End If
                        End If
                        impIdx = impIdx + 1
                    End If
                Next
            Else
                colTypeStr = Trim(msfg1.get_TextMatrix(filemodule.rowsel, 11))
                colTypeSubStr = Trim(msfg1.get_TextMatrix(filemodule.rowsel, 15))
                changedTextStr = msfg1.get_TextMatrix(filemodule.rowsel, 28)
                ' Only columns wider than zero and not listed in `skipCols` take part. `skipCols`
                ' is wrapped in commas so that column 1 does not match "11".
                For ctr = 1 To msfg1.Cols - 1
                    If msfg1.get_ColWidth(ctr) > 0 Then
                        includeCol = True
                        If Trim(skipCols) <> "" Then
                            If InStr(1, "," & skipCols & ",", "," & CStr(ctr) & ",") > 0 Then
                                includeCol = False
                            End If
                        End If
                        If includeCol Then
                            ReDim Preserve ExcelImporting(impIdx)
                            filemodule.colsel = ctr
                            dtypeStr = modFunction.checkfordatavalidity(colTypeStr, colTypeSubStr, -1)
                            If modFunction.checkwhetherinputexists(msfg1, filemodule.rowsel, ctr) <> -1 Then
                                ExcelImporting(impIdx).InputCol = CStr(ctr)
                                formulaStr = modFunction3.Getformulafromchangedtextcol(changedTextStr, CStr(ctr))
                                If Trim(formulaStr) <> "" Then
                                    ExcelImporting(impIdx).dtype = formulaStr
                                Else
                                    ExcelImporting(impIdx).dtype = dtypeStr
                                End If
                                ExcelImporting(impIdx).Locked = CBool(IIf(Mid(Trim(dtypeStr), 1, 1) = "L", True, False))
                                ExcelImporting(impIdx).Skip = False
                                If filemodule.importall = 11 Or filemodule.importall = 12 Or filemodule.importall = 5 Or modFunction4.IsConvertorImport() Or filemodule.importall = 13 Then
                                    modTB.selectfromlist(msfg1, "", lstsalaryitems, filemodule.rssublist, filemodule.rowsel, filemodule.colsel, False, False, False, False)
                                    If lstsalaryitems.Items.Count > 0 Then
                                        ExcelImporting(impIdx).lst_items = "?!"
                                        For ctr1 = 0 To lstsalaryitems.Items.Count - 1
                                            ExcelImporting(impIdx).lst_items = ExcelImporting(impIdx).lst_items & Trim(CStr(lstsalaryitems.Items(ctr1))) & "?!"
                                        Next
                                        lstsalaryitems.Items.Clear()
                                        lstsalaryitems.ResetText()
                                    End If
                                Else
                                    If ExcelImporting(impIdx).Locked Then
                                        modTB.selectfromlist(msfg1, "", lstsalaryitems, filemodule.rssublist, filemodule.rowsel, filemodule.colsel, False, False, False, False)
                                        ExcelImporting(impIdx).lst_items = "?!"
                                        For ctr1 = 0 To lstsalaryitems.Items.Count - 1
                                            ExcelImporting(impIdx).lst_items = ExcelImporting(impIdx).lst_items & Trim(CStr(lstsalaryitems.Items(ctr1))) & "?!"
                                        Next
                                        lstsalaryitems.Items.Clear()
                                        lstsalaryitems.ResetText()
                                    End If
                                End If
                            Else
                                ExcelImporting(impIdx).InputCol = CStr(ctr)
                                ExcelImporting(impIdx).dtype = dtypeStr
                                ExcelImporting(impIdx).Locked = CBool(IIf(Mid(Trim(dtypeStr), 1, 1) = "L", True, False))
                                ExcelImporting(impIdx).Skip = True
                            End If
                            impIdx = impIdx + 1
                        End If
                    End If
                Next
            End If
        Else
            ' `ToColOrder` is a ^-separated list of grid columns. Each may end in "|type", which
            ' is stored in `colDtypes` and used only when the column takes no input. Example:
            ' "3^5|N^CHK(2)" gives column 3, column 5 with N kept aside, and a CHK item stored as
            ' `outputcol` with an empty type.
            arrOrder = Split(ToColOrder, "^")
            If ToColOrder = "" Then
                orderCount = -1
            Else
                orderCount = UBound(arrOrder)
            End If
            colTypeStr = Trim(msfg1.get_TextMatrix(filemodule.rowsel, 11))
            colTypeSubStr = Trim(msfg1.get_TextMatrix(filemodule.rowsel, 15))
            changedTextStr = msfg1.get_TextMatrix(filemodule.rowsel, 28)
            For impIdx = LBound(arrOrder) To orderCount
                ReDim Preserve colDtypes(impIdx)
                ReDim Preserve ExcelImporting(impIdx)
                If InStr(1, arrOrder(impIdx), "|") > 0 Then
                    colDtypes(impIdx) = Mid(arrOrder(impIdx), InStrRev(arrOrder(impIdx), "|") + 1)
                    arrOrder(impIdx) = Mid(arrOrder(impIdx), 1, InStrRev(arrOrder(impIdx), "|") - 1)
                End If
                If InStr(1, arrOrder(impIdx), "CHK(", CompareMethod.Text) = 0 Then
                    ' `CShort` fails on a non-numeric item, and that error ends the paste through
                    ' `L1`.
                    filemodule.colsel = CShort(arrOrder(impIdx))
                    If modFunction.checkwhetherinputexists(msfg1, filemodule.rowsel, CShort(arrOrder(impIdx))) <> -1 Then
                        dtypeStr = modFunction.checkfordatavalidity(colTypeStr, colTypeSubStr, -1)
                        ExcelImporting(impIdx).InputCol = arrOrder(impIdx)
                        formulaStr = modFunction3.Getformulafromchangedtextcol(changedTextStr, arrOrder(impIdx))
                        If Trim(formulaStr) <> "" Then
                            ExcelImporting(impIdx).dtype = formulaStr
                        Else
                            ExcelImporting(impIdx).dtype = dtypeStr
                        End If
                        ExcelImporting(impIdx).Locked = CBool(IIf(Mid(Trim(dtypeStr), 1, 1) = "L", True, False))
                        ExcelImporting(impIdx).Skip = False
                        If filemodule.importall = 11 Or filemodule.importall = 12 Or filemodule.importall = 5 Or modFunction4.IsConvertorImport() Or filemodule.importall = 13 Then
                            modTB.selectfromlist(msfg1, "", lstsalaryitems, filemodule.rssublist, filemodule.rowsel, filemodule.colsel, False, False, False, False)
                            If lstsalaryitems.Items.Count > 0 Then
                                ExcelImporting(impIdx).lst_items = "?!"
                                For ctr1 = 0 To lstsalaryitems.Items.Count - 1
                                    ExcelImporting(impIdx).lst_items = ExcelImporting(impIdx).lst_items & Trim(CStr(lstsalaryitems.Items(ctr1))) & "?!"
                                Next
                                lstsalaryitems.Items.Clear()
                                lstsalaryitems.ResetText()
                            End If
                        Else
                            If ExcelImporting(impIdx).Locked Then
                                modTB.selectfromlist(msfg1, "", lstsalaryitems, filemodule.rssublist, filemodule.rowsel, filemodule.colsel, False, False, False, False)
                                ExcelImporting(impIdx).lst_items = "?!"
                                For ctr1 = 0 To lstsalaryitems.Items.Count - 1
                                    ExcelImporting(impIdx).lst_items = ExcelImporting(impIdx).lst_items & Trim(CStr(lstsalaryitems.Items(ctr1))) & "?!"
                                Next
                                lstsalaryitems.Items.Clear()
                                lstsalaryitems.ResetText()
                            End If
                        End If
                        ' For a locked column, when column 20 holds ±FS± followed by a number and
                        ' a comma, the entry whose column equals that number gets `SplProcess`.
                        ' Example: "±FS±7," marks column 7; the 4 added to the positions skips the
                        ' ±FS± text itself.
                        If ExcelImporting(impIdx).Locked Then
                            fsStr = Trim(msfg1.get_TextMatrix(filemodule.rowsel, 20))
                            If InStr(1, fsStr, "±FS±") > 0 Then
                                fsPos = InStr(1, fsStr, "±FS±")
                                fsEndPos = InStr(fsPos + 4, fsStr, ",")
                                fsCol = CInt(Val(Mid(fsStr, fsPos + 4, fsEndPos - fsPos - 4)))
                                If CDbl(arrOrder(impIdx)) = fsCol Then
                                    ExcelImporting(impIdx).SplProcess = True
                                End If
                            End If
                        End If
                    Else
                        ' A column without input keeps its number in `outputcol` and takes its
                        ' type from the "|type" suffix, which may be empty.
                        ExcelImporting(impIdx).outputcol = arrOrder(impIdx)
                        ExcelImporting(impIdx).dtype = colDtypes(impIdx)
                        ExcelImporting(impIdx).Locked = CBool(IIf(Mid(Trim(ExcelImporting(impIdx).dtype), 1, 1) = "L", True, False))
                        ExcelImporting(impIdx).Skip = False
                    End If
                Else
                    ExcelImporting(impIdx).outputcol = arrOrder(impIdx)
                    ExcelImporting(impIdx).dtype = ""
                    ExcelImporting(impIdx).Locked = False
                    ExcelImporting(impIdx).Skip = False
                End If
            Next
        End If
        hasErr = False
        ' `flg_avoid_list` stays True for the whole paste and is cleared at the end and in `L1`.
        filemodule.flg_avoid_list = True
        PrimaryKey = ""
        arr_PrimaryKey = Nothing
        gridPkCols = ""
        arrGridPkCols = Nothing
        id1A2A = ""
        pkColTypes = Nothing
        unionRange = Nothing
        If inputText <> "" Then
            ' For `PEimport` or `flagP`, item 3 of `GivenCollection` lists the key grid columns
            ' and item 1 gives the grid row to start the search from. Each key column is mapped to
            ' the index of the entry whose `InputCol` equals it; a missing key leaves an empty
            ' slot. Example: keys "2,4", where only 4 is at entry 1, give ",1".
            If filemodule.GST_Software = 1 Then
                If PEimport OrElse flagP Then
                    If Trim(CStr(GivenCollection(3))) <> "" Then
                        keyCols = Split(CStr(GivenCollection(3)), ",")
                        If GivenCollection(3) = "" Then
                            keyColCount = -1
                        Else
                            keyColCount = UBound(keyCols)
                        End If
                        givenRow = CInt(GivenCollection(1))
                        For ctr = LBound(keyCols) To keyColCount
                            For ctr1 = LBound(ExcelImporting) To UBound(ExcelImporting)
                                If ExcelImporting(ctr1).InputCol = keyCols(ctr) Then
                                    keyIdxStr = keyIdxStr & CStr(ctr1) & ","
                                    Exit For
                                End If
                            Next
                            ' The inner loop ran off the end without a match, so an empty position
                            ' is added to keep `keyIdxStr` aligned with `keyCols`.
                            If ctr1 > UBound(ExcelImporting) Then
                                keyIdxStr = keyIdxStr & ","
                            End If
                        Next
                        If Trim(keyIdxStr) <> "" Then
                            keyIdxStr = Mid(keyIdxStr, 1, Len(keyIdxStr) - 1)
                        End If
                    End If
                End If
            End If
            If Not colTypesDone Or filemodule.GST_Software = 0 Then
                If (PEimport OrElse flagP) And filemodule.GST_Software = 1 Then
                    ' The key index list is split once here so that each line can pick its key
                    ' values by position in the paste loop.
                    arrKeyIdx = Split(keyIdxStr, ",")
                    If keyIdxStr = "" Then
                        keyIdxCount = -1
                    Else
                        keyIdxCount = UBound(arrKeyIdx)
                    End If
                End If
                ' Duplicate filtering for a plain GST paste (`importall` 0, neither `PEimport` nor
                ' `flagP`). The header's PRIMARYKEY gives one ';'-separated key per category,
                ' chosen the same way as the upload lock columns. The Origin column is then put in
                ' front and '!' marks are removed, giving a comma list of grid key columns.
                If filemodule.GST_Software = 1 And Not PEimport And Not flagP And filemodule.importall = 0 Then
                    headerSpecial = msfg1.get_TextMatrix(0, 27)
                    headerSpecial1 = msfg1.get_TextMatrix(1, 27)
                    If InStr(1, headerSpecial, "$%PRIMARYKEY$%", CompareMethod.Text) > 0 Then
                        PrimaryKey = modFunction4.getSpaceColSpecialStringValues(Trim(headerSpecial), "PRIMARYKEY", 0)
                        arr_PrimaryKey = Split(PrimaryKey, ";")
                        If PrimaryKey = "" Then
                            primaryKeyCount = -1
                        Else
                            primaryKeyCount = UBound(arr_PrimaryKey)
                        End If
                    End If
                    categoriesStr = modFunction4.GetFlexRowCategories(msfg1, 0, msfg1.Rows - 1, "")
                    arrCategories = Split(categoriesStr, ";")
                    If categoriesStr = "" Then
                        catCount = -1
                    Else
                        catCount = UBound(arrCategories)
                    End If
                    originCol = modFunction4.GetGSTColnum(msfg1, msfg1.get_TextMatrix(catFirstRow, 14), "Origin", -1, -1)
                    If InStr(1, headerSpecial1, "$%ORIGIN_STR$%", CompareMethod.Text) > 0 Then
                        originStr = modFunction4.getSpaceColSpecialStringValues(Trim(headerSpecial1), "ORIGIN_STR", 0)
                        If filemodule.special_sw_name <> "GSTANNUAL" Then
                            ' Outside GSTANNUAL, when the origin string names 1A2A_ID 2A (from
                            ' 2021) and `frmfbt`'s row 2 column 5 reports GSTR2B or quarterly
                            ' GSTR2B imported, the id is switched to 2B before PRSR_ID and 1A2A_ID
                            ' are read.
                            If InStr(1, originStr, "#1A2A_ID$2A|", CompareMethod.Text) > 0 And filemodule.ay_First_part >= 2021 Then
                                gstnStatus = My.Forms.frmfbt.msfg1.get_TextMatrix(2, 5)
                                If InStr(1, gstnStatus, "#GSTR2B_Imported$YES|", CompareMethod.Text) > 0 Or InStr(1, gstnStatus, "#GSTR2B_QTLY_Imported$YES|", CompareMethod.Text) > 0 Then
                                    originStr = Replace(originStr, "#1A2A_ID$2A|", "#1A2A_ID$2B|")
                                End If
                            End If
                        End If
                        prsrId = Trim(ModProcessFormula.getArgColVal("PRSR_ID", originStr))
                        id1A2A = Trim(ModProcessFormula.getArgColVal("1A2A_ID", originStr))
                    End If
                    If Trim(PrimaryKey) <> "" Then
                        If primaryKeyCount = catCount Then
                            curCategory = Trim(msfg1.get_TextMatrix(catFirstRow, 14))
                            For ctr = LBound(arrCategories) To catCount
                                If Trim(arrCategories(ctr)) = curCategory Then
                                    PrimaryKey = arr_PrimaryKey(ctr)
                                    Exit For
                                End If
                            Next
                        Else
                            PrimaryKey = arr_PrimaryKey(0)
                        End If
                        If Not originCol = -1 Then
                            ' Example: Origin at column 2 and key "4,!6" give "2,4,6" once the '!'
                            ' marks are removed.
                            PrimaryKey = CStr(originCol) & "," & PrimaryKey
                        End If
                        PrimaryKey = Replace(PrimaryKey, "!", "")
                        arr_PrimaryKey = Split(PrimaryKey, ",")
                        If PrimaryKey = "" Then
                            primaryKeyCount = -1
                        Else
                            primaryKeyCount = UBound(arr_PrimaryKey)
                        End If
                        ' `grdcol_arr` translates the key grid columns into positions within
                        ' `ExcelImporting`, so that each input line's key cells can be read by tab
                        ' position.
                        gridPkCols = grdcol_arr(ExcelImporting, PrimaryKey)
                        arrGridPkCols = Split(gridPkCols, ",")
                        If gridPkCols = "" Then
                            gridPkColCount = -1
                        Else
                            gridPkColCount = UBound(arrGridPkCols)
                        End If
                        ' `pkColTypes` receives the types of the key columns, read around the row
                        ' just above the import start, for the per-line key check.
                        modFunction4.GetColTypesFormatchingCols(msfg1, arr_PrimaryKey, pkColTypes, importStartPos - 1, primaryKeyCount)
                        ' Only when the category already has at least two rows above the start
                        ' row. The input text is loaded into a new `MsfgInter` grid with one spare
                        ' column. The existing rows and the temporary grid are both passed to
                        ' `GST_Reconcile_SortRows` on the key, and the grid's `Clip` becomes the
                        ' new input text.
                        If catFirstRow + 1 < importStartPos Then
                            gridIdx = My.Forms.frmmain.MsfgInter.UBound() + 1
                            My.Forms.frmmain.MsfgInter.Load(CShort(gridIdx))
                            My.Forms.frmmain.MsfgInter(gridIdx).Name = modFunction3.getArrayGridname(My.Forms.frmmain.MsfgInter(gridIdx).Name, gridIdx)
                            My.Forms.frmmain.MsfgInter(gridIdx).Rows = 0
                            My.Forms.frmmain.MsfgInter(gridIdx).Cols = 0
                            modTB.CopyFrmClipboardToGrd(inputText, My.Forms.frmmain.MsfgInter(gridIdx), Nothing, -1, 1, 1, True)
                            My.Forms.frmmain.MsfgInter(gridIdx).Cols = My.Forms.frmmain.MsfgInter(gridIdx).Cols + 1
                            sortType = Trim(msfg1.get_TextMatrix(importStartPos, 11))
                            sortTypeSub = Trim(msfg1.get_TextMatrix(importStartPos, 15))
                            ' The flag passed to both sort calls differs by whether `prsrId` is
                            ' empty or `id1A2A` is greater. This is a string comparison, so "10"
                            ' is less than "9".
                            If prsrId = "" Or id1A2A > prsrId Then
                                ModFilter.GST_Reconcile_SortRows(msfg1, catFirstRow, importStartPos - 1, PrimaryKey, 7, sortType, sortTypeSub, False, False, 0, False, Nothing, 1, Nothing, "", False)
                                ModFilter.GST_Reconcile_SortRows(My.Forms.frmmain.MsfgInter(gridIdx), 0, My.Forms.frmmain.MsfgInter(gridIdx).Rows - 1, gridPkCols, My.Forms.frmmain.MsfgInter(gridIdx).Cols - 1, sortType, sortTypeSub, False, False, 0, True, Nothing, 2, importRange, "", False)
                            Else
                                ModFilter.GST_Reconcile_SortRows(msfg1, catFirstRow, importStartPos - 1, PrimaryKey, 7, sortType, sortTypeSub, True, False, 0, False, Nothing, 1, Nothing, "", False)
                                ModFilter.GST_Reconcile_SortRows(My.Forms.frmmain.MsfgInter(gridIdx), 0, My.Forms.frmmain.MsfgInter(gridIdx).Rows - 1, gridPkCols, My.Forms.frmmain.MsfgInter(gridIdx).Cols - 1, sortType, sortTypeSub, True, False, 0, True, Nothing, 2, importRange, "", False)
                            End If
                            My.Forms.frmmain.MsfgInter(gridIdx).Cols = My.Forms.frmmain.MsfgInter(gridIdx).Cols - 1
                            inputText = ""
                            My.Forms.frmmain.MsfgInter(gridIdx).Col = 0
                            My.Forms.frmmain.MsfgInter(gridIdx).Row = 0
                            My.Forms.frmmain.MsfgInter(gridIdx).RowSel = My.Forms.frmmain.MsfgInter(gridIdx).Rows - 1
                            My.Forms.frmmain.MsfgInter(gridIdx).ColSel = My.Forms.frmmain.MsfgInter(gridIdx).Cols - 1
                            inputText = My.Forms.frmmain.MsfgInter(gridIdx).Clip
                            ' When `Clip` returns no CRLF, its CR row breaks are turned into CRLF
                            ' and one more is added at the end, so the line loop reads every row,
                            ' the last included.
                            If InStr(1, inputText, vbCrLf) = 0 Then
                                inputText = Replace(inputText, vbCr, vbCrLf) & vbCrLf
                            End If
                            ' Unloaded here on success; `gridIdx` goes back to 0 so that `L1` does
                            ' not try to unload it again.
                            My.Forms.frmmain.MsfgInter.Unload(CShort(gridIdx))
                            gridIdx = 0
                        End If
                    End If
                    pkStartRow = catFirstRow
                    ' `xlRowNum` starts one row above the sheet's first data row (C1) and goes up
                    ' by one per line, so it names the sheet row of the current line for duplicate
                    ' collection.
                    xlRowNum = CInt(Val(Trim(CStr(importRange.Worksheet.Cells(1, 3).value))) - 1)
                End If
                If filemodule.GST_Software = 1 And Not PEimport And Not flagP And Not filemodule.importall = 11 And Not filemodule.importall = 12 Then
                    ' `arr_data` holds errors as (0,i) = "line,column" and (1,i) = message. Slot 0
                    ' stays empty and errors start at 1, which is why the marking loop at the end
                    ' begins at `LBound`+1.
                    ReDim arr_data(1, 0)
                    xlRowOffset = 0
                Else
                    If importRange IsNot Nothing Then
                        xlRowOffset = 0
                    End If
                End If
                ' Takes `inputText` one CRLF-terminated line at a time; text after the last CRLF
                ' is never pasted. `xlRowOffset` numbers lines from 1, in the plain GST mode or
                ' when a range is given, so each line maps back to its sheet row.
                Do While InStr(1, inputText, vbCrLf) <> 0
                    If (filemodule.GST_Software = 1 And Not PEimport And Not flagP And Not filemodule.importall = 11 And Not filemodule.importall = 12) OrElse importRange IsNot Nothing Then
                        xlRowOffset = xlRowOffset + 1
                    End If
                    impIdx = 0
                    rowPasted = False
                    ' Lets queued events run: on every line outside GST except software 92E, and
                    ' otherwise when `rowsel` is a multiple of 100. `rowsel` is saved and put back
                    ' around the call so that any event handler that moves it cannot shift the
                    ' write cursor.
                    If filemodule.GST_Software = 0 And Not filemodule.special_sw_name = "92E" Or filemodule.rowsel Mod 100 = 0 Then
                        tmpRowsel = filemodule.rowsel
                        Application.DoEvents()
                        filemodule.rowsel = tmpRowsel
                    End If
                    firstColState = 0
                    xlRowNum = xlRowNum + 1
                    ' `lineStr` keeps the line with a trailing tab, so it always contains at least
                    ' one tab. `lineArray` is the same line split on tabs, with `lineUb` -1 for an
                    ' empty line, because splitting "" still yields one element.
                    lineStr = Mid(inputText, 1, InStr(1, inputText, vbCrLf) - 1) & vbTab
                    lineArray = Split(Mid(inputText, 1, InStr(1, inputText, vbCrLf) - 1), vbTab)
                    If Mid(inputText, 1, InStr(1, inputText, vbCrLf) - 1) = "" Then
                        lineUb = -1
                    Else
                        lineUb = UBound(lineArray)
                    End If
                    originMatches = True
                    ' When both `xlOriginCol` and `xlOriginInterCol` are given (1-based input
                    ' positions), a line is kept if its inter column equals `reconOrigin`. If the
                    ' inter column is blank, the line is kept when its origin column is blank or
                    ' equals `reconOrigin`. Comparisons are trimmed and case-insensitive, and
                    ' lines too short to reach the inter column are kept.
                    If Not xlOriginCol = -1 And Not xlOriginInterCol = -1 Then
                        If Not xlOriginInterCol - 1 > lineUb Then
                            If Trim(lineArray(xlOriginInterCol - 1)) = "" Then
                                If Not UCase(Trim(lineArray(xlOriginCol - 1))) = reconOrigin And Not UCase(Trim(lineArray(xlOriginCol - 1))) = "" Then
                                    originMatches = False
                                End If
                            Else
                                If UCase(Trim(lineArray(xlOriginInterCol - 1))) <> reconOrigin Then
                                    originMatches = False
                                End If
                            End If
                        End If
                    End If
                    If originMatches Then
                        ' In GST mode a line is dropped when it is only tabs, or when key columns
                        ' are known and `IsExcelPKExistsInGrid` reports its key among the existing
                        ' rows. Outside GST every line that reaches here is pasted.
                        If Not (PEimport OrElse flagP) Then
                            doImportRow = True
                            If filemodule.GST_Software = 1 Then
                                If Not Trim(gridPkCols) = "" And InStr(1, lineStr, vbTab) > 0 Then
                                    If Replace(lineStr, vbTab, "") <> "" Then
                                        If modFunction3.IsExcelPKExistsInGrid(msfg1, importStartPos - 1, lineStr, arrGridPkCols, arr_PrimaryKey, pkColTypes, pkStartRow, gridPkColCount, primaryKeyCount) Then
                                            doImportRow = False
                                        End If
                                    Else
                                        doImportRow = False
                                    End If
                                Else
                                    If Replace(lineStr, vbTab, "") = "" Then
                                        doImportRow = False
                                    End If
                                End If
                            End If
                            If doImportRow Then
                                If filemodule.GST_Software = 1 And Not PEimport And Not filemodule.importall = 11 And Not filemodule.importall = 12 Then
                                    rowHasErr = False
                                    xlColNum = 0
                                Else
                                    If importRange IsNot Nothing Then
                                        xlColNum = 0
                                    End If
                                End If
                                ' With a COLID mapping, `colMap` gives the input positions in pair
                                ' order and the loop ends at the first -1. Otherwise input
                                ' position and entry index are the same, and input cells beyond
                                ' the last entry are ignored.
                                For ctr = LBound(lineArray) To lineUb
                                    If colIdMapped = 1 Then
                                        If CDbl(colMap(ctr)) = -1 Then
                                            Exit For
                                        End If
                                        impIdx = CShort(colMap(ctr))
                                    Else
                                        impIdx = ctr
                                        If impIdx > UBound(ExcelImporting) Then
                                            Exit For
                                        End If
                                    End If
                                    cellValue = lineArray(impIdx)
                                    If (filemodule.GST_Software = 1 And Not PEimport And Not filemodule.importall = 11 And Not filemodule.importall = 12) OrElse importRange IsNot Nothing Then
                                        xlColNum = impIdx + 1
                                    End If
                                    ' A cell of 255 or more '#' characters, coming from an Excel
                                    ' application older than version 14, is re-read straight from
                                    ' the worksheet. The row is the line offset added to the
                                    ' range's first row, and the column is the 1-based input
                                    ' position.
                                    If Len(cellValue) >= 255 AndAlso Len(Replace(cellValue, "#", "")) = 0 AndAlso importRange IsNot Nothing AndAlso importRange.application.version < 14 Then
                                        cellValue = CStr(importRange.Worksheet.cells(xlRowOffset - 1 + importRange.row, xlColNum).value)
                                    End If
                                    ' `PEimport` lines are never written to the grid. In GST mode
                                    ' with `importall` 0, 11 or 12, or from 2019 when the row has
                                    ' FirstcolNR, leading blank cells are skipped. The first
                                    ' non-blank cell is pasted with the first-cell flag True and
                                    ' later cells with False; `firstColState` goes from 0 (none
                                    ' yet) to 1 (this cell) to 2 (done).
                                    If Not PEimport Then
                                        If filemodule.GST_Software = 1 And (filemodule.importall = 0 Or filemodule.importall = 11 Or filemodule.importall = 12) Or filemodule.ay_First_part >= 2019 And InStr(1, msfg1.get_TextMatrix(filemodule.rowsel, 27), "$%FirstcolNR$%", CompareMethod.Text) > 0 Then
                                            If firstColState = 0 And Not Trim(cellValue) = "" Then
                                                firstColState = 1
                                            End If
                                            If firstColState = 1 Then
                                                firstColState = 2
                                                If filemodule.GST_Software = 1 And Not filemodule.importall = 11 And Not filemodule.importall = 12 Then
                                                    ' For a plain GST paste, `PasteStrToGrdCell` reports
                                                    ' problems through `cellErrMsg`. A False result
                                                    ' without a message becomes "Invalid Data!", and the
                                                    ' rest of the line is abandoned; the message is
                                                    ' recorded by the check after the loop.
                                                    If Not PasteStrToGrdCell(cellValue, ExcelImporting, impIdx, strID, hasErr, rowPasted, msfg1, txtinput, txtdummy, lstsalaryitems, True, -1, cellErrMsg) Then
                                                        If Trim(cellErrMsg) = "" Then
                                                            cellErrMsg = "Invalid Data!"
                                                        End If
                                                        Exit For
                                                    End If
                                                Else
                                                    If Not PasteStrToGrdCell(cellValue, ExcelImporting, impIdx, strID, hasErr, rowPasted, msfg1, txtinput, txtdummy, lstsalaryitems, True, -1, "") Then
                                                        Exit For
                                                    End If
                                                End If
                                            Else
                                                If firstColState = 2 Then
                                                    If filemodule.GST_Software = 1 And Not filemodule.importall = 11 And Not filemodule.importall = 12 Then
                                                        If Not PasteStrToGrdCell(cellValue, ExcelImporting, impIdx, strID, hasErr, rowPasted, msfg1, txtinput, txtdummy, lstsalaryitems, False, -1, cellErrMsg) Then
                                                            If Trim(cellErrMsg) = "" Then
                                                                cellErrMsg = "Invalid Data!"
                                                            End If
                                                            Exit For
                                                        End If
                                                    Else
                                                        If Not PasteStrToGrdCell(cellValue, ExcelImporting, impIdx, strID, hasErr, rowPasted, msfg1, txtinput, txtdummy, lstsalaryitems, False, -1, "") Then
                                                            Exit For
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        Else
                                            ' In other modes every cell is pasted with the
                                            ' caller's `startCol`, and a False result ends the
                                            ' line without recording a message.
                                            If Not PasteStrToGrdCell(cellValue, ExcelImporting, impIdx, strID, hasErr, rowPasted, msfg1, txtinput, txtdummy, lstsalaryitems, False, startCol, "") Then
                                                Exit For
                                            End If
                                        End If
                                    End If
                                    ' A message left by a successful cell paste is recorded at
                                    ' once against this line and column and then cleared, so one
                                    ' line can collect several errors.
                                    If filemodule.GST_Software = 1 And Not PEimport And Not filemodule.importall = 11 And Not filemodule.importall = 12 Then
                                        If Trim(cellErrMsg) <> "" Then
                                            rowHasErr = True
                                            errCount = errCount + 1
                                            ReDim Preserve arr_data(1, errCount)
                                            arr_data(0, errCount) = CStr(xlRowOffset) & "," & CStr(xlColNum)
                                            arr_data(1, errCount) = cellErrMsg
                                            cellErrMsg = ""
                                        End If
                                    End If
                                    ' Uses the same throttling as the DoEvents call. The bar moves
                                    ' one step per cell and restarts from 0 at its maximum, so it
                                    ' cycles rather than showing overall progress.
                                    If filemodule.GST_Software = 0 And Not filemodule.special_sw_name = "92E" Or filemodule.rowsel Mod 100 = 0 Then
                                        If Not Prg1.Value < Prg1.Maximum Then
                                            Prg1.Value = 0
                                        End If
                                        Prg1.Value = Prg1.Value + 1
                                        Prg1.Refresh()
                                    End If
                                Next
                                If filemodule.GST_Software = 1 And Not PEimport And Not filemodule.importall = 11 And Not filemodule.importall = 12 Then
                                    If Trim(cellErrMsg) <> "" Then
                                        rowHasErr = True
                                        errCount = errCount + 1
                                        ReDim Preserve arr_data(1, errCount)
                                        arr_data(0, errCount) = CStr(xlRowOffset) & "," & CStr(xlColNum)
                                        arr_data(1, errCount) = cellErrMsg
                                        cellErrMsg = ""
                                    End If
                                End If
                            Else
                                ' A non-blank line that was dropped in GST mode is passed with its
                                ' sheet row to `GetExcelUnionObj`, which can fill `unionRange` and
                                ' `hasUnionRows`. Those two drive the duplicate highlighting at
                                ' the end.
                                If filemodule.GST_Software = 1 AndAlso Replace(lineStr, vbTab, "") <> "" Then
                                    modFunction3.GetExcelUnionObj(importRange.Worksheet, xlRowNum, unionRange, hasUnionRows, -1, UBound(ExcelImporting) + 1)
                                End If
                            End If
                        End If
                        ' For `PEimport` or `flagP`, the line's values at the key positions are
                        ' joined with "%$|", leaving empty text for a key with no entry. Grid rows
                        ' of `givenRow`'s category whose key columns match, ignoring case and
                        ' spaces, are then marked. `flagP` appends "//" and the reference id to
                        ' Uploaded, clears Modified unless AvoidLock, and locks the upload
                        ' columns, skipping rows marked ERR; `PEimport` marks column 6 ERR.
                        If PEimport OrElse flagP Then
                            If Trim(Replace(keyIdxStr, ",", "")) <> "" Then
                                lineCells = Split(lineStr, vbTab)
                                If lineStr = "" Then
                                    lineCellCount = -1
                                Else
                                    lineCellCount = UBound(lineCells)
                                End If
                                For ctr = LBound(arrKeyIdx) To UBound(arrKeyIdx)
                                    If arrKeyIdx(ctr) = "" Then
                                        keyValues = keyValues & "%$|"
                                    Else
                                        keyValues = keyValues & lineCells(CInt(arrKeyIdx(ctr))) & "%$|"
                                    End If
                                Next
                                lineCells = Nothing
                            End If
                            givenCategory = Trim(msfg1.get_TextMatrix(givenRow, 14))
                            If Trim(keyValues) <> "" Then
                                ' Drops the trailing three-character separator before splitting,
                                ' so "A%$|B%$|" becomes "A" and "B".
                                keyValues = Mid(keyValues, 1, Len(keyValues) - 3)
                                arrKeyValues = Split(keyValues, "%$|")
                                If keyValues = "" Then
                                    keyValueCount = -1
                                Else
                                    keyValueCount = UBound(arrKeyValues)
                                End If
                                For ctr = givenRow To msfg1.Rows - 1
                                    If Trim(msfg1.get_TextMatrix(ctr, 14)) <> Trim(msfg1.get_TextMatrix(givenRow, 14)) Then
                                        Exit For
                                    End If
                                    If Not keyValueCount = -1 Then
                                        keyMatched = True
                                    End If
                                    For ctr1 = LBound(arrKeyValues) To keyValueCount
                                        ' Example: grid "27ab c" matches key value "27ABC",
                                        ' because spaces are removed and case is ignored on both
                                        ' sides.
                                        If UCase(Replace(Trim(msfg1.get_TextMatrix(ctr, CInt(keyCols(ctr1)))), " ", "")) <> UCase(Replace(Trim(arrKeyValues(ctr1)), " ", "")) Then
                                            keyMatched = False
                                            Exit For
                                        End If
                                    Next
                                    If keyMatched Then
                                        If flagP Then
                                            If UCase(Trim(msfg1.get_TextMatrix(ctr, 6))) <> "ERR" Then
                                                msfg1.set_TextMatrix(ctr, uploadedCol, msfg1.get_TextMatrix(ctr, uploadedCol) & "//" & eRetRefId)
                                                If Not avoidLock Then
                                                    msfg1.set_TextMatrix(ctr, modifiedCol, "")
                                                End If
                                                modFunction4.LockInputColumns(msfg1, uploadLockCols, ctr)
                                            End If
                                        Else
                                            msfg1.set_TextMatrix(ctr, 6, "ERR")
                                        End If
                                    End If
                                Next
                                keyValues = ""
                            End If
                        End If
                        ' A line with any recorded error counts as not pasted, so the write cursor
                        ' stays on its row.
                        If filemodule.GST_Software = 1 And Not PEimport And Not flagP And Not filemodule.importall = 11 And Not filemodule.importall = 12 Then
                            If rowHasErr Then
                                errRowsFound = True
                                rowPasted = False
                            End If
                        End If
                        If rowPasted Then
                            filemodule.rowsel = filemodule.rowsel + 1
                        Else
                            ' The partly written row is taken out of the result. On a PSEUDOFLEX
                            ' row, its first input column (1, or 3 when column 19 has F) is
                            ' cleared, `removeblankrow` runs and the formula is recalculated.
                            ' Otherwise the row is moved to the bottom and counted in
                            ' `errRowsMoved`, so the grid can be cut by that many rows later.
                            If filemodule.GST_Software = 1 And Not PEimport And Not flagP And Not filemodule.importall = 11 And Not filemodule.importall = 12 Then
                                If rowHasErr Then
                                    If InStr(1, msfg1.get_TextMatrix(filemodule.rowsel, 27), "$%PSEUDOFLEX$%", CompareMethod.Text) > 0 Then
                                        If InStr(1, msfg1.get_TextMatrix(filemodule.rowsel, 19), "F") = 0 Then
                                            filemodule.colsel = 1
                                        Else
                                            filemodule.colsel = 3
                                        End If
                                        msfg1.set_TextMatrix(filemodule.rowsel, filemodule.colsel, "")
                                        modTB.removeblankrow(msfg1, False, False, 1, False)
                                        modFunction.processformula(msfg1, filemodule.rowsel, False, False, False, False, False, False, "", 0)
                                    Else
                                        msfg1.set_RowPosition(filemodule.rowsel, msfg1.Rows - 1)
                                        errRowsMoved = errRowsMoved + 1
                                    End If
                                End If
                            End If
                        End If
                    End If
                    ' Moves past the line and its two-character CRLF.
                    inputText = Mid(inputText, InStr(1, inputText, vbCrLf) + 2)
                Loop
            End If
            ' When column 19 of the cursor row contains F, `gen_SlNo` renumbers the category.
            If InStr(1, UCase(msfg1.get_TextMatrix(filemodule.rowsel, 19)), "F") > 0 Then
                modFunction.gen_SlNo(msfg1, msfg1.get_TextMatrix(filemodule.rowsel, 14), 1)
            End If
        Else
            ' When the text is empty and a source grid is given, rows 1 and onward of `msfg` are
            ' pasted. `FromColOrder` is a ^-separated list of source columns; they are read in
            ' order into entries 0, 1, 2 and so on. The first-cell rule applies for software GST,
            ' GSTANNUAL and GSTCOMPOSITION, and from 2019 for FirstcolNR.
            If msfg IsNot Nothing Then
                For ctr = 1 To msfg.Rows - 1
                    firstColState = 0
                    impIdx = 0
                    rowPasted = False
                    arrOrder = Split(FromColOrder, "^")
                    If FromColOrder = "" Then
                        orderCount = -1
                    Else
                        orderCount = UBound(arrOrder)
                    End If
                    For ctr1 = LBound(arrOrder) To orderCount
                        cellValue = msfg.get_TextMatrix(ctr, CInt(arrOrder(ctr1)))
                        If filemodule.special_sw_name = "GST" Or filemodule.special_sw_name = "GSTANNUAL" Or UCase(Trim(filemodule.special_sw_name)) = "GSTCOMPOSITION" Or filemodule.ay_First_part >= 2019 And InStr(1, msfg1.get_TextMatrix(filemodule.rowsel, 27), "$%FirstcolNR$%", CompareMethod.Text) > 0 Then
                            If firstColState = 0 And Not Trim(cellValue) = "" Then
                                firstColState = 1
                            End If
                            If firstColState = 1 Then
                                firstColState = 2
                                If Not PasteStrToGrdCell(cellValue, ExcelImporting, impIdx, strID, hasErr, rowPasted, msfg1, txtinput, txtdummy, lstsalaryitems, True, -1, "") Then
                                    Exit For
                                End If
                            Else
                                If firstColState = 2 Then
                                    If Not PasteStrToGrdCell(cellValue, ExcelImporting, impIdx, strID, hasErr, rowPasted, msfg1, txtinput, txtdummy, lstsalaryitems, False, -1, "") Then
                                        Exit For
                                    End If
                                End If
                            End If
                        Else
                            If Not PasteStrToGrdCell(cellValue, ExcelImporting, impIdx, strID, hasErr, rowPasted, msfg1, txtinput, txtdummy, lstsalaryitems, False, -1, "") Then
                                Exit For
                            End If
                        End If
                        ' Unlike the text path, the entry index moves on for every source column,
                        ' including skipped leading blanks, and the row stops once entries run
                        ' out.
                        impIdx = impIdx + 1
                        If impIdx > UBound(ExcelImporting) Then
                            Exit For
                        End If
                        If Not Prg1.Value < Prg1.Maximum Then
                            Prg1.Value = 0
                        End If
                        Prg1.Value = Prg1.Value + 1
                        Prg1.Refresh()
                    Next
                    If rowPasted Then
                        filemodule.rowsel = filemodule.rowsel + 1
                    End If
                Next
            End If
        End If
        ' Hands the caller the row where the paste began, before any later adjustment of
        ' `importStartPos`.
        ImportStartRow = importStartPos
        ' Removes rows that were added in advance but not filled. Starting one row below the
        ' cursor, rows that are blank in column 14 or belong to the imported category are rotated
        ' to the bottom and counted in `ctr2`. The grid is then cut by that count. Outside GST at
        ' least two rows must remain below the cursor, and the loop stops one row earlier.
        If filemodule.GST_Software = 1 And flgExcelImport > 0 Or flgExcelImport > 0 And filemodule.GST_Software = 0 And filemodule.special_sw_name = "92E" Then
            ctr2 = 0
            ctr = filemodule.rowsel + 1
            If filemodule.GST_Software = 1 Or filemodule.GST_Software = 0 And ctr < msfg1.Rows - 1 Then
                Do While Not ctr + ctr2 > msfg1.Rows - 1
                    If msfg1.get_TextMatrix(ctr, 14) = "" Or msfg1.get_TextMatrix(ctr, 14) = msfg1.get_TextMatrix(ImportStartRow, 14) Then
                        msfg1.set_RowPosition(ctr, msfg1.Rows - 1)
                        ctr2 = ctr2 + 1
                        If filemodule.GST_Software = 0 And ctr2 + ctr >= msfg1.Rows - 1 Then
                            Exit Do
                        End If
                    Else
                        Exit Do
                    End If
                Loop
                msfg1.Rows = msfg1.Rows - ctr2
            End If
        End If
        ' Rows that were moved to the bottom because of errors are cut off, and the rows from the
        ' start row on are renumbered.
        If errRowsMoved > 0 Then
            msfg1.Rows = msfg1.Rows - errRowsMoved
            modTB.renumber_flex_rows(msfg1, ImportStartRow, False)
        End If
        lineStr = ""
        ' With GRANULARITY in the header, the start moves back to the category's first row when
        ' the row above is in the same category. `lineStr` now holds the granularity value for the
        ' recalculation loop.
        If InStr(1, msfg1.get_TextMatrix(0, 27), "$%GRANULARITY$%", CompareMethod.Text) > 0 Then
            If msfg1.get_TextMatrix(importStartPos - 1, 14) = msfg1.get_TextMatrix(importStartPos, 14) Then
                importStartPos = modFunction.searchforcategory(msfg1, msfg1.get_TextMatrix(importStartPos, 14), 0, 0, "")
            End If
            lineStr = modFunction4.getSpaceColSpecialStringValues(Trim(msfg1.get_TextMatrix(0, 27)), "GRANULARITY", 0)
        End If
        ' If the start row's formula contains GSTFLEX, its flex columns are collected so that the
        ' recalculation loop blanks them on every imported row. For a reconcile table the Origin
        ' column is first refilled: its formula is the '\'-separated part at the same position as
        ' Origin in column 12's comma-separated id list, evaluated per row with `frow` set.
        If filemodule.GST_Software = 1 Then
            rowFormula = modFunction3.get_formula(msfg1, importStartPos, 0)
            If InStr(1, rowFormula, "GSTFLEX", CompareMethod.Text) > 0 Then
                isGstFlex = True
                If InStr(1, msfg1.get_TextMatrix(0, 27), "$%RECONCILE_TBL$%", CompareMethod.Text) > 0 Then
                    originCol = modFunction4.GetGSTColnum(msfg1, Trim(msfg1.get_TextMatrix(importStartPos, 14)), "Origin", -1, -1)
                    colIdsStr = msfg1.get_TextMatrix(importStartPos, 12)
                    arrColIds = Split(colIdsStr, ",")
                    If colIdsStr = "" Then
                        colIdsCount = -1
                    Else
                        colIdsCount = UBound(arrColIds)
                    End If
                    formulaParts = Split(rowFormula, "\")
                    If rowFormula = "" Then
                        formulaPartCount = -1
                    Else
                        formulaPartCount = UBound(formulaParts)
                    End If
                    originFormula = ""
                    For ctr2 = LBound(arrColIds) To colIdsCount
                        If CDbl(arrColIds(ctr2)) = originCol Then
                            originFormula = formulaParts(ctr2)
                            Exit For
                        End If
                    Next
                    arrColIds = Nothing
                    formulaParts = Nothing
                    For ctr = importStartPos To msfg1.Rows - 2
                        If msfg1.get_TextMatrix(ctr, 14) <> msfg1.get_TextMatrix(ctr + 1, 14) Then
                            Exit For
                        End If
                        filemodule.frow = ctr
                        msfg1.set_TextMatrix(ctr, originCol, ModProcessFormula.get_result_from_formula(msfg1, originFormula))
                    Next
                End If
                ' Takes the text after GSTFLEX, skipping two more characters, up to the next ')'.
                ' That text is split on "$%U$%", and the second '|' field of each item is kept as
                ' a column number, or -1 if it is not numeric. Example: "GSTFLEX((A|4$%U$%B|x))"
                ' gives {4, -1}.
                rowFormula = Mid(rowFormula, InStr(1, rowFormula, "GSTFLEX", CompareMethod.Text) + Len("GSTFLEX") + 2)
                rowFormula = Mid(rowFormula, 1, InStr(1, rowFormula, ")") - 1)
                flexItems = Split(rowFormula, "$%U$%")
                If rowFormula = "" Then
                    flexCount = -1
                Else
                    flexCount = UBound(flexItems)
                End If
                ReDim flexCols(flexCount)
                For flexIdx = LBound(flexCols) To UBound(flexCols)
                    flexParts = Split(flexItems(flexIdx), "|")
                    If flexItems(flexIdx) = "" Then
                        flexPartCount = -1
                    Else
                        flexPartCount = UBound(flexParts)
                    End If
                    If IsNumeric(flexParts(1)) Then
                        flexCols(flexIdx) = CInt(Val(flexParts(1)))
                    Else
                        flexCols(flexIdx) = -1
                    End If
                Next
                flexParts = Nothing
            End If
        End If
        ' LOCKCOLS from row 1 is the lock list used for rows of another origin on a reconcile
        ' table.
        lockColsStr = modFunction4.getSpaceColSpecialStringValues(msfg1.get_TextMatrix(1, 27), "LOCKCOLS", 0)
        ' `processformula` sees the ignored formula columns only during the recalculation loops
        ' below. The value is cleared right after them and in `L1`.
        avoid_processformula_xlimport = ignoreFrmlaCols
        If filemodule.GST_Software = 1 Then
            If Not filemodule.ay_First_part < 2022 Then
                ' From 2022, a 2XFXPROCESS header runs an extra recalculation pass over the block
                ' before the main one.
                If InStr(1, msfg1.get_TextMatrix(0, 27), "$%2XFXPROCESS$%", CompareMethod.Text) > 0 Then
                    ctr = ImportStartRow
                    Do While Not ctr > msfg1.Rows - 2
                        If msfg1.get_TextMatrix(ctr, 14) <> msfg1.get_TextMatrix(ctr + 1, 14) Then
                            Exit Do
                        End If
                        filemodule.rowsel = ctr
                        If Not PEimport And Not flagP Then
                            modFunction.processformula(msfg1, filemodule.rowsel, True, False, False, False, False, False, "", 0)
                        End If
                        ctr = ctr + 1
                    Loop
                End If
            End If
        End If
        ' Main pass from `importStartPos`. Each step compares the row with the next, so the loop
        ' stops at the first row whose successor has a different column 14 value and does not
        ' process that row. Each row is recalculated, flex columns are blanked, and rows are
        ' locked or their names collected.
        ctr = importStartPos
        Do While Not ctr > msfg1.Rows - 2
            If msfg1.get_TextMatrix(ctr, 14) <> msfg1.get_TextMatrix(ctr + 1, 14) Then
                Exit Do
            End If
            filemodule.rowsel = ctr
            If Not PEimport And Not flagP Then
                modFunction.processformula(msfg1, filemodule.rowsel, True, False, False, False, False, False, "", 0)
            End If
            If filemodule.GST_Software = 1 Then
                If isGstFlex Then
                    For flexIdx = LBound(flexCols) To UBound(flexCols)
                        If Not flexCols(flexIdx) = -1 Then
                            msfg1.set_TextMatrix(ctr, flexCols(flexIdx), "")
                        End If
                    Next
                End If
                ' For `importall` 11 or 12, rows from `ImportStartRow` on: a blank name sets
                ' `nameBlank` once, but only when both columns are known. JSONIMPORT rows get
                ' Modified cleared and are locked unless AvoidLock. A blank or PRSR_ID origin
                ' locks the upload columns only when chksum or Uploaded is filled; another origin
                ' locks LOCKCOLS on a reconcile table and the upload columns otherwise.
                If (filemodule.importall = 11 Or filemodule.importall = 12) And Not PEimport And Not flagP Then
                    If Not ctr < ImportStartRow Then
                        If Not nameBlank Then
                            If Not nameCol = -1 And Not gstinCol = -1 Then
                                If Trim(msfg1.get_TextMatrix(ctr, nameCol)) = "" Then
                                    nameBlank = True
                                End If
                            End If
                        End If
                        If InStr(1, msfg1.get_TextMatrix(ctr, 35), "$%JSONIMPORT$%", CompareMethod.Text) > 0 Then
                            If Not modifiedCol = -1 And Not avoidLock Then
                                msfg1.set_TextMatrix(ctr, modifiedCol, "")
                            End If
                            If Not avoidLock Then
                                If Not originCol = -1 Then
                                    If Trim(msfg1.get_TextMatrix(ctr, originCol)) = "" Or StrComp(Trim(msfg1.get_TextMatrix(ctr, originCol)), prsrId, CompareMethod.Text) = 0 Then
                                        If Not chksumCol = -1 And Not uploadedCol = -1 Then
                                            If Not Trim(msfg1.get_TextMatrix(ctr, chksumCol)) = "" Or Not Trim(msfg1.get_TextMatrix(ctr, uploadedCol)) = "" Then
                                                modFunction4.LockInputColumns(msfg1, uploadLockCols, ctr)
                                            End If
                                        End If
                                    Else
                                        If isReconcile Then
                                            modFunction4.LockInputColumns(msfg1, lockColsStr, ctr)
                                        Else
                                            modFunction4.LockInputColumns(msfg1, uploadLockCols, ctr)
                                        End If
                                    End If
                                Else
                                    If Not chksumCol = -1 And Not uploadedCol = -1 Then
                                        If Not Trim(msfg1.get_TextMatrix(ctr, chksumCol)) = "" Or Not Trim(msfg1.get_TextMatrix(ctr, uploadedCol)) = "" Then
                                            modFunction4.LockInputColumns(msfg1, uploadLockCols, ctr)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                Else
                    ' Otherwise each row with a non-blank name from `ImportStartRow` on is added
                    ' to `TempGrdGSTN` as name, GSTIN and "2". `TempGrdGSTN` must therefore be
                    ' supplied whenever both columns were found.
                    If Not skipGstnList Then
                        If Not ctr < ImportStartRow Then
                            If Not nameCol = -1 And Not gstinCol = -1 Then
                                If Trim(msfg1.get_TextMatrix(ctr, nameCol)) <> "" Then
                                    TempGrdGSTN.AddItem("")
                                    TempGrdGSTN.set_TextMatrix(TempGrdGSTN.rows - 1, 0, msfg1.get_TextMatrix(ctr, nameCol))
                                    TempGrdGSTN.set_TextMatrix(TempGrdGSTN.rows - 1, 1, msfg1.get_TextMatrix(ctr, gstinCol))
                                    TempGrdGSTN.set_TextMatrix(TempGrdGSTN.rows - 1, 2, "2")
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            If lineStr <> "" AndAlso Not PEimport And Not flagP Then
                ModFilter.GST_AllSameGranularityRows_ProcessFormula(msfg1, filemodule.rowsel, True, 1, lineStr)
            End If
            ctr = ctr + 1
        Loop
        avoid_processformula_xlimport = ""
        If filemodule.GST_Software = 1 Then
            ' A blank name seen in the JSON pass is recorded as NAMEBLNK YES in row 0 column 35.
            If nameBlank Then
                msfg1.set_TextMatrix(0, 35, modFunction4.SetSpaceColSpecialStringValues(Trim(msfg1.get_TextMatrix(0, 35)), "NAMEBLNK", "YES", 0))
            End If
            If TempGrdGSTN IsNot Nothing Then
                If TempGrdGSTN.rows > 0 Then
                    ' When the collected list came from a customer list, `TempGrdGSTN` gets
                    ' CUSTMRLST in row 0 column 3.
                    If UCase(Trim(modFunction4.getSpaceColSpecialStringValues(Trim(msfg1.get_TextMatrix(0, 27)), "GETCUSTMRLST", 0))) = "YES" Then
                        TempGrdGSTN.set_TextMatrix(0, 3, "CUSTMRLST")
                    End If
                End If
            End If
        End If
        ' The row where the main pass stopped is recalculated without the flag passed as True in
        ' the loop.
        filemodule.rowsel = ctr
        If Not PEimport And Not flagP Then
            modFunction.processformula(msfg1, filemodule.rowsel, False, False, False, False, False, False, "", 0)
        End If
        If Trim(colWidthStr) <> "" Then
            If colWidthStr = msfg1.get_TextMatrix(1, 31) Then
                ModFilter.SetColWidth(msfg1, 0, "", False)
            End If
        End If
        ' Undoes the FULLVIEW setup made before the paste and recalculates the same row as before,
        ' so the view state matches what it was before the import.
        If filemodule.GST_Software = 1 And filemodule.ay_First_part < 2020 Then
            If InStr(1, msfg1.get_TextMatrix(0, 13), "$%FULLVIEW$%", CompareMethod.Text) > 0 Then
                msfg1.set_TextMatrix(1, 6, "")
                tmpRowsel = filemodule.rowsel
                filemodule.rowsel = 0
                If Not PEimport And Not flagP Then
                    modFunction.processformula(msfg1, filemodule.rowsel, True, False, False, False, False, False, "", 0)
                End If
                filemodule.rowsel = tmpRowsel
            End If
        Else
            msfg1.set_TextMatrix(0, 27, Replace(msfg1.get_TextMatrix(0, 27), "$%FULLVIEW$%YES$%FULLVIEW$%", ""))
            If Not fullViewRow = -1 Then
                If filemodule.GST_Software = 0 Or Not PEimport And Not flagP Then
                    tmpRowsel = filemodule.rowsel
                    filemodule.rowsel = fullViewRow
                    modFunction.processformula(msfg1, filemodule.rowsel, True, False, False, False, False, False, "", 0)
                    filemodule.rowsel = tmpRowsel
                End If
            End If
        End If
        filemodule.flg_avoid_list = False
        SelectChkBoxesForXlImport(msfg1, chkBoxSel, True)
        chkBoxSel = Nothing
        modFunction.bDontDisplayListBox = 0
        Cursor.Current = Cursors.Arrow
        If Not filemodule.importall = 11 And Not filemodule.importall = 12 Then
            Prg1.Visible = False
        End If
        msfg1.Redraw = savedRedraw
        ' `hasErr` comes from `PasteStrToGrdCell`. With `SwRowNumLoopIndx` 0 it is reported
        ' through `flgErr`. Otherwise the name in `frmmain`'s current row column 1, up to any ':',
        ' is added once to `ErrMsgForm26ASImport`, comma-separated, with `Avoidformloadforvarref`
        ' raised around the access.
        If hasErr Then
            If filemodule.SwRowNumLoopIndx = 0 Then
                flgErr = True
            Else
                errFormName = Trim(My.Forms.frmmain.msfg1.get_TextMatrix(filemodule.rowselmain, 1))
                If InStr(1, errFormName, ":") > 0 Then
                    errFormName = Mid(errFormName, 1, InStr(1, errFormName, ":") - 1)
                End If
                modFunction3.Avoidformloadforvarref = 1
                If My.Forms.frmEreturnSubmit.ErrMsgForm26ASImport <> "" Then
                    If InStr(1, My.Forms.frmEreturnSubmit.ErrMsgForm26ASImport, errFormName) = 0 Then
                        My.Forms.frmEreturnSubmit.ErrMsgForm26ASImport = My.Forms.frmEreturnSubmit.ErrMsgForm26ASImport & ", " & errFormName
                    End If
                Else
                    My.Forms.frmEreturnSubmit.ErrMsgForm26ASImport = errFormName
                End If
                modFunction3.Avoidformloadforvarref = 0
            End If
        End If
        ' `placetxtflag` is raised only while `txtinput` is cleared, and dropped straight after.
        filemodule.placetxtflag = True
        txtinput.Text = ""
        filemodule.placetxtflag = False
        txtinput.Visible = False
        lstsalaryitems.Visible = False
        ' The caller's selection is restored; in GST mode the grid's own `Row` and `Col` are moved
        ' there too.
        filemodule.rowsel = savedRowsel
        filemodule.colsel = savedColsel
        If filemodule.GST_Software = 1 Then
            msfg1.Row = filemodule.rowsel
            msfg1.Col = filemodule.colsel
        End If
        filemodule.no_rwcl_chg = savedNoRwclChg
        modTB.ClearUndoGrid(Form1, False, Nothing)
        If colTypesDone Then
            arrTemp2 = Nothing
            arrTemp1 = Nothing
        End If
        If PEimport OrElse flagP Then
            keyCols = Nothing
            arrKeyValues = Nothing
        End If
        ModFilter.ArrDType = Nothing
        filemodule.swLoading = savedSwLoading
        ' For a plain GST paste from a sheet with duplicates, the data area gets fixed colour
        ' codes. That area runs from row C1 down to the used range's last row, across the imported
        ' columns. INTER!I1 is set to HASERROR when empty, and the collected duplicate rows get
        ' their own colour. Events and screen updating are off during this.
        If filemodule.GST_Software = 1 And Not PEimport And Not flagP And Not filemodule.importall = 11 And Not filemodule.importall = 12 Then
            If hasUnionRows Then
                importRange.Application.EnableEvents = False
                importRange.Application.ScreenUpdating = False
                importRange.Worksheet.Range(importRange.Worksheet.Cells(Val(Trim(CStr(importRange.Worksheet.Cells(1, 3).value))), 1), importRange.Worksheet.Cells(modFunction3.get_TextUsedRangeRowCol(importRange.Worksheet, False, False, True, False), UBound(ExcelImporting) + 1)).Interior.color = -4142
                If Trim(CStr(importRange.Worksheet.Parent.Worksheets("INTER").Cells(1, 9).value)) = "" Then
                    importRange.Worksheet.Parent.Worksheets("INTER").Cells(1, 9).value = "HASERROR"
                End If
                unionRange.Interior.color = 15855615
                dupRowsFound = True
                importRange.Application.EnableEvents = True
                importRange.Application.ScreenUpdating = True
            End If
            ' Except for an all-child-tables import, the sheet range from row C1 over the import
            ' plus one extra column is passed to `ExcelSort` keyed on that extra column. The
            ' column is then deleted.
            If Not (filemodule.GST_Software = 1 And AllChildTablesImport) Then
                modFunction4.ExcelSort(importRange.Worksheet, CStr(importRange.columns.count + 1), importRange.Worksheet.Range(importRange.Worksheet.Cells(Val(Trim(CStr(importRange.Worksheet.Cells(1, 3).value))), 1), importRange.Worksheet.Cells(Val(Trim(CStr(importRange.Worksheet.Cells(1, 3).value))) + importRange.rows.count, importRange.columns.count + 1)), False)
                importRange.Worksheet.columns(importRange.columns.count + 1).delete()
            End If
            xlSheet = importRange.Worksheet
            If dupRowsFound Or errRowsFound Then
                modFunction3.errorFound_inXL = True
                errRowsList = "|"
                If errRowsFound Then
                    For errIdx = LBound(arr_data, 2) + 1 To UBound(arr_data, 2)
                        errXlRow = CInt(Split(arr_data(0, errIdx), ",")(0))
                        errXlCol = CShort(Split(arr_data(0, errIdx), ",")(1))
                        errText = arr_data(1, errIdx)
                        xlSheet.Cells(errXlRow - 1 + importRange.row, errXlCol).AddComment(text:=Trim(errText))
                        xlSheet.Cells(errXlRow - 1 + importRange.row, errXlCol).Interior.color = 16512751
                        xlSheet.Cells(errXlRow - 1 + importRange.row, errXlCol).Font.color = 4934655
                        If InStr("|" & errRowsList & "|", "|" & CStr(errXlRow + xlHeaderRow - 1) & "|") = 0 Then
                            errRowsList = errRowsList & CStr(errXlRow + xlHeaderRow - 1) & "|"
                        End If
                    Next
                    arr_data = Nothing
                End If
                ' An all-child-tables import passes the error row list to `delete_nonErrorRows`
                ' for the range.
                If AllChildTablesImport Then
                    modFunction3.delete_nonErrorRows(importRange, errRowsList)
                End If
                If unionRange IsNot Nothing Then
                    For Each dupRow In unionRange.rows
                        xlSheet.Cells(CInt(dupRow.row), 1).AddComment(text:="Duplicate row")
                    Next
                End If
                ' The sheet is selected with the cursor on column A of row `xlHeaderRow`, and row
                ' 1 and the row just above `xlHeaderRow` are hidden.
                xlSheet.Select()
                xlSheet.Range("A" & Val(CStr(xlHeaderRow))).Select()
                xlSheet.rows(1).EntireRow.Hidden = True
                xlSheet.rows(xlHeaderRow - 1).EntireRow.Hidden = True
            Else
                ' With no errors or duplicates, an all-child-tables import calls
                ' `delete_nonErrorRows` with an empty list and hides the sheet if it is visible.
                If AllChildTablesImport Then
                    modFunction3.delete_nonErrorRows(importRange, "")
                    If xlSheet.Visible <> CByte(0) Then
                        SetXlSheetVisibility(xlSheet.Parent.Worksheets(xlSheet.Index), 0)
                    End If
                End If
            End If
            xlSheet = Nothing
            arr_PrimaryKey = Nothing
            arrGridPkCols = Nothing
            pkColTypes = Nothing
        End If
        unionRange = Nothing
        arr_col_ids = Nothing
        colIdPairs = Nothing
        colMap = Nothing
        lineArray = Nothing
        Exit Sub
' Error path: restores the same saved globals as the normal exit, removes the FULLVIEW marker, and
' logs `Err.Description` with the method name. A temporary `MsfgInter` grid is unloaded when
' `gridIdx` still points at one. Rows already pasted or added stay in `msfg1`.
L1:
        filemodule.swLoading = savedSwLoading
        filemodule.rowsel = savedRowsel
        filemodule.colsel = savedColsel
        Cursor.Current = Cursors.Arrow
        If filemodule.GST_Software = 1 And filemodule.ay_First_part < 2020 Then
            If InStr(1, msfg1.get_TextMatrix(0, 13), "$%FULLVIEW$%", CompareMethod.Text) > 0 Then msfg1.set_TextMatrix(1, 6, "")
        Else
            msfg1.set_TextMatrix(0, 27, Replace(msfg1.get_TextMatrix(0, 27), "$%FULLVIEW$%YES$%FULLVIEW$%", ""))
        End If
        avoid_processformula_xlimport = ""
        filemodule.no_rwcl_chg = savedNoRwclChg
        filemodule.flg_avoid_list = False
        msfg1.Redraw = savedRedraw
        ModFilter.ArrDType = Nothing
        If Not filemodule.importall = 11 And Not filemodule.importall = 12 Then
            Prg1.Visible = False
        End If
        modFunction.bDontDisplayListBox = 0
        unionRange = Nothing
        modFunction.msglog(Err.Description & Space(10) & "PasteExcel_Click", False, True)
        If gridIdx > 0 AndAlso gridIdx <= My.Forms.frmmain.MsfgInter.UBound() Then My.Forms.frmmain.MsfgInter.Unload(CShort(gridIdx))
    End Sub
End Module
