' Evaluates one formula row of the MDIItax.MSFGforms grid once for each value held by a linked
' row, builds grid-row match tests, and maps column numbers to encrypted fields of a client_info
' record. getAllRowsOfCategory_LinkedLB reads the formula from column 2 of row rw. It finds the
' linked row by its column-1 label and takes that row's value list from column 6 or 7. It puts
' each value in place of the `LR`label`LR` placeholder, then evaluates the formula through
' get_result_from_formula or get_all_rows_of_category. Results are joined with "|" inside a group
' and "^" between groups, and ResultIndexesVal collects the %C% index results in the same shape.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Math


Partial Module ModProcessFormula
    ''' <summary>
    ''' Returns one "^"-terminated group per value of the linked row, and "" when row rw has no
    ''' formula or an error occurs. ResultIndexesVal is only appended to, so the caller must pass it
    ''' empty or expect earlier content to remain.
    ''' </summary>
    Public Function getAllRowsOfCategory_LinkedLB(ByRef rw As Integer, ByRef label As String, ByRef likedLabel As String, ByRef form1flag As Byte, Optional ByRef source_flag As Boolean = False, Optional ByVal flg_genpdf As Boolean = False, Optional ByVal forms_medium As Byte = 0, Optional ByVal Specialxmlflag As Byte = 0, Optional ByVal advrecreate As Boolean = False, Optional ByVal SourceRow As Integer = 0, Optional ByRef ResultIndexesVal As String = "") As String
        Dim gstCColflg As Boolean
        Dim i As Integer
        Dim strMsg As String
        Dim strLR1 As String
        Dim strLikedLabel1 As String = ""
        Dim Result As String
        Dim strLR As String = ""
        Dim strTxtFld As String
        Dim strAllRows As String = ""
        Dim strLR2 As String
        Dim strLikedLabel2 As String = ""
        Dim strTemp1 As String, strValue1 As String, strIndexResult As String, strIndexValue As String, gF As String
        Dim tmpResultIndexes As String, tmpLR_FF As String, strValue2 As String, strTemp2 As String
        Dim colToGet As Byte

        On Error GoTo errHandler

        ' form1flag 1 reads the linked values from column 7; any other value reads them from
        ' column 6.
        Select Case form1flag
            Case 1
                colToGet = 7
            Case Else
                colToGet = 6
        End Select

        getAllRowsOfCategory_LinkedLB = ""
        ' The early Exit returns the "" assigned just above.
        If Trim(VB.Trim(MDIItax.MSFGforms.get_TextMatrix(rw, 2))) = "" Then Exit Function

        ' This two-label mode needs a comma and exactly four "~" characters in likedLabel, counted
        ' as the length lost when "~" is removed. For example, "a~b~c,d~e~f" splits into strLR1
        ' "a~b~c" and strLR2 "d~e~f".
        If GST_Software = 1 And InStr(1, likedLabel, ",") > 0 And Len(likedLabel) - Len(Replace(likedLabel, "~", "")) = 4 Then
            strLR1 = Mid((likedLabel), 1, InStr(1, likedLabel, ",") - 1)
            strLR2 = Mid((likedLabel), InStr(1, likedLabel, ",") + 1)

            ' Scans upward from the row above rw and stops once both labels have a value. A label
            ' seen again before the other is found takes the value of the higher row.
            For i = rw - 1 To 0 Step -1
                If UCase(Trim(MDIItax.MSFGforms.get_TextMatrix(i, 1))) = UCase(strLR1) Then
                    strLikedLabel1 = Trim(MDIItax.MSFGforms.get_TextMatrix(i, colToGet))
                ElseIf UCase(Trim(MDIItax.MSFGforms.get_TextMatrix(i, 1))) = UCase(strLR2) Then
                    strLikedLabel2 = Trim(MDIItax.MSFGforms.get_TextMatrix(i, colToGet))
                End If
                If strLikedLabel1 <> "" And strLikedLabel2 <> "" Then Exit For
            Next i

            ' A trailing "^" is added so every entry, including the last, ends in the separator
            ' that the loops below split on.
            If strLikedLabel1 <> "" Then If Mid(strLikedLabel1, Len(strLikedLabel1)) <> "^" Then strLikedLabel1 = strLikedLabel1 & "^"
            If strLikedLabel2 <> "" Then If Mid(strLikedLabel2, Len(strLikedLabel2)) <> "^" Then strLikedLabel2 = strLikedLabel2 & "^"

            strTxtFld = VB.Trim(MDIItax.MSFGforms.get_TextMatrix(rw, 2))
            ' The %C% check runs once on the unsubstituted formula, so it applies to every pass of
            ' both loops.
            If GST_Software = 1 And InStr(1, strTxtFld, "%C%", CompareMethod.Text) > 0 Then gstCColflg = True
            ' Walks the first label's entries and the second label's entries in step. For example,
            ' "A^B^" with "x|y^" yields "r1|r2|^" for A and then "^" for B. B has no partner, so
            ' the inner loop does not run and its group stays empty.
            Do While InStr(1, strLikedLabel1, "^") > 0
                strTemp1 = ""
                strIndexResult = ""

                tmpLR_FF = Mid(strLikedLabel1, 1, InStr(1, strLikedLabel1, "^") - 1)
                ' Once the second list has no "^", strValue2 stays "", and the Mid on
                ' strLikedLabel2 below returns it unchanged.
                If InStr(1, strLikedLabel2, "^") > 0 Then strValue2 = Mid(strLikedLabel2, 1, InStr(1, strLikedLabel2, "^") - 1) Else strValue2 = ""
                If InStr(1, tmpLR_FF, "[") > 0 Then tmpLR_FF = Replace(Replace(tmpLR_FF, "[", "("), "]", ")") 'Yearly=[600,0]|Quatrly=[0,60]|
                If strValue2 <> "" Then If Mid(strValue2, Len(strValue2)) <> "|" Then strValue2 = strValue2 & "|"

                ' Each "|" piece of the second label's entry gives one evaluation, paired with the
                ' same entry of the first label.
                Do While InStr(1, strValue2, "|") > 0
                    strValue1 = ""
                    strIndexValue = ""
                    strTemp2 = Mid(strValue2, 1, InStr(1, strValue2, "|") - 1)  'Quatrly=[0,60]
                    Result = strTxtFld
                    If InStr(1, strTemp2, "[") > 0 Then strTemp2 = Replace(Replace(strTemp2, "[", "("), "]", ")")

                    ' Count is omitted, so every occurrence of each placeholder is replaced,
                    ' case-sensitively. Result restarts from strTxtFld on each pass so earlier
                    ' substitutions do not carry over.
                    Result = Replace(Result, "`LR`" & strLR1 & "`LR`", tmpLR_FF, 1, , CompareMethod.Binary)
                    Result = Replace(Result, "`LR`" & strLR2 & "`LR`", strTemp2, 1, , CompareMethod.Binary)
                    frow = 0

                    If gstCColflg Then
                        ' gF is the text that midstr extracts between the %C% markers. The index
                        ' formula puts 8 in place of the marked part, while the value formula
                        ' keeps gF with the markers removed.
                        gF = midstr("MIDSTR(" & Result & ",,%C%,,%C%,,0)")
                        tmpResultIndexes = Replace(Result, "%C%" & gF & "%C%", 8, , , CompareMethod.Binary)
                        Result = Replace(Result, "%C%" & gF & "%C%", gF, , , CompareMethod.Binary)

                        strValue1 = get_result_from_formula(frmmain.msfg1, Result)
                        strIndexValue = get_result_from_formula(frmmain.msfg1, tmpResultIndexes)

                        strIndexResult = strIndexResult & strIndexValue & "|"
                    Else
                        strValue1 = get_result_from_formula(frmmain.msfg1, Result)
                    End If

                    strValue2 = Mid(strValue2, InStr(1, strValue2, "|") + 1)
                    strTemp1 = strTemp1 & strValue1 & "|"
                Loop

                ' Both lists move past their current entry so the next pass pairs their next
                ' entries.
                strLikedLabel1 = Mid(strLikedLabel1, InStr(1, strLikedLabel1, "^") + 1)
                strLikedLabel2 = Mid(strLikedLabel2, InStr(1, strLikedLabel2, "^") + 1)

                ' Each group ends with "^" even when empty, so the result has as many groups as
                ' the first label has entries.
                strAllRows = strAllRows & strTemp1 & "^"

                If gstCColflg Then
                    ResultIndexesVal = ResultIndexesVal & strIndexResult & "^"
                End If
            Loop
            getAllRowsOfCategory_LinkedLB = strAllRows
            Exit Function
        End If

        ' When the dictionary lookup succeeds, i is used as the linked row. Otherwise the upward
        ' scan takes the nearest row above rw whose column-1 text equals likedLabel, ignoring
        ' case.
        If readmsfgformsDictnry(likedLabel, i, "getAllRowsOfCategory_LinkedLB") Then
            strLR = Trim(MDIItax.MSFGforms.get_TextMatrix(i, colToGet))
        Else
            For i = rw - 1 To 0 Step -1
                If UCase(Trim(MDIItax.MSFGforms.get_TextMatrix(i, 1))) = UCase(likedLabel) Then
                    strLR = Trim(MDIItax.MSFGforms.get_TextMatrix(i, colToGet))
                    Exit For
                End If
            Next i
        End If

        If strLR <> "" Then If Mid(strLR, Len(strLR)) <> "^" Then strLR = strLR & "^"

        strTxtFld = VB.Trim(MDIItax.MSFGforms.get_TextMatrix(rw, 2))
        ' Handles one "^" entry per pass. strLR loses that entry before the next pass, and an
        ' empty strLR adds nothing and returns "".
        Do While InStr(1, strLR, "^") > 0
            strTemp1 = ""
            strIndexResult = ""
            Result = strTxtFld

            tmpLR_FF = Mid(strLR, 1, InStr(1, strLR, "^") - 1)
            If InStr(1, tmpLR_FF, "[") > 0 Then tmpLR_FF = Replace(Replace(tmpLR_FF, "[", "("), "]", ")")

            Result = Replace(Result, "`LR`" & likedLabel & "`LR`", tmpLR_FF, 1, , CompareMethod.Binary)

            ' With the $%RR$% marker, the substituted formula is written into cell (rw, 2) so
            ' get_all_rows_of_category evaluates it there. The cell is overwritten on each pass,
            ' which is why Result is rebuilt from strTxtFld.
            If InStr(1, Result, "$%RR$%", CompareMethod.Text) > 0 Then
                Result = Replace(Result, "$%RR$%", "", , , CompareMethod.Text)
                frow = 0
                MDIItax.MSFGforms.set_TextMatrix(rw, 2, Result)
                If GST_Software = 1 And InStr(1, Result, "%C%", CompareMethod.Text) > 0 Then
                    ' The "^" separators in strIndexResult become "|" so all its rows form one
                    ' group of ResultIndexesVal.
                    strTemp1 = get_all_rows_of_category(rw, label, SourceRow, flg_genpdf, 0, 0, advrecreate, False, strIndexResult)
                    ResultIndexesVal = ResultIndexesVal & Replace(strIndexResult, "^", "|")
                    ResultIndexesVal = ResultIndexesVal & "^"
                Else
                    strTemp1 = get_all_rows_of_category(rw, label, SourceRow, flg_genpdf, 0, 0, advrecreate, False, "")
                End If
                strLR = Mid(strLR, InStr(1, strLR, "^") + 1)
                ' Nested "^" in the category result becomes "|", keeping one "^" group per linked
                ' value.
                strAllRows = strAllRows & Replace(strTemp1, "^", "|")
                strAllRows = strAllRows & "^"

            Else

                frow = 0 'for normal forms only set to zero
                ' This uses the same %C% split as the two-label branch: one formula with the
                ' marked text in place and one with 8 in its place.
                If GST_Software = 1 And InStr(1, Result, "%C%", CompareMethod.Text) > 0 Then
                    gF = midstr("MIDSTR(" & Result & ",,%C%,,%C%,,0)")
                    tmpResultIndexes = Replace(Result, "%C%" & gF & "%C%", 8, , , CompareMethod.Binary)
                    Result = Replace(Result, "%C%" & gF & "%C%", gF, , , CompareMethod.Binary)

                    strTemp1 = get_result_from_formula(frmmain.msfg1, Result)
                    strIndexResult = get_result_from_formula(frmmain.msfg1, tmpResultIndexes)
                    ResultIndexesVal = ResultIndexesVal & strIndexResult & "^"
                Else
                    strTemp1 = get_result_from_formula(frmmain.msfg1, Result)
                    ' Only without GST_Software 1 is the plain value passed through
                    ' get_format_value.
                    If GST_Software <> 1 Then strTemp1 = get_format_value(rw, strTemp1, label, source_flag, flg_genpdf, forms_medium, Specialxmlflag, False)
                End If

                strLR = Mid(strLR, InStr(1, strLR, "^") + 1)

                strAllRows = strAllRows & strTemp1 & "^"
            End If
        Loop
        getAllRowsOfCategory_LinkedLB = strAllRows

        Exit Function
' Logs the row, labels, flags and last formula state, then returns the "" set at the start, since
' the result is only assigned on success.
errHandler:
        strMsg = "lbl=" & label & ",CurAFrm=" & CurActiveForm & ",frmforms=" & frmforms_form_name & ",rw=" & rw & ",LR=" & likedLabel & ",pdf=" & flg_genpdf & _
            ",xml=" & Specialxmlflag & ",adv=" & advrecreate & ",form1flag=" & form1flag & ",Rev=" & frmmain.lblreg(0).Text & ",ITRUpldDt=" & frmmain.msfg1.get_TextMatrix(5, 25) & ",sflg=" & source_flag & ",gF=" & Result & ",LRVal=" & strLR
        SpecialErrorMsgLog((Err.Description), "getAllRowsOfCategory_LinkedLB", strMsg, Nothing, True, False, False, False, -1)
    End Function

    ''' <summary>
    ''' Row rw matches when its fieldcol cell matches matchText and every extra pair in matchArr
    ''' matches. Pairs start at index 1: matchArr(i) holds a column number and matchArr(i+1) the
    ''' expected text. With matchArr_Ubound 4, the pairs (1,2) and (3,4) are checked.
    ''' </summary>
    Function ChkInstrMatched(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal bChkInstr1 As Boolean, ByVal fieldcol As Integer, ByVal matchText As String, ByRef matchArr() As String, ByVal rw As Integer, ByVal IgnoreFirstCol As Boolean, ByVal FormulaCode As String, ByVal IsEqualMatch As Byte, ByVal OnlyOurList As Boolean, ByVal matchArr_Ubound As Integer) As Boolean
        Dim i As Integer

        ChkInstrMatched = False

        On Error GoTo ErrHandler

        ' With OnlyOurList, a row that DefaultListCheck reports as blank fails at once, unless
        ' IgnoreFirstCol skips the column check.
        If OnlyOurList Then
            If Not IgnoreFirstCol Then
                If Trim(DefaultListCheck(msfg1, rw, fieldcol, 0)) = "" Then Exit Function
            End If
        End If

        ' IsEqualMatch 1 needs whole-text equality after trimming, ignoring case, for matchText
        ' and every pair; no partial match counts.
        If IsEqualMatch = 1 Then
            If IgnoreFirstCol Then
                ChkInstrMatched = True
            Else
                'Trim() removes any extra data in MatchBlankText
                If UCase(Trim(msfg1.get_TextMatrix(rw, fieldcol))) = UCase(Trim(matchText)) Then
                    ChkInstrMatched = True
                End If
            End If
            If ChkInstrMatched = True Then
                For i = 1 To matchArr_Ubound - 1 Step 2 'enter  the match fields
                    'Trim() removes unwanted data in matchArr() items
                    If UCase(Trim(msfg1.get_TextMatrix(rw, Val(matchArr(i))))) <> UCase(Trim(matchArr(i + 1))) Then
                        Return False
                    End If
                Next
            End If
            Exit Function

        End If


        ' Contains mode: matchText may sit anywhere in the cell, ignoring case.
        If Not bChkInstr1 Then
            ' When ay_First_part is 2021 or more, a blank matchText matches only a blank cell.
            ' Otherwise InStr finds an empty search string at position 1, so a blank matchText
            ' matches every row.
            If ay_First_part >= 2021 Then
                If IgnoreFirstCol Then
                    ChkInstrMatched = True
                Else
                    If Trim(matchText) <> "" Then
                        If InStr(1, UCase(msfg1.get_TextMatrix(rw, fieldcol)), UCase(matchText)) > 0 Then
                            ChkInstrMatched = True
                        Else
                            'no match
                        End If
                    Else
                        If Trim(msfg1.get_TextMatrix(rw, fieldcol)) = "" Then
                            ChkInstrMatched = True
                        End If
                    End If
                End If
            Else
                If InStr(1, UCase(msfg1.get_TextMatrix(rw, fieldcol)), UCase(matchText)) > 0 Then
                    ChkInstrMatched = True
                Else
                    'no match
                End If
            End If

            If ChkInstrMatched = True Then
                For i = 1 To matchArr_Ubound - 1 Step 2 'enter  the match fields
                    ' Pair values here are not trimmed, and a blank pair value makes InStr return
                    ' 1, so it matches any cell.
                    If InStr(1, msfg1.get_TextMatrix(rw, Val(matchArr(i))), matchArr(i + 1), CompareMethod.Text) = 0 Then
                        Return False
                    Else
                        'ok match
                    End If
                Next
            End If
        Else
            ' bChkInstr1 selects prefix matching, where InStr must return 1. IgnoreFirstCol only
            ' matters here when matchText is empty.
            If matchText <> "" Then
                ' For example, matchText "AB" matches a cell holding "abc" but not one holding
                ' "cab".
                If InStr(1, UCase(msfg1.get_TextMatrix(rw, fieldcol)), UCase(matchText)) = 1 Then
                    ChkInstrMatched = True
                Else
                    'no match
                End If
            Else
                If IgnoreFirstCol Then
                    ChkInstrMatched = True
                Else
                    If msfg1.get_TextMatrix(rw, fieldcol) = "" Then
                        ChkInstrMatched = True
                    End If
                End If
            End If
            If ChkInstrMatched = True Then
                For i = 1 To matchArr_Ubound - 1 Step 2 'enter  the match fields
                    ' In prefix mode a blank pair value needs a blank cell, unlike contains mode.
                    If matchArr(i + 1) <> "" Then
                        If InStr(1, msfg1.get_TextMatrix(rw, Val(matchArr(i))), matchArr(i + 1), CompareMethod.Text) <> 1 Then
                            Return False
                        Else
                            'ok match
                        End If
                    Else
                        If msfg1.get_TextMatrix(rw, Val(matchArr(i))) <> "" Then
                            Return False
                        End If
                    End If
                Next
            End If
        End If
        Exit Function
ErrHandler:
        ' Any error, such as a non-numeric column number in matchArr, makes the row count as
        ' unmatched.
        ChkInstrMatched = False
        modFunction.msglog((Err.Description) & space(10) & "ChkInstrMatched", False, True)

    End Function

    ''' <summary>
    ''' Maps a column number to one client_info field and returns it passed through Encrypt with
    ''' mode 1. Numbers 18, 32, 33 and anything above 34 return "".
    ''' </summary>
    Public Function GetFileValueGivenColNum(ByRef client1 As filemodule.client_info, ByVal given_col As Byte) As String
        On Error GoTo ErrHandler
        ' The caller's caniE is saved and caniE is cleared for the Encrypt calls. Both exit paths
        ' restore it, so the setting survives an error.
        Dim bCaniE As Boolean = caniE
        caniE = False
        Select Case given_col
            Case 0
                GetFileValueGivenColNum = Encrypt(client1.foldsign, 1)
            Case 1
                GetFileValueGivenColNum = Encrypt(client1.fieldname, 1)

            Case 2
                GetFileValueGivenColNum = Encrypt(client1.col2, 1)

            Case 3
                GetFileValueGivenColNum = Encrypt(client1.col3, 1)

            Case 4
                GetFileValueGivenColNum = Encrypt(client1.col4, 1)

            Case 5
                GetFileValueGivenColNum = Encrypt(client1.col5, 1)

            Case 6
                GetFileValueGivenColNum = Encrypt(client1.subwindowvalue1, 1)
            Case 7
                GetFileValueGivenColNum = Encrypt(client1.subwindowvalue2, 1)
            Case 8

                GetFileValueGivenColNum = Encrypt(client1.in_dex, 1)

            Case 9

                GetFileValueGivenColNum = Encrypt(client1.display, 1)

            Case 10

                GetFileValueGivenColNum = Encrypt(client1.fieldtype, 1)

            Case 11

                GetFileValueGivenColNum = Encrypt(client1.in_put, 1)

            Case 12

                GetFileValueGivenColNum = Encrypt(client1.output, 1)

            Case 13

                GetFileValueGivenColNum = Encrypt(client1.formula, 1)

            Case 14

                GetFileValueGivenColNum = Encrypt(client1.category, 1)

            Case 15

                GetFileValueGivenColNum = Encrypt(client1.inputvalidation, 1)

            Case 16

                GetFileValueGivenColNum = Encrypt(client1.subwindowformulaflow, 1)

            Case 17

                GetFileValueGivenColNum = Encrypt(client1.subwindow, 1)

            Case 19

                GetFileValueGivenColNum = Encrypt(client1.condition, 1)
            Case 20

                GetFileValueGivenColNum = Encrypt(client1.value, 1)

            Case 21

                GetFileValueGivenColNum = Encrypt(client1.formulaflow, 1)

            Case 22

                GetFileValueGivenColNum = Encrypt(client1.rowhide, 1)
            Case 23

                GetFileValueGivenColNum = Encrypt(client1.showoutput, 1)

            Case 24
                GetFileValueGivenColNum = Encrypt(client1.messages, 1)
            Case 25

                GetFileValueGivenColNum = Encrypt(client1.reportcolumnorder, 1)

            Case 26

                GetFileValueGivenColNum = Encrypt(client1.underline, 1)

            Case 27

                GetFileValueGivenColNum = Encrypt(client1.spaces, 1)

            Case 28

                GetFileValueGivenColNum = Encrypt(client1.changedtext, 1)

            Case 29
                GetFileValueGivenColNum = Encrypt(client1.subinmain, 1)

            Case 30
                GetFileValueGivenColNum = Encrypt(client1.reportrowhide, 1)

            Case 31
                GetFileValueGivenColNum = Encrypt(client1.subtomain, 1)

            Case 34
                GetFileValueGivenColNum = Encrypt(client1.priority, 1)
            Case Else
                GetFileValueGivenColNum = ""
        End Select
        ' caniE is restored before the normal exit, and the error path does the same.
        caniE = bCaniE
        Exit Function
ErrHandler:
        caniE = bCaniE
        modFunction.msglog((Err.Description) & space(10) & "GetFileValueGivenColNum", False, True)
    End Function

End Module
