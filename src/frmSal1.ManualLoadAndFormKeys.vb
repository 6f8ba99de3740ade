' Sets up a subtable grid window once per load and routes its keyboard shortcuts to the form's own
' click handlers. form_load_manual sizes the grid columns, loads icons through loadpic_proc, fixes
' the selection colours and fills the error or warning panel. It uses the shared IsFrmSalLoad flag
' so that repeated calls do nothing until that flag is cleared elsewhere. setPosof_all_icons lays
' the toolbar icons out from left to right. The key handlers act on Escape, F1, F12 and Ctrl or
' Alt combinations, and the error grid's key events are sent through the same routines.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class frmSal1
    Inherits System.Windows.Forms.Form
#Region "Function Defination"

    ''' <summary>
    ''' Returns the collection held by the designer's components container, so callers can walk the
    ''' form's non-visual components.
    ''' </summary>
    Public Function FormComponents() As System.ComponentModel.ComponentCollection
        FormComponents = components.Components
    End Function
    Public Sub form_load_manual()
        On Error GoTo ErrHandler
        ' The form name is registered before the load guard, so it is recorded even when a
        ' repeated call returns early.
        Call set_loadedformslist(Me.Name)
        ' IsFrmSalLoad is the one-time guard; once it is 1, every further call returns here
        ' without touching the layout.
        If IsFrmSalLoad = 1 Then
            Exit Sub
        Else
            IsFrmSalLoad = 1
        End If

        ' AutoSize is turned off first so that the fixed heights below are kept. With 15 twips per
        ' pixel, 375 twips gives a 25 pixel input box.
        txtinput.AutoSize = False
        txtdummy.AutoSize = False
        txtinput.Height = VB6.TwipsToPixelsY(375)
        txtdummy.Height = VB6.TwipsToPixelsY(495)
        frmsal1_already_activated = 0
        ' no_rwcl_chg stays 1 while the grid is reshaped. It is reset to 0 at the end and also in
        ' the error handler, so a failure part-way through never leaves it at 1.
        no_rwcl_chg = 1

        movewhere = False
        delete_button_pressed = False

        cmdcls.BackgroundImage = ImageFromFile(curdir1 & "\icons\x.ico")
        cmdminimize.BackgroundImage = ImageFromFile(curdir1 & "\icons\minimize.ico")

        Pic_QM.Image = ImageFromFile(curdir1 & "\Icons\Callback_subtable.ico")
        ImgPrint.Image = ImageFromFile(curdir1 & "\Icons\PRINT_SubTable.bmp")
        Cmdbck2XML.Image = ImageFromFile(curdir1 & "\Icons\assinfo2.bmp")
        Pic_Note.Image = ImageFromFile(curdir1 & "\Icons\vbInformation_Note.ico")
        ImgRedo.Image = ImageFromFile(curdir1 & "\Icons\Redo_Disabled.ico")
        ImgUndo.Image = ImageFromFile(curdir1 & "\Icons\Undo_Disabled.ico")
        ImgHelp.Image = ImageFromFile(curdir1 & "\icons\cellHelp.ico")

        ' The Icon constructor throws when the file is missing. The jump to ErrHandler then skips
        ' all remaining setup.
        Me.Icon = New System.Drawing.Icon(curdir1 & "\icons\frmSal1.ico")

        ' loadpic_proc traps and logs its own errors, so a missing picture there does not stop
        ' this load. Its Help.ico replaces the ImgHelp image set a few lines above.
        loadpic_proc()

        CHKListbox = New Generic.Dictionary(Of String, String)
        CHKListbox.Clear()

        subwindowcreatedflag = False

        scrolltype = ""
        ' From 2015 on, the column count is 35 for up to five subwindow columns, otherwise 36 plus
        ' the excess. For example, eight columns give 36 + 3 = 39 grid columns (0 to 38). Before
        ' 2015 it is 35 + n - 3.
        If ay_First_part < 2015 Then
            msfg1.Cols = 35 + totalsubwindowcolumns - 3
        Else
            If totalsubwindowcolumns <= 5 Then
                msfg1.Cols = 35
            Else
                msfg1.Cols = 36 + totalsubwindowcolumns - 5
            End If
        End If
        Dim i As Integer
        ' Every column except column 0 is hidden with width 0. Only the extra columns past index
        ' 35 are given a width below.
        msfg1.ColWidth(0) = 200
        For i = 1 To msfg1.Cols - 1
            msfg1.ColWidth(i) = 0
        Next

        'maintaining one page with scroll bar horizontally.
        If totalsubwindowcolumns > 5 Then
            ' For eight subwindow columns this loop shows columns 36, 37 and 38 at width 1150 and
            ' turns on both scroll bars so the grid scrolls sideways.
            For i = 1 To totalsubwindowcolumns - 5
                msfg1.ColWidth(35 + i) = 1150
            Next i
            msfg1.ScrollBars = wingridCAERPV1.ScrollBarsSettings.wgBoth
        End If

        ' The colours are compared as OLE values and only reassigned when they differ from the
        ' fixed ones.
        If System.Drawing.ColorTranslator.ToOle(msfg1.BackColorSel) <> 16769505 Then msfg1.BackColorSel = System.Drawing.ColorTranslator.FromOle(16769505)
        If System.Drawing.ColorTranslator.ToOle(msfg1.ForeColorSel) <> 225 Then msfg1.ForeColorSel = System.Drawing.ColorTranslator.FromOle(225)

        ' The saved position is built only when empty, as LeftCol!TopRow^Row~Col. For example,
        ' LeftCol 1, TopRow 2, Row 3, Col 4 gives "1!2^3~4". An existing saved position is never
        ' overwritten here.
        If lfcoltoprow = "" Then lfcoltoprow = msfg1.LeftCol & "!" & msfg1.TopRow & "^" & msfg1.Row & "~" & msfg1.Col

        no_rwcl_chg = 0

        Call ClearUndoGrid(Me, False, Nothing)
        Fraerr.Visible = False

        ' A value of 1 fills the panel from the main form's XML error grid. A value of 16 fills it
        ' from the warning grid, changes "Error" to "Warning" in the labels and tooltip, and hides
        ' the validate button. Any other value leaves the panel empty and hidden.
        If xml_err_view = 1 Then
            Call fill_xml_error_grid(Me.msfgxmlerr, frmmain.msfgxml, CmderrValid)
        ElseIf xml_err_view = 16 Then
            Call fill_xml_error_grid(Me.msfgxmlerr, frmmain.msfgWarning, CmderrValid)
            Lblerr.Text = Replace(Lblerr.Text, "Error", "Warning")
            CmderrValid.Visible = False
            lblerrlist.Text = Replace(lblerrlist.Text, "Error", "Warning")
            ToolTip1.SetToolTip(lblerrlist, Replace(ToolTip1.GetToolTip(lblerrlist), "Error", "Warning"))
        End If
        ' Only outside automatic subwindow creation, and only while the SHORTC view menu item is
        ' checked, the main form's panel is hidden. Its height is then added to the main grid's
        ' height, working through twips.
        If SW_AutoCreate_Processing = 0 Then
            If MDIItax.mnusubviews(menu_index(MDIItax.mnusubviews, "SHORTC")).Checked = True Then
                frmmain.frapanel.Visible = False
                frmmain.msfg1.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(frmmain.msfg1.Height) + VB6.PixelsToTwipsY(frmmain.frapanel.Height))
            End If
        End If
        ' Clearing Frm3cdnavigation drops any next or previous request left by an earlier
        ' NavigateTo_Subtbl call.
        Frm3cdnavigation = 0
        Exit Sub
ErrHandler:
        no_rwcl_chg = 0
        ' The log entry records the error view mode, the auto-create flag and the caption, to show
        ' which load path failed.
        Call SpecialErrorMsgLog(Err.Description, "frmSal1_Load", "err_view:" & xml_err_view & " SW_Auto:" & SW_AutoCreate_Processing & " caption:" & Me.Text, Nothing, True, True, False, False, -1)
    End Sub

#End Region
#Region "Protected Function Under form Load"
    
    ''' <summary>
    ''' Both the matching combination and the fall-through return False, which is the Boolean
    ''' default, so no key is reported as handled here. Errors are only logged.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        Try
            If (keyData = (System.Windows.Forms.Keys.LButton Or System.Windows.Forms.Keys.Back Or System.Windows.Forms.Keys.Control)) Then
                Return False
            End If
        Catch ex As Exception
            MsgLog(Err.Description & Space(10) & "Challan_ProcessCmdKey", False, True)
        End Try
    End Function

#End Region

#Region "Public function of form"

    Public Sub loadpic_proc()
        On Error GoTo ErrHandler
        ' The empty grid area is painted mid grey, RGB(166,166,166), and the form colour comes
        ' from the shared form2dcolorin value.
        msfg1.BackColorBkg = System.Drawing.ColorTranslator.FromOle(RGB(166, 166, 166))
        is_print_ok_back = False

        Me.BackColor = System.Drawing.ColorTranslator.FromOle(form2dcolorin)
        picok.BackgroundImageLayout = ImageLayout.None
        picok.BackgroundImage = ImageFromFile(curdir1 & "\icons\ok.ico")
        picdelete.Image = ImageFromFile(curdir1 & "\icons\DelSubWin.ico")

        picFormedgeleft.Image = ImageFromFile(curdir1 & "\icons\leftedge.bmp")
        picFormedgeright.Image = ImageFromFile(curdir1 & "\icons\rightedge.bmp")

        PicMinimize.Image = ImageFromFile(curdir1 & "\icons\Minimize.ico")
        PicClose.Image = ImageFromFile(curdir1 & "\icons\x.ico")

        ' The next and previous subtable arrows are loaded only for non-GST builds from 2019 on.
        ' setPosof_all_icons uses the same test to place them.
        If GST_Software = 0 Then
            If ay_First_part >= 2019 Then
                LoadPictureToPicturebox(picNext, curdir1 & "\icons\NextSubtbl.bmp")
                LoadPictureToPicturebox(picPrev, curdir1 & "\icons\PrevSubtbl.bmp")
            End If
        End If

        ImgHelp.Image = ImageFromFile(curdir1 & "\icons\Help.ico")

        ' GST builds use a different window icon and hide the IT Act and Rules menus. Every other
        ' value of GST_Software shows them.
        If GST_Software = 1 Then
            PicSWIcon.Image = ImageFromFile(curdir1 & "\Icons\GST_win.ico")
            mnuIT_Act.Visible = False
            mnuIT_Rules.Visible = False
        Else
            PicSWIcon.Image = ImageFromFile(curdir1 & "\icons\tax.ico")
            mnuIT_Act.Visible = True
            mnuIT_Rules.Visible = True
        End If
        picExcelImport.Image = ImageFromFile(curdir1 & "\Icons\Excel.ico")

        Exit Sub
ErrHandler:
        MsgLog(Err.Description + Space(10) + "loadpic_proc", False, True)
    End Sub

    
    ''' <summary>
    ''' Centres the progress frame on the form. For example, a form 9000 twips high with a frame
    ''' 3000 twips high puts the frame's top at 3000. The bar and label then sit at fixed offsets
    ''' inside the frame.
    ''' </summary>
    Public Sub set_tallyprogressbar()
        On Error GoTo ErrHandler
        fratally.Top = VB6.TwipsToPixelsY((VB6.PixelsToTwipsY(Me.Height) - VB6.PixelsToTwipsY(fratally.Height)) / 2)
        fratally.Left = VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(Me.Width) - VB6.PixelsToTwipsX(fratally.Width)) / 2)
        pbtally.Left = VB6.TwipsToPixelsX(250)
        pbtally.Top = VB6.TwipsToPixelsY(480)
        lbltally.Top = VB6.TwipsToPixelsY(120)
        fratally.BringToFront()
        lbltally.Text = "Importing data to Welrezo's Excel format..."
        lbltally.Visible = True
        fratally.Visible = True
        pbtally.Visible = True

        Exit Sub
ErrHandler:
        MsgLog(Err.Description + Space(10) + "set_tallyprogressbar", False, True)
    End Sub

    ''' <summary>
    ''' Turns a next or previous click into flag values and then runs the OK handler with
    ''' called_from_code set, so the OK handler runs as if the user had clicked it.
    ''' </summary>
    Public Sub NavigateTo_Subtbl(ByVal msfg As AxwingridCAERPV1.Axwingrid, ByVal NextSubtbl As Boolean)
        On Error GoTo ErrHandler
        'classification : frmSal1 click_Event of PicNextSubtbl, picprevsubtbl,
        'purpose        : To navigate to Next Subtable of the same window only
        If Firm2ParterImport_SubtblnavgnFlg = 1 Then Exit Sub
        ' Linked windows from 2021 on use Frm3cdnavigation, with 1 for next and 2 for previous.
        ' All other windows use the import navigation flag, with 2 for next and 3 for previous. A
        ' flag value of 1 blocks navigation entirely.
        If LinkedwindowOpen = 1 And ay_First_part >= 2021 Then
            'Navigation Feature added in Forms with Tabs in AY.16-17
            If NextSubtbl Then
                Frm3cdnavigation = 1

            Else
                Frm3cdnavigation = 2
            End If
        Else
            If NextSubtbl Then
                Firm2ParterImport_SubtblnavgnFlg = 2
            Else
                Firm2ParterImport_SubtblnavgnFlg = 3
            End If
        End If
        called_from_code = 1
        picok_Click(picok, New System.EventArgs())
        Exit Sub
ErrHandler:
        MsgLog(Err.Description & Space(10) & "NavigateTo_Subtbl", False, True)
    End Sub

    ''' <summary>
    ''' All toolbar icons share one top, set 200 twips below the caption. Each icon's Left follows
    ''' the one before it with a 400 twip gap.
    ''' </summary>
    Public Sub setPosof_all_icons()
        On Error GoTo ErrHandler

        ImgUndo.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(lblCaption.Top) + VB6.PixelsToTwipsY(lblCaption.Height) + 200)
        ImgRedo.Top = ImgUndo.Top
        ImgPrint.Top = ImgUndo.Top
        picExcelImport.Top = ImgUndo.Top
        picdelete.Top = ImgUndo.Top
        ImgHelp.Top = ImgUndo.Top
        Pic_QM.Top = ImgUndo.Top

        ' A hidden icon gives its own Left to the next icon, so visible icons close up. For
        ' example, Undo at 300 twips with width 480 puts Redo at 1180. If Redo is hidden, Print
        ' also goes to 1180.
        If ImgUndo.Visible Then
            ImgRedo.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(ImgUndo.Left) + VB6.PixelsToTwipsX(ImgUndo.Width) + 400)
        Else
            ImgRedo.Left = ImgUndo.Left
        End If

        If ImgRedo.Visible Then
            ImgPrint.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(ImgRedo.Left) + VB6.PixelsToTwipsX(ImgRedo.Width) + 400)
        Else
            ImgPrint.Left = ImgRedo.Left
        End If

        If ImgPrint.Visible Then
            picExcelImport.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(ImgPrint.Left) + VB6.PixelsToTwipsX(ImgPrint.Width) + 400)
        Else
            picExcelImport.Left = ImgPrint.Left
        End If

        If picExcelImport.Visible Then
            picdelete.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(picExcelImport.Left) + VB6.PixelsToTwipsX(picExcelImport.Width) + 400)
        Else
            picdelete.Left = picExcelImport.Left
        End If

        If picdelete.Visible Then
            ImgHelp.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(picdelete.Left) + VB6.PixelsToTwipsX(picdelete.Width) + 400)
        Else
            ImgHelp.Left = picdelete.Left
        End If

        If ImgHelp.Visible Then
            Pic_QM.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(ImgHelp.Left) + VB6.PixelsToTwipsX(ImgHelp.Width) + 400)
        Else
            Pic_QM.Left = ImgHelp.Left
        End If
        If GST_Software = 0 Then
            If ay_First_part >= 2019 Then
                picPrev.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(picdelete.Top) - 100)
                picNext.Top = picPrev.Top
                ' Next sits 300 twips in from the form's right edge, and Prev sits directly to its
                ' left, using Next's width for the offset.
                picNext.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.Width) - VB6.PixelsToTwipsX(picNext.Width) - 300)
                picPrev.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(picNext.Left) - VB6.PixelsToTwipsX(picNext.Width))
            End If
        End If
        Exit Sub
ErrHandler:
        MsgLog(Err.Description + Space(10) + "setPosof_all_icons", False, True)
    End Sub

#End Region
#Region "Form Events"

    ''' <summary>
    ''' KeyCode is passed by reference; setting it to 0 tells the caller the key was used up. Shift
    ''' follows the VB6 mask, where 2 is Ctrl and 4 is Alt.
    ''' </summary>
    Public Sub FormKeyDownEvent(ByRef KeyCode As Integer, ByRef Shift As Integer)
        On Error GoTo ErrHandler

        ' F12 is ignored while any import, TDS export or multi-cell automatic process is running.
        If KeyCode = System.Windows.Forms.Keys.F12 And Shift = 0 _
                And (importall > 0 Or ExportDataToTDS > 0 Or Mult_cell_Auto_proc > 0) Then Exit Sub

        If KeyCode = System.Windows.Forms.Keys.F12 And Shift = 0 Then
            ' If a list or text editor is open, focus goes back to the grid and pending messages
            ' are processed before the row check, so the editor's focus-change events run first.
            If lstsalaryitems.Visible Or txtinput.Visible Then
                SetBackFocus(msfg1)
                System.Windows.Forms.Application.DoEvents()
            End If
            checkforaddrow(msfg1, False)
            ' Billing windows close through the exit button, and the others through OK. If the
            ' window is gone afterwards, the key is used up.
            If IsBilling = 1 Then
                Call cmdExit_Click(cmdExit, New System.EventArgs())
                If Not IsFormLoaded("Frmsal1", "") Then KeyCode = 0
            Else
                Call picok_Click(picok, New System.EventArgs())
                If Not IsFormLoaded("Frmsal1", "") Then KeyCode = 0
            End If
        End If

        If KeyCode = System.Windows.Forms.Keys.R And Shift = 2 Then

            frmmain.mnucalculator_Click()

        End If


        ' On key down, Alt+O is only used up when OK is hidden. The OK click itself is made in
        ' FormKeyUpEvent.
        If KeyCode = Keys.O And (Shift And 4) > 0 Then
            If Not picok.Visible Then
                KeyCode = 0
            End If
        ElseIf KeyCode = Keys.D And (Shift And 4) > 0 Then
            If picdelete.Visible Then
                Call picdelete_Click(picdelete, New System.EventArgs())
            Else
                KeyCode = 0
            End If
        ElseIf KeyCode = Keys.P And (Shift And 4) > 0 Then
            If ImgPrint.Visible Then
                ImgPrint_Click(ImgPrint, New System.EventArgs())
            Else
                KeyCode = 0
            End If
        ElseIf KeyCode = System.Windows.Forms.Keys.F9 And Shift = 0 Then
        ElseIf KeyCode = Keys.F1 And Shift = 0 Then
            If ImgHelp.Visible Then
                'Tool tip of Subtable window
                cmdTooltip_Click()
            Else
                ' When the help icon is hidden, F1 starts the external help program. Setup option
                ' 2 must first pass the ST_HELP feature check.
                If InstalledSetupOption = 2 Then
                    If Not ChkFeatureAvailable(Me, "ST_HELP", True, False) Then Exit Sub
                End If
                Call CheckAndShell(curdir1 & "\ST Help\WinHelp.exe", "", False, AppWinStyle.NormalFocus, -1, "")
            End If
        ElseIf IsBilling = 1 Then
            If KeyCode = System.Windows.Forms.Keys.N And Shift = 2 Then
                KeyCode = 0
                Call cmdNew_Click(cmdNew, New System.EventArgs())
            ElseIf KeyCode = System.Windows.Forms.Keys.S And Shift = 2 Then
                KeyCode = 0
                Call cmdsave_Click(cmdsave, New System.EventArgs())
            End If
        Else
            ' For non-billing windows, Ctrl+Z and Ctrl+Y run the form's undo and redo. KeyCode is
            ' zeroed first.
            If KeyCode = System.Windows.Forms.Keys.Z And Shift = 2 Then
                KeyCode = 0
                Call frmSalUndoEvent()
            ElseIf KeyCode = System.Windows.Forms.Keys.Y And Shift = 2 Then
                KeyCode = 0
                Call frmSalRedoEvent()
            End If
        End If
        ' If a handler above closed and disposed the form, the key is used up so the caller does
        ' not go on with it.
        If Me.IsDisposed Then
            KeyCode = 0
        End If

        Exit Sub
ErrHandler:
        MsgLog(Err.Description & Space(10) & "FormKeyDownEvent", False, True)
    End Sub

    Public Sub FormKeyUpEvent(ByRef KeyCode As Integer, ByRef Shift As Integer)
        On Error GoTo ErrHandler
        'single procedure for view tool of 3cda, 3cea and sub tables
        Code_Grid_KeyDown(KeyCode, Shift, msfg1, Me.Name)
        ' Alt+O clicks OK here on key up, and only when OK is visible. Alt+D clicks delete when it
        ' is visible.
        If KeyCode = Keys.O And (Shift And 4) > 0 Then
            If picok.Visible Then
                Call picok_Click(picok, New System.EventArgs())
            Else
                KeyCode = 0
            End If
        ElseIf KeyCode = Keys.D And (Shift And 4) > 0 Then
            If picdelete.Visible Then
                Call picdelete_Click(picdelete, New System.EventArgs())
            Else
                KeyCode = 0
            End If
        End If

        Exit Sub
ErrHandler:
        MsgLog(Err.Description + Space(10) + "FormKeyUpEvent", False, True)
    End Sub

    Public Sub FormKeyPressEvent(ByRef KeyAscii As Integer)
        ' classification :  Frmsal1 intitializeForm of frmSal1_keypress eventproc
        ' purpose and logic of procedure : to display ValidListItems in locked lists after user press Escape
        On Error GoTo ErrHandler
        ' Only Escape is handled; every other key passes through unchanged.
        If KeyAscii = System.Windows.Forms.Keys.Escape Then
            If txtinput.Visible = True Then
                ' If the text editor can restore the cell's old value, Escape is used up, the
                ' tooltip is hidden and focus returns to the grid.
                If oldvalue_for_escapepress(msfg1, txtinput, lstsalaryitems, rowsel, colsel) Then
                    KeyAscii = 0
                    pictooltip.Visible = False
                    lbltooltip.Visible = False
                    If msfg1.Visible Then
                        msfg1.Focus()
                    End If
                    Exit Sub
                End If
            End If

            If lstsalaryitems.Visible = True Then

                Dim strtemp As String
                ' Columns 11 and 15 of the current row give the validity string. A string starting
                ' with "L" combined with a "P" control for this column in column 10 marks a locked
                ' list cell.
                strtemp = checkfordatavalidity(Trim(msfg1.TextMatrix(rowsel, 11)), Trim(msfg1.TextMatrix(rowsel, 15)), -1)
                Call CheckAndChangeLockedCellToEdit(msfg1, strtemp, rowsel, colsel)
                If Mid(UCase(Trim(strtemp)), 1, 1) = "L" And ThisColHasControl(msfg1.TextMatrix(rowsel, 10), "P", colsel, "", False) Then
                    If LockedListLostfocus(msfg1, rowsel, colsel, rssublist, txtinput, lstsalaryitems) Then
                        ' When the locked list can give up focus, an Enter keypress is sent to it
                        ' to commit the selection.
                        Call lstsalaryitems_KeyPress(lstsalaryitems, New System.Windows.Forms.KeyPressEventArgs(Chr(System.Windows.Forms.Keys.Return)), False)
                    Else
                        ' If the empty-list check has already handled focus, the list is left as
                        ' it is. Otherwise the list is hidden and the text box is placed over the
                        ' cell.
                        If LockedListFocusIfEmpty(msfg1, txtinput, lstsalaryitems, rowsel, colsel, rssublist, False, "", False) Then Exit Sub
                        lstsalaryitems.Visible = False
                        Call placetxtinput(msfg1, txtinput, rowsel, colsel)
                    End If
                Else
                    lstsalaryitems.Visible = False
                    Call placetxtinput(msfg1, txtinput, rowsel, colsel)
                End If
            Else
                If lbltooltip.Visible = True Then
                    pictooltip.Visible = False
                    lbltooltip.Visible = False
                    Call lstsalaryitems_position(0, lbltooltip)
                Else
                    ' With no editor or tooltip open, Escape tidies the grid's added and blank
                    ' rows and puts focus back on the current input cell.
                    checkforaddrow(msfg1, 0)
                    removeblankrow(msfg1, False, False, 0, False)
                    focusinputcell(msfg1, txtinput, rowsel, colsel, False)
                End If
            End If

            Exit Sub
        End If
        Exit Sub
ErrHandler:
        MsgLog(Err.Description + Space(10) + "frmSal1_FormKeyPressEvent", False, True)
    End Sub

    Private Sub msfgxmlerr_KeyDownEvent(ByVal sender As System.Object, ByVal e As AxwingridCAERPV1.__wingrid_KeyDownEvent) Handles msfgxmlerr.KeyDownEvent
        On Error GoTo ErrHandler
        ' The grid tooltip is hidden first. The key then goes through the form's shortcut logic,
        ' and any zeroing of KeyCode is written back into e.keyCode.
        If lblgtooltip.Visible = True Then lblgtooltip.Visible = False
        Me.FormKeyDownEvent(e.keyCode, e.shift)
        Exit Sub
ErrHandler:
        MsgLog(Err.Description + Space(10) + "msfgxmlerr_KeyDownEvent", False, True)
    End Sub

    Private Sub msfgxmlerr_KeyPressEvent(ByVal sender As System.Object, ByVal e As AxwingridCAERPV1.__wingrid_KeyPressEvent) Handles msfgxmlerr.KeyPressEvent
        On Error GoTo ErrHandler
        ' The key press goes through the form's Escape handling, and a zeroed KeyAscii is written
        ' back into e.keyAscii.
        Me.FormKeyPressEvent(e.keyAscii)
        Exit Sub
ErrHandler:
        MsgLog(Err.Description + Space(10) + "msfgxmlerr_KeyPressEvent", False, True)
    End Sub

#End Region

End Class
