' After an upload, UpdateRefNoBasedonGranularity stamps the returned reference number on every
' grid row that shares a granularity key, clears those rows' modified flag and locks their input
' columns; it can instead count B2B rows for deletion. UpdateModifiedCol spreads a 'YES' modified
' flag across every row of such a group and reports groups that mix 'Pending' with other actions.
' Both methods find a group by scanning rows of the same table (column 14) and testing row pairs
' with CheckMatchedRowFound. The first works on the form's msfg1 grid and adds to the shared
' gst_b2b_eret counters; the second takes its grid as a parameter. Errors in either method are
' logged through msglog with the method name and are not raised.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports ADODB
Partial Friend Class frmfbt
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' When GetB2BCount is True no text is written; the group is only counted, and SrcRow is moved
    ''' forward to the last matched row. When flgB2BDel is True the granularity scan is skipped, and
    ''' only SrcRow is stamped, and only if its action is the delete marker.
    ''' </summary>
    Public Sub UpdateRefNoBasedonGranularity(ByVal GrnlrFound As Boolean, ByRef GrnArr() As String, ByRef SrcRow As Integer, ByVal UpldCol As Integer, ByVal ModfCol As Integer, ByVal refno As String, ByVal subwindowname As String, ByVal Cat_startrow As Integer, ByRef UploadLockCols() As String, ByRef ColTypeArr() As String, ByVal GrnArr_Ubound As Integer, ByVal UploadLockCols_Ubound As Integer, Optional ByVal avoidlock As Boolean = False, Optional ByVal GetB2BCount As Boolean = False, Optional ByVal CheckSumCol As Integer = -1, Optional ByVal flgB2BDel As Boolean = False)
        On Error GoTo Err_
        Dim iaction As Integer
        Dim del = 0
        Dim deletecol As Integer = -1
        Dim delstr As String = ""
        Dim btob_errcount As Integer = 0
        If Not (GetB2BCount = False AndAlso flgB2BDel = False) Then
            iaction = GetGSTColnum(msfg1, VB.Trim(msfg1.TextMatrix(SrcRow, 14)), "Action", Cat_startrow)
            deletecol = GetGSTColnum(msfg1, VB.Trim(msfg1.TextMatrix(SrcRow, 14)), "Delete", Cat_startrow)
            If deletecol <> -1 Then
                iaction = deletecol
            End If
            ' A dedicated Delete column marks deletion with "YES"; otherwise the Action column
            ' must read "DELETE".
            delstr = IIf(deletecol <> -1, "YES", "DELETE")
            ' Reached here only when GetB2BCount is True. The source row counts as an error unless
            ' it is marked for deletion.
            If flgB2BDel = False Then
                If UCase(VB.Trim(msfg1.TextMatrix(SrcRow, iaction))) <> delstr Then
                    btob_errcount = btob_errcount + 1
                End If
                ' The condition reduces to: modified is YES, or both the upload and checksum cells
                ' are empty. Such a group counts toward deleted records.
                If Not (UCase(VB.Trim(msfg1.TextMatrix(SrcRow, ModfCol))) <> "YES" AndAlso (VB.Trim(msfg1.TextMatrix(SrcRow, UpldCol)) <> "" OrElse VB.Trim(msfg1.TextMatrix(SrcRow, CheckSumCol)) <> "")) Then
                    del = 1
                End If
            End If
        End If
        If GrnlrFound = True AndAlso flgB2BDel = False Then
            For cnt As Integer = Cat_startrow To msfg1.Rows - 1
                ' Rows of one subwindow are contiguous from Cat_startrow, so the scan ends at the
                ' first row of another subwindow.
                If UCase(VB.Trim(msfg1.TextMatrix(cnt, 0))) <> UCase(VB.Trim(subwindowname)) Then Exit For
                ' Rows carrying the empty marker in column 20 are not part of any group.
                If VB.Trim(msfg1.TextMatrix(cnt, 14)) = VB.Trim(msfg1.TextMatrix(SrcRow, 14)) And InStr(1, msfg1.TextMatrix(cnt, 20), "±A±EMPTY±A±", CompareMethod.Text) = 0 Then
                    If CheckMatchedRowFound(GrnArr, SrcRow, cnt, msfg1, ColTypeArr, GrnArr_Ubound) = True Then
                        If GetB2BCount = True Then
                            If cnt <> SrcRow AndAlso UCase(VB.Trim(msfg1.TextMatrix(cnt, iaction))) <> delstr Then
                                btob_errcount = btob_errcount + 1
                            End If
                            ' SrcRow is ByRef, so the caller can resume after the furthest row of
                            ' this group.
                            If cnt > SrcRow Then SrcRow = cnt
                            If del = 0 Then
                                If Not (UCase(VB.Trim(msfg1.TextMatrix(cnt, ModfCol))) <> "YES" AndAlso (VB.Trim(msfg1.TextMatrix(cnt, UpldCol)) <> "" OrElse VB.Trim(msfg1.TextMatrix(cnt, CheckSumCol)) <> "")) Then
                                    del = 1
                                End If
                            End If
                        Else
                            ' Duplicate check on "//"-separated reference numbers, ignoring case.
                            ' For example, an upload cell of "//R1" with refno "R1" gives
                            ' "//R1//", which contains "//R1//", so nothing is appended. An empty
                            ' cell gives "//", so "//R1" is written.
                            If InStr(1, VB.Trim(msfg1.TextMatrix(cnt, UpldCol)) & "//", "//" & refno & "//", CompareMethod.Text) = 0 Then
                                ' Rows flagged ERR in column 6 never receive a reference number.
                                If UCase(VB.Trim(msfg1.TextMatrix(cnt, 6))) <> "ERR" Then
                                    msfg1.TextMatrix(cnt, UpldCol) = msfg1.TextMatrix(cnt, UpldCol) & "//" & refno
                                    If avoidlock = False Then
                                        msfg1.TextMatrix(cnt, ModfCol) = ""
                                    End If
                                    ' Rows imported from JSON keep their columns editable.
                                    If InStr(1, msfg1.TextMatrix(cnt, 35), "$%JSONIMPORT$%", CompareMethod.Text) = 0 Then
                                        If avoidlock = False And UploadLockCols_Ubound <> -1 Then
                                            ' Locking happens only when the last entry of the lock
                                            ' list is non-blank.
                                            If Trim(UploadLockCols(UploadLockCols_Ubound)) <> "" Then
                                                For iCol As Integer = LBound(UploadLockCols) To UploadLockCols_Ubound
                                                    LockInputColumns(msfg1, UploadLockCols(iCol), cnt)
                                                Next
                                            End If
                                        End If
                                    End If
                                    Call setflags_forfile_edit(False)
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        End If
        ' If del is 1 and no non-deleted row was found in the group, one deleted record is added;
        ' otherwise the error count is added to the total.
        If del = 1 Then
            gst_b2b_eret_rec_count_sw_upld = gst_b2b_eret_rec_count_sw_upld + btob_errcount
            If btob_errcount = 0 Then
                gst_b2b_eret_delrec_count_sw_upld = gst_b2b_eret_delrec_count_sw_upld + 1
            End If
        End If
        If GetB2BCount = False Then
            ' The source row is stamped separately because the group scan may not run, for example
            ' when no granularity is found or in delete mode. When the scan did run, the duplicate
            ' check prevents a second append.
            If InStr(1, VB.Trim(msfg1.TextMatrix(SrcRow, UpldCol)) & "//", "//" & refno & "//", CompareMethod.Text) = 0 Then
                If UCase(VB.Trim(msfg1.TextMatrix(SrcRow, 6))) <> "ERR" Then
                    ' In delete mode, rows not marked for deletion are left untouched.
                    If (flgB2BDel = True AndAlso UCase(VB.Trim(msfg1.TextMatrix(SrcRow, iaction))) <> delstr) Then
                    Else
                        msfg1.TextMatrix(SrcRow, UpldCol) = msfg1.TextMatrix(SrcRow, UpldCol) & "//" & refno
                        If avoidlock = False Then
                            msfg1.TextMatrix(SrcRow, ModfCol) = ""
                        End If
                        If InStr(1, msfg1.TextMatrix(SrcRow, 35), "$%JSONIMPORT$%", CompareMethod.Text) = 0 Then
                            If avoidlock = False And UploadLockCols_Ubound <> -1 Then
                                If Trim(UploadLockCols(UploadLockCols_Ubound)) <> "" Then
                                    For iCol As Integer = LBound(UploadLockCols) To UploadLockCols_Ubound
                                        LockInputColumns(msfg1, UploadLockCols(iCol), SrcRow)
                                    Next
                                End If
                            End If
                        End If
                        Call setflags_forfile_edit(False)
                    End If
                End If
            End If
        End If
        Exit Sub
Err_:   msglog(Err.Description & Space(10) & "UpdateRefNoBasedonGranularity", False, True)
    End Sub
    ''' <summary>
    ''' Called before upload so that editing any one row of a granularity group marks the whole
    ''' group as modified. Nothing happens when the table has no modified column.
    ''' </summary>
    Sub UpdateModifiedCol(ByVal msfg As AxwingridCAERPV1.Axwingrid, ByVal StartRow_cat As Integer, ByVal EndRow_cat As Integer, ByVal StartRow_Subtbl As Integer, ByVal ModifiedCol As Integer, ByRef grnlrArr() As String, ByRef PkArr() As String, ByRef msfg_err As AxwingridCAERPV1.Axwingrid, ByRef ColTypeArr() As String, ByRef PKColtypeArr() As String, ByVal PkArr_Ubound As Integer, ByVal grnlrArr_Ubound As Integer, Optional ByVal IsSortIncludingGranularity As Boolean = False, Optional ByVal ExportPRGridOnly As Boolean = False, Optional ByRef PRCompareError As Boolean = False, Optional ByVal grnlr_formula As String = "", Optional ByVal sortcolstr As String = "", Optional ByVal PKStr As String = "")
        On Error GoTo Err_
        Dim iaction As Integer, i As Integer, j As Integer
        Dim grnlr_str As String
        Dim isOthActionRowFound As Boolean, isPendngActionRowFound As Boolean
        Dim isModifyFound As Boolean
        Dim deletecol As Integer = -1
        If ModifiedCol = -1 Then Exit Sub
        ' Both columns are located from the first row of the category. The Delete column takes
        ' precedence over Action when present.
        iaction = GetGSTColnum(msfg, msfg.TextMatrix(StartRow_cat, 14), "Action", StartRow_cat)
        deletecol = GetGSTColnum(msfg, msfg.TextMatrix(StartRow_cat, 14), "Delete", StartRow_cat)
        If deletecol <> -1 Then
            iaction = deletecol
        End If
        For i = StartRow_cat To EndRow_cat
            isPendngActionRowFound = False : isOthActionRowFound = False
            ' Only rows the user marked as modified start a group pass; rows set to YES inside the
            ' loop also trigger passes when the loop reaches them.
            If UCase(VB.Trim(msfg.TextMatrix(i, ModifiedCol))) = "YES" Then
                ' Without an action column, the Pending-versus-other check can never fire.
                If iaction = -1 Then GoTo SkipOthAction
                If UCase(VB.Trim(msfg.TextMatrix(i, iaction))) = "PENDING" Then
                    isPendngActionRowFound = True
                Else
                    isOthActionRowFound = True
                End If
SkipOthAction:
                isModifyFound = False
                If grnlr_formula <> "" Then    'Added to select the correct ColType from ColType Arr according to the instance number, when the table has granularity and also modified rows
                    grnlr_str = "" : grnlr_str = set_granularity(grnlr_formula, grnlrArr, msfg, i, grnlrArr_Ubound)
                    ' IsSortIncludingGranularity is ByVal, so once this sets it to True it stays
                    ' True for the remaining rows of this call.
                    If InStr(1, sortcolstr, grnlr_str, CompareMethod.Binary) > 0 Then
                        IsSortIncludingGranularity = True
                    End If
                    getgrnlrcoltypes(ColTypeArr, grnlrArr, PKColtypeArr, PkArr, msfg, i, grnlr_str, PKStr, EndRow_cat, grnlrArr_Ubound, PkArr_Ubound)
                End If
                ' Backward pass. Finding an earlier group member already marked YES means the
                ' group was handled from that row, so the forward pass and the error check are
                ' skipped.
                If i > StartRow_cat Then
                    For j = i - 1 To StartRow_cat Step -1
                        If CheckMatchedRowFound(grnlrArr, i, j, msfg, ColTypeArr, grnlrArr_Ubound) = True Then
                            If UCase(VB.Trim(msfg.TextMatrix(j, ModifiedCol))) = "YES" Then
                                isModifyFound = True : Exit For
                            Else
                                msfg.TextMatrix(j, ModifiedCol) = "YES"
                                If iaction <> -1 Then
                                    If UCase(VB.Trim(msfg.TextMatrix(j, iaction))) = "PENDING" Then
                                        If isPendngActionRowFound = False Then
                                            isPendngActionRowFound = True
                                        End If
                                    Else
                                        If isOthActionRowFound = False Then
                                            isOthActionRowFound = True
                                        End If
                                    End If
                                End If

                            End If
                        Else
                            ' With the grid sorted by granularity, group members are adjacent, so
                            ' the first non-matching row ends the search.
                            If IsSortIncludingGranularity = True Then
                                Exit For
                            End If
                        End If
                    Next
                End If
                ' Forward pass. For example, with rows 5 to 7 in one group and a sorted grid,
                ' starting at i = 5 marks rows 6 and 7, sets i to 7, and the outer loop resumes at
                ' row 8.
                If isModifyFound = False Then
                    If i < EndRow_cat Then
                        For j = i + 1 To EndRow_cat
                            If CheckMatchedRowFound(grnlrArr, i, j, msfg, ColTypeArr, grnlrArr_Ubound) = True Then
                                If UCase(VB.Trim(msfg.TextMatrix(j, ModifiedCol))) <> "YES" Then
                                    msfg.TextMatrix(j, ModifiedCol) = "YES"
                                End If
                                If IsSortIncludingGranularity = True Then
                                    i = j
                                End If
                                If iaction <> -1 Then
                                    If UCase(VB.Trim(msfg.TextMatrix(j, iaction))) = "PENDING" Then
                                        If isPendngActionRowFound = False Then
                                            isPendngActionRowFound = True
                                        End If
                                    Else
                                        If isOthActionRowFound = False Then
                                            isOthActionRowFound = True
                                        End If
                                    End If
                                End If
                            Else
                                If IsSortIncludingGranularity = True Then
                                    Exit For
                                End If
                            End If
                        Next
                    End If
                    ' One error row is logged per group. In export-only mode the ByRef
                    ' PRCompareError flag is set instead.
                    If isPendngActionRowFound = True And isOthActionRowFound = True Then
                        If ExportPRGridOnly = True Then
                            PRCompareError = True
                        Else
                            AddRowsToErrGrid(i, PkArr, "", "As action 'Pending' is selected for one of the tax rate in this invoice, other actions cannot be selected for the same invoice.", msfg_err, StartRow_cat, PkArr_Ubound)
                        End If
                    End If
                End If
            End If
        Next
        Exit Sub
' Any runtime error abandons the remaining rows; only the message is logged.
Err_:   msglog(Err.Description & Space(10) & "UpdateModifiedCol", False, True)
    End Sub
End Class
