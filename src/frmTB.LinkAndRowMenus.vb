' Forwards mouse events from the picL, picT, picR and picB picture boxes to the mouse handlers of
' the MSFgTrialBal grid. It also carries out the menu commands that clear or rebuild the links
' between grid rows and the tree on frmTBMap, and that cut, delete, insert and paste grid rows.
' Data rows start at 8. Column 11 holds a dotted index whose first character names the group to
' recolor, and column 18 holds a row kind of N, Y or H. Most routines raise the shared
' ExitRowColChange flag, and often switch Redraw off, while they edit rows, then put the saved
' values back. Each routine catches its own errors and logs them through MsgLog with its name.
Imports AxWingridCAERPV1.AxWingrid
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports System.Linq
Imports TelvaNix.modFilter
Imports TelvaNix.modFunction
Imports TelvaNix.modFunction3
Imports TelvaNix.modGeneral
Imports TelvaNix.modProcess
Imports TelvaNix.modProcessFormula
Imports TelvaNix.modProcessMapped
Imports TelvaNix.modPublic
Imports TelvaNix.modTB
Partial Friend Class frmTB
    Inherits System.Windows.Forms.Form

#Region "Variables Declarations"
#End Region

#Region "picL_MouseUp(), Routine to invoke MouseUP Event()"
    Private Sub picL_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles picL.MouseUp
        ' Converts the .NET MouseButtons value to the VB6 button code by integer division: Left
        ' (&H100000) gives 1, Right (&H200000) gives 2, Middle (&H400000) gives 4. The modifier
        ' keys are scaled the same way, so Shift, Ctrl and Alt (&H10000, &H20000, &H40000) become
        ' 1, 2 and 4, and Shift+Ctrl gives 3.
        Dim Button As Integer = eventArgs.Button \ &H100000
        Dim Shift As Integer = Control.ModifierKeys \ &H10000
        ' The VB6-style grid handlers expect twips, so the pixel coordinates are converted with
        ' the compatibility helpers before they are forwarded.
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)
        On Error GoTo ErrHandler
        ' Forwards the event as if the mouse-up had happened on MSFgTrialBal, so releasing the
        ' button over this picture box acts like releasing it over the grid; X and Y stay relative
        ' to picL.
        MSFgTrialBal_MouseUpEvent(MSFgTrialBal, New AxwingridCAERPV1.__wingrid_MouseUpEvent(Button, Shift, X, Y))

        Exit Sub
ErrHandler:
        MsgLog(Err().Description + Space(10) + "picL_MouseUp", False, True)
    End Sub
#End Region

#Region "picT_MouseUp(), Routine to invoke MouseUP Event()"
    ''' <summary>
    ''' Same conversion and forwarding as picL_MouseUp; the coordinates are relative to picT, not
    ''' the grid.
    ''' </summary>
    Private Sub picT_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles picT.MouseUp
        Dim Button As Integer = eventArgs.Button \ &H100000
        Dim Shift As Integer = Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)
        On Error GoTo ErrHandler
        MSFgTrialBal_MouseUpEvent(MSFgTrialBal, New AxwingridCAERPV1.__wingrid_MouseUpEvent(Button, Shift, X, Y))
        Exit Sub
ErrHandler:
        MsgLog(Err().Description + Space(10) + "picT_MouseUp", False, True)
    End Sub
#End Region

#Region "picR_MouseUp(), Routine to invoke MouseUP Event()"
    ''' <summary>
    ''' Same conversion and forwarding as picL_MouseUp, with coordinates relative to picR.
    ''' </summary>
    Private Sub picR_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles picR.MouseUp
        Dim Button As Integer = eventArgs.Button \ &H100000
        Dim Shift As Integer = Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)
        On Error GoTo ErrHandler
        MSFgTrialBal_MouseUpEvent(MSFgTrialBal, New AxwingridCAERPV1.__wingrid_MouseUpEvent(Button, Shift, X, Y))
        Exit Sub
ErrHandler:
        MsgLog(Err().Description + Space(10) + "picR_MouseUp", False, True)
    End Sub
#End Region

#Region "picB_MouseMove(), Routine to invoke MouseMOVE() Event"
    ''' <summary>
    ''' Forwards mouse moves to the grid's move handler, using the same button and modifier
    ''' conversion as the mouse-up routines.
    ''' </summary>
    Private Sub picB_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles picB.MouseMove
        Dim Button As Integer = eventArgs.Button \ &H100000
        Dim Shift As Integer = Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)
        On Error GoTo ErrHandler
        MSFgTrialBal_MouseMoveEvent(MSFgTrialBal, New AxwingridCAERPV1.__wingrid_MouseMoveEvent(Button, Shift, X, Y))
        Exit Sub
ErrHandler:
        MsgLog(Err().Description + Space(10) + "picB_MouseDown", False, True)
    End Sub
#End Region

#Region "picR_MouseMove(), Routine to invoke MouseMOVE() Event"
    ''' <summary>
    ''' Same move forwarding as picB_MouseMove, with coordinates relative to picR.
    ''' </summary>
    Private Sub picR_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles picR.MouseMove
        Dim Button As Integer = eventArgs.Button \ &H100000
        Dim Shift As Integer = Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)
        On Error GoTo ErrHandler
        MSFgTrialBal_MouseMoveEvent(MSFgTrialBal, New AxwingridCAERPV1.__wingrid_MouseMoveEvent(Button, Shift, X, Y))
        Exit Sub
ErrHandler:
        MsgLog(Err().Description + Space(10) + "picR_MouseDown", False, True)
    End Sub
#End Region

#Region "delete_linked(ByRef strt As Integer, ByRef ed As Integer),Delete all links of alternate index of income tax to mapped index"

    ''Routine to delete all links of selected alternative Income_Tax index to mapped trial balance index 
    'and remove from Trial Balance entries if index is alternative

    Private Sub delete_linked(ByRef strt As Integer, ByRef ed As Integer)
        ' Unlinks every row from strt to ed. For each row it calls UpdateTBGrd with empty and zero
        ' arguments and clears that row's target index in the frmTBMap tree. Each group touched is
        ' then recolored once, and the grid stays hidden during the loop.
        On Error GoTo ErrHandler
        Dim temp As Integer
        Dim TempIndex As String
        Dim TempArray As String = ""
        Dim TempChar As String

        ExitRowColChange = True
        MSFgTrialBal.Visible = False

        ' The bounds may arrive in either order; 15 and 9 become 9 and 15. Both are ByRef, so the
        ' caller's variables are also swapped and clamped.
        If strt > ed Then
            temp = strt : strt = ed : ed = temp
        End If
        ' Rows 0 to 7 are never unlinked; a start of 3 is raised to 8.
        If strt < 8 Then strt = 8
        For temp = strt To ed
            ' The target index is read before UpdateTBGrd is called on the row, and is then passed
            ' to setMapValue_thisIndx with -1 and an empty value.
            TempIndex = GetTgtIndex_trialBal(temp, MSFgTrialBal)
            UpdateTBGrd(MSFgTrialBal, frmTBMap.MSFgTree, temp, "", 0, False, False, -1, False, False)
            setMapValue_thisIndx(frmTBMap.MSFgTree, MSFgTrialBal, -1, "", TempIndex)
            ' Collects each distinct first character of column 11 into a pipe-separated list; rows
            ' indexed A.1, A.4 and C.2 give "A|C|". An empty index adds nothing, because InStr
            ' with an empty search string returns the start position.
            If InStr(1, TempArray, Mid(MSFgTrialBal.TextMatrix(temp, 11), 1, 1)) <= 0 Then _
            TempArray = TempArray & Mid(MSFgTrialBal.TextMatrix(temp, 11), 1, 1) & "|"
        Next temp

        ' Takes the list apart one entry at a time, so each group is recolored once rather than
        ' once per row.
        While (InStr(1, TempArray, "|") > 0)
            TempChar = Mid(TempArray, 1, InStr(1, TempArray, "|") - 1)
            TempArray = Mid(TempArray, InStr(1, TempArray, "|") + 1)
            colorUnlinked_event(TempChar, False)
        End While

        'varaible frmTB .MSFgTrialBal.Visible set to true

        MSFgTrialBal.Visible = True

        ' The grid is shown and the flag cleared before the selection moves to strt, which is the
        ' lower bound after swapping and clamping.
        ExitRowColChange = False
        MSFgTrialBal.Row = strt

        Exit Sub

ErrHandler:
        MsgLog(Err().Description + Space(10) + "delete_linked", False, True)
    End Sub
#End Region

#Region "mnuDeleteAllLink_Click(Routine to delete all links for the whole Trial Balance Maping"
    ''' <summary>
    ''' Saves the current cell, ExitRowColChange and Redraw, and asks for confirmation. On Yes it
    ''' clears every link through DeleteAllLink, and afterwards it restores all the saved state. All
    ''' groups are recolored even when the user answers No.
    ''' </summary>
    Private Sub mnuDeleteAllLink_Click()
        On Error GoTo ErrHandler
        Dim index As Integer
        Dim indx As Integer
        Dim Temppexitrowcol As Boolean
        index = MSFgTrialBal.Row
        indx = MSFgTrialBal.Col
        Temppexitrowcol = ExitRowColChange
        ExitRowColChange = True
        Dim tempvarible_1 As Boolean
        tempvarible_1 = MSFgTrialBal.Redraw

        MSFgTrialBal.Redraw = False
        If MsgWelrezo("371", "", "", "") = vbYes Then
            DeleteAllLink()
        End If

        'Group color changed for group having all entries unmapped
        colorUnlinked_event("", False)

        ExitRowColChange = Temppexitrowcol

        MSFgTrialBal.Redraw = tempvarible_1

        ' Focus goes back to the grid before Row and Col are set to the saved cell.
        SetBackFocus(MSFgTrialBal)

        MSFgTrialBal.Row = index
        MSFgTrialBal.Col = indx

        Exit Sub

ErrHandler:
        MsgLog(Err().Description + Space(10) + "mnuDeleteAllLink_Click", False, True)

    End Sub
#End Region

#Region "mnuInsertDefLink_Click(Routine to Insert Defalult Linkage Update the End User Mapping)"
    Private Sub mnuInsertDefLink_Click()
        On Error GoTo ErrHandler
        ' After confirmation the steps run in this order: flip the previous-year column toggle if
        ' its menu text reads HidePYStr, remove all links, build the default mapping with
        ' DefaultMaping, then recolor every group.
        If MsgWelrezo("372", "", "", "") = vbYes Then
            If mnuTbViewArray.Item(menu_index(mnuTbViewArray, "SHOWHIDEPYFIG")).Text = HidePYStr Then mnuShowhideOldCol_Click()
            DeleteAllLink()
            DefaultMaping()
            colorUnlinked_event("", False)
        End If
        Exit Sub

ErrHandler:
        MsgLog(Err().Description + Space(10) + "mnuInsertDefLink_Click", False, True)
    End Sub
#End Region

#Region "DeleteAllLink(), Routine to delete all link"
    ''' <summary>
    ''' Walks the rows from 8 and clears the link of each row whose column 15 is not blank. It stops
    ''' at the first row whose column 11 index fails IsNormalIndex, so later rows are left alone
    ''' even if normal ones follow. Redraw and ExitRowColChange are restored on both the normal path
    ''' and the error path, so callers can wrap their own save and restore around it.
    ''' </summary>
    Private Sub DeleteAllLink()
        On Error GoTo ErrHandler
        Dim index As Integer
        Dim tempset As Boolean = MSFgTrialBal.Redraw
        Dim tempexitrowchange As Boolean = ExitRowColChange

        MSFgTrialBal.Redraw = False
        ExitRowColChange = True
        For index = 8 To MSFgTrialBal.Rows - 1
            If IsNormalIndex(MSFgTrialBal.TextMatrix(index, 11)) Then
                If Trim(MSFgTrialBal.TextMatrix(index, 15)) <> "" Then
                    UpdateTBGrd(MSFgTrialBal, frmTBMap.MSFgTree, index, "", 0, False, False, -1, False, False)
                End If
            Else
                Exit For
            End If
        Next index
        MSFgTrialBal.Redraw = tempset
        ExitRowColChange = tempexitrowchange
        Exit Sub
ErrHandler:
        MSFgTrialBal.Redraw = tempset
        ExitRowColChange = tempexitrowchange
        MsgLog(Err().Description + Space(10) + "DeleteAllLink", False, True)

    End Sub
#End Region

#Region "mnucutrow_Click(Routine to cut ledger or group row from FlexGrid)"
    ''' <summary>
    ''' Marks the current row as the cut source and adjusts the paste menu items. When SkipEditMsg
    ''' is True, the question asked before editing is skipped.
    ''' </summary>
    Private Sub mnucutrow_Click(Optional ByRef SkipEditMsg As Boolean = False)
        On Error GoTo ErrHandler
        If SkipEditMsg = False Then
            If AskMessageBeforeEdit(MSFgTrialBal.Row, MSFgTrialBal.Col, "") = False Then Exit Sub
        End If
        'frmTB contain two panel live and preview

        If (TrialBalPermission(MSFgTrialBal, "ALLOWCUT", MSFgTrialBal.Row, MSFgTrialBal.Col, False)) And Not MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 18) = "H" Then
            ' A row with an index that is not normal returns silently, leaving the menus and
            ' ShiftRow unchanged.
            If Not IsNormalIndex(MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 11)) Then Exit Sub
            ' Both paste items are hidden first, then at most one is shown: group paste when the
            ' cut-ledger item is unavailable, otherwise ledger paste when the cut-group item is
            ' unavailable.
            mnuTbEditArray.Item(menu_index(mnuTbEditArray, "INSERT&PASTEGROUP")).Visible = False
            mnuTbEditArray.Item(menu_index(mnuTbEditArray, "INSERT&PASTELEDGER")).Visible = False
            If Not mnuTbEditArray.Item(menu_index(mnuTbEditArray, "CUTLDGR")).Available Then
                mnuTbEditArray.Item(menu_index(mnuTbEditArray, "INSERT&PASTEGROUP")).Visible = True
            Else
                If Not mnuTbEditArray.Item(menu_index(mnuTbEditArray, "CUTGROUP")).Available Then
                    mnuTbEditArray.Item(menu_index(mnuTbEditArray, "INSERT&PASTELEDGER")).Visible = True
                End If
            End If
            ' ShiftRow and ShiftIndex are form-level fields that record the cut source; no row is
            ' removed from the grid here.
            ShiftRow = MSFgTrialBal.Row
            ShiftIndex = MSFgTrialBal.TextMatrix(ShiftRow, 11)
        Else
            MsgWelrezo("330", "renamed", "cut", "")
            MSFgTrialBal.Focus()
        End If

        Exit Sub

ErrHandler:
        MsgLog(Err().Description + Space(10) + "mnucutrow_Click", False, True)
    End Sub
#End Region

#Region "mnudeleterow_Click(Delete Ledger after insert into filter else delete record from fixedGrid )"
    ''' <summary>
    ''' Deletes the current ledger row, or a whole group block, after the permission,
    ''' adjustment-entry and confirmation checks. It then recalculates the totals and refreshes the
    ''' mapping and colors. The earlier ExitRowColChange value is kept in temp and put back on the
    ''' normal path and the error path.
    ''' </summary>
    Private Sub mnudeleterow_Click()
        On Error GoTo ErrHandler

        Dim Counter As Integer
        Dim i As Integer
        Dim GrpLdgrs As String
        Dim AdjEntry As Boolean
        Dim TrialBalEditIfWrong As String = ""
        Dim msg As Integer = 0
        If AskMessageBeforeEdit(MSFgTrialBal.Row, MSFgTrialBal.Col, "") = False Then Exit Sub
        Dim temp As Boolean
        temp = ExitRowColChange
        ExitRowColChange = True
        'frmTB contain two panel live and preview
        If TrialBalPermission(MSFgTrialBal, "ISEDITABLE", MSFgTrialBal.Row, MSFgTrialBal.Col, True) Then
            Counter = MSFgTrialBal.Row
            GrpLdgrs = MSFgTrialBal.TextMatrix(Counter, 11)
            'extra added to remove group (length of Group)
            If getArgColVal("BLNKGRPLDGR", MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 21)) <> "YES" Then
                'if normal index then check adjentry else on normal indexes present of normal indexes or not
                If MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 18) = "N" Then
                    ' A row of kind N is checked on its own against the adjustment entries, using
                    ' its column 4 value.
                    AdjEntry = LedgerPresentInAdjustEntry(MSFgTrialBal.TextMatrix(Counter, 4), Counter)
                    TrialBalEditIfWrong = "As there is an adjustment entry for this ledger, You cannot delete this ledger."
                ElseIf MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 18) = "Y" Then
                    ' A row of kind Y covers itself and every following row whose index starts
                    ' with its own; for group B the loop checks B, B.1 and B.2, and stops at C or
                    ' at the first ledger that has an adjustment entry.
                    While (Mid(MSFgTrialBal.TextMatrix(Counter, 11), 1, Len(GrpLdgrs)) = GrpLdgrs)
                        AdjEntry = LedgerPresentInAdjustEntry(MSFgTrialBal.TextMatrix(Counter, 4), Counter)
                        If AdjEntry Then Exit While
                        Counter = Counter + 1
                    End While
                    TrialBalEditIfWrong = "You have passed adjustment entry for one of the ledgers in the selected group; hence, to delete the group, please first delete the corresponding adjustment entry."
                ElseIf MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 18) = "H" Then
                    ' Rows of kind H are refused with a message, and focus returns to the grid.
                    MsgWelrezo("328", "renamed", "deleted", "")
                    SetBackFocus(MSFgTrialBal)
                    Exit Sub
                End If
            End If
            If Not AdjEntry Then
                ' When column 8 or 9 holds an amount, only a notice is shown and msg stays 0, so
                ' nothing is deleted below.
                If (Trim((MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 8))) <> "" Or Trim((MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 9))) <> "") Then
                    If MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 18) = "N" Then
                        MsgWelrezo("376", "Ledger", "Ledger", "")
                    ElseIf MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 18) = "Y" Then
                        MsgWelrezo("376", "Ledger", "Group", "")
                    End If
                ElseIf Trim((MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 8))) = "" And Trim((MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 9))) = "" And Trim((MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 1))) = "" And Trim((MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 2))) = "" Then
                    If MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 18) = "N" Then
                        msg = MsgWelrezo("378", "Ledger", "Ledger", "")
                    ElseIf MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 18) = "Y" Then
                        msg = MsgWelrezo("378", "Ledger", "Group", "")
                    End If
                ElseIf Trim((MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 8))) = "" And Trim((MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 9))) = "" And (Trim((MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 1))) <> "" Or Trim((MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 2))) <> "") Then
                    If MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 18) = "N" Then
                        msg = MsgWelrezo("380", "Ledger | Replace", "Ledger |" & Replace(ShowPYStr, "&", ""), "")
                    ElseIf MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 18) = "Y" Then
                        msg = MsgWelrezo("380", "Ledger | Replace", "Group |" & Replace(ShowPYStr, "&", ""), "")
                    End If
                End If
                ' Only a Yes answer deletes; msg stays 0 on every other path.
                If msg = vbYes Then
                    Dim ItemName As String
                    ItemName = MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 15)
                    GrpLdgrs = MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 11)
                    If MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 18) = "N" Then
                        ' A ledger row is removed alone; if column 26 is visible, LoadParentGrid
                        ' is set to 1.
                        MSFgTrialBal.RemoveItem(MSFgTrialBal.Row)
                        If MSFgTrialBal.ColWidth(26) > 0 Then LoadParentGrid = 1
                    ElseIf MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 18) = "Y" Then
                        Counter = MSFgTrialBal.Row
                        GrpLdgrs = MSFgTrialBal.TextMatrix(Counter, 11)
                        ' Keeps removing the row at the same position while the row that slides up
                        ' still starts with the group index, so the whole block goes; Counter ends
                        ' on the row that followed the group.
                        While (Mid(MSFgTrialBal.TextMatrix(Counter, 11), 1, Len(GrpLdgrs)) = GrpLdgrs)
                            MSFgTrialBal.RemoveItem(Counter)
                        End While
                        If MSFgTrialBal.ColWidth(26) > 0 Then LoadParentGrid = 1
                    End If
                    'System Total
                    msfgroundoff.Cols = 2
                    'total with alt indexes
                    filling_msfgroundoff(0, 0, GrpLdgrs, True, False)

                    'Live Old and preview Old
                    trial_msfgroundoff(MSFgTrialBal, RoundOffToRs, False)
                    'Live New and preview New
                    trial_msfgroundoff(MSFgTrialBal, RoundOffToRs, True)
                    'Total Old/New of Live and preview + System Total
                    trailbal_total(MSFgTrialBal, False)
                    'Total Y.R.C.H
                    OldTotalYRCH(MSFgTrialBal)
                    'Mapped Ledger
                    setMapValue_thisIndx(frmTBMap.MSFgTree, MSFgTrialBal, -1, "", ItemName)
                    ' Before this loop the steps run in a fixed order: round-off grid, old figures
                    ' then new figures, grand totals, YRCH totals, then the tree mapping is
                    ' cleared for the item name taken from column 15. Columns 8 and 9 are then
                    ' re-formatted for every data row.
                    For i = 8 To MSFgTrialBal.Rows - 1
                        MSFgTrialBal.TextMatrix(i, 8) = CheckForDecimal(MSFgTrialBal.TextMatrix(i, 8), False, "")
                        MSFgTrialBal.TextMatrix(i, 9) = CheckForDecimal(MSFgTrialBal.TextMatrix(i, 9), False, "")
                    Next i
                    ' Only the deleted row's group, taken as the first character of its index, is
                    ' recolored.
                    colorUnlinked_event(Mid(GrpLdgrs, 1, 1), False)
                End If
            Else
                ' Shown when an adjustment entry blocked the deletion; the message was chosen
                ' earlier to match a ledger or a group.
                MsgBoxvb6(TrialBalEditIfWrong, MsgBoxStyle.Information, ProductTitle)
            End If
            ' The row becomes Counter, which depends on the path: unchanged for a ledger, or moved
            ' by the scan or the removal loop for a group.
            MSFgTrialBal.Row = Counter
        Else
            MsgWelrezo("330", "renamed", "deleted", "")
        End If
        ExitRowColChange = temp
        MSFgTrialBal.Focus()

        Exit Sub
ErrHandler:
        ExitRowColChange = temp
        MsgLog(Err().Description + Space(10) + "mnudeleterow_Click", False, True)
    End Sub
#End Region

#Region "mnuInsertLedgerBelow_Click(User Defined Intry into ledger)"
    Private Sub mnuInsertLedgerBelow_Click()
        On Error GoTo ErrHandler
        ' Asks before editing, then inserts through ToInsertLedger with False as its second
        ' argument, and gives focus back to the grid.
        If AskMessageBeforeEdit(MSFgTrialBal.Row, MSFgTrialBal.Col, "") = False Then Exit Sub
        ToInsertLedger(MSFgTrialBal, False)
        MSFgTrialBal.Focus()
        Exit Sub

ErrHandler:
        MsgLog(Err().Description + Space(10) + "mnuInsertLedgerBelow_Click", False, True)
    End Sub
#End Region

#Region "mnuPasterow_Click(Paste The row to invoke macro tb_paste)"
    Private Sub mnuPasterow_Click()

        On Error GoTo ErrHandler
        ' Passes the whole paste to PasteRowTB with every flag False, zero and Nothing.
        PasteRowTB(False, False, False, 0, False, Nothing)
        Exit Sub
ErrHandler:
        MsgLog(Err().Description + Space(10) + "mnuPasterow_Click", False, True)
    End Sub
#End Region

#Region "ReturnIndexIfSameGroup(TempOriginal As String ,TempNewIndex As String)"
    ''' <summary>
    ''' Replaces TempNewIndex with TempOriginal when both have the same parent, meaning the text up
    ''' to and including the last dot. For A.2.5 and A.2.9 both parents are A.2., so TempNewIndex
    ''' becomes A.2.5; A.3.1 keeps its value. An index with no dot is compared whole, so it only
    ''' matches an identical string.
    ''' </summary>
    Private Sub ReturnIndexIfSameGroup(ByVal TempOriginal As String, ByRef TempNewIndex As String)
        On Error GoTo ErrHandler
        Dim pDash1 As String
        Dim pDash2 As String
        pDash1 = TempOriginal
        pDash2 = TempNewIndex
        If InStr(1, pDash1, ".") > 0 Then pDash1 = Mid(pDash1, 1, InStrRev(pDash1, "."))
        If InStr(1, pDash2, ".") > 0 Then pDash2 = Mid(pDash2, 1, InStrRev(pDash2, "."))
        If pDash1 = pDash2 Then TempNewIndex = TempOriginal
        Exit Sub
ErrHandler:
        MsgLog(Err().Description + Space(10) + "ReturnIndexIfSameGroup", False, True)
    End Sub
#End Region

End Class
