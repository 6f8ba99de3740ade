' Runs the one-time setup of the frmfbt form when it is first shown. Icons are loaded from files
' under curdir1 into picture boxes and toolbar buttons. The main grid msfg1 is then sized from the
' assessment year and the count of sub-window columns. After that, menus, toolbar items and
' options are shown or hidden in two branches: one for GST_Software, and one for the other
' products chosen by special_sw_name. IsfrmfbtLoad limits the work to one pass. no_rwcl_chg is
' raised to 1 while the grid is set up, and it is cleared again either after the grid cursor is
' placed or in the error handler.
Partial Class frmfbt
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	Public Sub form_load_manual()
		' Any runtime error jumps to ErrHandler, so every setup step after the failing line is
		' skipped for this call.
		On Error GoTo ErrHandler
		' The form name is registered before the load guard, so it happens on every call,
		' including calls that return straight away.
		set_loadedformslist(Me.Name)
		
		' Every later call exits here once the flag is 1. The flag is set before any setup work,
		' so it stays 1 even if the setup below fails partway.
		If IsfrmfbtLoad = 1 Then Exit Sub
		
		IsfrmfbtLoad = 1
		
		Me.txtsearchDate.AutoSize = False
		Dim i As Integer, img As Image, sender As Object, Arr() As String
		' The supplier type comes from row 7, column 19 of frmmain.msfg1, trimmed and uppercased.
		' It is compared against fixed uppercase names in the GST branch.
		Dim str_Suppliertype As String = UCase(Trim(frmmain.msfg1.TextMatrix(7, 19)))
		
		Me.txtsearchfor.AutoSize = False
		Me.txtIgn.AutoSize = False
		Me.txtdummy.AutoSize = False
		Me.txtinput.AutoSize = False
		' Arr gets indexes 0 to 25 and is handed to FileReadWrite when the GST due-dates file is
		' read.
		ReDim Arr(25)
		
		frmfbtActivated = 0
		Toolbar3.BringToFront()
		' This stays 1 while the grid is laid out and is set back to 0 once the cursor sits at
		' cell 0,0.
		no_rwcl_chg = 1
		
		Me.Tag = special_sw_name
		' The form Tag carries the product code from special_sw_name, and strFormTag keeps a copy
		' of it.
		strFormTag = Me.Tag
		MainCaption = MDIItax.Text
		
		cmdcls.BackgroundImage = ImageFromFile(curdir1 & "\icons\x.ico")
		cmdcloseframe.BackgroundImage = ImageFromFile(curdir1 & "\icons\x.ico")
		cmdminimize.BackgroundImage = ImageFromFile(curdir1 & "\icons\minimize.ico")
		Pic_QM.Image = ImageFromFile(curdir1 & "\Icons\Callback_subtable.ico")
		ImgPrint.Image = ImageFromFile(curdir1 & "\Icons\PRINT_SubTable.bmp")
		Cmdbck2XML.Image = ImageFromFile(curdir1 & "\Icons\assinfo2.bmp")
		Pic_Note.Image = ImageFromFile(curdir1 & "\Icons\vbInformation_Note.ico")
		ImgRedo.Image = ImageFromFile(curdir1 & "\Icons\Redo_Disabled.ico")
		ImgUndo.Image = ImageFromFile(curdir1 & "\Icons\Undo_Disabled.ico")
		
		CHKListbox = New Dictionary(Of String, String)
		CHKListbox.Clear()
		
		Toolbar1.Items(toolbar_index(Toolbar1, "SAVE")).Image = ImageFromFile(curdir1 & "\Icons\SAVE.ico")
		' Only the GSTANNUAL product gets the GST summary icon on EXPORT; every other product
		' shows the Excel icon.
		If special_sw_name = "GSTANNUAL" Then Toolbar1.Items(toolbar_index(Toolbar1, "EXPORT")).Image = ImageFromFile(curdir1 & "\Icons\GST_SUM.ico") Else Toolbar1.Items(toolbar_index(Toolbar1, "EXPORT")).Image = ImageFromFile(curdir1 & "\Icons\Excel.ico")
		Toolbar1.Items(toolbar_index(Toolbar1, "PRINT")).Image = ImageFromFile(curdir1 & "\Icons\PRINT.ico")
		Toolbar1.Items(toolbar_index(Toolbar1, "HOME")).Image = ImageFromFile(curdir1 & "\Icons\Home.ico")
		Toolbar1.Items(toolbar_index(Toolbar1, "PAPER")).Image = ImageFromFile(curdir1 & "\Icons\paper.ico")
		Toolbar1.Items(toolbar_index(Toolbar1, "UNDO")).Image = ImageFromFile(curdir1 & "\Icons\UNDO.ico")
		Toolbar1.Items(toolbar_index(Toolbar1, "REDO")).Image = ImageFromFile(curdir1 & "\Icons\REDO.ico")
		
		Toolbar1.Items(toolbar_index(Toolbar1, "CALLMANAGER")).Image = ImageFromFile(curdir1 & "\Icons\callback.ico")
		Toolbar1.Items(toolbar_index(Toolbar1, "ERETURN")).Image = ImageFromFile(curdir1 & "\Icons\xml.ico")
		
		Toolbar1.Items(toolbar_index(Toolbar1, "NEW")).Image = ImageFromFile(curdir1 & "\Icons\NEW.ico")
		Toolbar1.Items(toolbar_index(Toolbar1, "OPEN")).Image = ImageFromFile(curdir1 & "\Icons\OPEN.ico")
		Toolbar1.Items(toolbar_index(Toolbar1, "HELPFAQ")).Image = ImageFromFile(curdir1 & "\Icons\Help_New.ico")
		Toolbar1.Items(toolbar_index(Toolbar1, "TALLYIMPORT")).Image = ImageFromFile(curdir1 & "\Icons\tally.ico")
		
		Toolbar2.Items(0).Image = ImageFromFile(curdir1 & "\Icons\File.ico")
		Toolbar2.Items(1).Image = ImageFromFile(curdir1 & "\Icons\View.ico")
		Toolbar2.Items(2).Image = ImageFromFile(curdir1 & "\Icons\Tools.ico")
		Toolbar2.Items(3).Image = ImageFromFile(curdir1 & "\Icons\Forms.ico")
		Toolbar2.Items(4).Image = ImageFromFile(curdir1 & "\Icons\Online.ico")
		Toolbar2.Items(5).Image = ImageFromFile(curdir1 & "\Icons\Helpnew.ico")
		Toolbar2.Items(6).Image = ImageFromFile(curdir1 & "\Icons\law.ico")
		Toolbar4.Items(toolbar_index(Toolbar4, "IT")).Image = ImageFromFile(curdir1 & "\Icons\it.ico")
		Toolbar4.Items(toolbar_index(Toolbar4, "ITR")).Image = ImageFromFile(curdir1 & "\Icons\itr.ico")
		
		' The OI icon replaces the 3CD icon when the ITRwithout3CD setting, trimmed, equals YES in
		' any letter case.
		If UCase(Trim(GetCurSetting(frmmain.MsfgInter(0), "ITRwithout3CD", 0, False, "", False))) = "YES" Then
			Toolbar4.Items(toolbar_index(Toolbar4, "3CD")).Image = ImageFromFile(curdir1 & "\Icons\OI.ico")
		Else
			Toolbar4.Items(toolbar_index(Toolbar4, "3CD")).Image = ImageFromFile(curdir1 & "\Icons\3cd.ico")
		End If
		Toolbar4.Items(toolbar_index(Toolbar4, "TB")).Image = ImageFromFile(curdir1 & "\Icons\TB.ico")
		Toolbar4.Items(toolbar_index(Toolbar4, "PL")).Image = ImageFromFile(curdir1 & "\Icons\PL.ico")
		Toolbar4.Items(toolbar_index(Toolbar4, "BS")).Image = ImageFromFile(curdir1 & "\Icons\BS.ico")
		
		' Both helpers run only after all toolbar images are assigned, and they receive the form
		' itself.
		toolbarvisible_fbt(Me)
		Icon_Visible(Me)
		
		img = Nothing
		Toolbar3.Items(0).Image = ImageFromFile(curdir1 & "\Icons\assinfo.ico")
		
		ClearUndoGrid(Me, False, Nothing)
		optindustry.ForeColor = ColorTranslator.FromOle(colorsubHeading)
		optconsolidated.ForeColor = ColorTranslator.FromOle(colorsubHeading)
		Me.cmdTooltip.BackColor = ColorTranslator.FromOle(form2dcolorin)
		
		picok.BackgroundImageLayout = ImageLayout.None
		picok.BackgroundImage = ImageFromFile(curdir1 & "\icons\ok.ico")
		picdelete.Image = ImageFromFile(curdir1 & "\icons\DelSubWin.ico")
		picLeftedge.Image = ImageFromFile(curdir1 & "\icons\leftedge.bmp")
		picRightedge.Image = ImageFromFile(curdir1 & "\icons\rightedge.bmp")
		Picexit.Image = ImageFromFile(curdir1 & "\icons\x.ico")
		picEreturn.Image = ImageFromFile(curdir1 & "\Icons\xml.ico")
		PicJson.Image = ImageFromFile(curdir1 & "\Icons\json.bmp")
		picExcelImport.Image = ImageFromFile(curdir1 & "\Icons\Excel.ico")
		
		Pic_Name.Image = ImageFromFile(curdir1 & "\Icons\SupName.ico")
		picfilter.Image = ImageFromFile(curdir1 & "\Icons\filter.bmp")
		cmdTooltip.Image = ImageFromFile(curdir1 & "\Icons\Help.ico")
		piccomnHelp_Reconcile.Image = ImageFromFile(curdir1 & "\Icons\Help.ico")
		picRecosileHelp.Image = ImageFromFile(curdir1 & "\Icons\Help.ico")
		
		subwindowcreatedflag = False
		dataentered = False
		dataenteredinchildgrid = False
		scrolltype = ""
		' For years from 2015, up to 5 sub-window columns gives a fixed 35 columns; 8 columns
		' gives 36 + 3 = 39. Before 2015 the count is 35 + (columns - 3), so 5 columns gives 37
		' and fewer than 3 gives under 35.
		If ay_First_part >= 2015 And totalsubwindowcolumns <= 5 Then
			msfg1.Cols = 35
		ElseIf ay_First_part >= 2015 And totalsubwindowcolumns > 5 Then
			msfg1.Cols = 36 + (totalsubwindowcolumns - 5)
		Else
			msfg1.Cols = 35 + (totalsubwindowcolumns - 3)
		End If
		' Index -1 is set first, then column 0 is given 250, so column 0 keeps its own width.
		msfg1.ColWidth(-1) = 0
		msfg1.ColWidth(0) = 250
		' Only columns past the fifth get a visible width. With 8 sub-window columns, indexes 36,
		' 37 and 38 get 1150 and both scroll bars are enabled.
		If totalsubwindowcolumns > 5 Then
			For i = 1 To (totalsubwindowcolumns - 5)
				msfg1.ColWidth(35 + i) = 1150
			Next i
			msfg1.ScrollBars = wingridCAERPV1.ScrollBarsSettings.flexScrollBarBoth
		End If
		' The grid position is captured only if none is stored yet, in the form
		' LeftCol!TopRow^Row~Col. For example, LeftCol 2, TopRow 1, Row 3 and Col 4 give
		' "2!1^3~4".
		If lfcoltoprow = "" Then lfcoltoprow = CStr(msfg1.LeftCol) & "!" & CStr(msfg1.TopRow) & "^" & CStr(msfg1.Row) & "~" & CStr(msfg1.Col)
		
		' GST products get grey grid backgrounds, with the grid lines drawn in the same colour as
		' the control background, plus next and previous sub-table pictures.
		If GST_Software = 1 Then
			msfg_fbt.BackColorBkg = ColorTranslator.FromOle(RGB(183, 183, 183))
			msfg1.BackColorBkg = ColorTranslator.FromOle(RGB(183, 183, 183))
			
			msfg1.CtlBackColor = ColorTranslator.FromOle(RGB(210, 210, 210))
			msfg_fbt.CtlBackColor = ColorTranslator.FromOle(RGB(210, 210, 210))
			msfg1.GridColor = ColorTranslator.FromOle(RGB(210, 210, 210))
			msfg_fbt.GridColor = ColorTranslator.FromOle(RGB(210, 210, 210))
			
			LoadPictureToPicturebox(picNext, curdir1 & "\icons\NextSubtbl.bmp")
			LoadPictureToPicturebox(picPrev, curdir1 & "\icons\PrevSubtbl.bmp")
		End If
		
		
		msfg1.Row = 0: msfg1.Col = 0
		' Setting the fore colour of cell 0,0 to the control back colour makes any text in that
		' cell blend into the background.
		msfg1.CellForeColor = msfg1.CtlBackColor
		
		no_rwcl_chg = 0
		mnuITR8details.Visible = False
		mnuITR8show.Visible = False
		mnuITR8xml.Visible = False
		' A comma is added in front of str_forms so the first entry can match too. "8,12,"
		' matches, but "12,8" has no trailing comma and does not.
		If InStr(1, "," & str_forms, ",8,") > 0 Then
			mnuITR8details.Visible = True
			mnuITR8show.Visible = True
			mnuITR8xml.Visible = True
			
		End If
		' GST branch: the industry and consolidated options and the print controls are hidden, and
		' the GST menus are turned on.
		If GST_Software = 1 Then
			optindustry.Visible = False
			optconsolidated.Visible = False
			Toolbar1.Items(toolbar_index(Toolbar1, "PRINT")).Visible = False
			mnuexprtonlydata.Visible = True
			ImgPrint.Visible = False
			Fraerr.Visible = False
			editinofc_fra_pos()
			' A value of 1 fills the error grid from msfgxml. A value of 16 fills it from
			' msfgWarning, hides CmderrValid and relabels the caption as Warning. Any other value
			' leaves the grid unfilled.
			If xml_err_view = 1 Then
				fill_xml_error_grid(msfgxmlerr, frmmain.msfgxml, CmderrValid)
			ElseIf xml_err_view = 16 Then
				fill_xml_error_grid(msfgxmlerr, frmmain.msfgWarning, CmderrValid)
				CmderrValid.Visible = False
				Lblerr.Text = Replace(Lblerr.Text, "Error", "Warning")
			End If
			
			' The GST due dates are read from GSTdueDates.txt into MSFGWEBDT, with Arr used as the
			' working buffer.
			FileReadWrite(curdir1 & "\Miscdb\GSTdueDates.txt", True, 25, "", "RA", Arr, "", MSFGWEBDT, "", "", False, False, "frmfbt_Form_Load", False, Nothing)
			GST_E_retrnnPaprRetrnVisblty(True, Me)
			mnuGSTtables(menu_index(mnuGSTtables, "GST_MASTER")).Visible = True
			mnuGSTtables(menu_index(mnuGSTtables, "GST_CLIENTINFO")).Visible = True
			mnuGSTtables(menu_index(mnuGSTtables, "GST_HSN")).Visible = True
			mnuGSTtables(menu_index(mnuGSTtables, "GST_FEB")).Visible = True
			MDIItax.mnusubviews(menu_index(MDIItax.mnusubviews, "ASSESSEE")).Enabled = True
			MDIItax.mnusubviews(menu_index(MDIItax.mnusubviews, "COMP")).Enabled = False
			MDIItax.mnusubtools(menu_index(MDIItax.mnusubtools, "FIND_TEXT")).Enabled = True
			frmmain.mnuexporttoexcelsave.Visible = False
			MDIItax.mnusubviews(menu_index(MDIItax.mnusubviews, "SHORTC")).Visible = False
			Recentmenuvisibility(False)
			frmmain.mnusubfile(menu_index(frmmain.mnusubfile, "FILESAVEAS")).Visible = False 'SaveAs
			frmmain._mnusubfile_6.Visible = False 'close
			frmmain.mnusubGstForms(menu_index(frmmain.mnusubGstForms, "GSTR1E_ERET_WEB")).Visible = False
			' The filter criteria list is emptied and then refilled with twelve comparison names
			' in a fixed order, so any code that uses item positions depends on this order.
			cmbCriter.Items.Clear()
			cmbCriter.ResetText()
			cmbCriter.Items.Add("Equals")
			cmbCriter.Items.Add("Does Not Equal")
			cmbCriter.Items.Add("Contains")
			cmbCriter.Items.Add("Does Not Contain")
			cmbCriter.Items.Add("Begins With")
			cmbCriter.Items.Add("Does Not Begin With")
			cmbCriter.Items.Add("Less Than Or Equal To")
			cmbCriter.Items.Add("Greater Than Or Equal To")
			cmbCriter.Items.Add("Less Than")
			cmbCriter.Items.Add("Greater Than")
			cmbCriter.Items.Add("Between")
			cmbCriter.Items.Add("Ends With")
			
			' The e-Invoicing menu is both visible and enabled only from assessment year 2022
			' onward.
			If ay_First_part >= 2022 Then
				MDIItax.mnuOnlineArray(menu_index(MDIItax.mnuOnlineArray, "EINVOICE")).Visible = True
				MDIItax.mnuOnlineArray(menu_index(MDIItax.mnuOnlineArray, "EINVOICE")).Enabled = True
			Else 'hide the e-Invoicing menu for earlier assessment years
				MDIItax.mnuOnlineArray(menu_index(MDIItax.mnuOnlineArray, "EINVOICE")).Visible = False
				MDIItax.mnuOnlineArray(menu_index(MDIItax.mnuOnlineArray, "EINVOICE")).Enabled = False
			End If
			
			' This test rereads the same cell that str_Suppliertype holds. A regular supplier from
			' 2022 gets mnusubGstForms_26 instead of the credit statement menu; every other case
			' gets the reverse.
			If ay_First_part >= 2022 AndAlso UCase(Trim(frmmain.msfg1.TextMatrix(7, 19))) = "REGULAR SUPPLIER" Then
				MDIItax.mnuOnlineArray(menu_index(MDIItax.mnuOnlineArray, "GSTR_CREDIT_STATEMENT")).Visible = False
				frmmain.mnusubGstForms_26.Visible = True
			Else
				MDIItax.mnuOnlineArray(menu_index(MDIItax.mnuOnlineArray, "GSTR_CREDIT_STATEMENT")).Visible = True
				frmmain.mnusubGstForms_26.Visible = False
			End If
			' This check runs after the branch above and hides the credit statement again for
			' these three supplier types, whatever the year.
			If str_Suppliertype = "COMPOSITION SUPPLIER" OrElse str_Suppliertype = "SUPPLIER TAXABLE AT 6%" OrElse str_Suppliertype = "TAX DEDUCTOR" Then
				MDIItax.mnuOnlineArray(menu_index(MDIItax.mnuOnlineArray, "GSTR_CREDIT_STATEMENT")).Visible = False
			End If
		Else
			' Non-GST branch: the online, help and law toolbar items and the NEW, OPEN and HELPFAQ
			' buttons are hidden before the product-specific settings below.
			Toolbar2.Items(4).Visible = False
			Toolbar2.Items(5).Visible = False
			Toolbar2.Items(6).Visible = False
			Toolbar1.Items(toolbar_index(Toolbar1, "NEW")).Visible = False
			Toolbar1.Items(toolbar_index(Toolbar1, "OPEN")).Visible = False
			Toolbar1.Items(toolbar_index(Toolbar1, "HELPFAQ")).Visible = False
			' WTX reuses the BA menu and Toolbar1 item 4, which is addressed by position rather
			' than by key. The tooltip is assigned twice, so "Generates Form BB" is what remains.
			If special_sw_name = "WTX" Then 'WTX
				optindustry.Visible = False
				optconsolidated.Visible = False
				mnuITR8show.Visible = False
				mnuITR8xml.Visible = False
				mnuITR8details.Visible = False
				mnuform3Bshow.Visible = False
				mnuform3Bxml.Visible = False
				mnuform3Bdetails.Visible = False
				mnuformBA.Visible = True
				mnuprint.Visible = False
				mnuchallan.Visible = False
				mnuOnlineChallan.Visible = False
				mnuOnlineWtxChallan.Enabled = frmmain.mnuOnlineChallan.Enabled
				Toolbar2.Items(1).Visible = False
				Toolbar2.Items(2).Visible = False
				
				Toolbar1.Items(4).ToolTipText = "Generates Form BA"
				mnuForms3CEB_Eret.Visible = False
				Toolbar1.Items(toolbar_index(Toolbar1, "ERETURN")).Enabled = True
				mnuFormsBA_Eret.Visible = True
				mnuformBA.Text = "Form BB - Paper Return" 'new form
				mnuFormsBA_Eret.Text = "              - e-Return" 'new form
				Toolbar1.Items(4).ToolTipText = "Generates Form BB"
				Toolbar1.Items(toolbar_index(Toolbar1, "PRINT")).Visible = False
				
			ElseIf special_sw_name = "92E" Then
				optindustry.Visible = False
				optconsolidated.Visible = False
				mnuITR8show.Visible = False
				mnuITR8xml.Visible = False
				mnuITR8details.Visible = False
				mnuform3Bshow.Visible = False
				mnuform3Bxml.Visible = False
				mnuform3Bdetails.Visible = False
				mnuformBA.Visible = True
				mnuformBA.Text = "3CEB - Paper return"
				mnuprint.Visible = False
				mnuchallan.Visible = False
				mnuOnlineChallan.Visible = False
				mnuOnlineWtxChallan.Visible = False
				mnuWtxChallan.Visible = False
				Toolbar2.Items(1).Visible = False
				Toolbar2.Items(2).Visible = False
				
				Toolbar1.Items(toolbar_index(Toolbar1, "PRINT")).Visible = False
				If ay_First_part >= 2020 Then 'export from Form3CEB
					Toolbar1.Items(toolbar_index(Toolbar1, "EXPORT")).Visible = True
					Toolbar1.Items(toolbar_index(Toolbar1, "EXPORT")).ToolTipText = "Export Format/Import values"
				Else
					Toolbar1.Items(toolbar_index(Toolbar1, "EXPORT")).Visible = False
				End If
				mnuexportexcel.Visible = False
				ImgPrint.Visible = False
				mnuForms3CEB_Eret.Visible = True
				Toolbar1.Items(toolbar_index(Toolbar1, "ERETURN")).Enabled = True
				mnuFormsBA_Eret.Visible = False
			Else 'Non-WTX
				mnuformBA.Visible = False
				Toolbar1.Items(4).Visible = False
				mnuWtxChallan.Visible = False
				mnuOnlineWtxChallan.Visible = False
				mnuOnlineChallan.Enabled = frmmain.mnuOnlineChallan.Enabled
				mnuForms3CEB_Eret.Visible = False
				Toolbar1.Items(toolbar_index(Toolbar1, "ERETURN")).Enabled = False
				mnuFormsBA_Eret.Visible = False
			End If
			
		End If
		' This keeps the normal path from falling into the error handler.
		Exit Sub
ErrHandler: 
		' The handler clears no_rwcl_chg but leaves IsfrmfbtLoad at 1, so a failed load is not
		' retried by a later call.
		no_rwcl_chg = 0
		msglog(Err.Description & Space(10) & "frmfbt_form_load_manual", False, True)
	End Sub
#End Region
End Class
