' Shows a tips dialog that paints its own colour scheme on load and saves the "load tips at
' startup" checkbox through SaveSetting. Its sample and user-guide shortcuts hide the form, run
' the close cleanup directly, then pass control to frmmain before closing. The byte flag
' istipfrmclosed_forcefully lets that cleanup run only once, whether it is reached by a direct
' call or by a later FormClosed event. IsfrmTipLoad is shared outside the class and blocks
' repeated setup until the cleanup resets it. Each handler logs errors to msglog with its own
' procedure name.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class frmTip
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Each shortcut sets this to 0 just before calling the cleanup, and the cleanup sets it to 1;
	''' while it is 1, any further FormClosed call returns at once.
	''' </summary>
	Dim istipfrmclosed_forcefully As Byte
	Private Sub chkLoadTipsAtStartup_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkLoadTipsAtStartup.CheckStateChanged
		On Error GoTo LocalH1490
		If IsInitializing Then Exit Sub ''this is important line to avoid garbage update.
		' The CheckState is stored as its integer value: 0 for unchecked, 1 for checked and 2 for
		' indeterminate.
		Call SaveSetting("TelvaNix", "Options", "Saral tax", chkLoadTipsAtStartup.CheckState)
		Exit Sub
LocalH1490: 
		msglog((Err.Description & Space(10) & "chkLoadTipsAtStartup_Click"), False, True)
	End Sub
	
	Private Sub Cmdok_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdok.Click
        On Error GoTo LocalH3440
        If Not Me.IsHandleCreated Then Me.Select()
        Me.Close()
		Exit Sub
LocalH3440: 
		msglog((Err.Description & Space(10) & "cmdOK_Click"), False, True)
	End Sub
	
	''' <summary>
	''' frmunload stays 0 until the step before the cleanup call, so the error handler below closes
	''' the form only if the failure happened at or after that point.
	''' </summary>
	Private Sub cmdsample_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdsample.Click
        On Error GoTo LocalH3240
        System.Windows.Forms.Application.DoEvents()
		istipfrmclosed_forcefully = 0
        Me.Visible = False
        Me.Select()
		Dim frmunload As Byte
		frmunload = 1
		' Called directly with Nothing arguments, so the cleanup must not read its parameters; it
		' disposes the form before frmmain takes over.
		Call frmTip_FormClosed(Nothing, Nothing)
        System.Windows.Forms.Application.DoEvents()
        frmmain.sampleclick = True
        ' Adds a marker to the shared proc_stack trail; Lblsample_Click adds ">dn" instead, so the
        ' trail shows which control was used.
        proc_stack = proc_stack & ">dm"
        frmmain.openselect((False), False, "", 0, "", 0)
        If Not Me.IsHandleCreated Then Me.Select()
        Me.Close()
		Exit Sub
LocalH3240: 
		' On Error GoTo 0 turns this handler off, so an error in the closing steps below goes to
		' the caller instead of jumping back here.
		msglog((Err.Description & Space(10) & "cmdsample_Click"), False, True) : On Error GoTo 0
		If frmunload = 1 Then
            If Not Me.IsHandleCreated Then Me.Select()
            Me.Close()
		End If
	End Sub
	''' <summary>
	''' Uses the same hide, clean up and close sequence as cmdsample_Click but opens the user guide;
	''' lbluser_Click repeats it exactly.
	''' </summary>
	Private Sub cmduserguide_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmduserguide.Click
        On Error GoTo LocalH3440
        System.Windows.Forms.Application.DoEvents()
		istipfrmclosed_forcefully = 0
        Me.Visible = False
        Me.Select()
		Dim frmunload As Byte
		frmunload = 1
		Call frmTip_FormClosed(Nothing, Nothing)
        System.Windows.Forms.Application.DoEvents()
		frmmain.userguideselect()
        If Not Me.IsHandleCreated Then Me.Select()
        Me.Close()
		Exit Sub
LocalH3440: 
		msglog((Err.Description & Space(10) & "cmduserguide_Click"), False, True) : On Error GoTo 0
		If frmunload = 1 Then
            If Not Me.IsHandleCreated Then Me.Select()
            Me.Close()
		End If
	End Sub
	
	
	Public Sub frmTip_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		On Error GoTo LocalH1120
		form_load_manual()
		Exit Sub
LocalH1120: 
		msglog((Err.Description & Space(10) & "frmTip_Load"), False, True)
	End Sub
	
	Private Sub setsize()
		On Error GoTo LocalH1500
		Exit Sub
LocalH1500: 
		msglog((Err.Description & Space(10) & "setsize"), False, True)
	End Sub
	
	''' <summary>
	''' Mirrors cmdsample_Click and differs only in the proc_stack marker and the name it logs.
	''' </summary>
	Private Sub Lblsample_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Lblsample.Click
		On Error GoTo LocalH2960
        System.Windows.Forms.Application.DoEvents()
		istipfrmclosed_forcefully = 0
        Me.Visible = False
        Me.Select()
		Dim frmunload As Byte
		frmunload = 1
		Call frmTip_FormClosed(Nothing, Nothing)
        System.Windows.Forms.Application.DoEvents()
        frmmain.sampleclick = True
        proc_stack = proc_stack & ">dn"
        frmmain.openselect((False), False, "", 0, "", 0)
        If Not Me.IsHandleCreated Then Me.Select()
        Me.Close()
		Exit Sub
LocalH2960: 
		msglog((Err.Description & Space(10) & "Lblsample_Click"), False, True) : On Error GoTo 0
		If frmunload = 1 Then
            If Not Me.IsHandleCreated Then Me.Select()
            Me.Close()
		End If
	End Sub
	
	Private Sub lbluser_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lbluser.Click
		On Error GoTo LocalH2350
        System.Windows.Forms.Application.DoEvents()
		istipfrmclosed_forcefully = 0
        Me.Visible = False
        Me.Select()
		Dim frmunload As Byte
		frmunload = 1
		Call frmTip_FormClosed(Nothing, Nothing)
        System.Windows.Forms.Application.DoEvents()
		frmmain.userguideselect()
        If Not Me.IsHandleCreated Then Me.Select()
        Me.Close()
		Exit Sub
LocalH2350: 
		msglog((Err.Description & Space(10) & "lbluser_Click"), False, True) : On Error GoTo 0
		If frmunload = 1 Then
            If Not Me.IsHandleCreated Then Me.Select()
            Me.Close()
		End If
	End Sub
	
	''' <summary>
	''' Both the FormClosed event and the shortcut handlers reach this method; the flag test makes
	''' every call after the first do nothing.
	''' </summary>
	Private Sub frmTip_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		On Error GoTo LocalH1170
		If istipfrmclosed_forcefully = 1 Then
			Exit Sub
		End If
		istipfrmclosed_forcefully = 1
		
		' Resetting to 0 lets form_load_manual run its full setup again the next time the form
		' loads.
		IsfrmTipLoad = 0
		
		Unset_loadedformslist(Me.Name)
        Me.Dispose()
		Exit Sub
LocalH1170: 
		msglog((Err.Description & Space(10) & "frmTip_Unload"), False, True)
	End Sub
	
	Public Function FormComponents() As ComponentModel.ComponentCollection
		Return Me.components.Components
	End Function
	
	
	''' <summary>
	''' The form name is registered before the IsfrmTipLoad guard, so registration happens on every
	''' call, while colours and centring run only when the flag is 0.
	''' </summary>
	Public Sub form_load_manual()
		On Error GoTo LocalH1440
		set_loadedformslist(Me.Name)
		
		If IsfrmTipLoad = 1 Then Exit Sub
		IsfrmTipLoad = 1
		
		setsize()
		
		Dim OLE_COL_ForeColor As Integer
		Dim ole_col_backcolor As Integer
		' RGB packs red + green*256 + blue*65536; for example, RGB(230,245,230) = 230 + 62720 +
		' 15073280 = 15136230, and FromOle reads that value back as the same pale green.
		ole_col_backcolor = RGB(230, 245, 230)
		OLE_COL_ForeColor = RGB(0, 0, 100)
		Me.BackColor = System.Drawing.ColorTranslator.FromOle(ole_col_backcolor)
		frabase.BackColor = System.Drawing.ColorTranslator.FromOle(ole_col_backcolor)
		chkLoadTipsAtStartup.BackColor = System.Drawing.ColorTranslator.FromOle(ole_col_backcolor)
		chkLoadTipsAtStartup.ForeColor = System.Drawing.ColorTranslator.FromOle(OLE_COL_ForeColor)
		lblname.BackColor = System.Drawing.ColorTranslator.FromOle(ole_col_backcolor)
		' lblname gets dark red, RGB(100,0,0), in place of the dark blue foreground shared by the
		' other labels.
		lblname.ForeColor = System.Drawing.ColorTranslator.FromOle(RGB(100, 0, 0))
		Lblbasic.BackColor = System.Drawing.ColorTranslator.FromOle(ole_col_backcolor)
		Lblbasic.ForeColor = System.Drawing.ColorTranslator.FromOle(OLE_COL_ForeColor)
		lbluser.BackColor = System.Drawing.ColorTranslator.FromOle(ole_col_backcolor)
		lbluser.ForeColor = System.Drawing.ColorTranslator.FromOle(OLE_COL_ForeColor)
		Lblsample.BackColor = System.Drawing.ColorTranslator.FromOle(ole_col_backcolor)
		Lblsample.ForeColor = System.Drawing.ColorTranslator.FromOle(OLE_COL_ForeColor)
		
		
		Call CenterToScreen()
		
		Exit Sub
LocalH1440: 
		msglog((Err.Description & Space(10) & "frmtip_form_load_manual"), False, True)
	End Sub

End Class
