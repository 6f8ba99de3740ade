' Handles the income-head checkboxes and the numeric income-head combo boxes on the main form,
' plus key handling for the residential-status combo and the form. Each combo's handlers run as a
' cycle: GotFocus saves the combo's numeric value into that head's old-value field. KeyPress
' discards every typed character and turns Enter into Tab. LostFocus refills a blank combo from
' the field, sets comboselected, calls comboclick with the head's value, and writes the field back
' into the combo. The checkbox handlers call selecthead only while headalreadyselected is False,
' then reset that flag. Errors go to msglog tagged with the handler name.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6


Partial Friend Class frmmain
	Inherits System.Windows.Forms.Form

	Private Sub ChkSelfoccupied_Click()
		On Error GoTo ErrorHandler
		
		If headalreadyselected = False Then

            ' From assessment year 2020 the self-occupied combo is passed to selecthead and its
            ' result is ignored, so the edit flags are always set; earlier years pass no combo and
            ' stop on a False result.
            If ay_First_part >= 2020 Then
                selecthead(msfg1, ChkArray(1), cmbArray(6))

            Else

                If selecthead(msfg1, ChkArray(1), Nothing) = False Then
                    Exit Sub
                End If

            End If

            setflags_forfile_edit(False)
		End If
		' The flag is cleared on every completed click, so setting it True elsewhere suppresses
		' only the next selection.
		headalreadyselected = False
		Exit Sub
ErrorHandler: 
		msglog(Err.Description & "ChkSelfoccupied_Click", False, True)
	End Sub
	
	
    Private Sub chkSenior_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkSenior.CheckStateChanged

        Dim dbtu, dtto As Date
        Dim oneperc, chkp As Byte


        On Error GoTo ErrorHandler

        ' sen_flag guards against re-entry: setting CheckState below raises this event again, and
        ' with sen_flag False the nested call skips the block.
        If IsInitializing = True Then Exit Sub

        setflags_forfile_edit(False)

        If txtname(3).Text <> "" And sen_flag = True Then


            ' The year is the first four characters of txtname(2), so "2023-24" gives 31 March
            ' 2023.
            dbtu = DateSerial(Val(Mid(Trim(txtname(2).Text), 1, 4)), 3, 31)
            dtto = CDate(datevalidity(Trim(txtname(3).Text), oneperc, chkp))

            ' 780 months is 65 years, and DateDiff by month ignores the day. Against 31 Mar 2023,
            ' a date in March 1958 gives 780 and ticks the box, while June 1957 gives 777 and
            ' clears it. Math.Abs makes the order of the two dates irrelevant.
            If Math.Abs(DateDiff(Microsoft.VisualBasic.DateInterval.Month, dbtu, dtto)) >= 780 And UCase(Trim(select_status)) = "INDIVIDUAL" Then
                sen_flag = False
                chkSenior.CheckState = System.Windows.Forms.CheckState.Checked
                sen_flag = True
            Else
                sen_flag = False
                chkSenior.CheckState = System.Windows.Forms.CheckState.Unchecked
                sen_flag = True
            End If

            ' The tooltip box is sized from the auto-sized label plus 100 twips of width and 50 of
            ' height, then placed over the checkbox using the frame offsets. It is shown only when
            ' a date was entered.
            lbltooltip.Text = " You can click here only if you have not given date of birth...! "
            lbltooltip.AutoSize = True
            pictooltip.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(lbltooltip.Width) + 100)
            pictooltip.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(lbltooltip.Height) + 50)
            pictooltip.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(fraSenior.Left) + VB6.PixelsToTwipsX(chkSenior.Left))
            pictooltip.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Frame3.Top) + VB6.PixelsToTwipsY(fraSenior.Top))
            lbltooltip.Top = 0
            lbltooltip.Left = 0

            pictooltip.BackColor = lbltooltip.BackColor
            lbltooltip.Visible = True
            lbltooltip.BringToFront()
            lbltooltip.Focus()

        End If

        Exit Sub
ErrorHandler:
        msglog(Err.Description & "chkSenior_Click", False, True)
    End Sub
	
	
	Private Sub chkShortterm_Click()
        On Error GoTo ErrorHandler

        If headalreadyselected = False Then
            ' A False result exits before the edit flags are set; headalreadyselected is already
            ' False on this path.
            If selecthead(msfg1, ChkArray(7), cmbArray(5)) = False Then
                Exit Sub
            End If
            setflags_forfile_edit(False)
        End If
		headalreadyselected = False
		Exit Sub
ErrorHandler: 
		msglog(Err.Description & "chkShortterm_Click", False, True)
	End Sub
	
	
	Private Sub chkSpecialbusiness_Click()
        On Error GoTo ErrorHandler
        Dim changetor_flag As Boolean
        Dim k As Byte

        If headalreadyselected = False Then

            ' k holds the checkbox state from before selecthead runs; 0 means it was unchecked.
            k = ChkArray(3).CheckState

            If selecthead(msfg1, ChkArray(3), Nothing) = False Then
                Exit Sub
            End If
            setflags_forfile_edit(False)

            ' The grid default is applied only when no previous-year import is running.
            If PrevYearImporting = 0 Then


                ' From 2017 the default always applies. Earlier years need an individual, HUF or
                ' partnership firm status that is not non-resident.
                If ay_First_part >= 2017 Then
                    changetor_flag = True
                ElseIf UCase(Trim(lblchangestatus.Text)) = "INDIVIDUAL" Or UCase(Trim(lblchangestatus.Text)) = "HUF" Or UCase(Trim(lblchangestatus.Text)) = "PARTNERSHIP FIRM" Then

                    ' The text after the first "-" is compared, so "R-NON RESIDENT" gives "NON
                    ' RESIDENT". With no dash, InStr returns 0 and the whole text is used.
                    If UCase(Trim(Mid(cmbResStatus.Text, InStr(1, cmbResStatus.Text, "-") + 1))) <> "NON RESIDENT" Then
                        changetor_flag = True
                    End If
                End If


                If changetor_flag = True Then
                    If k = 0 Then
                        ' Only a box that was unchecked before the click writes "NO" into row 2,
                        ' column 24 of the grid.
                        msfg1.set_TextMatrix(2, 24, "NO")
                    End If
                End If

            End If
        End If

        headalreadyselected = False
        Exit Sub


ErrorHandler:
        msglog(Err.Description & "chkSpecialbusiness_Click", False, True)

    End Sub

    Private Sub cmbbusiness_GotFocus()
        On Error GoTo ErrorHandler

        ' A blank combo leaves the saved value untouched. Val keeps only the leading number, so
        ' "12abc" saves 12.
        If Trim(cmbArray(2).Text) <> "" Then
            oldvalueBusiness = Val(cmbArray(2).Text)
        End If
        Exit Sub

ErrorHandler:
        msglog(Err.Description & "cmbbusiness_GotFocus", False, True)

    End Sub

    Private Sub cmbbusiness_KeyPress(ByRef KeyAscii As Integer)
        On Error GoTo ErrorHandler
        If KeyAscii = System.Windows.Forms.Keys.Return Then
            SendKeysNew("{tab}", False)
        End If

        ' KeyAscii is cleared even for Enter, so typing never changes the combo; only list
        ' selection does.
        KeyAscii = 0

        Exit Sub

ErrorHandler:
        msglog(Err.Description & "cmbbusiness_KeyPress", False, True)

    End Sub

    Private Sub cmbbusiness_LostFocus()

        On Error GoTo ErrorHandler
        ' A cleared combo is refilled from the value saved on focus, so comboclick never receives
        ' an empty entry.
        If cmbArray(2).Text = "" Then
            cmbArray(2).Text = oldvalueBusiness
        End If
        comboselected = "BUSINESS"

        ' Business and profession both pass businesshead; the two house-property combos pass
        ' househead, and the two capital-gain combos pass capitalgainhead.
        comboclick(msfg1, cmbArray(2), oldvalueBusiness, businesshead.Value)
        ' The combo ends up showing whatever oldvalueBusiness holds once comboclick returns.
        cmbArray(2).Text = oldvalueBusiness


        Exit Sub

ErrorHandler:
        msglog(Err.Description & "cmbbusiness_LostFocus", False, True)

    End Sub

    Public Sub cmbSelfOccupied_GotFocus()
        On Error GoTo ErrorHandler

        If Trim(cmbArray(6).Text) <> "" Then
            ' Same saving step as the business combo, for the self-occupied combo at index 6.
            oldvalueSelfOccupied = Val(cmbArray(6).Text)
        End If
        Exit Sub

ErrorHandler:
        msglog(Err.Description & "cmbSelfOccupied_GotFocus", False, True)
    End Sub

    Public Sub cmbSelfOccupied_KeyPress(ByRef KeyAscii As Integer)
        On Error GoTo ErrorHandler

        If KeyAscii = System.Windows.Forms.Keys.Return Then
            SendKeysNew("{tab}", False)
        End If

        ' As with the other income-head combos, every key is discarded and Enter moves focus
        ' onward.
        KeyAscii = 0

        Exit Sub

ErrorHandler:
        msglog(Err.Description & "cmbSelfOccupied_KeyPress", False, True)


    End Sub

    Public Sub cmbSelfOccupied_LostFocus()

        On Error GoTo ErrorHandler

        If cmbArray(6).Text = "" Then
            cmbArray(6).Text = oldvalueSelfOccupied
        End If
        comboselected = "SELFOCCUPIED"
        ' The self-occupied combo shares househead with the let-out combo, and comboselected tells
        ' comboclick which of the two is active.
        comboclick(msfg1, cmbArray(6), oldvalueSelfOccupied, househead.Value)
        cmbArray(6).Text = oldvalueSelfOccupied

        Exit Sub

ErrorHandler:
        msglog(Err.Description & "cmbSelfOccupied_LostFocus", False, True)
    End Sub


    Private Sub cmbLetout_GotFocus()

        On Error GoTo ErrorHandler
        If Trim(cmbArray(1).Text) <> "" Then
            oldvalueLetout = Val(cmbArray(1).Text)
        End If
        Exit Sub

ErrorHandler:
        msglog(Err.Description & "cmbLetout_gotfocus", False, True)

    End Sub

    Private Sub cmbletout_KeyPress(ByRef KeyAscii As Integer)

        On Error GoTo ErrorHandler
        If KeyAscii = System.Windows.Forms.Keys.Return Then
            SendKeysNew("{tab}", False)
        End If

        KeyAscii = 0

        Exit Sub

ErrorHandler:
        msglog(Err.Description & "cmbletout_KeyPress", False, True)


    End Sub

    Private Sub cmbletout_LostFocus()

        On Error GoTo ErrorHandler
        If cmbArray(1).Text = "" Then
            cmbArray(1).Text = oldvalueLetout
        End If
        comboselected = "LETOUTPROPERTY"
        ' comboselected must be set before comboclick, because the same head value serves two
        ' combos.
        comboclick(msfg1, cmbArray(1), oldvalueLetout, househead.Value)
        cmbArray(1).Text = oldvalueLetout

        Exit Sub

ErrorHandler:
        msglog(Err.Description & "cmbletout_lostfocus", False, True)


    End Sub

    Private Sub cmbLongterm_GotFocus()

        On Error GoTo ErrorHandler
        If Trim(cmbArray(4).Text) <> "" Then
            oldvalueLongterm = Val(cmbArray(4).Text)
        End If
        Exit Sub

ErrorHandler:
        msglog(Err.Description & "cmbLongterm_GotFocus", False, True)
    End Sub

    Private Sub cmbLongterm_KeyPress(ByRef KeyAscii As Integer)

        On Error GoTo ErrorHandler
        If KeyAscii = System.Windows.Forms.Keys.Return Then
            SendKeysNew("{tab}", False)
        End If

        KeyAscii = 0

        Exit Sub

ErrorHandler:
        msglog(Err.Description & "cmbLongterm_KeyPress", False, True)

    End Sub

    Private Sub cmbLongterm_LostFocus()

        On Error GoTo ErrorHandler
        If cmbArray(4).Text = "" Then
            cmbArray(4).Text = oldvalueLongterm
        End If
        comboselected = "LONGTERM"
        ' Long-term and short-term gains both use capitalgainhead; comboselected distinguishes
        ' them.
        comboclick(msfg1, cmbArray(4), oldvalueLongterm, capitalgainhead.Value)
        cmbArray(4).Text = oldvalueLongterm
        Exit Sub

ErrorHandler:
        msglog(Err.Description & "cmbLongterm_LostFocus", False, True)
    End Sub

    Private Sub cmbprofession_GotFocus()

        On Error GoTo ErrorHandler
        If Trim(cmbArray(3).Text) <> "" Then
            oldvalueProfession = Val(cmbArray(3).Text)
        End If
        Exit Sub

ErrorHandler:
        msglog(Err.Description & "cmbprofession_GotFocus", False, True)

    End Sub

    Private Sub cmbprofession_KeyPress(ByRef KeyAscii As Integer)

        On Error GoTo ErrorHandler
        If KeyAscii = System.Windows.Forms.Keys.Return Then
            SendKeysNew("{tab}", False)
        End If

        KeyAscii = 0

        Exit Sub

ErrorHandler:
        msglog(Err.Description & "cmbprofession_KeyPress", False, True)

    End Sub

    Private Sub cmbprofession_LostFocus()

        On Error GoTo ErrorHandler
        If cmbArray(3).Text = "" Then
            cmbArray(3).Text = oldvalueProfession
        End If
        comboselected = "PROFESSION"
        comboclick(msfg1, cmbArray(3), oldvalueProfession, businesshead.Value)
        cmbArray(3).Text = oldvalueProfession
        Exit Sub

ErrorHandler:
        msglog(Err.Description & "cmbprofession_LostFocus", False, True)
    End Sub
    Private Sub cmbResStatus_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles cmbResStatus.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)

        On Error GoTo ErrorHandler

        ' Unlike the income-head combos, Enter keeps its key code here, so it is not marked
        ' handled; every other key is set to 0.
        If KeyAscii = System.Windows.Forms.Keys.Return Then
            SendKeysNew("{tab}", False)
        Else
            KeyAscii = 0
        End If

        GoTo EventExitSub
ErrorHandler:
        msglog(Err.Description & "cmbResStatus_KeyPress", False, True)

' The error path also falls through here, so the key event is always updated from KeyAscii.
EventExitSub:
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub cmbSalary_GotFocus()

        On Error GoTo ErrorHandler
        If Trim(cmbArray(0).Text) <> "" Then
            oldvalueSalary = Val(cmbArray(0).Text)
        End If
        Exit Sub

ErrorHandler:
        msglog(Err.Description & "cmbSalary_GotFocus", False, True)

    End Sub

    Private Sub cmbSalary_KeyPress(ByRef KeyAscii As Integer)

        On Error GoTo ErrorHandler
        If KeyAscii = System.Windows.Forms.Keys.Return Then
            SendKeysNew("{tab}", False)
        End If

        KeyAscii = 0

        Exit Sub

ErrorHandler:
        msglog(Err.Description & "cmbSalary_KeyPress", False, True)

    End Sub

    Private Sub cmbSalary_LostFocus()

        On Error GoTo ErrorHandler
        If cmbArray(0).Text = "" Then
            cmbArray(0).Text = oldvalueSalary
        End If
        comboselected = "SALARY"
        comboclick(msfg1, cmbArray(0), oldvalueSalary, salaryhead.Value)
        cmbArray(0).Text = oldvalueSalary
        Exit Sub

ErrorHandler:
        msglog(Err.Description & Space(10) & "cmbSalary_LostFocus", False, True)

    End Sub

    Private Sub cmbShortterm_GotFocus()

        On Error GoTo ErrorHandler
        If Trim(cmbArray(5).Text) <> "" Then
            oldvalueShortterm = Val(cmbArray(5).Text)
        End If
        Exit Sub

ErrorHandler:
        msglog(Err.Description & Space(10) & "cmbShortterm_GotFocus", False, True)

    End Sub

    Private Sub cmbShortterm_KeyPress(ByRef KeyAscii As Integer)

        On Error GoTo ErrorHandler
        If KeyAscii = System.Windows.Forms.Keys.Return Then
            SendKeysNew("{tab}", False)
        End If

        KeyAscii = 0

        Exit Sub

ErrorHandler:
        msglog(Err.Description & Space(10) & "cmbShortterm_KeyPress", False, True)

    End Sub

    Private Sub cmbShortterm_LostFocus()

        On Error GoTo ErrorHandler
        If cmbArray(5).Text = "" Then
            cmbArray(5).Text = oldvalueShortterm
        End If
        comboselected = "SHORTTERM"
        comboclick(msfg1, cmbArray(5), oldvalueShortterm, capitalgainhead.Value)
        cmbArray(5).Text = oldvalueShortterm
        Exit Sub

ErrorHandler:
        msglog(Err.Description & Space(10) & "cmbShortterm_LostFocus", False, True)

    End Sub
    Private Sub cmbResStatus_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbResStatus.TextChanged
        Dim statuscheck As Boolean
        On Error GoTo ErrorHandler

        If IsInitializing = True Then Exit Sub

        ' A report is raised only when the status text is blank, the blank check is not
        ' suppressed, and a file is open.
        If Trim(cmbResStatus.Text) <> "" OrElse Avoid_ResBlankChk = True OrElse curfile = "" Then
            statuscheck = False
        Else
            statuscheck = True
        End If
        If statuscheck = True Then
            ' The diagnostic string gathers the grid header cell (0,15) and several form-state
            ' values to help trace how the status became blank.
            ErrorCheckingReport("Residential status is Blank", curfile, "cmbResStatus_TextChanged", True, True, msfg1, msfg1.get_TextMatrix(0, 15) & ",cmbResSelectedIndex_val=" & cmbResSelectedIndex_val & ",DDEstring_var=" & DDEstring_var & ",CurActiveForm=" & CurActiveForm & ",frmforms_name=" & frmforms_form_name & ",fullmode=" & fullmode & ", cmbResval=" & cmbResVal, True, "Res_B", False, True)
        End If
        ' Any status change, blank or not, marks the file as edited.
        setflags_forfile_edit(False)
        Exit Sub

ErrorHandler:
        msglog(Err.Description & Space(10) & "cmbResStatus_Change", False, True)
    End Sub

    Private Sub frmmain_KeyDown_proc(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs)
        Dim KeyCode As Integer = eventArgs.KeyCode
        ' Dividing KeyData by &H10000 moves the modifier bits down to a small mask: Shift is 1,
        ' Control is 2 and Alt is 4. For example, Ctrl+S is &H20053, which gives 2.
        Dim Shift As Integer = eventArgs.KeyData \ &H10000

        On Error GoTo ErrorHandler

        ' Appends a marker to the shared proc_stack trail of called procedures.
        proc_stack += ">c"
        FormKeyDownEvent(KeyCode, Shift)
        ' If FormKeyDownEvent sets KeyCode to 0, the key counts as consumed and no further
        ' processing occurs.
        If KeyCode = 0 Then eventArgs.Handled = True

        Exit Sub
ErrorHandler:
        msglog(Err.Description & Space(10) & "frmmain_KeyDown_proc", False, True)
    End Sub

End Class
