' Reads a tax return file as plain text, line by line, and returns one field: the PAN, the
' assessee name, the assessment year or the form name. A file with a JSON extension is searched
' for "KEY":"value" pairs. Any other file is searched for an opening tag, which may carry an
' ITRFORM: prefix depending on ay_First_part and the file's first lines. Matches are
' case-insensitive, and the value must sit on the same line as its key. A missing file or no match
' gives "". Errors are logged through msglog.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Scripting
Partial Module ModXML
	
	''' <summary>
	''' Neither ByRef argument is changed. WhichRecord is upper-cased before matching, and a value
	''' matching none of the four cases returns "" after the file is opened and closed.
	''' </summary>
	Public Function Get_Info_From_XML(ByRef filePath As String, ByRef WhichRecord As String) As String
		' VB 6.0
		'v8.3.7
		'  Routine Name		:   Get_Info_From_XML(filename,whichrecord)
		'  Routine Date		    :	05/07/2013
		'  Return value       :	String
		'  Input parameter	:	filename      fully qulifed path of xml file
		'                       whichrecord   which record to get info about
		'  Process			:	Get info from XML file
		On Error GoTo PROC_ERR
		' The FileSystemObject is used only to check that the file exists and to read its
		' extension; the reading itself uses VB file numbers.
		Dim c_FSO As New Scripting.FileSystemObject
		' Holds the open file number so PROC_ERR closes the file only if it was opened. Zero means
		' nothing is open.
		Dim FsoPtr As Integer
		Dim l_FileNo As Integer
		Dim c_Line As String
		Dim c_TagStart As String
        Dim c_out, ch_File_format As String
        Dim I As Integer

        Get_Info_From_XML = ""
		c_out = ""
        ch_File_format = ""
        If c_FSO.FileExists(filePath) = False Then
			c_FSO = Nothing
			Exit Function
		End If
        ' The extension is upper-cased, so both .json and .JSON take the JSON path. Every other
        ' extension, .xml included, is treated as XML.
        If VB.UCase(c_FSO.GetExtensionName(filePath)) = "JSON" Then
            ch_File_format = "JSON"
        End If
        l_FileNo = FreeFile
        FileOpen(l_FileNo, filePath, OpenMode.Input, OpenAccess.Default, OpenShare.Shared)

        FsoPtr = l_FileNo
        Dim ch_uniqueCode As String
        ch_uniqueCode = ""
        If ch_File_format = "" Then
            ' From 2018 on, the prefix is used only if xmlns:ITRForm= appears within the first two
            ' lines. Any line read here is consumed, so a field on that line is not found by the
            ' search below. For years before 2018 the prefix is always used.
            If ay_First_part >= 2018 Then
                For I = 1 To 2
                    If Not EOF(l_FileNo) Then
                        c_Line = LineInput(l_FileNo)
                        If InStr(1, c_Line, "xmlns:ITRForm=", CompareMethod.Text) > 0 Then
                            ch_uniqueCode = "ITRFORM:"
                            Exit For
                        End If
                    End If
                Next
            Else
                ch_uniqueCode = "ITRFORM:"
            End If
        End If
        ' The case labels must stay upper-case, spelling included, because WhichRecord is
        ' upper-cased before it is compared.
        Select Case VB.UCase(WhichRecord)
            Case "PAN"

                Do Until EOF(l_FileNo)
                    c_Line = LineInput(l_FileNo)
                    If ch_File_format = "" Then
                        ' The tag test runs on an upper-cased line with a binary compare, which
                        ' makes it case-insensitive. The value is taken from after the first ">"
                        ' on the line, so the tag must come first on its line. Example:
                        ' <ITRForm:PAN>X1</ITRForm:PAN> gives "X1</ITRForm:PAN>" and then "X1". If
                        ' no "<" follows, Mid receives a negative length and control jumps to
                        ' PROC_ERR.
                        If InStr(1, VB.UCase(c_Line), "<" & ch_uniqueCode & "PAN>", CompareMethod.Binary) > 0 Then
                            c_out = Mid(c_Line, InStr(1, c_Line, ">", CompareMethod.Binary) + 1)
                            c_out = Mid(c_out, 1, InStr(1, c_out, "<", CompareMethod.Binary) - 1)
                            Get_Info_From_XML = c_out
                            Exit Do
                        End If
                    Else
                        ' The quoted key is found in the upper-cased line and then located again
                        ' in the original line with a text compare. Its length is skipped, and the
                        ' value ends at the next quote. Example: "PAN":"X1", gives X1. Any space
                        ' between the colon and the quote prevents a match.
                        If InStr(1, VB.UCase(c_Line), Chr(34) & "PAN" & Chr(34) & ":" & Chr(34), CompareMethod.Binary) > 0 Then
                            c_out = Mid(c_Line, InStr(1, c_Line, Chr(34) & "PAN" & Chr(34) & ":" & Chr(34), CompareMethod.Text) + Len(Chr(34) & "PAN" & Chr(34) & ":" & Chr(34)))
                            c_out = Mid(c_out, 1, InStr(1, c_out, Chr(34), CompareMethod.Binary) - 1)
                            Get_Info_From_XML = c_out
                            Exit Do
                        End If
                    End If
                Loop
            Case "ASSESSE NAME"
                Do Until EOF(l_FileNo)
                    c_Line = LineInput(l_FileNo)
                    If ch_File_format = "" Then
                        ' The first name replaces the result, while the middle name and surname
                        ' are appended with a space. If there is no first name, the result starts
                        ' with a space, which LTrim removes at the end. The loop stops at the
                        ' surname, so name parts after it are ignored.
                        If InStr(1, VB.UCase(c_Line), "<" & ch_uniqueCode & "FIRSTNAME>", CompareMethod.Binary) > 0 Then
                            c_out = Mid(c_Line, InStr(1, c_Line, ">", CompareMethod.Binary) + 1)
                            c_out = Mid(c_out, 1, InStr(1, c_out, "<", CompareMethod.Binary) - 1)
                            Get_Info_From_XML = c_out
                        ElseIf InStr(1, VB.UCase(c_Line), "<" & ch_uniqueCode & "MIDDLENAME>", CompareMethod.Binary) > 0 Then
                            c_out = Mid(c_Line, InStr(1, c_Line, ">", CompareMethod.Binary) + 1)
                            c_out = Mid(c_out, 1, InStr(1, c_out, "<", CompareMethod.Binary) - 1)
                            Get_Info_From_XML = Get_Info_From_XML & " " & c_out
                        ElseIf InStr(1, VB.UCase(c_Line), "<" & ch_uniqueCode & "SURNAMEORORGNAME>", CompareMethod.Binary) > 0 Then
                            c_out = Mid(c_Line, InStr(1, c_Line, ">", CompareMethod.Binary) + 1)
                            c_out = Mid(c_out, 1, InStr(1, c_out, "<", CompareMethod.Binary) - 1)
                            Get_Info_From_XML = Get_Info_From_XML & " " & c_out
                            Exit Do
                        End If
                    Else
                        ' In JSON the middle name must be on the same line as the first name. The
                        ' loop ends when a surname is found.
                        If InStr(1, VB.UCase(c_Line), Chr(34) & "FIRSTNAME" & Chr(34) & ":" & Chr(34), CompareMethod.Binary) > 0 Then
                            c_out = Mid(c_Line, InStr(1, c_Line, Chr(34) & "FIRSTNAME" & Chr(34) & ":" & Chr(34), CompareMethod.Text) + Len(Chr(34) & "FIRSTNAME" & Chr(34) & ":" & Chr(34)))
                            c_out = Mid(c_out, 1, InStr(1, c_out, Chr(34), CompareMethod.Binary) - 1)
                            Get_Info_From_XML = c_out
                            If InStr(1, VB.UCase(c_Line), Chr(34) & "MIDDLENAME" & Chr(34) & ":" & Chr(34), CompareMethod.Binary) > 0 Then
                                c_out = Mid(c_Line, InStr(1, c_Line, Chr(34) & "MIDDLENAME" & Chr(34) & ":" & Chr(34), CompareMethod.Text) + Len(Chr(34) & "MIDDLENAME" & Chr(34) & ":" & Chr(34)))
                                c_out = Mid(c_out, 1, InStr(1, c_out, Chr(34), CompareMethod.Binary) - 1)
                                Get_Info_From_XML = Get_Info_From_XML & " " & c_out
                            End If
                        End If
                        ' This check runs on every line, whatever the first-name branch found. A
                        ' line holding all three keys therefore yields the full name in one pass.
                        If InStr(1, VB.UCase(c_Line), Chr(34) & "SURNAMEORORGNAME" & Chr(34) & ":" & Chr(34), CompareMethod.Binary) > 0 Then
                            c_out = Mid(c_Line, InStr(1, c_Line, Chr(34) & "SURNAMEORORGNAME" & Chr(34) & ":" & Chr(34), CompareMethod.Text) + Len(Chr(34) & "SURNAMEORORGNAME" & Chr(34) & ":" & Chr(34)))
                            c_out = Mid(c_out, 1, InStr(1, c_out, Chr(34), CompareMethod.Binary) - 1)
                            Get_Info_From_XML = Get_Info_From_XML & " " & c_out
                            Exit Do
                        End If
                    End If
                Loop
            Case "ASSESSMENTYEAR"
                ' The XML tag is built once, before the loop. The JSON branch builds its own
                ' quoted key instead.
                c_TagStart = "<" & ch_uniqueCode & "ASSESSMENTYEAR>"
                Do Until EOF(l_FileNo)
                    c_Line = LineInput(l_FileNo)
                    If ch_File_format = "" Then
                        If InStr(1, VB.UCase(c_Line), c_TagStart, CompareMethod.Binary) > 0 Then
                            c_out = Mid(c_Line, InStr(1, c_Line, ">", CompareMethod.Binary) + 1)
                            c_out = Mid(c_out, 1, InStr(1, c_out, "<", CompareMethod.Binary) - 1)
                            Get_Info_From_XML = c_out
                            Exit Do
                        End If
                    Else
                        If InStr(1, VB.UCase(c_Line), Chr(34) & "ASSESSMENTYEAR" & Chr(34) & ":" & Chr(34), CompareMethod.Binary) > 0 Then
                            c_out = Mid(c_Line, InStr(1, c_Line, Chr(34) & "ASSESSMENTYEAR" & Chr(34) & ":" & Chr(34), CompareMethod.Text) + Len(Chr(34) & "ASSESSMENTYEAR" & Chr(34) & ":" & Chr(34)))
                            c_out = Mid(c_out, 1, InStr(1, c_out, Chr(34), CompareMethod.Binary) - 1)
                            Get_Info_From_XML = c_out
                            Exit Do
                        End If
                    End If
                Loop
            Case "FORMNAME"
                ' Same single-field search as ASSESSMENTYEAR; only the tag and key differ.
                c_TagStart = "<" & ch_uniqueCode & "FORMNAME>" 'formname
                Do Until EOF(l_FileNo)
                    c_Line = LineInput(l_FileNo)
                    If ch_File_format = "" Then
                        If InStr(1, VB.UCase(c_Line), c_TagStart, CompareMethod.Binary) > 0 Then
                            c_out = Mid(c_Line, InStr(1, c_Line, ">", CompareMethod.Binary) + 1)
                            c_out = Mid(c_out, 1, InStr(1, c_out, "<", CompareMethod.Binary) - 1)
                            Get_Info_From_XML = c_out
                            Exit Do
                        End If
                    Else
                        If InStr(1, VB.UCase(c_Line), Chr(34) & "FORMNAME" & Chr(34) & ":" & Chr(34), CompareMethod.Binary) > 0 Then
                            c_out = Mid(c_Line, InStr(1, c_Line, Chr(34) & "FORMNAME" & Chr(34) & ":" & Chr(34), CompareMethod.Text) + Len(Chr(34) & "FORMNAME" & Chr(34) & ":" & Chr(34)))
                            c_out = Mid(c_out, 1, InStr(1, c_out, Chr(34), CompareMethod.Binary) - 1)
                            Get_Info_From_XML = c_out
                            Exit Do
                        End If
                    End If
                Loop
        End Select
        ' On the normal path the file is closed here, and FsoPtr is reset so that a later jump to
        ' PROC_ERR does not close it a second time.
        FileClose(l_FileNo)
        FsoPtr = 0

        c_FSO = Nothing
        ' Entity decoding runs for both formats. &amp; is replaced last, so "&amp;lt;" becomes
        ' "&lt;", not "<".
        Get_Info_From_XML = LTrim(VB.Replace(VB.Replace(VB.Replace(Get_Info_From_XML, "&gt;", ">", , , CompareMethod.Binary), "&lt;", "<", , , CompareMethod.Binary), "&amp;", "&", , , CompareMethod.Binary))
        If ch_File_format = "JSON" Then
            ' "\\" is collapsed before "\"" is turned into a quote. Doing it in the other order
            ' would make "\\" followed by a quote wrongly produce a bare quote.
            Get_Info_From_XML = Replace(Replace(Get_Info_From_XML, "\\", "\", , , CompareMethod.Binary), "\" & Chr(34), Chr(34), , , CompareMethod.Binary)
        End If
        Exit Function

PROC_ERR:
		' After logging, the function returns whatever had been assigned before the error, often
		' "" or a partial name.
		msglog(Err.Description & Space(10) & "Get_Info_From_XML", False, True)
		If FsoPtr Then FileClose(FsoPtr)
    End Function

End Module
