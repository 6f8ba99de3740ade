' Helpers for formula evaluation that read cells of Axwingrid grids, where column 14 holds a row's
' category and column 8 a row's key. They build strings from token lists, test whether a
' category's rows hold a value, pick a related row within a category block, make a time-stamped
' key, and fetch values from a chosen form grid. Several of them read the module-level row pointer
' frow. The lookup helpers overwrite frow for the duration of get_value_at_index and then put it
' back. get_last_Flexrw_Ind keeps its progress between calls in NextflexRowGlob as "tcode|rowkey".
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Partial Module ModProcessFormula
	
	
	''' <summary>
	''' Joins a bracketed, comma-separated token list into one string. For example, "(Net,!!2,Tax)"
	''' yields "Net", two spaces and "Tax", which then collapse to "Net Tax" unless `SP2` was
	''' present.
	''' </summary>
	Private Function concat_strs(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal code As String) As String
        On Error GoTo er_
        Dim create_para As Boolean
        Dim tmp_code As String
        Dim tempStr As String

        tmp_code = ""
        ' `SP2` anywhere in the formula turns off the later collapsing of runs of spaces, so sized
        ' space tokens keep their width.
        If InStr(1, code, "`SP2`", CompareMethod.Text) > 0 Then
            create_para = True
            code = Replace(code, "`SP2`", "", 1, -1, CompareMethod.Text)
        End If
        If InStr(1, code, "@") > 0 Then code = process_index_parameter(msfg1, code, True)
        ' Drops the opening character, normally the "(" that follows the function name.
        code = Mid(code, 2)
        Do Until Trim(code) = ""
            ' A ««...»» token is taken verbatim, so it may contain commas. The +3 skips both
            ' closing chevrons plus the separator that follows them.
            If Mid(code, 1, 2) = "««" Then
                tempStr = Trim(Mid(code, 3, InStr(1, code, "»»") - 3))
                code = Trim(Mid(code, InStr(1, code, "»»") + 3))
            Else
                If InStr(1, code, ",") > 0 Then
                    tempStr = Trim(Mid(code, 1, InStr(1, code, ",") - 1))
                    code = Trim(Mid(code, InStr(1, code, ",") + 1))
                Else
                    ' The final token runs up to a ")": the last one in the remaining text when
                    ' ay_First_part is 2015 or more, otherwise the first one. The later rule lets
                    ' the last token contain parentheses.
                    If ay_First_part >= 2015 Then
                        tempStr = Trim(Mid(code, 1, InStrRev(code, ")") - 1))
                    Else
                        tempStr = Trim(Mid(code, 1, InStr(1, code, ")") - 1))
                    End If
                    code = ""
                End If
            End If
            ' "!!n" becomes n spaces, and a bare "!!" becomes one space.
            If InStr(tempStr, "!!") > 0 Then
                If Len(tempStr) > 2 Then
                    tempStr = Space(CInt(Mid(tempStr, 3)))
                Else
                    tempStr = Space(1)
                End If
            Else
                ' When ay_First_part is 2021 or more, `SP1` becomes one space and `SP1n` followed
                ' by a backtick becomes n spaces. For example, "`SP13`" gives 3 spaces.
                If ((InStr(1, tempStr, "`SP1", CompareMethod.Text) > 0) And (ay_First_part >= 2021)) Then
                    If InStr(1, tempStr, "`SP1`", CompareMethod.Text) > 0 Then
                        tempStr = Space(1)
                    Else
                        Dim lenstr As String
                        lenstr = Mid(tempStr, InStr(1, tempStr, "`SP1", CompareMethod.Text) + Len("`SP1"))
                        tempStr = Space(CInt(Mid(lenstr, 1, InStr(1, lenstr, "`") - 1)))
                    End If
                Else
                    If UCase(Trim(tempStr)) = "VBCRLF" Then
                        tempStr = vbCrLf
                    End If
                End If
            End If
            tmp_code = tmp_code & tempStr
        Loop
        If Not create_para Then
            ' The loop repeats because a single Replace pass turns three spaces into two, which
            ' still contain a double space.
            While InStr(1, tmp_code, "  ") > 0
                tmp_code = Replace(tmp_code, "  ", " ")
            End While
        End If
        ' Restores escaped punctuation: | becomes ", ", ^^ becomes ")", ^ becomes "(", and
        ' `SS`/`SE` become the square brackets. The ^^ replacement must run before the ^ one, or
        ' each ")" would come out as "((".
        concat_strs = Replace(tmp_code, "|", "," & Space(1))
        concat_strs = Replace(concat_strs, "^^", ")")
        concat_strs = Replace(concat_strs, "^", "(")
        concat_strs = Replace(concat_strs, "`SS`", "[")
        concat_strs = Replace(concat_strs, "`SE`", "]")
        Exit Function
er_:
        msglog(Err.Description & " concat_strs ", False, True)
    End Function
	
	''' <summary>
	''' Returns "2" if a row of the named category has text in the given column, and "1" otherwise.
	''' categ is ByRef, so the caller gets back the bare category name.
	''' </summary>
	Private Function IsValueexist_in_col(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByRef categ As String) As String
        On Error GoTo er_
        Dim col_no As Integer
        Dim direction As String, rowNo As Integer
        Dim posIN, posUP, posDN As Integer
        IsValueexist_in_col = ""
        categ = Replace(categ, "@", "")
        ' The right-most of IN, UP and DN is taken as the keyword, and the number after it is the
        ' column. For example, "Income UP 3" has IN at 1 and UP at 8, so UP wins with column 3 and
        ' category "Income".
        posIN = InStrRev(UCase(categ), "IN")
        posUP = InStrRev(UCase(categ), "UP")
        posDN = InStrRev(UCase(categ), "DN")
        If posIN > 0 And posIN > posUP And posIN > posDN Then
            col_no = CInt(Val(Trim(Mid(categ, posIN + 2))))
            categ = Trim(Mid(categ, 1, posIN - 1))
            direction = "IN"
        Else
            If posUP > 0 And posUP > posDN Then
                col_no = CInt(Val(Trim(Mid(categ, posUP + 2))))
                categ = Trim(Mid(categ, 1, posUP - 1))
                direction = "UP"
            Else
                If posDN > 0 Then
                    col_no = CInt(Val(Trim(Mid(categ, posDN + 2))))
                    categ = Trim(Mid(categ, 1, posDN - 1))
                    direction = "DOWN"
                End If
            End If
        End If
        ' If no keyword is found, direction stays unset: the While condition is false at once and
        ' "1" is returned.
        Dim selr As String
        rowNo = frow
        selr = "1"
        If direction <> "IN" Then
            ' DOWN scans from frow to the last row and UP scans from frow to row 0, checking only
            ' rows whose column 14 equals the category.
            While (rowNo < msfg1.Rows And direction = "DOWN") Or (rowNo >= 0 And direction = "UP")
                If categ = Trim(msfg1.get_TextMatrix(rowNo, 14)) Then '14 is for category
                    If Trim(msfg1.get_TextMatrix(rowNo, col_no)) <> "" Then
                        Return "2"
                    End If
                End If
                If direction = "DOWN" Then
                    rowNo = rowNo + 1
                ElseIf direction = "UP" Then
                    rowNo = rowNo - 1
                End If
            End While
        Else
            ' IN looks only at the single row that searchforindex returns for the category.
            rowNo = searchforindex(msfg1, categ, 0, 0, False, 0, "")
            If Trim(msfg1.get_TextMatrix(rowNo, col_no)) <> "" Then
                Return "2"
            End If
        End If
        Return selr
er_:
        msglog(Err.Description & " IsValueexist_in_col ", False, True)
        Return selr
    End Function

    ''' <summary>
    ''' Returns the column-8 key of a row in the same category block as frow. tcode is either a
    ''' plain code or "code,dateColumn".
    ''' </summary>
    Private Function get_last_Flexrw_Ind(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal tcode As String) As String
        On Error GoTo er_
        Dim datadt, tmp_form2aresdata As String

        Dim selr As String
        Dim colno, start_row, top_row, r1, store_top_row, last_row As Integer
        Dim catg, datar, tmp As String
        Dim isempty As Boolean
        Dim f As Byte
        Dim dattrp As Integer = -1
        Dim selrow As String
        Dim debugging As Integer
        selrow = ""
        tmp_form2aresdata = ""
        Dim indrecord As Integer
        If InStr(1, tcode, ",") > 0 Then
            dattrp = CShort(Mid(tcode, InStr(1, tcode, ",") + 1))
            tcode = Mid(tcode, 1, InStr(1, tcode, ",") - 1)
        End If

        get_last_Flexrw_Ind = ""
        ' Without a date column, the result is the next row's key when that row shares frow's
        ' category, otherwise tcode itself.
        If dattrp = -1 Then
            If frow + 1 >= msfg1.Rows OrElse Trim(msfg1.get_TextMatrix(frow + 1, 14)) <> Trim(msfg1.get_TextMatrix(frow, 14)) Then
                Return tcode
            End If
            Return Trim(msfg1.get_TextMatrix(frow + 1, 8))
        End If
        ' NextflexRowGlob carries "tcode|rowkey" from the previous call. If it is empty or belongs
        ' to another tcode, the block is scanned afresh in the Else branch below; otherwise selrow
        ' is the remembered key.
        If Trim(NextflexRowGlob) = "" Then
            isempty = True
        Else
            If Mid(NextflexRowGlob, 1, InStr(1, NextflexRowGlob, "|") - 1) <> tcode Then
                isempty = True
            Else
                selrow = Mid(NextflexRowGlob, InStr(1, NextflexRowGlob, "|") + 1)
            End If
        End If
        catg = msfg1.get_TextMatrix(frow, 14)
        store_top_row = frow
        ' Walks upward while the row above has the same category, so store_top_row ends as the
        ' first row of frow's block.
        For top_row = frow To 0 Step -1
            If (Trim(msfg1.get_TextMatrix(top_row - 1, 14)) <> Trim(catg)) Then
                store_top_row = top_row : Exit For
            End If
        Next
        top_row = store_top_row
        If isempty = False Then
            indrecord = -1
            ' Scans the block from its top. frow is skipped, and so is any row other than selrow
            ' whose value cell is empty. The value cell is column 3 when column 19 contains "F"
            ' and column 11's comma list holds 3, otherwise column 1.
            For start_row = top_row To msfg1.Rows - 1
                f = 0
                If start_row = frow Then f = 1
                If f = 0 Then
                    If msfg1.get_TextMatrix(start_row, 8) <> selrow Then
                        colno = 1
                        If InStr(1, msfg1.get_TextMatrix(start_row, 19), "F") > 0 Then
                            If InStr(1, "," & msfg1.get_TextMatrix(start_row, 11) & ",", ",3,") > 0 Then
                                colno = 3
                            End If
                        End If

                        If Trim(msfg1.get_TextMatrix(start_row, colno)) = "" Then f = 1
                    End If
                End If
                If f = 0 Then
                    ' The reference date is the date in frow's row. DateDiff(Day, a, b) is b - a,
                    ' so a value below 0 means the row date is later than the reference.
                    If tmp_form2aresdata = "" Then tmp_form2aresdata = msfg1.get_TextMatrix(frow, dattrp)
                    datar = msfg1.get_TextMatrix(start_row, dattrp)

                    ' Dateless rows are taken only when no candidate is held yet. If the reference
                    ' is blank, only such rows below frow count.
                    If Trim(datar) = "" Then
                        If Trim(tmp_form2aresdata) = "" Then
                            If start_row > frow Then
                                If indrecord = -1 Then indrecord = start_row
                            End If
                        Else
                            If indrecord = -1 Then indrecord = start_row
                        End If
                    Else
                        If Trim(tmp_form2aresdata) = "" Then
                        Else

                            ' Among rows dated after the reference, the earliest one is kept. Rows
                            ' on the same date count only when they lie below frow, which makes
                            ' the walk step forward through equal dates in grid order.
                            If DateDiff(DateInterval.Day, CDate(datar), CDate(tmp_form2aresdata)) < 0 Then
                                If indrecord = -1 Then
                                    indrecord = start_row
                                Else
                                    datadt = msfg1.get_TextMatrix(indrecord, dattrp)
                                    If Trim(datadt) = "" Then
                                        indrecord = start_row
                                    Else
                                        If DateDiff(DateInterval.Day, CDate(datadt), CDate(datar)) < 0 Then indrecord = start_row
                                    End If
                                End If

                            Else
                                If DateDiff(DateInterval.Day, CDate(datar), CDate(tmp_form2aresdata)) = 0 Then
                                    If start_row > frow Then
                                        If indrecord = -1 Then
                                            indrecord = start_row
                                        Else
                                            datadt = msfg1.get_TextMatrix(indrecord, dattrp)
                                            If Trim(datadt) = "" Then
                                                indrecord = start_row
                                            Else
                                                If DateDiff(DateInterval.Day, CDate(datadt), CDate(datar)) < 0 Then indrecord = start_row
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
                ' Stops at the last row of the grid or where column 14 changes, so only frow's
                ' block is scanned.
                If start_row + 1 >= msfg1.Rows OrElse (Trim(msfg1.get_TextMatrix(start_row + 1, 14)) <> Trim(msfg1.get_TextMatrix(start_row, 14))) Then
                    Exit For
                End If
            Next 'start_row
            If indrecord <> -1 Then
                get_last_Flexrw_Ind = Trim(msfg1.get_TextMatrix(indrecord, 8))
            End If
        Else
            ' This fresh pass chooses two rows. last_row is the filled-value row with the earliest
            ' date, or the first filled row found if the earlier candidates had no date. debugging
            ' moves to each later row that has no date or is dated on or after its own row.
            colno = 1
            If InStr(1, msfg1.get_TextMatrix(top_row, 19), "F") > 0 Then
                If InStr(1, "," & msfg1.get_TextMatrix(top_row, 11) & ",", ",3,") > 0 Then
                    colno = 3
                End If
            End If

            last_row = -1
            For r1 = top_row To msfg1.Rows - 1
                If r1 = top_row Then
                    If Trim(msfg1.get_TextMatrix(r1, colno)) <> "" Then
                        last_row = top_row
                    End If
                    debugging = top_row
                End If

                If r1 + 1 >= msfg1.Rows OrElse (Trim(msfg1.get_TextMatrix(r1 + 1, 14)) <> Trim(msfg1.get_TextMatrix(r1, 14))) Then Exit For
                datar = msfg1.get_TextMatrix(r1 + 1, dattrp)
                If Trim(datar) <> "" Then
                    If Trim(msfg1.get_TextMatrix(r1 + 1, colno)) <> "" Then
                        If last_row = -1 Then
                            last_row = r1 + 1
                        Else
                            tmp = msfg1.get_TextMatrix(last_row, dattrp)
                            If Trim(tmp) = "" Then
                                last_row = r1 + 1
                            Else
                                If DateDiff(DateInterval.Day, CDate(tmp), CDate(datar)) < 0 Then
                                    last_row = r1 + 1
                                End If
                            End If
                        End If
                    End If

                    ' The debugging row's date is the comparison base, so ties move the marker
                    ' forward. Example: dates 5th, 9th, 9th leave it on the second 9th.
                    datadt = msfg1.get_TextMatrix(debugging, dattrp)
                    If Trim(datadt) = "" Then
                    Else
                        If DateDiff(DateInterval.Day, CDate(datar), CDate(datadt)) > 0 Then
                        Else
                            debugging = r1 + 1
                        End If
                    End If
                Else
                    If Trim(msfg1.get_TextMatrix(r1 + 1, colno)) <> "" Then
                        If last_row = -1 Then
                            last_row = r1 + 1
                        End If
                    End If
                    If Trim(msfg1.get_TextMatrix(debugging, dattrp)) = "" Then
                        debugging = r1 + 1
                    Else
                        debugging = r1 + 1
                    End If
                End If
            Next
            ' Remembers the row reached so the next call continues from it through the branch
            ' above.
            NextflexRowGlob = tcode & "|" & msfg1.get_TextMatrix(debugging, 8)
            If last_row = -1 Then
                last_row = debugging
            End If
            selrow = msfg1.get_TextMatrix(debugging, 8)
            get_last_Flexrw_Ind = Trim(msfg1.get_TextMatrix(last_row, 8))

        End If
        ' When the chosen row is the remembered one, there is nothing further to step to. tcode is
        ' returned and the saved progress is cleared.
        If get_last_Flexrw_Ind = selrow Then
            get_last_Flexrw_Ind = tcode
            NextflexRowGlob = ""
        End If
        Return get_last_Flexrw_Ind
er_:
        msglog(Err.Description & " get_last_Flexrw_Ind ", False, True)
        Return selr
    End Function

    ''' <summary>
    ''' Builds a key as ddmmyyyy, then six characters from a random number, then HhNnSs. For
    ''' example, Rnd giving 123.4567 becomes "1230456…", so the middle part is "123045". The
    ''' appended "123456" pads short numbers to six characters.
    ''' </summary>
    Public Function key_gen(Optional ByRef schema_error As String = "") As String
        On Error GoTo er_
        Dim tempkey, tDate2 As String


        Randomize()
        tempkey = CStr(600 * Rnd())
        tempkey = Replace(tempkey & "123456", ".", "0")
        tempkey = Mid(tempkey, 1, 6)
        key_gen = VB6.Format(Today, "dd") & VB6.Format(Today, "mm") & VB6.Format(Today, "yyyy") & tempkey & VB6.Format(TimeOfDay, "Hh") & VB6.Format(TimeOfDay, "Nn") & VB6.Format(TimeOfDay, "Ss")
        Exit Function
er_:
        ' Errors are appended to the caller's schema_error in $%$ markers, as well as being
        ' logged.
        schema_error = schema_error & Space(10) & "$%$ Proc: key_gen  Error :" & Err.Description & " $%$"
        msglog(Err.Description & Space(10) & "key_gen", False, True)
        Exit Function
    End Function

	
	''' <summary>
	''' Reads a value from another form's grid with get_value_at_index, returning Nothing if no grid
	''' was selected or an error occurred. code is ByRef and loses any "!!row," prefix.
	''' </summary>
	Private Function search_form1_And_Getval(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef code As String, ByRef Form As String, Optional ByVal flgYRCH As Boolean = False) As Object
        On Error GoTo er_
        Dim flg As Boolean
        Dim rtmsfg As AxwingridCAERPV1.Axwingrid
        Dim tempval As Object
        Dim tmp As String
        Dim savedRow As Integer
        search_form1_And_Getval = Nothing
        ' "PINFO" reads the passed grid. The current form or reference table reads the
        ' msfg_enter_det grid, but only when loaded_enterdet_grd is 11. Any other form reads
        ' MDIItax's grid, index 2 for FORM3CD and 1 otherwise, from the B4YRCH set when flgYRCH is
        ' set.
        If Form <> "PINFO" Then
            If (UCase(Form) = UCase(frmforms_form_name) Or UCase(Form) = UCase(ref_table_name)) And loaded_enterdet_grd > 0 Then
                If loaded_enterdet_grd = 11 Then
                    flg = True
                End If
                rtmsfg = CType(frmmain.Controls("msfg_enter_det"), AxwingridCAERPV1.Axwingrid)
            Else
                flg = True
                If flgYRCH Then
                    If UCase(Trim(Form)) = "FORM3CD" Then
                        rtmsfg = MDIItax.MSFGFRM1B4YRCH(2)
                    Else
                        rtmsfg = MDIItax.MSFGFRM1B4YRCH(1)
                    End If
                Else
                    If UCase(Trim(Form)) = "FORM3CD" Then
                        rtmsfg = MDIItax.MSFGFRM1(2)
                    Else
                        rtmsfg = MDIItax.MSFGFRM1(1)
                    End If
                End If
            End If
        Else
            rtmsfg = msfg1 : flg = True
        End If
        savedRow = frow
        ' "!!n," sets the row to read from. For example, "!!4,X" reads code "X" at row 4. Without
        ' the prefix, row 0 is used.
        If InStr(1, code, "!!") > 0 Then
            tmp = Mid(code, InStr(1, code, "!!") + 2)
            frow = CInt(Val(Mid(tmp, 1, InStr(1, tmp, ",") - 1)))
            code = Mid(code, InStr(1, code, ",") + 1)
        Else
            frow = 0
        End If
        If flg Then search_form1_And_Getval = get_value_at_index(rtmsfg, code, True, False, "")
        ' Puts back the caller's row pointer, which the evaluation above depends on.
        frow = savedRow
        Exit Function
er_:
        msglog(Err.Description & Space(10) & "search_form1_And_Getval", False, True)

        Exit Function
    End Function
	
	''' <summary>
	''' Like search_form1_And_Getval but always reads the given grid with frow set to 0, restoring
	''' frow afterwards.
	''' </summary>
	Private Function search_form1_And_Getval_mis(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef code As String, ByRef Form As String) As Object
        On Error GoTo er_
        Dim savedRow As Integer
        savedRow = frow
        frow = 0
        search_form1_And_Getval_mis = get_value_at_index(msfg1, code, True, False, "")
        frow = savedRow
        Exit Function
er_:
        msglog(Err.Description & Space(10) & "search_form1_And_Getval_mis", False, True)

        Exit Function
    End Function
End Module
