' Fills the computed-value columns of the MDIItax.MSFGforms layout grid for one form, row by row,
' by evaluating each row's formula against the source grid frmmain.msfg1 or the MSFGFRM1(1) window
' grid. First the grid is widened by a column count chosen from pronum and the sections checked on
' frmmain. Then each row's code in column 1 decides, through get_empchange_position, how many
' passes run and which source rows are searched. Results go either one column per pass or one
' column per matching window. Column 6 of each row receives 6 plus the number of value columns
' used, frmReport's bars show progress, and can_pro is polled between rows for cancellation; on
' completion the grid is copied into MSFGformsTemp.
Option Strict Off
Option Explicit On


Partial Module modFunction2
    ''' <summary>
    ''' Returns True only after the loop finishes; cancellation through can_pro and any runtime
    ''' error leave the default False. pronum 1, 2 or 3 selects a widening rule; any other value
    ''' adds only the two fixed columns.
    ''' </summary>
    Public Function grid_values_formatting_Form1(ByRef ProgressBar1 As ProgressBar, ByVal pronum As Byte, Optional ByVal flg_genpdf As Boolean = False, Optional ByVal advrecreate As Boolean = False) As Boolean
        On Error GoTo err1
        Dim rowcount As Integer
        Dim rowindx As Integer
        Dim pbarcnt As Integer
        Dim pbaradder As Integer
        Dim s As String
        Dim l As Integer
        Dim lno As Integer
        Dim Foldername As String
        Dim FormulaResult As String
        Dim has_code As Boolean
        Dim code_1 As String
        Dim st_ld As Integer
        Dim LsvItm As System.Windows.Forms.ListViewItem
        Dim TitleName As String
        Dim k As Integer
        Dim cnt As Integer
        Dim sr As Integer
        Dim cEl As Byte
        Dim sr_l As Integer
        Dim f As Boolean
        Dim src As String
        Dim lin As String

        Dim i As Integer
        Dim st As String
        Dim j As Integer
        Dim cntr As Integer
        Dim data_fill As String
        Dim lr As Integer
        Dim win_name As String
        Dim category As String
        Dim cat_name As String
        Dim found_win As Integer
        Dim cw As Integer
        Dim fafter As String
        Dim first_row As Integer
        Dim sub_val As String
        Dim code_txt As String
        Dim LRLB_str As String
        Dim LR_found As Integer
        Dim mErrors As String = ""
        ' Two columns are added for every pronum, before the section-dependent width below.
        MDIItax.MSFGforms.Cols = MDIItax.MSFGforms.Cols + 1
        MDIItax.MSFGforms.Cols = MDIItax.MSFGforms.Cols + 1

        If pronum = 1 Then
            MDIItax.MSFGforms.Cols = MDIItax.MSFGforms.Cols + max_employee_head()
        ElseIf pronum = 2 Then
            ' For pronum 2 the width counts let-out entries plus self-occupied entries (their
            ' count from year 2020 on, a single column before that), then rounds the total up.
            If frmmain.ChkArray(2).CheckState = CheckState.Checked Then
                cntr = cntLetoutcombo
            End If
            If ay_First_part >= 2020 Then
                If frmmain.ChkArray(1).CheckState = CheckState.Checked Then
                    cntr = cntr + cntSelfOccupiedcombo
                End If
            Else
                If frmmain.ChkArray(1).CheckState = CheckState.Checked Then
                    cntr = cntr + 1
                End If
            End If
            ' Rounds cntr up to a multiple of 4 with a minimum of 4: 0 becomes 4, 4 stays 4, and 5
            ' gives (Int(1.25) + 1) * 4 = 8. cntr keeps this value and is reused per row below.
            If cntr Mod 4 = 0 Then
                If cntr = 0 Then
                    cntr = 4
                End If
            Else
                cntr = (Int(cntr / 4) + 1) * 4
            End If
            cw = cntr
            ' cw becomes the largest of the rounded cntr and the short-term and long-term counts
            ' of the checked sections, e.g. cntr 8 with a short-term count of 11 widens the grid
            ' by 11.
            If frmmain.ChkArray(7).CheckState = CheckState.Checked Then
                If cntShorttermcombo > cw Then
                    cw = cntShorttermcombo
                End If
            End If
            If frmmain.ChkArray(6).CheckState = CheckState.Checked Then
                If cntLongtermcombo > cw Then
                    cw = cntLongtermcombo
                End If
            End If
            MDIItax.MSFGforms.Cols = MDIItax.MSFGforms.Cols + cw
        ElseIf pronum = 3 Then
            ' pronum 3 counts the same sections without rounding and also takes the salary count
            ' into the maximum.
            If frmmain.ChkArray(2).CheckState = CheckState.Checked Then
                cntr = cntLetoutcombo
            End If
            If ay_First_part >= 2020 Then
                If frmmain.ChkArray(1).CheckState = CheckState.Checked Then
                    cntr = cntr + cntSelfOccupiedcombo
                End If
            Else
                If frmmain.ChkArray(1).CheckState = CheckState.Checked Then
                    cntr = cntr + 1
                End If
            End If
            cw = cntr
            If frmmain.ChkArray(7).CheckState = CheckState.Checked Then
                If cntShorttermcombo > cw Then
                    cw = cntShorttermcombo
                End If
            End If
            If frmmain.ChkArray(6).CheckState = CheckState.Checked Then
                If cntLongtermcombo > cw Then
                    cw = cntLongtermcombo
                End If
            End If
            If frmmain.ChkArray(0).CheckState = CheckState.Checked Then
                If cntSalarycombo > cw Then
                    cw = cntSalarycombo
                End If
            End If
            MDIItax.MSFGforms.Cols = MDIItax.MSFGforms.Cols + cw
        End If
        ' The secondary bar covers a third of the rows; it restarts each time pbaradder reaches
        ' that third, and at that point the main ProgressBar1 advances one step.
        frmReport.pbar_frm1(1).Maximum = Int(MDIItax.MSFGforms.Rows / 3)
        frmReport.pbar_frm1(1).Value = 1
        pbaradder = 0
        For rowindx = 0 To MDIItax.MSFGforms.Rows - 1
            ' When importall is 8 the UI is not pumped and the cancel flag is not checked.
            If importall <> 8 Then
                System.Windows.Forms.Application.DoEvents()
                ' Cancellation removes one column, resets xml_err_view and clears can_pro before
                ' leaving with a False result; rows already processed keep their values.
                If can_pro = True Then
                    MDIItax.MSFGforms.Cols = MDIItax.MSFGforms.Cols - 1
                    xml_err_view = 0
                    can_pro = False
                    Exit Function
                End If
            End If
            ' Letters in the row code choose the path below: "D" for per-window output, "R" for
            ' category rows, and "RE" for a single result on the last pass.
            code_txt = UCase(Trim(MDIItax.MSFGforms.get_TextMatrix(rowindx, 1)))
            If pbaradder >= Int(MDIItax.MSFGforms.Rows / 3) Then
                pbaradder = 0
                frmReport.pbar_frm1(1).Maximum = Int(MDIItax.MSFGforms.Rows / 3)
                frmReport.pbar_frm1(1).Value = 1
                ProgressBar1.Value = ProgressBar1.Value + 1
                ' The label shows the main bar value times 4, e.g. value 10 shows "40%".
                frmReport.lblpercent.Text = ProgressBar1.Value * 4 & "%"
            End If

            ' Rows with an empty code are skipped but still counted for progress.
            If Trim(code_txt) <> "" Then
                category = Trim(MDIItax.MSFGforms.get_TextMatrix(rowindx, 2))
                frow = 0
                ' When code_1 contains commas it is split into first field, middle text and last
                ' field: "3,2.02#4.1,5" gives st_ld 3, LRLB_str "2.02#4.1" and sr_l 5.
                code_1 = ModProcessFormula.get_empchange_position(code_txt, True, "")
                st_ld = 0
                ' Assigning 0 leaves LRLB_str as "0" under Option Strict Off, so with no comma the
                ' "5.", "2.02" and "#" tests below all fail.
                LRLB_str = 0
                sr_l = 0
                f = False
                If InStr(1, code_1, ",") > 0 Then
                    st_ld = CShort(Mid(code_1, 1, InStr(1, code_1, ",") - 1))
                    LRLB_str = Mid(code_1, InStr(1, code_1, ",") + 1, InStrRev(code_1, ",") - InStr(1, code_1, ",") - 1)
                    sr_l = CShort(Mid(code_1, InStrRev(code_1, ",") + 1))
                    ' f marks a middle field containing "2.02", which under pronum 2 switches
                    ' column 6 to the cntr-based count.
                    If InStr(1, LRLB_str, "2.02") > 0 Then
                        f = True
                    End If
                End If
                ' A positive last field means one pass per source row searched in msfg1 (rowcount
                ' 1); otherwise a single pass runs with no source search.
                If sr_l > 0 Then
                    rowcount = 1
                Else
                    rowcount = 0
                    sr_l = 1
                End If
                ' Source searches start after row 20, and each pass continues after the row found
                ' in the previous pass.
                sr = 20
                fafter = ""
                ' For a middle field containing "5.", column 6 is set from the larger of 1 and the
                ' checked long-term and short-term counts, not from sr_l; cw is scratch here
                ' because the For loop below reassigns it.
                If InStr(1, LRLB_str, "5.") > 0 Then
                    cw = 1
                    If frmmain.ChkArray(6).CheckState = CheckState.Checked Then
                        If cntLongtermcombo > cw Then
                            cw = cntLongtermcombo
                        End If
                    End If
                    If frmmain.ChkArray(7).CheckState = CheckState.Checked Then
                        If cntShorttermcombo > cw Then
                            cw = cntShorttermcombo
                        End If
                    End If
                    MDIItax.MSFGforms.set_TextMatrix(rowindx, 6, 6 + cw)
                Else
                    ' With f set under pronum 2, rows without "RE" record all cntr columns, while
                    ' "RE" rows run cntr / 4 passes, e.g. cntr 8 gives sr_l 2 and column 6 gets 8.
                    If f And pronum = 2 Then
                        If InStr(1, UCase(Trim(code_txt)), "RE") = 0 Then
                            MDIItax.MSFGforms.set_TextMatrix(rowindx, 6, 6 + cntr)
                        Else
                            sr_l = cntr / 4
                            MDIItax.MSFGforms.set_TextMatrix(rowindx, 6, 6 + sr_l)
                        End If
                    Else
                        MDIItax.MSFGforms.set_TextMatrix(rowindx, 6, 6 + sr_l)
                    End If
                End If
                ' Each pass cw writes its result to column 6 + cw, so pass 1 fills column 7.
                For cw = 1 To sr_l
                    ' category is reread each pass because the "#" fallback below edits it.
                    category = Trim(MDIItax.MSFGforms.get_TextMatrix(rowindx, 2))
                    If rowcount = 1 Then
                        ' "a#b" holds two alternative search texts: b is tried only when a finds
                        ' no row after sr, and the formula's "@a" references are then rewritten to
                        ' "@b".
                        If InStr(1, LRLB_str, "#") > 0 Then
                            lin = Mid(LRLB_str, 1, InStr(1, LRLB_str, "#") - 1)
                            lno = modFunction.searchforsourcerow(frmmain.msfg1, lin, sr + 1)
                            If lno = 0 Then
                                lin = Mid(LRLB_str, InStr(1, LRLB_str, "#") + 1)
                                lno = modFunction.searchforsourcerow(frmmain.msfg1, lin, sr + 1)
                                lin = "@" & lin
                                category = Replace(category, "@" & Mid(LRLB_str, 1, InStr(1, LRLB_str, "#") - 1), lin)
                            End If
                            ' sr takes whichever search result was computed last, and it is also
                            ' the starting point for the next pass.
                            sr = lno
                        Else
                            lin = LRLB_str
                            sr = modFunction.searchforsourcerow(frmmain.msfg1, lin, sr + 1)
                        End If
                    End If
                    ' A "!!" placeholder is bound to the current source row by becoming "!!" & sr,
                    ' e.g. "!!37" when sr is 37.
                    If InStr(1, category, "!!") > 0 Then
                        code_1 = Trim(frmmain.msfg1.get_TextMatrix(sr, 19))
                        ' fafter is the two characters after the second backslash of msfg1 column
                        ' 19, e.g. "x\y\03z" gives "03"; a positive number there is passed on to
                        ' setdatafornextsource_form1.
                        fafter = Mid(code_1, InStr(InStr(1, code_1, "\") + 1, code_1, "\") + 1, 2)
                        lin = "!!" & sr
                        code_1 = category
                        If IsNumeric(fafter) Then

                            If CDbl(fafter) > 0 Then
                                code_1 = setdatafornextsource_form1(code_1, st_ld, fafter)
                            End If
                        Else
                            ' Without a numeric fafter, formulas referring to "@F" (any case) are
                            ' adjusted with "01" only when st_ld is positive and ay_First_part is
                            ' 2021 or later.
                            If st_ld > 0 Then
                                If ay_First_part >= 2021 And InStr(1, code_1, "@F", CompareMethod.Text) > 0 Then
                                    code_1 = setdatafornextsource_form1(code_1, st_ld, "01")
                                End If
                            End If
                        End If

                        code_1 = Replace(code_1, "!!", lin)
                    Else
                        ' Single-pass rows use the formula as written, apart from the same "@F"
                        ' adjustment through modFunction.setdatafornextsource.
                        If Not rowcount = 1 Then
                            code_1 = category
                            If st_ld > 0 Then
                                If ay_First_part >= 2021 And InStr(1, code_1, "@F", CompareMethod.Text) > 0 Then
                                    code_1 = modFunction.setdatafornextsource(code_1, st_ld, "01", 0, False)
                                End If
                            End If
                        Else
                            ' "RE" rows take the formula unchanged on every pass; only the last
                            ' pass evaluates it below.
                            If InStr(1, UCase(Trim(code_txt)), "RE") > 0 Then
                                code_1 = category
                            Else
                                code_1 = Trim(frmmain.msfg1.get_TextMatrix(sr, 19))
                                fafter = Mid(code_1, InStr(InStr(1, code_1, "\") + 1, code_1, "\") + 1, 2)
                                code_1 = category
                                If IsNumeric(fafter) Then
                                    If CDbl(fafter) > 0 Then
                                        code_1 = modFunction.setdatafornextsource(code_1, st_ld, fafter, 0, False)
                                    End If
                                Else
                                    If st_ld > 0 Then
                                        If ay_First_part >= 2021 And InStr(1, code_1, "@F", CompareMethod.Text) > 0 Then
                                            code_1 = modFunction.setdatafornextsource(code_1, st_ld, "01", 0, False)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                    ' Codes containing "D" write one column per occurrence of the row's window
                    ' name in MSFGFRM1(1), starting at column 7, instead of one column per pass.
                    If InStr(1, UCase(Trim(code_txt)), "D", CompareMethod.Text) > 0 Then
                        win_name = ""
                        found_win = 0
                        st = ""
                        k = 0
                        cnt = 0
                        cat_name = ""
                        i = 0
                        cnt = 0
                        ' first_row is the column-6 value set above; column 6 is rewritten as
                        ' first_row + cnt for each occurrence, so after n occurrences it holds
                        ' first_row + n - 1.
                        first_row = CShort(MDIItax.MSFGforms.get_TextMatrix(rowindx, 6))
                        win_name = get_windowname(Trim(MDIItax.MSFGforms.get_TextMatrix(rowindx, 2)))
                        ' Without "R", each occurrence k replaces "(window," in the formula with
                        ' "(!!k," and evaluates it against msfg1.
                        If InStr(1, UCase(Trim(code_txt)), "R", CompareMethod.Text) = 0 Then
                            If Not Trim(win_name) = "" Then
                                k = SearchWindowName(MDIItax.MSFGFRM1(1), win_name, found_win)
                                Do Until k = -1
                                    st = MDIItax.MSFGforms.get_TextMatrix(rowindx, 2)
                                    st = Replace(st, "(" & win_name & ",", "(!!" & k & ",")
                                    TitleName = ModProcessFormula.get_result_from_formula(frmmain.msfg1, st)
                                    TitleName = ModProcessFormula.get_format_value(rowindx, TitleName, code_txt, False, flg_genpdf, 0, 0, advrecreate)
                                    MDIItax.MSFGforms.set_TextMatrix(rowindx, 6, Val(first_row) + cnt)
                                    ' The grid grows on demand so that column 7 + cnt exists, e.g.
                                    ' the fourth occurrence (cnt 3) needs at least 11 columns.
                                    If MDIItax.MSFGforms.Cols < 7 + cnt + 1 Then
                                        MDIItax.MSFGforms.Cols = 7 + cnt + 1
                                    End If
                                    MDIItax.MSFGforms.set_TextMatrix(rowindx, 7 + cnt, TitleName)
                                    ' found_win counts the occurrences handled so the next search
                                    ' finds the following one; a result of -1 ends the loop.
                                    found_win = found_win + 1
                                    cnt = cnt + 1
                                    k = modFunction4.SearchWindowName(MDIItax.MSFGFRM1(1), win_name, found_win)
                                Loop
                            End If
                        Else
                            ' With "R", the row's category is located inside each window
                            ' occurrence and all its row values are gathered by
                            ' AllRowValueFromGivenCategory.
                            cat_name = modFunction4.Get_Category(category)
                            If Not Trim(win_name) = "" Then
                                k = SearchWindowName(MDIItax.MSFGFRM1(1), win_name, found_win)
                                Do Until k = -1
                                    TitleName = ""
                                    i = modFunction.searchforcategory(MDIItax.MSFGFRM1(1), cat_name, k, 0, "")
                                    TitleName = modFunction4.AllRowValueFromGivenCategory(MDIItax.MSFGFRM1(1), code_txt, rowindx, i, cat_name, category, win_name, flg_genpdf, advrecreate)
                                    MDIItax.MSFGforms.set_TextMatrix(rowindx, 6, Val(first_row) + cnt)
                                    If MDIItax.MSFGforms.Cols < 7 + cnt + 1 Then
                                        MDIItax.MSFGforms.Cols = 7 + cnt + 1
                                    End If
                                    MDIItax.MSFGforms.set_TextMatrix(rowindx, 7 + cnt, TitleName)
                                    found_win = found_win + 1
                                    cnt = cnt + 1
                                    k = modFunction4.SearchWindowName(MDIItax.MSFGFRM1(1), win_name, found_win)
                                Loop
                            End If
                        End If
                    Else
                        If InStr(1, UCase(Trim(code_txt)), "R") > 0 Then
                            If InStr(1, UCase(Trim(code_txt)), "RE") = 0 Then
                                ' A code containing "`LR`text`LR`" has the marked text cut out,
                                ' e.g. "R`LR`ABC`LR`" leaves "R" and sub_val "ABC"; the shortened
                                ' code is written back to column 1 and re-registered. Because
                                ' code_txt is overwritten, later passes of the same row no longer
                                ' see the marker.
                                If InStr(1, UCase(Trim(code_txt)), "`LR`", CompareMethod.Text) > 0 Then
                                    sub_val = Mid(UCase(Trim(code_txt)), InStr(1, UCase(Trim(code_txt)), "`LR`", CompareMethod.Text) + Len("`LR`"))
                                    sub_val = Mid(sub_val, 1, InStr(1, UCase(Trim(sub_val)), "`LR`", CompareMethod.Text) - 1)
                                    code_txt = Replace(UCase(Trim(code_txt)), "`LR`" & sub_val & "`LR`", "")
                                    MDIItax.MSFGforms.set_TextMatrix(rowindx, 1, code_txt)
                                    AddmsfgformsToDictnry(MDIItax.MSFGforms, code_txt, rowindx)
                                    FormulaResult = ModProcessFormula.getAllRowsOfCategory_LinkedLB(rowindx, code_txt, sub_val, 1, False, flg_genpdf, 0, 0, advrecreate, sr, "")
                                Else
                                    ' Rows whose formula contains "LB" first have their label
                                    ' column set by get_col_for_label for column 6 + cw.
                                    If InStr(UCase(Trim(MDIItax.MSFGforms.get_TextMatrix(rowindx, 2))), "LB") > 0 Then
                                        ModProcessFormula.get_col_for_label(MDIItax.MSFGforms, rowindx, 6 + cw, "")
                                    End If
                                    ' mErrors is passed in here and checked after the first pass.
                                    FormulaResult = ModProcessFormula.get_all_rows_of_category(rowindx, code_txt, sr, flg_genpdf, 0, 0, advrecreate, False, mErrors)
                                End If
                            Else
                                ' "RE" rows evaluate their formula only on the final pass; earlier
                                ' passes write an empty string to their column.
                                If cw = sr_l Then
                                    If InStr(UCase(Trim(MDIItax.MSFGforms.get_TextMatrix(rowindx, 2))), "LB") > 0 Then
                                        ModProcessFormula.get_col_for_label(MDIItax.MSFGforms, rowindx, 6 + cw, code_1)
                                    End If
                                    FormulaResult = ModProcessFormula.get_result_from_formula(frmmain.msfg1, Trim(code_1))
                                    FormulaResult = ModProcessFormula.get_format_value(rowindx, FormulaResult, code_txt, False, flg_genpdf, 0, 0, advrecreate)
                                Else
                                    FormulaResult = ""
                                End If
                            End If
                        Else
                            If InStr(UCase(Trim(MDIItax.MSFGforms.get_TextMatrix(rowindx, 2))), "LB") > 0 Then
                                ModProcessFormula.get_col_for_label(MDIItax.MSFGforms, rowindx, 6 + cw, code_1)
                            End If

                            ' Every "[SRCNUM()]" in the formula (any case) becomes the pass
                            ' number, e.g. pass 3 turns it into "3".
                            code_1 = Replace(code_1, "[SRCNUM()]", cw, 1, -1, CompareMethod.Text)
                            FormulaResult = ModProcessFormula.get_result_from_formula(frmmain.msfg1, Trim(code_1))
                            ' This path passes True as the fourth argument of get_format_value,
                            ' while the other paths pass False.
                            FormulaResult = ModProcessFormula.get_format_value(rowindx, FormulaResult, code_txt, True, flg_genpdf, 0, 0, advrecreate)
                        End If
                        MDIItax.MSFGforms.set_TextMatrix(rowindx, 6 + cw, FormulaResult)
                        ' On the first pass of a row, collected messages go to column 0 only when
                        ' GST_Software is 0 and ay_First_part is 2023 or later; mErrors is cleared
                        ' either way.
                        If cw = 1 Then
                            If Trim(mErrors) <> "" AndAlso GST_Software = 0 AndAlso ay_First_part >= 2023 Then
                                MDIItax.MSFGforms.set_TextMatrix(rowindx, 0, mErrors)
                            End If
                            mErrors = ""
                        End If
                    End If
                Next cw
            End If
            pbaradder = pbaradder + 1
            ' On every tenth row (rowindx 0, 10, 20, ...) the secondary bar advances, capped at
            ' its Maximum.
            If rowindx Mod 10 = 0 Then
                If frmReport.pbar_frm1(1).Value < frmReport.pbar_frm1(1).Maximum Then
                    frmReport.pbar_frm1(1).Value = frmReport.pbar_frm1(1).Value + 1
                End If
            End If
        Next rowindx
        grid_values_formatting_Form1 = True
        ' MSFGformsTemp is emptied and refilled from MSFGforms, and then its Tag is set to
        ' "FORM1".
        MDIItax.MSFGformsTemp.Rows = 0
        GridToGrid(MDIItax.MSFGforms, MDIItax.MSFGformsTemp, 1, False)
        MDIItax.MSFGformsTemp.Tag = "FORM1"
        Exit Function
' Any runtime error lands here: loaded_enterdet_grd is reset, the error text is logged with the
' function name, and the function returns False with the grid partly filled.
err1:
        loaded_enterdet_grd = 0
        modFunction.msglog(Err.Description & Space(10) & "grid_values_formatting_Form1", False, True)
    End Function
End Module
