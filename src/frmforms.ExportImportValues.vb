' Exports the form's grids to Excel and imports data back into them. The template export copies a
' workbook template, fills worksheet 1 or 2 from grids tagged as balance sheet or profit and loss,
' then saves it through Save_Excel_File_As. The values export builds a fresh workbook with one
' worksheet per grid of more than three rows. Both exports load other grids with
' set_initial_values_in_grid and reload the originally selected grid afterwards, keeping Excel
' screen updating off until the end. The import handler takes text from ITRExcelImportNew_Init or
' the clipboard and picks an import routine by marker characters in it.
#Region "Imports"
Imports ADODB
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic.PowerPacks
Imports Scripting
Imports Microsoft.Win32
Imports Microsoft.VisualBasic.FileIO
Imports System.IO
Imports System.Windows.Forms
#End Region
Partial Friend Class frmforms
    Inherits System.Windows.Forms.Form
#Region "Form Functions"
    ''' <summary>
    ''' objXL is handed back by reference so the caller keeps the Excel instance. ExportSuccessful
    ''' is set True only when the whole path finishes without an error or a declined save.
    ''' WithValues is passed straight to exporttoxl.
    ''' </summary>
    Private Sub mnuexport_Click_Event(ByRef objXL As Object, ByRef ExportSuccessful As Boolean, Optional ByVal WithValues As Boolean = False)

        On Error GoTo ErrHandler
        Dim iCtr As Integer
        Dim xlSheet As Object
        Dim sXLFilToCopy As String
        Dim ctr As Integer
        Dim sheetno As Integer

        Dim fs As Scripting.FileSystemObject
        xlSheet = Nothing

        Dim objWorkbook As Object
        Dim strWorkbookName As String
        Dim excel_ver As String

        excel_ver = get_excel_version()

        ' Only the text before the first dot is compared: "8.0" gives 8 and stops the export,
        ' while "16.0" gives 16 and continues. An empty version, or one with no dot, skips the
        ' check.
        If excel_ver = "" Then
        Else
            If InStr(1, excel_ver, ".") > 0 Then
                excel_ver = Mid(excel_ver, 1, InStr(1, excel_ver, ".") - 1)

                If Val(excel_ver) < 9 Then
                    Call MsgWelrezo("290", "", "", "")

                    Exit Sub
                End If
            End If
        End If


        Call CreateExcelappObject(objXL)

        ' The ITR templates apply only when CurStatus_Char is T in either case and ay_First_part
        ' reaches the year in the code. UseWithoutDSCFile then chooses between the two ITR
        ' templates.
        If UCase(CurStatus_Char) = "T" And ay_First_part >= 2022 Then
            If UseWithoutDSCFile(objXL) Then
                sXLFilToCopy = curdir1 & "\Docs\" & "IMPORT_ITR_NODSC.xlt"
            Else
                sXLFilToCopy = curdir1 & "\Docs\" & "IMPORT_ITR.xlt"
            End If
        Else
            sXLFilToCopy = curdir1 & "\Docs\" & "Import.xlt"
        End If
        strWorkbookName = Trim(frmmain.txtname(0).Text)

        ' Characters that Windows forbids in file names are stripped so the name can be used for
        ' the temporary copy.
        strWorkbookName = findall_and_replace(strWorkbookName, "/\:?*""<>|", "")
        fs = New Scripting.FileSystemObject
        ' With a name, the template is copied to the temp folder under a derived name so the new
        ' workbook takes that name. The copy is deleted once Excel has built the workbook from it.
        ' With an empty name the template itself is used.
        If strWorkbookName <> "" Then
            strWorkbookName = fs.GetSpecialFolder(SpecialFolderConst.TemporaryFolder).Path & "\" & GetXlFileName(strWorkbookName, Replace(frmforms_form_name, "Form", "ITR "), True) & ".xlt"

            fs.CopyFile(sXLFilToCopy, strWorkbookName, True)
            objWorkbook = objXL.Workbooks.add(strWorkbookName)
            Call DeleteFileNew(strWorkbookName, "mnuexport_Click_Event", "")
        Else
            objWorkbook = objXL.Workbooks.add(sXLFilToCopy)
        End If

        objXL.EnableEvents = False
        objXL.ScreenUpdating = False

        iCtr = gridid
        ' The comma-wrapped InStr test matches whole entries only, ignoring case, so only grids
        ' whose row 1 column 16 holds one of the two tags are exported.
        For ctr = 0 To MSFGform1.Count - 1
            If InStr(1, "," & Trim("BalanceSheet,ProfitAndLossAccount") & ",", "," & Trim(MSFGform1(ctr).TextMatrix(1, 16)) & ",", vbTextCompare) > 0 Then
                If Trim(MSFGform1(ctr).TextMatrix(1, 16)) = "BalanceSheet" Then
                    sheetno = 1
                ElseIf Trim(MSFGform1(ctr).TextMatrix(1, 16)) = "ProfitAndLossAccount" Then
                    sheetno = 2
                End If
                xlSheet = objWorkbook.Worksheets(sheetno)
                ' Any grid other than the current one is loaded before export; the original grid
                ' is reloaded after the loop.
                If ctr <> gridid Then
                    set_initial_values_in_grid(ctr)
                End If
                exporttoxl(MSFGform1(ctr), Progressbar, lstsalaryitems, xlSheet, WithValues, False, "", False, 0)
            End If
        Next ctr

        set_initial_values_in_grid(iCtr)
        If objXL.Version >= 12 Then
            Call WorkBookHideSheets_Macro(objXL)

            ' The suggested name drops the last two characters of the workbook name. A False
            ' result restores Excel's event and screen flags, then closes the workbook and Excel,
            ' leaving ExportSuccessful False.
            If Save_Excel_File_As(CommonDialog1Save, Mid(objWorkbook.name, 1, Len(objWorkbook.name) - 2), objXL, objWorkbook, xlSheet, "xlsm", fGetSpecialFolder(0, Me), 52, Me) = False Then
                On Error Resume Next
                objXL.ScreenUpdating = True
                objXL.EnableEvents = True
                Call ExcelWorkBookClose(objWorkbook, False)
                objXL.Quit()
                On Error GoTo 0
                objXL = Nothing
                objWorkbook = Nothing
                xlSheet = Nothing
                fs = Nothing
                Exit Sub
            End If
            ' After the save, sheets are unhidden, row 1 of Help is shown, and saved is set True
            ' so Excel does not prompt when closing.
            Call WorkBookUnhideSheet_Macro(objXL)
            objWorkbook.Worksheets("Help").rows(1).Hidden = False
            xlSheet = objWorkbook.Worksheets(1)
            xlSheet.Activate()
            objWorkbook.saved = True
        Else
            objWorkbook.Worksheets(1).Activate()
        End If

        objXL.ScreenUpdating = True
        objXL.EnableEvents = True
        objXL.Application.Visible = True

        objWorkbook = Nothing
        xlSheet = Nothing

        ExportSuccessful = True
        Exit Sub
' Excel's flags are restored before logging, then closing is attempted with further errors
' ignored.
ErrHandler:
        If objXL IsNot Nothing Then
            objXL.ScreenUpdating = True
            objXL.EnableEvents = True
        End If

        Call msglog(Err.Description & Space(10) & "mnuexport_Click_Event", False, True)
        On Error Resume Next
        Call ExcelWorkBookClose(objWorkbook, False)
        objXL.Quit()
        On Error GoTo 0

    End Sub
    Public Sub mnuexportformats_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuexportformats.Click
        Dim Index As Integer = mnuexportformats.GetIndex(eventSender)
        On Error GoTo ErrHandler
        ' Menu item 0 passes True and every other item passes False.
        Call ExportFormatToExcel_ITR(IIf(Index = 0, True, False))
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "mnuexportformats_Click", False, True)
    End Sub
    ''' <summary>
    ''' Any open cell edit is committed first so its value is exported. The row, column and grid
    ''' selection that the export changes are restored afterwards.
    ''' </summary>
    Public Sub mnuexportvalues_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuexportvalues.Click

        On Error GoTo ErrHandler
        Dim strnode As String
        Dim cno, rno As Integer
        Dim objXL As Object
        Dim gridid_tmp As Integer
        objXL = Nothing
        gridid_tmp = gridid
        rno = rowsel
        cno = colsel
        strnode = checkfordatavalidity(Trim(MSFGform1(gridid).TextMatrix(rowsel, 11)), Trim(MSFGform1(gridid).TextMatrix(rowsel, 15)), -1)

        If txtinput.Visible = True Then
            ' lstsalaryitems is hidden when strnode starts with L or W and ThisColHasControl
            ' reports a P control for the column.
            If (Mid(Trim(strnode), 1, 1) = "L" Or Mid(Trim(strnode), 1, 1) = "W") And ThisColHasControl(MSFGform1(gridid).TextMatrix(rowsel, 10), "P", colsel, "", False) Then
                lstsalaryitems.Visible = False
            End If
            Call txtinput_Leave(txtinput, New System.EventArgs())
            txtinput.Visible = False
        End If

        Call mnuexportvalues_Click_event(objXL)
        rowsel = rno
        colsel = cno

        If gridid_tmp <> gridid Then
            Call set_initial_values_in_grid(gridid_tmp)
        End If

        gridid = gridid_tmp
        MSFGform1(gridid).Row = rowsel
        MSFGform1(gridid).Col = colsel
        Call SetBackFocus(MSFGform1(gridid))

        ' objXL was filled by reference in mnuexportvalues_Click_event; its window state is set
        ' and it is activated by caption so the new workbook is in front.
        objXL.WindowState = -4137
        AppActivate(objXL.Caption)
        objXL = Nothing
        Exit Sub
ErrHandler:

        Call msglog(Err.Description & Space(10) & "mnuexportvalues_Click", False, True)
    End Sub
    Private Sub mnuexportvalues_Click_event(ByRef objXL As Object)

        On Error GoTo ErrHandler
        Dim relid As Integer
        Dim ctr As Integer
        Dim objWorkbook As Object
        Dim sheetname As String
        Dim objWorksheet As Object
        Dim WorksheetNo As Integer
        ' FORM3CD exports from grid 0; other forms skip grid 0.
        If UCase(frmforms_form_name) = "FORM3CD" Then
            relid = 0
        Else
            relid = 1
        End If

        Call CreateExcelappObject(objXL)
        objXL.ScreenUpdating = False
        With Progressbar
            .Visible = True
            .Maximum = 1
        End With

        ' Sheet count starts at 1, gains 1 per grid with more than three rows, then loses 1 if
        ' above 1. Three such grids give 1+3-1 = 3 sheets.
        objXL.SheetsInNewWorkbook = 1
        For ctr = relid To MSFGform1.Count - 1
            If MSFGform1(ctr).Rows > 3 Then
                With Progressbar
                    ' Progress maximum starts at 1, adds Rows-1 per qualifying grid, then loses 1.
                    ' Grids of 10 and 5 rows give 1+9+4-1 = 13.
                    .Maximum = .Maximum + MSFGform1(ctr).Rows - 1
                End With
                'add worksheets
                objXL.SheetsInNewWorkbook = objXL.SheetsInNewWorkbook + 1
            End If

        Next ctr

        If Progressbar.Maximum > 1 Then
            Progressbar.Maximum = Progressbar.Maximum - 1
        End If

        If objXL.SheetsInNewWorkbook > 1 Then objXL.SheetsInNewWorkbook = objXL.SheetsInNewWorkbook - 1
        Progressbar.Value = 0

        objWorkbook = objXL.Workbooks.add
        For ctr = relid To MSFGform1.Count - 1
            ' With relid 0, grid ctr goes to sheet ctr+1; otherwise grid ctr goes to sheet ctr, so
            ' grid 1 lands on sheet 1.
            If relid = 0 Then
                WorksheetNo = ctr + 1
            Else
                WorksheetNo = ctr
            End If
            ' Grids of three rows or fewer were not counted, so the workbook can run short. A
            ' missing sheet is added after the previous one.
            If WorksheetNo > objWorkbook.Worksheets.count Then
                objWorksheet = objWorkbook.Worksheets.add(, objWorkbook.Worksheets(WorksheetNo - 1))
            Else
                objWorksheet = objWorkbook.Worksheets(WorksheetNo)
            End If
            sheetname = ""
            ' When column 20 of row 1 holds the marker, midstr extracts the text between two
            ' markers as the sheet name. Otherwise column 16 is used.
            If InStr(1, MSFGform1(ctr).TextMatrix(1, 20), "±$%XLSHNM$%", vbTextCompare) > 0 Then
                sheetname = Trim(midstr("MIDSTR(" & MSFGform1(ctr).TextMatrix(1, 20) & ",,±$%XLSHNM$%,,±$%XLSHNM$%,,0"))
            End If
            If sheetname = "" Then
                sheetname = MSFGform1(ctr).TextMatrix(1, 16)
            End If
            ' Characters Excel rejects in sheet names are removed before naming, as for file
            ' names.
            sheetname = findall_and_replace(sheetname, "/\:?*""<>|", "")
            objWorksheet.Name = sheetname

            If ctr <> gridid Then
                set_initial_values_in_grid(ctr)
            End If
            If MSFGform1(ctr).Rows > 3 Then
                ' When row 2 column 0 is 1, picFoldUnfold_Click is run for that grid before
                ' export.
                If Val(MSFGform1(ctr).TextMatrix(2, 0)) = 1 Then 'the individual unfoldflag
                    Call picFoldUnfold_Click(picFoldUnfold(ctr), New System.EventArgs())
                End If
                Call ExportDataEntryValuesToExcel(MSFGform1(ctr), objWorksheet, False, Progressbar, False, "", -1, "", "", False, False, "", "", "", "", False, False, 0, "")
            End If
        Next ctr

        objWorkbook.Activate()
        objWorkbook.Worksheets(1).Activate()
        objXL.ScreenUpdating = True
        objXL.Application.Visible = True
        Progressbar.Visible = False
        objWorkbook = Nothing
        objWorksheet = Nothing
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "mnuexportvalues_Click_event", False, True)
        On Error Resume Next
        Call ExcelWorkBookClose(objWorkbook, False)
        objXL.Quit()
        On Error GoTo 0

    End Sub

    Public Sub mnuimport_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuimport.Click

        On Error GoTo ErrHandler
        Dim strData As String
        Dim savedCaniE As Boolean
        Dim objXL, objWorkbook As Object
        Dim overrided As Boolean
        strData = ""

        ' Import stops when UnlockWithMsg returns False.
        If UnlockWithMsg(Me, 1, False, False) = False Then
            Exit Sub
        End If

        Dim dbl_ass_yr As String

        ' The threshold is the first four characters of the literal minus 2. Years before it are
        ' refused with message 289, which is given that year and the last two digits of the next.
        dbl_ass_yr = CStr(Val(Mid("2024-2025", 1, 4)) - 2)

        If ay_First_part < Val(dbl_ass_yr) Then
            Call MsgWelrezo("289", "year", dbl_ass_yr & "-" & Microsoft.VisualBasic.Right(Val(dbl_ass_yr) + 1, 2), "")
            Exit Sub
        End If

        objXL = Nothing
        objWorkbook = Nothing
        ' When ITRExcelImportNew_Init returns False, clipboard text is used instead. Otherwise
        ' overrided is True and the opened workbook goes to ITR_ImportFromExcelMain.
        If ITRExcelImportNew_Init(objXL, objWorkbook, strData) = False Then
            strData = ClipBoardText("mnuimport_Click", 0, 0)
        Else
            overrided = True
        End If
        ' caniE is restored only on the normal path; the early exits and the error handler leave
        ' it as the import left it.
        savedCaniE = caniE
        ' The first character must be the leading marker and a second marker must appear. A third
        ' marker then chooses between the current and the old import routine.
        If Mid(strData, 1, 1) = "»" Then
            If InStr(1, strData, "à") > 0 Then
                If InStr(1, strData, "¬") > 0 Then
                    ITR_ImportFromExcelMain(strData, overrided, objWorkbook)
                Else
                    Call ITR_ImportFromExcelMain_old(strData)
                End If
            Else
                Call MsgWelrezo("293", "assyear", AssYear, "")
                Exit Sub
            End If
        Else
            ' A CANCEL result exits without message 292.
            If strData <> "CANCEL" Then
                Call MsgWelrezo("292", "", "", "")
            End If
            Exit Sub
        End If

        caniE = savedCaniE
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "mnuimport_Click", False, True)
    End Sub

#End Region


End Class
