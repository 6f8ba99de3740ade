' Applies a value picked from a list to the grid cell at filemodule.rowsel and filemodule.colsel,
' then brings that row's hidden control columns in line with the matching definition record and
' runs the follow-up grid work. The value first goes into the cell, the undo buffer and txtinput.
' Control then branches on the grid or form: the MAIN grid searches rssalaryitems; FRMFBT either
' adds table rows or searches the shared rssublist; FRMFORMS or DataEntryYrch searches rssublist
' by Extra1; FRMSAL1 or Fromyrch searches the caller's Rslist. After the shared steps (show-output
' update, trimming, makeinputfinal, undo record), everything from row adding through formula
' recalculation, GST group update, focus move and list hiding runs only when Fromyrch is False.
' Module state in filemodule (rowsel, colsel, placetxtflag, changeflag) is read throughout, and
' placetxtflag is always put back to its value on entry.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Module modFunction
	
	
	''' <summary>
	''' listtext is ByVal, so replacing it with an alias changes only the local copy that later
	''' steps use. Lockedcell_rownum is written back only from the MAIN branch, when GST_Software is
	''' 0, FrmUserAction is True and the row's target cell is colored. An empty rssalaryitems makes
	''' the whole call a no-op.
	''' </summary>
	Public Sub subformname(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal rssalaryitems As ADODB.Recordset, ByVal listtext As String, ByVal txtinput As System.Windows.Forms.TextBox, ByVal lstsalaryitems As Object, Optional ByRef Fromyrch As Boolean = False, Optional ByRef SetlistInShowoutputProc As Byte = 0, Optional ByRef Rslist As ADODB.Recordset = Nothing, Optional ByVal DataEntryYrch As Boolean = False, Optional ByRef Fralstfbt As Panel = Nothing, Optional ByVal FrmUserAction As Boolean = False, Optional ByRef Lockedcell_rownum As Integer = -1, Optional ByVal FromMouseUp As Boolean = False)
		
		On Error GoTo AbortSub
		'Fromyrch - usually true if procedure called from subwindow
		'(optional)SetlistInShowoutputProc -true-previous reading in the same row is available in showoutupt of list select
		Dim errorname As String
		Dim Tmprowsel, colnum, HiddenActionColNum As Integer
		Dim condition, subinmain, currdescription, inputvalidation, specialwindow As String
		Dim no_more_similar_use, focusline_present, multiple_add, GSTGroupUpdatereq As Boolean
		Dim txtinput_needed As Boolean
		Dim grid_update, ForwardProcessFormula, Mflaglisttext As Byte
		Dim Rejtfrmuseraction As Boolean

		Dim tmpstring As String = ""
		Dim tmpstring1, found_condition As String
		Dim prev_sub_dtl As String
		Dim No_of_instance As Integer
		Dim stringtoshowinoutputcellverify As String = ""
		Dim msfcrowdistanceapart, DataMainRow, Lockedcell_rownum_loc As Integer 'Retains the distance between the entry question row and the beginning of a subwindow
		prev_sub_dtl = ""
		condition = ""
		found_condition = ""
		specialwindow = ""
		DataMainRow = -1

		Dim getexcessrows, countourscopy, distancebhindrows, smallestcoutnourownum, tmprownum, tableoccurences As Integer
		Dim tabl As Integer
		Dim rsaddemployer, rssubcontrol As ADODB.Recordset
		Dim tableindex As String
		Dim frmentry_flag_show_avail As Boolean
		Dim frmentry_expr_check As Integer
		Dim Yr As String
		Dim Message, Title, Response As String
		Dim Yr_Ch As Integer
		Dim frmfbt_actioncol, frmfbt_subwindcol As Integer
		Dim currstring As String 'form name
		Dim tmpstring_special As String
		Dim Yrch_foc_changed As Boolean
		Dim Prevredraw As Boolean
		Dim Redrawoff As Byte = 0

		Dim Formloadingenabled As Boolean
		Dim act_col As Integer
		Dim TrailerTextInList As String = ""
		Dim tmpstring_uf As String = ""

		currstring = ""
		frmentry_flag_show_avail = False
		frmentry_expr_check = -1
		No_of_instance = -1
		TrailerTextInList = ""

		tmpstring_special = ""

		GSTGroupUpdatereq = False
		' The saved flag is restored after each programmatic text write and again in the error
		' path, so this routine never leaves placetxtflag changed.
		Dim Prevplacetxtflag As Boolean = filemodule.placetxtflag

		' Returning here comes before any grid write; the MoveFirst below would fail on a
		' recordset with no rows.
		If rssalaryitems.EOF And rssalaryitems.BOF Then
			Exit Sub
		End If
		rssalaryitems.MoveFirst()
		' The cell's value before overwriting is kept; the FRMFBT table branch reads it as the
		' previous row count.
		prev_sub_dtl = msfg1.get_TextMatrix(filemodule.rowsel, filemodule.colsel)

		' Column 10 holds the row's control string. Whether it has a "P" control for this column
		' decides here whether a "label:" prefix is kept, and later whether LockedListFocusIfEmpty
		' may end the call early.
		stringtoshowinoutputcellverify = msfg1.get_TextMatrix(filemodule.rowsel, 10)
		txtinput_needed = ThisColHasControl(stringtoshowinoutputcellverify, "P", filemodule.colsel, "", False)
		'FromInnerMost calls from subwindowproc even if entry is by means of listtype
		If InStr(Trim(msfg1.get_TextMatrix(filemodule.rowsel, 20)), "±FS±") > 0 Then
			SeparateValueFromFieldname(msfg1, filemodule.colsel, listtext, False)
		End If

		Dim prevstring As String = msfg1.get_TextMatrix(filemodule.rowsel, filemodule.colsel)

		' Example: cell "Mode: old", no text control, listtext "Cash" gives "Mode: Cash  " (text
		' up to and including the colon, a space, the item, two spaces). Without a colon, or with
		' a text control, the cell becomes just "Cash  ". The trailing spaces are dealt with later
		' by RemoveLstSpace or the trim step.
		If InStr(Trim(prevstring), ":") > 0 And Not txtinput_needed Then
			prevstring = Mid(Trim(prevstring), 1, InStr(Trim(prevstring), ":")) & " " & listtext & "  "
		Else
			prevstring = listtext & "  "
		End If

		msfg1.set_TextMatrix(filemodule.rowsel, filemodule.colsel, prevstring)
		' The new value is captured for the undo entry added near the end, except while an undo is
		' being replayed.
		If UndoEventInProgress = 0 Then
			NewValue_forUndoSave = prevstring
		End If

		' placetxtflag is raised only for the write to txtinput and then returned to its saved
		' value; changeflag stays set to mark the file as edited.
		filemodule.placetxtflag = True
		filemodule.changeflag = True
		txtinput.Text = prevstring

		filemodule.placetxtflag = Prevplacetxtflag
		setflags_forfile_edit(False)


		Dim loanplanlist1 As String
		Dim loanplanlist2 As String
		Dim loanplanlist3 As String
		Dim loanplanlist4 As String
		Dim loanplanlist5 As String
		Dim loanplanlist6 As String
		' Only clicks in column 0 or 1 are handled here. The six loanplanlist values pass row
		' columns 19, 14, 9, 8, 10 and the header cell to Is_CurrRow_ListItem as match context.
		If Trim(msfg1.get_TextMatrix(0, 0)) = "MAIN" And filemodule.colsel < 2 Then 'since listbox clicks are separately processed if the click is in listbox}
			loanplanlist1 = msfg1.get_TextMatrix(filemodule.rowsel, 19) 'inmain
			loanplanlist2 = Trim(msfg1.get_TextMatrix(filemodule.rowsel, 14)) 'category
			loanplanlist3 = Trim(msfg1.get_TextMatrix(filemodule.rowsel, 9))
			loanplanlist4 = Trim(msfg1.get_TextMatrix(filemodule.rowsel, 8))
			loanplanlist5 = msfg1.get_TextMatrix(filemodule.rowsel, 10)
			loanplanlist6 = msfg1.get_TextMatrix(0, 0)

			' The first record whose fieldname matches listtext (case-insensitive, trimmed) and
			' that Is_CurrRow_ListItem accepts is applied; Exit While stops the scan there, and
			' records with a null fieldname are skipped.
			While rssalaryitems.EOF = False
				If IsDBNull(rssalaryitems.Fields("fieldname").Value) Then
				ElseIf UCase(Trim(rssalaryitems.Fields("fieldname").Value)) = UCase(Trim(listtext)) Then
					If Is_CurrRow_ListItem(msfg1, filemodule.rowsel, filemodule.colsel, rssalaryitems, loanplanlist1, loanplanlist2, loanplanlist3, loanplanlist4, loanplanlist5, loanplanlist6, False, False, False, No_of_instance, found_condition, condition, specialwindow) Then
						' Column 17 receives the subwindow name. Column 15 gets the record's
						' inputvalidation prefixed with ",/" as separator, unless that value is
						' blank or "-": e.g. "N2" with column 15 "X" gives "N2,/X".
						msfg1.set_TextMatrix(filemodule.rowsel, 17, Trim(rssalaryitems.Fields("subwindow").Value))
						If IsDBNull(rssalaryitems.Fields("inputvalidation").Value) Then
							msfg1.set_TextMatrix(filemodule.rowsel, 15, Trim(rssalaryitems.Fields("inputvalidation").Value.ToString) & ",/" & msfg1.get_TextMatrix(filemodule.rowsel, 15))
						ElseIf Trim(rssalaryitems.Fields("inputvalidation").Value) = "" Then
							msfg1.set_TextMatrix(filemodule.rowsel, 15, msfg1.get_TextMatrix(filemodule.rowsel, 15))
						ElseIf Trim(rssalaryitems.Fields("inputvalidation").Value) = "-" Then
							msfg1.set_TextMatrix(filemodule.rowsel, 15, msfg1.get_TextMatrix(filemodule.rowsel, 15))
						Else
							msfg1.set_TextMatrix(filemodule.rowsel, 15, Trim(rssalaryitems.Fields("inputvalidation").Value.ToString) & ",/" & msfg1.get_TextMatrix(filemodule.rowsel, 15))
						End If
						' Column 19 becomes the record's condition, a space, then the old column
						' 19 with every "D" and every "USER " removed; e.g. condition "USER" over
						' an old value "D" gives "USER ".
						msfg1.set_TextMatrix(filemodule.rowsel, 19, Trim(rssalaryitems.Fields("condition").Value.ToString) & " " & Replace(Replace(msfg1.get_TextMatrix(filemodule.rowsel, 19), "D", ""), "USER ", "")) 'condition
						msfg1.set_TextMatrix(filemodule.rowsel, 29, Trim(rssalaryitems.Fields("subinmain").Value))
						' DefaultListCheck in mode 1 runs only when the condition is present and
						' does not contain "USER".
						If IsDBNull(rssalaryitems.Fields("condition").Value) Then
						ElseIf InStr(1, rssalaryitems.Fields("condition").Value, "USER") Then
						Else
							DefaultListCheck(msfg1, filemodule.rowsel, filemodule.colsel, 1)
						End If
						If Not IsDBNull(rssalaryitems.Fields("subwindow").Value) Then
							' Only these four subwindow names write column 34, as a number plus
							' "\YES"; any other name leaves column 34 as it was.
							If UCase(Trim(rssalaryitems.Fields("subwindow").Value)) = "80CCGEQUITY" Then
								msfg1.set_TextMatrix(filemodule.rowsel, 34, 1 & "\YES")
							ElseIf UCase(Trim(rssalaryitems.Fields("subwindow").Value)) = "80GGRENT PAID" Then
								msfg1.set_TextMatrix(filemodule.rowsel, 34, 2 & "\YES")
							ElseIf UCase(Trim(rssalaryitems.Fields("subwindow").Value)) = "80GDONATIONS" Then
								msfg1.set_TextMatrix(filemodule.rowsel, 34, 3 & "\YES")
							ElseIf UCase(Trim(rssalaryitems.Fields("subwindow").Value)) = "ALLOWANCES" Then
								msfg1.set_TextMatrix(filemodule.rowsel, 34, 1 & "\YES")
							End If
						End If
						' An alias that is not null, blank or "-" replaces the chosen text in the
						' cell, in frmmain.txtinput and in the local listtext used by the later
						' show-output step.
						If IsDBNull(rssalaryitems.Fields("aliasname").Value) Then
						ElseIf Trim(rssalaryitems.Fields("aliasname").Value) = "-" Then
						ElseIf Trim(rssalaryitems.Fields("aliasname").Value) = "" Then
						Else
							listtext = Trim(rssalaryitems.Fields("aliasname").Value)
							frmmain.txtinput.Text = listtext
							msfg1.set_TextMatrix(filemodule.rowsel, filemodule.colsel, listtext)
						End If

						' A row with a subwindow (column 17 neither blank nor "-") gets the
						' indicator picture in column 1. The target column is the number after the
						' last comma in column 11: "3,5,7" selects column 7.
						If Not (Trim(msfg1.get_TextMatrix(filemodule.rowsel, 17)) = "-") And Not (Trim(msfg1.get_TextMatrix(filemodule.rowsel, 17)) = "") Then
							tmprownum = filemodule.rowsel
							msfg1.Row = filemodule.rowsel
							msfg1.Col = 1
							msfg1.CellPictureAlignment = wingridCAERPV1.FlexPictureAlignmentConstants.flexAlignRightCenter
							msfg1.CellPicture = WingridCellPicture(filemodule.subwindowindicationpicture, 0, 0, 0, 0)
							msfg1.Col = Val(VB.Mid(Trim(msfg1.get_TextMatrix(filemodule.rowsel, 11)), InStrRev(Trim(msfg1.get_TextMatrix(filemodule.rowsel, 11)), ",") + 1))
							' When the validity string for that column starts with "L" or "W", the
							' cell is colored as subwindow-created and any value it held is
							' cleared with message 1011; grid_update = 1 then forces a formula
							' pass after the focus move.
							currdescription = checkfordatavalidity(Trim(msfg1.get_TextMatrix(filemodule.rowsel, 11)), msfg1.get_TextMatrix(filemodule.rowsel, 15), msfg1.Col)
							If Mid(Trim(currdescription), 1, 1) = "L" Or Mid(UCase(Trim(currdescription)), 1, 1) = "W" Then
								msfg1.CellBackColor = ColorTranslator.FromOle(subwindowcreatdedindication)

								'28Jan2010
								If GST_Software = 0 Then
									' The row is handed back through the ByRef Lockedcell_rownum
									' only on user actions.
									If FrmUserAction = True Then
										Lockedcell_rownum = tmprownum
										'20Feb2010
										'if lockedcell is stored here add another parameter to functionally separate the action done here.
									End If
								End If

								'28Jan2010
								If Not Trim(msfg1.get_TextMatrix(msfg1.Row, msfg1.Col)) = "" Then
									msgwinman("1011", "", "", "")
									msfg1.set_TextMatrix(msfg1.Row, msfg1.Col, "")
									grid_update = 1
								End If
							Else
								msfg1.CellBackColor = Color.White
							End If
							txtinput.BackColor = Color.White
						End If
						Exit While
					End If
				End If
				rssalaryitems.MoveNext()
			End While

			'When called from other than main first row distance is adjusted.
		ElseIf UCase(msfg1.FindForm.Name) = "FRMFBT" Then
			' Passing -1 as the column asks for the row-level description. An "L" result, with
			' column 10 holding "Q" plus the current column, means this cell holds a count of
			' table rows.
			currdescription = checkfordatavalidity(Trim(msfg1.get_TextMatrix(filemodule.rowsel, 11)), Trim(msfg1.get_TextMatrix(filemodule.rowsel, 15)), -1) 'Row distance between Question and table with ability to add rows.
			If Mid(Trim(currdescription), 1, 1) = "L" And InStr(1, msfg1.get_TextMatrix(filemodule.rowsel, 10), "Q" & filemodule.colsel) > 0 Then

				'When the dotty entry screen is disaplyed the change in the text box should be reflected in the dotty entry screen
				'update rows from UndoEvent_RowSel to present row count
				UndoEventFlag = 2  'at this stage like undo button pressed
				' tmprownum is the new count and tmpstring_special the old one. A smaller count is
				' refused with message 708 and the old value is put back; an equal count does
				' nothing; a larger count adds one table block per new number.
				tmprownum = Val(Trim(msfg1.get_TextMatrix(filemodule.rowsel, filemodule.colsel)))
				tmpstring_special = Val(Trim(prev_sub_dtl))
				If tmpstring_special > tmprownum Then
					msgwinman("708", "", "", "")
					msfg1.set_TextMatrix(filemodule.rowsel, filemodule.colsel, prev_sub_dtl)
				End If
				If tmpstring_special < tmprownum Then
					rsaddemployer = New ADODB.Recordset
					rsaddemployer.CursorLocation = ADODB.CursorLocationEnum.adUseClient

					' Each new block number from old+1 to new gets one addemployer call. tabl is
					' not reset between passes, so each scan resumes where the last stopped, at
					' the first row whose column 8 prefix compares as a string greater than
					' "1.01".
					For countourscopy = tmpstring_special + 1 To tmprownum

						For tabl = tabl To msfg1.Rows - 1
							If Trim(Mid(Trim(msfg1.get_TextMatrix(tabl, 8)), 1, 4)) > "1.01" Then
								tmpstring_uf = "1.01.01%"
								Exit For
							End If
						Next
						' The template recordset is queried once, on the first pass, and rewound
						' on later passes; state 1 is the ADO open state.
						If rsaddemployer.State = 1 Then
							rsaddemployer.MoveFirst()
						Else
							Dim cmdsubwindow As New ADODB.Command
							Dim fieldnamevalue As String = special_sw_name & ""
							' Index pattern and status are compared in their Encrypt form. The
							' encrypted "%" is swapped back to a literal "%" so the LIKE wildcard
							' still works on the encrypted index.
							Dim indexpattern As String = Replace(Encrypt(tmpstring_uf, 0), Encrypt("%", 0), "%") & ""
							Dim statusvalue As String = Encrypt(CurStatus_Char, 0) & ""
							cmdsubwindow.ActiveConnection = con
							cmdsubwindow.CommandType = ADODB.CommandTypeEnum.adCmdText
							cmdsubwindow.CommandText = "select * from subwindow where fieldname=? and (index like ?) and  instr(1,status,?)>0"
							' Each parameter size is the value's length plus one.
							cmdsubwindow.Parameters.Append(cmdsubwindow.CreateParameter("fieldname", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, Len(fieldnamevalue) + 1, fieldnamevalue))
							cmdsubwindow.Parameters.Append(cmdsubwindow.CreateParameter("indexpattern", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, Len(indexpattern) + 1, indexpattern))
							cmdsubwindow.Parameters.Append(cmdsubwindow.CreateParameter("status", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, Len(statusvalue) + 1, statusvalue))
							rsaddemployer.Open(cmdsubwindow, , ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
							rsaddemployer.Sort = "index asc"
						End If

						' tmprownum is reused as a character position. Two digits from position 6
						' of column 8 in the row above tabl, plus one, give the next number:
						' "1.01.03" yields "03", so 4.
						tmprownum = 6  'similar to fetching the 1.01.03
						smallestcoutnourownum = Val(Mid(Trim(msfg1.get_TextMatrix(tabl - 1, 8)), tmprownum, 2)) + 1
						Prevredraw = msfg1.Redraw
						' Redraw is suspended around the row insertion; Redrawoff = 1 tells the
						' error path to restore Prevredraw.
						msfg1.Redraw = False
						Redrawoff = 1
						addemployer(msfg1, tabl, rsaddemployer, smallestcoutnourownum, countourscopy, tmprownum, False)
						msfg1.Redraw = Prevredraw
						Redrawoff = 0

					Next
					' The recordset is closed and released only after every block has been added.
					If rsaddemployer.State = 1 Then
						rsaddemployer.Close()
					End If
					rsaddemployer = Nothing
				End If
			ElseIf Not inchildwindow And filemodule.colsel < 2 Then 'since listbox clicks are separately processed if the click is in listbox}
				loanplanlist1 = msfg1.get_TextMatrix(filemodule.rowsel, 19) 'inmain
				loanplanlist2 = Trim(msfg1.get_TextMatrix(filemodule.rowsel, 14)) 'category
				loanplanlist3 = Trim(msfg1.get_TextMatrix(filemodule.rowsel, 9))
				loanplanlist4 = Trim(msfg1.get_TextMatrix(filemodule.rowsel, 8))
				loanplanlist5 = msfg1.get_TextMatrix(filemodule.rowsel, 10)
				loanplanlist6 = msfg1.get_TextMatrix(0, 0)
				' The rewind is skipped when rssublist has no rows, so the loop below simply does
				' not run.
				If Not rssublist.EOF Or Not rssublist.BOF Then rssublist.MoveFirst()
				While rssublist.EOF = False
					If IsDBNull(rssublist.Fields("fieldname").Value) Then
					ElseIf IsDBNull(rssublist.Fields("category").Value) Then
					ElseIf UCase(Trim(rssublist.Fields("fieldname").Value)) = UCase(Trim(listtext)) And Trim(rssublist.Fields("category").Value) = Trim(msfg1.get_TextMatrix(filemodule.rowsel, 14)) Then
						If Is_CurrRow_ListItem(msfg1, filemodule.rowsel, filemodule.colsel, rssublist, loanplanlist1, loanplanlist2, loanplanlist3, loanplanlist4, loanplanlist5, loanplanlist6, False, False, False, No_of_instance, found_condition, condition, specialwindow) Then
							msfg1.set_TextMatrix(filemodule.rowsel, 17, Trim(rssublist.Fields("subwindow").Value))
							If IsDBNull(rssublist.Fields("inputvalidation").Value) Then
								msfg1.set_TextMatrix(filemodule.rowsel, 15, Trim(rssublist.Fields("inputvalidation").Value.ToString) & ",/" & msfg1.get_TextMatrix(filemodule.rowsel, 15))
							ElseIf Trim(rssublist.Fields("inputvalidation").Value) = "" Then
								msfg1.set_TextMatrix(filemodule.rowsel, 15, msfg1.get_TextMatrix(filemodule.rowsel, 15))
							ElseIf Trim(rssublist.Fields("inputvalidation").Value) = "-" Then
								msfg1.set_TextMatrix(filemodule.rowsel, 15, msfg1.get_TextMatrix(filemodule.rowsel, 15))
							Else
								msfg1.set_TextMatrix(filemodule.rowsel, 15, Trim(rssublist.Fields("inputvalidation").Value.ToString) & ",/" & msfg1.get_TextMatrix(filemodule.rowsel, 15))
							End If
							msfg1.set_TextMatrix(filemodule.rowsel, 19, Trim(rssublist.Fields("condition").Value.ToString) & " " & Replace(Replace(msfg1.get_TextMatrix(filemodule.rowsel, 19), "D", ""), "USER ", "")) 'condition
							msfg1.set_TextMatrix(filemodule.rowsel, 29, Trim(rssublist.Fields("subinmain").Value))
							If IsDBNull(rssublist.Fields("condition").Value) Then
							ElseIf InStr(1, rssublist.Fields("condition").Value, "USER") Then
							Else
								DefaultListCheck(msfg1, filemodule.rowsel, filemodule.colsel, 1)
							End If
							If IsDBNull(rssublist.Fields("aliasname").Value) Then
							ElseIf Not (Not Trim(rssublist.Fields("aliasname").Value) = "-" And Not Trim(rssublist.Fields("aliasname").Value) = "") Then
							Else
								listtext = Trim(rssublist.Fields("aliasname").Value)
								frmmain.txtinput.Text = listtext
								msfg1.set_TextMatrix(filemodule.rowsel, filemodule.colsel, listtext)
							End If
							If Not (Trim(msfg1.get_TextMatrix(filemodule.rowsel, 17)) = "-") And Not (Trim(msfg1.get_TextMatrix(filemodule.rowsel, 17)) = "") Then
								msfg1.Row = filemodule.rowsel
								msfg1.Col = 1
								msfg1.CellPictureAlignment = wingridCAERPV1.FlexPictureAlignmentConstants.flexAlignRightCenter
								msfg1.CellPicture = WingridCellPicture(filemodule.subwindowindicationpicture, 0, 0, 0, 0)
								msfg1.Col = Val(VB.Mid(Trim(msfg1.get_TextMatrix(filemodule.rowsel, 11)), InStrRev(Trim(msfg1.get_TextMatrix(filemodule.rowsel, 11)), ",") + 1))
								currdescription = checkfordatavalidity(Trim(msfg1.get_TextMatrix(filemodule.rowsel, 11)), msfg1.get_TextMatrix(filemodule.rowsel, 15), msfg1.Col)
								If Mid(currdescription, 1, 1) = "L" Or Mid(UCase(Trim(currdescription)), 1, 1) = "W" Then
									msfg1.CellBackColor = ColorTranslator.FromOle(subwindowcreatdedindication)

									'28Jan2010
									If Not Trim(msfg1.get_TextMatrix(msfg1.Row, msfg1.Col)) = "" Then
										msgwinman("1011", "", "", "")
										msfg1.set_TextMatrix(msfg1.Row, msfg1.Col, "")
										grid_update = 1
									End If
									'24Nov2010
								Else
									msfg1.CellBackColor = Color.White
								End If
								txtinput.BackColor = Color.White
							End If
							Exit While
						End If
					End If
					rssublist.MoveNext()
				End While
			End If
		ElseIf UCase(msfg1.FindForm.Name) = "FRMFORMS" Or DataEntryYrch Then

			' In FRMFORMS or a DataEntryYrch call, only records with a non-blank Extra1 other than
			' "-" can match. Extra1, not subwindow, goes to column 17, and DataEntryYrch both
			' reaches Is_CurrRow_ListItem and suppresses the indicator and coloring.
			loanplanlist1 = msfg1.get_TextMatrix(filemodule.rowsel, 19) 'inmain
			loanplanlist2 = Trim(msfg1.get_TextMatrix(filemodule.rowsel, 14)) 'category
			loanplanlist3 = Trim(msfg1.get_TextMatrix(filemodule.rowsel, 9))
			loanplanlist4 = Trim(msfg1.get_TextMatrix(filemodule.rowsel, 8))
			loanplanlist5 = msfg1.get_TextMatrix(filemodule.rowsel, 10)
			loanplanlist6 = msfg1.get_TextMatrix(0, 0)

			If Not inchildwindow And filemodule.colsel < 2 Then 'since listbox clicks are separately processed if the click is in listbox}
				If Not rssublist.EOF Or Not rssublist.BOF Then rssublist.MoveFirst()
				While rssublist.EOF = False
					If IsDBNull(rssublist.Fields("Extra1").Value) Then
					ElseIf Trim(rssublist.Fields("Extra1").Value) = "" Then
					ElseIf Trim(rssublist.Fields("Extra1").Value) = "-" Then
					Else
						If IsDBNull(rssublist.Fields("fieldname").Value) Then
						ElseIf IsDBNull(rssublist.Fields("category").Value) Then
						ElseIf UCase(Trim(rssublist.Fields("fieldname").Value)) = UCase(Trim(listtext)) And Trim(rssublist.Fields("category").Value) = Trim(msfg1.get_TextMatrix(filemodule.rowsel, 14)) Then
							If Is_CurrRow_ListItem(msfg1, filemodule.rowsel, filemodule.colsel, rssublist, loanplanlist1, loanplanlist2, loanplanlist3, loanplanlist4, loanplanlist5, loanplanlist6, False, DataEntryYrch, False, No_of_instance, found_condition, condition, specialwindow) Then
								msfg1.set_TextMatrix(filemodule.rowsel, 17, Trim(rssublist.Fields("Extra1").Value))
								If Not DataEntryYrch Then
									If Not (Trim(msfg1.get_TextMatrix(filemodule.rowsel, 17)) = "-") And Not (Trim(msfg1.get_TextMatrix(filemodule.rowsel, 17)) = "") Then
										msfg1.Row = filemodule.rowsel
										msfg1.Col = 1
										msfg1.CellPictureAlignment = wingridCAERPV1.FlexPictureAlignmentConstants.flexAlignRightCenter
										msfg1.CellPicture = WingridCellPicture(filemodule.subwindowindicationpicture, 0, 0, 0, 0)
										msfg1.Col = Val(VB.Mid(Trim(msfg1.get_TextMatrix(filemodule.rowsel, 11)), InStrRev(Trim(msfg1.get_TextMatrix(filemodule.rowsel, 11)), ",") + 1))
										currdescription = checkfordatavalidity(Trim(msfg1.get_TextMatrix(filemodule.rowsel, 11)), msfg1.get_TextMatrix(filemodule.rowsel, 15), msfg1.Col)
										If Mid(currdescription, 1, 1) = "L" Or Mid(UCase(Trim(currdescription)), 1, 1) = "W" Then
											msfg1.CellBackColor = ColorTranslator.FromOle(subwindowcreatdedindication)

											'28Jan2010
											If Not Trim(msfg1.get_TextMatrix(msfg1.Row, msfg1.Col)) = "" Then
												msgwinman("1011", "", "", "")
												msfg1.set_TextMatrix(msfg1.Row, msfg1.Col, "")
												grid_update = 1
											End If
											'28Jan2010
										Else
											msfg1.CellBackColor = Color.White
										End If
										txtinput.BackColor = Color.White
									End If
								End If
								Exit While
							End If
						End If
					End If
					rssublist.MoveNext()
				End While
			End If
		ElseIf (UCase(msfg1.FindForm.Name) = "FRMSAL1" Or Fromyrch) And ay_First_part >= 2020 Then

			' For FRMSAL1 or a Fromyrch call from 2020 on, the caller's Rslist is searched and
			' only the alias replacement is applied; control columns are left alone.
			loanplanlist1 = msfg1.get_TextMatrix(filemodule.rowsel, 19) 'inmain
			loanplanlist2 = Trim(msfg1.get_TextMatrix(filemodule.rowsel, 14)) 'category
			loanplanlist3 = Trim(msfg1.get_TextMatrix(filemodule.rowsel, 9))
			loanplanlist4 = Trim(msfg1.get_TextMatrix(filemodule.rowsel, 8))
			loanplanlist5 = msfg1.get_TextMatrix(filemodule.rowsel, 10)
			loanplanlist6 = msfg1.get_TextMatrix(0, 0)

			If filemodule.colsel < 2 Then 'since listbox clicks are separately processed if the click is in listbox}
				If Not Rslist.EOF Or Not Rslist.BOF Then Rslist.MoveFirst()
				While Rslist.EOF = False
					If IsDBNull(Rslist.Fields("fieldname").Value) Then
					ElseIf UCase(Trim(Rslist.Fields("fieldname").Value)) = UCase(Trim(listtext)) Then
						If Is_CurrRow_ListItem(msfg1, filemodule.rowsel, filemodule.colsel, Rslist, loanplanlist1, loanplanlist2, loanplanlist3, loanplanlist4, loanplanlist5, loanplanlist6, False, False, False, No_of_instance, found_condition, condition, specialwindow) Then
							If IsDBNull(Rslist.Fields("aliasname").Value) Then
							ElseIf Trim(Rslist.Fields("aliasname").Value) = "-" Then
							ElseIf Trim(Rslist.Fields("aliasname").Value) = "" Then
							Else
								listtext = Trim(Rslist.Fields("aliasname").Value)
								txtinput.Text = listtext
								msfg1.set_TextMatrix(filemodule.rowsel, filemodule.colsel, listtext)
							End If
							Exit While
						End If
					End If
					Rslist.MoveNext()
				End While
			End If
		End If

		'change in the text input data type should make no difference if the Yrch called from other subwindow or entry screen for year 2015-16 or earlier, but makes difference for new format
		'since new one is guaranteed input from lists only
		If ay_First_part >= 2016 Then
			If Trim(msfg1.get_TextMatrix(0, 0)) = "MAIN" Then
				setlistinshowoutput_common(listtext, filemodule.rowsel, filemodule.colsel, msfg1, rssalaryitems)
			Else
				setlistinshowoutput_common(listtext, filemodule.rowsel, filemodule.colsel, msfg1, Rslist)
			End If
		Else
			If SetlistInShowoutputProc = 1 Then
				setlistinshowoutput_common(listtext, filemodule.rowsel, filemodule.colsel, msfg1, Rslist)
			End If
		End If

		' DefaultListCheck in mode 0 reports whether the cell is a list cell; RemoveLstSpace then
		' decides Mflaglisttext. A DataEntryYrch call outside a child window skips it, leaving
		' Mflaglisttext 0, so no trim happens.
		If UCase(Trim(DefaultListCheck(msfg1, filemodule.rowsel, filemodule.colsel, 0))) = "LIST" Then
			If Not (DataEntryYrch And Not inchildwindow) Then
				Mflaglisttext = RemoveLstSpace(msfg1, filemodule.rowsel, filemodule.colsel)
			End If
		Else
			Mflaglisttext = 1
		End If
		' For non-list cells, or when RemoveLstSpace returns 1, the trailing spaces added earlier
		' are trimmed and txtinput is resynchronized under placetxtflag.
		If Mflaglisttext = 1 Then
			filemodule.placetxtflag = True
			msfg1.set_TextMatrix(filemodule.rowsel, filemodule.colsel, Trim(msfg1.get_TextMatrix(filemodule.rowsel, filemodule.colsel)))
			txtinput.Text = msfg1.get_TextMatrix(filemodule.rowsel, filemodule.colsel)
			filemodule.placetxtflag = Prevplacetxtflag
		End If

		makeinputfinal(msfg1, filemodule.rowsel, filemodule.colsel, "subformname")

		' WM_CLOSE is used here as a column index. A value containing "C\" or "E\" in a row whose
		' column 9 is "0" is stored with column 14 in filemodule.next_add.
		If Not DataEntryYrch Then
			'the next_add statement is incorrecty copied from main subwindowproc
			If (InStr(1, Trim(msfg1.get_TextMatrix(filemodule.rowsel, WM_CLOSE)), "C\") > 0 Or InStr(1, Trim(msfg1.get_TextMatrix(filemodule.rowsel, WM_CLOSE)), "E\") > 0) And Trim(msfg1.get_TextMatrix(filemodule.rowsel, 9)) = "0" Then
				filemodule.next_add = msfg1.get_TextMatrix(filemodule.rowsel, WM_CLOSE) & " " & msfg1.get_TextMatrix(filemodule.rowsel, 14)
			End If
			If UndoEventInProgress = 0 Then
				' The undo entry pairs the recorded old value with the value captured near the
				' start, tagged LISTITEMSELECTED, and is skipped while an undo replays.
				AddToUndoGrid(msfg1.FindForm, msfg1, filemodule.UndoEvent_RowSel, filemodule.UndoEvent_ColSel, Trim(OldValue_forUndoCheck), Trim(NewValue_forUndoSave), "LISTITEMSELECTED", True)
			End If
		End If

		'17Feb2010
		'20Feb2010
		If GST_Software = 1 And ay_First_part >= 2020 Then
			If UCase(Trim(msfg1.FindForm.Name)) = "FRMFBT" And inchildwindow = True Then

				If InStr(1, frmfbt.msfg_fbt.get_TextMatrix(0, 27), "$%GRPUPDATE$%", CompareMethod.Text) > 0 Or InStr(1, frmfbt.msfg1.get_TextMatrix(filemodule.rowselsub, 27), "$%GRPUPDATE$%", CompareMethod.Text) > 0 Then
					frmfbt_actioncol = GetGSTColnum(frmfbt.msfg_fbt, Trim(frmfbt.msfg_fbt.get_TextMatrix(filemodule.rowsel, 14)), "Action", -1, -1)
					HiddenActionColNum = GetGSTColnum(frmfbt.msfg_fbt, Trim(frmfbt.msfg_fbt.get_TextMatrix(filemodule.rowsel, 14)), "Delete", -1, -1)
					If Not HiddenActionColNum = -1 Then
						frmfbt_actioncol = HiddenActionColNum
					End If
					If filemodule.colsel = frmfbt_actioncol Then
						If UCase(Trim(msfg1.get_TextMatrix(filemodule.rowsel, filemodule.colsel))) = "MODIFY" Then
							GSTGroupUpdatereq = True
						End If
					End If
				End If

			End If
		End If

		If Fromyrch = False Then ' in case the processing happens through call from show output in other subwindow
			' Nested subwindow calls (Fromyrch True) skip everything from here on and leave focus
			' and list visibility to their caller.
			checkforaddrow(msfg1, 0)

			If ay_First_part < 2020 Then
				' Before 2020 a row is appended when column 1 of the second-to-last row was just
				' filled and the last row's column 1 is empty: with 10 rows, a pick in row 8 adds
				' row 10.
				If filemodule.colsel = 1 And Not filemodule.rowsel = msfg1.Rows - 1 Then

					If (filemodule.rowsel = msfg1.Rows - 2 And Trim(msfg1.get_TextMatrix(filemodule.rowsel + 1, 1)) = "") And Not (Trim(msfg1.get_TextMatrix(filemodule.rowsel, 1)) = "") Then
						addrow(msfg1, 0, False, False, False)
					End If
				End If
			End If

			' A "P" or "F" control in column 10 triggers formula processing. FRMFBT redraw is held
			' off meanwhile, with Redrawoff = 2 telling the error path which saved value to
			' restore.
			If InStr(1, UCase(msfg1.get_TextMatrix(filemodule.rowsel, 10)), "P") > 0 Or InStr(1, UCase(msfg1.get_TextMatrix(filemodule.rowsel, 10)), "F") > 0 Then
				If UCase(msfg1.FindForm.Name) = "FRMFBT" Then
					Rejtfrmuseraction = msfg1.Redraw
					msfg1.Redraw = False
					Redrawoff = 2
				End If
				' Processformula_calledproc tags each Processformula call with its call site and
				' is cleared straight after.
				Processformula_calledproc = "subformname1"
				Processformula(msfg1, filemodule.rowsel, False, False, False, False, False, False, "", 0)
				Processformula_calledproc = ""
				exportxl_with_data(msfg1)


				If ay_First_part >= 2018 Then
					If txtinput_needed Then
						' When LockedListFocusIfEmpty returns True the call ends here, after
						' restoring FRMFBT redraw. The same-granularity pass, group update, focus
						' move and list hiding are all skipped.
						If LockedListFocusIfEmpty(msfg1, txtinput, lstsalaryitems, filemodule.rowsel, filemodule.colsel, filemodule.rssublist, False, "", False) Then
							'enable immediately if required
							If UCase(msfg1.FindForm.Name) = "FRMFBT" Then
								msfg1.Redraw = Rejtfrmuseraction
							End If
							Exit Sub
						End If
					End If
				End If
				GST_AllSameGranularityRows_ProcessFormula(msfg1, filemodule.rowsel, True, 0, "")

				If UCase(msfg1.FindForm.Name) = "FRMFBT" Then
					msfg1.Redraw = Rejtfrmuseraction
				End If
				Redrawoff = 0
			End If
			'17Feb2010

			If GST_Software = 1 Then
				' The action column is found as above. The REJECT variant of GSTGroupUpdate runs
				' only when the cell read MODIFY before processing and now reads REJECT; any other
				' value in that column runs the plain update.
				If UCase(Trim(msfg1.FindForm.Name)) = "FRMFBT" And inchildwindow = True Then

					If InStr(1, frmfbt.msfg_fbt.get_TextMatrix(0, 27), "$%GRPUPDATE$%", CompareMethod.Text) > 0 Or InStr(1, frmfbt.msfg1.get_TextMatrix(filemodule.rowselsub, 27), "$%GRPUPDATE$%", CompareMethod.Text) > 0 Then
						frmfbt_actioncol = GetGSTColnum(frmfbt.msfg_fbt, Trim(frmfbt.msfg_fbt.get_TextMatrix(filemodule.rowsel, 14)), "Action", -1, -1)
						HiddenActionColNum = GetGSTColnum(frmfbt.msfg_fbt, Trim(frmfbt.msfg_fbt.get_TextMatrix(filemodule.rowsel, 14)), "Delete", -1, -1)
						If Not HiddenActionColNum = -1 Then
							frmfbt_actioncol = HiddenActionColNum
						End If

						If filemodule.colsel = frmfbt_actioncol Then
							If GSTGroupUpdatereq = True And UCase(Trim(msfg1.get_TextMatrix(filemodule.rowsel, filemodule.colsel))) = "REJECT" And (ay_First_part >= 2020) Then
								GSTGroupUpdate(frmfbt.msfg_fbt, filemodule.rowsel, False, True)
							Else
								GSTGroupUpdate(frmfbt.msfg_fbt, filemodule.rowsel, False, False)
							End If
						End If
					End If

				End If
			End If


			' The position before nextinputbox is kept so the code can tell afterwards whether
			' focus moved and from which column.
			Dim prevfileRowsel, prevfileColsel As Integer
			prevfileRowsel = filemodule.rowsel
			prevfileColsel = filemodule.colsel
			nextinputbox(msfg1, txtinput, filemodule.rowsel, filemodule.colsel, Yrch_foc_changed, frmentry_flag_show_avail, FromMouseUp)

			' At most one recalculation runs. Case 1: focus moved along the same row to a
			' non-empty cell, and the row has no "P" control. Case 2: the pick was in column 1 and
			' column 19 is "M". Case 3: an earlier step cleared a colored cell (grid_update = 1).
			If (filemodule.rowsel = prevfileRowsel And Not filemodule.colsel = prevfileColsel) And Not Trim(msfg1.get_TextMatrix(filemodule.rowsel, filemodule.colsel)) = "" And InStr(1, UCase(msfg1.get_TextMatrix(filemodule.rowsel, 10)), "P") = 0 Then
				Processformula_calledproc = "subformname2"
				Processformula(msfg1, filemodule.rowsel, False, False, False, False, False, False, "", 0)
				Processformula_calledproc = ""
				GST_AllSameGranularityRows_ProcessFormula(msfg1, filemodule.rowsel, True, 0, "")
			ElseIf prevfileColsel = 1 And UCase(Trim(msfg1.get_TextMatrix(filemodule.rowsel, 19))) = "M" Then
				Processformula_calledproc = "subformname3"
				Processformula(msfg1, filemodule.rowsel, False, False, False, False, False, False, "", 0)
				Processformula_calledproc = ""
				GST_AllSameGranularityRows_ProcessFormula(msfg1, filemodule.rowsel, True, 0, "")

			ElseIf grid_update = 1 Then


				Processformula_calledproc = "subformname4"
				Processformula(msfg1, filemodule.rowsel, False, False, False, False, False, False, "", 0)
				Processformula_calledproc = ""
				GST_AllSameGranularityRows_ProcessFormula(msfg1, filemodule.rowsel, True, 0, "")

			End If

			' The list stays visible only if nextinputbox asked for it through
			' frmentry_flag_show_avail.
			If frmentry_flag_show_avail = False Then
				lstsalaryitems.visible = False
			End If

			If is_object_available(Fralstfbt) Then
				Fralstfbt.visible = False
			End If

			' When nextinputbox reports a focus change, the second add-row check is skipped.
			If Not Yrch_foc_changed Then
				checkforaddrow(msfg1, 0)
			End If
		End If

		Exit Sub
' On any error, placetxtflag and a suspended redraw are restored and rsaddemployer is closed before returning.
AbortSub:
		' The log carries the chosen text, the Fromyrch flag, the form name and FrmUserAction for
		' context.
		SpecialErrorMsgLog(Err.Description, "subformname", "listtext=" & listtext & ",Fromyrch=" & Fromyrch & ",msfg1.FindForm.Name=" & msfg1.FindForm.Name & ",FrmUserAction=" & FrmUserAction, msfg1, True, False, False, False, -1)
		filemodule.placetxtflag = Prevplacetxtflag
		If Redrawoff = 1 Then
			msfg1.Redraw = Prevredraw
		ElseIf Redrawoff = 2 Then
			msfg1.Redraw = Rejtfrmuseraction
		End If
		close_recordsetcommon(rsaddemployer, 0, 0, True)

	End Sub
End Module
