Partial Class frmmain
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart6()
        Me.mnuOnlineChallan.Text = "e-Challans"
        Me.mnuOnlineChallanArray.SetIndex(Me._mnuOnlineChallanArray_0, CType(0, Short))
        Me._mnuOnlineChallanArray_0.Name = "_mnuOnlineChallanArray_0"
        Me._mnuOnlineChallanArray_0.Size = New System.Drawing.Size(267, 22)
        Me._mnuOnlineChallanArray_0.Tag = "E-ADVTAX"
        Me._mnuOnlineChallanArray_0.Text = "&Advance Tax"
        Me.mnuOnlineChallanArray.SetIndex(Me._mnuOnlineChallanArray_1, CType(1, Short))
        Me._mnuOnlineChallanArray_1.Name = "_mnuOnlineChallanArray_1"
        Me._mnuOnlineChallanArray_1.Size = New System.Drawing.Size(267, 22)
        Me._mnuOnlineChallanArray_1.Tag = "E-SELF-ASSTAX"
        Me._mnuOnlineChallanArray_1.Text = "&Self Assessment Tax"
        Me.mnuOnlineChallanArray.SetIndex(Me._mnuOnlineChallanArray_2, CType(2, Short))
        Me._mnuOnlineChallanArray_2.Name = "_mnuOnlineChallanArray_2"
        Me._mnuOnlineChallanArray_2.Size = New System.Drawing.Size(267, 22)
        Me._mnuOnlineChallanArray_2.Tag = "E-FBT-SELF-ASSTAX"
        Me._mnuOnlineChallanArray_2.Text = "FBT - Sel&f Assessment"
        Me.mnuOnlineChallanArray.SetIndex(Me._mnuOnlineChallanArray_3, CType(3, Short))
        Me._mnuOnlineChallanArray_3.Name = "_mnuOnlineChallanArray_3"
        Me._mnuOnlineChallanArray_3.Size = New System.Drawing.Size(267, 22)
        Me._mnuOnlineChallanArray_3.Tag = "E-DIVTAX"
        Me._mnuOnlineChallanArray_3.Text = "&Dividend Tax"
        Me.mnuOnlineChallanArray.SetIndex(Me._mnuOnlineChallanArray_4, CType(4, Short))
        Me._mnuOnlineChallanArray_4.Name = "_mnuOnlineChallanArray_4"
        Me._mnuOnlineChallanArray_4.Size = New System.Drawing.Size(267, 22)
        Me._mnuOnlineChallanArray_4.Tag = "E-REG-ASSTAX"
        Me._mnuOnlineChallanArray_4.Text = "&Regular Assessment Tax"
        Me.mnuOnlineChallanArray.SetIndex(Me._mnuOnlineChallanArray_5, CType(5, Short))
        Me._mnuOnlineChallanArray_5.Name = "_mnuOnlineChallanArray_5"
        Me._mnuOnlineChallanArray_5.Size = New System.Drawing.Size(267, 22)
        Me._mnuOnlineChallanArray_5.Tag = "E-WELTAX"
        Me._mnuOnlineChallanArray_5.Text = "&Wealth Tax"
        Me.mnuOnlineChallanArray.SetIndex(Me._mnuOnlineChallanArray_7, CType(7, Short))
        Me._mnuOnlineChallanArray_7.Name = "_mnuOnlineChallanArray_7"
        Me._mnuOnlineChallanArray_7.Size = New System.Drawing.Size(267, 22)
        Me._mnuOnlineChallanArray_7.Tag = "E-CHALLANCORRECTION"
        Me._mnuOnlineChallanArray_7.Text = "Challan Correction - Submit Request"
        Me._mnuOnlineChallanArray_7.Visible = False
        Me.mnuOnlineChallanArray.SetIndex(Me._mnuOnlineChallanArray_8, CType(8, Short))
        Me._mnuOnlineChallanArray_8.Name = "_mnuOnlineChallanArray_8"
        Me._mnuOnlineChallanArray_8.Size = New System.Drawing.Size(267, 22)
        Me._mnuOnlineChallanArray_8.Tag = "E-CHECKSTATUS"
        Me._mnuOnlineChallanArray_8.Text = "                                  - Check Status "
        Me._mnuOnlineChallanArray_8.Visible = False
        Me.mnuselfupline.Name = "mnuselfupline"
        Me.mnuselfupline.Size = New System.Drawing.Size(302, 6)
        Me.mnuform30.Name = "mnuform30"
        Me.mnuform30.Size = New System.Drawing.Size(305, 22)
        Me.mnuform30.Text = "&Form: 30"
        Me.mnuform10b.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuform10bPaperReturn, Me.mnuform10beReturn})
        Me.mnuform10b.Name = "mnuform10b"
        Me.mnuform10b.Size = New System.Drawing.Size(305, 22)
        Me.mnuform10b.Text = "           10&B"
        Me.mnuform10bPaperReturn.Name = "mnuform10bPaperReturn"
        Me.mnuform10bPaperReturn.Size = New System.Drawing.Size(145, 22)
        Me.mnuform10bPaperReturn.Text = "Paper Return "
        Me.mnuform10beReturn.Name = "mnuform10beReturn"
        Me.mnuform10beReturn.Size = New System.Drawing.Size(145, 22)
        Me.mnuform10beReturn.Text = "e-Return"
        Me.mnuform10bb.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuform10bbPaperReturn, Me.mnuform10bbeReturn})
        Me.mnuform10bb.Name = "mnuform10bb"
        Me.mnuform10bb.Size = New System.Drawing.Size(305, 22)
        Me.mnuform10bb.Text = "           10BB"
        Me.mnuform10bbPaperReturn.Name = "mnuform10bbPaperReturn"
        Me.mnuform10bbPaperReturn.Size = New System.Drawing.Size(142, 22)
        Me.mnuform10bbPaperReturn.Text = "Paper Return"
        Me.mnuform10bbeReturn.Name = "mnuform10bbeReturn"
        Me.mnuform10bbeReturn.Size = New System.Drawing.Size(142, 22)
        Me.mnuform10bbeReturn.Text = "e-Return"
        Me.mnuform10E.Name = "mnuform10E"
        Me.mnuform10E.Size = New System.Drawing.Size(305, 22)
        Me.mnuform10E.Text = "           1&0E"
        Me.mnuform16.Name = "mnuform16"
        Me.mnuform16.Size = New System.Drawing.Size(305, 22)
        Me.mnuform16.Text = "           16"
        Me.mnuform16aa.Name = "mnuform16aa"
        Me.mnuform16aa.Size = New System.Drawing.Size(305, 22)
        Me.mnuform16aa.Text = "           16&AA"
        Me.mnuform10IE.Enabled = False
        Me.mnuform10IE.Name = "mnuform10IE"
        Me.mnuform10IE.Size = New System.Drawing.Size(305, 22)
        Me.mnuform10IE.Text = "           10-IE"
        Me.mnuform10IE.Visible = False
        Me.mnuform29b.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuform29bcpaper, Me.mnuform29bcereturn})
        Me.mnuform29b.Name = "mnuform29b"
        Me.mnuform29b.Size = New System.Drawing.Size(305, 22)
        Me.mnuform29b.Text = "           29B"
        Me.mnuform29bcpaper.Name = "mnuform29bcpaper"
        Me.mnuform29bcpaper.Size = New System.Drawing.Size(145, 22)
        Me.mnuform29bcpaper.Text = "Paper Return "
        Me.mnuform29bcereturn.Name = "mnuform29bcereturn"
        Me.mnuform29bcereturn.Size = New System.Drawing.Size(145, 22)
        Me.mnuform29bcereturn.Text = "e-Return"
        Me.mnuformBA.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnuformBA_Wtx_0, Me._mnuformBA_Wtx_1})
        Me.mnuformBA.Name = "mnuformBA"
        Me.mnuformBA.Size = New System.Drawing.Size(305, 22)
        Me.mnuformBA.Text = "           B&A"
        Me.mnuformBA_Wtx.SetIndex(Me._mnuformBA_Wtx_0, CType(0, Short))
        Me._mnuformBA_Wtx_0.Name = "_mnuformBA_Wtx_0"
        Me._mnuformBA_Wtx_0.Size = New System.Drawing.Size(145, 22)
        Me._mnuformBA_Wtx_0.Tag = "PAPERRET"
        Me._mnuformBA_Wtx_0.Text = "Paper Return "
        Me.mnuformBA_Wtx.SetIndex(Me._mnuformBA_Wtx_1, CType(1, Short))
        Me._mnuformBA_Wtx_1.Name = "_mnuformBA_Wtx_1"
        Me._mnuformBA_Wtx_1.Size = New System.Drawing.Size(145, 22)
        Me._mnuformBA_Wtx_1.Tag = "ERETURN"
        Me._mnuformBA_Wtx_1.Text = "e-Return"
        Me._mnuformline_0.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnuForm3CEB_0, Me._mnuForm3CEB_1, Me._mnuForm3CEB_2})
        Me.mnuformline.SetIndex(Me._mnuformline_0, CType(0, Short))
        Me._mnuformline_0.Name = "_mnuformline_0"
        Me._mnuformline_0.Size = New System.Drawing.Size(305, 22)
        Me._mnuformline_0.Tag = "3CEB"
        Me._mnuformline_0.Text = "           3CEB"
        Me.mnuForm3CEB.SetIndex(Me._mnuForm3CEB_0, CType(0, Short))
        Me._mnuForm3CEB_0.Name = "_mnuForm3CEB_0"
        Me._mnuForm3CEB_0.Size = New System.Drawing.Size(139, 22)
        Me._mnuForm3CEB_0.Tag = "3CEB_DATA_ENTRY"
        Me._mnuForm3CEB_0.Text = "Data entry"
        Me.mnuForm3CEB.SetIndex(Me._mnuForm3CEB_1, CType(1, Short))
        Me._mnuForm3CEB_1.Name = "_mnuForm3CEB_1"
        Me._mnuForm3CEB_1.Size = New System.Drawing.Size(139, 22)
        Me._mnuForm3CEB_1.Tag = "3CEB_PAPERRET"
        Me._mnuForm3CEB_1.Text = "Paper return"
        Me.mnuForm3CEB.SetIndex(Me._mnuForm3CEB_2, CType(2, Short))
        Me._mnuForm3CEB_2.Name = "_mnuForm3CEB_2"
        Me._mnuForm3CEB_2.Size = New System.Drawing.Size(139, 22)
        Me._mnuForm3CEB_2.Tag = "3CEB_ERETURN"
        Me._mnuForm3CEB_2.Text = " e-Return"
        Me._mnuformline_1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnu_form61_array_0, Me._mnu_form61_array_1, Me._mnu_form61_array_2})
        Me.mnuformline.SetIndex(Me._mnuformline_1, CType(1, Short))
        Me._mnuformline_1.Name = "_mnuformline_1"
        Me._mnuformline_1.Size = New System.Drawing.Size(305, 22)
        Me._mnuformline_1.Tag = "61A"
        Me._mnuformline_1.Text = "           61/61A"
        Me.mnu_form61_array.SetIndex(Me._mnu_form61_array_0, CType(0, Short))
        Me._mnu_form61_array_0.Name = "_mnu_form61_array_0"
        Me._mnu_form61_array_0.Size = New System.Drawing.Size(116, 22)
        Me._mnu_form61_array_0.Tag = "LOGIN"
        Me._mnu_form61_array_0.Text = "Login"
        Me.mnu_form61_array.SetIndex(Me._mnu_form61_array_1, CType(1, Short))
        Me._mnu_form61_array_1.Name = "_mnu_form61_array_1"
        Me._mnu_form61_array_1.Size = New System.Drawing.Size(116, 22)
        Me._mnu_form61_array_1.Tag = "REGISTER"
        Me._mnu_form61_array_1.Text = "Register"
        Me.mnu_form61_array.SetIndex(Me._mnu_form61_array_2, CType(2, Short))
        Me._mnu_form61_array_2.Name = "_mnu_form61_array_2"
        Me._mnu_form61_array_2.Size = New System.Drawing.Size(116, 22)
        Me._mnu_form61_array_2.Tag = "HELP"
        Me._mnu_form61_array_2.Text = "Help"
        Me._mnuformline_2.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnuOtherFormsOnline_0, Me._mnuOtherFormsOnline_7, Me._mnuOtherFormsOnline_1, Me._mnuOtherFormsOnline_6, Me._mnuOtherFormsOnline_2, Me._mnuOtherFormsOnline_3, Me._mnuOtherFormsOnline_4, Me._mnuOtherFormsOnline_5})
        Me.mnuformline.SetIndex(Me._mnuformline_2, CType(2, Short))
        Me._mnuformline_2.Name = "_mnuformline_2"
        Me._mnuformline_2.Size = New System.Drawing.Size(305, 22)
        Me._mnuformline_2.Tag = "OTHER_FORM_ONLINE"
        Me._mnuformline_2.Text = "           Other Forms - Online"
        Me.mnuOtherFormsOnline.SetIndex(Me._mnuOtherFormsOnline_0, CType(0, Short))
        Me._mnuOtherFormsOnline_0.Name = "_mnuOtherFormsOnline_0"
        Me._mnuOtherFormsOnline_0.Size = New System.Drawing.Size(140, 22)
        Me._mnuOtherFormsOnline_0.Tag = "FORM9A"
        Me._mnuOtherFormsOnline_0.Text = "9A"
        Me.mnuOtherFormsOnline.SetIndex(Me._mnuOtherFormsOnline_7, CType(7, Short))
        Me._mnuOtherFormsOnline_7.Name = "_mnuOtherFormsOnline_7"
        Me._mnuOtherFormsOnline_7.Size = New System.Drawing.Size(140, 22)
        Me._mnuOtherFormsOnline_7.Tag = "FORM10"
        Me._mnuOtherFormsOnline_7.Text = "10"
        Me.mnuOtherFormsOnline.SetIndex(Me._mnuOtherFormsOnline_1, CType(1, Short))
        Me._mnuOtherFormsOnline_1.Name = "_mnuOtherFormsOnline_1"
        Me._mnuOtherFormsOnline_1.Size = New System.Drawing.Size(140, 22)
        Me._mnuOtherFormsOnline_1.Tag = "FORM10E"
        Me._mnuOtherFormsOnline_1.Text = "10E"
        Me._mnuOtherFormsOnline_6.Name = "_mnuOtherFormsOnline_6"
        Me._mnuOtherFormsOnline_6.Size = New System.Drawing.Size(140, 22)
        Me._mnuOtherFormsOnline_6.Tag = "FORM10BA"
        Me._mnuOtherFormsOnline_6.Text = "10BA"
        Me._mnuOtherFormsOnline_6.Visible = False
        Me.mnuOtherFormsOnline.SetIndex(Me._mnuOtherFormsOnline_2, CType(2, Short))
        Me._mnuOtherFormsOnline_2.Name = "_mnuOtherFormsOnline_2"
        Me._mnuOtherFormsOnline_2.Size = New System.Drawing.Size(140, 22)
        Me._mnuOtherFormsOnline_2.Tag = "FORM10BD"
        Me._mnuOtherFormsOnline_2.Text = "10BD"
        Me._mnuOtherFormsOnline_2.Visible = False
        Me.mnuOtherFormsOnline.SetIndex(Me._mnuOtherFormsOnline_3, CType(3, Short))
        Me._mnuOtherFormsOnline_3.Name = "_mnuOtherFormsOnline_3"
        Me._mnuOtherFormsOnline_3.Size = New System.Drawing.Size(140, 22)
        Me._mnuOtherFormsOnline_3.Tag = "FORM15CA"
        Me._mnuOtherFormsOnline_3.Text = "15CA"
        Me.mnuOtherFormsOnline.SetIndex(Me._mnuOtherFormsOnline_4, CType(4, Short))
        Me._mnuOtherFormsOnline_4.Name = "_mnuOtherFormsOnline_4"
        Me._mnuOtherFormsOnline_4.Size = New System.Drawing.Size(140, 22)
        Me._mnuOtherFormsOnline_4.Tag = "FORM_67"
        Me._mnuOtherFormsOnline_4.Text = "67"
        Me.mnuOtherFormsOnline.SetIndex(Me._mnuOtherFormsOnline_5, CType(5, Short))
        Me._mnuOtherFormsOnline_5.Name = "_mnuOtherFormsOnline_5"
        Me._mnuOtherFormsOnline_5.Size = New System.Drawing.Size(140, 22)
        Me._mnuOtherFormsOnline_5.Tag = "OTHER_ONLINE_FORMS"
        Me._mnuOtherFormsOnline_5.Text = "Other Forms"
        Me._mnuformline_3.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnuOtherFormsDept_0, Me._mnuOtherFormsDept_1})
        Me.mnuformline.SetIndex(Me._mnuformline_3, CType(3, Short))
        Me._mnuformline_3.Name = "_mnuformline_3"
        Me._mnuformline_3.Size = New System.Drawing.Size(305, 22)
        Me._mnuformline_3.Tag = "OTHER_FORM_DEPT"
        Me._mnuformline_3.Text = "           Other Forms - Dept.Utility"
        Me.mnuOtherFormsDept.SetIndex(Me._mnuOtherFormsDept_0, CType(0, Short))
        Me._mnuOtherFormsDept_0.Name = "_mnuOtherFormsDept_0"
        Me._mnuOtherFormsDept_0.Size = New System.Drawing.Size(102, 22)
        Me._mnuOtherFormsDept_0.Tag = "DEPT_FORM15CA"
        Me._mnuOtherFormsDept_0.Text = "15CA"
        Me.mnuOtherFormsDept.SetIndex(Me._mnuOtherFormsDept_1, CType(1, Short))
        Me._mnuOtherFormsDept_1.Name = "_mnuOtherFormsDept_1"
        Me._mnuOtherFormsDept_1.Size = New System.Drawing.Size(102, 22)
        Me._mnuOtherFormsDept_1.Tag = "DEPT_FORM15CB"
        Me._mnuOtherFormsDept_1.Text = "15CB"
        Me._mnuformline_4.Name = "_mnuformline_4"
        Me._mnuformline_4.Size = New System.Drawing.Size(302, 6)
        Me.mnuWarnings.Name = "mnuWarnings"
        Me.mnuWarnings.Size = New System.Drawing.Size(305, 22)
        Me.mnuWarnings.Text = "Show Deleted Warnings"
        Me.mnublkforms.Name = "mnublkforms"
        Me.mnublkforms.Size = New System.Drawing.Size(305, 22)
        Me.mnublkforms.Text = "&Blank Forms"
        Me.mnuItrInstructions.Name = "mnuItrInstructions"
        Me.mnuItrInstructions.Size = New System.Drawing.Size(305, 22)
        Me.mnuItrInstructions.Text = "&ITR Instructions"
        Me.mnuGStRinstructions.Name = "mnuGStRinstructions"
        Me.mnuGStRinstructions.Size = New System.Drawing.Size(305, 22)
        Me.mnuGStRinstructions.Tag = "GSTRINSTRUCTIONS"
        Me.mnuGStRinstructions.Text = "GSTR Instructions"
        Me.mnuGStRinstructions.Visible = False
        Me.del.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.dl, Me._mnuexpndCollapse_0, Me._mnuexpndCollapse_1, Me._mnuexpndCollapse_2})
        Me.del.Name = "del"
        Me.del.Size = New System.Drawing.Size(36, 18)
        Me.del.Text = "Del"
        Me.del.Visible = False
        Me.dl.Name = "dl"
        Me.dl.Size = New System.Drawing.Size(145, 22)
        Me.dl.Text = "&Delete source"
        Me.mnuexpndCollapse.SetIndex(Me._mnuexpndCollapse_0, CType(0, Short))
        Me._mnuexpndCollapse_0.Name = "_mnuexpndCollapse_0"
        Me._mnuexpndCollapse_0.Size = New System.Drawing.Size(145, 22)
        Me._mnuexpndCollapse_0.Tag = "EXPAND_COLLAPSE"
        Me._mnuexpndCollapse_0.Text = "&Expand"
        Me.mnuexpndCollapse.SetIndex(Me._mnuexpndCollapse_1, CType(1, Short))
        Me._mnuexpndCollapse_1.Name = "_mnuexpndCollapse_1"
        Me._mnuexpndCollapse_1.Size = New System.Drawing.Size(145, 22)
        Me._mnuexpndCollapse_1.Tag = "EXPANDALL"
        Me._mnuexpndCollapse_1.Text = "E&xpand all"
        Me.mnuexpndCollapse.SetIndex(Me._mnuexpndCollapse_2, CType(2, Short))
        Me._mnuexpndCollapse_2.Name = "_mnuexpndCollapse_2"
        Me._mnuexpndCollapse_2.Size = New System.Drawing.Size(145, 22)
        Me._mnuexpndCollapse_2.Tag = "COLLAPSEALL"
        Me._mnuexpndCollapse_2.Text = "&Collapse all"
        Me.mnuOther.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuOpenpath, Me.mnucpy, Me.mnupst, Me.mnu_convert_input, Me.mnu_convert_output})
        Me.mnuOther.Enabled = False
        Me.mnuOther.Name = "mnuOther"
        Me.mnuOther.Size = New System.Drawing.Size(71, 18)
        Me.mnuOther.Text = "Clipboard"
        Me.mnuOther.Visible = False
        Me.mnuOpenpath.Name = "mnuOpenpath"
        Me.mnuOpenpath.Size = New System.Drawing.Size(169, 22)
        Me.mnuOpenpath.Text = "Open File/Folder"
        Me.mnucpy.Enabled = False
        Me.mnucpy.Name = "mnucpy"
        Me.mnucpy.Size = New System.Drawing.Size(169, 22)
        Me.mnucpy.Text = "Copy"
        Me.mnupst.Enabled = False
        Me.mnupst.Name = "mnupst"
        Me.mnupst.Size = New System.Drawing.Size(169, 22)
        Me.mnupst.Text = "Paste"
        Me.mnu_convert_input.Name = "mnu_convert_input"
        Me.mnu_convert_input.Size = New System.Drawing.Size(169, 22)
        Me.mnu_convert_input.Text = "Convert to input"
        Me.mnu_convert_output.Name = "mnu_convert_output"
        Me.mnu_convert_output.Size = New System.Drawing.Size(169, 22)
        Me.mnu_convert_output.Text = "Convert to output"
        Me.mnurightclick.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnurcinsert, Me.mnurcdelete, Me.mnusepbar, Me.mnurccut, Me.mnurccopy, Me.mnurcpaste})
        Me.mnurightclick.Enabled = False
        Me.mnurightclick.Name = "mnurightclick"
        Me.mnurightclick.Size = New System.Drawing.Size(102, 18)
        Me.mnurightclick.Text = "Rightclickmenu"
        Me.mnurightclick.Visible = False
        Me.mnurcinsert.Name = "mnurcinsert"
        Me.mnurcinsert.Size = New System.Drawing.Size(107, 22)
        Me.mnurcinsert.Text = "&Insert"
        Me.mnurcdelete.Name = "mnurcdelete"
        Me.mnurcdelete.Size = New System.Drawing.Size(107, 22)
        Me.mnurcdelete.Text = "&Delete"
        Me.mnusepbar.Name = "mnusepbar"
        Me.mnusepbar.Size = New System.Drawing.Size(104, 6)
        Me.mnurccut.Name = "mnurccut"
        Me.mnurccut.Size = New System.Drawing.Size(107, 22)
        Me.mnurccut.Text = "C&ut"
        Me.mnurccopy.Name = "mnurccopy"
        Me.mnurccopy.Size = New System.Drawing.Size(107, 22)
        Me.mnurccopy.Text = "&Copy"
        Me.mnurcpaste.Name = "mnurcpaste"
        Me.mnurcpaste.Size = New System.Drawing.Size(107, 22)
        Me.mnurcpaste.Text = "&Paste"
        Me.mnuconeversion.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnucon_input, Me.mnucon_output})
        Me.mnuconeversion.Name = "mnuconeversion"
        Me.mnuconeversion.Size = New System.Drawing.Size(88, 18)
        Me.mnuconeversion.Text = "input_output"
        Me.mnuconeversion.Visible = False
        Me.mnucon_input.Name = "mnucon_input"
        Me.mnucon_input.Size = New System.Drawing.Size(153, 22)
        Me.mnucon_input.Text = "convert input"
        Me.mnucon_input.Visible = False
        Me.mnucon_output.Name = "mnucon_output"
        Me.mnucon_output.Size = New System.Drawing.Size(153, 22)
        Me.mnucon_output.Text = "convert output"
        Me.mnuTbEret.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuheadingtoolbarbutton, Me.mnutoolbarbuttonline, Me._mnuTBItr1_0, Me._mnuTBItr1_1, Me._mnuTBItr1_2, Me._mnuTBItr1_3, Me._mnuTBItr1_4, Me._mnuTBItr1_5, Me._mnuTBItr1_6, Me._mnuTBItr1_7, Me._mnuTBItr1_8, Me._mnuTBItr1_9, Me._mnuTBItr1_10, Me._mnuTBItr1_11})
        Me.mnuTbEret.Name = "mnuTbEret"
        Me.mnuTbEret.Size = New System.Drawing.Size(78, 18)
        Me.mnuTbEret.Text = "ToolBarEret"
        Me.mnuTbEret.Visible = False
        Me.mnuheadingtoolbarbutton.Name = "mnuheadingtoolbarbutton"
        Me.mnuheadingtoolbarbutton.Size = New System.Drawing.Size(169, 22)
        Me.mnuheadingtoolbarbutton.Text = "Data Entry - ITRs"
        Me.mnutoolbarbuttonline.Name = "mnutoolbarbuttonline"
        Me.mnutoolbarbuttonline.Size = New System.Drawing.Size(166, 6)
        Me.mnuTBItr1.SetIndex(Me._mnuTBItr1_0, CType(0, Short))
        Me._mnuTBItr1_0.Name = "_mnuTBItr1_0"
        Me._mnuTBItr1_0.Size = New System.Drawing.Size(169, 22)
        Me._mnuTBItr1_0.Text = "1 - filled"
        Me.mnuTBItr1.SetIndex(Me._mnuTBItr1_1, CType(1, Short))
        Me._mnuTBItr1_1.Name = "_mnuTBItr1_1"
        Me._mnuTBItr1_1.Size = New System.Drawing.Size(169, 22)
        Me._mnuTBItr1_1.Text = "1 - recommended"
        Me.mnuTBItr1.SetIndex(Me._mnuTBItr1_2, CType(2, Short))
        Me._mnuTBItr1_2.Name = "_mnuTBItr1_2"
        Me._mnuTBItr1_2.Size = New System.Drawing.Size(169, 22)
        Me._mnuTBItr1_2.Tag = "1"
        Me._mnuTBItr1_2.Text = "1"
        Me.mnuTBItr1.SetIndex(Me._mnuTBItr1_3, CType(3, Short))
        Me._mnuTBItr1_3.Name = "_mnuTBItr1_3"
        Me._mnuTBItr1_3.Size = New System.Drawing.Size(169, 22)
        Me._mnuTBItr1_3.Tag = "2A"
        Me._mnuTBItr1_3.Text = "2A"
        Me.mnuTBItr1.SetIndex(Me._mnuTBItr1_4, CType(4, Short))
        Me._mnuTBItr1_4.Name = "_mnuTBItr1_4"
        Me._mnuTBItr1_4.Size = New System.Drawing.Size(169, 22)
        Me._mnuTBItr1_4.Tag = "2"
        Me._mnuTBItr1_4.Text = "2"
        Me.mnuTBItr1.SetIndex(Me._mnuTBItr1_5, CType(5, Short))
        Me._mnuTBItr1_5.Name = "_mnuTBItr1_5"
        Me._mnuTBItr1_5.Size = New System.Drawing.Size(169, 22)
        Me._mnuTBItr1_5.Tag = "3"
        Me._mnuTBItr1_5.Text = "3"
        Me.mnuTBItr1.SetIndex(Me._mnuTBItr1_6, CType(6, Short))
        Me._mnuTBItr1_6.Name = "_mnuTBItr1_6"
        Me._mnuTBItr1_6.Size = New System.Drawing.Size(169, 22)
        Me._mnuTBItr1_6.Tag = "4S"
        Me._mnuTBItr1_6.Text = "4S ( Sugam )"
        Me.mnuTBItr1.SetIndex(Me._mnuTBItr1_7, CType(7, Short))
        Me._mnuTBItr1_7.Name = "_mnuTBItr1_7"
        Me._mnuTBItr1_7.Size = New System.Drawing.Size(169, 22)
        Me._mnuTBItr1_7.Tag = "4"
        Me._mnuTBItr1_7.Text = "4"
        Me.mnuTBItr1.SetIndex(Me._mnuTBItr1_8, CType(8, Short))
        Me._mnuTBItr1_8.Name = "_mnuTBItr1_8"
        Me._mnuTBItr1_8.Size = New System.Drawing.Size(169, 22)
        Me._mnuTBItr1_8.Tag = "5"
        Me._mnuTBItr1_8.Text = "5"
        Me.mnuTBItr1.SetIndex(Me._mnuTBItr1_9, CType(9, Short))
        Me._mnuTBItr1_9.Name = "_mnuTBItr1_9"
        Me._mnuTBItr1_9.Size = New System.Drawing.Size(169, 22)
        Me._mnuTBItr1_9.Tag = "6"
        Me._mnuTBItr1_9.Text = "6"
        Me.mnuTBItr1.SetIndex(Me._mnuTBItr1_10, CType(10, Short))
        Me._mnuTBItr1_10.Name = "_mnuTBItr1_10"
        Me._mnuTBItr1_10.Size = New System.Drawing.Size(169, 22)
        Me._mnuTBItr1_10.Tag = "7"
        Me._mnuTBItr1_10.Text = "7"
        Me.mnuTBItr1.SetIndex(Me._mnuTBItr1_11, CType(11, Short))
        Me._mnuTBItr1_11.Name = "_mnuTBItr1_11"
        Me._mnuTBItr1_11.Size = New System.Drawing.Size(169, 22)
        Me._mnuTBItr1_11.Tag = "8"
        Me._mnuTBItr1_11.Text = "8"
        Me.mnuTrialBalanceMain.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnuTrialBalanceMainSub_0, Me._mnuTrialBalanceMainSub_1})
        Me.mnuTrialBalanceMain.Name = "mnuTrialBalanceMain"
        Me.mnuTrialBalanceMain.Size = New System.Drawing.Size(84, 18)
        Me.mnuTrialBalanceMain.Text = "Trial Balance"
        Me.mnuTrialBalanceMain.Visible = False
        Me.mnuTrialBalanceMainSub.SetIndex(Me._mnuTrialBalanceMainSub_0, CType(0, Short))
        Me._mnuTrialBalanceMainSub_0.Name = "_mnuTrialBalanceMainSub_0"
        Me._mnuTrialBalanceMainSub_0.Size = New System.Drawing.Size(165, 22)
        Me._mnuTrialBalanceMainSub_0.Text = "Import from Tally"
        Me.mnuTrialBalanceMainSub.SetIndex(Me._mnuTrialBalanceMainSub_1, CType(1, Short))
        Me._mnuTrialBalanceMainSub_1.Name = "_mnuTrialBalanceMainSub_1"
        Me._mnuTrialBalanceMainSub_1.Size = New System.Drawing.Size(165, 22)
        Me._mnuTrialBalanceMainSub_1.Text = "Manual Entry"
        Me.mnumiscmain.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnumiscsub_0, Me._mnumiscsub_1, Me._mnumiscsubs_2})
        Me.mnumiscmain.Name = "mnumiscmain"
        Me.mnumiscmain.Size = New System.Drawing.Size(44, 18)
        Me.mnumiscmain.Text = "Misc"
        Me.mnumiscmain.Visible = False
        Me.mnumiscsub.SetIndex(Me._mnumiscsub_0, CType(0, Short))
        Me._mnumiscsub_0.Name = "_mnumiscsub_0"
        Me._mnumiscsub_0.Size = New System.Drawing.Size(156, 22)
        Me._mnumiscsub_0.Tag = "WEALTHTAX"
        Me._mnumiscsub_0.Text = "Wealth Tax"
        Me.mnumiscsub.SetIndex(Me._mnumiscsub_1, CType(1, Short))
        Me._mnumiscsub_1.Name = "_mnumiscsub_1"
        Me._mnumiscsub_1.Size = New System.Drawing.Size(156, 22)
        Me._mnumiscsub_1.Tag = "CREATEBILLS"
        Me._mnumiscsub_1.Text = "Create Bill"
        Me._mnumiscsubs_2.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnuSrvcTxPop_0, Me._mnuSrvcTxPop_1, Me._mnuSrvcTxPop_2, Me._mnuSrvcTxPop_3, Me._mnuSrvcTxPop_4, Me._mnuSrvcTxPop_5, Me._mnuSrvcTxPop_6, Me._mnuSrvcTxPop_7, Me._mnuSrvcTxPop_8, Me._mnuSrvcTxPop_9})
        Me.mnumiscsubs.SetIndex(Me._mnumiscsubs_2, CType(2, Short))
        Me._mnumiscsubs_2.Name = "_mnumiscsubs_2"
        Me._mnumiscsubs_2.Size = New System.Drawing.Size(156, 22)
        Me._mnumiscsubs_2.Tag = "SERVICETAX"
        Me._mnumiscsubs_2.Text = "Service-ta&x tool"
        Me._mnumiscsubs_2.Visible = False
        Me.mnuSrvcTxPop.SetIndex(Me._mnuSrvcTxPop_0, CType(0, Short))
        Me._mnuSrvcTxPop_0.Name = "_mnuSrvcTxPop_0"
        Me._mnuSrvcTxPop_0.Size = New System.Drawing.Size(212, 22)
        Me._mnuSrvcTxPop_0.Tag = "DATAENTRY"
        Me._mnuSrvcTxPop_0.Text = "&Data Entry - Create New "
        Me.mnuSrvcTxPop.SetIndex(Me._mnuSrvcTxPop_1, CType(1, Short))
        Me._mnuSrvcTxPop_1.Name = "_mnuSrvcTxPop_1"
        Me._mnuSrvcTxPop_1.Size = New System.Drawing.Size(212, 22)
        Me._mnuSrvcTxPop_1.Tag = "OPENEXISTING"
        Me._mnuSrvcTxPop_1.Text = "                   - &Open existing"
        Me.mnuSrvcTxPop.SetIndex(Me._mnuSrvcTxPop_2, CType(2, Short))
        Me._mnuSrvcTxPop_2.Name = "_mnuSrvcTxPop_2"
        Me._mnuSrvcTxPop_2.Size = New System.Drawing.Size(212, 22)
        Me._mnuSrvcTxPop_2.Tag = "GENERETURN"
        Me._mnuSrvcTxPop_2.Text = "&Generate e-return"
        Me.mnuSrvcTxPop.SetIndex(Me._mnuSrvcTxPop_3, CType(3, Short))
        Me._mnuSrvcTxPop_3.Name = "_mnuSrvcTxPop_3"
        Me._mnuSrvcTxPop_3.Size = New System.Drawing.Size(212, 22)
        Me._mnuSrvcTxPop_3.Tag = "GENPAPERRETURN"
        Me._mnuSrvcTxPop_3.Text = "Generate &paper return"
        Me.mnuSrvcTxPop.SetIndex(Me._mnuSrvcTxPop_4, CType(4, Short))
        Me._mnuSrvcTxPop_4.Name = "_mnuSrvcTxPop_4"
        Me._mnuSrvcTxPop_4.Size = New System.Drawing.Size(212, 22)
        Me._mnuSrvcTxPop_4.Tag = "VIEWERETURN"
        Me._mnuSrvcTxPop_4.Text = "&View e-returns"
        Me.mnuSrvcTxPop.SetIndex(Me._mnuSrvcTxPop_5, CType(5, Short))
        Me._mnuSrvcTxPop_5.Name = "_mnuSrvcTxPop_5"
        Me._mnuSrvcTxPop_5.Size = New System.Drawing.Size(212, 22)
        Me._mnuSrvcTxPop_5.Tag = "ECHALLAN"
        Me._mnuSrvcTxPop_5.Text = "e-Challan"
        Me.mnuSrvcTxPop.SetIndex(Me._mnuSrvcTxPop_6, CType(6, Short))
        Me._mnuSrvcTxPop_6.Name = "_mnuSrvcTxPop_6"
        Me._mnuSrvcTxPop_6.Size = New System.Drawing.Size(212, 22)
        Me._mnuSrvcTxPop_6.Tag = "EXPORT_PW"
        Me._mnuSrvcTxPop_6.Text = "&Export Password"
        Me.mnuSrvcTxPop.SetIndex(Me._mnuSrvcTxPop_7, CType(7, Short))
        Me._mnuSrvcTxPop_7.Name = "_mnuSrvcTxPop_7"
        Me._mnuSrvcTxPop_7.Size = New System.Drawing.Size(212, 22)
        Me._mnuSrvcTxPop_7.Tag = "UPLOADERETURN"
        Me._mnuSrvcTxPop_7.Text = "&Login for e-filing"
        Me.mnuSrvcTxPop.SetIndex(Me._mnuSrvcTxPop_8, CType(8, Short))
        Me._mnuSrvcTxPop_8.Name = "_mnuSrvcTxPop_8"
        Me._mnuSrvcTxPop_8.Size = New System.Drawing.Size(212, 22)
        Me._mnuSrvcTxPop_8.Tag = "HELP"
        Me._mnuSrvcTxPop_8.Text = "&Help"
        Me._mnuSrvcTxPop_8.Visible = False
        Me.mnuSrvcTxPop.SetIndex(Me._mnuSrvcTxPop_9, CType(9, Short))
        Me._mnuSrvcTxPop_9.Name = "_mnuSrvcTxPop_9"
        Me._mnuSrvcTxPop_9.Size = New System.Drawing.Size(212, 22)
        Me._mnuSrvcTxPop_9.Text = "HASH CHECK"
        Me._mnuSrvcTxPop_9.Visible = False
        Me.mnurightclick_ereturn.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnurightclick_copy})
        Me.mnurightclick_ereturn.Enabled = False
        Me.mnurightclick_ereturn.Name = "mnurightclick_ereturn"
        Me.mnurightclick_ereturn.Size = New System.Drawing.Size(163, 18)
        Me.mnurightclick_ereturn.Text = "Rightclickmenu_ererturnerr"
        Me.mnurightclick_ereturn.Visible = False
        Me.mnurightclick_copy.Name = "mnurightclick_copy"
        Me.mnurightclick_copy.Size = New System.Drawing.Size(102, 22)
        Me.mnurightclick_copy.Text = "&Copy"
        Me._mnuGST_RETURN_0.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnusubGSTPapertrn_0, Me._mnusubGSTPapertrn_1, Me._mnusubGSTPapertrn_2, Me._mnusubGSTPapertrn_3, Me._mnusubGSTPapertrn_4, Me._mnusubGSTPapertrn_5, Me._mnusubGSTPapertrn_6, Me._mnusubGSTPapertrn_7, Me._mnusubGSTPapertrn_8, Me._mnusubGSTPapertrn_9, Me._mnusubGSTPapertrn_10, Me._mnusubGSTPapertrn_11, Me._mnusubGSTPapertrn_12, Me._mnusubGSTPapertrn_13, Me._mnusubGSTPapertrn_14, Me._mnusubGSTPapertrn_15, Me._mnusubGSTPapertrn_16, Me._mnusubGSTPapertrn_17, Me._mnusubGSTPapertrn_18, Me._mnusubGSTPapertrn_19})
        Me.mnuGST_RETURN.SetIndex(Me._mnuGST_RETURN_0, CType(0, Short))
        Me._mnuGST_RETURN_0.Name = "_mnuGST_RETURN_0"
        Me._mnuGST_RETURN_0.Size = New System.Drawing.Size(113, 18)
        Me._mnuGST_RETURN_0.Tag = "GST_PAPER_RTRN"
        Me._mnuGST_RETURN_0.Text = "GST_PAPERReturn"
        Me._mnuGST_RETURN_0.Visible = False
        Me.mnusubGSTPapertrn.SetIndex(Me._mnusubGSTPapertrn_0, CType(0, Short))
        Me._mnusubGSTPapertrn_0.Name = "_mnusubGSTPapertrn_0"
        Me._mnusubGSTPapertrn_0.Size = New System.Drawing.Size(248, 22)
        Me._mnusubGSTPapertrn_0.Tag = "GSTR1_FULL"
        Me._mnusubGSTPapertrn_0.Text = "GSTR-1"
        Me.mnusubGSTPapertrn.SetIndex(Me._mnusubGSTPapertrn_1, CType(1, Short))
        Me._mnusubGSTPapertrn_1.Name = "_mnusubGSTPapertrn_1"
        Me._mnusubGSTPapertrn_1.Size = New System.Drawing.Size(248, 22)
        Me._mnusubGSTPapertrn_1.Tag = "GSTR1_CHNGS"
        Me._mnusubGSTPapertrn_1.Text = "GSTR-1 - data to be uploaded"
        Me._mnusubGSTPapertrn_1.Visible = False
        Me._mnusubGSTPapertrn_2.Name = "_mnusubGSTPapertrn_2"
        Me._mnusubGSTPapertrn_2.Size = New System.Drawing.Size(245, 6)
        Me._mnusubGSTPapertrn_2.Tag = "LINE1"
        Me._mnusubGSTPapertrn_2.Visible = False
        Me.mnusubGSTPapertrn.SetIndex(Me._mnusubGSTPapertrn_3, CType(3, Short))
        Me._mnusubGSTPapertrn_3.Name = "_mnusubGSTPapertrn_3"
        Me._mnusubGSTPapertrn_3.Size = New System.Drawing.Size(248, 22)
        Me._mnusubGSTPapertrn_3.Tag = "GSTR2_FULL"
        Me._mnusubGSTPapertrn_3.Text = "GSTR-2/2A"
        Me._mnusubGSTPapertrn_3.Visible = False
        Me.mnusubGSTPapertrn.SetIndex(Me._mnusubGSTPapertrn_4, CType(4, Short))
        Me._mnusubGSTPapertrn_4.Name = "_mnusubGSTPapertrn_4"
        Me._mnusubGSTPapertrn_4.Size = New System.Drawing.Size(248, 22)
        Me._mnusubGSTPapertrn_4.Tag = "GSTR2_CHNGS"
        Me._mnusubGSTPapertrn_4.Text = "GSTR-2/2A - data to be uploaded"
        Me._mnusubGSTPapertrn_4.Visible = False
        Me._mnusubGSTPapertrn_5.Name = "_mnusubGSTPapertrn_5"
        Me._mnusubGSTPapertrn_5.Size = New System.Drawing.Size(245, 6)
        Me._mnusubGSTPapertrn_5.Tag = "LINE2"
        Me._mnusubGSTPapertrn_5.Visible = False
        Me.mnusubGSTPapertrn.SetIndex(Me._mnusubGSTPapertrn_6, CType(6, Short))
        Me._mnusubGSTPapertrn_6.Name = "_mnusubGSTPapertrn_6"
        Me._mnusubGSTPapertrn_6.Size = New System.Drawing.Size(248, 22)
        Me._mnusubGSTPapertrn_6.Tag = "GSTR3_FULL"
        Me._mnusubGSTPapertrn_6.Text = "GSTR-3"
        Me._mnusubGSTPapertrn_6.Visible = False
        Me.mnusubGSTPapertrn.SetIndex(Me._mnusubGSTPapertrn_7, CType(7, Short))
        Me._mnusubGSTPapertrn_7.Name = "_mnusubGSTPapertrn_7"
        Me._mnusubGSTPapertrn_7.Size = New System.Drawing.Size(248, 22)
        Me._mnusubGSTPapertrn_7.Tag = "GSTR4_FULL"
        Me._mnusubGSTPapertrn_7.Text = "GSTR-4"
        Me._mnusubGSTPapertrn_7.Visible = False
        Me.mnusubGSTPapertrn.SetIndex(Me._mnusubGSTPapertrn_8, CType(8, Short))
        Me._mnusubGSTPapertrn_8.Name = "_mnusubGSTPapertrn_8"
        Me._mnusubGSTPapertrn_8.Size = New System.Drawing.Size(248, 22)
        Me._mnusubGSTPapertrn_8.Tag = "GSTR5_FULL"
        Me._mnusubGSTPapertrn_8.Text = "GSTR-5"
        Me._mnusubGSTPapertrn_8.Visible = False
        Me.mnusubGSTPapertrn.SetIndex(Me._mnusubGSTPapertrn_9, CType(9, Short))
        Me._mnusubGSTPapertrn_9.Name = "_mnusubGSTPapertrn_9"
        Me._mnusubGSTPapertrn_9.Size = New System.Drawing.Size(248, 22)
        Me._mnusubGSTPapertrn_9.Tag = "GSTR6_FULL"
        Me._mnusubGSTPapertrn_9.Text = "GSTR-6"
        Me._mnusubGSTPapertrn_9.Visible = False
        Me.mnusubGSTPapertrn.SetIndex(Me._mnusubGSTPapertrn_10, CType(10, Short))
        Me._mnusubGSTPapertrn_10.Name = "_mnusubGSTPapertrn_10"
        Me._mnusubGSTPapertrn_10.Size = New System.Drawing.Size(248, 22)
        Me._mnusubGSTPapertrn_10.Tag = "GSTR7_FULL"
        Me._mnusubGSTPapertrn_10.Text = "GSTR-7"
        Me.mnusubGSTPapertrn.SetIndex(Me._mnusubGSTPapertrn_11, CType(11, Short))
        Me._mnusubGSTPapertrn_11.Name = "_mnusubGSTPapertrn_11"
        Me._mnusubGSTPapertrn_11.Size = New System.Drawing.Size(248, 22)
        Me._mnusubGSTPapertrn_11.Tag = "GSTR3B_FULL"
        Me._mnusubGSTPapertrn_11.Text = "GSTR-3B"
        Me._mnusubGSTPapertrn_11.Visible = False
        Me.mnusubGSTPapertrn.SetIndex(Me._mnusubGSTPapertrn_12, CType(12, Short))
        Me._mnusubGSTPapertrn_12.Name = "_mnusubGSTPapertrn_12"
        Me._mnusubGSTPapertrn_12.Size = New System.Drawing.Size(248, 22)
        Me._mnusubGSTPapertrn_12.Tag = "GSTR9A"
        Me._mnusubGSTPapertrn_12.Text = "GSTR-9A"
        Me._mnusubGSTPapertrn_12.Visible = False
        Me.mnusubGSTPapertrn.SetIndex(Me._mnusubGSTPapertrn_13, CType(13, Short))
        Me._mnusubGSTPapertrn_13.Name = "_mnusubGSTPapertrn_13"
        Me._mnusubGSTPapertrn_13.Size = New System.Drawing.Size(248, 22)
        Me._mnusubGSTPapertrn_13.Tag = "GSTR9_FULL"
        Me._mnusubGSTPapertrn_13.Text = "GSTR-9"
        Me._mnusubGSTPapertrn_13.Visible = False
        Me.mnusubGSTPapertrn.SetIndex(Me._mnusubGSTPapertrn_14, CType(14, Short))
        Me._mnusubGSTPapertrn_14.Name = "_mnusubGSTPapertrn_14"
        Me._mnusubGSTPapertrn_14.Size = New System.Drawing.Size(248, 22)
        Me._mnusubGSTPapertrn_14.Tag = "GSTR9C_FULL"
        Me._mnusubGSTPapertrn_14.Text = "GSTR-9C"
        Me.mnusubGSTPapertrn.SetIndex(Me._mnusubGSTPapertrn_15, CType(15, Short))
        Me._mnusubGSTPapertrn_15.Name = "_mnusubGSTPapertrn_15"
        Me._mnusubGSTPapertrn_15.Size = New System.Drawing.Size(248, 22)
        Me._mnusubGSTPapertrn_15.Tag = "GSTRCMP_FULL1"
        Me._mnusubGSTPapertrn_15.Text = "GST CMP-08     - Quarter1"
        Me._mnusubGSTPapertrn_15.Visible = False
        Me.mnusubGSTPapertrn.SetIndex(Me._mnusubGSTPapertrn_16, CType(16, Short))
        Me._mnusubGSTPapertrn_16.Name = "_mnusubGSTPapertrn_16"
        Me._mnusubGSTPapertrn_16.Size = New System.Drawing.Size(248, 22)
        Me._mnusubGSTPapertrn_16.Tag = "GSTRCMP_FULL2"
        Me._mnusubGSTPapertrn_16.Text = "                            - Quarter2"
        Me._mnusubGSTPapertrn_16.Visible = False
        Me.mnusubGSTPapertrn.SetIndex(Me._mnusubGSTPapertrn_17, CType(17, Short))
        Me._mnusubGSTPapertrn_17.Name = "_mnusubGSTPapertrn_17"
        Me._mnusubGSTPapertrn_17.Size = New System.Drawing.Size(248, 22)
        Me._mnusubGSTPapertrn_17.Tag = "GSTRCMP_FULL3"
        Me._mnusubGSTPapertrn_17.Text = "                            - Quarter3"
        Me._mnusubGSTPapertrn_17.Visible = False
        Me.mnusubGSTPapertrn.SetIndex(Me._mnusubGSTPapertrn_18, CType(18, Short))
        Me._mnusubGSTPapertrn_18.Name = "_mnusubGSTPapertrn_18"
        Me._mnusubGSTPapertrn_18.Size = New System.Drawing.Size(248, 22)
        Me._mnusubGSTPapertrn_18.Tag = "GSTRCMP_FULL4"
        Me._mnusubGSTPapertrn_18.Text = "                            - Quarter4"
        Me._mnusubGSTPapertrn_18.Visible = False
        Me.mnusubGSTPapertrn.SetIndex(Me._mnusubGSTPapertrn_19, CType(19, Short))
        Me._mnusubGSTPapertrn_19.Name = "_mnusubGSTPapertrn_19"
        Me._mnusubGSTPapertrn_19.Size = New System.Drawing.Size(248, 22)
        Me._mnusubGSTPapertrn_19.Tag = "GSTR4ANNUAL_FULL"
        Me._mnusubGSTPapertrn_19.Text = "GSTR-4 Annual"
        Me._mnuGST_RETURN_1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnusubGSTErtrn_0, Me._mnusubGSTErtrn_1, Me._mnusubGSTErtrn_2, Me._mnusubGSTErtrn_3, Me._mnusubGSTErtrn_4, Me._mnusubGSTErtrn_5, Me._mnusubGSTErtrn_6, Me._mnusubGSTErtrn_7, Me._mnusubGSTErtrn_8, Me._mnusubGSTErtrn_9, Me._mnusubGSTErtrn_10, Me._mnusubGSTErtrn_11, Me._mnusubGSTErtrn_12, Me._mnusubGSTErtrn_13, Me._mnusubGSTErtrn_14, Me._mnusubGSTErtrn_15, Me._mnusubGSTErtrn_16})
        Me.mnuGST_RETURN.SetIndex(Me._mnuGST_RETURN_1, CType(1, Short))
        Me._mnuGST_RETURN_1.Name = "_mnuGST_RETURN_1"
        Me._mnuGST_RETURN_1.Size = New System.Drawing.Size(85, 18)
        Me._mnuGST_RETURN_1.Tag = "GST_ERTN"
        Me._mnuGST_RETURN_1.Text = "GST_EReturn"
        Me._mnuGST_RETURN_1.Visible = False
        Me.mnusubGSTErtrn.SetIndex(Me._mnusubGSTErtrn_0, CType(0, Short))
        Me._mnusubGSTErtrn_0.Name = "_mnusubGSTErtrn_0"
        Me._mnusubGSTErtrn_0.Size = New System.Drawing.Size(212, 22)
        Me._mnusubGSTErtrn_0.Tag = "GSTR1"
        Me._mnusubGSTErtrn_0.Text = "GSTR-1"
        Me.mnusubGSTErtrn.SetIndex(Me._mnusubGSTErtrn_1, CType(1, Short))
        Me._mnusubGSTErtrn_1.Name = "_mnusubGSTErtrn_1"
        Me._mnusubGSTErtrn_1.Size = New System.Drawing.Size(212, 22)
        Me._mnusubGSTErtrn_1.Tag = "GSTR1A"
        Me._mnusubGSTErtrn_1.Text = "GSTR-1A"
        Me.mnusubGSTErtrn.SetIndex(Me._mnusubGSTErtrn_2, CType(2, Short))
        Me._mnusubGSTErtrn_2.Name = "_mnusubGSTErtrn_2"
        Me._mnusubGSTErtrn_2.Size = New System.Drawing.Size(212, 22)
        Me._mnusubGSTErtrn_2.Tag = "GSTR2"
        Me._mnusubGSTErtrn_2.Text = "GSTR-2/2A"
        Me._mnusubGSTErtrn_2.Visible = False
        Me.mnusubGSTErtrn.SetIndex(Me._mnusubGSTErtrn_3, CType(3, Short))
        Me._mnusubGSTErtrn_3.Name = "_mnusubGSTErtrn_3"
        Me._mnusubGSTErtrn_3.Size = New System.Drawing.Size(212, 22)
        Me._mnusubGSTErtrn_3.Tag = "GSTR3"
        Me._mnusubGSTErtrn_3.Text = "GSTR-3"
        Me._mnusubGSTErtrn_3.Visible = False
        Me.mnusubGSTErtrn.SetIndex(Me._mnusubGSTErtrn_4, CType(4, Short))
        Me._mnusubGSTErtrn_4.Name = "_mnusubGSTErtrn_4"
        Me._mnusubGSTErtrn_4.Size = New System.Drawing.Size(212, 22)
        Me._mnusubGSTErtrn_4.Tag = "GSTR4"
        Me._mnusubGSTErtrn_4.Text = "GSTR-4"
        Me._mnusubGSTErtrn_4.Visible = False
        Me.mnusubGSTErtrn.SetIndex(Me._mnusubGSTErtrn_5, CType(5, Short))
        Me._mnusubGSTErtrn_5.Name = "_mnusubGSTErtrn_5"
        Me._mnusubGSTErtrn_5.Size = New System.Drawing.Size(212, 22)
        Me._mnusubGSTErtrn_5.Tag = "GSTR5"
        Me._mnusubGSTErtrn_5.Text = "GSTR-5"
        Me._mnusubGSTErtrn_5.Visible = False
        Me.mnusubGSTErtrn.SetIndex(Me._mnusubGSTErtrn_6, CType(6, Short))
        Me._mnusubGSTErtrn_6.Name = "_mnusubGSTErtrn_6"
        Me._mnusubGSTErtrn_6.Size = New System.Drawing.Size(212, 22)
        Me._mnusubGSTErtrn_6.Tag = "GSTR6"
        Me._mnusubGSTErtrn_6.Text = "GSTR-6"
        Me._mnusubGSTErtrn_6.Visible = False
        Me.mnusubGSTErtrn.SetIndex(Me._mnusubGSTErtrn_7, CType(7, Short))
        Me._mnusubGSTErtrn_7.Name = "_mnusubGSTErtrn_7"
        Me._mnusubGSTErtrn_7.Size = New System.Drawing.Size(212, 22)
        Me._mnusubGSTErtrn_7.Tag = "GSTR7"
        Me._mnusubGSTErtrn_7.Text = "GSTR-7"
        Me.mnusubGSTErtrn.SetIndex(Me._mnusubGSTErtrn_8, CType(8, Short))
        Me._mnusubGSTErtrn_8.Name = "_mnusubGSTErtrn_8"
        Me._mnusubGSTErtrn_8.Size = New System.Drawing.Size(212, 22)
        Me._mnusubGSTErtrn_8.Tag = "GSTR3B"
        Me._mnusubGSTErtrn_8.Text = "GSTR-3B"
        Me._mnusubGSTErtrn_8.Visible = False
        Me.mnusubGSTErtrn.SetIndex(Me._mnusubGSTErtrn_9, CType(9, Short))
        Me._mnusubGSTErtrn_9.Name = "_mnusubGSTErtrn_9"
        Me._mnusubGSTErtrn_9.Size = New System.Drawing.Size(212, 22)
        Me._mnusubGSTErtrn_9.Tag = "GSTR9A"
        Me._mnusubGSTErtrn_9.Text = "GSTR-9A"
        Me._mnusubGSTErtrn_9.Visible = False
        Me.mnusubGSTErtrn.SetIndex(Me._mnusubGSTErtrn_10, CType(10, Short))
        Me._mnusubGSTErtrn_10.Name = "_mnusubGSTErtrn_10"
        Me._mnusubGSTErtrn_10.Size = New System.Drawing.Size(212, 22)
        Me._mnusubGSTErtrn_10.Tag = "GSTR9"
        Me._mnusubGSTErtrn_10.Text = "GSTR-9"
        Me._mnusubGSTErtrn_10.Visible = False
        Me.mnusubGSTErtrn.SetIndex(Me._mnusubGSTErtrn_11, CType(11, Short))
        Me._mnusubGSTErtrn_11.Name = "_mnusubGSTErtrn_11"
        Me._mnusubGSTErtrn_11.Size = New System.Drawing.Size(212, 22)
        Me._mnusubGSTErtrn_11.Tag = "GSTR9C"
        Me._mnusubGSTErtrn_11.Text = "GSTR-9C"
        Me.mnusubGSTErtrn.SetIndex(Me._mnusubGSTErtrn_12, CType(12, Short))
        Me._mnusubGSTErtrn_12.Name = "_mnusubGSTErtrn_12"
        Me._mnusubGSTErtrn_12.Size = New System.Drawing.Size(212, 22)
        Me._mnusubGSTErtrn_12.Tag = "GSTRCMP1"
        Me._mnusubGSTErtrn_12.Text = "GST CMP-08     - Quarter1"
        Me._mnusubGSTErtrn_12.Visible = False
        Me.mnusubGSTErtrn.SetIndex(Me._mnusubGSTErtrn_13, CType(13, Short))
        Me._mnusubGSTErtrn_13.Name = "_mnusubGSTErtrn_13"
        Me._mnusubGSTErtrn_13.Size = New System.Drawing.Size(212, 22)
        Me._mnusubGSTErtrn_13.Tag = "GSTRCMP2"
        Me._mnusubGSTErtrn_13.Text = "                            - Quarter2"
        Me._mnusubGSTErtrn_13.Visible = False
        Me.mnusubGSTErtrn.SetIndex(Me._mnusubGSTErtrn_14, CType(14, Short))
        Me._mnusubGSTErtrn_14.Name = "_mnusubGSTErtrn_14"
        Me._mnusubGSTErtrn_14.Size = New System.Drawing.Size(212, 22)
        Me._mnusubGSTErtrn_14.Tag = "GSTRCMP3"
        Me._mnusubGSTErtrn_14.Text = "                            - Quarter3"
        Me._mnusubGSTErtrn_14.Visible = False
        Me.mnusubGSTErtrn.SetIndex(Me._mnusubGSTErtrn_15, CType(15, Short))
        Me._mnusubGSTErtrn_15.Name = "_mnusubGSTErtrn_15"
        Me._mnusubGSTErtrn_15.Size = New System.Drawing.Size(212, 22)

    End Sub

End Class
