' Moves values from a sub-grid (MsfgSub) into a main grid (msfgMain), and evaluates simple
' arithmetic typed into a grid cell. subwindowtomain hands forms named FRMFORMS to
' subwindowtomain_frm1. Otherwise it copies a caption fragment into column 1 of the target main
' row. When filemodule.ay_First_part is 2015 or more, it then hands off to subwindowtomain_common.
' Otherwise it parses the backslash-separated spec in column 31 of first_row, evaluating each
' non-empty part with get_result_from_formula and sending the result to a main-grid cell or to
' SubwindowValToMain. EvalCellFormula replaces an "=..." entry in place with its rounded result,
' or returns a message saying why it could not.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.Security.Cryptography
Imports TelvaNix.modDisplay
Partial Module modFunction

    ''' <summary>
    ''' Scans sub-grid rows from first_row. When first_row is above 0, the scan stops at the first
    ''' row whose column-0 key differs, so only that group is read. The first row whose column 10
    ''' contains "S" supplies text, taken after any colon. The text comes from column 1, or, for
    ''' special_sw_name WTX, 92E, GST, GSTANNUAL or GSTCOMPOSITION, from the column given by the
    ''' digits after that "S" ("S4" gives 4). The text replaces whatever follows the ":" or double
    ''' space in the main row's column 1, or is appended to it. delsub blanks this text and also
    ''' blanks the non-bracketed formula results.
    ''' </summary>
    Function subwindowtomain(ByVal msfgMain As AxwingridCAERPV1.Axwingrid, ByVal MsfgSub As AxwingridCAERPV1.Axwingrid, ByVal row As Integer, ByVal col As Integer, Optional ByRef delsub As Boolean = False, Optional ByRef first_row As Integer = 0) As String
10:     On Error GoTo es

20:     Dim i As Integer
30:     Dim pos As Integer
40:     Dim maxcol As Integer
50:     Dim subcol As Integer
60:     Dim form_part As String
70:     Dim s_temp As String
80:     Dim exist As Boolean
90:     Dim strt As Integer
100:    Dim lngth As Integer
110:    Dim n As Integer
120:    Dim start_frm As Integer
130:    Dim end_frm As Integer
140:    Dim form_str As String
150:    Dim caption_str As String = ""
160:    Dim res_temp As String
170:    Dim subcol_str As String = ""
180:    Dim subcolstr As String

210:    If UCase(msfgMain.FindForm.Name) = "FRMFORMS" Then
220:        subwindowtomain = subwindowtomain_frm1(msfgMain, MsfgSub, row, col, delsub, first_row)
230:        Exit Function
240:    End If
260:    For i = first_row To MsfgSub.Rows - 1
270:        If first_row > 0 Then
280:            If UCase(Trim(MsfgSub.TextMatrix(i, 0))) <> UCase(Trim(MsfgSub.TextMatrix(first_row, 0))) Then Exit For
290:        End If
300:        If InStr(1, UCase(MsfgSub.TextMatrix(i, 10)), "S") > 0 Then
310:            subcol = 1
320:            If special_sw_name = "WTX" Or special_sw_name = "92E" Or special_sw_name = "GST" Or special_sw_name = "GSTANNUAL" Or UCase(Trim(special_sw_name)) = "GSTCOMPOSITION" Then
330:                subcolstr = UCase(MsfgSub.TextMatrix(i, 10))
340:                subcolstr = Mid(subcolstr, InStr(1, subcolstr, "S") + 1)
350:                While Len(subcolstr) > 0
360:                    If IsNumeric(Mid(subcolstr, 1, 1)) Then
370:                        subcol_str = subcol_str + Mid(subcolstr, 1, 1)
380:                    Else
390:                        Exit While
400:                    End If
410:                    subcolstr = Mid(subcolstr, 2)
420:                End While
430:                If subcol_str <> "" Then subcol = CShort(subcol_str)
440:            End If
450:            If InStr(1, MsfgSub.TextMatrix(i, subcol), ":") > 0 Then
460:                s_temp = Trim(Mid(MsfgSub.TextMatrix(i, subcol), InStr(1, MsfgSub.TextMatrix(i, subcol), ":") + 1))
470:            Else
480:                s_temp = Trim(MsfgSub.TextMatrix(i, subcol))
490:            End If
500:            If delsub = True Then s_temp = ""
510:            If Trim(s_temp) <> "" Then
520:                s_temp = "  " & s_temp
530:            Else
540:                s_temp = "  "
550:            End If
560:            If Trim(msfgMain.TextMatrix(row, 1)) <> "" Then
570:                If InStr(1, msfgMain.TextMatrix(row, 1), ":") > 0 Then
580:                    msfgMain.TextMatrix(row, 1) = Trim(Mid(msfgMain.TextMatrix(row, 1), 1, InStr(1, msfgMain.TextMatrix(row, 1), ":"))) & Mid(s_temp, 2)
590:                ElseIf InStr(1, msfgMain.TextMatrix(row, 1), "  ") > 0 Then
600:                    msfgMain.TextMatrix(row, 1) = Trim(Mid(msfgMain.TextMatrix(row, 1), 1, InStr(1, msfgMain.TextMatrix(row, 1), "  ") - 1)) & s_temp
610:                Else
620:                    msfgMain.TextMatrix(row, 1) = msfgMain.TextMatrix(row, 1) & s_temp
630:                End If
640:            End If
650:            Exit For
660:        End If
670:    Next i
680:    If filemodule.ay_First_part >= 2015 Then
690:        subwindowtomain = subwindowtomain_common(msfgMain, MsfgSub, row, col, delsub, first_row, False)
700:        Exit Function
710:    Else
720:        strt = 1

730:        form_str = Trim(Trim(MsfgSub.TextMatrix(first_row, 31)))
740:        lngth = Len(form_str)
750:        n = 1
760:        For pos = strt To lngth
770:            start_frm = InStr(pos, form_str, "\") + 1
780:            end_frm = InStr(start_frm, form_str, "\")
            ' Walks the spec one backslash-delimited part at a time; setting pos to end_frm - 1
            ' lets Next land on the closing backslash. For "\A^3\B", the first pass reads "A^3",
            ' which writes part A to column 3. The second pass starts at pos 5, finds no further
            ' backslash, takes "B" up to the end, and writes it to column col.
            exist = False
790:            If end_frm = 0 Then end_frm = lngth + 1
800:            form_part = Trim(Mid(form_str, start_frm, end_frm - start_frm))
810:            If InStr(1, form_part, "^") > 0 Then
820:                caption_str = Trim(Mid(form_part, InStr(1, form_part, "^") + 1))
830:                If InStr(1, caption_str, "[") > 0 Then
                    ' A "[" in the caption after "^" means the part is not written to a grid cell;
                    ' its result is passed to SubwindowValToMain under that caption. exist is
                    ' reset for each part, so this routing never carries over to the next part.
                    exist = True
840:                Else
850:                    maxcol = Val(Trim(Mid(form_part, InStr(1, form_part, "^") + 1)))
860:                End If
870:                If InStr(1, caption_str, "|") > 0 Then
880:                    caption_str = Trim(Mid(caption_str, 1, InStr(1, caption_str, "|") - 1))
890:                End If
900:            Else
910:                maxcol = col
920:            End If
930:            If form_part <> "" And form_part <> "-" Then
940:                frow = 0
950:                If InStr(1, form_part, "|") > 0 Then
960:                    form_part = Trim(Mid(form_part, 1, InStr(1, form_part, "|") - 1))
970:                End If
980:                If exist = False Then
990:                    If InStr(1, form_part, "^") > 0 Then
1000:                       subcol = Val(Trim(Mid(form_part, InStr(1, form_part, "^") + 1)))
1010:                       form_part = Trim(Mid(form_part, 1, InStr(1, form_part, "^") - 1))
1020:                   Else
1030:                       subcol = maxcol
1040:                   End If
1050:               Else
1060:                   form_part = Trim(Mid(form_part, 1, InStr(1, form_part, "^") - 1))
1070:               End If
1120:               If delsub = True And exist = False Then
1130:                   res_temp = ""
1140:               Else
1150:                   res_temp = get_result_from_formula(MsfgSub, form_part)
1160:               End If
1170:               If IsNumeric(res_temp) Then
1180:                   If exist = False Then
1190:                       msfgMain.TextMatrix(row, subcol) = currformat(res_temp, True, "", False, False)
1200:                       ChkIfCellFormulaPrsnt("", msfgMain, row, subcol, True)
1220:                   Else
1230:                       SubwindowValToMain(caption_str, currformat(res_temp, True, "", False, False))
1250:                   End If
1260:               Else
1270:                   If exist = False Then
1280:                       msfgMain.TextMatrix(row, subcol) = res_temp
1290:                       ChkIfCellFormulaPrsnt("", msfgMain, row, subcol, True)
1310:                   Else
1320:                       SubwindowValToMain(caption_str, res_temp)
1340:                   End If
1350:               End If
1360:           End If
1370:           If end_frm = 0 Then Exit For
1380:           strt = end_frm - 1
1390:           n = n + 1
1400:           pos = strt
1410:       Next pos

1420:       If InStr(1, MsfgSub.TextMatrix(first_row, 31), "|") > 0 Then
1430:           form_part = Trim(Mid(Trim(MsfgSub.TextMatrix(first_row, 31)), InStr(1, Trim(MsfgSub.TextMatrix(first_row, 31)), "|") + 1))
1480:           res_temp = get_result_from_formula(MsfgSub, form_part)
1500:           If Trim(res_temp) <> "" Then
1510:               subwindowtomain = res_temp
1520:           Else
1530:               subwindowtomain = ""
1540:           End If
1560:           Exit Function
1570:       Else
1590:           subwindowtomain = ""
1600:           Exit Function
1610:       End If
        End If
ex:
        Exit Function
' Logs the error message, the arguments and Erl (the numbered line that failed) through
' modTB.SpecialErrorMsgLog, then leaves through ex without assigning a return value.
es:
1620:   modTB.SpecialErrorMsgLog((Err.Description), "subwindowtomain", "col=" & col & " row=" & row & " delsub=" & delsub & " first_row=" & first_row & ",Erl=" & Erl(), MsfgSub, True, False, False, False, -1)
        GoTo ex
    End Function
    ''' <summary>
    ''' Returns "" both on success and when the input is not evaluated; any other return value is a
    ''' message for the user. On success the result replaces txtinput, which is passed ByRef.
    ''' </summary>
    Function EvalCellFormula(ByRef txtinput As String, ByVal dtype As String, ByRef msfgMain As AxwingridCAERPV1.Axwingrid) As String
        Dim ariinp() As String
        Dim str_temp As String
        Dim dResult As Double
        Dim j As Integer
        Dim oper As String
        Dim max_temp As Integer
        Dim ariinp_counter As Integer
        Dim x As String
        Dim s_temp As String

        On Error GoTo Err_Handler
        ariinp_counter = 0
        EvalCellFormula = ""
        ' Only the first character of dtype matters from here on.
        dtype = Mid(Trim(dtype), 1, 1)
        x = ""

        ' Only cell types M, N, J and B are evaluated; any other type returns at once and leaves
        ' txtinput unchanged.
        If Mid(Trim(dtype), 1, 1) = "M" Or Mid(Trim(dtype), 1, 1) = "N" Or Mid(Trim(dtype), 1, 1) = "J" Then
        ElseIf Mid(Trim(dtype), 1, 1) = "B" Then
        Else
            Exit Function
        End If

        ' Input not starting with "=" is plain data and is left as typed.
        If InStr(1, txtinput, "=") = 1 Then
            ' Uses the grid's current selection from filemodule, not the caller's cell. If
            ' IsIOCell returns True with x set to "O" or left empty, the formula is not evaluated.
            If IsIOCell(msfgMain, filemodule.rowsel, filemodule.colsel, x, "", "", "", "", "") = True Then
                If x = "O" Or x = "" Then
                    Exit Function
                End If
            End If
            s_temp = txtinput
            s_temp = Mid(s_temp, 2, Len(s_temp) - 1)
            ' A lone "=" clears the cell instead of producing a value.
            If s_temp = "" Then
                txtinput = ""
                Exit Function
            End If
            ' Each pass cuts off the text up to the first operator found, storing the operand and
            ' then the operator. A "-" right after an operator is the next operand's sign, so
            ' "=5*-3" is 5 times -3. A leading sign yields an empty first operand, which Val reads
            ' as 0, so "=-5" is evaluated as 0-5.
            While InStr(1, s_temp, "+") > 0 Or InStr(1, s_temp, "-") Or InStr(1, s_temp, "*") > 0 Or InStr(1, s_temp, "/") > 0
                For j = 1 To Len(s_temp)
                    str_temp = Mid(s_temp, j, 1)
                    If ((str_temp = "+") Or (str_temp = "-") Or (str_temp = "*") Or (str_temp = "/")) And Not (str_temp = "-" And j = 1 And ariinp_counter > 0) Then
                        ReDim Preserve ariinp(ariinp_counter)
                        ariinp(ariinp_counter) = Mid(s_temp, 1, j - 1)
                        ariinp_counter = ariinp_counter + 1
                        ReDim Preserve ariinp(ariinp_counter)
                        ariinp(ariinp_counter) = str_temp
                        ariinp_counter = ariinp_counter + 1
                        s_temp = Mid(s_temp, j + 1)
                        Exit For
                    End If
                    ' Reached only when no usable operator remains. For "=5*-3", after "5" and "*"
                    ' are split off, "-3" has only a leading sign, so the loop ends and "-3" is
                    ' added below as an operand.
                    If j = Len(s_temp) Then Exit While
                Next j
            End While
            ' Whatever is left after the last operator is the final operand; "=5+" leaves nothing
            ' here, which is why a trailing sign gets a "0" below.
            If s_temp <> "" Then
                ReDim Preserve ariinp(ariinp_counter)
                ariinp(ariinp_counter) = s_temp
            End If

            'allow user to enter firstvalue +/- that we consider as firstvalue +/- 0
            If ariinp(UBound(ariinp)) = "+" Or ariinp(UBound(ariinp)) = "-" Then
                ' ariinp_counter already points one past the trailing operator, so the "0" fills
                ' the missing right operand.
                ReDim Preserve ariinp(ariinp_counter)
                ariinp(ariinp_counter) = "0"
            End If
            'Percentage condition check
            For j = 0 To UBound(ariinp)
                ' A percent sign is accepted only as the last character of an operand with a
                ' number before it. "20%" becomes 0.2, so "=20%*150" gives 30.
                max_temp = InStr(1, ariinp(j), "%")
                If max_temp > 0 Then
                    If (max_temp = Len(ariinp(j))) And (max_temp <> 1) Then
                        str_temp = Mid(ariinp(j), 1, Len(ariinp(j)) - 1)
                        str_temp = Val(CStr(CDbl(str_temp) / 100))
                        ariinp(j) = str_temp
                    Else
                        ' Any other placement, such as "%20" or a bare "%", rejects the whole
                        ' entry.
                        Return "Please enter the correct data. Eg : For 20% of 150, Enter : '=20%*150' or '=150*20%'"
                    End If
                End If
            Next j
            ' Evaluates strictly left to right with no operator precedence. Each result overwrites
            ' the right operand and becomes the left operand of the next operator. "=2+3*4" stores
            ' 5 in place of 3 and then gives 5*4 = 20.
            For j = 0 To UBound(ariinp)
                If ariinp(j) = "+" Or ariinp(j) = "-" Or ariinp(j) = "*" Or ariinp(j) = "/" Then
                    oper = ariinp(j)
                    If oper = "+" Then
                        dResult = Val(ariinp(j - 1)) + Val(ariinp(j + 1))
                    ElseIf oper = "-" Then
                        dResult = Val(ariinp(j - 1)) - Val(ariinp(j + 1))
                    ElseIf oper = "*" Then
                        dResult = Val(ariinp(j - 1)) * Val(ariinp(j + 1))
                    ElseIf oper = "/" Then
                        ' The divisor is read with Val, so a non-numeric divisor also counts as
                        ' zero and is refused.
                        If Val(ariinp(j + 1)) = 0 Then
                            Return "Invalid formula! Value cannot be divided by zero."
                        End If
                        dResult = Val(ariinp(j - 1)) / Val(ariinp(j + 1))
                    End If
                    ariinp(j + 1) = dResult
                End If
            Next j

            ' With no operator split off, the entry is a single value such as "=7". CDbl raises an
            ' error on non-numeric text, which the handler reports as "Invalid formula!".
            If ariinp_counter = 0 Then
                dResult = CDbl(ariinp(0))
            End If
            ' A fractional result passes through twoDigit_decimalNumber and is then rounded to a
            ' whole number by Int(x + 0.5), so halves go up: 3.5 gives 4 and -3.5 gives -3.
            If InStr(1, CStr(dResult), ".") > 0 Then
                dResult = twoDigit_decimalNumber(dResult)
                dResult = Int(dResult + 0.5)
            End If

            ' Only type M may hold a negative result.
            If Mid(Trim(dtype), 1, 1) = "N" Or Mid(Trim(dtype), 1, 1) = "J" Or Mid(Trim(dtype), 1, 1) = "B" Then
                If dResult < 0 Then
                    Return "The data you have entered resulted in a negative value. Negative value is not allowed in this cell. Please check the data entered by you."
                End If
            End If
            ' A negative M result may be up to 14 characters long including its minus sign. Every
            ' non-negative result is limited to 13 characters. Scientific notation such as "1E+15"
            ' is always refused.
            If dResult < 0 And Mid(Trim(dtype), 1, 1) = "M" Then
                If Len(CStr(dResult)) > 14 Or InStr(1, CStr(dResult), "E") > 0 Then
                    Return "The result of the data exceeds the limit for the cell. Please check the data entered by you."
                End If
            Else
                If Len(CStr(dResult)) > 14 And Mid(Trim(dtype), 1, 1) = "B" Then
                    Return "The result of the data exceeds the limit for the cell. Please check the data entered by you."
                End If
                If Len(CStr(dResult)) > 13 Or InStr(1, CStr(dResult), "E") > 0 Then
                    Return "The result of the data exceeds the limit for the cell. Please check the data entered by you."
                End If
            End If
            ' The number is converted back to text in the caller's variable; the function itself
            ' keeps its initial "" to signal success.
            txtinput = dResult
            Erase ariinp
        End If
        Exit Function

Err_Handler:
        ' Error 11 is reported as a division by zero. Every other error is written to msglog with
        ' the function name and returned as a generic invalid-formula message.
        If Err.Number = 11 Then
            EvalCellFormula = "Invalid formula! Value cannot be divided by zero."
        Else
            msglog(Err.Description & Space(10) & "EvalCellFormula", False, True)
            EvalCellFormula = "Invalid formula!"
        End If
    End Function
End Module
