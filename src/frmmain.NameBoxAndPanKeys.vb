' Checks a PAN typed into the main form's text boxes and handles keystrokes in those boxes.
' panexist looks the value up in a table whose name comes from txtname(2). It reports whether a
' matching row exists, resolves the file paths stored on that row, and compares the PAN's fourth
' character with the characters allowed for the selected status. pankeypress filters keys into a
' spaced PAN layout. The KeyDown handler moves focus between fields and lists, opens pick lists on
' F4 and saves new list entries on F3. KeyUp sets Allow_PAN_Edit on Shift+Ctrl+Alt+P in field 6,
' the combination named in KeyDown's Delete tooltip.
Partial Friend Class frmmain
	Inherits System.Windows.Forms.Form
#Region "Variables declaration"
#End Region
	''' <summary>
	''' Returns True once any row matches valu, but False when FromImport is False and a row's
	''' existing path equals curfile. File_Path gets the last existing path and PathsInMDB the last
	''' non-empty candidate. A non-empty Status replaces lblchangestatus.Text for the
	''' fourth-character check.
	''' </summary>
	Function panexist(ByVal valu As String, Optional ByRef Status As String = "", Optional ByRef FromImport As Boolean = False, Optional ByRef File_Path As String = "", Optional ByRef PathsInMDB As String = "") As Boolean
		On Error GoTo L2
		
		Dim k As Integer
		Dim filepath As String
		Dim rst As ADODB.Recordset
		Dim dircnt As Integer, i As Integer
		Dim farr() As String
		Dim tabl As String
		Dim statuscond As String
		Dim flag As Boolean
		Dim pan4chr As String
		Dim posi As Integer
		Dim fso As Scripting.FileSystemObject
		rst = New ADODB.Recordset
		fso = New Scripting.FileSystemObject
		
		' The table name is MIS plus the fourth and last characters of trimmed txtname(2), so
		' "12345" gives "MIS45".
		tabl = "MIS" & Mid(Trim(txtname(2).Text), 4, 1)
		tabl = tabl & Mid(Trim(txtname(2).Text), Len(Trim(txtname(2).Text)), 1)
		If conmis.State = 1 Then
			' Single quotes in valu are doubled so they cannot end the SQL literal.
			rst.Open("select * from  " & tabl & " where " & PrimaryKey & "='" & Replace(Trim(valu), "'", "''") & "'", conmis, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
			flag = True
			Do While Not rst.EOF
				panexist = True
				If flag Then 
					' k becomes 1 when at least one of filepath1..3 holds a value.
					If IsDBNull(rst.Fields("filepath1").Value) AndAlso IsDBNull(rst.Fields("filepath2").Value) AndAlso IsDBNull(rst.Fields("filepath3").Value) Then
						k = 0
					Else
						k = 1
					End If
					If k Then k = 1
				Else
					
					If Not IsDBNull(rst.Fields("filePath").Value) Then k = 1
				End If
				
				If k = 1 Then
					k = 0
					If flag Then
						filepath = rst.Fields("filepath1").Value.ToString & "|" & rst.Fields("filepath2").Value.ToString & "|" & rst.Fields("filepath3").Value.ToString
						' Null columns become empty text, so "A", null, "B" joins to "A||B" and
						' collapses to "A|B". Any empty entries that remain are skipped inside the
						' loop.
						filepath = Replace(filepath, "||", "|")
					Else
						filepath = rst.Fields("filePath").Value
					End If
					
					filepath = Replace(filepath, "$DataPath$", data_folder_path, Compare:=vbTextCompare)
					farr = Split(filepath, "|")
					' An empty string gives dircnt -1, so the loop runs zero times.
					If filepath = "" Then
						dircnt = -1
					Else
						dircnt = UBound(farr)
					End If
					For i = LBound(farr) To dircnt
						If farr(i) <> "" Then
							' An entry of the form prefix?path uses the text after "?" only when
							' the prefix equals pcname, ignoring case and spaces. Otherwise
							' filepath keeps the prefix.
							If InStr(1, farr(i), "?") > 0 Then
								filepath = Mid(farr(i), 1, InStr(1, farr(i), "?") - 1)
								If Trim(UCase(pcname)) = Trim(UCase(filepath)) Then filepath = Mid(farr(i), InStr(1, farr(i), "?") + 1)
							Else
								filepath = farr(i)
							End If
							PathsInMDB = filepath
							If fso.FileExists(filepath) Then
								' Exit Do drops the remaining entries and rows; rst is still
								' closed after the loop.
								If Not FromImport And UCase(Trim(filepath)) = UCase(Trim(curfile)) Then
									File_Path = ""
									panexist = False
									Exit Do
								End If
								' Later existing paths overwrite earlier ones, so the last
								' existing path wins.
								File_Path = filepath
							End If
						End If
					Next i
				End If
				rst.MoveNext()
			Loop 
			rst.Close()
		End If
		
		' The fourth-character check needs GST_Software <> 1, no import, a non-blank valu and an
		' open conothers.
		If GST_Software <> 1 Then
			If Not FromImport Then
				If Status = "" Then
					statuscond = lblchangestatus.Text
				Else
					statuscond = Status
				End If
				tabl = "status_chr"
				If Trim(valu) <> "" Then
					If conothers.State = 1 Then
						rst.Open("select  pan4thChr  from  " & tabl & " where Display_status='" & Replace(statuscond, "'", "''") & "'", conothers, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
						If Not rst.EOF Then
							' A null or blank pan4thChr leaves pan4chr empty. The only check then
							' is PANcharCheck, and any message from it raises message 1237.
							If Not IsDBNull(rst.Fields("pan4thChr").Value) AndAlso Trim(rst.Fields("pan4thChr").Value) <> "" Then
								k = 0
							Else
								k = 1
							End If
							If k Then
								pan4chr = ""
							Else
								pan4chr = rst.Fields("pan4thChr").Value
							End If
							If pan4chr = "" Then
								If Trim(PANcharCheck(valu, False)) <> "" Then
									
									MsgWelrezo("1237", "", "", "")
									Call AddToArgCol("PAN4THCHAR", "NOTMATCH", msfg1, 5, 4, False)
								End If
							Else
								
								' The comparison ignores case. If the trimmed valu is shorter than
								' four characters, Mid returns "" and InStr returns 1, so no
								' mismatch is reported.
								If InStr(1, pan4chr, Mid(Trim(valu), 4, 1), CompareMethod.Text) = 0 Then
									If Len(pan4chr) > 1 Then
										If InStr(1, pan4chr, ",") > 0 Then
											' A comma list becomes a quoted list ending in "or":
											' "P,C,H" becomes "P', 'C', 'H", then "P', 'C' or 'H"
											' once the last comma is replaced and the double space
											' removed.
											pan4chr = Replace(pan4chr, ",", "', '")
											posi = InStrRev(pan4chr, ",")
											If posi > 0 Then
												pan4chr = Mid(pan4chr, 1, posi - 1) & " or " & Mid(pan4chr, posi + 1)
												pan4chr = Replace(pan4chr, "  ", " ")
											End If
										End If
									End If
									' Message 536 is used when PANcharCheck reports nothing,
									' otherwise 537. Both receive the status, the typed fourth
									' character and the allowed list.
									If Trim(PANcharCheck(valu, False)) = "" Then
										MsgWelrezo("536", "reqdStatus | Mid1 |reqdChr", statuscond & "|" & Mid(Trim(valu), 4, 1) & "|" & pan4chr, "")
									Else
										MsgWelrezo("537", "reqdStatus | Mid |reqdChr", statuscond & "|" & Mid(Trim(valu), 4, 1) & "|" & pan4chr, "")
									End If
									Call AddToArgCol("PAN4THCHAR", "NOTMATCH", msfg1, 5, 4, False)
								End If
							End If
						End If
					End If
				End If
			End If
		End If
		
		' The success path closes through the helper with True; the error path passes False.
		close_recordsetcommon(rst, 0, 0, True)
		Exit Function
		
L2: 
		Call msglog(Err.Description & Space(10) & "panexist", False, True)
		close_recordsetcommon(rst, 0, 0, False)
		rst = Nothing
		Exit Function
	End Function
	Private Sub txtname_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtname.Click
		Dim index As Integer = txtname.GetIndex(eventSender)
		On Error GoTo L0
		
		' Clicking any name box hides the list grid.
		Call LSTGridVisibility(False)
		Exit Sub
L0: 
		Call msglog(Err.Description & Space(10) & "txtname_Click", False, True)
	End Sub
	Private Sub txtname_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtname.KeyDown
		Dim KeyCode As Integer = eventArgs.KeyCode
		' KeyData's modifier bits divide down to Shift 1, Ctrl 2 and Alt 4, so 0 means no modifier
		' and 7 means all three.
		Dim Shift As Integer = eventArgs.KeyData \ &H10000
		Dim index As Integer = txtname.GetIndex(eventSender)
		On Error GoTo L0
		
		Dim tbl, st As String
		
		Dim val1 As String
		Dim rsttyp As Byte
		Dim rst As ADODB.Recordset
		rst = Nothing
		pictooltip.Visible = False
		lbltooltip.Visible = False
		If KeyCode = System.Windows.Forms.Keys.Apps Then
			ShowPopUpMnu_TxtBoxRytClk(Me, Nothing, txtname(index), 0, 0, True, True, False)
			Exit Sub
		End If
		
		
		' Field 10 gets only the tooltip hiding and the Apps-key menu.
		If index = 10 Then Exit Sub
		' Delete in the PAN field is swallowed when Edit_PAN returns False. The tooltip names the
		' override that KeyUp handles.
		If index = 6 And KeyCode = System.Windows.Forms.Keys.Delete Then
			If Edit_PAN() = False Then
				st = "Can't edit PAN. Either e-return has already been uploaded or data is imported from last year's finalised file. Still, if you want to edit the PAN, press 'Shift + Ctrl + Alt + P'."
				showXmltooltip(st, Me.pictooltip, Me.lbltooltip, Me.txtname(6), Nothing, Nothing, Nothing, 0, 0)
				KeyCode = 0
				eventArgs.SuppressKeyPress = True
				Exit Sub
			End If
		End If
		
		If KeyCode = System.Windows.Forms.Keys.Down Then 
			
			If index = 4 Then
				' Down leaves field 4 only when the caret is past its last line break, the text has none or
				' ends with one. InStrRev is 1-based and SelectionStart 0-based, so for "ab" &
				' vbCrLf & "cd" the break is at 3 and the caret must be 4 or more.
				If InStrRev(txtname(index).Text, vbCrLf) < txtname(index).SelectionStart Or InStrRev(txtname(index).Text, vbCrLf) = 0 Or InStrRev(txtname(index).Text, vbCrLf) = Len(txtname(index).Text) - 1 Then
					SendKeysNew("{tab}", False)
				End If
			ElseIf (index = 5 Or index = 8 Or index = 7 Or index = 19) And lstsalaryitems.Visible Then 
				lstsalaryitems.BringToFront()
				lstsalaryitems.Focus()
				lstsalaryitems.SetSelected(0, True)
			ElseIf index = 22 And lstPin(0).Visible Then 
				lstPin(0).Focus()
				lstPin(0).SetSelected(0, True)
			ElseIf index = 21 And lstPin(1).Visible Then 
				lstPin(1).Focus()
				lstPin(1).SetSelected(0, True)
			Else
				SendKeysNew("{tab}", False)
			End If
			
		ElseIf KeyCode = System.Windows.Forms.Keys.Up Then 
			If index = 4 Then
				' Up leaves field 4 only when the caret is before its first line break, or when
				' the text has none.
				If InStr(1, txtname(index).Text, vbCrLf) > txtname(index).SelectionStart Or InStr(1, txtname(index).Text, vbCrLf) = 0 Then
					SendKeysNew("+{tab}", False)
				End If
			ElseIf index <> 0 And index <> 11 Then 
				SendKeysNew("+{tab}", False)
			End If
		End If
		
		
		
		' curtxt records which field owns the pick list. tbl is set only for fields 5, 8 and 7,
		' because fields 19, 21 and 22 use their own loaders.
		If index = 5 Or index = 7 Or index = 8 Or index = 19 Or index = 22 Or index = 21 Then
			Select Case index
				Case Is = 5
					curtxt = index
					tbl = "citylist"
					st = txtname(index).Text
				Case 8
					curtxt = index
					tbl = "pinlist"
					st = txtname(index).Text
				Case 7
					curtxt = 7
					tbl = "wardlist"
					st = txtname(7).Text
				Case 19
					curtxt = 19
					st = txtname(19).Text
				Case 22
					curtxt = 22
				Case 21
					curtxt = 21
			End Select
			' F4 with no modifier opens the list filtered by the current text, but only if
			' UnlockWithMsg allows it.
			If KeyCode = System.Windows.Forms.Keys.F4 And Shift = 0 Then
				If UnlockWithMsg(Me, 1, False, False) Then
					If index = 19 Then
						listloadstate("XML_converter", Trim(txtname(19).Text), True, index, False)
					ElseIf index = 22 Then 
						Loadlist_Pincode(0, index, Trim(txtname(22).Text), False, False, False, True)
					ElseIf index = 21 Then 
						Loadlist_Pincode(1, index, Trim(txtname(21).Text), False, False, False, True)
					Else
						Call listload(tbl, Trim(txtname(index).Text), True, index)
					End If
				End If
			End If
			
			' F3 with no modifier saves the non-blank text as a new list entry. Because of the
			' exclusions, only fields 5, 7 and 8 reach this.
			If KeyCode = System.Windows.Forms.Keys.F3 And (Shift = 0 And Trim(txtname(index).Text) <> "" And index <> 14 And index <> 19 And index <> 21 And index <> 22) Then
				
				
				rst = New ADODB.Recordset
				If index = 8 Then
					' For the pincode, spaces are removed before validation. A non-empty st is an
					' error message and aborts the save.
					st = Replace(txtname(index).Text, " ", "")
					' ay_First_part is compared as text. Validation is skipped when the PINCODE
					' argument in grid cell (8,17) already equals the box text; after passing, the
					' text is written back there.
					If ay_First_part >= "2050" And GST_Software = 0 Then
						val1 = GetOrSetArgValue(msfg1.get_TextMatrix(8, 17), "%S%PINCODE%M%", "%E%", "", False, "")
						If Trim(val1) <> Trim(txtname(index).Text) Or Trim(val1) = "" Then
							st = special_lostfocus_validations(msfg1, st, "G", True, True, "", 0, False)
							If st <> "" Then
								Call MsgBoxvb6(st, MsgBoxStyle.Information, "Welrezo")
								Exit Sub
							End If
							msfg1.set_TextMatrix(8, 17, GetOrSetArgValue(msfg1.get_TextMatrix(8, 17), "%S%PINCODE%M%", "%E%", "", True, txtname(index).Text))
						End If
					Else
						st = special_lostfocus_validations(msfg1, st, "G", True, True, "", 0, False)
						If st <> "" Then
							Call MsgBoxvb6(st, MsgBoxStyle.Information, "Welrezo")
							Exit Sub
						End If
					End If
				End If
				Call write_featurecount_inuserdata("F3LIST", True, "")
				rst.Open("select * from " & tbl, condue, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
				If Not rst.EOF And Not rst.BOF Then
					rst.MoveFirst()
					' Find starts from the first record. EOF afterwards means the entry is new, so
					' it is inserted into condue's table and, unless BigFirmLic is 1, into
					' UserList.mdb.
					rst.Find("list='" & Replace(Trim(txtname(index).Text), "'", "''") & "'", 0, ADODB.SearchDirectionEnum.adSearchForward)
					If rst.EOF Then
						condue.Execute("insert into " & tbl & " values('" & Replace(txtname(index).Text, "'", "''") & "')")
						If BigFirmLic <> 1 Then
							condue.Execute("insert into [" & data_folder_path & "\OtherData\UserList.mdb;PWD=" & db_password & "]." & tbl & " values('" & Replace(txtname(index).Text, "'", "''") & "')")
						End If
						MsgWelrezo("539", "", "", "")
					Else
						MsgWelrezo("963", "", "", "")
					End If
				Else
					' An empty table takes the AddNew path. rsttyp is 1 only while Update runs, so
					' the error handler can pass it to close_recordsetcommon.
					rst.AddNew()
					rst.Fields("List").Value = Trim(txtname(index).Text)
					rsttyp = 1
					rst.Update()
					rsttyp = 0
					If BigFirmLic <> 1 Then
						condue.Execute("insert into [" & data_folder_path & "\OtherData\UserList.mdb;PWD=" & db_password & "]." & tbl & " values('" & Replace(Trim(txtname(index).Text), "'", "''") & "')")
					End If
					MsgWelrezo("539", "", "", "")
				End If
			End If
		End If
		
		If Not rst Is Nothing Then
			If rst.State = 1 Then
				rst.Close()
			End If
		End If
		If KeyCode = 0 Then eventArgs.SuppressKeyPress = True
		Exit Sub
		
L0: 
		Call msglog(Err.Description & Space(10) & "txtname_KeyDown_EH", False, True)
		close_recordsetcommon(rst, rsttyp, 0, False)
	End Sub
	''' <summary>
	''' Lays the text out as five letters, a space, four digits, a space, then letters, as in "ABCDE
	''' 1234 F". Caret 0–4 and 11+ take letters, 6–9 take digits, and 5 and 10 are separators. key
	''' is changed in place, with 0 meaning rejected; the return value is any PANcharCheck message.
	''' </summary>
	Function pankeypress(ByRef txt As System.Windows.Forms.TextBox, ByRef key As Integer) As String
		pankeypress = ""
		On Error GoTo L0
		If txt.SelectionStart < 5 Or txt.SelectionStart > 10 Then
			If Not ((key >= Asc("a") And key <= Asc("z")) Or (key >= Asc("A") And key <= Asc("Z")) Or key = 8) Then
				key = 0
			ElseIf key >= Asc("a") And key <= Asc("z") Then 
				' Lowercase becomes uppercase by subtracting 32: "a" (97) becomes "A" (65).
				key = key - 32
			End If
			If Not (key = 0 Or key = 8) Then
				' When the fourth character is typed, the first four characters are checked
				' together, and a message rejects the key.
				If txt.SelectionStart = 3 Then
					pankeypress = PANcharCheck(Mid(txt.Text, 1, 3) & Chr(key), False)
					If pankeypress <> "" Then
						key = 0
						Exit Function
					End If
				End If
			End If
		ElseIf txt.SelectionStart < 10 And txt.SelectionStart > 5 Then 
			If Not ((key >= Asc("0") And key <= Asc("9")) Or key = 8) Then
				key = 0
			End If
		ElseIf key <> 8 Then 
			' At caret 5 or 10 at the end of the text, a space is appended and the key is
			' processed again at 6 or 11. For example, "ABCDE" plus "1" becomes "ABCDE " and the 1
			' is accepted. In the middle of the text the key is dropped; backspace passes through
			' unchanged.
			If Len(Trim(txt.Text)) = txt.SelectionStart Then
				txt.Text = Trim(txt.Text) & " "
				txt.SelectionStart = Len(txt.Text)
				pankeypress = pankeypress(txt, key)
			Else
				key = 0
			End If
		End If
		
		Exit Function
L0: 
		Call msglog(Err.Description & Space(10) & "pankeypress", False, True)
	End Function
	Private Sub txtname_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtname.KeyUp
		Dim KeyCode As Integer = eventArgs.KeyCode
		Dim Shift As Integer = eventArgs.KeyData \ &H10000
		Dim index As Integer = txtname.GetIndex(eventSender)
		On Error GoTo L0
		
		' Shift+Ctrl+Alt+P in the PAN field sets Allow_PAN_Edit to 1.
		If index = 6 Then
			If Shift = 7 Then
				If KeyCode = System.Windows.Forms.Keys.P Then
					Allow_PAN_Edit = 1
				End If
			End If
		End If
		Exit Sub
L0: 
		Call msglog(Err.Description & Space(10) & "txtname_KeyUp", False, True)
	End Sub
End Class
