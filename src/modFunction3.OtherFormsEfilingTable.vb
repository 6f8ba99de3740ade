' Helpers for an e-filing desktop module: resolving a file from several candidate path lists,
' recording a Form 3CA/3CB upload in a per-year table, showing or hiding next/previous buttons
' beside a grid, and a few small file, menu, keyboard and string utilities. They read shared
' globals such as data_folder_path, pcname, GST_Software, rowselsub and AssYear, and the grid on
' frmmain. Every routine traps its own errors and logs them through msglog instead of raising
' them, so callers get the default or early-set return value after a failure.
Option Strict Off
Option Explicit On

Partial Module modFunction3
	
	''' <summary>
	''' Joins the three inputs with "|" and tries each entry in order; the first entry naming an
	''' existing file is returned, and its bare name goes into filename. If nothing exists, the
	''' result stays "" and filename is left unchanged.
	''' </summary>
	Public Function Get_Filepath_from_MIS(ByVal filepath1 As String, ByVal filepath2 As String, ByVal filepath3 As String, ByRef filename As String) As String
		On Error GoTo Err_
		
		Dim arr() As String
		Dim u As Integer
		Dim ubou As Integer
		Dim fso As Scripting.FileSystemObject
		Dim temppath As String
		Dim sTemp1 As String
		
		Get_Filepath_from_MIS = ""
		
		fso = New Scripting.FileSystemObject
		
		If Trim(filepath1) <> "" Or Trim(filepath2) <> "" Or Trim(filepath3) <> "" Then
			sTemp1 = filepath1 & "|" & filepath2 & "|" & filepath3
			' Only one "||" pair is collapsed per occurrence, so blank inputs can still leave
			' empty entries; the loop skips those with the arr(u) <> "" check.
			sTemp1 = Replace(sTemp1, "||", "|")
			
			' The $DataPath$ placeholder is matched case-insensitively, so an entry can be written
			' relative to the data folder.
			sTemp1 = Replace(sTemp1, "$DataPath$", data_folder_path, , , CompareMethod.Text)
			
			arr = Split(sTemp1, "|")
			If sTemp1 = "" Then
				ubou = -1
			Else
				ubou = UBound(arr)
			End If
			
			For u = LBound(arr) To ubou
				If arr(u) <> "" Then
					' An entry of the form "MACHINE?path" is machine-specific. For example,
					' "PC01?C:\a.pdf" with pcname "pc01" tests "C:\a.pdf". When the prefix does
					' not match, the prefix text itself is what gets tested.
					If InStr(1, arr(u), "?") > 0 Then
						sTemp1 = Mid(arr(u), 1, InStr(1, arr(u), "?") - 1)
						
						If Trim(UCase(pcname)) = Trim(UCase(sTemp1)) Then
							sTemp1 = Mid(arr(u), InStr(1, arr(u), "?") + 1)
						End If
					Else
						sTemp1 = arr(u)
					End If
					
					If fso.FileExists(sTemp1) = True Then
						filename = fso.GetFileName(sTemp1)
						Get_Filepath_from_MIS = sTemp1
						Exit Function
					End If
				End If
			Next 
		End If
		
		Exit Function
		
Err_: 
		Call msglog(Err.Description & Space(10) & "Get_Filepath_from_MIS")
	End Function
	
	
	''' <summary>
	''' Upserts one row in the assessment year's Others_Efiling table, keyed by assessee PAN and
	''' transaction ID, using upload details read from frmmain.msfg1. It does nothing for GST
	''' software or for years before 2019.
	''' </summary>
	Public Sub add_details_to_othersefilingtable(ByRef TempConMIS As ADODB.Connection)
		On Error GoTo Err_
		Dim S As String
		Dim mfc_mod As Boolean
		Dim wrklst_stat As String
		Dim tar As String
		Dim rsTemp As ADODB.Recordset
		Dim cmdTemp As ADODB.Command
		Dim r As Integer
		Dim strtrnsid As String
		Dim CA_Pan As String
		Dim Code As String
		Dim pan As String
		Dim sql As String
		Dim arr() As String
		Dim ubou As Integer
		Dim datetim As String
		S = ""
		wrklst_stat = ""
		If GST_Software = 1 Then
			Exit Sub
		End If
		If ay_First_part < 2019 Then
			Exit Sub
		End If
		
		' Cell (6,13) can carry tagged revision data in comma-separated form. It is converted to
		' "|" so it matches the layout of cell (5,7). mfc_mod records that this source was used
		' and later selects the "_REV" worklist key.
		If Trim(frmmain.msfg1.get_TextMatrix(6, 13)) <> "" Then
			S = GetOrSetArgValue(Trim(frmmain.msfg1.get_TextMatrix(6, 13)), "%S%FORM3CA%M%", "%E%", "", False, "")
			If Trim(S) <> "" Then
				S = Replace(S, ",", "|")
				mfc_mod = True
			Else
				S = GetOrSetArgValue(Trim(frmmain.msfg1.get_TextMatrix(6, 13)), "%S%FORM3CB%M%", "%E%", "", False, "")
				If Trim(S) <> "" Then
					S = Replace(S, ",", "|")
					mfc_mod = True
				End If
			End If
		End If
		If mfc_mod = False Then
			If Trim(frmmain.msfg1.get_TextMatrix(5, 7)) <> "" Then
				S = Trim(frmmain.msfg1.get_TextMatrix(5, 7))
			End If
		End If
		tar = frmmain.msfg1.get_TextMatrix(6, 15)
		
		If Trim(S) <> "" Then
			' The expected layout is datetime|transaction id|CA PAN|assessee PAN|form code. A
			' value with fewer than five fields raises an index error, which is caught and logged
			' by Err_.
			If InStr(1, S, "|") > 0 Then
				arr = Split(S, "|")
				If S = "" Then
					ubou = -1
				Else
					ubou = UBound(arr)
				End If
				
				datetim = Trim(arr(0))
				
				strtrnsid = Trim(arr(1))
				CA_Pan = Trim(arr(2))
				pan = Trim(arr(3))
				Code = Trim(arr(4))
				If Trim(Code) = "" Then Exit Sub
				If UCase(Trim(Code)) <> "FORM3CA" And UCase(Trim(Code)) <> "FORM3CB" Then
					Exit Sub
				End If
				If Trim(tar) <> "" Then
					If mfc_mod = False Then
						wrklst_stat = GetOrSetArgValue(tar, "%S%" & UCase(Trim(Code)) & "%M%", "%E%", "", False, "")
					Else
						wrklst_stat = GetOrSetArgValue(tar, "%S%" & UCase(Trim(Code)) & "_REV%M%", "%E%", "", False, "")
					End If
				End If
				' The table suffix comes from AssYear: for "2019-2020", Mid(…,3,2) gives "19" and
				' Mid(…,8) gives "20", so the table is Others_Efiling1920. PAN and ID are passed
				' as "?" parameters in the order they are appended.
				sql = "select * from [Others_Efiling" & Mid(AssYear, 3, 2) & Mid(AssYear, 8) & "] where [AssesseePAN]= ? and [Transaction_ID]= ?"
				cmdTemp = New ADODB.Command
				cmdTemp.ActiveConnection = TempConMIS
				cmdTemp.CommandText = sql
				cmdTemp.Parameters.Append(cmdTemp.CreateParameter("AssesseePAN", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 255, Trim(pan)))
				cmdTemp.Parameters.Append(cmdTemp.CreateParameter("Transaction_ID", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 255, strtrnsid))
				rsTemp = New ADODB.Recordset
				rsTemp.Open(cmdTemp, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
				' For a new row, each field is written only when its value is non-blank.
				If rsTemp.EOF = True Then
					rsTemp.AddNew()
					If Trim(strtrnsid) <> "" Then
						rsTemp.Fields("Transaction_ID").Value = Trim(strtrnsid)
					End If
					If Trim(CA_Pan) <> "" Then
						rsTemp.Fields("CA_PAN").Value = Trim(CA_Pan)
					End If
					If Trim(Code) <> "" Then
						rsTemp.Fields("FormName").Value = Trim(Code)
					End If
					If Trim(pan) <> "" Then
						rsTemp.Fields("AssesseePAN").Value = Trim(pan)
					End If
					If Trim(datetim) <> "" Then
						rsTemp.Fields("Uploaddatetime").Value = Trim(datetim)
					End If
					If Trim(wrklst_stat) <> "" Then
						rsTemp.Fields("WorkListApprove").Value = Trim(wrklst_stat)
					End If
					rsTemp.Fields("Date_time").Value = Format(Now, "dd-MMM-yyyy HH:mm:ss")
					rsTemp.Update()
				Else
					If Trim(wrklst_stat) <> "" Then
						' An existing WorkListApprove value is never overwritten, so the first
						' recorded status is kept. Date_time is refreshed on every call.
						If IsDBNull(rsTemp.Fields("WorkListApprove").Value) = True OrElse rsTemp.Fields("WorkListApprove").Value = "" Then
							rsTemp.Fields("WorkListApprove").Value = Trim(wrklst_stat)
						End If
					End If
					rsTemp.Fields("Date_time").Value = Format(Now, "dd-MMM-yyyy HH:mm:ss")
					rsTemp.Update()
				End If
				rsTemp.Close()
				rsTemp = Nothing
			End If
		End If
		Exit Sub
		
Err_: 
		Call msglog(Err.Description & Space(10) & "add_details_to_othersefilingtable")
		' Releases the recordset if the failure happened after it was opened.
		Call close_recordsetcommon(rsTemp, 0, 0, True)
	End Sub
	
	''' <summary>
	''' Shows picNext or picPrev only when a navigable row exists after or before rowselsub. A
	''' navigable row is visible (height &gt; 0) and has non-blank columns 11 and 17. The feature
	''' needs NEXTPREV=YES in row 1 column 27 or GST software, and xml_err_view must be a multiple
	''' of 15; otherwise ValidNext stays True and both buttons are hidden at the end.
	''' </summary>
	Public Sub Disable_NextPrev(ByVal frm As Object, ByVal msfg As AxwingridCAERPV1.Axwingrid, Optional ByVal NavigateWithinGroup As Boolean = False)
		On Error GoTo Err_
		Dim CheckVend As Boolean
		Dim checknameval As Boolean
		Dim i As Integer
		Dim ValidNext As Boolean
		Dim ValidPrev As Boolean
		Dim ParentGrpId As String
		
		ParentGrpId = ""
		ValidPrev = False
		ValidNext = True
		If UCase(Trim(getSpaceColSpecialStringValues(msfg.get_TextMatrix(1, 27), "NEXTPREV", 0))) = "YES" Or GST_Software = 1 Then
			If xml_err_view Mod 15 = 0 Then
				ValidNext = False
				' Group-limited navigation applies only to GST software; it is switched off for
				' the other product.
				If GST_Software = 0 Then
					NavigateWithinGroup = False
				End If
				If NavigateWithinGroup = True Then
					ParentGrpId = getSpaceColSpecialStringValues(msfg.get_TextMatrix(rowselsub, 27), "PARENTGRPID", 3)
				End If
				For i = rowselsub + 1 To msfg.Rows - 1
					'to avoid disabling next when group header comes in the following rows
					If InStr(1, msfg.get_TextMatrix(i, 0), "+") Then
						Exit For
					End If
					If msfg.get_RowHeight(i) > 0 Then
						If Trim(msfg.get_TextMatrix(i, 11)) <> "" And Trim(msfg.get_TextMatrix(i, 17)) <> "" Then
							If NavigateWithinGroup = True Then
								' In group mode, the first qualifying row from another group ends
								' the search without enabling the button.
								If CheckSamegroup(ParentGrpId, i, msfg) = False Then
									Exit For
								End If
							End If
							CheckVend = True
							Exit For
						End If
					End If
				Next i
				If CheckVend = False Then
					frm.picNext.Visible = False
				Else
					frm.picNext.Visible = True
					' Resets the flag so the backward scan starts from False.
					CheckVend = False
				End If
				' Unlike the forward scan, this scan does not stop at "+" header rows.
				For i = rowselsub - 1 To 0 Step -1
					If msfg.get_RowHeight(i) > 0 Then
						If Trim(msfg.get_TextMatrix(i, 11)) <> "" And Trim(msfg.get_TextMatrix(i, 17)) <> "" Then
							If NavigateWithinGroup = True Then
								If CheckSamegroup(ParentGrpId, i, msfg) = False Then
									Exit For
								End If
							End If
							CheckVend = True
							Exit For
						End If
					End If
				Next 
				If CheckVend = False Then
					frm.picPrev.Visible = False
				Else
					frm.picPrev.Visible = True
				End If
			End If
		End If
		If ValidNext = True Then
			frm.picPrev.Visible = False
			frm.picNext.Visible = False
		End If
		Exit Sub
Err_: 
		Call msglog(Err.Description & Space(10) & "Disable_NextPrev")
	End Sub
	''' <summary>
	''' Returns True when the row's PARENTGRPID equals MainGrpId or contains it as a whole
	''' "/"-separated segment (case-insensitive). A blank PARENTGRPID returns False.
	''' </summary>
	Public Function CheckSamegroup(ByVal MainGrpId As String, ByVal currow As Integer, ByVal msfg As AxwingridCAERPV1.Axwingrid) As Boolean
		On Error GoTo Err_
		Dim Temp As String
		Dim GroupId1 As String
		Dim GroupId2 As String
		Dim ParentGrpId As String
		ParentGrpId = getSpaceColSpecialStringValues(msfg.get_TextMatrix(currow, 27), "PARENTGRPID", 3)
		If ParentGrpId = "" Then
			Exit Function
		End If
		If MainGrpId = ParentGrpId Then
			CheckSamegroup = True
			Exit Function
		Else
			' For a path, only the first and last segments are tried. For example,
			' "GSTRGRP15/GSTRGRP13" gives GroupId1 "GSTRGRP15" and GroupId2 "GSTRGRP13". A row
			' whose ParentGrpId is "GSTRGRP13" then matches on the second check.
			If InStr(1, MainGrpId, "/") > 0 Then  ''/GSTRGRP15/GSTRGRP13/
				Temp = MainGrpId.Trim("/"c)
				GroupId1 = Split(Temp, "/")(0)
				GroupId2 = Mid(Temp, InStrRev(Temp, "/") + 1)
				If Trim(GroupId1) <> "" Then
					' Wrapping both strings in slashes makes only whole segments match, so "GRP1"
					' does not match inside "GRP15".
					If InStr(1, "/" & ParentGrpId & "/", "/" & GroupId1 & "/", CompareMethod.Text) > 0 Then
						CheckSamegroup = True
						Exit Function
					End If
				End If
				If Trim(GroupId2) <> "" Then
					If InStr(1, "/" & ParentGrpId & "/", "/" & GroupId2 & "/", CompareMethod.Text) > 0 Then
						CheckSamegroup = True
						Exit Function
					End If
				End If
			Else
				If InStr(1, "/" & ParentGrpId & "/", "/" & MainGrpId & "/", CompareMethod.Text) > 0 Then
					CheckSamegroup = True
					Exit Function
				End If
			End If
		End If
		Exit Function
Err_: 
		CheckSamegroup = False
		Call msglog(Err.Description & Space(10) & "CheckSamegroup")
	End Function

	''' <summary>
	''' A failure to load the image is only logged and
	''' the old image stays.
	''' </summary>
	Public Sub LoadPictureToPicturebox(ByRef Pic As System.Windows.Forms.PictureBox, ByRef picpath As String)
		On Error GoTo Err_
		
		Pic.Image = ImageFromFile(picpath)
		
		Exit Sub
Err_: 
		Call msglog(Err.Description & Space(10) & "LoadPictureToPicturebox")
	End Sub
	
	Public Sub createrecopytxtInUserdata()
        On Error GoTo Err_
        Dim fso As Scripting.FileSystemObject
        Dim objSubFolder As Object
        Dim OrgPath As String
        fso = New Scripting.FileSystemObject

        If InStrRev(CurUserAPPpath, "_#") > 0 Then
            OrgPath = Mid(CurUserAPPpath, 1, InStrRev(CurUserAPPpath, "_#") - 1)
        Else
            OrgPath = CurUserAPPpath

        End If

        OrgPath = fso.GetParentFolderName(OrgPath)

        For Each objSubFolder In fso.GetFolder(OrgPath).SubFolders ' to get Folder name


            If InStrRev(objSubFolder.Name, "_#") = 0 Then
                If fso.FileExists(OrgPath & "\" & objSubFolder.Name & "\recopydbmain.txt") = False Then
                    ' The stream returned by CreateTextFile is closed at once, leaving an empty
                    ' file that is not held open.
                    fso.CreateTextFile(OrgPath & "\" & objSubFolder.Name & "\recopydbmain.txt").Close()

                End If
            End If

        Next objSubFolder
        fso = Nothing

        Exit Sub
Err_:
        fso = Nothing
        Call msglog(Err.Description & Space(10) & "createrecopytxtInUserdata")
    End Sub
	''' <summary>
	''' Reports whether Tab (virtual key 9) is currently held down. GetKeyState sets high-order bits
	''' for a pressed key, and the &amp;HFF00 mask tests the high byte. Under Option Strict Off, a
	''' nonzero And result is read as True.
	''' </summary>
	Public Function GetTabState() As Boolean
		On Error GoTo Err_
		Dim KeyState As Integer
		Dim TabState As Boolean
		Dim SendState As Boolean
		
		Const Key_Down As Integer = &HFF00S
		
		Dim lngGetButtonState As Integer
		TabState = False
		lngGetButtonState = GetKeyState(9)
		If (lngGetButtonState And Key_Down) Then
			GetTabState = True
			Exit Function
		End If
		GetTabState = TabState
		Exit Function
Err_: 
		Call msglog(Err.Description & Space(10) & "GetTabState")
	End Function
	
	''' <summary>
	''' Runs only for the GSTANNUAL product and only while the GETDATAGSTN menu item is available.
	''' If the GSTR9C row lacks JSONICON=YES, that item is hidden and the PDF item is relabelled. A
	''' row number of -1 means the row was not found.
	''' </summary>
	Public Sub MenuvisibilitybasedOnJson(Optional ByVal frm As Object = Nothing)
		On Error GoTo Err_
		Dim rownum As Integer
		
		If UCase(Trim(special_sw_name)) <> "GSTANNUAL" Then Exit Sub
		If frmmain.mnusubGSTR9C(menu_index(frmmain.mnusubGSTR9C, "GETDATAGSTN")).Available = False Then Exit Sub
		rownum = GETRowNum_Group("GSTR9C", Nothing, "", frm)
		If rownum = -1 Then Exit Sub
		If UCase(getSpaceColSpecialStringValues(frmfbt.msfg1.get_TextMatrix(rownum, 27), "JSONICON", 0)) <> "YES" Then
			frmmain.mnusubGSTR9C(menu_index(frmmain.mnusubGSTR9C, "GETDATAGSTN")).Visible = False
			frmmain.mnusubGSTR9C(menu_index(frmmain.mnusubGSTR9C, "DWNLDPDF9C")).Text = "1. Download GSTR-9 data - PDF"
		End If
		Exit Sub
Err_: 
		Call msglog(Err.Description & Space(10) & "MenuvisibilitybasedOnJson")
	End Sub
	
	''' <summary>
	''' Strips CR, LF and tab characters anywhere in the string, so "a" &amp; vbCrLf &amp; "b" &amp;
	''' vbTab &amp; "c" becomes "abc". If an error occurs, the input is returned unchanged.
	''' </summary>
	Public Function rmv_newlinechars(ByVal val_str As String) As String
		On Error GoTo Err_
		Dim in_val_str As String
		
		Dim st1 As String
		in_val_str = val_str
		st1 = val_str
		st1 = Replace(st1, vbCrLf, "")
		st1 = Replace(st1, vbCr, "")
		st1 = Replace(st1, vbLf, "")
		st1 = Replace(st1, vbTab, "")
		rmv_newlinechars = st1
		
		Exit Function
		
Err_: 
		Call msglog(Err.Description & Space(10) & "rmv_newlinechars")
		
		rmv_newlinechars = in_val_str
	End Function
End Module
