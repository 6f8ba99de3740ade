' Implements a custom message box. A caller fills lblmsg, optional lblMore and cmdHelp.Tag, sets
' Tag to the message type, shows the needed buttons and the picture, and then calls Set_FormWidth.
' Set_FormWidth sizes the form and shows the text either in lblmsg or, when the text holds `$`
' markup, as a bitmap that FormatMsg draws into picmsg. Resize and Shown then stack the buttons
' below the text. Each button handler calls Cmd_Click_Event, which writes the result into the
' shared MessageRetVal, chosen by Tag, and saves the "show never" choice. It then closes the form
' with form_closed_in_code set, so FormClosing does not record the answer a second time. The form
' also keeps the shared flags IsfrmmsgLoad, FrmMsg_Loaded and AvoidfrmActivated in step.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class frmmsg
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Key under which the "show never" choice is saved. A leading $SRVR$ or $SETTING$ (matched
    ''' without regard to case) sends it to another store, and Cmd_Click_Event strips that prefix
    ''' from this field in place.
    ''' </summary>
    Public RowNameInCompInfo As String
    '******************************************************************************
    '*    Form Name                     :frmmsg
    '*    Form Description              :Creates Msg form dynamically
    '******************************************************************************

	Const Button_space As Integer = 500
    ''' <summary>
    ''' When this is 0 and chkShowNever is unchecked, Cmd_Click_Event saves nothing. Any other
    ''' value, or a checked box, makes it save the choice.
    ''' </summary>
    Public TimePeriod As Byte
	''' <summary>
	''' Set by each button handler just before Me.Close. FormClosing reads it and clears it, so a
	''' close started by a button is not treated as the user closing the window.
	''' </summary>
	Public form_closed_in_code As Boolean = False
	''' <summary>
	''' Becomes 1 at the end of frmmsg_Load. The first Activated event that follows sets it back to
	''' 0.
	''' </summary>
	Dim frmmsg_loadcompleted As Byte = 0

	''' <summary>
	''' IsInitializing stays True while InitializeComponent runs, so that frmmsg_Resize returns at
	''' once for the resize events that the designer code raises. frm_load_manual then sets the icon
	''' and registers the form before the caller can lay it out.
	''' </summary>
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		IsInitializing = True
		'This call is required by the Windows Form Designer.
		InitializeComponent()
		IsInitializing = False
		frm_load_manual()
	End Sub

    ''' <summary>
    ''' Records the OK answer (MessageRetVal 1), then closes the form. cmdNo, cmdYes, cmdcontinue
    ''' and cmdcancel follow the same close sequence with their own codes.
    ''' </summary>
    Private Sub Cmdok_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdok.Click
        On Error GoTo ErrHandler
        ' syncLockFlag goes True only after the answer is stored. If Close then raises, the
        ' handler clears form_closed_in_code so that a later close by the user is still handled by
        ' FormClosing.
        Dim syncLockFlag As Boolean = False
        Cmd_Click_Event(1)
        syncLockFlag = True
        form_closed_in_code = True
        ' AvoidfrmActivated stays 1 only around Select. That makes frmmsg_Activated return early
        ' if Select raises an Activated event before the handle exists.
        AvoidfrmActivated = 1
        If Me.IsHandleCreated = False Then Me.Select()
        AvoidfrmActivated = 0
        Me.Close()
        syncLockFlag = False
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "frmmsg_cmdOk_Click", False, True)
        If syncLockFlag = True Then form_closed_in_code = False
    End Sub
	
	''' <summary>
	''' Turns the button code (1 OK, 2 Cancel/Continue, 6 Yes, 7 No) into MessageRetVal, then saves
	''' the "show never" checkbox. Any error is logged here and goes no further, so the calling
	''' handler still closes the form.
	''' </summary>
	Private Sub Cmd_Click_Event(ByRef cmd As Integer)
		Dim tempCont As Boolean
		On Error GoTo err_cmdOk
        Dim tempdate As String
        ' Today's date as day, abbreviated month name and four-digit year. It is saved next to
        ' each "show never" flag.
        tempdate = VB6.Format(Today, "dd-mmm-yyyy")

        ' With the default Tag the results match MsgBoxResult: OK 1, Cancel 2, Yes 6, No 7. Tags
        ' 8, 9, 12, 16 and 17 give their own codes instead. For example, with Tag "9", Yes gives
        ' 10, No gives 11 and Cancel/Continue gives 12.
        Select Case cmd
            Case 1
                MessageRetVal = 1
            Case 6
                Select Case Me.Tag
                    Case CStr(8)
                        MessageRetVal = 8
                    Case CStr(9)
                        MessageRetVal = 10
                    Case CStr(12)
                        MessageRetVal = 13
                    Case CStr(17)
                        MessageRetVal = 18
                    Case Else
                        MessageRetVal = 6
                End Select
            Case 7
                Select Case Me.Tag
                    Case CStr(8)
                        MessageRetVal = 9
                    Case CStr(9)
                        MessageRetVal = 11
                    Case CStr(12)
                        MessageRetVal = 14
                    Case CStr(16)
                        MessageRetVal = 17
                    Case CStr(17)
                        MessageRetVal = 20
                    Case Else
                        MessageRetVal = 7
                End Select
            ' Both cmdcontinue and cmdcancel call this with code 2, so the two buttons always give
            ' the same result for a given Tag.
            Case 2
                Select Case Me.Tag
                    Case CStr(9)
                        MessageRetVal = 12
                    Case CStr(17)
                        MessageRetVal = 19
                    Case Else
                        MessageRetVal = 2
                End Select
        End Select

        ' tempCont is True, meaning skip saving, only when TimePeriod is 0 and the box is
        ' unchecked. Every other pairing writes the flag below.
        If TimePeriod = 0 AndAlso chkShowNever.CheckState = System.Windows.Forms.CheckState.Unchecked Then tempCont = True

        If tempCont = False Then
            ' Because of the position-1 test, the prefix must begin the key. Mid then keeps only
            ' the text after it, so "$SRVR$Backup" becomes "Backup". That stripped name is saved
            ' to the server settings grid with "1" when the box is checked and "0" when it is not.
            If InStr(1, RowNameInCompInfo, "$SRVR$", CompareMethod.Text) = 1 Then
                RowNameInCompInfo = Mid(RowNameInCompInfo, InStr(1, RowNameInCompInfo, "$SRVR$", CompareMethod.Text) + Len("$SRVR$"))
                If chkShowNever.CheckState = System.Windows.Forms.CheckState.Checked Then
                    SaveCompInfoToGrid(MDIItax.Msfg_ServerSetting, RowNameInCompInfo, tempdate, "1", Nothing, False, False, False)
                Else
                    SaveCompInfoToGrid(MDIItax.Msfg_ServerSetting, RowNameInCompInfo, tempdate, "0", Nothing, False, False, False)
                End If
            ElseIf InStr(1, RowNameInCompInfo, "$SETTING$", CompareMethod.Text) = 1 Then
                ' The $SETTING$ prefix is stripped the same way. The setting is then written
                ' through GetCurSetting, and its sense is reversed: a checked "show never" stores
                ' "NO" and an unchecked one stores "YES".
                RowNameInCompInfo = Mid(RowNameInCompInfo, InStr(1, RowNameInCompInfo, "$SETTING$", CompareMethod.Text) + Len("$SETTING$"))
                If chkShowNever.CheckState = System.Windows.Forms.CheckState.Checked Then
                    GetCurSetting(frmmain.MsfgInter(0), RowNameInCompInfo, 1, True, "NO", False)
                Else
                    GetCurSetting(frmmain.MsfgInter(0), RowNameInCompInfo, 1, True, "YES", False)
                End If
            Else
                ' Keys with no prefix go to the user info grid, using the same "1"/"0" rule.
                If chkShowNever.CheckState = System.Windows.Forms.CheckState.Checked Then
                    SaveCompInfoToGrid(MDIItax.Msfg_UserInfo, RowNameInCompInfo, tempdate, "1", Nothing, False, False, False)
                Else
                    SaveCompInfoToGrid(MDIItax.Msfg_UserInfo, RowNameInCompInfo, tempdate, "0", Nothing, False, False, False)
                End If
            End If
            ' After the branch chosen above, the key, now free of any prefix, is also written to
            ' Msfg_UserInfo with the same "1"/"0" value.
            If chkShowNever.CheckState = System.Windows.Forms.CheckState.Checked Then
                SaveCompInfoToGrid(MDIItax.Msfg_UserInfo, RowNameInCompInfo, tempdate, "1", Nothing, False, False, False)
            Else
                SaveCompInfoToGrid(MDIItax.Msfg_UserInfo, RowNameInCompInfo, tempdate, "0", Nothing, False, False, False)
            End If
        End If

        Exit Sub
err_cmdOk:
        msglog(Err.Description & Space(10) & "frmmsg_Cmd_Click_Event", False, True)
    End Sub
	
	''' <summary>
	''' Does nothing while AvoidfrmActivated is 1. Otherwise the first activation after frmmsg_Load
	''' only clears frmmsg_loadcompleted.
	''' </summary>
	Private Sub frmmsg_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
        On Error GoTo ErrHandler
		If AvoidfrmActivated = 1 Then
			Exit Sub
		End If
		If frmmsg_loadcompleted = 0 Then
			Exit Sub
		End If
		frmmsg_loadcompleted = 0
		Exit Sub
ErrHandler: 
		msglog(Err.Description & Space(10) & "Form_Activate", False, True)
	End Sub
	
    ''' <summary>
    ''' Keyboard shortcuts apply only while both Yes and No are showing. Y acts as Yes, N acts as
    ''' No, and the event is then marked handled.
    ''' </summary>
    Private Sub frmmsg_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim KeyCode As Integer = eventArgs.KeyCode
        Dim Shift As Integer = eventArgs.KeyData \ &H10000
        On Error GoTo ErrHandler
        If cmdYes.Visible And cmdNo.Visible Then
            If KeyCode = System.Windows.Forms.Keys.Y Then
                cmdYes_Click(cmdYes, New System.EventArgs())
            ElseIf KeyCode = System.Windows.Forms.Keys.N Then
                cmdNo_Click(cmdNo, New System.EventArgs())
            End If
            ' KeyCode becomes 0 even for keys other than Y and N, so every key pressed while
            ' Yes/No are showing is marked handled.
            KeyCode = 0
        End If
        If KeyCode = 0 Then eventArgs.Handled = True
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "frmmsg_Form_KeyDown", False, True)
    End Sub
	
    ''' <summary>
    ''' frm_load_manual has already run from the constructor. Calling it again registers the form
    ''' again, but its guard on IsfrmmsgLoad keeps the one-time setup from running twice.
    ''' </summary>
    Public Sub frmmsg_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error GoTo ErrHandler
        frm_load_manual()
        FrmMsg_Loaded = True
        ' FrmMsg_Loaded has to be True before this call. frmmsg_Resize returns without doing
        ' anything while it is False.
        frmmsg_Resize(eventSender, eventArgs)
        lblMoreDet.Cursor = New System.Windows.Forms.Cursor(curdir1 & "\Icons\link.ico")
        'this variable is used to avoid frmmsg activated event when a msg displayed from another msg form.
        frmmsg_loadcompleted = 1
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "frmmsg_Load", False, True)
    End Sub
	
    ''' <summary>
    ''' Handles a close by the window's close box, when no button started the close. Tag "0"
    ''' (OkOnly) counts as OK, and Tags "3" and "6" count as Cancel, which with Cmd_Click_Event's
    ''' default mapping gives MessageRetVal 2. Other Tags leave MessageRetVal unchanged.
    ''' </summary>
    Private Sub frmmsg_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim Cancel As Boolean = eventArgs.Cancel
        Dim UnloadMode As System.Windows.Forms.CloseReason = eventArgs.CloseReason
        On Error GoTo ErrHandler
        Dim msgTag As String
        Dim tempform_closed_in_code As Boolean = False
        ' The flag is copied and cleared at once, so it covers only this one close.
        If form_closed_in_code = True Then tempform_closed_in_code = True : form_closed_in_code = False

        msgTag = Me.Tag
        If UnloadMode = System.Windows.Forms.CloseReason.UserClosing And Not tempform_closed_in_code Then
            Select Case msgTag
                Case MsgBoxStyle.OkOnly
                    Cmd_Click_Event(1)
                Case 3
                    Cmd_Click_Event(2)
                Case 6
                    Cmd_Click_Event(2)
            End Select
        End If
        ' Cancel is the value read at entry and is written back unchanged, so this handler never
        ' stops the form from closing, not even after an error.
        eventArgs.Cancel = Cancel
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "frmmsg_QueryUnload", False, True)
        'on error in QueryUnload can be passed as true so that the form can be closed without any problem.
        eventArgs.Cancel = Cancel
    End Sub
	
    ''' <summary>
    ''' Lays the form out from top to bottom: text, then the buttons 250 twips below it, then the
    ''' checkbox Button_space twips lower, then the optional extra-detail labels, and sizes the form
    ''' to fit. It returns early until the form is set up and fully loaded. Set_FormWidth and
    ''' lblMoreDet_Click call it directly.
    ''' </summary>
    Private Sub frmmsg_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
        On Error GoTo ErrHandler
        If IsfrmmsgLoad = 0 Then Exit Sub
        If IsInitializing Then Exit Sub
        If FrmMsg_Loaded = False Then Exit Sub
		' Changing Me.Top and Me.Height below raises Resize again. The static ResizingNow flag
		' makes that nested call return, and the flag is cleared on both exit paths.
		Static ResizingNow As Boolean
		If ResizingNow Then Exit Sub
		ResizingNow = True
		Dim tempwidth As Integer
		If lblMore.Text <> "" Then
            ' When there is extra text, the form's top is placed at one sixth of the primary
            ' screen height, which leaves room for it to grow. Otherwise the form is centred
            ' vertically on the primary screen.
            Me.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height) / 6)
		Else
            Me.Top = VB6.TwipsToPixelsY((VB6.PixelsToTwipsY(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height) - VB6.PixelsToTwipsY(Me.Height)) / 2)
		End If
        ' Every button row is placed relative to lblmsg. Set_FormWidth sets lblmsg.Height (and
        ' copies picmsg's height into it) before it calls this routine.
        cmdok.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(lblmsg.Top) + VB6.PixelsToTwipsY(lblmsg.Height) + 250)
        chkShowNever.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(cmdok.Top) + Button_space)
        cmdok.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.Width) / 2 - VB6.PixelsToTwipsX(cmdok.Width) / 2)
		' The space added below the buttons grows with what is visible: 700 twips when only the
		' buttons show, 1000 with the checkbox, 1500 with the "more details" link. When lblMore is
		' visible the height follows lblMore instead.
		If lblMore.Visible = False Then
			If lblMoreDet.Visible = False Then
				If chkShowNever.Visible = False Then
                    Me.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(cmdok.Top) + VB6.PixelsToTwipsY(cmdok.Height) + 700)
				Else
                    Me.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(cmdok.Top) + VB6.PixelsToTwipsY(cmdok.Height) + 1000)
				End If
			Else
                Me.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(cmdok.Top) + VB6.PixelsToTwipsY(cmdok.Height) + 1500)
			End If
		Else
			' lblMore begins four button-heights below the top of the button row. It is
			' left-aligned with the checkbox and is 650 twips narrower than the form.
			lblMore.Left = chkShowNever.Left
            lblMore.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(cmdok.Top) + VB6.PixelsToTwipsY(cmdok.Height) * 4)
            lblMore.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.Width) - 650)
            Me.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(lblMore.Top) + VB6.PixelsToTwipsY(lblMore.Height) + 1000)
		End If
        ' The "more details" link sits two button-heights below the top of the button row and two
        ' button-widths to the right of cmdok's left edge.
        lblMoreDet.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(cmdok.Top) + VB6.PixelsToTwipsY(cmdok.Height) * 2)
        lblMoreDet.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(cmdok.Left) + VB6.PixelsToTwipsX(cmdok.Width) * 2)
        cmdYes.Top = cmdok.Top
        cmdNo.Top = cmdok.Top
        cmdHelp.Top = cmdYes.Top
        cmdcontinue.Top = cmdok.Top
        cmdcancel.Top = cmdok.Top
        'set all the command buttons to their appropriate position.
        If cmdHelp.Visible Then
            ' With Help showing, the group is centred on the form, with 500 twips between buttons.
            ' For example, OK and Help alone put OK's right edge 250 twips left of centre and Help
            ' 500 twips past OK.
            If cmdok.Visible Then
                cmdok.Left = VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(Me.Width) / 2) - (VB6.PixelsToTwipsX(cmdok.Width) + 250))
                cmdHelp.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(cmdok.Left) + VB6.PixelsToTwipsX(cmdok.Width) + 500)
            ElseIf cmdYes.Visible Then
                ' The width for this group counts cmdcontinue's width even when only cmdcancel is
                ' showing. It also allows 1500 twips, which is three 500-twip gaps.
                If cmdcontinue.Visible Or cmdcancel.Visible Then
                    tempwidth = VB6.PixelsToTwipsX(cmdYes.Width) + VB6.PixelsToTwipsX(cmdNo.Width) + VB6.PixelsToTwipsX(cmdcontinue.Width) + VB6.PixelsToTwipsX(cmdHelp.Width) + 1500
                    cmdYes.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.Width) / 2 - tempwidth / 2)
                    cmdNo.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(cmdYes.Left) + VB6.PixelsToTwipsX(cmdYes.Width) + 500)
                    If cmdcontinue.Visible = True Then
                        cmdcontinue.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(cmdNo.Left) + VB6.PixelsToTwipsX(cmdNo.Width) + 500)
                        cmdHelp.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(cmdcontinue.Left) + VB6.PixelsToTwipsX(cmdcontinue.Width) + 500)
                    ElseIf cmdcancel.Visible = True Then
                        cmdcancel.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(cmdNo.Left) + VB6.PixelsToTwipsX(cmdNo.Width) + 500)
                        cmdHelp.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(cmdcancel.Left) + VB6.PixelsToTwipsX(cmdcancel.Width) + 500)
                    End If
                Else
                    ' Yes, No and Help are given two 500-twip gaps, 1000 in all.
                    tempwidth = VB6.PixelsToTwipsX(cmdYes.Width) + VB6.PixelsToTwipsX(cmdNo.Width) + VB6.PixelsToTwipsX(cmdHelp.Width) + 1000
                    cmdYes.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.Width) / 2 - tempwidth / 2)
                    cmdNo.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(cmdYes.Left) + VB6.PixelsToTwipsX(cmdYes.Width) + 500)
                    cmdHelp.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(cmdNo.Left) + VB6.PixelsToTwipsX(cmdNo.Width) + 500)
                End If
            End If
        Else
            ' Without Help, Yes and No come first, and Cancel or Continue follows 500 twips after
            ' No. Cancel takes the slot when both are visible.
            If cmdcontinue.Visible Or cmdcancel.Visible Then
                tempwidth = VB6.PixelsToTwipsX(cmdYes.Width) + VB6.PixelsToTwipsX(cmdNo.Width) + VB6.PixelsToTwipsX(cmdcontinue.Width) + 1000
                cmdYes.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.Width) / 2 - tempwidth / 2)
                cmdNo.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(cmdYes.Left) + VB6.PixelsToTwipsX(cmdYes.Width) + 500)
                If cmdcancel.Visible = True Then
                    cmdcancel.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(cmdNo.Left) + VB6.PixelsToTwipsX(cmdNo.Width) + 500)
                ElseIf cmdcontinue.Visible = True Then
                    cmdcontinue.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(cmdNo.Left) + VB6.PixelsToTwipsX(cmdNo.Width) + 500)
                End If
            Else
                ' A bare Yes/No pair is centred as a block of both widths plus 500 twips. When
                ' only OK is visible it stays centred, as set above.
                If cmdYes.Visible Then
                    tempwidth = VB6.PixelsToTwipsX(cmdYes.Width) + VB6.PixelsToTwipsX(cmdNo.Width) + 500
                    cmdYes.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.Width) / 2 - tempwidth / 2)
                    cmdNo.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(cmdYes.Left) + VB6.PixelsToTwipsX(cmdYes.Width) + 500)
                End If
            End If
        End If
        ResizingNow = False
        Exit Sub
ErrHandler:
        ' ResizingNow is cleared before logging. Otherwise, after an error, every later resize
        ' would be skipped.
        ResizingNow = False
        msglog(Err.Description & Space(10) & "frmmsg_Resize", False, True)
    End Sub
	
    ''' <summary>
    ''' Resets the shared load flags and unregisters the form, so that the next message form runs
    ''' its one-time setup in frm_load_manual again.
    ''' </summary>
    Private Sub frmmsg_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        On Error GoTo ErrHandler
        IsfrmmsgLoad = 0
        FrmMsg_Loaded = False
        Unset_loadedformslist(Me.Name)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "frmmsg_Unload", False, True)
    End Sub
	
    ''' <summary>
    ''' Records the No answer (7, or the Tag-specific code) and closes the form the same way
    ''' Cmdok_Click does.
    ''' </summary>
    Private Sub cmdNo_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNo.Click
        On Error GoTo ErrHandler
        Dim syncLockFlag As Boolean = False
        Cmd_Click_Event(7)
        syncLockFlag = True
        form_closed_in_code = True
        AvoidfrmActivated = 1
        If Me.IsHandleCreated = False Then Me.Select()
        AvoidfrmActivated = 0
        Me.Close()
        syncLockFlag = False
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "frmmsg_cmdNo_Click", False, True)
        If syncLockFlag = True Then form_closed_in_code = False
    End Sub
	
    ''' <summary>
    ''' Records the Yes answer (6, or the Tag-specific code) and closes the form the same way
    ''' Cmdok_Click does.
    ''' </summary>
    Private Sub cmdYes_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdYes.Click
        On Error GoTo ErrHandler
        Dim syncLockFlag As Boolean = False
        Cmd_Click_Event(6)
        syncLockFlag = True
        form_closed_in_code = True
        AvoidfrmActivated = 1
        If Me.IsHandleCreated = False Then Me.Select()
        AvoidfrmActivated = 0
        Me.Close()
        syncLockFlag = False
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "frmmsg_cmdYes_Click", False, True)
        If syncLockFlag = True Then form_closed_in_code = False
    End Sub
	
    ''' <summary>
    ''' Shows the extra text and lays the form out again. frmmsg_Resize places lblMore below the
    ''' buttons and makes the form taller to hold it.
    ''' </summary>
    Private Sub lblMoreDet_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblMoreDet.Click
        On Error GoTo ErrHandler
        lblMore.Visible = True
        frmmsg_Resize(Me, New System.EventArgs())
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Arrow
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "frmmsg_lblMoreDet_click", False, True)
    End Sub
	
    ''' <summary>
    ''' Records code 2 and closes the form the same way Cmdok_Click does.
    ''' </summary>
    Private Sub cmdcontinue_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdcontinue.Click
        On Error GoTo ErrHandler
        Dim syncLockFlag As Boolean = False
        Cmd_Click_Event(2)
        syncLockFlag = True
        form_closed_in_code = True
        AvoidfrmActivated = 1
        If Me.IsHandleCreated = False Then Me.Select()
        AvoidfrmActivated = 0
        Me.Close()
        syncLockFlag = False
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "CmdContinue_Click", False, True)
        If syncLockFlag = True Then form_closed_in_code = False
    End Sub
	'*********************************************************************************
	'*    Procedure Name                :Help_Click
	'*    Description                   :This event will display the help file for this
	'*                                        form based on the definition in the form tag property
	'*********************************************************************************
    Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
        ' cmdHelp.Tag is split on "|" into up to three parts, which are passed to Show_help.
        On Error GoTo ErrHandler
        Dim filenames() As String
        Dim tempHHwnd As System.IntPtr
        Dim splvalue As Integer

        filenames = Split(cmdHelp.Tag, "|")
        ' When the Tag is empty, splvalue is forced to -1, so the Case Else branch handles it.
        If cmdHelp.Tag = "" Then
            splvalue = -1
        Else
            splvalue = UBound(filenames)
        End If

        ' Three parts pass the file and both extra arguments, and two parts pass the file and one
        ' argument. Any other count, including an empty Tag or four or more parts, uses only the
        ' first part.
        Select Case splvalue
            Case 2
                Show_help(Me, SpecialCharsreplaceForSWHelp(filenames(0), ""), filenames(1), filenames(2), "")
            Case 1
                Show_help(Me, SpecialCharsreplaceForSWHelp(filenames(0), ""), filenames(1), "", "")
            Case Else
                If InStr(1, filenames(0), "http://", CompareMethod.Text) = 1 Or InStr(1, filenames(0), "https://", CompareMethod.Text) = 1 Then
                    tempHHwnd = Me.Handle
                    ShellExecute(tempHHwnd.ToInt32, "Open", filenames(0), "", "", SW_SHOWNORMAL)
                Else
                    Show_help(Me, SpecialCharsreplaceForSWHelp(filenames(0), ""), "", "", "")
                End If
        End Select
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "cmdHelp_Click", False, True)
    End Sub
	
	''' <summary>
	''' Fixes the form width from the message, the visible buttons and the optional picture, then
	''' positions the picture and the text. For msgType 0 the button width is cmdok's. For 4 it is
	''' Yes+No plus 500 twips, and for 3 or 6 it is Yes+No+Continue plus 1000. Help adds its width
	''' plus Button_space, and 600 more is then added. The result is held between 2675 and 8500
	''' twips. It finishes by calling frmmsg_Resize.
	''' </summary>
	Public Sub Set_FormWidth(ByRef msgType As Integer, Optional ByRef MsgPicture As Integer = 0)
		Dim strmsgwidth As Integer
		On Error GoTo ErrHandler
		
		Dim strmsg As String
		Dim msgFormwidth As Integer
		
		strmsg = lblmsg.Text
		' Any non-blank lblMore text means the form is always 8500 twips wide. The text is
		' measured only when there is no extra text.
		If Trim(lblMore.Text) = "" Then
			'gets the suitable width for the form depending upon the message text.
			PicTextWidth.Font = VB6.FontChangeName(PicTextWidth.Font, lblmsg.Font.Name)
			PicTextWidth.Font = VB6.FontChangeSize(PicTextWidth.Font, lblmsg.Font.SizeInPoints)
			PicTextWidth.Font = VB6.FontChangeBold(PicTextWidth.Font, lblmsg.Font.Bold)
			PicTextWidth.Font = VB6.FontChangeItalic(PicTextWidth.Font, lblmsg.Font.Italic)
			' PicTextWidth takes lblmsg's font first, so that txtsettings measures the text as it
			' will be drawn. The picture, when present, adds its width to the 900-twip margin.
			If MsgPicture Then
                msgFormwidth = txtsettings(lblmsg.Text, PicTextWidth, False, True) + VB6.PixelsToTwipsX(ImgMsgPic.Width) + 900
			Else
                msgFormwidth = txtsettings(lblmsg.Text, PicTextWidth, False, True) + 900
			End If
			' A msgType not listed here leaves strmsgwidth at 0, so only 600 twips (plus Help) is
			' reserved for buttons.
			If msgType = 0 Then
                strmsgwidth = VB6.PixelsToTwipsX(cmdok.Width)
            ElseIf msgType = 4 Then
                strmsgwidth = VB6.PixelsToTwipsX(cmdYes.Width) + VB6.PixelsToTwipsX(cmdNo.Width) + 500
            ElseIf msgType = 3 Or msgType = 6 Then
                strmsgwidth = VB6.PixelsToTwipsX(cmdYes.Width) + VB6.PixelsToTwipsX(cmdNo.Width) + VB6.PixelsToTwipsX(cmdcontinue.Width) + 1000
            End If
			If cmdHelp.Tag <> "" Then
                strmsgwidth = strmsgwidth + Button_space + VB6.PixelsToTwipsX(cmdHelp.Width)
            End If
			strmsgwidth = strmsgwidth + 600
			
			' The larger of the text width and the button width is used. For example, Yes/No
			' buttons of 1200 twips each with no Help give 2900+600 = 3500. Text measuring
			' 2000+900 = 2900 is less than that, so the form is 3500 twips wide.
			If msgFormwidth < strmsgwidth Then msgFormwidth = strmsgwidth
			'selecting the width for the form and its controls
			If msgFormwidth < 2675 Then
				Me.Width = VB6.TwipsToPixelsX(2675)
			ElseIf msgFormwidth < 8500 Then 
				Me.Width = VB6.TwipsToPixelsX(msgFormwidth)
			Else
				Me.Width = VB6.TwipsToPixelsX(8500)
			End If
		Else
			' The width is fixed first, because the lblmsg width below, and therefore its height,
			' are taken from Me.Width.
			Me.Width = VB6.TwipsToPixelsX(8500)
		End If
		lblmsg.AutoSize = False
		' The picture occupies a fixed area. The text goes to its right when the picture is used.
		' Otherwise the text starts 120 twips to the right of the checkbox's left edge, and the
		' checkbox itself is 77 twips in from the picture's left edge.
		ImgMsgPic.Top = VB6.TwipsToPixelsY(150)
        ImgMsgPic.Left = VB6.TwipsToPixelsX(195)
        ImgMsgPic.Height = VB6.TwipsToPixelsY(500)
        ImgMsgPic.Width = VB6.TwipsToPixelsX(615)
        chkShowNever.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(ImgMsgPic.Left) + 77)
		If MsgPicture Then
            lblmsg.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(ImgMsgPic.Top) + VB6.PixelsToTwipsY(ImgMsgPic.Height) / 6)
            lblmsg.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(ImgMsgPic.Left) + VB6.PixelsToTwipsX(ImgMsgPic.Width) + 50)
            lblmsg.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.Width) - VB6.PixelsToTwipsX(lblmsg.Left) - 450)
        Else
            lblmsg.Top = VB6.TwipsToPixelsY(120)
            lblmsg.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(chkShowNever.Left) + 120)
            lblmsg.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.Width) - 800)
        End If
		' A `$` marker anywhere in the text switches from the plain label to FormatMsg, which
		' draws the styled text into picmsg. lblmsg is hidden but keeps its place, and its height
		' is used for layout.
		If InStr(1, strmsg, "`$`") > 0 Then
			'if the message includes special character, then the format and display methods will be used.
			lblmsg.Width = lblmsg.Width + 10
			picmsg.Left = lblmsg.Left
			picmsg.Width = lblmsg.Width
			' Button_space is used directly as picmsg's starting height. FormatMsg creates its
			' bitmap at this size and only sets the final height after drawing.
			picmsg.Height = Button_space
			picmsg.Top = lblmsg.Top
			picmsg.Visible = True
			lblmsg.Visible = False
            FormatMsg(strmsg)
            If lblMore.Text <> "" Then
                lblMore.AutoSize = False
                lblMore.Width = lblmsg.Width
                ' In markup mode lblMore's height comes from SetLblProperties, which counts lines
                ' across lblMore's width.
                SetLblProperties(lblMore, txtsettings(lblMore.Text, lblMore, False, True) + 150)
            End If
			' These 4 extra pixels are added after FormatMsg has copied picmsg's height into
			' lblmsg, so the buttons end up a little lower.
			lblmsg.Height = lblmsg.Height + 4
			frmmsg_Resize(Me, New System.EventArgs())
		Else
			'if it is a normal msg without Chef form, then these methods are used.
			lblmsg.Width = (lblmsg.Width \ 15) * 15
			' lblmsg's pixel width is first rounded down to a multiple of 15 (487 becomes 480).
			' That width, converted to twips, is then used to compute the label's height.
			msgFormwidth = VB6.PixelsToTwipsX(lblmsg.Width)
            lblmsg.Height = VB6.TwipsToPixelsY(CommonObj.lbl_height_InDll(lblmsg, lblmsg.Text, msgFormwidth))
            lblmsg.Width = VB6.TwipsToPixelsX(msgFormwidth)
            ' When there is extra text, lblMore takes lblmsg's width and gets its height the same
            ' way, through lbl_height_InDll.
            If lblMore.Text <> "" Then
                lblMore.AutoSize = False
                lblMore.Width = lblmsg.Width
                msgFormwidth = VB6.PixelsToTwipsX(lblMore.Width)
                lblMore.Height = VB6.TwipsToPixelsY(CommonObj.lbl_height_InDll(lblMore, lblMore.Text, msgFormwidth))
                lblMore.Width = VB6.TwipsToPixelsX(msgFormwidth)
            End If
            lblmsg.Height = lblmsg.Height + 4
            lblmsg.Width = lblmsg.Width + 10
            frmmsg_Resize(Me, New System.EventArgs())
            ' Plain text is shown in lblmsg and picmsg is hidden, so an image left over from an
            ' earlier markup message does not show.
            picmsg.Visible = False
            lblmsg.Visible = True
        End If
		Exit Sub
		
ErrHandler: 
		msglog(Err.Description & Space(10) & "Set_FormWidth", False, True)
	End Sub
	
    ''' <summary>
    ''' Disabled before anything else, so the button can't be clicked again while the result is
    ''' recorded and the form closes. It then records code 2 the same way cmdcontinue does.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdcancel.Click
        On Error GoTo ErrHandler
        Dim syncLockFlag As Boolean = False
        cmdcancel.Enabled = False
        Cmd_Click_Event(2)
        syncLockFlag = True
        form_closed_in_code = True
        AvoidfrmActivated = 1
        If Me.IsHandleCreated = False Then Me.Select()
        AvoidfrmActivated = 0
        Me.Close()
        syncLockFlag = False
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "cmdcancel_Click", False, True)
        If syncLockFlag = True Then form_closed_in_code = False
    End Sub
	
	''' <summary>
	''' Draws text marked up as "prefix`$`spec`$`text`$`spec`$`text…" into a bitmap that becomes
	''' picmsg.Image. Each spec is a list of KEY=VALUE items separated by ";". Each text part is
	''' trimmed and drawn in its spec's style, starting from Arial 9.75 regular and lblmsg's colour,
	''' so styles never carry from one part to the next. For example, "Note:
	''' `$`BOLD=TRUE;FC=RED`$`Disk full" draws "Note: " plain and then "Disk full" in bold red. The
	''' final height is copied to picmsg and lblmsg.
	''' </summary>
	Public Sub FormatMsg(ByVal msgStr As String)
		On Error GoTo ErrHandler
        Dim g As System.Drawing.Graphics
        Dim picbitmap As System.Drawing.Bitmap
		Dim LineNo As Integer
		Dim actStr As String
		Dim FmtStr() As String
		Dim tempStr As String
		Dim tmpXpos, tmpYpos As Integer
		Dim j, k As Integer
		Dim lblSentence As String
		Dim desiredPos As Integer
		Dim formatPos, tempDesiredPos, tempplus As Integer
        Dim msgtext As String

        g = picmsg.CreateGraphics

        ' The bitmap is as large as picmsg is at this moment (set by Set_FormWidth). Nothing is
        ' drawn outside it.
        picbitmap = New System.Drawing.Bitmap(picmsg.Width, picmsg.Height, Imaging.PixelFormat.Format24bppRgb)


        g = System.Drawing.Graphics.FromImage(picbitmap)

        picmsg.Font = VB6.FontChangeBold(picmsg.Font, False)
		picmsg.Font = VB6.FontChangeItalic(picmsg.Font, False)
		picmsg.ForeColor = lblmsg.ForeColor
		picmsg.Font = VB6.FontChangeName(picmsg.Font, "arial")
		picmsg.Font = VB6.FontChangeSize(picmsg.Font, 9.75)
        ' pictemp always carries the same font as picmsg, because txtsettings measures on pictemp
        ' for the fit tests.
        pictemp.Font = VB6.FontChangeBold(pictemp.Font, picmsg.Font.Bold)
        pictemp.Font = VB6.FontChangeItalic(pictemp.Font, picmsg.Font.Italic)
        pictemp.Font = VB6.FontChangeName(pictemp.Font, picmsg.Font.Name)
        pictemp.Font = VB6.FontChangeSize(pictemp.Font, picmsg.Font.SizeInPoints)
		
		' tmpXpos/tmpYpos are the pixel pen position. LineNo holds the height of the current line.
		' set_x_y_positions and printWordByWord change all three through ByRef.
		tmpXpos = 0
		LineNo = 0
		tmpYpos = 0
		
		desiredPos = InStr(1, msgStr, "`$`")
		If desiredPos > 0 Then
			' The text before the first marker is drawn in the default style, unless it is blank.
			tempStr = Mid(msgStr, 1, desiredPos - 1)
			If Trim(tempStr) <> "" Then
                lblSentence = tempStr
                If InStr(1, tempStr, vbNewLine, CompareMethod.Text) > 0 Then
                    lblSentence = Mid(tempStr, 1, InStr(1, tempStr, vbNewLine, CompareMethod.Text) - 1)
                End If
                ' Drawn in one piece only if its first line fits in the width left on the current
                ' line and the whole part fits in the full width. Otherwise it is wrapped word by
                ' word.
                If (txtsettings(lblSentence, pictemp, False, True) - 20 + 150 <= (VB6.PixelsToTwipsX(picmsg.Width) - VB6.PixelsToTwipsX(tmpXpos))) And (txtsettings(tempStr, pictemp, False, True) - 20 + 150 <= VB6.PixelsToTwipsX(picmsg.Width)) Then
					set_x_y_positions(tempStr, tmpXpos, tmpYpos, LineNo, g)
				Else
                    printWordByWord(tempStr, tmpXpos, tmpYpos, LineNo, g)
                End If

            End If
			formatPos = 1

            desiredPos = 0
			tempDesiredPos = 0
			' Each pass takes one spec and its text, then moves formatPos to the marker that opens
			' the next spec. The loop ends when no such marker follows.
			While formatPos > 0
                desiredPos = InStr(formatPos, msgStr, "`$`", CompareMethod.Text)
                If desiredPos <> 0 Then
					tempDesiredPos = desiredPos + Len("`$`")
					desiredPos = InStr(tempDesiredPos, msgStr, "`$`", CompareMethod.Text)
                    ' A spec needs its closing marker. Without one, desiredPos is 0 and the
                    ' negative length makes Mid raise an error. ErrHandler logs it, and
                    ' picmsg.Image is never set.
                    actStr = Mid(msgStr, tempDesiredPos, desiredPos - tempDesiredPos)
					' Text following a spec reaches up to the next marker, or to the end of the
					' string if there is none.
					formatPos = InStr(desiredPos + Len("`$`"), msgStr, "`$`", CompareMethod.Text)
					If formatPos > 0 Then
						tempStr = Trim(Mid(msgStr, desiredPos + Len("`$`"), formatPos - (desiredPos + Len("`$`"))))
                    Else
                        tempStr = Trim(Mid(msgStr, desiredPos + Len("`$`")))
                    End If
					' The style is reset for every part, so a spec lists the whole style of its
					' own text.
					picmsg.Font = VB6.FontChangeBold(picmsg.Font, False)
					picmsg.Font = VB6.FontChangeItalic(picmsg.Font, False)
					picmsg.ForeColor = lblmsg.ForeColor
					picmsg.Font = VB6.FontChangeName(picmsg.Font, "arial")
					picmsg.Font = VB6.FontChangeSize(picmsg.Font, 9.75)
					' A blank spec leaves the text in the default style.
					If Trim(actStr) <> "" Then
                        FmtStr = Split(actStr, ";")
                        If actStr = "" Then
                            tempplus = -1
                        Else
                            tempplus = UBound(FmtStr)
                        End If
                        For j = LBound(FmtStr) To tempplus
                            If Trim(FmtStr(j)) <> "" Then
                                ' k is the position of "=". The key to its left is upper-cased and
                                ' trimmed, so "bold = true" is accepted as well.
                                k = InStr(1, FmtStr(j), "=")
                                Dim formatStyle As String
                                formatStyle = UCase(Trim(Mid(FmtStr(j), 1, k - 1)))
                                Select Case formatStyle
                                    Case "BOLD"
                                        If UCase(Trim(Mid(FmtStr(j), k + 1))) = "TRUE" Then
                                            picmsg.Font = VB6.FontChangeBold(picmsg.Font, True)
                                        End If
                                    Case "ITALIC"
                                        If UCase(Trim(Mid(FmtStr(j), k + 1))) = "TRUE" Then
                                            picmsg.Font = VB6.FontChangeItalic(picmsg.Font, True)
                                        End If
                                    ' FSZ sets the point size through Val, so for example "FSZ=12"
                                    ' gives 12 pt.
                                    Case "FSZ"
                                        picmsg.Font = VB6.FontChangeSize(picmsg.Font, Val(Trim(Mid(FmtStr(j), k + 1))))
                                    ' FC accepts red, black, blue, green (drawn as Lime), cyan,
                                    ' magenta and yellow. Any other value falls back to lblmsg's
                                    ' colour.
                                    Case "FC"
                                        If UCase(Trim(Mid(FmtStr(j), k + 1))) = "RED" Then
                                            picmsg.ForeColor = System.Drawing.Color.Red
                                        ElseIf UCase(Trim(Mid(FmtStr(j), k + 1))) = "BLACK" Then
                                            picmsg.ForeColor = System.Drawing.Color.Black
                                        ElseIf UCase(Trim(Mid(FmtStr(j), k + 1))) = "BLUE" Then
                                            picmsg.ForeColor = System.Drawing.Color.Blue
                                        ElseIf UCase(Trim(Mid(FmtStr(j), k + 1))) = "GREEN" Then
                                            picmsg.ForeColor = System.Drawing.Color.Lime
                                        ElseIf UCase(Trim(Mid(FmtStr(j), k + 1))) = "CYAN" Then
                                            picmsg.ForeColor = System.Drawing.Color.Cyan
                                        ElseIf UCase(Trim(Mid(FmtStr(j), k + 1))) = "MAGENTA" Then
                                            picmsg.ForeColor = System.Drawing.Color.Magenta
                                        ElseIf UCase(Trim(Mid(FmtStr(j), k + 1))) = "YELLOW" Then
                                            picmsg.ForeColor = System.Drawing.Color.Yellow
                                        Else
                                            picmsg.ForeColor = lblmsg.ForeColor
                                        End If

                                    ' FN sets the font name.
                                    Case "FN"
                                        picmsg.Font = VB6.FontChangeName(picmsg.Font, Trim(Mid(FmtStr(j), k + 1)))
                                    ' SHOWPIC takes "file|width|height", with the file in the
                                    ' icons folder under curdir1 and the sizes in twips. The image
                                    ' is drawn at the pen, and the pen then moves right by its
                                    ' width plus 60 twips.
                                    Case "SHOWPIC"
                                        Dim sharedpath() As String
                                        sharedpath = Split(Trim(Mid(FmtStr(j), k + 1)), "|")
                                        If Trim(Mid(FmtStr(j), k + 1)) = "" Then
                                            tempplus = -1
                                        Else
                                            tempplus = UBound(sharedpath)
                                        End If
                                        Dim myBrushb As New System.Drawing.SolidBrush(picmsg.ForeColor)
                                        g.FillRectangle(New System.Drawing.SolidBrush(picmsg.BackColor), tmpXpos, tmpYpos, picmsg.Width, picmsg.Height)
                                        g.DrawImage(ImageFromFile(curdir1 & "\icons\" & sharedpath(0)), tmpXpos, tmpYpos, CInt(VB6.TwipsToPixelsX(CDbl(sharedpath(1)))), CInt(VB6.TwipsToPixelsY(CDbl(sharedpath(2)))))
                                        tmpXpos = tmpXpos + VB6.TwipsToPixelsX(CDbl(sharedpath(1))) + VB6.TwipsToPixelsX(60)
                                        sharedpath = Nothing
                                    ' Unknown keys are only logged, and the rest of the spec still
                                    ' applies.
                                    Case Else
                                        msgtext = "Spelling mistake" & Space(10) & formatStyle
                                        msglog(msgtext, False, True)
                                End Select
                            End If
                        Next j
					End If
                    ' pictemp takes on the new style before the fit test, so the width is measured
                    ' in the font the text will be drawn in.
                    pictemp.Font = VB6.FontChangeBold(pictemp.Font, picmsg.Font.Bold)
                    pictemp.Font = VB6.FontChangeItalic(pictemp.Font, picmsg.Font.Italic)
                    pictemp.Font = VB6.FontChangeName(pictemp.Font, picmsg.Font.Name)
                    pictemp.Font = VB6.FontChangeSize(pictemp.Font, picmsg.Font.SizeInPoints)

                    lblSentence = tempStr
                    If InStr(1, tempStr, vbNewLine, CompareMethod.Text) > 0 Then
                        lblSentence = Mid(tempStr, 1, InStr(1, tempStr, vbNewLine, CompareMethod.Text) - 1)
                    End If
                    ' The same fit rule as for the prefix, but with a 150-twip margin and no
                    ' 20-twip allowance.
                    If (txtsettings(lblSentence, pictemp, False, True) + 150 <= (VB6.PixelsToTwipsX(picmsg.Width) - VB6.PixelsToTwipsX(tmpXpos))) And (txtsettings(tempStr, pictemp, False, True) + 150 <= VB6.PixelsToTwipsX(picmsg.Width)) Then
                        set_x_y_positions(tempStr, tmpXpos, tmpYpos, LineNo, g)
                    Else
						printWordByWord(tempStr, tmpXpos, tmpYpos, LineNo, g)
					End If
				End If
			End While
		End If
        ' The bitmap is assigned only after everything is drawn, so an error partway through
        ' leaves picmsg.Image unchanged.
        picmsg.Image = picbitmap

		FmtStr = Nothing
		
		' When no line height was recorded, for instance when the last text ended on a line break,
		' 240 twips is used instead.
		If LineNo = 0 Then
			LineNo = VB6.TwipsToPixelsY(240)
		End If
        ' The height is the top of the last line plus that line's height. lblmsg.Height is given
        ' the same value, because frmmsg_Resize places the buttons below lblmsg.
        picmsg.Height = tmpYpos + LineNo
        lblmsg.Height = picmsg.Height


        Exit Sub
        
        
ErrHandler:
        msglog(Err.Description & Space(10) & "FormatMsg", False, True)
	End Sub
	
    ''' <summary>
    ''' Draws one piece of text at the pen and moves the pen. Text up to its last line break is
    ''' drawn at the pen and the tail is drawn at x = 0 on a new line. msgtxtHeight tracks the
    ''' tallest text on the current line and is cleared when a line break moves the pen down.
    ''' tempStr, curr_x, curr_y and msgtxtHeight are all ByRef and are changed for the caller.
    ''' </summary>
    Private Sub set_x_y_positions(ByRef tempStr As String, ByRef curr_x As Integer, ByRef curr_y As Integer, ByRef msgtxtHeight As Integer, ByVal g As System.Drawing.Graphics)
        Dim vbnewlinesfound As Boolean
        On Error GoTo ErrHandler
        ' Leading line breaks are dropped, each moving the pen to x = 0 and 16 pixels down. This
        ' happens only when the pen is not on the first line (curr_y > 0).
        If InStr(1, tempStr, vbNewLine) = 1 And curr_y > 0 Then
            Do While InStr(1, tempStr, vbNewLine) = 1
                curr_x = 0
                curr_y = curr_y + 16
                tempStr = Mid(tempStr, 3)
            Loop
        End If
        Dim tmpposCount, tempplus As Integer
        Dim tempStrbk As String
        tempStrbk = tempStr
        ' tempStrbk is the text before the last line break. The part after it is drawn separately
        ' below.
        If InStr(tempStr, vbNewLine) > 0 Then
            tempStrbk = Mid(tempStr, 1, InStrRev(tempStr, vbNewLine) - 1)
            vbnewlinesfound = True
        End If
        Dim myBrushb As New System.Drawing.SolidBrush(picmsg.ForeColor)
        ' Fills picmsg's back colour from the pen to the right and below before drawing, so the
        ' new text sits on the form's colour.
        g.FillRectangle(New System.Drawing.SolidBrush(picmsg.BackColor), curr_x, curr_y, picmsg.Width, picmsg.Height)

        Dim tempseekvalue As Integer
        tempseekvalue = 0
        ' Bold text is antialiased and moved down one pixel. Other text uses the system default
        ' rendering.
        If picmsg.Font.Bold = True Then
            g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
            tempseekvalue = 1
        Else
            g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.SystemDefault
        End If
        g.DrawString(tempStrbk, picmsg.Font, myBrushb, curr_x, curr_y + tempseekvalue)

        'measures the font size of the incoming message string.
        If msgtxtHeight < VB6.TwipsToPixelsY(txtsettings(Replace(tempStr, vbNewLine, ""), pictemp, True, False)) Then msgtxtHeight = VB6.TwipsToPixelsY(txtsettings(Replace(tempStr, vbNewLine, ""), pictemp, True, False))
        ' curr_y moves down by the line height once for each line break. Each vbNewLine is 2
        ' characters, so "ab" & vbNewLine & "cd" & vbNewLine & "ef" is 10 characters, 6 without
        ' breaks, which gives (10-6)/2 = 2 lines. The pen ends on the tail's line, just past "ef".
        tmpposCount = InStr(1, tempStr, vbNewLine)
        If tmpposCount > 0 Then
            tempplus = Len(tempStr) - Len(Replace(tempStr, vbNewLine, ""))
            tempplus = tempplus / 2
            curr_x = (g.MeasureString(Mid(tempStr, InStrRev(tempStr, vbNewLine) + 2), picmsg.Font).Width) + 0
            curr_y = curr_y + (msgtxtHeight * tempplus)
            If vbnewlinesfound Then
                g.DrawString(Mid(tempStr, InStrRev(tempStr, vbNewLine) + 2), picmsg.Font, myBrushb, 0, curr_y + tempseekvalue)
            End If
            msgtxtHeight = 0
        Else
            ' With no line break, the pen moves right by the measured width of what was drawn, and
            ' the line height is kept.
            curr_x = curr_x + (g.MeasureString(tempStrbk, picmsg.Font).Width) + VB6.TwipsToPixelsX(0)
        End If
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "set_x_y_positions", False, True)
    End Sub
	
    Private Sub printWordByWord(ByRef tempStr As String, ByRef curr_x As Integer, ByRef curr_y As Integer, ByRef msgtxtHeight As Integer, ByVal g As System.Drawing.Graphics)
        On Error GoTo ErrHandler
		Dim spaceFound As Integer
		Dim FmtStr() As String
		Dim actStr As String
		Dim I, j, k As Integer
        Dim msgArr() As String

		spaceFound = InStr(1, tempStr, " ")
		
		' A part with no spaces can't be split, so it always starts on a fresh line and is drawn
		' in one piece.
		If spaceFound = 0 Then
			curr_x = 0
            curr_y = curr_y + msgtxtHeight
			msgtxtHeight = 0
            set_x_y_positions(tempStr, curr_x, curr_y, msgtxtHeight, g)
        Else
            Dim tempVal As String : tempVal = ""

			FmtStr = Split(tempStr, vbNewLine)
            For I = 0 To UBound(FmtStr)
                tempVal = FmtStr(I)
                msgArr = Split(tempVal, " ")
                ' For an empty line the word loop is skipped (j = -1), but the 18-pixel line step
                ' below still applies.
                If tempVal = "" Then
                    j = -1
                Else
                    j = UBound(msgArr)
                End If
                For k = LBound(msgArr) To j
                    actStr = msgArr(k)
                    ' An empty word, from two spaces in a row, is drawn as a single space.
                    If actStr = "" Then actStr = " "
                    If (txtsettings(actStr, pictemp, False, True) + 150 < (VB6.PixelsToTwipsX(picmsg.Width) - VB6.PixelsToTwipsX(curr_x))) Then
                        set_x_y_positions(actStr, curr_x, curr_y, msgtxtHeight, g)
                    Else
                        curr_x = 0
                        curr_y = curr_y + msgtxtHeight
                        msgtxtHeight = 0
                        set_x_y_positions(actStr, curr_x, curr_y, msgtxtHeight, g)
                    End If
                Next k
                ' No step is added after the last line, so the pen stays at the end of the part's
                ' text.
                If I < UBound(FmtStr) Then
                    curr_x = 0
                    curr_y = curr_y + 18
                    msgtxtHeight = 0
                End If
            Next I
        End If
        msgArr = Nothing
        Exit Sub


ErrHandler:
        msglog(Err.Description & Space(10) & "printWordByWord", False, True)
    End Sub
	
    ''' <summary>
    ''' Estimates a label's height by walking its text one character at a time. It adds one 265-twip
    ''' line whenever the characters gathered so far become wider than the label (plus 150 twips),
    ''' and one at each CR/LF pair or single CR or LF. Text that fits on one line and has no break
    ''' gets one line, and two lines separated by a break get 530 twips.
    ''' </summary>
    Private Sub SetLblProperties(ByVal lblinp As System.Windows.Forms.Label, ByVal msgwidth As Integer)
        Try
            Dim tempstr As String
            Dim j As Integer
            tempstr = ""
            Dim tempwidth As Integer
            Dim tempheight As Integer
            tempwidth = msgwidth
            tempheight = Conv_TwipsToPixelsY(265)
            ' Lines are counted only when the label is narrower than msgwidth or the text has a
            ' line break. Otherwise a single line's height is kept.
            If lblinp.Width < VB6.TwipsToPixelsX(tempwidth) Or InStr(lblinp.Text, vbNewLine, CompareMethod.Text) > 0 Then
                For j = 1 To Len(lblinp.Text)
                    tempstr = tempstr + Mid(lblinp.Text, j, 1)
                    If txtsettings(tempstr, lblinp, False, True) + 150 > VB6.PixelsToTwipsX(lblinp.Width) Then ' Changed lblMore to maintain lblMoreDetClick value
                        tempheight = tempheight + Conv_TwipsToPixelsY(265)
                        tempstr = ""
                    ElseIf Mid(lblinp.Text, j, 2) = vbNewLine Or Mid(lblinp.Text, j, 2) = vbNewLine Then
                        tempheight = tempheight + Conv_TwipsToPixelsY(265)
                        tempstr = ""
                        ' Skipping the LF of a CR/LF pair makes the pair count as one line break,
                        ' not two.
                        j = j + 1
                    ElseIf Mid(lblinp.Text, j, 1) = vbCr Or Mid(lblinp.Text, j, 1) = vbLf Then
                        tempheight = tempheight + Conv_TwipsToPixelsY(265)
                        tempstr = ""
                    End If

                Next

            End If
            lblinp.Height = tempheight
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "SetLblProperties", False, True)
        End Try
    End Sub

    ''' <summary>
    ''' Runs from both the constructor and frmmsg_Load. The icon is set and the form is registered
    ''' on every call. The rest runs only while IsfrmmsgLoad is 0, which means once per form until
    ''' frmmsg_FormClosed resets it.
    ''' </summary>
    Public Sub frm_load_manual()
        On Error GoTo ErrHandler
        ' GST_Software chooses the icon: 0 uses Tax.ico and any other value uses GST_win.ico, both
        ' from the Icons folder under curdir1.
        If GST_Software = 0 Then
            Me.Icon = New System.Drawing.Icon(curdir1 & "\Icons\Tax.ico")
        Else
            Me.Icon = New System.Drawing.Icon(curdir1 & "\Icons\GST_win.ico")
        End If
        set_loadedformslist(Me.Name)
        If IsfrmmsgLoad = 1 Then Exit Sub
        IsfrmmsgLoad = 1
        lblmsg.AutoSize = True
        lblMoreDet.Cursor = New System.Windows.Forms.Cursor(curdir1 & "\Icons\link.ico")
        Me.CenterToScreen()
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "frmmsg_Load", False, True)
    End Sub
    ''' <summary>
    ''' Runs when the form is first displayed. It repeats frmmsg_Resize's height and button-row
    ''' layout, but without that routine's load guards and without moving the form, cmdok or the
    ''' checkbox.
    ''' </summary>
    Private Sub frmmsg_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        Try
            If lblMore.Visible = False Then
                If lblMoreDet.Visible = False Then
                    If chkShowNever.Visible = False Then
                        Me.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(cmdok.Top) + VB6.PixelsToTwipsY(cmdok.Height) + 700)
                    Else
                        Me.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(cmdok.Top) + VB6.PixelsToTwipsY(cmdok.Height) + 1000)
                    End If
                Else
                    Me.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(cmdok.Top) + VB6.PixelsToTwipsY(cmdok.Height) + 1500)
                End If
            Else
                lblMore.Left = chkShowNever.Left
                lblMore.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(cmdok.Top) + VB6.PixelsToTwipsY(cmdok.Height) * 4)
                lblMore.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.Width) - 650)
                Me.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(lblMore.Top) + VB6.PixelsToTwipsY(lblMore.Height) + 1000)
            End If
            ' The link and the button row keep cmdok's Top, which was set earlier by
            ' frmmsg_Resize.
            lblMoreDet.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(cmdok.Top) + VB6.PixelsToTwipsY(cmdok.Height) * 2)
            lblMoreDet.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(cmdok.Left) + VB6.PixelsToTwipsX(cmdok.Width) * 2)
            cmdYes.Top = cmdok.Top
            cmdNo.Top = cmdok.Top
            cmdHelp.Top = cmdYes.Top
            cmdcontinue.Top = cmdok.Top
            cmdcancel.Top = cmdok.Top
            'set all the command buttons to their appropriate position.
            If cmdHelp.Visible Then
                If cmdok.Visible Then
                    cmdok.Left = VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(Me.Width) / 2) - (VB6.PixelsToTwipsX(cmdok.Width) + 250))
                    cmdHelp.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(cmdok.Left) + VB6.PixelsToTwipsX(cmdok.Width) + 500)
                ElseIf cmdYes.Visible Then
                    If cmdcontinue.Visible Or cmdcancel.Visible Then
                        Dim tempwidth As Integer
                        tempwidth = VB6.PixelsToTwipsX(cmdYes.Width) + VB6.PixelsToTwipsX(cmdNo.Width) + VB6.PixelsToTwipsX(cmdcontinue.Width) + VB6.PixelsToTwipsX(cmdHelp.Width) + 1500
                        cmdYes.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.Width) / 2 - tempwidth / 2)
                        cmdNo.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(cmdYes.Left) + VB6.PixelsToTwipsX(cmdYes.Width) + 500)
                        If cmdcontinue.Visible = True Then
                            cmdcontinue.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(cmdNo.Left) + VB6.PixelsToTwipsX(cmdNo.Width) + 500)
                            cmdHelp.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(cmdcontinue.Left) + VB6.PixelsToTwipsX(cmdcontinue.Width) + 500)
                        ElseIf cmdcancel.Visible = True Then
                            cmdcancel.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(cmdNo.Left) + VB6.PixelsToTwipsX(cmdNo.Width) + 500)
                            cmdHelp.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(cmdcancel.Left) + VB6.PixelsToTwipsX(cmdcancel.Width) + 500)
                        End If
                    Else
                        Dim tempwidth As Integer
                        tempwidth = VB6.PixelsToTwipsX(cmdYes.Width) + VB6.PixelsToTwipsX(cmdNo.Width) + VB6.PixelsToTwipsX(cmdHelp.Width) + 1000
                        cmdYes.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.Width) / 2 - tempwidth / 2)
                        cmdNo.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(cmdYes.Left) + VB6.PixelsToTwipsX(cmdYes.Width) + 500)
                        cmdHelp.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(cmdNo.Left) + VB6.PixelsToTwipsX(cmdNo.Width) + 500)
                    End If
                End If
            Else
                If cmdcontinue.Visible Or cmdcancel.Visible Then
                    Dim tempwidth As Integer
                    tempwidth = VB6.PixelsToTwipsX(cmdYes.Width) + VB6.PixelsToTwipsX(cmdNo.Width) + VB6.PixelsToTwipsX(cmdcontinue.Width) + 1000
                    cmdYes.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.Width) / 2 - tempwidth / 2)
                    cmdNo.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(cmdYes.Left) + VB6.PixelsToTwipsX(cmdYes.Width) + 500)
                    If cmdcancel.Visible = True Then
                        cmdcancel.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(cmdNo.Left) + VB6.PixelsToTwipsX(cmdNo.Width) + 500)
                    ElseIf cmdcontinue.Visible = True Then
                        cmdcontinue.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(cmdNo.Left) + VB6.PixelsToTwipsX(cmdNo.Width) + 500)
                    End If
                Else
                    If cmdYes.Visible Then
                        Dim tempwidth As Integer
                        tempwidth = VB6.PixelsToTwipsX(cmdYes.Width) + VB6.PixelsToTwipsX(cmdNo.Width) + 500
                        cmdYes.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.Width) / 2 - tempwidth / 2)
                        cmdNo.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(cmdYes.Left) + VB6.PixelsToTwipsX(cmdYes.Width) + 500)
                    End If
                End If
            End If
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "frmmsg_Shown", False, True)
        End Try
    End Sub
    ''' <summary>
    ''' Exposes the designer's component container, which holds non-visual components such as
    ''' tooltips or timers.
    ''' </summary>
    Public Function FormComponents() As System.ComponentModel.ComponentCollection
        Return components.Components
    End Function
End Class
