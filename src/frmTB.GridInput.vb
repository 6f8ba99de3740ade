' Holds three pieces of code for the trial balance form: deciding whether a clicked grid cell may
' be edited, placing the caret where the user clicked, and rolling debit and credit round-off
' marks up a dotted code hierarchy. GridInputEvent stores the active cell in the form-level fields
' oldrow and oldcol, and getSelStart reads the alignment of oldcol, so that column must already be
' set when getSelStart runs. Edit rules come from text codes held in grid cells: column 11 holds
' the dotted code, column 18 a row flag (H, Y or N), column 20 an account type letter (A, E, L or
' I), column 21 a "#KEY$value|" argument string, and rows 3 and 4 describe each column. Each
' method sends runtime errors to msglog and does not raise them.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports Scripting
Imports System.Windows.Forms
Imports System.Drawing

Partial Friend Class frmTB
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Decides whether the current cell may be edited and, if so, opens txtinput over it through
	''' place_textbox; otherwise it shows a message and returns focus. The checks run in a fixed
	''' order: visibility and header rows, H and profit-and-loss rows, the difference row, the
	''' user's edit confirmation, the AMOUNTEDITED flag, and then the lead-code and column rules.
	''' Several checks read MSFgTrialBal directly rather than msfgMain.
	''' </summary>
	Private Sub GridInputEvent(ByRef msfgMain As AxwingridCAERPV1.Axwingrid, Optional ByRef DeleteFlg As Boolean = False, Optional ByRef RenameFlg As Boolean = False, Optional ByRef SkipEditMsg As Boolean = False)
		On Error GoTo lclErr
		
		Dim strvar As String
		Dim oldLeadcode As String
		Dim firstLead As Integer
		Dim secondLead As Integer
		
		If msfgMain.Visible = False Then Exit Sub
		msfgMain.Focus()
		
		' Rows below 8 are never edited, and rows 3 and 4 hold the per-column descriptors used
		' further down.
		If msfgMain.Row < 8 Then Exit Sub
		oldrow = msfgMain.Row
		oldcol = msfgMain.Col
		oldLeadcode = msfgMain.get_TextMatrix(oldrow, 11)
		
		' A rename always targets the name column: column 4 when it is shown (width above zero),
		' otherwise column 6.
		If RenameFlg = True Then
			If MSFgTrialBal.get_ColWidth(4) > 0 Then
				oldcol = 4
			Else
				oldcol = 6
			End If
		End If
		
		' Pairs the clicked amount column with its partner: 8 with 9, and 1 with 2
		' (trial_msfgroundoff uses 8 and 1 for debit, 9 and 2 for credit). For any other column
		' both values stay 0, so the pair tests below never match.
		If oldcol = 8 Or oldcol = 9 Then
			firstLead = 8
			secondLead = 9
		ElseIf oldcol = 1 Or oldcol = 2 Then 
			firstLead = 1
			secondLead = 2
		End If
		
		' Keeps only the text before the first dot, so 9.4.2 becomes 9 and can match the lead-code
		' test below.
		If InStr(1, oldLeadcode, ".") > 0 Then
			oldLeadcode = Mid(oldLeadcode, 1, InStr(1, oldLeadcode, ".") - 1)
		End If
		' Rows flagged H are refused for renaming (message 328) or for column 10 (329); clicks on
		' their other columns are refused without a message.
		If msfgMain.get_TextMatrix(oldrow, 18) = "H" Then
			If oldcol = 6 Or (MSFgTrialBal.get_ColWidth(4) > 0 And oldcol = 4) Then
				MsgWelrezo("328", "renamed", "renamed", "")
			ElseIf oldcol = 10 Then 
				MsgWelrezo("329", "", "", "")
			End If
			SetBackFocus(msfgMain)
			Exit Sub
		Else
			' Profit-and-loss rows cannot be renamed, and their amount columns lock once the
			' column-21 arguments carry an ADJENTRYAMT value.
			If IsProfitLossRow(MSFgTrialBal, msfgMain.get_TextMatrix(MSFgTrialBal.Row, 11), MSFgTrialBal.Row, False) Then
				If oldcol = 6 Or (MSFgTrialBal.get_ColWidth(4) > 0 And oldcol = 4) Then
					MsgWelrezo("330", "renamed", "renamed", "")
					SetBackFocus(msfgMain)
					Exit Sub
				ElseIf oldcol = 9 Or oldcol = 8 Then 
					If getArgColVal(ADJENTRYAMT, MSFgTrialBal.get_TextMatrix(MSFgTrialBal.Row, 21)) <> "" Then
						MsgWelrezo("331", "", "", "")
						SetBackFocus(msfgMain)
						Exit Sub
					End If
				End If
			End If
		End If
		' The difference row is recognised only by its caption and code 9.4 together, and it is
		' skipped without a message.
		If UCase(Trim(MSFgTrialBal.get_TextMatrix(MSFgTrialBal.Row, 4))) = "DIFFERENCE IN TRIAL BALANCE" And Trim(MSFgTrialBal.get_TextMatrix(MSFgTrialBal.Row, 11)) = "9.4" Then
			Exit Sub
		End If
		
		If SkipEditMsg = False Then
			If Not AskMessageBeforeEdit(oldrow, oldcol, oldLeadcode) Then Exit Sub
		End If
		' AMOUNTEDITED is kept in frmmain.msfg1 cell (1,27) as a "#AMOUNTEDITED$value|" entry. The
		' first touch of column 8 or 9 on a normal-index row sets it to YES, either by replacing
		' the existing entry or by appending a new one; for example "#X$1|#AMOUNTEDITED$NO|"
		' becomes "#X$1|#AMOUNTEDITED$YES|".
		strvar = getArgColVal("AMOUNTEDITED", Trim(frmmain.msfg1.get_TextMatrix(1, 27)))
		If UCase(Trim(strvar)) <> "YES" Then
			If IsNormalIndex(MSFgTrialBal.get_TextMatrix(MSFgTrialBal.Row, 11)) Then
				If MSFgTrialBal.Col = 9 Or MSFgTrialBal.Col = 8 Then
					If InStr(1, frmmain.msfg1.get_TextMatrix(1, 27), "#AMOUNTEDITED$", CompareMethod.Text) > 0 Then
						' check if edited flag has value
						frmmain.msfg1.set_TextMatrix(1, 27, Replace(frmmain.msfg1.get_TextMatrix(1, 27), "#AMOUNTEDITED$" & strvar & "|", "#AMOUNTEDITED$YES|"))
					Else
						frmmain.msfg1.set_TextMatrix(1, 27, frmmain.msfg1.get_TextMatrix(1, 27) & "#AMOUNTEDITED$YES|")
					End If
				End If
			End If
		End If
		If "9" = oldLeadcode Then
			If msfgMain.get_TextMatrix(3, oldcol) = "L" Then
				If msfgMain.get_TextMatrix(oldrow, 18) = "N" Then
					If Trim(msfgMain.get_TextMatrix(oldrow, oldcol)) <> "" Then 
						place_textbox(msfgMain, txtinput, LostFocusFlag, DeleteFlg)
					ElseIf firstLead = oldcol And (msfgMain.get_TextMatrix(oldrow, 20) = "A" Or msfgMain.get_TextMatrix(oldrow, 20) = "E") Then 
						place_textbox(msfgMain, txtinput, LostFocusFlag, DeleteFlg)
					ElseIf secondLead = oldcol And (msfgMain.get_TextMatrix(oldrow, 20) = "L" Or msfgMain.get_TextMatrix(oldrow, 20) = "I") Then 
						place_textbox(msfgMain, txtinput, LostFocusFlag, DeleteFlg)
					End If
				End If
			Else
				' If row 3 has any other descriptor the click is ignored; if it is empty the grid
				' just keeps focus.
				If msfgMain.get_TextMatrix(3, oldcol) <> "" Then 
					Exit Sub
				End If
				msfgMain.Focus()
			End If
		ElseIf TrialBalPermission(MSFgTrialBal, "ISEDITABLE", oldrow, oldcol, False) Then ' Handle all other "amount" filed
			If msfgMain.get_TextMatrix(3, oldcol) = "L" Then
				If msfgMain.get_TextMatrix(oldrow, 18) = "N" Then
					' Rows whose arguments set BLNKGRPLDGR to YES are refused with message 340.
					' Otherwise a filled cell is always editable, but an empty one opens only when
					' its partner column is empty, so at most one side of the pair gets filled
					' through this path.
					If getArgColVal("BLNKGRPLDGR", msfgMain.get_TextMatrix(oldrow, 21)) <> "YES" Then
						If Trim(msfgMain.get_TextMatrix(oldrow, oldcol)) <> "" Then 
							place_textbox(msfgMain, txtinput, LostFocusFlag, DeleteFlg)
						ElseIf UCase(Trim(MSFgTrialBal.get_TextMatrix(oldrow, 20))) = "A" Or UCase(Trim(MSFgTrialBal.get_TextMatrix(oldrow, 20))) = "E" Then 
							If oldcol = firstLead Then
								If Trim(msfgMain.get_TextMatrix(oldrow, secondLead)) = "" Then
									place_textbox(msfgMain, txtinput, LostFocusFlag, DeleteFlg)
								Else
									MsgWelrezo("332", "", "", "")
									msfgMain.Focus()
								End If
							Else
								If oldcol = secondLead Then
									If Trim(msfgMain.get_TextMatrix(oldrow, firstLead)) = "" Then
										If UCase(Trim(MSFgTrialBal.get_TextMatrix(oldrow, 20))) = "A" Then
											If MsgWelrezo("333", "asset", "asset", "") = MsgBoxResult.Yes Then
												place_textbox(msfgMain, txtinput, LostFocusFlag, DeleteFlg)
											Else
												msfgMain.Focus()
											End If
										ElseIf UCase(Trim(MSFgTrialBal.get_TextMatrix(oldrow, 20))) = "E" Then 
											If MsgWelrezo("333", "asset", "expense", "") = MsgBoxResult.Yes Then
												place_textbox(msfgMain, txtinput, LostFocusFlag, DeleteFlg)
											Else
												msfgMain.Focus()
											End If
										End If
									Else
										MsgWelrezo("332", "", "", "")
										msfgMain.Focus()
									End If
								End If
							End If
						ElseIf UCase(Trim(MSFgTrialBal.get_TextMatrix(oldrow, 20))) = "L" Or UCase(Trim(MSFgTrialBal.get_TextMatrix(oldrow, 20))) = "I" Then 
							If secondLead = oldcol Then
								If Trim(msfgMain.get_TextMatrix(oldrow, firstLead)) = "" Then
									place_textbox(msfgMain, txtinput, LostFocusFlag, DeleteFlg)
								Else
									MsgWelrezo("332", "", "", "")
									msfgMain.Focus()
								End If
							ElseIf firstLead = oldcol Then 
								If Trim(msfgMain.get_TextMatrix(oldrow, secondLead)) = "" Then
									If UCase(Trim(MSFgTrialBal.get_TextMatrix(oldrow, 20))) = "L" Then
										If MsgWelrezo("337", "liability", "a liability", "") = MsgBoxResult.Yes Then
											place_textbox(msfgMain, txtinput, LostFocusFlag, DeleteFlg)
										Else
											msfgMain.Focus()
										End If
									ElseIf UCase(Trim(MSFgTrialBal.get_TextMatrix(oldrow, 20))) = "I" Then 
										If MsgWelrezo("337", "liability", "an income", "") = MsgBoxResult.Yes Then
											place_textbox(msfgMain, txtinput, LostFocusFlag, DeleteFlg)
										Else
											msfgMain.Focus()
										End If
									End If
								Else
									MsgWelrezo("332", "", "", "")
									msfgMain.Focus()
								End If
							End If
						End If
					Else
						MsgWelrezo("340", "", "", "")
						msfgMain.Focus()
						Exit Sub
					End If
				End If
			Else
				' For columns that are not L, row 4 picks the editor: A opens the text box and L
				' calls cbPic_Click. Both apply only to normal-index rows.
				If msfgMain.get_TextMatrix(3, oldcol) <> "" Then
					If msfgMain.get_TextMatrix(4, oldcol) = "A" Then
						If IsNormalIndex(msfgMain.get_TextMatrix(oldrow, 11)) Then
							' Renaming a row that has text in column 19 needs a confirmation
							' (341); answering No restores focus and leaves.
							If (oldcol = 6 Or MSFgTrialBal.get_ColWidth(4) > 0 And oldcol = 4) And Trim(MSFgTrialBal.get_TextMatrix(oldrow, 19)) <> "" Then
								If MsgWelrezo("341", "", "", "") = MsgBoxResult.No Then
									SetBackFocus(msfgMain)
									Exit Sub
								End If
							End If
							place_textbox(msfgMain, txtinput, LostFocusFlag, DeleteFlg)
						End If
					Else
						If msfgMain.get_TextMatrix(4, oldcol) = "L" Then
							If IsNormalIndex(msfgMain.get_TextMatrix(oldrow, 11)) Then
								cbPic_Click(cbPic, New System.EventArgs())
							End If
						End If
					End If
				Else
					msfgMain.Focus()
				End If
			End If
		Else
			' Cells refused by TrialBalPermission get message 342, worded for a group (flag Y) or
			' a ledger (flag N).
			If msfgMain.get_TextMatrix(oldrow, 18) = "Y" Then
				MsgWelrezo("342", "group", "group", "")
			ElseIf msfgMain.get_TextMatrix(oldrow, 18) = "N" Then 
				MsgWelrezo("342", "group", "ledger", "")
			End If
			msfgMain.Focus()
		End If
		
		Exit Sub
lclErr: 
		Call msglog(Err.Description & Space(10) & "GridInputEvent", False, True)
		
	End Sub
	
	''' <summary>
	''' Returns the caret index in tempstring closest to the click position x_cord and sets
	''' txtinput's alignment to match the column. Text widths come from txtsettings measuring in
	''' pictooltip's font, which is switched to the cell's font for the measurement and then
	''' restored. All positions are in twips.
	''' </summary>
	Private Function getSelStart(ByRef msfgMain As AxwingridCAERPV1.Axwingrid, ByRef txtinput As System.Windows.Forms.TextBox, ByRef pictooltip As System.Windows.Forms.PictureBox, ByRef tempstring As String) As Integer
		On Error GoTo lclerr
		Dim valx As Single
		Dim SelStart As Integer
		Dim coloption As Integer
		coloption = msfgMain.get_ColAlignment(oldcol)
		Dim fntFontName As String
		Dim sngFontSize As Single
		Dim blnFontBold As Boolean
		Dim blnFontItalic As Boolean
		' valx starts at 0, so when x_cord is not above 0 the loop never runs and -1 is returned.
		SelStart = - 1
		
		blnFontBold = pictooltip.Font.Bold
		blnFontItalic = pictooltip.Font.Italic
		fntFontName = pictooltip.Font.Name
		sngFontSize = pictooltip.Font.SizeInPoints
		
		pictooltip.Font = VB6.FontChangeBold(pictooltip.Font, msfgMain.CellFontBold)
		pictooltip.Font = VB6.FontChangeItalic(pictooltip.Font, msfgMain.CellFontItalic)
		pictooltip.Font = VB6.FontChangeSize(pictooltip.Font, msfgMain.CellFontSize)
		pictooltip.Font = VB6.FontChangeName(pictooltip.Font, msfgMain.CellFontName)
		
		' Extends the prefix one character at a time until its right edge reaches x_cord. For
		' example, with left alignment and each character measuring 100 twips, a click 250 twips
		' into the box stops at 3 (edges at 0, 100, 200 and 300).
		If valx < x_cord And SelStart < Len(tempstring) Then
			Do Until valx >= x_cord Or SelStart >= Len(tempstring)
				SelStart = SelStart + 1
				' Alignment codes 7 to 9 mean right, 3 to 5 centre, and anything else left. Here
				' code 9 counts as right only for non-zero numeric text. A right-aligned prefix
				' edge is shifted by the box's unused width, and a centred one by half of that
				' width.
				If coloption = 9 And Val(tempstring) <> 0 Or coloption = 7 Or coloption = 8 Then
					valx = VB6.PixelsToTwipsX(txtinput.Left) + txtsettings(Mid(tempstring, 1, SelStart), pictooltip, False, True) + VB6.PixelsToTwipsX(txtinput.Width) - txtsettings(tempstring, pictooltip, False, True)
					txtinput.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
				ElseIf coloption = 3 Or coloption = 4 Or coloption = 5 Then 
					valx = VB6.PixelsToTwipsX(txtinput.Left) + txtsettings(Mid(tempstring, 1, SelStart), pictooltip, False, True) + (VB6.PixelsToTwipsX(txtinput.Width) - txtsettings(tempstring, pictooltip, False, True)) / 2
					txtinput.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
				Else
					valx = VB6.PixelsToTwipsX(txtinput.Left) + txtsettings(Mid(tempstring, 1, SelStart), pictooltip, False, True)
					txtinput.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
				End If
			Loop 
		Else
            ' This branch runs when no caret search is needed; here code 9 counts as right without
            ' looking at the text.
            If coloption = 9 Or coloption = 7 Or coloption = 8 Then
                txtinput.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
            ElseIf coloption = 3 Or coloption = 4 Or coloption = 5 Then
                txtinput.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
            Else
                txtinput.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
            End If
        End If
        pictooltip.Font = VB6.FontChangeBold(pictooltip.Font, blnFontBold)
		pictooltip.Font = VB6.FontChangeItalic(pictooltip.Font, blnFontItalic)
		pictooltip.Font = VB6.FontChangeName(pictooltip.Font, fntFontName)
		pictooltip.Font = VB6.FontChangeSize(pictooltip.Font, sngFontSize)
		Return SelStart
' On error the function returns the Integer default 0, and pictooltip keeps the cell font.
lclerr: 
		Call msglog(Err.Description & Space(10) & "getSelStart", False, True)
		
	End Function
	
    ''' <summary>
    ''' Rolls dr and cr marks from child codes up to their parents in msfgroundoff and calls
    ''' TrialFigrRound for each marked child code. It uses columns 8 and 9 normally, or 1 and 2 when
    ''' PrevYrFlag is set.
    ''' </summary>
    Private Function trial_msfgroundoff(ByRef MsfgTBround As AxwingridCAERPV1.Axwingrid, Optional ByRef RoundFlag As Boolean = False, Optional ByRef PrevYrFlag As Boolean = False)
        Dim intcnt As Integer
        Dim icnt As Integer
        Dim coloption As Integer
        On Error GoTo lclErr
        Dim tmplen, tmplen1 As Integer
        Dim tmpval As String

        If msfgroundoff.Rows > 0 Then
            ' Rows are scanned from the bottom up, so a parent that is marked while its child is
            ' handled gets processed later in the same pass. For example, with rows 1, 1.2 and
            ' 1.2.3 and only 1.2.3 marked dr: 1.2 and then 1 receive dr, and 1.2.3 and 1.2 are
            ' rounded. Code 1 has no dot, so it is marked but never rounded.
            For intcnt = msfgroundoff.Rows - 1 To 0 Step -1
                If InStr(1, msfgroundoff.get_TextMatrix(intcnt, 1), "dr", CompareMethod.Text) > 0 Then
                    If PrevYrFlag = False Then
                        coloption = 8
                    Else
                        coloption = 1
                    End If
                    tmplen = Len(msfgroundoff.get_TextMatrix(intcnt, 0))
                    tmpval = Replace(msfgroundoff.get_TextMatrix(intcnt, 0), ".", "")
                    tmplen1 = Len(tmpval)
                    ' A code with no dot has no parent, and it is neither propagated nor rounded.
                    If tmplen - tmplen1 > 0 Then
                        ' The parent code is the text before the last dot, and only the nearest
                        ' row above with exactly that code gets marked.
                        tmpval = Mid(msfgroundoff.get_TextMatrix(intcnt, 0), 1, InStrRev(msfgroundoff.get_TextMatrix(intcnt, 0), ".") - 1)
                        For icnt = intcnt - 1 To 0 Step -1
                            If tmpval = msfgroundoff.get_TextMatrix(icnt, 0) Then
                                ' This test is case-sensitive while the outer one is not, so a
                                ' parent already marked "DR" still gets "dr" appended.
                                If InStr(1, msfgroundoff.get_TextMatrix(icnt, 1), "dr") = 0 Then
                                    msfgroundoff.set_TextMatrix(icnt, 1, msfgroundoff.get_TextMatrix(icnt, 1) & "dr")
                                End If
                                Exit For
                            End If
                        Next icnt
                        tmpval = msfgroundoff.get_TextMatrix(intcnt, 0)
                        TrialFigrRound(tmpval, coloption, MsfgTBround, RoundFlag)
                    End If
                End If
                ' This test is separate from the dr test, so a row marked with both dr and cr is
                ' handled for both columns.
                If InStr(1, msfgroundoff.get_TextMatrix(intcnt, 1), "cr", CompareMethod.Text) > 0 Then
                    If PrevYrFlag = False Then
                        coloption = 9
                    Else
                        coloption = 2
                    End If
                    tmplen = Len(msfgroundoff.get_TextMatrix(intcnt, 0))
                    tmpval = Replace(msfgroundoff.get_TextMatrix(intcnt, 0), ".", "")
                    tmplen1 = Len(tmpval)
                    If tmplen - tmplen1 > 0 Then
                        tmpval = Mid(msfgroundoff.get_TextMatrix(intcnt, 0), 1, InStrRev(msfgroundoff.get_TextMatrix(intcnt, 0), ".") - 1)
                        For icnt = intcnt - 1 To 0 Step -1
                            If tmpval = msfgroundoff.get_TextMatrix(icnt, 0) Then
                                If InStr(1, msfgroundoff.get_TextMatrix(icnt, 1), "cr") = 0 Then
                                    msfgroundoff.set_TextMatrix(icnt, 1, msfgroundoff.get_TextMatrix(icnt, 1) & "cr")
                                End If
                                Exit For
                            End If
                        Next icnt
                        tmpval = msfgroundoff.get_TextMatrix(intcnt, 0)
                        TrialFigrRound(tmpval, coloption, MsfgTBround, RoundFlag)
                    End If
                End If
            Next intcnt
        End If
        Exit Function
lclErr:
        Call msglog(Err.Description & Space(10) & "trial_msfgroundoff", False, True)
    End Function
End Class
