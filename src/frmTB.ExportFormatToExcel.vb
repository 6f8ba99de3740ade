' Builds an Excel workbook from the TBXl_import template out of the trial balance grid
' MSFgTrialBal, moving data by pasting from the clipboard rather than writing cell by cell. One
' pass over the grid fills two buffers. str1 holds the heading and parent names, which go to the
' INTER sheet. str2 holds tab-separated rows of grid columns 4, 8, 9 and 26, which go to the
' "Trial Balance" sheet. The pasted names then become the ParentNameListSource range, which feeds
' a dropdown list in column D. Excel events and screen updating are switched off while this runs,
' and the grid's Redraw setting is saved first so it can be put back.
Option Strict Off
Option Explicit On
Partial Friend Class frmTB
	Inherits Form

	''' <summary>
	''' When WithValues is False, the amount columns 8 and 9 are written as empty cells, so only the
	''' layout is exported.
	''' </summary>
	Private Sub ExportFormatToExcel(Optional ByRef WithValues As Boolean = False)
		On Error GoTo errhand

        Dim totalrow As Integer
		Dim str1 As String, str2 As String
		Dim i, nextrow As Integer
		Dim tmp_str As String
		Dim parentrow As Integer

		Dim heading As String
		Dim tmp_row, pty_run As Integer
		Dim text_num As String
		Dim text_var, celvar() As String

		Dim redraw_flag As Boolean    'Used to handle form redraw
		Dim menustr As String
		Dim testcol, headrow, bf, chkrow As Integer
		Dim temp_excel_object As Object
		Dim assessee_account_template As Object = Nothing
		Dim ws1 As Object

		str1 = ""
		str2 = ""
        celvar = Nothing

		redraw_flag = MSFgTrialBal.Redraw
		MSFgTrialBal.Redraw = False
		' The caption is read before any menu handler runs. At the end it is compared with
		' RemoveBlnkGrp_Cap, and mnuGrp_Click is run when they match.
		menustr = mnuTbEditArray(modTB.menu_index(mnuTbEditArray, "AUTOINSRTBLNKGRPS")).Text

		' A $-terminated list of the grid columns exported for each row, in order 4, 8, 9, 26.
		' These become the four pasted cells A to D.
		text_var = "4" & "$" & "8" & "$" & "9" & "$" & "26" & "$"
		Call CreateExcelappObject(temp_excel_object)

		Call AddExcelWorkBook(curdir1 & "\TrialBal\TBXl_import.xlt", temp_excel_object, assessee_account_template, Trim(frmmain.txtname(0).Text), "TB", False)
		' If parent column 26 is hidden, PARENTLINK is run to show it. The first visible column
		' among 10, 22 and 2 decides which other view is shown again afterwards.
		If MSFgTrialBal.ColWidth(26) = 0 Then
			If MSFgTrialBal.ColWidth(10) > 0 Then
				mnuTbEditArray_Click_event("PARENTLINK")
				mnuITRLinksArray_Click(mnuITRLinksArray(modTB.menu_index(mnuITRLinksArray, "VIEWITRLINKS")), New System.EventArgs())
			ElseIf MSFgTrialBal.ColWidth(22) > 0 Then 
				mnuTbEditArray_Click_event("PARENTLINK")
				mnuFinalAccLinksArray_Click(mnuFinalAccLinksArray(modTB.menu_index(mnuFinalAccLinksArray, "VIEWFINALACCOUNTSLINK")), New System.EventArgs())
			ElseIf MSFgTrialBal.ColWidth(2) > 0 Then 
				mnuTbEditArray_Click_event("PARENTLINK")
				ShowHidePY(True, True)
			Else
				mnuTbEditArray_Click_event("PARENTLINK")
			End If
		End If

		' Scans upward to row 8 for the last row whose column 11 is 8. Rows 8 to totalrow-1 are
		' exported. If no such row exists, totalrow stays 0 and nothing is exported.
		For i = MSFgTrialBal.Rows - 1 To 8 Step -1
			If Val(MSFgTrialBal.TextMatrix(i, 11)) = Val(8) Then _
			totalrow = i : Exit For
		Next 

		temp_excel_object.EnableEvents = False
		temp_excel_object.ScreenUpdating = False
		ws1 = assessee_account_template.Worksheets("Trial Balance")
		' Template cell B1 gives the first data row. nextrow then follows the sheet row that each
		' exported grid row will land on.
		tmp_row = Val(ws1.Range("B1").text)
		nextrow = tmp_row

		' A value of -1 means no range addresses have been collected in celvar yet.
		bf = -1
		For i = 8 To totalrow - 1
			' Skips blank-group ledgers, H rows, and Y rows that carry a column 27 key.
			If getArgColVal("BLNKGRPLDGR", MSFgTrialBal.TextMatrix(i, 21)) <> "YES" And Trim(MSFgTrialBal.TextMatrix(i, 18)) <> "H" And (Trim(MSFgTrialBal.TextMatrix(i, 27)) = "" Or Trim(MSFgTrialBal.TextMatrix(i, 18)) <> "Y") Then
                text_num = text_var
				' Takes one index off the front per pass, for example "4$8$9$26$" gives 4 and
				' leaves "8$9$26$".
				Do While InStr(1, text_num, "$") > 0
					pty_run = Val(Trim(Mid(text_num, 1, InStr(1, text_num, "$") - 1)))
					If pty_run = 8 Or pty_run = 9 Then
						If WithValues = False Or Trim(MSFgTrialBal.TextMatrix(i, 18)) = "Y" Then
							str2 = str2 & vbTab
                        Else
                            str2 = str2 & Trim(MSFgTrialBal.TextMatrix(i, pty_run)) & vbTab
                        End If
                    Else
                        heading = ""
                        'Hard coded the grouping for first level parent 
                        If pty_run = 26 Then
                            ' For column 26, a parent that is a Y row with a column 27 key takes
                            ' its heading from column 4 of the matching msfgDefaultTbt row.
                            parentrow = GetParentRow(MSFgTrialBal, i, 8)
                            If parentrow <> -1 Then
                                If Trim(MSFgTrialBal.TextMatrix(parentrow, 18)) = "Y" Then
                                    If Trim(MSFgTrialBal.TextMatrix(parentrow, 27)) <> "" Then
                                        chkrow = searchInGrid(msfgDefaultTbt, MSFgTrialBal.TextMatrix(parentrow, 27), 27, "Y", False, 8, -1, "")

                                        If chkrow <> -1 Then
                                            heading = msfgDefaultTbt.TextMatrix(chkrow, 4)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                        If heading <> "" Then
                            str2 = str2 & heading & vbTab
                        Else
                            ' Rows tagged with #ALTNAME$ export the alternate name. In column 26
                            ' this is the parent's alternate name, if the parent has one.
                            ' parentrow was set at the column 26 step just above.
                            If InStr(1, Trim(MSFgTrialBal.TextMatrix(i, 21)), "#ALTNAME$", vbTextCompare) > 0 Then
                                ' For final account linking
                                If pty_run = 26 Then
                                    If InStr(1, Trim(MSFgTrialBal.TextMatrix(parentrow, 21)), "#ALTNAME$", vbTextCompare) > 0 Then
                                        str2 = str2 & Trim(getArgColVal("ALTNAME", Trim(MSFgTrialBal.TextMatrix(parentrow, 21)))) & vbTab
                                    Else
                                        str2 = str2 & Trim(MSFgTrialBal.TextMatrix(i, pty_run)) & vbTab
                                    End If
                                Else
                                    str2 = str2 & Trim(getArgColVal("ALTNAME", Trim(MSFgTrialBal.TextMatrix(i, 21)))) & vbTab
                                End If
                            Else
                                str2 = str2 & Trim(MSFgTrialBal.TextMatrix(i, pty_run)) & vbTab
                            End If
                        End If
                    End If
                    text_num = Mid(text_num, InStr(1, text_num, "$") + 1)
                Loop
                ' Each grid row ends one line of the clipboard text, so line n of str2 pastes to
                ' sheet row tmp_row+n.
                str2 = str2 & vbCrLf

                ' Ledger rows, meaning neither Y nor H, have their A:D address collected for
                ' colouring. Addresses are joined with commas, and a new element starts once
                ' appending would pass 255 characters. An entry such as "A120:D120," is 10
                ' characters, so about 25 fit in one element.
                If Trim(MSFgTrialBal.TextMatrix(i, 18)) <> "Y" And Trim(MSFgTrialBal.TextMatrix(i, 18)) <> "H" Then
                    If bf = -1 Then bf = 0
                    ReDim Preserve celvar(bf)
                    If Len(celvar(bf) & "A" & nextrow & ":D" & nextrow) > 255 Then
                        bf = bf + 1
                        ReDim Preserve celvar(bf)
                    End If
                    celvar(bf) = celvar(bf) & "A" & nextrow & ":D" & nextrow & ","
                End If
                nextrow = nextrow + 1
            End If
            'OR Code to make sure that row having customized text in FA remains in export format also
            If Trim(MSFgTrialBal.TextMatrix(i, 18)) = "Y" Or Trim(MSFgTrialBal.TextMatrix(i, 18)) = "H" Then
                tmp_str = ""
                If Trim(MSFgTrialBal.TextMatrix(i, 18)) = "Y" And Trim(MSFgTrialBal.TextMatrix(i, 27)) <> "" Then
                    chkrow = searchInGrid(msfgDefaultTbt, MSFgTrialBal.TextMatrix(i, 27), 27, "Y", False, 8, -1, "")
                    If chkrow <> -1 Then tmp_str = msfgDefaultTbt.TextMatrix(chkrow, 4)
                End If
                If tmp_str <> "" Then
                    str1 = str1 & tmp_str & vbCrLf
                Else
                    If InStr(1, Trim(MSFgTrialBal.TextMatrix(i, 21)), "#ALTNAME$", vbTextCompare) > 0 Then
                        ' Alternate names are upper-cased in this list but not in str2.
                        str1 = str1 & UCase(Trim(getArgColVal("ALTNAME", Trim(MSFgTrialBal.TextMatrix(i, 21))))) & vbCrLf
                    Else
                        str1 = str1 & Trim(MSFgTrialBal.TextMatrix(i, 4)) & vbCrLf
                    End If
                End If
                headrow = headrow + 1
            End If
        Next 'End of i

		'Dump batchno, file version in inter sheet
		ws1 = assessee_account_template.Worksheets("INTER")
		ws1.Activate()
		' The batch number goes to INTER B1 and the file version to C1.
		ws1.Cells(1, 2).value = batchno
		ws1.Cells(1, 3).value = Fileversion_Info

		' On a clipboard or paste failure, Excel settings and the grid redraw are restored and the
		' export stops.
		If CommonObj.SetClipboardText(str1) = False Then
			temp_excel_object.EnableEvents = True
			temp_excel_object.ScreenUpdating = True
			temp_excel_object = Nothing
			assessee_account_template = Nothing
			ws1 = Nothing
			MSFgTrialBal.Redraw = redraw_flag 'Restore the redraw value
			Exit Sub
		End If

		testcol = 1
        If modFunction.PasteSpecial_Retry(ws1, ws1.Range(excelcol(testcol) & 5), Nothing, 0, 0, "") = False Then
            temp_excel_object.EnableEvents = True
            temp_excel_object.ScreenUpdating = True
            temp_excel_object = Nothing
            assessee_account_template = Nothing
            ws1 = Nothing
            MSFgTrialBal.Redraw = redraw_flag 'Restore the redraw value
            Exit Sub
        End If

        ' Covers the pasted names in column 1 from row 5. For example, headrow = 3 gives
        ' R5C1:R7C1.
        assessee_account_template.Names.add(Name:="ParentNameListSource", RefersToR1C1:="=" & ws1.Name & "!R" & 5 & "C" & testcol & ":R" & 5 + headrow - 1 & "C" & testcol)

		ws1 = assessee_account_template.Worksheets("Trial Balance")

		If bf <> -1 Then
			For i = 0 To UBound(celvar)
				' Each group's trailing comma is dropped before the whole multi-area range is
				' coloured in one call.
				celvar(i) = Mid(celvar(i), 1, Len(celvar(i)) - 1)
                ws1.Range(celvar(i)).Font.ColorIndex = 11
			Next 
		End If

		If CommonObj.SetClipboardText(str2) = False Then
			temp_excel_object.EnableEvents = True
			temp_excel_object.ScreenUpdating = True
			temp_excel_object = Nothing
			assessee_account_template = Nothing
			ws1 = Nothing
			MSFgTrialBal.Redraw = redraw_flag 'Restore the redraw value
			Exit Sub
		End If

		ws1.Activate()

        ' The rows in str2 are pasted starting at column A of the template's first data row.
        If modFunction.PasteSpecial_Retry(ws1, ws1.Range("A" & tmp_row), Nothing, 0, 0, "") = False Then
            temp_excel_object.EnableEvents = True
            temp_excel_object.ScreenUpdating = True
            temp_excel_object = Nothing
            assessee_account_template = Nothing
            ws1 = Nothing
            MSFgTrialBal.Redraw = redraw_flag 'Restore the redraw value
            Exit Sub
        End If

        ' Clears the clipboard so the buffered text does not stay there after the export.
        My.Computer.Clipboard.Clear()

		''following code is added to add data validation in parent column
		With ws1.Range("D" & tmp_row - 1 & ":D" & tmp_row + 999).validation
			.delete()
			.Add(Type:=xlValidateList, AlertStyle:=xlValidAlertStop, Operator:=xlBetween, Formula1:="=ParentNameListSource")
			.IgnoreBlank = True
			.InCellDropdown = True
			.InputTitle = ""
			.ErrorTitle = ""
			.InputMessage = ""
			.ErrorMessage = ""
			.ShowInput = True
			.ShowError = False
		End With

        Call modFunction.ExcelObjectSelect(ws1)
        Call modFunction.ExcelObjectSelect(ws1.Range("A" & tmp_row))

		' For Excel 12 and later, sheets are hidden and the workbook is saved as macro-enabled
		' (format 52). After the save, the sheets and INTER row 1 are shown again, and Saved is
		' set so no prompt appears on close.
		If temp_excel_object.version >= 12 Then
			WorkBookHideSheets_Macro(temp_excel_object)
			If Save_Excel_File_As(CommonDialog1Save, Mid(assessee_account_template.Name, 1, Len(assessee_account_template.Name) - 2), temp_excel_object, assessee_account_template, ws1, "xlsm", fGetSpecialFolder(0, Me), 52, Me) = False Then
				If menustr = RemoveBlnkGrp_Cap Then mnuGrp_Click()
				MSFgTrialBal.Redraw = redraw_flag
				Exit Sub
			Else
				WorkBookUnhideSheet_Macro(temp_excel_object)
				assessee_account_template.Worksheets("INTER").rows(1).Hidden = False
				ws1 = assessee_account_template.Worksheets("Trial Balance")
				ws1.Activate()
				assessee_account_template.Saved = True

			End If
		End If

		temp_excel_object.EnableEvents = True
		temp_excel_object.ScreenUpdating = True
		' Excel is shown to the user before the local references are released.
		temp_excel_object.Visible = True
		temp_excel_object = Nothing
		assessee_account_template = Nothing
		ws1 = Nothing
		If menustr = RemoveBlnkGrp_Cap Then mnuGrp_Click()
		'Restore the redraw value
		MSFgTrialBal.Redraw = redraw_flag
		Exit Sub
' Any runtime error lands here. Excel settings and the grid redraw are restored and the error text
' is logged with the routine's name.
errhand: 
		temp_excel_object.EnableEvents = True
		temp_excel_object.ScreenUpdating = True
		temp_excel_object = Nothing
		assessee_account_template = Nothing
		ws1 = Nothing
		MSFgTrialBal.Redraw = redraw_flag 'Restore the redraw value
		Call msglog(Err.Description & Space(10) & "ExportFormatToExcel", False, True)

	End Sub
End Class
