' Finishes an edit of a grid cell when its input text box loses focus. It reads the row's type
' code from grid columns 11 and 15, then validates or reformats the cell value according to the
' first letters of that code, with date ranges taken from the assessment-year text. When a value
' is rejected, it clears both the cell and the text box. If the module-level changeflag is set, it
' reruns the row's formula processing. Last, it records an undo entry, may add or remove blank
' rows, and calls the form's makeinvisible. The shared variables rowsel and colsel must point at
' the edited cell before this is called.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility

Imports System.Math
Imports VB = Microsoft.VisualBasic
Partial Module modFunction

    ''' <summary>
    ''' The grid, the editing text box and the owning form are passed in, and the form is used
    ''' late-bound through lstsalaryitems, txtdummy, makeinvisible and lstsalaryitems_KeyPress, so
    ''' that form must expose those members. Every rejection path clears the cell and the text box
    ''' rather than restoring the earlier value.
    ''' </summary>
    Public Sub textbox_LostFocus_event(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef txtinput As System.Windows.Forms.TextBox, ByRef frm As Object)

        ' An error anywhere outside the recalculation block jumps to Err1, which only logs it. In
        ' that case makeinvisible is never reached.
        On Error GoTo Err1
        ' When GetTabState is False, a focus loss that comes while the salary list is shown or
        ' while dontgolostfocus is set is ignored. The flag is cleared so that only that one event
        ' is skipped. When GetTabState is True, the flag is cleared and processing always
        ' continues.
        If Not GetTabState() Then
            If CBool(frm.lstsalaryitems.Visible = True Or dontgolostfocus) Then
                dontgolostfocus = False
                Exit Sub
            End If
        Else
            dontgolostfocus = False
        End If
        ' If rowsel is at or past the grid's row count, the handler returns, so the grid is never
        ' indexed outside its rows.
        If rowsel >= msfg1.Rows Then Exit Sub

        AddToLast100EventsGrid("TLF")

        Dim is_Formula As String
        ' is_Formula is the row's type code, built from columns 11 and 15. Only its first one or
        ' two characters are tested below.
        is_Formula = checkfordatavalidity((Trim(msfg1.get_TextMatrix(rowsel, 11))), (Trim(msfg1.get_TextMatrix(rowsel, 15))), -1)
        ' Codes starting with M, N, J, K or B get the shared validation and the numeric
        ' reformatting.
        If Mid(Trim(is_Formula), 1, 1) = "M" Or Mid(Trim(is_Formula), 1, 1) = "N" Or Mid(Trim(is_Formula), 1, 1) = "J" Or Mid(Trim(is_Formula), 1, 1) = "K" Or (Mid(Trim(is_Formula), 1, 1) = "B") Then

            ' An empty cell skips common_MNJK_validation. A non-empty message means the value was
            ' rejected: the user is told, the cell and the formula state are cleared, the row is
            ' recalculated when changeflag is set, and the handler returns before any later step.
            If Trim(msfg1.get_TextMatrix(rowsel, colsel)) <> "" Then
                Dim m_ValidateMsg As String
                m_ValidateMsg = common_MNJK_validation(msfg1, is_Formula, msfg1.get_TextMatrix(rowsel, colsel), txtinput)
                If m_ValidateMsg <> "" Then
                    MsgBoxvb6(m_ValidateMsg, MsgBoxStyle.Information, ProductTitle)
                    txtinput.Text = ""
                    msfg1.set_TextMatrix(rowsel, colsel, "")
                    ChkIfCellFormulaPrsnt("", msfg1, rowsel, colsel, True)
                    If changeflag = True Then
                        Inpvaldn_basedonFormula(msfg1, rowsel, True, False, False, -1, "")
                        processformula(msfg1, rowsel, False, False, False, False, False, False, "", 0)
                        GST_AllSameGranularityRows_ProcessFormula(msfg1, rowsel, True, 0, "")
                    End If
                    Exit Sub
                End If
            End If

            ' The value is reformatted for M, N, J and B codes, and for K codes starting KS, KC or
            ' KA. Any other K code keeps its text as typed and leaves the editor visible. For
            ' example, "KS…" is reformatted, but "KU…" is not.
            If Not ((Mid(Trim(is_Formula), 1, 1) = "K") And (Mid(Trim(is_Formula), 1, 2) <> "KS") And (Mid(Trim(is_Formula), 1, 2) <> "KC") And (Mid(Trim(is_Formula), 1, 2) <> "KA")) Then
                ' The value goes through frm.txtdummy so that evalrs and currformat work on a text
                ' box and not on the real editor. The formatted result is then written back to the
                ' cell.
                frm.txtdummy.Text = msfg1.get_TextMatrix(rowsel, colsel)
                frmmain.evalrs(frm.txtdummy)
                frm.txtdummy.Text = currformat(frm.txtdummy.Text, True, is_Formula, False, False)
                msfg1.set_TextMatrix(rowsel, colsel, frm.txtdummy.Text)
                txtinput.Visible = False
            End If

        End If

        'formatting of the field..



        CheckValidation_Subwindow(msfg1)

        ' This runs for every code, after the M/N/J/K/B handling and before the date checks.
        CheckAndChangeLockedCellToEdit(msfg1, is_Formula, rowsel, colsel)
        Dim iocellvalue As String = ""
        ' Codes starting with D are dates. datevalidity converts the typed text, is_date_fromDLL
        ' checks the result, and an invalid date blanks the cell. Processing then continues to the
        ' later steps.
        If Mid(Trim(is_Formula), 1, 1) = "D" Then
            'Date validity

            Dim dd_date As String

            dd_date = Trim(msfg1.get_TextMatrix(rowsel, colsel))

            Dim i_Year_nonDLL As Byte = 0, i_Month_nonDLL As Byte = 0

            Dim d_ddate_converttoDate As String

            d_ddate_converttoDate = datevalidity(dd_date, i_Year_nonDLL, i_Month_nonDLL)

            'After adding a row if same row is edited the popup message continues to appear.
            If Trim(msfg1.get_TextMatrix(rowsel, colsel)) <> "" Then
                If CommonObj.is_date_fromDLL(d_ddate_converttoDate) = False Then
                    txtinput.Text = ""
                    msfg1.set_TextMatrix(rowsel, colsel, "")
                Else
                    'the by-default A.Y. for the firm may be changed by user, so this search for A.Y. is must
                    Dim AY As String
                    ' AY is the text before the first "-" in header cell (0,3) of the main grid.
                    ' For a header "N-…", AY is N.
                    AY = Mid(frmmain.msfg1.get_TextMatrix(0, 3), _
                    1, InStr(1, frmmain.msfg1.get_TextMatrix(0, 3), "-") - 1)

                    ' The second code letter picks the allowed range. With AY = N: DS needs a date
                    ' on or after 1 Apr N. DU needs 1 Apr N-1 to 2 Apr N. DV needs 1 Apr N-1 to 30
                    ' Apr N. DX needs 1 Apr N to 31 May N. DY needs a date on or after 1 Jun N. DC
                    ' needs 1 Apr N-1 to 31 Mar N. DZ needs 1 Apr N-1 to 31 Mar N+1.
                    If Mid(Trim(is_Formula), 1, 2) = "DS" Then
                        If d_ddate_converttoDate < DateSerial(AY, 4, 1) Then
                            msfg1.set_TextMatrix(rowsel, colsel, "")
                            txtinput.Text = ""
                            Inpvaldn_basedonFormula(msfg1, rowsel, False, False, False, -1, "")
                            Exit Sub
                        End If
                    ElseIf Mid(Trim(is_Formula), 1, 2) = "DU" Then
                        If d_ddate_converttoDate < DateSerial(AY - 1, 4, 1) _
                        Or d_ddate_converttoDate > DateSerial(AY, 4, 2) Then
                            msfg1.set_TextMatrix(rowsel, colsel, "")
                            txtinput.Text = ""
                            Inpvaldn_basedonFormula(msfg1, rowsel, False, False, False, -1, "")
                            Exit Sub
                        End If
                    ElseIf Mid(Trim(is_Formula), 1, 2) = "DV" Then
                        If d_ddate_converttoDate < DateSerial(AY - 1, 4, 1) _
                          Or d_ddate_converttoDate > DateSerial(AY, 4, 30) Then
                            msfg1.set_TextMatrix(rowsel, colsel, "")
                            txtinput.Text = ""
                            Inpvaldn_basedonFormula(msfg1, rowsel, False, False, False, -1, "")
                            Exit Sub
                        End If
                    ElseIf Mid(Trim(is_Formula), 1, 2) = "DX" Then
                        If d_ddate_converttoDate < DateSerial(AY, 4, 1) _
                          Or d_ddate_converttoDate > DateSerial(AY, 5, 31) Then
                            msfg1.set_TextMatrix(rowsel, colsel, "")
                            txtinput.Text = ""
                            Inpvaldn_basedonFormula(msfg1, rowsel, False, False, False, -1, "")
                            Exit Sub
                        End If
                    ElseIf Mid(Trim(is_Formula), 1, 2) = "DY" Then
                        If d_ddate_converttoDate < DateSerial(AY, 6, 1) Then
                            msfg1.set_TextMatrix(rowsel, colsel, "")
                            txtinput.Text = ""
                            Inpvaldn_basedonFormula(msfg1, rowsel, False, False, False, -1, "")
                            Exit Sub
                        Else
                            ' A DY date that is accepted is rewritten as dd-mm-yy. That text is
                            ' what reaches the text box on the later step.
                            d_ddate_converttoDate = VB6.Format(d_ddate_converttoDate, "dd-mm-yy")
                        End If
                    ElseIf Mid(Trim(is_Formula), 1, 2) = "DC" Then
                        If d_ddate_converttoDate < DateSerial(AY - 1, 4, 1) _
                          Or d_ddate_converttoDate > DateSerial(AY, 3, 31) Then
                            msfg1.set_TextMatrix(rowsel, colsel, "")
                            txtinput.Text = ""
                            Inpvaldn_basedonFormula(msfg1, rowsel, False, False, False, -1, "")
                            Exit Sub
                        End If
                    ElseIf Mid(Trim(is_Formula), 1, 2) = "DQ" Then

                        ' DQ needs a year after 1900, and DB needs a year after 1000. Each must
                        ' also pass CheckDateWithinMaxlimit.
                        If Not (Year(CDate(d_ddate_converttoDate)) > 1900) Then
                            msfg1.set_TextMatrix(rowsel, colsel, "")
                            txtinput.Text = ""
                            Inpvaldn_basedonFormula(msfg1, rowsel, False, False, False, -1, "")
                            Exit Sub
                        ElseIf CheckDateWithinMaxlimit(msfg1, is_Formula, d_ddate_converttoDate, "", True) = False Then
                            msfg1.set_TextMatrix(rowsel, colsel, "")
                            txtinput.Text = ""
                            Inpvaldn_basedonFormula(msfg1, rowsel, False, False, False, -1, "")
                            Exit Sub
                        End If

                    ElseIf Mid(Trim(is_Formula), 1, 2) = "DB" Then

                        If Not (Year(CDate(d_ddate_converttoDate)) > 1000) Then
                            msfg1.set_TextMatrix(rowsel, colsel, "")
                            txtinput.Text = ""
                            Inpvaldn_basedonFormula(msfg1, rowsel, False, False, False, -1, "")
                            Exit Sub
                        ElseIf CheckDateWithinMaxlimit(msfg1, is_Formula, d_ddate_converttoDate, "", True) = False Then
                            msfg1.set_TextMatrix(rowsel, colsel, "")
                            txtinput.Text = ""
                            Inpvaldn_basedonFormula(msfg1, rowsel, False, False, False, -1, "")
                            Exit Sub
                        End If

                    ElseIf Mid(Trim(is_Formula), 1, 2) = "DZ" Then
                        'only applicable to KU
                        If d_ddate_converttoDate < DateSerial(AY - 1, 4, 1) Or d_ddate_converttoDate > DateSerial(AY + 1, 3, 31) Then
                            ' A DZ or DA rejection clears only the text box. The grid cell keeps
                            ' its text, and no recalculation is run.
                            txtinput.Text = ""
                            Exit Sub
                        End If
                    ElseIf Mid(Trim(is_Formula), 1, 2) = "DA" Then

                        If Not (Year(CDate(d_ddate_converttoDate)) > 1900) Then
                            txtinput.Text = ""
                            Exit Sub
                        End If
                        'apply DA formula on the given date, in the given file(company)
                        If DA_validtaion(msfg1, d_ddate_converttoDate) <> "" Then
                            txtinput.Text = ""
                            Exit Sub
                        End If

                    ElseIf (Mid(Trim(is_Formula), 1, 2) = "DW") Or (Mid(Trim(is_Formula), 1, 2) = "DE") Then
                        Dim iocellvalue_as_dateyrint As String
                        ' For DW and DE, the cutoff year is the number before "-" in
                        ' frmmain.txtname(2), minus one. The date is then compared with 1-Apr of
                        ' that year. For example, text "N-…" gives a cutoff of 1-Apr of N-1.
                        iocellvalue_as_dateyrint = Val(Mid(frmmain.txtname(2).Text, _
                        1, InStr(1, frmmain.txtname(2).Text, "-") - 1)) - 1
                        If d_ddate_converttoDate < CDate("1-Apr-" & iocellvalue_as_dateyrint) Then
                            msfg1.set_TextMatrix(rowsel, colsel, "")
                            txtinput.Text = ""
                            Inpvaldn_basedonFormula(msfg1, rowsel, False, False, False, -1, "")
                            Exit Sub
                        End If
                    End If

                    'only applicable to O & ""(locked) cell of I/O group
                    'not for those cells where u r taking date as from OMS and input is not needed
                    'so, for this type of cells AY validation is not possible, so allowed with a msg.
                    'But only for D field
                    Dim is_IOcell As Boolean

                    ' The converted date is written to the text box unless the cell is an I/O cell
                    ' marked "O" or blank, or the column is listed in the row's column 12.
                    is_IOcell = True

                    'if the cell is IO cell
                    If IsIOCell(msfg1, rowsel, colsel, iocellvalue, "", "", "", "", "") = True Then
                        If (iocellvalue = "O" Or iocellvalue = "") Then is_IOcell = False
                    Else
                        ' Commas are added around both the list and colsel so that only whole
                        ' entries match. For example, a list "2,11" becomes ",2,11,", which does
                        ' not contain ",1,".
                        If InStr(1, "," & Trim(msfg1.get_TextMatrix(rowsel, 12)) & ",", "," & colsel & ",", CompareMethod.Binary) > 0 Then
                            is_IOcell = False
                        End If
                    End If

                    'For locked cell, TextChange event will be fired while TextLockedCellEdit
                    'So to avoid popup twice, we used this Var
                    If (is_IOcell = True) Then
                        txtinput.Text = d_ddate_converttoDate
                    End If
                    'I/O Field (as Assessees) ,"O" - input from OMS - not permitted to write anything, so, for this cell can't pass any date, so not allowed.
                    '--------------------------------------------------------
                End If
            End If
        Else

            ' Codes starting with L use the salary list only when column 10 gives this column
            ' control "P" and the list is currently shown.
            If Mid(Trim(is_Formula), 1, 1) = "L" And _
            ThisColHasControl(msfg1.get_TextMatrix(rowsel, 10), "P", colsel, "", False) = True Then


                If frm.lstsalaryitems.Visible = True Then

                    'sum could be given blank also
                    If Trim(msfg1.get_TextMatrix(rowsel, colsel)) <> "" Then
                        ' If LockedListLostfocus returns True, an Enter key press is simulated on
                        ' the list. If it returns False, or the cell is blank,
                        ' LockedListFocusIfEmpty may return True, and then the handler stops.
                        If LockedListLostfocus(msfg1, rowsel, colsel, rssublist, txtinput, frm.lstsalaryitems) = True Then
                            frm.lstsalaryitems_KeyPress(Nothing, New System.Windows.Forms.KeyPressEventArgs(Chr(13)), True)
                        Else
                            If LockedListFocusIfEmpty(msfg1, txtinput, frm.lstsalaryitems, rowsel, colsel, rssublist, False, "", False) = True Then
                                Exit Sub
                            End If
                        End If
                    Else
                        If LockedListFocusIfEmpty(msfg1, txtinput, frm.lstsalaryitems, rowsel, colsel, rssublist, False, "", False) = True Then
                            Exit Sub
                        End If

                    End If

                End If

            End If

        End If
        'the following function is common--- only one "D" variable is used in Different forms...
        Dim Error_message As String
        ' This final check runs for every code. A non-empty message clears the cell and the text
        ' box, but processing still continues to undo and recalculation.
        Error_message = special_lostfocus_validations(msfg1, msfg1.get_TextMatrix(rowsel, colsel), is_Formula, False, True, "", 0, False)
        If Error_message <> "" Then
            MsgBoxvb6(Error_message, MsgBoxStyle.Information, "Welrezo")
            msfg1.set_TextMatrix(rowsel, colsel, "")
            txtinput.Text = ""
        End If
        ' The undo entry is added only when no undo is being replayed and the editor has been
        ' hidden. That keeps a replayed undo from adding itself again.
        If UndoEventInProgress = 0 And txtinput.Visible = False Then
            AddToUndoGrid(frm, msfg1, UndoEvent_RowSel, UndoEvent_ColSel, OldValue_forUndoSave, NewValue_forUndoSave, "TEXTCHANGE", True)
        End If

        If changeflag = True Then 'if some change is not done.. then do not do calculations..
            ' Recalculation errors are ignored so that Redraw is always turned back on. Err1 is
            ' reinstated afterward.
            On Error Resume Next
            Inpvaldn_basedonFormula(msfg1, rowsel, True, False, False, -1, "")
            msfg1.Redraw = False
            processformula(msfg1, rowsel, False, False, False, False, False, False, "", 0)

            GST_AllSameGranularityRows_ProcessFormula(msfg1, rowsel, True, 0, "")
            msfg1.Redraw = True
            If txtinput.Visible = False And IsFormLoaded("frmmsg", "") = False Then
                SetBackFocus(msfg1)
            End If
            On Error GoTo Err1
        End If

        ' Rows are added or removed when column 1 was edited, or when GST_Software is 1, unless
        ' column 11 is exactly "1".
        If (colsel = 1 Or GST_Software = 1) And Trim(msfg1.get_TextMatrix(rowsel, 11)) <> "1" Then
            checkforaddrow(msfg1, 0)
            removeblankrow(msfg1, False, False, 0, False)
        ElseIf Trim(msfg1.get_TextMatrix(rowsel, 9)) = "0" Then
            Dim fhead As String
            fhead = Trim(msfg1.get_TextMatrix(rowsel, 11))
            If fhead <> "" And fhead <> "-" Then
                If InStr(1, fhead, ",") > 0 Then
                    fhead = Mid(fhead, 1, InStr(1, fhead, ",") - 1)
                End If
                If colsel = Val(fhead) Then
                    checkforaddrow(msfg1, 0)
                    removeblankrow(msfg1, False, False, 0, False)
                End If
            End If
        End If
        frm.makeinvisible()
        Exit Sub

' Errors are logged with the routine name and are not raised again.
Err1:
        msglog(Err.Description & Space(10) & "textbox_lostfocus_event", False, True)

    End Sub
End Module
