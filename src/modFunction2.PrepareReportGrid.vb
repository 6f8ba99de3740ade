' Builds a print-ready report grid from a source worksheet grid. It copies each visible line's
' label, serial text, formatting codes and value columns into MSFG_report, then appends schedule
' blocks. Main rows lie above the first row whose column 0 holds "+"; the rows from there down are
' matched to a schedule by their column 0 text. The first pass evaluates hide formulas into column
' 32, writes one report row per visible line and tags schedule rows in column 20 with "\SCHEDULE";
' the second pass consumes that tag, so the passes must run in this order. printflag ends as 1 on
' success and 2 after any runtime error.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Module modFunction2


    ''' <summary>
    ''' MSFG_report is rebuilt from scratch, but msfg1 is written to as well, in columns 20 and 32,
    ''' so the source grid carries the hide marks afterwards.
    ''' </summary>
    Public Sub PrepareReportGrid(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByRef MSFG_report As AxwingridCAERPV1.Axwingrid)
        ' Any runtime error jumps to the handler, such as a short column list from a formula or a
        ' col_display above 255. The handler logs it and sets printflag to 2, leaving both grids
        ' as far as they got.
        On Error GoTo LabelHandler
        Dim nums() As String
        Dim i_pos, rec_pos As Integer
        Dim rowflag As Boolean
        Dim i As Integer
        Dim s As String = ""
        Dim R_SL_No As String = ""
        Dim col, first_row, last_row As Integer
        ' Filled by set_print_cols; entry c gives the source column that feeds value column c when
        ' no explicit column list is given.
        Dim set_for_total() As Integer = Nothing

        MSFG_report.Clear()
        ' Keeps only header row 0, so the first AddItem lands in row 1, which last_row then
        ' tracks.
        MSFG_report.Rows = 1
        Dim x As String
        Dim rrno, flag, ic, col_display As Integer
        Dim total_sch_in_work As Integer = 0
        last_row = 0
        first_row = 0

        ' If no row holds "+", the loop leaves ic equal to Rows, so i_pos becomes Rows - 1.
        For ic = first_row To msfg1.Rows - 1
            If InStr(1, msfg1.TextMatrix(ic, 0), "+") > 0 Then Exit For
        Next ic
        ' Both passes run ic up to i_pos - 1, stopping two rows above the "+" row; the schedule
        ' search starts at i_pos + 1, the "+" row itself.
        i_pos = ic - 1
        rec_pos = 0


        ' Numeric value of the text before the first backslash in row 0 column 31, e.g. "4\..."
        ' gives 4. Without a backslash, Left gets a negative length and raises an error.
        col_display = CInt(Val(Trim(Mid(VB.Left(Trim(msfg1.TextMatrix(first_row, 31)), CDbl(InStr(1, Trim(msfg1.TextMatrix(first_row, 31)), "\")) - 1), 1))))
        Call set_print_cols(set_for_total, Trim(msfg1.TextMatrix(first_row + 1, 31)), col_display)
        ' The count is replaced by the upper bound of the array set_print_cols built, so nums and
        ' the report width follow that array.
        col_display = UBound(set_for_total)
        ReDim nums(col_display)
        ' Report columns 0 to 8 hold row codes and column 9 the label; value column c goes to
        ' column 8 + c. For example, col_display 4 gives 13 columns with values in 10 to 12.
        MSFG_report.Cols = col_display + 9
        Dim str As String
        Dim str1 As String
        Dim jobcode As String
        Dim rr, rec_no As Integer
        Dim s_no As String
        Dim to_high_line As Boolean
        Dim schedule_in_title As Boolean
        'first scan for hide command if there is
        '
        For ic = first_row To i_pos - 1
            For col = 1 To col_display
                nums(col) = ""
            Next
            ' Column 32 is rebuilt on every run, so marks from an earlier run do not carry over.
            msfg1.TextMatrix(ic, 32) = "" ' UNHIDE the row first
            ' The trailing backslash makes the split loop also process the last segment.
            str = Trim(msfg1.TextMatrix(ic, 30)) & "\"
            rrno = InStr(1, str, "\")
            Do Until rrno <= 0
                str1 = Trim(VB.Left(str, rrno - 1))
                x = ""
                If Not (str1 = "") And Not (str1 = "-") Then
                    frow = ic
                    x = get_result_from_formula(msfg1, (str1))
                    If Trim(x) = "-" Then
                        x = ""
                    End If
                    ' HIDE stops the scan and leaves column 32 as "HIDE"; UNHIDE wipes what
                    ' earlier segments appended. Other results are appended after a backslash and
                    ' read later as value columns to blank, e.g. "\3" blanks value column 3.
                    Select Case UCase(x)
                        Case "HIDE"
                            msfg1.TextMatrix(ic, 32) = "HIDE"
                            Exit Do
                        Case "UNHIDE"
                            msfg1.TextMatrix(ic, 32) = ""
                        Case Else
                            msfg1.TextMatrix(ic, 32) = msfg1.TextMatrix(ic, 32) & "\" & x
                    End Select

                End If
                str = Mid(str, rrno + 1)
                rrno = InStr(1, str, "\")
            Loop

            s_no = ""
            rowflag = False
            rec_no = 0
            to_high_line = False
            schedule_in_title = False
            ' A column 23 text longer than five characters brings in column 12 as a record number;
            ' a positive one keeps only the label and blanks every value.
            If Len(Trim(msfg1.TextMatrix(ic, 23))) > 5 Then
                rec_no = CInt(Val(Trim(msfg1.TextMatrix(ic, 12))))
            End If
            str = Trim(msfg1.TextMatrix(ic, 11))
            ' And does not short-circuit, so in_out_res is always called, but it only decides the
            ' row when column 11 is empty, "-" or "1".
            If (str = "" Or str = "-" Or str = "1") And (in_out_res(msfg1, ic)) Then
                rowflag = True
            Else
                rowflag = rowwithvalues(msfg1, ic)
            End If

            '--------Check hide command if given
            If InStr(1, UCase(msfg1.TextMatrix(ic, 30)), "HIDE") > 0 AndAlso InStr(1, Trim(msfg1.TextMatrix(ic, 32)), "HIDE") > 0 Then
                rowflag = False
            End If

            If rowflag Then
                ' A job code matching no case leaves R_SL_No as set by the previous visible row,
                ' or "" for the first.
                jobcode = Trim(Mid(Trim(msfg1.TextMatrix(ic, 10)), 1, 3))
                Select Case jobcode
                    Case "H11", "H21", "H17", "H22", "H23"
                        R_SL_No = "B,,11,*"
                    Case "H12", "H19"
                        R_SL_No = "B,,10,"
                    Case "H13"
                        R_SL_No = ",,10,"
                    Case "H14", "H41", "H15", "H16"
                        R_SL_No = ",,9,"
                    Case "H18", "H20"
                        R_SL_No = "B,,11,*"
                End Select
                If rec_no > 0 Then
                    nums(1) = Trim(msfg1.TextMatrix(ic, 1))
                    For col = 2 To col_display
                        nums(col) = ""
                    Next
                Else
                    If InStr(1, msfg1.TextMatrix(ic, 25), ",") > 0 Then

                        ' When ay_First_part is 2023 or more, "@L" is replaced by "@", ignoring
                        ' case, before evaluation; the same applies to the serial formula below.
                        If ay_First_part >= 2023 Then
                            x = Trim(get_result_from_formula(msfg1, Replace(Trim(msfg1.TextMatrix(ic, 25)), "@L", "@", 1, -1, CompareMethod.Text)))
                        Else
                            x = Trim(get_result_from_formula(msfg1, Trim(msfg1.TextMatrix(ic, 25))))
                        End If

                        ' The result is a list of source column numbers, each followed by a comma.
                        ' Trace "3,5,7,": the first Mid gives "3"; the second, Mid(x,3,3), gives
                        ' "5,7", whose Val stops at the comma and gives 5. With fewer entries than
                        ' col_display, rec_pos becomes 0 and Mid raises an error.
                        rec_pos = 0
                        For col = 1 To col_display
                            i = rec_pos + 1
                            rec_pos = InStr(i, x, ",")
                            rec_no = CInt(Val(Trim(Mid(x, i, rec_pos - 1))))
                            nums(col) = Trim(msfg1.TextMatrix(ic, rec_no))
                        Next
                    Else
                        For col = 1 To col_display
                            nums(col) = Trim(msfg1.TextMatrix(ic, set_for_total(col)))
                        Next
                    End If
                End If

                str = Trim(msfg1.TextMatrix(ic, 26))
                If (str <> "-") And (str <> "") Then
                    ' s_no is still "" here, so a starred row gets "0," followed by the formula
                    ' result.
                    If InStr(1, Trim(msfg1.TextMatrix(ic, 9)), "*") = 0 Then
                        s_no = "0" & setunderline_for_report(msfg1, ic, "")
                    Else
                        If ay_First_part >= 2023 Then
                            s_no = "0" & s_no & "," & Trim(get_result_from_formula(msfg1, Replace(str, "@L", "@", 1, -1, CompareMethod.Text)))
                        Else
                            s_no = "0" & s_no & "," & Trim(get_result_from_formula(msfg1, str))
                        End If
                    End If
                Else
                    s_no = "0" & s_no
                End If

                'To remove the 0 value after first 0
                If InStr(1, str, "+") > 0 Then
                    For col = 2 To col_display - 1
                        If IsNumeric(nums(col)) And IsNumeric(nums(col + 1)) Then
                            If Math.Abs(val_clear_coma(nums(col))) = Math.Abs(val_clear_coma(nums(col + 1))) Then
                                nums(col) = ""
                                If InStr(1, s_no, CStr(col)) > 0 Then
                                    If InStr(InStr(1, s_no, CStr(col)), s_no, ",") > 0 Then
                                        s_no = Mid(s_no, 1, InStr(1, s_no, CStr(col)) - Len(CStr(col))) & Mid(s_no, InStr(InStr(1, s_no, CStr(col)), s_no, ","))
                                    Else
                                        s_no = Mid(s_no, 1, InStr(1, s_no, CStr(col)) - Len(CStr(col)))
                                    End If
                                End If
                            End If
                        End If
                    Next
                End If

                x = nums(1)
                str = Trim(msfg1.TextMatrix(ic, 28))
                ' The column 28 label formula is cut before a "ß" marker and then before "%%"; the
                ' evaluated label is capped at 255 characters.
                flag = InStr(str, "ß")
                If flag > 0 Then str = Mid(str, 1, flag - 1)
                flag = InStr(str, "%%")
                If flag > 0 Then str = Mid(str, 1, flag - 1)
                If Not (str = "") And Not (str = "-") Then
                    x = Trim(get_result_from_formula(msfg1, (str)))
                    If Len(x) > 255 Then
                        x = Mid(x, 1, 255)
                    End If
                End If

                If InStr(1, x, ":") > 0 Then
                    ' A colon is stripped only when the first colon is the last character, so
                    ' "Total:" becomes "Total" but "a:b:" stays unchanged.
                    If InStr(1, Trim(x), ":") = Len(Trim(x)) Then x = Mid(Trim(x), 1, InStr(1, Trim(x), ":") - 1)
                End If

                'check for column 17
                'to print total schedule which containing sub windows for
                'issue close reopen special label
                str = msfg1.TextMatrix(ic, 17)
                If Not to_high_line And InStr(1, str, "+") > 0 Then
                    ' Takes the number after the last comma in column 11, e.g. "2,5,14" gives 14,
                    ' or 0 when there is none.
                    col = CInt(Val(Trim(Mid(Trim(msfg1.TextMatrix(ic, 11)), InStrRev(Trim(msfg1.TextMatrix(ic, 11)), ",") + 1))))
                    If col > 0 And Not (Trim(msfg1.TextMatrix(ic, col)) = "") Then
                        total_sch_in_work = total_sch_in_work + 1
                        If InStr(1, UCase(msfg1.TextMatrix(ic, 19)), "H") = 0 Then
                            x = x & " (Schedule " & CStr(total_sch_in_work) & ")"
                        End If
                        schedule_in_title = True
                        ' The second pass looks for this tag and strips it again.
                        msfg1.TextMatrix(ic, 20) = msfg1.TextMatrix(ic, 20) & "\" & "SCHEDULE"
                    End If
                End If
                If Not to_high_line Then
                    ' rr relies on Integer starting at 0 and numbers every report row, including
                    ' the schedule heading rows added later.
                    rr = rr + 1
                    MSFG_report.AddItem("")
                    last_row = last_row + 1
                    MSFG_report.TextMatrix(last_row, 6) = CStr(rr)

                    ' Any value column whose number appears anywhere in the column 32 text is
                    ' blanked.
                    str = msfg1.TextMatrix(ic, 32)
                    For col = 2 To col_display
                        If InStr(1, str, CStr(col)) > 0 Then nums(col) = "" 'hide field for report
                    Next

                    ' With "±D±" in column 20, the label and values pass through
                    ' RemoveSpecifiedRightMostChar with "*^" before being stored.
                    If InStr(1, msfg1.TextMatrix(ic, 20), "±D±") > 0 Then
                        MSFG_report.TextMatrix(last_row, 9) = RemoveSpecifiedRightMostChar(x, "*^")
                        For col = 2 To col_display
                            MSFG_report.TextMatrix(last_row, (8 + col)) = RemoveSpecifiedRightMostChar(nums(col), "*^")
                        Next col
                    Else
                        MSFG_report.TextMatrix(last_row, 9) = x
                        For col = 2 To col_display
                            MSFG_report.TextMatrix(last_row, (8 + col)) = nums(col)
                        Next
                    End If
                    MSFG_report.TextMatrix(last_row, 2) = s_no
                    MSFG_report.TextMatrix(last_row, 1) = Trim(msfg1.TextMatrix(ic, 19))
                    MSFG_report.TextMatrix(last_row, 3) = R_SL_No
                    If InStr(1, msfg1.TextMatrix(ic, 27), "$%") > 0 Then
                        ' Only the text before "$%" is copied; without that marker, column 4 stays
                        ' empty.
                        MSFG_report.TextMatrix(last_row, 4) = Trim(Mid(msfg1.TextMatrix(ic, 27), 1, InStr(1, msfg1.TextMatrix(ic, 27), "$%") - 1))
                    End If

                    MSFG_report.TextMatrix(last_row, 5) = Trim(msfg1.TextMatrix(ic, 10))
                    ' CByte overflows for col_display above 255, which sends control to the
                    ' handler.
                    MSFG_report.TextMatrix(last_row, 8) = CStr(CByte(col_display))
                End If

            End If

        Next ic

        '----------------TOTAL SCHEDULE INSERTION---------------------2.5c---------------------
        total_sch_in_work = 0
        Dim j, schcount As Integer
        Dim nxt As Integer
        Dim stritem As String
        For ic = first_row To i_pos - 1
            ' check for column 17
            ' inserting total for issue close reopen special label
            '

            If InStr(1, msfg1.TextMatrix(ic, 17), "+") > 0 And InStr(1, UCase(msfg1.TextMatrix(ic, 20)), "SCHEDULE") > 0 Then
                ' Drops everything from the last backslash, removing the "\SCHEDULE" tag so column
                ' 20 ends as it was before the first pass.
                msfg1.TextMatrix(ic, 20) = Trim(Mid(msfg1.TextMatrix(ic, 20), 1, InStrRev(msfg1.TextMatrix(ic, 20), "\") - 1))
                col = CInt(Val(Trim(Mid(Trim(msfg1.TextMatrix(ic, 11)), InStrRev(Trim(msfg1.TextMatrix(ic, 11)), ",") + 1))))
                ' Uses the same column test as the first pass, but the counter restarts here and
                ' rises only when matching schedule rows exist.
                If col > 0 And Not (Trim(msfg1.TextMatrix(ic, col)) = "") Then
                    stritem = msfg1.TextMatrix(ic, 17)
                    schcount = 0
                    ' Finds the first row whose column 0 equals this row's column 17 text, then
                    ' stops at the first later row that differs. nxt becomes the last matching
                    ' row, or Rows - 1 when the match runs to the end.
                    For j = i_pos + 1 To msfg1.Rows - 1
                        If schcount <> 0 Then
                            If msfg1.TextMatrix(j, 0) <> stritem Then Exit For
                        Else
                            If msfg1.TextMatrix(j, 0) = stritem Then schcount = j
                        End If
                    Next j
                    If schcount <> 0 Then
                        nxt = j - 1
                        total_sch_in_work = total_sch_in_work + 1
                        ' s is never cleared, so once a schedule starts with "Q", every later
                        ' schedule block also gets "Q".
                        If Trim(msfg1.TextMatrix(schcount, 19)) = "Q" Then s = "Q"
                        ' Adds both rows at once: a blank heading row coded H12, then a "Schedule
                        ' n" title row coded H21 with serial "S".
                        MSFG_report.Rows = MSFG_report.Rows + 2
                        rr = rr + 1
                        last_row = last_row + 1
                        MSFG_report.TextMatrix(last_row, 6) = CStr(rr)
                        MSFG_report.TextMatrix(last_row, 2) = "0"
                        MSFG_report.TextMatrix(last_row, 3) = ",,,"
                        MSFG_report.TextMatrix(last_row, 5) = "H12"
                        MSFG_report.TextMatrix(last_row, 4) = "-"
                        MSFG_report.TextMatrix(last_row, 8) = CStr(CByte(col_display))
                        MSFG_report.TextMatrix(last_row, 1) = s ' if witholding issue close or reopen big bracket need to be put on
                        rr = rr + 1
                        last_row = last_row + 1
                        MSFG_report.TextMatrix(last_row, 9) = "Schedule " & CStr(total_sch_in_work)
                        MSFG_report.TextMatrix(last_row, 2) = "S"
                        MSFG_report.TextMatrix(last_row, 8) = CStr(CByte(col_display))
                        MSFG_report.TextMatrix(last_row, 3) = "B,,9,"
                        MSFG_report.TextMatrix(last_row, 5) = "H21"
                        MSFG_report.TextMatrix(last_row, 4) = "-"
                        MSFG_report.TextMatrix(last_row, 6) = CStr(rr)
                        MSFG_report.TextMatrix(last_row, 1) = s ' if witholding issue close or reopen big bracket need to be put on

                        Call subWindowtoReportGrid(msfg1, rr, total_sch_in_work, last_row, MSFG_report, msfg1.TextMatrix(ic, 1), schcount, nxt - 1, False) ' With Subwindow Totals
                    End If
                End If
            End If
        Next ic

        ' Reached only when both passes finish without an error.
        printflag = 1
        Exit Sub

LabelHandler:
        Call msglog(Err.Description & Space(10) & "PrepareReportGrid", False, True)
        printflag = 2
    End Sub


End Module
