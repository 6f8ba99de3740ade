' Copies the rows of a sub-window grid into one of two report grids. A wide layout is used when
' the column count exceeds four, and a five-column layout otherwise. For each sub-window row it
' evaluates the column 30 formulas into scratch column 32 and decides whether the row prints. It
' then fills the label, the values and the font, underline, flag, row-number and count cells in
' the target grid. Formulas go through get_result_from_formula with the module-level frow pointed
' at the current row, and frow is put back to its entry value on exit and on error. The ByRef
' counters Rownum, rpt_grd_rw and rpt_morecol_grd_rw are advanced as rows are added, and several
' steps also branch on the module-level ay_First_part compared with 2019, 2020 and 2023.
Imports VB = Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports AxwingridCAERPV1
Imports Microsoft.VisualBasic.Compatibility.VB6

Partial Module modFunction2
    ''' <summary>
    ''' Layout comes from column 31 of rows 0 and 1 and from column 7 of row 0 in MsfgSub. Rows 0 to
    ''' Rows-2 are walked, so the last grid row is never read. The sub-grid itself is also changed,
    ''' because columns 27 and 32 are rewritten for each row. A non-zero subwinCol replaces the
    ''' parsed column count, and msfg1_rwnum, when not -1, is passed to FillSchTypeSchRowNum for the
    ''' header row.
    ''' </summary>
    Public Sub subwindowtodatabase(ByVal MsfgSub As Axwingrid, ByRef frmcaption As String, ByRef Rownum As Integer, ByRef scheduleno As Integer, ByRef rpt_grd_rw As Integer, ByRef rpt_morecol_grd_rw As Integer, ByRef MSFG_report As Axwingrid, ByRef Msfg_reportmorcols As Axwingrid, ByRef strSubwindow As String, Optional ByRef subwinCol As Integer = 0, Optional ByRef msfg1_rwnum As Integer = -1)
        On Error GoTo ErrHandlers
        Dim hasCheckBoxCol As Boolean
        Dim Enbl As String
        Dim strLabel As String
        Dim itmp As Integer
        Dim arr() As String
        Dim i As Integer
        Dim str1 As Integer
        Dim str3 As String
        Dim str4 As Integer
        Dim rw As Integer
        Dim strText3 As String
        Dim str5 As String = ""
        Dim sqlstr As String
        Dim str7 As String
        Dim str8 As String
        Dim subshow As String
        Dim str As String
        Dim strTextInc As String
        Dim strText1 As String
        Dim strText2 As String
        Dim strText4 As String
        Dim strText5 As String
        Dim strText6 As String
        Dim strText8 As String
        Dim strtmp3 As String
        Dim strtmp4 As Integer
        Dim strtmp5 As Byte
        Dim strTextPrint As String
        Dim str6 As String
        Dim Selected_checklist_code_arr() As String
        Dim arr_s() As String
        Dim UBound_from_arr As Integer
        Dim UBound_from_arr_dest As Integer
        Dim k As Integer
        Dim intCharPos As Integer
        Dim intSlashPos As Integer
        Dim intComma As Integer
        Dim intFieldStart As Integer
        Dim intPrinted As Integer
        Dim intFirstCol As Integer
        Dim intVisibleCol As Integer
        Dim intColNo As Integer
        Dim Strsch_subtotal As String
        Dim strPrevGroup As String
        Dim arr_row() As Integer = Nothing

        Enbl = ""
        Strsch_subtotal = ""
        strPrevGroup = ""
        ' frow is shared module state that is pointed at the current row before each formula
        ' evaluation; its entry value is kept here so it can be put back at the end and in the
        ' error handler.
        Dim frowcopy As Integer = frow
        ' Set to True once the wide-grid header row is written; from then on the per-row code maps
        ' columns through the print flags in row 1, column 31.
        Dim remove_rows_in_main_grid As Boolean = False
        Dim subshow_col_cnt As Integer
        If subwinCol = 0 Then
            ' The column count is the number before the first backslash in row 0, column 31, so
            ' "8\..." gives 8. A cell without a backslash makes Mid get a length of -1, and the
            ' error handler ends the call.
            subshow_col_cnt = Val(Trim(Mid(Trim(MsfgSub.get_TextMatrix(0, 31)), 1, InStr(1, Trim(MsfgSub.get_TextMatrix(0, 31)), "\") - 1)))
            'get which columns should be printed before everything
            set_print_cols(arr_row, Trim(MsfgSub.get_TextMatrix(1, 31)), subshow_col_cnt)
            ' The upper bound of arr_row, as filled by set_print_cols, replaces the parsed count.
            subshow_col_cnt = UBound(arr_row)
            i = subshow_col_cnt
            ' A non-blank row 0, column 7 overrides only i. This means i, which picks the layout,
            ' and subshow_col_cnt, which sizes the rows, can differ.
            If Trim(MsfgSub.get_TextMatrix(0, 7)) <> "" Then
                i = Val(Trim(MsfgSub.get_TextMatrix(0, 7)))
            End If
        Else
            ' A caller-supplied column count skips both the parse and set_print_cols.
            subshow_col_cnt = subwinCol
            i = subshow_col_cnt
            If Trim(MsfgSub.get_TextMatrix(0, 7)) <> "" Then
                i = Val(Trim(MsfgSub.get_TextMatrix(0, 7)))
            End If
        End If

        ' Wide layout: one header row is added to Msfg_reportmorcols before the data rows, and
        ' Rownum counts it like a data row.
        If i > 4 Then
            Rownum = Rownum + 1
            Msfg_reportmorcols.AddItem("")
            rpt_morecol_grd_rw = rpt_morecol_grd_rw + 1
            ' Column 0 of the header reads "Schedule" and the number only when scheduleno is
            ' non-zero.
            If scheduleno <> 0 Then
                Msfg_reportmorcols.set_TextMatrix(rpt_morecol_grd_rw, 0, "Schedule " & scheduleno)

                ' -1 is the default and means no main-grid row was given.
                If msfg1_rwnum <> -1 Then
                    FillSchTypeSchRowNum("H", rpt_morecol_grd_rw, msfg1_rwnum, MSFG_report)
                End If
            End If
            remove_rows_in_main_grid = True
            ' In every wide-grid row, columns 11 to 15 carry settings rather than data. Column 11
            ' is the underline spec (here "S"), 12 the font spec, 13 the column 27 flag, 14
            ' Rownum, and 15 a number derived from the column count.
            Msfg_reportmorcols.set_TextMatrix(rpt_morecol_grd_rw, 11, "S")
            ' With more than eleven columns the header gets 30 in column 15 and "True" in column
            ' 13. Otherwise column 15 is the count clamped to 7..11: 5 gives 7, 9 gives 9 and 14
            ' gives 11.
            If i > 11 Then
                Msfg_reportmorcols.set_TextMatrix(rpt_morecol_grd_rw, 15, "30")
                Msfg_reportmorcols.set_TextMatrix(rpt_morecol_grd_rw, 13, "True")
            Else
                If subshow_col_cnt > 11 Then
                    Msfg_reportmorcols.set_TextMatrix(rpt_morecol_grd_rw, 15, 11)
                ElseIf subshow_col_cnt > 6 Then
                    Msfg_reportmorcols.set_TextMatrix(rpt_morecol_grd_rw, 15, subshow_col_cnt)
                Else
                    Msfg_reportmorcols.set_TextMatrix(rpt_morecol_grd_rw, 15, 7)
                End If
            End If


            Msfg_reportmorcols.set_TextMatrix(rpt_morecol_grd_rw, 12, "B,,9,")
            Msfg_reportmorcols.set_TextMatrix(rpt_morecol_grd_rw, 14, Rownum)
        End If
        For rw = 0 To MsfgSub.Rows - 2 Step 1
            str1 = 1
            itmp = 1

            ' Column 30 holds backslash-separated formulas. A leading backslash is added so that
            ' every segment, the first included, is found by searching for the next backslash.
            strText3 = "\" & Trim(MsfgSub.get_TextMatrix(rw, 30))
            ' Column 32 is scratch for this row. It collects formula results and the HIDE marker,
            ' and it is read again further down to blank cells.
            MsfgSub.set_TextMatrix(rw, 32, "")
            ' A column 27 of "TRUE" (any case, with or without a "$%" suffix) becomes "-" and
            ' keeps the suffix, so "True$%x" becomes "-$%x". Wide rows with i above 11 set it back
            ' to "True" later.
            If InStr(1, MsfgSub.get_TextMatrix(rw, 27), "$%") > 0 Then
                If UCase(Trim(Mid(MsfgSub.get_TextMatrix(rw, 27), 1, InStr(1, MsfgSub.get_TextMatrix(rw, 27), "$%") - 1))) = "TRUE" Then
                    MsfgSub.set_TextMatrix(rw, 27, "-" & Mid(MsfgSub.get_TextMatrix(rw, 27), InStr(1, MsfgSub.get_TextMatrix(rw, 27), "$%")))
                End If
            Else
                If UCase(Trim(MsfgSub.get_TextMatrix(rw, 27))) = "TRUE" Then
                    MsfgSub.set_TextMatrix(rw, 27, "-")
                End If
            End If

            str4 = Len(strText3)
            intSlashPos = 1
            ' The segments are walked by hand, and intCharPos is reassigned inside the loop so
            ' that each pass starts on the next backslash. For "\A\B" (length 4), the first pass
            ' reads A and moves the index so the next pass starts at 3. The second pass reads B
            ' and sets the index to 4, and Next ends the loop.
            For intCharPos = str1 To str4 Step 1
                intSlashPos = InStr(intSlashPos, strText3, "\")
                str8 = InStr(intSlashPos + 1, strText3, "\")
                ' When there is no further backslash, the segment runs to the end of the text.
                If str8 = 0 Then str8 = str4 + 1
                strText4 = Trim(Mid(strText3, intSlashPos + 1, str8 - (intSlashPos + 1)))
                str7 = ""
                If strText4 <> "" And strText4 <> "-" Then
                    frow = rw
                    str7 = get_result_from_formula(MsfgSub, strText4)

                    ' A result of "-" counts as empty, so it adds only a lone backslash to column
                    ' 32.
                    If Trim(str7) = "-" Then str7 = "" 'to say start-top space line
                    ' HIDE marks the row and stops reading segments. UNHIDE wipes everything
                    ' collected so far, including an earlier HIDE. Any other result is appended
                    ' after a backslash, so results 2 and 5 give "\2\5".
                    Select Case UCase(str7)
                        Case "HIDE"
                            MsfgSub.set_TextMatrix(rw, 32, "HIDE")
                            Exit For
                        Case "UNHIDE"
                            MsfgSub.set_TextMatrix(rw, 32, "")
                        Case Else
                            MsfgSub.set_TextMatrix(rw, 32, MsfgSub.get_TextMatrix(rw, 32) & "\" & str7)
                    End Select
                End If

                If str8 = 0 Then Exit For
                ' str8 holds the next backslash position. Stepping back one lets Next land the
                ' index on that backslash.
                str1 = str8 - 1
                intCharPos = str1
                intSlashPos = intCharPos + 1
                itmp = itmp + 1
            Next
            str3 = "0"
            ' str and, further down, str4 are reused as flags, holding Boolean values in String
            ' and Integer variables.
            str = False

            subshow = 0
            ' subshow is non-zero only when column 23 has more than five characters, and it then
            ' takes the numeric value of column 12. In the five-column layout a non-zero value
            ' prints the label alone.
            If Len(Trim(MsfgSub.get_TextMatrix(rw, 23))) > 5 Then subshow = Val(Trim(MsfgSub.get_TextMatrix(rw, 12)))

            str8 = Trim(MsfgSub.get_TextMatrix(rw, 11))
            strTextInc = Trim(MsfgSub.get_TextMatrix(rw, 12))

            ' A row prints unconditionally when its column 11 is blank, "-" or "1" and its column
            ' 12 is one of the listed codes. Any other row prints only if rowwithvalues returns
            ' True.
            If (str8 = "" Or str8 = "-" Or str8 = "1") And (strTextInc = "6" Or strTextInc = "7" Or strTextInc = "6,7" Or strTextInc = "2,6,7" Or strTextInc = "2,6" Or strTextInc = "2,7" Or strTextInc = "-" Or strTextInc = "") Then
                str = True
            Else
                str = rowwithvalues(MsfgSub, rw)
            End If


            ' A HIDE collected from column 30 overrides both tests.
            If InStr(1, UCase(MsfgSub.get_TextMatrix(rw, 32)), "HIDE") > 0 Then str = False

            If str = True Then
                hasCheckBoxCol = False
                ' Enbl is handed to ThisColHasControl. Afterwards it is matched as a
                ' comma-separated list of column numbers whose values print as Yes or No.
                If ThisColHasControl(Trim(MsfgSub.get_TextMatrix(rw, 10)), "C", 0, Enbl, True) Then
                    hasCheckBoxCol = True
                End If

                ' The first three characters of column 10 choose the font spec. str5 is not reset
                ' per row, so an unlisted code keeps the previous row's spec, and before any match
                ' the spec is empty.
                strtmp3 = Trim(Mid(Trim(MsfgSub.get_TextMatrix(rw, 10)), 1, 3))
                Select Case strtmp3
                    Case "H11", "H21", "H17", "H22", "H23"
                        str5 = "B,,11,"
                    Case "H12", "H19" 'note_sis_not
                        str5 = "B,,10,"
                    Case "H13" 'note_sis_not
                        str5 = ",,10,"
                    Case "H14", "H41", "H15", "H16"
                        str5 = ",,9,"
                    Case "H18", "H20"
                        str5 = "B,,11,"
                End Select

                If i > 4 Then 'summary window, variables from 1 to 5 therefore 5 cols
                    ' Each printed row becomes one wide-grid row, and Rownum advances with it.
                    Rownum = Rownum + 1
                    Msfg_reportmorcols.AddItem("")
                    rpt_morecol_grd_rw = rpt_morecol_grd_rw + 1

                    str4 = 0
                    Msfg_reportmorcols.set_TextMatrix(rpt_morecol_grd_rw, 0, Trim(MsfgSub.get_TextMatrix(rw, 1)))
                    ' For ay_First_part up to 2019, the column 28 label formula is applied here,
                    ' before the value columns. From 2020 on it is applied after them, further
                    ' down.
                    If Not (ay_First_part > 2019) Then
                        strText5 = Trim(MsfgSub.get_TextMatrix(rw, 28))
                        ' Anything from "ß" or "%%" onward is cut off before the formula is
                        ' evaluated.
                        str8 = InStr(strText5, "ß")
                        If str8 > 0 Then strText5 = Mid(strText5, 1, CShort(str8) - 1)
                        str8 = InStr(strText5, "%%")
                        If str8 > 0 Then strText5 = Mid(strText5, 1, CShort(str8) - 1)

                        If strText5 <> "" And strText5 <> "-" Then
                            frow = rw
                            Msfg_reportmorcols.set_TextMatrix(rpt_morecol_grd_rw, 0, Trim(get_result_from_formula(MsfgSub, strText5)))
                            ' Labels written to the report are capped at 255 characters, here and
                            ' in every later label step.
                            If Len(Msfg_reportmorcols.get_TextMatrix(rpt_morecol_grd_rw, 0)) > 255 Then Msfg_reportmorcols.set_TextMatrix(rpt_morecol_grd_rw, 0, Mid(Msfg_reportmorcols.get_TextMatrix(rpt_morecol_grd_rw, 0), 1, 255))
                        End If
                    End If
                    ' str4 is the next target column in the wide grid; column 0 already holds the
                    ' label.
                    str4 = str4 + 1
                    If remove_rows_in_main_grid = False Then
                        If hasCheckBoxCol = True Then
                            strtmp4 = 2
                            While strtmp4 <= 5
                                If InStr(1, "," & Enbl & ",", "," & strtmp4 & ",") > 0 Then
                                    Msfg_reportmorcols.set_TextMatrix(rpt_morecol_grd_rw, str4, IIf(GetOrPutStr(MsfgSub, "CHECKBOX," & strtmp4 & "," & rw, False, False) = "Y", "Yes", "No"))
                                Else
                                    Msfg_reportmorcols.set_TextMatrix(rpt_morecol_grd_rw, str4, Trim(MsfgSub.get_TextMatrix(rw, strtmp4)))
                                End If
                                str4 = str4 + 1
                                strtmp4 = strtmp4 + 1
                            End While
                        Else
                            For strtmp4 = 2 To 5
                                Msfg_reportmorcols.set_TextMatrix(rpt_morecol_grd_rw, str4, Trim(MsfgSub.get_TextMatrix(rw, strtmp4)))
                                str4 = str4 + 1
                            Next
                        End If

                    Else

                        ' Row 1, column 31 is a backslash list of print flags, and its first five
                        ' positions map to sub columns 1 to 5. Each non-zero flag except position
                        ' 1 (the label, already written) copies that sub column into the next
                        ' target. For example, flags 1\0\1\1\0 copy sub columns 3 and 4 into
                        ' targets 1 and 2.
                        strTextPrint = Trim(MsfgSub.get_TextMatrix(1, 31)) & "\"

                        strtmp4 = 1
                        While strtmp4 <= 5 And InStr(1, strTextPrint, "\") > 0
                            If CInt(Val(Mid(strTextPrint, 1, InStr(1, strTextPrint, "\") - 1))) <> 0 Then
                                If strtmp4 <> 1 Then
                                    Msfg_reportmorcols.set_TextMatrix(rpt_morecol_grd_rw, str4, Trim(MsfgSub.get_TextMatrix(rw, strtmp4)))
                                    str4 = str4 + 1
                                End If
                            End If
                            strTextPrint = Mid(strTextPrint, InStr(1, strTextPrint, "\") + 1)
                            strtmp4 = strtmp4 + 1
                        End While
                    End If

                    If remove_rows_in_main_grid = False Then
                        If subshow_col_cnt <= 11 Then 'progressive


                            If hasCheckBoxCol = True Then
                                For strtmp4 = 1 To subshow_col_cnt - 5
                                    If MsfgSub.get_ColWidth(35 + strtmp4) <> 0 Then
                                        If InStr(1, "," & Enbl & ",", "," & 35 + strtmp4 & ",") > 0 Then
                                            Msfg_reportmorcols.set_TextMatrix(rpt_morecol_grd_rw, str4, IIf(GetOrPutStr(MsfgSub, "CHECKBOX," & 35 + strtmp4 & "," & rw, False, False) = "Y", "Yes", "No"))
                                        Else
                                            Msfg_reportmorcols.set_TextMatrix(rpt_morecol_grd_rw, str4, Trim(MsfgSub.get_TextMatrix(rw, 35 + strtmp4)))
                                        End If
                                        If str4 = 10 Then
                                            str4 = KEY_NOTIFY
                                        Else
                                            str4 = str4 + 1
                                        End If
                                    End If
                                Next
                            Else
                                For strtmp4 = 1 To subshow_col_cnt - 5
                                    If MsfgSub.get_ColWidth(35 + strtmp4) <> 0 Then

                                        Msfg_reportmorcols.set_TextMatrix(rpt_morecol_grd_rw, str4, Trim(MsfgSub.get_TextMatrix(rw, 35 + strtmp4)))
                                        If str4 = 10 Then
                                            str4 = KEY_NOTIFY
                                        Else
                                            str4 = str4 + 1
                                        End If
                                    End If
                                Next
                            End If
                        Else


                            If hasCheckBoxCol = True Then
                                For strtmp4 = 1 To 6
                                    If MsfgSub.get_ColWidth(35 + strtmp4) <> 0 Then
                                        If InStr(1, "," & Enbl & ",", "," & 35 + strtmp4 & ",") > 0 Then
                                            Msfg_reportmorcols.set_TextMatrix(rpt_morecol_grd_rw, str4, IIf(GetOrPutStr(MsfgSub, "CHECKBOX," & 35 + strtmp4 & "," & rw, False, False) = "Y", "Yes", "No"))
                                        Else
                                            Msfg_reportmorcols.set_TextMatrix(rpt_morecol_grd_rw, str4, Trim(MsfgSub.get_TextMatrix(rw, 35 + strtmp4)))
                                        End If
                                        If str4 = 10 Then
                                            str4 = KEY_NOTIFY
                                        Else
                                            str4 = str4 + 1
                                        End If
                                    End If
                                Next
                            Else
                                For strtmp4 = 1 To 6
                                    If MsfgSub.get_ColWidth(35 + strtmp4) <> 0 Then

                                        Msfg_reportmorcols.set_TextMatrix(rpt_morecol_grd_rw, str4, Trim(MsfgSub.get_TextMatrix(rw, 35 + strtmp4)))

                                        If str4 = 10 Then
                                            str4 = KEY_NOTIFY
                                        Else
                                            str4 = str4 + 1
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    End If

                    If remove_rows_in_main_grid = True Then 'it is a total calculations
                        ' After the first five flags are skipped, the remaining positions map to
                        ' sub columns 36, 37 and so on, that is 35 plus the position.
                        strTextPrint = Trim(MsfgSub.get_TextMatrix(1, 31)) & "\"
                        For strtmp4 = 1 To 5
                            strTextPrint = Mid(strTextPrint, InStr(1, strTextPrint, "\") + 1)
                        Next
                        strtmp4 = 1
                        ' intPrinted starts at 1, so at most subshow_col_cnt minus the first free
                        ' column are copied. With a count of 8 and column 3 free, targets 3 to 7
                        ' are filled and the row holds 8 cells.
                        intPrinted = 1
                        intFirstCol = str4

                        While intPrinted <= (subshow_col_cnt - intFirstCol) And InStr(1, strTextPrint, "\") > 0
                            If CInt(Val(Mid(strTextPrint, 1, InStr(1, strTextPrint, "\") - 1))) <> 0 Then
                                Msfg_reportmorcols.set_TextMatrix(rpt_morecol_grd_rw, str4, Trim(MsfgSub.get_TextMatrix(rw, 35 + strtmp4)))
                                ' After target column 10 the next target becomes KEY_NOTIFY rather
                                ' than 11. The blanking and trimming steps below also jump past
                                ' columns 11 to 15.
                                If str4 = 10 Then
                                    str4 = KEY_NOTIFY
                                Else
                                    str4 = str4 + 1
                                End If
                                intPrinted = intPrinted + 1
                            End If
                            strTextPrint = Mid(strTextPrint, InStr(1, strTextPrint, "\") + 1)
                            strtmp4 = strtmp4 + 1
                        End While
                    End If

                    'This code is added only for case of nill amt cash/kind column widths
                    If i > 11 Then

                        If InStr(1, MsfgSub.get_TextMatrix(rw, 27), "$%") > 0 Then
                            MsfgSub.set_TextMatrix(rw, 27, "True" & Mid(MsfgSub.get_TextMatrix(rw, 27), InStr(1, MsfgSub.get_TextMatrix(rw, 27), "$%")))
                        Else
                            MsfgSub.set_TextMatrix(rw, 27, "True")
                        End If

                    End If
                    ' Column 25 is treated as a formula when it contains "[". From ay_First_part
                    ' 2023 on, "@L" is replaced by "@" (any case) before evaluation, and the same
                    ' replacement applies to the column 25 and 26 formulas below.
                    If InStr(1, Trim(MsfgSub.get_TextMatrix(rw, 25)), "[") > 0 Then
                        frow = rw
                        If Not (ay_First_part < 2023) Then
                            sqlstr = Trim(get_result_from_formula(MsfgSub, Replace(Trim(MsfgSub.get_TextMatrix(rw, 25)), "@L", "@", 1, -1, CompareMethod.Text)))
                        Else
                            sqlstr = Trim(get_result_from_formula(MsfgSub, Trim(MsfgSub.get_TextMatrix(rw, 25))))
                        End If
                    Else
                        sqlstr = Trim(MsfgSub.get_TextMatrix(rw, 25))
                    End If

                    ' A result of the form "sources#destinations" moves cells. With "1,2#4,5", the
                    ' values in columns 1 and 2 are saved and cleared, then written to columns 4
                    ' and 5. Every entry must be a column number, and the destination list may not
                    ' be longer than the source list, otherwise the error handler ends the call.
                    If InStr(1, sqlstr, "#") > 0 Then

                        arr = Split((Mid(sqlstr, 1, InStr(1, sqlstr, "#") - 1)), ",")
                        ' An empty side gives an upper bound of -1, so its loop does nothing; an
                        ' empty source side leaves arr_s empty.
                        If Mid(sqlstr, 1, InStr(1, sqlstr, "#") - 1) = "" Then
                            UBound_from_arr = -1
                        Else
                            UBound_from_arr = UBound(arr)
                        End If
                        Selected_checklist_code_arr = Split((Mid(sqlstr, InStr(1, sqlstr, "#") + 1)), ",")
                        If Mid(sqlstr, InStr(1, sqlstr, "#") + 1) = "" Then
                            UBound_from_arr_dest = -1
                        Else
                            UBound_from_arr_dest = UBound(Selected_checklist_code_arr)
                        End If

                        'lable shown
                        ReDim arr_s(UBound_from_arr)

                        For k = 0 To UBound(arr_s) Step 1
                            arr_s(k) = Msfg_reportmorcols.get_TextMatrix(rpt_morecol_grd_rw, CShort(arr(k)))
                            Msfg_reportmorcols.set_TextMatrix(rpt_morecol_grd_rw, CShort(arr(k)), "")
                        Next
                        For k = 0 To UBound_from_arr_dest Step 1
                            Msfg_reportmorcols.set_TextMatrix(rpt_morecol_grd_rw, CShort(Selected_checklist_code_arr(k)), arr_s(k))
                        Next
                    End If

                    ' Without "*" in column 9, the underline spec comes from
                    ' setunderline_for_report. Strsch_subtotal is cleared whenever the column 14
                    ' group key differs from the last row handled here. With "*", the spec is the
                    ' result of the column 26 formula.
                    If InStr(1, Trim(MsfgSub.get_TextMatrix(rw, 9)), "*") = 0 Then 'isols not
                        If strPrevGroup <> Trim(MsfgSub.get_TextMatrix(rw, 14)) Then Strsch_subtotal = ""
                        If Not (ay_First_part < 2023) Then
                            frow = rw
                        End If
                        str3 = setunderline_for_report(MsfgSub, rw, Strsch_subtotal)
                        strPrevGroup = Trim(MsfgSub.get_TextMatrix(rw, 14))
                    Else

                        frow = rw
                        If Not (ay_First_part < 2023) Then

                            str3 = Trim(get_result_from_formula(MsfgSub, Replace(Trim(MsfgSub.get_TextMatrix(rw, 26)), "@L", "@", 1, -1, CompareMethod.Text)))
                        Else
                            str3 = Trim(get_result_from_formula(MsfgSub, Trim(MsfgSub.get_TextMatrix(rw, 26))))
                        End If
                    End If

                    ' The last copied row always gets "Y" appended to its underline spec unless
                    ' the spec already contains one.
                    If rw = MsfgSub.Rows - 2 And InStr(1, str3, "Y") = 0 Then str3 = str3 & "Y"
                    Msfg_reportmorcols.set_TextMatrix(rpt_morecol_grd_rw, 11, str3)
                    Msfg_reportmorcols.set_TextMatrix(rpt_morecol_grd_rw, 12, str5)
                    If InStr(1, MsfgSub.get_TextMatrix(rw, 27), "$%") > 0 Then
                        str8 = Trim(Mid(MsfgSub.get_TextMatrix(rw, 27), 1, InStr(1, MsfgSub.get_TextMatrix(rw, 27), "$%") - 1))
                    Else
                        str8 = Trim(MsfgSub.get_TextMatrix(rw, 27))
                    End If
                    Msfg_reportmorcols.set_TextMatrix(rpt_morecol_grd_rw, 13, str8) 'wf_dec_col

                    Msfg_reportmorcols.set_TextMatrix(rpt_morecol_grd_rw, 14, Rownum)
                    ' Column 15 gets the count of filled cells when the column count exceeds ten
                    ' and the flag is True. Otherwise it gets the column count clamped to 7..11,
                    ' as in the header.
                    If subshow_col_cnt > 10 And str8 = "True" Then
                        Msfg_reportmorcols.set_TextMatrix(rpt_morecol_grd_rw, 15, str4)
                    Else
                        If subshow_col_cnt > 11 Then
                            Msfg_reportmorcols.set_TextMatrix(rpt_morecol_grd_rw, 15, 11)
                        ElseIf subshow_col_cnt > 6 Then
                            Msfg_reportmorcols.set_TextMatrix(rpt_morecol_grd_rw, 15, subshow_col_cnt)
                        Else
                            Msfg_reportmorcols.set_TextMatrix(rpt_morecol_grd_rw, 15, 7)
                        End If
                    End If

                    ' Column 32 now holds results such as "\4\7", and each number names a sub
                    ' column position whose copied cell must be blanked. The flag list is walked
                    ' again to find where that position landed. intColNo counts positions 1 to 5
                    ' and then 36, 37 and so on. intVisibleCol counts non-zero flags and jumps
                    ' from 12 to 17, matching the skip past the settings columns.
                    strText4 = Trim(MsfgSub.get_TextMatrix(rw, 32))
                    If Not (strText4 = "" Or strText4 = "-") Then
                        itmp = InStr(1, strText4, "\")
                        Do While itmp <> 0 And itmp < Len(strText4)
                            ' Val reads digits only up to the next backslash, so "\4\7" yields 4
                            ' and then 7.
                            Dim strrowno As Integer = Val(Mid(strText4, itmp + 1))
                            itmp = InStr(itmp + 1, strText4, "\")
                            str6 = MsfgSub.get_TextMatrix(1, 31) & "\"
                            intColNo = 0
                            intVisibleCol = 0
                            Do While InStr(1, str6, "\") > 0
                                If Val(Mid(str6, 1, InStr(1, str6, "\") - 1)) <> 0 Then
                                    intVisibleCol = intVisibleCol + 1
                                    If intVisibleCol = 12 Then
                                        intVisibleCol = 17
                                    End If
                                End If
                                intColNo = intColNo + 1
                                If intColNo = 6 Then
                                    intColNo = 36
                                End If
                                ' Example: flags 1\1\0\1 and number 4 reach a visible count of 3
                                ' at position 4, so target column 2 is cleared. A matching
                                ' position whose flag is 0 was never copied, and nothing is
                                ' cleared for it.
                                If intColNo = strrowno Then
                                    If Val(Mid(str6, 1, InStr(1, str6, "\") - 1)) <> 0 Then
                                        Msfg_reportmorcols.set_TextMatrix(rpt_morecol_grd_rw, intVisibleCol - 1, "")
                                    End If
                                    Exit Do
                                End If
                                str6 = Mid(str6, InStr(1, str6, "\") + 1)
                            Loop
                        Loop
                        If remove_rows_in_main_grid = False And UCase(Trim(MsfgSub.get_TextMatrix(0, 1))) <> "DEPRECIATION AS PER INCOME TAX ACT" Then
                            If InStr(1, MsfgSub.get_TextMatrix(rw, 27), "$%") > 0 Then 'selected is true
                                If Trim(Mid(MsfgSub.get_TextMatrix(rw, 27), 1, InStr(1, MsfgSub.get_TextMatrix(rw, 27), "$%") - 1)) <> "True" Then Msfg_reportmorcols.set_TextMatrix(rpt_morecol_grd_rw, 15, 11)
                            Else
                                If MsfgSub.get_TextMatrix(rw, 27) <> "True" Then Msfg_reportmorcols.set_TextMatrix(rpt_morecol_grd_rw, 15, 11)
                            End If

                        End If
                    End If
                    ' A "±D±" marker in column 20 passes each cell, from column 0 up to the last
                    ' target, through RemoveSpecifiedRightMostChar with "*^". The walk steps from
                    ' column 10 straight to 16.
                    If InStr(1, MsfgSub.get_TextMatrix(rw, 20), "±D±") > 0 Then
                        strtmp4 = 0
                        While strtmp4 <= str4
                            Msfg_reportmorcols.set_TextMatrix(rpt_morecol_grd_rw, strtmp4, RemoveSpecifiedRightMostChar(Msfg_reportmorcols.get_TextMatrix(rpt_morecol_grd_rw, strtmp4), "*^"))
                            If strtmp4 = 10 Then
                                strtmp4 = 15
                            End If
                            strtmp4 = 1 + strtmp4
                        End While
                    End If


                    ' From 2020 on the label formula runs after the columns are filled, so its
                    ' results can overwrite copied cells.
                    If Not (ay_First_part < 2020) Then
                        strText5 = Trim(MsfgSub.get_TextMatrix(rw, 28))
                        str8 = InStr(strText5, "ß")
                        If Val(str8) > 0 Then strText5 = Mid(strText5, 1, CShort(str8) - 1)
                        str8 = InStr(strText5, "%%")
                        If Val(str8) > 0 Then strText5 = Mid(strText5, 1, CShort(str8) - 1)
                        If strText5 <> "" And strText5 <> "-" Then
                            frow = rw

                            ' Text containing backslashes holds several formulas. The first goes
                            ' to column 0, and each following "n%formula" goes to column n-1, so
                            ' "F\3%G" puts F in column 0 and G in column 2. A part without "%"
                            ' makes Mid get a length of -1, and the error handler ends the call.
                            If (ay_First_part >= 2019) And (InStr(1, strText5, "\") > 0) Then 'only if multyear
                                'logic is same as in constructtab function

                                arr = Split(strText5, "\")
                                If strText5 = "" Then
                                    UBound_from_arr = -1
                                Else
                                    UBound_from_arr = UBound(arr)
                                End If
                                For j As Integer = LBound(arr) To UBound_from_arr Step 1

                                    If j = 0 Then

                                        strText5 = arr(j)
                                        strtmp5 = 0
                                    Else

                                        strtmp5 = Mid(arr(j), 1, InStr(1, arr(j), "%") - 1) - 1
                                        strText5 = Mid(arr(j), InStr(1, arr(j), "%") + 1)
                                    End If

                                    Msfg_reportmorcols.set_TextMatrix(rpt_morecol_grd_rw, strtmp5, Trim(get_result_from_formula(MsfgSub, strText5)))
                                    If Len(Msfg_reportmorcols.get_TextMatrix(rpt_morecol_grd_rw, strtmp5)) > 255 Then Msfg_reportmorcols.set_TextMatrix(rpt_morecol_grd_rw, strtmp5, Mid(Msfg_reportmorcols.get_TextMatrix(rpt_morecol_grd_rw, strtmp5), 1, 255))
                                Next
                            Else
                                Msfg_reportmorcols.set_TextMatrix(rpt_morecol_grd_rw, 0, Trim(get_result_from_formula(MsfgSub, strText5)))
                                If Len(Msfg_reportmorcols.get_TextMatrix(rpt_morecol_grd_rw, 0)) > 255 Then Msfg_reportmorcols.set_TextMatrix(rpt_morecol_grd_rw, 0, Mid(Msfg_reportmorcols.get_TextMatrix(rpt_morecol_grd_rw, 0), 1, 255))
                            End If
                        End If
                    End If

                Else
                    ' Five-column layout: each printed row is added to MSFG_report with Rownum in
                    ' column 10. It is removed again below if it turns out to be an empty heading.
                    Rownum = Rownum + 1
                    MSFG_report.AddItem("")
                    rpt_grd_rw = rpt_grd_rw + 1
                    MSFG_report.set_TextMatrix(rpt_grd_rw, 10, Rownum)
                    str6 = ""
                    If subshow > 0 Then
                        strLabel = Trim(MsfgSub.get_TextMatrix(rw, 1))
                        strText2 = ""
                        strText8 = ""
                        strText6 = ""
                        strText1 = ""
                    Else
                        ' When column 25 contains a comma, its evaluated result lists the five sub
                        ' columns to read. For example, "1,3,2,4,5" takes the label from column 1
                        ' and the first value from column 3. Otherwise columns 1 to 5 are read in
                        ' order. The evaluated text needs at least four commas, or the error
                        ' handler ends the call.
                        If InStr(1, MsfgSub.get_TextMatrix(rw, 25), ",") > 0 Then
                            frow = rw
                            If Not (ay_First_part < 2023) Then

                                str6 = Trim(get_result_from_formula(MsfgSub, Replace(Trim(MsfgSub.get_TextMatrix(rw, 25)), "@L", "@", 1, -1, CompareMethod.Text)))
                            Else
                                str6 = Trim(get_result_from_formula(MsfgSub, Trim(MsfgSub.get_TextMatrix(rw, 25))))
                            End If


                            intComma = InStr(1, str6, ",")
                            ' Val stops at the comma, so each field yields just the digits before
                            ' it.
                            str4 = Val(Trim(Mid(str6, 1, intComma - 1)))
                            strLabel = Trim(MsfgSub.get_TextMatrix(rw, str4))
                            intFieldStart = intComma + 1

                            intComma = InStr(intFieldStart, str6, ",")
                            str4 = Val(Trim(Mid(str6, intFieldStart, intComma - 1)))
                            strText2 = Trim(MsfgSub.get_TextMatrix(rw, str4))
                            intFieldStart = intComma + 1

                            intComma = InStr(intFieldStart, str6, ",")
                            str4 = Val(Trim(Mid(str6, intFieldStart, intComma - 1)))
                            strText8 = Trim(MsfgSub.get_TextMatrix(rw, str4))
                            intFieldStart = intComma + 1

                            intComma = InStr(intFieldStart, str6, ",")
                            str4 = Val(Trim(Mid(str6, intFieldStart, intComma - 1)))
                            strText6 = Trim(MsfgSub.get_TextMatrix(rw, str4))
                            intFieldStart = intComma + 1

                            intComma = InStr(intFieldStart, str6, ",")
                            str4 = Val(Trim(Mid(str6, intFieldStart)))
                            strText1 = Trim(MsfgSub.get_TextMatrix(rw, str4))

                        Else
                            strLabel = Trim(MsfgSub.get_TextMatrix(rw, 1))
                            strText2 = Trim(MsfgSub.get_TextMatrix(rw, 2))
                            strText8 = Trim(MsfgSub.get_TextMatrix(rw, 3))
                            strText6 = Trim(MsfgSub.get_TextMatrix(rw, 4))
                            strText1 = Trim(MsfgSub.get_TextMatrix(rw, 5))
                        End If

                    End If

                    'Here we will remove one of debit or credit value if both have same value
                    If InStr(1, MsfgSub.get_TextMatrix(rw, 26), "+") > 0 And InStr(1, MsfgSub.get_TextMatrix(rw, 19), "X") = 0 Then
                        ' Only the first adjacent pair in which both values are numeric is
                        ' compared, by absolute value after val_clear_coma; 500 and -500 clear the
                        ' earlier value. A numeric pair that differs stops the later pairs from
                        ' being checked.
                        If IsNumeric(strText2) And IsNumeric(strText8) Then
                            If Math.Abs(val_clear_coma(strText2)) = Math.Abs(val_clear_coma(strText8)) Then
                                'remove value from current cr
                                strText2 = ""
                            End If
                        ElseIf IsNumeric(strText8) And IsNumeric(strText6) Then
                            If Math.Abs(val_clear_coma(strText8)) = Math.Abs(val_clear_coma(strText6)) Then

                                'remove value from cah
                                strText8 = ""
                            End If
                        ElseIf IsNumeric(strText6) And IsNumeric(strText1) Then
                            If Math.Abs(val_clear_coma(strText6)) = Math.Abs(val_clear_coma(strText1)) Then
                                'remove value from kind
                                strText6 = ""

                            End If
                        End If
                    End If

                    If hasCheckBoxCol = True Then
                        ' Without a column list, the default 1,2,3,4,5 is used. Each of the five
                        ' values whose column appears in Enbl is replaced by Yes or No, taken from
                        ' the CHECKBOX entry for that column and row. The list needs five entries,
                        ' or indexing fails into the error handler.
                        If InStr(1, str6, ",") = 0 Then str6 = "1,2,3,4,5"
                        arr = Split(str6, ",")
                        If str6 = "" Then
                            UBound_from_arr = -1
                        Else
                            UBound_from_arr = UBound(arr)
                        End If
                        If InStr(1, "," & Enbl & ",", "," & arr(0) & ",") > 0 Then strLabel = IIf(GetOrPutStr(MsfgSub, "CHECKBOX," & arr(0) & "," & rw, False, False) = "Y", "Yes", "No")
                        If InStr(1, "," & Enbl & ",", "," & arr(1) & ",") > 0 Then strText2 = IIf(GetOrPutStr(MsfgSub, "CHECKBOX," & arr(1) & "," & rw, False, False) = "Y", "Yes", "No")
                        If InStr(1, "," & Enbl & ",", "," & arr(2) & ",") > 0 Then strText8 = IIf(GetOrPutStr(MsfgSub, "CHECKBOX," & arr(2) & "," & rw, False, False) = "Y", "Yes", "No")
                        If InStr(1, "," & Enbl & ",", "," & arr(3) & ",") > 0 Then strText6 = IIf(GetOrPutStr(MsfgSub, "CHECKBOX," & arr(3) & "," & rw, False, False) = "Y", "Yes", "No")
                        If InStr(1, "," & Enbl & ",", "," & arr(4) & ",") > 0 Then strText1 = IIf(GetOrPutStr(MsfgSub, "CHECKBOX," & arr(4) & "," & rw, False, False) = "Y", "Yes", "No")
                    End If
                    strText5 = Trim(MsfgSub.get_TextMatrix(rw, 28))
                    str8 = InStr(strText5, "ß")
                    If str8 > 0 Then strText5 = Mid(strText5, 1, CShort(str8) - 1)
                    str8 = InStr(strText5, "%%")
                    If str8 > 0 Then strText5 = Mid(strText5, 1, CShort(str8) - 1)
                    ' This uses the same multi-formula form as the wide layout, except that n
                    ' selects a variable: 1 is the label and 2 to 5 are the four values. Other
                    ' numbers are ignored. Without a backslash, or below 2019, the whole text
                    ' becomes the label.
                    If strText5 <> "" And strText5 <> "-" Then
                        If ay_First_part >= 2019 And InStr(1, strText5, "\") > 0 Then
                            arr = Split(strText5, "\")
                            If strText5 = "" Then
                                UBound_from_arr = -1
                            Else
                                UBound_from_arr = UBound(arr)
                            End If
                            For j As Integer = LBound(arr) To UBound_from_arr Step 1

                                If j = 0 Then
                                    strText5 = arr(j)
                                    strtmp5 = 1
                                Else
                                    strtmp5 = Mid(arr(j), 1, InStr(1, arr(j), "%") - 1)
                                    strText5 = Mid(arr(j), InStr(1, arr(j), "%") + 1)
                                End If

                                frow = rw
                                If strtmp5 = 1 Then
                                    strLabel = Trim(get_result_from_formula(MsfgSub, strText5))
                                    If Len(strLabel) > 255 Then strLabel = Mid(strLabel, 1, 255)
                                ElseIf strtmp5 = 2 Then
                                    strText2 = Trim(get_result_from_formula(MsfgSub, strText5))
                                    If Len(strText2) > 255 Then strText2 = Mid(strText2, 1, 255)

                                ElseIf strtmp5 = 3 Then
                                    strText8 = Trim(get_result_from_formula(MsfgSub, strText5))
                                    If Len(strText8) > 255 Then strText8 = Mid(strText8, 1, 255)
                                ElseIf strtmp5 = 4 Then
                                    strText6 = Trim(get_result_from_formula(MsfgSub, strText5))
                                    If Len(strText6) > 255 Then strText6 = Mid(strText6, 1, 255)
                                ElseIf strtmp5 = 5 Then
                                    strText1 = Trim(get_result_from_formula(MsfgSub, strText5))
                                    If Len(strText1) > 255 Then strText1 = Mid(strText1, 1, 255)
                                End If
                            Next
                        Else
                            frow = rw
                            strLabel = Trim(get_result_from_formula(MsfgSub, strText5))

                            If Len(strLabel) > 255 Then strLabel = Mid(strLabel, 1, 255)
                        End If
                    End If

                    str4 = False
                    ' A label whose first colon is its last character loses the colon, and if all
                    ' four values are empty, the row is dropped. So "Notes:" with no values is
                    ' removed, while "A:B:" keeps its colons because its first colon is not last.
                    If InStr(1, strLabel, ":") > 0 Then
                        If InStr(1, strLabel, ":") = Len(strLabel) Then
                            strLabel = (Trim(Mid(strLabel, 1, InStr(1, strLabel, ":") - 1)))
                            If strText2 = "" And strText8 = "" And strText6 = "" And strText1 = "" Then
                                str4 = True
                            End If
                        End If
                    End If
                    If str4 = False Then
                        If InStr(1, MsfgSub.get_TextMatrix(rw, 20), "±D±") > 0 Then
                            'remove specified right most special chareacter at MSFG sub(to use to find total rows in main grid)
                            strLabel = RemoveSpecifiedRightMostChar(strLabel, "*^")
                            strText2 = RemoveSpecifiedRightMostChar(strText2, "*^")
                            strText8 = RemoveSpecifiedRightMostChar(strText8, "*^")
                            strText6 = RemoveSpecifiedRightMostChar(strText6, "*^")
                            strText1 = RemoveSpecifiedRightMostChar(strText1, "*^")
                        End If
                        MSFG_report.set_TextMatrix(rpt_grd_rw, 0, strLabel)
                        MSFG_report.set_TextMatrix(rpt_grd_rw, 1, strText2)
                        MSFG_report.set_TextMatrix(rpt_grd_rw, 2, strText8)
                        MSFG_report.set_TextMatrix(rpt_grd_rw, 3, strText6)
                        MSFG_report.set_TextMatrix(rpt_grd_rw, 4, strText1)
                        str8 = MsfgSub.get_TextMatrix(rw, 32)
                        ' Any digit 1 to 5 found anywhere in column 32 blanks the matching report
                        ' column 0 to 4, so "\2\5" clears columns 1 and 4.
                        If InStr(1, str8, "1") > 0 Then
                            MSFG_report.set_TextMatrix(rpt_grd_rw, 0, "") 'nothing because of total
                        End If
                        If InStr(1, str8, "2") > 0 Then
                            MSFG_report.set_TextMatrix(rpt_grd_rw, 1, "")
                        End If
                        If InStr(1, str8, "3") > 0 Then
                            MSFG_report.set_TextMatrix(rpt_grd_rw, 2, "")
                        End If
                        If InStr(1, str8, "4") > 0 Then
                            MSFG_report.set_TextMatrix(rpt_grd_rw, 3, "")
                        End If
                        If InStr(1, str8, "5") > 0 Then
                            MSFG_report.set_TextMatrix(rpt_grd_rw, 4, "")
                        End If
                        str8 = Trim(MsfgSub.get_TextMatrix(rw, 26))

                        ' The underline spec is prefixed with "0,", and a blank or "-" column 26
                        ' gives plain "0".
                        If str8 <> "-" And str8 <> "" Then
                            If InStr(1, Trim(MsfgSub.get_TextMatrix(rw, 9)), "*") = 0 Then 'isols not
                                If strPrevGroup <> Trim(MsfgSub.get_TextMatrix(rw, 14)) Then Strsch_subtotal = ""
                                If Not (ay_First_part < 2023) Then
                                    frow = rw
                                End If
                                str3 = "0," & setunderline_for_report(MsfgSub, rw, Strsch_subtotal)
                                strPrevGroup = Trim(MsfgSub.get_TextMatrix(rw, 14))
                            Else

                                frow = rw
                                If Not (ay_First_part < 2023) Then

                                    str3 = "0," & Trim(get_result_from_formula(MsfgSub, Replace(str8, "@L", "@", 1, -1, CompareMethod.Text)))
                                Else
                                    str3 = "0," & Trim(get_result_from_formula(MsfgSub, str8))
                                End If

                            End If
                        Else
                            str3 = "0"
                        End If

                        'wf_underline_col
                        MSFG_report.set_TextMatrix(rpt_grd_rw, 6, str3)
                        ' The remaining report columns are filled as follows: 5 from sub column
                        ' 19, 11 from the first character of column 8, 7 with the font spec, 8
                        ' with the column 27 flag minus its "$%" suffix, and 9 with the column 10
                        ' code.
                        MSFG_report.set_TextMatrix(rpt_grd_rw, 5, Trim(MsfgSub.get_TextMatrix(rw, 19)))
                        MSFG_report.set_TextMatrix(rpt_grd_rw, 11, Trim(Mid(Trim(MsfgSub.get_TextMatrix(rw, 8)), 1, 1)))
                        MSFG_report.set_TextMatrix(rpt_grd_rw, 7, str5)
                        If InStr(1, MsfgSub.get_TextMatrix(rw, 27), "$%") > 0 Then
                            MSFG_report.set_TextMatrix(rpt_grd_rw, 8, Trim(Mid(MsfgSub.get_TextMatrix(rw, 27), 1, InStr(1, MsfgSub.get_TextMatrix(rw, 27), "$%") - 1)))
                        Else
                            MSFG_report.set_TextMatrix(rpt_grd_rw, 8, Trim(MsfgSub.get_TextMatrix(rw, 27)))
                        End If
                        MSFG_report.set_TextMatrix(rpt_grd_rw, 9, Trim(MsfgSub.get_TextMatrix(rw, 10)))
                        ' The code renames run in order and ignore case, so H20 becomes H18 and
                        ' then H13, and H17 becomes H11.
                        If InStr(1, MSFG_report.get_TextMatrix(rpt_grd_rw, 9), "H20", 1) > 0 Then
                            MSFG_report.set_TextMatrix(rpt_grd_rw, 9, Replace(MSFG_report.get_TextMatrix(rpt_grd_rw, 9), "H20", "H18", 1, -1, 1))
                        End If
                        'aditional
                        If InStr(1, MSFG_report.get_TextMatrix(rpt_grd_rw, 9), "H18", 1) > 0 Then  'note_sis_not
                            MSFG_report.set_TextMatrix(rpt_grd_rw, 9, Replace(MSFG_report.get_TextMatrix(rpt_grd_rw, 9), "H18", "H13", 1, -1, 1))
                        End If
                        If InStr(1, MSFG_report.get_TextMatrix(rpt_grd_rw, 9), "H17", 1) > 0 Then  'note_sis_not
                            MSFG_report.set_TextMatrix(rpt_grd_rw, 9, Replace(MSFG_report.get_TextMatrix(rpt_grd_rw, 9), "H17", "H11", 1, -1, 1))
                        End If
                    Else
                        ' Removing the row and stepping rpt_grd_rw back leaves the counter on the
                        ' last kept row for the next caller.
                        MSFG_report.RemoveItem(rpt_grd_rw)
                        rpt_grd_rw = rpt_grd_rw - 1
                    End If
                End If
            End If
        Next
        ' Putting frow back leaves the caller's row context as it was on entry.
        frow = frowcopy
        arr = Nothing

        Exit Sub
' On any error the message is logged with the method name and frow is restored. Rows already added
' and ByRef counters already advanced stay as they are, and so do the partial edits to columns 27
' and 32 of the sub-grid.
ErrHandlers:
        Dim strError As String = Err.Description & " subwindowtodatabase "
        msglog(strError, False, True)
        frow = frowcopy
    End Sub



End Module
