' Fills the sub-rows of a grid section with the values listed in a separate import grid. If the
' selected main-grid row has no "+" in column 17, it inserts one sub-row per listed value;
' otherwise it reconciles the existing sub-rows against the list. Sub-rows are identified by a
' code in column 14 that depends on IsTallyImport, and each value goes into the column that
' getcolnum reports for "Column in Tally excel". The MsfgInter element filled by getTallyCols is
' read and then unloaded. Each insert is recalculated with processformula, and there is a final
' pass at the end.
Option Strict Off
Option Explicit On

Partial Module modFunction3

    ''' <summary>
    ''' Does nothing unless GST_Software is 1 and sindex is the code paired with the current
    ''' IsTallyImport mode.
    ''' </summary>
    Public Sub insertintotallyformatsubtable(ByVal frm As Object, ByVal sindex As String)
        Dim j, m As Integer
        Dim swa As Boolean
        On Error GoTo Err_Handler

        Dim strvalue, lastvalue As String
        Dim breaknow As Boolean
        Dim f As Integer
        Dim rowtocheck As Integer
        Dim i As Integer
        ' Captured before any change so that the error handler can put redraw back.
        Dim oldredraw As Boolean = frm.msfg1.Redraw
        Dim repto As Integer

        strvalue = ""
        ' Any other IsTallyImport value leaves strvalue empty, and the guard below then cannot
        ' pass.
        If IsTallyImport = 1 Then
            strvalue = "5.80.05.*.00.00"
        ElseIf IsTallyImport = 2 Or IsTallyImport = 3 Then
            strvalue = "5.82.05.*.00.00"
        End If
        If GST_Software = 1 And ((sindex = "9.90.45.00.00.00" And IsTallyImport = 1) Or (sindex = "9.90.50.00.00.00" And IsTallyImport = 2) Or (sindex = "9.90.50.00.00.00" And IsTallyImport = 3)) Then 'Form TALLY FORM
            ' One above the row that searchforcategory returns, so f + 1 is that row.
            f = searchforcategory(frm.msfg1, strvalue, 0, 0, "") - 1
            ' Column index is read from row f; Val turns a non-numeric result into 0.
            lastvalue = Val(CStr(getcolnum("Column in Tally excel", frm.msfg1, f, "", False)))
            Call getTallyCols(frmblankforms.txtrw.Text, frmblankforms.txtxlpath.Text)
            ' UBound picks the highest-indexed MsfgInter element, which is unloaded at the end.
            rowtocheck = frmmain.MsfgInter.UBound
            If InStr(1, frmmain.msfg1.get_TextMatrix(rowselmain, 17), "+") = 0 Then
                repto = f + 1
                ' Redraw is suspended only when ay_First_part is 2022 or later, and it is restored
                ' under the same test.
                If ay_First_part >= 2022 Then
                    swa = frm.msfg1.Redraw
                    frm.msfg1.Redraw = False
                End If
                ' Each entry fills the row at repto while that row still carries the code. repto
                ' advances after every insert except the last, so entries go in below f in list
                ' order.
                For m = 0 To frmmain.MsfgInter(rowtocheck).Rows - 1
                    If strvalue = Trim(frm.msfg1.get_TextMatrix(repto, 14)) Then
                        rightclick_insert_row(frm.msfg1, "SUB", 0, repto, True, False)
                        frm.msfg1.set_TextMatrix(repto, CInt(lastvalue), frmmain.MsfgInter(rowtocheck).get_TextMatrix(m, 0))
                        Call processformula(frm.msfg1, repto, True, False, False, False, False, False, "", 0)
                        dataentered = True
                        If Not m = frmmain.MsfgInter(rowtocheck).Rows - 1 Then
                            frm.msfg1.row = frm.msfg1.row + 1
                            repto = repto + 1
                        End If
                    End If
                Next m
                'MAKE EFFECT
                Call processformula(frm.msfg1, repto, False, False, False, False, False, False, "", 0)
                If ay_First_part >= 2022 Then frm.msfg1.Redraw = swa
            Else
                ' Clears the column 35 marker on rows of either code, so "HIDE" left by an earlier
                ' run does not count as a match.
                For i = 0 To frm.msfg1.rows - 1
                    If "5.80.05.*.00.00" = Trim(frm.msfg1.get_TextMatrix(i, 14)) _
                        Or "5.82.05.*.00.00" = Trim(frm.msfg1.get_TextMatrix(i, 14)) Then
                        frm.msfg1.set_TextMatrix(i, 35, "")
                    End If
                Next i
                If ay_First_part >= 2022 Then
                    swa = frm.msfg1.Redraw
                    frm.msfg1.Redraw = False
                End If
                j = f + 1
                ' m is still 0 here. A While is used because m steps back after a removal: with a
                ' one-row list that matches, Rows becomes 0 and m goes to -1 and then 0, and 0 >
                ' -1 ends the loop.
                While Not m > frmmain.MsfgInter(rowtocheck).Rows - 1
                    breaknow = False
                    For i = 0 To frm.msfg1.rows - 1
                        If strvalue = Trim(frm.msfg1.get_TextMatrix(i, 14)) _
                            And frm.msfg1.get_TextMatrix(i, 35) <> "HIDE" Then
                            ' On a trimmed, case-insensitive match, the grid row is flagged "HIDE"
                            ' so that the later sweep keeps it, and the entry is dropped from the
                            ' list.
                            If UCase(Trim(frm.msfg1.get_TextMatrix(i, CInt(lastvalue)))) = UCase(Trim(frmmain.MsfgInter(rowtocheck).get_TextMatrix(m, 0))) Then
                                frm.msfg1.set_TextMatrix(i, 35, "HIDE")
                                breaknow = True
                                If Not frmmain.MsfgInter(rowtocheck).Rows = 1 Then
                                    frmmain.MsfgInter(rowtocheck).RemoveItem(m)
                                Else
                                    frmmain.MsfgInter(rowtocheck).Rows = 0
                                End If
                                m = m - 1
                                Exit For
                            End If
                        End If
                    Next i
                    If Not breaknow Then
                        'INSERT
                        For i = frm.msfg1.rows - 1 To f Step -1
                            If strvalue = Trim(frm.msfg1.get_TextMatrix(i, 14)) Then
                                j = i
                                Exit For
                            End If
                        Next i
                        rightclick_insert_row(frm.msfg1, "SUB", 0, j, True, False)
                        frm.msfg1.set_TextMatrix(j, CInt(lastvalue), frmmain.MsfgInter(rowtocheck).get_TextMatrix(m, 0))
                        Call processformula(frm.msfg1, j, True, False, False, False, False, False, "", 0)
                        dataentered = True
                        If m <> 0 Then
                            frm.msfg1.row = frm.msfg1.row + 1
                        End If
                    End If
                    m = m + 1
                End While
                ' Runs bottom-up so that RemoveItem does not shift rows still to be visited.
                ' Unflagged coded rows with a non-empty value that is absent from the remaining
                ' list are removed; newly inserted values are still in the list, so they survive.
                For i = frm.msfg1.rows - 1 To 0 Step -1
                    breaknow = False
                    If strvalue = Trim(frm.msfg1.get_TextMatrix(i, 14)) And frm.msfg1.get_TextMatrix(i, 35) <> "HIDE" Then
                        If Not Trim(frm.msfg1.get_TextMatrix(i, CInt(lastvalue))) = "" Then
                            For m = 0 To frmmain.MsfgInter(rowtocheck).Rows - 1
                                If UCase(Trim(frmmain.MsfgInter(rowtocheck).get_TextMatrix(m, 0))) = UCase(Trim(frm.msfg1.get_TextMatrix(i, CInt(lastvalue)))) Then
                                    breaknow = True
                                    Exit For
                                End If
                            Next m
                            If breaknow = False Then frm.msfg1.RemoveItem(i)
                        End If
                    End If
                Next i
                'MAKE EFFECT
                Call processformula(frm.msfg1, j, False, False, False, False, False, False, "", 0)
                If ay_First_part >= 2022 Then frm.msfg1.Redraw = swa
            End If
            frmmain.MsfgInter.Unload(rowtocheck)
        End If
        Exit Sub
Err_Handler:
        ' Restores redraw to its value on entry, then logs the error text with the routine name.
        If ay_First_part >= 2022 Then frm.msfg1.Redraw = oldredraw
        Call msglog(Err.Description & Space(10) & "insertintotallyformatsubtable", False, True)
    End Sub

End Module
