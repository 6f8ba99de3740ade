' Converts a spreadsheet exported from Tally into the software's own column layout, driven by a
' mapping grid that pairs each Tally column header with a software column and a tax rate. It first
' checks the mapping: for each rate, the tax columns must line up with the Taxable value columns,
' and if they do not, message 1970 is shown and the import stops on a No answer. It then opens the
' workbook, matches the mapped headers to sheet columns and reads the data rows as tab-separated
' clipboard text. Each sheet row becomes one row per distinct tax rate in a temporary element of
' the frmmain.MsfgInter control array, and amounts are summed across all columns mapped to the
' same heading and rate. That grid goes to ExportSubWindowFormatToExcel, and rows whose cess could
' not be split are coloured in the sheet. The temporary grid and Excel objects are released on
' both the normal path and the error path.
Option Strict Off
Option Explicit On

Partial Module modFunction3
    ''' <summary>
    ''' Returns False when a mapping row lacks a software column or a tax rate, when the mismatch
    ''' prompt is answered No, or when a runtime error reaches the handler; otherwise True.
    ''' fromblank selects which form supplies the export controls and the progress display, and pb
    ''' is advanced only when the sheet has more than 50 used rows.
    ''' </summary>
    Public Function export_tally_inwmformat(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, Optional ByVal fromblank As Boolean = False, Optional ByRef pb As System.Windows.Forms.ProgressBar = Nothing) As Boolean
        ' Every failure after this point jumps to ErrHandler, which logs the error and falls
        ' through to the shared cleanup of the workbook and temporary grid.
        On Error GoTo ErrHandler

        Dim calc_strval As Boolean
        Dim xl_file_exists As Boolean
        Dim CessColIndex_paramvaluecnt_val As Integer
        Dim CessColIndex_paramvaluecnt As Integer
        Dim SOP_Index As Integer
        Dim pb_state As Boolean
        Dim taxval_indx As Integer
        Dim tmpstate_tax_index As Integer
        Dim True_IntraState As Boolean
        Dim tmptots As Byte
        Dim tally_category As String
        Dim CessColIndex_paramvalue() As String
        Dim select_colstr_ext As String
        Dim CessColIndex As String
        Dim tmp_singletaxablevalueblankcnt As Object
        Dim CentralTax_value As Byte
        Dim CGST_Col_Index As Integer
        Dim sop_collen As Integer
        Dim collen As Integer
        Dim taxrate_indx As Integer
        Dim tmptexts22() As String
        Dim tmptexts22cnt As Integer
        Dim tmp_sopidnfcolvalue() As String
        Dim tmp_index_sopidnfcolvalue As Integer
        Dim xl_colcnt As Integer
        Dim tmptexts_tax_col() As String
        Dim tmptexts_tax_cnt As Integer
        Dim sop_idntifycols_valueexists As String
        Dim circle_index As Integer
        Dim objfrm As Object
        Dim totrow_cnt As Integer
        Dim GSTIN_Index As Integer
        Dim xlstartrow As Integer
        Dim cellval As String
        Dim tmprowcnt As Integer
        Dim select_colstr As String
        Dim Row As Integer
        Dim Igst_Col_Actual_Value As Object
        Dim IGST__value As Byte
        Dim IGST_Col_Index As Integer
        Dim xlCopyRange As Object
        Dim Circle_Cnt As Integer
        Dim line_index As Integer
        Dim Col As Integer
        Dim tot_cell_cnt As Integer
        Dim colno As Integer
        ' Mapping list built below as "$!$software||rate||Tally header$!$..."; once the sheet
        ' headers are read, each matched entry gains "||zero-based sheet column", and the outer
        ' "$!$" markers are stripped before any lookup.
        Dim state_collen As String
        Dim cnt1 As Integer
        Dim InvoiceVal_Actualval As String
        Dim RoundOff_Cellvalue As String
        Dim roundoffactualvalue As String
        Dim RoundOff_Tmpstr As String
        Dim tmptexts2() As String
        Dim minrowindex As Integer
        ' Sheet row numbers joined by "||" whose cess amounts are left out of the grid and later
        ' coloured in the sheet.
        Dim not_imported_index As String
        Dim xl_rowcnt As Integer
        Dim tmp_singletaxablevaluecnt As String
        Dim SGST_State_Tax_Col_Index As Integer
        Dim stateTax_value As Byte
        Dim rowscnt As Integer
        Dim InvoiceVal_Index As Integer
        Dim tmptexts As String
        Dim taxablevalue_cnt As String
        Dim taxshare_cnt As String
        Dim singleval() As String
        Dim state_choosen_fields As String
        Dim tmptaxsepaval_cnt As Integer
        Dim single_row_sopidnfcol As String
        Dim sub_taxrate_indx As Integer
        Dim Taxable_value As Byte
        Dim tmpstr2 As String
        Dim CentralTax_Actualval As String
        Dim header_text As String
        Dim IGST_Actualval As String
        Dim StateTax_Actualval As String
        Dim TaxableVal_Actualval As String
        Dim tmptaxsepaval_index As Object
        Dim tmptaxsepaval As String
        Dim tmptexts_temp_col() As String
        Dim val_tempcol As Integer
        Dim colidx_str As String
        Dim No_IntraState As Boolean
        Dim InvoiceVal_Tmpstr As String
        Dim val1 As Integer
        ' Makes the cess column lookup run only once, on the first data row that reaches it.
        Dim cess_lookup_done As Boolean
        ' Lets the error cleanup unload the temporary grid only if Load actually ran.
        Dim grid_loaded As Boolean
        Dim xlApp As Object = Nothing
        Dim con As String
        Dim xlsWorkSheet As Object
        Dim xlWorkBook As Object = Nothing

        TaxableVal_Actualval = ""
        StateTax_Actualval = ""
        CentralTax_Actualval = ""
        IGST_Actualval = ""
        select_colstr = ""
        RoundOff_Cellvalue = ""
        state_choosen_fields = ""
        state_collen = ""
        CessColIndex = ""
        CessColIndex_paramvalue = Nothing
        select_colstr_ext = ""
        not_imported_index = ""

        ' The chosen form supplies txtinput, lstsalaryitems and CommonDialog1Save for the final
        ' export call; these are reached late-bound through Object.
        If fromblank Then
            objfrm = frmmain
        Else
            objfrm = frmSal1
        End If

        tally_category = ""
        ' IsTallyImport 1 selects the sales mapping category and 2 or 3 the purchase one, matching
        ' the Sales/Purchase wording of later messages; any other value leaves the category blank.
        If IsTallyImport = 1 Then
            tally_category = "5.80.05.*.00.00"
        ElseIf (IsTallyImport = 2) Or (IsTallyImport = 3) Then
            tally_category = "5.82.05.*.00.00"
        End If

        ' searchforcategory gives the first mapping row of the category, and the row just above it
        ' is used as the header row when the three mapping columns are found by caption.
        rowscnt = searchforcategory(msfg1, tally_category, 0, 0)

        tmprowcnt = rowscnt - 1
        sop_collen = Val(getcolnum("Column in Tally excel", msfg1, (tmprowcnt), "", False))
        collen = Val(getcolnum("Column in software", msfg1, (tmprowcnt), "", False))
        taxrate_indx = Val(getcolnum("Tax Rate (%)^", msfg1, (tmprowcnt), "", False))
        ' Set before validation so the early exits below report failure.
        export_tally_inwmformat = False
        ' Validation pass over every mapped row of this category. A row with a Tally header but no
        ' software column stops with message 1967, and a tax or taxable-value row without a rate
        ' stops with message 1968.
        For Row = rowscnt To msfg1.Rows - 1
            If tally_category = Trim(msfg1.TextMatrix(Row, TokenSessionReference)) Then
                If Trim(msfg1.TextMatrix(Row, sop_collen)) <> "" Then
                    If Trim(msfg1.TextMatrix(Row, collen)) = "" Then
                        MsgWelrezo("1967", "", "", "")
                        Exit Function
                    ElseIf (UCase(Trim(msfg1.TextMatrix(Row, collen))) = UCase(Trim("CENTRAL TAX"))) Or (UCase(Trim(msfg1.TextMatrix(Row, collen))) = UCase(Trim("STATE TAX"))) Or (UCase(Trim(msfg1.TextMatrix(Row, collen))) = UCase(Trim("Taxable value"))) Or (UCase(Trim(msfg1.TextMatrix(Row, collen))) = UCase(Trim("IGST"))) Then
                        If UCase(Trim(msfg1.TextMatrix(Row, collen))) = UCase(Trim("Taxable value")) Then
                            ' tmptots counts Taxable value mappings and tmpstate_tax_index counts
                            ' Central, State and IGST mappings; both are used only in the check
                            ' after the loop.
                            tmptots = tmptots + 1
                        Else
                            tmpstate_tax_index = tmpstate_tax_index + 1
                        End If
                        If Trim(msfg1.TextMatrix(Row, taxrate_indx)) = "" Then
                            MsgWelrezo("1968", "", "", "")
                            Exit Function
                        End If
                    End If

                    ' Every mapped row is appended, not just tax rows. For example, Taxable value
                    ' at 18 taken from header "Sales 18%" adds "$!$Taxable value||18||Sales 18%".
                    state_collen = state_collen & "$!$" & Trim(msfg1.TextMatrix(Row, collen)) & "||" & Trim(msfg1.TextMatrix(Row, taxrate_indx)) & "||" & Trim(msfg1.TextMatrix(Row, sop_collen))
                End If
            End If
        Next Row

        ' The closing marker lets the header-matching Replace below find every entry, including
        ' the last one, by "||header$!$".
        state_collen = state_collen & "$!$"

        ' Tax columns mapped with no Taxable value column at all go straight to the mismatch
        ' prompt.
        If (Val(tmptots) = 0) And (Not Val(tmpstate_tax_index) = 0) Then
            True_IntraState = True
        End If

        ' Per-rate balance check for each distinct rate other than NA or 0. Central and State Tax
        ' each count half a share and IGST a full share, and the total shares must equal the
        ' number of Taxable value mappings at that rate.
        If Not True_IntraState Then
            For Row = rowscnt To msfg1.Rows - 1
                If tally_category = Trim(msfg1.TextMatrix(Row, TokenSessionReference)) Then
                    If Trim(msfg1.TextMatrix(Row, sop_collen)) <> "" Then
                        No_IntraState = False

                        If Not (UCase(Trim(msfg1.TextMatrix(Row, taxrate_indx))) = "NA") And Not Trim(msfg1.TextMatrix(Row, taxrate_indx)) = "0" Then
                            ' state_choosen_fields keeps the rates already checked as a comma list
                            ' of Val results, so 18 and 18.00 count as one rate.
                            If InStr(1, "," & state_choosen_fields & ",", "," & Val(msfg1.TextMatrix(Row, taxrate_indx)) & ",", vbTextCompare) = 0 Then
                                If state_choosen_fields = "" Then
                                    state_choosen_fields = Val(msfg1.TextMatrix(Row, taxrate_indx))
                                Else
                                    state_choosen_fields = state_choosen_fields & "," & Val(msfg1.TextMatrix(Row, taxrate_indx))
                                End If

                                taxablevalue_cnt = ""
                                taxshare_cnt = ""
                                tmp_singletaxablevaluecnt = ""
                                tmp_singletaxablevalueblankcnt = ""
                                Igst_Col_Actual_Value = ""
                                ' The count covers every row from rowscnt onward with the same
                                ' numeric rate, comparing the software column text
                                ' case-insensitively.
                                For Circle_Cnt = rowscnt To msfg1.Rows - 1
                                    If Val(msfg1.TextMatrix(Row, taxrate_indx)) = Val(msfg1.TextMatrix(Circle_Cnt, taxrate_indx)) Then
                                        Select Case UCase(Trim(msfg1.TextMatrix(Circle_Cnt, collen)))
                                            Case UCase(Trim("CENTRAL TAX"))
                                                taxshare_cnt = Val(taxshare_cnt) + (0.5)
                                                tmp_singletaxablevaluecnt = Val(tmp_singletaxablevaluecnt) + (1)
                                            Case UCase(Trim("STATE TAX"))
                                                taxshare_cnt = Val(taxshare_cnt) + (0.5)
                                                tmp_singletaxablevalueblankcnt = Val(tmp_singletaxablevalueblankcnt) + (1)
                                            Case UCase(Trim("IGST"))
                                                taxshare_cnt = Val(taxshare_cnt) + (1)
                                                Igst_Col_Actual_Value = Val(Igst_Col_Actual_Value) + (1)
                                            Case UCase(Trim("Taxable value"))
                                                taxablevalue_cnt = Val(taxablevalue_cnt) + (1)
                                        End Select
                                    End If
                                Next

                                ' Some unbalanced counts are still accepted. One Taxable value
                                ' with one Central, one State and one IGST gives 2 shares against
                                ' 1 and passes. Two Taxable values with one IGST gives 1 share
                                ' against 2, matches no accepted shape and raises the prompt.
                                If Not Val(taxablevalue_cnt) = Val(taxshare_cnt) Then
                                    If Val(taxablevalue_cnt) = 1 Then
                                        If Val(tmp_singletaxablevaluecnt) = 1 And Val(tmp_singletaxablevalueblankcnt) = 1 And Val(Igst_Col_Actual_Value) = 1 Then
                                            No_IntraState = True
                                        End If
                                    ElseIf Val(taxablevalue_cnt) > 1 Then
                                        ' More than two Taxable value mappings at one unbalanced
                                        ' rate are never accepted.
                                        If Val(taxablevalue_cnt) > 2 Then
                                            No_IntraState = False
                                        Else
                                            If Val(tmp_singletaxablevaluecnt) = Val(taxablevalue_cnt) And Val(tmp_singletaxablevalueblankcnt) = Val(taxablevalue_cnt) And Val(Igst_Col_Actual_Value) = Val(taxablevalue_cnt) Then
                                                No_IntraState = True
                                            ElseIf Val(tmp_singletaxablevaluecnt) = Val(taxablevalue_cnt) And Val(tmp_singletaxablevalueblankcnt) = Val(taxablevalue_cnt) And Val(Igst_Col_Actual_Value) = 1 Then
                                                No_IntraState = True
                                            ElseIf Val(tmp_singletaxablevaluecnt) = 1 And Val(tmp_singletaxablevalueblankcnt) = 1 And Val(Igst_Col_Actual_Value) = Val(taxablevalue_cnt) Then
                                                No_IntraState = True
                                            End If
                                        End If
                                    End If

                                    ' One rejected rate is enough, so Exit For leaves the row loop
                                    ' and later rates are not examined.
                                    If Not No_IntraState Then
                                        True_IntraState = True
                                        Exit For
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Next Row
        End If

        ' Only a No answer to message 1970 stops the import, and when started from the blank form
        ' it also reopens the GST_MAPPING sub-window. Any other answer continues.
        If True_IntraState Then
            Select Case MsgWelrezo("1970", "importType", IIf(IsTallyImport = 1, "Sales", "Purchase"), "")
                Case MsgBoxResult.No
                    export_tally_inwmformat = False
                    If fromblank Then
                        OpenGST_SubWindow("GST_MAPPING", 0, False)
                    End If
                    Exit Function
            End Select
        End If

        ' From here the import reports success unless an error reaches the handler.
        export_tally_inwmformat = True

        con = frmblankforms.txtxlpath.Text
        ' The header row number comes from frmblankforms even when fromblank is False. Non-numeric
        ' text raises an error that goes to ErrHandler.
        xlstartrow = CShort(frmblankforms.txtrw.Text)
        ' detect_excel fills xlApp, xlWorkBook and xl_file_exists, and only the first worksheet is
        ' read afterwards.
        detect_excel(con, xlApp, xlWorkBook, xl_file_exists, True)
        xlsWorkSheet = xlWorkBook.Worksheets(1)

        ' The temporary grid is a new MsfgInter control array element at the next free index.
        ' totrow_cnt holds that index for the rest of the function and for
        ' ExportSubWindowFormatToExcel.
        totrow_cnt = frmmain.MsfgInter.UBound + 1

        frmmain.MsfgInter.Load(totrow_cnt)
        grid_loaded = True
        frmmain.MsfgInter(totrow_cnt).Name = getArrayGridname(frmmain.MsfgInter(totrow_cnt).Name, totrow_cnt)

        ' Clearing to zero and then adding one row leaves row 0 as the header row. Every data row
        ' is appended after it and addressed as Rows - 1.
        frmmain.MsfgInter(totrow_cnt).Rows = 0
        frmmain.MsfgInter(totrow_cnt).Cols = 0
        frmmain.MsfgInter(totrow_cnt).Rows = frmmain.MsfgInter(totrow_cnt).Rows + 1
        ' -1 marks a key column the mapping does not define, so the writes further down skip it.
        taxval_indx = -1
        IGST_Col_Index = -1
        CGST_Col_Index = -1
        SGST_State_Tax_Col_Index = -1
        InvoiceVal_Index = -1
        GSTIN_Index = -1
        ' Builds one grid column per distinct software column name, using the case-insensitive "|"
        ' list and skipping NA and blanks. The round-off row adds no column and only remembers its
        ' Tally header. Each CESS row adds its Tally header to the "!!" list, while the CESS
        ' column itself is added once.
        For Row = rowscnt To msfg1.Rows - 1
            If tally_category = Trim(msfg1.TextMatrix(Row, TokenSessionReference)) Then
                If Not UCase(Trim(msfg1.TextMatrix(Row, collen))) = "NA" And Not Trim(msfg1.TextMatrix(Row, collen)) = "" Then
                    If Not UCase(Trim(msfg1.TextMatrix(Row, collen))) = UCase(Trim("Round off (adjust in Taxable value)")) And Not UCase(Trim(msfg1.TextMatrix(Row, collen))) = UCase(Trim("CESS")) Then
                        If InStr(1, "|" & select_colstr & "|", "|" & msfg1.TextMatrix(Row, collen) & "|", vbTextCompare) = 0 Then
                            frmmain.MsfgInter(totrow_cnt).Cols = frmmain.MsfgInter(totrow_cnt).Cols + 1
                            select_colstr = select_colstr & "|" & msfg1.TextMatrix(Row, collen)
                            frmmain.MsfgInter(totrow_cnt).TextMatrix(0, frmmain.MsfgInter(totrow_cnt).Cols - 1) = msfg1.TextMatrix(Row, collen)

                            Select Case UCase(Trim(msfg1.TextMatrix(Row, collen)))
                                Case UCase("Taxable value")
                                    taxval_indx = CInt(frmmain.MsfgInter(totrow_cnt).Cols - 1)
                                Case UCase("IGST")
                                    IGST_Col_Index = CInt(frmmain.MsfgInter(totrow_cnt).Cols - 1)
                                Case UCase("STATE TAX")
                                    SGST_State_Tax_Col_Index = CInt(frmmain.MsfgInter(totrow_cnt).Cols - 1)
                                Case UCase("CENTRAL TAX")
                                    CGST_Col_Index = CInt(frmmain.MsfgInter(totrow_cnt).Cols - 1)
                                Case UCase("GSTIN")
                                    GSTIN_Index = CInt(frmmain.MsfgInter(totrow_cnt).Cols - 1)
                            End Select

                        End If
                    Else
                        If UCase(Trim(msfg1.TextMatrix(Row, collen))) = UCase(Trim("Round off (adjust in Taxable value)")) Then
                            ' If several round-off rows exist, the last one wins.
                            RoundOff_Cellvalue = Trim(msfg1.TextMatrix(Row, sop_collen))
                        ElseIf UCase(Trim(msfg1.TextMatrix(Row, collen))) = UCase(Trim("CESS")) Then
                            If InStr(1, "|" & select_colstr & "|", "|" & msfg1.TextMatrix(Row, collen) & "|", vbTextCompare) = 0 Then
                                frmmain.MsfgInter(totrow_cnt).Cols = frmmain.MsfgInter(totrow_cnt).Cols + 1
                                select_colstr = select_colstr & "|" & msfg1.TextMatrix(Row, collen)
                                frmmain.MsfgInter(totrow_cnt).TextMatrix(0, frmmain.MsfgInter(totrow_cnt).Cols - 1) = msfg1.TextMatrix(Row, collen)
                            End If
                            If Trim(CessColIndex) = "" Then
                                CessColIndex = Trim(msfg1.TextMatrix(Row, sop_collen))
                            Else
                                CessColIndex = CessColIndex & "!!" & Trim(msfg1.TextMatrix(Row, sop_collen))
                            End If
                        End If
                    End If
                End If
            End If
        Next Row
        ' These two trailing columns are filled for each output row: State of supply from
        ' stateval, and Tax Rate(%) from the rate that produced the row.
        frmmain.MsfgInter(totrow_cnt).Cols = frmmain.MsfgInter(totrow_cnt).Cols + 1
        frmmain.MsfgInter(totrow_cnt).TextMatrix(0, frmmain.MsfgInter(totrow_cnt).Cols - 1) = "State of supply"
        InvoiceVal_Index = frmmain.MsfgInter(totrow_cnt).Cols - 1

        frmmain.MsfgInter(totrow_cnt).Cols = frmmain.MsfgInter(totrow_cnt).Cols + 1
        frmmain.MsfgInter(totrow_cnt).TextMatrix(0, frmmain.MsfgInter(totrow_cnt).Cols - 1) = "Tax Rate(%)"
        sub_taxrate_indx = frmmain.MsfgInter(totrow_cnt).Cols - 1
        ' Matches sheet headers at xlstartrow to mapping entries. The first entry still ending in
        ' "||header$!$" gains the zero-based column, which lines up with the tab-separated fields
        ' because the copied range starts at column A. Example: header "Sales 18%" in column C
        ' turns "...||Sales 18%$!$" into "...||Sales 18%||2$!$". A header repeated in the sheet
        ' feeds the next entry with the same header.
        xl_colcnt = xlsWorkSheet.UsedRange.columns.count
        For colno = 1 To xl_colcnt
            cellval = Trim(xlsWorkSheet.Cells(xlstartrow, colno).value)
            If Not cellval = "" Then
                state_collen = Replace(state_collen, "||" & cellval & "$!$", "||" & cellval & "||" & CStr(colno - 1) & "$!$", 1, 1, vbTextCompare)
                ' The DATE column decides which data rows are imported. Without one, SOP_Index
                ' stays 0 and the first column plays that role.
                If UCase(cellval) = "DATE" Then
                    SOP_Index = colno - 1
                End If
            End If
        Next

        ' Drops the trailing and then the leading "$!$". With no mapped rows the list was just
        ' "$!$" and becomes empty.
        state_collen = Mid(state_collen, 1, Len(state_collen) - Len("$!$"))
        state_collen = Mid(state_collen, Len("$!$") + 1)
        xl_rowcnt = xlsWorkSheet.UsedRange.rows.count
        ' Progress is shown only for sheets over 50 used rows, and the maximum comes from the used
        ' row count minus the rows up to the header.
        If xl_rowcnt > 50 Then
            pb_state = True
            If fromblank Then
                frmblankforms.show_pbtally(Nothing)
            Else
                frmSal1.set_tallyprogressbar()
            End If

            pb.Maximum = xl_rowcnt - (xlstartrow + 1)
        End If
        ' Each "~!~"-separated item holds a sheet column index and a rate, split by "##" as the
        ' row loop uses them. An empty result sets the count to -1, so that loop does not run.
        sop_idntifycols_valueexists = gettallyexcelcolindexs("Taxable value", state_collen, "$!$", "||", True, True, False)
        tmptexts_tax_col = Split(sop_idntifycols_valueexists, "~!~")
        If sop_idntifycols_valueexists = "" Then
            tmptexts_tax_cnt = -1
        Else
            tmptexts_tax_cnt = UBound(tmptexts_tax_col)
        End If
        ' Copies everything below the header row, from column A to the last used row and column,
        ' after RemoveNewLineChars_XlImport has processed the range. Each clipboard line is then
        ' one sheet row with its cells separated by tabs.
        xlCopyRange = xlsWorkSheet.Range("A" & (xlstartrow + 1), xlsWorkSheet.Cells(xlsWorkSheet.UsedRange.row + xlsWorkSheet.UsedRange.rows.count - 1, xl_colcnt))
        RemoveNewLineChars_XlImport(xlCopyRange)
        xlCopyRange.Copy()
        tmptexts = ClipBoardText("ImportFromExcel", 0, 0)
        tmptexts = removeAccents(tmptexts, False)
        ' useoRsGlob stays 1 for the row loop and is reset to 0 both after it and in the error
        ' handler.
        useoRsGlob = 1
        tmptexts2 = Split(tmptexts, vbCrLf)
        ' Split of an empty string still yields one element, so the empty case is forced to -1 to
        ' skip the loop.
        If tmptexts = "" Then
            minrowindex = -1
        Else
            minrowindex = UBound(tmptexts2)
        End If

        For line_index = LBound(tmptexts2) To minrowindex
            ' The first line without a tab, such as an empty one, ends the whole row loop through
            ' the Exit For in the Else branch.
            If InStr(1, tmptexts2(line_index), vbTab) > 0 Then
                tmptexts22 = Split(tmptexts2(line_index), vbTab)

                If tmptexts2(line_index) = "" Then
                    tmptexts22cnt = -1
                Else
                    tmptexts22cnt = UBound(tmptexts22)
                End If
                ' Rows with a blank DATE cell produce no grid rows, but they still advance the
                ' progress bar.
                If Not Trim(tmptexts22(SOP_Index)) = "" Then
                    single_row_sopidnfcol = ""

                    ' Collects the distinct rates whose Taxable value column is filled in this
                    ' row. Example: 18 mapped to column 5 and 12 to column 7, both filled, gives
                    ' "18|12" and two grid rows.
                    For cnt1 = LBound(tmptexts_tax_col) To tmptexts_tax_cnt
                        tmp_sopidnfcolvalue = Split(tmptexts_tax_col(cnt1), "##")

                        If tmptexts_tax_col(cnt1) = "" Then
                            tmp_index_sopidnfcolvalue = -1
                        Else
                            tmp_index_sopidnfcolvalue = UBound(tmp_sopidnfcolvalue)
                        End If
                        tmptaxsepaval_index = Val(tmp_sopidnfcolvalue(0))
                        tmptaxsepaval = Val(tmp_sopidnfcolvalue(1))
                        If Not Trim(tmptexts22(tmptaxsepaval_index)) = "" Then
                            If InStr(1, "|" & single_row_sopidnfcol & "|", "|" & tmptaxsepaval & "|") = 0 Then
                                If single_row_sopidnfcol = "" Then
                                    single_row_sopidnfcol = tmptaxsepaval
                                Else
                                    single_row_sopidnfcol = single_row_sopidnfcol & "|" & tmptaxsepaval
                                End If
                            End If
                        End If
                    Next
                    singleval = Split(single_row_sopidnfcol, "|")

                    If single_row_sopidnfcol = "" Then
                        tmptaxsepaval_cnt = -1
                    Else
                        tmptaxsepaval_cnt = UBound(singleval)
                    End If
                    ' tot_cell_cnt is the last rate index. With no rates it is also 0, so the row
                    ' still gets one grid row, but with no tax amounts.
                    If tmptaxsepaval_cnt = -1 Then
                        tot_cell_cnt = 0
                        single_row_sopidnfcol = ""
                    Else
                        tot_cell_cnt = tmptaxsepaval_cnt
                    End If

                    calc_strval = False
                    ' Cess headers are resolved to sheet column indexes once, on the first row
                    ' that gets here, into the "||" list later passed to color_nonimportedcells.
                    If Not cess_lookup_done Then
                        CessColIndex_paramvalue = Split(CessColIndex, "!!")
                        If CessColIndex = "" Then
                            CessColIndex_paramvaluecnt = -1
                        Else
                            CessColIndex_paramvaluecnt = UBound(CessColIndex_paramvalue)
                        End If
                        CessColIndex_paramvaluecnt_val = CessColIndex_paramvaluecnt
                    End If
                    If Not cess_lookup_done Then
                        For val1 = LBound(CessColIndex_paramvalue) To CessColIndex_paramvaluecnt
                            If Not CessColIndex_paramvalue(val1) = "" Then
                                If Trim(select_colstr_ext) = "" Then
                                    select_colstr_ext = gettallyexcelcolindexs(CessColIndex_paramvalue(val1), state_collen, "$!$", "||", False, False, True)
                                Else
                                    tmpstr2 = gettallyexcelcolindexs(CessColIndex_paramvalue(val1), state_collen, "$!$", "||", False, False, True)
                                    If InStr(1, "||" & (select_colstr_ext) & "||", "||" & (tmpstr2) & "||", vbTextCompare) = 0 Then
                                        select_colstr_ext = (select_colstr_ext) & "||" & (tmpstr2)
                                    End If
                                End If
                            End If
                        Next
                        cess_lookup_done = True
                    End If

                    ' A row is marked and its CESS value left out in two cases: the row yields
                    ' several rates and cess is mapped, or more than one cess header is mapped.
                    If ((tot_cell_cnt > 0 And Not Trim(CessColIndex) = "") Or (CessColIndex_paramvaluecnt_val > 0)) Then
                        calc_strval = True
                    End If

                    If calc_strval Then
                        ' Sheet row number = line_index + xlstartrow + 1; with header row 4, the
                        ' first data line (index 0) is row 5.
                        If InStr(1, "||" & (not_imported_index) & "||", "||" & CStr(line_index + xlstartrow + 1) & "||", vbTextCompare) = 0 Then
                            If Trim(not_imported_index) = "" Then
                                not_imported_index = CStr(line_index + xlstartrow + 1)
                            Else
                                not_imported_index = not_imported_index & "||" & CStr(line_index + xlstartrow + 1)
                            End If
                        End If
                    End If

                    ' One grid row per rate found in this sheet row; fixed columns such as GSTIN
                    ' or invoice value are copied into each of them.
                    For circle_index = 0 To tot_cell_cnt
                        frmmain.MsfgInter(totrow_cnt).Rows = frmmain.MsfgInter(totrow_cnt).Rows + 1

                        ' These flags make each amount heading computed at most once per grid row.
                        Taxable_value = 0
                        stateTax_value = 0
                        IGST__value = 0
                        CentralTax_value = 0

                        For Col = 0 To frmmain.MsfgInter(totrow_cnt).Cols - 1
                            header_text = UCase(Trim(frmmain.MsfgInter(totrow_cnt).TextMatrix(0, Col)))
                            ' Amount columns are filled only when the row has rates, because their
                            ' lookups are keyed by heading plus rate.
                            If header_text = UCase(Trim("Taxable value")) Or header_text = "IGST" Or header_text = "STATE TAX" Or header_text = "CENTRAL TAX" Then

                                If Not Trim(single_row_sopidnfcol) = "" Then
                                    ' Reset for each amount column so the sum starts from zero.
                                    InvoiceVal_Tmpstr = 0
                                    InvoiceVal_Actualval = ""
                                    Select Case header_text
                                        Case UCase(Trim("Taxable value"))
                                            If Taxable_value = 0 Then
                                                ' All sheet columns mapped to this heading at this
                                                ' rate are summed after commas are removed. Example:
                                                ' Taxable value at 18 from two columns holding
                                                ' "1,000.00" and "250" gives 1250.
                                                colidx_str = gettallyexcelcolindexs(header_text & "||" & singleval(circle_index), state_collen, "$!$", "||", True, False, False)
                                                tmptexts_temp_col = Split(colidx_str, "~!~")
                                                If colidx_str = "" Then
                                                    val_tempcol = -1
                                                Else
                                                    val_tempcol = UBound(tmptexts_temp_col)
                                                End If
                                                For cnt1 = LBound(tmptexts_temp_col) To val_tempcol
                                                    InvoiceVal_Actualval = tmptexts22(Val(tmptexts_temp_col(cnt1)))
                                                    InvoiceVal_Actualval = Replace(InvoiceVal_Actualval, ",", "", 1, -1)
                                                    InvoiceVal_Tmpstr = Val(InvoiceVal_Actualval) + Val(InvoiceVal_Tmpstr)
                                                Next

                                                TaxableVal_Actualval = Val(InvoiceVal_Tmpstr)
                                                Taxable_value = 1
                                            End If
                                        Case UCase(Trim("STATE TAX"))
                                            If stateTax_value = 0 Then
                                                colidx_str = gettallyexcelcolindexs(header_text & "||" & singleval(circle_index), state_collen, "$!$", "||", True, False, False)
                                                tmptexts_temp_col = Split(colidx_str, "~!~")
                                                If colidx_str = "" Then
                                                    val_tempcol = -1
                                                Else
                                                    val_tempcol = UBound(tmptexts_temp_col)
                                                End If
                                                For cnt1 = LBound(tmptexts_temp_col) To val_tempcol
                                                    InvoiceVal_Actualval = tmptexts22(Val(tmptexts_temp_col(cnt1)))
                                                    InvoiceVal_Actualval = Replace(InvoiceVal_Actualval, ",", "", 1, -1)
                                                    InvoiceVal_Tmpstr = Val(InvoiceVal_Actualval) + Val(InvoiceVal_Tmpstr)
                                                Next
                                                StateTax_Actualval = Val(InvoiceVal_Tmpstr)
                                                stateTax_value = 1
                                            End If
                                        Case UCase(Trim("CENTRAL TAX"))
                                            If CentralTax_value = 0 Then
                                                colidx_str = gettallyexcelcolindexs(header_text & "||" & singleval(circle_index), state_collen, "$!$", "||", True, False, False)
                                                tmptexts_temp_col = Split(colidx_str, "~!~")
                                                If colidx_str = "" Then
                                                    val_tempcol = -1
                                                Else
                                                    val_tempcol = UBound(tmptexts_temp_col)
                                                End If
                                                For cnt1 = LBound(tmptexts_temp_col) To val_tempcol
                                                    InvoiceVal_Actualval = tmptexts22(Val(tmptexts_temp_col(cnt1)))
                                                    InvoiceVal_Actualval = Replace(InvoiceVal_Actualval, ",", "", 1, -1)
                                                    InvoiceVal_Tmpstr = Val(InvoiceVal_Actualval) + Val(InvoiceVal_Tmpstr)
                                                Next
                                                CentralTax_value = 1
                                                CentralTax_Actualval = Val(InvoiceVal_Tmpstr)
                                            End If
                                        Case UCase(Trim("IGST"))
                                            If IGST__value = 0 Then
                                                colidx_str = gettallyexcelcolindexs(header_text & "||" & singleval(circle_index), state_collen, "$!$", "||", True, False, False)
                                                tmptexts_temp_col = Split(colidx_str, "~!~")
                                                If colidx_str = "" Then
                                                    val_tempcol = -1
                                                Else
                                                    val_tempcol = UBound(tmptexts_temp_col)
                                                End If
                                                For cnt1 = LBound(tmptexts_temp_col) To val_tempcol
                                                    InvoiceVal_Actualval = tmptexts22(Val(tmptexts_temp_col(cnt1)))
                                                    InvoiceVal_Actualval = Replace(InvoiceVal_Actualval, ",", "", 1, -1)
                                                    InvoiceVal_Tmpstr = Val(InvoiceVal_Actualval) + Val(InvoiceVal_Tmpstr)
                                                Next
                                                IGST__value = 1
                                                IGST_Actualval = Val(InvoiceVal_Tmpstr)
                                            End If
                                    End Select
                                End If
                            Else

                                ' Non-amount columns take a single mapped sheet column, and CESS
                                ' is skipped for rows marked above.
                                Dim OK As Boolean = True

                                If calc_strval Then
                                    If header_text = UCase(Trim("CESS")) Then
                                        OK = False
                                    End If
                                End If

                                If OK Then
                                    colidx_str = gettallyexcelcolindexs(header_text, state_collen, "$!$", "||", False, False, False)
                                    If Not Trim(colidx_str) = "" Then
                                        ' Invoice value and cess are stored as numbers with commas
                                        ' stripped; other headings are copied as text.
                                        If header_text = "INVOICE VALUE" Or header_text = "CESS" Then
                                            frmmain.MsfgInter(totrow_cnt).TextMatrix(frmmain.MsfgInter(totrow_cnt).Rows - 1, Col) = Val(Replace(tmptexts22(Val(colidx_str)), ",", "", 1, -1))
                                        Else
                                            frmmain.MsfgInter(totrow_cnt).TextMatrix(frmmain.MsfgInter(totrow_cnt).Rows - 1, Col) = tmptexts22(Val(colidx_str))
                                        End If
                                    End If
                                End If

                            End If
                        Next

                        ' Round-off applies only to the first grid row of a sheet row. Val reads
                        ' the leading number, so "0.40 Dr" gives 0.4. For sales Dr is subtracted
                        ' and Cr added, and for purchases the reverse. Example: a sales taxable
                        ' value of 1000 with "0.40 Dr" becomes 999.6. Text with neither marker
                        ' leaves the value unchanged.
                        If Not Trim(RoundOff_Cellvalue) = "" Then
                            If circle_index = 0 Then
                                roundoffactualvalue = gettallyexcelcolindexs(RoundOff_Cellvalue, state_collen, "$!$", "||", False, False, True)
                                roundoffactualvalue = Val(roundoffactualvalue)
                                RoundOff_Tmpstr = tmptexts22(roundoffactualvalue)
                                InvoiceVal_Actualval = Replace(RoundOff_Tmpstr, ",", "", 1, -1)
                                If InStr(1, RoundOff_Tmpstr, "Dr", vbTextCompare) > 0 Then
                                    If IsTallyImport = 1 Then
                                        TaxableVal_Actualval = Val(TaxableVal_Actualval) - Val(InvoiceVal_Actualval)
                                    ElseIf (IsTallyImport = 2) Or (IsTallyImport = 3) Then
                                        TaxableVal_Actualval = Val(TaxableVal_Actualval) + Val(InvoiceVal_Actualval)
                                    End If
                                ElseIf InStr(1, RoundOff_Tmpstr, "Cr", vbTextCompare) > 0 Then
                                    If IsTallyImport = 1 Then
                                        TaxableVal_Actualval = Val(TaxableVal_Actualval) + Val(InvoiceVal_Actualval)
                                    ElseIf (IsTallyImport = 2) Or (IsTallyImport = 3) Then
                                        TaxableVal_Actualval = Val(TaxableVal_Actualval) - Val(InvoiceVal_Actualval)
                                    End If
                                End If
                            End If
                        End If

                        If Not sub_taxrate_indx = -1 Then
                            If Not Trim(single_row_sopidnfcol) = "" Then
                                ' The rate written here is the one this grid row was built for.
                                frmmain.MsfgInter(totrow_cnt).TextMatrix(frmmain.MsfgInter(totrow_cnt).Rows - 1, sub_taxrate_indx) = Val(singleval(circle_index))
                            End If
                        End If

                        ' Zero amounts are left blank rather than written as 0.
                        If Not (taxval_indx = -1) Then
                            If Not Val(TaxableVal_Actualval) = 0 Then
                                frmmain.MsfgInter(totrow_cnt).TextMatrix(frmmain.MsfgInter(totrow_cnt).Rows - 1, taxval_indx) = Val(TaxableVal_Actualval)
                            End If
                        End If
                        If Not (IGST_Col_Index = -1) Then
                            If Not Val(IGST_Actualval) = 0 Then
                                frmmain.MsfgInter(totrow_cnt).TextMatrix(frmmain.MsfgInter(totrow_cnt).Rows - 1, IGST_Col_Index) = Val(IGST_Actualval)
                            End If
                        End If

                        If Not (SGST_State_Tax_Col_Index = -1) Then
                            If Not Val(StateTax_Actualval) = 0 Then
                                frmmain.MsfgInter(totrow_cnt).TextMatrix(frmmain.MsfgInter(totrow_cnt).Rows - 1, SGST_State_Tax_Col_Index) = Val(StateTax_Actualval)
                            End If
                        End If

                        If Not (CGST_Col_Index = -1) Then
                            If Not Val(CentralTax_Actualval) = 0 Then
                                frmmain.MsfgInter(totrow_cnt).TextMatrix(frmmain.MsfgInter(totrow_cnt).Rows - 1, CGST_Col_Index) = Val(CentralTax_Actualval)
                            End If
                        End If
                        ' stateval derives State of supply from the grid and the GSTIN and tax
                        ' column indexes, any of which may be -1.
                        frmmain.MsfgInter(totrow_cnt).TextMatrix(frmmain.MsfgInter(totrow_cnt).Rows - 1, InvoiceVal_Index) = stateval((frmmain.MsfgInter(totrow_cnt)), GSTIN_Index, SGST_State_Tax_Col_Index, CGST_Col_Index, IGST_Col_Index)
                        ' Clearing the totals keeps one rate's amounts from carrying into the next
                        ' grid row.
                        StateTax_Actualval = 0
                        CentralTax_Actualval = 0
                        IGST_Actualval = 0
                        TaxableVal_Actualval = 0
                    Next
                End If
            Else

                Exit For

            End If

            ' The bar advances once per clipboard line processed, whether or not it produced grid
            ' rows.
            If pb_state Then
                IncrmtProgressBar(pb, 1, Nothing)
            End If

        Next
        ' The shared recordset flag is cleared, and oRsGlob is closed only if its State is 1.
        useoRsGlob = 0
        If oRsGlob.State = 1 Then
            oRsGlob.Close()
        End If
        ' With fromblank the whole blank form is hidden; otherwise the Tally progress frame is
        ' hidden only if it was shown.
        If fromblank Then
            frmblankforms.Visible = False
        Else
            If pb_state Then
                frmSal1.fratally.Visible = False
            End If
        End If
        ' Controls taken from objfrm feed ExportSubWindowFormatToExcel, which also receives the
        ' temporary grid index.
        Dim tmptxt As System.Windows.Forms.TextBox = objfrm.txtinput
        Dim sop_lstsalaryitems As WinListBox = objfrm.lstsalaryitems
        Dim sop_commondilogsave As Object = objfrm.CommonDialog1Save
        Dim sop_frame As System.Windows.Forms.ProgressBar = Nothing
        ExportSubWindowFormatToExcel(objfrm, msfg1, tmptxt, sop_lstsalaryitems, sop_commondilogsave, sop_frame, "", False, False, totrow_cnt, True)
        ' When rows were marked and cess columns were found, those cells are coloured and message
        ' 2042 is shown. Excel is then made visible and maximized (-4137 is Excel's xlMaximized),
        ' leaving the workbook open.
        If Not (Trim(not_imported_index) = "") And Not (Trim(select_colstr_ext) = "") Then
            color_nonimportedcells(not_imported_index, select_colstr_ext, xlsWorkSheet)
            MsgWelrezo(2042, "importType", IIf(IsTallyImport = 1, "Sales", "Purchase"), "")
            xlApp.Visible = True
            xlApp.WindowState = -4137
        Else
            ' Otherwise the workbook is closed only when xl_file_exists is False, and Excel quits
            ' once no workbooks remain.
            If xl_file_exists = False Then
                ExcelWorkBookClose(xlWorkBook, False)
                If xlApp.Workbooks.count = 0 Then
                    xlApp.Quit()
                End If
            End If

        End If
        ' The temporary grid is unloaded after the export, so the control array element does not
        ' persist.
        frmmain.MsfgInter.Unload(totrow_cnt)

        xlCopyRange = Nothing
        singleval = Nothing
        tmptexts_temp_col = Nothing
        tmp_sopidnfcolvalue = Nothing
        tmptexts_tax_col = Nothing
        singleval = Nothing
        xlsWorkSheet = Nothing
        xlWorkBook = Nothing
        xlApp = Nothing
        Exit Function
' Logs the error with the function name and returns False; Resume clears the error before cleanup.
ErrHandler:
        useoRsGlob = 0
        msglog(Err.Description & Space(TokenStatistics) & "export_tally_inwmformat", False, True)
        export_tally_inwmformat = False
        Resume ErrCleanup
ErrCleanup:
        ' Cleanup repeats the normal path's workbook closing but ignores further errors, since the
        ' workbook or grid may be only partly set up.
        On Error Resume Next
        If Not xlWorkBook Is Nothing Then
            If xl_file_exists = False Then
                ExcelWorkBookClose(xlWorkBook, False)
                If xlApp.Workbooks.count = 0 Then
                    xlApp.Quit()
                End If
            End If
        End If
        ' Unload only if Load ran, so an early error does not touch an element that was never
        ' created.
        If grid_loaded Then
            frmmain.MsfgInter.Unload(totrow_cnt)
        End If
    End Function

End Module
