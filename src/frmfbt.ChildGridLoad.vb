' Lays out the framed sub-window that holds a child grid on frmfbt and resets the per-grid state
' used while it is open. child_grid_load is the public entry and hands off to child_grid_load_new.
' fraset sizes the grid and its frame from the screen and main form. It then draws the frame
' border and decides which icons and menus appear, using markers in the header row of msfg_fbt and
' the selected row of msfg1, and ends with ShowNote and icon positioning. flags_reset fills shared
' fields (scrolltype, lfcoltoprow, totalsubwindowcolumns) from the grid's header row, and the key
' handler routes key presses through FormKeyPressEvent.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class frmfbt
    Inherits System.Windows.Forms.Form
    '******************************************************************************************************
    '*****************************************variable declaration ****************************************
    '******************************************************************************************************

#Region "Windows Form Designer generated code "
    ''' <summary>
    ''' Disabled by fraset together with the other toolbars while a sub-window is shown.
    ''' </summary>
    Public WithEvents Toolbar2 As System.Windows.Forms.ToolStrip
#End Region

	'*****************************************************
	'subroutine to decide the columns information to be carried forward from the parent to the current subwindow. 
	'*****************************************************	
	Private Sub fraset(ByRef msfg As AxwingridCAERPV1.Axwingrid)
		'******************************************************************************************************
		'******************************* error trap code ***************************************************
		'******************************************************************************************************
		On Error GoTo err_handle
		'******************************************************************************************************
		'******************************** local variable declaration ****************************************
		'******************************************************************************************************
		Dim scr As System.Drawing.Rectangle
		Dim l As String
		Dim z As Integer
		' avoid_display can only become True in GST mode, and it steers the Excel-import choices
		' below; reconcile_btn records whether the frame was enlarged for the reconcile button.
		Dim avoid_display As Boolean
        Dim reconcile_btn As Boolean
        '******************************************************************************************************
        '******************************  code to align sub Windows *************************************
        '******************************************************************************************************
        scr = System.Windows.Forms.Screen.PrimaryScreen.Bounds
		' Converts the width to twips and integer-divides by twips per pixel, which gives the
		' width back in pixels; at 15 twips per pixel, 1920 px gives 28800 \ 15 = 1920.
		z = VB6.PixelsToTwipsX(scr.Width) \ VB6.TwipsPerPixelX()
		'setting msfg1 height
		If msfg.Rows <= 15 Then
			' On a 640-pixel-wide screen the grid keeps whatever height it already has.
			If z <> 640 Then
				' Grids of 15 rows or fewer get a fixed 4695 twips, which is 313 px at 15 twips
				' per pixel.
				msfg.Height = VB6.TwipsToPixelsY(4695)
			End If
		Else
			If z <> 640 Then
				' Larger grids fill the main form less 4300 twips; a main form of 12000 twips
				' leaves a grid of 7700 twips.
				msfg.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(frmmain.Height) - 4300)
			End If
		End If
		'******************************************************************************************************
		'*****************************  Setting the position and color of the frame to hold msfg1  ************
		'******************************************************************************************************
        If GST_Software = 1 Then
            FraSearch.BackColor = System.Drawing.ColorTranslator.FromOle(&HD9DDDD)
            ' The key value is trimmed and upper-cased, so "yes" and " Yes " both match.
            If VB.UCase(VB.Trim(getSpaceColSpecialStringValues(msfg_fbt.TextMatrix(0, 27), "GST_INCRSUBWNDWHGT", 0))) = "YES" Then
                ' This resizes msfg_fbt rather than the msfg parameter; the frame below is sized
                ' from msfg.Height, so it reflects this change only when both name the same grid.
                msfg_fbt.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(frmmain.Height) - 3300)
            End If
            ' CompareMethod.Text makes the marker match case-insensitive.
            If InStr(1, msfg1.TextMatrix(rowselsub, 27), "$%NOEDIT$%", CompareMethod.Text) > 0 Then avoid_display = True
        End If
		' The frame takes the grid's top before the grid is moved below, so this line must stay
		' ahead of the msfg.Top assignments.
		fradummy.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(msfg.Top))
		fradummy.Left = -2
        ' The frame is 400 twips wider and 1700 twips taller than the grid, which leaves room for
        ' the title, border and bottom icons.
        fradummy.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(msfg.Width) + 400)
        fradummy.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(msfg.Height) + 1700)
        If GST_Software = 1 Then
            ' Both keys must read YES; either one alone leaves the normal layout.
            If VB.UCase(VB.Trim(getSpaceColSpecialStringValues(msfg_fbt.TextMatrix(0, 27), "RECONCILE_TBL", 0))) = "YES" And VB.UCase(VB.Trim(getSpaceColSpecialStringValues(msfg_fbt.TextMatrix(0, 27), "RECONCILE_BTN", 0))) = "YES" Then
                ' Adds 300 twips to the frame for the reconcile row; the grid loses the same 300
                ' below, so the grid's bottom edge stays the same distance from the frame's
                ' bottom.
                fradummy.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(fradummy.Height) + 300)
                reconcile_btn = True
            End If
        End If
        If reconcile_btn Then
            ' With the reconcile button the grid starts 1700 twips below the frame top, and
            ' otherwise 800 twips below it.
            msfg.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(fradummy.Top) + 1700)
            msfg.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(msfg.Height) - 300)
        Else
            msfg.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(fradummy.Top) + 800)
        End If
        fradummy.BackColor = System.Drawing.ColorTranslator.FromOle(form2dcolorin)
		' The four border lines are chained: the bottom line ends where the top and left lines
		' end, and the right line starts at the bottom line's end. Moving any of them means
		' updating the ones computed from it.
		linetop.X1 = 0
		linetop.X2 = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(fradummy.Width) - 10)
		linetop.Y1 = VB6.TwipsToPixelsY(10)
		linetop.Y2 = VB6.TwipsToPixelsY(10)
		lblchild.Top = VB6.TwipsToPixelsY(40)
		lblchild.Left = VB6.TwipsToPixelsX(30)
		lblchild.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(fradummy.Width) - 60)
		Lineleft.X1 = 0
		Lineleft.X2 = 0
		Lineleft.Y1 = 0
		Lineleft.Y2 = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(fradummy.Height) - 20)
		Linebottom.X1 = 0
		Linebottom.X2 = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(linetop.X2))
		Linebottom.Y1 = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Lineleft.Y2))
		Linebottom.Y2 = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Linebottom.Y1))
		Lineright.X1 = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Linebottom.X2))
		Lineright.X2 = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Lineright.X1))
		Lineright.Y1 = 0
		Lineright.Y2 = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Lineleft.Y2))
		picLeftedge.Left = VB6.TwipsToPixelsX(30)
		' Both edge pictures sit 470 twips above the frame bottom, and the right one is kept 50
		' twips in from the right edge.
		picLeftedge.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(fradummy.Height) - 470)
		picRightedge.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(fradummy.Height) - 470)
		picRightedge.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(fradummy.Width) - VB6.PixelsToTwipsX(picRightedge.Width) - 50)
        piccomnHelp_Reconcile.Visible = False

		' The close button is square: height is the label height less 5 twips, and the width
		' reuses that twip value. It is centred on the label's vertical middle and right-aligned
		' to the label's right end. For a 300-twip label at top 40, the button is 295 twips high
		' and its top is 40 + 150 − 147.5 = 42.5 twips.
		cmdcloseframe.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(lblchild.Height) - 5)
		cmdcloseframe.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsY(cmdcloseframe.Height))
		cmdcloseframe.Top = VB6.TwipsToPixelsY((VB6.PixelsToTwipsY(lblchild.Top) + (VB6.PixelsToTwipsY(lblchild.Height) / 2)) - (VB6.PixelsToTwipsY(cmdcloseframe.Height) / 2))
		cmdcloseframe.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(lblchild.Left) + VB6.PixelsToTwipsX(lblchild.Width) - VB6.PixelsToTwipsX(cmdcloseframe.Width))
        ' In GST mode, without the XLFXD marker and without ±E± in header column 20, the import
        ' icon only exports, so its tooltip says so.
        If GST_Software = 1 And InStr(1, msfg_fbt.TextMatrix(0, 27), "$%XLFXD$%", CompareMethod.Text) = 0 And InStr(1, remove_imported_sw_identity(msfg_fbt.TextMatrix(0, 20)), "±E±", CompareMethod.Text) = 0 Then
            Me.ToolTip1.SetToolTip(picExcelImport, "Export data only")
        Else
            Me.ToolTip1.SetToolTip(picExcelImport, "Excel Import")
        End If
		If reconcile_btn Then
			' The frame is 300 twips taller with reconcile, so the OK button sits 600 rather than
			' 700 twips above its bottom.
			picok.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(fradummy.Height) - 600)
        Else
            picok.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(fradummy.Height) - 700)
        End If
		' Centres the OK button horizontally in the frame.
		picok.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(fradummy.Width) / 2 - VB6.PixelsToTwipsX(picok.Width) / 2)
        If GST_Software = 1 Then
            picfilter.Visible = False
            Dim ozlt As String
            ' The filter icon needs a non-blank category result over all rows, no ";" in it, and
            ' ShowFilter returning True.
            ozlt = VB.Trim(GetFlexRowCategories(msfg_fbt, 0, msfg_fbt.Rows - 1, ""))
            If ozlt <> "" And InStr(1, ozlt, ";") = 0 Then
                Dim onn As Boolean
                onn = ShowFilter(msfg_fbt)
                If onn Then
                    picfilter.Visible = True
                End If
            End If
        End If

        '*****************************************************
		'code to select the excel import option is based on the setting in default layout of the company for the sub windows 
		'*****************************************************
		If InStr(1, remove_imported_sw_identity(msfg_fbt.TextMatrix(0, 20)), "±E±", CompareMethod.Text) > 0 And avoid_display = False Then
            picExcelImport.Visible = True
            mnuExcelImportRC.Visible = True
            mnuExcelImportRC1.Visible = True
        Else
            If InStr(1, msfg_fbt.TextMatrix(0, 27), "$%XLFXD$%", CompareMethod.Text) > 0 And avoid_display = False Then
                picExcelImport.Visible = True
                mnuExcelImportRC.Visible = False
                mnuExcelImportRC1.Visible = False
            Else
                ' In GST mode the icon still appears on this path even when avoid_display is True.
                If GST_Software = 1 Then
                    picExcelImport.Visible = True
                Else
                    picExcelImport.Visible = False
                End If
                'set exl option visibility false in right click menu and frmmain menu
                mnuExcelImportRC.Visible = False
                mnuExcelImportRC1.Visible = False
            End If
        End If
        ' Reconcile options are set up only when the frame was enlarged for them above; outside
        ' GST mode the filter icon is also hidden here, because it is only handled inside GST
        ' branches.
        If GST_Software = 1 Then
            '*****************************************************
            'code to select the reconcile option is based on the setting in default layout of the company for the sub windows 
            '*****************************************************
            If reconcile_btn Then
                cmdReconcile.Visible = True
                InitReconcileOptions(False)

            Else
                cmdReconcile.Visible = False
                FraReconcile.Visible = False
            End If
        Else
            cmdReconcile.Visible = False
            FraReconcile.Visible = False
            picfilter.Visible = False
        End If

        If GST_Software = 1 Then
            ' This routine only turns picEreturn on; it is not hidden here when the conditions
            ' fail, so it keeps any earlier state.
            If VB.UCase(VB.Trim(getSpaceColSpecialStringValues(msfg_fbt.TextMatrix(0, 27), "SHOWERETURN", 0))) <> "" Then
                If VB.UCase(VB.Trim(GetCurSetting(frmmain.MsfgInter(0), "GST_ERET_FOR_SW", 0, False, "", False))) = "YES" Then
                    picEreturn.Visible = True
                End If
            End If

            If UCase(Trim(getSpaceColSpecialStringValues(msfg_fbt.TextMatrix(0, 27), "JSONREQSHOW", 0))) = "YES" Then

                ' For a GSTR3B parent group the JSON icon appears only when
                ' is_currmonth_selectd_forQRMP returns False, and its tooltip changes. Other
                ' groups always get it under GSP. PicJson is never hidden here.
                If VB.UCase(VB.Trim(GST_EretrunUploadMethod("", False))) = "GSP" Then
                    'code to show JSON request button for GSTR3B
                    '***********************************************************
                    Me.ToolTip1.SetToolTip(PicJson, "Download JSON file - Request to GSTIN/Import")
                    If UCase(VB.Trim(getSpaceColSpecialStringValues(msfg1.TextMatrix(rowselsub, 27), "PARENTGRPID", 0))) = "GSTR3B" Then
                        If (is_currmonth_selectd_forQRMP("", False, False) = False) Then
                            PicJson.Visible = True
                            Me.ToolTip1.SetToolTip(PicJson, "Download Cash & ITC balance")
                        End If
                    Else
                        PicJson.Visible = True
                    End If
                End If

            End If

            ' Defaults are set first and then narrowed by the avoid list.
            mnuExportWithData.Visible = True
            mnuImportData.Visible = True
            mnuImportoverwriteSW.Visible = False
            'code to hide the menu under export to excel based on the special string value
            If (VB.UCase(VB.Trim(getSpaceColSpecialStringValues(msfg_fbt.TextMatrix(0, 27), "GST_AVOID_MENUUNDERXLXPORT", 0))) <> "") Then
                Dim avoid_menu_option As String
                avoid_menu_option = getSpaceColSpecialStringValues(msfg_fbt.TextMatrix(0, 27), "GST_AVOID_MENUUNDERXLXPORT", 0)
                ' Wrapping the list in commas matches whole entries only. For
                ' "WITHDATA,ADDTOEXISTINGDATA" the text ",WITHDATA,ADDTOEXISTINGDATA," contains
                ' ",WITHDATA,", while an entry such as "XWITHDATA" would not match.
                If InStr(1, "," & avoid_menu_option & ",", ",WITHDATA,", CompareMethod.Text) > 0 Then mnuExportWithData.Visible = False
                ' ADDTOEXISTINGDATA swaps the plain import item for the overwrite-only item.
                If InStr(1, "," & avoid_menu_option & ",", ",ADDTOEXISTINGDATA,", CompareMethod.Text) > 0 Then
                    mnuImportData.Visible = False
                    mnuImportoverwriteSW.Visible = True
                End If
            End If
            'code to change the menu name for overwrite option under excel import
            mnuImportOverwrite.Text = "Overwrite"
            mnuImportOverwriteRC1.Text = "Overwrite"
            If (VB.Trim(getSpaceColSpecialStringValues(msfg_fbt.TextMatrix(0, 27), "GST_XL_OW_MNUTEXT", 0))) <> "" Then
                Dim menuname As String
                menuname = getSpaceColSpecialStringValues(msfg_fbt.TextMatrix(0, 27), "GST_XL_OW_MNUTEXT", 0)
                If VB.Trim(menuname) <> "" Then
                    mnuImportOverwrite.Text = menuname
                    mnuImportOverwriteRC1.Text = menuname
                End If
            End If
            '*****************************************************
            picdelete.Visible = True
            If GST_Software = 1 And InStr(1, msfg1.TextMatrix(rowselsub, 20), "$%SW$%") > 0 Then
                picdelete.Visible = False
            End If
            If AvoidDelBasedOnEreturnStatus(msfg1) = True Then picdelete.Visible = False

            Pic_Name.Visible = False
            If VB.UCase(VB.Trim(getSpaceColSpecialStringValues(VB.Trim(msfg_fbt.TextMatrix(0, 27)), "GETFRMSUPLST", 0))) = "YES" Or VB.UCase(VB.Trim(getSpaceColSpecialStringValues(VB.Trim(msfg_fbt.TextMatrix(0, 27)), "GETCUSTMRLST", 0))) = "YES" Then
                ' The previous image is disposed before a new one is loaded, so each call does not
                ' leave an icon undisposed.
                If Pic_Name.Image IsNot Nothing Then
                    Pic_Name.Image.Dispose()
                    Pic_Name.Image = Nothing
                End If
                ' Header column 35 picks the blank-name icon or the normal one; the tooltip
                ' depends only on which list key is YES, with the supplier key checked first.
                If UCase(VB.Trim(getSpaceColSpecialStringValues(VB.Trim(msfg_fbt.TextMatrix(0, 35)), "NAMEBLNK", 0))) = "YES" Then
                    Pic_Name.Image = ImageFromFile(curdir1 & "\Icons\SupName_blank.ico")
                    If VB.UCase(VB.Trim(getSpaceColSpecialStringValues(VB.Trim(msfg_fbt.TextMatrix(0, 27)), "GETFRMSUPLST", 0))) = "YES" Then
                        Me.ToolTip1.SetToolTip(Pic_Name, "Supplier Name is blank in some rows. Click to update.")
                    Else
                        Me.ToolTip1.SetToolTip(Pic_Name, "Customer Name is blank in some rows. Click to update.")
                    End If
                Else
                    Pic_Name.Image = ImageFromFile(curdir1 & "\Icons\SupName.ico")
                    If VB.UCase(VB.Trim(getSpaceColSpecialStringValues(VB.Trim(msfg_fbt.TextMatrix(0, 27)), "GETFRMSUPLST", 0))) = "YES" Then
                        Me.ToolTip1.SetToolTip(Pic_Name, "Supplier Name is blank in some rows. Click to update.")
                    Else
                        Me.ToolTip1.SetToolTip(Pic_Name, "Customer Name is blank in some rows. Click to update.")
                    End If
                End If
                Pic_Name.Visible = True
            End If
        End If
		
        '*****************************************************
        'code to disable the toolbars present in desktop version for the subwindow
        
		Toolbar1.Enabled = False
		' All four toolbars, the exit picture and Frame1 are disabled while the sub-window is
		' open.
		Toolbar2.Enabled = False
		Toolbar3.Enabled = False
		Toolbar4.Enabled = False
		Picexit.Enabled = False
		Frame1.Enabled = False
        ' For FBR both options end up disabled whichever one is checked.
        If special_sw_name = "FBR" Then
			If optconsolidated.Checked Then
				optindustry.Enabled = False
				optconsolidated.Enabled = False
			Else
				optconsolidated.Enabled = False
				optindustry.Enabled = False
			End If
		End If

        Dim msfg_col_hts As String
        Dim m As Boolean
        Dim j, jj As String
        Dim k As String
        msfg_col_hts = UCase(msfg.TextMatrix(0, 20))
        k = "±H±"
        jj = "±H±"
        j = ""
        m = False
        l = ""

        ' Val yields 0 for blank or non-numeric text, so the tooltip button shows only for a
        ' positive number found under the ±H± key of the upper-cased header column 20.
        If Val(GetOrSetArgValue(msfg_col_hts, k, jj, j, m, l)) > 0 Then
            cmdTooltip.Visible = True
        Else
            cmdTooltip.Visible = False
        End If
		' The text is trimmed before the two spaces are added, so repeated calls do not keep
		' adding padding.
		lblchild.Text = "  " & Trim(lblchild.Text)

        ' BringToFront puts each control above the ones before it, so the grid, raised last, ends
        ' on top of the list and the frame.
        If (importall <> 11) And (importall <> 12) Then ''DRCR Common function call
            fradummy.Visible = True
            fradummy.BringToFront()
            lstsalaryitems.BringToFront()
            msfg.BringToFront()
        End If

        If GST_Software = 1 Then
            ' Runs for assessment years from 2019 when xml_err_view is a multiple of 15, including
            ' 0.
            If (ay_First_part >= 2019) Then
                If xml_err_view Mod 15 = 0 Then Disable_NextPrev(Me, msfg1, True)
            End If
        End If
        ' Tags are set before ShowNote runs, and icon positions are computed only after every
        ' visibility choice above has been made.
        Pic_Note.Tag = "READY"
        lbl_Note.Tag = ""
        ShowNote(msfg)
        setPosof_all_icons()
        set_IGNtaxDiffcontrols()
		'*****************************************************
		Exit Sub
' An error at any step abandons the rest of the layout; it is logged with the routine name via
' msglog, with mess False and bell True.
err_handle: 
		Dim ss As String
		Dim mess As Boolean
		Dim bell As Boolean
        ss = Err.Description & Space(10) & "fraset"
        mess = False
        bell = True
        msglog(ss, mess, bell)
	End Sub
	
	
	
	'******************************************************************************************************
	'*******************************************subroutine to set the flags to the correct values*************
	'******************************************************************************************************
	Private Sub flags_reset(ByRef msfg As AxwingridCAERPV1.Axwingrid)
		'******************************************************************************************************
		'******************************* error trap code ***************************************************
		'******************************************************************************************************
		On Error GoTo err_handle
		'******************************************************************************************************
		'***********************************setting the scroll direction ***********************************
		'******************************************************************************************************
        If InStr(1, UCase(msfg.TextMatrix(0, 10)), "W") > 0 Then
            scrolltype = "W"
        Else
            If InStr(1, UCase(msfg.TextMatrix(0, 10)), "R") > 0 Then
                scrolltype = "R"
            Else
                If InStr(1, UCase(msfg.TextMatrix(0, 10)), "B") > 0 Then
                    scrolltype = "B"
                Else
                    scrolltype = ""
                End If
            End If
        End If

        '******************************************************************************************************

        If lfcoltoprow = "" Then
            ' The first call stores only "LeftCol!TopRow", e.g. "3!10"; later calls add the
            ' current cell, e.g. "3!10^12~5".
            lfcoltoprow = msfg.LeftCol & "!" & msfg.TopRow
        Else
            lfcoltoprow = msfg.LeftCol & "!" & msfg.TopRow & "^" & msfg.Row & "~" & msfg.Col
        End If
        ' Only the text before the first "\" in header column 31 is read; "12\x" gives 12. With no
        ' backslash, the whole text is read.
        totalsubwindowcolumns = Val(Trim(Split(Trim(msfg.TextMatrix(0, 31)), "\")(0)))
        ' Resets every retained cell value before the new sub-window starts.
        Array.Clear(IOCellRetainVal, 0, IOCellRetainVal.Length)
        '******************************************************************************************************
        Exit Sub
err_handle: 
        Dim ss As String
        Dim mess As Boolean
        Dim bell As Boolean
        ss = Err.Description & Space(10) & "flags_reset"
        mess = False
        bell = True
        msglog(ss, mess, bell)
    End Sub

    ''' <summary>
    ''' Only entry point shown here: it passes both arguments to child_grid_load_new and logs any
    ''' error under this name.
    ''' </summary>
    Public Sub child_grid_load(ByRef msfg As AxwingridCAERPV1.Axwingrid, Optional ByVal avoidformload As Boolean = False)
        On Error GoTo err_handle
        child_grid_load_new(msfg, avoidformload)
        '******************************************************************************************************
        Exit Sub
err_handle:
        Dim ss As String
        Dim mess As Boolean
        Dim bell As Boolean
        ss = Err.Description & Space(10) & "child_grid_load"
        mess = False
        bell = True
        msglog(ss, mess, bell)
    End Sub
	
    Private Sub frmfbt_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        ' The key is handled as its character code so FormKeyPressEvent can work on an integer.
        Dim keyAscii As Integer = Asc(eventArgs.KeyChar)
        'XXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXX
        On Error GoTo err_handle

        FormKeyPressEvent(keyAscii)

        ' Jumps past the handler so the write-back below runs on both the success and the error
        ' path.
        GoTo ending
err_handle:
        Dim ss As String
        Dim mess As Boolean
        Dim bell As Boolean

        ss = Err.Description & Space(10) & "frmfbt_KeyPress"
        mess = False
        bell = True
        msglog(ss, mess, bell)
ending:
        'XXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXX
        eventArgs.KeyChar = Chr(keyAscii)
        If keyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
	
	
End Class
