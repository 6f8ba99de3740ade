' Resolves error-list entries for repeated rows back to source rows in the main grid
' frmmain.msfg1, and checks whether a form is listed in that grid's serial cell.
' EvaluateRepeatErrLinkFormula steps through matching source rows from row 20 onward and rewrites
' "!!" in a formula to "!!<row>". LocateRepeatSourceErrLink reads that "!!<row>" suffix from a
' name; when the row is 0 it recounts name matches in column 17, then opens the linked window or
' explains why it cannot. Both read the repetition index from the error grid's fourth-from-last
' column and the source formula from column 3. Errors are logged through msglog, not raised.
#Region "Imports"
Imports System
Imports System.Xml.XPath
Imports System.Math
Imports TelvaNix.ModGeneral
Imports TelvaNix.ModuleFormCAAmtdet
#End Region
Partial Module ModXML

    #Region "Find Error in source rows of ccombo rows"
    ''' <summary>
    ''' Returns True only when a source row was found and handled, either by opening its window or
    ''' by showing a message. It returns False when the name has no "!!", when no row matches, or
    ''' when an error occurs.
    ''' </summary>
    Public Function LocateRepeatSourceErrLink(ByRef msfgError_warning As Object, ByVal Errwindowname As String) As Boolean
        On Error GoTo ErrHandler
        Dim colNum, row_skip, source_row As Integer, BackSubFunc As String, sp_function, source_formula As String
        Dim cntr As Integer, blnProcessErr As Boolean
        LocateRepeatSourceErrLink = False

        ' The repetition number sits in the fourth-from-last column of the error grid, the same
        ' column EvaluateRepeatErrLinkFormula reads.
        colNum = msfgError_warning.cols - 4
        sp_function = ""
        source_row = InStr(1, Errwindowname, "!!")
        If source_row <= 0 Then
            Exit Function
        End If
        row_skip = Val(msfgError_warning.TextMatrix(msfgError_warning.row, colNum))
        If InStr(1, CStr(row_skip), "#") > 0 Then
            row_skip = Val(Mid$(row_skip, 1, InStr(1, CStr(row_skip), "#") - 1))
        End If
        source_formula = msfgError_warning.TextMatrix(msfgError_warning.row, 3)
        ' The text after "!!" is the row number. For example, "ABC!!42" gives source_row 42 and
        ' leaves "ABC" as the name to match.
        source_row = Val(Trim(Mid(Errwindowname, source_row + 2)))
        Errwindowname = Mid$(Errwindowname, 1, InStr(1, Errwindowname, "!!") - 1)

        ' A 0 after "!!" means the row must be found by counting matches of the name in column 17.
        If source_row = 0 Then
            'get emptychange
            If Trim(get_empchange_position(source_formula, True, sp_function)) = "" Then
                blnProcessErr = True
            End If
            ' In this case the target becomes one match earlier.
            If ay_First_part > 2020 Then
                If Trim(sp_function) = "2.01#2.02" Then
                    If frmmain.ChkArray(1).CheckState = CheckState.Checked Then
                        row_skip = row_skip - 1
                    End If
                End If
            End If
            ' Counting starts at grid row 20, where EvaluateRepeatErrLinkFormula also starts.
            ' row_skip is 1-based, so a value of 3 stops on the third match. If there are fewer
            ' matches, or row_skip is 0 or less, the loop runs out and source_row ends at Rows,
            ' which the range check below rejects.
            For source_row = 20 To frmmain.msfg1.Rows - 1
                If InStr(1, frmmain.msfg1.TextMatrix(source_row, 17), "+") > 0 Then
                    ' For "+" entries only the text before "+" is compared, ignoring case and
                    ' outer spaces.
                    If UCase(Trim(Mid$(frmmain.msfg1.TextMatrix(source_row, 17), 1, InStr(1, frmmain.msfg1.TextMatrix(source_row, 17), "+") - 1))) = UCase(Trim(Errwindowname)) Then
                        cntr = cntr + 1
                        If cntr = row_skip Then
                            Exit For
                        End If
                    End If
                Else
                    If blnProcessErr = False And UCase(Trim(frmmain.msfg1.TextMatrix(source_row, 17))) = UCase(Trim(Errwindowname)) Then
                        cntr = cntr + 1
                        If cntr = row_skip Then
                            Exit For
                        End If
                    End If
                End If
            Next source_row
        End If

        ' Both a parsed row and a counted row must lie inside msfg1 before their cells are read.
        If source_row <> 0 And source_row < frmmain.msfg1.Rows Then
            ' A "+" in column 17 marks a row with its own linked window, which is then opened;
            ' ">ft" is appended to proc_stack.
            If InStr(1, frmmain.msfg1.TextMatrix(source_row, 17), "+") > 0 Then
                proc_stack = proc_stack & ">ft"
                frmmain.OpenSwForErrorLink(source_row)
                Return True
            End If

            ' Otherwise the text of column 1, up to the first ":", names the table in the message.
            BackSubFunc = Trim(frmmain.msfg1.TextMatrix(source_row, 1))
            If InStr(1, BackSubFunc, ":") > 0 Then
                BackSubFunc = Mid$(BackSubFunc, 1, InStr(1, BackSubFunc, ":") - 1)
            End If
            Dim Str_Temp_Err As String
            Str_Temp_Err = "As table with details of " & BackSubFunc & " has not been created,  it is not possible to locate the error cell. Please go to computation window, open the table for " & BackSubFunc & " and enter the relevant data."
            MsgBoxvb6(Str_Temp_Err, MsgBoxStyle.Information, ProductTitle)
            ' Rounds xml_err_view down to a multiple of 15; for example, 37 becomes 30.
            xml_err_view = 15 * (xml_err_view \ 15)
            Return True
        End If

        Exit Function
ErrHandler:
        ' The result was set to False at the start, so after an error the function reports False.
        msglog(Err.Description & Space(10) & "LocateRepeatSourceErrLink", False, True)
    End Function
    ''' <summary>
    ''' Rebuilds the formula for one repetition of an error row. Each pass moves to the next
    ''' matching source row in msfg1, and only the pass chosen by the error row's index is
    ''' evaluated. Returns "" when no pass is chosen or the source formula contains "R".
    ''' </summary>
    Public Function EvaluateRepeatErrLinkFormula(ByVal msfgError_warning As Object, ByVal formula As String, ByRef Rownum As Integer, Optional ByRef ForWindowName As Boolean = True) As String
        On Error GoTo ErrHandler
        Dim FOrmat_source_string As String, tmpFOrmula, BackSubFunc As String
        Dim array_size As Byte, colNum, row, source_row As Integer, sp_function As String
        Dim TotSourceRowcnt, source_index, pos_index As Integer, source_formula As String, IsLongterm As Boolean, Rowpos As Integer
        Dim formula_opreak As String
        colNum = msfgError_warning.cols - 4
        EvaluateRepeatErrLinkFormula = ""
        source_formula = msfgError_warning.TextMatrix(Rownum, 3)
        ' Rowpos selects the repetition; 0 means the last one.
        Rowpos = Val(msfgError_warning.TextMatrix(Rownum, colNum))
        If InStr(1, CStr(Rowpos), "#") > 0 Then
            Rowpos = Mid$(Rowpos, InStr(1, CStr(Rowpos), "#") - 1)
        End If
        sp_function = get_empchange_position(source_formula)
        source_index = 0

        FOrmat_source_string = 0
        TotSourceRowcnt = 0
        IsLongterm = False
        ' The position string has the form index,format,count. For example, "3,4.01#4.02,5" gives
        ' source_index 3, FOrmat_source_string "4.01#4.02" and TotSourceRowcnt 5. Without a comma,
        ' all three keep their defaults.
        If InStr(1, sp_function, ",") > 0 Then
            source_index = Mid$(sp_function, 1, InStr(1, sp_function, ",") - 1)
            FOrmat_source_string = Mid$(sp_function, InStr(1, sp_function, ",") + 1, InStrRev(sp_function, ",") - InStr(1, sp_function, ",") - 1)
            TotSourceRowcnt = Mid$(sp_function, InStrRev(sp_function, ",") + 1)
            If InStr(1, FOrmat_source_string, "2.02") > 0 Then IsLongterm = True ' for LONG TERM
        End If

        ' A count of 0 still makes one pass, but with array_size 0 no source row is searched and
        ' pos_index stays 20.
        If TotSourceRowcnt > 0 Then
            array_size = 1
        Else
            array_size = 0
            TotSourceRowcnt = 1
        End If
        pos_index = 20
        BackSubFunc = ""
        If InStr(1, FOrmat_source_string, "5.") > 0 Then
            row = 1
            If frmmain.ChkArray(6).CheckState = CheckState.Checked Then
                If cntLongtermcombo > row Then
                    row = cntLongtermcombo
                End If
            End If
            If frmmain.ChkArray(7).CheckState = CheckState.Checked Then
                If cntShorttermcombo > row Then
                    row = cntShorttermcombo
                End If
            End If
        End If

        ' pos_index carries over between passes, so each search starts just after the previous
        ' match, and pass n lands on the nth matching source row.
        For row = 1 To TotSourceRowcnt
            tmpFOrmula = formula
            If array_size = 1 Then
                ' A "#" gives two alternatives. The first is searched; only if it is not found (0)
                ' is the second searched and each "@first" reference in the formula rewritten to
                ' "@second".
                If InStr(1, FOrmat_source_string, "#") > 0 Then
                    formula_opreak = Mid$(FOrmat_source_string, 1, InStr(1, FOrmat_source_string, "#") - 1)
                    source_row = searchforsourcerow(frmmain.msfg1, formula_opreak, pos_index + 1)
                    If source_row = 0 Then
                        formula_opreak = Mid$(FOrmat_source_string, InStr(1, FOrmat_source_string, "#") + 1)
                        source_row = searchforsourcerow(frmmain.msfg1, formula_opreak, pos_index + 1)
                        formula_opreak = "@" & formula_opreak
                        tmpFOrmula = Replace(tmpFOrmula, "@" & Mid$(FOrmat_source_string, 1, InStr(1, FOrmat_source_string, "#") - 1), formula_opreak)
                    End If
                    pos_index = source_row
                Else
                    formula_opreak = FOrmat_source_string
                    pos_index = searchforsourcerow(frmmain.msfg1, formula_opreak, pos_index + 1)
                End If
            End If
            If InStr(1, tmpFOrmula, "!!") > 0 Then
                sp_function = Trim(frmmain.msfg1.TextMatrix(pos_index, 19))
                ' These are the two characters after the second "\" in column 19. Only a
                ' positive number triggers the next-source substitution.
                BackSubFunc = Mid$(sp_function, InStr(InStr(1, sp_function, "\") + 1, sp_function, "\") + 1, 2)

                ' The "!!" plus row suffix, for example "!!42", is the form
                ' LocateRepeatSourceErrLink parses.
                formula_opreak = "!!" & pos_index

                sp_function = tmpFOrmula
                ' setdatafornextsource_form1 runs only when those two characters form a number
                ' above 0; otherwise the formula only gets the row suffix.
                If IsNumeric(BackSubFunc) Then
                    If BackSubFunc > 0 Then
                        sp_function = setdatafornextsource_form1(sp_function, source_index, BackSubFunc)
                    End If
                End If
                sp_function = Replace(sp_function, "!!", formula_opreak)

            End If
            ' Evaluation happens once, at the chosen pass, and then the loop stops. A Rowpos above
            ' the count leaves the result "".
            If Rowpos = row Or (Rowpos = 0 And row = TotSourceRowcnt) Then
                ' A source formula containing "R" in either case is not evaluated, so the result
                ' stays "".
                If InStr(1, UCase(Trim(source_formula)), "R") = 0 Then
                    EvaluateRepeatErrLinkFormula = get_result_from_formula(frmmain.msfg1, Trim(sp_function))
                End If
                Exit For
            End If

        Next row
        ' When the caller does not want a window name, the "!!" suffix and everything after it is
        ' cut off.
        If ForWindowName = False Then
            EvaluateRepeatErrLinkFormula = Trim(EvaluateRepeatErrLinkFormula)
            If InStr(1, EvaluateRepeatErrLinkFormula, "!!") > 0 Then
                EvaluateRepeatErrLinkFormula = Mid$(EvaluateRepeatErrLinkFormula, 1, InStr(1, EvaluateRepeatErrLinkFormula, "!!") - 1)
            End If
        End If
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "EvaluateRepeatErrLinkFormula", False, True)
    End Function
    ''' <summary>
    ''' Tells whether FOrm_name_sel appears in the comma-separated serial list in msfg1 cell (5, 6).
    ''' For the named forms, the entry must read "NAME-value", where the value comes from a
    ''' form-specific formula. Any other name only needs an entry starting "NAME-". Matching ignores
    ''' case, and an error returns False.
    ''' </summary>
    Public Function ChkCAaddedToForm(ByVal FOrm_name_sel As String) As Boolean
        On Error GoTo ErrHandler
        Dim msfg1_serialnumber As String
        msfg1_serialnumber = frmmain.msfg1.TextMatrix(5, 6)
        If Trim(UCase(FOrm_name_sel)) = "FORM3CA" Or Trim(UCase(FOrm_name_sel)) = "FORM3CB" Then
            ' Each formula here prefixes a 0 when the fetched value is five characters long, so
            ' the built text follows the stored format. Any nonzero InStr position counts as True.
            If InStr(1, msfg1_serialnumber, Trim(FOrm_name_sel) & "-" & Trim(get_result_from_formula(frmmain.msfg1, "[IF([GETSTR(LEN,[3CDVAL(@4.01.05.25.00.00IN2)])]=5)?[CONCATSTR(0,[3CDVAL(@4.01.05.25.00.00IN2)])]:[3CDVAL(@4.01.05.25.00.00IN2)]]")), CompareMethod.Text) Then
                Return True
            Else
                Return False
            End If
        ElseIf Trim(UCase(FOrm_name_sel)) = "FORM29B" Then
            If InStr(1, "," & msfg1_serialnumber, Trim(FOrm_name_sel) & "-" & Trim(get_result_from_formula(frmmain.msfg1, "[IF([GETSTR(LEN,[MSGETVALF(mat,@6.01.05.25.00.00IN3)])]=5)?[CONCATSTR(0,[MSGETVALF(mat,@6.01.05.25.00.00IN3)])]:[MSGETVALF(mat,@6.01.05.25.00.00IN3)]]")), CompareMethod.Text) Then
                Return True
            Else
                Return False
            End If
        ElseIf Trim(UCase(FOrm_name_sel)) = "FORM10B" Then
            If InStr(1, msfg1_serialnumber, Trim(FOrm_name_sel) & "-" & Trim(get_result_from_formula(frmmain.msfg1, "S#$X={[FORM1GETVALF(@4.97.09.05.00.00IN2)]}E#[IF([GETSTR(LEN,$X)]=5)?[CONCATSTR(0,$X)]:$X]")), CompareMethod.Text) Then
                Return True
            Else
                Return False
            End If
        ElseIf Trim(UCase(FOrm_name_sel)) = "FORM10BB" Then
            If InStr(1, msfg1_serialnumber, Trim(FOrm_name_sel) & "-" & Trim(get_result_from_formula(frmmain.msfg1, "S#$X={[FORM1GETVALF(@6.05.03.00.00.00IN2)]}E#[IF([GETSTR(LEN,$X)]=5)?[CONCATSTR(0,$X)]:$X]")), CompareMethod.Text) Then
                Return True
            Else
                Return False
            End If
        ElseIf Trim(UCase(FOrm_name_sel)) = "FORM3CEB" Then
            ' The leading "," on both the list and the search text forces the match to begin an
            ' entry. For example, ",FORM3CEB-01234" matches, but "XFORM3CEB-01234" does not.
            If InStr(1, "," & msfg1_serialnumber, "," & Trim(FOrm_name_sel) & "-" & Trim(get_result_from_formula(frmmain.msfg1, "[IF([GETSTR(LEN,[MSGETVALF(92E,@4.01.05.25.00.00IN2)])]=5)?[CONCATSTR(0,[MSGETVALF(92E,@4.01.05.25.00.00IN2)])]:[MSGETVALF(92E,@4.01.05.25.00.00IN2)]]")), CompareMethod.Text) Then
                Return True
            Else
                Return False
            End If
        ElseIf Trim(UCase(FOrm_name_sel)) = "FORM29C" Then
            ' The formula picks one of two value sources by comparing the first four characters of
            ' another field with 2016.
            If InStr(1, msfg1_serialnumber, Trim(FOrm_name_sel) & "-" & Trim(get_result_from_formula(frmmain.msfg1, "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2016)?[IF([GETSTR(LEN,[MSGETVALF(AMT,@6.01.05.25.00.00IN3)])]=5)?[CONCATSTR(0,[MSGETVALF(AMT,@6.01.05.25.00.00IN3)])]:[MSGETVALF(AMT,@6.01.05.25.00.00IN3)]]:[IF([3CDVAL(@4.01.05.25.00.00IN2)]=)?[IF([PINFOVAL(@1.01.02.00.00.00IN1)]=)?[PINFOVAL(@1.01.01.00.00.00IN3)]:]:[3CDVAL(@4.01.05.25.00.00IN2)]]]")), CompareMethod.Text) Then
                Return True
            Else
                Return False
            End If
        End If
        ' For names not listed above, the leading commas make the name match only at the start of
        ' an entry, with any value after "-".
        If InStr(1, "," & msfg1_serialnumber, "," & Trim(FOrm_name_sel) & "-", CompareMethod.Text) > 0 Then
            Return True
        Else
            Return False
        End If

        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "ChkCAaddedToForm", False, True)
    End Function

    ' End Findingg the Error Location for repeat rows
#End Region

End Module
