' Copies rows of a converter detail grid into the form's input grids, and for rows whose amount
' columns are filled it runs an XML salary import on the matched grid cell. Each detail row is
' matched by its column-2 key against a key column of one of the grids. Its column-14 value is
' then written either as a checkbox through GetOrPutStr or as text through the shared txtinput
' box, which is validated, formatted and recalculated with processformula. The globals rowsel,
' colsel and gridid, the flags bDontDisplayListBox and no_rwcl_chg, and txtinput.MaxLength change
' during the run and are restored on both exits. isListBoxCell parses a row field type to tell
' whether a column number is in its backslash-separated list.
Partial Friend Class frmforms
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True when every detail row was walked and False when any step raises an error.
    ''' msfgDet is read as text and only has its Row set. lst receives list entries for single-value
    ''' list columns, while multi-value rows use LstDummy.
    ''' </summary>
    Function ITRdetailsFromConvertor(ByRef msfgDet As AxwingridCAERPV1.Axwingrid, ByVal lst As WinListBox) As Boolean
        Dim a As Byte
        On Error GoTo errHandler
        Dim r As Integer
        Dim j As Integer, K As Integer, k1 As Boolean
        Dim chkCol As String
        Dim buf As String
        Dim chkStr As String
        Dim strarr() As String
        Dim lb As Integer
        Dim ctr As Integer
        Dim ctr1 As Integer
        Dim ans As String
        Dim pcInd As Integer
        Dim rowsel_orig As Integer
        Dim colsel_orig As Integer
        Dim gridid_orig As Integer
        Dim dataLen As Integer
        Dim classColNo As Byte
        Dim rowFieldTypeColNo As Byte
        Dim chkColNo As Byte
        Dim blnCaptured As Boolean
        ' The loop overwrites the selection, so it is saved here and restored on success and on error.
        rowsel_orig = rowsel
        colsel_orig = colsel
        gridid_orig = gridid

        ' Both flags stay set for the whole run and are cleared on both exits. MaxLength is saved
        ' because each text write sets it to 0.
        bDontDisplayListBox = 1
        no_rwcl_chg = 1
        dataLen = txtinput.MaxLength
        ' These are fixed detail-grid columns. Column 2 holds the key matched against the form
        ' grids, column 3 the target column (a number, or text containing CHK followed by a
        ' checkbox column), and column 14 the value to write.
        classColNo = 2
        rowFieldTypeColNo = 3
        chkColNo = 14

        ' Grid 0 is made current first, so later rows call set_initial_values_in_grid only when
        ' their match lies in another grid.
        Call set_initial_values_in_grid(0) 'changing grid
        Call AddToLast100EventsGrid("ITRDFC")

        For r = 0 To msfgDet.Rows - 1
            k1 = False
            chkStr = msfgDet.get_TextMatrix(r, classColNo)
            blnCaptured = False
            blnCaptured = True
            ' A row counts as not captured only when columns 5, 7 and 8 are all blank after
            ' trimming and removing dashes, so '-' or ' - ' count as blank. Such rows have their
            ' value typed into a grid, while captured rows go to the import branch below.
            If Replace(Trim(msfgDet.get_TextMatrix(r, 5)), "-", "") = "" Then
                If Replace(Trim(msfgDet.get_TextMatrix(r, 7)), "-", "") = "" And Replace(Trim(msfgDet.get_TextMatrix(r, 8)), "-", "") = "" Then
                    blnCaptured = False
                End If
            End If
            If blnCaptured = False Then
                If Trim(chkStr) <> "" Then
                    ' A key without '*' is matched against column 8 and fills one cell. A key with
                    ' '*' is matched against column 14 and may spread '^'-separated values over
                    ' consecutive rows.
                    If InStr(1, chkStr, "*") = 0 Then
                        For K = 0 To MSFGform1.Count - 1
                            For j = 0 To MSFGform1.Item(K).Rows - 1
                                ' k1 is set on the first match and ends the grid loop after this
                                ' grid, even if the column check below fails, so later grids are
                                ' never searched for this row.
                                If Trim(chkStr) = Trim(msfgform1.Item(K).get_TextMatrix(j, 8)) Then
                                    k1 = True
                                    chkCol = Trim(msfgDet.get_TextMatrix(r, rowFieldTypeColNo))
                                    If InStr(1, chkCol, "CHK", vbTextCompare) > 0 Then
                                        ' Mid from position 5 skips the first four characters, so
                                        ' a field type such as 'CHK 7' yields column 7. Val gives
                                        ' 0 when no digits follow.
                                        chkCol = Val(Mid(chkCol, 5))
                                        If gridid <> K Then Call set_initial_values_in_grid(K) 'changing grid
                                        gridid = K
                                        rowsel = j
                                        colsel = chkCol
                                        ' Checkbox cells are written through a command string
                                        ' 'CHECKBOX,col,row,value' rather than through txtinput,
                                        ' and then the row's formulas are recomputed.
                                        GetOrPutStr(msfgform1.Item(K), "CHECKBOX," & chkCol & "," & j & "," & msfgDet.get_TextMatrix(r, chkColNo), True, False)
                                        processformula(MSFGform1.Item(K), j, False, False, False, False, False, False, "", 0)
                                        Exit For
                                    Else
                                        ' Column 11 holds a comma list of allowed columns.
                                        ' Wrapping both sides in commas makes '3' match only a
                                        ' whole item and not part of '13'.
                                        If InStr(1, "," & Trim(msfgform1.Item(K).get_TextMatrix(j, 11)) & ",", "," & chkCol & ",") > 0 Then
                                            If gridid <> K Then Call set_initial_values_in_grid(K) 'changing grid
                                            gridid = K
                                            rowsel = j
                                            colsel = chkCol
                                            Dim dtvalue As String
                                            dtvalue = msfgDet.get_TextMatrix(r, chkColNo)
                                            ' ans is the validity rule for this row, built from
                                            ' columns 11 and 15. It is reused by the cell
                                            ' validation, FormatForPANTAN and CheckMaxLength
                                            ' below.
                                            ans = checkfordatavalidity(msfgform1.Item(gridid).get_TextMatrix(rowsel, 11), msfgform1.Item(gridid).get_TextMatrix(rowsel, 15), -1)
                                            ' With placetxtflag raised and MaxLength at 0,
                                            ' txtinput is set to '' for a non-empty value or ' '
                                            ' for an empty one. The value itself is written only
                                            ' after placetxtflag is lowered.
                                            placetxtflag = True
                                            txtinput.MaxLength = 0


                                            If dtvalue <> "" Then
                                                txtinput.Text = ""
                                            Else
                                                txtinput.Text = " "
                                            End If
                                            placetxtflag = 0
                                            ' A list-backed column has a '\P' marker in column 10
                                            ' and passes ThisColHasControl. For these, the list is
                                            ' filled into lst and the value is replaced by the
                                            ' list's own spelling when a trimmed, case-insensitive
                                            ' match exists. With no match, txtinput keeps the ''
                                            ' or ' ' set above.
                                            If InStr(1, msfgform1.Item(K).get_TextMatrix(j, 10), "\P") > 0 Then
                                                If ThisColHasControl(msfgform1.Item(K).get_TextMatrix(j, 10), "P", chkCol, "", False) Then
                                                    Call selectfromlist(msfgform1.Item(K), "", lst, rssublist, rowsel, colsel, False, False, False, False)
                                                    For ctr = 0 To lst.Items.Count - 1
                                                        If UCase(Trim(lst.Items(ctr))) = UCase(Trim(dtvalue)) Then
                                                            txtinput.Text = lst.Items(ctr)
                                                            Exit For
                                                        End If
                                                    Next
                                                Else
                                                    txtinput.Text = dtvalue
                                                End If
                                            Else
                                                txtinput.Text = dtvalue
                                            End If
                                            ' Any message from the cell validation clears the
                                            ' text. Otherwise a non-blank value goes through
                                            ' FormatForPANTAN and is kept only if CheckMaxLength
                                            ' accepts it, after which the subwindow validation
                                            ' runs.
                                            If check_current_cell_validation(MSFGform1.Item(gridid), txtinput, ans, 0, False, False, False, False, True, False, "") <> "" Then
                                                txtinput.Text = ""
                                            Else
                                                If Trim(txtinput.Text) <> "" Then
                                                    Dim s As String
                                                    s = txtinput.Text
                                                    s = FormatForPANTAN(ans, s, "")
                                                    If CheckMaxLength(ans, s, False) <> "" Then
                                                        txtinput.Text = ""
                                                    Else
                                                        txtinput.Text = s
                                                        common_checkValidation_Subwindow(MSFGform1.Item(gridid), "", "")
                                                    End If
                                                End If
                                            End If
                                            ' The raw source value is checked as well, so a value
                                            ' that was too long before formatting still ends up
                                            ' cleared.
                                            If CheckMaxLength(ans, dtvalue, False) <> "" Then
                                                txtinput.Text = ""
                                            End If
                                            ' processformula runs even when the text was cleared,
                                            ' so dependent cells are recomputed in both cases.
                                            processformula(MSFGform1.Item(K), j, False, False, False, False, False, False, "", 0)
                                            Exit For
                                        End If
                                    End If
                                End If
                            Next j
                            If k1 Then Exit For
                        Next K
                    Else
                        For K = 0 To MSFGform1.Count - 1
                            For j = 0 To MSFGform1.Item(K).Rows - 1
                                If Trim(chkStr) = Trim(msfgform1.Item(K).get_TextMatrix(j, 14)) Then
                                    ' Only grid rows whose column 9 is '0' can start a multi-row
                                    ' block.
                                    If Trim(msfgform1.Item(K).get_TextMatrix(j, 9)) = "0" Then
                                        k1 = True
                                        chkCol = Trim(msfgDet.get_TextMatrix(r, rowFieldTypeColNo))
                                        If InStr(1, chkCol, "CHK", vbTextCompare) > 0 Then
                                            chkCol = Val(Mid(chkCol, 5))
                                            If gridid <> K Then Call set_initial_values_in_grid(K) 'changing grid
                                            ' Values separated by '^' go to rows j, j+1, j+2 and
                                            ' so on. For example, 'Y^N' sets the checkbox in rows
                                            ' j and j+1. An empty cell sets lb to -1, so nothing
                                            ' is written.
                                            strarr = Split(msfgDet.get_TextMatrix(r, chkColNo), "^")
                                            If msfgDet.get_TextMatrix(r, chkColNo) = "" Then
                                                lb = -1
                                            Else
                                                lb = UBound(strarr)
                                            End If
                                            pcInd = 0
                                            For ctr = 0 To lb
                                                gridid = K
                                                rowsel = j + pcInd
                                                colsel = chkCol
                                                GetOrPutStr(msfgform1.Item(K), "CHECKBOX," & chkCol & "," & rowsel & "," & strarr(ctr), True, False)

                                                processformula(MSFGform1.Item(K), rowsel, False, False, False, False, False, False, "", 0)
                                                pcInd = pcInd + 1
                                            Next
                                            Exit For
                                        Else

                                            If InStr(1, "," & Trim(msfgform1.Item(K).get_TextMatrix(j, 11)) & ",", "," & chkCol & ",") > 0 Then
                                                If gridid <> K Then Call set_initial_values_in_grid(K) 'changing grid
                                                strarr = Split(msfgDet.get_TextMatrix(r, chkColNo), "^")

                                                If msfgDet.get_TextMatrix(r, chkColNo) = "" Then
                                                    lb = -1
                                                Else
                                                    lb = UBound(strarr)
                                                End If
                                                pcInd = 0
                                                If InStr(1, msfgform1.Item(K).get_TextMatrix(j, 10), "\P") > 0 Then
                                                    If ThisColHasControl(msfgform1.Item(K).get_TextMatrix(j, 10), "P", chkCol, "", False) Then
                                                        ' The list is filled once into LstDummy using the
                                                        ' first row j, and those entries are used to match
                                                        ' every piece below.
                                                        Call selectfromlist(msfgform1.Item(K), "", LstDummy, rssublist, j, chkCol, False, False, False, False)
                                                    End If
                                                End If

                                                ' Each piece goes through the same steps as the
                                                ' single-value case above, with rowsel moved down
                                                ' one row per piece.
                                                For ctr = 0 To lb
                                                    gridid = K
                                                    rowsel = j + pcInd
                                                    colsel = chkCol
                                                    ans = checkfordatavalidity(msfgform1.Item(gridid).get_TextMatrix(rowsel, 11), msfgform1.Item(gridid).get_TextMatrix(rowsel, 15), -1)
                                                    placetxtflag = True
                                                    txtinput.MaxLength = 0
                                                    If strarr(ctr) <> "" Then
                                                        txtinput.Text = ""
                                                    Else
                                                        txtinput.Text = " "
                                                    End If
                                                    placetxtflag = False
                                                    buf = strarr(ctr)
                                                    If InStr(1, msfgform1.Item(K).get_TextMatrix(rowsel, 10), "\P") > 0 Then
                                                        If ThisColHasControl(msfgform1.Item(K).get_TextMatrix(rowsel, 10), "P", chkCol, "", False) Then
                                                            For ctr1 = 0 To LstDummy.Items.Count - 1
                                                                If UCase(Trim(LstDummy.Items(ctr1))) = UCase(Trim(buf)) Then
                                                                    txtinput.Text = LstDummy.Items(ctr1)
                                                                    Exit For
                                                                End If
                                                            Next
                                                            ' The counter equals the item count only when the
                                                            ' search ended without a match, including an empty
                                                            ' list. The raw text is then kept only when column
                                                            ' 19 contains 'F' and the column is 3, or has no 'F'
                                                            ' and the column is 1; otherwise the placeholder
                                                            ' stays.
                                                            If ctr1 = LstDummy.Items.Count Then
                                                                If InStr(1, msfgform1.Item(K).get_TextMatrix(rowsel, 19), "F") > 0 And colsel = 3 Then
                                                                    txtinput.Text = buf
                                                                ElseIf InStr(1, msfgform1.Item(K).get_TextMatrix(rowsel, 19), "F") = 0 And colsel = 1 Then
                                                                    txtinput.Text = buf
                                                                End If

                                                            End If
                                                        Else
                                                            txtinput.Text = buf
                                                        End If
                                                    Else
                                                        txtinput.Text = buf
                                                    End If
                                                    If check_current_cell_validation(MSFGform1.Item(gridid), txtinput, ans, 0, False, False, False, False, True, False, "") <> "" Then
                                                        txtinput.Text = ""
                                                    Else
                                                        If Trim(txtinput.Text) <> "" Then
                                                            Dim s As String
                                                            s = txtinput.Text
                                                            s = FormatForPANTAN(ans, s, "")
                                                            If CheckMaxLength(ans, s, False) <> "" Then
                                                                txtinput.Text = ""
                                                            Else
                                                                txtinput.Text = s
                                                                common_checkValidation_Subwindow(MSFGform1.Item(gridid), "", "")
                                                            End If
                                                        End If
                                                    End If
                                                    If CheckMaxLength(ans, strarr(ctr), False) <> "" Then
                                                        txtinput.Text = ""
                                                    End If
                                                    ' Moving the grid's current cell to the target here
                                                    ' is what makes CellPicture below refer to that
                                                    ' cell.
                                                    MSFGform1.Item(K).Col = colsel
                                                    MSFGform1.Item(K).Row = rowsel
                                                    If txtinput.Text <> "" Then
                                                        If InStr(1, MSFGform1.Item(K).get_TextMatrix(rowsel, 10), "\P") > 0 Then
                                                            If ThisColHasControl(MSFGform1.Item(K).get_TextMatrix(rowsel, 10), "P", chkCol, "", False) Then
                                                                ' a starts at 0 and becomes 1 once a cell without a
                                                                ' picture is met. It keeps that value for later
                                                                ' pieces and rows, and is passed to subformname.
                                                                If MSFGform1.Item(K).CellPicture = "" Then
                                                                    a = 1
                                                                End If
                                                                Call subformname(MSFGform1.Item(K), rssalaryitems(7), txtinput.Text, txtinput, lstsalaryitems, False, a, rssublist, False, Nothing, False, -1, False)
                                                            End If
                                                        End If
                                                    End If
                                                    processformula(MSFGform1.Item(K), rowsel, False, False, False, False, False, False, "", 0)
                                                    ' The selection and current cell are set again after
                                                    ' processformula, so checkforaddrow works on this
                                                    ' piece's row before the next piece moves one row
                                                    ' down.
                                                    rowsel = j + pcInd
                                                    colsel = chkCol
                                                    MSFGform1.Item(K).Col = colsel
                                                    MSFGform1.Item(K).Row = rowsel
                                                    Call checkforaddrow(MSFGform1.Item(K), 0)
                                                    pcInd = pcInd + 1
                                                Next
                                                Exit For
                                            End If
                                        End If
                                    End If
                                End If
                            Next j
                            If k1 Then Exit For
                        Next K
                    End If
                End If
            Else
                ' For captured rows, when column 6 is filled and the key has no '*', the matched
                ' grid cell is selected and an XML import is run on it.
                k1 = False
                If Not msfgDet.get_TextMatrix(r, 6) = "" Then
                    If InStr(1, chkStr, "*") = 0 Then

                        For K = 0 To MSFGform1.Count - 1
                            For j = 0 To MSFGform1.Item(K).Rows - 1
                                If Not Trim(MSFGform1.Item(K).get_TextMatrix(j, 8)) = "" Then
                                    If Trim(chkStr) = Trim(MSFGform1.Item(K).get_TextMatrix(j, 8)) Then
                                        k1 = True
                                        chkCol = Trim(msfgDet.get_TextMatrix(r, rowFieldTypeColNo))
                                        MSFGform1.Item(K).Row = j
                                        ' CInt fails on a non-numeric field type, which sends
                                        ' control to errHandler and ends the whole run with False.
                                        MSFGform1.Item(K).Col = CInt(chkCol)
                                        colsel = MSFGform1.Item(K).Col
                                        rowsel = MSFGform1.Item(K).Row
                                        ' A key-down with code 122 is delivered to the grid on the
                                        ' selected cell before the import. msfgDet.Row is then
                                        ' pointed at r.
                                        Call MSFGform1_KeyDownEvent(MSFGform1.Item(K), New AxwingridCAERPV1.__wingrid_KeyDownEvent(122, 0))
                                        msfgDet.Row = r
                                        ' converterToITR = 1 selects the 'ITR_SW' import and any
                                        ' other value selects the '3CD_SW' import. The marker
                                        ' appended to proc_stack differs in the same way.
                                        If converterToITR = 1 Then
                                            proc_stack &= ">cz"
                                            Call ImportSalFromxml("ITR_SW", 0, Nothing, Nothing, False, False, Nothing, "", "", Me, False)
                                        Else
                                            proc_stack &= ">da"
                                            Call ImportSalFromxml("3CD_SW", 0, Nothing, Nothing, False, False, Nothing, "", "", Me, False)
                                        End If

                                        ' called_from_code is raised before picok_Click is invoked
                                        ' directly with a new EventArgs.
                                        called_from_code = 1
                                        Call picok_Click(picok, New System.EventArgs())
                                        Exit For

                                    End If
                                End If
                            Next j
                            If k1 Then Exit For
                        Next K
                    End If
                End If
                ' Following rows that share columns 2, 3 and 5 with row r (trimmed,
                ' case-insensitive) are skipped by moving r forward. For example, if rows 4, 5 and
                ' 6 match and row 7 differs, r ends at 6, the next pass handles row 7, and one
                ' import covers rows 4 to 6. This happens even when column 6 was empty.
                For j = r + 1 To msfgDet.Rows - 1
                    If Not Trim(UCase(msfgDet.get_TextMatrix(r, 2))) = Trim(UCase(msfgDet.get_TextMatrix(j, 2))) Or Not Trim(UCase(msfgDet.get_TextMatrix(r, 3))) = Trim(UCase(msfgDet.get_TextMatrix(j, 3))) Or Not Trim(UCase(msfgDet.get_TextMatrix(r, 5))) = Trim(UCase(msfgDet.get_TextMatrix(j, 5))) Then
                        Exit For
                    End If
                    r = j
                Next j
            End If
        Next r

        ' Rows handled before this point keep what was written to the grids. The success path
        ' restores the same state as the error path, but returns True.
        ITRdetailsFromConvertor = True
        rowsel = rowsel_orig
        colsel = colsel_orig
        gridid = gridid_orig
        bDontDisplayListBox = 0
        no_rwcl_chg = 0
        txtinput.MaxLength = dataLen
        Exit Function
' The function returns False here. The two flags are reset, and the selection and MaxLength are
' restored to their saved values.
errHandler:
        rowsel = rowsel_orig
        colsel = colsel_orig
        gridid = gridid_orig
        bDontDisplayListBox = 0
        no_rwcl_chg = 0
        txtinput.MaxLength = dataLen
        ' Only the error text and the function name are logged, and grid changes made for earlier
        ' rows remain in place.
        Call msglog(Err.Description & Space(10) & "ITRdetailsFromConvertor", False, True)
    End Function

    ''' <summary>
    ''' Returns True when chkCol appears among the items after the first backslash in rowFieldType,
    ''' with 'P' letters ignored. For example, 'X\P3\5' becomes ',P3,5', whose items give 3 and 5,
    ''' so chkCol 5 returns True and 4 returns False. A type without a backslash gives Mid a start
    ''' of 0, which raises an error and returns False after logging.
    ''' </summary>
    Private Function isListBoxCell(ByVal chkCol As Integer, ByRef rowFieldType As String) As Boolean
        On Error GoTo errHandler
        Dim buf As String, i As Integer
        Dim start_tmp As Integer
        Dim len_chk_col As Integer
        Dim str_chk_col As String
        Dim pos_col As Integer
        Dim last_pos_comma As Integer
        Dim count As Integer
        Dim chk_col_t As String

        start_tmp = 1
        count = 1
        ' Replacing each backslash with a comma makes the string start with a comma. Every item
        ' then lies between two commas, or between a comma and the end.
        str_chk_col = Replace(Trim(Mid(Trim(rowFieldType), InStr(1, Trim(rowFieldType), "\"))), "\", ",")
        len_chk_col = Len(str_chk_col)

        pos_col = 1
        ' The For counter is also moved inside the body. After each item, i is set to one before
        ' the next comma, so Next lands i on that comma and the next InStr starts there. After the
        ' last item, i becomes the length and the loop ends.
        For i = start_tmp To len_chk_col
            pos_col = InStr(pos_col, str_chk_col, ",")
            last_pos_comma = InStr(pos_col + 1, str_chk_col, ",")
            If last_pos_comma = 0 Then
                last_pos_comma = len_chk_col + 1 'last column in the list
            End If
            buf = Mid(UCase(str_chk_col), pos_col + 1, last_pos_comma - (pos_col + 1))
            ' Items containing 'È', the upper case of 'è', are skipped without comparison.
            If InStr(1, buf, UCase("è")) > 0 Then GoTo skip
            ' Val of the item without 'P' gives its number, or 0 when no digits lead. The result
            ' is stored as text and compared with chkCol as a number, so 'P05' matches 5.
            chk_col_t = Val(Replace(Trim(buf), "P", ""))
            If chk_col_t = chkCol Then
                isListBoxCell = True
                Exit Function
            End If
skip:
            If last_pos_comma = 0 Then
                Exit Function
            Else
                start_tmp = last_pos_comma - 1
                i = start_tmp
                pos_col = i + 1
            End If
            count = count + 1
        Next i
        Exit Function
errHandler:
        Call msglog(Err.Description & Space(10) & "isListBoxCell", False, True)
    End Function
End Class
