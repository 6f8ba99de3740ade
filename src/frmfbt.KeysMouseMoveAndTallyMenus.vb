' Routes keyboard and mouse input for the frmfbt form and handles its annual-return and Tally
' import menu items. Key events from the msfgxmlerr grid go to FormKeyDownEvent, FormKeyUpEvent
' and FormKeyPressEvent, which pick msfg1 or msfg_fbt as the target grid and turn Alt and Ctrl
' combinations into toolbar button clicks. Key-down and key-press choose the grid by whether
' msfg_fbt is visible, while key-up chooses it by filemodule.inchildwindow. Mouse-move handlers on
' the form, toolbars, buttons and several controls all hide lblgtooltip. Errors are written to
' msglog with the routine name and are not raised again.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Imports VB = Microsoft.VisualBasic
Partial Friend Class frmfbt
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Every path returns False, the default value of a Boolean function, so no key is reported as
	''' handled here; Ctrl+Tab only leaves early.
	''' </summary>
	Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
		Try
			If keyData = (Keys.Control Or Keys.Tab) Then
				ProcessCmdKey = False
				Exit Function
			End If
		Catch ex As Exception
			msglog(Err.Description & Space(10) & "Challan_ProcessCmdKey")
		End Try
	End Function

	''' <summary>
	''' KeyCode and Shift are ByRef, so callers see any change; setting KeyCode to 0 tells them the
	''' key was used. Shift uses the VB6 masks: 1 Shift, 2 Ctrl, 4 Alt, so 3 is Ctrl+Shift.
	''' </summary>
	Public Sub FormKeyDownEvent(ByRef KeyCode As Integer, ByRef Shift As Integer)
        On Error GoTo ErrHandler
        ' In GST mode, keys are ignored while the fragetimport frame is visible.
        If filemodule.GST_Software = 1 And fragetimport.Visible Then Exit Sub
		' Ctrl+Tab and Ctrl+Shift+Tab are cleared, so none of the branches below can react to
		' them.
		If KeyCode = System.Windows.Forms.Keys.Tab And (Shift = 2 Or Shift = 3) Then
			KeyCode = 0
			Shift = 0
		End If
		Dim index As Integer
		' Shortcuts run only while msfg_fbt is hidden; when it is shown, only the generic grid key
		' handling on msfg_fbt takes place.
		If msfg_fbt.Visible = False Then
            Form_KeyDown_event(KeyCode, Shift, msfg1)
            ' Alt shortcuts pick a Toolbar2 button by its position, and -1 means no button. For
            ' example, Alt+C gives index 3 outside GST mode (the same as Alt+E) but index 1 in GST
            ' mode.
            If Shift = 4 Then
                index = -1
                If filemodule.GST_Software <> 1 Then
                    Select Case KeyCode
                        Case System.Windows.Forms.Keys.F
                            index = 0
                        Case System.Windows.Forms.Keys.A
                            ' For WTX and 92E, Alt+A and Alt+E leave index at -1, so they do
                            ' nothing.
                            If filemodule.special_sw_name <> "WTX" And filemodule.special_sw_name <> "92E" Then
                                index = 2
                            End If
                        Case System.Windows.Forms.Keys.E
                            If filemodule.special_sw_name <> "WTX" And filemodule.special_sw_name <> "92E" Then
                                index = 3
                            End If
                        Case System.Windows.Forms.Keys.C
                            index = 3
                    End Select
                Else
                    Select Case KeyCode
                        Case System.Windows.Forms.Keys.N
                            index = 0
                        Case System.Windows.Forms.Keys.C
                            index = 1
                        Case System.Windows.Forms.Keys.A
                            index = 2
                        Case System.Windows.Forms.Keys.S
                            index = 3
                        Case System.Windows.Forms.Keys.E
                            index = 4
                        Case System.Windows.Forms.Keys.Y
                            index = 5
                        Case System.Windows.Forms.Keys.M
                            If filemodule.GST_Software = 1 Then
                                index = 6
                            End If
                        ' Alt+R clicks the Toolbar4 ANNUALRETURN button directly and leaves index
                        ' at -1, so no Toolbar2 button is also clicked.
                        Case System.Windows.Forms.Keys.R
                            If filemodule.GST_Software = 1 Then
                                Toolbar4_ButtonClick(Toolbar4.Items.Item(toolbar_index(Toolbar4, "ANNUALRETURN")), New System.EventArgs())
                            End If
                    End Select
                End If
                If index <> -1 Then
                    Toolbar2_ButtonClick(Toolbar2.Items.Item(index), New System.EventArgs())
                End If
            ElseIf Shift = 2 Then


                ' Ctrl shortcuts find Toolbar1 buttons by key through toolbar_index, so they do
                ' not depend on button order. The Toolbar4 report shortcuts below work only for
                ' WTX or 92E and click their button directly.
                index = -1
                Select Case KeyCode
                    Case System.Windows.Forms.Keys.S
                        index = toolbar_index(Toolbar1, "SAVE")
                    Case System.Windows.Forms.Keys.E
                        ' Ctrl+E export is blocked only for 92E when ay_First_part is 2020 or
                        ' later. For example, 92E with 2021 blocks it, while 92E with 2019 or any
                        ' other software with 2021 allows it.
                        If Not (filemodule.special_sw_name = "92E" And filemodule.ay_First_part >= 2020) Then
                            index = toolbar_index(Toolbar1, "EXPORT")
                        End If
                    Case System.Windows.Forms.Keys.P
                        index = toolbar_index(Toolbar1, "PRINT")
                    Case System.Windows.Forms.Keys.N
                        If filemodule.GST_Software = 1 Then
                            index = toolbar_index(Toolbar1, "NEW")
                        End If
                    Case System.Windows.Forms.Keys.T
                        If filemodule.special_sw_name = "WTX" Or filemodule.special_sw_name = "92E" Then
                            Toolbar4_ButtonClick(Toolbar4.Items.Item(toolbar_index(Toolbar4, "IT")), New System.EventArgs())
                        End If
                    Case System.Windows.Forms.Keys.I
                        If filemodule.special_sw_name = "WTX" Or filemodule.special_sw_name = "92E" Then
                            Toolbar4_ButtonClick(Toolbar4.Items.Item(toolbar_index(Toolbar4, "ITR")), New System.EventArgs())
                        End If
                    Case System.Windows.Forms.Keys.D
                        If filemodule.special_sw_name = "WTX" Or filemodule.special_sw_name = "92E" Then
                            Toolbar4_ButtonClick(Toolbar4.Items.Item(toolbar_index(Toolbar4, "3CD")), New System.EventArgs())
                        End If
                    Case System.Windows.Forms.Keys.B
                        If filemodule.special_sw_name = "WTX" Or filemodule.special_sw_name = "92E" Then
                            Toolbar4_ButtonClick(Toolbar4.Items.Item(toolbar_index(Toolbar4, "TB")), New System.EventArgs())
                        End If
                    Case System.Windows.Forms.Keys.L
                        If filemodule.special_sw_name = "WTX" Or filemodule.special_sw_name = "92E" Then
                            Toolbar4_ButtonClick(Toolbar4.Items.Item(toolbar_index(Toolbar4, "PL")), New System.EventArgs())
                        End If
                    ' The slash/question key and the numeric keypad divide key both open the BS
                    ' report.
                    Case Keys.OemQuestion, Keys.Divide
                        If filemodule.special_sw_name = "WTX" Or filemodule.special_sw_name = "92E" Then
                            Toolbar4_ButtonClick(Toolbar4.Items.Item(toolbar_index(Toolbar4, "BS")), New System.EventArgs())
                        End If
                    Case System.Windows.Forms.Keys.O
                        ' Ctrl+O opens the main file-open menu action and leaves KeyCode
                        ' unchanged.
                        frmmain.mnusubfile_Click_Event("FILEOPEN")
                End Select
                If index <> -1 Then
                    ' KeyCode is cleared before the Toolbar1 click so the caller does not act on
                    ' the same key again. The Toolbar4 and Ctrl+O paths do not clear it.
                    KeyCode = 0
                    Toolbar1_ButtonClick(Toolbar1.Items.Item(index), New System.EventArgs())
                End If
            End If
            ' Function keys are checked after the modifier branches and for any Shift value, so
            ' Alt+F10 also reaches the F10 branch in GST mode.
            If KeyCode = System.Windows.Forms.Keys.F10 Then
                If filemodule.GST_Software = 1 Then
                    KeyCode = 0
                    ' filemodule.impcon is 37 only while the modal frmblankforms is open, and it
                    ' is set back to 0 once the dialog returns.
                    filemodule.impcon = 37
                    frmblankforms.ShowDialog()
                    ' If the dialog is no longer reported as loaded after it closes, its instance
                    ' is disposed.
                    If IsFormLoaded("frmblankforms") = False Then Disposeforms(frmblankforms)
                    filemodule.impcon = 0
                End If
            ElseIf KeyCode = System.Windows.Forms.Keys.F6 Then
                If filemodule.GST_Software = 1 Then
                    ' F6 and F7 first close through frmmain with False and then open a frmmain
                    ' tools entry: the assessment-year status for F6, options for F7.
                    frmmain.cmdclose_Click_Event(False)
                    frmmain.mnusubtools_Click_event("STATUS_ASSTYEAR")
                End If
            ElseIf KeyCode = System.Windows.Forms.Keys.F7 Then
                If filemodule.GST_Software = 1 Then
                    frmmain.cmdclose_Click_Event(False)
                    frmmain.mnusubtools_Click_event("OPTIONS")
                End If
            End If
        Else
            Form_KeyDown_event(KeyCode, Shift, msfg_fbt)
        End If

        ' If a shortcut closed or disposed this form, KeyCode is cleared so the calling grid event
        ' does no further work on a form that is gone.
        If IsFormLoaded("frmfbt") = False Then KeyCode = 0
        If Me.IsDisposed Then KeyCode = 0
		
		
		Exit Sub
ErrHandler: 
		msglog(Err.Description & Space(10) & "FormKeyDownEvent")
	End Sub
	
	''' <summary>
	''' Grid key handling runs here on key-up, with the grid chosen by filemodule.inchildwindow
	''' rather than by msfg_fbt visibility as in key-down.
	''' </summary>
	Public Sub FormKeyUpEvent(ByRef KeyCode As Integer, ByRef Shift As Integer)
		On Error GoTo ErrHandler
        If filemodule.inchildwindow = True Then
            Code_Grid_KeyDown(KeyCode, Shift, msfg_fbt, Me.Name)
        Else
            Code_Grid_KeyDown(KeyCode, Shift, msfg1, Me.Name)
        End If
		If KeyCode = System.Windows.Forms.Keys.Tab And (Shift = 2 Or Shift = 3) Then
			KeyCode = 0
			Shift = 0
        ElseIf KeyCode = System.Windows.Forms.Keys.O And (Shift And VB6.ShiftConstants.CtrlMask) > 0 Then
            If filemodule.inchildwindow = True Then picok_Click(picok, New System.EventArgs())
        ElseIf KeyCode = System.Windows.Forms.Keys.D And (Shift And VB6.ShiftConstants.CtrlMask) > 0 Then
            If filemodule.inchildwindow = True Then picdelete_Click(picdelete, New System.EventArgs())
        End If


        Exit Sub
ErrHandler: 
		msglog(Err.Description & Space(10) & "FormKeyUpEvent")
	End Sub
	
    ''' <summary>
    ''' Passes the character to the visible grid's key-press handling, using the same msfg_fbt
    ''' visibility rule as FormKeyDownEvent.
    ''' </summary>
    Public Sub FormKeyPressEvent(ByRef KeyAscii As Integer)
        On Error GoTo ErrHandler
        If msfg_fbt.Visible = False Then
            form_keypress_event(KeyAscii, msfg1)
        Else
            form_keypress_event(KeyAscii, msfg_fbt)

        End If


        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "frmfbt_FormKeyPressEvent")
    End Sub
	''' <summary>
	''' Hides the shared tooltip label on any key in the error grid, then applies the form's
	''' key-down routing.
	''' </summary>
	Private Sub msfgxmlerr_KeyDownEvent(ByVal sender As Object, ByVal e As AxwingridCAERPV1.__wingrid_KeyDownEvent) Handles msfgxmlerr.KeyDownEvent

        On Error GoTo ErrHandler
        If lblgtooltip.Visible = True Then
			lblgtooltip.Visible = False
		End If
		FormKeyDownEvent( e.keyCode,  e.shift)


        Exit Sub
ErrHandler: 
		msglog(Err.Description & Space(10) & "msfgxmlerr_KeyDownEvent")
	End Sub
	
	''' <summary>
	''' Sends characters typed in the error grid through the form's key-press routing.
	''' </summary>
	Private Sub msfgxmlerr_KeyPressEvent(ByVal sender As Object, ByVal e As AxwingridCAERPV1.__wingrid_KeyPressEvent) Handles msfgxmlerr.KeyPressEvent
		On Error GoTo ErrHandler
		FormKeyPressEvent( e.keyAscii)
		
		
		Exit Sub
ErrHandler: 
		msglog(Err.Description & Space(10) & "msfgxmlerr_KeyPressEvent")
	End Sub
	
	''' <summary>
	''' Sends key releases from the error grid through the form's key-up routing.
	''' </summary>
	Private Sub msfgxmlerr_KeyUpEvent(ByVal sender As Object, ByVal e As AxwingridCAERPV1.__wingrid_KeyUpEvent) Handles msfgxmlerr.KeyUpEvent
		
		On Error GoTo ErrHandler
		
		FormKeyUpEvent( e.keyCode,  e.shift)
		If e.keyCode = 0 Then Exit Sub

		
		
		Exit Sub
ErrHandler: 
		msglog(Err.Description & Space(10) & "msfgxmlerr_KeyUpEvent")
	End Sub
	
	
	''' <summary>
	''' Moving the mouse over the form background hides the shared tooltip label, like the other
	''' mouse-move handlers below.
	''' </summary>
	Private Sub frmfbt_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
		Try 
			lblgtooltip.Visible = False
		Catch ex As Exception
			msglog(Err.Description & Space(10) & "frmfbt_MouseMove")
		End Try
	End Sub
	
	''' <summary>
	''' Sizes the given grid from msfg1 and hides the input helpers unless avoidformload is True;
	''' scrolltype is reset in both cases. For example, if msfg1 has its top at 1000 twips and is
	''' 9000 twips wide, msfg gets its top at 1300 twips, its left edge at 4 twips and a width of
	''' 8400 twips.
	''' </summary>
	Public Sub fbt_load(ByRef msfg As AxwingridCAERPV1.Axwingrid, Optional ByVal avoidformload As Boolean = False)
		On Error GoTo ErrHandler
		scrolltype = ""
		If avoidformload = False Then
			msfg.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(msfg1.Top) + 300)
			msfg.Left = VB6.TwipsToPixelsX(4)
			msfg.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(msfg1.Width) - 600)
			' The salary item list and input box are brought in front so they draw above the grid
			' when they are shown later.
			lstsalaryitems.BringToFront()
			txtinput.BringToFront()
			pictooltip.Visible = False
			lbltooltip.Visible = False
			' Places the salary item list using lbltooltip as the reference control, right after
			' that label is hidden.
			lstsalaryitems_position(0, lbltooltip)
			txtinput.Visible = False
		End If
		
		
		Exit Sub
ErrHandler: 
		msglog(Err.Description & Space(10) & "fbt_load")
	End Sub
	''' <summary>
	''' One handler serves all four toolbars and hides the tooltip when the pointer is over a
	''' toolbar's bar area.
	''' </summary>
	Private Sub Toolbar_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Toolbar1.MouseMove, Toolbar2.MouseMove, Toolbar4.MouseMove, Toolbar3.MouseMove

		Try 
			lblgtooltip.Visible = False
        Catch ex As Exception
            msglog(Err.Description & Space(10) & Me.Name & "_Toolbar_MouseMove")
        End Try
    End Sub

    ''' <summary>
    ''' Button items raise their own mouse-move events, so each listed button is wired here as well
    ''' to hide the tooltip.
    ''' </summary>
    Private Sub ToolbarButton_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _Toolbar1_Button1.MouseMove, _Toolbar1_Button10.MouseMove, _Toolbar1_Button11.MouseMove, _Toolbar1_Button12.MouseMove, _Toolbar1_Button13.MouseMove, _Toolbar1_Button2.MouseMove, _Toolbar1_Button3.MouseMove, _Toolbar1_Button4.MouseMove, _Toolbar1_Button5.MouseMove, _Toolbar1_Button6.MouseMove, _Toolbar1_Button7.MouseMove, _Toolbar1_Button8.MouseMove, _Toolbar1_Button9.MouseMove, _Toolbar2_Button1.MouseMove, _Toolbar2_Button2.MouseMove, _Toolbar2_Button3.MouseMove, _Toolbar2_Button4.MouseMove, _Toolbar2_Button5.MouseMove, _Toolbar2_Button6.MouseMove, _Toolbar2_Button7.MouseMove, _Toolbar3_Button1.MouseMove, _Toolbar4_Button1.MouseMove, _Toolbar4_Button2.MouseMove, _Toolbar4_Button3.MouseMove, _Toolbar4_Button4.MouseMove, _Toolbar4_Button5.MouseMove, _Toolbar4_Button6.MouseMove, _Toolbar4_Button7.MouseMove, _Toolbar4_Button8.MouseMove


        Try
            lblgtooltip.Visible = False
        Catch ex As Exception
            msglog(Err.Description & Space(10) & Me.Name & "_ToolbarButton_MouseMove")
        End Try
    End Sub
	
	''' <summary>
	''' Hides the shared tooltip when the pointer moves over the month label.
	''' </summary>
	Private Sub lbl_month_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lbl_month.MouseMove

        Try
			lblgtooltip.Visible = False
        Catch ex As Exception
            msglog(Err.Description & Space(10) & Me.Name & "_lbl_month_MouseMove")
        End Try
	End Sub
	
	''' <summary>
	''' Hides the shared tooltip when the pointer moves over picCmb.
	''' </summary>
	Private Sub picCmb_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picCmb.MouseMove

        Try
			lblgtooltip.Visible = False
        Catch ex As Exception
            msglog(Err.Description & Space(10) & Me.Name & "_picCmb_MouseMove")
        End Try
	End Sub
	
	''' <summary>
	''' Hides the shared tooltip when the pointer moves over the fradummy frame.
	''' </summary>
	Private Sub fradummy_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles fradummy.MouseMove

        Try
			lblgtooltip.Visible = False
        Catch ex As Exception
            msglog(Err.Description & Space(10) & Me.Name & "_fradummy_MouseMove")
        End Try
	End Sub

    ''' <summary>
    ''' Both GSTR9 menu items call the same routine and differ only in the key string passed to it.
    ''' </summary>
    Private Sub _mnugstr_01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _mnugstr_01.Click
        Try
            GSTR9Annualreturn("GSTR9EXCSUMRET")
        Catch ex As Exception
            msglog(Err.Description & Space(10) & Me.Name & "_mnugstr_01.Click")
        End Try
    End Sub

    Private Sub _mnugstr_02_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _mnugstr_02.Click
        Try
            GSTR9Annualreturn("GSTR9EXCALLDATA")
        Catch ex As Exception
            msglog(Err.Description & Space(10) & Me.Name & "_mnugstr_02.Click")
        End Try
    End Sub

    ''' <summary>
    ''' Opens the GSTR9 summary form through formGenCommon with fixed arguments.
    ''' </summary>
    Private Sub _mnannualsummary02_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _mnannualsummary02.Click
        Try
            formGenCommon(2, "FORMGSTR9SUMMARY3B", -1, 0, True)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & Me.Name & "_mnannualsummary02.Click")
        End Try

    End Sub

''' <summary>
''' Hides a fixed list of frmmain GST form submenu items. Indices 22, 25 and 26 are not on the list
''' and keep their current visibility.
''' </summary>
Private Sub Hide_Menus_HomeWindow()
        Try
            frmmain._mnusubGstForms_0.Visible = False
            frmmain._mnusubGstForms_1.Visible = False
            frmmain._mnusubGstForms_2.Visible = False
            frmmain._mnusubGstForms_3.Visible = False
            frmmain._mnusubGstForms_4.Visible = False
            frmmain._mnusubGstForms_5.Visible = False
            frmmain._mnusubGstForms_6.Visible = False
            frmmain._mnusubGstForms_7.Visible = False
            frmmain._mnusubGstForms_8.Visible = False
            frmmain._mnusubGstForms_9.Visible = False
            frmmain._mnusubGstForms_10.Visible = False
            frmmain._mnusubGstForms_11.Visible = False
            frmmain._mnusubGstForms_12.Visible = False
            frmmain._mnusubGstForms_13.Visible = False
            frmmain._mnusubGstForms_14.Visible = False
            frmmain._mnusubGstForms_15.Visible = False
            frmmain._mnusubGstForms_16.Visible = False
            frmmain._mnusubGstForms_17.Visible = False
            frmmain._mnusubGstForms_18.Visible = False
            frmmain._mnusubGstForms_19.Visible = False
            frmmain._mnusubGstForms_20.Visible = False
            frmmain._mnusubGstForms_21.Visible = False
            frmmain._mnusubGstForms_23.Visible = False
            frmmain._mnusubGstForms_24.Visible = False
            frmmain._mnusubGstForms_27.Visible = False
            frmmain._mnusubGstForms_28.Visible = False
            frmmain._mnusubGstForms_29.Visible = False
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "Hide_Menus_HomeWindow")
        End Try
    End Sub
    ''' <summary>
    ''' Each Tally import menu item passes its own Tag together with the return type. The 2B items
    ''' send GSTR2B and the Purchases items send GSTR2A, so items 0 and 1 of a pair differ only by
    ''' Tag.
    ''' </summary>
    Private Sub mnutallyannual2bpurchases_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _mnutally2BPurchases_0.Click
        Try
            mnutallyimpmain_Click_event(_mnutally2BPurchases_0.Tag, "GSTR2B")
        Catch ex As Exception
            msglog(Err.Description & Space(10) & Me.Name & "mnutallyannual2bpurchases_Click")
        End Try
    End Sub
    ''' <summary>
    ''' Purchases item 0 sends its Tag with GSTR2A.
    ''' </summary>
    Private Sub mnutallyannual2apurchases_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _mnutallyPurchases_0.Click
        Try
            mnutallyimpmain_Click_event(_mnutallyPurchases_0.Tag, "GSTR2A")
        Catch ex As Exception
            msglog(Err.Description & Space(10) & Me.Name & "mnutallyannual2apurchases_Click")
        End Try
    End Sub
    ''' <summary>
    ''' Purchases item 1 takes the same GSTR2A path as item 0 and differs only in the Tag it passes.
    ''' </summary>
    Private Sub mnutallyannual2aimport_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _mnutallyPurchases_1.Click
        Try
            mnutallyimpmain_Click_event(_mnutallyPurchases_1.Tag, "GSTR2A")
        Catch ex As Exception
            msglog(Err.Description & Space(10) & Me.Name & "mnutallyannual2aimport_Click")
        End Try
    End Sub
    ''' <summary>
    ''' 2B item 1 takes the same GSTR2B path as item 0 and differs only in the Tag it passes.
    ''' </summary>
    Private Sub mnutallyannual2bimport_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _mnutally2BPurchases_1.Click
        Try
            mnutallyimpmain_Click_event(_mnutally2BPurchases_1.Tag, "GSTR2B")
        Catch ex As Exception
            msglog(Err.Description & Space(10) & Me.Name & "mnutallyannual2bimport_Click")
        End Try

    End Sub

End Class
