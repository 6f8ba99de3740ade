Partial Class frmmain
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart4()
        Me._mnuGSTR4ereturnArr_8.Text = "4. File"
        '
        '_mnuGSTR4ereturnArr_9
        '
        Me._mnuGSTR4ereturnArr_9.Name = "_mnuGSTR4ereturnArr_9"
        Me._mnuGSTR4ereturnArr_9.Size = New System.Drawing.Size(315, 6)
        Me._mnuGSTR4ereturnArr_9.Tag = "LINE1"
        '
        '_mnuGSTR4ereturnArr_10
        '
        Me.mnuGSTR4ereturnArr.SetIndex(Me._mnuGSTR4ereturnArr_10, CType(10, Short))
        Me._mnuGSTR4ereturnArr_10.Name = "_mnuGSTR4ereturnArr_10"
        Me._mnuGSTR4ereturnArr_10.Size = New System.Drawing.Size(318, 22)
        Me._mnuGSTR4ereturnArr_10.Tag = "REF"
        Me._mnuGSTR4ereturnArr_10.Text = "Submit Refund Claim"
        '
        '_mnuGSTR4ereturnArr_11
        '
        Me.mnuGSTR4ereturnArr.SetIndex(Me._mnuGSTR4ereturnArr_11, CType(11, Short))
        Me._mnuGSTR4ereturnArr_11.Name = "_mnuGSTR4ereturnArr_11"
        Me._mnuGSTR4ereturnArr_11.Size = New System.Drawing.Size(318, 22)
        Me._mnuGSTR4ereturnArr_11.Tag = "PAPR_RTRN_FULL"
        Me._mnuGSTR4ereturnArr_11.Text = "&Paper return"
        '
        '_mnuGSTR4ereturnArr_12
        '
        Me.mnuGSTR4ereturnArr.SetIndex(Me._mnuGSTR4ereturnArr_12, CType(12, Short))
        Me._mnuGSTR4ereturnArr_12.Name = "_mnuGSTR4ereturnArr_12"
        Me._mnuGSTR4ereturnArr_12.Size = New System.Drawing.Size(318, 22)
        Me._mnuGSTR4ereturnArr_12.Tag = "GEN_SUM_SFTWARE"
        Me._mnuGSTR4ereturnArr_12.Text = "Summary"
        '
        '_mnuGSTR4ereturnArr_13
        '
        Me._mnuGSTR4ereturnArr_13.Name = "_mnuGSTR4ereturnArr_13"
        Me._mnuGSTR4ereturnArr_13.Size = New System.Drawing.Size(315, 6)
        Me._mnuGSTR4ereturnArr_13.Tag = "LINE2"
        '
        '_mnuGSTR4ereturnArr_14
        '
        Me.mnuGSTR4ereturnArr.SetIndex(Me._mnuGSTR4ereturnArr_14, CType(14, Short))
        Me._mnuGSTR4ereturnArr_14.Name = "_mnuGSTR4ereturnArr_14"
        Me._mnuGSTR4ereturnArr_14.Size = New System.Drawing.Size(318, 22)
        Me._mnuGSTR4ereturnArr_14.Tag = "GET_PAPRRTN"
        Me._mnuGSTR4ereturnArr_14.Text = "Download GSTR-4 data - MS word"
        '
        '_mnuGSTR4ereturnArr_15
        '
        Me.mnuGSTR4ereturnArr.SetIndex(Me._mnuGSTR4ereturnArr_15, CType(15, Short))
        Me._mnuGSTR4ereturnArr_15.Name = "_mnuGSTR4ereturnArr_15"
        Me._mnuGSTR4ereturnArr_15.Size = New System.Drawing.Size(318, 22)
        Me._mnuGSTR4ereturnArr_15.Tag = "GEN_SUM_WEB"
        Me._mnuGSTR4ereturnArr_15.Text = "                                          - PDF "
        '
        '_mnuGSTR4ereturnArr_16
        '
        Me.mnuGSTR4ereturnArr.SetIndex(Me._mnuGSTR4ereturnArr_16, CType(16, Short))
        Me._mnuGSTR4ereturnArr_16.Name = "_mnuGSTR4ereturnArr_16"
        Me._mnuGSTR4ereturnArr_16.Size = New System.Drawing.Size(318, 22)
        Me._mnuGSTR4ereturnArr_16.Tag = "GETDATAGSTN"
        Me._mnuGSTR4ereturnArr_16.Text = "                                          - Import to software  "
        '
        '_mnuGSTR4ereturnArr_17
        '
        Me.mnuGSTR4ereturnArr.SetIndex(Me._mnuGSTR4ereturnArr_17, CType(17, Short))
        Me._mnuGSTR4ereturnArr_17.Name = "_mnuGSTR4ereturnArr_17"
        Me._mnuGSTR4ereturnArr_17.Size = New System.Drawing.Size(318, 22)
        Me._mnuGSTR4ereturnArr_17.Tag = "4AGET_PAPRRTN"
        Me._mnuGSTR4ereturnArr_17.Text = "Download GSTR-4A data - MS word"
        '
        '_mnuGSTR4ereturnArr_18
        '
        Me.mnuGSTR4ereturnArr.SetIndex(Me._mnuGSTR4ereturnArr_18, CType(18, Short))
        Me._mnuGSTR4ereturnArr_18.Name = "_mnuGSTR4ereturnArr_18"
        Me._mnuGSTR4ereturnArr_18.Size = New System.Drawing.Size(318, 22)
        Me._mnuGSTR4ereturnArr_18.Tag = "4AGETDATAGSTN"
        Me._mnuGSTR4ereturnArr_18.Text = "                                            - Import to software  "
        '
        '_mnuGSTR4ereturnArr_19
        '
        Me.mnuGSTR4ereturnArr.SetIndex(Me._mnuGSTR4ereturnArr_19, CType(19, Short))
        Me._mnuGSTR4ereturnArr_19.Name = "_mnuGSTR4ereturnArr_19"
        Me._mnuGSTR4ereturnArr_19.Size = New System.Drawing.Size(318, 22)
        Me._mnuGSTR4ereturnArr_19.Tag = "UPLD_STATS"
        Me._mnuGSTR4ereturnArr_19.Text = "Check e-return upload Status"
        '
        '_mnuGSTR4ereturnArr_20
        '
        Me.mnuGSTR4ereturnArr.SetIndex(Me._mnuGSTR4ereturnArr_20, CType(20, Short))
        Me._mnuGSTR4ereturnArr_20.Name = "_mnuGSTR4ereturnArr_20"
        Me._mnuGSTR4ereturnArr_20.Size = New System.Drawing.Size(318, 22)
        Me._mnuGSTR4ereturnArr_20.Tag = "EDTSAVDRTN"
        Me._mnuGSTR4ereturnArr_20.Text = "Edit Saved return - Online"
        '
        '_mnuGSTR4ereturnArr_21
        '
        Me.mnuGSTR4ereturnArr.SetIndex(Me._mnuGSTR4ereturnArr_21, CType(21, Short))
        Me._mnuGSTR4ereturnArr_21.Name = "_mnuGSTR4ereturnArr_21"
        Me._mnuGSTR4ereturnArr_21.Size = New System.Drawing.Size(318, 22)
        Me._mnuGSTR4ereturnArr_21.Tag = "RESET"
        Me._mnuGSTR4ereturnArr_21.Text = "Reset Submitted Data"
        '
        '_mnusubGstForms_5
        '
        Me._mnusubGstForms_5.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnuGSTR5ereturnArr_0, Me._mnuGSTR5ereturnArr_1, Me._mnuGSTR5ereturnArr_2, Me._mnuGSTR5ereturnArr_3, Me._mnuGSTR5ereturnArr_4})
        Me.mnusubGstForms.SetIndex(Me._mnusubGstForms_5, CType(5, Short))
        Me._mnusubGstForms_5.Name = "_mnusubGstForms_5"
        Me._mnusubGstForms_5.Size = New System.Drawing.Size(305, 22)
        Me._mnusubGstForms_5.Tag = "GSTR5_ERET_WEB"
        Me._mnusubGstForms_5.Text = "GSTR-5"
        Me._mnusubGstForms_5.Visible = False
        '
        '_mnuGSTR5ereturnArr_0
        '
        Me.mnuGSTR5ereturnArr.SetIndex(Me._mnuGSTR5ereturnArr_0, CType(0, Short))
        Me._mnuGSTR5ereturnArr_0.Name = "_mnuGSTR5ereturnArr_0"
        Me._mnuGSTR5ereturnArr_0.Size = New System.Drawing.Size(173, 22)
        Me._mnuGSTR5ereturnArr_0.Tag = "SAVE"
        Me._mnuGSTR5ereturnArr_0.Text = "1. e-Return Upload"
        '
        '_mnuGSTR5ereturnArr_1
        '
        Me.mnuGSTR5ereturnArr.SetIndex(Me._mnuGSTR5ereturnArr_1, CType(1, Short))
        Me._mnuGSTR5ereturnArr_1.Name = "_mnuGSTR5ereturnArr_1"
        Me._mnuGSTR5ereturnArr_1.Size = New System.Drawing.Size(173, 22)
        Me._mnuGSTR5ereturnArr_1.Tag = "SUBMIT"
        Me._mnuGSTR5ereturnArr_1.Text = "2. Submit"
        '
        '_mnuGSTR5ereturnArr_2
        '
        Me.mnuGSTR5ereturnArr.SetIndex(Me._mnuGSTR5ereturnArr_2, CType(2, Short))
        Me._mnuGSTR5ereturnArr_2.Name = "_mnuGSTR5ereturnArr_2"
        Me._mnuGSTR5ereturnArr_2.Size = New System.Drawing.Size(173, 22)
        Me._mnuGSTR5ereturnArr_2.Tag = "FILE"
        Me._mnuGSTR5ereturnArr_2.Text = "3. File"
        '
        '_mnuGSTR5ereturnArr_3
        '
        Me._mnuGSTR5ereturnArr_3.Name = "_mnuGSTR5ereturnArr_3"
        Me._mnuGSTR5ereturnArr_3.Size = New System.Drawing.Size(170, 6)
        Me._mnuGSTR5ereturnArr_3.Tag = "LINE1"
        '
        '_mnuGSTR5ereturnArr_4
        '
        Me.mnuGSTR5ereturnArr.SetIndex(Me._mnuGSTR5ereturnArr_4, CType(4, Short))
        Me._mnuGSTR5ereturnArr_4.Name = "_mnuGSTR5ereturnArr_4"
        Me._mnuGSTR5ereturnArr_4.Size = New System.Drawing.Size(173, 22)
        Me._mnuGSTR5ereturnArr_4.Tag = "PAPR_RTRN_FULL"
        Me._mnuGSTR5ereturnArr_4.Text = "&Paper return"
        '
        '_mnusubGstForms_6
        '
        Me._mnusubGstForms_6.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnuGSTR6ereturnArr_0, Me._mnuGSTR6ereturnArr_1, Me._mnuGSTR6ereturnArr_2, Me._mnuGSTR6ereturnArr_3, Me._mnuGSTR6ereturnArr_4})
        Me.mnusubGstForms.SetIndex(Me._mnusubGstForms_6, CType(6, Short))
        Me._mnusubGstForms_6.Name = "_mnusubGstForms_6"
        Me._mnusubGstForms_6.Size = New System.Drawing.Size(305, 22)
        Me._mnusubGstForms_6.Tag = "GSTR6_ERET_WEB"
        Me._mnusubGstForms_6.Text = "GSTR-6"
        Me._mnusubGstForms_6.Visible = False
        '
        '_mnuGSTR6ereturnArr_0
        '
        Me.mnuGSTR6ereturnArr.SetIndex(Me._mnuGSTR6ereturnArr_0, CType(0, Short))
        Me._mnuGSTR6ereturnArr_0.Name = "_mnuGSTR6ereturnArr_0"
        Me._mnuGSTR6ereturnArr_0.Size = New System.Drawing.Size(173, 22)
        Me._mnuGSTR6ereturnArr_0.Tag = "SAVE"
        Me._mnuGSTR6ereturnArr_0.Text = "1. e-Return Upload"
        '
        '_mnuGSTR6ereturnArr_1
        '
        Me.mnuGSTR6ereturnArr.SetIndex(Me._mnuGSTR6ereturnArr_1, CType(1, Short))
        Me._mnuGSTR6ereturnArr_1.Name = "_mnuGSTR6ereturnArr_1"
        Me._mnuGSTR6ereturnArr_1.Size = New System.Drawing.Size(173, 22)
        Me._mnuGSTR6ereturnArr_1.Tag = "SUBMIT"
        Me._mnuGSTR6ereturnArr_1.Text = "2. Submit"
        '
        '_mnuGSTR6ereturnArr_2
        '
        Me.mnuGSTR6ereturnArr.SetIndex(Me._mnuGSTR6ereturnArr_2, CType(2, Short))
        Me._mnuGSTR6ereturnArr_2.Name = "_mnuGSTR6ereturnArr_2"
        Me._mnuGSTR6ereturnArr_2.Size = New System.Drawing.Size(173, 22)
        Me._mnuGSTR6ereturnArr_2.Tag = "FILE"
        Me._mnuGSTR6ereturnArr_2.Text = "3. File"
        '
        '_mnuGSTR6ereturnArr_3
        '
        Me._mnuGSTR6ereturnArr_3.Name = "_mnuGSTR6ereturnArr_3"
        Me._mnuGSTR6ereturnArr_3.Size = New System.Drawing.Size(170, 6)
        Me._mnuGSTR6ereturnArr_3.Tag = "LINE1"
        '
        '_mnuGSTR6ereturnArr_4
        '
        Me.mnuGSTR6ereturnArr.SetIndex(Me._mnuGSTR6ereturnArr_4, CType(4, Short))
        Me._mnuGSTR6ereturnArr_4.Name = "_mnuGSTR6ereturnArr_4"
        Me._mnuGSTR6ereturnArr_4.Size = New System.Drawing.Size(173, 22)
        Me._mnuGSTR6ereturnArr_4.Tag = "PAPR_RTRN_FULL"
        Me._mnuGSTR6ereturnArr_4.Text = "&Paper return"
        '
        '_mnusubGstForms_7
        '
        Me._mnusubGstForms_7.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnuGSTR7ereturnArr_0, Me._mnuGSTR7ereturnArr_1, Me._mnuGSTR7ereturnArr_2, Me._mnuGSTR7ereturnArr_3, Me._mnuGSTR7ereturnArr_4, Me._mnuGSTR7ereturnArr_5, Me._mnuGSTR7ereturnArr_6, Me._mnuGSTR7ereturnArr_7, Me._mnuGSTR7ereturnArr_8, Me._mnuGSTR7ereturnArr_9, Me._mnuGSTR7ereturnArr_10, Me._mnuGSTR7ereturnArr_11})
        Me.mnusubGstForms.SetIndex(Me._mnusubGstForms_7, CType(7, Short))
        Me._mnusubGstForms_7.Name = "_mnusubGstForms_7"
        Me._mnusubGstForms_7.Size = New System.Drawing.Size(305, 22)
        Me._mnusubGstForms_7.Tag = "GSTR7_ERET_WEB"
        Me._mnusubGstForms_7.Text = "GSTR-7"
        Me._mnusubGstForms_7.Visible = False
        '
        '_mnuGSTR7ereturnArr_0
        '
        Me.mnuGSTR7ereturnArr.SetIndex(Me._mnuGSTR7ereturnArr_0, CType(0, Short))
        Me._mnuGSTR7ereturnArr_0.Name = "_mnuGSTR7ereturnArr_0"
        Me._mnuGSTR7ereturnArr_0.Size = New System.Drawing.Size(267, 22)
        Me._mnuGSTR7ereturnArr_0.Tag = "SAVE"
        Me._mnuGSTR7ereturnArr_0.Text = "1. e-Return Upload"
        '
        '_mnuGSTR7ereturnArr_1
        '
        Me.mnuGSTR7ereturnArr.SetIndex(Me._mnuGSTR7ereturnArr_1, CType(1, Short))
        Me._mnuGSTR7ereturnArr_1.Name = "_mnuGSTR7ereturnArr_1"
        Me._mnuGSTR7ereturnArr_1.Size = New System.Drawing.Size(267, 22)
        Me._mnuGSTR7ereturnArr_1.Tag = "PAYMENT"
        Me._mnuGSTR7ereturnArr_1.Text = "2. e-Payment"
        '
        '_mnuGSTR7ereturnArr_2
        '
        Me.mnuGSTR7ereturnArr.SetIndex(Me._mnuGSTR7ereturnArr_2, CType(2, Short))
        Me._mnuGSTR7ereturnArr_2.Name = "_mnuGSTR7ereturnArr_2"
        Me._mnuGSTR7ereturnArr_2.Size = New System.Drawing.Size(267, 22)
        Me._mnuGSTR7ereturnArr_2.Tag = "FILE"
        Me._mnuGSTR7ereturnArr_2.Text = "3. File"
        '
        '_mnuGSTR7ereturnArr_3
        '
        Me._mnuGSTR7ereturnArr_3.Name = "_mnuGSTR7ereturnArr_3"
        Me._mnuGSTR7ereturnArr_3.Size = New System.Drawing.Size(264, 6)
        '
        '_mnuGSTR7ereturnArr_4
        '
        Me.mnuGSTR7ereturnArr.SetIndex(Me._mnuGSTR7ereturnArr_4, CType(4, Short))
        Me._mnuGSTR7ereturnArr_4.Name = "_mnuGSTR7ereturnArr_4"
        Me._mnuGSTR7ereturnArr_4.Size = New System.Drawing.Size(267, 22)
        Me._mnuGSTR7ereturnArr_4.Tag = "PAPR_RTRN_FULL"
        Me._mnuGSTR7ereturnArr_4.Text = "&Paper Return"
        '
        '_mnuGSTR7ereturnArr_5
        '
        Me._mnuGSTR7ereturnArr_5.Name = "_mnuGSTR7ereturnArr_5"
        Me._mnuGSTR7ereturnArr_5.Size = New System.Drawing.Size(264, 6)
        '
        '_mnuGSTR7ereturnArr_6
        '
        Me.mnuGSTR7ereturnArr.SetIndex(Me._mnuGSTR7ereturnArr_6, CType(6, Short))
        Me._mnuGSTR7ereturnArr_6.Name = "_mnuGSTR7ereturnArr_6"
        Me._mnuGSTR7ereturnArr_6.Size = New System.Drawing.Size(267, 22)
        Me._mnuGSTR7ereturnArr_6.Tag = "GET_PAPRRTN"
        Me._mnuGSTR7ereturnArr_6.Text = "Download data - MS word"
        '
        '_mnuGSTR7ereturnArr_7
        '
        Me.mnuGSTR7ereturnArr.SetIndex(Me._mnuGSTR7ereturnArr_7, CType(7, Short))
        Me._mnuGSTR7ereturnArr_7.Name = "_mnuGSTR7ereturnArr_7"
        Me._mnuGSTR7ereturnArr_7.Size = New System.Drawing.Size(267, 22)
        Me._mnuGSTR7ereturnArr_7.Tag = "GEN_SUM_WEB"
        Me._mnuGSTR7ereturnArr_7.Text = "                            - PDF"
        '
        '_mnuGSTR7ereturnArr_8
        '
        Me.mnuGSTR7ereturnArr.SetIndex(Me._mnuGSTR7ereturnArr_8, CType(8, Short))
        Me._mnuGSTR7ereturnArr_8.Name = "_mnuGSTR7ereturnArr_8"
        Me._mnuGSTR7ereturnArr_8.Size = New System.Drawing.Size(267, 22)
        Me._mnuGSTR7ereturnArr_8.Tag = "GETDATAGSTN"
        Me._mnuGSTR7ereturnArr_8.Text = "                            - Import to software "
        '
        '_mnuGSTR7ereturnArr_9
        '
        Me._mnuGSTR7ereturnArr_9.Name = "_mnuGSTR7ereturnArr_9"
        Me._mnuGSTR7ereturnArr_9.Size = New System.Drawing.Size(264, 6)
        '
        '_mnuGSTR7ereturnArr_10
        '
        Me.mnuGSTR7ereturnArr.SetIndex(Me._mnuGSTR7ereturnArr_10, CType(10, Short))
        Me._mnuGSTR7ereturnArr_10.Name = "_mnuGSTR7ereturnArr_10"
        Me._mnuGSTR7ereturnArr_10.Size = New System.Drawing.Size(267, 22)
        Me._mnuGSTR7ereturnArr_10.Tag = "UPLD_STATS"
        Me._mnuGSTR7ereturnArr_10.Text = "Check e-return upload Status"
        '
        '_mnuGSTR7ereturnArr_11
        '
        Me.mnuGSTR7ereturnArr.SetIndex(Me._mnuGSTR7ereturnArr_11, CType(11, Short))
        Me._mnuGSTR7ereturnArr_11.Name = "_mnuGSTR7ereturnArr_11"
        Me._mnuGSTR7ereturnArr_11.Size = New System.Drawing.Size(267, 22)
        Me._mnuGSTR7ereturnArr_11.Tag = "EDTSAVDRTN"
        Me._mnuGSTR7ereturnArr_11.Text = "Edit Saved return - Online"
        '
        '_mnusubGstForms_8
        '
        Me._mnusubGstForms_8.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnuGST3B_Web_0, Me._mnuGST3B_Web_1, Me._mnuGST3B_Web_2, Me._mnuGST3B_Web_3, Me._mnuGST3B_Web_4, Me._mnuGST3B_Web_5, Me._mnuGST3B_Web_6, Me._mnuGST3B_Web_7, Me._mnuGST3B_Web_18, Me._mnuGST3B_Web_8, Me._mnuGST3B_Web_9, Me._mnuGST3B_Web_10, Me._mnuGST3B_Web_11, Me._mnuGST3B_Web_12, Me._mnuGST3B_Web_13, Me._mnuGST3B_Web_14, Me._mnuGST3B_Web_15, Me._mnuGST3B_Web_16, Me._mnuGST3B_Web_19, Me._mnuGST3B_Web_17})
        Me.mnusubGstForms.SetIndex(Me._mnusubGstForms_8, CType(8, Short))
        Me._mnusubGstForms_8.Name = "_mnusubGstForms_8"
        Me._mnusubGstForms_8.Size = New System.Drawing.Size(305, 22)
        Me._mnusubGstForms_8.Tag = "GSTR3B_PREPAREONLINE"
        Me._mnusubGstForms_8.Text = "GSTR-3B"
        Me._mnusubGstForms_8.Visible = False
        '
        '_mnuGST3B_Web_0
        '
        Me.mnuGST3B_Web.SetIndex(Me._mnuGST3B_Web_0, CType(0, Short))
        Me._mnuGST3B_Web_0.Name = "_mnuGST3B_Web_0"
        Me._mnuGST3B_Web_0.Size = New System.Drawing.Size(273, 22)
        Me._mnuGST3B_Web_0.Tag = "GST_SYSTEM_COMP_SUM"
        Me._mnuGST3B_Web_0.Text = "1. Download data as per GSTR-1 - PDF"
        '
        '_mnuGST3B_Web_1
        '
        Me.mnuGST3B_Web.SetIndex(Me._mnuGST3B_Web_1, CType(1, Short))
        Me._mnuGST3B_Web_1.Name = "_mnuGST3B_Web_1"
        Me._mnuGST3B_Web_1.Size = New System.Drawing.Size(273, 22)
        Me._mnuGST3B_Web_1.Tag = "SAVE"
        Me._mnuGST3B_Web_1.Text = "1. e-Return Upload"
        '
        '_mnuGST3B_Web_2
        '
        Me.mnuGST3B_Web.SetIndex(Me._mnuGST3B_Web_2, CType(2, Short))
        Me._mnuGST3B_Web_2.Name = "_mnuGST3B_Web_2"
        Me._mnuGST3B_Web_2.Size = New System.Drawing.Size(273, 22)
        Me._mnuGST3B_Web_2.Tag = "SUBMIT"
        Me._mnuGST3B_Web_2.Text = "2. Submit"
        '
        '_mnuGST3B_Web_3
        '
        Me.mnuGST3B_Web.SetIndex(Me._mnuGST3B_Web_3, CType(3, Short))
        Me._mnuGST3B_Web_3.Name = "_mnuGST3B_Web_3"
        Me._mnuGST3B_Web_3.Size = New System.Drawing.Size(273, 22)
        Me._mnuGST3B_Web_3.Tag = "GET_BALC"
        Me._mnuGST3B_Web_3.Text = " Get balance of Tax/ITC"
        '
        '_mnuGST3B_Web_4
        '
        Me.mnuGST3B_Web.SetIndex(Me._mnuGST3B_Web_4, CType(4, Short))
        Me._mnuGST3B_Web_4.Name = "_mnuGST3B_Web_4"
        Me._mnuGST3B_Web_4.Size = New System.Drawing.Size(273, 22)
        Me._mnuGST3B_Web_4.Tag = "OFFSET"
        Me._mnuGST3B_Web_4.Text = "2. e-Payment / Set-off Liability"
        '
        '_mnuGST3B_Web_5
        '
        Me.mnuGST3B_Web.SetIndex(Me._mnuGST3B_Web_5, CType(5, Short))
        Me._mnuGST3B_Web_5.Name = "_mnuGST3B_Web_5"
        Me._mnuGST3B_Web_5.Size = New System.Drawing.Size(273, 22)
        Me._mnuGST3B_Web_5.Tag = "OFFSET_WEB"
        Me._mnuGST3B_Web_5.Text = "3. e-Payment "
        Me._mnuGST3B_Web_5.Visible = False
        '
        '_mnuGST3B_Web_6
        '
        Me.mnuGST3B_Web.SetIndex(Me._mnuGST3B_Web_6, CType(6, Short))
        Me._mnuGST3B_Web_6.Name = "_mnuGST3B_Web_6"
        Me._mnuGST3B_Web_6.Size = New System.Drawing.Size(273, 22)
        Me._mnuGST3B_Web_6.Tag = "GSTR3BCASH_GET"
        Me._mnuGST3B_Web_6.Text = "4. Import Cash &&  ITC balance"
        '
        '_mnuGST3B_Web_7
        '
        Me.mnuGST3B_Web.SetIndex(Me._mnuGST3B_Web_7, CType(7, Short))
        Me._mnuGST3B_Web_7.Name = "_mnuGST3B_Web_7"
        Me._mnuGST3B_Web_7.Size = New System.Drawing.Size(273, 22)
        Me._mnuGST3B_Web_7.Tag = "OFFSET_GSP"
        Me._mnuGST3B_Web_7.Text = "5. Set-off Liability"
        Me._mnuGST3B_Web_7.Visible = False
        '
        '_mnuGST3B_Web_18
        '
        Me.mnuGST3B_Web.SetIndex(Me._mnuGST3B_Web_18, CType(18, Short))
        Me._mnuGST3B_Web_18.Name = "_mnuGST3B_Web_18"
        Me._mnuGST3B_Web_18.Size = New System.Drawing.Size(273, 22)
        Me._mnuGST3B_Web_18.Tag = "TAX_LIABILITY_BREAKUP"
        Me._mnuGST3B_Web_18.Text = "4. Tax Liability breakup (optional)"
        Me._mnuGST3B_Web_18.Visible = False
        '
        '_mnuGST3B_Web_8
        '
        Me.mnuGST3B_Web.SetIndex(Me._mnuGST3B_Web_8, CType(8, Short))
        Me._mnuGST3B_Web_8.Name = "_mnuGST3B_Web_8"
        Me._mnuGST3B_Web_8.Size = New System.Drawing.Size(273, 22)
        Me._mnuGST3B_Web_8.Tag = "FILE"
        Me._mnuGST3B_Web_8.Text = "3. File"
        '
        '_mnuGST3B_Web_9
        '
        Me._mnuGST3B_Web_9.Name = "_mnuGST3B_Web_9"
        Me._mnuGST3B_Web_9.Size = New System.Drawing.Size(270, 6)
        Me._mnuGST3B_Web_9.Tag = "LINE1"
        '
        '_mnuGST3B_Web_10
        '
        Me.mnuGST3B_Web.SetIndex(Me._mnuGST3B_Web_10, CType(10, Short))
        Me._mnuGST3B_Web_10.Name = "_mnuGST3B_Web_10"
        Me._mnuGST3B_Web_10.Size = New System.Drawing.Size(273, 22)
        Me._mnuGST3B_Web_10.Tag = "PAPR_RTRN_FULL"
        Me._mnuGST3B_Web_10.Text = "&Paper return"
        '
        '_mnuGST3B_Web_11
        '
        Me.mnuGST3B_Web.SetIndex(Me._mnuGST3B_Web_11, CType(11, Short))
        Me._mnuGST3B_Web_11.Name = "_mnuGST3B_Web_11"
        Me._mnuGST3B_Web_11.Size = New System.Drawing.Size(273, 22)
        Me._mnuGST3B_Web_11.Tag = "GET_PAPRRTN"
        Me._mnuGST3B_Web_11.Text = "Download data - MS word"
        '
        '_mnuGST3B_Web_12
        '
        Me.mnuGST3B_Web.SetIndex(Me._mnuGST3B_Web_12, CType(12, Short))
        Me._mnuGST3B_Web_12.Name = "_mnuGST3B_Web_12"
        Me._mnuGST3B_Web_12.Size = New System.Drawing.Size(273, 22)
        Me._mnuGST3B_Web_12.Tag = "GETDATAGSTN"
        Me._mnuGST3B_Web_12.Text = "                            - Import to software "
        '
        '_mnuGST3B_Web_13
        '
        Me.mnuGST3B_Web.SetIndex(Me._mnuGST3B_Web_13, CType(13, Short))
        Me._mnuGST3B_Web_13.Name = "_mnuGST3B_Web_13"
        Me._mnuGST3B_Web_13.Size = New System.Drawing.Size(273, 22)
        Me._mnuGST3B_Web_13.Tag = "UPLD_STATS"
        Me._mnuGST3B_Web_13.Text = "Check e-return upload Status"
        '
        '_mnuGST3B_Web_14
        '
        Me.mnuGST3B_Web.SetIndex(Me._mnuGST3B_Web_14, CType(14, Short))
        Me._mnuGST3B_Web_14.Name = "_mnuGST3B_Web_14"
        Me._mnuGST3B_Web_14.Size = New System.Drawing.Size(273, 22)
        Me._mnuGST3B_Web_14.Tag = "EDTSAVDRTN"
        Me._mnuGST3B_Web_14.Text = "Edit Saved return - Online"
        '
        '_mnuGST3B_Web_15
        '
        Me.mnuGST3B_Web.SetIndex(Me._mnuGST3B_Web_15, CType(15, Short))
        Me._mnuGST3B_Web_15.Name = "_mnuGST3B_Web_15"
        Me._mnuGST3B_Web_15.Size = New System.Drawing.Size(273, 22)
        Me._mnuGST3B_Web_15.Tag = "RESETGSTR3B"
        Me._mnuGST3B_Web_15.Text = "Reset Submitted Data"
        '
        '_mnuGST3B_Web_16
        '
        Me.mnuGST3B_Web.SetIndex(Me._mnuGST3B_Web_16, CType(16, Short))
        Me._mnuGST3B_Web_16.Name = "_mnuGST3B_Web_16"
        Me._mnuGST3B_Web_16.Size = New System.Drawing.Size(273, 22)
        Me._mnuGST3B_Web_16.Tag = "GEN_SUM_WEB"
        Me._mnuGST3B_Web_16.Text = "Download data - in PDF"
        '
        '_mnuGST3B_Web_19
        '
        Me.mnuGST3B_Web.SetIndex(Me._mnuGST3B_Web_19, CType(19, Short))
        Me._mnuGST3B_Web_19.Name = "_mnuGST3B_Web_19"
        Me._mnuGST3B_Web_19.Size = New System.Drawing.Size(273, 22)
        Me._mnuGST3B_Web_19.Tag = "AnnualGSTR3B"
        Me._mnuGST3B_Web_19.Text = "Annual Summary"
        '
        '_mnuGST3B_Web_17
        '
        Me.mnuGST3B_Web.SetIndex(Me._mnuGST3B_Web_17, CType(17, Short))
        Me._mnuGST3B_Web_17.Name = "_mnuGST3B_Web_17"
        Me._mnuGST3B_Web_17.Size = New System.Drawing.Size(273, 22)
        Me._mnuGST3B_Web_17.Tag = "PMT_MONTHPAY"
        Me._mnuGST3B_Web_17.Text = "PMT-06 (Monthly payment)"
        Me._mnuGST3B_Web_17.Visible = False
        '
        '_mnusubGstForms_10
        '
        Me._mnusubGstForms_10.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnusubcmpAprJun_0, Me._mnusubcmpAprJun_1, Me._mnusubcmpAprJun_2, Me._mnusubcmpAprJun_3, Me._mnusubcmpAprJun_4, Me._mnusubcmpAprJun_5, Me._mnusubcmpAprJun_6, Me._mnusubcmpAprJun_7, Me._mnusubcmpAprJun_8, Me._mnusubcmpAprJun_9, Me._mnusubcmpAprJun_10, Me._mnusubcmpAprJun_11})
        Me.mnusubGstForms.SetIndex(Me._mnusubGstForms_10, CType(10, Short))
        Me._mnusubGstForms_10.Name = "_mnusubGstForms_10"
        Me._mnusubGstForms_10.Size = New System.Drawing.Size(305, 22)
        Me._mnusubGstForms_10.Tag = "GSTRCMP1_ERET_WEB"
        Me._mnusubGstForms_10.Text = "GST CMP-08     - Quarter 1"
        Me._mnusubGstForms_10.Visible = False
        '
        '_mnusubcmpAprJun_0
        '
        Me.mnusubcmpAprJun.SetIndex(Me._mnusubcmpAprJun_0, CType(0, Short))
        Me._mnusubcmpAprJun_0.Name = "_mnusubcmpAprJun_0"
        Me._mnusubcmpAprJun_0.Size = New System.Drawing.Size(261, 22)
        Me._mnusubcmpAprJun_0.Tag = "SAVE"
        Me._mnusubcmpAprJun_0.Text = "1. Prepare online"
        '
        '_mnusubcmpAprJun_1
        '
        Me.mnusubcmpAprJun.SetIndex(Me._mnusubcmpAprJun_1, CType(1, Short))
        Me._mnusubcmpAprJun_1.Name = "_mnusubcmpAprJun_1"
        Me._mnusubcmpAprJun_1.Size = New System.Drawing.Size(261, 22)
        Me._mnusubcmpAprJun_1.Tag = "SUBMIT"
        Me._mnusubcmpAprJun_1.Text = "2.  Submit"
        '
        '_mnusubcmpAprJun_2
        '
        Me.mnusubcmpAprJun.SetIndex(Me._mnusubcmpAprJun_2, CType(2, Short))
        Me._mnusubcmpAprJun_2.Name = "_mnusubcmpAprJun_2"
        Me._mnusubcmpAprJun_2.Size = New System.Drawing.Size(261, 22)
        Me._mnusubcmpAprJun_2.Tag = "PAYMENT"
        Me._mnusubcmpAprJun_2.Text = "3.  e-Payment"
        '
        '_mnusubcmpAprJun_3
        '
        Me.mnusubcmpAprJun.SetIndex(Me._mnusubcmpAprJun_3, CType(3, Short))
        Me._mnusubcmpAprJun_3.Name = "_mnusubcmpAprJun_3"
        Me._mnusubcmpAprJun_3.Size = New System.Drawing.Size(261, 22)
        Me._mnusubcmpAprJun_3.Tag = "FILE"
        Me._mnusubcmpAprJun_3.Text = "4. File"
        '
        '_mnusubcmpAprJun_4
        '
        Me._mnusubcmpAprJun_4.Name = "_mnusubcmpAprJun_4"
        Me._mnusubcmpAprJun_4.Size = New System.Drawing.Size(258, 6)
        Me._mnusubcmpAprJun_4.Tag = "LINE1"
        '
        '_mnusubcmpAprJun_5
        '
        Me.mnusubcmpAprJun.SetIndex(Me._mnusubcmpAprJun_5, CType(5, Short))
        Me._mnusubcmpAprJun_5.Name = "_mnusubcmpAprJun_5"
        Me._mnusubcmpAprJun_5.Size = New System.Drawing.Size(261, 22)
        Me._mnusubcmpAprJun_5.Tag = "PAPR_RTRN_FULL"
        Me._mnusubcmpAprJun_5.Text = "&Paper return"
        '
        '_mnusubcmpAprJun_6
        '
        Me.mnusubcmpAprJun.SetIndex(Me._mnusubcmpAprJun_6, CType(6, Short))
        Me._mnusubcmpAprJun_6.Name = "_mnusubcmpAprJun_6"
        Me._mnusubcmpAprJun_6.Size = New System.Drawing.Size(261, 22)
        Me._mnusubcmpAprJun_6.Tag = "Summary"
        Me._mnusubcmpAprJun_6.Text = "Summary"
        '
        '_mnusubcmpAprJun_7
        '
        Me._mnusubcmpAprJun_7.Name = "_mnusubcmpAprJun_7"
        Me._mnusubcmpAprJun_7.Size = New System.Drawing.Size(258, 6)
        Me._mnusubcmpAprJun_7.Tag = "LINE2"
        '
        '_mnusubcmpAprJun_8
        '
        Me.mnusubcmpAprJun.SetIndex(Me._mnusubcmpAprJun_8, CType(8, Short))
        Me._mnusubcmpAprJun_8.Name = "_mnusubcmpAprJun_8"
        Me._mnusubcmpAprJun_8.Size = New System.Drawing.Size(261, 22)
        Me._mnusubcmpAprJun_8.Tag = "UPLD_STATS"
        Me._mnusubcmpAprJun_8.Text = "Check e-return upload Status"
        '
        '_mnusubcmpAprJun_9
        '
        Me.mnusubcmpAprJun.SetIndex(Me._mnusubcmpAprJun_9, CType(9, Short))
        Me._mnusubcmpAprJun_9.Name = "_mnusubcmpAprJun_9"
        Me._mnusubcmpAprJun_9.Size = New System.Drawing.Size(261, 22)
        Me._mnusubcmpAprJun_9.Tag = "4AGET_PAPRRTN"
        Me._mnusubcmpAprJun_9.Text = "Download GSTR-4A data - MS word"
        '
        '_mnusubcmpAprJun_10
        '
        Me.mnusubcmpAprJun.SetIndex(Me._mnusubcmpAprJun_10, CType(10, Short))
        Me._mnusubcmpAprJun_10.Name = "_mnusubcmpAprJun_10"
        Me._mnusubcmpAprJun_10.Size = New System.Drawing.Size(261, 22)
        Me._mnusubcmpAprJun_10.Tag = "4AGET_PAPRRTN_EXCEL"
        Me._mnusubcmpAprJun_10.Text = "Download GSTR-4A data - Excel"
        '
        '_mnusubcmpAprJun_11
        '
        Me.mnusubcmpAprJun.SetIndex(Me._mnusubcmpAprJun_11, CType(11, Short))
        Me._mnusubcmpAprJun_11.Name = "_mnusubcmpAprJun_11"
        Me._mnusubcmpAprJun_11.Size = New System.Drawing.Size(261, 22)
        Me._mnusubcmpAprJun_11.Tag = "EDTSAVDRTN"
        Me._mnusubcmpAprJun_11.Text = "Edit Saved return - Online"
        '
        '_mnusubGstForms_11
        '
        Me._mnusubGstForms_11.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnusubcmpJulSep_0, Me._mnusubcmpJulSep_1, Me._mnusubcmpJulSep_2, Me._mnusubcmpJulSep_3, Me._mnusubcmpJulSep_4, Me._mnusubcmpJulSep_5, Me._mnusubcmpJulSep_6, Me._mnusubcmpJulSep_7, Me._mnusubcmpJulSep_8, Me._mnusubcmpJulSep_9, Me._mnusubcmpJulSep_10, Me._mnusubcmpJulSep_11})
        Me.mnusubGstForms.SetIndex(Me._mnusubGstForms_11, CType(11, Short))
        Me._mnusubGstForms_11.Name = "_mnusubGstForms_11"
        Me._mnusubGstForms_11.Size = New System.Drawing.Size(305, 22)
        Me._mnusubGstForms_11.Tag = "GSTRCMP2_ERET_WEB"
        Me._mnusubGstForms_11.Text = "                           - Quarter 2"
        Me._mnusubGstForms_11.Visible = False
        '
        '_mnusubcmpJulSep_0
        '
        Me.mnusubcmpJulSep.SetIndex(Me._mnusubcmpJulSep_0, CType(0, Short))
        Me._mnusubcmpJulSep_0.Name = "_mnusubcmpJulSep_0"
        Me._mnusubcmpJulSep_0.Size = New System.Drawing.Size(261, 22)
        Me._mnusubcmpJulSep_0.Tag = "SAVE"
        Me._mnusubcmpJulSep_0.Text = "1. Prepare online"
        '
        '_mnusubcmpJulSep_1
        '
        Me.mnusubcmpJulSep.SetIndex(Me._mnusubcmpJulSep_1, CType(1, Short))
        Me._mnusubcmpJulSep_1.Name = "_mnusubcmpJulSep_1"
        Me._mnusubcmpJulSep_1.Size = New System.Drawing.Size(261, 22)
        Me._mnusubcmpJulSep_1.Tag = "SUBMIT"
        Me._mnusubcmpJulSep_1.Text = "2.  Submit"
        '
        '_mnusubcmpJulSep_2
        '
        Me.mnusubcmpJulSep.SetIndex(Me._mnusubcmpJulSep_2, CType(2, Short))
        Me._mnusubcmpJulSep_2.Name = "_mnusubcmpJulSep_2"
        Me._mnusubcmpJulSep_2.Size = New System.Drawing.Size(261, 22)
        Me._mnusubcmpJulSep_2.Tag = "PAYMENT"
        Me._mnusubcmpJulSep_2.Text = "3.  e-Payment"
        '
        '_mnusubcmpJulSep_3
        '
        Me.mnusubcmpJulSep.SetIndex(Me._mnusubcmpJulSep_3, CType(3, Short))
        Me._mnusubcmpJulSep_3.Name = "_mnusubcmpJulSep_3"
        Me._mnusubcmpJulSep_3.Size = New System.Drawing.Size(261, 22)
        Me._mnusubcmpJulSep_3.Tag = "FILE"
        Me._mnusubcmpJulSep_3.Text = "4. File"
        '
        '_mnusubcmpJulSep_4
        '
        Me._mnusubcmpJulSep_4.Name = "_mnusubcmpJulSep_4"
        Me._mnusubcmpJulSep_4.Size = New System.Drawing.Size(258, 6)
        Me._mnusubcmpJulSep_4.Tag = "LINE1"
        '
        '_mnusubcmpJulSep_5
        '
        Me.mnusubcmpJulSep.SetIndex(Me._mnusubcmpJulSep_5, CType(5, Short))
        Me._mnusubcmpJulSep_5.Name = "_mnusubcmpJulSep_5"
        Me._mnusubcmpJulSep_5.Size = New System.Drawing.Size(261, 22)
        Me._mnusubcmpJulSep_5.Tag = "PAPR_RTRN_FULL"
        Me._mnusubcmpJulSep_5.Text = "&Paper return"
        '
        '_mnusubcmpJulSep_6
        '
        Me.mnusubcmpJulSep.SetIndex(Me._mnusubcmpJulSep_6, CType(6, Short))
        Me._mnusubcmpJulSep_6.Name = "_mnusubcmpJulSep_6"
        Me._mnusubcmpJulSep_6.Size = New System.Drawing.Size(261, 22)
        Me._mnusubcmpJulSep_6.Tag = "Summary"
        Me._mnusubcmpJulSep_6.Text = "Summary"
        '
        '_mnusubcmpJulSep_7
        '
        Me._mnusubcmpJulSep_7.Name = "_mnusubcmpJulSep_7"
        Me._mnusubcmpJulSep_7.Size = New System.Drawing.Size(258, 6)
        Me._mnusubcmpJulSep_7.Tag = "LINE2"
        '
        '_mnusubcmpJulSep_8
        '
        Me.mnusubcmpJulSep.SetIndex(Me._mnusubcmpJulSep_8, CType(8, Short))
        Me._mnusubcmpJulSep_8.Name = "_mnusubcmpJulSep_8"
        Me._mnusubcmpJulSep_8.Size = New System.Drawing.Size(261, 22)
        Me._mnusubcmpJulSep_8.Tag = "UPLD_STATS"
        Me._mnusubcmpJulSep_8.Text = "Check e-return upload Status"
        '
        '_mnusubcmpJulSep_9
        '
        Me.mnusubcmpJulSep.SetIndex(Me._mnusubcmpJulSep_9, CType(9, Short))
        Me._mnusubcmpJulSep_9.Name = "_mnusubcmpJulSep_9"
        Me._mnusubcmpJulSep_9.Size = New System.Drawing.Size(261, 22)
        Me._mnusubcmpJulSep_9.Tag = "4AGET_PAPRRTN"
        Me._mnusubcmpJulSep_9.Text = "Download GSTR-4A data - MS word"
        '
        '_mnusubcmpJulSep_10
        '
        Me.mnusubcmpJulSep.SetIndex(Me._mnusubcmpJulSep_10, CType(10, Short))
        Me._mnusubcmpJulSep_10.Name = "_mnusubcmpJulSep_10"
        Me._mnusubcmpJulSep_10.Size = New System.Drawing.Size(261, 22)
        Me._mnusubcmpJulSep_10.Tag = "4AGET_PAPRRTN_EXCEL"
        Me._mnusubcmpJulSep_10.Text = "Download GSTR-4A data - Excel"
        '
        '_mnusubcmpJulSep_11
        '
        Me.mnusubcmpJulSep.SetIndex(Me._mnusubcmpJulSep_11, CType(11, Short))
        Me._mnusubcmpJulSep_11.Name = "_mnusubcmpJulSep_11"
        Me._mnusubcmpJulSep_11.Size = New System.Drawing.Size(261, 22)
        Me._mnusubcmpJulSep_11.Tag = "EDTSAVDRTN"
        Me._mnusubcmpJulSep_11.Text = "Edit Saved return - Online"
        '
        '_mnusubGstForms_12
        '
        Me._mnusubGstForms_12.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnusubcmpOctDec_0, Me._mnusubcmpOctDec_1, Me._mnusubcmpOctDec_2, Me._mnusubcmpOctDec_3, Me._mnusubcmpOctDec_4, Me._mnusubcmpOctDec_5, Me._mnusubcmpOctDec_6, Me._mnusubcmpOctDec_7, Me._mnusubcmpOctDec_8, Me._mnusubcmpOctDec_9, Me._mnusubcmpOctDec_10, Me._mnusubcmpOctDec_11})
        Me.mnusubGstForms.SetIndex(Me._mnusubGstForms_12, CType(12, Short))
        Me._mnusubGstForms_12.Name = "_mnusubGstForms_12"
        Me._mnusubGstForms_12.Size = New System.Drawing.Size(305, 22)
        Me._mnusubGstForms_12.Tag = "GSTRCMP3_ERET_WEB"
        Me._mnusubGstForms_12.Text = "                           - Quarter 3"
        Me._mnusubGstForms_12.Visible = False
        '
        '_mnusubcmpOctDec_0
        '
        Me.mnusubcmpOctDec.SetIndex(Me._mnusubcmpOctDec_0, CType(0, Short))
        Me._mnusubcmpOctDec_0.Name = "_mnusubcmpOctDec_0"
        Me._mnusubcmpOctDec_0.Size = New System.Drawing.Size(261, 22)
        Me._mnusubcmpOctDec_0.Tag = "SAVE"
        Me._mnusubcmpOctDec_0.Text = "1. Prepare online"
        '
        '_mnusubcmpOctDec_1
        '
        Me.mnusubcmpOctDec.SetIndex(Me._mnusubcmpOctDec_1, CType(1, Short))
        Me._mnusubcmpOctDec_1.Name = "_mnusubcmpOctDec_1"
        Me._mnusubcmpOctDec_1.Size = New System.Drawing.Size(261, 22)
        Me._mnusubcmpOctDec_1.Tag = "SUBMIT"
        Me._mnusubcmpOctDec_1.Text = "2.  Submit"
        '
        '_mnusubcmpOctDec_2
        '
        Me.mnusubcmpOctDec.SetIndex(Me._mnusubcmpOctDec_2, CType(2, Short))
        Me._mnusubcmpOctDec_2.Name = "_mnusubcmpOctDec_2"
        Me._mnusubcmpOctDec_2.Size = New System.Drawing.Size(261, 22)
        Me._mnusubcmpOctDec_2.Tag = "PAYMENT"
        Me._mnusubcmpOctDec_2.Text = "3.  e-Payment"
        '
        '_mnusubcmpOctDec_3
        '
        Me.mnusubcmpOctDec.SetIndex(Me._mnusubcmpOctDec_3, CType(3, Short))
        Me._mnusubcmpOctDec_3.Name = "_mnusubcmpOctDec_3"
        Me._mnusubcmpOctDec_3.Size = New System.Drawing.Size(261, 22)
        Me._mnusubcmpOctDec_3.Tag = "FILE"
        Me._mnusubcmpOctDec_3.Text = "4. File"
        '
        '_mnusubcmpOctDec_4
        '
        Me._mnusubcmpOctDec_4.Name = "_mnusubcmpOctDec_4"
        Me._mnusubcmpOctDec_4.Size = New System.Drawing.Size(258, 6)
        Me._mnusubcmpOctDec_4.Tag = "LINE1"
        '
        '_mnusubcmpOctDec_5
        '
        Me.mnusubcmpOctDec.SetIndex(Me._mnusubcmpOctDec_5, CType(5, Short))
        Me._mnusubcmpOctDec_5.Name = "_mnusubcmpOctDec_5"
        Me._mnusubcmpOctDec_5.Size = New System.Drawing.Size(261, 22)
        Me._mnusubcmpOctDec_5.Tag = "PAPR_RTRN_FULL"
        Me._mnusubcmpOctDec_5.Text = "&Paper return"
        '
        '_mnusubcmpOctDec_6
        '
        Me.mnusubcmpOctDec.SetIndex(Me._mnusubcmpOctDec_6, CType(6, Short))
        Me._mnusubcmpOctDec_6.Name = "_mnusubcmpOctDec_6"
        Me._mnusubcmpOctDec_6.Size = New System.Drawing.Size(261, 22)
        Me._mnusubcmpOctDec_6.Tag = "Summary"
        Me._mnusubcmpOctDec_6.Text = "Summary"
        '
        '_mnusubcmpOctDec_7
        '
        Me._mnusubcmpOctDec_7.Name = "_mnusubcmpOctDec_7"
        Me._mnusubcmpOctDec_7.Size = New System.Drawing.Size(258, 6)
        Me._mnusubcmpOctDec_7.Tag = "LINE2"
        '
        '_mnusubcmpOctDec_8
        '
        Me.mnusubcmpOctDec.SetIndex(Me._mnusubcmpOctDec_8, CType(8, Short))
        Me._mnusubcmpOctDec_8.Name = "_mnusubcmpOctDec_8"
        Me._mnusubcmpOctDec_8.Size = New System.Drawing.Size(261, 22)
        Me._mnusubcmpOctDec_8.Tag = "UPLD_STATS"
        Me._mnusubcmpOctDec_8.Text = "Check e-return upload Status"
        '
        '_mnusubcmpOctDec_9
        '
        Me.mnusubcmpOctDec.SetIndex(Me._mnusubcmpOctDec_9, CType(9, Short))
        Me._mnusubcmpOctDec_9.Name = "_mnusubcmpOctDec_9"
        Me._mnusubcmpOctDec_9.Size = New System.Drawing.Size(261, 22)
        Me._mnusubcmpOctDec_9.Tag = "4AGET_PAPRRTN"
        Me._mnusubcmpOctDec_9.Text = "Download GSTR-4A data - MS word"
        '
        '_mnusubcmpOctDec_10
        '
        Me.mnusubcmpOctDec.SetIndex(Me._mnusubcmpOctDec_10, CType(10, Short))
        Me._mnusubcmpOctDec_10.Name = "_mnusubcmpOctDec_10"
        Me._mnusubcmpOctDec_10.Size = New System.Drawing.Size(261, 22)
        Me._mnusubcmpOctDec_10.Tag = "4AGET_PAPRRTN_EXCEL"
        Me._mnusubcmpOctDec_10.Text = "Download GSTR-4A data - Excel"
        '
        '_mnusubcmpOctDec_11
        '
        Me.mnusubcmpOctDec.SetIndex(Me._mnusubcmpOctDec_11, CType(11, Short))
        Me._mnusubcmpOctDec_11.Name = "_mnusubcmpOctDec_11"
        Me._mnusubcmpOctDec_11.Size = New System.Drawing.Size(261, 22)
        Me._mnusubcmpOctDec_11.Tag = "EDTSAVDRTN"
        Me._mnusubcmpOctDec_11.Text = "Edit Saved return - Online"
        '
        '_mnusubGstForms_13
        '
        Me._mnusubGstForms_13.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnusubcmpJanMar_0, Me._mnusubcmpJanMar_1, Me._mnusubcmpJanMar_2, Me._mnusubcmpJanMar_3, Me._mnusubcmpJanMar_4, Me._mnusubcmpJanMar_5, Me._mnusubcmpJanMar_6, Me._mnusubcmpJanMar_7, Me._mnusubcmpJanMar_8, Me._mnusubcmpJanMar_9, Me._mnusubcmpJanMar_10, Me._mnusubcmpJanMar_11})
        Me.mnusubGstForms.SetIndex(Me._mnusubGstForms_13, CType(13, Short))
        Me._mnusubGstForms_13.Name = "_mnusubGstForms_13"
        Me._mnusubGstForms_13.Size = New System.Drawing.Size(305, 22)
        Me._mnusubGstForms_13.Tag = "GSTRCMP4_ERET_WEB"
        Me._mnusubGstForms_13.Text = "                           - Quarter 4"
        Me._mnusubGstForms_13.Visible = False
        '
        '_mnusubcmpJanMar_0
        '
        Me.mnusubcmpJanMar.SetIndex(Me._mnusubcmpJanMar_0, CType(0, Short))
        Me._mnusubcmpJanMar_0.Name = "_mnusubcmpJanMar_0"
        Me._mnusubcmpJanMar_0.Size = New System.Drawing.Size(261, 22)
        Me._mnusubcmpJanMar_0.Tag = "SAVE"
        Me._mnusubcmpJanMar_0.Text = "1. Prepare online"
        '
        '_mnusubcmpJanMar_1
        '
        Me.mnusubcmpJanMar.SetIndex(Me._mnusubcmpJanMar_1, CType(1, Short))
        Me._mnusubcmpJanMar_1.Name = "_mnusubcmpJanMar_1"
        Me._mnusubcmpJanMar_1.Size = New System.Drawing.Size(261, 22)
        Me._mnusubcmpJanMar_1.Tag = "SUBMIT"
        Me._mnusubcmpJanMar_1.Text = "2.  Submit"
        '
        '_mnusubcmpJanMar_2
        '
        Me.mnusubcmpJanMar.SetIndex(Me._mnusubcmpJanMar_2, CType(2, Short))
        Me._mnusubcmpJanMar_2.Name = "_mnusubcmpJanMar_2"
        Me._mnusubcmpJanMar_2.Size = New System.Drawing.Size(261, 22)
        Me._mnusubcmpJanMar_2.Tag = "PAYMENT"
        Me._mnusubcmpJanMar_2.Text = "3.  e-Payment"
        '
        '_mnusubcmpJanMar_3
        '
        Me.mnusubcmpJanMar.SetIndex(Me._mnusubcmpJanMar_3, CType(3, Short))
        Me._mnusubcmpJanMar_3.Name = "_mnusubcmpJanMar_3"
        Me._mnusubcmpJanMar_3.Size = New System.Drawing.Size(261, 22)
        Me._mnusubcmpJanMar_3.Tag = "FILE"
        Me._mnusubcmpJanMar_3.Text = "4. File"
        '
        '_mnusubcmpJanMar_4
        '
        Me._mnusubcmpJanMar_4.Name = "_mnusubcmpJanMar_4"
        Me._mnusubcmpJanMar_4.Size = New System.Drawing.Size(258, 6)
        Me._mnusubcmpJanMar_4.Tag = "LINE1"
        '
        '_mnusubcmpJanMar_5
        '
        Me.mnusubcmpJanMar.SetIndex(Me._mnusubcmpJanMar_5, CType(5, Short))
        Me._mnusubcmpJanMar_5.Name = "_mnusubcmpJanMar_5"
        Me._mnusubcmpJanMar_5.Size = New System.Drawing.Size(261, 22)
        Me._mnusubcmpJanMar_5.Tag = "PAPR_RTRN_FULL"
        Me._mnusubcmpJanMar_5.Text = "&Paper return"
        '
        '_mnusubcmpJanMar_6
        '
        Me.mnusubcmpJanMar.SetIndex(Me._mnusubcmpJanMar_6, CType(6, Short))
        Me._mnusubcmpJanMar_6.Name = "_mnusubcmpJanMar_6"
        Me._mnusubcmpJanMar_6.Size = New System.Drawing.Size(261, 22)
        Me._mnusubcmpJanMar_6.Tag = "Summary"
        Me._mnusubcmpJanMar_6.Text = "Summary"
        '
        '_mnusubcmpJanMar_7
        '
        Me._mnusubcmpJanMar_7.Name = "_mnusubcmpJanMar_7"
        Me._mnusubcmpJanMar_7.Size = New System.Drawing.Size(258, 6)
        Me._mnusubcmpJanMar_7.Tag = "LINE2"
        '
        '_mnusubcmpJanMar_8
        '
        Me.mnusubcmpJanMar.SetIndex(Me._mnusubcmpJanMar_8, CType(8, Short))
        Me._mnusubcmpJanMar_8.Name = "_mnusubcmpJanMar_8"
        Me._mnusubcmpJanMar_8.Size = New System.Drawing.Size(261, 22)
        Me._mnusubcmpJanMar_8.Tag = "UPLD_STATS"
        Me._mnusubcmpJanMar_8.Text = "Check e-return upload Status"
        '
        '_mnusubcmpJanMar_9
        '
        Me.mnusubcmpJanMar.SetIndex(Me._mnusubcmpJanMar_9, CType(9, Short))
        Me._mnusubcmpJanMar_9.Name = "_mnusubcmpJanMar_9"
        Me._mnusubcmpJanMar_9.Size = New System.Drawing.Size(261, 22)
        Me._mnusubcmpJanMar_9.Tag = "4AGET_PAPRRTN"
        Me._mnusubcmpJanMar_9.Text = "Download GSTR-4A data - MS word"
        '
        '_mnusubcmpJanMar_10
        '
        Me.mnusubcmpJanMar.SetIndex(Me._mnusubcmpJanMar_10, CType(10, Short))
        Me._mnusubcmpJanMar_10.Name = "_mnusubcmpJanMar_10"
        Me._mnusubcmpJanMar_10.Size = New System.Drawing.Size(261, 22)
        Me._mnusubcmpJanMar_10.Tag = "4AGET_PAPRRTN_EXCEL"
        Me._mnusubcmpJanMar_10.Text = "Download GSTR-4A data - Excel"
        '
        '_mnusubcmpJanMar_11
        '
        Me.mnusubcmpJanMar.SetIndex(Me._mnusubcmpJanMar_11, CType(11, Short))
        Me._mnusubcmpJanMar_11.Name = "_mnusubcmpJanMar_11"
        Me._mnusubcmpJanMar_11.Size = New System.Drawing.Size(261, 22)
        Me._mnusubcmpJanMar_11.Tag = "EDTSAVDRTN"
        Me._mnusubcmpJanMar_11.Text = "Edit Saved return - Online"
        '
        '_mnusubGstForms_14
        '
        Me.mnusubGstForms.SetIndex(Me._mnusubGstForms_14, CType(14, Short))
        Me._mnusubGstForms_14.Name = "_mnusubGstForms_14"
        Me._mnusubGstForms_14.Size = New System.Drawing.Size(305, 22)
        Me._mnusubGstForms_14.Tag = "GSTR1E_ERET_WEB"
        Me._mnusubGstForms_14.Text = "GSTR-1E Exports Data - File"
        Me._mnusubGstForms_14.Visible = False
        '
        '_mnusubGstForms_15
        '
        Me._mnusubGstForms_15.Enabled = False
        Me.mnusubGstForms.SetIndex(Me._mnusubGstForms_15, CType(15, Short))
        Me._mnusubGstForms_15.Name = "_mnusubGstForms_15"
        Me._mnusubGstForms_15.Size = New System.Drawing.Size(305, 22)
        Me._mnusubGstForms_15.Tag = "GSTR9/9A"
        Me._mnusubGstForms_15.Text = "GSTR9-9A"
        Me._mnusubGstForms_15.Visible = False
        '
        '_mnusubGstForms_16
        '
        Me._mnusubGstForms_16.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnusubGSTR9_0, Me._mnusubGSTR9_1, Me._mnusubGSTR9_2, Me._mnusubGSTR9_3, Me._mnusubGSTR9_4, Me._mnusubGSTR9_5, Me._mnusubGSTR9_6, Me._mnusubGSTR9_7, Me._mnusubGSTR9_8, Me._mnusubGSTR9_9, Me._mnusubGSTR9_10, Me._mnusubGSTR9_11, Me._mnusubGSTR9_12, Me._mnusubGSTR9_13, Me._mnusubGSTR9_26, Me._mnusubGSTR9_14, Me._mnusubGSTR9_15, Me._mnusubGSTR9_16, Me._mnusubGSTR9_17, Me._mnusubGSTR9_18, Me._mnusubGSTR9_19, Me._mnusubGSTR9_20, Me._mnusubGSTR9_21, Me._mnusubGSTR9_22, Me._mnusubGSTR9_23, Me._mnusubGSTR9_27, Me._mnusubGSTR9_24, Me._mnusubGSTR9_25})
        Me._mnusubGstForms_16.Enabled = False
        Me.mnusubGstForms.SetIndex(Me._mnusubGstForms_16, CType(16, Short))
        Me._mnusubGstForms_16.Name = "_mnusubGstForms_16"
        Me._mnusubGstForms_16.Size = New System.Drawing.Size(305, 22)
        Me._mnusubGstForms_16.Tag = "GSTR9"
        Me._mnusubGstForms_16.Text = "GSTR-9 "
        Me._mnusubGstForms_16.Visible = False
        '
        '_mnusubGSTR9_0
        '
        Me.mnusubGSTR9.SetIndex(Me._mnusubGSTR9_0, CType(0, Short))
        Me._mnusubGSTR9_0.Name = "_mnusubGSTR9_0"
        Me._mnusubGSTR9_0.Size = New System.Drawing.Size(365, 22)
        Me._mnusubGSTR9_0.Tag = "GET_PAPRRTN"
        Me._mnusubGSTR9_0.Text = "1. Download Data -  MS word"
        '
        '_mnusubGSTR9_1
        '
        Me.mnusubGSTR9.SetIndex(Me._mnusubGSTR9_1, CType(1, Short))
        Me._mnusubGSTR9_1.Name = "_mnusubGSTR9_1"
        Me._mnusubGSTR9_1.Size = New System.Drawing.Size(365, 22)
        Me._mnusubGSTR9_1.Tag = "GEN_SUM_WEB"
        Me._mnusubGSTR9_1.Text = "                                 - PDF"
        '
        '_mnusubGSTR9_2
        '
        Me.mnusubGSTR9.SetIndex(Me._mnusubGSTR9_2, CType(2, Short))
        Me._mnusubGSTR9_2.Name = "_mnusubGSTR9_2"
        Me._mnusubGSTR9_2.Size = New System.Drawing.Size(365, 22)
        Me._mnusubGSTR9_2.Tag = "GETDATAGSTN"
        Me._mnusubGSTR9_2.Text = "                                 - Import to software "
        '
        '_mnusubGSTR9_3
        '
        Me.mnusubGSTR9.SetIndex(Me._mnusubGSTR9_3, CType(3, Short))
        Me._mnusubGSTR9_3.Name = "_mnusubGSTR9_3"
        Me._mnusubGSTR9_3.Size = New System.Drawing.Size(365, 22)
        Me._mnusubGSTR9_3.Tag = "GETPOPDATA"
        Me._mnusubGSTR9_3.Text = "Get auto-populated data"
        '
        '_mnusubGSTR9_4
        '
        Me.mnusubGSTR9.SetIndex(Me._mnusubGSTR9_4, CType(4, Short))
        Me._mnusubGSTR9_4.Name = "_mnusubGSTR9_4"
        Me._mnusubGSTR9_4.Size = New System.Drawing.Size(365, 22)
        Me._mnusubGSTR9_4.Tag = "SAVE"
        Me._mnusubGSTR9_4.Text = "2. e-Return Upload"
        '
        '_mnusubGSTR9_5
        '
        Me.mnusubGSTR9.SetIndex(Me._mnusubGSTR9_5, CType(5, Short))
        Me._mnusubGSTR9_5.Name = "_mnusubGSTR9_5"
        Me._mnusubGSTR9_5.Size = New System.Drawing.Size(365, 22)
        Me._mnusubGSTR9_5.Tag = "SUBMIT"
        Me._mnusubGSTR9_5.Text = "Submit"
        '
        '_mnusubGSTR9_6
        '
        Me.mnusubGSTR9.SetIndex(Me._mnusubGSTR9_6, CType(6, Short))
        Me._mnusubGSTR9_6.Name = "_mnusubGSTR9_6"
        Me._mnusubGSTR9_6.Size = New System.Drawing.Size(365, 22)
        Me._mnusubGSTR9_6.Tag = "PAYMENT"
        Me._mnusubGSTR9_6.Text = "e-Payment"
        '
        '_mnusubGSTR9_7
        '
        Me.mnusubGSTR9.SetIndex(Me._mnusubGSTR9_7, CType(7, Short))
        Me._mnusubGSTR9_7.Name = "_mnusubGSTR9_7"
        Me._mnusubGSTR9_7.Size = New System.Drawing.Size(365, 22)
        Me._mnusubGSTR9_7.Tag = "FILE"
        Me._mnusubGSTR9_7.Text = "3. File"
        '
        '_mnusubGSTR9_8
        '
        Me._mnusubGSTR9_8.Name = "_mnusubGSTR9_8"
        Me._mnusubGSTR9_8.Size = New System.Drawing.Size(362, 6)
        Me._mnusubGSTR9_8.Tag = "GSTR9LINE1"
        '
        '_mnusubGSTR9_9
        '
        Me.mnusubGSTR9.SetIndex(Me._mnusubGSTR9_9, CType(9, Short))
        Me._mnusubGSTR9_9.Name = "_mnusubGSTR9_9"
        Me._mnusubGSTR9_9.Size = New System.Drawing.Size(365, 22)
        Me._mnusubGSTR9_9.Tag = "PAPR_RTRN_FULL"
        Me._mnusubGSTR9_9.Text = "Paper return"
        '
        '_mnusubGSTR9_10
        '
        Me.mnusubGSTR9.SetIndex(Me._mnusubGSTR9_10, CType(10, Short))
        Me._mnusubGSTR9_10.Name = "_mnusubGSTR9_10"
        Me._mnusubGSTR9_10.Size = New System.Drawing.Size(365, 22)
        Me._mnusubGSTR9_10.Tag = "UPLD_STATS"
        Me._mnusubGSTR9_10.Text = "Check e-return upload Status"
        '
        '_mnusubGSTR9_11
        '
        Me._mnusubGSTR9_11.Name = "_mnusubGSTR9_11"
        Me._mnusubGSTR9_11.Size = New System.Drawing.Size(362, 6)
        Me._mnusubGSTR9_11.Tag = "GSTR9LINE2"
        '
        '_mnusubGSTR9_12
        '
        Me.mnusubGSTR9.SetIndex(Me._mnusubGSTR9_12, CType(12, Short))
        Me._mnusubGSTR9_12.Name = "_mnusubGSTR9_12"
        Me._mnusubGSTR9_12.Size = New System.Drawing.Size(365, 22)
        Me._mnusubGSTR9_12.Tag = "GETDATAGSTR1"
        Me._mnusubGSTR9_12.Text = "Download GSTR-1 from site (July 2017 - March 2018)"
        '
        '_mnusubGSTR9_13
        '
        Me.mnusubGSTR9.SetIndex(Me._mnusubGSTR9_13, CType(13, Short))
        Me._mnusubGSTR9_13.Name = "_mnusubGSTR9_13"
        Me._mnusubGSTR9_13.Size = New System.Drawing.Size(365, 22)
        Me._mnusubGSTR9_13.Tag = "GETDATA2A_ANNUAL"
        Me._mnusubGSTR9_13.Text = "Download GSTR-2A from website"
        '
        '_mnusubGSTR9_26
        '
        Me._mnusubGSTR9_26.Enabled = False
        Me.mnusubGSTR9.SetIndex(Me._mnusubGSTR9_26, CType(26, Short))
        Me._mnusubGSTR9_26.Name = "_mnusubGSTR9_26"
        Me._mnusubGSTR9_26.Size = New System.Drawing.Size(365, 22)
        Me._mnusubGSTR9_26.Tag = "GETDATA2B_ANNUAL"
        Me._mnusubGSTR9_26.Text = "                                          - GSTR-2B"
        Me._mnusubGSTR9_26.Visible = False
        '
        '_mnusubGSTR9_14
        '
        Me.mnusubGSTR9.SetIndex(Me._mnusubGSTR9_14, CType(14, Short))
        Me._mnusubGSTR9_14.Name = "_mnusubGSTR9_14"
        Me._mnusubGSTR9_14.Size = New System.Drawing.Size(365, 22)
        Me._mnusubGSTR9_14.Tag = "GSTR9_DOWNLOAD8A"
        Me._mnusubGSTR9_14.Text = "                                          - Eligible ITC details (Excel)"
        '
        '_mnusubGSTR9_15
        '
        Me.mnusubGSTR9.SetIndex(Me._mnusubGSTR9_15, CType(15, Short))
        Me._mnusubGSTR9_15.Name = "_mnusubGSTR9_15"
        Me._mnusubGSTR9_15.Size = New System.Drawing.Size(365, 22)
        Me._mnusubGSTR9_15.Tag = "GSTR9ONLINE"
        Me._mnusubGSTR9_15.Text = "Prepare Online"
        '
        '_mnusubGSTR9_16
        '
        Me.mnusubGSTR9.SetIndex(Me._mnusubGSTR9_16, CType(16, Short))
        Me._mnusubGSTR9_16.Name = "_mnusubGSTR9_16"
        Me._mnusubGSTR9_16.Size = New System.Drawing.Size(365, 22)
        Me._mnusubGSTR9_16.Tag = "COMPUTE_SUM"
        Me._mnusubGSTR9_16.Text = "Download GSTR -9A System computed Summary - PDF"
        '
        '_mnusubGSTR9_17
        '
        Me.mnusubGSTR9.SetIndex(Me._mnusubGSTR9_17, CType(17, Short))
        Me._mnusubGSTR9_17.Name = "_mnusubGSTR9_17"
        Me._mnusubGSTR9_17.Size = New System.Drawing.Size(365, 22)
        Me._mnusubGSTR9_17.Tag = "9ASUM"
        Me._mnusubGSTR9_17.Text = "Download GSTR -9A  Summary - PDF"
        '
        '_mnusubGSTR9_18
        '
        Me.mnusubGSTR9.SetIndex(Me._mnusubGSTR9_18, CType(18, Short))
        Me._mnusubGSTR9_18.Name = "_mnusubGSTR9_18"
        Me._mnusubGSTR9_18.Size = New System.Drawing.Size(365, 22)
        Me._mnusubGSTR9_18.Tag = "4SUM"
        Me._mnusubGSTR9_18.Text = "Download GSTR -4 Summary - PDF"
        '
        '_mnusubGSTR9_19
        '
        Me.mnusubGSTR9.SetIndex(Me._mnusubGSTR9_19, CType(19, Short))
        Me._mnusubGSTR9_19.Name = "_mnusubGSTR9_19"
        Me._mnusubGSTR9_19.Size = New System.Drawing.Size(365, 22)
        Me._mnusubGSTR9_19.Tag = "GSTR4_GETDATA"

    End Sub

End Class
