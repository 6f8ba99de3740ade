' Runs the Advance Tax Planner grid form (MSFGextra): one-time setup, cell editing, filtering,
' keyboard shortcuts and help launching. form_load_manual prepares the grid and filter combo once
' per load, guarded by IsfrmextraLoad. The KeyDown handler passes keys to FormKeyDownEvent, which
' can zero KeyCode to mark the key handled. The shared AvoidPicSet flag is raised during bulk grid
' changes so that RowColChange does not move the picL/picT/picB/picR markers for every step. Every
' routine reports errors through msglog instead of raising them.
Imports Microsoft.VisualBasic.Compatibility

Partial Friend Class frmextra
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Returns 1 when the cell may be edited and 0 when it may not, using the rule stored for the
	''' column in grid row 3: "1" means editable, "0" means locked, and anything else is a formula.
	''' A formula has its heads replaced with this row's values, is evaluated against the grid, and
	''' the numeric result is returned. If an error occurs before the final assignment, the function
	''' returns its default value, 0.
	''' </summary>
	Private Function checkCellEditable(ByRef rw As Integer, ByRef col As Integer, ByRef msgShw As Boolean) As Byte
        On Error GoTo msglog
        Dim temp As String
        temp = ""
        ' Mid takes the first four characters, so Val yields 2024. Any assessment year starting
        ' before 2024 makes every cell editable, for example ay_First_part = 2023, whatever row 3
        ' holds.
        If ay_First_part < Val(Mid("2024-2025", 1, 4)) Then
            '1 then Returning Editable Cell
            temp = (1)
        ElseIf MSFGextra.TextMatrix(3, col) = "1" Then
            '1 then Returning Editable Cell
            temp = (1)
        ElseIf MSFGextra.TextMatrix(3, col) = "0" Then
            '0 then Returning Non Editable Cell
        Else
            temp = ReplaceFormulaHeadwithValue((rw), MSFGextra.TextMatrix(3, col))

            frow = 0
            temp = get_result_from_formula(Me.MSFGextra, temp)
            If Val(temp) = 1 Then
                ' The message appears only when the caller asks for it, the formula allows editing
                ' and column 1 of this row holds "1". Its three "|"-joined values line up with the
                ' three keys in the second argument.
                If msgShw = True Then
                    If Trim(MSFGextra.TextMatrix(rw, 1)) = "1" Then
                        MsgWelrezo((30), "SWMenuName|AY|MenuName", MDIItax.mnusubviews(menu_index(MDIItax.mnusubviews, "ADVNEXT")).Text & "|" & AssYear & "|" & MDIItax.mnusubviews(menu_index(MDIItax.mnusubviews, "MIS_DETAILS")).Text, "")
                    End If
                End If
            End If
        End If
        checkCellEditable = (Val(temp))
        Exit Function
msglog:
        msglog(Err.Description & Space(10) & "SetGridColWidth", False, True)
	End Function


	''' <summary>
	''' KeyData carries the modifiers in its high bits, so dividing by &amp;H10000 gives Shift=1,
	''' Ctrl=2 and Alt=4. For example, Ctrl+F gives &amp;H20046 \ &amp;H10000 = 2.
	''' </summary>
	Private Sub frmextra_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
		Dim KeyCode As Integer = eventArgs.KeyCode
		Dim Shift As Integer = eventArgs.KeyData \ &H10000
		On Error GoTo msglog
		FormKeyDownEvent(KeyCode, Shift)
		' FormKeyDownEvent sets KeyCode to 0 when it has handled the key, and that stops further
		' processing of it.
		If KeyCode = 0 Then eventArgs.Handled = True
		Exit Sub
msglog:
		msglog(Err.Description & Space(10) & "frmextra_Keydown", False, True)
	End Sub

	Private Sub MSFGextra_RowColChange(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MSFGextra.RowColChange

		On Error GoTo msglog
		If AvoidPicSet = 1 Then Exit Sub

		' Rows above the header row (RecordStartRow - 1) get no cell markers, so the four pictures
		' are hidden.
		If MSFGextra.Row < RecordStartRow - 1 Then
			picL.Visible = False
			picT.Visible = False
			picB.Visible = False
			picR.Visible = False
		Else
			SetPicturesToCol(Me.MSFGextra, Me.picL, Me.picT, Me.picB, Me.picR)
		End If
		Exit Sub
msglog:
		msglog(Err.Description & Space(10) & "MSFGextra_RowColChange", False, True)
	End Sub

	Private Sub MSFGextra_MouseDownEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_MouseDownEvent) Handles MSFGextra.MouseDownEvent

		On Error GoTo msglog
        Me.pictooltip.Visible = False
        Me.lbltooltip.Visible = False
        ' Clicks on header rows are ignored. A combo is placed only over columns whose validation
        ' string starts with "L", and only from 2020 on, the same threshold form_load_manual uses
        ' for filling lstadv.
        If MSFGextra.MouseRow < RecordStartRow Then Exit Sub
        Dim temp As String
        temp = validation(MSFGextra.Col)
        If Mid(temp, 1, 1) = "L" And menuType = 1 And ay_First_part >= 2020 Then
            PlaceCmb(MSFGextra.Row, MSFGextra.Col, temp)
        End If
        Exit Sub
msglog:
		msglog(Err.Description & Space(10) & "MSFGextra_MouseDown", False, True)
	End Sub

	''' <summary>
	''' Adds up row heights (or column widths when colflag is True) from index 0 through uptorow
	''' inclusive. For example, uptorow = 2 sums indexes 0, 1 and 2. An error leaves the partial sum
	''' as the result.
	''' </summary>
	Private Function sumheight(ByVal uptorow As Integer, Optional ByRef colflag As Boolean = False) As Integer


		On Error GoTo msglog
		Dim i As Integer
		If colflag = False Then
			For i = 0 To uptorow
				sumheight = sumheight + MSFGextra.RowHeight(i)
			Next
		Else
			For i = 0 To uptorow
				sumheight = sumheight + MSFGextra.ColWidth(i)
			Next
		End If
		Exit Function
msglog:
		msglog(Err.Description & Space(10) & "sumheight", False, True)
	End Function

	Private Sub MSFGextra_SelChange(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MSFGextra.SelChange
		On Error GoTo msglog
        Me.pictooltip.Visible = False
        Me.lbltooltip.Visible = False
        Me.lstadv.Visible = False
		Exit Sub
msglog:
		msglog(Err.Description & Space(10) & "MSFGextra_SelChange", False, True)
	End Sub

	Private Sub lbltooltip_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lbltooltip.Click

		On Error GoTo msglog
		pictooltip.Visible = False
		lbltooltip.Visible = False
		Exit Sub
msglog:
		msglog(Err.Description & Space(10) & "lbltooltip_Click", False, True)
	End Sub

	Private Sub txtextra_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles txtextra.MouseDown
		Dim Button As Integer = eventArgs.Button \ &H100000
		Dim Shift As Integer = System.Windows.Forms.Control.ModifierKeys \ &H10000
		Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
		Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)
		On Error GoTo msglog
		pictooltip.Visible = False
		lbltooltip.Visible = False
		Exit Sub
msglog:
		msglog(Err.Description & Space(10) & "txtextra_MouseDown", False, True)
	End Sub

	Private Sub cmbFilter_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbFilter.SelectedIndexChanged
        On Error GoTo msglog
        ' Selecting "All" while the change comes from code (bFromComboClick = 1) does nothing.
        If Trim(UCase(cmbFilter.Text)) = "ALL" And bFromComboClick = 1 Then
            Exit Sub
        End If
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Dim bRedraw As Boolean
        Dim temvar As Byte
        Dim colno As Integer
        ' The caller's AvoidPicSet and the grid's Redraw state are saved here and put back after
        ' filtering, including on the error path. Meanwhile, marker repositioning and repainting
        ' are suppressed for each row the filter touches.
        temvar = AvoidPicSet

        AvoidPicSet = 1
        bRedraw = MSFGextra.Redraw
        MSFGextra.Redraw = False
        ' The names combo is reset to "All" with bFromComboClick raised, so handlers that test the
        ' flag, such as the check at the top of this one, can tell the change was made by code.
        If Trim(UCase(cmbnames.Text)) <> "ALL" And bFromComboClick = 0 Then
            bFromComboClick = 1
            cmbnames.Text = "All"
            bFromComboClick = 0
        End If
        colno = getcolnum("Name", MSFGextra, 0)
        FilterForComboTxt(MSFGextra, msfgtemp, MSFGFilter, MsfgLstCond, MsfgCondition, Me.cmbFilter.Tag, Me.cmbFilter.Text, Me.Name, Me.RecordStartRow, 4, colno)


        MSFGextra.Redraw = bRedraw
        AvoidPicSet = temvar
        ' After a user-driven filter, the current row is set to the header row first. It moves to
        ' the first data row only if at least one row survived the filter.
        If bFromComboClick = 0 Then
            If MSFGextra.Visible = True Then MSFGextra.Focus()
            MSFGextra.Row = RecordStartRow - 1
            MSFGextra.Col = colno
            If MSFGextra.Rows - 1 >= RecordStartRow Then MSFGextra.Row = RecordStartRow
        End If
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Arrow
        Exit Sub
msglog:
        msglog(Err.Description & Space(10) & "cmbFilter_Click", False, True)
        MSFGextra.Redraw = bRedraw
        AvoidPicSet = temvar

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Arrow
    End Sub




    Public Sub PicAdvTaxHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PicAdvTaxHelp.Click
        On Error GoTo Pichelp_Err
        ' Starts the help viewer under curdir1 with the topic looked up by key. The same pattern
        ' is used for the old-regime help picture.
        CheckAndShell(curdir1 & "\ST Help\WinHelp.exe", GetGlobalConstantValue("AdvTaxPlnr_Help", ""), False, AppWinStyle.NormalFocus, -1, "")
        Exit Sub
Pichelp_Err:


        msglog(Err.Description & Space(10) & "PicAdvTaxHelp_Click", False, True)

    End Sub


    ''' <summary>
    ''' Lays the text box exactly over the current grid cell in the cell's font and copies the cell
    ''' text into it. It then grows the box downward so long text wraps into extra cell-height
    ''' lines.
    ''' </summary>
    Private Sub place_MultiLineTextbox(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef txtinput As System.Windows.Forms.TextBox)
        On Error GoTo msglog
        Dim frm As Object
        Dim pic As System.Windows.Forms.PictureBox
        frm = txtinput.FindForm
        pic = Nothing
        txtinput.Font = VB6.FontChangeName(txtinput.Font, msfg1.CellFontName)
        txtinput.Font = VB6.FontChangeSize(txtinput.Font, msfg1.CellFontSize)
        'Position the text box in the grid
        txtinput.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX((msfg1.Left)) + msfg1.CellLeft)
        txtinput.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY((msfg1.Top)) + msfg1.CellTop)
        txtinput.Width = VB6.TwipsToPixelsX(msfg1.CellWidth)
        txtinput.Height = VB6.TwipsToPixelsY(msfg1.CellHeight)
        txtinput.Text = msfg1.Text
        picB.Visible = False
        picL.Visible = False
        picR.Visible = False
        picT.Visible = False
        ' frm is late-bound Object, so Picbox is resolved at run time. The picture box takes the
        ' text box font so that txtsettings measures the text as it will appear.
        pic = frm.Picbox
        pic.Font = VB6.FontChangeName(pic.Font, txtinput.Font.Name)
        pic.Font = VB6.FontChangeSize(pic.Font, txtinput.Font.SizeInPoints)
        pic.Font = VB6.FontChangeBold(pic.Font, txtinput.Font.Bold)
        pic.Font = VB6.FontChangeItalic(pic.Font, txtinput.Font.Italic)
        ' One extra cell height is added per cell width of measured text. CShort rounds, so with
        ' CellWidth 1000 a measure of 3000 adds 3 rows, while 2500 adds 2, because .5 rounds to
        ' even.
        txtinput.Height = _
        VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(txtinput.Height) + CShort(txtsettings(txtinput.Text, pic, False, True) / msfg1.CellWidth) * msfg1.CellHeight)
        txtinput.Visible = True

        txtinput.BringToFront()
        txtinput.Focus()
        txtinput.SelectionStart = Len(txtinput.Text)
        Exit Sub
msglog:
        msglog(Err.Description & Space(10) & "Place_MultiLineTextbox", False, True)

    End Sub

    Private Sub textbox_Change_event(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef txtinput As System.Windows.Forms.TextBox)
        On Error GoTo msglog
        Dim frm As Object
        Dim pic As System.Windows.Forms.PictureBox
        frm = txtinput.FindForm
        If txtinput.Visible = False Then Exit Sub
        pic = frm.Picbox
        pic.Font = VB6.FontChangeName(pic.Font, txtinput.Font.Name)
        pic.Font = VB6.FontChangeSize(pic.Font, txtinput.Font.SizeInPoints)
        pic.Font = VB6.FontChangeBold(pic.Font, txtinput.Font.Bold)
        pic.Font = VB6.FontChangeItalic(pic.Font, txtinput.Font.Italic)


        ' Text measuring wider than the cell less 100 twips makes a box that is still about one
        ' line tall (within 75 twips of the cell height) grow to three cell heights. For example,
        ' with CellWidth 1200, a measure of 1150 exceeds 1100 and triggers the growth. The box
        ' never shrinks here.
        If txtsettings(txtinput.Text, pic, False, True) > msfg1.CellWidth - 100 Then
            If VB6.PixelsToTwipsY(txtinput.Height) <= msfg1.CellHeight + 75 Then
                txtinput.Height = _
                    VB6.TwipsToPixelsY(3 * msfg1.CellHeight)

            End If
        End If

        Exit Sub
msglog:
        msglog(Err.Description & Space(10) & "textbox_Change_event", False, True)

    End Sub


	Private Sub txtextra_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtextra.TextChanged
		On Error GoTo msglog
		' Text changes made while the designer initialises the form are ignored.
		If IsInitializing Then Exit Sub
		textbox_Change_event(Me.MSFGextra, Me.txtextra)
		Exit Sub
msglog:
		msglog(Err.Description & Space(10) & "txtextra_Change", False, True)
	End Sub

	''' <summary>
	''' Exposes the designer's component container to outside code.
	''' </summary>
	Public Function FormComponents() As System.ComponentModel.ComponentCollection
		Return components.Components
	End Function
	''' <summary>
	''' set_loadedformslist runs on every call, but the rest of the setup runs only on the first
	''' call, because IsfrmextraLoad stays 1 afterwards.
	''' </summary>
	Public Sub form_load_manual()

		On Error GoTo msglog
		set_loadedformslist(Me.Name)
		If IsfrmextraLoad = 1 Then Exit Sub
		IsfrmextraLoad = 1
        Me.Set_Itemdata()
        Me.BackColor = System.Drawing.ColorTranslator.FromOle(form2dcolorin)
		Me.MSFGextra.BackColorFixed = System.Drawing.ColorTranslator.FromOle(gridbkcolor)

		fldstr = ""
		' Marker placement stays suppressed while the grid is built and is re-enabled after the
		' list items are added.
		AvoidPicSet = 1
		menuType = 1
		Me.Text = "Advance Tax Planner"
        PicAdvTaxHelp.Image = ImageFromFile(curdir1 & "\Icons\cellHelpNew.ico")
        PicAdvTaxPlanExport.Image = ImageFromFile(curdir1 & "\Icons\Excel.ico")
        PicAdvTaxPlanExport.Visible = True
        PicAdvTaxHelp.Visible = True
        PicAdvTaxPlanExport.BackColor = Me.BackColor
        PicAdvTaxHelp.BackColor = Me.BackColor
        Me.cmbAssessmentyr.Visible = False
		Me.Label3.Visible = False
		Me.Label1.Text = "Select Assessee"
		Dim deskWidth As Integer
        LoadFormualDetailsToGrid(Me.msfgMISDetail)
        SetGridForAdvancetaxPanner()

        ' These are the Yes/No choices for the list shown in "L" columns, which the mouse-down
        ' handler enables from 2020 on.
        If ay_First_part >= 2020 Then
            lstadv.Items.Add("Yes")
            lstadv.Items.Add("No")
        End If
        If ay_First_part >= 2023 Then
            lbl_note.Visible = True
        End If
        AvoidPicSet = 0
        Dim DeskTopSize As Rectangle = System.Windows.Forms.Screen.PrimaryScreen.Bounds
        deskWidth = VB6.PixelsToTwipsX(DeskTopSize.Width) \ VB6.TwipsPerPixelX
        Call SetResForform("FormExtra", Me)
        If menuType = 1 Then
            ' The filter combo is filled only when the grid has rows beyond RecordStartRow.
            If Me.MSFGextra.Rows > RecordStartRow Then
                Me.cmbFilter.Tag = "ADVPLNR"
                GetfilterTextForCombo(Me.cmbFilter, Me.MSFGFilter, Me.MsfgLstCond, Me.cmbFilter.Tag, Nothing, Nothing, Me)
            End If
            Me.placeHelpPic_InGridListCol(Me.Pichelp, "Taxation_us_115BAC")
            Me.placeHelpPic_InGridListCol(Me.pic_taxunderold_regime_help, "Taxation_under_Old_regime")

        Else
            Me.cmbFilter.Visible = False
            Me.lblfilter.Visible = False
        End If
        Exit Sub
msglog:
        msglog(Err.Description & Space(10) & "frmextra_form_load_manual", False, True)

    End Sub

	Public Sub FormKeyDownEvent(ByRef KeyCode As Integer, ByRef Shift As Integer)
		On Error GoTo msglog
		' Ctrl+F opens the find dialog on the grid, searching from the header row.
		If Shift = 2 Then
			If KeyCode = System.Windows.Forms.Keys.F Then
                Call FrmFind.fndshow(My.Forms.FrmFind, Me.MSFGextra, Me.RecordStartRow - 1, "")
                KeyCode = 0
				Shift = 0
			End If
		Else
			' Alt+E exports and plain F1 opens help. Both apply only in menu type 1.
			If menuType = 1 Then
				If Shift = 4 Then
					If KeyCode = System.Windows.Forms.Keys.E Then
                        PicAdvTaxPlanExport_Click(PicAdvTaxPlanExport, New System.EventArgs())
                    End If
				ElseIf KeyCode = System.Windows.Forms.Keys.F1 And Shift = 0 Then
                    PicAdvTaxHelp_Click(PicAdvTaxHelp, New System.EventArgs())
                End If
			End If
		End If
        ' If the export or help action closed the form, the key is marked handled so nothing acts
        ' on the disposed form.
        If Me.IsDisposed = True Then
            KeyCode = 0
        End If
        Exit Sub
msglog:
        msglog(Err.Description & Space(10) & "FormKeyDownEvent", False, True)
    End Sub

	Public Sub FormKeyPressEvent(ByRef KeyAscii As Integer)
		On Error GoTo msglog
		' Escape while the editor is visible writes its text back to the grid. Focus returns to
		' the grid only when txt_to_grid reports success.
		If KeyAscii = System.Windows.Forms.Keys.Escape Then
			If Me.txtextra.Visible = True Then
                If txt_to_grid() = True Then
                    Me.MSFGextra.Focus()
                End If

            End If
		End If
		Exit Sub
msglog:
        msglog(Err.Description & Space(10) & "frmextra_FormKeyPressEvent", False, True)

    End Sub
    ''' <summary>
    ''' Stores item data for assessment-year combo entries 0 to 3 as "1", "1", "2" and "3".
    ''' </summary>
    Public Sub Set_Itemdata()
        Try
            VB6.SetItemData(Me.cmbAssessmentyr, 0, "1")
            VB6.SetItemData(Me.cmbAssessmentyr, 1, "1")
            VB6.SetItemData(Me.cmbAssessmentyr, 2, "2")
            VB6.SetItemData(Me.cmbAssessmentyr, 3, "3")
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "Set_Itemdata", False, True)
        End Try

    End Sub



    Private Sub PicTaxUnderOldRegime_Help_Click(sender As Object, e As EventArgs) Handles pic_taxunderold_regime_help.Click
        Try
            CheckAndShell(curdir1 & "\ST Help\WinHelp.exe", GetGlobalConstantValue("Taxation_under_old_regime_Help", ""), False, AppWinStyle.NormalFocus, -1, "")
            Exit Sub
        Catch ex As Exception

            msglog(Err.Description & Space(10) & "PicTaxUnderOldRegime_Help_Click", False, True)

        End Try

    End Sub

    ''' <summary>
    ''' Wheel handling for all three combos is passed to cmb_mousewheel_event, with the combo and
    ''' the event arguments.
    ''' </summary>
    Private Sub cmbFilter_MouseWheel(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmbFilter.MouseWheel
        Try
            cmb_mousewheel_event(cmbFilter, sender, e)
            Exit Sub
        Catch ex As Exception

            msglog(Err.Description & Space(10) & "cmbFilter_MouseWheel", False, True)
        End Try
    End Sub




    Private Sub cmbAssessmentyr_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmbAssessmentyr.MouseWheel
        Try
            cmb_mousewheel_event(cmbAssessmentyr, sender, e)
            Exit Sub
        Catch ex As Exception

            msglog(Err.Description & Space(10) & "cmbAssessmentyr_MouseWheel", False, True)
        End Try
    End Sub

    Private Sub cmbnames_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmbnames.MouseWheel
        Try
            cmb_mousewheel_event(cmbnames, sender, e)
            Exit Sub
        Catch ex As Exception

            msglog(Err.Description & Space(10) & "cmbnames_MouseWheel", False, True)
        End Try
    End Sub


End Class
