Partial Class frmTB
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponentPart2()


        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTB))
        _mnuITRLinksArray_2.Text = "Delete all Links"
        mnuITRLinksArray.SetIndex(_mnuITRLinksArray_3, CType(3, Short))
        Me._mnuITRLinksArray_3.Name = "_mnuITRLinksArray_3"
        Me._mnuITRLinksArray_3.Size = New System.Drawing.Size(161, 22)
        Me._mnuITRLinksArray_3.Tag = "PENDINGITRLINKS"
        Me._mnuITRLinksArray_3.Text = "Pending Links"
        Me._mnuTbEditArray_19.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {_mnuFinalAccLinksArray_0, _mnuFinalAccLinksArray_1})
        mnuTbEditArray.SetIndex(_mnuTbEditArray_19, CType(19, Short))
        Me._mnuTbEditArray_19.Name = "_mnuTbEditArray_19"
        Me._mnuTbEditArray_19.Size = New System.Drawing.Size(208, 22)
        Me._mnuTbEditArray_19.Tag = "FINALACCOUNTSLINK"
        Me._mnuTbEditArray_19.Text = "Final &A/cs Links Options"
        mnuFinalAccLinksArray.SetIndex(_mnuFinalAccLinksArray_0, CType(0, Short))
        Me._mnuFinalAccLinksArray_0.Name = "_mnuFinalAccLinksArray_0"
        Me._mnuFinalAccLinksArray_0.Size = New System.Drawing.Size(158, 22)
        Me._mnuFinalAccLinksArray_0.Tag = "VIEWFINALACCOUNTSLINK"
        Me._mnuFinalAccLinksArray_0.Text = "View/Edit"
        mnuFinalAccLinksArray.SetIndex(_mnuFinalAccLinksArray_1, CType(1, Short))
        Me._mnuFinalAccLinksArray_1.Name = "_mnuFinalAccLinksArray_1"
        Me._mnuFinalAccLinksArray_1.Size = New System.Drawing.Size(158, 22)
        Me._mnuFinalAccLinksArray_1.Tag = "SETDEFAULTFINALACCLINKS"
        Me._mnuFinalAccLinksArray_1.Text = "Set Default links"
        mnuTbEditArray.SetIndex(_mnuTbEditArray_20, CType(20, Short))
        Me._mnuTbEditArray_20.Name = "_mnuTbEditArray_20"
        Me._mnuTbEditArray_20.Size = New System.Drawing.Size(208, 22)
        Me._mnuTbEditArray_20.Tag = "PARENTLINK"
        Me._mnuTbEditArray_20.Text = "S&how Parent Links"
        Me._mnuTbEditArray_21.Name = "_mnuTbEditArray_21"
        Me._mnuTbEditArray_21.Size = New System.Drawing.Size(205, 6)
        Me._mnuTbEditArray_21.Tag = "LINE5"
        mnuTbEditArray.SetIndex(_mnuTbEditArray_22, CType(22, Short))
        Me._mnuTbEditArray_22.Name = "_mnuTbEditArray_22"
        Me._mnuTbEditArray_22.ShortcutKeyDisplayString = "Ctrl+C"
        Me._mnuTbEditArray_22.Size = New System.Drawing.Size(208, 22)
        Me._mnuTbEditArray_22.Tag = "COPYITRLINK"
        Me._mnuTbEditArray_22.Text = "Cop&y ITR Link"
        mnuTbEditArray.SetIndex(_mnuTbEditArray_23, CType(23, Short))
        Me._mnuTbEditArray_23.Name = "_mnuTbEditArray_23"
        Me._mnuTbEditArray_23.ShortcutKeyDisplayString = "Ctrl+V"
        Me._mnuTbEditArray_23.Size = New System.Drawing.Size(208, 22)
        Me._mnuTbEditArray_23.Tag = "PASTEITRLINK"
        Me._mnuTbEditArray_23.Text = "Paste ITR Lin&k"
        Me._mnuTbEditArray_24.Name = "_mnuTbEditArray_24"
        Me._mnuTbEditArray_24.Size = New System.Drawing.Size(205, 6)
        Me._mnuTbEditArray_24.Tag = "LINE6"
        Me._mnuTbEditArray_24.Visible = False
        mnuTbEditArray.SetIndex(_mnuTbEditArray_25, CType(25, Short))
        Me._mnuTbEditArray_25.Name = "_mnuTbEditArray_25"
        Me._mnuTbEditArray_25.Size = New System.Drawing.Size(208, 22)
        Me._mnuTbEditArray_25.Tag = "ADJENTRY"
        Me._mnuTbEditArray_25.Text = "Ad&justment Entries"
        Me._mnuTbEditArray_25.Visible = False
        mnuTbEditArray.SetIndex(_mnuTbEditArray_26, CType(26, Short))
        Me._mnuTbEditArray_26.Name = "_mnuTbEditArray_26"
        Me._mnuTbEditArray_26.Size = New System.Drawing.Size(208, 22)
        Me._mnuTbEditArray_26.Tag = "SIGNDET"
        Me._mnuTbEditArray_26.Text = "Final A/cs Data Entr&y"
        Me._mnuTbEditArray_26.Visible = False
        mnuTbEditArray.SetIndex(_mnuTbEditArray_27, CType(27, Short))
        Me._mnuTbEditArray_27.Name = "_mnuTbEditArray_27"
        Me._mnuTbEditArray_27.Size = New System.Drawing.Size(208, 22)
        Me._mnuTbEditArray_27.Tag = "CUSTOMISE"
        Me._mnuTbEditArray_27.Text = "&Customise Final A/cs"
        Me._mnuTbEditArray_27.Visible = False
        Me._mnuTbEditArray_28.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {_mnuEditImprtFrmXl_0, _mnuEditImprtFrmXl_1, _mnuEditImprtFrmXl_2})
        mnuTbEditArray.SetIndex(_mnuTbEditArray_28, CType(28, Short))
        Me._mnuTbEditArray_28.Name = "_mnuTbEditArray_28"
        Me._mnuTbEditArray_28.Size = New System.Drawing.Size(208, 22)
        Me._mnuTbEditArray_28.Tag = "IMPRTFRMEXCEL"
        Me._mnuTbEditArray_28.Text = "Import from Excel"
        Me._mnuTbEditArray_28.Visible = False
        mnuEditImprtFrmXl.SetIndex(_mnuEditImprtFrmXl_0, CType(0, Short))
        Me._mnuEditImprtFrmXl_0.Name = "_mnuEditImprtFrmXl_0"
        Me._mnuEditImprtFrmXl_0.Size = New System.Drawing.Size(209, 22)
        Me._mnuEditImprtFrmXl_0.Tag = "IMPRTVALUE"
        Me._mnuEditImprtFrmXl_0.Text = "Import values"
        mnuEditImprtFrmXl.SetIndex(_mnuEditImprtFrmXl_1, CType(1, Short))
        Me._mnuEditImprtFrmXl_1.Name = "_mnuEditImprtFrmXl_1"
        Me._mnuEditImprtFrmXl_1.Size = New System.Drawing.Size(209, 22)
        Me._mnuEditImprtFrmXl_1.Tag = "EXPRTFORMAT"
        Me._mnuEditImprtFrmXl_1.Text = "Export format for import"
        mnuEditImprtFrmXl.SetIndex(_mnuEditImprtFrmXl_2, CType(2, Short))
        Me._mnuEditImprtFrmXl_2.Name = "_mnuEditImprtFrmXl_2"
        Me._mnuEditImprtFrmXl_2.Size = New System.Drawing.Size(209, 22)
        Me._mnuEditImprtFrmXl_2.Tag = "EXPRTWITHVALUES"
        Me._mnuEditImprtFrmXl_2.Text = "Export format with values"
        mnuTbEditArray.SetIndex(_mnuTbEditArray_29, CType(29, Short))
        Me._mnuTbEditArray_29.Name = "_mnuTbEditArray_29"
        Me._mnuTbEditArray_29.Size = New System.Drawing.Size(208, 22)
        Me._mnuTbEditArray_29.Tag = "CREATEDEFAULTACCOUNTS"
        Me._mnuTbEditArray_29.Text = "Create 'Default accounts'"
        Me.mnuview.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {_mnuTbViewArray_0, _mnuTbViewArray_1, _mnuTbViewArray_2, _mnuTbViewArray_3, _mnuTbViewArray_4, _mnuTbViewArray_5, _mnuTbViewArray_6, _mnuTbViewArray_7, _mnuTbViewArray_8, _mnuTbViewArray_9, _mnuTbViewArray_10, _mnuTbViewArray_11, _mnuTbViewArray_12, _mnuTbViewArray_13, _mnuTbViewArray_14, _mnuTbViewArray_15, _mnuTbViewArray_16, _mnuTbViewArray_17, _mnuTbViewArray_18, _mnuTbViewArray_19, _mnuTbViewArray_20, _mnuTbViewArray_21, _mnuTbViewArray_22, _mnuTbViewArray_23, _mnuTbViewArray_24})
        Me.mnuview.Name = "mnuview"
        Me.mnuview.Size = New System.Drawing.Size(44, 18)
        Me.mnuview.Text = "View"
        Me.mnuview.Visible = False
        mnuTbViewArray.SetIndex(_mnuTbViewArray_0, CType(0, Short))
        Me._mnuTbViewArray_0.Name = "_mnuTbViewArray_0"
        Me._mnuTbViewArray_0.Size = New System.Drawing.Size(236, 22)
        Me._mnuTbViewArray_0.Tag = "NORMALVIEW"
        Me._mnuTbViewArray_0.Text = "Defa&ult View"
        mnuTbViewArray.SetIndex(_mnuTbViewArray_1, CType(1, Short))
        Me._mnuTbViewArray_1.Name = "_mnuTbViewArray_1"
        Me._mnuTbViewArray_1.Size = New System.Drawing.Size(236, 22)
        Me._mnuTbViewArray_1.Tag = "TREEVIEW"
        Me._mnuTbViewArray_1.Text = "Hide &Tree View"
        mnuTbViewArray.SetIndex(_mnuTbViewArray_2, CType(2, Short))
        Me._mnuTbViewArray_2.Name = "_mnuTbViewArray_2"
        Me._mnuTbViewArray_2.Size = New System.Drawing.Size(236, 22)
        Me._mnuTbViewArray_2.Tag = "SHOWHIDEPYFIG"
        Me._mnuTbViewArray_2.Text = ShowPYStr
        mnuTbViewArray.SetIndex(_mnuTbViewArray_3, CType(3, Short))
        Me._mnuTbViewArray_3.Name = "_mnuTbViewArray_3"
        Me._mnuTbViewArray_3.Size = New System.Drawing.Size(236, 22)
        Me._mnuTbViewArray_3.Tag = "DELETEPYFIG"
        Me._mnuTbViewArray_3.Text = "Delete P. Y. figures"
        Me._mnuTbViewArray_4.Name = "_mnuTbViewArray_4"
        Me._mnuTbViewArray_4.Size = New System.Drawing.Size(233, 6)
        Me._mnuTbViewArray_4.Tag = "LINE1"
        mnuTbViewArray.SetIndex(_mnuTbViewArray_5, CType(5, Short))
        Me._mnuTbViewArray_5.Name = "_mnuTbViewArray_5"
        Me._mnuTbViewArray_5.Size = New System.Drawing.Size(236, 22)
        Me._mnuTbViewArray_5.Tag = "BS"
        Me._mnuTbViewArray_5.Text = "&Balance Sheet                 Ctrl+/"
        mnuTbViewArray.SetIndex(_mnuTbViewArray_6, CType(6, Short))
        Me._mnuTbViewArray_6.Name = "_mnuTbViewArray_6"
        Me._mnuTbViewArray_6.Size = New System.Drawing.Size(236, 22)
        Me._mnuTbViewArray_6.Tag = "PL"
        Me._mnuTbViewArray_6.Text = "&Profit && Loss A/c             Ctrl+L"
        Me._mnuTbViewArray_7.Enabled = False
        mnuTbViewArray.SetIndex(_mnuTbViewArray_7, CType(7, Short))
        Me._mnuTbViewArray_7.Name = "_mnuTbViewArray_7"
        Me._mnuTbViewArray_7.Size = New System.Drawing.Size(236, 22)
        Me._mnuTbViewArray_7.Tag = "TB"
        Me._mnuTbViewArray_7.Text = "T&rial Balance                   Ctrl+B "
        Me._mnuTbViewArray_8.Name = "_mnuTbViewArray_8"
        Me._mnuTbViewArray_8.Size = New System.Drawing.Size(233, 6)
        Me._mnuTbViewArray_8.Tag = "LINE4"
        mnuTbViewArray.SetIndex(_mnuTbViewArray_9, CType(9, Short))
        Me._mnuTbViewArray_9.Name = "_mnuTbViewArray_9"
        Me._mnuTbViewArray_9.Size = New System.Drawing.Size(236, 22)
        Me._mnuTbViewArray_9.Tag = "FIXDASSETSCH"
        Me._mnuTbViewArray_9.Text = "Fi&xed Asset Data Entry"
        mnuTbViewArray.SetIndex(_mnuTbViewArray_10, CType(10, Short))
        Me._mnuTbViewArray_10.Name = "_mnuTbViewArray_10"
        Me._mnuTbViewArray_10.Size = New System.Drawing.Size(236, 22)
        Me._mnuTbViewArray_10.Tag = "ADJENTRY"
        Me._mnuTbViewArray_10.Text = "Ad&justment Entries         Ctrl+J"
        mnuTbViewArray.SetIndex(_mnuTbViewArray_11, CType(11, Short))
        Me._mnuTbViewArray_11.Name = "_mnuTbViewArray_11"
        Me._mnuTbViewArray_11.Size = New System.Drawing.Size(236, 22)
        Me._mnuTbViewArray_11.Tag = "CUSTOMISE"
        Me._mnuTbViewArray_11.Text = "Cust&omise Final A/cs"
        mnuTbViewArray.SetIndex(_mnuTbViewArray_12, CType(12, Short))
        Me._mnuTbViewArray_12.Name = "_mnuTbViewArray_12"
        Me._mnuTbViewArray_12.Size = New System.Drawing.Size(236, 22)
        Me._mnuTbViewArray_12.Tag = "SIGNDET"
        Me._mnuTbViewArray_12.Text = "Final A/cs Data Entr&y"
        Me._mnuTbViewArray_13.Name = "_mnuTbViewArray_13"
        Me._mnuTbViewArray_13.Size = New System.Drawing.Size(233, 6)
        Me._mnuTbViewArray_13.Tag = "LINE2"
        mnuTbViewArray.SetIndex(_mnuTbViewArray_14, CType(14, Short))
        Me._mnuTbViewArray_14.Name = "_mnuTbViewArray_14"
        Me._mnuTbViewArray_14.Size = New System.Drawing.Size(236, 22)
        Me._mnuTbViewArray_14.Tag = "ASSETS"
        Me._mnuTbViewArray_14.Text = "&Assets"
        mnuTbViewArray.SetIndex(_mnuTbViewArray_15, CType(15, Short))
        Me._mnuTbViewArray_15.Name = "_mnuTbViewArray_15"
        Me._mnuTbViewArray_15.Size = New System.Drawing.Size(236, 22)
        Me._mnuTbViewArray_15.Tag = "LIABILITIES"
        Me._mnuTbViewArray_15.Text = "Liabilitie&s"
        mnuTbViewArray.SetIndex(_mnuTbViewArray_16, CType(16, Short))
        Me._mnuTbViewArray_16.Name = "_mnuTbViewArray_16"
        Me._mnuTbViewArray_16.Size = New System.Drawing.Size(236, 22)
        Me._mnuTbViewArray_16.Tag = "INCOMES"
        Me._mnuTbViewArray_16.Text = "I&ncomes"
        mnuTbViewArray.SetIndex(_mnuTbViewArray_17, CType(17, Short))
        Me._mnuTbViewArray_17.Name = "_mnuTbViewArray_17"
        Me._mnuTbViewArray_17.Size = New System.Drawing.Size(236, 22)
        Me._mnuTbViewArray_17.Tag = "EXPENSES"
        Me._mnuTbViewArray_17.Text = "&Expenses"
        Me._mnuTbViewArray_18.Name = "_mnuTbViewArray_18"
        Me._mnuTbViewArray_18.Size = New System.Drawing.Size(233, 6)
        Me._mnuTbViewArray_18.Tag = "LINE3"
        mnuTbViewArray.SetIndex(_mnuTbViewArray_19, CType(19, Short))
        Me._mnuTbViewArray_19.Name = "_mnuTbViewArray_19"
        Me._mnuTbViewArray_19.Size = New System.Drawing.Size(236, 22)
        Me._mnuTbViewArray_19.Tag = "VIEWALL"
        Me._mnuTbViewArray_19.Text = "Vie&w All"
        mnuTbViewArray.SetIndex(_mnuTbViewArray_20, CType(20, Short))
        Me._mnuTbViewArray_20.Name = "_mnuTbViewArray_20"
        Me._mnuTbViewArray_20.Size = New System.Drawing.Size(236, 22)
        Me._mnuTbViewArray_20.Tag = "DEBITS"
        Me._mnuTbViewArray_20.Text = "&Debits"
        mnuTbViewArray.SetIndex(_mnuTbViewArray_21, CType(21, Short))
        Me._mnuTbViewArray_21.Name = "_mnuTbViewArray_21"
        Me._mnuTbViewArray_21.Size = New System.Drawing.Size(236, 22)
        Me._mnuTbViewArray_21.Tag = "CREDITS"
        Me._mnuTbViewArray_21.Text = "&Credits"
        mnuTbViewArray.SetIndex(_mnuTbViewArray_22, CType(22, Short))
        Me._mnuTbViewArray_22.Name = "_mnuTbViewArray_22"
        Me._mnuTbViewArray_22.Size = New System.Drawing.Size(236, 22)
        Me._mnuTbViewArray_22.Tag = "GROUPS"
        Me._mnuTbViewArray_22.Text = "&Groups"
        mnuTbViewArray.SetIndex(_mnuTbViewArray_23, CType(23, Short))
        Me._mnuTbViewArray_23.Name = "_mnuTbViewArray_23"
        Me._mnuTbViewArray_23.Size = New System.Drawing.Size(236, 22)
        Me._mnuTbViewArray_23.Tag = "LEDGERS"
        Me._mnuTbViewArray_23.Text = "&Ledgers"
        Me._mnuTbViewArray_24.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {_mnuLevels_0, _mnuLevels_1, _mnuLevels_2})
        mnuTbViewArray.SetIndex(_mnuTbViewArray_24, CType(24, Short))
        Me._mnuTbViewArray_24.Name = "_mnuTbViewArray_24"
        Me._mnuTbViewArray_24.Size = New System.Drawing.Size(236, 22)
        Me._mnuTbViewArray_24.Tag = "VIEWACCOUNTS"
        Me._mnuTbViewArray_24.Text = "V&iew options"
        mnuLevels.SetIndex(_mnuLevels_0, CType(0, Short))
        Me._mnuLevels_0.Name = "_mnuLevels_0"
        Me._mnuLevels_0.Size = New System.Drawing.Size(110, 22)
        Me._mnuLevels_0.Tag = "LEVEL1"
        Me._mnuLevels_0.Text = "Level &1"
        mnuLevels.SetIndex(_mnuLevels_1, CType(1, Short))
        Me._mnuLevels_1.Name = "_mnuLevels_1"
        Me._mnuLevels_1.Size = New System.Drawing.Size(110, 22)
        Me._mnuLevels_1.Tag = "LEVEL2"
        Me._mnuLevels_1.Text = "Level &2"
        mnuLevels.SetIndex(_mnuLevels_2, CType(2, Short))
        Me._mnuLevels_2.Name = "_mnuLevels_2"
        Me._mnuLevels_2.Size = New System.Drawing.Size(110, 22)
        Me._mnuLevels_2.Tag = "LEVEL3"
        Me._mnuLevels_2.Text = "Level &3"
        Me.mnuadjEntry.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuEditVouch, Me.mnuDelVouch, Me.mnuInVouchAbove})
        Me.mnuadjEntry.Name = "mnuadjEntry"
        Me.mnuadjEntry.Size = New System.Drawing.Size(111, 18)
        Me.mnuadjEntry.Text = "Adjustment Entry"
        Me.mnuadjEntry.Visible = False
        Me.mnuEditVouch.Name = "mnuEditVouch"
        Me.mnuEditVouch.Size = New System.Drawing.Size(153, 22)
        Me.mnuEditVouch.Text = "Edit Voucher"
        Me.mnuDelVouch.Name = "mnuDelVouch"
        Me.mnuDelVouch.Size = New System.Drawing.Size(153, 22)
        Me.mnuDelVouch.Text = "Delete Voucher"
        Me.mnuInVouchAbove.Name = "mnuInVouchAbove"
        Me.mnuInVouchAbove.Size = New System.Drawing.Size(153, 22)
        Me.mnuInVouchAbove.Text = "Insert Voucher"
        Me.mnuEditBsPl.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {_mnuEditBsPlArray_0, _mnuEditBsPlArray_1, _mnuEditBsPlArray_2, _mnuEditBsPlArray_3, _mnuEditBsPlArray_4, _mnuEditBsPlArray_5, _mnuEditBsPlArray_6, _mnuEditBsPlArray_7, _mnuEditBsPlArray_8})
        Me.mnuEditBsPl.Name = "mnuEditBsPl"
        Me.mnuEditBsPl.Size = New System.Drawing.Size(39, 18)
        Me.mnuEditBsPl.Text = "Edit"
        Me.mnuEditBsPl.Visible = False
        mnuEditBsPlArray.SetIndex(_mnuEditBsPlArray_0, CType(0, Short))
        Me._mnuEditBsPlArray_0.Name = "_mnuEditBsPlArray_0"
        Me._mnuEditBsPlArray_0.Size = New System.Drawing.Size(216, 22)
        Me._mnuEditBsPlArray_0.Tag = "NARRATIONS"
        Me._mnuEditBsPlArray_0.Text = "&Narration"
        mnuEditBsPlArray.SetIndex(_mnuEditBsPlArray_1, CType(1, Short))
        Me._mnuEditBsPlArray_1.Name = "_mnuEditBsPlArray_1"
        Me._mnuEditBsPlArray_1.Size = New System.Drawing.Size(216, 22)
        Me._mnuEditBsPlArray_1.Tag = "SHOWDETAILSINSCHEDULE"
        Me._mnuEditBsPlArray_1.Text = "&Show as Schedule"
        Me._mnuEditBsPlArray_2.Name = "_mnuEditBsPlArray_2"
        Me._mnuEditBsPlArray_2.Size = New System.Drawing.Size(213, 6)
        Me._mnuEditBsPlArray_2.Tag = "LINE1"
        mnuEditBsPlArray.SetIndex(_mnuEditBsPlArray_3, CType(3, Short))
        Me._mnuEditBsPlArray_3.Name = "_mnuEditBsPlArray_3"
        Me._mnuEditBsPlArray_3.Size = New System.Drawing.Size(216, 22)
        Me._mnuEditBsPlArray_3.Tag = "DONOTPRINTTHISGROUP"
        Me._mnuEditBsPlArray_3.Text = "&Do not print this schedule  "
        Me._mnuEditBsPlArray_4.Name = "_mnuEditBsPlArray_4"
        Me._mnuEditBsPlArray_4.Size = New System.Drawing.Size(213, 6)
        Me._mnuEditBsPlArray_4.Tag = "LINE2"
        Me._mnuEditBsPlArray_4.Visible = False
        mnuEditBsPlArray.SetIndex(_mnuEditBsPlArray_5, CType(5, Short))
        Me._mnuEditBsPlArray_5.Name = "_mnuEditBsPlArray_5"
        Me._mnuEditBsPlArray_5.Size = New System.Drawing.Size(216, 22)
        Me._mnuEditBsPlArray_5.Tag = "ADJENTRY"
        Me._mnuEditBsPlArray_5.Text = "&Adjustment Entries"
        Me._mnuEditBsPlArray_5.Visible = False
        mnuEditBsPlArray.SetIndex(_mnuEditBsPlArray_6, CType(6, Short))
        Me._mnuEditBsPlArray_6.Name = "_mnuEditBsPlArray_6"
        Me._mnuEditBsPlArray_6.Size = New System.Drawing.Size(216, 22)
        Me._mnuEditBsPlArray_6.Tag = "SIGNDET"
        Me._mnuEditBsPlArray_6.Text = "Final A/cs Data Entr&y"
        Me._mnuEditBsPlArray_6.Visible = False
        mnuEditBsPlArray.SetIndex(_mnuEditBsPlArray_7, CType(7, Short))
        Me._mnuEditBsPlArray_7.Name = "_mnuEditBsPlArray_7"
        Me._mnuEditBsPlArray_7.Size = New System.Drawing.Size(216, 22)
        Me._mnuEditBsPlArray_7.Tag = "CUSTOMISE"
        Me._mnuEditBsPlArray_7.Text = "&Customise Final A/cs"
        Me._mnuEditBsPlArray_7.Visible = False
        mnuEditBsPlArray.SetIndex(_mnuEditBsPlArray_8, CType(8, Short))
        Me._mnuEditBsPlArray_8.Name = "_mnuEditBsPlArray_8"
        Me._mnuEditBsPlArray_8.Size = New System.Drawing.Size(216, 22)
        Me._mnuEditBsPlArray_8.Tag = GRPBEHAVELIKESUBLEDGER
        Me._mnuEditBsPlArray_8.Text = "&Behaves like Sub-ledger"
        Me.mnuViewBsPl.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {_mnuBsPlViewArray_0, _mnuBsPlViewArray_1, _mnuBsPlViewArray_2, _mnuBsPlViewArray_3, _mnuBsPlViewArray_4, _mnuBsPlViewArray_5, _mnuBsPlViewArray_6, _mnuBsPlViewArray_7, _mnuBsPlViewArray_8, _mnuBsPlViewArray_9, _mnuBsPlViewArray_10, _mnuBsPlViewArray_11})
        Me.mnuViewBsPl.Name = "mnuViewBsPl"
        Me.mnuViewBsPl.Size = New System.Drawing.Size(44, 18)
        Me.mnuViewBsPl.Text = "View"
        Me.mnuViewBsPl.Visible = False
        mnuBsPlViewArray.SetIndex(_mnuBsPlViewArray_0, CType(0, Short))
        Me._mnuBsPlViewArray_0.Name = "_mnuBsPlViewArray_0"
        Me._mnuBsPlViewArray_0.Size = New System.Drawing.Size(227, 22)
        Me._mnuBsPlViewArray_0.Tag = "BALANCESHEET"
        Me._mnuBsPlViewArray_0.Text = "&Balance Sheet              Ctrl+/"
        mnuBsPlViewArray.SetIndex(_mnuBsPlViewArray_1, CType(1, Short))
        Me._mnuBsPlViewArray_1.Name = "_mnuBsPlViewArray_1"
        Me._mnuBsPlViewArray_1.Size = New System.Drawing.Size(227, 22)
        Me._mnuBsPlViewArray_1.Tag = "PROFIT&LOSS"
        Me._mnuBsPlViewArray_1.Text = "&Profit && Loss A/c          Ctrl+L"
        mnuBsPlViewArray.SetIndex(_mnuBsPlViewArray_2, CType(2, Short))
        Me._mnuBsPlViewArray_2.Name = "_mnuBsPlViewArray_2"
        Me._mnuBsPlViewArray_2.Size = New System.Drawing.Size(227, 22)
        Me._mnuBsPlViewArray_2.Tag = "TRIALBALANCE"
        Me._mnuBsPlViewArray_2.Text = "&Trial Balance                 Ctrl+B"
        Me._mnuBsPlViewArray_3.Name = "_mnuBsPlViewArray_3"
        Me._mnuBsPlViewArray_3.Size = New System.Drawing.Size(224, 6)
        Me._mnuBsPlViewArray_3.Tag = "LINE1"
        mnuBsPlViewArray.SetIndex(_mnuBsPlViewArray_4, CType(4, Short))
        Me._mnuBsPlViewArray_4.Name = "_mnuBsPlViewArray_4"
        Me._mnuBsPlViewArray_4.Size = New System.Drawing.Size(227, 22)
        Me._mnuBsPlViewArray_4.Tag = "ADJENTRY"
        Me._mnuBsPlViewArray_4.Text = "&Adjustment Entries"
        mnuBsPlViewArray.SetIndex(_mnuBsPlViewArray_5, CType(5, Short))
        Me._mnuBsPlViewArray_5.Name = "_mnuBsPlViewArray_5"
        Me._mnuBsPlViewArray_5.Size = New System.Drawing.Size(227, 22)
        Me._mnuBsPlViewArray_5.Tag = "FIXDASSETSCH"
        Me._mnuBsPlViewArray_5.Text = "Fi&xed Asset Data Entry"
        mnuBsPlViewArray.SetIndex(_mnuBsPlViewArray_6, CType(6, Short))
        Me._mnuBsPlViewArray_6.Name = "_mnuBsPlViewArray_6"
        Me._mnuBsPlViewArray_6.Size = New System.Drawing.Size(227, 22)
        Me._mnuBsPlViewArray_6.Tag = "SIGNDET"
        Me._mnuBsPlViewArray_6.Text = "Final A/cs Data Entr&y"
        mnuBsPlViewArray.SetIndex(_mnuBsPlViewArray_7, CType(7, Short))
        Me._mnuBsPlViewArray_7.Name = "_mnuBsPlViewArray_7"
        Me._mnuBsPlViewArray_7.Size = New System.Drawing.Size(227, 22)
        Me._mnuBsPlViewArray_7.Tag = "CUSTOMISE"
        Me._mnuBsPlViewArray_7.Text = "&Customise Final A/cs"
        Me._mnuBsPlViewArray_8.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {_mnuViewBsPlScheduleArray_0, _mnuViewBsPlScheduleArray_1, _mnuViewBsPlScheduleArray_2})
        mnuBsPlViewArray.SetIndex(_mnuBsPlViewArray_8, CType(8, Short))
        Me._mnuBsPlViewArray_8.Name = "_mnuBsPlViewArray_8"
        Me._mnuBsPlViewArray_8.Size = New System.Drawing.Size(227, 22)
        Me._mnuBsPlViewArray_8.Tag = "ALLSCHEDULES"
        Me._mnuBsPlViewArray_8.Text = "&Schedules"
        mnuViewBsPlScheduleArray.SetIndex(_mnuViewBsPlScheduleArray_0, CType(0, Short))
        Me._mnuViewBsPlScheduleArray_0.Name = "_mnuViewBsPlScheduleArray_0"
        Me._mnuViewBsPlScheduleArray_0.Size = New System.Drawing.Size(164, 22)
        Me._mnuViewBsPlScheduleArray_0.Tag = "BALANCESHEET"
        Me._mnuViewBsPlScheduleArray_0.Text = "&Balance Sheet"
        mnuViewBsPlScheduleArray.SetIndex(_mnuViewBsPlScheduleArray_1, CType(1, Short))
        Me._mnuViewBsPlScheduleArray_1.Name = "_mnuViewBsPlScheduleArray_1"
        Me._mnuViewBsPlScheduleArray_1.Size = New System.Drawing.Size(164, 22)
        Me._mnuViewBsPlScheduleArray_1.Tag = "PROFITLOSS"
        Me._mnuViewBsPlScheduleArray_1.Text = "&Profit && Loss A/c"
        mnuViewBsPlScheduleArray.SetIndex(_mnuViewBsPlScheduleArray_2, CType(2, Short))
        Me._mnuViewBsPlScheduleArray_2.Name = "_mnuViewBsPlScheduleArray_2"
        Me._mnuViewBsPlScheduleArray_2.Size = New System.Drawing.Size(164, 22)
        Me._mnuViewBsPlScheduleArray_2.Tag = "VIEWALL"
        Me._mnuViewBsPlScheduleArray_2.Text = "&All"
        mnuBsPlViewArray.SetIndex(_mnuBsPlViewArray_9, CType(9, Short))
        Me._mnuBsPlViewArray_9.Name = "_mnuBsPlViewArray_9"
        Me._mnuBsPlViewArray_9.Size = New System.Drawing.Size(227, 22)
        Me._mnuBsPlViewArray_9.Tag = "SHOWNARRATION"
        Me._mnuBsPlViewArray_9.Text = "Show &Narrations"
        Me._mnuBsPlViewArray_9.Visible = False
        mnuBsPlViewArray.SetIndex(_mnuBsPlViewArray_10, CType(10, Short))
        Me._mnuBsPlViewArray_10.Name = "_mnuBsPlViewArray_10"
        Me._mnuBsPlViewArray_10.Size = New System.Drawing.Size(227, 22)
        Me._mnuBsPlViewArray_10.Tag = "HIDEBLNKNARRATION"
        Me._mnuBsPlViewArray_10.Text = "&Hide Blank Narrations"
        Me._mnuBsPlViewArray_10.Visible = False
        mnuBsPlViewArray.SetIndex(_mnuBsPlViewArray_11, CType(11, Short))
        Me._mnuBsPlViewArray_11.Name = "_mnuBsPlViewArray_11"
        Me._mnuBsPlViewArray_11.Size = New System.Drawing.Size(227, 22)
        Me._mnuBsPlViewArray_11.Tag = "HIDEALLNARRATIONS"
        Me._mnuBsPlViewArray_11.Text = "Hi&de All Narrations"
        Me._mnuBsPlViewArray_11.Visible = False
        Me.mnumiscmain.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {_mnumiscsub_0, _mnumiscsub_1})
        Me.mnumiscmain.Name = "mnumiscmain"
        Me.mnumiscmain.Size = New System.Drawing.Size(44, 18)
        Me.mnumiscmain.Text = "Misc"
        Me.mnumiscmain.Visible = False
        mnumiscsub.SetIndex(_mnumiscsub_0, CType(0, Short))
        Me._mnumiscsub_0.Name = "_mnumiscsub_0"
        Me._mnumiscsub_0.Size = New System.Drawing.Size(131, 22)
        Me._mnumiscsub_0.Tag = "WEALTHTAX"
        Me._mnumiscsub_0.Text = "Wealth Tax"
        mnumiscsub.SetIndex(_mnumiscsub_1, CType(1, Short))
        Me._mnumiscsub_1.Name = "_mnumiscsub_1"
        Me._mnumiscsub_1.Size = New System.Drawing.Size(131, 22)
        Me._mnumiscsub_1.Tag = "CREATEBILLS"
        Me._mnumiscsub_1.Text = "Create Bill"
        Me.PicBSvideo.BackColor = System.Drawing.SystemColors.Window
        Me.PicBSvideo.Cursor = System.Windows.Forms.Cursors.Default
        Me.PicBSvideo.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PicBSvideo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.PicBSvideo.Location = New System.Drawing.Point(496, 68)
        Me.PicBSvideo.Name = "PicBSvideo"
        Me.PicBSvideo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PicBSvideo.Size = New System.Drawing.Size(49, 33)
        Me.PicBSvideo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PicBSvideo.TabIndex = 112
        Me.PicBSvideo.TabStop = False
        Me.PicBSvideo.Visible = False
        Me.timeruserbtns.Interval = 10
        Me.FraTlyImport.BackColor = System.Drawing.Color.FromArgb(CType(CType(218, Byte), Integer), CType(CType(209, Byte), Integer), CType(CType(210, Byte), Integer))
        Me.FraTlyImport.Controls.Add(Me.cmbtlycompnyStatus)
        Me.FraTlyImport.Controls.Add(Me.lblcompanystatus)
        Me.FraTlyImport.Controls.Add(Me.fracompany)
        Me.FraTlyImport.Controls.Add(Me._PicUserBtns_4)
        Me.FraTlyImport.Controls.Add(Me._PicUserBtns_3)
        Me.FraTlyImport.Controls.Add(Me._PicUserBtns_2)
        Me.FraTlyImport.Controls.Add(Me._PicUserBtns_1)
        Me.FraTlyImport.Controls.Add(Me._PicUserBtns_0)
        Me.FraTlyImport.Controls.Add(Me._picTallyHelp_1)
        Me.FraTlyImport.Controls.Add(Me._picTallyHelp_0)
        Me.FraTlyImport.Controls.Add(Me.txtTlyPath)
        Me.FraTlyImport.Controls.Add(Me.chkBrowse)
        Me.FraTlyImport.Controls.Add(Me.msfgCompany)
        Me.FraTlyImport.Controls.Add(Me._imgclose_3)
        Me.FraTlyImport.Controls.Add(Me.lblCmpHead)
        Me.FraTlyImport.Controls.Add(Me.Lblimport)
        Me.FraTlyImport.Controls.Add(Me.lblnote)
        Me.FraTlyImport.Controls.Add(Me.lblNw)
        Me.FraTlyImport.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FraTlyImport.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FraTlyImport.Location = New System.Drawing.Point(200, 119)
        Me.FraTlyImport.Name = "FraTlyImport"
        Me.FraTlyImport.Padding = New System.Windows.Forms.Padding(0)
        Me.FraTlyImport.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FraTlyImport.Size = New System.Drawing.Size(667, 448)
        Me.FraTlyImport.TabIndex = 93
        Me.FraTlyImport.TabStop = False
        Me.FraTlyImport.Visible = False
        Me.cmbtlycompnyStatus.BackColor = System.Drawing.SystemColors.Window
        Me.cmbtlycompnyStatus.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbtlycompnyStatus.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbtlycompnyStatus.Font = New System.Drawing.Font("Verdana", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbtlycompnyStatus.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbtlycompnyStatus.IntegralHeight = False
        Me.cmbtlycompnyStatus.Items.AddRange(New Object() {"Horizontal", "Vertical"})
        Me.cmbtlycompnyStatus.Location = New System.Drawing.Point(246, 381)
        Me.cmbtlycompnyStatus.Name = "cmbtlycompnyStatus"
        Me.cmbtlycompnyStatus.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbtlycompnyStatus.Size = New System.Drawing.Size(112, 26)
        Me.cmbtlycompnyStatus.TabIndex = 116
        Me.lblcompanystatus.BackColor = System.Drawing.Color.Transparent
        Me.lblcompanystatus.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblcompanystatus.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblcompanystatus.ForeColor = System.Drawing.Color.Black
        Me.lblcompanystatus.Location = New System.Drawing.Point(40, 386)
        Me.lblcompanystatus.Name = "lblcompanystatus"
        Me.lblcompanystatus.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblcompanystatus.Size = New System.Drawing.Size(193, 20)
        Me.lblcompanystatus.TabIndex = 115
        Me.lblcompanystatus.Text = "Format of Financial statements"
        Me.fracompany.BackColor = System.Drawing.Color.FromArgb(CType(CType(218, Byte), Integer), CType(CType(209, Byte), Integer), CType(CType(210, Byte), Integer))
        Me.fracompany.Controls.Add(Me.txtcompany)
        Me.fracompany.Controls.Add(Me.lblcompany)
        Me.fracompany.Cursor = System.Windows.Forms.Cursors.Default
        Me.fracompany.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fracompany.ForeColor = System.Drawing.SystemColors.WindowText
        Me.fracompany.Location = New System.Drawing.Point(0, 0)
        Me.fracompany.Name = "fracompany"
        Me.fracompany.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fracompany.Size = New System.Drawing.Size(569, 77)
        Me.fracompany.TabIndex = 113
        Me.fracompany.Visible = False
        Me.txtcompany.AcceptsReturn = True
        Me.txtcompany.BackColor = System.Drawing.SystemColors.Window
        Me.txtcompany.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtcompany.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtcompany.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtcompany.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtcompany.Location = New System.Drawing.Point(216, 22)
        Me.txtcompany.MaxLength = 0
        Me.txtcompany.Name = "txtcompany"
        Me.txtcompany.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtcompany.Size = New System.Drawing.Size(281, 22)
        Me.txtcompany.TabIndex = 114
        Me.lblcompany.BackColor = System.Drawing.Color.FromArgb(CType(CType(218, Byte), Integer), CType(CType(209, Byte), Integer), CType(CType(210, Byte), Integer))
        Me.lblcompany.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblcompany.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblcompany.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblcompany.Location = New System.Drawing.Point(8, 22)
        Me.lblcompany.Name = "lblcompany"
        Me.lblcompany.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblcompany.Size = New System.Drawing.Size(225, 22)
        Me.lblcompany.TabIndex = 115
        Me.lblcompany.Text = "Enter Company name to import:"
        Me._PicUserBtns_4.BackColor = System.Drawing.Color.Transparent
        Me._PicUserBtns_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._PicUserBtns_4.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me._PicUserBtns_4.FlatAppearance.BorderSize = 2
        Me._PicUserBtns_4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._PicUserBtns_4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._PicUserBtns_4.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.PicUserBtns.SetIndex(Me._PicUserBtns_4, CType(4, Short))
        Me._PicUserBtns_4.Location = New System.Drawing.Point(424, 409)
        Me._PicUserBtns_4.Name = "_PicUserBtns_4"
        Me._PicUserBtns_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._PicUserBtns_4.Size = New System.Drawing.Size(74, 22)
        Me._PicUserBtns_4.TabIndex = 103
        Me._PicUserBtns_4.Tag = "OK"
        Me._PicUserBtns_4.UseVisualStyleBackColor = False
        Me._PicUserBtns_4.Visible = False
        Me._PicUserBtns_3.BackColor = System.Drawing.Color.Transparent
        Me._PicUserBtns_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._PicUserBtns_3.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me._PicUserBtns_3.FlatAppearance.BorderSize = 2
        Me._PicUserBtns_3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._PicUserBtns_3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._PicUserBtns_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.PicUserBtns.SetIndex(Me._PicUserBtns_3, CType(3, Short))
        Me._PicUserBtns_3.Location = New System.Drawing.Point(334, 409)
        Me._PicUserBtns_3.Name = "_PicUserBtns_3"
        Me._PicUserBtns_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._PicUserBtns_3.Size = New System.Drawing.Size(74, 22)
        Me._PicUserBtns_3.TabIndex = 102
        Me._PicUserBtns_3.Tag = "Browse"
        Me._PicUserBtns_3.UseVisualStyleBackColor = False
        Me._PicUserBtns_3.Visible = False
        Me._PicUserBtns_2.BackColor = System.Drawing.Color.Transparent
        Me._PicUserBtns_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._PicUserBtns_2.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me._PicUserBtns_2.FlatAppearance.BorderSize = 2
        Me._PicUserBtns_2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._PicUserBtns_2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._PicUserBtns_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.PicUserBtns.SetIndex(Me._PicUserBtns_2, CType(2, Short))
        Me._PicUserBtns_2.Location = New System.Drawing.Point(528, 297)
        Me._PicUserBtns_2.Name = "_PicUserBtns_2"
        Me._PicUserBtns_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._PicUserBtns_2.Size = New System.Drawing.Size(106, 29)
        Me._PicUserBtns_2.TabIndex = 101
        Me._PicUserBtns_2.Tag = "Tally Link Repair"
        Me._PicUserBtns_2.UseVisualStyleBackColor = False
        Me._PicUserBtns_2.Visible = False
        Me._PicUserBtns_1.BackColor = System.Drawing.Color.Transparent
        Me._PicUserBtns_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._PicUserBtns_1.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me._PicUserBtns_1.FlatAppearance.BorderSize = 2
        Me._PicUserBtns_1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._PicUserBtns_1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._PicUserBtns_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.PicUserBtns.SetIndex(Me._PicUserBtns_1, CType(1, Short))
        Me._PicUserBtns_1.Location = New System.Drawing.Point(366, 238)
        Me._PicUserBtns_1.Name = "_PicUserBtns_1"
        Me._PicUserBtns_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._PicUserBtns_1.Size = New System.Drawing.Size(106, 29)
        Me._PicUserBtns_1.TabIndex = 100
        Me._PicUserBtns_1.Tag = "Refresh"
        Me._PicUserBtns_1.UseVisualStyleBackColor = False
        Me._PicUserBtns_0.BackColor = System.Drawing.Color.Transparent
        Me._PicUserBtns_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._PicUserBtns_0.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me._PicUserBtns_0.FlatAppearance.BorderSize = 2
        Me._PicUserBtns_0.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._PicUserBtns_0.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._PicUserBtns_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.PicUserBtns.SetIndex(Me._PicUserBtns_0, CType(0, Short))
        Me._PicUserBtns_0.Location = New System.Drawing.Point(198, 238)
        Me._PicUserBtns_0.Name = "_PicUserBtns_0"
        Me._PicUserBtns_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._PicUserBtns_0.Size = New System.Drawing.Size(106, 29)
        Me._PicUserBtns_0.TabIndex = 99
        Me._PicUserBtns_0.Tag = "Import"
        Me._PicUserBtns_0.UseVisualStyleBackColor = False
        Me._picTallyHelp_1.BackColor = System.Drawing.Color.FromArgb(CType(CType(218, Byte), Integer), CType(CType(209, Byte), Integer), CType(CType(210, Byte), Integer))
        Me._picTallyHelp_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._picTallyHelp_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picTallyHelp.SetIndex(Me._picTallyHelp_1, CType(1, Short))
        Me._picTallyHelp_1.Location = New System.Drawing.Point(608, 357)
        Me._picTallyHelp_1.Name = "_picTallyHelp_1"
        Me._picTallyHelp_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._picTallyHelp_1.Size = New System.Drawing.Size(18, 20)
        Me._picTallyHelp_1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me._picTallyHelp_1.TabIndex = 111
        Me._picTallyHelp_1.TabStop = False
        Me._picTallyHelp_0.BackColor = System.Drawing.Color.FromArgb(CType(CType(218, Byte), Integer), CType(CType(209, Byte), Integer), CType(CType(210, Byte), Integer))
        Me._picTallyHelp_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._picTallyHelp_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picTallyHelp.SetIndex(Me._picTallyHelp_0, CType(0, Short))
        Me._picTallyHelp_0.Location = New System.Drawing.Point(608, 16)
        Me._picTallyHelp_0.Name = "_picTallyHelp_0"
        Me._picTallyHelp_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._picTallyHelp_0.Size = New System.Drawing.Size(18, 20)
        Me._picTallyHelp_0.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me._picTallyHelp_0.TabIndex = 110
        Me._picTallyHelp_0.TabStop = False
        Me.txtTlyPath.AcceptsReturn = True
        Me.txtTlyPath.BackColor = System.Drawing.SystemColors.Window
        Me.txtTlyPath.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtTlyPath.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtTlyPath.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTlyPath.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtTlyPath.Location = New System.Drawing.Point(16, 409)
        Me.txtTlyPath.MaxLength = 0
        Me.txtTlyPath.Name = "txtTlyPath"
        Me.txtTlyPath.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtTlyPath.Size = New System.Drawing.Size(311, 22)
        Me.txtTlyPath.TabIndex = 95
        Me.txtTlyPath.Visible = False
        Me.chkBrowse.BackColor = System.Drawing.Color.FromArgb(CType(CType(218, Byte), Integer), CType(CType(209, Byte), Integer), CType(CType(210, Byte), Integer))
        Me.chkBrowse.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkBrowse.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkBrowse.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkBrowse.Location = New System.Drawing.Point(16, 346)
        Me.chkBrowse.Name = "chkBrowse"
        Me.chkBrowse.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkBrowse.Size = New System.Drawing.Size(577, 45)
        Me.chkBrowse.TabIndex = 94
        Me.chkBrowse.Text = "Import from the 'Tally' program, which is open in a network PC."
        Me.chkBrowse.UseVisualStyleBackColor = False
        Me.msfgCompany.Location = New System.Drawing.Point(16, 115)
        Me.msfgCompany.Name = "msfgCompany"
        Me.msfgCompany.OcxState = CType(resources.GetObject("msfgCompany.OcxState"), System.Windows.Forms.AxHost.State)
        Me.msfgCompany.Size = New System.Drawing.Size(638, 111)
        Me.msfgCompany.TabIndex = 96
        Me._imgclose_3.Cursor = System.Windows.Forms.Cursors.Default
        Me.imgclose.SetIndex(Me._imgclose_3, CType(3, Short))
        Me._imgclose_3.Location = New System.Drawing.Point(640, 15)
        Me._imgclose_3.Name = "_imgclose_3"
        Me._imgclose_3.Size = New System.Drawing.Size(16, 13)
        Me._imgclose_3.TabIndex = 114
        Me._imgclose_3.TabStop = False
        Me._imgclose_3.Tag = "FRATLYIMPORTCLOSE"
        Me.lblCmpHead.AutoSize = True
        Me.lblCmpHead.BackColor = System.Drawing.Color.Transparent
        Me.lblCmpHead.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCmpHead.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCmpHead.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCmpHead.Location = New System.Drawing.Point(16, 21)
        Me.lblCmpHead.Name = "lblCmpHead"
        Me.lblCmpHead.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCmpHead.Size = New System.Drawing.Size(211, 16)
        Me.lblCmpHead.TabIndex = 105
        Me.lblCmpHead.Text = "List of companies open in 'Tally'"
        Me.Lblimport.AutoSize = True
        Me.Lblimport.BackColor = System.Drawing.Color.Transparent
        Me.Lblimport.Cursor = System.Windows.Forms.Cursors.Default
        Me.Lblimport.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lblimport.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Lblimport.Location = New System.Drawing.Point(16, 57)
        Me.Lblimport.Name = "Lblimport"
        Me.Lblimport.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Lblimport.Size = New System.Drawing.Size(645, 16)
        Me.Lblimport.TabIndex = 104
        Me.Lblimport.Text = "The list of companies kept open in 'Tally' program, is given below. Double click " & _
            "the relevant Company to import."
        Me.lblnote.BackColor = System.Drawing.Color.Transparent
        Me.lblnote.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblnote.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblnote.ForeColor = System.Drawing.Color.Black
        Me.lblnote.Location = New System.Drawing.Point(16, 296)
        Me.lblnote.Name = "lblnote"
        Me.lblnote.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblnote.Size = New System.Drawing.Size(717, 16)
        Me.lblnote.TabIndex = 98
        Me.lblnote.Text = "If 'Tally' is open and a company is also open, but it is not shown in the above l" & _
            "ist of companies, then click 'Tally link Repair'."
        Me.lblnote.Visible = False
        Me.lblNw.AutoSize = True
        Me.lblNw.BackColor = System.Drawing.Color.Transparent
        Me.lblNw.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblNw.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNw.ForeColor = System.Drawing.Color.Black
        Me.lblNw.Location = New System.Drawing.Point(16, 489)
        Me.lblNw.Name = "lblNw"
        Me.lblNw.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblNw.Size = New System.Drawing.Size(650, 16)
        Me.lblNw.TabIndex = 97
        Me.lblNw.Text = "If 'Tally' is open and a company is also open in network PC, but same is not seen" & _
            " here, then click 'Network PC'."
        Me.lblNw.Visible = False
        Me.FraNarration.BackColor = System.Drawing.SystemColors.Control
        Me.FraNarration.Controls.Add(Me._Optnarration_2)
        Me.FraNarration.Controls.Add(Me._Optnarration_0)
        Me.FraNarration.Controls.Add(Me._Optnarration_1)
        Me.FraNarration.Controls.Add(Me._CmdNarration_2)
        Me.FraNarration.Controls.Add(Me._CmdNarration_1)
        Me.FraNarration.Controls.Add(Me._CmdNarration_0)
        Me.FraNarration.Controls.Add(Me.Txtnarration)
        Me.FraNarration.Controls.Add(Me.lblMessage)
        Me.FraNarration.Controls.Add(Me.lblTitle)
        Me.FraNarration.Controls.Add(Me._imgclose_4)
        Me.FraNarration.Controls.Add(Me.lblNarrTitle)
        Me.FraNarration.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FraNarration.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FraNarration.Location = New System.Drawing.Point(0, 22)
        Me.FraNarration.Name = "FraNarration"
        Me.FraNarration.Padding = New System.Windows.Forms.Padding(0)
        Me.FraNarration.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FraNarration.Size = New System.Drawing.Size(470, 320)
        Me.FraNarration.TabIndex = 80
        Me.FraNarration.TabStop = False
        Me.FraNarration.Visible = False
        Me._Optnarration_2.AutoSize = True
    End Sub
#End Region
End Class
