' Two routines live here. AddAndcopyRows grows a grid by repeating one block of rows and tags each
' repeat in column 28. Ereturn_Formname_Save works out which form is being uploaded: for flag 4 it
' reads the name from frmmain.FrmXML.Tag, and for flag 3 it evaluates a formula on frmmain.msfg1.
' It then stores File_Path in xml_file_path and chooses a hand-off based on whether
' ChkCAaddedToForm accepts that name. Both routines send errors to msglog instead of raising them.
Partial Module ModXML

	Private Sub AddAndcopyRows(ByRef msfgxml As AxwingridCAERPV1.Axwingrid, ByRef copystartRow As Integer,
				  ByRef copyEndRow As Integer, ByRef copycount As Integer, ByRef ValidcolVal As String)
		' by this technique we are copying according to current group hence if 10 rows repeating in lhs by 25 time so it is possible by this technique
		On Error GoTo L1

		Dim rowI, multipleI, colI, NowRow As Integer

		' Adds room for copycount−1 more copies of the block; rows 5 to 14 with copycount 25 adds
		' 10×24 = 240 rows.
		msfgxml.Rows = msfgxml.Rows + (copyEndRow - copystartRow + 1) * (copycount - 1)

		' Copies are written one after another, starting on the row right after copyEndRow.
		NowRow = copyEndRow
		For multipleI = 2 To copycount
			For rowI = copystartRow To copyEndRow
				NowRow = NowRow + 1

				For colI = 0 To msfgxml.Cols - 1
					msfgxml.set_TextMatrix(NowRow, colI, msfgxml.get_TextMatrix(rowI, colI))
				Next

				' The original block keeps its column 28 value. Each copy gets a suffix, so "A"
				' becomes "A-2" in the second block and "A-3" in the third.
				msfgxml.set_TextMatrix(NowRow, 28, msfgxml.get_TextMatrix(NowRow, 28) & "-" & CStr(multipleI))
			Next
		Next
		Exit Sub

L1:
		msglog(Err.Description & Space(10) & "AddAndcopyRows", False, True)
	End Sub

	Public Function Ereturn_Formname_Save(ByVal specialXMLflagval As Byte, ByVal File_Path As String) As Boolean
		On Error GoTo L1
		Dim TempConfirmfornameUpload As String = ""
		If specialXMLflagval = 4 Then 'others form
			If UCase(frmmain.FrmXML.Tag) = "FORM29B" Then
				TempConfirmfornameUpload = UCase(frmmain.FrmXML.Tag)
				If BlockOnlineFeatures("OTHERS_ERETURN_UPLOAD_form29B", "") Then Exit Function
				' The flag is 1 only while FormNametoUpload is being assigned and is reset to 0
				' straight after.
				Avoidformloadforvarref = 1
				frmEreturnSubmit.FormNametoUpload = UCase(frmmain.FrmXML.Tag)
				Avoidformloadforvarref = 0
			ElseIf UCase(frmmain.FrmXML.Tag) = "FORM10B" Then
				TempConfirmfornameUpload = UCase(frmmain.FrmXML.Tag)
				If BlockOnlineFeatures("OTHERS_ERETURN_UPLOAD_form10B", "") Then Exit Function
				Avoidformloadforvarref = 1
				frmEreturnSubmit.FormNametoUpload = UCase(frmmain.FrmXML.Tag)
				Avoidformloadforvarref = 0
			ElseIf UCase(frmmain.FrmXML.Tag) = "FORM3CEB" Then
				TempConfirmfornameUpload = UCase(frmmain.FrmXML.Tag)
				If BlockOnlineFeatures("OTHERS_ERETURN_UPLOAD_form3CEB", "") Then Exit Function
				Avoidformloadforvarref = 1
				frmEreturnSubmit.FormNametoUpload = UCase(frmmain.FrmXML.Tag)
				Avoidformloadforvarref = 0
			ElseIf UCase(frmmain.FrmXML.Tag) = "FORMBB" Then
				If BlockOnlineFeatures("OTHERS_ERETURN_UPLOAD_FORMBB", "") Then Exit Function
				Avoidformloadforvarref = 1
				frmEreturnSubmit.FormNametoUpload = UCase(frmmain.FrmXML.Tag)
				Avoidformloadforvarref = 0
			Else
				' Wrapping the tag in pipes means only whole names match, so FORMGSTR9 cannot
				' match inside FORMGSTR9A. Text comparison ignores case. A tag that is not in the
				' list leaves the name empty.
				If InStr(1, "|FORM10BB|FORMGSTR1|FORMGSTR2|FORMGSTR3|FORMGSTR3B|FORMGSTR4|FORMGSTR5|FORMGSTR6|FORMGSTR7|FORMGSTR8|FORM29C|FORMGSTR1A|FORMGSTR9|FORMGSTR9A|FORMGSTR9C|FORMGSTRCMP|", "|" & Trim(frmmain.FrmXML.Tag) & "|", CompareMethod.Text) > 0 Then
					'automatically made upper case
					TempConfirmfornameUpload = UCase(frmmain.FrmXML.Tag)
					If BlockOnlineFeatures("OTHERS_ERETURN_UPLOAD_" & UCase(Trim(CType(frmmain.FrmXML.Tag, String))), "") Then Exit Function
					Avoidformloadforvarref = 1
					frmEreturnSubmit.FormNametoUpload = UCase(frmmain.FrmXML.Tag)
					Avoidformloadforvarref = 0
				End If

			End If
		ElseIf specialXMLflagval = 3 Then
			TempConfirmfornameUpload = "FORM" & get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("3CDEnteredForm", ""))
		End If
		' Stored before any of the hand-offs below.
		xml_file_path = File_Path
		If specialXMLflagval = 4 Then
			If UCase(frmmain.FrmXML.Tag) = "FORMBB" Then
				frmmain.SetXmlTaskAndShow("FORMBB_ERETURN_UPLOAD", "")
				Exit Function
			End If
		End If
		If ChkCAaddedToForm(TempConfirmfornameUpload) = True Then
			'only ca signed continue the upload part here
			If specialXMLflagval = 3 Then 'check for the 3cd fast form signin  by chrome plugin
				If online_feature_in_chrome("3CD_ERETURN_UPLOAD") = True Then
					Exit Function
				End If
			ElseIf specialXMLflagval = 4 Then ' this condition is for others forms 29b,10b,3ceb
				' FORM29B before 2017 and FORM29C in 2016 go to their own online form tasks
				' instead of the general upload.
				If (UCase(frmmain.FrmXML.Tag) = "FORM29B") And (ay_First_part < 2017) Then
					frmmain.SetXmlTaskAndShow("FORM_29B_ONLINE_FORM", "")
					Exit Function
				ElseIf (UCase(frmmain.FrmXML.Tag) = "FORM29C") And (ay_First_part = 2016) Then
					frmmain.SetXmlTaskAndShow("FORM_29C_ONLINE_FORM", "")
					Exit Function
				End If

				If online_feature_in_chrome("OTHERS_ERETURN_UPLOAD") = True Then
					Exit Function
				End If
			End If
		Else 'if the CA is not signed for this form then display the normal xml form
			If specialXMLflagval = 4 Then
				If online_feature_in_chrome("DIS_ENGAGE_CA_OTHERS") = True Then
					Exit Function
				End If
			ElseIf specialXMLflagval = 3 Then
				If online_feature_in_chrome("DIS_ENGAGE_CA_3CD") = True Then
					Exit Function
				End If
			End If
		End If

		Exit Function
' Any runtime error in the steps above ends up here and is logged with the routine's name.
L1:
		msglog(Err.Description & Space(10) & "Ereturn_Formname_Save", False, True)
	End Function

End Module
