' Copies values from rows of a source grid into a target grid for a year change, following rule
' records read from a recordset opened with querystr on ConOtherAY. A rule whose key and condition
' value are both set either matches one source row to one target row by column 8, or, when its key
' contains "*", matches a run of source rows by column 14 and writes them from an anchor row,
' moving the target row forward after each write. Records whose condition-column value contains
' "#" address a subtable: consecutive records naming the same subtable are written through a child
' window into MDIItax.MSFGforms and then merged back into msfg1. Afterwards the source rows are
' cleared or removed, and the shared rowsel, colsel and inchildwindow are restored on both the
' normal and the error exit.
Option Strict Off
Option Explicit On
Imports ADODB
Partial Module ModYrch

    ''' <summary>
    ''' msfg1 is the target grid, and newStartrow..newEndrow is the row range searched in it;
    ''' newEndrow is ByRef and is widened here as rows are written, so the caller sees the new end.
    ''' MsfgSource supplies the values and is either an array-style grid (FRM1GridIsArray) or a form
    ''' grid whose row range is looked up by window name. db_cols names the recordset fields that
    ''' play each role.
    ''' </summary>
    Private Sub form1_getinputsfromfile_yrch(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef windowname As String, ByRef newStartrow As Integer, ByRef newEndrow As Integer, ByRef querystr As String, ByRef db_cols As Collection, ByRef MsfgSource As AxwingridCAERPV1.Axwingrid, ByRef FRM1GridIsArray As Boolean)
        ' Any runtime failure, including CInt on bad filter text, goes to ErrHandler, which
        ' restores selection and inchildwindow but leaves the source rows in place along with
        ' whatever was already copied.
        On Error GoTo ErrHandler
        Dim flexcol, flexrow As Integer
        Dim Source_column_pos, Exp_col_pos, Flex_col_pos, Iter_col_pos, Cond_col_pos, Cond_val_col_pos, Keycolumn_pos As String
        Dim srcrowstart, srcrowend As Integer
        Dim AddCond As Boolean
        Dim Rowsel_Restore, Colsel_Restore As Integer
        Dim temp As String
        Dim connum_forule As Integer
        Dim Criteriacolpos As String
        Dim Changetotext As Boolean
        Dim Flex_dummy_row As Integer
        Dim flex_dummy_criteria_col As Integer
        ' rowsel and colsel are shared selection state that is moved below before each write; they
        ' are saved here and put back at both exits.
        Rowsel_Restore = rowsel
        Colsel_Restore = colsel
        temp = ""

        Dim RS_FILEACCESS As ADODB.Recordset
        RS_FILEACCESS = New ADODB.Recordset
        Dim source_col As Integer
        Dim subtablestr As String
        subtablestr = ""

        Dim SaveInchildwindow As Boolean
        ' inchildwindow is set False for main-grid writes and True for subtable writes around each
        ' put-values call from 2017 on; this saved value is put back after each such call and in
        ' ErrHandler.
        SaveInchildwindow = inchildwindow

        If FRM1GridIsArray = True Then
            ' An empty Tag on an array-style grid means there is nothing to copy; the exit happens
            ' before the recordset is opened, so nothing needs closing.
            If Trim(CStr(MsfgSource.Tag)) = "" Then Exit Sub
            srcrowstart = 0 '(FIle Windows excel file grid always starts from row 1 (0)
            srcrowend = MsfgSource.Rows - 1
        Else
            ' The form name is built by dropping "FRM" from windowname, ignoring case, so "FRM12"
            ' looks up "Form12"; a zero start or end row means there is nothing to copy.
            Call form1_start_and_end_row_get(MsfgSource, "Form" & Replace(windowname, "FRM", "", 1, -1, CompareMethod.Text), srcrowstart, srcrowend)
            If srcrowstart = 0 Or srcrowend = 0 Then Exit Sub
        End If


        ' db_cols must hold at least seven entries, read in this fixed 1-based order; a shorter
        ' collection raises an error handled by ErrHandler.
        Flex_col_pos = db_cols(1)
        Keycolumn_pos = db_cols(2)
        Source_column_pos = db_cols(3)
        Cond_col_pos = db_cols(4)
        Cond_val_col_pos = db_cols(5)
        Iter_col_pos = db_cols(6)
        Exp_col_pos = db_cols(7)

        ' MovePrevious is used in the subtable branch, so the cursor must be scrollable; a
        ' forward-only cursor would not allow stepping back.
        RS_FILEACCESS.Open(querystr, ConOtherAY, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
        Dim flexrowendforw As Integer

        Dim HasConditionColsatDB As Boolean
        Dim mainrowsstr As String
        Dim mainrowendat As Integer

        Dim ArgVal As Double
        Dim IterValue As String
        Dim Criteriavala, CriteriavalSa, Exceptionstr As String
        Dim Arumrowend As String
        ' EOF and BOF both False means there is at least one record; an empty result goes straight
        ' to the source cleanup below.
        If RS_FILEACCESS.EOF = False And RS_FILEACCESS.BOF = False Then
            RS_FILEACCESS.MoveFirst()

            While RS_FILEACCESS.EOF = False
                IterValue = ""
                mainrowsstr = ""
                ' The condition-column value decides the branch: a value containing "#" sends the
                ' record to the subtable branch, and anything else, including null (read as
                ' empty), sends it to the main-grid branch.
                If Not IsDBNull(RS_FILEACCESS.Fields(Cond_col_pos).Value) Then
                    IterValue = Trim(RS_FILEACCESS.Fields(Cond_col_pos).Value)
                End If
                If Not IsDBNull(RS_FILEACCESS.Fields(Flex_col_pos).Value) Then
                    mainrowsstr = Trim(RS_FILEACCESS.Fields(Flex_col_pos).Value)
                End If

                If InStr(1, IterValue, "#") = 0 Then

                    Dim excstr, SerchCritvalii As String
                    Dim kGreyIndex As Integer

                    SerchCritvalii = ""
                    excstr = ""
                    If Not IsDBNull(RS_FILEACCESS.Fields(Keycolumn_pos).Value) Then
                        SerchCritvalii = Trim(RS_FILEACCESS.Fields(Keycolumn_pos).Value)
                    End If
                    If Not IsDBNull(RS_FILEACCESS.Fields(Cond_val_col_pos).Value) Then
                        excstr = Trim(RS_FILEACCESS.Fields(Cond_val_col_pos).Value)
                    End If

                    ' A rule needs both a source key and a target match value; a record missing
                    ' either is skipped without error.
                    If SerchCritvalii <> "" And excstr <> "" Then

                        ' Without "*" the key selects a single source row by its column 8 text;
                        ' with "*" it is compared to column 14 and can cover several consecutive
                        ' source rows.
                        If InStr(1, SerchCritvalii, "*") = 0 Then
                            '/ fix2flex
                            For kGreyIndex = srcrowstart To srcrowend
                                ' Only the first source row that matches the key is used, because
                                ' the Exit For after this block ends the search whether or not a
                                ' value was written.
                                If SerchCritvalii = Trim(MsfgSource.TextMatrix(kGreyIndex, 8)) Then
                                    ' From ay_First_part 2016 the record's condition columns are
                                    ' checked against the source row through
                                    ' IsConditionColumnAcceptable; earlier years accept every
                                    ' matching row.
                                    If ay_First_part >= 2016 Then
                                        AddCond = IsConditionColumnAcceptable(MsfgSource, RS_FILEACCESS, kGreyIndex, 0)
                                    Else
                                        AddCond = True
                                    End If
                                    If AddCond = True Then
                                        For flexrow = newStartrow To newEndrow
                                            ' The first target row in newStartrow..newEndrow whose
                                            ' column 8 equals the condition value receives the
                                            ' values, but only if the source and iteration fields
                                            ' are both set.
                                            If excstr = Trim(msfg1.TextMatrix(flexrow, 8)) Then
                                                Criteriavala = ""
                                                CriteriavalSa = ""
                                                If IsDBNull(RS_FILEACCESS.Fields(Source_column_pos).Value) = False Then
                                                    Criteriavala = Trim(RS_FILEACCESS.Fields(Source_column_pos).Value)
                                                End If
                                                If IsDBNull(RS_FILEACCESS.Fields(Iter_col_pos).Value) = False Then
                                                    CriteriavalSa = Trim(RS_FILEACCESS.Fields(Iter_col_pos).Value)
                                                End If
                                                If Criteriavala <> "" And CriteriavalSa <> "" Then

                                                    ' Both field values get a leading backslash before
                                                    ' they are handed to form1_putvaluestocolumns_yrch,
                                                    ' so "3" is passed as "\3".
                                                    Criteriavala = "\" & Criteriavala
                                                    CriteriavalSa = "\" & CriteriavalSa

                                                    Call form1_putvaluestocolumns_yrch(msfg1, flexrow, CriteriavalSa, Criteriavala, kGreyIndex, MsfgSource, False, False, mainrowsstr, IterValue, Trim(RS_FILEACCESS.Fields(Keycolumn_pos).Value), Trim(RS_FILEACCESS.Fields(Cond_val_col_pos).Value))
                                                    Exit For
                                                End If
                                            End If
                                        Next
                                    End If
                                    Exit For
                                End If
                            Next

                        Else  ' marching start

                            '/ source 1 to many
                            Criteriavala = ""
                            CriteriavalSa = ""
                            Dim explanation As String
                            explanation = ""
                            If IsDBNull(RS_FILEACCESS.Fields(Source_column_pos).Value) = False Then
                                Criteriavala = Trim(RS_FILEACCESS.Fields(Source_column_pos).Value)
                            End If
                            If IsDBNull(RS_FILEACCESS.Fields(Iter_col_pos).Value) = False Then
                                CriteriavalSa = Trim(RS_FILEACCESS.Fields(Iter_col_pos).Value)
                            End If
                            ' The "arguments" field is read by its fixed name rather than through
                            ' db_cols, so the query must return a column with that name or
                            ' ErrHandler is reached.
                            If IsDBNull(RS_FILEACCESS.Fields("arguments").Value) = False Then
                                explanation = Trim(RS_FILEACCESS.Fields("arguments").Value)
                            End If

                            If Criteriavala <> "" And CriteriavalSa <> "" Then
                                Criteriavala = "\" & Criteriavala
                                CriteriavalSa = "\" & CriteriavalSa
                                ' -1 marks that no anchor has been found. Only a target row whose
                                ' column 14 equals the condition value and whose column 9 is "0"
                                ' can be the anchor, and only the first such row is taken.
                                flex_dummy_criteria_col = -1

                                For flexrow = newStartrow To newEndrow
                                    If excstr = Trim(msfg1.TextMatrix(flexrow, 14)) Then
                                        If Trim(msfg1.TextMatrix(flexrow, 9)) = "0" Then
                                            If ay_First_part >= 2020 Then
                                                ' From 2020 the anchor moves to the last row of the
                                                ' contiguous run sharing this column 14 value. If
                                                ' the run reaches the last grid row, the anchor
                                                ' is that last row.
                                                For flexrowendforw = flexrow To msfg1.Rows - 1
                                                    ' For example, if rows 10 to 12 share the value and
                                                    ' row 13 differs, the loop exits at 13 and the
                                                    ' anchor becomes 12.
                                                    If excstr <> Trim(msfg1.TextMatrix(flexrowendforw, 14)) Then
                                                        flexrow = flexrowendforw - 1
                                                        Exit For
                                                    End If
                                                Next
                                                ' When the loop runs to completion, flexrowendforw
                                                ' ends at Rows, one past the last index; this test
                                                ' uses that to detect that no differing row was
                                                ' found.
                                                If flexrowendforw > msfg1.Rows - 1 Then
                                                    flexrow = msfg1.Rows - 1
                                                End If
                                            End If
                                            flex_dummy_criteria_col = flexrow
                                            Exit For
                                        End If
                                    End If
                                Next
                                If flex_dummy_criteria_col <> -1 Then
                                    ' From here flexrow moves forward from the anchor by one row
                                    ' for each value written.
                                    flexrow = flex_dummy_criteria_col
                                    '/ condition is  put in flexrowstart only
                                    For kGreyIndex = srcrowstart To srcrowend
                                        ' Only the first source row whose column 14 equals the key
                                        ' starts the run; the Exit For after the inner loop ends
                                        ' the search once that run is done.
                                        If SerchCritvalii = Trim(MsfgSource.TextMatrix(kGreyIndex, 14)) Then
                                            ' source_col is used here as a source row index. The
                                            ' test on the following row comes before the current
                                            ' row is handled, so the loop ends as soon as the next
                                            ' row no longer carries the key; srcrowend itself
                                            ' skips that test.
                                            For source_col = kGreyIndex To srcrowend
                                                If source_col < srcrowend Then
                                                    If SerchCritvalii <> Trim(MsfgSource.TextMatrix(source_col + 1, 14)) Then
                                                        Exit For
                                                    End If
                                                End If
                                                If ay_First_part >= 2016 Then
                                                    AddCond = IsConditionColumnAcceptable(MsfgSource, RS_FILEACCESS, source_col, 0)
                                                Else
                                                    AddCond = True
                                                End If
                                                If AddCond = True Then
                                                    ' rowsel points at the current target row before
                                                    ' each write and is restored from Rowsel_Restore at
                                                    ' the end.
                                                    rowsel = flexrow
                                                    AddCond = False
                                                    ' From 2017 the _new helper does the write and its
                                                    ' return value decides whether the target row
                                                    ' advances; earlier years add a row with
                                                    ' addrow_form1_yrch and always advance.
                                                    If ay_First_part >= 2017 Then ' 2017
                                                        'insert row in subtables, also to mainsubwindow grid - ok
                                                        inchildwindow = False
                                                        Dim AccountedOnColm As String
                                                        Dim CriteriavalYearchangefrom As String
                                                        Dim vrstr41, vrstr42 As String
                                                        AccountedOnColm = mainrowsstr
                                                        vrstr41 = IterValue
                                                        CriteriavalYearchangefrom = Trim(RS_FILEACCESS.Fields(Keycolumn_pos).Value)
                                                        vrstr42 = Trim(RS_FILEACCESS.Fields(Cond_val_col_pos).Value)
                                                        AddCond = form1_putvaluestocolumns_yrch_new(msfg1, flexrow, CriteriavalSa, Criteriavala, source_col, MsfgSource, explanation, False, False, AccountedOnColm, vrstr41, CriteriavalYearchangefrom, vrstr42, True)
                                                        inchildwindow = SaveInchildwindow
                                                    Else
                                                        addrow_form1_yrch(msfg1)
                                                        form1_putvaluestocolumns_yrch(msfg1, flexrow, CriteriavalSa, Criteriavala, source_col, MsfgSource, False, False, mainrowsstr, IterValue, Trim(RS_FILEACCESS.Fields(Keycolumn_pos).Value), Trim(RS_FILEACCESS.Fields(Cond_val_col_pos).Value))
                                                        AddCond = True
                                                    End If
                                                    ' Each advance also widens newEndrow by one, so the
                                                    ' range grows with every row written; for example,
                                                    ' 5..20 becomes 5..21.
                                                    If AddCond = True Then
                                                        flexrow = flexrow + 1
                                                        newEndrow = newEndrow + 1
                                                    End If
                                                End If
                                            Next
                                            Exit For
                                        End If
                                    Next
                                End If
                            End If
                        End If
                    End If

                Else
                    ' E case
                    Dim Copyarc As Boolean
                    Dim searchsubtablename As String
                    Dim subtable_row As Integer
                    Dim mnrowstart, mnrowendnew As Integer

                    ' Copyarc records whether the subtable child window exists yet. The window is
                    ' created on the first source match and reused for the rest of this subtable's
                    ' records.
                    Copyarc = False
                    ' searchsubtablename holds the marker of the record that entered this branch;
                    ' the inner loop keeps taking records only while their marker matches it
                    ' exactly.
                    searchsubtablename = IterValue
                    subtable_row = 0
                    ' The inner loop starts by re-reading the record that entered this branch, and
                    ' it moves forward itself with MoveNext.
                    While RS_FILEACCESS.EOF = False
                        IterValue = ""
                        mainrowsstr = ""
                        If Not IsDBNull(RS_FILEACCESS.Fields(Cond_col_pos).Value) Then
                            IterValue = Trim(RS_FILEACCESS.Fields(Cond_col_pos).Value)
                        End If
                        If Not IsDBNull(RS_FILEACCESS.Fields(Flex_col_pos).Value) Then
                            mainrowsstr = Trim(RS_FILEACCESS.Fields(Flex_col_pos).Value)
                        End If
                        If InStr(1, IterValue, "#") > 0 And searchsubtablename = IterValue Then

                            Dim excstr, SerchCritvalii As String
                            Dim kGreyIndex As Integer

                            SerchCritvalii = ""
                            excstr = ""
                            If Not IsDBNull(RS_FILEACCESS.Fields(Keycolumn_pos).Value) Then
                                SerchCritvalii = Trim(RS_FILEACCESS.Fields(Keycolumn_pos).Value)
                            End If
                            If Not IsDBNull(RS_FILEACCESS.Fields(Cond_val_col_pos).Value) Then
                                excstr = Trim(RS_FILEACCESS.Fields(Cond_val_col_pos).Value)
                            End If

                            If SerchCritvalii <> "" And excstr <> "" Then

                                If InStr(1, SerchCritvalii, "*") = 0 Then
                                    '/ fix2flex
                                    For kGreyIndex = srcrowstart To srcrowend
                                        If SerchCritvalii = Trim(MsfgSource.TextMatrix(kGreyIndex, 8)) Then
                                            If ay_First_part >= 2016 Then
                                                AddCond = IsConditionColumnAcceptable(MsfgSource, RS_FILEACCESS, kGreyIndex, 0)
                                            Else
                                                AddCond = True
                                            End If
                                            If AddCond = True Then

                                                If Copyarc = False Then
                                                    'subtable
                                                    subtablestr = Mid(searchsubtablename, InStr(1, searchsubtablename, "#") + 1)

                                                    ' subtable_row and Flex_dummy_row are handed to
                                                    ' CreateChildwindowIfnot_Frm1YRCHnew and read after
                                                    ' the inner loop for the merge. If creation fails,
                                                    ' the failure is logged and the Exit For abandons
                                                    ' this record's source search.
                                                    Copyarc = CreateChildwindowIfnot_Frm1YRCHnew(msfg1, subtablestr, subtable_row, Flex_dummy_row, newStartrow, newEndrow)
                                                    If Copyarc = False Then
                                                        Call msglog(subtablestr & " subtable is given for yearchnage, but subtable row doesnot exist.", False, True)
                                                        Exit For
                                                    End If
                                                End If

                                                ' Subtable values go into MDIItax.MSFGforms. All of
                                                ' its rows are searched rather than
                                                ' newStartrow..newEndrow, and the two True flags are
                                                ' passed to the put-values helper.
                                                For flexrow = 0 To MDIItax.MSFGforms.Rows - 1
                                                    If excstr = Trim(MDIItax.MSFGforms.TextMatrix(flexrow, 8)) Then
                                                        Criteriavala = ""
                                                        CriteriavalSa = ""
                                                        If IsDBNull(RS_FILEACCESS.Fields(Source_column_pos).Value) = False Then
                                                            Criteriavala = Trim(RS_FILEACCESS.Fields(Source_column_pos).Value)
                                                        End If
                                                        If IsDBNull(RS_FILEACCESS.Fields(Iter_col_pos).Value) = False Then
                                                            CriteriavalSa = Trim(RS_FILEACCESS.Fields(Iter_col_pos).Value)
                                                        End If
                                                        If Criteriavala <> "" And CriteriavalSa <> "" Then

                                                            Criteriavala = "\" & Criteriavala
                                                            CriteriavalSa = "\" & CriteriavalSa

                                                            Call form1_putvaluestocolumns_yrch(MDIItax.MSFGforms, flexrow, CriteriavalSa, Criteriavala, kGreyIndex, MsfgSource, True, True, mainrowsstr, IterValue, Trim(RS_FILEACCESS.Fields(Keycolumn_pos).Value), Trim(RS_FILEACCESS.Fields(Cond_val_col_pos).Value))
                                                            Exit For
                                                        End If
                                                    End If
                                                Next
                                            End If
                                            Exit For
                                        End If
                                    Next

                                Else  ' marching start

                                    '/ source 1 to many
                                    Criteriavala = ""
                                    CriteriavalSa = ""
                                    Dim explanation As String
                                    Dim criteriavalSa_add As String
                                    explanation = ""
                                    If IsDBNull(RS_FILEACCESS.Fields(Source_column_pos).Value) = False Then
                                        Criteriavala = Trim(RS_FILEACCESS.Fields(Source_column_pos).Value)
                                    End If
                                    If IsDBNull(RS_FILEACCESS.Fields(Iter_col_pos).Value) = False Then
                                        CriteriavalSa = Trim(RS_FILEACCESS.Fields(Iter_col_pos).Value)
                                    End If
                                    If IsDBNull(RS_FILEACCESS.Fields("arguments").Value) = False Then
                                        explanation = Trim(RS_FILEACCESS.Fields("arguments").Value)
                                    End If
                                    ' Exp_col_pos is read only in this branch; it holds an
                                    ' optional exclusion written as column/<>value.
                                    criteriavalSa_add = ""
                                    If IsDBNull(RS_FILEACCESS.Fields(Exp_col_pos).Value) = False Then
                                        criteriavalSa_add = Trim(RS_FILEACCESS.Fields(Exp_col_pos).Value)
                                    End If
                                    If Criteriavala <> "" And CriteriavalSa <> "" Then
                                        Criteriavala = "\" & Criteriavala
                                        CriteriavalSa = "\" & CriteriavalSa
                                        flex_dummy_criteria_col = -1
                                        ' flexrow also starts at -1 and gets a real row only once
                                        ' the anchor is found in MDIItax.MSFGforms.
                                        flexrow = flex_dummy_criteria_col

                                        For kGreyIndex = srcrowstart To srcrowend
                                            If SerchCritvalii = Trim(MsfgSource.TextMatrix(kGreyIndex, 14)) Then
                                                If Copyarc = False Then
                                                    'subtable
                                                    subtablestr = Mid(searchsubtablename, InStr(1, searchsubtablename, "#") + 1)

                                                    Copyarc = CreateChildwindowIfnot_Frm1YRCHnew(msfg1, subtablestr, subtable_row, Flex_dummy_row, newStartrow, newEndrow)
                                                    If Copyarc = False Then
                                                        Call msglog(subtablestr & " subtable is given for yearchnage, but subtable row doesnot exist.", False, True)
                                                        Exit For
                                                    End If
                                                End If
                                                ' The anchor is searched once per record, after the
                                                ' child window exists. It is picked the same way as
                                                ' in the main-grid branch, but on MDIItax.MSFGforms.
                                                If flex_dummy_criteria_col = -1 Then
                                                    For flexrow = 0 To MDIItax.MSFGforms.Rows - 1
                                                        If excstr = Trim(MDIItax.MSFGforms.TextMatrix(flexrow, 14)) Then
                                                            If Trim(MDIItax.MSFGforms.TextMatrix(flexrow, 9)) = "0" Then
                                                                If ay_First_part >= 2020 Then
                                                                    For flexrowendforw = flexrow To MDIItax.MSFGforms.Rows - 1
                                                                        If excstr <> Trim(MDIItax.MSFGforms.TextMatrix(flexrowendforw, 14)) Then
                                                                            flexrow = flexrowendforw - 1
                                                                            Exit For
                                                                        End If
                                                                    Next
                                                                    If flexrowendforw > MDIItax.MSFGforms.Rows - 1 Then
                                                                        flexrow = MDIItax.MSFGforms.Rows - 1
                                                                    End If
                                                                End If
                                                                flex_dummy_criteria_col = flexrow
                                                                Exit For
                                                            End If
                                                        End If
                                                    Next
                                                End If

                                                If flex_dummy_criteria_col <> -1 Then
                                                    For source_col = kGreyIndex To srcrowend

                                                        If source_col < srcrowend Then
                                                            Arumrowend = ""
                                                            If Not IsDBNull(RS_FILEACCESS.Fields("arguments").Value) Then
                                                                Arumrowend = Trim(RS_FILEACCESS.Fields("arguments").Value)
                                                                ' getArgColVal takes the FIX2FLEX setting from the
                                                                ' arguments text. When it is "Y" the current row is
                                                                ' tested, so every row of the run reaches the checks
                                                                ' below; otherwise the following row is tested, as
                                                                ' in the main-grid branch.
                                                                Arumrowend = getArgColVal("FIX2FLEX", Arumrowend)
                                                            End If

                                                            If Arumrowend = "Y" Then
                                                                If SerchCritvalii <> Trim(MsfgSource.TextMatrix(source_col, 14)) Then
                                                                    Exit For
                                                                End If
                                                            Else
                                                                If SerchCritvalii <> Trim(MsfgSource.TextMatrix(source_col + 1, 14)) Then
                                                                    Exit For
                                                                End If
                                                            End If
                                                        End If

                                                        If criteriavalSa_add <> "" Then
                                                            ' For example, "5/<>CLOSED" takes column 5 (the text
                                                            ' before the first "/") and accepts the row only if
                                                            ' that cell, trimmed, is not "CLOSED", ignoring
                                                            ' case. A value without "/<>" accepts every row.
                                                            If InStr(1, criteriavalSa_add, "/<>") > 0 Then
                                                                AddCond = False
                                                                If UCase(Trim(MsfgSource.TextMatrix(source_col, CInt(Mid(criteriavalSa_add, 1, InStr(1, criteriavalSa_add, "/") - 1))))) <> UCase(Trim(Mid(criteriavalSa_add, InStr(1, criteriavalSa_add, "<>") + 2))) Then
                                                                    AddCond = True
                                                                End If
                                                            Else
                                                                AddCond = True
                                                            End If
                                                        Else
                                                            AddCond = True
                                                        End If

                                                        If AddCond = True Then

                                                            ' The 2016 condition check runs only on rows that
                                                            ' passed the exclusion test above.
                                                            If ay_First_part >= 2016 Then
                                                                AddCond = IsConditionColumnAcceptable(MsfgSource, RS_FILEACCESS, source_col, 0)
                                                            End If
                                                            If AddCond = True Then
                                                                rowsel = flexrow
                                                                AddCond = False
                                                                If ay_First_part >= 2017 Then ' 2017
                                                                    'insert row in subtables, also to mainsubwindow grid - ok
                                                                    inchildwindow = True
                                                                    Dim AccountedOnColm As String
                                                                    Dim CriteriavalYearchangefrom As String
                                                                    Dim vrstr41, vrstr42 As String
                                                                    AccountedOnColm = mainrowsstr
                                                                    vrstr41 = IterValue
                                                                    CriteriavalYearchangefrom = Trim(RS_FILEACCESS.Fields(Keycolumn_pos).Value)
                                                                    vrstr42 = Trim(RS_FILEACCESS.Fields(Cond_val_col_pos).Value)
                                                                    AddCond = form1_putvaluestocolumns_yrch_new(MDIItax.MSFGforms, flexrow, CriteriavalSa, Criteriavala, source_col, MsfgSource, explanation, True, True, AccountedOnColm, vrstr41, CriteriavalYearchangefrom, vrstr42, True)
                                                                    inchildwindow = SaveInchildwindow
                                                                Else
                                                                    addrow_form1_yrch(MDIItax.MSFGforms)
                                                                    form1_putvaluestocolumns_yrch(MDIItax.MSFGforms, flexrow, CriteriavalSa, Criteriavala, source_col, MsfgSource, True, True, mainrowsstr, IterValue, Trim(RS_FILEACCESS.Fields(Keycolumn_pos).Value), Trim(RS_FILEACCESS.Fields(Cond_val_col_pos).Value))
                                                                    AddCond = True
                                                                End If
                                                                If AddCond = True Then
                                                                    ' Only flexrow advances here. newEndrow stays
                                                                    ' unchanged because the rows go into
                                                                    ' MDIItax.MSFGforms; msfg1's range is widened after
                                                                    ' the merge instead.
                                                                    flexrow = flexrow + 1
                                                                End If
                                                            End If
                                                        End If
                                                    Next
                                                End If
                                                Exit For
                                            End If
                                        Next
                                    End If

                                End If
                            End If
                            ' The cursor moves on only after this record is handled. A record with
                            ' a different marker ends the inner loop and leaves the cursor on it.
                            RS_FILEACCESS.MoveNext()
                        Else
                            Exit While
                        End If
                    End While
                    ' The merge runs only if the child window was created for this subtable.
                    If Copyarc = True Then
                        ' Under Option Strict Off, a nonzero subtable_row counts as True. Zero
                        ' means there is no subtable row, so the case is logged instead of merged.
                        If subtable_row Then
                            ' Column 17 of the subtable row gets the subtable name joined to
                            ' Flex_dummy_row with "+", which is the same key handed to
                            ' dummyGridToMainGrid_frm1YRCH.
                            msfg1.TextMatrix(subtable_row, 17) = (subtablestr & "+" & CStr(Flex_dummy_row))
                            ' Column 11 holds a comma-separated list. Val of the part after the
                            ' last comma is passed on as flexcol; for example, "2,7,15" gives 15.
                            flexcol = Val(Mid(msfg1.TextMatrix(subtable_row, 11), InStrRev(msfg1.TextMatrix(subtable_row, 11), ",") + 1))
                            Call subwindowtomain_frm1(msfg1, MDIItax.MSFGforms, subtable_row, flexcol, False, 0)
                            ' flexcol is reused to hold msfg1's row count before the merge, so the
                            ' difference afterwards can extend newEndrow; for example, 40 rows
                            ' before and 43 after adds 3.
                            flexcol = msfg1.Rows
                            Call dummyGridToMainGrid_frm1YRCH(msfg1, MDIItax.MSFGforms, (subtablestr & "+" & CStr(Flex_dummy_row)))
                            newEndrow = newEndrow + (msfg1.Rows - flexcol)
                        Else
                            Call SpecialErrorMsgLog("Mainrow set to zero for file yearchange.", "form1_getinputsfromfile_yrch", "NewSubtableName=" & subtablestr, Nothing, True, False, False, False, -1)
                        End If
                    End If
                    ' The inner loop left the cursor on the first record it did not take, so
                    ' stepping back one lets the outer MoveNext land on that record again. At EOF
                    ' the outer loop stops here, because ADO raises an error on MoveNext at EOF.
                    If RS_FILEACCESS.EOF = False Then
                        RS_FILEACCESS.MovePrevious()
                    Else
                        Exit While
                    End If
                End If
                ' Both branches share this single MoveNext at the end of each outer pass.
                RS_FILEACCESS.MoveNext()
            End While

        End If

        ' On the normal path the source is consumed: an array-style grid is cleared with
        ' ClearITRGrid, and a form grid has rows removed.
        If FRM1GridIsArray Then
            ClearITRGrid(MsfgSource)
        Else
            ' Rows are removed from srcrowend + 1 down to srcrowstart - 1, highest index first, so
            ' each removal leaves the indices still to be removed unchanged.
            For source_col = srcrowend + 1 To srcrowstart - 1 Step -1
                MsfgSource.RemoveItem(source_col)
            Next
        End If

        rowsel = Rowsel_Restore
        colsel = Colsel_Restore
        ' close_recordsetcommon closes the recordset on both the normal and the error path.
        Call close_recordsetcommon(RS_FILEACCESS, 0, 0, True)
        Exit Sub
ErrHandler:
        rowsel = Rowsel_Restore
        colsel = Colsel_Restore
        inchildwindow = SaveInchildwindow
        ' The error text is logged with the routine name appended, and the error is not passed on
        ' to the caller.
        Call msglog(Err.Description & Space(10) & "form1_getinputsfromfile_yrch", False, True)
        Call close_recordsetcommon(RS_FILEACCESS, 0, 0, True)
    End Sub
End Module
