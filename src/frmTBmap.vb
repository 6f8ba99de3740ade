' Shows a tree of rows in the MSFgTree grid as a drop-down laid over the current cell of
' frmTB.MSFgTrialBal, and writes the tree row the user picks back into that grid or into
' frmTB.MsfgCrDr. Loading runs Load, then form_load_manual, then loadList, the tree setup calls,
' formatTReeList and PlaceList. Row 1 of the loaded table holds the column numbers that the
' handlers read through get_TextMatrix(1, n). Entering the tree moves its cursor to the row
' already matched to the current trial balance row, using GetMappedRow and then
' GetSpecialMappingRow. Double-click or Enter on a linkable row runs ValidGroupNature, which
' checks the natures, asks for confirmation and stores the mapping. Escape, leaving the tree or a
' finished mapping hides the form rather than closing it, and the RowColChange handler keeps the
' cursor on the tree column, using HaltRowColChange to ignore the events its own moves raise.
Imports Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class frmTBMap
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Set to 1 at the end of Load. The Activated handler goes past its early exits only while this
	''' is 1, and it clears the flag at once, so its body runs at most once per Load.
	''' </summary>
	Public frmTBmap_loadcompleted As Byte
	''' <summary>
	''' Once this is 1, the Activated handler returns early, so MdiParent is assigned only on the
	''' first activation after a load. Nothing in this class sets it back to 0.
	''' </summary>
	Public frmTBmapactivated As Byte
	
	''' <summary>
	''' Set to 1 just before the RowColChange handler moves Row or Col itself. The event that this
	''' move raises then clears the flag and returns without acting on it.
	''' </summary>
	Dim HaltRowColChange As Byte
	''' <summary>
	''' Holds the tree column number after the RowColChange handler has pulled the cursor back. A
	''' later move to the right-hand neighbour column is compared against this value.
	''' </summary>
	Dim oldColNum As Integer
	
	''' <summary>
	''' Must run after the tree has been loaded and after frmTB.MSFgTrialBal has the target cell
	''' current, because Place_GridList measures that cell. The grid is first sized in form
	''' coordinates. The form is then moved to where the grid landed, and the grid is reset to the
	''' form's origin.
	''' </summary>
	Public Sub PlaceList()
		On Error GoTo ErrHand
		
		Place_GridList(frmTB.MSFgTrialBal, MSFgTree)
		
		
		' The columns just right and left of the tree column are set to 15 twips wide. This keeps
		' them almost invisible, yet the arrow keys can still step into them, and
		' MSFgTree_RowColChange treats such a step as a tree move.
		MSFgTree.set_ColWidth((MSFgTree.get_TextMatrix(1, 4)) + 1, 15) 
		MSFgTree.set_ColWidth((MSFgTree.get_TextMatrix(1, 4)) - 1, 15) 
        ' Drops the form below the grid's header row. Row 0's height is divided by 1.25 before it
        ' is added, so a 300-twip header moves the form down 240 twips.
        Top = TwipsToPixelsY(PixelsToTwipsY(MSFgTree.Top) + MSFgTree.get_RowHeight(0) / 1.25)
        Left = MSFgTree.Left
        MSFgTree.Top = 0
		MSFgTree.Left = 0
		' Hides the column whose number is stored in (1,17) by giving it zero width.
		MSFgTree.set_ColWidth(MSFgTree.get_TextMatrix(1, 17), 0) 
        MSFgTree.set_ColWidth(MSFgTree.get_TextMatrix(1, 4), MSFgTree.get_ColWidth(MSFgTree.get_TextMatrix(1, 4)) - MSFgTree.get_ColWidth(MSFgTree.get_TextMatrix(1, 17)))
        ' Adds 100 twips to each dimension of the grid, so the form's edge does not clip the grid.
        Width = TwipsToPixelsX(PixelsToTwipsX(MSFgTree.Width) + 100)
        Height = TwipsToPixelsY(PixelsToTwipsY(MSFgTree.Height) + 100)
        Exit Sub
ErrHand: 
		msglog(Err.Description & Space(10) & "PlaceList_frmTBMap", False, True)
	End Sub
	
	''' <summary>
	''' Widens msfg1 by ColsToShift columns and moves every cell from column TReeStartCol onward
	''' that many places to the right, leaving the vacated cells blank. Example: with 5 columns, a
	''' start of 1 and a shift of 2, the grid grows to 7 columns and the loop moves column 4 to 6, 3
	''' to 5, 2 to 4 and 1 to 3, so columns 1 and 2 end empty.
	''' </summary>
	Private Sub ShiftColsToRight(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef TReeStartCol As Integer, ByRef ColsToShift As Integer)
        On Error GoTo ErrHand
        Dim rowCounter As Integer
        Dim ColCounter As Integer

        msfg1.Cols = msfg1.Cols + ColsToShift
        For rowCounter = 0 To msfg1.Rows - 1
            ' Copies from the right-most old column down to the start column. This order means no
            ' cell is overwritten before its own value has moved.
            For ColCounter = msfg1.Cols - ColsToShift - 1 To TReeStartCol Step -1
                msfg1.set_TextMatrix(rowCounter, ColCounter + ColsToShift, msfg1.get_TextMatrix(rowCounter, ColCounter))
                msfg1.set_TextMatrix(rowCounter, ColCounter, "")
            Next
        Next
	    Exit Sub
ErrHand: 
		msglog(Err.Description & Space(10) & "ShiftColsToRight", False, True)
	End Sub
	
    Private Sub frmTBMap_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Activated
        Try
            ' While the global AvoidfrmActivated is 1, activation is ignored completely and the
            ' load flag is left untouched.
            If AvoidfrmActivated = 1 Then
                Exit Sub
            End If

            If frmTBmap_loadcompleted = 0 Then
                Exit Sub
            End If

            ' The load flag is cleared before the activated flag is checked. This way a second
            ' activation after the same load returns at the earlier test.
            frmTBmap_loadcompleted = 0
            If frmTBmapactivated = 1 Then
                Exit Sub
            End If
            frmTBmapactivated = 1
            ' Attaches the form to MDIItax as an MDI child.
            Me.MdiParent = MDIItax
          
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "frmTBMap_Activated", False, True)
        End Try
    End Sub
    Private Sub frmTBMap_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim KeyCode As Integer = eventArgs.KeyCode
        ' Dividing KeyData by &H10000 moves the modifier bits down, so Shift gives 1, Control
        ' gives 2 and Alt gives 4. Ctrl+Tab therefore arrives as 2 and Ctrl+Shift+Tab as 3.
        Dim Shift As Integer = eventArgs.KeyData \ &H10000
        On Error GoTo ErrHand


        ' FormKeyDownEvent takes KeyCode ByRef and sets it to 0 for any key it swallows.
        FormKeyDownEvent(KeyCode, Shift)

        ' A zeroed KeyCode means the key was swallowed, so the event is marked handled and goes no
        ' further.
        If KeyCode = 0 Then
            eventArgs.Handled = True
        End If
        Exit Sub
ErrHand: 
		msglog(Err.Description & Space(10) & "Form_KeyDown_frmTBMap", False, True)
	End Sub
    Public Sub frmTBMap_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Load
        On Error GoTo ErrHand
        form_load_manual()
        ' form_load_manual traps its own errors, so this flag is set even when the tree could not
        ' be loaded.
        frmTBmap_loadcompleted = 1
        Exit Sub
ErrHand: 
		msglog(Err.Description & Space(10) & "Form_Load_frmTBMap", False, True)
	End Sub
	
	''' <summary>
	''' Colours the tree column to match the branches of MSFgTree_DblClick. Rows that cannot be
	''' linked (nature H, S or T, or Y with a blank literal column 11) get a grey background. Rows
	''' that can be linked (Y with column 11 filled, or a nature that starts with "F/") get a
	''' coloured foreground. All other rows are left as they are.
	''' </summary>
	Private Sub formatTReeList(ByRef msfgMain As AxwingridCAERPV1.Axwingrid)
		
		Dim TreeNatureCol As Short
		Dim r As Integer
		On Error GoTo ErrHand
		
		
		' TreeNatureCol is the column number stored in (1,11). The blank test further on reads the
		' literal column 11 instead.
		TreeNatureCol = MSFgTree.get_TextMatrix(1, 11)
		' Walks from the last row up to row 0. Each matching row becomes the current cell, so the
		' cursor is left on the matching row with the lowest index.
		For r = msfgMain.Rows - 1 To 0 Step - 1
			If Trim(msfgMain.get_TextMatrix(r, TreeNatureCol)) = "H" Or Trim(msfgMain.get_TextMatrix(r, TreeNatureCol)) = "S" Or Trim(msfgMain.get_TextMatrix(r, TreeNatureCol)) = "T" Or ((Trim(msfgMain.get_TextMatrix(r, 11)) = "" Or Trim(msfgMain.get_TextMatrix(r, 11)) = "-") And Trim(msfgMain.get_TextMatrix(r, TreeNatureCol)) = "Y") Then
				msfgMain.Col = MSFgTree.get_TextMatrix(1, 4)
				msfgMain.ColSel = MSFgTree.get_TextMatrix(1, 4)
				msfgMain.Row = r
				msfgMain.RowSel = r
				' With FillStyle set to repeat, the colour assignment below applies to the whole
				' selection, which here is the single tree-column cell of row r.
				msfgMain.FillStyle = wingridCAERPV1.FlexFillStyleConstants.flexFillRepeat
				msfgMain.CellBackColor = System.Drawing.ColorTranslator.FromOle(&HF0F0F0)
			Else
                If Trim(msfgMain.get_TextMatrix(r, TreeNatureCol)) = "Y" Or InStr(1, Trim(msfgMain.get_TextMatrix(r, TreeNatureCol)), "F/") = 1 Then
                    If ((Trim(msfgMain.get_TextMatrix(r, 11)) <> "" And Trim(msfgMain.get_TextMatrix(r, 11)) <> "-") Or InStr(1, Trim(msfgMain.get_TextMatrix(r, TreeNatureCol)), "F/") = 1) Then
                        msfgMain.Col = MSFgTree.get_TextMatrix(1, 4)
                        msfgMain.ColSel = MSFgTree.get_TextMatrix(1, 4)
                        msfgMain.Row = r
                        msfgMain.RowSel = r
                        msfgMain.FillStyle = wingridCAERPV1.FlexFillStyleConstants.flexFillRepeat
                        msfgMain.CellForeColor = System.Drawing.ColorTranslator.FromOle(&H800000)
                    End If
                End If
            End If
        Next
        Exit Sub
ErrHand: 
		msglog(Err.Description & Space(10) & "formatTReeList_frmTBMap", False, True)
	End Sub
	
	''' <summary>
	''' Lays msfgReqrdList over msfgMain, starting at the left edge of msfgMain's current cell. It
	''' then widens the tree column to fit its longest visible text, within the right edge of
	''' msfgMain. Twips and pixels are converted both ways, because positions are in pixels while
	''' cell metrics and widths are in twips.
	''' </summary>
	Private Sub Place_GridList(ByRef msfgMain As AxwingridCAERPV1.Axwingrid, ByRef msfgReqrdList As AxwingridCAERPV1.Axwingrid)
		
		Dim ctrl As Object
		Dim colWid As Integer
		
		Dim NoOfRows As Integer
		Dim r As Integer
		
		Dim ColNum As Integer
        Dim PictBox As PictureBox
		On Error GoTo ErrHand
		
		' The owning form is held as Object, so its pictooltip picture box can be reached by late
		' binding for text measurement.
		ctrl = msfgReqrdList.FindForm
		
		ColNum = CShort(MSFgTree.get_TextMatrix(1, 4))
		NoOfRows = msfgReqrdList.Rows
		
		msfgReqrdList.Top = TwipsToPixelsY(PixelsToTwipsY(msfgMain.Top))
		' The list is made two rows (the global rowheight) shorter than the main grid.
		msfgReqrdList.Height = TwipsToPixelsY(PixelsToTwipsY(msfgMain.Height) - (2 * rowheight))
		msfgReqrdList.Left = TwipsToPixelsX(PixelsToTwipsX(msfgMain.Left) + msfgMain.CellLeft)
		' The starting width is the width of the cell the list drops from. It only grows from here
		' when some text is measured wider.
		msfgReqrdList.set_ColWidth(ColNum, msfgMain.CellWidth)
		
		msfgReqrdList.Visible = True
		
		msfgReqrdList.set_ColAlignment(ColNum, wingridCAERPV1.FlexAlignmentConstants.flexAlignLeftCenter) 
		If NoOfRows > 0 Then
			colWid = msfgReqrdList.get_ColWidth(ColNum)
			For r = 0 To msfgReqrdList.Rows - 1
                PictBox = ctrl.pictooltip
                If txtsettings(msfgReqrdList.get_TextMatrix(r, ColNum), PictBox, False, True) > colWid Then
                    ' Rows with zero height are collapsed out of view, so their text does not
                    ' widen the column.
                    If msfgReqrdList.get_RowHeight(r) > 0 Then
                        colWid = txtsettings(msfgReqrdList.get_TextMatrix(r, ColNum), PictBox, False, True)
                    End If
                End If
            Next
			
            If colWid > msfgReqrdList.get_ColWidth(ColNum) Then
                ' Adds extra room when there are more than nine rows, so the text is not covered
                ' when a vertical scrollbar shows. Example: a widest text of 2000 twips with 12
                ' rows becomes 2350; with 5 rows it becomes 2100.
                If NoOfRows > 9 Then
                    colWid = colWid + 350
                Else
                    colWid = colWid + 100
                End If

                ' Caps the width at the space from the cell's left edge to the right edge of
                ' msfgMain. Example: a main grid 3000 twips wide with CellLeft 1200 caps the
                ' column at 1800.
                If colWid > PixelsToTwipsX(msfgMain.Width) - msfgMain.CellLeft Then
                    colWid = PixelsToTwipsX(msfgMain.Width) - msfgMain.CellLeft
                End If
                msfgReqrdList.set_ColWidth(ColNum, colWid)
            End If
        End If
		
		' The control takes the full column width. The column is then narrowed by 350 twips so its
		' text stays clear of the scrollbar and border inside the control.
		msfgReqrdList.Width = TwipsToPixelsX(msfgReqrdList.get_ColWidth(ColNum))
		msfgReqrdList.set_ColWidth(ColNum, msfgReqrdList.get_ColWidth(ColNum) - 350)
		msfgReqrdList.BringToFront()
		Exit Sub
ErrHand: 
		msglog(Err.Description & Space(10) & "Place_GridList", False, True)
	End Sub
	
    Private Sub frmTBMap_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error GoTo ErrHand

        ' Clearing IsfrmTBMapLoad lets form_load_manual run its full load again the next time the
        ' form is opened.
        IsfrmTBMapLoad = 0
        Unset_loadedformslist(Me.Name)
        Me.Dispose()
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "Form_Unload", False, True)
    End Sub

    Private Sub MSFgTree_KeyPressEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_KeyPressEvent) Handles MSFgTree.KeyPressEvent
        On Error GoTo ErrHand
        ' Only keys typed on the tree column are passed to SetGridCharRow, together with the
        ' description column stored in (1,7).
        If MSFgTree.Col = Val(MSFgTree.get_TextMatrix(1, 4)) Then
            SetGridCharRow(MSFgTree, CShort(MSFgTree.get_TextMatrix(1, 7)), eventArgs.keyAscii, True)
        End If
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "MSFgTree_KeyPress", False, True)
    End Sub

    Private Sub MSFgTree_MouseDownEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_MouseDownEvent) Handles MSFgTree.MouseDownEvent
        On Error GoTo ErrHand

        If MSFgTree.Col = Val(MSFgTree.get_TextMatrix(1, 4)) Then
            ' Only clicks on the tree column go to TreeMousedownEvent, which receives the click
            ' position.
            TreeMousedownEvent(MSFgTree, eventArgs.x, eventArgs.y, 0)
        End If

        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "MSFgTree_MouseDown", False, True)
    End Sub

    Private Sub msfgtree_MouseUpEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_MouseUpEvent) Handles MSFgTree.MouseUpEvent
        On Error GoTo ErrHead

        ' Collapses any dragged range to the current cell before focusing the tree, so later code
        ' that reads Row and Col sees one cell.
        MSFgTree.RowSel = MSFgTree.Row
        MSFgTree.ColSel = MSFgTree.Col
        MSFgTree.Focus()

        Exit Sub
ErrHead:
        msglog(Err.Description & Space(10) & "msfgtree_MouseUp_frmTB", False, True)
    End Sub

    ''' <summary>
    ''' Keeps the cursor on the tree column, whose number is stored in (1,4). A step into the narrow
    ''' neighbour columns is turned into a tree action, and the cursor is then put back. Example:
    ''' with the tree in column 4, Right moves to column 5, TreeRowColChangeEvent runs, and Col
    ''' returns to 4.
    ''' </summary>
    Private Sub MSFgTree_RowColChange(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MSFgTree.RowColChange
        On Error GoTo ErrHand

        Dim NatureCol As Integer
        Dim DetailCol As Integer
        Dim indexcol As Integer
        Dim SSC As String
        Dim DotOccur As Integer
        Dim blanklevel As Integer
        Dim DecreasedColNum As Integer
        Dim IncreasedColNum As Integer
        Dim LevelCol As String
        Dim RowToSel As Integer
        NatureCol = CShort(MSFgTree.get_TextMatrix(1, 2))
        DetailCol = CShort(MSFgTree.get_TextMatrix(1, 6))
        indexcol = Val(MSFgTree.get_TextMatrix(1, 10))
        LevelCol = Trim(MSFgTree.get_TextMatrix(1, 16))
        DecreasedColNum = MSFgTree.get_TextMatrix(1, 4) - 1
        IncreasedColNum = MSFgTree.get_TextMatrix(1, 4) + 1
        ' This value is replaced before it is read, because the left-move branch is the only
        ' reader and it assigns GetParentRow's result first.
        RowToSel = MSFgTree.CellTop

        ' The column numbers above are read before this test, but a suppressed event uses none of
        ' them.
        If HaltRowColChange = 1 Then
            HaltRowColChange = 0
            Exit Sub
        End If

        SSC = Trim(MSFgTree.get_TextMatrix(MSFgTree.Row, LevelCol))

        ' When the level column holds a backslash, the key is the text after the first one.
        ' Otherwise the key comes from the detail column.
        If InStr(1, MSFgTree.get_TextMatrix(MSFgTree.Row, LevelCol), "\") > 0 Then
            SSC = Trim(Mid(MSFgTree.get_TextMatrix(MSFgTree.Row, LevelCol), InStr(1, MSFgTree.get_TextMatrix(MSFgTree.Row, LevelCol), "\") + 1))
        Else
            SSC = Trim(MSFgTree.get_TextMatrix(MSFgTree.Row, DetailCol))
        End If
        SSC = RemoveEmptyIndexVal(SSC, indexcol)

        ' Counts the dots in the key, and each dot adds three spaces of indent. Example: "2.1.3"
        ' has 2 dots, so blanklevel is 6.
        DotOccur = Len(SSC) - Len(Replace(SSC, ".", ""))
        blanklevel = DotOccur * 3

        ' A step to the right is skipped here when oldColNum is not past the tree column. It is
        ' still handled by the neighbour-column checks below.
        If MSFgTree.Col = IncreasedColNum And oldColNum <= MSFgTree.get_TextMatrix(1, 4) Then
        Else
            If MSFgTree.Col = DecreasedColNum Then
                ' A step to the left on a row whose nature cell is just its indent, or its indent
                ' followed by "+ ", moves the cursor to the parent row instead, if there is one.
                If MSFgTree.get_TextMatrix(MSFgTree.Row, NatureCol) = Space(blanklevel) & "+ " Or MSFgTree.get_TextMatrix(MSFgTree.Row, NatureCol) = Space(blanklevel) Then
                    ' Set before Row and Col change, so that the event raised by the change
                    ' returns at once.
                    HaltRowColChange = 1
                    RowToSel = GetParentRow(MSFgTree, (MSFgTree.Row), 0)
                    If RowToSel <> -1 Then MSFgTree.Row = RowToSel
                    MSFgTree.Col = MSFgTree.get_TextMatrix(1, 4)
                End If
            End If
        End If

        ' The cursor is still on a neighbour column here, either because the step was to the right
        ' or because the row did not match the indent test above. The move is therefore passed to
        ' TreeRowColChangeEvent.
        If MSFgTree.Col = MSFgTree.get_TextMatrix(1, 4) + 1 Or MSFgTree.Col = MSFgTree.get_TextMatrix(1, 4) - 1 Then
            TreeRowColChangeEvent(MSFgTree, 0, "")
        End If

        If MSFgTree.Col = MSFgTree.get_TextMatrix(1, 4) + 1 Or MSFgTree.Col = MSFgTree.get_TextMatrix(1, 4) - 1 Then
            ' Puts the cursor back on the tree column and records it in oldColNum. The halt flag
            ' swallows the event this move raises.
            HaltRowColChange = 1
            MSFgTree.Col = MSFgTree.get_TextMatrix(1, 4)
            oldColNum = CShort(MSFgTree.get_TextMatrix(1, 4))
        End If
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "MSFgTree_RowColChange", False, True)
    End Sub

    ''' <summary>
    ''' Has two roles. On the column stored in (1,17), a non-empty cell fills and shows
    ''' frmTB.MsfgLedgers with the ledgers for the row's column 8 value. On the tree column, the
    ''' row's nature decides what happens: expand, show a message, or map the row to the trial
    ''' balance row and hide the form.
    ''' </summary>
    Public Sub MSFgTree_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MSFgTree.DblClick
        On Error GoTo ErrHand
        Dim msgstr As String

        Dim LIndex As Integer
        Dim intRtn As Short
        Dim withheadererror As Boolean

        Dim ExitRowColBool As Boolean
        Dim redrawbool As Boolean


        LIndex = CShort(MSFgTree.get_TextMatrix(1, 15))

        If MSFgTree.Col <> Val(MSFgTree.get_TextMatrix(1, 4)) Then
            If MSFgTree.Col = Val(MSFgTree.get_TextMatrix(1, 17)) Then
                ' The ledgers grid is emptied first, so a later Rows count of 0 shows that
                ' linked_ledgers found nothing, and the grid then stays hidden.
                frmTB.MsfgLedgers.Rows = 0
                frmTB.MsfgLedgers.Cols = 0
                If Trim(MSFgTree.get_TextMatrix(MSFgTree.Row, MSFgTree.Col)) <> "" Then
                    msgstr = Trim(MSFgTree.get_TextMatrix(MSFgTree.Row, 8))
                    frmTB.MsfgLedgers.Visible = False
                    frmTB.linked_ledgers(msgstr)
                    If frmTB.MsfgLedgers.Rows <> 0 Then
                        frmTB.MsfgLedgers.Visible = True
                        frmTB.PlaceList(frmTB.MSFgTrialBal, frmTB.MsfgLedgers, 0)
                        ' Splits the ledgers grid into half and two quarters of its width. The
                        ' first column is then narrowed by 300 twips, leaving room for the border.
                        frmTB.MsfgLedgers.set_ColWidth(0, PixelsToTwipsX(frmTB.MsfgLedgers.Width) / 2)
                        frmTB.MsfgLedgers.set_ColWidth(1, PixelsToTwipsX(frmTB.MsfgLedgers.Width) / 4)
                        frmTB.MsfgLedgers.set_ColWidth(2, PixelsToTwipsX(frmTB.MsfgLedgers.Width) / 4)
                        frmTB.MsfgLedgers.set_ColWidth(0, frmTB.MsfgLedgers.get_ColWidth(0) - 300)
                    End If
                    MSFgTree.Col = Val(MSFgTree.get_TextMatrix(1, 4))
                End If
            End If
        Else
            intRtn = MSFgTree.get_TextMatrix(1, 11)

            ' Rows of nature H, S or T only expand or collapse, in the same way as a step from the
            ' keyboard.
            If Trim(MSFgTree.get_TextMatrix(MSFgTree.Row, intRtn)) = "H" Or Trim(MSFgTree.get_TextMatrix(MSFgTree.Row, intRtn)) = "S" Or Trim(MSFgTree.get_TextMatrix(MSFgTree.Row, intRtn)) = "T" Then
                TreeRowColChangeEvent(MSFgTree, 0, "")
            Else
                ' A Y row with a blank literal column 11 cannot be linked. Message 1030 is shown
                ' with the row's description, and the map stays open.
                If (Trim(MSFgTree.get_TextMatrix(MSFgTree.Row, 11)) = "" Or Trim(MSFgTree.get_TextMatrix(MSFgTree.Row, 11)) = "-") And Trim(MSFgTree.get_TextMatrix(MSFgTree.Row, intRtn)) = "Y" Then
                    MsgWelrezo("1030", "Heading", Trim(MSFgTree.get_TextMatrix(MSFgTree.Row, MSFgTree.get_TextMatrix(1, 7))), "")

                    MSFgTree.Focus()

                    Exit Sub
                Else
                    ' And binds tighter than Or, so this test reads as: column 11 filled and
                    ' nature Y, or a nature that starts with "F/".
                    If (Trim(MSFgTree.get_TextMatrix(MSFgTree.Row, 11)) <> "" And Trim(MSFgTree.get_TextMatrix(MSFgTree.Row, 11)) <> "-") And Trim(MSFgTree.get_TextMatrix(MSFgTree.Row, intRtn)) = "Y" Or InStr(1, Trim(MSFgTree.get_TextMatrix(MSFgTree.Row, intRtn)), "F/") = 1 Then
                        ' frmTB's Redraw and ExitRowColChange settings are saved and switched off
                        ' during the check, and restored on both outcomes. This keeps the trial
                        ' balance grid from repainting or reacting to row changes while the
                        ' mapping is written.
                        redrawbool = frmTB.MSFgTrialBal.Redraw
                        ExitRowColBool = frmTB.ExitRowColChange

                        frmTB.MSFgTrialBal.Redraw = 0
                        frmTB.ExitRowColChange = True
                        If MSFgTree.Visible Then
                            ' withheadererror is passed on to ValidGroupNature, and from there to
                            ' UpdateTBGrd as callColorUnlinkedEvent. It is True only when the tree
                            ' is visible.
                            withheadererror = True
                        End If

                        If ValidGroupNature(withheadererror) = False Then
                            If MSFgTree.Visible Then
                                MSFgTree.Focus()
                            Else
                                If frmTB.MSFgTrialBal.Visible Then
                                    frmTB.MSFgTrialBal.Focus()
                                End If
                            End If

                            frmTB.ExitRowColChange = ExitRowColBool
                            frmTB.MSFgTrialBal.Redraw = redrawbool
                            Exit Sub
                        Else
                            frmTB.ExitRowColChange = ExitRowColBool
                            frmTB.MSFgTrialBal.Redraw = redrawbool
                        End If

                        ' A True result means the check and any mapping step are over, so the
                        ' drop-down is hidden and not closed.
                        Me.Visible = False
                    Else
                        ' Every other row is rejected with message 1031, and focus returns to the
                        ' tree.
                        MsgWelrezo("1031", "", "", "")
                        MSFgTree.Focus()
                        Exit Sub
                    End If
                End If
            End If

        End If
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "MSFgTree_DblClick", False, True)
    End Sub

    ''' <summary>
    ''' Returns False only when the user declines a confirmation, and the caller then keeps the map
    ''' open. It returns True when the natures match, when the user confirms, when an "M" row pairs
    ''' opposite natures, or when the negative-value message was shown. Apart from that last case,
    ''' the mapping is then written before the function returns.
    ''' </summary>
    Private Function ValidGroupNature(Optional ByVal callColorUnlinkedEvent As Boolean = False) As Boolean
        On Error GoTo Errhand
        Dim Level As Integer


        Dim TempTrialBalanceGroupNature As String
        Dim ItemToBeMapperIndexdgrpNature As String
        Dim indexnum As String
        Dim validgrp As Boolean
        Dim tmpmap As String
        Dim ItemToBecMapped As String
        Dim TemActualValue As String
        Dim redrawbool As Boolean
        Dim msgstr As String
        Dim withheadererror As String
        Dim msgstr2 As String
        Dim msgstr3 As String

        validgrp = False

        ' Level is the column number stored in (1,15). The "M" test below reads the literal column
        ' 15 of the tree row.
        Level = CShort(MSFgTree.get_TextMatrix(1, 15))
        indexnum = frmTB.GetTgtIndex_trialBal(frmTB.MSFgTrialBal.Row, frmTB.MSFgTrialBal)

        ItemToBeMapperIndexdgrpNature = UCase(Trim(MSFgTree.get_TextMatrix(MSFgTree.Row, 15)))
        TempTrialBalanceGroupNature = UCase(Trim(frmTB.MSFgTrialBal.get_TextMatrix(frmTB.MSFgTrialBal.Row, 20)))
        ItemToBecMapped = UCase(Trim(MSFgTree.get_TextMatrix(MSFgTree.Row, Level)))
        ' A nature the user has changed by hand in frmTB takes the place of the row's own nature
        ' in column 20.
        If Trim(frmTB.ChangedgrpNature) <> "" Then
            TempTrialBalanceGroupNature = UCase(frmTB.ChangedgrpNature)
        End If
        TemActualValue = ""

        If TempTrialBalanceGroupNature <> ItemToBecMapped Then
            ' The "Positive" argument is read from column 30 of the tree row. When it is YES, the
            ' amount is converted with getActualValue, using the credit in column 9 if it is
            ' nonzero and otherwise the debit in column 8.
            tmpmap = getArgColVal("Positive", MSFgTree.get_TextMatrix(MSFgTree.Row, 30))

            If UCase(Trim(tmpmap)) = "YES" Then
                If Val(frmTB.MSFgTrialBal.get_TextMatrix(frmTB.MSFgTrialBal.Row, 9)) <> 0 Then
                    TemActualValue = frmTB.getActualValue(frmTB.MSFgTrialBal.get_TextMatrix(frmTB.MSFgTrialBal.Row, 9), "C", MSFgTree.get_TextMatrix(MSFgTree.Row, Level))
                Else
                    If Val(frmTB.MSFgTrialBal.get_TextMatrix(frmTB.MSFgTrialBal.Row, 8)) <> 0 Then
                        TemActualValue = frmTB.getActualValue(frmTB.MSFgTrialBal.get_TextMatrix(frmTB.MSFgTrialBal.Row, 8), "D", MSFgTree.get_TextMatrix(MSFgTree.Row, Level))

                    End If
                End If

                ' A negative converted amount shows message 1330 with both nature names and
                ' returns True at once, without writing any mapping.
                If Val(TemActualValue) < 0 Then
                    MsgWelrezo("1330", "Tly|Link", GetTLYNature(TempTrialBalanceGroupNature, True) & "|" & GetTLYNature(ItemToBecMapped, True), "")
                    validgrp = False
                    ValidGroupNature = True
                    Exit Function
                End If
            End If


            If ItemToBeMapperIndexdgrpNature <> "M" Then
                redrawbool = frmTB.MSFgTrialBal.Redraw
                ' Redraw is turned on while the confirmation box is shown, so the grid behind it
                ' repaints. The saved value is then put back.
                frmTB.MSFgTrialBal.Redraw = True
                msgstr = "1032"
                withheadererror = "TlyGroupNature|LinkGroupNature"
                msgstr2 = GetTLYNature(TempTrialBalanceGroupNature, True) & "|" & GetTLYNature(ItemToBecMapped, True)
                msgstr3 = ""
                If MsgWelrezo(msgstr, withheadererror, msgstr2, msgstr3) = vbYes Then
                    validgrp = True
                    ValidGroupNature = True
                End If
                frmTB.MSFgTrialBal.Redraw = redrawbool
            Else


                If ItemToBeMapperIndexdgrpNature = "M" And ((TempTrialBalanceGroupNature = "L" And ItemToBecMapped <> "A") Or (TempTrialBalanceGroupNature = "A" And ItemToBecMapped <> "L") Or (TempTrialBalanceGroupNature = "E" And ItemToBecMapped <> "I") Or (TempTrialBalanceGroupNature = "I" And ItemToBecMapped <> "E")) Then
                    redrawbool = frmTB.MSFgTrialBal.Redraw
                    frmTB.MSFgTrialBal.Redraw = True
                    msgstr = "1032"
                    withheadererror = "TlyGroupNature|LinkGroupNature"
                    msgstr2 = GetTLYNature(TempTrialBalanceGroupNature, True) & "|" & GetTLYNature(ItemToBecMapped, True)
                    msgstr3 = ""
                    If MsgWelrezo(msgstr, withheadererror, msgstr2, msgstr3) = vbYes Then
                        validgrp = True
                        ValidGroupNature = True
                    End If
                    frmTB.MSFgTrialBal.Redraw = redrawbool
                Else
                    validgrp = True
                    ValidGroupNature = True
                End If

            End If
        Else
            ' Matching natures pass without a prompt, but validgrp stays False and is passed on to
            ' UpdateTBGrd in that state.
            validgrp = False
            ValidGroupNature = True
        End If
        If ValidGroupNature Then
            ' When column 18 is "N", both credit and debit are positive, and a row is selected in
            ' frmTB.MsfgCrDr, the mapping is written to that row. The description comes from the
            ' column in (1,13), or from the one in (1,7) when that is blank or "-". The index
            ' comes from column 8 of the tree row.
            If frmTB.MSFgTrialBal.get_TextMatrix(frmTB.MSFgTrialBal.Row, 18) = "N" AndAlso Val(frmTB.MSFgTrialBal.get_TextMatrix(frmTB.MSFgTrialBal.Row, 9)) > 0 AndAlso Val(frmTB.MSFgTrialBal.get_TextMatrix(frmTB.MSFgTrialBal.Row, 8)) > 0 AndAlso frmTB.CrDrSelRow <> -1 Then
                frmTB.setMapValue_thisIndx(MSFgTree, frmTB.MSFgTrialBal, CStr(MSFgTree.Row), frmTB.MsfgCrDr.get_TextMatrix(frmTB.MsfgCrDr.Row, 2), "")
                If Trim(MSFgTree.get_TextMatrix(MSFgTree.Row, MSFgTree.get_TextMatrix(1, 13))) = "" Or Trim(MSFgTree.get_TextMatrix(MSFgTree.Row, MSFgTree.get_TextMatrix(1, 13))) = "-" Then
                    frmTB.MsfgCrDr.set_TextMatrix(frmTB.MsfgCrDr.Row, 1, MSFgTree.get_TextMatrix(MSFgTree.Row, MSFgTree.get_TextMatrix(1, 7)))
                Else
                    frmTB.MsfgCrDr.set_TextMatrix(frmTB.MsfgCrDr.Row, 1, MSFgTree.get_TextMatrix(MSFgTree.Row, MSFgTree.get_TextMatrix(1, 13)))
                End If
                frmTB.MsfgCrDr.set_TextMatrix(frmTB.MsfgCrDr.Row, 2, MSFgTree.get_TextMatrix(MSFgTree.Row, 8))
                frmTB.placeCrDrgrid()
            Else
                ' Otherwise the trial balance row itself is updated, and it is given the index
                ' that was read before any prompt appeared.
                UpdateTBGrd(frmTB.MSFgTrialBal, MSFgTree, frmTB.MSFgTrialBal.Row, MSFgTree.get_TextMatrix(MSFgTree.Row, MSFgTree.get_TextMatrix(1, 7)), MSFgTree.Row, validgrp, False, -1, False, callColorUnlinkedEvent)
                frmTB.setMapValue_thisIndx(MSFgTree, frmTB.MSFgTrialBal, CStr(MSFgTree.Row), indexnum, "")
            End If
        End If
        Exit Function
Errhand:
        withheadererror = Err.Description & Space(10) & "ValidGroupNature"
        msglog(withheadererror, False, True)
    End Function

    ''' <summary>
    ''' Sums the heights of rows 0 through uptorow, or with colflag the widths of columns 0 through
    ''' uptorow, both ends included. Example: three rows of 240 twips with uptorow 2 give 720.
    ''' </summary>
    Private Function sumheight(ByVal uptorow As Integer, Optional ByRef colflag As Boolean = False) As Integer
        On Error GoTo ErrHead
        Dim tmpcount As Integer
        Dim sumhei As Integer
        If colflag = False Then
            For tmpcount = 0 To uptorow
                sumhei = (MSFgTree.get_RowHeight(tmpcount)) + sumhei
            Next tmpcount
            sumheight = sumhei
        Else
            For tmpcount = 0 To uptorow
                sumhei = MSFgTree.get_ColWidth(tmpcount) + sumhei
            Next tmpcount
            sumheight = sumhei
        End If
        Exit Function
ErrHead:
        msglog(Err.Description & Space(10) & "sumheight", False, True)
    End Function

    Private Sub MSFgTree_KeyDownEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_KeyDownEvent) Handles MSFgTree.KeyDownEvent
        On Error GoTo ErrHand
        FormKeyDownEvent(eventArgs.keyCode, eventArgs.shift)
        ' A key zeroed by FormKeyDownEvent is ignored. Escape hands focus back to the trial
        ' balance before hiding the form, and Enter acts like a double-click.
        If eventArgs.keyCode = 0 Then
            Exit Sub
        ElseIf eventArgs.keyCode = System.Windows.Forms.Keys.Escape Then
            frmTB.MSFgTrialBal.Focus()
            Me.Visible = False
        ElseIf eventArgs.keyCode = System.Windows.Forms.Keys.Enter Then
            MSFgTree_DblClick(MSFgTree, New System.EventArgs())
        End If
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "MSFgTree_KeyDown", False, True)
    End Sub

    Private Sub MSFgTree_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MSFgTree.Leave
        On Error GoTo ErrHand
        ' The form is only meant to be seen while the tree has focus, so any loss of focus hides
        ' it.
        Me.Visible = False
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "MSFgTree_LostFocus", False, True)
    End Sub

    ''' <summary>
    ''' Builds the lookup keys for the current trial balance row and its ancestors, then moves the
    ''' tree cursor to the row they match.
    ''' </summary>
    Private Sub MSFgTree_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MSFgTree.Enter
        On Error GoTo ErrHand
        Dim ItemToBeUnlinked As String
        Dim ItemToBeMarkedForSelection As Integer
        Dim indexnum As String
        Dim RowInCrDrGrid As String
        Dim GrpLdgr As String
        Dim RowInCrDrGridLevel As String
        Dim GrpIndexnum As String
        Dim blnkrsult As String
        Dim TlyGrpNature As String
        Dim rowtoselect As Integer
        GrpLdgr = ""


        ' The index in column 15 of the row is replaced by the index in column 2 of the current
        ' frmTB.MsfgCrDr row when that cell is not blank.
        indexnum = Trim(frmTB.MSFgTrialBal.get_TextMatrix(frmTB.MSFgTrialBal.Row, 15))
        RowInCrDrGrid = Trim(frmTB.MsfgCrDr.get_TextMatrix(frmTB.MsfgCrDr.Row, 2))
        If RowInCrDrGrid <> "" Then
            indexnum = RowInCrDrGrid
        End If
        blnkrsult = "BLNKGRPLDGR"
        ' The row's column 4 value is used as a key unless the row's column 21 arguments give
        ' BLNKGRPLDGR as YES. A filled column 1 in the current MsfgCrDr row then takes its place.
        If getArgColVal(blnkrsult, frmTB.MSFgTrialBal.get_TextMatrix(frmTB.MSFgTrialBal.Row, 21)) <> "YES" Then
            GrpLdgr = UCase(Trim(frmTB.MSFgTrialBal.get_TextMatrix(frmTB.MSFgTrialBal.Row, 4)))
        End If
        ItemToBeUnlinked = CStr(frmTB.MSFgTrialBal.Row)


        GrpIndexnum = Trim(frmTB.MsfgCrDr.get_TextMatrix(frmTB.MsfgCrDr.Row, 1))
        If GrpIndexnum <> "" Then
            GrpLdgr = GrpIndexnum
        End If
        If frmTB.ChangedgrpNature <> "" Then
            TlyGrpNature = frmTB.ChangedgrpNature
        Else
            TlyGrpNature = frmTB.MSFgTrialBal.get_TextMatrix(frmTB.MSFgTrialBal.Row, 20)
        End If
        RowInCrDrGridLevel = GrpLdgr
        ItemToBeMarkedForSelection = frmTB.MSFgTrialBal.Row
        ' rowtoselect starts at 0, the Integer default, so the loop always runs at least once.
        While rowtoselect <> -1
            rowtoselect = GetParentRow(frmTB.MSFgTrialBal, ItemToBeMarkedForSelection, 0)

            If rowtoselect <> -1 Then
                ItemToBeMarkedForSelection = rowtoselect
                ' Climbs the parents of the row in parallel '#'-joined lists. Each ancestor with
                ' the same nature adds its column 4 value (or nothing after the '#' when it is
                ' flagged blank) to both name lists, and adds its row number to ItemToBeUnlinked.
                ' Example: row 12 named X, whose parent row 7 named Y has the same nature, gives
                ' "X#Y" and "12#7".
                If TlyGrpNature = frmTB.MSFgTrialBal.get_TextMatrix(ItemToBeMarkedForSelection, 20) Or ay_First_part <= 2019 Then
                    blnkrsult = "BLNKGRPLDGR"
                    If getArgColVal(blnkrsult, frmTB.MSFgTrialBal.get_TextMatrix(ItemToBeMarkedForSelection, 21)) = "YES" Then
                        RowInCrDrGridLevel = RowInCrDrGridLevel & "#"
                    Else
                        RowInCrDrGridLevel = RowInCrDrGridLevel & "#" & UCase(Trim(frmTB.MSFgTrialBal.get_TextMatrix(ItemToBeMarkedForSelection, 4)))
                    End If
                    ' When ay_First_part is at most 2019, an ancestor of another nature is still
                    ' added to RowInCrDrGridLevel, and the climb then stops. Above 2019, such an
                    ' ancestor stops the climb without being added.
                    If ay_First_part > 2019 Or TlyGrpNature = frmTB.MSFgTrialBal.get_TextMatrix(ItemToBeMarkedForSelection, 20) Then
                        blnkrsult = "BLNKGRPLDGR"
                        If getArgColVal(blnkrsult, frmTB.MSFgTrialBal.get_TextMatrix(ItemToBeMarkedForSelection, 21)) = "YES" Then
                            GrpLdgr = GrpLdgr & "#"
                        Else
                            GrpLdgr = GrpLdgr & "#" & UCase(Trim(frmTB.MSFgTrialBal.get_TextMatrix(ItemToBeMarkedForSelection, 4)))
                        End If
                        ItemToBeUnlinked = ItemToBeUnlinked & "#" & CStr(ItemToBeMarkedForSelection)
                    Else
                        Exit While
                    End If
                Else
                    Exit While
                End If
            End If
        End While


        ' When setPLRowNums returns True for the row, the name list is cleared, so GetMappedRow
        ' skips the name pass.
        If frmTB.setPLRowNums(frmTB.MSFgTrialBal.Row) Then
            GrpLdgr = ""
        End If

        ' Manual change to the existed group nature -------------------------------
        If frmTB.ChangedgrpNature <> "" And RowInCrDrGrid = "" Then
            GetSpecialMappingRow(frmTB.ChangedgrpNature)
        Else
            ' When no match is found, the cursor goes to row 0 and the tree is reset with
            ' setTreeLevel.
            If GetMappedRow(indexnum, GrpLdgr, ItemToBeUnlinked, RowInCrDrGridLevel) = -1 Then
                MSFgTree.Row = 0
                setTreeLevel(3, MSFgTree, 0)
            End If
        End If

        ItemToBeMarkedForSelection = MSFgTree.CellTop

        Exit Sub
ErrHand:
        blnkrsult = Err.Description & Space(10) & "MSFgTree_GotFocus"
        msglog(blnkrsult, False, True)
    End Sub

    ''' <summary>
    ''' Tries four lookups in order and returns the first tree row found, after making it current
    ''' and passing it to TreeRowColChangeEvent. The first is an exact index match on the detail
    ''' column. The second asks frmTB.DefaultValueToGrid about each name and row number pair. The
    ''' third is a whole-token match in the group column. The last is GetSpecialMappingRow on the
    ''' row's nature.
    ''' </summary>
    Private Function GetMappedRow(ByRef MapIndex As String, ByRef TLYDesc As String, ByRef TlyRowNum As String, ByRef TLYDescRestrict As String) As Integer
        'get mapped row.. with respect to CrDr grp ledger or by index-data usage of TB.
        '                       or
        '                   with respect to treelist added in TB.  [ PL and indexdata combination or direct treelist in BS, TD.. ]

        On Error GoTo ErrHand
        Dim GrpLdgr() As String
        Dim GrpLdgrRow() As String
        Dim Ldgrcount As Integer
        Dim rowcount As Integer
        Dim TreeGrpCol As Integer
        Dim TreeIndexCol As Integer
        Dim TreeDtlCol As Integer
        Dim TreeLevelCol As Integer
        Dim Colcount As Integer
        Dim ReturnVal As Integer
        Dim curRowVal As Integer
        Dim TlyNature As String
        Dim i As Integer

        TreeGrpCol = CShort(MSFgTree.get_TextMatrix(1, 14))
        TreeIndexCol = Val(MSFgTree.get_TextMatrix(1, 12))
        TreeDtlCol = CShort(MSFgTree.get_TextMatrix(1, 6))
        TreeLevelCol = CShort(MSFgTree.get_TextMatrix(1, 15))

        ReturnVal = -1


        If MapIndex <> "" Then
            For rowcount = 0 To MSFgTree.Rows - 1
                If Trim(MSFgTree.get_TextMatrix(rowcount, TreeDtlCol)) <> "" And Trim(MSFgTree.get_TextMatrix(rowcount, TreeDtlCol)) <> "-" Then
                    ' MapIndex is compared against the upper-cased detail text, so it must already
                    ' be in upper case to match.
                    If MapIndex = UCase(Trim(MSFgTree.get_TextMatrix(rowcount, TreeDtlCol))) Then
                        MSFgTree.Row = rowcount
                        TreeRowColChangeEvent(MSFgTree, 1, "")
                        Return rowcount
                    End If
                End If
            Next 
        Else
            GrpLdgrRow = Split(TLYDesc, "#")
            ' Split returns one empty element for an empty string, so empty lists are given a
            ' count of -1 to skip their loops.
            If TLYDesc = "" Then
                Ldgrcount = -1
            Else
                Ldgrcount = UBound(GrpLdgrRow)
            End If
            GrpLdgr = Split(TlyRowNum, "#")
            If TlyRowNum = "" Then
                Colcount = -1
            Else
                Colcount = UBound(GrpLdgr)
            End If
            ' The loop count comes from TLYDesc, and TlyRowNum is indexed with the same counter.
            ' The two lists must therefore have the same number of parts, as MSFgTree_Enter builds
            ' them.
            For rowcount = 0 To Ldgrcount
                curRowVal = CShort(GrpLdgr(rowcount))
                ReturnVal = frmTB.DefaultValueToGrid(GrpLdgrRow(rowcount), curRowVal, True, "")
                If ReturnVal <> -1 Then
                    MSFgTree.Row = ReturnVal
                    TreeRowColChangeEvent(MSFgTree, 1, "")
                    Return ReturnVal
                End If
            Next 
        End If

        If ReturnVal = -1 Then


            GrpLdgrRow = Split(TLYDescRestrict, "#")
            If TLYDescRestrict = "" Then
                Ldgrcount = -1
            Else
                Ldgrcount = UBound(GrpLdgrRow)
            End If
            For rowcount = 0 To Ldgrcount
                For i = 0 To MSFgTree.Rows - 1

                    If Trim(MSFgTree.get_TextMatrix(i, TreeGrpCol)) <> "" And Trim(MSFgTree.get_TextMatrix(i, TreeGrpCol)) <> "-" Then

                        ' Wrapping both sides in '#' makes the match whole-token. Example: a cell
                        ' of "A#B" becomes "#A#B#", which contains "#B#", while a cell of "AB"
                        ' does not match "B".
                        If InStr(1, "#" & UCase(Trim(MSFgTree.get_TextMatrix(i, TreeGrpCol))) & "#", "#" & GrpLdgrRow(rowcount) & "#") > 0 Then

                            ' When ay_First_part is above 2019, a matching tree row also needs its
                            ' level column to equal the nature in column 20 of the trial balance
                            ' row.
                            If ay_First_part <= 2019 Or frmTB.MSFgTrialBal.get_TextMatrix(frmTB.MSFgTrialBal.Row, 20) = MSFgTree.get_TextMatrix(i, TreeLevelCol) Then
                                MSFgTree.Row = i
                                TreeRowColChangeEvent(MSFgTree, 1, "")
                                Return i
                            End If

                        End If
                    End If
                Next 
            Next 
        End If


        If ReturnVal = -1 Then
            TlyNature = UCase(Trim(frmTB.MSFgTrialBal.get_TextMatrix(frmTB.MSFgTrialBal.Row, 20)))

            Return GetSpecialMappingRow(TlyNature)
        End If

        Return ReturnVal
ErrHand:
        msglog(Err.Description & Space(10) & "GetMappedRow", False, True)
        Return ReturnVal
    End Function
    Public Function GetTLYNature(ByRef shortName As String, Optional ByRef forMsg As Boolean = False) As String
        On Error GoTo ErrHand
        Dim intRtn As String

        intRtn = ""

        Select Case UCase(shortName)
            Case "A"
                intRtn = "Asset"
                If forMsg Then
                    intRtn = "an '" & intRtn & "'"
                End If
            Case "L"
                intRtn = "Liability"
                If forMsg Then
                    intRtn = "a '" & intRtn & "'"
                End If
            Case "I"
                intRtn = "Income"
                If forMsg Then
                    intRtn = "an '" & intRtn & "'"
                End If
            Case "E"
                intRtn = "Expense"
                If forMsg Then
                    intRtn = "an '" & intRtn & "'"
                End If
        End Select

        Return intRtn
ErrHand:
        msglog(Err.Description & Space(10) & "GetTLYNature", False, True)
        Return intRtn
    End Function
    ''' <summary>
    ''' Finds the first Y or "F/" head whose level column equals the nature, then selects the child
    ''' of that head's topmost ancestor. Example: head row 40, parent 30, grandparent 5 with no
    ''' parent selects row 30, and first_blank_level ends as 5. A head with no parent selects
    ''' itself. When the nature is empty or "-", or nothing matches, the function returns -1.
    ''' </summary>
    Private Function GetSpecialMappingRow(ByRef MainNatureStr As String) As Integer
        On Error GoTo ErrHand
        Dim lvlMapCol As Integer
        Dim rowcount As Integer
        Dim bckCol As Integer
        Dim HeaderRow As Integer
        Dim first_blank_level As Integer

        ' The column number in (1,15) is compared against the nature, and the column in (1,11)
        ' must hold Y or start with "F/".
        lvlMapCol = CShort(MSFgTree.get_TextMatrix(1, 15))
        If MainNatureStr <> "" And MainNatureStr <> "-" Then
            For rowcount = 0 To MSFgTree.Rows - 1
                If Trim(MSFgTree.get_TextMatrix(rowcount, lvlMapCol)) <> "" And Trim(MSFgTree.get_TextMatrix(rowcount, lvlMapCol)) <> "-" Then
                    If MainNatureStr = UCase(Trim(MSFgTree.get_TextMatrix(rowcount, lvlMapCol))) And (UCase(Trim(MSFgTree.get_TextMatrix(rowcount, MSFgTree.get_TextMatrix(1, 11)))) = "Y" Or InStr(1, Trim(MSFgTree.get_TextMatrix(rowcount, MSFgTree.get_TextMatrix(1, 11))), "F/") = 1) Then

                        HeaderRow = rowcount

                        first_blank_level = HeaderRow
                        bckCol = HeaderRow

                        ' Climbs until GetParentRow returns -1. bckCol trails first_blank_level by
                        ' one step, so it ends on the ancestor just below the top one.
                        While HeaderRow <> -1
                            HeaderRow = GetParentRow(MSFgTree, HeaderRow, 0)
                            If HeaderRow <> -1 Then
                                bckCol = first_blank_level
                                first_blank_level = HeaderRow
                            End If
                        End While


                        MSFgTree.Row = bckCol
                        If ay_First_part < 2019 Then
                            TreeRowColChangeEvent(MSFgTree, 1, "")
                        Else
                            TreeRowColChangeEvent(MSFgTree, 1, MainNatureStr)
                            If MainNatureStr = "I" Or MainNatureStr = "E" Then
                                MSFgTree.Row = first_blank_level
                            End If
                        End If

                        Return bckCol
                    End If
                End If

            Next rowcount
        End If


        Return -1
ErrHand:
        msglog(Err.Description & Space(10) & "GetSpecialMappingRow", False, True)
    End Function


    Private Sub frmTBMap_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim Cancel As Boolean = eventArgs.Cancel
        Dim UnloadMode As System.Windows.Forms.CloseReason = eventArgs.CloseReason
        On Error GoTo ErrHand

        ' ref_table_name is cleared on close unless fromExportBtn is 3.
        If fromExportBtn <> 3 Then ref_table_name = ""

        ' Cancel is written back unchanged, so this handler never stops the close.
        eventArgs.Cancel = Cancel
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "Form_QueryUnload", False, True)
        eventArgs.Cancel = Cancel
    End Sub

    ''' <summary>
    ''' Shows a tooltip near the mouse while CanshowTooltip allows it, and hides it otherwise. Over
    ''' the tree column the tooltip shows the row's description from the column in (1,7); over any
    ''' other column it shows that cell's text.
    ''' </summary>
    Private Sub MSFgTree_MouseMoveEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_MouseMoveEvent) Handles MSFgTree.MouseMoveEvent
        On Error GoTo ErrHead

        Dim displayMessage As System.Windows.Forms.Label
        Dim toolTargetctrl As AxwingridCAERPV1.Axwingrid
        Dim rowvalue As Integer
        Dim msgLft As Single
        Dim msgTop As Single
        Dim MsgStr As String
        ' Control.MousePosition is given in screen coordinates, so the form's Left and Top are
        ' subtracted to make the offsets relative to the form.
        If CanshowTooltip(Val(eventSender.MousePosition.X), Val(eventSender.MousePosition.y), MSFgTree, Me) Then
            If MSFgTree.MouseCol = Val(MSFgTree.get_TextMatrix(1, 4)) Then
                displayMessage = Me.lbltooltip
                toolTargetctrl = MSFgTree
                MsgStr = Trim(MSFgTree.get_TextMatrix(MSFgTree.MouseRow, MSFgTree.get_TextMatrix(1, 7))) 'Display desc on desc col
                rowvalue = MSFgTree.MouseRow
                msgLft = Val(eventSender.MousePosition.X) - Left
                msgTop = Val(eventSender.MousePosition.y) - Top
                showtooltip_new(displayMessage, toolTargetctrl, MsgStr, rowvalue, msgLft, msgTop)
                MSFgTree = toolTargetctrl
                Me.lbltooltip = displayMessage
            Else
                displayMessage = Me.lbltooltip
                toolTargetctrl = MSFgTree
                MsgStr = Trim(MSFgTree.get_TextMatrix(MSFgTree.MouseRow, MSFgTree.MouseCol))
                rowvalue = MSFgTree.MouseRow
                ' The variable names are swapped in this branch, but the X offset is still passed
                ' in the left position, so both branches place the tooltip the same way.
                msgTop = Val(eventSender.MousePosition.X) - Left
                msgLft = Val(eventSender.MousePosition.y) - Top
                showtooltip_new(displayMessage, toolTargetctrl, MsgStr, rowvalue, msgTop, msgLft)
                MSFgTree = toolTargetctrl
                Me.lbltooltip = displayMessage
            End If
        Else
            Me.lbltooltip.Visible = False
        End If
        Exit Sub
ErrHead:
        msglog(Err.Description & Space(10) & "MSFgTree_MouseMove", False, True)
    End Sub
    Public Function FormComponents() As System.ComponentModel.ComponentCollection
        Return Me.components.Components
    End Function
    ''' <summary>
    ''' Runs only once per open, guarded by IsfrmTBMapLoad, which FormClosed clears. The order
    ''' matters: the reference table name must be known before loadList reads it, and the tree must
    ''' be built before it is formatted and placed.
    ''' </summary>
    Public Sub form_load_manual()
        On Error GoTo ErrHand
        Dim strRefTable As String
        ' The form is recorded as loaded before the guard, so a repeated call still records it.
        set_loadedformslist(Me.Name)
        If IsfrmTBMapLoad = 1 Then Exit Sub
        IsfrmTBMapLoad = 1

        ' str_forms is searched as a comma-separated list with a leading comma added, so each
        ' entry needs a comma after it to match. Example: "4,6" becomes ",4,6", which contains
        ' ",4," but not ",6,". When none of the entries match, the function returns with the tree
        ' left empty.
        If InStr(1, "," & str_forms, ",3,") > 0 And ay_First_part >= 2017 Then
            frmforms_form_name = "form3"
        ElseIf InStr(1, "," & str_forms, ",4,") > 0 And ay_First_part < 2017 Then
            frmforms_form_name = "form4"
        ElseIf InStr(1, "," & str_forms, ",5,") > 0 Then
            frmforms_form_name = "form5"
        ElseIf InStr(1, "," & str_forms, ",6,") > 0 Then
            frmforms_form_name = "form6"
        Else
            Exit Sub
        End If
        strRefTable = ""
        ref_table_name = get_ref_table_name(strRefTable)
        loadList(MSFgTree, MsfgPnL, msfgsubTemp, True)
        UpdateTreeView(MSFgTree, 0, 1, False)
        setTreeLevel(3, MSFgTree, 0)
        formatTReeList(MSFgTree)
        PlaceList()
        Exit Sub
ErrHand: 
		strRefTable = Err.Description & Space(10) & "frmTBmap_form_load_manual"
		msglog(strRefTable, False, True)
	End Sub
	
    ''' <summary>
    ''' Loads the map tree from the form's model table (ref_table_name, in the year's Others database):
    ''' one row a record in the table's order, one column a field, each value read back through
    ''' Encrypt as subformdetails reads the tree columns. Its first two records are the heading row and
    ''' the layout row, the column numbers the map reads from row 1. The table is read into MsfgTemp,
    ''' then goes whole to MsfgMain and, with PnL, the income and expense heads (nature in column
    ''' (1,15) I or E) below the same two rows to MsfgPL.
    ''' </summary>
    Private Sub loadList(ByRef MsfgMain As AxwingridCAERPV1.Axwingrid, ByRef MsfgPL As AxwingridCAERPV1.Axwingrid, ByRef MsfgTemp As AxwingridCAERPV1.Axwingrid, ByVal PnL As Boolean)
        On Error GoTo ErrHand
        Dim rs As New ADODB.Recordset
        Dim r, c, natureCol As Integer
        ' A forward-only, read-only cursor is enough, because the records are read once in the
        ' table's order.
        rs.Open("select * from [" & ref_table_name & "]", ConOtherAY, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
        MsfgTemp.Rows = 0
        MsfgTemp.Cols = rs.Fields.Count
        Do While Not rs.EOF
            MsfgTemp.Rows = MsfgTemp.Rows + 1
            For c = 0 To rs.Fields.Count - 1
                ' NULL fields are skipped, which leaves those cells blank.
                If Not IsDBNull(rs.Fields(c).Value) Then MsfgTemp.set_TextMatrix(MsfgTemp.Rows - 1, c, Encrypt(rs.Fields(c).Value))
            Next
            rs.MoveNext()
        Loop
        rs.Close()
        GridToGrid(MsfgTemp, MsfgMain, 0, False)
        ' The PnL copy is made only when there are records beyond the heading row and the layout
        ' row.
        If PnL And MsfgTemp.Rows > 2 Then
            natureCol = CInt(Val(MsfgTemp.get_TextMatrix(1, 15)))
            MsfgPL.Rows = 0
            MsfgPL.Cols = MsfgTemp.Cols
            For r = 0 To MsfgTemp.Rows - 1
                If r < 2 Or InStr(1, ",I,E,", "," & UCase(Trim(MsfgTemp.get_TextMatrix(r, natureCol))) & ",") > 0 Then
                    MsfgPL.Rows = MsfgPL.Rows + 1
                    For c = 0 To MsfgTemp.Cols - 1
                        MsfgPL.set_TextMatrix(MsfgPL.Rows - 1, c, MsfgTemp.get_TextMatrix(r, c))
                    Next
                End If
            Next
        End If
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "loadList_frmTBMap", False, True)
        ' On error the recordset is closed through close_recordsetcommon, since the normal Close
        ' call was skipped.
        close_recordsetcommon(rs, 0, 0, False)
    End Sub

	''' <summary>
	''' Swallows Ctrl+Tab and Ctrl+Shift+Tab (Shift values 2 and 3) by zeroing both ByRef arguments.
	''' Every key is swallowed once the form is disposed. Callers treat a KeyCode of 0 as handled.
	''' </summary>
	Public Sub FormKeyDownEvent(ByRef KeyCode As Integer, ByRef Shift As Integer)
		On Error GoTo ErrHand
		If KeyCode = System.Windows.Forms.Keys.Tab And (Shift = 2 Or Shift = 3) Then
			KeyCode = 0
			Shift = 0
		End If
        If Me.IsDisposed Then KeyCode = 0

        Exit Sub
ErrHand: 
		msglog(Err.Description & Space(10) & "FormKeyDownEvent", False, True)
	End Sub

    Private Sub frmTBMap_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        Try
            ' Mouse movement over the form itself, outside the tree, always hides the tooltip
            ' label.
            lbltooltip.Visible = False
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "frmTBMap_MouseMove", False, True)
        End Try
    End Sub
End Class
