' Reads values out of the yrch grid and looks up deletion rules in the yearchdel table. The search
' function parses a code string, finds grid rows whose column 0 code and column 8 text match it,
' and either returns the first value found or sums them. Each value is read through clintreturn,
' which also unpacks columns past 34 from a single backslash-separated cell. check_DB and
' AvoidCategory query yearchdel through ConOtherAY, choosing filters from GST_Software and
' ay_First_part. Every routine logs errors through msglog and returns what it has so far rather
' than raising.
Option Strict Off
Option Explicit On
Imports System.Math
Imports Microsoft.VisualBasic.Compatibility
Imports ADODB
Partial Module ModYrch
	''' <summary>
	''' Returns "" when nothing matches or on error. It returns the first matched value when the "ß"
	''' marker is present, and otherwise the summed matched values.
	''' </summary>
	Public Function search_subwindow_And_GetSumval_yrch(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef code As String) As String
		'Example of code : Set M7 value = 6-2,A`N`
		'code = word in left side, then the value part after the comma

		Dim retval2 As Integer, val_col2nd As Boolean, ident As Boolean, subject As Boolean
		Dim msfgtmp, str_op1, findgridstr As String
		Dim ausou, strrows As String
		Dim m As Integer
		Dim l As Integer
		Dim aun, i As Integer
		Dim temp_total_val As Double
		On Error GoTo ErrHandler

		search_subwindow_And_GetSumval_yrch = ""

		'initializations
		findgridstr = Mid(code, 1, InStr(1, code, ",", CompareMethod.Binary) - 1)
		temp_total_val = 0
		' Finds the lowest grid row, counting up from the bottom, whose column 0 has a "+" after
		' at least one character. l is the count of characters before the "+", so l > 0 needs a
		' non-empty code.
		For i = msfg1.Rows - 1 To 0 Step -1
			l = InStr(1, msfg1.TextMatrix(i, 0), "+", CompareMethod.Binary) - 1
			If l > 0 Then Exit For
		Next i
		' If no row has such a code, the function returns "".
		If l < 1 Then Exit Function
		' Parsing example: if the text after the comma is "X12 IN 5", msfgtmp takes characters 2
		' up to just before "IN" and trims them, giving "12". retval2 takes the value after the
		' first "N", giving column 5.
		str_op1 = Trim(Mid(code, InStr(1, code, ",", CompareMethod.Binary) + 1))
		' The "ß" marker switches from summing to returning the first match. It is stripped before
		' parsing, so it can sit anywhere in the text.
		If InStr(1, str_op1, "ß", CompareMethod.Binary) > 0 Then ''Required
			val_col2nd = True
			str_op1 = Replace(str_op1, "ß", "")
		End If
		' The "`YG`" marker makes clintreturn read from msfg1. Without it clintreturn falls back
		' to MDIItax.MSFGYRCH.
		If InStr(1, str_op1, "`YG`", CompareMethod.Binary) > 0 Then ''Required
			subject = True
			str_op1 = Replace(str_op1, "`YG`", "")
		End If
		' change for A27 : val_col2nd added

		' change for EA30 : because enter comma not removed in sibling1
		msfgtmp = Trim(Mid(str_op1, 2, InStr(1, str_op1, "IN", CompareMethod.Binary) - 2))

		' end EA30

        retval2 = Val(Trim(Mid(str_op1, InStr(1, str_op1, "N", CompareMethod.Binary) + 1)))
        findgridstr = UCase(Trim(findgridstr)) ' change for I5 

		' the search goes on from the last row that has a + sign
		For i = i To 0 Step -1
            strrows = msfg1.TextMatrix(i, 0)
            m = InStr(1, strrows, "+", CompareMethod.Binary) - 1
            If m > 0 Then
                If UCase(Trim(Mid(Trim(strrows), 1, m))) = findgridstr Then
                    ausou = strrows
                    ' Walks upward through the block of rows whose column 0 text is identical to
                    ' the matched row.
                    For aun = i To 0 Step -1
                        If msfg1.TextMatrix(aun, 0) <> ausou Then
                            ' Setting i to aun + 1 means the outer Next i resumes exactly at the
                            ' first row that differs, so no row is skipped or scanned twice.
                            i = aun + 1
                            Exit For
                        Else
                            ' Only rows whose trimmed column 8 equals the parsed msfgtmp
                            ' contribute a value.
                            If Trim(msfg1.TextMatrix(aun, 8)) = msfgtmp Then
                                If val_col2nd Then
                                    ' Commas are stripped only from year 2020 on, when the column
                                    ' is 20 and msfgtmp does not start with "0.".
                                    If ay_First_part >= 2020 Then
                                        If retval2 = 20 Then
                                            'Column should be aj ie plus 20 col
                                            ident = True
                                            If Mid(msfgtmp, 1, 2) = "0." Then
                                                ident = False
                                            End If
                                        End If
                                    End If
                                    If ident Then
                                        If Not subject Then
                                            ' replace "," bcoz in result "," are not allow due to formula format
                                            Return Replace(Trim(clintreturn(retval2, aun, Nothing)), ",", "")
                                        Else
                                            Return Replace(Trim(clintreturn(retval2, aun, msfg1)), ",", "")
                                        End If
                                    Else
                                        If Not subject Then
                                            Return Trim(clintreturn(retval2, aun, Nothing))
                                        Else
                                            Return Trim(clintreturn(retval2, aun, msfg1))
                                        End If
                                    End If
                                Else
                                    'change for A27 18-2-2015
                                    If Not subject Then
                                        ' val_clear_coma turns the text into a number before it is
                                        ' added.
                                        temp_total_val = temp_total_val + val_clear_coma(clintreturn(retval2, aun, Nothing))
                                    Else
                                        temp_total_val = temp_total_val + val_clear_coma(clintreturn(retval2, aun, msfg1))
                                    End If
                                End If
                            End If
                        End If
                    Next aun
                    ' aun below 0 means the block reached row 0, so there are no rows left to
                    ' search.
                    If aun < 0 Then Exit For
                End If
            Else
                ' search could not be searched if code of item is blank in flex window.
                Exit For
            End If
        Next i
        ' A nonzero total is converted to a string on return. A total of exactly zero leaves the
        ' result as "", the same as no match.
        If temp_total_val <> 0 Then
            Return temp_total_val
        End If
        Exit Function
ErrHandler:
        Dim errstr As String
        errstr = Err().Description & Space(10) & "search_subwindow_And_GetSumval_yrch"
        msglog(errstr, False, True)
        Exit Function
    End Function
    ' this function get current column text value by passing col and row
    ' only pass msfg1 value when window is level change window.
    Public Function clintreturn(ByRef col As Integer, ByRef filgridrow As Integer, Optional ByRef msfg_yrch As AxwingridCAERPV1.Axwingrid = Nothing, Optional argument_str As String = "") As String
        ' Example of packed columns: a column 36 cell holding "a\b\c" with col 37 returns "c". The
        ' loop drops one segment per step past 35, and the final Mid cuts at the next "\". A col
        ' beyond the last segment returns "".
        Dim i As Integer
        Dim val2 As String
        Dim greaterval As Integer
        Dim valn As Byte
        Dim _zValret As Boolean
        On Error GoTo ErrHandler
        val2 = ""
        ' Assigning here replaces the caller's Nothing, because the parameter is ByRef.
        If msfg_yrch Is Nothing Then
            msfg_yrch = MDIItax.MSFGYRCH
        End If
        If col <= 34 Then
            val2 = msfg_yrch.TextMatrix(filgridrow, col)
        ElseIf col = 35 And ay_First_part >= 2016 Then
            val2 = msfg_yrch.TextMatrix(filgridrow, col)
        Else
            If col > 34 Then
                ' values of the columns after 34 are kept in one column,
                ' each value separated by "\"
                If ay_First_part >= 2016 Then
                    valn = 36
                Else
                    valn = 35
                End If
                greaterval = InStr(1, msfg_yrch.TextMatrix(filgridrow, valn), "\") + 1
                val2 = msfg_yrch.TextMatrix(filgridrow, valn)

                For i = 1 To col - 35 Step 1
                    ' When no "\" remains, the value is emptied so later steps return "".
                    If greaterval = 1 Then val2 = ""
                    val2 = Mid(val2, greaterval)
                    greaterval = InStr(1, val2, "\") + 1
                Next i
                If val2 <> "" Then
                    ' With no trailing "\", the length plus 2 makes the Mid below keep the whole
                    ' remaining segment.
                    If greaterval = 1 Then
                        greaterval = Len(val2) + 2
                    End If

                    val2 = Mid(val2, 1, greaterval - 2)
                End If

            End If
        End If
        ' A plain "0" is returned as "" unless importzero_valfor_curcol, given a non-blank
        ' argument_str, allows zeros for this column.
        If Trim(val2) = "0" Then
            _zValret = False
            If Trim(argument_str) <> "" Then
                _zValret = importzero_valfor_curcol(argument_str, col)
            End If
            If _zValret = False Then
                Return ""
            End If
        End If
        Return val2
' On error the partly built val2 is returned.
ErrHandler:
        Dim errstr As String
        errstr = Err().Description & Space(10) & "clintreturn"
        msglog(errstr, False, True)
        Return val2
    End Function

    ''' <summary>
    ''' Returns True when a matching rowdel rule applies. Only the first returned record is
    ''' examined.
    ''' </summary>
    Private Function check_DB(ByVal strcheck As String, ByRef filgridrow As Integer, ByVal currcategory As String, ByVal windowname As String) As Boolean
        On Error GoTo ErrHandler
        Dim rsY As Recordset
        rsY = New Recordset
        Dim miscval As String
        Dim strcheck2 As String
        ' change for new>1500 read,20 jan 2007 and for A27 C19 14 feb 2009
        strcheck2 = strcheck
        ' Text containing ":" is looked up only up to and including its first colon.
        If InStr(strcheck, ":") > 0 Then
            strcheck2 = Mid(strcheck2, 1, InStr(strcheck2, ":"))
        End If
        ' Runs at most twice. The second pass happens only when the text has a double space and no
        ' colon, and then strcheck is cut at the first double space, for example "ABC  XYZ"
        ' becomes "ABC". After the cut no double space remains, so the loop exits.
        Do While (True)
            If GST_Software <> 1 Then
                If ay_First_part < 2018 Then
                    rsY.Open("select * from yearchdel where listtext='" & Replace(strcheck2, "'", "''") & "' and action='rowdel'", ConOtherAY, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                Else
                    ' From 2024 the rule must also match the current category and window name.
                    If ay_First_part >= 2024 Then
                        ' change for missing charge issue for 24-25
                        ' so used currcategory as category for search
                        rsY.Open("select * from yearchdel where listtext='" & Replace(strcheck2, "'", "''") & "' and action='rowdel' and trim(category)='" & Trim(Replace(currcategory, "'", "''")) & "' and ucase(trim(Windowname))='" & UCase(Trim(Replace(windowname, "'", "''"))) & "' and (ucase(trim(GST))<>'YES' or isnull(GST) = true)", ConOtherAY, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                    Else
                        rsY.Open("select * from yearchdel where listtext='" & Replace(strcheck2, "'", "''") & "' and action='rowdel' and (ucase(trim(GST))<>'YES' or isnull(GST) = true)", ConOtherAY, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                    End If

                End If
            Else
                If ay_First_part >= 2024 Then
                    rsY.Open("select * from yearchdel where listtext='" & Replace(strcheck2, "'", "''") & "' and action='rowdel' and trim(category)='" & Trim(Replace(currcategory, "'", "''")) & "' and ucase(trim(Windowname))='" & UCase(Trim(Replace(windowname, "'", "''"))) & "' and ucase(trim(GST))='YES'", ConOtherAY, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                Else
                    rsY.Open("select * from yearchdel where listtext='" & Replace(strcheck2, "'", "''") & "' and action='rowdel' and ucase(trim(GST))='YES'", ConOtherAY, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                End If

            End If
            ' Any record found jumps to the rule evaluation at lab1 with the recordset still open.
            If Not (rsY.EOF And rsY.BOF) Then
                GoTo lab1
            End If
            If rsY.State = ObjectStateEnum.adStateOpen Then rsY.Close()

            If InStr(strcheck, "  ", CompareMethod.Binary) > 0 And InStr(strcheck, ":") = 0 Then
                strcheck = Mid(strcheck, 1, InStr(strcheck, "  ", CompareMethod.Binary) - 1)
                strcheck2 = strcheck
            Else
                Exit Function
            End If
        Loop


        Exit Function
lab1:
        'apply passing word if the condition is false and category is same but name and windowname is different
        If ay_First_part >= 2021 Then
            ' From 2021, a Miscellaneous value containing "[" is evaluated as a formula against
            ' MDIItax.MSFGYRCH. Only a "YES" result lets the rule continue. A value without "[" is
            ' ignored.
            If Not IsDBNull(rsY.Fields("Miscellaneous").Value) Then
                miscval = rsY.Fields("Miscellaneous").Value
                If InStr(1, miscval, "[") > 0 Then
                    miscval = get_result_from_formula(MDIItax.MSFGYRCH, miscval)
                    If UCase(miscval) = "YES" Then
                        check_DB = True
                    Else
                        close_recordsetcommon(rsY, 0, 0, True)
                        Exit Function
                    End If
                End If
            End If
        End If
        ' For this one category, the rule only trims column 17 of the row at its first "+". The
        ' result then stays False unless the Miscellaneous check already set True.
        If IsDBNull(rsY.Fields("category").Value) = False AndAlso rsY.Fields("category").Value = "8.05.03.02.*.00" Then
            If InStr(1, MDIItax.MSFGYRCH.TextMatrix(filgridrow, 17), "+") > 0 Then
                MDIItax.MSFGYRCH.TextMatrix(filgridrow, 17) = Trim(Mid(Trim(MDIItax.MSFGYRCH.TextMatrix(filgridrow, 17)), 1, InStr(1, Trim(MDIItax.MSFGYRCH.TextMatrix(filgridrow, 17)), "+") - 1))
            End If

            If rsY.State = ObjectStateEnum.adStateOpen Then rsY.Close()
            Exit Function
        Else
            ' Any other matched category makes the function return True.
            close_recordsetcommon(rsY, 0, 0, True)
            check_DB = True
        End If
        Exit Function
' After an error, the result stays at whatever was already set, False unless the Miscellaneous
' check set True.
ErrHandler:
        Dim errstr As String
        errstr = Err().Description & Space(10) & "check_DB"
        msglog(errstr, False, True)
        close_recordsetcommon(rsY, 0, 0, True)
        Exit Function
    End Function

    ''' <summary>
    ''' Returns True when yearchdel has a rowdel_flex rule whose listtext is the window name and
    ''' whose category matches exactly. The GST filter is chosen the same way as in check_DB, but
    ''' without the 2024 category and window filters.
    ''' </summary>
    Private Function AvoidCategory(ByRef windowname As String, ByRef currcategory As String) As Boolean
        On Error GoTo ErrHandler
        Dim rsX2 As Recordset
        rsX2 = New Recordset
        ' change for new>1500
        If GST_Software <> 1 Then
            If ay_First_part < 2018 Then
                rsX2.Open("select * from yearchdel where listtext='" & Replace(windowname, "'", "''") & "' and category='" & Replace(currcategory, "'", "''") & "' and action='rowdel_flex'", ConOtherAY, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockReadOnly)
            Else
                rsX2.Open("select * from yearchdel where listtext='" & Replace(windowname, "'", "''") & "' and category='" & Replace(currcategory, "'", "''") & "' and action='rowdel_flex' and (ucase(trim(GST))<>'YES' or isnull(GST) = true)", ConOtherAY, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockReadOnly)
            End If
        Else
            rsX2.Open("select * from yearchdel where listtext='" & Replace(windowname, "'", "''") & "' and category='" & Replace(currcategory, "'", "''") & "' and action='rowdel_flex' and ucase(trim(GST))='YES'", ConOtherAY, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockReadOnly)
        End If

        If Not rsX2.BOF And Not rsX2.EOF Then AvoidCategory = True
        ' found
        rsX2.Close()
        Exit Function
' An error returns False after logging and closing the recordset.
ErrHandler:
        Dim errstr As String
        errstr = Err().Description & Space(10) & "AvoidCategory"
        msglog(errstr, False, True)
        close_recordsetcommon(rsX2, 0, 0, True)
        Exit Function
    End Function
End Module
