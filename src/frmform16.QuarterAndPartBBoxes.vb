' Supports a tax-deduction entry form: an editable grid with a floating cell editor, quarter and
' CIT text boxes, Part B employer boxes, Part B output generation, and load and close handling.
' Key handlers filter and commit grid edits and move focus between boxes, while text-change
' handlers enable the update button and mark the file as edited. The KeyPress handler stores the
' edited cell in precol and prerow, which the Leave handler later reads to prune blank rows. Part
' B output first selects a template by ay_First_part, then runs common_click, which shows a
' progress frame that Escape can flag through can_pro. form_load_manual does its setup only once,
' and FormClosing refuses to close until txtemployernam(3) passes IS_PAN.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Class frmform16
    Inherits System.Windows.Forms.Form
    Private Sub txtform16grid_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtform16grid.KeyPress
        Dim keyascii As Integer = Asc(eventArgs.KeyChar)
        On Error GoTo err_keypress
        ' Stores the cell being edited before anything else, because the Leave handler reads
        ' prerow after focus leaves the editor.
        precol = ccol
        prerow = crow
        ' Enter commits the text through txt_to_grid, and only a True result moves the cursor. It
        ' moves one column right, or at the last column wraps to column 1 of the next row,
        ' skipping the serial column 0. For example, with 6 columns and 4 rows, Enter at row 2,
        ' column 5 lands on row 3, column 1. At the last cell of the last row the cursor does not
        ' move.
        If keyascii = System.Windows.Forms.Keys.Enter Then
            If txt_to_grid() Then
                MSFGform16.Focus()
                If MSFGform16.Col <> MSFGform16.Cols - 1 Then
                    MSFGform16.Col = MSFGform16.Col + 1
                Else
                    If MSFGform16.Row <> MSFGform16.Rows - 1 Then
                        MSFGform16.Row = MSFGform16.Row + 1
                        MSFGform16.Col = 1
                        Dim avoid As Integer = MSFGform16.CellTop
                    End If
                End If
            End If
        Else
            ' Column 1 holds the tax amount and accepts only digits 0–9 and Backspace. Any other
            ' key is turned into 0 and swallowed at LEAVES, so "5" (53) passes and "." (46) is
            ' dropped.
            If (precol = 1) Then
                If ((keyascii >= 48) And (keyascii <= 57)) Or (keyascii = System.Windows.Forms.Keys.Back) Then
                Else
                    keyascii = 0
                End If
            ElseIf (precol = 3) Or (precol = 5) Then
                ' Columns 3 and 5 accept digits, ASCII letters and Backspace, so "-" (45) is
                ' dropped. The date columns 2 and 4 are not filtered here.
                If IsNumeric(Chr(keyascii)) Or (((keyascii >= 65) And (keyascii <= 90)) Or ((keyascii >= 97) And (keyascii <= 122))) Or (keyascii = System.Windows.Forms.Keys.Back) Then
                Else
                    keyascii = 0
                End If
            End If
        End If
        GoTo LEAVES
err_keypress:
        Call msglog(Err.Description & Space(10) & "txtform16grid_KeyPress", False, True)
LEAVES:
        ' LEAVES is reached on both the normal path and the error path. It writes back the key,
        ' possibly cleared to 0, and a 0 key is marked Handled so the text box never shows it.
        eventArgs.KeyChar = Chr(keyascii)
        If (keyascii = 0) Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub txtform16grid_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtform16grid.Leave
        On Error GoTo errexit
        ' If the row just left is not the last grid row and all five data cells are blank, the row
        ' is removed. Removal happens only while more than two rows exist, so the header and at
        ' least one data row survive. For example, with 4 rows and blank row 1, the grid drops to
        ' 3 rows and Row 1 is now the former row 2. slno_change runs for any blank row, removed or
        ' not.
        If prerow <> MSFGform16.Rows - 1 Then
            If Trim(MSFGform16.TextMatrix(prerow, 1)) = "" And Trim(MSFGform16.TextMatrix(prerow, 2)) = "" And Trim(MSFGform16.TextMatrix(prerow, 3)) = "" And Trim(MSFGform16.TextMatrix(prerow, 4)) = "" And Trim(MSFGform16.TextMatrix(prerow, 5)) = "" Then
                If MSFGform16.Rows > 2 Then
                    MSFGform16.RemoveItem(prerow)
                    MSFGform16.Row = prerow
                    MSFGform16.Focus()
                End If
                Call slno_change()
            End If
        End If

        ' Whatever happened to the row, the editor text is then pushed to the grid through
        ' txt_to_grid.
        l_c = True
        txt_to_grid()

        Exit Sub
errexit:
        Call msglog(Err.Description & Space(10) & "Form_Click", False, True)

    End Sub
    ''' <summary>
    ''' Copies form data to the grid with form16togrid, then locks the form behind a centered
    ''' progress frame while generate_forms writes the named output. The success path and the error
    ''' path restore the same state: frame hidden, form and both Form 16 buttons enabled, default
    ''' cursor, can_pro cleared. This keeps a failure from leaving the form disabled.
    ''' </summary>
    Private Sub common_click(ByRef filename As String)
        On Error GoTo ERR1
        Call form16togrid()
        Me.Enabled = False
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        ' Centers the frame by converting to twips and back. For example, a 800 px form and a 300
        ' px frame give Left = 400 − 150 = 250 px.
        fraprogress.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.Width) / 2 - VB6.PixelsToTwipsX(fraprogress.Width) / 2)
        fraprogress.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Me.Height) / 2 - VB6.PixelsToTwipsY(fraprogress.Height) / 2)
        fraprogress.Visible = True
        fraprogress.BringToFront()
        ' can_pro is the flag FormKeyPressEvent sets on Escape while the progress frame is
        ' visible, and it is cleared both before and after the run.
        can_pro = False

        Call generate_forms(filename, ProgressBar1, 0, 0, True, 0, -1, False, "", False, 0)
        fraprogress.Visible = False
        Me.Enabled = True
        cmdform16.Enabled = True
        cmdform16aa.Enabled = True
        Me.Cursor = System.Windows.Forms.Cursors.Default
        can_pro = False
        Exit Sub
ERR1:
        fraprogress.Visible = False
        Me.Enabled = True
        cmdform16.Enabled = True
        cmdform16aa.Enabled = True
        Me.Cursor = System.Windows.Forms.Cursors.Default
        can_pro = False
        Call msglog(Err.Description & Space(10) & "common_click", False, True)
    End Sub
    ''' <summary>
    ''' The grid arrives ByRef under the same name as the form's grid field, so every line here acts
    ''' on the argument. Row 0 becomes a header over six columns: serial number plus five data
    ''' columns.
    ''' </summary>
    Private Sub initsetting(ByRef MSFGform16 As AxwingridCAERPV1.Axwingrid)
        On Error GoTo Initerr
        ' Row 0 is made current because each CellAlignment below applies to the current cell.
        ' Setting Col before each call therefore centers one header cell at a time.
        MSFGform16.Row = 0
        MSFGform16.TextMatrix(0, 0) = "SL No"
        MSFGform16.Cols = 6
        MSFGform16.TextMatrix(0, 1) = "Total tax deposited/deducted"
        MSFGform16.TextMatrix(0, 2) = "Deduction Date"
        MSFGform16.TextMatrix(0, 3) = "BSR Code"
        MSFGform16.TextMatrix(0, 4) = "Date of deposit"
        MSFGform16.TextMatrix(0, 5) = "Challan Id No"
        MSFGform16.Col = 1
        MSFGform16.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignCenterCenter
        MSFGform16.Col = 2
        MSFGform16.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignCenterCenter
        MSFGform16.Col = 3
        MSFGform16.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignCenterCenter
        MSFGform16.Col = 4
        MSFGform16.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignCenterCenter
        MSFGform16.Col = 5
        MSFGform16.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignCenterCenter
        ' ColAlignment sets the body alignment per column: serial centered, amount and codes
        ' right-aligned, dates left-aligned.
        MSFGform16.ColAlignment(0) = wingridCAERPV1.FlexAlignmentConstants.flexAlignCenterCenter
        MSFGform16.ColAlignment(1) = wingridCAERPV1.FlexAlignmentConstants.flexAlignRightCenter
        MSFGform16.ColAlignment(2) = wingridCAERPV1.FlexAlignmentConstants.flexAlignLeftCenter
        MSFGform16.ColAlignment(3) = wingridCAERPV1.FlexAlignmentConstants.flexAlignRightCenter
        MSFGform16.ColAlignment(4) = wingridCAERPV1.FlexAlignmentConstants.flexAlignLeftCenter
        MSFGform16.ColAlignment(5) = wingridCAERPV1.FlexAlignmentConstants.flexAlignRightCenter
        Exit Sub
Initerr:
        Call msglog(Err.Description & Space(10) & "initsetting", False, True)
    End Sub
    ''' <summary>
    ''' Ignored while IsInitializing is set. The update button is enabled only when
    ''' txtemployernam(0) is non-blank after trimming. Unless islocked, the file is marked as edited
    ''' through setflags_forfile_edit(False).
    ''' </summary>
    Private Sub txtQ1_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtQ1.TextChanged
        On Error GoTo ERR1
        If IsInitializing Then Exit Sub
        If Trim(txtemployernam(0).Text) <> "" Then
            cmdupdate.Enabled = True
        Else
            cmdupdate.Enabled = False
        End If

        If islocked = False Then
            Call setflags_forfile_edit(False)
        End If
        Exit Sub
ERR1:
        Call msglog(Err.Description & Space(10) & "txtQ1_Change", False, True)
    End Sub
    ''' <summary>
    ''' Same logic as the txtQ1 handler; only the log label differs.
    ''' </summary>
    Private Sub txtQ2_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtQ2.TextChanged
        On Error GoTo ERR1
        If IsInitializing Then Exit Sub
        If Trim(txtemployernam(0).Text) <> "" Then
            cmdupdate.Enabled = True
        Else
            cmdupdate.Enabled = False
        End If

        If islocked = False Then
            Call setflags_forfile_edit(False)
        End If
        Exit Sub
ERR1:
        Call msglog(Err.Description & Space(10) & "txtQ2_Change", False, True)
    End Sub
    ''' <summary>
    ''' Same logic as the txtQ1 handler; only the log label differs.
    ''' </summary>
    Private Sub txtQ3_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtQ3.TextChanged
        On Error GoTo ERR1
        If IsInitializing Then Exit Sub
        If Trim(txtemployernam(0).Text) <> "" Then
            cmdupdate.Enabled = True
        Else
            cmdupdate.Enabled = False
        End If

        If islocked = False Then
            Call setflags_forfile_edit(False)
        End If
        Exit Sub
ERR1:
        Call msglog(Err.Description & Space(10) & "txtQ3_Change", False, True)
    End Sub
    ''' <summary>
    ''' Same logic as the txtQ1 handler; only the log label differs.
    ''' </summary>
    Private Sub txtQ4_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtQ4.TextChanged
        On Error GoTo ERR1
        If IsInitializing Then Exit Sub
        If Trim(txtemployernam(0).Text) <> "" Then
            cmdupdate.Enabled = True
        Else
            cmdupdate.Enabled = False
        End If

        If islocked = False Then
            Call setflags_forfile_edit(False)
        End If
        Exit Sub
ERR1:
        Call msglog(Err.Description & Space(10) & "txtQ4_Change", False, True)
    End Sub
    ''' <summary>
    ''' Same logic as the quarter boxes for every txtCIT index; the index is read but not used.
    ''' </summary>
    Private Sub txtCIT_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtCIT.TextChanged
        Dim Index As Integer = txtCIT.GetIndex(eventSender)
        On Error GoTo ERR1
        If IsInitializing Then Exit Sub
        If Trim(txtemployernam(0).Text) <> "" Then
            cmdupdate.Enabled = True
        Else
            cmdupdate.Enabled = False
        End If

        If islocked = False Then
            Call setflags_forfile_edit(False)
        End If
        Exit Sub
ERR1:
        Call msglog(Err.Description & Space(10) & "txtCIT_Change", False, True)
    End Sub
    ''' <summary>
    ''' Up and Down move focus with Shift+Tab and Tab. For index 0 this happens only while the box
    ''' is blank after trimming, so arrows inside non-empty text stay with the box. Other indexes
    ''' always move focus.
    ''' </summary>
    Private Sub txtCIT_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtCIT.KeyDown
        Dim KeyCode As Integer = eventArgs.KeyCode
        Dim Shift As Integer = eventArgs.KeyData \ &H10000
        Dim Index As Integer = txtCIT.GetIndex(eventSender)
        On Error GoTo ERR1
        If Index = 0 Then
            If Trim(txtCIT(Index).Text) = "" Then
                If KeyCode = System.Windows.Forms.Keys.Down Then
                    Call SendKeysNew("{tab}", False)
                ElseIf KeyCode = System.Windows.Forms.Keys.Up Then
                    Call SendKeysNew("+{tab}", False)
                End If
            End If
        Else
            If KeyCode = System.Windows.Forms.Keys.Down Then
                Call SendKeysNew("{tab}", False)
            ElseIf KeyCode = System.Windows.Forms.Keys.Up Then
                Call SendKeysNew("+{tab}", False)
            End If
        End If
        If KeyCode = 0 Then eventArgs.SuppressKeyPress = True
        Exit Sub
ERR1:
        Call msglog(Err.Description & Space(10) & "txtCIT_KeyDown", False, True)
    End Sub
    ''' <summary>
    ''' For index 0, counts the carriage returns that are not the last character of the trimmed
    ''' text. Once there are two, Enter is swallowed and focus tabs onward, so the box holds at most
    ''' three lines. For example, with "a", CR, LF, "b", CR, LF, "c" (length 7), CRs are found at 2
    ''' and 5, giving num_rows 2, and Enter is refused.
    ''' </summary>
    Private Sub txtCIT_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtCIT.KeyPress
        Dim keyascii As Integer = Asc(eventArgs.KeyChar)
        Dim Index As Integer = txtCIT.GetIndex(eventSender)
        Dim buf As String
        Dim num_rows As Integer
        Dim curpos As Integer
        Dim start As Integer
        Dim totlen As Integer
        Dim t As Integer
        On Error GoTo ERR1
        If Index = 0 Then
            start = 1
            num_rows = 0
            buf = Trim(txtCIT(Index).Text)
            totlen = Len(buf)
            For t = start To totlen
                curpos = InStr(t, buf, Chr(13))
                If curpos <= 0 Then
                    Exit For
                Else
                    If (curpos > 0) And (curpos < totlen) Then
                        num_rows = num_rows + 1
                    End If
                    ' Setting t to curpos + 1 and then letting Next add one more starts the next
                    ' search two characters past the CR, which steps over the line feed.
                    start = curpos + 1
                    t = start
                End If
            Next t
            If num_rows >= 2 And keyascii = System.Windows.Forms.Keys.Enter Then
                keyascii = 0
                Call SendKeysNew("{tab}", False)
            End If
        Else
            ' For the other indexes Enter queues a Tab, and the Enter key itself is not cleared.
            If keyascii = System.Windows.Forms.Keys.Enter Then
                Call SendKeysNew("{tab}", False)
            End If
        End If
        GoTo LEAVES
ERR1:
        Call msglog(Err.Description & Space(10) & "txtCIT_KeyPress", False, True)
LEAVES:
        eventArgs.KeyChar = Chr(keyascii)
        If (keyascii = 0) Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub cmdclose16_B_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdclose16_B.Click
        Dim form_unloading As Boolean
        On Error GoTo ERR1
        form_unloading = True
        ' form_closed_in_code is set before Close, and AvoidfrmActivated is raised only around the
        ' Select call.
        form_closed_in_code = True
        AvoidfrmActivated = 1
        If Not Me.IsHandleCreated Then Me.Select()
        AvoidfrmActivated = 0
        Me.Close()
        form_unloading = False
        Exit Sub
ERR1:
        Call msglog(Err.Description & Space(10) & "cmdclose16_B_Click", False, True)
        ' form_unloading is True only if the error struck between setting the flag and Close
        ' returning. In that case form_closed_in_code is reverted because the close did not
        ' finish.
        If form_unloading = True Then form_closed_in_code = False
    End Sub
    Private Sub cmdform16partb_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdform16partb.Click
        On Error GoTo ERR1
        Dim template_filename As String
        Dim forms_filename As String
        ' From 2024 on, the file suffix is built from the year's last two digits and that number
        ' plus one. For example, 2025 gives Mid = "25", then 25 + 1 = 26, producing
        ' "Form16_partB_2526". Years 2022–2023 use 2324, 2020–2021 use 2122, 2019 uses 1920, and
        ' any earlier value uses 1819.
        If ay_First_part >= 2024 Then
            template_filename = ("Form16" & "_partB_" & Mid(ay_First_part, 3) & (Mid(ay_First_part, 3) + 1))
            forms_filename = ("Form_16" & "_partB_" & Mid(ay_First_part, 3) & (Mid(ay_First_part, 3) + 1))
        ElseIf ay_First_part >= 2022 Then
            template_filename = "Form16_partB_2324"
            forms_filename = "Form_16_partB_2324"
        ElseIf ay_First_part >= 2020 Then
            template_filename = "Form16_partB_2122"
            forms_filename = "Form_16_partB_2122"
        Else
            If ay_First_part = 2019 Then
                template_filename = "Form16_partB_1920"
                forms_filename = "Form_16_partB_1920"
            Else
                template_filename = "Form16_partB_1819"
                forms_filename = "Form_16_partB_1819"
            End If
        End If
        ' The template must be loaded into MDIItax.MSFGforms successfully. A False result stops
        ' here, before common_click generates any output.
        If dataforforms_30(MDIItax.MSFGforms, template_filename, conothers, "", False) = False Then Exit Sub

        Call common_click(forms_filename)
        Exit Sub
ERR1:
        Call msglog(Err.Description & Space(10) & "cmdform16partb_Click", False, True)
    End Sub
    ''' <summary>
    ''' Unlike the quarter boxes, this handler only marks the file edited and leaves cmdupdate
    ''' untouched.
    ''' </summary>
    Private Sub txtemployernam_16B_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtemployernam_16B.TextChanged
        Dim Index As Integer = txtemployernam_16B.GetIndex(eventSender)
        On Error GoTo ERR1
        If IsInitializing Then Exit Sub
        If islocked = False Then
            Call setflags_forfile_edit(False)
        End If
        Exit Sub
ERR1:
        Call msglog(Err.Description & Space(10) & "txtemployernam_16B_Change", False, True)
    End Sub
    ''' <summary>
    ''' Arrow keys act as Tab and Shift+Tab for every index of the Part B boxes.
    ''' </summary>
    Private Sub txtemployernam_16B_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtemployernam_16B.KeyDown
        Dim KeyCode As Integer = eventArgs.KeyCode
        Dim Shift As Integer = eventArgs.KeyData \ &H10000
        Dim Index As Integer = txtemployernam_16B.GetIndex(eventSender)
        On Error GoTo ERR1
        If KeyCode = System.Windows.Forms.Keys.Down Then
            Call SendKeysNew("{tab}", False)
        ElseIf KeyCode = System.Windows.Forms.Keys.Up Then
            Call SendKeysNew("+{tab}", False)
        End If
        If KeyCode = 0 Then eventArgs.SuppressKeyPress = True
        Exit Sub
ERR1:
        Call msglog(Err.Description & Space(10) & "txtemployernam_16B_KeyDown", False, True)
    End Sub
    ''' <summary>
    ''' Enter queues a Tab. KeyAscii is never cleared here, so the Handled branch at LEAVES only
    ''' matters for an incoming 0.
    ''' </summary>
    Private Sub txtemployernam_16B_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtemployernam_16B.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        Dim Index As Integer = txtemployernam_16B.GetIndex(eventSender)
        On Error GoTo ERR1
        If KeyAscii = System.Windows.Forms.Keys.Enter Then
            Call SendKeysNew("{tab}", False)
        End If
        GoTo LEAVES
ERR1:
        Call msglog(Err.Description & Space(10) & "txtemployernam_16B_KeyPress", False, True)
LEAVES:
        eventArgs.KeyChar = Chr(KeyAscii)
        If (KeyAscii = 0) Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Exposes the form's component container collection to callers outside the class.
    ''' </summary>
    Public Function FormComponents() As System.ComponentModel.ComponentCollection
        Return Me.components.Components
    End Function

    Private Sub frmform16_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' A False result from IS_PAN on txtemployernam(3) cancels the close, so the form stays
            ' open until that box passes. If the check itself throws, the error is logged and the
            ' close goes ahead.
            If IS_PAN(Me.txtemployernam(3)) = False Then
                e.Cancel = True
                Exit Sub
            End If
        Catch ex As Exception
            Call msglog(Err.Description & Space(10) & "frmform16_FormClosing", False, True)
        End Try
    End Sub
    ''' <summary>
    ''' The form name is registered on every call, but the rest runs only the first time, guarded by
    ''' Isfrmform16Load.
    ''' </summary>
    Public Sub form_load_manual()
        On Error GoTo ERR1
        Call set_loadedformslist(Me.Name)
        If Isfrmform16Load = 1 Then Exit Sub
        Isfrmform16Load = 1
        _txtemployernam_16B_0.AutoSize = False
        _txtemployernam_16B_1.AutoSize = False
        _txtemployernam_16B_2.AutoSize = False
        txtQ1.AutoSize = False
        txtQ2.AutoSize = False
        txtQ3.AutoSize = False
        txtQ4.AutoSize = False
        _txtCIT_2.AutoSize = False
        _txtCIT_1.AutoSize = False
        _txtemployernam_2.AutoSize = False
        _txtemployernam_3.AutoSize = False
        _txtemployernam_4.AutoSize = False
        _txtemployernam_0.AutoSize = False
        txtform16grid.AutoSize = False
        _txtemployernam_8.AutoSize = False
        _txtemployernam_7.AutoSize = False
        _txtemployernam_6.AutoSize = False
        Dim LastReso As Integer
        Dim CurReso As Rectangle
        ' Converting pixels to twips and dividing by twips per pixel gives the primary screen
        ' width in pixels. Any width other than 640, such as 1920, triggers SetResForform.
        CurReso = System.Windows.Forms.Screen.PrimaryScreen.Bounds
        LastReso = VB6.PixelsToTwipsX(CurReso.Width) \ VB6.TwipsPerPixelX
        If LastReso <> 640 Then Call SetResForform("FrmForm16", Me)
        l_c = False
        Me.CenterToScreen()
        Me.BackColor = System.Drawing.ColorTranslator.FromOle(colorFront)
        fradetail.BackColor = System.Drawing.ColorTranslator.FromOle(form2dcolorin)
        fraacknum.BackColor = System.Drawing.ColorTranslator.FromOle(form2dcolorin)
        cmdclose.BackColor = System.Drawing.ColorTranslator.FromOle(form2dcolorin)
        cmdform16.BackColor = System.Drawing.ColorTranslator.FromOle(form2dcolorin)
        cmdform16aa.BackColor = System.Drawing.ColorTranslator.FromOle(form2dcolorin)
        MSFGform16.BackColorFixed = System.Drawing.ColorTranslator.FromOle(form2dcolorin)
        cmdupdate.BackColor = System.Drawing.ColorTranslator.FromOle(form2dcolorin)
        cmddelete.BackColor = System.Drawing.ColorTranslator.FromOle(form2dcolorin)
        fra16partB.BackColor = System.Drawing.ColorTranslator.FromOle(form2dcolorin)
        cmdform16partb.BackColor = System.Drawing.ColorTranslator.FromOle(form2dcolorin)
        cmdclose16_B.BackColor = System.Drawing.ColorTranslator.FromOle(form2dcolorin)
        MSFGform16.BackColorFixed = System.Drawing.ColorTranslator.FromOle(form2dcolorin)
        ' The grid's selection colors are overwritten only when they differ from the fixed values.
        If System.Drawing.ColorTranslator.ToOle(MSFGform16.BackColorSel) <> &HFFE1E1 Then
            MSFGform16.BackColorSel = System.Drawing.ColorTranslator.FromOle(&HFFE1E1)
        End If
        If System.Drawing.ColorTranslator.ToOle(MSFGform16.ForeColorSel) <> &HE1& Then
            MSFGform16.ForeColorSel = System.Drawing.ColorTranslator.FromOle(&HE1&)
        End If
        txtform16grid.Visible = False
        ' The three Part B boxes are seeded from row 4, columns 10–12 of frmmain.msfg1. Their
        ' TextChanged handler may mark the file edited unless IsInitializing or islocked is set.
        txtemployernam_16B(0).Text = frmmain.msfg1.TextMatrix(4, 10)
        txtemployernam_16B(1).Text = frmmain.msfg1.TextMatrix(4, 11)
        txtemployernam_16B(2).Text = frmmain.msfg1.TextMatrix(4, 12)
        ' The icon is read from the icons folder under curdir1. A missing file raises an error
        ' that ERR1 logs.
        Me.Icon = New System.Drawing.Icon(curdir1 & "\icons\ico7ico.ico")
        Exit Sub
ERR1:
        Call msglog(Err.Description & Space(10) & "frmform16_Load", False, True)
    End Sub
    ''' <summary>
    ''' Escape is handled in priority order. During a progress run it only sets can_pro. If the grid
    ''' editor is open it hides the editor and refocuses the grid. Otherwise it closes the form the
    ''' same way the close button does, and FormClosing may still cancel that close.
    ''' </summary>
    Public Sub FormKeyPressEvent(ByRef KeyAscii As Integer)
        Dim form_unloading As Boolean
        On Error GoTo ERR1
        If KeyAscii = System.Windows.Forms.Keys.Escape Then
            If fraprogress.Visible Then
                can_pro = True
            Else
                If txtform16grid.Visible = True Then
                    txtform16grid.Visible = False
                    MSFGform16.Focus()
                Else
                    form_unloading = True
                    form_closed_in_code = True
                    AvoidfrmActivated = 1
                    If Not Me.IsHandleCreated Then Me.Select()
                    AvoidfrmActivated = 0
                    Me.Close()
                    form_unloading = False
                End If
            End If
        End If
        Exit Sub
ERR1:
        Call msglog(Err.Description & Space(10) & "frmform16_FormKeyPressEvent", False, True)
        If form_unloading = True Then form_closed_in_code = False
    End Sub
    ''' <summary>
    ''' Wheel events on the combo box are passed to cmb_mousewheel_event together with the original
    ''' sender and arguments.
    ''' </summary>
    Private Sub cmbmasterrec_MouseWheel(ByVal sender As Object, ByVal e As MouseEventArgs) Handles cmbmasterrec.MouseWheel
        Try
            cmb_mousewheel_event(Me.cmbmasterrec, sender, e)
        Catch ex As Exception
            Call msglog(Err.Description & Space(10) & "cmbmasterrec_MouseWheel", False, True)
        End Try
    End Sub
End Class
