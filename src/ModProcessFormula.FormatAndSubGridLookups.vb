' Formats date values taken from formula text and reads values from sub-window grids.
' get_required_format splits a "value, format" string, tests the value as a date, formats it, and
' puts the year text back into the "yyyy" slot. get_sub_window_arraynum looks up a "name+number"
' entry in column 17 of the given grid. get_SubGrid_Val picks a grid by form and grid name, sets
' the shared frow before calling get_value_at_index, and puts frow back afterwards, on error too.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Partial Module ModProcessFormula
	
    ''' <summary>
    ''' Returns "" when the value is not a date, when datevalidity gives "", or when an error is
    ''' logged.
    ''' </summary>
    Public Function get_required_format(ByVal code As String) As String
		Dim arg1 As String
		Dim arg2 As String
		Dim lRet As String
		Dim arrst_pos As Integer
        Dim arrend_pos As Integer
        Dim arg1_isdate As Boolean
        On Error GoTo err1
        get_required_format = ""
		' Drops the last character, then splits at the first comma; with no comma the Mid length
		' is -1, which jumps to err1.
		code = Mid(code, 1, Len(code) - 1)
        ' code = "getchar(@ VAR, 2,2 ), 12-2"
		arg1 = Mid(code, 1, InStr(1, code, ",") - 1)
        ' arg1 ="getchar(@ VAR, 2,2 )"
		arg2 = Mid(code, InStr(1, code, ",") + 1)
        ' arg2= "12-2"
        arg1_isdate = False
        If CommonObj.is_date_fromDLL(arg1) = True Then
            arg1_isdate = True
        Else
            ' Retries with dots turned into hyphens, so a value like 05.03.2020 is also treated as
            ' a date.
            If CommonObj.is_date_fromDLL(Replace(arg1, ".", "-")) = True Then
                arg1_isdate = True
            End If
        End If
        
		If (arg1_isdate = True) Then
            lRet = datevalidity(arg1, 0, 0)
            If lRet <> "" Then
                get_required_format = CStr(VB6.Format(lRet, arg2))
            End If
            ' The year in the result is replaced by the text after the last hyphen of lRet. For
            ' "dd/MM/yyyy", arrst_pos is 6 and arrend_pos is 11. The result keeps characters 1 to
            ' 6, adds the year, then adds whatever starts at character 11.
            If InStr(UCase(arg2), UCase("yyyy")) > 0 Then
                arg2 = Replace(arg2, "\/", "/")
                arrst_pos = InStr(1, UCase(arg2), UCase("yyyy")) - 1
                arrend_pos = arrst_pos + 5
                get_required_format = Mid(get_required_format, 1, arrst_pos) & Mid(lRet, InStrRev(lRet, "-") + 1) & Mid(get_required_format, arrend_pos)
            End If
            
        End If
		Exit Function
err1: 
		msglog(Err.Description & Space(10) & "get_required_format", False, True)
	End Function
	
    Public Function get_sub_window_arraynum(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByVal strsubwinname As String) As Integer

        Dim pos As Integer

        On Error GoTo err1
        Dim i As Integer
        Dim code As String
        strsubwinname = UCase(Trim(strsubwinname))
        ' Rows before 20 are not searched. For an entry like "TAX + 3", a match on the trimmed,
        ' upper-cased name returns 3. If nothing matches, the result is 0.
        For i = 20 To msfg1.Rows - 1
            code = msfg1.get_TextMatrix(i, 17)
            pos = InStr(1, code, "+")
            If pos > 0 Then
                If UCase(Trim(Mid(code, 1, pos - 1))) = strsubwinname Then
                    get_sub_window_arraynum = CInt(Val(Trim(Mid(code, pos + 1))))
                    Exit Function
                End If
            End If
        Next

        Exit Function
err1:
        msglog(Err.Description & Space(10) & "get_sub_window_arraynum", False, True)
    End Function
	
    Private Function get_SubGrid_Val(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByVal code As String) As String
        Dim frmObj As Object
        Dim msfg As Object
        Dim subGrid As Object
        Dim i As Integer
        Dim orgfrow As Integer
        Dim GridName As String
        Dim GridColName As String
        get_SubGrid_Val = ""
        On Error GoTo err1
        ' frow is set in every branch before get_value_at_index reads from the chosen grid. The
        ' saved value is restored on both the normal and error exits.
        orgfrow = frow
        ' code is "grid name,column name", split at the first comma.
        GridName = Mid(code, 1, InStr(1, code, ",") - 1)
        GridColName = Mid(code, InStr(1, code, ",") + 1)
        If UCase(getGridname(msfg1)) = "MSFGFRM1" And UCase(msfg1.FindForm.Name) = "MDIITAX" Then
            frow = 0
            get_SubGrid_Val = get_value_at_index(msfg1, GridColName, False, False, "")
        ElseIf (ay_First_part >= 2020) And (UCase(msfg1.FindForm.Name) = "MDIITAX") And (UCase(getGridname(msfg1)) = "MSFGFORMS") Then
            '' work on extract items for Form 3CD
            '' handled only those form names, for which codes are seeded.
            '' if the codes are changed in table Form_Itemcode_Extraction in future
            '' for any form, it should be handled here.
            If UCase(Trim(frmforms_form_name)) <> "FORM3CD" Then
                ' Form 3CD reads from the second MSFGFRM1 grid; every other form reads from the
                ' first, always at row 0.
                frow = 0
                get_SubGrid_Val = get_value_at_index(MDIItax.MSFGFRM1.Item(1), GridColName, False, False, "")
            Else
                frow = 0
                get_SubGrid_Val = get_value_at_index(MDIItax.MSFGFRM1.Item(2), GridColName, False, False, "")
            End If
        Else
            '' expects that active form name is "frmMain"
            If UCase(getGridname(msfg1)) = "MSFGINTER" And UCase(msfg1.FindForm.Name) = "FRMMAIN" Then
                '' work as usual
                msfg = frmforms.MSFGform1
            Else
                frmObj = msfg1.FindForm
                msfg = frmObj.MSFGform1
            End If
            ' Uses the first sub-window whose cell in row 1, column 16 equals GridName, ignoring
            ' case, and reads row 1. If none match, the result stays "".
            For i = msfg.lbound To msfg.ubound
                '' for every sub window get the value from the GridColName col if the value of
                '' row 1, column 16 is equal to grid name.
                subGrid = msfg(i)
                If UCase(subGrid.get_TextMatrix(1, 16)) = UCase(GridName) Then
                    frow = 1
                    get_SubGrid_Val = get_value_at_index(subGrid, GridColName, False, False, "")
                    Exit For
                End If
            Next
        End If
        frow = orgfrow
        Exit Function
err1:
        frow = orgfrow
        msglog(Err.Description & Space(10) & "get_SubGrid_Val", False, True)
    End Function
	
End Module
