' Validates and normalises the value just edited in the current cell of msfg1 when the cell editor
' txtinput loses focus. The handling depends on a format code that checkfordatavalidity builds
' from columns 11 and 15 of the selected row. Name, code and amount cells are checked and
' reformatted, date cells are checked against year ranges, and list cells are committed through
' lstsalaryitems. After the shared lost-focus checks, it records an undo entry, may add or remove
' a blank row and, when changeflag is set, reruns the row's formulas before hiding the editor.
' rowsel, colsel, changeflag and dontgolostfocus are form-level state shared with the other
' handlers.
Option Strict Off
Option Explicit On
Imports ADODB
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class frmSal1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' listitemshown is passed on ByRef to LockedListFocusIfEmpty. Setting avoidlstkeyprs to True
    ''' stops the simulated Enter keypress that otherwise commits a list selection.
    ''' </summary>
    Sub txtinput_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs, Optional ByRef listitemshown As Boolean = False, Optional ByVal avoidlstkeyprs As Boolean = False)
        ' Any runtime error jumps to PROC_ERR, which logs it and leaves the handler. Grid changes
        ' already written before the error stay in place.
        On Error GoTo PROC_ERR
        Dim cellstatus As String
        Dim respobj As String
        Dim respobj2 As String = ""
        Dim respobj1 As String
        Dim dateval As String
        Dim celltext As String
        Dim kl As String
        Dim enablecnt As Boolean
        Dim msg As String

        ' When GetTabState is False, leaving while the list box is showing or while
        ' dontgolostfocus is set skips all validation and clears that one-shot flag. When it is
        ' True, the flag is cleared and processing continues.
        If GetTabState() = False Then
            If lstsalaryitems.Visible = True Or dontgolostfocus = True Then
                dontgolostfocus = False
                Exit Sub
            End If
        Else
            dontgolostfocus = False
        End If
        ' Guards against rowsel pointing past the last grid row, which would make every TextMatrix
        ' read below fail.
        If rowsel >= msfg1.Rows Then Exit Sub
        ' Only the first one or two characters of cellstatus are tested below, so "K1" and "KS"
        ' share the K branch and differ only in the reformat test.
        cellstatus = checkfordatavalidity(Trim(msfg1.TextMatrix(rowsel, 11)), Trim(msfg1.TextMatrix(rowsel, 15)), -1)

        'cellstatus =
        '        "M" Name column -- user defined
        '        "N" OTHER CODE formats to be used if M is to be elaborated
        '        "J" CODE column - layno
        '        "K" amount column  and K1-K9 and K25-K45 and KX-KZ
        '        "X" S. no. Column - slno
        '        "D" All Date format with varying date display format (K1,etc) can also be used
        '        "T" Time format (hh:mm)
        '        "H" Fixed 31.3.prevfinancialyear display
        '        "Q" Flexible Blank (can filled with KB-keyboard or anything else)
        '        "L" list box (values to be filled by a list box )-may be partial line selection
        '        "O" Omitted column
        '        "I" Set/updated automatically foll. logic as string(it is not string for N,J,B,X,P, but remains blank in general for others)
        If Mid(Trim(cellstatus), 1, 1) = "M" OrElse Mid(Trim(cellstatus), 1, 1) = "N" OrElse Mid(Trim(cellstatus), 1, 1) = "J" OrElse Mid(Trim(cellstatus), 1, 1) = "K" OrElse Mid(Trim(cellstatus), 1, 1) = "B" Then
            If Trim(msfg1.TextMatrix(rowsel, colsel)) <> "" Then
                ' An empty message means the value passed. Any other text rejects it: the cell and
                ' editor are blanked and the row's formulas are recomputed so that dependent cells
                ' follow the cleared value.
                msg = common_MNJK_validation(msfg1, cellstatus, msfg1.TextMatrix(rowsel, colsel), Me.txtinput)
                If msg <> "" Then
                    MsgBoxvb6(msg, MsgBoxStyle.Information, ProductTitle)
                    Me.txtinput.Text = ""
                    msfg1.TextMatrix(rowsel, colsel) = ""
                    kl = ""
                    ChkIfCellFormulaPrsnt(kl, msfg1, rowsel, colsel)
                    If changeflag = True Then
                        Inpvaldn_basedonFormula(msfg1, rowsel, True)
                        processformula(msfg1, rowsel, False, False, False, False, False, False)
                    End If
                    Exit Sub
                End If
            End If
            ' Not binds tighter than Or, so this is true for every non-K code and for KS, KC and
            ' KA. For example, "M" and "KS" are reformatted, while "K1" keeps its text as typed.
            If Not Mid(Trim(cellstatus), 1, 1) = "K" Or Mid(Trim(cellstatus), 1, 2) = "KS" Or Mid(Trim(cellstatus), 1, 2) = "KC" Or Mid(Trim(cellstatus), 1, 2) = "KA" Then
                txtdummy.Text = msfg1.TextMatrix(rowsel, colsel)
                ' The cell text is passed through evalrs and then currformat using the cell's
                ' code, and the result is written back. Hiding txtinput here also lets the undo
                ' step near the end record the change.
                Call My.Forms.frmmain.evalrs(txtdummy)
                txtdummy.Text = currformat(txtdummy.Text, True, cellstatus)
                msfg1.TextMatrix(rowsel, colsel) = txtdummy.Text
                txtinput.Visible = False
            End If

            '-------------- newly introduced for special validations for certain format codes--------------
        End If
        ' Runs for every format code, including cells that skipped the checks above.
        CheckValidation_Subwindow()
        '--------------------------------------------------------
        CheckAndChangeLockedCellToEdit(msfg1, cellstatus, rowsel, colsel)
        If Mid(Trim(cellstatus), 1, 1) = "D" Then
            celltext = Trim(msfg1.TextMatrix(rowsel, colsel))
            ' datevalidity turns the typed text into a candidate date string. For a non-empty cell
            ' that fails is_date_fromDLL, the cell and editor are blanked, with no formula rerun
            ' at this point.
            respobj1 = datevalidity(celltext)

            If Trim(msfg1.TextMatrix(rowsel, colsel)) <> "" Then
                If CommonObj.is_date_fromDLL(respobj1) = False Then
                    txtinput.Text = ""
                    msfg1.TextMatrix(rowsel, colsel) = ""
                Else
                    ' dateval, called Y below, is the text before the first hyphen in row 0,
                    ' column 3 of the main form's grid. If that text has no hyphen, Mid gets a
                    ' negative length and the error path is taken.
                    dateval = Mid(My.Forms.frmmain.msfg1.TextMatrix(0, 3), 1, InStr(1, My.Forms.frmmain.msfg1.TextMatrix(0, 3), "-") - 1)
                    ' Every rejected date below follows the same pattern: blank the cell and the
                    ' editor, call Inpvaldn_basedonFormula, then exit. This skips the undo, row
                    ' and formula steps further down. DS accepts dates on or after 1 April of Y.
                    If Mid(Trim(cellstatus), 1, 2) = "DS" Then
                        If CDate(respobj1) < DateSerial(dateval, 4, 1) Then
                            msfg1.TextMatrix(rowsel, colsel) = ""
                            txtinput.Text = ""
                            Inpvaldn_basedonFormula(msfg1, rowsel, False, False, False, True)
                            Exit Sub
                        End If
                    ElseIf Mid(Trim(cellstatus), 1, 2) = "DU" Then
                        ' DU accepts dates from 1 April of Y-1 up to 2 April of Y. Because Option
                        ' Strict is Off, the string Y is converted for the arithmetic.
                        If CDate(respobj1) < DateSerial(dateval - 1, 4, 1) Or CDate(respobj1) > DateSerial(dateval, 4, 2) Then
                            msfg1.TextMatrix(rowsel, colsel) = ""
                            txtinput.Text = ""
                            Inpvaldn_basedonFormula(msfg1, rowsel, False, False, False, True)
                            Exit Sub
                        End If
                    ElseIf Mid(Trim(cellstatus), 1, 2) = "DV" Then
                        ' DV accepts dates from 1 April of Y-1 up to 30 April of Y.
                        If CDate(respobj1) < DateSerial(dateval - 1, 4, 1) Or CDate(respobj1) > DateSerial(dateval, 4, 30) Then
                            msfg1.TextMatrix(rowsel, colsel) = ""
                            txtinput.Text = ""
                            Inpvaldn_basedonFormula(msfg1, rowsel, False, False, False, True)
                            Exit Sub
                        End If
                    ElseIf Mid(Trim(cellstatus), 1, 2) = "DX" Then
                        'apraisal approval dates can be entered only between apr-may 
                        If CDate(respobj1) < DateSerial(dateval, 4, 1) Or CDate(respobj1) > DateSerial(dateval, 5, 31) Then
                            msfg1.TextMatrix(rowsel, colsel) = ""
                            txtinput.Text = ""
                            Inpvaldn_basedonFormula(msfg1, rowsel, False, False, False, True)
                            Exit Sub
                        End If
                    ElseIf Mid(Trim(cellstatus), 1, 2) = "DY" Then
                        ' DY accepts dates on or after 1 June of Y and is the only code that
                        ' reformats the date to dd-mm-yy before it goes back to the editor.
                        If CDate(respobj1) < DateSerial(dateval, 6, 1) Then
                            msfg1.TextMatrix(rowsel, colsel) = ""
                            txtinput.Text = ""
                            Inpvaldn_basedonFormula(msfg1, rowsel, False, False, False, True)
                            Exit Sub
                        Else
                            respobj1 = VB6.Format(respobj1, "dd-mm-yy")
                        End If
                    ElseIf Mid(Trim(cellstatus), 1, 2) = "DC" Then
                        ' DC accepts exactly one year, from 1 April of Y-1 to 31 March of Y.
                        If (CDate(respobj1) < DateSerial(dateval - 1, 4, 1) Or CDate(respobj1) > DateSerial(dateval, 3, 31)) Then
                            msfg1.TextMatrix(rowsel, colsel) = ""
                            txtinput.Text = ""
                            Inpvaldn_basedonFormula(msfg1, rowsel, False, False, False, True)
                            Exit Sub
                        End If
                    ElseIf Mid(Trim(cellstatus), 1, 2) = "DQ" Then
                        ' DQ needs a year after 1900 and a pass from CheckDateWithinMaxlimit for
                        ' this code.
                        If Year(respobj1) <= 1900 Then
                            msfg1.TextMatrix(rowsel, colsel) = ""
                            txtinput.Text = ""
                            Inpvaldn_basedonFormula(msfg1, rowsel, False, False, False, True)
                            Exit Sub
                        End If
                        If CheckDateWithinMaxlimit(msfg1, cellstatus, respobj1) = False Then
                            msfg1.TextMatrix(rowsel, colsel) = ""
                            txtinput.Text = ""
                            Inpvaldn_basedonFormula(msfg1, rowsel, False, False, False, True)
                            Exit Sub
                        End If
                    ElseIf Mid(Trim(cellstatus), 1, 2) = "DB" Then
                        ' DB uses the same two checks as DQ, but with a floor of year 1000.
                        If Year(respobj1) <= 1000 Then
                            msfg1.TextMatrix(rowsel, colsel) = ""
                            txtinput.Text = ""
                            Inpvaldn_basedonFormula(msfg1, rowsel, False, False, False, True)
                            Exit Sub
                        End If
                        If CheckDateWithinMaxlimit(msfg1, cellstatus, respobj1) = False Then
                            msfg1.TextMatrix(rowsel, colsel) = ""
                            txtinput.Text = ""
                            Inpvaldn_basedonFormula(msfg1, rowsel, False, False, False, True)
                            Exit Sub
                        End If
                    ElseIf Mid(Trim(cellstatus), 1, 2) = "DZ" Then
                        ' DZ accepts a two-year span, from 1 April of Y-1 to 31 March of Y+1.
                        If CDate(respobj1) < DateSerial(dateval - 1, 4, 1) Or CDate(respobj1) > DateSerial(dateval + 1, 3, 31) Then
                            msfg1.TextMatrix(rowsel, colsel) = ""
                            txtinput.Text = ""
                            Inpvaldn_basedonFormula(msfg1, rowsel, False, False, False, True)
                            Exit Sub
                        End If
                    ElseIf Mid(Trim(cellstatus), 1, 2) = "DA" Then
                        ' DA needs a year after 1900, and DA_validtaion must return an empty
                        ' string.
                        If Year(respobj1) <= 1900 Then
                            msfg1.TextMatrix(rowsel, colsel) = ""
                            txtinput.Text = ""
                            Inpvaldn_basedonFormula(msfg1, rowsel, False, False, False, True)
                            Exit Sub
                        End If
                        If DA_validtaion(msfg1, respobj1) <> "" Then
                            msfg1.TextMatrix(rowsel, colsel) = ""
                            txtinput.Text = ""
                            Inpvaldn_basedonFormula(msfg1, rowsel, False, False, False, True)
                            Exit Sub
                        End If
                    ElseIf Mid(Trim(cellstatus), 1, 2) = "DW" Or Mid(Trim(cellstatus), 1, 2) = "DE" Then
                        ' For DW and DE only, Y is taken instead from the text before the first
                        ' hyphen in the main form's txtname(2). The date must not be before 1
                        ' April of Y-1.
                        dateval = Val(Mid(My.Forms.frmmain.txtname.Item(2).Text, 1, InStr(1, My.Forms.frmmain.txtname.Item(2).Text, "-") - 1))

                        If CDate(respobj1) < CDate("1-Apr-" & dateval - 1) Then
                            msfg1.TextMatrix(rowsel, colsel) = ""
                            txtinput.Text = ""
                            Inpvaldn_basedonFormula(msfg1, rowsel, False, False, False, True)
                            Exit Sub
                        End If
                    End If
                    enablecnt = True
                    ' The normalised date is copied into the editor only for editable cells. It is
                    ' not copied for an IO cell whose mode comes back as "O" or empty, or when
                    ' colsel appears in the comma list in column 12. For example, if the list is
                    ' "3,5" and colsel is 5, the search for ",5," within ",3,5," matches.
                    If IsIOCell(msfg1, rowsel, colsel, respobj2) = True Then
                        If respobj2 = "O" Or respobj2 = "" Then
                            enablecnt = False
                        End If
                    Else
                        If InStr(1, "," & Trim(msfg1.TextMatrix(rowsel, 12)) & ",", "," & colsel & ",") > 0 Then enablecnt = False
                    End If
                    If enablecnt = True Then
                        Me.txtinput.Text = respobj1
                    End If
                End If
            End If

        ElseIf Mid(Trim(cellstatus), 1, 1) = "L" And ThisColHasControl(msfg1.TextMatrix(rowsel, 10), "P", colsel) = True Then
            'handling for listbox lostfocus 'p' handled as part of Q
            'p handled as q with the difference being that shift key is
            'not disablekeyed for the listbox dropdown in case of P
            If LockedListLostfocus(msfg1, rowsel, colsel, rssublist, txtinput, lstsalaryitems) = True Then
                ' A successful locked-list lost focus sends Enter (Chr 13) to the list's keypress
                ' handler so the highlighted item is committed.
                If avoidlstkeyprs = False Then Call lstsalaryitems_KeyPress(lstsalaryitems, New System.Windows.Forms.KeyPressEventArgs(Chr(13)), True)
            ElseIf LockedListFocusIfEmpty(msfg1, txtinput, lstsalaryitems, rowsel, colsel, rssublist, , , listitemshown) = True Then
                ' When LockedListFocusIfEmpty returns True, focus stays with the list and none of
                ' the later steps run.
                Exit Sub
            End If

        End If
        ' Applies to every code. A non-empty message is shown, the cell and editor are cleared,
        ' and the handler exits without rerunning formulas.
        respobj = special_lostfocus_validations(msfg1, msfg1.TextMatrix(rowsel, colsel), cellstatus)
        If respobj <> "" Then
            MsgBoxvb6(respobj, MsgBoxStyle.Information, "Welrezo")
            msfg1.TextMatrix(rowsel, colsel) = ""
            txtinput.Text = ""
            Exit Sub
        End If

        If changeflag = True Then
            ' Only for a changed value. A True result from the PAN lookup ends the handler before
            ' the undo, row and formula steps.
            If GetDetailsFromFirmFileOnPANentry(msfg1) = True Then
                Exit Sub
            End If
        End If

        ' An undo entry is recorded only when no undo is being replayed and the editor is already
        ' hidden. It uses the UndoEvent and value fields captured elsewhere.
        If UndoEventInProgress = 0 And txtinput.Visible = False Then
            AddToUndoGrid(msfg1.FindForm, msfg1, UndoEvent_RowSel, UndoEvent_ColSel, OldValue_forUndoSave, NewValue_forUndoSave, "TEXTCHANGE", True)
        End If
        'hack to add and remove blank row in case control is in column 1
        If colsel = 1 And Trim(msfg1.TextMatrix(rowsel, 11)) <> "1" Then
            ' In column 1, unless column 11 of the row holds "1", a row is checked for adding and
            ' then blank rows are removed, in that order.
            checkforaddrow(msfg1)
            Call removeblankrow(msfg1)
        ElseIf Trim(msfg1.TextMatrix(rowsel, 9)) = "0" Then
            ' When column 9 is "0", the first entry of the comma list in column 11 names the
            ' column that triggers the same add and remove step. For example, "4,7" gives column
            ' 4, and "-" or an empty value skips it.
            kl = msfg1.TextMatrix(rowsel, 11)
            If kl <> "" And kl <> "-" Then
                If InStr(1, kl, ",") > 0 Then kl = Mid(kl, 1, InStr(1, kl, ",") - 1)
                If colsel = Val(kl) Then
                    checkforaddrow(msfg1)
                    Call removeblankrow(msfg1)
                End If
            End If
        End If


        If changeflag = True Then
            Inpvaldn_basedonFormula(msfg1, rowsel, True, False, False, True)    'first the formula values on the current line must be updated before the original cell formula is called
            processformula(msfg1, rowsel, False, False, False, False, False, False)
        End If
        ' Hiding the editor is the last step of a normal exit, after all grid updates.
        makeinvisible()

        Exit Sub
PROC_ERR:
        ' The log line carries the handler name so the failing event can be identified.
        msglog(Err.Description & Space(10) & "txtinput_LostFocus")
        Exit Sub
    End Sub

End Class
