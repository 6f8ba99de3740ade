Partial Class frmmain
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponentPart3()
        Me.ShReg.BorderWidth = 2
        Me.ShReg.FillColor = System.Drawing.Color.Black
        Me.ShReg.Location = New System.Drawing.Point(423, 18)
        Me.ShReg.Name = "ShReg"
        Me.ShReg.Size = New System.Drawing.Size(122, 19)
        Me.ShReg.Visible = False
        Me.ShXml.BackColor = System.Drawing.SystemColors.Window
        Me.ShXml.BorderColor = System.Drawing.SystemColors.InactiveCaption
        Me.ShXml.BorderWidth = 2
        Me.ShXml.FillColor = System.Drawing.Color.Black
        Me.ShXml.Location = New System.Drawing.Point(415, 10)
        Me.ShXml.Name = "ShXml"
        Me.ShXml.Size = New System.Drawing.Size(122, 19)
        Me.ShXml.Visible = False
        Me.shpassessborder.BackColor = System.Drawing.SystemColors.Window
        Me.shpassessborder.BorderColor = System.Drawing.SystemColors.InactiveCaption
        Me.shpassessborder.BorderWidth = 2
        Me.shpassessborder.FillColor = System.Drawing.Color.Black
        Me.shpassessborder.Location = New System.Drawing.Point(120, 8)
        Me.shpassessborder.Name = "shpassessborder"
        Me.shpassessborder.SelectionColor = System.Drawing.Color.Transparent
        Me.shpassessborder.Size = New System.Drawing.Size(441, 33)
        Me.ShapeContainer3.Location = New System.Drawing.Point(0, 0)
        Me.ShapeContainer3.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer3.Name = "ShapeContainer3"
        Me.ShapeContainer3.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me._Lines_0})
        Me.ShapeContainer3.Size = New System.Drawing.Size(769, 19)
        Me.ShapeContainer3.TabIndex = 106
        Me.ShapeContainer3.TabStop = False
        Me._Lines_0.BorderColor = System.Drawing.SystemColors.WindowText
        Lines.SetIndex(Me._Lines_0, CType(0, Short))
        Me._Lines_0.Name = "_Lines_0"
        Me._Lines_0.X1 = 0
        Me._Lines_0.X2 = 784
        Me._Lines_0.Y1 = 0
        Me._Lines_0.Y2 = 0
        Me.ShapeContainer2.Location = New System.Drawing.Point(0, 0)
        Me.ShapeContainer2.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer2.Name = "ShapeContainer2"
        Me.ShapeContainer2.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me._Lines_12, Me._Lines_1, Me._Lines_13, Me._Lines_2})
        Me.ShapeContainer2.Size = New System.Drawing.Size(311, 60)
        Me.ShapeContainer2.TabIndex = 148
        Me.ShapeContainer2.TabStop = False
        Me._Lines_12.BorderColor = System.Drawing.SystemColors.WindowText
        Lines.SetIndex(Me._Lines_12, CType(12, Short))
        Me._Lines_12.Name = "_Lines_12"
        Me._Lines_12.X1 = 0
        Me._Lines_12.X2 = 310
        Me._Lines_12.Y1 = 0
        Me._Lines_12.Y2 = 0
        Me._Lines_1.BorderColor = System.Drawing.SystemColors.WindowText
        Lines.SetIndex(Me._Lines_1, CType(1, Short))
        Me._Lines_1.Name = "_Lines_1"
        Me._Lines_1.X1 = 0
        Me._Lines_1.X2 = 0
        Me._Lines_1.Y1 = 0
        Me._Lines_1.Y2 = 64
        Me._Lines_13.BorderColor = System.Drawing.SystemColors.ActiveCaptionText
        Lines.SetIndex(Me._Lines_13, CType(13, Short))
        Me._Lines_13.Name = "_Lines_13"
        Me._Lines_13.X1 = 0
        Me._Lines_13.X2 = 310
        Me._Lines_13.Y1 = 59
        Me._Lines_13.Y2 = 59
        Me._Lines_2.BorderColor = System.Drawing.SystemColors.ActiveCaptionText
        Lines.SetIndex(Me._Lines_2, CType(2, Short))
        Me._Lines_2.Name = "_Lines_2"
        Me._Lines_2.X1 = 310
        Me._Lines_2.X2 = 310
        Me._Lines_2.Y1 = 0
        Me._Lines_2.Y2 = 64
        Me.ShapeContainer1.Location = New System.Drawing.Point(0, 0)
        Me.ShapeContainer1.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer1.Name = "ShapeContainer1"
        Me.ShapeContainer1.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me._Lines_8})
        Me.ShapeContainer1.Size = New System.Drawing.Size(969, 556)
        Me.ShapeContainer1.TabIndex = 261
        Me.ShapeContainer1.TabStop = False
        Me._Lines_8.BorderColor = System.Drawing.SystemColors.WindowText
        Lines.SetIndex(Me._Lines_8, CType(8, Short))
        Me._Lines_8.Name = "_Lines_8"
        Me._Lines_8.X1 = 416
        Me._Lines_8.X2 = 424
        Me._Lines_8.Y1 = 272
        Me._Lines_8.Y2 = 272
        Me.MainMenu1.AutoSize = False
        Me.MainMenu1.Dock = System.Windows.Forms.DockStyle.None
        Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnufile, Me.mnuforms, Me.del, Me.mnuOther, Me.mnurightclick, Me.mnuconeversion, Me.mnuTbEret, Me.mnuTrialBalanceMain, Me.mnumiscmain, Me.mnurightclick_ereturn, Me._mnuGST_RETURN_0, Me._mnuGST_RETURN_1, Me.mnuGstr9ExcelExport})
        Me.MainMenu1.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu1.Name = "MainMenu1"
        Me.MainMenu1.Size = New System.Drawing.Size(200, 22)
        Me.MainMenu1.TabIndex = 262
        Me.MainMenu1.Visible = False
        Me.mnufile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnunew, Me._mnusubfile_0, Me._mnusubfile_1, Me._mnusubfile_2, Me._mnusubfile_3, Me._mnusubfile_4, Me._mnusubfile_5, Me._mnusubfile_6, Me._mnusubfile_7, Me._mnusubfile_8, Me._mnusubfile_9, Me._mnusubfile_10, Me._mnusubfile_11, Me._mnusubfile_12, Me.mnurevisedreturn, Me.mnuupdatedReturn, Me.mnuRectificationReturn, Me.mnuRectificationDefective, Me.mnufileline4, Me.mnuprint, Me.MNUETX, Me.mnuonepage, Me._mnuRecentList_0, Me._mnuRecentList_1, Me.mnuexit})
        Me.mnufile.Name = "mnufile"
        Me.mnufile.Size = New System.Drawing.Size(37, 18)
        Me.mnufile.Text = "File"
        Me.mnufile.Visible = False
        Me.mnunew.Name = "mnunew"
        Me.mnunew.ShortcutKeyDisplayString = "Ctrl+N"
        Me.mnunew.Size = New System.Drawing.Size(217, 22)
        Me.mnunew.Text = "&New"
        Me.mnusubfile.SetIndex(Me._mnusubfile_0, CType(0, Short))
        Me._mnusubfile_0.Name = "_mnusubfile_0"
        Me._mnusubfile_0.ShortcutKeyDisplayString = "Ctrl+F"
        Me._mnusubfile_0.Size = New System.Drawing.Size(217, 22)
        Me._mnusubfile_0.Tag = "FILEGRIDOPEN"
        Me._mnusubfile_0.Text = "Search / Open files"
        Me.mnusubfile.SetIndex(Me._mnusubfile_1, CType(1, Short))
        Me._mnusubfile_1.Name = "_mnusubfile_1"
        Me._mnusubfile_1.ShortcutKeyDisplayString = "Ctrl+O"
        Me._mnusubfile_1.Size = New System.Drawing.Size(217, 22)
        Me._mnusubfile_1.Tag = "FILEOPEN"
        Me._mnusubfile_1.Text = "&Open"
        Me.mnusubfile.SetIndex(Me._mnusubfile_2, CType(2, Short))
        Me._mnusubfile_2.Name = "_mnusubfile_2"
        Me._mnusubfile_2.ShortcutKeyDisplayString = "Ctrl+S"
        Me._mnusubfile_2.Size = New System.Drawing.Size(217, 22)
        Me._mnusubfile_2.Tag = "FILESAVE"
        Me._mnusubfile_2.Text = "&Save"
        Me._mnusubfile_3.Name = "_mnusubfile_3"
        Me._mnusubfile_3.Size = New System.Drawing.Size(214, 6)
        Me._mnusubfile_3.Tag = "GRPSTART"
        Me.mnusubfile.SetIndex(Me._mnusubfile_4, CType(4, Short))
        Me._mnusubfile_4.Name = "_mnusubfile_4"
        Me._mnusubfile_4.Size = New System.Drawing.Size(217, 22)
        Me._mnusubfile_4.Tag = "ANOTHER_CAERP"
        Me._mnusubfile_4.Text = "Open another CA-ERP"
        Me.mnusubfile.SetIndex(Me._mnusubfile_5, CType(5, Short))
        Me._mnusubfile_5.Name = "_mnusubfile_5"
        Me._mnusubfile_5.Size = New System.Drawing.Size(217, 22)
        Me._mnusubfile_5.Tag = "LASTAY_FILE"
        Me._mnusubfile_5.Text = "                - Last AY file"
        Me._mnusubfile_6.Name = "_mnusubfile_6"
        Me._mnusubfile_6.Size = New System.Drawing.Size(214, 6)
        Me._mnusubfile_6.Tag = "LINEBREAK2"
        Me._mnusubfile_7.Enabled = False
        Me.mnusubfile.SetIndex(Me._mnusubfile_7, CType(7, Short))
        Me._mnusubfile_7.Name = "_mnusubfile_7"
        Me._mnusubfile_7.Size = New System.Drawing.Size(217, 22)
        Me._mnusubfile_7.Tag = "FILEGRDVAL"
        Me._mnusubfile_7.Text = "grid value change"
        Me._mnusubfile_7.Visible = False
        Me.mnusubfile.SetIndex(Me._mnusubfile_8, CType(8, Short))
        Me._mnusubfile_8.Name = "_mnusubfile_8"
        Me._mnusubfile_8.Size = New System.Drawing.Size(217, 22)
        Me._mnusubfile_8.Tag = "FILEOLDPYIMPORT"
        Me._mnusubfile_8.Text = "Import from pr-&Year"
        Me._mnusubfile_9.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._MnuPyImportArr_0, Me._MnuPyImportArr_1})
        Me.mnusubfile.SetIndex(Me._mnusubfile_9, CType(9, Short))
        Me._mnusubfile_9.Name = "_mnusubfile_9"
        Me._mnusubfile_9.Size = New System.Drawing.Size(217, 22)
        Me._mnusubfile_9.Tag = "FILEPYIMPORT"
        Me._mnusubfile_9.Text = "All fi&les Import "
        Me.MnuPyImportArr.SetIndex(Me._MnuPyImportArr_0, CType(0, Short))
        Me._MnuPyImportArr_0.Name = "_MnuPyImportArr_0"
        Me._MnuPyImportArr_0.Size = New System.Drawing.Size(127, 22)
        Me._MnuPyImportArr_0.Text = "&All Files"
        Me.MnuPyImportArr.SetIndex(Me._MnuPyImportArr_1, CType(1, Short))
        Me._MnuPyImportArr_1.Name = "_MnuPyImportArr_1"
        Me._MnuPyImportArr_1.Size = New System.Drawing.Size(127, 22)
        Me._MnuPyImportArr_1.Text = "&Single File"
        Me.mnusubfile.SetIndex(Me._mnusubfile_10, CType(10, Short))
        Me._mnusubfile_10.Name = "_mnusubfile_10"
        Me._mnusubfile_10.Size = New System.Drawing.Size(217, 22)
        Me._mnusubfile_10.Tag = "FILESAVEAS"
        Me._mnusubfile_10.Text = "Save &As"
        Me._mnusubfile_11.Name = "_mnusubfile_11"
        Me._mnusubfile_11.Size = New System.Drawing.Size(214, 6)
        Me._mnusubfile_11.Tag = "LINEBREAK3"
        Me._mnusubfile_12.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnutemplateArray_0, Me._mnutemplateArray_1, Me._mnutemplateArray_2})
        Me.mnusubfile.SetIndex(Me._mnusubfile_12, CType(12, Short))
        Me._mnusubfile_12.Name = "_mnusubfile_12"
        Me._mnusubfile_12.Size = New System.Drawing.Size(217, 22)
        Me._mnusubfile_12.Tag = "FILETEMPLATE"
        Me._mnusubfile_12.Text = "&Template"
        Me._mnusubfile_12.Visible = False
        Me.mnutemplateArray.SetIndex(Me._mnutemplateArray_0, CType(0, Short))
        Me._mnutemplateArray_0.Name = "_mnutemplateArray_0"
        Me._mnutemplateArray_0.Size = New System.Drawing.Size(159, 22)
        Me._mnutemplateArray_0.Tag = "OPEN"
        Me._mnutemplateArray_0.Text = "&Open"
        Me.mnutemplateArray.SetIndex(Me._mnutemplateArray_1, CType(1, Short))
        Me._mnutemplateArray_1.Name = "_mnutemplateArray_1"
        Me._mnutemplateArray_1.Size = New System.Drawing.Size(159, 22)
        Me._mnutemplateArray_1.Tag = "SAVEAS"
        Me._mnutemplateArray_1.Text = "Save &As"
        Me.mnutemplateArray.SetIndex(Me._mnutemplateArray_2, CType(2, Short))
        Me._mnutemplateArray_2.Name = "_mnutemplateArray_2"
        Me._mnutemplateArray_2.Size = New System.Drawing.Size(159, 22)
        Me._mnutemplateArray_2.Tag = "DEFINED"
        Me._mnutemplateArray_2.Text = "&Define Template"
        Me.mnurevisedreturn.Name = "mnurevisedreturn"
        Me.mnurevisedreturn.Size = New System.Drawing.Size(217, 22)
        Me.mnurevisedreturn.Text = "Re&vised return"
        Me.mnuupdatedReturn.Enabled = False
        Me.mnuupdatedReturn.Name = "mnuupdatedReturn"
        Me.mnuupdatedReturn.Size = New System.Drawing.Size(217, 22)
        Me.mnuupdatedReturn.Text = "Updated return u/s 139(8A)"
        Me.mnuupdatedReturn.Visible = False
        Me.mnuRectificationReturn.Name = "mnuRectificationReturn"
        Me.mnuRectificationReturn.Size = New System.Drawing.Size(217, 22)
        Me.mnuRectificationReturn.Text = "Re&ctification Return"
        Me.mnuRectificationDefective.Name = "mnuRectificationDefective"
        Me.mnuRectificationDefective.Size = New System.Drawing.Size(217, 22)
        Me.mnuRectificationDefective.Text = "Defect Rectified return"
        Me.mnufileline4.Name = "mnufileline4"
        Me.mnufileline4.Size = New System.Drawing.Size(214, 6)
        Me.mnuprint.Name = "mnuprint"
        Me.mnuprint.ShortcutKeyDisplayString = "Ctrl+P"
        Me.mnuprint.Size = New System.Drawing.Size(217, 22)
        Me.mnuprint.Text = "&Print"
        Me.MNUETX.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuexporttoexcel, Me.mnuexporttoexcelsave})
        Me.MNUETX.Name = "MNUETX"
        Me.MNUETX.Size = New System.Drawing.Size(217, 22)
        Me.MNUETX.Text = "Export to &Excel"
        Me.mnuexporttoexcel.Name = "mnuexporttoexcel"
        Me.mnuexporttoexcel.Size = New System.Drawing.Size(99, 22)
        Me.mnuexporttoexcel.Text = "&View"
        Me.mnuexporttoexcelsave.Name = "mnuexporttoexcelsave"
        Me.mnuexporttoexcelsave.Size = New System.Drawing.Size(99, 22)
        Me.mnuexporttoexcelsave.Text = "&Save"
        Me.mnuonepage.Name = "mnuonepage"
        Me.mnuonepage.Size = New System.Drawing.Size(217, 22)
        Me.mnuonepage.Text = "One Page Su&mmary"
        Me._mnuRecentList_0.Name = "_mnuRecentList_0"
        Me._mnuRecentList_0.Size = New System.Drawing.Size(214, 6)
        Me.mnuRecentList.SetIndex(Me._mnuRecentList_1, CType(1, Short))
        Me._mnuRecentList_1.Name = "_mnuRecentList_1"
        Me._mnuRecentList_1.Size = New System.Drawing.Size(217, 22)
        Me._mnuRecentList_1.Text = "Recent"
        Me._mnuRecentList_1.Visible = False
        Me.mnuexit.Name = "mnuexit"
        Me.mnuexit.ShortcutKeyDisplayString = "Ctrl+W"
        Me.mnuexit.Size = New System.Drawing.Size(217, 22)
        Me.mnuexit.Text = "E&xit"
        Me.mnuforms.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnusubGstForms_0, Me._mnusubGstForms_1, Me._mnusubGstForms_2, Me._mnusubGstForms_3, Me._mnusubGstForms_4, Me._mnusubGstForms_5, Me._mnusubGstForms_6, Me._mnusubGstForms_7, Me._mnusubGstForms_8, Me._mnusubGstForms_10, Me._mnusubGstForms_11, Me._mnusubGstForms_12, Me._mnusubGstForms_13, Me._mnusubGstForms_14, Me._mnusubGstForms_15, Me._mnusubGstForms_16, Me._mnusubGstForms_17, Me.mnusubGstForms_26, Me._mnusubGstForms_9, Me._mnusubGstForms_18, Me._mnusubGstForms_19, Me._mnusubGstForms_20, Me._mnusubGstForms_27, Me._mnusubGstForms_21, Me._mnusubGstForms_22, Me._mnusubGstForms_23, Me._mnusubGstForms_28, Me._mnusubGstForms_29, Me._mnusubGstForms_24, Me._mnusubGstForms_25, Me.mnuheadingdataentry, Me.mnuItrFilled, Me.mnuItrRecommended, Me._mnuItrdata_1, Me._mnuItrdata_2, Me._mnuItrdata_3, Me._mnuItrdata_4, Me._mnuItrdata_5, Me._mnuItrdata_6, Me._mnuItrdata_7, Me._mnuItrdata_8, Me._mnuItrdata_9, Me._mnuItrdata_10, Me.mnuotherItrdata, Me.mnuItrEReturn, Me.mnuItrPaperReturn, Me.mnuallEReturns, Me.mnuallPaperReturns, Me._mnuformlineITR_0, Me._mnuformlineITR_1, Me.mnuform3CDdetails, Me.mnuform3CDeR, Me.mnuform3CDshow, Me.mnuformline33, Me.mnuchalan00211, Me.mnuOnlineChallan, Me.mnuselfupline, Me.mnuform30, Me.mnuform10b, Me.mnuform10bb, Me.mnuform10E, Me.mnuform16, Me.mnuform16aa, Me.mnuform10IE, Me.mnuform29b, Me.mnuformBA, Me._mnuformline_0, Me._mnuformline_1, Me._mnuformline_2, Me._mnuformline_3, Me._mnuformline_4, Me.mnuWarnings, Me.mnublkforms, Me.mnuItrInstructions, Me.mnuGStRinstructions})
        Me.mnuforms.Name = "mnuforms"
        Me.mnuforms.Size = New System.Drawing.Size(52, 18)
        Me.mnuforms.Text = "Forms"
        Me.mnuforms.Visible = False
        Me._mnusubGstForms_0.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnuGSTR1ereturnArr_0, Me._mnuGSTR1ereturnArr_1, Me._mnuGSTR1ereturnArr_2, Me._mnuGSTR1ereturnArr_3, Me._mnuGSTR1ereturnArr_4, Me._mnuGSTR1ereturnArr_5, Me._mnuGSTR1ereturnArr_6, Me._mnuGSTR1ereturnArr_15, Me._mnuGSTR1ereturnArr_16, Me._mnuGSTR1ereturnArr_7, Me._mnuGSTR1ereturnArr_8, Me._mnuGSTR1ereturnArr_9, Me._mnuGSTR1ereturnArr_10, Me._mnuGSTR1ereturnArr_17, Me._mnuGSTR1ereturnArr_11, Me._mnuGSTR1ereturnArr_12, Me._mnuGSTR1ereturnArr_13, Me._mnuGSTR1ereturnArr_14})
        Me.mnusubGstForms.SetIndex(Me._mnusubGstForms_0, CType(0, Short))
        Me._mnusubGstForms_0.Name = "_mnusubGstForms_0"
        Me._mnusubGstForms_0.Size = New System.Drawing.Size(305, 22)
        Me._mnusubGstForms_0.Tag = "GSTR1_ERET_WEB"
        Me._mnusubGstForms_0.Text = "GSTR-1"
        Me._mnusubGstForms_0.Visible = False
        Me.mnuGSTR1ereturnArr.SetIndex(Me._mnuGSTR1ereturnArr_0, CType(0, Short))
        Me._mnuGSTR1ereturnArr_0.Name = "_mnuGSTR1ereturnArr_0"
        Me._mnuGSTR1ereturnArr_0.Size = New System.Drawing.Size(264, 22)
        Me._mnuGSTR1ereturnArr_0.Tag = "SAVE"
        Me._mnuGSTR1ereturnArr_0.Text = "1.   e-Return Upload"
        Me.mnuGSTR1ereturnArr.SetIndex(Me._mnuGSTR1ereturnArr_1, CType(1, Short))
        Me._mnuGSTR1ereturnArr_1.Name = "_mnuGSTR1ereturnArr_1"
        Me._mnuGSTR1ereturnArr_1.Size = New System.Drawing.Size(264, 22)
        Me._mnuGSTR1ereturnArr_1.Tag = "SUBMIT"
        Me._mnuGSTR1ereturnArr_1.Text = "2.   Submit"
        Me.mnuGSTR1ereturnArr.SetIndex(Me._mnuGSTR1ereturnArr_2, CType(2, Short))
        Me._mnuGSTR1ereturnArr_2.Name = "_mnuGSTR1ereturnArr_2"
        Me._mnuGSTR1ereturnArr_2.Size = New System.Drawing.Size(264, 22)
        Me._mnuGSTR1ereturnArr_2.Tag = "FILE"
        Me._mnuGSTR1ereturnArr_2.Text = "3.   File"
        Me._mnuGSTR1ereturnArr_3.Name = "_mnuGSTR1ereturnArr_3"
        Me._mnuGSTR1ereturnArr_3.Size = New System.Drawing.Size(261, 6)
        Me._mnuGSTR1ereturnArr_3.Tag = "LINE1"
        Me.mnuGSTR1ereturnArr.SetIndex(Me._mnuGSTR1ereturnArr_4, CType(4, Short))
        Me._mnuGSTR1ereturnArr_4.Name = "_mnuGSTR1ereturnArr_4"
        Me._mnuGSTR1ereturnArr_4.Size = New System.Drawing.Size(264, 22)
        Me._mnuGSTR1ereturnArr_4.Tag = "PAPR_RTRN_FULL"
        Me._mnuGSTR1ereturnArr_4.Text = "&Paper return"
        Me.mnuGSTR1ereturnArr.SetIndex(Me._mnuGSTR1ereturnArr_5, CType(5, Short))
        Me._mnuGSTR1ereturnArr_5.Name = "_mnuGSTR1ereturnArr_5"
        Me._mnuGSTR1ereturnArr_5.Size = New System.Drawing.Size(264, 22)
        Me._mnuGSTR1ereturnArr_5.Tag = "PAPR_RTRN_CHANGS"
        Me._mnuGSTR1ereturnArr_5.Text = "&Paper Return - data to be uploaded"
        Me._mnuGSTR1ereturnArr_5.Visible = False
        Me.mnuGSTR1ereturnArr.SetIndex(Me._mnuGSTR1ereturnArr_6, CType(6, Short))
        Me._mnuGSTR1ereturnArr_6.Name = "_mnuGSTR1ereturnArr_6"
        Me._mnuGSTR1ereturnArr_6.Size = New System.Drawing.Size(264, 22)
        Me._mnuGSTR1ereturnArr_6.Tag = "GEN_SUM_SFTWARE"
        Me._mnuGSTR1ereturnArr_6.Text = "Summary"
        Me.mnuGSTR1ereturnArr.SetIndex(Me._mnuGSTR1ereturnArr_15, CType(16, Short))
        Me._mnuGSTR1ereturnArr_15.Name = "_mnuGSTR1ereturnArr_15"
        Me._mnuGSTR1ereturnArr_15.Size = New System.Drawing.Size(264, 22)
        Me._mnuGSTR1ereturnArr_15.Tag = "PerPdf"
        Me._mnuGSTR1ereturnArr_15.Text = "                    - as per GST site (PDF)"
        Me.mnuGSTR1ereturnArr.SetIndex(Me._mnuGSTR1ereturnArr_16, CType(15, Short))
        Me._mnuGSTR1ereturnArr_16.Name = "_mnuGSTR1ereturnArr_16"
        Me._mnuGSTR1ereturnArr_16.Size = New System.Drawing.Size(264, 22)
        Me._mnuGSTR1ereturnArr_16.Tag = "AnnualGSTR1"
        Me._mnuGSTR1ereturnArr_16.Text = "Annual Summary"
        Me._mnuGSTR1ereturnArr_7.Name = "_mnuGSTR1ereturnArr_7"
        Me._mnuGSTR1ereturnArr_7.Size = New System.Drawing.Size(261, 6)
        Me._mnuGSTR1ereturnArr_7.Tag = "LINE2"
        Me.mnuGSTR1ereturnArr.SetIndex(Me._mnuGSTR1ereturnArr_8, CType(8, Short))
        Me._mnuGSTR1ereturnArr_8.Name = "_mnuGSTR1ereturnArr_8"
        Me._mnuGSTR1ereturnArr_8.Size = New System.Drawing.Size(264, 22)
        Me._mnuGSTR1ereturnArr_8.Tag = "GET_PAPRRTN"
        Me._mnuGSTR1ereturnArr_8.Text = "Download data - MS Word"
        Me.mnuGSTR1ereturnArr.SetIndex(Me._mnuGSTR1ereturnArr_9, CType(9, Short))
        Me._mnuGSTR1ereturnArr_9.Name = "_mnuGSTR1ereturnArr_9"
        Me._mnuGSTR1ereturnArr_9.Size = New System.Drawing.Size(264, 22)
        Me._mnuGSTR1ereturnArr_9.Tag = "GEN_SUM_WEB"
        Me._mnuGSTR1ereturnArr_9.Text = "                            - PDF"
        Me.mnuGSTR1ereturnArr.SetIndex(Me._mnuGSTR1ereturnArr_10, CType(10, Short))
        Me._mnuGSTR1ereturnArr_10.Name = "_mnuGSTR1ereturnArr_10"
        Me._mnuGSTR1ereturnArr_10.Size = New System.Drawing.Size(264, 22)
        Me._mnuGSTR1ereturnArr_10.Tag = "GETDATAGSTN"
        Me._mnuGSTR1ereturnArr_10.Text = "                            - Import to software"
        Me.mnuGSTR1ereturnArr.SetIndex(Me._mnuGSTR1ereturnArr_11, CType(11, Short))
        Me._mnuGSTR1ereturnArr_11.Name = "_mnuGSTR1ereturnArr_11"
        Me._mnuGSTR1ereturnArr_11.Size = New System.Drawing.Size(264, 22)
        Me._mnuGSTR1ereturnArr_11.Tag = "UPLD_STATS"
        Me._mnuGSTR1ereturnArr_11.Text = "Check e-return upload Status"
        Me.mnuGSTR1ereturnArr.SetIndex(Me._mnuGSTR1ereturnArr_12, CType(12, Short))
        Me._mnuGSTR1ereturnArr_12.Name = "_mnuGSTR1ereturnArr_12"
        Me._mnuGSTR1ereturnArr_12.Size = New System.Drawing.Size(264, 22)
        Me._mnuGSTR1ereturnArr_12.Tag = "RESET_DELETE_DATA"
        Me._mnuGSTR1ereturnArr_12.Text = "Delete all data - online"
        Me.mnuGSTR1ereturnArr.SetIndex(Me._mnuGSTR1ereturnArr_13, CType(13, Short))
        Me._mnuGSTR1ereturnArr_13.Name = "_mnuGSTR1ereturnArr_13"
        Me._mnuGSTR1ereturnArr_13.Size = New System.Drawing.Size(264, 22)
        Me._mnuGSTR1ereturnArr_13.Tag = "COMPARE_SUM"
        Me._mnuGSTR1ereturnArr_13.Text = "e-Return summary - compared"
        Me.mnuGSTR1ereturnArr.SetIndex(Me._mnuGSTR1ereturnArr_14, CType(14, Short))
        Me._mnuGSTR1ereturnArr_14.Name = "_mnuGSTR1ereturnArr_14"
        Me._mnuGSTR1ereturnArr_14.Size = New System.Drawing.Size(264, 22)
        Me._mnuGSTR1ereturnArr_14.Tag = "EDTSAVDRTN"
        Me._mnuGSTR1ereturnArr_14.Text = "Edit Saved return - Online"
        Me.mnuGSTR1ereturnArr.SetIndex(Me._mnuGSTR1ereturnArr_17, CType(17, Short))
        Me._mnuGSTR1ereturnArr_17.Name = "_mnuGSTR1ereturnArr_17"
        Me._mnuGSTR1ereturnArr_17.Size = New System.Drawing.Size(324, 24)
        Me._mnuGSTR1ereturnArr_17.Tag = "EINVCEXCEL"
        Me._mnuGSTR1ereturnArr_17.Text = "                            - e-Invoice data (Excel)"
        Me._mnuGSTR1ereturnArr_17.Visible = False
        Me._mnusubGstForms_1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnuGSTR_1A_ereturnArr_0, Me._mnuGSTR_1A_ereturnArr_1, Me._mnuGSTR_1A_ereturnArr_2, Me._mnuGSTR_1A_ereturnArr_3, Me._mnuGSTR_1A_ereturnArr_4, Me._mnuGSTR_1A_ereturnArr_5, Me._mnuGSTR_1A_ereturnArr_6})
        Me.mnusubGstForms.SetIndex(Me._mnusubGstForms_1, CType(1, Short))
        Me._mnusubGstForms_1.Name = "_mnusubGstForms_1"
        Me._mnusubGstForms_1.Size = New System.Drawing.Size(305, 22)
        Me._mnusubGstForms_1.Tag = "GSTR1A_ERET_WEB"
        Me._mnusubGstForms_1.Text = "GSTR-1A"
        Me._mnusubGstForms_1.Visible = False
        Me.mnuGSTR_1A_ereturnArr.SetIndex(Me._mnuGSTR_1A_ereturnArr_0, CType(0, Short))
        Me._mnuGSTR_1A_ereturnArr_0.Name = "_mnuGSTR_1A_ereturnArr_0"
        Me._mnuGSTR_1A_ereturnArr_0.Size = New System.Drawing.Size(228, 22)
        Me._mnuGSTR_1A_ereturnArr_0.Tag = "SAVE"
        Me._mnuGSTR_1A_ereturnArr_0.Text = "1.   e-Return Upload"
        Me.mnuGSTR_1A_ereturnArr.SetIndex(Me._mnuGSTR_1A_ereturnArr_1, CType(1, Short))
        Me._mnuGSTR_1A_ereturnArr_1.Name = "_mnuGSTR_1A_ereturnArr_1"
        Me._mnuGSTR_1A_ereturnArr_1.Size = New System.Drawing.Size(228, 22)
        Me._mnuGSTR_1A_ereturnArr_1.Tag = "SUBMIT"
        Me._mnuGSTR_1A_ereturnArr_1.Text = "2.   Submit"
        Me.mnuGSTR_1A_ereturnArr.SetIndex(Me._mnuGSTR_1A_ereturnArr_2, CType(2, Short))
        Me._mnuGSTR_1A_ereturnArr_2.Name = "_mnuGSTR_1A_ereturnArr_2"
        Me._mnuGSTR_1A_ereturnArr_2.Size = New System.Drawing.Size(228, 22)
        Me._mnuGSTR_1A_ereturnArr_2.Tag = "FILE"
        Me._mnuGSTR_1A_ereturnArr_2.Text = "3.   File"
        Me._mnuGSTR_1A_ereturnArr_3.Name = "_mnuGSTR_1A_ereturnArr_3"
        Me._mnuGSTR_1A_ereturnArr_3.Size = New System.Drawing.Size(225, 6)
        Me._mnuGSTR_1A_ereturnArr_3.Tag = "LINE1"
        Me.mnuGSTR_1A_ereturnArr.SetIndex(Me._mnuGSTR_1A_ereturnArr_4, CType(4, Short))
        Me._mnuGSTR_1A_ereturnArr_4.Name = "_mnuGSTR_1A_ereturnArr_4"
        Me._mnuGSTR_1A_ereturnArr_4.Size = New System.Drawing.Size(228, 22)
        Me._mnuGSTR_1A_ereturnArr_4.Tag = "UPLD_STATS"
        Me._mnuGSTR_1A_ereturnArr_4.Text = "Check e-return upload Status"
        Me.mnuGSTR_1A_ereturnArr.SetIndex(Me._mnuGSTR_1A_ereturnArr_5, CType(5, Short))
        Me._mnuGSTR_1A_ereturnArr_5.Name = "_mnuGSTR_1A_ereturnArr_5"
        Me._mnuGSTR_1A_ereturnArr_5.Size = New System.Drawing.Size(228, 22)
        Me._mnuGSTR_1A_ereturnArr_5.Tag = "ERT_SUM"
        Me._mnuGSTR_1A_ereturnArr_5.Text = "Download data - PDF"
        Me.mnuGSTR_1A_ereturnArr.SetIndex(Me._mnuGSTR_1A_ereturnArr_6, CType(6, Short))
        Me._mnuGSTR_1A_ereturnArr_6.Name = "_mnuGSTR_1A_ereturnArr_6"
        Me._mnuGSTR_1A_ereturnArr_6.Size = New System.Drawing.Size(228, 22)
        Me._mnuGSTR_1A_ereturnArr_6.Tag = "EDTSAVDRTN"
        Me._mnuGSTR_1A_ereturnArr_6.Text = "Edit Saved return - Online"
        Me._mnusubGstForms_2.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnuGSTR2ereturnArr_0, Me._mnuGSTR2ereturnArr_1, Me._mnuGSTR2ereturnArr_2, Me._mnuGSTR2ereturnArr_3, Me._mnuGSTR2ereturnArr_4, Me._mnuGSTR2ereturnArr_5, Me._mnuGSTR2ereturnArr_6, Me._mnuGSTR2ereturnArr_7, Me._mnuGSTR2ereturnArr_20, Me._mnuGSTR2ereturnArr_8, Me._mnuGSTR2ereturnArr_9, Me._mnuGSTR2ereturnArr_10, Me._mnuGSTR2ereturnArr_11, Me._mnuGSTR2ereturnArr_12, Me._mnuGSTR2ereturnArr_13, Me._mnuGSTR2ereturnArr_14, Me._mnuGSTR2ereturnArr_15, Me._mnuGSTR2ereturnArr_16, Me._mnuGSTR2ereturnArr_17, Me._mnuGSTR2ereturnArr_18, Me._mnuGSTR2ereturnArr_19})
        Me.mnusubGstForms.SetIndex(Me._mnusubGstForms_2, CType(2, Short))
        Me._mnusubGstForms_2.Name = "_mnusubGstForms_2"
        Me._mnusubGstForms_2.Size = New System.Drawing.Size(305, 22)
        Me._mnusubGstForms_2.Tag = "GSTR2_ERET_WEB"
        Me._mnusubGstForms_2.Text = "GSTR-2/2A"
        Me._mnusubGstForms_2.Visible = False
        Me.mnuGSTR2ereturnArr.SetIndex(Me._mnuGSTR2ereturnArr_0, CType(0, Short))
        Me._mnuGSTR2ereturnArr_0.Name = "_mnuGSTR2ereturnArr_0"
        Me._mnuGSTR2ereturnArr_0.Size = New System.Drawing.Size(336, 22)
        Me._mnuGSTR2ereturnArr_0.Tag = "REQUEST_DOWNLOAD_GSTR2A_EXCEL"
        Me._mnuGSTR2ereturnArr_0.Text = "Download GSTR-2A data - Excel"
        Me._mnuGSTR2ereturnArr_0.Visible = False
        Me.mnuGSTR2ereturnArr.SetIndex(Me._mnuGSTR2ereturnArr_1, CType(1, Short))
        Me._mnuGSTR2ereturnArr_1.Name = "_mnuGSTR2ereturnArr_1"
        Me._mnuGSTR2ereturnArr_1.Size = New System.Drawing.Size(336, 22)
        Me._mnuGSTR2ereturnArr_1.Tag = "GET_PAPRRTN"
        Me._mnuGSTR2ereturnArr_1.Text = "1.   Download GSTR-2A data - MS Word"
        Me.mnuGSTR2ereturnArr.SetIndex(Me._mnuGSTR2ereturnArr_2, CType(2, Short))
        Me._mnuGSTR2ereturnArr_2.Name = "_mnuGSTR2ereturnArr_2"
        Me._mnuGSTR2ereturnArr_2.Size = New System.Drawing.Size(336, 22)
        Me._mnuGSTR2ereturnArr_2.Tag = "GEN_SUM_WEB"
        Me._mnuGSTR2ereturnArr_2.Text = "                                                   - PDF"
        Me.mnuGSTR2ereturnArr.SetIndex(Me._mnuGSTR2ereturnArr_3, CType(3, Short))
        Me._mnuGSTR2ereturnArr_3.Name = "_mnuGSTR2ereturnArr_3"
        Me._mnuGSTR2ereturnArr_3.Size = New System.Drawing.Size(336, 22)
        Me._mnuGSTR2ereturnArr_3.Tag = "GETDATAGSTN"
        Me._mnuGSTR2ereturnArr_3.Text = "                                                   - Import to software "
        Me.mnuGSTR2ereturnArr.SetIndex(Me._mnuGSTR2ereturnArr_4, CType(4, Short))
        Me._mnuGSTR2ereturnArr_4.Name = "_mnuGSTR2ereturnArr_4"
        Me._mnuGSTR2ereturnArr_4.Size = New System.Drawing.Size(336, 22)
        Me._mnuGSTR2ereturnArr_4.Tag = "DOWNLOAD_GSTR2B_EXCEL"
        Me._mnuGSTR2ereturnArr_4.Text = "GSTR-2B data download - Excel      "
        Me._mnuGSTR2ereturnArr_4.Visible = False
        Me.mnuGSTR2ereturnArr.SetIndex(Me._mnuGSTR2ereturnArr_5, CType(5, Short))
        Me._mnuGSTR2ereturnArr_5.Name = "_mnuGSTR2ereturnArr_5"
        Me._mnuGSTR2ereturnArr_5.Size = New System.Drawing.Size(336, 22)
        Me._mnuGSTR2ereturnArr_5.Tag = "2BGETDATAGSTN"
        Me._mnuGSTR2ereturnArr_5.Text = "                                           - Import to software"
        Me.mnuGSTR2ereturnArr.SetIndex(Me._mnuGSTR2ereturnArr_6, CType(6, Short))
        Me._mnuGSTR2ereturnArr_6.Name = "_mnuGSTR2ereturnArr_6"
        Me._mnuGSTR2ereturnArr_6.Size = New System.Drawing.Size(336, 22)
        Me._mnuGSTR2ereturnArr_6.Tag = "DOWNLOAD_GSTR2B_QRTR_EXCEL"
        Me._mnuGSTR2ereturnArr_6.Text = "GSTR-2B (quarterly) - Excel"
        Me._mnuGSTR2ereturnArr_6.Visible = False
        Me.mnuGSTR2ereturnArr.SetIndex(Me._mnuGSTR2ereturnArr_7, CType(7, Short))
        Me._mnuGSTR2ereturnArr_7.Name = "_mnuGSTR2ereturnArr_7"
        Me._mnuGSTR2ereturnArr_7.Size = New System.Drawing.Size(336, 22)
        Me._mnuGSTR2ereturnArr_7.Tag = "2BQRTR_GETDATAGSTN"
        Me._mnuGSTR2ereturnArr_7.Text = "                                   - Import to software"
        Me._mnuGSTR2ereturnArr_7.Visible = False
        Me.mnuGSTR2ereturnArr.SetIndex(Me._mnuGSTR2ereturnArr_20, CType(20, Short))
        Me._mnuGSTR2ereturnArr_20.Name = "_mnuGSTR2ereturnArr_20"
        Me._mnuGSTR2ereturnArr_20.Size = New System.Drawing.Size(336, 22)
        Me._mnuGSTR2ereturnArr_20.Tag = "GSTR2A_INVOICE"
        Me._mnuGSTR2ereturnArr_20.Text = "Invoices only in GSTR-2A (not in 2B)"
        Me.mnuGSTR2ereturnArr.SetIndex(Me._mnuGSTR2ereturnArr_8, CType(8, Short))
        Me._mnuGSTR2ereturnArr_8.Name = "_mnuGSTR2ereturnArr_8"
        Me._mnuGSTR2ereturnArr_8.Size = New System.Drawing.Size(336, 22)
        Me._mnuGSTR2ereturnArr_8.Tag = "RECONCILE"
        Me._mnuGSTR2ereturnArr_8.Text = "2.   Reconcile "
        Me.mnuGSTR2ereturnArr.SetIndex(Me._mnuGSTR2ereturnArr_9, CType(9, Short))
        Me._mnuGSTR2ereturnArr_9.Name = "_mnuGSTR2ereturnArr_9"
        Me._mnuGSTR2ereturnArr_9.Size = New System.Drawing.Size(336, 22)
        Me._mnuGSTR2ereturnArr_9.Tag = "SAVE"
        Me._mnuGSTR2ereturnArr_9.Text = "3.  e-Return Upload"
        Me.mnuGSTR2ereturnArr.SetIndex(Me._mnuGSTR2ereturnArr_10, CType(10, Short))
        Me._mnuGSTR2ereturnArr_10.Name = "_mnuGSTR2ereturnArr_10"
        Me._mnuGSTR2ereturnArr_10.Size = New System.Drawing.Size(336, 22)
        Me._mnuGSTR2ereturnArr_10.Tag = "SUBMIT"
        Me._mnuGSTR2ereturnArr_10.Text = "4.   Submit"
        Me.mnuGSTR2ereturnArr.SetIndex(Me._mnuGSTR2ereturnArr_11, CType(11, Short))
        Me._mnuGSTR2ereturnArr_11.Name = "_mnuGSTR2ereturnArr_11"
        Me._mnuGSTR2ereturnArr_11.Size = New System.Drawing.Size(336, 22)
        Me._mnuGSTR2ereturnArr_11.Tag = "FILE"
        Me._mnuGSTR2ereturnArr_11.Text = "5.   File"
        Me._mnuGSTR2ereturnArr_12.Name = "_mnuGSTR2ereturnArr_12"
        Me._mnuGSTR2ereturnArr_12.Size = New System.Drawing.Size(333, 6)
        Me._mnuGSTR2ereturnArr_12.Tag = "LINE1"
        Me.mnuGSTR2ereturnArr.SetIndex(Me._mnuGSTR2ereturnArr_13, CType(13, Short))
        Me._mnuGSTR2ereturnArr_13.Name = "_mnuGSTR2ereturnArr_13"
        Me._mnuGSTR2ereturnArr_13.Size = New System.Drawing.Size(336, 22)
        Me._mnuGSTR2ereturnArr_13.Tag = "PAPR_RTRN_FULL"
        Me._mnuGSTR2ereturnArr_13.Text = "&Paper return"
        Me.mnuGSTR2ereturnArr.SetIndex(Me._mnuGSTR2ereturnArr_14, CType(14, Short))
        Me._mnuGSTR2ereturnArr_14.Name = "_mnuGSTR2ereturnArr_14"
        Me._mnuGSTR2ereturnArr_14.Size = New System.Drawing.Size(336, 22)
        Me._mnuGSTR2ereturnArr_14.Tag = "PAPR_RTRN_CHANGS"
        Me._mnuGSTR2ereturnArr_14.Text = "&Paper Return - data to be uploaded"
        Me._mnuGSTR2ereturnArr_14.Visible = False
        Me.mnuGSTR2ereturnArr.SetIndex(Me._mnuGSTR2ereturnArr_15, CType(15, Short))
        Me._mnuGSTR2ereturnArr_15.Name = "_mnuGSTR2ereturnArr_15"
        Me._mnuGSTR2ereturnArr_15.Size = New System.Drawing.Size(336, 22)
        Me._mnuGSTR2ereturnArr_15.Tag = "GEN_SUM_SFTWARE"
        Me._mnuGSTR2ereturnArr_15.Text = "Summary"
        Me._mnuGSTR2ereturnArr_15.Visible = False
        Me._mnuGSTR2ereturnArr_16.Name = "_mnuGSTR2ereturnArr_16"
        Me._mnuGSTR2ereturnArr_16.Size = New System.Drawing.Size(333, 6)
        Me._mnuGSTR2ereturnArr_16.Tag = "LINE2"
        Me.mnuGSTR2ereturnArr.SetIndex(Me._mnuGSTR2ereturnArr_17, CType(17, Short))
        Me._mnuGSTR2ereturnArr_17.Name = "_mnuGSTR2ereturnArr_17"
        Me._mnuGSTR2ereturnArr_17.Size = New System.Drawing.Size(336, 22)
        Me._mnuGSTR2ereturnArr_17.Tag = "UPLD_STATS"
        Me._mnuGSTR2ereturnArr_17.Text = "Check e-return upload Status"
        Me.mnuGSTR2ereturnArr.SetIndex(Me._mnuGSTR2ereturnArr_18, CType(18, Short))
        Me._mnuGSTR2ereturnArr_18.Name = "_mnuGSTR2ereturnArr_18"
        Me._mnuGSTR2ereturnArr_18.Size = New System.Drawing.Size(336, 22)
        Me._mnuGSTR2ereturnArr_18.Tag = "COMPARE_SUM"
        Me._mnuGSTR2ereturnArr_18.Text = "e-Return summary - compared"
        Me._mnuGSTR2ereturnArr_18.Visible = False
        Me.mnuGSTR2ereturnArr.SetIndex(Me._mnuGSTR2ereturnArr_19, CType(19, Short))
        Me._mnuGSTR2ereturnArr_19.Name = "_mnuGSTR2ereturnArr_19"
        Me._mnuGSTR2ereturnArr_19.Size = New System.Drawing.Size(336, 22)
        Me._mnuGSTR2ereturnArr_19.Tag = "EDTSAVDRTN"
        Me._mnuGSTR2ereturnArr_19.Text = "Edit Saved return - Online"
        Me._mnusubGstForms_3.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnuGSTR3ereturnArr_0, Me._mnuGSTR3ereturnArr_1, Me._mnuGSTR3ereturnArr_2, Me._mnuGSTR3ereturnArr_3, Me._mnuGSTR3ereturnArr_4, Me._mnuGSTR3ereturnArr_5, Me._mnuGSTR3ereturnArr_6, Me._mnuGSTR3ereturnArr_7, Me._mnuGSTR3ereturnArr_8, Me._mnuGSTR3ereturnArr_9})
        Me.mnusubGstForms.SetIndex(Me._mnusubGstForms_3, CType(3, Short))
        Me._mnusubGstForms_3.Name = "_mnusubGstForms_3"
        Me._mnusubGstForms_3.Size = New System.Drawing.Size(305, 22)
        Me._mnusubGstForms_3.Tag = "GSTR3_ERET_WEB"
        Me._mnusubGstForms_3.Text = "GSTR-3"
        Me._mnusubGstForms_3.Visible = False
        Me.mnuGSTR3ereturnArr.SetIndex(Me._mnuGSTR3ereturnArr_0, CType(0, Short))
        Me._mnuGSTR3ereturnArr_0.Name = "_mnuGSTR3ereturnArr_0"
        Me._mnuGSTR3ereturnArr_0.Size = New System.Drawing.Size(213, 22)
        Me._mnuGSTR3ereturnArr_0.Tag = "GETDATA"
        Me._mnuGSTR3ereturnArr_0.Text = "1.   Get GSTR-3 data"
        Me.mnuGSTR3ereturnArr.SetIndex(Me._mnuGSTR3ereturnArr_1, CType(1, Short))
        Me._mnuGSTR3ereturnArr_1.Name = "_mnuGSTR3ereturnArr_1"
        Me._mnuGSTR3ereturnArr_1.Size = New System.Drawing.Size(213, 22)
        Me._mnuGSTR3ereturnArr_1.Tag = "LIA"
        Me._mnuGSTR3ereturnArr_1.Text = "2.   Submit Interest liability"
        Me.mnuGSTR3ereturnArr.SetIndex(Me._mnuGSTR3ereturnArr_2, CType(2, Short))
        Me._mnuGSTR3ereturnArr_2.Name = "_mnuGSTR3ereturnArr_2"
        Me._mnuGSTR3ereturnArr_2.Size = New System.Drawing.Size(213, 22)
        Me._mnuGSTR3ereturnArr_2.Tag = "PAYMENT"
        Me._mnuGSTR3ereturnArr_2.Text = "3.   e-Payment"
        Me.mnuGSTR3ereturnArr.SetIndex(Me._mnuGSTR3ereturnArr_3, CType(3, Short))
        Me._mnuGSTR3ereturnArr_3.Name = "_mnuGSTR3ereturnArr_3"
        Me._mnuGSTR3ereturnArr_3.Size = New System.Drawing.Size(213, 22)
        Me._mnuGSTR3ereturnArr_3.Tag = "GET_BALC"
        Me._mnuGSTR3ereturnArr_3.Text = "4.   Get balance of Tax/ITC"
        Me.mnuGSTR3ereturnArr.SetIndex(Me._mnuGSTR3ereturnArr_4, CType(4, Short))
        Me._mnuGSTR3ereturnArr_4.Name = "_mnuGSTR3ereturnArr_4"
        Me._mnuGSTR3ereturnArr_4.Size = New System.Drawing.Size(213, 22)
        Me._mnuGSTR3ereturnArr_4.Tag = "SETOFF"
        Me._mnuGSTR3ereturnArr_4.Text = "5.   Set-off Liability"
        Me.mnuGSTR3ereturnArr.SetIndex(Me._mnuGSTR3ereturnArr_5, CType(5, Short))
        Me._mnuGSTR3ereturnArr_5.Name = "_mnuGSTR3ereturnArr_5"
        Me._mnuGSTR3ereturnArr_5.Size = New System.Drawing.Size(213, 22)
        Me._mnuGSTR3ereturnArr_5.Tag = "GET_FILE"
        Me._mnuGSTR3ereturnArr_5.Text = "6.   Get GSTR-3 for Filing"
        Me.mnuGSTR3ereturnArr.SetIndex(Me._mnuGSTR3ereturnArr_6, CType(6, Short))
        Me._mnuGSTR3ereturnArr_6.Name = "_mnuGSTR3ereturnArr_6"
        Me._mnuGSTR3ereturnArr_6.Size = New System.Drawing.Size(213, 22)
        Me._mnuGSTR3ereturnArr_6.Tag = "FILE"
        Me._mnuGSTR3ereturnArr_6.Text = "7.   File"
        Me._mnuGSTR3ereturnArr_7.Name = "_mnuGSTR3ereturnArr_7"
        Me._mnuGSTR3ereturnArr_7.Size = New System.Drawing.Size(210, 6)
        Me._mnuGSTR3ereturnArr_7.Tag = "LINE1"
        Me.mnuGSTR3ereturnArr.SetIndex(Me._mnuGSTR3ereturnArr_8, CType(8, Short))
        Me._mnuGSTR3ereturnArr_8.Name = "_mnuGSTR3ereturnArr_8"
        Me._mnuGSTR3ereturnArr_8.Size = New System.Drawing.Size(213, 22)
        Me._mnuGSTR3ereturnArr_8.Tag = "REF"
        Me._mnuGSTR3ereturnArr_8.Text = "Submit Refund Claim"
        Me.mnuGSTR3ereturnArr.SetIndex(Me._mnuGSTR3ereturnArr_9, CType(9, Short))
        Me._mnuGSTR3ereturnArr_9.Name = "_mnuGSTR3ereturnArr_9"
        Me._mnuGSTR3ereturnArr_9.Size = New System.Drawing.Size(213, 22)
        Me._mnuGSTR3ereturnArr_9.Tag = "PAPR_RTRN_FULL"
        Me._mnuGSTR3ereturnArr_9.Text = "&Paper return"
        Me._mnusubGstForms_4.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnuGSTR4ereturnArr_0, Me._mnuGSTR4ereturnArr_1, Me._mnuGSTR4ereturnArr_2, Me._mnuGSTR4ereturnArr_3, Me._mnuGSTR4ereturnArr_4, Me._mnuGSTR4ereturnArr_5, Me._mnuGSTR4ereturnArr_6, Me._mnuGSTR4ereturnArr_7, Me._mnuGSTR4ereturnArr_8, Me._mnuGSTR4ereturnArr_9, Me._mnuGSTR4ereturnArr_10, Me._mnuGSTR4ereturnArr_11, Me._mnuGSTR4ereturnArr_12, Me._mnuGSTR4ereturnArr_13, Me._mnuGSTR4ereturnArr_14, Me._mnuGSTR4ereturnArr_15, Me._mnuGSTR4ereturnArr_16, Me._mnuGSTR4ereturnArr_17, Me._mnuGSTR4ereturnArr_18, Me._mnuGSTR4ereturnArr_19, Me._mnuGSTR4ereturnArr_20, Me._mnuGSTR4ereturnArr_21})
        Me.mnusubGstForms.SetIndex(Me._mnusubGstForms_4, CType(4, Short))
        Me._mnusubGstForms_4.Name = "_mnusubGstForms_4"
        Me._mnusubGstForms_4.Size = New System.Drawing.Size(305, 22)
        Me._mnusubGstForms_4.Tag = "GSTR4_ERET_WEB"
        Me._mnusubGstForms_4.Text = "GSTR-4"
        Me._mnusubGstForms_4.Visible = False
        Me.mnuGSTR4ereturnArr.SetIndex(Me._mnuGSTR4ereturnArr_0, CType(0, Short))
        Me._mnuGSTR4ereturnArr_0.Name = "_mnuGSTR4ereturnArr_0"
        Me._mnuGSTR4ereturnArr_0.Size = New System.Drawing.Size(318, 22)
        Me._mnuGSTR4ereturnArr_0.Tag = "SAVE"
        Me._mnuGSTR4ereturnArr_0.Text = "1.  e-Return Upload"
        Me.mnuGSTR4ereturnArr.SetIndex(Me._mnuGSTR4ereturnArr_1, CType(1, Short))
        Me._mnuGSTR4ereturnArr_1.Name = "_mnuGSTR4ereturnArr_1"
        Me._mnuGSTR4ereturnArr_1.Size = New System.Drawing.Size(318, 22)
        Me._mnuGSTR4ereturnArr_1.Tag = "SUBMIT"
        Me._mnuGSTR4ereturnArr_1.Text = "2.  Submit"
        Me.mnuGSTR4ereturnArr.SetIndex(Me._mnuGSTR4ereturnArr_2, CType(2, Short))
        Me._mnuGSTR4ereturnArr_2.Name = "_mnuGSTR4ereturnArr_2"
        Me._mnuGSTR4ereturnArr_2.Size = New System.Drawing.Size(318, 22)
        Me._mnuGSTR4ereturnArr_2.Tag = "LIA"
        Me._mnuGSTR4ereturnArr_2.Text = "Submit Interest liability"
        Me.mnuGSTR4ereturnArr.SetIndex(Me._mnuGSTR4ereturnArr_3, CType(3, Short))
        Me._mnuGSTR4ereturnArr_3.Name = "_mnuGSTR4ereturnArr_3"
        Me._mnuGSTR4ereturnArr_3.Size = New System.Drawing.Size(318, 22)
        Me._mnuGSTR4ereturnArr_3.Tag = "VIEW_PAY_AMT"
        Me._mnuGSTR4ereturnArr_3.Text = "2. View Amount payable"
        Me.mnuGSTR4ereturnArr.SetIndex(Me._mnuGSTR4ereturnArr_4, CType(4, Short))
        Me._mnuGSTR4ereturnArr_4.Name = "_mnuGSTR4ereturnArr_4"
        Me._mnuGSTR4ereturnArr_4.Size = New System.Drawing.Size(318, 22)
        Me._mnuGSTR4ereturnArr_4.Tag = "PAYMENT"
        Me._mnuGSTR4ereturnArr_4.Text = "3.  e-Payment"
        Me.mnuGSTR4ereturnArr.SetIndex(Me._mnuGSTR4ereturnArr_5, CType(5, Short))
        Me._mnuGSTR4ereturnArr_5.Name = "_mnuGSTR4ereturnArr_5"
        Me._mnuGSTR4ereturnArr_5.Size = New System.Drawing.Size(318, 22)
        Me._mnuGSTR4ereturnArr_5.Tag = "GET_BAL_OF_TAX"
        Me._mnuGSTR4ereturnArr_5.Text = "Get balance of Tax/ITC"
        Me.mnuGSTR4ereturnArr.SetIndex(Me._mnuGSTR4ereturnArr_6, CType(6, Short))
        Me._mnuGSTR4ereturnArr_6.Name = "_mnuGSTR4ereturnArr_6"
        Me._mnuGSTR4ereturnArr_6.Size = New System.Drawing.Size(318, 22)
        Me._mnuGSTR4ereturnArr_6.Tag = "OFFSET"
        Me._mnuGSTR4ereturnArr_6.Text = "Set-off Liability"
        Me.mnuGSTR4ereturnArr.SetIndex(Me._mnuGSTR4ereturnArr_7, CType(7, Short))
        Me._mnuGSTR4ereturnArr_7.Name = "_mnuGSTR4ereturnArr_7"
        Me._mnuGSTR4ereturnArr_7.Size = New System.Drawing.Size(318, 22)
        Me._mnuGSTR4ereturnArr_7.Tag = "GET_GSTR4"
        Me._mnuGSTR4ereturnArr_7.Text = "Get GSTR-4 for Filing"
        Me.mnuGSTR4ereturnArr.SetIndex(Me._mnuGSTR4ereturnArr_8, CType(8, Short))
        Me._mnuGSTR4ereturnArr_8.Name = "_mnuGSTR4ereturnArr_8"
        Me._mnuGSTR4ereturnArr_8.Size = New System.Drawing.Size(318, 22)
        Me._mnuGSTR4ereturnArr_8.Tag = "FILE"
    End Sub
#End Region

End Class
