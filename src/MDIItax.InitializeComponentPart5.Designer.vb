Partial Class MDIItax
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart5()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MDIItax))
        Me.msfg_bkup.TabIndex = 1
        Me.msfg_bkup.Visible = False
        Me.msfg_menulist.Dock = System.Windows.Forms.DockStyle.Top
        Me.msfg_menulist.Location = New System.Drawing.Point(0, 91)
        Me.msfg_menulist.Name = "msfg_menulist"
        Me.msfg_menulist.OcxState = CType(resources.GetObject("msfg_menulist.OcxState"), System.Windows.Forms.AxHost.State)
        Me.msfg_menulist.Size = New System.Drawing.Size(388, 24)
        Me.msfg_menulist.TabIndex = 40
        Me.msfg_menulist.Visible = False
        Me._MSFGSWB4YRCH_3.Dock = System.Windows.Forms.DockStyle.Top
        Me.MSFGSWB4YRCH.SetIndex(Me._MSFGSWB4YRCH_3, CType(3, Short))
        Me._MSFGSWB4YRCH_3.Location = New System.Drawing.Point(0, 72)
        Me._MSFGSWB4YRCH_3.Name = "_MSFGSWB4YRCH_3"
        Me._MSFGSWB4YRCH_3.OcxState = CType(resources.GetObject("_MSFGSWB4YRCH_3.OcxState"), System.Windows.Forms.AxHost.State)
        Me._MSFGSWB4YRCH_3.Size = New System.Drawing.Size(388, 19)
        Me._MSFGSWB4YRCH_3.TabIndex = 41
        Me._MSFGSWB4YRCH_3.Visible = False
        Me.msfgblockcheck.Dock = System.Windows.Forms.DockStyle.Top
        Me.msfgblockcheck.Location = New System.Drawing.Point(0, 48)
        Me.msfgblockcheck.Name = "msfgblockcheck"
        Me.msfgblockcheck.OcxState = CType(resources.GetObject("msfgblockcheck.OcxState"), System.Windows.Forms.AxHost.State)
        Me.msfgblockcheck.Size = New System.Drawing.Size(388, 24)
        Me.msfgblockcheck.TabIndex = 42
        Me.msfgblockcheck.Visible = False
        Me.Msfg_webblock.Dock = System.Windows.Forms.DockStyle.Top
        Me.Msfg_webblock.Location = New System.Drawing.Point(0, 24)
        Me.Msfg_webblock.Name = "Msfg_webblock"
        Me.Msfg_webblock.OcxState = CType(resources.GetObject("Msfg_webblock.OcxState"), System.Windows.Forms.AxHost.State)
        Me.Msfg_webblock.Size = New System.Drawing.Size(388, 24)
        Me.Msfg_webblock.TabIndex = 43
        Me.Msfg_webblock.Visible = False
        Me.Msfg_uploadcount.Dock = System.Windows.Forms.DockStyle.Top
        Me.Msfg_uploadcount.Location = New System.Drawing.Point(0, 0)
        Me.Msfg_uploadcount.Name = "Msfg_uploadcount"
        Me.Msfg_uploadcount.OcxState = CType(resources.GetObject("Msfg_uploadcount.OcxState"), System.Windows.Forms.AxHost.State)
        Me.Msfg_uploadcount.Size = New System.Drawing.Size(388, 24)
        Me.Msfg_uploadcount.TabIndex = 44
        Me.Msfg_uploadcount.Visible = False
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(69, 250)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(39, 14)
        Me.Label1.TabIndex = 48
        Me.Label1.Text = "Label1"
        Me.Label1.Visible = False
        '
        '_mnusubviews_40
        '
        Me._mnusubviews_40.Name = "_mnusubviews_40"
        Me._mnusubviews_40.Size = New System.Drawing.Size(289, 22)
        Me._mnusubviews_40.Tag = "DefTaxCalculator"
        Me._mnusubviews_40.Text = "Deferred Tax Calculator (IT Site)"
        '
        'MDIItax
        '
        Me.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.ClientSize = New System.Drawing.Size(388, 314)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Msfg_digestlog)
        Me.Controls.Add(Me.Toolbar1)
        Me.Controls.Add(Me.msfg_menulist)
        Me.Controls.Add(Me._MSFGSWB4YRCH_3)
        Me.Controls.Add(Me.msfgblockcheck)
        Me.Controls.Add(Me.Msfg_webblock)
        Me.Controls.Add(Me.Msfg_uploadcount)
        Me.Controls.Add(Me.MainMenu1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.IsMdiContainer = True
        Me.Location = New System.Drawing.Point(4, 23)
        Me.Name = "MDIItax"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text = "MDIForm1"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.MainMenu1.ResumeLayout(False)
        Me.MainMenu1.PerformLayout()
        CType(Me.Msfg_digestlog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Toolbar1.ResumeLayout(False)
        CType(Me.msfg_webconfigCearp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MSFG_GSTOrg, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MSFG_GST, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.msfg_DateTimeInfo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MSHFlexGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MSFGformsTemp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Msfg_AllUser, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Msfg_AppInfo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Msfg_ServerSetting, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MSFG_DPList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._MSFGSWB4YRCH_2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._MSFGSWB4YRCH_1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MSFGrecreateOthers, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MSFGserverInfo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MsfgLinkedwindow, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.msfgXlReport, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.msfgMISData, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MsfgUndo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.msfg_ITRmsgs, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._MSFGFRM1B4YRCH_0, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._MSFGFRM1B4YRCH_2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._MSFGFRM1B4YRCH_1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._MSFGFRM1_0, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._MSFGFRM1_1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._MSFGFRM1_2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.msfg_format, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MSFG_TMP_Forms, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MSFGYRCH, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._GrdTrBalMain_1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._GrdTrBalMain_0, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.msfgtmpInfo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MsfgRecent, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MSFGforms, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Msfg_UserInfo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Msfg_reportmorcols, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MSFG_report, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MSFG_Pinfo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.msfg_kts, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.msfg_bkup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.msfg_menulist, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._MSFGSWB4YRCH_3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.msfgblockcheck, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Msfg_webblock, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Msfg_uploadcount, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GrdTrBalMain, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MSFGFRM1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MSFGFRM1B4YRCH, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MSFGSWB4YRCH, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MnuTrialBalanceView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Mnu_everifyReturn, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnu3cdJSONimport, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnuERI_Reports, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnuGSTLedgers, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnuGSTService, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnuGSTotherreg, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnuGSTpasswrdSub, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnuGSTpayment, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnuGSTusrsrvcs, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnuHelpArray, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnuITRArray, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnuITRMIS, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnuItrXMLimport, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnuOnlineArray, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnuOnlineArray26AS, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnuOnlineArray26ASNxtYr, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnuOnlineArrayAis, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnuOnlineArray_CA, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnuOnlineArray_CA_addca, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnuOnlineArray_Chrome, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnuOnlineArray_Others, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnuOnlineArray_Password, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnuOnlineArray_download_XML_PDF, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnuOnlineCA_UDIN_Array, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnuOtherArray, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnuPermission, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnuProcessingStatusArray, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnuSrvcTx, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnuToolsOthers, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnu_GST_array, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnu_Representative_Array, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnu_e_way_pswd, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnu_einvce, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnu_gst_e_way, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnu_gstereturnfiledstatus, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnu_sub_gst_udin_arr, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnucancelirn, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnuintimations, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnupswd, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnusharePermission, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnusharefolders, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnusubtools, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnusubviews, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnutbform26asarray, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
