' Works out a formula string held in brackets against a grid and returns its value as text.
' FormulaProcess removes the outer brackets and replaces each nested bracketed part with its own
' recursive result. It then passes the flat text to evaluate_functions. An IF(...)?a:b form is
' handled on its own path: the condition picks one branch, and a branch that starts with MSG may
' show a message through displaymessage while the grid is brought into view. The globals
' importall, ExportDataToTDS, swLoading and show_msg_sw_open decide whether a message appears.
Imports AxwingridCAERPV1.Axwingrid
Imports System.ServiceModel
Imports TelvaNix.SARAL
Imports TelvaNix.SARAL.modFunction3
Imports TelvaNix.ModFilter
Partial Module ModProcessFormula


    Private Function FormulaProcess(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal code As String) As String
        Dim value As String = ""

        On Error GoTo L0
        Dim gridname As String = ""
        Dim tst As String
        Dim formula As String
        Dim p1 As Integer
        Dim pos2 As Integer
        Dim function2 As String
        Dim tst2, WMValue As String
        Dim failcode As String = ""
        Dim FirstElementInFail As String = ""
        Dim MsgNo As String = ""
        Dim MsgTitle As String = ""
        WMValue = ""


        ' Text without "[" is not treated as a formula and comes back unchanged. Otherwise tst2
        ' keeps what lies between the first "[" and the last "]", so "[IF(a)?b:c]" gives
        ' "IF(a)?b:c".
        If InStr(1, code, "[") = 0 Then FormulaProcess = code : Exit Function
        tst2 = code
        pos2 = InStr(1, tst2, "[")
        tst2 = Mid(tst2, pos2 + 1)
        tst2 = Mid(tst2, 1, InStrRev(tst2, "]") - 1)

        If InStr(1, tst2, "(") > 0 Then
            ' The text before the first "(" names the leading function. Only "IF" gets its own
            ' path; anything else, including text with no "(", goes to the generic branch.
            gridname = UCase(Trim(Mid(tst2, 1, InStr(1, tst2, "(") - 1)))

        End If
        Dim formularest As String
        Dim formfail As String
        Dim fail As String
        If gridname = "IF" Then
            ' formula holds the position of "IF(", found without regard to case, so Mid(tst2,
            ' formula + 3) starts just after it.
            formula = InStr(1, tst2, "IF(", CompareMethod.Text)
            Dim stoppert1 As String
            Dim stoppert22 As String
            Dim stoppert3 As String
            stoppert3 = ")?"
            stoppert1 = "["
            stoppert22 = "]"

            ' p1 is the position of the ")?" that ends the condition, counted from just after
            ' "IF(". tst gets the text after the "?", which holds both branches.
            p1 = GetFirstSepPos(stoppert3, stoppert1, stoppert22, Mid(tst2, formula + 3))
            formularest = Mid(tst2, formula + 3, p1 - 1)
            tst = Mid(tst2, formula + 3 + p1 + 1)

            If InStr(1, formularest, "[") > 0 Then
                p1 = 1
                Do While InStr(p1, formularest, "[") > 0
                    p1 = InStr(p1, formularest, "[")
                    Dim stoppert11 As String
                    Dim stoppert2 As String
                    Dim stoppert33 As String
                    stoppert11 = "]"
                    stoppert2 = "["
                    stoppert33 = "]"
                    ' pos2 is the absolute position of the "]" that closes the bracket opening at
                    ' p1, so fail is that whole bracketed piece, brackets included.
                    pos2 = GetFirstSepPos(stoppert11, stoppert2, stoppert33, Mid(formularest, p1 + 1)) + p1
                    fail = Mid(formularest, p1, pos2 - p1 + 1)
                    value = FormulaProcess(msfg1, fail)
                    formularest = Mid(formularest, 1, p1 - 1) & value & Mid(formularest, pos2 + 1)
                    ' The scan resumes after the inserted value, less the characters of any "--"
                    ' about to be removed. For example, "A=[X]" with X giving "5" becomes "A=5",
                    ' and p1 moves from 3 to 4.
                    p1 = p1 + Len(value) - (Len(formularest) - Len(Replace(formularest, "--", "")))
                    formularest = Replace(formularest, "--", "")
                Loop
                formularest = Trim(formularest)
                value = ""
            End If

            ' The condition is wrapped as a full IF that returns the literal TRUE or FALSE. Only
            ' those two strings pick a branch; any other result leaves value empty.
            function2 = evaluate_functions(msfg1, "IF(" & formularest & ")?TRUE:FALSE")
            Dim stoppert111 As String
            Dim stoppert23 As String
            Dim stoppert31 As String
            stoppert111 = ":"
            stoppert23 = "["
            stoppert31 = "]"
            p1 = GetFirstSepPos(stoppert111, stoppert23, stoppert31, tst)
            ' The split happens at the ":" that GetFirstSepPos finds. failcode is the true branch
            ' and FirstElementInFail is the false branch.
            failcode = Mid(tst, 1, p1 - 1)
            FirstElementInFail = Mid(tst, p1 + 1)
            If function2 = "TRUE" Then
                value = Trim(failcode)
                If InStr(1, FirstElementInFail, "~") > 0 Then
                    formfail = FormulaProcess(msfg1, FirstElementInFail)
                End If

            ElseIf function2 = "FALSE" Then
                value = Trim(FirstElementInFail)
                If InStr(1, failcode, "~") > 0 Then
                    formfail = FormulaProcess(msfg1, failcode)
                End If
            End If

            If InStr(1, value, "MSG") = 1 Then
                ' When importall is 8, a message branch gives an empty result and nothing is
                ' shown.
                If importall = 8 Then FormulaProcess = "" : Exit Function
                If importall = 0 And ExportDataToTDS = 0 Then
                    Dim lookFail1, lookFail2, lookFail3, lookFail4 As Boolean
                    If InStr(1, value, "[") > 0 Then value = FormulaProcess(msfg1, "[" & value & "]")

                    value = ReplaceGlobVarInFormula(value)
                    If InStr(1, value, "MSG(WM", CompareMethod.Text) = 1 Then lookFail3 = True

                    ' A message is shown only when there is text between "MSG(" and the last ")",
                    ' or when it is a WM form. In addition, an ordinary message needs swLoading to
                    ' be 0, and one marked %%COMP_SHOW%% needs show_msg_sw_open to be 1.
                    If (Mid(value, 5, InStrRev(value, ")") - 5) <> "" Or lookFail3) And ((swLoading = 0 And InStr(1, value, "%%COMP_SHOW%%", CompareMethod.Text) = 0) Or (show_msg_sw_open = 1 And InStr(1, value, "%%COMP_SHOW%%", CompareMethod.Text) > 0)) Then

                        value = Replace(value, "%%COMP_SHOW%%", "", , , CompareMethod.Text)
                        If lookFail3 = False Then
                            ' For "MSG(12,YN)" the inner text is "12,YN", so MsgTitle becomes "YN"
                            ' and MsgNo becomes "12". Without a comma, the length passed to Mid is
                            ' negative, which raises an error that ends in the L0 handler.
                            MsgNo = Mid(value, 5, InStrRev(value, ")") - 5)
                            MsgTitle = Trim(Mid(MsgNo, InStrRev(MsgNo, ",") + 1))
                            MsgNo = Mid(MsgNo, 1, InStrRev(MsgNo, ",") - 1)
                        Else
                            ' For "MSG(WM42)" this takes 2 characters from position 7, giving
                            ' "42".
                            WMValue = Mid(value, 7, Len(value) - 7)

                        End If
                        ' gridname is reused here for the grid's own name. lookFail1 records
                        ' whether this grid on its current form should be brought into view.
                        gridname = UCase(Trim(getGridname(msfg1)))
                        If (gridname = "MSFG1") Then
                            If UCase(Trim(msfg1.FindForm.Name)) = "FRMMAIN" And fullmode = True Then
                                lookFail1 = True
                            ElseIf UCase(Trim(msfg1.FindForm.Name)) = "FRMSAL1" Then
                                lookFail1 = True
                            ElseIf UCase(Trim(msfg1.FindForm.Name)) = "FRMFBT" Then
                                lookFail1 = True
                            End If
                        ElseIf gridname = "MSFG_FBT" Then
                            If (Trim(UCase(msfg1.FindForm.Name)) = "FRMFBT" Or Trim(UCase(msfg1.FindForm.Name)) = "FRMFORMS") Then lookFail1 = True
                        ElseIf gridname = "MSFGFORM1" Then
                            If modFunction3.GetGridIndex(msfg1, "", "") = filemodule.gridid Then lookFail1 = True
                        End If
                        ' Redraw and Visible are saved and forced on so the grid shows while the
                        ' message is open. Both are restored as soon as displaymessage returns.
                        If lookFail1 Then
                            lookFail2 = msfg1.Redraw
                            lookFail4 = msfg1.Visible
                            msfg1.Redraw = True
                            msfg1.Visible = True
                        End If
                        If lookFail3 Then
                            value = displaymessage("", 0, Val(WMValue))
                        Else
                            ' A "YN" title passes 0 as the second argument, and any other title
                            ' passes 1. Whatever displaymessage returns becomes the formula
                            ' result.
                            If MsgTitle = "YN" Then
                                value = displaymessage(MsgNo, 0, "-1")
                            Else
                                value = displaymessage(MsgNo, 1, "-1")
                            End If
                        End If
                        If lookFail1 Then
                            msfg1.Redraw = lookFail2
                            msfg1.Visible = lookFail4
                        End If
                    Else
                        value = ""
                    End If
                Else
                    value = ""
                End If
            End If


            ' The chosen branch may contain brackets of its own, so it is resolved again before
            ' global variables are replaced and "--" markers are removed.
            If InStr(1, value, "[") > 0 Then value = FormulaProcess(msfg1, value)
            value = ReplaceGlobVarInFormula(value)
            value = Trim(value)
            value = Replace(value, "--", "")
        Else
            p1 = 1
            ' On the generic path, each nested bracket is replaced left to right by its recursive
            ' result, with the same position adjustment used for the IF condition. The flat text
            ' is then evaluated.
            Do While InStr(p1, tst2, "[") > 0
                p1 = InStr(p1, tst2, "[")
                Dim stoppert1 As String
                Dim stoppert22 As String
                Dim stoppert3 As String
                stoppert1 = "]"
                stoppert22 = "["
                stoppert3 = "]"

                pos2 = GetFirstSepPos(stoppert1, stoppert22, stoppert3, Mid(tst2, p1 + 1)) + p1
                fail = Mid(tst2, p1, pos2 - p1 + 1)
                value = FormulaProcess(msfg1, fail)
                tst2 = Mid(tst2, 1, p1 - 1) & value & Mid(tst2, pos2 + 1)
                p1 = p1 + Len(value) - (Len(tst2) - Len(Replace(tst2, "--", "")))
                tst2 = Replace(tst2, "--", "")
            Loop
            tst2 = Trim(tst2)

            value = evaluate_functions(msfg1, tst2)
        End If
        ' Returning here keeps the normal path from falling into the error handler below.
        Return (value)
L0:
        ' Any runtime error in this call is logged together with the original formula, and the
        ' call returns an empty string instead of raising the error.
        SpecialErrorMsgLog(Err.Description, "FormulaProcess", "Formula=" & code, msfg1, True, False, False, False, -1)
        FormulaProcess = ""

    End Function
End Module
