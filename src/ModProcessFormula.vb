' Builds one output string by running a formula from column 2 of row rw of MDIItax.MSFGforms once
' for each row of a grid category, ending each formatted value with "^". The formula's markers
' pick the path. FRM16TDS(n) reads a column of frmform16.MSFGform16. Text between "ô" markers runs
' sub-formulas over one msfg1 category. Otherwise tokens such as FORM1, [3CD, FORM3B, [BILLINFO(
' or a comma-separated key choose the source grid, and the category named after "@" is walked row
' by row. Each row's formula goes through get_result_from_formula and then get_format_value. The
' shared frow is reset before each evaluation, and xlcurrowvalues is filled for RX labels.
' Formulas joined by ôINALLROWSô run one after another through the megaformula label, and their
' results build up in dt.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports AxwingridCAERPV1
Partial Module ModProcessFormula

    ''' <summary>
    ''' rw picks the formula row. Any "RS" in label turns on table mode, a case-insensitive "RN"
    ''' returns row counters instead of values, and "RX" reads rows from an external array.
    ''' SourceRow is the msfg1 row where key searches start and is also the number put after "!!".
    ''' ResultIndexesVal is passed ByRef and gets each emitted row's column-8 text. The result is a
    ''' "^"-terminated string, or Nothing on an early exit or an error.
    ''' </summary>
    Public Function get_all_rows_of_category(ByRef rw As Integer, ByRef label As String, ByRef SourceRow As Integer, Optional ByVal flg_genpdf As Boolean = False, Optional ByVal forms_medium As Byte = 0, Optional ByVal Specialxmlflag As Byte = 0, Optional ByVal advrecreate As Boolean = False, Optional ByRef ForCopywintaxChk As Boolean = False, Optional ByRef ResultIndexesVal As String = "") As Object
        Dim cr As Integer, er As Integer
        Dim fnd_cnt As Byte, mwindex As Byte, zz As Byte
        Dim onerowinput As Boolean, megaformulafound As Boolean
        Dim sr As Integer
        Dim tble As Boolean
        Dim chkFORM1_to As Byte
        Dim moreDetXlData(,) As Object
        Dim frmcol As Integer
        Dim sbCategory As String, newformula As String, cind As String, xlcat As String
        Dim foundflg As Boolean
        ' Any runtime error jumps to err_handler, which logs and then falls out of the function.
        ' The function's value is only set just before Exit Function, so after an error it is
        ' still Nothing.
        On Error GoTo err_handler
        cind = ""
        Dim formula As String, pdfformulafound As Boolean, i As Integer, IndSRC As String
        Dim colcnt As Integer, col As Integer
        Dim SRC_grd As Axwingrid, tmpstr As String, rowindex As Integer
        Dim s1 As String, s2 As String, rowcntr As Integer, prvformula As String, rowrefflg As Boolean
        Dim slice As Integer, cpy As String, indx As Integer, x As Integer, spc As Integer, xcurrentrow As Integer
        Dim xlcurrentcat As String, varseg As String, cu As Collection, strresult As String, form3bflg As Boolean
        Dim pstr As String, q As String, megaflg As String
        Dim dt As String = ""
        strresult = ""
        SRC_grd = Nothing
        xlcat = ""
        xlcurrentcat = ""
        moreDetXlData = Nothing
        Dim xlmsg As String = ""

        ' Every early Exit Function below that sets no string returns this Nothing, for example on
        ' a blank formula, a blank MSFGFRM1 Tag or loaded_enterdet_grd equal to 12.
        get_all_rows_of_category = Nothing
100:    cu = New Collection
        ' The "RS" test is case-sensitive, while the "RN" tests below use CompareMethod.Text.
        If InStr(1, label, "RS") > 0 Then tble = True
        formula = Trim(MDIItax.MSFGforms.TextMatrix(rw, 2))
        If Trim(formula) = "" Then
            Exit Function
        End If
        ' When ay_First_part is 2021 or more, the `FST` marker is removed here and fnd_cnt is set,
        ' so replaceFORM1GETVALF rewrites the formula before the grid row loop.
        If ay_First_part >= 2021 Then
            If InStr(1, formula, "`FST`", CompareMethod.Text) > 0 Then
                fnd_cnt = 1
                formula = Replace(formula, "`FST`", "", , , CompareMethod.Text)
            End If
        End If
        ' With GST_Software 1, an RN label and "LB" in the formula, the formula is run once
        ' against MSFGforms and Get_RNLBLFormula's result is returned as it is, with no "^" list
        ' built.
        If GST_Software = 1 AndAlso InStr(1, label, "RN", CompareMethod.Text) > 0 Then
            If InStr(1, formula, "LB", CompareMethod.Text) > 0 Then
                tmpstr = get_result_from_formula(MDIItax.MSFGforms, formula)
                Return Get_RNLBLFormula(tmpstr, label)
            End If
        End If
        pstr = ""
        ' Only the text before the first ôINALLROWSô is processed now; the rest waits in pstr. For
        ' "AôINALLROWSôBôINALLROWSôC", A runs first, then B, then C, and all their values are
        ' appended to one dt.
        indx = InStr(1, formula, "ôINALLROWSô", CompareMethod.Text)
        If indx > 0 Then
            megaformulafound = True
            onerowinput = True
            pstr = Mid(formula, indx + Len("ôINALLROWSô"))
            formula = Mid(formula, 1, indx - 1)

        End If
' Each formula segment re-enters here, and pdfformulafound starts as True again so the category
' loop runs unless a key lookup clears it.
megaformula:
        pdfformulafound = True
        ' For "FRM16TDS(4)", x points just after "(" and spc at ")", so frmcol is 4. Every row
        ' from 1 of that column is formatted and appended. The function returns at once, so
        ' segments still waiting in pstr are never processed.
        If InStr(1, formula, "FRM16TDS") > 0 Then
            x = InStr(1, formula, "(") + 1
            spc = InStr(x, formula, ")")
136:        frmcol = Val(Mid(formula, x, spc - x))
            For i = 1 To frmform16.MSFGform16.Rows - 1
                q = frmform16.MSFGform16.TextMatrix(i, frmcol)
                q = get_format_value(rw, q, label, False, flg_genpdf, forms_medium, Specialxmlflag, advrecreate)
                dt = dt & q & "^"
            Next
            get_all_rows_of_category = dt & ""
            Exit Function
        End If
        ' The text between the first two "ô" is an msfg1 category. Replacing "ôCATô" with one "ô"
        ' and adding a trailing "ô" turns "ôCATôP1ôP2" into "ôP1ôP2ô", which the loop cuts into
        ' "", "P1" and "P2"; the empty piece is skipped.
        If InStr(1, formula, "ô") > 0 Then
            i = InStr(1, formula, "ô") + 1
154:        sbCategory = Mid(formula, i, InStr(i, formula, "ô") - i)
            cr = searchforcategory(frmmain.msfg1, sbCategory, 0, 0, "")
            cind = Replace(formula, "ô" & sbCategory & "ô", "ô")
            cind = cind & "ô"
            rowcntr = 0
            Do While InStr(1, cind, "ô") > 0
                newformula = Mid(cind, 1, InStr(1, cind, "ô") - 1)
                If Trim(newformula) <> "" Then
                    ' varseg is the uppercased text between the nearest "(" before the first "!!"
                    ' and that "!!", so "f(ab!!,2)" gives "AB".
                    i = InStr(1, newformula, "!!")
164:                varseg = UCase(Trim(Mid(newformula, InStrRev(newformula, "(", i) + 1, i - InStrRev(newformula, "(", i) - 1)))
                    ' Only the unbroken run of rows starting at cr is read, because the loop stops
                    ' at the first row whose column 14 is not the category.
                    For i = cr To frmmain.msfg1.Rows - 1
                        If frmmain.msfg1.TextMatrix(i, 14) <> sbCategory Then Exit For
                        IndSRC = Trim(frmmain.msfg1.TextMatrix(i, 17))
169:                    If InStr(1, UCase(IndSRC), varseg) > 0 And InStr(1, IndSRC, "+") > 0 Then
                            frow = 0
                            rowcntr = rowcntr + 1
                            If InStr(1, label, "RN", CompareMethod.Text) > 0 Then
                                ' rowcntr is reset only once before the sub-formula loop, so RN
                                ' numbering carries on across the pieces instead of restarting for
                                ' each one.
                                strresult = rowcntr
                            Else
                                strresult = get_result_from_formula(frmmain.msfg1, Replace(newformula, "!!", "!!" & CStr(i)))
                            End If

                            ' Only the text after the first ":" is kept, so "x:12" becomes "12".
                            If InStr(1, strresult, ":") > 0 Then strresult = Mid(strresult, InStr(1, strresult, ":") + 1)
                            strresult = get_format_value(rw, strresult, label, False, flg_genpdf, forms_medium, Specialxmlflag, advrecreate)
                            dt = dt & strresult & "^"
                        End If
                    Next
                End If
                cind = Mid(cind, InStr(1, cind, "ô") + 1)
            Loop
            get_all_rows_of_category = dt & ""
            Exit Function
        End If
        ' Every remaining "!!" gets SourceRow appended; with SourceRow 7, "!!" becomes "!!7".
        If InStr(1, Trim(formula), "!!") > 0 Then
            q = "!!" & CStr(SourceRow)
            formula = Replace(formula, "!!", q)
        End If
        'Start to get SRC_grd Here
        If ay_First_part < 2018 Then
            cpy = "FORM1"
        Else
            cpy = "[FORM1"
        End If
        If InStr(1, UCase(formula), cpy) > 0 Then
            ' Under TRUST status the enter-details grid is used only while FORM7 is the open form;
            ' otherwise the FORM1 or ref_table_name test below decides.
            megaflg = UCase(Trim(select_status))
            If megaflg = "TRUST" Then
                If "FORM7" = UCase(frmforms_form_name) And loaded_enterdet_grd > 0 Then
                    If loaded_enterdet_grd = 12 Then Exit Function
226:                SRC_grd = CType(frmmain.Controls.Item("msfg_enter_det"), Axwingrid)
                Else
                    ' The fallback grid MSFGFRM1(1) is used only when its Tag is not blank; a
                    ' blank Tag ends the function with Nothing.
                    If Trim(MDIItax.MSFGFRM1(1).Tag) = "" Then Exit Function
239:                SRC_grd = MDIItax.MSFGFRM1(1)
                End If
            Else
                If ("FORM1" = UCase(frmforms_form_name) Or "FORM1" = UCase(ref_table_name)) And loaded_enterdet_grd > 0 Then
                    If loaded_enterdet_grd = 12 Then Exit Function
250:                SRC_grd = CType(frmmain.Controls.Item("msfg_enter_det"), Axwingrid)
                Else
                    If Trim(MDIItax.MSFGFRM1(1).Tag) = "" Then Exit Function
263:                SRC_grd = MDIItax.MSFGFRM1(1)
                End If
            End If
        ElseIf InStr(1, UCase(formula), "[3CD") > 0 Then
            If "FORM3CD" = UCase(frmforms_form_name) And loaded_enterdet_grd > 0 Then
                If loaded_enterdet_grd = 12 Then Exit Function
274:            SRC_grd = CType(frmmain.Controls.Item("msfg_enter_det"), Axwingrid)
            Else
286:            SRC_grd = MDIItax.MSFGFRM1(2)
            End If
        ElseIf InStr(1, UCase(formula), "FORM3B") > 0 Then
            If "FORM3B" = UCase(frmforms_form_name) And loaded_enterdet_grd > 0 Then
                If loaded_enterdet_grd = 12 Then Exit Function
296:            SRC_grd = CType(frmmain.Controls.Item("msfg_enter_det"), Axwingrid)
            Else
                ' If enter_details_cut returns False the function exits with Nothing; otherwise
                ' MSFG_TMP_Forms becomes the source grid.
                form3bflg = True
                If enter_details_cut(MDIItax.MSFG_TMP_Forms, "FORM3B", sr, er, False) = False Then Exit Function
311:            SRC_grd = MDIItax.MSFG_TMP_Forms
            End If
        ElseIf InStr(1, UCase(formula), "[BILLINFO(") > 0 Then
319:        SRC_grd = frmSal1.msfg1
        ElseIf InStr(1, formula, ",") > 0 Then
            ' With ForCopywintaxChk False the key is taken from the argument just before the first
            ' "@". For "[F(KEY, @CAT IN3)]", spc lands after "(" and the text "KEY, " is cut at
            ' its comma to give "KEY".
            If ForCopywintaxChk = False Then
                x = InStr(1, formula, "@")

                If GST_Software = 1 Then
                    q = Mid(formula, 1, x - 2)
                    If InStr(1, q, "[CHILDVALF(", CompareMethod.Text) > 0 Then
                        zz = 1
                    End If
                    ' [MWIND()] is evaluated against msfg1. When ay_First_part is 2023 or more,
                    ' the result replaces the token in the formula and mwindex 1 makes the
                    ' category start after the second "@".
                    If InStr(1, q, "[MWIND()]", CompareMethod.Text) > 0 Then
                        strresult = get_result_from_formula(frmmain.msfg1, "[MWIND()]")
                        If ay_First_part >= 2023 Then
                            formula = Replace(formula, "[MWIND()]", strresult, , , CompareMethod.Text)
                            mwindex = 1
                        Else
                            mwindex = 0
                        End If
                    Else
                        ' For a CHILDVALF formula, the key is the text before the first comma. If
                        ' there is no comma, the next "@" argument is tried: the text from "@" to
                        ' the comma becomes the key and mwindex is set to 1. If that has no comma
                        ' either, the FORM1-style path below runs again from the first "@".
                        If zz = 1 Then
                            spc = InStrRev(formula, "(", x) + 1
                            strresult = ""
                            If x - spc > 0 Then
                                strresult = Mid(formula, spc, x - spc)
                            End If
                            If InStr(1, strresult, ",") > 0 Then
                                strresult = Trim(Mid(strresult, 1, InStr(1, strresult, ",") - 1))
                            Else
                                strresult = ""
                                x = InStr(x + 1, formula, "@")
                                If x > 0 Then spc = InStrRev(formula, "(", x) + 1
                                If x - spc > 0 Then
                                    strresult = Mid(formula, spc, x - spc)
                                End If
                                If InStr(1, strresult, ",") > 0 Then
                                    strresult = Trim(Mid(strresult, InStr(1, strresult, "@"), (InStr(1, strresult, ",") - InStr(1, strresult, "@"))))
                                    mwindex = 1
                                Else
                                    chkFORM1_to = 1
                                    x = InStr(1, formula, "@")
                                End If
                            End If
                        Else
                            chkFORM1_to = 1
                        End If
                    End If
                Else
                    chkFORM1_to = 1
                End If
                If chkFORM1_to = 1 Then
                    spc = InStrRev(formula, "(", x) + 1
                    strresult = ""
330:                If x - spc > 0 Then
                        strresult = Mid(formula, spc, x - spc)
                    End If
                    If InStr(1, strresult, ",") > 0 Then
                        strresult = Trim(Mid(strresult, 1, InStr(1, strresult, ",") - 1))
                    Else
                        strresult = ""
                    End If
                End If
            Else
                'added to avoid  @ in stbl
                x = InStr(1, formula, ",")
                ' With ForCopywintaxChk True the key is simply the text between the "(" before the
                ' formula's first comma and that comma, whatever "@" markers there are.
                spc = InStrRev(formula, "(", x) + 1
340:            strresult = Trim(Mid(formula, spc, x - spc))
            End If
            rowrefflg = False
350:        If InStr(1, strresult, "!!") > 0 Then
                strresult = Mid(strresult, 1, InStr(1, strresult, "!!") - 1)
                rowrefflg = True
            End If
            x = 0
            If tble = False Then
                If Trim(strresult) <> "" Then
                    ' The row found by searchforindex has a column 17 of the form NAME+N. "GST+4"
                    ' gives xlcat "GST" and grid number 4. Below 2023 the "@" is removed from
                    ' strresult, so the "(" & strresult & "," replacement later matches the key
                    ' without "@".
                    If Mid(strresult, 1, 1) = "@" And GST_Software = 1 Then
                        If ay_First_part >= 2023 Then
                            rowindex = searchforindex(frmmain.msfg1, Mid(strresult, 2), 0, 0, False, 0, "")
                        Else
                            strresult = Mid(strresult, 2)
                            rowindex = searchforindex(frmmain.msfg1, strresult, 0, 0, False, 0, "")
                        End If
                        IndSRC = frmmain.msfg1.TextMatrix(rowindex, 17)
                        If InStr(1, IndSRC, "+") > 0 Then
                            x = Val(Mid(IndSRC, InStr(1, IndSRC, "+") + 1))
                            xlcat = Mid(IndSRC, 1, InStr(1, IndSRC, "+") - 1)
                        End If
                    Else
                        ' The first msfg1 row from SourceRow whose column-17 text before "+"
                        ' equals the key, ignoring case, gives the grid number after "+". The key
                        ' is also kept in xlcurrentcat for the RX lookup.
                        For i = SourceRow To frmmain.msfg1.Rows - 1
                            IndSRC = frmmain.msfg1.TextMatrix(i, 17)
                            If InStr(1, IndSRC, "+") > 0 Then
                                If UCase(Trim(Mid(IndSRC, 1, InStr(1, IndSRC, "+") - 1))) = UCase(Trim(strresult)) Then
357:                                x = CShort(Trim(Mid(IndSRC, InStr(1, IndSRC, "+") + 1)))
                                    If GST_Software = 1 Then xlcat = Mid(IndSRC, 1, InStr(1, IndSRC, "+") - 1)
                                    xlcurrentcat = strresult
                                    xcurrentrow = x
                                    Exit For

                                End If
                            End If

                        Next
                    End If
                End If

                If x > 0 Then
                    ' With key KEY and x 4, "(KEY," becomes "(KEY%%SD%%4,", tagging the call with
                    ' its grid number.
                    If rowrefflg = False Then formula = Replace(formula, "(" & strresult & ",", "(" & strresult & "" & "%%SD%%" & CStr(x) & "%%SD%%" & ",")
                    If GST_Software = 1 Then

                        ' For GST categories the loaded GST return grid MSFG_GST is used in place
                        ' of switch grid x, unless the formula carries the `OGRID` marker.
                        If GSTRreturnGridLoaded = 1 And (UCase(Trim(xlcat)) = "GST" Or UCase(Trim(xlcat)) = "GSTANNUAL" Or UCase(Trim(xlcat)) = "GSTCOMPOSITION") And InStr(1, formula, "`OGRID`", CompareMethod.Text) = 0 Then
                            SRC_grd = MDIItax.MSFG_GST
                        Else
                            SRC_grd = frmmain.MSFGsw(x)
                        End If

                    Else
373:                    SRC_grd = frmmain.MSFGsw(x)
                    End If
                Else
                    ' When the key matched nothing, msfg1 becomes the source grid. pdfformulafound
                    ' False then skips the category loop, so this segment adds nothing to dt.
                    If ForCopywintaxChk = False Then
                        If Trim(strresult) <> "" Then pdfformulafound = False
                    Else
                        If flg_genpdf And megaformulafound Then pdfformulafound = False
                        If InStr(1, formula, "[MSGETVALF", CompareMethod.Text) > 0 Then
                            pdfformulafound = False
                        End If
                    End If
391:                SRC_grd = frmmain.msfg1
                End If
            Else
                ' In table mode every matching msfg1 row adds "x?i" to cu. "4?12" means switch
                ' grid 4 and msfg1 row 12. SRC_grd stays Nothing until each item is handled.
                If Trim(strresult) <> "" Then
                    For i = SourceRow To frmmain.msfg1.Rows - 1
                        IndSRC = frmmain.msfg1.TextMatrix(i, 17)
                        If InStr(1, IndSRC, "+") > 0 Then
                            If UCase(Trim(Mid(IndSRC, 1, InStr(1, IndSRC, "+") - 1))) = UCase(Trim(strresult)) Then
399:                            x = CShort(Trim(Mid(IndSRC, InStr(1, IndSRC, "+") + 1)))
400:                            cu.Add(CStr(x) & "?" & CStr(i))

                            End If

                        End If

                    Next
                End If
            End If
        Else
408:        SRC_grd = frmmain.msfg1
        End If

        ' The category name lies between "@" (the second "@" when mwindex is 1) and the next "IN"
        ' followed by the column number, which is matched case-sensitively. For example,
        ' "@ MAIN CAT IN3" gives "MAIN CAT".
        If pdfformulafound = True Then
            x = InStr(1, formula, "@") + 1
            If mwindex = 1 Then
                x = InStr(x + 1, formula, "@") + 1
            End If
            spc = InStr(x, formula, "IN")
            ' A plain "IN" that is not followed by a digit is passed over, so category names that
            ' contain "IN" stay whole.
            Do While spc > 0 And Not Mid(formula, spc + 2, 1) Like "#"
                spc = InStr(spc + 1, formula, "IN")
            Loop

415:        sbCategory = Trim(Mid(formula, x, spc - x))
            If tble = False Then
                If zz = 1 Then
                    cr = ReturnChildCategoryRow(SRC_grd, formula, sbCategory)
                Else
                    ' s1 is the "[" before the category's first occurrence and s2 the next "(".
                    ' The category's row is looked up through ReturnChildCategoryRow only when the
                    ' function between them is CHILDVALF.
                    If InStr(1, formula, "[CHILDVALF(", CompareMethod.Text) > 0 Then
421:                    s1 = InStrRev(formula, "[", InStr(1, formula, sbCategory, CompareMethod.Text))
                        s2 = InStr(CInt(s1) + 1, formula, "(")
423:                    If UCase(Trim(Mid(formula, s1 + 1, s2 - 1 - s1))) = "CHILDVALF" Then
                            cr = ReturnChildCategoryRow(SRC_grd, formula, sbCategory)
                        Else
                            cr = searchforcategory(SRC_grd, sbCategory, 0, 0, "")
                        End If
                    Else
                        cr = searchforcategory(SRC_grd, sbCategory, 0, 0, "")
                    End If
                End If
            End If

            ' dt is kept between ôINALLROWSô segments and cleared only when the formula is a
            ' single one.
            If onerowinput = False Then
                dt = ""
            End If


            If tble = False Then
                rowcntr = 0
                foundflg = False
                ' For case-sensitive "RX" labels, a True return from GetMoreDetXlDataToArray means
                ' the rows come from moreDetXlData instead of the grid.
                If InStr(1, label, "RX") > 0 Then
                    If GetMoreDetXlDataToArray(moreDetXlData, xlcurrentcat, sbCategory, xlmsg) Then
                        foundflg = True
                    End If
                End If
                If foundflg Then
                    ' Cell (1,3) gives the first data row and row 2 holds the headers copied into
                    ' xlcurrowvalues(0,·). xlcurrowvalues is not declared here, so it is state
                    ' shared with other code; its row 1 holds the current data row while
                    ' newformula is evaluated.
                    slice = moreDetXlData(1, 3)
                    colcnt = UBound(moreDetXlData, 2)
                    ReDim xlcurrowvalues(1, colcnt)
                    For col = 1 To colcnt
                        xlcurrowvalues(0, col) = moreDetXlData(2, col)
                    Next
                    For i = slice To UBound(moreDetXlData, 1)
                        If moreDetXlData(i, 1) <> "" Then
                            foundflg = True
                            'Start to check virtual search condition if not matched then skip that row.
                            'fix to skip one row if not matched
                            If UCase(xlcurrentcat) = "DEPRECIATIONNEW" Then
                                ' For DEPRECIATIONNEW a row is kept only when column 1 has exactly
                                ' one ":". "A:B" is used and "A:B:C" is skipped.
                                If Len(moreDetXlData(i, 1)) - Len(Replace(moreDetXlData(i, 1), ":", "")) = 1 Then
                                Else
                                    foundflg = False
                                End If
                            End If
                            'end here
                            If foundflg Then
                                'store::You Wants To Fetch::In xlcurrowvalues(1,x), And If(LookedUp & FoundValue Then::xlcurrowvalues(0,x)=FetchDtValueFnd
                                'Start to Store Values To xlcurrowvalues() Array And Substitude Looked Found Value In The Store moreDetXlData(Loop,1) To have striclty number that will be readed by ExecuteTheFormula.
                                For col = 1 To UBound(moreDetXlData, 2)
                                    xlcurrowvalues(1, col) = moreDetXlData(i, col)
                                Next
                                'End
                                newformula = Replace(formula, sbCategory, sbCategory & "%%SD%%" & "%%EXTXL%%" & "%%ID%%" & CStr(i) & "%%ID%%")
                                'End Here
                                frow = 0
                                rowcntr = rowcntr + 1
                                If InStr(1, label, "RN", CompareMethod.Text) > 0 Then
                                    strresult = rowcntr
                                Else
                                    strresult = get_result_from_formula(frmmain.msfg1, newformula)
                                End If
                                ' A "%%`EX`%%" result leaves the row out of dt, but rowcntr has
                                ' already been incremented for it.
                                If strresult <> "%%`EX`%%" Then
                                    strresult = get_format_value(rw, strresult, label, False, flg_genpdf, forms_medium, Specialxmlflag, advrecreate)
                                    dt = dt & strresult & "^"
                                End If
                            End If
                        End If
                    Next
                Else
                    If fnd_cnt = 1 Then replaceFORM1GETVALF(formula)
                    For i = cr To SRC_grd.Rows - 1
                        If SRC_grd.TextMatrix(i, 14) <> sbCategory Then Exit For
                        ' Rows whose column 20 contains the marker are skipped without being
                        ' counted.
                        If InStr(SRC_grd.TextMatrix(i, 20), "±A±EMPTY±A±") = 0 Then
                            cind = Trim(SRC_grd.TextMatrix(i, 8))
                            ' Every occurrence of the category name is replaced, so category
                            ' "CAT", column-8 text "X1" and row 15 give "X1%%ID%%15%%ID%%".
                            newformula = Replace(formula, sbCategory, cind & "%%ID%%" & CStr(i) & "%%ID%%")
                            frow = 0
                            rowcntr = rowcntr + 1
                            If InStr(1, label, "RN", CompareMethod.Text) > 0 Then
                                strresult = rowcntr
                            Else
                                strresult = get_result_from_formula(frmmain.msfg1, newformula)
                            End If
                            If strresult <> "%%`EX`%%" Then
                                strresult = get_format_value(rw, strresult, label, False, flg_genpdf, forms_medium, Specialxmlflag, advrecreate)
                                dt = dt & strresult & "^"
                                ' The key text is added only for rows that were emitted. It is
                                ' added when GST_Software is 1, or from 2023 on when the rewritten
                                ' formula itself contains the EX marker.
                                If GST_Software = 1 OrElse (ay_First_part >= 2023 AndAlso InStr(newformula, "%%`EX`%%", CompareMethod.Text) > 0) Then
                                    ResultIndexesVal = ResultIndexesVal & cind & "^"
                                End If
                            End If
                        End If
                    Next
                End If
            Else
                'id3b had done in same process for 1 rw only
                prvformula = Replace(formula, ",@", "!!,@")
                For spc = 1 To cu.Count
510:                x = CShort(Mid(cu.Item(spc), 1, InStr(1, cu.Item(spc), "?") - 1))
                    formula = Replace(prvformula, "!!", "!!" & Mid(cu.Item(spc), InStr(1, cu.Item(spc), "?") + 1), , , CompareMethod.Binary)
                    If x > 0 Then
513:                    SRC_grd = frmmain.MSFGsw(x)
                        ' The category is looked up again in each switch grid, and rowcntr
                        ' restarts, so RN numbering begins at 1 for every grid.
                        cr = searchforcategory(SRC_grd, sbCategory, 0, 0, "")
                        rowcntr = 0
                        For i = cr To SRC_grd.Rows - 1
                            If SRC_grd.TextMatrix(i, 14) <> sbCategory Then Exit For
                            If InStr(SRC_grd.TextMatrix(i, 20), "±A±EMPTY±A±") = 0 Then
                                cind = Trim(SRC_grd.TextMatrix(i, 8))
                                ' Unlike the single-grid loop, no %%ID%% row tag is added here.
                                newformula = Replace(formula, sbCategory, cind)
                                frow = 0
                                rowcntr = rowcntr + 1
                                If InStr(1, label, "RN", CompareMethod.Text) > 0 Then
                                    strresult = rowcntr
                                Else
                                    strresult = get_result_from_formula(frmmain.msfg1, newformula)
                                End If
                                ' Below 2021, "%%`EX`%%" results are still formatted and emitted.
                                If strresult <> "%%`EX`%%" Or ay_First_part < 2021 Then
                                    strresult = get_format_value(rw, strresult, label, False, flg_genpdf, forms_medium, Specialxmlflag, advrecreate)
                                    dt = dt & strresult & "^"
                                End If
                            End If
                        Next
                    End If
                Next
            End If
        End If
        ' When more segments wait in pstr, the next one becomes formula, the rest stays in pstr,
        ' and control jumps back to megaformula with dt kept.
        If onerowinput = True And Trim(pstr) <> "" Then

            indx = InStr(1, pstr, "ôINALLROWSô", CompareMethod.Text)
            If indx > 0 Then
                formula = Mid(pstr, 1, indx - 1)
                pstr = Mid(pstr, indx + Len("ôINALLROWSô"))
            Else
                formula = pstr
                pstr = ""
            End If
            GoTo megaformula
        Else
            onerowinput = False
        End If
        get_all_rows_of_category = dt & ""
        Exit Function
err_handler:
        Dim structErrormsg As String
        Dim retvalue As String
        ' Erl() gives the last labelled statement reached. The context reads frmmain.lblreg(0) and
        ' msfg1 cell (5,25), so a failure while building it would raise inside the handler itself.
        structErrormsg = "Line=" & Erl() & ",lbl=" & label & ",CurAFrm=" & CurActiveForm & ",frmforms=" & frmforms_form_name & ",rw=" & CStr(rw) & ",SRw=" & CStr(SourceRow) & ",pdf=" & CStr(flg_genpdf) & ",xmlflg=" & CStr(Specialxmlflag) & ",adv=" & CStr(advrecreate) & ",sflg=" & CStr(tble) & ",pdfF=" & CStr(megaformulafound) & ",s1=" & CStr(x) & ",s2=" & CStr(spc) & ",catg=" & sbCategory & ",crw=" & CStr(cr) & ",cind=" & cind & ",sub=" & varseg & ",loaded=" & CStr(loaded_enterdet_grd) & ",Rev=" & frmmain.lblreg(0).Text & ",ITRUpldDt=" & frmmain.msfg1.TextMatrix(5, 25) & ",stbl=" & CStr(rowrefflg) & ",GFound=" & CStr(pdfformulafound) & ",frow=" & CStr(frow) & ",ref=" & ref_table_name & ",cF=" & newformula & ",gF=" & formula & ",sF=" & prvformula
        retvalue = Err.Description
        ' After logging, control reaches End Function, and the caller receives Nothing instead of
        ' any partial dt.
        Call SpecialErrorMsgLog(retvalue, "get_all_rows_of_category", structErrormsg, Nothing, True, False, False, False, -1)

    End Function

End Module
