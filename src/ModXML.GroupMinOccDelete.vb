' Grid helpers for XML output: resetting a grid, converting a cell value through a conversion
' rule, checking a yyyy-mm-dd date string, and removing optional groups that hold no data. The
' pruning routine reads Axwingrid columns by index: 7 holds the tag text, 11 the group path, 19 a
' flag compared with "0", and 4, 8 and 13 feed the has-data test. XMLMSFGXMLRows splits the grid
' into an upper block of rows 0 to its result and a lower block starting two rows further on. Each
' routine catches its own errors and logs them through modFunction.msglog instead of raising them.
Partial Module ModXML
    ''' <summary>
    ''' Leaves the grid with one fixed header row and one fixed column around a single data cell.
    ''' </summary>
    Public Sub XML_clear_grid(ByRef msfgError_warning As Object)
        On Error GoTo err_

        msfgError_warning.Clear()
        msfgError_warning.rows = 2
        msfgError_warning.cols = 2
        msfgError_warning.FixedRows = 1
        msfgError_warning.FixedCols = 1
        Exit Sub
err_:
        modFunction.msglog(Err.Description & Space(10) & "XML_clear_grid", False, True)
    End Sub

    '14 oct
    Public Function XMLConFormula(ByRef msfgxml As AxwingridCAERPV1.Axwingrid, ByVal value As String, ByVal ConType As String, Optional ByRef error_desc As String = "") As String
        On Error GoTo err_

        ' And binds tighter than Or, so an empty ConType always returns value unchanged, while "-"
        ' returns value only when value is neither empty nor "-".
        If ConType = "" Or ConType = "-" And value <> "" And value <> "-" Then
            XMLConFormula = value
            Exit Function
        End If
        XMLConFormula = ""
        Select Case True
            ' A rule containing "$" is a constant: when value is non-empty the rule minus its "$"
            ' signs is returned, e.g. "$ N " gives "N"; an empty value returns "".
            Case InStr(1, ConType, "$") > 0
                If value = "" Then Exit Function
                ConType = Trim(Replace(ConType, "$", ""))
                XMLConFormula = ConType
            Case Else
                ' Only ConType "-" can still reach this test with an empty value, and it returns
                ' "".
                If value = "" Then
                    If ConType = "" Or ConType = "-" Then
                        Exit Function
                    End If
                End If
                ' The [XMLV] placeholder takes the cell value before the formula is evaluated
                ' against the grid frmmain.msfg1, e.g. rule "[XMLV]*100" with value "5" is
                ' evaluated as "5*100".
                ConType = Replace(ConType, "[XMLV]", value)
                XMLConFormula = get_result_from_formula(frmmain.msfg1, ConType)
                Exit Function
        End Select

        Exit Function
err_:

        ' On failure the caller gets the message through error_desc, and the function returns
        ' whatever it held when the error occurred.
        error_desc = Err.Description & Space(10) & "XMLConvertFormula"

        modFunction.msglog(Err.Description & Space(10) & "XMLConvertFormula", False, True)
    End Function
    ''' <summary>
    ''' Returns True only for a ten-character date whose year, month and day pass the range checks
    ''' below; any error is logged and leaves the result False.
    ''' </summary>
    Public Function XMLDateCheck(ByVal dtStr As String) As Boolean
        On Error GoTo ErrPro

        Dim DayStr As String
        Dim MonthStr As String
        Dim YearStr As String
        Dim DaySep As Integer
        Dim MonthSep As Integer
        Dim MaxDay As Integer
        Dim dtValue As String

        XMLDateCheck = False
        'Replace slash with dash
        dtValue = Replace(Replace(dtStr, "/", "-"), ".", "-")
        If dtValue = "" Or Len(dtValue) <> 10 Then
            Exit Function
        End If
        'Check Date format
        If CommonObj.is_date_fromDLL(dtValue) = False Then
            Exit Function
        End If
        'Year checking

        YearStr = Mid(dtValue, 1, InStr(1, dtValue, "-") - 1)
        If Len(YearStr) <> 4 Then Exit Function
        If Not (Val(YearStr) >= 1 And Val(YearStr) <= 2100) Then Exit Function


        'Month checking
        DaySep = InStr(1, dtValue, "-")
        MonthSep = InStr(DaySep + 1, dtValue, "-")
        ' The month is the text between the first and second dash, which must be two characters
        ' from 01 to 12.
        MonthStr = Mid(dtValue, (DaySep + 1), (MonthSep - 1) - DaySep)
        If Len(MonthStr) <> 2 Or Val(MonthStr) <= 0 Or Val(MonthStr) > 12 Then Exit Function

        'Day calculation
        DaySep = InStrRev(dtValue, "-") + 1
        DayStr = Mid(dtValue, DaySep)
        If Len(DayStr) <> 2 Or Val(DayStr) <= 0 Then Exit Function
        'Get maximum day according to year and month

        MaxDay = DateTime.DaysInMonth(YearStr, MonthStr)
        If CDbl(DayStr) > MaxDay Then Exit Function


        ' Tested on the original string, so a date written with "/" or "." passes the checks above
        ' but returns False here.
        If Mid(dtStr, 5, 1) <> "-" Or Mid(dtStr, 8, 1) <> "-" Then Exit Function
        XMLDateCheck = True
        Exit Function
ErrPro:
        modFunction.msglog(Err.Description & "XMLDateCheck", False, True)
    End Function
    ''' <summary>
    ''' Two passes over the lower block: nested groups whose flag column is "0" are checked at every
    ''' level of their path, then top-level groups with no nested entries in the upper block are
    ''' checked. A group's contiguous upper-block rows are deleted only if none of them carries a
    ''' value.
    ''' </summary>
    Public Sub XMLDeleteGroupMinOcc(ByRef msfgxml As AxwingridCAERPV1.Axwingrid, Optional ByVal Specialxmlflag As Byte = False, Optional ByRef error_desc As String = "")
        On Error GoTo L1

        Dim i As Integer, j As Integer, k As Integer, temp_group_name As String
        Dim temp_value As String
        Dim group_start As Integer, group_end As Integer
        Dim no_delete As Boolean, all_child_found As Boolean
        Dim searchtool As String

        'Delete rows of special group sections with zero occurrence
        'If trailer records are found then break the loop

        Dim minxmlrow As Integer
        ' Lower-block rows start two past the upper-block limit; maxxmlrow is the last upper-block
        ' row scanned by j.
        minxmlrow = XMLMSFGXMLRows(msfgxml, Specialxmlflag) + 2

        Dim maxxmlrow As Integer
        maxxmlrow = XMLMSFGXMLRows(msfgxml, Specialxmlflag)

        i = minxmlrow
        Do Until i > msfgxml.Rows - 1
            ' An ENDROW marker in the tag column ends the scan, so nothing after the trailer is
            ' examined.
            If InStr(1, UCase(msfgxml.TextMatrix(i, 7)), "ENDROW") > 0 Then
                Exit Do
            End If

            If Trim(Replace(msfgxml.TextMatrix(i, 7), "-", "")) <> "" And msfgxml.TextMatrix(i, 19) = "0" Then
                temp_group_name = UCase(Replace(msfgxml.TextMatrix(i, 7), "-", ""))
                ' More than one backslash marks a nested group path; these are handled here,
                ' top-level ones in the second pass.
                If (Len(temp_group_name) - Len(Replace(temp_group_name, "\", ""))) > 1 Then
                    searchtool = temp_group_name
                    ' Each round checks one level of the path, then drops its last segment, e.g.
                    ' "\A\B" is checked, then "\A", then the empty string ends the loop.
                    Do Until searchtool = ""
                        group_end = -1
                        group_start = -1
                        no_delete = True
                        j = 0
                        Do Until j > maxxmlrow
                            ' group_end is actually the first upper-block row whose path equals
                            ' searchtool.
                            If UCase(msfgxml.TextMatrix(j, 11)) = searchtool And group_end = -1 Then
                                group_end = j
                            End If
                            If (Trim(Replace(UCase(msfgxml.TextMatrix(j, 11)), "-", "")) = "" _
                                Or UCase(msfgxml.TextMatrix(j, 11)) <> searchtool) And Not group_end = -1 Then
                                ' The first row after that block whose path is blank or different
                                ' sets group_start to the block's last row.
                                group_start = j - 1
                            End If
                            If group_end <> -1 And group_start = -1 Then
                                temp_value = Trim(msfgxml.TextMatrix(j, 7))
                                ' The value between the first ">" and the next "<" of the tag text
                                ' is the element's content.
                                temp_value = Mid(temp_value, InStr(1, temp_value, ">") + 1)
                                temp_value = Mid(temp_value, 1, InStr(1, temp_value, "<") - 1)
                                ' A non-empty value that differs from columns 13 and 8 and from
                                ' "0", on a row with no "X" in column 4, counts as data: the group
                                ' is kept and this level's scan stops.
                                If Trim(temp_value) <> "" And _
                                temp_value <> Trim(msfgxml.TextMatrix(j, 13)) And temp_value <> msfgxml.TextMatrix(j, 8) And temp_value <> "0" And _
                                InStr(1, UCase(msfgxml.TextMatrix(j, 4)), "X") <= 0 Then
                                    no_delete = False
                                    Exit Do
                                End If
                            End If
                            If no_delete = True And group_end <> -1 And group_start <> -1 Then
                                ' Removing from the highest index downward keeps the indices still
                                ' to be visited valid.
                                For k = maxxmlrow To 0 Step -1
                                    If k >= group_end And k <= group_start Then
                                        'delete all rows between group start and end row
                                        msfgxml.RemoveItem(k)
                                        ' Every removed row lies above the lower block, so i moves
                                        ' back one per row to stay on the same lower-block row; j
                                        ' moves back only for rows before it.
                                        If k < j Then j = j - 1
                                        i = i - 1
                                    End If
                                Next k
                                maxxmlrow = XMLMSFGXMLRows(msfgxml, Specialxmlflag)
                                group_end = -1
                                group_start = -1
                            End If
                            j = j + 1
                            ' The progress bar wraps to zero at its maximum, so it cycles instead
                            ' of overflowing.
                            If frmReport.pbar_frm1(2).Value >= frmReport.pbar_frm1(2).Maximum Then
                                frmReport.pbar_frm1(2).Value = 0
                            End If
                            frmReport.pbar_frm1(2).Value = frmReport.pbar_frm1(2).Value + 1
                        Loop
                        searchtool = UCase(Mid(searchtool, 1, InStrRev(searchtool, "\") - 1))
                    Loop
                End If
            End If
            i = i + 1
        Loop

        ' Deletions changed the row count, so both bounds are read again before the second pass.
        maxxmlrow = XMLMSFGXMLRows(msfgxml, Specialxmlflag)
        minxmlrow = XMLMSFGXMLRows(msfgxml, Specialxmlflag) + 2
        i = minxmlrow
        Do Until i > msfgxml.Rows - 1
            If InStr(1, UCase(msfgxml.TextMatrix(i, 7)), "ENDROW") > 0 Then
                Exit Sub
            End If

            If Trim(Replace(msfgxml.TextMatrix(i, 7), "-", "")) <> "" And msfgxml.TextMatrix(i, 19) = "0" Then

                temp_group_name = UCase(Replace(msfgxml.TextMatrix(i, 7), "-", ""))
                all_child_found = False
                minxmlrow = XMLMSFGXMLRows(msfgxml, Specialxmlflag) + 2
                ' A group counts as having children when some upper-block path begins with its
                ' name and contains more than one backslash.
                For j = 0 To minxmlrow - 2
                    If temp_group_name = UCase(Mid(msfgxml.TextMatrix(j, 11), 1, Len(temp_group_name))) _
                      And Len(UCase(msfgxml.TextMatrix(j, 11))) - Len(Replace(UCase(msfgxml.TextMatrix(j, 11)), "\", "")) > 1 Then
                        all_child_found = True
                        Exit For
                    End If
                Next j
                ' Nested names were already handled in the first pass, so they are skipped here.
                If (Len(temp_group_name) - Len(Replace(temp_group_name, "\", ""))) > 1 Then
                    all_child_found = True
                End If

                ' Same block search and has-data test as the first pass, but only for the exact
                ' top-level name.
                If all_child_found = False Then
                    group_end = -1
                    group_start = -1
                    no_delete = True
                    j = 0
                    Do Until j > maxxmlrow
                        If UCase(msfgxml.TextMatrix(j, 11)) = temp_group_name And group_end = -1 Then
                            group_end = j
                        End If
                        If (Trim(Replace(UCase(msfgxml.TextMatrix(j, 11)), "-", "")) = "" _
                            Or UCase(msfgxml.TextMatrix(j, 11)) <> temp_group_name) And Not group_end = -1 Then
                            group_start = j - 1
                        End If
                        If group_end <> -1 And group_start = -1 Then
                            temp_value = Trim(msfgxml.TextMatrix(j, 7))
                            temp_value = Mid(temp_value, InStr(1, temp_value, ">") + 1)
                            temp_value = Mid(temp_value, 1, InStr(1, temp_value, "<") - 1)
                            If Trim(temp_value) <> "" And _
                            temp_value <> Trim(msfgxml.TextMatrix(j, 13)) And temp_value <> msfgxml.TextMatrix(j, 8) And temp_value <> "0" And _
                            InStr(1, UCase(msfgxml.TextMatrix(j, 4)), "X") <= 0 Then
                                no_delete = False
                                Exit Do
                            End If
                        End If
                        If no_delete = True And group_end <> -1 And group_start <> -1 Then
                            For k = maxxmlrow To 0 Step -1
                                If k >= group_end And k <= group_start Then
                                    'delete all rows between group start and end row
                                    msfgxml.RemoveItem(k)
                                    If k < j Then j = j - 1
                                    i = i - 1
                                End If
                            Next k
                            maxxmlrow = XMLMSFGXMLRows(msfgxml, Specialxmlflag)
                            group_end = -1
                            group_start = -1
                        End If
                        j = j + 1
                        If frmReport.pbar_frm1(2).Value >= frmReport.pbar_frm1(2).Maximum Then
                            frmReport.pbar_frm1(2).Value = 0
                        End If
                        frmReport.pbar_frm1(2).Value = frmReport.pbar_frm1(2).Value + 1
                    Loop
                End If
            End If
            i = i + 1
        Loop

        Exit Sub
L1:
        error_desc = Err.Description & Space(10) & "XMLDeleteGroupMinOcc"
        modFunction.msglog(Err.Description & Space(10) & "XMLDeleteGroupMinOcc", False, True)
    End Sub

End Module
