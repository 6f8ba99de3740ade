' Pushes values into form grids and manages the fold/unfold picture shown on each grid. A value
' entered against an index is looked up by matching column 8 of every grid's rows. That row's
' column 30 script has "CURVAL()" replaced by the value and is split on backslashes into formula
' segments. Each result is written to a grid cell, or routed through a PUT directive to another
' indexed row, and formulas and group totals are recomputed. Row 2, column 0 of each grid holds a
' fold status (0 undecided, 1 folded, 2 unfolded, 3 no picture) that the picture routines read and
' toggle. The shared rowsel, colsel and no_rwcl_chg are saved before changes and restored
' afterwards.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class frmforms
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only the first row whose trimmed column 8 equals tgtindexVal is processed; the search stops
    ''' after it even when its script lacks "CURVAL()". For a script "X\Y^5", the segment "X" is
    ''' written to the column named in column 11 of that row, and "Y" to column 5. A "^" part
    ''' containing "[" is passed to processPutValue_TLY instead of naming a column.
    ''' </summary>
    Private Function SpecalIndexProcessing_TLY(ByRef tgtindexVal As String, ByRef iValue As String) As Boolean

10:     On Error GoTo ErrHandler

        ' gc is the grid index of the matched row and is also the grid handed to the error logger.
        Dim gc, i As Integer
        Dim found As Boolean
        Dim t_txtfrmAdress, tmpSring, tmpcol, rwcl, tmpArg As String
        Dim c_r As String
        ' tx_txt_rc receives column 0 of the updated row, used as a group key for the submission
        ' step.
        Dim tx_txt_rc As String
        Dim rw, cl As Integer
        ' colno is the target column; subrw scans rows; lstrw becomes the first row of the updated
        ' row's group.
        Dim colno, subrw, lstrw As Integer
        Dim PstrArgValue As String
        Dim gridindx As Integer
        Dim lstgrid As Integer = -1
        Dim slen, cnt, lencnt, ptxtlen As Integer
        Dim ptextvalue As String

270:    rw = rowsel
280:    cl = colsel

290:    For gc = 0 To MSFGform1.Count - 1

300:        For i = 0 To MSFGform1.Item(gc).Rows - 1

310:            If Trim(MSFGform1.Item(gc).get_TextMatrix(i, 8)) = Trim(tgtindexVal) Then
320:                ptextvalue = Trim(MSFGform1.Item(gc).get_TextMatrix(i, 30))
330:                ptextvalue = getArgColVal("MAP", ptextvalue)

340:                If InStr(1, ptextvalue, "CURVAL()") > 0 Then
350:                    ptextvalue = Replace(ptextvalue, "CURVAL()", iValue)
360:                    ptxtlen = Len(ptextvalue)
370:                    cnt = 1

380:                    For lencnt = 1 To ptxtlen
390:                        slen = InStr(lencnt, ptextvalue, "\")
400:                        If slen = 0 Then
                                ' Without another backslash the segment runs to the end of the
                                ' text. After lencnt is set to slen, the loop's increment moves
                                ' past it, so the loop ends.
                                slen = ptxtlen + 1
                            End If
410:                        tmpArg = Trim(VB.Mid(ptextvalue, lencnt, slen - lencnt))
420:                        If InStr(1, tmpArg, "^") > 0 Then
                                'separate Index No. from ^
430:                            PstrArgValue = Trim(Mid(tmpArg, InStr(1, tmpArg, "^") + 1))
                                'separate ^ from tmpArg
440:                            tmpArg = Trim(Mid(tmpArg, 1, InStr(1, tmpArg, "^") - 1))
450:                            If InStr(1, PstrArgValue, "[") = 0 Then
460:                                colno = Val(Trim(PstrArgValue))
470:                            End If
480:                        Else
490:                            PstrArgValue = ""
500:                            colno = Val(Trim(MSFGform1.Item(gc).get_TextMatrix(i, 11)))
510:                        End If
                            'End of arg values
520:                        If tmpArg <> "" And tmpArg <> "-" Then
530:                            frow = 0
540:                            If InStr(1, tmpArg, "|") > 0 Then
550:                                tmpArg = Trim(Mid(tmpArg, 1, InStr(1, tmpArg, "|") - 1))
560:                            End If

570:                            tmpSring = get_result_from_formula(MSFGform1.Item(gc), tmpArg)
580:                            If IsNumeric(tmpSring) Then
                                    ' Numeric formula results are reformatted by currformat before
                                    ' being stored or passed on; other text is kept as returned.
                                    tmpSring = currformat(tmpSring, True)
590:                            End If
600:                            If InStr(1, PstrArgValue, "[") = 0 Then
610:                                MSFGform1.Item(gc).set_TextMatrix(i, colno, tmpSring)
620:                                rowsel = i
630:                                colsel = colno
640:                                processformula(MSFGform1.Item(gc), rowsel)
650:                                tx_txt_rc = MSFGform1.Item(gc).get_TextMatrix(rowsel, 0)

                                    'SUBMISSION START
660:                                If tx_txt_rc <> "" And tx_txt_rc <> "SUB" Then
670:                                    For subrw = rowsel To 0 Step -1
680:                                        If tx_txt_rc <> MSFGform1.Item(gc).get_TextMatrix(subrw, 0) Then
690:                                            lstrw = subrw + 1
700:                                            Exit For
710:                                        End If
720:                                    Next
730:                                    For subrw = 0 To MSFGform1.Item(gc).Rows - 1
740:                                        If tx_txt_rc = MSFGform1.Item(gc).get_TextMatrix(subrw, 17) Then
750:                                            gridindx = Val(MSFGform1.Item(gc).get_TextMatrix(subrw, 11))
760:                                            subwindowtomain(MSFGform1.Item(gc), MSFGform1.Item(gc), subrw, gridindx, False, lstrw)
770:                                            rowsel = subrw
780:                                            processformula(MSFGform1.Item(gc), rowsel)
790:                                            Exit For
800:                                        End If
810:                                    Next
820:                                End If

830:                            Else
840:                                processPutValue_TLY(PstrArgValue, tmpSring)
850:                            End If
860:                        End If
870:                        If slen = 0 Then Exit For
880:                        cnt = cnt + 1
890:                        lencnt = slen
900:                    Next

910:                End If
920:                found = True
930:                Exit For
940:            End If
950:        Next
960:        If found Then Exit For
970:    Next
980:    rowsel = rw
990:    colsel = cl
1000:   Exit Function

' This path exits without restoring the saved rowsel and colsel, so the logged values are those of
' the cell being worked on when the error struck.
ErrHandler:
1010:   Call SpecialErrorMsgLog(VB.Err.Description, "SpecalIndexProcessing_TLY", "ColNumber=" & colsel & " rowsel=" & rowsel & " tgtindexVal=" & tgtindexVal & " iValue=" & iValue & ",Erl=" & Erl, MSFGform1.Item(gc))

    End Function

    Private Sub processPutValue_TLY(ByRef RowColStr As String, ByRef gridVal As String)

        On Error GoTo ErrHandler

        Dim PstrArgValue, tmpFunc, PRowCol, tmpVal As String
        Dim i As Short

        ' PRowCol is everything between the first "(" and the last ")"; for the example above it
        ' is "@A1 IN 5".
        PRowCol = Mid(RowColStr, InStr(1, RowColStr, "(") + 1, (InStrRev(RowColStr, ")") - InStr(1, RowColStr, "(")) - 1)
        ' tmpFunc starts at the second character, skipping the leading one, and stops before "(";
        ' here it gives "PUT".
        tmpFunc = Mid(RowColStr, 2, InStr(1, RowColStr, "(") - 2)

        Select Case UCase(tmpFunc)
            Case "PUT"
                ' The split is at the last "IN", which is case sensitive. For "@A1 IN 5", tmpVal
                ' is "@A1 " and the column is 5.
                tmpVal = Mid(PRowCol, 1, InStrRev(PRowCol, "IN") - 1)
                ' Only targets marked with "@" are handled; Mid(tmpVal, 2) then drops that first
                ' character, so "@A1 " becomes "A1 ", which the lookup compares trimmed.
                If InStr(1, tmpVal, "@") > 0 Then
                    ' The text after the last "IN", such as " 5", is converted implicitly to the
                    ' Short column number under Option Strict Off; non-numeric text raises an
                    ' error that goes to the handler.
                    i = Mid(PRowCol, InStrRev(PRowCol, "IN") + 2)
                    findIndxPutValue_TLY(Mid(tmpVal, 2), i, gridVal)
                End If
        End Select
        Exit Sub

ErrHandler:
        msglog(VB.Err.Description & " processPutValue_TLY ", False, True)
    End Sub

    ''' <summary>
    ''' Writes iValue into column tgtCol of the first row, in any grid, whose trimmed column 8
    ''' equals tgtIndx. Row 0 and the last row of each grid are not searched. It then recomputes
    ''' that row and refreshes the group total row, as SpecalIndexProcessing_TLY does, and restores
    ''' rowsel and colsel.
    ''' </summary>
    Private Sub findIndxPutValue_TLY(ByRef tgtIndx As String, ByRef tgtCol As Integer, ByRef iValue As String)

10:     On Error GoTo ErrHandler

        Dim rwcl, tx_txt_rc As String
        ' PrwSelLine and cl hold the caller's rowsel and colsel, because processformula and the
        ' group step move rowsel.
        Dim rw, cl, abc, PrwSelLine As Integer
        Dim subrw, lstrw As Integer
        Dim found As Boolean

80:     PrwSelLine = rowsel
90:     cl = colsel

100:    For abc = 0 To MSFGform1.Count - 1

110:        For rw = 1 To MSFGform1.Item(abc).Rows - 2

120:            If Trim(MSFGform1.Item(abc).get_TextMatrix(rw, 8)) = Trim(tgtIndx) Then

130:                rowsel = rw
140:                colsel = tgtCol
150:                MSFGform1.Item(abc).set_TextMatrix(rw, tgtCol, iValue)

160:                processformula(MSFGform1.Item(abc), rowsel)

                    'SUBMISSION START
200:                tx_txt_rc = MSFGform1.Item(abc).get_TextMatrix(rowsel, 0)

210:                If tx_txt_rc <> "" And tx_txt_rc <> "SUB" Then

220:                    For subrw = rowsel To 0 Step -1
230:                        If tx_txt_rc <> MSFGform1.Item(abc).get_TextMatrix(subrw, 0) Then
240:                            lstrw = subrw + 1
250:                            Exit For
260:                        End If
270:                    Next

280:                    For subrw = 0 To MSFGform1.Item(abc).Rows - 1
290:                        If tx_txt_rc = MSFGform1.Item(abc).get_TextMatrix(subrw, 17) Then
300:                            subwindowtomain(MSFGform1.Item(abc), MSFGform1.Item(abc), subrw, Val(MSFGform1.Item(abc).get_TextMatrix(subrw, 11)), False, lstrw)
310:                            rowsel = subrw
320:                            processformula(MSFGform1.Item(abc), rowsel)
330:                            Exit For
340:                        End If
350:                    Next

360:                End If

370:                found = True
380:                Exit For
390:            End If
400:        Next
410:        If found Then Exit For
420:    Next

430:    rowsel = PrwSelLine
440:    colsel = cl
450:    Exit Sub

' Like the handler above, this returns without restoring rowsel and colsel.
ErrHandler:
460:    Call SpecialErrorMsgLog(VB.Err.Description, "findIndxPutValue_TLY", "ColNumber=" & colsel & " rowsel=" & rowsel & " tgtIndx=" & tgtIndx & " tgtCol=" & tgtCol & " iValue=" & iValue & ",Erl=" & Erl, MSFGform1.Item(abc))
    End Sub
	''' <summary>
	''' Start_End 1 shows the centred progress frame with msg and resets the bar; 0 hides it and
	''' clears the text; any other value changes nothing.
	''' </summary>
	Public Sub pb_event(ByRef Start_End As Byte, Optional ByRef msg As String = "", Optional ByRef PbMax As Integer = 0)
		On Error GoTo ErrHandler

        If Start_End = 1 Then
            ' Centring is computed in twips and converted back: a form 800 pixels wide with a
            ' 200-pixel frame puts its left edge at 300 pixels.
            frapb.Left = VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(Me.Width) / 2) - (VB6.PixelsToTwipsX(frapb.Width) / 2))
            frapb.Top = VB6.TwipsToPixelsY((VB6.PixelsToTwipsY(Me.Height) / 2) - (VB6.PixelsToTwipsY(frapb.Height) / 2))

            frapb.Visible = True
            lblpb.Text = msg
            lblpb.Refresh()

            ' A missing or non-positive PbMax falls back to a maximum of 200 steps.
            If PbMax > 0 Then
                pb1.Maximum = PbMax
            Else
                pb1.Maximum = 200
            End If
            pb1.Value = 0
        Else
            If Start_End = 0 Then
                frapb.Visible = False
                lblpb.Text = ""
            End If
        End If
		Exit Sub
		
ErrHandler: 
		msglog(VB.Err.Description & VB.Space(10) & " pb_event ", False, True)
	End Sub
	
	''' <summary>
	''' Finds the first grid containing a row whose column 8 equals a fixed index string. It then
	''' simulates a left mouse-down on the key label whose Tag equals that grid's number, so the
	''' label's own handler does the switching.
	''' </summary>
	Private Sub SetFocusToBS()
		On Error GoTo ErrHandler
		
        Dim gc, rw, i As Integer
		For gc = 0 To MSFGform1.Count - 1
            For rw = 1 To MSFGform1.Item(gc).Rows - 2
                If Trim("2.70.00.00.00.00") = Trim(MSFGform1.Item(gc).get_TextMatrix(rw, 8)) Then
                    For i = 0 To lblkey.Count - 1
                        ' CDbl raises an error for a non-numeric Tag, ending the search through
                        ' the handler.
                        If CDbl(lblkey.Item(i).Tag) = gc Then
                            lblkey_MouseDown(lblkey.Item(i), New System.Windows.Forms.MouseEventArgs(System.Windows.Forms.MouseButtons.Left, 0, 0, 0, 0))
                            Exit For
                        End If
                    Next
                    ' The routine ends after the first match, whether or not a matching label was
                    ' found.
                    Exit Sub
                End If
            Next
		Next
		Exit Sub
		
ErrHandler: 
		msglog(VB.Err.Description & VB.Space(10) & "SetFocusToBS", False, True)
	End Sub
	''' <summary>
	''' When AvoidFoldUnfold is False, each grid's fold status is settled and applied before its
	''' picture is placed. When it is True, only placement and visibility are updated, which is how
	''' the click handler uses it after a toggle.
	''' </summary>
	Public Sub LoadFoldUnfoldPics(ByRef AvoidFoldUnfold As Boolean)
		On Error GoTo ErrHandler
		Dim i, j As Integer
        Dim PrwSelLine As Integer
		Dim k As Byte

		' PrwSelLine becomes the index of the first visible grid, staying 0 if none is visible.
		For i = 0 To MSFGform1.Count - 1
            If MSFGform1.Item(i).Visible = True Then
                PrwSelLine = i
                Exit For
            End If
		Next 
		For i = 0 To MSFGform1.Count - 1
            ' Status 3 grids never show a picture and are not folded or laid out.
            If Val(MSFGform1.Item(i).get_TextMatrix(2, 0)) = 3 Then
                picFoldUnfold.Item(i).Visible = False
            Else
                If Not AvoidFoldUnfold Then
                    ' An undecided grid becomes foldable (2) if DecideShowPicBox finds more than
                    ' one visible row. Otherwise it is marked 3 and fully unfolded.
                    If Val(MSFGform1.Item(i).get_TextMatrix(2, 0)) = 0 Then
                        If DecideShowPicBox(MSFGform1.Item(i)) Then
                            MSFGform1.Item(i).set_TextMatrix(2, 0, "2")
                        Else
                            MSFGform1.Item(i).set_TextMatrix(2, 0, "3")
                            ' no_rwcl_chg is forced to 1 while rows are changed and put back
                            ' afterwards; the same pattern repeats below and in FoldUnfold_Event.
                            k = no_rwcl_chg
                            no_rwcl_chg = 1
                            MSFGform1.Item(i).Visible = False
                            UnFoldGrid(i)
                            MSFGform1.Item(i).Visible = True
                            no_rwcl_chg = k
                        End If
                    ElseIf Val(Trim(MSFGform1.Item(i).get_TextMatrix(2, 0))) = 1 Then
                        k = no_rwcl_chg
                        no_rwcl_chg = 1
                        MSFGform1.Item(i).Visible = False
                        ' A folded grid first has rows 1 to Rows-2 re-shown and re-evaluated
                        ' before FoldUnfold_Event applies the fold again.
                        ShowUndiddenRows(MSFGform1.Item(i), 1, MSFGform1.Item(i).Rows - 2)
                        showrowswhilefromulaprocess(MSFGform1.Item(i), 1, MSFGform1.Item(i).Rows - 2, False, False, True)
                        MSFGform1.Item(i).Visible = True
                        no_rwcl_chg = k
                    End If
                    MSFGform1.Item(i).Visible = False
                    ' FoldUnfold_Event returns at once for status 0 or 3, so a grid just marked 3
                    ' is left as UnFoldGrid made it.
                    FoldUnfold_Event(i)
                    MSFGform1.Item(i).Visible = True
                End If

                picFoldUnfold.Item(i).BackColor = MSFGform1.Item(i).BackColorBkg
                ' The picture sits just below row 0 of its grid: grid top plus row 0 height (in
                ' twips), 10 twips in from the left, and 10 twips narrower than column 0.
                picFoldUnfold.Item(i).Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(MSFGform1.Item(i).Top) + MSFGform1.Item(i).get_RowHeight(0))
                picFoldUnfold.Item(i).Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(MSFGform1.Item(i).Left) + 10)
                picFoldUnfold.Item(i).Width = VB6.TwipsToPixelsX(MSFGform1.Item(i).get_ColWidth(0) - 10)
                picFoldUnfold.Item(i).Height = VB6.TwipsToPixelsY(rowheight)

                ' The picture is shown only when it lies below the header frame and its grid is
                ' visible, or the grid is the current gridid at or after the first visible grid.
                If (VB6.PixelsToTwipsY(picFoldUnfold.Item(i).Top) > VB6.PixelsToTwipsY(frahead.Height)) And (MSFGform1.Item(i).Visible = True Or (i >= PrwSelLine And i = gridid)) Then
                    picFoldUnfold.Item(i).Visible = True
                    picFoldUnfold.Item(i).BringToFront()
                Else
                    picFoldUnfold.Item(i).Visible = False
                End If
            End If
		Next 
		Exit Sub
		
ErrHandler: 
        msglog(VB.Err.Description & VB.Space(10) & "LoadFoldUnfoldPics", False, True)
	End Sub
    ''' <summary>
    ''' Counts rows taller than 15 twips and returns True as soon as a second one is found. Heights
    ''' 240, 0, 240 give True, while a grid with a single such row gives the default False.
    ''' </summary>
    Private Function DecideShowPicBox(ByRef Msflxgrd As AxwingridCAERPV1.Axwingrid) As Boolean
		On Error GoTo ErrHandler
		Dim i, k As Integer


        With Msflxgrd
            For i = 0 To .Rows - 1
                If Not .get_RowHeight(i) <= 15 Then
                    k = k + 1
                    If k > 1 Then
                        DecideShowPicBox = True
                        Exit For
                    End If
                End If
            Next
        End With
		Exit Function
		
ErrHandler: 
		msglog(VB.Err.Description & VB.Space(10) & "DecideShowPicBox", False, True)
	End Function
    ''' <summary>
    ''' Toggles the fold status of the clicked grid, 1 to 2 or 2 to 1, then applies it and re-lays
    ''' out every picture without re-folding. Clicks are ignored inside a child window or on a
    ''' status 3 grid.
    ''' </summary>
    Private Sub picFoldUnfold_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles picFoldUnfold.Click
        Dim Index As Integer = picFoldUnfold.GetIndex(eventSender)
		'If the grid is closed then don't do anything
		'Change picture when you fold or unfold
		'Change seleccurcell when you fold and unfold
        On Error GoTo ErrHandler
        If inchildwindow Then Exit Sub
        If Val(MSFGform1.Item(Index).get_TextMatrix(2, 0)) = 3 Then Exit Sub
        ' Tooltips and the salary item list are hidden first, so they do not stay over rows that
        ' are about to move.
        makeinvisible()
        pictooltip.Visible = False
        lbltooltip.Visible = False
        lstsalaryitems_position(0, lbltooltip)
        If Val(MSFGform1.Item(Index).get_TextMatrix(2, 0)) = 1 Then
            ' The current-cell combo picture setting is adjusted before the status changes: False
            ' when unfolding from 1, True when folding from 2.
            FlexRowCurCellComboPicSet(MSFGform1.Item(Index), False)
            MSFGform1.Item(Index).set_TextMatrix(2, 0, "2")
        ElseIf Val(MSFGform1.Item(Index).get_TextMatrix(2, 0)) = 2 Then
            FlexRowCurCellComboPicSet(MSFGform1.Item(Index), True)
            MSFGform1.Item(Index).set_TextMatrix(2, 0, "1")
        End If
        FoldUnfold_Event(Index)
        ' True stops LoadFoldUnfoldPics from folding every grid again; it only repositions and
        ' re-shows the pictures.
        LoadFoldUnfoldPics(True)
        MSFGform1.Item(Index).Focus()
        Exit Sub

ErrHandler:
        msglog(VB.Err.Description & VB.Space(10) & "picFoldUnfold_Click", False, True)
    End Sub

    ' 1.Change the FoldUnFoldStatus
    ' 2.Hide or Unhide Rows
    Private Sub FoldUnfold_Event(ByVal indx As Integer)
        On Error GoTo ErrHandler
        ' Only status 1 (fold) and 2 (unfold) cause row changes.
        If Val(MSFGform1.Item(indx).get_TextMatrix(2, 0)) = 3 Or Val(MSFGform1.Item(indx).get_TextMatrix(2, 0)) = 0 Then Exit Sub
        Dim k As Byte
        k = no_rwcl_chg
        no_rwcl_chg = 1
        If Val(MSFGform1.Item(indx).get_TextMatrix(2, 0)) = 1 Then
            FoldGrid(indx)
        ElseIf Val(MSFGform1.Item(indx).get_TextMatrix(2, 0)) = 2 Then
            UnFoldGrid(indx)
        End If
        no_rwcl_chg = k
        Exit Sub
' The handler also puts no_rwcl_chg back, so a failure inside FoldGrid or UnFoldGrid does not
' leave the flag at 1.
ErrHandler:
        no_rwcl_chg = k
        msglog(VB.Err.Description & VB.Space(10) & "FoldUnfold_Event", False, True)
    End Sub
End Class
