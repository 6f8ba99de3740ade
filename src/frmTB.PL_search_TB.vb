' Builds part of the MsfgPL grid from rows of MSFgTrialBalAdj, guided by the design row PL_row and
' the argument text in its dsg_Argcol cell. The argument text is first reduced to one matching
' mode. Then each MSFgTrialBalAdj row whose column 11 code has exactly one dot is tested; for each
' accepted row a free MsfgPL row is found and filled with the heading, amounts and tags, followed
' by child rows, schedule numbers and group totals. Results reach the caller through ByRef
' parameters: Sch_num, strt_sec, end_sec, heading_string and NegAmount. The function result starts
' True and becomes False once a heading or child is accepted.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports wingridCAERPV1
Imports ADODB
Partial Friend Class frmTB
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' dest_col selects one of the two column sets (PLDespCol1 or PLDespCol2). The dsg_* arguments
    ''' are column indexes in the design row PL_row. heading_row is where the search for a blank
    ''' MsfgPL row starts, and a strt_sec of 0 means no section start has been found yet.
    ''' </summary>
    Private Function PL_search_TB(ByVal str_descrp As String, ByVal dest_col As Integer, ByRef Sch_num As Integer, ByVal PL_row As Integer, ByVal dsg_typecol As Integer, ByRef strt_sec As Integer, ByRef end_sec As Integer, ByRef sec_name As String, ByVal dsg_targetnamecol As Integer, ByVal heading_row As Integer, ByRef heading_string As String, ByVal dsg_Argcol As Integer, ByRef NegAmount As Boolean) As Boolean
        ' On any runtime error control jumps to ErrHand, which logs the message, so the function
        ' returns whatever value PL_search_TB held at that moment.
        On Error GoTo ErrHand
        Dim argscanStart As Integer
        Dim i_index As Integer 'Used in loops
        Dim col_idx As Integer
        Dim org As Integer
        Dim j As Integer
        Dim tb_code_len As Integer
        Dim tb_code_dot_len As Integer
        Dim dot_num As Integer
        Dim child_dot_num As Integer
        Dim blank_row_flag As Integer
        Dim temp As String
        Dim str_NotRes As String
        Dim str_show_neg As String
        Dim str_neg_amt As String
        Dim main_desc_flag As Boolean
        Dim group_nature_flag As Boolean
        Dim not_main_desc_flag As Boolean
        Dim set_sch_chk As Boolean
        Dim frst_blnk_row As Integer
        Dim pl_amt_col As Integer
        Dim pl_sch_col As Integer
        Dim pl_org_sch_col As Integer
        Dim dr_col As Integer
        Dim cr_col As Integer
        Dim dr_amt_col As Integer
        Dim cr_amt_col As Integer
        Dim main_descr As String
        Dim str_group_grp_nature As String
        Dim str_tly_arg As String
        Dim str_MatchCol As String
        Dim curr_prev_sign As String
        ' Column of MSFgTrialBalAdj compared with str_descrp when a one-dot row is tested: 22 by
        ' default, 4 in the MATCHDESC and MainDesc modes.
        Dim dest_col1 As Integer
        Dim main_amt_col As Integer
        Dim pl_prev_amt_col As Integer
        Dim OrigDescr As String
        Dim Tb_Amt_Diff As String
        Dim dr_amt As String
        Dim cr_amt As String
        ' Set when a group heading row has been written for the current one-dot row. It tells the
        ' closing code to move the heading amount onto the last child row. It is cleared at every
        ' one-dot row and after each group closes.
        Dim bal_del_flag As Boolean
        Dim bal_found_at_row As Integer
        Dim last_pl_index As Integer
        ' Number of child rows accepted in the current group. A value of 1 means the single
        ' child's own amount cell is cleared when the total moves onto it; more than 1 means the
        ' last child is recoloured.
        Dim tot_index As Integer
        Dim grp_begin_row As Integer
        Dim change_main_descr_flag As Boolean
        Dim excess_child_flag As Boolean
        Dim excess_child_flag_2 As Boolean
        Dim common_arg_stored As Boolean
        Dim tbindex_col As Integer
        Dim PL_pref_col As Integer
        Dim str_NotMainDesc As String
        ' Deepest dot level that is listed as a child row; the option "NO" gives 1, and any other
        ' value gives 2.
        Dim mainCol As Integer
        Dim ProAffectGRP As String
        Dim share_sch_num_flag As Boolean
        Dim TBChkStr As String
        Dim RowSearch As Integer
        Dim PLAmount As String
        Dim condArgument As String
        Dim strDefRepeat As String

        ' String accumulators start empty because later steps compare or append to them before
        ' every path assigns them.
        Tb_Amt_Diff = ""
        str_MatchCol = ""
        main_descr = ""
        str_tly_arg = ""
        str_group_grp_nature = ""
        str_NotRes = ""
        PLAmount = ""
        curr_prev_sign = ""
        bal_del_flag = False
        tot_index = 0

        ' Keeps the caller's description, because str_descrp is overwritten with row text in most
        ' modes and with the MainDesc value in MATCHDESC mode; the HIDEHEAD test compares against
        ' this copy.
        OrigDescr = str_descrp

        ' Maps the chosen description column to its amount, schedule, index, prefix and argument
        ' columns. If dest_col matches neither constant, all of these stay 0.
        If dest_col = PLDespCol1 Then 'first comp.
            pl_sch_col = PLSchCol1
            pl_amt_col = PLAmtCol1
            main_amt_col = PLMainamtCol1
            pl_prev_amt_col = PLPrevAmtCol1
            tbindex_col = PLTBIndexCol1
            pl_org_sch_col = PLOrgSchCol1
            PL_pref_col = PLPrefixCol1
            argscanStart = PLArgCol1
        ElseIf dest_col = PLDespCol2 Then   'second comp.
            pl_sch_col = PLSchCol2
            pl_amt_col = PLAmtCol2
            main_amt_col = PLMainamtCol2
            pl_prev_amt_col = PLPrevAmtCol2
            tbindex_col = PLTBIndexCol2
            pl_org_sch_col = PLOrgSchCol2
            PL_pref_col = PLPrefixCol2
            argscanStart = PLArgCol2
        End If

        excess_child_flag = False

        ' Example: option value "no" gives mainCol 1, so only one-dot children qualify at the
        ' level checks below; "YES" or blank gives 2.
        ProAffectGRP = GetOptionsGridValue(OptGrdSchPLLevel)
        If UCase(ProAffectGRP) = "NO" Then
            mainCol = 1
        Else
            mainCol = 2
        End If

        ' Stays True unless a heading or child is accepted below.
        PL_search_TB = True

        ' Default comparison column and no MainDesc exclusion; the argument decoding below may
        ' change both.
        dest_col1 = 22
        str_NotMainDesc = ""
        ' Only the first key found applies, in this order: MATCHDESC, TLYARG, MainDesc,
        ' NotMainDesc, then GrpNature (GrpNature only when the description is empty). Each mode
        ' sets its own flag, which later picks a branch in the row loop.
        If Trim(MsfgPL.TextMatrix(PL_row, dsg_Argcol)) <> "" Then
            condArgument = getArgColVal("MATCHDESC", Trim(MsfgPL.TextMatrix(PL_row, dsg_Argcol)))
            If condArgument <> "" Then
                main_descr = getArgColVal("MainDesc", Trim(MsfgPL.TextMatrix(PL_row, dsg_Argcol)))
                str_descrp = getArgColVal("MainDesc", Trim(MsfgPL.TextMatrix(PL_row, dsg_Argcol)))
                ' MATCHDESC mode compares the MainDesc value against column 4 instead of the
                ' caller's description. MATCHCOL later chooses the DR/CR column pairing, and
                ' change_main_descr_flag routes amounts into main_amt_col.
                dest_col1 = 4
                str_MatchCol = getArgColVal("MATCHCOL", Trim(MsfgPL.TextMatrix(PL_row, dsg_Argcol)))
                change_main_descr_flag = True
            Else
                condArgument = getArgColVal("TLYARG", Trim(MsfgPL.TextMatrix(PL_row, dsg_Argcol)))
                If condArgument <> "" Then
                    ' Keeps the text after the first "="; for example "X=YES" gives "YES". With no
                    ' "=", InStr returns 0 and the whole value is kept.
                    str_tly_arg = Mid(condArgument, InStr(1, condArgument, "=") + 1)
                    str_group_grp_nature = getArgColVal("GrpNature", Trim(MsfgPL.TextMatrix(PL_row, dsg_Argcol)))
                    group_nature_flag = True
                Else
                    condArgument = getArgColVal("MainDesc", Trim(MsfgPL.TextMatrix(PL_row, dsg_Argcol)))
                    If condArgument <> "" Then
                        dest_col1 = 4
                        str_group_grp_nature = getArgColVal("GrpNature", Trim(MsfgPL.TextMatrix(PL_row, dsg_Argcol)))
                        main_desc_flag = True
                    Else
                        condArgument = getArgColVal("NotMainDesc", Trim(MsfgPL.TextMatrix(PL_row, dsg_Argcol)))
                        If condArgument <> "" Then
                            str_NotMainDesc = condArgument
                            str_group_grp_nature = getArgColVal("GrpNature", Trim(MsfgPL.TextMatrix(PL_row, dsg_Argcol)))
                            not_main_desc_flag = True
                        Else
                            ' GrpNature-only mode is chosen only for an empty description.
                            ' common_arg_stored then makes the row test accept every one-dot row,
                            ' leaving the filtering to the code-prefix and reserved-name checks.
                            If str_descrp = "" Then
                                condArgument = getArgColVal("GrpNature", Trim(MsfgPL.TextMatrix(PL_row, dsg_Argcol)))
                                If condArgument <> "" Then
                                    str_NotRes = getArgColVal("NotRes", Trim(MsfgPL.TextMatrix(PL_row, dsg_Argcol)))
                                    str_group_grp_nature = condArgument
                                    common_arg_stored = True
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

        ' Read once. At the end of a group it decides whether the scan stops after the first
        ' accepted heading or goes on to later one-dot rows.
        strDefRepeat = getArgColVal("REPEAT", Trim(MsfgPL.TextMatrix(PL_row, dsg_Argcol)))

        ' Rows above 8 are never examined.
        For j = 8 To MSFgTrialBalAdj.Rows - 1 'start from row where sch. no. is there.
            ' The scan ends early at the first row whose column 11 value evaluates to 8; the child
            ' loop stops on the same value test.
            If (Val(Trim(MSFgTrialBalAdj.TextMatrix(j, 11))) = 8) Then Exit For
            TBChkStr = Trim(MSFgTrialBalAdj.TextMatrix(j, 11))
            ' The dot count is the length lost when dots are removed; for example "5.2.3" has
            ' length 5, "523" has length 3, so dot_num is 2.
            tb_code_len = Len(TBChkStr)
            tb_code_dot_len = Len(Replace(TBChkStr, ".", ""))
            dot_num = tb_code_len - tb_code_dot_len
            ' Only one-dot codes start a group here; deeper rows are reached through the child
            ' loop that follows an accepted heading.
            If dot_num = 1 Then
                ' Group state from the previous heading must not leak into this one, so the
                ' total-move flag and the target row start cleared.
                bal_del_flag = False
                grp_begin_row = 0
                ' Because And binds before Or, a row passes either when its dest_col1 text equals
                ' the description case-insensitively and at least one of columns 8, 9, 1 or 2 is
                ' non-blank, or unconditionally in GrpNature-only mode.
                If UCase(Trim(MSFgTrialBalAdj.TextMatrix(j, dest_col1))) = UCase(str_descrp) And ((Trim(MSFgTrialBalAdj.TextMatrix(j, 8)) <> "") Or (Trim(MSFgTrialBalAdj.TextMatrix(j, 9)) <> "") Or (Trim(MSFgTrialBalAdj.TextMatrix(j, 1)) <> "") Or (Trim(MSFgTrialBalAdj.TextMatrix(j, 2)) <> "")) Or common_arg_stored = True Then
                    excess_child_flag = False
                    ' Both options are re-read from the design row for each accepted row.
                    ' str_show_neg carries HIDEHEAD, and str_neg_amt carries SHOWNEGATIVE, whose
                    ' value "LESS" triggers the negative-account handling for children.
                    str_show_neg = getArgColVal("HIDEHEAD", Trim(MsfgPL.TextMatrix(PL_row, dsg_Argcol)))
                    str_neg_amt = getArgColVal("SHOWNEGATIVE", Trim(MsfgPL.TextMatrix(PL_row, dsg_Argcol)))
                    If group_nature_flag = True Then
                        ' The row's own argument under the AffectGRP key defaults to "NO" when
                        ' blank, so a TLYARG value of NO also matches rows that carry no such
                        ' argument.
                        condArgument = getArgColVal(AffectGRP, Trim(MSFgTrialBalAdj.TextMatrix(j, 21)))
                        If condArgument = "" Then
                            condArgument = "NO"
                        End If
                        ' Nature "I" requires the row code to start with "5", and "E" requires
                        ' "6". Any other nature leaves curr_prev_sign unchanged.
                        If str_group_grp_nature = "I" Then
                            curr_prev_sign = "5"
                        ElseIf str_group_grp_nature = "E" Then
                            curr_prev_sign = "6"
                        End If
                        ' All three must hold: the argument matches TLYARG, the first code
                        ' character matches the nature, and the row text is not the rounding line.
                        If UCase(condArgument) = UCase(str_tly_arg) And Mid(Trim(MSFgTrialBalAdj.TextMatrix(j, 11)), 1, 1) = curr_prev_sign And UCase(Trim(MSFgTrialBalAdj.TextMatrix(j, 4))) <> UCase("Rounding off difference") Then
                            set_sch_chk = True
                            ' main_descr saves the searched description and str_descrp takes the
                            ' row's column 4 text, which is written as the heading; the saved
                            ' value is restored near the end of the group.
                            main_descr = str_descrp
                            str_descrp = Trim(MSFgTrialBalAdj.TextMatrix(j, 4))
                        Else
                            set_sch_chk = False
                        End If
                    Else
                        If (main_desc_flag = True) Then
                            ' In MainDesc mode the first description-matching row whose column 20
                            ' differs from the nature ends the whole scan, not just this row.
                            If Trim(MSFgTrialBalAdj.TextMatrix(j, 20)) = UCase(str_group_grp_nature) Then
                                set_sch_chk = True
                            Else
                                set_sch_chk = False
                                Exit For
                            End If
                        ElseIf not_main_desc_flag = True Then
                            ' NotMainDesc mode excludes the named description and the
                            ' opening-balance line, then accepts rows whose column 20 equals the
                            ' nature.
                            If UCase(str_NotMainDesc) = UCase(Trim(MSFgTrialBalAdj.TextMatrix(j, 4))) Or UCase(Trim(MSFgTrialBalAdj.TextMatrix(j, 4))) = UCase("P&L A/c (Opening Balance)") Then
                                set_sch_chk = False
                            Else
                                If UCase(Trim(MSFgTrialBalAdj.TextMatrix(j, 20))) = UCase(str_group_grp_nature) Then
                                    set_sch_chk = True
                                    main_descr = str_descrp
                                    str_descrp = Trim(MSFgTrialBalAdj.TextMatrix(j, 4))
                                Else
                                    set_sch_chk = False
                                End If
                            End If
                        ElseIf common_arg_stored = True Then
                            If str_group_grp_nature = "I" Then
                                curr_prev_sign = "5"
                            ElseIf str_group_grp_nature = "E" Then
                                curr_prev_sign = "6"
                            End If
                            ' GrpNature-only mode accepts rows with the nature's code prefix
                            ' unless AvoidCurrentReservedName flags the row's column 22 text
                            ' against the NotRes list.
                            If Mid(Trim(MSFgTrialBalAdj.TextMatrix(j, 11)), 1, 1) = curr_prev_sign Then
                                If AvoidCurrentReservedName(MSFgTrialBalAdj.TextMatrix(j, 22), str_NotRes) Then
                                    set_sch_chk = False
                                Else
                                    main_descr = str_descrp
                                    str_descrp = Trim(MSFgTrialBalAdj.TextMatrix(j, 4))
                                    set_sch_chk = True
                                End If
                            Else
                                set_sch_chk = False
                            End If
                        Else
                            ' Plain description match. In MATCHDESC mode main_descr already holds
                            ' the MainDesc value, so it is not overwritten.
                            set_sch_chk = True
                            If change_main_descr_flag = False Then
                                main_descr = str_descrp
                            End If
                            str_descrp = Trim(MSFgTrialBalAdj.TextMatrix(j, 4))
                        End If
                    End If


                    ' HIDEHEAD survives only for the row whose text equals the caller's original
                    ' description, when column 18 is "Y" and a suitable direct child follows;
                    ' every other row turns it off.
                    If str_show_neg = "YES" Then 'this option is used to don't print any heading which have not any child to print.
                        'This part is used to place the Posted Amount Before ZERO Amount
                        If UCase(Trim(MSFgTrialBalAdj.TextMatrix(j, 4))) = UCase(Trim(OrigDescr)) And Trim(OrigDescr) <> "" Then
                            str_show_neg = "NO"
                            temp = MSFgTrialBalAdj.TextMatrix(j, 11)
                            If UCase(Trim(MSFgTrialBalAdj.TextMatrix(j, 18))) = "Y" Then
                                For RowSearch = j + 1 To MSFgTrialBalAdj.Rows - 1
                                    If Mid(MSFgTrialBalAdj.TextMatrix(RowSearch, 11), 1, InStrRev(MSFgTrialBalAdj.TextMatrix(RowSearch, 11), ".")) = temp + "." Then
                                        ' The child's dot count must not exceed mainCol to count.
                                        If Len(Trim(MSFgTrialBalAdj.TextMatrix(RowSearch, 11))) - Len(Replace(Trim(MSFgTrialBalAdj.TextMatrix(RowSearch, 11)), ".", "")) <= mainCol Then
                                            ' The custom-schedule options are read from heading
                                            ' row j, not from the child, so for a given heading
                                            ' this test gives the same answer for every child.
                                            If UCase(getArgColVal(CUSTSCH, Trim(MSFgTrialBalAdj.TextMatrix(j, 21)))) <> "YES" And UCase(getArgColVal(SCHCUSTNOPRINT, Trim(MSFgTrialBalAdj.TextMatrix(j, 21)))) <> "YES" Then
                                                str_show_neg = "YES"
                                                Exit For
                                            End If
                                        End If
                                    Else
                                        Exit For
                                    End If
                                Next
                            End If
                        Else
                            str_show_neg = "NO"
                        End If
                    End If



                    ' Any result other than -1 turns hiding off, so a heading stays hidden only
                    ' when CheckForCurYearChild returns -1 for row j.
                    If (str_show_neg = "YES") Then
                        'This Function Returns -1 if some Amout is posted in childs...Other wise returns the Starting Row of the PL/BS section
                        If Not CheckForCurYearChild(MSFgTrialBalAdj, j, dot_num) = -1 Then
                            str_show_neg = "NO"
                        End If
                    End If

                    If set_sch_chk = True Then
                        ' Only the first accepted group of a section searches for a start row; a
                        ' caller passing a non-zero strt_sec skips this search.
                        If strt_sec = 0 Then
                            ' There is no Exit For, so strt_sec ends as the last row index when
                            ' that last row is fully blank, and 0 otherwise. grp_begin_row ends as
                            ' the last fully blank row seen.
                            For i_index = heading_row To MsfgPL.Rows - 1
                                blank_row_flag = 0
                                ' A row counts as blank only when every column is empty after
                                ' trimming; the first non-empty cell stops the column loop.
                                For col_idx = 0 To MsfgPL.Cols - 1
                                    If Trim(MsfgPL.TextMatrix(i_index, col_idx)) = "" Then
                                        blank_row_flag = 1
                                    Else
                                        blank_row_flag = 0
                                        Exit For
                                    End If
                                Next col_idx
                                If blank_row_flag = 1 Then
                                    strt_sec = i_index
                                    grp_begin_row = i_index
                                Else
                                    strt_sec = 0
                                End If
                            Next i_index
                            ' Example: with 10 rows and a non-blank last row, strt_sec becomes 10
                            ' and AddItem makes row 10 the new blank row. With the heading hidden
                            ' no row is added, and strt_sec stays one past the end, which the next
                            ' test handles.
                            If strt_sec = 0 Then
                                strt_sec = MsfgPL.Rows
                                If Not str_show_neg = "YES" Then
                                    MsfgPL.AddItem("")
                                End If
                            End If
                        End If
                        ' strt_sec past the end happens only when no row was added; grp_begin_row
                        ' then takes the last existing row.
                        If strt_sec > MsfgPL.Rows - 1 Then
                            If Not str_show_neg = "YES" Then
                                MsfgPL.AddItem("")
                            End If
                            grp_begin_row = MsfgPL.Rows - 1
                        Else
                            ' Looks for the first row with empty description, main amount and
                            ' index cells. When the heading is hidden the row above is used, so
                            ' the first child, written one row lower, lands in the free row.
                            For i_index = strt_sec To MsfgPL.Rows - 1
                                If Trim(MsfgPL.TextMatrix(i_index, dest_col)) = "" And Trim(MsfgPL.TextMatrix(i_index, main_amt_col)) = "" And Trim(MsfgPL.TextMatrix(i_index, tbindex_col)) = "" Then
                                    If str_show_neg = "YES" Then
                                        grp_begin_row = i_index - 1
                                    Else
                                        grp_begin_row = i_index
                                    End If
                                    Exit For
                                End If
                            Next i_index
                            ' If no free row was found, a row is appended, unless the heading is
                            ' hidden.
                            If grp_begin_row = 0 Then
                                If Not str_show_neg = "YES" Then
                                    MsfgPL.AddItem("")
                                End If
                                grp_begin_row = MsfgPL.Rows - 1
                            End If
                        End If
                        ' MATCHDESC mode goes back to the MainDesc text, because the default
                        ' branch replaced str_descrp with the row text.
                        If change_main_descr_flag = True Then
                            str_descrp = main_descr
                        End If
                        share_sch_num_flag = False
                        If change_main_descr_flag = False Then
                            ' Section names without "P & L" are added once, case-insensitively;
                            ' for example an empty heading_string and sec_name "Income" give
                            ' "Income,".
                            If InStr(1, UCase(sec_name), "P & L") = 0 Then
                                If InStr(1, heading_string, UCase(sec_name), vbTextCompare) = 0 Then
                                    heading_string = heading_string & sec_name & ","
                                End If
                            End If
                            ' "DR" reads column 8 minus 9 and column 1 minus 2, and "CR" swaps
                            ' each pair. For example, column 8 "1,200" and column 9 "500" give 700
                            ' for DR and -700 for CR; the CR result also sets NegAmount.
                            If UCase(Trim(MsfgPL.TextMatrix(PL_row, dsg_targetnamecol))) = "DR" Then
                                dr_amt_col = 8
                                cr_amt_col = 9
                                dr_col = 1
                                cr_col = 2
                            ElseIf UCase(Trim(MsfgPL.TextMatrix(PL_row, dsg_targetnamecol))) = "CR" Then
                                dr_amt_col = 9
                                cr_amt_col = 8
                                dr_col = 2
                                cr_col = 1
                            End If
                            dr_amt = Trim(MSFgTrialBalAdj.TextMatrix(j, dr_amt_col))
                            dr_amt = Replace(dr_amt, ",", "")
                            cr_amt = Trim(MSFgTrialBalAdj.TextMatrix(j, cr_amt_col))
                            cr_amt = Replace(cr_amt, ",", "")
                            ' Commas are removed before Val, so blank cells count as 0 and grouped
                            ' digits parse fully.
                            Tb_Amt_Diff = CStr(Val(dr_amt) - Val(cr_amt))
                            PLAmount = CStr(Val(Replace(MSFgTrialBalAdj.TextMatrix(j, dr_col), ",", "")) - Val(Replace(MSFgTrialBalAdj.TextMatrix(j, cr_col), ",", "")))
                            ' When both differences are zero the heading is dropped: set_sch_chk
                            ' turns False and nothing further is written for this row.
                            If Val(Tb_Amt_Diff) <> 0 Or Val(PLAmount) <> 0 Then
                                ' A hidden heading writes nothing, but a negative difference still
                                ' sets NegAmount.
                                If Not str_show_neg = "YES" Then
                                    MsfgPL.TextMatrix(grp_begin_row, main_amt_col) = Tb_Amt_Diff
                                    MsfgPL.TextMatrix(grp_begin_row, pl_prev_amt_col) = PLAmount
                                    share_sch_num_flag = True
                                    If UCase(Trim(sec_name)) = "P & L APPROPRIATION" Then
                                        ' The appropriation tag goes in front of any text already
                                        ' in the argument cell.
                                        MsfgPL.TextMatrix(grp_begin_row, argscanStart) = "#PLAPPSEC$" + _
                                                    "P & L APPROPRIATION" + _
                                                    "|" + MsfgPL.TextMatrix(grp_begin_row, argscanStart)
                                    End If
                                    ' Passes row j and argument column 21 together with the target
                                    ' row and column.
                                    Call CallCheckAndAddArgumentsToBS(MSFgTrialBalAdj, MsfgPL, j, 21, grp_begin_row, argscanStart)
                                End If
                                If CDbl(Tb_Amt_Diff) < 0 Then
                                    NegAmount = True
                                End If
                            Else
                                set_sch_chk = False
                            End If
                        Else
                            ' MATCHDESC mode writes no heading amount; it only fixes the column
                            ' pairing used for its children.
                            If UCase(str_MatchCol) = "DR" Then
                                dr_amt_col = 8
                                cr_amt_col = 9
                                dr_col = 1
                                cr_col = 2
                            ElseIf UCase(str_MatchCol) = "CR" Then
                                dr_amt_col = 9
                                cr_amt_col = 8
                                dr_col = 2
                                cr_col = 1
                            End If
                        End If

                        If set_sch_chk = True Then
                            If change_main_descr_flag = False Then
                                If str_show_neg <> "YES" Then
                                    ' frst_blnk_row records the heading row so the group total can
                                    ' later be moved away from it.
                                    MsfgPL.TextMatrix(grp_begin_row, dest_col) = str_descrp
                                    frst_blnk_row = grp_begin_row
                                    ' Tags use the "#KEY$value|" form; the heading's NARRTEXT and
                                    ' NARROPT are read back from this cell when the group closes.
                                    MsfgPL.TextMatrix(grp_begin_row, argscanStart) = MsfgPL.TextMatrix(grp_begin_row, argscanStart) + "#NARRTEXT$" + getArgColVal("NARRTEXT", MSFgTrialBalAdj.TextMatrix(j, 21)) + "|"
                                    MsfgPL.TextMatrix(grp_begin_row, argscanStart) = MsfgPL.TextMatrix(grp_begin_row, argscanStart) + "#NARROPT$" + getArgColVal("NARROPT", MSFgTrialBalAdj.TextMatrix(j, 21)) + "|"

                                    MsfgPL.TextMatrix(grp_begin_row, tbindex_col) = Trim(MSFgTrialBalAdj.TextMatrix(j, 11))
                                End If
                                ' A heading accepted here makes the result False even when it is
                                ' hidden and nothing is written.
                                PL_search_TB = False
                                excess_child_flag = False
                                ' Rows marked CUSTSCH or SCHCUSTNOPRINT count as excess children,
                                ' which suppresses the narration branch below and forces schedule
                                ' handling later.
                                If UCase(getArgColVal(CUSTSCH, Trim(MSFgTrialBalAdj.TextMatrix(j, 21)))) = "YES" Or UCase(getArgColVal(SCHCUSTNOPRINT, Trim(MSFgTrialBalAdj.TextMatrix(j, 21)))) = "YES" Then
                                    excess_child_flag = True
                                End If
                                ' Narration is added directly when the design row is not a "G"
                                ' group, when column 18 is "N", or when the level is below mainCol
                                ' and the row is not an excess child.
                                If (Not UCase(Trim(MsfgPL.TextMatrix(PL_row, dsg_typecol))) = "G") Or MSFgTrialBalAdj.TextMatrix(j, 18) = "N" Or (dot_num < mainCol And Not excess_child_flag) Then
                                    If str_show_neg <> "YES" Then
                                        Call AddNarrationPL(MsfgPL, getArgColVal("NARRTEXT", MSFgTrialBalAdj.TextMatrix(j, 21)), getArgColVal("NARROPT", MSFgTrialBalAdj.TextMatrix(j, 21)), grp_begin_row, "", Trim(MSFgTrialBalAdj.TextMatrix(j, 11)), dest_col, change_main_descr_flag, str_show_neg, "Y", True)
                                    End If
                                    ' Rows whose index contains "*N" follow the heading; they are
                                    ' skipped so later writes start after them.
                                    For org = grp_begin_row + 1 To MsfgPL.Rows - 1
                                        If InStr(1, MsfgPL.TextMatrix(org, tbindex_col), "*N") > 0 Then
                                            grp_begin_row = grp_begin_row + 1
                                        Else
                                            Exit For
                                        End If
                                    Next
                                    excess_child_flag = False
                                End If
                            End If
                            ' Recomputed for the same row j, so dot_num keeps its earlier value.
                            TBChkStr = Trim(MSFgTrialBalAdj.TextMatrix(j, 11))
                            tb_code_len = Len(TBChkStr)
                            tb_code_dot_len = Len(Replace(TBChkStr, ".", ""))
                            dot_num = tb_code_len - tb_code_dot_len
                            If UCase(Trim(MsfgPL.TextMatrix(PL_row, dsg_typecol))) = "G" Then
                                ' Only a visible, non-MATCHDESC heading arms the total move, and
                                ' each such heading restarts the child count.
                                If dot_num = 1 And Not change_main_descr_flag Then
                                    If str_show_neg <> "YES" Then
                                        bal_del_flag = True
                                        bal_found_at_row = frst_blnk_row
                                    End If
                                    tot_index = 0
                                End If
                                If UCase(getArgColVal(CUSTSCH, Trim(MSFgTrialBalAdj.TextMatrix(j, 21)))) = "YES" Or UCase(getArgColVal(SCHCUSTNOPRINT, Trim(MSFgTrialBalAdj.TextMatrix(j, 21)))) = "YES" Then
                                    excess_child_flag = True
                                End If
                                ' Children are listed below the heading when its level is under
                                ' mainCol and it is not an excess child, or always in MATCHDESC
                                ' mode.
                                If (dot_num < mainCol And Not excess_child_flag) Or change_main_descr_flag Then
                                    org = CheckForCurYearChild(MSFgTrialBalAdj, j, dot_num)
                                    ' A result other than -1 skips the child listing; since Next j
                                    ' adds 1, the scan resumes at the row after org.
                                    If org <> -1 And Not change_main_descr_flag Then
                                        'org returns starting row index of PL/BS  if no child has amount start
                                        j = org
                                    Else
                                        ' Walks the rows below the heading and lists its deeper
                                        ' children.
                                        For i_index = j + 1 To MSFgTrialBalAdj.Rows - 1
                                            excess_child_flag = False
                                            ' Moves grp_begin_row past rows that already carry an
                                            ' index, so a new child never overwrites one.
                                            For org = grp_begin_row + 1 To MsfgPL.Rows - 1
                                                If Trim(MsfgPL.TextMatrix(org, tbindex_col)) <> "" Then
                                                    grp_begin_row = grp_begin_row + 1
                                                Else
                                                    Exit For
                                                End If
                                            Next org
                                            If check_condition_cdbl(8, Trim(MSFgTrialBalAdj.TextMatrix(i_index, 11)), "EQUAL") Then
                                                Exit For
                                            Else
                                                ' dr_amt temporarily holds the child's code text,
                                                ' which is used only to count its dots.
                                                dr_amt = Trim(MSFgTrialBalAdj.TextMatrix(i_index, 11))
                                                tb_code_len = Len(dr_amt)
                                                tb_code_dot_len = Len(Replace(dr_amt, ".", ""))
                                                child_dot_num = tb_code_len - tb_code_dot_len
                                                If UCase(getArgColVal(CUSTSCH, Trim(MSFgTrialBalAdj.TextMatrix(i_index, 21)))) = "YES" Or UCase(getArgColVal(SCHCUSTNOPRINT, Trim(MSFgTrialBalAdj.TextMatrix(i_index, 21)))) = "YES" Then
                                                    excess_child_flag = True
                                                End If
                                                ' A child at or above the heading's level ends the
                                                ' group.
                                                If dot_num <= mainCol Then
                                                    If child_dot_num <= dot_num Then
                                                        Exit For
                                                    Else
                                                        ' In MATCHDESC mode a child qualifies only according
                                                        ' to its amount cells; otherwise every deeper row
                                                        ' qualifies.
                                                        If change_main_descr_flag Then
                                                            If Trim(MSFgTrialBalAdj.TextMatrix(i_index, dr_amt_col)) <> "" Or Trim(MSFgTrialBalAdj.TextMatrix(i_index, cr_amt_col)) = "" And Trim(MSFgTrialBalAdj.TextMatrix(i_index, dr_col)) <> "" Then
                                                                excess_child_flag_2 = True
                                                            Else
                                                                excess_child_flag_2 = False
                                                            End If
                                                        Else
                                                            excess_child_flag_2 = True
                                                        End If
                                                        If excess_child_flag_2 = True Then
                                                            ' Counts every qualifying child, including those
                                                            ' whose amounts turn out to be zero.
                                                            tot_index = tot_index + 1
                                                            dr_amt = Trim(MSFgTrialBalAdj.TextMatrix(i_index, dr_amt_col))
                                                            dr_amt = Replace(dr_amt, ",", "")
                                                            cr_amt = Trim(MSFgTrialBalAdj.TextMatrix(i_index, cr_amt_col))
                                                            cr_amt = Replace(cr_amt, ",", "")
                                                            Tb_Amt_Diff = CStr(Val(dr_amt) - Val(cr_amt))
                                                            PLAmount = CStr(Val(Replace(MSFgTrialBalAdj.TextMatrix(i_index, dr_col), ",", "")) - Val(Replace(MSFgTrialBalAdj.TextMatrix(i_index, cr_col), ",", "")))
                                                            ' Children with both differences zero get no row.
                                                            If Val(Tb_Amt_Diff) <> 0 Or Val(PLAmount) <> 0 Then
                                                                If change_main_descr_flag = False Then
                                                                    ' Each written child takes the next row, and a row
                                                                    ' is appended when the grid is full.
                                                                    If grp_begin_row + 1 > MsfgPL.Rows - 1 Then
                                                                        MsfgPL.AddItem("")
                                                                        grp_begin_row = MsfgPL.Rows - 1
                                                                    Else
                                                                        grp_begin_row = grp_begin_row + 1
                                                                    End If
                                                                Else
                                                                    ' With MATCHCOL set, the first child reuses the
                                                                    ' current row, and clearing str_MatchCol below makes
                                                                    ' each later child advance.
                                                                    If str_MatchCol = "" Then
                                                                        If grp_begin_row + 1 > MsfgPL.Rows - 1 Then
                                                                            MsfgPL.AddItem("")
                                                                            grp_begin_row = MsfgPL.Rows - 1
                                                                        Else
                                                                            grp_begin_row = grp_begin_row + 1
                                                                        End If
                                                                    End If
                                                                    ' A leading "To" or "By" (any case) plus one
                                                                    ' character is removed in MSFgTrialBalAdj itself;
                                                                    ' for example "To Salary" becomes "Salary", and
                                                                    ' later reads see the shortened text.
                                                                    If InStr(1, Trim(MSFgTrialBalAdj.TextMatrix(i_index, 4)), "To", vbTextCompare) = 1 Then
                                                                        MSFgTrialBalAdj.TextMatrix(i_index, 4) = Mid(Trim(MSFgTrialBalAdj.TextMatrix(i_index, 4)), 4)
                                                                    ElseIf InStr(1, Trim(MSFgTrialBalAdj.TextMatrix(i_index, 4)), "By", vbTextCompare) = 1 Then
                                                                        MSFgTrialBalAdj.TextMatrix(i_index, 4) = Mid(Trim(MSFgTrialBalAdj.TextMatrix(i_index, 4)), 4)
                                                                    End If
                                                                    PL_search_TB = False

                                                                    str_MatchCol = ""
                                                                End If
                                                                ' Recomputes the same difference; PLAmount keeps the
                                                                ' value from the child test above.
                                                                dr_amt = Trim(MSFgTrialBalAdj.TextMatrix(i_index, dr_amt_col))
                                                                dr_amt = Replace(dr_amt, ",", "")
                                                                cr_amt = Trim(MSFgTrialBalAdj.TextMatrix(i_index, cr_amt_col))
                                                                cr_amt = Replace(cr_amt, ",", "")
                                                                Tb_Amt_Diff = CStr(Val(dr_amt) - Val(cr_amt))
                                                                If Val(Tb_Amt_Diff) <> 0 Or Val(PLAmount) <> 0 Then
                                                                    ' Visible, normal groups put child amounts in
                                                                    ' pl_amt_col; MATCHDESC or a hidden heading puts
                                                                    ' them in main_amt_col.
                                                                    If Not change_main_descr_flag And Not str_show_neg = "YES" Then
                                                                        MsfgPL.TextMatrix(grp_begin_row, pl_amt_col) = Tb_Amt_Diff
                                                                    Else
                                                                        If change_main_descr_flag Or str_show_neg = "YES" Then
                                                                            MsfgPL.TextMatrix(grp_begin_row, main_amt_col) = Tb_Amt_Diff
                                                                        End If
                                                                    End If
                                                                    If UCase(Trim(sec_name)) = "P & L APPROPRIATION" Then
                                                                        MsfgPL.TextMatrix(grp_begin_row, argscanStart) = "#PLAPPSEC$" + _
                                                                            "P & L APPROPRIATION" + _
                                                                            "|" + MsfgPL.TextMatrix(grp_begin_row, argscanStart)
                                                                    End If
                                                                    MsfgPL.TextMatrix(grp_begin_row, pl_prev_amt_col) = PLAmount
                                                                    ' Remembers the latest child row as the target for
                                                                    ' the group total.
                                                                    last_pl_index = grp_begin_row
                                                                    If CDbl(Tb_Amt_Diff) < 0 Then
                                                                        NegAmount = True
                                                                    End If

                                                                    Call CallCheckAndAddArgumentsToBS(MSFgTrialBalAdj, MsfgPL, i_index, 21, grp_begin_row, argscanStart)
                                                                Else
                                                                    set_sch_chk = False
                                                                End If
                                                                If set_sch_chk = True Then
                                                                    tb_code_len = 0
                                                                    cr_amt = ""
                                                                    If Not change_main_descr_flag And Not str_show_neg = "YES" Then
                                                                        ' Indents by two spaces per dot in visible, normal
                                                                        ' groups; for example a child_dot_num of 2 gives
                                                                        ' four spaces.
                                                                        Do While tb_code_len < child_dot_num
                                                                            cr_amt = cr_amt & "  "
                                                                            tb_code_len = tb_code_len + 1
                                                                        Loop
                                                                    End If
                                                                    MsfgPL.TextMatrix(grp_begin_row, argscanStart) = MsfgPL.TextMatrix(grp_begin_row, argscanStart) + "#NARRTEXT$" + getArgColVal("NARRTEXT", MSFgTrialBalAdj.TextMatrix(i_index, 21)) + "|"
                                                                    MsfgPL.TextMatrix(grp_begin_row, argscanStart) = MsfgPL.TextMatrix(grp_begin_row, argscanStart) + "#NARROPT$" + getArgColVal("NARROPT", MSFgTrialBalAdj.TextMatrix(i_index, 21)) + "|"

                                                                    MsfgPL.TextMatrix(grp_begin_row, dest_col) = cr_amt + Trim(MSFgTrialBalAdj.TextMatrix(i_index, 4))
                                                                    MsfgPL.TextMatrix(grp_begin_row, tbindex_col) = Trim(MSFgTrialBalAdj.TextMatrix(i_index, 11))
                                                                    ' The child's own column 18 value is passed, unlike
                                                                    ' the heading calls, which pass "Y".
                                                                    Call AddNarrationPL(MsfgPL, getArgColVal("NARRTEXT", MSFgTrialBalAdj.TextMatrix(i_index, 21)), getArgColVal("NARROPT", MSFgTrialBalAdj.TextMatrix(i_index, 21)), grp_begin_row, cr_amt, Trim(MSFgTrialBalAdj.TextMatrix(i_index, 11)), dest_col, change_main_descr_flag, str_show_neg, MSFgTrialBalAdj.TextMatrix(i_index, 18), True)
                                                                    ' A child at exactly mainCol depth, or an excess
                                                                    ' child, with column 18 "Y" either jumps ahead or
                                                                    ' gets its own schedule.
                                                                    If child_dot_num = mainCol Or excess_child_flag Then
                                                                        If UCase(Trim(MSFgTrialBalAdj.TextMatrix(i_index, 18))) = "Y" Then
                                                                            org = CheckForCurYearChild(MSFgTrialBalAdj, i_index, child_dot_num)
                                                                            'org returns starting row index of PL/BS  if no child has amount start
                                                                            If org <> -1 Then
                                                                                ' A result other than -1 jumps the child loop; Next
                                                                                ' then continues from the row after org.
                                                                                i_index = org
                                                                            Else
                                                                                ' Each new schedule takes the next number, shown
                                                                                ' bold and centred in the schedule column and stored
                                                                                ' in pl_org_sch_col.
                                                                                Sch_num = Sch_num + 1
                                                                                MsfgPL.Row = grp_begin_row
                                                                                MsfgPL.Col = pl_sch_col
                                                                                MsfgPL.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignCenterCenter
                                                                                MsfgPL.CellFontBold = True
                                                                                cr_amt = ""
                                                                                MsfgPL.TextMatrix(grp_begin_row, pl_org_sch_col) = CStr(Sch_num)
                                                                                ' PL_BS_Sch returns the row the child loop continues
                                                                                ' from.
                                                                                i_index = PL_BS_Sch(i_index, Sch_num, "P&L", Trim(MsfgPL.TextMatrix(PL_row, dsg_targetnamecol)), Tb_Amt_Diff, str_neg_amt, PLAmount)
                                                                            End If
                                                                        End If
                                                                    End If
                                                                    ' After the negative-account handling, last_pl_index
                                                                    ' is reset to the lowest row whose index is
                                                                    ' non-blank and has no "*".
                                                                    If str_neg_amt = "LESS" Then
                                                                        Call HandleNegativeAccountInBSPL(MsfgPL, dest_col, grp_begin_row, Tb_Amt_Diff, "PL", Trim(MSFgTrialBalAdj.TextMatrix(i_index, 11)))
                                                                        For org = MsfgPL.Rows - 1 To 0 Step -1
                                                                            If Not Trim(MsfgPL.TextMatrix(org, tbindex_col)) = "" And InStr(1, MsfgPL.TextMatrix(org, tbindex_col), "*") = 0 Then
                                                                                last_pl_index = org
                                                                                Exit For
                                                                            End If
                                                                        Next org
                                                                    End If
                                                                    ' The first child of a visible group marks the
                                                                    ' heading: the cells from the prefix column to the
                                                                    ' amount column are recoloured, "#ISGRP$YES|" is
                                                                    ' appended and the previous amount is cleared.
                                                                    If bal_del_flag = True And tot_index = 1 Then
                                                                        MsfgPL.Row = bal_found_at_row
                                                                        MsfgPL.Col = PL_pref_col
                                                                        MsfgPL.ColSel = pl_amt_col
                                                                        ' flexFillRepeat applies the colour to every cell
                                                                        ' from Col to ColSel in the row.
                                                                        MsfgPL.FillStyle = wingridCAERPV1.FlexFillStyleConstants.flexFillRepeat
                                                                        MsfgPL.CellForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)

                                                                        MsfgPL.TextMatrix(bal_found_at_row, argscanStart) = MsfgPL.TextMatrix(bal_found_at_row, argscanStart) + "#ISGRP$" + "YES" + "|"
                                                                        MsfgPL.TextMatrix(bal_found_at_row, pl_prev_amt_col) = ""
                                                                    End If
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                Else
                                                    'Ends the Loop if amount in PL/BL sec. is searched In earlier
                                                    If Not (child_dot_num > dot_num) Then
                                                        If bal_del_flag = True And Not grp_begin_row = bal_found_at_row And tot_index > 0 Then
                                                            MsfgPL.TextMatrix(last_pl_index, main_amt_col) = MsfgPL.TextMatrix(bal_found_at_row, main_amt_col)
                                                            MsfgPL.TextMatrix(bal_found_at_row, main_amt_col) = ""
                                                            If tot_index = 1 Then
                                                                MsfgPL.TextMatrix(last_pl_index, pl_amt_col) = ""
                                                            End If
                                                            MsfgPL.TextMatrix(last_pl_index, argscanStart) = MsfgPL.TextMatrix(last_pl_index, argscanStart) + "#TOTAL$" + "GRP" + "|" & "#TOTALCOLUMN$" & pl_amt_col & "|"
                                                            If bal_del_flag = True And MsfgPL.TextMatrix(bal_found_at_row, pl_org_sch_col) = "" Then
                                                                Call AddNarrationPL(MsfgPL, getArgColVal("NARRTEXT", MsfgPL.TextMatrix(bal_found_at_row, argscanStart)), getArgColVal("NARROPT", MsfgPL.TextMatrix(bal_found_at_row, argscanStart)), grp_begin_row, "", Trim(MsfgPL.TextMatrix(bal_found_at_row, tbindex_col)), dest_col, change_main_descr_flag, str_show_neg, "Y", False)
                                                            End If
                                                            bal_del_flag = False
                                                            MsfgPL.Row = grp_begin_row
                                                            MsfgPL.Col = main_amt_col
                                                            MsfgPL.CellFontBold = True
                                                        End If
                                                        Exit For
                                                    End If
                                                End If
                                            End If
                                        Next i_index
                                    End If
                                Else
                                    ' Headings not expanded above get narration, then either a
                                    ' jump or a schedule, when column 18 is "Y" and the level
                                    ' reaches mainCol or the row is an excess child.
                                    If (dot_num >= mainCol Or excess_child_flag) And UCase(Trim(MSFgTrialBalAdj.TextMatrix(j, 18))) = "Y" Then
                                        Call AddNarrationPL(MsfgPL, getArgColVal("NARRTEXT", MSFgTrialBalAdj.TextMatrix(j, 21)), getArgColVal("NARROPT", MSFgTrialBalAdj.TextMatrix(j, 21)), grp_begin_row, "", Trim(MSFgTrialBalAdj.TextMatrix(j, 11)), dest_col, change_main_descr_flag, str_show_neg, "Y", True)
                                        org = CheckForCurYearChild(MSFgTrialBalAdj, j, dot_num)
                                        'org returns starting row index of PL/BS  if no child has amount start
                                        If org <> -1 Then
                                            j = org
                                        Else
                                            Sch_num = Sch_num + 1
                                            MsfgPL.Row = grp_begin_row
                                            MsfgPL.Col = pl_sch_col
                                            MsfgPL.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignCenterCenter
                                            MsfgPL.CellFontBold = True
                                            cr_amt = ""
                                            MsfgPL.TextMatrix(grp_begin_row, pl_org_sch_col) = CStr(Sch_num)
                                            ' j continues from the row PL_BS_Sch returns, so the
                                            ' rows it handled are not rescanned.
                                            j = PL_BS_Sch(j, Sch_num, "P&L", Trim(MsfgPL.TextMatrix(PL_row, dsg_targetnamecol)), Tb_Amt_Diff, str_neg_amt, PLAmount)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                        ' Moves grp_begin_row past every filled row so the closing steps refer to
                        ' the end of the group.
                        For org = grp_begin_row + 1 To MsfgPL.Rows - 1
                            If Trim(MsfgPL.TextMatrix(org, tbindex_col)) <> "" Then
                                grp_begin_row = grp_begin_row + 1
                            Else
                                Exit For
                            End If
                        Next
                        ' Without REPEAT=YES the group is closed and the scan stops after this
                        ' first accepted heading.
                        If UCase(strDefRepeat) <> "YES" Then
                            ' Closing a group with children moves the heading's main amount onto
                            ' the last child, clears it on the heading, and tags the child
                            ' "#TOTAL$GRP|#TOTALCOLUMN$" followed by the pl_amt_col number.
                            If bal_del_flag = True And Not grp_begin_row = bal_found_at_row And tot_index > 0 Then
                                MsfgPL.TextMatrix(last_pl_index, main_amt_col) = MsfgPL.TextMatrix(bal_found_at_row, main_amt_col)
                                MsfgPL.TextMatrix(bal_found_at_row, main_amt_col) = ""
                                If tot_index = 1 Then
                                    MsfgPL.TextMatrix(last_pl_index, pl_amt_col) = ""
                                End If
                                MsfgPL.TextMatrix(last_pl_index, argscanStart) = MsfgPL.TextMatrix(last_pl_index, argscanStart) + "#TOTAL$" + "GRP" + "|" & "#TOTALCOLUMN$" & pl_amt_col & "|"
                            End If
                            ' A heading without a schedule number gets its narration from the tags
                            ' stored on it earlier.
                            If bal_del_flag = True And MsfgPL.TextMatrix(bal_found_at_row, pl_org_sch_col) = "" Then
                                Call AddNarrationPL(MsfgPL, getArgColVal("NARRTEXT", MsfgPL.TextMatrix(bal_found_at_row, argscanStart)), getArgColVal("NARROPT", MsfgPL.TextMatrix(bal_found_at_row, argscanStart)), grp_begin_row, "", Trim(MsfgPL.TextMatrix(bal_found_at_row, tbindex_col)), dest_col, change_main_descr_flag, str_show_neg, "Y", False)
                            End If
                            bal_del_flag = False
                            Exit For
                        End If
                        ' With REPEAT, the search description is restored so later one-dot rows
                        ' are tested against the same text again.
                        If change_main_descr_flag Then
                            str_descrp = getArgColVal("MATCHDESC", Trim(MsfgPL.TextMatrix(PL_row, dsg_Argcol)))
                        Else
                            str_descrp = main_descr
                        End If
                        ' Same close as above, except that with more than one child the last
                        ' child's amount cell is also recoloured.
                        If bal_del_flag = True And Not grp_begin_row = bal_found_at_row And tot_index > 0 Then
                            MsfgPL.TextMatrix(last_pl_index, main_amt_col) = MsfgPL.TextMatrix(bal_found_at_row, main_amt_col)
                            If tot_index > 1 Then
                                MsfgPL.Row = last_pl_index
                                MsfgPL.Col = main_amt_col
                                MsfgPL.ColSel = main_amt_col
                                MsfgPL.CellForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
                            End If
                            MsfgPL.TextMatrix(bal_found_at_row, main_amt_col) = ""
                            If tot_index = 1 Then
                                MsfgPL.TextMatrix(last_pl_index, pl_amt_col) = ""
                            End If
                            MsfgPL.TextMatrix(last_pl_index, argscanStart) = MsfgPL.TextMatrix(last_pl_index, argscanStart) + "#TOTAL$" + "GRP" + "|" & "#TOTALCOLUMN$" & pl_amt_col & "|"
                        End If
                        If bal_del_flag = True And MsfgPL.TextMatrix(bal_found_at_row, pl_org_sch_col) = "" Then
                            Call AddNarrationPL(MsfgPL, getArgColVal("NARRTEXT", MsfgPL.TextMatrix(bal_found_at_row, argscanStart)), getArgColVal("NARROPT", MsfgPL.TextMatrix(bal_found_at_row, argscanStart)), grp_begin_row, "", Trim(MsfgPL.TextMatrix(bal_found_at_row, tbindex_col)), dest_col, change_main_descr_flag, str_show_neg, "Y", False)
                        End If
                        ' Cleared so a later group does not move this group's total again.
                        bal_del_flag = False
                    End If
                End If
            End If
        Next j
        ' end_sec is set only when a section start exists, and it then covers every row up to the
        ' grid's end.
        If Not strt_sec = 0 Then
            end_sec = MsfgPL.Rows - 1
        End If
        Exit Function
ErrHand:
        ' Logs the error text with the function name; execution then leaves the function.
        Call msglog(Err.Description & Space(10) & "PL_search_TB", False, True)
    End Function
End Class
