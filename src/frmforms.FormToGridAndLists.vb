' Handles closing of the data-entry form, copies the form's entry grids into a shared export grid,
' and manages the salary-items pick list and its keyboard hand-off to the input box. On close, the
' form-specific query-unload step decides whether the close goes ahead. If it does, the handler
' records the scroll position, hides the form, recalculates formulas and due dates, and settles
' how revised, updated or rectified returns are saved, then resets the shared global flags.
' form1_to_grid moves rows column by column from every MSFGform1 grid into MDIItax.MSFGFRM1, and
' only within the columns that target grid already has. The list's key handlers send typed
' characters back to txtinput, and Enter is turned into a synthetic left click that chooses the
' highlighted item.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.Runtime.InteropServices

Partial Friend Class frmforms
    Inherits System.Windows.Forms.Form

    Private Sub frmforms_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Cancel starts as the incoming value. Whatever value it holds at the end, including after
        ' an error, is written back to eventArgs, so it alone decides whether the form stays open.
        Dim Cancel As Boolean = eventArgs.Cancel
        Dim UnloadMode As System.Windows.Forms.CloseReason = eventArgs.CloseReason
        Dim oldheader As String = ""
        Dim msgtoreturn As String = ""
        Dim CloseFormInCode As Boolean = False
        Dim resp As Byte

        On Error GoTo ErrHand

        ' The global flag is cleared at once so it affects only this one close; the local copy
        ' lets the error handler clear it again.
        If form_closed_in_code Then
            CloseFormInCode = True
            form_closed_in_code = False
        End If

        ' The value of Cancel after this call is what decides whether all of the unload work below
        ' runs.
        form_queryunload_event(Cancel, UnloadMode, 0)

        If Cancel = False Then

            ' Adds one "#name$value|" entry per close. For example, closing form ABC while
            ' scrolled to 12 appends "#ABC$12|".
            DataEntry_ScrollPos = DataEntry_ScrollPos & "#" & frmforms_form_name & "$" & VScroll1.Value & "|"

            SetMainCaption()

            If UCase(frmforms_form_name) <> "FORM3CD" Then
                ' The Mod 15 test relies on xml_err_view being rounded down to a multiple of 15
                ' near the end of this handler. With 37, for instance, the rounding gives 30, so
                ' this prompt can appear on the next close.
                If frmformsCloseFor = 0 And xml_err_view Mod 15 = 0 And islocked = False And importall = 0 And fromExportBtn = 0 And ShowEnterDetailsMsg = 0 Then
                    msgtoreturn = ShowMsgToSelect_BusProf_Head(MDIItax.MSFGFRM1(1))
                End If
            End If

            ' The form is hidden before the heavy processing below, so the main window repaints
            ' straight away.
            Me.Visible = False
            frmmain.Refresh()
            CurActiveForm = ""
            specialFBT_flag = 0
            totalsubwindowcolumns = 5
            If rssublist.State = ADODB.ObjectStateEnum.adStateOpen Then
                rssublist.Close()
            End If
            cleargrid(MDIItax.MSFG_TMP_Forms)
            MDIItax.MSFG_TMP_Forms.Tag = ""

            ' For a revised or updated return with Old_Is_Original set, unlocking depends only on
            ' defaultfillingdate. Otherwise it depends on the user answering Yes to message "12",
            ' which is shown only when CurrentDateTickMsg is set.
            If (frmmain.msfg1.TextMatrix(2, 3) = "Revised" Or frmmain.msfg1.TextMatrix(2, 3) = "Updated Return") And Old_Is_Original Then
                If defaultfillingdate = True Then
                    UnlockedTheForm = 2
                End If
            Else
                If CurrentDateTickMsg = True Then
                    If MsgWelrezo("12", "", "", "") = MsgBoxResult.Yes Then
                        UnlockedTheForm = 2
                    End If
                End If
            End If
            ' Reset on every path, so the date prompt does not carry over to the next close.
            CurrentDateTickMsg = False

            ' Any nonzero value counts as True here. The value 2 set above is the one that
            ' triggers the reprocessing.
            If UnlockedTheForm Then
                ProcessAfterUnlocking(False)
            End If

            If Not IsConvertorImport() Then
                ' Processformula_calledproc tells processformula which routine called it. It is
                ' cleared straight after so later calls are not tagged with this caller.
                Processformula_calledproc = "frmforms_QueryUnload"
                processformula(frmmain.msfg1, 20, False, False, False, False, False, False, "", 0)
                Processformula_calledproc = ""
            End If
            ' Due-date processing runs when the return-type text and Old_Is_Original agree:
            ' revised or updated together with Old_Is_Original, or neither of the two. The mixed
            ' cases skip it.
            If (frmmain.msfg1.TextMatrix(2, 3) = "Revised" Or frmmain.msfg1.TextMatrix(2, 3) = "Updated Return") And Old_Is_Original Then
                duedate_related_process_fromula(frmmain.msfg1, True)
            Else
                If frmmain.msfg1.TextMatrix(2, 3) <> "Revised" And frmmain.msfg1.TextMatrix(2, 3) <> "Updated Return" And Old_Is_Original = False Then
                    duedate_related_process_fromula(frmmain.msfg1, True)
                End If
            End If


            ' This case covers a revised or updated return that was opened and left unedited. Its
            ' finalise identity and row 2, column 19 of the main grid are cleared before the save
            ' decision.
            If (frmmain.msfg1.TextMatrix(2, 3) = "Revised" Or frmmain.msfg1.TextMatrix(2, 3) = "Updated Return") And Old_Is_Original = True And Not curfile = "" Then 'loaded rev without edit

                frmmain.DeleteFinaliseIdentity(False, False)
                setflags_forfile_edit(False)

                frmmain.msfg1.TextMatrix(2, 19) = ""

                ' Before 2022 the user is asked whether to save as a new file. From 2022 on, a
                ' separate file labelled with the return type is saved, unless a new file was
                ' started from the menu.
                If ay_First_part < 2022 Then
                    If frmmain.msfg1.TextMatrix(2, 3) = "Revised" Then
                        resp = MsgWelrezo("295", "", "", "")
                    Else
                        resp = MsgWelrezo("2551", "", "", "")
                    End If
                    If resp = MsgBoxResult.Yes Then

                        ' -120 marks that no file number is open. The handle is closed and the
                        ' marker restored before curfile is cleared and the save dialog is shown.
                        If openfnumber <> -120 Then
                            FileClose(openfnumber)
                            openfnumber = -120
                        End If

                        curfile = ""
                        setflags_forfile_edit(False)
                        frmmain.saveselect(False, "", "", False)

                    End If
                Else
                    If Newfileonmenuclick = 0 Then
                        If frmmain.msfg1.TextMatrix(2, 3) = "Updated Return" Then
                            saveseparatefile("Updated return")
                        Else
                            saveseparatefile("Revised")
                        End If

                    Else
                        setflags_forfile_edit(False)
                        frmmain.saveselect(False, "", "", False)
                    End If
                End If
                frmmain.Toolbar.Item(0).Items(toolbar_index(frmmain.Toolbar.Item(0), "ERETUPLOAD")).Visible = False
            Else
                ' The rectified-return path applies only from 2015. Value 1 maps to "Rectified"
                ' and value 2 to "Defect rectified"; any other positive value passes an empty
                ' header to saveseparatefile.
                If ay_First_part >= 2015 Then
                    If ForRectifiedReturn > 0 Then
                        If ay_First_part < 2022 Then
                            If (ForRectifiedReturn = 1) Then
                                resp = MsgWelrezo("630", "", "", "")
                            Else
                                resp = MsgWelrezo("1068", "", "", "")
                            End If
                            If resp = MsgBoxResult.Yes Then
                                If openfnumber <> -120 Then
                                    FileClose(openfnumber)
                                    openfnumber = -120
                                End If
                                curfile = ""
                                setflags_forfile_edit(False)
                                frmmain.saveselect(False, "", "", False)
                            End If

                        Else
                            If Newfileonmenuclick = 0 Then

                                If (ForRectifiedReturn = 1) Then
                                    oldheader = "Rectified"
                                Else
                                    If (ForRectifiedReturn = 2) Then
                                        oldheader = "Defect rectified"
                                    End If
                                End If
                                saveseparatefile(oldheader)
                            Else
                                setflags_forfile_edit(False)
                                frmmain.saveselect(False, "", "", False)
                            End If
                        End If
                        ereturnsatge_icons_hide()

                    End If
                End If
            End If
            ForRectifiedReturn = 0 '' must be set 0 after finalise the return or uploading 
            ref_table_name = ""
            If b3CDOpenForVersionConv <> 1 Then

                ' Integer division drops the remainder, so 37 becomes 15 * 2 = 30. This keeps the
                ' Mod 15 check at the top of the handler true afterwards.
                xml_err_view = 15 * (xml_err_view \ 15)

            End If
            ClearUndoGrid(Me, False, frmmain)
            If UCase(frmforms_form_name) <> "FORM3CD" Then
                ChangePaperReturnIcon(frmmain.Toolbar.Item(1), "paper.ico", "PaperComp.ico", "PAPERRETURN", False)
            End If

            ' The business-profession selection message was collected before the form was hidden,
            ' but it is acted on only after all saving and resetting is done.
            If Trim(msgtoreturn) <> "" Then
                AutoSelect_BusProf_Head(msgtoreturn)
            End If

            filetypechanged = False
            Newfileonmenuclick = 0

        Else
            'when frm cancels in forms_queryuload event and Cancel = True
            frmformsCloseFor = 0


        End If
        ' Appends a trace of the status text and a timestamp each time this handler finishes
        ' without error.
        cmbResVal = cmbResVal & " frmforms_closing: " & frmmain.cmbResStatus.Text & "," & Format(Now, "dd-MMM-yyyy hh:mm:ss tt")
        eventArgs.Cancel = Cancel
        Exit Sub
ErrHand:
        ' Errors are logged rather than raised. The close-in-code flag is still cleared, and the
        ' current Cancel value is still returned.
        msglog(Err.Description & Space(10) & "frmforms_Unload", False, True)
        If CloseFormInCode Then
            form_closed_in_code = False
        End If
        eventArgs.Cancel = Cancel
    End Sub
    Private Sub form1_to_grid()
        Dim incrementOK As Boolean
        Dim J, i As Integer
        Dim tmpstring As String
        Dim feeDeductedind, rowindex, formindex As Integer
        Dim row_from_msfgyrch As Integer
        Dim torowindex As Integer
        Dim frmformsname As String
        On Error GoTo ErrHand

        If ref_table_name = "" Then
            ' ref_table_name overrides the form name for the START/END markers, but the FORM tag
            ' and the target grid are always chosen from frmforms_form_name.
            frmformsname = frmforms_form_name
        Else
            frmformsname = ref_table_name
        End If

        incrementOK = True

        Dim objmsfg1 As AxwingridCAERPV1.Axwingrid
        If (UCase(Trim(frmforms_form_name)) = "FORM3CD") Then
            ' FORM3CD data goes to MSFGFRM1(2) and every other form goes to MSFGFRM1(1). The batch
            ' key written to the main grid follows the same split.
            objmsfg1 = MDIItax.MSFGFRM1(2)
        Else
            objmsfg1 = MDIItax.MSFGFRM1(1)
        End If
        If incrementOK = False Then
            feeDeductedind = 0
            For rowindex = MDIItax.MSFGYRCH.Rows - 1 To 0 Step -1
                If MDIItax.MSFGYRCH.TextMatrix(rowindex, 0) = "END " & UCase(frmformsname) Then
                    MDIItax.MSFGYRCH.RemoveItem(rowindex)
                    feeDeductedind = 1
                ElseIf MDIItax.MSFGYRCH.TextMatrix(rowindex, 0) = "START " & UCase(frmformsname) Then
                    If rowindex <> 0 Then
                        MDIItax.MSFGYRCH.RemoveItem(rowindex)
                    Else
                        For J = 0 To MDIItax.MSFGYRCH.Cols - 1
                            MDIItax.MSFGYRCH.TextMatrix(rowindex, J) = ""
                        Next
                    End If
                    Exit For
                ElseIf feeDeductedind = 1 Then
                    MDIItax.MSFGYRCH.RemoveItem(rowindex)
                End If
            Next

            MDIItax.MSFGYRCH.Rows = MDIItax.MSFGYRCH.Rows + 1
            MDIItax.MSFGYRCH.Cols = 35
            MDIItax.MSFGYRCH.TextMatrix(MDIItax.MSFGYRCH.Rows - 1, 0) = "START " & UCase(frmformsname)
            MDIItax.MSFGYRCH.TextMatrix(MDIItax.MSFGYRCH.Rows - 1, 1) = UCase(frmforms_form_name)
            If converterToITR = 1 Then
                MDIItax.MSFGYRCH.TextMatrix(MDIItax.MSFGYRCH.Rows - 1, 2) = "CONVERTED"
            End If
        Else
            ClearITRGrid(objmsfg1)
            ' The target grid is cleared, then tagged "#FORM$NAME|". "#ISCONVERTED$TRUE|" is added
            ' when converterToITR is positive.
            objmsfg1.Tag = "#" & "FORM" & "$" & UCase(frmforms_form_name) & "|"
            If converterToITR > 0 Then
                objmsfg1.Tag = objmsfg1.Tag & "#" & "ISCONVERTED" & "$" & "TRUE" & "|"
            End If
        End If

        If UCase(frmforms_form_name) <> "FORM3CD" Then
            frmmain.msfg1.TextMatrix(1, 7) = GetOrSetArgValue(frmmain.msfg1.TextMatrix(1, 7), "#" & "ITRBATCH" & "$", "|", "", True, batchno)
        Else
            frmmain.msfg1.TextMatrix(1, 7) = GetOrSetArgValue(frmmain.msfg1.TextMatrix(1, 7), "#" & "3CDBATCH" & "$", "|", "", True, batchno)
        End If
        ' The target's column count caps every copy below, so no column is written past what the
        ' grid already has.
        torowindex = objmsfg1.Cols
        For formindex = 0 To MSFGform1.Count - 1
            checkForEmptyRows(MSFGform1(formindex), False)
            ' Row 0 of each source grid is skipped. Each remaining row becomes one new row at the
            ' end of the target, in grid order and then row order.
            For rowindex = 1 To MSFGform1(formindex).Rows - 1
                objmsfg1.Rows = objmsfg1.Rows + 1
                row_from_msfgyrch = objmsfg1.Rows - 1
                For J = 0 To 15
                    If torowindex > J Then
                        objmsfg1.TextMatrix(row_from_msfgyrch, J) = MSFGform1(formindex).TextMatrix(rowindex, J)
                    Else
                        Exit For
                    End If
                Next

                If torowindex > 16 Then
                    ' Column 16 is always taken from row 1 of the source grid, so every copied row
                    ' from one grid carries the same value.
                    objmsfg1.TextMatrix(row_from_msfgyrch, 16) = MSFGform1(formindex).TextMatrix(1, 16)
                End If

                'columns change 
                'In version 11, column while import are changed so value of columns needs to be changed while adding new row in exportdatatask grid
                'start
                For J = 17 To 21
                    If torowindex > J Then
                        objmsfg1.TextMatrix(row_from_msfgyrch, J) = MSFGform1(formindex).TextMatrix(rowindex, J)
                    Else
                        Exit For
                    End If
                Next

                ' Target columns 22 to 34 take source columns 36 to 48. Each one is copied only if
                ' the source's column 11 or 12 text contains that column number. For J = 22, for
                ' example, source column 36 is copied when column 11 or 12 contains "36";
                ' otherwise the target cell is blanked. The test is a plain substring match.
                For J = 22 To 34
                    If torowindex > J Then
                        tmpstring = CStr(J + 14)
                        If (InStr(1, MSFGform1(formindex).TextMatrix(rowindex, 11), tmpstring) > 0) Or (InStr(1, MSFGform1(formindex).TextMatrix(rowindex, 12), tmpstring) > 0) Then
                            objmsfg1.TextMatrix(row_from_msfgyrch, J) = MSFGform1(formindex).TextMatrix(rowindex, (J + 14))
                        Else
                            objmsfg1.TextMatrix(row_from_msfgyrch, J) = ""
                        End If
                    Else
                        Exit For
                    End If
                Next
                'end
            Next
        Next
        If incrementOK = False Then
            MDIItax.MSFGYRCH.Rows = MDIItax.MSFGYRCH.Rows + 1
            MDIItax.MSFGYRCH.TextMatrix(MDIItax.MSFGYRCH.Rows - 1, 0) = "END " & UCase(frmformsname)
        End If
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "form1_to_grid", False, True)
    End Sub
    Private Sub lblkey_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lblkey.MouseDown
        ' MouseButtons.Left is &H100000, so a left click gives 1. Shift gives 1 for Shift alone,
        ' in VB6 modifier form.
        Dim Button As Integer = eventArgs.Button \ &H100000
        Dim Shift As Integer = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)
        Dim Index As Short = lblkey.GetIndex(eventSender)
        Dim c, temp As Integer
        On Error GoTo ErrHand
        If Button = 1 Then
            If Index = 0 Then
                VScroll1.Value = 0
            Else
                temp = 0
                ' The label's Tag is the index of its grid. The loop adds up the heights, in
                ' twips, of all the grids above that grid.
                For c = 0 To Val(lblkey(Index).Tag) - 1
                    temp = temp + VB6.PixelsToTwipsY(MSFGform1(c).Height)
                Next
                ' Each scroll step covers three rows. For example, grids of 1500 and 900 twips
                ' with a rowheight of 200 give Int(2400 / 600) = 4.
                temp = Int(temp / (3 * rowheight))
                ' The value is applied only if it does not pass the last reachable scroll
                ' position; otherwise the scroll bar stays where it is.
                If Not temp > VScroll1.Maximum - VScroll1.LargeChange + 1 Then
                    VScroll1.Value = temp
                End If
            End If
            ' A grid with more than three rows whose row 2, column 0 holds 1 is toggled through
            ' the fold/unfold handler when its label is clicked.
            If MSFGform1(Val(lblkey(Index).Tag)).Rows > 3 Then
                If Val(MSFGform1(Val(lblkey(Index).Tag)).TextMatrix(2, 0)) = 1 Then
                    picFoldUnfold_Click(picFoldUnfold(Val(lblkey(Index).Tag)), New System.EventArgs())
                End If
            End If
        End If

        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "lblkey_MouseDown", False, True)
    End Sub
    Private Sub lstsalaryitems_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles lstsalaryitems.KeyDown
        Dim KeyCode As Integer = eventArgs.KeyCode
        ' Integer division of KeyData by &H10000 leaves the modifier bits, so 1 means Shift with
        ' no other modifier.
        Dim Shift As Integer = eventArgs.KeyData \ &H10000

        On Error GoTo ErrHand
        If Shift = 1 Then
            If KeyCode = System.Windows.Forms.Keys.D9 Or KeyCode = System.Windows.Forms.Keys.D0 Then
                txtinput.Focus()
                txtinput.SelectionLength() = 0
                ' Shift+9 is sent as "(" and Shift+0 as ")". The braces are SendKeys syntax for a
                ' literal character.
                SendKeysNew(If(KeyCode = System.Windows.Forms.Keys.D9, "{(}", "{)}"), False)
            End If
        End If

        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "lstsalaryitems_KeyDown", False, True)
    End Sub
    Sub lstsalaryitems_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs, Optional ByVal fromtxtinput_leave As Boolean = False)
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        On Error GoTo ErrHand
        ' Escape closes the list and returns the caret to the input box. Escape is not Return, so
        ' it then goes on into the forwarding branch below.
        If KeyAscii = System.Windows.Forms.Keys.Escape Then
            lstsalaryitems.Visible = False
            If txtinput.Visible = True Then
                txtinput.Focus()
            End If
            txtinput.SelectionLength() = 0
        End If
        If KeyAscii = System.Windows.Forms.Keys.Return Then
            setflags_forfile_edit(False)
            ' Enter is turned into a synthetic left click 10 twips inside the list, so keyboard
            ' and mouse choices go through the same selection path.
            Call lstsalaryitems_MouseUp(lstsalaryitems, New System.Windows.Forms.MouseEventArgs(System.Windows.Forms.MouseButtons.Left, 0, VB6.TwipsToPixelsX(10), VB6.TwipsToPixelsY(10), 0), fromtxtinput_leave)

        Else
            If txtinput.Visible Then
                txtinput.Focus()
                txtinput.SelectionLength() = 0
                If KeyAscii <> System.Windows.Forms.Keys.Back Then
                    ' Codes 40 and 41, "(" and ")", are not forwarded here because the KeyDown
                    ' handler already sends them for Shift+9 and Shift+0.
                    If KeyAscii <> 40 And KeyAscii <> 41 Then
                        SendKeysNew(Chr(KeyAscii), False)
                    End If
                Else
                    SendKeysNew("{BS}", False)
                End If

                ' Setting KeyAscii to 0 marks the key as handled, so the list does not also act on
                ' a character that was sent to the text box.
                KeyAscii = 0
            End If
        End If

        GoTo EventExitSub
ErrHand:
        msglog(Err.Description & Space(10) & "lstsalaryitems_KeyPress", False, True)
' The error handler falls through to here, so the key result is written back even after an error.
EventExitSub:
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If

    End Sub
    Private Sub lstsalaryitems_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs, Optional ByVal fromtxtinput_leave As Boolean = False)
        Dim Button As Integer = eventArgs.Button \ &H100000
        Dim Shift As Integer = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)

        On Error GoTo ErrHand

        ' In a child window the chosen item applies to msfg_fbt. Otherwise it applies to the entry
        ' grid selected by gridid.
        If inchildwindow Then
            Call lstsalaryitems_MouseUp_event(Button, Shift, X, Y, msfg_fbt, fromtxtinput_leave)
        Else
            Call lstsalaryitems_MouseUp_event(Button, Shift, X, Y, MSFGform1(gridid), fromtxtinput_leave)
        End If


        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "lstsalaryitems_MouseUp", False, True)
    End Sub

End Class
