' Copies one block of rows (StartRow to EndRow) from the MsfgSub source grid into the
' Msfg_reportmorcols report grid as formatted report lines. The first two rows of the block supply
' the column count and the source columns to print. An opening caption row is appended, then each
' source row is evaluated: column 30 formulas decide hiding and hidden columns, and rowwithvalues
' or the blank-row rules decide whether the row prints. Printed rows take their cell values,
' label, underline formula and style code from the source row. Rownum and rpt_morecol_grd_rw are
' ByRef counters that the caller carries across successive blocks.
Partial Module modFunction2
    Public Sub subwindowtodatabase_fbt(ByRef MsfgSub As AxwingridCAERPV1.Axwingrid, ByRef Rownum As Integer, ByRef scheduleno As Integer, ByRef rpt_morecol_grd_rw As Integer, ByRef Msfg_reportmorcols As AxwingridCAERPV1.Axwingrid, ByRef frmcaption As String, ByRef StartRow As Integer, ByRef EndRow As Integer, Optional ByRef fbtchildprn As Boolean = False)

        ' Any runtime error, including an out-of-range CByte or a bad column index, jumps to L8,
        ' where it is logged and the rest of the block is skipped.
        On Error GoTo L8

        Dim a As Boolean
        Dim l, w As String
        Dim A1 As Integer
        Dim B1, B3 As String

        Dim k, z, RcopyForm As String

        Dim i, j, s As String
        Dim ss, tt, t As Integer
        Dim comma_pos As Integer
        Dim aa As String = ""
        Dim cc, dd, F4, dt, str_row_desc, str_amt As String
        Dim ww As Integer
        Dim printdata() As Integer = Nothing

        Dim str_v As String = ""
        Dim ay_str As String
        Dim xx_title As Integer

        Dim x As Integer
        Dim strf4, ay_simple_formula, strtext, str_row_no As String
        Dim val_row_ob As Short
        Dim col_um, last_period As Integer
        Dim openpositionstring As String
        Dim error101 As Integer

        ' With schedule 0 the assessee details from frmmain.msfg1 are written before any rows of
        ' this block.
        If scheduleno = 0 Then ' ie frmDIS32600814

            assessee_info_to_db(frmmain.msfg1, True)

        End If

        ' Column 31 of StartRow holds "count\...". The number before the first backslash is taken,
        ' so "7\..." gives 7. Without a backslash the Mid length is -1, the call fails, and
        ' control passes to L8.
        error101 = Val(Trim(Mid(Trim(MsfgSub.get_TextMatrix(StartRow, 31)), 1, InStr(1, Trim(MsfgSub.get_TextMatrix(StartRow, 31)), "\") - 1)))

        ' Fills printdata with the source column numbers read from StartRow+1, using the count
        ' just parsed.
        set_print_cols(printdata, Trim(MsfgSub.get_TextMatrix(StartRow + 1, 31)), error101) ' last parameter is number of column
        ' From here on error101 is the upper bound of printdata, not the parsed count. It chooses
        ' between 5, 6 or 7 value columns and is written to report column 15.
        error101 = UBound(printdata, 1)

        If Trim(MsfgSub.get_TextMatrix(StartRow, 19)) = "Q" Then 'To set the quantity column
            str_v = "Q"
        End If

        ' Rows are appended at the end of the grid but written at rpt_morecol_grd_rw+1. The caller
        ' must therefore pass rpt_morecol_grd_rw as the current last row index.
        Msfg_reportmorcols.Rows = Msfg_reportmorcols.Rows + 1
        Rownum = Rownum + 1

        rpt_morecol_grd_rw = rpt_morecol_grd_rw + 1
        Msfg_reportmorcols.set_TextMatrix(rpt_morecol_grd_rw, 0, frmcaption)

        ' The caption row marks column 11 with "S" for a child print and with "0" otherwise.
        If fbtchildprn = False Then
            Msfg_reportmorcols.set_TextMatrix(rpt_morecol_grd_rw, 11, "0")
        Else
            Msfg_reportmorcols.set_TextMatrix(rpt_morecol_grd_rw, 11, "S")
        End If

        ' CByte fails when error101 is negative or above 255, and that sends control to L8.
        Msfg_reportmorcols.set_TextMatrix(rpt_morecol_grd_rw, 15, CStr(CByte(error101)))
        Msfg_reportmorcols.set_TextMatrix(rpt_morecol_grd_rw, 12, "B,,11,")
        Msfg_reportmorcols.set_TextMatrix(rpt_morecol_grd_rw, 31, "H11")
        Msfg_reportmorcols.set_TextMatrix(rpt_morecol_grd_rw, 13, "-")
        Msfg_reportmorcols.set_TextMatrix(rpt_morecol_grd_rw, 14, CStr(Rownum))
        Msfg_reportmorcols.set_TextMatrix(rpt_morecol_grd_rw, 30, str_v)

        ww = 0

        ' Every row in the range is evaluated and has column 32 reset, even rows that end up not
        ' printed.
        For x = StartRow To EndRow

            MsfgSub.set_TextMatrix(x, 32, "")
            ' A trailing backslash is added so the final formula segment is also handled by the
            ' loop. "f1\f2" becomes "f1\f2\", which yields "f1" and then "f2".
            ay_str = Trim(MsfgSub.get_TextMatrix(x, 30)) & "\"

            xx_title = InStr(1, ay_str, "\")

            ' Column 32 collects the results as "\r1\r2...". The digits in it are used later to
            ' blank report columns, and a "HIDE" in it suppresses the row.
            While xx_title > 0

                strtext = Trim(Mid(ay_str, 1, xx_title - 1))
                str_amt = ""
                If strtext <> "" And strtext <> "-" Then

                    ' frow is set to the current row before each formula is evaluated.
                    frow = x

                    str_amt = get_result_from_formula(MsfgSub, strtext)

                    If Trim(str_amt) = "-" Then str_amt = ""

                    ' "HIDE" replaces column 32 and skips the remaining segments. "UNHIDE" clears
                    ' what earlier segments added. Any other result, including "", is appended
                    ' after a backslash.
                    Select Case UCase(str_amt)
                        Case "HIDE"

                            MsfgSub.set_TextMatrix(x, 32, "HIDE")

                            Exit While
                        Case "UNHIDE"
                            MsfgSub.set_TextMatrix(x, 32, "")
                        Case Else
                            MsfgSub.set_TextMatrix(x, 32, MsfgSub.get_TextMatrix(x, 32) & "\" & str_amt)
                    End Select
                End If

                ' Drops the consumed segment and its backslash. The loop ends when no backslash
                ' remains.
                ay_str = Mid(ay_str, xx_title + 1)
                xx_title = InStr(1, ay_str, "\")
            End While
            'end of printing format :extra----------------------------------


            dd = "0"

            F4 = False
            B1 = 0
            ' B1 is nonzero only when column 23 has more than 5 characters and column 12 holds a
            ' positive number. In that case only the label from column 1 is printed and every
            ' value cell is left empty.
            If Len(Trim(MsfgSub.get_TextMatrix(x, 23))) > 5 Then B1 = Val(Trim(MsfgSub.get_TextMatrix(x, 12)))
            str_row_desc = Trim(MsfgSub.get_TextMatrix(x, 11))
            str_row_no = Trim(MsfgSub.get_TextMatrix(x, 12))


            ' A row with an empty, "-" or "1" description and one of the listed column 12 codes is
            ' printed without checking its values. This keeps deliberate blank spacer rows. Every
            ' other row prints only if rowwithvalues returns True.
            If (str_row_desc = "" Or str_row_desc = "-" Or str_row_desc = "1") And (str_row_no = "6" Or str_row_no = "7" Or str_row_no = "6,7" Or str_row_no = "2,6,7" Or str_row_no = "2,6" Or str_row_no = "2,7" Or str_row_no = "-" Or str_row_no = "") Then
                F4 = True ' for getting the empty row by not
            Else
                F4 = rowwithvalues(MsfgSub, x)
            End If

            ' A hidden row is never printed, whatever the checks above decided.
            If InStr(1, UCase(MsfgSub.get_TextMatrix(x, 32)), "HIDE") > 0 Then
                F4 = False
            End If

            If F4 = True Then
                'Set all the row coumns===============================================
                str_row_desc = Trim(Mid(Trim(MsfgSub.get_TextMatrix(x, 10)), 1, 3))


                ' The first three characters of column 10 select the style string written to
                ' report column 12. aa is not reset per row, so a code not listed here keeps the
                ' previous printed row's style, or "" if no row has set one yet.
                Select Case str_row_desc
                    Case "H11", "H21", "H17", "H22", "H23"

                        aa = "B,,11,*"
                    Case "H12", "H19"
                        aa = "B,,10,"

                    Case "H13"
                        aa = ",,10,"

                    Case "H14", "H41", "H15", "H16"

                        aa = ",,9,"
                    Case "H18", "H20"
                        aa = "B,,11,*"
                End Select

                ' Rows are added only when at most 7 value columns exist. Rownum is increased here
                ' and is not decreased if the row is later removed.
                If error101 <= 7 Then ' if 5 column then only able to get value
                    Rownum = Rownum + 1
                    Msfg_reportmorcols.AddItem("")
                    rpt_morecol_grd_rw = rpt_morecol_grd_rw + 1
                    Msfg_reportmorcols.set_TextMatrix(rpt_morecol_grd_rw, 14, CStr(Rownum)) ' Report node

                    ' B1 holds a string, so this comparison converts it to a number.
                    If B1 > 0 Then
                        l = Trim(MsfgSub.get_TextMatrix(x, 1))
                        i = ""
                        s = ""
                        j = ""
                        w = ""
                        RcopyForm = ""
                        k = ""
                    Else

                        ' A comma in column 25 means a formula that yields a comma-separated list
                        ' of source column numbers. For example, "2,3,4,5,6" with error101 = 5
                        ' reads l, i, s, j and w from columns 2 to 6.
                        If InStr(1, MsfgSub.get_TextMatrix(x, 25), ",", CompareMethod.Binary) > 0 Then
                            ' When ay_First_part is at least 2023, "@L" in the formula is replaced
                            ' by "@", ignoring case, before evaluation.
                            If ay_First_part >= 2023 Then
                                strf4 = Trim(get_result_from_formula(MsfgSub, Replace(Trim(MsfgSub.get_TextMatrix(x, 25)), "@L", "@", , , CompareMethod.Text)))
                            Else
                                strf4 = Trim(get_result_from_formula(MsfgSub, Trim(MsfgSub.get_TextMatrix(x, 25))))
                            End If
                            ' Each Mid here asks for comma_pos-1 characters, more than the field
                            ' holds. Val still reads only the leading number, so a field such as
                            ' "3,4,..." gives 3.
                            comma_pos = InStr(1, strf4, ",")
                            A1 = Val(Trim(Mid(strf4, 1, comma_pos - 1)))
                            l = Trim(MsfgSub.get_TextMatrix(x, A1))
                            ss = comma_pos + 1
                            comma_pos = InStr(ss, strf4, ",")
                            A1 = Val(Trim(Mid(strf4, ss, comma_pos - 1)))
                            i = Trim(MsfgSub.get_TextMatrix(x, A1))
                            ss = comma_pos + 1
                            comma_pos = InStr(ss, strf4, ",")
                            A1 = Val(Trim(Mid(strf4, ss, comma_pos - 1)))
                            s = Trim(MsfgSub.get_TextMatrix(x, A1))
                            ss = comma_pos + 1

                            comma_pos = InStr(ss, strf4, ",")
                            A1 = Val(Trim(Mid(strf4, ss, comma_pos - 1)))
                            j = Trim(MsfgSub.get_TextMatrix(x, A1))
                            ss = comma_pos + 1
                            ' With 6 columns the fifth field fills w and the remainder fills
                            ' RcopyForm. With 7 columns the sixth and last fields also fill
                            ' RcopyForm and k.
                            If error101 > 5 Then ' recieving for 45A

                                comma_pos = InStr(ss, strf4, ",")
                                A1 = Val(Trim(Mid(strf4, ss, comma_pos - 1)))
                                w = Trim(MsfgSub.get_TextMatrix(x, A1))
                                ss = comma_pos + 1
                                If error101 > 6 Then ' recieving for 45A

                                    comma_pos = InStr(ss, strf4, ",")
                                    A1 = Val(Trim(Mid(strf4, ss, comma_pos - 1)))
                                    RcopyForm = Trim(MsfgSub.get_TextMatrix(x, A1))
                                    ss = comma_pos + 1

                                    comma_pos = InStr(ss, strf4, ",")
                                    A1 = Val(Trim(Mid(strf4, ss)))
                                    k = Trim(MsfgSub.get_TextMatrix(x, A1))


                                Else
                                    A1 = Val(Trim(Mid(strf4, ss)))
                                    RcopyForm = Trim(MsfgSub.get_TextMatrix(x, A1))
                                    k = ""
                                End If


                            Else
                                ' With 5 or fewer columns the fifth field is the last one, so
                                ' everything after the fourth comma goes to w.
                                A1 = Val(Trim(Mid(strf4, ss)))
                                w = Trim(MsfgSub.get_TextMatrix(x, A1))
                                RcopyForm = ""
                                k = ""
                            End If
                        Else
                            ' Without a column list the values come from printdata(1) onward.
                            ' printdata(6) and printdata(7) are read only when error101 reaches 6
                            ' and 7.
                            l = Trim(MsfgSub.get_TextMatrix(x, printdata(1)))
                            i = Trim(MsfgSub.get_TextMatrix(x, printdata(2)))
                            s = Trim(MsfgSub.get_TextMatrix(x, printdata(3)))
                            j = Trim(MsfgSub.get_TextMatrix(x, printdata(4)))
                            w = Trim(MsfgSub.get_TextMatrix(x, printdata(5)))
                            If error101 > 5 Then ' recieving for 45A
                                RcopyForm = Trim(MsfgSub.get_TextMatrix(x, printdata(6)))
                            Else
                                RcopyForm = ""
                            End If
                            If error101 > 6 Then ' recieving for 45B
                                k = Trim(MsfgSub.get_TextMatrix(x, printdata(7)))
                            Else
                                k = ""

                            End If
                        End If
                    End If

                    ' With a "+" in column 26 and no "X" in column 19, only the first adjacent
                    ' pair in the order i-s, s-j, j-w, w-RcopyForm, RcopyForm-k where both are
                    ' numeric is compared. If the absolute values match, the earlier cell is
                    ' blanked. For example, i = "1,200" and s = "-1200" leave i empty when
                    ' val_clear_coma yields 1200 for both.
                    If InStr(1, MsfgSub.get_TextMatrix(x, 26), "+") > 0 And InStr(1, MsfgSub.get_TextMatrix(x, 19), "X") = 0 Then
                        If IsNumeric(i) And IsNumeric(s) Then

                            If System.Math.Abs(val_clear_coma(i)) = System.Math.Abs(val_clear_coma(s)) Then i = ""
                        Else
                            If IsNumeric(s) And IsNumeric(j) Then
                                If System.Math.Abs(val_clear_coma(s)) = System.Math.Abs(val_clear_coma(j)) Then s = ""


                            Else
                                If IsNumeric(j) And IsNumeric(w) Then
                                    If System.Math.Abs(val_clear_coma(j)) = System.Math.Abs(val_clear_coma(w)) Then j = ""
                                Else
                                    If IsNumeric(w) And IsNumeric(RcopyForm) Then
                                        If System.Math.Abs(val_clear_coma(w)) = System.Math.Abs(val_clear_coma(RcopyForm)) Then w = ""
                                    Else
                                        If IsNumeric(RcopyForm) And IsNumeric(k) Then
                                            If System.Math.Abs(val_clear_coma(RcopyForm)) = System.Math.Abs(val_clear_coma(k)) Then RcopyForm = ""
                                        End If

                                    End If
                                End If
                            End If
                        End If
                    End If 'end of cross check
                    '=====================end of cross check=============================

                    ay_str = Trim(MsfgSub.get_TextMatrix(x, 28))
                    ' str_amt is reused to hold a position. Column 28 is cut at the first "ß" and
                    ' then at the first "%%" before it is used as a label formula.
                    str_amt = InStr(ay_str, "ß")
                    'setting open position if we have description value in the position
                    If str_amt > 0 Then ay_str = Mid$(ay_str, 1, CShort(str_amt) - 1)
                    str_amt = InStr(ay_str, "%%")
                    If (str_amt) > 0 Then ay_str = Mid$(ay_str, 1, CShort(str_amt) - 1)


                    ' A label formula overrides the label chosen above, and its result is cut to
                    ' 255 characters.
                    If ay_str <> "" And ay_str <> "-" Then
                        frow = x
                        l = Trim(get_result_from_formula(MsfgSub, ay_str))
                        If Len(l) > 255 Then l = Mid(l, 1, 255)
                    End If
                    a = False
                    ' This applies only when the first colon is also the last character. That
                    ' colon is always removed. If every value cell is empty as well, the row
                    ' counts as a bare heading and is dropped.
                    If InStr(1, l, ":") > 0 Then
                        If InStr(1, l, ":") = Len(l) Then
                            l = Trim(Mid(l, 1, InStr(1, l, ":") - 1))


                            If i = "" And s = "" And j = "" And w = "" And RcopyForm = "" And k = "" Then a = True


                        End If
                    End If
                    If a = False Then


                        Msfg_reportmorcols.set_TextMatrix(rpt_morecol_grd_rw, 0, l)
                        ' With fewer than 7 columns, report column 1 is left empty, values shift
                        ' to columns 2 to 6, and k is not written. With 7 columns, values fill
                        ' columns 1 to 6.
                        If error101 < 7 Then
                            Msfg_reportmorcols.set_TextMatrix(rpt_morecol_grd_rw, 1, "")
                            Msfg_reportmorcols.set_TextMatrix(rpt_morecol_grd_rw, 2, i)
                            Msfg_reportmorcols.set_TextMatrix(rpt_morecol_grd_rw, 3, s)
                            Msfg_reportmorcols.set_TextMatrix(rpt_morecol_grd_rw, 4, j)
                            Msfg_reportmorcols.set_TextMatrix(rpt_morecol_grd_rw, 5, w)
                            Msfg_reportmorcols.set_TextMatrix(rpt_morecol_grd_rw, 6, RcopyForm)

                        Else
                            Msfg_reportmorcols.set_TextMatrix(rpt_morecol_grd_rw, 1, i)
                            Msfg_reportmorcols.set_TextMatrix(rpt_morecol_grd_rw, 2, s)
                            Msfg_reportmorcols.set_TextMatrix(rpt_morecol_grd_rw, 3, j)
                            Msfg_reportmorcols.set_TextMatrix(rpt_morecol_grd_rw, 4, w)
                            Msfg_reportmorcols.set_TextMatrix(rpt_morecol_grd_rw, 5, RcopyForm)
                            Msfg_reportmorcols.set_TextMatrix(rpt_morecol_grd_rw, 6, k)
                        End If ' If error101 < 7 Then

                        'column hide or unhide sections 1,2,3,4,5,6,7------------------------------------
                        ay_str = MsfgSub.get_TextMatrix(x, 32)

                        ' The digits are searched anywhere in column 32, so a result such as "\12"
                        ' blanks the cells for both 1 and 2.
                        If InStr(1, ay_str, "1") > 0 Then
                            Msfg_reportmorcols.set_TextMatrix(rpt_morecol_grd_rw, 0, "")
                        End If

                        If InStr(1, ay_str, "2") > 0 Then
                            Msfg_reportmorcols.set_TextMatrix(rpt_morecol_grd_rw, 1, "")
                        End If
                        If InStr(1, ay_str, "3") > 0 Then
                            Msfg_reportmorcols.set_TextMatrix(rpt_morecol_grd_rw, 2, "")
                        End If
                        If InStr(1, ay_str, "4") > 0 Then
                            Msfg_reportmorcols.set_TextMatrix(rpt_morecol_grd_rw, 3, "")
                        End If
                        If InStr(1, ay_str, "5") > 0 Then
                            Msfg_reportmorcols.set_TextMatrix(rpt_morecol_grd_rw, 4, "")
                        End If
                        If error101 > 5 Then
                            ' The sixth and seventh cells are blanked by matching the source
                            ' column numbers in printdata, not the digits 6 and 7.
                            If InStr(1, ay_str, CStr(printdata(6))) > 0 Then
                                Msfg_reportmorcols.set_TextMatrix(rpt_morecol_grd_rw, 5, "")
                            End If
                        End If 'If error101 > 5 Then
                        If error101 > 6 Then
                            If InStr(1, ay_str, CStr(printdata(7))) > 0 Then
                                Msfg_reportmorcols.set_TextMatrix(rpt_morecol_grd_rw, 6, "")

                            End If
                        End If 'If error101 > 6 Then
                        'columns for formula if the value were hashed one-----------------------
                        ay_str = Trim(MsfgSub.get_TextMatrix(x, 26))
                        ' Column 11 gets "0," followed by an underline spec. That spec comes from
                        ' setunderline_for_report when column 9 has no "*", and from the column 26
                        ' formula otherwise. With no formula, column 11 is just "0".
                        If ay_str <> "-" And ay_str <> "" Then
                            If InStr(1, Trim(MsfgSub.get_TextMatrix(x, 9)), "*") = 0 Then
                                dd = "0," & setunderline_for_report(MsfgSub, x, "")

                            Else
                                If ay_First_part >= 2023 Then
                                    dd = "0," & Trim(get_result_from_formula(MsfgSub, Replace(ay_str, "@L", "@", , , CompareMethod.Text)))
                                Else
                                    dd = "0," & Trim(get_result_from_formula(MsfgSub, ay_str))
                                End If
                            End If
                        Else
                            dd = "0"
                        End If
                        Msfg_reportmorcols.set_TextMatrix(rpt_morecol_grd_rw, 11, dd)
                        Msfg_reportmorcols.set_TextMatrix(rpt_morecol_grd_rw, 30, Trim(MsfgSub.get_TextMatrix(x, 19)))

                        Msfg_reportmorcols.set_TextMatrix(rpt_morecol_grd_rw, 12, aa)

                        ' Column 27 is copied up to an optional "$%" marker.
                        If InStr(1, MsfgSub.get_TextMatrix(x, 27), "$%") > 0 Then
                            Msfg_reportmorcols.set_TextMatrix(rpt_morecol_grd_rw, 13, Trim(Mid(MsfgSub.get_TextMatrix(x, 27), 1, InStr(1, MsfgSub.get_TextMatrix(x, 27), "$%") - 1)))
                        Else
                            Msfg_reportmorcols.set_TextMatrix(rpt_morecol_grd_rw, 13, Trim(MsfgSub.get_TextMatrix(x, 27)))
                        End If

                        Msfg_reportmorcols.set_TextMatrix(rpt_morecol_grd_rw, 31, Trim(MsfgSub.get_TextMatrix(x, 10))) 'We used grd_col(2)

                        ' Every printed row repeats the column count, like the caption row.
                        Msfg_reportmorcols.set_TextMatrix(rpt_morecol_grd_rw, 15, CStr(CByte(error101)))

                    Else 'if a = false Then
                        ' The dropped heading row is removed, and the write index steps back so
                        ' the next printed row reuses its position.
                        Msfg_reportmorcols.RemoveItem(rpt_morecol_grd_rw)
                        rpt_morecol_grd_rw = rpt_morecol_grd_rw - 1
                    End If
                End If 'end displaying the rows

            End If
        Next

        Exit Sub
L8:
        ' Errors are logged with the sub's name appended, and the ByRef counters keep the values
        ' they had at the failure.
        msglog(Err.Description & "subwindowtodatabase_fbt", False, True)

    End Sub


End Module
