' Builds an Excel workbook from a template, either for a grid sub-window or for one of three
' import modes, then fills it, usually saves it as a macro-enabled workbook, and shows it. Grid
' repaint is frozen first and any open input-box edit is handled. The template path is picked from
' the mode and year, and the workbook is created. In modes 1 to 3 the routine fills the SALES or
' PURCHASES sheet and tags the INTER sheet; in other modes it hands the grid to a design exporter.
' Shared state in filemodule drives each choice, and the row and column selection kept there is
' saved first and put back before each later exit. Runtime errors all go to one handler at the
' end.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Module modFunction2

    ''' <summary>
    ''' Form1 selects which form's leave handler runs and is read for its Name and sSubtableCaption.
    ''' In an import mode, exportTallyData set to False leaves SALES or PURCHASES unfilled and picks
    ''' a different closing message. Gridindex is only passed on to the grid-to-sheet copy.
    ''' </summary>
    Public Sub ExportSubWindowFormatToExcel(ByRef Form1 As Object, ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef txtinput As System.Windows.Forms.TextBox, ByRef lstsalaryitems As WinListBox, ByRef CommonDialog1 As Object, ByRef pBar As System.Windows.Forms.ProgressBar, ByRef subwindowname As String, ByRef ExportExistingData As Boolean, Optional ByRef fromDataEntryMain As Boolean = False, Optional ByRef Gridindex As Integer = 0, Optional ByRef exportTallyData As Boolean = True)
        On Error GoTo ErrHandler
        Dim xlsheets() As String
        Dim objxlApp As Object
        Dim CurCol, CurRow, savedRowsel, savedColsel As Integer
        Dim validity, str As String
        Dim nsheets As Integer
        Dim fso As Scripting.FileSystemObject
        Dim computername As String
        Dim sheetname, sheetname2 As String
        Dim wb As Object
        Dim i As Integer
        Dim k As String = ""
        Dim currentsheetname, exportsheetname As String
        Dim updatesheet As Object
        Dim intersheet As Object
        Dim repaintstatus As Boolean
        Dim isSavedAsFromExportShortCut As Boolean

        currentsheetname = ""
        exportsheetname = ""
        fso = New Scripting.FileSystemObjectClass

        ' Repaint state is captured before being turned off, so each exit, including the handler,
        ' can restore the caller's own setting rather than forcing it on.
        repaintstatus = msfg1.Redraw
        msfg1.Redraw = False

        ' IsTallyImport values 1, 2 and 3 select the import modes handled further down. The
        ' feature check, input-box handling and sheet-name lookup run only outside them.
        If filemodule.IsTallyImport <> 1 And filemodule.IsTallyImport <> 2 And filemodule.IsTallyImport <> 3 Then
            If filemodule.InstalledSetupOption = 2 Then
                ' When the feature check fails, the routine leaves before anything else is
                ' changed, so only repaint needs restoring here.
                If ModFilter.ChkFeatureAvailable(Form1, "OTHERS", True, False) = False Then
                    msfg1.Redraw = repaintstatus
                    Exit Sub
                End If
            End If
            'store the row  and col into temp var before it gets modified by checkfordatavalidity function
            CurRow = msfg1.Row
            CurCol = msfg1.Col
            savedRowsel = filemodule.rowsel
            savedColsel = filemodule.colsel
            ' Validity comes from grid columns 11 and 15 of the selected row. A first letter of L
            ' or W is half of the test for hiding the salary-item list.
            validity = modFunction.checkfordatavalidity(VB.Trim(msfg1.get_TextMatrix(filemodule.rowsel, 11)), VB.Trim(msfg1.get_TextMatrix(filemodule.rowsel, 15)), -1)

            If txtinput.Visible Then
                If (VB.Left(VB.Trim(validity), 1) = "L" Or VB.Left(VB.Trim(validity), 1) = "W") And ThisColHasControl(msfg1.get_TextMatrix(filemodule.rowsel, 10), "P", filemodule.colsel, "", False) Then
                    lstsalaryitems.Visible = False
                End If
                ' The owning form's leave handler is called directly, as if focus had left the
                ' input box, before the box is hidden. Forms other than these three get no such
                ' call.
                If Form1 Is My.Forms.frmforms Then
                    My.Forms.frmforms.txtinput_Leave(Nothing, New System.EventArgs())
                ElseIf Form1 Is My.Forms.frmSal1 Then
                    My.Forms.frmSal1.txtinput_Leave(Nothing, New System.EventArgs(), False, False)
                ElseIf Form1 Is My.Forms.frmfbt Then
                    My.Forms.frmfbt.txtinput_Leave(Nothing, New System.EventArgs())
                End If
                txtinput.Visible = False
            End If
        End If
        wb = Nothing
        updatesheet = Nothing
        CreateExcelappObject(objxlApp)
        ' Import templates are named with two year fragments. For example, an AssYear held as
        ' "2023-2024" gives "23" from Mid(3,2) and "24" from Mid(8,2), so the name ends
        ' "_2324.xltm". From a first year of 2023, mode 1 may pick the _NODSC template instead.
        If filemodule.IsTallyImport = 1 Then
            If filemodule.ay_First_part >= 2023 Then
                If (UseWithoutDSCFile(objxlApp)) Then
                    k = filemodule.curdir1 & "\Docs\IMPORT_TALLY_GST_" & VB.Mid(filemodule.AssYear, 3, 2) & VB.Mid(filemodule.AssYear, 8, 2) & "_NODSC.xltm"
                Else
                    k = filemodule.curdir1 & "\Docs\IMPORT_TALLY_GST_" & VB.Mid(filemodule.AssYear, 3, 2) & VB.Mid(filemodule.AssYear, 8, 2) & ".xltm"
                End If
            Else
                k = filemodule.curdir1 & "\Docs\IMPORT_TALLY_GST_" & VB.Mid(filemodule.AssYear, 3, 2) & VB.Mid(filemodule.AssYear, 8, 2) & ".xltm"
            End If
        ElseIf filemodule.IsTallyImport = 2 Or filemodule.IsTallyImport = 3 Then
            If UCase(gst_get_monthname_or_annual()) = "ANNUAL" Then
                ' In the annual case only impcon 48 and 51 set a path; any other value leaves k
                ' empty when the workbook is added.
                If filemodule.impcon = 48 Then
                    k = filemodule.curdir1 & "\Docs\IMPORT_TALLY_GSTR_2A_ANNUAL_" & VB.Mid(filemodule.AssYear, 3, 2) & VB.Mid(filemodule.AssYear, 8, 2) & ".xltm"
                ElseIf filemodule.impcon = 51 Then
                    k = filemodule.curdir1 & "\Docs\IMPORT_TALLY_GSTR_2B_ANNUAL_" & VB.Mid(filemodule.AssYear, 3, 2) & VB.Mid(filemodule.AssYear, 8, 2) & ".xltm"
                End If
            Else
                k = filemodule.curdir1 & "\Docs\IMPORT_TALLY_GSTR_2A_" & VB.Mid(filemodule.AssYear, 3, 2) & VB.Mid(filemodule.AssYear, 8, 2) & ".xltm"
            End If
        Else
            ' Outside the import modes, conversion flag 2 selects the older .xlt template; the
            ' same flag later skips the save step.
            If filemodule.TDSSWVersionConversionFlag = 2 Then
                k = filemodule.curdir1 & "\Docs\ImportSW_1011.xlt"
            Else
                k = filemodule.curdir1 & "\Docs\importsw_1112A.xlt"
            End If
        End If

        If filemodule.IsTallyImport <> 1 And filemodule.IsTallyImport <> 2 And filemodule.IsTallyImport <> 3 Then
            If Form1 Is My.Forms.frmSal1 Then
                currentsheetname = Form1.sSubtableCaption
            Else
                ' A header cell (0,27) containing the fixed-format tag supplies the sheet name
                ' directly. The same tag also routes the export to the fixed-format designer.
                If InStr(1, msfg1.get_TextMatrix(0, 27), "$%XLFXD$%", vbTextCompare) > 0 Then
                    currentsheetname = getSpaceColSpecialStringValues(msfg1.get_TextMatrix(0, 27), "XLFXD", 0)
                Else
                    If fromDataEntryMain Then
                        currentsheetname = remove_imported_sw_identity(msfg1.get_TextMatrix(1, 20))
                    Else
                        currentsheetname = remove_imported_sw_identity(msfg1.get_TextMatrix(0, 20))
                    End If
                    ' The name is taken from between the first two ±E± markers, so "x±E±Staff±E±y"
                    ' gives "Staff". Without a second marker, the length given to Mid is -1, which
                    ' raises an error and lands in the handler.
                    currentsheetname = VB.Mid(currentsheetname, InStr(1, currentsheetname, "±E±", vbTextCompare) + Len("±E±"))
                    currentsheetname = VB.Mid(currentsheetname, 1, InStr(1, currentsheetname, "±E±", vbTextCompare) - 1)
                End If
            End If
        End If

        ' The workbook is named from a main-form text box, with a _Sales or _Purchases suffix in
        ' the import modes; non-GST builds read a different text box.
        If filemodule.GST_Software = 1 Then
            If filemodule.IsTallyImport = 1 Then
                AddExcelWorkBook(k, objxlApp, wb, My.Forms.frmmain.txtname(12).Text & "_Sales", currentsheetname, False)
            ElseIf filemodule.IsTallyImport = 2 Or filemodule.IsTallyImport = 3 Then
                AddExcelWorkBook(k, objxlApp, wb, My.Forms.frmmain.txtname(12).Text & "_Purchases", currentsheetname, False)
            Else
                AddExcelWorkBook(k, objxlApp, wb, VB.Trim(My.Forms.frmmain.txtname(12).Text), currentsheetname, False)
            End If
        Else
            AddExcelWorkBook(k, objxlApp, wb, VB.Trim(My.Forms.frmmain.txtname(0).Text), currentsheetname, False)
        End If

        ' Events and screen updating are switched off only on the path that later switches them
        ' back on; with flag 2 they are left untouched.
        If filemodule.TDSSWVersionConversionFlag <> 2 Then
            objxlApp.EnableEvents = False
            objxlApp.ScreenUpdating = False
        End If
        sheetname = ""
        sheetname2 = ""
        Dim sheetname3 As String
        sheetname3 = ""
        If filemodule.IsTallyImport = 1 Or filemodule.IsTallyImport = 2 Or filemodule.IsTallyImport = 3 Then
            ' Import templates get the assessment year in B1 and in the caption cell A4 of the
            ' first sheet.
            wb.Worksheets(1).Range("B1").value = filemodule.AssYear
            ''Replace old year-504 value with welrezo FY year value
            wb.Worksheets(1).Cells(4, 1).value = "Welrezo GST -           F.Y. : " & filemodule.AssYear
            intersheet = wb.Worksheets("INTER")
            If filemodule.IsTallyImport = 1 Then
                updatesheet = wb.Worksheets("SALES")
            ElseIf filemodule.IsTallyImport = 2 Or filemodule.IsTallyImport = 3 Then
                updatesheet = wb.Worksheets("PURCHASES")
            End If
            exportsheetname = UCase(gst_get_monthname_or_annual())
            ' For a monthly export, INTER's J1 holds pipe-separated entries such as
            ' "#SALES2$APR,MAY". An entry matches when the text after $ holds the month as a whole
            ' comma-separated item. For MAY, $ is at position 8, so Mid(str,2,6) yields "SALES2".
            ' A blank J1 sets nsheets to -1 and the loop does not run.
            If (exportsheetname <> "" And exportsheetname <> "ANNUAL") Then
                xlsheets = Split(intersheet.Cells(1, 10).value, "|")
                If Trim(intersheet.Cells(1, 10).value) = "" Then
                    nsheets = -1
                Else
                    nsheets = UBound(xlsheets)
                End If
                For i = 0 To nsheets - 1
                    str = UCase(Trim(xlsheets(i)))
                    If filemodule.IsTallyImport = 1 Then
                        If sheetname = "" Then
                            If InStr(1, str, "#SALES") = 1 Then
                                Dim mposs As Integer : mposs = 0
                                mposs = InStr(1, str, "$")
                                If mposs <> 0 Then
                                    If InStr(1, "," & Mid(str, mposs + 1) & ",", "," & exportsheetname & ",") > 0 Then
                                        sheetname = Mid(str, 2, mposs - 2)
                                    End If
                                End If
                            End If
                        End If
                        If sheetname2 = "" Then
                            If InStr(1, str, "#EXPORTS") = 1 Then
                                Dim mposs As Integer : mposs = 0
                                mposs = InStr(1, str, "$")
                                If mposs <> 0 Then
                                    If InStr(1, "," & Mid(str, mposs + 1) & ",", "," & exportsheetname & ",") > 0 Then
                                        sheetname2 = Mid(str, 2, mposs - 2)
                                    End If
                                End If
                            End If
                        End If
                        ' Mode 1 needs both a sales and an exports name, so it stops only once
                        ' both are found; modes 2 and 3 stop at the first purchases match.
                        If sheetname <> "" And sheetname2 <> "" Then
                            Exit For
                        End If
                    ElseIf filemodule.IsTallyImport = 2 Or filemodule.IsTallyImport = 3 Then
                        If sheetname3 = "" Then
                            If InStr(1, str, "#PURCHASES") = 1 Then
                                Dim mposs As Integer : mposs = 0
                                mposs = InStr(1, str, "$")
                                If mposs <> 0 Then
                                    If InStr(1, "," & Mid(str, mposs + 1) & ",", "," & exportsheetname & ",") > 0 Then
                                        sheetname3 = Mid(str, 2, mposs - 2)
                                        Exit For
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
                ' Any name other than the default sheet is passed to the month-based helpers,
                ' including an empty one when nothing matched.
                If filemodule.IsTallyImport = 1 Then
                    If sheetname <> "SALES" Then
                        decide_SalesShBasedOnMonth(sheetname, wb, updatesheet)
                    End If
                    If sheetname2 <> "EXPORTS" Then
                        decide_ExportsShBasedOnMonth(sheetname2, wb)
                    End If
                ElseIf filemodule.IsTallyImport = 2 Or filemodule.IsTallyImport = 3 Then
                    If sheetname3 <> "PURCHASES" Then
                        decide_PurchasesShBasedOnMonth(sheetname3, wb, updatesheet)
                    End If
                End If
            End If
            If exportTallyData Then
                ' Gridindex is wrapped in parentheses, so the callee receives a copy and cannot
                ' change the caller's variable.
                Tallygrid_to_GSTexcel((Gridindex), updatesheet)
            End If
            ' INTER is formatted as text before its first row is written, so version, batch number
            ' and year are stored as typed rather than converted by Excel.
            intersheet.Cells.NumberFormat = "@"
            ' A1 gets a tag string that differs per mode; B1 to E1 then carry version, batch, year
            ' and status.
            If filemodule.IsTallyImport = 1 Then
                intersheet.Cells(1, 1).value = "$WiNsArAlXlImPoRtTALLY$"
            ElseIf filemodule.IsTallyImport = 2 Then
                intersheet.Cells(1, 1).value = "$WiNsArAlXlImPoRtTALLY2A$"
            ElseIf filemodule.IsTallyImport = 3 Then
                intersheet.Cells(1, 1).value = "$WiNsArAlXlImPoRtTALLY2B$"
            End If
            intersheet.Cells(1, 2).value = Fileversion_Info
            intersheet.Cells(1, 3).value = filemodule.batchno
            intersheet.Cells(1, 4).value = filemodule.AssYear
            intersheet.Cells(1, 5).value = filemodule.CurStatus_Char
            ' G1 is set to 1 only from a first year of 2021; earlier years keep the template's
            ' value.
            If filemodule.ay_First_part >= 2021 Then
                intersheet.Cells(1, 7).value = "1"
            End If
        Else
            ''''Special Code For FIXED FORMAT
            If InStr(1, msfg1.get_TextMatrix(0, 27), "$%XLFXD$%", vbTextCompare) > 0 Then
                ExportGridDesign_Fxd(msfg1, subwindowname, objxlApp, wb, ExportExistingData, lstsalaryitems, fromDataEntryMain, False, Nothing, -1, "", False)
            Else
                ExportGridDesign_new(msfg1, subwindowname, objxlApp, wb, ExportExistingData, lstsalaryitems, pBar, "", fromDataEntryMain)

            End If 'EndIf for fixed format
        End If
        ' With conversion flag 2, only the Instructions sheet's visibility is changed; no save
        ' dialog runs and events were never switched off.
        If filemodule.TDSSWVersionConversionFlag = 2 Then
            SetXlSheetVisibility(wb.Worksheets("Instructions"), 0)
        Else
            ' The workbook is saved only when Excel reports version 12 or later; otherwise the
            ' first sheet is simply activated.
            If objxlApp.version >= 12 Then
                WorkBookHideSheets_Macro(objxlApp)
                If filemodule.GST_Software <> 1 Then
                    computername = ModFilter.fGetSpecialFolder(0, Form1)
                Else
                    ' The month or annual name is fetched again without upper-casing for frmfbt
                    ' and the import modes. For other GST forms it is still empty, so the folder
                    ' has no month sub-folder.
                    If Form1 Is My.Forms.frmfbt Or (filemodule.IsTallyImport = 1 Or filemodule.IsTallyImport = 2 Or filemodule.IsTallyImport = 3) Then
                        exportsheetname = gst_get_monthname_or_annual()
                    End If
                    If Trim(exportsheetname) = "" Then
                        'Save in DATAFOLDER> GSTR_EXCELS folder
                        computername = fso.BuildPath(filemodule.GSTdata_folder_path, "\GSTR_Excels\" & My.Forms.frmmain.txtname(2).Text)
                    Else
                        'Save in DATAFOLDER> GSTR_EXCELS folder
                        computername = fso.BuildPath(filemodule.GSTdata_folder_path, "\GSTR_Excels\" & My.Forms.frmmain.txtname(2).Text & "\" & exportsheetname)
                    End If
                    If fso.FolderExists(computername) = False Then
                        ModFilter.CreateFolderRecursive(computername)
                    End If
                End If
                ' The suggested name is the workbook name minus its last two characters. A False
                ' result restores selection and repaint and leaves before Excel is made visible.
                If Save_Excel_File_As(CommonDialog1, Mid(wb.Name, 1, Len(wb.Name) - 2), objxlApp, wb, updatesheet, "xlsm", computername, 52, Form1) = False Then
                    filemodule.rowsel = savedRowsel
                    filemodule.colsel = savedColsel
                    msfg1.Col = CurCol
                    msfg1.Row = CurRow
                    objxlApp = Nothing
                    wb = Nothing
                    updatesheet = Nothing
                    msfg1.Redraw = repaintstatus
                    Exit Sub
                End If

                If filemodule.GST_Software = 1 Then
                    ' A shortcut to GSTR_Excels is created only when the file landed under the
                    ' data folder. The flag set here later drives the focus return and
                    ' confirmation message.
                    If InStr(1, wb.path, filemodule.GSTdata_folder_path, vbTextCompare) > 0 Then
                        CreateShortCutAtDest(fso.BuildPath(filemodule.GSTdata_folder_path, "GSTR_Excels"), fGetSpecialFolder(0, Form1), "GSTR_Excels", "", "")
                        isSavedAsFromExportShortCut = True
                    End If
                End If

                ' Hidden sheets and INTER row 1 are shown again after saving. Saved is then set to
                ' True, so these display changes do not prompt a save on close.
                WorkBookUnhideSheet_Macro(objxlApp)
                wb.Worksheets("INTER").rows(1).Hidden = False
                updatesheet = wb.Worksheets(1)
                updatesheet.Activate()
                wb.Saved = True
            Else
                updatesheet = wb.Worksheets(1)
                updatesheet.Activate()
            End If
            objxlApp.EnableEvents = True
            objxlApp.ScreenUpdating = True
        End If
        ' Once Excel is visible, the error handler no longer closes it and only turns its events
        ' and screen updating back on.
        objxlApp.Visible = True
        If isSavedAsFromExportShortCut = True Then
            ' Focus returns to the grid except when an import mode was started from the main form.
            If Not ((filemodule.IsTallyImport = 1 Or filemodule.IsTallyImport = 2 Or filemodule.IsTallyImport = 3) And UCase(Form1.Name) = "FRMMAIN") = True Then
                ModFilter.SetBackFocus(msfg1)
            End If
            ' The message depends on the mode and on whether grid data was copied into the sheet.
            If filemodule.IsTallyImport = 1 Then
                If exportTallyData Then
                    MsgWelrezo("1977", "importType", "Sales", "")
                Else
                    MsgWelrezo("2062", "", "", "")
                End If
            Else
                If filemodule.IsTallyImport = 2 Or filemodule.IsTallyImport = 3 Then
                    If exportTallyData Then
                        MsgWelrezo("1977", "importType", "Purchase", "")
                    Else
                        MsgWelrezo("2062", "", "", "")
                    End If
                Else
                    MsgWelrezo("1877", "", "", "")
                End If
            End If
            objxlApp.Visible = True
        End If

        ' On a normal exit, COM references are dropped and the selection saved at the start is put
        ' back, undoing any moves made while exporting.
        objxlApp = Nothing
        wb = Nothing
        updatesheet = Nothing
        filemodule.rowsel = savedRowsel
        filemodule.colsel = savedColsel
        msfg1.Col = CurCol
        msfg1.Row = CurRow
        fso = Nothing

        msfg1.Redraw = repaintstatus

        Exit Sub
ErrHandler:
        ' If Excel is still hidden, the handler closes the workbook and quits Excel. Otherwise it
        ' turns Excel events and screen updating back on. It restores repaint before logging the
        ' error. Grid selection is not restored here.
        If Not objxlApp Is Nothing Then
            If Not objxlApp.Visible Then
                If Not wb Is Nothing Then
                    wb.Close(False)
                End If
                objxlApp.Quit()
                objxlApp = Nothing
            Else
                objxlApp.EnableEvents = True
                objxlApp.ScreenUpdating = True
            End If
        End If

        fso = Nothing

        msfg1.Redraw = repaintstatus
        ' The log entry appends the routine name after ten spaces.
        msglog(Err.Description & Space(10) & "ExportSubWindowFormatToExcel", False, True)
    End Sub
End Module
