' Adds up one column of a grid control over the rows whose column 14 equals a given index,
' scanning either upward from the row above the current row or downward from the current row
' itself. Column 8 holds a code whose first character acts as a category digit, and a row whose
' digit passes the index's first digit and differs from the current row's digit ends the scan.
' Column 10 marks negative field types, which are either subtracted or logged, depending on the
' module-level ay_First_part. Any non-blank matched cell also sets the shared notblank flag when
' checkblankflag is on, so callers can test both the sum and whether anything was filled.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.FileIO
Imports VB = Microsoft.VisualBasic
Imports ADODB
Partial Module ModProcessFormula
	
    ''' <summary>
    ''' Returns the running total, or 0 when no row matches; the optional Subwindow_Zerocol also
    ''' requires column 0 of a matched row to equal it, ignoring case and spaces.
    ''' </summary>
    Private Function sum_cat(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal currow As Integer, ByVal tindex As String, ByVal directn As String, ByVal tCol As Integer, Optional ByVal Subwindow_Zerocol As String = "") As Double
        On Error GoTo errHandler
        Dim notfirstTime As Byte
        Dim notblankhere As Byte
        Dim zerodonehere As Byte
        Dim Qindex As String
        Dim Qcol As Integer
        Dim notFirstErr As Byte
        Dim currcatg As String
        Dim xindex As String
        Dim j As Integer
        Dim cellval As String
        Dim Subdtl_Up As Boolean

        sum_cat = 0

        Qindex = tindex
        Qcol = tCol

        ' Direction is case-insensitive and needs only to contain "UP", so "up" or "SubUp" both
        ' scan upward; any other text scans downward.
        If InStr(1, UCase(directn), "UP") > 0 Then
            Subdtl_Up = True
        Else
            Subdtl_Up = False
        End If


        If ay_First_part >= 2020 Then
            notFirstErr = 1
        End If
        ' Only the first character of the current row's column 8 code is kept; it is the category
        ' that boundary rows must differ from before the scan stops.
        currcatg = Mid(Trim(msfg1.get_TextMatrix(currow, 8)), 1, 1)
        notFirstErr = 0
        ' The main form's MSFG1 grid takes its own branch below, where the category boundary
        ' hinges on notblankhere rather than on a first match.
        If UCase(Trim(msfg1.FindForm.Name)) = "FRMMAIN" And UCase(Trim(getGridname(msfg1))) = "MSFG1" Then
            zerodonehere = 1
        End If
        ' For example, with a current category of "2" and statichead.Value of 5, any index other
        ' than the all-zero pattern turns the boundary check on.
        If Qindex <> "*.00.00.00.00.00" And Val(currcatg) < Val(statichead.Value) Then
            notblankhere = 1
        End If
        If Subdtl_Up = True Then
            If zerodonehere = 1 Then
                ' The upward scan starts one row above currow and may run down to row 0.
                For j = currow - 1 To 0 Step -1
                    ' Rows are still summed after a category change, and the loop exits only at a
                    ' row whose digit is below the index's first digit and is not the current
                    ' category: with index "3.10..." and category "3", a row coded "2..." ends the
                    ' scan.
                    If notblankhere = 1 And Val(Mid(Trim(msfg1.get_TextMatrix(j, 8)), 1, 1)) < Val(Left(Qindex, 1)) Then
                        If Mid(Trim(msfg1.get_TextMatrix(j, 8)), 1, 1) <> currcatg Then GoTo afterloop
                    End If
                    ' The match on column 14 is an exact string comparison, so spacing or case
                    ' differences in the index make a row count as non-matching.
                    If msfg1.get_TextMatrix(j, 14) = Qindex Then
                        cellval = msfg1.get_TextMatrix(j, Qcol)
                        ' notblank is only ever set here, never cleared, so it reflects every call
                        ' made since the caller last reset it.
                        If Trim(cellval) <> "" Then
                            If checkblankflag = True Then
                                notblank = True
                            End If
                        End If

                        ' Any "-" anywhere in the trimmed field type marks the row as negative.
                        If InStr(1, Trim(msfg1.get_TextMatrix(j, 10)), "-") > 0 Then
                            ' When ay_First_part is 2016 or later, a negative row is only logged
                            ' and adds nothing; earlier it is forced negative, so a value of 1250
                            ' or -1250 contributes -1250.
                            If ay_First_part >= 2016 Then
                                Call SpecialErrorMsgLog("Negative Value Unhandled", "sum_cat-1", "fieldtype=" & msfg1.get_TextMatrix(j, 10) & ", CellVal = " & msfg1.get_TextMatrix(j, Qcol) & ", desc = " & msfg1.get_TextMatrix(0, 1) & ", tindex=" & tindex, msfg1, True, False, False, False, -1)
                            Else
                                sum_cat = sum_cat + (Math.Abs(val_clear_coma(cellval)) * -1)
                            End If
                        Else
                            sum_cat = sum_cat + val_clear_coma(cellval)
                        End If
                    End If
                Next j
            Else
                ' Without a sub-window key, every row whose index matches is summed.
                If Trim(Subwindow_Zerocol) = "" Then
                    For j = currow - 1 To 0 Step -1
                        ' The category boundary is only checked after the first matching row, so
                        ' unrelated rows between currow and that first match never stop the scan.
                        If notfirstTime = 1 Then
                            xindex = Trim(msfg1.get_TextMatrix(j, 8))
                            If Val(Mid(xindex, 1, 1)) < Val(Left(Qindex, 1)) Then
                                If Mid(xindex, 1, 1) <> currcatg Then GoTo afterloop
                            End If
                        End If
                        If msfg1.get_TextMatrix(j, 14) = Qindex Then
                            cellval = msfg1.get_TextMatrix(j, Qcol)
                            notfirstTime = 1
                            If Trim(cellval) <> "" Then
                                If checkblankflag = True Then
                                    notblank = True
                                End If
                            End If
                            If InStr(1, Trim(msfg1.get_TextMatrix(j, 10)), "-") > 0 Then
                                If ay_First_part >= 2016 Then
                                    Call SpecialErrorMsgLog("Negative Value Unhandled", "sum_cat-2", "fieldtype=" & msfg1.get_TextMatrix(j, 10) & ", CellVal = " & msfg1.get_TextMatrix(j, Qcol) & ", desc = " & msfg1.get_TextMatrix(0, 1) & ", tindex=" & tindex, msfg1, True, False, False, False, -1)
                                Else
                                    sum_cat = sum_cat + (Math.Abs(val_clear_coma(cellval)) * -1)
                                End If
                            Else
                                sum_cat = sum_cat + val_clear_coma(cellval)
                            End If

                        End If

                    Next j
                Else
                    ' Same upward scan, but a row counts only when its column 0 also equals
                    ' Subwindow_Zerocol; only such a row turns the boundary check on.
                    For j = currow - 1 To 0 Step -1
                        If notfirstTime = 1 Then
                            xindex = Trim(msfg1.get_TextMatrix(j, 8))
                            If Val(Mid(xindex, 1, 1)) < Val(Left(Qindex, 1)) Then
                                If Mid(xindex, 1, 1) <> currcatg Then GoTo afterloop
                            End If
                        End If

                        If msfg1.get_TextMatrix(j, 14) = Qindex Then
                            If UCase(Trim(msfg1.get_TextMatrix(j, 0))) = UCase(Trim(Subwindow_Zerocol)) Then
                                notfirstTime = 1
                                cellval = msfg1.get_TextMatrix(j, Qcol)
                                If Trim(cellval) <> "" Then
                                    If checkblankflag = True Then
                                        notblank = True
                                    End If
                                End If
                                If InStr(1, Trim(msfg1.get_TextMatrix(j, 10)), "-") > 0 Then
                                    If ay_First_part >= 2016 Then
                                        Call SpecialErrorMsgLog("Negative Value Unhandled", "sum_cat-2", "fieldtype=" & msfg1.get_TextMatrix(j, 10) & ", CellVal = " & msfg1.get_TextMatrix(j, Qcol) & ", desc = " & msfg1.get_TextMatrix(0, 1) & ", tindex=" & tindex, msfg1, True, False, False, False, -1)
                                    Else
                                        sum_cat = sum_cat + (Math.Abs(val_clear_coma(cellval)) * -1)
                                    End If
                                Else
                                    sum_cat = sum_cat + val_clear_coma(cellval)
                                End If
                            End If
                        End If
                    Next j
                End If
            End If
        Else    'if dtl up
            If Subdtl_Up = False Then
                If zerodonehere = 1 Then
                    ' The downward scan includes currow itself and runs to the last row.
                    For j = currow To msfg1.Rows - 1
                        xindex = Trim(msfg1.get_TextMatrix(j, 8))
                        ' Downward the boundary is reversed: a row whose digit is above the
                        ' index's first digit and is not the current category ends the scan.
                        If notblankhere = 1 And Val(Mid(xindex, 1, 1)) > Val(Left(Qindex, 1)) Then
                            If Mid(xindex, 1, 1) <> currcatg Then GoTo afterloop
                        End If
                        If msfg1.get_TextMatrix(j, 14) = Qindex Then
                            cellval = msfg1.get_TextMatrix(j, Qcol)
                            If Trim(cellval) <> "" Then
                                If checkblankflag = True Then
                                    notblank = True
                                End If
                            End If
                            If InStr(1, Trim(msfg1.get_TextMatrix(j, 10)), "-") > 0 Then
                                If ay_First_part >= 2016 Then
                                    Call SpecialErrorMsgLog("Negative Value Unhandled", "sum_cat-3", "fieldtype=" & msfg1.get_TextMatrix(j, 10) & ", CellVal = " & msfg1.get_TextMatrix(j, Qcol) & ", desc = " & msfg1.get_TextMatrix(0, 1) & ", tindex=" & tindex, msfg1, True, False, False, False, -1)
                                Else
                                    sum_cat = sum_cat + (Math.Abs(val_clear_coma(cellval)) * -1)
                                End If
                            Else
                                sum_cat = sum_cat + val_clear_coma(cellval)
                            End If
                        End If
                    Next j
                Else
                    ' The non-main-grid downward branches mirror the upward ones, using the
                    ' greater-than boundary instead.
                    If Trim(Subwindow_Zerocol) = "" Then
                        For j = currow To msfg1.Rows - 1
                            ' As upward, the boundary only applies after a matching row has been
                            ' found.
                            If notfirstTime = 1 Then
                                xindex = Trim(msfg1.get_TextMatrix(j, 8))
                                If Val(Mid(xindex, 1, 1)) > Val(Left(Qindex, 1)) Then
                                    If Mid(xindex, 1, 1) <> currcatg Then GoTo afterloop
                                End If
                            End If
                            If msfg1.get_TextMatrix(j, 14) = Qindex Then
                                notfirstTime = 1
                                cellval = msfg1.get_TextMatrix(j, Qcol)
                                If Trim(cellval) <> "" Then
                                    If checkblankflag = True Then
                                        notblank = True
                                    End If
                                End If
                                If InStr(1, Trim(msfg1.get_TextMatrix(j, 10)), "-") > 0 Then
                                    If ay_First_part >= 2016 Then
                                        Call SpecialErrorMsgLog("Negative Value Unhandled", "sum_cat-4", "fieldtype=" & msfg1.get_TextMatrix(j, 10) & ", CellVal = " & msfg1.get_TextMatrix(j, Qcol) & ", desc = " & msfg1.get_TextMatrix(0, 1) & ", tindex=" & tindex, msfg1, True, False, False, False, -1)
                                    Else
                                        sum_cat = sum_cat + (Math.Abs(val_clear_coma(cellval)) * -1)
                                    End If
                                Else
                                    sum_cat = sum_cat + val_clear_coma(cellval)
                                End If
                            End If
                        Next j
                    Else
                        ' The sub-window variant counts a row only when column 0 matches, and only
                        ' that match starts the boundary checks.
                        For j = currow To msfg1.Rows - 1
                            If notfirstTime = 1 Then
                                xindex = Trim(msfg1.get_TextMatrix(j, 8))
                                If Val(Mid(xindex, 1, 1)) > Val(Left(Qindex, 1)) Then
                                    If Mid(xindex, 1, 1) <> currcatg Then GoTo afterloop
                                End If
                            End If
                            If msfg1.get_TextMatrix(j, 14) = Qindex Then
                                If UCase(Trim(msfg1.get_TextMatrix(j, 0))) = UCase(Trim(Subwindow_Zerocol)) Then
                                    notfirstTime = 1
                                    cellval = msfg1.get_TextMatrix(j, Qcol)
                                    If Trim(cellval) <> "" Then
                                        If checkblankflag = True Then
                                            notblank = True
                                        End If
                                    End If
                                    If InStr(1, Trim(msfg1.get_TextMatrix(j, 10)), "-") > 0 Then
                                        If ay_First_part >= 2016 Then
                                            Call SpecialErrorMsgLog("Negative Value Unhandled", "sum_cat-4", "fieldtype=" & msfg1.get_TextMatrix(j, 10) & ", CellVal = " & msfg1.get_TextMatrix(j, Qcol) & ", desc = " & msfg1.get_TextMatrix(0, 1) & ", tindex=" & tindex, msfg1, True, False, False, False, -1)
                                        Else
                                            sum_cat = sum_cat + (Math.Abs(val_clear_coma(cellval)) * -1)
                                        End If
                                    Else
                                        sum_cat = sum_cat + val_clear_coma(cellval)
                                    End If
                                End If
                            End If
                        Next j
                    End If
                End If
            End If
        End If
' Every boundary exit jumps here, so the total already gathered is returned.
afterloop:
        Exit Function

errHandler:
        ' After logging, the function returns whatever total had been gathered before the error.
        msglog(Err.Description & " sum_cat ", False, True)
        ' Only when notFirstErr is 1 is a retry made: the flag is cleared first, so at most one
        ' retry happens.
        If notFirstErr = 1 Then
            notFirstErr = 0
            ' Before the retry, currow is moved to the grid's last row when scanning up, or to row
            ' 0 when scanning down.
            If Subdtl_Up = True Then
                currow = msfg1.Rows - 1
            Else
                currow = 0
            End If
            ' Resume re-runs the statement that failed, using the reset currow.
            Resume
        End If
    End Function
End Module
