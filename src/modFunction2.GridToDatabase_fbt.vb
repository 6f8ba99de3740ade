' Builds the column-wise report grid from the assessment grid. The first pass takes each main row
' above the first row whose column 0 holds a "+", resolves its formula columns through
' get_result_from_formula, filters it, and copies it as one report row. A second pass then appends
' a heading and detail rows for every row the first pass flagged as a schedule. The first pass
' writes a "\SCHEDULE" marker into column 20 of each schedule row, and the second pass reads and
' strips it, so the two passes must run in this order on the same grid. The finished
' Msfg_reportmorcols goes to report_grid_to_db with the cleared MSFG_report, and printflag ends as
' 1 on success or 2 after a logged error.
Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports System.DateTime
Partial Module modFunction2
    ''' <summary>
    ''' msfg1 is the source grid. Both report grids are emptied here, and only Msfg_reportmorcols
    ''' gets rows. Row 0 column 31 must hold the column count before a backslash, and row 1 column
    ''' 31 holds the print-column layout read by set_print_cols.
    ''' </summary>
    Public Sub GridToDatabase_fbt(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByRef MSFG_report As AxwingridCAERPV1.Axwingrid, ByRef Msfg_reportmorcols As AxwingridCAERPV1.Axwingrid)
        '02/06/2021
        'This Sub Copies columnWise Data from AssessmentMSFG1 to Msfg_reportmorcols grid
        'As Msfg_reportmorcols is Columnwise Report so At First retrieve Fix Data then search for given Condition before adding new row
        On Error GoTo ErrorHandler

        Dim tmp_code As Integer
        Dim tmp_res As String
        Dim ncols As Integer
        Dim tmp_resline As Integer
        Dim tmp_Print As Boolean
        Dim mstr_Content As String
        Dim mstr_Path As String
        Dim mstr_Item As String
        ' Starts at 0, so the first AddItem row is written at index 1, below the header row kept
        ' by Rows = 1.
        Dim row_Reportgrid As Integer
        Dim tmp_resgrid As String
        Dim t As Integer
        Dim mstr_col4 As String
        Dim tmp_counter As Integer
        ' Filled by set_print_cols. Indexes 1 to 7 are read as grid column numbers on every
        ' printed row, whatever ncols is.
        Dim pos_col_no() As Integer
        ' Set to False for each row and never set to True here, so the schedule check and the row
        ' write both run for every printed row.
        Dim tmp_DO As Boolean
        Dim tmp_col_first_val As Integer
        Dim scheduleflag As Boolean
        Dim schedule_no As Integer
        Dim tmp_col_last As String
        Dim tmp_break As Integer
        Dim tmp_col_first As String
        Dim tmp_pos_colrefno As Integer
        Dim header_morcols As Integer
        Dim tmp_col_sec As String
        Dim tmp_col_sixth As String
        Dim tmp_col_third As String
        Dim tmp_pos_preformula As Integer
        Dim tmp_row_no As Integer
        Dim tmp_col_seventh As String
        Dim tmp_col_fourth As String
        ' Initialized once and not reset per row. A row whose style code matches no case reuses
        ' the previous printed row's condition, or the empty string if no earlier row set one.
        Dim mstr_condition As String = ""
        Dim tmp_col_fifth As String
        ' Once set to "Q" it stays "Q" for every later schedule heading in this call.
        Dim tmp_sound_six As String
        Dim tmp_commapos As Integer
        Dim tmp_col_no As Integer

        ' Passes the main form's grid and True, and runs before either report grid is cleared.
        Call assessee_info_to_db(frmmain.msfg1, True)
        tmp_sound_six = ""

        MSFG_report.Clear()
        Msfg_reportmorcols.Clear()
        ' Cutting both grids to one row keeps only the header row, so report rows are numbered
        ' from 1.
        MSFG_report.Rows = 1
        Msfg_reportmorcols.Rows = 1

        tmp_row_no = 0

        ' Finds the first row whose column 0 contains "+"; that row and the rows below it hold the
        ' detail blocks. If no such row exists, the loop ends with tmp_code = Rows.
        For tmp_code = tmp_row_no To msfg1.Rows - 1
            If InStr(1, msfg1.TextMatrix(tmp_code, 0), "+") > 0 Then
                Exit For
            End If
        Next

        ' Main rows are 0 to tmp_resline - 1. For example, a first "+" at row 40 gives tmp_resline
        ' 39 and main rows 0-38, and the detail search later starts at row 40.
        tmp_resline = tmp_code - 1

        schedule_no = 0
        tmp_col_no = 0
        ' The text before the first "\" in row 0 column 31 is the column count, e.g. "7\..." gives
        ' 7. The "\" must be present for the Mid length to be valid.
        ncols = Val(Trim(Mid(Trim(msfg1.TextMatrix(tmp_row_no, 31)), 1, InStr(1, Trim(msfg1.TextMatrix(tmp_row_no, 31)), "\") - 1)))
        Call set_print_cols(pos_col_no, Trim(msfg1.TextMatrix(tmp_row_no + 1, 31)), ncols)

        ' The upper bound that set_print_cols gave the array replaces the count. That value
        ' controls the clearing of report columns 5 and 6 and is stored in report column 15.
        ncols = UBound(pos_col_no)

        For tmp_code = tmp_row_no To tmp_resline - 1
            ' Column 32 is rebuilt on each run as a "\"-joined list of column 30 formula results;
            ' later steps look for digits in it to blank report columns.
            msfg1.TextMatrix(tmp_code, 32) = ""
            ' The trailing "\" makes the last segment end in a separator so the loop picks it up,
            ' e.g. "F1\F2" becomes "F1\F2\", which gives two segments.
            tmp_resgrid = Trim(msfg1.TextMatrix(tmp_code, 30)) & "\"
            tmp_break = InStr(1, tmp_resgrid, "\")
            Do While tmp_break > 0
                tmp_col_first = Trim(Mid(tmp_resgrid, 1, tmp_break - 1))
                mstr_Item = ""
                If tmp_col_first <> "" And tmp_col_first <> "-" Then
                    ' frow is set to the current row before each evaluation.
                    frow = tmp_code
                    mstr_Item = get_result_from_formula(msfg1, tmp_col_first)
                    If Trim(mstr_Item) = "-" Then
                        mstr_Item = ""
                    End If

                    ' HIDE writes the marker and skips the remaining segments, UNHIDE clears
                    ' everything gathered so far, and any other result is appended, e.g. results
                    ' "2" then "5" leave "\2\5".
                    Select Case UCase(mstr_Item)
                        Case "HIDE"
                            msfg1.TextMatrix(tmp_code, 32) = "HIDE"
                            Exit Do
                        Case "UNHIDE"
                            msfg1.TextMatrix(tmp_code, 32) = ""
                        Case Else
                            msfg1.TextMatrix(tmp_code, 32) = msfg1.TextMatrix(tmp_code, 32) & "\" & mstr_Item
                    End Select
                End If
                tmp_resgrid = Mid(tmp_resgrid, tmp_break + 1)
                tmp_break = InStr(1, tmp_resgrid, "\")
            Loop
            mstr_col4 = ""
            tmp_Print = False
            scheduleflag = False
            header_morcols = 0
            tmp_DO = False

            ' A column 23 value longer than five characters makes column 12 a numeric count; any
            ' positive count makes only the row's first column print.
            If Len(Trim(msfg1.TextMatrix(tmp_code, 23))) > 5 Then
                header_morcols = Val(Trim(msfg1.TextMatrix(tmp_code, 12)))
            End If

            tmp_res = Trim(msfg1.TextMatrix(tmp_code, 11))
            ' Rows with blank, "-" or "1" in column 11 print when in_out_res returns True; every
            ' other row prints only if rowwithvalues returns True.
            If (tmp_res = "" Or tmp_res = "-" Or tmp_res = "1") And in_out_res(msfg1, tmp_code) = True Then
                tmp_Print = True
            Else
                tmp_Print = rowwithvalues(msfg1, tmp_code)
            End If
            ' Suppression needs both a HIDE formula in column 30 and the HIDE result in column 32,
            ' so an UNHIDE later in the list cancels it.
            If InStr(1, UCase(msfg1.TextMatrix(tmp_code, 30)), "HIDE") > 0 Then
                If InStr(1, Trim(msfg1.TextMatrix(tmp_code, 32)), "HIDE") > 0 Then
                    tmp_Print = False
                End If
            End If

            If tmp_Print = True Then
                ' The first three characters of column 10 are the style code, and the condition
                ' chosen here goes to report column 12.
                tmp_res = Trim(Mid(Trim(msfg1.TextMatrix(tmp_code, 10)), 1, 3))
                Select Case tmp_res
                    Case "H11", "H21", "H17", "H22", "H23"
                        mstr_condition = "B,,11,*"
                    Case "H12", "H19"
                        mstr_condition = "B,,10,"
                    Case "H13"
                        mstr_condition = ",,10,"
                    Case "H14", "H41", "H15", "H16"
                        mstr_condition = ",,9,"
                    Case "H18", "H20"
                        mstr_condition = "B,,11,*"

                End Select
                If header_morcols > 0 Then
                    tmp_col_first = Trim(msfg1.TextMatrix(tmp_code, 1))
                    tmp_col_sec = ""
                    tmp_col_third = ""
                    tmp_col_fourth = ""
                    tmp_col_fifth = ""
                    tmp_col_sixth = ""
                    tmp_col_seventh = ""
                Else
                    ' A comma in column 25 means its formula returns seven comma-separated grid
                    ' column numbers, e.g. "1,3,4,5,6,8,9" takes the first value from column 1 and
                    ' the seventh from column 9. Without a comma, the layout in pos_col_no is
                    ' used.
                    If InStr(1, msfg1.TextMatrix(tmp_code, 25), ",") > 0 Then
                        ' From year 2023 on, "@L" is rewritten to "@" without regard to case
                        ' before evaluation.
                        If ay_First_part >= 2023 Then
                            tmp_res = Trim(get_result_from_formula(msfg1, Replace(Trim(msfg1.TextMatrix(tmp_code, 25)), "@L", "@", 1, -1, CompareMethod.Text)))
                        Else
                            tmp_res = Trim(get_result_from_formula(msfg1, Trim(msfg1.TextMatrix(tmp_code, 25))))
                        End If
                        tmp_commapos = InStr(1, tmp_res, ",")
                        tmp_pos_colrefno = Val(Trim(Mid(tmp_res, 1, tmp_commapos - 1)))
                        tmp_col_first = Trim(msfg1.TextMatrix(tmp_code, tmp_pos_colrefno))
                        tmp_counter = tmp_commapos + 1
                        tmp_commapos = InStr(tmp_counter, tmp_res, ",")
                        ' The Mid length is counted from the start of the string, so it can take
                        ' in later entries too; Val reads only the leading number before the next
                        ' comma.
                        tmp_pos_colrefno = Val(Trim(Mid(tmp_res, tmp_counter, tmp_commapos - 1)))
                        tmp_col_sec = Trim(msfg1.TextMatrix(tmp_code, tmp_pos_colrefno))
                        tmp_counter = tmp_commapos + 1
                        tmp_commapos = InStr(tmp_counter, tmp_res, ",")
                        tmp_pos_colrefno = Val(Trim(Mid(tmp_res, tmp_counter, tmp_commapos - 1)))
                        tmp_col_third = Trim(msfg1.TextMatrix(tmp_code, tmp_pos_colrefno))
                        tmp_counter = tmp_commapos + 1
                        tmp_commapos = InStr(tmp_counter, tmp_res, ",")
                        tmp_pos_colrefno = Val(Trim(Mid(tmp_res, tmp_counter, tmp_commapos - 1)))
                        tmp_col_fourth = Trim(msfg1.TextMatrix(tmp_code, tmp_pos_colrefno))
                        tmp_counter = tmp_commapos + 1
                        tmp_commapos = InStr(tmp_counter, tmp_res, ",")
                        tmp_pos_colrefno = Val(Trim(Mid(tmp_res, tmp_counter, tmp_commapos - 1)))
                        tmp_col_fifth = Trim(msfg1.TextMatrix(tmp_code, tmp_pos_colrefno))
                        tmp_counter = tmp_commapos + 1
                        tmp_commapos = InStr(tmp_counter, tmp_res, ",")
                        tmp_pos_colrefno = Val(Trim(Mid(tmp_res, tmp_counter, tmp_commapos - 1)))
                        tmp_col_sixth = Trim(msfg1.TextMatrix(tmp_code, tmp_pos_colrefno))
                        tmp_counter = tmp_commapos + 1
                        tmp_commapos = InStr(tmp_counter, tmp_res, ",")
                        ' The seventh entry is the rest of the string after the sixth comma.
                        tmp_pos_colrefno = Val(Trim(Mid(tmp_res, tmp_counter)))
                        tmp_col_seventh = Trim(msfg1.TextMatrix(tmp_code, tmp_pos_colrefno))
                    Else
                        tmp_col_first = Trim(msfg1.TextMatrix(tmp_code, pos_col_no(1)))
                        tmp_col_sec = Trim(msfg1.TextMatrix(tmp_code, pos_col_no(2)))
                        tmp_col_third = Trim(msfg1.TextMatrix(tmp_code, pos_col_no(3)))
                        tmp_col_fourth = Trim(msfg1.TextMatrix(tmp_code, pos_col_no(4)))
                        tmp_col_fifth = Trim(msfg1.TextMatrix(tmp_code, pos_col_no(5)))
                        tmp_col_sixth = Trim(msfg1.TextMatrix(tmp_code, pos_col_no(6)))
                        tmp_col_seventh = Trim(msfg1.TextMatrix(tmp_code, pos_col_no(7)))

                    End If
                End If

                ' Column 26 drives the format list in report column 11, which always begins with
                ' "0".
                tmp_res = Trim(msfg1.TextMatrix(tmp_code, 26))
                If tmp_res <> "-" And tmp_res <> "" Then
                    ' Without "*" in column 9, the list comes from setunderline_for_report. With
                    ' "*", column 26's formula result is appended after a comma, e.g. "0,2,4".
                    If (InStr(1, Trim(msfg1.TextMatrix(tmp_code, 9)), "*") = 0) Then
                        mstr_col4 = "0" & setunderline_for_report(msfg1, tmp_code, "")
                    Else
                        If ay_First_part >= 2023 Then
                            mstr_col4 = "0" & mstr_col4 & "," & Trim(get_result_from_formula(msfg1, Replace(tmp_res, "@L", "@", 1, -1, CompareMethod.Text)))
                        Else
                            mstr_col4 = "0" & mstr_col4 & "," & Trim(get_result_from_formula(msfg1, tmp_res))
                        End If
                    End If
                Else
                    mstr_col4 = "0" & mstr_col4
                End If

                'Check already Filled all four columns upto val condition-----------------------9/9/09
                If InStr(1, tmp_res, "+") > 0 Then
                    ' When column 26 contains "+", only the first adjacent pair where both values
                    ' are numeric is compared. If their absolute values match, the left value is
                    ' blanked so one figure is not shown twice, e.g. "1,500" and "-1500".
                    If IsNumeric(tmp_col_sec) And IsNumeric(tmp_col_third) Then
                        If Math.Abs(val_clear_coma(tmp_col_sec)) = Math.Abs(val_clear_coma(tmp_col_third)) Then
                            tmp_col_sec = ""
                            If InStr(InStr(1, mstr_col4, "2"), mstr_col4, ",") > 0 Then
                                ' Removes the "2" entry and the comma before it from the format
                                ' list, e.g. "0,2,3" becomes "0" & ",3" = "0,3", and "0,2" becomes
                                ' "0".
                                mstr_col4 = Mid(mstr_col4, 1, InStr(1, mstr_col4, "2") - 2) & Mid(mstr_col4, InStr(InStr(1, mstr_col4, "2"), mstr_col4, ","))
                            Else
                                mstr_col4 = Mid(mstr_col4, 1, InStr(1, mstr_col4, "2") - 2)
                            End If
                        End If
                    Else
                        If IsNumeric(tmp_col_third) And IsNumeric(tmp_col_fourth) Then
                            If Math.Abs(val_clear_coma(tmp_col_third)) = Math.Abs(val_clear_coma(tmp_col_fourth)) Then
                                tmp_col_third = ""
                                ' The same removal as above, this time for the "3" entry; the
                                ' branches below do the same for "4", "5" and "6".
                                If InStr(InStr(1, mstr_col4, "3"), mstr_col4, ",") > 0 Then
                                    mstr_col4 = Mid(mstr_col4, 1, InStr(1, mstr_col4, "3") - 2) & Mid(mstr_col4, InStr(InStr(1, mstr_col4, "3"), mstr_col4, ","))
                                Else
                                    mstr_col4 = Mid(mstr_col4, 1, InStr(1, mstr_col4, "3") - 2)
                                End If
                            End If
                        Else
                            If IsNumeric(tmp_col_fourth) And IsNumeric(tmp_col_fifth) Then
                                If Math.Abs(val_clear_coma(tmp_col_fourth)) = Math.Abs(val_clear_coma(tmp_col_fifth)) Then
                                    tmp_col_fourth = ""
                                    If InStr(InStr(1, mstr_col4, "4"), mstr_col4, ",") > 0 Then
                                        mstr_col4 = Mid(mstr_col4, 1, InStr(1, mstr_col4, "4") - 2) & Mid(mstr_col4, InStr(InStr(1, mstr_col4, "4"), mstr_col4, ","))
                                    Else
                                        mstr_col4 = Mid(mstr_col4, 1, InStr(1, mstr_col4, "4") - 2)
                                    End If
                                End If
                            Else
                                If IsNumeric(tmp_col_fifth) And IsNumeric(tmp_col_sixth) Then
                                    If Math.Abs(val_clear_coma(tmp_col_fifth)) = Math.Abs(val_clear_coma(tmp_col_sixth)) Then
                                        tmp_col_fifth = ""
                                        If InStr(InStr(1, mstr_col4, "5"), mstr_col4, ",") > 0 Then
                                            mstr_col4 = Mid(mstr_col4, 1, InStr(1, mstr_col4, "5") - 2) & Mid(mstr_col4, InStr(InStr(1, mstr_col4, "5"), mstr_col4, ","))
                                        Else
                                            mstr_col4 = Mid(mstr_col4, 1, InStr(1, mstr_col4, "5") - 2)
                                        End If
                                    End If

                                Else
                                    If IsNumeric(tmp_col_sixth) And IsNumeric(tmp_col_seventh) Then
                                        If Math.Abs(val_clear_coma(tmp_col_sixth)) = Math.Abs(val_clear_coma(tmp_col_seventh)) Then
                                            tmp_col_sixth = ""
                                            If InStr(InStr(1, mstr_col4, "6"), mstr_col4, ",") > 0 Then
                                                mstr_col4 = Mid(mstr_col4, 1, InStr(1, mstr_col4, "6") - 2) & Mid(mstr_col4, InStr(InStr(1, mstr_col4, "6"), mstr_col4, ","))
                                            Else
                                                mstr_col4 = Mid(mstr_col4, 1, InStr(1, mstr_col4, "6") - 2)
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If

                End If
                'check already filled all four columns upto val condition-------------------
                mstr_Path = tmp_col_first
                ' Column 28 can override the report label. Any text from "ß" or "%%" onward is
                ' dropped before evaluation.
                tmp_res = Trim(msfg1.TextMatrix(tmp_code, 28))
                tmp_pos_preformula = InStr(tmp_res, "ß")
                If tmp_pos_preformula > 0 Then
                    tmp_res = Mid(tmp_res, 1, tmp_pos_preformula - 1)
                End If
                tmp_pos_preformula = InStr(tmp_res, "%%")
                If tmp_pos_preformula > 0 Then
                    tmp_res = Mid(tmp_res, 1, tmp_pos_preformula - 1)
                End If
                If tmp_res <> "" And tmp_res <> "-" Then
                    mstr_Path = Trim(get_result_from_formula(msfg1, tmp_res))

                    ' The evaluated label is cut to 255 characters.
                    If Len(mstr_Path) > 255 Then
                        mstr_Path = Mid(mstr_Path, 1, 255)
                    End If
                End If
                If InStr(1, mstr_Path, ":") > 0 Then
                    ' Strips a colon only when the first colon is the last character, e.g.
                    ' "Income:" becomes "Income", but "A:B:" is left unchanged.
                    If InStr(1, Trim(mstr_Path), ":") = Len(Trim(mstr_Path)) Then
                        mstr_Path = Mid(Trim(mstr_Path), 1, InStr(1, Trim(mstr_Path), ":") - 1)
                    End If
                End If
                tmp_res = msfg1.TextMatrix(tmp_code, 17)
                ' A "+" in column 17 names a detail block. The row becomes a schedule only if any
                ' of print columns 3-7 holds text, and schedule numbers are counted in row order.
                If tmp_DO = False And InStr(1, tmp_res, "+") > 0 Then
                    If msfg1.TextMatrix(tmp_code, pos_col_no(3)) <> "" Or msfg1.TextMatrix(tmp_code, pos_col_no(4)) <> "" Or msfg1.TextMatrix(tmp_code, pos_col_no(5)) <> "" Or msfg1.TextMatrix(tmp_code, pos_col_no(6)) <> "" Or msfg1.TextMatrix(tmp_code, pos_col_no(7)) <> "" Then
                        schedule_no = schedule_no + 1
                        ' Rows whose column 19 contains "H" keep their label without the "
                        ' (Schedule n)" suffix but still use up a number.
                        If InStr(1, UCase(msfg1.TextMatrix(tmp_code, 19)), "H") = 0 Then
                            mstr_Path = mstr_Path & " " & "(Schedule " & schedule_no & ")"
                        End If
                        scheduleflag = True
                        ' A temporary marker that the second pass reads and then removes.
                        msfg1.TextMatrix(tmp_code, 20) = msfg1.TextMatrix(tmp_code, 20) & "\" & "SCHEDULE"
                    End If
                End If
                If tmp_DO = False Then
                    tmp_col_no = tmp_col_no + 1
                    ' Column 14 holds a running sequence number that the schedule rows added later
                    ' continue.
                    Msfg_reportmorcols.AddItem("")
                    row_Reportgrid = row_Reportgrid + 1
                    Msfg_reportmorcols.TextMatrix(row_Reportgrid, 14) = tmp_col_no
                    Msfg_reportmorcols.TextMatrix(row_Reportgrid, 0) = mstr_Path
                    Msfg_reportmorcols.TextMatrix(row_Reportgrid, 1) = tmp_col_sec
                    Msfg_reportmorcols.TextMatrix(row_Reportgrid, 2) = tmp_col_third
                    Msfg_reportmorcols.TextMatrix(row_Reportgrid, 3) = tmp_col_fourth
                    Msfg_reportmorcols.TextMatrix(row_Reportgrid, 4) = tmp_col_fifth
                    Msfg_reportmorcols.TextMatrix(row_Reportgrid, 5) = tmp_col_sixth
                    Msfg_reportmorcols.TextMatrix(row_Reportgrid, 6) = tmp_col_seventh
                    tmp_res = msfg1.TextMatrix(tmp_code, 32)
                    ' Matching is by substring anywhere in column 32, so a result such as "25"
                    ' blanks both report column 1 and report column 4.
                    If InStr(1, tmp_res, "2") > 0 Then Msfg_reportmorcols.TextMatrix(row_Reportgrid, 1) = ""
                    If InStr(1, tmp_res, "3") > 0 Then Msfg_reportmorcols.TextMatrix(row_Reportgrid, 2) = ""
                    If InStr(1, tmp_res, "4") > 0 Then Msfg_reportmorcols.TextMatrix(row_Reportgrid, 3) = ""
                    If InStr(1, tmp_res, "5") > 0 Then Msfg_reportmorcols.TextMatrix(row_Reportgrid, 4) = ""
                    ' Report columns 5 and 6 are cleared by looking for the grid column numbers in
                    ' pos_col_no(6) and (7), and only when the layout has more than five or six
                    ' columns.
                    If ncols > 5 Then
                        If InStr(1, tmp_res, CStr(pos_col_no(6))) > 0 Then Msfg_reportmorcols.TextMatrix(row_Reportgrid, 5) = ""
                    End If
                    If ncols > 6 Then
                        If InStr(1, tmp_res, CStr(pos_col_no(7))) > 0 Then Msfg_reportmorcols.TextMatrix(row_Reportgrid, 6) = ""
                    End If
                    Msfg_reportmorcols.TextMatrix(row_Reportgrid, 11) = mstr_col4
                    Msfg_reportmorcols.TextMatrix(row_Reportgrid, 30) = Trim(msfg1.TextMatrix(tmp_code, 19))
                    Msfg_reportmorcols.TextMatrix(row_Reportgrid, 12) = mstr_condition
                    ' Column 13 takes column 27 up to any "$%".
                    If InStr(1, msfg1.TextMatrix(tmp_code, 27), "$%") > 0 Then
                        Msfg_reportmorcols.TextMatrix(row_Reportgrid, 13) = Trim(Mid(msfg1.TextMatrix(tmp_code, 27), 1, InStr(1, msfg1.TextMatrix(tmp_code, 27), "$%") - 1))
                    Else
                        Msfg_reportmorcols.TextMatrix(row_Reportgrid, 13) = Trim(msfg1.TextMatrix(tmp_code, 27))
                    End If
                    Msfg_reportmorcols.TextMatrix(row_Reportgrid, 31) = Trim(msfg1.TextMatrix(tmp_code, 10))
                    ' CByte accepts 0-255; a larger ncols raises an error that ends in
                    ' ErrorHandler.
                    Msfg_reportmorcols.TextMatrix(row_Reportgrid, 15) = CByte(ncols)
                End If
            End If
        Next
        ' Reset so the second pass numbers schedules in the same order as the first, which keeps
        ' them in line with the "(Schedule n)" labels.
        schedule_no = 0
        For tmp_code = tmp_row_no To tmp_resline - 1
            ' Only rows the first pass marked qualify, and it marks only printed rows. The marker
            ' is removed by cutting column 20 at its last "\".
            If InStr(1, msfg1.TextMatrix(tmp_code, 17), "+") > 0 And InStr(1, UCase(msfg1.TextMatrix(tmp_code, 20)), "SCHEDULE") > 0 Then
                msfg1.TextMatrix(tmp_code, 20) = Trim(Mid(msfg1.TextMatrix(tmp_code, 20), 1, InStrRev(msfg1.TextMatrix(tmp_code, 20), "\") - 1))
                If msfg1.TextMatrix(tmp_code, pos_col_no(3)) <> "" Or msfg1.TextMatrix(tmp_code, pos_col_no(4)) <> "" Or msfg1.TextMatrix(tmp_code, pos_col_no(5)) <> "" Or msfg1.TextMatrix(tmp_code, pos_col_no(6)) <> "" Or msfg1.TextMatrix(tmp_code, pos_col_no(7)) <> "" Then
                    tmp_col_last = msfg1.TextMatrix(tmp_code, 17)
                    tmp_col_first_val = 0
                    ' Scans from the first "+" row for the contiguous run whose column 0 equals
                    ' this row's column 17 value. The loop stops at the first row after the run,
                    ' or ends with t = Rows.
                    For t = tmp_resline + 1 To msfg1.Rows - 1
                        If tmp_col_first_val <> 0 Then
                            If msfg1.TextMatrix(t, 0) <> tmp_col_last Then
                                Exit For
                            End If
                        Else
                            If msfg1.TextMatrix(t, 0) = tmp_col_last Then
                                tmp_col_first_val = t
                            End If
                        End If
                    Next

                    ' If no row matches, nothing is added for this row.
                    If tmp_col_first_val <> 0 Then
                        ' For example, a run in rows 40-44 gives tmp_col_first_val 40, t 45 and
                        ' tmp_break 44, and 43 is passed on as the end row.
                        tmp_break = t - 1
                        schedule_no = schedule_no + 1

                        ' A "Q" in column 19 of the run's first row sets the code written to
                        ' column 30 of both added rows.
                        If Trim(msfg1.TextMatrix(tmp_col_first_val, 19)) = "Q" Then
                            tmp_sound_six = "Q"
                        End If

                        ' Makes room for a spacer row and a heading row; row_Reportgrid advances
                        ' by one for each.
                        Msfg_reportmorcols.Rows = Msfg_reportmorcols.Rows + 2
                        tmp_col_no = tmp_col_no + 1
                        row_Reportgrid = row_Reportgrid + 1
                        Msfg_reportmorcols.TextMatrix(row_Reportgrid, 14) = tmp_col_no
                        ' The spacer row has format "0", an empty condition, style H12 and "-" in
                        ' column 13.
                        Msfg_reportmorcols.TextMatrix(row_Reportgrid, 11) = "0"
                        Msfg_reportmorcols.TextMatrix(row_Reportgrid, 12) = ",,,"
                        Msfg_reportmorcols.TextMatrix(row_Reportgrid, 31) = "H12"
                        Msfg_reportmorcols.TextMatrix(row_Reportgrid, 13) = "-"
                        Msfg_reportmorcols.TextMatrix(row_Reportgrid, 15) = CByte(ncols)
                        Msfg_reportmorcols.TextMatrix(row_Reportgrid, 30) = tmp_sound_six
                        tmp_col_no = tmp_col_no + 1
                        row_Reportgrid = row_Reportgrid + 1
                        ' The heading row reads "Schedule n", with "S" in column 11 and style H21.
                        Msfg_reportmorcols.TextMatrix(row_Reportgrid, 0) = "Schedule " & schedule_no
                        Msfg_reportmorcols.TextMatrix(row_Reportgrid, 11) = "S"
                        Msfg_reportmorcols.TextMatrix(row_Reportgrid, 15) = CByte(ncols)
                        Msfg_reportmorcols.TextMatrix(row_Reportgrid, 12) = "B,,9,"
                        Msfg_reportmorcols.TextMatrix(row_Reportgrid, 31) = "H21"
                        Msfg_reportmorcols.TextMatrix(row_Reportgrid, 13) = "-"
                        Msfg_reportmorcols.TextMatrix(row_Reportgrid, 14) = tmp_col_no
                        Msfg_reportmorcols.TextMatrix(row_Reportgrid, 30) = tmp_sound_six
                        ' Detail rows are written by subwindowtodatabase_fbt, which gets the
                        ' current sequence number, schedule number, report row and the block's row
                        ' range. The target grid passed is MDIItax.Msfg_reportmorcols.
                        Call subwindowtodatabase_fbt(msfg1, tmp_col_no, schedule_no, row_Reportgrid, MDIItax.Msfg_reportmorcols, msfg1.TextMatrix(tmp_code, 1), tmp_col_first_val, tmp_break - 1, False)
                    End If
                End If
            End If
        Next
        ' Both grids are handed on only after every schedule has been appended.
        Call report_grid_to_db(MSFG_report, Msfg_reportmorcols, 0)
        ' 1 marks a run that finished without error.
        printflag = 1
        Exit Sub
ErrorHandler:
        ' Any runtime error in the routine ends here. The message is the error text, ten spaces
        ' and the routine name, it is logged through msglog, and printflag 2 marks the failure.
        ' Rows already added stay in the grid.
        mstr_Content = Err.Description & Space(10) & "GridToDatabase_fbt"
        Call msglog(mstr_Content, False, True)
        printflag = 2
    End Sub
End Module
