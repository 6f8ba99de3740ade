' Handles the Proc button: it applies values edited in the XML grid's last column back into each
' row's stored text, validates those rows, checks the warning grid for errors and ignorable
' errors, and saves. In XML mode the order is: rewrite and validate rows, look for hidden warnings
' that force regeneration, ask the user to confirm, then save through ModXML and clear the grid.
' In paper mode no rows are edited; only the warning checks and the confirmation run before the
' form view is reopened. Both modes end by following the global navigation flags
' (BackTo_DataEntry, FromItr, GSTuploadDetails) and resetting GSTRreturnGridLoaded for GST.
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports AxWINGRIDCAERPV1
Imports ADODB

Imports Microsoft.VisualBasic.PowerPacks
Partial Friend Class frmmain
	Inherits System.Windows.Forms.Form
	
	
	
	Public Sub cmdProc_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdProc.Click
		' Any runtime error jumps to L1, which only re-enables the button and logs the error; the
		' cursor and GSTRreturnGridLoaded are left as they were.
		On Error GoTo L1
		
		Dim retn_val As String
		Dim FoundWarn As Boolean
		Dim str, full_name As String
		Dim FSO As New Scripting.FileSystemObject
		
		Dim RowFOund, addspace As Integer
		Dim FormName As String
		Dim GotErr As Boolean
		Dim strbeg, strend As String
		Dim ITR3CD, XmlBehaviour As Byte
		Dim RowCount As Integer
		Dim goFlg, IGNFlag As Boolean
		Dim errIGNdone As Boolean
		Dim msg_no As String
		Dim CheckIgn_Err As String
		
		CheckIgn_Err = ""
		msg_no = ""
		
		' Disabled to block a second click while processing; every exit path below, including L1,
		' enables it again.
		cmdProc.Enabled = False
		
		pictooltip.Visible = False
		lbltooltip.Visible = False
		
		' XmlBehaviour 1 turns on the rewriting of column 24 in key:value form and is also passed
		' to validation and save.
		If GST_Software = 1 And InStr(1, UCase(FrmXML.Tag), "FORMGSTR") > 0 Then
			XmlBehaviour = 1
		Else
			XmlBehaviour = 0
		End If
		If TxtTooltip.Visible = True Then
			TxtTooltip.Visible = False
		End If
		
		If GST_Software = 1 Then
			' Avoid_DataValidation is a pipe-delimited list of form names without the "Form"
			' prefix; for example, tag "FormGSTR1" is searched as "|GSTR1|", ignoring case, and
			' the flag is set only when it is absent.
			If InStr(1, "|" & ModProcessFormula.GetGlobalConstantValue("Avoid_DataValidation", "") & "|", "|" & Replace(FrmXML.Tag, "Form", "", 1, -1, CompareMethod.Text) & "|", CompareMethod.Text) = 0 Then
				
				GSTRreturnGridLoaded = 1 'grid is loade for view warning
			End If
		End If
		
		' ITR3CD is 3 for FORM3CD, 4 for the listed forms, and otherwise keeps its Byte default of
		' 0; ModXML receives it as the form kind.
		Select Case UCase(FrmXML.Tag)
			Case "FORM3CD"
				ITR3CD = 3
			Case "FORM29B", "FORM10B", "FORM3CEB", "FORMBB"
				ITR3CD = 4
			Case Else
				If InStr(1, "|FORM10BB|FORMGSTR1|FORMGSTR2|FORMGSTR3|FORMGSTR3B|FORMGSTR4|FORMGSTR5|FORMGSTR6|FORMGSTR7|FORMGSTR8|FORM29C|FORMGSTR1A|FORMGSTR9|FORMGSTR9A|FORMGSTR9C|FORMGSTRCMP|", "|" & UCase(FrmXML.Tag) & "|", CompareMethod.Text) > 0 Then
					ITR3CD = 4
				End If
		End Select
		If Form_E_or_Paper = "XML" Then
			
			' This can only switch XmlBehaviour on, never off, so a GST FORMGSTR tag keeps the 1
			' set above.
			If GST_Software = 0 And ay_First_part >= 2021 And (ITR3CD = 0 Or (ITR3CD = 4 And (UCase(FrmXML.Tag) = "FORM10B" Or UCase(FrmXML.Tag) = "FORM29B" Or UCase(FrmXML.Tag) = "FORM29C" Or UCase(FrmXML.Tag) = "FORM3CEB" Or UCase(FrmXML.Tag) = "FORM10BB"))) Then
				XmlBehaviour = 1
			ElseIf ITR3CD = 3 And InStr(1, "|2017|2018|2019|2020|2021|2022|2023|2024|", "|" & ay_First_part & "|") > 0 Then
				XmlBehaviour = 1
			End If
			' A visible last column means the grid holds unsaved edits, and the user is told they
			' are temporary.
			If msfgxml.ColWidth(msfgxml.Cols - 1) > 0 Then
				MsgBoxvb6("Edited value is not saved and is temporary.", MsgBoxStyle.Information, "Note")
			End If
			Cursor.Current = Cursors.WaitCursor
			RowCount = ModXML.XMLMSFGXMLRows(msfgxml, ITR3CD)
			GotErr = False
			For RowFOund = 1 To RowCount
				' Only visible rows with a non-blank edited value are rewritten and revalidated.
				If msfgxml.RowHeight(RowFOund) > 0 And Not Trim(msfgxml.TextMatrix(RowFOund, msfgxml.Cols - 1)) = "" Then
					str = msfgxml.TextMatrix(RowFOund, 7)
					' Keeps the indentation before the first tag. For example, "  <Amt>10</Amt>"
					' edited to 25 gives addspace 2, strbeg "<Amt>", strend "</Amt>", and the
					' result "  <Amt>25</Amt>".
					addspace = Len(Mid(str, 1, InStr(1, str, "<") - 1))
					str = Trim(str)
					strbeg = Mid(str, 1, InStr(1, str, ">"))
					strend = Mid(str, InStr(1, str, "</"))
					
					msfgxml.TextMatrix(RowFOund, 7) = Space(addspace) & strbeg & Trim(msfgxml.TextMatrix(RowFOund, msfgxml.Cols - 1)) & strend
					If XmlBehaviour = 1 Then
						str = msfgxml.TextMatrix(RowFOund, 24)
						addspace = Len(Mid(str, 1, InStr(1, str, Chr(34)) - 1))
						str = Trim(str)
						
						' Column 12 holds the row's type, and numeric and boolean values are
						' unquoted. For example, trimmed text "Amt":10, edited to 25 gives strbeg
						' "Amt": and strend "," (everything from the next comma on, or empty when
						' there is none), producing "Amt":25,.
						If UCase(msfgxml.TextMatrix(RowFOund, 12)) = "INTEGER" OrElse UCase(msfgxml.TextMatrix(RowFOund, 12)) = "NUMBER" OrElse UCase(msfgxml.TextMatrix(RowFOund, 12)) = "BOOLEAN" Then
							strbeg = Mid(str, 1, InStr(1, str, ":"))
							strend = Mid(str, InStr(1, str, ":") + 1)
							If InStr(1, strend, ",") > 0 Then
								strend = Mid(strend, InStr(1, strend, ","))
							Else
								strend = ""
							End If
						Else
							' Quoted values: strbeg runs through the colon and opening quote, and
							' strend starts at the closing quote that follows. For example,
							' "Nm":"AB", edited to CD becomes "Nm":"CD",.
							strbeg = Mid(str, 1, InStr(1, str, ":") + 1)
							strend = Mid(str, InStr(InStr(1, str, ":" & Chr(34)) + Len(":" & Chr(34)), str, Chr(34)))
						End If
						msfgxml.TextMatrix(RowFOund, 24) = Space(addspace) & strbeg & Trim(msfgxml.TextMatrix(RowFOund, msfgxml.Cols - 1)) & strend
					End If
					
					' A non-empty result loses its last character before it is stored.
					retn_val = ModXML.XMLValidateData(msfgxml, RowFOund, Trim(msfgxml.TextMatrix(RowFOund, msfgxml.Cols - 1)), ITR3CD, False, XmlBehaviour, "")
					If retn_val <> "" Then
						retn_val = Mid(retn_val, 1, Len(retn_val) - 1)
					End If
					
					' Cols-3 keeps the error text and Cols-2 the accepted value; clearing the last
					' column stops the row from being rewritten on the next run.
					msfgxml.TextMatrix(RowFOund, msfgxml.Cols - 3) = Trim(retn_val)
					msfgxml.TextMatrix(RowFOund, msfgxml.Cols - 2) = Trim(msfgxml.TextMatrix(RowFOund, msfgxml.Cols - 1))
					msfgxml.TextMatrix(RowFOund, msfgxml.Cols - 1) = ""
				End If
				' Checked for every row, edited or not, so earlier errors still count; an error on
				' a hidden row sets errIGNdone, which leads to regeneration below.
				If Not Trim(msfgxml.TextMatrix(RowFOund, msfgxml.Cols - 3)) = "" Then
					GotErr = True
					If (msfgxml.RowHeight(RowFOund) = 0) Then
						errIGNdone = True
					End If
				End If
			Next 
			' The ignore list is the text between "%S%<FORMNAME>%M%" and "%E%" in msfg1 cell
			' (5,17). Wrapping it in commas makes only whole ids match: "12,40" becomes ",12,40,",
			' so id "4" is not found.
			If errIGNdone = False Then
				FormName = get_FormName_ForWarningDeletion(CStr(FrmXML.Tag))
				CheckIgn_Err = ModProcessFormula.GetOrSetArgValue(UCase(msfg1.TextMatrix(5, 17)), "%S%" & UCase(FormName) & "%M%", "%E%", "", False, "")
				If CheckIgn_Err <> "" Then
					CheckIgn_Err = "," & CheckIgn_Err & ","
				End If
				' A hidden warning row whose id in column 25 is not on the ignore list means the
				' warnings are out of date.
				For RowFOund = 0 To msfgWarning.Rows - 1
					If msfgWarning.RowHeight(RowFOund) = 0 Then
						If InStr(1, CheckIgn_Err, "," & msfgWarning.TextMatrix(RowFOund, 25) & ",", CompareMethod.Text) = 0 Then
							FoundWarn = True
							Exit For
						End If
					End If
				Next 
			End If
			' In that case, GST first advances via picNext item 1, then the e-return is
			' regenerated and nothing is saved.
			If FoundWarn Or errIGNdone Then
				If GST_Software = 1 Then
					picNext_Click(picNext.Item(1), New System.EventArgs())
				End If
				
				ReGenerateEReturn()
				cmdProc.Enabled = True
				Exit Sub
			End If
			' Column 11 markers: "$%ERR$%" sets goFlg, and "$%IGN_ERR$%" sets IGNFlag only for ids
			' not on the ignore list; the loop stops once both are set. CheckIgn_Err is always
			' filled by this point, because the errIGNdone case has already exited.
			If msfgWarning.Cols > 0 And msfgWarning.Rows > 1 Then
				goFlg = False
				IGNFlag = False
				For RowFOund = 1 To msfgWarning.Rows - 1
					If InStr(1, UCase(Trim(msfgWarning.TextMatrix(RowFOund, 11))), "$%ERR$%") > 0 Then
						goFlg = True
						If IGNFlag Then
							Exit For
						End If
					ElseIf InStr(1, UCase(Trim(msfgWarning.TextMatrix(RowFOund, 11))), "$%IGN_ERR$%") > 0 Then 
						If InStr(1, CheckIgn_Err, "," & msfgWarning.TextMatrix(RowFOund, 25) & ",", CompareMethod.Text) = 0 Then
							IGNFlag = True
							If goFlg Then
								Exit For
							End If
						End If
					End If
				Next 
			End If
			
			' The max-occurrence check runs only when no row failed validation.
			If Not GotErr Then
				ModXML.Xml_MaxOcuurlimit_ErrChek(msfgxml, ITR3CD, GotErr, XmlBehaviour, "")
			End If
			
			' The prompt depends on the flags: errors with goFlg give 1369 (or 2218 when IGNFlag
			' is also set), errors with only IGNFlag give 2217, and errors alone give 470. Without
			' GotErr, the flags give 2036, 1368 or 2219 with the form name. Answering No cancels
			' in each case.
			If GotErr And goFlg Then
				If IGNFlag = False Then
					msg_no = "1369"
				Else
					msg_no = "2218"
				End If
				
				If MsgWelrezo(msg_no, "", "", "") = MsgBoxResult.No Then
					Cursor.Current = Cursors.Arrow
					
					' AvoidfrmActivated is raised while the report form is selected and closed,
					' and lowered before Close.
					If IsFormLoaded("frmReport", "") Then
						AvoidfrmActivated = 1
						If frmReport.IsHandleCreated = False Then
							frmReport.Select()
						End If
						AvoidfrmActivated = 0
						frmReport.Close()
					End If
					' Drops the remainder below a multiple of 15; for example, 37 becomes 30,
					' which keeps the xml_err_view \ 15 part tested later.
					xml_err_view = (xml_err_view \ 15) * 15
					
					If GST_Software = 1 Then
						GSTRreturnGridLoaded = 0 'grid is not loaded
					End If
					cmdProc.Enabled = True
					Exit Sub
				End If
			Else
				If GotErr And goFlg = False And IGNFlag Then
					If MsgWelrezo("2217", "", "", "") = MsgBoxResult.No Then
						Cursor.Current = Cursors.Arrow
						
						If IsFormLoaded("frmReport", "") Then
							AvoidfrmActivated = 1
							If frmReport.IsHandleCreated = False Then
								frmReport.Select()
							End If
							AvoidfrmActivated = 0
							frmReport.Close()
						End If
						xml_err_view = (xml_err_view \ 15) * 15
						
						If GST_Software = 1 Then
							GSTRreturnGridLoaded = 0 'grid is not loaded
						End If
						cmdProc.Enabled = True
						Exit Sub
					End If
				Else
					If GotErr And goFlg = False And IGNFlag = False Then
						If MsgWelrezo("470", "", "", "") = MsgBoxResult.No Then
							Cursor.Current = Cursors.Arrow
							
							If IsFormLoaded("frmReport", "") Then
								AvoidfrmActivated = 1
								If frmReport.IsHandleCreated = False Then
									frmReport.Select()
								End If
								AvoidfrmActivated = 0
								frmReport.Close()
							End If
							xml_err_view = (xml_err_view \ 15) * 15
							
							If GST_Software = 1 Then
								GSTRreturnGridLoaded = 0 'grid is not loaded
							End If
							cmdProc.Enabled = True
							Exit Sub
						End If
					Else
						' full_name is the tag without "FORM" for the listed forms; other tags get
						' "ITR-", so FORM3 shows as ITR-3.
						If goFlg Or IGNFlag Then
							If UCase(FrmXML.Tag) = "FORM10B" Then
								full_name = "10B"
							ElseIf UCase(FrmXML.Tag) = "FORM29B" Then 
								full_name = "29B"
							ElseIf UCase(FrmXML.Tag) = "FORM29C" Then 
								full_name = "29C"
							ElseIf InStr(1, "|FORM10BB|FORMGSTR1|FORMGSTR2|FORMGSTR3|FORMGSTR3B|FORMGSTR4|FORMGSTR5|FORMGSTR6|FORMGSTR7|FORMGSTR8|FORM29C|FORMGSTR1A|FORMGSTR9|FORMGSTR9A|FORMGSTR9C|FORMGSTRCMP|", "|" & Trim(FrmXML.Tag) & "|", CompareMethod.Text) > 0 Then 
								full_name = Replace(UCase(FrmXML.Tag), "FORM", "")
							ElseIf InStr(1, ",FORM3CD,FORMBA,FORM3CEB,FORMBB,FORMGSTR1,FORMGSTR2,FORMGSTR3,FORMGSTR4,FORMGSTR5,FORMGSTR6,FORMGSTR7,FORMGSTR8,FORMGSTR3B,FormGSTR1SUMMARY,FormGSTR2SUMMARY,FORMGSTRRETURNSTATUS,FORMGSTR2RETURNSTATUS,FORMGSTR4RETURNSTATUS,FORMGSTR9,FORMGSTR9A,FORMGSTR9C,FORMGSTR9SUMMARY,FORMGSTR9ASUMMARY,FORMGSTR4SUMMARY,FORMGSTR7RETURNSTATUS,FORMGSTRCMP,FORMGSTRCMPRETURNSTATUS,FORMGSTR9SUMMARY3B,", "," & UCase(FrmXML.Tag) & ",", CompareMethod.Text) > 0 Then 
								full_name = Replace(UCase(FrmXML.Tag), "FORM", "")
							Else
								full_name = Replace(UCase(FrmXML.Tag), "FORM", "ITR-")
							End If
							
							If IGNFlag And Not goFlg Then
								msg_no = "2036"
							ElseIf goFlg And Not IGNFlag Then
								msg_no = "1368"
							ElseIf goFlg And IGNFlag Then
								msg_no = "2219"
							End If
							
							If MsgWelrezo(msg_no, "FORM", full_name, "") = MsgBoxResult.No Then
								Cursor.Current = Cursors.Arrow
								
								If IsFormLoaded("frmReport", "") Then
									AvoidfrmActivated = 1
									If frmReport.IsHandleCreated = False Then
										frmReport.Select()
									End If
									AvoidfrmActivated = 0
									frmReport.Close()
								End If
								xml_err_view = (xml_err_view \ 15) * 15
								
								If GST_Software = 1 Then
									GSTRreturnGridLoaded = 0 'grid is not loaded
								End If
								cmdProc.Enabled = True
								Exit Sub
							End If
						End If
					End If
				End If
			End If
			
			' XmlErrOcc is only ever set here, never cleared, and is passed to XMLSave.
			If GotErr = True Then
				XmlErrOcc = True
			End If
			
			FrmXML.Visible = True
			GotErr = False
			Cursor.Current = Cursors.Arrow
			GotErr = False
			
			' For saving, an unignored ignorable error is treated the same as an error.
			If IGNFlag Then
				goFlg = True
			End If
			' Saves while FrmXML is visible, then hides it and clears the edit grid.
			ModXML.XMLSave(msfgxml, False, True, False, False, XmlErrOcc, ITR3CD, goFlg, XmlBehaviour, True)
			
			FrmXML.Visible = False
			
			ModXML.XML_clear_grid(msfgxml)
			
			Cursor.Current = Cursors.Arrow
			If GotErr Then
				XmlErrGridSet(0)
				If xml_err_view \ 15 = 1 Then
					lblErrWarningButton_Click(lblErrWarningButton.Item(0), New System.EventArgs())
					MsgWelrezo("472", "", "", "")
				End If
			End If
			xml_err_view = (xml_err_view \ 15) * 15 'Non of the error is shown wia warning grid, if F12-ReportERror is pressed.
			' The tooltip font goes back to 8 pt Microsoft Sans Serif once the XML form is hidden.
			If FrmXML.Visible = False Then
				lbltooltip.Font = Support.FontChangeSize(lbltooltip.Font, 8)
				pictooltip.Font = Support.FontChangeSize(pictooltip.Font, lbltooltip.Font.SizeInPoints)
				
				lbltooltip.Font = Support.FontChangeName(lbltooltip.Font, "Microsoft Sans Serif")
				pictooltip.Font = Support.FontChangeName(pictooltip.Font, lbltooltip.Font.Name)
			End If
			
			' Closes any open report form after a successful save, using the same
			' AvoidfrmActivated guard as the cancel paths.
			If IsFormLoaded("frmReport", "") Then
				AvoidfrmActivated = 1
				If frmReport.IsHandleCreated = False Then
					frmReport.Select()
				End If
				AvoidfrmActivated = 0
				frmReport.Close()
			End If
		Else
			' Paper mode reads the ignore list in the same way; no grid rows are edited or
			' validated here.
			FormName = get_FormName_ForWarningDeletion(CStr(FrmXML.Tag))
			CheckIgn_Err = ModProcessFormula.GetOrSetArgValue(UCase(msfg1.TextMatrix(5, 17)), "%S%" & UCase(FormName) & "%M%", "%E%", "", False, "")
			If CheckIgn_Err <> "" Then
				CheckIgn_Err = "," & CheckIgn_Err & ","
			End If
			For RowFOund = 0 To msfgWarning.Rows - 1
				If msfgWarning.RowHeight(RowFOund) = 0 Then
					If InStr(1, CheckIgn_Err, "," & msfgWarning.TextMatrix(RowFOund, 25) & ",", CompareMethod.Text) = 0 Then
						FoundWarn = True
						Exit For
					End If
				End If
			Next 
			' GST regenerates the paper return and stops; non-GST regenerates and then continues
			' to the checks below.
			If FoundWarn = True Then
				If GST_Software = 1 Then
					picNext_Click(picNext.Item(1), New System.EventArgs())
				End If
				
				ReGeneratePaperRetrun()
				If GST_Software = 1 Then
					cmdProc.Enabled = True
				End If
				If GST_Software = 1 Then
					Exit Sub
				End If
			End If
			' The same column 11 marker scan as in XML mode, but there is no GotErr, so the prompt
			' depends on the flags alone.
			If msfgWarning.Cols > 0 And msfgWarning.Rows > 1 Then
				goFlg = False 'flag varible for error
				IGNFlag = False 'flag varible for ign err
				For RowFOund = 1 To msfgWarning.Rows - 1
					If InStr(1, UCase(Trim(msfgWarning.TextMatrix(RowFOund, 11))), "$%ERR$%") > 0 Then
						goFlg = True 'Error is Present
						If IGNFlag = True Then
							Exit For
						End If
					ElseIf InStr(1, UCase(Trim(msfgWarning.TextMatrix(RowFOund, 11))), "$%IGN_ERR$%") > 0 Then 
						If InStr(1, CheckIgn_Err, "," & msfgWarning.TextMatrix(RowFOund, 25) & ",", CompareMethod.Text) = 0 Then
							IGNFlag = True
							If goFlg = True Then
								Exit For
							End If
						End If
					End If
				Next 
			End If
			If goFlg Or IGNFlag Then
				If UCase(FrmXML.Tag) = "FORM10B" Then
					full_name = "10B"
				ElseIf UCase(FrmXML.Tag) = "FORM29B" Then 
					full_name = "29B"
				ElseIf UCase(FrmXML.Tag) = "FORM29C" Then 
					full_name = "29C"
				ElseIf InStr(1, "|FORM10BB|FORMGSTR1|FORMGSTR2|FORMGSTR3|FORMGSTR3B|FORMGSTR4|FORMGSTR5|FORMGSTR6|FORMGSTR7|FORMGSTR8|FORM29C|FORMGSTR1A|FORMGSTR9|FORMGSTR9A|FORMGSTR9C|FORMGSTRCMP|", "|" & Trim(FrmXML.Tag) & "|", CompareMethod.Text) > 0 Then 
					full_name = Replace(UCase(FrmXML.Tag), "FORM", "")
				ElseIf InStr(1, ",FORM3CD,FORMBA,FORM3CEB,FORMBB,FORMGSTR1,FORMGSTR2,FORMGSTR3,FORMGSTR4,FORMGSTR5,FORMGSTR6,FORMGSTR7,FORMGSTR8,FORMGSTR3B,FormGSTR1SUMMARY,FormGSTR2SUMMARY,FORMGSTRRETURNSTATUS,FORMGSTR2RETURNSTATUS,FORMGSTR4RETURNSTATUS,FORMGSTR9,FORMGSTR9A,FORMGSTR9C,FORMGSTR9SUMMARY,FORMGSTR9ASUMMARY,FORMGSTR4SUMMARY,FORMGSTR7RETURNSTATUS,FORMGSTRCMP,FORMGSTRCMPRETURNSTATUS,FORMGSTR9SUMMARY3B,", "," & UCase(FrmXML.Tag) & ",", CompareMethod.Text) > 0 Then 
					full_name = Replace(UCase(FrmXML.Tag), "FORM", "")
				Else
					full_name = Replace(UCase(FrmXML.Tag), "FORM", "ITR-")
				End If
				
				If IGNFlag And Not goFlg Then
					msg_no = "2036"
				ElseIf goFlg And Not IGNFlag Then
					msg_no = "1368"
				ElseIf goFlg And IGNFlag Then
					msg_no = "2219"
				End If
				
				' No cancels and closes the report form; going on clears FORMGSTR3B_Ereturn.
				If MsgWelrezo(msg_no, "FORM", full_name, "") = MsgBoxResult.No Then
					
					If IsFormLoaded("frmReport", "") Then
						AvoidfrmActivated = 1
						If frmReport.IsHandleCreated = False Then
							frmReport.Select()
						End If
						AvoidfrmActivated = 0
						frmReport.Close()
					End If
					If GST_Software = 1 Then
						GSTRreturnGridLoaded = 0 'grid is not loaded
					End If
					cmdProc.Enabled = True
					Exit Sub
				End If
				FORMGSTR3B_Ereturn = ""
			End If
			
			FrmXML.Visible = False
			
			' Reopens the form view: named and listed forms go through OtherForms_showClick_event,
			' forms in the comma list through showClick_event with True and 1, and everything else
			' with False and 0.
			If UCase(FrmXML.Tag) = "FORM10B" Then
				OtherForms_showClick_event("FORM10B")
			ElseIf UCase(FrmXML.Tag) = "FORM29B" Then 
				OtherForms_showClick_event("FORM29B")
			ElseIf UCase(FrmXML.Tag) = "FORM29C" Then 
				OtherForms_showClick_event("FORM29C")
			ElseIf InStr(1, "|FORM10BB|FORMGSTR1|FORMGSTR2|FORMGSTR3|FORMGSTR3B|FORMGSTR4|FORMGSTR5|FORMGSTR6|FORMGSTR7|FORMGSTR8|FORM29C|FORMGSTR1A|FORMGSTR9|FORMGSTR9A|FORMGSTR9C|FORMGSTRCMP|", "|" & Trim(FrmXML.Tag) & "|", CompareMethod.Text) > 0 Then 
				OtherForms_showClick_event(UCase(FrmXML.Tag))
			ElseIf InStr(1, ",FORM3CD,FORMBA,FORM3CEB,FORMBB,FORMGSTR1,FORMGSTR2,FORMGSTR3,FORMGSTR4,FORMGSTR5,FORMGSTR6,FORMGSTR7,FORMGSTR8,FORMGSTR3B,FormGSTR1SUMMARY,FormGSTR2SUMMARY,FORMGSTRRETURNSTATUS,FORMGSTR2RETURNSTATUS,FORMGSTR4RETURNSTATUS,FORMGSTR9,FORMGSTR9A,FORMGSTR9C,FORMGSTR9SUMMARY,FORMGSTR9ASUMMARY,FORMGSTR4SUMMARY,FORMGSTR7RETURNSTATUS,FORMGSTRCMP,FORMGSTRCMPRETURNSTATUS,FORMGSTR9SUMMARY3B,", "," & UCase(FrmXML.Tag) & ",", CompareMethod.Text) > 0 Then 
				showClick_event(True, Form_E_or_Paper, 1, True, 0, False, "")
			Else
				showClick_event(False, Form_E_or_Paper, 0, True, 0, False, "")
			End If
			
			' The warning grid is cleared only after the view has been shown.
			ModXML.XML_clear_grid(msfgWarning)
			
			Cursor.Current = Cursors.Arrow
		End If
		' Both modes end here: the global flags decide whether to return to data entry or ITR, and
		' a non-blank GSTuploadDetails starts the upload.
		If BackTo_DataEntry Then
			BackToRespectiveDataEntry()
		End If
		If FromItr = 1 Then
			BackToITR()
		End If
		If Trim(GSTuploadDetails) <> "" Then
			GST_UploadProcess()
		End If
		If GST_Software = 1 Then
			GSTRreturnGridLoaded = 0 'grid is not loaded
		End If
		FSO = Nothing
		cmdProc.Enabled = True
		Exit Sub
' Logs the error description with the handler name and leaves all other state as it was.
L1: 
		
		cmdProc.Enabled = True
		msglog(Err.Description & Space(10) & "cmdProc", False, True)
	End Sub
	
End Class
