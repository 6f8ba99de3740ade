' Merges or removes duplicate rows in this form's flex grids, and counts feature entries in an
' Access database. removeDuplicateMaster and deleteDuplicateTBGrpcmp follow one pattern: add a
' temporary column holding each row's index, sort so duplicates sit next to each other, and delete
' while walking upward. They then sort numerically on the index column to restore row order and
' drop that column. Walking from the bottom up means a RemoveItem only shifts rows already
' visited. Each routine catches errors and logs them through msglog with its own name.
Imports ADODB

Partial Friend Class frmTB
    Inherits Form

    ''' <summary>
    ''' Folds each row between PandL_start and PandL_end into the nearest earlier row with the same
    ''' account, case and edge spaces ignored, by adding its credit and debit into that row. Because
    ''' the walk is bottom-up, chains collapse into the topmost occurrence. PandL_end is ByRef, so
    ''' the caller gets the new last row.
    ''' </summary>
    Private Sub removeDuplicatePL(ByRef PandL_end As Integer, ByVal PandL_start As Integer)
        On Error GoTo ErrLn
        Dim col_Credit As Integer
        Dim col_debit As Integer
        Dim col_account As Integer
        Dim i As Integer
        Dim j As Integer
        ' Column positions are looked up by tag text on the header row PandL_start; the first pass
        ' uses the explanation account and amount columns.
        col_Credit = getcolnum("<DSPVCHEXPLCRAMTEXCELEXPORT>", msfgmainsdf, PandL_start, "True", False)
        col_debit = getcolnum("<DSPVCHEXPLDRAMTEXCELEXPORT>", msfgmainsdf, PandL_start, "True", False)

        ' Stops at PandL_start+2 because row PandL_start+1 has no data row above it to merge into.
        For j = PandL_end To PandL_start + 2 Step -1

            col_account = getcolnum("<DSPVCHEXPLACCOUNT>", msfgmainsdf, PandL_start, "True", False)
            If msfgmainsdf.TextMatrix(j, col_account) <> "" Then
                For i = j - 1 To PandL_start + 1 Step -1
                    If UCase(Trim(msfgmainsdf.TextMatrix(j, col_account))) = UCase(Trim(msfgmainsdf.TextMatrix(i, col_account))) Then
                        ' Example: row 5 "Rent" Cr 100 and row 9 "rent " Cr 50 leave row 5 at Cr
                        ' 150, remove row 9 and lower PandL_end by one.
                        msfgmainsdf.TextMatrix(i, col_Credit) = Val(msfgmainsdf.TextMatrix(i, col_Credit)) + Val(msfgmainsdf.TextMatrix(j, col_Credit))
                        msfgmainsdf.TextMatrix(i, col_debit) = Val(msfgmainsdf.TextMatrix(i, col_debit)) + Val(msfgmainsdf.TextMatrix(j, col_debit))
                        msfgmainsdf.RemoveItem(j)
                        PandL_end = PandL_end - 1
                        ' A row merges into only one earlier row, and the outer loop then
                        ' continues at the next row up.
                        Exit For
                    End If
                Next
            End If
        Next
        ' The second pass uses the ledger account and plain amount columns, and only for rows
        ' whose explanation account is empty.
        col_Credit = getcolnum("<DSPVCHCRAMT>", msfgmainsdf, PandL_start, "True", False)
        col_debit = getcolnum("<DSPVCHDRAMT>", msfgmainsdf, PandL_start, "True", False)
        For j = PandL_end To PandL_start + 2 Step -1

            col_account = getcolnum("<DSPVCHLEDACCOUNT>", msfgmainsdf, PandL_start, "True", False)
            If msfgmainsdf.TextMatrix(j, col_account) <> "" And msfgmainsdf.TextMatrix(j, getcolnum("<DSPVCHEXPLACCOUNT>", msfgmainsdf, PandL_start, "True", False)) = "" Then
                For i = j - 1 To PandL_start + 1 Step -1
                    If UCase(Trim(msfgmainsdf.TextMatrix(j, col_account))) = UCase(Trim(msfgmainsdf.TextMatrix(i, col_account))) Then
                        msfgmainsdf.TextMatrix(i, col_Credit) = Val(msfgmainsdf.TextMatrix(i, col_Credit)) + Val(msfgmainsdf.TextMatrix(j, col_Credit))
                        msfgmainsdf.TextMatrix(i, col_debit) = Val(msfgmainsdf.TextMatrix(i, col_debit)) + Val(msfgmainsdf.TextMatrix(j, col_debit))
                        msfgmainsdf.RemoveItem(j)
                        PandL_end = PandL_end - 1
                        Exit For
                    End If
                Next
            End If
        Next

        Exit Sub
ErrLn:
        msglog(Err.Description & Space(10) & "removeDuplicatePL", False, True)

    End Sub
    ''' <summary>
    ''' Strips rows keyed ".1" from the trial balance and reorders the rows from 8 down by the
    ''' numeric parts of their column-11 key. It removes adjacent duplicate rows, then restores
    ''' order, rounds and fixes the order of schedules 3 to 6. Rows 0 to 7 are only ever renumbered.
    ''' </summary>
    Private Sub deleteDuplicateTBGrpcmp(Optional ByVal stckIndex As String = "", Optional ByRef cnt As Integer = 0)
        On Error GoTo ErrLn
        Dim j As Integer, k As Integer, idxx As Integer
        Dim strTmpKy() As String
        Dim odd As Byte
        Dim sOpStckInd As String, sStkInd As String
        ' Loads a new element of the frmmain.MsfgInter control array as scratch space; it is
        ' unloaded both on success and in ErrLn.
        idxx = frmmain.MsfgInter.UBound + 1
        frmmain.MsfgInter.Load(idxx)
        frmmain.MsfgInter(idxx).Name = getArrayGridname(frmmain.MsfgInter(idxx).Name, idxx)
        frmmain.MsfgInter(idxx).Rows = 0
        frmmain.MsfgInter(idxx).Cols = 25

        For j = MSFgTrialBal.Rows - 1 To 8 Step -1
            If MSFgTrialBal.TextMatrix(j, 11) = ".1" Then
                MSFgTrialBal.RemoveItem(j)
            End If
        Next
        MSFgTrialBal.Cols = MSFgTrialBal.Cols + 1

        For j = 0 To MSFgTrialBal.Rows - 1
            ' The extra last column records each row's current position so rows can be located and
            ' reordered after moves and sorts.
            MSFgTrialBal.TextMatrix(j, MSFgTrialBal.Cols - 1) = j ''Added this code for setRow position
        Next
        For j = 8 To MSFgTrialBal.Rows - 1
            frmmain.MsfgInter(idxx).Rows = frmmain.MsfgInter(idxx).Rows + 1
            frmmain.MsfgInter(idxx).TextMatrix(frmmain.MsfgInter(idxx).Rows - 1, 0) = j
            ' Example: the key "3.12.4" becomes "3", "12" and "4" in columns 1 to 3 of the scratch
            ' row, with column 0 holding the trial-balance row number.
            strTmpKy = Split(Replace(MSFgTrialBal.TextMatrix(j, 11), ".", vbTab), vbTab)
            For k = 0 To UBound(strTmpKy)
                frmmain.MsfgInter(idxx).TextMatrix(frmmain.MsfgInter(idxx).Rows - 1, k + 1) = strTmpKy(k)
            Next
        Next
        frmmain.MsfgInter(idxx).Row = 0
        frmmain.MsfgInter(idxx).Col = 1
        frmmain.MsfgInter(idxx).RowSel = frmmain.MsfgInter(idxx).Rows - 1
        frmmain.MsfgInter(idxx).ColSel = frmmain.MsfgInter(idxx).Cols - 1
        ' A numeric sort over columns 1 to the last orders the scratch rows segment by segment, so
        ' "3.2" comes before "3.12".
        frmmain.MsfgInter(idxx).Sort = wingridCAERPV1.FlexSortConstants.flexSortNumericAscending
        For j = 0 To frmmain.MsfgInter(idxx).Rows - 1 ''Get the rowPosition
            For k = 8 To MSFgTrialBal.Rows - 1
                If Trim(frmmain.MsfgInter(idxx).TextMatrix(j, 0)) = Trim(MSFgTrialBal.TextMatrix(k, MSFgTrialBal.Cols - 1)) Then
                    ' The lookup uses the index value rather than the row number, because each
                    ' RowPosition move shifts other rows while the values travel with them.
                    MSFgTrialBal.RowPosition(k) = j + 8
                    Exit For
                End If
            Next
        Next


        frmmain.MsfgInter.Unload(idxx)

        ' Renumbering makes the index column record the new, key-ordered sequence.
        For j = 0 To MSFgTrialBal.Rows - 1
            MSFgTrialBal.TextMatrix(j, MSFgTrialBal.Cols - 1) = j ''Added this code for setRow position
        Next

        MSFgTrialBal.ColPosition(MSFgTrialBal.Cols - 1) = 7 ''Actual Position of Indexes
        MSFgTrialBal.ColPosition(19) = 7 ''Ledger Position is added with the index .2/.1 for DBCR reference
        MSFgTrialBal.Row = 8
        MSFgTrialBal.Col = 6
        MSFgTrialBal.RowSel = MSFgTrialBal.Rows - 1
        MSFgTrialBal.ColSel = 8
        MSFgTrialBal.Sort = wingridCAERPV1.FlexSortConstants.flexSortGenericAscending
        MSFgTrialBal.ColPosition(8) = MSFgTrialBal.Cols - 1
        MSFgTrialBal.ColPosition(7) = 18

        sOpStckInd = ""
        sStkInd = ""
        ' When stckIndex is non-blank, finds the keys of the opening-stock and stock-in-hand rows
        ' by matching column 19. Each key gets a trailing "." for prefix tests, and the search
        ' stops once both are found.
        If Trim(stckIndex) <> "" Then
            For j = 8 To MSFgTrialBal.Rows - 1
                If UCase(Trim(MSFgTrialBal.TextMatrix(j, 19))) = UCase(Trim(sOpStkresName)) Then ''Opening stock 
                    sOpStckInd = Trim(MSFgTrialBal.TextMatrix(j, 11)) & "."
                    If Not sStkInd = "" Then
                        Exit For
                    End If
                ElseIf UCase(Trim(MSFgTrialBal.TextMatrix(j, 19))) = UCase(Trim(sStkResName)) Then ''Stock-in-Hand From Schedule
                    sStkInd = Trim(MSFgTrialBal.TextMatrix(j, 11)) & "."
                    If Not sOpStckInd = "" Then
                        Exit For
                    End If
                End If
            Next
        End If


        For j = MSFgTrialBal.Rows - 1 To 9 Step -1

            odd = 1
            ' Rows j and j-1 count as duplicates when they match on column 6, column 18, and the
            ' comma-stripped numeric values of columns 8 and 9.
            If UCase(Trim(MSFgTrialBal.TextMatrix(j, 6))) = UCase(Trim(MSFgTrialBal.TextMatrix(j - 1, 6))) Then
                If Val(val_clear_coma(MSFgTrialBal.TextMatrix(j, 8))) = Val(val_clear_coma(MSFgTrialBal.TextMatrix(j - 1, 8))) Then
                    If Val(val_clear_coma(MSFgTrialBal.TextMatrix(j, 9))) = Val(val_clear_coma(MSFgTrialBal.TextMatrix(j - 1, 9))) Then
                        If UCase(Trim(MSFgTrialBal.TextMatrix(j, 18))) = UCase(Trim(MSFgTrialBal.TextMatrix(j - 1, 18))) Then
                            odd = 0
                        End If
                    End If
                End If
            End If
            If odd = 0 Then
                If Trim(stckIndex) <> "" Then
                    ' Appending "." makes the test whole-segment: with prefix "3.1.", key "3.1.5"
                    ' is kept but "3.10" is not.
                    If (Not sOpStckInd = "") And (InStr(1, MSFgTrialBal.TextMatrix(j, 11) & ".", sOpStckInd, CompareMethod.Text) = 1) Then
                        odd = 1
                    ElseIf (Not sStkInd = "") And (InStr(1, MSFgTrialBal.TextMatrix(j, 11) & ".", sStkInd, CompareMethod.Text) = 1) Then
                        odd = 1
                    End If
                End If
                If odd = 0 Then
                    ' If the upper row's key begins with "." it is the one removed. Otherwise row
                    ' j is removed, and first passed to filling_msfgroundoff when its column 18 is
                    ' "N".
                    If InStr(1, Trim(MSFgTrialBal.TextMatrix(j - 1, 11)), ".") = 1 Then
                        MSFgTrialBal.RemoveItem(j - 1)
                    Else
                        If UCase(Trim(MSFgTrialBal.TextMatrix(j, 18))) = "N" Then
                            Call filling_msfgroundoff(MSFgTrialBal.TextMatrix(j, 8), MSFgTrialBal.TextMatrix(j, 9), MSFgTrialBal.TextMatrix(j, 11), True, False)
                        End If
                        MSFgTrialBal.RemoveItem(j)
                    End If
                End If
            End If
            If UCase(Trim(MSFgTrialBal.TextMatrix(j, 18))) = "N" Then
                Call filling_msfgroundoff(MSFgTrialBal.TextMatrix(j, 8), MSFgTrialBal.TextMatrix(j, 9), MSFgTrialBal.TextMatrix(j, 11), True, False)
            End If
        Next
        MSFgTrialBal.Row = 0
        MSFgTrialBal.Col = MSFgTrialBal.Cols - 1
        MSFgTrialBal.RowSel = MSFgTrialBal.Rows - 1
        MSFgTrialBal.ColSel = MSFgTrialBal.Cols - 1
        ' Sorting on the index column restores the key-ordered sequence that the name sort
        ' changed, after which the index column is dropped.
        MSFgTrialBal.Sort = wingridCAERPV1.FlexSortConstants.flexSortNumericAscending
        MSFgTrialBal.Cols = MSFgTrialBal.Cols - 1
        trial_msfgroundoff(MSFgTrialBal, False, False)
        ' After a RowPosition move the rows in between shift down, so j = j - 1 makes the loop
        ' re-check the row that slid into position j.
        For j = 9 To MSFgTrialBal.Rows - 1 '' Schedule Wise Face Secuence
            If MSFgTrialBal.TextMatrix(j, 11) = "4" Then
                If MSFgTrialBal.TextMatrix(8, 11) = "3" Then
                    MSFgTrialBal.RowPosition(j) = 9
                    j = j - 1
                End If
            ElseIf MSFgTrialBal.TextMatrix(j, 11) = "5" Then
                If MSFgTrialBal.TextMatrix(9, 11) = "4" Then
                    MSFgTrialBal.RowPosition(j) = 10
                    j = j - 1
                End If
            ElseIf MSFgTrialBal.TextMatrix(j, 11) = "6" Then
                If MSFgTrialBal.TextMatrix(10, 11) = "5" Then
                    MSFgTrialBal.RowPosition(j) = 11
                    j = j - 1
                    Exit For
                End If
            End If
        Next

        Exit Sub
ErrLn:
        msglog(Err.Description & Space(10) & "deleteDuplicateTBGrpcmp", False, True)
        ' The bounds check keeps the scratch grid from being unloaded when it was never loaded or
        ' is already gone.
        If idxx > 0 AndAlso idxx <= frmmain.MsfgInter.UBound Then frmmain.MsfgInter.Unload(idxx)

    End Sub
    ''' <summary>
    ''' Removes adjacent msfgmainsdf rows that share a name and group type, after sorting the data
    ''' rows. It restores the original order afterwards and adds no rows.
    ''' </summary>
    Private Sub removeDuplicateMaster(ByVal master_start As Integer)
        On Error GoTo ErrLn
        Dim col_account As Integer, col_is_ledger As Integer
        Dim Col_Intr As Integer
        Dim col_parency As Integer
        Dim odd As Byte
        Dim i As Integer
        Dim j As Integer
        msfgmainsdf.Cols = msfgmainsdf.Cols + 1
        For j = 0 To msfgmainsdf.Rows - 1
            msfgmainsdf.TextMatrix(j, msfgmainsdf.Cols - 1) = j
        Next
        ' A master_start of 0 maps to data starting at row 1; otherwise data starts at
        ' master_start+1. The header is always the row just above.
        master_start = IIf(master_start = 0, 1, master_start + 1)
        ' Needs at least two data rows; with fewer, only the temporary column is added and
        ' removed.
        If msfgmainsdf.Rows - 1 > master_start Then
            msfgmainsdf.Row = master_start
            msfgmainsdf.Col = 0
            msfgmainsdf.RowSel = msfgmainsdf.Rows - 1
            msfgmainsdf.ColSel = msfgmainsdf.Cols - 1
            ' The sort spans every column up to the index, so rows that are otherwise identical
            ' keep their original order.
            msfgmainsdf.Sort = wingridCAERPV1.FlexSortConstants.flexSortGenericAscending
            col_account = getcolnum("NAME=", msfgmainsdf, master_start - 1, "True", False)
            If IsTallyPrime Then
                col_is_ledger = getcolnum("<ISSUBLEDGER", msfgmainsdf, master_start - 1, "True", False)
            Else
                col_is_ledger = getcolnum("<ISSUBLEDGER>", msfgmainsdf, master_start - 1, "True", False)
            End If
            col_parency = getcolnum("grptype", msfgmainsdf, master_start - 1, "True", False)
            ' When no "grptype" header exists, the last column before the index column is compared
            ' instead.
            If col_parency = -1 Then col_parency = msfgmainsdf.Cols - 2
            If IsTallyPrime Then
                Col_Intr = getcolnum("<PARENT", msfgmainsdf, master_start - 1, "True", False)
            Else
                Col_Intr = getcolnum("<PARENT>", msfgmainsdf, master_start - 1, "True", False)
            End If
            For j = msfgmainsdf.Rows - 1 To master_start + 1 Step -1
                odd = 1
                If UCase(Trim(msfgmainsdf.TextMatrix(j, col_account))) = UCase(Trim(msfgmainsdf.TextMatrix(j - 1, col_account))) Then
                    If UCase(Trim(msfgmainsdf.TextMatrix(j, col_parency))) = UCase(Trim(msfgmainsdf.TextMatrix(j - 1, col_parency))) Then
                        odd = 0
                        If col_is_ledger <> -1 Then
                            ' If either duplicate is marked "YES" in the sub-ledger column, the
                            ' upper row is set to "YES".
                            If UCase(Trim(msfgmainsdf.TextMatrix(j, col_is_ledger))) = "YES" Or UCase(Trim(msfgmainsdf.TextMatrix(j - 1, col_is_ledger))) = "YES" Then
                                If UCase(Trim(msfgmainsdf.TextMatrix(j - 1, col_is_ledger))) <> "YES" Then
                                    msfgmainsdf.TextMatrix(j - 1, col_is_ledger) = "YES"
                                End If
                            End If
                        End If
                    End If
                End If
                If odd = 0 Then
                    ' With master_start 1 and a non-blank parent, the upper row is removed when no
                    ' trial-balance row from 8 on has that parent in column 6 with a non-zero
                    ' column 8 or 9. Otherwise the lower row is removed.
                    If master_start = 1 And Trim(msfgmainsdf.TextMatrix(j - 1, Col_Intr)) <> "" Then
                        For i = 8 To MSFgTrialBal.Rows - 1
                            If UCase(Trim(msfgmainsdf.TextMatrix(j - 1, Col_Intr))) = UCase(Trim(MSFgTrialBal.TextMatrix(i, 6))) Then
                                If Val(MSFgTrialBal.TextMatrix(i, 8)) <> 0 Or Val(MSFgTrialBal.TextMatrix(i, 9)) <> 0 Then
                                    Exit For
                                End If
                            End If
                        Next
                        ' i equals MSFgTrialBal.Rows only when the For loop ran to the end without
                        ' an Exit For, meaning no match was found.
                        If i = MSFgTrialBal.Rows Then
                            msfgmainsdf.RemoveItem(j - 1)
                        Else
                            msfgmainsdf.RemoveItem(j)
                        End If
                    Else
                        msfgmainsdf.RemoveItem(j)
                    End If
                End If
            Next
            msfgmainsdf.Row = 0
            msfgmainsdf.Col = msfgmainsdf.Cols - 1
            msfgmainsdf.RowSel = msfgmainsdf.Rows - 1
            msfgmainsdf.ColSel = msfgmainsdf.Cols - 1
            msfgmainsdf.Sort = wingridCAERPV1.FlexSortConstants.flexSortNumericAscending
        End If
        msfgmainsdf.Cols = msfgmainsdf.Cols - 1
        Exit Sub
ErrLn:
        msglog(Err.Description & Space(10) & "removeDuplicateMaster", False, True)
    End Sub
    ''' <summary>
    ''' Returns how many rows of the year's table in CommonMIS.mdb have a FeatureCount matching
    ''' Feature. It returns 0 for a blank Feature, a failed connection, or a null or zero count.
    ''' </summary>
    Public Function GetTally_BS_ImportCount(ByVal Feature As String) As Integer
        On Error GoTo ErrLn
        Dim rsChkTally As ADODB.Recordset
        Dim conTMPMDBCh As ADODB.Connection, db_path As String, sTallIDs As String
        conTMPMDBCh = New ADODB.Connection
        db_path = Miscdb_Folder_Path & "\CommonMIS.mdb"
        OpenMdbConnection(conTMPMDBCh, db_path, False, False, False)
        If conTMPMDBCh.State = ConnectionState.Open Then
            rsChkTally = New ADODB.Recordset
            ' The table name is "mis" followed by the 4th and 9th characters of AssYear.
            sTallIDs = "mis" & Mid(AssYear, 4, 1) & Mid(AssYear, 9, 1)
            If Trim(Feature) <> "" Then
                ' The pattern requires the `FC` marker right before Feature and a value ending in
                ' `FC`; single quotes in Feature are doubled so the SQL string stays intact.
                rsChkTally.Open("Select count(*) as cnt from " & sTallIDs & " where FeatureCount like '%`FC`" & Replace(Feature, "'", "''") & "%`FC`'", conTMPMDBCh, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                If IsDBNull(rsChkTally.Fields("cnt").Value) = False Then
                    If rsChkTally.Fields("cnt").Value <> 0 Then
                        GetTally_BS_ImportCount = rsChkTally.Fields("cnt").Value
                    End If
                End If
                rsChkTally.Close()
            End If
        End If
        If conTMPMDBCh.State = ConnectionState.Open Then
            conTMPMDBCh.Close()
        End If
        rsChkTally = Nothing
        conTMPMDBCh = Nothing
        Exit Function
ErrLn:
        msglog(Err.Description & Space(10) & "GetTally_BS_ImportCount", False, True)
        ' The shared close helpers release the recordset and connection in whatever state the
        ' error left them.
        Call close_recordsetcommon(rsChkTally, 0, 0, True)
        Call close_adodbconnection_common(conTMPMDBCh, True)
    End Function
End Class
