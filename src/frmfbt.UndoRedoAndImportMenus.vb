' Handles closing of frmfbt, undo and redo from the toolbar images, printing, the Excel export and
' import menus, and the Tally import menu choices. Undo and redo follow the same path: disable the
' image, set UndoEventInProgress to 1, either restore the editor text from OldValue_forUndoSave or
' call UndoEvent or RedoEvent, then simulate an Enter key press and call previousinputbox. Export
' and import handlers work on msfg_fbt when inchildwindow is True and that grid is visible, and on
' msfg1 otherwise. Each handler traps errors and passes them to msglog with a routine label
' instead of raising them.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class frmfbt
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every import menu handler passes this box to ImportFromXl_mnuClick alongside txtinput.
    ''' </summary>
    Public WithEvents txtdummy As System.Windows.Forms.TextBox


    ''' <summary>
    ''' Undoes form-level and shared state on close: drops the loaded flag and list entry, clears
    ''' undo data, resets the import flags and unloads the runtime reconcile options.
    ''' </summary>
    Private Sub frmfbt_FormClosed(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        On Error GoTo ErrHandler


        IsfrmfbtLoad = 0
        Unset_loadedformslist(Name)


        If GST_Software = 1 Then
            ' Integer division then multiply rounds down to a multiple of 15, e.g. (37 \ 15) * 15 =
            ' 30; values already a multiple of 15 are unchanged.
            xml_err_view = (xml_err_view \ 15) * 15
        End If
        ' These module-level values outlive the form, so they are reset on every close rather than
        ' left for the next opening.
        gstrannualsave = False
        ClearUndoGrid(Me, False, frmmain)
        SplSWGenRetFromMainWndw_4VC = 0
        mass_web_get_import = 0


        If GST_Software = 1 Then
            Dim lastIndex As Integer
            Dim xx As Integer
            ' Starting at 1 leaves element 0 of the control array in place; when UBound is 0 the
            ' loop body never runs.
            lastIndex = optReconcile.UBound
            For xx = 1 To lastIndex
                optReconcile.Unload(xx)
            Next xx
        End If
        CHKListbox = Nothing

        Exit Sub

ErrHandler:
        msglog(Err.Description & Space(10) & "Form_Unload", False, True)
    End Sub


    ''' <summary>
    ''' Runs undo for the given grid, in one of two ways: if the in-place editor is showing, its
    ''' text is put back from OldValue_forUndoSave; otherwise UndoEvent does the work.
    ''' </summary>
    Private Sub FrmFbtUndoEvent(ByRef msfg As AxwingridCAERPV1.Axwingrid)

        On Error GoTo ErrHandler
        Dim curenabled As Boolean
        ' The enabled state is saved so the editor path can restore it, because the image is
        ' disabled at once to block a second click while undo runs.
        curenabled = ImgUndo.Enabled
        ImgUndo.Enabled = False
        ImgUndo.Image = ImageFromFile(curdir1 & "\Icons\Undo_Disabled.ico")
        UndoEventInProgress = 1
        If txtinput.Visible = True Then

            ' Setting Text to the value it already holds raises no TextChanged. When both values
            ' are empty, the handler is called directly. Otherwise the text is cleared first, so
            ' that assigning, say, "5" over "5" still raises the event.
            If txtinput.Text = "" And OldValue_forUndoSave = "" Then
                txtinput_TextChanged(txtinput, New System.EventArgs())
            Else
                txtinput.Text = ""
                txtinput.Text = OldValue_forUndoSave
            End If

            ' A synthetic Enter key press commits the restored value through the normal key path
            ' before previousinputbox is given the current row and column.
            txtinput_KeyPress(txtinput, New System.Windows.Forms.KeyPressEventArgs(Chr(System.Windows.Forms.Keys.Return)))
            previousinputbox(msfg, txtinput, msfg.Row, msfg.Col)
            ' Only the editor path restores the saved image state; in the UndoEvent path the image
            ' is left disabled here.
            ImgUndo.Enabled = curenabled
            If curenabled = False Then
                ImgUndo.Image = ImageFromFile(curdir1 & "\Icons\Undo_Disabled.ico")
            Else
                ImgUndo.Image = ImageFromFile(curdir1 & "\Icons\Undo_enabled.ico")
            End If
        Else
            ' The edit is committed only when UndoEvent returns True; on False, nothing further
            ' happens to the grid.
            If UndoEvent(Me, msfg, txtinput, False, False) = True Then
                txtinput_KeyPress(txtinput, New System.Windows.Forms.KeyPressEventArgs(Chr(System.Windows.Forms.Keys.Return)))
                previousinputbox(msfg, txtinput, msfg.Row, msfg.Col)
            End If
        End If
        UndoEventInProgress = 0
        Exit Sub
ErrHandler:
        ' The flag is also cleared on failure, so later edits are not treated as part of an undo.
        UndoEventInProgress = 0
        msglog(Err.Description & Space(10) & "FrmFbtUndoEvent", False, True)
    End Sub
    ''' <summary>
    ''' Mirrors FrmFbtUndoEvent but uses ImgRedo and RedoEvent; the editor branch likewise restores
    ''' OldValue_forUndoSave.
    ''' </summary>
    Private Sub FrmFbtRedoEvent(ByRef msfg As AxwingridCAERPV1.Axwingrid)
        On Error GoTo ErrHandler
        Dim curenabled As Boolean
        curenabled = ImgRedo.Enabled
        ImgRedo.Enabled = False
        ImgRedo.Image = ImageFromFile(curdir1 & "\Icons\Redo_Disabled.ico")
        UndoEventInProgress = 1

        If txtinput.Visible = True Then
            If txtinput.Text = "" And OldValue_forUndoSave = "" Then
                txtinput_TextChanged(txtinput, New System.EventArgs())
            Else
                txtinput.Text = ""
                txtinput.Text = OldValue_forUndoSave
            End If
            txtinput_KeyPress(txtinput, New System.Windows.Forms.KeyPressEventArgs(Chr(System.Windows.Forms.Keys.Return)))
            previousinputbox(msfg, txtinput, msfg.Row, msfg.Col)
            ImgRedo.Enabled = curenabled
            If curenabled = False Then
                ImgRedo.Image = ImageFromFile(curdir1 & "\Icons\Redo_Disabled.ico")
            Else
                ImgRedo.Image = ImageFromFile(curdir1 & "\Icons\Redo_enabled.ico")
            End If
        Else
            If RedoEvent(Me, msfg, txtinput) = True Then
                txtinput_KeyPress(txtinput, New System.Windows.Forms.KeyPressEventArgs(Chr(System.Windows.Forms.Keys.Return)))
                previousinputbox(msfg, txtinput, msfg.Row, msfg.Col)
            End If
        End If
        UndoEventInProgress = 0
        Exit Sub
ErrHandler:
        UndoEventInProgress = 0
        msglog(Err.Description & Space(10) & "FrmFbtRedoEvent", False, True)
    End Sub
    ''' <summary>
    ''' Printing is delegated entirely to picprint_Click.
    ''' </summary>
    Private Sub ImgPrint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ImgPrint.Click
        On Error GoTo ErrHandler

        picprint_Click()

        Exit Sub
ErrHandler: msglog(Err.Description & Space(10) & "ImgRedo_Click", False, True)
    End Sub


    ''' <summary>
    ''' Both toolbar images always act on msfg_fbt, whatever grid the menus would choose.
    ''' </summary>
    Private Sub ImgRedo_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ImgRedo.Click
        On Error GoTo ErrHandler
        FrmFbtRedoEvent(msfg_fbt)
        Exit Sub
ErrHandler: msglog(Err.Description & Space(10) & "ImgRedo_Click", False, True)
    End Sub

    Private Sub ImgUndo_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ImgUndo.Click
        On Error GoTo ErrHandler
        FrmFbtUndoEvent(msfg_fbt)
        Exit Sub
ErrHandler: msglog(Err.Description & Space(10) & "ImgUndo_Click", False, True)
    End Sub

    ''' <summary>
    ''' Only records the chosen item's name in mnuOther.Tag; nothing is copied in this handler.
    ''' </summary>
    Public Sub mnucpy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnucpy.Click

        On Error GoTo ErrHandler
        mnuOther.Tag = mnucpy.Name
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "mnucpy_Click", False, True)
    End Sub

    ''' <summary>
    ''' Like mnucpy_Click, it only stores its own name in mnuOther.Tag.
    ''' </summary>
    Public Sub mnupst_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnupst.Click

        On Error GoTo ErrHandler
        mnuOther.Tag = mnupst.Name
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "mnupst_Click", False, True)
    End Sub
    ''' <summary>
    ''' Three cases, tested in order. A visible child grid exports msfg_fbt, named by
    ''' GetCurrentSubwindowName. Otherwise, outside a child window with special_sw_name "92E" and
    ''' ay_First_part 2021, the GST export runs. Any other case exports msfg1, named from cell (1,
    ''' 16). The True argument asks for data to be included.
    ''' </summary>
    Public Sub mnuExportWithData_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuExportWithData.Click
        On Error GoTo ErrHandler
        If inchildwindow = True And msfg_fbt.Visible = True Then
            ExportSubWindowFormatToExcel(Me, msfg_fbt, txtinput, lstsalaryitems, CommonDialog1Save, PBExportDesign, GetCurrentSubwindowName(msfg1, rowselsub), True, False, 0, True)
        ElseIf inchildwindow = False And special_sw_name = "92E" And ay_First_part >= 2020 Then
            ExportFormatToExcel_GST(True, "", True, "", False, True, "", 0)
        Else
            ExportSubWindowFormatToExcel(Me, msfg1, txtinput, lstsalaryitems, CommonDialog1Save, PBExportDesign, msfg1.TextMatrix(1, 16), True, True, 0, True)
        End If
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "mnuExportWithData_Click", False, True)
    End Sub
    ''' <summary>
    ''' Same three cases as mnuExportWithData_Click, with the data flag passed as False.
    ''' </summary>
    Public Sub mnuExportWithoutData_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuExportWithoutData.Click
        On Error GoTo ErrHandler
        If inchildwindow = True And msfg_fbt.Visible = True Then
            ExportSubWindowFormatToExcel(Me, msfg_fbt, txtinput, lstsalaryitems, CommonDialog1Save, PBExportDesign, GetCurrentSubwindowName(msfg1, rowselsub), False, False, 0, True)
        ElseIf inchildwindow = False And special_sw_name = "92E" And ay_First_part >= 2020 Then
            ExportFormatToExcel_GST(False, "", True, "", False, True, "", 0)
        Else
            ExportSubWindowFormatToExcel(Me, msfg1, txtinput, lstsalaryitems, CommonDialog1Save, PBExportDesign, msfg1.TextMatrix(1, 16), False, True, 0, True)
        End If
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "mnuExportWithoutData_Click", False, True)
    End Sub

    ''' <summary>
    ''' Passes False as the overwrite argument and -1 as the row. The last argument is True only
    ''' when msfg1 is used.
    ''' </summary>
    Public Sub mnuImportAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuImportAdd.Click
        On Error GoTo ErrHandler
        If inchildwindow = True And msfg_fbt.Visible = True Then
            ImportFromXl_mnuClick(Me, msfg_fbt, txtinput, txtdummy, lstsalaryitems, Prg1, False, -1, False)
        Else
            ImportFromXl_mnuClick(Me, msfg1, txtinput, txtdummy, lstsalaryitems, Prg1, False, -1, True)
        End If
        ' IsTallyImport is reset only by the plain add and overwrite handlers, not by the RC
        ' variants.
        IsTallyImport = 0
        Exit Sub

ErrHandler: msglog(Err.Description & Space(10) & "mnuImportAdd_Click", False, True)
    End Sub

    ''' <summary>
    ''' Differs from mnuImportAdd_Click only in passing rowsel instead of -1; mnuImportAddRC1_Click
    ''' makes the identical calls.
    ''' </summary>
    Public Sub mnuImportAddRC_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuImportAddRC.Click
        On Error GoTo ErrHandler
        If inchildwindow = True And msfg_fbt.Visible = True Then
            ImportFromXl_mnuClick(Me, msfg_fbt, txtinput, txtdummy, lstsalaryitems, Prg1, False, rowsel, False)
        Else
            ImportFromXl_mnuClick(Me, msfg1, txtinput, txtdummy, lstsalaryitems, Prg1, False, rowsel, True)
        End If
        Exit Sub

ErrHandler: msglog(Err.Description & Space(10) & "mnuImportAddRC_Click", False, True)
    End Sub

    Public Sub mnuImportAddRC1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuImportAddRC1.Click
        On Error GoTo ErrHandler
        If inchildwindow = True And msfg_fbt.Visible = True Then
            ImportFromXl_mnuClick(Me, msfg_fbt, txtinput, txtdummy, lstsalaryitems, Prg1, False, rowsel, False)
        Else
            ImportFromXl_mnuClick(Me, msfg1, txtinput, txtdummy, lstsalaryitems, Prg1, False, rowsel, True)
        End If
        Exit Sub

ErrHandler: msglog(Err.Description & Space(10) & "mnuImportAddRC1_Click", False, True)
    End Sub

    ''' <summary>
    ''' Same grid choice as mnuImportAdd_Click, but with True as the overwrite argument.
    ''' </summary>
    Public Sub mnuImportOverwrite_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuImportOverwrite.Click
        On Error GoTo ErrHandler
        If inchildwindow = True And msfg_fbt.Visible = True Then
            ImportFromXl_mnuClick(Me, msfg_fbt, txtinput, txtdummy, lstsalaryitems, Prg1, True, -1, False)
        Else
            ImportFromXl_mnuClick(Me, msfg1, txtinput, txtdummy, lstsalaryitems, Prg1, True, -1, True)
        End If
        IsTallyImport = 0
        Exit Sub

ErrHandler: msglog(Err.Description & Space(10) & "mnuImportOverwrite_Click", False, True)
    End Sub

    ''' <summary>
    ''' Overwrite counterpart of mnuImportAddRC_Click, passing rowsel; mnuImportOverwriteRC1_Click
    ''' is identical.
    ''' </summary>
    Public Sub mnuImportOverwriteRC_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuImportOverwriteRC.Click
        On Error GoTo ErrHandler
        If inchildwindow = True And msfg_fbt.Visible = True Then
            ImportFromXl_mnuClick(Me, msfg_fbt, txtinput, txtdummy, lstsalaryitems, Prg1, True, rowsel, False)
        Else
            ImportFromXl_mnuClick(Me, msfg1, txtinput, txtdummy, lstsalaryitems, Prg1, True, rowsel, True)
        End If
        Exit Sub

ErrHandler: msglog(Err.Description & Space(10) & "mnuImportOverwriteRC_Click", False, True)
    End Sub

    Public Sub mnuImportOverwriteRC1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuImportOverwriteRC1.Click
        On Error GoTo ErrHandler
        If inchildwindow = True And msfg_fbt.Visible = True Then
            ImportFromXl_mnuClick(Me, msfg_fbt, txtinput, txtdummy, lstsalaryitems, Prg1, True, rowsel, False)
        Else
            ImportFromXl_mnuClick(Me, msfg1, txtinput, txtdummy, lstsalaryitems, Prg1, True, rowsel, True)
        End If
        Exit Sub

ErrHandler: msglog(Err.Description & Space(10) & "mnuImportOverwriteRC1_Click", False, True)
    End Sub

    Private Sub picExcelImport_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles picExcelImport.Click

        On Error GoTo ErrHandler
        ' And binds tighter than Or, so this reads GST_Software = 1 Or (special_sw_name = "92E"
        ' And ay_First_part >= 2020). For example, GST_Software 0 with "92E" and 2019 skips the
        ' call.
        If GST_Software = 1 Or special_sw_name = "92E" And ay_First_part >= 2020 Then
            SetExcelVisibilityForUploadedSW(False)
        End If


        ' Under GST, when neither "$%XLFXD$%" appears in header cell (0, 27) nor "±E±" in the
        ' cleaned cell (0, 20), the click prints instead of opening the import menu. Both tests
        ' ignore case.
        If GST_Software = 1 And InStr(1, msfg_fbt.TextMatrix(0, 27), "$%XLFXD$%", CompareMethod.Text) = 0 And InStr(1, remove_imported_sw_identity(msfg_fbt.TextMatrix(0, 20)), "±E±", CompareMethod.Text) = 0 Then
            picprint_Click()
        Else
            ' The image sits inside fradummy, so the frame's offsets are added to place the popup
            ' 24 units below the image's bottom edge.
            ShowPopupMenu(fradummy.Left + picExcelImport.Left, fradummy.Top + picExcelImport.Top + picExcelImport.Height + 24, Me, mnuSwXlImport, False)
        End If

        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "picExcelImport_Click", False, True)
    End Sub

    Private Sub frmfbt_Deactivate(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Me.Deactivate

        On Error GoTo ErrHandler
        midChildTabAvoid()

        Exit Sub
ErrHandler: msglog(Err.Description & Space(10) & "Form_Deactivate", False, True)
    End Sub

    ''' <summary>
    ''' GetIndex finds which element of the menu array was clicked; that element's Tag, trimmed and
    ''' upper-cased, becomes the shared choice.
    ''' </summary>
    Public Sub mnutallyimp_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles mnutallyimp.Click
        Dim Index As Integer = mnutallyimp.GetIndex(eventSender)
        On Error GoTo ErrHandler
        mnutallyimpmain.Tag = UCase(Trim(mnutallyimp(Index).Tag))
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "mnuTallyExtract_Click", False, True)
    End Sub

    ''' <summary>
    ''' Writes the same mnutallyimpmain.Tag as mnutallyimp_Click, so the last item clicked in either
    ''' menu wins.
    ''' </summary>
    Public Sub mnutallymainimp_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles mnutallymainimp.Click
        Dim Index As Integer = mnutallymainimp.GetIndex(eventSender)
        On Error GoTo ErrHandler
        mnutallyimpmain.Tag = UCase(Trim(mnutallymainimp(Index).Tag))
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "mnutallymainimp_Click", False, True)
    End Sub


End Class
