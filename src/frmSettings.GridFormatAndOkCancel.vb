' Formats the settings grid and handles the OK and Cancel actions of the settings form.
' FormatOptGrid shades cells of option rows according to the level code in column 8. It then
' indents column 1 values by the dot depth of the option name in column 14, and calls PlaceCombo
' on each named row to draw dropdown and help icons. The OK handler checks the power-user and
' upload settings before saving. Both buttons close the form through the shared flag
' form_closed_in_code, which FormClosing reads and resets before it saves file and user settings,
' applies them and releases the lock file.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility

Partial Friend Class frmSettings
	Inherits System.Windows.Forms.Form

	'Form level variables

	Private Sub FormatOptGrid()
		'formats Options Grid
        On Error GoTo ErrorHandler


		Dim TempSting As String
		Dim iRow, i As Integer
		Dim iBlank_row As Integer
		Dim iOption_Name_Col As Integer
		Dim iSEl_Value_Col As Integer
		Dim iSEl_Option_Col As Integer
		Dim iinputtype_Col As Integer
		Dim iDispPosition_Col As Integer
		Dim iOption_List_Col As Integer
        Dim iHelpicon_Col As Integer
        Dim imodule_level_col As Integer

		' Column indexes for this routine only; PlaceCombo declares its own column numbers
		' separately.
		iBlank_row = 2
		iOption_Name_Col = 14
		iSEl_Value_Col = 1
		iSEl_Option_Col = 3
		iinputtype_Col = 4
		iDispPosition_Col = 22
		iOption_List_Col = 12
        iHelpicon_Col = 15
        imodule_level_col = 8

        ' Option Strict Off lets this string convert implicitly to the numeric minimum row height.
        MsfgOptionsGrid.RowHeightMin = "340"

        ' Repeat fill makes every Cell* assignment below apply to the whole Row..RowSel by
        ' Col..ColSel range, not only the current cell.
        MsfgOptionsGrid.FillStyle = wingridCAERPV1.FlexFillStyleConstants.flexFillRepeat

        ' Row 2 is selected across every column (0 to Cols-1), so it gets one background and a
        ' bold font.
        MsfgOptionsGrid.Row = iBlank_row
        MsfgOptionsGrid.RowSel = iBlank_row
        MsfgOptionsGrid.Col = 0
        MsfgOptionsGrid.ColSel = MsfgOptionsGrid.Cols - 1
        MsfgOptionsGrid.CellBackColor = VB6.TranslateColor(&H80000005)
        MsfgOptionsGrid.CellFontBold = True

        ' Option rows start at 3, and only rows with text in column 12 are styled. Rows with text
        ' in column 15 get per-level cell shading; the rest are shaded across the full row with a
        ' dark red font.
        For iRow = 3 To MsfgOptionsGrid.Rows - 1
            If VB.Trim(MsfgOptionsGrid.get_TextMatrix(iRow, iOption_List_Col)) <> "" Then
                If VB.Trim(MsfgOptionsGrid.get_TextMatrix(iRow, iHelpicon_Col)) <> "" Then

                    ' The trimmed, upper-cased level code picks the cells: F shades columns 3 and
                    ' 22, P shades 4 and 22, the opt_PrgAndUserLevel code shades only 4, U shades
                    ' 3 and 4, and any other code, blank included, shades only 22.
                    MsfgOptionsGrid.Row = iRow
                    MsfgOptionsGrid.RowSel = iRow
                    'Highliting cell for other module level fields
                    If VB.UCase(VB.Trim(MsfgOptionsGrid.get_TextMatrix(iRow, imodule_level_col))) = "F" Then
                        MsfgOptionsGrid.Col = iSEl_Option_Col
                        MsfgOptionsGrid.ColSel = iSEl_Option_Col
                        MsfgOptionsGrid.CellBackColor = VB6.TranslateColor(&HF0FFFF)
                        MsfgOptionsGrid.Col = iDispPosition_Col
                        MsfgOptionsGrid.ColSel = iDispPosition_Col
                        MsfgOptionsGrid.CellBackColor = VB6.TranslateColor(&HF0FFFF)

                    ElseIf VB.UCase(VB.Trim(MsfgOptionsGrid.get_TextMatrix(iRow, imodule_level_col))) = "P" Then
                        MsfgOptionsGrid.Col = iinputtype_Col
                        MsfgOptionsGrid.ColSel = iinputtype_Col
                        MsfgOptionsGrid.CellBackColor = VB6.TranslateColor(&HF0FFFF)
                        MsfgOptionsGrid.Col = iDispPosition_Col
                        MsfgOptionsGrid.ColSel = iDispPosition_Col
                        MsfgOptionsGrid.CellBackColor = VB6.TranslateColor(&HF0FFFF)

                    ElseIf VB.UCase(VB.Trim(MsfgOptionsGrid.get_TextMatrix(iRow, imodule_level_col))) = opt_PrgAndUserLevel Then
                        MsfgOptionsGrid.Col = iinputtype_Col
                        MsfgOptionsGrid.ColSel = iinputtype_Col
                        MsfgOptionsGrid.CellBackColor = VB6.TranslateColor(&HF0FFFF)
                    ElseIf VB.UCase(VB.Trim(MsfgOptionsGrid.get_TextMatrix(iRow, imodule_level_col))) = "U" Then
                        MsfgOptionsGrid.Col = iSEl_Option_Col
                        MsfgOptionsGrid.ColSel = iSEl_Option_Col
                        MsfgOptionsGrid.CellBackColor = VB6.TranslateColor(&HF0FFFF)
                        MsfgOptionsGrid.Col = iinputtype_Col
                        MsfgOptionsGrid.ColSel = iinputtype_Col
                        MsfgOptionsGrid.CellBackColor = VB6.TranslateColor(&HF0FFFF)
                    Else
                        MsfgOptionsGrid.Col = iDispPosition_Col
                        MsfgOptionsGrid.ColSel = iDispPosition_Col
                        MsfgOptionsGrid.CellBackColor = VB6.TranslateColor(&HF0FFFF)
                    End If
                Else
                    ' No text in column 15, so the whole row from column 0 to Cols-1 is shaded and
                    ' given the dark red font.
                    MsfgOptionsGrid.Row = iRow
                    MsfgOptionsGrid.RowSel = iRow
                    MsfgOptionsGrid.Col = 0
                    MsfgOptionsGrid.ColSel = MsfgOptionsGrid.Cols - 1
                    MsfgOptionsGrid.CellBackColor = VB6.TranslateColor(&HF0FFFF)
                    MsfgOptionsGrid.CellForeColor = VB6.TranslateColor(VB.RGB(75, 0, 0))
                End If
            End If
        Next iRow


        ' The second pass runs after all shading. It touches only rows whose option name in column
        ' 14 is not blank.
        For iRow = 3 To MsfgOptionsGrid.Rows - 1

            'make the lengths of the strings in the option name
            'equal except the beginning spaces. Needed for alignment
            If Trim(MsfgOptionsGrid.get_TextMatrix(iRow, iOption_Name_Col)) <> "" Then
                'Handle the situation when the string contains decimal
                i = Len(VB.Trim(MsfgOptionsGrid.get_TextMatrix(iRow, iOption_Name_Col))) - Len(Replace(VB.Trim(MsfgOptionsGrid.get_TextMatrix(iRow, iOption_Name_Col)), ".", ""))
                ' i, set just above, counts the dots in the trimmed option name as its length
                ' minus its length with dots removed. For example, '2.1.3' gives 5-3=2, so column
                ' 1 gets 6 leading spaces. A name with no dot only has its column 1 value trimmed.
                If i = 0 Then
                    MsfgOptionsGrid.set_TextMatrix(iRow, iSEl_Value_Col, VB.Trim(MsfgOptionsGrid.get_TextMatrix(iRow, iSEl_Value_Col)))
                Else
                    ' Column 1 is trimmed before the spaces are added, so formatting the grid
                    ' again doesn't pile up indentation.
                    TempSting = VB.Space(i * 3)
                    MsfgOptionsGrid.set_TextMatrix(iRow, iSEl_Value_Col, TempSting & Trim(MsfgOptionsGrid.get_TextMatrix(iRow, iSEl_Value_Col)))
                End If
                ' PlaceCombo runs only for named rows, after their column 1 text is final.
                PlaceCombo(iRow)

            End If
        Next iRow

        ' Selecting from (0,0) to the last row and column makes the repeat fill apply left-center
        ' alignment to every cell.
        MsfgOptionsGrid.Col = 0
        MsfgOptionsGrid.Row = 0
        MsfgOptionsGrid.ColSel = MsfgOptionsGrid.Cols - 1
        MsfgOptionsGrid.RowSel = MsfgOptionsGrid.Rows - 1
        MsfgOptionsGrid.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignLeftCenter

        ' HideOtherOptions runs last, after shading, icons and alignment are all set.
        Call HideOtherOptions()

        Exit Sub

ErrorHandler:
        ' The log entry gets the routine name after ten spaces. Formatting applied before the
        ' failure stays on the grid.
        msglog((Err.Description & Space(10) & "FormatOptGrid"), False, True)

    End Sub
    ''' <summary>
    ''' Draws a right-aligned dropdown icon in column 3 and/or 4 of iRow when column 11 contains P
    ''' and the validation data for column 22's value contains L or D. P and F codes get only column
    ''' 3, U gets only column 4, and opt_PrgAndUserLevel or any other code gets both. Any row with
    ''' text in column 0 also gets a help bitmap in column 2. Icons load from the Icons folder under
    ''' curdir1.
    ''' </summary>
    Private Sub PlaceCombo(ByRef iRow As Integer)
        On Error GoTo ErrorHandler

        Dim levelMustbeP As Integer
        Dim PrgLvlCol As Integer
        Dim module_level_col As Integer
        Dim iDispPosition_Col As Integer
        Dim iinputtype_Col As Integer
        Dim iSEl_Option_Col As Integer
        Dim iSEl_Value_Col As Integer
        Dim iHelp As Integer

        levelMustbeP = 0
        PrgLvlCol = 11
        iDispPosition_Col = 12
        module_level_col = 8
        iinputtype_Col = 3
        iSEl_Option_Col = 4
        iDispPosition_Col = 22
        iSEl_Value_Col = 1
        iHelp = 2
        ' This file has no Option Compare, so InStr compares case-sensitively; a P anywhere in
        ' column 11 qualifies, but a lowercase p does not.
        If InStr(1, MsfgOptionsGrid.get_TextMatrix(iRow, PrgLvlCol), "P") > 0 Then
            If InStr(1, get_InputValidationdata(MsfgOptionsGrid.get_TextMatrix(iRow, iDispPosition_Col)), "L") > 0 Or InStr(1, get_InputValidationdata(MsfgOptionsGrid.get_TextMatrix(iRow, iDispPosition_Col)), "D") > 0 Then

                MsfgOptionsGrid.Row = iRow
                If VB.UCase(VB.Trim(MsfgOptionsGrid.get_TextMatrix(iRow, module_level_col))) = "P" Then
                    MsfgOptionsGrid.Col = iinputtype_Col
                    MsfgOptionsGrid.CellPictureAlignment = wingridCAERPV1.FlexPictureAlignmentConstants.flexAlignRightCenter
                    MsfgOptionsGrid.CellPicture = WingridCellPicture((curdir1 & "\Icons\cmb1.ico"))


                ElseIf VB.UCase(VB.Trim(MsfgOptionsGrid.get_TextMatrix(iRow, module_level_col))) = opt_PrgAndUserLevel Then
                    MsfgOptionsGrid.Col = iinputtype_Col
                    MsfgOptionsGrid.CellPictureAlignment = wingridCAERPV1.FlexPictureAlignmentConstants.flexAlignRightCenter
                    MsfgOptionsGrid.CellPicture = WingridCellPicture((curdir1 & "\Icons\cmb1.ico"))
                    MsfgOptionsGrid.Col = iSEl_Option_Col
                    MsfgOptionsGrid.CellPictureAlignment = wingridCAERPV1.FlexPictureAlignmentConstants.flexAlignRightCenter
                    MsfgOptionsGrid.CellPicture = WingridCellPicture((curdir1 & "\Icons\cmb1.ico"))
                ElseIf VB.UCase(VB.Trim(MsfgOptionsGrid.get_TextMatrix(iRow, module_level_col))) = "U" Then
                    MsfgOptionsGrid.Col = iSEl_Option_Col
                    MsfgOptionsGrid.CellPictureAlignment = wingridCAERPV1.FlexPictureAlignmentConstants.flexAlignRightCenter
                    MsfgOptionsGrid.CellPicture = WingridCellPicture((curdir1 & "\Icons\cmb1.ico"))
                ElseIf VB.UCase(VB.Trim(MsfgOptionsGrid.get_TextMatrix(iRow, module_level_col))) = "F" Then
                    MsfgOptionsGrid.Col = iinputtype_Col
                    MsfgOptionsGrid.CellPictureAlignment = wingridCAERPV1.FlexPictureAlignmentConstants.flexAlignRightCenter
                    MsfgOptionsGrid.CellPicture = WingridCellPicture((curdir1 & "\Icons\cmb1.ico"))

                Else
                    MsfgOptionsGrid.Col = iinputtype_Col
                    MsfgOptionsGrid.CellPictureAlignment = wingridCAERPV1.FlexPictureAlignmentConstants.flexAlignRightCenter
                    MsfgOptionsGrid.CellPicture = WingridCellPicture((curdir1 & "\Icons\cmb1.ico"))
                    MsfgOptionsGrid.Col = iSEl_Option_Col
                    MsfgOptionsGrid.CellPictureAlignment = wingridCAERPV1.FlexPictureAlignmentConstants.flexAlignRightCenter
                    MsfgOptionsGrid.CellPicture = WingridCellPicture((curdir1 & "\Icons\cmb1.ico"))

                End If

            End If
        End If
        ' levelMustbeP is 0 and serves as a column index here, so nonblank text in column 0 adds
        ' the help bitmap.
        If VB.UCase(VB.Trim(MsfgOptionsGrid.get_TextMatrix(iRow, levelMustbeP))) <> "" Then
            MsfgOptionsGrid.Row = iRow
            MsfgOptionsGrid.Col = iHelp
            MsfgOptionsGrid.CellPictureAlignment = wingridCAERPV1.FlexPictureAlignmentConstants.flexAlignRightCenter
            MsfgOptionsGrid.CellPicture = WingridCellPicture((curdir1 & "\Icons\THelp.bmp"))
        End If


        Exit Sub
ErrorHandler:
        msglog((Err.Description & Space(10) & "PlaceCombo"), False, True)

    End Sub

	''' <summary>
	''' Cancel does no saving of its own; any saving happens in FormClosing. form_closed_in_code
	''' tells FormClosing that the close came from code.
	''' </summary>
	Private Sub cmdOptCanc_Click()
        On Error GoTo ErrorHandler

        Dim form_set_by_code As Boolean = True

        form_closed_in_code = True
        AvoidfrmActivated = 1
        ' AvoidfrmActivated is 1 only while Select runs, and Select runs only when no window
        ' handle exists yet.
        If Not Me.IsHandleCreated Then Me.Select()
        AvoidfrmActivated = 0
        Me.Close()
        ' The local flag is cleared only after Close returns, so the handler resets the shared
        ' flag only when the failure came before or during the close.
        form_set_by_code = False
        Exit Sub

ErrorHandler:
        msglog((Err.Description & Space(10) & "cmdOptCanc_Click"), False, True)
        If form_set_by_code Then form_closed_in_code = False

    End Sub
    Public Sub cmdOptOk_Click()
        On Error GoTo ErrorHandler

        Dim GSPSerialNo As String
        Dim irownum As Integer

        Dim form_set_by_code As Boolean = True

        ' A grpTypeDisplayed of -1 skips all checks and saving, and the form just closes.
        If grpTypeDisplayed <> -1 Then
            ' When PowerUserLogicReq is YES and flgBigFirmSettings isn't 1, a blank PowerUser
            ' value blocks OK: message 1142 shows and the form stays open.
            If UCase(Trim(GetCurSetting(MsfgOptionsGrid, "PowerUserLogicReq", 0))) = "YES" Then
                If flgBigFirmSettings <> 1 Then
                    If Trim(GetCurSetting(MsfgOptionsGrid, "PowerUser", 0)) = "" Then
                        MsgWelrezo("1142")
                        Exit Sub
                    End If
                End If
            End If
            ' The upload checks run only when GST_Software is 1 and GSP_UPLOAD_METHOD reads YES at
            ' index 0 or 1.
            If GST_Software = 1 Then
                If UCase(Trim(GetCurSetting(MsfgOptionsGrid, "GSP_UPLOAD_METHOD", 0))) = "YES" _
                        Or UCase(Trim(GetCurSetting(MsfgOptionsGrid, "GSP_UPLOAD_METHOD", 1))) = "YES" Then

                    GSPSerialNo = ""
                    ' GSPSerialNo is filled from the server settings grid by argument, which is
                    ' why it is reset to blank first.
                    GetCompInfoFromGrid(MDIItax.Msfg_ServerSetting, "GSP_OTP_SLNOWEBID", GSPSerialNo)
                    If Trim(GSPSerialNo) = "" Then
                        ' Blank serial: if the copy isn't allowed, the GSP_UPLOAD_METHOD row
                        ' (looked up by column 15) is reset to No in column 4, column 1 is cleared
                        ' and message 1753 shows. Otherwise frmblankforms opens modally with
                        ' impcon 38, and the serial is read again afterwards.
                        If isThisCopyAllowed(True) = False Then
                            irownum = getrownum("GSP_UPLOAD_METHOD", 15, MsfgOptionsGrid, 1)
                            MsfgOptionsGrid.set_TextMatrix(irownum, 4, "No")
                            MsfgOptionsGrid.set_TextMatrix(irownum, 1, "")
                            MsgWelrezo("1753")
                        Else
                            impcon = 38
                            frmblankforms.ShowDialog()
                            If IsFormLoaded("frmblankforms") Then
                                Disposeforms(frmblankforms)
                            End If
                            ' impcon goes back to 0 once the dialog is closed and disposed.
                            impcon = 0
                            GetCompInfoFromGrid(MDIItax.Msfg_ServerSetting, "GSP_OTP_SLNOWEBID", GSPSerialNo)

                            ' Still blank after the dialog: same reset with message 1770. None of
                            ' these branches exit, so saving goes on with the reset value.
                            If Trim(GSPSerialNo) = "" Then
                                irownum = getrownum("GSP_UPLOAD_METHOD", 15, MsfgOptionsGrid, 1)
                                MsfgOptionsGrid.set_TextMatrix(irownum, 4, "No")
                                MsfgOptionsGrid.set_TextMatrix(irownum, 1, "")
                                MsgWelrezo("1770")
                            End If
                        End If
                    Else
                        ' Serial present but copy not allowed: only message 1771 shows, and the
                        ' grid is left as it is.
                        If isThisCopyAllowed(True) = False Then
                            MsgWelrezo("1771")
                        End If
                    End If
                End If
            End If


            ' When PowerUserLogicReq is NO and a power user is set, GetCurSetting is called with
            ' True for index 1; its return value is not used.
            If UCase(Trim(GetCurSetting(MsfgOptionsGrid, "PowerUserLogicReq", 0))) = "NO" Then
                If Trim(GetCurSetting(MsfgOptionsGrid, "PowerUser", 0)) <> "" Then
                    GetCurSetting(MsfgOptionsGrid, "PowerUser", 1, True)
                End If
            End If
            ' All-files settings are saved only when CanEdit is 1, either directly when
            ' ForLockCheck is 1 or only after CheckFileLock(8, True) returns False.
            If CanEdit = 1 Then
                If ForLockCheck = 1 Then
                    SaveAllFileSettings(MsfgOptionsGrid)
                Else
                    If CheckFileLock(8, True) = False Then
                        SaveAllFileSettings(MsfgOptionsGrid)
                    End If
                End If
            End If

            ' File and user settings are saved after each OK that passes the power-user check, and
            ' ApplySettings runs after all the saves.
            SaveCurFileSettings(MsfgOptionsGrid)
            SaveCurUserSettings(MsfgOptionsGrid)

            ApplySettings()

        End If

        ' form_set_by_code is still True at this point. Close raises FormClosing, which runs the
        ' same save sequence again when grpTypeDisplayed is not -1.
        If form_set_by_code Then
            form_closed_in_code = True
            AvoidfrmActivated = 1
            If Not Me.IsHandleCreated Then Me.Select()
            AvoidfrmActivated = 0
            Me.Close()
            form_set_by_code = False
        End If
        Exit Sub
ErrorHandler:
        msglog((Err.Description & Space(10) & "cmdOptOk_Click"), False, True)
        If form_set_by_code Then form_closed_in_code = False

    End Sub

    ''' <summary>
    ''' Runs for every close, whether by button or otherwise. Cancel is copied from eventArgs and
    ''' written back unchanged, so nothing here stops the close.
    ''' </summary>
    Private Sub frmSettings_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim Cancel As Boolean = eventArgs.Cancel
        Dim UnloadMode As System.Windows.Forms.CloseReason = eventArgs.CloseReason
        On Error GoTo ErrorHandler

        Dim showerror As Boolean

        showerror = False

        ' Takes the flag set by the buttons: showerror records that the close came from code, and
        ' the flag is reset so the next close starts clear.
        If form_closed_in_code Then
            showerror = True
            form_closed_in_code = False
        End If

        ' Same save order as OK: all-files settings under the edit and lock rules, then file and
        ' user settings, then ApplySettings.
        If grpTypeDisplayed <> -1 Then
            If CanEdit = 1 Then
                If ForLockCheck = 1 Then
                    SaveAllFileSettings(MsfgOptionsGrid)

                Else
                    If CheckFileLock(8, True) = False Then
                        SaveAllFileSettings(MsfgOptionsGrid)

                    End If
                End If
            End If
            SaveCurFileSettings(MsfgOptionsGrid)
            SaveCurUserSettings(MsfgOptionsGrid)
            ApplySettings()
        End If

        eventArgs.Cancel = Cancel
        ' The result of ifreeLockfile(8) serves both as the test and as the file number passed to
        ' FileClose; a value that evaluates to True is closed.
        If ifreeLockfile(8) Then
            FileClose(ifreeLockfile(8))
        End If
        ' With ForLockCheck at 1, the all-files settings lock text file under OtherData is deleted
        ' after the lock file is closed.
        If ForLockCheck = 1 Then
            DeleteFileNew(data_folder_path & "\OtherData\ConAllFilesSettingsLock.txt", "frmSettings_QueryUnload")
        End If

        eventArgs.Cancel = Cancel
        Exit Sub
ErrorHandler:
        ' The log uses the name frmSettings_QueryUnload, which differs from the handler's name.
        msglog((Err.Description & Space(10) & "frmSettings_QueryUnload"), False, True)
        If showerror Then form_closed_in_code = False
        eventArgs.Cancel = Cancel
    End Sub

    ''' <summary>
    ''' Index 0 runs OK and 1 runs Cancel; any other index does nothing.
    ''' </summary>
    Public Sub PicUserBtns_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PicUserBtns.Click
        Dim Index As Short = PicUserBtns.GetIndex(eventSender)
        On Error GoTo ErrorHandler


        Select Case Index
            Case 0
                cmdOptOk_Click()
            Case 1
                cmdOptCanc_Click()
        End Select

        Exit Sub
ErrorHandler:
        'menu name can be changed but control arra name will remain same
        msglog((Err.Description & Space(10) & "frmSettings-PicUserBtns_Click_" & CStr(Index)), False, True)

    End Sub
    ''' <summary>
    ''' Hides the options list whenever focus leaves it; its log entry names LostFocus.
    ''' </summary>
    Private Sub lstOpts_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstOpts.Leave
        On Error GoTo ErrorHandler

        lstOpts.Visible = False
        Exit Sub
ErrorHandler:
        msglog((Err.Description & Space(10) & "lstOpts_LostFocus"), False, True)

    End Sub

End Class
