' Adds or removes a block of grid rows for one head, chosen by the checkbox Tag, depending on
' whether the box is now checked or unchecked. Removal finds the head's rows by the code prefix in
' column 8 and asks for confirmation if any listed data column holds a value. It then calls
' releasesub and removehead, and decrements the filemodule counters. When a group counter reaches
' zero it also removes the group's whole block, and it recalculates through processformula.
' Insertion opens an ADODB query on the mainwindow table for the head's index patterns, increments
' the counters, and hands the recordset to showhead at the sorted position. Both paths share the
' filemodule counters, rowsel and Processformula_calledproc with the rest of the module.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports ADODB
Partial Module modFunction
	
	''' <summary>
	''' msfg1 is the grid being edited, and chkhead's Tag selects the head while its CheckState
	''' selects removal or insertion. cmbHead is an optional late-bound object whose text and
	''' Enabled are set. Returns False only when a required block of rows is not found.
	''' </summary>
	Public Function selecthead(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal chkhead As System.Windows.Forms.CheckBox, Optional ByVal cmbHead As Object = Nothing) As Boolean
		Dim k As Integer
		Dim blnDataFound As Boolean
		Dim colno As Integer
		Dim oldcaption1 As String
		Dim intCnt1 As Integer
		Dim InstFound As Integer
		Dim alreadysel As String
		Dim parentstring As String
		Dim childvalue As String
		Dim childdesc As String
		Dim strValue As String
		Dim strValue1 As String
		Dim strValue2 As String
		' Any runtime error jumps to errorhandler, and the function then returns whatever
		' selecthead held at that moment.
		On Error GoTo errorhandler
		alreadysel = ""
		parentstring = ""
		childvalue = ""
		childdesc = ""
		strValue = ""
		strValue1 = ""
		strValue2 = ""
		oldcaption1 = ""
		InstFound = -1
		Dim oldredraw As Boolean
		Dim j As Integer
		Dim rst As New ADODB.Recordset
		Dim localhead_insert As Byte
		Dim m As Integer
		' The result stays True on every path except the not-found branches, which set it to False
		' before exiting.
		selecthead = True
		' A client-side cursor is set before any Open, so the recordset passed to showhead is held
		' locally.
		rst.CursorLocation = ADODB.CursorLocationEnum.adUseClient
		Dim strColumns As String
		Dim strTableName As String

		' CheckState already holds the new state, so Unchecked means the user is removing the
		' head.
		If chkhead.CheckState = System.Windows.Forms.CheckState.Unchecked Then
			' Unless importall is 5, the last selected head cannot be removed. The message is
			' shown, headalreadyselected is set, and the box is checked again before exiting with
			' the grid untouched.
			If filemodule.importall <> 5 Then
				If filemodule.headsselected = 1 Then
					Call MsgWelrezo("674", "", "", "")
					filemodule.headalreadyselected = True
					chkhead.CheckState = System.Windows.Forms.CheckState.Checked
					Exit Function
				End If
			End If
			' The search starts at row 20. It compares the first k characters of trimmed column 8
			' with the head's code. Example: for CHKSELFOCCUPIED the code is "2.01" and k is 4, so
			' "2.01.03.00.00.00" matches and "2.02.00.00.00.00" does not. The Select runs on every
			' row, but each case sets the same code each time.
			For m = 20 To msfg1.Rows - 1
				Select Case VB.UCase(chkhead.Tag)
					Case "CHKSALARY"
						oldcaption1 = "1"
						k = Len(oldcaption1)
						If Trim(Mid(Trim(msfg1.TextMatrix(m, 8)), 1, k)) = oldcaption1 Then
							InstFound = m
							Exit For
						End If
					Case "CHKSELFOCCUPIED"
						oldcaption1 = "2.01"
						k = Len(oldcaption1)
						If Trim(Mid(Trim(msfg1.TextMatrix(m, 8)), 1, k)) = oldcaption1 Then
							InstFound = m
							Exit For
						End If
					Case "CHKLETOUT"
						oldcaption1 = "2.02"
						k = Len(oldcaption1)
						If Trim(Mid(Trim(msfg1.TextMatrix(m, 8)), 1, k)) = oldcaption1 Then
							InstFound = m
							Exit For
						End If
					Case "CHKSPECIALBUSINESS"
						' This head's code is seven characters long, so k is 7 and only rows
						' starting "3.00.02" match.
						oldcaption1 = "3.00.02"
						k = Len(oldcaption1)
						If Trim(Mid(Trim(msfg1.TextMatrix(m, 8)), 1, k)) = oldcaption1 Then
							InstFound = m
							Exit For
						End If
					Case "CHKBUSINESS"
						oldcaption1 = "3.01"
						k = Len(oldcaption1)
						If Trim(Mid(Trim(msfg1.TextMatrix(m, 8)), 1, k)) = oldcaption1 Then
							InstFound = m
							Exit For
						End If
					Case "CHKPROFESSION"
						oldcaption1 = "3.02"
						k = Len(oldcaption1)
						If Trim(Mid(Trim(msfg1.TextMatrix(m, 8)), 1, k)) = oldcaption1 Then
							InstFound = m
							Exit For
						End If
					Case "CHKLONGTERM"
						oldcaption1 = "5.01"
						k = Len(oldcaption1)
						If Trim(Mid(Trim(msfg1.TextMatrix(m, 8)), 1, k)) = oldcaption1 Then
							InstFound = m
							Exit For
						End If
					Case "CHKSHORTTERM"
						oldcaption1 = "5.06"
						k = Len(oldcaption1)
						If Trim(Mid(Trim(msfg1.TextMatrix(m, 8)), 1, k)) = oldcaption1 Then
							InstFound = m
							Exit For
						End If
					Case "CHKOTHERSOURCE"
						oldcaption1 = "6"
						k = Len(oldcaption1)
						If Trim(Mid(Trim(msfg1.TextMatrix(m, 8)), 1, k)) = oldcaption1 Then
							InstFound = m
							Exit For
						End If
				End Select
			Next m
			
			' No row carries the head's code, so SelectheadCategory_Notfound gets the code and the
			' checkbox, and nothing is removed.
			If InstFound = -1 Then
				selecthead = False
				Call SelectheadCategory_Notfound(oldcaption1, chkhead)
				Exit Function
			End If
			
			' Walks forward from the first match to the first row whose prefix differs. Example:
			' matches in rows 40 to 44 with row 45 different leave m at 45, so intCnt1 is 44. If
			' the block runs to the last row, the loop ends with m equal to Rows, giving intCnt1 =
			' Rows - 1.
			For m = InstFound + 1 To msfg1.Rows - 1
				If Trim(Mid(Trim(msfg1.TextMatrix(m, 8)), 1, k)) <> oldcaption1 Then Exit For
			Next m
			
			intCnt1 = m - 1
			' Column 12 of each block row lists column numbers separated by commas. A trailing
			' comma is appended so the last number is also cut off by InStr. Example: "13,15"
			' becomes "13,15," and columns 13 then 15 are tested. Blank and "-" entries are
			' skipped. A number that Val reads as 0 is ignored.
			For m = InstFound To intCnt1
				strColumns = Trim(msfg1.TextMatrix(m, 12))
				If strColumns <> "" And strColumns <> "-" Then
					strColumns = strColumns & ","
					Do While InStr(1, strColumns, ",") > 0
						colno = CInt(Val(Trim(Mid(strColumns, 1, InStr(1, strColumns, ",") - 1))))
						If colno > 0 Then
							If Trim(msfg1.TextMatrix(m, colno)) <> "" Then
								blnDataFound = True
								' Exit For leaves the enclosing For m loop as well as the Do loop,
								' so the scan stops at the first non-blank data cell.
								Exit For
							End If
						End If
						strColumns = Mid(strColumns, InStr(1, strColumns, ",") + 1)
					Loop
				End If
			Next m
            ' The confirmation appears only when data was found, singlesourcedeleteflag is off,
            ' and importall is not 5. Answering No re-checks the box and leaves the grid and
            ' counters unchanged.
            If blnDataFound And Not filemodule.singlesourcedeleteflag Then
                If filemodule.importall <> 5 Then
                    If MsgWelrezo("675", "", "", "") = MsgBoxResult.No Then
                        filemodule.headalreadyselected = True
                        chkhead.CheckState = System.Windows.Forms.CheckState.Checked
                        Exit Function
                    End If
                End If
            End If
            ' The flag is cleared on every removal that reaches this point, so it suppresses the
            ' confirmation for at most one removal.
            filemodule.singlesourcedeleteflag = False
            ' releasesub gets the same InstFound..intCnt1 range before removehead runs, while
            ' those row indices still point at the head's block.
            releasesub(msfg1, InstFound, intCnt1)
            removehead(msfg1, InstFound, intCnt1)
            ' cmbHead is typed Object, so text and Enabled are resolved at run time under Option
            ' Strict Off.
            If Not IsNothing(cmbHead) Then
                cmbHead.text = "1"
                cmbHead.Enabled = False
            End If
            ' Each tag decrements its group counter and headsselected. CHKSELFOCCUPIED and
            ' CHKLETOUT share cntHouse; the three business tags share cntBusiness; CHKLONGTERM and
            ' CHKSHORTTERM share cntCapitalgain. When a shared counter hits zero, every row whose
            ' column 8 starts with the group digit is removed as well. Example: cntHouse 2 to 1
            ' keeps the "2" rows; 1 to 0 removes them all.
            Select Case VB.UCase(chkhead.Tag)
                Case "CHKSALARY"
                    filemodule.cntSalary = filemodule.cntSalary - 1
                    filemodule.headsselected = filemodule.headsselected - 1
                Case "CHKSELFOCCUPIED"
                    filemodule.cntHouse = filemodule.cntHouse - 1
                    filemodule.headsselected = filemodule.headsselected - 1
                    If filemodule.cntHouse = 0 Then
                        ' intCnt1 is preset to the last row, so if the group runs to the grid's
                        ' end and the forward loop never exits, the whole tail is removed.
                        intCnt1 = msfg1.Rows - 1
                        InstFound = -1
                        oldcaption1 = "2"
                        For m = 20 To msfg1.Rows - 1
                            If VB.Left(Trim(msfg1.TextMatrix(m, 8)), 1) = oldcaption1 Then
                                InstFound = m
                                Exit For
                            End If
                        Next m
                        If InstFound = -1 Then
                            selecthead = False
                            Call SelectheadCategory_Notfound(oldcaption1, chkhead)
                            Exit Function
                        End If
                        ' The loop starts on InstFound, which already matches, so the first
                        ' mismatch found is the row after the group.
                        For m = InstFound To msfg1.Rows - 1
                            If VB.Left(Trim(msfg1.TextMatrix(m, 8)), 1) <> oldcaption1 Then
                                intCnt1 = m - 1
                                Exit For
                            End If
                        Next m
                        removehead(msfg1, InstFound, intCnt1)
                    End If
                Case "CHKLETOUT"
                    filemodule.cntHouse = filemodule.cntHouse - 1
                    filemodule.headsselected = filemodule.headsselected - 1
                    If filemodule.cntHouse = 0 Then
                        intCnt1 = msfg1.Rows - 1
                        InstFound = -1
                        oldcaption1 = "2"
                        For m = 20 To msfg1.Rows - 1
                            If VB.Left(Trim(msfg1.TextMatrix(m, 8)), 1) = oldcaption1 Then
                                InstFound = m
                                Exit For
                            End If
                        Next m
                        If InstFound = -1 Then
                            selecthead = False
                            Call SelectheadCategory_Notfound(oldcaption1, chkhead)
                            Exit Function
                        End If
                        For m = InstFound To msfg1.Rows - 1
                            If VB.Left(Trim(msfg1.TextMatrix(m, 8)), 1) <> oldcaption1 Then
                                intCnt1 = m - 1
                                Exit For
                            End If
                        Next m
                        removehead(msfg1, InstFound, intCnt1)
                    End If
                Case "CHKSPECIALBUSINESS"
                    filemodule.cntBusiness = filemodule.cntBusiness - 1
                    filemodule.headsselected = filemodule.headsselected - 1
                    If filemodule.cntBusiness = 0 Then
                        intCnt1 = msfg1.Rows - 1
                        InstFound = -1
                        oldcaption1 = "3"
                        For m = 20 To msfg1.Rows - 1
                            If VB.Left(Trim(msfg1.TextMatrix(m, 8)), 1) = oldcaption1 Then
                                InstFound = m
                                Exit For
                            End If
                        Next m
                        If InstFound = -1 Then
                            selecthead = False
                            Call SelectheadCategory_Notfound(oldcaption1, chkhead)
                            Exit Function
                        End If
                        For m = InstFound To msfg1.Rows - 1
                            If VB.Left(Trim(msfg1.TextMatrix(m, 8)), 1) <> oldcaption1 Then
                                intCnt1 = m - 1
                                Exit For
                            End If
                        Next m
                        removehead(msfg1, InstFound, intCnt1)
                        ' searchforindex returns 0 when the index is absent, and then the
                        ' recalculation is skipped. Otherwise rowsel is pointed at that row and
                        ' processformula runs on it, with Processformula_calledproc holding a
                        ' label only for the length of the call.
                        m = searchforindex(msfg1, "5.06.02.03.00.00", 0, 0, False, 0, "")
                        If m <> 0 Then
                            rowsel = m
                            Processformula_calledproc = "selecthead1"
                            processformula(msfg1, m, False, False, False, False, False, False, "", 0)
                            Processformula_calledproc = ""
                        End If
                    End If
                Case "CHKBUSINESS"
                    filemodule.cntBusiness = filemodule.cntBusiness - 1
                    filemodule.headsselected = filemodule.headsselected - 1
                    ' For CHKBUSINESS the recalculation runs after every decrement, and again
                    ' below once the group block has been removed.
                    m = searchforindex(msfg1, "5.06.02.03.00.00", 0, 0, False, 0, "")
                    If m <> 0 Then
                        rowsel = m
                        Processformula_calledproc = "selecthead2"
                        processformula(msfg1, m, False, False, False, False, False, False, "", 0)
                        Processformula_calledproc = ""
                    End If
                    If filemodule.cntBusiness = 0 Then
                        intCnt1 = msfg1.Rows - 1
                        InstFound = -1
                        oldcaption1 = "3"
                        For m = 20 To msfg1.Rows - 1
                            If VB.Left(Trim(msfg1.TextMatrix(m, 8)), 1) = oldcaption1 Then
                                InstFound = m
                                Exit For
                            End If
                        Next m
                        If InstFound = -1 Then
                            selecthead = False
                            Call SelectheadCategory_Notfound(oldcaption1, chkhead)
                            Exit Function
                        End If
                        For m = InstFound To msfg1.Rows - 1
                            If VB.Left(Trim(msfg1.TextMatrix(m, 8)), 1) <> oldcaption1 Then
                                intCnt1 = m - 1
                                Exit For
                            End If
                        Next m
                        removehead(msfg1, InstFound, intCnt1)
                        m = searchforindex(msfg1, "5.06.02.03.00.00", 0, 0, False, 0, "")
                        If m <> 0 Then
                            rowsel = m
                            Processformula_calledproc = "selecthead3"
                            processformula(msfg1, m, False, False, False, False, False, False, "", 0)
                            Processformula_calledproc = ""
                        End If
                    End If
                Case "CHKPROFESSION"
                    ' CHKPROFESSION follows the same order as CHKBUSINESS, but with its own labels
                    ' for Processformula_calledproc.
                    filemodule.cntBusiness = filemodule.cntBusiness - 1
                    filemodule.headsselected = filemodule.headsselected - 1
                    m = searchforindex(msfg1, "5.06.02.03.00.00", 0, 0, False, 0, "")
                    If m <> 0 Then
                        rowsel = m
                        Processformula_calledproc = "selecthead4"
                        processformula(msfg1, m, False, False, False, False, False, False, "", 0)
                        Processformula_calledproc = ""
                    End If
                    If filemodule.cntBusiness = 0 Then
                        intCnt1 = msfg1.Rows - 1
                        InstFound = -1
                        oldcaption1 = "3"
                        For m = 20 To msfg1.Rows - 1
                            If VB.Left(Trim(msfg1.TextMatrix(m, 8)), 1) = oldcaption1 Then
                                InstFound = m
                                Exit For
                            End If
                        Next m
                        If InstFound = -1 Then
                            selecthead = False
                            Call SelectheadCategory_Notfound(oldcaption1, chkhead)
                            Exit Function
                        End If
                        For m = InstFound To msfg1.Rows - 1
                            If VB.Left(Trim(msfg1.TextMatrix(m, 8)), 1) <> oldcaption1 Then
                                intCnt1 = m - 1
                                Exit For
                            End If
                        Next m
                        removehead(msfg1, InstFound, intCnt1)
                        m = searchforindex(msfg1, "5.06.02.03.00.00", 0, 0, False, 0, "")
                        If m <> 0 Then
                            rowsel = m
                            Processformula_calledproc = "selecthead5"
                            processformula(msfg1, m, False, False, False, False, False, False, "", 0)
                            Processformula_calledproc = ""
                        End If
                    End If
                Case "CHKLONGTERM"
                    ' Capital-gain heads remove the group whose first digit is "5" when
                    ' cntCapitalgain reaches zero. No formula row is recalculated here.
                    filemodule.cntCapitalgain = filemodule.cntCapitalgain - 1
                    filemodule.headsselected = filemodule.headsselected - 1
                    If filemodule.cntCapitalgain = 0 Then
                        intCnt1 = msfg1.Rows - 1
                        oldcaption1 = "5"
                        InstFound = -1
                        For m = 20 To msfg1.Rows - 1
                            If VB.Left(Trim(msfg1.TextMatrix(m, 8)), 1) = oldcaption1 Then
                                InstFound = m
                                Exit For
                            End If
                        Next m
                        If InstFound = -1 Then
                            selecthead = False
                            Call SelectheadCategory_Notfound(oldcaption1, chkhead)
                            Exit Function
                        End If
                        For m = InstFound To msfg1.Rows - 1
                            If VB.Left(Trim(msfg1.TextMatrix(m, 8)), 1) <> oldcaption1 Then
                                intCnt1 = m - 1
                                Exit For
                            End If
                        Next m
                        removehead(msfg1, InstFound, intCnt1)
                    End If
                Case "CHKSHORTTERM"
                    filemodule.cntCapitalgain = filemodule.cntCapitalgain - 1
                    filemodule.headsselected = filemodule.headsselected - 1
                    If filemodule.cntCapitalgain = 0 Then
                        intCnt1 = msfg1.Rows - 1
                        InstFound = -1
                        oldcaption1 = "5"
                        For m = 20 To msfg1.Rows - 1
                            If VB.Left(Trim(msfg1.TextMatrix(m, 8)), 1) = oldcaption1 Then
                                InstFound = m
                                Exit For
                            End If
                        Next m
                        If InstFound = -1 Then
                            selecthead = False
                            Call SelectheadCategory_Notfound(oldcaption1, chkhead)
                            Exit Function
                        End If
                        For m = InstFound To msfg1.Rows - 1
                            If VB.Left(Trim(msfg1.TextMatrix(m, 8)), 1) <> oldcaption1 Then
                                intCnt1 = m - 1
                                Exit For
                            End If
                        Next m
                        removehead(msfg1, InstFound, intCnt1)
                    End If
                Case "CHKOTHERSOURCE"
                    ' CHKOTHERSOURCE only updates the counters; its rows are not part of a shared
                    ' group block.
                    filemodule.cntOtherincome = filemodule.cntOtherincome - 1
                    filemodule.headsselected = filemodule.headsselected - 1
            End Select
            ' After removehead, the row at InstFound is whatever now follows the removed block, or
            ' the last row if nothing follows it.
            ' Its first digit is taken as the group. The loop below walks back to the first row of
            ' that group, and the next loop walks forward to the row that gets recalculated.
            If InstFound > msfg1.Rows - 1 Then InstFound = msfg1.Rows - 1
            ' alreadysel is reused here to hold the group digit as text. Val of the first
            ' character gives, for example, "3" for "3.05.00.00.00.00". The comparisons below set
            ' a Double against this String under Option Strict Off.
            alreadysel = CStr(Val(Mid(Trim(msfg1.TextMatrix(InstFound, 8)), 1, 1)))
            For m = InstFound To 0 Step -1
                If Val(Trim(Mid(Trim(msfg1.TextMatrix(m, 8)), 1, 1))) <> alreadysel Then
                    Exit For
                End If
            Next m
            ' Example: rows 30 to 38 start with 3 and row 29 with 2, so the backward loop stops at
            ' 29 and m becomes 30. If no mismatch occurs down to row 0, m ends at -1 and becomes
            ' 0.
            m = m + 1
            For k = m To msfg1.Rows - 1
                If Val(Trim(Mid(Trim(msfg1.TextMatrix(k, 8)), 1, 1))) <> alreadysel Then
                    Exit For
                Else
                    ' Within the group, the walk also stops at the first row whose column 11
                    ' contains any of the characters 2, 3, 4 or 5. That row becomes rowsel and is
                    ' recalculated.
                    If InStr(1, msfg1.TextMatrix(k, 11), "2", CompareMethod.Binary) > 0 Then Exit For
                    If InStr(1, msfg1.TextMatrix(k, 11), "3", CompareMethod.Binary) > 0 Then Exit For
                    If InStr(1, msfg1.TextMatrix(k, 11), "4", CompareMethod.Binary) > 0 Then Exit For
                    If InStr(1, msfg1.TextMatrix(k, 11), "5", CompareMethod.Binary) > 0 Then Exit For
                End If
            Next k

            ' If neither stop condition is met, k equals Rows when the loop ends, and that value
            ' goes to rowsel and processformula.
            rowsel = k
            Processformula_calledproc = "selecthead6"
            processformula(msfg1, k, False, False, False, False, False, False, "", 0)
            Processformula_calledproc = ""
        Else
            ' These are LIKE patterns for the insertion query. alreadysel is the group pattern
            ' later given to ChkandCallProcessIndexes. parentstring, childdesc, strValue,
            ' strValue1 and strValue2 are rows fetched only with the first head of a group, and
            ' childvalue holds the head's own rows.
            Select Case VB.UCase(chkhead.Tag)
                Case "CHKSALARY"
                    alreadysel = "1%"
                    parentstring = "1%"
                Case "CHKSELFOCCUPIED"
                    alreadysel = "2%"
                    parentstring = "2.00.00.00.00.00"
                    childvalue = "2.01%"
                    childdesc = "2.09%"
                Case "CHKLETOUT"
                    alreadysel = "2%"
                    parentstring = "2.00.00.00.00.00"
                    childvalue = "2.02%"
                    childdesc = "2.09%"
                Case "CHKSPECIALBUSINESS"
                    alreadysel = "3%"
                    parentstring = "3.00.00.00.00.00"
                    childvalue = "3.00.02%"
                    childdesc = "3.09%"
                    strValue = "3.07%"
                    strValue1 = "3.04%"
                    strValue2 = "3.00.01.00.00.00"
                Case "CHKBUSINESS"
                    alreadysel = "3%"
                    parentstring = "3.00.00.00.00.00"
                    childvalue = "3.01%"
                    childdesc = "3.09%"
                    strValue = "3.07%"
                    strValue1 = "3.04%"
                    strValue2 = "3.00.01.00.00.00"
                Case "CHKPROFESSION"
                    alreadysel = "3%"
                    parentstring = "3.00.00.00.00.00"
                    childvalue = "3.02%"
                    childdesc = "3.09%"
                    strValue = "3.07%"
                    strValue1 = "3.04%"
                    strValue2 = "3.00.01.00.00.00"
                Case "CHKLONGTERM"
                    alreadysel = "5%"
                    parentstring = "5.00.00.00.00.00"
                    childvalue = "5.01%"
                    childdesc = "5.09%"
                    strValue = "5.00.00.50.00.00"
                Case "CHKSHORTTERM"
                    alreadysel = "5%"
                    parentstring = "5.00.00.00.00.00"
                    childvalue = "5.06%"
                    childdesc = "5.09%"
                    strValue = "5.00.00.50.00.00"
                Case "CHKOTHERSOURCE"
                    alreadysel = "6%"
                    parentstring = "6%"
            End Select
            ' State 1 is the open state, so a recordset left open is closed before Open is called
            ' on it again.
            If rst.State = 1 Then rst.Close()
            ' This flag is 1 only while the query is being chosen and opened. An error in that
            ' window makes the handler call CloseTelvanix on the current file. It is cleared before
            ' the grid is changed.
            localhead_insert = 1
            strTableName = "mainwindow"
            Select Case VB.UCase(chkhead.Tag)
                Case "CHKSALARY"
                    ' Each pattern is encrypted as a whole. The encrypted form of "%" inside it is
                    ' then replaced by a literal "%", so LIKE still sees a wildcard while the rest
                    ' is compared with the stored encrypted index. Only rows whose status contains
                    ' the encrypted CurStatus_Char are returned.
                    rst.Open("select * from " & strTableName & " where (index like '" & Replace(Encrypt(parentstring, 0), Encrypt("%", 0), "%") & "') and instr(1,status,'" & Encrypt(CurStatus_Char, 0) & "')>0", con, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CommandTypeEnum.adCmdText)
                    oldcaption1 = "1"
                    k = Len(oldcaption1)
                    filemodule.cntSalary = filemodule.cntSalary + 1
                    filemodule.cntSalarycombo = 1
                    filemodule.oldvalueSalary = 1
                Case "CHKSELFOCCUPIED"
                    ' The first head of the house group (cntHouse below 1) also fetches the parent
                    ' and the shared "2.09" rows. Later heads fetch only their own rows. Example:
                    ' CHKLETOUT with cntHouse 0 asks for 2.00.00.00.00.00, 2.02% and 2.09%. With
                    ' cntHouse 1 it asks only for 2.02%.
                    If filemodule.cntHouse < 1 Then
                        rst.Open("select * from " & strTableName & " where (index like '" & Replace(Encrypt(parentstring, 0), Encrypt("%", 0), "%") & "' or index like '" & Replace(Encrypt(childvalue, 0), Encrypt("%", 0), "%") & "'  or index like '" & Replace(Encrypt(childdesc, 0), Encrypt("%", 0), "%") & "')  and instr(1,status,'" & Encrypt(CurStatus_Char, 0) & "')>0", con, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CommandTypeEnum.adCmdText)
                    Else
                        rst.Open("select * from " & strTableName & " where (index like '" & Replace(Encrypt(childvalue, 0), Encrypt("%", 0), "%") & "') and instr(1,status,'" & Encrypt(CurStatus_Char, 0) & "')>0", con, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CommandTypeEnum.adCmdText)
                    End If
                    oldcaption1 = "2.01"
                    k = Len(oldcaption1)
                    ' The counter goes up after Open succeeds. An error in Open goes to
                    ' errorhandler before the count changes.
                    filemodule.cntHouse = filemodule.cntHouse + 1
                    filemodule.oldvalueSelfOccupied = 1
                    filemodule.cntSelfOccupiedcombo = 1
                Case "CHKLETOUT"
                    If filemodule.cntHouse < 1 Then
                        rst.Open("select * from " & strTableName & " where (index like '" & Replace(Encrypt(parentstring, 0), Encrypt("%", 0), "%") & "' or index like '" & Replace(Encrypt(childvalue, 0), Encrypt("%", 0), "%") & "' or index like '" & Replace(Encrypt(childdesc, 0), Encrypt("%", 0), "%") & "') and instr(1,status,'" & Encrypt(CurStatus_Char, 0) & "')>0", con, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CommandTypeEnum.adCmdText)
                    Else
                        rst.Open("select * from " & strTableName & " where (index like '" & Replace(Encrypt(childvalue, 0), Encrypt("%", 0), "%") & "') and instr(1,status,'" & Encrypt(CurStatus_Char, 0) & "')>0", con, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CommandTypeEnum.adCmdText)
                    End If
                    oldcaption1 = "2.02"
                    k = Len(oldcaption1)
                    filemodule.cntHouse = filemodule.cntHouse + 1
                    filemodule.oldvalueLetout = 1
                    filemodule.cntLetoutcombo = 1
                Case "CHKSPECIALBUSINESS"
                    ' The first business head brings in six patterns: parent, own rows, 3.09%,
                    ' 3.07%, 3.04% and 3.00.01.00.00.00.
                    If filemodule.cntBusiness < 1 Then
                        rst.Open("select * from " & strTableName & " where (index like '" & Replace(Encrypt(parentstring, 0), Encrypt("%", 0), "%") & "' or index like '" & Replace(Encrypt(childvalue, 0), Encrypt("%", 0), "%") & "' or index like '" & Replace(Encrypt(childdesc, 0), Encrypt("%", 0), "%") & "' or index like '" & Replace(Encrypt(strValue, 0), Encrypt("%", 0), "%") & "' or index like '" & Replace(Encrypt(strValue1, 0), Encrypt("%", 0), "%") & "' or index like '" & Replace(Encrypt(strValue2, 0), Encrypt("%", 0), "%") & "') and instr(1,status,'" & Encrypt(CurStatus_Char, 0) & "')>0", con, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CommandTypeEnum.adCmdText)
                    Else
                        rst.Open("select * from " & strTableName & " where (index like '" & Replace(Encrypt(childvalue, 0), Encrypt("%", 0), "%") & "') and instr(1,status,'" & Encrypt(CurStatus_Char, 0) & "')>0", con, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CommandTypeEnum.adCmdText)
                    End If
                    ' This head uses "3.00", not its query code "3.00.02", both for the insertion
                    ' position below and for createAutoSubtables.
                    oldcaption1 = "3.00"
                    k = Len(oldcaption1)
                    filemodule.cntBusiness = filemodule.cntBusiness + 1
                Case "CHKBUSINESS"
                    If filemodule.cntBusiness < 1 Then
                        rst.Open("select * from " & strTableName & " where (index like '" & Replace(Encrypt(parentstring, 0), Encrypt("%", 0), "%") & "' or index like '" & Replace(Encrypt(childvalue, 0), Encrypt("%", 0), "%") & "' or index like '" & Replace(Encrypt(childdesc, 0), Encrypt("%", 0), "%") & "' or index like '" & Replace(Encrypt(strValue, 0), Encrypt("%", 0), "%") & "' or index like '" & Replace(Encrypt(strValue1, 0), Encrypt("%", 0), "%") & "' or index like '" & Replace(Encrypt(strValue2, 0), Encrypt("%", 0), "%") & "') and instr(1,status,'" & Encrypt(CurStatus_Char, 0) & "')>0", con, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CommandTypeEnum.adCmdText)
                    Else
                        rst.Open("select * from " & strTableName & " where (index like '" & Replace(Encrypt(childvalue, 0), Encrypt("%", 0), "%") & "') and instr(1,status,'" & Encrypt(CurStatus_Char, 0) & "')>0", con, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CommandTypeEnum.adCmdText)
                    End If
                    oldcaption1 = "3.01"
                    k = Len(oldcaption1)
                    filemodule.cntBusiness = filemodule.cntBusiness + 1
                    filemodule.cntBusinesscombo = 1

                    filemodule.oldvalueBusiness = 1

                Case "CHKPROFESSION"
                    If filemodule.cntBusiness < 1 Then
                        rst.Open("select * from " & strTableName & " where (index like '" & Replace(Encrypt(parentstring, 0), Encrypt("%", 0), "%") & "' or index like '" & Replace(Encrypt(childvalue, 0), Encrypt("%", 0), "%") & "' or index like '" & Replace(Encrypt(childdesc, 0), Encrypt("%", 0), "%") & "' or index like '" & Replace(Encrypt(strValue, 0), Encrypt("%", 0), "%") & "' or index like '" & Replace(Encrypt(strValue1, 0), Encrypt("%", 0), "%") & "' or index like '" & Replace(Encrypt(strValue2, 0), Encrypt("%", 0), "%") & "') and instr(1,status,'" & Encrypt(CurStatus_Char, 0) & "')>0", con, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CommandTypeEnum.adCmdText)
                    Else
                        rst.Open("select * from " & strTableName & " where (index like '" & Replace(Encrypt(childvalue, 0), Encrypt("%", 0), "%") & "') and instr(1,status,'" & Encrypt(CurStatus_Char, 0) & "')>0", con, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CommandTypeEnum.adCmdText)
                    End If
                    oldcaption1 = "3.02"
                    k = Len(oldcaption1)
                    filemodule.cntBusiness = filemodule.cntBusiness + 1
                    filemodule.cntProfessioncombo = 1
                    filemodule.oldvalueProfession = 1

                Case "CHKLONGTERM"
                    ' Capital-gain heads add strValue, 5.00.00.50.00.00, to the first-head query
                    ' alongside the parent and the 5.09% rows.
                    If filemodule.cntCapitalgain < 1 Then
                        rst.Open("select * from " & strTableName & " where (index like '" & Replace(Encrypt(parentstring, 0), Encrypt("%", 0), "%") & "' or index like '" & Replace(Encrypt(childvalue, 0), Encrypt("%", 0), "%") & "' or index like '" & Replace(Encrypt(childdesc, 0), Encrypt("%", 0), "%") & "' or index like '" & Replace(Encrypt(strValue, 0), Encrypt("%", 0), "%") & "') and instr(1,status,'" & Encrypt(CurStatus_Char, 0) & "')>0", con, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CommandTypeEnum.adCmdText)
                    Else
                        rst.Open("select * from " & strTableName & " where (index like '" & Replace(Encrypt(childvalue, 0), Encrypt("%", 0), "%") & "') and instr(1,status,'" & Encrypt(CurStatus_Char, 0) & "')>0", con, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CommandTypeEnum.adCmdText)
                    End If
                    oldcaption1 = "5.01"
                    k = Len(oldcaption1)
                    filemodule.cntCapitalgain = filemodule.cntCapitalgain + 1
                    filemodule.cntLongtermcombo = 1
                    filemodule.oldvalueLongterm = 1
                Case "CHKSHORTTERM"
                    If filemodule.cntCapitalgain < 1 Then
                        rst.Open("select * from " & strTableName & " where (index like '" & Replace(Encrypt(parentstring, 0), Encrypt("%", 0), "%") & "' or index like '" & Replace(Encrypt(childvalue, 0), Encrypt("%", 0), "%") & "' or index like '" & Replace(Encrypt(childdesc, 0), Encrypt("%", 0), "%") & "' or index like '" & Replace(Encrypt(strValue, 0), Encrypt("%", 0), "%") & "') and instr(1,status,'" & Encrypt(CurStatus_Char, 0) & "')>0", con, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CommandTypeEnum.adCmdText)
                    Else
                        rst.Open("select * from " & strTableName & " where (index like '" & Replace(Encrypt(childvalue, 0), Encrypt("%", 0), "%") & "') and instr(1,status,'" & Encrypt(CurStatus_Char, 0) & "')>0", con, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CommandTypeEnum.adCmdText)
                    End If
                    oldcaption1 = "5.06"
                    k = Len(oldcaption1)
                    filemodule.cntCapitalgain = filemodule.cntCapitalgain + 1
                    filemodule.cntShorttermcombo = 1
                    filemodule.oldvalueShortterm = 1
                Case "CHKOTHERSOURCE"

                    ' CHKOTHERSOURCE has no shared rows, so it always runs the single-pattern
                    ' query.
                    rst.Open("select * from " & strTableName & " where (index like '" & Replace(Encrypt(parentstring, 0), Encrypt("%", 0), "%") & "') and instr(1,status,'" & Encrypt(CurStatus_Char, 0) & "')>0", con, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CommandTypeEnum.adCmdText)
                    oldcaption1 = "6"
                    k = Len(oldcaption1)
                    filemodule.cntOtherincome = filemodule.cntOtherincome + 1
            End Select

            localhead_insert = 0
            ' The insertion row is the first row from 20 whose first k characters of column 8 sort
            ' after oldcaption1 as strings. Example: with "2.02", a row "2.01.00.00.00.00"
            ' compares lower and "3.00.00.00.00.00" compares higher, so j stops at the "3" row. If
            ' no row is higher, j ends at Rows and the block goes at the end.
            For j = 20 To msfg1.Rows - 1
                If Trim(Mid(Trim(msfg1.TextMatrix(j, 8)), 1, k)) > oldcaption1 Then
                    Exit For
                End If
            Next j

            ' Redraw is turned off while showhead fills rows and then restored to its earlier
            ' value, not forced to True.
            oldredraw = msfg1.Redraw
            msfg1.Redraw = False
            showhead(msfg1, j, rst, CStr(chkhead.Tag))
            msfg1.Redraw = oldredraw
            ' headsselected is incremented once per insertion, matching the single decrement on
            ' removal that the guard at the top relies on.
            filemodule.headsselected = filemodule.headsselected + 1

            If Not IsNothing(cmbHead) Then
                cmbHead.Enabled = True
            End If
            ' Sub-tables and index processing run only when PYfileVersion is empty. They receive
            ' oldcaption1 and the group pattern in alreadysel, for example "2%".
            If PYfileVersion = "" Then
                createAutoSubtables(0, 0, oldcaption1, "", False)
                My.Forms.frmmain.ChkandCallProcessIndexes("CHECKBOXFLOW", True, alreadysel, False)

            End If
        End If

        ' Both paths end here. The removal branches that exit early (blocked, declined or not
        ' found) skip the undo-grid clearing and setflags_forfile_edit.
        If rst.State = 1 Then rst.Close()
        rst = Nothing
        Call ClearUndoGrid(msfg1.FindForm, False, Nothing)
        setflags_forfile_edit((False))
        Exit Function
errorhandler:
        ' The log line carries the error description followed by " selecthead ".
        msglog(Err.Description & " selecthead ", False, True)
        ' CloseTelvanix runs only when the error came while localhead_insert was 1, which is during
        ' the recordset open. Errors in the grid work only get logged, and the recordset gets
        ' closed.
        If localhead_insert = 1 Then CloseTelvanix(True, """" & filemodule.curfile & """", True)
        ' close_recordsetcommon runs on every error, whether or not the recordset was ever opened.
        close_recordsetcommon(rst, 0, 0, True)
    End Function
	
End Module
