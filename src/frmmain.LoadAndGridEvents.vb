' Handles the main form's menu commands, grid events, startup, due-date list and shortcut-label
' clicks. Most label clicks build a KeyEventArgs or grid key event and pass it to
' frmmain_KeyDown_proc or MSFG1_KeyDownEvent_proc, so clicking a label acts like pressing its
' shortcut. The handlers share form-level state: no_rwcl_chg set to 1 silences the grid cell
' handlers, fullmode limits grid-only actions, and proc_stack gets a short marker appended before
' several actions. Each routine uses On Error GoTo and, instead of rethrowing, passes
' Err.Description with a label for the routine to msglog.
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports System.Runtime.InteropServices

Partial Friend Class frmmain
    Inherits System.Windows.Forms.Form

#Region "MENU HANDLING EVENTS"


    ''' <summary>
    ''' Opens the list dialog named by the tag, modally. After it closes, the form is passed to
    ''' modTB.Disposeforms if modTB.IsFormLoaded reports it as not loaded. A tag other than the two
    ''' cases does nothing.
    ''' </summary>
    Private Sub mnuviewlist_Click_event(ByRef strtag As String)
        On Error GoTo ErrHandler
        'ERR10M_IGNORE_QC
        ' ---Controls the display of the list menu options
        Select Case strtag
            Case "USER_LIST"
                frmUserlist.ShowDialog()
                ' ShowDialog blocks, so this check runs only after the user has dismissed the
                ' dialog.
                If modTB.IsFormLoaded("frmUserlist", "") = False Then modTB.Disposeforms(frmUserlist)
            Case "CITY_PIN_WARD"
                frmpinlist.ShowDialog()
                If modTB.IsFormLoaded("frmpinlist", "") = False Then modTB.Disposeforms(frmpinlist)
        End Select
        Exit Sub
ErrHandler: 'ERR10M_IGNORE_QC
        msglog(Err.Description & Space(10) & "mnuviewlist_Click_event", False, True)
    End Sub
    Private Sub mnutips_Click()
        On Error GoTo errhand
        ' impcon is set before ShowDialog, because the modal dialog runs inside that call and
        ' anything it reads must already hold 3.
        impcon = 3
        frmblankforms.ShowDialog()
        If IsFormLoaded("frmblankforms", "") = False Then Disposeforms(frmblankforms)
        Exit Sub
errhand:
        '            ERR10M_IGNORE_QC

        msglog(Err.Description & Space(10) & "mnutips_Click", False, True)
    End Sub
    ''' <summary>
    ''' Switching year needs this order: a feature check, then closing the open file, then
    ''' openselect, hiding controls and clearing the edit flags. An early exit leaves the current
    ''' file and year as they are.
    ''' </summary>
    Private Sub mnuyrchange_Click()
        Dim int_tmpopt As Integer
        On Error GoTo ErrHandler
        If Not ThisFeatureApplicable("IMPORT", False, "") Then Exit Sub
        ' The file is closed before anything else. Any return other than 1 lets the year switch go
        ' on.
        int_tmpopt = imgclosefile_ClickEvent()
        If int_tmpopt = 1 Then Exit Sub 'dont change year if the user presses no
        proc_stack = proc_stack & ">g"
        openselect(False, True, "", 0, "", 0)
        makeinvisible()
        setflags_forfile_edit(False)
        Exit Sub
ErrHandler: 'ERR10M_IGNORE_QC
        msglog(Err.Description & Space(10) & "mnuyrchange_Click", False, True)
    End Sub
    ''' <summary>
    ''' A double-click outside column 0 asks UnlockWithMsg to unlock the form. A double-click in
    ''' column 0 does nothing.
    ''' </summary>
    Private Sub MSFG1_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles msfg1.DblClick
        Dim strdblclick As Boolean
        On Error GoTo err_ 'ERR10M_IGNORE_QC
        If msfg1.ColSel <> 0 Then
            If UnlockWithMsg(Me, 1, False, False) = False Then
                Exit Sub
            End If
        End If
        Exit Sub
err_:
        msglog(Err.Description & Space(10) & "MSFG1_DblClick_EH", False, True)
    End Sub
#End Region

#Region "GRID EVENTS"

    Private Sub MSFG1_EnterCell(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles msfg1.EnterCell
        Dim preflag As Boolean
        On Error GoTo err_
        ' While no_rwcl_chg is 1 the handler returns at once, so cursor moves made in that state
        ' cause no selection changes and no FlexRowCurCellComboPicSet call.
        If no_rwcl_chg = 1 Then Exit Sub
        ' The prior Gridfocus value is kept only for the error path. The normal path forces
        ' Gridfocus back to False after raising it around the selection changes.
        preflag = Gridfocus
        If msfg1.Col = 0 Then
            ' Entering column 0 of a row whose column 9 holds "0" widens the selection to column 5
            ' and applies the fixed selection colours.
            If msfg1.TextMatrix(msfg1.Row, 9) = "0" Then
                Gridfocus = True
                msfg1.ColSel = 5
                ' Colours are compared as OLE integers and assigned only when they differ, so an
                ' unchanged colour is never set again.
                If Not (System.Drawing.ColorTranslator.ToOle(msfg1.BackColorSel) = 16769505) Then
                    msfg1.BackColorSel = System.Drawing.ColorTranslator.FromOle(16769505)
                End If
                If Not (System.Drawing.ColorTranslator.ToOle(msfg1.ForeColorSel) = 225) Then
                    msfg1.ForeColorSel = System.Drawing.ColorTranslator.FromOle(225)
                End If
                Gridfocus = False
            End If
        End If
        ' This runs for every cell entered while no_rwcl_chg is not 1, whichever branch above was
        ' taken.
        FlexRowCurCellComboPicSet(msfg1, False)
        Exit Sub
err_:
        Gridfocus = preflag
        msglog(Err.Description & Space(10) & "MSFG1_EnterCell", False, True)
    End Sub
    Private Sub MSFG1_KeyUpEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_KeyUpEvent) Handles msfg1.KeyUpEvent
        On Error GoTo ErrHandler
        ' Grid key-ups are forwarded to the form-wide FormKeyUpEvent with their shift state, so
        ' the grid shares the form's key handling.
        FormKeyUpEvent(eventArgs.keyCode, eventArgs.shift)
        If eventArgs.keyCode = 0 Then
            Exit Sub
        End If
        Exit Sub
ErrHandler: 'ERR10M_IGNORE_QC
        msglog(Err.Description & Space(10) & "msfg1_KeyUp", False, True)
    End Sub
    ''' <summary>
    ''' Chooses the selected-text colour from the row's column 23 marker and a target column stored
    ''' in column 12.
    ''' </summary>
    Private Sub MSFG1_RowColChange(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles msfg1.RowColChange
        Dim tmpstr As String, tmpstr1 As String
        On Error GoTo err_
        If no_rwcl_chg = 1 Then Exit Sub
        tmpstr1 = Trim(msfg1.TextMatrix(msfg1.Row, 23))
        ' A marker of "-", empty or "LIST", or the cursor in column 0 or 1, always gets foreground
        ' 225.
        If tmpstr1 = "-" Or tmpstr1 = "" Or tmpstr1 = "LIST" Or msfg1.Col = 0 Or msfg1.Col = 1 Then
            If Not (System.Drawing.ColorTranslator.ToOle(msfg1.ForeColorSel) = 225) Then
                msfg1.ForeColorSel = System.Drawing.ColorTranslator.FromOle(225)
            End If
        Else
            tmpstr = Trim(msfg1.TextMatrix(msfg1.Row, 12))
            ' Column 12 is read as comma-separated text and its last field is taken as a column
            ' number. For "A,B,7", InStrRev finds the last comma, Mid gives "7" and Val gives 7,
            ' so only column 7 matches. With no comma the whole text goes to Val, and a
            ' non-numeric value gives 0, which the first branch has already handled.
            If msfg1.Col = Val(Trim(Mid(tmpstr, InStrRev(tmpstr, ",") + 1))) Then
                If msfg1.ForeColorSel.Equals(msfg1.BackColorSel) Then
                Else
                    ' In the matching column the foreground is set equal to the background, so the
                    ' selected text blends into its cell.
                    msfg1.ForeColorSel = msfg1.BackColorSel
                End If
            Else
                If Not (System.Drawing.ColorTranslator.ToOle(msfg1.ForeColorSel) = 225) Then
                    msfg1.ForeColorSel = System.Drawing.ColorTranslator.FromOle(225)
                End If
            End If
        End If
        Exit Sub
err_:
        msglog(Err.Description & Space(10) & "MSFG1_RowColChange", False, True)
    End Sub

#End Region

    Private Sub msfgWarning_KeyUpEvent(ByVal sender As Object, ByVal e As AxwingridCAERPV1.__wingrid_KeyUpEvent) Handles msfgWarning.KeyUpEvent
        On Error GoTo ErrHandler
        FormKeyUpEvent(e.keyCode, e.shift)

        If e.keyCode = 0 Then
            Exit Sub
        End If
        Exit Sub
ErrHandler: 'ERR10M_IGNORE_QC
        msglog(Err.Description & Space(10) & "msfgWarning_KeyUpEvent", False, True)
    End Sub
    ''' <summary>
    ''' Handles right-clicks on the warning grid by showing the ereturn popup menu.
    ''' </summary>
    Private Sub msfgWarning_MouseDownEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_MouseDownEvent) Handles msfgWarning.MouseDownEvent
        On Error GoTo ErrHandler
        'show ereturn right click menu in error grid
        If eventArgs.button = VB6.MouseButtonConstants.RightButton Then
            ' An empty grid gets no menu. Otherwise the current cell is moved to the cell under
            ' the pointer first, so menu commands act on the clicked cell.
            If Me.msfgWarning.Rows > 0 Then
                Me.msfgWarning.Col = Me.msfgWarning.MouseCol
                Me.msfgWarning.Row = Me.msfgWarning.MouseRow
                ' MousePosition is in screen coordinates, so the menu opens where the pointer is.
                ShowPopupMenu(MousePosition.X, MousePosition.Y, Me, mnurightclick_ereturn, False)
            End If
        End If

        Exit Sub
ErrHandler: 'ERR10M_IGNORE_QC
        msglog(Err.Description & Space(10) & "msfgWarning_MouseDown", False, True)
    End Sub
    ''' <summary>
    ''' Acts on clicks on the icons in the last two columns of the warning grid: help in the
    ''' second-to-last column, delete in the last.
    ''' </summary>
    Private Sub msfgWarning_MouseUpEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_MouseUpEvent) Handles msfgWarning.MouseUpEvent
        Dim picclick As Boolean
        On Error GoTo ErrHandler
        Dim tmpstr1, tmp_hlp As String
        ' Returns at once whenever ay_First_part is below 2015, so neither icon responds.
        If ay_First_part < 2015 Then Exit Sub 'Now AChelp at the right of warning grid is not available 
        If msfgWarning.Col = msfgWarning.Cols - 2 Then
            If msfgWarning.CellPicture <> "" Then

                ' The help action needs the "$%WHLP$%" marker in column 11. UCase on the cell text
                ' makes the match ignore case, and is_picture_click, given the click converted
                ' from pixels to twips, must confirm the picture itself was hit.
                If InStr(1, UCase(Trim(msfgWarning.TextMatrix(msfgWarning.Row, 11))), "$%WHLP$%") > 0 Then
                    If is_picture_click(msfgWarning, VB6.PixelsToTwipsX(eventArgs.x), VB6.PixelsToTwipsY(eventArgs.y)) Then picclick = True
                    If picclick = True Then
                        tmp_hlp = msfgWarning.TextMatrix(msfgWarning.Row, 11)
                        ' Takes the text between the first and last markers. For
                        ' "abc$%WHLP$%H12$%WHLP$%", the first marker is at 4 and the last at 15,
                        ' so the start is 4+8=12 and the length is 15-4-8=3, giving "H12".
                        tmpstr1 = Mid(tmp_hlp, InStr(1, tmp_hlp, "$%WHLP$%", vbTextCompare) + Len("$%WHLP$%"), InStrRev(tmp_hlp, "$%WHLP$%", , vbTextCompare) - InStr(1, tmp_hlp, "$%WHLP$%", vbTextCompare) - Len("$%WHLP$%"))
                        ' When more than two markers are present, the inner ones are still in the
                        ' extracted text, so they are removed here before the help id is used.
                        tmpstr1 = Replace(tmpstr1, "$%WHLP$%", "", 1, , vbTextCompare)
                        Call Show_help(Me, "", "", "", tmpstr1) 'call the ac help for a particular help_id
                    End If
                End If
            End If
        ElseIf msfgWarning.Col = msfgWarning.Cols - 1 Then
            If msfgWarning.CellPicture <> "" Then
                ' Rows whose column 11 contains "$%ERR$%" never reach Delete_Warning, even when
                ' their icon is clicked.
                If InStr(1, UCase(Trim(msfgWarning.TextMatrix(msfgWarning.Row, 11))), "$%ERR$%") = 0 Then
                    If is_picture_click(msfgWarning, VB6.PixelsToTwipsX(eventArgs.x), VB6.PixelsToTwipsY(eventArgs.y)) Then picclick = True
                    If picclick = True Then
                        Call Delete_Warning()
                    End If
                End If
            End If
        End If
        Exit Sub
ErrHandler: 'ERR10M_IGNORE_QC
        msglog(Err.Description & Space(10) & "msfgWarning_MouseUp", False, True)
    End Sub
    Private Sub MsfgXml_EnterCell(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles msfgxml.EnterCell
        On Error GoTo ErrHandler
        If no_rwcl_chg = 1 Then Exit Sub
        ' Entering a cell in the xml grid uses the shared error/warning EnterCell routine, unless
        ' no_rwcl_chg is 1.
        msfgError_warning_EnterCell_event(Me.msfgxml)
        Exit Sub
ErrHandler: 'ERR10M_IGNORE_QC

        msglog(Err.Description & Space(10) & "MsfgXml_EnterCell", False, True)
    End Sub

    Private Sub MsfgXml_MouseDownEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_MouseDownEvent) Handles msfgxml.MouseDownEvent
        On Error GoTo ErrHandler

        ' Mirrors the warning grid's right-click: the current cell moves under the pointer, then
        ' the same ereturn menu opens.
        If eventArgs.button = VB6.MouseButtonConstants.RightButton Then
            If Me.msfgxml.Rows > 0 Then
                Me.msfgxml.Col = Me.msfgxml.MouseCol
                Me.msfgxml.Row = Me.msfgxml.MouseRow
                ShowPopupMenu(MousePosition.X, MousePosition.Y, Me, mnurightclick_ereturn, False)
            End If
        End If

        Exit Sub
ErrHandler: 'ERR10M_IGNORE_QC
        msglog(Err.Description & Space(10) & "MsfgXml_MouseDown", False, True)
    End Sub
    ''' <summary>
    ''' Startup order matters. frmmain_loadcompleted is set to 1 last, so it reaches 1 only when
    ''' every earlier step has run without error. An error jumps to the handler and leaves it
    ''' unchanged.
    ''' </summary>
    Public Sub frmmain_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error GoTo ErrHandler

        App_User_Model_Id()
        ' A negative Top places msfgfocus above the top edge of the form's client area.
        msfgfocus.Top = -190
        Call SetInitialVariablesForUpdate()
        proc_stack = proc_stack & ">ay"
        form_Load_manual()
        frmmain_loadcompleted = 1
        Exit Sub
ErrHandler: 'ERR10M_IGNORE_QC
        msglog(Err.Description & Space(10) & "frmmain_Load", False, True)
    End Sub
    Private Function ChkServerLicenseRegistered() As Boolean
        On Error GoTo Err_Handler
        ' Returns the library's answer. On an error the message is logged and the function returns
        ' False, the Boolean default.
        ChkServerLicenseRegistered = CommonObj.ChkServerLicenseRegistered_fromDll
        Exit Function
Err_Handler:
        msglog(Err.Description & Space(10) & "ChkServerLicenseRegistered", False, True)
    End Function
    Private Sub lbltooltip_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lbltooltip.Click
        On Error GoTo Err_Handler
        pictooltip.Visible = False
        lbltooltip.Visible = False
        ' After hiding the tooltip picture and label, lstsalaryitems_position is called with 0 and
        ' the label.
        lstsalaryitems_position(0, lbltooltip)
        Exit Sub
Err_Handler: 'ERR10M_IGNORE_QC
        msglog(Err.Description & Space(10) & "lbltooltip_Click", False, True)
    End Sub
    Private Sub lstDuedate_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstDuedate.TextChanged
        Dim pointer As Integer
        Dim idx As Integer, tmp_duedate As String
        Dim tmp_pres As Boolean
        On Error GoTo ErrHandler
        ' Nothing runs while the form is initializing or while fResStatus is set.
        If IsInitializing Then Exit Sub
        Dim bol_found As String = ""

        If fResStatus Then Exit Sub
        tmp_pres = False
        Dim lret As Integer
        ' Only the text before the first space is checked as a date. For "X Y", "X" is tested.
        If InStr(1, lstDuedate.Text, " ") > 0 Then
            tmp_duedate = Trim(Mid(lstDuedate.Text, 1, InStr(1, lstDuedate.Text, " ") - 1))
        Else
            tmp_duedate = Trim(lstDuedate.Text)
        End If
        ' A blank result from datevalidity means the date was rejected. The text then goes back to
        ' the first item, or stays as it is if the list is empty, the whole text is selected and
        ' the due-date formulas are recomputed.
        If Trim(datevalidity(tmp_duedate, 0, 0)) = "" Then
            If lstDuedate.Items.Count > 0 Then lstDuedate.Text = lstDuedate.Items.Item(0).ToString
            lstDuedate.SelectionStart = 0
            lstDuedate.SelectionLength = Len(lstDuedate.Text)
            duedate_related_process_fromula(msfg1, False)
            tmp_pres = True
        Else
            ' A valid date must still match one of the list items, ignoring case and surrounding
            ' spaces. Any other text is reset the same way as an invalid date.
            For idx = 0 To lstDuedate.Items.Count - 1
                If UCase(Trim(lstDuedate.Text)) = UCase(Trim(lstDuedate.Items.Item(idx))) Then
                    bol_found = "YES"
                    Exit For
                End If
            Next
            If bol_found = "" Then
                If lstDuedate.Items.Count > 0 Then
                    lstDuedate.Text = lstDuedate.Items.Item(0)
                End If
                lstDuedate.SelectionStart = 0
                lstDuedate.SelectionLength = Len(lstDuedate.Text)
                duedate_related_process_fromula(msfg1, False)
                tmp_pres = True
            End If
        End If
        ' tmp_pres is True only when the text was reset and recomputed above, which tells
        ' ChkandCallProcessIndexes whether processing already happened.
        ChkandCallProcessIndexes("DUE_DATE", False, "", tmp_pres)
        Exit Sub
ErrHandler: 'ERR10M_IGNORE_QC
        msglog(Err.Description & Space(10) & "lstDuedate_Change", False, True)
    End Sub
    Private Sub lstDuedate_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstDuedate.SelectedIndexChanged
        On Error GoTo ErrHandler
        ' A selection from the list always recomputes the due-date formulas and passes True,
        ' unlike a text edit.
        SendKeysNew("{HOME}", False)
        setflags_forfile_edit(False)
        duedate_related_process_fromula(msfg1, False)
        ChkandCallProcessIndexes("DUE_DATE", False, "", True)
        Exit Sub
ErrHandler: 'ERR10M_IGNORE_QC
        msglog(Err.Description & Space(10) & "lstDuedate_Click", False, True)
    End Sub
    Private Sub lstDuedate_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles lstDuedate.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        On Error GoTo ErrHandler
        ' Only Enter is let through, and it becomes a Tab that moves focus on. Every other
        ' character is zeroed and marked Handled, so nothing can be typed into the list.
        If KeyAscii = System.Windows.Forms.Keys.Enter Then
            SendKeysNew("{tab}", False)
        Else
            KeyAscii = 0
        End If
        GoTo EventExitSub

ErrHandler: 'ERR10M_IGNORE_QC
        msglog(Err.Description & Space(10) & "lstDuedate_KeyPress", False, True)
' The error path also falls through to this label, so the key is written back and suppressed even
' after an error.
EventExitSub:
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Works only in fullmode. Indexes 0 to 4 act as Alt+S, H, B, C and O, and focus goes to the
    ''' grid first so the key procedure runs with the grid active.
    ''' </summary>
    Private Sub lblAlt_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblalt.Click
        Dim Index As Integer = lblalt.GetIndex(eventSender)
        On Error GoTo ErrHandler
        If fullmode Then
            If avoiduser_action("lblAlt_Click") Then Exit Sub
            msfg1.Focus()
            Select Case Index
                Case 0
                    proc_stack = proc_stack & ">az"
                    frmmain_KeyDown_proc(Me, New System.Windows.Forms.KeyEventArgs(Keys.S Or Keys.Alt))
                Case 1
                    proc_stack = proc_stack & ">ba"
                    frmmain_KeyDown_proc(Me, New System.Windows.Forms.KeyEventArgs(Keys.H Or Keys.Alt))
                Case 2
                    proc_stack = proc_stack & ">bb"
                    frmmain_KeyDown_proc(Me, New System.Windows.Forms.KeyEventArgs(Keys.B Or Keys.Alt))
                Case 3
                    proc_stack = proc_stack & ">bc"
                    frmmain_KeyDown_proc(Me, New System.Windows.Forms.KeyEventArgs(Keys.C Or Keys.Alt))
                Case 4
                    proc_stack = proc_stack & ">bd"
                    frmmain_KeyDown_proc(Me, New System.Windows.Forms.KeyEventArgs(Keys.O Or Keys.Alt))
            End Select
        End If
        Exit Sub
ErrHandler: 'ERR10M_IGNORE_QC
        msglog(Err.Description & Space(10) & "lblalt_Click", False, True)
    End Sub
    ''' <summary>
    ''' Indexes 0 to 4 act as Ctrl+N, O, S, P and W through the form's key procedure, whatever the
    ''' mode.
    ''' </summary>
    Private Sub lblct_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblct.Click
        Dim Index As Integer = lblct.GetIndex(eventSender)
        On Error GoTo ErrHandler
        If avoiduser_action("lblct_Click") Then Exit Sub
        Select Case Index
            Case 0
                proc_stack = proc_stack & ">be"
                frmmain_KeyDown_proc(Me, New System.Windows.Forms.KeyEventArgs(Keys.N Or Keys.Control))
            Case 1
                proc_stack = proc_stack & ">bf"
                frmmain_KeyDown_proc(Me, New System.Windows.Forms.KeyEventArgs(Keys.O Or Keys.Control))
            Case 2
                proc_stack = proc_stack & ">bg"
                frmmain_KeyDown_proc(Me, New System.Windows.Forms.KeyEventArgs(Keys.S Or Keys.Control))
            Case 3
                proc_stack = proc_stack & ">bh"
                frmmain_KeyDown_proc(Me, New System.Windows.Forms.KeyEventArgs(Keys.P Or Keys.Control))
            Case 4
                proc_stack = proc_stack & ">bi"
                frmmain_KeyDown_proc(Me, New System.Windows.Forms.KeyEventArgs(Keys.W Or Keys.Control))
            Case 5
                ' Indexes 5 and 6 send Ctrl+Up or Ctrl+Down through SendKeys in fullmode only.
                ' Those keys go to whichever control has focus, since no focus change is made
                ' here.
                If fullmode Then SendKeys.Send("^{UP}")
            Case 6
                If fullmode Then SendKeys.Send("^{DOWN}")
        End Select
        Exit Sub
ErrHandler: 'ERR10M_IGNORE_QC
        msglog(Err.Description & Space(10) & "lblct_Click", False, True)
    End Sub

    ''' <summary>
    ''' Maps each hot-key label to its function key. F2, F4 and F11 go to the grid procedure in
    ''' fullmode, and F6, F9 and F5 go to the form procedure in any mode.
    ''' </summary>
    Private Sub lblhot_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblhot.Click
        Dim Index As Integer = lblhot.GetIndex(eventSender)
        On Error GoTo ErrHandler
        If avoiduser_action("lblhot_Click") Then Exit Sub
        Dim tmp As Integer, tmp1 As Integer
        Select Case Index
            Case 0
                mnuhelptopic_Click()
            Case 1
                If fullmode Then MSFG1_KeyDownEvent_proc(msfg1, New AxwingridCAERPV1.__wingrid_KeyDownEvent(System.Windows.Forms.Keys.F2, 0))
            Case 2
                mnusubtools_Click_event("ADD_TO_LIST")
            Case 3

                If fullmode Then
                    MSFG1_KeyDownEvent_proc(msfg1, New AxwingridCAERPV1.__wingrid_KeyDownEvent(System.Windows.Forms.Keys.F4, 0))
                Else
                    ' Outside fullmode, F4 is forwarded only when the active control is a TextBox
                    ' whose name matches "_txtname_" with its index, and then it goes to the
                    ' matching txtname item.
                    If TypeOf Me.ActiveControl Is System.Windows.Forms.TextBox Then
                        tmp = GetTxtIndex(Me.ActiveControl, "", "")
                        If (CheckISActiveControl(Me, "TextBox", "_txtname_" & tmp, -1)) Then
                            txtname_KeyDown(txtname.Item(GetTxtIndex(Me.ActiveControl, "", "")), New System.Windows.Forms.KeyEventArgs(System.Windows.Forms.Keys.F4)) 'to display help for individual for basic data form
                        End If
                    End If
                End If
            Case 4
                frmmain_KeyDown_proc(Me, New System.Windows.Forms.KeyEventArgs(Keys.F6))
            Case 5
                frmmain_KeyDown_proc(Me, New System.Windows.Forms.KeyEventArgs(Keys.F9))
            Case 6
                frmmain_KeyDown_proc(Me, New System.Windows.Forms.KeyEventArgs(Keys.F5))
            Case 7
                If fullmode Then
                    proc_stack = proc_stack & ">bo"
                    MSFG1_KeyDownEvent_proc(msfg1, New AxwingridCAERPV1.__wingrid_KeyDownEvent(System.Windows.Forms.Keys.F11, 0))
                End If
            Case Else
        End Select
        Exit Sub
ErrHandler: 'ERR10M_IGNORE_QC
        msglog(Err.Description & Space(10) & "lblhot_Click", False, True)
    End Sub

    Public Sub mnublkforms_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnublkforms.Click
        Dim tmpstr, stringhandle As String
        On Error GoTo ErrHandler
        stringhandle = "Open"
        tmpstr = "http://software.example/blankforms.htm"
        ' Hands the address to the shell's default handler with the "Open" verb and show command
        ' 1, normal window.
        ShellExecute(Me.Handle.ToInt32, stringhandle, tmpstr, "", "", 1)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "mnublkforms_Click", False, True)
    End Sub


    Public Sub mnucalculator_Click()
        'Purpose:To invoke calculator
        On Error GoTo ErrHandler

        ' Starts the system calculator maximized with focus. If it cannot be started, the raised
        ' error is logged.
        Call Shell("calc", AppWinStyle.MaximizedFocus)

        Exit Sub
ErrHandler: 'ERR10M_IGNORE_QC
        msglog(Err.Description & Space(10) & "mnucalculator_Click", False, True)
    End Sub
    Public Sub mnuchalan00211_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuchalan00211.Click
        On Error GoTo ErrHandler
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "mnuchalan00211_Click", False, True)
    End Sub

End Class
