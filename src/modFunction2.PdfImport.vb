' Imports Form16 values from a PDF into the main return grid. import_from_pdf loads a
' year-specific layout file into a hidden grid, and search_txt_pdf uses it to pull each value out
' of the PDF source grid. isform16_pdf_valid then checks the validity markers, the assessment year
' and the PAN before anything is written. Matching formula rows from converted.mdb are loaded into
' a temporary grid and filled with the extracted or computed values, and ImportXmlValuesToFile and
' processformula then apply them. get_selected_emp_category separately finds an employer row in
' the main grid.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Module modFunction2
    Sub import_from_pdf(ByVal msfg_pdfsrc As winhidegrid, ByVal emp_categry_full As String)

        ' Any runtime error jumps to L0, which hides the import frame, closes frmmisadop if it is
        ' loaded, logs the error and closes rsother.
        On Error GoTo L0
        If GST_Software = 1 Then Exit Sub


        Dim a, gd As String
        Dim ld As Byte
        Dim hb As Byte
        Dim rd, rsx, form16valid, total_parts_valid As Byte
        Dim td, celval As String
        Dim fso41 As New Scripting.FileSystemObject

        Dim kk() As String
        ReDim kk(25)
        ' The mdb is copied over the user copy with overwrite True on every call, so the
        ' connection opened below reads a fresh copy.
        CopyFileNew(curdir1 & "\converter\converted.mdb", CurUserAPPpath & "\converted.mdb", True, "import_from_pdf", 0)

    
        Dim fileloc_, tmp_colmap_vals As String
        ' The layout file name takes characters 3-4 of AssYear and everything from character 8 on,
        ' so an AssYear such as "2023-2024" gives pdfform16_2324.txt.
        fileloc_ = curdir1 & "\miscdb\pdfform16_" & Mid(AssYear, 3, 2) & Mid(AssYear, 8) & ".txt"

        If fso41.FileExists(fileloc_) = False Then
            importpdf_exit()
            fso41 = Nothing
            Exit Sub
        End If
        fso41 = Nothing

        '-----
        frmmisadop.MsfgPdfImport = New winhidegrid
        ' search_txt_pdf reads each layout row as a target name (column 0), a label (1), a label
        ' column (2), a value column (3) and a row offset (4).
        FileReadWrite(fileloc_, True, 25, "", "RA", kk, "", frmmisadop.MsfgPdfImport, "", "", False, False, "import_from_pdf", False, Nothing)

        ' Appends one column holding the extracted value for each layout row, which later code
        ' reads as Cols - 1.
        search_txt_pdf(frmmisadop.MsfgPdfImport, msfg_pdfsrc)

        ' Validation has to run after the search because it reads that appended value column.
        If isform16_pdf_valid(frmmisadop.MsfgPdfImport) = False Then
            importpdf_exit()
            Exit Sub
        End If
        '-----

        Dim c, concolprm As Integer
        Dim trgt_colname, masterstr As String

        Dim rsother As ADODB.Recordset


        Dim msfg1 As AxwingridCAERPV1.Axwingrid

        rsother = New ADODB.Recordset

        ConConvrtFormula = New ADODB.Connection

        If addGridControl(frmmain, "MsfgConvrtFormula") = False Then
            importpdf_exit()
            Exit Sub
        End If

        msfg1 = frmmain.Controls("MsfgConvrtFormula")

        ' Any open state is closed before reopening on the copied mdb.
        If ConConvrtFormula.State = 1 Then ConConvrtFormula.Close()
        OpenMdbConnection(ConConvrtFormula, CurUserAPPpath & "\converted.mdb", True, False, False)


        masterstr = "Formula_" & Mid(AssYear, 3, 2) & Mid(AssYear, 8, 2)


        ' The commas wrapped around Row_Applicable make this a whole-item match, so
        ' "A,FORM16IMPORT" matches but "FORM16IMPORTX" does not. The field order fixes the grid
        ' columns: 0 target_col, 2 gr, 9 SW_List, 11 validation, 13 argument and 14 Formula. Rows
        ' come in Sl_No order.
        rsother.Open("Select target_col,WindowName,gr,gc,Year_applicable,listitem,SubWindow,Sw_Index,Sw_Col,SW_List,Col,validation,ParentIdentification,argument,Formula from " & masterstr & " where isnull(gc)<>True and (instr(1,','+ trim(ucase(Row_Applicable)) + ',',',FORM16IMPORT,')>0) order by Sl_No", ConConvrtFormula, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)
        ' Row 0 holds the field names as headers, and null fields leave their cells blank.
        msfg1.Rows = 1
        msfg1.Cols = rsother.Fields.Count
        For c = 0 To rsother.Fields.Count - 1
            msfg1.set_TextMatrix(0, c, rsother.Fields(c).Name)
        Next

        Dim ra, rowcnt, textfieldrow As Integer
        Dim celvalnew, national As String
        Dim temp_col1s As String
        Dim ci, slectd_auto_assess_yearno As Integer
        Dim as_var As Boolean
        Do While Not rsother.EOF
            msfg1.AddItem("")
            rowcnt = msfg1.Rows - 1
            For c = 0 To rsother.Fields.Count - 1
                If IsDBNull(rsother.Fields(c).Value) = False Then
                    msfg1.set_TextMatrix(rowcnt, c, Trim(rsother.Fields(c).Value))
                End If
            Next
            rsother.MoveNext()
        Loop
        rsother.Close()
        If can_pro = True Then
            importpdf_exit()
            Exit Sub
        End If
        ' The added last column receives the value meant for each formula row.
        msfg1.Cols = msfg1.Cols + 1
        ' Each non-empty extracted value goes to the first formula row whose target_col equals its
        ' name, ignoring case. Matching stops at that first hit, so a later row with the same
        ' target_col gets nothing.
        For rowcnt = 1 To frmmisadop.MsfgPdfImport.Rows - 1
            If frmmisadop.MsfgPdfImport.get_TextMatrix(rowcnt, frmmisadop.MsfgPdfImport.Cols - 1) <> "" Then
                temp_col1s = Trim(frmmisadop.MsfgPdfImport.get_TextMatrix(rowcnt, 0))
                For textfieldrow = 0 To msfg1.Rows - 1
                    If UCase(Trim(msfg1.get_TextMatrix(textfieldrow, 0))) = UCase(temp_col1s) Then
                        celvalnew = frmmisadop.MsfgPdfImport.get_TextMatrix(rowcnt, frmmisadop.MsfgPdfImport.Cols - 1)
                        national = msfg1.get_TextMatrix(textfieldrow, 11) 'col=validation
                        ' A value that has a validation rule is copied only when
                        ' XMlImportValidation accepts it; otherwise the cell stays empty.
                        If national <> "" Then
                            as_var = XMlImportValidation(celvalnew, national, "", "")
                            If as_var = True Then
                                msfg1.set_TextMatrix(textfieldrow, msfg1.Cols - 1, celvalnew)
                            End If
                        Else
                            msfg1.set_TextMatrix(textfieldrow, msfg1.Cols - 1, celvalnew)
                        End If
                        Exit For
                    End If
                Next
            End If
        Next


        Dim emppostion, err_chk, pp As String
        Dim EmployersVal_of_emp_frm16 As String

        ' Per the existing comment, the argument looks like "1,2": the part before the first comma
        ' becomes emppostion and the rest becomes the employer value. With no comma, Mid gets a
        ' length of -1, which raises an error and ends in L0.
        pp = getArgColVal("Impt_of_emp_frm16", frmmain.msfg1.get_TextMatrix(8, 29)) '"Impt_of_emp_frm16$1,2"
        emppostion = Mid(pp, 1, InStr(1, pp, ",") - 1)
        EmployersVal_of_emp_frm16 = Mid(pp, InStr(1, pp, ",") + 1)

        ' When the argument starts with "1,", hb is set and the emppos rewrite below is skipped
        ' for every row.
        If InStr(1, frmmain.msfg1.get_TextMatrix(8, 29), "#Impt_of_emp_frm16$1,", CompareMethod.Text) > 0 Then
            hb = 1
        End If

        For rowcnt = 1 To msfg1.Rows - 1
            ' A Formula value is evaluated against this grid and overwrites any extracted value.
            ' Results of "0" or "0.00" are blanked so that they are not imported.
            If Trim(msfg1.get_TextMatrix(rowcnt, 14)) <> "" Then
                celval = get_result_from_formula(msfg1, msfg1.get_TextMatrix(rowcnt, 14))
                If celval = "0" Or celval = "0.00" Then
                    celval = ""
                End If
                msfg1.set_TextMatrix(rowcnt, msfg1.Cols - 1, celval)
            End If

            If hb = 1 Then
                GoTo L2
            ElseIf InStr(1, msfg1.get_TextMatrix(rowcnt, 13), "#emppos$", CompareMethod.Text) > 0 Then
                msfg1.set_TextMatrix(rowcnt, 2, _
             Mid(msfg1.get_TextMatrix(rowcnt, 2), 1, Val(getArgColVal("emppos", msfg1.get_TextMatrix(rowcnt, 13))) - 1) _
             & EmployersVal_of_emp_frm16 _
             & Mid(msfg1.get_TextMatrix(rowcnt, 2), Val(getArgColVal("emppos", msfg1.get_TextMatrix(rowcnt, 13))) + 2))

            End If
' This step runs for every row whether or not hb is set, replacing each `v` in SW_List with
' emppostion.
L2:
            msfg1.set_TextMatrix(rowcnt, 9, Replace(msfg1.get_TextMatrix(rowcnt, 9), "`v`", emppostion, 1, -1, CompareMethod.Text))
        Next

        ' Moving column 14 to the end and then dropping the last column removes Formula, leaving
        ' the values as the final column that ImportXmlValuesToFile reads.
        msfg1.set_ColPosition(14, msfg1.Cols - 1)
        msfg1.Cols = msfg1.Cols - 1
        If can_pro = True Then
            importpdf_exit()
            Exit Sub
        End If
        Dim msgst As String
        ' The not-imported message is built from a global constant evaluated against this grid
        ' before the import runs.
        msgst = get_result_from_formula(msfg1, GetGlobalConstantValue("form16pdf_notimport_msg", ""))

        ' frmmisadop is hidden during the import, and ld records that it was loaded.
        misdopload = 0
        If IsFormLoaded("frmmisadop", "") = True Then
            frmmisadop.Visible = False
            frmmisadop.Select()
            ld = 1
        End If


        proc_stack = proc_stack + ">" + "fn"
        ImportXmlValuesToFile(0, msfg1, msfg1.Cols - 1, "", frmmain.PbarMassImport.Item(0))
        setflags_forfile_edit(False)
        ' Processformula_calledproc names the caller only for this one call and is then cleared.
        Processformula_calledproc = "import_from_pdf"
        processformula(frmmain.msfg1, 20, False, False, False, False, False, False, "", 0)
        Processformula_calledproc = ""


        frmmain.FraMassImport.Visible = False
        importall = 0

        ' The marker is appended to column 20 of the category row, so a repeated import adds it
        ' again.
        rowcnt = searchforindex(frmmain.msfg1, emp_categry_full, 0, 0, False, 0, "")
        frmmain.msfg1.set_TextMatrix(rowcnt, 20, frmmain.msfg1.get_TextMatrix(rowcnt, 20) & "$%ImpForm16$%")
        MsgWelrezo("2481", "notimportlist", msgst, "")
        If IsFormLoaded("frmmisadop", "") = True Then
            AvoidfrmActivated = 1
            If frmmisadop.IsHandleCreated = False Then
                frmmisadop.Select()
            End If
            AvoidfrmActivated = 0
            frmmisadop.Close()
            ld = 0
        End If


        If IsFormLoaded("frmmisadop", "") Then
            frmmisadop.MsfgPdfImport = Nothing
        End If
        frmmain.Controls.Remove(frmmain.Controls("MsfgConvrtFormula"))

        Exit Sub
L0:
        importall = 0
        frmmain.FraMassImport.Visible = False
        If IsFormLoaded("frmmisadop", "") = True Then
            AvoidfrmActivated = 1
            If frmmisadop.IsHandleCreated = False Then
                frmmisadop.Select()
            End If
            AvoidfrmActivated = 0
            frmmisadop.Close()
        End If
        msglog((Err.Description) & Space(10) & "import_from_pdf", False, True)
        Call close_recordsetcommon(rsother, 0, 0, True)
    End Sub

    ''' <summary>
    ''' Scans from row 20 for the first row whose column 8 starts above "1.00", whose column 19
    ''' starts with "D" and whose column 1 starts with "Employer-&lt;selected_emp&gt;:". It returns
    ''' column 8 and passes out column 20 through valuecol_details, or returns "" when nothing
    ''' matches.
    ''' </summary>
    Function get_selected_emp_category(ByVal selected_emp As String, ByRef valuecol_details As String) As String
        On Error GoTo L0
        Dim c As Integer
        get_selected_emp_category = ""
        For c = 20 To frmmain.msfg1.Rows - 1
            ' This is a string comparison of the first four characters, so "2.01" qualifies and
            ' "0.50" does not.
            If Trim(Mid(Trim(frmmain.msfg1.get_TextMatrix(c, 8)), 1, 4)) > "1.00" Then
                If InStr(1, frmmain.msfg1.get_TextMatrix(c, 19), "D") = 1 Then
                    If InStr(1, frmmain.msfg1.get_TextMatrix(c, 1), "Employer-" & selected_emp & ":") = 1 Then
                        get_selected_emp_category = frmmain.msfg1.get_TextMatrix(c, 8)
                        valuecol_details = frmmain.msfg1.get_TextMatrix(c, 20)
                        Exit For
                    End If
                End If
            ElseIf Trim(Mid(Trim(frmmain.msfg1.get_TextMatrix(c, 8)), 1, 4)) > "1.01" Then
                Exit For
            End If
        Next
        Exit Function
L0:
        msglog((Err.Description) & Space(10) & "get_selected_emp_category", False, True)
        Exit Function
    End Function
    ''' <summary>
    ''' For each layout row, this finds the first source row whose label column equals the label and
    ''' reads the value at that row plus the offset, in the value column. For example, a label at
    ''' row 10 with offset 2 and column 3 reads row 12, column 3.
    ''' </summary>
    Private Sub search_txt_pdf(ByRef MsfgPdfImport As winhidegrid, ByVal msfg_pdfsrc As winhidegrid)
        On Error GoTo L0
        Dim celval, trgt_colname As String
        Dim i, rowcnt, ind, colno, lotx As Integer
        ' The new column stays empty for any label that is never found.
        MsfgPdfImport.Cols = MsfgPdfImport.Cols + 1
        For ind = 1 To MsfgPdfImport.Rows - 1
            trgt_colname = UCase(Trim(MsfgPdfImport.get_TextMatrix(ind, 1)))
            lotx = Val(MsfgPdfImport.get_TextMatrix(ind, 2))
            colno = Val(MsfgPdfImport.get_TextMatrix(ind, 3))
            rowcnt = Val(MsfgPdfImport.get_TextMatrix(ind, 4))
            celval = ""
            For i = 0 To msfg_pdfsrc.Rows - 1
                If UCase(Trim(msfg_pdfsrc.get_TextMatrix(i, lotx))) = trgt_colname Then
                    ' When the offset goes past the grid, an error is raised that L0 only logs,
                    ' and the remaining layout rows are left unsearched.
                    celval = Trim(msfg_pdfsrc.get_TextMatrix(i + rowcnt, colno))
                    If celval = "0" Or celval = "0.00" Then
                        celval = ""
                    End If
                    MsfgPdfImport.set_TextMatrix(ind, MsfgPdfImport.Cols - 1, celval)
                    Exit For
                End If
            Next
        Next

        Exit Sub
L0:
        msglog((Err.Description) & Space(10) & "search_txt_pdf", False, True)

    End Sub
    ''' <summary>
    ''' Returns True only when every check below passes; each early exit and the error path return
    ''' the default False.
    ''' </summary>
    Private Function isform16_pdf_valid(ByVal MsfgPdfImport As winhidegrid) As Boolean
        On Error GoTo L0
        Dim col_Name, form16Valpart, doc_pan_no, doc_form16val, doc_parta_val, doc_partb_val, doc_ay, totnum, con_pan_no As String
        Dim rowcnt As Integer
        Dim fg_val As Byte
        doc_form16val = ""
        doc_parta_val = ""
        doc_partb_val = ""
        doc_ay = ""
        doc_pan_no = ""
        For rowcnt = 1 To MsfgPdfImport.Rows - 1
            col_Name = UCase(Trim(MsfgPdfImport.get_TextMatrix(rowcnt, 0)))
            Select Case col_Name
                Case "VALID_FORM16"
                    doc_form16val = MsfgPdfImport.get_TextMatrix(rowcnt, MsfgPdfImport.Cols - 1)
                    ' fg_val counts marker rows, so a repeated marker also counts toward the five
                    ' that end the loop.
                    fg_val = fg_val + 1
                Case "VALID_PARTB"
                    doc_partb_val = MsfgPdfImport.get_TextMatrix(rowcnt, MsfgPdfImport.Cols - 1)
                    fg_val = fg_val + 1
                Case "VALID_CERT"
                    doc_parta_val = MsfgPdfImport.get_TextMatrix(rowcnt, MsfgPdfImport.Cols - 1)
                    fg_val = fg_val + 1
                Case "VALID_AY"
                    doc_ay = MsfgPdfImport.get_TextMatrix(rowcnt, MsfgPdfImport.Cols - 1)
                    fg_val = fg_val + 1
                Case "VALID_PAN"
                    doc_pan_no = UCase(Trim(MsfgPdfImport.get_TextMatrix(rowcnt, MsfgPdfImport.Cols - 1)))
                    fg_val = fg_val + 1
            End Select
            If fg_val >= 5 Then
                Exit For
            End If
        Next

        ' The three validity markers must be non-empty; the year and PAN are checked separately
        ' below.
        If Trim(doc_form16val) = "" Or Trim(doc_partb_val) = "" Or Trim(doc_parta_val) = "" Then
            frmmain.FraMassImport.Visible = False
            MsgWelrezo("2452", "", "", "")
            Exit Function
        End If

        ' The PAN typed on the main form is compared uppercase with its spaces removed.
        con_pan_no = UCase(Replace(Trim(frmmain.txtname(6).Text), " ", ""))

        'Pan and assessment Year Validation

        If ay_First_part <> Mid(doc_ay, 1, InStr(1, doc_ay, "-") - 1) Then
            ' Reached when the part of VALID_AY before its first hyphen, such as "2023" from
            ' "2023-24", differs from ay_First_part. A VALID_AY with no hyphen raises an error
            ' instead, which leads to L0.
            frmmain.FraMassImport.Visible = False

            MsgWelrezo("2453", "", "", "")
            Exit Function
        End If


        ' The PAN check is skipped when the main form PAN is empty.
        If Trim(con_pan_no) <> "" Then
            If con_pan_no <> doc_pan_no Then
                frmmain.FraMassImport.Visible = False

                MsgWelrezo("2453", "", "", "")
                Exit Function
            End If
        End If


        Return True

L0:
        msglog((Err.Description) & Space(10) & "isform16_pdf_valid", False, True)
        Exit Function
    End Function

End Module
