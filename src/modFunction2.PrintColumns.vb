' Two private helpers parse delimited text. One reads the comma-separated codes in column 12 of a
' grid row and returns False if any code is 3, 4 or 5, otherwise True. The other turns a
' backslash-separated width list into the positions of columns with a positive width, adding 30 to
' positions past five. Both log errors through msglog instead of raising them.
Partial Module modFunction2

    Private Function in_out_res(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef rw As Integer) As Boolean
        On Error GoTo chk
        Dim i As Integer
        Dim rs As String, temp As Boolean

        rs = Trim(msfg1.TextMatrix(rw, 12))
        i = 0
        temp = True
        ' A blank cell or "-" holds no codes, so the row passes.
        If rs = "" Or rs = "-" Then
            in_out_res = temp
            Exit Function
        End If
        Do While i < Len(rs)
            If InStr(i + 1, rs, ",") Then
                ' Val stops at the comma, so "1," reads as 1. For "1,4" the first field gives 1, i
                ' moves to 2, and then the last field "4" fails the row.
                If Val(Mid(rs, i + 1, InStr(i + 1, rs, ",") - i)) = 3 Or Val(Mid(rs, i + 1, InStr(i + 1, rs, ",") - i)) = 4 Or Val(Mid(rs, i + 1, InStr(i + 1, rs, ",") - i)) = 5 Then
                    in_out_res = False
                    Exit Function
                End If
                i = InStr(i + 1, rs, ",")
            Else
                If Val(Mid(rs, i + 1)) = 3 Or Val(Mid(rs, i + 1)) = 4 Or Val(Mid(rs, i + 1)) = 5 Then
                    in_out_res = False
                    Exit Function
                End If
                Exit Do
            End If
            If i = 0 Then
                in_out_res = temp
                Exit Function
            End If
        Loop

        in_out_res = temp
        Exit Function
chk:
        msglog(Err.Description & Space(10) & "in_out_res", False, True)
        ' An error also returns True.
        in_out_res = temp
    End Function

    Private Sub set_print_cols(ByRef print_cols() As Integer, ByVal colwidths As String, ByRef max_limit As Integer)
        '------------------------------------------------------------------------------------------
        ' sets no of print columns for sammary report
        '------------------------------------------------------------------------------------------
        On Error GoTo chk

        Dim i As Integer, col_width As Integer
        Dim cnt As Integer, pr_col As Integer
        Dim st As Integer, ed As Integer
        '-----------------------------------------------------
        ReDim print_cols(max_limit)
        ' The leading backslash makes every field, including the first, start right after a
        ' delimiter.
        colwidths = "\" & colwidths
        cnt = 1
        col_width = Len(colwidths)
        pr_col = 0
        For i = 1 To Len(colwidths)
            st = InStr(i, colwidths, "\") + 1
            ed = InStr(st, colwidths, "\")
            If ed = 0 Then ed = col_width + 1
            If Val(Trim(Mid$(colwidths, st, ed - st))) > 0 Then
                pr_col = pr_col + 1
                ' For widths "10\0\5\8\8\8" the result is 1,3,4,5,36. The zero-width field is
                ' skipped, and the sixth column becomes 36.
                If cnt > 5 Then
                    print_cols(pr_col) = 30 + cnt
                Else
                    print_cols(pr_col) = cnt
                End If
            End If
            If ed = 0 Then Exit For
            cnt = cnt + 1
            ' Next then steps i to ed, so the following search starts on this field's closing
            ' delimiter.
            i = ed - 1
        Next
        ' Slot 0 is never filled, and the upper bound equals the number of printable columns.
        ReDim Preserve print_cols(pr_col)
        Exit Sub
chk:
        msglog(Err.Description & Space(10) & "set_print_cols", False, True)
    End Sub

End Module
