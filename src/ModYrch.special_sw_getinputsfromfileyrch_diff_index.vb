' Carries cell values from rows of the MSFGYRCH grid into rows of msfg1 when a yearchange record
' maps an old index in column 8 of MSFGYRCH to a different new index in column 8 of msfg1. The
' method first narrows MSFGYRCH to a block of rows for the window. It then walks each matching
' yearchange record, pairs one msfg1 row with one MSFGYRCH row, and copies the columns named by
' the record's backslash-separated oldcolumn and newcolumn lists. A copy may mark the cell final
' and run processformula, which reads the shared rowsel. When the source row names a child window
' in column 17, the child is opened through gotochildwindowwhileopen, and the method can stop
' early.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports AxwingridCAERPV1
Imports ADODB
Partial Module ModYrch
    Public Sub special_sw_getinputsfromfileyrch_diff_index(ByRef ConnYrCh As ADODB.Connection, ByRef msfg1 As AxWingrid, ByRef MSFGYRCH As AxWingrid, ByRef filename As String, ByVal StartRow As Integer, ByVal windowname As String, ByVal flgMainWind As Boolean, ByVal orgSubwindName As String)
        On Error GoTo ErrHandler
        Dim CtrlIndexArray() As Integer
        Dim ctrlIndex As Integer
        Dim imported As Boolean
        Dim s1 As Integer
        Dim temprow As Integer
        Dim i As Integer
        Dim tmpsubwname As String
        Dim rs2 As New ADODB.Recordset
        Dim flgChild As Boolean
        Dim itemp As Integer, freq As Integer
        Dim tmpRowSel As Integer
        Dim flgNeedToCheckConditionColumn As Boolean
        imported = False
        Dim indx As Integer
        Dim lrNewColumn As String, lrOLdColumn As String


        '--- we split window name in variable -if window name contains '+'
        Dim originalwindowname As String
        originalwindowname = windowname


        ' A name such as "ABC+2" becomes "ABC" for the query and the deletion checks, while
        ' originalwindowname keeps the full text for matching column 0 of MSFGYRCH in sub windows.
        If InStr(1, originalwindowname, "+") > 0 Then
            windowname = Trim(Mid(Trim(originalwindowname), 1, InStr(1, Trim(originalwindowname), "+") - 1))
        End If
        s1 = 0
        If flgMainWind = True Then
            ' Nothing is imported when ChkRowDelForsw reports true for the main window key.
            If ChkRowDelForsw((windowname & "_MAIN")) = True Then Exit Sub
            '----
            For i = 0 To MSFGYRCH.Rows - 1
                If InStr(1, MSFGYRCH.TextMatrix(i, 0), "+") > 0 Then Exit For
            Next i
            ' i becomes the row before the first row whose column 0 holds "+"; with no such row
            ' the loop leaves i at Rows, so the block runs to the last row, and s1 stays 0.
            i = i - 1
        Else
            For s1 = 0 To MSFGYRCH.Rows - 1
                ' s1 becomes the first row whose column 0 equals the full window name, ignoring
                ' case and outer spaces; if none matches, s1 equals Rows and the block s1..i is
                ' empty.
                If UCase(Trim(MSFGYRCH.TextMatrix(s1, 0))) = UCase(Trim(originalwindowname)) Then Exit For
            Next s1

            For i = s1 To MSFGYRCH.Rows - 1
                If UCase(Trim(MSFGYRCH.TextMatrix(i, 0))) <> UCase(Trim(originalwindowname)) Then Exit For
            Next
            ' i is the last row of the consecutive run that starts at s1, so the block holds only
            ' this window's rows.
            i = i - 1
        End If
        '-- for opening process of rows
        rs2.Open("select * from yearchange where " & "(instr(1,Status,'" & Replace(CurStatus_Char, "'", "''") & "')<=0 or isnull(status) = true) and " & "(ucase(trim(newwindowname))='" & Replace(orgSubwindName, "'", "''") & "#" & _
                          Replace(windowname, "'", "''") & "') and (Ucase(trim(GST))='YES')", ConOtherAY, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)

        '---
        If rs2.EOF = False And rs2.BOF = False Then
            ' The recordset holds yearchange rows from ConOtherAY whose Status lacks
            ' CurStatus_Char or is null, whose newwindowname equals orgSubwindName & "#" &
            ' windowname, and whose GST is YES.
            While rs2.EOF = False
                If IsDBNull(rs2.Fields("oldindex").Value) = False AndAlso IsDBNull(rs2.Fields("newindex").Value) = False Then
                    ' Records with either index null, or mapping an index to itself, are skipped.
                    If rs2.Fields("oldindex").Value <> rs2.Fields("newindex").Value Then

                        For temprow = StartRow To msfg1.Rows - 1
                            ' Only msfg1 rows with column 9 not "0" and a non-empty column 11 list
                            ' are candidates.
                            If Trim(msfg1.TextMatrix(temprow, 9)) <> "0" And Trim(msfg1.TextMatrix(temprow, 11)) <> "" Then
                                '----
                                If IsDBNull(rs2.Fields("newindex").Value) = False Then
                                    ' Only the first candidate row whose column 8 equals newindex
                                    ' is handled; the Exit For after the inner loop ends the row
                                    ' scan for this record even when no MSFGYRCH row matched.
                                    If Trim(msfg1.TextMatrix(temprow, 8)) = rs2.Fields("newindex").Value Then
                                        For ctrlIndex = s1 To i

                                            If IsDBNull(rs2.Fields("oldindex").Value) = False Then
                                                ' The first block row whose column 8 equals oldindex
                                                ' is the source; the Exit For below ignores later
                                                ' matches.
                                                If Trim(MSFGYRCH.TextMatrix(ctrlIndex, 8)) = rs2.Fields("oldindex").Value Then
                                                    ' imported serves as a skip flag here, set when the
                                                    ' linked child window's rows are reported deleted.
                                                    imported = False


                                                    '--------------------  saras window in import ----------12/12/2011-----
                                                    '--------------------------- import file - not working in saras  window as row delete will not delete from master database
                                                    '--------- in saras window winrs file row added and again deleted so that in master only one row is their for delete code 
                                                    tmpsubwname = ""
                                                    If flgMainWind = True Then
                                                        If Trim(MSFGYRCH.TextMatrix(ctrlIndex, 17)) <> "" And Trim(MSFGYRCH.TextMatrix(ctrlIndex, 17)) <> "-" Then
                                                            If InStr(1, MSFGYRCH.TextMatrix(ctrlIndex, 17), "+") > 0 Then
                                                                ' Column 17 text before "+" names the child window;
                                                                ' an empty cell or "-" means none.
                                                                tmpsubwname = Mid(MSFGYRCH.TextMatrix(ctrlIndex, 17), 1, InStr(1, MSFGYRCH.TextMatrix(ctrlIndex, 17), "+") - 1)
                                                                If ChkRowDelForsw(tmpsubwname) = True Then imported = True
                                                            End If
                                                        End If
                                                    End If
                                                    '====================================================================

                                                    If imported = False Then
                                                        flgNeedToCheckConditionColumn = False
                                                        If IsConditionColumnAcceptable(MSFGYRCH, rs2, ctrlIndex, 0) = True Then
                                                            flgNeedToCheckConditionColumn = True
                                                        End If
                                                        If flgNeedToCheckConditionColumn = True Then
                                                            ' Wrapping column 11 in commas lets ",1," find the
                                                            ' value 1 anywhere in the list without matching 11
                                                            ' or 21.
                                                            If InStr(1, "," & msfg1.TextMatrix(temprow, 11) & ",", ",1,") > 0 Then
                                                                '--- we pass original srno. so that srno. of space row remains unchange.
                                                                If InStr(1, MSFGYRCH.TextMatrix(ctrlIndex, 1), ":") > 0 And InStr(1, msfg1.TextMatrix(temprow, 1), ":") > 0 Then
                                                                    ' The msfg1 text up to ":" is kept and the rest
                                                                    ' comes from MSFGYRCH, so "A:5" with source "B:12"
                                                                    ' becomes "A:12".
                                                                    msfg1.TextMatrix(temprow, 1) = Mid(msfg1.TextMatrix(temprow, 1), 1, InStr(1, msfg1.TextMatrix(temprow, 1), ":")) & Mid(MSFGYRCH.TextMatrix(ctrlIndex, 1), InStr(1, MSFGYRCH.TextMatrix(ctrlIndex, 1), ":") + 1)
                                                                End If

                                                            End If
                                                            ' itemp is the target column whose copy skips
                                                            ' recalculation: 3 when column 19 contains "F",
                                                            ' otherwise 1.
                                                            If InStr(1, msfg1.TextMatrix(temprow, 19), "F") > 0 Then
                                                                itemp = 3
                                                            Else
                                                                itemp = 1
                                                            End If

                                                            lrOLdColumn = Trim(rs2.Fields("oldcolumn").Value)
                                                            lrNewColumn = Trim(rs2.Fields("newcolumn").Value)

                                                            If lrOLdColumn <> "" And lrNewColumn <> "" Then
                                                                ' A trailing backslash makes each entry end in a
                                                                ' separator, so each pass takes one pair; with
                                                                ' oldcolumn "4\6" and newcolumn "5\7", column 4 goes
                                                                ' to column 5, then column 6 to column 7.
                                                                lrOLdColumn = lrOLdColumn & "\"
                                                                lrNewColumn = lrNewColumn & "\"

                                                                While InStr(1, lrOLdColumn, "\") > 0
                                                                    freq = Val(Mid(lrOLdColumn, 1, InStr(1, lrOLdColumn, "\") - 1))
                                                                    indx = Val(Mid(lrNewColumn, 1, InStr(1, lrNewColumn, "\") - 1))
                                                                    ' When ay_First_part is 2020 or more, the value
                                                                    ' passes through GetModifiedListText before it is
                                                                    ' stored; otherwise it is copied as is.
                                                                    If ay_First_part >= 2020 Then
                                                                        msfg1.TextMatrix(temprow, indx) = GetModifiedListText(MSFGYRCH, windowname, MSFGYRCH.TextMatrix(ctrlIndex, freq), ctrlIndex, "", True, True)
                                                                    Else
                                                                        msfg1.TextMatrix(temprow, indx) = MSFGYRCH.TextMatrix(ctrlIndex, freq)
                                                                    End If

                                                                    ' ImportedCellMakeInputFinal runs on the target cell
                                                                    ' only when ChkPrevYearInput accepts this source
                                                                    ' cell and index pair.
                                                                    If ChkPrevYearInput(MSFGYRCH, freq, ctrlIndex, windowname, Trim(rs2.Fields("oldindex").Value), windowname, Trim(rs2.Fields("newindex").Value), indx) = True Then
                                                                        ImportedCellMakeInputFinal(msfg1, indx, temprow, False, "")
                                                                    End If

                                                                    If indx <> itemp Then
                                                                        ' processformula works on the shared rowsel, so
                                                                        ' rowsel points at temprow for the call and is then
                                                                        ' put back.
                                                                        tmpRowSel = rowsel
                                                                        rowsel = temprow
                                                                        processformula(msfg1, temprow, False, False, False, False, False, False, "", 0)
                                                                        rowsel = tmpRowSel
                                                                    End If
                                                                    lrNewColumn = Mid(lrNewColumn, InStr(1, lrNewColumn, "\") + 1)
                                                                    lrOLdColumn = Mid(lrOLdColumn, InStr(1, lrOLdColumn, "\") + 1)

                                                                End While
                                                            End If
                                                            ''-------------- Check for the child if the index of the main file is same (and parent defferent index) ----------Import file im ind in yeach
                                                            If tmpsubwname <> "" Then
                                                                msfg1.Col = 1
                                                                msfg1.Row = temprow
                                                                rowsel = temprow
                                                                ' colsel is the last entry of column 11, so "1,4,7"
                                                                ' gives 7; current cell, rowsel and colsel are set
                                                                ' before the child is opened.
                                                                colsel = Val(Trim(Mid(Trim(msfg1.TextMatrix(temprow, 11)), InStrRev(Trim(msfg1.TextMatrix(temprow, 11)), ",") + 1)))
                                                                ' totalsubwindowcolumns is saved here and restored
                                                                ' after the child call, so whatever value that call
                                                                ' leaves is not kept.
                                                                itemp = totalsubwindowcolumns

                                                                flgChild = False
                                                                ' The full column 17 text and the MSFGYRCH grid
                                                                ' index go to gotochildwindowwhileopen, which
                                                                ' reports back through flgChild.
                                                                gotochildwindowwhileopen(ConnYrCh, msfg1, filename, Trim(MSFGYRCH.TextMatrix(ctrlIndex, 17)), CtrlIndexArray, True, GetGridIndex(MSFGYRCH, "", ""), orgSubwindName, flgChild)
                                                                totalsubwindowcolumns = itemp
                                                                ' When flgChild comes back true, the recordset is
                                                                ' closed and the remaining records are not
                                                                ' processed.
                                                                If flgChild = True Then close_recordsetcommon(rs2, 0, 0, True) : Exit Sub
                                                            End If
                                                            '-------------- Check for the child if the index of the main file is same (and parent defferent index) ----------Import file im ind in yeach

                                                        End If

                                                    End If
                                                    '-----continue to next row 13/9/11
                                                    Exit For
                                                End If
                                            End If
                                        Next ctrlIndex
                                        Exit For
                                    End If
                                End If

                            End If
                        Next temprow
                    End If
                End If

                rs2.MoveNext()
            End While
        End If


        ' Normal exit closes the recordset and drops the array and recordset references.
        rs2.Close()

        CtrlIndexArray = Nothing

        rs2 = Nothing
        Exit Sub
ErrHandler:
        CtrlIndexArray = Nothing
        ' Any run-time error is logged with the method name and not raised again, and the
        ' recordset is closed through close_recordsetcommon.
        msglog(Err.Description & Space(10) & "special_sw_getinputsfromfileyrch_diff_index", False, True)

        close_recordsetcommon(rs2, 0, 0, True)
    End Sub
End Module
