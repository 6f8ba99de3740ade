' Fills one RTF template line with values from a grid, where column 1 of each grid row holds a
' placeholder token found in the template and column valu_col holds its value. A value holding
' more than one "^" separator makes the template repeat once per separator count, each copy
' numbered through its first "!" and filled with the next "^"-delimited piece, which is cut off
' the grid cell so the cell is used up across copies. Otherwise the template is filled once with
' the whole value. Copies or lines with only blank-looking values can be dropped, and the by-ref
' flags report to the caller whether anything non-blank was seen. On return cur_rw points at the
' first grid row this template did not consume.
Partial Module modFunction2
    Private Sub replace_flex_rows_rtf(ByRef MSFGforms As AxwingridCAERPV1.Axwingrid, ByRef cur_rw As Integer, ByVal output_fil_no As Integer, ByRef input_fil_str As String, ByRef NextLineStr As String, ByRef valu_col As Integer, Optional ByRef tblDel As Boolean = False, Optional ByRef tblLblReplace As Boolean = False, Optional ByRef tblstrt As Boolean = False, Optional ByRef rowdel As Boolean = False, Optional ByRef force_rowdel As Boolean = False, Optional ByVal avoid_empty_table_repeat As Boolean = False, Optional ByRef value_exists_in_table As Boolean = False)
        Dim indx As Integer
        On Error GoTo ErrHand
        Dim instr_curval As Integer, i As Integer, rw_no As Integer, cnt As Integer
        Dim fld_cap As String, cur_val_str As String, fnd_str As String, tmp_val_str As String, tmp As String, lastfld_cap As String
        Dim input_fil_con As New System.Text.StringBuilder

        Dim rw_nos As Integer
        ' Rows - 2 is the last row scanned, which leaves room for the look-ahead read of cur_rw +
        ' 1 in the single-copy loop.
        rw_nos = MSFGforms.Rows - 2
        fld_cap = MSFGforms.TextMatrix(cur_rw, valu_col)
        ' In this GST paper-return mode the current row may be empty while a later row of the same
        ' template holds the "^" list, so the scan finds the first non-empty value among rows
        ' whose tokens appear in the template and uses it to count repeats.
        If GST_Software = 1 Then
            If PaperReturn_Auto = 2 Then
                If fld_cap = "" Then
                    For i = cur_rw To rw_nos
                        fnd_str = MSFGforms.TextMatrix(i, 1)
                        If InStr(1, input_fil_str, fnd_str) = 0 Then
                            Exit For
                        End If
                        fld_cap = MSFGforms.TextMatrix(i, valu_col)
                        If fld_cap <> "" Then
                            Exit For
                        End If
                    Next
                End If
            End If
        End If
        ' cnt is the number of "^" characters, for example "10^20^" gives 2 and produces two
        ' copies.
        cnt = (Len(fld_cap) - Len(Replace(fld_cap, "^", "")))
        If frmReport.Label2(3).Visible = True Then
            frmReport.Label2(3).Visible = False
        End If
        Dim good_flag As Boolean
        If cnt > 1 Then
            lastfld_cap = input_fil_str
            tmp_val_str = input_fil_str
            input_fil_str = ""
            rw_no = cur_rw
            ' Capacity is only a size hint of template length times copy count.
            input_fil_con.EnsureCapacity(Len(lastfld_cap) * cnt)


            For i = 1 To cnt
                tmp_val_str = lastfld_cap
                cur_rw = rw_no
                ' indx is the serial number written into each copy; it is decremented when a copy
                ' is dropped so kept copies stay numbered without gaps.
                indx += 1
                ' Only the first "!" in each copy is replaced.
                tmp_val_str = Replace(tmp_val_str, "!", indx, 1, 1)
                good_flag = False
                ' Each copy restarts at the template's first row and stops at the first row whose
                ' token is absent from the copy, which leaves cur_rw on the next unprocessed row
                ' for the caller.
                For cur_rw = cur_rw To rw_nos
                    fnd_str = MSFGforms.TextMatrix(cur_rw, 1)
                    If InStr(1, tmp_val_str, fnd_str) = 0 Then
                        Exit For
                    End If
                    fld_cap = MSFGforms.TextMatrix(cur_rw, valu_col)
                    If tblDel = True Then
                        ' A value counts as blank after removing "^", NIL, NA, spaces, "0.00" (GST
                        ' only) and every "0"; for example "0.00^" and "NIL" are blank but "100"
                        ' leaves "1" and is not.
                        tmp = Trim(Replace(fld_cap, "^", ""))
                        tmp = Replace(tmp, "NIL", "")
                        tmp = Replace(tmp, "NA", "")
                        tmp = Replace(tmp, " ", "")
                        If GST_Software = 1 Then
                            tmp = Replace(tmp, "0.00", "")
                        End If
                        tmp = Replace(tmp, "0", "")
                        If tmp <> "" And tblstrt = True Then
                            tblLblReplace = True
                        End If
                    End If

                    instr_curval = InStr(fld_cap, "^")
                    ' With no "^" the whole value is used in every copy, except in the GST
                    ' paper-return mode, where it is left empty.
                    If instr_curval = 0 Then
                        If GST_Software = 1 And PaperReturn_Auto = 2 Then
                            cur_val_str = ""
                        Else
                            cur_val_str = fld_cap
                        End If
                    Else
                        cur_val_str = Mid(fld_cap, 1, instr_curval - 1)
                    End If
                    If rowdel = True Then
                        tmp = Replace(cur_val_str, "NIL", "")
                        tmp = Replace(tmp, "NA", "")
                        tmp = Replace(tmp, " ", "")
                        If GST_Software = 1 Then
                            tmp = Replace(tmp, "0.00", "")
                        End If
                        tmp = Replace(tmp, "0", "")
                        If tmp <> "" Then
                            good_flag = True
                            ' value_exists_in_table is set only when true is reached and is never
                            ' reset here, so it stays true across calls that pass the same
                            ' variable.
                            If avoid_empty_table_repeat = True Then
                                value_exists_in_table = True
                            End If
                        End If
                    End If
                    If avoid_empty_table_repeat = True Then
                        If value_exists_in_table = False Then
                            tmp = Replace(cur_val_str, "NIL", "")
                            tmp = Replace(tmp, "NA", "")
                            tmp = Replace(tmp, " ", "")
                            If GST_Software = 1 Then
                                tmp = Replace(tmp, "0.00", "")
                            End If
                            tmp = Replace(tmp, "0", "")
                            If tmp <> "" Then
                                value_exists_in_table = True
                            End If
                        End If
                    End If
                    ' Only the first occurrence of the token is replaced.
                    tmp_val_str = Replace(tmp_val_str, fnd_str, cur_val_str, 1, 1)
                    ' Stores the remainder after the first "^", so "10^20^" becomes "20^" and then
                    ' ""; with no "^" the position is 0 and Mid from 1 keeps the whole value.
                    fld_cap = Mid(fld_cap, instr_curval + 1)
                    MSFGforms.TextMatrix(cur_rw, valu_col) = fld_cap
                Next
                ' With rowdel, a copy whose values were all blank is emitted as an empty string.
                If rowdel = True Then
                    If Not good_flag Then
                        tmp_val_str = ""
                        indx -= 1
                    End If
                End If
                input_fil_con.Append(tmp_val_str)
                ' The progress bar wraps to 0 at its maximum before each increment, so it cycles
                ' instead of overflowing.
                If frmReport.pbar_frm1(1).Value < frmReport.pbar_frm1(1).Maximum Then
                Else
                    frmReport.pbar_frm1(1).Value = 0
                End If
                frmReport.pbar_frm1(1).Value = frmReport.pbar_frm1(1).Value + 1
            Next i
            input_fil_str = input_fil_con.ToString

            If tblDel = True Then
                ' The "¥" marker in the next line flags a table row; when fewer than two copies
                ' were kept, the RTF row height "\trrh288" becomes an exact height of 20 twips,
                ' since a negative \trrh value means exact height in RTF.
                If InStr(1, NextLineStr, "¥") > 0 Then
                    NextLineStr = Replace(NextLineStr, "¥", "")
                    If indx < 2 Then
                        NextLineStr = Replace(NextLineStr, "\trrh288", "\trrh-20")
                    End If
                End If
            End If
        Else
            fnd_str = MSFGforms.TextMatrix(cur_rw, 1)
            ' A single "^" or none gives one copy, numbered "1" or left unnumbered.
            If cnt = 1 Then
                input_fil_str = Replace(input_fil_str, "!", "1", 1, 1)
            Else
                input_fil_str = Replace(input_fil_str, "!", "", 1, 1)
            End If
            good_flag = False
            For cur_rw = cur_rw To rw_nos
                ' In this branch every "^" is removed, so a single-value list is used as plain
                ' text.
                fld_cap = Replace(MSFGforms.TextMatrix(cur_rw, valu_col), "^", "")
                If tblDel = True Then
                    ' Unlike the repeated branch, the marker is stripped and the row shrunk
                    ' regardless of how many values are present.
                    If InStr(1, NextLineStr, "¥") > 0 Then
                        NextLineStr = Replace(NextLineStr, "¥", "")
                        NextLineStr = Replace(NextLineStr, "\trrh288", "\trrh-20")
                    End If
                    Dim strLen_str As String
                    tmp = Trim(fld_cap)
                    tmp = Replace(tmp, "NIL", "")
                    tmp = Replace(tmp, "NA", "")
                    tmp = Replace(tmp, " ", "")
                    If GST_Software = 1 Then
                        tmp = Replace(tmp, "0.00", "")
                    End If
                    tmp = Replace(tmp, "0", "")
                    If tmp <> "" And tblstrt = True Then
                        tblLblReplace = True
                    End If

                    ' Column 3, cut at any "#", supplies a default; when it reads NIL an empty
                    ' value is printed as NIL.
                    strLen_str = MSFGforms.TextMatrix(cur_rw, 3)
                    If (InStr(strLen_str, "#") > 0) Then
                        strLen_str = Mid(strLen_str, 1, InStr(strLen_str, "#") - 1)
                    End If
                    If ((fld_cap = "") And (strLen_str = "NIL")) Then
                        fld_cap = "NIL"
                    End If
                End If
                cur_val_str = fld_cap
                If rowdel = True Then
                    tmp = Replace(cur_val_str, "NIL", "")
                    tmp = Replace(tmp, "NA", "")
                    tmp = Replace(tmp, " ", "")
                    If GST_Software = 1 Then
                        tmp = Replace(tmp, "0.00", "")
                    End If
                    tmp = Replace(tmp, "0", "")
                    If tmp <> "" Then
                        good_flag = True
                        If avoid_empty_table_repeat = True Then
                            value_exists_in_table = True
                        End If
                    End If
                End If
                If avoid_empty_table_repeat = True Then
                    If value_exists_in_table = False Then
                        tmp = Replace(cur_val_str, "NIL", "")
                        tmp = Replace(tmp, "NA", "")
                        tmp = Replace(tmp, " ", "")
                        If GST_Software = 1 Then
                            tmp = Replace(tmp, "0.00", "")
                        End If
                        tmp = Replace(tmp, "0", "")
                        If tmp <> "" Then
                            value_exists_in_table = True
                        End If
                    End If
                End If
                input_fil_str = Replace(input_fil_str, fnd_str, fld_cap, 1, 1)

                ' Looks ahead at the next row's token and stops when it is absent from the filled
                ' line, so rows belonging to the next template are not consumed.
                fnd_str = MSFGforms.TextMatrix(cur_rw + 1, 1)
                If InStr(1, input_fil_str, fnd_str) = 0 Then
                    Exit For
                End If
            Next
            ' The whole line is removed only when rowdel is set, tblDel or force_rowdel is set,
            ' and no value was non-blank.
            If tblDel = True Or force_rowdel = True Then
                If rowdel = True Then
                    If good_flag = False Then
                        input_fil_str = ""
                    End If
                End If
            End If
            ' The loop exits on the last row it filled, so the increment moves cur_rw to the next
            ' template's first row.
            cur_rw += 1
        End If
        Exit Sub
ErrHand:
        ' Any runtime error is logged and the routine returns, leaving the by-ref arguments as
        ' they were at the failing step.
        SpecialErrorMsgLog(Err.Description, "replace_flex_rows_rtf", "", Nothing, True, False, False, False, -1)
    End Sub

End Module
