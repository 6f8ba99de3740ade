' Validates and commits the value just edited in a grid cell before focus goes back to the grid,
' returning True only when every check passes. A rule code for the current cell, read from columns
' 11 and 15 of the row, selects the path. Codes starting M, N, J or B get validation and
' reformatting of the cell value. Codes starting D get a date-window check tied to a year parsed
' from the main form's header. Codes starting L go through locked-list handling. The shared rowsel
' and colsel must point at the edited cell before the call.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Module modFunction
    ''' <summary>
    ''' The return value defaults to False, so every early Exit Function, including the one reached
    ''' through the skiptonextcell label, reports failure. frm is late-bound and must expose
    ''' lstsalaryitems and lstsalaryitems_KeyPress; the form that owns msfg1 must expose txtdummy.
    ''' </summary>
    Public Function subtomainisok(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef txtinput As TextBox, ByRef frm As Object, Optional ByVal lstwasvisible As Boolean = True) As Boolean
        On Error GoTo subtomainiserr
        Dim checkresult As String
        checkresult = ""
        Dim txtdummy As TextBox
        Dim newstring As String
        Dim fmdiform As Object
        fmdiform = msfg1.FindForm
        ' When rowsel is past the last row, checkresult stays empty, so no rule branch runs and
        ' only the compulsory-cell check at the end applies.
        If rowsel <= msfg1.Rows - 1 Then checkresult = checkfordatavalidity(Trim(msfg1.TextMatrix(rowsel, 11)), Trim(msfg1.TextMatrix(rowsel, 15)), -1)
        Call modTB.CheckAndChangeLockedCellToEdit(msfg1, checkresult, rowsel, colsel) '_MOD_PG_06_
        ' Only the first character of the trimmed code is tested here; D and L codes skip straight
        ' to the date or list section.
        If Mid(Trim(checkresult), 1, 1) = "M" Or Mid(Trim(checkresult), 1, 1) = "N" Or Mid(Trim(checkresult), 1, 1) = "J" Or Mid(Trim(checkresult), 1, 1) = "B" Then GoTo performmandatorycheck
        GoTo skipmandatorycheck
performmandatorycheck:  'mandatory, numeric_blank_allowed, or numeric_blank_allowed_max
        ' A blank text box skips this validation but still lets the cell value below be evaluated
        ' and reformatted.
        If Not Trim(txtinput.Text) = "" Then
            ' A non-empty result is the message to show. The user is then sent back to the text
            ' box with its whole text selected, and the method returns False.
            newstring = common_MNJK_validation(msfg1, checkresult, txtinput.Text, txtinput) '_MOD_PG_06_
            If Not newstring = "" Then
                MsgBoxvb6(newstring, MsgBoxStyle.Information, "Welrezo")
                If txtinput.Visible = True Then
                    txtinput.Focus()
                    txtinput.SelectionStart = 0
                    txtinput.SelectionLength = Len(txtinput.Text)
                End If
                Exit Function
            End If
        End If
        ' The cell text, not the text box, is passed through the hidden txtdummy on the grid's own
        ' form. frmmain.evalrs works on it there, and the result is written back in the format
        ' chosen by checkresult.
        txtdummy = fmdiform.txtdummy
        txtdummy.Text = msfg1.TextMatrix(rowsel, colsel)
        Call frmmain.evalrs(txtdummy)
        msfg1.TextMatrix(rowsel, colsel) = ModFilter.currformat(txtdummy.Text, True, checkresult, False, False)
' M, N, J and B codes also end up here but match neither the D nor the L test, so they go on to
' the compulsory-cell check.
skipmandatorycheck:
        If Mid(Trim(checkresult), 1, 1) = "D" Then
            ' datevalidity runs before the blank test, but its result is used only when the text
            ' box is not blank.
            newstring = datevalidity(Trim(txtinput.Text))
            If Not Trim(txtinput.Text) = "" Then
                ' An unparseable date clears the text box without a message and does not fail the
                ' method by itself.
                If CommonObj.is_date_fromDLL(newstring) = False Then
                    txtinput.Text = ""
                Else
                    Dim optionyearofyear As String
                    ' The year is the text before the first dash in header cell (0,3); for
                    ' "2020-21", InStr gives 5, Mid takes 4 characters, and y is 2020. A header
                    ' without a dash makes the Mid length -1, which raises an error that the
                    ' handler turns into False.
                    optionyearofyear = Mid(frmmain.msfg1.TextMatrix(0, 3), 1, InStr(1, frmmain.msfg1.TextMatrix(0, 3), "-") - 1) 'year3
                    If Mid(Trim(checkresult), 1, 2) = "DS" Then
                        ' With Option Strict Off, the string newstring is converted and compared
                        ' as a date, and the string year is converted to a number for DateSerial.
                        ' DS accepts only dates on or after 1 April of y.
                        If newstring < DateSerial(optionyearofyear, 4, 1) Then
                            ' The message shows only when GetMsg_SpacesCol returns empty; the
                            ' refocus and the False result happen either way.
                            If GetMsg_SpacesCol(msfg1, True) = "" Then
                                Call MsgWelrezo("731", "year1", optionyearofyear, "")      'data should be on or after 1-apr-
                            End If
                            txtinput.Focus()
                            txtinput.SelectionStart = 0
                            txtinput.SelectionLength = Len(txtinput.Text)
' DU, DV, DX and DY jump here after refocusing, so they also return False.
skiptonextcell:
                            Exit Function
                        End If
                    ElseIf Mid(Trim(checkresult), 1, 2) = "DU" Then
                        ' The accepted window is 1 April of y-1 to 31 March of y; this outer test
                        ' only flags dates outside it.
                        If newstring < DateSerial(optionyearofyear - 1, 4, 1) Or newstring > DateSerial(optionyearofyear, 3, 31) Then
                            ' A date of 1 or 2 April of y falls outside the outer window but
                            ' inside this one. It passes with an informational message when
                            ' changeflag is set, and silently otherwise.
                            If newstring < DateSerial(optionyearofyear - 1, 4, 1) Or newstring > DateSerial(optionyearofyear, 4, 2) Then
                                If GetMsg_SpacesCol(msfg1, True) = "" Then
                                    Call MsgWelrezo("684", "y - 1 | y", optionyearofyear - 1 & "|" & optionyearofyear, "")    'date should be between 1-apr-y-1 and 31-mar-y
                                End If
                                txtinput.Focus()
                                txtinput.SelectionStart = 0
                                txtinput.SelectionLength = Len(txtinput.Text)
                                GoTo skiptonextcell                'return focus to text box after error msg
                            ElseIf changeflag = True Then
                                If GetMsg_SpacesCol(msfg1, True) = "" Then
                                    Call MsgWelrezo("507", "y-1 | y", optionyearofyear - 1 & "|" & optionyearofyear, "")             'date should be between 1-apr-y-1 and 31-mar-y
                                End If
                            End If

                        End If
                    ElseIf Mid(Trim(checkresult), 1, 2) = "DV" Then
                        ' DV allows a month longer than the usual year: 1 April of y-1 to 30 April
                        ' of y.
                        If newstring < DateSerial(optionyearofyear - 1, 4, 1) Or newstring > DateSerial(optionyearofyear, 4, 30) Then
                            If GetMsg_SpacesCol(msfg1, True) = "" Then
                                Call MsgWelrezo("686", "", "", "")        'date should be between 1-Apr-y-1 & 30-Apr-y
                            End If
                            txtinput.Focus()
                            txtinput.SelectionStart = 0
                            txtinput.SelectionLength = Len(txtinput.Text)
                            GoTo skiptonextcell                'return focus to text box after error msg
                        End If
                    ElseIf Mid(Trim(checkresult), 1, 2) = "DX" Then
                        ' DX allows only 1 April to 31 May of y.
                        If newstring < DateSerial(optionyearofyear, 4, 1) Or newstring > DateSerial(optionyearofyear, 5, 31) Then
                            If GetMsg_SpacesCol(msfg1, True) = "" Then
                                Call MsgWelrezo("145", "y", optionyearofyear, "")        'data should be between 1-apr-y and 31-may-y
                            End If
                            txtinput.Focus()
                            txtinput.SelectionStart = 0
                            txtinput.SelectionLength = Len(txtinput.Text)
                            GoTo skiptonextcell                'return focus to text box after error msg
                        End If
                    ElseIf Mid(Trim(checkresult), 1, 2) = "DY" Then
                        ' DY rejects dates before 1 June of y and accepts any later date.
                        If newstring < DateSerial(optionyearofyear, 6, 1) Then
                            If GetMsg_SpacesCol(msfg1, True) = "" Then
                                Call MsgWelrezo("146", "year1", optionyearofyear, "")    'date should be on or after 1-jun
                            End If
                            txtinput.Focus()
                            txtinput.SelectionStart = 0
                            txtinput.SelectionLength = Len(txtinput.Text)
                            GoTo skiptonextcell                'return focus to text box after error msg
                        Else
                            newstring = VB6.Format(newstring, "dd-mm-yy")
                        End If
                    ElseIf Mid(Trim(checkresult), 1, 2) = "DC" Then
                        ' DC uses the same window as DU but without the two-day grace, and it
                        ' returns directly instead of using the label.
                        If newstring < DateSerial(optionyearofyear - 1, 4, 1) Or newstring > DateSerial(optionyearofyear, 3, 31) Then
                            If GetMsg_SpacesCol(msfg1, True) = "" Then
                                Call MsgWelrezo("684", "y - 1 | y", optionyearofyear - 1 & "|" & optionyearofyear, "")    'date should be between 1-apr-y-1 and 31-mar-y
                            End If
                            txtinput.Focus()
                            txtinput.SelectionStart = 0
                            txtinput.SelectionLength = Len(txtinput.Text)
                            Exit Function                'return focus to text box after error msg
                        End If
                    ElseIf Mid(Trim(checkresult), 1, 2) = "DQ" Then
                        ' DQ and DB differ only in the lowest year allowed (above 1900 here, above
                        ' 1000 for DB). Both then defer to CheckDateWithinMaxlimit, and this
                        ' method shows no message of its own when that check fails.
                        If Year(newstring) <= 1900 Then
                            Call MsgWelrezo("148", "", "", "") 'A date after 1-jan-1901 is expected!
                            txtinput.Focus()
                            txtinput.SelectionStart = 0
                            txtinput.SelectionLength = Len(txtinput.Text)
                            Exit Function
                        End If
                        If CheckDateWithinMaxlimit(msfg1, checkresult, newstring) = False Then '16-Nov-2011
                            txtinput.Focus()
                            txtinput.SelectionStart = 0
                            txtinput.SelectionLength = Len(txtinput.Text)
                            Exit Function
                        End If
                    ElseIf Mid(Trim(checkresult), 1, 2) = "DB" Then '03-Sep-2011 changed 1900 to 1000 to accomodate challan submissions in ack pack welrezo
                        If Year(newstring) <= 1000 Then
                            Call MsgWelrezo("1088", "", "", "") 'A date after 1-jan-1001 is expected!
                            txtinput.Focus()
                            txtinput.SelectionStart = 0
                            txtinput.SelectionLength = Len(txtinput.Text)
                            Exit Function
                        End If
                        If CheckDateWithinMaxlimit(msfg1, checkresult, newstring) = False Then '16-Nov-2011
                            txtinput.Focus()
                            txtinput.SelectionStart = 0
                            txtinput.SelectionLength = Len(txtinput.Text)
                            Exit Function
                        End If
                    ElseIf Mid(Trim(checkresult), 1, 2) = "DZ" Then
                        ' DZ spans two years: 1 April of y-1 to 31 March of y+1.
                        If newstring < DateSerial(optionyearofyear - 1, 4, 1) Or newstring > DateSerial(optionyearofyear + 1, 3, 31) Then
                            If GetMsg_SpacesCol(msfg1, True) = "" Then
                                Call MsgWelrezo("691", "y - 1 | y + 1", optionyearofyear - 1 & "|" & optionyearofyear + 1, "")         'date should be between 1-apr-y-1 and 31-mar-y+1
                            End If
                            txtinput.Focus()
                            txtinput.SelectionStart = 0
                            txtinput.SelectionLength = Len(txtinput.Text)
                            Exit Function        'return focus to text box after error msg
                        End If
                    ElseIf Mid(Trim(checkresult), 1, 2) = "DA" Then
                        If Year(newstring) <= 1900 Then
                            Call MsgWelrezo("148", "", "", "") 'A date after 1-jan-1901 is expected!
                            txtinput.Focus()
                            txtinput.SelectionStart = 0
                            txtinput.SelectionLength = Len(txtinput.Text)
                            Exit Function
                        End If
                        ' A non-empty result from DA_validtaion fails the cell; no message is
                        ' raised from this method.
                        If Not DA_validtaion(msfg1, newstring) = "" Then
                            txtinput.Focus()
                            txtinput.SelectionStart = 0
                            txtinput.SelectionLength = Len(txtinput.Text)
                            Exit Function
                        End If
                    ElseIf Mid(Trim(checkresult), 1, 2) = "DW" Or Mid(Trim(checkresult), 1, 2) = "DE" Then
                        Dim yearofy1 As String
                        ' This base year comes from frmmain.txtname(2), not the grid header, and
                        ' is one less than its leading number; "2020-21" gives 2019, so the limit
                        ' is 1 April of 2019.
                        yearofy1 = Val(Mid(frmmain.txtname(2).Text, 1, InStr(1, frmmain.txtname(2).Text, "-") - 1)) - 1 'year3-1 to be used for error check
                        If newstring < CDate("1-Apr-" & yearofy1) Then
                            If GetMsg_SpacesCol(msfg1, True) = "" Then
                                Call MsgWelrezo("1509", "year1", optionyearofyear, "")
                            End If
                            txtinput.Focus()
                            txtinput.SelectionStart = 0
                            txtinput.SelectionLength = Len(txtinput.Text)
                            Exit Function                'return focus to text box after error msg
                        End If
                    ElseIf Mid(Trim(checkresult), 1, 2) = "DG" Or Mid(Trim(checkresult), 1, 2) = "DH" Then
                        Dim yearofyear As String
                        ' The helper returns an empty string when the date is acceptable;
                        ' otherwise its text is passed as the argument of message 1683.
                        yearofyear = GST_Date_DG_DH_Validation(msfg1, checkresult, newstring) 'error 1683 is possible here so need to call a f(n) to handle this
                        If Not Trim(yearofyear) = "" Then
                            Call MsgWelrezo("1683", "Msg", yearofyear, "")
                            txtinput.Focus()
                            txtinput.SelectionStart = 0
                            txtinput.SelectionLength = Len(txtinput.Text)
                            Exit Function
                        End If
                    ElseIf Mid(Trim(checkresult), 1, 2) = "DJ" Then
                        Dim yearofyear As String
                        yearofyear = GST_Date_DJ_Validation(msfg1, checkresult, newstring) 'error 1683 is possible here so need to call a f(n) to handle this
                        If Not Trim(yearofyear) = "" Then
                            Call MsgWelrezo("1683", "Msg", yearofyear, "")
                            txtinput.Focus()
                            txtinput.SelectionStart = 0
                            txtinput.SelectionLength = Len(txtinput.Text)
                            Exit Function
                        End If
                    End If
                End If
            End If
        ElseIf Mid(Trim(checkresult), 1, 1) = "L" And ThisColHasControl(msfg1.TextMatrix(rowsel, 10), "P", colsel) Then  '20-Sep-2011 filemodule.rowsel changed to rowsel
            If LockedListLostfocus(msfg1, rowsel, colsel, filemodule.rssublist, txtinput, frm.lstsalaryitems) Then
                If importall <> 11 And importall <> 12 Then
                    ' When the list was visible and the text differs from txtcontent, an Enter
                    ' keypress is simulated on the list so that its own handler commits the
                    ' choice. Import modes 11 and 12 skip this.
                    If lstwasvisible Then If Not txtinput.Text = txtcontent Then frm.lstsalaryitems_KeyPress(Nothing, New System.Windows.Forms.KeyPressEventArgs(Chr(Keys.Enter)))
                End If
            Else
                ' When the list loses focus without a value, LockedListFocusIfEmpty returning True
                ' keeps the user on the list and fails the method.
                If modFunction4.LockedListFocusIfEmpty(msfg1, txtinput, frm.lstsalaryitems, filemodule.rowsel, filemodule.colsel, rssublist) = True Then
                    subtomainisok = False
                    Exit Function  '20-Nov-2010
                End If
            End If
        End If
        ' Runs for every path that got this far, including an empty or unmatched code, so required
        ' cells left blank still block the move.
        If modFunction4.compulsory_NBL_cells_notfilled(msfg1, txtinput, frm.lstsalaryitems, rssublist) Then subtomainisok = False : Exit Function
        If msfg1.Visible = True Then msfg1.Focus()
        subtomainisok = True
        Exit Function
subtomainiserr:
        ' The error is only logged, and the method returns False because the True assignment is
        ' never reached.
        Call msglog(Err.Description & " subtomainisok ")
    End Function
End Module
