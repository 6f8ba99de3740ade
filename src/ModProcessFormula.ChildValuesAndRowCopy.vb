' Resolves formula values from the array (child) grids that the main grid links to, finds category
' rows inside those grids, detects senior-citizen age thresholds, toggles GST menu items,
' duplicates a grid row and reprocesses its formulas, and builds running-number key strings from
' delimited text. getChildvalf splits a "form,childcode,lookup" code and finds the array index
' through column 17 entries of the form "name+index" in frmmain.msfg1. It then picks the target
' grid, locates the lookup row by column 8 and the header row by column 0, and hands off to
' get_value_at_index. The global frow is swapped around that call, and Copy_PasteRow saves and
' restores rowsel, colsel and the grid's Row and Col. Each routine sends errors to msglog.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Partial Module ModProcessFormula

    ''' <summary>
    ''' Returns "" whenever no array row, lookup row or header row matches; a code without its
    ''' commas makes Mid raise an error, which also lands in L0 and leaves the result empty.
    ''' </summary>
    Function getChildvalf(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal code As String) As String
        Dim frmname, IndexStr, ChildCode, OrgCode As String
        Dim targetcol, IDPos As Integer
        Dim rown, frowno As Integer
        Dim lookup_Arraycol As String
        Dim INArraycol As Boolean
        Dim ArrayRow As Integer
        Dim m As Object
        Dim CaerpGrid, targetTreeGrid As AxwingridCAERPV1.Axwingrid
        Dim SD_VALUE As Boolean
        Dim holdGrid As Boolean
        getChildvalf = ""
        On Error GoTo L0
        m = msfg1.FindForm()
        OrgCode = code
        ' The `OGRID` marker is stripped before parsing and sets holdGrid, which later stops the
        ' lookup from switching to MDIItax.MSFG_GST.
        If InStr(1, code, "`OGRID`", CompareMethod.Text) > 0 Then
            code = Replace(code, "`OGRID`", "", 1, -1, CompareMethod.Text)
            holdGrid = True
        End If
        If InStr(1, code, "%%SD%%", CompareMethod.Binary) > 0 Then
            If InStr(1, code, "%%EXTXL%%", CompareMethod.Binary) = 0 Then
                ' For "%%SD%%3%%SD%%F1,X,Y" the number starts at 1+6=7 and ends before the second
                ' marker at 8, so frowno=3. That value later becomes ArrayRow directly, skipping
                ' the name search.
                frowno = InStr(1, code, "%%SD%%", CompareMethod.Binary) + Len("%%SD%%")
                frowno = CShort(Mid(code, frowno, InStr(frowno, code, "%%SD%%", CompareMethod.Binary) - frowno))
                code = Replace(code, "%%SD%%" & frowno & "%%SD%%", "", 1, -1, CompareMethod.Binary)
                If GST_Software = 1 And ay_First_part >= 2023 Then
                    SD_VALUE = True
                End If
            Else
                ' In the %%EXTXL%% path the value comes from xlcurrowvalues: row 0 holds column
                ' numbers and row 1 their values, scanned from index 1.
                code = Replace(code, "%%EXTXL%%", "", 1, -1, CompareMethod.Binary)
                code = Replace(code, "%%SD%%", "", 1, -1, CompareMethod.Binary)
                frmname = Mid(code, 1, InStr(1, code, ",", CompareMethod.Binary) - 1)
                IndexStr = Mid(code, InStr(1, code, ",", CompareMethod.Binary) + 1)
                ChildCode = Mid(IndexStr, 1, InStr(1, IndexStr, ",", CompareMethod.Binary) - 1)
                lookup_Arraycol = Mid(IndexStr, InStr(1, IndexStr, ",", CompareMethod.Binary) + 1)
                ' The %%ID%%n%%ID%% marker is removed from the child code; the parsed number is
                ' only used to rebuild the marker text for Replace.
                If InStr(1, ChildCode, "%%ID%%", CompareMethod.Binary) > 0 Then
                    IDPos = InStr(1, ChildCode, "%%ID%%", CompareMethod.Binary) + Len("%%ID%%")
                    IDPos = CInt(Mid(ChildCode, IDPos, InStr(IDPos, ChildCode, "%%ID%%", CompareMethod.Binary) - IDPos))
                    ChildCode = Replace(ChildCode, "%%ID%%" & IDPos & "%%ID%%", "", 1, -1, CompareMethod.Binary)
                End If
                ' Takes the text after the first "IN" (case-insensitive) as the column number. For
                ' "...IN 5)" that gives "5)", the trailing ")" is dropped, and targetcol=5.
                ' Without "IN", targetcol stays 0.
                If InStr(1, UCase(ChildCode), "IN", CompareMethod.Binary) > 0 Then
                    ChildCode = Mid(ChildCode, InStr(1, UCase(ChildCode), "IN", CompareMethod.Binary) + 2)
                    IndexStr = Trim(ChildCode)
                    If Len(IndexStr) > 1 Then
                        If InStr(1, IndexStr, ")", CompareMethod.Binary) = Len(IndexStr) Then
                            IndexStr = Mid(IndexStr, 1, InStr(1, IndexStr, ")", CompareMethod.Binary) - 1)
                        End If
                    End If
                    ' A non-numeric index is logged and the function returns "".
                    If IsNumeric(IndexStr) = False Then
                        msglog("TempTargetcol is not numeric. Please inform coding/tax manager." & vbNewLine & "string:" & OrgCode & " get_value_at_index ", False, True)
                        Exit Function
                    End If
                    targetcol = Val(IndexStr)
                End If
                For rown = 1 To UBound(xlcurrowvalues, 2)
                    If Val(xlcurrowvalues(0, rown)) = targetcol Then
                        Return xlcurrowvalues(1, rown)
                    End If
                Next
                Exit Function
            End If
        End If
        ' For "F1,C2,L3": frmname="F1", ChildCode="C2", lookup_Arraycol="L3". Any further commas
        ' stay in lookup_Arraycol.
        frmname = Mid(code, 1, InStr(1, code, ",", CompareMethod.Binary) - 1)
        IndexStr = Mid(code, InStr(1, code, ",", CompareMethod.Binary) + 1)
        ChildCode = Mid(IndexStr, 1, InStr(1, IndexStr, ",", CompareMethod.Binary) - 1)
        lookup_Arraycol = Mid(IndexStr, InStr(1, IndexStr, ",", CompareMethod.Binary) + 1)
        If GST_Software = 1 Then
            ' Under GST, a child code that starts with "@%RI%%RI%" resolves to an empty value at
            ' once.
            If InStr(1, Trim(ChildCode), "@%RI%%RI%", CompareMethod.Text) = 1 Then
                Return ""
            End If
        End If
        If frowno = 0 Then
            ' For an "@" name under GST, the row is found by name and the array index is read
            ' after "+" in its column 17. INArraycol and SD_VALUE then enable the column-8
            ' fallback and the GST-grid choice below.
            If Mid(frmname, 1, 1) = "@" And (GST_Software = 1) Then
                INArraycol = True
                frmname = Mid(frmname, 2)
                frowno = searchforindex(frmmain.msfg1, frmname, 0, 0, False, 0, "")
                IndexStr = frmmain.msfg1.TextMatrix(frowno, 17)
                If InStr(1, IndexStr, "+") > 0 Then
                    ArrayRow = Val(Mid(IndexStr, InStr(1, IndexStr, "+") + 1))
                End If
                SD_VALUE = True
            Else
                ' Scans main-grid rows from 20 onward. For column 17 "FORM16+4" and frmname
                ' "form16": "+" is at 7, so ArrayRow=6, the first 6 characters match ignoring
                ' case, and Mid from 8 gives ArrayRow=4.
                For rown = 20 To frmmain.msfg1.Rows - 1
                    ArrayRow = InStr(1, frmmain.msfg1.TextMatrix(rown, 17), "+", CompareMethod.Binary) - 1
                    If ArrayRow > 0 Then
                        If UCase(Trim(Mid(frmmain.msfg1.TextMatrix(rown, 17), 1, ArrayRow))) = UCase(Trim(frmname)) Then
                            ArrayRow = CShort(Mid(frmmain.msfg1.TextMatrix(rown, 17), ArrayRow + 2))
                            Exit For
                        End If
                    End If
                    ' Reset on every unmatched row, so a scan that finds nothing leaves ArrayRow
                    ' at 0; a match exits before reaching this line.
                    ArrayRow = 0
                Next
            End If
        Else
            ArrayRow = frowno
        End If
        If ArrayRow = 0 Then
            ' Fallback to the form currently open (cur_frmArrayIndex) when the selected main-grid
            ' row names this form. That is checked in column 8 for an "@" name whose searched row
            ' is the selected row, and in column 17 otherwise.
            If cur_frmArrayIndex <> -1 Then
                If INArraycol = True And (frowno = rowselmain) Then
                    If UCase(Trim(frmmain.msfg1.TextMatrix(rowselmain, 8))) = UCase(Trim(frmname)) Then
                        ArrayRow = cur_frmArrayIndex
                    End If
                Else
                    If UCase(Trim(frmmain.msfg1.TextMatrix(rowselmain, 17))) = UCase(Trim(frmname)) Then
                        ArrayRow = cur_frmArrayIndex
                    End If
                End If
            End If
        End If
        If ArrayRow <> 0 Then
            If cur_frmArrayIndex = ArrayRow Then
                ' When the requested array is the current one, the live grid is used. That is
                ' MSFGsw(ArrayRow) when called from frmmain's msfg1, the passed grid outside a
                ' child window, and otherwise the msfg1 of the grid's own form through the
                ' late-bound m.
                If UCase(getGridname(msfg1)) = "MSFG1" And UCase(msfg1.FindForm.Name) = "FRMMAIN" Then
                    targetTreeGrid = frmmain.MSFGsw(ArrayRow)
                Else
                    If inchildwindow = False Then
                        targetTreeGrid = msfg1
                    Else
                        CaerpGrid = m.msfg1
                        targetTreeGrid = CaerpGrid
                    End If
                End If
            Else
                ' The loaded GST return grid replaces the stored array grid only for SD or "@"
                ' codes without `OGRID`.
                If (GSTRreturnGridLoaded = 1) And (holdGrid = False) And (SD_VALUE = True) Then
                    targetTreeGrid = MDIItax.MSFG_GST
                    ' For assessment year 2023 onward, a %%ID%% code without "*" is read straight
                    ' from the GST grid, skipping the row lookup below.
                    If InStr(1, ChildCode, "%%ID%%", CompareMethod.Text) > 0 And InStr(1, ChildCode, "*", CompareMethod.Binary) = 0 And ay_First_part >= 2023 Then
                        Return get_value_at_index(targetTreeGrid, ChildCode, False, False, "")
                    End If
                Else
                    targetTreeGrid = frmmain.MSFGsw(ArrayRow)
                End If
            End If
            ' Only the first row whose column 8 equals the lookup code is examined. Its column 17
            ' text (containing "+") must equal column 0 of a later header row, and that header row
            ' becomes frow while get_value_at_index runs.
            For rown = 0 To targetTreeGrid.Rows - 1
                If UCase(Trim(targetTreeGrid.TextMatrix(rown, 8))) = UCase(Trim(lookup_Arraycol)) Then
                    If InStr(1, targetTreeGrid.TextMatrix(rown, 17), "+", CompareMethod.Binary) > 0 Then
                        IndexStr = UCase(Trim(targetTreeGrid.TextMatrix(rown, 17)))
                        For frowno = rown + 1 To targetTreeGrid.Rows - 1
                            If UCase(Trim(targetTreeGrid.TextMatrix(frowno, 0))) = IndexStr Then
                                ' targetcol is reused to hold the caller's frow so it can be
                                ' restored after the call.
                                targetcol = frow
                                frow = frowno
                                If GST_Software <> 1 Then
                                    getChildvalf = get_value_at_index(targetTreeGrid, ChildCode, False, False, "")
                                Else
                                    ' Under GST the header row's column 0 text is passed as the
                                    ' extra argument.
                                    getChildvalf = get_value_at_index(targetTreeGrid, ChildCode, False, False, targetTreeGrid.TextMatrix(frowno, 0))
                                End If
                                frow = targetcol
                                Exit For
                            End If
                        Next
                    End If
                    Exit For
                End If
            Next
        Else
            Return ""
        End If
        Exit Function
L0:
        msglog(Err.Description & Space(10) & "getChildvalf", False, True)
    End Function
    ''' <summary>
    ''' Returns the first row, at or after the matching header row, whose column 14 equals
    ''' CurChildCategory, or 0 when any step finds no match. Rows are located as in getChildvalf.
    ''' </summary>
    Function ReturnChildCategoryRow(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal code As String, ByVal CurChildCategory As String) As Integer
        Dim caerpg As AxwingridCAERPV1.Axwingrid
        Dim r, r2, Categoryrow As Integer
        Dim CodeStr, targetcol As String
        On Error GoTo L0
        CodeStr = Mid(code, InStr(1, code, ",", CompareMethod.Binary) + 1)
        CodeStr = Mid(CodeStr, InStr(1, CodeStr, ",", CompareMethod.Binary) + 1)
        ' The third comma field is cut at its first ")" under GST, so "A,B,K1)" gives "K1".
        ' Otherwise the last two characters are dropped, so "A,B,K1))" gives "K1".
        If InStr(1, CodeStr, ")", CompareMethod.Binary) > 0 And (GST_Software = 1) Then
            CodeStr = Mid(CodeStr, 1, InStr(1, CodeStr, ")", CompareMethod.Binary) - 1)
        Else
            CodeStr = Mid(CodeStr, 1, Len(CodeStr) - 2)
        End If
        caerpg = msfg1
        For r = 0 To caerpg.Rows - 1
            If UCase(Trim(caerpg.TextMatrix(r, 8))) = UCase(Trim(CodeStr)) Then
                If InStr(1, caerpg.TextMatrix(r, 17), "+", CompareMethod.Binary) > 0 Then
                    targetcol = UCase(Trim(caerpg.TextMatrix(r, 17)))
                    For r2 = r + 1 To caerpg.Rows - 1
                        If UCase(Trim(caerpg.TextMatrix(r2, 0))) = targetcol Then
                            For Categoryrow = r2 To caerpg.Rows - 1
                                If UCase(Trim(caerpg.TextMatrix(Categoryrow, 14))) = UCase(Trim(CurChildCategory)) Then
                                    Return Categoryrow
                                End If
                            Next
                            Exit For
                        End If
                    Next
                End If
                Exit For
            End If
        Next
        Return 0
L0:
        msglog(Err.Description & Space(10) & "ReturnChildCategoryRow", False, True)
    End Function
    Private Function Modulus_Operator(ByVal value1 As Double, ByVal value2 As Double) As Integer
        On Error GoTo L0
        ' Floor-based remainder, so the result follows the divisor's sign. For -7 and 3:
        ' Int(-2.33)=-3, and -7-(-9)=2. A fractional remainder is rounded when converted to the
        ' Integer result.
        Return value1 - (Int(value1 / value2) * value2)
L0:
        msglog(Err.Description & Space(10) & "Modulus_Operator", False, True)
    End Function
    Sub seniorCitizen_VC(ByRef VersionCon_FileSave As Byte, ByVal ShowMsg As Boolean)
        Dim oldDate_Str, NewDate_Str As String
        Dim AutoClick_Function As Byte
        On Error GoTo L0
        ' Only individuals from assessment year 2015 onward with a date in txtname(3) are checked.
        If UCase(select_status) = "INDIVIDUAL" And ay_First_part >= 2015 Then
            If frmmain.txtname(3).Text <> "" Then
                ' The reference date is 31 March of the year taken from the first four characters
                ' of txtname(2).
                oldDate_Str = VB6.Format(DateSerial(Val(Mid(Trim(frmmain.txtname(2).Text), 1, 4)), 3, 31), "dd-mmm-yyyy")
                NewDate_Str = datevalidity(Trim(frmmain.txtname(3).Text), 0, 0)
                ' DateDiff counts month boundaries. For 31-Mar-2015 against 01-Apr-1955 it gives
                ' (2015-1955)*12+(3-4)=719, which equals 60*12-1 for a limit of 60. The date must
                ' also be 1 April. The super-senior limit is tested before the senior one.
                If Math.Abs(DateDiff(DateInterval.Month, CDate(oldDate_Str), CDate(NewDate_Str))) = (Val(GetGlobalConstantValue("SUPERSENIOR_AGELIMIT", "")) * 12) - 1 And DateAndTime.Day(CDate(NewDate_Str)) = 1 And Month(CDate(NewDate_Str)) = 4 Then
                    AutoClick_Function = 1
                ElseIf Math.Abs(DateDiff(DateInterval.Month, CDate(oldDate_Str), CDate(NewDate_Str))) = (Val(GetGlobalConstantValue("SENIOR_AGELIMIT", "")) * 12) - 1 And DateAndTime.Day(CDate(NewDate_Str)) = 1 And Month(CDate(NewDate_Str)) = 4 Then
                    AutoClick_Function = 2
                End If
                If AutoClick_Function > 0 Then
                    ' The ByRef flag tells the caller a change was made; it is set before the
                    ' automatic click routine runs.
                    VersionCon_FileSave = 1
                    frmmain.SeniorCitizendAutoclick__Formulaprocess()
                    If ShowMsg = True Then
                        MsgWelrezo("1481", "", "", "")
                    End If
                End If
            End If
        End If
        Exit Sub
L0:
        msglog(Err.Description & Space(10) & "seniorCitizen_VC", False, True)
    End Sub
    Sub GSTFormmenuvisibility(ByVal Visible As String, ByVal menuname As String)
        On Error GoTo L0
        ' Builds the menu tag "GSTR" & menuname & "_ERET_WEB", so "1" gives "GSTR1_ERET_WEB". Any
        ' value other than ENABLE or DISABLE (ignoring case and spaces) changes nothing.
        If UCase(Trim(Visible)) = "ENABLE" Then
            Menuvisibltybasedontag(frmmain.mnusubGstForms, "GSTR" & menuname & "_ERET_WEB", True, "", "")
        ElseIf UCase(Trim(Visible)) = "DISABLE" Then
            Menuvisibltybasedontag(frmmain.mnusubGstForms, "GSTR" & menuname & "_ERET_WEB", False, "", "")
        End If
        Exit Sub
L0:
        msglog(Err.Description & Space(10) & "GSTFormmenuvisibility", False, True)
    End Sub
    ''' <summary>
    ''' Returns an empty string in every path; its effect is the duplicated row and the restored
    ''' selection.
    ''' </summary>
    Function Copy_PasteRow(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal Code_str As String) As String
        Dim rsel, csel As Integer
        Dim r, Code_row, codefsgno, cur_row, cur_colno As Integer
        Dim LookupCode As String
        Dim avioid_ioproces As Byte
        Copy_PasteRow = ""
        On Error GoTo L0
        rsel = rowsel
        csel = colsel
        cur_row = msfg1.Row
        cur_colno = msfg1.Col
        ' Everything after the first comma is the row code to duplicate.
        LookupCode = Mid(Code_str, InStr(1, Code_str, ",", CompareMethod.Binary) + 1)
        Code_row = searchforindex(msfg1, LookupCode, 0, 0, False, 0, "")
        r = Code_row
        If r > 0 Then
            If r + 1 <= msfg1.Rows - 1 Then
                ' If the next row shares the source row's column 14 value, the paste targets that
                ' next row instead of the source row itself.
                If UCase(Trim(msfg1.TextMatrix(r, 14))) = UCase(Trim(msfg1.TextMatrix(r + 1, 14))) Then
                    r += 1
                End If
            End If
        End If
        If r > 0 And Code_row > 0 Then
            rightclick_copy_row(msfg1, "SUB", Code_row, True)
            rightclick_paste_row(msfg1, "SUB", r, True)
            ' From 2020 onward formula processing is deferred by recording the pasted row in
            ' pending_pf_rowno. Earlier years process it immediately below.
            If ay_First_part >= 2020 Then
                pending_pf_rowno = r
            Else
                ' frow and AvoidIOProcessFormula are switched to the pasted row and 1 only for the
                ' process_all_formula call, then put back before GSTGroupUpdate runs on the source
                ' row.
                codefsgno = frow
                avioid_ioproces = AvoidIOProcessFormula
                frow = r
                AvoidIOProcessFormula = 1
                process_all_formula(msfg1, Trim(msfg1.TextMatrix(r, 13)), False)
                AvoidIOProcessFormula = avioid_ioproces
                frow = codefsgno
                GSTGroupUpdate(msfg1, Code_row, True, False)
            End If
        End If
        rowsel = rsel
        colsel = csel
        msfg1.Row = cur_row
        msfg1.Col = cur_colno
        Exit Function
L0:
        msglog(Err.Description & Space(10) & "Copy_PasteRow", False, True)
        ' The selection is restored on the error path too, so a failed copy leaves the grid cursor
        ' where it was.
        rowsel = rsel
        colsel = csel
        msfg1.Row = cur_row
        msfg1.Col = cur_colno
    End Function
    ''' <summary>
    ''' Builds a key string that numbers each segment of resultSTR, keeping its "^", "|" and "`"
    ''' delimiters. For RN3 labels all three levels are numbered, for RN2 the "^" and "|" levels,
    ''' and for others only the "^" level.
    ''' </summary>
    Function Get_RNLBLFormula(ByVal resultSTR As String, ByVal label As String) As String
        Dim i, a, r As Integer
        Dim ARR_SPLT_LB() As String
        Dim countlb As Integer
        Dim ARR_SPLT_CLnCB() As String
        Dim countCB_Clen As Integer
        Dim countfnlslitr As Integer
        Dim FinalSplt_Arr() As String
        Dim REKEYFINAL As String = ""

        On Error GoTo L0
        ARR_SPLT_LB = Split(resultSTR, "^")

        ' An empty input gives countlb=-1, so no loop runs and the result is "".
        If resultSTR = "" Then
            countlb = -1
        Else
            countlb = UBound(ARR_SPLT_LB, 1)
        End If
        If InStr(1, label, "RN3", CompareMethod.Text) > 0 Then
            ' Loops stop one short of UBound, so text after the last delimiter is never numbered.
            ' For example, RN2 input "a|b|^c|^" yields "1|2|^1|^".
            For i = LBound(ARR_SPLT_LB, 1) To countlb - 1
                ARR_SPLT_CLnCB = Split(ARR_SPLT_LB(i), "|")
                If ARR_SPLT_LB(i) = "" Then
                    countCB_Clen = -1
                Else
                    countCB_Clen = UBound(ARR_SPLT_CLnCB, 1)
                End If
                For a = LBound(ARR_SPLT_CLnCB, 1) To countCB_Clen - 1
                    FinalSplt_Arr = Split(ARR_SPLT_CLnCB(a), "`")
                    If ARR_SPLT_CLnCB(a) = "" Then
                        countfnlslitr = -1
                    Else
                        countfnlslitr = UBound(FinalSplt_Arr, 1)
                    End If
                    For r = LBound(FinalSplt_Arr, 1) To countfnlslitr - 1
                        REKEYFINAL = REKEYFINAL & (r + 1) & "`"
                    Next
                    REKEYFINAL = REKEYFINAL & "|"
                Next
                REKEYFINAL = REKEYFINAL & "^"
            Next
        ElseIf InStr(1, label, "RN2", CompareMethod.Text) > 0 Then
            For i = LBound(ARR_SPLT_LB, 1) To countlb - 1
                ARR_SPLT_CLnCB = Split(ARR_SPLT_LB(i), "|")
                If ARR_SPLT_LB(i) = "" Then
                    countCB_Clen = -1
                Else
                    countCB_Clen = UBound(ARR_SPLT_CLnCB, 1)
                End If
                For a = LBound(ARR_SPLT_CLnCB, 1) To countCB_Clen - 1
                    REKEYFINAL = REKEYFINAL & (a + 1) & "|"
                Next
                REKEYFINAL = REKEYFINAL & "^"
            Next
        Else
            ' Default case: "x^y^" splits into three pieces, and numbering the first two gives
            ' "1^2^".
            For i = LBound(ARR_SPLT_LB, 1) To countlb - 1
                REKEYFINAL = REKEYFINAL & (i + 1) & "^"
            Next
        End If
        Get_RNLBLFormula = REKEYFINAL
        Erase ARR_SPLT_LB
        Erase ARR_SPLT_CLnCB
        Erase FinalSplt_Arr
        Exit Function
L0:
        msglog(Err.Description & Space(10) & "Get_RNLBLFormula", False, True)
    End Function
End Module
