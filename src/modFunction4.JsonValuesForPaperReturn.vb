' Fills column 6 of the MDIItax.MSFGforms grid with values taken from a grid of JSON data rows,
' guided by a mapping grid (msfgxml) whose rows pair a label with a path and a code-conversion
' formula. GetValuesFromJSON_ForPaperReturn walks the mapping rows and matches each path against
' column 0 of the JSON grid. It finds the target form row through Searchlable_in_msfgforms and
' gets the value from GETVALFORMJSONFILE, which can translate codes through Return_CodeConval.
' Labels containing "R" are table rows: their values are "^"-joined lists, and rows that share a
' parent path are padded with "^" to the same length. loadjsondataDict is called before the walk,
' and jsdt is cleared after it.
Option Strict Off
Option Explicit On

Imports System.IO
Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports VB6 = Microsoft.VisualBasic.Compatibility
Imports System.Text

Partial Module modFunction4

	Private Sub GetValuesFromJSON_ForPaperReturn(ByVal WindowImportstartcol As Integer, ByRef msfgjsondatarows As AxwingridCAERPV1.Axwingrid, ByRef msfgxml As AxwingridCAERPV1.Axwingrid)
		Dim formsRownum As Integer
		On Error GoTo ErrHandler
		Dim findpath As Boolean
		
		Dim chkforrow As Boolean
		Dim lastrforvalue As Integer
		Dim Rownum, js_colindex, j As Integer
		Dim xmllable, XMLval, XMLIsRowKeyPath, ConFormula, PathCollec, lastRPath As String
		Dim pathColIndex, LabelColIndex, conformulacolindex As Integer
		
		' Column positions are found by header name in row 0 of the mapping grid. ConFormula
		' receives the PATH column, and the ConFormula column is read separately at the
		' GETVALFORMJSONFILE call.
		pathColIndex = ModProcessFormula.getcolnum("PATH", msfgxml, 0, "", False)
		LabelColIndex = ModProcessFormula.getcolnum("labels", msfgxml, 0, "", False)
		conformulacolindex = ModProcessFormula.getcolnum("ConFormula", msfgxml, 0, "", False)
		
		lastRPath = ""
		PathCollec = ""
		
		
		Call loadjsondataDict(msfgjsondatarows)
		
		
		For Rownum = 1 To msfgxml.Rows - 1
			If msfgxml.get_TextMatrix(Rownum, LabelColIndex) <> "" Then
				xmllable = msfgxml.get_TextMatrix(Rownum, LabelColIndex)
				ConFormula = msfgxml.get_TextMatrix(Rownum, pathColIndex)
				
				chkforrow = False
				' The test is case-insensitive, so any "R" or "r" in the label marks a table row.
				If VB.InStr(1, xmllable, "R", CompareMethod.Text) > 0 Then
					chkforrow = True
				End If
				
				findpath = False
				' After a match, js_colindex keeps the matching JSON row index and is passed on as
				' the value row.
				For js_colindex = 1 To msfgjsondatarows.Rows - 1
					If VB.UCase(VB.Trim(ConFormula)) = Trim(VB.UCase(msfgjsondatarows.get_TextMatrix(js_colindex, 0))) Then
						findpath = True
						Exit For
					End If
				Next 
				If findpath Then
					If Searchlable_in_msfgforms(xmllable, formsRownum) Then
						
						MDIItax.MSFGforms.set_TextMatrix(formsRownum, 1, xmllable)
						' The JSON values start at column 3. Column 2 of the form row supplies the
						' optional formula that selects columns.
						MDIItax.MSFGforms.set_TextMatrix(formsRownum, 6, GETVALFORMJSONFILE(MDIItax.MSFGforms.get_TextMatrix(formsRownum, 1), msfgjsondatarows, js_colindex, 3, msfgxml.get_TextMatrix(Rownum, conformulacolindex), MDIItax.MSFGforms.get_TextMatrix(formsRownum, 2)))
						
						If chkforrow Then
							
							' The parent path keeps everything up to and including the last
							' backslash, so "A\B\C" gives "A\B\". A path with no backslash gives
							' "".
							XMLIsRowKeyPath = VB.Mid(ConFormula, 1, InStrRev(ConFormula, "\"))
							' PathCollec grows as ",path,count,path,count". Each parent is
							' recorded once, with the column count from JSON column 2 of its first
							' matched row.
							If InStr(1, PathCollec & ",", "," & XMLIsRowKeyPath & ",", CompareMethod.Text) = 0 Then
								PathCollec = PathCollec & "," & XMLIsRowKeyPath & "," & msfgjsondatarows.get_TextMatrix(js_colindex, 2)
								' The parent was earlier seen only on rows with no JSON match. It
								' is removed from lastRPath, and those earlier rows are backfilled
								' now that the count is known.
								If InStr(1, "," & lastRPath & ",", "," & XMLIsRowKeyPath & ",", CompareMethod.Text) > 0 Then
									' Wrapping in commas and then collapsing ",," removes the
									' entry. For example, ",X\,Y\" without "X\" becomes ",,X\,Y\,"
									' then ",,Y\," then ",Y\,".
									lastRPath = Replace("," & lastRPath & ",", "," & XMLIsRowKeyPath & ",", ",", 1, -1, CompareMethod.Binary)
									lastRPath = Replace(lastRPath, ",,", ",", 1, -1, CompareMethod.Binary)
									' The count of "^" in the value just written is the number of
									' table columns. For example, "a^b^c^" gives 3.
									lastrforvalue = Len(MDIItax.MSFGforms.get_TextMatrix(formsRownum, 6)) - Len(Replace(MDIItax.MSFGforms.get_TextMatrix(formsRownum, 6), "^", "", 1, -1, CompareMethod.Binary))
									' The walk goes upward and skips rows whose label has no "R".
									' It stops at the first R-row under a different parent, so
									' only the contiguous block above is padded.
									For j = Rownum - 1 To 0 Step -1
										If InStr(1, msfgxml.get_TextMatrix(j, LabelColIndex), "R", CompareMethod.Text) > 0 Then
											XMLval = msfgxml.get_TextMatrix(j, pathColIndex)
											XMLval = VB.Mid(XMLval, 1, InStrRev(XMLval, "\"))
											If XMLval = XMLIsRowKeyPath Then
												xmllable = msfgxml.get_TextMatrix(j, LabelColIndex)
												If Searchlable_in_msfgforms(xmllable, formsRownum) Then
													MDIItax.MSFGforms.set_TextMatrix(formsRownum, 1, xmllable)
													MDIItax.MSFGforms.set_TextMatrix(formsRownum, 6, New String("^"c, lastrforvalue))
												End If
											Else
												Exit For
											End If
										End If
									Next
								End If
							End If
						End If
					End If
				Else
					
					' No JSON path matched. An R-row whose parent is already in PathCollec gets
					' padding of the recorded length. Otherwise the parent is held in lastRPath so
					' a later matched sibling can backfill it.
					If chkforrow Then
						
						XMLIsRowKeyPath = VB.Mid(ConFormula, 1, InStrRev(ConFormula, "\"))
						If InStr(1, PathCollec & ",", "," & XMLIsRowKeyPath & ",", CompareMethod.Text) > 0 Then
							If Searchlable_in_msfgforms(xmllable, formsRownum) Then
								' The text after the parent path token up to the next comma is its
								' recorded count. With ",A\B\,3" and "A\B\" this gives "3", so the
								' field is padded to "^^^". Appending a comma to PathCollec
								' guarantees a comma follows the last count.
								XMLval = Mid(PathCollec & ",", InStr(1, PathCollec & ",", "," & XMLIsRowKeyPath & ",", CompareMethod.Text) + Len("," & XMLIsRowKeyPath & ","))
								XMLval = Mid(XMLval, 1, InStr(1, XMLval, ",", CompareMethod.Text) - 1)
								MDIItax.MSFGforms.set_TextMatrix(formsRownum, 1, xmllable)
								' If the recorded count is empty or not numeric, Val gives 0 and
								' the field becomes an empty string.
								MDIItax.MSFGforms.set_TextMatrix(formsRownum, 6, New String("^"c, CInt(Val(XMLval))))
							End If
						Else
							If InStr(1, "," & lastRPath & ",", "," & XMLIsRowKeyPath & ",", CompareMethod.Text) = 0 Then
								lastRPath = lastRPath & "," & XMLIsRowKeyPath
							End If
						End If
					End If
				End If
			End If
		Next

		jsdt.Clear()
		Exit Sub
		
' Errors are logged and the walk stops. Form cells written before the failure keep their values.
ErrHandler: 
		Call msglog(Err.Description & Space(10) & "GetValuesFromJSON_ForPaperReturn", False, True)
	End Sub
	
	''' <summary>
	''' Returns True with Rownum set to the MSFGforms row whose column 1 holds the label. The
	''' dictionary is tried first, then a linear scan. Rownum stays -1 when nothing matches.
	''' </summary>
	Private Function Searchlable_in_msfgforms(ByVal Rlableval As String, ByRef Rownum As Integer) As Boolean
		Dim i As Integer
		On Error GoTo ErrHandler
		Dim tempstr As String
		
		Rownum = -1
		
		If readmsfgformsDictnry(Rlableval, i, "Searchlable_in_msfgforms") Then
			Rownum = i
			Searchlable_in_msfgforms = True
			Exit Function
		End If
		
		For i = 0 To MDIItax.MSFGforms.Rows - 1
			tempstr = UCase(Trim(MDIItax.MSFGforms.get_TextMatrix(i, 1)))
			' When column 1 contains "`LR`", only the text before it is compared. That comparison
			' uses the untrimmed label, unlike the plain comparison below.
			If InStr(1, tempstr, "`LR`", CompareMethod.Text) > 0 Then
				tempstr = Mid(tempstr, 1, InStr(1, tempstr, "`LR`", CompareMethod.Text) - 1)
				If tempstr = UCase(Rlableval) Then
					Rownum = i
					Searchlable_in_msfgforms = True
					Exit Function
				End If
			ElseIf tempstr = UCase(Trim(Rlableval)) Then 
				Searchlable_in_msfgforms = True
				Rownum = i
				Exit Function
			End If
		Next 
		
		Exit Function
ErrHandler: 
		Call msglog(Err.Description & Space(10) & "Searchlable_in_msfgforms", False, True)
	End Function
	
	''' <summary>
	''' Rownum is a JSON grid row. Column 2 of that row holds how many value columns follow
	''' val_startcol. A label without "R" yields one value, and a label with "R" yields every column
	''' joined with a trailing "^". If an error occurs, it is logged and the empty result set at the
	''' start is returned.
	''' </summary>
	Private Function GETVALFORMJSONFILE(ByVal lableval As String, ByVal msfgjsondatarows As AxwingridCAERPV1.Axwingrid, ByVal Rownum As Integer, ByVal val_startcol As Integer, ByVal CodeConformula As String, Optional ByVal GRforrmula As String = "") As String
		On Error GoTo ErrHandler
		
		Dim i As Integer
		Dim tempstr As String
		
		Dim returnval As String
		
		GETVALFORMJSONFILE = ""
		returnval = ""
		
		' A "-" in the conversion column means no code conversion.
		If CodeConformula = "-" Then
			CodeConformula = ""
		End If
		
		If InStr(1, lableval, "R", CompareMethod.Text) = 0 Then
			
			' With no formula or a zero count, the value is read straight from val_startcol.
			If GRforrmula = "" Or Val(msfgjsondatarows.get_TextMatrix(Rownum, 2)) = 0 Then 
				returnval = msfgjsondatarows.get_TextMatrix(Rownum, val_startcol)
				If returnval <> "" And CodeConformula <> "" Then
					returnval = Return_CodeConval(CodeConformula, returnval)
				End If
			Else
				
				Dim countResultvalue As Integer
				' For example, val_startcol 3 with a count of 2 gives an exclusive end of 5, so
				' columns 3 and 4 are tried.
				countResultvalue = CInt(val_startcol + CDbl(msfgjsondatarows.get_TextMatrix(Rownum, 2)))
				For i = val_startcol To countResultvalue - 1
					' The JSON grid's current column is moved to each candidate before the formula
					' is evaluated against frmmain.msfg1. The first column whose result is
					' non-blank supplies the value.
					msfgjsondatarows.Col = i
					If Trim(ModProcessFormula.get_result_from_formula(frmmain.msfg1, GRforrmula)) <> "" Then
						returnval = msfgjsondatarows.get_TextMatrix(Rownum, i)
						If returnval <> "" And CodeConformula <> "" Then
							returnval = Return_CodeConval(CodeConformula, returnval)
						End If
						Exit For
					End If
				Next 
			End If
		Else

			Dim TotalTableValue As Integer
			Dim sb As System.Text.StringBuilder
			TotalTableValue = CInt(val_startcol + CDbl(msfgjsondatarows.get_TextMatrix(Rownum, 2)))
			Dim size As Integer
			size = Len(msfgjsondatarows.get_TextMatrix(Rownum, val_startcol)) + 1

			sb = New StringBuilder()
			sb.EnsureCapacity(size * TotalTableValue)

			' Every column adds one "^", even when empty, so the number of "^" always equals the
			' count. For example, values a, "", c give "a^^c^".
			For i = val_startcol To TotalTableValue - 1

				tempstr = msfgjsondatarows.get_TextMatrix(Rownum, i)
				If GRforrmula <> "" Then
					msfgjsondatarows.Col = i
					' A column whose formula result is blank contributes an empty slot rather than
					' being skipped.
					If Trim(ModProcessFormula.get_result_from_formula(frmmain.msfg1, GRforrmula)) = "" Then
						tempstr = ""
					End If
				End If

				If tempstr <> "" And CodeConformula <> "" Then
					tempstr = Return_CodeConval(CodeConformula, tempstr)
				End If
				sb.Append(tempstr & "^")
			Next

			returnval = sb.ToString()

		End If

		Return returnval

ErrHandler:
		Call msglog(Err.Description & Space(10) & "GETVALFORMJSONFILE", False, True)
	End Function
	
	''' <summary>
	''' Translates a raw code into its list item for the description named in CodeConformula. An
	''' in-memory dictionary is tried first, then the XML_converter table. When the stored item is
	''' "*", the raw value itself is returned, and no match gives "".
	''' </summary>
	Private Function Return_CodeConval(ByVal CodeConformula As String, ByVal xml_value As String) As String
		On Error GoTo ErrHandler
		
		Dim monthkey, monthqry As String
		Dim rs As ADODB.Recordset
		Dim strsql As String
		Dim listval As String
		Dim CodeDesc As String
		
		listval = ""
		monthkey = ""
		' monthkey is passed in and later used as the third part of a dictionary key. A blank
		' monthqry means no month condition.
		monthqry = modFunction3.returnmonth_qry_forxmlconverter(monthkey)
		
		If InStr(1, CodeConformula, "[CODECON(", CompareMethod.Text) > 0 Then
			' Extracts the text between "(" and the first comma. For example, "[CODECON(State,1)]"
			' gives "State".
			CodeDesc = Mid(CodeConformula, InStr(1, CodeConformula, "(") + 1, InStr(1, CodeConformula, ",") - InStr(1, CodeConformula, "(") - 1)
		Else
			CodeDesc = CodeConformula
		End If
		
		' The dictionary is used only for ay_First_part of 2023 or later, or 2022 or later when
		' GST_Software is non-zero. The month-specific key is tried before the general one.
		If filemodule.ay_First_part >= 2023 OrElse (filemodule.GST_Software <> 0 AndAlso filemodule.ay_First_part >= 2022) Then
			If Trim(monthqry) = "" Then
				If modFunction3.readXMLListDictnry(Trim(CodeDesc) & "|" & Trim(xml_value), listval, "Return_CodeConval") Then
					If listval = "*" Then
						listval = xml_value
					End If
					Return listval
				End If
			Else
				If modFunction3.readXMLListDictnry(Trim(CodeDesc) & "|" & Trim(xml_value) & "|" & monthkey, listval, "Return_CodeConval") Then
					If listval = "*" Then
						listval = xml_value
					End If
					Return listval
				End If
				If modFunction3.readXMLListDictnry(Trim(CodeDesc) & "|" & Trim(xml_value), listval, "Return_CodeConval") Then
					If listval = "*" Then
						listval = xml_value
					End If
					Return listval
				End If
			End If
		End If
		
		rs = New ADODB.Recordset
		If filemodule.GST_Software = 1 And modFunction2.useoRsGlob = 1 Then
			' The shared recordset is opened once with a client cursor, so later calls only change
			' its Filter. The month condition is fixed by whichever call opens it.
			If ModXML.oRsGlob.State = ADODB.ObjectStateEnum.adStateClosed Then
				ModXML.oRsGlob.CursorLocation = ADODB.CursorLocationEnum.adUseClient
				strsql = "Select * from XML_converter"
				If Trim(monthqry) <> "" Then
					strsql = strsql & " where" & monthqry
				End If
				ModXML.oRsGlob.Open(strsql, filemodule.ConOtherAY, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly, ADODB.CommandTypeEnum.adCmdText)
			End If
			' Single quotes are doubled so that values containing apostrophes do not break the
			' filter expression.
			ModXML.oRsGlob.Filter = "code='" & Replace(xml_value, "'", "''") & "' and Description = '" & Replace(Trim(CodeDesc), "'", "''") & "'"
			If Not ModXML.oRsGlob.EOF Then
				If Not IsDBNull(ModXML.oRsGlob.Fields("List_Items").Value) AndAlso ModXML.oRsGlob.Fields("List_Items").Value = "*" Then
					listval = xml_value
				Else
					listval = If(IsDBNull(ModXML.oRsGlob.Fields("List_Items").Value), "", CStr(ModXML.oRsGlob.Fields("List_Items").Value))
				End If
			End If
			Return listval
		End If
		
		' The description is compared after uppercasing and trimming on both sides, while the code
		' must match exactly.
		strsql = "select List_Items from xml_converter where code = '" & Replace(xml_value, "'", "''") & "' and ucase(trim(Description))='" & Replace(UCase(Trim(CodeDesc)), "'", "''") & "'"
		If Trim(monthqry) <> "" Then
			strsql = strsql & " and" & monthqry
		End If
		rs.Open(strsql, filemodule.ConOtherAY, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly, ADODB.CommandTypeEnum.adCmdText)
		listval = ""
		If Not rs.EOF Then
			If Not IsDBNull(rs.Fields("List_Items").Value) AndAlso rs.Fields("List_Items").Value = "*" Then
				listval = xml_value
			Else
				listval = If(IsDBNull(rs.Fields("List_Items").Value), "", CStr(rs.Fields("List_Items").Value))
			End If
			rs.MoveNext()
		End If
		rs.Close()
		rs = Nothing
		Return listval
		
ErrHandler:
		Call msglog(Err.Description & Space(10) & "Return_CodeConval", False, True)
		Call modFunction3.close_recordsetcommon(rs, 0, 0, True)
	End Function

End Module
