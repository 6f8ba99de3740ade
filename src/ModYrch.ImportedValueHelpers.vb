' Moves and reads imported and carried-over return values between grids: a source grid is split
' into sections that begin with rows whose column 0 contains "START" and whose column 1 names a
' form, and the year-change grid MDIItax.MSFGYRCH holds prior-year values that are looked up,
' summed or remapped into current cells. Both section walkers scan the source grid bottom-up and
' share module-level state (frmforms_form_name, ref_table_name, which each resets after a
' section), while the lookups depend on ay_First_part and CurStatus_Char. Every routine logs its
' error through msglog and returns normally, so callers see a default result rather than an
' exception.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports ADODB
Partial Module ModYrch
    ''' <summary>
    ''' For each distinct form section in the source grid, builds a yearchange query and hands it to
    ''' form1_type_forms_yrch together with the year-change grid. FORM8 sections are skipped, and
    ''' both the form name and its reference table are recorded in comma lists so that duplicates
    ''' are processed once. On exit db_cols is set to Nothing, which clears the caller's reference
    ''' because it is passed ByRef.
    ''' </summary>
    Public Sub ForForm1And3CDYrCH(ByRef MsfgSource As AxwingridCAERPV1.Axwingrid,
   ByRef db_cols As Collection, ByRef iStartRow As Integer, ByRef iEndrow As Integer,
   ByRef openstr As String, ByRef querystr As String)
        On Error GoTo ErrHandler
        Dim MsfgArrSize As Integer
        Dim i As Integer
        Dim FormsAlreadyTakenCM As String
        Dim TableAlreadyTaken As String

        Dim form_name As String
        Dim table_name As String
        Dim TmpMsfg As AxwingridCAERPV1.Axwingrid
        Dim Form3FromYrch As Boolean
        Dim NotUpdate_whennored As Boolean

        FormsAlreadyTakenCM = ""
        TableAlreadyTaken = ""
        For i = MsfgSource.Rows - 1 To 0 Step -1
            If InStr(1, UCase(MsfgSource.TextMatrix(i, 0)), "START") > 0 And Not Trim(MsfgSource.TextMatrix(i, 1)) = "" Then
                MsfgArrSize = MsfgSource.Rows
                frmforms_form_name = MsfgSource.TextMatrix(i, 1)
                If UCase(Trim(frmforms_form_name)) = "FORM8" Then GoTo skipform
                ' The leading and trailing commas make the match exact: with "FORM3,FORM3CD,"
                ' already taken, "FORM3" matches but "FORM3C" does not.
                If InStr(1, "," & FormsAlreadyTakenCM, "," & frmforms_form_name & ",", CompareMethod.Text) = 0 Then
                    FormsAlreadyTakenCM = FormsAlreadyTakenCM & frmforms_form_name & ","
                    ' Replace here is case-sensitive, so "FORM3CD" becomes "FRM3CD" but a
                    ' lowercase "form3cd" stays unchanged.
                    form_name = Replace(frmforms_form_name, "FORM", "FRM")
                    table_name = ""
                    ref_table_name = get_ref_table_name(table_name)
                    ' An empty reference table is never recorded, so forms without one are always
                    ' processed individually.
                    If InStr(1, "," & TableAlreadyTaken, "," & ref_table_name & ",", CompareMethod.Text) = 0 Or Trim(ref_table_name) = "" Then
                        If Trim(ref_table_name) <> "" Then TableAlreadyTaken = TableAlreadyTaken & ref_table_name & ","
                        Form3FromYrch = False
                        NotUpdate_whennored = False
                        TmpMsfg = MDIItax.MSFG_Pinfo
                        ' Loads permanent information into MSFG_Pinfo before the query runs, on
                        ' every pass.
                        Call get_Permanent_info(TmpMsfg)
                        If ref_table_name = "" Then
                            ' Status rows that contain the current status character are excluded;
                            ' rows with a null status are always included.
                            querystr = "select * from yearchange where (instr(1,Status,'" & CurStatus_Char & "')<=0 or isnull(status) = true) and (ucase(trim(oldwindowname))='" & _
                                form_name & "') order by oldindex,oldcolumn"
                            TmpMsfg = MDIItax.MSFGYRCH
                            Call form1_type_forms_yrch(form_name, iStartRow, iEndrow, querystr, db_cols, MsfgSource, TmpMsfg, Form3FromYrch, NotUpdate_whennored)
                        Else

                            ' Besides the form's own window, this also accepts rows whose window
                            ' is just "FRM" and whose comma-separated Forms column lists the
                            ' form's suffix, e.g. "3CD" for FORM3CD.
                            querystr = "select * from yearchange where (instr(1,Status,'" & CurStatus_Char & "')<=0 or isnull(status) = true) and (ucase(trim(oldwindowname))='" & form_name & "' or (" & _
                                       "ucase(trim(oldwindowname))='FRM' and instr(1,',' & Forms & ',','," & _
                                       Replace(frmforms_form_name, "FORM", "", , , CompareMethod.Text) & ",')>0)) order by oldindex,oldcolumn"
                            table_name = "FRM" & Replace(UCase(ref_table_name), "FORM", "FRM")
                            TmpMsfg = MDIItax.MSFGYRCH
                            Call form1_type_forms_yrch(table_name, iStartRow, iEndrow, querystr, db_cols, MsfgSource, TmpMsfg, NotUpdate_whennored, Form3FromYrch)
                        End If
                        ref_table_name = ""
                        ' If the called routine changed the row count, i is reset so that Next
                        ' restarts the scan from the new last row; the taken lists then stop
                        ' sections that were already handled from being reprocessed.
                        If MsfgArrSize <> MsfgSource.Rows Then i = MsfgSource.Rows
                    End If
                End If
skipform:
            End If
        Next
        db_cols = Nothing
        Exit Sub
ErrHandler:
        table_name = Err.Description & Space(10) & "ForForm1And3CDYrCH"
        NotUpdate_whennored = True
        Call msglog(table_name, False, NotUpdate_whennored)
    End Sub
    ''' <summary>
    ''' Moves each form section of the source grid into its own per-form grid, slot 2 for FORM3CD
    ''' and slot 1 otherwise, choosing the before-year-change grids when YRCH_Pending is True. A
    ''' grid whose Tag is already set is left alone, so only the first section found for a slot,
    ''' scanning from the bottom, fills it.
    ''' </summary>
    Public Sub ITRVERSIONConversionNewGrid(ByRef MsfgSource As AxwingridCAERPV1.Axwingrid, ByRef YRCH_Pending As Boolean)
        On Error GoTo ErrHandler
        Dim i As Integer, j As Integer
        Dim StartRow As Integer, EndRow As Integer
        Dim v As Integer
        Dim TData1 As AxwingridCAERPV1.Axwingrid
        Dim arrfrm As Byte
        Dim form_name As String
        Dim g As Integer
        For i = MsfgSource.Rows - 1 To 0 Step -1
            If InStr(1, UCase(MsfgSource.TextMatrix(i, 0)), "START") > 0 And Not Trim(MsfgSource.TextMatrix(i, 1)) = "" Then
                frmforms_form_name = MsfgSource.TextMatrix(i, 1)
                form_name = ""

                ref_table_name = get_ref_table_name(form_name)
                If frmforms_form_name = "FORM3CD" Then
                    arrfrm = 2
                Else : arrfrm = 1
                End If
                If YRCH_Pending = True Then
                    TData1 = MDIItax.MSFGFRM1B4YRCH(arrfrm)
                Else : TData1 = MDIItax.MSFGFRM1(arrfrm)
                End If
                If TData1.Tag = "" Then
                    Call ClearITRGrid(TData1)
                    g = 0

                    If ref_table_name = "" Then
                        ' The row range is looked up by the reference table name when there is
                        ' one, otherwise by the form name.
                        Call form1_start_and_end_row_get(MsfgSource, frmforms_form_name, StartRow, EndRow)
                    Else
                        Call form1_start_and_end_row_get(MsfgSource, ref_table_name, StartRow, EndRow)
                    End If

                    ' The Tag both marks the grid as filled and records the form; a "CONVERTED"
                    ' flag in column 2 of the row just above the section is carried into the Tag.
                    TData1.Tag = "#FORM$" & frmforms_form_name & "|"
                    If MsfgSource.TextMatrix(StartRow - 1, 2) = "CONVERTED" Then TData1.Tag = TData1.Tag & "#ISCONVERTED$TRUE|"

                    For j = StartRow To EndRow
                        TData1.AddItem("")

                        ' Only as many columns as the target grid has are copied, so any wider
                        ' source columns are dropped.
                        For v = 0 To TData1.Cols - 1
                            TData1.TextMatrix(g, v) = MsfgSource.TextMatrix(j, v)
                        Next

                        g = g + 1
                    Next

                    ' Deletes from EndRow+1 up to StartRow-1, one row past each end of the copied
                    ' block, working downward so that each index still points to the intended row.
                    ' Rows above the deleted block keep their indices, which keeps the upward scan
                    ' aligned.
                    For j = EndRow + 1 To StartRow - 1 Step -1
                        MsfgSource.RemoveItem(j)
                    Next
                End If

                ref_table_name = ""
            End If
        Next
        Exit Sub
ErrHandler:
        form_name = Err.Description & Space(10) & "ITRVERSIONConversionNewGrid"
        Call msglog(form_name, False, True)
    End Sub

    Private Function get_sumcs_yrch(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByVal formula As String, ByRef windowname As String) As String
        Dim field1 As String
        get_sumcs_yrch = ""
        On Error GoTo ErrHandler
        Dim pos1 As Integer, pos2 As Integer
        Dim field2 As String
        Dim field3 As Short
        ' Only the MAIN window is handled; any other window yields an empty string.
        If UCase(Trim(windowname)) = "MAIN" Then
            pos1 = InStr(1, formula, "@")
            pos2 = InStr(1, formula, "DN")
            field1 = Mid(formula, pos1 + 1, pos2 - pos1 - 1)
            pos1 = InStr(1, formula, "DN")
            pos2 = InStr(1, formula, ",")
            field3 = CShort(Mid(formula, pos1 + 2, pos2 - pos1 - 2))
            pos1 = InStr(1, formula, ")")
            field2 = Mid(formula, pos2 + 1, pos1 - pos2 - 1)
            For pos1 = 0 To msfg1.Rows - 1
                If UCase(Trim(msfg1.TextMatrix(pos1, 0))) = "MAIN" And Trim(msfg1.TextMatrix(pos1, 14)) = field1 Then
                    For pos2 = pos1 To msfg1.Rows - 1
                        ' The group is treated as contiguous: the first row with a different
                        ' column-14 key ends the whole function with the sum so far.
                        If Trim(msfg1.TextMatrix(pos2, 14)) <> field1 Then GoTo Renamed
                        If UCase(Trim(msfg1.TextMatrix(pos2, 1))) = UCase(Trim(field2)) Then
                            ' Any "-" in the cell forces the amount negative regardless of where
                            ' it appears. For example, label cells holding 100 and -40 give "100"
                            ' and then "60".
                            If InStr(1, msfg1.TextMatrix(pos2, field3), "-") > 0 Then
                                get_sumcs_yrch = CStr(Val(get_sumcs_yrch) + Val(CStr(Math.Abs(val_clear_coma(msfg1.TextMatrix(pos2, field3))) * -1)))
                            Else
                                get_sumcs_yrch = CStr(Val(get_sumcs_yrch) + Val(val_clear_coma(msfg1.TextMatrix(pos2, field3))))
                            End If
                        Else

                            ' Also accepts labels followed by a double space and trailing text,
                            ' comparing only the part before the first double space.
                            If InStr(Trim(msfg1.TextMatrix(pos2, 1)), "  ") > 0 Then
                                If Mid(UCase(Trim(msfg1.TextMatrix(pos2, 1))), 1, InStr(Trim(msfg1.TextMatrix(pos2, 1)), "  ") - 1) = UCase(Trim(field2)) Then

                                    If InStr(1, msfg1.TextMatrix(pos2, field3), "-") > 0 Then
                                        get_sumcs_yrch = CStr(Val(get_sumcs_yrch) + Val(CStr(Math.Abs(val_clear_coma(msfg1.TextMatrix(pos2, field3))) * -1)))
                                    Else
                                        get_sumcs_yrch = CStr(Val(get_sumcs_yrch) + Val(val_clear_coma(msfg1.TextMatrix(pos2, field3))))
                                    End If
                                End If
                            End If
                        End If
                    Next
                    ' Only the first matching group start is summed.
                    Exit For
                End If
            Next
        End If
Renamed:
        Exit Function
ErrHandler:
        Call msglog(Err.Description & Space(10) & "get_sumcs_yrch", False, True)
        Exit Function
    End Function
    ''' <summary>
    ''' Reads one cell from a MAIN row whose column 8 equals the index in the formula
    ''' "@&lt;index&gt;IN&lt;column&gt;)". A "DT" anywhere in the formula returns the raw cell text
    ''' instead of the comma-cleared numeric value, and every "DT" is stripped before parsing.
    ''' </summary>
    Private Function get_val_at_index_yrch(ByRef msfg1 As AxwingridCAERPV1.Axwingrid,
            ByVal formula As String, ByVal windowname As String, ByRef yrcharrindexposition() As Integer) As String
        Dim bOnlyValue As Boolean
        get_val_at_index_yrch = ""
        On Error GoTo ErrHandler
        If InStr(1, formula, "DT") > 0 Then bOnlyValue = True : formula = Replace(formula, "DT", "")
        Dim pos1 As Integer, pos2 As Integer
        Dim field1 As String
        Dim field2 As Short
        If UCase(Trim(windowname)) = "MAIN" Then
            pos1 = InStr(1, formula, "@")
            pos2 = InStr(1, formula, "IN")
            field1 = Mid(formula, pos1 + 1, pos2 - pos1 - 1)
            pos1 = InStr(1, formula, ")")
            field2 = CShort(Mid(formula, pos2 + 2, pos1 - pos2 - 2))
            ' The first character of the index must be a digit; it selects the starting row of
            ' that section from yrcharrindexposition, where -1 means the section is absent and the
            ' result stays empty. A non-digit raises an error and the result is "".
            If yrcharrindexposition(CInt(Mid(Trim(field1), 1, 1))) <> -1 Then
                pos2 = -1
                ' The search ends at the start row of the next present section, inclusive, or at
                ' the grid's last row if no later section exists. Example: for index "0.18…", the
                ' search runs from entry 0 to the first later entry that is not -1.
                For pos1 = CInt(Val(CStr(Mid(Trim(field1), 1, 1) + 1))) To UBound(yrcharrindexposition)
                    pos2 = yrcharrindexposition(pos1)
                    If pos2 <> -1 Then Exit For
                Next
                If pos2 = -1 Then pos2 = msfg1.Rows - 1
                For pos1 = yrcharrindexposition(CInt(Mid(field1, 1, 1))) To pos2
                    If UCase(Trim(msfg1.TextMatrix(pos1, 0))) = "MAIN" And Trim(msfg1.TextMatrix(pos1, 8)) = field1 Then
                        If bOnlyValue = False Then
                            get_val_at_index_yrch = CStr(val_clear_coma(msfg1.TextMatrix(pos1, field2)))
                        Else
                            get_val_at_index_yrch = msfg1.TextMatrix(pos1, field2)
                        End If
                        GoTo Renamed
                    End If
                Next

            End If
        End If
Renamed:
        Exit Function
ErrHandler:
        field1 = Err.Description & Space(10) & "get_val_at_index_yrch"
        Call msglog(field1, False, True)
        Exit Function
    End Function
    ''' <summary>
    ''' Carries the prior-year text for index 0.18.00.00.00.00, column 17, from the year-change grid
    ''' into frmMain.msfg1 and adapts its wording to the assessment year. Returns True when it
    ''' finishes and False if an error was logged.
    ''' </summary>
    Private Function DueDateYrch(ByRef yrcharrindexposition() As Integer) As Boolean
        Dim ind As Integer
        Dim str1 As String
        On Error GoTo ErrHandler
        ind = searchforindex(frmMain.msfg1, "0.18.00.00.00.00", 0, 0, False, 0, "")
        str1 = Trim(get_val_at_index_yrch(MDIItax.MSFGYRCH, "DT@0.18.00.00.00.00IN" & 17 & ")]", "MAIN", yrcharrindexposition))

        ' When both current cells 16 and 17 are "-", the old text is renamed for the year: for
        ' 2015 under status A or T, "- Tax audit" becomes "- Second"; for 2020 and 2021, "- First"
        ' and "- Second" become "- Non-audit case" and "- Audit case".
        If Trim(frmMain.msfg1.TextMatrix(ind, 16)) = "-" And Trim(frmMain.msfg1.TextMatrix(ind, 17)) = "-" Then
            If ay_First_part = 2015 Then
                If (UCase(CurStatus_Char) = "A" Or UCase(CurStatus_Char) = "T") AndAlso UCase(str1) = UCase("- Tax audit") Then str1 = "- Second"
            ElseIf ay_First_part = 2020 Or ay_First_part = 2021 Then
                If UCase(Trim(str1)) = UCase("- First") Then str1 = "- Non-audit case"
                If UCase(Trim(str1)) = UCase("- Second") Then str1 = "- Audit case"
            End If
            frmMain.msfg1.TextMatrix(ind, 17) = str1
        Else

            ' Otherwise only an old "- 92E" value is copied, with column 16 set to "-".
            If UCase(Trim(str1)) = "- 92E" Then
                frmMain.msfg1.TextMatrix(ind, 16) = "-"
                frmMain.msfg1.TextMatrix(ind, 17) = str1
            ElseIf UCase(Trim(str1)) = "- 92E" Then
                frmMain.msfg1.TextMatrix(ind, 16) = "-"
                frmMain.msfg1.TextMatrix(ind, 17) = "-"
            End If


        End If

        DueDateYrch = True
        Exit Function

ErrHandler:
        Call msglog(Err.Description & Space(10) & "DueDateYrch", False, True)

    End Function
    ''' <summary>
    ''' Marks an imported cell as final input. Cells switchable between input and output are
    ''' converted; all other cells go to makeinputfinal. When the call comes from the year-change
    ''' database grid, only identities of "I" are acted on.
    ''' </summary>
    Public Sub ImportedCellMakeInputFinal(ByRef msfg As AxwingridCAERPV1.Axwingrid, ByVal CurrCol As Integer,
            ByVal rw As Integer, Optional ByRef FromYrchDbGrd As Boolean = False, Optional ByRef IpIdentity As String = "")
        On Error GoTo ErrHandler
        Dim IsIOAr As String
        IsIOAr = ""
        If FromYrchDbGrd = True Then If UCase(Trim(IpIdentity)) <> "I" Then Exit Sub
        Dim OldAvoidIOProcessFormula As Byte
        If IsIOCell(msfg, rw, CurrCol, IsIOAr, "", "", "", "", "") = True Then
            ' In convert-to-output mode an input cell becomes output; otherwise a cell that is not
            ' already input becomes input. A cell already in the target state is left unchanged.
            If is_convert_to_output(msfg) = True Then
                If IsIOAr = "I" Then
                    ' AvoidIOProcessFormula is forced to 1 only for the conversion call and then
                    ' restored, so the caller's setting is kept.
                    OldAvoidIOProcessFormula = AvoidIOProcessFormula
                    AvoidIOProcessFormula = 1
                    Call convert_IO_Click_event(msfg, rw, CurrCol, "O", False, "")
                    AvoidIOProcessFormula = OldAvoidIOProcessFormula
                End If
            ElseIf IsIOAr <> "I" Then
                OldAvoidIOProcessFormula = AvoidIOProcessFormula
                AvoidIOProcessFormula = 1
                Call convert_IO_Click_event(msfg, rw, CurrCol, "I", False, "")
                AvoidIOProcessFormula = OldAvoidIOProcessFormula
            End If
        Else : Call makeinputfinal(msfg, rw, CurrCol, "ImportedCellMakeInputFinal")
        End If
        Exit Sub
ErrHandler:
        IsIOAr = Err.Description & Space(10) & "ImportedCellMakeInputFinal"
        Call msglog(IsIOAr, False, True)
    End Sub


    ''' <summary>
    ''' From 2016 on, a switchable cell returns True only when the prior-year cell is input. For
    ''' other cells, True means the column appears in exactly one of the comma lists in columns 11
    ''' and 12. Example: with 11 = "5,7" and 12 = "7", column 5 gives True and column 7 gives False.
    ''' </summary>
    Public Function ChkPrevYearInput(ByRef MsfgPY As AxwingridCAERPV1.Axwingrid, ByVal ColPY As Integer, ByVal rwPY As Integer, ByVal WindowPy As String, ByVal IndexPy As String, ByVal WindowCY As String, ByVal IndexCY As Object, ByVal ColCy As Integer) As Boolean
        'should return true if you want to input is not done in pervious year(i.e. you want to automate the value of current year)
        On Error GoTo ErrHandler
        Dim IsIoAr As String
        ChkPrevYearInput = False
        IsIoAr = ""
        If ay_First_part >= 2016 Then
            If IsIOCell(MsfgPY, rwPY, ColPY, IsIoAr, "", "", "", "", "") = True Then
                If IsIoAr = "I" Then ChkPrevYearInput = True : Exit Function
            Else
                If InStr(1, "," & Trim(MsfgPY.TextMatrix(rwPY, 11)) & ",", "," & ColPY & ",") > 0 And InStr(1, "," & Trim(MsfgPY.TextMatrix(rwPY, 12)) & ",", "," & ColPY & ",") = 0 Then Return True
                If InStr(1, "," & Trim(MsfgPY.TextMatrix(rwPY, 11)) & ",", "," & ColPY & ",") = 0 And InStr(1, "," & Trim(MsfgPY.TextMatrix(rwPY, 12)) & ",", "," & ColPY & ",") > 0 Then Return True
            End If
        Else
            ' Before 2016, a matching window (or a current window containing "#"), index and
            ' column returns True unless the column is listed in column 12 and the cell is not an
            ' input cell; any mismatch returns True outright.
            If (UCase(Trim(WindowPy)) = UCase(Trim(WindowCY)) Or InStr(1, WindowCY, "#") > 0) And Trim(IndexPy) = Trim(IndexCY) And ColPY = ColCy Then
                If InStr(1, "," & MsfgPY.TextMatrix(rwPY, 12) & ",", "," & ColPY & ",") = 0 Then Return True
                If IsIOCell(MsfgPY, rwPY, ColPY, IsIoAr, "", "", "", "", "") = True Then
                    If IsIoAr = "I" Then Return True
                End If
            Else
                Return True
            End If
        End If
        Exit Function
ErrHandler:
        Call msglog(Err.Description & Space(10) & "ChkPrevYearInput", False, True)
    End Function


End Module
