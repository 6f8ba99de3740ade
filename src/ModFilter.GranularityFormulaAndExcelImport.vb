' Supports grid forms. GST_AllSameGranularityRows_ProcessFormula keeps a per-row snapshot of
' "granularity" column values in column 7 and uses it to re-run processformula on sibling rows of
' the same category whose key columns match the edited row's current or previous values.
' GetExcelImportFormatCols maps grid column numbers to visible export positions, briefly switching
' on a full view and re-running formulas to do so. Other helpers read a header comment, find the
' last blank row of a range, measure list items and read one record from a binary file. rowsel and
' caniE are saved and restored around the calls that change them.
Option Strict Off
Option Explicit On

Partial Module ModFilter

    ''' <summary>
    ''' Only acts when GST_Software is 1, the window is a child window and column 9 of CurrRow is
    ''' "0". The key column list comes from the GRANULARITY value in header column 27, or from
    ''' strGran when it is passed. With flgUpdateOldValsOnly = 1 it only stores a snapshot;
    ''' otherwise it recalculates matching rows in the contiguous category block and then CurrRow.
    ''' </summary>
    Public Sub GST_AllSameGranularityRows_ProcessFormula(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef CurrRow As Integer, Optional ByRef flgProcessAll As Boolean = True, Optional ByVal flgUpdateOldValsOnly As Byte = 0, Optional ByVal strGran As String = "")
        On Error GoTo ErrHandler
        Dim fg1Redraw As Boolean
        Dim arrGran() As String
        Dim arrgranules() As String
        Dim arrGLBgranules() As String = Nothing
        Dim arroldgranvals() As String
        Dim ubArrGran As Integer
        Dim ubGranules As Integer
        ' -2 marks that no explicit bound was computed, so every loop below then falls back to
        ' UBound(arrGLBgranules).
        Dim ubGLBgranules As Integer = -2
        Dim strOldVal As String
        Dim strNewVal As String
        Dim rowupto As Integer
        Dim igranvals As Integer
        Dim iCol As Integer
        Dim strGranularityVals As String
        Dim flgNewGranule As Boolean
        Dim flgglb As Boolean
        Dim strgt As String
        Dim flgprev As Boolean
        Dim ay As Boolean

        Dim found As Boolean

        fg1Redraw = msfg1.Redraw
        strOldVal = ""
        strGranularityVals = ""
        strNewVal = ""

        ' This header marker turns granularity processing off for the whole grid.
        If InStr(1, msfg1.TextMatrix(0, 27), "$%NOGRANULARITYPROCESS$%", CompareMethod.Text) > 0 Then Exit Sub
        If GST_Software = 1 And inchildwindow = True Then
            If msfg1.TextMatrix(CurrRow, 9) <> "0" Then Exit Sub

            If InStr(1, msfg1.TextMatrix(0, 27), "$%GRANULARITY$%", CompareMethod.Text) = 0 Then Exit Sub

            If strGran = "" Then
                strGran = getSpaceColSpecialStringValues(Trim(msfg1.TextMatrix(0, 27)), "GRANULARITY")
            End If

            If InStr(1, strGran, "GLOB_", CompareMethod.Text) > 0 Then flgglb = True
            ' With several categories, the i-th ";" entry pairs with the i-th category from
            ' GetFlexRowCategories, matched on column 14. For example, strGran "3,4;5" with
            ' categories "A;B" gives key columns 3 and 4 for rows in A and column 5 for rows in B.
            If InStr(1, strGran, ";", CompareMethod.Binary) > 0 Then
                arrGran = Split(strGran, ";")
                If strGran = "" Then
                    ubArrGran = -1
                Else
                    ubArrGran = UBound(arrGran)
                End If

                strgt = GetFlexRowCategories(msfg1, 0, msfg1.Rows - 1)
                arrgranules = Split(strgt, ";")
                If strgt = "" Then
                    ubGranules = -1
                Else
                    ubGranules = UBound(arrgranules)
                End If

                If Not flgglb Then
                    For iCol = 0 To ubGranules
                        If arrgranules(iCol) = msfg1.TextMatrix(CurrRow, 14) Then
                            arrGLBgranules = Split(arrGran(iCol), ",")
                            If arrGran(iCol) = "" Then
                                ubGLBgranules = -1
                            Else
                                ubGLBgranules = UBound(arrGLBgranules)
                            End If
                            Exit For
                        End If
                    Next
                Else
                    For iCol = 0 To ubGranules
                        If arrgranules(iCol) = msfg1.TextMatrix(CurrRow, 14) Then
                            strNewVal = GetGlobalConstantValue(arrGran(iCol), "")
                            ' Keeps the text after the first "]". If there is no "]", InStr
                            ' returns 0 and Mid starts at 1, so the whole value is kept.
                            strNewVal = Mid(strNewVal, InStr(1, strNewVal, "]", CompareMethod.Binary) + 1)
                            Exit For
                        End If
                    Next
                End If

            Else
                If Not flgglb Then
                    arrGLBgranules = Split(strGran, ",")
                    If strGran = "" Then
                        ubGLBgranules = -1
                    Else
                        ubGLBgranules = UBound(arrGLBgranules)
                    End If
                Else
                    strNewVal = GetGlobalConstantValue(strGran, "")
                    strNewVal = Mid(strNewVal, InStr(1, strNewVal, "]", CompareMethod.Binary) + 1)
                End If
            End If
            ' Snapshot-only mode records the current key values as GRANOLDVALS and returns without
            ' recalculating, so a later call can compare against them.
            If flgUpdateOldValsOnly = 1 Then
                If flgglb = True Then
                    Call set_granularity(strNewVal, arrGLBgranules, msfg1, CurrRow, ubGLBgranules)
                End If
                For igranvals = 0 To IIf(ubGLBgranules <> -2, ubGLBgranules, UBound(arrGLBgranules))
                    ' Builds "#col$value|" pairs. For example, columns 3 and 4 holding X and Y
                    ' give "#3$X|#4$Y|".
                    strGranularityVals = strGranularityVals & "#" & arrGLBgranules(igranvals) & "$" & msfg1.TextMatrix(CurrRow, arrGLBgranules(igranvals)) & "|"
                Next
                msfg1.TextMatrix(CurrRow, 7) = SetSpaceColSpecialStringValues(msfg1.TextMatrix(CurrRow, 7), "GRANOLDVALS", strGranularityVals)
                arrgranules = Nothing
                arrGran = Nothing
                arrGLBgranules = Nothing
                arroldgranvals = Nothing
                Exit Sub
            End If

            ' Walks upward to find the first row of CurrRow's category block. If every row above
            ' shares the category, rowupto keeps its default of 0.
            For iCol = CurrRow - 1 To 0 Step -1
                If msfg1.TextMatrix(iCol, 14) <> msfg1.TextMatrix(CurrRow, 14) Then
                    rowupto = iCol + 1
                    Exit For
                End If
            Next

            strOldVal = getSpaceColSpecialStringValues(msfg1.TextMatrix(CurrRow, 7), "GRANOLDVALS")
            If flgglb Then
                Call set_granularity(strNewVal, arrGLBgranules, msfg1, CurrRow, ubGLBgranules)
            End If

            ' Old values are uppercased and trimmed to match the comparison at 160. They stay
            ' empty when no earlier snapshot exists.
            ReDim arroldgranvals(IIf(ubGLBgranules <> -2, ubGLBgranules, UBound(arrGLBgranules)))
            For igranvals = 0 To IIf(ubGLBgranules <> -2, ubGLBgranules, UBound(arrGLBgranules))
                If strOldVal <> "" Then
                    arroldgranvals(igranvals) = UCase(Trim(getArgColVal(arrGLBgranules(igranvals), strOldVal)))
                End If
                strGranularityVals = strGranularityVals & "#" & arrGLBgranules(igranvals) & "$" & msfg1.TextMatrix(CurrRow, arrGLBgranules(igranvals)) & "|"
            Next

            ' The snapshot is rewritten whenever the key values changed. flgprev is set only when
            ' an earlier snapshot existed, and that enables matching on the old values.
            If UCase(Trim(strOldVal)) <> UCase(Trim(strGranularityVals)) Then
                msfg1.TextMatrix(CurrRow, 7) = SetSpaceColSpecialStringValues(msfg1.TextMatrix(CurrRow, 7), "GRANOLDVALS", strGranularityVals)
                If strOldVal <> "" Then
                    flgprev = True
                End If
            End If

            iCol = rowupto
            Processformula_calledproc = "GST_AllSameGranularityRows_ProcessFormula1"
            ' Redraw is suspended only for ay_First_part of 2022 or later, and the same condition
            ' controls restoring it.
            If ay_First_part >= 2022 Then
                ay = msfg1.Redraw
                msfg1.Redraw = False
            End If
            ' Stops at the first row whose category differs, so only the contiguous block starting
            ' at rowupto is considered.
            Do Until iCol > msfg1.Rows - 1
                If msfg1.TextMatrix(iCol, 14) = msfg1.TextMatrix(CurrRow, 14) Then
                    If iCol <> CurrRow Then
                        flgNewGranule = True
                        For igranvals = 0 To IIf(ubGLBgranules <> -2, ubGLBgranules, UBound(arrGLBgranules))
                            ' A sibling qualifies if all its key columns equal CurrRow's, ignoring
                            ' case and outer spaces. Failing that, it qualifies if flgprev is set
                            ' and its keys equal the old snapshot, so rows still carrying the
                            ' pre-edit key are recalculated too.
                            If UCase(Trim(msfg1.TextMatrix(iCol, arrGLBgranules(igranvals)))) <> UCase(Trim(msfg1.TextMatrix(CurrRow, arrGLBgranules(igranvals)))) Then
                                flgNewGranule = False
                                Exit For
                            End If
                        Next
                        If Not flgNewGranule Then
                            If flgprev = True Then
                                flgNewGranule = True
                                For igranvals = 0 To IIf(ubGLBgranules <> -2, ubGLBgranules, UBound(arrGLBgranules))
                                    If UCase(Trim(msfg1.TextMatrix(iCol, arrGLBgranules(igranvals)))) <> arroldgranvals(igranvals) Then
                                        flgNewGranule = False
                                        Exit For
                                    End If
                                Next
                            End If
                        End If
                        If flgNewGranule Then
                            found = True
                            Call processformula(msfg1, iCol, True)
                        End If
                    End If
                Else
                    Exit Do
                End If
                iCol = iCol + 1
            Loop
            Processformula_calledproc = "GST_AllSameGranularityRows_ProcessFormula2"
            ' CurrRow itself is recalculated last, and only when at least one sibling was
            ' processed and flgProcessAll is True.
            If flgProcessAll = True And found = True Then
                Call processformula(msfg1, CurrRow)
            End If
            If ay_First_part >= 2022 Then
                msfg1.Redraw = ay
            End If
            Processformula_calledproc = ""
        End If

        arrgranules = Nothing
        arrGran = Nothing
        arrGLBgranules = Nothing
        arroldgranvals = Nothing
        Exit Sub
ErrHandler:
        ' On error, redraw goes back to the state captured at entry, not the one saved at 143.
        If ay_First_part >= 2022 Then
            msfg1.Redraw = fg1Redraw
        End If
        Call msglog(Err.Description & Space(10) & "GST_AllSameGranularityRows_ProcessFormula", False)
    End Sub

    ''' <summary>
    ''' Returns "" when the spaces string has no XLCMT section or that section has no entry keyed by
    ''' gridcol's number. Otherwise it sets "YES" and passes the entry text and the result to the
    ''' message call.
    ''' </summary>
    Public Function GetXlHeaderComment(ByVal SpacesColStr As String, ByVal gridcol As Integer) As String
        On Error GoTo ErrHandler
        GetXlHeaderComment = ""
        Dim strOldVal As String
        If InStr(1, SpacesColStr, "$%XLCMT$%", CompareMethod.Text) = 0 Then Exit Function

        strOldVal = getSpaceColSpecialStringValues(SpacesColStr, "XLCMT")

        strOldVal = getArgColVal(CStr(gridcol), strOldVal)
        If strOldVal = "" Then Exit Function
        GetXlHeaderComment = "YES"
        Call MsgWelrezo(strOldVal, "", "", GetXlHeaderComment)
        Exit Function
ErrHandler:
        Call msglog(Err.Description & Space(10) & "GetXlHeaderComment", False)
    End Function

    ''' <summary>
    ''' Returns cat_end_row if that row has no input. Otherwise it returns the nearest row without
    ''' input scanning upward to cat_start_Row, or -1. For example, with end 10 and start 5, rows 10
    ''' and 9 filled and row 8 empty, it returns 8.
    ''' </summary>
    Public Function GSTsearchblankrow(ByRef msfg As AxwingridCAERPV1.Axwingrid, ByVal cat_end_row As Integer, ByVal cat_start_Row As Integer) As Integer
        On Error GoTo errHandler
        Dim i As Integer
        GSTsearchblankrow = -1
        If Not Flex_row_hasInput(msfg, cat_end_row, False) Then
            GSTsearchblankrow = cat_end_row
        End If
        If GSTsearchblankrow = -1 Then
            For i = cat_end_row - 1 To cat_start_Row Step -1
                If Not Flex_row_hasInput(msfg, i, False) Then
                    GSTsearchblankrow = i
                    Exit Function
                End If
            Next
        End If
        Exit Function
errHandler:
        Call msglog(Err.Description & Space(10) & "GSTsearchblankrow", False)
    End Function

    ''' <summary>
    ''' Returns the longest item length as a string, or "" for an empty list. Val("") is 0, so the
    ''' first non-empty item sets the value.
    ''' </summary>
    Public Function GetMaxLength_OFListItem(ByVal lstsalaryitems As WinListBox) As String
        On Error GoTo ErrHandler
        Dim i As Integer
        Dim strMaxLength As String = ""
        For i = 0 To lstsalaryitems.Items.Count - 1
            If Val(strMaxLength) < Len(lstsalaryitems.Items(i)) Then
                strMaxLength = CStr(Len(lstsalaryitems.Items(i)))
            End If
        Next
        GetMaxLength_OFListItem = strMaxLength
        Exit Function
ErrHandler:
        Call msglog(Err.Description & Space(10) & "GetMaxLength_OFListItem", False)
    End Function

    ''' <summary>
    ''' Each number in the comma-separated gridcols becomes its 1-based position among columns from
    ''' 1 up that have positive width and are not listed in SKIPCOLEXPOTGRID. For example, with
    ''' columns 1–5, column 2 at width 0 and "4" skipped, gridcols "3,5" gives "2,3". Numbers that
    ''' are hidden or skipped give empty entries.
    ''' </summary>
    Public Function GetExcelImportFormatCols(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal gridcols As String, Optional ByVal catstr As String = "") As String
        On Error GoTo ErrHandler
        Dim arrSpecialCols() As String
        Dim arrGridCols() As String
        Dim ubArrGridCols As Integer
        Dim formatSpecialCol As String
        Dim flpFullViewIndex As Integer = -1
        Dim strRetVal As String
        Dim igrid As Integer
        Dim i As Integer
        Dim specialSpecCol As Integer
        Dim isOrig As Integer
        Dim strcat As Integer
        Dim rowsel_original As Integer = rowsel
        Dim fg1Redraw As Boolean
        fg1Redraw = msfg1.Redraw
        msfg1.Redraw = False
        arrGridCols = Split(gridcols, ",")
        If gridcols = "" Then
            ubArrGridCols = -1
        Else
            ubArrGridCols = UBound(arrGridCols)
        End If
        ReDim arrSpecialCols(ubArrGridCols)

        ' The origin row is the row holding the "±X±" marker in column 20. With catstr, the search
        ' goes upward from the category's row; without it, it takes the first such row from the
        ' top. isOrig stays 0 if none is found.
        If catstr <> "" Then
            strcat = searchforcategory(msfg1, catstr, 0, 0)
            Do While True
                If InStr(1, msfg1.TextMatrix(strcat, 20), "±X±", CompareMethod.Text) > 0 Then
                    Exit Do
                End If
                strcat = strcat - 1
            Loop
            isOrig = strcat
        Else
            For strcat = 0 To msfg1.Rows - 1
                If InStr(1, msfg1.TextMatrix(strcat, 20), "±X±", CompareMethod.Text) > 0 Then
                    isOrig = strcat
                    Exit For
                End If
            Next
        End If

        ' Column widths are read while full view is on, so positions follow the full-view layout.
        ' The same condition at 332 switches it back off.
        If GST_Software = 1 And ay_First_part < 2020 Then
            If InStr(1, msfg1.TextMatrix(0, 13), "$%FULLVIEW$%", CompareMethod.Text) > 0 Then
                msfg1.TextMatrix(1, 6) = "$%FULLVIEW$%"
                rowsel = 0
                Call processformula(msfg1, rowsel, True)
            End If
        Else
            If InStr(1, msfg1.TextMatrix(0, 27), "$%ApplyFullView$%", CompareMethod.Text) > 0 Then
                msfg1.TextMatrix(0, 27) = msfg1.TextMatrix(0, 27) & "$%FULLVIEW$%YES$%FULLVIEW$%"
                ' Strips the "$%" delimiters to get the tag name ApplyFullView. Its value names
                ' the row found by searchforindex, whose formula is then re-run.
                strRetVal = getSpaceColSpecialStringValues(msfg1.TextMatrix(0, 27), Mid("$%ApplyFullView$%", 3, Len("$%ApplyFullView$%") - 4))
                flpFullViewIndex = searchforindex(msfg1, strRetVal, 0, 0, False, 1)

                If flpFullViewIndex <> -1 Then
                    rowsel = flpFullViewIndex
                    Call processformula(msfg1, rowsel, True)
                End If
            End If
        End If

        ' SKIPCOLEXPOTGRID is read from the origin row's column 27, not from the header row.
        formatSpecialCol = getSpaceColSpecialStringValues(msfg1.TextMatrix(isOrig, 27), "SKIPCOLEXPOTGRID")

        specialSpecCol = 1
        For igrid = 1 To msfg1.Cols - 1
            If Not msfg1.get_ColWidth(igrid) <= 0 Then
                If InStr(1, "," & formatSpecialCol & ",", "," & igrid & ",", CompareMethod.Binary) <> 0 Then
                    'do nothing
                Else
                    For i = LBound(arrGridCols) To ubArrGridCols
                        If CDbl(arrGridCols(i)) = igrid Then
                            arrSpecialCols(i) = specialSpecCol
                            Exit For
                        End If
                    Next
                    specialSpecCol = specialSpecCol + 1
                End If
            End If
        Next

        If GST_Software = 1 And ay_First_part < 2020 Then
            If InStr(1, msfg1.TextMatrix(0, 13), "$%FULLVIEW$%", CompareMethod.Text) > 0 Then
                msfg1.TextMatrix(1, 6) = ""
                rowsel = 0
                Call processformula(msfg1, rowsel, True)
            End If
        Else
            ' Removes the appended FULLVIEW marker and re-runs the same row's formula so the grid
            ' returns to its normal view.
            msfg1.TextMatrix(0, 27) = Replace(msfg1.TextMatrix(0, 27), "$%FULLVIEW$%YES$%FULLVIEW$%", "")
            If flpFullViewIndex <> -1 Then
                rowsel = flpFullViewIndex
                Call processformula(msfg1, rowsel, True)
            End If
        End If

        ' rowsel is shared state that processformula is driven by, so its caller's value is
        ' restored on both the normal path and the error path.
        rowsel = rowsel_original
        msfg1.Redraw = fg1Redraw
        GetExcelImportFormatCols = Join(arrSpecialCols, ",")
        arrSpecialCols = Nothing
        arrGridCols = Nothing
        Exit Function
ErrHandler:
        rowsel = rowsel_original
        msfg1.Redraw = fg1Redraw
        Call msglog(Err.Description & Space(10) & "GetExcelImportFormatCols", False)
    End Function

    ''' <summary>
    ''' Reads one client_info record from the file start. It returns "ERR1" if the file cannot be
    ''' opened and "ERR" if the window-name check fails or any later error occurs. Otherwise it
    ''' returns a decoded field chosen by GST_Software, and for GST_Software 0 it also fills
    ''' taxfilenum. Read-only opens share the file; other opens lock it against writes while
    ''' reading.
    ''' </summary>
    Public Function OpnFileToGetPan(ByVal filePath As String, Optional ByRef taxfilenum As String = "", Optional ByRef openreadonly As Boolean = False) As String
        On Error GoTo ErrHandler
        Dim wordedit As Boolean = caniE
        Dim client_temp As client_info
        Dim filesys As Scripting.FileSystemObject
        Dim ifil As Integer
        Dim openStream As Integer
        Dim strPAN As String
        client_temp = Nothing
        filesys = New Scripting.FileSystemObject
        ifil = FreeFile()
        ' check if already open
        On Error Resume Next ' try if not open
        If openreadonly Then
            FileOpen(ifil, filePath, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared, Len(client_temp))
        Else
            FileOpen(ifil, filePath, OpenMode.Binary, OpenAccess.Read, OpenShare.LockWrite, Len(client_temp))
        End If
        If Err.Number Then
            On Error GoTo ErrHandler

            strPAN = "ERR1"

            filesys = Nothing
            Return strPAN
        End If

        ' openStream records the open handle so the error handler can close it. It is reset to 0
        ' after each normal close.
        openStream = ifil
        On Error GoTo ErrHandler ' enable error trapping

        FileGet(ifil, client_temp)

        ' caniE is cleared while Encrypt decodes the fields and restored from wordedit on every
        ' exit path, including the error handler.
        caniE = False

        ' The record is accepted only if the decoded window name contains one of the two expected
        ' markers, compared in upper case.
        If InStr(UCase(Trim(Encrypt(client_temp.windowname, 1))), "CLIENT") <= 0 And InStr(UCase(Trim(Encrypt(client_temp.windowname, 1))), "WELREZO") <= 0 Then
            caniE = wordedit
            FileClose(ifil)
            openStream = 0
            strPAN = "ERR"
            Return strPAN
        End If

        If GST_Software = 0 Then
            strPAN = Encrypt(client_temp.in_put, 1)
            taxfilenum = Encrypt(client_temp.underline, 1)
        Else
            strPAN = Encrypt(client_temp.value, 1)
        End If

        FileClose(ifil)
        openStream = 0

        caniE = wordedit
        filesys = Nothing
        Return strPAN

ErrHandler:
        caniE = wordedit
        strPAN = "ERR"
        filesys = Nothing
        Call msglog(Err.Description & Space(10) & "OpnFileToGetPan", False)
        ' Closes the file only if it was opened before the error.
        If openStream Then FileClose(openStream)
        Return strPAN
    End Function

End Module
