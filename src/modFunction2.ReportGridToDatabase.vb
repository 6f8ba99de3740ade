' Copies report layout grids into the report tables and provides the string and row checks used
' while building those grids. report_grid_to_db empties the report and reportmorecolumns tables on
' conRpt, then writes each grid data row as one record. Row 0 of every grid is skipped as a
' header. setunderline_for_report and rowwithvalues read cells of a single grid row; rowwithvalues
' treats lists of column numbers stored in the row as the set of cells to test.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Module modFunction2

	Public Sub report_grid_to_db(ByRef MSFG_report As AxwingridCAERPV1.Axwingrid, ByRef Msfg_reportmorcols As AxwingridCAERPV1.Axwingrid, Optional ByVal bForPrintMoreCol As Byte = 0)
		On Error GoTo ErrHandler
		' Both tables are emptied before any check of bForPrintMoreCol, so a call with a nonzero
		' flag leaves report empty and fills only reportmorecolumns.
		conRpt.Execute("delete from report")
		conRpt.Execute("delete from reportmorecolumns")
		Dim rsReport As New ADODB.Recordset
		Dim i As Integer
		rsReport.CursorLocation = ADODB.CursorLocationEnum.adUseClient
		If bForPrintMoreCol = 0 Then
			rsReport.Open("report", conRpt, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CommandTypeEnum.adCmdTable)
			' Rows start at 1 because row 0 is the header. The grid column order does not follow
			' the field order: RowNo comes from column 10, Index from 11 and Schedule_No from 12.
			For i = 1 To MSFG_report.Rows - 1
				rsReport.AddNew()
				rsReport.Fields("RowNo").Value = MSFG_report.get_TextMatrix(i, 10)
				rsReport.Fields("fieldname").Value = MSFG_report.get_TextMatrix(i, 0)
				rsReport.Fields("col2").Value = MSFG_report.get_TextMatrix(i, 1)
				rsReport.Fields("col3").Value = MSFG_report.get_TextMatrix(i, 2)
				rsReport.Fields("col4").Value = MSFG_report.get_TextMatrix(i, 3)
				rsReport.Fields("col5").Value = MSFG_report.get_TextMatrix(i, 4)
				rsReport.Fields("underline").Value = MSFG_report.get_TextMatrix(i, 6)
				rsReport.Fields("condition").Value = MSFG_report.get_TextMatrix(i, 5)
				rsReport.Fields("Index").Value = MSFG_report.get_TextMatrix(i, 11)
				rsReport.Fields("Font").Value = MSFG_report.get_TextMatrix(i, 7)
				rsReport.Fields("fieldtype").Value = MSFG_report.get_TextMatrix(i, 9)
				rsReport.Fields("Space").Value = MSFG_report.get_TextMatrix(i, 8)
                rsReport.Fields("Schedule_No").Value = MSFG_report.get_TextMatrix(i, 12)
				rsReport.Update()
			Next 
		End If
		' State 1 is adStateOpen. When bForPrintMoreCol is nonzero the recordset was never opened,
		' and this check lets the same object be reused for the second table.
		If rsReport.State = 1 Then
			rsReport.Close()
		End If
		rsReport.Open("reportmorecolumns", conRpt, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CommandTypeEnum.adCmdTable)
		' Grid columns 0 to 29 map to the text and layout fields. Column 30 feeds condition and
		' column 31 feeds fieldtype, the reverse of their neighbouring order.
		For i = 1 To Msfg_reportmorcols.Rows - 1
			rsReport.AddNew()
			rsReport.Fields("fieldname").Value = Msfg_reportmorcols.get_TextMatrix(i, 0)
			rsReport.Fields("col2").Value = Msfg_reportmorcols.get_TextMatrix(i, 1)
			rsReport.Fields("col3").Value = Msfg_reportmorcols.get_TextMatrix(i, 2)
			rsReport.Fields("col4").Value = Msfg_reportmorcols.get_TextMatrix(i, 3)
			rsReport.Fields("col5").Value = Msfg_reportmorcols.get_TextMatrix(i, 4)
			rsReport.Fields("col6").Value = Msfg_reportmorcols.get_TextMatrix(i, 5)
			rsReport.Fields("col7").Value = Msfg_reportmorcols.get_TextMatrix(i, 6)
			rsReport.Fields("col8").Value = Msfg_reportmorcols.get_TextMatrix(i, 7)
			rsReport.Fields("col9").Value = Msfg_reportmorcols.get_TextMatrix(i, 8)
			rsReport.Fields("col10").Value = Msfg_reportmorcols.get_TextMatrix(i, 9)
			rsReport.Fields("col11").Value = Msfg_reportmorcols.get_TextMatrix(i, 10)
			rsReport.Fields("underline").Value = Msfg_reportmorcols.get_TextMatrix(i, 11)
			rsReport.Fields("Font").Value = Msfg_reportmorcols.get_TextMatrix(i, 12)
			rsReport.Fields("Space").Value = Msfg_reportmorcols.get_TextMatrix(i, 13)
			rsReport.Fields("RowNo").Value = Msfg_reportmorcols.get_TextMatrix(i, 14)
			rsReport.Fields("totalcolumns").Value = Msfg_reportmorcols.get_TextMatrix(i, 15)
			rsReport.Fields("col12").Value = Msfg_reportmorcols.get_TextMatrix(i, 16)
			rsReport.Fields("col13").Value = Msfg_reportmorcols.get_TextMatrix(i, 17)
			rsReport.Fields("col14").Value = Msfg_reportmorcols.get_TextMatrix(i, 18)
			rsReport.Fields("col15").Value = Msfg_reportmorcols.get_TextMatrix(i, 19)
			rsReport.Fields("col16").Value = Msfg_reportmorcols.get_TextMatrix(i, 20)
			rsReport.Fields("col17").Value = Msfg_reportmorcols.get_TextMatrix(i, 21)
			rsReport.Fields("col18").Value = Msfg_reportmorcols.get_TextMatrix(i, 22)
			rsReport.Fields("col19").Value = Msfg_reportmorcols.get_TextMatrix(i, 23)
			rsReport.Fields("col20").Value = Msfg_reportmorcols.get_TextMatrix(i, 24)
			rsReport.Fields("col21").Value = Msfg_reportmorcols.get_TextMatrix(i, 25)
			rsReport.Fields("col22").Value = Msfg_reportmorcols.get_TextMatrix(i, 26)
			rsReport.Fields("col23").Value = Msfg_reportmorcols.get_TextMatrix(i, 27)
			rsReport.Fields("col24").Value = Msfg_reportmorcols.get_TextMatrix(i, 28)
			rsReport.Fields("col25").Value = Msfg_reportmorcols.get_TextMatrix(i, 29)
			rsReport.Fields("fieldtype").Value = Msfg_reportmorcols.get_TextMatrix(i, 31)
			rsReport.Fields("condition").Value = Msfg_reportmorcols.get_TextMatrix(i, 30)
			rsReport.Update()
		Next 
		If rsReport.State = 1 Then
			rsReport.Close()
		End If
		rsReport = Nothing
		Exit Sub
ErrHandler: 
        ' printflag is set to 3 when the copy fails, then the error is logged and the recordset is
        ' closed through the shared helper.
        printflag = 3
        MsgLog(Err.Description & Space(10) & "report_grid_to_db", False, True)
        close_recordsetcommon(rsReport, 0, 0, True)

    End Sub

    ''' <summary>
    ''' Removes at most one character. The last non-space character of testStr is dropped if it
    ''' appears anywhere in charStr. For example, "12.50, " with charStr "," gives "12.50". When
    ''' nothing is removed, the original string is returned with its trailing spaces kept.
    ''' </summary>
    Public Function RemoveSpecifiedRightMostChar(ByVal testStr As String, ByRef charStr As String) As String
        ' Error Trap
        On Error GoTo Error_Encountered

        Dim strLocal As String
        strLocal = testStr

        If Trim(testStr) <> "" Then

            If InStr(1, charStr, VB.Right(RTrim(testStr), 1)) > 0 Then
                strLocal = Mid(RTrim(testStr), 1, Len(RTrim(testStr)) - 1)

            End If

        End If

        RemoveSpecifiedRightMostChar = strLocal

        Exit Function

Error_Encountered:
        MsgLog(Err.Description & Space(10) & "RemoveSpecifiedRightMostChar", False, True)

        RemoveSpecifiedRightMostChar = testStr

    End Function

    ''' <summary>
    ''' Returns the evaluated formula from column 26 only when "@" followed by column 8 matches
    ''' last_index; for every other row it returns an empty string. last_index is ByRef, so a value
    ''' computed here from column 14 goes back to the caller, who can pass it in for later rows. If
    ''' an error occurs, the function is logged and returns Nothing.
    ''' </summary>
    Public Function setunderline_for_report(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef rw As Integer, Optional ByRef last_index As String = "") As String
        ' Error Trap
        On Error GoTo Error_Encountered

        If Trim(last_index) = "" Then
            last_index = get_value_at_last_nb_index(msfg1, Trim(msfg1.get_TextMatrix(rw, 14)))
        End If

        If Trim("@" & msfg1.get_TextMatrix(rw, 8)) <> last_index Then
            Return ""
        End If

        ' From ay_First_part 2023 onward, every "@L" in the formula, in any letter case, becomes
        ' "@" before evaluation.
        If ay_First_part >= 2023 Then

            Return Trim(get_result_from_formula(msfg1, Replace(Trim(msfg1.get_TextMatrix(rw, 26)), "@L", "@", 1, -1, CompareMethod.Text)))
        Else
            Return Trim(get_result_from_formula(msfg1, Trim(msfg1.get_TextMatrix(rw, 26))))
        End If


Error_Encountered:
        MsgLog(Err.Description & Space(10) & "setunderline_for_report", False, True)
    End Function

    ''' <summary>
    ''' Returns True if any cell named by the row's column-number lists is not blank. Column 11 is
    ''' checked first and ignores columns 0 and 1. Column 12 is checked next and ignores columns 6
    ''' and 7. An error, such as a column number outside the grid, is logged and returns whatever
    ''' result had been set so far.
    ''' </summary>
    Public Function rowwithvalues(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal rw As Integer) As Boolean
        On Error GoTo ErrHandler
        Dim DontSetZero As Boolean
        Dim colno As Integer
        rowwithvalues = False
        DontSetZero = False
        Dim Str1 As String
        Dim strItem As String, startpos As Integer, endpos As Integer, J As Integer, i As Integer, Strlen As Integer
        str1 = Trim(msfg1.get_TextMatrix(rw, 11))
        If str1 <> "-" And str1 <> "" And DontSetZero = False Then
            DontSetZero = False
            startpos = 1
            ' A leading comma lets every item, including the first, be found as the text after a
            ' comma.
            str1 = "," & str1
            Strlen = Len(str1)
            J = 1
            For i = startpos To Strlen
                startpos = InStr(i, str1, ",") + 1
                endpos = InStr(startpos, str1, ",")
                If endpos = 0 Then
                    endpos = Strlen + 1
                End If
                ' Val turns a non-numeric item into 0, which the colno > 1 test then ignores.
                strItem = Trim(CStr(Val(Trim(Mid(str1, startpos, endpos - startpos)))))
                colno = CInt(strItem)
                If colno > 1 And Trim(Trim(msfg1.get_TextMatrix(rw, colno))) <> "" Then
                    rowwithvalues = True
                    Exit Function
                End If

                If endpos = 0 Then
                    Exit For
                Else
                    startpos = endpos - 1
                    J = J + 1
                    ' Setting i to endpos - 1 lets Next move i onto the comma that ends this item.
                    ' For "3,5" (",3,5"), the first pass reads 3 with i = 1, and the second pass
                    ' reads 5 with i = 3.
                    i = startpos
                End If
            Next
        End If
        If rowwithvalues = False Then
            DontSetZero = False
            startpos = 1
            str1 = "," & Trim(Trim(msfg1.get_TextMatrix(rw, 12)))
            ' For special_sw_name "WTX" or "92E", a column 12 list that is blank or "-" skips this
            ' check. For any other name, the check runs regardless.
            If (str1 <> ",-" And str1 <> ",") Or (special_sw_name <> "WTX" And special_sw_name <> "92E") Then
                DontSetZero = False
                Strlen = Len(str1)
                J = 1
                For i = startpos To Strlen
                    startpos = InStr(i, str1, ",") + 1
                    endpos = InStr(startpos, str1, ",")
                    If endpos = 0 Then
                        endpos = Strlen + 1
                    End If
                    strItem = Trim(CStr(Val(Trim(Mid(str1, startpos, endpos - startpos)))))
                    colno = CInt(strItem)
                    If colno <> 6 And colno <> 7 Then
                        If Trim(Trim(msfg1.get_TextMatrix(rw, colno))) <> "" Then
                            ' Unlike the first pass, this one does not exit on a match. It keeps
                            ' scanning, but the result stays True.
                            rowwithvalues = True

                        End If
                    End If

                    If endpos = 0 Then
                        Exit For
                    Else
                        startpos = endpos - 1
                        J = J + 1
                        i = startpos
                    End If
                Next
            End If
        End If
        Exit Function
ErrHandler:
        MsgLog(Err.Description & " rowwithvalues ", False, True)
    End Function

End Module
