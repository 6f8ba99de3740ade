' Runs the trial balance form's Balance Sheet and P&L grids and the popup grid used to map
' reserved names to trial balance rows. PreparePL and PrepareBS run MainPLBSPrepare and then open
' the matching view, or close the view if preparation fails. mnuMapResName_Click toggles mapping
' mode by flipping FinalAccountsLinks and moving trial balance column widths. LoadMapGrid fills
' MsfgMappingRes from two text files through a scratch grid: eight header rows first, then data
' rows from row 8. ShowMapGrid relies on that layout when it collapses the header rows and picks
' the starting row, and the popup's key handlers close it, select from it or jump through it.
' Every routine logs its errors with msglog and does not raise them.
Option Strict Off
Option Explicit On

Imports ADODB.DataTypeEnum
Imports ADODB
Imports System.Data.OleDb
Imports VB = Microsoft.VisualBasic
Partial Friend Class frmTB
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Writes "To" into PLPrefixCol1 and "By" into PLPrefixCol2 of row strt_sec only. Both flags
    ''' are cleared on the first pass, so the check at the end of the loop leaves it after one row.
    ''' If strt_sec is greater than end_sec, nothing is written.
    ''' </summary>
    Private Sub PrefixPL(ByRef strt_sec As Integer, ByRef end_sec As Integer)
        On Error GoTo ErrHand
        Dim ProfitBeforeFlag1, ProfitBeforeFlag2 As String
        Dim iCount As Integer
        ProfitBeforeFlag1 = "To"
        ProfitBeforeFlag2 = "By"
        For iCount = strt_sec To end_sec
            If ProfitBeforeFlag1 <> "" Then
                MsfgPL.set_TextMatrix(iCount, PLPrefixCol1, ProfitBeforeFlag1)
                ' Col and Row are set after the text is written because CellForeColor acts on the
                ' grid's current cell.
                MsfgPL.Col = PLPrefixCol1
                MsfgPL.Row = iCount
                MsfgPL.CellForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
                ProfitBeforeFlag1 = ""
            End If
            If ProfitBeforeFlag2 <> "" Then
                MsfgPL.set_TextMatrix(iCount, Me.PLPrefixCol2, ProfitBeforeFlag2)
                MsfgPL.Col = PLPrefixCol2
                MsfgPL.Row = iCount
                MsfgPL.CellForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
                ProfitBeforeFlag2 = ""
            End If
            If ProfitBeforeFlag1 = "" And ProfitBeforeFlag2 = "" Then Exit Sub
        Next
        Exit Sub
ErrHand:
        Call msglog(Err.Description & Space(10) & "PrefixPL", False, True)
    End Sub
    ''' <summary>
    ''' Clears PLBalanceINBS and then relies on MainPLBSPrepare, which receives NegAmt and ShowMsg
    ''' ByRef. On success it opens the Balance Sheet view and returns True. On failure it runs the
    ''' exit handler and returns False. An error also leaves the result False.
    ''' </summary>
    Private Function PrepareBS(Optional ByRef NegAmt As Boolean = False, Optional ByRef ShowMsg As Boolean = False) As Boolean
        On Error GoTo Errhand
        PLBalanceINBS = 0
        If MainPLBSPrepare(NegAmt, ShowMsg) = True Then
            Call mnuBSBsPl_Click()
            PrepareBS = True
        Else
            Call mnuExitBsPl_Click()
            PrepareBS = False
            Exit Function
        End If
        Exit Function
Errhand:
        Call msglog(Err.Description & Space(10) & "PrepareBS", False, True)
        Exit Function
    End Function

    ''' <summary>
    ''' Same sequence as PrepareBS but opens the P&amp;L view; keep the two in step.
    ''' </summary>
    Private Function PreparePL(Optional ByRef NegAmt As Boolean = False, Optional ByRef ShowMsg As Boolean = False) As Boolean
        On Error GoTo Errhand
        PLBalanceINBS = 0
        If MainPLBSPrepare(NegAmt, ShowMsg) = True Then
            Call mnuPLBsPl_Click()
            PreparePL = True
        Else
            Call mnuExitBsPl_Click()
            PreparePL = False
            Exit Function
        End If
        Exit Function
Errhand:
        Call msglog(Err.Description & Space(10) & "PreparePL", False, True)
        Exit Function
    End Function
    Private Sub MsfgBS_ClickEvent(eventSender As Object, eventArgs As EventArgs) Handles MsfgBS.ClickEvent
        On Error GoTo Errhand
        lblgtooltip.Visible = False
        Dim sch1_row As Integer
        ' The comparison is a string comparison, which orders four-digit years correctly. Outside
        ' this case sch1_row stays 0, so a merged row 0 also gets no tooltip.
        If IsTBvertical() And ay_First_part >= "2022" And UCase$(select_status) = "DOMESTIC COMPANY" Then
            sch1_row = getRowNum("header", 0, Me.MsfgBS, 1)
            sch1_row = sch1_row - 1
        End If

        ' Merged rows are treated as headings. The tooltip is placed at the screen mouse position
        ' minus the form's Left and Top.
        If Me.MsfgBS.get_MergeRow(Me.MsfgBS.Row) Then

            If MsfgBS.Row = sch1_row Then
                lblgtooltip.Visible = False
            Else
                showtooltip_new(Me.lblgtooltip, Me.MsfgBS, "Double click the heading or press 'F2' for editing", Me.MsfgBS.Row, Val(eventSender.MousePosition.X) - Me.Left, Val(eventSender.MousePosition.y) - Me.Top)
            End If

        Else
            Me.lblgtooltip.Visible = False

            ' The schedule hint appears only when the clicked schedule cell holds text.
            If MsfgBS.Col = Me.BSSchCol1 Or MsfgBS.Col = Me.BSSchCol2 Then
                If Trim(MsfgBS.get_TextMatrix(MsfgBS.Row, MsfgBS.Col)) <> "" Then
                    showtooltip_new(Me.lblgtooltip, Me.MsfgBS, "Double click or press 'F11' to view the schedule. Press 'F2' to edit the Schedule number.", Me.MsfgBS.Row, Val(eventSender.MousePosition.X) - Me.Left, Val(eventSender.MousePosition.y) - Me.Top)
                End If
            End If
        End If

        MsfgBS.Refresh()

        Exit Sub
Errhand:
        Call msglog(Err.Description & Space(10) & "MsfgBS_Click", False, True)
    End Sub
    ''' <summary>
    ''' Mirror of MsfgBS_ClickEvent for the P&amp;L grid, using the PL schedule columns.
    ''' </summary>
    Private Sub MsfgPL_ClickEvent(eventSender As Object, eventArgs As EventArgs) Handles MsfgPL.ClickEvent
        On Error GoTo Errhand
        Dim sch1_row As Integer
        lblgtooltip.Visible = False

        If IsTBvertical() And ay_First_part >= "2022" And UCase$(select_status) = "DOMESTIC COMPANY" Then
            sch1_row = getRowNum("header", 0, Me.MsfgPL, 1)
            sch1_row = sch1_row - 1
        End If

        If MsfgPL.get_MergeRow(MsfgPL.Row) Then

            If MsfgPL.Row = sch1_row Then
                lblgtooltip.Visible = False
            Else
                showtooltip_new(Me.lblgtooltip, Me.MsfgPL, "Double click the heading or press 'F2' for editing", Me.MsfgPL.Row, Val(eventSender.MousePosition.X) - Me.Left, Val(eventSender.MousePosition.y) - Me.Top)
            End If

        Else
            lblgtooltip.Visible = False
            If MsfgPL.Col = PLSchCol1 Or MsfgPL.Col = PLSchCol2 Then
                If Trim(MsfgPL.get_TextMatrix(MsfgPL.Row, MsfgPL.Col)) <> "" Then
                    showtooltip_new(Me.lblgtooltip, Me.MsfgPL, "Double click or press 'F11' to view the schedule. Press 'F2' to edit the Schedule number.", Me.MsfgPL.Row, Val(eventSender.MousePosition.X) - Me.Left, Val(eventSender.MousePosition.y) - Me.Top)
                End If
            End If
        End If

        Call MsfgPL.Refresh()
        Exit Sub
Errhand:
        Call msglog(Err.Description & Space(10) & "MsfgPL_Click", False, True)
    End Sub

    ''' <summary>
    ''' Passes the current FinalAccountsLinks value, so each call toggles the mode. True enters
    ''' mapping mode and sets FinalAccountsLinks to False; False leaves it and sets it back to True.
    ''' </summary>
    Private Sub mnuMapResName_Click()
        On Error GoTo Errhand
        Dim MapresdFlag As Boolean
        If FinalAccountsLinks = True Then
            MapresdFlag = True
        ElseIf FinalAccountsLinks = False Then
            MapresdFlag = False
        End If
        Call MapReservedName(MapresdFlag)
        Exit Sub
Errhand:
        Call msglog(Err.Description & Space(10) & "mnuMapResName_Click", False, True)
    End Sub

    ''' <summary>
    ''' Redraw and ExitRowColChange are saved, suppressed while widths change, and restored on both
    ''' the normal and the error path. In each branch the width moves run after ProcessHideFormula,
    ''' so they act on the widths it leaves.
    ''' </summary>
    Private Sub MapReservedName(ByRef MapResdFlag As Boolean)
        On Error GoTo Errhand
        Dim v_Redraw As Boolean
        Dim v_ExitCol As Boolean
        v_Redraw = MSFgTrialBal.Redraw
        v_ExitCol = Me.ExitRowColChange
        MSFgTrialBal.Redraw = False
        Me.ExitRowColChange = True
        If MapResdFlag = True Then
            Me.FinalAccountsLinks = False
            Me.CopyReservedNameToMapReservedName(MSFgTrialBal)
            ' Column 27 takes column 10's width and column 10 collapses. For example, if column 10
            ' is 1200 wide, column 27 becomes 1200 and column 10 becomes 0. When column 4 is
            ' showing, it likewise takes column 6's width.
            If MSFgTrialBal.get_ColWidth(26) > 0 Then MSFgTrialBal.set_ColWidth(26, 0)
            If MSFgTrialBal.get_ColWidth(4) > 0 Then
                Me.ProcessHideFormula(MSFgTrialBal)
                MSFgTrialBal.set_ColWidth(27, MSFgTrialBal.get_ColWidth(10))
                MSFgTrialBal.set_ColWidth(10, 0)
                MSFgTrialBal.set_ColWidth(4, MSFgTrialBal.get_ColWidth(6))
                MSFgTrialBal.set_ColWidth(6, 0)
            Else
                Me.ProcessHideFormula(MSFgTrialBal)
                MSFgTrialBal.set_ColWidth(27, MSFgTrialBal.get_ColWidth(10))
                MSFgTrialBal.set_ColWidth(10, 0)
            End If
        Else
            ' Leaving mapping mode hides the popup before the columns are adjusted.
            Me.MsfgMappingRes.Visible = False
            Me.FinalAccountsLinks = True
            If MSFgTrialBal.get_ColWidth(4) > 0 Then
                Me.ProcessHideFormula(MSFgTrialBal)
                MSFgTrialBal.set_ColWidth(4, MSFgTrialBal.get_ColWidth(6))
                MSFgTrialBal.set_ColWidth(6, 0)
            Else
                Me.ProcessHideFormula(MSFgTrialBal)
            End If
        End If
        MSFgTrialBal.Redraw = v_Redraw
        Me.ExitRowColChange = v_ExitCol
        Exit Sub
Errhand:
        MSFgTrialBal.Redraw = v_Redraw
        Me.ExitRowColChange = v_ExitCol
        Call msglog(Err.Description & Space(10) & "MapReservedName", False, True)
        Exit Sub
    End Sub


    Private Sub ShowMapGrid()
        On Error GoTo Errhand
        Dim i As Double
        Dim row_found As Boolean
        Dim maprow As Double
        Dim SearchStr As String
        Dim searchGrpNature As String

        ' Only for the horizontal layout: it scans from row 8 while column 11 holds a normal
        ' index. At the first row whose column 4 reads "P&L appropriation entries", the popup is
        ' suppressed if the current row's index starts with that row's index. For example, index
        ' "5.2" under "5" gives InStr = 1, so the routine returns without showing the popup. Any
        ' other outcome stops the scan and continues.
        If IsTBvertical() = False Then
            For maprow = 8 To MSFgTrialBal.Rows - 1
                If IsNormalIndex(Trim(MSFgTrialBal.get_TextMatrix(CInt(maprow), 11))) = True Then
                    If UCase$(Trim(MSFgTrialBal.get_TextMatrix(CInt(maprow), 4))) = UCase$("P&L appropriation entries") Then
                        If InStr(1, MSFgTrialBal.get_TextMatrix(MSFgTrialBal.Row, 11), MSFgTrialBal.get_TextMatrix(CInt(maprow), 11)) = 1 Then
                            Exit Sub
                        Else
                            Exit For
                        End If
                    End If
                Else
                    Exit For
                End If
            Next maprow
        End If

        ' Column 27 is made current before PlaceList positions the popup.
        MSFgTrialBal.Col = 27
        Call PlaceList(MSFgTrialBal, MsfgMappingRes, 1)
        Call ProcessHideFormula_NonTB(MsfgMappingRes, 2)

        ' Rows 0–7 hold the header rows that LoadMapGrid builds; they are collapsed so only data
        ' rows show.
        For maprow = 0 To 7
            MsfgMappingRes.set_RowHeight(CInt(maprow), 0)
        Next maprow
        ' If finalAccountGridRowsHide reports failure, the popup stays hidden and message 394 is
        ' shown instead.
        If finalAccountGridRowsHide(MsfgMappingRes, 7, 9, MSFgTrialBal, 27, 8) = False Then
            Me.MsfgMappingRes.Visible = False
            Call msgwinman("394", "", "", "")
            Exit Sub
        Else
            Me.MsfgMappingRes.Visible = True
            Me.MsfgMappingRes.BringToFront()
        End If

        ' When column 19 has a value, it looks for the first visible row whose column 0 matches it
        ' and whose column 5 matches the group nature derived from column 11. Both comparisons
        ' trim and ignore case.
        If Trim(MSFgTrialBal.get_TextMatrix(MSFgTrialBal.Row, 19)) <> "" Then
            SearchStr = Trim(MSFgTrialBal.get_TextMatrix(MSFgTrialBal.Row, 19))
            searchGrpNature = getGrpNature(MSFgTrialBal.get_TextMatrix(MSFgTrialBal.Row, 11))
            row_found = False
            For i = 8 To MsfgMappingRes.Rows - 1
                If MsfgMappingRes.get_RowHeight(CInt(i)) > 0 Then
                    If UCase$(Trim(MsfgMappingRes.get_TextMatrix(CInt(i), 0))) = UCase$(SearchStr) And UCase$(MsfgMappingRes.get_TextMatrix(CInt(i), 5)) = UCase$(searchGrpNature) Then
                        MsfgMappingRes.Col = 7
                        MsfgMappingRes.Row = CInt(i)
                        MsfgMappingRes.RowSel = CInt(i)
                        Me.MsfgMappingRes.Focus()
                        i = MsfgMappingRes.CellTop
                        row_found = True
                        Exit For
                    End If
                End If
            Next i
            ' On no match, it falls back to jumping by the search text's first character in column
            ' 1. SearchStr is non-empty here, so Asc has a character to read.
            If row_found = False Then
                i = 1
                Call SetGridCharRow(MsfgMappingRes, 1, Asc(Mid(SearchStr, 1, 1)), False)
                i = MsfgMappingRes.CellTop
            End If
        Else
            ' Without a column 19 value, it selects the first visible row whose column 5 equals
            ' column 20's group nature. If no row matches, the selection is left as it was.
            searchGrpNature = UCase$(Trim(MSFgTrialBal.get_TextMatrix(MSFgTrialBal.Row, 20)))
            For i = 8 To MsfgMappingRes.Rows - 1
                If MsfgMappingRes.get_RowHeight(CInt(i)) > 0 Then
                    If searchGrpNature = UCase$(Trim(MsfgMappingRes.get_TextMatrix(CInt(i), 5))) Then
                        MsfgMappingRes.Row = CInt(i)
                        MsfgMappingRes.Col = 7
                        Me.MsfgMappingRes.Focus()
                        i = MsfgMappingRes.CellTop
                        Exit For
                    End If
                End If
            Next i
        End If
        MsfgMappingRes.Refresh()
        Exit Sub
Errhand:
        Call msglog(Err.Description & Space(10) & "ShowMapGrid", False, True)
    End Sub

    ''' <summary>
    ''' Borrows a new element of frmmain.MsfgInter as a scratch grid for both file reads and unloads
    ''' it at the end.
    ''' </summary>
    Private Sub LoadMapGrid()
        On Error GoTo Errhand
        Dim i As Integer
        Dim Col_loop As Integer
        Dim msfg_clome(25) As String
        Dim table_count As Integer

        ' The index is one past the current upper bound, so existing elements are not touched.
        table_count = frmmain.MsfgInter.UBound() + 1
        frmmain.MsfgInter.Load(table_count)
        frmmain.MsfgInter(table_count).Name = getArrayGridname(frmmain.MsfgInter(table_count).Name, table_count)
        Call FileReadWrite(curdir1 & "\trialBal\MapGrdDesign.txt", True, 25, "", "RA", msfg_clome, "", frmmain.MsfgInter(table_count), "", "", False, False, "LoadMapGrid", False, Nothing)
        Me.MsfgMappingRes.Rows = 0
        Me.MsfgMappingRes.Cols = frmmain.MsfgInter(table_count).Rows - 2
        ' Transposes the design file: scratch row i, column c goes to popup row c, column i−1, for
        ' c from 0 to 7. A scratch grid of 12 rows gives 10 columns, filled from rows 1–10; its
        ' first and last rows are skipped.
        For Col_loop = 0 To 7
            Me.MsfgMappingRes.AddItem("")
            For i = 1 To frmmain.MsfgInter(table_count).Rows - 2
                Me.MsfgMappingRes.set_TextMatrix(Col_loop, i - 1, frmmain.MsfgInter(table_count).get_TextMatrix(i, Col_loop))
            Next i
        Next Col_loop

        ' The scratch grid is emptied so the second read does not append to the design rows.
        frmmain.MsfgInter(table_count).Rows = 0
        Call FileReadWrite(curdir1 & "\trialBal\Defaulttbt.txt", True, 39, "", "RA", msfg_clome, "", frmmain.MsfgInter(table_count), "", "", False, False, "LoadMapGrid1", False, Nothing)

        ' Rules are filtered by assessment year before loadMapGridFromDefaulttbt appends them
        ' after the eight header rows.
        Me.FilterRulesgridBasedOnAY(frmmain.MsfgInter(table_count), 0, frmmain.MsfgInter(table_count).Rows - 1)

        Me.loadMapGridFromDefaulttbt(frmmain.MsfgInter(table_count), Me.MsfgMappingRes)
        Me.MsfgMappingRes.set_RowHeight(-1, 340)
        For i = 8 To Me.MsfgMappingRes.Rows - 1

            Call Me.appearanceMapGrid(i, Me.MsfgMappingRes, 8, 9, 7)

        Next i
        frmmain.MsfgInter.Unload(table_count)
        Exit Sub
Errhand:
        Call msglog(Err.Description & Space(10) & "LoadMapGrid", False, True)
        ' Unloads only the element this call loaded, and only while it is still the last one.
        If table_count > 0 AndAlso frmmain.MsfgInter.UBound() = table_count Then frmmain.MsfgInter.Unload(table_count)
    End Sub

    Private Sub MsfgMappingRes_KeyUpEvent(sender As Object, e As AxwingridCAERPV1.__wingrid_KeyUpEvent) Handles MsfgMappingRes.KeyUpEvent
        On Error GoTo Errhand
        Call FormKeyUpEvent(e.keyCode, e.shift)
        If e.keyCode = 0 Then Exit Sub
        Exit Sub
Errhand:
        Call msglog(Err.Description & Space(10) & "MSFgMappingRes_KeyUpEvent", False, True)
    End Sub

    ''' <summary>
    ''' The popup hides as soon as it loses focus, so a choice must be made through keys or
    ''' double-click while it has focus.
    ''' </summary>
    Private Sub MsfgMappingRes_Leave(eventSender As Object, eventArgs As EventArgs) Handles MsfgMappingRes.Leave
        On Error GoTo Errhand
        Me.MsfgMappingRes.Visible = False
        Exit Sub
Errhand:
        Call msglog(Err.Description & Space(10) & "MsfgMappingRes_LostFocus", False, True)
        Exit Sub
    End Sub

    Private Sub MsfgMappingRes_KeyDownEvent(eventSender As Object, eventArgs As AxwingridCAERPV1.__wingrid_KeyDownEvent) Handles MsfgMappingRes.KeyDownEvent
        On Error GoTo Errhand

        If lblgtooltip.Visible = True Then lblgtooltip.Visible = False

        ' Form-level keys are handled first; a keyCode of 0 afterwards ends handling here.
        Call FormKeyDownEvent(eventArgs.keyCode, eventArgs.shift)
        If eventArgs.keyCode = 0 Then Exit Sub
        ' Escape returns focus to the trial balance grid and hides the popup. Enter reuses the
        ' double-click handler to apply the selected row.
        If eventArgs.keyCode = System.Windows.Forms.Keys.Escape Then
            Me.MSFgTrialBal.Focus()
            Me.MsfgMappingRes.Visible = False
        ElseIf eventArgs.keyCode = System.Windows.Forms.Keys.Enter Then
            MsfgMappingRes_DblClick(Me.MsfgMappingRes, New System.EventArgs())
        End If

        Exit Sub
Errhand:
        Call msglog(Err.Description & Space(10) & "MsfgMappingRes_KeyDown", False, True)
    End Sub

    Private Sub MsfgMappingRes_KeyPressEvent(eventSender As Object, eventArgs As AxwingridCAERPV1.__wingrid_KeyPressEvent) Handles MsfgMappingRes.KeyPressEvent
        On Error GoTo Errhand
        Dim PosPerBased As Double
        ' Typing jumps to a row by that character, searching column 7.
        Call SetGridCharRow(MsfgMappingRes, 7, eventArgs.keyAscii, False)
        PosPerBased = MsfgMappingRes.CellTop
        Exit Sub
Errhand:
        Call msglog(Err.Description & Space(10) & "MsfgMappingRes_KeyPress", False, True)
    End Sub
End Class
