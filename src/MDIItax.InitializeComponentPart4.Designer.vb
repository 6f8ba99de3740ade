Partial Class MDIItax
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponentPart4()
Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MDIItax))
		_mnuHelpArray_1.Size = New System.Drawing.Size(226, 22)
		_mnuHelpArray_1.Tag = "HELPTOPIC"
		_mnuHelpArray_1.Text = "&FAQ"
		Me.mnuHelpArray.SetIndex(_mnuHelpArray_2, CType(2, Short))
		_mnuHelpArray_2.Name = "_mnuHelpArray_2"
		_mnuHelpArray_2.Size = New System.Drawing.Size(226, 22)
		_mnuHelpArray_2.Tag = "USERGUIDE"
		_mnuHelpArray_2.Text = "User &guide/Features"
		Me.mnuHelpArray.SetIndex(_mnuHelpArray_3, CType(3, Short))
		_mnuHelpArray_3.Name = "_mnuHelpArray_3"
		_mnuHelpArray_3.Size = New System.Drawing.Size(226, 22)
		_mnuHelpArray_3.Tag = "TRAININGVIDEO"
		_mnuHelpArray_3.Text = "Training Videos"
		Me.mnuHelpArray.SetIndex(_mnuHelpArray_4, CType(4, Short))
		_mnuHelpArray_4.Name = "_mnuHelpArray_4"
		_mnuHelpArray_4.Size = New System.Drawing.Size(226, 22)
		_mnuHelpArray_4.Tag = "GST_RECKONER"
		_mnuHelpArray_4.Text = "Welrezo's GST Reckoner"
		Me.mnuHelpArray.SetIndex(_mnuHelpArray_5, CType(5, Short))
		_mnuHelpArray_5.Name = "_mnuHelpArray_5"
		_mnuHelpArray_5.Size = New System.Drawing.Size(226, 22)
		_mnuHelpArray_5.Tag = "CLARIFICATION"
		_mnuHelpArray_5.Text = "C&larifications"
		Me.mnuHelpArray.SetIndex(_mnuHelpArray_6, CType(6, Short))
		_mnuHelpArray_6.Name = "_mnuHelpArray_6"
		_mnuHelpArray_6.Size = New System.Drawing.Size(226, 22)
		_mnuHelpArray_6.Tag = "OPENZOHOEXE"
		_mnuHelpArray_6.Text = "Show Desktop to Welrezo -1"
		Me.mnuHelpArray.SetIndex(_mnuHelpArray_7, CType(7, Short))
		_mnuHelpArray_7.Name = "_mnuHelpArray_7"
		_mnuHelpArray_7.Size = New System.Drawing.Size(226, 22)
		_mnuHelpArray_7.Tag = "ULTRAVNC"
		_mnuHelpArray_7.Text = "                                              - 2"
		Me.mnuHelpArray.SetIndex(_mnuHelpArray_8, CType(8, Short))
		_mnuHelpArray_8.Name = "_mnuHelpArray_8"
		_mnuHelpArray_8.Size = New System.Drawing.Size(226, 22)
		_mnuHelpArray_8.Tag = "TEAM_VIEWER"
		_mnuHelpArray_8.Text = "Team Viewer"
		_mnuHelpArray_9.Name = "_mnuHelpArray_9"
		_mnuHelpArray_9.Size = New System.Drawing.Size(223, 6)
		Me.mnuHelpArray.SetIndex(_mnuHelpArray_10, CType(10, Short))
		_mnuHelpArray_10.Name = "_mnuHelpArray_10"
		_mnuHelpArray_10.Size = New System.Drawing.Size(226, 22)
		_mnuHelpArray_10.Tag = "DOWNUPDATE"
		_mnuHelpArray_10.Text = "&Download update"
		Me.mnuHelpArray.SetIndex(_mnuHelpArray_11, CType(11, Short))
		_mnuHelpArray_11.Name = "_mnuHelpArray_11"
		_mnuHelpArray_11.Size = New System.Drawing.Size(226, 22)
		_mnuHelpArray_11.Tag = "WINMANWEB"
		_mnuHelpArray_11.Text = "&Welrezo website"
		Me.mnuHelpArray.SetIndex(_mnuHelpArray_12, CType(12, Short))
		_mnuHelpArray_12.Name = "_mnuHelpArray_12"
		_mnuHelpArray_12.Size = New System.Drawing.Size(226, 22)
		_mnuHelpArray_12.Tag = "LOGINONLINEPAY"
		_mnuHelpArray_12.Text = "Login to Welrezo website"
		Me.mnuHelpArray.SetIndex(_mnuHelpArray_13, CType(13, Short))
		_mnuHelpArray_13.Name = "_mnuHelpArray_13"
		_mnuHelpArray_13.Size = New System.Drawing.Size(226, 22)
		_mnuHelpArray_13.Tag = "WINWEBMSG"
		_mnuHelpArray_13.Text = "Welrezo's &Messages"
		_mnuHelpArray_14.Name = "_mnuHelpArray_14"
		_mnuHelpArray_14.Size = New System.Drawing.Size(223, 6)
		Me.mnuHelpArray.SetIndex(_mnuHelpArray_15, CType(15, Short))
		_mnuHelpArray_15.Name = "_mnuHelpArray_15"
		_mnuHelpArray_15.Size = New System.Drawing.Size(226, 22)
		_mnuHelpArray_15.Tag = "REGISTER"
		_mnuHelpArray_15.Text = "&Registration"
		Me.mnuHelpArray.SetIndex(_mnuHelpArray_16, CType(16, Short))
		_mnuHelpArray_16.Name = "_mnuHelpArray_16"
		_mnuHelpArray_16.Size = New System.Drawing.Size(226, 22)
		_mnuHelpArray_16.Tag = "REGONLINE"
		_mnuHelpArray_16.Text = "Renewal Registration &Online"
		Me.mnuHelpArray.SetIndex(_mnuHelpArray_17, CType(17, Short))
		_mnuHelpArray_17.Name = "_mnuHelpArray_17"
		_mnuHelpArray_17.Size = New System.Drawing.Size(226, 22)
		_mnuHelpArray_17.Tag = "ADD_LICENSE"
		_mnuHelpArray_17.Text = "Add License"
		_mnuHelpArray_17.Visible = False
		Me.mnuHelpArray.SetIndex(_mnuHelpArray_18, CType(18, Short))
		_mnuHelpArray_18.Name = "_mnuHelpArray_18"
		_mnuHelpArray_18.Size = New System.Drawing.Size(226, 22)
		_mnuHelpArray_18.Tag = "REG_SERVER"
		_mnuHelpArray_18.Text = "Register as Server"
		_mnuHelpArray_18.Visible = False
		_mnuHelpArray_19.Name = "_mnuHelpArray_19"
		_mnuHelpArray_19.Size = New System.Drawing.Size(223, 6)
		_mnuHelpArray_19.Tag = "HlpBREAKLINE"
		Me.mnuHelpArray.SetIndex(_mnuHelpArray_20, CType(20, Short))
		_mnuHelpArray_20.Name = "_mnuHelpArray_20"
		_mnuHelpArray_20.Size = New System.Drawing.Size(226, 22)
		_mnuHelpArray_20.Tag = "BUY"
		_mnuHelpArray_20.Text = "&Buy now"
		Me.mnuHelpArray.SetIndex(_mnuHelpArray_21, CType(21, Short))
		_mnuHelpArray_21.Name = "_mnuHelpArray_21"
		_mnuHelpArray_21.Size = New System.Drawing.Size(226, 22)
		_mnuHelpArray_21.Tag = "RENEWALPRICE"
		_mnuHelpArray_21.Text = "Renew &now"
		Me.mnuHelpArray.SetIndex(_mnuHelpArray_22, CType(22, Short))
		_mnuHelpArray_22.Name = "_mnuHelpArray_22"
		_mnuHelpArray_22.Size = New System.Drawing.Size(226, 22)
		_mnuHelpArray_22.Tag = "Uploadpaymentdet"
		_mnuHelpArray_22.Text = "Send Pa&yment Details"
		Me.mnuHelpArray.SetIndex(_mnuHelpArray_23, CType(23, Short))
		_mnuHelpArray_23.Name = "_mnuHelpArray_23"
		_mnuHelpArray_23.Size = New System.Drawing.Size(226, 22)
		_mnuHelpArray_23.Tag = "INVOICEDWNLD"
		_mnuHelpArray_23.Text = "&Download Invoice"
		Me.mnuHelpArray.SetIndex(_mnuHelpArray_24, CType(24, Short))
		_mnuHelpArray_24.Name = "_mnuHelpArray_24"
		_mnuHelpArray_24.Size = New System.Drawing.Size(226, 22)
		_mnuHelpArray_24.Tag = "UPD_CUST_DET"
		_mnuHelpArray_24.Text = "Edit &my profile with Welrezo"
		_mnuHelpArray_25.Name = "_mnuHelpArray_25"
		_mnuHelpArray_25.Size = New System.Drawing.Size(223, 6)
		_mnuHelpArray_25.Tag = "BREAKLINE"
		_mnuHelpArray_26.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem(){_mnuOtherArray_1, _mnuOtherArray_2, _mnuOtherArray_3})
		Me.mnuHelpArray.SetIndex(_mnuHelpArray_26, CType(26, Short))
		_mnuHelpArray_26.Name = "_mnuHelpArray_26"
		_mnuHelpArray_26.Size = New System.Drawing.Size(226, 22)
		_mnuHelpArray_26.Text = "Other help &items"
		Me.mnuOtherArray.SetIndex(_mnuOtherArray_1, CType(1, Short))
		_mnuOtherArray_1.Name = "_mnuOtherArray_1"
		_mnuOtherArray_1.Size = New System.Drawing.Size(167, 22)
		_mnuOtherArray_1.Tag = "SAMPLE"
		_mnuOtherArray_1.Text = "&Sample data"
		Me.mnuOtherArray.SetIndex(_mnuOtherArray_2, CType(2, Short))
		_mnuOtherArray_2.Name = "_mnuOtherArray_2"
		_mnuOtherArray_2.Size = New System.Drawing.Size(167, 22)
		_mnuOtherArray_2.Tag = "KEYBOARD"
		_mnuOtherArray_2.Text = "&Keyboard options"
		Me.mnuOtherArray.SetIndex(_mnuOtherArray_3, CType(3, Short))
		_mnuOtherArray_3.Name = "_mnuOtherArray_3"
		_mnuOtherArray_3.Size = New System.Drawing.Size(167, 22)
		_mnuOtherArray_3.Tag = "TIP"
		_mnuOtherArray_3.Text = "&Tip of the day"
		Me.mnuHelpArray.SetIndex(_mnuHelpArray_27, CType(27, Short))
		_mnuHelpArray_27.Name = "_mnuHelpArray_27"
		_mnuHelpArray_27.Size = New System.Drawing.Size(226, 22)
		_mnuHelpArray_27.Tag = "TERMS"
		_mnuHelpArray_27.Text = "&Terms and conditions"
		Me.mnuHelpArray.SetIndex(_mnuHelpArray_28, CType(28, Short))
		_mnuHelpArray_28.Name = "_mnuHelpArray_28"
		_mnuHelpArray_28.Size = New System.Drawing.Size(226, 22)
		_mnuHelpArray_28.Tag = "CUSTOMERCARE"
		_mnuHelpArray_28.Text = "&Contact us"
		Me.mnuHelpArray.SetIndex(_mnuHelpArray_29, CType(29, Short))
		_mnuHelpArray_29.Name = "_mnuHelpArray_29"
		_mnuHelpArray_29.Size = New System.Drawing.Size(226, 22)
		_mnuHelpArray_29.Tag = "QUERY_ESCALATION"
		_mnuHelpArray_29.Text = "Escalation of Q&uery"
		Me.mnuHelpArray.SetIndex(_mnuHelpArray_30, CType(30, Short))
		_mnuHelpArray_30.Name = "_mnuHelpArray_30"
		_mnuHelpArray_30.Size = New System.Drawing.Size(226, 22)
		_mnuHelpArray_30.Tag = "ABOUT"
		_mnuHelpArray_30.Text = "&About"
		Me.mnuHelpArray.SetIndex(_mnuHelpArray_31, CType(31, Short))
		_mnuHelpArray_31.Name = "_mnuHelpArray_31"
		_mnuHelpArray_31.Size = New System.Drawing.Size(226, 22)
		_mnuHelpArray_31.Tag = "USERGUIDEPPT"
		_mnuHelpArray_31.Text = "&User Guide PPT"
		_mnuHelpArray_31.Visible = False
		mnutbform26as.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem(){_mnutbform26asarray_0, _mnutbform26asarray_1, _mnutbform26asarray_2, _mnutbform26asarray_3})
		Me.mnutbform26as.MergeAction = System.Windows.Forms.MergeAction.Remove
		Me.mnutbform26as.Name = "mnutbform26as"
		Me.mnutbform26as.Size = New System.Drawing.Size(106, 20)
		Me.mnutbform26as.Text = "toolbarform26as"
		Me.mnutbform26as.Visible = False
		Me.mnutbform26asarray.SetIndex(_mnutbform26asarray_0, CType(0, Short))
		_mnutbform26asarray_0.Name = "_mnutbform26asarray_0"
		_mnutbform26asarray_0.Size = New System.Drawing.Size(208, 22)
		_mnutbform26asarray_0.Tag = "FORM26AS"
		_mnutbform26asarray_0.Text = "Cur AY - Import"
		_mnutbform26asarray_1.Name = "_mnutbform26asarray_1"
		_mnutbform26asarray_1.Size = New System.Drawing.Size(205, 6)
		Me.mnutbform26asarray.SetIndex(_mnutbform26asarray_2, CType(2, Short))
		_mnutbform26asarray_2.Name = "_mnutbform26asarray_2"
		_mnutbform26asarray_2.Size = New System.Drawing.Size(208, 22)
		_mnutbform26asarray_2.Tag = "VIEW_FORM26AS_NXTAY"
		_mnutbform26asarray_2.Text = "Next AY - View"
		Me.mnutbform26asarray.SetIndex(_mnutbform26asarray_3, CType(3, Short))
		_mnutbform26asarray_3.Name = "_mnutbform26asarray_3"
		_mnutbform26asarray_3.Size = New System.Drawing.Size(208, 22)
		_mnutbform26asarray_3.Tag = "EXPORT2EXCEL_26AS_NXTAY"
		_mnutbform26asarray_3.Text = "                - Export to Excel"
		Msfg_digestlog.Dock = System.Windows.Forms.DockStyle.Top
		Msfg_digestlog.Location = New System.Drawing.Point(0, 115)
		Msfg_digestlog.Name = "Msfg_digestlog"
		Msfg_digestlog.OcxState = CType(resources.GetObject("Msfg_digestlog.OcxState"), System.Windows.Forms.AxHost.State)
		Msfg_digestlog.Size = New System.Drawing.Size(388, 2)
		Msfg_digestlog.TabIndex = 45
		Msfg_digestlog.Visible = False
		Toolbar1.BackColor = System.Drawing.SystemColors.Control
		Toolbar1.Controls.Add(msfg_webconfigCearp)
		Toolbar1.Controls.Add(MSFG_GSTOrg)
		Toolbar1.Controls.Add(MSFG_GST)
		Toolbar1.Controls.Add(msfg_DateTimeInfo)
		Toolbar1.Controls.Add(MSHFlexGrid1)
		Toolbar1.Controls.Add(MSFGformsTemp)
		Toolbar1.Controls.Add(Msfg_AllUser)
		Toolbar1.Controls.Add(Msfg_AppInfo)
		Toolbar1.Controls.Add(Msfg_ServerSetting)
		Toolbar1.Controls.Add(MSFG_DPList)
		Toolbar1.Controls.Add(_MSFGSWB4YRCH_2)
		Toolbar1.Controls.Add(_MSFGSWB4YRCH_1)
		Toolbar1.Controls.Add(MSFGrecreateOthers)
		Toolbar1.Controls.Add(MSFGserverInfo)
		Toolbar1.Controls.Add(MsfgLinkedwindow)
		Toolbar1.Controls.Add(msfgXlReport)
		Toolbar1.Controls.Add(msfgMISData)
		Toolbar1.Controls.Add(MsfgUndo)
		Toolbar1.Controls.Add(msfg_ITRmsgs)
		Toolbar1.Controls.Add(_MSFGFRM1B4YRCH_0)
		Toolbar1.Controls.Add(_MSFGFRM1B4YRCH_2)
		Toolbar1.Controls.Add(_MSFGFRM1B4YRCH_1)
		Toolbar1.Controls.Add(_MSFGFRM1_0)
		Toolbar1.Controls.Add(_MSFGFRM1_1)
		Toolbar1.Controls.Add(_MSFGFRM1_2)
		Toolbar1.Controls.Add(msfg_format)
		Toolbar1.Controls.Add(MSFG_TMP_Forms)
		Toolbar1.Controls.Add(MSFGYRCH)
		Toolbar1.Controls.Add(_GrdTrBalMain_1)
		Toolbar1.Controls.Add(_GrdTrBalMain_0)
		Toolbar1.Controls.Add(msfgtmpInfo)
		Toolbar1.Controls.Add(MsfgRecent)
		Toolbar1.Controls.Add(MSFGforms)
		Toolbar1.Controls.Add(Msfg_UserInfo)
		Toolbar1.Controls.Add(Msfg_reportmorcols)
		Toolbar1.Controls.Add(MSFG_report)
		Toolbar1.Controls.Add(MSFG_Pinfo)
		Toolbar1.Controls.Add(msfg_kts)
		Toolbar1.Controls.Add(msfg_bkup)
		Toolbar1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Toolbar1.ForeColor = System.Drawing.SystemColors.ControlText
		Toolbar1.Location = New System.Drawing.Point(0, 122)
		Toolbar1.Name = "Toolbar1"
		Toolbar1.Padding = New System.Windows.Forms.Padding(0)
		Toolbar1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Toolbar1.Size = New System.Drawing.Size(388, 42)
		Toolbar1.TabIndex = 0
		Toolbar1.TabStop = False
		Toolbar1.Visible = False
		msfg_webconfigCearp.Location = New System.Drawing.Point(312, 8)
		msfg_webconfigCearp.Name = "msfg_webconfigCearp"
		msfg_webconfigCearp.OcxState = CType(resources.GetObject("msfg_webconfigCearp.OcxState"), System.Windows.Forms.AxHost.State)
		msfg_webconfigCearp.Size = New System.Drawing.Size(2, 9)
		msfg_webconfigCearp.TabIndex = 46
		msfg_webconfigCearp.Visible = False
		MSFG_GSTOrg.Location = New System.Drawing.Point(0, 0)
		MSFG_GSTOrg.Name = "MSFG_GSTOrg"
		MSFG_GSTOrg.OcxState = CType(resources.GetObject("MSFG_GSTOrg.OcxState"), System.Windows.Forms.AxHost.State)
		MSFG_GSTOrg.Size = New System.Drawing.Size(9, 17)
		MSFG_GSTOrg.TabIndex = 38
		MSFG_GSTOrg.Visible = False
		MSFG_GST.Location = New System.Drawing.Point(0, 0)
		MSFG_GST.Name = "MSFG_GST"
		MSFG_GST.OcxState = CType(resources.GetObject("MSFG_GST.OcxState"), System.Windows.Forms.AxHost.State)
		MSFG_GST.Size = New System.Drawing.Size(9, 17)
		MSFG_GST.TabIndex = 37
		MSFG_GST.Visible = False
		msfg_DateTimeInfo.Location = New System.Drawing.Point(280, 8)
		msfg_DateTimeInfo.Name = "msfg_DateTimeInfo"
		msfg_DateTimeInfo.OcxState = CType(resources.GetObject("msfg_DateTimeInfo.OcxState"), System.Windows.Forms.AxHost.State)
		msfg_DateTimeInfo.Size = New System.Drawing.Size(9, 9)
		msfg_DateTimeInfo.TabIndex = 36
		msfg_DateTimeInfo.Visible = False
		MSHFlexGrid1.Location = New System.Drawing.Point(208, 8)
		MSHFlexGrid1.Name = "MSHFlexGrid1"
		MSHFlexGrid1.OcxState = CType(resources.GetObject("MSHFlexGrid1.OcxState"), System.Windows.Forms.AxHost.State)
		MSHFlexGrid1.Size = New System.Drawing.Size(9, 17)
		MSHFlexGrid1.TabIndex = 39
		MSHFlexGrid1.Visible = False
		MSFGformsTemp.Location = New System.Drawing.Point(0, 0)
		MSFGformsTemp.Name = "MSFGformsTemp"
		MSFGformsTemp.OcxState = CType(resources.GetObject("MSFGformsTemp.OcxState"), System.Windows.Forms.AxHost.State)
		MSFGformsTemp.Size = New System.Drawing.Size(49, 41)
		MSFGformsTemp.TabIndex = 35
		MSFGformsTemp.Visible = False
		Msfg_AllUser.Location = New System.Drawing.Point(288, 0)
		Msfg_AllUser.Name = "Msfg_AllUser"
		Msfg_AllUser.OcxState = CType(resources.GetObject("Msfg_AllUser.OcxState"), System.Windows.Forms.AxHost.State)
		Msfg_AllUser.Size = New System.Drawing.Size(9, 17)
		Msfg_AllUser.TabIndex = 34
		Msfg_AllUser.Visible = False
		Msfg_AppInfo.Location = New System.Drawing.Point(336, 0)
		Msfg_AppInfo.Name = "Msfg_AppInfo"
		Msfg_AppInfo.OcxState = CType(resources.GetObject("Msfg_AppInfo.OcxState"), System.Windows.Forms.AxHost.State)
		Msfg_AppInfo.Size = New System.Drawing.Size(17, 17)
		Msfg_AppInfo.TabIndex = 33
		Msfg_AppInfo.Visible = False
		Msfg_ServerSetting.Location = New System.Drawing.Point(288, 8)
		Msfg_ServerSetting.Name = "Msfg_ServerSetting"
		Msfg_ServerSetting.OcxState = CType(resources.GetObject("Msfg_ServerSetting.OcxState"), System.Windows.Forms.AxHost.State)
		Msfg_ServerSetting.Size = New System.Drawing.Size(17, 2)
		Msfg_ServerSetting.TabIndex = 32
		Msfg_ServerSetting.Visible = False
		MSFG_DPList.Location = New System.Drawing.Point(0, 0)
		MSFG_DPList.Name = "MSFG_DPList"
		MSFG_DPList.OcxState = CType(resources.GetObject("MSFG_DPList.OcxState"), System.Windows.Forms.AxHost.State)
		MSFG_DPList.Size = New System.Drawing.Size(45, 26)
		MSFG_DPList.TabIndex = 31
		MSFG_DPList.Visible = False
		Me.MSFGSWB4YRCH.SetIndex(_MSFGSWB4YRCH_2, CType(2, Short))
		_MSFGSWB4YRCH_2.Location = New System.Drawing.Point(0, 0)
		_MSFGSWB4YRCH_2.Name = "_MSFGSWB4YRCH_2"
		_MSFGSWB4YRCH_2.OcxState = CType(resources.GetObject("_MSFGSWB4YRCH_2.OcxState"), System.Windows.Forms.AxHost.State)
		_MSFGSWB4YRCH_2.Size = New System.Drawing.Size(36, 19)
		_MSFGSWB4YRCH_2.TabIndex = 30
		_MSFGSWB4YRCH_2.Visible = False
		Me.MSFGSWB4YRCH.SetIndex(_MSFGSWB4YRCH_1, CType(1, Short))
		_MSFGSWB4YRCH_1.Location = New System.Drawing.Point(0, 0)
		_MSFGSWB4YRCH_1.Name = "_MSFGSWB4YRCH_1"
		_MSFGSWB4YRCH_1.OcxState = CType(resources.GetObject("_MSFGSWB4YRCH_1.OcxState"), System.Windows.Forms.AxHost.State)
		_MSFGSWB4YRCH_1.Size = New System.Drawing.Size(36, 19)
		_MSFGSWB4YRCH_1.TabIndex = 29
		_MSFGSWB4YRCH_1.Visible = False
		MSFGrecreateOthers.Location = New System.Drawing.Point(0, 0)
		MSFGrecreateOthers.Name = "MSFGrecreateOthers"
		MSFGrecreateOthers.OcxState = CType(resources.GetObject("MSFGrecreateOthers.OcxState"), System.Windows.Forms.AxHost.State)
		MSFGrecreateOthers.Size = New System.Drawing.Size(17, 17)
		MSFGrecreateOthers.TabIndex = 28
		MSFGrecreateOthers.Visible = False
		MSFGserverInfo.Location = New System.Drawing.Point(0, 0)
		MSFGserverInfo.Name = "MSFGserverInfo"
		MSFGserverInfo.OcxState = CType(resources.GetObject("MSFGserverInfo.OcxState"), System.Windows.Forms.AxHost.State)
		MSFGserverInfo.Size = New System.Drawing.Size(45, 26)
		MSFGserverInfo.TabIndex = 27
		MSFGserverInfo.Visible = False
		MsfgLinkedwindow.Location = New System.Drawing.Point(0, 0)
		MsfgLinkedwindow.Name = "MsfgLinkedwindow"
		MsfgLinkedwindow.OcxState = CType(resources.GetObject("MsfgLinkedwindow.OcxState"), System.Windows.Forms.AxHost.State)
		MsfgLinkedwindow.Size = New System.Drawing.Size(17, 17)
		MsfgLinkedwindow.TabIndex = 26
		MsfgLinkedwindow.Visible = False
		msfgXlReport.Location = New System.Drawing.Point(0, 0)
		msfgXlReport.Name = "msfgXlReport"
		msfgXlReport.OcxState = CType(resources.GetObject("msfgXlReport.OcxState"), System.Windows.Forms.AxHost.State)
		msfgXlReport.Size = New System.Drawing.Size(33, 25)
		msfgXlReport.TabIndex = 25
		msfgXlReport.Visible = False
		msfgMISData.Location = New System.Drawing.Point(264, 0)
		msfgMISData.Name = "msfgMISData"
		msfgMISData.OcxState = CType(resources.GetObject("msfgMISData.OcxState"), System.Windows.Forms.AxHost.State)
		msfgMISData.Size = New System.Drawing.Size(17, 17)
		msfgMISData.TabIndex = 24
		msfgMISData.Visible = False
		MsfgUndo.Location = New System.Drawing.Point(0, 0)
		MsfgUndo.Name = "MsfgUndo"
		MsfgUndo.OcxState = CType(resources.GetObject("MsfgUndo.OcxState"), System.Windows.Forms.AxHost.State)
		MsfgUndo.Size = New System.Drawing.Size(33, 17)
		MsfgUndo.TabIndex = 23
		MsfgUndo.Visible = False
		msfg_ITRmsgs.Location = New System.Drawing.Point(0, 0)
		msfg_ITRmsgs.Name = "msfg_ITRmsgs"
		msfg_ITRmsgs.OcxState = CType(resources.GetObject("msfg_ITRmsgs.OcxState"), System.Windows.Forms.AxHost.State)
		msfg_ITRmsgs.Size = New System.Drawing.Size(25, 17)
		msfg_ITRmsgs.TabIndex = 22
		msfg_ITRmsgs.Visible = False
		Me.MSFGFRM1B4YRCH.SetIndex(_MSFGFRM1B4YRCH_0, CType(0, Short))
		_MSFGFRM1B4YRCH_0.Location = New System.Drawing.Point(0, 0)
		_MSFGFRM1B4YRCH_0.Name = "_MSFGFRM1B4YRCH_0"
		_MSFGFRM1B4YRCH_0.OcxState = CType(resources.GetObject("_MSFGFRM1B4YRCH_0.OcxState"), System.Windows.Forms.AxHost.State)
		_MSFGFRM1B4YRCH_0.Size = New System.Drawing.Size(36, 19)
		_MSFGFRM1B4YRCH_0.TabIndex = 21
		_MSFGFRM1B4YRCH_0.Visible = False
		Me.MSFGFRM1B4YRCH.SetIndex(_MSFGFRM1B4YRCH_2, CType(2, Short))
		_MSFGFRM1B4YRCH_2.Location = New System.Drawing.Point(0, 16)
		_MSFGFRM1B4YRCH_2.Name = "_MSFGFRM1B4YRCH_2"
		_MSFGFRM1B4YRCH_2.OcxState = CType(resources.GetObject("_MSFGFRM1B4YRCH_2.OcxState"), System.Windows.Forms.AxHost.State)
		_MSFGFRM1B4YRCH_2.Size = New System.Drawing.Size(36, 19)
		_MSFGFRM1B4YRCH_2.TabIndex = 20
		_MSFGFRM1B4YRCH_2.Visible = False
		Me.MSFGFRM1B4YRCH.SetIndex(_MSFGFRM1B4YRCH_1, CType(1, Short))
		_MSFGFRM1B4YRCH_1.Location = New System.Drawing.Point(0, 32)
		_MSFGFRM1B4YRCH_1.Name = "_MSFGFRM1B4YRCH_1"
		_MSFGFRM1B4YRCH_1.OcxState = CType(resources.GetObject("_MSFGFRM1B4YRCH_1.OcxState"), System.Windows.Forms.AxHost.State)
		_MSFGFRM1B4YRCH_1.Size = New System.Drawing.Size(36, 19)
		_MSFGFRM1B4YRCH_1.TabIndex = 19
		_MSFGFRM1B4YRCH_1.Visible = False
		Me.MSFGFRM1.SetIndex(_MSFGFRM1_0, CType(0, Short))
		_MSFGFRM1_0.Location = New System.Drawing.Point(40, 0)
		_MSFGFRM1_0.Name = "_MSFGFRM1_0"
		_MSFGFRM1_0.OcxState = CType(resources.GetObject("_MSFGFRM1_0.OcxState"), System.Windows.Forms.AxHost.State)
		_MSFGFRM1_0.Size = New System.Drawing.Size(36, 19)
		_MSFGFRM1_0.TabIndex = 18
		_MSFGFRM1_0.Visible = False
		Me.MSFGFRM1.SetIndex(_MSFGFRM1_1, CType(1, Short))
		_MSFGFRM1_1.Location = New System.Drawing.Point(40, 16)
		_MSFGFRM1_1.Name = "_MSFGFRM1_1"
		_MSFGFRM1_1.OcxState = CType(resources.GetObject("_MSFGFRM1_1.OcxState"), System.Windows.Forms.AxHost.State)
		_MSFGFRM1_1.Size = New System.Drawing.Size(36, 19)
		_MSFGFRM1_1.TabIndex = 17
		_MSFGFRM1_1.Visible = False
		Me.MSFGFRM1.SetIndex(_MSFGFRM1_2, CType(2, Short))
		_MSFGFRM1_2.Location = New System.Drawing.Point(40, 32)
		_MSFGFRM1_2.Name = "_MSFGFRM1_2"
		_MSFGFRM1_2.OcxState = CType(resources.GetObject("_MSFGFRM1_2.OcxState"), System.Windows.Forms.AxHost.State)
		_MSFGFRM1_2.Size = New System.Drawing.Size(36, 19)
		_MSFGFRM1_2.TabIndex = 16
		_MSFGFRM1_2.Visible = False
		msfg_format.Location = New System.Drawing.Point(0, 0)
		msfg_format.Name = "msfg_format"
		msfg_format.OcxState = CType(resources.GetObject("msfg_format.OcxState"), System.Windows.Forms.AxHost.State)
		msfg_format.Size = New System.Drawing.Size(34, 23)
		msfg_format.TabIndex = 15
		msfg_format.Visible = False
		MSFG_TMP_Forms.Location = New System.Drawing.Point(0, 0)
		MSFG_TMP_Forms.Name = "MSFG_TMP_Forms"
		MSFG_TMP_Forms.OcxState = CType(resources.GetObject("MSFG_TMP_Forms.OcxState"), System.Windows.Forms.AxHost.State)
		MSFG_TMP_Forms.Size = New System.Drawing.Size(50, 31)
		MSFG_TMP_Forms.TabIndex = 14
		MSFG_TMP_Forms.Visible = False
		MSFGYRCH.Location = New System.Drawing.Point(32, 16)
		MSFGYRCH.Name = "MSFGYRCH"
		MSFGYRCH.OcxState = CType(resources.GetObject("MSFGYRCH.OcxState"), System.Windows.Forms.AxHost.State)
		MSFGYRCH.Size = New System.Drawing.Size(667, 667)
		MSFGYRCH.TabIndex = 13
		MSFGYRCH.Visible = False
		Me.GrdTrBalMain.SetIndex(_GrdTrBalMain_1, CType(1, Short))
		_GrdTrBalMain_1.Location = New System.Drawing.Point(208, 8)
		_GrdTrBalMain_1.Name = "_GrdTrBalMain_1"
		_GrdTrBalMain_1.OcxState = CType(resources.GetObject("_GrdTrBalMain_1.OcxState"), System.Windows.Forms.AxHost.State)
		_GrdTrBalMain_1.Size = New System.Drawing.Size(49, 24)
		_GrdTrBalMain_1.TabIndex = 12
		_GrdTrBalMain_1.Visible = False
		Me.GrdTrBalMain.SetIndex(_GrdTrBalMain_0, CType(0, Short))
		_GrdTrBalMain_0.Location = New System.Drawing.Point(208, 0)
		_GrdTrBalMain_0.Name = "_GrdTrBalMain_0"
		_GrdTrBalMain_0.OcxState = CType(resources.GetObject("_GrdTrBalMain_0.OcxState"), System.Windows.Forms.AxHost.State)
		_GrdTrBalMain_0.Size = New System.Drawing.Size(49, 24)
		_GrdTrBalMain_0.TabIndex = 11
		_GrdTrBalMain_0.Visible = False
		msfgtmpInfo.Location = New System.Drawing.Point(152, 0)
		msfgtmpInfo.Name = "msfgtmpInfo"
		msfgtmpInfo.OcxState = CType(resources.GetObject("msfgtmpInfo.OcxState"), System.Windows.Forms.AxHost.State)
		msfgtmpInfo.Size = New System.Drawing.Size(49, 24)
		msfgtmpInfo.TabIndex = 10
		msfgtmpInfo.Visible = False
		MsfgRecent.Location = New System.Drawing.Point(0, 0)
		MsfgRecent.Name = "MsfgRecent"
		MsfgRecent.OcxState = CType(resources.GetObject("MsfgRecent.OcxState"), System.Windows.Forms.AxHost.State)
		MsfgRecent.Size = New System.Drawing.Size(49, 25)
		MsfgRecent.TabIndex = 8
		MsfgRecent.Visible = False
		MSFGforms.Location = New System.Drawing.Point(72, 0)
		MSFGforms.Name = "MSFGforms"
		MSFGforms.OcxState = CType(resources.GetObject("MSFGforms.OcxState"), System.Windows.Forms.AxHost.State)
		MSFGforms.Size = New System.Drawing.Size(49, 41)
		MSFGforms.TabIndex = 7
		MSFGforms.Visible = False
		Msfg_UserInfo.Location = New System.Drawing.Point(0, 0)
		Msfg_UserInfo.Name = "Msfg_UserInfo"
		Msfg_UserInfo.OcxState = CType(resources.GetObject("Msfg_UserInfo.OcxState"), System.Windows.Forms.AxHost.State)
		Msfg_UserInfo.Size = New System.Drawing.Size(45, 26)
		Msfg_UserInfo.TabIndex = 6
		Msfg_UserInfo.Visible = False
		Msfg_reportmorcols.Location = New System.Drawing.Point(0, 0)
		Msfg_reportmorcols.Name = "Msfg_reportmorcols"
		Msfg_reportmorcols.OcxState = CType(resources.GetObject("Msfg_reportmorcols.OcxState"), System.Windows.Forms.AxHost.State)
		Msfg_reportmorcols.Size = New System.Drawing.Size(57, 41)
		Msfg_reportmorcols.TabIndex = 5
		Msfg_reportmorcols.Visible = False
		MSFG_report.Location = New System.Drawing.Point(0, 0)
		MSFG_report.Name = "MSFG_report"
		MSFG_report.OcxState = CType(resources.GetObject("MSFG_report.OcxState"), System.Windows.Forms.AxHost.State)
		MSFG_report.Size = New System.Drawing.Size(57, 17)
		MSFG_report.TabIndex = 4
		MSFG_report.Visible = False
		MSFG_Pinfo.Location = New System.Drawing.Point(80, 0)
		MSFG_Pinfo.Name = "MSFG_Pinfo"
		MSFG_Pinfo.OcxState = CType(resources.GetObject("MSFG_Pinfo.OcxState"), System.Windows.Forms.AxHost.State)
		MSFG_Pinfo.Size = New System.Drawing.Size(66, 32)
		MSFG_Pinfo.TabIndex = 3
		MSFG_Pinfo.Visible = False
		msfg_kts.Location = New System.Drawing.Point(0, 0)
		msfg_kts.Name = "msfg_kts"
		msfg_kts.OcxState = CType(resources.GetObject("msfg_kts.OcxState"), System.Windows.Forms.AxHost.State)
		msfg_kts.Size = New System.Drawing.Size(41, 30)
		msfg_kts.TabIndex = 2
		msfg_kts.Visible = False
		msfg_bkup.Location = New System.Drawing.Point(0, 0)
		msfg_bkup.Name = "msfg_bkup"
		msfg_bkup.OcxState = CType(resources.GetObject("msfg_bkup.OcxState"), System.Windows.Forms.AxHost.State)
		msfg_bkup.Size = New System.Drawing.Size(70, 33)
	End Sub
#End Region 
End Class
