' Handles three menu actions of the trial-balance form for the balance sheet and profit-and-loss
' views. The export routine opens a workbook from a template in Excel and fills five worksheets in
' a fixed order: balance sheet, its schedules, profit and loss, its schedules, then fixed-asset
' data. Before exporting it may change the previous-year view and print options and strips
' argument columns from both statement grids. The success path and the error handler share one
' RestoreSettings block that undoes these changes. The other two handlers switch the screen to the
' profit-and-loss view or lead back to the trial balance.
Option Strict Off
Option Explicit On
Imports TelvaNix.modTB
Imports TelvaNix.ModFilter
Imports TelvaNix.modFunction2
Imports TelvaNix.ModMain
Imports TelvaNix.modFunction3
Imports TelvaNix.modFunction
Imports TelvaNix.ModProcessFormula
Imports TelvaNix.filemodule

Partial Friend Class frmTB
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' ShowprintView only changes the wording of the signatories prompt and, when True, stops
	''' gridlines from being switched on in the exported sheets.
	''' </summary>
	Private Sub mnuExptoExlBsPl_Click(Optional ByRef ShowprintView As Boolean = False)
		On Error GoTo Err1
		
		Dim ShtName, Heading As String
		Dim I, TBLastRow As Integer
		Dim sOptPrevYrPrint, sOptPrevYrView As String
		Dim sOptPrevYrPrintEdit, sOptPrevYrViewEdit As String
		Dim NoSchedule As String
		Dim EditingPrevCol As Boolean
		Dim lPage As Integer
		Dim rowHeightText As String
		Dim MesgDisplayed As Boolean
		Dim pos_from, pos_to As Integer
		Dim lastExportRow As Integer
		Dim excel1, app1, wbk As System.Object
		Dim wks As Object
        Dim rng As Object
		Dim autoDeleteDispClm As Boolean
        Dim temp As Boolean
        Dim MsgText As String
        Dim argsDeleted As Boolean
        Dim hiddenGrid As Object
        Dim exportFailed As Boolean

        app1 = Nothing
        wks = Nothing

        ' A result of -1 raises the prompt; answering No opens signatories entry and leaves before
        ' any grid, setting or Excel object has been touched, so nothing needs restoring.
        If chk_signDetailsFilled() = -1 Then
            If ShowprintView Then
                MsgText = "You have not entered 'Signatories details'. " & vbNewLine & _
                          "Do you want to continue to see print preview without signatories details? " & vbNewLine & _
                          vbNewLine & "[Note: to enter Signatories details, go to 'View' > 'Final A/cs Data Entry']"
            Else
                MsgText = "You have not entered 'Signatories details'. " & vbNewLine & _
                        "Do you want to continue to export values to excel without signatories details? " & vbNewLine & _
                        vbNewLine & "[Note: to enter Signatories details, go to 'View' > 'Final A/cs Data Entry']"
            End If
            If MsgBoxvb6(MsgText, MsgBoxStyle.YesNo + MsgBoxStyle.Information, ProductTitle) = MsgBoxResult.No Then
                mnuSignDet_Click_event()
                Exit Sub
            End If
        End If

        ' A True result also ends the export before any state is changed.
        If OpenFixedAssetSWIfNotProper(ShowprintView) Then Exit Sub

        'Start code added on 26-05-2012
        Dim CmdLine As String = ""
        ' CmdLine is filled by the call; AutoRepair.exe from curdir1 is launched only when it
        ' comes back non-empty.
        DigitGroupingChange_GetCmdLine(CmdLine)
        If CmdLine <> "" Then
            CheckAndShell(curdir1 & "\AutoRepair.exe", CmdLine, False, AppWinStyle.NormalFocus, -1, "")
        End If
        'end code added on 26-05-2012

        Heading = lblpb.Text
        ' The caption saved in Heading is put back both after the page loop and in the error
        ' handler.
        lblpb.Text = "Export to Excel is in progress. Please wait...."

        lblpb.Visible = True
        lblpb.Refresh()
        pb1.Value = 0

        frapb.Visible = True
        pb1.Visible = True
        frapb.BringToFront()
        IncrmtProgressBar(pb1, 3, Nothing)
        lPage = 1
		
        CreateExcelappObject(excel1)

        excel1.SheetsInNewWorkbook = 4
        sOptPrevYrViewEdit = ""
        sOptPrevYrPrintEdit = ""

        TBLastRow = getTotalRowTB(MSFgTrialBal)
        sOptPrevYrView = GetOptionsGridValue(OptGrdPrevYrView)
        sOptPrevYrPrint = GetOptionsGridValue(OptGrdPrevYrPrint)
        'to modify the settings fromat to avoid exiting current application in between
        If Trim(MSFgTrialBal.get_TextMatrix(TBLastRow, 2)) = "" And Trim(MSFgTrialBal.get_TextMatrix(TBLastRow, 1)) = "" Then
            ' Reached only when the last trial-balance row is blank in columns 1 and 2. Each
            ' option that reads Yes is set to No, and "Yes" is kept in its Edit variable so the
            ' restore step can set it back.
            If UCase(sOptPrevYrPrint) = "YES" Then
                sOptPrevYrPrintEdit = "Yes"
                GetCurSetting(frmmain.MsfgInter(0), OptGrdPrevYrPrint, 2, True, "No", False)
            End If
            If UCase(sOptPrevYrView) = "YES" Then
                sOptPrevYrViewEdit = "Yes"
                GetCurSetting(frmmain.MsfgInter(0), OptGrdPrevYrView, 2, True, "No", False)
            End If
        End If
	
        ' Runs only when the two options differ and neither was changed above. The view option
        ' takes the print value and the grids are rebuilt while hidden. For example, view "No" and
        ' print "Yes" makes the view "Yes" for the export, keeps "No" in sOptPrevYrViewEdit and
        ' sets EditingPrevCol.
        If UCase(sOptPrevYrView) <> UCase(sOptPrevYrPrint) And (sOptPrevYrViewEdit = "" And sOptPrevYrPrintEdit = "") Then
            sOptPrevYrViewEdit = sOptPrevYrView
            GetCurSetting(frmmain.MsfgInter(0), OptGrdPrevYrView, 2, True, sOptPrevYrPrint, False)
            MsfgBS.Visible = False
            MsfgPL.Visible = False
            MainPLBSPrepare(False, False)
            EditingPrevCol = True
        End If

        ' Argument columns are removed from both grids. The header row offset is +2 for the
        ' balance sheet and +3 for profit and loss, and the same offsets are used when they are
        ' put back.
        putDeleteArg(MsfgBS, CStr(BSSchCol1) & "," & CStr(BSSchCol2), CStr(BSArgCol1) & "," & CStr(BSArgCol2), getrownum("header", 0, MsfgBS, 1) + 2)

        putDeleteArg(MsfgPL, CStr(PLSchCol1) & "," & CStr(PLSchCol2), CStr(PLArgCol1) & "," & CStr(PLArgCol2), getrownum("header", 0, MsfgPL, 1) + 3)
        ' Set only after both removals, so an error raised earlier never triggers
        ' putDeletedArgBack.
        argsDeleted = True

        'if row height for any schedule is different then convert it to default resizable
        MsfgSch.set_RowHeight(-1, 0)

        ' Rows whose schedule number gives "YES" for sFxdAsstResName keep the height from the -1
        ' call above; all other rows get the standard rowheight.
        For I = 0 To MsfgSch.Rows - 1
            If getArgColVal(sFxdAsstResName, Trim(MsfgSch.get_TextMatrix(I, SchOrgNumCol))) <> "YES" Then
                MsfgSch.set_RowHeight(I, rowheight)
            End If
        Next I

        '--------------------------------------------
        NoSchedule = ""
        ' The year label is ay_First_part - 1, a dash, then two characters of AssYear from
        ' position 3; with ay_First_part 2013 and AssYear starting "2013", it is "2012-13".
        AddExcelWorkBook((curdir1 & "\TrialBal\" & "Final Accounts.xlt"), excel1, app1, Trim(getHeadingValue()), CStr(ay_First_part - 1) & "-" & Mid(AssYear, 3, 2), False)

        ' Each pass takes worksheet lPage. Before a grid is hidden for export, its visibility goes
        ' into temp and the grid into hiddenGrid, so the error handler can show it again.
        While lPage <= 5
            Select Case lPage
                Case 1
                    wks = app1.Worksheets(lPage)
                    pos_from = 0
                    temp = MsfgBS.Visible
                    hiddenGrid = MsfgBS
                    MsfgBS.Visible = False
                    pos_to = getrownum("Colwidth", 0, MsfgBS, 1)
                    lastExportRow = ExportToExcelTB_BS_PL(MsfgBS, excel1, app1, wks, "B/S", "", False)
                    MsfgBS.Visible = temp
                    IncrmtProgressBar(pb1, 3, Nothing)
                Case 2
                    wks = app1.Worksheets(lPage)
                    ' With no balance-sheet schedules the sheet is hidden; its Visible value of 0
                    ' then makes the formatting block below skip it.
                    If IsSchedulesPresent("B/S") Then
                        pos_from = 0
                        temp = MsfgSch.Visible
                        hiddenGrid = MsfgSch
                        MsfgSch.Visible = False
                        lastExportRow = ExportToExcelTB_BS_PL(MsfgSch, excel1, app1, wks, "B/S", getHeadingValue(), True)
                        MsfgSch.Visible = temp
                    Else
                        SetXlSheetVisibility(wks, 0)
                    End If
                    IncrmtProgressBar(pb1, 3, Nothing)
                Case 3
                    wks = app1.Worksheets(lPage)
                    pos_from = 0
                    temp = MsfgPL.Visible
                    hiddenGrid = MsfgPL
                    MsfgPL.Visible = False
                    lastExportRow = ExportToExcelTB_BS_PL(MsfgPL, excel1, app1, wks, "P&L", "", False)
                    MsfgPL.Visible = temp

                    IncrmtProgressBar(pb1, 3, Nothing)
                Case 4
                    wks = app1.Worksheets(lPage)
                    If IsSchedulesPresent("P&L") Then
                        pos_from = 0
                        temp = MsfgSch.Visible
                        hiddenGrid = MsfgSch
                        MsfgSch.Visible = False
                        lastExportRow = ExportToExcelTB_BS_PL(MsfgSch, excel1, app1, wks, "P&L", getHeadingValue(), True)
                        MsfgSch.Visible = temp
                    Else
                        SetXlSheetVisibility(wks, 0)
                    End If
                    IncrmtProgressBar(pb1, 3, Nothing)
                Case 5
                    wks = app1.Worksheets(lPage)
                    exportFixdAssetSWToExcel(wks)
                    IncrmtProgressBar(pb1, 3, Nothing)
            End Select
            ' Only visible sheets are selected and formatted. An orientation value of 2 is Excel's
            ' landscape setting.
            If wks.Visible <> CByte(0) Then
                wks.Select()
                wks.DisplayAutomaticPageBreaks = True
                If UCase(Trim(GetOptionsGridValue(OptGrdSchOrientation))) = "LANDSCAPE ONLY" Then
                    wks.PageSetup.Orientation = CByte(2)
                End If
                If ShowprintView = False Then
                    excel1.Application.ActiveWindow.DisplayGridlines = True
                End If
            End If
            rowHeightText = ""
            lPage = lPage + 1
            ' Each page advances the bar twice by 3, so after the first step of 3 the five pages
            ' add 30 more.
            IncrmtProgressBar(pb1, 3, Nothing)

        End While

        lblpb.Text = Heading
        frapb.Visible = False
        ' After a rebuild, the view setting gets its saved value back and only the statement shown
        ' on screen is prepared again. The error handler comes back here too, with exportFailed set.
RestoreSettings:
        If EditingPrevCol Then
            GetCurSetting(frmmain.MsfgInter(0), OptGrdPrevYrView, 2, True, sOptPrevYrViewEdit, False)
            If IdentifySheet = 1 Then
                PreparePL(False, False)
            Else
                PrepareBS(False, False)
            End If
            EditingPrevCol = False
        Else
            ' When the grids were rebuilt above, the restore prepares a statement again and does
            ' not call putDeletedArgBack.
            If argsDeleted Then
                putDeletedArgBack(MsfgBS, CStr(BSArgCol1) & "," & CStr(BSArgCol2), getrownum("header", 0, MsfgBS, 1) + 2)

                putDeletedArgBack(MsfgPL, CStr(PLArgCol1) & "," & CStr(PLArgCol2), getrownum("header", 0, MsfgPL, 1) + 3)
            End If
            argsDeleted = False
            ' A non-empty Edit value means that option was changed before the export, so its saved
            ' value is written back.
            If Trim(sOptPrevYrPrintEdit) <> "" Then GetCurSetting(frmmain.MsfgInter(0), OptGrdPrevYrPrint, 2, True, sOptPrevYrPrintEdit, False)
            If Trim(sOptPrevYrViewEdit) <> "" Then GetCurSetting(frmmain.MsfgInter(0), OptGrdPrevYrView, 2, True, sOptPrevYrViewEdit, False)
        End If
        ' After a failure, Excel has already been made visible by the handler; no sheet is
        ' activated and no feature use is recorded.
        If exportFailed Then Exit Sub
        excel1.Visible = True
        ' IdentifySheet 1, set by the profit-and-loss view, activates sheet 3; 2 activates the
        ' balance sheet on sheet 1. Any other value leaves the last selected sheet active.
        If IdentifySheet = 1 Then
            app1.Worksheets(3).Activate()
        ElseIf IdentifySheet = 2 Then
            app1.Worksheets(1).Activate()
        End If

        StoreUsedFeatureInFile("Balance Sheet", False)
        Exit Sub
' The caption, the progress panel and the hidden grid are reset here and Excel is shown; the deleted columns and the changed settings are put back at RestoreSettings.
Err1:
        '---------------------------------------------------------
        'Calling Vb6 function
        '---------------------------------------------------------
        lblpb.Text = Heading
        frapb.Visible = False
        msglog(Err.Description & Space(10) & "mnuExptoExlBsPl_Click", False, True)
        ' Clearing the active error first lets Resume Next take effect, so a further failure
        ' inside the handler cannot stop the restore steps.
        On Error GoTo -1
        On Error Resume Next
        If excel1 IsNot Nothing Then excel1.Visible = True
        ' hiddenGrid is set only once the loop has reached a grid export; an earlier error leaves
        ' it Nothing and no grid is touched.
        If Not hiddenGrid Is Nothing Then hiddenGrid.Visible = temp
        exportFailed = True
        GoTo RestoreSettings
        '---------------------------------------------------------
    End Sub
	
	''' <summary>
	''' Shows only the profit-and-loss grid and sets IdentifySheet to 1, which the export uses to
	''' choose the sheet it activates. Its own menu item and toolbar button are disabled while the
	''' trial-balance and balance-sheet ones are enabled.
	''' </summary>
	Private Sub mnuPLBsPl_Click()
		On Error GoTo Err1

        txtBSPL.Visible = False
        fraBS_PL.Visible = True
        frasch.Visible = False
        MsfgSch.Visible = False
        MsfgBS.Visible = False
        MsfgPL.Visible = True
        MSFgTrialBal.Visible = False

        Dim i As Integer

        ' The first merged row gets the cursor in column 3, and its column-0 text is copied to
        ' txtBSPL; with no merged row the text box keeps its previous contents.
        For i = 0 To MsfgPL.Rows - 1
            If MsfgPL.get_MergeRow(i) = True Then
                MsfgPL.Row = i
                MsfgPL.Col = 3
                MsfgPL.Focus()
                txtBSPL.Text = MsfgPL.get_TextMatrix(i, 0)
                Exit For
            End If
        Next i

        ' to make reminder of other wind screen disable initially
        mnuBsPlViewArray.Item(menu_index(mnuBsPlViewArray, "BALANCESHEET")).Enabled = True
        Toolbar3.Items(toolbar_index(Toolbar3, "TB")).Enabled = True
        Toolbar3.Items(toolbar_index(Toolbar3, "BS")).Enabled = True
        Toolbar1.Items(toolbar_index(Toolbar1, "TALLYRE")).Visible = False
        Toolbar1.Items(toolbar_index(Toolbar1, "NORMAL")).Visible = False

        ToolTip1.SetToolTip(PicBack, "Back to Trial Balance [F5]")
        mnuBsPlViewArray.Item(menu_index(mnuBsPlViewArray, "PROFIT&LOSS")).Enabled = False
        Toolbar3.Items(toolbar_index(Toolbar3, "PL")).Enabled = False

        IdentifySheet = 1
        fraBS_PL.BringToFront()
        Exit Sub
Err1:
        '---------------------------------------------------------
        'Calling Vb6 function
        '---------------------------------------------------------
        msglog(Err.Description & Space(10) & "mnuPLBsPl_Click", False, True)
        '---------------------------------------------------------
    End Sub
	Private Sub mnuTBBsPl_Click()
		On Error GoTo Err1
        ' If the caption shows RemoveBlnkGrp_Cap, it is set back to InsertBlnkGrp_Cap and
        ' mnuInBnkGrp_Click runs before mnuExitBsPl_Click leaves the statement view.
        If mnuTbEditArray.Item(menu_index(mnuTbEditArray, "AUTOINSRTBLNKGRPS")).Text = RemoveBlnkGrp_Cap Then
            mnuTbEditArray.Item(menu_index(mnuTbEditArray, "AUTOINSRTBLNKGRPS")).Text = InsertBlnkGrp_Cap
            mnuInBnkGrp_Click()
        End If
        mnuExitBsPl_Click()
        Exit Sub
Err1:
        '---------------------------------------------------------
        'Calling Vb6 function
        '---------------------------------------------------------
        msglog(Err.Description & Space(10) & "mnuTBBsPl_Click", False, True)
        '---------------------------------------------------------
    End Sub

End Class
