' Fills an RTF template with values from a grid, writes the result to a new RTF file, and then
' either opens that file or returns its path to the caller. The grid is sorted so that rows marked
' "1" in column 5 sit together. Each of those rows holds a placeholder key in column 1 and its
' values in column 6 or in columns 7 onward. A single row pointer moves forward only, matching
' each key against the template lines in order. One loop substitutes line by line for form1
' templates that have no repeated headers. The other loop also buffers each section and its
' pending table header rows, so that sections or tables whose marked rows carry no data are left
' out of the output. Both loops poll the shared can_pro flag so the user can cancel. The file
' numbers are kept in freefile1 and freefile2 so the error handler can close any file that is
' still open.
Partial Module modFunction2
    ''' <summary>
    ''' The grid is changed in place: it is sorted, a blank row is appended, and its cells are
    ''' escaped for RTF. rtf_filename comes back as the full path under curdir1\docs. form1_flag
    ''' selects value columns 7 onward instead of column 6. strReturnPath "YES" returns the output
    ''' path instead of opening the file. is_error_occrd is set to True when the error handler runs.
    ''' </summary>
    Public Sub find_and_replace_rtf(ByRef MSFGforms As AxwingridCAERPV1.Axwingrid, ByRef rtf_filename As String, ByRef ProgressBar1 As System.Windows.Forms.ProgressBar, ByRef form1_flag As Boolean, Optional ByRef pronum As Byte = 0, Optional ByRef strReturnPath As String = "", Optional ByRef is_error_occrd As Boolean = False)
        On Error GoTo errHandler
        Dim line_str As String = ""
        Dim line_str2 As String
        ' last_header_str buffers output lines until they can be printed. last_footer_str holds
        ' table header rows that are kept only if data follows them.
        Dim last_header_str As String = ""
        Dim last_footer_str As String = ""
        Dim prev_header_str As String
        Dim header_str As String = ""
        Dim header_flag As Boolean
        Dim formula_val_str As String
        Dim relief89_5_or_not As String = ""
        Dim relief89_Value As String = ""
        Dim form10e_flag As Boolean
        Dim chr_replaced As Boolean
        Dim row As Integer
        Dim row_temp As Integer
        Dim total_x As Integer
        Dim total_x1 As Integer
        Dim col_begin As Integer
        Dim col_end As Integer
        Dim col_end1 As Integer
        Dim last_row As Integer
        Dim temp1 As String
        Dim temp2 As String
        Dim temp4 As String
        Dim El() As String
        Dim file_in As Integer
        Dim file_out As Integer
        Dim freefile1 As Integer
        Dim freefile2 As Integer
        Dim repeat_header As Boolean
        Dim landscape_form As Boolean
        Dim mark_valid_line As Boolean
        Dim mkvld_line As Boolean
        Dim repeat_header_land As Boolean
        Dim repeat_header_land_page As Boolean
        Dim repeat_header_valid_line As Boolean
        Dim repeat_header_col_end As Boolean
        Dim repeat_header_col_end_chek As Boolean
        Dim repeat_header_col_end_field As Boolean
        Dim repeat_header_col_begin As Boolean
        ' These three strings track page orientation across section breaks. The values are "Land
        ' Scape" or "Portrait", plus the saved header group text.
        Dim land_portrain_land As String = ""
        Dim land_portrain_land_str As String = ""
        Dim land_portrain_prev As String = ""
        Dim m_land_as As Boolean
        Dim firstline_flag As Boolean
        ' Holds the line after line_str when repeat_header is on. This lets the code peek one line
        ' ahead and join multi-line blocks.
        Dim next_line_read_str As String = ""
        Dim fs As New Scripting.FileSystemObject
        Dim doc_folder_string As String = ""
        Dim rtf_filename_output As String
        Dim f1 As Object
        Dim validflag As Boolean
        ' Marker text that is turned into a single space in the escaping pass below.
        Const dotnet_vb_const As String = "$%S$%"
        Dim valid_field As Boolean
        Dim DeleteFileName As String
        Dim col_begin_loop As Integer
        Dim val_returned_from_formula As Boolean
        Dim lstcol_value As Boolean
        Dim lstcol_flag As Boolean
        Dim replace_chr_any_field As Byte
        ' When an automatic paper return has a file name, that file is deleted and reused as the
        ' output. Otherwise a timestamped name is built under the temp folder.
        If Not filemodule.PaperReturn_Auto = 0 And Not filemodule.PaperReturn_AutoFileName = "" Then
            rtf_filename_output = filemodule.PaperReturn_AutoFileName
            DeleteFileName = rtf_filename_output
            ModFilter.DeleteFileNew(DeleteFileName, "", "")
        Else
            doc_folder_string = fs.GetSpecialFolder(Scripting.SpecialFolderConst.TemporaryFolder).Path
            ' The parent folder is created before the child, because CreateFolder needs the parent
            ' to exist.
            If fs.FolderExists(doc_folder_string & "\win") = False Then
                fs.CreateFolder(doc_folder_string & "\win")
            End If
            If fs.FolderExists(doc_folder_string & "\win\Tax") = False Then
                fs.CreateFolder(doc_folder_string & "\win\Tax")
            End If
            doc_folder_string = doc_folder_string & "\win\tax"
            rtf_filename_output = doc_folder_string & "\form" & Format(Now, "ddMMMyyyy hh-mm-ss") & ".rtf"
            ' The timestamp changes only once a second, so a name clash makes this loop spin until
            ' the clock reaches a free name.
            Do While (fs.FileExists(rtf_filename_output) = True)
                rtf_filename_output = doc_folder_string & "\form" & Format(Now, "ddMMMyyyy hh-mm-ss") & ".rtf"
            Loop
        End If

        col_begin = 0
        ' Sorting column 5 numerically groups the rows marked "1". The loop then leaves row on the
        ' first of them, and earlier rows are never used. If no row holds "1", row ends equal to
        ' the old Rows count, which is above last_row, so the template is copied without any
        ' substitution.
        MSFGforms.Col = 5
        MSFGforms.Sort = wingridCAERPV1.FlexSortConstants.flexSortNumericAscending
        For row = 0 To MSFGforms.Rows - 1
            If (MSFGforms.TextMatrix(row, 5) = "1") Then
                Exit For
            End If
        Next
        ' The appended blank row keeps TextMatrix(row + 1, 1) inside the grid when row reaches the
        ' last real row. last_row is set below to Rows - 2 so that this blank row is excluded.
        MSFGforms.AddItem("")
        ' Repeated-header mode turns on section buffering and the dropping of empty tables in the
        ' second loop.
        If UCase(filemodule.frmforms_form_name) = "FORM3CD" OrElse InStr(1, UCase(rtf_filename), "FORM_16") > 0 OrElse InStr(1, UCase(rtf_filename), "FORM_10E") > 0 Then
            repeat_header = True
        End If
        'Added for form_j
        If InStr(1, "|FORM_3CEB_1516.KTS|FORM_3CEB_1617.KTS|FORM_3CEB_1718.KTS|FORM_3CEB_1819.KTS|FORM_10BB_1516.KTS|FORM_10BB_1617.KTS|FORM_10BB_1718.KTS|FORM_10BB_1819.KTS|FORM_29C_1415.KTS|FORM_29C_1516.KTS|FORM_29C_1617.KTS|FORM_29C_1718.KTS|FORM_29C_1819.KTS|FORM_29B_1415.KTS|FORM_29B_1516.KTS|FORM_29B_1617.KTS|FORM_29B_1718.KTS|FORM_29B_1819.KTS|PRINTORDER.KTS|PROINV.KTS|PAYAMOUNT.KTS|FORM_BILL.KTS|FORM_10B_1516.KTS|FORM_10B_1617.KTS|FORM_10B_1718.KTS|FORM_10B_1819.KTS|Form_GSTRReturnStatus_1718.kts|Form_GSTR2ReturnStatus_1718.kts|Form_GSTR4ReturnStatus_1718.kts|Form_GSTRReturnStatus_1819.kts|Form_GSTR2ReturnStatus_1819.kts|Form_GSTR4ReturnStatus_1819.kts" & _
         "|FORM_3CEB_1920.KTS|FORM_10BB_1920.KTS|FORM_29C_1920.KTS|FORM_29B_1920.KTS|FORM_10B_1920.KTS|Form_GSTRReturnStatus_1920.kts|Form_GSTR2ReturnStatus_1920.kts|Form_GSTR4ReturnStatus_1920.kts|Form_GSTR9AReturnStatus_1718.kts|Form_GSTR9ReturnStatus_1718.kts|Form_GSTR9C_1718.kts|Form_GSTRCMPReturnStatus_1920.kts|FORM_3CEB_2021.KTS|FORM_10BB_2021.KTS|FORM_29C_2021.KTS|FORM_29B_2021.KTS|FORM_10B_2021.KTS|Form_GSTR9AReturnStatus_1819.kts|Form_GSTR9ReturnStatus_1819.kts|Form_GSTR9C_1819.kts|Form_GSTRReturnStatus_2021.kts|Form_GSTR2ReturnStatus_2021.kts|Form_GSTR4ReturnStatus_2021.kts|Form_GSTRCMPReturnStatus_2021.kts|FORM_3CEB_2122.KTS|FORM_10BB_2122.KTS" & _
         "|FORM_29C_2122.KTS|FORM_29B_2122.KTS|FORM_10B_2122.KTS|Form_GSTR9AReturnStatus_1920.kts|Form_GSTR9ReturnStatus_1920.kts|Form_GSTR9C_1920.kts|Form_GSTRReturnStatus_2122.kts|Form_GSTR2ReturnStatus_2122.kts|Form_GSTR4ReturnStatus_2122.kts|Form_GSTRCMPReturnStatus_2122.kts|Form_GSTR9ReturnStatus_2021.kts|Form_GSTR9C_2021.kts|FORM_3CEB_2223.KTS|FORM_10BB_2223.KTS" & _
         "|FORM_29C_2223.KTS|FORM_29B_2223.KTS|FORM_10B_2223.KTS|Form_GSTRReturnStatus_2223.kts|Form_GSTR2ReturnStatus_2223.kts|Form_GSTR4ReturnStatus_2223.kts|Form_GSTRCMPReturnStatus_2223.kts|Form_GSTR9ReturnStatus_2122.kts|" & _
         "FORM_3CEB_2324.KTS|FORM_10BB_2324.KTS|FORM_29C_2324.KTS|FORM_29B_2324.KTS|FORM_10B_2324.KTS|Form_GSTRReturnStatus_2324.kts|Form_GSTR4ReturnStatus_2324.kts|Form_GSTRCMPReturnStatus_2324.kts|Form_GSTR9ReturnStatus_2223.kts|" & _
        "FORM_3CEB_2425.KTS|FORM_10BB_2425.KTS|FORM_29C_2425.KTS|FORM_29B_2425.KTS|FORM_10B_2425.KTS|Form_GSTRReturnStatus_2425.kts|Form_GSTR4ReturnStatus_2425.kts|Form_GSTRCMPReturnStatus_2425.kts|Form_GSTR9ReturnStatus_2324.kts|Form_GSTR9ReturnStatus_2425.kts|" _
         , "|" & Trim(UCase(rtf_filename)) & "|", CompareMethod.Text) > 0 Then
            ' The file name is wrapped in pipes, so only a whole list entry matches.
            ' CompareMethod.Text makes the case irrelevant.
            repeat_header = True
        ElseIf InStr(1, "|FORM_BB_1415.KTS|FORM_BB_1516.KTS|Form_GSTR1_1718.kts|Form_GSTR2_1718.kts|Form_GSTR3_1718.kts|Form_GSTR4_1718.kts|Form_GSTR5_1718.kts|Form_GSTR6_1718.kts|Form_GSTR7_1718.kts|Form_GSTR8_1718.kts|Form_GSTR3B_1718.kts|Form_GSTR1Summary_1718.kts|Form_GSTR2Summary_1718.kts|Form_GSTR1_1819.kts|Form_GSTR4_1819.kts|Form_GSTR1Summary_1819.kts|Form_GSTR3B_1819.kts|Form_GSTR2_1819.kts|" & _
        "Form_GSTR4A_1718.kts|Form_GSTR4A_1819.kts|Form_GSTR9_1718.kts|Form_GSTR1_1920.kts|Form_GSTR4_1920.kts|Form_GSTR1Summary_1920.kts|Form_GSTR3B_1920.kts|Form_GSTR2_1920.kts|Form_GSTR4A_1920.kts|Form_GSTR9AReturnStatus_1718.kts|Form_GSTR9A_1718.kts|Form_GSTR9C_1718.kts|Form_GSTR7_1920.kts|Form_GSTR9CReturnStatus_1718.kts|Form_GSTR9_1819.kts|Form_GSTR9A_1819.kts|Form_GSTR9C_1819.kts|Form_GSTR9AReturnStatus_1819.kts|Form_GSTR9CReturnStatus_1819.kts|Form_GSTR1_2021.kts|Form_GSTR4_2021.kts|Form_GSTR1Summary_2021.kts|Form_GSTR3B_2021.kts|Form_GSTR2_2021.kts|Form_GSTR4A_2021.kts|Form_GSTR7_2021.kts|Form_GSTR9_1920.kts|Form_GSTR9A_1920.kts|Form_GSTR9C_1920.kts|Form_GSTR9AReturnStatus_1920.kts|Form_GSTR9CReturnStatus_1920.kts|" & _
        "Form_GSTR1IFF_2021.kts|Form_GSTR1IFFSummary_2021.kts|Form_GSTR3BSUMMARY_2021.kts|Form_GSTR1_2122.kts|Form_GSTR4_2122.kts|Form_GSTR1Summary_2122.kts|Form_GSTR3B_2122.kts|Form_GSTR2_2122.kts|Form_GSTR4A_2122.kts|Form_GSTR7_2122.kts|Form_GSTR1IFF_2122.kts|" & _
        "Form_GSTR1IFFSummary_2122.kts|Form_GSTR3BSUMMARY_2122.kts|Form_GSTRReturnStatus_2122.kts|Form_GSTR9_2021.kts|Form_GSTR9C_2021.kts|Form_GSTR9CReturnStatus_2021.kts|" & _
        "Form_GSTR1_2223.kts|Form_GSTR4_2223.kts|Form_GSTR1Summary_2223.kts|Form_GSTR3B_2223.kts|Form_GSTR2_2223.kts|Form_GSTR4A_2223.kts|Form_GSTR7_2223.kts|Form_GSTR1IFF_2223.kts|" & _
        "Form_GSTR1IFFSummary_2223.kts|Form_GSTR3BSUMMARY_2223.kts|Form_GSTRReturnStatus_2223.kts|Form_GSTR9_2122.kts|Form_GSTR9C_2122.kts|Form_GSTR9CReturnStatus_2122.kts|" & _
        "Form_GSTR1_2324.kts|Form_GSTR4_2324.kts|Form_GSTR1Summary_2324.kts|Form_GSTR3B_2324.kts|Form_GSTR4A_2324.kts|Form_GSTR7_2324.kts|Form_GSTR1IFF_2324.kts|" & _
        "Form_GSTR1IFFSummary_2324.kts|Form_GSTR3BSUMMARY_2324.kts|Form_GSTRReturnStatus_2324.kts|Form_GSTR9_2223.kts|Form_GSTR9C_2223.kts|Form_GSTR9CReturnStatus_2223.kts|" & _
        "Form_GSTR1_2425.kts|Form_GSTR4_2425.kts|Form_GSTR1Summary_2425.kts|Form_GSTR3B_2425.kts|Form_GSTR4A_2425.kts|Form_GSTR7_2425.kts|Form_GSTR1IFF_2425.kts|" & _
        "Form_GSTR1IFFSummary_2425.kts|Form_GSTR3BSUMMARY_2425.kts|Form_GSTRReturnStatus_2425.kts|Form_GSTR9_2324.kts|Form_GSTR9C_2324.kts|Form_GSTR9CReturnStatus_2324.kts|Form_GSTR9_2425.kts|Form_GSTR9C_2425.kts|Form_GSTR9CReturnStatus_2425.kts|" _
        , "|" & Trim(rtf_filename) & "|", CompareMethod.Text) > 0 Then
            ' This list also marks the form as landscape. A table header row then counts as
            ' landscape content in the second loop.
            repeat_header = True
            landscape_form = True
        End If
        ' Because rtf_filename is ByRef, the caller's variable now holds this full template path.
        rtf_filename = filemodule.curdir1 + "\docs\" & rtf_filename

        If InStr(1, UCase(rtf_filename), "FORM_10E") > 0 Then
            ' The results are kept for the repeated-header logic. relief89_5_or_not is tested for
            ' the digits 2 to 5 against the table header counter col_end1, and relief89_Value is
            ' tested for zero.
            relief89_5_or_not = get_result_from_formula(frmmain.msfg1, "S#$X={[REPLACE([CONCATSTR(««[IF([GETSLT(gratuityrelief,@1.01.05.00.00.00IN2,2,@1.01.05.00.00.00IN7)]>0)?2:],[IF([GETSLT(gratuityrelief,@1.01.05.00.00.00IN2,5,@1.01.05.00.00.00IN7)]>0)?5:],[IF([GETSLT(gratuityrelief,@1.01.05.00.00.00IN2,3,@1.01.05.00.00.00IN7)]>0)?3:],[IF([GETSLT(gratuityrelief,@1.01.05.00.00.00IN2,4,@1.01.05.00.00.00IN7)]>0)?4:]»»)]|&|,,|&|,)]},$Y={[IF([MID($X,1,1)]=,)?[MID($X,2,F)]:[MID($X,1,F)]]}E#[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2020)?[IF([MID($Y,[GETSTR(LEN,$Y)],[GETSTR(LEN,$Y)])]=,)?[MID($Y,1,[ADD([GETSTR(LEN,$Y)],-1)])]:$Y]:[MSGETVALF(gratuityrelief,@1.01.05.00.00.00IN7)]]")
            relief89_Value = Val(get_result_from_formula(frmmain.msfg1, "[ADD([MSGETVALF(relief89,@1.01.05.00.00.00IN2)],[MSGETVALF(relief89,@1.02.00.00.00.00IN2)])]"))
            form10e_flag = True
        End If

        'form_j replace caracters
        If form1_flag = True Then
            ' col_begin is used as the row index here and col_end as the column. Column 6 names
            ' the last value column; for example, "9" means columns 7, 8 and 9 are escaped.
            For col_begin = 0 To MSFGforms.Rows - 1
                For col_end = 7 To Val(MSFGforms.TextMatrix(col_begin, 6))
                    ' Backslashes are doubled before the braces are escaped, because escaping the
                    ' braces adds backslashes that would otherwise be doubled again. A cell equal
                    ' to the token keeps its raw backslashes so it stays an RTF control word. For
                    ' R keys, the same holds when the cell holds nothing but the token and "^".
                    If (InStr(1, UCase(MSFGforms.TextMatrix(col_begin, 1)), "R") = 0) Then
                        If (Trim(MSFGforms.TextMatrix(col_begin, col_end)) <> Trim(" \u8730 \'76 ")) Then
                            MSFGforms.TextMatrix(col_begin, col_end) = Replace(MSFGforms.TextMatrix(col_begin, col_end), "\", "\\")
                        End If
                    Else
                        If (Trim(Replace(Replace(MSFGforms.TextMatrix(col_begin, col_end), "\u8730 \'76", ""), "^", "")) <> "") Then
                            MSFGforms.TextMatrix(col_begin, col_end) = Replace(MSFGforms.TextMatrix(col_begin, col_end), "\", "\\")
                        End If
                    End If
                    MSFGforms.TextMatrix(col_begin, col_end) = Replace(MSFGforms.TextMatrix(col_begin, col_end), "{", "\{")
                    MSFGforms.TextMatrix(col_begin, col_end) = Replace(MSFGforms.TextMatrix(col_begin, col_end), "}", "\}")
                    ' The marker is replaced with a space only when GST_Software is 0 and
                    ' ay_First_part is 2020 or later.
                    If filemodule.GST_Software = 0 AndAlso filemodule.ay_First_part >= 2020 Then
                        If InStr(1, MSFGforms.TextMatrix(col_begin, col_end), dotnet_vb_const, CompareMethod.Text) > 0 Then
                            MSFGforms.TextMatrix(col_begin, col_end) = Replace(MSFGforms.TextMatrix(col_begin, col_end), dotnet_vb_const, Space(1), 1, -1, CompareMethod.Text)
                        End If
                    End If

                Next col_end

            Next col_begin
        Else
            ' Without form1_flag, each row has a single value in column 6. That value gets the
            ' same backslash, brace and marker escaping.
            For col_begin = 0 To MSFGforms.Rows - 1

                If (InStr(1, UCase(MSFGforms.TextMatrix(col_begin, 1)), "R") = 0) Then
                    If (Trim(MSFGforms.TextMatrix(col_begin, 6)) <> Trim(" \u8730 \'76 ")) Then
                        MSFGforms.TextMatrix(col_begin, 6) = Replace(MSFGforms.TextMatrix(col_begin, 6), "\", "\\")
                    End If
                Else
                    If (Trim(Replace(Replace(MSFGforms.TextMatrix(col_begin, 6), "\u8730 \'76", ""), "^", "")) <> "") Then
                        MSFGforms.TextMatrix(col_begin, 6) = Replace(MSFGforms.TextMatrix(col_begin, 6), "\", "\\")
                    End If
                End If

                MSFGforms.TextMatrix(col_begin, 6) = Replace(MSFGforms.TextMatrix(col_begin, 6), "{", "\{")
                MSFGforms.TextMatrix(col_begin, 6) = Replace(MSFGforms.TextMatrix(col_begin, 6), "}", "\}")
                If filemodule.GST_Software = 0 AndAlso filemodule.ay_First_part >= 2020 Then
                    If InStr(1, MSFGforms.TextMatrix(col_begin, 6), dotnet_vb_const, CompareMethod.Text) > 0 Then
                        MSFGforms.TextMatrix(col_begin, 6) = Replace(MSFGforms.TextMatrix(col_begin, 6), dotnet_vb_const, Space(1), 1, -1, CompareMethod.Text)
                    End If
                End If
            Next col_begin
        End If
        ' The file numbers are copied into freefile1 and freefile2, so the error handler can tell
        ' which files are open. A zero means the file is closed.
        file_in = FreeFile()
        FileOpen(file_in, rtf_filename, OpenMode.Input, OpenAccess.Default, OpenShare.Shared)
        freefile1 = file_in

        file_out = FreeFile()
        FileOpen(file_out, rtf_filename_output, OpenMode.Output, OpenAccess.Write, OpenShare.Shared)
        freefile2 = file_out

        ' This is the last real grid row; the blank row appended above is excluded.
        last_row = MSFGforms.Rows - 2
        ' This is the first processing path: form1 templates without repeated headers. Each
        ' template line is substituted and printed straight away.
        If form1_flag = True And repeat_header = False Then
            Do While Not EOF(file_in)
                ' DoEvents lets the UI set can_pro. On cancel both files are closed and the partly
                ' written output is left as it is.
                System.Windows.Forms.Application.DoEvents()
                If can_pro = True Then
                    can_pro = False
                    FileClose(file_in)
                    freefile1 = 0
                    FileClose(file_out)
                    freefile2 = 0
                    Exit Sub
                End If
                line_str = LineInput(file_in)
                chr_replaced = False
                val_returned_from_formula = False
                ' Once row passes last_row, every key has been used, and the remaining template
                ' lines are printed unchanged.
                If Not row > last_row Then
                    line_str2 = MSFGforms.TextMatrix(row, 1)
                    ' Only the key of the current row is looked for. Keys must therefore appear in
                    ' the template in the same order as the sorted grid rows.
                    If InStr(1, line_str, line_str2) > 0 Then
                        'find the row
                        'else check next row
                        If InStr(line_str2, "R") > 0 Then
                            ' For RT keys, the current line and following lines are joined into
                            ' one block while each newly read line contains "\row }". A centred
                            ' empty paragraph is then appended.
                            If InStr(line_str2, "RT") > 0 Then
                                temp1 = ""
                                Do
                                    temp1 = temp1 & line_str
                                    line_str = LineInput(file_in)
                                Loop While InStr(line_str, "\row }") > 0
                                line_str = temp1 & "\pard\qc \li0\ri0\widctlpar\aspalpha\aspnum\faauto\adjustright\rin0\lin0\itap0 {\par }"
                            End If
                            ' A "¢" marks a line that may be suppressed when it has no data. With
                            ' ay_First_part of 2018 or later, "¢¢" also sets the formula flag
                            ' passed on below.
                            If InStr(1, line_str, "¢") > 0 Then
                                If Not filemodule.ay_First_part < 2018 Then
                                    If InStr(1, line_str, "¢¢") > 0 Then
                                        val_returned_from_formula = True
                                    End If
                                End If
                                line_str = Replace(line_str, "¢", "")
                                chr_replaced = True
                            End If

                            ' Keys containing R are handed to replace_flex_rows_rtf, with value
                            ' columns starting at 7 and all repeat-header flags off.
                            replace_flex_rows_rtf(MSFGforms, row, file_out, line_str, "", 7, False, False, False, chr_replaced, val_returned_from_formula, False, False)

                        ElseIf Val(MSFGforms.TextMatrix(row, 6)) = 7 Then
                            'this is for Table M,J in ca 500
                            replace_chr_any_field = 0
                            ' In a line whose rows have one value, held in column 7, a "¢" means
                            ' the line is dropped unless at least one substituted value is
                            ' non-blank.
                            If InStr(1, line_str, "¢") > 0 Then
                                line_str = Replace(line_str, "¢", "")
                                chr_replaced = True
                            End If
                            ' The loop consumes consecutive rows while the line still contains the
                            ' next row's key. Each key is replaced at its first occurrence only.
                            For row = row To last_row
                                If chr_replaced = True And replace_chr_any_field = 0 Then
                                    temp2 = MSFGforms.TextMatrix(row, 7)
                                    temp2 = Replace(temp2, "NIL", "")
                                    temp2 = Replace(temp2, "NA", "")
                                    temp2 = Replace(temp2, " ", "")
                                    ' A value counts as filled when something remains after NIL,
                                    ' NA, spaces and zeros are removed. For example, "0" and "NIL"
                                    ' are empty, while "0.00" leaves "." and counts as filled.
                                    temp2 = Replace(temp2, "0", "")
                                    If temp2 <> "" Then
                                        replace_chr_any_field = 1
                                    End If
                                End If
                                line_str = Replace(line_str, line_str2, MSFGforms.TextMatrix(row, 7), 1, 1)
                                line_str2 = MSFGforms.TextMatrix(row + 1, 1)
                                If InStr(1, line_str, line_str2) = 0 Then
                                    Exit For
                                End If
                            Next row
                            ' When a "¢" line had no filled value, it is printed as an empty line.
                            If chr_replaced = True Then
                                If replace_chr_any_field = 0 Then
                                    line_str = ""
                                End If
                            End If
                            ' This moves the pointer past the last row used, so the next template
                            ' line starts at a fresh key.
                            row = row + 1
                        Else
                            'this is for table M,J in Form_1

                            total_x = 0
                            ReDim El(total_x)
                            ' This is the number of value columns. For example, a column 6 of "9"
                            ' gives 3, for columns 7 to 9.
                            col_begin_loop = MSFGforms.TextMatrix(row, 6) - 6
                            lstcol_value = False
                            ' With ay_First_part of 2019 or later, "$%TD$%" enables dropping any
                            ' column copy whose values are all blank. The marker is removed from
                            ' the output.
                            If InStr(1, line_str, "$%TD$%", CompareMethod.Text) > 0 And filemodule.ay_First_part >= 2019 Then
                                lstcol_value = True
                                line_str = Replace(line_str, "$%TD$%", "", 1, -1, CompareMethod.Text)
                            End If

                            El(total_x) = line_str

                            repeat_header_col_begin = False
                            ' "$%ABR$%" makes the trailing line of the block appear once, after
                            ' the last column copy, instead of after every copy.
                            If filemodule.ay_First_part >= 2019 And InStr(1, line_str, "$%ABR$%", CompareMethod.Text) > 0 Then
                                repeat_header_col_begin = True
                                line_str = Replace(line_str, "$%ABR$%", "", 1, -1, CompareMethod.Text)
                                El(total_x) = line_str
                            End If

                            ' The following lines are gathered into El while each newly read line
                            ' contains "\row }". The first line without it is kept as the last
                            ' element.
                            Do
                                line_str = LineInput(file_in)
                                total_x = total_x + 1
                                ReDim Preserve El(total_x)
                                El(total_x) = line_str
                            Loop While InStr(line_str, "\row }") > 0

                            ' The last element ends with a centred empty paragraph, which
                            ' separates the table copies.
                            El(total_x) = El(total_x) & "\pard\qc \li0\ri0\widctlpar\aspalpha\aspnum\faauto\adjustright\rin0\lin0\itap0 {\par }"
                            temp1 = ""
                            line_str = ""
                            temp4 = ""
                            row_temp = row
                            col_begin = 7
                            lstcol_flag = False


                            ' The block in El is rebuilt once per value column. Copy k takes its
                            ' values from column 6 + k, and each copy restarts at row_temp.
                            For col_end = 1 To col_begin_loop
                                'specifies column number
                                line_str = ""
                                lstcol_flag = False
                                row = row_temp
                                line_str2 = MSFGforms.TextMatrix(row, 1)

                                total_x1 = UBound(El)
                                ' Leaving out the last element for every column except the last
                                ' puts the trailing line once, at the end.
                                If repeat_header_col_begin = True Then
                                    If col_end < col_begin_loop Then
                                        total_x1 = total_x1 - 1
                                    End If
                                End If
                                For total_x = 0 To total_x1
                                    temp1 = El(total_x)
                                    chr_replaced = False
                                    val_returned_from_formula = False
                                    replace_chr_any_field = 0
                                    If InStr(1, temp1, "¢") > 0 Then
                                        If Not filemodule.ay_First_part < 2018 Then
                                            If InStr(1, temp1, "¢¢") > 0 Then
                                                val_returned_from_formula = True
                                            End If
                                        End If
                                        temp1 = Replace(temp1, "¢", "")
                                        chr_replaced = True
                                    End If

                                    ' row carries over from one element to the next within a
                                    ' column copy, so each element continues with the keys that
                                    ' follow the previous element's keys. An element that lacks
                                    ' the current key ends the scan.
                                    For row = row To last_row
                                        If InStr(1, temp1, line_str2) > 0 Then
                                            If InStr(line_str2, "R") > 0 Then
                                                replace_chr_any_field = 1
                                                ' R keys inside a table are delegated with the
                                                ' current column. The key is then read again from
                                                ' the row that replace_flex_rows_rtf leaves.
                                                replace_flex_rows_rtf(MSFGforms, row, file_out, temp1, "", col_begin, False, False, False, chr_replaced, val_returned_from_formula, lstcol_value, lstcol_flag)

                                                line_str2 = MSFGforms.TextMatrix(row, 1)
                                                If InStr(1, temp1, line_str2) = 0 Then
                                                    Exit For
                                                End If
                                            Else
                                                ' This is the same blank test as above, but applied
                                                ' to the current column. It decides whether this "¢"
                                                ' element survives, and sets lstcol_flag at the same
                                                ' time.
                                                If chr_replaced = True And replace_chr_any_field = 0 Then
                                                    temp2 = MSFGforms.TextMatrix(row, col_begin)
                                                    temp2 = Replace(temp2, "NIL", "")
                                                    temp2 = Replace(temp2, "NA", "")
                                                    temp2 = Replace(temp2, " ", "")
                                                    temp2 = Replace(temp2, "0", "")
                                                    If temp2 <> "" Then
                                                        replace_chr_any_field = 1
                                                        If lstcol_value = True Then

                                                            lstcol_flag = True
                                                        End If
                                                    End If
                                                End If
                                                ' This records whether the current column has any
                                                ' filled value, for the column-dropping rule below.
                                                If lstcol_value = True And lstcol_flag = False Then
                                                    temp2 = MSFGforms.TextMatrix(row, col_begin)
                                                    temp2 = Replace(temp2, "NIL", "")
                                                    temp2 = Replace(temp2, "NA", "")
                                                    temp2 = Replace(temp2, " ", "")
                                                    temp2 = Replace(temp2, "0", "")
                                                    If temp2 <> "" Then
                                                        lstcol_flag = True
                                                    End If
                                                End If
                                                ' When the element no longer contains the next key,
                                                ' row moves past the last used row before the exit,
                                                ' so the next element starts at the right key.
                                                temp1 = Replace(temp1, line_str2, MSFGforms.TextMatrix(row, col_begin), 1, 1)
                                                line_str2 = MSFGforms.TextMatrix(row + 1, 1)
                                                If InStr(1, temp1, line_str2) = 0 Then
                                                    row = row + 1
                                                    Exit For
                                                End If
                                            End If
                                        Else
                                            Exit For
                                        End If
                                    Next row
                                    ' A "¢" element with no filled value in this column is dropped
                                    ' from the copy.
                                    If chr_replaced = True Then
                                        If replace_chr_any_field = 0 Then
                                            temp1 = ""
                                        End If
                                    End If
                                    line_str = line_str & temp1
                                Next total_x
                                ' A column copy with no filled values is dropped. The last column
                                ' is kept if every earlier copy was dropped too, so one copy
                                ' survives; for example, with three empty columns only column 9's
                                ' copy is printed.
                                If lstcol_value = True Then
                                    If lstcol_flag = False Then
                                        If col_end = col_begin_loop Then
                                            If temp4 <> "" Then
                                                line_str = ""
                                            End If
                                        Else
                                            line_str = ""
                                        End If
                                    End If
                                End If

                                ' temp4 gathers the column copies side by side, and the whole
                                ' result is printed as one line.
                                temp4 = temp4 & line_str
                                col_begin = col_begin + 1
                            Next col_end
                            line_str = temp4
                        End If
                    End If
                End If
                PrintLine(file_out, line_str)
            Loop
        Else
            ' This is the second processing path: repeated-header templates, and every template
            ' that is not form1.
            Do While Not EOF(file_in)
                System.Windows.Forms.Application.DoEvents()
                If can_pro = True Then
                    can_pro = False
                    FileClose(file_in)
                    freefile1 = 0
                    FileClose(file_out)
                    freefile2 = 0
                    Exit Sub
                End If

                chr_replaced = False
                mark_valid_line = False
                ' In repeated-header mode, reading runs one line ahead. The final template line is
                ' still held in next_line_read_str when EOF ends the loop, and it is printed after
                ' the loop.
                If repeat_header = True Then
                    If firstline_flag = False Then
                        line_str = LineInput(file_in)
                        next_line_read_str = LineInput(file_in)
                        firstline_flag = True
                    Else
                        line_str = next_line_read_str
                        next_line_read_str = LineInput(file_in)
                    End If
                Else
                    line_str = LineInput(file_in)
                End If
                ' Even past last_row, repeated-header lines still go through the buffering below.
                ' Only the key matching and the section checks stop.
                If Not row > last_row Then 'proceed only if it's value is less than last_row
                    If repeat_header = True Then 'repeat header 
                        ' A section break closes the buffered section. The orientation of the new
                        ' section is taken from "\lndscpsxn" on the break line.
                        If InStr(1, line_str, "\sect }") > 0 Then
                            prev_header_str = land_portrain_prev
                            If (InStr(1, line_str, "\lndscpsxn") > 0 And InStr(1, line_str, "\sect }") > 0) Then
                                land_portrain_prev = "Land Scape"
                            Else
                                land_portrain_prev = "Portrait"
                            End If

                            ' repeat_header_col_end is True once a section has been opened by an
                            ' earlier break. Data rows, a landscape table, or a header row marked
                            ' with "á" clear validflag, and that makes the footer rows get
                            ' appended.
                            If repeat_header_col_end = True Then
                                validflag = True
                                If repeat_header_land = True Or repeat_header_valid_line = False Or repeat_header_col_end_field = False Then
                                    validflag = False
                                    repeat_header_land_page = False
                                End If
                                ' The buffer is printed only when some content cleared
                                ' repeat_header_land_page. Otherwise it is discarded when
                                ' last_header_str is reset below, and the empty section
                                ' disappears.
                                If repeat_header_land_page = False Then
                                    If InStr(1, last_header_str, "{\header") <= 0 And Not land_portrain_land_str = "" Then
                                        last_header_str = last_header_str & land_portrain_land_str
                                        land_portrain_land_str = ""
                                    End If
                                    If validflag = False Then
                                        last_header_str = last_header_str & last_footer_str
                                    End If
                                    PrintLine(file_out, last_header_str)
                                    land_portrain_land = prev_header_str
                                Else
                                    ' For a dropped section, its header group is saved so it can
                                    ' be added to the next printed section that lacks one.
                                    If InStr(1, last_header_str, "{\header") > 0 And Not land_portrain_land_str = header_str Then
                                        land_portrain_land_str = header_str
                                    End If
                                    ' When a dropped landscape section is followed by a break of
                                    ' the same orientation, that break is removed as well.
                                    If land_portrain_prev = land_portrain_land And m_land_as = True Then
                                        line_str = ""
                                    End If
                                End If
                                ' The per-section state is reset. The flags set just below open
                                ' the new section, and its buffer starts empty.
                                m_land_as = False
                                validflag = False
                                repeat_header_col_end = False
                                last_header_str = ""
                                repeat_header_col_end_chek = False
                                last_footer_str = ""
                                repeat_header_land = False
                                repeat_header_valid_line = False
                            End If
                            repeat_header_col_end = True
                            repeat_header_land_page = True
                        End If

                        ' m_land_as records that the current section is landscape. The
                        ' same-orientation break removal above uses it, and it is limited to
                        ' landscape so portrait pages are left alone.
                        If land_portrain_prev = "Land Scape" Then 'with landscape check. otherwise, other field in portrait also gets messed
                            m_land_as = True
                        End If

                        ' The first line of a section or table that ends with "\row }" is taken as
                        ' a table header row. Mid$ from Len - 5 gives the last six characters.
                        If repeat_header_col_end_chek = False Then
                            If Len(line_str) > 5 Then
                                If Mid$(line_str, Len(line_str) - 5) = "\row }" Then
                                    repeat_header_col_end_chek = True
                                    If landscape_form = True Then
                                        repeat_header_land = True
                                    End If
                                    repeat_header_col_end_field = True
                                    ' col_end1 counts the table header rows seen. The FORM_10E
                                    ' rule below maps counts 2 to 7 to relief columns.
                                    col_end1 = col_end1 + 1
                                    ' An "á" in the header row is removed. It marks the row so
                                    ' that its pending header rows are kept even without data.
                                    If InStr(1, line_str, "á") > 0 Then
                                        line_str = Replace(line_str, "á", "")
                                        repeat_header_col_end_field = False
                                    End If
                                End If
                            End If
                        End If

                    End If

                    line_str2 = MSFGforms.TextMatrix(row, 1)
                    If InStr(1, line_str, line_str2) > 0 Then
                        If repeat_header = True Then
                            'repeat header 
                            If repeat_header_col_end_chek = True Then
                                ' A key found after a table header row marks the current table as
                                ' having data lines.
                                repeat_header_valid_line = True
                            Else
                                repeat_header_valid_line = False
                            End If
                        End If
                        'else check next row
                        If repeat_header = True Then
                            If InStr(1, line_str, "¢") > 0 Then
                                line_str = Replace(line_str, "¢", "")
                                chr_replaced = True
                            End If
                        End If

                        ' Keys without R are replaced here. Without form1_flag, each row's single
                        ' value comes from column 6.
                        If InStr(line_str2, "R") = 0 Then
                            If Not form1_flag = True Then
                                For row = row To last_row

                                    If repeat_header = True Then

                                        valid_field = False

                                        ' When GST_Software is not 0, "0.00" also counts as empty.
                                        ' Otherwise "0.00" is treated as data.
                                        If filemodule.GST_Software = 0 Then
                                            If MSFGforms.TextMatrix(row, 6) <> "" And _
                                                MSFGforms.TextMatrix(row, 6) <> " " And _
                                                MSFGforms.TextMatrix(row, 6) <> "NIL" And _
                                                MSFGforms.TextMatrix(row, 6) <> "NA" And MSFGforms.TextMatrix(row, 6) <> "0" Then
                                                valid_field = True
                                            End If
                                        Else
                                            If MSFGforms.TextMatrix(row, 6) <> "" And _
                                                MSFGforms.TextMatrix(row, 6) <> " " And _
                                                MSFGforms.TextMatrix(row, 6) <> "NIL" And _
                                                MSFGforms.TextMatrix(row, 6) <> "NA" And MSFGforms.TextMatrix(row, 6) <> "0" And MSFGforms.TextMatrix(row, 6) <> "0.00" Then
                                                valid_field = True
                                            End If
                                        End If

                                        If valid_field = True Then
                                            mark_valid_line = True
                                            If repeat_header_col_end_chek = True Then
                                                repeat_header_land = True
                                            End If
                                        End If

                                    End If
                                    ' Each row's value replaces the first occurrence of its key,
                                    ' and the loop moves on while the line holds the next key.
                                    line_str = Replace(line_str, line_str2, MSFGforms.TextMatrix(row, 6), 1, 1)

                                    If repeat_header = True Then
                                        ' Each "·" in a value becomes a paragraph break inside the
                                        ' RTF group.
                                        If InStr(1, line_str, "·") > 0 Then
                                            line_str = Replace(line_str, "·", "}{\par}{")
                                        End If
                                    End If
                                    line_str2 = MSFGforms.TextMatrix(row + 1, 1)
                                    If InStr(1, line_str, line_str2) = 0 Then
                                        Exit For
                                    End If
                                Next row
                                ' This moves past the last row used, in the same way as the first
                                ' path.
                                row = row + 1
                            Else
                                ' Form1 rows with one value column take their value from column 7.
                                ' The blank test checks only the first row.
                                If Val(MSFGforms.TextMatrix(row, 6)) = 7 Then
                                    If repeat_header = True Then
                                        If MSFGforms.TextMatrix(row, 7) <> "" And _
                                                    MSFGforms.TextMatrix(row, 7) <> " " And _
                                                    MSFGforms.TextMatrix(row, 7) <> "NIL" And _
                                                    MSFGforms.TextMatrix(row, 7) <> "NA" And MSFGforms.TextMatrix(row, 7) <> "0" Then
                                            mark_valid_line = True
                                            If repeat_header_col_end_chek = True Then
                                                repeat_header_land = True
                                            End If
                                        End If
                                    End If
                                    For row = row To last_row
                                        line_str = Replace(line_str, line_str2, MSFGforms.TextMatrix(row, 7), 1, 1)
                                        If repeat_header = True Then
                                            If InStr(1, line_str, "·") > 0 Then
                                                line_str = Replace(line_str, "·", "}{\par}{")
                                            End If
                                        End If

                                        line_str2 = MSFGforms.TextMatrix(row + 1, 1)
                                        If InStr(1, line_str, line_str2) = 0 Then
                                            Exit For
                                        End If
                                    Next row
                                    row = row + 1
                                Else

                                    ' This builds the multi-column table using the lookahead
                                    ' reader. Any form1 line that reaches here has repeated
                                    ' headers.
                                    col_begin_loop = MSFGforms.TextMatrix(row, 6) - 6
                                    temp1 = ""
                                    Do
                                        temp1 = temp1 & line_str
                                        line_str = next_line_read_str

                                        next_line_read_str = LineInput(file_in)
                                    Loop While InStr(line_str, "\row }") > 0

                                    temp1 = temp1 & "\pard\qc \li0\ri0\widctlpar\aspalpha\aspnum\faauto\adjustright\rin0\lin0\itap0 {\par }"

                                    ' line_str begins with the line that ended the block, followed
                                    ' by one copy of the block per value column.
                                    For col_end = 1 To col_begin_loop
                                        line_str = line_str & temp1
                                    Next col_end

                                    ' The keys are replaced in column order. When each key appears
                                    ' once per copy, copy k receives column 6 + k. Any such table
                                    ' marks the line as holding data.
                                    For row = row To last_row
                                        'specifies column number
                                        col_begin = 7
                                        For col_end = 1 To col_begin_loop
                                            line_str = Replace(line_str, line_str2, MSFGforms.TextMatrix(row, col_begin), 1, 1)
                                            col_begin = col_begin + 1
                                            If repeat_header = True Then

                                                mark_valid_line = True
                                                If repeat_header_col_end_chek = True Then
                                                    repeat_header_land = True
                                                End If

                                            End If
                                        Next col_end
                                        line_str2 = MSFGforms.TextMatrix(row + 1, 1)
                                        If InStr(1, line_str, line_str2) = 0 Then
                                            Exit For
                                        End If
                                    Next row

                                    row = row + 1
                                End If
                            End If
                        Else
                            If form1_flag = True Then
                                ' RT blocks are joined through the lookahead reader, and then get
                                ' the centred empty paragraph.
                                If InStr(line_str2, "RT") > 0 Then
                                    temp1 = ""
                                    Do
                                        temp1 = temp1 & line_str
                                        line_str = next_line_read_str
                                        next_line_read_str = LineInput(file_in)
                                    Loop While InStr(line_str, "\row }") > 0
                                    line_str = temp1 & "\pard\qc \li0\ri0\widctlpar\aspalpha\aspnum\faauto\adjustright\rin0\lin0\itap0 {\par }"
                                End If

                                ' The repeat-header state is passed along, so
                                ' replace_flex_rows_rtf can take part in the table and section
                                ' decisions.
                                replace_flex_rows_rtf(MSFGforms, row, file_out, line_str, next_line_read_str, 7, repeat_header, repeat_header_land, repeat_header_col_end_chek, chr_replaced, False, False, False)
                            Else
                                replace_flex_rows_rtf(MSFGforms, row, file_out, line_str, next_line_read_str, 6, repeat_header, repeat_header_land, repeat_header_col_end_chek, chr_replaced, False, False, False)
                                ' A non-empty result after the call counts as data for the
                                ' buffering below.
                                If Trim(line_str) <> "" Then
                                    If repeat_header = True Then
                                        mark_valid_line = True
                                    End If
                                End If

                            End If
                        End If
                    End If
                End If
                If repeat_header = True Then
                    ' The line after a "{\header" line, excluding "{\headerf", is wrapped and
                    ' saved as header_str. It is later added to sections whose own header was
                    ' dropped.
                    If InStr(1, line_str, "{\header") > 0 And InStr(1, line_str, "{\headerf") <= 0 Then
                        header_flag = True
                    Else
                        If header_flag = True Then
                            header_str = "{\header" & line_str & "}"
                            header_flag = False
                        End If
                    End If

                    ' Lines with data, and lines without a "¢" marker, are buffered. "¢" lines
                    ' without data go to the else branch and are dropped.
                    If mark_valid_line = True Or chr_replaced = False Then
                        If repeat_header_col_end_chek = False Then
                            If Len(line_str) > 5 Then
                                If Mid$(line_str, Len(line_str) - 5) <> "\row }" Then
                                    ' Outside a table header, lines ending in "\row }" are left
                                    ' out of the buffer.
                                    last_header_str = last_header_str & line_str
                                End If
                            Else
                                last_header_str = last_header_str & line_str
                            End If
                        Else
                            ' Inside a table header, further "\row }" lines are held as pending
                            ' header rows. The first other line decides whether those rows are
                            ' kept.
                            mkvld_line = True
                            If Len(line_str) > 5 Then
                                If Mid$(line_str, Len(line_str) - 5) = "\row }" Then
                                    last_footer_str = last_footer_str & line_str
                                    mkvld_line = False
                                End If
                            End If
                            If mkvld_line = True Then
                                If repeat_header_land = True Or repeat_header_valid_line = False Or repeat_header_col_end_field = False Then
                                    ' For FORM_10E, pending header rows for relief columns that
                                    ' are not selected are cleared. For example, when
                                    ' relief89_5_or_not lacks "4", the rows gathered when col_end1
                                    ' is 7 are removed.
                                    If form10e_flag = True Then
                                        If (InStr(relief89_5_or_not, "4") = 0 And col_end1 = 7) Or (InStr(relief89_5_or_not, "3") = 0 And col_end1 = 6) Or (InStr(relief89_5_or_not, "5") = 0 And col_end1 = 5) Or (InStr(relief89_5_or_not, "2") = 0 And col_end1 = 4) Then
                                            last_footer_str = ""
                                        End If
                                        ' A zero relief total also clears the header rows at
                                        ' counts 2 and 3.
                                        If CDbl(relief89_Value) = 0 Then
                                            If col_end1 = 2 Or col_end1 = 3 Then

                                                last_footer_str = ""
                                            End If
                                        End If
                                    End If
                                    last_header_str = last_header_str & last_footer_str
                                    last_header_str = last_header_str & line_str
                                    ' Content here marks the open section for printing at its next
                                    ' break, or at the end of the file.
                                    If repeat_header_col_end = True Then
                                        repeat_header_land_page = False
                                    End If
                                End If
                                last_footer_str = ""
                                repeat_header_valid_line = False
                                repeat_header_land = False
                                repeat_header_col_end_chek = False
                            End If

                        End If
                    Else
                        ' For a dropped "¢" line inside a table header, a line ending in "\par }"
                        ' closes the table. Its header rows are kept only for landscape tables or
                        ' "á" rows.
                        If repeat_header_col_end_chek = True Then
                            If Len(line_str) > 5 Then
                                If Mid$(line_str, Len(line_str) - 5) = "\par }" Then
                                    If repeat_header_land = True Or repeat_header_col_end_field = False Then
                                        last_header_str = last_header_str & last_footer_str
                                    End If
                                    last_footer_str = ""
                                    repeat_header_land = False
                                    repeat_header_col_end_chek = False
                                Else
                                    ' A "\trowd" line whose following line ends a row without
                                    ' starting one is cut before "\pard" and held as pending
                                    ' header text.
                                    If Mid$(line_str, 1, 6) = "\trowd" Then
                                        If InStr(1, next_line_read_str, "\trowd") <= 0 AndAlso Len(next_line_read_str) > 5 AndAlso Mid$(next_line_read_str, Len(next_line_read_str) - 5) = "\row }" Then
                                            line_str = Mid$(line_str, 1, InStr(1, line_str, "\pard") - 1)
                                            last_footer_str = last_footer_str & line_str
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                Else
                    last_header_str = last_header_str & line_str
                End If

                ' With no open section and no pending table header, the buffer is printed at once.
                ' Without repeat_header, this prints each line as it is read.
                If repeat_header_col_end = False And repeat_header_col_end_chek = False Then

                    PrintLine(file_out, last_header_str)
                    last_header_str = ""
                End If
            Loop
        End If
        ' The last open section is printed only if content was found, followed by the held
        ' lookahead line. Otherwise only the lookahead line is written.
        If repeat_header = True Then
            If repeat_header_col_end = True And repeat_header_land_page = False Then
                If InStr(1, last_header_str, "{\header") <= 0 And Not land_portrain_land_str = "" Then
                    last_header_str = last_header_str & header_str
                End If
                PrintLine(file_out, last_header_str & next_line_read_str)
            Else
                PrintLine(file_out, next_line_read_str)
            End If
        End If
        FileClose(file_in)
        freefile1 = 0
        FileClose(file_out)
        freefile2 = 0
        ' Unless the caller asked for the path, a file without an automatic name is opened. If
        ' CheckAndShellExecute fails, the file is made read-only and opened with ShellExecute.
        If Not strReturnPath = "YES" Then
            If filemodule.PaperReturn_AutoFileName = "" Then
                If Not modTB.CheckAndShellExecute(frmmain, "new", rtf_filename_output, "", "", 1, True, 0) Then
                    fs.GetFile(rtf_filename_output).Attributes = Scripting.FileAttribute.[ReadOnly]
                    ShellExecute(frmmain.Handle.ToInt32, "open", rtf_filename_output, "", "", 1)
                End If
                If filemodule.PaperReturn_Auto = 0 Then
                    ' After an interactive form1 run other than pronum 200, the report frame is
                    ' hidden. A per-year formula then decides whether UncheckCurDate runs.
                    If form1_flag = True And Not pronum = 200 Then
                        frmReport.Visible = False
                        MDIItax.Select()
                        frmReport.fraform1.Visible = False
                        formula_val_str = GetGlobalConstantValue("ITR_eRetCompulsoryFormula_" & Mid(AssYear, 3, 2) & Mid(AssYear, 8, 2), "")
                        If Trim(UCase(get_result_from_formula(frmmain.msfg1, formula_val_str))) = "FALSE" Then
                            UncheckCurDate(2, False, 0, False)
                        End If
                    End If
                End If

            End If
        Else
            ' strReturnPath is ByRef, so the caller receives the output file path.
            strReturnPath = rtf_filename_output
        End If
        ' Errors are ignored while the other files in the output folder are deleted, so one locked
        ' file does not end the cleanup. doc_folder_string is empty when the automatic file name
        ' was used.
        On Error Resume Next
        'Deleting the files other than current rtf_output file
        'for form in progress window
        For Each f1 In fs.GetFolder(doc_folder_string).Files
            ' The comparison is case-insensitive, so the new output file is kept whatever case its
            ' path has.
            If UCase(f1.path) <> UCase(rtf_filename_output) Then
                fs.DeleteFile(f1.path, True)
            End If
        Next
        On Error GoTo errHandler

        Erase El
        fs = Nothing
        Exit Sub
errHandler:
        ' The error is logged with the method name, and the caller learns of it through
        ' is_error_occrd.
        msglog(Err.Description & Space(10) & "find_and_replace_rtf", False, True)
        is_error_occrd = True
        ' Only files still marked open are closed; a zero means the file was never opened or was
        ' already closed.
        If Not freefile1 = 0 Then
            FileClose(freefile1)
        End If
        If Not freefile2 = 0 Then
            FileClose(freefile2)
        End If
    End Sub
End Module
