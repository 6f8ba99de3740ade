' Rearranges and decorates rows of the form's wingrid report grids. These are balance-sheet and
' profit-and-loss grids, which carry two side-by-side column sets chosen by their description
' column, and schedule grids. Rows are keyed by an index column in which a trailing "*N" marks
' narration rows that follow their owner and "*T" marks total rows, while an argument column holds
' "#KEY$VALUE|" tags. AddTotalRow tags a new subtotal row and hands it to shiftValsDownBSPL, which
' moves it with its formatting through CopyBSPLFormat. PutLessLines turns "#LESS$YES|" tags into
' underline pictures and "#TOTAL" tags, and MoveChildUnderParent places schedule rows under their
' dotted-index parent.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports DateAndTimeHandling

Partial Friend Class frmTB
    Inherits System.Windows.Forms.Form
#Region "Member Declarations"


#End Region
#Region "Adjust BSPL/Sch Lines"

    ''' <summary>
    ''' Moves the row at curr_row, together with the narration rows that follow it, up to StartRow,
    ''' within only the nine columns of the side chosen by TargetType and dest_col. Each pass
    ''' inserts a whole scratch row after the last narration row and shifts this side's cells from
    ''' StartRow down one row. It then copies the lifted row to StartRow and removes the scratch
    ''' row, so the other side's cells end where they began. Example: curr_row 10 with narration
    ''' rows 11 and 12 and StartRow 5 takes three passes; rows 10 to 12 land at 5 to 7, and rows 5
    ''' to 9 land at 8 to 12.
    ''' </summary>
    Function shiftValsDownBSPL(ByRef msfgDest As AxwingridCAERPV1.Axwingrid, ByVal curr_row As Integer, ByVal dest_col As Integer, ByVal StartRow As Integer, ByVal TargetType As String) As Boolean
        On Error GoTo Err1

        Dim SchCol, AmtCol, MainAmtCol, TBIndexCol, PrevAmtCol, OrgSchCol, ArgCol, PrefixCol As Integer

        Dim Findex, Lindex As Integer

        ' Any TargetType other than "PL" takes the balance-sheet columns; a dest_col matching
        ' neither description column leaves every column number at zero.
        If TargetType = "PL" Then
            If dest_col = PLDespCol1 Then
                SchCol = PLSchCol1
                AmtCol = PLAmtCol1
                MainAmtCol = PLMainamtCol1
                TBIndexCol = PLTBIndexCol1
                PrevAmtCol = PLPrevAmtCol1
                OrgSchCol = PLOrgSchCol1
                PrefixCol = PLPrefixCol1
                ArgCol = PLArgCol1
            ElseIf dest_col = PLDespCol2 Then
                SchCol = PLSchCol2
                AmtCol = PLAmtCol2
                MainAmtCol = PLMainamtCol2
                TBIndexCol = PLTBIndexCol2
                PrevAmtCol = PLPrevAmtCol2
                OrgSchCol = PLOrgSchCol2
                PrefixCol = PLPrefixCol2
                ArgCol = PLArgCol2
            End If
        Else
            ' On the balance-sheet side the prefix column is the original-schedule column itself,
            ' so that cell is copied twice per row.
            If dest_col = BSDespCol1 Then
                SchCol = BSSchCol1
                AmtCol = BSAmtCol1
                MainAmtCol = BSMainamtCol1
                TBIndexCol = BSTBIndexCol1
                PrevAmtCol = BSPrevAmtCol1
                OrgSchCol = BSOrgSchCol1
                ArgCol = BSArgCol1
                PrefixCol = BSOrgSchCol1
            ElseIf dest_col = BSDespCol2 Then
                SchCol = BSSchCol2
                AmtCol = BSAmtCol2
                MainAmtCol = BSMainamtCol2
                TBIndexCol = BSTBIndexCol2
                PrevAmtCol = BSPrevAmtCol2
                OrgSchCol = BSOrgSchCol2
                ArgCol = BSArgCol2
                PrefixCol = BSOrgSchCol2
            End If
        End If
        Findex = curr_row

        Dim Lessrow As Integer
        Dim ChildRow As Integer

        Lessrow = curr_row

        Dim iCtr As Integer

        ' A narration row's index is its owner's trimmed index plus "*N"; Lessrow ends at the last
        ' such row anywhere below, or stays at curr_row when there is none.
        For iCtr = curr_row + 1 To msfgDest.Rows - 1
            If Trim(msfgDest.TextMatrix(curr_row, TBIndexCol)) & "*N" = Trim(msfgDest.TextMatrix(iCtr, TBIndexCol)) Then
                Lessrow = iCtr
            End If
        Next
        ChildRow = Lessrow
        Dim i As Integer
        ' One pass per row in curr_row..Lessrow; each pass lifts whatever sits at Lessrow at that
        ' moment, so the block arrives at StartRow in its original order.
        For iCtr = ChildRow To curr_row Step -1
            ' The inserted row is the holding place: the shift below copies the old Lessrow cells
            ' into it before StartRow is overwritten.
            msfgDest.AddItem("", Lessrow + 1)
            ' Runs bottom-up so each cell is copied before the row above overwrites it; rows above
            ' StartRow are never touched.
            For i = msfgDest.Rows - 2 To StartRow Step -1
                msfgDest.TextMatrix(i + 1, PrevAmtCol) = msfgDest.TextMatrix(i, PrevAmtCol)
                CopyBSPLFormat(msfgDest, i + 1, i, PrevAmtCol)
                msfgDest.TextMatrix(i + 1, dest_col) = msfgDest.TextMatrix(i, dest_col)
                CopyBSPLFormat(msfgDest, i + 1, i, dest_col)
                msfgDest.TextMatrix(i + 1, SchCol) = msfgDest.TextMatrix(i, SchCol)
                CopyBSPLFormat(msfgDest, i + 1, i, SchCol)
                msfgDest.TextMatrix(i + 1, AmtCol) = msfgDest.TextMatrix(i, AmtCol)
                CopyBSPLFormat(msfgDest, i + 1, i, AmtCol)
                msfgDest.TextMatrix(i + 1, MainAmtCol) = msfgDest.TextMatrix(i, MainAmtCol)
                CopyBSPLFormat(msfgDest, i + 1, i, MainAmtCol)
                msfgDest.TextMatrix(i + 1, TBIndexCol) = msfgDest.TextMatrix(i, TBIndexCol)
                CopyBSPLFormat(msfgDest, i + 1, i, TBIndexCol)
                msfgDest.TextMatrix(i + 1, OrgSchCol) = msfgDest.TextMatrix(i, OrgSchCol)
                CopyBSPLFormat(msfgDest, i + 1, i, OrgSchCol)
                msfgDest.TextMatrix(i + 1, PrefixCol) = msfgDest.TextMatrix(i, PrefixCol)
                CopyBSPLFormat(msfgDest, i + 1, i, PrefixCol)
                msfgDest.TextMatrix(i + 1, ArgCol) = msfgDest.TextMatrix(i, ArgCol)
                CopyBSPLFormat(msfgDest, i + 1, i, ArgCol)
            Next
            ' Row Lessrow+1 now holds the row being lifted; its cells and formatting go into the
            ' freed StartRow.
            msfgDest.TextMatrix(StartRow, PrevAmtCol) = msfgDest.TextMatrix(Lessrow + 1, PrevAmtCol)
            CopyBSPLFormat(msfgDest, StartRow, Lessrow + 1, PrevAmtCol)
            msfgDest.TextMatrix(StartRow, dest_col) = msfgDest.TextMatrix(Lessrow + 1, dest_col)
            CopyBSPLFormat(msfgDest, StartRow, Lessrow + 1, dest_col)
            msfgDest.TextMatrix(StartRow, SchCol) = msfgDest.TextMatrix(Lessrow + 1, SchCol)
            CopyBSPLFormat(msfgDest, StartRow, Lessrow + 1, SchCol)
            msfgDest.TextMatrix(StartRow, AmtCol) = msfgDest.TextMatrix(Lessrow + 1, AmtCol)
            CopyBSPLFormat(msfgDest, StartRow, Lessrow + 1, AmtCol)
            msfgDest.TextMatrix(StartRow, MainAmtCol) = msfgDest.TextMatrix(Lessrow + 1, MainAmtCol)
            CopyBSPLFormat(msfgDest, StartRow, Lessrow + 1, MainAmtCol)
            msfgDest.TextMatrix(StartRow, TBIndexCol) = msfgDest.TextMatrix(Lessrow + 1, TBIndexCol)
            CopyBSPLFormat(msfgDest, StartRow, Lessrow + 1, TBIndexCol)
            msfgDest.TextMatrix(StartRow, OrgSchCol) = msfgDest.TextMatrix(Lessrow + 1, OrgSchCol)
            CopyBSPLFormat(msfgDest, StartRow, Lessrow + 1, OrgSchCol)
            msfgDest.TextMatrix(StartRow, PrefixCol) = msfgDest.TextMatrix(Lessrow + 1, PrefixCol)
            CopyBSPLFormat(msfgDest, StartRow, Lessrow + 1, PrefixCol)
            msfgDest.TextMatrix(StartRow, ArgCol) = msfgDest.TextMatrix(Lessrow + 1, ArgCol)
            CopyBSPLFormat(msfgDest, StartRow, Lessrow + 1, ArgCol)



            ' Removing the scratch row restores the row count and the other side's cells, which
            ' AddItem had only pushed down by one.
            msfgDest.RemoveItem(Lessrow + 1)

        Next

        Exit Function
Err1:
        ' Any runtime error, such as a row index past the grid, ends the routine with a logged
        ' message instead of propagating.
        modFunction.msglog(Err.Description & Space(10) & "shiftValsDownBSPL", False, True)
    End Function
    ''' <summary>
    ''' Copies fore colour, back colour, font size, italic and bold from cell (SrcRow, ForCol) to
    ''' (DestRow, ForCol) by selecting each cell through Row and Col, since the Cell properties act
    ''' on the current cell. Italic and bold are only switched on, never off, so a destination
    ''' already italic or bold stays so. The grid's current cell is left on the destination, so
    ''' callers must reselect any cell they rely on.
    ''' </summary>
    Function CopyBSPLFormat(ByVal msfgDest As AxwingridCAERPV1.Axwingrid, ByVal DestRow As Integer, ByVal SrcRow As Integer, ByVal ForCol As Integer)
        On Error GoTo Err1
        Dim fontSz As Double
        Dim isItalic, isBold As Boolean
        msfgDest.Col = ForCol
        msfgDest.Row = SrcRow
        Dim fcolor, bColor As Integer
        fcolor = System.Drawing.ColorTranslator.ToOle(msfgDest.CellForeColor)
        bColor = System.Drawing.ColorTranslator.ToOle(msfgDest.CellBackColor)
        fontSz = msfgDest.CellFontSize
        If msfgDest.CellFontItalic = True Then
            isItalic = True
        End If
        If msfgDest.CellFontBold = True Then
            isBold = True
        End If

        msfgDest.Col = ForCol
        msfgDest.Row = DestRow
        msfgDest.CellForeColor = System.Drawing.ColorTranslator.FromOle(fcolor)
        msfgDest.CellBackColor = System.Drawing.ColorTranslator.FromOle(bColor)
        msfgDest.CellFontSize = fontSz
        If isItalic = True Then
            msfgDest.CellFontItalic = True
        End If
        If isBold = True Then
            msfgDest.CellFontBold = True
        End If


        Exit Function
Err1:
        modFunction.msglog(Err.Description & Space(10) & "CopyBSPLFormat", False, True)
    End Function
    ''' <summary>
    ''' Moves the schedule row at curr_row and its narration rows to position lessRow by repeatedly
    ''' moving the row now sitting at the block's last index; with lessRow above curr_row each move
    ''' pulls the next earlier block row in, so order is kept. Example: curr_row 10 with one
    ''' narration row at 11 and lessRow 4: row 11 goes to 4, the old row 10 is then at 11 and goes
    ''' to 4, ending as rows 4 and 5.
    ''' </summary>
    Function shiftValsDownSch(ByRef msfgDest As AxwingridCAERPV1.Axwingrid, ByVal curr_row As Integer, ByVal lessRow As Integer) As Boolean
        On Error GoTo Err1
        Dim iCtr As Integer
        Dim Findex, Lindex As Integer
        Dim LastNarrRow As Integer
        Dim ChildRow As Integer
        Findex = curr_row
        LastNarrRow = curr_row
        For iCtr = curr_row + 1 To msfgDest.Rows - 1
            ' Uses the form's SchTBIndexCol; the last row anywhere below whose index is curr_row's
            ' plus "*N" ends the block.
            If Trim(msfgDest.TextMatrix(curr_row, SchTBIndexCol)) & "*N" = Trim(msfgDest.TextMatrix(iCtr, SchTBIndexCol)) Then
                LastNarrRow = iCtr
            End If
        Next
        ChildRow = LastNarrRow
        For iCtr = ChildRow To curr_row Step -1

            msfgDest.RowPosition(ChildRow) = lessRow
        Next
        Exit Function
Err1:
        modFunction.msglog(Err.Description & Space(10) & "shiftValsDownSch", False, True)
    End Function
    ''' <summary>
    ''' Only a TotType of "POSITIVE" (any case, trimmed) does anything. It makes sure the grid ends
    ''' in a blank-index row and advances the caller's curr_row by one through ByRef. It then finds
    ''' the first blank-index row from there, writes the subtotal tag and an index of MainIndex plus
    ''' "*T" into it, and lifts it to StartRow with shiftValsDownBSPL. Example: curr_row 9, rows 10
    ''' and 11 indexed and row 12 blank: curr_row becomes 10, the total row is written at 12 and
    ''' then moved to StartRow.
    ''' </summary>
    Public Function AddTotalRow(ByRef msfgDest As AxwingridCAERPV1.Axwingrid, ByRef curr_row As Integer, ByVal dest_col As Integer, ByVal StartRow As Integer, ByVal TotType As String, ByVal TargetType As String, ByVal MainIndex As String) As Boolean
        On Error GoTo err1
        Dim SchCol, AmtCol, MainAmtCol, TBIndexCol, OrgSchCol, PrefixCol, ArgCol As Integer
        Dim StartPoint As Integer
        If TargetType = "PL" Then
            If dest_col = PLDespCol1 Then
                SchCol = PLSchCol1
                AmtCol = PLAmtCol1
                MainAmtCol = PLMainamtCol1
                TBIndexCol = PLTBIndexCol1
                OrgSchCol = PLOrgSchCol1
                PrefixCol = PLPrefixCol1
                ArgCol = PLArgCol1
            ElseIf dest_col = PLDespCol2 Then
                SchCol = PLSchCol2
                AmtCol = PLAmtCol2
                MainAmtCol = PLMainamtCol2
                TBIndexCol = PLTBIndexCol2
                OrgSchCol = PLOrgSchCol2
                PrefixCol = PLPrefixCol2
                ArgCol = PLArgCol2
            End If
        Else
            If dest_col = BSDespCol1 Then
                SchCol = BSSchCol1
                AmtCol = BSAmtCol1
                MainAmtCol = BSMainamtCol1
                TBIndexCol = BSTBIndexCol1
                OrgSchCol = BSOrgSchCol1
                ArgCol = BSArgCol1
                PrefixCol = BSOrgSchCol1
            ElseIf dest_col = BSDespCol2 Then
                SchCol = BSSchCol2
                AmtCol = BSAmtCol2
                MainAmtCol = BSMainamtCol2
                TBIndexCol = BSTBIndexCol2
                OrgSchCol = BSOrgSchCol2
                ArgCol = BSArgCol2
                PrefixCol = BSOrgSchCol2
            End If
        End If

        Dim iCtr As Integer
        Dim Lessrow As Integer
        Dim ChildRow As Integer


        If UCase(Trim(TotType)) = "POSITIVE" Then
            ' The appended blank row lets the scan below find a free row before it runs off the
            ' end of the grid.
            If Trim(msfgDest.TextMatrix(msfgDest.Rows - 1, TBIndexCol)) <> "" Then
                msfgDest.AddItem("")
            End If
            curr_row = curr_row + 1
            StartPoint = curr_row
            For iCtr = StartPoint To msfgDest.Rows - 1
                If Trim(msfgDest.TextMatrix(iCtr, TBIndexCol)) <> "" Then
                    StartPoint = StartPoint + 1
                Else
                    Exit For
                End If
            Next
            ' Replaces any tags already in that row's argument cell rather than adding to them.
            msfgDest.TextMatrix(StartPoint, ArgCol) = "#SUBTOTAL$POSITIVE|"
            msfgDest.TextMatrix(StartPoint, TBIndexCol) = MainIndex & "*T"
            shiftValsDownBSPL(msfgDest, StartPoint, dest_col, StartRow, TargetType)
        End If

        Exit Function
err1:
        msglog(Err.Description & Space(10) & "AddTotalRow", False, True)
    End Function
    ''' <summary>
    ''' Sums amt_col over stRow..EdRow inclusive after stripping thousands commas; Val turns blank
    ''' or non-numeric text into 0, and the running total is kept as text. Example: "1,200.50" and
    ''' "300" give "1500.5"; an empty range (EdRow below stRow) returns "".
    ''' </summary>
    Private Function calcTotalLess(ByVal msfgDest As AxwingridCAERPV1.Axwingrid, ByVal amt_col As Integer, ByVal stRow As Integer, ByVal EdRow As Integer) As String
        On Error GoTo err1
        calcTotalLess = ""
        Dim iCtr As Integer
        For iCtr = stRow To EdRow
            calcTotalLess = Val(calcTotalLess) + Val(Replace(msfgDest.TextMatrix(iCtr, amt_col), ",", ""))
        Next
        Exit Function
err1:
        msglog(Err.Description & Space(10) & "calcTotalLess", False, True)
    End Function
    ''' <summary>
    ''' Counts rows in stRow..EdRow inclusive whose index contains "*N" anywhere, compared without
    ''' regard to case; an empty range gives 0.
    ''' </summary>
    Private Function NarrRowsCount(ByVal msfgDest As AxwingridCAERPV1.Axwingrid, ByVal TBIndex_col As Integer, ByVal stRow As Integer, ByVal EdRow As Integer) As Integer
        On Error GoTo err1
        Dim i As Integer
        NarrRowsCount = 0
        For i = stRow To EdRow
            If InStr(1, msfgDest.TextMatrix(i, TBIndex_col), "*N", CompareMethod.Text) > 0 Then
                NarrRowsCount = NarrRowsCount + 1
            End If
        Next
        Exit Function
err1:
        msglog(Err.Description & Space(10) & "NarrRowsCount", False, True)
    End Function
    ''' <summary>
    ''' Walks every row once and draws the UndLine.BMP picture at the bottom of amtCol cells to
    ''' frame each run of visible rows tagged "#LESS$YES|". draw_flg is set by the first tagged row
    ''' of a run and cleared by the first later visible row that is neither tagged nor a narration
    ''' row, so narration rows inside a run do not end it. Each underlined row also gets total tags
    ''' in ArgCol, and the row below it is reset to the system window-text colour &amp;H80000008.
    ''' </summary>
    Sub PutLessLines(ByRef msfgDest As AxwingridCAERPV1.Axwingrid, ByVal amtCol As Integer, ByVal ArgCol As Integer, ByVal indexCol As Integer, ByVal DoubleLine As Boolean)
        On Error GoTo Err1
        Dim i, b As Integer
        Dim MyArr() As String
        Dim ArrStr As String
        Dim draw_flg As Boolean
        For i = 0 To msfgDest.Rows - 1

            ' Hidden rows (height 0) are left out of the framing and have any picture in their
            ' amtCol cell cleared.
            If msfgDest.RowHeight(i) > 0 Then
                If InStr(1, msfgDest.TextMatrix(i, ArgCol), "#LESS$YES|", CompareMethod.Text) > 0 Then

                    If Not (draw_flg) Then
                        draw_flg = True
                        msfgDest.Col = amtCol

                        ' A top line is drawn only when the row just above the run is a total row;
                        ' the line goes on the row above that total, at i - 2.
                        If InStr(1, msfgDest.TextMatrix(i - 1, indexCol), "*T", CompareMethod.Text) > 0 Then
                            msfgDest.Row = i - 2

                            ' Tag rule, repeated below: with no "#TOTAL$" yet, append
                            ' "#TOTAL$GRP|#TOTALCOLUMN$<amtCol>|"; otherwise, when the stored
                            ' column's leading number differs from amtCol, replace that entry with
                            ' a comma list. Example: "#TOTALCOLUMN$3|" with amtCol 7 becomes
                            ' "#TOTALCOLUMN$3,7|".
                            If (InStr(1, msfgDest.TextMatrix(msfgDest.Row, ArgCol), "#TOTAL$", CompareMethod.Text) = 0) Then
                                msfgDest.TextMatrix(msfgDest.Row, ArgCol) = msfgDest.TextMatrix(msfgDest.Row, ArgCol) & "#TOTAL$GRP|#TOTALCOLUMN$" & amtCol & "|"
                            Else
                                ArrStr = getArgColVal("TOTALCOLUMN", msfgDest.TextMatrix(msfgDest.Row, ArgCol))

                                If Val(ArrStr) <> amtCol Then
                                    msfgDest.TextMatrix(msfgDest.Row, ArgCol) = Replace(msfgDest.TextMatrix(msfgDest.Row, ArgCol), "#TOTALCOLUMN$" & Val(ArrStr) & "|", "", , , CompareMethod.Text)
                                    ArrStr = ArrStr & "," & amtCol
                                    msfgDest.TextMatrix(msfgDest.Row, ArgCol) = msfgDest.TextMatrix(msfgDest.Row, ArgCol) & "#TOTALCOLUMN$" & ArrStr & "|"
                                End If
                            End If

                            msfgDest.CellPictureAlignment = wingridCAERPV1.FlexPictureAlignmentConstants.flexPicAlignLeftBottom
                            msfgDest.CellPicture = modFunction.WingridCellPicture(curdir1 & "\Icons\UndLine.BMP", 0, 0, 0, 0)
                            msfgDest.Row = msfgDest.Row + 1
                            msfgDest.CellForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
                        End If
                    End If
                Else

                    If InStr(1, msfgDest.TextMatrix(i, indexCol), "*N", CompareMethod.Text) = 0 Then
                        If draw_flg Then

                            draw_flg = False
                            msfgDest.Col = amtCol
                            ' Single line: underline the nearest non-narration row above i, the
                            ' last real row of the run. Double line: underline row i - 1 here and
                            ' row i itself further down.
                            If DoubleLine = False Then
                                For b = (i - 1) To 0 Step -1
                                    If InStr(1, msfgDest.TextMatrix(b, indexCol), "*N", CompareMethod.Text) = 0 Then

                                        msfgDest.Row = b
                                        Exit For
                                    End If

                                Next
                            Else
                                msfgDest.Row = i - 1
                            End If
                            msfgDest.CellPictureAlignment = wingridCAERPV1.FlexPictureAlignmentConstants.flexPicAlignLeftBottom
                            msfgDest.CellPicture = modFunction.WingridCellPicture(curdir1 & "\Icons\UndLine.BMP", 0, 0, 0, 0)
                            If (InStr(1, msfgDest.TextMatrix(msfgDest.Row, ArgCol), "#TOTAL$", CompareMethod.Text) = 0) Then
                                msfgDest.TextMatrix(msfgDest.Row, ArgCol) = msfgDest.TextMatrix(msfgDest.Row, ArgCol) & "#TOTAL$GRP|#TOTALCOLUMN$" & amtCol & "|"
                            Else
                                ArrStr = getArgColVal("TOTALCOLUMN", msfgDest.TextMatrix(msfgDest.Row, ArgCol))
                                If Val(ArrStr) <> amtCol Then
                                    msfgDest.TextMatrix(msfgDest.Row, ArgCol) = Replace(msfgDest.TextMatrix(msfgDest.Row, ArgCol), "#TOTALCOLUMN$" & Val(ArrStr) & "|", "", , , CompareMethod.Text)

                                    ArrStr = ArrStr & "," & amtCol
                                    msfgDest.TextMatrix(msfgDest.Row, ArgCol) = msfgDest.TextMatrix(msfgDest.Row, ArgCol) & "#TOTALCOLUMN$" & ArrStr & "|"
                                End If
                            End If
                            msfgDest.Row = msfgDest.Row + 1
                            msfgDest.CellForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)

                            ' The second line of a double line goes under row i, the first row
                            ' after the run.
                            If DoubleLine = True Then
                                draw_flg = False
                                msfgDest.Col = amtCol
                                msfgDest.Row = i
                                msfgDest.CellPictureAlignment = wingridCAERPV1.FlexPictureAlignmentConstants.flexPicAlignLeftBottom
                                msfgDest.CellPicture = modFunction.WingridCellPicture(curdir1 & "\Icons\UndLine.BMP", 0, 0, 0, 0)
                                If (InStr(1, msfgDest.TextMatrix(msfgDest.Row, ArgCol), "#TOTAL$", CompareMethod.Text) = 0) Then
                                    msfgDest.TextMatrix(msfgDest.Row, ArgCol) = msfgDest.TextMatrix(msfgDest.Row, ArgCol) & "#TOTAL$GRP|#TOTALCOLUMN$" & amtCol & "|"
                                Else
                                    ArrStr = getArgColVal("TOTALCOLUMN", msfgDest.TextMatrix(msfgDest.Row, ArgCol))
                                    If Val(ArrStr) <> amtCol Then
                                        msfgDest.TextMatrix(msfgDest.Row, ArgCol) = Replace(msfgDest.TextMatrix(msfgDest.Row, ArgCol), "#TOTALCOLUMN$" & Val(ArrStr) & "|", "", , , CompareMethod.Text)

                                        ArrStr = ArrStr & "," & amtCol
                                        msfgDest.TextMatrix(msfgDest.Row, ArgCol) = msfgDest.TextMatrix(msfgDest.Row, ArgCol) & "#TOTALCOLUMN$" & ArrStr & "|"
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Else
                msfgDest.Col = amtCol
                msfgDest.Row = i
                msfgDest.CellPicture = ""
            End If
        Next
        Exit Sub
Err1:
        modFunction.msglog(Err.Description & Space(10) & "PutLessLines", False, True)
    End Sub
#End Region
#Region "Move Child Row Under Its Parent"
    ''' <summary>
    ''' Finds the parent of the schedule row at ChildRow by its dotted index (the child's text up to
    ''' its last ".", so "1.2.5" looks for "1.2"), copies the parent's less tag down, and moves the
    ''' child block to just after the parent's run of children. The block runs from ChildRow to the
    ''' last row with a non-blank index and is moved with RowPosition one row at a time from its
    ''' bottom, which keeps its order.
    ''' </summary>
    Sub MoveChildUnderParent(ByVal msfgDest As AxwingridCAERPV1.Axwingrid, ByVal SchTBIndexCol As Integer, ByVal ChildRow As Integer, ByVal amountcol As Integer, ByVal PrevYrAmountCol As Integer)
        On Error GoTo err1
        Dim i As Integer
        Dim LastRowFromParent As Integer
        Dim Lessrow As Integer
        Dim ChildRow1 As Integer
        Dim RootStr As String
        Dim lastrow As Integer
        Dim str As String
        str = ""
        ' With no "." in the index RootStr is empty and no parent can match, so lastrow stays 0
        ' and str stays empty.
        RootStr = Mid(Trim(msfgDest.TextMatrix(ChildRow, SchTBIndexCol)), 1, InStrRev(Trim(msfgDest.TextMatrix(ChildRow, SchTBIndexCol)), "."))

        For i = ChildRow - 1 To 0 Step -1
            If Trim(msfgDest.TextMatrix(i, SchTBIndexCol)) & "." = RootStr Then
                lastrow = i
                str = Trim(msfgDest.TextMatrix(i, SchTBIndexCol))
                Exit For

            End If
        Next

        Dim iCtr As Integer
        ' Scans from just below the parent: rows whose root is the parent's index plus "."
        ' (siblings, including their narration rows) and other narration rows are passed over, and
        ' the first other row stops the scan and becomes the target. If every row through ChildRow
        ' qualifies, the target is ChildRow. Example: parent "1.2" at row 5, rows 6 and 7 under
        ' "1.2.", row 8 "1.3" gives 8.
        For iCtr = lastrow + 1 To ChildRow

            RootStr = Mid(Trim(msfgDest.TextMatrix(iCtr, SchTBIndexCol)), 1, InStrRev(Trim(msfgDest.TextMatrix(iCtr, SchTBIndexCol)), "."))
            If str & "." = RootStr Then
                LastRowFromParent = iCtr
            Else
                If InStr(1, msfgDest.TextMatrix(iCtr, SchTBIndexCol), "*N") > 0 Then
                    LastRowFromParent = iCtr
                Else
                    LastRowFromParent = iCtr
                    Exit For
                End If
            End If
        Next
        ' A parent tagged less makes the child less too. The tag is appended and both amounts are
        ' negated through CheckForDecimal. The child's description is indented ten spaces, and
        ' each narration row below it, to the end of the grid, is indented eight. This runs even
        ' when the child needs no move.
        If InStr(1, msfgDest.TextMatrix(lastrow, SchOrgNumCol), "#LESS$YES|") > 0 Then
            msfgDest.TextMatrix(ChildRow, SchOrgNumCol) = msfgDest.TextMatrix(ChildRow, SchOrgNumCol) & "#LESS$YES|"
            msfgDest.TextMatrix(ChildRow, amountcol) = Val(CheckForDecimal(msfgDest.TextMatrix(ChildRow, amountcol), True, "")) * -1
            msfgDest.TextMatrix(ChildRow, amountcol) = CheckForDecimal(msfgDest.TextMatrix(ChildRow, amountcol), False, "")

            msfgDest.TextMatrix(ChildRow, PrevYrAmountCol) = Val(CheckForDecimal(msfgDest.TextMatrix(ChildRow, PrevYrAmountCol), True, "")) * -1
            msfgDest.TextMatrix(ChildRow, PrevYrAmountCol) = CheckForDecimal(msfgDest.TextMatrix(ChildRow, PrevYrAmountCol), False, "")

            msfgDest.TextMatrix(ChildRow, SchDespCol) = Space(CInt("8") + 2) & Trim(msfgDest.TextMatrix(ChildRow, SchDespCol))
            For iCtr = ChildRow + 1 To msfgDest.Rows - 1
                If InStr(1, msfgDest.TextMatrix(iCtr, SchTBIndexCol), "*N") > 0 Then
                    msfgDest.TextMatrix(iCtr, SchDespCol) = Space("8") & msfgDest.TextMatrix(iCtr, SchDespCol)
                End If

            Next

        End If
        ' The scan stopped at the child itself, so it already sits in place.
        If LastRowFromParent = ChildRow Then
            Exit Sub
        End If

        Lessrow = ChildRow
        Dim lastSchRow As Integer
        Dim objControlRowArr() As Control
        Dim i1 As Integer
        lastSchRow = ChildRow
        ' lastSchRow is the last row below the child with any index, or the child itself.
        For iCtr = ChildRow + 1 To msfgDest.Rows - 1
            If Trim(msfgDest.TextMatrix(iCtr, SchTBIndexCol)) <> "" Then
                lastSchRow = iCtr
            End If
        Next
        ChildRow1 = lastSchRow

        ' Each pass moves the row now at lastSchRow to the target; with the target above ChildRow
        ' the block lands in order. Example: target 8, child at 12, last indexed row 13: two moves
        ' put them at 8 and 9.
        For iCtr = lastSchRow To Lessrow Step -1

            msfgDest.RowPosition(ChildRow1) = LastRowFromParent
        Next

        Exit Sub
err1:
        msglog(Err.Description & Space(10) & "MoveChildUnderParent", False, True)

    End Sub
#End Region
    ''' <summary>
    ''' Tags or untags trial-balance rows with "#HIDE$YES|" in column 21 of MSFgTrialBal, from row 8
    ''' down, touching only rows whose column 11 passes IsNormalIndex. Without erase_flag, a row is
    ''' tagged when columns 8 and 9 are both blank and column 18 is not "H", and the tag is never
    ''' added twice. With erase_flag every occurrence is removed, matched case-sensitively. Nothing
    ''' happens unless prevYrFigExist also reports true for the grid.
    ''' </summary>
    Private Sub updateArgumentCol(ByRef erase_flag As Boolean)
        On Error GoTo err1
        If TallyTB = False Then Exit Sub ''not required if not tallying trial balance with balance sheet
        If prevYrFigExist(MSFgTrialBal) = False Then Exit Sub
        Dim i As Integer
        For i = 8 To MSFgTrialBal.Rows - 1
            If IsNormalIndex(MSFgTrialBal.TextMatrix(i, 11)) = True Then
                If Not erase_flag Then
                    If Trim(MSFgTrialBal.TextMatrix(i, 8)) = "" And Trim(MSFgTrialBal.TextMatrix(i, 9)) = "" And Trim(MSFgTrialBal.TextMatrix(i, 18)) <> "H" Then
                        If InStr(1, MSFgTrialBal.TextMatrix(i, 21), "#HIDE$YES|") = 0 Then
                            MSFgTrialBal.TextMatrix(i, 21) = MSFgTrialBal.TextMatrix(i, 21) & "#HIDE$YES|"
                        End If
                    End If
                Else
                    MSFgTrialBal.TextMatrix(i, 21) = Replace(MSFgTrialBal.TextMatrix(i, 21), "#HIDE$YES|", "", , , CompareMethod.Binary)
                End If
            End If
        Next
        Exit Sub
err1:
        msglog(Err.Description & Space(10) & "updateArgumentCol", False, True)
    End Sub
End Class
