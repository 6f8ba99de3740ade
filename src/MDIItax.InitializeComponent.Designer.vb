Partial Friend Class MDIItax
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.MainMenu1 = New System.Windows.Forms.MenuStrip
		Me.mnuonline = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray_0 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray26AS_0 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray26AS_1 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray26AS_2 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray26AS_3 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray26AS_4 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray26ASNxtYr_0 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray26ASNxtYr_1 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray_1 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArrayAis_0 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArrayAis_1 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArrayAis_2 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArrayAis_3 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArrayAis_4 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArrayAis_5 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray_2 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuProcessingStatusArray_0 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuProcessingStatusArray_1 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuProcessingStatusArray_2 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuProcessingStatusArray_3 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuProcessingStatusArray_4 = New System.Windows.Forms.ToolStripMenuItem
		Me.mnu_processingStatus = New System.Windows.Forms.ToolStripMenuItem
		Me.mnu_ITRStatus = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray_3 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuintimations_0 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuintimations_1 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuintimations_2 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuintimations_3 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuintimations_4 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuintimations_5 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray_47 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnueproceeding_0 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnueproceeding_1 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnueproceeding_2 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnueproceeding_3 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray_4 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray_5 = New System.Windows.Forms.ToolStripSeparator
		Me._mnuOnlineArray_6 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray_7 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray_Password_0 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray_Password_1 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray_Password_2 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray_Password_3 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray_Password_4 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray_8 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray_9 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuITRArray_0 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuITRArray_1 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuITRArray_2 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuITRArray_3 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray_10 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray_download_XML_PDF_0 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray_download_XML_PDF_1 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray_11 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray_12 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray_13 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray_14 = New System.Windows.Forms.ToolStripSeparator
		Me._mnuOnlineArray_15 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray_16 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray_Chrome_0 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray_Chrome_1 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray_17 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray_18 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray_19 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuERI_Reports_0 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuERI_Reports_1 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray_20 = New System.Windows.Forms.ToolStripSeparator
		Me._mnuOnlineArray_21 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray_CA_1 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray_CA_2 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray_CA_3 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray_CA_addca_0 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray_CA_addca_1 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray_CA_4 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineCA_UDIN_Array_1 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineCA_UDIN_Array_2 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineCA_UDIN_Array_3 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineCA_UDIN_Array_4 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineCA_UDIN_Array_5 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineCA_UDIN_Array_6 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray_CA_5 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray_CA_6 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray_CA_7 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray_CA_8 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray_CA_9 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray_CA_10 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray_22 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray_23 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray_24 = New System.Windows.Forms.ToolStripMenuItem
		Me._Mnu_everifyReturn_0 = New System.Windows.Forms.ToolStripMenuItem
		Me._Mnu_everifyReturn_1 = New System.Windows.Forms.ToolStripMenuItem
		Me._Mnu_everifyReturn_2 = New System.Windows.Forms.ToolStripMenuItem
		Me._Mnu_everifyReturn_3 = New System.Windows.Forms.ToolStripMenuItem
		Me._Mnu_everifyReturn_4 = New System.Windows.Forms.ToolStripMenuItem
		Me._Mnu_everifyReturn_5 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray_25 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnu_GST_array_0 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnu_GST_array_1 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray_26 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray_27 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray_28 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnu_Representative_Array_0 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnu_Representative_Array_1 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnu_Representative_Array_2 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnu_Representative_Array_3 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray_29 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray_Others_1 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray_Others_2 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray_Others_3 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray_Others_4 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray_Others_5 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray_Others_6 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray_Others_7 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray_Others_8 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray_Others_9 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray_Others_10 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray_30 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray_31 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray_32 = New System.Windows.Forms.ToolStripSeparator
		Me._mnuOnlineArray_33 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray_34 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuGSTpayment_0 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuGSTpayment_1 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuGSTpayment_2 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray_35 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray_36 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnu_einvce_0 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnu_einvce_1 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnu_einvce_2 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnucancelirn_0 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnucancelirn_1 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnu_einvce_3 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnu_einvce_4 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnu_einvce_5 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnupswd_0 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnupswd_1 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnu_einvce_6 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray_37 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnu_gst_e_way_0 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnu_gst_e_way_1 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnu_gst_e_way_2 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnu_e_way_pswd_0 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnu_e_way_pswd_1 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnu_e_way_pswd_2 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnu_gst_e_way_3 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnu_sub_gst_udin_arr_0 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnu_sub_gst_udin_arr_1 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnu_sub_gst_udin_arr_2 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnu_sub_gst_udin_arr_3 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray_38 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray_39 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray_40 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuGSTotherreg_0 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuGSTotherreg_1 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuGSTotherreg_2 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray_41 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuGSTService_0 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuGSTService_1 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuGSTService_2 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray_42 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuGSTLedgers_0 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuGSTLedgers_1 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuGSTLedgers_2 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray_43 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray_44 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuGSTpasswrdSub_0 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuGSTpasswrdSub_1 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuGSTpasswrdSub_2 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuGSTpasswrdSub_3 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray_45 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnu_gstereturnfiledstatus_0 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnu_gstereturnfiledstatus_1 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOnlineArray_46 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuGSTusrsrvcs_0 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuGSTusrsrvcs_1 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuGSTusrsrvcs_2 = New System.Windows.Forms.ToolStripMenuItem
		Me.mnuview = New System.Windows.Forms.ToolStripMenuItem
		Me._mnusubviews_0 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnusubviews_1 = New System.Windows.Forms.ToolStripMenuItem
		Me._MnuTrialBalanceView_0 = New System.Windows.Forms.ToolStripMenuItem
		Me._MnuTrialBalanceView_1 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnusubviews_2 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnusubviews_4 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnusubviews_5 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnusubviews_6 = New System.Windows.Forms.ToolStripSeparator
		Me._mnusubviews_7 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnusubviews_8 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnusubviews_9 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnusubviews_10 = New System.Windows.Forms.ToolStripSeparator
		Me._mnusubviews_11 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnusubviews_12 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnusubviews_13 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnusubviews_14 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnusubviews_15 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnusubviews_16 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuITRMIS_0 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuITRMIS_1 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnusubviews_17 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnusubviews_18 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnusubviews_19 = New System.Windows.Forms.ToolStripSeparator
		Me._mnusubviews_20 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnusubviews_21 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnusubviews_22 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnusubviews_23 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnusubviews_24 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnusubviews_25 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnusubviews_26 = New System.Windows.Forms.ToolStripSeparator
		Me._mnusubviews_27 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnusubviews_28 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnusubviews_29 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnusubviews_30 = New System.Windows.Forms.ToolStripSeparator
		Me._mnusubviews_31 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnusubviews_32 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnusubviews_33 = New System.Windows.Forms.ToolStripSeparator
		Me._mnusubviews_34 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnusubviews_35 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnusubviews_36 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnusubviews_37 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnusubviews_38 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnusubviews_39 = New System.Windows.Forms.ToolStripMenuItem
		Me.mnutools = New System.Windows.Forms.ToolStripMenuItem
		Me._mnusubtools_0 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnusubtools_1 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnusubtools_2 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnusubtools_3 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnusubtools_4 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnusubtools_5 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnusubtools_6 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnusubtools_7 = New System.Windows.Forms.ToolStripSeparator
		Me._mnusubtools_8 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnusubtools_9 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnusubtools_10 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnusubtools_11 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnusubtools_12 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnusubtools_13 = New System.Windows.Forms.ToolStripSeparator
		Me._mnusubtools_14 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnusubtools_15 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnusubtools_16 = New System.Windows.Forms.ToolStripSeparator
		Me._mnusubtools_17 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnusubtools_18 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnusubtools_19 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnusubtools_20 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnusubtools_21 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnusubtools_22 = New System.Windows.Forms.ToolStripSeparator
		Me._mnusubtools_23 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuItrXMLimport_0 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuItrXMLimport_1 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuItrXMLimport_2 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuItrXMLimport_3 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnusubtools_24 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnu3cdJSONimport_0 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnu3cdJSONimport_1 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnusubtools_25 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnusubtools_26 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnusubtools_27 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuToolsOthers_0 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuToolsOthers_1 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuToolsOthers_2 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuToolsOthers_3 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuToolsOthers_4 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuToolsOthers_5 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuToolsOthers_6 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuToolsOthers_7 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnusubtools_28 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnusubtools_29 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnusharePermission_0 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnusharefolders_0 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnusharefolders_1 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnusharePermission_1 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuPermission_0 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuPermission_1 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnusubtools_30 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnusubtools_31 = New System.Windows.Forms.ToolStripMenuItem
		Me.mnuhelp = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuHelpArray_0 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuHelpArray_1 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuHelpArray_2 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuHelpArray_3 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuHelpArray_4 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuHelpArray_5 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuHelpArray_6 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuHelpArray_7 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuHelpArray_8 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuHelpArray_9 = New System.Windows.Forms.ToolStripSeparator
		Me._mnuHelpArray_10 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuHelpArray_11 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuHelpArray_12 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuHelpArray_13 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuHelpArray_14 = New System.Windows.Forms.ToolStripSeparator
		Me._mnuHelpArray_15 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuHelpArray_16 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuHelpArray_17 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuHelpArray_18 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuHelpArray_19 = New System.Windows.Forms.ToolStripSeparator
		Me._mnuHelpArray_20 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuHelpArray_21 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuHelpArray_22 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuHelpArray_23 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuHelpArray_24 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuHelpArray_25 = New System.Windows.Forms.ToolStripSeparator
		Me._mnuHelpArray_26 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOtherArray_1 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOtherArray_2 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuOtherArray_3 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuHelpArray_27 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuHelpArray_28 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuHelpArray_29 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuHelpArray_30 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnuHelpArray_31 = New System.Windows.Forms.ToolStripMenuItem
		Me.mnutbform26as = New System.Windows.Forms.ToolStripMenuItem
		Me._mnutbform26asarray_0 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnutbform26asarray_1 = New System.Windows.Forms.ToolStripSeparator
		Me._mnutbform26asarray_2 = New System.Windows.Forms.ToolStripMenuItem
		Me._mnutbform26asarray_3 = New System.Windows.Forms.ToolStripMenuItem
		Me.Msfg_digestlog = New AxwingridCAERPV1.Axwingrid
		Me.Toolbar1 = New System.Windows.Forms.GroupBox
		Me.msfg_webconfigCearp = New AxwingridCAERPV1.Axwingrid
		Me.MSFG_GSTOrg = New AxwingridCAERPV1.Axwingrid
		Me.MSFG_GST = New AxwingridCAERPV1.Axwingrid
		Me.msfg_DateTimeInfo = New AxwingridCAERPV1.Axwingrid
		Me.MSHFlexGrid1 = New AxwingridCAERPV1.Axwingrid
		Me.MSFGformsTemp = New AxwingridCAERPV1.Axwingrid
		Me.Msfg_AllUser = New AxwingridCAERPV1.Axwingrid
		Me.Msfg_AppInfo = New AxwingridCAERPV1.Axwingrid
		Me.Msfg_ServerSetting = New AxwingridCAERPV1.Axwingrid
		Me.MSFG_DPList = New AxwingridCAERPV1.Axwingrid
		Me._MSFGSWB4YRCH_2 = New AxwingridCAERPV1.Axwingrid
		Me._MSFGSWB4YRCH_1 = New AxwingridCAERPV1.Axwingrid
		Me.MSFGrecreateOthers = New AxwingridCAERPV1.Axwingrid
		Me.MSFGserverInfo = New AxwingridCAERPV1.Axwingrid
		Me.MsfgLinkedwindow = New AxwingridCAERPV1.Axwingrid
		Me.msfgXlReport = New AxwingridCAERPV1.Axwingrid
		Me.msfgMISData = New AxwingridCAERPV1.Axwingrid
		Me.MsfgUndo = New AxwingridCAERPV1.Axwingrid
		Me.msfg_ITRmsgs = New AxwingridCAERPV1.Axwingrid
		Me._MSFGFRM1B4YRCH_0 = New AxwingridCAERPV1.Axwingrid
		Me._MSFGFRM1B4YRCH_2 = New AxwingridCAERPV1.Axwingrid
		Me._MSFGFRM1B4YRCH_1 = New AxwingridCAERPV1.Axwingrid
		Me._MSFGFRM1_0 = New AxwingridCAERPV1.Axwingrid
		Me._MSFGFRM1_1 = New AxwingridCAERPV1.Axwingrid
		Me._MSFGFRM1_2 = New AxwingridCAERPV1.Axwingrid
		Me.msfg_format = New AxwingridCAERPV1.Axwingrid
		Me.MSFG_TMP_Forms = New AxwingridCAERPV1.Axwingrid
		Me.MSFGYRCH = New AxwingridCAERPV1.Axwingrid
		Me._GrdTrBalMain_1 = New AxwingridCAERPV1.Axwingrid
		Me._GrdTrBalMain_0 = New AxwingridCAERPV1.Axwingrid
		Me.msfgtmpInfo = New AxwingridCAERPV1.Axwingrid
		Me.MsfgRecent = New AxwingridCAERPV1.Axwingrid
		Me.MSFGforms = New AxwingridCAERPV1.Axwingrid
		Me.Msfg_UserInfo = New AxwingridCAERPV1.Axwingrid
		Me.Msfg_reportmorcols = New AxwingridCAERPV1.Axwingrid
		Me.MSFG_report = New AxwingridCAERPV1.Axwingrid
		Me.MSFG_Pinfo = New AxwingridCAERPV1.Axwingrid
		Me.msfg_kts = New AxwingridCAERPV1.Axwingrid
		Me.msfg_bkup = New AxwingridCAERPV1.Axwingrid
		Me.msfg_menulist = New AxwingridCAERPV1.Axwingrid
		Me._MSFGSWB4YRCH_3 = New AxwingridCAERPV1.Axwingrid
		Me.msfgblockcheck = New AxwingridCAERPV1.Axwingrid
		Me.Msfg_webblock = New AxwingridCAERPV1.Axwingrid
		Me.Msfg_uploadcount = New AxwingridCAERPV1.Axwingrid
		Me.GrdTrBalMain = New AxwingridArray(Me.components)
		Me.MSFGFRM1 = New AxwingridArray(Me.components)
		Me.MSFGFRM1B4YRCH = New AxwingridArray(Me.components)
		Me.MSFGSWB4YRCH = New AxwingridArray(Me.components)
		Me.MnuTrialBalanceView = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
		Me.Mnu_everifyReturn = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
		Me.mnu3cdJSONimport = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
		Me.mnuERI_Reports = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
		Me.mnuGSTLedgers = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
		Me.mnuGSTService = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
		Me.mnuGSTotherreg = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
		Me.mnuGSTpasswrdSub = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
		Me.mnuGSTpayment = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
		Me.mnuGSTusrsrvcs = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
		Me.mnuHelpArray = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
		Me.mnuITRArray = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
		Me.mnuITRMIS = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
		Me.mnuItrXMLimport = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
		Me.mnuOnlineArray = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
		Me.mnuOnlineArray26AS = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
		Me.mnuOnlineArray26ASNxtYr = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
		Me.mnuOnlineArrayAis = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
		Me.mnuOnlineArray_CA = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
		Me.mnuOnlineArray_CA_addca = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
		Me.mnuOnlineArray_Chrome = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
		Me.mnuOnlineArray_Others = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
		Me.mnuOnlineArray_Password = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
		Me.mnuOnlineArray_download_XML_PDF = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
		Me.mnuOnlineCA_UDIN_Array = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
		Me.mnuOtherArray = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
		Me.mnuPermission = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
		Me.mnuProcessingStatusArray = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
		Me.mnuSrvcTx = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
		Me.mnuToolsOthers = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
		Me.mnu_GST_array = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
		Me.mnu_Representative_Array = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
		Me.mnu_e_way_pswd = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
		Me.mnu_einvce = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
		Me.mnu_gst_e_way = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
		Me.mnu_gstereturnfiledstatus = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
		Me.mnu_sub_gst_udin_arr = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
		Me.mnucancelirn = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
		Me.mnuintimations = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
		Me.mnupswd = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
		Me.mnusharePermission = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
		Me.mnusharefolders = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
		Me.mnusubtools = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
		Me.mnusubviews = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
		Me.mnutbform26asarray = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
		Me.Label1 = New System.Windows.Forms.Label
		Me._mnusubviews_40 = New System.Windows.Forms.ToolStripMenuItem
		Me.MainMenu1.SuspendLayout()
		CType(Me.Msfg_digestlog, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.Toolbar1.SuspendLayout()
		CType(Me.msfg_webconfigCearp, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.MSFG_GSTOrg, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.MSFG_GST, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.msfg_DateTimeInfo, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.MSHFlexGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.MSFGformsTemp, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.Msfg_AllUser, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.Msfg_AppInfo, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.Msfg_ServerSetting, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.MSFG_DPList, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._MSFGSWB4YRCH_2, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._MSFGSWB4YRCH_1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.MSFGrecreateOthers, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.MSFGserverInfo, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.MsfgLinkedwindow, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.msfgXlReport, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.msfgMISData, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.MsfgUndo, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.msfg_ITRmsgs, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._MSFGFRM1B4YRCH_0, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._MSFGFRM1B4YRCH_2, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._MSFGFRM1B4YRCH_1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._MSFGFRM1_0, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._MSFGFRM1_1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._MSFGFRM1_2, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.msfg_format, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.MSFG_TMP_Forms, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.MSFGYRCH, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._GrdTrBalMain_1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._GrdTrBalMain_0, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.msfgtmpInfo, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.MsfgRecent, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.MSFGforms, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.Msfg_UserInfo, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.Msfg_reportmorcols, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.MSFG_report, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.MSFG_Pinfo, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.msfg_kts, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.msfg_bkup, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.msfg_menulist, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._MSFGSWB4YRCH_3, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.msfgblockcheck, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.Msfg_webblock, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.Msfg_uploadcount, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.GrdTrBalMain, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.MSFGFRM1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.MSFGFRM1B4YRCH, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.MSFGSWB4YRCH, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.MnuTrialBalanceView, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.Mnu_everifyReturn, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnu3cdJSONimport, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnuERI_Reports, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnuGSTLedgers, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnuGSTService, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnuGSTotherreg, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnuGSTpasswrdSub, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnuGSTpayment, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnuGSTusrsrvcs, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnuHelpArray, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnuITRArray, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnuITRMIS, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnuItrXMLimport, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnuOnlineArray, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnuOnlineArray26AS, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnuOnlineArray26ASNxtYr, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnuOnlineArrayAis, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnuOnlineArray_CA, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnuOnlineArray_CA_addca, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnuOnlineArray_Chrome, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnuOnlineArray_Others, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnuOnlineArray_Password, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnuOnlineArray_download_XML_PDF, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnuOnlineCA_UDIN_Array, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnuOtherArray, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnuPermission, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnuProcessingStatusArray, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnuSrvcTx, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnuToolsOthers, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnu_GST_array, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnu_Representative_Array, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnu_e_way_pswd, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnu_einvce, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnu_gst_e_way, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnu_gstereturnfiledstatus, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnu_sub_gst_udin_arr, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnucancelirn, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnuintimations, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnupswd, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnusharePermission, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnusharefolders, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnusubtools, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnusubviews, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnutbform26asarray, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'MainMenu1
		'
		Me.MainMenu1.AutoSize = False
		Me.MainMenu1.Dock = System.Windows.Forms.DockStyle.None
		Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuonline, Me.mnuview, Me.mnutools, Me.mnuhelp, Me.mnutbform26as})
		Me.MainMenu1.Location = New System.Drawing.Point(0, 0)
		Me.MainMenu1.Name = "MainMenu1"
		Me.MainMenu1.Size = New System.Drawing.Size(200, 24)
		Me.MainMenu1.TabIndex = 46
		Me.MainMenu1.Visible = False
		'
		'mnuonline
		'
		Me.mnuonline.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnuOnlineArray_0, Me._mnuOnlineArray_1, Me._mnuOnlineArray_2, Me._mnuOnlineArray_3, Me._mnuOnlineArray_47, Me._mnuOnlineArray_4, Me._mnuOnlineArray_5, Me._mnuOnlineArray_6, Me._mnuOnlineArray_7, Me._mnuOnlineArray_8, Me._mnuOnlineArray_9, Me._mnuOnlineArray_10, Me._mnuOnlineArray_11, Me._mnuOnlineArray_12, Me._mnuOnlineArray_13, Me._mnuOnlineArray_14, Me._mnuOnlineArray_15, Me._mnuOnlineArray_16, Me._mnuOnlineArray_17, Me._mnuOnlineArray_18, Me._mnuOnlineArray_19, Me._mnuOnlineArray_20, Me._mnuOnlineArray_21, Me._mnuOnlineArray_22, Me._mnuOnlineArray_23, Me._mnuOnlineArray_24, Me._mnuOnlineArray_25, Me._mnuOnlineArray_26, Me._mnuOnlineArray_27, Me._mnuOnlineArray_28, Me._mnuOnlineArray_29, Me._mnuOnlineArray_30, Me._mnuOnlineArray_31, Me._mnuOnlineArray_32, Me._mnuOnlineArray_33, Me._mnuOnlineArray_34, Me._mnuOnlineArray_35, Me._mnuOnlineArray_36, Me._mnuOnlineArray_37, Me._mnuOnlineArray_38, Me._mnuOnlineArray_39, Me._mnuOnlineArray_40, Me._mnuOnlineArray_41, Me._mnuOnlineArray_42, Me._mnuOnlineArray_43, Me._mnuOnlineArray_44, Me._mnuOnlineArray_45, Me._mnuOnlineArray_46})
		Me.mnuonline.MergeAction = System.Windows.Forms.MergeAction.Remove
		Me.mnuonline.Name = "mnuonline"
		Me.mnuonline.Size = New System.Drawing.Size(54, 20)
		Me.mnuonline.Text = "Online"
		Me.mnuonline.Visible = False
		'
		'_mnuOnlineArray_0
		'
		Me._mnuOnlineArray_0.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnuOnlineArray26AS_0, Me._mnuOnlineArray26AS_1, Me._mnuOnlineArray26AS_2, Me._mnuOnlineArray26AS_3, Me._mnuOnlineArray26AS_4})
		Me.mnuOnlineArray.SetIndex(Me._mnuOnlineArray_0, CType(0, Short))
		Me._mnuOnlineArray_0.Name = "_mnuOnlineArray_0"
		Me._mnuOnlineArray_0.Size = New System.Drawing.Size(283, 22)
		Me._mnuOnlineArray_0.Tag = "FORM26"
		Me._mnuOnlineArray_0.Text = "Fo&rm 26AS"
		'
		'_mnuOnlineArray26AS_0
		'
		Me.mnuOnlineArray26AS.SetIndex(Me._mnuOnlineArray26AS_0, CType(0, Short))
		Me._mnuOnlineArray26AS_0.Name = "_mnuOnlineArray26AS_0"
		Me._mnuOnlineArray26AS_0.Size = New System.Drawing.Size(157, 22)
		Me._mnuOnlineArray26AS_0.Tag = "FORM26AS"
		Me._mnuOnlineArray26AS_0.Text = "Import - Online"
		'
		'_mnuOnlineArray26AS_1
		'
		Me.mnuOnlineArray26AS.SetIndex(Me._mnuOnlineArray26AS_1, CType(1, Short))
		Me._mnuOnlineArray26AS_1.Name = "_mnuOnlineArray26AS_1"
		Me._mnuOnlineArray26AS_1.Size = New System.Drawing.Size(157, 22)
		Me._mnuOnlineArray26AS_1.Tag = "26ASTXTIMPORT"
		Me._mnuOnlineArray26AS_1.Text = "             - Offline"
		'
		'_mnuOnlineArray26AS_2
		'
		Me.mnuOnlineArray26AS.SetIndex(Me._mnuOnlineArray26AS_2, CType(2, Short))
		Me._mnuOnlineArray26AS_2.Name = "_mnuOnlineArray26AS_2"
		Me._mnuOnlineArray26AS_2.Size = New System.Drawing.Size(157, 22)
		Me._mnuOnlineArray26AS_2.Tag = "VIEW_FORM26AS"
		Me._mnuOnlineArray26AS_2.Text = " View   - Online"
		'
		'_mnuOnlineArray26AS_3
		'
		Me.mnuOnlineArray26AS.SetIndex(Me._mnuOnlineArray26AS_3, CType(3, Short))
		Me._mnuOnlineArray26AS_3.Name = "_mnuOnlineArray26AS_3"
		Me._mnuOnlineArray26AS_3.Size = New System.Drawing.Size(157, 22)
		Me._mnuOnlineArray26AS_3.Tag = "PDF_FORM26AS"
		Me._mnuOnlineArray26AS_3.Text = "Download PDF"
		'
		'_mnuOnlineArray26AS_4
		'
		Me._mnuOnlineArray26AS_4.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnuOnlineArray26ASNxtYr_0, Me._mnuOnlineArray26ASNxtYr_1})
		Me.mnuOnlineArray26AS.SetIndex(Me._mnuOnlineArray26AS_4, CType(4, Short))
		Me._mnuOnlineArray26AS_4.Name = "_mnuOnlineArray26AS_4"
		Me._mnuOnlineArray26AS_4.Size = New System.Drawing.Size(157, 22)
		Me._mnuOnlineArray26AS_4.Tag = "NEXT_26AS"
		Me._mnuOnlineArray26AS_4.Text = "AY 18-19"
		'
		'_mnuOnlineArray26ASNxtYr_0
		'
		Me.mnuOnlineArray26ASNxtYr.SetIndex(Me._mnuOnlineArray26ASNxtYr_0, CType(0, Short))
		Me._mnuOnlineArray26ASNxtYr_0.Name = "_mnuOnlineArray26ASNxtYr_0"
		Me._mnuOnlineArray26ASNxtYr_0.Size = New System.Drawing.Size(152, 22)
		Me._mnuOnlineArray26ASNxtYr_0.Tag = "VIEW_FORM26AS_NXTAY"
		Me._mnuOnlineArray26ASNxtYr_0.Text = "View - Online"
		'
		'_mnuOnlineArray26ASNxtYr_1
		'
		Me.mnuOnlineArray26ASNxtYr.SetIndex(Me._mnuOnlineArray26ASNxtYr_1, CType(1, Short))
		Me._mnuOnlineArray26ASNxtYr_1.Name = "_mnuOnlineArray26ASNxtYr_1"
		Me._mnuOnlineArray26ASNxtYr_1.Size = New System.Drawing.Size(152, 22)
		Me._mnuOnlineArray26ASNxtYr_1.Tag = "EXPORT2EXCEL_26AS_NXTAY"
		Me._mnuOnlineArray26ASNxtYr_1.Text = "Export to Excel"
		'
		'_mnuOnlineArray_1
		'
		Me._mnuOnlineArray_1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnuOnlineArrayAis_0, Me._mnuOnlineArrayAis_1, Me._mnuOnlineArrayAis_2, Me._mnuOnlineArrayAis_3, Me._mnuOnlineArrayAis_4, Me._mnuOnlineArrayAis_5})
		Me.mnuOnlineArray.SetIndex(Me._mnuOnlineArray_1, CType(1, Short))
		Me._mnuOnlineArray_1.Name = "_mnuOnlineArray_1"
		Me._mnuOnlineArray_1.Size = New System.Drawing.Size(283, 22)
		Me._mnuOnlineArray_1.Tag = "AISPDF_MAIN"
		Me._mnuOnlineArray_1.Text = "Annual Information Statement (AIS)"
		Me._mnuOnlineArray_1.Visible = False
		'
		'_mnuOnlineArrayAis_0
		'
		Me.mnuOnlineArrayAis.SetIndex(Me._mnuOnlineArrayAis_0, CType(0, Short))
		Me._mnuOnlineArrayAis_0.Name = "_mnuOnlineArrayAis_0"
		Me._mnuOnlineArrayAis_0.Size = New System.Drawing.Size(271, 22)
		Me._mnuOnlineArrayAis_0.Tag = "AIS_EXCEL"
		Me._mnuOnlineArrayAis_0.Text = "Download to Excel (for import)"
		Me._mnuOnlineArrayAis_0.Visible = False
		'
		'_mnuOnlineArrayAis_1
		'
		Me.mnuOnlineArrayAis.SetIndex(Me._mnuOnlineArrayAis_1, CType(1, Short))
		Me._mnuOnlineArrayAis_1.Name = "_mnuOnlineArrayAis_1"
		Me._mnuOnlineArrayAis_1.Size = New System.Drawing.Size(271, 22)
		Me._mnuOnlineArrayAis_1.Tag = "AIS_PDF"
		Me._mnuOnlineArrayAis_1.Text = "Download PDF    - AIS"
		'
		'_mnuOnlineArrayAis_2
		'
		Me.mnuOnlineArrayAis.SetIndex(Me._mnuOnlineArrayAis_2, CType(2, Short))
		Me._mnuOnlineArrayAis_2.Name = "_mnuOnlineArrayAis_2"
		Me._mnuOnlineArrayAis_2.Size = New System.Drawing.Size(271, 22)
		Me._mnuOnlineArrayAis_2.Tag = "TIS_SUMMARY"
		Me._mnuOnlineArrayAis_2.Text = "                              - TIS (summary)"
		'
		'_mnuOnlineArrayAis_3
		'
		Me.mnuOnlineArrayAis.SetIndex(Me._mnuOnlineArrayAis_3, CType(3, Short))
		Me._mnuOnlineArrayAis_3.Name = "_mnuOnlineArrayAis_3"
		Me._mnuOnlineArrayAis_3.Size = New System.Drawing.Size(271, 22)
		Me._mnuOnlineArrayAis_3.Tag = "AIS_OFFLINE"
		Me._mnuOnlineArrayAis_3.Text = "JSON data to Excel (for import)"
		Me._mnuOnlineArrayAis_3.Visible = False
		'
		'_mnuOnlineArrayAis_4
		'
		Me._mnuOnlineArrayAis_4.Name = "_mnuOnlineArrayAis_4"
		Me._mnuOnlineArrayAis_4.Size = New System.Drawing.Size(271, 22)
		Me._mnuOnlineArrayAis_4.Text = "Import - Advance Tax challans"
		Me._mnuOnlineArrayAis_4.Visible = False
		'
		'_mnuOnlineArrayAis_5
		'
		Me._mnuOnlineArrayAis_5.Name = "_mnuOnlineArrayAis_5"
		Me._mnuOnlineArrayAis_5.Size = New System.Drawing.Size(271, 22)
		Me._mnuOnlineArrayAis_5.Text = "             - Self Assessment Tax challans"
		Me._mnuOnlineArrayAis_5.Visible = False
		'
		'_mnuOnlineArray_2
		'
		Me._mnuOnlineArray_2.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnuProcessingStatusArray_0, Me._mnuProcessingStatusArray_1, Me._mnuProcessingStatusArray_2, Me._mnuProcessingStatusArray_3, Me._mnuProcessingStatusArray_4})
		Me.mnuOnlineArray.SetIndex(Me._mnuOnlineArray_2, CType(2, Short))
		Me._mnuOnlineArray_2.Name = "_mnuOnlineArray_2"
		Me._mnuOnlineArray_2.Size = New System.Drawing.Size(283, 22)
		Me._mnuOnlineArray_2.Tag = "ERETURN_PROCESS"
		Me._mnuOnlineArray_2.Text = "e-Return &Processing status"
		'
		'_mnuProcessingStatusArray_0
		'
		Me.mnuProcessingStatusArray.SetIndex(Me._mnuProcessingStatusArray_0, CType(0, Short))
		Me._mnuProcessingStatusArray_0.Name = "_mnuProcessingStatusArray_0"
		Me._mnuProcessingStatusArray_0.Size = New System.Drawing.Size(226, 22)
		Me._mnuProcessingStatusArray_0.Tag = "EFILINGSTATUSALL"
		Me._mnuProcessingStatusArray_0.Text = "Download - &All assessees"
		'
		'_mnuProcessingStatusArray_1
		'
		Me.mnuProcessingStatusArray.SetIndex(Me._mnuProcessingStatusArray_1, CType(1, Short))
		Me._mnuProcessingStatusArray_1.Name = "_mnuProcessingStatusArray_1"
		Me._mnuProcessingStatusArray_1.Size = New System.Drawing.Size(226, 22)
		Me._mnuProcessingStatusArray_1.Tag = "EFILINGSTATUS"
		Me._mnuProcessingStatusArray_1.Text = "Download - &Current assessee"
		'
		'_mnuProcessingStatusArray_2
		'
		Me.mnuProcessingStatusArray.SetIndex(Me._mnuProcessingStatusArray_2, CType(2, Short))
		Me._mnuProcessingStatusArray_2.Name = "_mnuProcessingStatusArray_2"
		Me._mnuProcessingStatusArray_2.Size = New System.Drawing.Size(226, 22)
		Me._mnuProcessingStatusArray_2.Tag = "VIEWEFILINGPROCESSINGSTATUS"
		Me._mnuProcessingStatusArray_2.Text = "&Show all assessees Report"
		'
		'_mnuProcessingStatusArray_3
		'
		Me.mnuProcessingStatusArray.SetIndex(Me._mnuProcessingStatusArray_3, CType(3, Short))
		Me._mnuProcessingStatusArray_3.Name = "_mnuProcessingStatusArray_3"
		Me._mnuProcessingStatusArray_3.Size = New System.Drawing.Size(226, 22)
		Me._mnuProcessingStatusArray_3.Text = "&Help"
		Me._mnuProcessingStatusArray_3.Visible = False
		'
		'_mnuProcessingStatusArray_4
		'
		Me._mnuProcessingStatusArray_4.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_processingStatus, Me.mnu_ITRStatus})
		Me.mnuProcessingStatusArray.SetIndex(Me._mnuProcessingStatusArray_4, CType(4, Short))
		Me._mnuProcessingStatusArray_4.Name = "_mnuProcessingStatusArray_4"
		Me._mnuProcessingStatusArray_4.Size = New System.Drawing.Size(226, 22)
		Me._mnuProcessingStatusArray_4.Tag = "NONEFILINGSTATUS"
		Me._mnuProcessingStatusArray_4.Text = "&Others"
		'
		'mnu_processingStatus
		'
		Me.mnu_processingStatus.Name = "mnu_processingStatus"
		Me.mnu_processingStatus.Size = New System.Drawing.Size(350, 22)
		Me.mnu_processingStatus.Text = "Re-download e-Return Processing status"
		'
		'mnu_ITRStatus
		'
		Me.mnu_ITRStatus.Name = "mnu_ITRStatus"
		Me.mnu_ITRStatus.Size = New System.Drawing.Size(350, 22)
		Me.mnu_ITRStatus.Tag = "TAGITRStatus"
		Me.mnu_ITRStatus.Text = "Check status of ITRs, not uploaded through Welrezo"
		Me.mnu_ITRStatus.TextDirection = System.Windows.Forms.ToolStripTextDirection.Horizontal
		'
		'_mnuOnlineArray_3
		'
		Me._mnuOnlineArray_3.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnuintimations_0, Me._mnuintimations_1, Me._mnuintimations_2, Me._mnuintimations_3, Me._mnuintimations_4, Me._mnuintimations_5})
		Me.mnuOnlineArray.SetIndex(Me._mnuOnlineArray_3, CType(3, Short))
		Me._mnuOnlineArray_3.Name = "_mnuOnlineArray_3"
		Me._mnuOnlineArray_3.Size = New System.Drawing.Size(283, 22)
		Me._mnuOnlineArray_3.Tag = "INTIMATION"
		Me._mnuOnlineArray_3.Text = "143(1) &Intimation "
		'
		'_mnuintimations_0
		'
		Me.mnuintimations.SetIndex(Me._mnuintimations_0, CType(0, Short))
		Me._mnuintimations_0.Name = "_mnuintimations_0"
		Me._mnuintimations_0.Size = New System.Drawing.Size(239, 22)
		Me._mnuintimations_0.Tag = "DOWNLOAD"
		Me._mnuintimations_0.Text = "Download e-mails /import"
		'
		'_mnuintimations_1
		'
		Me.mnuintimations.SetIndex(Me._mnuintimations_1, CType(1, Short))
		Me._mnuintimations_1.Name = "_mnuintimations_1"
		InitializeComponentPart2()
		InitializeComponentPart3()
		InitializeComponentPart4()
		InitializeComponentPart5()
	End Sub
#End Region
End Class
