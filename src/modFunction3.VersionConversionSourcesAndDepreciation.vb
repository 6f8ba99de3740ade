' Applies version-conversion edits to the grids of a loaded file, rewriting cells in place and
' setting the ByRef VersionCon_FileSave flag to 1 whenever a routine changes something, so the
' caller knows to save. The first two routines act only when GST_Software is not 1, ay_First_part
' is 2018 and certain frmmain.ChkArray boxes are checked. Both scan the main grid from row 20 and
' stop once the first digit of the column 8 code exceeds 3. One renumbers the 3.02 source tokens
' and labels in sequence, and the other raises leading "n:" numbers by one in a linked sub-window
' grid. The third deletes the main-grid row named by a recordset, then queues or recalculates the
' row that moves into its place, retrying when errors occur.
Partial Module modFunction3
#Region "V3 Changes"
    ''' <summary>
    ''' Gives each change of source number in column 19 of the 3.02 rows the next number from 1, in
    ''' grid order. Rows in a run that share a source keep one number. Only the previous value is
    ''' compared, so a source that appears again after a different one still gets a new number.
    ''' </summary>
    Public Sub VC_renumberthesources_for_profession(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByRef VersionCon_FileSave As Byte)
        Dim Changed As Boolean
        Dim j As Integer
        On Error GoTo errHandler
        'PF_sources are renumbered after selecting exemption amount
        'Changed the token while saving
        Dim Pr As String
        Dim stext As String
        Dim Temp_txt As String
        ' An empty stext means no source has been seen yet, and the test before the first
        ' renumbering depends on that.
        stext = ""

        If GST_Software = 1 Then Exit Sub
        If ay_First_part <> 2018 Then Exit Sub

        If frmmain.ChkArray(5).CheckState = CheckState.Unchecked Then Exit Sub

        Dim ifind As Integer
        Dim StartPos As Integer, EndPos As Integer
        For ifind = 20 To msfg1.Rows - 1
            Pr = Trim(msfg1.get_TextMatrix(ifind, 8))
            '3.02.07.00.00.01
            If Val(Mid(Pr, 1, 1)) > 3 Then Exit For
            If Mid$(Pr, 1, 5) = "3.02." Then
                If InStr(1, UCase(msfg1.get_TextMatrix(ifind, 19)), "\") > 0 Then
                    '3.02.07.00.00.01 with token- \8\1$#252
                    StartPos = InStr(1, Trim(msfg1.get_TextMatrix(ifind, 19)), "\") + 1
                    EndPos = InStr(StartPos, Trim(msfg1.get_TextMatrix(ifind, 19)), "\")
                    Temp_txt = Trim(Mid(Trim(msfg1.get_TextMatrix(ifind, 19)), StartPos, EndPos - StartPos))
                    ' The comparison is on text, so "8" and "08" count as different sources.
                    If Temp_txt <> stext Then
                        ' If the first source found is already 1, the numbering is taken as done
                        ' and the routine returns without touching any row or adding the marker.
                        If stext = "" And (Val(Temp_txt) = 1) Then
                            Exit Sub
                        End If
                        stext = Temp_txt
                        j = j + 1
                    End If
                    ' j is 0 only before the first source is seen. After that, every 3.02 row with
                    ' a backslash is rewritten, even when its number already equals j.
                    If j > 0 Then
                        ' Only rows with E in column 10 get their column 1 label renumbered, while
                        ' column 19 is rewritten for every row counted.
                        If InStr(1, msfg1.get_TextMatrix(ifind, 10), "E") > 0 Then
                            If InStr(1, msfg1.get_TextMatrix(ifind, 1), ":") > 0 Then
                                ' The label keeps its text up to and including the first hyphen,
                                ' followed by j. For example, "X-8: Rent" with j = 2 becomes "X-2:
                                ' Rent". With no hyphen the prefix is empty, and only the number
                                ' and the text after the colon remain.
                                Pr = Trim(Mid(msfg1.get_TextMatrix(ifind, 1), 1, InStr(1, msfg1.get_TextMatrix(ifind, 1), ":") - 1))
                                Pr = Mid(Pr, 1, InStr(1, Pr, "-")) & j
                                msfg1.set_TextMatrix(ifind, 1, Pr & ":" & Mid(msfg1.get_TextMatrix(ifind, 1), InStr(1, msfg1.get_TextMatrix(ifind, 1), ":") + 1))
                            Else
                                ' With no colon, the whole trimmed label is cut after its first
                                ' hyphen and j is appended.
                                Pr = Trim(msfg1.get_TextMatrix(ifind, 1))
                                Pr = Mid(Pr, 1, InStr(1, Pr, "-")) & j
                                msfg1.set_TextMatrix(ifind, 1, Pr)
                            End If
                        End If
                        msfg1.set_TextMatrix(ifind, 19, Trim(Mid(Trim(msfg1.get_TextMatrix(ifind, 19)), 1, StartPos - 1)) & j & Trim(Mid(Trim(msfg1.get_TextMatrix(ifind, 19)), EndPos)))
                        VersionCon_FileSave = 1
                        Changed = True
                    End If
                End If
            End If
        Next ifind
        If Changed Then
            ' The marker is appended to row 7, column 25 of frmmain.msfg1, not of the grid passed
            ' in, and it is appended again on every run that changes rows.
            frmmain.msfg1.set_TextMatrix(7, 25, frmmain.msfg1.get_TextMatrix(7, 25) & "#PF_HEAD_VC$YES|")
        End If
        Exit Sub

errHandler:      ' Error-handling routine.
        ' Any runtime error ends the routine after logging. Cells already rewritten stay changed,
        ' and VersionCon_FileSave keeps the value set so far.
        msglog(Err.Description & Space(10) & "VC_renumberthesources_for_profession", False, True)
    End Sub
    ''' <summary>
    ''' Finds the first main-grid row whose column 17 token contains DepreciationNew and follows the
    ''' name after its "+" to a sub-window grid. It then raises the leading "n:" number in column 1
    ''' of chosen rows of that grid by one. It runs if any of ChkArray 3, 4 or 5 is checked.
    ''' </summary>
    Public Sub VC_Depreciation_BuildingsTemporary(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByRef VersionCon_FileSave As Byte)

        On Error GoTo errHandler
        If GST_Software = 1 Then Exit Sub
        If ay_First_part <> 2018 Then Exit Sub

        If frmmain.ChkArray(4).CheckState = CheckState.Unchecked And frmmain.ChkArray(5).CheckState = CheckState.Unchecked And frmmain.ChkArray(3).CheckState = CheckState.Unchecked Then Exit Sub

        Dim Ifind As Integer, Srow As Integer
        Dim Maxrow As String
        Dim Pr As String
        Dim Token As String
        Dim SWName As String, PrText As String
        For Srow = 20 To msfg1.Rows - 1
            Pr = Trim(msfg1.get_TextMatrix(Srow, 8))
            ' Unlike the first routine, this returns from the sub instead of leaving the loop,
            ' which has the same effect because nothing follows the loop.
            If Val(Mid(Pr, 1, 1)) > 3 Then Exit Sub
            Token = Trim(msfg1.get_TextMatrix(Srow, 17))
            If InStr(1, Token, "DepreciationNew", vbTextCompare) > 0 Then
                If InStr(1, Token, "+") > 0 Then
                    SWName = Trim(Mid(Token, InStr(1, Token, "+") + 1))
                    ' MSFGsw is indexed by the name taken from the token, and the whole sub-grid
                    ' is scanned from row 0.
                    For Ifind = 0 To frmmain.MSFGsw(SWName).Rows - 1
                        PrText = LTrim(frmmain.MSFGsw(SWName).get_TextMatrix(Ifind, 1))
                        Maxrow = Trim(frmmain.MSFGsw(SWName).get_TextMatrix(Ifind, 8))
                        ' Token is reused here for column 14 of the sub-grid row, so the main-grid
                        ' token is no longer available below.
                        Token = Trim(frmmain.MSFGsw(SWName).get_TextMatrix(Ifind, 14))
                        If Mid(Maxrow, 1, 4) = "1.01" Then

                            ' Each fixed code moves only its one expected old prefix. A converted
                            ' row, such as 1.01.04 now starting with 4:, no longer matches, so a
                            ' second run leaves it alone. Replace acts on every occurrence in the
                            ' text, not only on the leading one that InStr = 1 checks.
                            If Maxrow = "1.01.04.00.00.00" Then
                                If InStr(PrText, "3:") = 1 Then
                                    frmmain.MSFGsw(SWName).set_TextMatrix(Ifind, 1, Replace(PrText, "3:", "4:"))
                                    VersionCon_FileSave = 1
                                End If
                            ElseIf Maxrow = "1.01.05.00.00.00" Then
                                If InStr(PrText, "4:") = 1 Then
                                    frmmain.MSFGsw(SWName).set_TextMatrix(Ifind, 1, Replace(PrText, "4:", "5:"))
                                    VersionCon_FileSave = 1
                                End If
                            ElseIf Maxrow = "1.01.06.00.00.00" Then
                                If InStr(PrText, "5:") = 1 Then
                                    frmmain.MSFGsw(SWName).set_TextMatrix(Ifind, 1, Replace(PrText, "5:", "6:"))
                                    VersionCon_FileSave = 1
                                End If
                            ElseIf Maxrow = "1.01.07.00.00.00" Then
                                If InStr(PrText, "6:") = 1 Then
                                    frmmain.MSFGsw(SWName).set_TextMatrix(Ifind, 1, Replace(PrText, "6:", "7:"))
                                    VersionCon_FileSave = 1
                                End If
                            ElseIf Maxrow = "1.01.08.00.00.00" Then
                                If InStr(PrText, "7:") = 1 Then
                                    frmmain.MSFGsw(SWName).set_TextMatrix(Ifind, 1, Replace(PrText, "7:", "8:"))
                                    VersionCon_FileSave = 1
                                End If
                            ElseIf Maxrow = "1.01.13.00.00.00" Then
                                If InStr(PrText, "8:") = 1 Then
                                    frmmain.MSFGsw(SWName).set_TextMatrix(Ifind, 1, Replace(PrText, "8:", "9:"))
                                    VersionCon_FileSave = 1
                                End If
                            End If
                            '1.03.01.01.00.01^^^^
                            '1.05.01.01.00.01^^^^
                            '1.05.08.01.00.01^^^^
                            '1.06.01.01.00.01^^^^
                        ElseIf Token = "1.03.01.*.00.00" Or Token = "1.05.01.*.00.00" _
                            Or Token = "1.05.08.*.00.00" Or Token = "1.06.01.*.00.00" Then

                            ' Rows matched by their column 14 pattern move any leading prefix from
                            ' 3: to 8: up by one, with no check of the code, so each run moves
                            ' them again: 4: becomes 5:, and on a second run 5: becomes 6:. This
                            ' test comes before the 1.09 and 1.11 checks, so a matching pattern
                            ' takes precedence over them.
                            If InStr(PrText, "3:") = 1 Then
                                frmmain.MSFGsw(SWName).set_TextMatrix(Ifind, 1, Replace(PrText, "3:", "4:"))
                                VersionCon_FileSave = 1
                            ElseIf InStr(PrText, "4:") = 1 Then
                                frmmain.MSFGsw(SWName).set_TextMatrix(Ifind, 1, Replace(PrText, "4:", "5:"))
                                VersionCon_FileSave = 1
                            ElseIf InStr(PrText, "5:") = 1 Then
                                frmmain.MSFGsw(SWName).set_TextMatrix(Ifind, 1, Replace(PrText, "5:", "6:"))
                                VersionCon_FileSave = 1
                            ElseIf InStr(PrText, "6:") = 1 Then
                                frmmain.MSFGsw(SWName).set_TextMatrix(Ifind, 1, Replace(PrText, "6:", "7:"))
                                VersionCon_FileSave = 1
                            ElseIf InStr(PrText, "7:") = 1 Then
                                frmmain.MSFGsw(SWName).set_TextMatrix(Ifind, 1, Replace(PrText, "7:", "8:"))
                                VersionCon_FileSave = 1
                            ElseIf InStr(PrText, "8:") = 1 Then
                                frmmain.MSFGsw(SWName).set_TextMatrix(Ifind, 1, Replace(PrText, "8:", "9:"))
                                VersionCon_FileSave = 1
                            End If
                        ElseIf Mid(Maxrow, 1, 4) = "1.09" Then
                            '1.09.05.00.00.00^^^^1.09.05.00.00.00
                            '1.09.07.00.00.00^^^^1.09.07.00.00.00
                            '1.09.08.00.00.00^^^^1.09.08.00.00.00
                            If Maxrow = "1.09.05.00.00.00" Then
                                ' Only 1.09.05, 1.09.07 and 1.09.08 are converted, each from its
                                ' own expected old prefix, and other 1.09 codes are left as they
                                ' are.
                                If InStr(PrText, "4:") = 1 Then
                                    frmmain.MSFGsw(SWName).set_TextMatrix(Ifind, 1, Replace(PrText, "4:", "5:"))
                                    VersionCon_FileSave = 1
                                End If
                            ElseIf Maxrow = "1.09.07.00.00.00" Then
                                If InStr(PrText, "6:") = 1 Then
                                    frmmain.MSFGsw(SWName).set_TextMatrix(Ifind, 1, Replace(PrText, "6:", "7:"))
                                    VersionCon_FileSave = 1
                                End If
                            ElseIf Maxrow = "1.09.08.00.00.00" Then
                                If InStr(PrText, "7:") = 1 Then
                                    frmmain.MSFGsw(SWName).set_TextMatrix(Ifind, 1, Replace(PrText, "7:", "8:"))
                                    VersionCon_FileSave = 1
                                End If
                            End If
                        ElseIf Mid(Maxrow, 1, 4) = "1.11" Then

                            '1.11.11.04.00.00^^^^
                            '1.11.11.05.00.00^^^^
                            '1.11.11.06.00.00^^^^
                            '1.11.11.07.00.00^^^^
                            '1.11.11.08.00.00^^^^
                            '1.11.11.13.00.00^^^^

                            If Maxrow = "1.11.11.04.00.00" Then
                                ' The 1.11.11 subcodes use the same old-to-new mapping as the 1.01
                                ' codes, again moving only the expected prefix.
                                If InStr(PrText, "3:") = 1 Then
                                    frmmain.MSFGsw(SWName).set_TextMatrix(Ifind, 1, Replace(PrText, "3:", "4:"))
                                    VersionCon_FileSave = 1
                                End If
                            ElseIf Maxrow = "1.11.11.05.00.00" Then
                                If InStr(PrText, "4:") = 1 Then
                                    frmmain.MSFGsw(SWName).set_TextMatrix(Ifind, 1, Replace(PrText, "4:", "5:"))
                                    VersionCon_FileSave = 1
                                End If
                            ElseIf Maxrow = "1.11.11.06.00.00" Then
                                If InStr(PrText, "5:") = 1 Then
                                    frmmain.MSFGsw(SWName).set_TextMatrix(Ifind, 1, Replace(PrText, "5:", "6:"))
                                    VersionCon_FileSave = 1
                                End If
                            ElseIf Maxrow = "1.11.11.07.00.00" Then
                                If InStr(PrText, "6:") = 1 Then
                                    frmmain.MSFGsw(SWName).set_TextMatrix(Ifind, 1, Replace(PrText, "6:", "7:"))
                                    VersionCon_FileSave = 1
                                End If
                            ElseIf Maxrow = "1.11.11.08.00.00" Then
                                If InStr(PrText, "7:") = 1 Then
                                    frmmain.MSFGsw(SWName).set_TextMatrix(Ifind, 1, Replace(PrText, "7:", "8:"))
                                    VersionCon_FileSave = 1
                                End If
                            ElseIf Maxrow = "1.11.11.13.00.00" Then
                                If InStr(PrText, "8:") = 1 Then
                                    frmmain.MSFGsw(SWName).set_TextMatrix(Ifind, 1, Replace(PrText, "8:", "9:"))
                                    VersionCon_FileSave = 1
                                End If
                            End If
                        End If
                    Next Ifind
                End If
                ' Only the first DepreciationNew row is handled. The loop ends after it even when
                ' its token has no "+" and no sub-grid was touched.
                Exit For
            End If
        Next Srow
        Exit Sub

errHandler:      ' Error-handling routine.
        msglog(Err.Description & Space(10) & "VC_Depreciation_BuildingsTemporary", False, True)
    End Sub
    ''' <summary>
    ''' Deletes the main-grid row that matches the row field of rsvmc. It then has the row taking
    ''' its place recalculated, either at once or later through PF_Pending_MAIN.
    ''' </summary>
    Public Sub VC_DeleteFixedRow_Mainwind(ByRef rsvmc As ADODB.Recordset, ByRef VersionCon_FileSave As Byte, ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef PF_Pending_MAIN As String, Optional ByRef ErrWhileMinorVerConv As Byte = 0)
        On Error GoTo errHandler
        Dim srow As Integer, VCretryAttempt As Byte
        ' A result of zero is treated as no match, so nothing is deleted and VersionCon_FileSave
        ' keeps its value.
        srow = SearchForIndex(msfg1, rsvmc("row").Value, 0, 1, False, 0, "")
        If srow Then
            VersionCon_FileSave = 1
            ChkRemovalRow(msfg1, srow, "versionminorconversion1")
            msfg1.RemoveItem(srow)
            ' rowsel and colsel are shared values, set before getheadstartrows runs, and the error
            ' log also reports them.
            rowsel = srow
            colsel = 1
            getheadstartrows(frmmain.msfg1, False)
            'PF_Pending problem when updated in controlform since it is separate file
            If ay_First_part >= 2015 Then
                ' RemoveItem has shifted the rows up, so column 8 at srow now belongs to the row
                ' that followed the deleted one, and that row's code is what gets queued or
                ' recalculated. A row deleted at the grid's end has no next row, so nothing is queued.
                If srow <= msfg1.Rows - 1 AndAlso InStr(1, "|" & PF_Pending_MAIN & "|", "|" & msfg1.get_TextMatrix(srow, 8) & "|", CompareMethod.Text) = 0 Then
                    ' Codes are kept separated by pipes. Wrapping both the list and the code in
                    ' pipes makes the match whole-code and case-insensitive. With the list
                    ' |1.01.02, the code 1.01.02 is found in ||1.01.02| and is not added twice,
                    ' while 1.01.0 would not match.
                    PF_Pending_MAIN = PF_Pending_MAIN & "|" & msfg1.get_TextMatrix(srow, 8)
                End If
            Else
                ' Processformula_calledproc names this routine for the length of the
                ' processformula call and is cleared afterwards.
                Processformula_calledproc = "VC_DeleteFixedRow_Mainwind"
                processformula(msfg1, srow, False, False, False, False, False, False, "", 0)
                Processformula_calledproc = ""
            End If
        End If
        Exit Sub
errHandler:
        ' Resume re-runs only the statement that raised the error, after a one-second pause, up to
        ' three times, so earlier steps such as RemoveItem are not repeated. VCretryAttempt is
        ' local, so the count starts again on each call.
        If VCretryAttempt < 3 Then
            VCretryAttempt = VCretryAttempt + 1
            Sleep(1000)
            Resume
        End If
        ' After the third failure, the caller is flagged through ErrWhileMinorVerConv, and the row
        ' positions are logged with the error.
        ErrWhileMinorVerConv = 1
        SpecialErrorMsgLog(Err.Description, "VC_DeleteFixedRow_Mainwind", "Rowsel:" & rowsel & ",Colsel:" & colsel & "srow:" & srow, Nothing, True, True, False, False, -1)
    End Sub
#End Region
End Module
