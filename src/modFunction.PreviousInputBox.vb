' Moves input focus backwards through a grid-based form, to the nearest earlier cell that can take
' input. previousinputbox first checks the pending edit and then scans the current row leftwards.
' It then looks up the earlier rows for one that can take input. On the main forms window, when
' nothing earlier qualifies, f1_previousibox moves on to the previous grid and calls
' previousinputbox again on that grid's last row. Both routines share module-level state:
' changeflag, rowsel, colsel, dontgolostfocus, traverseflag and gridid.
Option Strict Off
Option Explicit On

Imports ADODB
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Math
Imports System.Net.Mail


Partial Module modFunction

    ''' <summary>
    ''' Finds the previous focus target in this order: left in row rw from col-1, then the last
    ''' usable cell in an earlier row, then the current cell or the previous grid. Every path that
    ''' moves focus hides txtinput first. It fires the leave events only if the box was visible
    ''' before, and always ends in Exit Sub, so the error label is reached only on a runtime error.
    ''' </summary>
    Sub previousinputbox(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal txtinput As System.Windows.Forms.TextBox, ByVal rw As Integer, ByVal col As Integer)
        On Error GoTo ibox_next_err

        Dim cnt As Integer
        Dim formvalid As Boolean
        Dim returnstring1 As String
        Dim textarray() As String
        Dim tempcolsel As Integer
        Dim tempstr As String = ""
        Dim boolflag As Boolean

        Dim bFieldValidationErr As String, aFieldValidationErr As String
        Dim bProcessOK As Boolean
        Dim MsgStr As String
        Dim Sta_Cell As Boolean

        ' When the cell was edited, a failed validation puts the grid back on rowsel/colsel and
        ' reselects the whole text. The user stays in the cell until the message is dealt with.
        If changeflag = True Then

            'For checking validation for particular cell
            aFieldValidationErr = check_current_cell_validation(msfg1, txtinput)
            If aFieldValidationErr <> "" Then
                MsgBoxvb6(aFieldValidationErr, MsgBoxStyle.Information, "Welrezo")
                msfg1.Row = rowsel
                msfg1.Col = colsel
                txtinput.Focus()
                txtinput.SelectionStart = 0
                txtinput.SelectionLength = Len(txtinput.Text)
                Exit Sub
            End If
            ' A True result from the PAN lookup ends navigation here, so focus is not moved after
            ' that lookup has done its work.
            bProcessOK = GetDetailsFromFirmFileOnPANentry(msfg1)
            If bProcessOK = True Then Exit Sub
        Else

            ' Text beginning with "=" is still validated when nothing changed, but only when the
            ' row's columns 11 and 15 give a result starting with M, N, J or B. Any other result
            ' skips the check.
            If InStr(1, txtinput.Text, "=", CompareMethod.Binary) = 1 Then
                returnstring1 = checkfordatavalidity(Trim(msfg1.get_TextMatrix(rowsel, 11)), Trim(msfg1.get_TextMatrix(rowsel, 15)))
                If Mid(Trim(returnstring1), 1, 1) = "M" OrElse Mid(Trim(returnstring1), 1, 1) = "N" OrElse Mid(Trim(returnstring1), 1, 1) = "J" OrElse Mid(Trim(returnstring1), 1, 1) = "B" Then
                    'For checking validation for particular cell
                    aFieldValidationErr = check_current_cell_validation(msfg1, txtinput, returnstring1)
                    If aFieldValidationErr <> "" Then
                        MsgBoxvb6(aFieldValidationErr, MsgBoxStyle.Information, "Welrezo")
                        msfg1.Row = rowsel
                        msfg1.Col = colsel
                        txtinput.Focus()
                        txtinput.SelectionStart = 0
                        txtinput.SelectionLength = Len(txtinput.Text)
                        Exit Sub
                    End If
                End If
            End If

        End If


        ' A row whose column 8 starts with "0" gets no cell focus; the grid itself takes focus
        ' instead.
        If Left(Trim(msfg1.get_TextMatrix(rw, 8)), 1) = "0" Then
            msfg1.Focus()
            Exit Sub
        End If

        Dim formname As String
        formname = UCase(msfg1.FindForm.Name)

        txtinput.MaxLength = 2000

        ' Only visible columns (width > 0) count. For example, col = 5 tries 4, 3, 2, 1, 0 and
        ' stops at the first match. With col = 0 the loop runs from -1 to 0 with Step -1, so it
        ' does nothing and the row scan below runs at once.
        For cnt = col - 1 To 0 Step -1
            If msfg1.get_ColWidth(cnt) > 0 Then
                boolflag = False

                ' A cell counts as an input cell when checkwhetherinputexists hands back the same
                ' column index.
                If (cnt = checkwhetherinputexists(msfg1, rw, cnt)) Then

                    formvalid = True
                    ' Unless GST_Software is 1, an I/O cell typed "O" or blank is skipped, except
                    ' for cells isiocolornrcell accepts. A locked cell is skipped too.
                    If GST_Software <> 1 Then

                        If (isiocolornrcell(msfg1, rw, cnt, "", "") = False) Then
                            If (IsIOCell(msfg1, rw, cnt, tempstr, "", "", "", "", "") = True) Then
                                If (tempstr = "O" Or tempstr = "") Then
                                    formvalid = False
                                End If
                            End If
                        End If
                    End If
                    If formvalid = True Then
                        formvalid = Not IsCellLocked_ForSetFocus(msfg1, rw, cnt)
                    End If

                    If msfg1.get_RowHeight(rw) > 0 And formvalid = True Then
                        ' dontgolostfocus is raised only while the textbox is hidden and cleared
                        ' before the new cell is focused. Any handler that runs during the hide
                        ' sees it set.
                        dontgolostfocus = True

                        If txtinput.Visible = True Then
                            boolflag = True
                        End If
                        txtinput.Visible = False
                        dontgolostfocus = False
                        focusinputcell(msfg1, txtinput, rw, cnt)
                        ' Leave events fire only when the textbox was on screen before this move,
                        ' so a hidden box does not produce a second leave.
                        If boolflag = True Then
                            Call txtinput_leaveEvents(formname, txtinput, False)
                        End If
                        Exit Sub

                    End If
                Else
                    ' A non-input cell can still take focus when SetFocusToFieldNameCell accepts
                    ' it.
                    If (SetFocusToFieldNameCell(msfg1, rw, cnt)) Then
                        If msfg1.get_RowHeight(rw) > 0 Then
                            dontgolostfocus = True
                            If txtinput.Visible = True Then
                                boolflag = True
                            End If
                            txtinput.Visible = False
                            dontgolostfocus = False
                            focusinputcell(msfg1, txtinput, rw, cnt)
                            If boolflag = True Then
                                Call txtinput_leaveEvents(formname, txtinput, False)
                            End If
                            Exit Sub

                        End If
                    Else
                        ' A "C" control listed in column 10 takes focus only in column 1, or when
                        ' column 1 of the row is not blank.
                        If (ThisColHasControl(msfg1.get_TextMatrix(rw, 10), "C", cnt, "", False)) Then
                            If msfg1.get_RowHeight(rw) > 0 Then
                                If (cnt = 1 Or Trim(msfg1.get_TextMatrix(rw, 1)) <> "") Then
                                    focusinputcell(msfg1, txtinput, rw, cnt)
                                    Exit Sub
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next

        ' No usable cell was left of the current one. Each earlier visible row is now checked, and
        ' the loop stops at the first row that holds a focusable target; k keeps that row.
        formvalid = True
        Dim k, l As Integer
        For k = rw - 1 To 0 Step -1
            If msfg1.get_RowHeight(k) > 0 Then
                ' Column 11 holds a comma-separated list of column indexes. Blank entries are
                ' ignored, and each other entry is read with Val.
                If Trim(msfg1.get_TextMatrix(k, 11)) <> "" And Trim(msfg1.get_TextMatrix(k, 11)) <> "-" Then
                    textarray = Split(msfg1.get_TextMatrix(k, 11), ",")
                    If msfg1.get_TextMatrix(k, 11) = "" Then
                        tempcolsel = -1
                    Else
                        tempcolsel = UBound(textarray)
                    End If

                    boolflag = False
                    ' With GST_Software = 1, any entry makes the row a target. Otherwise an entry
                    ' counts if isiocolornrcell accepts it, if IsIOCell rejects it, or if IsIOCell
                    ' types it "I". So a row whose listed cells are all output cells is passed
                    ' over.
                    For cnt = 0 To tempcolsel
                        If Trim(textarray(cnt)) <> "" Then
                            If GST_Software <> 1 Then
                                If (isiocolornrcell(msfg1, k, CInt(Val(textarray(cnt))), "", "") = True) Then
                                    boolflag = True
                                    Exit For
                                End If
                                If (IsIOCell(msfg1, k, CInt(Val(textarray(cnt))), tempstr, "", "", "", "", "") = True) Then
                                    If tempstr = "I" Then
                                        boolflag = True
                                        Exit For
                                    End If
                                Else
                                    boolflag = True
                                    Exit For
                                End If
                            Else
                                boolflag = True
                                Exit For
                            End If
                        End If
                    Next
                    If boolflag = True Then
                        formvalid = False
                        Exit For
                    End If
                Else
                    ' Rows with no column list, or with "-", stop the scan when column 10 has a
                    ' "C" control or column 27 holds the "$%LW$%" marker.
                    If (ThisColHasControl(msfg1.get_TextMatrix(k, 10), "C", 0, "", True)) Then

                        formvalid = False
                        Exit For

                    End If
                    If InStr(1, Trim(msfg1.get_TextMatrix(k, 27)), "$%LW$%", vbTextCompare) > 0 Then
                        'cell is locked.
                        formvalid = False
                        Exit For
                    End If
                End If
            End If
        Next

        ' The scan ran past row 0 without stopping, so there is no earlier target in this grid.
        If formvalid = True Then
            dontgolostfocus = True
            boolflag = False
            If txtinput.Visible = True Then
                boolflag = True
            End If
            txtinput.Visible = False
            dontgolostfocus = False

            If msfg1.get_RowHeight(rw) > 0 Then
                ' Only on FRMFORMS outside a child window does focus move to the previous grid.
                ' Elsewhere the current row is refocused at colsel.
                If formname = "FRMFORMS" And inchildwindow = False Then
                    Call f1_previousibox(msfg1, txtinput)
                Else
                    focusinputcell(msfg1, txtinput, rw, colsel)
                End If
            End If

            If boolflag = True Then
                Call txtinput_leaveEvents(formname, txtinput, False)
            End If
            Exit Sub
        Else
            ' Starting at row k, columns are tried from the last down to 1, so the rightmost
            ' usable cell of the row wins. Column 0 is never tried here, and rows above k are
            ' tried only if row k yields nothing.
            For cnt = k To 0 Step -1
                For l = msfg1.Cols - 1 To 1 Step -1
                    If msfg1.get_ColWidth(l) > 0 Then
                        If (l = checkwhetherinputexists(msfg1, cnt, l)) Then

                            boolflag = True
                            If GST_Software <> 1 Then

                                If (isiocolornrcell(msfg1, cnt, l, "", "") = False) Then
                                    If (IsIOCell(msfg1, cnt, l, tempstr, "", "", "", "", "") = True) Then
                                        If (tempstr = "O" Or tempstr = "") Then
                                            boolflag = False
                                        End If
                                    End If
                                End If
                            End If
                            If boolflag = True Then
                                boolflag = Not IsCellLocked_ForSetFocus(msfg1, cnt, l)
                            End If

                            If msfg1.get_RowHeight(cnt) > 0 And boolflag = True Then
                                dontgolostfocus = True
                                boolflag = False
                                If txtinput.Visible = True Then
                                    boolflag = True
                                End If
                                txtinput.Visible = False
                                dontgolostfocus = False

                                focusinputcell(msfg1, txtinput, cnt, l)
                                If boolflag = True Then
                                    Call txtinput_leaveEvents(formname, txtinput, False)
                                End If
                                Exit Sub

                            End If
                        Else
                            ' This field-name branch focuses the cell straight away, without
                            ' hiding txtinput or firing leave events.
                            If SetFocusToFieldNameCell(msfg1, cnt, l) Then
                                boolflag = True
                                focusinputcell(msfg1, txtinput, cnt, l)
                                Exit Sub
                            End If

                            If (ThisColHasControl(msfg1.get_TextMatrix(cnt, 10), "C", l, "", False)) Then

                                If msfg1.get_RowHeight(cnt) > 0 Then
                                    If (l = 1 Or Trim(msfg1.get_TextMatrix(cnt, 1)) <> "") Then
                                        focusinputcell(msfg1, txtinput, cnt, l)
                                        Exit Sub
                                    End If
                                End If
                            End If

                        End If
                    End If
                Next
            Next
            ' Nothing from row k up could take focus, so the code falls back to the same move as
            ' the no-target case above.
            dontgolostfocus = True

            boolflag = False
            If txtinput.Visible = True Then
                boolflag = True
            End If
            txtinput.Visible = False
            dontgolostfocus = False
            If msfg1.get_RowHeight(rw) > 0 Then
                If formname = "FRMFORMS" And inchildwindow = False Then
                    Call f1_previousibox(msfg1, txtinput)
                Else
                    focusinputcell(msfg1, txtinput, rw, colsel)
                End If
            End If
            If boolflag = True Then
                Call txtinput_leaveEvents(formname, txtinput, False)
            End If
            Exit Sub
        End If

' Clearing dontgolostfocus here keeps a failure between raising and lowering it from leaving the
' flag set.
ibox_next_err:
        dontgolostfocus = False
        msglog(Err.Description & " previousinputbox ")
    End Sub

    ''' <summary>
    ''' Leaves the current grid of frmforms for the grid before it. It first reruns the row's
    ''' formulas when an edit is pending and navigation is not in traverse mode. It then reenters
    ''' previousinputbox on that grid, which can cascade back through several grids until one has a
    ''' target.
    ''' </summary>
    Private Sub f1_previousibox(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef txtinput As System.Windows.Forms.TextBox)
        On Error GoTo f1_pibox_err
        ' Processformula_calledproc names this caller only for the span of the processformula call
        ' and is reset to "" afterwards.
        If traverseflag = False Then
            Processformula_calledproc = "f1_previousibox"
            If changeflag = True Then
                Call processformula(msfg1, rowsel)
            End If
            Processformula_calledproc = ""
        End If
        ' When GetGridIndex returns 0 or less, nothing happens and focus stays where it is.
        ' Otherwise the current grid's Row is set to 0, and the previous grid is initialised if
        ' gridid does not already point at it.
        If GetGridIndex(msfg1) > 0 Then
            msfg1.Row = 0
            If gridid <> (GetGridIndex(msfg1) - 1) Then frmforms.set_initial_values_in_grid((GetGridIndex(msfg1) - 1))
            ' The call uses the previous grid's last row with col 0. For example, with 10 rows rw
            ' is 9, the column loop is empty and the row scan starts at row 8. If no row stops it,
            ' row 9 is refocused at colsel.
            previousinputbox(frmforms.MSFGform1(GetGridIndex(msfg1) - 1), txtinput, frmforms.MSFGform1(GetGridIndex(msfg1) - 1).Rows - 1, 0)
        End If

        Exit Sub
f1_pibox_err:
        msglog(Err.Description & Space(10) & "f1_previousibox")
    End Sub

End Module
