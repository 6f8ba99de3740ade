' Builds the Settings dialog around an options grid and runs its start-up checks. Load calls
' form_load_manual and then sets frmSettings_loadcompleted to 1. The first Activated event
' consumes that flag, and the Tag "ACTIVATED" stops the checks from running a second time. On
' activation the form closes itself if no option row from row 3 down is visible; otherwise it may
' offer a choice between the 'All files' and 'Saved in the file' columns. Helpers copy visible
' grid rows, sync stored database file paths with the open connection, and hide grid rows.
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility

Imports System.Linq
Imports System.Collections.Generic
Imports ADODB

Partial Friend Class frmSettings
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSettings))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ShapeContainer1 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer
        Me.Line1 = New Microsoft.VisualBasic.PowerPacks.LineShape
        Me.Line2 = New Microsoft.VisualBasic.PowerPacks.LineShape
        Me.Line3 = New Microsoft.VisualBasic.PowerPacks.LineShape
        Me.Line4 = New Microsoft.VisualBasic.PowerPacks.LineShape
        Me._PicUserBtns_0 = New System.Windows.Forms.Button
        Me.timeruserbtns = New System.Windows.Forms.Timer(Me.components)
        Me._PicUserBtns_1 = New System.Windows.Forms.Button
        Me.fraPBar = New System.Windows.Forms.Panel
        Me.pBar = New System.Windows.Forms.ProgressBar
        Me.lblPBar = New System.Windows.Forms.Label
        Me.pictooltip = New System.Windows.Forms.PictureBox
        Me.lbltooltip = New System.Windows.Forms.Label
        Me.txtoptInput = New System.Windows.Forms.TextBox
        Me.lstOpts = New WinListBox
        Me.MsfgOptionsGrid = New AxwingridCAERPV1.Axwingrid
        Me.msfgtemp = New AxwingridCAERPV1.Axwingrid
        Me.lblnote = New System.Windows.Forms.Label
        Me.PicUserBtns = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
        Me.fraPBar.SuspendLayout()
        CType(Me.pictooltip, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MsfgOptionsGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.msfgtemp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicUserBtns, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ShapeContainer1
        '
        Me.ShapeContainer1.Location = New System.Drawing.Point(0, 0)
        Me.ShapeContainer1.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer1.Name = "ShapeContainer1"
        Me.ShapeContainer1.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.Line1, Me.Line2, Me.Line3, Me.Line4})
        Me.ShapeContainer1.Size = New System.Drawing.Size(377, 68)
        Me.ShapeContainer1.TabIndex = 11
        Me.ShapeContainer1.TabStop = False
        '
        'Line1
        '
        Me.Line1.BorderColor = System.Drawing.SystemColors.WindowText
        Me.Line1.Name = "Line1"
        Me.Line1.X1 = 0
        Me.Line1.X2 = 377
        Me.Line1.Y1 = 0
        Me.Line1.Y2 = 0
        '
        'Line2
        '
        Me.Line2.BorderColor = System.Drawing.SystemColors.WindowText
        Me.Line2.Name = "Line2"
        Me.Line2.X1 = 376
        Me.Line2.X2 = 376
        Me.Line2.Y1 = 0
        Me.Line2.Y2 = 73
        '
        'Line3
        '
        Me.Line3.BorderColor = System.Drawing.SystemColors.WindowText
        Me.Line3.Name = "Line3"
        Me.Line3.X1 = 0
        Me.Line3.X2 = 0
        Me.Line3.Y1 = 0
        Me.Line3.Y2 = 73
        '
        'Line4
        '
        Me.Line4.BorderColor = System.Drawing.SystemColors.WindowText
        Me.Line4.Name = "Line4"
        Me.Line4.X1 = 0
        Me.Line4.X2 = 377
        Me.Line4.Y1 = 72
        Me.Line4.Y2 = 72
        '
        '_PicUserBtns_0
        '
        Me._PicUserBtns_0.BackColor = System.Drawing.SystemColors.Control
        Me._PicUserBtns_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._PicUserBtns_0.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me._PicUserBtns_0.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._PicUserBtns_0.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._PicUserBtns_0.ForeColor = System.Drawing.Color.Black
        Me.PicUserBtns.SetIndex(Me._PicUserBtns_0, CType(0, Short))
        Me._PicUserBtns_0.Location = New System.Drawing.Point(272, 424)
        Me._PicUserBtns_0.Name = "_PicUserBtns_0"
        Me._PicUserBtns_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._PicUserBtns_0.Size = New System.Drawing.Size(73, 29)
        Me._PicUserBtns_0.TabIndex = 1
        Me._PicUserBtns_0.Tag = "OK"
        Me._PicUserBtns_0.UseVisualStyleBackColor = False
        '
        'timeruserbtns
        '
        Me.timeruserbtns.Interval = 10
        '
        '_PicUserBtns_1
        '
        Me._PicUserBtns_1.BackColor = System.Drawing.SystemColors.Control
        Me._PicUserBtns_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._PicUserBtns_1.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me._PicUserBtns_1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._PicUserBtns_1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._PicUserBtns_1.ForeColor = System.Drawing.Color.Black
        Me.PicUserBtns.SetIndex(Me._PicUserBtns_1, CType(1, Short))
        Me._PicUserBtns_1.Location = New System.Drawing.Point(384, 424)
        Me._PicUserBtns_1.Name = "_PicUserBtns_1"
        Me._PicUserBtns_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._PicUserBtns_1.Size = New System.Drawing.Size(82, 29)
        Me._PicUserBtns_1.TabIndex = 2
        Me._PicUserBtns_1.Tag = "Cancel"
        Me._PicUserBtns_1.UseVisualStyleBackColor = False
        '
        'fraPBar
        '
        Me.fraPBar.BackColor = System.Drawing.SystemColors.Control
        Me.fraPBar.Controls.Add(Me.pBar)
        Me.fraPBar.Controls.Add(Me.lblPBar)
        Me.fraPBar.Controls.Add(Me.ShapeContainer1)
        Me.fraPBar.Cursor = System.Windows.Forms.Cursors.Default
        Me.fraPBar.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraPBar.ForeColor = System.Drawing.SystemColors.WindowText
        Me.fraPBar.Location = New System.Drawing.Point(192, 141)
        Me.fraPBar.Name = "fraPBar"
        Me.fraPBar.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraPBar.Size = New System.Drawing.Size(377, 68)
        Me.fraPBar.TabIndex = 8
        Me.fraPBar.Visible = False
        '
        'pBar
        '
        Me.pBar.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.pBar.Location = New System.Drawing.Point(8, 45)
        Me.pBar.Name = "pBar"
        Me.pBar.Size = New System.Drawing.Size(361, 11)
        Me.pBar.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.pBar.TabIndex = 9
        '
        'lblPBar
        '
        Me.lblPBar.BackColor = System.Drawing.Color.Transparent
        Me.lblPBar.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPBar.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPBar.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblPBar.Location = New System.Drawing.Point(8, 15)
        Me.lblPBar.Name = "lblPBar"
        Me.lblPBar.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPBar.Size = New System.Drawing.Size(353, 16)
        Me.lblPBar.TabIndex = 10
        Me.lblPBar.Text = "Changing colour of the borders for all forms...please wait..."
        '
        'pictooltip
        '
        Me.pictooltip.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.pictooltip.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pictooltip.Cursor = System.Windows.Forms.Cursors.Default
        Me.pictooltip.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pictooltip.ForeColor = System.Drawing.SystemColors.WindowText
        Me.pictooltip.Location = New System.Drawing.Point(16, 386)
        Me.pictooltip.Name = "pictooltip"
        Me.pictooltip.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.pictooltip.Size = New System.Drawing.Size(134, 19)
        Me.pictooltip.TabIndex = 6
        Me.pictooltip.TabStop = False
        Me.pictooltip.Visible = False
        '
        'lbltooltip
        '
        Me.lbltooltip.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lbltooltip.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbltooltip.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbltooltip.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbltooltip.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lbltooltip.Location = New System.Drawing.Point(0, 0)
        Me.lbltooltip.Name = "lbltooltip"
        Me.lbltooltip.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbltooltip.Size = New System.Drawing.Size(133, 19)
        Me.lbltooltip.TabIndex = 7
        Me.lbltooltip.Text = "Enter the Source Name here"
        Me.lbltooltip.Visible = False
        '
        'txtoptInput
        '
        Me.txtoptInput.AcceptsReturn = True
        Me.txtoptInput.BackColor = System.Drawing.SystemColors.Window
        Me.txtoptInput.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtoptInput.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtoptInput.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtoptInput.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtoptInput.Location = New System.Drawing.Point(104, 364)
        Me.txtoptInput.MaxLength = 0
        Me.txtoptInput.Name = "txtoptInput"
        Me.txtoptInput.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtoptInput.Size = New System.Drawing.Size(17, 13)
        Me.txtoptInput.TabIndex = 4
        Me.txtoptInput.Visible = False
        '
        'lstOpts
        '
        Me.lstOpts.BackColor = System.Drawing.SystemColors.Window
        Me.lstOpts.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstOpts.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstOpts.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstOpts.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstOpts.Location = New System.Drawing.Point(56, 364)
        Me.lstOpts.Name = "lstOpts"
        Me.lstOpts.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstOpts.Size = New System.Drawing.Size(33, 15)
        Me.lstOpts.TabIndex = 3
        Me.lstOpts.TabStop = False
        Me.lstOpts.Visible = False
        '
        'MsfgOptionsGrid
        '
        Me.MsfgOptionsGrid.Location = New System.Drawing.Point(12, 8)
        Me.MsfgOptionsGrid.Name = "MsfgOptionsGrid"
        Me.MsfgOptionsGrid.OcxState = CType(resources.GetObject("MsfgOptionsGrid.OcxState"), System.Windows.Forms.AxHost.State)
        Me.MsfgOptionsGrid.Size = New System.Drawing.Size(800, 392)
        Me.MsfgOptionsGrid.TabIndex = 0
        '
        'msfgtemp
        '
        Me.msfgtemp.Location = New System.Drawing.Point(72, 376)
        Me.msfgtemp.Name = "msfgtemp"
        Me.msfgtemp.OcxState = CType(resources.GetObject("msfgtemp.OcxState"), System.Windows.Forms.AxHost.State)
        Me.msfgtemp.Size = New System.Drawing.Size(33, 17)
        Me.msfgtemp.TabIndex = 5
        Me.msfgtemp.Visible = False
        '
        'lblnote
        '
        Me.lblnote.BackColor = System.Drawing.Color.Transparent
        Me.lblnote.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblnote.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblnote.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblnote.Location = New System.Drawing.Point(8, 464)
        Me.lblnote.Name = "lblnote"
        Me.lblnote.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblnote.Size = New System.Drawing.Size(795, 37)
        Me.lblnote.TabIndex = 11
        '
        'frmSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(824, 517)
        Me.Controls.Add(Me._PicUserBtns_0)
        Me.Controls.Add(Me._PicUserBtns_1)
        Me.Controls.Add(Me.fraPBar)
        Me.Controls.Add(Me.pictooltip)
        Me.Controls.Add(Me.lbltooltip)
        Me.Controls.Add(Me.txtoptInput)
        Me.Controls.Add(Me.lstOpts)
        Me.Controls.Add(Me.MsfgOptionsGrid)
        Me.Controls.Add(Me.msfgtemp)
        Me.Controls.Add(Me.lblnote)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSettings"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Settings"
        Me.fraPBar.ResumeLayout(False)
        CType(Me.pictooltip, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MsfgOptionsGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.msfgtemp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicUserBtns, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region

    Private Sub frmSettings_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
        Dim flgalloptionsvisible As Boolean
        On Error GoTo ErrHandler
        Dim mi As Int32
        Dim StrMessage As String
        Dim tempowscheck, tempaowscheck, xtemp As Integer
        Dim flgclosing As Boolean
        If AvoidfrmActivated = 1 Then
            Exit Sub
        End If
        If frmSettings_loadcompleted = 0 Then Exit Sub 'this is because this is visible and active when btn settings is clicked from the main screen
        ' Cleared at once, so any later activation skips these checks until the next Load sets the
        ' flag to 1 again.
        frmSettings_loadcompleted = 0

        If Me.Tag = "ACTIVATED" Then Exit Sub
        Me.Tag = "ACTIVATED"
        ' A row height of 0 marks a hidden option. Rows 0 to 2 are skipped because they become the
        ' three fixed header rows set at the end.
        For mi = 3 To MsfgOptionsGrid.Rows - 1
            If MsfgOptionsGrid.get_RowHeight(mi) > 0 Then
                flgalloptionsvisible = True
                Exit For
            End If
        Next
        If flgalloptionsvisible = False Then
            If flgBigFirmSettings <> 1 Then
                If grpTypeDisplayed <> -1 Then
                    MsgWelrezo("943", "", "", "")
                End If
            End If
            ' form_closed_in_code is raised before Close, and the error handler resets it if Close
            ' fails while flgclosing is True.
            flgclosing = True
            form_closed_in_code = True
            If Not Me.IsHandleCreated Then
                Me.Select()
            End If
            Me.Close()
            flgclosing = False
            Exit Sub
        End If
        If grpTypeDisplayed = -1 Then
            tempowscheck = getcolnum("Saved in the file", MsfgOptionsGrid, 2, "", False)
            xtemp = 4
            tempaowscheck = 3

            StrMessage = "Settings shown in the background, which were applied to this file, are different from settings for 'All files'." & vbNewLine & vbNewLine & "Click - 'Yes' to apply settings in 'All files' column to this file." & vbNewLine & _
                         "        'No' to retain the settings in 'Saved in the file' column."
            If CurWindowName <> "TB" Then
                StrMessage = StrMessage & vbNewLine & vbNewLine & "If you click 'Yes', the computation in this file will be changed accordingly."
            End If

            If MsgBoxvb6(StrMessage, VB.MsgBoxStyle.YesNo + VB.MsgBoxStyle.Critical, "Welrezo") = VB.MsgBoxResult.No Then
                copyOldSettings()
            End If
            ' Columns 4 and 3 each get a quarter of the grid width in twips. For example, 800
            ' pixels at 15 twips per pixel gives 12000 / 4 = 3000. The 'Saved in the file' column,
            ' found by its caption in row 2, is hidden with width 0.
            MsfgOptionsGrid.set_ColWidth(xtemp, CInt(VB6.PixelsToTwipsX(MsfgOptionsGrid.Width) / 4))
            MsfgOptionsGrid.set_ColWidth(tempaowscheck, CInt(VB6.PixelsToTwipsX(MsfgOptionsGrid.Width) / 4))
            MsfgOptionsGrid.set_ColWidth(tempowscheck, 0)
        End If

        MsfgOptionsGrid.FixedRows = 3
        Exit Sub

ErrHandler:
        msglog(Err.Description & Space(10) & "Form_Activate_frmSettings", False, True)
        If flgclosing = True Then form_closed_in_code = False
    End Sub

    Private Sub checkandsetmdfldfpath()
        On Error GoTo ErrHandler
        Dim sqldesfilepath, sqlmdffilepath As String
        Dim strssql_mdf, strssql_ldf As String
        sqlmdffilepath = ""
        sqldesfilepath = ""
        strssql_mdf = ""
        strssql_ldf = ""
        ' Runs only when bit 0 of DatabaseType is set and the connection State is 1. A stored
        ' SQL_MDF or SQL_LDF value is rewritten only when the connection reports a non-empty path
        ' that differs from it, ignoring case and surrounding spaces.
        If (DatabaseType And 1) = 1 Then
            If ConCommonMIS.State = 1 Then
                Call GetFilePaths(ConCommonMIS, sqlmdffilepath, sqldesfilepath)
                strssql_mdf = Trim(GetCurSetting(frmmain.MsfgInter(0), "SQL_MDF", 0, False, "", False))
                If Not Trim(sqlmdffilepath) = "" And Not UCase(Trim(sqlmdffilepath)) = UCase(Trim(strssql_mdf)) Then
                    GetCurSetting(frmmain.MsfgInter(0), "SQL_MDF", 1, True, sqlmdffilepath, False)
                End If
                strssql_ldf = Trim(GetCurSetting(frmmain.MsfgInter(0), "SQL_LDF", 0, False, "", False))
                If Not Trim(sqldesfilepath) = "" And Not UCase(Trim(sqldesfilepath)) = UCase(Trim(strssql_ldf)) Then
                    GetCurSetting(frmmain.MsfgInter(0), "SQL_LDF", 1, True, sqldesfilepath, False)
                End If
            End If
        End If
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "checkandsetmdfldfpath", False, True)
    End Sub
    Public Sub frmSettings_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error GoTo ErrHandler
        form_load_manual()
        ' Reached only if form_load_manual finishes without error; Activated exits while this flag
        ' is 0.
        frmSettings_loadcompleted = 1

        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "Form_Load_frmSettings", False, True)
    End Sub
    Private Sub copyGrid(ByRef Fgrid As AxwingridCAERPV1.Axwingrid, ByRef Tgrid As AxwingridCAERPV1.Axwingrid)
        On Error GoTo ErrHandler
        'this routine will copy a fixed to no-fixed grid
        Dim i, j As Int32
        Dim CheckStr As String 'variable to check if line is empty
        CheckStr = ""
        ' Zeroing Rows and Cols first discards the target's old content before the column count is
        ' copied.
        Tgrid.Rows = 0
        Tgrid.Cols = 0
        Tgrid.Cols = Fgrid.Cols

        For i = 0 To Fgrid.Rows - 1
            ' Only rows with a height above 0 are appended, keeping their order. For example, 5
            ' source rows with row 1 hidden give 4 target rows.
            If Fgrid.get_RowHeight(i) > 0 Then
                Tgrid.Rows = Tgrid.Rows + 1
                For j = 0 To Fgrid.Cols - 1
                    Tgrid.set_TextMatrix(Tgrid.Rows - 1, j, Fgrid.get_TextMatrix(i, j))
                Next
            End If
        Next
        ' Check if last row is empty
        For j = 0 To Fgrid.Cols - 1
            CheckStr = CheckStr & Trim(Tgrid.get_TextMatrix(Tgrid.Rows - 1, j))
        Next
        ' Only the final copied row is checked; it is removed if all its cells are blank after
        ' trimming.
        If CheckStr = "" Then Tgrid.Rows = Tgrid.Rows - 1

        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "copyGrid_frmSettings", False, True)
    End Sub
    Private Sub HideOtherOptions()
        On Error GoTo ErrHandler
        Dim tmpa As Integer
        tmpa = 1
        ' tmpa starts at 1 and is passed to ProcessHideFormula. Afterwards, row tmpa and header
        ' row 0 are hidden by setting their height to 0.
        ProcessHideFormula(MsfgOptionsGrid, tmpa)
        MsfgOptionsGrid.set_RowHeight(tmpa, 0)
        MsfgOptionsGrid.set_RowHeight(0, 0)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "HideOtherOptions", False, True)
    End Sub
End Class
