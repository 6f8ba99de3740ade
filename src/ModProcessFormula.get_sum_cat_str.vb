' Resolves one formula token of the form
' get_sum_cat_str(@<type>UP|DN<column>,<match>»<col>»<value>...) against a grid. Backtick and
' symbol markers in the token switch modes. The text after "@" names the category type and the
' value column, and the text after the first comma gives the value to match plus optional
' column/value pairs. Rows whose column 14 equals the type are scanned up or down from a start
' row, and each qualifying row adds to a numeric total, is appended to a joined text list, or
' supplies a single first value. With the "ß" marker the routine instead returns the value cell of
' the first fully matching row, and can copy that row's column 8 into frmmain.msfgxml. It shares
' state with the rest of the program: it resets checkblankflag, may set notblank, consumes
' in_subwindow and reads frow.
Partial Module ModProcessFormula

    ''' <summary>
    ''' Always returns a String, so a numeric total is converted from the Double accumulator; for
    ''' example, 1200 plus -200.5 comes back as "999.5". bChkInstr1 is set True for the caller when
    ''' the token lacks `IM0`. On the downward path parentwindowIndex is trimmed in place.
    ''' </summary>
    Public Function get_sum_cat_str(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal code As String, Optional ByRef frm1_grd_flag As Boolean = False, Optional ByRef bChkInstr1 As Boolean = False, Optional ByRef parentwindowIndex As String = "") As String

        '************************************************************
        '*  Function Name     :     	get_sum_cat_str()
        '*  Return Value      :     string
        '*************************************************************/
        Dim tr_select_flag As Boolean
        Dim vFlag As Boolean
        Dim fCode As Byte
        Dim jsCode As Byte
        Dim tmp_i As Integer
        Dim upflag As Boolean
        Dim pinfoflag As Boolean
        Dim firstval As Boolean
        Dim igval As Boolean
        Dim deffrm As String
        Dim deffrmflag As Boolean
        Dim igvalwo As Byte
        Dim flag_y As Boolean
        Dim chk_13 As Boolean
        Dim search_flag As Boolean
        Dim vmatch As Boolean
        Dim PickFrom As Byte
        Dim sfieldtype As String
        Dim close1val As String
        Dim ii, ic1, ic2 As Integer

        ' Default result, which stays in place when the lookup path finds no row or the error
        ' handler runs before any result is assigned.
        get_sum_cat_str = ""
        On Error GoTo sumerr
        Dim tmpT_str As String
        Dim sumdwntr As Integer
        Dim stri As Integer
        ' Running total for the summing path.
        Dim sumint As Double
        Dim indx As Integer
        Dim strdft As String
        Dim strwr As String
        Dim orgcode As String
        ' -2 means the pair list has not been split yet. It becomes the real upper bound of close1
        ' once strdft is split.
        Dim close1_UBound As Integer = -2
        Dim tcode As String = ""
        ' Accumulates joined or first-value text for the `JS` and `FV` modes.
        Dim tr_str As String = ""
        Dim close1() As String = Nothing
        Dim strFrom As String = ""

        deffrm = ""
        sumint = 0
        stri = 0
        tmp_i = 0
        sfieldtype = ""
        'Handle Blank Fields
        orgcode = code
        ' Shared flag, cleared on every call so a "~" seen in an earlier token does not carry over
        ' to this one.
        checkblankflag = False
        ' Absence of `IM0` is reported back through the ByRef bChkInstr1. It is never set False
        ' here, so a caller's True stays True.
        If InStr(1, code, "`IM0`", CompareMethod.Text) = 0 Then
            bChkInstr1 = True
        End If
        code = Replace(code, "`IM0`", "", , , CompareMethod.Text)
        ' `EQ` sets igvalwo, which is only passed on to ChkInstrMatched.
        If InStr(1, code, "`EQ`", CompareMethod.Text) > 0 Then
            igvalwo = 1
            code = Replace(code, "`EQ`", "", , , CompareMethod.Text)
        End If
        ' `OL` is honoured only when ay_First_part is 2016 or later. In earlier years the marker
        ' stays in code.
        If ay_First_part >= 2016 Then
            If InStr(1, code, "`OL`", CompareMethod.Text) > 0 Then
                igval = True
                code = Replace(code, "`OL`", "", , , CompareMethod.Text)
            End If
        End If

        ' And binds tighter than Or, so this reads (GST_Software = 1 And ay_First_part >= 2016) Or
        ' ay_First_part >= 2017.
        If GST_Software = 1 And ay_First_part >= 2016 Or ay_First_part >= 2017 Then
            If InStr(1, code, "`UV`", CompareMethod.Text) > 0 Then
                ' `UV` asks for joined text without repeated entries; see the duplicate check in
                ' the join branches.
                vFlag = True
                code = Replace(code, "`UV`", "", , , CompareMethod.Text)
            End If

            If InStr(1, code, "`FV`", CompareMethod.Text) > 0 Then
                ' `FV` makes a scan stop at the first qualifying row and return its value as text
                ' instead of summing.
                firstval = True
                code = Replace(code, "`FV`", "", , , CompareMethod.Text)
            End If
            If InStr(1, code, "`DF`", CompareMethod.Text) > 0 Then
                ' deffrm is the text between the first two `DF` markers; for example,
                ' `DF`DD/MM/YYYY`DF` gives "DD/MM/YYYY". Only the markers themselves are removed
                ' from code, not that text.
                deffrm = Mid(code, InStr(1, code, "`DF`", CompareMethod.Text) + Len("`DF`"))
                deffrm = Mid(deffrm, 1, InStr(1, deffrm, "`DF`", CompareMethod.Text) - 1)
                deffrmflag = True
                code = Replace(code, "`DF`", "", , , CompareMethod.Text)
            End If
        End If

        If InStr(1, code, "÷B÷", CompareMethod.Text) > 0 Then
            ' strFrom is the text between the first two ÷B÷ markers, parsed later as "row|column"
            ' of a frmmain.msfgxml cell. It is used only by the lookup path.
            strFrom = Mid(code, InStr(1, code, "÷B÷", CompareMethod.Text) + 3)
            strFrom = Mid(strFrom, 1, InStr(strFrom, "÷B÷") - 1)
            ' Cuts from the first ÷B÷ through the last one; for example, "a÷B÷3|2÷B÷b" becomes
            ' "ab".
            code = Mid(code, 1, InStr(1, code, "÷B÷", CompareMethod.Text) - 1) & Mid(code, InStrRev(code, "÷B÷", , CompareMethod.Text) + 3)
        End If

        ' "~" turns on blank detection: a non-blank value cell on any summed row then sets the
        ' shared notblank flag.
        If InStr(1, code, "~", CompareMethod.Binary) > 0 Then
            checkblankflag = True
            code = Replace(code, "~", "", , , CompareMethod.Binary)
        End If

        ' `TR` lets the lookup path accept a match that differs only by surrounding spaces.
        If InStr(1, code, "`TR`", CompareMethod.Binary) > 0 Then
            tr_select_flag = True
            code = Replace(code, "`TR`", "", , , CompareMethod.Binary)

        End If

        ' "ß" selects the lookup path. Without an accompanying "µ" it also swaps msfg1 for
        ' MDIItax.MSFG_Pinfo; because msfg1 is ByVal, the caller's grid reference is unchanged.
        If InStr(1, code, "ß", CompareMethod.Binary) > 0 Then
            code = Replace(code, "ß", "", , , CompareMethod.Binary)
            pinfoflag = True
            If InStr(1, code, "µ", CompareMethod.Binary) = 0 Then
                msfg1 = MDIItax.MSFG_Pinfo
            Else
                code = Replace(code, "µ", "", , , CompareMethod.Binary)
            End If
        End If

        ' `JS`x`JS` supplies the separator x and switches from summing to joining values as text.
        If InStr(1, code, "`JS`", CompareMethod.Text) > 0 Then
            jsCode = 1
            tcode = Mid(code, InStr(1, code, "`JS`", CompareMethod.Text) + Len("`JS`"))
            tcode = Mid(tcode, 1, InStr(1, tcode, "`JS`", CompareMethod.Text) - 1)
            ' Removes the whole `JS`...`JS` span. The word VBNEWLINE, in any letter case, is then
            ' turned into a real line break.
            code = Replace(code, "`JS`" & tcode & "`JS`", "", , , CompareMethod.Text)
            Select Case UCase(tcode)
                Case "VBNEWLINE"
                    tcode = vbNewLine
            End Select
        End If
        ' `RC` strips commas from each value before it is returned or joined; for example,
        ' "1,20,000" becomes "120000".
        If InStr(1, code, "`RC`", CompareMethod.Text) > 0 Then
            fCode = 1
            code = Replace(code, "`RC`", "", , , CompareMethod.Text)
        End If

        'code is the tpl_map field filled in the data base for eg get_sum_cat_str(@N4UP20,`DF`DD/MM/YYYY`DF`43,EQ) orr get_sum_cat_str(@N4UP22,`JS`vbnewload`JS`
        tmp_i = InStr(1, orgcode, "@", CompareMethod.Binary)
        ' For get_sum_cat_str(@N4UP20,Salary»3»Y), strwr is "@N4UP20": the text from "@" up to,
        ' but not including, the first comma after it.
        strwr = Trim(Mid(orgcode, tmp_i, InStr(tmp_i, orgcode, ",", CompareMethod.Binary) - tmp_i))
        ' For the same token, strdft is "Salary»3»Y": everything between that comma and the last
        ' ")".
        strdft = Trim(Mid(orgcode, InStr(tmp_i, orgcode, ",", CompareMethod.Binary) + 1, InStrRev(orgcode, ")", , CompareMethod.Binary) - InStr(tmp_i, orgcode, ",", CompareMethod.Binary) - 1))

        ' Set when the pair list itself has a column above 35, so the later value-column test
        ' reuses that decision instead of recomputing it.
        Dim ok_temp_sw As Boolean = False

        If strdft <> "" Then
            'in fun amt subtract
            If Mid(strdft, 1, 1) = "«" Then
                strdft = "»" & Mid(strdft, 2)
                flag_y = True
            End If
            ' close1(0) is the value to match. Odd slots hold column numbers and the following
            ' even slots hold the expected text, so "Salary»3»Y»40»X" gives the pairs (3,"Y") and
            ' (40,"X").
            close1 = Split(strdft, "»")
            If strdft = "" Then
                close1_UBound = -1
            Else
                close1_UBound = UBound(close1)
            End If
            chk_13 = False
            ' The first column above 35 decides chk_13 for the whole list. The test passes when
            ' frm1_grd_flag is set, or when getGridname reports MSFGFRM1 or MSFG_PINFO and the
            ' grid sits on the MDIITAX form.
            For indx = 1 To close1_UBound - 1 Step 2
                If Val(close1(indx)) > 35 Then
                    'FOR GRID MSFG1 SOURCE AMTS OF ITR1 AND B/S SHOULD NOT BE SUBTRACTED
                    If frm1_grd_flag Then
                        chk_13 = True
                    Else
                        If UCase(getGridname(msfg1)) = "MSFGFRM1" Then
                            If UCase(msfg1.FindForm.Name) = "MDIITAX" Then
                                chk_13 = True
                            End If
                        ElseIf UCase(getGridname(msfg1)) = "MSFG_PINFO" Then
                            If UCase(msfg1.FindForm.Name) = "MDIITAX" Then
                                chk_13 = True
                            End If
                        End If
                    End If
                    ok_temp_sw = True
                    Exit For
                End If
            Next indx
            ' Every column above 35 is then shifted down by 14; for example, the pair (40,"X")
            ' becomes (26,"X") while column 3 stays 3.
            If chk_13 Then
                For indx = 1 To close1_UBound - 1 Step 2
                    If Val(close1(indx)) > 35 Then
                        close1(indx) = Val(close1(indx)) - 14
                    End If
                Next indx
            End If
            ' From here on, strdft holds only the match value.
            strdft = close1(0)
        End If

        ' Without a match value there is nothing to select. The summing path returns "0" (sumint
        ' converted to text), while the lookup and join paths return the empty string.
        If strdft = "" And flag_y = False Then

            If pinfoflag = False And jsCode = 0 Then
                get_sum_cat_str = sumint
            End If
            close1 = Nothing
            Exit Function
        End If

        ' "@N4UP20" gives sfieldtype "N4" (the text between "@" and "UP") and sumdwntr 20 (the
        ' number after "UP"). With neither UP nor DN present, sfieldtype is "", sumdwntr
        ' is 0 and upflag is False.
        If InStr(1, UCase(strwr), "UP", CompareMethod.Binary) > 0 Then
            sfieldtype = Trim(Mid(strwr, 2, InStr(1, UCase(strwr), "UP", CompareMethod.Binary) - 2))
            sumdwntr = Val(Trim(Mid(strwr, InStr(1, UCase(strwr), "UP", CompareMethod.Binary) + 2)))
            upflag = True

        ElseIf InStr(1, UCase(strwr), "DN", CompareMethod.Binary) > 0 Then
            sfieldtype = Trim(Mid(strwr, 2, InStr(1, UCase(strwr), "DN", CompareMethod.Binary) - 2))
            sumdwntr = Val(Trim(Mid(strwr, InStr(1, UCase(strwr), "DN", CompareMethod.Binary) + 2)))
            upflag = False
        End If
        'in fun amt subtract
        If ok_temp_sw = False Then
            chk_13 = False
            If sumdwntr > 35 Then
                'FOR GRID MSFG1 SOURCE AMTS OF ITR1 AND B/S SHOULD NOT BE SUBTRACTED
                If frm1_grd_flag Then
                    chk_13 = True
                Else
                    If UCase(getGridname(msfg1)) = "MSFGFRM1" Then
                        If UCase(msfg1.FindForm.Name) = "MDIITAX" Then
                            chk_13 = True
                        End If
                    ElseIf UCase(getGridname(msfg1)) = "MSFG_PINFO" Then
                        If UCase(msfg1.FindForm.Name) = "MDIITAX" Then
                            chk_13 = True
                        End If
                    End If
                    'Catagory id barrabar hai toh 14 minus karo*******************
                End If
            End If
        End If
        ' For example, @N4UP40 reads column 26 on a grid that passes the test, and column 40 on
        ' any other grid.
        If chk_13 AndAlso sumdwntr > 35 Then
            sumdwntr = sumdwntr - 14
        End If

        ' in_subwindow is consumed once: a "sub" request clears it, switches to frmmain.msfg1 and
        ' starts at row 20. Otherwise the summing path starts at the shared frow and the lookup
        ' path starts at row 0.
        If InStr(1, in_subwindow, "sub") > 0 Then
            in_subwindow = ""
            msfg1 = frmmain.msfg1
            stri = 20
        Else
            If pinfoflag = False Then
                stri = frow
            Else
                stri = 0
            End If
        End If

        If pinfoflag = False Then
            ' A grid whose top-left cell reads MAIN is scanned by block. arrindexposition gives
            ' the first row for the type's leading digit, and the scan ends at the first row whose
            ' column 8 starts with a different digit.
            If Trim(msfg1.TextMatrix(0, 0)) = "MAIN" Then
                Dim k, idx1 As Integer
                ' Val of the first character: sfieldtype "4A" gives k = 4, while "N4" starts with
                ' a letter and gives k = 0.
                k = Val(Left(sfieldtype, 1))
                idx1 = arrindexposition(k)

                ' -1 means there is no block for that digit, so the result is "0" or empty text.
                If idx1 = -1 Then
                    sumint = 0
                    tr_str = ""
                Else
                    For ii = idx1 To msfg1.Rows - 1
                        If Val(Left(Trim(msfg1.TextMatrix(ii, 8)), 1)) <> k Then
                            Exit For
                        End If
                        If msfg1.TextMatrix(ii, 14) = sfieldtype Then
                            ' Rows must match the type in column 14 and pass ChkInstrMatched with
                            ' PickFrom 1. This block never switches to column 3.
                            If (ChkInstrMatched(msfg1, bChkInstr1, 1, strdft, close1, ii, flag_y, orgcode, igvalwo, igval, close1_UBound)) Then
                                ' With `FV`, the first qualifying row wins and ends the loop, and
                                ' its value replaces tr_str rather than being appended.
                                If firstval Then
                                    If deffrmflag Then
                                        ' Column 8 is never reformatted. Any other column goes
                                        ' through get_required_format as "value,format)", which
                                        ' mirrors the formula argument form.
                                        If sumdwntr = 8 Then
                                            tmpT_str = msfg1.TextMatrix(ii, sumdwntr)
                                        Else
                                            tmpT_str = get_required_format(msfg1.TextMatrix(ii, sumdwntr) & "," & deffrm & ")")
                                        End If
                                    Else
                                        tmpT_str = msfg1.TextMatrix(ii, sumdwntr)
                                    End If
                                    If fCode = 1 Then
                                        tr_str = Replace(tmpT_str, ",", "", , , CompareMethod.Binary)
                                    Else
                                        tr_str = tmpT_str
                                    End If
                                    Exit For
                                Else
                                    If jsCode = 0 Then
                                        If Trim(msfg1.TextMatrix(ii, sumdwntr)) <> "" Then
                                            ' Blank detection only records that a value exists; it
                                            ' does not change the total.
                                            If checkblankflag Then
                                                notblank = True
                                            End If
                                        End If
                                        ' A "-" in column 10 marks a row to be subtracted. Before
                                        ' 2016 the absolute value is subtracted, so 500 and -500
                                        ' both lower the total by 500. From 2016 such rows are
                                        ' logged through SpecialErrorMsgLog and left out of the
                                        ' total.
                                        If InStr(1, Trim(msfg1.TextMatrix(ii, 10)), "-", CompareMethod.Binary) > 0 Then
                                            If ay_First_part >= 2016 Then
                                                Dim j As String = "Negative Value Unhandled"
                                                Dim rName As String = "get_sum_cat_str-1"
                                                Dim str As String = "fieldtype=" & msfg1.TextMatrix(ii, 10) & ", CellVal = " & msfg1.TextMatrix(ii, sumdwntr) & ", desc = " & msfg1.TextMatrix(0, 1) & ", tCode=" & orgcode
                                                Call SpecialErrorMsgLog(j, rName, str, msfg1, True, False, False, False, -1)
                                            Else
                                                sumint = sumint + Math.Abs(val_clear_coma(msfg1.TextMatrix(ii, sumdwntr))) * -1
                                            End If
                                        Else
                                            sumint = sumint + val_clear_coma(msfg1.TextMatrix(ii, sumdwntr))
                                        End If
                                    Else
                                        ' Join mode: each value is appended followed by tcode, so
                                        ' the text keeps a trailing separator; with tcode "/" the
                                        ' result looks like "A/B/".
                                        If deffrmflag Then
                                            If sumdwntr = 8 Then
                                                tmpT_str = msfg1.TextMatrix(ii, sumdwntr)
                                            Else
                                                tmpT_str = get_required_format(msfg1.TextMatrix(ii, sumdwntr) & "," & deffrm & ")")
                                            End If
                                        Else
                                            tmpT_str = msfg1.TextMatrix(ii, sumdwntr)
                                        End If

                                        If vFlag = False Then
                                            If fCode = 1 Then
                                                tr_str = tr_str & Replace(tmpT_str, ",", "", , , CompareMethod.Binary)
                                            Else
                                                tr_str = tr_str & tmpT_str
                                            End If
                                            tr_str = tr_str & tcode
                                        Else
                                            If fCode = 1 Then
                                                ' With `UV`, a value is skipped when it already
                                                ' appears as a whole entry. Prefixing tcode to
                                                ' tr_str delimits the first entry too, so with tcode
                                                ' "/" and tr_str "A/B/", "B" is found as "/B/" and
                                                ' skipped while "AB" is appended. The compare
                                                ' ignores case.
                                                If InStr(1, tcode & tr_str, tcode & Replace(tmpT_str, ",", "", , , CompareMethod.Binary) & tcode, CompareMethod.Text) = 0 Then
                                                    tr_str = tr_str & Replace(tmpT_str, ",", "", , , CompareMethod.Binary)
                                                    tr_str = tr_str & tcode
                                                End If
                                            Else
                                                If InStr(1, tcode & tr_str, tcode & tmpT_str & tcode, CompareMethod.Text) = 0 Then
                                                    tr_str = tr_str & tmpT_str
                                                    tr_str = tr_str & tcode
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next ii
                End If
            Else
                ' PickFrom is the column ChkInstrMatched compares against. It becomes 3 at the
                ' first row whose column 19 contains an F, and stays 3 for the rest of the scan
                ' because it is never reset.
                PickFrom = 1
                If upflag Then
                    ' UP scans from the row above stri back to row 0, so nearer rows are met
                    ' first, and with `FV` the nearest qualifying row is returned.
                    For ii = stri - 1 To 0 Step -1
                        If msfg1.TextMatrix(ii, 14) = sfieldtype Then
                            If InStr(1, msfg1.TextMatrix(ii, 19), "F", CompareMethod.Binary) > 0 Then
                                PickFrom = 3
                            End If
                            If (ChkInstrMatched(msfg1, bChkInstr1, PickFrom, strdft, close1, ii, flag_y, orgcode, igvalwo, igval, close1_UBound)) Then
                                If firstval Then
                                    If deffrmflag Then
                                        If sumdwntr = 8 Then
                                            tmpT_str = msfg1.TextMatrix(ii, sumdwntr)
                                        Else
                                            tmpT_str = get_required_format(msfg1.TextMatrix(ii, sumdwntr) & "," & deffrm & ")")
                                        End If
                                    Else
                                        tmpT_str = msfg1.TextMatrix(ii, sumdwntr)
                                    End If
                                    If fCode = 1 Then
                                        tr_str = Replace(tmpT_str, ",", "", , , CompareMethod.Binary)
                                    Else
                                        tr_str = tmpT_str
                                    End If
                                    Exit For
                                Else
                                    ' The same sum, blank and negative-row rules apply as in the
                                    ' MAIN block.
                                    If jsCode = 0 Then
                                        If Trim(msfg1.TextMatrix(ii, sumdwntr)) <> "" Then
                                            If checkblankflag Then
                                                notblank = True
                                            End If
                                        End If
                                        If InStr(1, Trim(msfg1.TextMatrix(ii, 10)), "-", CompareMethod.Binary) > 0 Then
                                            If ay_First_part >= 2016 Then
                                                Dim j As String = "Negative Value Unhandled"
                                                Dim rName As String = "get_sum_cat_str-2"
                                                Dim str As String = "fieldtype=" & msfg1.TextMatrix(ii, 10) & ", CellVal = " & msfg1.TextMatrix(ii, sumdwntr) & ", desc = " & msfg1.TextMatrix(0, 1) & ", tCode=" & orgcode
                                                Call SpecialErrorMsgLog(j, rName, str, msfg1, True, False, False, False, -1)
                                            Else
                                                sumint = sumint + Math.Abs(val_clear_coma(msfg1.TextMatrix(ii, sumdwntr))) * -1
                                            End If
                                        Else
                                            sumint = sumint + val_clear_coma(msfg1.TextMatrix(ii, sumdwntr))
                                        End If
                                    Else
                                        ' The same formatting and duplicate-skipping join rules
                                        ' apply as in the MAIN block.
                                        If deffrmflag Then
                                            If sumdwntr = 8 Then
                                                tmpT_str = msfg1.TextMatrix(ii, sumdwntr)
                                            Else
                                                tmpT_str = get_required_format(msfg1.TextMatrix(ii, sumdwntr) & "," & deffrm & ")")
                                            End If
                                        Else
                                            tmpT_str = msfg1.TextMatrix(ii, sumdwntr)
                                        End If

                                        If vFlag = False Then
                                            If fCode = 1 Then
                                                tr_str = tr_str & Replace(tmpT_str, ",", "", , , CompareMethod.Binary)
                                            Else
                                                tr_str = tr_str & tmpT_str
                                            End If
                                            tr_str = tr_str & tcode
                                        Else
                                            If fCode = 1 Then
                                                If InStr(1, tcode & tr_str, tcode & Replace(tmpT_str, ",", "", , , CompareMethod.Binary) & tcode, CompareMethod.Text) = 0 Then
                                                    tr_str = tr_str & Replace(tmpT_str, ",", "", , , CompareMethod.Binary)
                                                    tr_str = tr_str & tcode
                                                End If
                                            Else
                                                If InStr(1, tcode & tr_str, tcode & tmpT_str & tcode, CompareMethod.Text) = 0 Then
                                                    tr_str = tr_str & tmpT_str
                                                    tr_str = tr_str & tcode
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next ii
                Else
                    ' DN can be narrowed to a parent window when GST_Software is 1. The first row
                    ' whose column 8 equals parentwindowIndex is found; if its column 17 holds a
                    ' "+" entry, the scan starts wherever searchforcategory places it, beginning
                    ' from the next row whose column 0 equals that entry.
                    If upflag = False Then
                        ' Trimming changes the caller's value too, because the parameter is ByRef.
                        parentwindowIndex = Trim(parentwindowIndex)
                        If parentwindowIndex <> "" And GST_Software = 1 Then
                            For ic1 = 0 To msfg1.Rows - 1
                                If Trim(msfg1.TextMatrix(ic1, 8)) = parentwindowIndex Then
                                    If InStr(1, msfg1.TextMatrix(ic1, 17), "+", CompareMethod.Binary) > 0 Then
                                        Dim VarClmStr As String
                                        VarClmStr = UCase(Trim(msfg1.TextMatrix(ic1, 17)))
                                        For ic2 = ic1 + 1 To msfg1.Rows - 1
                                            If UCase(Trim(msfg1.TextMatrix(ic2, 0))) = VarClmStr Then
                                                stri = searchforcategory(msfg1, sfieldtype, ic2, 0, msfg1.TextMatrix(ic2, 0))
                                                search_flag = True
                                                Exit For

                                            End If
                                        Next ic2
                                    End If

                                    ' Only the first row with that index is examined. If it has no
                                    ' "+" entry, or no matching row follows, search_flag stays
                                    ' False and nothing is read, giving "0" or empty text.
                                    Exit For
                                End If
                            Next ic1
                        Else
                            ' Without a parent window, the scan simply runs from stri to the last
                            ' row.
                            search_flag = True
                        End If
                        If search_flag Then
                            For ii = stri To msfg1.Rows - 1
                                If msfg1.TextMatrix(ii, 14) = sfieldtype Then
                                    ' The F check sets PickFrom to column 3 for the remainder of
                                    ' this scan, as in the upward scan.
                                    If InStr(1, msfg1.TextMatrix(ii, 19), "F", CompareMethod.Binary) > 0 Then
                                        PickFrom = 3
                                    End If
                                    If (ChkInstrMatched(msfg1, bChkInstr1, PickFrom, strdft, close1, ii, flag_y, orgcode, igvalwo, igval, close1_UBound)) Then
                                        If firstval Then
                                            If deffrmflag Then
                                                If sumdwntr = 8 Then
                                                    tmpT_str = msfg1.TextMatrix(ii, sumdwntr)
                                                Else
                                                    tmpT_str = get_required_format(msfg1.TextMatrix(ii, sumdwntr) & "," & deffrm & ")")
                                                End If
                                            Else
                                                tmpT_str = msfg1.TextMatrix(ii, sumdwntr)
                                            End If
                                            If fCode = 1 Then
                                                tr_str = Replace(tmpT_str, ",", "", , , CompareMethod.Binary)
                                            Else
                                                tr_str = tmpT_str
                                            End If
                                            Exit For
                                        Else
                                            ' Summing and joining follow the same rules as the
                                            ' upward scan.
                                            If jsCode = 0 Then
                                                If Trim(msfg1.TextMatrix(ii, sumdwntr)) <> "" Then
                                                    If checkblankflag Then
                                                        notblank = True
                                                    End If
                                                End If
                                                If InStr(1, Trim(msfg1.TextMatrix(ii, 10)), "-", CompareMethod.Binary) > 0 Then
                                                    If ay_First_part >= 2016 Then
                                                        Dim j As String = "Negative Value Unhandled"
                                                        Dim rName As String = "get_sum_cat_str-3"
                                                        Dim str As String = "fieldtype=" & msfg1.TextMatrix(ii, 10) & ", CellVal = " & msfg1.TextMatrix(ii, sumdwntr) & ", desc = " & msfg1.TextMatrix(0, 1) & ", tCode=" & orgcode
                                                        Call SpecialErrorMsgLog(j, rName, str, msfg1, True, False, False, False, -1)
                                                    Else
                                                        sumint = sumint + Math.Abs(val_clear_coma(msfg1.TextMatrix(ii, sumdwntr))) * -1
                                                    End If
                                                Else
                                                    sumint = sumint + val_clear_coma(msfg1.TextMatrix(ii, sumdwntr))
                                                End If
                                            Else
                                                If deffrmflag Then
                                                    If sumdwntr = 8 Then
                                                        tmpT_str = msfg1.TextMatrix(ii, sumdwntr)
                                                    Else
                                                        tmpT_str = get_required_format(msfg1.TextMatrix(ii, sumdwntr) & "," & deffrm & ")")
                                                    End If
                                                Else
                                                    tmpT_str = msfg1.TextMatrix(ii, sumdwntr)
                                                End If

                                                If Not vFlag Then
                                                    If fCode = 1 Then
                                                        tr_str = tr_str & Replace(tmpT_str, ",", "", , , CompareMethod.Binary)
                                                    Else
                                                        tr_str = tr_str & tmpT_str
                                                    End If
                                                    tr_str = tr_str & tcode
                                                Else
                                                    If fCode = 1 Then
                                                        If InStr(1, tcode & tr_str, tcode & Replace(tmpT_str, ",", "", , , CompareMethod.Binary) & tcode, CompareMethod.Text) = 0 Then
                                                            tr_str = tr_str & Replace(tmpT_str, ",", "", , , CompareMethod.Binary)
                                                            tr_str = tr_str & tcode
                                                        End If
                                                    Else
                                                        If InStr(1, tcode & tr_str, tcode & tmpT_str & tcode, CompareMethod.Text) = 0 Then
                                                            tr_str = tr_str & tmpT_str
                                                            tr_str = tr_str & tcode
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                Else
                                    ' With a parent window, the rows of the category must be
                                    ' contiguous: the first row of another type ends the scan.
                                    If parentwindowIndex <> "" And GST_Software = 1 Then
                                        Exit For
                                    End If
                                End If
                            Next ii
                        End If
                    End If
                End If
            End If
            ' Sum results go back as text converted from the Double. `JS` or `FV` results return
            ' tr_str, and when GST_Software is 1 an empty list becomes the bare separator.
            If (jsCode = 0 And firstval = False) Then
                get_sum_cat_str = sumint
            Else
                If GST_Software = 1 Then
                    If tr_str = "" Then
                        tr_str = tcode
                    End If
                    get_sum_cat_str = tr_str
                Else
                    get_sum_cat_str = tr_str
                End If
            End If
        Else
            ' Lookup path ("ß"): returns the raw value cell of the first matching row, with
            ' nothing summed, formatted or comma-stripped. UP tokens skip this block and end with
            ' the empty result.
            PickFrom = 1

            If upflag = False Then
                ' Same parent-window narrowing as the summing path, except that the index
                ' comparison ignores letter case.
                If Trim(parentwindowIndex) <> "" And GST_Software = 1 Then
                    For ic1 = 0 To msfg1.Rows - 1
                        If UCase(Trim(msfg1.TextMatrix(ic1, 8))) = UCase(Trim(parentwindowIndex)) Then
                            If InStr(1, msfg1.TextMatrix(ic1, 17), "+", CompareMethod.Binary) > 0 Then
                                Dim VarClmStr As String
                                VarClmStr = UCase(Trim(msfg1.TextMatrix(ic1, 17)))
                                For ic2 = ic1 + 1 To msfg1.Rows - 1
                                    If UCase(Trim(msfg1.TextMatrix(ic2, 0))) = VarClmStr Then
                                        stri = searchforcategory(msfg1, sfieldtype, ic2, 0, msfg1.TextMatrix(ic2, 0))
                                        search_flag = True
                                        Exit For
                                    End If
                                Next ic2
                            End If
                            Exit For
                        End If
                    Next ic1
                Else
                    search_flag = True
                End If

                If search_flag Then

                    ' Uppercased once so each row's match column can be compared without regard to
                    ' case.
                    strdft = UCase(strdft)
                    For ii = stri To msfg1.Rows - 1
                        If msfg1.TextMatrix(ii, 14) = sfieldtype Then

                            If InStr(1, msfg1.TextMatrix(ii, 19), "F", CompareMethod.Binary) > 0 Then
                                PickFrom = 3
                            End If

                            chk_13 = False
                            ' A leading « (flag_y) skips the value test. Otherwise the match
                            ' column must equal strdft exactly after uppercasing, or with `TR`
                            ' after trimming both sides, so " SALARY" matches "SALARY" only with
                            ' `TR`.
                            If flag_y Then
                                chk_13 = True
                            Else
                                close1val = UCase(msfg1.TextMatrix(ii, PickFrom))
                                If close1val = strdft Then
                                    chk_13 = True
                                Else
                                    If Trim(close1val) = Trim(strdft) And tr_select_flag Then
                                        chk_13 = True
                                    End If
                                End If
                            End If
                            If chk_13 Then
                                vmatch = True
                                ' Every (column, value) pair must also match, ignoring case and
                                ' surrounding spaces, and one mismatch rejects the row. Columns
                                ' above 35 have already been shifted down by 14.
                                For indx = 1 To IIf(close1_UBound <> -2, close1_UBound, UBound(close1)) - 1 Step 2
                                    If UCase(Trim(msfg1.TextMatrix(ii, Val(close1(indx))))) <> UCase(Trim(close1(indx + 1))) Then
                                        vmatch = False
                                        Exit For
                                    End If
                                Next indx
                                If vmatch = True Then
                                    close1 = Nothing
                                    If strFrom <> "" Then
                                        ' For example, strFrom "5|2" writes the matched row's
                                        ' column 8 into frmmain.msfgxml at row 5, column 2 before
                                        ' the value is returned.
                                        frmmain.msfgxml.TextMatrix(Mid(strFrom, 1, InStr(1, strFrom, "|", CompareMethod.Binary) - 1), Mid(strFrom, InStr(1, strFrom, "|", CompareMethod.Binary) + 1)) = msfg1.TextMatrix(ii, 8)
                                    End If
                                    get_sum_cat_str = msfg1.TextMatrix(ii, sumdwntr)
                                    Exit Function
                                End If
                            End If
                        Else
                            ' Here a type mismatch ends the scan whenever a parent window was
                            ' given, whatever the value of GST_Software.
                            If Trim(parentwindowIndex) <> "" Then
                                Exit For
                            End If
                        End If
                    Next ii
                End If
            End If
        End If
        ' Reached when nothing matched on the lookup path, or after a sum or join result has been
        ' assigned.
        close1 = Nothing
        Exit Function

' Any runtime error is logged through msglog with the routine name. The function then returns
' whatever was assigned before the failure, normally the empty string set at entry.
sumerr:
        Call msglog(Err.Description & " get_sum_cat_str ", False, True)
        Exit Function
    End Function

End Module
