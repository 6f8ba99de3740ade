' Pairs a row of the combined grid msfg1 with its counterpart from the other origin and copies the
' outcome into output grids: msfg_2A, msfg_PRNew, or msfg_err when the two actions conflict.
' FindCorspndgRowIn_2APR reads the source row's origin and action, checks for duplicates, then
' scans StartRow..EndRow for a key-matched row of a different origin, and the pair of actions
' decides which row is copied. Add2A_PR_RowsTogrid does each copy: it appends one row and can
' override one column and set an action column to MODIFY. Column 6 of msfg1 is shared state: rows
' marked ALREADYCHECKED are skipped by later scans, so which row of a pair is taken as the source
' first decides the path.
#Region "Imports"
Imports AxwingridCAERPV1
#End Region

Partial Friend Class frmfbt
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Resolves one source row SrcRow against rows StartRow..EndRow of msfg1. ByVal arguments such
    ''' as PKStr change only locally. ExportPRGrdOnly suppresses every error row and most copies to
    ''' msfg_2A, while PRRowFound gates copies to msfg_PRNew. Most branches end by marking column 6
    ''' ALREADYCHECKED on the rows they consumed; the cases that leave the source unmarked are noted
    ''' where they occur.
    ''' </summary>
    Sub FindCorspndgRowIn_2APR(ByVal StartRow As Integer, ByVal SrcRow As Integer, ByVal originCol As Integer, ByVal ActionCol As Integer, ByRef msfg_PRNew As Axwingrid, ByRef msfg_2A As Axwingrid, ByVal PRRowFound As Boolean, ByVal PKStr As String, ByVal ChecksumCol As Integer, ByVal EndRow As Integer, ByRef PkArr() As String, ByRef msfg_err As AxwingridCAERPV1.Axwingrid, ByVal Frm_Id As String, ByVal Reg_Id As String, ByVal ExportPRGrdOnly As Boolean, ByVal msfg1 As Axwingrid, ByVal UploadedCol As Integer, ByRef grnlrArr() As String, ByVal supActionCol As Integer, ByRef ColTypeArr() As String, ByRef GrnColTypeArr() As String, ByVal PkArr_Ubound As Integer, ByVal grnlrArr_Ubound As Integer, Optional ByRef ManageDuplicates As Boolean = False)
        'CODE TO ADD PR ROWS TO RESPECTIVE GRIDS 
        On Error GoTo ErrHandler
        Dim Action As String
        Dim DeleteColNum As Integer
        Dim ReadRow As Integer
        Dim FoundRow As Boolean = False
        Dim DupRowStr As String = ""
        Dim PKValue As String = "", Matching2ARowNum As String = ""
        Dim DupRowNumbers() As String, NumofDupRows As Integer
        Dim k As Integer, l As Integer
        Dim Origin_SerialNumber As String
        Dim Supply_Action As String = ""
        Dim SerNoColNum As Integer
        Dim PRCOLUMN, AR_SerNo As String
        SerNoColNum = -1

        PRCOLUMN = "Serial No."
        ' GetGSTColnum returns a column by its header text, or -1 when there is none; with -1 the
        ' serial-number copy in the MATCHED branch is skipped.
        SerNoColNum = GetGSTColnum(msfg1, msfg1.TextMatrix(StartRow, 14), PRCOLUMN, StartRow, -1)

        DeleteColNum = -1
        DeleteColNum = GetGSTColnum(msfg1, msfg1.TextMatrix(StartRow, 14), "Delete", StartRow, -1)
        Dim DeactionColValue As String
        ' With a Delete column, YES in the action column means delete; without one, the word
        ' DELETE does. That value is then handled like REJECT in every branch.
        If DeleteColNum <> -1 Then
            DeactionColValue = "YES"
        Else
            DeactionColValue = "DELETE"
        End If
        Origin_SerialNumber = ""
        Action = ""
        Supply_Action = ""
        If originCol <> -1 Then
            Origin_SerialNumber = UCase(Trim(msfg1.TextMatrix(SrcRow, originCol)))
        End If
        Action = UCase(Trim(msfg1.TextMatrix(SrcRow, ActionCol)))
        If supActionCol <> -1 Then
            Supply_Action = UCase(Trim(msfg1.TextMatrix(SrcRow, supActionCol)))
        End If
        ' A blank action is treated as ACCEPT, so an untouched row takes the ACCEPT path.
        If Trim(Action) = "" Then
            Action = "ACCEPT"
        End If

        ' Adding the origin column to the local key means rows count as duplicates only when their
        ' origin matches too.
        If originCol <> -1 Then
            PKStr = PKStr & "," & originCol
        End If

        DupRowNumbers = Nothing
        DupRowStr = ""
        PKValue = ""
        ' PKValue joins the header texts of the key columns (row StartRow - 1) with " Or ", e.g.
        ' headers A and B give "A Or B". It is used only in the duplicate error message.
        For k = LBound(PkArr) To PkArr_Ubound
            If Trim(PKValue) = "" Then
                PKValue = msfg1.TextMatrix(StartRow - 1, PkArr(k))
            Else
                PKValue = PKValue & " Or " & msfg1.TextMatrix(StartRow - 1, PkArr(k))
            End If
        Next

        ' A duplicate is never paired; the error block at the end reports it and marks every
        ' listed duplicate so none is processed again.
        If CheckDuplicateRowFound(PKStr, SrcRow, StartRow, DupRowStr, EndRow, msfg1) = True Then GoTo SkipPRRow_and_with_ErrorMsg

CheckSubTotalIfConditions:
        ' Routing by origin: with no origin column, go straight to the no-counterpart step; origin
        ' equal to Frm_Id scans below; origin equal to Reg_Id uses the Reg scan; any other origin
        ' returns with no copy and no mark.
        If originCol = -1 Or (UCase(Origin_SerialNumber) = UCase(Trim(Frm_Id))) Then
            If originCol = -1 Then GoTo CheckForMatchingOriginRow
        ElseIf UCase(Origin_SerialNumber) = UCase(Trim(Reg_Id)) Then
            GoTo CheckConditionsInMatchingRegMatrix
        Else
            Exit Sub
        End If
        ' Looks for a counterpart: a key match per CheckMatchedRowFound whose origin differs from
        ' the source and that is not yet marked. Every such first match ends the scan through one
        ' of the Exit For branches.
        For ReadRow = StartRow To EndRow
            Matching2ARowNum = ""
            If CheckMatchedRowFound(PkArr, SrcRow, ReadRow, msfg1, ColTypeArr, PkArr_Ubound) = True Then

                If originCol <> -1 Then
                    Matching2ARowNum = Trim(msfg1.TextMatrix(ReadRow, originCol))
                End If
                If UCase(Matching2ARowNum) = Origin_SerialNumber Then GoTo CheckNextRow

                If msfg1.TextMatrix(ReadRow, 6) = "ALREADYCHECKED" Then
                    GoTo CheckNextRow
                End If

                ' ACCEPT source: a REJECT or delete counterpart lets the source be copied as is. A
                ' blank counterpart stops the scan with nothing copied or marked. Any other
                ' counterpart action is an error, worded for ACCEPT when both accept and for
                ' PENDING otherwise.
                If Action = "ACCEPT" Then
                    If UCase(Trim(msfg1.TextMatrix(ReadRow, ActionCol))) = "REJECT" Or UCase(Trim(msfg1.TextMatrix(ReadRow, ActionCol))) = DeactionColValue Then
                        If PRRowFound = True Then
                            Add2A_PR_RowsTogrid(msfg_PRNew, SrcRow, msfg1)
                        End If
                        If ExportPRGrdOnly = False Then
                            Add2A_PR_RowsTogrid(msfg_2A, SrcRow, msfg1)
                        End If
                        msfg1.TextMatrix(SrcRow, 6) = "ALREADYCHECKED"
                        FoundRow = True
                        Exit For
                    End If
                    If Trim(msfg1.TextMatrix(ReadRow, ActionCol)) = "" Then
                        FoundRow = True
                        Exit For
                    End If
                    If UCase(Trim(msfg1.TextMatrix(ReadRow, ActionCol))) = "ACCEPT" Then
                        If ExportPRGrdOnly = False Then
                            AddRowsToErrGrid(SrcRow, PkArr, Origin_SerialNumber, "Both " & Trim(Frm_Id) & " and " & Trim(Reg_Id) & " Rows cannot have ACCEPT in Action Column", msfg_err, StartRow, PkArr_Ubound, False)
                        End If
                    Else
                        If ExportPRGrdOnly = False Then
                            AddRowsToErrGrid(SrcRow, PkArr, Origin_SerialNumber, Trim(Reg_Id) & " Rows cannot have PENDING in Action Column", msfg_err, StartRow, PkArr_Ubound, False)
                        End If
                    End If
                    msfg1.TextMatrix(SrcRow, 6) = "ALREADYCHECKED"
                    FoundRow = True
                    Exit For
                End If

                ' PENDING pairs only with PENDING. With ExportPRGrdOnly the counterpart is copied
                ' to msfg_2A instead of the source, and both rows are marked either way.
                If Action = "PENDING" Then
                    If UCase(Trim(msfg1.TextMatrix(ReadRow, ActionCol))) = "PENDING" Then
                        If ExportPRGrdOnly = True Then
                            Add2A_PR_RowsTogrid(msfg_2A, ReadRow, msfg1)
                        End If
                        msfg1.TextMatrix(ReadRow, 6) = "ALREADYCHECKED"
                        If ExportPRGrdOnly = False Then
                            Add2A_PR_RowsTogrid(msfg_2A, SrcRow, msfg1)
                        End If
                        msfg1.TextMatrix(SrcRow, 6) = "ALREADYCHECKED"
                        FoundRow = True
                        Exit For
                    Else
                        If ExportPRGrdOnly = False Then
                            AddRowsToErrGrid(SrcRow, PkArr, Origin_SerialNumber, Frm_Id & " Rows with Action PENDING cannot have rows in " & Reg_Id & " with Action ACCEPT/REJECT", msfg_err, StartRow, PkArr_Ubound, False)
                        End If
                        msfg1.TextMatrix(SrcRow, 6) = "ALREADYCHECKED"
                        FoundRow = True
                        Exit For
                    End If
                End If

                ' REJECT or delete source with an ACCEPT counterpart: the counterpart is copied,
                ' and its 2A copy takes the source's checksum and the action MODIFY. Only the
                ' counterpart is marked, so the source stays unmarked.
                If Action = "REJECT" Or Action = DeactionColValue Then
                    If UCase(Trim(msfg1.TextMatrix(ReadRow, ActionCol))) = "ACCEPT" Then
                        If PRRowFound = True Then
                            Add2A_PR_RowsTogrid(msfg_PRNew, ReadRow, msfg1)
                        End If
                        If ExportPRGrdOnly = False Then
                            Add2A_PR_RowsTogrid(msfg_2A, ReadRow, msfg1, ChecksumCol, msfg1.TextMatrix(SrcRow, ChecksumCol), ActionCol)
                        End If
                        msfg1.TextMatrix(ReadRow, 6) = "ALREADYCHECKED"
                        FoundRow = True
                        Exit For
                    ElseIf UCase(Trim(msfg1.TextMatrix(ReadRow, ActionCol))) = "REJECT" Or UCase(Trim(msfg1.TextMatrix(ReadRow, ActionCol))) = DeactionColValue Then
                        If ExportPRGrdOnly = False Then
                            Add2A_PR_RowsTogrid(msfg_2A, SrcRow, msfg1)
                        End If
                        msfg1.TextMatrix(SrcRow, 6) = "ALREADYCHECKED"
                        FoundRow = True
                        Exit For
                    Else
                        If ExportPRGrdOnly = False Then
                            AddRowsToErrGrid(SrcRow, PkArr, Origin_SerialNumber, Trim(Frm_Id) & " Row with Action REJECT and Matching " & Trim(Reg_Id) & " row with Action PENDING", msfg_err, StartRow, PkArr_Ubound, False)
                        End If
                        msfg1.TextMatrix(SrcRow, 6) = "ALREADYCHECKED"
                        FoundRow = True
                        Exit For
                    End If
                End If

                ' MATCHED source with an ACCEPT counterpart: the counterpart is copied with the
                ' source's checksum but keeps its own action. The 2A row's serial number is then
                ' replaced with the source's. Any non-blank counterpart marks the source; a blank
                ' one leaves both unmarked.
                If Action = "MATCHED" Then
                    If Trim(msfg1.TextMatrix(ReadRow, ActionCol)) = "" Then
                        FoundRow = True
                        Exit For
                    End If
                    If UCase(Trim(msfg1.TextMatrix(ReadRow, ActionCol))) = "ACCEPT" Then
                        If PRRowFound = True Then
                            Add2A_PR_RowsTogrid(msfg_PRNew, ReadRow, msfg1)
                        End If
                        If ExportPRGrdOnly = False Then
                            Add2A_PR_RowsTogrid(msfg_2A, ReadRow, msfg1, ChecksumCol, msfg1.TextMatrix(SrcRow, ChecksumCol))
                        End If
                        ' The last msfg_2A row is the copy just added, so this sets that copy's
                        ' serial number.
                        If ExportPRGrdOnly = False And msfg_2A.Rows > 0 Then
                            If SerNoColNum <> -1 Then
                                msfg_2A.TextMatrix(msfg_2A.Rows - 1, SerNoColNum) = Trim(msfg1.TextMatrix(SrcRow, SerNoColNum))
                            End If
                        End If

                        msfg1.TextMatrix(ReadRow, 6) = "ALREADYCHECKED"
                    End If
                    msfg1.TextMatrix(SrcRow, 6) = "ALREADYCHECKED"
                    FoundRow = True
                    Exit For

                End If
                ' A counterpart paired with any other source action, such as MODIFY, is reported
                ' as an error.
                If ExportPRGrdOnly = False Then
                    AddRowsToErrGrid(SrcRow, PkArr, Origin_SerialNumber, Trim(Frm_Id) & " Row with Action MODIFY", msfg_err, StartRow, PkArr_Ubound, False)
                End If
                msfg1.TextMatrix(SrcRow, 6) = "ALREADYCHECKED"
                FoundRow = True
                Exit For
            End If
CheckNextRow:
        Next
CheckForMatchingOriginRow:
        ' No counterpart or no origin column: ACCEPT goes to both grids; PENDING goes to msfg_2A
        ' even under ExportPRGrdOnly; REJECT or delete goes there only without it; any other
        ' action is an error. The source is marked in every case.
        If FoundRow = False Then
            If Action = "ACCEPT" Then
                If PRRowFound = True Then
                    Add2A_PR_RowsTogrid(msfg_PRNew, SrcRow, msfg1)
                End If
                If ExportPRGrdOnly = False Then
                    Add2A_PR_RowsTogrid(msfg_2A, SrcRow, msfg1)
                End If
                msfg1.TextMatrix(SrcRow, 6) = "ALREADYCHECKED"
            ElseIf Action = "PENDING" Or Action = "REJECT" Or Action = DeactionColValue Then
                If Action = "PENDING" Then
                    Add2A_PR_RowsTogrid(msfg_2A, SrcRow, msfg1)
                Else
                    If ExportPRGrdOnly = False Then
                        Add2A_PR_RowsTogrid(msfg_2A, SrcRow, msfg1)
                    End If
                End If
                msfg1.TextMatrix(SrcRow, 6) = "ALREADYCHECKED"
            Else
                If ExportPRGrdOnly = False Then
                    AddRowsToErrGrid(SrcRow, PkArr, Origin_SerialNumber, Trim(Frm_Id) & " Row with Action MODIFY and Matching " & Trim(Reg_Id) & " Row Not Found.", msfg_err, StartRow, PkArr_Ubound, False)
                End If
                msfg1.TextMatrix(SrcRow, 6) = "ALREADYCHECKED"
            End If
        End If
        Exit Sub

CheckConditionsInMatchingRegMatrix:
        ' Reg_Id side: this only asks whether an unmarked, key-matched row of another origin
        ' exists. Nothing is copied here.
        For ReadRow = StartRow To EndRow
            If CheckMatchedRowFound(PkArr, SrcRow, ReadRow, msfg1, ColTypeArr, PkArr_Ubound) = True Then
                If Trim(msfg1.TextMatrix(ReadRow, originCol)) <> Origin_SerialNumber Then
                    If Trim(msfg1.TextMatrix(ReadRow, 6)) = "ALREADYCHECKED" Then
                        GoTo CheckNextRowinRegMatrix
                    End If

                    FoundRow = True
                    Exit For
                End If

            End If
CheckNextRowinRegMatrix:
        Next
        ' If a counterpart exists, the source is left unmarked and uncopied, so the pair is
        ' settled when that counterpart is the source.
        If FoundRow = True Then
            Exit Sub
        End If
        ' Unpaired ACCEPT: the 2A copy's action column becomes MODIFY when the supply action is
        ' UPLOADED. Otherwise it is blanked, because the override writes the default empty
        ' ColValue.
        If Action = "ACCEPT" Then
            If PRRowFound = True Then
                Add2A_PR_RowsTogrid(msfg_PRNew, SrcRow, msfg1)
            End If
            If ExportPRGrdOnly = False Then
                If UCase(Supply_Action) = "UPLOADED" Then
                    Add2A_PR_RowsTogrid(msfg_2A, SrcRow, msfg1, ActionCol, "MODIFY")
                Else
                    Add2A_PR_RowsTogrid(msfg_2A, SrcRow, msfg1, ActionCol)
                    ' For a copy without a checksum whose origin row is absent per
                    ' IsOriginRowExists, a supply-action value is fetched by key. Only the result
                    ' UPLOADED switches the new 2A row to supply action UPLOADED and action
                    ' MODIFY.
                    If Trim(msfg1.TextMatrix(SrcRow, ChecksumCol)) = "" Then
                        If ExportPRGrdOnly = False And msfg_2A.Rows > 0 Then
                            If supActionCol <> -1 And originCol <> -1 Then
                                If IsOriginRowExists(msfg1, grnlrArr, SrcRow, UCase(Trim(Frm_Id)), originCol, GrnColTypeArr, grnlrArr_Ubound, StartRow, EndRow) = False Then
                                    'to check if any upload row is to add next to temporary row in as login
                                    AR_SerNo = GetcolvalBasedonPK(msfg1, grnlrArr, SrcRow, supActionCol, GrnColTypeArr, grnlrArr_Ubound, True, originCol, "UPLOADED", ChecksumCol)
                                    If UCase(Trim(AR_SerNo)) = "UPLOADED" Then
                                        msfg_2A.TextMatrix(msfg_2A.Rows - 1, supActionCol) = AR_SerNo
                                        msfg_2A.TextMatrix(msfg_2A.Rows - 1, ActionCol) = "MODIFY"
                                    End If
                                    AR_SerNo = ""
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            If ExportPRGrdOnly = False And msfg_2A.Rows > 0 Then

                ' A still-blank checksum on the new 2A row is filled by GetcolvalBasedonPK. With
                ' ManageDuplicates the lookup also gets the origin column and Frm_Id; otherwise it
                ' gets -1 and an empty origin.
                If ManageDuplicates = True Then
                    If Trim(msfg_2A.TextMatrix(msfg_2A.Rows - 1, ChecksumCol)) = "" Then
                        msfg_2A.TextMatrix(msfg_2A.Rows - 1, ChecksumCol) = GetcolvalBasedonPK(msfg1, grnlrArr, SrcRow, ChecksumCol, GrnColTypeArr, grnlrArr_Ubound, True, originCol, Frm_Id, -1)
                    End If
                Else
                    If Trim(msfg_2A.TextMatrix(msfg_2A.Rows - 1, ChecksumCol)) = "" Then
                        msfg_2A.TextMatrix(msfg_2A.Rows - 1, ChecksumCol) = GetcolvalBasedonPK(msfg1, grnlrArr, SrcRow, ChecksumCol, GrnColTypeArr, grnlrArr_Ubound, True, -1, "", -1)
                    End If
                End If

            End If
        ElseIf Action = "PENDING" Then
            ' Unpaired PENDING, REJECT or delete rows are copied only when they carry an uploaded
            ' value or a checksum; otherwise they are just marked.
            If Trim(msfg1.TextMatrix(SrcRow, UploadedCol)) <> "" Or Trim(msfg1.TextMatrix(SrcRow, ChecksumCol)) <> "" Then
                If ExportPRGrdOnly = False Then
                    Add2A_PR_RowsTogrid(msfg_2A, SrcRow, msfg1)
                End If
            End If
        ElseIf Action = "REJECT" Or Action = DeactionColValue Then
            If Trim(msfg1.TextMatrix(SrcRow, UploadedCol)) <> "" Or Trim(msfg1.TextMatrix(SrcRow, ChecksumCol)) <> "" Then
                If ExportPRGrdOnly = False Then
                    Add2A_PR_RowsTogrid(msfg_2A, SrcRow, msfg1)
                End If
            End If
        Else
            ' MODIFY or any other action on an unpaired Reg_Id row is an error.
            If ExportPRGrdOnly = False Then
                AddRowsToErrGrid(SrcRow, PkArr, Origin_SerialNumber, Trim(Reg_Id) & " Rows Not Found in " & Trim(Frm_Id) & " cannot have Action MODIFY", msfg_err, StartRow, PkArr_Ubound, False)
            End If
        End If
        ' Every unpaired Reg_Id outcome marks the source.
        msfg1.TextMatrix(SrcRow, 6) = "ALREADYCHECKED"
        Exit Sub

SkipPRRow_and_with_ErrorMsg:
        ' The wording says "Same Origin" only when an origin column took part in the key.
        If ExportPRGrdOnly = False Then
            If originCol <> -1 Then
                AddRowsToErrGrid(SrcRow, PkArr, Origin_SerialNumber, "Duplicate Rows Found with Same Origin and " & PKValue, msfg_err, StartRow, PkArr_Ubound, False)
            Else
                AddRowsToErrGrid(SrcRow, PkArr, Origin_SerialNumber, "Duplicate Rows Found with Same " & PKValue & " values", msfg_err, StartRow, PkArr_Ubound, False)
            End If
        End If
        msfg1.TextMatrix(SrcRow, 6) = "ALREADYCHECKED"

        ' DupRowStr holds comma-separated row numbers from CheckDuplicateRowFound. An empty string
        ' sets the bound to -1, so the marking loop runs zero times.
        DupRowNumbers = Split(DupRowStr, ",")
        If DupRowStr = "" Then
            NumofDupRows = -1
        Else
            NumofDupRows = UBound(DupRowNumbers)
        End If

        For l = LBound(DupRowNumbers) To NumofDupRows
            msfg1.TextMatrix(DupRowNumbers(l), 6) = "ALREADYCHECKED"
        Next

        Erase DupRowNumbers
        Exit Sub

' Any runtime error skips the remaining steps, so rows can stay unmarked; the error is only logged
' with the method name.
ErrHandler:
        msglog(Err.Description & Space(10) & "FindCorspndgRowIn_2APR", False, True)
    End Sub
    ''' <summary>
    ''' Appends one row to msfg and copies row SrcRow of msfg1 across all msfg1.Cols columns, so
    ''' msfg needs at least that many columns. colnum is tested first, so when it equals ActionCol
    ''' the given ColValue wins over MODIFY; the default -1 matches no column. E.g. colnum =
    ''' ChecksumCol with the source's checksum plus ActionCol gives a copy with that checksum and
    ''' action MODIFY.
    ''' </summary>
    Sub Add2A_PR_RowsTogrid(ByVal msfg As AxwingridCAERPV1.Axwingrid, ByRef SrcRow As Integer, ByVal msfg1 As AxwingridCAERPV1.Axwingrid, Optional ByVal colnum As Integer = -1, Optional ByVal ColValue As String = "", Optional ByVal ActionCol As Integer = -1)
        On Error GoTo ErrHandler
        Dim ReadCol As Integer
        msfg.Rows = msfg.Rows + 1
        For ReadCol = 0 To msfg1.Cols - 1
            If ReadCol = colnum Then
                msfg.TextMatrix(msfg.Rows - 1, ReadCol) = ColValue
            ElseIf ReadCol = ActionCol And ActionCol <> -1 Then
                msfg.TextMatrix(msfg.Rows - 1, ReadCol) = "MODIFY"
            Else
                msfg.TextMatrix(msfg.Rows - 1, ReadCol) = msfg1.TextMatrix(SrcRow, ReadCol)
            End If
        Next


        Exit Sub
' An error leaves the appended row filled only up to the failing column. Since it is only logged,
' the caller carries on as if the copy succeeded.
ErrHandler:
        msglog(Err.Description & Space(10) & "Add2A_PR_RowsTogrid", False, True)
    End Sub
End Class
