' Helpers shared across the program: building a Windows shortcut through WScript.Shell, formatting
' amounts with Indian digit grouping, patching a PDF's page tree to drop pages, turning a date
' into a yyyymmdd string, deleting a file with retries, and passing a demo flag on to CommonObj.
' The globals GST_Software and ay_First_part decide how currformat rounds. CutPdfPage writes to a
' temp file and then relies on KillFileNew and MoveFileNew to swap it in. Every routine logs its
' errors through msglog or SpecialErrorMsgLog and returns rather than raising them.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports System.Math
Imports System.Text

Partial Module ModFilter
	
	''' <summary>
	''' Creates or overwrites a .lnk file in dest pointing at SorPath. Any failure, including a
	''' SorPath with no backslash, ends in the handler, which logs it and leaves no shortcut behind.
	''' </summary>
	Public Sub CreateShortCutAtDest(ByVal SorPath As String, ByVal dest As String, Optional ByVal LinkName As String = "", Optional ByRef Commandline As String = "", Optional ByRef IconFilePath As String = "")
		
		On Error GoTo ErrHandler
		
		Dim objFSO As New Scripting.FileSystemObject
		Dim objShortcut As Object
		Dim obWs As Object
		Dim objDestFileName As String
		obWs = CreateObject("WScript.Shell")
		
		' With no LinkName, the shortcut takes the target's file name after its last backslash, so
		' "C:\App\run.exe" gives "run.exe.lnk".
		If LinkName = "" Then LinkName = VB.Mid(SorPath, InStrRev(SorPath, "\") + 1)
		
		objDestFileName = objFSO.BuildPath(dest, "\" & LinkName & ".lnk")
		' An existing shortcut of the same name is deleted first so that it is replaced rather
		' than merged.
		If objFSO.FileExists(objDestFileName) Then
			objFSO.DeleteFile(objDestFileName, True)
		End If
		
		objShortcut = obWs.CreateShortCut(objDestFileName)
		
		objShortcut.TargetPath = SorPath
		' If an icon path is given but does not exist, no icon is set at all; only an empty
		' IconFilePath falls back to the target's own first icon.
		If IconFilePath <> "" Then
			If objFSO.FileExists(IconFilePath) Then
				objShortcut.IconLocation = IconFilePath
			End If
		Else
			objShortcut.IconLocation = SorPath & ", 0"
		End If
		objShortcut.Description = SorPath
		
		If Trim(Commandline) <> "" Then
			objShortcut.Arguments = Commandline
		End If
		' The working directory is the target's folder; InStrRev returns 0 when there is no
		' backslash, and the negative length then raises an error.
		objShortcut.WorkingDirectory = VB.Mid(SorPath, 1, InStrRev(SorPath, "\") - 1)
		objShortcut.save()
		
		Exit Sub
ErrHandler: 
		msglog(Err.Description & Space(10) & "CreateShortCutAtRoot", False, True)
	End Sub
	
	''' <summary>
	''' Returns inrs_main with Indian grouping (last three digits, then pairs) and its decimals.
	''' Minus signs and existing commas are stripped first and the sign is put back at the end. On
	''' error, whatever currformat held at that point is returned after logging.
	''' </summary>
	Public Function currformat(ByRef inrs_main As String, Optional ByRef NonEmptyFlag As Boolean = True, Optional ByRef DataType As String = "", Optional ByVal Avoid_decimal_cutTwodigit As Boolean = False, Optional ByVal fromprocessformula As Boolean = False) As String
		
		On Error GoTo Err_
		
		' A DataType starting with "KA" keeps every decimal digit instead of cutting to two.
		If Mid(Trim(DataType), 1, 2) = "KA" Then
			Avoid_decimal_cutTwodigit = True
		End If
		
		Dim num As Double
		Dim strDeci As String
		Dim strAmtWithoutPaisa As String
		Dim inrs As String
		
		inrs = Replace((inrs_main), ",", "")
		Dim signFlag As Short
		' A "-" anywhere marks the value negative; the digits are then made positive by deleting
		' the dash (GST) or by negating the number.
		If InStr(1, inrs, "-") <> 0 Then
			signFlag = -1
			If GST_Software = 1 Then
				inrs = Replace(inrs, "-", "")
			Else
				inrs = CStr(CDbl(inrs) * -1)
			End If
		Else
			signFlag = 1
		End If
		
		Dim pos As Integer
		pos = InStr(1, inrs, ".")
		
		If GST_Software = 1 Then
			If inrs <> "" And DataType <> "" Then
				If Mid(Trim(DataType), 1, 2) = "KS" Or Mid(Trim(DataType), 1, 2) = "KC" Then
					If pos > 0 Then
						' More than two decimals are rounded half-up to two: "12.345" gives
						' 1234.5, then Int(1235.0) = 1235, then 12.35.
						If Len(Mid(inrs, pos + 1)) > 2 Then
							num = Val(inrs)
							num = num * 100
							num = Int(num + 0.5)
							If ay_First_part >= 2023 Then
								num = Convert_to_cdec(num) / 100
							Else
								num = num / 100
							End If
							inrs = CStr(num)
							pos = InStr(1, inrs, ".")
						End If
					End If
					' Two-decimal output is guaranteed for KS/KC types: "12.3" becomes "12.30" and
					' "12" becomes "12.00".
					If pos > 0 Then
						strDeci = Mid(inrs, pos + 1, 2)
						If Len(strDeci) = 1 Then inrs = inrs & "0"
					Else
						inrs = inrs & ".00"
					End If
					pos = InStr(1, inrs, ".")
				End If
			End If
		Else
			Dim scenarioCheck As Integer
			If ay_First_part >= 2024 Then
				' Outside GST, rounding only happens from assessment year 2024, for calls from the
				' formula path that have not asked to keep all decimals.
				If fromprocessformula And Not Avoid_decimal_cutTwodigit Then
					scenarioCheck = 1
				Else
					scenarioCheck = 0
				End If
			Else
				scenarioCheck = 0
			End If

			If scenarioCheck = 1 Then
				If pos > 0 Then
					If Len(Mid(inrs, pos + 1)) > 2 Then
						num = Val(inrs)
						num = num * 100
						num = Int(num + 0.5)
						num = Convert_to_cdec(num) / 100
						inrs = CStr(num)
						pos = InStr(1, inrs, ".")
					End If
				End If
			End If
		End If
		
		' Without the KA option the decimals are cut to two characters, not rounded, unless an
		' earlier branch already rounded them.
		If pos > 0 Then
			If Avoid_decimal_cutTwodigit = False Then
				strDeci = Mid(inrs, pos + 1, 2)
			Else
				strDeci = Mid(inrs, pos + 1)
			End If
			strAmtWithoutPaisa = Mid(inrs, 1, pos - 1)
		Else
			strDeci = CStr(0)
			strAmtWithoutPaisa = inrs
		End If
		
		' The case is chosen from the length of the numeric value, so leading zeros do not count,
		' but the slices are taken from the string itself.
		Select Case Len(CStr(Val(strAmtWithoutPaisa)))
			Case 0, 1, 2, 3
				currformat = strAmtWithoutPaisa
			Case 4
				currformat = Mid(strAmtWithoutPaisa, 1, 1) & "," & Mid(strAmtWithoutPaisa, 2)
			Case 5
				currformat = Mid(strAmtWithoutPaisa, 1, 2) & "," & Mid(strAmtWithoutPaisa, 3)
			Case 6
				currformat = Mid(strAmtWithoutPaisa, 1, 1) & "," & Mid(strAmtWithoutPaisa, 2, 2) & "," & Mid(strAmtWithoutPaisa, 4)
			Case 7
				currformat = Mid(strAmtWithoutPaisa, 1, 2) & "," & Mid(strAmtWithoutPaisa, 3, 2) & "," & Mid(strAmtWithoutPaisa, 5)
			Case 8
				currformat = Mid(strAmtWithoutPaisa, 1, 1) & "," & Mid(strAmtWithoutPaisa, 2, 2) & "," & Mid(strAmtWithoutPaisa, 4, 2) & "," & Mid(strAmtWithoutPaisa, 6)
			Case 9
				currformat = Mid(strAmtWithoutPaisa, 1, 2) & "," & Mid(strAmtWithoutPaisa, 3, 2) & "," & Mid(strAmtWithoutPaisa, 5, 2) & "," & Mid(strAmtWithoutPaisa, 7)
			Case Else
				' Ten or more digits keep everything before the last seven in one group:
				' "1234567890" gives "123,45,67,890".
				currformat = Mid(strAmtWithoutPaisa, 1, Len(strAmtWithoutPaisa) - 7) & "," & Mid(strAmtWithoutPaisa, Len(strAmtWithoutPaisa) - 6, 2) & "," & Mid(strAmtWithoutPaisa, Len(strAmtWithoutPaisa) - 4, 2) & "," & Mid(strAmtWithoutPaisa, Len(strAmtWithoutPaisa) - 2)
		End Select
		
		' With NonEmptyFlag off, a zero fraction is dropped, so "5.00" prints as "5".
		If NonEmptyFlag = False Then
			If Val(strDeci) = 0 Then
				pos = 0
			End If
		End If
		If pos Then
			currformat = currformat & "." & strDeci
		End If
		If signFlag = -1 Then
			currformat = "-" & currformat
		End If
		
		' Also with NonEmptyFlag off, a result that Val reads as zero, such as "0" or "-0",
		' becomes an empty string.
		If NonEmptyFlag = False Then
			If Val(currformat) = 0 Then
				currformat = ""
			End If
		End If
		
		Exit Function
Err_: 
		SpecialErrorMsgLog(Err.Description, "currformat", "inrs_main=" & inrs_main & ", NonEmptyFlag=" & NonEmptyFlag & ", DataType=" & DataType & ", Avoid_decimal_cutTwodigit=" & Avoid_decimal_cutTwodigit & ", num=" & num, Nothing, True, False, False, False, -1)
		
	End Function
	
	''' <summary>
	''' Edits the PDF's single Pages object so that the listed 1-based pages no longer count.
	''' pageObj returns the edited text of that object, while the file itself is patched byte by
	''' byte and replaced.
	''' </summary>
	Public Sub CutPdfPage(ByRef filename As String, ByRef PageNo As String, ByVal WinTmppath As String, ByRef pageObj As String)
		
		Dim i As Integer
		
		On Error GoTo ErrorHandler
		
		' FreeFile() can be used to get a free file number
		Dim fnum, openFnum, rCount, lngLoopCtr As Integer
		Dim ch() As Byte
		Dim pdfBytes() As Byte

		Dim fdat, astrPage, str, kids, kids1, countStr, strbyte As String
		Dim arrPageToBeCut(), arrKids() As String
		Dim lngPage, lngCount, ObjPosAndKidsPos, lngKidsPos, idx, x, bytePos, objPos, s2, s3, s4 As Integer
		Dim arrBytesAtEnd As String
		Dim objFSO As New Scripting.FileSystemObject
		
		arrPageToBeCut = Split(PageNo, ",")
		If PageNo = "" Then
			lngLoopCtr = -1
		Else
			lngLoopCtr = UBound(arrPageToBeCut)
		End If
		' At least two comma-separated entries are needed: "3" alone gives UBound 0 and exits,
		' while "3," or "3,5" go on.
		If lngLoopCtr < 1 Then Exit Sub
		
		astrPage = "/Type /Catalog"
		arrBytesAtEnd = "/Type /Pages"
		kids = "Kids ["
		
		pdfBytes = FileBytesRead((filename), 0)
		
		fdat = System.Text.Encoding.ASCII.GetString(pdfBytes)
		
		' Only the first 10000 characters are searched. ASCII decoding gives one character per
		' byte, so text positions map straight onto pdfBytes indexes.
		fdat = Mid(fdat, 1, 10000)
		
		lngPage = InStr(1, fdat, astrPage, CompareMethod.Text)
		ObjPosAndKidsPos = InStr(1, fdat, arrBytesAtEnd, CompareMethod.Text)
		pageObj = Mid(fdat, 1, ObjPosAndKidsPos)
		' The Pages object text starts just after the last "endobj" before the Pages marker and
		' runs through the next "endobj", then is trimmed back to the start of its "0 obj" line.
		lngKidsPos = InStrRev(pageObj, "endobj", -1, CompareMethod.Text) + Len("endobj") + Len(Chr(10))
		pageObj = Mid(fdat, lngKidsPos, InStr(lngKidsPos, fdat, "endobj", CompareMethod.Text) + Len("endobj") - lngKidsPos + 1)
		If InStrRev(Mid(pageObj, 1, InStr(1, pageObj, "0 obj") - 1), Chr(10)) > 0 Then
			pageObj = Mid(pageObj, InStrRev(Mid(pageObj, 1, InStr(1, pageObj, "0 obj") - 1), Chr(10)) + Len(Chr(10)))
		End If
		kids1 = Mid(pageObj, InStr(1, pageObj, kids, CompareMethod.Text) + Len(kids))
		kids1 = Mid(kids1, 1, InStr(1, kids1, "]") - 1)
		
		' A "|" after each " 0 R" splits the Kids array into one entry per page reference.
		str = Replace(kids1, " 0 R", " 0 R|", 1, -1, CompareMethod.Text)
		arrKids = Split(str, "|")
		
		If str = "" Then
			lngCount = -1
		Else
			lngCount = UBound(arrKids)
		End If
		
		For idx = LBound(arrPageToBeCut) To lngLoopCtr
			If Trim(arrPageToBeCut(idx)) <> "" Then
				arrKids(arrPageToBeCut(idx) - 1) = ""
				i = i + 1
			End If
		Next idx
		str = Join(arrKids, "")
		While InStr(1, str, Chr(10) & Chr(10)) > 0
			str = Replace(str, Chr(10) & Chr(10), Chr(10))
		End While
		pageObj = Replace(pageObj, kids1, str, 1, -1, CompareMethod.Text)
		lngKidsPos = InStr(1, pageObj, "/Count ", CompareMethod.Text)
		
		countStr = Mid(pageObj, lngKidsPos, InStr(lngKidsPos, pageObj, Chr(10)) - lngKidsPos)
		' The old count minus the number of pages blanked gives the new /Count in pageObj.
		lngKidsPos = Mid(countStr, InStrRev(countStr, Space(1)) + 1) - i
		pageObj = Replace(pageObj, countStr, "/Count " & CStr(lngKidsPos), 1, -1, CompareMethod.Text)
		If lngPage > 0 And ObjPosAndKidsPos > 0 Then
			' The byte patch only goes ahead when the catalog and the pages markers each occur
			' exactly once in the searched text.
			If InStr(lngPage + 1, fdat, astrPage, CompareMethod.Text) = 0 And InStr(ObjPosAndKidsPos + 1, fdat, arrBytesAtEnd, CompareMethod.Text) = 0 Then
				strbyte = Mid(fdat, 1, ObjPosAndKidsPos)
				objPos = InStrRev(strbyte, " obj")
				s4 = InStr(ObjPosAndKidsPos, fdat, "EndObj", CompareMethod.Text) - 1
				' InStr is 1-based, so subtracting one leaves s2 as the 0-based index of the first
				' count digit, and s3 as the 0-based index of the byte just after "Kids [".
				s2 = InStr(objPos, fdat, "/Count ", CompareMethod.Text) + Len("/Count ") - 1
				s3 = InStr(objPos, fdat, kids, CompareMethod.Text) + Len(kids) - 1
				If s2 > s4 Then
					msglog("/Count is found after endObjCutPdfPage", False, True)
					Exit Sub
				End If
				For idx = LBound(arrPageToBeCut) To lngLoopCtr
					If Trim(arrPageToBeCut(idx)) <> "" Then
						' The page count is edited in place, padded with spaces to its old width,
						' and the kids below are moved rather than removed, so the file keeps its
						' exact byte length.
						countStr = ""
						x = s2
						Do While Chr(pdfBytes(x)) >= "0" And Chr(pdfBytes(x)) <= "9"
							countStr = countStr & Chr(pdfBytes(x))
							x = x + 1
						Loop
						' The count is decremented and padded to its old width: "10" becomes "9 ".
						countStr = CStr(Val(countStr) - 1).PadRight(Len(countStr))
						For x = 0 To Len(countStr) - 1
							pdfBytes(s2 + x) = Asc(countStr.Chars(x))
						Next x
						rCount = 0
						bytePos = s3
						' The scan stops just after the (page-1)th "R", which is where the wanted
						' reference starts; for page 1 it stays at s3.
						Do While rCount < Val(Trim(arrPageToBeCut(idx))) - 1
							If Chr(pdfBytes(bytePos)) = "R" Then rCount = rCount + 1
							bytePos = bytePos + 1
						Loop
						' ch takes the bytes from there through the next "R", the whole " n 0 R"
						' reference.
						For x = bytePos To InStr(bytePos + 1, fdat, "R") - 1
							ReDim Preserve ch(x - bytePos)
							ch(x - bytePos) = pdfBytes(x)
						Next x
						bytePos = InStr(bytePos + 1, fdat, "R")
						' Later references shift left by the length of ch up to "]", and ch is
						' then written just before "]".
						While Chr(pdfBytes(bytePos)) <> "]"
							pdfBytes(bytePos - UBound(ch) - 1) = pdfBytes(bytePos)
							bytePos = bytePos + 1
						End While
						bytePos = bytePos - UBound(ch) - 1
						For x = 0 To UBound(ch)
							pdfBytes(bytePos) = ch(x)
							bytePos = bytePos + 1
						Next x
					End If
				Next idx
			Else
				msglog("Cataloge/Page found more than once  CutPdfPage", False, True)
				Exit Sub
			End If
		Else
			msglog("Cataloge/Page not foundCutPdfPage", False, True)
			Exit Sub
		End If
		' openFnum records the open file so that the handler can close it if FilePut fails.
		fnum = FreeFile()
		FileOpen(fnum, WinTmppath & "\PageCut.pdf", OpenMode.Binary, OpenAccess.Write, OpenShare.Shared)
		openFnum = fnum
		FilePut(fnum, pdfBytes)
		FileClose(fnum)
		openFnum = 0
		KillFileNew(filename, "CutPdfPage")
		MoveFileNew(WinTmppath & "\PageCut.pdf", filename, "CutPdfPage")
		arrPageToBeCut = Nothing
		Erase ch
		pdfBytes = Nothing
		Exit Sub
		
ErrorHandler: 
		msglog(Err.Description & Space(10) & "CutPdfPage", False, True)
		If openFnum <> 0 Then
			FileClose(openFnum)
		End If
	End Sub
	
	''' <summary>
	''' Returns the date as "yyyymmdd", or "0" when datevalidity rejects it; 5 March 2021 gives
	''' "20210305". On error it logs and returns an empty result.
	''' </summary>
	Public Function DateToNumber(ByVal inputdate As String, Optional ByRef mmddcheck As Byte = 0, Optional ByRef yyyycheck As Byte = 0) As String
		
		On Error GoTo ErrorHandler
		
		Dim Dday, DMonth, DYear As String
		
		inputdate = datevalidity(inputdate, mmddcheck, yyyycheck)
		
		If inputdate = "" Then
			DateToNumber = CStr(0)
			Exit Function
		End If
		Dday = DateAndTime.Day(CDate(inputdate))
		If Len(Dday) = 1 Then Dday = "0" & Dday
		
		DMonth = DateAndTime.Month(CDate(inputdate))
		If Len(DMonth) = 1 Then DMonth = "0" & DMonth
		
		DYear = DateAndTime.Year(CDate(inputdate))
		
		' Zero-padded month and day make the strings sort and compare in date order.
		DateToNumber = DYear & DMonth & Dday
		
		Exit Function
ErrorHandler: 
		msglog(Err.Description & Space(10) & "DateToNumber", False, True)
	End Function
	
	''' <summary>
	''' Returns True when the file is gone or never existed. A failed delete is retried up to five
	''' times, half a second apart, and returns False after that.
	''' </summary>
	Public Function DeleteFileNew(ByVal filename As String, ByVal Proc_name As String, Optional ByRef schema_error As String = "") As Boolean
		
		On Error GoTo Err_
		
		Dim objFSO As Scripting.FileSystemObject
		Dim errorCount As Byte
		
		objFSO = New Scripting.FileSystemObject
		If objFSO.FileExists(filename) Then
			objFSO.DeleteFile(filename, True)
		End If
		DeleteFileNew = True
		objFSO = Nothing
		Exit Function
Err_: 
		schema_error = schema_error & Space(10) & "$%$ Proc: DeleteFileNew   Error :" & Err.Description & " $%$"
		' Resume reruns the failing statement; errorCount lives for the whole call, so it reaches
		' 5 and stops, by which time schema_error has gained six entries.
		If errorCount < 5 Then
			errorCount = errorCount + 1
			msglog(Err.Description & Space(10) & "Called ProcName:" & Proc_name & ", FileName:" & filename & ", errorCount:" & errorCount & Space(10) & "DeleteFileNew", False, True)
			Sleep(500)
			Resume
		End If
		msglog(Err.Description & Space(10) & "Called ProcName:" & Proc_name & ", FileName:" & filename & Space(10) & "DeleteFileNew", False, True)
		objFSO = Nothing
	End Function

	''' <summary>
	''' Passes Is_retrieve by reference to CommonObj so the callee can change it; errors are only
	''' logged.
	''' </summary>
	Public Sub demo_setting(ByRef Is_retrieve As Boolean)
		On Error GoTo ErrorHandler
		Call CommonObj.demo_setting_fromDll(Is_retrieve)
		Exit Sub
ErrorHandler: 
		msglog(Err.Description & Space(10) & "demo_setting", False, True)
	End Sub
	
End Module
