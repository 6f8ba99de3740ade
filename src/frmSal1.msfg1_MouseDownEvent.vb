' Handles a mouse press on the grid msfg1 by first re-checking the value entered at the cell being
' left (rowsel, colsel), then acting on the click. The type code from checkfordatavalidity picks
' which numeric, date, list and special checks run. A failed check refocuses txtinput with its
' text selected and stops. Once the checks pass, it records undo, tidies rows and reruns formulas
' when changeflag is set, then restores the grid's saved Row and Col. A left click may toggle a
' picker list or a checkbox picture, or place txtinput over an input cell; a right click shows the
' grid context menu. Form-level state (rowsel, colsel, changeflag, dontgolostfocus, Gridfocus)
' links this handler to the txtinput and list handlers.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class frmSal1
	Inherits System.Windows.Forms.Form
	
	
    ''' <summary>
    ''' Validation targets rowsel and colsel, while the grid's Row and Col at entry are saved in
    ''' curcursrow and curnt_firstcol. They are reapplied after the checks, row housekeeping and
    ''' formula processing.
    ''' </summary>
    Private Sub msfg1_MouseDownEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_MouseDownEvent) Handles msfg1.MouseDownEvent
        Dim RtClk_TOP As Integer
        Dim RtClk_COL As Integer
        Dim RtClk_ROW As Integer
        Dim i, m As Integer
        Dim comparison, input4ste As String
        Dim parentcolumn_name As String
        Dim IOType As String = ""
        Dim SpecialVtm As Boolean
        Dim datestring As String
        Dim modFunctionTrim As String
        Dim curcursrow As Integer
        Dim focusgot As Boolean
        Dim ysi As Integer
        Dim tempflInpValdnFromFrmla As Boolean
        Dim PttempVisible As Boolean
        Dim ErrorMssgent As Boolean
        On Error GoTo ErrHandler
        Dim curnt_firstcol As Integer
        ' The error handler restores Gridfocus from focusgot, so an error never leaves the flag in
        ' a different state than it had on entry.
        focusgot = Gridfocus
        ' Button 2 is the right button. When shift is -1 the menu uses the grid's current Row and
        ' Col; otherwise it uses the cell under the mouse. RtClk_TOP keeps the top row for the
        ' popup menu.
        If eventArgs.button = 2 Then
            RtClk_TOP = msfg1.TopRow
            If eventArgs.shift = -1 Then
                RtClk_ROW = msfg1.Row
                RtClk_COL = msfg1.Col
            Else
                RtClk_ROW = msfg1.MouseRow
                RtClk_COL = msfg1.MouseCol
            End If
        End If
        ' Any tooltip from an earlier cell is hidden before validation can show new messages.
        pictooltip.Visible = False
        lbltooltip.Visible = False
        lstsalaryitems_position(0, lbltooltip)
        curnt_firstcol = msfg1.Col
        curcursrow = msfg1.Row
        ' An out-of-range rowsel always exits. A False result from UnlockWithMsg exits only for
        ' non-right clicks, so the context menu can still open on a locked form.
        If rowsel > msfg1.Rows - 1 Or Not UnlockWithMsg(Me, 0, True, False) Then
            If rowsel > msfg1.Rows - 1 Or Not eventArgs.button = 2 Then Exit Sub
        End If
        ' Columns 11 and 15 of the row feed checkfordatavalidity. The first one or two characters
        ' of the resulting code choose the checks below.
        comparison = checkfordatavalidity(Trim(msfg1.TextMatrix(rowsel, 11)), Trim(msfg1.TextMatrix(rowsel, 15)), -1)
        CheckAndChangeLockedCellToEdit(msfg1, comparison, rowsel, colsel)
        ' Codes starting with M, N, J, K or B are validated only when txtinput is not blank. A
        ' nonempty result from common_MNJK_validation is the message text. The selection then
        ' returns to the edited cell so the user corrects it in place. dontgolostfocus is set
        ' before the message box takes focus.
        If Mid(Trim(comparison), 1, 1) = "M" OrElse Mid(Trim(comparison), 1, 1) = "N" OrElse Mid(Trim(comparison), 1, 1) = "J" OrElse Mid(Trim(comparison), 1, 1) = "K" OrElse Mid(Trim(comparison), 1, 1) = "B" Then
            If Trim(txtinput.Text) <> "" Then
                input4ste = common_MNJK_validation(msfg1, comparison, txtinput.Text, txtinput)
                If input4ste <> "" Then
                    dontgolostfocus = True
                    MsgBoxvb6(input4ste, MsgBoxStyle.Information, ProductTitle)
                    msfg1.Row = rowsel
                    msfg1.Col = colsel
                    txtinput.SelectionStart = 0
                    txtinput.SelectionLength = Len(txtinput.Text)
                    txtinput.Focus()
                    Exit Sub
                End If
            End If
            ' Not binds tighter than Or, so this holds for every code not starting with K, and
            ' also for KS, KC and KA. For example, "M1" and "KS" are evaluated and reformatted,
            ' while "KP" keeps the raw cell text. The value passes through txtdummy so
            ' frmmain.evalrs can evaluate it, and currformat formats it before it is written back.
            If Not Mid(Trim(comparison), 1, 1) = "K" Or Mid(Trim(comparison), 1, 2) = "KS" Or Mid(Trim(comparison), 1, 2) = "KC" Or Mid(Trim(comparison), 1, 2) = "KA" Then
                txtdummy.Text = msfg1.TextMatrix(rowsel, colsel)
                frmmain.evalrs(txtdummy)
                txtdummy.Text = currformat(txtdummy.Text, True, comparison, False, False)
                msfg1.TextMatrix(rowsel, colsel) = txtdummy.Text
            End If
        End If
        ' Date checks run only when the cell is not blank. datevalidity normalises the text first,
        ' and is_date_fromDLL rejects anything that is not a date.
        If Mid(Trim(comparison), 1, 1) = "D" Then
            datestring = datevalidity(Trim(msfg1.TextMatrix(rowsel, colsel)), 0, 0)
            Dim year1 As String
            If Trim(msfg1.TextMatrix(rowsel, colsel)) <> "" Then
                If CommonObj.is_date_fromDLL(datestring) = False Then
                    dontgolostfocus = True
                    MsgWelrezo("680", "", "", "")
                    If txtinput.Visible Then txtinput.Focus()
                    txtinput.SelectionStart = 0
                    txtinput.SelectionLength = Len(txtinput.Text)
                    Exit Sub
                End If
                ' year1 is the text before the first hyphen in header cell (0, 3) of
                ' frmmain.msfg1, so that header must contain a hyphen. The ranges below are built
                ' from year1 with DateSerial.
                year1 = Mid(frmmain.msfg1.TextMatrix(0, 3), 1, InStr(1, frmmain.msfg1.TextMatrix(0, 3), "-") - 1)
                If Mid(Trim(comparison), 1, 2) = "DS" Then
                    ' DS only requires the date to be on or after 1 April of year1. It refocuses
                    ' without showing a message.
                    If datestring < DateSerial(CInt(year1), 4, 1) Then
                        txtinput.Focus()
                        txtinput.SelectionStart = 0
                        txtinput.SelectionLength = Len(txtinput.Text)
                        Exit Sub
                    End If
                ElseIf Mid(Trim(comparison), 1, 2) = "DU" Then
                    ' DU has a strict window from 1 April of year1-1 to 31 March of year1 and a
                    ' wider one ending 2 April of year1. A date of 1 or 2 April of year1 falls
                    ' only in the wider window. It is accepted, with message 507 only when
                    ' changeflag is set. Anything outside the wider window is rejected.
                    If datestring < DateSerial(year1 - 1, 4, 1) Or datestring > DateSerial(CInt(year1), 3, 31) Then
                        If datestring < DateSerial(year1 - 1, 4, 1) Or datestring > DateSerial(CInt(year1), 4, 2) Then
                            ' The message is shown only when GetMsg_SpacesCol returns an empty
                            ' string. The refocus and exit happen either way.
                            If GetMsg_SpacesCol(msfg1, True, "", "") = "" Then
                                MsgWelrezo("177", "y-1 | y", year1 - 1 & "|" & year1, "")
                            End If
                            txtinput.Focus()
                            txtinput.SelectionStart = 0
                            txtinput.SelectionLength = Len(txtinput.Text)
                            Exit Sub
                        Else
                            If changeflag = True Then
                                If GetMsg_SpacesCol(msfg1, True, "", "") = "" Then
                                    MsgWelrezo("507", "y-1|y", year1 - 1 & "|" & year1, "")
                                End If
                            End If
                        End If
                    End If
                ElseIf Mid(Trim(comparison), 1, 2) = "DV" Then
                    ' DV accepts 1 April of year1-1 through 30 April of year1.
                    If datestring < DateSerial(year1 - 1, 4, 1) Or datestring > DateSerial(CInt(year1), 4, 30) Then
                        If GetMsg_SpacesCol(msfg1, True, "", "") = "" Then
                            MsgWelrezo("144", "", "", "")
                        End If
                        txtinput.Focus()
                        txtinput.SelectionStart = 0
                        txtinput.SelectionLength = Len(txtinput.Text)
                        Exit Sub
                    End If
                ElseIf Mid(Trim(comparison), 1, 2) = "DX" Then
                    ' DX accepts 1 April through 31 May of year1.
                    If datestring < DateSerial(CInt(year1), 4, 1) Or datestring > DateSerial(CInt(year1), 5, 31) Then
                        If GetMsg_SpacesCol(msfg1, True, "", "") = "" Then
                            MsgWelrezo("145", "y", year1, "")
                        End If
                        txtinput.Focus()
                        txtinput.SelectionStart = 0
                        txtinput.SelectionLength = Len(txtinput.Text)
                        Exit Sub
                    End If
                ElseIf Mid(Trim(comparison), 1, 2) = "DY" Then
                    ' DY needs a date on or after 1 June of year1. An accepted value is
                    ' reformatted to dd-mm-yy before it can be copied to txtinput.
                    If datestring < DateSerial(CInt(year1), 6, 1) Then
                        If GetMsg_SpacesCol(msfg1, True, "", "") = "" Then
                            MsgWelrezo("146", "year1", year1, "")
                        End If
                        txtinput.Focus()
                        txtinput.SelectionStart = 0
                        txtinput.SelectionLength = Len(txtinput.Text)
                        Exit Sub
                    Else
                        datestring = VB6.Format(datestring, "dd-mm-yy")
                    End If
                ElseIf Mid(Trim(comparison), 1, 2) = "DC" Then
                    ' DC uses the same strict window as DU but has no grace days.
                    If datestring < DateSerial(year1 - 1, 4, 1) Or datestring > DateSerial(CInt(year1), 3, 31) Then
                        If GetMsg_SpacesCol(msfg1, True, "", "") = "" Then
                            MsgWelrezo("182", "year1 - 1 | year1", year1 - 1 & "|" & year1, "")
                        End If
                        txtinput.Focus()
                        txtinput.SelectionStart = 0
                        txtinput.SelectionLength = Len(txtinput.Text)
                        Exit Sub
                    End If
                ElseIf Mid(Trim(comparison), 1, 2) = "DQ" Then
                    ' DQ rejects years up to 1900, then applies CheckDateWithinMaxlimit for the
                    ' column's upper bound.
                    If Year(datestring) <= 1900 Then
                        MsgWelrezo("148", "", "", "")
                        txtinput.Focus()
                        txtinput.SelectionStart = 0
                        txtinput.SelectionLength = Len(txtinput.Text)
                        Exit Sub
                    ElseIf Not CheckDateWithinMaxlimit(msfg1, comparison, datestring, "", False) Then
                        txtinput.Focus()
                        txtinput.SelectionStart = 0
                        txtinput.SelectionLength = Len(txtinput.Text)
                        Exit Sub
                    End If
                ElseIf Mid(Trim(comparison), 1, 2) = "DB" Then
                    ' DB works like DQ, with a lower cut-off of years up to 1000.
                    If Year(datestring) <= 1000 Then
                        MsgWelrezo("1088", "", "", "")
                        txtinput.Focus()
                        txtinput.SelectionStart = 0
                        txtinput.SelectionLength = Len(txtinput.Text)
                        Exit Sub
                    ElseIf Not CheckDateWithinMaxlimit(msfg1, comparison, datestring, "", False) Then
                        txtinput.Focus()
                        txtinput.SelectionStart = 0
                        txtinput.SelectionLength = Len(txtinput.Text)
                        Exit Sub
                    End If
                ElseIf Mid(Trim(comparison), 1, 2) = "DZ" Then
                    ' DZ spans two years, from 1 April of year1-1 to 31 March of year1+1.
                    If datestring < DateSerial(year1 - 1, 4, 1) Or datestring > DateSerial(CInt(year1 + 1), 3, 31) Then
                        If GetMsg_SpacesCol(msfg1, True, "", "") = "" Then
                            MsgWelrezo("149", "y-1 | y+1", year1 - 1 & "|" & year1 + 1, "")
                        End If
                        txtinput.Focus()
                        txtinput.SelectionStart = 0
                        txtinput.SelectionLength = Len(txtinput.Text)
                        Exit Sub
                    End If
                ElseIf Mid(Trim(comparison), 1, 2) = "DA" Then
                    ' DA rejects years up to 1900. Any nonempty return from DA_validtaion also
                    ' blocks the value.
                    If Year(datestring) <= 1900 Then
                        MsgWelrezo("148", "", "", "")
                        txtinput.Focus()
                        txtinput.SelectionStart = 0
                        txtinput.SelectionLength = Len(txtinput.Text)
                        Exit Sub
                    ElseIf DA_validtaion(msfg1, datestring) <> "" Then
                        txtinput.Focus()
                        txtinput.SelectionStart = 0
                        txtinput.SelectionLength = Len(txtinput.Text)
                        Exit Sub
                    End If
                ElseIf Mid(Trim(comparison), 1, 2) = "DW" Or Mid(Trim(comparison), 1, 2) = "DE" Then
                    Dim findYear As String
                    findYear = Val(Mid(frmmain.txtname(2).Text, 1, InStr(1, frmmain.txtname(2).Text, "-") - 1)) - 1
                    If datestring < CDate("1-Apr-" & findYear) Then
                        If GetMsg_SpacesCol(msfg1, True, "", "") = "" Then
                            MsgWelrezo("1509", "year1", findYear, "")
                        End If
                        txtinput.Focus()
                        txtinput.SelectionStart = 0
                        txtinput.SelectionLength = Len(txtinput.Text)
                        Exit Sub
                    End If
                End If
                ' The normalised date is copied to txtinput, and changeflag is set, except in two
                ' cases. The first is an IO cell whose IOType is "O" or empty.
                SpecialVtm = True

                If IsIOCell(msfg1, rowsel, colsel, IOType, "", "", "", "", "") = True Then
                    If IOType = "O" Or IOType = "" Then SpecialVtm = False
                Else
                    ' The second is a non-IO cell whose column is listed in the comma list in
                    ' column 12. Wrapping both sides in commas stops column 7 from matching "17".
                    ' For example, "3,7" becomes ",3,7," and contains ",7,".
                    If InStr(1, "," & Trim(msfg1.TextMatrix(rowsel, 12)) & ",", "," & colsel & ",") > 0 Then SpecialVtm = False
                End If
                If SpecialVtm = True Then
                    txtinput.Text = datestring
                    changeflag = True
                End If
            End If
        End If
        ' These checks run for every type code, not just dates. A nonempty result is shown and
        ' blocks the click.
        input4ste = special_lostfocus_validations(msfg1, txtinput.Text, comparison, False, True, "", 0, False)
        If input4ste <> "" Then
            MsgBoxvb6(input4ste, MsgBoxStyle.Information, "Welrezo")
            txtinput.Focus()
            txtinput.SelectionStart = 0
            txtinput.SelectionLength = Len(txtinput.Text)
            Exit Sub
        End If

        ' When GetDetailsFromFirmFileOnPANentry returns True after a change, the handler stops
        ' before undo and formula processing.
        If changeflag = True Then If GetDetailsFromFirmFileOnPANentry(msfg1) = True Then Exit Sub

        ' This applies to L-type cells in a column carrying the P control. After a change,
        ' LockedListLostfocus decides whether to commit the value by sending Enter to
        ' lstsalaryitems. Otherwise, LockedListFocusIfEmpty may hold focus on the cell and end the
        ' handler.
        If changeflag = True Then
            If (Mid(Trim(comparison), 1, 1) = "L") And ThisColHasControl(msfg1.TextMatrix(rowsel, 10), "P", colsel, "", False) Then
                If LockedListLostfocus(msfg1, rowsel, colsel, rssublist, txtinput, lstsalaryitems) Then
                    lstsalaryitems_KeyPress(lstsalaryitems, New System.Windows.Forms.KeyPressEventArgs(Chr(13)), False)
                Else
                    If LockedListFocusIfEmpty(msfg1, txtinput, lstsalaryitems, rowsel, colsel, rssublist, False, "", False) Then Exit Sub
                End If
            End If
        Else
            If Mid(Trim(comparison), 1, 1) = "L" Then
                If ThisColHasControl(msfg1.TextMatrix(rowsel, 10), "P", colsel, "", False) Then
                    If LockedListFocusIfEmpty(msfg1, txtinput, lstsalaryitems, rowsel, colsel, rssublist, False, "", False) Then Exit Sub
                End If
            End If
        End If

        ' Undo is recorded only while UndoEventInProgress is zero, using the cell and old and new
        ' values held at form level.
        If UndoEventInProgress = 0 Then
            AddToUndoGrid(msfg1.FindForm, msfg1, UndoEvent_RowSel, UndoEvent_ColSel, OldValue_forUndoSave, NewValue_forUndoSave, "TEXTCHANGE", True)
        End If

        CheckValidation_Subwindow()

        ' Rows are added or removed before formulas run, so processformula sees the final row
        ' layout. tempflInpValdnFromFrmla records that Inpvaldn_basedonFormula already ran, so the
        ' picker branch below does not repeat it.
        checkforaddrow(msfg1, 0)
        removeblankrow(msfg1, False, False, 0, False)
        If changeflag = True Then
            Inpvaldn_basedonFormula(msfg1, rowsel, True, False, False, -1, "")
            tempflInpValdnFromFrmla = True
            processformula(msfg1, rowsel, False, False, False, False, False, False, "", 0)
        End If
        ' Validation and formulas may have moved the grid cursor, so the saved position is put
        ' back before the click is handled.
        i = curcursrow
        m = curnt_firstcol
        msfg1.Row = i
        msfg1.Col = m
        ' Column 10 of a row holds control letters checked by ThisColHasControl. For a P column, a
        ' click while either list is open only closes that list, so a second click works as a
        ' toggle.
        If eventArgs.button = 1 Then
            If InStr(1, UCase(msfg1.TextMatrix(i, 10)), "P") > 0 Then
                If ThisColHasControl(msfg1.TextMatrix(i, 10), "P", msfg1.Col, "", False) Then
                    If lstsalaryitems.Visible = True Then
                        lstsalaryitems.Visible = False
                        Exit Sub
                    End If
                    If Lstfbt.Visible = True Then
                        Lstfbt.Visible = False
                        Fralstfbt.Visible = False
                        Exit Sub
                    End If

                    ' The list opens only when the pointer, converted to twips, lies inside the
                    ' current cell's rectangle.
                    If (VB6.PixelsToTwipsX(eventArgs.x) > VB6.PixelsToTwipsX(msfg1.Left) + msfg1.CellLeft) And (VB6.PixelsToTwipsX(eventArgs.x) < VB6.PixelsToTwipsX(msfg1.Left) + msfg1.CellLeft + msfg1.CellWidth) And (VB6.PixelsToTwipsY(eventArgs.y) > msfg1.CellTop) And (VB6.PixelsToTwipsY(eventArgs.y) < msfg1.CellTop + msfg1.CellHeight) Then
                        If changeflag = True Then
                            txtinput.Visible = False
                            If tempflInpValdnFromFrmla = False Then Call Inpvaldn_basedonFormula(msfg1, rowsel, True, False, False, -1, "")
                            Call processformula(msfg1, rowsel, False, False, False, False, False, False, "", 0)
                        End If
                        msfg1.Col = m
                        msfg1.Row = i
                        rowsel = msfg1.Row
                        colsel = msfg1.Col
                        ' The dropdown icon is loaded from the icons folder under curdir1.
                        msfg1.CellPicture = WingridCellPicture(curdir1 & "\icons\cmb2.ico", 0, 0, 0, 0)
                        If first_inputcol_blank(msfg1, rowsel, colsel, pictooltip, lbltooltip, False, "") = True Then Exit Sub
                        If InStr(1, UCase(Trim(msfg1.TextMatrix(rowsel, 10))), "P") > 0 And ThisColHasControl(msfg1.TextMatrix(rowsel, 10), "P", colsel, "", False) Then
                            If InStr(1, UCase(Trim(msfg1.TextMatrix(rowsel, 10))), "L") > 0 Then
                                ' The text after "L" in column 10 names a category. If it contains
                                ' ÿ, the part between the first and second ÿ becomes parent column
                                ' name and the part before the first ÿ becomes the category. For
                                ' example, "abcÿxyzÿ" gives "abc" and "xyz". searchforcategory
                                ' then looks from the next row down, and its result fills Lstfbt.
                                modFunctionTrim = Mid(msfg1.TextMatrix(rowsel, 10), InStr(1, UCase(msfg1.TextMatrix(rowsel, 10)), "L") + 1)
                                parentcolumn_name = ""
                                If InStr(1, modFunctionTrim, "ÿ") > 0 Then
                                    parentcolumn_name = Mid(modFunctionTrim, InStr(1, modFunctionTrim, "ÿ") + 1, InStr(InStr(1, modFunctionTrim, "ÿ") + 1, modFunctionTrim, "ÿ") - InStr(1, modFunctionTrim, "ÿ") - 1)
                                    modFunctionTrim = Mid(modFunctionTrim, 1, InStr(1, modFunctionTrim, "ÿ") - 1)
                                End If
                                ysi = searchforcategory(msfg1, modFunctionTrim, rowsel + 1, 0, "")
                                Call select_from_grid(msfg1, ysi, Lstfbt, modFunctionTrim, 0, parentcolumn_name, Me)
                                displaylistbox_common(msfg1, Lstfbt, txtinput, pictooltip, 0, Me)
                            Else
                                ' Without an L category, the picker is filled from rssublist into
                                ' lstsalaryitems.
                                Call selectfromlist(msfg1, "", lstsalaryitems, rssublist, rowsel, colsel, False, False, False, False)
                                displaylistbox_common(msfg1, lstsalaryitems, txtinput, pictooltip, 0, Nothing)
                            End If
                        Else
                            Call selectfromlist(msfg1, "", lstsalaryitems, rssublist, rowsel, colsel, False, False, False, False)
                            displaylistbox_common(msfg1, lstsalaryitems, txtinput, pictooltip, 0, Nothing)
                        End If
                        If Lstfbt.Visible = True Then Lstfbt.Focus()
                        If lstsalaryitems.Visible = True Then
                            lstsalaryitems.BringToFront()
                            lstsalaryitems.Focus()
                            ' txtinput is laid over the cell only when checkwhetherinputposition
                            ' confirms the same column is an input position.
                            If checkwhetherinputposition(msfg1, i, m) = m Then Call placetxtinput(msfg1, txtinput, i, m)
                        End If
                        Exit Sub
                    End If
                End If
            End If

            ' For a C column, a click on the cell picture toggles the checkbox through
            ' SwtchChkBox. It marks the data as edited and enables saving. clickOnImage takes the
            ' x position and a width of 150.
            If InStr(1, UCase(msfg1.TextMatrix(i, 10)), "C") > 0 Then
                If ThisColHasControl(msfg1.TextMatrix(i, 10), "C", msfg1.Col, "", False) Then
                    If msfg1.CellPicture <> "" Then
                        If clickOnImage(msfg1, CInt(eventArgs.x), 150) = True Then
                            ' When IsTallyImport is 1, 2 or 3, the open lists are hidden first.
                            If IsTallyImport = 1 Or IsTallyImport = 2 Or IsTallyImport = 3 Then Call makeinvisible()
                            SwtchChkBox(msfg1, i, msfg1.Col, -1, True)
                            setflags_forfile_edit(False)
                            dataentered = True
                            cmdsave.Enabled = True
                            Exit Sub
                        End If
                    End If
                End If
            End If
        End If

        ' PttempVisible records that the list was open before makeinvisible hides it. The F4 below
        ' is then skipped, so the same click does not reopen it.
        If lstsalaryitems.Visible = True Then
            PttempVisible = True
        End If
        makeinvisible()

        expandshrinkedcolumns(msfg1, i, m)

        ' A right click places txtinput only when the column number appears in column 11.
        ' ShowPopUpMnu_GridRytClk reports a shown error through ErrorMssgent, and a -1 shift is
        ' then reset to 0.
        If eventArgs.button = 2 Then
            If InStr(1, msfg1.TextMatrix(RtClk_ROW, 11), CStr(RtClk_COL)) > 0 Then
                m = checkwhetherinputposition(msfg1, RtClk_ROW, RtClk_COL)
                If m = RtClk_COL Then
                    dontgolostfocus = True
                    Call placetxtinput(msfg1, txtinput, RtClk_ROW, RtClk_COL)
                End If
            Else
                txtinput.Visible = False
            End If
            Call ShowPopUpMnu_GridRytClk(Me, msfg1, txtinput, RtClk_ROW, RtClk_COL, RtClk_TOP, IIf(eventArgs.shift = -1, True, False), ErrorMssgent, False, False)
            If ErrorMssgent AndAlso eventArgs.shift = -1 Then eventArgs.shift = 0
            Exit Sub
        End If

        ' A left click in column 0 selects the row across to column 5 when that cell is blank and
        ' column 9 is "0". Gridfocus is set around the selection change and cleared afterwards.
        If eventArgs.button = 1 Then
            If msfg1.Col = 0 Then
                If Trim(msfg1.TextMatrix(msfg1.Row, msfg1.Col)) = "" And msfg1.TextMatrix(msfg1.Row, 9) = "0" Then '8-9-2000
                    Gridfocus = True
                    msfg1.ColSel = 5
                    msfg1.RowSel = msfg1.Row
                    Gridfocus = False
                End If
            End If
        End If
        ' Column 11 lists the row's input columns. A value of "-" or blank means none, so nothing
        ' is placed. Otherwise txtinput is placed at the clicked input cell, and F4 is sent to
        ' open its list unless one was just closed.
        If eventArgs.button = 1 And curnt_firstcol <> 0 Then '8-9-2000
            If Trim(msfg1.TextMatrix(curcursrow, 11)) = "-" Or Trim(msfg1.TextMatrix(curcursrow, 11)) = "" Then Exit Sub
            If InStr(1, msfg1.TextMatrix(curcursrow, 11), CStr(curnt_firstcol)) > 0 Then
                m = checkwhetherinputposition(msfg1, curcursrow, curnt_firstcol)
                If m = curnt_firstcol Then
                    dontgolostfocus = True
                    Call placetxtinput(msfg1, txtinput, curcursrow, curnt_firstcol)
                    If PttempVisible = False Then txtinput_KeyDown(txtinput, New System.Windows.Forms.KeyEventArgs(System.Windows.Forms.Keys.F4))
                End If
            Else
                txtinput.Visible = False
            End If
        End If
        Exit Sub
' Errors are logged with the handler name and not rethrown, so the click ends quietly after
' Gridfocus is restored.
ErrHandler:
        Gridfocus = focusgot
        Call msglog(Err.Description & Space(10) & "MSFg1_MouseDown", False, True)
    End Sub
End Class
