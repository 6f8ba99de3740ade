' Moves the focus of frmmain's grid, or of frmSal1's grid, to rows named by the entries of a
' linked-window grid. For "MAIN" it may first tick some ChkArray boxes and flag entries with "1"
' in column 9. It then walks the entries and finds target rows in frmmain.msfg1, by index text
' when column 1 has no "*" and by category block when it has one. With a blank subindex it scrolls
' to a single row and stops. Otherwise it visits each matched row in turn and raises the grid's
' key-down handler on it. For "SUB" it only locates and scrolls to the entry in column 5 of the
' current row.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Module modFunction2
	
	''' <summary>
	''' WindowType is compared case-insensitively with "MAIN" and "SUB", and any other value does
	''' nothing beyond the first progress step. In the linked grid, column 1 holds the source code
	''' or category, 2 a target column number, 3 a value, 4 the subindex, 6 a repeat count, 7 a
	''' split position and 9 the lock flag.
	''' </summary>
	Public Sub Linkedwindow_LocateRow(ByRef WindowType As String, ByRef MsfgLinkedwindowData As AxwingridCAERPV1.Axwingrid)
		Dim lst_s_row As Integer
		Dim First_occurence_row As Integer
		Dim total_rows As Integer
		Dim inner_Loop As Integer
		Dim Skiplocking As Boolean
		Dim Security_type As Byte
		Dim mm As Integer
		Dim s As Byte
		
		Dim LinkSourcecategory As String
		Dim Sourcecode As String
		Dim var_s As String
		Dim Out_var_s As String
		Dim var_Cal As String
		Dim Out_var_Cal As String
		Dim Skiplocation As String
		Dim Currenttabsource As Integer
		Dim Rowcount As Integer
		Dim k As Integer
		Dim Linksource As Boolean
		Dim length As Integer
		Dim old_rowsel, old_colsel As Integer
		
		On Error GoTo errlabel
		' These are saved so that the error handler can put the shared selection back.
		old_rowsel = rowsel
		old_colsel = colsel
		
		' When ay_First_part is 2021 or more, nothing is done unless LinkedWindowOpen is non-zero.
		If LinkedWindowOpen = 0 And ay_First_part >= 2021 Then Exit Sub
		
		If frmmain.fraprogress.Visible = True Then pBarIncrement(frmmain.ProgressBar2, 10)
		
		If UCase(WindowType) = "MAIN" Then
			If ay_First_part >= 2020 Then
				' For each entry whose source code falls in one of the tested groups, the matching
				' ChkArray box is ticked if it was clear, and the entry is flagged "1" in column 9
				' so the main loop treats it as locked. If a box needs ticking while
				' LinkedWindowlockedFilesProcess is set, the routine returns at once.
				For inner_Loop = 0 To MsfgLinkedwindowData.Rows - 1
					'For row of other sources should be locked
					Sourcecode = MsfgLinkedwindowData.get_TextMatrix(inner_Loop, 1)
					' The tests run in order: othersourceshead first, then "3.00.02", then
					' businesshead, so only the first group that matches applies. Under
					' businesshead, only codes starting "3.01" (box 4) or "3.02" (box 5) act.
					If Mid(Trim(Sourcecode), 1, Len(othersourceshead.Value)) = othersourceshead.Value Then
						If frmmain.ChkArray(8).CheckState = System.Windows.Forms.CheckState.Unchecked Then
							If LinkedWindowlockedFilesProcess = True Then Exit Sub
							frmmain.ChkArray(8).CheckState = System.Windows.Forms.CheckState.Checked
							MsfgLinkedwindowData.set_TextMatrix(inner_Loop, 9, "1")
						End If
					ElseIf Mid(Trim(Sourcecode), 1, Len("3.00.02")) = "3.00.02" Then 
						If frmmain.ChkArray(3).CheckState = System.Windows.Forms.CheckState.Unchecked Then
							If LinkedWindowlockedFilesProcess = True Then Exit Sub
							frmmain.ChkArray(3).CheckState = System.Windows.Forms.CheckState.Checked
							MsfgLinkedwindowData.set_TextMatrix(inner_Loop, 9, "1")
						End If
					ElseIf Mid(Trim(Sourcecode), 1, Len(businesshead.Value)) = businesshead.Value Then 
						If Mid(Trim(Sourcecode), 1, Len("3.01")) = "3.01" Then
							If frmmain.ChkArray(4).CheckState = System.Windows.Forms.CheckState.Unchecked Then
								If LinkedWindowlockedFilesProcess = True Then Exit Sub
								frmmain.ChkArray(4).CheckState = System.Windows.Forms.CheckState.Checked
								MsfgLinkedwindowData.set_TextMatrix(inner_Loop, 9, "1")
							End If
						ElseIf Mid(Trim(Sourcecode), 1, Len("3.02")) = "3.02" Then 
							If frmmain.ChkArray(5).CheckState = System.Windows.Forms.CheckState.Unchecked Then
								If LinkedWindowlockedFilesProcess = True Then Exit Sub
								frmmain.ChkArray(5).CheckState = System.Windows.Forms.CheckState.Checked
								MsfgLinkedwindowData.set_TextMatrix(inner_Loop, 9, "1")
							End If
						End If
						
					ElseIf Trim(Sourcecode) = "3.04.05.01.00.00" Then 
						' For the exact code "3.04.05.01.00.00", column 10 chooses the box:
						' BUSINESS gives box 4 and PROFESSION gives box 5.
						If MsfgLinkedwindowData.get_TextMatrix(inner_Loop, 10) = "BUSINESS" Then
							If frmmain.ChkArray(4).CheckState = System.Windows.Forms.CheckState.Unchecked Then
								If LinkedWindowlockedFilesProcess = True Then Exit Sub
								frmmain.ChkArray(4).CheckState = System.Windows.Forms.CheckState.Checked
								MsfgLinkedwindowData.set_TextMatrix(inner_Loop, 9, "1")
							End If
						ElseIf MsfgLinkedwindowData.get_TextMatrix(inner_Loop, 10) = "PROFESSION" Then 
							If frmmain.ChkArray(5).CheckState = System.Windows.Forms.CheckState.Unchecked Then
								If LinkedWindowlockedFilesProcess = True Then Exit Sub
								frmmain.ChkArray(5).CheckState = System.Windows.Forms.CheckState.Checked
								MsfgLinkedwindowData.set_TextMatrix(inner_Loop, 9, "1")
							End If
						End If
					End If
				Next 
			End If
			
			If frmmain.fraprogress.Visible = True Then pBarIncrement(frmmain.ProgressBar2, 10)
			
			For inner_Loop = 0 To MsfgLinkedwindowData.Rows - 1
				' The For bound is fixed when the loop starts, so this guard ends the loop if the
				' grid has fewer rows by now.
				If MsfgLinkedwindowData.Rows <= inner_Loop Then Exit For
				MsfgLinkedwindowData.Row = inner_Loop
				' A flagged entry needs the sheet unlocked. If UnlockWithMsg returns False, the
				' routine clears the details, presses the "3CD" toolbar button and quits.
				' Skiplocking then makes the searches below settle on one row.
				If Trim(MsfgLinkedwindowData.get_TextMatrix(inner_Loop, 9)) = "1" Then
					If islocked Then
						If UnlockWithMsg(frmmain, 3, False, False) = False Then
							Call clearLinkedwindowDetails()
							frmmain.Toolbar4_ButtonClick(frmmain.Toolbar(4).Items.Item(toolbar_index(frmmain.Toolbar(4), "3CD")), False)
							Exit Sub
						End If
					End If
					Skiplocking = True
				End If
				
				'Code for locating the row in correspondingly linked sheet
				LinkSourcecategory = Trim(MsfgLinkedwindowData.get_TextMatrix(inner_Loop, 1))
				' The search results are reset for each entry. A non-blank column 7 switches to
				' the split comparison and supplies length.
				Linksource = False
				First_occurence_row = 0
				total_rows = 0
				Skiplocation = ""
				If Trim(MsfgLinkedwindowData.get_TextMatrix(inner_Loop, 7)) <> "" Then
					Linksource = True
					length = Val(MsfgLinkedwindowData.get_TextMatrix(inner_Loop, 7))
				End If
				'Code for locating the row from the linked sheet
				If InStr(1, LinkSourcecategory, "*") = 0 Then 'Here searching index will be done for source column (1.1)
					If Linksource = False Then
						' The row returned by searchforindex is taken as the single target.
						First_occurence_row = searchforindex(frmmain.msfg1, LinkSourcecategory, 0, 0, False, 0, "")
						total_rows = 1
						If Skiplocking = True Then
							Security_type = 1
						End If
					Else 
						var_Cal = Mid(LinkSourcecategory, 1, length - 1)
						Out_var_Cal = Mid(LinkSourcecategory, length + 2)
						'Get the current Tab source from arrindexposition of wingrid1 column 1
						Currenttabsource = arrindexposition(Val(VB.Left(LinkSourcecategory, 1)))
						If frmmain.fraprogress.Visible = True Then pBarIncrement(frmmain.ProgressBar2, 10)
						' Column 6 says how many passes to make. Each pass scans msfg1 from
						' Currenttabsource, considers only rows with "\" in column 19, splits
						' column 8 the same way and stops at the first match.
						For Rowcount = 0 To Val(MsfgLinkedwindowData.get_TextMatrix(inner_Loop, 6)) - 1
							'Get the Current Tab source from wingrid1
							For k = Currenttabsource To frmmain.msfg1.Rows - 1
								If InStr(1, frmmain.msfg1.get_TextMatrix(k, 19), "\") > 0 Then
									var_s = Mid(frmmain.msfg1.get_TextMatrix(k, 8), 1, length - 1)
									Out_var_s = Mid(frmmain.msfg1.get_TextMatrix(k, 8), length + 2)
									If var_s = var_Cal And Out_var_Cal = Out_var_s Then
										If Skiplocking = True Then
											First_occurence_row = k
											total_rows = 1
											Security_type = 1
										Else
											'if subindex is blank in Linked Window's detail grid then check the column 1st and then 17 else simply check column 17 for given
											If Trim(MsfgLinkedwindowData.get_TextMatrix(inner_Loop, 4)) <> "" Then
												If InStr(1, frmmain.msfg1.get_TextMatrix(k, 17), "+") > 0 Then
													If total_rows = 0 Then
														First_occurence_row = k
													End If
													total_rows = total_rows + 1
													Skiplocation = Skiplocation & "," & k
												End If
											Else
												First_occurence_row = k
											End If
											'Next row imdiate next row of mathcing will be checked in
											'linked data sheet
											Currenttabsource = k + 1
										End If
										Exit For
									End If
								End If
							Next 
							' A locked entry needs only one match.
							If Skiplocking = True Then
								Exit For
							End If
							' Without a subindex, the row count is column 6 of this entry plus
							' column 6 of every later entry, and only one pass is made. For
							' example, entries with counts 2, 1 and 3 give 6.
							If Trim(MsfgLinkedwindowData.get_TextMatrix(inner_Loop, 4)) = "" Then
								total_rows = Val(MsfgLinkedwindowData.get_TextMatrix(inner_Loop, 6))
								For k = inner_Loop + 1 To MsfgLinkedwindowData.Rows - 1
									total_rows = total_rows + Val(MsfgLinkedwindowData.get_TextMatrix(k, 6))
								Next 
								Exit For
							End If
						Next 
						
						If frmmain.fraprogress.Visible = True Then pBarIncrement(frmmain.ProgressBar2, 10)
					End If
				Else
					'Here searching category will be done for source column (1.1)
					If Linksource = False Then
						' The start row comes from searchforcategory, or from arrindexposition
						' when column 7 is set.
						Currenttabsource = searchforcategory(frmmain.msfg1, LinkSourcecategory, 0, 0, "")
					Else
						Currenttabsource = arrindexposition(Val(VB.Left(LinkSourcecategory, 1)))
					End If
					'Here searching category will be done for source column (1.1)
					For Rowcount = 0 To Val(MsfgLinkedwindowData.get_TextMatrix(inner_Loop, 6)) - 1
						If Linksource = True Then
							' With a split position, the category to match is rebuilt from the
							' current start row on every pass.
							LinkSourcecategory = Get_SearchSourceCategory(length, Trim(MsfgLinkedwindowData.get_TextMatrix(inner_Loop, 1)), Currenttabsource)
						End If
						' With both subindex and value blank, the block starting at the start row
						' is taken as column 6 rows long.
						If Trim(MsfgLinkedwindowData.get_TextMatrix(inner_Loop, 4)) = "" And Trim(MsfgLinkedwindowData.get_TextMatrix(inner_Loop, 3)) = "" Then
							total_rows = Val(MsfgLinkedwindowData.get_TextMatrix(inner_Loop, 6))
							First_occurence_row = Currenttabsource
							Exit For
						End If
						If frmmain.fraprogress.Visible = True Then pBarIncrement(frmmain.ProgressBar2, 10)
						For k = Currenttabsource To frmmain.msfg1.Rows - 1
							' A block ends at the first msfg1 row whose column 14 differs, and
							' that row becomes the start of the next pass.
							If frmmain.msfg1.get_TextMatrix(k, 14) <> LinkSourcecategory Then
								Currenttabsource = k
								Exit For
							End If
							' A locked entry keeps the last row it visits and stops at the row
							' whose column 17 equals the subindex, setting Security_type to 1.
							' Without such a match Security_type is not set here, and that later
							' decides whether checkAndInputData writes the value.
							If Skiplocking = True Then
								First_occurence_row = k
								If UCase(Trim(frmmain.msfg1.get_TextMatrix(k, 17))) = UCase(Trim(MsfgLinkedwindowData.get_TextMatrix(inner_Loop, 4))) Then
									Security_type = 1
									Exit For
								End If
							Else
								If Trim(MsfgLinkedwindowData.get_TextMatrix(inner_Loop, 4)) <> "" Then 'If index is provided
									' The text of column 17 before the "+" must equal the
									' subindex. Each match adds to total_rows and appends its row
									' number to Skiplocation, which builds up as ",12,15".
									If InStr(1, frmmain.msfg1.get_TextMatrix(k, 17), "+") > 0 Then
										If UCase(Trim(MsfgLinkedwindowData.get_TextMatrix(inner_Loop, 4))) = UCase(Trim(Mid(frmmain.msfg1.get_TextMatrix(k, 17), 1, InStr(1, frmmain.msfg1.get_TextMatrix(k, 17), "+") - 1))) Then
											If total_rows = 0 Then
												First_occurence_row = k
											End If
											total_rows = total_rows + 1
											Skiplocation = Skiplocation & "," & k
										End If
									End If
								Else
									' Otherwise, the msfg1 column numbered in column 2 is compared
									' with column 3. CInt raises an error, which lands in
									' errlabel, if column 2 is not numeric.
									If Trim(MsfgLinkedwindowData.get_TextMatrix(inner_Loop, 3)) <> "" Then
										If UCase(Trim(frmmain.msfg1.get_TextMatrix(k, CInt(MsfgLinkedwindowData.get_TextMatrix(inner_Loop, 2))))) = UCase(Trim(MsfgLinkedwindowData.get_TextMatrix(inner_Loop, 3))) Then
											If total_rows = 0 Then
												First_occurence_row = k
											End If
											total_rows = total_rows + 1
										End If
									End If
								End If
							End If
						Next 
						If frmmain.fraprogress.Visible = True Then pBarIncrement(frmmain.ProgressBar2, 10)
						If Skiplocking = True Then
							total_rows = 1
							Exit For
						End If
					Next 
				End If
				' Without a subindex, only this entry is handled. A First_occurence_row of 0
				' counts as not found, and a hidden row is expanded only if its column 18 is
				' positive. More than one match shows message "1091", and the routine returns
				' after scrolling.
				If Trim(MsfgLinkedwindowData.get_TextMatrix(inner_Loop, 4)) = "" Then
					If First_occurence_row = 0 Then
						msglog("Row not found to locate" & Space(10) & "Linkedwindow_LocateRow", False, True)
						Call clearLinkedwindowDetails()
						Exit Sub
					End If
					If frmmain.msfg1.get_RowHeight(First_occurence_row) <= 0 Then
						If Val(Trim(frmmain.msfg1.get_TextMatrix(First_occurence_row, 18))) > 0 Then
							ExpandAll(frmmain.msfg1, First_occurence_row)
						Else
							msglog("LInked Window given but row is hidden" & Space(10) & "Linkedwindow_LocateRow", False, True)
							Call clearLinkedwindowDetails()
							Exit Sub
						End If
					End If
					If total_rows > 1 Then MsgWelrezo("1091", "", "", "")
					frmmain.msfg1.Row = First_occurence_row
                    ' Focus goes to the column numbered in column 2, or to column 1 when that is
                    ' blank.
                    If MsfgLinkedwindowData.get_TextMatrix(inner_Loop, 2) <> "" Then
                        ScollTofocusedRow(frmmain.msfg1, First_occurence_row, Val(MsfgLinkedwindowData.get_TextMatrix(inner_Loop, 2)), True, False)
                    Else
                        ScollTofocusedRow(frmmain.msfg1, First_occurence_row, 1, True, False)
                    End If
					Call clearLinkedwindowDetails()
					If ay_First_part >= 2021 Then AvoidBackTo3CD = True
					Exit Sub
				Else
                    'Code for locating row for subindex bassed on sourcecategory.0,1,index
                    Dim h() As String = Split(Skiplocation, ",")
                    'splitting all rows and comparing with the skiplocation
                    If Skiplocation = "" Then
                        lst_s_row = -1
                    Else
                        lst_s_row = UBound(h)
                    End If
                    If frmmain.fraprogress.Visible = True Then pBarIncrement(frmmain.ProgressBar2, 10)
                    ' With a subindex, each matched row is visited in turn. After the first, the
                    ' next row is found by scanning forward from the previous one for the same
                    ' subindex before "+" in column 17. A hidden row here is only logged, and
                    ' processing goes on.
                    For k = 0 To total_rows - 1
                        If k <> 0 Then 'For the 1st row of the row to be searched for sub category
                            For mm = First_occurence_row + 1 To frmmain.msfg1.Rows - 1
                                If InStr(1, frmmain.msfg1.get_TextMatrix(mm, 17), "+") > 0 Then
                                    If UCase(Trim(Mid(frmmain.msfg1.get_TextMatrix(mm, 17), 1, InStr(1, frmmain.msfg1.get_TextMatrix(mm, 17), "+") - 1))) = UCase(Trim(MsfgLinkedwindowData.get_TextMatrix(inner_Loop, 4))) Then
                                        First_occurence_row = mm
                                        Exit For
                                    End If
                                End If
                            Next
                        End If
                        If frmmain.msfg1.get_RowHeight(First_occurence_row) <= 0 Then
                            If Val(Trim(frmmain.msfg1.get_TextMatrix(First_occurence_row, 18))) > 0 Then
                                ExpandAll(frmmain.msfg1, First_occurence_row)
                            Else
                                msglog("LInked Window given but row is hidden" & Space(10) & "Linkedwindow_LocateRow", False, True)
                            End If
                        End If
                        ' For a locked entry with no exact subindex row found, column 3's value is
                        ' written into the current row through checkAndInputData.
                        If Skiplocking = True And Security_type = 0 Then
                            checkAndInputData(frmmain.msfg1, MsfgLinkedwindowData.get_TextMatrix(inner_Loop, 3), First_occurence_row, Val(MsfgLinkedwindowData.get_TextMatrix(inner_Loop, 2)), frmmain.txtinput, True, "MAIN", "$%3CDTOITLINK$%", 0, 0, True, -1, False, "")
                        End If
                        ScollTofocusedRow(frmmain.msfg1, First_occurence_row, 1, False, True)
                        ' Across several rows, Frm3cdnavigation is saved into s on the first row
                        ' and zeroed with AvoidNav_NextLink set, then restored with
                        ' AvoidNav_NextLink cleared on the last row. For total_rows 3, k 0 and 1
                        ' suppress navigation and k 2 restores it.
                        If ay_First_part >= 2021 Then
                            If total_rows > 1 Then
                                If k = total_rows - 1 Then
                                    modFunction3.Frm3cdnavigation = s : modFunction3.AvoidNav_NextLink = False
                                Else
                                    If k = 0 Then s = Frm3cdnavigation
                                    Frm3cdnavigation = 0 : modFunction3.AvoidNav_NextLink = True
                                End If
                            End If
                        End If
                        Call HidelinkedSTFrame(frmmain.fraprogress, frmmain.ProgressBar2, frmmain.Label4, frmmain._Label2_2)
                        ' ">fk" is appended to proc_stack, and then msfg1's key-down handler is
                        ' raised with key code 122 as if the key had been pressed on this row.
                        proc_stack = proc_stack + ">fk"
                        frmmain.MSFG1_KeyDownEvent_proc(Nothing, New AxwingridCAERPV1.__wingrid_KeyDownEvent(122, 0))
                    Next
                End If
            Next inner_Loop
            ' After all entries, the details are cleared. Before 2021 the "3CD" toolbar button is
            ' pressed; from 2021 AvoidBackTo3CD is reset instead.
            Call clearLinkedwindowDetails()
            If ay_First_part >= 2021 Then
                AvoidBackTo3CD = False
            Else
                frmmain.Toolbar4_ButtonClick(frmmain.Toolbar(4).Items.Item(toolbar_index(frmmain.Toolbar(4), "3CD")), False)
            End If
		ElseIf UCase(WindowType) = "SUB" Then 
			' This uses only the linked grid's current row, column 5, which is searched in
			' frmSal1.msfg1 by index or, with "*", by category. A hidden target is logged but
			' still scrolled to.
			If Trim(MsfgLinkedwindowData.get_TextMatrix(MsfgLinkedwindowData.Row, 5)) <> "" Then
				LinkSourcecategory = Trim(MsfgLinkedwindowData.get_TextMatrix(MsfgLinkedwindowData.Row, 5))
                If InStr(1, LinkSourcecategory, "*") = 0 Then
                    First_occurence_row = searchforindex(frmSal1.msfg1, LinkSourcecategory, 0, 0, False, 0, "")
                Else
                    First_occurence_row = searchforcategory(frmSal1.msfg1, LinkSourcecategory, 0, 0, "")
                End If
				If frmSal1.msfg1.get_RowHeight(First_occurence_row) <= 0 Then
					Call msglog("In subtale row to be foused is hidden" & Space(10) & "Linkedwindow_LocateRow", False, True)
				End If
				ScollTofocusedRow(frmSal1.msfg1, First_occurence_row, 1, True, False)
			End If
		End If
		
		Exit Sub
		
errlabel: 
		' Any runtime error lands here. It is logged with the routine name, the details are
		' cleared, and the saved rowsel and colsel are written back only on this path.
		Call msglog(Err.Description & Space(10) & "Linkedwindow_LocateRow", False, True)
		Call clearLinkedwindowDetails()
		rowsel = old_rowsel
		colsel = old_colsel
	End Sub
End Module
