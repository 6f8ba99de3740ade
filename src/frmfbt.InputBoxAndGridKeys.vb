' Routes keyboard, mouse, focus and text events from the floating input box and the two grids to
' shared handlers. The text box handlers send events to the child grid msfg_fbt when it is visible
' and to the main grid msfg1 otherwise. The file also closes the child grid back into msfg1, and
' closes the form back to the main window. Closing commits pending input, reprocesses formulas,
' validates, and copies rows to the target grid. While the child grid is open, backtomainwindow
' only closes that child level.
Option Strict Off
Option Explicit On

Imports System.Xml.Schema
Imports System.Windows.Forms
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6.Support
Partial Friend Class frmfbt
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Tab is routed through the same keypress routine as typed characters. IsInputKey is first set
    ''' False so Tab keeps its normal focus move, and it is set True only if the routine consumes
    ''' the key.
    ''' </summary>
    Private Sub txtinput_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles txtinput.PreviewKeyDown
        Try
            Dim Cancel As Integer
            With e
                If .KeyData = Keys.Tab Then
                    e.IsInputKey = False
                    ' Keys.Tab is 9, the same as the ASCII tab character, so the keypress routine
                    ' sees it exactly as a typed tab.
                    Cancel = CInt(.KeyData)
                    If msfg_fbt.Visible = False Then
                        textbox_KeyPress_event(Cancel, Me, msfg1, txtinput)
                    Else
                        textbox_KeyPress_event(Cancel, Me, msfg_fbt, txtinput)
                    End If
                    ' A zero left in Cancel means the shared routine handled Tab, so the text box
                    ' keeps it instead of moving focus.
                    If Cancel = 0 Then
                        e.IsInputKey = True
                    End If
                End If
            End With

        Catch ex As Exception
            ' Errors are only logged with the handler name and are not rethrown, so the key event
            ' still completes.
            Dim MyMsgStr = Err.Description & Space(10) & "txtinput_PreviewKeyDown"
            MsgLog(MyMsgStr)
        End Try
    End Sub
    Private Sub txtinput_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtinput.TextChanged
        On Error GoTo ErrHandler
        ' Text changes made while the form is being set up are ignored, so grid logic does not run
        ' on half-built controls.
        If IsInitializing Then Exit Sub
        If msfg_fbt.Visible = False Then
            textbox_Change_event(msfg1, txtinput, Me)
        Else
            textbox_Change_event(msfg_fbt, txtinput, Me)
        End If
        Exit Sub
ErrHandler: 
		msglog(Err.Description & Space(10) & "txtinput_Change")
	End Sub
    Private Sub txtinput_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtinput.Click
        On Error GoTo ErrHandler
        If msfg_fbt.Visible = False Then
            textbox_click_event(msfg1, txtinput)
        Else
            textbox_click_event(msfg_fbt, txtinput)
        End If
        Exit Sub
ErrHandler: 
		msglog(Err.Description & Space(10) & "txtinput_Click")
	End Sub
    Private Sub txtinput_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtinput.DoubleClick
        On Error GoTo ErrHandler
        ' A double click opens the child grid only when it is not already open, so one click
        ' cannot nest a second child level.
        If inchildwindow = False Then gotochildsubwindow(msfg1, msfg_fbt)
        Exit Sub
ErrHandler: 
		msglog(Err.Description & Space(10) & "txtinput_DblClick")
	End Sub
    Private Sub txtinput_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtinput.Enter
        On Error GoTo ErrHandler
        ' Places the caret after the existing text when the box gains focus.
        txtinput.SelectionStart = Len(txtinput.Text)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "txtinput_GotFocus")
    End Sub
    Private Sub txtinput_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtinput.KeyPress
        ' The key is read before the error handler is armed, so the write-back at EventExitSub
        ' always has a value.
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        On Error GoTo ErrHandler
        If msfg_fbt.Visible = False Then
            textbox_KeyPress_event(KeyAscii, Me, msfg1, txtinput)
        Else
            textbox_KeyPress_event(KeyAscii, Me, msfg_fbt, txtinput)
        End If
        GoTo EventExitSub
ErrHandler: 
		msglog(Err.Description & Space(10) & "txtinput_KeyPress")
' This is reached after success and after a logged error alike, so KeyChar is always set from the
' current KeyAscii. A value of 0 marks the key handled so the text box drops it.
EventExitSub: 
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
    Private Sub msfg1_MouseDownEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_MouseDownEvent) Handles msfg1.MouseDownEvent
        On Error GoTo ErrHandler
        grid_mousedown_event(eventArgs.button, eventArgs.shift, eventArgs.x, eventArgs.y, Me, msfg1, txtinput)
        Exit Sub
ErrHandler: 
		msglog(Err.Description & Space(10) & "MSFg1_MouseDown")
	End Sub
    Private Sub msfg_fbt_MouseDownEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_MouseDownEvent) Handles msfg_fbt.MouseDownEvent
        On Error GoTo ErrHandler
        grid_mousedown_event(eventArgs.button, eventArgs.shift, eventArgs.x, eventArgs.y, Me, msfg_fbt, txtinput)
        Exit Sub
ErrHandler: 
		msglog(Err.Description & Space(10) & "MSFg_fbt_MouseDown")
	End Sub
    Private Sub msfg1_KeyPressEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_KeyPressEvent) Handles msfg1.KeyPressEvent
        On Error GoTo ErrHandler
        ' FormKeyPressEvent runs first. If it hides the form, grid processing is skipped; the
        ' child grid handler below does not make this check.
        FormKeyPressEvent(eventArgs.keyAscii)

        If Not Me.Visible = True Then
            Exit Sub
        End If

        grid_keypress_event(msfg1, eventArgs.keyAscii, Me, txtinput)
        Exit Sub
ErrHandler: 
		msglog(Err.Description & Space(10) & "msfg1_KeyPress")
	End Sub
    Private Sub msfg_fbt_KeyPressEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_KeyPressEvent) Handles msfg_fbt.KeyPressEvent
        On Error GoTo ErrHandler

        FormKeyPressEvent(eventArgs.keyAscii)
        grid_keypress_event(msfg_fbt, eventArgs.keyAscii, Me, txtinput)
        Exit Sub
ErrHandler: 
		msglog(Err.Description & Space(10) & "msfg_fbt_KeyPress")
	End Sub
    Private Sub txtinput_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtinput.KeyDown
        Dim KeyCode As Integer = eventArgs.KeyCode
        ' Modifier bits sit above the low 16 bits of KeyData, so integer division gives Shift=1,
        ' Control=2 and Alt=4. For example, Ctrl+Shift+X is &H30000 plus the key code, which gives
        ' 3.
        Dim Shift As Integer = eventArgs.KeyData \ &H10000
        On Error GoTo ErrHandler
        If msfg_fbt.Visible = False Then
            textbox_KeyDown_event(KeyCode, Shift, Me, msfg1, txtinput)
        Else
            textbox_KeyDown_event(KeyCode, Shift, Me, msfg_fbt, txtinput)
        End If
        ' When KeyCode is 0 after the shared handler, the following KeyPress is suppressed so the
        ' key is not processed twice.
        If KeyCode = 0 Then eventArgs.SuppressKeyPress = True
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "txtinput_KeyDown")
    End Sub
    ''' <summary>
    ''' Public because backtosubwindow calls it directly to commit whatever is in the input box
    ''' before the child grid closes.
    ''' </summary>
    Public Sub txtinput_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtinput.Leave
        On Error GoTo ErrHandler
        If msfg_fbt.Visible = False Then
            textbox_LostFocus_event(msfg1, txtinput, Me)
        Else
            textbox_LostFocus_event(msfg_fbt, txtinput, Me)
        End If
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "txtinput_LostFocus")
    End Sub
    Private Sub txtinput_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles txtinput.MouseDown
        ' MouseButtons values divided by &H100000 give Left=1, Right=2 and Middle=4. Coordinates
        ' are converted to twips below, matching the units passed to the shared handler.
        Dim Button As Integer = eventArgs.Button \ &H100000
        Dim Shift As Integer = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)
        On Error GoTo ErrHandler
        If msfg_fbt.Visible = False Then
            textbox_mousedown_event(Button, Shift, X, Y, Me, msfg1, txtinput)
        Else
            textbox_mousedown_event(Button, Shift, X, Y, Me, msfg_fbt, txtinput)
        End If
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "txtinput_MouseDown")
    End Sub
    ''' <summary>
    ''' Returns True only when the form has been hidden back to the main window. If the child grid
    ''' is visible, only backtosubwindow runs and the form stays open.
    ''' </summary>
    Function backtomainwindow(Optional ByRef canprint As Boolean = False) As Boolean
        On Error GoTo ErrHandler
        Dim Msg As String
        Dim useacctcode, blnret As Boolean
        Dim result As Boolean
        ' Whether the salary item list is showing is captured before any control is hidden, and
        ' passed on to subtomainisok.
        If Me.lstsalaryitems.Visible = True Then
            useacctcode = True
        Else
            useacctcode = False
        End If
        If msfg_fbt.Visible = True Then
            result = backtosubwindow(canprint)
            If result = False Then
                backtomainwindow = False
                Exit Function
            End If
            Exit Function
        End If
        If dataentered = False Then
            ' With no data entered and no "$%DS$%" marker in header cell (0,27), the form is
            ' discarded without validation. Its subwindow entry is deleted and its array grid in
            ' frmmain is unloaded.
            If InStr(1, Trim(msfg1.get_TextMatrix(0, 27)), "$%DS$%") = 0 Then
                SetMainCaption()
                FormHide = True
                Me.Hide()
                deletesubwindow(frmArrayIndex, Me)
                Call frmmain.MSFGsw.Unload(frmArrayIndex)
                ' A value of -1 in prev_frmArrayIndex means there is no earlier form to return to,
                ' so the index is left unchanged.
                If prev_frmArrayIndex <> -1 Then frmArrayIndex = prev_frmArrayIndex
                cur_frmArrayIndex = -1
                backtomainwindow = True
                Exit Function
            End If
        End If
        ' A failed check leaves the form open and returns False, so none of the copy steps below
        ' run.
        If subtomainisok(msfg1, txtinput, Me, useacctcode) = False Then
            backtomainwindow = False
            Exit Function
        End If
        makeinvisible()
        removeblankrow(msfg1, False, False)
        ' Redraw is turned off for formula processing and then set back to its previous value, not
        ' forced on. A caller that had already disabled it keeps it disabled.
        blnret = msfg1.Redraw
        msfg1.Redraw = False
        processformula(msfg1, rowsel)
        msfg1.Redraw = blnret
        ' The main window position saved in rowselmain/colselmain is restored before
        ' subwindowtomain, which receives rowsel and colsel.
        rowsel = rowselmain
        colsel = colselmain
        Msg = subwindowtomain(frmmain.msfg1, msfg1, rowsel, colsel)
        If Msg <> "" Then
            ' Any message from subwindowtomain needs a "YES" reply to continue. With a nonzero
            ' importall, the close continues whatever the reply.
            If displaymessage(Msg) <> "YES" Then
                If importall = 0 Then
                    rowsel = 0
                    msfg1.Focus()
                    backtomainwindow = False
                    Exit Function
                End If
            End If
        End If
        SetMainCaption()
        FormHide = True
        Me.Hide()

        ' Grid contents must be written into MSFGsw at the current frmArrayIndex before that index
        ' is switched to the previous form below.
        SalGrid_to_ArrayGrid(msfg1, frmmain.MSFGsw(frmArrayIndex))

        If prev_frmArrayIndex <> -1 Then frmArrayIndex = prev_frmArrayIndex
        cur_frmArrayIndex = -1
        backtomainwindow = True
        canprint = True
        Exit Function
ErrHandler: 
		msglog(Err.Description & Space(10) & "backtomainwindow")
	End Function
	''' <summary>
	''' Closes the child grid, validates it, merges it into msfg1, and re-enables the main controls.
	''' Returns True on success and False when validation or the user's reply stops the close.
	''' </summary>
	Private Function backtosubwindow(Optional ByRef canprint As Boolean = False, Optional ByVal bFromErr_reValid As Boolean = False) As Boolean
        On Error GoTo errhand
        Dim i As Integer
        Dim lastrow As Integer
        Dim fstBLK As Integer
        Dim useacctcode As Boolean
        Dim Msg As String
        Dim bitemised As Boolean
        Dim bisredraw As Boolean
        Dim gblnMasterForm As Boolean
        Pic_Note.Tag = ""
        lbl_Note.Visible = False
        Pic_Note.Visible = False
        backtosubwindow = False
        Me.pictooltip.Visible = False
        Me.lbltooltip.Visible = False
        PicJson.Visible = False
        picEreturn.Visible = False
        ' rowsel is set to 0 during formula processing, so the current row is saved here and
        ' restored afterward.
        Dim currentRow As Integer = rowsel
        If rowsel < msfg_fbt.Rows Then msfg_fbt.Row = rowsel
        If Me.lstsalaryitems.Visible = True Then
            useacctcode = True
        Else
            useacctcode = False
        End If
        Me.lstsalaryitems.Visible = False
        ' Calling the Leave handler directly commits text still in the input box to the grid
        ' before formulas and validation run.
        If txtinput.Visible = True Then
            dontgolostfocus = False
            Call txtinput_Leave(txtinput, New System.EventArgs())
        End If
        rowsel = 0
        bisredraw = msfg_fbt.Redraw
        msfg_fbt.Redraw = False
        processformula(msfg_fbt, rowsel)
        GST_AllSameGranularityRows_ProcessFormula(msfg_fbt, rowsel, True, 0, "")
        msfg_fbt.Redraw = bisredraw

        rowsel = currentRow
        If rowsel < msfg_fbt.Rows Then msfg_fbt.Row = rowsel
        ' An untouched child grid without the marker is dropped through common_del_child and focus
        ' returns to msfg1. Otherwise dataentered is set, so backtomainwindow later validates the
        ' whole form.
        If dataenteredinchildgrid = False Then
            If InStr(1, Trim(msfg_fbt.get_TextMatrix(0, 27)), "$%DS$%") = 0 Then
                If GST_Software = 1 Then
                    If UnlockWithMsg(Me, 0, True, gblnMasterForm) = False Then
                        If gblnMasterForm = True Then
                            lockform(Me, False)
                        End If
                    End If
                End If
                common_del_child(bFromErr_reValid)
                backtosubwindow = True
                SetBackFocus(msfg1)
                frmerrmax.Visible = False
                Fraerr.Visible = False
                Exit Function
            Else
                dataentered = True
            End If
        Else
            dataentered = True
        End If
        If subtomainisok(msfg_fbt, txtinput, Me, useacctcode) = False Then
            backtosubwindow = False
            Exit Function
        End If
        makeinvisible()
        removeblankrow(msfg_fbt, False, False)

        processformula(msfg_fbt, rowsel)

        rowsel = rowselsub
        colsel = colselsub
        ' The child grid is the source and msfg1 the target here, unlike backtomainwindow, which
        ' writes into frmmain.msfg1.
        Msg = subwindowtomain(msfg1, msfg_fbt, rowsel, colsel)
        If Msg <> "" Then
            If displaymessage(Msg) <> "YES" Then
                If importall = 0 Then
                    rowsel = 0
                    msfg_fbt.Focus()
                    backtosubwindow = False
                    Exit Function
                End If
            End If
        End If
        'GST
        If GST_Software = 1 Then
            checkForEmptyRows(msfg_fbt, False)
            'reset the Status of row if is Reconciled or not
            If Not (importall = 11) And Not (importall = 12) And Not flgExcelImport = 2 Then
                ' The RECONCILE_BTN setting is read from the special-string text in header cell
                ' (0,27) and compared case-insensitively with "YES".
                If UCase(Trim(getSpaceColSpecialStringValues(Trim(msfg_fbt.get_TextMatrix(0, 27)), "RECONCILE_BTN"))) = "YES" Then
                    GST_ReconcileRows_New(msfg_fbt, , , , PBExportDesign)
                Else
                    RemoveFilter(msfg_fbt, True)
                End If
            End If
            'reset sort indicator which removes Sort symbol from header.
            If Not (importall = 11) And Not (importall = 12) And Not flgExcelImport = 2 Then
                RemoveSort(msfg_fbt)
            End If
        End If

        ' Once the child grid is hidden, the main grid, toolbars, exit picture and option buttons
        ' are enabled again.
        msfg_fbt.Visible = False
        fradummy.Visible = False
        setborder4activecell(msfg_fbt, True)
        msfg1.Enabled = True
        Toolbar1.Enabled = True
        Toolbar2.Enabled = True
        Toolbar3.Enabled = True
        Toolbar4.Enabled = True
        Picexit.Enabled = True
        Frame1.Enabled = True
        optconsolidated.Enabled = True
        optindustry.Enabled = True
        ' The pending sublist query is reopened with errors ignored inside this block, then the
        ' handler is re-armed. The query text is cleared so it is not reopened on a later close.
        If strOpenSublist <> "" Then
            On Error Resume Next
            If rssublist.State = ADODB.ObjectStateEnum.adStateOpen Then rssublist.Close()
            rssublist.Open(strOpenSublist, con, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CommandTypeEnum.adCmdText)
            On Error GoTo errhand
            strOpenSublist = ""
        End If
        removecombopic(msfg_fbt)
        Call flags_reset(msfg1)

        'GST
        If GST_Software = 1 Then
            If UnlockWithMsg(Me, 0, True, gblnMasterForm) = False Then
                If gblnMasterForm = True Then
                    lockform(Me, False)
                End If
            End If
        End If

        inchildwindow = False
        modTB.ClearUndoGrid(Me)
        lbl_Note.Tag = ""
        dataenteredinchildgrid = False
        bitemised = msfg1.Redraw
        msfg1.Redraw = False
        ' Child rows are appended to msfg1 with zero height. Column 0 carries msfg_fbt.Tag, and
        ' columns from 1 on are copied. For example, with 20 main rows and 5 child rows, rows 20
        ' to 24 receive child rows 0 to 4, including the child header row.
        lastrow = msfg1.Rows
        msfg1.Rows = msfg1.Rows + msfg_fbt.Rows
        For i = 0 To msfg_fbt.Rows - 1
            msfg1.set_TextMatrix(lastrow, 0, msfg_fbt.Tag)
            For fstBLK = 1 To msfg_fbt.Cols - 1
                msfg1.set_TextMatrix(lastrow, fstBLK, msfg_fbt.get_TextMatrix(i, fstBLK))
            Next fstBLK
            msfg1.set_RowHeight(lastrow, 0)
            lastrow = lastrow + 1
        Next i
        msfg1.Redraw = bitemised
        bisredraw = msfg1.Redraw
        msfg1.Redraw = False
        processformula(msfg1, rowsel)
        msfg1.Redraw = bisredraw
        ' When colsel is greater than 2, the input box is placed on the current cell; otherwise
        ' nextinputbox chooses the next input position.
        If colsel > 2 Then
            placetxtinput(msfg1, txtinput, rowsel, colsel)
        Else
            nextinputbox(msfg1, txtinput, rowsel, colsel)
        End If
        backtosubwindow = True
        canprint = True
        SetBackFocus(msfg1)

        'GST
        If GST_Software = 1 Then
            ' A revalidation caller passes bFromErr_reValid so the error check is not triggered
            ' again from inside itself. Otherwise, for xml_err_view 1 or 16 with a "|" in
            ' ErrWindowNme, the first Toolbar3 button is run.
            If Not bFromErr_reValid Then
                If (xml_err_view = 1) Or (xml_err_view = 16) Then
                    If InStr(1, ErrWindowNme, "|") > 0 Then
                        Fraerr.Visible = False
                        frmerrmax.Visible = False
                        Toolbar3_ButtonClick(Toolbar3.Items(0), New System.EventArgs())
                    End If
                End If
            End If
        End If

        Exit Function
' On error, msfg1 is made visible and the function returns whatever value was last assigned before
' the failure.
errhand:
        msfg1.Visible = True
        msglog(Err.Description & Space(10) & "backtosubwindow")
    End Function
End Class
