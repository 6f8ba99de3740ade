' Resolves formula references that point into sub-window grids and returns their values as
' strings. The main grid frmmain.msfg1 maps each row to a sub-window: column 17 holds "NAME+index"
' and column 19 holds a backslash-separated path. Each function finds the sub-window index from
' those columns, or from an embedded %%SD%% number, and reads the value from
' frmmain.MSFGsw(index). When that index is the window currently open (cur_frmArrayIndex) and the
' row is rowselmain, it may read the live grid instead. The shared frow is zeroed around every
' lookup and restored afterwards, so callers keep their own row position.
Partial Module ModProcessFormula
    Private Function search_subwindow_And_Getval(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef code As String) As String
        On Error GoTo L0



        Dim tempno As Integer, idno As Integer, temptxtno As Integer, temptxt1no As Integer, temptxt2no As Integer, fcall As Boolean = False
        Dim ixls As Integer, xls_rowno As Integer
        Dim tempstring As String, x_tempstring As String, tempstring2 As String
        Dim TempTargetcol As String
        Dim ref_rw As Integer
        Dim winstr As String

        Dim mname As Object, child_form_msfg As AxwingridCAERPV1.Axwingrid
        Dim cfind, atfind, reset_form_values As Boolean
        Dim rv As String = ""
        mname = msfg1.FindForm
        x_tempstring = code
        ' A "ú" marker switches the result from one cell value to a sum over several indexes
        ' (get_SUM_from_Mult_index). The marker is removed before any other parsing.
        If InStr(1, code, "ú") > 0 Then cfind = True : code = Replace(code, "ú", "")
        If InStr(1, code, "%%SD%%") > 0 Then
            If InStr(1, code, "%%EXTXL%%") = 0 Then
                temptxtno = InStr(1, code, "%%SD%%") + Len("%%SD%%")
                ' The number between the two %%SD%% markers is taken directly as the sub-window
                ' index, which skips the grid search below. For example, "%%SD%%4%%SD%%" gives
                ' temptxtno = 4.
                temptxtno = CShort(Mid(code, temptxtno, InStr(temptxtno, code, "%%SD%%") - temptxtno))
                code = Replace(code, "%%SD%%" & CStr(temptxtno) & "%%SD%%", "")
            Else
                code = Replace(code, "%%EXTXL%%", "")
                code = Replace(code, "%%SD%%", "")
                ' The Excel branch keeps only the text after the first comma. For "A, x IN 5)",
                ' the "IN" search (case-insensitive, first occurrence) leaves "5)", the trailing
                ' ")" is cut, and tempno becomes 5.
                code = Trim(Mid(code, InStr(1, code, ",") + 1))
                If InStr(1, code, "%%ID%%") > 0 Then
                    idno = InStr(1, code, "%%ID%%") + Len("%%ID%%")
                    idno = CInt(Mid(code, idno, InStr(idno, code, "%%ID%%") - idno))
                    code = Replace(code, "%%ID%%" & CStr(idno) & "%%ID%%", "")
                End If
                If InStr(1, UCase(code), "IN") > 0 Then
                    tempstring = Trim(Mid(code, InStr(1, UCase(code), "IN") + 2))
                    If Len(tempstring) > 1 Then
                        If InStr(1, tempstring, ")") = Len(tempstring) Then tempstring = Mid(tempstring, 1, InStr(1, tempstring, ")") - 1)
                    End If
                    ' A non-numeric key is logged and returns "" without searching the Excel
                    ' values.
                    If Not IsNumeric(tempstring) Then
                        winstr = "TempTargetcol is not numeric. Please inform coding/tax manager." & vbNewLine & "string:" & x_tempstring & " get_value_at_index "
                        fcall = False : reset_form_values = True
                        msglog(winstr, fcall, reset_form_values)
                        Return (rv)
                    Else
                        tempno = Val(tempstring)
                    End If
                End If
                ' Row 0 of xlcurrowvalues holds keys and row 1 holds their values. The first key
                ' equal to tempno wins; no match returns "".
                For ixls = 1 To UBound(xlcurrowvalues, 2)
                    If Val(xlcurrowvalues(0, ixls)) = tempno Then rv = xlcurrowvalues(1, ixls) : Return (rv)
                Next
                Return (rv)
            End If
        End If

        ' The text before the first comma names the sub-window, and the text after it is the index
        ' to read inside that window.
        tempstring = Trim(Mid(code, 1, InStr(1, code, ",") - 1))
        temptxt1no = 0
        ' By default, the column-17 scan below covers the whole main grid, from row temptxt1no (0
        ' here) to the last row.
        ref_rw = frmmain.msfg1.Rows - 1
        If temptxtno = 0 Then
            If Mid(tempstring, 1, 1) = "@" And GST_Software = 1 Then
                atfind = True
                tempstring = Mid(tempstring, 2)
                ' The "@" form locates the main-grid row by name, then takes the number after "+"
                ' in that row's column 17 as the window index.
                temptxtno = searchforindex(frmmain.msfg1, tempstring, 0, 0, False, 0, "")
                tempstring2 = frmmain.msfg1.TextMatrix(temptxtno, 17)
                If InStr(1, tempstring2, "+") > 0 Then
                    temptxt2no = Val(Mid(tempstring2, InStr(1, tempstring2, "+") + 1))
                End If
            Else
                If InStr(1, tempstring, "!!") > 0 Then
                    ' "NAME!!r" limits the search to a block that starts at row r. The column-19
                    ' path of row r is the target. Later rows stay in the block while their path
                    ' (with "-" and "USER" removed when it contains "\") is contained in that
                    ' target.
                    temptxt1no = CShort(Mid(tempstring, InStrRev(tempstring, "!!") + 2))
                    TempTargetcol = frmmain.msfg1.TextMatrix(temptxt1no, 19)
                    If Not Trim(TempTargetcol) = "-" And Not Trim(TempTargetcol) = "" Then
                        tempstring2 = ""
                        For ref_rw = temptxt1no + 1 To frmmain.msfg1.Rows - 1
                            tempstring2 = frmmain.msfg1.TextMatrix(ref_rw, 19)
                            ''-ve indicates indent and hence column value is suspended.
                            If InStr(1, tempstring2, "\") > 0 Then
                                If InStr(1, TempTargetcol, Trim(Replace(Replace(tempstring2, "-", ""), "USER", "", 1, -1, CompareMethod.Text))) = 0 Then Exit For
                            Else
                                If InStr(1, TempTargetcol, tempstring2) = 0 Then Exit For
                            End If
                        Next
                        ' The loop exits one row past the block, or at Rows when every row
                        ' matched. Stepping back one makes ref_rw the block's last row.
                        ref_rw = ref_rw - 1
                    End If
                    tempstring = Trim(Mid(tempstring, 1, InStr(1, tempstring, "!!") - 1))
                End If
                tempstring = UCase(Trim(tempstring))
                tempstring2 = ""
                With frmmain.msfg1
                    ' The upper bound is read once at loop start, so reusing ref_rw as the counter
                    ' is harmless. For a column 17 of "SALARY+3" and a name of "salary", "+" is at
                    ' position 7, the prefix "SALARY" matches, and the index becomes 3.
                    For ref_rw = temptxt1no To ref_rw
                        tempstring2 = .TextMatrix(ref_rw, 17)
                        temptxt2no = InStr(1, tempstring2, "+") - 1
                        If temptxt2no > 0 Then
                            If UCase(Trim(Mid(tempstring2, 1, temptxt2no))) = tempstring Then
                                temptxt2no = CShort(Mid(tempstring2, temptxt2no + 2))
                                Exit For
                            End If
                        End If
                        ' The index is cleared on every row without a match, so it is non-zero
                        ' after the loop only when the Exit For fired.
                        temptxt2no = 0
                    Next ref_rw
                End With
            End If
        Else
            temptxt2no = temptxtno
        End If
        If temptxt2no = 0 Then
            ' When no indexed row matched, the window that is currently open is used if the
            ' selected main row carries the same name. That is column 8 for the "@" form and
            ' column 17 otherwise.
            If Not cur_frmArrayIndex = -1 Then
                If atfind And temptxtno = rowselmain Then
                    If UCase(Trim(frmmain.msfg1.TextMatrix(rowselmain, 8))) = UCase(Trim(tempstring)) Then
                        temptxt2no = cur_frmArrayIndex
                    End If
                Else
                    If UCase(Trim(frmmain.msfg1.TextMatrix(rowselmain, 17))) = UCase(Trim(tempstring)) Then
                        temptxt2no = cur_frmArrayIndex
                    End If
                End If
            End If
        End If
        If temptxt2no <> 0 Then
            tempstring = Trim(Mid(code, InStr(1, code, ",") + 1))
            xls_rowno = frow
            ' frow is zeroed so that get_value_at_index starts from the top of the sub-window. The
            ' caller's value is saved in xls_rowno and put back after the read.
            frow = 0
            If Not cfind Then
                If cur_frmArrayIndex = temptxt2no Then
                    ' For the open window, the read comes from the stored MSFGsw grid when the
                    ' caller is frmmain's own msfg1. Otherwise it comes from the caller's grid, or
                    ' from the child form's msfg1 when inchildwindow is set.
                    If UCase(getGridname(msfg1)) = "MSFG1" And UCase(msfg1.FindForm.Name) = "FRMMAIN" Then
                        rv = get_value_at_index(frmmain.MSFGsw(temptxt2no), tempstring, False, False, "")
                    Else
                        If Not inchildwindow Then
                            rv = get_value_at_index(msfg1, tempstring, False, False, "")
                        Else
                            child_form_msfg = CType(mname.msfg1, AxwingridCAERPV1.Axwingrid)
                            rv = get_value_at_index(child_form_msfg, tempstring, False, False, "")
                        End If
                    End If
                Else
                    rv = get_value_at_index(frmmain.MSFGsw(temptxt2no), tempstring, False, False, "")
                End If

            Else
                ''code for cfind = true at colno = 19 first targetcol is extracted and searched in all cfind cases
                ''and only that window which is open will get its val read.
                If cur_frmArrayIndex = temptxt2no Then
                    If UCase(getGridname(msfg1)) = "MSFG1" And UCase(msfg1.FindForm.Name) = "FRMMAIN" Then
                        rv = get_SUM_from_Mult_index(frmmain.MSFGsw(temptxt2no), tempstring, False)
                    Else
                        If Not inchildwindow Then
                            rv = get_SUM_from_Mult_index(msfg1, tempstring, False)
                        Else
                            child_form_msfg = CType(mname.msfg1, AxwingridCAERPV1.Axwingrid)
                            rv = get_SUM_from_Mult_index(child_form_msfg, tempstring, False)
                        End If
                    End If
                Else
                    rv = get_SUM_from_Mult_index(frmmain.MSFGsw(temptxt2no), tempstring, False)

                End If
            End If
            frow = xls_rowno
        Else
            ' No sub-window could be resolved, so the result is an empty string.
            Return ""

        End If
        Return (rv)
L0:
        ' Any runtime error is logged with the function label, and whatever rv held at that moment
        ' is returned.
        winstr = Err.Description & Space(10) & "search_subwindow"
        reset_form_values = False
        fcall = True
        msglog(winstr, reset_form_values, fcall)
        Return (rv)
    End Function

    Private Function search_subwindow_And_GetSumval(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef code As String) As String
        On Error GoTo L0

        Dim ref_rowno As Integer, temptxt2no As Integer
        Dim rowno As Integer, rv As String
        Dim tempstring2 As String
        Dim tempsubstr As String, tempsumstr As String
        Dim winstr As String
        Dim reset_form_values, fcall As Boolean
        ' Only the name part before the comma is used for matching. The part after the comma is
        ' the index to read in each matching window.
        tempsubstr = Mid(code, 1, InStr(1, code, ",") - 1)
        Dim ssumstr As Double = 0
        ' Every main-grid row from 20 onward whose column 17 prefix matches the name adds its
        ' window's value. A name that appears on several rows is therefore summed across all of
        ' their sub-windows.
        For rowno = 20 To frmmain.msfg1.Rows - 1
            tempstring2 = frmmain.msfg1.TextMatrix(rowno, 17)
            temptxt2no = InStr(1, tempstring2, "+") - 1
            If temptxt2no > 0 Then
                If UCase(Trim(Mid(tempstring2, 1, temptxt2no))) = UCase(Trim(tempsubstr)) Then
                    temptxt2no = CShort(Mid(tempstring2, temptxt2no + 2))
                    tempsumstr = Trim(Mid(code, InStr(1, code, ",") + 1))
                    ref_rowno = frow
                    frow = 0

                    If temptxt2no = cur_frmArrayIndex And rowno = rowselmain Then
                        If UCase(getGridname(msfg1)) = "MSFG1" And UCase(msfg1.FindForm.Name) = "FRMMAIN" Then
                            ' When GST_Software is 1 or ay_First_part is 2019 or later,
                            ' check_and_get_value_at_index is used; otherwise get_value_at_index
                            ' is used. Val turns non-numeric results into 0.
                            If GST_Software = 1 Or ay_First_part >= 2019 Then
                                ssumstr += Val(check_and_get_value_at_index(frmmain.MSFGsw(temptxt2no), tempsumstr))
                            Else
                                ssumstr += Val(get_value_at_index(frmmain.MSFGsw(temptxt2no), tempsumstr, False, False, ""))
                            End If
                        Else
                            If GST_Software = 1 Or ay_First_part >= 2019 Then
                                ssumstr += Val(check_and_get_value_at_index(msfg1, tempsumstr))
                            Else
                                ssumstr += Val(get_value_at_index(msfg1, tempsumstr, False, False, ""))
                            End If
                        End If
                    Else
                        If GST_Software = 1 Or ay_First_part >= 2019 Then
                            ssumstr += Val(check_and_get_value_at_index(frmmain.MSFGsw(temptxt2no), tempsumstr))
                        Else
                            ssumstr += Val(get_value_at_index(frmmain.MSFGsw(temptxt2no), tempsumstr, False, False, ""))
                        End If
                    End If
                    frow = ref_rowno
                End If
            Else
                ' A row with no "+" counts only when a window is open, its column 17 equals the
                ' name exactly, and it is the selected row. In that case the caller's grid is
                ' read.
                If Not cur_frmArrayIndex = -1 Then
                    If UCase(Trim(tempstring2)) = UCase(Trim(tempsubstr)) And rowno = rowselmain Then
                        tempsumstr = Trim(Mid(code, InStr(1, code, ",") + 1))
                        ref_rowno = frow
                        frow = 0
                        If GST_Software = 1 Or ay_First_part >= 2019 Then
                            ssumstr += Val(check_and_get_value_at_index(msfg1, tempsumstr))
                        Else
                            ssumstr += Val(get_value_at_index(msfg1, tempsumstr, False, False, ""))
                        End If
                        frow = ref_rowno
                    End If
                End If
            End If
            temptxt2no = 0
        Next
        ' A total of exactly 0 is returned as "", so a real zero sum looks the same as no match.
        If Not ssumstr = 0 Then
            rv = ssumstr
        Else
            rv = ""
        End If
        Return (rv)
L0:
        winstr = Err.Description & Space(10) & "search_subwindow"
        reset_form_values = False
        fcall = True
        msglog(winstr, reset_form_values, fcall)
    End Function



    Private Function search_subwindow_And_GetEmpSumval(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef code As String) As String
        On Error GoTo L0

        Dim ref_rowno, currentscheduleno, txtno, temptxt2no, temptxt3no As Integer
        Dim rowno As Integer, rv As String
        Dim tempsubstr As String, tempsumstr As String
        Dim winstr As String
        Dim reset_form_values, fcall As Boolean
        tempsubstr = Mid(code, 1, InStr(1, code, ",") - 1)
        Dim ssumstr As Double = 0
        ' The number after the last "\" in the current row's column 19 is a character position
        ' into column 8. The two characters there form the schedule number. For a column 19 of
        ' "A\B\5" and a column 8 of "XXXX0312", the position is 5, Mid gives "03", and the
        ' schedule number is 3.
        txtno = CShort(Mid(msfg1.TextMatrix(msfg1.Row, 19), InStrRev(msfg1.TextMatrix(msfg1.Row, 19), "\") + 1))
        currentscheduleno = CShort(Mid(msfg1.TextMatrix(msfg1.Row, 8), txtno, 2))
        ' The loop walks upward to the first row of the current schedule block. It stops one row
        ' below the first row whose schedule number differs.
        For rowno = msfg1.Row To 0 Step -1
            temptxt3no = CShort(Mid(msfg1.TextMatrix(rowno, 8), txtno, 2))
            If Not temptxt3no = currentscheduleno Then
                rowno = rowno + 1
                Exit For
            End If
        Next
        ' If every row up to 0 shares the schedule, the For loop ends with rowno = -1, so it is
        ' clamped to 0.
        If rowno < 0 Then rowno = 0
        For rowno = rowno To msfg1.Rows - 1 'start msfg1(from searched currentrow
            temptxt2no = InStr(1, msfg1.TextMatrix(rowno, 17), "+") - 1
            temptxt3no = CShort(Mid(msfg1.TextMatrix(rowno, 8), txtno, 2))
            ' Summing stops at the first row below the block whose schedule number changes, so
            ' only the current schedule's rows contribute.
            If Not currentscheduleno = temptxt3no Then Exit For
            If temptxt2no > 0 Then
                ' Unlike the other functions, this name comparison is case-sensitive, and each
                ' match reads the stored MSFGsw grid of its index.
                If Trim(Mid(msfg1.TextMatrix(rowno, 17), 1, temptxt2no)) = Trim(tempsubstr) Then 'collnth+indexno found
                    temptxt2no = CShort(Mid(msfg1.TextMatrix(rowno, 17), temptxt2no + 2))
                    tempsumstr = Trim(Mid(code, InStr(1, code, ",") + 1))
                    ref_rowno = frow
                    frow = 0
                    ssumstr += Val(get_value_at_index(frmmain.MSFGsw(temptxt2no), tempsumstr, False, False, ""))
                    frow = ref_rowno
                End If
            End If
            temptxt2no = 0
        Next
        If Not ssumstr = 0 Then
            rv = ssumstr
        Else
            rv = ""
        End If
        Return (rv)
L0:
        winstr = Err.Description & Space(10) & "search_subwindow"
        reset_form_values = False
        fcall = True
        msglog(winstr, reset_form_values, fcall)
    End Function
End Module
