' Reads an AIS JSON file, has an external helper program turn it into a text dump, and matches the
' dumped data against a rules table to fill main-window categories or to build a workbook. The
' dump is loaded into the temporary grid "form26ASgrid" and FormAIS.txt into a new MsfgInter
' element j. Add_Form26as_BackendData is then given j and e, and grid e is read as a list of data
' sections. Matching writes colon-joined start and end values into columns 8 and 9 of "rulesGrid",
' and the category loop acts on those ranges. The code relies on module-wide state (rowsel,
' colsel, ExportSWtoExcel, SwRowNumLoopIndx, Ais_export, ais_json_download_date), which it resets
' at the end and in the error handler. For a pair of files, the caller passes 1 and then 2,
' carrying isdataImportedonce and prev_json_fy by reference between the two calls.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.Win32
Imports System.IO
Partial Module modFunction4
	
	''' <summary>
	''' cur_task picks the path: "ENCRYPTED_AIS_JSON_TO_GRID" only exports the decoded grid,
	''' "AISEXCEL" exports to a workbook, and "AIS_ADVANCE_TAX" and "AIS_SELFASSESMNT_TAX" choose
	''' the closing message. cur_file_num_singl0_mult1or2 is 0 for a single file and 1 or 2 for the
	''' first or second of a pair.
	''' </summary>
	Public Sub Ais_proc(ByVal summary_json_path As String, ByVal cur_task As String, Optional ByVal offic_purpose As Boolean = False, Optional ByVal cur_file_num_singl0_mult1or2 As Integer = 0, Optional ByRef isdataImportedonce As Boolean = False, Optional ByRef prev_json_fy As String = "")
		' A runtime error jumps to Ais_err, which unloads the temporary grids and resets the
		' shared globals.
		On Error GoTo Ais_err
		Dim farray() As String
		Dim higharray As Integer
		Dim rarray() As String
        Dim rhigharray, cnt5 As Integer
		Dim found_stackcat As String = ""
		Dim FoundInStack_, ReValidate, found_curcol As Boolean
		Dim created_subtbl_while_mass_bld, runtime_error_occurance_of_import_formula As Byte
		Dim imp_noDSC As Boolean
		Dim form26as As AxwingridCAERPV1.Axwingrid
		Dim xlwSheet As Object
		Dim categ As String = ""
		Dim stac_ As String
		Dim i, currentym As String
		i = "" : currentym = ""
		Dim fs As New Scripting.FileSystemObject
		Dim jpath As String
        ' The whole file is read as text only to look for the marker phrase below; the helper
        ' program does the real parsing.
        jpath = My.Computer.FileSystem.ReadAllText(summary_json_path)
        ' The marker check applies only to office-purpose AISEXCEL calls, so other tasks send any
        ' file on to the converter.
        If offic_purpose = True AndAlso Trim(UCase(cur_task)) = "AISEXCEL" AndAlso VB.InStr(1, jpath, "Annual Information Statement") = 0 Then
            MsgBox("Please enter valid AIS JSON file path") : Exit Sub
        End If
        Dim cconfile As String
        Dim curtaxtable_, ftext_ As String
        ' Json.txt is deleted before the helper runs, so its presence afterwards shows that this
        ' run produced output rather than an earlier one.
        ftext_ = Miscdb_Folder_Path + "\Json.txt"
        ' The helper's argument holds the input path, a mode token and the output path, separated
        ' by pipes.
        cconfile = summary_json_path & "|AIS_JSON_DECRYPT|" & ftext_ & ""
        If fs.FileExists(ftext_) Then
            DeleteFileNew(ftext_, "Ais_proc", "")
        End If
        CheckAndShell(curdir1 & "\SupportPrg\JsonToDat\JsonToDat.exe", cconfile, False, AppWinStyle.Hide, 300000, "")
        MDIItax.Activate()
        ' A missing dump ends the call quietly; no grids have been created yet, so there is
        ' nothing to clean up.
        If Not fs.FileExists(ftext_) Then fs = Nothing : Exit Sub

        Dim e, j As Integer
        Dim cnt, cnt2 As Integer
        Dim lastrowsel, lastcolsel As Integer
        Dim currentform26asrow As Integer
        Dim currntrow As Integer
        Dim currentSubCategory As String
        Dim rangeVal As Integer
        Dim arr() As String = Nothing

        ' If checkbox 8 is enabled and unchecked, it is checked, and modechange runs first when
        ' fullmode is True.
        If frmmain.ChkArray(8).CheckState = System.Windows.Forms.CheckState.Unchecked And frmmain.ChkArray(8).Enabled = True Then
            If fullmode = True Then Call frmmain.modechange()
            frmmain.ChkArray(8).CheckState = System.Windows.Forms.CheckState.Checked
        End If

        ' The code adds two new elements to the MsfgInter control array, both starting at 0 by 0.
        ' Because e is taken after j is loaded, e is j plus 1; for example, if UBound is 3, then j
        ' is 4 and e is 5.
        j = frmmain.MsfgInter.UBound + 1
        frmmain.MsfgInter.Load(j)
        frmmain.MsfgInter(j).Name = getArrayGridname(frmmain.MsfgInter(j).Name, j)
        frmmain.MsfgInter(j).Rows = 0
        frmmain.MsfgInter(j).Cols = 0

        e = frmmain.MsfgInter.UBound + 1
        frmmain.MsfgInter.Load(e)
        frmmain.MsfgInter(e).Name = getArrayGridname(frmmain.MsfgInter(e).Name, e)
        frmmain.MsfgInter(e).Rows = 0
        frmmain.MsfgInter(e).Cols = 0

        ' From here on, each early exit unloads j and e and removes the named grids already added,
        ' so no controls are left behind on frmmain.
        If Not addGridControl(frmmain, "rulesGrid") Then
            frmmain.MsfgInter.Unload(j)
            frmmain.MsfgInter.Unload(e)
            Exit Sub
        End If
        If Not addGridControl(frmmain, "form26ASgrid") Then
            frmmain.MsfgInter.Unload(j)
            frmmain.MsfgInter.Unload(e)
            frmmain.Controls.Remove(frmmain.Controls.Item("rulesGrid"))
            Exit Sub
        End If

        ' The dump fills form26ASgrid; the code below reads column 0 as the key and column 2 as
        ' the value. The return value is not checked.
        FileReadWrite(ftext_, False, 25, "", "RA", arr, "", frmmain.Controls.Item("form26ASgrid"), "", "", False, True, "Ais_proc", False, Nothing)
        ' This task exports the decoded grid as it stands and tears everything down without
        ' matching any rules.
        If Trim(UCase(cur_task)) = "ENCRYPTED_AIS_JSON_TO_GRID" Then
            Call grid2Excel(frmmain.Controls.Item("form26ASgrid"))
            frmmain.MsfgInter.Unload(j)
            frmmain.MsfgInter.Unload(e)
            frmmain.Controls.Remove(frmmain.Controls.Item("form26ASgrid"))
            frmmain.Controls.Remove(frmmain.Controls.Item("rulesGrid"))
            Exit Sub
        End If
        ' Unless the web config value AVOID_AIS_FORMAT_CHCKING is "YES", an external format check
        ' runs on both the original JSON path and the dump path.
        If UCase(Trim(GetWebConfigValue("AVOID_AIS_FORMAT_CHCKING"))) <> "YES" Then LoginToIT_Chrom("AIS_FORMAT_VALIDATE", ChromeCmdlineformat(summary_json_path, "AIS_JSON_FILE_PATH", "") & ChromeCmdlineformat(ftext_, "JSON_DATA_TXTFILE", ""), True, False, "", False, "", False)

        ' The rules table goes into grid j; if it cannot be loaded, all four temporary grids are
        ' removed.
        If FileReadWrite(curdir1 + "\miscdb\FormAIS.txt", True, 25, "", "RA", arr, "", frmmain.MsfgInter(j), "", "", False, False, "Ais_proc", False, Nothing) = False Then
            frmmain.MsfgInter.Unload(j)
            frmmain.MsfgInter.Unload(e)
            frmmain.Controls.Remove(frmmain.Controls.Item("form26ASgrid"))
            frmmain.Controls.Remove(frmmain.Controls.Item("rulesGrid"))
            Exit Sub
        End If

        ' The selection is saved because the category loop moves it; it is put back after the loop
        ' and, in export mode, in the error handler.
        lastrowsel = rowsel : lastcolsel = colsel
        ' Setting ExportSWtoExcel to 1 switches the category loop from key-driven import to
        ' workbook export; it is reset at the end.
        If UCase(Trim(cur_task)) = "AISEXCEL" Then ExportSWtoExcel = 1

        Add_Form26as_BackendData(False, j, e, False, True, cur_task)
        ' The first row of grid e is removed so it takes no part in the matching below.
        frmmain.MsfgInter(e).RemoveItem(0)
        ais_json_download_date = ""
        ' The loop stores the downloadDate value in a global that is cleared on every exit. For
        ' "AIS_SELFASSESMNT_TAX", scanning continues until the row whose column 2 reads "Financial
        ' Year", and the next row's column 2 goes into i for the closing message.
        For cnt = 0 To CObj(frmmain.Controls.Item("form26ASgrid")).rows - 1
            If UCase(Trim(CObj(frmmain.Controls.Item("form26ASgrid")).get_TextMatrix(cnt, 0))) = UCase(Trim("downloadDate")) Then
                ais_json_download_date = Trim(CObj(frmmain.Controls.Item("form26ASgrid")).get_TextMatrix(cnt, 2))
                If UCase(Trim(cur_task)) <> "AIS_SELFASSESMNT_TAX" Then Exit For
            ElseIf UCase(Trim(cur_task)) = "AIS_SELFASSESMNT_TAX" AndAlso UCase(Trim(CObj(frmmain.Controls.Item("form26ASgrid")).get_TextMatrix(cnt, 2))) = UCase(Trim("Financial Year")) Then
                i = Trim(CObj(frmmain.Controls.Item("form26ASgrid")).get_TextMatrix(cnt + 1, 2)) : Exit For
            End If
        Next

        Call append_data_to_grd_ais(frmmain.Controls.Item("form26ASgrid"), frmmain.MsfgInter(e))
        ' rulesGrid is widened to 10 columns so that columns 8 and 9 can hold the matched start
        ' and end values.
        CObj(frmmain.Controls.Item("rulesGrid")).cols = 10

        ' Each section name in column 0 of grid e is compared with column 6 of every rule. When
        ' column 6 holds a colon, it lists several names, so a substring test is used and each
        ' match appends grid e's columns 5 and 6 with colons. For example, a rule "A:B" with A
        ' giving (5, 10) and B giving (20, 30) ends up with "5:20" in column 8 and "10:30" in
        ' column 9. Without a colon, an exact case-insensitive match overwrites both columns.
        For cnt = 0 To frmmain.MsfgInter(e).Rows - 1
            For cnt2 = 0 To CObj(frmmain.Controls.Item("rulesGrid")).rows - 1
                If InStr(1, CObj(frmmain.Controls.Item("rulesGrid")).get_TextMatrix(cnt2, 6), ":") > 0 Then
                    If InStr(1, UCase(Trim(CObj(frmmain.Controls.Item("rulesGrid")).get_TextMatrix(cnt2, 6))), UCase(Trim(frmmain.MsfgInter(e).get_TextMatrix(cnt, 0)))) <> 0 Then
                        If CObj(frmmain.Controls.Item("rulesGrid")).get_TextMatrix(cnt2, 8) = "" Then
                            CObj(frmmain.Controls.Item("rulesGrid")).set_TextMatrix(cnt2, 8, frmmain.MsfgInter(e).get_TextMatrix(cnt, 5))
                            CObj(frmmain.Controls.Item("rulesGrid")).set_TextMatrix(cnt2, 9, frmmain.MsfgInter(e).get_TextMatrix(cnt, 6))
                        Else
                            With CType(frmmain.Controls.Item("rulesGrid"), AxwingridCAERPV1.Axwingrid)
                                .set_TextMatrix(cnt2, 8, .get_TextMatrix(cnt2, 8) & ":" & frmmain.MsfgInter(e).get_TextMatrix(cnt, 5))
                                .set_TextMatrix(cnt2, 9, .get_TextMatrix(cnt2, 9) & ":" & frmmain.MsfgInter(e).get_TextMatrix(cnt, 6))
                            End With
                        End If
                    End If
                Else
                    If UCase(Trim(CObj(frmmain.Controls.Item("rulesGrid")).get_TextMatrix(cnt2, 6))) = UCase(Trim(frmmain.MsfgInter(e).get_TextMatrix(cnt, 0))) Then
                        CObj(frmmain.Controls.Item("rulesGrid")).set_TextMatrix(cnt2, 8, frmmain.MsfgInter(e).get_TextMatrix(cnt, 5))
                        CObj(frmmain.Controls.Item("rulesGrid")).set_TextMatrix(cnt2, 9, frmmain.MsfgInter(e).get_TextMatrix(cnt, 6))
                    End If
                End If
            Next
            IncrmtProgressBar(frmmain.PbarMassImport(0), 2, Nothing)
            frmmain.PbarMassImport(0).Refresh()
        Next

        Dim xlapp As Object = Nothing
        ' In export mode the workbook template depends on UseWithoutDSCFile, and imp_noDSC tells
        ' AddExcelWorkBook which template was chosen. Events and screen updating stay off until
        ' the end or the error handler.
        If ExportSWtoExcel = 1 Then
            CreateExcelappObject(xlapp)
            If UseWithoutDSCFile(xlapp) = True Then
                curtaxtable_ = curdir1 + "\docs\ImportSW_AIS_NoDSC.xlt"
                imp_noDSC = True
            Else
                curtaxtable_ = curdir1 + "\docs\ImportSW_AIS.xlt"
            End If
            Call AddExcelWorkBook(curtaxtable_, xlapp, xlWorkBookObj, Trim(frmmain.txtname(0).Text), "AIS", imp_noDSC)
            xlapp.EnableEvents = False : xlapp.ScreenUpdating = False
        End If
        form26as = frmmain.Controls.Item("form26ASgrid")
        ' Rules with a blank column 4 are skipped. The code also skips any rule whose column 0
        ' equals categ, the last category acted on, because the sub-table step or the key handler
        ' deals with that category's remaining rows.
        For cnt2 = 0 To CObj(frmmain.Controls.Item("rulesGrid")).rows - 1
            If Trim(CObj(frmmain.Controls.Item("rulesGrid")).get_TextMatrix(cnt2, 4)) <> "" Then
                If categ <> UCase(Trim(CObj(frmmain.Controls.Item("rulesGrid")).get_TextMatrix(cnt2, 0))) Then

                    ' Split of an empty string still returns one element, so an empty column sets
                    ' its upper bound to -1, and the range loops then do not run.
                    rarray = Nothing : farray = Nothing
                    rarray = Split(CObj(frmmain.Controls.Item("rulesGrid")).get_TextMatrix(cnt2, 8), ":")
                    If CObj(frmmain.Controls.Item("rulesGrid")).get_TextMatrix(cnt2, 8) = "" Then
                        rhigharray = -1
                    Else
                        rhigharray = UBound(rarray)
                    End If
                    farray = Split(CObj(frmmain.Controls.Item("rulesGrid")).get_TextMatrix(cnt2, 9), ":")
                    If CObj(frmmain.Controls.Item("rulesGrid")).get_TextMatrix(cnt2, 9) = "" Then
                        higharray = -1
                    Else
                        higharray = UBound(farray)
                    End If
                    ' found_curcol becomes True when any end value is greater than its start,
                    ' meaning at least one row lies in range. With "5:20" and "10:20", the first
                    ' pair gives 10 > 5.
                    found_curcol = False
                    For cnt5 = LBound(rarray) To rhigharray
                        If Val(farray(cnt5)) > Val(rarray(cnt5)) Then found_curcol = True : Exit For
                    Next

                    If found_curcol = True Then
                        categ = UCase(Trim(CObj(frmmain.Controls.Item("rulesGrid")).get_TextMatrix(cnt2, 0)))
                        ' GetSwRowNum returns the main-window row for the category, or -1 if it
                        ' has none.
                        currentform26asrow = ModProcessFormula.GetSwRowNum(categ, False, 0)
                        created_subtbl_while_mass_bld = 0
                        ' When no row exists, the code finds the MWCATEGORY row named in column 5
                        ' and walks down while column 14 stays the same. If the category is at row
                        ' 10, rows 11 and 12 share column 14 and row 13 differs, currntrow ends at
                        ' 12. If nothing differs before the last row, it stays on the category
                        ' row.
                        If currentform26asrow = -1 Then
                            currntrow = -1
                            currntrow = searchforcategory(frmmain.msfg1, ModProcessFormula.getArgColVal("MWCATEGORY", CObj(frmmain.Controls.Item("rulesGrid")).get_TextMatrix(cnt2, 5)), 0, 0, "")
                            If currntrow <> -1 Then
                                currentSubCategory = ModProcessFormula.getArgColVal("LISTNAME", CObj(frmmain.Controls.Item("rulesGrid")).get_TextMatrix(cnt2, 5))
                                For cnt5 = currntrow + 1 To frmmain.msfg1.Rows - 1
                                    If frmmain.msfg1.get_TextMatrix(cnt5, 14) <> frmmain.msfg1.get_TextMatrix(currntrow, 14) Then
                                        currntrow = cnt5 - 1 : Exit For
                                    End If
                                Next

                                ' The LISTNAME sub-category is inserted after that row. Rows
                                ' created during an export are flagged so they can be removed once
                                ' the export is done.
                                If checkAndInputData(frmmain.msfg1, currentSubCategory, currntrow, 1, frmmain.txtinput, True, "MAIN", "$%TDSXMLIMPORT$%", 0, 0, False, -1, False, "") = True Then
                                    currentform26asrow = ModProcessFormula.GetSwRowNum(categ, False, 0)
                                    If ExportSWtoExcel > 0 Then created_subtbl_while_mass_bld = 1
                                Else
                                    msglog("Mainwindow row pertaining to '" + categ + "' subtable could not be created in 'checkAndInputData' proc" + Space(10) + "Ais_proc", False, True)
                                End If

                            End If
                        End If
                        ' If there is still no row, the flag set in the Else branch ends the loop,
                        ' and in export mode the workbook is then closed without saving.
                        If currentform26asrow <> -1 Then
                            frmmain.msfg1.Row = currentform26asrow : rowsel = currentform26asrow
                            ' SwRowNumLoopIndx holds the current rule index for the key handler,
                            ' which may move it forward; cnt2 is reloaded from it afterwards so
                            ' that rules already used are skipped.
                            SwRowNumLoopIndx = cnt2

                            If ExportSWtoExcel = 0 Then
                                FoundInStack_ = False
                                ' When column 2 holds a condition, every row from start plus 1 to
                                ' end of each range is tested, and the first hit is enough. For
                                ' example, start 5 and end 8 tests rows 6, 7 and 8. An empty
                                ' condition always counts as found.
                                If Trim(CObj(frmmain.Controls.Item("rulesGrid")).get_TextMatrix(cnt2, 2)) <> "" Then
                                    For cnt5 = LBound(rarray) To rhigharray
                                        For rangeVal = Val(rarray(cnt5)) + 1 To Val(farray(cnt5))
                                            If CheckConditionForm26As(form26as, CObj(frmmain.Controls.Item("rulesGrid")).get_TextMatrix(cnt2, 2), rangeVal, -1) Then
                                                FoundInStack_ = True : Exit For
                                            End If
                                        Next
                                        If FoundInStack_ = True Then Exit For
                                    Next
                                Else
                                    FoundInStack_ = True
                                End If


                                ' A "+" in column 17 marks a row tied to an MSFGsw sub-table,
                                ' whose index is the number after the "+". For a single file or
                                ' the first of a pair, each consecutive rule of this category,
                                ' except those marked "#ForOnlyDateImport$YES|", has its existing
                                ' sub-table rows deleted and the formula recomputed. For the
                                ' second file this step is skipped.
                                If InStr(1, frmmain.msfg1.get_TextMatrix(frmmain.msfg1.Row, 17), "+") > 0 AndAlso cur_file_num_singl0_mult1or2 < 2 Then
                                    ' colsel comes from the last character of column 11; for
                                    ' example, "AB3" gives 3.
                                    colsel = CShort(Mid(frmmain.msfg1.get_TextMatrix(rowsel, 11), Len(frmmain.msfg1.get_TextMatrix(rowsel, 11))))
                                    frmmain.msfg1.Col = colsel
                                    stac_ = frmmain.msfg1.get_TextMatrix(currentform26asrow, 17)
                                    stac_ = Val(Trim(Mid(stac_, InStr(1, stac_, "+") + 1)))
                                    ' processformula reads this global to know its caller, so it
                                    ' is cleared straight afterwards.
                                    Processformula_calledproc = "Ais_proc"
                                    For currntrow = cnt2 To CObj(frmmain.Controls.Item("rulesGrid")).rows - 1
                                        If InStr(1, CObj(frmmain.Controls.Item("rulesGrid")).get_TextMatrix(currntrow, 5), "#ForOnlyDateImport$YES|", CompareMethod.Text) = 0 Then
                                            If UCase(Trim(CObj(frmmain.Controls.Item("rulesGrid")).get_TextMatrix(currntrow, 0))) = categ Then
                                                Call DeleteFlexRowsForExcelImport(frmmain.MSFGsw(CInt(stac_)), CObj(frmmain.Controls.Item("rulesGrid")).get_TextMatrix(currntrow, 1), True, False, "")
                                                rowsel = currentform26asrow
                                                processformula(frmmain.msfg1, currentform26asrow, False, False, False, False, False, False, "", 0)
                                            Else : Exit For
                                            End If
                                        End If
                                    Next
                                    Processformula_calledproc = ""
                                End If
                            End If


                            ' The import is started by selecting the row and column 1, setting
                            ' Ais_export and proc_stack, and passing a key-down event with code
                            ' 122 to the msfg1 handler. Ais_export is reset as soon as the handler
                            ' returns.
                            If FoundInStack_ = True Or ExportSWtoExcel > 0 Then
                                SwRowNumLoopIndx = cnt2
                                ReValidate = True
                                frmmain.msfg1.Row = currentform26asrow
                                rowsel = currentform26asrow
                                frmmain.msfg1.Col = 1 : colsel = 1
                                Ais_export = 1
                                proc_stack = proc_stack + ">es"
                                frmmain.MSFG1_KeyDownEvent_proc(Nothing, New AxwingridCAERPV1.__wingrid_KeyDownEvent(122S, 0S))
                                Ais_export = 0
                                cnt2 = SwRowNumLoopIndx
                                ' A main-window row created only for the export is deleted again.
                                ' For a sub-table row, this is only logged.
                                If created_subtbl_while_mass_bld = 1 Then
                                    If InStr(1, frmmain.msfg1.get_TextMatrix(rowsel, 17), "+") > 0 Then
                                        msglog("auto-created subtable delete case not done", False, True)
                                    Else
                                        rightclick_delete_row(frmmain.msfg1, "MAIN")
                                    End If
                                End If
                            End If
                        Else
                            runtime_error_occurance_of_import_formula = 1
                            Exit For
                        End If
                    End If
                End If
            End If
            IncrmtProgressBar(frmmain.PbarMassImport(0), 2, Nothing)
            frmmain.PbarMassImport(0).Refresh()
        Next

        SwRowNumLoopIndx = 0
        frmmain.MsfgInter.Unload(j)
        frmmain.MsfgInter.Unload(e)
        frmmain.Controls.Remove(frmmain.Controls.Item("form26ASgrid"))
        frmmain.Controls.Remove(frmmain.Controls.Item("rulesGrid"))
        rowsel = lastrowsel : colsel = lastcolsel
        ' If a category failed, the workbook is closed without saving, and the application quits
        ' if it has no other workbooks. Otherwise the first sheet is shown maximized with events
        ' and screen updating turned back on.
        If ExportSWtoExcel = 1 Then
            If runtime_error_occurance_of_import_formula = 1 Then
                ExcelWorkBookClose(xlWorkBookObj, False)
                If xlapp.Workbooks.count = 0 Then xlapp.Quit()
            Else
                xlwSheet = xlWorkBookObj.Worksheets(1)
                xlwSheet.Activate()
                xlWorkBookObj.Activate()
                xlapp.EnableEvents = True : xlapp.ScreenUpdating = True : xlapp.WindowState = xlMaximized : xlapp.Visible = True
            End If
            xlwSheet = Nothing : xlWorkBookObj = Nothing : xlapp = Nothing
        End If
        If UCase(Trim(cur_task)) = "AIS_ADVANCE_TAX" Then
            ' ReValidate is True when at least one category reached the import or export trigger.
            If ReValidate = True Then
                MsgWelrezo(3025, "", "", "")
            Else
                MsgWelrezo(3026, "", "", "")
            End If
        ElseIf UCase(Trim(cur_task)) = "AIS_SELFASSESMNT_TAX" Then
            found_stackcat = ""
            ' A single file (0) or the second of a pair (2) shows the final message. The first of
            ' a pair (1) only records its result and its financial year in the by-reference
            ' parameters for the next call.
            If cur_file_num_singl0_mult1or2 = 0 OrElse cur_file_num_singl0_mult1or2 = 2 Then
                If cur_file_num_singl0_mult1or2 = 2 Then
                    currentym = ""
                    ' The cut-off is 31 March of ay_First_part plus 2, using numeric addition.
                    ' Once today is past that date, the note names both years, prev_json_fy and i.
                    currentym = "31-Mar-" & ay_First_part + 2
                    If Trim(currentym) <> "" Then
                        If DateDiff(Microsoft.VisualBasic.DateInterval.Day, CDate(currentym), CDate(VB6.Format(VB.Now, FullDateFormat))) > 0 Then found_stackcat = prev_json_fy & " && " & i
                    End If
                End If
                ' Message 3027 is shown when anything was imported in this call or the earlier
                ' one; otherwise message 3028 is shown.
                If ReValidate = True OrElse isdataImportedonce = True Then
                    If Trim(found_stackcat) <> "" Then
                        found_stackcat = vbNewLine & vbNewLine & "Note: " & "SA Tax paid in the FY " & found_stackcat & " are only imported. If paid in other FYs, please enter manually."
                    End If
                    MsgWelrezo(3027, "FY", found_stackcat, "")
                Else
                    If Trim(found_stackcat) <> "" Then
                        found_stackcat = vbNewLine & vbNewLine & "Note: " & "AIS data of only FY " & found_stackcat & " are checked. If paid in other FYs, please enter manually."
                    End If
                    MsgWelrezo(3028, "FY", found_stackcat, "")
                End If
            Else
                If ReValidate = True Then isdataImportedonce = True
                prev_json_fy = i
            End If
        ElseIf UCase(Trim(cur_task)) = "AISEXCEL" Then
            If ReValidate = True Then
                MsgWelrezo(3166, "", "", "")
            End If
        End If
        If ExportSWtoExcel = 1 Then ExportSWtoExcel = 0
        ais_json_download_date = ""
        Exit Sub

' j and e stay 0 if the error came before they were assigned, so the range tests unload only
' elements that were actually loaded. The selection is put back only in export mode, and a hidden
' workbook is closed without saving.
Ais_err:
        ais_json_download_date = ""
        SwRowNumLoopIndx = 0
        msglog(Err.Description + Space(10) + "Ais_proc", False, True)
        If e > 0 AndAlso e <= frmmain.MsfgInter.UBound Then frmmain.MsfgInter.Unload(e)
        If j > 0 AndAlso j <= frmmain.MsfgInter.UBound Then frmmain.MsfgInter.Unload(j)
        RemoveGridControl("form26ASgrid")
        RemoveGridControl("rulesGrid")
        If ExportSWtoExcel = 1 Then
            rowsel = lastrowsel : colsel = lastcolsel : ExportSWtoExcel = 0
        End If
        If Not xlapp Is Nothing Then xlapp.EnableEvents = True : xlapp.ScreenUpdating = True
        If Not xlapp Is Nothing AndAlso xlapp.Visible = False Then
            If Not xlWorkBookObj Is Nothing Then ExcelWorkBookClose(xlWorkBookObj, False)
            If xlapp.Workbooks.count = 0 Then xlapp.Quit()
        End If
        xlapp = Nothing : xlWorkBookObj = Nothing : xlwSheet = Nothing

    End Sub

End Module
