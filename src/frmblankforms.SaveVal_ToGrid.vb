' Copies edits made on this form back into row 3, and from year part 2018 also row 7, of frmmain's
' msfg1 grid, then closes the form. Isname = 1 handles the first, middle and last name and, from
' 2018, the file number, group and sub group; any other value handles the door, building, road
' and, before 2024, area fields. Each field goes through CheckLenAndRetMsg with its old value and
' a length limit, and a save runs only when ValDB ends as 1 and either AvoidMsg is nonzero or the
' user answers Yes. A nonempty ErrorMessage stops the filled-field writes, and once a save was
' chosen it shows a warning instead of closing.
Partial Friend Class frmblankforms
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' AvoidMsg = 0 means the user is prompted, and only in that mode can Cancel be set to True for
	''' the caller.
	''' </summary>
	Private Sub SaveVal_ToGrid(ByVal Isname As Byte, ByVal AvoidMsg As Byte, Optional ByRef Cancel As Boolean = False)
		On Error GoTo label
		Dim ErrorMessage As String
		' ValDB and ValSV start at 0, so with no change reported and no save chosen, both save
		' blocks are skipped and the form simply closes.
		Dim ValSV, ValDB As Byte
		Dim bfrmunload As Boolean
		
		ErrorMessage = ""
		bfrmunload = False
		
		If Isname = 1 Then 'name
			' The later tests of ValDB and ErrorMessage rely on what these calls leave in them.
			CheckLenAndRetMsg(Old_Fname, TxtMainName(0).Text, 125, ErrorMessage, ValDB, "First name", False)
			CheckLenAndRetMsg(Old_Mname, TxtMainName(1).Text, 125, ErrorMessage, ValDB, "Middle name", False)
			CheckLenAndRetMsg(Old_Lname, TxtMainName(2).Text, 125, ErrorMessage, ValDB, "Last name", False)
			
			If ay_First_part >= 2018 Then
				CheckLenAndRetMsg(frmmain.msfg1.get_TextMatrix(7, 5), txtfiledetails(0).Text, 25, ErrorMessage, ValDB, "File No.", False)
				CheckLenAndRetMsg(frmmain.msfg1.get_TextMatrix(7, 6), txtfiledetails(1).Text, 25, ErrorMessage, ValDB, "Group", False)
				CheckLenAndRetMsg(frmmain.msfg1.get_TextMatrix(7, 7), txtfiledetails(2).Text, 25, ErrorMessage, ValDB, "Sub Group", False)
			End If
			
			If ValDB = 1 Then
				If AvoidMsg = 0 Then
					If MsgBoxvb6("Do you want to save the changes?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, ProductTitle) = MsgBoxResult.Yes Then
						ValSV = 1
					End If
				Else
					ValSV = 1
				End If
				
				If ValSV = 1 Then
					If ay_First_part >= 2018 Then
						If ErrorMessage = "" Then
							' A False result puts focus back on the Group box with the caret at
							' its end and leaves before any grid write or close.
							If Check_MoveTaxFileOnGroupChange() = False Then
								txtfiledetails(1).Focus()
								txtfiledetails(1).SelectionStart = Len(txtfiledetails(1).Text)
								If AvoidMsg = 0 Then
									Cancel = True
								End If
								Exit Sub
							End If
							frmmain.msfg1.set_TextMatrix(7, 5, Trim(txtfiledetails(0).Text))
							frmmain.msfg1.set_TextMatrix(7, 6, Trim(txtfiledetails(1).Text))
							frmmain.msfg1.set_TextMatrix(7, 7, Trim(txtfiledetails(2).Text))
							setflags_forfile_edit(False)
							If Trim(txtfiledetails(0).Text) <> "" Then
								frmmain.Label1(32).Visible = True
								frmmain.Label1(33).Visible = True
								frmmain.Label1(32).Text = Trim(txtfiledetails(0).Text)
							Else
								frmmain.Label1(32).Visible = False
								frmmain.Label1(32).Text = ""
								frmmain.Label1(33).Visible = False
							End If
						End If
					End If
					
					' When all three names are blank, columns 21 to 24 are cleared even if
					' ErrorMessage is set; otherwise they are written only when no error was
					' reported.
					If TxtMainName(0).Text <> "" Or TxtMainName(1).Text <> "" Or TxtMainName(2).Text <> "" Then
						If ErrorMessage = "" Then
							frmmain.msfg1.set_TextMatrix(3, 24, "1")
							frmmain.msfg1.set_TextMatrix(3, 21, Trim(TxtMainName(0).Text))
							frmmain.msfg1.set_TextMatrix(3, 22, Trim(TxtMainName(1).Text))
							frmmain.msfg1.set_TextMatrix(3, 23, Trim(TxtMainName(2).Text))
						End If
					Else
						frmmain.msfg1.set_TextMatrix(3, 21, "")
						frmmain.msfg1.set_TextMatrix(3, 22, "")
						frmmain.msfg1.set_TextMatrix(3, 23, "")
						frmmain.msfg1.set_TextMatrix(3, 24, "")
					End If
				End If
			End If
			
		Else
			
			CheckLenAndRetMsg(Old_DoorNo, TxtMainName(3).Text, 50, ErrorMessage, ValDB, "Door number", False)
			CheckLenAndRetMsg(Old_Building, TxtMainName(4).Text, 50, ErrorMessage, ValDB, "Building name", False)
			CheckLenAndRetMsg(Old_Road, TxtMainName(5).Text, 50, ErrorMessage, ValDB, "Road name", False)
			' The area field is checked and stored only for year parts before 2024.
			If ay_First_part < "2024" Then
				CheckLenAndRetMsg(Old_Area, TxtMainName(6).Text, 50, ErrorMessage, ValDB, "Area name", False)
			End If
			
			If ValDB = 1 Then
				If AvoidMsg = 0 Then
					If MsgBoxvb6("Do you want to save the changes?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, ProductTitle) = MsgBoxResult.Yes Then
						ValSV = 1
					End If
				Else
					ValSV = 1
				End If
				
				If ValSV = 1 Then
					If TxtMainName(3).Text <> "" Or TxtMainName(4).Text <> "" Or TxtMainName(5).Text <> "" Or TxtMainName(6).Text <> "" Then
						If ErrorMessage = "" Then
							frmmain.msfg1.set_TextMatrix(3, 29, "1")
							frmmain.msfg1.set_TextMatrix(3, 25, Trim(TxtMainName(3).Text))
							frmmain.msfg1.set_TextMatrix(3, 26, Trim(TxtMainName(4).Text))
							frmmain.msfg1.set_TextMatrix(3, 27, Trim(TxtMainName(5).Text))
							If ay_First_part < "2024" Then
								frmmain.msfg1.set_TextMatrix(3, 28, Trim(TxtMainName(6).Text))
							End If
						End If
					Else
						frmmain.msfg1.set_TextMatrix(3, 25, "")
						frmmain.msfg1.set_TextMatrix(3, 26, "")
						frmmain.msfg1.set_TextMatrix(3, 27, "")
						If ay_First_part < "2024" Then
							frmmain.msfg1.set_TextMatrix(3, 28, "")
						End If
						frmmain.msfg1.set_TextMatrix(3, 29, "")
					End If
					
					If ErrorMessage = "" Then
						' For year parts from 2024 up to 2049 the address label joins door,
						' building and road on separate lines; otherwise column 28 (area) is added
						' as a fourth line.
						If ay_First_part >= "2024" AndAlso ay_First_part < "2050" Then
							frmmain.txtname(4).Text = Trim(Trim(frmmain.msfg1.get_TextMatrix(3, 25)) & vbCrLf & Trim(Trim(frmmain.msfg1.get_TextMatrix(3, 26)) & vbCrLf & Trim(frmmain.msfg1.get_TextMatrix(3, 27))))
						Else
							frmmain.txtname(4).Text = Trim(Trim(frmmain.msfg1.get_TextMatrix(3, 25)) & vbCrLf & Trim(Trim(frmmain.msfg1.get_TextMatrix(3, 26)) & vbCrLf & Trim(frmmain.msfg1.get_TextMatrix(3, 27)) & vbCrLf & Trim(frmmain.msfg1.get_TextMatrix(3, 28))))
						End If
						' One pass turns each pair of spaces into one, so "a  b" becomes "a b" but
						' three spaces leave two.
						frmmain.txtname(4).Text = Replace(frmmain.txtname(4).Text, "  ", " ")
					End If
				End If
			End If
		End If
		
		' The warning appears only when a save was chosen, so declining the prompt closes the form
		' even with an error.
		If ErrorMessage <> "" And ValSV = 1 Then
			MsgBoxvb6("Warning: " & ErrorMessage & vbCrLf & "Please check!", MsgBoxStyle.Exclamation, ProductTitle)
			ErrorMessage = ""
			If AvoidMsg = 0 Then
				Cancel = True
			End If
		Else 
			bfrmunload = True
			' The flag is set before Close, and if Close raises an error the handler below turns
			' it back off.
			form_closed_in_code = True
			If Not Me.IsHandleCreated Then Me.Select()
			Me.Close()
			bfrmunload = False
		End If
		
		Exit Sub
label: 
		msglog(Err.Description & Space(10) & "SaveVal_ToGrid", False, True)
		If bfrmunload = True Then
			form_closed_in_code = False
		End If
	End Sub
End Class
