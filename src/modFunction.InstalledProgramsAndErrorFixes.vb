' Gathers unrelated helpers: fix-ups on the trial balance and main form grids, window scroll-bar
' style checks, registry key deletion, resetting a client_info record, recovery after a file load
' fails, reordering rows on a MAT sheet, and listing installed programs from the registry
' uninstall keys. Every routine traps its own errors and passes Err.Description plus its own name
' to msglog instead of raising to the caller. Several read or set shared module state
' (MainKeyHandle, rtn, importall, ExportDataToTDS, curfile, swLoading) and work directly on grids
' of MDIItax, frmmain and frmmisrestore.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports ADODB
Partial Module modFunction
	
	''' <summary>
	''' Starts at row 8, so earlier rows are never examined; a row is changed only when column 4
	''' matches the appropriation text (trimmed, case-insensitive) and column 18 is "Y", and then
	''' column 22 is overwritten with "Profit &amp; Loss A/c".
	''' </summary>
	Private Sub CheckAndChangeResNumOfAppropriationAc()
		On Error GoTo ErrHandl
		Dim msfgtmp As AxwingridCAERPV1.Axwingrid
		Dim btemprowcount As Integer
		Dim blevel As Integer
		msfgtmp = MDIItax.GrdTrBalMain(0)
		For btemprowcount = 8 To msfgtmp.Rows - 1
			If UCase(Trim(msfgtmp.TextMatrix(btemprowcount, 4))) = UCase(Trim("P&L appropriation entries")) Then
				If UCase(Trim(msfgtmp.TextMatrix(btemprowcount, 18))) = "Y" Then
					msfgtmp.TextMatrix(btemprowcount, 22) = "Profit & Loss A/c"
				End If
			End If
		Next 
		' Clears only this local reference; the grid stays on MDIItax.
		msfgtmp = Nothing
		Exit Sub
ErrHandl: 
		msglog(Err.Description & Space(10) & "CheckAndChangeResNumOfAppropriationAc", False, True)
	End Sub
	
	''' <summary>
	''' For each row from 8 onward whose column 4 is blank after trimming, the marker
	''' "#BLNKGRPLDGR$YES|" is appended to column 21; nothing checks for an existing marker, so a
	''' second call appends it again.
	''' </summary>
	Private Sub UpdateBlnkLedIdentity(ByRef msfgtemp As AxwingridCAERPV1.Axwingrid)
		On Error GoTo ErrorHandler
		
		Dim irow As Integer
		For irow = 8 To msfgtemp.Rows - 1
			If Trim(msfgtemp.TextMatrix(irow, 4)) = "" Then
				msfgtemp.TextMatrix(irow, 21) = msfgtemp.TextMatrix(irow, 21) & "#BLNKGRPLDGR$YES|"
			End If
		Next 
		
		Exit Sub
ErrorHandler: 
		msglog(Err.Description & Space(10) & "UpdateBlnkLedIdentity", False, True)
	End Sub
	
	Public Function HasVertiScrollbar(ByRef ctrl As System.Windows.Forms.Control) As Boolean
		On Error GoTo ErrHandler
		
		' Reads the window style with GetWindowLong and tests the WS_VSCROLL bit; on any error the
		' handler logs and the function returns its default False.
		HasVertiScrollbar = (GetWindowLong(ctrl.Handle.ToInt32, GWL_STYLE) And WS_VSCROLL) <> 0
		
		Exit Function
ErrHandler: 
		msglog(Err.Description & Space(10) & "HasVertiScrollbar", False, True)
	End Function
	
	''' <summary>
	''' Returns True at once unless curcol is the unique column. Otherwise it finds the block of
	''' rows with the same category (column 14) around currow and returns False if another row in
	''' that block has the same text in the unique column, compared with spaces removed and case
	''' ignored. Example: rows 5 to 9 are category "A", row 4 is "B", currow is 7; the search stops
	''' at row 4 and then compares rows 5, 6, 8 and 9.
	''' </summary>
	Private Function IsTextUnique(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByVal strTxt As String, ByVal UniqueCol As String, ByVal CurCategory As String, ByVal currow As Integer, ByVal curcol As Integer) As Boolean
		On Error GoTo ErrorHandler
		
		Dim ictr As Integer
		Dim j As Integer
		IsTextUnique = True
		If curcol <> Val(UniqueCol) Then Exit Function
		strTxt = UCase(Trim(Replace(strTxt, " ", "")))
		' Walks upward to the first row of a different category. If none exists, including when
		' currow is 0, the loop ends without comparing anything and True is returned.
		For ictr = currow - 1 To 0 Step -1
			If msfg1.TextMatrix(ictr, 14) <> CurCategory Then
				' Scans downward from the first row of the block; currow itself is skipped so the
				' text never matches itself.
				For j = ictr + 1 To msfg1.Rows - 1
					If msfg1.TextMatrix(j, 14) = CurCategory Then
						If j <> currow Then
							If UCase(Trim(Replace(msfg1.TextMatrix(j, CInt(UniqueCol)), " ", ""))) = strTxt Then
								Return False
							End If
						End If
					Else
						' The first row of another category ends the block, and no duplicate was
						' found, so the result stays True.
						Exit Function
					End If
				Next 
				Exit Function
			End If
		Next 
		Exit Function
ErrorHandler: 
		msglog(Err.Description & Space(10) & "IsTextUnique", False, True)
	End Function
	
	
	Public Function deleteKey(ByRef SubKey As String) As Boolean
		On Error GoTo ErrHandlrdeleteKey
		' MainKeyHandle and rtn are shared module fields. The delete is attempted only when
		' MainKeyHandle is nonzero after ParseKey and RegCloseKey on it returned ERROR_SUCCESS.
		' True comes only when OSRegDeleteKey also succeeds; every other path returns False.
		ParseKey(SubKey, MainKeyHandle)
		If MainKeyHandle Then
			rtn = RegCloseKey(MainKeyHandle)
			If rtn = ERROR_SUCCESS Then
				rtn = OSRegDeleteKey(MainKeyHandle, SubKey)
				If rtn = ERROR_SUCCESS Then
					Return True
				End If
			End If
		End If
		Exit Function
ErrHandlrdeleteKey: 
		msglog(Err.Description & Space(10) & "deleteKey", False, True)
	End Function
	
	''' <summary>
	''' Same test as HasVertiScrollbar: True when the control's window style has WS_VSCROLL set,
	''' False otherwise or on error.
	''' </summary>
	Public Function HasVerticalScrollbar(ByRef ctrl As System.Windows.Forms.Control) As Boolean
		On Error GoTo ErrHandler
		
		HasVerticalScrollbar = (GetWindowLong(ctrl.Handle.ToInt32, GWL_STYLE) And WS_VSCROLL) <> 0
		
		Exit Function
ErrHandler: 
		msglog(Err.Description & Space(10) & "HasVerticalScrollbar", False, True)
	End Function
	
	''' <summary>
	''' Blanks each named string field of the record the caller passed ByRef, so the same variable
	''' can be refilled without values left from a previous row.
	''' </summary>
	Private Sub ClearClient1Array(ByRef client1 As filemodule.client_info)
		On Error GoTo ErrHandlr
		
		client1.windowname = ""
		client1.foldsign = ""
		client1.fieldname = ""
		client1.col2 = ""
		client1.col3 = ""
		client1.col4 = ""
		client1.col5 = ""
		client1.morecolumns = ""
		client1.subwindowvalue1 = ""
		client1.subwindowvalue2 = ""
		client1.in_dex = ""
		client1.display = ""
		client1.fieldtype = ""
		client1.in_put = ""
		client1.output = ""
		client1.formula = ""
		client1.category = ""
		client1.inputvalidation = ""
		client1.subwindowformulaflow = ""
		client1.mergeflag = ""
		client1.subwindow = ""
		client1.condition = ""
		client1.value = ""
		client1.formulaflow = ""
		client1.rowhide = ""
		client1.showoutput = ""
		client1.messages = ""
		client1.reportcolumnorder = ""
		client1.underline = ""
		client1.spaces = ""
		client1.changedtext = ""
		client1.subinmain = ""
		client1.reportrowhide = ""
		client1.subtomain = ""
		client1.priority = ""
		Exit Sub
ErrHandlr: 
		msglog(Err.Description & Space(10) & "ClearClient1Array", False, True)
	End Sub
	
	''' <summary>
	''' Logs the missing head index with the checkbox Tag, reports corruption code 12511, then shows
	''' message 41. Its two pipe-separated values follow the "HeadName|ErrNum" order. After that it
	''' marks the file as edited and refreshes the selection through frmmain.newselect.
	''' </summary>
	Private Sub SelectheadCategory_Notfound(ByVal headindex As String, ByRef chkhead As System.Windows.Forms.CheckBox)
		On Error GoTo ErrHandlr
		Dim msgtitle As String
		Dim lnumber As String
		Dim strDescription As String
		Dim msgtype As String
		Dim MsgString As String
		msgtitle = "Index not found to remove head"
		msgtype = "selecthead"
		strDescription = "headindex=" & headindex & " chkname=" & chkhead.Tag
		SpecialErrorMsgLog(msgtitle, msgtype, strDescription, Nothing, True, True, False, False, -1)
		corrupr_handler("12511", False, False, True)
		
		lnumber = "41"
		msgtype = "HeadName|ErrNum"
		' "&" is removed because WinForms uses it in control text as the accelerator marker, and
		' it should not appear in the message.
		strDescription = Replace(chkhead.Text, "&", "") & "|12511"
		MsgString = ""
		MsgWelrezo(lnumber, msgtype, strDescription, MsgString)
		setflags_forfile_edit(True)
		frmmain.newselect(False, False, "")
		Exit Sub
ErrHandlr: 
		msglog(Err.Description & Space(10) & "SelectheadCategory_Notfound ", False, True)
	End Sub
	
	''' <summary>
	''' Returns 1 when "^colnum^" appears in column 27 between the first and last "$%Lst$%" markers,
	''' else 0. The markers are matched case-insensitively and the column token exactly. Example:
	''' column 27 "x$%Lst$%^3^^5^$%Lst$%" with colnum 5 gives the span "^3^^5^", which contains
	''' "^5^", so the result is 1.
	''' </summary>
	Private Function RemoveLstSpace(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal Rownum As Integer, ByVal colnum As Integer) As Byte
		On Error GoTo ErrHandlr
		Dim strTmp As String
		If InStr(1, msfg1.TextMatrix(Rownum, 27), "$%Lst$%", CompareMethod.Text) > 0 Then
			strTmp = VB.Mid(msfg1.TextMatrix(Rownum, 27), InStr(1, msfg1.TextMatrix(Rownum, 27), "$%Lst$%", CompareMethod.Text) + Len("$%Lst$%"))
			strTmp = VB.Mid(strTmp, 1, InStrRev(strTmp, "$%Lst$%", , CompareMethod.Text) - 1)
			If InStr(1, strTmp, "^" & colnum & "^", CompareMethod.Binary) > 0 Then
				RemoveLstSpace = 1
			End If
		End If
		Exit Function
ErrHandlr: 
		msglog(Err.Description & " RemoveLstSpace ", False, True)
	End Function
	'This procedure handles the Error that is encountered while openning file.
	'Update function of getfromfile is finding the file as in already in use Now.
	Public Sub getfromfileErrhndlr(ByVal ErrDesc As String, ByVal ErrNumber As String, ByVal filename As String, ByRef ErrorInPartOfProc_getfromfile As Byte, ByVal aychange As Boolean, ByRef getfromfile As Boolean, ByVal bAssesInfoFilled As Boolean, ByVal tflag As Boolean, ByRef MsgString As String, Optional ByVal versionerr As Boolean = False)
		On Error GoTo errHand
		Dim bNoReset As Boolean
		Dim bFinishLoading As Boolean
		'init
		swLoading = 0 'set to 0 for receive file problems
		PYfileVersion = ""
		Dim LockedFlag As Boolean
		Dim msfg1 As AxwingridCAERPV1.Axwingrid
		Dim MsgType As String
		Dim strDescription As String
		
		msglog(ErrDesc & Space(10) & "Proc:getfromfile, filename =" & filename & ", ErrorInPartOfProc_getfromfile = " & ErrorInPartOfProc_getfromfile & ", importall =  " & CStr(importall) & ", aychange = " & aychange, False, True)
		
		' Without filled assessee info the error is only classified and reported. VB run-time
		' errors 55 (file already open), 70 (permission denied) and 75 (path/file access) count as
		' a locked file; any other number is treated as corruption.
		If Not bAssesInfoFilled Then
			If Val(ErrNumber) = 55 Or Val(ErrNumber) = 70 Or Val(ErrNumber) = 75 Then
				LockedFlag = True
				MsgType = "File already in use!"
			Else
				MsgType = "File has been corrupted"
			End If
			
			' importall decides where the message goes. Modes 2 and 3 write it to the current row
			' of the mass-import grid with a "1" flag. Mode 5 writes it to the XML file list, with
			' status 2 for locked and 1 otherwise. Mode 8 adds a row to the restore grid. TDS
			' export and mode 9 return it through MsgString.
			If importall = 2 Or importall = 3 Then
				msfg1 = frmmain.Controls.Item("PyMassImprtGrd")
				msfg1.TextMatrix(msfg1.Row, 1) = MsgType
				msfg1.TextMatrix(msfg1.Row, 2) = "1"
			ElseIf importall = 5 Then 
				frmmain.MsfgInter.Item(grdXMLFileList).TextMatrix(frmmain.MsfgInter.Item(grdXMLFileList).Row, 2) = MsgType
				If LockedFlag Then
					frmmain.MsfgInter.Item(grdXMLFileList).TextMatrix(frmmain.MsfgInter.Item(grdXMLFileList).Row, 3) = 2
				Else
					frmmain.MsfgInter.Item(grdXMLFileList).TextMatrix(frmmain.MsfgInter.Item(grdXMLFileList).Row, 3) = 1
				End If
			ElseIf importall = 8 Then 
				frmmisrestore.MSFG_dele_Rows.AddItem("")
				frmmisrestore.MSFG_dele_Rows.TextMatrix(frmmisrestore.MSFG_dele_Rows.Rows - 1, 1) = MsgType
			ElseIf ExportDataToTDS = 1 Then 
				If LockedFlag = True Then
					MsgType = "File cannot be opened for export as it is in use in another PC."
				End If
				MsgString = MsgType
			Else
				' A file whose name contains AutorecoverStr fails silently: getfromfile becomes
				' False and auto_bool True, with no message shown.
				If InStr(1, UCase(filename), UCase(AutorecoverStr), CompareMethod.Binary) > 0 Then
					getfromfile = False
					bFinishLoading = True
					auto_bool = True
				Else
					If importall = 9 Then
						MsgString = MsgType
					Else
						bFinishLoading = True
						If LockedFlag Then
							' Message 574 is used for a locked file and 1205 for a corrupted one,
							' and the loaded state is then cleared below.
							MsgWelrezo("574", "", "", "")
						Else
							MsgWelrezo("1205", "", "", "")
						End If
					End If
				End If
			End If
		ElseIf bAssesInfoFilled And ErrorInPartOfProc_getfromfile > 0 Then 
			If InStr(1, UCase(filename), UCase(AutorecoverStr), CompareMethod.Binary) > 0 Then
				bFinishLoading = True
				getfromfile = False
				auto_bool = True
			Else
				If tflag Then
					MsgWelrezo("1205", "", "", "")
					bFinishLoading = True
				Else
					
					SpecialErrorMsgLog(ErrDesc & Space(10) & "Proc:getfromfile, filename =" & filename & ",importall=" & CStr(importall) & ", ExprtTDS = " & CStr(ExportDataToTDS) & ", PY =" & CStr(aychange) & ",ErrorInPartOfProc_getfromfile = " & ErrorInPartOfProc_getfromfile, "getfromfileErrhndlr", "", Nothing, False, True, False, False, -1)
					FileLockedByError = 1
					VC_errmsgid = 3
					' Only a single interactive open, with no import mode and no TDS export,
					' records curfile and handles a version error. If the failing file is the one
					' just reopened, the error is flagged with id 1896; any other file shows
					' message 1894 and exits the program.
					If importall = 0 And ExportDataToTDS = 0 Then
						curfile = filename
						If versionerr Then
							If UCase(Trim(vc_reopned_file)) = UCase(Trim(filename)) Then
								vc_reopned_err = True
								VC_errmsgid = 1896
							Else
								MsgWelrezo("1894", "", "", "")
								EndPrgFor = 10
								' EndPrgFor is 10 only while the exit menu handler runs and is set
								' back to 0 afterwards.
								frmmain.mnuexit_Click(Nothing, New System.EventArgs())
								EndPrgFor = 0
							End If
						End If
					End If
				End If
			End If
		ElseIf bAssesInfoFilled And ErrorInPartOfProc_getfromfile = 0 Then 
		End If
		' Clears the edit flags, status and grid, and empties curfile, ReadOnlyFile and
		' filepassword, so no file remains as the current one after a failed load.
		If bFinishLoading Then
			setflags_forfile_edit(True)
			forstatuschange("Individual", False, True, "")
			formtogrid(frmmain, frmmain.msfg1, -1, -1)
			curfile = ""
			ReadOnlyFile = ""
			filepassword = ""
		End If
		Exit Sub
errHand: 
		msglog(Err.Description & Space(10) & "getfromfileErrhndlr", False, True)
		
	End Sub
	
	Public Sub MAT_VC_ErrCorrection(ByRef VersionCon_FileSave As Byte)
		On Error GoTo ErrHandlr
		
		Dim goto_no As Integer
		Dim Sw_Page1_No As Integer
		Dim Sw_page2_No As Integer
		Dim rowloopctr As Integer
		' Searches column 17 of the main grid from row 20 for the MAT entry. "MAT+n" gives the
		' sheet number n, for example "Mat + 4" gives goto_no 4. A plain "MAT" ends the search
		' with goto_no 0, so nothing is moved.
		For rowloopctr = 20 To frmmain.msfg1.Rows - 1
			If InStr(1, frmmain.msfg1.TextMatrix(rowloopctr, 17), "mat", CompareMethod.Text) > 0 Then
				If InStr(1, frmmain.msfg1.TextMatrix(rowloopctr, 17), "+") > 0 Then
					If UCase(Trim(VB.Mid(frmmain.msfg1.TextMatrix(rowloopctr, 17), 1, InStr(1, frmmain.msfg1.TextMatrix(rowloopctr, 17), "+") - 1))) = "MAT" Then
						goto_no = Val(VB.Mid(frmmain.msfg1.TextMatrix(rowloopctr, 17), InStr(1, frmmain.msfg1.TextMatrix(rowloopctr, 17), "+") + 1))
						Exit For
					End If
				Else
					If UCase(Trim(frmmain.msfg1.TextMatrix(rowloopctr, 17))) = "MAT" Then
						Exit For
					End If
				End If
			End If
		Next 
		If goto_no > 0 Then
			' In sheet goto_no, the row indexed 2.03.00.00.00.00 is moved to one position less
			' than the row indexed 2.04.00.00.00.00, but only when both are found.
			Sw_Page1_No = searchforindex(frmmain.MSFGsw.Item(goto_no), "2.03.00.00.00.00", 0, 0, False, 0, "")
			If Sw_Page1_No > 0 Then
				Sw_page2_No = searchforindex(frmmain.MSFGsw.Item(goto_no), "2.04.00.00.00.00", 0, 0, False, 0, "")
				If Sw_page2_No > 0 Then
					frmmain.MSFGsw.Item(goto_no).RowPosition(Sw_Page1_No) = Sw_page2_No - 1
					' VersionCon_FileSave is only ever set to 1 here, never cleared, so the
					' caller's value survives when no row moves.
					VersionCon_FileSave = 1
				End If
			End If
			' Same repositioning for the 4.12.00.00.00.00 row relative to the 4.13.00.00.00.00
			' row.
			Sw_Page1_No = searchforindex(frmmain.MSFGsw.Item(goto_no), "4.12.00.00.00.00", 0, 0, False, 0, "")
			If Sw_Page1_No > 0 Then
				Sw_page2_No = searchforindex(frmmain.MSFGsw.Item(goto_no), "4.13.00.00.00.00", 0, 0, False, 0, "")
				If Sw_page2_No > 0 Then
					frmmain.MSFGsw.Item(goto_no).RowPosition(Sw_Page1_No) = Sw_page2_No - 1
					VersionCon_FileSave = 1
				End If
			End If
		End If
		Exit Sub
ErrHandlr: 
		msglog(Err.Description & Space(10) & "MAT_VC_ErrCorrection", False, True)
	End Sub
	
	''' <summary>
	''' Lists the programs found under the Uninstall registry key, one line per subkey that has a
	''' non-empty REG_SZ DisplayName, for example "Foo,Ver: 1.2". The lines are sorted and placed
	''' under a header stamped with Now. If an error occurs, the handler logs it and the function
	''' returns without a list.
	''' </summary>
	Public Function List_Installed_Prgs(Optional ByVal HkeyFrom As String = "") As String
		On Error GoTo ErrHandlr
		Dim retVal As String = ""
		Dim ClassKey As Integer
		Dim lpkeyName As String
		'FILETIME type data to hold time of key change
		Dim ftTime As FILETIME
		Dim Result As Integer
		Dim RegSAM As Integer
		Dim hKey1 As Integer
		Dim msgfromsub As String
		Dim upperstring As String
		Dim lowerstring As String
		Dim totalstring As String
		Dim SoftwareUninstall As String
		Dim Iteration As Integer
		Dim DisplayBufferSize As Integer 'Size of “Display Name” string
		Dim DisplayType As Integer 'Contains data type of associated value
		
		Dim SubKey As Integer 'Handle to each subkey as traversed
		Dim KeyIndex As Integer
		Dim KeyBufferSize As Integer 'Size of each subkey found
		Dim TempDisplayName As String
		Dim TempDisplayVersion As String
		Dim DisplayVerBufferSize As Integer
		Dim TempCmpy_Name As String
		Dim bIs64bit As Boolean
		Dim LstOfPrg As String = ""
		
		bIs64bit = Is64bit()
		' A non-blank HkeyFrom opens the root &H80000001 instead of HKEY_LOCAL_MACHINE; the
		' content of HkeyFrom is otherwise not used.
		If Trim(HkeyFrom) <> "" Then
			Result = RegOpenKeyEx(&H80000001, "Software\Microsoft\Windows\CurrentVersion\Uninstall", 0, &H20019, hKey1)
		Else
			Result = RegOpenKeyEx(HKEY_LOCAL_MACHINE, "Software\Microsoft\Windows\CurrentVersion\Uninstall", 0, &H20019, hKey1)
		End If
		Iteration = 0
		If Result = ERROR_SUCCESS Then
			SoftwareUninstall = Space(128)
			KeyBufferSize = 128
			' The loop ends at the first index for which RegEnumKeyEx does not return
			' ERROR_SUCCESS, including when the subkeys run out.
			While RegEnumKeyEx(hKey1, Iteration, SoftwareUninstall, 255, 0, vbNullString, 0, ftTime) = ERROR_SUCCESS
				SoftwareUninstall = Left(SoftwareUninstall, KeyBufferSize)
				Result = RegOpenKeyEx(hKey1, SoftwareUninstall, 0, KEY_QUERY_VALUE, SubKey)
				If Result = ERROR_SUCCESS Then
					DisplayBufferSize = 0
					' The first query passes no buffer and only obtains the type and the size. The
					' second query reads the value into a buffer of that size. The last character
					' is then dropped because the returned size counts the terminating null.
					If RegQueryValueEx(SubKey, "DisplayName", 0, DisplayType, vbNullString, DisplayBufferSize) = ERROR_SUCCESS Then
						If DisplayType = REG_SZ Then
							TempDisplayName = Space(DisplayBufferSize)
							Call RegQueryValueEx(SubKey, "DisplayName", 0, 0, TempDisplayName, DisplayBufferSize)
							If DisplayBufferSize > 0 Then
								TempDisplayName = Left(TempDisplayName, DisplayBufferSize - 1)
							End If
							If TempDisplayName <> "" Then
								LstOfPrg = TempDisplayName
								DisplayVerBufferSize = 0
								' The version is added only when DisplayVersion is also REG_SZ and
								' non-empty; otherwise the line holds just the name.
								If RegQueryValueEx(SubKey, "DisplayVersion", 0, DisplayType, vbNullString, DisplayVerBufferSize) = ERROR_SUCCESS Then
									If DisplayType = REG_SZ Then
										TempDisplayVersion = Space(DisplayVerBufferSize)
										Call RegQueryValueEx(SubKey, "DisplayVersion", 0, 0, TempDisplayVersion, DisplayVerBufferSize)
										If DisplayVerBufferSize > 0 Then
											TempDisplayVersion = Left(TempDisplayVersion, DisplayVerBufferSize - 1)
										End If
										If TempDisplayVersion <> "" Then
											LstOfPrg = LstOfPrg & ",Ver: " & TempDisplayVersion
										Else
											LstOfPrg = LstOfPrg
										End If
									End If
								End If
							End If
							
							TempDisplayName = ""
							TempDisplayVersion = ""
						End If
					End If
					
					' Each opened subkey is closed and its handle zeroed before the next index,
					' whether or not a name was read.
					RegCloseKey(SubKey)
					SubKey = 0
				End If
				Iteration = Iteration + 1
				SoftwareUninstall = Space(128)
				KeyBufferSize = 128
				' LstOfPrg is reset on every pass, so a subkey without a usable name adds no line
				' and does not repeat the previous one.
				If LstOfPrg <> "" Then
					retVal = retVal & LstOfPrg & vbCrLf
				End If
				LstOfPrg = ""
			End While
			RegCloseKey(hKey1)
		End If
		' On a 64-bit system the enumeration runs a second time with a different access mask. An
		' entry seen in both passes therefore appears twice.
		If bIs64bit Then
			Iteration = 0
			If Trim(HkeyFrom) <> "" Then
				Result = RegOpenKeyEx(&H80000001, "Software\Microsoft\Windows\CurrentVersion\Uninstall", 0, &H20119, hKey1)
			Else
				Result = RegOpenKeyEx(HKEY_LOCAL_MACHINE, "Software\Microsoft\Windows\CurrentVersion\Uninstall", 0, &H20119, hKey1)
			End If
			If Result = ERROR_SUCCESS Then
				SoftwareUninstall = Space(128)
				KeyBufferSize = 128
				While RegEnumKeyEx(hKey1, Iteration, SoftwareUninstall, 255, 0, vbNullString, 0, ftTime) = ERROR_SUCCESS
					SoftwareUninstall = Left(SoftwareUninstall, KeyBufferSize)
					Result = RegOpenKeyEx(hKey1, SoftwareUninstall, 0, KEY_QUERY_VALUE, SubKey)
					If Result = ERROR_SUCCESS Then
						DisplayBufferSize = 0
						If RegQueryValueEx(SubKey, "DisplayName", 0, DisplayType, vbNullString, DisplayBufferSize) = ERROR_SUCCESS Then
							If DisplayType = REG_SZ Then
								TempDisplayName = Space(DisplayBufferSize)
								Call RegQueryValueEx(SubKey, "DisplayName", 0, 0, TempDisplayName, DisplayBufferSize)
								If DisplayBufferSize > 0 Then
									TempDisplayName = Left(TempDisplayName, DisplayBufferSize - 1)
								End If
								If TempDisplayName <> "" Then
									LstOfPrg = TempDisplayName
									DisplayVerBufferSize = 0
									If RegQueryValueEx(SubKey, "DisplayVersion", 0, DisplayType, vbNullString, DisplayVerBufferSize) = ERROR_SUCCESS Then
										If DisplayType = REG_SZ Then
											TempDisplayVersion = Space(DisplayVerBufferSize)
											Call RegQueryValueEx(SubKey, "DisplayVersion", 0, 0, TempDisplayVersion, DisplayVerBufferSize)
											If DisplayVerBufferSize > 0 Then
												TempDisplayVersion = Left(TempDisplayVersion, DisplayVerBufferSize - 1)
											End If
											If TempDisplayVersion <> "" Then
												LstOfPrg = LstOfPrg & ",Ver: " & TempDisplayVersion
											Else
												LstOfPrg = LstOfPrg
											End If
										End If
									End If
								End If
								
								TempDisplayName = ""
								TempDisplayVersion = ""
							End If
						End If
						
						RegCloseKey(SubKey)
						SubKey = 0
					End If
					Iteration = Iteration + 1
					SoftwareUninstall = Space(128)
					KeyBufferSize = 128
					If LstOfPrg <> "" Then
						retVal = retVal & LstOfPrg & vbCrLf
					End If
					LstOfPrg = ""
				End While
				RegCloseKey(hKey1)
			End If
		End If
		' Both passes are combined and sorted by BubbleSort on the vbCrLf separator before the
		' header is prefixed.
		retVal = BubbleSort(retVal, 0, vbCrLf)
		List_Installed_Prgs = "INSTALLED SOFTWARES  - " & Now & vbCrLf & vbCrLf & retVal
		Exit Function
		
ErrHandlr: 
		msglog(Err.Description & Space(10) & "List_Installed_Prgs", False, True)
		Exit Function
	End Function
End Module
