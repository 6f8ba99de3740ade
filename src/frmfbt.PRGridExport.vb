' Builds Excel workbooks from wingrid contents through late-bound Excel automation.
' CreateAndExportPRGrid walks a list of grid indexes into frmmain.MsfgInter, recalculates and
' formats each tagged grid, and writes each one to its own worksheet named from a caption marker.
' ExportToExcelWithData writes one grid to a single sheet, shows progress on frmReport and can
' save the workbook to a path. Both restore the application's SheetsInNewWorkbook value, either
' directly on success or through RestoreExcelAfterError on failure.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Friend Class frmfbt
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' PRGridIndexes holds grid indexes as strings and is read from its lower bound up to
    ''' PRGridIndexes_Ubound inclusive. Returns True only when at least one grid was written to a
    ''' sheet.
    ''' </summary>
    Private Function CreateAndExportPRGrid(ByVal msfg As AxwingridCAERPV1.Axwingrid, ByRef PRGridIndexes() As String, ByVal PRGridIndexes_Ubound As Integer) As Boolean
        On Error GoTo ErrHandler

        Dim i, r As Integer
        Dim Mno As Integer
        Dim excelapp As Object, xlsheets As Object, xlsheet As Object
        Dim Sheetcontaindata As Boolean
        Dim caption As String
        Dim rowselB4processformula, rowselsubB4processformula As Integer
        Dim NumberOfSheets As Integer

        caption = ""
        ' The shared rowsel and rowselsub values are saved before the loop so that the error
        ' handler can put them back even if processformula fails partway.
        rowselB4processformula = rowsel
        rowselsubB4processformula = rowselsub

        CreateAndExportPRGrid = False

        CreateExcelappObject(excelapp)

        With excelapp
            ' The user's sheets-per-new-workbook setting is kept here and put back at the end, also
            ' after an error. The new workbook starts with a single sheet.
            NumberOfSheets = .SheetsInNewWorkbook
            .ScreenUpdating = False
            .SheetsInNewWorkbook = 1
            .Workbooks.add()
            ' xlsheets holds the first workbook in the Workbooks collection, not a sheets
            ' collection. Its Worksheets are used below.
            xlsheets = .Workbooks(1)

            For r = LBound(PRGridIndexes) To PRGridIndexes_Ubound
                ' Grids with an empty Tag are skipped and get no sheet.
                If frmmain.MsfgInter(CInt(PRGridIndexes(r))).Tag <> "" Then

                    ' The column count is the header cell (0,31) text before its first backslash.
                    ' For example, "12\abc" gives 12.
                    totalsubwindowcolumns = Val(Trim(Mid(Trim(frmmain.MsfgInter(CInt(PRGridIndexes(r))).TextMatrix(0, 31)), 1, InStr(1, Trim(frmmain.MsfgInter(CInt(PRGridIndexes(r))).TextMatrix(0, 31)), "\") - 1)))
                    For i = 0 To frmmain.MsfgInter(CInt(PRGridIndexes(r))).Rows - 1
                        ' Only the first row whose column 20 holds the ±X± marker supplies the
                        ' caption and triggers processformula. Once set, the caption is kept until
                        ' this grid's sheet is written.
                        If caption = "" Then
                            If InStr(1, frmmain.MsfgInter(CInt(PRGridIndexes(r))).TextMatrix(i, 20), "±X±", CompareMethod.Text) > 0 Then
                                ' processformula works on the shared selection, so rowsel is
                                ' pointed at the marker row and rowselsub at the result of
                                ' searchforsubwindow for this grid's Tag. Both are restored
                                ' immediately afterward.
                                rowselB4processformula = rowsel
                                rowsel = i

                                rowselsubB4processformula = rowselsub
                                rowselsub = modFunction.searchforsubwindow(msfg, 17, frmmain.MsfgInter(CInt(PRGridIndexes(r))).Tag, -1, -1, 0)
                                modFunction.processformula(frmmain.MsfgInter(CInt(PRGridIndexes(r))), rowsel, 1, 0, 0, 0, 0, 0, "", 0)
                                rowsel = rowselB4processformula
                                rowselsub = rowselsubB4processformula

                                caption = frmmain.MsfgInter(CInt(PRGridIndexes(r))).TextMatrix(i, 20)
                                ' These two Mid calls keep the text between the first two ±X±
                                ' markers. For example, "a±X±Sales±X±b" gives "Sales".
                                caption = Mid(caption, InStr(1, caption, "±X±", CompareMethod.Text) + Len("±X±"))
                                caption = Mid(caption, 1, InStr(1, caption, "±X±", CompareMethod.Text) - 1)

                                If caption = "" Then
                                    ' If the markers enclose nothing, the text of the Tag before
                                    ' its first "+" is used instead. For example, "Sales+3" gives
                                    ' "Sales".
                                    caption = Mid(frmmain.MsfgInter(CInt(PRGridIndexes(r))).Tag, 1, InStr(1, frmmain.MsfgInter(CInt(PRGridIndexes(r))).Tag, "+", CompareMethod.Binary) - 1)
                                End If
                            End If
                        End If

                        ' Every row of the grid is formatted, not only the marker row.
                        formatgrid(frmmain.MsfgInter(CInt(PRGridIndexes(r))), i, "SUB")
                    Next i

                    SetColWidth(frmmain.MsfgInter(CInt(PRGridIndexes(r))), 0, "")

                    showrowswhilefromulaprocess(frmmain.MsfgInter(CInt(PRGridIndexes(r))), 0, frmmain.MsfgInter(CInt(PRGridIndexes(r))).Rows - 1, 0, 0)

                    Mno = Mno + 1
                    ' Mno counts the exported grids. The first grid reuses the workbook's single
                    ' starting sheet, and each later grid gets a new sheet appended after the last
                    ' one.
                    If Mno > xlsheets.Worksheets.count Then
                        xlsheet = xlsheets.Worksheets.add(After:=xlsheets.Worksheets(xlsheets.Worksheets.count))
                    Else
                        xlsheet = xlsheets.Worksheets(Mno)
                    End If

                    ' Called before the name is assigned so that the caption can be checked
                    ' against the sheets already in the workbook.
                    CheckForSheetNameConflict(xlsheet, xlsheets, caption)
                    xlsheet.Name = caption

                    expandshrinkedcolumns(frmmain.MsfgInter(CInt(PRGridIndexes(r))), 2, 2)

                    ExportDataEntryValuesToExcel(frmmain.MsfgInter(CInt(PRGridIndexes(r))), xlsheet, 0, pb1)
                    xlsheet.rows(1).Font.Bold = True

                    Sheetcontaindata = True
                    ' The caption is cleared so that the next grid looks for its own marker.
                    caption = ""
                End If
            Next

            ' Excel is only activated and made visible when at least one sheet was written.
            If Sheetcontaindata Then
                CreateAndExportPRGrid = True
                xlsheets.Activate()
                xlsheets.Worksheets(1).Activate()
                .ScreenUpdating = True
                xlsheets.Application.Visible = True
            End If
        End With
        pb1.Visible = False

        excelapp.SheetsInNewWorkbook = NumberOfSheets
        excelapp = Nothing : xlsheets = Nothing : xlsheet = Nothing

        Exit Function
ErrHandler:
        ' The description is captured first because the cleanup calls that follow could reset Err.
        Dim errDesc As String = Err.Description
        RestoreExcelAfterError(excelapp, NumberOfSheets)
        pb1.Visible = False
        excelapp = Nothing : xlsheets = Nothing : xlsheet = Nothing
        rowsel = rowselB4processformula
        rowselsub = rowselsubB4processformula
        msglog(errDesc & Space(10) & "CreateAndExportPRGrid", 0, 1)
    End Function


	''' <summary>
	''' When ExportPRComparison is set, checkForEmptyRows runs before the export and
	''' ExportPRcomparisonToExcel adds to the sheet after it. A non-blank filePath also saves the
	''' workbook.
	''' </summary>
	Public Sub ExportToExcelWithData(ByVal msfg As AxwingridCAERPV1.Axwingrid, Optional ByVal ExportPRComparison As Boolean = False, Optional ByVal subwindowlist As String = "", Optional ByVal catstr As String = "", Optional filePath As String = "") 'filePath is used to save the excel file at this file path
        On Error GoTo ErrHandler

        Dim excelapp As Object, xlsheets As Object, xlsheet As Object
        Dim caption As String

        If ExportPRComparison Then checkForEmptyRows(msfg)

        Dim NumberOfSheets As Integer

        CreateExcelappObject(excelapp)

        With excelapp

            NumberOfSheets = .SheetsInNewWorkbook

            .SheetsInNewWorkbook = 1
            .ScreenUpdating = False

            With frmReport.pbar_frm1(0)
                .Visible = True
                ' Large grids scale the bar down by ten. For example, 250 rows gives Maximum 25
                ' and a starting Value of 2. Smaller grids use the row count, with at least 1, and
                ' start at 0.
                If msfg.Rows > 99 Then
                    .Maximum = Int(msfg.Rows / 10)
                    .Value = Int(.Maximum / 10)
                Else
                    .Maximum = IIf(msfg.Rows > 0, msfg.Rows, 1)
                    .Value = 0
                End If

            End With

            ShowPBar_PaperEret = 2

            frmReport.Label6.Text = "Data is being exported to excel. Please wait..."
            frmReport.Label2(3).Visible = False
            frmReport.fraform1.Visible = True
            frmReport.Visible = True
            frmReport.pbar_frm1(1).Visible = False
            frmReport.lblpercent.Visible = False

            xlsheets = .Workbooks.add()
            xlsheet = xlsheets.worksheets(1)
            ' "GST" is the default name. It is overridden by the first marker found, in this
            ' order: ±$%XLSHNM$% in cell (0,20); then $%XLFXD$% in cell (0,27) under Excel
            ' software; then ±E± in the cleaned (0,20) text under Excel software.
            caption = "GST"
            If InStr(1, msfg.TextMatrix(0, 20), "±$%XLSHNM$%", CompareMethod.Text) > 0 Then
                caption = Trim(midstr("MIDSTR(" & msfg.TextMatrix(0, 20) & ",,±$%XLSHNM$%,,±$%XLSHNM$%,,0"))
            ElseIf GST_Software = Software.Excel And InStr(1, msfg.TextMatrix(0, 27), "$%XLFXD$%", CompareMethod.Text) > 0 Then
                caption = Trim(midstr("MIDSTR(" & msfg.TextMatrix(0, 27) & ",,$%XLFXD$%,,$%XLFXD$%,,0"))
            ElseIf GST_Software = Software.Excel And InStr(1, remove_imported_sw_identity(msfg.TextMatrix(0, 20)), "±E±", CompareMethod.Text) > 0 Then
                caption = Trim(midstr("MIDSTR(" & remove_imported_sw_identity(msfg.TextMatrix(0, 20)) & ",,±E±,,±E±,,0"))
            End If
            caption = findall_and_replace(caption, "/\:?*""<>|", "")  'these characters cause problems in naming a sheet
            xlsheet.Name = caption

            ' Shrunk rows and columns are expanded before the values are written, and column
            ' widths are reset afterward by SetColWidth.
            ExpandAllShrinkedRowsCols(msfg)

            Call ExportDataEntryValuesToExcel(msfg, xlsheet, 0, frmReport.pbar_frm1(0), , , , subwindowlist, catstr)

            SetColWidth(msfg, 0, "")

            If ExportPRComparison = True Then ExportPRcomparisonToExcel(xlsheet)

            xlsheets.Activate()
            xlsheets.Worksheets(1).Activate()

            ' The save happens before Excel is shown and only when a non-blank path was given.
            If Trim(filePath) <> "" Then Save_xltfile(filePath, True, excelapp, xlsheets)

            .ScreenUpdating = True
            .Visible = True

        End With
        pb1.Visible = False

        excelapp.SheetsInNewWorkbook = NumberOfSheets
        xlsheet = Nothing : xlsheets = Nothing : excelapp = Nothing

        ' AvoidfrmActivated is raised only around the Select call and cleared before the report
        ' form is closed. The error path repeats this same sequence.
        If IsFormLoaded("frmReport") Then
            AvoidfrmActivated = 1
            If Not frmReport.IsHandleCreated Then frmReport.Select()
            AvoidfrmActivated = 0
            frmReport.Close()
        End If

        Exit Sub
ErrHandler:
        Dim errDesc As String = Err.Description
        RestoreExcelAfterError(excelapp, NumberOfSheets)
        If IsFormLoaded("frmReport") Then
            AvoidfrmActivated = 1
            If Not frmReport.IsHandleCreated Then frmReport.Select()
            AvoidfrmActivated = 0
            frmReport.Close()
        End If
        msglog(errDesc & Space(10) & "ExportToExcelWithData", 0, 1)
    End Sub

End Class
