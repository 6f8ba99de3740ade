' Builds an output document for the current form from a template file in the docs folder under
' curdir1, choosing one of three paths by dosprn. A value of 2 reads a .dat template and writes an
' XML or JSON file. A value of 3 reads a .txt template into a temporary grid and exports it into
' an Excel workbook. Any other value uses a .kts template, or a .pdf one for FORM1/FORM4S before
' 2016, to produce RTF/PDF output or to call an online-return handler. Each path first fills
' MDIItax.MSFGforms through the grid formatting routines, with ProgressBar1 tracking progress, and
' then hands that grid to a writer. Along the way it sets or resets shared module state such as
' FORMGSTR3B_Ereturn, useoRsGlob, can_pro and totalsubwindowcolumns.
Imports Microsoft.VisualBasic.Compatibility.VB6

Partial Module modFunction2

    Public Sub generate_forms(ByRef filename As String, ByRef ProgressBar1 As System.Windows.Forms.ProgressBar,
                              ByRef dosprn As Byte, Optional ByRef form1flag As Byte = 0, Optional ByRef bol_clr As Boolean = False,
                              Optional ByRef Specialxmlflag As Byte = 0, Optional ByRef ServicesSelected As Integer = -1,
                              Optional ByRef advrecreate As Boolean = False, Optional ByRef AssNamPAN As String = "",
                              Optional ByRef ImprtMultShtArryMthd As Boolean = False, Optional ByRef json As Byte = 0)
        ' Any runtime error jumps to errHandler, which only logs and resets useoRsGlob and
        ' FORMGSTR3B_Ereturn, so the grid clearing at the end is skipped on that route.
        On Error GoTo errHandler
        Dim fs As Scripting.FileSystemObject
        Dim a As String
        Dim strPath As String
        Dim flag As Byte
        fs = New Scripting.FileSystemObject
        Dim oXL, oWb As Object
        Dim sFile As String
        ' Declares 26 elements (indexes 0 to 25); the array is handed to FileReadWrite in the
        ' Excel path and emptied again after use.
        Dim colNames(25) As String
        Dim x As AxwingridCAERPV1.Axwingrid
        Dim i As Integer
        Dim sh As String

        Dim pdfFlag As Boolean
        oXL = Nothing

        Dim selExcelSheet As Object
        Dim monthName As String = ""
        Dim sFSO_tds As New Scripting.FileSystemObject
        Dim folderDest As String = ""
        sFile = ""
        Dim ws As String = ""

        oWb = Nothing

        ' Only the Excel path (dosprn 3) uses oXL, so the other paths leave it as Nothing.
        If dosprn = 3 Then
            CreateExcelappObject(oXL)
        End If

        Dim docsPath As String = curdir1 & "\docs"

        ' When the docs folder check fails, the routine shows a message unless importall is 8,
        ' sets can_pro when ExportDataToTDS is 1, clears the forms grid and stops before any
        ' template is read.
        If modFunction.check_folder_create_if_not(docsPath, False, "Nothing") = False Then
            If importall <> 8 Then MsgWelrezo(668, "", "", "")
            If ExportDataToTDS = 1 Then can_pro = True

            modFilter.cleargrid(MDIItax.MSFGforms)
            Exit Sub
        End If

        ' Permanent info is loaded before any formatting, and the temporary forms grid and its Tag
        ' are emptied so no earlier run's data is left in them.
        modTB.get_Permanent_info(MDIItax.MSFG_Pinfo)


        modFilter.cleargrid(MDIItax.MSFG_TMP_Forms)
        MDIItax.MSFG_TMP_Forms.Tag = ""

        ' The template extension follows dosprn, e.g. filename "Form_X" gives "Form_X.dat" for 2,
        ' "Form_X.txt" for 3 and "Form_X.kts" otherwise; flag copies 2 or 3 and maps every other
        ' value to 1.
        If dosprn = 2 Then
            flag = 2
            strPath = filename & ".dat"
        ElseIf dosprn = 3 Then
            flag = 3
            strPath = filename & ".txt"
        Else
            flag = 1
            strPath = filename & ".kts"

            ' The .pdf template is used only when form1flag is 1, the trimmed form name is FORM1
            ' or FORM4S in any case, and ay_First_part is below 2016; e.g. FORM1 with 2015
            ' switches to .pdf, while 2016 keeps .kts.
            If form1flag = 1 Then
                If UCase(Trim(frmforms_form_name)) = "FORM1" Or UCase(Trim(frmforms_form_name)) = "FORM4S" Then
                    If ay_First_part < 2016 Then
                        pdfFlag = True
                        strPath = filename & ".pdf"
                    End If
                End If
            End If

        End If


        Select Case flag
            Case 1

                ' A missing template ends the routine here, except for FORM67_ONLINE, whose
                ' handler runs without it.
                If Not fs.FileExists(curdir1 & "\docs\" & strPath) Then
                    If Not UCase(Trim(FORMGSTR3B_Ereturn)) = "FORM67_ONLINE" Then
                        MsgWelrezo(669, "filename", filename, "")
                        Exit Sub
                    End If
                End If

                ' The report panel is shown only when frmmain's own progress frame is hidden; it
                ' is restored to its default layout after the Select.
                If Not frmmain.fraprogress.Visible Then
                    frmReport.fraform1.Visible = True
                    frmReport.lblpercent.Visible = False
                    frmReport.Label7.Visible = False
                End If

                If form1flag = 1 Then

                    ProgressBar1.Maximum = 3
                    ProgressBar1.Value = 0
                    sh = frmforms_table_get("PROCEDURE_NUM", False)

                    ' A PROCEDURE_NUM of "1" skips generation entirely. Otherwise Val(sh) is
                    ' passed as the procedure number, and pdfFlag picks the writer. The PDF writer
                    ' gets the form name with "FORM" removed case-insensitively (e.g. "FORM4S"
                    ' becomes "4S") and the full docs path, while the RTF writer gets the bare
                    ' strPath.
                    If Not (sh) = "1" Then
                        If grid_values_formatting_Form1(ProgressBar1, Val(sh), pdfFlag, False) Then
                            If pdfFlag = True Then
                                find_and_replace_pdf(MDIItax.MSFGforms, Replace(frmforms_form_name, "FORM", "", 1, -1, CompareMethod.Text), curdir1 & "\docs\" & strPath, True)
                            Else
                                find_and_replace_rtf(MDIItax.MSFGforms, strPath, ProgressBar1, True, Val(sh), "", False)
                            End If
                        End If
                    End If

                Else

                    ' The progress range is rows + 4, plus 3 on frmReport or plus 50 on frmform16;
                    ' e.g. 20 rows on frmReport gives 27. The frmform16 test is an exact,
                    ' case-sensitive name match.
                    If UCase(ProgressBar1.FindForm.Name) = "FRMREPORT" Then
                        ProgressBar1.Maximum = MDIItax.MSFGforms.Rows + 4 + 3
                    Else
                        If "frmform16" = ProgressBar1.FindForm.Name Then
                            ProgressBar1.Maximum = MDIItax.MSFGforms.Rows + 4 + 50
                        Else
                            ProgressBar1.Maximum = MDIItax.MSFGforms.Rows + 4
                        End If
                    End If

                    ProgressBar1.Value = 1

                    If grid_values_formatting(ProgressBar1, 0, 0, filename) Then

                        ' Outside GST mode, FORM10E_ONLINE and FORM67_ONLINE run their online
                        ' handlers and clear the request, and anything else writes RTF. In GST
                        ' mode the two Chrome handlers or RTF are chosen, and the request is
                        ' cleared in every case.
                        If GST_Software = 0 Then

                            If UCase(Trim(FORMGSTR3B_Ereturn)) = "FORM10E_ONLINE" Then

                                Call form10eonline()
                                FORMGSTR3B_Ereturn = ""

                            ElseIf UCase(Trim(FORMGSTR3B_Ereturn)) = "FORM67_ONLINE" Then
                                Call form67online()
                                FORMGSTR3B_Ereturn = ""
                            Else
                                find_and_replace_rtf(MDIItax.MSFGforms, strPath, ProgressBar1, False, 0, "", False)
                            End If
                        Else

                            If UCase(Trim(FORMGSTR3B_Ereturn)) = "GSTR3B_OFFSET" Then
                                FormGSTR3B_EreturnToChrome()
                            ElseIf UCase(Trim(FORMGSTR3B_Ereturn)) = "GSTRCMP_SAVE" Then
                                FormGSTRcmp_EreturnToChrome()
                            Else
                                find_and_replace_rtf(MDIItax.MSFGforms, strPath, ProgressBar1, False, 0, "", False)
                            End If

                            FORMGSTR3B_Ereturn = ""

                        End If
                    End If

                End If

                ' The report form is hidden, focus returns to MDIItax, and the panel height of
                ' 2985 twips is converted to pixels.
                frmReport.Visible = False
                MDIItax.Select()

                frmReport.fraform1.Visible = False
                frmReport.fraform1.Height = TwipsToPixelsY(2985)
                frmReport.lblpercent.Visible = True
                frmReport.Label7.Visible = True

            Case 2

                ' The XML error flag is reset before each XML/JSON attempt.
                XmlErrOcc = False

                If Not fs.FileExists(curdir1 & "\docs\" & strPath) Then

                    ' The missing-file message is suppressed during advanced recreation, and
                    ' can_pro is set only for Specialxmlflag 1.
                    If advrecreate = False Then
                        MsgWelrezo(671, "curdir1 | filename", curdir1 & "|" & filename, "")
                    End If
                    If Specialxmlflag = 1 Then
                        can_pro = True
                    End If
                Else

                    If form1flag = 1 Then

                        ' json is ByRef and is never reset to 0 here, so the caller's value stands
                        ' unless a rule sets it. The pipe-delimited InStr matches whole years
                        ' only. For example, year 2019 with Specialxmlflag 0 stays as it was,
                        ' while 2022 with Specialxmlflag 0 gives JSON.
                        If GST_Software = 0 Then
                            If Specialxmlflag = 3 And InStr(1, "|2017|2018|2019|2020|2021|2022|2023|2024|", "|" & ay_First_part & "|") > 0 Then
                                json = 1
                            ElseIf ay_First_part >= 2021 And Specialxmlflag <> 1 Then
                                json = 1
                            End If

                        End If
                        frmReport.fraform1.Visible = True

                        If advrecreate = False Then
                            ' The template name comes from the XMLTEMPLATE column of the forms
                            ' table. On failure the shared flags are reset, and Exit Select goes
                            ' straight to the final grid clearing.
                            If XmlTeplateFileToGridd(curdir1 & "\docs\" & frmforms_table_get("XMLTEMPLATE", False) & ".dat", 1, 0, -1, False) = False Then
                                useoRsGlob = 0
                                FORMGSTR3B_Ereturn = ""
                                If Specialxmlflag = 1 Then
                                    can_pro = True
                                End If
                                Exit Select
                            End If
                            ProgressBar1.Maximum = 25
                            ProgressBar1.Value = 0

                            sh = frmforms_table_get("PROCEDURE_NUM", False)
                            ' Formulas in the XML grid are evaluated before the values are
                            ' formatted into the forms grid.
                            EvaluateMsfgXmlGridFormula(frmmain.msfgxml)

                            If grid_values_formatting_Form1(ProgressBar1, Val(sh), False, False) Then

                                If json = 1 Then
                                    a = ".json"
                                Else
                                    a = ".xml"
                                End If

                                XMLFileGenerate((frmmain.msfgxml), MDIItax.MSFGforms, filename & a, ProgressBar1, form1flag, 0, 0, 0, False, json)
                            End If
                        Else

                            ' During advanced recreation no file is written; the formatted values
                            ' are saved to the database under AssYear and AssNamPAN instead.
                            ProgressBar1.Maximum = 25
                            ProgressBar1.Value = 0
                            sh = frmforms_table_get("PROCEDURE_NUM", False)

                            If grid_values_formatting_Form1(ProgressBar1, Val(sh), False, advrecreate) Then
                                saveToDb_advRecreate(AssYear, AssNamPAN)
                            End If

                        End If

                        ' Setting bol_clr keeps MSFGforms filled after return, and because it is
                        ' ByRef the caller sees the flag.
                        bol_clr = True
                    Else

                        If Specialxmlflag = 0 Then

                            ' Without form1flag, a Specialxmlflag of 0 only writes a log entry and
                            ' produces no output.
                            msglog("'Specialxmlflag = 0' case executed. Inform coding department" & Space(10) & "generate_forms", False, True)

                        Else

                            If GST_Software = 0 Then

                                'AY2017 onwards using json format
                                If Specialxmlflag = 3 And InStr(1, "|2017|2018|2019|2020|2021|2022|2023|2024|", "|" & ay_First_part & "|") > 0 Then
                                    ' For Specialxmlflag 4, JSON is chosen only for the five
                                    ' listed FrmXML tags from year 2021 onward.
                                    json = 1
                                ElseIf Specialxmlflag = 4 And
                                    (UCase(frmmain.FrmXML.Tag) = "FORM10B" Or UCase(frmmain.FrmXML.Tag) = "FORM29B" Or UCase(frmmain.FrmXML.Tag) = "FORM29C" Or UCase(frmmain.FrmXML.Tag) = "FORM3CEB" _
                                    Or UCase(frmmain.FrmXML.Tag) = "FORM10BB") And ay_First_part >= 2021 Then
                                    json = 1
                                End If

                            End If


                            ' Here the .dat file named after filename is itself the template,
                            ' loaded with the special flag, the selected services and the
                            ' multi-sheet import option.
                            If XmlTeplateFileToGridd(curdir1 & "\docs\" & strPath, 1, Specialxmlflag, ServicesSelected, ImprtMultShtArryMthd) = False Then
                                useoRsGlob = 0
                                FORMGSTR3B_Ereturn = ""
                                If Specialxmlflag = 1 Then
                                    can_pro = True
                                End If
                                Exit Select
                            End If
                            ProgressBar1.Maximum = 25
                            ProgressBar1.Value = 0
                            'To avoid error while reading data from Template file for xml generation
                            MDIItax.MSFGforms.Cols = MDIItax.MSFGforms.Cols + 1

                            ' Grid formulas are evaluated only for special flags 3 and 4.
                            If Specialxmlflag = 3 Or Specialxmlflag = 4 Then
                                EvaluateMsfgXmlGridFormula(frmmain.msfgxml)
                            End If

                            ' useoRsGlob stays 1 only while formatting runs, and afterwards
                            ' oRsGlob is closed if it is still open.
                            useoRsGlob = 1

                            If grid_values_formatting(ProgressBar1, flag, Specialxmlflag, filename) Then

                                If json = 1 Then
                                    a = ".json"
                                Else
                                    a = ".xml"
                                End If

                                XMLFileGenerate((frmmain.msfgxml), MDIItax.MSFGforms, filename & a, ProgressBar1, form1flag, Specialxmlflag, 0, 0, False, json)
                            End If

                            useoRsGlob = 0
                            If oRsGlob.State = ADODB.ObjectStateEnum.adStateOpen Then oRsGlob.Close()

                        End If

                        bol_clr = True

                    End If
                End If

            Case 3
                ' A missing .txt template shows the message, and the Excel instance created
                ' earlier is left as it is.
                If Not fs.FileExists(curdir1 & "\docs\" & strPath) Then
                    MsgWelrezo(671, "curdir1 | filename", curdir1 & "|" & filename, "")
                Else

                    ' Failing to add the temporary grid exits at once, before the final grid
                    ' clearing.
                    If AddGridControl(frmmain, "MsfgDummy2") = False Then
                        Exit Sub
                    End If

                    ' Work is skipped in GST mode when the corruption check returns True, and in
                    ' that case Excel is quit if it has no open workbooks.
                    If Not (GST_Software <> 0 AndAlso checkWhetherSWCorrupted() = True) Then

                        ' The .txt template is read into the temporary grid MsfgDummy2, with
                        ' colNames receiving column names.
                        FileReadWrite(curdir1 & "\docs\" & strPath, True, 25, "", "RA", colNames, "", frmmain.Controls("MsfgDummy2"), "", "", False, True, "generate_forms", False, Nothing)

                        ProgressBar1.Maximum = 25
                        ProgressBar1.Value = 0
                        If grid_values_formatting(ProgressBar1, 0, 0, filename) Then
                            ' sFile is the sheet key, e.g. "Form_GSTR9SUMMARY_2023" becomes
                            ' "GSTR9SUMMARY_2023" and then "GSTR9SUMMARY" after cutting at the
                            ' first underscore.
                            sFile = Replace(filename, "Form_", "")
                            If InStr(1, sFile, "_") > 0 Then
                                sFile = Mid(sFile, 1, InStr(1, sFile, "_") - 1)
                            End If
                            compare_labels(MDIItax.MSFGforms, frmmain.Controls("MsfgDummy2"), sFile)

                            ' The global column count is saved and then replaced by the number
                            ' before "\" in cell (0,31), e.g. "12\..." gives 12; it is restored on
                            ' both exit routes below. If the cell has no "\", Mid gets length -1
                            ' and the error goes to errHandler.
                            Dim tempTotSubWinCols As Object = totalsubwindowcolumns
                            x = frmmain.Controls("MsfgDummy2")
                            totalsubwindowcolumns = Val(Trim(Mid(Trim(x.get_TextMatrix(0, 31)), 1, InStr(1, Trim(x.get_TextMatrix(0, 31)), "\") - 1)))

                            ' Column widths are set, and then every row of the temporary grid is
                            ' formatted in "SUB" mode.
                            SetColWidth(frmmain.Controls("MsfgDummy2"), 0, "", False)
                            For i = 0 To CObj(frmmain.Controls("MsfgDummy2")).rows - 1
                                formatgrid(frmmain.Controls("MsfgDummy2"), i, "SUB", -1)
                            Next i

                            ' GSTR9SUMMARY from 2022 uses a macro template, with the _NODSC
                            ' variant when UseWithoutDSCFile returns True; every other sheet uses
                            ' Instructions.xlt.
                            If UCase(Trim(sFile)) = "GSTR9SUMMARY" AndAlso ay_First_part >= 2022 Then
                                ws = "InstructionsMacro"
                                'Check if DSC file exists
                                If modFunction3.UseWithoutDSCFile(oXL) Then
                                    ws = ws + "_NODSC.xltm"
                                Else
                                    ws = ws + ".xltm"
                                End If
                            Else
                                ws = "Instructions.xlt"
                            End If

                            ' The workbook title is the name field with spaces removed plus
                            ' "_Summary - " and two year digits. Because + binds tighter than &,
                            ' Mid(...) + 1 is added numerically first; e.g. AssYear "2023" gives
                            ' "...Summary - 2324".
                            AddExcelWorkBook(curdir1 & "\docs\" & ws, oXL, oWb, Replace(frmmain.txtname(11).Text, " ", "") & "_Summary - " & Mid(AssYear, 3, 2) & Mid(AssYear, 3, 2) + 1, "", False)

                            ' Events and screen updating stay off while sheets are written and are
                            ' turned back on before the workbook is shown.
                            oXL.EnableEvents = False
                            oXL.screenupdating = False
                            'delete other excel annex
                            If (UCase(Trim(sFile)) <> "GSTR9SUMMARY" OrElse ay_First_part < 2022) Then
                                modFunction3.DeleteOtherSheetsFromExcel(sFile, oXL, oWb)
                            End If

                            'Write the excel sheet
                            oWb.Sheets(sFile).name = "Notes"
                            ' The sheet for sFile has just been renamed "Notes", and the grid
                            ' values are exported into the first worksheet.
                            ExportDataEntryValuesToExcel(frmmain.Controls("MsfgDummy2"), oWb.Worksheets(1), True, Nothing, False, "", -1, "", "", True, False, "", "", "", "", False, False, 0, sFile)

                            'Add all months data
                            If UCase(Trim(sFile)) <> "GSTR9SUMMARY3B" Then export_gst_allmonths(True, oWb)
                            ' The macro-enabled save applies only from Excel version 12 and only
                            ' for GSTR9SUMMARY from 2022.
                            If oXL.version >= 12 AndAlso UCase(Trim(sFile)) = "GSTR9SUMMARY" AndAlso ay_First_part >= 2022 Then
                                'SaveAs folder name
                                monthName = gst_get_monthname_or_annual()

                                ' The target is GSTdata_folder_path\GSTR_Excels\<name field
                                ' 2>\<month or annual>, created with all missing parents.
                                folderDest = sFSO_tds.BuildPath(GSTdata_folder_path, "\GSTR_Excels\" & frmmain.txtname(2).Text & "\" & monthName)

                                If sFSO_tds.FolderExists(folderDest) = False Then
                                    CreateFolderRecursive(folderDest)
                                End If

                                selExcelSheet = oWb.Worksheets(1)

                                ' The save name is the workbook name minus its last two
                                ' characters. If saving fails, references are dropped, the column
                                ' count is restored and the temporary grid is removed before
                                ' exiting, so the final grid clearing is skipped.
                                If Save_Excel_File_As(frmmain.CommonDialog1Save, Mid(CStr(oWb.Name), 1, Len(oWb.Name) - 2), oXL, oWb, selExcelSheet, "xlsm", folderDest, 52, frmmain) = False Then

                                    oXL = Nothing
                                    oWb = Nothing
                                    selExcelSheet = Nothing
                                    totalsubwindowcolumns = tempTotSubWinCols
                                    frmmain.Controls.Remove(frmmain.Controls("MsfgDummy2"))
                                    Exit Sub
                                End If

                            End If

                            ' Excel is left open and visible with the first sheet active.
                            oXL.EnableEvents = True
                            oWb.Worksheets(1).activate()
                            oXL.Visible = True
                            oXL.screenupdating = True
                            totalsubwindowcolumns = tempTotSubWinCols
                        End If
                    Else
                        If oXL.workbooks.count = 0 Then oXL.quit()
                    End If

                    ' After the Excel path, the temporary grid is removed, colNames is emptied and
                    ' the Excel references are dropped, but Excel is not quit.
                    frmmain.Controls.Remove(frmmain.Controls("MsfgDummy2"))
                    Array.Clear(colNames, 0, colNames.Length)
                    oXL = Nothing
                    oWb = Nothing
                    selExcelSheet = Nothing

                End If

        End Select
        fs = Nothing
        ' MSFGforms keeps its contents only when bol_clr is True, while the temporary forms grid
        ' is always cleared on this route.
        If Not bol_clr Then modFilter.cleargrid(MDIItax.MSFGforms)
        modFilter.cleargrid(MDIItax.MSFG_TMP_Forms)
        MDIItax.MSFG_TMP_Forms.Tag = ""
        Exit Sub
errHandler:
        ' The log entry combines the error text with the routine name; no grids are cleared and no
        ' temporary grid is removed here.
        msglog(Err.Description & Space(10) & "generate_forms", False, True)
        useoRsGlob = 0
        FORMGSTR3B_Ereturn = ""
    End Sub

End Module
