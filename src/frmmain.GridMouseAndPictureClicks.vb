' Mouse, scroll, selection, keyboard and click handlers for the main form's grid and its picture
' controls. They adjust cursors and tooltips, open lists and dialogs, and rotate panels. Grid
' handlers read marker text from hidden column 27 of the row under the mouse to decide what to
' show. The option-button handlers route a gender change into the shared indexing path. Every
' handler funnels errors through its own Errhand label into msglog, tagged with the handler name.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.Windows.Forms
Partial Friend Class frmmain
	Inherits System.Windows.Forms.Form

	Private Sub MSFG1_MouseMoveEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_MouseMoveEvent) Handles msfg1.MouseMoveEvent
		' noicon becomes True once some stage has chosen a cursor, and later stages test it so
		' that only the first matching marker wins. noneed is filled by the cursor helpers and
		' suppresses the tooltip step further down.
		Dim noicon, noneed As Boolean
		On Error GoTo Errhand
		Dim temp_X, temp_Y As Single
		' Offsets are the screen mouse position minus the form's Left and Top, so they are
		' relative to the form rather than to the grid.
		If InStr(1, msfg1.get_TextMatrix(msfg1.MouseRow, 27), "$%NI$%", CompareMethod.Text) > 0 Then
			temp_X = Val(eventSender.MousePosition.X) - Me.Left
			temp_Y = Val(eventSender.MousePosition.y) - Me.Top
			modFunction4.set_handcursor_forcell(msfg1, noicon, temp_X, temp_Y, "NI", noneed)
		End If
		
		If Not noicon Then
			If InStr(1, msfg1.get_TextMatrix(msfg1.MouseRow, 27), "$%WI$%", CompareMethod.Text) > 0 Then
				' The names are swapped here, but temp_Y holds the horizontal offset and is passed
				' first, so the helper still receives X then Y, the same order as the NI call
				' above.
				temp_Y = Val(eventSender.MousePosition.X) - Me.Left
				temp_X = Val(eventSender.MousePosition.y) - Me.Top
				modFunction4.set_handcursor_forcell(msfg1, noicon, temp_Y, temp_X, "WI", noneed)
			End If
		End If
		
		If Not noicon Then
			' The FRM16 marker is honoured only when GST_Software is 0 and the grid sits on the
			' main form itself.
			If (filemodule.GST_Software = 0) Then
				If UCase(Trim(msfg1.FindForm.Name)) = "FRMMAIN" Then
					If InStr(1, msfg1.get_TextMatrix(msfg1.MouseRow, 27), "FRM16", CompareMethod.Text) > 0 Then
						temp_Y = Val(eventSender.MousePosition.X) - Me.Left
						temp_X = Val(eventSender.MousePosition.y) - Me.Top
						modFunction4.set_handcursor_forcell(msfg1, noicon, temp_Y, temp_X, "FRM16", noneed)
					End If
				End If
			End If
		End If
		
		If Not noicon Then
			' In the first column, a row whose column 9 holds "0" gets the arrow cursor instead of
			' any hand cursor.
			If msfg1.MouseCol = 0 Then
				If msfg1.get_TextMatrix(msfg1.MouseRow, 9) = "0" Then
					msfg1.SetMouseIcon(filemodule.curdir1 & "\Icons\Arrow.cur")
					noicon = True
				End If
			End If
		End If
		
		
		
		If Not noicon Then
			If InStr(1, msfg1.get_TextMatrix(msfg1.MouseRow, 27), "$%HLP$%", CompareMethod.Text) > 0 Then
				temp_Y = Val(eventSender.MousePosition.X) - Me.Left
				temp_X = Val(eventSender.MousePosition.y) - Me.Top
				modFunction4.set_handcursor_forcell_for_help(msfg1, noicon, temp_Y, temp_X, "HLP", noneed)
			End If
		End If
		' The tooltip is shown only when CanshowTooltip accepts the raw screen coordinates;
		' otherwise it is hidden so a stale tip does not linger.
		If Not noneed Then
			If modFunction3.CanshowTooltip(CInt(Val(eventSender.MousePosition.x)), CInt(Val(eventSender.MousePosition.y)), msfg1, Me) Then
				modFunction3.showtooltip_new(Me.lblgtooltip, Me.msfg1, "", msfg1.MouseRow, Val(eventSender.MousePosition.x) - Me.Left, Val(eventSender.MousePosition.y))
			Else
				lblgtooltip.Visible = False
			End If
		End If

        ' If no stage picked a cursor, the icon is cleared to restore the grid's default.
        If Not noicon Then
            msfg1.SetMouseIcon("")
        End If

        Exit Sub
Errhand: 
        msglog(Err.Description & Space(10) & "MSFG1_MouseMove", False, True)
	End Sub
	
	
	''' <summary>
	''' Splits the current row's column 16 at its last "?" into the shared xlpath and sheetname,
	''' ignoring the first two characters. For example "xxC:\a.xlsx?Data" gives path "C:\a.xlsx" and
	''' sheet "Data", while text without "?" gets sheet "Sheet1". It then shows frmexcelpath modally
	''' and rebuilds "path?sheet" from the shared fields after the dialog. It returns an empty
	''' string when the path is blank.
	''' </summary>
	Private Function userxlpath() As String
		On Error GoTo Errhand
		xlpath = Trim(Mid(msfg1.get_TextMatrix(msfg1.Row, 16), 3))
		If InStrRev(xlpath, "?") > 0 Then
			sheetname = Mid(xlpath, InStrRev(xlpath, "?") + 1)
			xlpath = Mid(xlpath, 1, InStrRev(xlpath, "?") - 1)
		Else
			sheetname = "Sheet1"
		End If
        frmexcelpath.ShowDialog()
        ' The dialog is disposed only if it is no longer registered as loaded, so a form still in
        ' use is not torn down.
        If IsFormLoaded("frmexcelpath", "") = False Then
            frmexcelpath.Dispose()
        End If
        can_pro = False
		If Trim(xlpath) <> "" Then
			userxlpath = Trim(xlpath) & "?" & sheetname
		Else
			userxlpath = ""
		End If
		
		Exit Function
Errhand: 
		msglog(Err.Description & Space(10) & "userxlpath", False, True)
		
	End Function
	
	Private Sub MSFG1_MouseUpEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_MouseUpEvent) Handles msfg1.MouseUpEvent
		
		On Error GoTo Errhand
        ' The guard stops the click while another mode blocks user actions, before anything is
        ' recorded in proc_stack.
        If avoiduser_action("MSFG1_MouseUpEvent") Then Exit Sub
        '******** used to stop if any flag is true ,user trying to perform this action, for example: Traces report screen open in grid edit mode
        proc_stack &= ">bt"
        ' The real work is delegated to the shared grid handler; the trailing 1 is passed through
        ' unchanged.
        grid_mouseup_event(msfg1, eventArgs.button, eventArgs.shift, eventArgs.x, eventArgs.y, 1)
        '******** used for some action to perform when link cell clicked.
		
		
		
		Exit Sub
Errhand: 
		msglog(Err.Description & Space(10) & "MSFG1_MouseUp", False, True)
		
	End Sub
	
	
	Private Sub MSFG1_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles msfg1.Scroll
		
		On Error GoTo Errhand
        ' Any floating controls are hidden on scroll because their positions no longer match the
        ' visible rows.
        makeinvisible()
        dontgolostfocus = False
		' ai holds the TopRow seen on the previous scroll. When the grid scrolls upward and lands
		' on row 20, it is snapped to row 0. For example, a move from 25 to 20 becomes 0.
		If ai > msfg1.TopRow Then
			If msfg1.TopRow = 20 Then
				msfg1.TopRow = 0
			End If
		End If
		
		ai = msfg1.TopRow
		Exit Sub
Errhand: 
		msglog(Err.Description & Space(10) & "MSFG1_Scroll", False, True)
	End Sub
	Dim ai As Integer
	
	
	Private Sub MSFG1_SelChange(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles msfg1.SelChange
		
		On Error GoTo Errhand
		' Without grid focus, the selection is collapsed to the single active cell so that no
		' multi-cell range remains.
		If Gridfocus = False Then
			msfg1.RowSel = msfg1.Row
			msfg1.ColSel = msfg1.Col
		End If
		pictooltip.Visible = False
		lbltooltip.Visible = False
		lstsalaryitems_position(0, lbltooltip)
		Exit Sub
Errhand: 
		msglog(Err.Description & Space(10) & "MSFG1_SelChange", False, True)
	End Sub
	
	
	Private Sub msfgfocus_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles msfgfocus.Enter
		
		On Error GoTo Errhand
		focus_flag = True
		Exit Sub
Errhand: 
		msglog(Err.Description & Space(10) & "msfgfocus_GotFocus", False, True)
	End Sub
	
	
	Private Sub optfemale_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optfemale.CheckedChanged
		' CheckedChanged fires for both the button being cleared and the one being set, so only
		' the newly checked one reacts. This gives one gender update per switch.
		If eventSender.Checked Then
			
			On Error GoTo Errhand
			' This skips work while the form is loading values, so that populating the control
			' does not count as a user edit.
			If IsInitializing Then Exit Sub
			setflags_forfile_edit(False)
			If Not filemodule.fResStatus Then ChkandCallProcessIndexes("GENDER", True, "", False)
			Exit Sub
Errhand: 
			msglog(Err.Description & Space(10) & "optfemale_Click", False, True)
			
		End If
	End Sub
	
	
	Private Sub optfemale_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles optfemale.KeyPress
		Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
		On Error GoTo Errhand
		' Enter is turned into a Tab so the keyboard moves to the next field.
		If KeyAscii = System.Windows.Forms.Keys.Return Then
			SendKeysNew("{tab}", False)
		End If
		
		GoTo EventExitSub
Errhand: 
		msglog(Err.Description & Space(10) & "optfemale_KeyPress", False, True)
		
EventExitSub: 
		' The key is written back and marked handled when KeyAscii is zero. This is the VB6-style
		' way of swallowing a keystroke.
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	
	Private Sub optmale_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optmale.CheckedChanged
		' Same pattern as the female button: only the button that becomes checked marks the file
		' edited and re-indexes on GENDER.
		If eventSender.Checked Then
			
			On Error GoTo Errhand
			If IsInitializing Then Exit Sub
			setflags_forfile_edit(False)
			If Not filemodule.fResStatus Then ChkandCallProcessIndexes("GENDER", True, "", False)
			Exit Sub
Errhand: 
			msglog(Err.Description & Space(10) & "optmale_Click", False, True)
			
		End If
	End Sub
	
	
	Private Sub optmale_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles optmale.KeyPress
		Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
		On Error GoTo Errhand
		If KeyAscii = System.Windows.Forms.Keys.Return Then
			SendKeysNew("{tab}", False)
		End If
		
		GoTo EventExitSub
Errhand: 
		msglog(Err.Description & Space(10) & "optmale_KeyPress", False, True)
		
EventExitSub: 
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	
	Private Sub pbdemohelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles pbdemohelp.Click
		
		On Error GoTo Errhand
        CheckAndShell(curdir1 & "\ST Help\WinHelp.exe", GetGlobalConstantValue("GSTdemolimit_Help", ""), False, AppWinStyle.NormalFocus, -1, "")
		
		Exit Sub
Errhand: 
		msglog(Err.Description & Space(10) & "pbdemohelp_Click", False, True)
	End Sub
	
	
	Private Sub Picasstyear1_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Picasstyear1.MouseMove
		Dim Button As Integer = eventArgs.Button \ &H100000
		Dim Index As Integer
		Dim Shift As Integer = System.Windows.Forms.Control.ModifierKeys \ &H10000
		Dim x As Single = VB6.PixelsToTwipsX(eventArgs.X)
		Dim y As Single = VB6.PixelsToTwipsY(eventArgs.Y)
		
		' The control index selects which tooltip to attach. The tips are set only when
		' GST_Software is 1.
		Index = Picasstyear1.GetIndex(eventSender)
		On Error GoTo Errhand
		
		
		
		If filemodule.GST_Software = 1 Then
			If Index = 1 Then
				ToolTip1.SetToolTip(Picasstyear1(1), "Change Tax-Payer Type")
			ElseIf Index = 0 Then 
				ToolTip1.SetToolTip(Picasstyear1(0), "Change Financial Year")
			End If
		End If
		
		
		
		Exit Sub
Errhand: 
		msglog(Err.Description & Space(10) & "Picasstyear1_MouseMove", False, True)
	End Sub
	
	
	Private Sub picCmb_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PicCmb.Click
        Dim sCmd, stmp, Caption, sMessage As String
		
		Dim Index As Integer = PicCmb.GetIndex(eventSender)
		On Error GoTo Errhand
        ' The comparison is between strings, which orders four-digit years correctly, so years
        ' before 2024 do nothing.
        If ay_First_part < "2024" Then Exit Sub

		' Index 0 targets text slot 22 and index 1 slot 21 through the shared curtxt.
		If Index = 0 Then
			curtxt = 22
		ElseIf Index = 1 Then 
			curtxt = 21
		End If
		' The lists depend on txtname(8) being non-blank. With a value, a successful load moves
		' focus into the matching list if it is showing; a failed load shows the Pin Code hint
		' tooltip instead.
		If Trim(txtname(8).Text) <> "" Then
			If Loadlist_Pincode(Index, CShort(curtxt), "", False, False, False, True) Then
				If lstPin.Item(Index).Visible Then lstPin.Item(Index).Focus()
			Else
				Me.showXmltooltip("This list will appear based on Pin Code. Please enter a valid Pin Code.", Me.pictooltip, Me.lbltooltip, txtname.Item(22), Nothing, Nothing, Nothing, 0, 0)
			End If
		Else
			' With no value, years from 2050 on go through the message routine with code 2188, and
			' earlier years show the same tooltip hint.
			If ay_First_part >= "2050" Then
				sCmd = "2188"
				stmp = ""
				Caption = ""
				sMessage = ""
                MsgWelrezo(sCmd, stmp, Caption, sMessage)
            Else
                Me.showXmltooltip("This list will appear based on Pin Code. Please enter a valid Pin Code.", Me.pictooltip, Me.lbltooltip, txtname.Item(22), Nothing, Nothing, Nothing, 0, 0)
			End If
			
		End If
		
		
		Exit Sub
Errhand: 
		msglog(Err.Description & Space(10) & "picCmb_Click", False, True)
		
	End Sub
	
	
	Private Sub picdummy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles picdummy.Click
		
		On Error GoTo Errhand
		LSTGridVisibility(False)
		
		Exit Sub
Errhand: 
		msglog(Err.Description & Space(10) & "picdummy_Click", False, True)
		
	End Sub
	
	Private Sub PicfreeOffer_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PicfreeOffer.Click
		On Error GoTo Errhand
        ' The toolbar button is looked up by its "GST" key and its click handler is invoked
        ' directly, so this picture acts as that button.
        Toolbar4_ButtonClick(Me.Toolbar(4).Items.Item(toolbar_index(Me.Toolbar(4), "GST")), False)
		
		Exit Sub
Errhand: 
		msglog(Err.Description & Space(10) & "PicfreeOffer_Click", False, True)
		
	End Sub
	Private Sub picleft_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles picleft.Click
		Dim mytag As String
		Dim i As Integer
		Dim Index As Integer = picleft.GetIndex(eventSender)
		On Error GoTo Errhand
        Dim pre_index As Integer
        mytag = UCase(Trim(CStr(picleft(Index).Tag)))

        ' PIC_LEFT hides the visible panel and shows the next one, wrapping by Mod and placing it
        ' 500 twips right of frapanel. When GST_Software is 1 and the next panel is 2, the loop
        ' continues onto it and advances again. For example, with four panels and panel 1 showing,
        ' the result ends on panel 3.
        If mytag = "PIC_LEFT" Then
            For i = 0 To framovepannel.Count - 1
                If framovepannel(i).Visible Then
                    framovepannel(i).Visible = False
                    framovepannel((i + 1) Mod framovepannel.Count).Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(frapanel.Left) + 500)
                    framovepannel((i + 1) Mod framovepannel.Count).Visible = True
                    'GST_Software for Gst only form 0 to 3
                    If filemodule.GST_Software = 1 And ((i + 1) Mod framovepannel.Count) = 2 Then
                        'do nothing
                    Else
                        Exit For
                    End If
                End If
            Next
        ElseIf mytag = "PIC_RIGHT" Then
            For i = 0 To framovepannel.Count - 1
                If framovepannel(i).Visible Then
                    framovepannel(i).Visible = False
                    ' PIC_RIGHT steps backward, wrapping index 0 round to the last panel.
                    If i - 1 = -1 Then
                        pre_index = framovepannel.Count - 1
                    Else
                        pre_index = i - 1
                    End If
                    framovepannel(pre_index).Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(frapanel.Left) + 500)
                    framovepannel(pre_index).Visible = True
                    'GST_Software for Gst only form 0 to 3
                    If filemodule.GST_Software = 1 And pre_index = 2 Then
                        'do nothing
                    Else
                        Exit For
                    End If
                End If
            Next
        End If


        Exit Sub
Errhand: 
        msglog(Err.Description & Space(10) & "picleft_click", False, True)
    End Sub

    Private Sub picleft_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles picleft.MouseMove
        Dim Button As Integer = eventArgs.Button \ &H100000
        Dim Shift As Integer = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim x As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim y As Single = VB6.PixelsToTwipsY(eventArgs.Y)
        Dim Index As Integer = picleft.GetIndex(eventSender)
        On Error GoTo Errhand
        Dim mytag As String = UCase(Trim(CStr(picleft(Index).Tag)))
        ' On hover, the arrow under the mouse gets its highlighted image and the other is reset to
        ' normal, so only one arrow looks active.
        If mytag = "PIC_LEFT" Then
            picleft(0).Image = ImageFromFile(curdir1 & "\icons\pleftmove.bmp")
            picleft(1).Image = ImageFromFile(curdir1 & "\icons\pright.bmp")
        ElseIf mytag = "PIC_RIGHT" Then
            picleft(1).Image = ImageFromFile(curdir1 & "\icons\prightmove.bmp")
            picleft(0).Image = ImageFromFile(curdir1 & "\icons\pleft.bmp")
        End If

        Exit Sub
Errhand:
        msglog(Err.Description & Space(10) & "picleft_MouseMove", False, True)
    End Sub

    Public Sub picNext_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles picNext.Click

        On Error GoTo Errhand
        ' In GST mode the next window opens only when importall is 0; otherwise the form switches
        ' mode.
        If filemodule.GST_Software = 1 Then
            If importall = 0 Then GSTNext_Window()
        Else
            Call Me.changemode()
        End If

        Exit Sub
Errhand:
        msglog(Err.Description & Space(10) & "picNext_Click", False, True)
    End Sub

End Class
