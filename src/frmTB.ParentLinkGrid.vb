' Code behind the trial-balance form's parent-link picker, a second grid used to move a ledger or
' group under another group, plus helpers for totals and formulas. LoadParentLinkGrid mirrors the
' trial-balance grid row for row, so a row number picked in MsfgParentLink addresses the same row
' in MSFgTrialBal. ShowTreeViewClick and BackFrmParentView toggle the tree view by swapping the
' widths of columns 4 and 6. They also add or remove a "#VIEW$1|" tag in frmmain.msfg1 cell
' (1,27). Column 21 holds "#KEY$VALUE|" tags read through getArgColVal, and column 26 holds each
' row's parent name, kept by FillParent and RenameGrpNameInParentlink.
Option Strict Off
Option Explicit On
Imports wingridCAERPV1
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports Scripting
Imports Microsoft.VisualBasic.Compatibility
Imports System.Data.OleDb
Imports ADODB

Partial Friend Class frmTB
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sums column BSMainamtCol1 into total for rows strt_sec..end_sec whose BSTBIndexCol1 is not
    ''' blank, and adds BSPrevAmtCol1 into PYTotalVal. total is reset to 0 but PYTotalVal is not, so
    ''' the caller must clear it. A strt_sec of 0 leaves total at "0". Example: main amounts 100 and
    ''' 50 give total 150.
    ''' </summary>
    Private Sub BS_total(ByRef strt_sec As Integer, ByRef end_sec As Integer, ByRef total As String, ByRef PYTotalVal As String)
        On Error GoTo err_

        Dim IntermVal As Double, i As Integer, ITR_ind As Integer, ArgSecondCol As String

        total = 0

        If Not strt_sec = 0 Then
            For ITR_ind = strt_sec To end_sec
                If Not MsfgBS.get_TextMatrix(ITR_ind, BSTBIndexCol1) = "" Then
                    total = total + Val(MsfgBS.get_TextMatrix(ITR_ind, BSMainamtCol1))
                    ' Rows tagged with AvoidTotalArg still count toward total but are left out of
                    ' the previous-year figure.
                    If Trim(getArgColVal(AvoidTotalArg, MsfgBS.get_TextMatrix(ITR_ind, BSArgCol1))) = "" Then
                        ArgSecondCol = "NEGATE"
                        ' A NEGATE tag of YES subtracts the row: a previous amount of 30 adds -30.
                        If getArgColVal(ArgSecondCol, MsfgBS.get_TextMatrix(ITR_ind, BSArgCol1)) = "YES" Then
                            IntermVal = -1 * Val(MsfgBS.get_TextMatrix(ITR_ind, BSPrevAmtCol1))
                        Else
                            IntermVal = Val(MsfgBS.get_TextMatrix(ITR_ind, BSPrevAmtCol1))
                        End If
                        PYTotalVal = Val(PYTotalVal) + IntermVal
                    End If
                End If
            Next
        End If
        Exit Sub
err_:
        msglog(Err.Description & Space(10) & "BS_total", False, True)
    End Sub
    ''' <summary>
    ''' Each VALOF(name) becomes the signed value from the first row in start_row..End_row whose
    ''' description matches name, ignoring case and spaces. VALNOF gives the negated value. An
    ''' End_row of 0 means the last row. Any error, such as a call with no closing parenthesis, is
    ''' only logged.
    ''' </summary>
    Private Sub ReplaceValOfFunction(ByRef strFormula As String, ByVal DescCol As Integer, ByRef ValCol As Integer, ByRef msfg As AxwingridCAERPV1.Axwingrid, Optional ByRef start_row As Integer = 0, Optional ByRef End_row As Integer = 0)
        '---- This function will search for VALOF in the formulae string & replace it with the correct value. Parameters passed are - 
        '1) Formula string #Note - Here the formula string must contain a string like VALOF(DESCRIPTION of sel indexsubdivsion or sub-subdivision or splitup
        '2) Desc col of the given msfg & 3) ValCol of given msfg

        Dim valoffActivePos As Integer
        Dim FuncKeyword As String
        Dim ret_val As Double
        Dim sign As Integer
        Dim i As Integer
        On Error GoTo err_
        FuncKeyword = ""
        If End_row = 0 Then End_row = msfg.Rows - 1
        ' VALOF( is never found inside VALNOF(, because of the N, so the two passes do not
        ' overlap.
        For i = 1 To 2 'loop for VALOF & VALNOF(negative of valof)
            If i = 1 Then
                FuncKeyword = "VALOF("
                sign = 1
            ElseIf i = 2 Then
                FuncKeyword = "VALNOF("
                sign = -1
            End If


            ' Each pass rewrites the string, so the loop repeats until no call of the current
            ' keyword remains.
            While InStr(1, strFormula, FuncKeyword, CompareMethod.Text) > 0

                Dim Founded As Boolean
                Founded = False
                valoffActivePos = InStr(1, strFormula, FuncKeyword, Microsoft.VisualBasic.CompareMethod.Text) + Len(FuncKeyword)

                Dim FoundedRow As Integer
                Dim argument As String
                ' The argument runs up to the first ")" after the keyword, so a name that contains
                ' ")" is cut short.
                argument = Mid(strFormula, valoffActivePos, InStr(valoffActivePos, strFormula, ")", Microsoft.VisualBasic.CompareMethod.Binary) - valoffActivePos)
                For FoundedRow = start_row To End_row
                    If UCase(Trim(msfg.get_TextMatrix(FoundedRow, DescCol))) = UCase(Trim(argument)) Then
                        ' A matching row with a blank value is passed over, and the search moves
                        ' on to later rows with the same description.
                        If Not Trim(msfg.get_TextMatrix(FoundedRow, ValCol)) = "" Then
                            ret_val = sign * CDbl(val_clear_coma(Trim(msfg.get_TextMatrix(FoundedRow, ValCol))))
                            ' The splice also drops one character before the keyword and one after
                            ' the ")". Example: "X+(VALOF(Cash))" with Cash = 500 gives "X+500". A
                            ' keyword at the very start makes the left Mid length negative, which
                            ' raises an error.
                            strFormula = Mid(strFormula, 1, InStr(1, strFormula, FuncKeyword, Microsoft.VisualBasic.CompareMethod.Text) - 2) & ret_val & Mid(strFormula, InStr(valoffActivePos, strFormula, ")", Microsoft.VisualBasic.CompareMethod.Binary) + 2)
                            Founded = True
                            Exit For
                        End If
                    End If
                Next FoundedRow

                ' When no row supplies a value, the call and its two surrounding characters become
                ' "0".
                If Founded = False Then
                    strFormula = Mid(strFormula, 1, InStr(1, strFormula, FuncKeyword, Microsoft.VisualBasic.CompareMethod.Text) - 2) & "0" & Mid(strFormula, InStr(valoffActivePos, strFormula, ")", Microsoft.VisualBasic.CompareMethod.Binary) + 2)
                End If
            End While
        Next
        Exit Sub

err_:
        msglog(Err.Description & Space(10) & "ReplaceValOfFunction", False, True)
    End Sub
    ''' <summary>
    ''' Returns True when CurResName matches, ignoring case and outer spaces, any entry of the
    ''' "///"-separated AllResNames. It returns False for a blank list or when nothing matches.
    ''' </summary>
    Private Function AvoidCurrentReservedName(ByVal CurResName As String, ByVal AllResNames As String) As Boolean

        Dim splitdname() As String, last_ind As Integer, splt_ind As Integer
        On Error GoTo err_
        If Trim(AllResNames) = "" Then
            Exit Function
        End If
        splitdname = Split(AllResNames, "///")
        If AllResNames = "" Then
            last_ind = -1
        Else
            last_ind = UBound(splitdname)
        End If
        For splt_ind = 0 To last_ind
            If UCase(Trim(splitdname(splt_ind))) = UCase(Trim(CurResName)) Then
                AvoidCurrentReservedName = True
                Exit Function
            End If
        Next
        Exit Function
err_:
        msglog(Err.Description & Space(10) & "AvoidCurrentReservedName", False, True)
    End Function
    ''' <summary>
    ''' Toggles the tree view: hidden becomes shown, and shown goes back through BackFrmParentView.
    ''' </summary>
    Private Sub ShowTreeViewClick()
        On Error GoTo err_
        Dim cumulative_height As Double, redraw As Boolean, Temprow As Integer

        mnuviewall_Click()

        '----- If the treeview is hidden, then show it.
        If MSFgTrialBal.get_ColWidth(4) = 0 Then
            mnuTbViewArray(menu_index(mnuTbViewArray, "TREEVIEW")).Text = "Show &Tree View"
            ' Records the tree-view state in frmmain.msfg1 so that BackFrmParentView can remove it
            ' later.
            frmmain.msfg1.set_TextMatrix(1, 27, frmmain.msfg1.get_TextMatrix(1, 27) & "#VIEW$1|")

            '----- If the treeview is visible, then hide it.
        ElseIf MSFgTrialBal.get_ColWidth(4) > 0 Then
            BackFrmParentView()
            Exit Sub
        End If


        redraw = MSFgTrialBal.Redraw
        ' Redraw is suspended while column widths and rows change, then restored to its earlier
        ' value.
        MSFgTrialBal.Redraw = False
        '------ Show the parent-link grid.
        If MSFgTrialBal.get_ColWidth(4) = 0 Then
            mnuTbEditArray_Click(mnuTbEditArray(menu_index(mnuTbEditArray, "PARENTLINK")), New System.EventArgs())
            ' Column 4 takes over column 6's width and column 6 collapses; BackFrmParentView
            ' reverses this swap.
            MSFgTrialBal.set_ColWidth(4, MSFgTrialBal.get_ColWidth(6))
            MSFgTrialBal.set_ColWidth(6, 0)
            AddOrUnHideBlnkLed()

        End If
        mnuLdgr_Click()
        MSFgTrialBal.Redraw = redraw


        MSFgTrialBal.Row = 8

        cumulative_height = MSFgTrialBal.CellTop

        Exit Sub
err_:
        msglog(Err.Description & Space(10) & "ShowTreeViewClick", False, True)
    End Sub
    ''' <summary>
    ''' Moves the current trial-balance row under the group chosen in the picker. The picker row
    ''' number is used directly as a trial-balance row, which relies on LoadParentLinkGrid copying
    ''' rows one for one.
    ''' </summary>
    Private Sub MsfgParentLink_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MsfgParentLink.DblClick
        On Error GoTo err_
        Dim PLGrpRow As Integer
        Dim TBGrpRow As Integer



        ' The picker is hidden first, so every exit below leaves it closed.
        MsfgParentLink.Visible = False

        '----- Prevent vertical movement upward in the grid.
        If MsfgParentLink.Row < 8 Then Exit Sub

        '------ Prevent insertion of the same group inside itself.
        If (GetParentRow(MSFgTrialBal, (MSFgTrialBal.Row), 8) = MsfgParentLink.Row) Then Exit Sub

        '----- Avoid the issue with the P&L appropriation row.
        If IsProfitLossRow(MSFgTrialBal, MSFgTrialBal.get_TextMatrix(MsfgParentLink.Row, 11), (MsfgParentLink.Row), False) Then
            ' Only the wording of message 429 differs between the vertical and horizontal layouts.
            If IsTBvertical Then
                MsgWelrezo("429", "link | PLapprEntries", MSFgTrialBal.get_TextMatrix(MSFgTrialBal.Row, 4) & "|" & "P&L appropriation", "")
            Else
                MsgWelrezo("429", "link | PLapprEntries", MSFgTrialBal.get_TextMatrix(MSFgTrialBal.Row, 4) & "|" & "P&L appropriation entries", "")
            End If
            SetBackFocus(MSFgTrialBal)
            Exit Sub
        End If

        '-----  Check if the selected row is an item or not.
        If MSFgTrialBal.get_TextMatrix(MSFgTrialBal.Row, 18) = "N" Then

            'Ledger
            Call mnuTbEditArray_Click_event("CUTLDGR") 'cut that ledger
            ' The row must be moved to the target before pasting, because the paste acts at the
            ' current row.
            MSFgTrialBal.Row = MsfgParentLink.Row
            Call mnuTbEditArray_Click_event("INSERT&PASTELEDGER") 'paste at that level ^
        ElseIf MSFgTrialBal.get_TextMatrix(MSFgTrialBal.Row, 18) = "Y" Then
            'Group
            If Not MSFgTrialBal.get_TextMatrix(MSFgTrialBal.Row, 19) = "" Then
                TBGrpRow = GetParentRow(MSFgTrialBal, (MSFgTrialBal.Row), 8)
                MsgWelrezo("395", "group | link", "group |" & MSFgTrialBal.get_TextMatrix(TBGrpRow, 4), "")
                Exit Sub
            Else
                Call mnuTbEditArray_Click_event("CUTGROUP") 'cut that group
                MSFgTrialBal.Row = MsfgParentLink.Row
                Call PasteRowTB(True, False, False, 0, False, Nothing)
            End If
        End If
        ' ShiftRow and ShiftIndex are cleared only after a move is attempted; the early exits
        ' leave them untouched.
        ShiftRow = 0
        ShiftIndex = ""
        Exit Sub
err_:
        msglog(Err.Description & Space(10) & "MsfgParentLink_DblClick", False, True)
    End Sub
    Private Sub MsfgParentLink_KeyDownEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_KeyDownEvent) Handles MsfgParentLink.KeyDownEvent
        On Error GoTo err_
        If lblgtooltip.Visible = True Then lblgtooltip.Visible = False
        ' FormKeyDownEvent sees the key first; when it sets keyCode to 0, the key counts as
        ' handled.
        FormKeyDownEvent(eventArgs.keyCode, eventArgs.shift)

        If eventArgs.keyCode = 0 Then Exit Sub

        If eventArgs.keyCode = System.Windows.Forms.Keys.Escape Then                       '-----27 is the key code of Escape key
            MSFgTrialBal.Focus()
            MsfgParentLink.Visible = False
        ElseIf eventArgs.keyCode = System.Windows.Forms.Keys.Enter Then                  '----- 13 is the key code of Enter Key
            ' Enter commits the highlighted row exactly as a double-click does.
            MsfgParentLink_DblClick(MsfgParentLink, New System.EventArgs())
        End If
        Exit Sub
err_:
        msglog(Err.Description & Space(10) & "MsfgParentLink_KeyDown", False, True)
    End Sub
    Private Sub MsfgParentLink_KeyPressEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_KeyPressEvent) Handles MsfgParentLink.KeyPressEvent
        On Error GoTo err_
        Dim CumulativeHeight As Double

        ' The typed character and column 4 are passed to SetGridCharRow.
        SetGridCharRow(MsfgParentLink, 4, eventArgs.keyAscii, True)
        CumulativeHeight = MsfgParentLink.CellTop
        Exit Sub
err_:
        msglog(Err.Description & Space(10) & "MsfgParentLink_KeyPress", False, True)
    End Sub
    ''' <summary>
    ''' Only forwards the key to FormKeyUpEvent; the check after it has no further effect.
    ''' </summary>
    Private Sub MsfgParentLink_KeyUpEvent(ByVal sender As System.Object, ByVal e As AxwingridCAERPV1.__wingrid_KeyUpEvent) Handles MsfgParentLink.KeyUpEvent
        On Error GoTo err_
        FormKeyUpEvent(e.keyCode, e.shift)
        If e.keyCode = 0 Then
            Exit Sub
        End If
        Exit Sub
err_:
        msglog(Err.Description & Space(10) & "MSFgParentLink_KeyUpEvent", False, True)
    End Sub
    Private Sub MsfgParentLink_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MsfgParentLink.Leave
        On Error GoTo err_
        ' Losing focus closes the picker, so it stays only while in use.
        MsfgParentLink.Visible = False
        Exit Sub
err_:
        msglog(Err.Description & Space(10) & "MsfgParentLink_LostFocus", False, True)
    End Sub
    Private Sub MsfgParentLink_MouseDownEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_MouseDownEvent) Handles MsfgParentLink.MouseDownEvent
        On Error GoTo err_
        ' Only clicks in column 6, the tree description column, reach the tree mouse handler.
        If MsfgParentLink.Col = 6 Then
            TreeMousedownEvent(MsfgParentLink, eventArgs.x, eventArgs.y, 0)
        End If
        Exit Sub
err_:
        msglog(Err.Description & Space(10) & "MsfgParentLink_MouseDown", False, True)
    End Sub

    Private Sub MsfgParentLink_RowColChange(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MsfgParentLink.RowColChange
        On Error GoTo err_

        ' Setting Col below raises this event again; the flag makes that second call clear itself
        ' and return, so the redirect cannot loop.
        If HaltRowColChange = 1 Then
            HaltRowColChange = 0
            Exit Sub
        End If
        ' Columns 5 and 7 are never left current: the tree handler runs, then the cursor goes to
        ' column 6.
        If MsfgParentLink.Col = 5 Or MsfgParentLink.Col = 7 Then
            HaltRowColChange = 1
            Call TreeRowColChangeEvent(MsfgParentLink, 0, "")
            MsfgParentLink.Col = 6
        End If
        Exit Sub
err_:
        msglog(Err.Description & Space(10) & "MsfgParentLink_RowColChange", False, True)
    End Sub

    ''' <summary>
    ''' Rebuilds the picker from the trial balance. Groups with a normal index stay visible, and the
    ''' other rows are tagged hidden before the tree levels are set.
    ''' </summary>
    Private Sub LoadParentLinkGrid()
        '------ Created: 01/06/2005

        On Error GoTo err_

        Dim GriAddRow As Integer, GridAddCol As Integer
        Dim TBCaption As String
        ' Sizing to zero first discards the old cells before the grid is resized to match.
        MsfgParentLink.Rows = 0
        MsfgParentLink.Cols = 0


        '------ Copy the trial balance values to the parent link grid.
        MsfgParentLink.Rows = MSFgTrialBal.Rows
        MsfgParentLink.Cols = MSFgTrialBal.Cols
        MsfgParentLink.set_ColAlignment(6, wingridCAERPV1.FlexAlignmentConstants.flexAlignLeftCenter)

        ' Header rows 0 to 7 are copied in full. Every column width is set to 0, so only the tree
        ' drawing shows.
        For GriAddRow = 0 To 7
            For GridAddCol = 0 To MSFgTrialBal.Cols - 1
                MsfgParentLink.set_TextMatrix(GriAddRow, GridAddCol, MSFgTrialBal.get_TextMatrix(GriAddRow, GridAddCol))
                MsfgParentLink.set_ColWidth(GridAddCol, 0)
            Next
        Next


        '------ Fill the parent link grid with required columns.
        For GriAddRow = 8 To MSFgTrialBal.Rows - 1
            MsfgParentLink.set_TextMatrix(GriAddRow, 4, MSFgTrialBal.get_TextMatrix(GriAddRow, 4))
            MsfgParentLink.set_TextMatrix(GriAddRow, 11, MSFgTrialBal.get_TextMatrix(GriAddRow, 11))
            MsfgParentLink.set_TextMatrix(GriAddRow, 18, MSFgTrialBal.get_TextMatrix(GriAddRow, 18))
            MsfgParentLink.set_TextMatrix(GriAddRow, 21, MSFgTrialBal.get_TextMatrix(GriAddRow, 21))
        Next


        Call UpdateTreeView(MsfgParentLink, 8, 0, False)
        ' The loop also tests header rows. The InStr checks keep "#HIDE$YES|" from being added
        ' twice.
        For GriAddRow = 0 To MsfgParentLink.Rows - 1

            If Not IsNormalIndex(MsfgParentLink.get_TextMatrix(GriAddRow, 11)) Then

                If InStr(1, MsfgParentLink.get_TextMatrix(GriAddRow, 21), "#HIDE$YES|", CompareMethod.Binary) = 0 Then
                    MsfgParentLink.set_TextMatrix(GriAddRow, 21, MsfgParentLink.get_TextMatrix(GriAddRow, 21) & "#HIDE$YES|")

                End If

            ElseIf MsfgParentLink.get_TextMatrix(GriAddRow, 18) = "N" Then

                If InStr(1, MsfgParentLink.get_TextMatrix(GriAddRow, 21), "#HIDE$YES|", CompareMethod.Binary) = 0 Then
                    MsfgParentLink.set_TextMatrix(GriAddRow, 21, MsfgParentLink.get_TextMatrix(GriAddRow, 21) & "#HIDE$YES|")

                End If

            ElseIf MsfgParentLink.get_TextMatrix(GriAddRow, 18) = "Y" Then

                ' Blank groups made by InsertRowAndFillDetailsInTB carry BLNKGRPLDGR$YES and are
                ' kept out of the picker.
                TBCaption = "BLNKGRPLDGR"

                If getArgColVal(TBCaption, MsfgParentLink.get_TextMatrix(GriAddRow, 21)) = "YES" Then

                    If InStr(1, MsfgParentLink.get_TextMatrix(GriAddRow, 21), "#HIDE$YES|", CompareMethod.Binary) = 0 Then
                        MsfgParentLink.set_TextMatrix(GriAddRow, 21, MsfgParentLink.get_TextMatrix(GriAddRow, 21) & "#HIDE$YES|")

                    End If
                End If

            End If
        Next

        Call setTreeLevel(-1, MsfgParentLink, 0)
        ' Cleared here; InsertRowAndFillDetailsInTB sets it to 1 when it fills a parent name in
        ' column 26.
        LoadParentGrid = 0    '''''''''---Filter VAriable  
        Exit Sub
err_:
        msglog(Err.Description & Space(10) & "LoadParentLinkGrid", False, True)
    End Sub
    ''' <summary>
    ''' Inserts an empty row at RowNumber and fills its description (3, copied to tree column 6),
    ''' group nature (20), index (11) and group flag (18). The flag is "Y" unless IsLedger is set.
    ''' </summary>
    Private Sub InsertRowAndFillDetailsInTB(ByRef msfgTB As AxwingridCAERPV1.Axwingrid, ByVal RowNumber As Integer, ByVal TempSpace As String, ByVal TempGroupNature As String, ByVal tempIndex As String, ByVal IsLedger As Boolean, Optional ByVal AvoidDesignChange As Boolean = False)

        On Error GoTo err_
        Dim ShowItemAfterWriter As String
        If IsLedger = False Then
            ShowItemAfterWriter = "Y"
        Else
            ShowItemAfterWriter = "N"
        End If

        msfgTB.AddItem("", RowNumber)
        msfgTB.set_RowHeight(RowNumber, rowheight)
        msfgTB.set_TextMatrix(RowNumber, 3, TempSpace)   'Temporary Description
        msfgTB.set_TextMatrix(RowNumber, 20, TempGroupNature)         'Group Nature
        msfgTB.set_TextMatrix(RowNumber, 11, tempIndex)         'Temporary Index
        msfgTB.set_TextMatrix(RowNumber, 18, ShowItemAfterWriter)         'Temporary Show Item,Link Ledger tag & Link caption
        msfgTB.set_TextMatrix(RowNumber, 6, msfgTB.get_TextMatrix(RowNumber, 3))  'Temporary Tree Description

        ' The grids are compared by name. Only the trial balance gets a parent name and the
        ' BLNKGRPLDGR tag that hides the row from the picker.
        If getGridname(msfgTB) = getGridname(MSFgTrialBal) Then
            If MSFgTrialBal.get_ColWidth(26) > 0 Then
                ' The parent name is filled only while column 26 is visible, and is read from the
                ' name column of the parent row.
                msfgTB.set_TextMatrix(RowNumber, 26, msfgTB.get_TextMatrix(GetParentRow(msfgTB, RowNumber, 8), 4))
                LoadParentGrid = 1
            End If
            msfgTB.set_TextMatrix(RowNumber, 21, msfgTB.get_TextMatrix(RowNumber, 21) & "#BLNKGRPLDGR$YES|")
        End If

        '------ Do the required dot design changes at the relevant row.
        If AvoidDesignChange = False Then
            If getGridname(msfgTB) = getGridname(MSFgTrialBal) Then
                trailbal_appearence((RowNumber), False)
            End If
        End If

        ' FillStockArg runs on the new row alone, with the same start and end row.
        FillStockArg(msfgTB, RowNumber, RowNumber, False)

        Exit Sub

err_:
        msglog(Err.Description & Space(10) & "InsertRowAndFillDetails", False, True)
    End Sub

    ''' <summary>
    ''' Reverses ShowTreeViewClick: it restores column 6's width from column 4 and collapses column
    ''' 4. It resets the menu caption and removes the "#VIEW$1|" tag.
    ''' </summary>
    Public Sub BackFrmParentView()
        '----- Created: 06 Jan 2006.
        '------ Purpose -  To hide the parent-link grid from screen.
        On Error GoTo err_
        Dim cumulative_height As Double
        MSFgTrialBal.set_ColWidth(6, MSFgTrialBal.get_ColWidth(4))
        MSFgTrialBal.set_ColWidth(4, 0)


        '----- Change the menu caption.
        mnuviewall_Click()

        ' When column 10 is collapsed, the VIEWITRLINKS menu action is run.
        If MSFgTrialBal.get_ColWidth(10) = 0 Then
            mnuITRLinksArray_Click(mnuITRLinksArray(menu_index(mnuITRLinksArray, "VIEWITRLINKS")), New System.EventArgs())
        End If
        mnuTbViewArray(menu_index(mnuTbViewArray, "TREEVIEW")).Text = "Hide &Tree View"

        frmmain.msfg1.set_TextMatrix(1, 27, Replace(frmmain.msfg1.get_TextMatrix(1, 27), "#VIEW$1|", ""))

        Exit Sub
err_:
        msglog(Err.Description & Space(10) & "BackFrmParentView", False, True)
    End Sub

    ''' <summary>
    ''' Writes parentname into column 26 of Rownum, then recurses into each following row whose
    ''' index starts with this row's index plus ".". Each child gets this row's name as its parent.
    ''' Rownum and indx are ByRef, so each call leaves them on the first row it did not handle.
    ''' Example with indexes 2, 2.1, 2.1.1, 3: row 2.1 gets 2's name, 2.1.1 gets 2.1's name, and 3
    ''' ends every level.
    ''' </summary>
    Private Sub FillParent(ByRef Rownum As Integer, ByRef indx As String, ByVal parentname As String)
        On Error GoTo err_

        Dim i As Integer, foundedIndex As String, TempIndex As String

        i = Rownum
        MSFgTrialBal.set_TextMatrix(Rownum, 26, parentname)
        foundedIndex = indx & "."
        Rownum = Rownum + 1
        indx = MSFgTrialBal.get_TextMatrix(Rownum, 11)

        ' The loop also stops at the first row whose index is not normal.
        While (IsNormalIndex(MSFgTrialBal.get_TextMatrix(Rownum, 11)))
            If Mid(indx, 1, Len(foundedIndex)) = foundedIndex Then
                FillParent(Rownum, indx, MSFgTrialBal.get_TextMatrix(i, 4))
            Else
                Exit Sub
            End If
        End While

        Exit Sub
err_:
        msglog(Err.Description & Space(10) & "FillParent", False, True)
    End Sub

    ''' <summary>
    ''' Writes parentname into column 26 of the group's direct children, starting at RowNumber and
    ''' stopping at the first row outside the "GrpTempIndx." prefix. RowNumber must be the first row
    ''' below the group; passing the group row itself ends the loop at once.
    ''' </summary>
    Private Sub RenameGrpNameInParentlink(ByVal RowNumber As Integer, ByVal parentname As String, ByVal GrpTempIndx As String)

        '------- Created: 15/05/2006
        '-      Purpose: To update parent when edit is done.
        On Error GoTo err_

        Dim i As Integer

        While Mid(MSFgTrialBal.get_TextMatrix(RowNumber, 11), 1, Len(GrpTempIndx) + 1) = GrpTempIndx & "."

            If Len(GrpTempIndx) - Len(Replace(GrpTempIndx, ".", "")) + 1 = Len(MSFgTrialBal.get_TextMatrix(RowNumber, 11)) - Len(Replace(MSFgTrialBal.get_TextMatrix(RowNumber, 11), ".", "")) Then
                MSFgTrialBal.set_TextMatrix(RowNumber, 26, parentname)
            End If
            RowNumber = RowNumber + 1
        End While

        Exit Sub
err_:
        msglog(Err.Description & Space(10) & "RenameGrpNameInParentlink", False, True)
    End Sub
End Class
