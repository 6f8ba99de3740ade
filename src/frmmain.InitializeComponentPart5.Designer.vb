Partial Class frmmain
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart5()
        '
        '_mnusubGSTR9_19
        '
        Me._mnusubGSTR9_19.Text = "Import quarterly data from GSTN"
        '
        '_mnusubGSTR9_20
        '
        Me._mnusubGSTR9_20.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnusubGetData_0, Me._mnusubGetData_1, Me._mnusubGetData_2, Me._mnusubGetData_3})
        Me.mnusubGSTR9.SetIndex(Me._mnusubGSTR9_20, CType(20, Short))
        Me._mnusubGSTR9_20.Name = "_mnusubGSTR9_20"
        Me._mnusubGSTR9_20.Size = New System.Drawing.Size(365, 22)
        Me._mnusubGSTR9_20.Tag = "GSTR9GETDATA"
        Me._mnusubGSTR9_20.Text = "Import monthly data from GSTN"
        '
        '_mnusubGetData_0
        '
        Me.mnusubGetData.SetIndex(Me._mnusubGetData_0, CType(0, Short))
        Me._mnusubGetData_0.Name = "_mnusubGetData_0"
        Me._mnusubGetData_0.Size = New System.Drawing.Size(173, 22)
        Me._mnusubGetData_0.Tag = "GETDATAGSTR1"
        Me._mnusubGetData_0.Text = "GSTR-1"
        '
        '_mnusubGetData_1
        '
        Me.mnusubGetData.SetIndex(Me._mnusubGetData_1, CType(1, Short))
        Me._mnusubGetData_1.Name = "_mnusubGetData_1"
        Me._mnusubGetData_1.Size = New System.Drawing.Size(173, 22)
        Me._mnusubGetData_1.Tag = "GETDATAGSTR3B"
        Me._mnusubGetData_1.Text = "GSTR-3B (Tax paid)"
        '
        '_mnusubGetData_2
        '
        Me.mnusubGetData.SetIndex(Me._mnusubGetData_2, CType(2, Short))
        Me._mnusubGetData_2.Name = "_mnusubGetData_2"
        Me._mnusubGetData_2.Size = New System.Drawing.Size(173, 22)
        Me._mnusubGetData_2.Tag = "GETDATAGSTR2A"
        Me._mnusubGetData_2.Text = "GSTR-2A (merged)"
        '
        '_mnusubGetData_3
        '
        Me.mnusubGetData.SetIndex(Me._mnusubGetData_3, CType(3, Short))
        Me._mnusubGetData_3.Name = "_mnusubGetData_3"
        Me._mnusubGetData_3.Size = New System.Drawing.Size(173, 22)
        Me._mnusubGetData_3.Tag = "GETDATAALL"
        Me._mnusubGetData_3.Text = "Both"
        '
        '_mnusubGSTR9_21
        '
        Me._mnusubGSTR9_21.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnu9genannualreport_0, Me._mnu9genannualreport_1, Me._mnu9genannualreport_2})
        Me.mnusubGSTR9.SetIndex(Me._mnusubGSTR9_21, CType(21, Short))
        Me._mnusubGSTR9_21.Name = "_mnusubGSTR9_21"
        Me._mnusubGSTR9_21.Size = New System.Drawing.Size(365, 22)
        Me._mnusubGSTR9_21.Tag = "GSTR9SUM_RET"
        Me._mnusubGSTR9_21.Text = "GSTR 1 - Annual Report"
        '
        '_mnu9genannualreport_0
        '
        Me.mnu9genannualreport.SetIndex(Me._mnu9genannualreport_0, CType(0, Short))
        Me._mnu9genannualreport_0.Name = "_mnu9genannualreport_0"
        Me._mnu9genannualreport_0.Size = New System.Drawing.Size(289, 22)
        Me._mnu9genannualreport_0.Tag = "GSTR9SUM3B"
        Me._mnu9genannualreport_0.Text = "GSTR- 3B Annual summary"
        '
        '_mnu9genannualreport_1
        '
        Me.mnu9genannualreport.SetIndex(Me._mnu9genannualreport_1, CType(1, Short))
        Me._mnu9genannualreport_1.Name = "_mnu9genannualreport_1"
        Me._mnu9genannualreport_1.Size = New System.Drawing.Size(289, 22)
        Me._mnu9genannualreport_1.Tag = "GSTR9EXCSUMRET"
        Me._mnu9genannualreport_1.Text = "Generate - Annual summary "
        '
        '_mnu9genannualreport_2
        '
        Me.mnu9genannualreport.SetIndex(Me._mnu9genannualreport_2, CType(2, Short))
        Me._mnu9genannualreport_2.Name = "_mnu9genannualreport_2"
        Me._mnu9genannualreport_2.Size = New System.Drawing.Size(289, 22)
        Me._mnu9genannualreport_2.Tag = "GSTR9EXCALLDATA"
        Me._mnu9genannualreport_2.Text = "                - All Quarters consolidated data"
        '
        '_mnusubGSTR9_22
        '
        Me._mnusubGSTR9_22.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnusubsummary_0, Me._mnusubsummary_1, Me._mnusubsummary_2})
        Me.mnusubGSTR9.SetIndex(Me._mnusubGSTR9_22, CType(22, Short))
        Me._mnusubGSTR9_22.Name = "_mnusubGSTR9_22"
        Me._mnusubGSTR9_22.Size = New System.Drawing.Size(365, 22)
        Me._mnusubGSTR9_22.Tag = "GSTRSUM_13B"
        Me._mnusubGSTR9_22.Text = "Download GSTR-1/3B Summary (website)"
        Me._mnusubGSTR9_22.Visible = False
        '
        '_mnusubsummary_0
        '
        Me.mnusubsummary.SetIndex(Me._mnusubsummary_0, CType(0, Short))
        Me._mnusubsummary_0.Name = "_mnusubsummary_0"
        Me._mnusubsummary_0.Size = New System.Drawing.Size(194, 22)
        Me._mnusubsummary_0.Tag = "COMPUTE_SUM"
        Me._mnusubsummary_0.Text = "GSTR-1 && 3B summary"
        '
        '_mnusubsummary_1
        '
        Me.mnusubsummary.SetIndex(Me._mnusubsummary_1, CType(1, Short))
        Me._mnusubsummary_1.Name = "_mnusubsummary_1"
        Me._mnusubsummary_1.Size = New System.Drawing.Size(194, 22)
        Me._mnusubsummary_1.Tag = "1SUM"
        Me._mnusubsummary_1.Text = "GSTR-1 summary"
        '
        '_mnusubsummary_2
        '
        Me.mnusubsummary.SetIndex(Me._mnusubsummary_2, CType(2, Short))
        Me._mnusubsummary_2.Name = "_mnusubsummary_2"
        Me._mnusubsummary_2.Size = New System.Drawing.Size(194, 22)
        Me._mnusubsummary_2.Tag = "3BSUM"
        Me._mnusubsummary_2.Text = "GSTR-3B summary"
        '
        '_mnusubGSTR9_23
        '
        Me.mnusubGSTR9.SetIndex(Me._mnusubGSTR9_23, CType(23, Short))
        Me._mnusubGSTR9_23.Name = "_mnusubGSTR9_23"
        Me._mnusubGSTR9_23.Size = New System.Drawing.Size(365, 22)
        Me._mnusubGSTR9_23.Tag = "9SUM"
        Me._mnusubGSTR9_23.Text = "Download GSTR -9  Draft - PDF"
        '
        '_mnusubGSTR9_27
        '
        Me.mnusubGSTR9.SetIndex(Me._mnusubGSTR9_27, CType(27, Short))
        Me._mnusubGSTR9_27.Name = "_mnusubGSTR9_27"
        Me._mnusubGSTR9_27.Size = New System.Drawing.Size(365, 22)
        Me._mnusubGSTR9_27.Tag = "9EXCEL"
        Me._mnusubGSTR9_27.Text = "                                 - Excel"
        '
        '_mnusubGSTR9_24
        '
        Me._mnusubGSTR9_24.Name = "_mnusubGSTR9_24"
        Me._mnusubGSTR9_24.Size = New System.Drawing.Size(362, 6)
        Me._mnusubGSTR9_24.Tag = "GSTR9LINE3"
        '
        '_mnusubGSTR9_25
        '
        Me.mnusubGSTR9.SetIndex(Me._mnusubGSTR9_25, CType(25, Short))
        Me._mnusubGSTR9_25.Name = "_mnusubGSTR9_25"
        Me._mnusubGSTR9_25.Size = New System.Drawing.Size(365, 22)
        Me._mnusubGSTR9_25.Tag = "EDITONLINE"
        Me._mnusubGSTR9_25.Text = "Edit Data - Online"
        '
        '_mnusubGstForms_17
        '
        Me._mnusubGstForms_17.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnusubGSTR9C_0, Me._mnusubGSTR9C_1, Me._mnusubGSTR9C_2, Me._mnusubGSTR9C_3, Me._mnusubGSTR9C_4, Me._mnusubGSTR9C_5, Me._mnusubGSTR9C_6, Me._mnusubGSTR9C_7, Me._mnusubGSTR9C_8, Me._mnusubGSTR9C_9, Me._mnusubGSTR9C_10, Me._mnusubGSTR9C_11, Me._mnusubGSTR9C_12, Me._mnusubGSTR9C_13, Me._mnusubGSTR9C_14, Me._mnusubGSTR9C_15})
        Me.mnusubGstForms.SetIndex(Me._mnusubGstForms_17, CType(17, Short))
        Me._mnusubGstForms_17.Name = "_mnusubGstForms_17"
        Me._mnusubGstForms_17.Size = New System.Drawing.Size(305, 22)
        Me._mnusubGstForms_17.Tag = "GSTR9C"
        Me._mnusubGstForms_17.Text = "GSTR-9C"
        Me._mnusubGstForms_17.Visible = False
        '
        '_mnusubGSTR9C_0
        '
        Me.mnusubGSTR9C.SetIndex(Me._mnusubGSTR9C_0, CType(0, Short))
        Me._mnusubGSTR9C_0.Name = "_mnusubGSTR9C_0"
        Me._mnusubGSTR9C_0.Size = New System.Drawing.Size(316, 22)
        Me._mnusubGSTR9C_0.Tag = "GETDATAGSTN"
        Me._mnusubGSTR9C_0.Text = "1. Download GSTR-9 data - Import to software"
        '
        '_mnusubGSTR9C_1
        '
        Me.mnusubGSTR9C.SetIndex(Me._mnusubGSTR9C_1, CType(1, Short))
        Me._mnusubGSTR9C_1.Name = "_mnusubGSTR9C_1"
        Me._mnusubGSTR9C_1.Size = New System.Drawing.Size(316, 22)
        Me._mnusubGSTR9C_1.Tag = "DWNLDPDF9C"
        Me._mnusubGSTR9C_1.Text = "                                              - PDF "
        '
        '_mnusubGSTR9C_2
        '
        Me.mnusubGSTR9C.SetIndex(Me._mnusubGSTR9C_2, CType(2, Short))
        Me._mnusubGSTR9C_2.Name = "_mnusubGSTR9C_2"
        Me._mnusubGSTR9C_2.Size = New System.Drawing.Size(316, 22)
        Me._mnusubGSTR9C_2.Tag = "SAVE"
        Me._mnusubGSTR9C_2.Text = "2. e-Return Upload"
        '
        '_mnusubGSTR9C_3
        '
        Me.mnusubGSTR9C.SetIndex(Me._mnusubGSTR9C_3, CType(3, Short))
        Me._mnusubGSTR9C_3.Name = "_mnusubGSTR9C_3"
        Me._mnusubGSTR9C_3.Size = New System.Drawing.Size(316, 22)
        Me._mnusubGSTR9C_3.Tag = "SUBMIT"
        Me._mnusubGSTR9C_3.Text = "2. Submit"
        '
        '_mnusubGSTR9C_4
        '
        Me.mnusubGSTR9C.SetIndex(Me._mnusubGSTR9C_4, CType(4, Short))
        Me._mnusubGSTR9C_4.Name = "_mnusubGSTR9C_4"
        Me._mnusubGSTR9C_4.Size = New System.Drawing.Size(316, 22)
        Me._mnusubGSTR9C_4.Tag = "PAYMENT"
        Me._mnusubGSTR9C_4.Text = "3. e-Payment"
        '
        '_mnusubGSTR9C_5
        '
        Me.mnusubGSTR9C.SetIndex(Me._mnusubGSTR9C_5, CType(5, Short))
        Me._mnusubGSTR9C_5.Name = "_mnusubGSTR9C_5"
        Me._mnusubGSTR9C_5.Size = New System.Drawing.Size(316, 22)
        Me._mnusubGSTR9C_5.Tag = "GSTR9CSETLIABLE"
        Me._mnusubGSTR9C_5.Text = "4. Set-off Liability"
        '
        '_mnusubGSTR9C_6
        '
        Me.mnusubGSTR9C.SetIndex(Me._mnusubGSTR9C_6, CType(6, Short))
        Me._mnusubGSTR9C_6.Name = "_mnusubGSTR9C_6"
        Me._mnusubGSTR9C_6.Size = New System.Drawing.Size(316, 22)
        Me._mnusubGSTR9C_6.Tag = "FILE"
        Me._mnusubGSTR9C_6.Text = "5. File"
        '
        '_mnusubGSTR9C_7
        '
        Me._mnusubGSTR9C_7.Name = "_mnusubGSTR9C_7"
        Me._mnusubGSTR9C_7.Size = New System.Drawing.Size(313, 6)
        Me._mnusubGSTR9C_7.Tag = "GSTR9CLINE1"
        '
        '_mnusubGSTR9C_8
        '
        Me.mnusubGSTR9C.SetIndex(Me._mnusubGSTR9C_8, CType(8, Short))
        Me._mnusubGSTR9C_8.Name = "_mnusubGSTR9C_8"
        Me._mnusubGSTR9C_8.Size = New System.Drawing.Size(316, 22)
        Me._mnusubGSTR9C_8.Tag = "GSTR9CDWDTPDF"
        Me._mnusubGSTR9C_8.Text = "Download GSTR-9C data - PDF"
        '
        '_mnusubGSTR9C_9
        '
        Me.mnusubGSTR9C.SetIndex(Me._mnusubGSTR9C_9, CType(9, Short))
        Me._mnusubGSTR9C_9.Name = "_mnusubGSTR9C_9"
        Me._mnusubGSTR9C_9.Size = New System.Drawing.Size(316, 22)
        Me._mnusubGSTR9C_9.Tag = "PAPR_RTRN_FULL"
        Me._mnusubGSTR9C_9.Text = "Paper return"
        '
        '_mnusubGSTR9C_10
        '
        Me._mnusubGSTR9C_10.Name = "_mnusubGSTR9C_10"
        Me._mnusubGSTR9C_10.Size = New System.Drawing.Size(313, 6)
        Me._mnusubGSTR9C_10.Tag = "GSTR9CLINE2"
        '
        '_mnusubGSTR9C_11
        '
        Me.mnusubGSTR9C.SetIndex(Me._mnusubGSTR9C_11, CType(11, Short))
        Me._mnusubGSTR9C_11.Name = "_mnusubGSTR9C_11"
        Me._mnusubGSTR9C_11.Size = New System.Drawing.Size(316, 22)
        Me._mnusubGSTR9C_11.Tag = "UPLD_STATS"
        Me._mnusubGSTR9C_11.Text = "Check e-return upload Status"
        '
        '_mnusubGSTR9C_12
        '
        Me.mnusubGSTR9C.SetIndex(Me._mnusubGSTR9C_12, CType(12, Short))
        Me._mnusubGSTR9C_12.Name = "_mnusubGSTR9C_12"
        Me._mnusubGSTR9C_12.Size = New System.Drawing.Size(316, 22)
        Me._mnusubGSTR9C_12.Tag = "GSTR9CSAVERETURN"
        Me._mnusubGSTR9C_12.Text = "Edit Saved return - Online"
        '
        '_mnusubGSTR9C_13
        '
        Me._mnusubGSTR9C_13.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnusubDownData2_0, Me._mnusubDownData2_1, Me._mnusubDownData2_2})
        Me.mnusubGSTR9C.SetIndex(Me._mnusubGSTR9C_13, CType(13, Short))
        Me._mnusubGSTR9C_13.Name = "_mnusubGSTR9C_13"
        Me._mnusubGSTR9C_13.Size = New System.Drawing.Size(316, 22)
        Me._mnusubGSTR9C_13.Tag = "GSTR9CDOWNDATA"
        Me._mnusubGSTR9C_13.Text = "Download data"
        '
        '_mnusubDownData2_0
        '
        Me.mnusubDownData2.SetIndex(Me._mnusubDownData2_0, CType(0, Short))
        Me._mnusubDownData2_0.Name = "_mnusubDownData2_0"
        Me._mnusubDownData2_0.Size = New System.Drawing.Size(123, 22)
        Me._mnusubDownData2_0.Tag = "GSTR9CDWDTWORD"
        Me._mnusubDownData2_0.Text = "MS Word"
        '
        '_mnusubDownData2_1
        '
        Me.mnusubDownData2.SetIndex(Me._mnusubDownData2_1, CType(1, Short))
        Me._mnusubDownData2_1.Name = "_mnusubDownData2_1"
        Me._mnusubDownData2_1.Size = New System.Drawing.Size(123, 22)
        Me._mnusubDownData2_1.Tag = "GSTR9CDWDTPDF"
        Me._mnusubDownData2_1.Text = "PDF "
        '
        '_mnusubDownData2_2
        '
        Me.mnusubDownData2.SetIndex(Me._mnusubDownData2_2, CType(2, Short))
        Me._mnusubDownData2_2.Name = "_mnusubDownData2_2"
        Me._mnusubDownData2_2.Size = New System.Drawing.Size(123, 22)
        Me._mnusubDownData2_2.Tag = "GSTR9CDWDTIMPORT"
        Me._mnusubDownData2_2.Text = "Import"
        '
        '_mnusubGSTR9C_14
        '
        Me._mnusubGSTR9C_14.Name = "_mnusubGSTR9C_14"
        Me._mnusubGSTR9C_14.Size = New System.Drawing.Size(313, 6)
        Me._mnusubGSTR9C_14.Tag = "GSTR9CLINE3"
        '
        '_mnusubGSTR9C_15
        '
        Me.mnusubGSTR9C.SetIndex(Me._mnusubGSTR9C_15, CType(15, Short))
        Me._mnusubGSTR9C_15.Name = "_mnusubGSTR9C_15"
        Me._mnusubGSTR9C_15.Size = New System.Drawing.Size(316, 22)
        Me._mnusubGSTR9C_15.Tag = "IMPORT_PY_9C_JSON"
        Me._mnusubGSTR9C_15.Text = "Import PY data"
        '
        'mnusubGstForms_26
        '
        Me.mnusubGstForms_26.Name = "mnusubGstForms_26"
        Me.mnusubGstForms_26.Size = New System.Drawing.Size(305, 22)
        Me.mnusubGstForms_26.Tag = ""
        Me.mnusubGstForms_26.Text = "GSTR-1, 2B && 3B comparison"
        Me.mnusubGstForms_26.Visible = False
        '
        '_mnusubGstForms_9
        '
        Me.mnusubGstForms.SetIndex(Me._mnusubGstForms_9, CType(9, Short))
        Me._mnusubGstForms_9.Name = "_mnusubGstForms_9"
        Me._mnusubGstForms_9.Size = New System.Drawing.Size(305, 22)
        Me._mnusubGstForms_9.Tag = "TDS_TCS_CREDITFILE"
        Me._mnusubGstForms_9.Text = "TDS && TCS credit (file online)"
        Me._mnusubGstForms_9.Visible = False
        '
        '_mnusubGstForms_18
        '
        Me._mnusubGstForms_18.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnusubGSTR4Annual_Arr_0, Me._mnusubGSTR4Annual_Arr_1, Me._mnusubGSTR4Annual_Arr_2, Me._mnusubGSTR4Annual_Arr_3, Me._mnusubGSTR4Annual_Arr_4, Me._mnusubGSTR4Annual_Arr_5, Me._mnusubGSTR4Annual_Arr_6, Me._mnusubGSTR4Annual_Arr_7, Me._mnusubGSTR4Annual_Arr_8, Me._mnusubGSTR4Annual_Arr_9, Me._mnusubGSTR4Annual_Arr_10})
        Me.mnusubGstForms.SetIndex(Me._mnusubGstForms_18, CType(18, Short))
        Me._mnusubGstForms_18.Name = "_mnusubGstForms_18"
        Me._mnusubGstForms_18.Size = New System.Drawing.Size(305, 22)
        Me._mnusubGstForms_18.Tag = "GSTR4ANNUAL"
        Me._mnusubGstForms_18.Text = "GSTR-4"
        Me._mnusubGstForms_18.Visible = False
        '
        '_mnusubGSTR4Annual_Arr_0
        '
        Me.mnusubGSTR4Annual_Arr.SetIndex(Me._mnusubGSTR4Annual_Arr_0, CType(0, Short))
        Me._mnusubGSTR4Annual_Arr_0.Name = "_mnusubGSTR4Annual_Arr_0"
        Me._mnusubGSTR4Annual_Arr_0.Size = New System.Drawing.Size(233, 22)
        Me._mnusubGSTR4Annual_Arr_0.Tag = "GETDATAGSTN"
        Me._mnusubGSTR4Annual_Arr_0.Text = "1. Download GSTR-4A data"
        '
        '_mnusubGSTR4Annual_Arr_1
        '
        Me.mnusubGSTR4Annual_Arr.SetIndex(Me._mnusubGSTR4Annual_Arr_1, CType(1, Short))
        Me._mnusubGSTR4Annual_Arr_1.Name = "_mnusubGSTR4Annual_Arr_1"
        Me._mnusubGSTR4Annual_Arr_1.Size = New System.Drawing.Size(233, 22)
        Me._mnusubGSTR4Annual_Arr_1.Tag = "SAVE"
        Me._mnusubGSTR4Annual_Arr_1.Text = "2. e-Return Upload"
        '
        '_mnusubGSTR4Annual_Arr_2
        '
        Me.mnusubGSTR4Annual_Arr.SetIndex(Me._mnusubGSTR4Annual_Arr_2, CType(2, Short))
        Me._mnusubGSTR4Annual_Arr_2.Name = "_mnusubGSTR4Annual_Arr_2"
        Me._mnusubGSTR4Annual_Arr_2.Size = New System.Drawing.Size(233, 22)
        Me._mnusubGSTR4Annual_Arr_2.Tag = "PAYMENT"
        Me._mnusubGSTR4Annual_Arr_2.Text = "3. e-Payment"
        '
        '_mnusubGSTR4Annual_Arr_3
        '
        Me.mnusubGSTR4Annual_Arr.SetIndex(Me._mnusubGSTR4Annual_Arr_3, CType(3, Short))
        Me._mnusubGSTR4Annual_Arr_3.Name = "_mnusubGSTR4Annual_Arr_3"
        Me._mnusubGSTR4Annual_Arr_3.Size = New System.Drawing.Size(233, 22)
        Me._mnusubGSTR4Annual_Arr_3.Tag = "FILE"
        Me._mnusubGSTR4Annual_Arr_3.Text = "4. File"
        '
        '_mnusubGSTR4Annual_Arr_4
        '
        Me._mnusubGSTR4Annual_Arr_4.Name = "_mnusubGSTR4Annual_Arr_4"
        Me._mnusubGSTR4Annual_Arr_4.Size = New System.Drawing.Size(230, 6)
        Me._mnusubGSTR4Annual_Arr_4.Tag = "LINE1"
        '
        '_mnusubGSTR4Annual_Arr_5
        '
        Me.mnusubGSTR4Annual_Arr.SetIndex(Me._mnusubGSTR4Annual_Arr_5, CType(5, Short))
        Me._mnusubGSTR4Annual_Arr_5.Name = "_mnusubGSTR4Annual_Arr_5"
        Me._mnusubGSTR4Annual_Arr_5.Size = New System.Drawing.Size(233, 22)
        Me._mnusubGSTR4Annual_Arr_5.Tag = "PAPR_RTRN_FULL"
        Me._mnusubGSTR4Annual_Arr_5.Text = "Paper return"
        '
        '_mnusubGSTR4Annual_Arr_6
        '
        Me.mnusubGSTR4Annual_Arr.SetIndex(Me._mnusubGSTR4Annual_Arr_6, CType(6, Short))
        Me._mnusubGSTR4Annual_Arr_6.Name = "_mnusubGSTR4Annual_Arr_6"
        Me._mnusubGSTR4Annual_Arr_6.Size = New System.Drawing.Size(233, 22)
        Me._mnusubGSTR4Annual_Arr_6.Tag = "GEN_SUM_WEB"
        Me._mnusubGSTR4Annual_Arr_6.Text = "Download summary - PDF"
        '
        '_mnusubGSTR4Annual_Arr_7
        '
        Me.mnusubGSTR4Annual_Arr.SetIndex(Me._mnusubGSTR4Annual_Arr_7, CType(7, Short))
        Me._mnusubGSTR4Annual_Arr_7.Name = "_mnusubGSTR4Annual_Arr_7"
        Me._mnusubGSTR4Annual_Arr_7.Size = New System.Drawing.Size(233, 22)
        Me._mnusubGSTR4Annual_Arr_7.Tag = "GEN_DATA_EXCEL"
        Me._mnusubGSTR4Annual_Arr_7.Text = "Download GSTR-4 data - Excel"
        '
        '_mnusubGSTR4Annual_Arr_8
        '
        Me._mnusubGSTR4Annual_Arr_8.Name = "_mnusubGSTR4Annual_Arr_8"
        Me._mnusubGSTR4Annual_Arr_8.Size = New System.Drawing.Size(230, 6)
        Me._mnusubGSTR4Annual_Arr_8.Tag = "LINE2"
        '
        '_mnusubGSTR4Annual_Arr_9
        '
        Me.mnusubGSTR4Annual_Arr.SetIndex(Me._mnusubGSTR4Annual_Arr_9, CType(9, Short))
        Me._mnusubGSTR4Annual_Arr_9.Name = "_mnusubGSTR4Annual_Arr_9"
        Me._mnusubGSTR4Annual_Arr_9.Size = New System.Drawing.Size(233, 22)
        Me._mnusubGSTR4Annual_Arr_9.Tag = "UPLD_STATS"
        Me._mnusubGSTR4Annual_Arr_9.Text = "Check e-Return upload Status"
        '
        '_mnusubGSTR4Annual_Arr_10
        '
        Me.mnusubGSTR4Annual_Arr.SetIndex(Me._mnusubGSTR4Annual_Arr_10, CType(10, Short))
        Me._mnusubGSTR4Annual_Arr_10.Name = "_mnusubGSTR4Annual_Arr_10"
        Me._mnusubGSTR4Annual_Arr_10.Size = New System.Drawing.Size(233, 22)
        Me._mnusubGSTR4Annual_Arr_10.Tag = "EDTSAVDRTN"
        Me._mnusubGSTR4Annual_Arr_10.Text = "Edit data online"
        '
        '_mnusubGstForms_19
        '
        Me.mnusubGstForms.SetIndex(Me._mnusubGstForms_19, CType(19, Short))
        Me._mnusubGstForms_19.Name = "_mnusubGstForms_19"
        Me._mnusubGstForms_19.Size = New System.Drawing.Size(305, 22)
        Me._mnusubGstForms_19.Tag = "ITC_FILEONLINE"
        Me._mnusubGstForms_19.Text = "ITC-04 (file online)"
        Me._mnusubGstForms_19.Visible = False
        '
        '_mnusubGstForms_20
        '
        Me.mnusubGstForms.SetIndex(Me._mnusubGstForms_20, CType(20, Short))
        Me._mnusubGstForms_20.Name = "_mnusubGstForms_20"
        Me._mnusubGstForms_20.Size = New System.Drawing.Size(305, 22)
        Me._mnusubGstForms_20.Tag = "GSTR2A_INVOICE"
        Me._mnusubGstForms_20.Text = "Invoices only in GSTR-2A (not in 2B)"
        Me._mnusubGstForms_20.Visible = False
        '
        '_mnusubGstForms_27
        '
        Me.mnusubGstForms.SetIndex(Me._mnusubGstForms_27, CType(27, Short))
        Me._mnusubGstForms_27.Name = "_mnusubGstForms_27"
        Me._mnusubGstForms_27.Size = New System.Drawing.Size(305, 22)
        Me._mnusubGstForms_27.Tag = "UPDATE_ITC"
        Me._mnusubGstForms_27.Text = "Update 'ITC reversal opening balance'"
        Me._mnusubGstForms_27.Visible = False
        '
        '_mnusubGstForms_21
        '
        Me._mnusubGstForms_21.Name = "_mnusubGstForms_21"
        Me._mnusubGstForms_21.Size = New System.Drawing.Size(302, 6)
        Me._mnusubGstForms_21.Tag = "GSTFORMSLINEBREAK"
        Me._mnusubGstForms_21.Visible = False
        '
        '_mnusubGstForms_22
        '
        Me._mnusubGstForms_22.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnuQutrGSTmonth_0, Me._mnuQutrGSTmonth_1, Me._mnuQutrGSTmonth_2, Me._mnuQutrGSTmonth_3, Me._mnuGSTmonth_0, Me._mnuGSTmonth_1, Me._mnuGSTmonth_2, Me._mnuGSTmonth_3, Me._mnuGSTmonth_4, Me._mnuGSTmonth_5, Me._mnuGSTmonth_6, Me._mnuGSTmonth_7, Me._mnuGSTmonth_8, Me._mnuGSTmonth_9, Me._mnuGSTmonth_10, Me._mnuGSTmonth_11})
        Me.mnusubGstForms.SetIndex(Me._mnusubGstForms_22, CType(22, Short))
        Me._mnusubGstForms_22.Name = "_mnusubGstForms_22"
        Me._mnusubGstForms_22.Size = New System.Drawing.Size(305, 22)
        Me._mnusubGstForms_22.Tag = "GSTFORMMONTH"
        Me._mnusubGstForms_22.Text = "Select Month"
        Me._mnusubGstForms_22.Visible = False
        '
        '_mnuQutrGSTmonth_0
        '
        Me.mnuQutrGSTmonth.SetIndex(Me._mnuQutrGSTmonth_0, CType(0, Short))
        Me._mnuQutrGSTmonth_0.Name = "_mnuQutrGSTmonth_0"
        Me._mnuQutrGSTmonth_0.Size = New System.Drawing.Size(131, 22)
        Me._mnuQutrGSTmonth_0.Tag = "QTR_APRJUN"
        Me._mnuQutrGSTmonth_0.Text = "Apr-Jun"
        '
        '_mnuQutrGSTmonth_1
        '
        Me.mnuQutrGSTmonth.SetIndex(Me._mnuQutrGSTmonth_1, CType(1, Short))
        Me._mnuQutrGSTmonth_1.Name = "_mnuQutrGSTmonth_1"
        Me._mnuQutrGSTmonth_1.Size = New System.Drawing.Size(131, 22)
        Me._mnuQutrGSTmonth_1.Tag = "QTR_JULSEP"
        Me._mnuQutrGSTmonth_1.Text = "Jul-Sep"
        Me._mnuQutrGSTmonth_1.Visible = False
        '
        '_mnuQutrGSTmonth_2
        '
        Me.mnuQutrGSTmonth.SetIndex(Me._mnuQutrGSTmonth_2, CType(2, Short))
        Me._mnuQutrGSTmonth_2.Name = "_mnuQutrGSTmonth_2"
        Me._mnuQutrGSTmonth_2.Size = New System.Drawing.Size(131, 22)
        Me._mnuQutrGSTmonth_2.Tag = "QTR_OCTDEC"
        Me._mnuQutrGSTmonth_2.Text = "Oct-Dec"
        Me._mnuQutrGSTmonth_2.Visible = False
        '
        '_mnuQutrGSTmonth_3
        '
        Me.mnuQutrGSTmonth.SetIndex(Me._mnuQutrGSTmonth_3, CType(3, Short))
        Me._mnuQutrGSTmonth_3.Name = "_mnuQutrGSTmonth_3"
        Me._mnuQutrGSTmonth_3.Size = New System.Drawing.Size(131, 22)
        Me._mnuQutrGSTmonth_3.Tag = "QTR_JANMAR"
        Me._mnuQutrGSTmonth_3.Text = "Jan-Mar"
        Me._mnuQutrGSTmonth_3.Visible = False
        '
        '_mnuGSTmonth_0
        '
        Me.mnuGSTmonth.SetIndex(Me._mnuGSTmonth_0, CType(0, Short))
        Me._mnuGSTmonth_0.Name = "_mnuGSTmonth_0"
        Me._mnuGSTmonth_0.Size = New System.Drawing.Size(131, 22)
        Me._mnuGSTmonth_0.Tag = "GST_APR"
        Me._mnuGSTmonth_0.Text = "April"
        Me._mnuGSTmonth_0.Visible = False
        '
        '_mnuGSTmonth_1
        '
        Me.mnuGSTmonth.SetIndex(Me._mnuGSTmonth_1, CType(1, Short))
        Me._mnuGSTmonth_1.Name = "_mnuGSTmonth_1"
        Me._mnuGSTmonth_1.Size = New System.Drawing.Size(131, 22)
        Me._mnuGSTmonth_1.Tag = "GST_MAY"
        Me._mnuGSTmonth_1.Text = "May"
        Me._mnuGSTmonth_1.Visible = False
        '
        '_mnuGSTmonth_2
        '
        Me.mnuGSTmonth.SetIndex(Me._mnuGSTmonth_2, CType(2, Short))
        Me._mnuGSTmonth_2.Name = "_mnuGSTmonth_2"
        Me._mnuGSTmonth_2.Size = New System.Drawing.Size(131, 22)
        Me._mnuGSTmonth_2.Tag = "GST_JUN"
        Me._mnuGSTmonth_2.Text = "June"
        Me._mnuGSTmonth_2.Visible = False
        '
        '_mnuGSTmonth_3
        '
        Me.mnuGSTmonth.SetIndex(Me._mnuGSTmonth_3, CType(3, Short))
        Me._mnuGSTmonth_3.Name = "_mnuGSTmonth_3"
        Me._mnuGSTmonth_3.Size = New System.Drawing.Size(131, 22)
        Me._mnuGSTmonth_3.Tag = "GST_JULY"
        Me._mnuGSTmonth_3.Text = "July"
        Me._mnuGSTmonth_3.Visible = False
        '
        '_mnuGSTmonth_4
        '
        Me.mnuGSTmonth.SetIndex(Me._mnuGSTmonth_4, CType(4, Short))
        Me._mnuGSTmonth_4.Name = "_mnuGSTmonth_4"
        Me._mnuGSTmonth_4.Size = New System.Drawing.Size(131, 22)
        Me._mnuGSTmonth_4.Tag = "GST_AUG"
        Me._mnuGSTmonth_4.Text = "August"
        Me._mnuGSTmonth_4.Visible = False
        '
        '_mnuGSTmonth_5
        '
        Me.mnuGSTmonth.SetIndex(Me._mnuGSTmonth_5, CType(5, Short))
        Me._mnuGSTmonth_5.Name = "_mnuGSTmonth_5"
        Me._mnuGSTmonth_5.Size = New System.Drawing.Size(131, 22)
        Me._mnuGSTmonth_5.Tag = "GST_SEP"
        Me._mnuGSTmonth_5.Text = "September"
        Me._mnuGSTmonth_5.Visible = False
        '
        '_mnuGSTmonth_6
        '
        Me.mnuGSTmonth.SetIndex(Me._mnuGSTmonth_6, CType(6, Short))
        Me._mnuGSTmonth_6.Name = "_mnuGSTmonth_6"
        Me._mnuGSTmonth_6.Size = New System.Drawing.Size(131, 22)
        Me._mnuGSTmonth_6.Tag = "GST_OCT"
        Me._mnuGSTmonth_6.Text = "October"
        Me._mnuGSTmonth_6.Visible = False
        '
        '_mnuGSTmonth_7
        '
        Me.mnuGSTmonth.SetIndex(Me._mnuGSTmonth_7, CType(7, Short))
        Me._mnuGSTmonth_7.Name = "_mnuGSTmonth_7"
        Me._mnuGSTmonth_7.Size = New System.Drawing.Size(131, 22)
        Me._mnuGSTmonth_7.Tag = "GST_NOV"
        Me._mnuGSTmonth_7.Text = "November"
        Me._mnuGSTmonth_7.Visible = False
        '
        '_mnuGSTmonth_8
        '
        Me.mnuGSTmonth.SetIndex(Me._mnuGSTmonth_8, CType(8, Short))
        Me._mnuGSTmonth_8.Name = "_mnuGSTmonth_8"
        Me._mnuGSTmonth_8.Size = New System.Drawing.Size(131, 22)
        Me._mnuGSTmonth_8.Tag = "GST_DEC"
        Me._mnuGSTmonth_8.Text = "December"
        Me._mnuGSTmonth_8.Visible = False
        '
        '_mnuGSTmonth_9
        '
        Me.mnuGSTmonth.SetIndex(Me._mnuGSTmonth_9, CType(9, Short))
        Me._mnuGSTmonth_9.Name = "_mnuGSTmonth_9"
        Me._mnuGSTmonth_9.Size = New System.Drawing.Size(131, 22)
        Me._mnuGSTmonth_9.Tag = "GST_JAN"
        Me._mnuGSTmonth_9.Text = "January"
        Me._mnuGSTmonth_9.Visible = False
        '
        '_mnuGSTmonth_10
        '
        Me.mnuGSTmonth.SetIndex(Me._mnuGSTmonth_10, CType(10, Short))
        Me._mnuGSTmonth_10.Name = "_mnuGSTmonth_10"
        Me._mnuGSTmonth_10.Size = New System.Drawing.Size(131, 22)
        Me._mnuGSTmonth_10.Tag = "GST_FEB"
        Me._mnuGSTmonth_10.Text = "February"
        Me._mnuGSTmonth_10.Visible = False
        '
        '_mnuGSTmonth_11
        '
        Me.mnuGSTmonth.SetIndex(Me._mnuGSTmonth_11, CType(11, Short))
        Me._mnuGSTmonth_11.Name = "_mnuGSTmonth_11"
        Me._mnuGSTmonth_11.Size = New System.Drawing.Size(131, 22)
        Me._mnuGSTmonth_11.Tag = "GST_MAR"
        Me._mnuGSTmonth_11.Text = "March"
        Me._mnuGSTmonth_11.Visible = False
        '
        '_mnusubGstForms_23
        '
        Me.mnusubGstForms.SetIndex(Me._mnusubGstForms_23, CType(23, Short))
        Me._mnusubGstForms_23.Name = "_mnusubGstForms_23"
        Me._mnusubGstForms_23.Size = New System.Drawing.Size(305, 22)
        Me._mnusubGstForms_23.Tag = "OPT_QUARTER"
        Me._mnusubGstForms_23.Text = "Opt Quarterly return in GST website (QRMP)"
        Me._mnusubGstForms_23.Visible = False
        '
        '_mnusubGstForms_28
        '
        Me.mnusubGstForms.SetIndex(Me._mnusubGstForms_28, CType(28, Short))
        Me._mnusubGstForms_28.Name = "_mnusubGstForms_28"
        Me._mnusubGstForms_28.Size = New System.Drawing.Size(305, 22)
        Me._mnusubGstForms_28.Tag = "GST_DRC01"
        Me._mnusubGstForms_28.Text = "DRC-01B: Respond to Liability mismatch "
        Me._mnusubGstForms_28.Visible = False
        '
        '_mnusubGstForms_29
        '
        Me.mnusubGstForms.SetIndex(Me._mnusubGstForms_29, CType(29, Short))
        Me._mnusubGstForms_29.Name = "_mnusubGstForms_29"
        Me._mnusubGstForms_29.Size = New System.Drawing.Size(305, 22)
        Me._mnusubGstForms_29.Tag = "GST_DRC01C"
        Me._mnusubGstForms_29.Text = "DRC-01C: Respond to ITC mismatch"
        Me._mnusubGstForms_29.Visible = False
        '
        '_mnusubGstForms_24
        '
        Me.mnusubGstForms.SetIndex(Me._mnusubGstForms_24, CType(24, Short))
        Me._mnusubGstForms_24.Name = "_mnusubGstForms_24"
        Me._mnusubGstForms_24.Size = New System.Drawing.Size(305, 22)
        Me._mnusubGstForms_24.Tag = "DOWNLOAD_GSTR2B_EXCEL"
        Me._mnusubGstForms_24.Text = "Download GSTR-2B (Excel)"
        Me._mnusubGstForms_24.Visible = False
        '
        '_mnusubGstForms_25
        '
        Me.mnusubGstForms.SetIndex(Me._mnusubGstForms_25, CType(25, Short))
        Me._mnusubGstForms_25.Name = "_mnusubGstForms_25"
        Me._mnusubGstForms_25.Size = New System.Drawing.Size(305, 22)
        Me._mnusubGstForms_25.Tag = "GST_DRC"
        Me._mnusubGstForms_25.Text = "GST DRC-03"
        Me._mnusubGstForms_25.Visible = False
        '
        'mnuheadingdataentry
        '
        Me.mnuheadingdataentry.Name = "mnuheadingdataentry"
        Me.mnuheadingdataentry.Size = New System.Drawing.Size(305, 22)
        Me.mnuheadingdataentry.Text = "Data Entry - ITRs"
        '
        'mnuItrFilled
        '
        Me.mnuItrFilled.Name = "mnuItrFilled"
        Me.mnuItrFilled.Size = New System.Drawing.Size(305, 22)
        Me.mnuItrFilled.Text = "                  &1 - filled"
        '
        'mnuItrRecommended
        '
        Me.mnuItrRecommended.Name = "mnuItrRecommended"
        Me.mnuItrRecommended.Size = New System.Drawing.Size(305, 22)
        Me.mnuItrRecommended.Text = "                  &1 - recommended"
        '
        '_mnuItrdata_1
        '
        Me.mnuItrdata.SetIndex(Me._mnuItrdata_1, CType(1, Short))
        Me._mnuItrdata_1.Name = "_mnuItrdata_1"
        Me._mnuItrdata_1.Size = New System.Drawing.Size(305, 22)
        Me._mnuItrdata_1.Tag = "1"
        Me._mnuItrdata_1.Text = "                  &1"
        '
        '_mnuItrdata_2
        '
        Me.mnuItrdata.SetIndex(Me._mnuItrdata_2, CType(2, Short))
        Me._mnuItrdata_2.Name = "_mnuItrdata_2"
        Me._mnuItrdata_2.Size = New System.Drawing.Size(305, 22)
        Me._mnuItrdata_2.Tag = "2A"
        Me._mnuItrdata_2.Text = "                  &2A"
        '
        '_mnuItrdata_3
        '
        Me.mnuItrdata.SetIndex(Me._mnuItrdata_3, CType(3, Short))
        Me._mnuItrdata_3.Name = "_mnuItrdata_3"
        Me._mnuItrdata_3.Size = New System.Drawing.Size(305, 22)
        Me._mnuItrdata_3.Tag = "2"
        Me._mnuItrdata_3.Text = "                  &2"
        '
        '_mnuItrdata_4
        '
        Me.mnuItrdata.SetIndex(Me._mnuItrdata_4, CType(4, Short))
        Me._mnuItrdata_4.Name = "_mnuItrdata_4"
        Me._mnuItrdata_4.Size = New System.Drawing.Size(305, 22)
        Me._mnuItrdata_4.Tag = "3"
        Me._mnuItrdata_4.Text = "                  &3"
        '
        '_mnuItrdata_5
        '
        Me.mnuItrdata.SetIndex(Me._mnuItrdata_5, CType(5, Short))
        Me._mnuItrdata_5.Name = "_mnuItrdata_5"
        Me._mnuItrdata_5.Size = New System.Drawing.Size(305, 22)
        Me._mnuItrdata_5.Tag = "4S"
        Me._mnuItrdata_5.Text = "                  &4S ( Sugam )"
        '
        '_mnuItrdata_6
        '
        Me.mnuItrdata.SetIndex(Me._mnuItrdata_6, CType(6, Short))
        Me._mnuItrdata_6.Name = "_mnuItrdata_6"
        Me._mnuItrdata_6.Size = New System.Drawing.Size(305, 22)
        Me._mnuItrdata_6.Tag = "4"
        Me._mnuItrdata_6.Text = "                  &4"
        '
        '_mnuItrdata_7
        '
        Me.mnuItrdata.SetIndex(Me._mnuItrdata_7, CType(7, Short))
        Me._mnuItrdata_7.Name = "_mnuItrdata_7"
        Me._mnuItrdata_7.Size = New System.Drawing.Size(305, 22)
        Me._mnuItrdata_7.Tag = "5"
        Me._mnuItrdata_7.Text = "                  &5"
        '
        '_mnuItrdata_8
        '
        Me.mnuItrdata.SetIndex(Me._mnuItrdata_8, CType(8, Short))
        Me._mnuItrdata_8.Name = "_mnuItrdata_8"
        Me._mnuItrdata_8.Size = New System.Drawing.Size(305, 22)
        Me._mnuItrdata_8.Tag = "6"
        Me._mnuItrdata_8.Text = "                  &6"
        '
        '_mnuItrdata_9
        '
        Me.mnuItrdata.SetIndex(Me._mnuItrdata_9, CType(9, Short))
        Me._mnuItrdata_9.Name = "_mnuItrdata_9"
        Me._mnuItrdata_9.Size = New System.Drawing.Size(305, 22)
        Me._mnuItrdata_9.Tag = "7"
        Me._mnuItrdata_9.Text = "                  &7"
        '
        '_mnuItrdata_10
        '
        Me.mnuItrdata.SetIndex(Me._mnuItrdata_10, CType(10, Short))
        Me._mnuItrdata_10.Name = "_mnuItrdata_10"
        Me._mnuItrdata_10.Size = New System.Drawing.Size(305, 22)
        Me._mnuItrdata_10.Tag = "8"
        Me._mnuItrdata_10.Text = "                  &8"
        '
        'mnuotherItrdata
        '
        Me.mnuotherItrdata.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnusubotherItrdata_1, Me._mnusubotherItrdata_2, Me._mnusubotherItrdata_3, Me._mnusubotherItrdata_4, Me._mnusubotherItrdata_5, Me._mnusubotherItrdata_6, Me._mnusubotherItrdata_7, Me._mnusubotherItrdata_8, Me._mnusubotherItrdata_9, Me._mnusubotherItrdata_10})
        Me.mnuotherItrdata.Name = "mnuotherItrdata"
        Me.mnuotherItrdata.Size = New System.Drawing.Size(305, 22)
        Me.mnuotherItrdata.Text = "                  - other ITRs"
        '
        '_mnusubotherItrdata_1
        '
        Me.mnusubotherItrdata.SetIndex(Me._mnusubotherItrdata_1, CType(1, Short))
        Me._mnusubotherItrdata_1.Name = "_mnusubotherItrdata_1"
        Me._mnusubotherItrdata_1.Size = New System.Drawing.Size(140, 22)
        Me._mnusubotherItrdata_1.Tag = "1"
        Me._mnusubotherItrdata_1.Text = "&1"
        '
        '_mnusubotherItrdata_2
        '
        Me.mnusubotherItrdata.SetIndex(Me._mnusubotherItrdata_2, CType(2, Short))
        Me._mnusubotherItrdata_2.Name = "_mnusubotherItrdata_2"
        Me._mnusubotherItrdata_2.Size = New System.Drawing.Size(140, 22)
        Me._mnusubotherItrdata_2.Tag = "2A"
        Me._mnusubotherItrdata_2.Text = "&2A"
        '
        '_mnusubotherItrdata_3
        '
        Me.mnusubotherItrdata.SetIndex(Me._mnusubotherItrdata_3, CType(3, Short))
        Me._mnusubotherItrdata_3.Name = "_mnusubotherItrdata_3"
        Me._mnusubotherItrdata_3.Size = New System.Drawing.Size(140, 22)
        Me._mnusubotherItrdata_3.Tag = "2"
        Me._mnusubotherItrdata_3.Text = "&2"
        '
        '_mnusubotherItrdata_4
        '
        Me.mnusubotherItrdata.SetIndex(Me._mnusubotherItrdata_4, CType(4, Short))
        Me._mnusubotherItrdata_4.Name = "_mnusubotherItrdata_4"
        Me._mnusubotherItrdata_4.Size = New System.Drawing.Size(140, 22)
        Me._mnusubotherItrdata_4.Tag = "3"
        Me._mnusubotherItrdata_4.Text = "&3"
        '
        '_mnusubotherItrdata_5
        '
        Me.mnusubotherItrdata.SetIndex(Me._mnusubotherItrdata_5, CType(5, Short))
        Me._mnusubotherItrdata_5.Name = "_mnusubotherItrdata_5"
        Me._mnusubotherItrdata_5.Size = New System.Drawing.Size(140, 22)
        Me._mnusubotherItrdata_5.Tag = "4S"
        Me._mnusubotherItrdata_5.Text = "&4S ( Sugam )"
        '
        '_mnusubotherItrdata_6
        '
        Me.mnusubotherItrdata.SetIndex(Me._mnusubotherItrdata_6, CType(6, Short))
        Me._mnusubotherItrdata_6.Name = "_mnusubotherItrdata_6"
        Me._mnusubotherItrdata_6.Size = New System.Drawing.Size(140, 22)
        Me._mnusubotherItrdata_6.Tag = "4"
        Me._mnusubotherItrdata_6.Text = "&4"
        '
        '_mnusubotherItrdata_7
        '
        Me.mnusubotherItrdata.SetIndex(Me._mnusubotherItrdata_7, CType(7, Short))
        Me._mnusubotherItrdata_7.Name = "_mnusubotherItrdata_7"
        Me._mnusubotherItrdata_7.Size = New System.Drawing.Size(140, 22)
        Me._mnusubotherItrdata_7.Tag = "5"
        Me._mnusubotherItrdata_7.Text = "&5"
        '
        '_mnusubotherItrdata_8
        '
        Me.mnusubotherItrdata.SetIndex(Me._mnusubotherItrdata_8, CType(8, Short))
        Me._mnusubotherItrdata_8.Name = "_mnusubotherItrdata_8"
        Me._mnusubotherItrdata_8.Size = New System.Drawing.Size(140, 22)
        Me._mnusubotherItrdata_8.Tag = "6"
        Me._mnusubotherItrdata_8.Text = "&6"
        '
        '_mnusubotherItrdata_9
        '
        Me.mnusubotherItrdata.SetIndex(Me._mnusubotherItrdata_9, CType(9, Short))
        Me._mnusubotherItrdata_9.Name = "_mnusubotherItrdata_9"
        Me._mnusubotherItrdata_9.Size = New System.Drawing.Size(140, 22)
        Me._mnusubotherItrdata_9.Tag = "7"
        Me._mnusubotherItrdata_9.Text = "&7"
        '
        '_mnusubotherItrdata_10
        '
        Me.mnusubotherItrdata.SetIndex(Me._mnusubotherItrdata_10, CType(10, Short))
        Me._mnusubotherItrdata_10.Name = "_mnusubotherItrdata_10"
        Me._mnusubotherItrdata_10.Size = New System.Drawing.Size(140, 22)
        Me._mnusubotherItrdata_10.Tag = "8"
        Me._mnusubotherItrdata_10.Text = "&8"
        '
        'mnuItrEReturn
        '
        Me.mnuItrEReturn.Name = "mnuItrEReturn"
        Me.mnuItrEReturn.ShortcutKeyDisplayString = "F9"
        Me.mnuItrEReturn.Size = New System.Drawing.Size(305, 22)
        Me.mnuItrEReturn.Text = "&e-Return - ITR 1"
        '
        'mnuItrPaperReturn
        '
        Me.mnuItrPaperReturn.Name = "mnuItrPaperReturn"
        Me.mnuItrPaperReturn.ShortcutKeyDisplayString = "F8"
        Me.mnuItrPaperReturn.Size = New System.Drawing.Size(305, 22)
        Me.mnuItrPaperReturn.Text = "&Paper Return - ITR 1"
        '
        'mnuallEReturns
        '
        Me.mnuallEReturns.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnusubEReturn_0, Me._mnusubEReturn_1, Me._mnusubEReturn_2, Me._mnusubEReturn_3, Me._mnusubEReturn_4, Me._mnusubEReturn_5, Me._mnusubEReturn_6, Me._mnusubEReturn_7, Me._mnusubEReturn_8, Me._mnusubEReturn_9, Me._mnusubEReturn_10})
        Me.mnuallEReturns.Name = "mnuallEReturns"
        Me.mnuallEReturns.Size = New System.Drawing.Size(305, 22)
        Me.mnuallEReturns.Text = "&e-Returns"
        '
        '_mnusubEReturn_0
        '
        Me.mnusubEReturn.SetIndex(Me._mnusubEReturn_0, CType(0, Short))
        Me._mnusubEReturn_0.Name = "_mnusubEReturn_0"
        Me._mnusubEReturn_0.Size = New System.Drawing.Size(169, 22)
        Me._mnusubEReturn_0.Text = "&1 - recommended"
        '
        '_mnusubEReturn_1
        '
        Me.mnusubEReturn.SetIndex(Me._mnusubEReturn_1, CType(1, Short))
        Me._mnusubEReturn_1.Name = "_mnusubEReturn_1"
        Me._mnusubEReturn_1.Size = New System.Drawing.Size(169, 22)
        Me._mnusubEReturn_1.Tag = "1"
        Me._mnusubEReturn_1.Text = "&1"
        '
        '_mnusubEReturn_2
        '
        Me.mnusubEReturn.SetIndex(Me._mnusubEReturn_2, CType(2, Short))
        Me._mnusubEReturn_2.Name = "_mnusubEReturn_2"
        Me._mnusubEReturn_2.Size = New System.Drawing.Size(169, 22)
        Me._mnusubEReturn_2.Tag = "2A"
        Me._mnusubEReturn_2.Text = "&2A"
        '
        '_mnusubEReturn_3
        '
        Me.mnusubEReturn.SetIndex(Me._mnusubEReturn_3, CType(3, Short))
        Me._mnusubEReturn_3.Name = "_mnusubEReturn_3"
        Me._mnusubEReturn_3.Size = New System.Drawing.Size(169, 22)
        Me._mnusubEReturn_3.Tag = "2"
        Me._mnusubEReturn_3.Text = "&2"
        '
        '_mnusubEReturn_4
        '
        Me.mnusubEReturn.SetIndex(Me._mnusubEReturn_4, CType(4, Short))
        Me._mnusubEReturn_4.Name = "_mnusubEReturn_4"
        Me._mnusubEReturn_4.Size = New System.Drawing.Size(169, 22)
        Me._mnusubEReturn_4.Tag = "3"
        Me._mnusubEReturn_4.Text = "&3"
        '
        '_mnusubEReturn_5
        '
        Me.mnusubEReturn.SetIndex(Me._mnusubEReturn_5, CType(5, Short))
        Me._mnusubEReturn_5.Name = "_mnusubEReturn_5"
        Me._mnusubEReturn_5.Size = New System.Drawing.Size(169, 22)
        Me._mnusubEReturn_5.Tag = "4S"
        Me._mnusubEReturn_5.Text = "&4S ( Sugam )"
        '
        '_mnusubEReturn_6
        '
        Me.mnusubEReturn.SetIndex(Me._mnusubEReturn_6, CType(6, Short))
        Me._mnusubEReturn_6.Name = "_mnusubEReturn_6"
        Me._mnusubEReturn_6.Size = New System.Drawing.Size(169, 22)
        Me._mnusubEReturn_6.Tag = "4"
        Me._mnusubEReturn_6.Text = "&4"
        '
        '_mnusubEReturn_7
        '
        Me.mnusubEReturn.SetIndex(Me._mnusubEReturn_7, CType(7, Short))
        Me._mnusubEReturn_7.Name = "_mnusubEReturn_7"
        Me._mnusubEReturn_7.Size = New System.Drawing.Size(169, 22)
        Me._mnusubEReturn_7.Tag = "5"
        Me._mnusubEReturn_7.Text = "&5"
        '
        '_mnusubEReturn_8
        '
        Me.mnusubEReturn.SetIndex(Me._mnusubEReturn_8, CType(8, Short))
        Me._mnusubEReturn_8.Name = "_mnusubEReturn_8"
        Me._mnusubEReturn_8.Size = New System.Drawing.Size(169, 22)
        Me._mnusubEReturn_8.Tag = "6"
        Me._mnusubEReturn_8.Text = "&6"
        '
        '_mnusubEReturn_9
        '
        Me.mnusubEReturn.SetIndex(Me._mnusubEReturn_9, CType(9, Short))
        Me._mnusubEReturn_9.Name = "_mnusubEReturn_9"
        Me._mnusubEReturn_9.Size = New System.Drawing.Size(169, 22)
        Me._mnusubEReturn_9.Tag = "7"
        Me._mnusubEReturn_9.Text = "&7"
        '
        '_mnusubEReturn_10
        '
        Me.mnusubEReturn.SetIndex(Me._mnusubEReturn_10, CType(10, Short))
        Me._mnusubEReturn_10.Name = "_mnusubEReturn_10"
        Me._mnusubEReturn_10.Size = New System.Drawing.Size(169, 22)
        Me._mnusubEReturn_10.Tag = "8"
        Me._mnusubEReturn_10.Text = "&8"
        '
        'mnuallPaperReturns
        '
        Me.mnuallPaperReturns.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnusubPaperReturn_0, Me._mnusubPaperReturn_1, Me._mnusubPaperReturn_2, Me._mnusubPaperReturn_3, Me._mnusubPaperReturn_4, Me._mnusubPaperReturn_5, Me._mnusubPaperReturn_6, Me._mnusubPaperReturn_7, Me._mnusubPaperReturn_8, Me._mnusubPaperReturn_9, Me._mnusubPaperReturn_10})
        Me.mnuallPaperReturns.Name = "mnuallPaperReturns"
        Me.mnuallPaperReturns.Size = New System.Drawing.Size(305, 22)
        Me.mnuallPaperReturns.Text = "&Paper Returns"
        '
        '_mnusubPaperReturn_0
        '
        Me.mnusubPaperReturn.SetIndex(Me._mnusubPaperReturn_0, CType(0, Short))
        Me._mnusubPaperReturn_0.Name = "_mnusubPaperReturn_0"
        Me._mnusubPaperReturn_0.Size = New System.Drawing.Size(169, 22)
        Me._mnusubPaperReturn_0.Text = "&1 - recommended"
        '
        '_mnusubPaperReturn_1
        '
        Me.mnusubPaperReturn.SetIndex(Me._mnusubPaperReturn_1, CType(1, Short))
        Me._mnusubPaperReturn_1.Name = "_mnusubPaperReturn_1"
        Me._mnusubPaperReturn_1.Size = New System.Drawing.Size(169, 22)
        Me._mnusubPaperReturn_1.Tag = "1"
        Me._mnusubPaperReturn_1.Text = "&1"
        '
        '_mnusubPaperReturn_2
        '
        Me.mnusubPaperReturn.SetIndex(Me._mnusubPaperReturn_2, CType(2, Short))
        Me._mnusubPaperReturn_2.Name = "_mnusubPaperReturn_2"
        Me._mnusubPaperReturn_2.Size = New System.Drawing.Size(169, 22)
        Me._mnusubPaperReturn_2.Tag = "2A"
        Me._mnusubPaperReturn_2.Text = "&2A"
        '
        '_mnusubPaperReturn_3
        '
        Me.mnusubPaperReturn.SetIndex(Me._mnusubPaperReturn_3, CType(3, Short))
        Me._mnusubPaperReturn_3.Name = "_mnusubPaperReturn_3"
        Me._mnusubPaperReturn_3.Size = New System.Drawing.Size(169, 22)
        Me._mnusubPaperReturn_3.Tag = "2"
        Me._mnusubPaperReturn_3.Text = "&2"
        '
        '_mnusubPaperReturn_4
        '
        Me.mnusubPaperReturn.SetIndex(Me._mnusubPaperReturn_4, CType(4, Short))
        Me._mnusubPaperReturn_4.Name = "_mnusubPaperReturn_4"
        Me._mnusubPaperReturn_4.Size = New System.Drawing.Size(169, 22)
        Me._mnusubPaperReturn_4.Tag = "3"
        Me._mnusubPaperReturn_4.Text = "&3"
        '
        '_mnusubPaperReturn_5
        '
        Me.mnusubPaperReturn.SetIndex(Me._mnusubPaperReturn_5, CType(5, Short))
        Me._mnusubPaperReturn_5.Name = "_mnusubPaperReturn_5"
        Me._mnusubPaperReturn_5.Size = New System.Drawing.Size(169, 22)
        Me._mnusubPaperReturn_5.Tag = "4S"
        Me._mnusubPaperReturn_5.Text = "&4S ( Sugam )"
        '
        '_mnusubPaperReturn_6
        '
        Me.mnusubPaperReturn.SetIndex(Me._mnusubPaperReturn_6, CType(6, Short))
        Me._mnusubPaperReturn_6.Name = "_mnusubPaperReturn_6"
        Me._mnusubPaperReturn_6.Size = New System.Drawing.Size(169, 22)
        Me._mnusubPaperReturn_6.Tag = "4"
        Me._mnusubPaperReturn_6.Text = "&4"
        '
        '_mnusubPaperReturn_7
        '
        Me.mnusubPaperReturn.SetIndex(Me._mnusubPaperReturn_7, CType(7, Short))
        Me._mnusubPaperReturn_7.Name = "_mnusubPaperReturn_7"
        Me._mnusubPaperReturn_7.Size = New System.Drawing.Size(169, 22)
        Me._mnusubPaperReturn_7.Tag = "5"
        Me._mnusubPaperReturn_7.Text = "&5"
        '
        '_mnusubPaperReturn_8
        '
        Me.mnusubPaperReturn.SetIndex(Me._mnusubPaperReturn_8, CType(8, Short))
        Me._mnusubPaperReturn_8.Name = "_mnusubPaperReturn_8"
        Me._mnusubPaperReturn_8.Size = New System.Drawing.Size(169, 22)
        Me._mnusubPaperReturn_8.Tag = "6"
        Me._mnusubPaperReturn_8.Text = "&6"
        '
        '_mnusubPaperReturn_9
        '
        Me.mnusubPaperReturn.SetIndex(Me._mnusubPaperReturn_9, CType(9, Short))
        Me._mnusubPaperReturn_9.Name = "_mnusubPaperReturn_9"
        Me._mnusubPaperReturn_9.Size = New System.Drawing.Size(169, 22)
        Me._mnusubPaperReturn_9.Tag = "7"
        Me._mnusubPaperReturn_9.Text = "&7"
        '
        '_mnusubPaperReturn_10
        '
        Me.mnusubPaperReturn.SetIndex(Me._mnusubPaperReturn_10, CType(10, Short))
        Me._mnusubPaperReturn_10.Name = "_mnusubPaperReturn_10"
        Me._mnusubPaperReturn_10.Size = New System.Drawing.Size(169, 22)
        Me._mnusubPaperReturn_10.Tag = "8"
        Me._mnusubPaperReturn_10.Text = "&8"
        '
        '_mnuformlineITR_0
        '
        Me._mnuformlineITR_0.Name = "_mnuformlineITR_0"
        Me._mnuformlineITR_0.Size = New System.Drawing.Size(302, 6)
        Me._mnuformlineITR_0.Tag = "LINEBREAK1"
        '
        '_mnuformlineITR_1
        '
        Me.mnuformlineITR.SetIndex(Me._mnuformlineITR_1, CType(1, Short))
        Me._mnuformlineITR_1.Name = "_mnuformlineITR_1"
        Me._mnuformlineITR_1.Size = New System.Drawing.Size(305, 22)
        Me._mnuformlineITR_1.Tag = "TAXAUDITDATAENTRY"
        Me._mnuformlineITR_1.Text = "Tax Audit data entry"
        '
        'mnuform3CDdetails
        '
        Me.mnuform3CDdetails.Name = "mnuform3CDdetails"
        Me.mnuform3CDdetails.Size = New System.Drawing.Size(305, 22)
        Me.mnuform3CDdetails.Text = "3CD - &data entry"
        '
        'mnuform3CDeR
        '
        Me.mnuform3CDeR.Name = "mnuform3CDeR"
        Me.mnuform3CDeR.Size = New System.Drawing.Size(305, 22)
        Me.mnuform3CDeR.Text = "          e-Re&turn"
        '
        'mnuform3CDshow
        '
        Me.mnuform3CDshow.Name = "mnuform3CDshow"
        Me.mnuform3CDshow.Size = New System.Drawing.Size(305, 22)
        Me.mnuform3CDshow.Text = "          Paper Retur&n"
        '
        'mnuformline33
        '
        Me.mnuformline33.Name = "mnuformline33"
        Me.mnuformline33.Size = New System.Drawing.Size(302, 6)
        '
        'mnuchalan00211
        '
        Me.mnuchalan00211.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuadvtaxchallan, Me.mnuselfassesstaxchallan, Me.mnuFbtSelf, Me.mnudivtaxchallan, Me.mnuregassesstaxchallan, Me.mnuWealthtaxchallan})
        Me.mnuchalan00211.Name = "mnuchalan00211"
        Me.mnuchalan00211.Size = New System.Drawing.Size(305, 22)
        Me.mnuchalan00211.Text = "Paper &Challans"
        '
        'mnuadvtaxchallan
        '
        Me.mnuadvtaxchallan.Name = "mnuadvtaxchallan"
        Me.mnuadvtaxchallan.Size = New System.Drawing.Size(199, 22)
        Me.mnuadvtaxchallan.Text = "&Advance Tax"
        '
        'mnuselfassesstaxchallan
        '
        Me.mnuselfassesstaxchallan.Name = "mnuselfassesstaxchallan"
        Me.mnuselfassesstaxchallan.Size = New System.Drawing.Size(199, 22)
        Me.mnuselfassesstaxchallan.Text = "&Self Assessment Tax"
        '
        'mnuFbtSelf
        '
        Me.mnuFbtSelf.Name = "mnuFbtSelf"
        Me.mnuFbtSelf.Size = New System.Drawing.Size(199, 22)
        Me.mnuFbtSelf.Text = "FBT - Sel&f Assessment"
        '
        'mnudivtaxchallan
        '
        Me.mnudivtaxchallan.Name = "mnudivtaxchallan"
        Me.mnudivtaxchallan.Size = New System.Drawing.Size(199, 22)
        Me.mnudivtaxchallan.Text = "&Dividend Tax"
        '
        'mnuregassesstaxchallan
        '
        Me.mnuregassesstaxchallan.Name = "mnuregassesstaxchallan"
        Me.mnuregassesstaxchallan.Size = New System.Drawing.Size(199, 22)
        Me.mnuregassesstaxchallan.Text = "&Regular Assessment Tax"
        '
        'mnuWealthtaxchallan
        '
        Me.mnuWealthtaxchallan.Name = "mnuWealthtaxchallan"
        Me.mnuWealthtaxchallan.Size = New System.Drawing.Size(199, 22)
        Me.mnuWealthtaxchallan.Text = "&Wealth Tax"
        Me.mnuWealthtaxchallan.Visible = False
        '
        'mnuOnlineChallan
        '
        Me.mnuOnlineChallan.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnuOnlineChallanArray_0, Me._mnuOnlineChallanArray_1, Me._mnuOnlineChallanArray_2, Me._mnuOnlineChallanArray_3, Me._mnuOnlineChallanArray_4, Me._mnuOnlineChallanArray_5, Me._mnuOnlineChallanArray_7, Me._mnuOnlineChallanArray_8})
        Me.mnuOnlineChallan.Name = "mnuOnlineChallan"
        Me.mnuOnlineChallan.Size = New System.Drawing.Size(305, 22)
    End Sub
End Class
