Option Strict Off
Option Explicit On
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class frmSal1
    Inherits System.Windows.Forms.Form

    ' Columns of a sub-window row that ExportGridDesign reads: the validation codes (a heading row
    ' has "-" there and in its category), the category, which also groups the rows of one entry,
    ' the row kind ("0" an entry row) and the column controls ("\P" a pick list).
    Private Const FormatsRowProp As Integer = 15
    Private Const catRowProp As Integer = 14
    Private Const groupnoRowProp As Integer = 14
    Private Const fieldtypeRowProp As Integer = 9
    Private Const COLPROPERTIES As Integer = 10
    ' Entry rows the Excel design gives each group; the user drags them down for more (instruction 2).
    Private Const no_of_instructions As Integer = 1

    ''' <summary>
    ''' Readies the sub-window once its grid is filled: loads the window when it was not shown,
    ''' reads the scroll kind (cell 0,10), the fixed column and row (cell 0,19 "\col\row") and the
    ''' number of columns (cell 0,31), sets the combo pictures and shown rows, opens the editor on
    ''' the first input cell and places the error list when one is being worked through.
    ''' extra_detls, when given, is added to the caption.
    ''' </summary>
    Public Sub form_activate_event(Optional ByVal extra_detls As String = "")
        On Error GoTo ErrHandler
        Dim s As String
        If IsFrmSalLoad = 0 Then form_load_manual()
        If ay_First_part >= 2015 Then swLoading = 1
        no_rwcl_chg = 1
        If Trim(extra_detls) <> "" Then lblCaption.Text = Trim(lblCaption.Text) & " - " & Trim(extra_detls)
        s = UCase(msfg1.get_TextMatrix(0, 10))
        If InStr(1, s, "W") > 0 Then
            scrolltype = "W"
        ElseIf InStr(1, s, "R") > 0 Then
            scrolltype = "R"
        ElseIf InStr(1, s, "B") > 0 Then
            scrolltype = "B"
        Else
            scrolltype = ""
        End If
        s = msfg1.get_TextMatrix(0, 19)
        lfcol = 0 : tprow = 0
        If InStr(2, s, "\") > 0 Then
            lfcol = CInt(Val(Mid(s, 2, InStr(2, s, "\") - 2)))
            tprow = CInt(Val(Mid(s, InStrRev(s, "\") + 1)))
            If tprow > 0 Then tprow = tprow - 1
        End If
        s = Trim(msfg1.get_TextMatrix(0, 31))
        If InStr(1, s, "\") > 0 Then totalsubwindowcolumns = CInt(Val(Mid(s, 1, InStr(1, s, "\") - 1)))
        setcombopic(msfg1)
        showrowswhilefromulaprocess(msfg1, 0, msfg1.Rows - 1)
        msfg1.TopRow = 0
        msfg1.LeftCol = 0
        no_rwcl_chg = 0
        rowsel = 0 : colsel = 0
        traverseflag = True
        pastecheck = "" : pastestr = ""
        If Me.Visible Then nextinputbox(msfg1, txtinput, rowsel, colsel, False, False, False)
        If xml_err_view = 1 Then
            formActivate_forErrorWindow(frmmain.msfgxml)
        ElseIf xml_err_view = 16 Then
            formActivate_forErrorWindow(frmmain.msfgWarning)
        End If
        ' From now on a resize puts back the size kept by the first layout.
        If frmSal_size <> "" Then frmsal1_already_activated = 1
        setPosof_all_icons()
        If ay_First_part >= 2015 Then swLoading = 0
        Exit Sub
ErrHandler:
        no_rwcl_chg = 0
        If ay_First_part >= 2015 Then swLoading = 0
        msglog(Err.Description & Space(10) & "form_activate_event", False, True)
    End Sub

    ''' <summary>
    ''' The editor opens right-aligned; for a text column it is aligned left so that the letters
    ''' being typed stay in view.
    ''' </summary>
    Private Sub rettainlettervisibilityinsaltxtbox()
        txtinput.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        txtinput.SelectionStart = Len(txtinput.Text)
    End Sub

    ''' <summary>
    ''' A cell text wider than its cell: the editor is widened to the text (plus 240 twips), as far
    ''' as the window's right edge less 600 twips.
    ''' </summary>
    Private Sub modifyentryincaseofprop(ByVal msfg As AxwingridCAERPV1.Axwingrid, ByVal txtinput As System.Windows.Forms.TextBox)
        On Error GoTo ErrHandler
        Dim w As Single
        w = txtsettings(Trim(msfg.Text), pictooltip, False, True) + 240
        w = Math.Min(w, VB6.PixelsToTwipsX(Me.Width) - VB6.PixelsToTwipsX(txtinput.Left) - 600)
        If w > VB6.PixelsToTwipsX(txtinput.Width) Then txtinput.Width = VB6.TwipsToPixelsX(w)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "modifyentryincaseofprop", False, True)
    End Sub

    ' The list's and the editor's own events, relayed with their flags off.
    Private Sub lstsalaryitems_KeyPressRelay(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles lstsalaryitems.KeyPress
        lstsalaryitems_KeyPress(eventSender, eventArgs, False)
    End Sub

    Private Sub txtinput_LeaveRelay(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtinput.Leave
        txtinput_Leave(eventSender, eventArgs, False, False)
    End Sub
End Class
