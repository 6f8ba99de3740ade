' Moves data between a main grid and a sub-window grid, and sizes the rows of an error/warning
' grid. subwindowtomain_common reads the backslash-separated formula in column 31 of a sub-grid
' row and evaluates each source part against the sub grid. It then writes each result into a
' main-grid cell or hands it to SubwindowValToMain, and returns the value of an optional trailing
' formula. AppendTextFromMainToSub copies the text after a separator in the main grid's selected
' row into the first sub-grid row flagged with S. SET_Error_WarningGridRowheight measures each
' visible row's text with a shared hidden label. Each routine traps its errors and logs them
' instead of raising them.
Imports Microsoft.VisualBasic.Compatibility.VB6

Partial Module modFunction4

    ''' <summary>
    ''' Each segment is a source part, starting with [ or with S#...E#[, optionally followed by a
    ''' target: ^digits or ^[PUT(...)]. For example, ^12rest gives column 12, and ^[PUT(X)]rest
    ''' gives [PUT(X)] with its brackets, which takes the SubwindowValToMain path. With no target,
    ''' col is used. When delsub is set, plain-column targets (and every target when forITR is set)
    ''' receive an empty string instead of the evaluated value.
    ''' </summary>
    Function subwindowtomain_common(ByVal msfgMain As AxWINGRIDCAERPV1.AxWingrid, ByVal MsfgSub As AxWINGRIDCAERPV1.AxWingrid, ByVal row As Integer, ByVal col As Integer, Optional ByRef delsub As Boolean = False, Optional ByRef first_row As Integer = 0, Optional ByRef forITR As Boolean = False) As String
10:     On Error GoTo L0
20:     Dim formul() As String 'take formula splitin array
30:     Dim i, fc As Integer
40:     Dim ColNumber As String
50:     Dim old_val, new_val As String
60:     Dim fld2 As String = ""
70:     Dim fsr2 As Integer
80:     Dim fcr As Integer
90:
100:    Dim s, fld, FullFormula As String
120:
121:    Dim Val2MainDet As String = ""
130:
140:    FullFormula = MsfgSub.TextMatrix(first_row, 31)

150:    formul = Split(Trim(FullFormula), "\")
160:    If Trim(FullFormula) = "" Then
            ' A blank formula gives -1, so the loop below makes no pass.
            fc = -1
        Else
            ' Element 0 is never processed, because the loop starts at LBound + 1.
            fc = UBound(formul)
        End If
170:    For i = LBound(formul) + 1 To fc
            'taking first formula
180:        fld = formul(i)
190:        If Not (fld = "") And Not (fld = "-") Then
200:            frow = 0
210:            s = ""
220:            ColNumber = ""
230:            fld2 = ""
240:            fsr2 = 0
250:            If Left(fld, 2) = "S#" Then
260:                fsr2 = InStr(1, fld, "E#") + Len("E#")
270:                fsr2 = InStr(fsr2, fld, "[")
280:            Else
290:                If Left(fld, 1) = "[" Then fsr2 = 1
300:            End If
310:            If fsr2 > 0 Then
320:                fcr = GetFirstSepPos("]", "[", "]", Mid(fld, (fsr2 + 1))) + fsr2
330:                s = Mid(fld, 1, fcr)
340:                fld = Mid(fld, (fcr + 1))
350:                If UCase(Left(fld, 6)) = "^[PUT(" Then
360:                    fcr = InStr(7, fld, "]")
370:                    ColNumber = Mid(fld, 2, (fcr - 1))
380:                    fld = Mid(fld, (fcr + 1))
390:                ElseIf Left(fld, 2) Like "[^][0-9]" Then
400:                    fcr = 2
410:                    Do While (Mid(fld, fcr, 1) Like "[0-9]")
420:                        fcr = fcr + 1
430:                    Loop
440:                    ColNumber = Mid(fld, 2, (fcr - 2))
450:                    fld = Mid(fld, fcr)
460:                End If

470:            End If
480:            If i = fc Then
                    ' Only the last segment keeps a trailing formula: whatever remains after its
                    ' source part and target, minus its first character, is evaluated after the
                    ' loop to give the return value.
                    fld2 = Mid(Trim(fld), 2)
                End If
490:            If Trim(ColNumber) = "" Then ColNumber = CStr(col)

540:            If delsub = True And (InStr(1, ColNumber, "[") = 0 Or forITR) Then
550:                old_val = ""
560:            Else
570:                old_val = get_result_from_formula(MsfgSub, s)
580:                If IsNumeric(old_val) Then old_val = CurrFormat(old_val, True, "", False, False)
590:            End If
600:            If InStr(1, ColNumber, "[") > 0 And Not forITR Then
610:                SubwindowValToMain(ColNumber, old_val)
620:            Else
                    ' Each write is recorded as row|column|previous text|new text, joined by
                    ' commas, so the error log shows which cells were already changed.
                    Val2MainDet = Val2MainDet & If(Val2MainDet <> "", ",", "") & row & "|" & ColNumber & "|" & msfgMain.TextMatrix(row, CInt(ColNumber)) & "|" & old_val
                    ' new_val holds the cell's text from before the overwrite, so the event entry
                    ' lists the written value first and the previous value second.
                    new_val = msfgMain.TextMatrix(row, CInt(ColNumber))
630:                msfgMain.TextMatrix(row, CInt(ColNumber)) = old_val

                    ' Logged after the write; ChkIfCellFormulaPrsnt then runs for the same cell.
                    AddToLast100EventsGrid("SWMC2~" & row & "~" & CInt(ColNumber) & "~" & old_val & "~" & new_val)

                    '''done on 12/12/2019 for TR changes on dated 09-12-2019 on stand alone system
640:                ChkIfCellFormulaPrsnt("", msfgMain, row, CInt(Val(ColNumber)), True)
650:            End If
670:        End If
680:    Next

690:    If fld2 <> "" Then
740:        old_val = get_result_from_formula(MsfgSub, fld2)
760:        If Trim(old_val) <> "" Then
770:            subwindowtomain_common = old_val
780:        Else
790:            subwindowtomain_common = ""
800:        End If
820:    Else
850:        subwindowtomain_common = ""
860:    End If

        Exit Function
' Erl reports the numbered line where the failure happened; the function returns without a value
' set by this code.
L0:
870:    SpecialErrorMsgLog(Err.Description, "subwindowtomain_common", "ColNumber=" & ColNumber & ",FullFormula=" & FullFormula & ",Erl=" & Erl() & ",Val2MainDet=" & Val2MainDet, msfgMain, True, False, False, False, -1)
    End Function

    Public Sub AppendTextFromMainToSub(msfgMain As AxWINGRIDCAERPV1.AxWingrid, MsfgSub As AxWINGRIDCAERPV1.AxWingrid)
        On Error GoTo L0

        Dim i As Integer, Newtxt As String = ""

        ' Returns without any change when ay_First_part is below 2015.
        If ay_First_part < 2015 Then Exit Sub


        For i = 0 To (MsfgSub.Rows - 1)

            ' Only the first sub-grid row whose column 10 contains S (in any case) is handled.
            If InStr(1, MsfgSub.TextMatrix(i, 10), "S", vbTextCompare) > 0 Then
                ' The new text is whatever follows the first colon in column 1 of the main grid's
                ' rowsel row, or else whatever follows the first double space. If neither is
                ' found, Newtxt stays empty and nothing is written.
                If InStr(1, Trim(msfgMain.TextMatrix(rowsel, 1)), ":") > 0 Then
                    Newtxt = Mid(Trim(msfgMain.TextMatrix(rowsel, 1)), InStr(1, Trim(msfgMain.TextMatrix(rowsel, 1)), ":") + 1)
                ElseIf InStr(1, Trim(msfgMain.TextMatrix(rowsel, 1)), "  ") > 0 Then
                    Newtxt = Mid(Trim(msfgMain.TextMatrix(rowsel, 1)), InStr(1, Trim(msfgMain.TextMatrix(rowsel, 1)), "  ") + 2)
                End If

                If Trim(Newtxt) <> "" Then
                    Newtxt = Trim(Newtxt)
                    ' If the sub cell contains a colon, its prefix up to and including the colon
                    ' is kept and only the rest is replaced. For example, main Tax: GST and sub
                    ' Note: old give Note: GST.
                    If InStr(1, Trim(MsfgSub.TextMatrix(i, 1)), ":") > 0 Then
                        If Trim(Newtxt) <> Trim(Mid(Trim(MsfgSub.TextMatrix(i, 1)), (InStr(1, Trim(MsfgSub.TextMatrix(i, 1)), ":") + 1))) Then
                            MsfgSub.TextMatrix(i, 1) = Mid(Trim(MsfgSub.TextMatrix(i, 1)), 1, InStr(1, Trim(MsfgSub.TextMatrix(i, 1)), ":")) & " " & Newtxt
                            ' makeinputfinal runs only when the cell text actually changed.
                            makeinputfinal(MsfgSub, i, 1, "AppendTextFromMainToSub1")
                        End If
                    Else
                        If Trim(Newtxt) <> Trim(MsfgSub.TextMatrix(i, 1)) Then
                            MsfgSub.TextMatrix(i, 1) = Newtxt
                            makeinputfinal(MsfgSub, i, 1, "AppendTextFromMainToSub2")
                        End If
                    End If
                End If

                ' The search stops here even when no new text was found.
                Exit For
            End If

        Next

        Exit Sub
' Any error ends the routine and is only logged.
L0:
        msglog(Err.Description & Space(10) & "AppendTextFromMainToSub", False, True)
    End Sub

    ''' <summary>
    ''' The grid is a late-bound Object, so its members are resolved at run time.
    ''' </summary>
    Public Sub SET_Error_WarningGridRowheight(ByRef msfgError_warning As Object, ByVal colnum As Integer)
        On Error GoTo L0
        Dim setheight2 As Long
        Dim i As Integer
        For i = 0 To (msfgError_warning.rows - 1)
            ' Hidden rows, whose height is 0, are skipped.
            If msfgError_warning.get_rowheight(i) > 0 Then
                ' The shared hidden label frmmain.lbldummy is restyled with the grid's font for
                ' every row, so the measured text matches the grid's rendering.
                frmmain.lbldummy.Font = FontChangeName(frmmain.lbldummy.Font, msfgError_warning.Font.Name)
                frmmain.lbldummy.Font = FontChangeName(frmmain.lbldummy.Font, msfgError_warning.Font.Name)
                frmmain.lbldummy.Font = FontChangeSize(frmmain.lbldummy.Font, msfgError_warning.Font.SizeInPoints)
                frmmain.lbldummy.Font = FontChangeBold(frmmain.lbldummy.Font, msfgError_warning.Font.Bold)
                frmmain.lbldummy.Font = FontChangeItalic(frmmain.lbldummy.Font, msfgError_warning.Font.Italic)
                frmmain.lbldummy.AutoSize = False

                'PE 908 // instead msfgError_warning.TextMatrix(i, 0) for colnum
                frmmain.lbldummy.Width = TwipsToPixelsX(msfgError_warning.get_ColWidth(colnum) - 300)

                frmmain.lbldummy.Text = msfgError_warning.get_TextMatrix(i, colnum)
                ' The height is computed for the cell text at the label width, which is 300 twips
                ' narrower than the column.
                setheight2 = CommonObj.setheight_fromDll(msfgError_warning, frmmain.lbldummy.Text, PixelsToTwipsX(frmmain.lbldummy.Width))
                frmmain.lbldummy.Height = TwipsToPixelsY(setheight2)
                msfgError_warning.WordWrap = True

                ' Rows only grow: a row is set to the measured height plus 300 twips only when the
                ' measurement exceeds rowheight, and shorter text keeps the existing height.
                If PixelsToTwipsY(frmmain.lbldummy.Height) > rowheight Then
                    msfgError_warning.set_rowheight(i, setheight2 + 300)
                End If
            End If
        Next
        Exit Sub
' An error ends the pass, leaving the remaining rows unsized.
L0:
        msglog(Err.Description + Space(10) + "SET_Error_WarningGridRowheight", False, True)
    End Sub

End Module
