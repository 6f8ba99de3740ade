' Evaluates one formula function call and returns its result as text. The code first goes through
' ReplaceGlobVarInFormula. The trimmed, upper-cased text before the first "(" then picks a helper,
' which gets the rest of the text, usually from the "(" onward. A few branches set the shared
' in_subwindow flag, or swap frow for a while, before the shared grid lookups. Some branches read
' fixed grids on other forms instead of the grid passed in. Names with no match come back
' upper-cased and are logged, with a notice that steps up through CaseElseExecute_Error. Runtime
' errors are logged, and whatever retval held at that point is returned.
Partial Module ModProcessFormula

    ''' <summary>
    ''' Returns "" when a branch leaves retval unset, as PUTVAL does. Otherwise it returns the
    ''' helper's result unchanged; only the no-parenthesis path and the Case Else path upper-case
    ''' the text.
    ''' </summary>
    Private Function evaluate_functions(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal code As String) As String
        ' Any runtime error jumps to ErrHand, so callers never see an exception. A helper that
        ' throws gives back "" or the value retval held before the failure.
        On Error GoTo ErrHand


        Dim retval As String = ""

        ' An empty formula skips substitution, finds no "(" below, and comes back as UCase("") =
        ' "".
        If (code <> "") Then
            code = ReplaceGlobVarInFormula(code)
        End If


        Dim first_part As String
        Dim original_code As String
        Dim tempgrid As String

        ' Text with no "(" is not treated as a function call; "abc" simply comes back as "ABC".
        If (InStr(1, code, "(")) > 0 Then
            ' For "sumi(12)", InStr finds "(" at 5, so the first 4 characters give "SUMI". The
            ' fixed start positions in the branches below equal the name length plus one or two,
            ' so they expect the name to begin at the first character.
            first_part = UCase(Trim(Mid(code, 1, InStr(1, code, "(") - 1)))
        Else
            retval = UCase(code)
            Return retval
        End If

        ' first_part is already upper-cased, so names in the formula match whatever case they were
        ' written in.
        Select Case (first_part)
            Case "ADD"
                ' Mid from position 4 on "ADD(1,2)" starts at the "(", so the helper receives
                ' "(1,2)" with both parentheses.
                original_code = Mid(code, 4)
                retval = add_n_parameters(msfg1, original_code)
            Case "MSUMI"

                ' Sets in_subwindow to "sub" before the lookup. It is cleared again only when
                ' ay_First_part is 2018 or later, so for earlier values the flag stays "sub" for
                ' later calls.
                in_subwindow = "sub"
                ' Takes the text between "(" and the first ")". For "MSUMI(5)", ")" is at 8, so
                ' Mid(code, 7, 1) gives "5".
                original_code = Mid(code, 7, InStr(1, code, ")") - 7)
                retval = get_value_at_index(msfg1, original_code, False, False, "")

                If ay_First_part >= 2018 Then
                    in_subwindow = ""
                End If
            Case "SUMI"
                ' For "SUMI(12)", ")" is at 8, so Mid(code, 6, 2) gives "12". Unlike MSUMI, this
                ' branch leaves in_subwindow alone.
                original_code = Mid(code, 6, InStr(1, code, ")") - 6)
                retval = get_value_at_index(msfg1, original_code, False, False, "")
            Case "MULT"
                original_code = Mid(code, 5)
                retval = multiply_n_parameters(msfg1, original_code)
            Case "DIVIDE"
                original_code = Mid(code, 7)
                retval = division(msfg1, original_code)
            Case "ROUND"
                original_code = Mid(code, 6)
                retval = round_off(msfg1, original_code, False)

            Case "DTDIF"
                original_code = Mid(code, 6)
                retval = date_diff(msfg1, original_code)
            Case "IF"
                original_code = Mid(code, 3)
                retval = eval_if(msfg1, original_code)

            Case "ADV"
                original_code = Mid(code, 4)
                retval = advance_tax(msfg1, original_code)

            Case "MSGETVALF"
                original_code = Mid(code, 11)
                retval = search_subwindow_And_Getval(msfg1, original_code)
            Case "SUMMS"
                original_code = Mid(code, 7)
                retval = search_subwindow_And_GetSumval(msfg1, original_code)
            Case "ESMS"
                original_code = Mid(code, 6)
                retval = search_subwindow_And_GetEmpSumval(msfg1, original_code)
            Case "FBTMS"
                original_code = Mid(code, 7)
                retval = get_sum_index_each_source_sub(msfg1, original_code)

            Case "FBTNT"
                original_code = Mid(code, 7)
                ' Reads frmmain.msfg1, not the grid passed in.
                retval = get_sum_nature_sub(frmmain.msfg1, original_code)

            Case "SGETVALF"
                original_code = Mid(code, 10)
                retval = get_value_at_index(msfg1, original_code, False, False, "")
            Case "GETVALF"
                ' Same flag pattern as MSUMI, but the argument is passed with its parentheses, as
                ' in SGETVALF, which leaves the flag alone.
                in_subwindow = "sub"
                original_code = Mid(code, 9)
                retval = get_value_at_index(msfg1, original_code, False, False, "")

                If ay_First_part >= 2018 Then
                    in_subwindow = ""
                End If
            Case "CURVAL"
                original_code = Mid(code, 8)
                retval = get_value_at_Current_Col(msfg1, original_code)
            Case "GETVALS"
                original_code = Mid(code, 8)
                retval = get_val_at_str(msfg1, original_code)
            Case "MGETSUMCS"
                ' Sets and clears the flag the same way as MSUMI and GETVALF.
                in_subwindow = "sub"
                original_code = Mid(code, 10)
                retval = get_sum_cat_str(msfg1, original_code, False, False, "")
                If ay_First_part >= 2018 Then
                    in_subwindow = ""
                End If
            Case "GETSUMCS"
                original_code = Mid(code, 9)
                retval = get_sum_cat_str(msfg1, original_code, False, False, "")
            Case "GETINDEX"
                original_code = Mid(code, 9)
                retval = get_flexindex_cat_str(msfg1, original_code)
            Case "LOWER"
                original_code = Mid(code, 6)
                retval = low_of_n_values(msfg1, original_code)
            Case "HIGHER"
                original_code = Mid(code, 7)
                retval = high_of_n_values(msfg1, original_code)
            Case "REBATEBC"
                original_code = Mid(code, 9)
                retval = special_formula_rebatebc(original_code)

            Case "CONCATSTR"
                original_code = Mid(code, 10)
                retval = concat_strs(msfg1, original_code)
            Case "LASTIND"
                ' "LASTIND(" and "PREVIND(" are both 8 characters, so the argument starts at 9 and
                ' stops before the first ")".
                original_code = Mid(code, 9, InStr(1, code, ")") - 9)
                retval = get_value_at_last_nb_index(msfg1, original_code)
            Case "PREVIND"
                original_code = Mid(code, 9, InStr(1, code, ")") - 9)
                retval = get_value_at_Previous_nb_index(msfg1, original_code)
            Case "CURIND"
                ' CURIND and GETFILEKEY ignore any arguments that follow the name.
                retval = get_value_at_Current_index(msfg1)
            Case "ISVALUE"
                original_code = Mid(code, 9, InStr(1, code, ")") - 9)
                retval = IsValueexist_in_col(msfg1, original_code)

            Case "NXTFLXRW"
                original_code = Mid(code, 10, InStr(1, code, ")") - 10)
                retval = get_last_Flexrw_Ind(msfg1, original_code)

            Case "CREATEHEAD"
                original_code = Mid(code, 12, InStr(1, code, ")") - 12)
                retval = createhead(original_code)

            Case "GETFILEKEY"
                retval = key_gen("")
            Case "MID"
                ' MID, the date-word functions, INSTR and INSTRREV get the whole formula text,
                ' name included, and parse it themselves.
                retval = getmid(msfg1, code)
            Case "DAY"
                retval = get_date_in_word(code, "DAY")
            Case "MONTH"
                retval = get_date_in_word(code, "MONTH")
            Case "YEAR"
                retval = get_date_in_word(code, "YEAR")
            Case "DATE"
                retval = get_date_in_word(code, "DATE")
            Case "INSTR"
                retval = getinstr(msfg1, code)
            Case "INSTRREV"
                retval = getinstrRev(msfg1, code)
            Case "FORM1GETVALF"
                original_code = UCase(Trim(select_status))
                original_code = "FORM1"
                ' The section label passed is always "FORM1". The False flag marks the plain
                ' variant; the YRCH variants below pass True.
                retval = search_form1_And_Getval(MDIItax.MSFGYRCH, Mid(code, 14), original_code, False)

            Case "FORM1GETVALFYRCH"
                retval = search_form1_And_Getval(MDIItax.MSFGYRCH, Mid(code, 18), "FORM1", True)

            Case "3CDVALYRCH"
                retval = search_form1_And_Getval(MDIItax.MSFGYRCH, Mid(code, 12), "FORM3CD", True)

            Case "FORM1SUMIYRCH"
                original_code = Mid(code, 15, InStr(1, code, ")") - 15)
                retval = search_form1_And_Getval(MDIItax.MSFGYRCH, original_code, "FORM1", True)

            Case "3CDSUMIYRCH"
                original_code = Mid(code, 13, InStr(1, code, ")") - 13)
                retval = search_form1_And_Getval(MDIItax.MSFGYRCH, original_code, "FORM3CD", True)

            Case "3CDVAL"
                original_code = Mid(code, 8)
                retval = search_form1_And_Getval(MDIItax.MSFGYRCH, original_code, "FORM3CD", False)
            Case "FORM3BGETVALF"
                original_code = Mid(code, 15)
                retval = search_form1_And_Getval(MDIItax.MSFGYRCH, original_code, "FORM3B", False)
            Case "FORM1SUMI"
                original_code = UCase(Trim(select_status))
                original_code = "FORM1"
                ' "FORM1SUMI(" is 10 characters, so the argument runs from 11 to just before the
                ' first ")".
                retval = search_form1_And_Getval(MDIItax.MSFGYRCH, Mid(code, 11, InStr(1, code, ")") - 11), original_code, False)


            Case "3CDSUMI"
                original_code = Mid(code, 9, InStr(1, code, ")") - 9)
                retval = search_form1_And_Getval(MDIItax.MSFGYRCH, original_code, "FORM3CD", False)

            Case "FORM1GETSUMCS"
                original_code = UCase(Trim(select_status))
                original_code = "FORM1"
                retval = form1_get_sum_cat_str(MDIItax.MSFGYRCH, Mid(code, 14), original_code)
            Case "3CDGETSUMCS"
                retval = form1_get_sum_cat_str(MDIItax.MSFGYRCH, Mid(code, 12), "FORM3CD")

            Case "FORM3BSUMI"
                original_code = Mid(code, 12, InStr(1, code, ")") - 12)
                retval = search_form1_And_Getval(MDIItax.MSFGYRCH, original_code, "FORM3B", False)
            Case "LB"
                retval = get_label_value(Mid(code, 4), False)
            Case "MSG"
                ' MSG returns the whole trimmed formula text, name and parentheses included.
                retval = Trim(code)

            Case "FORMAT"
                retval = get_required_format(Mid(code, 8))
            Case "GETSLT"
                original_code = Mid(code, 8)
                retval = sum_of_subtable_value_in_source(frmmain.msfg1, original_code)
            Case "SRCVALF"
                original_code = Mid(code, 9)
                retval = sum_of_index_in_source(frmmain.msfg1, original_code)
            Case "SRCSUMCS"
                original_code = Mid(code, 9)
                retval = sum_of_categ_str_in_source(frmmain.msfg1, original_code)

            Case "SUMLB"
                retval = get_label_value(Mid(code, 7), True)

            Case "CODECON"
                ' The field value lies between the first "(" and the first ",". For
                ' "CODECON(abc,tbl)", "(" is at 8 and "," at 12, so Mid(code, 9, 3) gives "abc". A
                ' formula with no comma gives a negative length, which raises an error and goes to
                ' ErrHand.
                Dim fieldvalue As String = Mid(code, InStr(1, code, "(") + 1, InStr(1, code, ",") - (InStr(1, code, "(") + 1))
                ' The table name runs from after the comma up to, but not including, the last
                ' character. With length 16 the call is Mid(code, 13, 3), which gives "tbl".
                Dim tablename As String = Mid(code, InStr(code, ",") + 1, Len(code) - InStr(code, ",") - 1)
                retval = XMLGetConvertedCode(fieldvalue, Trim(tablename))

            Case "SUMMSYRCH"
                retval = search_subwindow_And_GetSumval_yrch(msfg1, Mid(code, 11))
            Case "SUMIYRCH"
                ' frow is saved in tempgrid and set to 4 while MSFGYRCH is read, then put back so
                ' later lookups use the earlier row.
                tempgrid = frow
                frow = 4
                original_code = Mid(code, 10, InStr(1, code, ")") - 10)
                retval = get_value_at_index(MDIItax.MSFGYRCH, original_code, False, True, "")
                frow = tempgrid
            Case "GETVALFYRCH"
                tempgrid = frow
                frow = 4
                original_code = Mid(code, 13)
                retval = get_value_at_index(MDIItax.MSFGYRCH, original_code, False, True, "")
                frow = tempgrid
            Case "FRMCOD"
                ' Takes the FORM argument from the Tag of MSFGFRM1(1) and returns "0" plus its
                ' last character. A tag value of "ABC7" would give "07".
                tempgrid = getArgColVal("FORM", MDIItax.MSFGFRM1(1).Tag)
                tempgrid = UCase(Trim(tempgrid))
                retval = "0" & Mid(tempgrid, Len(tempgrid))
            Case "PINFOVAL"
                original_code = Mid(code, 10)
                retval = search_form1_And_Getval(MDIItax.MSFG_Pinfo, original_code, "PINFO", False)
            Case "MERGESTR"
                original_code = Mid(code, 9)
                retval = merge_category_strs(original_code, msfg1)
            Case "MWIND"
                ' A temp_rwselmain of -1 means the row comes from elsewhere: row 7, column 29 of
                ' the main grid when GST_Software is 1; otherwise row rowselmain, column 8.
                If temp_rwselmain = -1 Then
                    If GST_Software = 1 Then
                        retval = "@" & Trim(frmmain.msfg1.get_TextMatrix(7, 29))
                        ' A blank cell leaves only the "@" prefix, and this is logged as a blank
                        ' GST index.
                        If retval = "@" Then
                            msglog("GST index is blank.", False, True)
                        End If
                    Else
                        retval = "@" & Trim(frmmain.msfg1.get_TextMatrix(rowselmain, 8))
                    End If
                Else
                    retval = "@" & Trim(frmmain.msfg1.get_TextMatrix(temp_rwselmain, 8))
                End If

            Case "LSTCHK"
                retval = ListExistinDBChk(msfg1)

            Case "BILLINFO"
                original_code = Mid(code, 10)
                ' Reads frmSal1.msfg1, not the grid passed in.
                retval = get_Billinfo(frmSal1.msfg1, original_code)
            Case "BILLNO"
                original_code = Mid(code, 7)
                ' original_code still holds its parentheses. "(X)" has length 3, so the outer
                ' characters are cut away to leave "X"; "()" goes to get_BillNo as "".
                If Len(original_code) > 2 Then
                    original_code = Mid(original_code, 2, Len(original_code) - 2)
                    retval = get_BillNo(original_code)
                Else
                    retval = get_BillNo("")
                End If
            Case "REPLACE"
                original_code = Mid(code, 9)
                retval = get_replaceString(original_code)
            Case "BILLCOL"
                retval = get_bil_col(code)
            Case "MIDSTR"
                retval = midstr(code)
            Case "MIDSTREX"
                retval = midstrextra(code)
            Case "EDVAL"

                original_code = Mid(code, 7)
                retval = get_SubGrid_Val(msfg1, original_code)
            Case "GETSTR"
                code = Trim(code)
                ' For "GETSTR(ab)" of length 10, Mid(code, 8, 2) gives "ab", the text between "("
                ' and the final character. Trimming first keeps trailing spaces out of that count.
                retval = GetOrPutStr(msfg1, Mid(code, 8, Len(code) - 8), False, False)
            Case "PUTSTR"
                code = Trim(code)
                retval = GetOrPutStr(msfg1, Mid(code, 8, Len(code) - 8), True, True)
            Case "PUTVAL"
                code = Trim(code)
                ' PUTVAL calls a procedure with no result, so retval stays "".
                PutgivenValuetoGrid(msfg1, Mid(code, 8))
            Case "FINDINGRDFL"
                retval = FindInGrd(msfg1, Mid(code, 13), True, False)
            Case "FINDINGRD"
                retval = FindInGrd(msfg1, Mid(code, 11), False, False)
            Case "FGST"
                original_code = Mid(code, 6)
                ' FGST searches the shdataEntry control on frmReport, while FGCST searches the
                ' current grid; both pass True as the last flag.
                retval = FindInGrd(frmReport.Controls("shdataEntry"), original_code, False, True)
            Case "FGCST" 'Current Grid find
                original_code = Mid(code, 7)
                retval = FindInGrd(msfg1, original_code, False, True)

            Case "SGETSTRCS"
                original_code = Mid(code, 10)
                retval = subwindow_get_sum_cat_str(msfg1, original_code)
            Case "GETUNCNAME"
                retval = GetPathsForFile("")
            Case "GETCONSTANTVALUE"
                original_code = Mid(code, 18)
                retval = GetGlobalConstantValue(original_code, "")
            Case "CHILDVALF"
                ' InStrRev bounds the argument by the last ")", so nested calls inside CHILDVALF,
                ' GETGRDSUMMARY and GETVAR stay whole.
                original_code = Mid(code, 11, InStrRev(code, ")") - 11)
                retval = getChildvalf(msfg1, original_code)
            Case "POWER"
                original_code = Mid(code, 6)
                retval = get_power_value(msfg1, original_code)
            Case "DATEDIFF"
                retval = date_difference(msfg1, code)
            Case "MSGETVALFYRCH"
                original_code = Mid(code, 15)
                retval = search_subwindow_And_Getval_YRCH(MDIItax.MSFGYRCH, original_code)
            Case "CUST_SLNO"
                ' CUST_SLNO returns the text of frmmain.Label1(13) and ignores the formula
                ' arguments.
                retval = frmmain.Label1(13).Text
            Case "CURPDFVAL"
                original_code = Mid(code, 10)
                retval = get_targetcol_val_pdf(frmmisadop.MsfgPdfImport, original_code)
            Case "GETGRDSUMMARY"
                original_code = Mid(code, 15, InStrRev(code, ")") - 15)
                retval = GetGridSummary(msfg1, original_code)
            Case "GETVAR"
                original_code = Mid(code, 8, InStrRev(code, ")") - 8)
                retval = GetFormulaVar(original_code)
            Case Else
                ' An unknown name still returns its text upper-cased, so evaluation goes on with
                ' that text.
                retval = UCase(code)
                ' The first miss shows message "1005" and sets the counter to 1. Later misses
                ' launch the popup program unless it is already running. Nothing here moves the
                ' counter past 1.
                If CaseElseExecute_Error = 0 Then
                    MsgWelrezo("1005", "", "", "")
                    CaseElseExecute_Error = 1
                Else
                    If CaseElseExecute_Error = 1 Then
                        Dim MyApp As String = "Welrezo_PopUpMsg.exe"
                        If Not IsExeRunning(MyApp, "", 0, 0, False, False) Then
                            Dim Run_Path As String = curdir1 & "\SupportPrg\Welrezo_PopUpMsg\Welrezo_PopUpMsg.exe"
                            Dim RunParameter As String = "`ST``I`2`I`"
                            Dim WaitMode As Boolean = False
                            Dim WindowStyle As AppWinStyle = AppWinStyle.NormalFocus, Timeout As Integer = -1
                            CheckAndShell(Run_Path, RunParameter, WaitMode, WindowStyle, Timeout, "")
                        End If
                    End If
                End If

                ' Every unmatched name is logged, whether or not a message was shown.
                SpecialErrorMsgLog("Case else executed", "evaluate_functions", "Formula=" & code, msfg1, True, True, False, False, -1)
        End Select
        ' Returning here keeps normal runs from falling into the ErrHand block below.
        Return (retval)

ErrHand:
        ' Logs the error with the formula text; the second flag here is False, where the Case Else
        ' log passes True.
        SpecialErrorMsgLog(Err.Description, "evaluate_functions", "Formula=" & code, msfg1, True, False, False, False, -1)
        Return retval
    End Function
End Module
