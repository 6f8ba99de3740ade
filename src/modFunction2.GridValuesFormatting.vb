' Fills the value column of the main forms grid row by row and then passes the grid on to later
' stages. Each row's label in column 1 picks the route. Labels containing R are resolved through
' category or linked-label lookups, or through LRGST. Other rows evaluate the formula in column 2
' against frmmain.msfg1 and then format the result. While the loop runs, the current row and the
' medium flags sit in globvar_Dicnry for the helpers it calls, and are removed afterwards. When
' the loop ends, the grid is copied to the temp grid or restructured, and the record counters are
' recomputed.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Module modFunction2
	
	
	''' <summary>
	''' Returns True only after a full pass or in automatic paper mode. A cancel or an error returns
	''' False.
	''' </summary>
	Public Function grid_values_formatting(ByRef ProgressBar1 As System.Windows.Forms.ProgressBar, Optional ByVal forms_medium As Byte = 0, Optional ByVal Specialxmlflag As Byte = 0, Optional ByVal formfilename As String = "") As Boolean
		On Error GoTo ErrorHandler
        Dim get_msfgForms_Grid As AxwingridCAERPV1.Axwingrid
		Dim lb_rate_values As AxwingridCAERPV1.Axwingrid
        Dim lbl_name, Debug_form_with_cls_category As String
		Dim currRow As Integer
		Dim gstsheet As Integer
		Dim MsfgInter_ubound As Integer
        Dim grid_values_formatting_LR As String = ""

        Debug_form_with_cls_category = ""
        gstsheet = 0
        get_msfgForms_Grid = MDIItax.MSFGforms

        lb_rate_values = frmmain.msfg1
        ' For GST, a new interim grid is loaded at the next control-array index. Every exit path,
        ' including the error handler, unloads it.
        If GST_Software = 1 Then
            MsfgInter_ubound = frmmain.MsfgInter.UBound + 1
            frmmain.MsfgInter.Load(MsfgInter_ubound)
            frmmain.MsfgInter(MsfgInter_ubound).Name = getArrayGridname(frmmain.MsfgInter(MsfgInter_ubound).Name, MsfgInter_ubound)
        End If
        ' Automatic paper mode skips evaluation. The temp grid is cleared, and the unevaluated
        ' grid is copied into it only before 2023.
        If PaperReturn_Auto = 2 Then
            grid_values_formatting = True
            MDIItax.MSFGformsTemp.Rows = 0
            If ay_First_part < 2023 Then
                GridToGrid(get_msfgForms_Grid, MDIItax.MSFGformsTemp, 1, False)
            End If
            MDIItax.MSFGformsTemp.Tag = Chr(0)
            If GST_Software = 1 Then frmmain.MsfgInter.Unload(MsfgInter_ubound)
            Exit Function
        End If
        ' The added last column holds values, and the loop writes results to column 6. The cancel
        ' path removes the column again.
        get_msfgForms_Grid.Cols = get_msfgForms_Grid.Cols + 1 '' Increase one Column (Value) on the fly
        If (GST_Software = 1 And UCase(Trim(Form_E_or_Paper)) = "DOC") Then get_msfgForms_Grid.Cols = get_msfgForms_Grid.Cols + 1

        If ay_First_part >= 2022 Then
            globvar_Dicnry.Remove("Forms_Medium")
            globvar_Dicnry.Add("Forms_Medium", CStr(forms_medium))

            globvar_Dicnry.Remove("SpecialxmlFlag")
            globvar_Dicnry.Add("SpecialxmlFlag", CStr(Specialxmlflag))
        End If
        ''Reinitialise the current row entry
        globvar_Dicnry.Remove("Mdiitax_MsfgForms_CurrRow")

        ' The row key is added per row and removed at the end of each pass, because a key left in
        ' place would block the next Add.
        For currRow = 0 To get_msfgForms_Grid.Rows - 1 ''for each row
            If ay_First_part >= 2022 Then globvar_Dicnry.Add("Mdiitax_MsfgForms_CurrRow", CStr(currRow))
            System.Windows.Forms.Application.DoEvents()
            ' A cancel drops the value columns added above and leaves the function returning False.
            If can_pro = True Then
                get_msfgForms_Grid.Cols = get_msfgForms_Grid.Cols - 1
                If (GST_Software = 1 And UCase(Trim(Form_E_or_Paper)) = "DOC") Then get_msfgForms_Grid.Cols = get_msfgForms_Grid.Cols - 1
                xml_err_view = 0
                If ExportDataToTDS = 0 Then can_pro = False
                If GST_Software = 1 Then frmmain.MsfgInter.Unload(MsfgInter_ubound)
                Exit Function
            End If
            ''For Progress bar -(frmReport.lblpercent)
            If currRow > 0 And VB.Int(get_msfgForms_Grid.Rows / 3) > 0 Then
                ' The percentage label moves every third of the rows. With 30 rows it shows 4% at
                ' row 10 and 8% at row 20.
                If currRow > 0 And currRow Mod VB.Int(get_msfgForms_Grid.Rows / 3) = 0 Then
                    gstsheet = gstsheet + 1
                    frmReport.lblpercent.Text = CStr(gstsheet * 4) & "%"
                End If
            End If
            lbl_name = UCase(Trim(get_msfgForms_Grid.get_TextMatrix(currRow, 1)))
            ' Rows whose column 2 contains LB first get their column 6 filled by
            ' get_col_for_label. The result can later be overwritten below.
            If InStr(UCase(Trim(get_msfgForms_Grid.get_TextMatrix(currRow, 2))), "LB") > 0 Then
                get_col_for_label(get_msfgForms_Grid, currRow, 6, "")
            End If
            If InStr(1, UCase(Trim(lbl_name)), "R") > 0 Then
                ''Reference for lbl_name
                If GST_Software = 1 And InStr(1, UCase(Trim(lbl_name)), "`LR`", VB.CompareMethod.Text) > 0 And InStr(1, UCase(get_msfgForms_Grid.get_TextMatrix(currRow, 2)), "[LRGST(", VB.CompareMethod.Text) = 1 Then
                    ' lbl_name is not stripped on this route, so the `LR` test further down keeps
                    ' column 6 from being overwritten.
                    LRGST(currRow, get_msfgForms_Grid, frmmain.MsfgInter(MsfgInter_ubound))

                Else

                    Dim LB_Rate_Forms As String

                    ' If it has LB Reference to LR or Rate
                    If InStr(1, UCase(Trim(lbl_name)), "`LR`", VB.CompareMethod.Text) > 0 Then
                        ' The length difference is four times the number of `LR` markers. For
                        ' example, "R1`LR`A`LR``LR`B`LR`" gives LB_Rate_Forms "A,B" and lbl_name
                        ' "R1".
                        If GST_Software = 1 And (Len(lbl_name) - Len(Replace(lbl_name, "`LR`", "", 1, -1, VB.CompareMethod.Text))) = KEY_NOTIFY Then
                            LB_Rate_Forms = Mid(UCase(Trim(lbl_name)), InStr(1, UCase(Trim(lbl_name)), "`LR`", VB.CompareMethod.Text) + Len("`LR`"))
                            LB_Rate_Forms = Mid(LB_Rate_Forms, 1, InStrRev(UCase(Trim(LB_Rate_Forms)), "`LR`", -1, VB.CompareMethod.Text) - 1)
                            LB_Rate_Forms = Replace(LB_Rate_Forms, "`LR``LR`", ",", 1, -1, VB.CompareMethod.Text)
                            lbl_name = Mid(lbl_name, 1, InStr(1, lbl_name, "`LR`", VB.CompareMethod.Text) - 1)

                        Else
                            ' Only the first reference is taken. For example, "R1=`LR`LR1`LR`"
                            ' gives LB_Rate_Forms "LR1" and lbl_name "R1=".
                            LB_Rate_Forms = Mid(UCase(Trim(lbl_name)), InStr(1, UCase(Trim(lbl_name)), "`LR`", VB.CompareMethod.Text) + Len("`LR`")) ''LR1,LR2,LR3
                            LB_Rate_Forms = Mid(LB_Rate_Forms, 1, InStr(1, UCase(Trim(LB_Rate_Forms)), "`LR`", VB.CompareMethod.Text) - 1) ''LR1=
                            lbl_name = Replace(UCase(Trim(lbl_name)), "`LR`" & LB_Rate_Forms & "`LR`", "") ''R1=

                        End If


                        ' The stripped label is written back and registered, so lookups by label
                        ' find this row before the linked rows are gathered.
                        get_msfgForms_Grid.set_TextMatrix(currRow, 1, lbl_name)

                        AddmsfgformsToDictnry(get_msfgForms_Grid, lbl_name, currRow)

                        grid_values_formatting_LR = getAllRowsOfCategory_LinkedLB(currRow, lbl_name, LB_Rate_Forms, 0, False, forms_medium <> 0, Specialxmlflag, 0, False, 20, Debug_form_with_cls_category)
                    Else
                        grid_values_formatting_LR = get_all_rows_of_category(currRow, lbl_name, 20, False, forms_medium, Specialxmlflag, False, False, Debug_form_with_cls_category)
                    End If

                End If
            Else
                ' Formula rows reset the global frow before evaluation. Then get_format_value
                ' formats the raw result for this row.
                frow = 0
                grid_values_formatting_LR = get_result_from_formula(lb_rate_values, Trim(get_msfgForms_Grid.get_TextMatrix(currRow, 2)))
                grid_values_formatting_LR = get_format_value(currRow, grid_values_formatting_LR, lbl_name, False, False, forms_medium, Specialxmlflag, False)
            End If
            If (GST_Software = 1 And InStr(1, UCase(Trim(lbl_name)), "`LR`", VB.CompareMethod.Text) > 0) Then
            Else
                get_msfgForms_Grid.set_TextMatrix(currRow, 6, grid_values_formatting_LR)
            End If
            ' The category text goes to column 0 only when it is non-empty and the run is GST or
            ' the year is 2023 or later. It is then cleared for the next row.
            If Trim(Debug_form_with_cls_category) = "" OrElse (GST_Software <> 1 AndAlso ay_First_part < 2023) Then
            Else
                get_msfgForms_Grid.set_TextMatrix(currRow, 0, Debug_form_with_cls_category)
            End If
            Debug_form_with_cls_category = ""
            ' The progress bar wraps to zero instead of going past its maximum.
            If ProgressBar1.Value = ProgressBar1.Maximum Then
                ProgressBar1.Value = 0
            Else
                ProgressBar1.Value = ProgressBar1.Value + 1
            End If
            ''Reinitialise the current row entry
            If ay_First_part >= 2022 Then globvar_Dicnry.Remove("Mdiitax_MsfgForms_CurrRow")
        Next currRow

        If ay_First_part >= 2022 Then
            globvar_Dicnry.Remove("Forms_Medium")
            globvar_Dicnry.Remove("SpecialxmlFlag")
        End If
        grid_values_formatting = True
        If GST_Software = 1 And UCase(Trim(Form_E_or_Paper)) = "DOC" Then
            RestructureValueCol_GST(get_msfgForms_Grid, False)
            ''To clear unwanted left columns give argument true to RestructureValueCol_GST
        End If
        ' Non-GST runs copy the finished grid into the temp grid, with the Tag set to Chr(0).
        If GST_Software = 0 Then
            MDIItax.MSFGformsTemp.Rows = 0
            GridToGrid(get_msfgForms_Grid, MDIItax.MSFGformsTemp, 0, False)

            MDIItax.MSFGformsTemp.Tag = Chr(0)

        End If
        GSTB2B_LabelBasedRecCount(get_msfgForms_Grid, formfilename)

        If GST_Software = 1 Then frmmain.MsfgInter.Unload(MsfgInter_ubound)
        Exit Function
' Execution reaches this point only on a runtime error. The function keeps its default False, and
' the interim grid is unloaded only if it was loaded at an index above zero.
ErrorHandler:
        msglog(Err.Description & Space(10) & "grid_values_formatting", False, True)
        If GST_Software = 1 And MsfgInter_ubound > 0 Then frmmain.MsfgInter.Unload(MsfgInter_ubound)
    End Function
    ''' <summary>
    ''' Resets both global record counters to zero, then fills them only for GST runs of year 2023
    ''' whose form file name matches one of the two GSTR1 names. Each label found through
    ''' readmsfgformsDictnry adds the non-empty entries of its column 6 value, split by ^, then |,
    ''' then `.
    ''' </summary>
    Private Sub GSTB2B_LabelBasedRecCount(ByVal mdiitax_msfgForms As AxwingridCAERPV1.Axwingrid, Optional ByVal formfilename As String = "")
        ''To find the count of Records at Form level
        On Error GoTo ErrorHandler
        Dim toload As Boolean
        Dim X, i As Integer
        Dim labelRefs() As String
        gst_b2b_eret_rec_count_sw_lbl = 0
        gst_b2b_eret_delrec_count_sw_lbl = 0
        If GST_Software = 1 AndAlso ay_First_part = 2023 AndAlso (UCase(Trim(formfilename)) = "FORM_GSTR1_2324" OrElse UCase(Trim(formfilename)) = "FORM_GSTR1_OF_2324") Then
            toload = True
        Else
            toload = False
        End If
        If toload = True Then
            'Set Record count value based on Record Details labels
            labelRefs = "~1104R~,~1380R~,~2108R~,~2150R~".Split(","c)
            For i = LBound(labelRefs, 1) To UBound(labelRefs, 1)
                If readmsfgformsDictnry(labelRefs(i).Trim.ToUpper, X, "get_label_value") Then
                    SplitString_GetNonEmptyEntriescount(mdiitax_msfgForms.get_TextMatrix(X, 6), {"^", "|", "`"}, 0, gst_b2b_eret_rec_count_sw_lbl)
                End If
            Next i
            ' The deleted-record pass adds into the second counter only. Labels that are not found
            ' add nothing.
            X = 0
            'Set Deleted Record count value
            labelRefs = "~1152R~,~1386R~,~3122R~,~2289R~".Split(","c)
            For i = LBound(labelRefs, 1) To UBound(labelRefs, 1)
                If readmsfgformsDictnry(labelRefs(i).Trim.ToUpper, X, "get_label_value") Then
                    SplitString_GetNonEmptyEntriescount(mdiitax_msfgForms.get_TextMatrix(X, 6), {"^", "|", "`"}, 0, gst_b2b_eret_delrec_count_sw_lbl)
                End If
            Next i
        End If
        Exit Sub
ErrorHandler:
        msglog(Err.Description & Space(10) & "GSTB2B_LabelBasedRecCount", False, True)
    End Sub
    ''' <summary>
    ''' Counts the non-empty leaf entries of str1 into rCount, adding to what rCount already holds.
    ''' The string is split by seplist(level). For each non-empty piece, the method recurses at the
    ''' first deeper separator that the piece contains. A piece with no deeper separator, or one at
    ''' the last level, counts as one. For example, "a|b^^c" with ^, |, ` adds 3.
    ''' </summary>
    Public Sub SplitString_GetNonEmptyEntriescount(ByVal str1 As String, ByVal seplist() As String,
                                           ByRef level As Byte, ByRef rCount As Integer)

        Dim entries() As String
        Dim i, j As Integer
        Dim FoundEmptysep As Byte
        FoundEmptysep = 0

        entries = VB.Split(str1, seplist(level))
        Try
            For i = 0 To entries.GetUpperBound(0)
                ' Empty pieces, such as those between doubled separators or from an empty str1,
                ' are never counted.
                If entries(i) <> "" Then

                    If level = seplist.GetUpperBound(0) Then
                        rCount += 1
                    Else
                        FoundEmptysep = 0
                        ' Only the first deeper separator found is used. A piece holding both |
                        ' and ` is split by | first, and its sub-pieces are then checked for `.
                        For j = level + 1 To seplist.GetUpperBound(0)
                            If InStr(1, entries(i), seplist(j), VB.CompareMethod.Text) > 0 Then
                                SplitString_GetNonEmptyEntriescount(entries(i), seplist, j, rCount)
                                FoundEmptysep = 1
                                Exit For
                            End If
                        Next
                        If FoundEmptysep = 0 Then rCount += 1
                    End If
                End If
            Next
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "SplitString_GetNonEmptyEntriescount", False, True)
        End Try
    End Sub
End Module
