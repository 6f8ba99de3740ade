' Collects challan details for one tax payment and prints them through a Word template.
' Payment-mode and key handlers keep the fields consistent while the user types. Before printing,
' compulsory() checks the assessment year and the mandatory names. challantogrid then copies the
' fields into frmmain.msfg1, and showchallan saves MDIItax.MSFGforms, narrows it for
' generate_forms and restores it afterwards. Activated runs its one-time work only after Load has
' set frmchallan0021_loadcompleted, and closing writes the fields back to the main form.
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility

Partial Friend Class frmchallan0021
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
    Public WithEvents Shape1 As Microsoft.VisualBasic.PowerPacks.RectangleShape
    Public WithEvents lblArea As System.Windows.Forms.Label
    Public WithEvents txtArea As System.Windows.Forms.TextBox
#End Region

    ''' <summary>
    ''' Turns Enter into Tab so the user can move through the fields with the Enter key. KeyAscii is
    ''' never changed here, so the typed character passes through unchanged. The KeyAscii = 0 branch
    ''' would mark the key handled if it were zeroed. The same pattern repeats in the other KeyPress
    ''' handlers.
    ''' </summary>
    Private Sub cmbastyear_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles cmbastyear.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        On Error GoTo ErrHandler
        If KeyAscii = System.Windows.Forms.Keys.Return Then
            Call SendKeysNew("{tab}", False)
        End If
        GoTo optErrHandler
ErrHandler:
        Call msglog(Err.Description & Space(10) & "frmchallan0021_cmbastyear_KeyPress", False, True)
optErrHandler:
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub cmbdrawnon_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles cmbdrawnon.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        On Error GoTo ErrHandler
        If KeyAscii = System.Windows.Forms.Keys.Return Then
            Call SendKeysNew("{tab}", False)
        End If
        GoTo optErrHandler
ErrHandler:
        Call msglog(Err.Description & Space(10) & "cmbdrawnon_Keypress", False, True)
optErrHandler:
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Fills the cheque date with today only when the mode contains "CHEQUE", in any case, and
    ''' clears it otherwise. Its only lasting effect on cmbdrawnon is that any mode containing
    ''' "CASH" empties it, because a cash payment has no bank to draw on.
    ''' </summary>
    Private Sub cmbpaidin_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbpaidin.SelectedIndexChanged
        On Error GoTo ErrHandler
        If InStr(1, UCase(cmbpaidin.Text), "CHEQUE") = 0 Then
            txtdated.Text = ""
        Else
            txtdated.Text = VB6.Format(VB.DateAndTime.Today, "dd-mmm-yyyy")
        End If
        If InStr(1, UCase(cmbpaidin.Text), "CASH") = 0 And Trim(cmbdrawnon.Text) = "" Then
            Exit Sub
        Else
            If InStr(1, UCase(cmbpaidin.Text), "CASH") <> 0 Then
                cmbdrawnon.Text = ""
            End If
        End If
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "cmbpaidin_Click", False, True)
    End Sub
    ''' <summary>
    ''' Same rules as the selection handler, so typed text behaves like a picked item. It is skipped
    ''' while the form is still initialising.
    ''' </summary>
    Private Sub cmbpaidin_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbpaidin.TextChanged
        On Error GoTo ErrHandler
        If IsInitializing Then Exit Sub
        If InStr(1, UCase(cmbpaidin.Text), "CHEQUE") = 0 Then
            txtdated.Text = ""
        Else
            txtdated.Text = VB6.Format(VB.DateAndTime.Today, "dd-mmm-yyyy")
        End If
        If InStr(1, UCase(cmbpaidin.Text), "CASH") = 0 And Trim(cmbdrawnon.Text) = "" Then
            Exit Sub
        Else
            If InStr(1, UCase(cmbpaidin.Text), "CASH") <> 0 Then
                cmbdrawnon.Text = ""
            End If
        End If
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "cmbpaidin_Change", False, True)
    End Sub

    Private Sub cmbpaidin_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles cmbpaidin.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        On Error GoTo ErrHandler
        If KeyAscii = System.Windows.Forms.Keys.Return Then
            Call SendKeysNew("{tab}", False)
        End If
        GoTo optErrHandler
ErrHandler:
        Call msglog(Err.Description & Space(10) & "cmbpaidin_KeyPress", False, True)
optErrHandler:
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Prints the coloured template only after the checks pass and the user confirms. The detail
    ''' frame is disabled so nothing can be edited while the document is built.
    ''' </summary>
    Private Sub Cmdchalancolr_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cmdchalancolr.Click

        On Error GoTo ErrHandler
        If compulsory() = True Then Exit Sub
        If MsgWelrezo("150", "", "", "") = MsgBoxResult.Yes Then
            fradetail.Enabled = False
            'Challan colored
            Call showchallan("Challan280color.dot")
            fradetail.Enabled = True
        End If
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "Cmdchalancolr_Click", False, True) 'append err to msg file

    End Sub
    Private Sub cmdchallan_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdchallan.Click
        On Error GoTo ErrHandler
        If compulsory() = True Then Exit Sub
        fradetail.Enabled = False

        ' The template is picked from the form's title. Any title starting with "F", such as the
        ' FBT titles, uses challan283. The exact wealth-tax title uses challan282, and every other
        ' title uses challan280.
        If Mid(UCase(Me.Text), 1, 1) = "F" Then
            showchallan("challan283")
        ElseIf Me.Text = "Wealth Tax Self Assessment Tax Challan" Then
            showchallan("challan282")
        Else
            ' A fee greater than zero only adds a notice; the challan is still produced.
            If Val(txtfee.Text) > 0 Then
                'fee has been surrendred. Tax payers won't get receipt from bank.
                Call MsgWelrezo("1878", "", "", "")
            End If
            showchallan("challan280")
        End If

        fradetail.Enabled = True
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "cmdchallan_Click", False, True) 'append err to msg file
    End Sub
    ''' <summary>
    ''' Returns True to stop printing and False to let it go on. The user may override either
    ''' warning by answering the message box.
    ''' </summary>
    Private Function compulsory() As Boolean
        Dim mbox As Integer
        On Error GoTo ErrHandler
        ' Works out the assessment year that ends after the current financial year. From April
        ' onward it is next calendar year, otherwise this one. Example: on 15 May 2024, Month is
        ' 5, which is over 3, so mbox is 2025. On 15 January 2025 it is also 2025.
        mbox = IIf(Month(VB.DateAndTime.Today) > 3, Year(VB.DateAndTime.Today) + 1, Year(VB.DateAndTime.Today))
        ' Only the first four characters of the year combo are read, so "2025-26" is compared as
        ' 2025. Text that does not start with digits reads as 0, so it never matches and the
        ' warning below is shown.
        If mbox = Val(Mid(cmbastyear.Text, 1, 4)) Then
            ' Advance and dividend challans are expected for the year just computed. Matching
            ' clears mbox, so the year warning is not shown.
            If Me.Text = "Advance Tax Challan" Or Me.Text = "FBT - Advance - Challan" Or Me.Text = "Dividend Tax Challan" Then
                mbox = 0
            End If
        ElseIf mbox = Val(Mid(cmbastyear.Text, 1, 4)) + 1 Then
            If Me.Text = "Self Assessment Tax Challan" Or Me.Text = "Dividend Tax Challan" Or Me.Text = "FBT Self Assessment Tax Challan" Or Me.Text = "Wealth Tax Self Assessment Tax Challan" Then
                mbox = 0
            End If
        End If
        ' Any non-zero mbox means the year did not fit the challan type. Answering No to message
        ' 151 blocks printing, and Yes carries on to the name checks.
        If mbox Then
            If MsgWelrezo("151", "cmbastyear", cmbastyear.Text, "") = MsgBoxResult.No Then
                compulsory = True
                Exit Function
            End If
        End If

        ' The field at index 1 is checked first. Only when it has text is the field at index 6
        ' checked. A hidden empty field never blocks.
        Select Case Trim(txtname(1).Text)
            Case ""
                If txtname(1).Visible = True Then compulsory = True
            Case Else
                If Trim(txtname(6).Text) = "" Then
                    If txtname(6).Visible = True Then compulsory = True
                End If
        End Select
        If compulsory = True Then
            ' Answering Yes to message 107 lets printing go ahead despite the empty field. Any
            ' other answer leaves the True result and blocks.
            If MsgWelrezo("107", "", "", "") = MsgBoxResult.Yes Then
                compulsory = False
                Exit Function
            End If
        End If
        Exit Function
ErrHandler:
        Call msglog(Err.Description & Space(10) & "compulsory", False, True)
    End Function
    ''' <summary>
    ''' Builds the document named by docnam from the current form values. The shared MSFGforms grid
    ''' is kept intact for other callers. On failure it logs the error, re-enables the form and puts
    ''' the saved grid back.
    ''' </summary>
    Sub showchallan(ByRef docnam As String)

        Dim i As Integer, j As Integer
        Dim gridsaved As Boolean
        On Error GoTo ErrHandler
        Dim fs As New Scripting.FileSystemObject
        ' The form's values must be in frmmain.msfg1 before the document is generated.
        Call challantogrid()
        If Not check_folder_create_if_not(curdir1 & "\docs", False, "Nothing") Then
            Call MsgWelrezo("153", "", "", "")
            Exit Sub
        End If
        fraprogress.Visible = True
        fraprogress.BringToFront()
        Me.Cursor = Cursors.WaitCursor

        'save data in msfgforms
        msfgtemp.Rows = MDIItax.MSFGforms.Rows
        msfgtemp.Cols = MDIItax.MSFGforms.Cols
        For i = 0 To MDIItax.MSFGforms.Rows - 1

            For j = 0 To MDIItax.MSFGforms.Cols - 1
                msfgtemp.set_TextMatrix(i, j, MDIItax.MSFGforms.get_TextMatrix(i, j))

            Next j
        Next i
        gridsaved = True
        ' generate_forms gets a 7-column grid holding only columns 1, 2 and 3, with column 6 moved
        ' into column 5. The other columns are left empty.
        MDIItax.MSFGforms.Clear()
        MDIItax.MSFGforms.Cols = 7
        For i = 0 To msfgtemp.Rows - 1
            MDIItax.MSFGforms.set_TextMatrix(i, 1, msfgtemp.get_TextMatrix(i, 1))
            MDIItax.MSFGforms.set_TextMatrix(i, 2, msfgtemp.get_TextMatrix(i, 2))
            MDIItax.MSFGforms.set_TextMatrix(i, 3, msfgtemp.get_TextMatrix(i, 3))
            MDIItax.MSFGforms.set_TextMatrix(i, 5, msfgtemp.get_TextMatrix(i, 6))
        Next i
        Call generate_forms(docnam, ProgressBar1, 0, 0, True, 0, -1, False, "", False, 0)
        ' Puts back the original size and every saved cell, so the shared grid looks as it did
        ' before the call.
        MDIItax.MSFGforms.Clear()
        MDIItax.MSFGforms.Cols = msfgtemp.Cols
        MDIItax.MSFGforms.Rows = msfgtemp.Rows
        'restore data in msfgforms
        For i = 0 To MDIItax.MSFGforms.Rows - 1
            For j = 0 To MDIItax.MSFGforms.Cols - 1
                MDIItax.MSFGforms.set_TextMatrix(i, j, msfgtemp.get_TextMatrix(i, j))
            Next j
        Next i
        fraprogress.Visible = False
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Exit Sub
ErrHandler:
        fraprogress.Visible = False
        Me.Cursor = System.Windows.Forms.Cursors.Default

        fradetail.Enabled = True
        Me.Enabled = True
        Call msglog(Err.Description & Space(10) & "showchallan", False, True)
        ' Restores the grid only if the copy was finished. An error before then leaves the grid
        ' untouched.
        If gridsaved Then
            MDIItax.MSFGforms.Clear()
            GridToGrid(msfgtemp, MDIItax.MSFGforms, 0, False)
        End If
    End Sub
    Private Sub cmdclose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdclose.Click
        On Error GoTo ErrHandler
        ' Raising AvoidfrmActivated around Select keeps the Activated handler from running its
        ' start-up work while the form closes.
        AvoidfrmActivated = 1
        If Not Me.IsHandleCreated = True Then Me.Select()
        AvoidfrmActivated = 0
        Me.Close()
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "frmchallan0021_cmdClose_Click", False, True) 'append err to msg file

    End Sub

    Public Sub frmchallan0021_Activated(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
        On Error GoTo ErrHandler
        ' Runs frmchallan0021_Activated_event_proc once per load. Load sets the flag to 1, and it
        ' is reset here, so later activations do nothing.
        If AvoidfrmActivated = 1 Then Exit Sub
        If frmchallan0021_loadcompleted = 0 Then Exit Sub
        frmchallan0021_loadcompleted = 0
        frmchallan0021_Activated_event_proc()
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "frmchallan0021_Activate", False, True) 'append error to msg file

    End Sub
    Private Sub frmchallan0021_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        On Error GoTo ErrHandler
        ' Escape sets canpr while the progress frame is showing, and closes the form only when no
        ' document is being built.
        If KeyAscii = System.Windows.Forms.Keys.Escape Then
            If fraprogress.Visible = True Then
                canpr = True
            Else
                AvoidfrmActivated = 1
                If Not Me.IsHandleCreated = True Then Me.Select()
                AvoidfrmActivated = 0
                Me.Close()
            End If
        End If
        GoTo optErrHandler
ErrHandler:
        Call msglog(Err.Description & Space(10) & "frmchallan0021_KeyPress", False, True) 'append err to msg file
optErrHandler:
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Public Sub frmchallan0021_Load(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error GoTo ErrHandler

        ' The flag is set only after the manual load and the first layout both succeed. An error
        ' before that means Activated never runs its start-up work.
        Call form_load_manual()

        Call frmchallan0021_Resize(eventSender, eventArgs)
        frmchallan0021_loadcompleted = 1
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "frmchallan0021_Load_EH", False, True)
    End Sub
    ''' <summary>
    ''' Gives the form, the detail frame, both label arrays, the buttons and the area label the same
    ''' background taken from the OLE colour value form2dcolorin.
    ''' </summary>
    Private Sub colorset()
        On Error GoTo ErrHandler
        Dim i As Integer
        Me.BackColor = System.Drawing.ColorTranslator.FromOle(form2dcolorin)
        fradetail.BackColor = System.Drawing.ColorTranslator.FromOle(form2dcolorin)
        For i = 0 To Label1.Count() - 1
            Label1.Item(i).BackColor = System.Drawing.ColorTranslator.FromOle(form2dcolorin)
        Next i
        For i = 0 To lblstar.Count() - 1
            lblstar.Item(i).BackColor = System.Drawing.ColorTranslator.FromOle(form2dcolorin)
        Next i
        cmdclose.BackColor = System.Drawing.ColorTranslator.FromOle(form2dcolorin)
        cmdchallan.BackColor = System.Drawing.ColorTranslator.FromOle(form2dcolorin)
        Cmdchalancolr.BackColor = System.Drawing.ColorTranslator.FromOle(form2dcolorin)
        lblArea.BackColor = System.Drawing.ColorTranslator.FromOle(form2dcolorin)

        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "colorset", False, True) 'append err to msg file

    End Sub

    ''' <summary>
    ''' Writes the form into frmmain.msfg1. Challan amounts and payment details go to row 3, and
    ''' names go to row 0. Tax and interest are stored as typed in columns 3 and 6, and again as
    ''' numbers through Val in columns 19 and 20.
    ''' </summary>
    Private Sub challantogrid()
        On Error GoTo ErrHandler
        Call setflags_forfile_edit(False)
        frmmain.msfg1.set_TextMatrix(3, 1, "Challan")
        frmmain.msfg1.set_TextMatrix(3, 2, txtname(5).Text)
        frmmain.msfg1.set_TextMatrix(3, 3, txttax.Text)
        frmmain.msfg1.set_TextMatrix(3, 6, txtinterest.Text)
        frmmain.msfg1.set_TextMatrix(3, 7, txtfee.Text)
        frmmain.msfg1.set_TextMatrix(3, 15, txtSc.Text)
        frmmain.msfg1.set_TextMatrix(0, 5, txtname(1).Text)
        ' The area field is stored only for years from 2024, and the field at index 7 only for
        ' years before 2019. The first test compares as strings and the second as numbers.
        If ay_First_part >= "2024" Then
            frmmain.msfg1.set_TextMatrix(3, 28, txtArea.Text)
        End If
        frmmain.msfg1.set_TextMatrix(0, 7, txtname(2).Text)
        frmmain.msfg1.set_TextMatrix(0, 21, txtname(3).Text)
        frmmain.msfg1.set_TextMatrix(0, 9, txtname(6).Text)
        If ay_First_part < 2019 Then
            frmmain.msfg1.set_TextMatrix(0, 10, txtname(7).Text)
        End If
        frmmain.msfg1.set_TextMatrix(3, 9, cmbpaidin.Text)
        frmmain.msfg1.set_TextMatrix(3, 10, txtdated.Text)
        frmmain.msfg1.set_TextMatrix(3, 11, cmbdrawnon.Text)
        frmmain.msfg1.set_TextMatrix(3, 12, txtpaymentdate.Text)
        frmmain.msfg1.set_TextMatrix(3, 18, txttotal.Text)
        frmmain.msfg1.set_TextMatrix(3, 19, Val(txttax.Text))
        frmmain.msfg1.set_TextMatrix(3, 20, Val(txtinterest.Text))

        ' Exactly one of columns 13 and 14 gets an "X". Column 13 is marked when row 0 column 14
        ' reads "DOMESTIC COMPANY", ignoring case and spaces, and column 14 is marked otherwise.
        If UCase(Trim(frmmain.msfg1.get_TextMatrix(0, 14))) = "DOMESTIC COMPANY" Then
            frmmain.msfg1.set_TextMatrix(3, 13, "X")
            frmmain.msfg1.set_TextMatrix(3, 14, "")
        Else
            frmmain.msfg1.set_TextMatrix(3, 13, "")
            frmmain.msfg1.set_TextMatrix(3, 14, "X")
        End If
        frmmain.msfg1.set_TextMatrix(3, 5, cmbastyear.Text)
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & "challantogrid", False, True)
    End Sub
    Private Sub frmchallan0021_Resize(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
        On Error GoTo ErrHandler
        If Isfrmchallan0021Load = 0 Then Exit Sub
        If IsInitializing Then Exit Sub
        ' The resizing flag stops re-entry while resolutionsetings and the size changes below raise
        ' Resize again.
        If resizing Then Exit Sub
        resizing = True
        Dim r As Rectangle
        Dim aspectRatio As Integer
        r = Screen.PrimaryScreen.Bounds
        ' Converts the screen width to twips and back, which gives the width in pixels. Example:
        ' 1920 pixels at 15 twips per pixel is 28800 \ 15 = 1920, so layout scaling runs. A
        ' 640-pixel-wide screen skips it.
        aspectRatio = VB6.PixelsToTwipsX(r.Width) \ VB6.TwipsPerPixelX
        If aspectRatio <> 640 Then
            Call resolutionsetings("FrmChallan0021", Me, False)
        End If
        ' The detail frame and its border shape always fill the whole client area after scaling.
        fradetail.Width = Me.ClientRectangle.Width
        fradetail.Height = Me.ClientRectangle.Height
        Shape1.Height = fradetail.Height
        Shape1.Width = fradetail.Width
        resizing = False
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "frmchallan0021_Unload", False, True) 'append err to msg file

    End Sub

    ''' <summary>
    ''' Saves the form's final values into msfg1 and refreshes the main form from that grid, so
    ''' edits survive closing.
    ''' </summary>
    Private Sub frmchallan0021_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error GoTo ErrHandler
        Isfrmchallan0021Load = 0
        Unset_loadedformslist(Me.Name)
        Call challantogrid()
        Call gridtoform(frmmain, frmmain.msfg1)
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "frmchallan0021_Unload", False, True) 'append err to msg file
    End Sub
    Private Sub picselfasttaxhelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles picselfasttaxhelp.Click
        On Error GoTo ErrHandler
        Dim mypath As String

        ' Opens the help viewer under the program folder's ST Help directory, with the topic taken
        ' from the global constant Splselfassessmenttax_Help.
        mypath = curdir1 & "\ST Help\WinHelp.exe"

        Call CheckAndShell(mypath, GetGlobalConstantValue("Splselfassessmenttax_Help", ""), False, AppWinStyle.NormalFocus, -1, "")

        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "picselfasttaxhelp_Click", False, True)
    End Sub
    ''' <summary>
    ''' Enter moves focus on from the cheque date field just as it does in the combo boxes.
    ''' </summary>
    Private Sub txtdated_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtdated.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        On Error GoTo ErrHandler
        If KeyAscii = System.Windows.Forms.Keys.Return Then
            Call SendKeysNew("{tab}", False)
        End If
        GoTo optErrHandler
ErrHandler:
        Call msglog(Err.Description & Space(10) & "txtdated_KeyPress", False, True)
optErrHandler:
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
End Class
