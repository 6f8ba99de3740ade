' Sorts string arrays in place by number or by date with a recursive quicksort, exports the
' linked-ledgers grid to a new Excel workbook, opens the balance sheet and profit-and-loss views,
' and carries out a drag-copy of a mapping from one trial balance row onto later rows. QuickSort
' calls quicksortpartition, which calls Swap, and a partition error is logged and rethrown to the
' QuickSort level that called it. The drag-copy state is shared through copyDragRow, CopyDragCol
' and CopyStarted. SetPicturesToSelCol draws four picture boxes as a frame around the selection,
' and MSFgTrialBal_SelChange redraws that frame while CopyStarted is set. The picL, picT, picB and
' picR boxes pass mouse presses on to the grid's own handlers, and CopyTxt applies the mapping and
' clears CopyStarted.
Option Strict Off
Option Explicit On
Imports TelvaNix.modProperty
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class frmTB
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sorts TempArray from low to high inclusive. A TempSort of "DATE" compares items as calendar
    ''' days, and any other value compares them with Val, so "12abc" counts as 12 and "abc" as 0.
    ''' Each level splits the range at the pivot position p that the partition returns and recurses
    ''' on both sides without p, and a range where low &gt;= high is left as it is.
    ''' </summary>
    Sub QuickSort(ByRef TempArray() As String, ByVal low As Integer, ByVal high As Integer, Optional ByRef TempSort As String = "")
        ' A rethrown partition error lands here and is logged, and then this level returns
        ' normally, so the outer recursion levels go on sorting the rest of the array.
        On Error GoTo quicksort_Err
        Dim p As Integer
        If (low < high) Then
            p = quicksortpartition(TempArray, low, high, TempSort)
            QuickSort(TempArray, low, p - 1, TempSort)
            QuickSort(TempArray, p + 1, high, TempSort)
        End If
        Exit Sub
quicksort_Err:
        msglog((Err.Description & Space(10) & "QuickSort"), False, True)
    End Sub

    ''' <summary>
    ''' Uses a(low) as the pivot. It moves i up past items &lt;= pivot and j down past items &gt;
    ''' pivot, and swaps each pair found on the wrong side. It then swaps the pivot into a(j) and
    ''' returns j. Example: {"5","3","8","1"}, low 0, high 3: i stops at "8" and j stops at "1",
    ''' which gives {"5","3","1","8"}. Next, i reaches high (3) and j drops to 2, so the loop ends,
    ''' and the final swap gives {"1","3","5","8"} and returns 2.
    ''' </summary>
    Private Function quicksortpartition(ByRef a() As String, ByVal low As Integer, ByVal high As Integer, Optional ByRef TempSort As String = "") As Integer
        On Error GoTo quicksort_Err
        Dim pivotitem As Object
        Dim j As Integer
        Dim i As Object
        i = low
        j = high
        ' For dates the pivot stays text and CDate converts it at each comparison, so text that
        ' will not parse raises an error into the handler.
        If TempSort = "DATE" Then pivotitem = a(low) Else pivotitem = Val(a(low))
        While (i < j)

            If TempSort = "DATE" Then
                ' A DateDiff from a(i) to the pivot of zero days or more means a(i) falls on or
                ' before the pivot's day.
                Do While (DateDiff(Microsoft.VisualBasic.DateInterval.Day, CDate(a(i)), CDate(pivotitem)) >= 0)
                    i = i + 1
                    ' Stopping at high keeps i inside the range when every item is <= pivot.
                    If (i = high) Then
                        Exit Do
                    End If
                Loop
                Do While (DateDiff(Microsoft.VisualBasic.DateInterval.Day, CDate(pivotitem), CDate(a(j))) > 0)
                    j = j - 1
                    ' Stopping at low keeps j inside the range when every item is above the pivot.
                    If (j = low) Then
                        Exit Do
                    End If
                Loop
            Else

                Do While (Val(a(i)) <= pivotitem)
                    i = i + 1
                    If (i = high) Then
                        Exit Do
                    End If
                Loop
                Do While (Val(a(j)) > pivotitem)
                    j = j - 1
                    If (j = low) Then
                        Exit Do
                    End If
                Loop
            End If


            If (i < j) Then
                Swap(a(i), a(j))
            End If
        End While

        ' a(j) is the last position holding an item <= pivot, so swapping the pivot there puts it
        ' in its sorted place.
        Swap(a(low), a(j))
        quicksortpartition = j
        Exit Function

quicksort_Err:
        ' The exception is captured and then rethrown after logging, so the calling QuickSort
        ' stops this branch instead of recursing on a bad index.
        Dim partitionErr As System.Exception = Err.GetException()
        msglog((Err.Description & Space(10) & "quicksortpartition"), False, True)
        Throw partitionErr
    End Function

    Sub Swap(ByRef a As String, ByRef b As String)
        On Error GoTo quicksort_Err
        Dim temp As String
        temp = a
        a = b
        b = temp
        Exit Sub

quicksort_Err:
        msglog((Err.Description & Space(10) & "Swap"), False, True)
    End Sub


    ''' <summary>
    ''' Builds a new workbook whose first sheet is named "Ledgers Linked". FrmTBExportGridToExecl
    ''' fills the sheet from MsfgLedgers and returns the last row written. Excel is made visible
    ''' only after borders and row heights are set.
    ''' </summary>
    Private Sub ExportLedgerLinkedToXl()

        Dim xlapp, NewBook, xlSheet As Object
        Dim row, ExcelBegCol, rowlast, i As Integer
        On Error GoTo ErrHandler

        CreateExcelappObject(xlapp)

        xlapp.Workbooks.add 'Add New WorkBook

        NewBook = xlapp.Workbooks(1) 'Set WorkBook
        xlSheet = NewBook.Worksheets(1)

        With xlSheet 'Renames Current worksheet
            .Name = "Ledgers Linked"
        End With

        rowlast = FrmTBExportGridToExecl(MsfgLedgers, 1, xlapp, NewBook, xlSheet, True)
        ExcelBegCol = 0
        ' Grid columns 50 wide or narrower are not counted, so ExcelBegCol becomes the right-hand
        ' column of the range that gets borders and row height.
        For i = 0 To MsfgLedgers.Cols - 1
            If MsfgLedgers.ColWidth(i) > 50 Then
                ExcelBegCol = ExcelBegCol + 1
            End If
        Next

        ExcelBordering(xlSheet, ExcelBegCol, rowlast)

        With xlSheet
            .Range(.Cells(1, 1), .Cells(rowlast, ExcelBegCol)).rowheight = 15
        End With


        xlapp.Visible = True
        Exit Sub
ErrHandler:
        ' Showing Excel on failure leaves the partly filled workbook visible rather than running
        ' hidden.
        If xlapp IsNot Nothing Then xlapp.Visible = True
        msglog((Err.Description & Space(10) & "ExportLedgerLinkedToXl"), False, True)
    End Sub

    Private Sub mnuBalSheet_Click()
        Dim TempNegBal As Boolean
        On Error GoTo mnuBalSheet_Click_Error

        ' Stops unless the "BS" feature is available in the current status. PrepareBS fills
        ' TempNegBal, and a True value brings up the negative balance message.
        If CheckIfFeatureAvailableForCurStatus("BS") = False Then Exit Sub

        If PrepareBS(TempNegBal, True) Then
            If TempNegBal = True Then displayNegativeBalMsg()

            If MsfgBS.Visible = True Then
                MsfgBS.Focus()
            End If
        End If

        Exit Sub

mnuBalSheet_Click_Error:
        msglog((Err.Description & Space(10) & "mnuBalSheet_Click"), False, True)
    End Sub

    Private Sub mnuProfitandLoss_Click()
        Dim TempNegBal As Boolean
        On Error GoTo mnuProfitandLoss_Click_Error

        ' Same flow as the balance sheet menu, using the "PL" feature code and PreparePL.
        If CheckIfFeatureAvailableForCurStatus("PL") = False Then Exit Sub

        If PreparePL(TempNegBal, True) Then
            If TempNegBal = True Then displayNegativeBalMsg()
            If MsfgPL.Visible = True Then
                MsfgPL.Focus()
            End If
        End If

        Exit Sub

mnuProfitandLoss_Click_Error:
        msglog((Err.Description & Space(10) & "mnuProfitandLoss_Click"), False, True)
    End Sub

    ''' <summary>
    ''' Applies the tree mapping of the dragged row (copyDragRow) to the later visible rows up to k,
    ''' and k is ByRef because it may be lowered here. Column 6 of tree row 1 holds the index of the
    ''' tree column that is compared with the dragged row's column 15 text. Each row that changes
    ''' adds the first letter of its column 11 to a "|" list without repeats. Example: "Asset",
    ''' "Admin", "Bank" give "A|B|", and colorUnlinked_event is then called with "A" and then "B".
    ''' </summary>
    Private Sub CopyTxt(ByRef k As Integer)
        On Error GoTo mnuProfitandLoss_Click_Error

        Dim TempReturn, k1 As Integer
        Dim i As Short
        Dim TempStr, TextStr As String
        Dim MatchRow As Boolean
        i = frmTBMap.MSFgTree.TextMatrix(1, 6)
        TextStr = MSFgTrialBal.TextMatrix(copyDragRow, 15)
        TempStr = ""

        If TextStr <> "" Then
            For k1 = 0 To frmTBMap.MSFgTree.Rows - 1
                If TextStr = UCase(Trim(frmTBMap.MSFgTree.TextMatrix(k1, i))) Then
                    frmTBMap.MSFgTree.Row = k1
                    MatchRow = True
                    Exit For
                End If
            Next
            ' With no tree node matching the dragged row, no row changes and CopyStarted keeps its
            ' value.
            If MatchRow = False Then Exit Sub

            TempReturn = getrownum(CStr(8), 11, MSFgTrialBal, 1)
            ' A k above the row returned by getrownum becomes that row minus one, so with a return
            ' of 40, k = 50 becomes 39, while k = 40 stays 40.
            If k > TempReturn Then k = TempReturn - 1
            For k1 = copyDragRow + 1 To k
                ' Hidden rows (height 0), rows marked "H" and rows with an empty column 18 are
                ' skipped.
                If MSFgTrialBal.RowHeight(k1) > 0 Then
                    If MSFgTrialBal.TextMatrix(k1, 18) <> "H" And MSFgTrialBal.TextMatrix(k1, 18) <> "" Then
                        MSFgTrialBal.Row = k1
                        frmTBMap.MSFgTree.Col = Val(frmTBMap.MSFgTree.TextMatrix(1, 4))
                        If TextStr <> UCase(Trim(MSFgTrialBal.TextMatrix(k1, 15))) Then
                            ' Rows already holding the same mapping text, or text containing "|",
                            ' are left alone. Otherwise the tree's double-click handler applies
                            ' the selected tree node to the selected grid row.
                            If InStr(1, MSFgTrialBal.TextMatrix(k1, 15), "|") = 0 Then
                                frmTBMap.MSFgTree_DblClick(Nothing, New System.EventArgs())
                                ' A letter already in TempStr jumps to Next so it is recorded
                                ' once.
                                If InStr(1, TempStr, Mid(MSFgTrialBal.TextMatrix(k1, 11), 1, 1)) > 0 Then GoTo skipthis
                                TempStr = TempStr & Mid(MSFgTrialBal.TextMatrix(k1, 11), 1, 1) & "|"
                            End If
                        End If
                    End If
                End If
skipthis:
            Next
            CopyStarted = False
            Dim UnlinkednamelistM, CUR As String
            ' Takes TempStr apart one "|"-ended letter at a time until no separator is left.
            Do While InStr(1, TempStr, "|") > 0
                UnlinkednamelistM = Mid(TempStr, 1, InStr(1, TempStr, "|") - 1)
                TempStr = Mid(TempStr, InStr(1, TempStr, "|") + 1)
                colorUnlinked_event(UnlinkednamelistM, False)
            Loop
        End If

        Exit Sub

mnuProfitandLoss_Click_Error:
        TextStr = Err.Description & Space(10) & "CopyTxt"
        msglog((TextStr), False, True)
    End Sub


    ''' <summary>
    ''' Works in twips. vTop is the grid top plus the header row plus the rows from TopRow up to
    ''' copyDragRow, and vWidth is the width of the visible columns left of CopyDragCol, capped at
    ''' the grid width. Example: grid top 600, header 300, TopRow 5, copyDragRow 7, rows of 240 give
    ''' vTop = 600 + 300 + 480 = 1380. The frame height runs from the start row to RowSel and is
    ''' capped at the grid height.
    ''' </summary>
    Public Sub SetPicturesToSelCol(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef picL As PictureBox, ByRef picT As PictureBox, ByRef picB As PictureBox, ByRef picR As PictureBox)
        On Error GoTo learn_setpic_error
        Dim vTop As Integer
        Dim vWidth As Integer
        Dim i As Integer
        Dim vheight As Single
        Dim startselrow As Integer

        vTop = VB6.PixelsToTwipsY(msfg1.Top) + msfg1.RowHeight(0)
        For i = msfg1.TopRow To copyDragRow - 1
            vTop = vTop + msfg1.RowHeight(i)
        Next
        vWidth = 0
        For i = 0 To CopyDragCol - 1
            If msfg1.ColIsVisible(i) Then
                vWidth = vWidth + msfg1.ColWidth(i)
            End If
            If vWidth > VB6.PixelsToTwipsX(msfg1.Width) Then
                vWidth = VB6.PixelsToTwipsX(msfg1.Width)
                Exit For
            End If
        Next
        If msfg1.RowIsVisible(msfg1.Row) Then
            startselrow = msfg1.Row
        Else
            startselrow = msfg1.TopRow
        End If
        ' When the selection ends above the first row counted, there is nothing on screen to
        ' frame, so all four sides are hidden.
        If startselrow > msfg1.RowSel Then
            picT.Visible = False
            picL.Visible = False
            picB.Visible = False
            picR.Visible = False
        Else
            For i = startselrow To msfg1.RowSel
                vheight = vheight + msfg1.RowHeight(i)
            Next
            picL.BringToFront()
            picT.BringToFront()
            picB.BringToFront()
            picR.BringToFront()
            picT.Top = VB6.TwipsToPixelsY(vTop)
            picT.Left = VB6.TwipsToPixelsX(vWidth)
            picT.Width = VB6.TwipsToPixelsX(msfg1.ColWidth(msfg1.Col))
            If vheight <= VB6.PixelsToTwipsY(msfg1.Height) Then
                picL.Height = VB6.TwipsToPixelsY(vheight)
            Else
                picL.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(msfg1.Height))
            End If
            picL.Top = VB6.TwipsToPixelsY(vTop)
            picL.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(picT.Left))
            picB.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(picT.Left))
            ' The extra 30 twips let the bottom bar reach across the corner it shares with the
            ' right bar.
            picB.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(picT.Width) + 30)
            picB.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(picL.Top) + VB6.PixelsToTwipsY(picL.Height))
            picR.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(picL.Top))
            picR.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(picL.Height))
            picR.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(picL.Left) + msfg1.ColWidth(msfg1.Col))
            picL.Visible = True
            ' The top bar shows only when the current row is on screen, so a frame that starts off
            ' screen has an open top.
            If msfg1.RowIsVisible(msfg1.Row) Then
                picT.Visible = True
            Else
                picT.Visible = False
            End If
            picB.Visible = True
            picR.Visible = True
            ' Shows the dragged cell's text in a tooltip 100 twips below the frame, lined up to
            ' end at the right bar.
            If Trim(msfg1.TextMatrix(copyDragRow, CopyDragCol)) <> "" Then
                lbltooltip.Text = "  " & msfg1.TextMatrix(copyDragRow, CopyDragCol)
                pictooltip.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(picB.Top) + 100)
                lbltooltip.AutoSize = True
                lbltooltip.Left = 0
                lbltooltip.Top = 0
                pictooltip.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(lbltooltip.Width) + 200)
                pictooltip.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(picR.Left) - VB6.PixelsToTwipsX(pictooltip.Width))
                pictooltip.BackColor = lbltooltip.BackColor
                pictooltip.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(lbltooltip.Height) + 50)
                lbltooltip.Visible = True
                lbltooltip.BringToFront()
            End If
        End If
        Exit Sub
learn_setpic_error:
        ' Turns grid Redraw on so that a failure does not leave the grid without repainting.
        msfg1.Redraw = True
        msglog((Err.Description & Space(10) & "SetPicturesToSelCol"), False, True)
    End Sub

    ''' <summary>
    ''' Hides the grid tooltip. During a drag-copy it hides the picL/picR/picB/picT frame and draws
    ''' the picSL/picST/picSB/picSR frame around the new selection.
    ''' </summary>
    Private Sub MSFgTrialBal_SelChange(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MSFgTrialBal.SelChange
        On Error GoTo MSFgTrialBal_SelChange_Error
        lblgtooltip.Visible = False
        If CopyStarted Then
            picL.Visible = False
            picR.Visible = False
            picB.Visible = False
            picT.Visible = False
            SetPicturesToSelCol(MSFgTrialBal, picSL, picST, picSB, picSR)
        End If
        Exit Sub

MSFgTrialBal_SelChange_Error:
        msglog((Err.Description & Space(10) & "MSFgTrialBal_SelChange"), False, True)
    End Sub

    Private Sub cbPic_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles cbPic.MouseMove
        ' Turns .NET values into VB6 style: MouseButtons.Left (&H100000) becomes 1 and Right
        ' (&H200000) becomes 2, Keys.Shift (&H10000) becomes 1 and Control (&H20000) becomes 2,
        ' and pixels become twips. Only the cursor reset below acts on them.
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)
        '
        On Error GoTo cbPicMouse_Err
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Exit Sub
        '
cbPicMouse_Err:
        msglog((Err.Description & Space(10) & "cbPic_MouseMove_FrmTB"), False, True)
    End Sub

    Private Sub picB_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles picB.MouseDown
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)
        On Error GoTo picB_MouseDown_Err
        ' Passes the converted press to the grid's MouseDown handler, so pressing on the frame
        ' acts as a press on the grid.
        MSFgTrialBal_MouseDownEvent(MSFgTrialBal, New AxwingridCAERPV1.__wingrid_MouseDownEvent(Button, Shift, X, Y))
        Exit Sub
picB_MouseDown_Err:
        msglog((Err.Description & Space(10) & "picB_MouseDown"), False, True)
    End Sub

    Private Sub picL_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles picL.MouseDown
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)
        On Error GoTo picL_MouseDown_Err
        ' Same forwarding as picB, for the left side of the frame.
        MSFgTrialBal_MouseDownEvent(MSFgTrialBal, New AxwingridCAERPV1.__wingrid_MouseDownEvent(Button, Shift, X, Y))
        Exit Sub
picL_MouseDown_Err:
        msglog((Err.Description & Space(10) & "picL_MouseDown"), False, True)
    End Sub

    Private Sub picT_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles picT.MouseDown
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)
        On Error GoTo picT_MouseDown_Err
        ' Same forwarding, for the top side.
        MSFgTrialBal_MouseDownEvent(MSFgTrialBal, New AxwingridCAERPV1.__wingrid_MouseDownEvent(Button, Shift, X, Y))
        Exit Sub
picT_MouseDown_Err:
        msglog((Err.Description & Space(10) & "picT_MouseDown"), False, True)
    End Sub

    Private Sub picR_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles picR.MouseDown
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)
        On Error GoTo picR_MouseDown_Err
        ' Same forwarding, for the right side.
        MSFgTrialBal_MouseDownEvent(MSFgTrialBal, New AxwingridCAERPV1.__wingrid_MouseDownEvent(Button, Shift, X, Y))
        Exit Sub
picR_MouseDown_Err:
        msglog((Err.Description & Space(10) & "picR_MouseDown"), False, True)
    End Sub

    Private Sub picB_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles picB.MouseUp
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)
        On Error GoTo picB_MouseUp_Err
        ' Passes the release to the grid's MouseUp handler, so a drag that ends over the bottom
        ' bar still finishes on the grid.
        MSFgTrialBal_MouseUpEvent(MSFgTrialBal, New AxwingridCAERPV1.__wingrid_MouseUpEvent(Button, Shift, X, Y))
        Exit Sub
picB_MouseUp_Err:
        msglog((Err.Description & Space(10) & "picB_MouseUp"), False, True)
    End Sub
End Class
