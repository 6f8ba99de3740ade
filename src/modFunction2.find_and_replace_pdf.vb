' Fills a copy of a PDF form template with values from the forms grid and opens it. Layout
' settings for each field are read from a database table into nine columns appended to the grid.
' Each field's value is turned into PDF text-drawing operators, collected in a temporary
' four-column "bytegrid" keyed by PDF object number. A companion obj_*.txt descriptor then says
' how to splice those streams onto the end of the copied file as new object versions, followed by
' a new cross-reference section and trailer. The bytegrid must be fully built before the
' descriptor pass, and fopen2 tracks whichever file is open so the error handler can close it.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports VB = Microsoft.VisualBasic
Partial Module modFunction2
	
	
	''' <summary>
	''' MSFGforms is checked for the row limit and receives the nine layout columns; filename is the
	''' template PDF, which is only copied and never written; form_name selects the layout rows and
	''' is passed to messages.
	''' </summary>
	Sub find_and_replace_pdf(ByRef MSFGforms As AxwingridCAERPV1.Axwingrid, ByVal form_name As String, ByVal filename As String, Optional ByRef form1_flag As Boolean = False)
		
		'-------Find and Replace pdf form is used by three department
		'-------Income tax
		'-------Comon Function(Pdf form named setup on prg)
		'-------Sales Tax
		'-------Fare Party(Social Service)
		
		On Error GoTo error_label
		
		Dim m_val As Integer
		Dim temp_1() As Byte
		
		Dim myrow As Integer
		
		Dim strone_temp As String
		
		Dim strPath As String
		
		' Handles the temp-folder lookup, folder creation, existence checks, the template copy and
		' the final cleanup of old output files.
		Dim pdffile As New Scripting.FileSystemObject
		
		
		Dim pdf_file_len As Integer
		
		Dim fopen_1 As Integer
		
		Dim temp_pdf_grid As AxwingridCAERPV1.Axwingrid
		Dim fopen2 As Integer
		
		Dim crosspage As Double
		Dim i As Integer
		Dim j As Integer
		Dim fromval As Integer
		Dim toval As Integer
		Dim xlimt As Integer
		Dim ylimt As Integer
		Dim limit1 As Integer
		Dim l_flen As Integer
		Dim fromvalxdis As Integer
		
		
		Dim objname As String
		Dim objfile As Integer
		
		' Fixed 11-element record buffer for the descriptor file: element 0 is the record kind
		' (TEXT or TRAILER), 1 an object number, 2 the key looked up in bytegrid, 3 a template
		' body and 4 a base length.
		Dim temp_array(10) As String
		Dim obj_array() As String
		Dim temp_6() As String
		Dim temp_7() As String
		Dim arrx() As String
		Dim arrytext() As String
		
		Dim pagedetail As Double
		Dim temp_crosspage As Double
		Dim pageinfo_old As Double
		Dim pageinfo_new As String
		Dim l As Byte
		Dim Onetimetext As String
		Dim strone_temp_3 As String
		Dim extra_obj As String
		
		Dim strone_temp_4 As String
		Dim str_font As String
		Dim str_fsize As String
		Dim notruncate As Boolean
		Dim rsForms As ADODB.Recordset
		Dim lefttorightcol As Byte
		Dim lengthcol As Byte
		Dim fontcol As Byte
		Dim fsizecol As Byte
		Dim continuouscol As Byte
		Dim xleft As Byte
		Dim ytop As Byte
		Dim xdistance As Byte
		
		
		Dim forms_table As String
		Dim objcol As Byte
		Dim pdfrowcount As Integer
		Dim del_pdfrow As String
        Dim cp As Integer
		Dim pdf_grid_dis As String
		Dim strformula As String
		
		
		' extra_obj is appended in the TRAILER step only if it is non-blank after DeletePdfPage;
		' del_pdfrow accumulates the xref entries for every object appended.
		extra_obj = ""
		del_pdfrow = ""
		
		
		'------check for a grid flexrow limit 4069-----
		If CheckForFlexRowsLimt(MSFGforms, form_name) = False Then
			Exit Sub
		End If
		
		'add columns into grid
		MSFGforms.Cols = MSFGforms.Cols + 9
		
		' The indexes are taken from the new column count, so the nine columns run left-to-right
		' as listed; they are Byte variables, so a grid wider than 255 columns would overflow into
		' error_label.
		lefttorightcol = MSFGforms.Cols - 9
		continuouscol = MSFGforms.Cols - 8
		lengthcol = MSFGforms.Cols - 7
		xleft = MSFGforms.Cols - 6
		ytop = MSFGforms.Cols - 5
		xdistance = MSFGforms.Cols - 4
		objcol = MSFGforms.Cols - 3
		fontcol = MSFGforms.Cols - 2
		fsizecol = MSFGforms.Cols - 1
		
		forms_table = frmforms_table_get("PDFFILE", False)
		rsForms = New ADODB.Recordset
		rsForms.CursorLocation = ADODB.CursorLocationEnum.adUseClient
		' Form names are stored comma-delimited in the forms column, so searching for ",name,"
		' matches whole names only; quotes are doubled so a name containing an apostrophe cannot
		' break the SQL literal.
		rsForms.Open("select * from " & forms_table & " where instr(1,forms,'," & Replace(form_name, "'", "''") & ",')>0", ConOtherAY, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly, 1)
		
		If rsForms.BOF = False And rsForms.EOF = False Then
			rsForms.MoveFirst()
		End If
		
		While rsForms.EOF = False
			
			'put forms info to grid
			myrow = getrownum(rsForms.Fields("label2d").Value, 1, MSFGforms, 1)
			
			
			' getrownum returns -1 when no grid row has label2d in column 1, so layout rows for
			' fields absent from the grid are skipped.
			If myrow <> -1 Then
				If IsDBNull(rsForms.Fields("LefttoRight").Value) = False Then
					MSFGforms.set_TextMatrix(myrow, lefttorightcol, rsForms.Fields("LefttoRight").Value)
				End If
				
				If IsDbNull(rsForms.Fields("Continuous").Value) = False Then
					MSFGforms.set_TextMatrix(myrow, continuouscol, rsForms.Fields("Continuous").Value)
				End If
				
				If IsDbNull(rsForms.Fields("Length").Value) = False Then
					MSFGforms.set_TextMatrix(myrow, lengthcol, rsForms.Fields("Length").Value)
				End If
				
				If IsDbNull(rsForms.Fields("x_left").Value) = False Then
					MSFGforms.set_TextMatrix(myrow, xleft, rsForms.Fields("x_left").Value)
				End If
				
				If IsDbNull(rsForms.Fields("y_top").Value) = False Then
					MSFGforms.set_TextMatrix(myrow, ytop, rsForms.Fields("y_top").Value)
				End If
				
				If IsDbNull(rsForms.Fields("X_distance").Value) = False Then
					MSFGforms.set_TextMatrix(myrow, xdistance, rsForms.Fields("X_distance").Value)
				End If
				
				If IsDbNull(rsForms.Fields("obj").Value) = False Then
					MSFGforms.set_TextMatrix(myrow, objcol, rsForms.Fields("obj").Value)
				End If
				
				If IsDbNull(rsForms.Fields("Font").Value) = False Then
					MSFGforms.set_TextMatrix(myrow, fontcol, rsForms.Fields("Font").Value)
				End If
                If IsDBNull(rsForms.Fields("size_font").Value) = False Then
                    MSFGforms.set_TextMatrix(myrow, fsizecol, rsForms.Fields("size_font").Value)
                End If
                Dim tmpstring As String
				' Column 7 holds the value to print; parentheses and backslashes delimit and
				' escape PDF string literals, so leaving them would break the "( ) Tj" operators
				' built later.
				tmpstring = MSFGforms.get_TextMatrix(myrow, 7)
				tmpstring = Replace(tmpstring, "(", "[")
				tmpstring = Replace(tmpstring, ")", "]")
				tmpstring = Replace(tmpstring, "\", "/")
				MSFGforms.set_TextMatrix(myrow, 7, tmpstring)
				
			End If
			
			rsForms.MoveNext()
			' Resetting to 0 at Maximum makes the bar wrap instead of being pushed past its limit.
			If frmReport.pbar_frm1.Item(1).Value >= frmReport.pbar_frm1.Item(1).Maximum Then
				frmReport.pbar_frm1.Item(1).Value = 0
			End If
			frmReport.pbar_frm1.Item(1).Value = frmReport.pbar_frm1.Item(1).Value + 1
			
		End While
		rsForms.Close()
		
		''find a windows path for pdffile
		strPath = pdffile.GetSpecialFolder(2).Path
		
		'---- add pdf folder in temporary folder--'
		
		If pdffile.FolderExists(strPath & "\win") = False Then
			' Output goes to win\Tax under the system temporary folder; both levels are created on
			' demand.
			pdffile.CreateFolder(strPath & "\win")
		End If
		
		If pdffile.FolderExists(strPath & "\win\Tax") = False Then
			pdffile.CreateFolder(strPath & "\win\Tax")
		End If
		
		'-----
		
		
		strPath = strPath & "\win\tax"
		
		'-------------------------------------------------------new pdf_rtn file
		
		strone_temp = strPath & "\" & frmforms_form_name & Space(1) & VB.Format(Now, "ddMMMyyyy hh-mm-ss") & ".pdf"
		
		' The name has one-second resolution, so if a file from the same second exists this loops
		' until the clock moves to a new second.
		While pdffile.FileExists(strone_temp)
			strone_temp = strPath & "\" & frmforms_form_name & Space(1) & VB.Format(Now, "ddMMMyyyy hh-mm-ss") & ".pdf"
		End While
		
		' All edits are made on this copy, leaving the template untouched.
		pdffile.CopyFile(filename, strone_temp, True)
		
		'------------------------------------------------delete extra page-----------------------------
		
		DeletePdfPage(MSFGforms, form_name, strone_temp, strPath, extra_obj)
		
		
		'-------------------------------------------delete extra page end here--------------------------
		
		'---- pdf file reading
		
		ReDim temp_1(CInt(FileLen(strone_temp)) - 1)
		
		' temp_1 is sized to the whole file, so one FileGet reads every byte; later steps only
		' append to it.
		fopen_1 = FreeFile()
		FileOpen(fopen_1, strone_temp, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)
		
		' fopen2 mirrors the open handle and is reset to 0 after closing, so error_label closes a
		' file only while one is actually open.
		fopen2 = fopen_1
		FileGet(fopen_1, temp_1)
		
		FileClose(fopen_1)
		
		fopen2 = 0
		
		
		' -------------------- Creating byte grid ----------------------------------
		
		If addGridControl(frmmain, "bytegrid") = False Then
			
			msglog("addGridControl Error" & Space(10) & "find_and_replace_pdf", False, True)
			Exit Sub
			
		End If
		
		' bytegrid columns: 0 object number, 1 accumulated content-stream text, 2 and 3 the font
		' and size most recently written into that stream.
		CObj(frmmain.Controls("bytegrid")).cols = 4
		
		
		' Only rows with an object number in objcol produce output.
		For i = 0 To MDIItax.MSFGforms.Rows - 1
			
			If MDIItax.MSFGforms.get_TextMatrix(i, objcol) <> "" Then
				' A trailing "^" would otherwise create an empty last value in the split below.
				If Right(MDIItax.MSFGforms.get_TextMatrix(i, 7), 1) = "^" Then
					MDIItax.MSFGforms.set_TextMatrix(i, 7, Mid(MDIItax.MSFGforms.get_TextMatrix(i, 7), 1, Len(MDIItax.MSFGforms.get_TextMatrix(i, 7)) - 1))
				End If
				
				
				' it treate the |1#elss|2#1000|
				
				obj_array = Split(MDIItax.MSFGforms.get_TextMatrix(i, objcol), "#")
				
				If MDIItax.MSFGforms.get_TextMatrix(i, objcol) = "" Then
					fromval = -1
				Else
					' fromval is the last index of the object list; -1 when blank so no positions
					' are produced.
					fromval = UBound(obj_array)
				End If
				
				
				'' it treate the 80^70^60^50^10 etc.
				
				temp_6 = Split(MDIItax.MSFGforms.get_TextMatrix(i, 7), "^")
				
				If MDIItax.MSFGforms.get_TextMatrix(i, 7) = "" Then
					toval = -1
				Else
					toval = UBound(temp_6)
				End If
				
				arrx = Split(MDIItax.MSFGforms.get_TextMatrix(i, xleft), "#")
				If MDIItax.MSFGforms.get_TextMatrix(i, xleft) = "" Then
					xlimt = -1
				Else
					xlimt = UBound(arrx)
				End If
				
				
				'---- arraytext keep the y coordinates of fields seprated by #------
				arrytext = Split(MDIItax.MSFGforms.get_TextMatrix(i, ytop), "#")
				
				If MDIItax.MSFGforms.get_TextMatrix(i, ytop) = "" Then
					ylimt = -1
				Else
					ylimt = UBound(arrytext)
				End If
				
				' Positions are paired by index across objects, values, x and y, so only
				' min(fromval, toval)+1 pairs are drawn; when there are more values than objects,
				' l is set so a message is logged after the file opens.
				If toval > fromval Then
					'-------------------heare check  limit of number of rows
					limit1 = fromval
					
					l = 1
				Else
					limit1 = toval
				End If
				
				notruncate = False
				
				' A "C" in column 4 turns over-length values into an error instead of silent
				' truncation.
				If UCase(Trim(MDIItax.MSFGforms.get_TextMatrix(i, 4))) = "C" Then
					notruncate = True
				End If
				
				
				' Each stream segment starts with "/font size Tf" and "0 g" (black fill); without
				' font settings Helv 9 is used.
				If MDIItax.MSFGforms.get_TextMatrix(i, fontcol) <> "" Or MDIItax.MSFGforms.get_TextMatrix(i, fsizecol) <> "" Then
					str_font = MDIItax.MSFGforms.get_TextMatrix(i, fontcol)
					str_fsize = MDIItax.MSFGforms.get_TextMatrix(i, fsizecol)
					strone_temp_4 = "/" & MDIItax.MSFGforms.get_TextMatrix(i, fontcol) & " " & MDIItax.MSFGforms.get_TextMatrix(i, fsizecol) & " Tf" & vbLf & "0 g" & vbLf
					
				Else
					str_font = "Helv"
					str_fsize = "9"
					strone_temp_4 = "/Helv 9 Tf" & vbLf & "0 g" & vbLf
				End If
				
				
				'' it treate the 80^70^60^50^|10| etc.
				
				temp_7 = Split(MDIItax.MSFGforms.get_TextMatrix(i, xdistance), "|")
				
				If MDIItax.MSFGforms.get_TextMatrix(i, xdistance) = "" Then
					fromvalxdis = -1
				Else
					fromvalxdis = UBound(temp_7)
				End If
				
				
				
				For m_val = 0 To limit1
					
					pdf_grid_dis = ""
					
					'--------- checking for condition |1#abc|2#xyz
					If Trim(MDIItax.MSFGforms.get_TextMatrix(i, xdistance)) <> "" Then
						If (InStr(1, MDIItax.MSFGforms.get_TextMatrix(i, xdistance), "|")) > 0 Then
							' The spacing column can vary per position as "start#step" pairs
							' separated by "|"; scanning from the last pair picks the last pair
							' whose start is at most the 1-based position. With "1#12|5#14",
							' position 3 gets 12 and position 5 gets 14; a pair without "#" is
							' used as is.
							For j = fromvalxdis To 0 Step -1
								If InStr(1, temp_7(j), "#") > 0 Then
									If (m_val + 1) >= Val(Mid(temp_7(j), 1, InStr(1, temp_7(j), "#") - 1)) Then
										pdf_grid_dis = Mid(temp_7(j), InStr(1, temp_7(j), "#") + 1)
										Exit For
									End If
								Else
									pdf_grid_dis = temp_7(j)
									Exit For
								End If
							Next 
						Else
							pdf_grid_dis = temp_7(0)
						End If
					End If
					
					' Blank values draw nothing, but their position is still consumed.
					pageinfo_new = temp_6(m_val)
					
					If Trim(pageinfo_new) <> "" Then
						' When the value is longer than the Length column, it is either rejected
						' (notruncate) or cut to that length.
						If Len(pageinfo_new) > Val(MDIItax.MSFGforms.get_TextMatrix(i, lengthcol)) Then
							If notruncate = True Then
								frmReport.Visible = False
								MDIItax.Select()
								
								MsgWelrezo("824", "form_name", form_name, "")
								frmmain.Controls.Remove(frmmain.Controls("bytegrid"))
								Erase obj_array
								Erase temp_6
								Erase arrx
								Erase arrytext
								Exit Sub
							Else
								'length of field whens length is exceed form length
								l_flen = Val(MDIItax.MSFGforms.get_TextMatrix(i, lengthcol))
							End If
						Else
							' Otherwise the whole value is drawn, one character per box.
							l_flen = Len(pageinfo_new)
						End If
						
						
						'----------------------------------------------------------------------------------------------------
						
						
						strone_temp_3 = ""
						' "Tm" places the first character at x,y; each following character is
						' offset by the spacing with "Td". With "NO", characters are emitted from
						' last to first, so "1234" draws 4, then 3, 2, 1.
						If UCase(Trim(MDIItax.MSFGforms.get_TextMatrix(i, lefttorightcol))) = "NO" Then
							
							strone_temp_3 = "1 0 0 1 " & arrx(m_val) & " " & arrytext(m_val) & " Tm" & vbLf & "(" & Mid(pageinfo_new, l_flen, 1) & ") Tj " & vbLf
							For pagedetail = l_flen - 1 To 1 Step -1
								strone_temp_3 = strone_temp_3 & pdf_grid_dis & " 0 Td" & vbLf & "(" & Mid(pageinfo_new, pagedetail, 1) & ") Tj" & vbLf
							Next 
						Else
							
							' Left-to-right: first character at x,y, then characters 2 through
							' l_flen each after one spacing step.
							strone_temp_3 = "1 0 0 1 " & arrx(m_val) & " " & arrytext(m_val) & " Tm" & vbLf & "(" & Mid(pageinfo_new, 1, 1) & ") Tj " & vbLf
							
							For pagedetail = 2 To l_flen
								strone_temp_3 = strone_temp_3 & pdf_grid_dis & " 0 Td" & vbLf & "(" & Mid(pageinfo_new, pagedetail, 1) & ") Tj" & vbLf
							Next 
						End If
						
						temp_pdf_grid = frmmain.Controls("bytegrid")
						
                        ' An empty grid needs its own branch because the search loop below would
                        ' not run at all.
                        If CObj(frmmain.Controls("bytegrid")).rows = 0 Then
                            temp_pdf_grid.Rows = temp_pdf_grid.Rows + 1
                            
                            temp_pdf_grid.set_TextMatrix(temp_pdf_grid.Rows - 1, 0, obj_array(m_val))
                            temp_pdf_grid.set_TextMatrix(temp_pdf_grid.Rows - 1, 1, strone_temp_4 & strone_temp_3)
                            temp_pdf_grid.set_TextMatrix(temp_pdf_grid.Rows - 1, 2, str_font)
                            temp_pdf_grid.set_TextMatrix(temp_pdf_grid.Rows - 1, 3, str_fsize)
                            
                        Else
                            
                            ' Finds the object's row; text is appended there, and a new row is
                            ' added only after the last row fails to match.
                            For pdfrowcount = 0 To CObj(frmmain.Controls("bytegrid")).rows - 1
                                
                                If Trim(CObj(frmmain.Controls("bytegrid")).get_TextMatrix(pdfrowcount, 0)) = Trim(obj_array(m_val)) Then
                                    ' The font operator is repeated only when this field's font or
                                    ' size differs from the one last written into the same stream,
                                    ' and the stored font is updated.
                                    If (temp_pdf_grid.get_TextMatrix(pdfrowcount, 2) <> str_font) Or (temp_pdf_grid.get_TextMatrix(pdfrowcount, 3) <> str_fsize) Then
                                        temp_pdf_grid.set_TextMatrix(pdfrowcount, 1, temp_pdf_grid.get_TextMatrix(pdfrowcount, 1) & strone_temp_4 & strone_temp_3)
                                        CObj(frmmain.Controls("bytegrid")).set_TextMatrix(pdfrowcount, 2, str_font)
                                        CObj(frmmain.Controls("bytegrid")).set_TextMatrix(pdfrowcount, 3, str_fsize)
                                        
                                    Else
                                        temp_pdf_grid.set_TextMatrix(pdfrowcount, 1, temp_pdf_grid.get_TextMatrix(pdfrowcount, 1) & strone_temp_3)
                                        
                                    End If
                                    Exit For
                                Else
                                    If pdfrowcount = CObj(frmmain.Controls("bytegrid")).rows - 1 Then
                                        temp_pdf_grid.Rows = temp_pdf_grid.Rows + 1
                                        
                                        temp_pdf_grid.set_TextMatrix(temp_pdf_grid.Rows - 1, 0, obj_array(m_val))
                                        temp_pdf_grid.set_TextMatrix(temp_pdf_grid.Rows - 1, 1, strone_temp_4 & strone_temp_3)
                                        temp_pdf_grid.set_TextMatrix(temp_pdf_grid.Rows - 1, 2, str_font)
                                        temp_pdf_grid.set_TextMatrix(temp_pdf_grid.Rows - 1, 3, str_fsize)
                                    End If
                                End If
                                
                            Next 'pdfrowcount
                        End If
                    End If
					
				Next 
			End If
			
			' Arrays are cleared per grid row so values from the previous row cannot be reused.
			Erase obj_array
			Erase temp_6
			Erase arrx
			Erase arrytext
			If frmReport.pbar_frm1.Item(1).Value >= frmReport.pbar_frm1.Item(1).Maximum Then
				frmReport.pbar_frm1.Item(1).Value = 0
			End If
			frmReport.pbar_frm1.Item(1).Value = frmReport.pbar_frm1.Item(1).Value + 1
		Next 
		
		' The descriptor shares the template's file name with .txt in place of .pdf, prefixed with
		' obj_, under MiscDb.
		objname = curdir1 & "\MiscDb\obj_" & Replace(pdffile.GetFileName(filename), ".pdf", ".txt", , , CompareMethod.Text)
		
		'-----------------
		
		objfile = FreeFile()
		FileOpen(objfile, objname, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)
		fopen2 = objfile
		'----------------------------------------------------------------------------------------------------------------
		While Not EOF(objfile)
			' Each FileGet fills all 11 strings, so the descriptor is a sequence of fixed records
			' read until end of file.
			FileGet(objfile, temp_array)
			
			If UCase(Trim(temp_array(0))) = "TEXT" Then
				
				' Only TEXT records whose key has a stream in bytegrid column 0 are written;
				' others are ignored.
				myrow = getrownum(temp_array(2), 0, CType(frmmain.Controls("bytegrid"), AxwingridCAERPV1.Axwingrid), 1)
				
				
				
				If myrow <> -1 Then
					
					' Each appended object gets its own one-entry xref subsection, "objnum 1"
					' followed by its 10-digit offset; the offset is the current byte count, where
					' the object is about to start.
					del_pdfrow = del_pdfrow & temp_array(1) & " 1" & vbLf
					temp_crosspage = UBound(temp_1)
					del_pdfrow = del_pdfrow & VB6.Format(temp_crosspage + 1, "0000000000") & " 00000 n" & vbLf
					
					Onetimetext = CObj(frmmain.Controls("bytegrid")).get_TextMatrix(myrow, 1)
					' Drops the final character of the accumulated stream, the line feed ending
					' the last "Tj".
					Onetimetext = Mid(Onetimetext, 1, Len(Onetimetext) - 1)
					
					
					' The stream length placeholder "~~nL~~" becomes the descriptor's base length
					' plus the text length, and "~~nT~~" becomes the text itself.
					pageinfo_old = Val(temp_array(4)) + Len(Onetimetext)
					
					pageinfo_new = temp_array(3)
					
					pageinfo_new = Replace(pageinfo_new, "~~" & temp_array(1) & "L~~", CStr(pageinfo_old))
					pageinfo_new = Replace(pageinfo_new, "~~" & temp_array(1) & "T~~", (Onetimetext))
					
					pagedetail = Len(pageinfo_new)
					' Each character is stored by its Asc code just past the previous last index,
					' growing the file in place.
					ReDim Preserve temp_1(CInt(temp_crosspage + pagedetail))
					
					For crosspage = 1 To pagedetail
						temp_1(CInt(temp_crosspage + crosspage)) = Asc(Mid(pageinfo_new, crosspage, 1))
					Next 
				End If
				
			ElseIf UCase(Trim(temp_array(0))) = "TRAILER" Then 
				
				' extra_obj text begins with its object number before the first space; it is
				' appended and gets its xref entry ahead of the others.
				If Trim(extra_obj) <> "" Then
					temp_crosspage = UBound(temp_1)
					del_pdfrow = VB6.Format(temp_crosspage + 1, "0000000000") & " 00000 n" & vbLf & del_pdfrow
					del_pdfrow = Mid(extra_obj, 1, InStr(1, extra_obj, Space(1)) - 1) & " 1" & vbLf & del_pdfrow
					
					pagedetail = Len(extra_obj)
					ReDim Preserve temp_1(CInt(temp_crosspage + pagedetail))
					
					For crosspage = 1 To pagedetail
						temp_1(CInt(temp_crosspage + crosspage)) = Asc(Mid(extra_obj, crosspage, 1))
					Next 
				End If
				
				' Prepending builds the section head: "xref", subsection "0 1" and the free entry
				' for object 0, followed by the per-object subsections collected above.
				del_pdfrow = "0000000000 65535 f" & vbLf & del_pdfrow
				del_pdfrow = "0 1" & vbLf & del_pdfrow
				del_pdfrow = "xref" & vbLf & del_pdfrow
				
				pageinfo_new = del_pdfrow
				pageinfo_new = pageinfo_new & "trailer" & vbLf
				pageinfo_new = pageinfo_new & temp_array(3) & vbLf
				
				pageinfo_new = pageinfo_new & "startxref" & vbLf
				' startxref must point at the "xref" keyword, which starts at the current file
				' length because this text is appended right after.
				pageinfo_new = pageinfo_new & CStr(UBound(temp_1) + 1) & vbLf
				pageinfo_new = pageinfo_new & "%%EOF"
				
				pagedetail = Len(pageinfo_new)
				temp_crosspage = UBound(temp_1)
				ReDim Preserve temp_1(CInt(temp_crosspage + pagedetail))
				
				For crosspage = 1 To pagedetail
					temp_1(CInt(temp_crosspage + crosspage)) = Asc(Mid(pageinfo_new, crosspage, 1))
				Next 
			End If
			
		End While
		FileClose(objfile)
		fopen2 = 0
		
		'---------------- writting into file folder
		
		If pdffile.FileExists(strone_temp) Then
			' The copy is deleted and rewritten from temp_1 under the same name.
			DeleteFileNew(strone_temp, "find_and_replace_pdf", "")
		End If
		
		pdf_file_len = FreeFile()
		
		FileOpen(pdf_file_len, strone_temp, OpenMode.Binary, OpenAccess.Write, OpenShare.Shared)
		fopen2 = pdf_file_len
		
		
		
		' A Byte array in Binary mode is written as raw bytes, so the file is exactly temp_1.
		FilePut(pdf_file_len, temp_1)
		
		FileClose(pdf_file_len)
		fopen2 = 0
		
		
		'--------------opening pdffile-----------------
		
		If CheckAndShellExecute(frmmain, "open", strone_temp, "", "", 1, True, cp) = False Then
            ' On a failed open, message 825 is shown only for this cp result; bytegrid is removed
            ' either way.
            If cp = 31 Then
                frmReport.Visible = False
                MDIItax.Select()
                MsgWelrezo("825", "", "", "")
            End If
			frmmain.Controls.Remove(frmmain.Controls("bytegrid"))
			Exit Sub
		End If
		
		
		' l was set when some row had more values than object positions.
		If l = 1 Then
			msglog("Schedules enterd in 'Welrezo CA ERP' exceeds the supplementary schedule rows" & Space(10) & "find_and_replace_pdf", False, True)
		End If
		
		frmReport.Visible = False
		MDIItax.Select()
		frmReport.fraform1.Visible = False
		
		Dim ConstantVal As String
		
		
		'---------------------- To check the savefile argument for pdf form.
		
		ConstantVal = "ITR_eRetCompulsoryFormula_" & Mid(AssYear, 3, 2) & Mid(AssYear, 8, 2)
		' The constant's name is built from characters 3–4 and 8–9 of AssYear; its formula is
		' evaluated against frmmain.msfg1.
		strformula = GetGlobalConstantValue(ConstantVal, "")
		
		If Trim(UCase(get_result_from_formula(frmmain.msfg1, strformula))) = "FALSE" Then
			UncheckCurDate(2, False, 0, False)
		End If
		
		
		'delete unwanted files
		On Error Resume Next
		
		' Every other file in win\Tax is deleted, keeping only the new PDF; Resume Next lets the
		' loop skip files that cannot be deleted.
		For Each temp As Object In pdffile.GetFolder((strPath)).Files
			If UCase(temp.path) <> UCase(strone_temp) Then
				pdffile.DeleteFile((temp.path), 1)
			End If
		Next temp
        ' The normal handler is restored before removing bytegrid, so a failure there is logged.
        On Error GoTo error_label
        frmmain.Controls.Remove(frmmain.Controls("bytegrid"))
		Exit Sub
		
' Logs the error, closes the layout recordset and any file still tracked by fopen2.
error_label: 
		msglog(Err.Description & Space(10) & "find_and_replace_pdf", False, True)
		close_recordsetcommon(rsForms, 0, 0, True)
		
		If fopen2 <> 0 Then
			FileClose(fopen2)
		End If
		
		
	End Sub
End Module
