' Resolves formula tokens against grid cells. Index references such as "@<index> IN|UP|DN
' <column>" are parsed, their row is found by the index text in column 8, and that row's cell in
' the column is returned, with commas removed in some cases. Helpers collect a category's run of
' values from a form or sub-window grid, build a reference to the previous row of the same
' category, map a column through a match list, evaluate INSTR-style and INSTRREV-style expressions
' whose text may itself be an index reference, find a linked row, and count text box lines. The
' helpers share module state such as frow, in_subwindow, checkblankflag, notblank and
' ay_First_part, so frow must point at the current row before a reference is resolved.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Module ModProcessFormula

    ''' <summary>
    ''' Returns the value a reference points to, or the code unchanged when it does not parse.
    ''' Marker characters are stripped first, then the direction keyword splits the index from the
    ''' column, then the row is located and the cell is read.
    ''' </summary>
    Private Function get_value_at_index(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal code As String, Optional ByRef frm1_grd_flag As Boolean = False, Optional ByRef ForYrchMainGrd As Boolean = False, Optional ByVal Subwindow_Zerocol As String = "") As String
        Dim nbflag As Byte
        Dim lngstart As Integer
        Dim blnin_flag As Boolean
        Dim errflag As Byte
        Dim tmpflag As Byte
        Dim searchrow As Integer
        Dim Rtn_val As String
        get_value_at_index = ""
        On Error GoTo ErrHandler
        Dim GrdIndexValue As String = ""
        Dim col_side As String = ""
        Dim ind_row As Integer = 0
        Dim ind_all As Integer = 0
        Dim sum_all As String = ""
        Dim findex As String = ""
        Dim target_col As Integer = 0
        ' checkblankflag is module-wide, so it is reset on every call and only a "~" in this code
        ' turns it on.
        checkblankflag = False
        Rtn_val = code
        ' A "!" keeps commas in the result by skipping the comma-removal step at the end.
        If InStr(1, code, "!", CompareMethod.Binary) > 0 Then
            nbflag = 1
            code = Replace(code, "!", "")
        End If
        If InStr(1, code, "~", CompareMethod.Binary) > 0 Then
            checkblankflag = True
            code = Replace(code, "~", "")
        End If
        ' "@#" makes the lookup run on frmmain.msfg1 from row 20. It is collapsed to "@" so the
        ' parsing below sees the usual shape.
        If InStr(1, code, "@#", CompareMethod.Binary) > 0 Then
            blnin_flag = True
            code = Replace(code, "@#", "@")
        End If
        Dim intstr1 As Integer
        ' "%%ID%%n%%ID%%" names row n directly and bypasses the search. A non-numeric n makes
        ' CShort raise, which goes to the handler.
        If InStr(1, code, "%%ID%%") > 0 Then
            lngstart = InStr(1, code, "%%ID%%") + Len("%%ID%%")
            intstr1 = CShort(Mid(code, lngstart, InStr(lngstart, code, "%%ID%%") - lngstart))
            code = Replace(code, "%%ID%%" & intstr1 & "%%ID%%", "")
        End If
        errflag = 1
        ' Rtn_val still holds the original code with its markers, and that is what an unparsable
        ' reference returns.
        If InStr(1, code, "@") <> 1 Then
            get_value_at_index = Rtn_val
            Exit Function
        End If
        ' The keywords are checked case-insensitively in the order IN, UP, DN, at their first
        ' occurrence anywhere in the code. For "@1.2.3.4.5.6 UP 40)", findex is "1.2.3.4.5.6", the
        ' direction is "UP" and col_side is "40)". DN is recorded as "DOWN".
        If InStr(1, UCase(code), "IN") > 0 Then
            findex = Trim(Mid(code, 2, InStr(1, UCase(code), "IN") - 2))
            GrdIndexValue = "IN"
            If errflag = 1 Then
                col_side = Trim(Mid(code, InStr(1, UCase(code), "IN") + 2))
            Else
                target_col = VB.Val(Trim(Mid(code, InStr(1, code, "N") + 1)))
            End If
        ElseIf InStr(1, UCase(code), "UP") > 0 Then
            findex = Trim(Mid(code, 2, InStr(1, UCase(code), "UP") - 2))
            GrdIndexValue = "UP"
            If errflag = 1 Then
                col_side = Trim(Mid(code, InStr(1, UCase(code), "UP") + 2))
            Else
                target_col = VB.Val(Trim(Mid(code, InStr(1, code, "P") + 1)))
            End If
        ElseIf InStr(1, UCase(code), "DN") > 0 Then
            findex = Trim(Mid(code, 2, InStr(1, UCase(code), "DN") - 2))
            GrdIndexValue = "DOWN"
            If errflag = 1 Then
                col_side = Trim(Mid(code, InStr(1, UCase(code), "DN") + 2))
            Else
                target_col = VB.Val(Trim(Mid(code, InStr(1, code, "N") + 1)))
            End If
        ElseIf errflag = 1 Then
            get_value_at_index = Rtn_val
            Exit Function
        End If
        If errflag = 1 Then
            ' The whole code must contain exactly five dots. "@1.2.3.4.5.6 IN 7" passes, while
            ' "@1.2.3 IN 7" is returned as is.
            If Len(Replace(code, ".", "")) <> Len(code) - 5 Then
                get_value_at_index = Rtn_val
                Exit Function
            End If
            ' A trailing ")" left by an enclosing expression is dropped, so "40)" becomes 40.
            If Len(col_side) > 1 Then
                If InStr(1, col_side, ")") = Len(col_side) Then
                    col_side = Mid(col_side, 1, InStr(1, col_side, ")") - 1)
                End If
            End If
            If IsNumeric(col_side) = False Then
                get_value_at_index = Rtn_val
                Exit Function
            Else
                target_col = VB.Val(col_side)
            End If
        End If

        ' Columns above 35 are shifted down by 14 when the caller says so, or when a form-1 or
        ' PINFO grid sits on MDIITAX. Column 40 becomes 26.
        If target_col > 35 Then
            Dim FG_name As String
            FG_name = UCase(getGridname(msfg1))
            If frm1_grd_flag = True Then
                target_col = target_col - 14
            ElseIf FG_name = "MSFGFRM1" Then
                If VB.UCase(msfg1.FindForm.Name) = "MDIITAX" Then
                    target_col = target_col - 14
                End If
            ElseIf FG_name = "MSFG_PINFO" Then
                If VB.UCase(msfg1.FindForm.Name) = "MDIITAX" Then
                    target_col = target_col - 14

                End If
            End If
        End If
        If errflag = 1 Then
            If target_col < 0 Or target_col > 99 Then
                get_value_at_index = Rtn_val
                Exit Function
            End If
        End If
        ' in_subwindow is cleared here, so the redirect to frmmain.msfg1 applies to this one
        ' lookup only.
        If InStr(1, in_subwindow, "sub") > 0 Then
            in_subwindow = ""
            msfg1 = frmmain.msfg1
            ind_row = 20
        ElseIf blnin_flag = False Then
            ind_row = frow
        Else
            msfg1 = frmmain.msfg1
            ind_row = 20
        End If
        ' An index containing "*" is handed whole to sum_cat, which produces the value.
        If InStr(1, findex, "*") > 0 Then
            sum_all = sum_cat(msfg1, ind_row, findex, GrdIndexValue, target_col, Subwindow_Zerocol)
        Else
            ' tmpflag arms the single retry in the handler. It is armed only for year part 2020 or
            ' later and is cleared again when lengths differ.
            If intstr1 = 0 Then
                If ay_First_part >= 2020 Then
                    tmpflag = 1
                End If
                Dim valueofsearch_col As String
                valueofsearch_col = Trim(msfg1.TextMatrix(ind_row, 8))
                ' When the current row's index has the same length as findex, their string
                ' comparison picks the fourth argument to searchforindex: "1.5" against "1.3"
                ' passes 10, and "1.3" against "1.5" passes 2.
                If Len(valueofsearch_col) <> Len(findex) Then
                    tmpflag = 0
                    If findex = "-" Or findex = "" Then
                        ind_all = 0
                    Else
                        searchrow = ReturnSearchHead(msfg1, ind_row, findex)
                        ind_all = searchforindex(msfg1, findex, ind_row, searchrow, ForYrchMainGrd, 0, Subwindow_Zerocol)
                    End If
                Else
                    If valueofsearch_col > findex Then
                        ind_all = searchforindex(msfg1, findex, ind_row, 10, ForYrchMainGrd, 0, Subwindow_Zerocol)
                    Else
                        ind_all = searchforindex(msfg1, findex, ind_row, 2, ForYrchMainGrd, 0, Subwindow_Zerocol)
                    End If
                End If
            Else
                ind_all = intstr1
            End If

            ' Row 0 is accepted only when its column 8 really holds findex. Otherwise the function
            ' exits with the empty string set at the start.
            If ind_all = 0 Then
                If msfg1.TextMatrix(ind_all, 8) <> findex Then
                    sum_all = ""
                    Exit Function
                End If
            End If
            Dim bufstr As String
            bufstr = Trim(msfg1.TextMatrix(ind_all, target_col))
            ' notblank is only ever set here, never cleared, and only when "~" was present and the
            ' cell is non-empty.
            If bufstr <> "" Then
                If checkblankflag = True Then
                    notblank = True
                End If
                sum_all = bufstr
            Else
                sum_all = ""
            End If
        End If
        If nbflag <> 1 Then
            Dim Replace_flag As Boolean
            ' From year part 2016 onward, commas are removed only from numeric values, and from
            ' column 20 except on frmmain's MSFG1 above row 20. Earlier years always remove them.
            If ay_First_part >= 2016 Then

                If IsNumeric(sum_all) Then
                    Replace_flag = True
                Else
                    If target_col = 20 Then
                        Replace_flag = True
                        If VB.UCase(msfg1.FindForm.Name) = "FRMMAIN" And UCase(getGridname(msfg1)) = "MSFG1" Then
                            If ind_all < 20 Then
                                Replace_flag = False
                            End If
                        End If
                    End If
                End If
            Else
                Replace_flag = True
            End If

            If Replace_flag Then
                sum_all = Replace(sum_all, ",", "")
            End If
        End If
        Rtn_val = sum_all
        get_value_at_index = Rtn_val
        Exit Function
ErrHandler:
        SpecialErrorMsgLog(Err.Description, "get_value_at_index", "Formula=" & code & ",currow=" & ind_row & ",findex=" & findex & ",Direction=" & GrdIndexValue & ",target_col=" & target_col & ",Processformula_calledproc=" & Processformula_calledproc, msfg1, True, False, False, False, -1)
        ' Resume re-runs the failing statement with ind_row set to 0. Clearing tmpflag limits this
        ' to one retry. Any other error returns the empty string.
        If tmpflag = 1 Then
            tmpflag = 0
            ind_row = 0
            Resume
        End If

    End Function
    ''' <summary>
    ''' Returns the values in column larys(3) for the rows of category larys(2), joined with
    ''' SepChar, or only their count when CountOnly is set.
    ''' </summary>
    Private Function GetFlexValues(ByRef argStr As String, Optional ByRef SepChar As String = "±s±", Optional ByRef CountOnly As Boolean = False) As String
        On Error GoTo ErrHandler
        Dim m As Integer
        Dim larys() As String
        Dim OnlyValues As String
        Dim sFrmId As Integer
        Dim recflag As Integer
        Dim prevfrm_val As Integer
        Dim tmp_Grid As AxwingridCAERPV1.Axwingrid
        OnlyValues = ""
        ' argStr is comma-separated and larys(0) is not read. An empty argStr makes larys(1)
        ' raise, so the handler returns "".
        larys = Split(argStr, ",")
        If argStr = "" Then
            m = -1
        Else
            m = UBound(larys)
        End If
        If larys(1) = "FORM1" Then
            tmp_Grid = MDIItax.MSFGFRM1(1)
            recflag = 0
            prevfrm_val = searchforcategory(tmp_Grid, larys(2), 0, 1, "")
            If prevfrm_val <> 0 Then
                ' A row is taken only while the following row has the same category in column 14,
                ' so the run's final row is not included.
                Do While tmp_Grid.TextMatrix(prevfrm_val, 14) = larys(2) And tmp_Grid.TextMatrix(prevfrm_val + 1, 14) = larys(2)
                    If CountOnly = False Then
                        OnlyValues = OnlyValues & SepChar & tmp_Grid.TextMatrix(prevfrm_val, larys(3))
                    Else
                        recflag = recflag + 1
                    End If
                    prevfrm_val = prevfrm_val + 1
                Loop
            End If
        Else
            With frmmain.msfg1
                ' The scan runs bottom-up and stops at the first "name+id" entry in column 17
                ' whose name matches, so the lowest such row supplies the sub-window number.
                For intRow As Integer = .Rows - 1 To 0 Step -1
                    If InStr(1, .TextMatrix(intRow, 17), "+") > 0 Then
                        If UCase(Trim(Mid(.TextMatrix(intRow, 17), 1, InStr(1, .TextMatrix(intRow, 17), "+") - 1))) = UCase(Trim(larys(1))) Then
                            sFrmId = VB.Val(Trim(Mid(.TextMatrix(intRow, 17), InStr(1, .TextMatrix(intRow, 17), "+") + 1)))
                            Exit For
                        End If
                    End If
                Next
            End With
            recflag = 0
            ' When no entry matches, sFrmId stays 0 and the result is "" or "0".
            If sFrmId > 0 Then
                prevfrm_val = searchforcategory(frmmain.MSFGsw(sFrmId), larys(2), 0, 1, "")
                If prevfrm_val <> 0 Then
                    Do While frmmain.MSFGsw(sFrmId).TextMatrix(prevfrm_val, 14) = larys(2) And frmmain.MSFGsw(sFrmId).TextMatrix(prevfrm_val + 1, 14) = larys(2)
                        If CountOnly = False Then
                            OnlyValues = OnlyValues & SepChar & frmmain.MSFGsw(sFrmId).TextMatrix(prevfrm_val, larys(3))
                        Else
                            recflag = recflag + 1
                        End If
                        prevfrm_val = prevfrm_val + 1
                    Loop
                End If
            End If
        End If
        If CountOnly = False Then
            If OnlyValues <> "" Then
                ' The leading separator is cut off. Values "10" and "20" with the default SepChar
                ' build "±s±10±s±20" and return "10±s±20".
                GetFlexValues = Mid(OnlyValues, Len(SepChar) + 1)
                Exit Function
            End If
        Else
            GetFlexValues = CStr(recflag)
            Exit Function
        End If
        GetFlexValues = OnlyValues
        Exit Function
ErrHandler:
        msglog(Err.Description & " GetFlexValues ", False, True)
        GetFlexValues = OnlyValues
    End Function
    ''' <summary>
    ''' Builds a reference to the row above frow when that row has the same category in column 14.
    ''' It returns "@" plus that row's column 8 text, or "0" otherwise.
    ''' </summary>
    Private Function get_value_at_Previous_nb_index(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByRef categ As String) As String
        Dim Rtn_val As String
        On Error GoTo ErrHandler

        ' categ is ByRef, so the caller's string is left stripped of "@" and of the text from the
        ' last UP or DN onward.
        categ = Replace(categ, "@", "")
        If InStr(1, UCase(categ), "UP") > 0 Then
            categ = Trim(Mid(categ, 1, InStrRev(UCase(categ), "UP") - 1))
        ElseIf InStr(1, UCase(categ), "DN") > 0 Then
            categ = Trim(Mid(categ, 1, InStrRev(UCase(categ), "DN") - 1))
        End If

        Rtn_val = "0"
        ' The frow > 0 guard keeps row 0 from reading a row above it.
        If frow > 0 Then
            If categ = Trim(msfg1.TextMatrix(frow - 1, 14)) Then
                Rtn_val = "@" & Trim(msfg1.TextMatrix(frow - 1, 8))
            End If
        End If
        get_value_at_Previous_nb_index = Rtn_val

        Exit Function
ErrHandler:
        msglog(Err.Description & " get_value_at_Previous_nb_index ", False, True)

    End Function

    ''' <summary>
    ''' Looks up "gridmatchcol$Name#" in MatchCols and returns the column that getcolnum finds for
    ''' Name. When there is no entry, it returns col unchanged.
    ''' </summary>
    Function GetfindColumn(ByVal MatchCols As String, ByVal gridmatchcol As String, ByVal col As Integer, ByRef msfgMain As Object) As Integer
        On Error GoTo ErrHandler
        Dim colstr, Pname As String
        Dim MsfgGrid As AxwingridCAERPV1.Axwingrid
        Dim ProcedureName As String
        Dim MsgVal As Boolean
        If InStr(1, MatchCols, gridmatchcol & "$") > 0 Then
            ' With MatchCols "A$Amount#B$Tax#" and gridmatchcol "B", colstr starts at "B$Tax#" and
            ' Pname becomes "Tax".
            colstr = Mid(MatchCols, InStr(1, MatchCols, gridmatchcol & "$"), InStr(InStr(1, MatchCols, gridmatchcol & "$"), MatchCols, "#"))
            Pname = Mid(colstr, InStr(1, colstr, "$") + 1, InStr(1, colstr, "#") - InStr(1, colstr, "$") - 1)
            MsfgGrid = msfgMain
            GetfindColumn = getcolnum(Pname, MsfgGrid, 0, "", False)
            msfgMain = MsfgGrid
            Exit Function
        End If
        GetfindColumn = col
        Exit Function
ErrHandler:
        ProcedureName = Err.Description & Space(10) & "GetfindColumn"
        MsgVal = False
        msglog(ProcedureName, MsgVal, True)
    End Function

    ''' <summary>
    ''' Evaluates "F(start,text,search)" by taking the first comma as the end of start and the last
    ''' comma as the start of search. The text between them may contain commas, and search writes a
    ''' comma as "^COMMA^". code is ByRef and is overwritten.
    ''' </summary>
    Private Function getinstr(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef code As String) As String
        On Error GoTo ErrHandler

        Dim start_row As Integer
        Dim end_srcstr As String
        Dim srcstring As String
        Dim strPos As String
        Dim Rtn_val As String
        Rtn_val = ""
        code = Mid(code, InStr(1, code, "(") + 1)
        code = Mid(code, 1, InStrRev(code, ")") - 1)
        start_row = CShort(Mid(code, 1, InStr(1, code, ",") - 1))
        code = Mid(code, InStr(1, code, ",") + 1)
        end_srcstr = Mid(code, 1, InStrRev(code, ",") - 1)
        srcstring = Mid(code, InStrRev(code, ",") + 1)
        srcstring = Replace(srcstring, "^COMMA^", ",")
        ' The keyword test here is case-sensitive. A matching text is resolved through
        ' get_value_at_index with default flags before searching.
        If InStr(1, end_srcstr, "@") > 0 And (InStr(1, end_srcstr, "IN") > 0 Or InStr(1, end_srcstr, "UP") > 0 Or InStr(1, end_srcstr, "DN") > 0) Then
            end_srcstr = get_value_at_index(msfg1, end_srcstr)
        End If
        ' The search ignores case. "F(1,a,b,c,b)" searches "a,b,c" for "b" and returns "3", and a
        ' miss returns "0".
        strPos = InStr(start_row, Trim(end_srcstr), Trim(srcstring), CompareMethod.Text)
        getinstr = strPos
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "getinstr", False, True)
        getinstr = Rtn_val

    End Function
    ''' <summary>
    ''' Same argument parsing as getinstr, but searches backward from position start_row.
    ''' </summary>
    Function getinstrRev(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef code As String) As String
        On Error GoTo ErrHandler
        Dim start_row As Integer
        Dim end_srcstr As String
        Dim srcstring As String
        Dim strPos As String
        code = Mid(code, InStr(1, code, "(") + 1)
        code = Mid(code, 1, InStrRev(code, ")") - 1)
        start_row = CShort(Mid(code, 1, InStr(1, code, ",") - 1))
        code = Mid(code, InStr(1, code, ",") + 1)
        end_srcstr = Mid(code, 1, InStrRev(code, ",") - 1)
        srcstring = Mid(code, InStrRev(code, ",") + 1)
        srcstring = Replace(srcstring, "^COMMA^", ",")
        If InStr(1, end_srcstr, "@") > 0 And (InStr(1, end_srcstr, "IN") > 0 Or InStr(1, end_srcstr, "UP") > 0 Or InStr(1, end_srcstr, "DN") > 0) Then
            end_srcstr = get_value_at_index(msfg1, end_srcstr)
        End If
        ' "F(-1,a,b,c,b)" searches from the end and returns "3".
        strPos = InStrRev(Trim(end_srcstr), Trim(srcstring), start_row, CompareMethod.Text)
        getinstrRev = strPos
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "getinstrRev", False, True)
    End Function
    ''' <summary>
    ''' Returns the first row whose cell matches ITRIndex, or -1 when no row matches or an error
    ''' occurs.
    ''' </summary>
    Function GetITRLinkedrow(ByRef MsfgITRGrid As AxwingridCAERPV1.Axwingrid, ByRef ITRIndex As String) As Integer
        On Error GoTo ErrHandler
        Dim col, r As Integer
        Dim i As Integer
        i = -1
        ' The column to search is stored in the grid's own row 1, column 16.
        col = VB.Val(Trim(MsfgITRGrid.TextMatrix(1, 16)))
        For r = 0 To MsfgITRGrid.Rows - 1
            ' For cells containing "\", only the text before the first backslash is compared, so a
            ' cell "12\x" matches "12".
            If InStr(1, MsfgITRGrid.TextMatrix(r, col), "\") > 0 Then
                If Trim(ITRIndex) = Mid(Trim(MsfgITRGrid.TextMatrix(r, col)), 1, InStr(1, MsfgITRGrid.TextMatrix(r, col), "\") - 1) Then
                    GetITRLinkedrow = r
                    Exit Function
                End If
            ElseIf Trim(ITRIndex) = Trim(MsfgITRGrid.TextMatrix(r, col)) Then
                GetITRLinkedrow = r
                Exit Function
            End If
        Next
        GetITRLinkedrow = i
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "GetITRLinkedrow", False, True)
        GetITRLinkedrow = i
    End Function
    ''' <summary>
    ''' Sends message &amp;HBA with zero parameters to the text box's window handle and returns the
    ''' reply. On error it logs and returns 0.
    ''' </summary>
    Public Function getLineCount(ByRef txtBox As System.Windows.Forms.TextBox) As Integer
        On Error GoTo ErrHandler

        Dim hwnd As Integer
        hwnd = txtBox.Handle.ToInt32
        getLineCount = SendMessageAsLong(hwnd, &HBA, 0, 0)
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "getLineCount", False, True)
    End Function
End Module
