' Totals a trial balance shown in a grid, runs the panel for deleting the trial balance or
' clearing entered details, and draws a frame of four picture boxes around a grid's current row.
' trailbal_total sums debit (column 8) and credit (column 9) of the rows from row 8 down to the
' row coded "8" in column 11, rounding to whole units when RoundOffToRs is set. It then posts the
' gap either in a new "Rounding off difference" row or in the existing "DIFFERENCE IN TRIAL
' BALANCE" row, and writes both totals into the TOTAL row. mnudelTrialBal_Click opens the fraDelTB
' panel, and cmddelete_Click acts on its two check boxes after a confirmation. cmddelete_Click
' calls ClearEnterDetails before it clears the frmmain.msfg1 cell (1,16) that ClearEnterDetails
' reads. Every routine sends errors to MsgLog with its own name.
Imports System.Math
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class frmTB
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Returns 1 when the totals already match or a rounding row was posted, and otherwise the
    ''' absolute gap, which can be 0. With Trailbal_flag set it inserts a new rounding row; without
    ''' it, it fills the existing difference row coded 9.4.
    ''' </summary>
    Private Function trailbal_total(ByRef msfgTBTotal As AxwingridCAERPV1.Axwingrid, Optional ByRef Trailbal_flag As Boolean = False) As Double
        On Error GoTo ErrHandler
        Dim roundup As Boolean, RowCount As Integer, PlRowCls As Integer, RowInserted As Integer, flag As Integer, Row As Integer
        Dim BalLen As Integer, DesLen As Integer, Challen As Integer, temptext As String, TmpVal As Double, difflen As Integer
        Dim cpos As Integer, dpos As Integer
        Dim diffrow As Integer
        Dim rounddiff As Double
        Dim Tamt As String, CAmt As String, DebAmt As String, Diffamt As Double, tot_creamt As Double, tot_debamt As Double
        Dim RoundOFRow As Integer, RowAdded As Integer, ExistRoundRow As Integer
        Dim tempchal As Integer, ChalVal As Integer
        ' This runs before any amount is read, so the loops below see the grid as PLgrpTotal
        ' leaves it.
        Call PLgrpTotal(msfgTBTotal, RoundOffToRs, False, -1)
        ' Row 8 is the first data row; setFocusToTop starts at the same row.
        PlRowCls = 8
        For RowCount = PlRowCls To msfgTBTotal.Rows - 1
            ' Column 11 holds a dotted code, and "8" marks the TOTAL row, so only rows above TOTAL
            ' feed the totals.
            If Trim(msfgTBTotal.TextMatrix(RowCount, 11)) <> "8" Then
                If UCase(Trim(msfgTBTotal.TextMatrix(RowCount, 19))) = UCase("Rounding off difference") Then
                    ExistRoundRow = RowCount
                End If
                ' Challen minus DesLen counts the dots in the code, and only codes with exactly
                ' one dot, such as "5.3", are summed.
                Challen = Len(msfgTBTotal.TextMatrix(RowCount, 11))
                temptext = Replace(msfgTBTotal.TextMatrix(RowCount, 11), ".", "")
                DesLen = Len(temptext)
                ChalVal = Challen - DesLen
                If ChalVal = 1 Then
                    Tamt = Replace(msfgTBTotal.TextMatrix(RowCount, 8), ",", "")
                    ' Tamt is a String, so the number is stored as text. Int(x + 0.5) rounds
                    ' halves up: 1234.5 gives 1235 and 1234.49 gives 1234. The "0" test leaves
                    ' zero cells unformatted.
                    Tamt = Math.Abs(Val(Tamt))
                    If RoundOffToRs Then
                        Tamt = Int(Val(Tamt) + 0.5)
                    End If
                    tot_debamt = tot_debamt + Val(Tamt)
                    If Tamt <> "0" Then
                        msfgTBTotal.TextMatrix(RowCount, 8) = CheckForDecimal(Tamt, False, "")
                    End If
                    Tamt = Replace(msfgTBTotal.TextMatrix(RowCount, 9), ",", "")
                    Tamt = Math.Abs(Val(Tamt))
                    If RoundOffToRs Then
                        Tamt = Int(Val(Tamt) + 0.5)
                    End If
                    tot_creamt = tot_creamt + Val(Tamt)
                    If Tamt <> "0" Then
                        msfgTBTotal.TextMatrix(RowCount, 9) = CheckForDecimal(Tamt, False, "")
                    End If
                End If
            Else
                diffrow = RowCount
                Exit For
            End If
        Next
        If diffrow <> 0 Then
            ' Rows below TOTAL are only rounded for display and never added to the totals; a
            ' result of zero blanks the cell. If several rows match the difference label and code
            ' 9.4, the last one wins.
            For RowCount = diffrow + 1 To msfgTBTotal.Rows - 1
                If RoundOffToRs Then
                    Challen = Len(msfgTBTotal.TextMatrix(RowCount, 11))
                    temptext = Replace(msfgTBTotal.TextMatrix(RowCount, 11), ".", "")
                    DesLen = Len(temptext)
                    ChalVal = Challen - DesLen
                    If ChalVal = 1 Then
                        Tamt = Replace(msfgTBTotal.TextMatrix(RowCount, 8), ",", "")
                        Tamt = Math.Abs(Val(Tamt))
                        Tamt = Int(Val(Tamt) + 0.5)
                        If Tamt <> "0" Then
                            msfgTBTotal.TextMatrix(RowCount, 8) = CheckForDecimal(Tamt, False, "")
                        Else
                            If msfgTBTotal.TextMatrix(RowCount, 8) <> "" Then
                                msfgTBTotal.TextMatrix(RowCount, 8) = ""
                            End If
                        End If
                        Tamt = Replace(msfgTBTotal.TextMatrix(RowCount, 9), ",", "")
                        Tamt = Math.Abs(Val(Tamt))

                        Tamt = Int(Val(Tamt) + 0.5)
                        If Tamt <> "0" Then
                            msfgTBTotal.TextMatrix(RowCount, 9) = CheckForDecimal(Tamt, False, "")
                        Else
                            If msfgTBTotal.TextMatrix(RowCount, 9) <> "" Then
                                msfgTBTotal.TextMatrix(RowCount, 9) = ""
                            End If
                        End If
                    End If
                End If
                If UCase(Trim(msfgTBTotal.TextMatrix(RowCount, 4))) = "DIFFERENCE IN TRIAL BALANCE" And Trim(msfgTBTotal.TextMatrix(RowCount, 11)) = "9.4" Then
                    RowAdded = RowCount
                End If
            Next
        End If
        'Trial balance check
        Tamt = tot_debamt
        ' Both totals are formatted and parsed again before subtracting, so the gap is taken
        ' between the values as displayed.
        Tamt = CheckForDecimal(Tamt, True, "")
        tot_debamt = Val(Tamt)
        'End
        Tamt = tot_creamt
        Tamt = CheckForDecimal(Tamt, True, "")
        tot_creamt = Val(Tamt)
        'End
        Diffamt = Val(CStr(tot_debamt)) - Val(CStr(tot_creamt))
        If Diffamt <> 0 Then
            ' A gap under 1 is narrowed to single precision before formatting, so a Double
            ' leftover such as 0.1000000000001 becomes 0.1.
            If Abs(Diffamt) < 1 Then
                Tamt = CStr(CSng(Diffamt))
                Tamt = CheckForDecimal(Tamt, False, "")
                Diffamt = CDbl(Tamt)
            End If
        End If
        ' From here Diffamt is never negative; the side it goes on is chosen by comparing the
        ' totals again.
        Diffamt = Math.Abs(Diffamt)
        If Trailbal_flag Then
            ' Without rounding to whole units, this mode never creates a rounding row.
            If Not RoundOffToRs Then
                Diffamt = 0
            End If
            If Diffamt <> 0 Then
                ' Without a TOTAL row, the new row goes at the
                ' end. Otherwise it is inserted at the TOTAL row's index, which pushes TOTAL down
                ' one row.
                If diffrow = 0 Then
                    msfgTBTotal.AddItem("")
                    RoundOFRow = msfgTBTotal.Rows - 1
                Else
                    msfgTBTotal.AddItem("", diffrow)
                    RoundOFRow = diffrow
                End If
                ' The label goes into columns 4, 6 and 19; column 19 is what the first scan
                ' matches to find this row on a later call.
                msfgTBTotal.TextMatrix(RoundOFRow, 6) = "Rounding off difference"
                msfgTBTotal.TextMatrix(RoundOFRow, 21) = msfgTBTotal.TextMatrix(RoundOFRow, 21) & iscreated
                msfgTBTotal.TextMatrix(RoundOFRow, 4) = "Rounding off difference"
                msfgTBTotal.TextMatrix(RoundOFRow, 19) = "Rounding off difference"
                msfgTBTotal.TextMatrix(RoundOFRow, 22) = msfgTBTotal.TextMatrix(RoundOFRow, 19)
                msfgTBTotal.TextMatrix(RoundOFRow, 27) = msfgTBTotal.TextMatrix(RoundOFRow, 22)
                msfgTBTotal.TextMatrix(RoundOFRow, 18) = "N"
            End If
        Else
            ' In this mode the gap goes to the 9.4 difference row found above; if there is none,
            ' RoundOFRow stays 0 and nothing is posted.
            RoundOFRow = RowAdded
        End If
        ' When debits exceed credits, the gap goes on the credit side. For example, debits of 1000
        ' and credits of 999 put a credit of 1 on the row. In flag mode it is also added to
        ' tot_creamt so TOTAL shows equal sides, and ChalVal 5 picks the code family for the new
        ' row.
        If Val(CStr(tot_debamt)) > Val(CStr(tot_creamt)) Then
            If Diffamt <> 0 And RoundOFRow <> 0 Then
                If Trailbal_flag Then
                    msfgTBTotal.TextMatrix(RoundOFRow, 20) = "I"
                    ChalVal = 5
                    tot_creamt = tot_creamt + Diffamt
                    flag = 1
                Else
                    msfgTBTotal.TextMatrix(RoundOFRow, 20) = "L"
                End If
                msfgTBTotal.TextMatrix(RoundOFRow, 9) = CheckForDecimal(Diffamt, False, "")
                msfgTBTotal.TextMatrix(RoundOFRow, 8) = ""
            End If
        ElseIf Val(CStr(tot_debamt)) < Val(CStr(tot_creamt)) Then
            ' This mirrors the case above: the gap goes on the debit side, and ChalVal 6 picks the
            ' code family.
            If Diffamt <> 0 And RoundOFRow <> 0 Then
                If Trailbal_flag Then
                    msfgTBTotal.TextMatrix(RoundOFRow, 20) = "E"
                    ChalVal = 6
                    tot_debamt = tot_debamt + Diffamt
                    flag = 1
                Else
                    msfgTBTotal.TextMatrix(RoundOFRow, 20) = "A"
                End If
                msfgTBTotal.TextMatrix(RoundOFRow, 8) = CheckForDecimal(Diffamt, False, "")
                msfgTBTotal.TextMatrix(RoundOFRow, 9) = ""
            End If
        Else
            ' Equal totals set flag, so the function returns 1.
            flag = 1
        End If
        ' Outside flag mode, the difference row is emptied when there is no gap, and
        ' HideDifferenceInTB is called on it either way.
        If Not Trailbal_flag Then
            If RowAdded <> 0 Then
                If Diffamt = 0 Then
                    msfgTBTotal.TextMatrix(RowAdded, 8) = ""
                    msfgTBTotal.TextMatrix(RowAdded, 9) = ""
                End If
                HideDifferenceInTB(msfgTBTotal, RowAdded)
            End If
        End If
        ' The new row's code is ChalVal, a dot, and one more than the highest single-dot suffix
        ' among codes beginning with ChalVal. For example, 5.1 and 5.3 give 5.4, and no match
        ' gives 5.1. The new row's own code is still blank, so it is not counted.
        If Diffamt <> 0 And Trailbal_flag Then
            For RowCount = 8 To msfgTBTotal.Rows - 1
                If InStr(1, Trim(msfgTBTotal.TextMatrix(RowCount, 11)), CStr(ChalVal)) = 1 Then
                    Challen = Len(msfgTBTotal.TextMatrix(RowCount, 11))
                    temptext = Replace(msfgTBTotal.TextMatrix(RowCount, 11), ".", "")
                    DesLen = Len(temptext)
                    difflen = Challen - DesLen
                    If difflen = 1 Then
                        Dim tempchalval As String, temp As Integer
                        tempchalval = Trim(Mid(msfgTBTotal.TextMatrix(RowCount, 11), InStr(1, msfgTBTotal.TextMatrix(RowCount, 11), ".") + 1))
                        If Val(tempchalval) > tempchal Then
                            tempchal = Val(tempchalval)
                        End If
                    End If
                End If
            Next
            tempchal = tempchal + 1
            msfgTBTotal.TextMatrix(RoundOFRow, 11) = ChalVal & "." & tempchal
        End If
        ' flag is 0 only when the totals differed and no rounding row was posted here. A rounding
        ' row found by the first scan is removed only when credit minus debit is exactly 0.
        If flag = 0 Then
            If (tot_creamt - tot_debamt) = 0 And ExistRoundRow <> 0 Then
                msfgTBTotal.RemoveItem(ExistRoundRow)
            End If
        ElseIf flag = 1 Then
            Diffamt = 1
        End If
        ' A result of 0 means there is no TOTAL row, so one is appended with code "8" so that
        ' later scans stop at it.
        RowCount = getTotalRowTB(msfgTBTotal)
        If RowCount = 0 Then
            msfgTBTotal.AddItem("")
            msfgTBTotal.TextMatrix(msfgTBTotal.Rows - 1, 6) = "TOTAL"
            msfgTBTotal.TextMatrix(msfgTBTotal.Rows - 1, 4) = msfgTBTotal.TextMatrix(msfgTBTotal.Rows - 1, 6)
            msfgTBTotal.TextMatrix(msfgTBTotal.Rows - 1, 11) = "8"
            msfgTBTotal.Row = msfgTBTotal.Rows - 1
            msfgTBTotal.Col = 6
            msfgTBTotal.CellFontBold = True
            RowCount = msfgTBTotal.Rows - 1
        End If

        ' If formatting returns blank, the Double is kept as it was; a zero total is shown as an
        ' empty cell below.
        Tamt = tot_debamt
        Tamt = CheckForDecimal(Tamt, False, "")
        If Trim(Tamt) <> "" Then
            tot_debamt = CDbl(Tamt)
        End If

        Tamt = tot_creamt
        Tamt = CheckForDecimal(Tamt, False, "")
        If Trim(Tamt) <> "" Then
            tot_creamt = CDbl(Tamt)
        End If
        'End
        If tot_debamt <> 0 Then
            msfgTBTotal.TextMatrix(RowCount, 8) = CheckForDecimal(CStr(tot_debamt), False, "")
        Else
            msfgTBTotal.TextMatrix(RowCount, 8) = ""
        End If
        If tot_creamt <> 0 Then
            msfgTBTotal.TextMatrix(RowCount, 9) = CheckForDecimal(CStr(tot_creamt), False, "")
        Else
            msfgTBTotal.TextMatrix(RowCount, 9) = ""
        End If
        trailbal_total = Diffamt
        Exit Function
' The function value is never assigned on this path, so an error returns 0.
ErrHandler:
        Call MsgLog(Err.Description & Space(10) & "trailbal_total", False, True)
    End Function
    ''' <summary>
    ''' Hides the panel without acting on either check box.
    ''' </summary>
    Private Sub CmdCnclDel_Click()
        On Error GoTo ErrHandler
        fraDelTB.Visible = False
        Exit Sub
ErrHandler:
        Call MsgLog(Err.Description & Space(10) & "CmdCnclDel_Click", False, True)
    End Sub
    Private Sub cmddelete_Click()
        On Error GoTo ErrHandler
        Dim msgtxtstr As String
        msgtxtstr = ""
        ' An empty msgtxtstr means neither box is checked, which gives message 344; otherwise
        ' message 345 must be answered Yes.
        If chkEntrDet.CheckState = CheckState.Checked Then
            msgtxtstr = vbCrLf & " Clear Enter Details"
        End If
        If chkTB.CheckState = CheckState.Checked Then
            msgtxtstr = msgtxtstr & vbCrLf & " Delete Trial Balance"
        End If
        If msgtxtstr = "" Then
            Call MsgWelrezo("344", "", "", "")
        Else
            If MsgWelrezo("345", "", "", "") = MsgBoxResult.Yes Then

                fraDelTB.Visible = False
                ' fromExportBtn is 2 for clearing only and 3 when both boxes are checked. It is
                ' set before ClearEnterDetails, which resets it to 0 when the cell is not YES.
                If chkEntrDet.CheckState = CheckState.Checked Then 'if delete enter detail is checked then delete
                    fromExportBtn = 2
                    If chkTB.CheckState = CheckState.Checked Then 'If enter detail and Delete trial balance
                        fromExportBtn = 3
                    End If
                    Call ClearEnterDetails()
                End If
                ' This cell is cleared only after ClearEnterDetails has read it; clearing it first
                ' would always send that routine to its Else branch.
                frmmain.msfg1.TextMatrix(1, 16) = "" 'tb option clicked for trial balance and bspl equality
                If chkTB.CheckState = CheckState.Checked Then 'if part is check then delete TB from file
                    Call delTrialBal(False, False, True)
                End If
            End If
        End If
        Exit Sub
ErrHandler:
        Call MsgLog(Err.Description & Space(10) & "cmdDelete_Click", False, True)
    End Sub
    Private Sub mnudelTrialBal_Click()
        On Error GoTo ErrHandler
        chkTB.CheckState = CheckState.Unchecked
        chkEntrDet.CheckState = CheckState.Unchecked
        ' Once BlockFeatures returns True, chkEntrDet is hidden, and nothing in this routine shows
        ' it again.
        If BlockFeatures("ITRDATAENTRY", returnTB_ITRFormname(), False) = True Then chkEntrDet.Visible = False
        fraDelTB.Visible = True
        fraDelTB.BringToFront()
        Exit Sub
ErrHandler:
        Call MsgLog(Err.Description & Space(10) & "mnudelTrialBal_Click", False, True)
    End Sub
    Private Sub ClearEnterDetails()
        On Error GoTo ErrHandler
        ' Acts only when the cell reads YES in any letter case, ignoring spaces.
        If UCase(Trim(frmmain.msfg1.TextMatrix(1, 16))) = "YES" Then
            MDIItax.Text = MainCaption
            Me.Visible = False
            ' str_forms is searched as a comma list: the leading comma lets the first entry match,
            ' but an entry matches only when a comma follows it. The first true branch wins: 3
            ' with year 2017 or later opens menu item 4, 4 before 2017 opens item 6, 5 opens item
            ' 7 and 6 opens item 8.
            If InStr(1, "," & str_forms, ",3,") > 0 And ay_First_part >= 2017 Then
                frmmain.mnuItrdata_Click(frmmain.mnuItrdata.Item(4), New System.EventArgs())
                frmmain.toolbar_enterdetailsclick(False, False, "")
            ElseIf InStr(1, "," & str_forms, ",4,") > 0 And ay_First_part < 2017 Then
                frmmain.mnuItrdata_Click(frmmain.mnuItrdata.Item(6), New System.EventArgs())
                frmmain.toolbar_enterdetailsclick(False, False, "")
            ElseIf InStr(1, "," & str_forms, ",5,") > 0 Then
                frmmain.mnuItrdata_Click(frmmain.mnuItrdata.Item(7), New System.EventArgs())
                frmmain.toolbar_enterdetailsclick(False, False, "")
            ElseIf InStr(1, "," & str_forms, ",6,") > 0 Then
                frmmain.mnuItrdata_Click(frmmain.mnuItrdata.Item(8), New System.EventArgs())
                frmmain.toolbar_enterdetailsclick(False, False, "")
            End If
        Else
            fromExportBtn = 0
        End If
        Exit Sub
ErrHandler:
        Call MsgLog(Err.Description & Space(10) & "ClearEnterDetails", False, True)
    End Sub

    ''' <summary>
    ''' Frames the current row with four boxes: left, top, bottom and right edges. Grid sizes are in
    ''' twips and control positions in pixels, so every value goes through the VB6 converters.
    ''' </summary>
    Public Sub SetPicturesToCol(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef picL As PictureBox, ByRef picT As PictureBox, ByRef picB As PictureBox, ByRef picR As PictureBox)
        On Error GoTo ErrHandler
        Dim i As Integer, CurrentTop As Integer, CurrentWidth As Integer
        Dim PrevWidth As Integer, tmpValue As Integer, WidthFlag As Integer
        Dim ctr As Integer, tmpTop As Integer
        ' A zero-height row exits and leaves the boxes as they were.
        If msfg1.RowHeight(msfg1.Row) <= 0 Then Exit Sub
        If Not msfg1.RowIsVisible(msfg1.Row) Then
            picL.Visible = False
            picT.Visible = False
            picB.Visible = False
            picR.Visible = False
            Exit Sub
        End If
        ' The row top is the grid top plus the height of header row 0 plus the heights of rows
        ' TopRow to Row-1. For example, 1500 + 300 + two rows of 250 gives 2300 twips.
        CurrentTop = VB6.PixelsToTwipsY(msfg1.Top) + msfg1.RowHeight(0)
        ' After this loop i equals msfg1.Row, so RowHeight(i) below is the current row's height.
        For i = msfg1.TopRow To msfg1.Row - 1
            CurrentTop = CurrentTop + msfg1.RowHeight(i)
        Next i
        ' The width is the sum of the visible column widths, capped at the grid's width.
        For ctr = 0 To msfg1.Cols - 1
            If msfg1.ColIsVisible(ctr) Then
                CurrentWidth = CurrentWidth + msfg1.ColWidth(ctr)
            End If
            If CurrentWidth > VB6.PixelsToTwipsX(msfg1.Width) Then CurrentWidth = VB6.PixelsToTwipsX(msfg1.Width)
        Next
        picL.BringToFront()
        picT.BringToFront()
        picB.BringToFront()
        picR.BringToFront()
        picT.Top = VB6.TwipsToPixelsY(CurrentTop)
        picT.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(msfg1.Left))
        picT.Width = VB6.TwipsToPixelsX(CurrentWidth)
        ' picL's height changes only while the row top lies within the grid's height; otherwise it
        ' keeps its last value.
        If CurrentTop <= VB6.PixelsToTwipsY(msfg1.Height) Then
            picL.Height = VB6.TwipsToPixelsY(msfg1.RowHeight(i))
        End If
        picL.Top = VB6.TwipsToPixelsY(CurrentTop)
        picL.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(picT.Left))
        picB.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(picT.Left))
        ' The bottom edge is 20 twips wider than the top edge.
        picB.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(picT.Width) + 20)
        picB.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(picT.Top) + msfg1.RowHeight(i))
        picR.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(picL.Top))
        picR.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(picL.Height))
        ' The right edge sits CurrentWidth to the right of the left edge and takes picL's height.
        picR.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(picL.Left) + CurrentWidth)
        picL.Visible = True
        picT.Visible = True
        picB.Visible = True
        picR.Visible = True
        Exit Sub
ErrHandler:
        ' Turns Redraw back on so that an error does not leave the grid unpainted.
        msfg1.Redraw = True
        Call MsgLog(Err.Description & Space(10) & "SetPicturesToCol", False, True)

    End Sub
    ''' <summary>
    ''' Selects row 8, column 6, the first data row, then shows the grid and gives it focus.
    ''' </summary>
    Private Sub setFocusToTop()
        On Error GoTo ErrHandler
        MSFgTrialBal.Row = 8
        MSFgTrialBal.Col = 6
        MSFgTrialBal.Visible = True
        MSFgTrialBal.Focus()
        Dim topPos As Double
        topPos = MSFgTrialBal.CellTop
        Exit Sub
ErrHandler:
        Call MsgLog(Err.Description & Space(10) & "setFocusToTop", False, True)
    End Sub
End Class
