' Lets the user pick an Excel workbook and hands its path back to the caller, either through the
' clipboard or through the shared string frmExcelImport_closedfor. The caller sets Me.Tag before
' showing the form. Two fixed tag values select the clipboard route. A pipe-separated tag supplies
' a label, a form name, a row and an overwrite flag for the string route. Browse fills the path
' box, Continue checks the path and closes the form, and Cancel closes without setting a result.
Option Strict Off
Option Explicit On
'The frmExcelImport is used for getting the Path of the ExcelImport file and returning it to the calling form.

Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class frmExcelImport
    Inherits System.Windows.Forms.Form
    'Puts the Browse dialog box for the user to select a file.
    Private Sub cmdbrowse_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmdbrowse.Click
        On Error GoTo Err_Handler

        With Me.CommonDialog1Open
            .Filter = "Excel (*.xls;*.xlsx;*.xlsm)|*.xls;*.xlsx;*.xlsm"
            .ShowReadOnly = False
            .CheckFileExists = True
            .CheckPathExists = True
            .RestoreDirectory = False
        End With

        ' Errors raised by the dialog itself are ignored here, and Cancel leaves the current path
        ' untouched.
        On Error Resume Next
        Select Case Me.CommonDialog1Open.ShowDialog
            Case Windows.Forms.DialogResult.Cancel
            Case Else
                txtfilepath.Text = CommonDialog1Open.FileName
        End Select
        On Error GoTo Err_Handler


        Exit Sub
Err_Handler:
        msglog(Err.Description & Space(10) & "cmdbrowse_Click", False, True)
    End Sub
    Private Sub cmdCancel_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmdcancel.Click
        On Error GoTo Err_Handler
        'This is used to refresh
        If Me.IsHandleCreated = False Then Me.Select()
        Me.Close()

        Exit Sub
Err_Handler:
        msglog(Err.Description & Space(10) & "cmdCancel_Click", False, True)
    End Sub
    Private Sub cmdcontinue_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmdcontinue.Click
        On Error GoTo Err_Handler

        Dim fso As New Scripting.FileSystemObject
        Dim frm_name As String = ""
        Dim str_tmp As String = ""
        Dim FilePath As String
        Dim flgOverwrite As Boolean
        Dim sRow As Integer
        Dim TempGrdGSTNArr As Integer
        ' The button stays disabled until the form closes; each exit that keeps the form open, and
        ' the error handler, turn it back on so the user can try again.
        cmdcontinue.Enabled = False
        FilePath = Trim(txtfilepath.Text)

        ' Empty and missing paths are rejected before any result is produced, so a caller only
        ' receives a path that existed when it was checked.
        If FilePath = "" Then
            Call MsgWelrezo("124", "", "", "")
            cmdcontinue.Enabled = True
            Exit Sub
        End If

        If Not fso.FileExists(FilePath) Then
            Call MsgWelrezo("125", "", "", "")
            cmdcontinue.Enabled = True
            Exit Sub
        End If
        If Me.Tag = "ITR_BSPL_XLIMPORT" Then
            ' The path is wrapped in ±XLPATH± markers, and this tag also appends a COPYALL marker
            ' set to YES; if the clipboard write fails, the form stays open.
            If CommonObj.SetClipboardText("±XLPATH±" & FilePath & "±XLPATH±±COPYALL±YES±COPYALL±") = False Then
                cmdcontinue.Enabled = True
                Exit Sub
            End If
            fso = Nothing
            If Me.IsHandleCreated = False Then Me.Select()
            Me.Close()
            Exit Sub
        ElseIf Me.Tag = "MORE_DETAILS_IMPORT_FILE" Then
            If CommonObj.SetClipboardText("±XLPATH±" & FilePath & "±XLPATH±") = False Then
                cmdcontinue.Enabled = True
                Exit Sub
            End If
            fso = Nothing
            If Me.IsHandleCreated = False Then Me.Select()
            Me.Close()
            Exit Sub
        End If

        ' Example: the tag "imp|frmA|5|OVERWRITE" gives str_tmp "IMP" and frm_name "frmA", and
        ' leaves "5|OVERWRITE". The text after its pipe sets flgOverwrite, and Val of the text
        ' before it gives sRow 5. A tag with fewer pipes passes Mid a negative length, which
        ' raises an error and jumps to Err_Handler.
        If InStr(1, Me.Tag, "|") > 0 Then
            str_tmp = UCase(Trim(Mid(Me.Tag, 1, InStr(1, Me.Tag, "|") - 1)))
            Me.Tag = Mid(Me.Tag, InStr(1, Me.Tag, "|") + 1)
            frm_name = Mid(Me.Tag, 1, InStr(1, Me.Tag, "|") - 1)
            Me.Tag = Mid(Me.Tag, InStr(1, Me.Tag, "|") + 1)

            If UCase(Trim(Mid(Me.Tag, InStr(1, Me.Tag, "|") + 1))) = "OVERWRITE" Then
                flgOverwrite = True
            End If
            sRow = Val(Trim(Mid(Me.Tag, 1, InStr(1, Me.Tag, "|") - 1)))
        End If

        ' Tag is emptied once parsed. The result string packs each value as #name$value| for the
        ' caller to read after the form closes.
        Me.Tag = ""
        frmExcelImport_closedfor = "#Closedfor$1|#frm_name$" & frm_name & "|#ExcelPath$" & FilePath & "|#flgOverwrite$" & flgOverwrite & "|#sRow$" & sRow & "|#TempGrdGSTNArr$" & TempGrdGSTNArr & "|#str_tmp$" & str_tmp & "|"

        If Me.IsHandleCreated = False Then Me.Select()
        Me.Close()

        Exit Sub
Err_Handler:
        cmdcontinue.Enabled = True
        msglog(Err.Description & Space(10) & "cmdContinue_Click", False, True)
    End Sub
    Private Sub txtFilePath_TextChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles txtfilepath.TextChanged
        On Error GoTo Err_Handler

        If IsInitializing = True Then Exit Sub
        ' Removes ±XLPATH± markers so that pasted clipboard text leaves a plain path; this is
        ' skipped while the form is initializing.
        txtfilepath.Text = Replace(txtfilepath.Text, "±XLPATH±", "")
        Exit Sub
Err_Handler:

        msglog(Err.Description & Space(10) & "txtFilePath_Change", False, True)
    End Sub

    Public Function FormComponents() As System.ComponentModel.ComponentCollection
        FormComponents = components.Components
    End Function
    Private Sub frmExcelImport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The shared result is cleared on each load, so closing without Continue leaves it
            ' empty.
            frmExcelImport_closedfor = ""
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "frmExcelImport_Load", False, True)
        End Try
    End Sub
End Class
