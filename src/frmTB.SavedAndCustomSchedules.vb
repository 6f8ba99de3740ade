' Manages schedule markers on trial balance lines and the schedule totals shown in the balance
' sheet and P&L grids. Markers are pipe-terminated "#NAME$VALUE|" tokens kept in column 21 of
' MSFgTrialBal, and only rows whose column 18 holds "Y" are changed; rows are searched from row 8
' and matched on the index in column 11. Saved schedules are written by SaveSchToTB, copied back
' into the sheet grids by LoadSavedSchBSPL and wiped by ClearSavedSchBsPL. The custom-schedule
' menu handlers all go through CustNoprintRemoveSch, which reads the index under the cursor in the
' visible sheet and hands it to CustSchBSPL; that makes the matching line the current row before
' SaveCustSch or RemoveCustSch edit it, then rebuilds the visible sheet if anything changed.
' SchTotal separately sums a block of schedule grid rows and may append a total row.
Option Strict Off
Option Explicit On

Imports ADODB
Imports System.Drawing

Partial Friend Class frmTB
    Inherits System.Windows.Forms.Form

    'for B/S Sheet

    'for P&L Sheet

    'For Schedules

    Private Function SchTotal(ByRef StartRow As Integer, ByVal CurrSchDrCol As Integer, ByVal CurrSchCrCol As Integer, ByVal PrevSchDrCol As Integer, ByVal PrevSchCrCol As Integer, ByRef StrType As String) As Boolean

        ' Sums the current and previous credit and debit columns of MsfgSch from StartRow to the
        ' last row. If more than one row was counted and a sum is positive, it appends a total row
        ' and tags the last row with #TOTAL$GRP and the new row with #TOTAL$END, naming the
        ' columns to total. With exactly one counted row, only the row at StartRow is tagged.
        ' Returns True only when a total row is added.
        On Error GoTo ErrHandler
        Dim I As Integer
        Dim K As Integer
        Dim SrNo As Integer
        Dim CurrTrSrSign As String
        Dim CurrTrSrRSign As String
        Dim PrevTrSrSign As String
        Dim PrevTrSrRSign As String
        ' The running totals are held as strings. Before each addition, Val turns the stored text
        ' back into a number (Val of "" is 0). Because Option Strict is Off, the sum is stored
        ' back as text.
        CurrTrSrSign = ""
        CurrTrSrRSign = ""
        PrevTrSrSign = ""
        PrevTrSrRSign = ""
        With MsfgSch
            For I = StartRow To .Rows - 1
                ' Rows whose index contains "*N", or whose original-number column sets
                ' AVOIDAMTINTOTAL to YES, are left out of both the sums and the row count.
                If InStr(1, .get_TextMatrix(I, SchTBIndexCol), "*N") = 0 And Not getArgColVal("AVOIDAMTINTOTAL", .get_TextMatrix(I, SchOrgNumCol)) = "YES" Then
                    CurrTrSrSign = Val(CurrTrSrSign) + GetNegetiveAmt(Trim(.get_TextMatrix(I, CurrSchCrCol)), True)
                    CurrTrSrRSign = Val(CurrTrSrRSign) + GetNegetiveAmt(Trim(.get_TextMatrix(I, CurrSchDrCol)), True)
                    PrevTrSrSign = Val(PrevTrSrSign) + Val(GetNegetiveAmt(.get_TextMatrix(I, PrevSchCrCol), True))
                    PrevTrSrRSign = Val(PrevTrSrRSign) + Val(GetNegetiveAmt(.get_TextMatrix(I, PrevSchDrCol), True))
                    ' SrNo counts the rows that contributed. Below, it chooses between adding a
                    ' total row (more than one) and tagging a single head row (exactly one).
                    SrNo = SrNo + 1
                End If
                ' Each excluded row adds one to StartRow, plus one for every "*N" row directly
                ' after it. The For bounds were fixed on entry, so this only changes the head row
                ' used below and the value returned to the caller through ByRef.
                If getArgColVal("AVOIDAMTINTOTAL", .get_TextMatrix(I, SchOrgNumCol)) = "YES" Then
                    StartRow = StartRow + 1
                    For K = I + 1 To .Rows - 1
                        If InStr(1, .get_TextMatrix(K, SchTBIndexCol), "*N") > 0 Then
                            StartRow = StartRow + 1
                        Else
                            Exit For
                        End If
                    Next
                End If
            Next

            ' Example: two counted rows with current credits 100 and 50 and no debits give
            ' CurrTrSrSign 150, CurrTrSrRSign 0 and SrNo 2. A total row is then added with 150 in
            ' the current credit column, and only that column is named in the tags.
            If (Val(CurrTrSrRSign) > 0 Or Val(CurrTrSrSign) > 0 Or Val(PrevTrSrRSign) > 0 Or Val(PrevTrSrSign) > 0) And SrNo > 1 Then

                SchTotal = True
                ' Only the current totals pass through CheckForDecimal; the previous-year totals
                ' are written through GetNegetiveAmt with False instead.
                CurrTrSrSign = CheckForDecimal(CurrTrSrSign, False, "")
                CurrTrSrRSign = CheckForDecimal(CurrTrSrRSign, False, "")
                ' AddItem appends at the end, so afterwards Rows - 2 is the last schedule row and
                ' Rows - 1 is the new total row.
                .AddItem("")
                .set_TextMatrix(.Rows - 1, SchDespCol, "")
                .set_TextMatrix(.Rows - 1, SchTypeCol, StrType)
                .set_TextMatrix(.Rows - 1, CurrSchCrCol, CurrTrSrSign)
                .set_TextMatrix(.Rows - 1, CurrSchDrCol, CurrTrSrRSign)
                .set_TextMatrix(.Rows - 1, PrevSchCrCol, GetNegetiveAmt(PrevTrSrSign, False))
                .set_TextMatrix(.Rows - 1, PrevSchDrCol, GetNegetiveAmt(PrevTrSrRSign, False))
                ' Both current columns are named when both sums are positive, and the debit column
                ' when only it is. Otherwise the credit column is named, which also covers a block
                ' where only previous-year sums were positive.
                If (Val(CurrTrSrRSign) > 0 And Val(CurrTrSrSign) > 0) Then
                    .set_TextMatrix(.Rows - 2, SchOrgNumCol, .get_TextMatrix(.Rows - 2, SchOrgNumCol) & "#TOTAL$GRP|#TOTALCOLUMN$" & CurrSchCrCol & "," & CurrSchDrCol & "|")
                    .set_TextMatrix(.Rows - 1, SchOrgNumCol, .get_TextMatrix(.Rows - 1, SchOrgNumCol) & "#TOTAL$END|#TOTALCOLUMN$" & CurrSchCrCol & "," & CurrSchDrCol & "|")
                ElseIf Val(CurrTrSrRSign) > 0 Then
                    .set_TextMatrix(.Rows - 2, SchOrgNumCol, .get_TextMatrix(.Rows - 2, SchOrgNumCol) & "#TOTAL$GRP|#TOTALCOLUMN$" & CurrSchDrCol & "|")
                    .set_TextMatrix(.Rows - 1, SchOrgNumCol, .get_TextMatrix(.Rows - 1, SchOrgNumCol) & "#TOTAL$END|#TOTALCOLUMN$" & CurrSchDrCol & "|")
                Else
                    .set_TextMatrix(.Rows - 2, SchOrgNumCol, .get_TextMatrix(.Rows - 2, SchOrgNumCol) & "#TOTAL$GRP|#TOTALCOLUMN$" & CurrSchCrCol & "|")
                    .set_TextMatrix(.Rows - 1, SchOrgNumCol, .get_TextMatrix(.Rows - 1, SchOrgNumCol) & "#TOTAL$END|#TOTALCOLUMN$" & CurrSchCrCol & "|")
                End If
                ' Selecting the whole new row makes CellForeColor apply to every cell in it.
                .Row = .Rows - 1
                .RowSel = .Rows - 1
                .Col = 0
                .ColSel = .Cols - 1
                .CellForeColor = ColorTranslator.FromOle(&H80000008)
            ElseIf Val(CurrTrSrRSign) > 0 And Val(CurrTrSrSign) > 0 And SrNo = 1 Then
                ' Highlight the group head
                .set_TextMatrix(StartRow, SchOrgNumCol, .get_TextMatrix(StartRow, SchOrgNumCol) & "#TOTAL$GRP|#TOTALCOLUMN$" & CurrSchCrCol & "," & CurrSchDrCol & "|")
            ElseIf (Val(CurrTrSrRSign) > 0 Or Val(CurrTrSrSign) > 0) And SrNo = 1 Then
                ' Highlight the group head
                If Val(CurrTrSrRSign) > 0 Then
                    ' In the single-row case no total row is added and the result stays False. A
                    ' lone row with only previous-year amounts gets no tag at all.
                    .set_TextMatrix(StartRow, SchOrgNumCol, .get_TextMatrix(StartRow, SchOrgNumCol) & "#TOTAL$GRP|#TOTALCOLUMN$" & CurrSchDrCol & "|")
                Else
                    .set_TextMatrix(StartRow, SchOrgNumCol, .get_TextMatrix(StartRow, SchOrgNumCol) & "#TOTAL$GRP|#TOTALCOLUMN$" & CurrSchCrCol & "|")
                End If
            End If
        End With

        Exit Function
ErrHandler:
        ' Errors are logged with the routine name; the result is whatever had been assigned before
        ' the failure.
        Call msglog(Err.Description & Space(10) & "SchTotal", False, True)

    End Function

    ''' <summary>
    ''' Saves SchNew against the first trial balance row from row 8 whose trimmed index equals
    ''' StrInd and whose column 18 is "Y". The row's old #SAVESCH$ token is removed, ignoring case,
    ''' and the new token is appended, so the row keeps one current token. Rows with the index but
    ''' without "Y" are skipped and the search goes on; if nothing matches, nothing changes.
    ''' </summary>
    Private Sub SaveSchToTB(ByRef StrInd As String, ByRef SchNew As String)
        'Module to save schedules in alphanumeric code for the TBIndex code in the Trial Balance

        On Error GoTo ErrHandler
        Dim StartRow As Integer
        Dim i As Integer
        Dim SchOld As String
        Dim SchOldStr As String

        Dim strSave As String

        StartRow = 8

        For i = StartRow To MSFgTrialBal.Rows - 1
            If Trim(MSFgTrialBal.get_TextMatrix(i, 11)) = StrInd Then
                If Trim(MSFgTrialBal.get_TextMatrix(i, 18)) = "Y" Then
                    strSave = SAVESCH
                    ' The old token is rebuilt from the value getArgColVal reads under the SAVESCH
                    ' name, so exactly that text can be removed.
                    SchOld = getArgColVal(strSave, MSFgTrialBal.get_TextMatrix(i, 21))
                    SchOld = "#SAVESCH$" & SchOld & "|"
                    SchOldStr = "#SAVESCH$" & SchNew & "|"
                    MSFgTrialBal.set_TextMatrix(i, 21, Replace(MSFgTrialBal.get_TextMatrix(i, 21), SchOld, "", 1, -1, vbTextCompare))
                    MSFgTrialBal.set_TextMatrix(i, 21, MSFgTrialBal.get_TextMatrix(i, 21) & SchOldStr)
                    Exit For
                End If
            End If
        Next
        Exit Sub

ErrHandler:
        strSave = Err.Description & Space(10) & "SaveSchToTB"

        Call msglog(strSave, False, True)

    End Sub

    ''' <summary>
    ''' Fills empty schedule cells of a sheet grid from the schedules saved in the trial balance.
    ''' Two passes cover the grid's two sides: for the P&amp;L the second column set comes first,
    ''' for the balance sheet the first. In each pass, every row from HeadingRow that has an
    ''' original schedule but an empty schedule cell is matched, upper-cased, to a trial balance
    ''' index, and that row's SAVESCH value is used.
    ''' </summary>
    Private Sub LoadSavedSchBSPL(ByRef MsfgCurr As AxwingridCAERPV1.Axwingrid, ByRef StrType As String, ByRef HeadingRow As Integer)
        'function to load the saved schedules into the grid

        On Error GoTo ErrHandler

        Dim I As Integer
        Dim J As Integer
        Dim K As Integer
        Dim StrTB As String
        Dim StrSch As String
        Dim ColNo As Integer
        Dim SchColNo As Integer
        Dim SchCol As Integer

        For J = 1 To 2
            If J = 1 Then
                If StrType = "P&L" Then
                    ColNo = PLTBIndexCol2
                    SchColNo = PLOrgSchCol2
                    SchCol = PLSchCol2
                ElseIf StrType = "B/S" Then
                    ColNo = BSTBIndexCol1
                    SchColNo = BSOrgSchCol1
                    SchCol = BSSchCol1
                End If
            ElseIf J = 2 Then
                If StrType = "P&L" Then
                    ColNo = PLTBIndexCol1
                    SchColNo = PLOrgSchCol1
                    SchCol = PLSchCol1
                ElseIf StrType = "B/S" Then
                    ColNo = BSTBIndexCol2
                    SchColNo = BSOrgSchCol2
                    SchCol = BSSchCol2
                End If
            End If

            With MsfgCurr
                For I = HeadingRow To .Rows - 1
                    If Trim(.get_TextMatrix(I, SchColNo)) <> "" And Trim(.get_TextMatrix(I, SchCol)) = "" Then
                        StrTB = UCase(Trim(.get_TextMatrix(I, ColNo)))
                        For K = 8 To MSFgTrialBal.Rows - 1
                            If Trim(MSFgTrialBal.get_TextMatrix(K, 11)) = StrTB Then
                                StrSch = getArgColVal(SAVESCH, Trim(MSFgTrialBal.get_TextMatrix(K, 21)))
                                If StrSch <> "" Then
                                    ' The row and schedule column are stored in the current-cell
                                    ' fields for the sheet type before UpdateBSPLSch is called
                                    ' with this grid and the saved value.
                                    If StrType = "B/S" Then
                                        CurRowBs = I
                                        CurColBs = SchCol
                                    ElseIf StrType = "P&L" Then
                                        CurRowPL = I
                                        CurColPL = SchCol
                                    End If
                                    UpdateBSPLSch(MsfgCurr, StrSch, StrType, False, True)
                                End If
                                ' The search stops at the first trial balance row with the index,
                                ' even when that row holds no saved schedule.
                                Exit For
                            End If
                        Next
                    End If
                Next
            End With
        Next
        Exit Sub

ErrHandler:
        StrSch = Err.Description & Space(10) & "LoadSavedSchBSPL"

        Call msglog(StrSch, False, True)

    End Sub

    ''' <summary>
    ''' Removes the #SAVESCH$ token from column 21 of every row from row 8 that has "Y" in column 18
    ''' and mentions SAVESCH. Each token is rebuilt from the value getArgColVal reports. Returns
    ''' True once the loop ends; an error is logged and gives False.
    ''' </summary>
    Private Function ClearSavedSchBsPL() As Boolean
        'Module to clear the saved schedule from the trial balance

        On Error GoTo ErrHandler
        Dim StartRow As Integer
        Dim I As Integer
        Dim StrToClear As String
        Dim StrSchSIG, ArgValue As String

        ClearSavedSchBsPL = False

        StartRow = 8

        For I = StartRow To MSFgTrialBal.Rows - 1
            If Trim(MSFgTrialBal.get_TextMatrix(I, 18)) = "Y" Then
                If InStr(1, Trim(MSFgTrialBal.get_TextMatrix(I, 21)), SAVESCH, vbTextCompare) > 0 Then
                    StrSchSIG = "#SAVESCH$"
                    ArgValue = SAVESCH
                    StrToClear = StrSchSIG & getArgColVal(ArgValue, Trim(MSFgTrialBal.get_TextMatrix(I, 21))) & "|"
                    MSFgTrialBal.set_TextMatrix(I, 21, Replace(MSFgTrialBal.get_TextMatrix(I, 21), StrToClear, ""))
                End If
            End If
        Next

        ClearSavedSchBsPL = True
        Exit Function
ErrHandler:
        StrSchSIG = Err.Description & Space(10) & "ClearSavedSchBsPL"

        Call msglog(StrSchSIG, False, True)

    End Function


    ''' <summary>
    ''' Only a successful clear triggers a rebuild, and only when IdentifySheet is 1 or 2. The
    ''' P&amp;L grid is checked before the balance sheet; the visible grid is hidden and recreated
    ''' by PreparePL or PrepareBS. The frame is brought to the front either way.
    ''' </summary>
    Private Sub mnuClearSaveSchBsPl_Click()

        'Clears Saved Schedules

        On Error GoTo ErrHandler
        Dim ReturnVal As String

        If ClearSavedSchBsPL() Then
            'is condition added because it is also called from P&L Sheet
            If IdentifySheet = 1 Or IdentifySheet = 2 Then
                If MsfgPL.Visible = True Then
                    MsfgPL.Visible = False
                    Call PreparePL(False, False)
                ElseIf MsfgBS.Visible = True Then
                    MsfgBS.Visible = False
                    Call PrepareBS(False, False)
                End If
            End If
        End If

        Me.fraBS_PL.BringToFront()

        Exit Sub

ErrHandler:
        ReturnVal = Err.Description & Space(10) & "mnuClearSaveSchBsPl_Click"

        Call msglog(ReturnVal, False, True)

    End Sub

    ''' <summary>
    ''' Adds the plain custom schedule marker to the line under the cursor: no-print False, remove
    ''' False.
    ''' </summary>
    Private Sub mnuCustSchBSPL_Click()

        On Error GoTo ErrHandler
        Dim ReturnVal As String

        CustNoprintRemoveSch(False, False)

        Exit Sub

ErrHandler:
        ReturnVal = Err.Description & Space(10) & "mnuCustSchBSPL_Click"
        Call msglog(ReturnVal, False, True)
    End Sub

    ''' <summary>
    ''' Works on the current MSFgTrialBal row, which the caller must set, and only when its column
    ''' 18 is "Y". With ByPassMess False it appends #CUSTSCH$YES| if missing, first dropping any
    ''' #SCHCUSTNOPRINT$YES|. With True it appends the no-print marker if missing, first dropping
    ''' #CUSTSCH$YES|. Returns True only when the column was rewritten.
    ''' </summary>
    Private Function SaveCustSch(Optional ByRef ByPassMess As Boolean = False) As Boolean

        'function save
        On Error GoTo ErrHandler

        Dim SchStr As String
        Dim NoPrintStr As String

        SchStr = "#CUSTSCH$YES|"
        NoPrintStr = "#SCHCUSTNOPRINT$YES|"


        SaveCustSch = False


        If Trim(MSFgTrialBal.get_TextMatrix(MSFgTrialBal.Row, 18)) = "Y" Then
            If Not ByPassMess Then
                If InStr(1, MSFgTrialBal.get_TextMatrix(MSFgTrialBal.Row, 21), SchStr) = 0 Then
                    If InStr(1, MSFgTrialBal.get_TextMatrix(MSFgTrialBal.Row, 21), NoPrintStr) = 0 Then
                        SaveCustSch = True
                        ' SchStr now holds the full new column text, which is written once at the
                        ' end when the result is True.
                        SchStr = MSFgTrialBal.get_TextMatrix(MSFgTrialBal.Row, 21) & SchStr
                    Else
                        ' The column is read again after this Replace. Example:
                        ' "#SAVESCH$X|#SCHCUSTNOPRINT$YES|" becomes "#SAVESCH$X|#CUSTSCH$YES|".
                        MSFgTrialBal.set_TextMatrix(MSFgTrialBal.Row, 21, Replace(MSFgTrialBal.get_TextMatrix(MSFgTrialBal.Row, 21), NoPrintStr, "", 1, -1, vbBinaryCompare))
                        SaveCustSch = True
                        SchStr = MSFgTrialBal.get_TextMatrix(MSFgTrialBal.Row, 21) & SchStr
                    End If
                End If
            Else
                If InStr(1, MSFgTrialBal.get_TextMatrix(MSFgTrialBal.Row, 21), NoPrintStr) = 0 Then
                    MSFgTrialBal.set_TextMatrix(MSFgTrialBal.Row, 21, Replace(MSFgTrialBal.get_TextMatrix(MSFgTrialBal.Row, 21), SchStr, "", 1, -1, vbTextCompare))
                    SaveCustSch = True
                    SchStr = MSFgTrialBal.get_TextMatrix(MSFgTrialBal.Row, 21) & NoPrintStr
                End If
            End If
            If SaveCustSch Then
                MSFgTrialBal.set_TextMatrix(MSFgTrialBal.Row, 21, SchStr)
            End If
        End If


        Exit Function

ErrHandler:
        SchStr = Err.Description & Space(10) & "SaveCustSch"

        Call msglog(SchStr, False, True)

    End Function


    ''' <summary>
    ''' FindIndexInTB returns -1 when no line matches, which gives False. Otherwise the line becomes
    ''' MSFgTrialBal.Row, because SaveCustSch and RemoveCustSch edit the current row. Noprint
    ''' reaches SaveCustSch as its ByPassMess argument. When the markers change and IdentifySheet is
    ''' 1 or 2, the visible P&amp;L or balance sheet grid is hidden and rebuilt.
    ''' </summary>
    Private Function CustSchBSPL(ByRef StrInd As String, ByRef strArg As String, Optional ByRef Noprint As Boolean = False, Optional ByRef RemoveCust As Boolean = False) As Boolean
        'function to pass Custom schedule to FindIndexInTB in order to set custom schedule in the trial balance

        On Error GoTo ErrHandler

        Dim RowIndex As Integer
        Dim CheckRetVal As Boolean

        CheckRetVal = False
        RowIndex = FindIndexInTB(MSFgTrialBal, StrInd, strArg)

        If RowIndex <> -1 Then
            MSFgTrialBal.Row = RowIndex
            If Not RemoveCust Then
                CheckRetVal = SaveCustSch(Noprint)
            Else
                CheckRetVal = RemoveCustSch()
            End If
            If CheckRetVal Then
                If (IdentifySheet = 1 Or IdentifySheet = 2) Then
                    If MsfgPL.Visible = True Then
                        MsfgPL.Visible = False
                        Call PreparePL(False, False)
                    ElseIf MsfgBS.Visible = True Then
                        MsfgBS.Visible = False
                        Call PrepareBS(False, False)
                    End If
                End If
            End If
        End If

        CustSchBSPL = CheckRetVal
        ' The frame is brought to the front even when no line was found or nothing changed.
        Me.fraBS_PL.BringToFront()

        Exit Function

ErrHandler:
        Dim StrSrNo As String
        StrSrNo = Err.Description & Space(10) & "CustSchBSPL"

        Call msglog(StrSrNo, False, True)


    End Function

    ''' <summary>
    ''' Puts the no-print marker on the line under the cursor, replacing a plain custom schedule
    ''' marker if present.
    ''' </summary>
    Private Sub mnuCustSchNoPrintBSPL_Click()
        'CustNoprintRemoveSch with true for noprint and false for remove
        On Error GoTo ErrHandler
        Dim StrSrNo As String

        CustNoprintRemoveSch(True, False)

        Exit Sub

ErrHandler:
        StrSrNo = Err.Description & Space(10) & "mnuCustSchNoPrintBSPL_Click"

        Call msglog(StrSrNo, False, True)


    End Sub

    ''' <summary>
    ''' Removes both #CUSTSCH$YES| and #SCHCUSTNOPRINT$YES|, ignoring case, from the current row.
    ''' This happens only when either marker is present and column 18 is exactly "Y"; unlike
    ''' SaveCustSch, that value is not trimmed here. Returns True only in that case.
    ''' </summary>
    Private Function RemoveCustSch() As Boolean

        'Remove Custom Schedules from the Identifier

        On Error GoTo ErrHandler

        Dim SchStr As String
        Dim NoPrintStr As String

        SchStr = "#CUSTSCH$YES|"
        NoPrintStr = "#SCHCUSTNOPRINT$YES|"

        RemoveCustSch = False

        If MSFgTrialBal.get_TextMatrix(MSFgTrialBal.Row, 18) = "Y" Then
            If InStr(1, MSFgTrialBal.get_TextMatrix(MSFgTrialBal.Row, 21), SchStr) > 0 Or InStr(1, MSFgTrialBal.get_TextMatrix(MSFgTrialBal.Row, 21), NoPrintStr) > 0 Then
                MSFgTrialBal.set_TextMatrix(MSFgTrialBal.Row, 21, Replace(MSFgTrialBal.get_TextMatrix(MSFgTrialBal.Row, 21), SchStr, "", 1, -1, vbTextCompare))
                MSFgTrialBal.set_TextMatrix(MSFgTrialBal.Row, 21, Replace(MSFgTrialBal.get_TextMatrix(MSFgTrialBal.Row, 21), NoPrintStr, "", 1, -1, vbTextCompare))
                RemoveCustSch = True
            End If
        End If


        Exit Function

ErrHandler:
        SchStr = Err.Description & Space(10) & "RemoveCustSch"

        Call msglog(SchStr, False, True)


    End Function

    ''' <summary>
    ''' Passes remove True with no-print False, the only combination CustNoprintRemoveSch checks
    ''' against fixed asset groups.
    ''' </summary>
    Private Sub mnuRemoveCustSchBSPL_click()

        'Remove the Custom Schedule from the Trial Balance
        'And Prepare the balance sheet again.
        'also noprint removed from TB.
        On Error GoTo ErrHandler
        Dim StrSrNo As String


        CustNoprintRemoveSch(False, True)


        Exit Sub

ErrHandler:
        StrSrNo = Err.Description & Space(10) & "mnuRemoveCustSchBSPL_click"

        Call msglog(StrSrNo, False, True)
    End Sub

    ''' <summary>
    ''' Reads the trial balance index from the current row of the visible sheet grid and passes it
    ''' to CustSchBSPL with the caller's flags. For the balance sheet it also reads an argument. The
    ''' balance sheet is checked before the P&amp;L; with neither visible, nothing happens.
    ''' </summary>
    Private Sub CustNoprintRemoveSch(Optional ByRef Noprint As Boolean = False, Optional ByRef RemoveFlag As Boolean = False)

        On Error GoTo ErrHandler
        Dim StrInd As String
        Dim StrArg As String
        Dim RowNum As Integer


        StrArg = ""

        Me.fraBS_PL.BringToFront()

        If MsfgBS.Visible Then

            ' Rows before the second row below the "header" row found by getrownum are headings
            ' and are ignored. For example, a header at row 4 makes row 6 the first usable row.
            RowNum = getrownum("header", 0, MsfgBS, 1) + 2
            If MsfgBS.Row < RowNum Then
                Exit Sub
            End If
            ' Each sheet shows two sides next to each other. A cursor left of the second
            ' description column reads the first side's index and argument; otherwise the second
            ' side's are read.
            If MsfgBS.Col < BSDespCol2 Then
                StrInd = UCase(Trim(MsfgBS.get_TextMatrix(MsfgBS.Row, BSTBIndexCol1)))
                StrArg = UCase(Trim(MsfgBS.get_TextMatrix(MsfgBS.Row, BSArgCol1)))
            Else
                StrInd = UCase(Trim(MsfgBS.get_TextMatrix(MsfgBS.Row, BSTBIndexCol2)))
                StrArg = UCase(Trim(MsfgBS.get_TextMatrix(MsfgBS.Row, BSArgCol2)))
            End If
            ' Removing the custom schedule from a fixed asset group is refused with message 393,
            ' while adding either marker is still allowed.
            If IsFixedAssetGroup(StrInd, StrArg) And (Not Noprint) And RemoveFlag Then
                Call MsgWelrezo("393", "", "", "")
                Exit Sub
            Else
                ' Focus goes back to the grid whenever CustSchBSPL reports no change.
                If Not CustSchBSPL(StrInd, StrArg, Noprint, RemoveFlag) Then
                    MsfgBS.Focus()
                End If
                Exit Sub
            End If
        Else
            If MsfgPL.Visible Then
                ' The P&L skips rows before the third row below its header. StrArg stays empty, so
                ' FindIndexInTB gets an empty argument, and no fixed asset check is made on this
                ' sheet.
                RowNum = getrownum("header", 0, MsfgPL, 1) + 3
                If MsfgPL.Row < RowNum Then
                    Exit Sub
                End If
                If MsfgPL.Col < PLDespCol2 Then
                    StrInd = UCase(Trim(MsfgPL.get_TextMatrix(MsfgPL.Row, PLTBIndexCol1)))
                Else
                    StrInd = UCase(Trim(MsfgPL.get_TextMatrix(MsfgPL.Row, PLTBIndexCol2)))
                End If
                If Not CustSchBSPL(StrInd, StrArg, Noprint, RemoveFlag) Then
                    MsfgPL.Focus()
                End If
                Exit Sub
            End If
        End If
        Exit Sub

ErrHandler:
        StrInd = Err.Description & Space(10) & "CustNoprintRemoveSch"

        Call msglog(StrInd, False, True)


    End Sub
End Class
