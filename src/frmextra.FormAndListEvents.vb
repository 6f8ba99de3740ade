' Shows rows of an MIS table in the MSFGextra grid, narrowed to the name chosen in cmbnames, and
' reloads them when the assessment year changes. setgrid does the loading: it reopens rsmaster,
' refills the name list when cn is True, and copies either all rows or the rows for one name into
' the grid from RecordStartRow down. A year change sets cn around its setgrid call so the name
' list is rebuilt, while a name change leaves cn False and only refills the grid. Values picked
' from the lstadv popup are written into the grid cell at crow/ccol and passed on to updatetodb.
' Each handler catches its own errors and logs them to msglog under its own name.
Option Strict Off
Option Explicit On

Imports ADODB
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class frmextra
	Inherits System.Windows.Forms.Form

	Public WithEvents pic_taxunderold_regime_help As System.Windows.Forms.PictureBox

    Private Sub cmbAssessmentyr_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbAssessmentyr.SelectedIndexChanged
        On Error GoTo ErrHand
        ' Passes the part of the year text before the first "-", so "2021-22" gives "2021". If the
        ' text has no "-", InStr returns 0, the Mid length becomes -1, and the error goes to
        ' ErrHand.
        SetMisConnection(Mid(Trim(cmbAssessmentyr.Text), 1, InStr(1, Trim(cmbAssessmentyr.Text), "-") - 1))
        If fldstr <> "" Then
            ' cn True tells setgrid to rebuild cmbnames. setgrid then sets cmbnames.Text to "All",
            ' which raises cmbnames_SelectedIndexChanged, and that handler skips its own setgrid
            ' call while cn is True. cn goes back to False so later name picks reload only the
            ' grid.
            cn = True
            setgrid(cmbnames.Text)
            cn = False
        End If
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "cmbAssessmentyr_Click", False, True)
    End Sub
    Private Sub cmbnames_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbnames.SelectedIndexChanged
        On Error GoTo ErrHand
        Dim tmppreAvoidPicSet As Byte
        Dim strandle As Boolean
        ' The old AvoidPicSet value is kept so it can be restored on both the normal exit and the
        ' error path.
        tmppreAvoidPicSet = AvoidPicSet
        AvoidPicSet = 1 'This flag will be used by grids LeaveCell event. This is added 
        'because '.set_Col' recursively calls LeaveCell event,which calls setcell function.
        strandle = MSFGextra.Redraw
        ' Redraw stays off while the grid is refilled and is put back to the saved value
        ' afterwards.
        MSFGextra.Redraw = False
        If cn = False Then
            msfgtemp.Rows = 0 'Initialise Actionitem
            If menuType = 1 Then
                ' bFromComboClick is 1 only while cmbFilter is being reset to "All" from here.
                If Trim(UCase(cmbFilter.Text)) <> "ALL" And bFromComboClick = 0 Then
                    bFromComboClick = 1
                    cmbFilter.Text = "All"
                    bFromComboClick = 0
                End If
            End If
            setgrid(cmbnames.Text)
        End If
        MSFGextra.Redraw = strandle
        AvoidPicSet = tmppreAvoidPicSet
        ' The cursor goes to the header row first and moves to the first data row only if one
        ' exists. With RecordStartRow = 2 and Rows = 2 it stays on row 1.
        MSFGextra.Row = RecordStartRow - 1
        MSFGextra.Col = getcolnum("Name", MSFGextra, 0, "", False)
        If MSFGextra.Rows - 1 >= RecordStartRow Then
            MSFGextra.Row = RecordStartRow
        End If
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "cmbnames_Click", False, True)
        AvoidPicSet = tmppreAvoidPicSet
    End Sub
    Private Sub frmextra_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        ' KeyAscii is written back to the event at EventExitSub, and a value of zero marks the key
        ' as handled so it is swallowed.
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        On Error GoTo ErrHand
        FormKeyPressEvent(KeyAscii)
        GoTo EventExitSub
ErrHand:
        msglog(Err.Description & Space(10) & "frmextra_KeyPress", False, True)
EventExitSub:
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Public Sub frmextra_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error GoTo ErrHand
        ' Manual setup runs before the resize logic. frmextra_loadcompleted is set only if both
        ' finish without an error.
        form_load_manual()
        frmextra_Resize(eventSender, eventArgs)
        frmextra_loadcompleted = 1
        ' The icon is loaded from the icons folder under curdir1. A missing file sends the error
        ' to ErrHand after frmextra_loadcompleted is already set.
        Me.Icon = New System.Drawing.Icon(curdir1 & "\icons\ico7ico.ico")
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "frmextra_Load", False, True)
    End Sub
    Private Sub setgrid(ByRef selectedName As String)
        On Error GoTo ErrHand
        Dim i As Integer
        Dim tmpay As String
        ' Menu 1 takes the year from AssYear, and the other menus take it from the combo text.
        If menuType = 1 Then
            tmpay = AssYear
        Else
            tmpay = cmbAssessmentyr.Text
        End If
        If rsmaster.State = ADODB.ObjectStateEnum.adStateOpen Then
            rsmaster.Close()
        End If
        rsmaster.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        ' The table name uses the 4th and 9th characters of the year text, so "2021-2022" opens
        ' MIS12. The client cursor set above is what lets ADO apply the Sort below.
        rsmaster.Open("select " & fldstr & " from MIS" & Mid(tmpay, 4, 1) & Mid(tmpay, 9, 1), conmis, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
        rsmaster.Sort = "Name asc"
        ' With an empty recordset, a message is shown and the name list and grid are cleared down
        ' to the header rows.
        If ((rsmaster.EOF = True) And (rsmaster.BOF = True)) Then
            MsgWelrezo("121", "ReportAy", tmpay, "")
            cmbnames.Items.Clear()
            cmbnames.ResetText()
            MSFGextra.Rows = RecordStartRow
            msfgtemp.Rows = 0
            Exit Sub
        End If
        If cn = True Then
            cmbnames.Items.Clear()
            cmbnames.ResetText()
            rsmaster.MoveFirst()
            While rsmaster.EOF = False
                ' A name is added only when it differs from the last one added. Because rows are
                ' sorted by Name, repeated names sit next to each other, so each appears once. The
                ' first record is always added, and later null names are skipped.
                If cmbnames.Items.Count = 0 OrElse (Not IsDBNull(rsmaster.Fields("Name").Value) AndAlso (IsDBNull(cmbnames.Items(cmbnames.Items.Count() - 1)) OrElse cmbnames.Items(cmbnames.Items.Count() - 1) <> rsmaster.Fields("Name").Value)) Then
                    cmbnames.Items.Add(rsmaster.Fields("Name").Value)
                End If
                rsmaster.MoveNext()
            End While
            cmbnames.Sorted = False
            ' "All" is inserted at index 0 after the loop, and Sorted is off so it stays first.
            cmbnames.Items.Insert(0, "All")
            cmbnames.Text = "All"
            ' selectedName is switched to "All" so the full set of rows loads below.
            selectedName = "All"
        End If

        MSFGextra.Visible = True 'set hide in define grid
        rsmaster.MoveFirst()
        If selectedName = "All" Then
            MSFGextra.Rows = RecordStartRow
            msfgtemp.Rows = 0
            While rsmaster.EOF <> True
                MSFGextra.Rows = MSFGextra.Rows + 1
                ' Column 0 takes field 0 as it is. Other fields are trimmed, and DBNull.ToString
                ' gives an empty string.
                MSFGextra.set_TextMatrix(MSFGextra.Rows - 1, 0, rsmaster.Fields(0).Value)
                For i = 1 To rsmaster.Fields.Count - 1
                    MSFGextra.set_TextMatrix(MSFGextra.Rows - 1, i, Trim(rsmaster.Fields(i).Value.ToString))
                Next
                rsmaster.MoveNext()
            End While
        Else
            ' Find moves to the first row with the name, with quotes doubled so names with
            ' apostrophes still make a valid criterion. If nothing matches, EOF is set and the
            ' loop below adds no rows.
            rsmaster.Find("Name='" & Replace(selectedName, "'", "''") & "'")
            MSFGextra.Rows = RecordStartRow
            msfgtemp.Rows = 0
            If ((rsmaster.EOF = True) And (rsmaster.BOF = True)) Then
                MsgWelrezo("121", "ReportAy", tmpay, "")
                Exit Sub
            End If

            While rsmaster.EOF = False
                ' Rows with a null Name do not stop the loop and are still added. The name check
                ' ignores case, and the loop ends at the first different name, which relies on the
                ' sort.
                If (IsDBNull(rsmaster.Fields("Name").Value) = False) Then
                    If UCase(rsmaster.Fields("Name").Value()) <> UCase(selectedName) Then
                        Exit While
                    End If
                End If
                MSFGextra.Rows = MSFGextra.Rows + 1
                MSFGextra.set_TextMatrix(MSFGextra.Rows - 1, 0, rsmaster.Fields(0).Value)
                For i = 1 To rsmaster.Fields.Count - 1
                    If IsDBNull(rsmaster.Fields(i).Value) = False Then
                        MSFGextra.set_TextMatrix(MSFGextra.Rows - 1, i, Trim(rsmaster.Fields(i).Value))
                    Else
                        MSFGextra.set_TextMatrix(MSFGextra.Rows - 1, i, "")
                    End If
                Next
                rsmaster.MoveNext()
            End While
        End If
        If menuType = 2 Then
            ColorNoNEditableColumn(getcolnum("PAN", MSFGextra, 0, "", False))
            ' Records the number of data rows, so Rows = 12 with RecordStartRow = 2 stores "10".
            write_featurecount_inuserdata("MASS_ADVCALC_ROWS", False, CStr(MSFGextra.Rows - RecordStartRow))
        ElseIf menuType = 1 Then
            ColorNoneditableAdvanceTaxCells()
        End If
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "setgrid", False, True)
    End Sub
    Private Sub frmextra_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
        On Error GoTo ErrHand
        ' Resize does nothing until the form is flagged as loaded and initialization is over.
        If IsfrmextraLoad = 0 Then Exit Sub
        If IsInitializing = True Then Exit Sub
        Static isexccute As Boolean
        Dim strndle As Integer
        ' The static flag blocks re-entry while resolution, font and width changes run, and it is
        ' cleared on both exits.
        If isexccute = True Then Exit Sub
        isexccute = True
        ' Converts the screen width to twips and back to pixels, giving for example 1024.
        strndle = VB6.PixelsToTwipsX(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width) \ VB6.TwipsPerPixelX
        If strndle <> 640 Then
            resolutionsetings("FrmExtra", Me, False)
        End If
        If (menuType = 2) Then
            ' Widths of 1024 and 1280 get a uniform 2200-twip width and font size 11. Other widths
            ' get the per-column widths below, font size 10 and a taller header row.
            If strndle = 1024 Or strndle = 1280 Then
                MSFGextra.Font = VB6.FontChangeSize(MSFGextra.Font, 11)
                ' strndle is reused as the column index, and column 0 keeps its width.
                For strndle = 1 To MSFGextra.Cols - 1
                    MSFGextra.set_ColWidth(strndle, 2200)
                    MSFGextra.set_ColAlignment(strndle, wingridCAERPV1.FlexAlignmentConstants.flexAlignLeftCenter)
                Next
            Else
                MSFGextra.set_RowHeight(0, 550)
                MSFGextra.Font = VB6.FontChangeSize(MSFGextra.Font, 10)
                For strndle = 1 To MSFGextra.Cols - 1
                    If strndle = 1 Then
                        MSFGextra.set_ColWidth(strndle, 1800)
                    ElseIf strndle = 2 Then
                        MSFGextra.set_ColWidth(strndle, 1500)
                    ElseIf strndle = 3 Then
                        MSFGextra.set_ColWidth(strndle, 1700)
                    ElseIf strndle = 4 Then
                        MSFGextra.set_ColWidth(strndle, 1250)
                    ElseIf strndle = 5 Then
                        MSFGextra.set_ColWidth(strndle, 1250)
                    ElseIf strndle = 6 Then
                        MSFGextra.set_ColWidth(strndle, 1200)
                    ElseIf strndle = 7 Then
                        MSFGextra.set_ColWidth(strndle, 1200)
                    ElseIf strndle = 8 Then
                        MSFGextra.set_ColWidth(strndle, 1200)
                    Else
                        MSFGextra.set_ColWidth(strndle, 1000)
                    End If
                    MSFGextra.set_ColAlignment(strndle, wingridCAERPV1.FlexAlignmentConstants.flexAlignLeftCenter)
                Next
            End If
        End If
        isexccute = False
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "frmextra_Resize", False, True)
        isexccute = False
    End Sub
    Private Sub frmextra_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error GoTo ErrHand
        ' Clearing the load flag stops later Resize work from running, and the open recordset is
        ' closed.
        IsfrmextraLoad = 0
        Unset_loadedformslist(Me.Name)
        If rsmaster.State = ADODB.ObjectStateEnum.adStateOpen Then
            rsmaster.Close()
        End If
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "frmextra_Unload", False, True)
    End Sub

    Private Sub lstadv_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles lstadv.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        On Error GoTo ErrHand
        ' While the list is hidden, every key is swallowed. Escape hides it without a change,
        ' Return commits the choice, and other keys are suppressed with the list left shown.
        If lstadv.Visible = False Then
            KeyAscii = 0
            GoTo EventExitSub
        End If
        If KeyAscii = System.Windows.Forms.Keys.Escape Then
            lstadv.Visible = False
        ElseIf KeyAscii = System.Windows.Forms.Keys.Return Then
            TaxationList_Select()
        Else
            KeyAscii = 0
            lstadv.Visible = True
        End If
        GoTo EventExitSub
ErrHand:
        msglog(Err.Description & Space(10) & "lstadv_KeyPress", False, True)
EventExitSub:
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub lstadv_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lstadv.MouseUp
        Dim Button As Integer = eventArgs.Button \ &H100000
        Dim Shift As Integer = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = CSng(VB6.PixelsToTwipsX(eventArgs.X))
        Dim Y As Single = CSng(VB6.PixelsToTwipsY(eventArgs.Y))
        On Error GoTo ErrHand
        TaxationList_Select()
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "lstadv_MouseUp", False, True)
    End Sub


    Private Sub TaxationList_Select()
        On Error GoTo ErrHand
        ' The cell is written only when its text differs from the pick, ignoring case and outer
        ' spaces, so choosing the same value again makes no database update. updatetodb receives
        ' the column-0 value and the row.
        If UCase(Trim(MSFGextra.get_TextMatrix(crow, ccol))) <> UCase(Trim(lstadv.Text)) Then
            MSFGextra.set_TextMatrix(crow, ccol, Trim(lstadv.Text))
            updatetodb(MSFGextra.get_TextMatrix(crow, 0), crow)
        End If
        lstadv.Visible = False
        MSFGextra.Focus()
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "TaxationList_Select", False, True)
    End Sub
    Private Sub MSFGextra_LeaveCell(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MSFGextra.LeaveCell
        On Error GoTo ErrHand
        Dim i As String
        ' For menu 1 with a first year part of 2020 or later, a cell picture is cleared when
        ' validation returns "L" for the current column.
        If menuType = 1 And ay_First_part >= 2020 Then
            If MSFGextra.CellPicture <> "" Then
                i = validation(MSFGextra.Col)
                If i = "L" Then
                    MSFGextra.CellPicture = ""
                End If
            End If
        End If
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "MSFGextra_LeaveCell", False, True)
    End Sub
End Class
