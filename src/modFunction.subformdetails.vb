' Fills a grid with one tab-separated row per record of a field-definition recordset, taken in
' ascending order of its index field. The first record's subtomain value gives the number of
' sub-window columns. With the first-part year setting, that number fixes the grid's column count
' whenever the grid is rebuilt. Header records (display "*") may hold several names separated by
' '#' or '%k%', and these are spread over the leading columns; the other records become detail
' rows. After loading, formulas are processed, row heights reset and cell 0,0 marked "SUB". Redraw
' is suspended throughout, and errors are logged and can be retried after a reconnect.
Option Strict Off
Option Explicit On

Imports ADODB
Partial Module modFunction


	''' <summary>
	''' FRM1YRCH or autoCreateSW take the rebuild path: columns and rows are reset, and per-row
	''' formatgrid, formula processing and the final row-height and cursor pass are skipped.
	''' Otherwise the grid is reset only when setrowcol is True. TrialBalMap adds twelve columns for
	''' map data.
	''' </summary>
	Public Sub subformdetails(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal rs1 As ADODB.Recordset, Optional ByRef dont_set_height As Byte = 0, Optional ByRef FRM1YRCH As Boolean = False, Optional ByRef TrialBalMap As Boolean = False, Optional ByRef autoCreateSW As Boolean = False, Optional ByVal setrowcol As Boolean = False)
		' Any runtime error, including a missing field name or an index past arr_colvalues, jumps
		' to err_ below, where the failing statement may be retried.
		On Error GoTo err_
		Dim FORM_NAM As String
		Dim AR_COLS As Integer
		Dim b As Boolean
		' Holds the pieces of a split header name from index 1 upward; index 0 is never filled, so
		' at most 60 pieces fit.
		Dim arr_colvalues(60) As String
		Dim i, msgstart As Integer
		Dim condstart, condfin As Integer
		Dim errMsg As String
		Dim iform As Object
		Dim TextLine As String
		Dim counter As Integer
		Dim p As Byte
		Dim clsk_first_tm As Integer
		Dim d1 As Integer
		Dim e1 As String
		Dim formula As String
		Dim x As String

		Dim formulaflow As String
		Dim reportrowhide As String
		Dim showoutput As String
		Dim msg1 As String
		Dim rowhide As String
		Dim subfieldstr As String
		Dim j As Integer
		' Starts at 0 and counts the rows added; it is the row index used for AddItem, TextMatrix,
		' formatgrid and RowHeight.
		Dim formpass As Integer
		Dim subfieldname As String
		Dim status As Boolean
		Dim FormulaToProcess As String
		Dim get_tm2 As Byte
		Dim conn_err As ADODB.Connection

		FORM_NAM = ""
		iform = msfg1.FindForm()

		' Number of split name pieces placed in the leading columns; pieces beyond five go at the
		' end of the row.
		AR_COLS = 5

		' Set pointer at the beginning of recordset
		If rs1.EOF Or rs1.BOF = True Then
			Exit Sub
		Else
			rs1.Sort = "index asc"
			rs1.MoveFirst()
		End If

		x = "*"
		FormulaToProcess = rs1.Fields("subtomain").Value
		' The column count is the number before the first backslash, e.g. an Encrypt result
		' starting "8\" gives 8. Without a backslash, Mid gets a length of -1, raises an error and
		' goes to err_.
		filemodule.totalsubwindowcolumns = Val(Trim(Mid(Trim(Encrypt(FormulaToProcess)), 1, InStr(1, Trim(Encrypt(rs1.Fields("subtomain").Value)), "\") - 1)))

		' Normal load path: the grid shape is rebuilt only on request, so an existing layout can
		' be refilled.
		If FRM1YRCH = False And autoCreateSW = False Then
			If setrowcol Then
				' From 2015, a count of up to five gives 35 columns and a count of 8 gives 36 + 8
				' - 5 = 39. Earlier years use 35 + n - 3, so 5 gives 37.
				If filemodule.ay_First_part >= 2015 Then
					' this includes col under flags (plus up to 5 columns) and reconciliation, code, desc
					If filemodule.totalsubwindowcolumns <= 5 Then
						msfg1.Cols = 35
					Else
						msfg1.Cols = 36 + filemodule.totalsubwindowcolumns - 5
					End If
				Else
					' this includes col under code and dect and reconciliation, code, desc
					msfg1.Cols = 35 + filemodule.totalsubwindowcolumns - 3
				End If
				' Keeps only the header row before records are added.
				msfg1.Rows = 1
			End If

			FORM_NAM = msfg1.FindForm().Name
			If UCase(Trim(FORM_NAM)) = "FRMFORMS" Or UCase(Trim(FORM_NAM)) = "FRMFBT" Then
				' iform is late-bound, so child_grid_load must exist on the owning form, or the
				' call raises a runtime error that goes to err_.
				If inchildwindow Then
					iform.child_grid_load(msfg1)
				End If
			End If
		Else
			' The rebuild path always resets the shape, using the same column formula as above.
			If filemodule.ay_First_part >= 2015 Then
				' this includes col under flags (plus up to 5 columns) and reconciliation, code, desc
				If filemodule.totalsubwindowcolumns <= 5 Then
					msfg1.Cols = 35
				Else
					msfg1.Cols = 36 + filemodule.totalsubwindowcolumns - 5
				End If
			Else
				' this includes col under code and dect and reconciliation, code, desc
				msfg1.Cols = 35 + filemodule.totalsubwindowcolumns - 3
			End If
			msfg1.Rows = 1
			' TReeStartCol keeps the first of the twelve extra columns; map fields are written at
			' offsets 0 to 4 and 10 from it.
			If TrialBalMap = True Then
				TReeStartCol = msfg1.Cols
				msfg1.Cols = msfg1.Cols + 12
			End If
		End If
		' The rebuild path skips the earlier lookup, so the form name is read here for the FRMFBT
		' checks in the loop.
		If FORM_NAM = "" Then FORM_NAM = msfg1.FindForm().Name

		' Redraw is saved and turned off for the bulk load, then restored at the end and in the
		' error handler.
		status = msfg1.Redraw
		msfg1.Redraw = False
		Do While (Not (rs1.EOF))
			samecolwidth = False
			' A trimmed display of "*" marks a header record; anything else is a detail line.
			If Trim(Encrypt(rs1.Fields("display").Value)) = "*" Then
				subfieldname = rs1.Fields("subfieldname").Value

				subfieldname = RTrim(Encrypt(subfieldname))
				' '%k%' takes priority over '#' as the separator. For "A#B#C", the pieces "A", "B"
				' and "C" go to slots 1 to 3, leaving clsk_first_tm at 4 and d1 at 3.
				If InStr(1, subfieldname, "#") > 0 Or InStr(1, subfieldname, "%k%") > 0 Then
					counter = 1
					clsk_first_tm = 1
					samecolwidth = True
					msgstart = Len(subfieldname) + 1
					' j is pushed past counter inside the loop, so the loop ends once the next
					' start passes the end of the name; condstart always comes from counter, not
					' j.
					For j = counter To msgstart
						condstart = counter
						If InStr(1, subfieldname, "%k%") > 0 Then
							condfin = InStr(condstart, subfieldname, "%k%")
							' When no separator follows, condfin is set just past the end, so the
							' last piece runs to the end of the name.
							If condfin = 0 Then condfin = msgstart + Len("%k%")
						Else
							condfin = InStr(condstart, subfieldname, "#")
							If condfin = 0 Then condfin = msgstart + 1
						End If
						arr_colvalues(clsk_first_tm) = Mid(subfieldname, condstart, condfin - condstart)

						If condfin = 0 Then Exit For
						If InStr(1, subfieldname, "%k%") > 0 Then
							counter = condfin + Len("%k%")
						Else
							counter = condfin + 1
						End If
						j = counter
						clsk_first_tm = clsk_first_tm + 1
					Next j
					d1 = clsk_first_tm - 1
					subfieldstr = ""
					' Messages are split at the first "$". For "Hi$Text!", msg1 is "Hi" and
					' TextLine is Mid(e1, 4, 4) = "Text", which leaves off the final character.
					' Without a "$", the whole text becomes msg1.
					e1 = (Encrypt(rs1.Fields("messages").Value))
					msgstart = InStr(1, e1, "$") + 1
					If msgstart > 1 Then
						TextLine = Mid(e1, msgstart, Len(e1) - msgstart)
						msg1 = Mid(e1, 1, msgstart - 2)
					Else
						msg1 = e1
						TextLine = ""
					End If
					' FRMFBT rows keep "-" for blank fields. Non-blank ones have "@F" turned into
					' "@", and showoutput loses both "@F" and "@".
					If UCase(FORM_NAM) <> "FRMFBT" Then
						formula = Encrypt(rs1.Fields("formula").Value)
						formulaflow = Encrypt(rs1.Fields("formulaflow").Value)
						rowhide = Encrypt(rs1.Fields("rowhide").Value)
						reportrowhide = Encrypt(rs1.Fields("reportrowhide").Value)
						showoutput = Encrypt(rs1.Fields("showoutput").Value)
					Else
						formula = "-"
						formulaflow = "-"
						rowhide = "-"
						reportrowhide = "-"
						showoutput = "-"
						e1 = Encrypt(rs1.Fields("formula").Value)
						If Trim(e1) <> "" And Trim(e1) <> "-" Then
							formula = Replace(e1, "@F", "@")
						End If
						e1 = Encrypt(rs1.Fields("formulaflow").Value)
						If Trim(e1) <> "" And Trim(e1) <> "-" Then
							formulaflow = Replace(e1, "@F", "@")
						End If
						e1 = Encrypt(rs1.Fields("rowhide").Value)
						If Trim(e1) <> "" And Trim(e1) <> "-" Then
							rowhide = Replace(e1, "@F", "@")
						End If
						e1 = Encrypt(rs1.Fields("reportrowhide").Value)
						If Trim(e1) <> "" And Trim(e1) <> "-" Then
							reportrowhide = Replace(e1, "@F", "@")
						End If
						e1 = Encrypt(rs1.Fields("showoutput").Value)
						If Trim(e1) <> "" And Trim(e1) <> "-" Then
							showoutput = Replace(e1, "@F", "")
							showoutput = Replace(showoutput, "@", "")
						End If
					End If
					' Five or fewer pieces fill columns 1 to d1, and tabs pad up to column 5 so
					' Index lands in column 8; e.g. d1 = 3 adds two padding tabs.
					If d1 <= 5 Then
						For j = 1 To d1
							subfieldstr = subfieldstr & vbTab & arr_colvalues(j)
						Next j
						For j = d1 To 4
							subfieldstr = subfieldstr & vbTab
						Next j
						subfieldstr = subfieldstr & vbTab & " " & vbTab & " " & vbTab & Encrypt(rs1.Fields("Index").Value) & vbTab & Encrypt(rs1.Fields("display").Value) & vbTab & Encrypt(rs1.Fields("fieldtype").Value) & vbTab & Encrypt(rs1.Fields("Input").Value) & vbTab & Encrypt(rs1.Fields("output").Value) & vbTab & formula & vbTab & Encrypt(rs1.Fields("category").Value) & vbTab & Encrypt(rs1.Fields("inputvalidation").Value) & vbTab & Encrypt(rs1.Fields("subwindowformulaflow").Value) & vbTab & TextLine & vbTab & "0" & vbTab & Encrypt(rs1.Fields("condition").Value) & vbTab & Encrypt(rs1.Fields("value").Value) & vbTab & formulaflow & vbTab & rowhide & vbTab & showoutput & vbTab & msg1 & vbTab & Encrypt(rs1.Fields("reportcolumnorder").Value) & vbTab & Encrypt(rs1.Fields("underline").Value) & vbTab & Encrypt(rs1.Fields("Space").Value) & vbTab & Encrypt(rs1.Fields("changedtext").Value) & vbTab & vbTab & reportrowhide & vbTab & Encrypt(rs1.Fields("subtomain").Value)
					Else
						' With more than five pieces, the first five go in columns 1 to 5. The
						' 2015+ padding keeps Index in column 8 (column 6 before 2015), and pieces
						' 6 to d1 follow four empty columns after subtomain.
						For j = 1 To AR_COLS
							subfieldstr = subfieldstr & vbTab & arr_colvalues(j)
						Next j
						If filemodule.ay_First_part >= 2015 Then
							For j = 1 To 2
								subfieldstr = subfieldstr & vbTab
							Next j
						End If
						subfieldstr = subfieldstr & vbTab & Encrypt(rs1.Fields("Index").Value) & vbTab & Encrypt(rs1.Fields("display").Value) & vbTab & Encrypt(rs1.Fields("fieldtype").Value) & vbTab & Encrypt(rs1.Fields("Input").Value) & vbTab & Encrypt(rs1.Fields("output").Value) & vbTab & formula & vbTab & Encrypt(rs1.Fields("category").Value) & vbTab & Encrypt(rs1.Fields("inputvalidation").Value) & vbTab & Encrypt(rs1.Fields("subwindowformulaflow").Value) & vbTab & TextLine & vbTab & "0" & vbTab & Encrypt(rs1.Fields("condition").Value) & vbTab & Encrypt(rs1.Fields("value").Value) & vbTab & formulaflow & vbTab & rowhide & vbTab & showoutput & vbTab & msg1 & vbTab & Encrypt(rs1.Fields("reportcolumnorder").Value) & vbTab & Encrypt(rs1.Fields("underline").Value) & vbTab & Encrypt(rs1.Fields("Space").Value) & vbTab & Encrypt(rs1.Fields("changedtext").Value) & vbTab & vbTab & reportrowhide & vbTab & Encrypt(rs1.Fields("subtomain").Value)
						For j = 1 To 4
							subfieldstr = subfieldstr & vbTab
						Next j
						For j = (AR_COLS + 1) To d1
							subfieldstr = subfieldstr & vbTab & arr_colvalues(j)
						Next j
					End If
				Else
					' Single-name header: the name goes in column 1, and the same "$" split and
					' FRMFBT handling as above applies.
					e1 = (Encrypt(rs1.Fields("messages").Value))
					msgstart = InStr(1, e1, "$") + 1
					If msgstart > 1 Then
						TextLine = Mid(e1, msgstart, Len(e1) - msgstart)
						msg1 = Mid(e1, 1, msgstart - 2)
					Else
						msg1 = e1
						TextLine = ""
					End If
					If UCase(FORM_NAM) <> "FRMFBT" Then
						formula = Encrypt(rs1.Fields("formula").Value)
						formulaflow = Encrypt(rs1.Fields("formulaflow").Value)
						rowhide = Encrypt(rs1.Fields("rowhide").Value)
						reportrowhide = Encrypt(rs1.Fields("reportrowhide").Value)
						showoutput = Encrypt(rs1.Fields("showoutput").Value)
					Else
						formula = "-"
						formulaflow = "-"
						rowhide = "-"
						reportrowhide = "-"
						showoutput = "-"
						e1 = Encrypt(rs1.Fields("formula").Value)
						If Trim(e1) <> "" And Trim(e1) <> "-" Then
							formula = Replace(e1, "@F", "@")
						End If
						e1 = Encrypt(rs1.Fields("formulaflow").Value)
						If Trim(e1) <> "" And Trim(e1) <> "-" Then
							formulaflow = Replace(e1, "@F", "@")
						End If
						e1 = Encrypt(rs1.Fields("rowhide").Value)
						If Trim(e1) <> "" And Trim(e1) <> "-" Then
							rowhide = Replace(e1, "@F", "@")
						End If
						e1 = Encrypt(rs1.Fields("reportrowhide").Value)
						If Trim(e1) <> "" And Trim(e1) <> "-" Then
							reportrowhide = Replace(e1, "@F", "@")
						End If
						e1 = Encrypt(rs1.Fields("showoutput").Value)
						If Trim(e1) <> "" And Trim(e1) <> "-" Then
							showoutput = Replace(e1, "@F", "")
							showoutput = Replace(showoutput, "@", "")
						End If
					End If

					subfieldstr = vbTab & Encrypt(rs1.Fields("subfieldname").Value) & vbTab & vbTab & " " & vbTab & " " & vbTab & " " & vbTab & " " & vbTab & " " & vbTab & Encrypt(rs1.Fields("Index").Value) & vbTab & Encrypt(rs1.Fields("display").Value) & vbTab & Encrypt(rs1.Fields("fieldtype").Value) & vbTab & Encrypt(rs1.Fields("Input").Value) & vbTab & Encrypt(rs1.Fields("output").Value) & vbTab & formula & vbTab & Encrypt(rs1.Fields("category").Value) & vbTab & Encrypt(rs1.Fields("inputvalidation").Value) & vbTab & Encrypt(rs1.Fields("subwindowformulaflow").Value) & vbTab & TextLine & vbTab & "0" & vbTab & Encrypt(rs1.Fields("condition").Value) & vbTab & Encrypt(rs1.Fields("value").Value) & vbTab & formulaflow & vbTab & rowhide & vbTab & showoutput & vbTab & msg1 & vbTab & Encrypt(rs1.Fields("reportcolumnorder").Value) & vbTab & Encrypt(rs1.Fields("underline").Value) & vbTab & Encrypt(rs1.Fields("Space").Value) & vbTab & Encrypt(rs1.Fields("changedtext").Value) & vbTab & vbTab & reportrowhide & vbTab & Encrypt(rs1.Fields("subtomain").Value)
				End If
			Else
				'For Detail lines
				If InStr(1, msfg1.TextMatrix(msfg1.Row, 19), "F") > 0 Then
					' A detail row carries subfieldname in column 1 only when column 19 of the
					' grid's current row contains "F"; this layout fills column 19 with the
					' condition field. Fields are copied without the FRMFBT rewrite or the "$"
					' split.
					subfieldstr = vbTab & Encrypt(rs1.Fields("subfieldname").Value) & vbTab & " " & vbTab & " " & vbTab & " " & vbTab & " " & vbTab & " " & vbTab & " " & vbTab & Encrypt(rs1.Fields("Index").Value) & vbTab & Encrypt(rs1.Fields("display").Value) & vbTab & Encrypt(rs1.Fields("fieldtype").Value) & vbTab & Encrypt(rs1.Fields("Input").Value) & vbTab & Encrypt(rs1.Fields("output").Value) & vbTab & Encrypt(rs1.Fields("formula").Value) & vbTab & Encrypt(rs1.Fields("category").Value) & vbTab & Encrypt(rs1.Fields("inputvalidation").Value) & vbTab & Encrypt(rs1.Fields("subwindowformulaflow").Value) & vbTab & vbTab & "0" & vbTab & Encrypt(rs1.Fields("condition").Value) & vbTab & Encrypt(rs1.Fields("value").Value) & vbTab & Encrypt(rs1.Fields("formulaflow").Value) & vbTab & Encrypt(rs1.Fields("rowhide").Value) & vbTab & Encrypt(rs1.Fields("showoutput").Value) & vbTab & Encrypt(rs1.Fields("messages").Value) & vbTab & Encrypt(rs1.Fields("reportcolumnorder").Value) & vbTab & Encrypt(rs1.Fields("underline").Value) & vbTab & Encrypt(rs1.Fields("Space").Value) & vbTab & Encrypt(rs1.Fields("changedtext").Value) & vbTab & vbTab & Encrypt(rs1.Fields("reportrowhide").Value) & vbTab & Encrypt(rs1.Fields("subtomain").Value)
				Else
					subfieldstr = vbTab & vbTab & " " & vbTab & " " & vbTab & " " & vbTab & " " & vbTab & " " & vbTab & " " & vbTab & Encrypt(rs1.Fields("Index").Value) & vbTab & Encrypt(rs1.Fields("display").Value) & vbTab & Encrypt(rs1.Fields("fieldtype").Value) & vbTab & Encrypt(rs1.Fields("Input").Value) & vbTab & Encrypt(rs1.Fields("output").Value) & vbTab & Encrypt(rs1.Fields("formula").Value) & vbTab & Encrypt(rs1.Fields("category").Value) & vbTab & Encrypt(rs1.Fields("inputvalidation").Value) & vbTab & Encrypt(rs1.Fields("subwindowformulaflow").Value) & vbTab & vbTab & "0" & vbTab & Encrypt(rs1.Fields("condition").Value) & vbTab & Encrypt(rs1.Fields("value").Value) & vbTab & Encrypt(rs1.Fields("formulaflow").Value) & vbTab & Encrypt(rs1.Fields("rowhide").Value) & vbTab & Encrypt(rs1.Fields("showoutput").Value) & vbTab & Encrypt(rs1.Fields("messages").Value) & vbTab & Encrypt(rs1.Fields("reportcolumnorder").Value) & vbTab & Encrypt(rs1.Fields("underline").Value) & vbTab & Encrypt(rs1.Fields("Space").Value) & vbTab & Encrypt(rs1.Fields("changedtext").Value) & vbTab & vbTab & Encrypt(rs1.Fields("reportrowhide").Value) & vbTab & Encrypt(rs1.Fields("subtomain").Value)
				End If
			End If


			' x holds the previous record's display, so a detail row is added only right after a
			' header. For displays "*", "", "", "*", records 1, 2 and 4 are added and record 3 is
			' skipped. x starts as "*", so the first record always goes in.
			If x = "*" Or Encrypt(rs1.Fields("display").Value) = "*" Then
				If UCase(FORM_NAM) = "FRMFBT" And FRM1YRCH = False Then
					' b makes the FRMFBT form hide happen once per call, and only outside a child
					' window.
					If b = False And inchildwindow = False Then
						b = True
						frmfbt.Visible = False
					End If
				End If

				msfg1.AddItem(subfieldstr, formpass)
				If TrialBalMap = True Then
					' user has applied the TB MAP 
					msfg1.TextMatrix(formpass, TReeStartCol) = Encrypt(rs1.Fields("TreeView").Value)
					msfg1.TextMatrix(formpass, TReeStartCol + 1) = Encrypt(rs1.Fields("DefaultMap").Value)
					msfg1.TextMatrix(formpass, TReeStartCol + 2) = Encrypt(rs1.Fields("MapDescrip").Value)
					msfg1.TextMatrix(formpass, TReeStartCol + 3) = Encrypt(rs1.Fields("Restrictions").Value)
					msfg1.TextMatrix(formpass, TReeStartCol + 4) = Encrypt(rs1.Fields("grp").Value)

					' this is a hidden column which actually captures the treeview index , highlight the row which has index (formula exists)
					If Not (IsDBNull(rs1.Fields("treeIndex").Value)) Then
						' treeIndex may be DBNull, in which case the hidden column is left as it
						' was.
						msfg1.TextMatrix(formpass, TReeStartCol + 10) = Encrypt(rs1.Fields("treeIndex").Value)
					End If
				End If
				' Per-row formatting runs only on the normal path.
				If autoCreateSW = False And FRM1YRCH = False Then
					Call formatgrid(msfg1, formpass, "SUB")
				End If
				msfg1.RowHeight(formpass) = filemodule.rowheight
				formpass = formpass + 1
			End If
			' Stored untrimmed, unlike the header test, for the next record's check above.
			x = Encrypt(rs1.Fields("display").Value)
			rs1.MoveNext()
		Loop

		' Marks the grid as a sub-window grid in cell 0,0.
		msfg1.TextMatrix(0, 0) = "SUB"
		If FRM1YRCH = False And autoCreateSW = False Then

			' Formulas run only when form1_loading_flag is 0; from 2015 processformulasub receives
			' True as its third argument.
			If filemodule.form1_loading_flag = 0 Then
				If filemodule.ay_First_part >= 2015 Then
					processformulasub(msfg1, 0, True)
				Else
					processformulasub(msfg1, 0)
				End If
			End If

			' Resets every row height, including rows that existed before this call.
			For i = 0 To msfg1.Rows - 1
				msfg1.RowHeight(i) = filemodule.rowheight
			Next i

			' no_rwcl_chg is held at 1 while the cursor moves to cell 0,0, then put back to its
			' saved value rather than simply cleared.
			p = no_rwcl_chg
			no_rwcl_chg = 1
			msfg1.Row = 0
			msfg1.Col = 0
			no_rwcl_chg = p
			' Paints the text of cell 0,0 in the fixed-area back colour, so the "SUB" marker
			' matches its background.
			msfg1.CellForeColor = msfg1.BackColorFixed
		End If
		msfg1.Redraw = status
		Array.Clear(arr_colvalues, 0, arr_colvalues.Length)
		Exit Sub
err_:
		' Err.Description is captured before further calls can replace it.
		errMsg = Err.Description

		' The log entry records the mode flags so a failure can be matched to the path taken.
		SpecialErrorMsgLog(errMsg, "subformdetails", "child=" & inchildwindow & ", FRM1YRCH=" & FRM1YRCH & ", TBMap=" & TrialBalMap & ", auto=" & autoCreateSW & ",Active=" & filemodule.main_already_activated, msfg1)
		' If close_and_open_con_again returns True, Resume re-runs the failing statement, so a
		' repeated failure comes through this handler again.
		If close_and_open_con_again("subformdetails", errMsg, 0, get_tm2, conn_err) Then Resume
		' On the non-retry path, Redraw is restored here because the normal restore was skipped.
		If Not msfg1.Redraw Then msfg1.Redraw = status

	End Sub


End Module
