' A dialog that links the program to an Excel workbook path and sheet name, which it stores in the
' shared xlpath and sheetname values. Loading copies those values into the text box and combo, and
' set_list opens the workbook through COM to list its sheets plus an "All Sheets" entry. OK, Enter
' and F12 validate the path and write both values back before closing; Delete and Ctrl+Delete
' clear the link through the same OK path. The shared IsfrmexcelpathLoad flag is set on load and
' reset on close, so setup runs once per opening.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class frmexcelpath
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Emptying the path makes Cmdok_Click take its empty-text branch, which stores an empty xlpath
    ''' and closes the form.
    ''' </summary>
    Private Sub cmddelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmddelete.Click
        On Error GoTo errHandler

        txtpath.Text = ""
        Call Cmdok_Click(cmdok, New System.EventArgs())
        Exit Sub

errHandler:
        ' As in every handler here, the error text is the error description padded with ten spaces
        ' and followed by the procedure name, then passed to msglog.
        Dim errstr As String = Err.Description & Space(10) & "cmddelete_Click"
        msglog(errstr, False, True)
    End Sub

    ''' <summary>
    ''' Refills the sheet combo from the workbook at file_path and selects the sheet named st, the
    ''' first sheet when st is empty, or "All Sheets".
    ''' </summary>
    Private Sub set_list(ByRef file_path As String, Optional ByRef st As String = "")
        On Error GoTo errHandler
        Dim i As Integer, rb As String
        Dim oExec As Object
        Dim file_exists As Boolean
        Dim file_name As String

        ' The combo is cleared before the blank-path exit, so an empty path leaves an empty sheet
        ' list.
        cmbsheetnu.Items.Clear()
        cmbsheetnu.ResetText()


        If Trim(file_path) = "" Then
            Exit Sub
        End If

        ' The folder check reads the text box rather than file_path. The folder part here keeps
        ' its trailing backslash, unlike in Cmdok_Click.
        If InStr(1, txtpath.Text, "\") > 0 Then
            rb = Mid(txtpath.Text, 1, InStrRev(txtpath.Text, "\"))
            file_exists = False
            file_name = Mid(txtpath.Text, InStrRev(txtpath.Text, "\") + 1)

            If Not check_folder_create_if_not(rb, file_exists, file_name) Then
                Exit Sub
            End If
        End If

        ' OK stays disabled while the workbook is open. Both the success path and the handler
        ' enable it again.
        cmdok.Enabled = False

        ' GetObject with a file path binds to that workbook through COM, in a running Excel or a
        ' new hidden instance.
        oExec = GetObject(Trim(file_path))

        For i = 1 To oExec.Sheets.count
            cmbsheetnu.Items.Add(oExec.Sheets(i).Name)

            ' With no requested sheet, the first item is reselected on each pass, so the first
            ' sheet ends up shown.
            If st = "" Then
                cmbsheetnu.Text = cmbsheetnu.Items(0)
            Else
                ' Items(i - 1) is the sheet just added, because the COM Sheets collection counts
                ' from 1 and the combo counts from 0. For example, with sheets "A" and "B" and st
                ' = "B", the list becomes A, B, All Sheets and "B" is shown.
                If st = cmbsheetnu.Items(i - 1) Then
                    cmbsheetnu.Text = cmbsheetnu.Items(i - 1)
                End If
            End If
        Next


        ' "All Sheets" is always added after the real sheet names, so a workbook with n sheets
        ' gives n + 1 items.
        cmbsheetnu.Items.Add("All Sheets")

        If st = "All Sheets" Then
            cmbsheetnu.Text = "All Sheets"
        End If

        cmdok.Enabled = True

        ' A workbook opened in a hidden Excel is closed and released on success as well as in the
        ' handler.
        release_book(oExec)

        Exit Sub

errHandler:
        cmdok.Enabled = True
        release_book(oExec)

        Dim errstr As String = Err.Description & Space(10) & "set_list"
        msglog(errstr, False, True)
    End Sub

    ' Closes a workbook that was opened in a hidden Excel instance and releases the references.
    Private Sub release_book(ByRef book As Object)
        Try
            If book Is Nothing Then Exit Sub
            Dim app As Object = book.Application
            ' Only an invisible Excel is closed without saving, and it quits once it has no
            ' workbooks left. A workbook in a visible Excel stays open, and only its references
            ' are released.
            If Not app.Visible Then
                book.Close(False)
                If app.Workbooks.Count = 0 Then app.Quit()
            End If
            System.Runtime.InteropServices.Marshal.ReleaseComObject(app)
            System.Runtime.InteropServices.Marshal.ReleaseComObject(book)
        Catch
        End Try
        book = Nothing
    End Sub

    ''' <summary>
    ''' Stores the path and sheet and closes the form, or shows message "123" and keeps the form
    ''' open when the path fails validation.
    ''' </summary>
    Private Sub Cmdok_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdok.Click
        On Error GoTo errHandler

        txtpath.Text = Trim(txtpath.Text)

        ' An empty path is accepted and clears the link. The sheet name still defaults to "Sheet1"
        ' when the combo is empty.
        If txtpath.Text = "" Then
            xlpath = Trim(txtpath.Text)
            sheetname = cmbsheetnu.Text

            If sheetname = "" Then
                sheetname = "Sheet1"
            End If

            setflags_forfile_edit(False)

            If Not Me.IsHandleCreated Then Me.Select()
            Me.Close()
            Exit Sub
        End If

        If InStr(1, txtpath.Text, "\") > 0 Then
            ' The folder is taken without its trailing backslash. For example, "C:\data\book.xls"
            ' gives "C:\data" and the file name "book.xls".
            Dim rb As String = Mid(txtpath.Text, 1, InStrRev(txtpath.Text, "\") - 1)
            Dim file_exists As Boolean = False
            Dim file_name As String = Mid(txtpath.Text, InStrRev(txtpath.Text, "\") + 1)

            If Not check_folder_create_if_not(rb, file_exists, file_name) Then
                MsgWelrezo("123", "", "", "")

                txtpath.Focus()
                txtpath.SelectionLength = 0
                Exit Sub
            End If

            xlpath = txtpath.Text

            sheetname = cmbsheetnu.Text

            If sheetname = "" Then
                sheetname = "Sheet1"
            End If

            setflags_forfile_edit(False)

            If Not Me.IsHandleCreated Then Me.Select()

            Me.Close()
        Else
            MsgWelrezo("123", "", "", "")

            txtpath.Focus()
            txtpath.SelectionLength = 0
            Exit Sub
        End If

        Exit Sub
errHandler:
        Dim errstr As String = Err.Description & Space(10) & "cmdok"
        msglog(errstr, False, True)
    End Sub

    ''' <summary>
    ''' The stored path is cleared only when no sheet is shown. Otherwise the earlier xlpath and
    ''' sheetname are kept unchanged.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdcancel.Click
        On Error GoTo errHandler

        If cmbsheetnu.Text = "" Then
            xlpath = ""
            setflags_forfile_edit(False)
        End If

        If Not Me.IsHandleCreated Then Me.Select()

        Me.Close()
        Exit Sub
errHandler:
        Dim errstr As String = Err.Description & Space(10) & "cmdcancel"
        msglog(errstr, False, True)
    End Sub

    Private Sub frmexcelpath_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim KeyCode As Integer = eventArgs.KeyCode
        ' Windows Forms keeps Shift, Control and Alt at &H10000, &H20000 and &H40000 in KeyData,
        ' so integer division gives 1, 2 and 4. For example, Ctrl+Delete gives 2, the value tested
        ' below.
        Dim Shift As Integer = eventArgs.KeyData \ &H10000
        On Error GoTo errHandler
        'F4
        If KeyCode = System.Windows.Forms.Keys.F4 And Shift = 0 Then
            Call lblsourse1_Click(lblsourse1, New System.EventArgs())
            'F12
        ElseIf KeyCode = System.Windows.Forms.Keys.F12 Then
            Call Cmdok_Click(cmdok, New System.EventArgs())
            Dim st As String = "frmexcelpath"
            Dim c As String = ""

            ' If OK closed the form, KeyCode is set to 0 so the key is marked handled below.
            If Not IsFormLoaded(st, c) Then
                KeyCode = 0

            End If
            'ctrl + del
        ElseIf KeyCode = System.Windows.Forms.Keys.Delete And Shift = 2 Then
            Call cmddelete_Click(cmddelete, New System.EventArgs())
        End If

        If KeyCode = 0 Then
            eventArgs.Handled = True
        End If
        Exit Sub
errHandler:
        Dim errstr As String = Err.Description & Space(10) & "frmexcelpath_KeyDown"
        msglog(errstr, False, True)
    End Sub

    Private Sub frmexcelpath_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        On Error GoTo errHandler

        ' Keys.Escape is 27, the same code as the Esc character, so it can be compared with
        ' KeyAscii.
        If KeyAscii = System.Windows.Forms.Keys.Escape Then
            If Not Me.IsHandleCreated Then Me.Select()
            Me.Close()
        End If

        GoTo EventExitSub
errHandler:
        Dim errstr As String = Err.Description & Space(10) & "frmexcelpath_KeyPress"
        msglog(errstr, False, True)
EventExitSub:
        ' The label is reached on both the normal and the error path, so the character is always
        ' written back.
        eventArgs.KeyChar = Chr(KeyAscii)

        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Exposed as Public, so setup can also be started through form_load_manual directly.
    ''' </summary>
    Public Sub frmexcelpath_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error GoTo errHandler
        form_load_manual()
        Exit Sub
errHandler:
        Dim errstring As String = Err.Description & Space(10) & "frmexcelpath_load"
        msglog(errstring, False, True)
    End Sub

    Private Sub lblsourse1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblsourse1.Click
        On Error GoTo errHandler

        ' Only existing .xls files can be chosen. The sheet list is rebuilt from the chosen file
        ' with no sheet requested, so its first sheet is selected.
        CommonDialog1Open.Filter = ("*.xls|*.xls")
        CommonDialog1Open.ShowReadOnly = False
        CommonDialog1Open.CheckFileExists = True
        CommonDialog1Open.CheckPathExists = True
        CommonDialog1Open.RestoreDirectory = False
        If CommonDialog1Open.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub

        If Trim(CommonDialog1Open.FileName) <> "" Then
            txtpath.Text = CommonDialog1Open.FileName

            ' The parentheses pass a copy of the text, so set_list's ByRef parameter cannot write
            ' back to the text box.
            Call set_list((txtpath.Text), "")
        End If

        Exit Sub
errHandler:
        Dim errstring As String = Err.Description & Space(10) & "lblsourse1_click"
        msglog(errstring, False, True)
    End Sub

    Private Sub txtpath_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtpath.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        On Error GoTo errHandler

        ' Keys.Return is 13, the Enter character, so Enter in the path box acts like OK.
        If KeyAscii = System.Windows.Forms.Keys.Return Then
            Call Cmdok_Click(cmdok, New System.EventArgs())
        End If

        GoTo EventExitSub
errHandler:
        Dim errStr As String = Err.Description & Space(10) & "txtpath_KeyPress"

        msglog(errStr, False, True)
EventExitSub:
        eventArgs.KeyChar = Chr(KeyAscii)

        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub frmexcelpath_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error GoTo errHandler
        ' Resetting the flag lets the next opening of the form run the full setup again.
        IsfrmexcelpathLoad = 0
        Unset_loadedformslist(Me.Name)
        Exit Sub
errHandler:
        Dim str As String = Err.Description & Space(10) & "frmexcelpath_Unload"

        msglog(str, False, True)
    End Sub


    Public Function FormComponents() As System.ComponentModel.ComponentCollection
        FormComponents = components.Components
    End Function

    'Loads form with default settings
    Public Sub form_load_manual()
        On Error GoTo errHandler

        set_loadedformslist(Me.Name)

        If IsfrmexcelpathLoad = 1 Then Exit Sub
        IsfrmexcelpathLoad = 1

        Me.txtpath.AutoSize = False
        ' At 96 DPI there are 15 twips per pixel, so 360 twips is a 24-pixel-high box.
        txtpath.Height = VB6.TwipsToPixelsY(360)

        Me.BackColor = System.Drawing.ColorTranslator.FromOle(form2dcolorin)
        Me.cmdok.BackColor = System.Drawing.ColorTranslator.FromOle(form2dcolorin)
        Me.cmdcancel.BackColor = System.Drawing.ColorTranslator.FromOle(form2dcolorin)
        Me.cmddelete.BackColor = System.Drawing.ColorTranslator.FromOle(form2dcolorin)
        Me.Label1.BackColor = System.Drawing.ColorTranslator.FromOle(form2dcolorin)
        Me.lblsourse1.BackColor = System.Drawing.ColorTranslator.FromOle(form2dcolorin)

        ' The form is placed 3000 twips below and to the right of frmmain, and CenterToScreen
        ' later moves it again.
        Me.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(frmmain.Top) + 3000)
        Me.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(frmmain.Left) + 3000)

        txtpath.Text = xlpath

        ' The saved sheet name is passed so the combo reopens with that sheet selected when it
        ' still exists in the workbook.
        set_list((txtpath.Text), sheetname)

        lblmsg.Text = "Here, specify the path of excel file for connecting data from excel to this source. " & _
                        "In excel file, specify the following values in 'comment'.( For writing comment, click the cell, " & _
                        "right click and click 'Insert comment' and write comments without quotes(' '))." & vbCrLf & vbCrLf & _
                        "Net profit - 'P'," & vbCrLf & _
                        "Net loss   - 'L'," & vbCrLf & _
                        "Additions  Particulars - 'A1' or 'A2' and so on," & vbCrLf & _
                        "Additions  Amount - 'B1' or 'B2' and so on." & vbCrLf & _
                        "Deletions  Particulars - 'C1' or 'C2' and so on," & vbCrLf & _
                        "Deletions  Amount - 'D1' or 'D2' and so on." & vbCrLf & vbCrLf & _
                        "Now, if you click the excell updation icon in Menu Bar or 'Ctrl + U', excell values will be updated to the computation table."


        Me.CenterToScreen()
        ' The icon is loaded from the icons folder under curdir1. A missing file raises an error
        ' that goes to the handler.
        Me.Icon = New System.Drawing.Icon(curdir1 & "\icons\ico7ico.ico")
        Exit Sub
errHandler:
        Dim str As String = Err.Description & Space(10) & "frmupdateexcel_form_load_manual"
        msglog(str, False, True)
    End Sub

    Private Sub cmbsheetnu_MouseWheel(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmbsheetnu.MouseWheel
        Try
            ' Wheel handling is passed to the shared cmb_mousewheel_event helper.
            cmb_mousewheel_event(cmbsheetnu, sender, e)
        Catch ex As Exception
            Dim errstr As String = Err.Description & Space(10) & "cmbsheetnu_MouseWheel"
            msglog(errstr, False, True)
        End Try
    End Sub
End Class
