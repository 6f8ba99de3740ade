' Reshapes a report grid, whose column 1 holds path text such as sections, sectionKey,
' columnLabel, columnData and columnDataType, into one block of rows for each settings row of a
' second grid. append_data_to_grd_ais walks the settings rows in order and uses getsectionKeynum
' to find each section's row range. It tags the rows it keeps with the settings key in an added
' column, flags the other rows and removes them, and writes each block's first and last row back
' into the settings grid. The settings rows must be handled in order, because a processed section
' loses its key row and later range searches stop at rows that already carry a key tag. At the end
' the key column is moved to the front and every untagged row is dropped.
Imports AxwingridCAERPV1
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6.Support

Partial Module modFunction4

    ''' <summary>
    ''' For each row, Msfg_Read26AS supplies the key in column 0, an argument string in column 4
    ''' read through getArgColVal, and a pipe-separated list of l2 column names in column 11;
    ''' columns 5 and 6 receive the block bounds. Errors jump to L0, which only logs, so the
    ''' progress frame and Label4 keep their working state.
    ''' </summary>
    Private Sub append_data_to_grd_ais(ByRef Msfg_form26ASgrid As AxwingridCAERPV1.Axwingrid, ByRef Msfg_Read26AS As AxwingridCAERPV1.Axwingrid)
        On Error GoTo L0


        ' Three helper columns are appended: Mapped_col holds "1" on rows to remove, StatusCol
        ' holds the block width on a block's first row, and TaxRate_Col holds the settings key.
        ' Data columns stay at 0 to Cols-4, and the column scans below use that as their upper
        ' bound.
        Msfg_form26ASgrid.Cols = Msfg_form26ASgrid.Cols + 3
        Dim TaxRate_Col As Integer = Msfg_form26ASgrid.Cols - 1
        Dim StatusCol As Integer = Msfg_form26ASgrid.Cols - 2
        Dim Mapped_col As Integer = Msfg_form26ASgrid.Cols - 3
        Dim scol As String
        Dim arrL1ColIdx() As String
        Dim arrL1Col() As String, bln As Boolean
        Dim arrL2ColIdx() As String, arrAllCol() As String
        Dim arrUBound As Integer
        Dim fburrL1 As String
        Dim ctr As Byte
        Dim StatusColIdx As Integer
        Dim L1FirstSectionRowIdx As Integer
        Dim L1LastSectionRowIdx As Integer
        Dim l As Integer
        Dim rate_rowidxmtch As Integer
        Dim rateidx As Integer
        Dim cntr As Integer
        Dim formula_col As Integer
        Dim L1_Sectionrowidx As Integer
        Dim i As Integer, cnt As Integer
        Dim arr() As String
        Dim statusValue As String
        Dim Label4Tmp As String
        Dim row As Integer
        Dim col As Integer
        Dim fromrow As Integer
        Dim TORowFirstKey As Integer
        Dim StatusvallForm As String
        With TelvaNix.frmmain
            .fraprogress.Visible = True
            .ProgressBar2.Visible = True
            With .fraprogress
                ' Centres the progress frame on the primary screen by converting sizes to twips
                ' and back.
                .Left = VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(Windows.Forms.Screen.PrimaryScreen.Bounds.Width) - VB6.PixelsToTwipsX(.Width)) / 2)
                .Top = VB6.TwipsToPixelsY((VB6.PixelsToTwipsY(Windows.Forms.Screen.PrimaryScreen.Bounds.Height) - VB6.PixelsToTwipsY(.Height)) / 2)
            End With
            ' The label text is saved here and restored after the loop.
            Label4Tmp = .Label4.Text
            .Label4.Text = "AIS report is being generated..."
            ' The maximum is the starting row count; removing rows later does not change it.
            .ProgressBar2.Maximum = Msfg_form26ASgrid.Rows
        End With
        For l = 0 To Msfg_Read26AS.Rows - 1
            ' getsectionKeynum takes search_str ByRef and uppercases it, so scol is uppercase
            ' after the next call.
            scol = getArgColVal("section", Msfg_Read26AS.get_TextMatrix(l, 4))
            Erase arrL1Col
            ' Finds the first key row, searching from row 0, whose column 2 matches
            ' case-insensitively. A missing section gives -1, the next call then also returns -1,
            ' and the section is skipped.
            L1FirstSectionRowIdx = getsectionKeynum(scol, 2, Msfg_form26ASgrid)
            Erase arrL1ColIdx
            ' With notmatchedcase True, the range ends on the row before the next key row with a
            ' different value, or before the first row outside ".sections[". It can also end on
            ' the grid's last row when that row is a matching key row.
            L1LastSectionRowIdx = getsectionKeynum(scol, 2, Msfg_form26ASgrid, L1FirstSectionRowIdx, True)
            ' A section already read has lost its key row, so its rows, which carry its key in
            ' TaxRate_Col, end this section.
            For cnt = L1FirstSectionRowIdx + 1 To L1LastSectionRowIdx
                If Trim(Msfg_form26ASgrid.get_TextMatrix(cnt, TaxRate_Col)) <> "" Then L1LastSectionRowIdx = cnt - 1 : Exit For
            Next

            If L1FirstSectionRowIdx <> -1 Then
                fburrL1 = ""
                fburrL1 = getArgColVal("Format_type", Msfg_Read26AS.get_TextMatrix(l, 4))
                statusValue = ""
                ' STATUSVAL is read only when a STATUSCOL is named. An empty statusValue turns off
                ' the status filter in every branch.
                If getArgColVal("STATUSCOL", Msfg_Read26AS.get_TextMatrix(l, 4)) <> "" Then statusValue = UCase(Trim(getArgColVal("STATUSVAL", Msfg_Read26AS.get_TextMatrix(l, 4))))
                Select Case UCase(Trim(fburrL1))
                    ' For each l1 table in the range, the l2 label and data values named in column
                    ' 11 are appended as extra columns to the right of the l1 columns. Of that
                    ' table, only the l1 label row and its data rows survive.
                    Case "L2+L1(SUM)", "L2+L1"
                        scol = Trim(Msfg_Read26AS.get_TextMatrix(l, 11))
                        ' An empty list leaves this section untagged, so none of its rows are
                        ' removed here.
                        If scol <> "" Then
                            ' row is set to rateidx at the end of each pass, so the next pass
                            ' starts after the columnDataType row and picks up the next l1 table.
                            For row = L1FirstSectionRowIdx To L1LastSectionRowIdx
                                ' When two l1 label rows follow each other, cntr moves to the
                                ' second one and the first is flagged later. If no label row is
                                ' found, cntr ends at L1LastSectionRowIdx + 1.
                                For cntr = row To L1LastSectionRowIdx
                                    If InStr(1, Trim(Msfg_form26ASgrid.get_TextMatrix(cntr, 1)), "].l1.columnLabel[", vbTextCompare) > 0 Then
                                        If cntr + 1 <= L1LastSectionRowIdx Then
                                            If InStr(1, Trim(Msfg_form26ASgrid.get_TextMatrix(cntr + 1, 1)), "].l1.columnLabel[", vbTextCompare) > 0 Then
                                                cntr = cntr + 1
                                            End If
                                        End If
                                        Exit For
                                    End If
                                Next
                                ' L1_Sectionrowidx is the first columnData row after the label
                                ' row, or the range end + 1 if there is none.
                                For L1_Sectionrowidx = cntr + 1 To L1LastSectionRowIdx
                                    If InStr(1, Trim(Msfg_form26ASgrid.get_TextMatrix(L1_Sectionrowidx, 1)), "].l1.columnData[", vbTextCompare) > 0 Then
                                        Exit For
                                    End If
                                Next
                                ' The columnDataType row closes the table; it is tagged but then
                                ' flagged for removal.
                                For rateidx = cntr To L1LastSectionRowIdx
                                    If InStr(1, Trim(Msfg_form26ASgrid.get_TextMatrix(rateidx, 1)), "].l1.columnDataType[", vbTextCompare) > 0 Then
                                        Exit For
                                    End If
                                Next
                                ' Searches back from the l1 label row to the nearest l2 label row.
                                ' Values are read from the row just below it; if none is found,
                                ' the loop stops at row - 1.
                                For rate_rowidxmtch = cntr To row Step -1
                                    If InStr(1, Trim(Msfg_form26ASgrid.get_TextMatrix(rate_rowidxmtch, 1)), "].l2.columnLabel[", vbTextCompare) > 0 Then Exit For
                                Next
                                '##################################################################
                                arr = Split(scol, "|")
                                If scol = "" Then
                                    arrUBound = -1
                                Else
                                    arrUBound = UBound(arr)
                                End If
                                ReDim arrAllCol(arrUBound)
                                ReDim arrL2ColIdx(arrUBound)

                                For cnt = 0 To arrUBound
                                    ' For each listed name, getcolnum gives its column in the l2
                                    ' label row. The order of the names sets the order of the
                                    ' target columns.
                                    arrAllCol(cnt) = getcolnum(arr(cnt), Msfg_form26ASgrid, rate_rowidxmtch, "", True)
                                Next
                                '##################################################################
                                StatusColIdx = -1
                                If statusValue <> "" Then
                                    StatusvallForm = getArgColVal("STATUSCOL", Msfg_Read26AS.get_TextMatrix(l, 4))
                                    ' The status column is looked up in the l1 label row, so
                                    ' STATUSCOL names an l1 column.
                                    StatusColIdx = getcolnum(StatusvallForm, Msfg_form26ASgrid, cntr, "", True)
                                End If

                                ' Target columns start right after the last filled cell of the row
                                ' under the label row. Example: last filled column 7 with two
                                ' names gives targets 8 and 9, leaving formula_col at 9.
                                For i = Msfg_form26ASgrid.Cols - 4 To 0 Step -1
                                    If Trim(Msfg_form26ASgrid.get_TextMatrix(cntr + 1, i)) <> "" Then
                                        formula_col = i
                                        For cnt = 0 To arrUBound
                                            formula_col += 1
                                            arrL2ColIdx(cnt) = formula_col
                                        Next
                                        Exit For
                                    End If
                                Next
                                ' Every row from row to rateidx gets the key. The columnDataType
                                ' row and every row that is neither the label row nor a data row
                                ' get the flag "1".
                                For col = row To rateidx
                                    Msfg_form26ASgrid.set_TextMatrix(col, TaxRate_Col, Msfg_Read26AS.get_TextMatrix(l, 0))
                                    If col <> rateidx Then
                                        If scol <> "" Then
                                            If col = cntr Then
                                                For cnt = 0 To arrUBound
                                                    ' When a target would reach Mapped_col, a column is
                                                    ' added and the three helper columns are moved to
                                                    ' the new end. This way l2 values never overwrite
                                                    ' them, and the helper indices are refreshed.
                                                    If CDbl(arrL2ColIdx(cnt)) >= Msfg_form26ASgrid.Cols - 3 Then
                                                        Msfg_form26ASgrid.Cols = Msfg_form26ASgrid.Cols + 1
                                                        Msfg_form26ASgrid.set_ColPosition(TaxRate_Col, Msfg_form26ASgrid.Cols - 1)
                                                        Msfg_form26ASgrid.set_ColPosition(StatusCol, Msfg_form26ASgrid.Cols - 2)
                                                        Msfg_form26ASgrid.set_ColPosition(Mapped_col, Msfg_form26ASgrid.Cols - 3)
                                                        TaxRate_Col = Msfg_form26ASgrid.Cols - 1
                                                        StatusCol = Msfg_form26ASgrid.Cols - 2
                                                        Mapped_col = Msfg_form26ASgrid.Cols - 3
                                                    End If
                                                    ' The l1 label row receives the l2 label text in the
                                                    ' appended columns.
                                                    Msfg_form26ASgrid.set_TextMatrix(col, arrL2ColIdx(cnt), Msfg_form26ASgrid.get_TextMatrix(rate_rowidxmtch, arrAllCol(cnt)))
                                                Next
                                            Else
                                                ' Only rows from the first columnData row up to just
                                                ' before the columnDataType row count as data rows.
                                                If col >= L1_Sectionrowidx And col <= rateidx - 1 Then
                                                    If StatusColIdx <> -1 Then
                                                        ' The compare is trimmed and case-insensitive; a row
                                                        ' whose status differs is flagged.
                                                        If UCase(Trim(Msfg_form26ASgrid.get_TextMatrix(col, StatusColIdx))) <> statusValue Then
                                                            Msfg_form26ASgrid.set_TextMatrix(col, Mapped_col, "1")
                                                        End If
                                                    End If
                                                    If Msfg_form26ASgrid.get_TextMatrix(col, Mapped_col) <> "1" Then
                                                        For cnt = 0 To arrUBound
                                                            ' Every kept data row gets the same values, copied
                                                            ' from the single l2 data row under the l2 label
                                                            ' row.
                                                            Msfg_form26ASgrid.set_TextMatrix(col, arrL2ColIdx(cnt), Msfg_form26ASgrid.get_TextMatrix(rate_rowidxmtch + 1, arrAllCol(cnt)))
                                                        Next
                                                    End If
                                                Else
                                                    ' The remaining rows of this table are flagged,
                                                    ' including l2 rows, a duplicate label row and rows
                                                    ' between the label and the data.
                                                    Msfg_form26ASgrid.set_TextMatrix(col, Mapped_col, "1")
                                                End If
                                            End If
                                        End If
                                    Else
                                        Msfg_form26ASgrid.set_TextMatrix(col, Mapped_col, "1")
                                    End If
                                    IncrmtProgressBar(TelvaNix.frmmain.ProgressBar2, 2, Nothing)
                                    TelvaNix.frmmain.ProgressBar2.Refresh()
                                Next
                                row = rateidx
                            Next
                        End If
                    ' ALLROWS keeps only rows whose path has columnLabel[ or columnData[ directly
                    ' after "]". A ".l1.columnLabel[" path does not match, so such rows are
                    ' flagged.
                    Case "ALLROWS"
                        For col = L1FirstSectionRowIdx To L1LastSectionRowIdx
                            Msfg_form26ASgrid.set_TextMatrix(col, TaxRate_Col, Msfg_Read26AS.get_TextMatrix(l, 0))
                            If InStr(1, Trim(Msfg_form26ASgrid.get_TextMatrix(col, 1)), "].columnLabel[", vbTextCompare) = 0 And InStr(1, Trim(Msfg_form26ASgrid.get_TextMatrix(col, 1)), "].columnData[", vbTextCompare) = 0 Then
                                Msfg_form26ASgrid.set_TextMatrix(col, Mapped_col, "1")
                            ElseIf InStr(1, Trim(Msfg_form26ASgrid.get_TextMatrix(col, 1)), "].columnLabel[", vbTextCompare) > 0 Then
                                StatusColIdx = -1
                                If statusValue <> "" Then
                                    StatusvallForm = getArgColVal("STATUSCOL", Msfg_Read26AS.get_TextMatrix(l, 4))
                                    ' The status column is looked up again at each label row and
                                    ' applies to the data rows that follow it, up to the next
                                    ' label row.
                                    StatusColIdx = getcolnum(StatusvallForm, Msfg_form26ASgrid, col, "", True)
                                End If
                            Else
                                If StatusColIdx <> -1 Then
                                    If UCase(Trim(Msfg_form26ASgrid.get_TextMatrix(col, StatusColIdx))) <> statusValue Then
                                        Msfg_form26ASgrid.set_TextMatrix(col, Mapped_col, "1")
                                    End If
                                End If
                            End If
                            IncrmtProgressBar(TelvaNix.frmmain.ProgressBar2, 2, Nothing)
                            TelvaNix.frmmain.ProgressBar2.Refresh()
                        Next
                    ' Same filter as ALLROWS, applied to l2 label and data rows.
                    Case "L2"
                        For col = L1FirstSectionRowIdx To L1LastSectionRowIdx
                            Msfg_form26ASgrid.set_TextMatrix(col, TaxRate_Col, Msfg_Read26AS.get_TextMatrix(l, 0))
                            If InStr(1, Trim(Msfg_form26ASgrid.get_TextMatrix(col, 1)), "].l2.columnLabel[", vbTextCompare) = 0 And InStr(1, Trim(Msfg_form26ASgrid.get_TextMatrix(col, 1)), "].l2.columnData[", vbTextCompare) = 0 Then
                                Msfg_form26ASgrid.set_TextMatrix(col, Mapped_col, "1")
                            ElseIf InStr(1, Trim(Msfg_form26ASgrid.get_TextMatrix(col, 1)), "].l2.columnLabel[", vbTextCompare) > 0 Then
                                StatusColIdx = -1
                                If statusValue <> "" Then
                                    StatusvallForm = getArgColVal("STATUSCOL", Msfg_Read26AS.get_TextMatrix(l, 4))
                                    StatusColIdx = getcolnum(StatusvallForm, Msfg_form26ASgrid, col, "", True)
                                End If
                            Else
                                If StatusColIdx <> -1 Then
                                    If UCase(Trim(Msfg_form26ASgrid.get_TextMatrix(col, StatusColIdx))) <> statusValue Then
                                        Msfg_form26ASgrid.set_TextMatrix(col, Mapped_col, "1")
                                    End If
                                End If
                            End If
                            IncrmtProgressBar(TelvaNix.frmmain.ProgressBar2, 2, Nothing)
                            TelvaNix.frmmain.ProgressBar2.Refresh()
                        Next
                End Select
                ' Removing from the bottom up keeps the indices still to be visited valid. Format
                ' types not listed above flag nothing, so nothing is removed for them.
                For col = L1LastSectionRowIdx To L1FirstSectionRowIdx Step -1
                    If Trim(Msfg_form26ASgrid.get_TextMatrix(col, Mapped_col)) = "1" Then
                        Msfg_form26ASgrid.RemoveItem(col)
                    End If
                Next col
                TORowFirstKey = -1
                ' Removals shifted the rows, so the block is found again by its key in
                ' TaxRate_Col. With sectionkey False, the end is the last row at or after the
                ' start that carries the key.
                L1FirstSectionRowIdx = getrownum(Msfg_Read26AS.get_TextMatrix(l, 0), TaxRate_Col, Msfg_form26ASgrid, 1)
                L1LastSectionRowIdx = getsectionKeynum(Msfg_Read26AS.get_TextMatrix(l, 0), TaxRate_Col, Msfg_form26ASgrid, L1FirstSectionRowIdx, False, False)
                ' Walks upward so that removing the lower duplicate label row below never shifts
                ' fromrow or rows still to be visited. A section whose rows were all removed has
                ' -1 for both bounds, and neither this loop nor the width loop below runs.
                For fromrow = L1LastSectionRowIdx To Math.Max(L1FirstSectionRowIdx, 0) Step -1
                    If InStr(1, Trim(Msfg_form26ASgrid.get_TextMatrix(fromrow, 1)), "].l1.columnLabel[", vbTextCompare) > 0 Then
                        For col = 0 To Msfg_form26ASgrid.Cols - 4
                            ' A blank label cell becomes "TAN" or "PAN" when the value just below
                            ' it has 10 characters and passes the pattern and the check. The TAN
                            ' test is tried first.
                            If Trim(Msfg_form26ASgrid.get_TextMatrix(fromrow, col)) = "" Then
                                If Trim(Msfg_form26ASgrid.get_TextMatrix(fromrow + 1, col)) <> "" Then
                                    If Len(Trim(Msfg_form26ASgrid.get_TextMatrix(fromrow + 1, col))) = 10 Then
                                        If UCase(Trim(Msfg_form26ASgrid.get_TextMatrix(fromrow + 1, col))) Like TAN_pattern And TanValidateByCheckBit(Trim(Msfg_form26ASgrid.get_TextMatrix(fromrow + 1, col))) Then
                                            Msfg_form26ASgrid.set_TextMatrix(fromrow, col, "TAN")
                                        ElseIf UCase(Trim(Msfg_form26ASgrid.get_TextMatrix(fromrow + 1, col))) Like PAN_pattern And panvalid(Trim(Msfg_form26ASgrid.get_TextMatrix(fromrow + 1, col)), True) Then
                                            Msfg_form26ASgrid.set_TextMatrix(fromrow, col, "PAN")
                                        End If
                                    End If
                                End If
                            End If
                        Next col
                        ' TORowFirstKey is the nearest l1 label row below. If columns 2 to the
                        ' last, helper columns included, match case-insensitively, the lower row
                        ' is removed, so runs of identical label rows collapse to the top one.
                        If TORowFirstKey <> -1 Then
                            bln = True
                            For col = 2 To Msfg_form26ASgrid.Cols - 1
                                If UCase(Trim(Msfg_form26ASgrid.get_TextMatrix(fromrow, col))) <> UCase(Trim(Msfg_form26ASgrid.get_TextMatrix(TORowFirstKey, col))) Then
                                    bln = False
                                    Exit For
                                End If
                            Next
                            If bln = True Then
                                Msfg_form26ASgrid.RemoveItem(TORowFirstKey)
                            End If
                        End If
                        TORowFirstKey = fromrow
                    End If
                Next
                Erase arrL1Col
                ' Removing duplicates can shrink the block, so its bounds are looked up once more.
                L1FirstSectionRowIdx = getrownum(Msfg_Read26AS.get_TextMatrix(l, 0), TaxRate_Col, Msfg_form26ASgrid, 1)
                Erase arrL1ColIdx
                L1LastSectionRowIdx = getsectionKeynum(Msfg_Read26AS.get_TextMatrix(l, 0), TaxRate_Col, Msfg_form26ASgrid, L1FirstSectionRowIdx, False, False)
                ' These bounds are overwritten at the end, after the columns move and untagged
                ' rows are dropped.
                Msfg_Read26AS.set_TextMatrix(l, 5, L1FirstSectionRowIdx)
                Msfg_Read26AS.set_TextMatrix(l, 6, L1LastSectionRowIdx)
                ' The width is the highest last-filled data column over all label rows, but no
                ' less than formula_col. Example: label cells ending at column 9 store 10 in
                ' StatusCol on the first row.
                For row = Math.Max(L1FirstSectionRowIdx, 0) To L1LastSectionRowIdx
                    If InStr(1, Trim(Msfg_form26ASgrid.get_TextMatrix(row, 1)), ".columnLabel[", vbTextCompare) > 0 Then
                        For col = Msfg_form26ASgrid.Cols - 4 To 0 Step -1
                            If Trim(Msfg_form26ASgrid.get_TextMatrix(row, col)) <> "" Then
                                If col > formula_col Then
                                    formula_col = col
                                End If
                                Exit For
                            End If
                        Next
                    End If
                Next
                If L1FirstSectionRowIdx <> -1 Then Msfg_form26ASgrid.set_TextMatrix(L1FirstSectionRowIdx, StatusCol, formula_col + 1)
                cnt = 0
                ctr = 0
                ' Reset so this block's width does not carry into the next settings row.
                formula_col = -1
                Erase arr
                Erase arrAllCol
                Erase arrL2ColIdx
            End If
        Next
        ' The width column and then the key column are moved to position 0, so the key ends up
        ' first with the width beside it.
        Msfg_form26ASgrid.set_ColPosition(StatusCol, 0)
        Msfg_form26ASgrid.set_ColPosition(TaxRate_Col, 0)
        ' Rows with an empty key belong to no processed block and are dropped, bottom-up.
        For row = Msfg_form26ASgrid.Rows - 1 To 0 Step -1
            If Trim(Msfg_form26ASgrid.get_TextMatrix(row, 0)) = "" Then
                Msfg_form26ASgrid.RemoveItem(row)
            End If
        Next
        ' With the other two helpers moved to the front, trimming the last column drops the
        ' removal flags.
        Msfg_form26ASgrid.Cols = Msfg_form26ASgrid.Cols - 1
        ' Final bounds are looked up by the key now in column 0 and replace the values written in
        ' the loop.
        For l = 0 To Msfg_Read26AS.Rows - 1
            L1FirstSectionRowIdx = getrownum(Msfg_Read26AS.get_TextMatrix(l, 0), 0, Msfg_form26ASgrid, 1)
            L1LastSectionRowIdx = getsectionKeynum(Msfg_Read26AS.get_TextMatrix(l, 0), 0, Msfg_form26ASgrid, L1FirstSectionRowIdx, False, False)
            Msfg_Read26AS.set_TextMatrix(l, 5, L1FirstSectionRowIdx)
            Msfg_Read26AS.set_TextMatrix(l, 6, L1LastSectionRowIdx)
        Next
        With TelvaNix.frmmain
            .fraprogress.Visible = False
            .ProgressBar2.Visible = False
            .Label4.Text = Label4Tmp
        End With
        Exit Sub
L0:     msglog(Err.Description & Space(10) & "FrmEret_append_data_to_grd_ais", False, True)
    End Sub
    ''' <summary>
    ''' Has three modes. It returns the first key row matching search_str, or with notmatchedcase
    ''' the end of that section's range, or with sectionkey False the last row whose col_num cell
    ''' matches. It returns -1 otherwise, and it uppercases the caller's search_str in place.
    ''' </summary>
    Public Function getsectionKeynum(ByRef search_str As String, ByRef col_num As Integer, ByRef MsfgCurr As AxwingridCAERPV1.Axwingrid, Optional StartRow As Integer = 0, Optional notmatchedcase As Boolean = False, Optional sectionkey As Boolean = True) As Integer
        On Error GoTo L0
        Dim rowno As Integer
        getsectionKeynum = -1
        ' A -1 start lets callers pass the result of a failed search straight in.
        If StartRow = -1 Then Exit Function
        search_str = UCase(search_str)
        For rowno = StartRow To MsfgCurr.Rows - 1
            If sectionkey Then
                ' A key row has ".sections[" and "].sectionKey" in column 1 but no
                ' ".subSections[".
                If InStr(1, UCase(Trim(MsfgCurr.get_TextMatrix(rowno, 1))), ".sections[", vbTextCompare) > 0 And InStr(1, UCase(Trim(MsfgCurr.get_TextMatrix(rowno, 1))), "].sectionKey", vbTextCompare) > 0 And InStr(1, UCase(Trim(MsfgCurr.get_TextMatrix(rowno, 1))), ".subSections[", vbTextCompare) = 0 Then
                    If notmatchedcase Then 'if true then match from last value to not matched case
                        If UCase(Trim(MsfgCurr.get_TextMatrix(rowno, col_num))) <> search_str Then
                            ' The range ends just before the first key row with a different value.
                            getsectionKeynum = rowno - 1
                            Exit Function
                        ElseIf rowno = MsfgCurr.Rows - 1 Then
                            getsectionKeynum = rowno
                            Exit Function
                        End If
                    Else
                        If UCase(Trim(MsfgCurr.get_TextMatrix(rowno, col_num))) = search_str Then
                            getsectionKeynum = rowno
                            Exit Function
                        End If
                    End If
                Else
                    ' Non-key rows end a range only when StartRow > 0. Example: key row at 40,
                    ' rows 41 to 55 inside sections and row 56 outside give 55.
                    If StartRow > 0 Then
                        If InStr(1, UCase(Trim(MsfgCurr.get_TextMatrix(rowno, 1))), ".sections[", vbTextCompare) = 0 Then
                            getsectionKeynum = rowno - 1
                            Exit Function
                        ElseIf rowno = MsfgCurr.Rows - 1 Then
                            getsectionKeynum = rowno
                            Exit Function
                        End If
                    End If
                End If
            Else

                ' There is no Exit here, so the last match at or after StartRow wins.
                If UCase(Trim(MsfgCurr.get_TextMatrix(rowno, col_num))) = search_str Then
                    getsectionKeynum = rowno
                End If
            End If
        Next
        Exit Function
' Logs the error; the result keeps whatever value was last assigned, -1 unless set.
L0:     msglog(Err.Description & Space(10) & "getsectionKeynum", False, True)
    End Function
End Module
