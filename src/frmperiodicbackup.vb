Option Strict Off
Option Explicit On

''' <summary>
''' The periodic backup window. showperiod tells what it is opened for: 1 asks whether to take
''' the external backup now (Yes leaves showperiod at 3); 2 asks for the backup folder and hands
''' it back in MDIItax.msfg_bkup cell (0,0), empty when cancelled; any other value edits the data
''' path's backup folder and how often the backup is taken (daily, weekly, monthly).
''' </summary>
Friend Class frmperiodicbackup
    Inherits System.Windows.Forms.Form

    Private lblMsg As New Label With {.AutoSize = False, .Left = 12, .Top = 12, .Width = 380, .Height = 40}
    Private txtPath As New TextBox With {.Left = 12, .Top = 58, .Width = 300}
    Private WithEvents cmdBrowse As New Button With {.Text = "&Browse...", .Left = 318, .Top = 56, .Width = 74}
    Private cmbFreq As New ComboBox With {.Left = 12, .Top = 90, .Width = 150, .DropDownStyle = ComboBoxStyle.DropDownList}
    Private WithEvents cmdOK As New Button With {.Text = "&OK", .Left = 236, .Top = 126, .Width = 74}
    Private WithEvents cmdCancel As New Button With {.Text = "&Cancel", .Left = 318, .Top = 126, .Width = 74}

    Public Sub New()
        Text = "Periodic Backup"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New System.Drawing.Size(404, 160)
        cmbFreq.Items.AddRange(New Object() {"Daily", "Weekly", "Monthly"})
        Controls.AddRange(New Control() {lblMsg, txtPath, cmdBrowse, cmbFreq, cmdOK, cmdCancel})
        AcceptButton = cmdOK
        CancelButton = cmdCancel
    End Sub

    Private Sub frmperiodicbackup_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error GoTo ErrHandler
        Dim path As String = "", freq As String = ""
        Call set_loadedformslist(Me.Name)
        If showperiod = 1 Then
            lblMsg.Text = "It is time to take the external backup of your data. Do you want to take it now?"
            cmdOK.Text = "&Yes"
            cmdCancel.Text = "&No"
            txtPath.Visible = False : cmdBrowse.Visible = False : cmbFreq.Visible = False
        Else
            GetCompInfoFromGrid(MDIItax.Msfg_ServerSetting, "PeriodicBackupPath", path, "", Nothing)
            txtPath.Text = retutnbackUpPath(path)
            GetCompInfoFromGrid(MDIItax.Msfg_ServerSetting, "PeriodicBackupFreq", freq, "", Nothing)
            If InStr(1, freq, ",") > 0 Then freq = Mid(freq, 1, InStr(1, freq, ",") - 1)
            cmbFreq.SelectedIndex = IIf(Val(freq) >= 1 And Val(freq) <= 3, Val(freq) - 1, 1)
            If showperiod = 2 Then
                lblMsg.Text = "Select the folder in which the periodic backup of your data is to be kept."
                cmbFreq.Visible = False
            Else
                lblMsg.Text = "Folder for the periodic backup of your data, and how often it is taken."
            End If
        End If
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "frmperiodicbackup_Load", False, True)
    End Sub

    Private Sub frmperiodicbackup_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        Unset_loadedformslist(Me.Name)
    End Sub

    Private Sub cmdBrowse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click
        Using dlg As New FolderBrowserDialog
            dlg.SelectedPath = txtPath.Text
            If dlg.ShowDialog(Me) = DialogResult.OK Then txtPath.Text = dlg.SelectedPath
        End Using
    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        On Error GoTo ErrHandler
        If showperiod = 1 Then
            showperiod = 3
        ElseIf Trim(txtPath.Text) = "" Then
            MsgBoxvb6("Please select the backup folder.", MsgBoxStyle.Information, ProductTitle)
            Exit Sub
        ElseIf showperiod = 2 Then
            If MDIItax.msfg_bkup.Rows < 1 Then MDIItax.msfg_bkup.Rows = 1
            MDIItax.msfg_bkup.TextMatrix(0, 0) = Trim(txtPath.Text)
        Else
            SaveCompInfoToGrid(MDIItax.Msfg_ServerSetting, "PeriodicBackupPath", Trim(txtPath.Text), "", Nothing, False, False, False)
            SaveCompInfoToGrid(MDIItax.Msfg_ServerSetting, "PeriodicBackupFreq", CStr(cmbFreq.SelectedIndex + 1), "", Nothing, False, False, False)
        End If
        Close()
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "frmperiodicbackup_cmdOK_Click", False, True)
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        On Error Resume Next
        If showperiod = 2 Then
            If MDIItax.msfg_bkup.Rows < 1 Then MDIItax.msfg_bkup.Rows = 1
            MDIItax.msfg_bkup.TextMatrix(0, 0) = ""
        End If
        Close()
    End Sub

End Class
