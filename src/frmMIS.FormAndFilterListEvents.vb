' Runs the MIS form's own events and three drop-down checklist filters: status (lststatus),
' assessment detail (Lst_AssessDetail) and company detail (Lst_CompDetail). In each list, item 0
' acts as a "select all" command and item 1 as a "select none" command. The ItemCheck handlers
' catch these and call Listbox_Select, which sets every item from index 2 on. A picture-box click,
' or F4 in the matching text box, opens one list and hides the other two. Leaving a list writes a
' summary into its text box; if nothing is checked, it restores a selection saved in the user-info
' grid or falls back to all items. Escape, opening the year combo and a click on the frame
' collapse open lists, and closing the form releases the shared recordset rst.
Option Strict Off
Option Explicit On
Imports ADODB
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class frmMIS
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Errors are logged through msglog instead of being raised, as in every handler here; RGB
    ''' returns the value in OLE colour order, which ColorTranslator.FromOle expects.
    ''' </summary>
    Private Sub set_colors()
        On Error GoTo ErrHandler
        Me.BackColor = System.Drawing.ColorTranslator.FromOle(RGB(231, 231, 226))
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "set_colors", False, True)
    End Sub
    ''' <summary>
    ''' The export routine runs first; the list selections are saved only afterwards, and only when
    ''' GST_Software is 0.
    ''' </summary>
    Private Sub cmdexporttoexcel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdExporttoexcel.Click
        On Error GoTo ErrHandler
        Call cmdexporttoexcel_Click_event()
        If GST_Software = 0 Then
            ' The list's summary text is passed to saveMISList only when item 0 is checked;
            ' otherwise an empty string is passed.
            If lststatus.GetItemChecked(0) Then
                Call saveMISList(lststatus, txt_Satus_1.Text)
            Else
                Call saveMISList(lststatus, "")
            End If
            If Lst_AssessDetail.GetItemChecked(0) Then
                Call saveMISList(Lst_AssessDetail, Txt_Assesedet_1.Text)
            Else
                Call saveMISList(Lst_AssessDetail, "")
            End If
            If Lst_CompDetail.GetItemChecked(0) Then
                Call saveMISList(Lst_CompDetail, Txt_compDet_1.Text)
            Else
                Call saveMISList(Lst_CompDetail, "")
            End If
        End If

        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "cmdExporttoexcel_Click", False, True)
    End Sub

    ''' <summary>
    ''' Each Escape press closes one layer. If the progress bar is showing, it only sets can_pro.
    ''' Otherwise it hides the first visible list, checking assessment, then company, then status.
    ''' The form closes only when no list is open.
    ''' </summary>
    Private Sub frmMIS_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        On Error GoTo ErrHandler
        If KeyAscii = System.Windows.Forms.Keys.Escape Then
            If ProgressBar1.Visible = True Then
                can_pro = True
            Else
                If Lst_AssessDetail.Visible Then
                    Lst_AssessDetail.Visible = False
                Else
                    If Lst_CompDetail.Visible = True Then
                        Lst_CompDetail.Visible = False
                    Else
                        If lststatus.Visible = True Then
                            lststatus.Visible = False
                        Else
                            If Me.IsHandleCreated = False Then Me.Select()
                            Me.Close()
                        End If
                    End If
                End If
            End If
        End If
        GoTo EventExitSub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "frmMIS_KeyPress", False, True)
EventExitSub:
        ' The key is written back unchanged; nothing here sets KeyAscii to 0, so Handled is set
        ' only if the typed character itself has code 0.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' All loading work is delegated to form_load_manual.
    ''' </summary>
    Public Sub frmMIS_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error GoTo ErrHandler
        Call form_load_manual()
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "frmMIS_Load", False, True)
        ' If loading fails partway, the shared recordset is closed here so it is not left open.
        If rst.State = ObjectStateEnum.adStateOpen Then
            rst.Close()
        End If
    End Sub
    ''' <summary>
    ''' Heights are given in twips and converted with the screen DPI; at 96 DPI, 15 twips make one
    ''' pixel, so 2000 twips becomes about 133 pixels.
    ''' </summary>
    Private Sub resolution_settings()
        On Error GoTo ErrHandler
        lststatus.Height = VB6.TwipsToPixelsY(2000)
        Lst_AssessDetail.Height = VB6.TwipsToPixelsY(3000)
        Lst_CompDetail.Height = VB6.TwipsToPixelsY(2050)
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "resolution_settings", False, True)
    End Sub
    ''' <summary>
    ''' Resets IsfrmMISLoad and removes this form from the loaded-forms list before closing the
    ''' companion form and the recordset.
    ''' </summary>
    Private Sub frmMIS_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error GoTo ErrHandler
        IsfrmMISLoad = 0
        Call Unset_loadedformslist(Me.Name)
        If IsFormLoaded("frmmisadop", "") Then
            ' AvoidfrmActivated stays at 1 only while frmmisadop is being selected and is set back
            ' to 0 before that form is closed.
            AvoidfrmActivated = 1
            If frmmisadop.IsHandleCreated = False Then frmmisadop.Select()
            AvoidfrmActivated = 0
            frmmisadop.Close()
        End If
        ' rst is shared with the load handler, which closes it the same way when loading fails.
        If rst.State = ObjectStateEnum.adStateOpen Then
            rst.Close()
        End If
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "frmMIS_Unload", False, True)
    End Sub
    ''' <summary>
    ''' Opening the year combo hides at most one list, the first visible one in this order; the
    ''' picture-box handlers show only one list at a time, so one hide is enough.
    ''' </summary>
    Private Sub cmbAssessmentyr_DropDown(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbAssessmentyr.DropDown
        On Error GoTo ErrHandler
        If Lst_AssessDetail.Visible = True Then
            Lst_AssessDetail.Visible = False
        Else
            If Lst_CompDetail.Visible = True Then
                Lst_CompDetail.Visible = False
            Else
                If lststatus.Visible = True Then
                    lststatus.Visible = False
                End If
            End If
        End If

        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "cmbAssessmentyr_DropDown", False, True)
    End Sub

    ''' <summary>
    ''' Indexes 0 and 1 are the command entries, so both loops start at 2; a list with fewer than
    ''' three items is left unchanged. If both flags are true, SelectAll wins. Callers ignore the
    ''' return value.
    ''' </summary>
    Private Function Listbox_Select(ByVal tempLstbox As WinCheckedListbox, ByVal SelectAll As Boolean, ByVal SelectNone As Boolean)
        Dim i As Integer
        On Error GoTo ErrHandler
        If SelectAll Then
            ' Each SetItemChecked here raises the list's ItemCheck event again; the evenValue test
            ' in those handlers keeps these nested events from being treated as user clicks.
            For i = 2 To tempLstbox.Items.Count - 1
                tempLstbox.SetItemChecked(i, True)
            Next i
        ElseIf SelectNone Then
            For i = 2 To tempLstbox.Items.Count - 1
                tempLstbox.SetItemChecked(i, False)
            Next i
        End If
        Exit Function
ErrHandler:
        Call msglog(Err.Description & Space(10) & "Listbox_Select", False, True)
    End Function

    Private Sub Fra_MIS_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Fra_MIS.MouseDown
        ' A mouse-down anywhere on the frame hides all three lists, each tested separately, so
        ' several open lists would all close.
        Dim Button As Integer = eventArgs.Button \ &H100000
        Dim Shift As Integer = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)
        On Error GoTo ErrHandler
        If Lst_AssessDetail.Visible = True Then
            Lst_AssessDetail.Visible = False
        End If
        If Lst_CompDetail.Visible = True Then
            Lst_CompDetail.Visible = False
        End If
        If lststatus.Visible = True Then
            lststatus.Visible = False
        End If
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "Fra_MIS_MouseDown", False, True)
    End Sub

    ''' <summary>
    ''' Example: the user clicks item 0, so SelectedIndex and Index are both 0 and evenValue is 1.
    ''' When Listbox_Select then checks item 2, the nested event has Index 2 but SelectedIndex 0, so
    ''' evenValue is 0 and it is ignored.
    ''' </summary>
    Private Sub Lst_AssessDetail_ItemCheck(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ItemCheckEventArgs) Handles Lst_AssessDetail.ItemCheck
        On Error GoTo ErrHandler
        Dim evenValue As Integer
        If Lst_AssessDetail.SelectedIndex <> -1 AndAlso Lst_AssessDetail.SelectedIndex <> eventArgs.Index Then
            evenValue = 0
        Else
            evenValue = 1
        End If
        If evenValue Then
            If eventArgs.Index = 0 Or eventArgs.Index = 1 Then
                ' Resetting NewValue to CurrentValue keeps item 0 unchecked, so it works as a
                ' command rather than a stored state. Because the change is not yet applied inside
                ' this event, nested events still see item 0 as unchecked.
                If eventArgs.Index = 0 And eventArgs.NewValue = System.Windows.Forms.CheckState.Checked Then
                    eventArgs.NewValue = eventArgs.CurrentValue
                    Call Listbox_Select(Lst_AssessDetail, True, False)
                    Lst_AssessDetail.Visible = False
                    Pic_Assess_Det.Visible = True
                    Txt_Assesedet_1.Text = "All info"
                ElseIf eventArgs.Index = 1 And eventArgs.NewValue = System.Windows.Forms.CheckState.Checked Then
                    eventArgs.NewValue = eventArgs.CurrentValue
                    Call Listbox_Select(Lst_AssessDetail, False, True)
                End If
            Else

                ' This branch handles items from index 2 on. If item 0 or 1 is still checked, it
                ' is cleared and its command is applied: item 0 checks everything and closes the
                ' list, item 1 clears everything.
                If Lst_AssessDetail.GetItemChecked(0) Then
                    Lst_AssessDetail.SetItemChecked(0, False)
                    Call Listbox_Select(Lst_AssessDetail, True, False)
                    Lst_AssessDetail.Visible = False
                    Pic_Assess_Det.Visible = True
                    Txt_Assesedet_1.Text = "All info"
                ElseIf Lst_AssessDetail.GetItemChecked(1) Then
                    Lst_AssessDetail.SetItemChecked(1, False)
                    Call Listbox_Select(Lst_AssessDetail, False, True)
                End If
            End If
        End If
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "Lst_AssessDetail_ItemCheck", False, True)
    End Sub
    ''' <summary>
    ''' Escape or Enter closes the assessment list; moving focus away from it then raises Leave,
    ''' which writes the summary.
    ''' </summary>
    Private Sub Lst_AssessDetail_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Lst_AssessDetail.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        On Error GoTo ErrHandler
        If KeyAscii = System.Windows.Forms.Keys.Escape Or KeyAscii = System.Windows.Forms.Keys.Return Then
            If Lst_AssessDetail.Visible = True Then
                Lst_AssessDetail.Visible = False
            End If
        End If
        GoTo EventExitSub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "Lst_AssessDetail_KeyPress", False, True)
EventExitSub:
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Runs when the list loses focus and writes a summary of the choice into Txt_Assesedet_1.
    ''' </summary>
    Private Sub Lst_AssessDetail_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Lst_AssessDetail.Leave
        On Error GoTo ErrHandler
        Dim AssessTAXTypeInfo, compInfo As String
        Dim checked, NotChecked As Boolean
        Dim i As Integer
        AssessTAXTypeInfo = ""

        Txt_Assesedet_1.Visible = True
        Pic_Assess_Det.Visible = True
        ' The loop records whether any real item is checked and whether any is unchecked. With
        ' indexes 2 and 3 checked and 4 unchecked, both flags are true, giving "Custom selection
        ' done". If all are checked, it gives "All info". If the list has only the two command
        ' items, both flags stay false.
        For i = 2 To Lst_AssessDetail.Items.Count - 1
            If Lst_AssessDetail.GetItemChecked(i) = True Then
                checked = True
            Else
                NotChecked = True
            End If
        Next
        ' With nothing checked and GST_Software at 0, the entry stored under "MISAssessDetailList"
        ' is read from MDIItax.Msfg_UserInfo. If that entry is non-blank,
        ' SelectMISListBasedCompInfo reapplies it and the text box is not changed on this path. If
        ' it is blank, every item is checked.
        If checked = False Then
            If GST_Software = 0 Then
                compInfo = "MISAssessDetailList"
                Call GetCompInfoFromGrid(MDIItax.Msfg_UserInfo, compInfo, AssessTAXTypeInfo, "", Nothing)
                If Trim(AssessTAXTypeInfo) <> "" Then
                    Call SelectMISListBasedCompInfo(AssessTAXTypeInfo, Lst_AssessDetail)
                Else
                    Call Listbox_Select(Lst_AssessDetail, True, False)
                    Txt_Assesedet_1.Text = "All info"
                End If
            Else
                Call Listbox_Select(Lst_AssessDetail, True, False)
                Txt_Assesedet_1.Text = "All info"
            End If
        ElseIf checked = True Then
            If NotChecked = True Then
                Txt_Assesedet_1.Text = "Custom selection done"
            Else
                Txt_Assesedet_1.Text = "All info"
            End If

        End If
        Exit Sub
ErrHandler:
        compInfo = Err.Description & Space(10) & "Lst_AssessDetail_LostFocus"
        Call msglog(compInfo, False, True)
    End Sub
    ''' <summary>
    ''' Works like the assessment list's ItemCheck, including the evenValue filter for nested
    ''' events, but shows the company list's "All data" text.
    ''' </summary>
    Private Sub Lst_CompDetail_ItemCheck(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ItemCheckEventArgs) Handles Lst_CompDetail.ItemCheck
        On Error GoTo ErrHandler
        Dim evenValue As Integer
        If Lst_CompDetail.SelectedIndex <> -1 AndAlso Lst_CompDetail.SelectedIndex <> eventArgs.Index Then
            evenValue = 0
        Else
            evenValue = 1
        End If
        If evenValue Then
            If eventArgs.Index = 0 Or eventArgs.Index = 1 Then
                ' Item 0 is kept unchecked by restoring its current value, then every real item is
                ' checked and the list closes.
                If eventArgs.Index = 0 And eventArgs.NewValue = System.Windows.Forms.CheckState.Checked Then
                    eventArgs.NewValue = eventArgs.CurrentValue
                    Call Listbox_Select(Lst_CompDetail, True, False)
                    Lst_CompDetail.Visible = False
                    Pic_compDet.Visible = True
                    Txt_compDet_1.Text = "All data"
                ElseIf eventArgs.Index = 1 And eventArgs.NewValue = System.Windows.Forms.CheckState.Checked Then
                    eventArgs.NewValue = eventArgs.CurrentValue
                    Call Listbox_Select(Lst_CompDetail, False, True)
                End If
            Else
                ' If a click on a real item finds item 0 or 1 still checked, that command is
                ' cleared and applied.
                If Lst_CompDetail.GetItemChecked(0) Then
                    Lst_CompDetail.SetItemChecked(0, False)
                    Call Listbox_Select(Lst_CompDetail, True, False)
                    Lst_CompDetail.Visible = False
                    Pic_compDet.Visible = True
                    Txt_compDet_1.Text = "All data"
                ElseIf Lst_CompDetail.GetItemChecked(1) Then
                    Lst_CompDetail.SetItemChecked(1, False)
                    Call Listbox_Select(Lst_CompDetail, False, True)
                End If
            End If
        End If

        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "Lst_CompDetail_ItemCheck", False, True)
    End Sub

    ''' <summary>
    ''' Same summary rules as the assessment list, with the saved entry read under
    ''' "MISCompDetailList" and "All data" as the full-selection text.
    ''' </summary>
    Private Sub Lst_CompDetail_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Lst_CompDetail.Leave
        On Error GoTo ErrHandler
        Dim AssessTAXTypeInfo, compInfo As String
        Dim checked, NotChecked As Boolean
        Dim i As Integer
        AssessTAXTypeInfo = ""

        Txt_compDet_1.Visible = True
        Pic_compDet.Visible = True
        ' Example: four real items, all checked, leave NotChecked false and give "All data"; with
        ' none checked, the saved entry is restored instead.
        For i = 2 To Lst_CompDetail.Items.Count - 1
            If Lst_CompDetail.GetItemChecked(i) = True Then
                checked = True
            Else
                NotChecked = True
            End If
        Next
        If checked = False Then
            If GST_Software = 0 Then
                compInfo = "MISCompDetailList"
                Call GetCompInfoFromGrid(MDIItax.Msfg_UserInfo, compInfo, AssessTAXTypeInfo, "", Nothing)
                If Trim(AssessTAXTypeInfo) <> "" Then
                    Call SelectMISListBasedCompInfo(AssessTAXTypeInfo, Lst_CompDetail)
                Else
                    Call Listbox_Select(Lst_CompDetail, True, False)
                    Txt_compDet_1.Text = "All data"
                End If
            Else
                Call Listbox_Select(Lst_CompDetail, True, False)
                Txt_compDet_1.Text = "All data"
            End If
        ElseIf checked = True Then
            If NotChecked = True Then
                Txt_compDet_1.Text = "Custom selection done"
            Else
                Txt_compDet_1.Text = "All data"
            End If
        End If
        Exit Sub
ErrHandler:
        compInfo = Err.Description & Space(10) & "Lst_CompDetail_LostFocus"
        Call msglog(compInfo, False, True)
    End Sub
    ''' <summary>
    ''' Same evenValue filter as the other lists, but with no outer test for index 0 or 1.
    ''' Unchecking item 0 or 1 therefore also falls into the Else branch, which otherwise handles
    ''' items from index 2 on.
    ''' </summary>
    Private Sub lststatus_ItemCheck(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ItemCheckEventArgs) Handles lststatus.ItemCheck

        On Error GoTo ErrHandler
        Dim evenValue As Integer
        If lststatus.SelectedIndex <> -1 AndAlso lststatus.SelectedIndex <> eventArgs.Index Then
            evenValue = 0
        Else
            evenValue = 1
        End If
        If evenValue Then
            ' Item 0 stays unchecked, every status from index 2 on is checked, the list hides, and
            ' the text shows "All status".
            If eventArgs.Index = 0 And eventArgs.NewValue = System.Windows.Forms.CheckState.Checked Then
                eventArgs.NewValue = eventArgs.CurrentValue
                Call Listbox_Select(lststatus, True, False)
                lststatus.Visible = False
                Pic_satatus.Visible = True
                txt_Satus_1.Text = "All status"
            ElseIf eventArgs.Index = 1 And eventArgs.NewValue = System.Windows.Forms.CheckState.Checked Then
                eventArgs.NewValue = eventArgs.CurrentValue
                Call Listbox_Select(lststatus, False, True)
            Else
                ' If item 0 or 1 is still checked when another item changes, that command is
                ' cleared and applied.
                If lststatus.GetItemChecked(0) Then
                    lststatus.SetItemChecked(0, False)
                    Call Listbox_Select(lststatus, True, False)
                    lststatus.Visible = False
                    Pic_satatus.Visible = True
                    txt_Satus_1.Text = "All status"
                ElseIf lststatus.GetItemChecked(1) Then
                    lststatus.SetItemChecked(1, False)
                    Call Listbox_Select(lststatus, False, True)
                End If
            End If
        End If
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "lststatus_ItemCheck", False, True)
    End Sub

    ''' <summary>
    ''' Builds the status summary with the same rules as the other lists, using the saved entry
    ''' under "MISStatusList".
    ''' </summary>
    Private Sub lststatus_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lststatus.Leave
        On Error GoTo ErrHandler
        Dim AssessTAXTypeInfo, compInfo As String
        Dim checked, NotChecked As Boolean
        Dim i As Integer
        AssessTAXTypeInfo = ""

        txt_Satus_1.Visible = True
        Pic_satatus.Visible = True
        ' The flags cover only items from index 2 on, so checks on the command items 0 and 1 do
        ' not count as a selection.
        For i = 2 To lststatus.Items.Count - 1
            If lststatus.GetItemChecked(i) = True Then
                checked = True
            Else
                NotChecked = True
            End If
        Next
        ' An empty status choice is never kept: it is replaced by the saved entry when
        ' GST_Software is 0 and that entry is non-blank, and by all statuses otherwise.
        If checked = False Then
            If GST_Software = 0 Then
                compInfo = "MISStatusList"
                Call GetCompInfoFromGrid(MDIItax.Msfg_UserInfo, compInfo, AssessTAXTypeInfo, "", Nothing)
                If Trim(AssessTAXTypeInfo) <> "" Then
                    Call SelectMISListBasedCompInfo(AssessTAXTypeInfo, lststatus)
                Else
                    Call Listbox_Select(lststatus, True, False)
                    txt_Satus_1.Text = "All status"
                End If
            Else
                Call Listbox_Select(lststatus, True, False)
                txt_Satus_1.Text = "All status"
            End If
        ElseIf checked = True Then
            If NotChecked = True Then
                txt_Satus_1.Text = "Custom selection done"
            Else
                txt_Satus_1.Text = "All status"
            End If

        End If
        Exit Sub
ErrHandler:
        compInfo = Err.Description & Space(10) & "lststatus_LostFocus"
        Call msglog(compInfo, False, True)
    End Sub

    ''' <summary>
    ''' Toggles the assessment list. When opening it, the other two lists are hidden, so at most one
    ''' list is shown.
    ''' </summary>
    Private Sub Pic_Assess_Det_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Pic_Assess_Det.Click

        On Error GoTo ErrHandler
        If Lst_AssessDetail.Visible = True Then
            Lst_AssessDetail.Visible = False
        Else
            Lst_AssessDetail.Visible = True
            Lst_CompDetail.Visible = False
            lststatus.Visible = False
            Lst_AssessDetail.BringToFront()
            ' Focus is given to the list so that its Leave handler runs when the user moves away,
            ' which writes the summary text.
            Lst_AssessDetail.Focus()
        End If

        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "Pic_Assess_Det_Click", False, True)
    End Sub
    ''' <summary>
    ''' Toggles the company list the same way, hiding the assessment and status lists when it opens.
    ''' </summary>
    Private Sub Pic_compDet_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Pic_compDet.Click

        On Error GoTo ErrHandler
        If Lst_CompDetail.Visible = True Then
            Lst_CompDetail.Visible = False
        Else
            Lst_CompDetail.Visible = True
            Lst_AssessDetail.Visible = False
            lststatus.Visible = False
            ' BringToFront puts the list above overlapping controls, and the focus lets its Leave
            ' handler fire afterwards.
            Lst_CompDetail.BringToFront()
            Lst_CompDetail.Focus()
        End If

        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "Pic_compDet_Click", False, True)
    End Sub
    ''' <summary>
    ''' Toggles the status list, hiding the other two when it opens.
    ''' </summary>
    Private Sub Pic_satatus_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Pic_satatus.Click

        On Error GoTo ErrHandler
        If lststatus.Visible = True Then
            lststatus.Visible = False
        Else
            lststatus.Visible = True
            Lst_CompDetail.Visible = False
            Lst_AssessDetail.Visible = False
            lststatus.BringToFront()
            lststatus.Focus()
        End If

        Exit Sub
ErrHandler:

        Call msglog(Err.Description & Space(10) & "Pic_satatus_Click", False, True)
    End Sub
    ''' <summary>
    ''' F4 opens the assessment list only while it is hidden, so pressing F4 again does not close
    ''' it; it reuses the picture-box click handler.
    ''' </summary>
    Private Sub Txt_Assesedet_1_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Txt_Assesedet_1.KeyDown
        Dim KeyCode As Integer = eventArgs.KeyCode
        Dim Shift As Integer = eventArgs.KeyData \ &H10000
        On Error GoTo ErrHandler
        If KeyCode = System.Windows.Forms.Keys.F4 And Lst_AssessDetail.Visible = False Then
            Pic_Assess_Det_Click(Pic_Assess_Det, New System.EventArgs())
        End If
        If KeyCode = 0 Then
            eventArgs.SuppressKeyPress = True
        End If
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "Txt_Assesedet_1_KeyDown", False, True)
    End Sub
    Private Sub Txt_compDet_1_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Txt_compDet_1.KeyDown
        Dim KeyCode As Integer = eventArgs.KeyCode
        Dim Shift As Integer = eventArgs.KeyData \ &H10000
        On Error GoTo ErrHandler
        ' F4 opens the company list through the same path as clicking its picture box; it has no
        ' effect if the list is already showing.
        If KeyCode = System.Windows.Forms.Keys.F4 And Lst_CompDetail.Visible = False Then
            Pic_compDet_Click(Pic_compDet, New System.EventArgs())
        End If
        If KeyCode = 0 Then
            eventArgs.SuppressKeyPress = True
        End If
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "Txt_compDet_1_KeyDown", False, True)
    End Sub
    Private Sub txt_Satus_1_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txt_Satus_1.KeyDown
        Dim KeyCode As Integer = eventArgs.KeyCode
        Dim Shift As Integer = eventArgs.KeyData \ &H10000
        On Error GoTo ErrHandler
        ' F4 opens the status list only when it is hidden, through the picture-box click handler.
        If KeyCode = System.Windows.Forms.Keys.F4 And lststatus.Visible = False Then
            Pic_satatus_Click(Pic_satatus, New System.EventArgs())
        End If
        If KeyCode = 0 Then
            eventArgs.SuppressKeyPress = True
        End If
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "txt_Satus_1_KeyDown", False, True)
    End Sub
End Class
