' Inserts reserved group and ledger rows into the trial balance grid MSFgTrialBal from a default
' template, and routes menu clicks for final-accounts links, ITR links and ledger insertion, plus
' a fixed-asset tally check. createDefaultGroupLedger loads a temporary grid into
' frmmain.MsfgInter, fills it from Defaulttbt.txt, filters it, and hands it to createGroupLedger.
' createGroupLedger finds the template row, recursively creates any missing parent first, then
' inserts the row next to a matching sibling. The ExitRowColChange flag and the grid's Redraw flag
' are saved, changed for the work and restored afterwards, and the temporary grid is unloaded on
' the normal path and, when loaded, on the error path. Menu handlers act on the clicked item's
' Tag, and several need UnlockWithMsg to succeed first.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class frmTB
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the trial balance row for the reserved name, either the existing row or the newly
    ''' created one. A return below 8 means no usable row, matching the &gt;= 8 checks used
    ''' throughout. The function returns 0 when the user declines the prompt, when the file read
    ''' fails, or when an error occurs.
    ''' </summary>
    Private Function createDefaultGroupLedger(ByVal reservedName As String, Optional ByVal createLedgerUnderGrp As Boolean = False, Optional ByVal giveMsg As Boolean = False) As Integer
        On Error GoTo ErrHandler
        Dim Irow As Integer
        Dim AcCode, AcCodeRow As Integer
        Dim SearchAcRow As String
        Dim VarArrayCrtedLGrp(36) As String
        Dim ExitRowColChangeStatus, msfgRedrawStatus As Boolean
        Dim ResName, strtouse As String
        Dim Acgrid As AxwingridCAERPV1.Axwingrid
        Dim intSubwindowArray As Integer


        ' Both flags are saved here so that the normal path and the error handler can put them
        ' back. Redraw stays off while rows are inserted and the cursor is moved.
        ExitRowColChangeStatus = ExitRowColChange
        msfgRedrawStatus = MSFgTrialBal.Redraw
        MSFgTrialBal.Redraw = False

        ExitRowColChange = True


        'changes made to insert repeating group ledger on 17 Aug 2013
        'now not concerned wheather the subwindow has been opened
        'open the subwindow and make the population
        intSubwindowArray = frmmain.MsfgInter.UBound + 1
        ' The new index is one past the current upper bound, so an already loaded grid is never
        ' reused. The copy is then renamed through getArrayGridname.
        frmmain.MsfgInter.Load(CShort(intSubwindowArray))
        frmmain.MsfgInter(intSubwindowArray).Name = getArrayGridname(frmmain.MsfgInter(intSubwindowArray).Name, intSubwindowArray)
        Acgrid = frmmain.MsfgInter(intSubwindowArray)


        If giveMsg Then
            If AskMessageBeforeEdit(0, 6) = False Then
                Exit Function
            End If
        End If
        ResName = reservedName
        SearchAcRow = searchInGrid(msfgDefaultTbt, ResName, 22) 'search ledger
        ' The reserved name is looked up in column 22 of the template grid msfgDefaultTbt. Column
        ' 18 of the matching template row is passed as an extra argument when the same name is
        ' searched for in the trial balance.
        AcCodeRow = searchInGrid(MSFgTrialBal, ResName, 22, msfgDefaultTbt.TextMatrix(CInt(SearchAcRow), 18))


        ' A second lookup matches the template row's column 4 value in the trial balance and also
        ' passes AcCodeRow. Only when both lookups return -1 is the row treated as absent and
        ' created.
        AcCode = searchInGrid(MSFgTrialBal, msfgDefaultTbt.TextMatrix(CInt(SearchAcRow), 4), 4, msfgDefaultTbt.TextMatrix(CInt(SearchAcRow), 18), False, -1, AcCodeRow)

        If AcCodeRow = -1 And AcCode = -1 Then

            ' The rest of the creation runs only when FileReadWrite returns True after filling
            ' Acgrid from trialBal\Defaulttbt.txt under curdir1.
            If FileReadWrite(filemodule.curdir1 & "\trialBal\Defaulttbt.txt", True, 39, "", "RA", VarArrayCrtedLGrp, "", Acgrid, "", "", False, False, "createDefaultGroupLedger") Then
                ' Rows 0 to the last are filtered first, and then rows not fitting the type from
                ' getCurBStype are removed. This way createGroupLedger searches only applicable
                ' template rows.
                FilterRulesgridBasedOnAY(Acgrid, 0, Acgrid.Rows - 1)
                ' changes made on 9 dec
                'if present trial balance doesn't support the //.. column then show only ledger having , / ,
                strtouse = getCurBStype() 'userselect or loaded trial balance is in which form
                removeNonApplicableRows("", strtouse, Acgrid)
                Irow = createGroupLedger(Acgrid, ResName, Acgrid.Rows - 1)
                'createGroup/Ledger here only inserted a ledger below
                If Irow >= 0 Then
                    'now insert blnk ledger sub groupledger only if the selected ledger row is under some grp account
                    If Irow >= 8 And createLedgerUnderGrp = True And UCase(MSFgTrialBal.TextMatrix(Irow, 18)) = "Y" Then
                        MSFgTrialBal.Row = Irow
                        ToInsertLedger(MSFgTrialBal, False)
                        MSFgTrialBal.Row = Irow + 1
                    End If
                End If
                createDefaultGroupLedger = Irow
            End If
        Else
            ' When the row already exists, the user is optionally told, and its row is returned. A
            ' row at 8 or beyond also becomes current and is tagged in column 21 with the reserved
            ' marker.
            If giveMsg Then _
                MsgWelrezo("446", "ResName", ResName)
            createDefaultGroupLedger = AcCodeRow
            If AcCodeRow >= 8 Then
                MSFgTrialBal.Row = AcCodeRow
                ' The text-mode InStr check keeps repeated calls from appending the marker twice.
                If InStr(1, MSFgTrialBal.TextMatrix(AcCodeRow, 21), "#RESERVED$CREATED|", CompareMethod.Text) <= 0 Then _
                    MSFgTrialBal.TextMatrix(AcCodeRow, 21) = MSFgTrialBal.TextMatrix(AcCodeRow, 21) & "#RESERVED$CREATED|"
            End If
        End If
        ExitRowColChange = ExitRowColChangeStatus
        MSFgTrialBal.Redraw = msfgRedrawStatus
        ' This runs only for sheet 0 with a visible grid. It puts focus on column 6 and redraws
        ' the border pictures. AcCodeRow only receives CellTop here and is not read afterwards.
        If IdentifySheet = 0 And MSFgTrialBal.Visible = True Then
            MSFgTrialBal.Col = 6
            MSFgTrialBal.Focus()
            AcCodeRow = MSFgTrialBal.CellTop
            SetPicturesToCol(MSFgTrialBal, picL, picT, picB, picR)
        End If
        ' The temporary grid loaded at the start is removed.
        frmmain.MsfgInter.Unload(CShort(intSubwindowArray))
        Exit Function
ErrHandler:
        ExitRowColChange = ExitRowColChangeStatus
        MSFgTrialBal.Redraw = msfgRedrawStatus
        msglog(Err.Description & Space(10) & "createDefaultGroupLedger")
        ' The index check limits unloading to the case where the load succeeded, so an error
        ' raised before or during Load does not unload another grid.
        If intSubwindowArray > 0 AndAlso intSubwindowArray <= frmmain.MsfgInter.UBound Then frmmain.MsfgInter.Unload(CShort(intSubwindowArray))
    End Function

    ''' <summary>
    ''' Creates ResName in MSFgTrialBal by copying its row from the template grid msfg. It searches
    ''' the template only up to row searchRowsFrom_To. It returns the new row, or the existing row
    ''' if the name is already present. It returns -1 when the parent group exists under a different
    ''' lookup, 0 when the name is absent from the template or an error occurs, and a parent's
    ''' failure value when recursion fails.
    ''' </summary>
    Private Function createGroupLedger(ByRef msfg As AxwingridCAERPV1.Axwingrid, ByVal ResName As String, ByVal searchRowsFrom_To As Integer) As Integer
        On Error GoTo ErrHandler
        Dim i As Integer
        Dim tmpRow, Irow, aplResnameRow As Integer
        Dim rowsBack As Integer
        Dim tmpAcCode, tmpResName, PrevResName As String
        Dim FoundPreviousRow As Boolean
        Dim EquivalntPrevLedgerAcCode As String
        Dim PreviousResName As String
        Dim PreviousAcCode, ParentRow As Integer
        Dim AcCode As Integer
        Dim CurrentBsType As String
        Dim VarArrayCrtedLGrp(4) As Integer
        Dim Defaultvalue As String
        PrevResName = ""
        Defaultvalue = ""

        ' These are the column numbers copied from the template row into the newly inserted trial
        ' balance row.
        VarArrayCrtedLGrp(0) = 4
        VarArrayCrtedLGrp(1) = 19
        VarArrayCrtedLGrp(2) = 21
        VarArrayCrtedLGrp(3) = 22
        VarArrayCrtedLGrp(4) = 27

        Irow = searchInGrid(msfg, ResName, 19, "", True, searchRowsFrom_To)
        'if there is two ledgers with same name then the ledger creation month
        ' month of creation is checked for each ledger of same name.
        'by deafult the first lager of the same name will be candidate for checking here
        'the first ledegr is present in the msfg present in declaration part
        tmpRow = searchInGrid(MSFgTrialBal, ResName, 19, "", True, MSFgTrialBal.Rows - 1)

        ' A result below 8 from the trial balance search means the name is absent. Otherwise that
        ' row is returned without changes.
        If tmpRow < 8 Then
            'create parent and insert row
            'now search the parentrow of the PrevResname
            If Irow = -1 Then Exit Function
            ' The parent's lookup column depends on its column 18: column 4 for "H", otherwise
            ' column 22. PreviousAcCode first holds that column number and is then reused for the
            ' found row.
            ParentRow = GetParentRow(msfg, Irow, 8)
            If UCase(msfg.TextMatrix(ParentRow, 18)) = "H" Then
                'parent is hedaing
                PreviousResName = msfg.TextMatrix(ParentRow, 4)
                PreviousAcCode = 4
                CurrentBsType = msfg.TextMatrix(ParentRow, 18)
            Else
                'parent is total or group
                PreviousResName = msfg.TextMatrix(ParentRow, 22)
                PreviousAcCode = 22
                CurrentBsType = msfg.TextMatrix(ParentRow, 18)
            End If
            'search grpacname in trial bal
            'if in trial bal grp acname already present then dont take it candidate for insertion
            PreviousAcCode = searchInGrid(MSFgTrialBal, PreviousResName, PreviousAcCode, CurrentBsType) 'from row n
            AcCode = searchInGrid(MSFgTrialBal, msfg.TextMatrix(ParentRow, 4), 4, CurrentBsType, False, -1, PreviousAcCode) 'from row n
            If PreviousAcCode = -1 And AcCode <> -1 Then
                'do noting, group a/c already there but dont take this grpacname candidate for insertion in trial bal bcoz if
                'grpacname is taking insertion then its AC code also have to take insertion and the value must be writeen corresponding
                'to the row where it is to be inserted and getting candidate row is here the impotatnt thing.
                Return -1
            End If
            ' If the parent is missing, it is created first from the template, searching only up
            ' to ParentRow. This recursion climbs until an ancestor exists. Any failure below 8 is
            ' passed straight back.
            If PreviousAcCode < 8 Then
                PreviousAcCode = createGroupLedger(msfg, msfg.TextMatrix(ParentRow, 19), ParentRow)
                If PreviousAcCode < 8 Then Return PreviousAcCode
            End If

            'search the same ledger in present trial bal and see position because now have to insert
            'ledger above the same ledger in the present trial balance
            aplResnameRow = -1
            If PreviousAcCode >= 8 Then
                EquivalntPrevLedgerAcCode = msfg.TextMatrix(Irow, 11)
                ' The loop walks backward from Irow toward row 8 through template rows whose
                ' column 11 code shares the part before the last dot. For example, "2.01.05" and
                ' "2.01.03" share "2.01". Each such row's column 19 name is looked for in the
                ' trial balance. It is accepted only if its parent there has the same column 19
                ' name as the template parent. The loop stops at the first code without a dot.
                While Irow - rowsBack > 8
                    tmpAcCode = msfg.TextMatrix(CInt(Irow - (rowsBack + 1)), 11)
                    tmpResName = msfg.TextMatrix(CInt(Irow - (rowsBack + 1)), 19)
                    PrevResName = msfg.TextMatrix(CInt(Irow - (rowsBack + 1)), 18)
                    If InStr(1, EquivalntPrevLedgerAcCode, ".") <= 0 Or InStr(1, tmpAcCode, ".") <= 0 Then Exit While
                    ' Mid up to InStrRev minus 1 keeps the text before the last dot on both sides.
                    If Mid(EquivalntPrevLedgerAcCode, 1, InStrRev(EquivalntPrevLedgerAcCode, ".") - 1) = Mid(tmpAcCode, 1, InStrRev(tmpAcCode, ".") - 1) Then
                        tmpRow = searchInGrid(MSFgTrialBal, tmpResName, 19, PrevResName)
                        If tmpRow > 8 Then
                            If UCase(Trim(MSFgTrialBal.TextMatrix(GetParentRow(MSFgTrialBal, tmpRow, 8), 19))) = UCase(Trim(msfg.TextMatrix(ParentRow, 19))) Then
                                aplResnameRow = tmpRow
                                FoundPreviousRow = True
                                Exit While
                            End If
                        End If
                    End If
                    rowsBack = rowsBack + 1
                End While
                ' When no matching sibling is found, insertion happens at the parent row instead.
                If aplResnameRow = -1 Then aplResnameRow = PreviousAcCode
                MSFgTrialBal.Row = aplResnameRow

                'now insert
                'create the parent of previous code
                If UCase(msfg.TextMatrix(Irow, 18)) <> "N" Then
                    If FoundPreviousRow And UCase(PrevResName) <> "N" Then
                        tmpRow = TOInsertGroupB(MSFgTrialBal, False)
                    Else
                        tmpRow = TOInsertSubGroupB(MSFgTrialBal, False)
                    End If
                Else
                    'subledger
                    If aplResnameRow = PreviousAcCode Then
                        ToInsertLedger(MSFgTrialBal, False)
                    Else
                        ToInsertLedger(MSFgTrialBal, True)
                    End If
                    tmpRow = MSFgTrialBal.Row
                End If

                For i = 0 To UBound(VarArrayCrtedLGrp)
                    MSFgTrialBal.TextMatrix(tmpRow, CInt(VarArrayCrtedLGrp(i))) = Trim(msfg.TextMatrix(Irow, CInt(VarArrayCrtedLGrp(i))))
                Next i
                ' When setPLRowNums returns False, a default value is written. For ay_First_part
                ' 2019 it comes from the global formula, and a blank result falls back to
                ' FalseVal.
                If setPLRowNums(tmpRow) = False Then
                    'set the default value if there is reserved names mapped for final a/c
                    'i.e. setting default value

                    'avoid TB mapping formula
                    'VOUCHING start
                    If ay_First_part = 2019 Then
                        Defaultvalue = get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("Avoid_TB_Mapping_Formula"))
                    End If
                    'VOUCHING end

                    If Trim(Defaultvalue) = "" Then Defaultvalue = FalseVal

                    DefaultValueToGrid(MSFgTrialBal.TextMatrix(tmpRow, 4), tmpRow, False, Defaultvalue)
                End If
                ' The reserved marker is appended, and any blank group/ledger marker is stripped,
                ' so the row counts as a created reserved row.
                MSFgTrialBal.TextMatrix(tmpRow, 21) = MSFgTrialBal.TextMatrix(tmpRow, 21) & "#RESERVED$CREATED|"
                MSFgTrialBal.TextMatrix(tmpRow, 21) = Replace(MSFgTrialBal.TextMatrix(tmpRow, 21), "#BLNKGRPLDGR$YES|", "")
            End If
            ' The tree view and row appearance are refreshed for tmpRow, which is also the return
            ' value.
            UpdateTreeView(MSFgTrialBal, tmpRow, 0, True)
            trailbal_appearence(tmpRow, False)
            createGroupLedger = tmpRow

        Else
            createGroupLedger = tmpRow
            Exit Function
        End If


        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "createGroupLedger")
    End Function
#Region "Menu control click event"
    ''' <summary>
    ''' Dispatches on the Tag. Viewing first restores the previous-year column when its menu text
    ''' equals HidePYStr, then toggles the mapping column only when FinalAccountsLinks is True.
    ''' </summary>
    Public Sub mnuFinalAccLinksArray_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuFinalAccLinksArray.Click
        Dim Index As Integer = mnuFinalAccLinksArray.GetIndex(eventSender)
        On Error GoTo ErrHandler

        Select Case UCase(Trim(mnuFinalAccLinksArray(Index).Tag))
            Case "VIEWFINALACCOUNTSLINK" 'show hide column
                If UCase(mnuTbViewArray.Item(menu_index(mnuTbViewArray, "SHOWHIDEPYFIG")).Text) = UCase(HidePYStr) Then
                    mnuShowhideOldCol_Click()
                End If
                If FinalAccountsLinks Then mnuMapResName_Click() 'hide column
            Case "SETDEFAULTFINALACCLINKS"
                ' Setting default links requires the sheet to be unlocked without saving.
                If UnlockWithMsg(Me, 1) = False Then Exit Sub 'unlock without saving
                mnuInsertDefMapAccounts_Click()
        End Select
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "mnuFinalAccLinksArray_Click")
    End Sub
    Public Sub mnuITRLinksArray_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuITRLinksArray.Click
        Dim Index As Integer = mnuITRLinksArray.GetIndex(eventSender)
        On Error GoTo ErrHandler
        ' If any menu except view final Accounts link is selected then unlock without saving should be carried.
        ' Because the to save final a/c or itr link trial balance is internally saved in a sub widnow e.g AAE050208
        If MSFgTrialBal.ColWidth(26) > 0 Then
            MSFgTrialBal.ColWidth(10) = MSFgTrialBal.ColWidth(26)
            MSFgTrialBal.ColWidth(26) = 0
        End If
        ' Only the view and pending actions skip the unlock prompt. Every other tag stops here if
        ' unlocking is refused.
        If Not (UCase(Trim(mnuITRLinksArray(Index).Tag)) = "VIEWITRLINKS" Or UCase(Trim(mnuITRLinksArray(Index).Tag)) = "PENDINGITRLINKS") Then
            If UnlockWithMsg(Me, 1, False) = False Then Exit Sub
        End If
        Select Case UCase(Trim(mnuITRLinksArray(Index).Tag))
            Case "VIEWITRLINKS" 'Hide Column
                If UCase(mnuTbViewArray.Item(menu_index(mnuTbViewArray, "SHOWHIDEPYFIG")).Text) = UCase(HidePYStr) Then
                    mnuShowhideOldCol_Click()
                End If
                If FinalAccountsLinks = False Then mnuMapResName_Click() 'ITR link
            Case "SETDEFAULTITRLINKS"
                If BlockFeatures("ITRDATAENTRY", returnTB_ITRFormname()) Then Exit Sub
                ' When column 27 is visible, the view handler is run first by passing the view
                ' menu item as sender. Default links are then inserted.
                If MSFgTrialBal.ColWidth(27) > 0 Then
                    mnuITRLinksArray_Click(mnuITRLinksArray.Item(menu_index(mnuITRLinksArray, "VIEWITRLINKS")), New System.EventArgs())
                End If
                mnuInsertDefLink_Click()
            Case "DELETEALLITRLINKS"
                If BlockFeatures("ITRDATAENTRY", returnTB_ITRFormname()) Then Exit Sub
                mnuDeleteAllLink_Click()
            Case "PENDINGITRLINKS"
                If BlockFeatures("ITRDATAENTRY", returnTB_ITRFormname()) Then Exit Sub
                mnuUnmappedledgers_Click()

        End Select
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "mnuITRLinksArray_Click")
    End Sub
    ''' <summary>
    ''' Warns when fixed-asset details and the balance sheet disagree in any of three ways: no
    ''' subwindow with a reserved row, a subwindow without one, or totals that differ. It returns
    ''' True only after the user answers No, in which case the fixed-asset subwindow is opened.
    ''' ShowprintView picks print-preview wording over the Excel wording.
    ''' </summary>
    Private Function OpenFixedAssetSWIfNotProper(Optional ByRef ShowprintView As Boolean = False) As Boolean
        On Error GoTo ErrDesc
        Dim strMsg As String
        Dim resRow, SubwindowArrayNum As Integer
        Dim diffFixedAsset As Double
        Dim fixedAssetMatched As Boolean
        strMsg = ""
        ' The reserved row is looked up by default first, then through column 22.
        resRow = GetRowWithReservename(sFxdAsstResName)
        If resRow = -1 Then _
            resRow = GetRowWithReservename(sFxdAsstResName, 22)
        SubwindowArrayNum = GetSubwindowArrayNum("FixedAssetChart")
        If SubwindowArrayNum = -1 Then
            If resRow <> -1 Then
                If ShowprintView Then
                    strMsg = "You have not entered Fixed Assets details." & vbCrLf & "Still, do you want to see the print preview?" & vbCrLf & vbCrLf & "[Note: to enter details of Fixed Assets, go to 'View' menu --> 'Fixed Asset Data Entry']"
                Else
                    strMsg = "You have not entered Fixed Assets details." & vbCrLf & "Still, do you want to continue to export values to excel?" & vbCrLf & vbCrLf & "[Note: to enter details of Fixed Assets, go to 'View' menu --> 'Fixed Asset Data Entry']"
                End If
            End If
        Else
            If resRow = -1 Then
                If ShowprintView Then
                    strMsg = "You have entered Fixed Assets details without having fixed asset account in the Balance Sheet. However, if fixed asset account exists, then the same is not identified by the program. If fixed asset account exists, then either give ITR links for the fixed asset account or go to 'Edit' menu --> 'Final A/cs Links Options' --> 'View/Edit' --> select fixed assets account --> double click in 'Final A/cs Links' column --> select 'Fixed Assets' from the list." & vbCrLf & "Do you want to continue to see print preview?"
                Else
                    strMsg = "You have entered Fixed Assets details without having fixed asset account in the Balance Sheet. However, if fixed asset account exists, then the same is not identified by the program. If fixed asset account exists, then either give ITR links for the fixed asset account or go to 'Edit' menu --> 'Final A/cs Links Options' --> 'View/Edit' --> select fixed assets account --> double click in 'Final A/cs Links' column --> select 'Fixed Assets' from the list." & vbCrLf & "Still, do you want to export values to excel?"
                End If
            Else
                ' The balance is column 8 minus column 9 of the reserved row, with commas cleared.
                ' It must equal the formula result under Val for the totals to count as matched.
                diffFixedAsset = val_clear_coma(MSFgTrialBal.TextMatrix(resRow, 8)) - val_clear_coma(MSFgTrialBal.TextMatrix(resRow, 9))
                If Val(get_result_from_formula(frmmain.msfg1, "[ADD([MSGETVALF(FixedAssetChart,@1.02.00.00.00.00IN45)],[IF([GETSTR(OR,[GETVALF(@0.01.00.00.00.00IN14)]=Domestic Company|&|[MSGETVALF(FixedAssetChart,@1.00.00.00.00.00IN6)]=1)]=TRUE)?[MSGETVALF(FixedAssetChart,@1.05.00.00.00.00IN45)]:])]")) = Val(diffFixedAsset) Then _
                    fixedAssetMatched = True
                If Not fixedAssetMatched Then
                    If ShowprintView Then
                        strMsg = "The total amount entered in Fixed Assets table doesn't tally with the Fixed Assets balance in the Balance Sheet." & vbCrLf & "Still, do you want to continue to see print preview?" & vbCrLf & vbCrLf & "[Note: To enter details of Fixed Assets, go to 'View' menu -> 'Fixed Asset Data Entry']"
                    Else
                        strMsg = "The total amount entered in Fixed Assets table doesn't tally with the Fixed Assets balance in the Balance Sheet." & vbCrLf & "Still, do you want to export values to excel?" & vbCrLf & vbCrLf & "[Note: To enter details of Fixed Assets, go to 'View' menu -> 'Fixed Asset Data Entry']"
                    End If
                End If
            End If
        End If
        If strMsg <> "" Then
            ' A Yes answer, or no message at all, leaves the return False so the caller goes on.
            If MsgBoxvb6(strMsg, MsgBoxStyle.YesNo + MsgBoxStyle.Question, ProductTitle) = MsgBoxResult.No Then
                ShowFixedAssetSubWindow()
                OpenFixedAssetSWIfNotProper = True
            End If
        End If
        Exit Function
ErrDesc:
        msglog(Err.Description & Space(10) & "OpenFixedAssetSWIfNotProper")
    End Function
    Public Sub mnuInsertLedger_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuInsertLedger.Click
        Dim Index As Integer = mnuInsertLedger.GetIndex(eventSender)
        On Error GoTo ErrDesc
        ' The menu index is resolved to its item, and the item's Tag is passed to the shared
        ' handler.
        mnuInsertLedger_Click_event(CStr(mnuInsertLedger(Index).Tag))
        Exit Sub
ErrDesc:
        msglog(Err.Description & Space(10) & "mnuInsertLedger_Click")
    End Sub

    Private Sub mnuInsertLedger_Click_event(ByRef strtag As String)
        On Error GoTo ErrDesc
        If UnlockWithMsg(Me, 1) = False Then Exit Sub 'unlock without saving
        'Repeating group ledger buzzwords
        If MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 18) = "H" Or IsNormalIndex(MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 11)) = False Or IsProfitLossRow(MSFgTrialBal, MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 11), MSFgTrialBal.Row, True) Then
            If IsProfitLossRow(MSFgTrialBal, MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 11), MSFgTrialBal.Row, True) Then
                If IsTBvertical() Then
                    MsgWelrezo("448", "PLapprEntries", "P&L appropriation")
                Else
                    MsgWelrezo("448", "PLapprEntries", "P&L appropriation entries")
                End If

                SetBackFocus(MSFgTrialBal)
                Exit Sub
            ElseIf UCase(strtag) = "INSRTLEDGERABOVE" Then
                MsgWelrezo("449")
                SetBackFocus(MSFgTrialBal)
                Exit Sub
            End If
        End If
        Select Case UCase(strtag)
            Case "INSRTLEDGERABOVE"
                mnuInsertLedgerAbove_Click()
            Case "INSRTLEDGERBELOW"
                ' Insertion below is refused on rows whose column 21 holds the blank group/ledger
                ' argument set to YES, unless column 18 is "N".
                If Not (getArgColVal("BLNKGRPLDGR", MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 21)) = "YES") Or MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 18) = "N" Then
                    mnuInsertLedgerBelow_Click()
                Else
                    MsgWelrezo("439", "group", "ledger")
                    SetBackFocus(MSFgTrialBal)
                    Exit Sub
                End If
        End Select
        Exit Sub
ErrDesc:
        msglog(Err.Description & Space(10) & "mnuInsertLedger_Click_event")
    End Sub
#End Region

End Class
