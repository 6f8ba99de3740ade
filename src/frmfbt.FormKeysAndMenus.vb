Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports ADODB
Partial Friend Class frmfbt
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' This flag blocks re-entry into frmfbt_Resize while it is moving controls.
    ''' </summary>
    Private ac As Boolean

    '---------------------------------------------------------------------------------------
    ' Procedure : form_keypress_event
    ' DateTime  : 7/12/2009 20:11
    ' Purpose   : Event Generator
    ' Input     : msfg_FBT/IT_Payments/IT_Recieved
    ' Output    : None
    '---------------------------------------------------------------------------------------

    'Main procedure with 2 arguments Keycode value , MSFGRID control
    'Checks the conditions ,  Sets the procedures according to the ESCAPE KEY
    'on FBT , ITpayments , ITReceived Screens
    Private Sub form_keypress_event(ByRef KeyAscii As Integer, ByRef msfg As AxwingridCAERPV1.Axwingrid)

        ' Any runtime error is logged with the procedure name and not rethrown, so the key is left
        ' as it was.
        On Error GoTo label1 'It Goes to the Lable when a runtime error occured

        ' 27 is the Escape key. Any other key passes through to the final Exit Sub without any
        ' action.
        If KeyAscii = System.Windows.Forms.Keys.Escape Then  'To Check for the Escape key was pressed
            'Checks if SavedValue has Changed ,If CText/lstsalary /txtinput are visible When ESC Key Pressed
            If txtinput.Visible = True Then
                'CHECKS whether OrginalValue=SavedValue  from Calling the function   oldvalue_for_escapepress
                If oldvalue_for_escapepress(msfg, txtinput, lstsalaryitems, rowsel, colsel) = True Then
                    KeyAscii = 0 : pictooltip.Visible = False : lbltooltip.Visible = False
                    If msfg.Visible = True Then
                        msfg.Focus()
                    End If
                    Exit Sub
                End If
            End If
            'CHECKS whether LSTSALARYITEMS VISIBLE OR NOT
            If lstsalaryitems.Visible = True Then
                'KeyPress Event is Occured for lstsalaryitems only if Escape key is pressed
                If (Mid(UCase(Trim(checkfordatavalidity(Trim(msfg.get_TextMatrix((rowsel), 11)), Trim(msfg.get_TextMatrix((rowsel), 15)), -1))), 1, 1) = "L") And ThisColHasControl(msfg.get_TextMatrix((rowsel), 10), "P", colsel) = True Then
                    If Trim(msfg.get_TextMatrix((rowsel), colsel)) <> "" Then 'Then
                        If LockedListLostfocus(msfg, rowsel, colsel, rssublist, txtinput, lstsalaryitems) = True Then
                            ' Passing Chr(13) makes the list commit its current choice as if Enter
                            ' had been pressed.
                            lstsalaryitems_KeyPress(lstsalaryitems, New System.Windows.Forms.KeyPressEventArgs(Chr(13)), False)
                        Else
                            ' A True result keeps the list open and skips hiding it below.
                            If LockedListFocusIfEmpty(msfg, txtinput, lstsalaryitems, rowsel, colsel, rssublist, False) = True Then
                                Exit Sub
                            End If
                        End If
                    Else
                        If LockedListFocusIfEmpty(msfg, txtinput, lstsalaryitems, rowsel, colsel, rssublist, False) = True Then
                            Exit Sub
                        End If
                    End If
                End If
                ' The list must be hidden before txtinput is placed back over the current cell.
                lstsalaryitems.Visible = False : placetxtinput(msfg, txtinput, rowsel, colsel)
                'CHECKS if  lbltooltip.visible and  displays and executes the content within
            ElseIf lbltooltip.Visible = True Then
                pictooltip.Visible = False : lbltooltip.Visible = False
                'If neither txtinput/lstsalary/lbltooltip is visible then if  conditions
            Else
                ' With no editor or tooltip open, the order is: check whether a row should be
                ' added, remove blank rows, then focus the input cell.
                checkforaddrow(msfg)
                'calls the function Removeblankrow from modtb
                removeblankrow(msfg)
                'calls the procedure focusinputcell from modtb
                focusinputcell(msfg, txtinput, rowsel, colsel)
            End If
            Exit Sub 'goes to the end of procedure if escape key is pressed 
        End If
        Exit Sub 'goes to the end of procedure if no runtime error occured
        'It will be executed if runtime error occured and prints the log
label1:
        msglog(Err.Description & Space(10) & "form_keypress_event")
    End Sub
    Private Sub frmfbt_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim KeyCode As Integer = eventArgs.KeyCode
        ' Modifier bits sit in the high word of KeyData, so dividing by &H10000 gives the
        ' VB6-style Shift value: 1 is Shift, 2 is Ctrl, 4 is Alt. For example, Ctrl+Z has KeyData
        ' &H2005A, and &H2005A \ &H10000 = 2.
        Dim Shift As Integer = eventArgs.KeyData \ &H10000
        On Error GoTo label1
        FormKeyDownEvent(KeyCode, Shift)
        ' Handled is set only when the call left the local KeyCode at 0, so keys the handler
        ' leaves alone still reach the focused control.
        If KeyCode = 0 Then eventArgs.Handled = True
        Exit Sub
label1:
        msglog(Err.Description & Space(10) & "frmfbt_KeyDown")
    End Sub
    '---------------------------------------------------------------------------------------
    ' Procedure : Form_KeyDown_event
    ' Purpose   : This procedure is called when any key on the keyboard is pressed
    ' Inputs    : ByRef keyCode as Integer, ByRef Shift as integer, ByRef msfg as Grid control
    ' Outputs   : none
    ' Side Effects : none
    '---------------------------------------------------------------------------------------

    Private Sub Form_KeyDown_event(ByRef KeyCode As Integer, ByRef Shift As Integer, ByRef msfg As AxwingridCAERPV1.Axwingrid)
        On Error GoTo label1
        Dim RetVal As Boolean
        ' Procedure will continue  if F12 key is pressed
        If KeyCode = System.Windows.Forms.Keys.F12 And Shift = 0 Then
            Dim conditionExcel As Boolean
            ' F12 does nothing while any of these three counters is above zero.
            conditionExcel = (importall > 0 OrElse ExportDataToTDS > 0)
            conditionExcel = conditionExcel OrElse Mult_cell_Auto_proc > 0
            If conditionExcel Then Exit Sub
            'checks if grid is visible
            If msfg_fbt.Visible = True Then
                'calls the function checkforaddrow from modfuntion
                checkforaddrow(msfg)
                'calls the function backtomainwindow
                backtomainwindow()
            End If

            ' Updating SalarySheet on F5 Function key rather than ctrl+r
            ' ctrl+R has been made as the calculator's shortkey in NT2
        ElseIf (KeyCode = System.Windows.Forms.Keys.F5) And Shift = 0 Then
            ' KeyCode is ByRef, so setting it to 0 tells the caller the key was consumed.
            KeyCode = 0
            If Me.msfg_fbt.Visible = False Then Toolbar3_ButtonClick(Me.Toolbar3.Items.Item(0), New System.EventArgs())
        ElseIf KeyCode = Keys.R And Shift = 2 Then
            frmmain.mnucalculator_Click()
        ElseIf KeyCode = System.Windows.Forms.Keys.Z And Shift = 2 Then  'if Ctrl+z is pressed
            KeyCode = 0
            FrmFbtUndoEvent(msfg)  'it will Undo the Current statement in the grid Here msfg=FBT/IT_PAYMENTS/IT_RECEIVED
        ElseIf KeyCode = System.Windows.Forms.Keys.Y And Shift = 2 Then  ' if ctrl+y 
            KeyCode = 0
            FrmFbtRedoEvent(msfg) 'It will Redo the Current statement in the grid Here msfg=FBT/IT_PAYMENTS/IT_RECEIVED

        ElseIf (KeyCode = System.Windows.Forms.Keys.D And (Shift And VB6.ShiftConstants.AltMask) > 0) Then
            If inchildwindow = True Then 'checks if grid is visible
                picdelete_Click(picdelete, New System.EventArgs()) ' It will delete the currently selected row if alt+d is pressed
            End If
        ElseIf (KeyCode = System.Windows.Forms.Keys.P And (Shift And VB6.ShiftConstants.AltMask) > 0) Then 'It will print the current statement if ALT+P is pressed
            If msfg_fbt.Visible And ImgPrint.Visible Then
                ImgPrint_Click(ImgPrint, New System.EventArgs())

            Else 'incase if printer is not there
                ' If the grid or print image is hidden, Alt+P is still consumed, so it does
                ' nothing.
                KeyCode = 0
            End If

        ElseIf KeyCode = System.Windows.Forms.Keys.F9 And Shift = 0 Then 'if F9 pressed
            ' F9 returns with KeyCode unchanged, so the caller still treats it as unhandled.
            Exit Sub
        ElseIf KeyCode = System.Windows.Forms.Keys.F1 And Shift = 0 Then  ' If F1 is pressed
            If cmdTooltip.Visible Then
                cmdTooltip_Click(cmdTooltip, New System.EventArgs())
            Else
                ' To remove the option of Help in STAX Online
                If InstalledSetupOption = 2 Then
                    RetVal = ChkFeatureAvailable(Me, "ST_HELP", True)
                    If RetVal = False Then Exit Sub
                End If
                CheckAndShell(curdir1 & "\ST Help\WinHelp.exe")
            End If

            ' Removing STAX data entry option from Fixed Assets screens (Ctrl+W)
        ElseIf KeyCode = System.Windows.Forms.Keys.W And Shift = 2 Then 'if CTRL+W pressed
            mnu_frmmain_exitclick()
            ' KeyCode is cleared only after the exit call returns.
            KeyCode = 0

        End If


        Exit Sub
label1:
        msglog(Err.Description & Space(10) & "Form_KeyDown_event")
    End Sub

    Private Sub frmfbt_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        Dim KeyCode As Integer = eventArgs.KeyCode
        Dim Shift As Integer = eventArgs.KeyData \ &H10000
        On Error GoTo label1
        FormKeyUpEvent(KeyCode, Shift)

        Exit Sub
label1:
        msglog(Err.Description & Space(10) & "frmfbt_KeyUp")
    End Sub
    'Event Resize is called when the form is resized.
    'Input : None
    'The label2 is called incase if runtime error occurs.
    'Logs are printed by calling the function msglog
    'mdiitax.height is the dimension of the mdi container that contains the form.
    'The  frmfbt form's width and height is calculated according to the resolution the PC is using.
    'The toolbar is adjusted according to the width of the form.
    'msfg1 is made to fit for the form by adjusting the top,left,width and height.
    Private Sub frmfbt_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
        Dim i, J As Integer

        On Error GoTo label2

        ' Resize can fire before the form has loaded, while it is initializing, or during GST
        ' import mode 8. Layout is skipped in each of these cases.
        If IsfrmfbtLoad = 0 Then Exit Sub
        If IsInitializing = True Then Exit Sub
        If GST_Software = 1 And importall = 8 Then Exit Sub

        ' Setting Width, Height and Left inside this handler raises Resize again, and ac makes
        ' those nested calls return at once. It is cleared at the end of the normal path and in
        ' the error handler.
        If ac = True Then Exit Sub
        ac = True

        'Checks the resolution of the monitor to adjust the positioning and size of the label/textbox/datagrid

        J = PixelsToTwipsX(Screen.PrimaryScreen.Bounds.Width) \ TwipsPerPixelX()

        ' This waits at most 200 x 10 ms, about 2 seconds, for the MDI container to grow past 400
        ' twips. DoEvents lets pending layout messages run while it waits.
        If PixelsToTwipsY(MDIItax.Height) < 400 Then
            For i = 1 To 200
                sleep(10)
                If PixelsToTwipsY(MDIItax.Height) > 400 Then Exit For
                System.Windows.Forms.Application.DoEvents()
            Next i
        End If

        'Set the physical attributes of form, using the primary screen.
        Me.Left = frmmain.Left
        Me.Width = frmmain.Width
        Me.Top = frmmain.Top
        Me.Height = frmmain.Height

        ' If the container is still under 400 twips after the wait, the form falls back to the
        ' screen height less 300 twips and the full screen width.
        If PixelsToTwipsY(MDIItax.Height) < 400 Then
            Me.Height = TwipsToPixelsY(PixelsToTwipsY(Screen.PrimaryScreen.Bounds.Height) - 300)
            Me.Width = Screen.PrimaryScreen.Bounds.Width
        End If

        Toolbar2.Left = 0
        If GST_Software = 1 Then
            Toolbar2.Width = TwipsToPixelsX(5890)
        Else
            Toolbar2.Width = TwipsToPixelsX(5000)
        End If
        Toolbar1.Left = Toolbar2.Width
        Toolbar1.Width = TwipsToPixelsX(PixelsToTwipsX(Me.Width) - PixelsToTwipsX(Toolbar2.Width) - PixelsToTwipsX(Picexit.Width) - 100)
        Toolbar1.Height = Toolbar2.Height

        ' These widths assume every item is as wide as item 0. For example, 8 items of 23 px give
        ' 184 px. An empty toolbar raises an error here, which jumps to label2.
        Toolbar1.Width = Toolbar1.Items.Count * Toolbar1.Items(0).Width
        Toolbar4.Width = Toolbar4.Items.Count * Toolbar4.Items(0).Width

        If GST_Software = 0 Then
            Toolbar4.Left = TwipsToPixelsX(PixelsToTwipsX(Toolbar1.Left) + PixelsToTwipsX(Toolbar1.Width) + 500)
        Else
            Frame1.Visible = True
            If special_sw_name = "GSTANNUAL" Then
                ' The wider 2300-twip label is used only for GSTANNUAL when CMP-08 is not in the
                ' forms textbox. Every other case uses 1215 twips.
                If Not FormIn_FormsTextbox("CMP-08") = True Then
                    lbl_month.Width = TwipsToPixelsX(2300)
                Else
                    lbl_month.Width = TwipsToPixelsX(1215)
                End If
            Else
                lbl_month.Width = TwipsToPixelsX(1215)
            End If
            Frame1.Left = TwipsToPixelsX(PixelsToTwipsX(Toolbar1.Left) + PixelsToTwipsX(Toolbar1.Width) + 150)
            Frame1.Top = TwipsToPixelsY(PixelsToTwipsY(Toolbar1.Top) + 50)
            Frame1.Width = TwipsToPixelsX(PixelsToTwipsX(lbl_month.Width) + PixelsToTwipsX(picCmb.Width) + 100)
            Toolbar4.Left = TwipsToPixelsX(PixelsToTwipsX(Frame1.Left) + PixelsToTwipsX(Frame1.Width) + 100)
            Frame1.Height = TwipsToPixelsY(PixelsToTwipsY(Toolbar1.Height) - 40)
            lbl_month.Height = TwipsToPixelsY(PixelsToTwipsY(Frame1.Height) - 10)
            picCmb.Left = TwipsToPixelsX(PixelsToTwipsX(lbl_month.Left) + PixelsToTwipsX(lbl_month.Width) + 25)
            picCmb.Top = lbl_month.Top  'use the same lbl_month top property
        End If
        ' The final widths stretch Toolbar1 up to Toolbar4 and Toolbar4 up to Toolbar3. The
        ' item-based widths above only decide where Toolbar4 and Frame1 are placed.
        Toolbar1.Width = TwipsToPixelsX(PixelsToTwipsX(Toolbar4.Left) - PixelsToTwipsX(Toolbar1.Left))
        Toolbar4.Width = TwipsToPixelsX(PixelsToTwipsX(Toolbar3.Left) - PixelsToTwipsX(Toolbar4.Left))

        ' The option buttons sit to the left of Picexit: optconsolidated is 1000 twips in from
        ' Picexit (3000 twips at 1024 and 1152 px), and optindustry is 300 twips further left.
        Select Case J
            Case 800
                msfg1.set_ColWidth((0), 250)
                optconsolidated.Top = Toolbar1.Top
                optconsolidated.Height = Toolbar1.Height
                optconsolidated.Left = TwipsToPixelsX(PixelsToTwipsX(Picexit.Left) - PixelsToTwipsX(optconsolidated.Width) - 1000)
                optindustry.Top = optconsolidated.Top
                optindustry.Height = optconsolidated.Height
                optindustry.Left = TwipsToPixelsX(PixelsToTwipsX(optconsolidated.Left) - PixelsToTwipsX(optindustry.Width) - 300)
            Case 1024, 1152
                msfg1.set_ColWidth((0), 500)
                optconsolidated.Top = Toolbar1.Top
                optconsolidated.Height = Toolbar1.Height
                optconsolidated.Left = TwipsToPixelsX(PixelsToTwipsX(Picexit.Left) - PixelsToTwipsX(optconsolidated.Width) - 3000)
                optindustry.Top = optconsolidated.Top
                optindustry.Height = optconsolidated.Height
                optindustry.Left = TwipsToPixelsX(PixelsToTwipsX(optconsolidated.Left) - PixelsToTwipsX(optindustry.Width) - 300)
            Case Else
                msfg1.set_ColWidth((0), 270)
                optconsolidated.Top = Toolbar1.Top
                optconsolidated.Height = Toolbar1.Height
                optconsolidated.Left = TwipsToPixelsX(PixelsToTwipsX(Picexit.Left) - PixelsToTwipsX(optconsolidated.Width) - 1000)
                optindustry.Top = optconsolidated.Top
                optindustry.Height = optconsolidated.Height
                optindustry.Left = TwipsToPixelsX(PixelsToTwipsX(optconsolidated.Left) - PixelsToTwipsX(optindustry.Width) - 300)
        End Select

        msfg1.Left = Me.Left
        ' The grid fills everything below Toolbar2: its height is the form height minus the
        ' toolbar height, and its top is the toolbar's bottom edge.
        msfg1.Height = TwipsToPixelsY(PixelsToTwipsY(Me.Height) - PixelsToTwipsY(Toolbar2.Height))
        msfg1.Width = TwipsToPixelsX(PixelsToTwipsX(Me.Width))
        msfg1.Top = TwipsToPixelsY(PixelsToTwipsY(Toolbar2.Top) + PixelsToTwipsY(Toolbar2.Height))
        resolutionsetings("frmfbt", Me)

        If GST_Software = 1 Then
            Toolbar4.Width = TwipsToPixelsX(1000)
            ' Toolbar1 now ends at Frame1.Left + Frame1.Width + 100 twips, which is 100 twips past
            ' this new left edge. BringToFront keeps Toolbar4 drawn over that overlap.
            Toolbar4.Left = TwipsToPixelsX(PixelsToTwipsX(Frame1.Left) + PixelsToTwipsX(lbl_month.Width) + PixelsToTwipsX(picCmb.Width) + 100)
            Toolbar4.BringToFront()
        End If

        ac = False
        Exit Sub

label2:
        msglog(Err.Description & Space(10) & "frmfbt_Resize")
        ac = False

    End Sub
    Public Sub mnudelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnudelete.Click
        'It catches the runtimerror 
        On Error GoTo label1
        'Delete option is selected then catch is passed to pricedelete_click
        picdelete_Click(picdelete, New System.EventArgs())
        Exit Sub
        'Logs the runtime error occured
label1:
        msglog(Err.Description & Space(10) & "mnudelete_Click")
    End Sub
    '*******************************************************************
    'Purpose : This sub procedure is called When EXPORT ONLY DATA Mnuitem is selected and hen calls the Procedure picprint_Click
    'Inputs  : eventSender as System.Object,eventArgs as system.EventArgs

    Public Sub mnuexprtonlydata_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuexprtonlydata.Click
        On Error GoTo label1
        picprint_Click()
        Exit Sub
label1:
        msglog(Err.Description & Space(10) & "mnuexprtonlydata_Click")
    End Sub
    Public Sub mnuFilterAllRC_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuFilterAllRC.Click
        'for filtering remittence challan to All
        On Error GoTo label1
        ' Each filter item only records its own Name in mnuOther.Tag. No data is filtered or
        ' refreshed here.
        mnuOther.Tag = mnuFilterAllRC.Name
        Exit Sub
label1:
        msglog(Err.Description & Space(10) & "mnuFilterAllRC_Click")
    End Sub
    Public Sub mnuFilterCurRC_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuFilterCurRC.Click
        'for filtering remittence challan to Current month
        On Error GoTo label1
        mnuOther.Tag = mnuFilterCurRC.Name
        Exit Sub
label1:
        msglog(Err.Description & Space(10) & "mnuFilterCurRC_Click")
    End Sub
    Public Sub mnuFilterCurValRC_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuFilterCurValRC.Click
        'for filtering remittence challan to Current challan value
        On Error GoTo label1
        mnuOther.Tag = mnuFilterCurValRC.Name
        Exit Sub
label1:
        msglog(Err.Description & Space(10) & "mnuFilterCurValRC_Click")
    End Sub
    Public Sub mnuFilterRC_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuFilterRC.Click
        On Error GoTo label1
        mnuOther.Tag = mnuFilterRC.Name
        Exit Sub
label1:
        msglog(Err.Description & Space(10) & "mnuFilterRC_Click")
    End Sub

    '***************************************************************************
    '   Purpose : This is used to show the form 3B through the menu shows
    ' Inputs : eventSender as System.Object,eventArgs as System.EventArgs
    ' Called from Screen FBT
    '***************************************************************************

    Public Sub mnuform3Bdetails_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuform3Bdetails.Click
        On Error GoTo label1
        'It will call the mnuform3Bdetails_Click present in frmmain
        frmmain.mnuform3Bdetails_Click()
        'it will Invoke the Screen command toolbar
        Toolbar3_ButtonClick(Toolbar3.Items(0), New System.EventArgs())
        Exit Sub
label1:
        msglog(Err.Description & Space(10) & "mnuform3Bdetails_Click")
    End Sub

    '***************************************************************************
    '   Purpose : The procedure is called upon to hide the form when form 3b is loaded
    ' Inputs : eventSender as System.Object,eventArgs as System.EventArgs
    ' Called from Screen FBT
    '**************************************************************************
    Public Sub mnuform3Bshow_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuform3Bshow.Click
        On Error GoTo ErrHGandler
        ' Toolbar3's first button runs before the frmmain call.
        Toolbar3_ButtonClick(Toolbar3.Items(0), New System.EventArgs())
        'It will call the mnuform3Bshow_Click present in frmmain
        frmmain.mnuform3Bshow_Click()
        Exit Sub
ErrHGandler:
        msglog(Err.Description & Space(10) & "mnuform3Bshow_Click")
    End Sub
    '***************************************************************************
    'Purpose : This is used to generate 3b XML form through the menu shows
    ' Inputs : eventSender as System.Object,eventArgs as System.EventArgs
    ' Called from Screen FBT
    '***************************************************************************

    Public Sub mnuform3Bxml_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuform3Bxml.Click
        On Error GoTo ErrHGandler
        'Calling mnuform3Bxml_Click() from frmmain
        Toolbar3_ButtonClick(Toolbar3.Items(0), New System.EventArgs())
        frmmain.mnuform3Bxml_Click()
        Exit Sub
ErrHGandler:
        msglog(Err.Description & Space(10) & "mnuform3Bxml_Click")
    End Sub
    '*************************************************************************
    ', Purpose : TO PRINT THE DATA ON ESTIMATED CHALLAN
    '*************************************************************************
    Public Sub mnuForms3CEB_Eret_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuForms3CEB_Eret.Click
        'To set the data insert the e r c data.
        On Error GoTo label1
        ' This item and mnuFormsBA_Eret both call formGenCommon(1) with the same argument.
        formGenCommon(1)
        Exit Sub
label1:
        msglog(Err.Description & Space(10) & "mnuForms3CEB_Eret_Click")

    End Sub
    '*************************************************************************
    'Purpose : TO PRINT THE DATA ON ESTIMATED CHALLAN
    '*************************************************************************
    Public Sub mnuFormsBA_Eret_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuFormsBA_Eret.Click
        'Calling submit data functionality.
        On Error GoTo label1
        formGenCommon(1)
        Exit Sub
label1:
        msglog(Err.Description & Space(10) & "mnuFormsBA_Eret_Click")
    End Sub
    '-------------------------------------------------------------------
    ' For Export SalaryEntry option.
    ' Procedure : mnuGetSingleName_Click 
    ' Purpose   : Executes the formula through Online Packages
    ' Inputs    : eventSender As System.Object, e As System.EventArgs
    ' Errors    : printed in log file
    ' Assumption: None
    Public Sub mnugetsinglename_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnugetsinglename.Click
        Dim bMsg As Boolean
        On Error GoTo Label_Error
        ' The flags come from row 0, column 27 of msfg_fbt. The supplier list is checked first, so
        ' if both flags are YES only the supplier call runs. If neither is YES, nothing happens.
        If (UCase(Trim(getSpaceColSpecialStringValues(Trim(msfg_fbt.get_TextMatrix(0, 27)), "GETFRMSUPLST")))) = "YES" Then
            ExecuteFormulaProceForNameBlank(msfg_fbt, True, False, 0, False, bMsg)
        ElseIf (UCase(Trim(getSpaceColSpecialStringValues(Trim(msfg_fbt.get_TextMatrix(0, 27)), "GETCUSTMRLST")))) = "YES" Then
            ' The third argument True selects the customer list. The bMsg result is not read
            ' afterwards.
            ExecuteFormulaProceForNameBlank(msfg_fbt, True, True, 0, False, bMsg)
        End If
        Exit Sub

Label_Error:
        msglog(Err.Description & Space(10) & "mnugetsinglename_Click") ' Print error message
    End Sub

End Class
