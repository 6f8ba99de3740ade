' Decides whether the text in a grid cell may be added as a new user list item and, if so, writes
' it to a user list database. A chain of checks on the grid, the recordset and an optional text
' box clears the result, and only when all of them pass is the recordset scanned for the item
' definitions that apply to the cell's header row and column. The first matching record supplies
' the window name, index, input columns, category and condition for the new row. Every matching
' record is also checked for an entry equal to the text. The row goes to one of three tables,
' chosen by form and grid, in the shared UserList.mdb and, unless BigFirmLic is 1, also in the
' copy under OtherData.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports ADODB
Partial Module ModFilter
	
	'Module ModFilter
	
	Public Function Add_items_to_List(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef rssalitems As ADODB.Recordset, ByRef row As Integer, ByRef col As Integer, Optional ByVal txtinput As System.Windows.Forms.TextBox = Nothing) As Boolean
		'Declaration for Variables
		On Error GoTo ErrHandler
		Dim wherestr As String
		Dim Check As Boolean
		Dim no As Boolean
		Dim strYear As String
		Dim Condch As String
		Dim wndow As String = ""
		Dim groupvaluech As String = ""
		Dim mywindowname As String = ""
		Dim wherestr1, Rst_GetData1 As String
		Dim myFrm As System.Windows.Forms.Form
		Dim shorttext As String = ""
		Dim WinTaxversion As String = ""
		Dim expiredate As String = ""
		Dim usercategory As String = ""
		Dim Rs_user_list As ADODB.Recordset
		Dim X As Integer
		Dim Act_user_list As String
		Dim Year2 As Integer
		Dim Status As String = ""
		Dim forms As String = ""
		Dim Text_name As String = ""
		Dim CanDoChange As String = ""
		Dim Data_version As String = "-"
		Dim Msg As String
		'Return Value
		Add_items_to_List = True
		'Initialise Variables
		Rs_user_list = New ADODB.Recordset
		Act_user_list = ""
		Condch = ""
		Status = ""
		forms = ""
		Text_name = ""
		
		' Each check below only clears the result and none exits early, so all of them run. This
		' one reads the grid's current column (msfg1.Col), not the col argument, and refuses a
		' cell holding a colon.
		If (InStr(1, msfg1.get_TextMatrix(row, msfg1.Col), ":") > 0) Then
			Add_items_to_List = False
		End If
		
		' On a grid whose corner cell reads MAIN, column 1 can be added only where column 17 of
		' the row is "-".
		If (Trim(msfg1.get_TextMatrix(row, 17)) <> "-" And msfg1.get_TextMatrix(0, 0) = "MAIN") Then
			If col = 1 Then Add_items_to_List = False
		End If
		
		' Outside FRMFBT, every column except 3 is refused when column 19 of the row contains an
		' "F".
		If UCase(msfg1.FindForm.Name) <> "FRMFBT" Then
			If Not col = 3 Then
				If InStr(1, msfg1.get_TextMatrix(row, 19), "F") > 0 Then
					Add_items_to_List = False
				End If
			End If
			
		End If
		
		' An empty recordset fails here, which also keeps MoveFirst further down from running on
		' it.
		If rssalitems.BOF And rssalitems.EOF Then Add_items_to_List = False
		
		' Outside FRMFORMS and FRMFBT, the row qualifies only if column 9 contains a "0" or column
		' 14 is exactly "9.*.00.00.00.00".
		If UCase(msfg1.FindForm.Name) <> "FRMFORMS" And UCase(msfg1.FindForm.Name) <> "FRMFBT" Then
			If InStr(1, Trim(msfg1.get_TextMatrix(row, 9)), "0") = 0 And Trim(msfg1.get_TextMatrix(row, 14)) <> "9.*.00.00.00.00" Then
				Add_items_to_List = False
			End If
		End If
		
		Dim mystr As String
		' A blank or all-space cell is refused; mystr is the trimmed text that is compared and
		' stored later.
		mystr = Trim(msfg1.get_TextMatrix(row, col))
		If mystr = "" Then Add_items_to_List = False
		
		If Add_items_to_List = True Then
			' The text box is validated only when one is passed and the earlier checks passed. If
			' validation returns a message, the user sees it, the box regains focus with its whole
			' text selected for correction, and nothing is written.
			If Not txtinput Is Nothing Then
				'Call Function check_current_cell_validation
				Dim temp_basketusertext As String = ""
				Msg = check_current_cell_validation(msfg1, txtinput, "", 1, False, False, False, False, False, False, temp_basketusertext)
				
				'Display Message
				If Not Msg = "" Then
					MsgBoxvb6(Msg, MsgBoxStyle.Information + MsgBoxStyle.OKOnly, "Welrezo")
					txtinput.Focus()
					txtinput.SelectionStart = 0
					txtinput.SelectionLength = Len(txtinput.Text)
					Add_items_to_List = False
				End If
			End If
		End If
		
		' From here the result stays False until a matching definition record is found, so a cell
		' that no record applies to returns False without any message.
		If Add_items_to_List = True Then
			Add_items_to_List = False
			Dim myrow As Integer
			myrow = row
			
			' Walks up from row to the nearest row whose column 9 is "*". That header row's column
			' 8 is the key matched against each record's Index below.
			Do While myrow >= 0
				If Trim(msfg1.get_TextMatrix(myrow, 9)) = "*" Then Exit Do
				myrow = myrow - 1
			Loop 
			
			Dim ucase_msfg1row_col8 As String, icol As Integer
			Dim Category, readint As String
			Dim msg_no, par1, par2, par3 As String
			ucase_msfg1row_col8 = Trim(msfg1.get_TextMatrix(myrow, 8))
			rssalitems.MoveFirst()
			Dim flag1 As Boolean
			Dim T3List As Boolean
			
			flag1 = False
			While Not rssalitems.EOF
				
				' icol is the single digit after the last backslash in column 19 of
				' filemodule.rowsel (not of row). "A\3" gives 3, while no backslash or a non-digit
				' gives 0, which selects the Index-star branch.
				If InStr(msfg1.get_TextMatrix(filemodule.rowsel, 19), "\") > 0 Then
					icol = Val(Mid(msfg1.get_TextMatrix(filemodule.rowsel, 19), InStrRev(msfg1.get_TextMatrix(filemodule.rowsel, 19), "\") + 1, 1))
				Else
					icol = 0
				End If
				If icol = 0 Then
					' icol is the position of "*" in Index. Index "2.*.01" gives icol 3, so the
					' text before it ("2.") must match the start of the header's column 8, and
					' ".01" must match column 8 from its first "." at or after icol: "2.5.01"
					' matches. An Index with no "*" never matches this way.
					icol = Val(InStr(1, Trim(rssalitems.Fields("Index").Value.ToString), "*"))
					' A record matches in either of two cases. In the first, the row is itself a
					' header (column 9 has "*") and the record's category equals column 8. In the
					' second, the record's Index pattern fits the header's column 8 and its
					' category equals column 14 of the row.
					If (InStr(1, Trim(msfg1.get_TextMatrix(row, 9)), "*") > 0 And (IsDBNull(rssalitems.Fields("category").Value) = False AndAlso Trim(rssalitems.Fields("category").Value) = Trim(msfg1.get_TextMatrix(row, 8)))) Or ((IsDBNull(rssalitems.Fields("Index").Value) = False AndAlso icol > 0 AndAlso (Mid(Trim(rssalitems.Fields("Index").Value), 1, icol - 1) = Mid(ucase_msfg1row_col8, 1, icol - 1) And Mid(Trim(rssalitems.Fields("Index").Value), icol + 1) = Trim(Mid(ucase_msfg1row_col8, InStr(icol, ucase_msfg1row_col8, "."))))) And (IsDBNull(rssalitems.Fields("category").Value) = False AndAlso Trim(msfg1.get_TextMatrix(row, 14)) = Trim(rssalitems.Fields("category").Value))) Then
						' Input is a comma list of column numbers; wrapping both sides in commas
						' makes col 3 match "2,3" but not "13".
						If ((InStr(1, "," & rssalitems.Fields("Input").Value.ToString & ",", "," & col & ",")) > 0) Then
							' The comparison ignores case. An existing entry with the same text
							' shows message 963 and leaves the loop with the result False.
							If ((IsDBNull(rssalitems.Fields("fieldname").Value) = False) AndAlso (UCase(Trim(rssalitems.Fields("fieldname").Value)) = UCase(Trim(mystr)))) Then
								Add_items_to_List = False
								msg_no = "963"
								par1 = ""
								par2 = ""
								par3 = ""
								MsgWelrezo(msg_no, par1, par2, par3)
								msfg1.Focus()
								Exit While
							End If
							' Year2 is set once, from the first matching record that has a
							' From_Year and whose condition is not a "USER " entry of six or more
							' characters. Once it is nonzero, later records cannot overwrite it.
							If Year2 = 0 Then
								
								If IsDBNull(rssalitems.Fields("condition").Value) = False Then
									If Not ((InStr(1, UCase(Trim(rssalitems.Fields("condition").Value)), "USER ") > 0 And Len(Trim(rssalitems.Fields("condition").Value)) >= 6)) Then
										If IsDBNull(rssalitems.Fields("From_Year").Value) = False Then
											Year2 = rssalitems.Fields("From_Year").Value
										End If
									End If
								End If
								
							End If
							
							' Only the first matching record fills the values for the new row.
							' Later matches are still scanned so that a duplicate in any of them
							' is caught.
							If Not flag1 Then
								flag1 = True
								Add_items_to_List = True
								If Trim(msfg1.get_TextMatrix(0, 0)) <> "MAIN" Then
									mywindowname = rssalitems.Fields("mainfieldname").Value
								End If
								
								' In FRMFORMS outside a child window, the record's Status and
								' Forms are kept; in every other case its textname is kept.
								' Missing values become "-".
								If ((UCase(msfg1.FindForm.Name) = "FRMFORMS") And filemodule.inchildwindow = False) Then
									If IsDBNull(rssalitems.Fields("Status").Value) = True OrElse Trim(rssalitems.Fields("Status").Value) = "" Then
										Status = "-"
									Else
										Status = rssalitems.Fields("Status").Value
									End If
									If IsDBNull(rssalitems.Fields("Forms").Value) = True OrElse Trim(rssalitems.Fields("Forms").Value) = "" Then
										forms = "-"
									Else
										forms = rssalitems.Fields("Forms").Value
									End If
								Else
									If IsDBNull(rssalitems.Fields("textname").Value) = False Then
										Text_name = rssalitems.Fields("textname").Value
									Else
										Text_name = "-"
									End If
								End If
								Condch = rssalitems.Fields("condition").Value.ToString
								groupvaluech = rssalitems.Fields("Index").Value.ToString
								wndow = rssalitems.Fields("Input").Value
								usercategory = rssalitems.Fields("category").Value
								shorttext = "-"
							End If
						End If
					End If
				Else
					
					' In this branch icol comes from column 19 rather than from a "*" in Index.
					' The Index is tested by the same prefix-and-tail comparison, and any mismatch
					' jumps to the MoveNext at label_exit1A.
					If IsDBNull(rssalitems.Fields("Index").Value) = True OrElse Mid(Trim(rssalitems.Fields("Index").Value), 1, icol - 1) <> Mid(ucase_msfg1row_col8, 1, icol - 1) OrElse Mid(Trim(rssalitems.Fields("Index").Value), icol + 1) <> Trim(Mid(ucase_msfg1row_col8, InStr(icol, ucase_msfg1row_col8, "."))) Then
						GoTo label_exit1A
					End If
					
					' Category is tested against column 14 of the row the same way. With icol 3,
					' category "9.*.00" and column 14 "9.4.00" share the prefix "9." and, from the
					' first "." at or after position 3, the tail ".00", so they match.
					If IsDBNull(rssalitems.Fields("category").Value) = True OrElse Mid(Trim(rssalitems.Fields("category").Value), 1, icol - 1) <> Mid(Trim(msfg1.get_TextMatrix(row, 14)), 1, icol - 1) OrElse Mid(Trim(rssalitems.Fields("category").Value), InStr(icol, Trim(rssalitems.Fields("category").Value), ".")) <> Trim(Mid(Trim(msfg1.get_TextMatrix(row, 14)), InStr(icol, Trim(msfg1.get_TextMatrix(row, 14)), "."))) Then
						GoTo label_exit1A
					End If
					
					' This branch tests col as a plain substring of Input, so col 3 passes for
					' Input "13" as well as "3".
					If IsDBNull(rssalitems.Fields("Input").Value) = True OrElse InStr(1, rssalitems.Fields("Input").Value, CStr(col)) <= 0 Then
						GoTo label_exit1A
					End If
					
					' Unlike the other branch, this duplicate test is case sensitive and does not
					' return focus to the grid.
					If IsDBNull(rssalitems.Fields("fieldname").Value) = False AndAlso Trim(rssalitems.Fields("fieldname").Value) = mystr Then
						Add_items_to_List = False
						msg_no = "963"
						par1 = ""
						par2 = ""
						par3 = ""
						MsgWelrezo(msg_no, par1, par2, par3)
						Exit While
					End If
					
					If Year2 = 0 Then
						
						If (IsDBNull(rssalitems.Fields("condition").Value) = True OrElse (InStr(1, UCase(Trim(rssalitems.Fields("condition").Value)), "USER ") > 0 And Len(Trim(rssalitems.Fields("condition").Value)) >= 6)) Then
							
						Else
							If (IsDBNull(rssalitems.Fields("From_Year").Value) = False) Then
								Year2 = rssalitems.Fields("From_Year").Value
							End If
						End If
					End If
					
					If Not flag1 Then
						flag1 = True
						Add_items_to_List = True
						If Trim(msfg1.get_TextMatrix(0, 0)) <> "MAIN" Then
							mywindowname = rssalitems.Fields("mainfieldname").Value
						End If
						If ((UCase(msfg1.FindForm.Name) = "FRMFORMS") And filemodule.inchildwindow = False) Then
							If IsDBNull(rssalitems.Fields("Status").Value) = True OrElse Trim(rssalitems.Fields("Status").Value) = "" Then
								Status = "-"
							Else
								Status = rssalitems.Fields("Status").Value
							End If
							If IsDBNull(rssalitems.Fields("Forms").Value) = True OrElse Trim(rssalitems.Fields("Forms").Value) = "" Then
								forms = "-"
							Else
								forms = rssalitems.Fields("Forms").Value
							End If
						Else
							If IsDBNull(rssalitems.Fields("textname").Value) = False Then
								Text_name = rssalitems.Fields("textname").Value
							Else
								Text_name = "-"
							End If
						End If
						Condch = rssalitems.Fields("condition").Value.ToString
						groupvaluech = rssalitems.Fields("Index").Value
						wndow = rssalitems.Fields("Input").Value
						usercategory = rssalitems.Fields("category").Value
						shorttext = "-"
					End If
				End If
label_exit1A: 
				' Exit While skips this step; the GoTo jumps land here so that a rejected record
				' still advances.
				If Not rssalitems.EOF Then rssalitems.MoveNext()
				
			End While
			
			Dim Year3 As Integer
			If Add_items_to_List = True Then
				' Text longer than 255 characters is refused with message 1004 and nothing is
				' written.
				If Len(mystr) > 255 Then
					msg_no = "1004"
					par1 = ""
					par2 = ""
					par3 = ""
					MsgWelrezo(msg_no, par1, par2, par3)
					Add_items_to_List = False
					Exit Function
				End If
				
				' Doubling single quotes keeps each value a single SQL string literal in the
				' statements built below. mystr is doubled inline, and shorttext is always "-".
				mywindowname = Replace(mywindowname, "'", "''")
				groupvaluech = Replace(groupvaluech, "'", "''")
				wndow = Replace(wndow, "'", "''")
				usercategory = Replace(usercategory, "'", "''")
				Condch = Replace(Condch, "'", "''")
				Status = Replace(Status, "'", "''")
				forms = Replace(forms, "'", "''")
				Text_name = Replace(Text_name, "'", "''")
				
				If ((UCase(msfg1.FindForm.Name) = "FRMFORMS") And filemodule.inchildwindow = False) Then
					' The select names the LstItemVC rows for the same table, category, window,
					' index and columns. It is handed, together with Year2, to
					' VersionconversionForF3item before Year3 and Data_version are placed in the
					' row.
					wherestr = "select * from LstItemVC" & " where ucase(trim(UserdataTableName))='LISTITEMSFRM'" & " and trim(Category)='" & usercategory & "'" & " and ucase(trim(windowname))='" & UCase(Trim(mywindowname)) & "'" & " and trim(index)='" & Trim(groupvaluech) & "'" & " and trim(col)='" & Trim(wndow) & "'" & " And (ucase(trim(action)) <> 'DELETE' or isnull(action)=true)"
					Call VersionconversionForF3item(wherestr, Year2, Year3, Data_version)
					' The values are positional, so their order must match the listitemsfrm
					' columns. The condition is stored with a "USER " prefix, and the batch number
					' follows the version fields.
					Act_user_list = "'" & mywindowname & "','" & groupvaluech & "','" & Replace(mystr, "'", "''") & "','" & wndow & "','" & usercategory & "','" & shorttext & "','-','" & "USER " & Condch & "','" & "-" & "','" & Status & "','" & forms & "','" & Year2 & "','" & Year3 & "','" & Data_version & "','" & filemodule.batchno & "','" & "" & "','" & "" & "','" & "" & "','" & "" & "','" & "" & "'"
					
					' The shared UserList.mdb is written first. There is no transaction, so if the
					' local insert fails the shared row stays, the error is logged and False comes back.
					wherestr = "insert into [" & filemodule.Miscdb_Folder_Path & "\UserList.mdb" & ";PWD=" & filemodule.db_password & "].listitemsfrm" & " values(" & Act_user_list & ")"
					
					' The bracketed name points this Jet insert at another .mdb file and gives its
					' password, so filemodule.con writes outside its own database.
					filemodule.con.Execute(wherestr)
					' When BigFirmLic is not 1, the same row is also written to the UserList.mdb
					' under the data folder's OtherData.
					If filemodule.BigFirmLic <> 1 Then
						wherestr = "insert into [" & filemodule.data_folder_path & "\OtherData\UserList.mdb" & ";PWD=" & filemodule.db_password & "].listitemsfrm" & " values(" & Act_user_list & ")"
						
						filemodule.con.Execute(wherestr)
					End If
					' The caller's recordset is queried again after the insert, so its contents
					' and position afterwards come from a fresh query.
					rssalitems.Requery()
				Else
					' A MAIN grid writes to ulistitem with no window name, and its select accepts
					' rows whose windowname is MAIN, null or blank. Other grids write to
					' ulistitemsub, keyed by the window name taken from mainfieldname.
					If Trim(msfg1.get_TextMatrix(0, 0)) = "MAIN" Then
						wherestr = "select * from LstItemVC" & " where ucase(trim(UserdataTableName))='ULISTITEM'" & " and trim(Category)='" & Trim(usercategory) & "'" & " and (ucase(trim(windowname))='MAIN'" & " or isnull(windowname)=true" & " or trim(windowname)='')" & " and trim(index)='" & Trim(groupvaluech) & "'" & " and trim(col)='" & Trim(wndow) & "'" & " and (ucase(trim(action)) <> 'DELETE' or isnull(action)=true)"
						Call VersionconversionForF3item(wherestr, Year2, Year3, Data_version)
						' ulistitem rows start with the index and carry Text_name as their
						' fourteenth value.
						Act_user_list = "'" & groupvaluech & "','" & Replace(mystr, "'", "''") & "','" & wndow & "','" & usercategory & "','" & shorttext & "','-','" & "USER " & Condch & "','" & "-" & "','" & "-" & "','" & "-" & "','" & "-" & "','" & "-" & "','" & "-" & "','" & Text_name & "','" & Year2 & "','" & Year3 & "','" & Data_version & "','" & filemodule.batchno & "','" & "" & "','" & "" & "','" & "" & "','" & "" & "','" & "" & "'"
						
						wherestr = "insert into [" & filemodule.Miscdb_Folder_Path & "\UserList.mdb" & ";PWD=" & filemodule.db_password & "].ulistitem" & " values(" & Act_user_list & ")"
						
						filemodule.con.Execute(wherestr)
						If filemodule.BigFirmLic <> 1 Then
							wherestr = "insert into [" & filemodule.data_folder_path & "\OtherData\UserList.mdb" & ";PWD=" & filemodule.db_password & "].ulistitem" & " values(" & Act_user_list & ")"
							
							filemodule.con.Execute(wherestr)
						End If
						rssalitems.Requery()
					Else
						wherestr = "select * from LstItemVC" & " where ucase(trim(UserdataTableName))='ULISTITEMSUB'" & " and trim(Category)='" & usercategory & "'" & " and ucase(trim(windowname))='" & UCase(Trim(mywindowname)) & "'" & " and trim(index)='" & Trim(groupvaluech) & "'" & " and trim(col)='" & Trim(wndow) & "'" & " and (ucase(trim(action)) <> 'DELETE' or isnull(action)=true)"
						Call VersionconversionForF3item(wherestr, Year2, Year3, Data_version)
						' ulistitemsub rows start with the window name and carry Text_name as
						' their eleventh value.
						Act_user_list = "'" & mywindowname & "','" & groupvaluech & "','" & Replace(mystr, "'", "''") & "','" & wndow & "','" & usercategory & "','" & shorttext & "','-','" & "USER " & Condch & "','" & "-" & "','" & "-" & "','" & Text_name & "','" & "-" & "','" & "-" & "','" & "-" & "','" & "-" & "','" & Year2 & "','" & Year3 & "','" & Data_version & "','" & filemodule.batchno & "','" & "" & "','" & "" & "','" & "" & "','" & "" & "','" & "" & "'"
						
						wherestr = "insert into [" & filemodule.Miscdb_Folder_Path & "\UserList.mdb" & ";PWD=" & filemodule.db_password & "].ulistitemsub" & " values(" & Act_user_list & ")"
						
						filemodule.con.Execute(wherestr)
						If filemodule.BigFirmLic <> 1 Then
							wherestr = "insert into [" & filemodule.data_folder_path & "\OtherData\UserList.mdb" & ";PWD=" & filemodule.db_password & "].ulistitemsub" & " values(" & Act_user_list & ")"
							
							filemodule.con.Execute(wherestr)
						End If
						rssalitems.Requery()
					End If
				End If
				
				' Message 539 reports the addition, then the F3LIST feature count is written and
				' focus returns to the grid.
				msg_no = "539"
				par1 = ""
				par2 = ""
				par3 = ""
				MsgWelrezo(msg_no, par1, par2, par3)
				Call write_featurecount_inuserdata("F3LIST", True, "")
				msfg1.Focus()
				
			End If
		End If
		' Rs_user_list is created at the top and closed on both the normal path and the error
		' path.
		Call close_recordsetcommon(Rs_user_list, 0, 0, True)
		
		Exit Function
		
ErrHandler: 
		' Any runtime error, including a failed insert, returns False and logs the description
		' with the function name. Statements already executed are not undone.
		Add_items_to_List = False
		Call msglog(Err.Description & Space(10) & "Add_items_to_List", False, True)
		Call close_recordsetcommon(Rs_user_list, 0, 0, True)
		
		Exit Function
		
	End Function
End Module
