' Dialog that lets the user pick an assessment year and a status, and either switches the open
' file's year or closes the current file and starts a new one. Load calls Form_load_manual, which
' fills both combos from the global AssYear and frmmain's status label and styles the controls for
' GST or non-GST mode. It then sets the load-completed flag, which the first Activated event uses
' up to place focus. OK, Cancel and Escape set AvoidfrmActivated around Select so Activated skips
' its focus logic while closing. FormClosed clears IsfrmassessmentyearchangeLoad so the next load
' refills the controls.
Option Strict Off
Option Explicit On

Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class frmassessmentyearchange
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Set to 1 at the end of Load and cleared by the first Activated, so the focus and dropdown
	''' setup runs once per load.
	''' </summary>
	Private frmassessmentyearchange_loadcompleted As Byte = 0
	
	Private Sub Chkstatus_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Chkstatus.CheckStateChanged
        On Error GoTo Chkstatus_Click_err

        ' Skips changes made while the form is being initialised, so setting up the checkbox never
        ' writes the setting back.
        If IsInitializing = True Then
            Exit Sub
        End If

        ' Checked stores "1" and unchecked stores "0" under ShowStatus; Form_load_manual reads the
        ' same key and treats only "1" as checked.
        If Chkstatus.CheckState = System.Windows.Forms.CheckState.Checked Then

            SaveCompInfoToGrid(MDIItax.Msfg_UserInfo, "ShowStatus", CStr(1), "", Nothing, False, False, False)

        Else

            SaveCompInfoToGrid(MDIItax.Msfg_UserInfo, "ShowStatus", CStr(0), "", Nothing, False, False, False)
        End If
        Exit Sub
Chkstatus_Click_err:
        msglog(Err.Description & "Chkstatus_Click", False, True)

    End Sub

    Private Sub cmbassementyeardata_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmbassementyeardata.MouseWheel
        Try
            cmb_mousewheel_event(cmbassementyeardata, sender, e)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "cmbassementyeardata_MouseWheel", False, True)
        End Try
    End Sub

    Private Sub cmbassementyeardata_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbassementyeardata.TextChanged


		Dim C As Integer
		On Error GoTo cmbassementyeardata_Change_err
		
		If IsInitializing = True Then
			Exit Sub
		End If
		
		
		' Text that matches any list item is accepted as is. Anything else, for example a partial
		' entry not in the list, is replaced by AssYear with the whole text selected. That
		' assignment raises this event again, which returns here when AssYear is one of the items.
		For C = 0 To cmbassementyeardata.Items.Count - 1
			If cmbassementyeardata.Text = cmbassementyeardata.Items.Item(C) Then
				Exit Sub
			End If
		Next C
		
		cmbassementyeardata.Text = AssYear
		cmbassementyeardata.SelectionStart = 0
		cmbassementyeardata.SelectionLength = Len(cmbassementyeardata.Text)
		Exit Sub
cmbassementyeardata_Change_err: 
        msglog(Err.Description & "cmbassementyeardata_Change", False, True)
    End Sub

    Private Sub cmbassementyeardata_DropDown(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbassementyeardata.DropDown
        On Error GoTo cmbassementyeardata_DropDown_err


        ' When InstalledSetupOption is 2 and the list holds fewer than 3 years, the OLD_AY feature
        ' decides whether the full list is reloaded or message 163 is shown and the feature exe is
        ' called.
        If InstalledSetupOption = 2 Then
            If cmbassementyeardata.Items.Count < 3 Then
                If ChkFeatureAvailable(Me, "OLD_AY", False, False) Then
                    load_asst_yr_combo(cmbassementyeardata, False, "", "")
                    cmbassementyeardata.Text = AssYear
                Else
                    Call MsgWelrezo("163", "", "", "")
                    CheckAndCallFeatureExe(Me, "OLD_AY", True, False)
                End If
            End If
        End If
        ' Turned off again on its first tick; the tick handler does nothing else.
        TimerComboScroll.Enabled = True
        Exit Sub
cmbassementyeardata_DropDown_err: 
        msglog(Err.Description & Space(10) & "cmbassementyeardata_DropDown", False, True)
    End Sub

    Private Sub cmbassementyeardata_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles cmbassementyeardata.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		On Error GoTo cmbassementyeardata_KeyPress_err
		' Every typed character is discarded, so the year can change only through the list or the
		' mouse wheel.
		KeyAscii = 0
		GoTo cmbassementyeardata_KeyPress_end
cmbassementyeardata_KeyPress_err: 
        msglog(Err.Description & "cmbassementyeardata_KeyPress", False, True)
		
cmbassementyeardata_KeyPress_end: 
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdcancel.Click
		On Error GoTo frmassessmentyearchange_cmdCancel_Click_err
		' AvoidfrmActivated is 1 while Select runs, so any Activated event raised here returns at
		' once.
		AvoidfrmActivated = 1
		If Not Me.IsHandleCreated Then Me.Select()
		AvoidfrmActivated = 0
		Me.Close()
		Exit Sub
frmassessmentyearchange_cmdCancel_Click_err: 
        msglog(Err.Description & Space(10) & "frmassessmentyearchange_cmdCancel_Click", False, True)
		
	End Sub
	
	Private Sub Cmdok_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdok.Click
        On Error GoTo frmassessmentyearchange_cmdOK_Click_err


        ' A true result from the status/year block check keeps the dialog open with nothing
        ' changed.
        If stat_as_yr_block(cmbStatus.Text, cmbassementyeardata.Text, False) Then Exit Sub

        Dim statusname As String
        statusname = get_status_name(((cmbStatus.Text)), True)


        ' There are three outcomes. If the chosen year differs from AssYear and is not blank,
        ' SET_Assesyear switches the year. Otherwise, a changed status or a Tag of FORNEWFILE
        ' (trimmed, any case) starts a new file. If year and status are both unchanged, the dialog
        ' only closes.
        If Trim(cmbassementyeardata.Text) <> AssYear And Trim(cmbassementyeardata.Text) <> "" Then
            SET_Assesyear(True, cmbassementyeardata.Text, cmbStatus.Text, statusname)

        ElseIf (Trim(frmmain.lblchangestatus.Text) <> Trim(cmbStatus.Text)) Or UCase(Trim(Me.Tag)) = "FORNEWFILE" Then
            'this case will occure in create new file

            If save_validate(frmmain.CommonDialog1Save, frmmain.msfg1, "Do you want to save the changes you made just now? ") = "cancel" Then
                ' Choosing cancel at the save prompt abandons the change before the year is
                ' checked or any file is closed.
                Exit Sub
            End If

            Dim AYcheckret As Byte
            AYcheckret = 1
            'As this condition occurs when new file is being created Caller is set to 1
            If can_change_asstyear(Trim(cmbassementyeardata.Text), AYcheckret) Then
                frmmain.txtname(2).Text = Trim(cmbassementyeardata.Text)
            Else
                Exit Sub
            End If


            ' Failing the NEW feature check for the chosen year returns before the open file is
            ' closed.
            If Not ThisFeatureApplicable("NEW", False, cmbassementyeardata.Text) Then
                Exit Sub
            End If

            ' -120 marks "no file open"; the handle is reset to it after closing so later checks
            ' see no open file.
            If openfnumber <> -120 Then
                FileClose(openfnumber)
                openfnumber = -120
            End If


            ' The closed event gets the old curfile before it and ReadOnlyFile are cleared.
            ' set_dof and set_assyear_var with the new year run before the mode change and status
            ' switch.
            FileClosed_Event(curfile)
            curfile = ""
            ReadOnlyFile = ""
            set_dof()
            set_assyear_var(cmbassementyeardata.Text)


            If fullmode Then
                frmmain.modechange()
            End If


            ' Applies the chosen status, then shows Frame3 and turns on editing flags for the new
            ' file.
            forstatuschange(statusname, False, False, cmbStatus.Text)

            frmmain.Frame3.Visible = True
            setflags_forfile_edit(True)


        End If

        AvoidfrmActivated = 1
        If Not Me.IsHandleCreated Then Me.Select()
        AvoidfrmActivated = 0
        Me.Close()
        Exit Sub
' On any error the dialog is still closed, and only then is the error logged.
frmassessmentyearchange_cmdOK_Click_err:
        AvoidfrmActivated = 1
        If Not Me.IsHandleCreated Then Me.Select()
        AvoidfrmActivated = 0
        Me.Close()
        msglog(Err.Description & Space(10) & "frmassessmentyearchange_cmdOK_Click", False, True)
    End Sub

    Private Sub frmassessmentyearchange_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress

        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        On Error GoTo frmassessmentyearchange_KeyPress_err


        ' Escape closes the form like Cancel; every other key passes through unchanged because
        ' KeyAscii is left as it was.
        If KeyAscii = System.Windows.Forms.Keys.Escape Then
            AvoidfrmActivated = 1
            If Not Me.IsHandleCreated Then Me.Select()
            AvoidfrmActivated = 0
            Me.Close()
        End If


        GoTo frmassessmentyearchange_KeyPress_end
frmassessmentyearchange_KeyPress_err: 
        msglog(Err.Description & Space(10) & "frmassessmentyearchange_KeyPress", False, True)
frmassessmentyearchange_KeyPress_end:
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Public Sub frmassessmentyearchange_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        On Error GoTo frmassessmentyearchange_Load_err
        ' Form_load_manual traps its own errors, so the load flag is set even if population failed
        ' part way.
        Form_load_manual()

        frmassessmentyearchange_loadcompleted = 1
        Exit Sub
frmassessmentyearchange_Load_err:
        msglog(Err.Description & Space(10) & "frmassessmentyearchange_Load", False, True)

    End Sub

    Private Sub frmassessmentyearchange_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        On Error GoTo frmassessmentyearchange_Unload_err
        ' Clearing the load flag lets the next Form_load_manual refill the combos. Clearing Tag
        ' stops a later opening from being taken as new-file mode unless the caller sets it again.
        IsfrmassessmentyearchangeLoad = 0
        Unset_loadedformslist(Me.Name)
        Me.Tag = ""

        Exit Sub
frmassessmentyearchange_Unload_err: 
        msglog(Err.Description & Space(10) & "frmassessmentyearchange_Unload", False, True)
    End Sub

    Private Sub TimerComboScroll_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TimerComboScroll.Tick
        On Error GoTo TimerComboScroll_Timer_err
        TimerComboScroll.Enabled = False
        Exit Sub
TimerComboScroll_Timer_err:
        msglog(Err.Description & Space(10) & "TimerComboScroll_Timer", False, True)
    End Sub
	
	Private Sub frmassessmentyearchange_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
		On Error GoTo Form_Activate_Err
		
		' Activated does nothing while a close is in progress or before Load has finished.
		If AvoidfrmActivated = 1 Then
			Exit Sub
		End If
		
		
		If frmassessmentyearchange_loadcompleted = 0 Then
			Exit Sub
		End If
		
		frmassessmentyearchange_loadcompleted = 0
		
		
		' FocusF6Flag is one-shot. With 1, the year combo gets first tab order and focus, and F4
		' opens its list. With 2, the status combo gets focus only when GST_Software is 0, since
		' it is hidden otherwise, and F4 is sent. With any other value, only the tab order is set.
		If FocusF6Flag = 1 Then
			FocusF6Flag = 0
			cmbassementyeardata.TabIndex = 0
			cmbassementyeardata.Focus()
			SendKeysNew("{F4}",False)
		ElseIf FocusF6Flag = 2 Then 
			FocusF6Flag = 0
			cmbStatus.TabIndex = 0
			If GST_Software = 0 Then cmbStatus.Focus()
			SendKeysNew("{F4}",False)
		Else
			cmbStatus.TabIndex = 0
		End If
		
		Exit Sub
Form_Activate_Err: 
		msglog(Err.Description & Space(10) & "Form_Activate",False,True)
		
	End Sub

    Public Function FormComponents() As System.ComponentModel.ComponentCollection
        Return components.Components
    End Function

    Public Sub Form_load_manual()


        On Error GoTo frmassessmentyearchange_Form_load_manual_err


        ' The form is registered in the loaded list on every call, but the controls are filled
        ' only on the first call until FormClosed resets the flag.
        set_loadedformslist(Me.Name)

        If IsfrmassessmentyearchangeLoad = 1 Then
            Exit Sub
        End If

        IsfrmassessmentyearchangeLoad = 1

        Dim Chksetting As String

        Dim SpaceAcc As Collection
        Dim Z As Integer


        Chksetting = ""
        SpaceAcc = New Collection
        Z = 0


        ' Combos are filled first so the current year and the main window's status can then be
        ' selected from them.
        load_asst_yr_combo(cmbassementyeardata, False, "", "")
        load_status_combo(cmbStatus, False)
        cmbassementyeardata.Text = AssYear
        cmbStatus.Text = frmmain.lblchangestatus.Text

        Me.BackColor = System.Drawing.ColorTranslator.FromOle(form2dcolorin)

        ' Only labels 0 to 2 are coloured here; label 3 is coloured only in non-GST mode.
        For Z = 0 To 2
            lbl(Z).BackColor = Me.BackColor
        Next

        cmdok.BackColor = Me.BackColor
        cmdcancel.BackColor = Me.BackColor
        ' In GST mode the status controls are hidden and the year label and combo are centred as
        ' (form width − control width) / 2 in twips. For example, a 4000-twip form and a 1500-twip
        ' combo give a left of 1250.
        If GST_Software = 1 Then
            lbl(1).Visible = False
            cmbStatus.Visible = False
            lbl(0).Left = VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(Me.Width) - VB6.PixelsToTwipsX(lbl(0).Width)) / 2)
            cmbassementyeardata.Left = VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(Me.Width) - VB6.PixelsToTwipsX(cmbassementyeardata.Width)) / 2)


            lbl(0).Text = "Financial Year"
            '24-Mar-2022
            lbl(2).Text = "Existing file will be closed and a new file will be opened with changed Financial Year."
            Me.Text = "Financial Year Change"

        Else
            Chkstatus.BackColor = Me.BackColor
            lbl(3).BackColor = Me.BackColor
            ' Any stored value other than "1", including an empty one, leaves the checkbox
            ' unticked.
            GetCompInfoFromGrid(MDIItax.Msfg_UserInfo, "ShowStatus", Chksetting, "", Nothing)

            If Chksetting = "1" Then
                Chkstatus.CheckState = System.Windows.Forms.CheckState.Checked

            Else
                Chkstatus.CheckState = System.Windows.Forms.CheckState.Unchecked
            End If

            ' When DefaultStatus is set and the first SpaceAcc entry starts with "?", the text
            ' after that character is shown instead; for example "?X" becomes "X".
            GetCompInfoFromGrid(MDIItax.Msfg_ServerSetting, "DefaultStatus", Chksetting, "", SpaceAcc)
            If Chksetting <> "" Then
                If Mid(SpaceAcc.Item(1), 1, 1) = "?" Then
                    Chksetting = Mid(SpaceAcc.Item(1), 2)
                End If
            End If

            lbl(3).Text = "[If not ticked, new file will be created in default status (" & Chksetting & ")." & Chr(13) & Chr(10) _
                        & " To change default status, go to 'Tools' menu -> Options -> Others.]"

            ' The picture is loaded from the Icons folder under curdir1.
            PicArray(0).Image = ImageFromFile(curdir1 & "\Icons\F6new.ico")

            PicArray(0).BackColor = Me.BackColor
            PicArray(0).Visible = True

            lbl(3).Visible = True
            Chkstatus.Visible = True
        End If
        Me.Icon = New System.Drawing.Icon(curdir1 & "\icons\ico7ico.ico")
        Exit Sub
frmassessmentyearchange_Form_load_manual_err:
        msglog(Err.Description & Space(10) & "frmassessmentyearchange_Form_load_manual", False, True)
    End Sub


    Private Sub cmbStatus_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmbStatus.MouseWheel
        Try
            ' Same wheel handling as the year combo.
            cmb_mousewheel_event(cmbStatus, sender, e)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "cmbStatus_MouseWheel", False, True)
        End Try
    End Sub
End Class
