' Decides whether a row typed into the MSFGYRCH grid is a list-driven entry and, if it is, loads
' the matching list items from the database into the salary-items list box on frmmain. It then
' looks for the typed item there, and on a match writes it into msfg1 and adds a fresh row. The
' work happens inside one function that leans on module-level state: rowsel, colsel, placetxtflag,
' the status characters, the connections and rssublist. It saves the three selection globals on
' entry and restores them on every exit, so the caller's cursor survives. The query depends on the
' window name: "MAIN", names starting with "FRM", or any other name each use their own table and
' connection. Results reach the caller through ByRef arguments: catrowscnt counts inserted rows,
' listRowAdded reports a match, and Rspassed can stay open for further use.
Partial Module ModYrch
    ''' <summary>
    ''' Returns True when the row is handled as a list entry, False otherwise. On an error it
    ''' returns whatever value had been assigned before the failure, or False if none had been.
    ''' </summary>
    Private Function ListItemsExistCheck(ByRef windName As String, ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef MSFGYRCH As AxwingridCAERPV1.Axwingrid, ByRef filgridrow As Integer, ByRef rw As Integer, ByRef catrowscnt As Integer, ByRef listRowAdded As Boolean, Optional ByRef flgSpecialSW As Boolean = False, Optional ByVal DataEntryYrch As Boolean = False, Optional ByRef curcol As Integer = -1, Optional ByRef prevcurcol As Integer = -1, Optional ByRef Rspassed As ADODB.Recordset = Nothing) As Boolean
        On Error GoTo err_handler
        Dim list_box_object As WinListBox
        Dim item_to_be_searched As String
        Dim rowsel_old As Integer
        Dim colsel_old As Integer
        Dim placetxtflag_old As Boolean
        Dim rs As ADODB.Recordset
        Dim i As Integer
        Dim item_to_get_in_edit_box As String = ""
        Dim list_item_text As String
        Dim main_field_name As String
        Dim tblname As String
        Dim dDFields As String
        Dim str2fillcell As Integer
        Dim jj As Integer
        Dim rowselA As Integer
        Dim calctimes As Byte
        Dim list_chk_col As Integer
        Dim lst_mode_excluded As Boolean
        Dim FoundCtrlInAnotherCol As Boolean
        Dim want_to_replace_blank As String

        want_to_replace_blank = ""
        Dim Rspassed_closed_flag As Byte = 0

        ' rowsel and colsel are reassigned below, and placetxtflag is set on a match. All three
        ' are put back at the end and in err_handler, so the caller sees them unchanged.
        placetxtflag_old = placetxtflag : colsel_old = colsel : rowsel_old = rowsel : rs = New ADODB.Recordset

        ' -1 means no list column. Column 11 of row rw is read as a comma-separated set: "2,1"
        ' becomes ",2,1," and matches ",1,", while "11" becomes ",11," and does not.
        list_chk_col = -1
        If InStr(1, "," & msfg1.TextMatrix(rw, 11) & ",", ",1,") > 0 Then
            list_chk_col = 1
        End If

        ' flgSpecialSW makes the "F" test in column 19 read row rw instead of header row 0.
        If flgSpecialSW = True Then i = rw Else i = 0
        If InStr(1, msfg1.TextMatrix(i, 19), "F") > 0 Then
            ' With the "F" flag set and 3 in column 11's set, column 3 replaces column 1 as the
            ' list column.
            If InStr(1, "," & msfg1.TextMatrix(rw, 11) & ",", ",3,") > 0 Then
                list_chk_col = 3
            End If
        End If

        ' str2fillcell is the MSFGYRCH column the typed text is read from; curcol overrides it.
        ' Writes into msfg1 still use list_chk_col.
        str2fillcell = list_chk_col
        If curcol <> -1 Then str2fillcell = curcol

        ' When curcol is given, the checks run on prevcurcol instead of list_chk_col.
        ' FoundCtrlInAnotherCol later changes the spacing written after a colon.
        If curcol <> -1 Then

            ' The first four characters of txtname(2), read as a number, pick the check: at or
            ' above 2017 DefaultListCheck decides, below it a "LIST" text in column 23 decides.
            If Val(Mid(frmmain.txtname(2).Text, 1, 4)) >= 2017 Then
                If DefaultListCheck(MSFGYRCH, filgridrow, prevcurcol, 0) = "LIST" Then lst_mode_excluded = True
            Else
                If InStr(1, MSFGYRCH.TextMatrix(filgridrow, 23), "LIST") > 0 Then lst_mode_excluded = True
            End If

            If ThisColHasControl(MSFGYRCH.TextMatrix(filgridrow, 10), "P", prevcurcol, "", False) Then
                lst_mode_excluded = True
                FoundCtrlInAnotherCol = True
            End If

        Else
            ' Without curcol, the newer branch needs list_chk_col, but the older branch's column
            ' 23 test runs even when list_chk_col is -1.
            If Val(Mid(frmmain.txtname(2).Text, 1, 4)) >= 2017 Then
                If list_chk_col <> -1 Then
                    If DefaultListCheck(MSFGYRCH, filgridrow, list_chk_col, 0) = "LIST" Then lst_mode_excluded = True
                    If ThisColHasControl(MSFGYRCH.TextMatrix(filgridrow, 10), "P", list_chk_col, "", False) Then
                        lst_mode_excluded = True
                        FoundCtrlInAnotherCol = True
                    End If
                End If
            Else
                If list_chk_col <> -1 Then
                    If ThisColHasControl(MSFGYRCH.TextMatrix(filgridrow, 10), "P", list_chk_col, "", False) Then
                        lst_mode_excluded = True
                        FoundCtrlInAnotherCol = True
                    End If
                End If
                'above will be True even if only a Book name is mentioned in 15B or 33.

                If InStr(1, MSFGYRCH.TextMatrix(filgridrow, 23), "LIST") > 0 Then lst_mode_excluded = True
            End If
        End If

        ' From here the result starts as True. The no-match and empty-list paths below may turn it
        ' back to False.
        If lst_mode_excluded Then
            ListItemsExistCheck = True
            Dim filename_part As String, acc_id_xx As Integer

            ' If only the column 23 test set the flag, list_chk_col is still -1 here, and the
            ' function returns True without touching either grid.
            If list_chk_col <> -1 Then

                list_box_object = frmmain.lstsalaryitems
                item_to_be_searched = MSFGYRCH.TextMatrix(filgridrow, str2fillcell)
                ' Text before the first colon is the search key and text after it is kept for the
                ' edit box, so "BASIC : 500" gives "BASIC" and "500". A leading colon leaves an
                ' empty key, which is replaced by ":" so it can match list entries normalised the
                ' same way in the loop below.
                If InStr(1, item_to_be_searched, ":") > 0 Then
                    item_to_get_in_edit_box = Trim$(Mid(item_to_be_searched, InStr(1, item_to_be_searched, ":") + 1))
                    item_to_be_searched = Trim$(Mid(item_to_be_searched, 1, InStr(1, item_to_be_searched, ":") - 1))
                    If item_to_be_searched = "" Then item_to_be_searched = ":"
                Else
                    ' Without a colon, a double space splits the text instead, so "HRA  200" gives
                    ' "HRA" and "200".
                    If InStr(1, item_to_be_searched, Space(2)) > 0 Then
                        item_to_get_in_edit_box = Trim$(Mid(item_to_be_searched, InStr(1, item_to_be_searched, Space(2)) + 2))
                        item_to_be_searched = Trim$(Mid(item_to_be_searched, 1, InStr(1, item_to_be_searched, Space(2)) - 1))
                    End If
                End If

                ' The key is uppercased before GetModifiedListText, because list entries are
                ' uppercased before comparison. want_to_replace_blank, passed here, is later
                ' searched for the %%DONT_IMPORT_AFTER_COLON%% marker.
                item_to_be_searched = GetModifiedListText(MSFGYRCH, windName, UCase(item_to_be_searched), filgridrow, want_to_replace_blank, False, False)

                filename_part = Mid(Trim(frmmain.txtname(2).Text), 3, 2) & Mid(Trim(frmmain.txtname(2).Text), 8, 2)

                ' rowsel targets the msfg1 row after those already inserted for this rw. For
                ' example, rw 5 with catrowscnt 2 gives row 7.
                rowsel = rw + catrowscnt
                colsel = list_chk_col

                If windName = "MAIN" Then
                    ' The first character of column 8 of that row, read by Val, selects the index
                    ' prefix of listitems; a non-digit gives 0.
                    acc_id_xx = Val(Mid(Trim(msfg1.TextMatrix(rowsel, 8)), 1, 1))

                    ' Prefix 6 also takes indexes starting with "*".
                    If acc_id_xx = 6 Then
                        ' Status must contain CurStatus_Char, or CurStatus_List_Char when that is
                        ' set. Single quotes are doubled so each value stays inside its SQL
                        ' literal.
                        If CurStatus_List_Char <> "" Then
                            rs.Open("select * from listitems where (index like '6%' or index like '*%') and (instr(1,status,'" & Replace(CurStatus_List_Char, "'", "''") & "')>0 or instr(1,status,'" & Replace(CurStatus_Char, "'", "''") & "')>0)", con, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
                        Else
                            rs.Open("select * from listitems where (index like '6%' or index like '*%') and instr(1,status,'" & Replace(CurStatus_Char, "'", "''") & "')>0", con, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
                        End If
                    Else
                        If CurStatus_List_Char <> "" Then
                            rs.Open("select * from listitems where (index like '" & acc_id_xx & "%') and (instr(1,status,'" & Replace(CurStatus_List_Char, "'", "''") & "')>0 or instr(1,status,'" & Replace(CurStatus_Char, "'", "''") & "')>0)", con, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
                        Else
                            rs.Open("select * from listitems where (index like '" & acc_id_xx & "%') and instr(1,status,'" & Replace(CurStatus_Char, "'", "''") & "')>0", con, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
                        End If
                    End If

                    ' At or above 2024 the search key is handed to selectfromlist; otherwise an
                    ' empty string is passed.
                    If ay_First_part >= 2024 Then
                        selectfromlist(msfg1, item_to_be_searched, list_box_object, rs, rowsel, list_chk_col, False, False, False, False)
                    Else
                        selectfromlist(msfg1, "", list_box_object, rs, rowsel, list_chk_col, False, False, False, False)
                    End If

                Else

                    If UCase(Trim(Mid(windName, 1, 3))) = "FRM" And ay_First_part >= 2017 Then

                        ' rssublist is reopened with the same query as rs, so it is closed first
                        ' to allow Open.
                        If rssublist.State = ADODB.ObjectStateEnum.adStateOpen Then rssublist.Close()

                        ' A "#" in windName carries the main field name, so "FRMX#SALARY" queries
                        ' listitemssub for "SALARY" over con.
                        If InStr(1, windName, "#") > 0 Then

                            main_field_name = Mid(windName, InStr(windName, "#") + 1)
                            If CurStatus_List_Char <> "" Then
                                dDFields = "select * from listitemssub where ucase(trim(mainfieldname))='" & Replace(UCase(main_field_name), "'", "''") & "' and (instr(1,status,'" & Replace(CurStatus_List_Char, "'", "''") & "')>0 or instr(1,status,'" & Replace(CurStatus_Char, "'", "''") & "')>0)"
                            Else
                                dDFields = "select * from listitemssub where ucase(trim(mainfieldname))='" & Replace(UCase(main_field_name), "'", "''") & "' and instr(1,status,'" & Replace(CurStatus_Char, "'", "''") & "')>0"
                            End If
                            rs.Open(dDFields, con, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
                            rssublist.Open(dDFields, con, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
                        Else
                            ' Without "#", the field name comes from column 16 of msfg1 row rw,
                            ' and the table name comes from frmforms_table_get. The query runs on
                            ' ConOtherAY.
                            main_field_name = Trim(msfg1.TextMatrix(rw, 16))

                            tblname = frmforms_table_get("LIST", False)

                            If ref_table_name = "" Then
                                If CurStatus_List_Char <> "" Then
                                    dDFields = "select * from " & tblname & " where ucase(trim(mainfieldname))='" & Replace(UCase(main_field_name), "'", "''") & "' and (instr(1,status,'" & Replace(CurStatus_List_Char, "'", "''") & "')>0 or instr(1,status,'" & Replace(CurStatus_Char, "'", "''") & "')>0)"
                                Else
                                    dDFields = "select * from " & tblname & " where ucase(trim(mainfieldname))='" & Replace(UCase(main_field_name), "'", "''") & "' and instr(1,status,'" & Replace(CurStatus_Char, "'", "''") & "')>0"
                                End If
                            Else

                                ' When ref_table_name is set, rows must also list this form in
                                ' their comma-wrapped forms field. The form is frmforms_form_name
                                ' from its fifth character on, so "FRM_ABC" gives ",ABC,".
                                If CurStatus_List_Char <> "" Then
                                    dDFields = "select * from " & tblname & " where ucase(trim(mainfieldname))='" & Replace(UCase(main_field_name), "'", "''") & "' and instr(1,forms,'," & Replace(Mid(frmforms_form_name, 5), "'", "''") & ",')>0 and (instr(1,status,'" & Replace(CurStatus_List_Char, "'", "''") & "')>0 or instr(1,status,'" & Replace(CurStatus_Char, "'", "''") & "')>0)"
                                Else
                                    dDFields = "select * from " & tblname & " where ucase(trim(mainfieldname))='" & Replace(UCase(main_field_name), "'", "''") & "' and instr(1,forms,'," & Replace(Mid(frmforms_form_name, 5), "'", "''") & ",')>0 and instr(1,status,'" & Replace(CurStatus_Char, "'", "''") & "')>0"
                                End If

                            End If
                            rs.Open(dDFields, ConOtherAY, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
                            rssublist.Open(dDFields, ConOtherAY, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
                        End If

                        If ay_First_part >= 2024 Then
                            selectfromlist(msfg1, item_to_be_searched, list_box_object, rs, rowsel, list_chk_col, False, DataEntryYrch, False, False)
                        Else
                            selectfromlist(msfg1, "", list_box_object, rs, rowsel, list_chk_col, False, DataEntryYrch, False, False)
                        End If

                    Else

                        ' A caller-supplied recordset is opened only when closed, and is reused
                        ' as-is when already open. The flag keeps it from being closed at the end,
                        ' so the caller still holds it.
                        If Not Rspassed Is Nothing Then
                            Rspassed_closed_flag = 1
                            If Rspassed.State = ADODB.ObjectStateEnum.adStateClosed Then
                                If CurStatus_List_Char <> "" Then
                                    filename_part = "select * from listitemssub where ucase(trim(mainfieldname))='" & Replace(UCase(windName), "'", "''") & "' and (instr(1,status,'" & Replace(CurStatus_List_Char, "'", "''") & "')>0 or instr(1,status,'" & Replace(CurStatus_Char, "'", "''") & "')>0)"
                                Else
                                    filename_part = "select * from listitemssub where ucase(trim(mainfieldname))='" & Replace(UCase(windName), "'", "''") & "' and instr(1,status,'" & Replace(CurStatus_Char, "'", "''") & "')>0"
                                End If
                                Rspassed.Open(filename_part, con, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CommandTypeEnum.adCmdText) 'not adOpenForwardOnly as we need getrows

                            End If
                            rs = Rspassed  'rs has to be set to Rspassed because recordset will be used out of this function
                        Else
                            If CurStatus_List_Char <> "" Then
                                filename_part = "select * from listitemssub where ucase(trim(mainfieldname))='" & Replace(UCase(windName), "'", "''") & "' and (instr(1,status,'" & Replace(CurStatus_List_Char, "'", "''") & "')>0 or instr(1,status,'" & Replace(CurStatus_Char, "'", "''") & "')>0)"
                            Else
                                filename_part = "select * from listitemssub where ucase(trim(mainfieldname))='" & Replace(UCase(windName), "'", "''") & "' and instr(1,status,'" & Replace(CurStatus_Char, "'", "''") & "')>0"
                            End If
                            rs.Open(filename_part, con, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CommandTypeEnum.adCmdText) 'not adOpenForwardOnly as we need getrows

                        End If
                        If ay_First_part >= 2024 Then
                            selectfromlist(msfg1, item_to_be_searched, list_box_object, rs, rowsel, list_chk_col, False, False, False, False)
                        Else
                            selectfromlist(msfg1, "", list_box_object, rs, rowsel, list_chk_col, False, False, False, False)
                        End If

                    End If

                End If

                ' Each list entry is cut at the same colon or double-space point as the key and
                ' uppercased. Only the first match is used, because Exit For stops the loop.
                If list_box_object.Items.Count > 0 Then
                    For i = 0 To list_box_object.Items.Count - 1
                        list_item_text = Trim(list_box_object.Items(i))

                        If InStr(1, list_item_text, ":") > 0 Then
                            list_item_text = Trim(Mid(list_item_text, 1, InStr(1, list_item_text, ":") - 1))
                            If list_item_text = "" Then list_item_text = ":"
                        Else
                            If InStr(1, list_item_text, Space(2)) > 0 Then
                                list_item_text = Trim$(Mid(list_item_text, 1, InStr(1, list_item_text, Space(2)) - 1))
                            End If
                        End If

                        list_item_text = UCase$(list_item_text)
                        If item_to_be_searched = list_item_text Then
                            ' catrowscnt grows before rowsel is set, so rw + catrowscnt - 1 is the
                            ' same row computed earlier. For example, rw 5 and count 2 go to count
                            ' 3 and row 7.
                            catrowscnt = catrowscnt + 1
                            CType(list_box_object, ListBox).Text = list_box_object.Items(i)
                            placetxtflag = True 'move
                            rowsel = rw + catrowscnt - 1

                            ' calctimes stays 0 for "MAIN" windows or an empty selection, and is 1
                            ' otherwise.
                            If UCase(Trim(windName)) <> "MAIN" Then
                                If Trim(CType(list_box_object, ListBox).Text) <> "" Then
                                    calctimes = 1
                                End If
                            End If

                            ' rowselA keeps the matched row for the formula validation, whatever
                            ' subformname leaves in rowsel.
                            rowselA = rowsel
                            Call subformname(msfg1, rs, Trim(CType(list_box_object, ListBox).Text), frmmain.txtinput, list_box_object, True, calctimes, rs, DataEntryYrch, Nothing, False, -1, False)

                            Inpvaldn_basedonFormula(msfg1, rowselA, True, True, True, -1, "")

                            ' Unless the marker is present, the cell is rebuilt as its text up to
                            ' and including the colon, or up to a double space, then jj spaces,
                            ' then the text kept from the typed entry. With no separator the whole
                            ' cell is kept. For example, "BASIC:" plus extra "500" gives "BASIC:
                            ' 500".
                            If InStr(1, want_to_replace_blank, "%%DONT_IMPORT_AFTER_COLON%%", vbTextCompare) = 0 Then
                                jj = 2
                                item_to_be_searched = msfg1.TextMatrix(rowsel, list_chk_col)
                                If InStr(1, item_to_be_searched, ":") > 0 Then
                                    ' When a control was found, jj copies the number of spaces
                                    ' already following the colon in the cell instead of the
                                    ' default 2.
                                    If FoundCtrlInAnotherCol Then jj = Len(Mid(item_to_be_searched, InStr(1, item_to_be_searched, ":") + 1)) - Len(LTrim(Mid(item_to_be_searched, InStr(1, item_to_be_searched, ":") + 1)))
                                    item_to_be_searched = Mid(item_to_be_searched, 1, InStr(1, item_to_be_searched, ":"))
                                Else
                                    If InStr(1, item_to_be_searched, Space(2)) > 0 Then
                                        item_to_be_searched = Mid(item_to_be_searched, 1, InStr(1, item_to_be_searched, Space(2)) - 1)
                                    End If
                                End If

                                msfg1.TextMatrix(rowsel, list_chk_col) = item_to_be_searched & Space(jj) & item_to_get_in_edit_box
                            End If

                            ' rowsel is recomputed so the row-adding step works from the matched
                            ' row.
                            rowsel = rw + catrowscnt - 1

                            ' "FRM" windows at or above 2017 use addrow_form1_yrch for data entry
                            ' outside a child window; other windows also call exel_lnk_remov after
                            ' addrow.
                            If UCase(Trim(Mid(windName, 1, 3))) = "FRM" And ay_First_part >= 2017 Then

                                If DataEntryYrch And inchildwindow = False Then

                                    addrow_form1_yrch(msfg1)
                                Else
                                    addrow(msfg1, 0, False, False, False)
                                End If
                            Else
                                addrow(msfg1, 0, False, False, False)

                                exel_lnk_remov()
                            End If

                            listRowAdded = True

                            Exit For
                        End If
                    Next i
                    ' No match: data entry outside a child window changes nothing. Otherwise a
                    ' %%C%% marker in column 28 of the target row gives False, and without it the
                    ' typed cell in MSFGYRCH is cleared.
                    If listRowAdded = False Then

                        If DataEntryYrch And inchildwindow = False Then
                        Else
                            If InStr(1, msfg1.TextMatrix(rowsel, 28), "%%C%%") > 0 Then
                                ListItemsExistCheck = False
                            Else
                                'Below test added because when Auto has entry %??%D%% on a component page and then it was getting phantom autoentry (new entry) even when there is No List for a particular Auto fld.
                                If InStr(1, msfg1.TextMatrix(0, 19), "F") = 0 Then
                                    ' Column 1 or column 3 is cleared depending on the "F" flag in
                                    ' header row 0, matching the list column chosen at the start.
                                    MSFGYRCH.TextMatrix(filgridrow, 1) = ""
                                Else
                                    MSFGYRCH.TextMatrix(filgridrow, 3) = ""
                                End If
                            End If
                        End If

                    End If
                Else
                    ' An empty list box gives False, unless column 28 of the target row holds
                    ' %%D%%. In that case the typed cell is cleared and True is returned with no
                    ' row added.
                    ListItemsExistCheck = False

                    If DataEntryYrch And inchildwindow = False Then

                    Else
                        If InStr(1, msfg1.TextMatrix(rowsel, 28), "%%D%%") > 0 Then
                            If InStr(1, msfg1.TextMatrix(0, 19), "F") = 0 Then
                                MSFGYRCH.TextMatrix(filgridrow, 1) = ""
                            Else
                                MSFGYRCH.TextMatrix(filgridrow, 3) = ""
                            End If
                            ListItemsExistCheck = True
                            listRowAdded = False
                        End If
                    End If


                End If
            End If
        Else
            ' For rows not handled as list entries, the same %%D%% rule applies. rowsel is set
            ' only for that check and is restored below.
            If DataEntryYrch And inchildwindow = False Then
            Else
                rowsel = rw + catrowscnt
                If InStr(1, msfg1.TextMatrix(rowsel, 28), "%%D%%") > 0 Then
                    If InStr(1, msfg1.TextMatrix(0, 19), "F") = 0 Then
                        MSFGYRCH.TextMatrix(filgridrow, 1) = ""
                    Else
                        MSFGYRCH.TextMatrix(filgridrow, 3) = ""
                    End If
                    ListItemsExistCheck = True
                    listRowAdded = False
                End If
            End If
        End If

        rowsel = rowsel_old : colsel = colsel_old

        ' Only a recordset owned by this function is closed; when rs points at Rspassed it is left
        ' open for the caller.
        If Rspassed_closed_flag = 0 Then
            If rs.State = ADODB.ObjectStateEnum.adStateOpen Then rs.Close()
            rs = Nothing
        End If

        placetxtflag = placetxtflag_old


        Exit Function
err_handler:
        ' The error path logs the message with the function name, restores the globals and closes
        ' only a recordset this function owns.
        msglog(Err.Description & Space(10) & "ListItemsExistCheck", False, True)
        rowsel = rowsel_old : colsel = colsel_old : placetxtflag = placetxtflag_old
        If Rspassed_closed_flag = 0 Then close_recordsetcommon(rs, 0, 0, True)

        Exit Function
    End Function

End Module
