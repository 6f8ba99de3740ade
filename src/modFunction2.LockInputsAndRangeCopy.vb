' Marks chosen columns of a grid row as locked, and copies an Excel range to a string through the
' clipboard. chnageInputtoLocked reads a comma list of column numbers from column 11 and a
' matching value list from column 15, replaces the values of the chosen columns with a W marker,
' and writes the rebuilt list back to column 15.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Module modFunction2
	
	Public Sub chnageInputtoLocked(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef Rownum As Integer, Optional ByVal ColNo As Integer = - 1, Optional ByVal DontAvoidActionCol As Boolean = False, Optional ByVal ColsToLock As String = "", Optional ByRef addquestionmark As Boolean = False)
		On Error GoTo ErrHandler
		Dim TmpString As String
        Dim ColNumArr() As String
        Dim tmpUbound As Integer
		Dim tmpval As String
        Dim lbValuesArr() As String
        Dim TextCodeArr(,) As String
		Dim i As Integer
		
		
		TmpString = Trim(msfg1.get_TextMatrix(Rownum, 11))
		tmpval = Trim(msfg1.get_TextMatrix(Rownum, 15))
        TextCodeArr = form_SepCutArgArr("SepCut", ",", "[", "]")
		ColNumArr = Split(TmpString, ",")
		
		' An empty column 11 gives -1, so the loops add nothing and column 15 is written back
		' empty.
		If TmpString = "" Then
			tmpUbound = - 1
		Else
			tmpUbound = UBound(ColNumArr)
		End If
		' Values are matched to column numbers by position, so entry i of column 15 belongs to
		' column number i of column 11.
		lbValuesArr = str_cut(TextCodeArr, tmpval, -1)
		tmpval = ""
		If ColNo = - 1 Then
			If ColsToLock <> "" Then
                For i = 0 To tmpUbound
                    If tmpval <> "" Then tmpval = tmpval & ","
                    ' Wrapping both lists in commas matches whole entries only: with ColsToLock
                    ' "3,12", column 3 matches but column 1 or 2 does not.
                    If InStr(1, "," + ColsToLock + ",", "," + CStr(Val(ColNumArr(i))) + ",") > 0 Then
                        If addquestionmark Then
                            tmpval = tmpval & "W?"
                        Else
                            tmpval = tmpval & "W"
                        End If
                    Else
                        tmpval = tmpval & lbValuesArr(i)
                    End If
                Next i
			Else
				' With no column number and no list given, column 15 is written back unchanged.
				tmpval = Trim(msfg1.get_TextMatrix(Rownum, 15))
			End If
		Else
            For i = 0 To tmpUbound
                If tmpval <> "" Then tmpval = tmpval & ","
                If ColNo = Val(ColNumArr(i)) Then
                    If addquestionmark Then
                        tmpval = tmpval & "W?"
                    Else
                        tmpval = tmpval & "W"
                    End If
                Else
                    tmpval = tmpval & lbValuesArr(i)
                End If
            Next i
		End If
		msfg1.set_TextMatrix(Rownum, 15, tmpval)
        TextCodeArr = Nothing
        ColNumArr = Nothing
        lbValuesArr = Nothing
		Exit Sub
		
ErrHandler: 
        msglog(Err.Description & Space(10) & "chnageInputtoLocked", False, True)
	End Sub
	
	Public Function ExcelRangeCopy(ByRef xlRange As Object, ByRef clipboard_text As String) As Boolean
		'Mar 2010 - for Excel Copy Issue.
		On Error GoTo ErrHandler
		' Clearing first means the text read afterwards can only come from this copy.
		My.Computer.Clipboard.Clear()
        RemoveNewLineChars_XlImport(xlRange)
        xlRange.Copy()
		clipboard_text = ClipBoardText("ExcelRangeCopy", 0, 0)
		' An error jumps to the handler, so the function then returns its default False.
		ExcelRangeCopy = True
		My.Computer.Clipboard.Clear()
		Exit Function
		
ErrHandler: 
        msglog(Err.Description & Space(10) & "ExcelRangeCopy", False, True)
    End Function

End Module
