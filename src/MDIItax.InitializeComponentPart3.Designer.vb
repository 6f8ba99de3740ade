Partial Class MDIItax
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart3()
        '
        '_mnu_sub_gst_udin_arr_3
        '
        Me._mnu_sub_gst_udin_arr_3.Size = New System.Drawing.Size(148, 22)
        Me._mnu_sub_gst_udin_arr_3.Tag = "UDIN_REGISTER"
        Me._mnu_sub_gst_udin_arr_3.Text = "Register"
        '
        '_mnuOnlineArray_38
        '
        Me.mnuOnlineArray.SetIndex(Me._mnuOnlineArray_38, CType(38, Short))
        Me._mnuOnlineArray_38.Name = "_mnuOnlineArray_38"
        Me._mnuOnlineArray_38.Size = New System.Drawing.Size(283, 22)
        Me._mnuOnlineArray_38.Tag = "REG_DSC_WEB"
        Me._mnuOnlineArray_38.Text = "Register DSC (WEB)"
        Me._mnuOnlineArray_38.Visible = False
        '
        '_mnuOnlineArray_39
        '
        Me.mnuOnlineArray.SetIndex(Me._mnuOnlineArray_39, CType(39, Short))
        Me._mnuOnlineArray_39.Name = "_mnuOnlineArray_39"
        Me._mnuOnlineArray_39.Size = New System.Drawing.Size(283, 22)
        Me._mnuOnlineArray_39.Tag = "REG_DSC"
        Me._mnuOnlineArray_39.Text = "Register DSC (GSP)"
        Me._mnuOnlineArray_39.Visible = False
        '
        '_mnuOnlineArray_40
        '
        Me._mnuOnlineArray_40.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnuGSTotherreg_0, Me._mnuGSTotherreg_1, Me._mnuGSTotherreg_2})
        Me.mnuOnlineArray.SetIndex(Me._mnuOnlineArray_40, CType(40, Short))
        Me._mnuOnlineArray_40.Name = "_mnuOnlineArray_40"
        Me._mnuOnlineArray_40.Size = New System.Drawing.Size(283, 22)
        Me._mnuOnlineArray_40.Tag = "OTHERREG"
        Me._mnuOnlineArray_40.Text = "Other Registrations"
        Me._mnuOnlineArray_40.Visible = False
        '
        '_mnuGSTotherreg_0
        '
        Me.mnuGSTotherreg.SetIndex(Me._mnuGSTotherreg_0, CType(0, Short))
        Me._mnuGSTotherreg_0.Name = "_mnuGSTotherreg_0"
        Me._mnuGSTotherreg_0.Size = New System.Drawing.Size(257, 22)
        Me._mnuGSTotherreg_0.Tag = "APP_OPT_COMP"
        Me._mnuGSTotherreg_0.Text = "Composition application"
        '
        '_mnuGSTotherreg_1
        '
        Me.mnuGSTotherreg.SetIndex(Me._mnuGSTotherreg_1, CType(1, Short))
        Me._mnuGSTotherreg_1.Name = "_mnuGSTotherreg_1"
        Me._mnuGSTotherreg_1.Size = New System.Drawing.Size(257, 22)
        Me._mnuGSTotherreg_1.Tag = "APP_FILL_CLARFCTN"
        Me._mnuGSTotherreg_1.Text = "Application for Clarification "
        '
        '_mnuGSTotherreg_2
        '
        Me.mnuGSTotherreg.SetIndex(Me._mnuGSTotherreg_2, CType(2, Short))
        Me._mnuGSTotherreg_2.Name = "_mnuGSTotherreg_2"
        Me._mnuGSTotherreg_2.Size = New System.Drawing.Size(257, 22)
        Me._mnuGSTotherreg_2.Tag = "TRACK_APP_STATUS"
        Me._mnuGSTotherreg_2.Text = "Track Application Status                   "
        '
        '_mnuOnlineArray_41
        '
        Me._mnuOnlineArray_41.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnuGSTService_0, Me._mnuGSTService_1, Me._mnuGSTService_2})
        Me.mnuOnlineArray.SetIndex(Me._mnuOnlineArray_41, CType(41, Short))
        Me._mnuOnlineArray_41.Name = "_mnuOnlineArray_41"
        Me._mnuOnlineArray_41.Size = New System.Drawing.Size(283, 22)
        Me._mnuOnlineArray_41.Tag = "SERVICES"
        Me._mnuOnlineArray_41.Text = "Services "
        Me._mnuOnlineArray_41.Visible = False
        '
        '_mnuGSTService_0
        '
        Me.mnuGSTService.SetIndex(Me._mnuGSTService_0, CType(0, Short))
        Me._mnuGSTService_0.Name = "_mnuGSTService_0"
        Me._mnuGSTService_0.Size = New System.Drawing.Size(203, 22)
        Me._mnuGSTService_0.Tag = "VIEWSUBMSN"
        Me._mnuGSTService_0.Text = "View My Submissions"
        '
        '_mnuGSTService_1
        '
        Me.mnuGSTService.SetIndex(Me._mnuGSTService_1, CType(1, Short))
        Me._mnuGSTService_1.Name = "_mnuGSTService_1"
        Me._mnuGSTService_1.Size = New System.Drawing.Size(203, 22)
        Me._mnuGSTService_1.Tag = "VIEWNOTICE"
        Me._mnuGSTService_1.Text = "View Notices and Orders"
        '
        '_mnuGSTService_2
        '
        Me.mnuGSTService.SetIndex(Me._mnuGSTService_2, CType(2, Short))
        Me._mnuGSTService_2.Name = "_mnuGSTService_2"
        Me._mnuGSTService_2.Size = New System.Drawing.Size(203, 22)
        Me._mnuGSTService_2.Tag = "VIEWCERT"
        Me._mnuGSTService_2.Text = "View Certificates"
        '
        '_mnuOnlineArray_42
        '
        Me._mnuOnlineArray_42.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnuGSTLedgers_0, Me._mnuGSTLedgers_1, Me._mnuGSTLedgers_2})
        Me.mnuOnlineArray.SetIndex(Me._mnuOnlineArray_42, CType(42, Short))
        Me._mnuOnlineArray_42.Name = "_mnuOnlineArray_42"
        Me._mnuOnlineArray_42.Size = New System.Drawing.Size(283, 22)
        Me._mnuOnlineArray_42.Tag = "GST_LEDGERS"
        Me._mnuOnlineArray_42.Text = "e-Ledgers "
        Me._mnuOnlineArray_42.Visible = False
        '
        '_mnuGSTLedgers_0
        '
        Me.mnuGSTLedgers.SetIndex(Me._mnuGSTLedgers_0, CType(0, Short))
        Me._mnuGSTLedgers_0.Name = "_mnuGSTLedgers_0"
        Me._mnuGSTLedgers_0.Size = New System.Drawing.Size(160, 22)
        Me._mnuGSTLedgers_0.Tag = "CASH_LDGR"
        Me._mnuGSTLedgers_0.Text = "Cash Ledger"
        '
        '_mnuGSTLedgers_1
        '
        Me.mnuGSTLedgers.SetIndex(Me._mnuGSTLedgers_1, CType(1, Short))
        Me._mnuGSTLedgers_1.Name = "_mnuGSTLedgers_1"
        Me._mnuGSTLedgers_1.Size = New System.Drawing.Size(160, 22)
        Me._mnuGSTLedgers_1.Tag = "CREDIT_LDGR"
        Me._mnuGSTLedgers_1.Text = "Credit Ledger"
        '
        '_mnuGSTLedgers_2
        '
        Me.mnuGSTLedgers.SetIndex(Me._mnuGSTLedgers_2, CType(2, Short))
        Me._mnuGSTLedgers_2.Name = "_mnuGSTLedgers_2"
        Me._mnuGSTLedgers_2.Size = New System.Drawing.Size(160, 22)
        Me._mnuGSTLedgers_2.Tag = "LIABILITY_REG"
        Me._mnuGSTLedgers_2.Text = "Liability Register"
        '
        '_mnuOnlineArray_43
        '
        Me.mnuOnlineArray.SetIndex(Me._mnuOnlineArray_43, CType(43, Short))
        Me._mnuOnlineArray_43.Name = "_mnuOnlineArray_43"
        Me._mnuOnlineArray_43.Size = New System.Drawing.Size(283, 22)
        Me._mnuOnlineArray_43.Tag = "SERACHTAXPAY"
        Me._mnuOnlineArray_43.Text = "GSTIN validation"
        Me._mnuOnlineArray_43.Visible = False
        '
        '_mnuOnlineArray_44
        '
        Me._mnuOnlineArray_44.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnuGSTpasswrdSub_0, Me._mnuGSTpasswrdSub_1, Me._mnuGSTpasswrdSub_2, Me._mnuGSTpasswrdSub_3})
        Me.mnuOnlineArray.SetIndex(Me._mnuOnlineArray_44, CType(44, Short))
        Me._mnuOnlineArray_44.Name = "_mnuOnlineArray_44"
        Me._mnuOnlineArray_44.Size = New System.Drawing.Size(283, 22)
        Me._mnuOnlineArray_44.Tag = "GSTPASSWRDMNU"
        Me._mnuOnlineArray_44.Text = "e-Filing Password"
        Me._mnuOnlineArray_44.Visible = False
        '
        '_mnuGSTpasswrdSub_0
        '
        Me.mnuGSTpasswrdSub.SetIndex(Me._mnuGSTpasswrdSub_0, CType(0, Short))
        Me._mnuGSTpasswrdSub_0.Name = "_mnuGSTpasswrdSub_0"
        Me._mnuGSTpasswrdSub_0.Size = New System.Drawing.Size(152, 22)
        Me._mnuGSTpasswrdSub_0.Tag = "CHANGEPW"
        Me._mnuGSTpasswrdSub_0.Text = "Change"
        '
        '_mnuGSTpasswrdSub_1
        '
        Me.mnuGSTpasswrdSub.SetIndex(Me._mnuGSTpasswrdSub_1, CType(1, Short))
        Me._mnuGSTpasswrdSub_1.Name = "_mnuGSTpasswrdSub_1"
        Me._mnuGSTpasswrdSub_1.Size = New System.Drawing.Size(152, 22)
        Me._mnuGSTpasswrdSub_1.Tag = "EXPORTPW"
        Me._mnuGSTpasswrdSub_1.Text = "Export to Excel"
        '
        '_mnuGSTpasswrdSub_2
        '
        Me.mnuGSTpasswrdSub.SetIndex(Me._mnuGSTpasswrdSub_2, CType(2, Short))
        Me._mnuGSTpasswrdSub_2.Name = "_mnuGSTpasswrdSub_2"
        Me._mnuGSTpasswrdSub_2.Size = New System.Drawing.Size(152, 22)
        Me._mnuGSTpasswrdSub_2.Tag = "FORGOTPW"
        Me._mnuGSTpasswrdSub_2.Text = "Forgot"
        '
        '_mnuGSTpasswrdSub_3
        '
        Me.mnuGSTpasswrdSub.SetIndex(Me._mnuGSTpasswrdSub_3, CType(3, Short))
        Me._mnuGSTpasswrdSub_3.Name = "_mnuGSTpasswrdSub_3"
        Me._mnuGSTpasswrdSub_3.Size = New System.Drawing.Size(152, 22)
        Me._mnuGSTpasswrdSub_3.Tag = "DELETEPW"
        Me._mnuGSTpasswrdSub_3.Text = "Delete"
        '
        '_mnuOnlineArray_45
        '
        Me._mnuOnlineArray_45.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnu_gstereturnfiledstatus_0, Me._mnu_gstereturnfiledstatus_1})
        Me.mnuOnlineArray.SetIndex(Me._mnuOnlineArray_45, CType(45, Short))
        Me._mnuOnlineArray_45.Name = "_mnuOnlineArray_45"
        Me._mnuOnlineArray_45.Size = New System.Drawing.Size(283, 22)
        Me._mnuOnlineArray_45.Tag = "GST_ERET_FILED_STATUS"
        Me._mnuOnlineArray_45.Text = "Get e-filings Ack. No. (ARN)"
        Me._mnuOnlineArray_45.Visible = False
        '
        '_mnu_gstereturnfiledstatus_0
        '
        Me.mnu_gstereturnfiledstatus.SetIndex(Me._mnu_gstereturnfiledstatus_0, CType(0, Short))
        Me._mnu_gstereturnfiledstatus_0.Name = "_mnu_gstereturnfiledstatus_0"
        Me._mnu_gstereturnfiledstatus_0.Size = New System.Drawing.Size(233, 22)
        Me._mnu_gstereturnfiledstatus_0.Tag = "GST_DWNLD_CURR"
        Me._mnu_gstereturnfiledstatus_0.Text = "Download - Current Tax-Payer"
        '
        '_mnu_gstereturnfiledstatus_1
        '
        Me.mnu_gstereturnfiledstatus.SetIndex(Me._mnu_gstereturnfiledstatus_1, CType(1, Short))
        Me._mnu_gstereturnfiledstatus_1.Name = "_mnu_gstereturnfiledstatus_1"
        Me._mnu_gstereturnfiledstatus_1.Size = New System.Drawing.Size(233, 22)
        Me._mnu_gstereturnfiledstatus_1.Tag = "GST_FILED_REPORT"
        Me._mnu_gstereturnfiledstatus_1.Text = "Show All Tax-Payers Report"
        '
        '_mnuOnlineArray_46
        '
        Me._mnuOnlineArray_46.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnuGSTusrsrvcs_0, Me._mnuGSTusrsrvcs_1, Me._mnuGSTusrsrvcs_2})
        Me.mnuOnlineArray.SetIndex(Me._mnuOnlineArray_46, CType(46, Short))
        Me._mnuOnlineArray_46.Name = "_mnuOnlineArray_46"
        Me._mnuOnlineArray_46.Size = New System.Drawing.Size(283, 22)
        Me._mnuOnlineArray_46.Tag = "SERVICESWITHOUTLOGIN"
        Me._mnuOnlineArray_46.Text = "Others"
        Me._mnuOnlineArray_46.Visible = False
        '
        '_mnuGSTusrsrvcs_0
        '
        Me.mnuGSTusrsrvcs.SetIndex(Me._mnuGSTusrsrvcs_0, CType(0, Short))
        Me._mnuGSTusrsrvcs_0.Name = "_mnuGSTusrsrvcs_0"
        Me._mnuGSTusrsrvcs_0.Size = New System.Drawing.Size(229, 22)
        Me._mnuGSTusrsrvcs_0.Tag = "TRACKPAY"
        Me._mnuGSTusrsrvcs_0.Text = "Track Payment Status"
        '
        '_mnuGSTusrsrvcs_1
        '
        Me.mnuGSTusrsrvcs.SetIndex(Me._mnuGSTusrsrvcs_1, CType(1, Short))
        Me._mnuGSTusrsrvcs_1.Name = "_mnuGSTusrsrvcs_1"
        Me._mnuGSTusrsrvcs_1.Size = New System.Drawing.Size(229, 22)
        Me._mnuGSTusrsrvcs_1.Tag = "SEARCH_TAXPAY_INOUT"
        Me._mnuGSTusrsrvcs_1.Text = "Search Composition taxpayer"
        '
        '_mnuGSTusrsrvcs_2
        '
        Me.mnuGSTusrsrvcs.SetIndex(Me._mnuGSTusrsrvcs_2, CType(2, Short))
        Me._mnuGSTusrsrvcs_2.Name = "_mnuGSTusrsrvcs_2"
        Me._mnuGSTusrsrvcs_2.Size = New System.Drawing.Size(229, 22)
        Me._mnuGSTusrsrvcs_2.Tag = "GST_ENABLE_API_WEB"
        Me._mnuGSTusrsrvcs_2.Text = "Enable API Access"
        '
        'mnuview
        '
        Me.mnuview.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnusubviews_0, Me._mnusubviews_1, Me._mnusubviews_2, Me._mnusubviews_4, Me._mnusubviews_5, Me._mnusubviews_6, Me._mnusubviews_7, Me._mnusubviews_8, Me._mnusubviews_40, Me._mnusubviews_9, Me._mnusubviews_10, Me._mnusubviews_11, Me._mnusubviews_12, Me._mnusubviews_13, Me._mnusubviews_14, Me._mnusubviews_15, Me._mnusubviews_16, Me._mnusubviews_17, Me._mnusubviews_18, Me._mnusubviews_19, Me._mnusubviews_20, Me._mnusubviews_21, Me._mnusubviews_22, Me._mnusubviews_23, Me._mnusubviews_24, Me._mnusubviews_25, Me._mnusubviews_26, Me._mnusubviews_27, Me._mnusubviews_28, Me._mnusubviews_29, Me._mnusubviews_30, Me._mnusubviews_31, Me._mnusubviews_32, Me._mnusubviews_33, Me._mnusubviews_34, Me._mnusubviews_35, Me._mnusubviews_36, Me._mnusubviews_37, Me._mnusubviews_38, Me._mnusubviews_39})
        Me.mnuview.MergeAction = System.Windows.Forms.MergeAction.Remove
        Me.mnuview.Name = "mnuview"
        Me.mnuview.Size = New System.Drawing.Size(44, 20)
        Me.mnuview.Text = "View"
        Me.mnuview.Visible = False
        '
        '_mnusubviews_0
        '
        Me.mnusubviews.SetIndex(Me._mnusubviews_0, CType(0, Short))
        Me._mnusubviews_0.Name = "_mnusubviews_0"
        Me._mnusubviews_0.Size = New System.Drawing.Size(289, 22)
        Me._mnusubviews_0.Tag = "TRIAL0"
        Me._mnusubviews_0.Text = "&Trial Balance/ Balance Sheet"
        '
        '_mnusubviews_1
        '
        Me._mnusubviews_1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._MnuTrialBalanceView_0, Me._MnuTrialBalanceView_1})
        Me.mnusubviews.SetIndex(Me._mnusubviews_1, CType(1, Short))
        Me._mnusubviews_1.Name = "_mnusubviews_1"
        Me._mnusubviews_1.Size = New System.Drawing.Size(289, 22)
        Me._mnusubviews_1.Tag = "TRIAL1"
        Me._mnusubviews_1.Text = "&Trial Balance/ Balance Sheet"
        '
        '_MnuTrialBalanceView_0
        '
        Me.MnuTrialBalanceView.SetIndex(Me._MnuTrialBalanceView_0, CType(0, Short))
        Me._MnuTrialBalanceView_0.Name = "_MnuTrialBalanceView_0"
        Me._MnuTrialBalanceView_0.Size = New System.Drawing.Size(165, 22)
        Me._MnuTrialBalanceView_0.Text = "Import from Tally"
        '
        '_MnuTrialBalanceView_1
        '
        Me.MnuTrialBalanceView.SetIndex(Me._MnuTrialBalanceView_1, CType(1, Short))
        Me._MnuTrialBalanceView_1.Name = "_MnuTrialBalanceView_1"
        Me._MnuTrialBalanceView_1.Size = New System.Drawing.Size(165, 22)
        Me._MnuTrialBalanceView_1.Text = "Manual Entry"
        '
        '_mnusubviews_2
        '
        Me.mnusubviews.SetIndex(Me._mnusubviews_2, CType(2, Short))
        Me._mnusubviews_2.Name = "_mnusubviews_2"
        Me._mnusubviews_2.Size = New System.Drawing.Size(289, 22)
        Me._mnusubviews_2.Tag = "WEALTH"
        Me._mnusubviews_2.Text = "&Wealth Tax"
        '
        '_mnusubviews_4
        '
        Me.mnusubviews.SetIndex(Me._mnusubviews_4, CType(4, Short))
        Me._mnusubviews_4.Name = "_mnusubviews_4"
        Me._mnusubviews_4.Size = New System.Drawing.Size(289, 22)
        Me._mnusubviews_4.Tag = "GST"
        Me._mnusubviews_4.Text = "GST"
        '
        '_mnusubviews_5
        '
        Me.mnusubviews.SetIndex(Me._mnusubviews_5, CType(5, Short))
        Me._mnusubviews_5.Name = "_mnusubviews_5"
        Me._mnusubviews_5.Size = New System.Drawing.Size(289, 22)
        Me._mnusubviews_5.Tag = "FBT"
        Me._mnusubviews_5.Text = "F&BT"
        '
        '_mnusubviews_6
        '
        Me._mnusubviews_6.Name = "_mnusubviews_6"
        Me._mnusubviews_6.Size = New System.Drawing.Size(286, 6)
        Me._mnusubviews_6.Tag = "LINEBREAK1"
        '
        '_mnusubviews_7
        '
        Me.mnusubviews.SetIndex(Me._mnusubviews_7, CType(7, Short))
        Me._mnusubviews_7.Name = "_mnusubviews_7"
        Me._mnusubviews_7.Size = New System.Drawing.Size(289, 22)
        Me._mnusubviews_7.Tag = "ADVNEXT"
        Me._mnusubviews_7.Text = "Advance &Tax Calculator 06-07"
        '
        '_mnusubviews_8
        '
        Me.mnusubviews.SetIndex(Me._mnusubviews_8, CType(8, Short))
        Me._mnusubviews_8.Name = "_mnusubviews_8"
        Me._mnusubviews_8.Size = New System.Drawing.Size(289, 22)
        Me._mnusubviews_8.Tag = "MIS_DETAILS"
        Me._mnusubviews_8.Text = "Enter MIS &Details"
        '
        '_mnusubviews_9
        '
        Me.mnusubviews.SetIndex(Me._mnusubviews_9, CType(9, Short))
        Me._mnusubviews_9.Name = "_mnusubviews_9"
        Me._mnusubviews_9.Size = New System.Drawing.Size(289, 22)
        Me._mnusubviews_9.Tag = "PREVIOUSYEAR"
        Me._mnusubviews_9.Text = "Compare to Previous year"
        '
        '_mnusubviews_10
        '
        Me._mnusubviews_10.Name = "_mnusubviews_10"
        Me._mnusubviews_10.Size = New System.Drawing.Size(286, 6)
        Me._mnusubviews_10.Tag = "LINEBREAK2"
        '
        '_mnusubviews_11
        '
        Me.mnusubviews.SetIndex(Me._mnusubviews_11, CType(11, Short))
        Me._mnusubviews_11.Name = "_mnusubviews_11"
        Me._mnusubviews_11.Size = New System.Drawing.Size(289, 22)
        Me._mnusubviews_11.Tag = "MIS_REPORT"
        Me._mnusubviews_11.Text = "MIS - Summary Report"
        '
        '_mnusubviews_12
        '
        Me.mnusubviews.SetIndex(Me._mnusubviews_12, CType(12, Short))
        Me._mnusubviews_12.Name = "_mnusubviews_12"
        Me._mnusubviews_12.Size = New System.Drawing.Size(289, 22)
        Me._mnusubviews_12.Tag = "MIS_EXTRA_DET"
        Me._mnusubviews_12.Text = "       - Additional Data"
        Me._mnusubviews_12.Visible = False
        '
        '_mnusubviews_13
        '
        Me.mnusubviews.SetIndex(Me._mnusubviews_13, CType(13, Short))
        Me._mnusubviews_13.Name = "_mnusubviews_13"
        Me._mnusubviews_13.Size = New System.Drawing.Size(289, 22)
        Me._mnusubviews_13.Tag = "ADV_MIS"
        Me._mnusubviews_13.Text = "       - Advanced Reports"
        Me._mnusubviews_13.Visible = False
        '
        '_mnusubviews_14
        '
        Me.mnusubviews.SetIndex(Me._mnusubviews_14, CType(14, Short))
        Me._mnusubviews_14.Name = "_mnusubviews_14"
        Me._mnusubviews_14.Size = New System.Drawing.Size(289, 22)
        Me._mnusubviews_14.Tag = "MISDATA"
        Me._mnusubviews_14.Text = "Recreate &MIS Data"
        Me._mnusubviews_14.Visible = False
        '
        '_mnusubviews_15
        '
        Me.mnusubviews.SetIndex(Me._mnusubviews_15, CType(15, Short))
        Me._mnusubviews_15.Name = "_mnusubviews_15"
        Me._mnusubviews_15.Size = New System.Drawing.Size(289, 22)
        Me._mnusubviews_15.Tag = "MISDATAFAST"
        Me._mnusubviews_15.Text = "Update &MIS data"
        '
        '_mnusubviews_16
        '
        Me._mnusubviews_16.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnuITRMIS_0, Me._mnuITRMIS_1})
        Me.mnusubviews.SetIndex(Me._mnusubviews_16, CType(16, Short))
        Me._mnusubviews_16.Name = "_mnusubviews_16"
        Me._mnusubviews_16.Size = New System.Drawing.Size(289, 22)
        Me._mnusubviews_16.Tag = "ITRMISDATA"
        Me._mnusubviews_16.Text = "ITR MIS"
        '
        '_mnuITRMIS_0
        '
        Me.mnuITRMIS.SetIndex(Me._mnuITRMIS_0, CType(0, Short))
        Me._mnuITRMIS_0.Name = "_mnuITRMIS_0"
        Me._mnuITRMIS_0.Size = New System.Drawing.Size(119, 22)
        Me._mnuITRMIS_0.Tag = "RECREATE"
        Me._mnuITRMIS_0.Text = "Recreate"
        '
        '_mnuITRMIS_1
        '
        Me.mnuITRMIS.SetIndex(Me._mnuITRMIS_1, CType(1, Short))
        Me._mnuITRMIS_1.Name = "_mnuITRMIS_1"
        Me._mnuITRMIS_1.Size = New System.Drawing.Size(119, 22)
        Me._mnuITRMIS_1.Tag = "UPDATE"
        Me._mnuITRMIS_1.Text = "Update"
        '
        '_mnusubviews_17
        '
        Me.mnusubviews.SetIndex(Me._mnusubviews_17, CType(17, Short))
        Me._mnusubviews_17.Name = "_mnusubviews_17"
        Me._mnusubviews_17.Size = New System.Drawing.Size(289, 22)
        Me._mnusubviews_17.Tag = "EFILING_REPORT"
        Me._mnusubviews_17.Text = "e-Filing Report 12-13"
        '
        '_mnusubviews_18
        '
        Me.mnusubviews.SetIndex(Me._mnusubviews_18, CType(18, Short))
        Me._mnusubviews_18.Name = "_mnusubviews_18"
        Me._mnusubviews_18.Size = New System.Drawing.Size(289, 22)
        Me._mnusubviews_18.Tag = "FORM3CDREPORT"
        Me._mnusubviews_18.Text = "Form 3CD filed / not filed Report"
        '
        '_mnusubviews_19
        '
        Me._mnusubviews_19.Name = "_mnusubviews_19"
        Me._mnusubviews_19.Size = New System.Drawing.Size(286, 6)
        Me._mnusubviews_19.Tag = "LINEBREAK3"
        '
        '_mnusubviews_20
        '
        Me.mnusubviews.SetIndex(Me._mnusubviews_20, CType(20, Short))
        Me._mnusubviews_20.Name = "_mnusubviews_20"
        Me._mnusubviews_20.Size = New System.Drawing.Size(289, 22)
        Me._mnusubviews_20.Tag = "AGRI_INCOME"
        Me._mnusubviews_20.Text = "Calculation of: A&griculture income && Tax"
        '
        '_mnusubviews_21
        '
        Me.mnusubviews.SetIndex(Me._mnusubviews_21, CType(21, Short))
        Me._mnusubviews_21.Name = "_mnusubviews_21"
        Me._mnusubviews_21.Size = New System.Drawing.Size(289, 22)
        Me._mnusubviews_21.Tag = "234C_INTEREST_CALC"
        Me._mnusubviews_21.Text = "                        &234C interest"
        '
        '_mnusubviews_22
        '
        Me.mnusubviews.SetIndex(Me._mnusubviews_22, CType(22, Short))
        Me._mnusubviews_22.Name = "_mnusubviews_22"
        Me._mnusubviews_22.Size = New System.Drawing.Size(289, 22)
        Me._mnusubviews_22.Tag = "Interhead setoff"
        Me._mnusubviews_22.Text = "                        &Interhead setoff"
        '
        '_mnusubviews_23
        '
        Me.mnusubviews.SetIndex(Me._mnusubviews_23, CType(23, Short))
        Me._mnusubviews_23.Name = "_mnusubviews_23"
        Me._mnusubviews_23.Size = New System.Drawing.Size(289, 22)
        Me._mnusubviews_23.Tag = "ADVCURYEAR"
        Me._mnusubviews_23.Text = "&Advance Tax 05-06"
        '
        '_mnusubviews_24
        '
        Me.mnusubviews.SetIndex(Me._mnusubviews_24, CType(24, Short))
        Me._mnusubviews_24.Name = "_mnusubviews_24"
        Me._mnusubviews_24.Size = New System.Drawing.Size(289, 22)
        Me._mnusubviews_24.Tag = "Index List"
        Me._mnusubviews_24.Text = "Capital gain index &list"
        '
        '_mnusubviews_25
        '
        Me.mnusubviews.SetIndex(Me._mnusubviews_25, CType(25, Short))
        Me._mnusubviews_25.Name = "_mnusubviews_25"
        Me._mnusubviews_25.Size = New System.Drawing.Size(289, 22)
        Me._mnusubviews_25.Tag = "115WJCALC"
        Me._mnusubviews_25.Text = "115WJ Interest Calculation"
        Me._mnusubviews_25.Visible = False
        '
        '_mnusubviews_26
        '
        Me._mnusubviews_26.Name = "_mnusubviews_26"
        Me._mnusubviews_26.Size = New System.Drawing.Size(286, 6)
        Me._mnusubviews_26.Tag = "LINEBREAK4"
        '
        '_mnusubviews_27
        '
        Me.mnusubviews.SetIndex(Me._mnusubviews_27, CType(27, Short))
        Me._mnusubviews_27.Name = "_mnusubviews_27"
        Me._mnusubviews_27.Size = New System.Drawing.Size(289, 22)
        Me._mnusubviews_27.Tag = "PERMANENT INFO"
        Me._mnusubviews_27.Text = "Permane&nt Info"
        '
        '_mnusubviews_28
        '
        Me.mnusubviews.SetIndex(Me._mnusubviews_28, CType(28, Short))
        Me._mnusubviews_28.Name = "_mnusubviews_28"
        Me._mnusubviews_28.Size = New System.Drawing.Size(289, 22)
        Me._mnusubviews_28.Tag = "BILL DETAILS"
        Me._mnusubviews_28.Text = "Cr&eate Bill"
        '
        '_mnusubviews_29
        '
        Me.mnusubviews.SetIndex(Me._mnusubviews_29, CType(29, Short))
        Me._mnusubviews_29.Name = "_mnusubviews_29"
        Me._mnusubviews_29.Size = New System.Drawing.Size(289, 22)
        Me._mnusubviews_29.Tag = "VIEW BILLS"
        Me._mnusubviews_29.Text = "&View All Bills"
        '
        '_mnusubviews_30
        '
        Me._mnusubviews_30.Name = "_mnusubviews_30"
        Me._mnusubviews_30.Size = New System.Drawing.Size(286, 6)
        Me._mnusubviews_30.Tag = "BREAKLINE"
        '
        '_mnusubviews_31
        '
        Me.mnusubviews.SetIndex(Me._mnusubviews_31, CType(31, Short))
        Me._mnusubviews_31.Name = "_mnusubviews_31"
        Me._mnusubviews_31.Size = New System.Drawing.Size(289, 22)
        Me._mnusubviews_31.Tag = "USER_LIST"
        Me._mnusubviews_31.Text = "&User List Editing"
        '
        '_mnusubviews_32
        '
        Me.mnusubviews.SetIndex(Me._mnusubviews_32, CType(32, Short))
        Me._mnusubviews_32.Name = "_mnusubviews_32"
        Me._mnusubviews_32.Size = New System.Drawing.Size(289, 22)
        Me._mnusubviews_32.Tag = "CITY_PIN_WARD"
        Me._mnusubviews_32.Text = "City, &Pin, Ward list"
        '
        '_mnusubviews_33
        '
        Me._mnusubviews_33.Name = "_mnusubviews_33"
        Me._mnusubviews_33.Size = New System.Drawing.Size(286, 6)
        Me._mnusubviews_33.Tag = "LINEBREAK5"
        '
        '_mnusubviews_34
        '
        Me.mnusubviews.SetIndex(Me._mnusubviews_34, CType(34, Short))
        Me._mnusubviews_34.Name = "_mnusubviews_34"
        Me._mnusubviews_34.ShortcutKeyDisplayString = "F5"
        Me._mnusubviews_34.Size = New System.Drawing.Size(289, 22)
        Me._mnusubviews_34.Tag = "COMP"
        Me._mnusubviews_34.Text = "&Computation"
        '
        '_mnusubviews_35
        '
        Me._mnusubviews_35.Enabled = False
        Me.mnusubviews.SetIndex(Me._mnusubviews_35, CType(35, Short))
        Me._mnusubviews_35.Name = "_mnusubviews_35"
        Me._mnusubviews_35.Size = New System.Drawing.Size(289, 22)
        Me._mnusubviews_35.Tag = "ASSESSEE"
        Me._mnusubviews_35.Text = "Assessee In&fo"
        '
        '_mnusubviews_36
        '
        Me.mnusubviews.SetIndex(Me._mnusubviews_36, CType(36, Short))
        Me._mnusubviews_36.Name = "_mnusubviews_36"
        Me._mnusubviews_36.Size = New System.Drawing.Size(289, 22)
        Me._mnusubviews_36.Tag = "SHORTC"
        Me._mnusubviews_36.Text = "&Shortcut Panel"
        '
        '_mnusubviews_37
        '
        Me.mnusubviews.SetIndex(Me._mnusubviews_37, CType(37, Short))
        Me._mnusubviews_37.Name = "_mnusubviews_37"
        Me._mnusubviews_37.Size = New System.Drawing.Size(289, 22)
        Me._mnusubviews_37.Tag = "FINALISEDFILETRACKCHANGES"
        Me._mnusubviews_37.Text = "Changes su&mmary"
        '
        '_mnusubviews_38
        '
        Me.mnusubviews.SetIndex(Me._mnusubviews_38, CType(38, Short))
        Me._mnusubviews_38.Name = "_mnusubviews_38"
        Me._mnusubviews_38.Size = New System.Drawing.Size(289, 22)
        Me._mnusubviews_38.Tag = "SHOWDATAPATH"
        Me._mnusubviews_38.Text = "View Data-path"
        '
        '_mnusubviews_39
        '
        Me.mnusubviews.SetIndex(Me._mnusubviews_39, CType(39, Short))
        Me._mnusubviews_39.Name = "_mnusubviews_39"
        Me._mnusubviews_39.Size = New System.Drawing.Size(289, 22)
        Me._mnusubviews_39.Tag = "SHOWUSERSLIST"
        Me._mnusubviews_39.Text = "View recent file edit details"
        '
        'mnutools
        '
        Me.mnutools.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnusubtools_0, Me._mnusubtools_1, Me._mnusubtools_2, Me._mnusubtools_3, Me._mnusubtools_4, Me._mnusubtools_5, Me._mnusubtools_6, Me._mnusubtools_7, Me._mnusubtools_8, Me._mnusubtools_9, Me._mnusubtools_10, Me._mnusubtools_11, Me._mnusubtools_12, Me._mnusubtools_13, Me._mnusubtools_14, Me._mnusubtools_15, Me._mnusubtools_16, Me._mnusubtools_17, Me._mnusubtools_18, Me._mnusubtools_19, Me._mnusubtools_20, Me._mnusubtools_21, Me._mnusubtools_22, Me._mnusubtools_23, Me._mnusubtools_24, Me._mnusubtools_25, Me._mnusubtools_26, Me._mnusubtools_27, Me._mnusubtools_28, Me._mnusubtools_29, Me._mnusubtools_30, Me._mnusubtools_31})
        Me.mnutools.MergeAction = System.Windows.Forms.MergeAction.Remove
        Me.mnutools.Name = "mnutools"
        Me.mnutools.Size = New System.Drawing.Size(46, 20)
        Me.mnutools.Text = "Tools"
        Me.mnutools.Visible = False
        '
        '_mnusubtools_0
        '
        Me.mnusubtools.SetIndex(Me._mnusubtools_0, CType(0, Short))
        Me._mnusubtools_0.Name = "_mnusubtools_0"
        Me._mnusubtools_0.Size = New System.Drawing.Size(278, 22)
        Me._mnusubtools_0.Tag = "CHANGDATAPATH"
        Me._mnusubtools_0.Text = "&Change Data-path"
        '
        '_mnusubtools_1
        '
        Me.mnusubtools.SetIndex(Me._mnusubtools_1, CType(1, Short))
        Me._mnusubtools_1.Name = "_mnusubtools_1"
        Me._mnusubtools_1.Size = New System.Drawing.Size(278, 22)
        Me._mnusubtools_1.Tag = "PERIODIC_BACKUP"
        Me._mnusubtools_1.Text = "&Periodic Auto Backup"
        '
        '_mnusubtools_2
        '
        Me.mnusubtools.SetIndex(Me._mnusubtools_2, CType(2, Short))
        Me._mnusubtools_2.Name = "_mnusubtools_2"
        Me._mnusubtools_2.Size = New System.Drawing.Size(278, 22)
        Me._mnusubtools_2.Tag = "RESTORE"
        Me._mnusubtools_2.Text = "Restore All Backup"
        '
        '_mnusubtools_3
        '
        Me.mnusubtools.SetIndex(Me._mnusubtools_3, CType(3, Short))
        Me._mnusubtools_3.Name = "_mnusubtools_3"
        Me._mnusubtools_3.Size = New System.Drawing.Size(278, 22)
        Me._mnusubtools_3.Tag = "ADVANCEDSEARCHFILES"
        Me._mnusubtools_3.Text = "Advanced Search of files"
        '
        '_mnusubtools_4
        '
        Me.mnusubtools.SetIndex(Me._mnusubtools_4, CType(4, Short))
        Me._mnusubtools_4.Name = "_mnusubtools_4"
        Me._mnusubtools_4.Size = New System.Drawing.Size(278, 22)
        Me._mnusubtools_4.Tag = "UNREGISTER"
        Me._mnusubtools_4.Text = "Surrender Registration"
        Me._mnusubtools_4.Visible = False
        '
        '_mnusubtools_5
        '
        Me.mnusubtools.SetIndex(Me._mnusubtools_5, CType(5, Short))
        Me._mnusubtools_5.Name = "_mnusubtools_5"
        Me._mnusubtools_5.Size = New System.Drawing.Size(278, 22)
        Me._mnusubtools_5.Tag = "UTILITIES"
        Me._mnusubtools_5.Text = "&Utilities"
        '
        '_mnusubtools_6
        '
        Me.mnusubtools.SetIndex(Me._mnusubtools_6, CType(6, Short))
        Me._mnusubtools_6.Name = "_mnusubtools_6"
        Me._mnusubtools_6.Size = New System.Drawing.Size(278, 22)
        Me._mnusubtools_6.Tag = "FORMATWIZ"
        Me._mnusubtools_6.Text = "Steps before format / Software transfer"
        '
        '_mnusubtools_7
        '
        Me._mnusubtools_7.Name = "_mnusubtools_7"
        Me._mnusubtools_7.Size = New System.Drawing.Size(275, 6)
        '
        '_mnusubtools_8
        '
        Me.mnusubtools.SetIndex(Me._mnusubtools_8, CType(8, Short))
        Me._mnusubtools_8.Name = "_mnusubtools_8"
        Me._mnusubtools_8.ShortcutKeyDisplayString = "F7"
        Me._mnusubtools_8.Size = New System.Drawing.Size(278, 22)
        Me._mnusubtools_8.Tag = "OPTIONS"
        Me._mnusubtools_8.Text = "&Options..."
        '
        '_mnusubtools_9
        '
        Me.mnusubtools.SetIndex(Me._mnusubtools_9, CType(9, Short))
        Me._mnusubtools_9.Name = "_mnusubtools_9"
        Me._mnusubtools_9.Size = New System.Drawing.Size(278, 22)
        Me._mnusubtools_9.Tag = "CHANGE_DATES"
        Me._mnusubtools_9.Text = "Change Due &Dates"
        '
        '_mnusubtools_10
        '
        Me.mnusubtools.SetIndex(Me._mnusubtools_10, CType(10, Short))
        Me._mnusubtools_10.Name = "_mnusubtools_10"
        Me._mnusubtools_10.Size = New System.Drawing.Size(278, 22)
        Me._mnusubtools_10.Tag = "IO_CONVERSION"
        Me._mnusubtools_10.Text = "&Input/Output conversion"
        Me._mnusubtools_10.Visible = False
        '
        '_mnusubtools_11
        '
        Me.mnusubtools.SetIndex(Me._mnusubtools_11, CType(11, Short))
        Me._mnusubtools_11.Name = "_mnusubtools_11"
        Me._mnusubtools_11.Size = New System.Drawing.Size(278, 22)
        Me._mnusubtools_11.Tag = "COMPUTATION OPTIONS"
        Me._mnusubtools_11.Text = "Computation Options"
        '
        '_mnusubtools_12
        '
        Me.mnusubtools.SetIndex(Me._mnusubtools_12, CType(12, Short))
        Me._mnusubtools_12.Name = "_mnusubtools_12"
        Me._mnusubtools_12.Size = New System.Drawing.Size(278, 22)
        Me._mnusubtools_12.Tag = "SETTINGS"
        Me._mnusubtools_12.Text = "Settings"
        '
        '_mnusubtools_13
        '
        Me._mnusubtools_13.Name = "_mnusubtools_13"
        Me._mnusubtools_13.Size = New System.Drawing.Size(275, 6)
        '
        '_mnusubtools_14
        '
        Me.mnusubtools.SetIndex(Me._mnusubtools_14, CType(14, Short))
        Me._mnusubtools_14.Name = "_mnusubtools_14"
        Me._mnusubtools_14.ShortcutKeyDisplayString = "F6"
        Me._mnusubtools_14.Size = New System.Drawing.Size(278, 22)
        Me._mnusubtools_14.Tag = "STATUS_ASSTYEAR"
        Me._mnusubtools_14.Text = "Change Status/Asst. &Year "
        '
        '_mnusubtools_15
        '
        Me.mnusubtools.SetIndex(Me._mnusubtools_15, CType(15, Short))
        Me._mnusubtools_15.Name = "_mnusubtools_15"
        Me._mnusubtools_15.ShortcutKeyDisplayString = "F3"
        Me._mnusubtools_15.Size = New System.Drawing.Size(278, 22)
        Me._mnusubtools_15.Tag = "ADD_TO_LIST"
        Me._mnusubtools_15.Text = "&Add to List"
        '
        '_mnusubtools_16
        '
        Me._mnusubtools_16.Name = "_mnusubtools_16"
        Me._mnusubtools_16.Size = New System.Drawing.Size(275, 6)
        '
        '_mnusubtools_17
        '
        Me.mnusubtools.SetIndex(Me._mnusubtools_17, CType(17, Short))
        Me._mnusubtools_17.Name = "_mnusubtools_17"
        Me._mnusubtools_17.ShortcutKeyDisplayString = "Ctrl+R"
        Me._mnusubtools_17.Size = New System.Drawing.Size(278, 22)
        Me._mnusubtools_17.Tag = "CALC"
        Me._mnusubtools_17.Text = "Calculato&r"
        '
        '_mnusubtools_18
        '
        Me._mnusubtools_18.Enabled = False
        Me.mnusubtools.SetIndex(Me._mnusubtools_18, CType(18, Short))
        Me._mnusubtools_18.Name = "_mnusubtools_18"
        Me._mnusubtools_18.Size = New System.Drawing.Size(278, 22)
        Me._mnusubtools_18.Tag = "FIND_TEXT"
        Me._mnusubtools_18.Text = "F&ind"
        '
        '_mnusubtools_19
        '
        Me.mnusubtools.SetIndex(Me._mnusubtools_19, CType(19, Short))
        Me._mnusubtools_19.Name = "_mnusubtools_19"
        Me._mnusubtools_19.Size = New System.Drawing.Size(278, 22)
        Me._mnusubtools_19.Tag = "SARAL_NOTES"
        Me._mnusubtools_19.Text = "&Notes"
        '
        '_mnusubtools_20
        '
        Me.mnusubtools.SetIndex(Me._mnusubtools_20, CType(20, Short))
        Me._mnusubtools_20.Name = "_mnusubtools_20"
        Me._mnusubtools_20.Size = New System.Drawing.Size(278, 22)
        Me._mnusubtools_20.Tag = "LOCK"
        Me._mnusubtools_20.Text = "&Locking"
        '
        '_mnusubtools_21
        '
        Me.mnusubtools.SetIndex(Me._mnusubtools_21, CType(21, Short))
        Me._mnusubtools_21.Name = "_mnusubtools_21"
        Me._mnusubtools_21.Size = New System.Drawing.Size(278, 22)
        Me._mnusubtools_21.Tag = "PASSWORD_SECURITY"
        Me._mnusubtools_21.Text = "File Security (&password)"
        '
        '_mnusubtools_22
        '
        Me._mnusubtools_22.Name = "_mnusubtools_22"
        Me._mnusubtools_22.Size = New System.Drawing.Size(275, 6)
        Me._mnusubtools_22.Tag = "BREAKLINE4"
        '
        '_mnusubtools_23
        '
        Me._mnusubtools_23.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnuItrXMLimport_0, Me._mnuItrXMLimport_1, Me._mnuItrXMLimport_2, Me._mnuItrXMLimport_3})
        Me.mnusubtools.SetIndex(Me._mnusubtools_23, CType(23, Short))
        Me._mnusubtools_23.Name = "_mnusubtools_23"
        Me._mnusubtools_23.Size = New System.Drawing.Size(278, 22)
        Me._mnusubtools_23.Tag = "IT_IMPORTFROMXML"
        Me._mnusubtools_23.Text = "Import from JSON / XML"
        '
        '_mnuItrXMLimport_0
        '
        Me.mnuItrXMLimport.SetIndex(Me._mnuItrXMLimport_0, CType(0, Short))
        Me._mnuItrXMLimport_0.Name = "_mnuItrXMLimport_0"
        Me._mnuItrXMLimport_0.Size = New System.Drawing.Size(280, 22)
        Me._mnuItrXMLimport_0.Tag = "CUR_SNGLE_XML_DWNLOD_IMPRT"
        Me._mnuItrXMLimport_0.Text = "Download && import - Current assessee"
        Me._mnuItrXMLimport_0.Visible = False
        '
        '_mnuItrXMLimport_1
        '
        Me.mnuItrXMLimport.SetIndex(Me._mnuItrXMLimport_1, CType(1, Short))
        Me._mnuItrXMLimport_1.Name = "_mnuItrXMLimport_1"
        Me._mnuItrXMLimport_1.Size = New System.Drawing.Size(280, 22)
        Me._mnuItrXMLimport_1.Tag = "DIFF_SNGLE_XML_DWNLOD_IMPRT"
        Me._mnuItrXMLimport_1.Text = "                                  - Different assessee"
        Me._mnuItrXMLimport_1.Visible = False
        '
        '_mnuItrXMLimport_2
        '
        Me.mnuItrXMLimport.SetIndex(Me._mnuItrXMLimport_2, CType(2, Short))
        Me._mnuItrXMLimport_2.Name = "_mnuItrXMLimport_2"
        Me._mnuItrXMLimport_2.Size = New System.Drawing.Size(280, 22)
        Me._mnuItrXMLimport_2.Tag = "MASS_XML_DOWNLOAD_IMPORT"
        Me._mnuItrXMLimport_2.Text = "                                  - Multiple assessees"
        Me._mnuItrXMLimport_2.Visible = False
        '
        '_mnuItrXMLimport_3
        '
        Me.mnuItrXMLimport.SetIndex(Me._mnuItrXMLimport_3, CType(3, Short))
        Me._mnuItrXMLimport_3.Name = "_mnuItrXMLimport_3"
        Me._mnuItrXMLimport_3.Size = New System.Drawing.Size(280, 22)
        Me._mnuItrXMLimport_3.Tag = "UPDTCONVDB2013ABOVE"
        Me._mnuItrXMLimport_3.Text = "Import only"
        '
        '_mnusubtools_24
        '
        Me._mnusubtools_24.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnu3cdJSONimport_0, Me._mnu3cdJSONimport_1})
        Me.mnusubtools.SetIndex(Me._mnusubtools_24, CType(24, Short))
        Me._mnusubtools_24.Name = "_mnusubtools_24"
        Me._mnusubtools_24.Size = New System.Drawing.Size(278, 22)
        Me._mnusubtools_24.Tag = "IT_3CD_IMPORTFROMJSON"
        Me._mnusubtools_24.Text = "Import from 3CD JSON"
        Me._mnusubtools_24.Visible = False
        '
        '_mnu3cdJSONimport_0
        '
        Me.mnu3cdJSONimport.SetIndex(Me._mnu3cdJSONimport_0, CType(0, Short))
        Me._mnu3cdJSONimport_0.Name = "_mnu3cdJSONimport_0"
        Me._mnu3cdJSONimport_0.Size = New System.Drawing.Size(190, 22)
        Me._mnu3cdJSONimport_0.Tag = "3CD_JSON_DWNLOD_IMPRT"
        Me._mnu3cdJSONimport_0.Text = "Download and Import"
        '
        '_mnu3cdJSONimport_1
        '
        Me.mnu3cdJSONimport.SetIndex(Me._mnu3cdJSONimport_1, CType(1, Short))
        Me._mnu3cdJSONimport_1.Name = "_mnu3cdJSONimport_1"
        Me._mnu3cdJSONimport_1.Size = New System.Drawing.Size(190, 22)
        Me._mnu3cdJSONimport_1.Tag = "3CD_JSON_IMPRT"
        Me._mnu3cdJSONimport_1.Text = "Import only"
        '
        '_mnusubtools_25
        '
        Me.mnusubtools.SetIndex(Me._mnusubtools_25, CType(25, Short))
        Me._mnusubtools_25.Name = "_mnusubtools_25"
        Me._mnusubtools_25.Size = New System.Drawing.Size(278, 22)
        Me._mnusubtools_25.Tag = "EXPORTTOTDS"
        Me._mnusubtools_25.Text = "&Export to TDS"
        '
        '_mnusubtools_26
        '
        Me.mnusubtools.SetIndex(Me._mnusubtools_26, CType(26, Short))
        Me._mnusubtools_26.Name = "_mnusubtools_26"
        Me._mnusubtools_26.Size = New System.Drawing.Size(278, 22)
        Me._mnusubtools_26.Tag = "XMLIMPORT"
        Me._mnusubtools_26.Text = "Import Data from Welrezo TDS "
        '
        '_mnusubtools_27
        '
        Me._mnusubtools_27.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnuToolsOthers_0, Me._mnuToolsOthers_1, Me._mnuToolsOthers_2, Me._mnuToolsOthers_3, Me._mnuToolsOthers_4, Me._mnuToolsOthers_5, Me._mnuToolsOthers_6, Me._mnuToolsOthers_7})
        Me.mnusubtools.SetIndex(Me._mnusubtools_27, CType(27, Short))
        Me._mnusubtools_27.Name = "_mnusubtools_27"
        Me._mnusubtools_27.Size = New System.Drawing.Size(278, 22)
        Me._mnusubtools_27.Tag = "TOOL_OTHERS"
        Me._mnusubtools_27.Text = "Others"
        '
        '_mnuToolsOthers_0
        '
        Me.mnuToolsOthers.SetIndex(Me._mnuToolsOthers_0, CType(0, Short))
        Me._mnuToolsOthers_0.Name = "_mnuToolsOthers_0"
        Me._mnuToolsOthers_0.Size = New System.Drawing.Size(243, 22)
        Me._mnuToolsOthers_0.Tag = "IMAGETOPDF"
        Me._mnuToolsOthers_0.Text = "Image to Pdf converter"
        '
        '_mnuToolsOthers_1
        '
        Me._mnuToolsOthers_1.Enabled = False
        Me.mnuToolsOthers.SetIndex(Me._mnuToolsOthers_1, CType(1, Short))
        Me._mnuToolsOthers_1.Name = "_mnuToolsOthers_1"
        Me._mnuToolsOthers_1.Size = New System.Drawing.Size(243, 22)
        Me._mnuToolsOthers_1.Tag = "COLORSET"
        Me._mnuToolsOthers_1.Text = "&Color Settings"
        '
        '_mnuToolsOthers_2
        '
        Me._mnuToolsOthers_2.Enabled = False
        Me.mnuToolsOthers.SetIndex(Me._mnuToolsOthers_2, CType(2, Short))
        Me._mnuToolsOthers_2.Name = "_mnuToolsOthers_2"
        Me._mnuToolsOthers_2.Size = New System.Drawing.Size(243, 22)
        Me._mnuToolsOthers_2.Tag = "MASSPAN"
        Me._mnuToolsOthers_2.Text = "Mass PAN Validation"
        '
        '_mnuToolsOthers_3
        '
        Me.mnuToolsOthers.SetIndex(Me._mnuToolsOthers_3, CType(3, Short))
        Me._mnuToolsOthers_3.Name = "_mnuToolsOthers_3"
        Me._mnuToolsOthers_3.Size = New System.Drawing.Size(243, 22)
        Me._mnuToolsOthers_3.Tag = "SIGNXML"
        Me._mnuToolsOthers_3.Text = "Digital Signature Utility"
        Me._mnuToolsOthers_3.Visible = False
        '
        '_mnuToolsOthers_4
        '
        Me.mnuToolsOthers.SetIndex(Me._mnuToolsOthers_4, CType(4, Short))
        Me._mnuToolsOthers_4.Name = "_mnuToolsOthers_4"
        Me._mnuToolsOthers_4.Size = New System.Drawing.Size(243, 22)
        Me._mnuToolsOthers_4.Tag = "COPYXML"
        Me._mnuToolsOthers_4.Text = "Copy DSC Software"
        Me._mnuToolsOthers_4.Visible = False
        '
        '_mnuToolsOthers_5
        '
        Me.mnuToolsOthers.SetIndex(Me._mnuToolsOthers_5, CType(5, Short))
        Me._mnuToolsOthers_5.Name = "_mnuToolsOthers_5"
        Me._mnuToolsOthers_5.Size = New System.Drawing.Size(243, 22)
        Me._mnuToolsOthers_5.Tag = "MERGEDB"
        Me._mnuToolsOthers_5.Text = "MIS Merge"
        '
        '_mnuToolsOthers_6
        '
        Me.mnuToolsOthers.SetIndex(Me._mnuToolsOthers_6, CType(6, Short))
        Me._mnuToolsOthers_6.Name = "_mnuToolsOthers_6"
        Me._mnuToolsOthers_6.Size = New System.Drawing.Size(243, 22)
        Me._mnuToolsOthers_6.Tag = "UPDATMIS"
        Me._mnuToolsOthers_6.Text = "Update changes in MIS instantly"
        '
        '_mnuToolsOthers_7
        '
        Me.mnuToolsOthers.SetIndex(Me._mnuToolsOthers_7, CType(7, Short))
        Me._mnuToolsOthers_7.Name = "_mnuToolsOthers_7"
        Me._mnuToolsOthers_7.Size = New System.Drawing.Size(243, 22)
        Me._mnuToolsOthers_7.Tag = "MISDATA"
        Me._mnuToolsOthers_7.Text = "Recreate MIS data"
        '
        '_mnusubtools_28
        '
        Me.mnusubtools.SetIndex(Me._mnusubtools_28, CType(28, Short))
        Me._mnusubtools_28.Name = "_mnusubtools_28"
        Me._mnusubtools_28.Size = New System.Drawing.Size(278, 22)
        Me._mnusubtools_28.Tag = "BANK_IFSC"
        Me._mnusubtools_28.Text = "Bank-IFSC / BSR Code"
        '
        '_mnusubtools_29
        '
        Me._mnusubtools_29.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnusharePermission_0, Me._mnusharePermission_1})
        Me.mnusubtools.SetIndex(Me._mnusubtools_29, CType(29, Short))
        Me._mnusubtools_29.Name = "_mnusubtools_29"
        Me._mnusubtools_29.Size = New System.Drawing.Size(278, 22)
        Me._mnusubtools_29.Tag = "SHAREFOLDERS"
        Me._mnusubtools_29.Text = "Share Welrezo folders"
        '
        '_mnusharePermission_0
        '
        Me._mnusharePermission_0.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnusharefolders_0, Me._mnusharefolders_1})
        Me.mnusharePermission.SetIndex(Me._mnusharePermission_0, CType(0, Short))
        Me._mnusharePermission_0.Name = "_mnusharePermission_0"
        Me._mnusharePermission_0.Size = New System.Drawing.Size(187, 22)
        Me._mnusharePermission_0.Text = "Share and Permission"
        '
        '_mnusharefolders_0
        '
        Me.mnusharefolders.SetIndex(Me._mnusharefolders_0, CType(0, Short))
        Me._mnusharefolders_0.Name = "_mnusharefolders_0"
        Me._mnusharefolders_0.Size = New System.Drawing.Size(148, 22)
        Me._mnusharefolders_0.Tag = "SHARE_AUTO"
        Me._mnusharefolders_0.Text = "Automatically"
        '
        '_mnusharefolders_1
        '
        Me.mnusharefolders.SetIndex(Me._mnusharefolders_1, CType(1, Short))
        Me._mnusharefolders_1.Name = "_mnusharefolders_1"
        Me._mnusharefolders_1.Size = New System.Drawing.Size(148, 22)
        Me._mnusharefolders_1.Tag = "SHARE_MANUAL"
        Me._mnusharefolders_1.Text = "Manually"
        '
        '_mnusharePermission_1
        '
        Me._mnusharePermission_1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnuPermission_0, Me._mnuPermission_1})
        Me.mnusharePermission.SetIndex(Me._mnusharePermission_1, CType(1, Short))
        Me._mnusharePermission_1.Name = "_mnusharePermission_1"
        Me._mnusharePermission_1.Size = New System.Drawing.Size(187, 22)
        Me._mnusharePermission_1.Text = "Permission Only"
        '
        '_mnuPermission_0
        '
        Me.mnuPermission.SetIndex(Me._mnuPermission_0, CType(0, Short))
        Me._mnuPermission_0.Name = "_mnuPermission_0"
        Me._mnuPermission_0.Size = New System.Drawing.Size(148, 22)
        Me._mnuPermission_0.Tag = "PERMISSION_AUTO"
        Me._mnuPermission_0.Text = "Automatically"
        '
        '_mnuPermission_1
        '
        Me.mnuPermission.SetIndex(Me._mnuPermission_1, CType(1, Short))
        Me._mnuPermission_1.Name = "_mnuPermission_1"
        Me._mnuPermission_1.Size = New System.Drawing.Size(148, 22)
        Me._mnuPermission_1.Tag = "PERMISSION_MANUAL"
        Me._mnuPermission_1.Text = "Manually"
        '
        '_mnusubtools_30
        '
        Me.mnusubtools.SetIndex(Me._mnusubtools_30, CType(30, Short))
        Me._mnusubtools_30.Name = "_mnusubtools_30"
        Me._mnusubtools_30.Size = New System.Drawing.Size(278, 22)
        Me._mnusubtools_30.Tag = "SHAREFOLDERSMANUALLY"
        Me._mnusubtools_30.Text = "Share Welrezo folders - Manually"
        Me._mnusubtools_30.Visible = False
        '
        '_mnusubtools_31
        '
        Me.mnusubtools.SetIndex(Me._mnusubtools_31, CType(31, Short))
        Me._mnusubtools_31.Name = "_mnusubtools_31"
        Me._mnusubtools_31.Size = New System.Drawing.Size(278, 22)
        Me._mnusubtools_31.Tag = "DATABASE_SETTINGS"
        Me._mnusubtools_31.Text = "Database Settings"
        '
        'mnuhelp
        '
        Me.mnuhelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnuHelpArray_0, Me._mnuHelpArray_1, Me._mnuHelpArray_2, Me._mnuHelpArray_3, Me._mnuHelpArray_4, Me._mnuHelpArray_5, Me._mnuHelpArray_6, Me._mnuHelpArray_7, Me._mnuHelpArray_8, Me._mnuHelpArray_9, Me._mnuHelpArray_10, Me._mnuHelpArray_11, Me._mnuHelpArray_12, Me._mnuHelpArray_13, Me._mnuHelpArray_14, Me._mnuHelpArray_15, Me._mnuHelpArray_16, Me._mnuHelpArray_17, Me._mnuHelpArray_18, Me._mnuHelpArray_19, Me._mnuHelpArray_20, Me._mnuHelpArray_21, Me._mnuHelpArray_22, Me._mnuHelpArray_23, Me._mnuHelpArray_24, Me._mnuHelpArray_25, Me._mnuHelpArray_26, Me._mnuHelpArray_27, Me._mnuHelpArray_28, Me._mnuHelpArray_29, Me._mnuHelpArray_30, Me._mnuHelpArray_31})
        Me.mnuhelp.MergeAction = System.Windows.Forms.MergeAction.Remove
        Me.mnuhelp.Name = "mnuhelp"
        Me.mnuhelp.Size = New System.Drawing.Size(44, 20)
        Me.mnuhelp.Text = "Help"
        Me.mnuhelp.Visible = False
        '
        '_mnuHelpArray_0
        '
        Me.mnuHelpArray.SetIndex(Me._mnuHelpArray_0, CType(0, Short))
        Me._mnuHelpArray_0.Name = "_mnuHelpArray_0"
        Me._mnuHelpArray_0.Size = New System.Drawing.Size(226, 22)
        Me._mnuHelpArray_0.Tag = "CALLMANAGER"
        Me._mnuHelpArray_0.Text = "&Query manager"
        '
        '_mnuHelpArray_1
        '
        Me.mnuHelpArray.SetIndex(Me._mnuHelpArray_1, CType(1, Short))
        Me._mnuHelpArray_1.Name = "_mnuHelpArray_1"
        Me._mnuHelpArray_1.ShortcutKeyDisplayString = "F1"
    End Sub
End Class
