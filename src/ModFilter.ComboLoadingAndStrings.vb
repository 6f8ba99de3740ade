' Helper routines for the module: filling combo boxes with assessment-year labels and with status
' names from the status_chr table, turning a grid into one delimited string, finding whole-word
' matches, capitalising words, deleting a file with retries, and granting the application folder
' full trust under the .NET Framework security policy. The routines do not call one another; they
' read shared module state such as curdir1, InstalledSetupOption, GST_Software and the conothers
' connection. Most report failures through msglog with their own name appended, rather than
' raising them to the caller.
Option Strict Off
Option Explicit On
Partial Module ModFilter
	
	
	
	
	''' <summary>
	''' Passes all four ByRef arguments on to CommonObj, so the caller sees whatever values that
	''' call writes back; an error there is only logged.
	''' </summary>
	Public Sub GetYourInfoDetails(Optional ByRef YourinfoslNum As String = "", Optional ByRef OfnigerSlno As String = "", Optional ByRef return_any As Boolean = True, Optional ByRef emailstr As String = "")
		
		On Error GoTo gotError
		Dim ArgsArr(CSIDL_USERAPPDATA - 1) As String
		CommonObj.GetYourInfoDetails_fromdll(YourinfoslNum, OfnigerSlno, return_any, emailstr)
		Exit Sub
gotError: 
		msglog(Err.Description & Space(10) & "GetYourInfoDetails", False, True)
	End Sub
	
	''' <summary>
	''' Serialises the smallest block starting at (tprw, tpcl) that still holds every non-blank
	''' cell. Two scans find its right and bottom edges, and then the cells are written row by row.
	''' Any separator found inside a cell is doubled so it can be told from a real separator, and
	''' empty cells are written as "?".
	''' </summary>
	Public Function gridToString(ByVal msfg As AxwingridCAERPV1.Axwingrid, ByVal tblsep As String, ByVal rowsep As String, ByVal colsep As String, Optional ByVal tprw As Integer = 0, Optional ByVal tpcl As Integer = 0) As String
		
		On Error GoTo gotError
		Dim mywstr As String
		Dim strarr() As String
		Dim rowcnt, colcnt As Integer
		Dim myidx As Integer = 0
		Dim rem_col As Integer = -1
		Dim rem_row As Integer = -1
		
		' Scans columns from the right; the first column with any cell that is non-blank after
		' Trim, from tprw down, becomes rem_col.
		For colcnt = msfg.Cols - 1 To tpcl Step -1
			For rowcnt = tprw To msfg.Rows - 1
				If Trim(msfg.TextMatrix(rowcnt, colcnt)) <> "" Then
					rem_col = colcnt
					Exit For
				End If
			Next 
			If rem_col <> -1 Then Exit For
		Next 
		
		' The row scan only looks at columns tpcl to rem_col, so if every cell is blank rem_col
		' stays -1, no column is checked and rem_row also stays -1.
		For rowcnt = msfg.Rows - 1 To tprw Step -1
			For colcnt = tpcl To rem_col
				If Trim(msfg.TextMatrix(rowcnt, colcnt)) <> "" Then
					rem_row = rowcnt
					Exit For
				End If
			Next 
			If rem_row <> -1 Then Exit For
		Next 
		
		For rowcnt = tprw To rem_row
			For colcnt = tpcl To rem_col
				ReDim Preserve strarr(myidx)
				mywstr = msfg.TextMatrix(rowcnt, colcnt)
				If mywstr = "" Then
					mywstr = "?"
				End If
				' colsep is doubled first, then rowsep, then tblsep. With colsep "|", the cell
				' "a|b" becomes "a||b".
				strarr(myidx) = Replace(Replace(Replace(mywstr, colsep, colsep & colsep), rowsep, rowsep & rowsep), tblsep, tblsep & tblsep)
				myidx = myidx + 1
			Next 
			' Each row's last cell gets rowsep appended before the Join. A 2x2 grid of "a","b" /
			' "c","" with colsep "|" and rowsep ";" yields "a|b;|c|?;".
			strarr(myidx - 1) = strarr(myidx - 1) & rowsep
		Next 
		gridToString = Join(strarr, colsep)
		Exit Function
gotError: 
		msglog(Err.Description & Space(10) & "gridToString", False, True)
	End Function
	
	''' <summary>
	''' Returns the position of the first match of search at or after start whose neighbouring
	''' characters are neither letters A-Z (checked in upper case) nor underscore, so digits and
	''' punctuation count as word boundaries. Returns 0 when no such match exists.
	''' </summary>
	Public Function InstrWord(ByRef start As Object, ByRef text As Object, ByRef search As Object, ByRef compareMethod As Object) As Integer
        Dim ret As Integer
        On Error GoTo gotError
        Dim ret_Code As Integer = 0
        ' InStr is called with ret_Code + 1, so starting one below start makes the first search
        ' begin exactly at start, and each later pass resumes one past the rejected hit.
        ret_Code = CInt(start - 1)
		Do 
			ret_Code = InStr(ret_Code + 1, CStr(text), CStr(search), CInt(compareMethod))
			If ret_Code = 0 Then
				InstrWord = ret_Code
				Exit Function
			End If
			
			If ret_Code > 1 Then
				ret = Asc(UCase(Mid(CStr(text), ret_Code - 1, 1)))
			Else
				ret = Asc(" ")
			End If
			
			If (ret < Asc("A") Or ret > Asc("Z")) And ret <> Asc("_") Then
				' Appending a space means a match at the very end of the text sees a space after
				' it and counts as a word end; Asc takes only the first character. For search "ab"
				' in "xab ab", position 2 is rejected (preceded by X) and 5 is returned.
				ret = Asc(UCase(Mid(CStr(text), ret_Code + Len(search), 1)) & " ")
				If (ret < Asc("A") Or ret > Asc("Z")) And ret <> Asc("_") Then
					InstrWord = ret_Code
					Exit Function
				End If
			End If
		Loop 
		Exit Function
gotError: 
		msglog(Err.Description & "InstrWord", False, True)
	End Function
	
	''' <summary>
	''' Deletes filename and returns True. On failure it waits 500 ms and retries the same Kill,
	''' logging each attempt; after five retries it logs the file name with Proc_name and returns
	''' False.
	''' </summary>
	Public Function KillFileNew(ByVal filename As String, ByVal Proc_name As String) As Boolean
		
		On Error GoTo gotError
		Dim objfso As New Scripting.FileSystemObject
		Dim ErrorCount As Byte
		
		Kill(filename)
		KillFileNew = True
		objfso = Nothing
		Exit Function
gotError: 
		If ErrorCount < 5 Then
			
			ErrorCount = ErrorCount + 1
			msglog(Err.Description & Space(10) & "Called ProcName:" & Proc_name & ", errorCount:" & ErrorCount & Space(10) & "KillFileNew", False, True)
			Sleep(500)
            ' Resume re-runs the failed Kill; ErrorCount is a local of this call, so it keeps
            ' counting across the retries.
            Resume
        End If
		msglog(Err.Description & Space(10) & "Called ProcName:" & Proc_name & ", FileName:" & filename & Space(10) & "KillFileNew", False, True)
		objfso = Nothing
		
	End Function
	
	''' <summary>
	''' Fills cmb_passed with assessment-year labels such as "2024-2025", newest first. When
	''' InstalledSetupOption is 2, a year is listed only if its database exists under
	''' curdir1\dbmain, named "main" followed by the last two digits of both years, e.g.
	''' main2425.mdb.
	''' </summary>
	Public Sub load_asst_yr_combo(ByRef cmb_passed As System.Windows.Forms.ComboBox, Optional ByRef FromEnterMIS As Boolean = False, Optional ByRef LowerAy As String = "", Optional ByRef UpperAy As String = "")
		
		On Error GoTo gotError
		cmb_passed.Items.Clear()
		cmb_passed.ResetText()
		Dim show_flag As Boolean
		Dim filesobj As Scripting.FileSystemObject
		
		Dim cur_iter_yr As Integer
		
		' With GST_Software = 1 the list runs from 2024-2025 down to 2017-2018, and FromEnterMIS,
		' LowerAy and UpperAy are ignored.
		If GST_Software = 1 Then
			
			If InstalledSetupOption <> 2 Then
				For cur_iter_yr = CInt(Val(Mid("2024-2025", 1, 4))) To CInt("2017") Step -1
					cmb_passed.Items.Add(cur_iter_yr & "-" & cur_iter_yr + 1)
				Next 
			Else
				filesobj = New Scripting.FileSystemObjectClass
				For cur_iter_yr = CInt(Val(Mid("2024-2025", 1, 4))) To CInt("2017") Step -1
					If filesobj.FileExists(curdir1 & "\dbmain\main" & Mid(CStr(cur_iter_yr), 3) & Mid(CStr(cur_iter_yr + 1), 3) & ".mdb") Then
						cmb_passed.Items.Add(cur_iter_yr & "-" & cur_iter_yr + 1)
					End If
				Next 
			End If
			filesobj = Nothing
			Exit Sub
		End If
		
		' Otherwise ten years are offered, 2024-2025 down to 2015-2016, and none are added when
		' FromEnterMIS is True. The bounds are compared numerically with the starting year only,
		' so LowerAy "2020" keeps 2020-2021 and later, and blank bounds do not filter.
		If InstalledSetupOption <> 2 Then
			For cur_iter_yr = 0 To 9
				If Not FromEnterMIS Then
					show_flag = True
					If Trim(LowerAy) <> "" Then
						If (Val(Mid("2024-2025", 1, 4))) - cur_iter_yr < Val(LowerAy) Then
							show_flag = False
						End If
					End If
					If (show_flag = True) And Trim(UpperAy) <> "" Then
						If (Val(Mid("2024-2025", 1, 4))) - cur_iter_yr > Val(UpperAy) Then
							show_flag = False
						End If
					End If
					If show_flag Then
						cmb_passed.Items.Add(Val(Mid("2024-2025", 1, 4)) - cur_iter_yr & "-" & Val(Mid("2024-2025", 6)) - cur_iter_yr)
					End If
				End If
			Next 
		Else
			filesobj = New Scripting.FileSystemObjectClass
			For cur_iter_yr = 0 To 9
				If Not FromEnterMIS Then
					' For cur_iter_yr 3 the years become 2021 and 2022, giving main2122.mdb.
					If filesobj.FileExists(curdir1 & "\dbmain\main" & Mid(CStr(Val(CStr(Mid("2024-2025", 1, 4) - cur_iter_yr))), 3, 2) & Mid(CStr(Val(CStr(Mid("2024-2025", 6) - cur_iter_yr))), 3, 2) & ".mdb") Then
						show_flag = True
						If Trim(LowerAy) <> "" Then
							If (Val(Mid("2024-2025", 1, 4))) - cur_iter_yr < Val(LowerAy) Then
								show_flag = False
							End If
						End If
						If (show_flag = True) And Trim(UpperAy) <> "" Then
							If (Val(Mid("2024-2025", 1, 4))) - cur_iter_yr > Val(UpperAy) Then
								show_flag = False
							End If
						End If
						If show_flag Then
							cmb_passed.Items.Add(Val(Mid("2024-2025", 1, 4)) - cur_iter_yr & "-" & Val(Mid("2024-2025", 6)) - cur_iter_yr)
						End If
					End If
				End If
			Next 
		End If
		filesobj = Nothing
		Exit Sub
gotError: 
		msglog(Err.Description & Space(10) & "load_asst_yr_combo", False, True)
	End Sub
	
	''' <summary>
	''' Fills the combo with Display_Status values from status_chr in ordercol order, clearing it
	''' only when the table returns rows. With joint_status_flag True, it adds one item per distinct
	''' Actual_Status_Chr: the first display name met, followed by the other names sharing that
	''' code, comma-separated.
	''' </summary>
	Public Sub load_status_combo(ByRef cmb_passed_stat As Object, Optional ByRef joint_status_flag As Boolean = False)
		
		On Error GoTo gotError
		Dim rswrstatnew As New ADODB.Recordset
		Dim rswrstatnew1 As ADODB.Recordset
		Dim gotAlreadyFlag As String
		Dim checkingflgvl As String
		
		If joint_status_flag = False Then
			rswrstatnew.Open("select * from status_chr order by ordercol", conothers, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
			
			If Not rswrstatnew.EOF And Not rswrstatnew.BOF Then
				rswrstatnew.MoveFirst()
				cmb_passed_stat.Items.Clear()
				cmb_passed_stat.ResetText()
				Do While Not rswrstatnew.EOF
					cmb_passed_stat.Items.Add(rswrstatnew.Fields("Display_Status").Value)
					rswrstatnew.MoveNext()
				Loop 
			End If
		Else
			rswrstatnew.Open("select * from status_chr order by ordercol", conothers, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
			
			If Not rswrstatnew.EOF And Not rswrstatnew.BOF Then
				rswrstatnew.MoveFirst()
				cmb_passed_stat.Items.Clear()
				cmb_passed_stat.ResetText()
				' Seen codes are held as ",A,B,", so searching for ",code," matches whole codes
				' only. The text comparison makes codes that differ only in case count as the
				' same.
				gotAlreadyFlag = ","
				Do While Not rswrstatnew.EOF
					checkingflgvl = CStr(rswrstatnew.Fields("Actual_Status_Chr").Value)
					If InStr(1, gotAlreadyFlag & ",", "," & checkingflgvl & ",", CompareMethod.Text) = 0 Then
						gotAlreadyFlag = gotAlreadyFlag & checkingflgvl & ","
						cmb_passed_stat.Items.Add(rswrstatnew.Fields("Display_Status").Value)
						rswrstatnew1 = New ADODB.Recordset
						' Single quotes are doubled before both values are placed inside SQL
						' literals.
						rswrstatnew1.Open("select Display_status from status_chr where Actual_Status_Chr = '" & Replace(checkingflgvl, "'", "''") & "' and Display_status <> '" & Replace(rswrstatnew.Fields("Display_Status").Value.ToString, "'", "''") & "' order by ordercol", conothers, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
						If Not rswrstatnew1.EOF And Not rswrstatnew1.BOF Then
							rswrstatnew1.MoveFirst()
							Do While Not rswrstatnew1.EOF
								' The extra names go onto the item just added, which is always the
								' last one in the list.
								cmb_passed_stat.Items.item(cmb_passed_stat.Items.Count - 1) = cmb_passed_stat.Items.item(cmb_passed_stat.Items.Count - 1) & "," & rswrstatnew1.Fields("Display_Status").Value.ToString
								rswrstatnew1.MoveNext()
							Loop 
						End If
						rswrstatnew1.Close()
						rswrstatnew1 = Nothing
					End If
					rswrstatnew.MoveNext()
				Loop 
			End If
		End If
		rswrstatnew.Close()
		rswrstatnew = Nothing
		Exit Sub
gotError: 
		msglog(Err.Description & Space(10) & "load_status_combo", False, True)
		' rswrstatnew1 may still be Nothing here if the error came before any inner query.
		close_recordsetcommon(rswrstatnew, 0, 0, True)
		close_recordsetcommon(rswrstatnew1, 0, 0, True)
	End Sub
	
	
	''' <summary>
	''' Grants full trust to curdir1 through CasPol.exe, but only when running from the network,
	''' BigFirmLic is 0, CLRversion comes back True and the folder is not yet recorded. Recorded
	''' folders are kept in the registry value AppPathTrust, each ending with "?", and prefixing "?"
	''' to both sides of the search makes it match whole entries only. Returns True when nothing
	''' needed doing or CasPol.exe is absent; returns False on a failed step or an error.
	''' </summary>
	Public Function MakeDotNetExeTrusted(Optional ByVal bSilent As Boolean = True) As Boolean
		Dim CLRversion As Boolean
		
		On Error GoTo gotError
		Dim batFilePath, cmd As String
		Dim ObjFSO As Scripting.FileSystemObject
		Dim resultFilePath As String
		Dim AppTrustedOrNot As String
		Dim TempString As String
		Dim CASBatPath As String
		
		
		ObjFSO = New Scripting.FileSystemObjectClass
		MakeDotNetExeTrusted = False
		
		AppTrustedOrNot = regQuery_A_Key(HKEY_LOCAL_MACHINE, "SOFTWARE\Welrezo\DotnetFrameWork", "AppPathTrust", "")
		
		'Trust the application path only when it runs from the network and is not registered yet
		If STaxRunInNW And InStr(1, "?" & AppTrustedOrNot, "?" & curdir1 & "?", CompareMethod.Text) = 0 Then
			If BigFirmLic = 0 Then
				Call GetDotnetFrameworkVersion(CLRversion)
				If CLRversion Then
					batFilePath = CurUserAPPpath & "\Extractcaspol.bat"
					resultFilePath = CurUserAPPpath & "\ExtractResult.txt"
					
					CASBatPath = ObjFSO.GetSpecialFolder(Scripting.SpecialFolderConst.WindowsFolder).Path & "\Microsoft.NET\Framework\v2.0.50727\CasPol.exe"
					
					If ObjFSO.FileExists(CASBatPath) Then
						' Three commands run in order: turn policy-change prompting off, add a
						' FullTrust code group for all files under curdir1 beneath group 1.2, then
						' turn prompting back on. A failed step exits before the registry is
						' updated, so the folder is tried again on the next call.
						cmd = """" & CASBatPath & """" & " -pp off"
						If ChkbatFileSucess(batFilePath, resultFilePath, cmd, bSilent) = False Then
							msglog("'-pp off' cmd of caspol.exe was not successfull. MakeDotNetExeTrusted", False, True)
							Exit Function
						End If
						
						cmd = """" & CASBatPath & """" & " -m -ag 1.2 -url file:""" & curdir1 & """/* FullTrust "
						If ChkbatFileSucess(batFilePath, resultFilePath, cmd, bSilent) = False Then
							msglog("'-Full Trust' of caspol.exe cmd was not successfull. MakeDotNetExeTrusted", False, True)
							Exit Function
						End If
						
						cmd = """" & CASBatPath & """" & " -pp on"
						If ChkbatFileSucess(batFilePath, resultFilePath, cmd, bSilent) = False Then
							msglog("'-pp on' cmd was not successfull. MakeDotNetExeTrusted", False, True)
							Exit Function
						End If
						
						CreateKey("HKEY_LOCAL_MACHINE\SOFTWARE\Welrezo\DotnetFrameWork")
						' The stored list "C:\A?" becomes "C:\A?C:\B?", and a later search for
						' "?C:\B?" in "?C:\A?C:\B?" then succeeds.
						TempString = AppTrustedOrNot & curdir1 & "?"
						SetStringValue("HKEY_LOCAL_MACHINE\SOFTWARE\Welrezo\DotnetFrameWork", "AppPathTrust", TempString)
					End If
				End If
			End If
		End If
		'Application path is trusted successfully.
		MakeDotNetExeTrusted = True
		Exit Function
gotError: 
		msglog(Err.Description & Space(10) & "MakeDotNetExeTrusted", False, True)
	End Function
	
	''' <summary>
	''' Capitalises the first character of each piece of strText, where a piece runs up to and
	''' includes a space or period; the rest of each piece is kept as is, so "ab cd" becomes "Ab
	''' Cd". An empty string returns "".
	''' </summary>
	Public Function makestartupper(ByRef strText As String) As String
		
		On Error GoTo gotError
		Dim lenstr As Integer
		Dim spacptr, dotptr, i As Integer
		Dim partstr As String
		
		lenstr = Len(strText)
		
		i = 1
		makestartupper = ""
		
		i = 1
		Do While Not (i > lenstr)
			
			spacptr = InStr(i, strText, " ")
			dotptr = InStr(i, strText, ".")
			' A remaining space is always used before a nearer period, so periods only split
			' pieces after the last space: "ab.cd ef" gives "Ab.cd Ef", while "ab.cd" gives
			' "Ab.Cd".
			If spacptr <> 0 Then
				partstr = Mid(strText, i, spacptr - i + 1)
				makestartupper = makestartupper & UCase(Mid(partstr, 1, 1)) & Mid(partstr, 2)
				i = spacptr + 1
			Else
				If dotptr <> 0 Then
					partstr = Mid(strText, i, dotptr - i + 1)
					makestartupper = makestartupper & UCase(Mid(partstr, 1, 1)) & Mid(partstr, 2)
					i = dotptr + 1
				Else
					If i <= lenstr Then
						partstr = Mid(strText, i)
						makestartupper = makestartupper & UCase(Mid(partstr, 1, 1)) & Mid(partstr, 2)
					End If
					Exit Do
				End If
			End If
		Loop 
		Exit Function
gotError: 
		msglog(Err.Description & " test ", False, True)
		Exit Function
	End Function
End Module
