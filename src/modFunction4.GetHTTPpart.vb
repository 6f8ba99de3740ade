' Chooses the URL scheme prefix from the OS version text: https by default, but http for Windows
' XP before Service Pack 3 and for Windows Server 2003 or 2003 R2 before Service Pack 2. On any
' error it stays https, appends the error to schema_error and logs it.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Module modFunction4
	Function GetHTTPpart(Optional ByRef schema_error As String = "") As String

		On Error GoTo pHandler

		GetHTTPpart = "https://"

		Dim OS_Ver As String
		OS_Ver = get_OS_Version(schema_error)
		If InStr(1, OS_Ver, "Windows XP", CompareMethod.Text) > 0 Then
			' Stripping the prefix leaves the pack number, so "Windows XP Service Pack 2" gives
			' Val 2 and http; text without a pack gives 0.
			If Val(Replace(OS_Ver, "Windows XP Service Pack", "", 1, -1, CompareMethod.Text)) < 3 Then
				GetHTTPpart = "http://"
			End If
		ElseIf InStr(1, OS_Ver, "Windows Server 2003", CompareMethod.Text) > 0 Then
			' The R2 exclusion is needed because R2 text does not strip to a number here, so Val
			' would give 0 and wrongly choose http.
			If InStr(1, OS_Ver, "Windows Server 2003 R2", CompareMethod.Text) = 0 AndAlso Val(Replace(OS_Ver, "Windows Server 2003 Service Pack", "", 1, -1, CompareMethod.Text)) < 2 Then
				GetHTTPpart = "http://"
				GoTo FoundXP
			End If
			If InStr(1, OS_Ver, "Windows Server 2003 R2", CompareMethod.Text) > 0 AndAlso Val(Replace(OS_Ver, "Windows Server 2003 R2 Service Pack", "", 1, -1, CompareMethod.Text)) < 2 Then
				GetHTTPpart = "http://"
				GoTo FoundXP
			End If
		End If
FoundXP: 
		On Error GoTo 0

		Exit Function

pHandler: 
		GetHTTPpart = "https://"

		schema_error = schema_error & Space(10) & "$%$ Proc: GetHTTPpart " & " Error :" & Err.Description & " $%$"
		msglog(Err.Description & Space(10) & "GetHTTPpart", False, True)
	End Function

End Module
