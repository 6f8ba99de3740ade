' Builds a computation report as an RTF document from grid data and a text template, then opens
' it. generate_rtf_computation first reshapes the report grid in place: within a block, it marks
' rows with "F" and shifts their cells right, and it escapes backslashes and braces so cell text
' survives inside RTF. It then loads a format grid from a binary design file through
' load_to_grid_from_binfile, with DecideColNumber tagging each loaded row. Next it reads the
' template into msfg_kts, recording marker-driven flags for each line. A second pass writes every
' line to a working file, substituting form values or expanding table rows through
' PrintFlexibleRows, and the result is renamed to a timestamped .rtf file and opened.
Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports System.IO
Imports System.Resources
Partial Module modFunction2
    ''' <summary>
    ''' All five grids act as shared working state: MSFG_report is rewritten in place, MSFGforms is
    ''' sorted and gains an empty row, and msfg_format and msfg_kts are refilled from files. Any
    ''' error is logged, and open file numbers are closed.
    ''' </summary>
    Public Sub generate_rtf_computation(ByRef MSFG_report As AxwingridCAERPV1.Axwingrid, ByRef Msfg_reportmorcols As AxwingridCAERPV1.Axwingrid, ByRef MSFGforms As AxwingridCAERPV1.Axwingrid, ByRef msfg_format As AxwingridCAERPV1.Axwingrid, ByRef msfg_kts As AxwingridCAERPV1.Axwingrid)
        On Error GoTo errhandler
        Dim File_Name As String
        Dim start_row As Integer
        Dim ctr As Integer
        Dim special_char_used As Byte
        Dim SpecialChar As String
        Dim fix_cols As Boolean
        Dim allign_char As Boolean
        Dim centre_char As Boolean
        Dim i1 As Integer
        Dim ctr1 As Integer
        Dim FormRw As Integer
        Dim char_incell As String = ""
        Dim char_in_kts As Boolean
        Dim FSO As New Scripting.FileSystemObject
        Dim fil_num_1 As Integer
        Dim LineToRead As String
        Dim Child_Window As Boolean = False
        Dim fil_str As String = ""
        Dim fil_num_op As Integer
        Dim fil_num_op_rtf As Integer
        Dim BlkFound As Boolean
        Dim StartOfBlk As String
        Dim j1 As Integer
        Dim EntCycle As Boolean
        Dim StrToMatch As String
        Dim fname As String
        Dim fil_num_rtf As Integer
        Dim fil_path As String
        ' A "CHILD_WINDOW_PRINT" header in row 0 switches to child-window mode, which treats row 1
        ' onward as one block and limits which template lines are printed.
        If MSFG_report.get_TextMatrix(0, 1) = "CHILD_WINDOW_PRINT" Then
            Child_Window = True
        End If
        ' Column 8 holds a cell count on data rows; a non-numeric value there marks a heading row
        ' that starts a block.
        For ctr = 1 To MSFG_report.Rows - 1
            BlkFound = False
            StrToMatch = MSFG_report.get_TextMatrix(ctr, 8)
            If Not IsNumeric(StrToMatch) Or Child_Window Then
                If Not Child_Window Then
                    start_row = ctr + 1
                Else
                    start_row = ctr
                End If


                ' First scan of the block: it is rewritten only if a data row before the next
                ' heading already carries "F" in column 1.
                For ctr1 = start_row To MSFG_report.Rows - 1
                    If IsNumeric(MSFG_report.get_TextMatrix(ctr1, 8)) Then
                        If MSFG_report.get_TextMatrix(ctr1, 1) = "F" Then
                            BlkFound = True
                            Exit For
                        End If
                    Else
                        Exit For
                    End If
                Next
                If BlkFound = True Then
                    ' Rows before the first "F" row with an empty column 1 are marked and shifted.
                    ' Example: Val(StrToMatch) = 3 makes j1 run 11 then 10, so cell 10 moves to
                    ' 11, cell 9 moves to 10, and cell 9 is left empty; with a value of 0 or 1
                    ' nothing shifts.
                    For ctr1 = start_row To MSFG_report.Rows - 1
                        If IsNumeric(MSFG_report.get_TextMatrix(ctr1, 8)) Then
                            If MSFG_report.get_TextMatrix(ctr1, 1) = "F" Then
                                Exit For
                            End If
                            If MSFG_report.get_TextMatrix(ctr1, 1) = "" Then
                                MSFG_report.set_TextMatrix(ctr1, 1, "F")
                                For j1 = 9 + Val(StrToMatch) - 1 To 10 Step -1
                                    MSFG_report.set_TextMatrix(ctr1, j1, MSFG_report.get_TextMatrix(ctr1, j1 - 1))
                                    MSFG_report.set_TextMatrix(ctr1, j1 - 1, "")
                                Next
                            End If
                        Else
                            Exit For
                        End If
                    Next
                End If


                ' The outer loop's Next adds one to ctr, so the scan resumes at the row where the
                ' inner loop stopped. In child-window mode only the first block is handled.
                If Not Child_Window Then
                    ctr = ctr1 - 1
                Else
                    Exit For
                End If

            End If
        Next
        ' Backslashes are escaped before braces; the other order would double the backslashes
        ' added in front of braces.
        For ctr = 1 To MSFG_report.Rows - 1
            For ctr1 = 9 To MSFG_report.Cols - 1
                MSFG_report.set_TextMatrix(ctr, ctr1, VB.Replace(MSFG_report.get_TextMatrix(ctr, ctr1), "\", "\\"))
                MSFG_report.set_TextMatrix(ctr, ctr1, VB.Replace(MSFG_report.get_TextMatrix(ctr, ctr1), "{", "\{"))
                MSFG_report.set_TextMatrix(ctr, ctr1, VB.Replace(MSFG_report.get_TextMatrix(ctr, ctr1), "}", "\}"))
            Next
        Next
        ' If the form data cannot be loaded, the procedure returns before any file is opened.
        If dataforforms_30(MSFGforms, "Comp_head", conothers, "", False) = False Then Exit Sub
        frmmain.ProgressBar2.Value = 0
        frmmain.ProgressBar2.Maximum = MSFGforms.Rows
        grid_values_formatting(frmmain.ProgressBar2, 0, 0, "")


        File_Name = curdir1 & "\Designs\Computation.txt"

        load_to_grid_from_binfile(File_Name, msfg_format)
        fil_path = FSO.GetSpecialFolder(Scripting.SpecialFolderConst.TemporaryFolder).Path
        ' CreateFolder makes one level at a time, so the parent win folder must exist before
        ' win\Tax.
        If FSO.FolderExists(fil_path & "\win") = False Then FSO.CreateFolder(fil_path & "\win")
        If FSO.FolderExists(fil_path & "\win\Tax") = False Then FSO.CreateFolder(fil_path & "\win\Tax")
        fil_path = fil_path & "\win\tax"
        ' The name has one-second resolution; the loop keeps rebuilding it until no such file
        ' exists, so two reports made in the same second wait for the clock to move on.
        fname = fil_path & "\form" & VB.Format(VB.Now, "ddMMMyyyy hh-mm-ss") & ".rtf"
        Do Until FSO.FileExists(fname) = False
            fname = fil_path & "\form" & VB.Format(VB.Now, "ddMMMyyyy hh-mm-ss") & ".rtf"
        Loop
        ' Output is written to a fixed form.dmk working file, deleted first, and only renamed to
        ' the .rtf name at the end.
        fil_path = fil_path & "\form.dmk"
        If FSO.FileExists(fil_path) = True Then FSO.DeleteFile(fil_path, True)


        ' After a numeric sort on column 5, FormRw stops at the first row whose column 5 is "1";
        ' if there is none, FormRw ends at Rows and no substitution happens later.
        MSFGforms.Col = 5
        MSFGforms.Sort = wingridCAERPV1.FlexSortConstants.flexSortNumericAscending
        For FormRw = 0 To MSFGforms.Rows - 1
            If MSFGforms.get_TextMatrix(FormRw, 5) = "1" Then Exit For
        Next
        ' The blank row keeps the FormRw + 1 lookup inside the grid; start_row = Rows - 2 is then
        ' the last real form row.
        MSFGforms.AddItem("")
        File_Name = curdir1 & "\docs\computation.kts"
        For ctr = 0 To MSFGforms.Rows - 1
            MSFGforms.set_TextMatrix(ctr, 6, VB.Replace(MSFGforms.get_TextMatrix(ctr, 6), "\", "\\"))
            MSFGforms.set_TextMatrix(ctr, 6, VB.Replace(MSFGforms.get_TextMatrix(ctr, 6), "{", "\{"))
            MSFGforms.set_TextMatrix(ctr, 6, VB.Replace(MSFGforms.get_TextMatrix(ctr, 6), "}", "\}"))
        Next
        fil_num_1 = FreeFile()
        FileOpen(fil_num_1, File_Name, OpenMode.Input, OpenAccess.Default, OpenShare.Shared)
        fil_num_op = fil_num_1
        fil_num_rtf = FreeFile() : FileOpen(fil_num_rtf, fil_path, OpenMode.Output, OpenAccess.Write, OpenShare.Shared)
        fil_num_op_rtf = fil_num_rtf
        start_row = MSFGforms.Rows - 2

        msfg_kts.Rows = 0
        msfg_kts.Cols = 3
        ' Each template line becomes an msfg_kts row: column 0 holds the line with some markers
        ' stripped, column 1 holds alignment, centring or fixed-column data, and column 2 holds
        ' text found between î markers.
        Do Until EOF(fil_num_1)

            msfg_kts.Rows = msfg_kts.Rows + 1
            LineToRead = LineInput(fil_num_1)
            ' Mid from Len - 5 gives the last six characters, so a line ending in "\row }" starts
            ' or continues a run of table rows. Flags reset only on entering a run, so a marker
            ' seen on one line of the run carries over to the following lines.
            If Len(LineToRead) > 5 Then
                If Mid(LineToRead, Len(LineToRead) - 5) = "\row }" Then
                    If EntCycle = False Then
                        EntCycle = True
                        allign_char = 0
                        centre_char = 0
                        fix_cols = 0
                        char_in_kts = 0
                    End If
                Else
                    If EntCycle = True Then
                        EntCycle = False
                    End If
                End If
            Else
                If EntCycle = True Then
                    EntCycle = False
                End If
            End If

            ' Centred lines lose the Ç marker here; in the writing pass their text is buffered in
            ' fil_str instead of being printed.
            If InStr(1, LineToRead, "Ç") > 0 Then
                LineToRead = Replace(LineToRead, "Ç", "")
                centre_char = True
            End If
            If InStr(1, LineToRead, "¡") > 0 Then
                allign_char = True
                i1 = InStr(1, LineToRead, "¡")
                ' char_incell takes the text between the first two ¡ marks plus a trailing ¡.
                ' Example: "a¡3¡b" gives i1 = 2, the next ¡ at 4, and Mid(...,3,1) = "3", so "3¡";
                ' Val of that later gives 3 columns.
                char_incell = Mid(LineToRead, i1 + 1, InStr(i1 + 1, LineToRead, "¡") - 1 - i1) & "¡"
            End If
            If EntCycle = True And allign_char = True Then
                msfg_kts.set_TextMatrix(msfg_kts.Rows - 1, 1, char_incell)
            End If
            ' This runs after the alignment write, so within a run a centred line's column 1 ends
            ' up as "Ç".
            If EntCycle = True And centre_char = True Then
                msfg_kts.set_TextMatrix(msfg_kts.Rows - 1, 1, "Ç")
            End If

            If InStr(1, LineToRead, "î") > 0 Then
                char_in_kts = True
                i1 = InStr(1, LineToRead, "î")
                ' The î-delimited text and both î marks are removed from the line, and the text is
                ' kept for column 2, where it is checked against special_sw_name and "SUB".
                char_incell = Mid(LineToRead, i1 + 1, InStr(i1 + 1, LineToRead, "î") - 1 - i1)
                LineToRead = Replace(LineToRead, "î" & char_incell & "î", "")
            End If
            If EntCycle = True And char_in_kts = True Then
                msfg_kts.set_TextMatrix(msfg_kts.Rows - 1, 2, char_incell)
            End If

            If InStr(1, LineToRead, "ì") > 0 Then
                fix_cols = True
                i1 = InStr(1, LineToRead, "ì")
                ' A pair of ì marks works like ¡ and also overwrites column 1 of the current row.
                char_incell = Mid(LineToRead, i1 + 1, InStr(i1 + 1, LineToRead, "ì") - 1 - i1) & "ì"
            End If
            If EntCycle = True And fix_cols = True Then
                msfg_kts.set_TextMatrix(msfg_kts.Rows - 1, 1, char_incell)
            End If
            msfg_kts.set_TextMatrix(msfg_kts.Rows - 1, 0, LineToRead)

        Loop
        ' Writing pass. Lines with ¡ or ì expand into table rows. special_char_used lets an ì
        ' table print only once, only before any ¡ table and never in child-window mode; a ¡ table
        ' sets it to 2, which ends the pass.
        For ctr = 0 To msfg_kts.Rows - 1
            LineToRead = msfg_kts.get_TextMatrix(ctr, 0)
            If InStr(1, LineToRead, "¡") > 0 Or InStr(1, LineToRead, "ì") > 0 Then
                If InStr(1, LineToRead, "¡") > 0 Then
                    SpecialChar = "¡"
                    Call PrintFlexibleRows(MSFG_report, msfg_format, msfg_kts, LineToRead, fil_num_rtf, ctr, Val(msfg_kts.get_TextMatrix(ctr, 1)), Child_Window, SpecialChar)
                    special_char_used = 2
                ElseIf InStr(1, LineToRead, "ì") > 0 Then
                    If special_char_used = 0 And Child_Window = False Then
                        SpecialChar = "ì"
                        Call PrintFlexibleRows(MSFG_report, msfg_format, msfg_kts, LineToRead, fil_num_rtf, ctr, Val(msfg_kts.get_TextMatrix(ctr, 1)), Child_Window, SpecialChar)
                        special_char_used = special_char_used + 1
                    End If
                End If
                If special_char_used = 2 Then
                    ' When the pass ends early, the template's closing lines are written here: the
                    ' second-to-last line with the buffered centred text appended, then the last
                    ' line.
                    PrintLine(fil_num_rtf, msfg_kts.get_TextMatrix(msfg_kts.Rows - 2, 0) & fil_str)
                    PrintLine(fil_num_rtf, msfg_kts.get_TextMatrix(msfg_kts.Rows - 1, 0))
                    Exit For
                End If
            Else
                If FormRw <= start_row Then

                    StartOfBlk = MSFGforms.get_TextMatrix(FormRw, 1)


                    ' Placeholders from column 1 of consecutive form rows are replaced, first
                    ' occurrence only, by their column 6 values in sorted order, until the next
                    ' placeholder is not on this line.
                    If InStr(1, LineToRead, StartOfBlk) > 0 Then
                        For FormRw = FormRw To start_row
                            LineToRead = Replace(LineToRead, StartOfBlk, MSFGforms.get_TextMatrix(FormRw, 6), 1, 1)
                            StartOfBlk = MSFGforms.get_TextMatrix(FormRw + 1, 1)
                            If InStr(1, LineToRead, StartOfBlk) = 0 Then
                                Exit For
                            End If
                        Next

                        ' After Exit For, FormRw is the row just used, so this moves to the next
                        ' row. If the loop ran out, FormRw becomes start_row + 2, which stops all
                        ' further substitution.
                        FormRw = FormRw + 1
                    End If
                End If
                ' Centred lines are buffered. Lines tagged with special_sw_name print outside
                ' child-window mode, and untagged lines always print. In child-window mode, tagged
                ' lines print only if tagged "SUB".
                If msfg_kts.get_TextMatrix(ctr, 1) = "Ç" Then
                    fil_str = fil_str & LineToRead
                ElseIf InStr(1, msfg_kts.get_TextMatrix(ctr, 2), special_sw_name) > 0 And Child_Window = False Then
                    PrintLine(fil_num_rtf, LineToRead)
                ElseIf msfg_kts.get_TextMatrix(ctr, 1) = "" And msfg_kts.get_TextMatrix(ctr, 2) = "" Then
                    PrintLine(fil_num_rtf, LineToRead)
                ElseIf Child_Window = True Then
                    If InStr(1, msfg_kts.get_TextMatrix(ctr, 2), "SUB") > 0 Then
                        PrintLine(fil_num_rtf, LineToRead)
                    End If
                End If
            End If
        Next
        FileClose(fil_num_1) : fil_num_op = 0
        FileClose(fil_num_rtf) : fil_num_op_rtf = 0

        ' The working file gets its final .rtf name. When CheckAndShellExecute returns False, the
        ' file is set read-only and opened with ShellExecute.
        FSO.MoveFile(fil_path, fname)
        If modTB.CheckAndShellExecute(frmmain, "new", fname, "", "", 1, True, 0) = False Then
            FSO.GetFile(fname).Attributes = Scripting.FileAttribute.ReadOnly
            ShellExecute(frmmain.Handle.ToInt32, "open", fname, "", "", 1)

        End If

        Exit Sub
errhandler:
        msglog(Err.Description & "generate_rtf_computation", False, True)
        If fil_num_op <> 0 Then FileClose(fil_num_op)
        If fil_num_op_rtf <> 0 Then FileClose(fil_num_op_rtf)
    End Sub
    ''' <summary>
    ''' Reads the binary design file as 14-element string records in two passes. The first pass
    ''' takes the column count from the "BH" record; the second copies each "RE" record into a new
    ''' grid row. A missing file shows message 774 and leaves the grid untouched.
    ''' </summary>
    Private Sub load_to_grid_from_binfile(ByRef file_name As String, ByRef msfg_format As AxwingridCAERPV1.Axwingrid)
        On Error GoTo errhandler
        Dim FSO As New Scripting.FileSystemObject
        Dim ctr As Integer
        Dim fil_num As Integer
        Dim fil_num_op As Integer
        Dim dim_array(13) As String
        If FSO.FileExists(file_name) = False Then
            MsgWelrezo("774", "", "", "")
            Exit Sub
        End If

        ' Rows are cleared only after the file is found, so earlier contents survive a missing
        ' file.
        msfg_format.Rows = 0

        fil_num = FreeFile()
        FileOpen(fil_num, file_name, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)
        fil_num_op = fil_num


        Do Until EOF(fil_num)
            FileGet(fil_num, dim_array)
            If InStr(1, dim_array(1), "BH") > 0 Then
                ' Example: element 2 = "6" gives 7 columns; each row then takes elements 3 to 9,
                ' and DecideColNumber overwrites the last column.
                msfg_format.Cols = dim_array(2) + 1
                Exit Do
            End If
        Loop
        FileClose(fil_num) : fil_num_op = 0

        fil_num = FreeFile()
        FileOpen(fil_num, file_name, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)
        fil_num_op = fil_num
        Do Until EOF(fil_num)
            FileGet(fil_num, dim_array)
            If InStr(1, dim_array(1), "RE") > 0 Then
                msfg_format.Rows = msfg_format.Rows + 1
                For ctr = 0 To msfg_format.Cols - 1
                    msfg_format.set_TextMatrix(msfg_format.Rows - 1, ctr, dim_array(ctr + 2 + 1))
                Next
                DecideColNumber(msfg_format, msfg_format.Rows - 1)
            End If
        Loop
        FileClose(fil_num) : fil_num_op = 0
        Exit Sub
errhandler:
        msglog(Err.Description & "load_to_grid_from_binfile", False, True)
        If fil_num_op <> 0 Then FileClose(fil_num_op)
    End Sub
    ''' <summary>
    ''' Builds one table section: DecideWhichTable prepares the opening text and the row template;
    ''' each report row is shaped by format_table_str, its ~n~ placeholders are filled, and the row
    ''' is appended to mixed_text. The whole section is written as one line.
    ''' </summary>
    Private Sub PrintFlexibleRows(ByRef MSFG_report As AxwingridCAERPV1.Axwingrid, ByRef msfg_format As AxwingridCAERPV1.Axwingrid, ByRef msfg_kts As AxwingridCAERPV1.Axwingrid, ByRef input_fil_str As String, ByRef output_fil_no As Integer, ByRef KtsRw As Integer, ByRef NumOfCols As Integer, ByRef Child_Window As Boolean, ByRef SpecialChar As String)

        On Error GoTo err_handler
        Dim j1 As Integer
        Dim i1 As Integer
        Dim input_fil_str_bk As String
        Dim Pure_Text As String = ""
        Dim mixed_text As String = ""
        Dim FirstRw As Integer
        Dim RwCh As String

        ' ì tables and child-window mode start at row 1. Otherwise the table starts below the
        ' first heading; with no heading, FirstRw stays 0 and nothing is written.
        If SpecialChar = "ì" Or Child_Window = True Then
            FirstRw = 1
            RwCh = MSFG_report.get_TextMatrix(FirstRw, 8)
            DecideWhichTable(msfg_kts, MSFG_report, FirstRw, RwCh, KtsRw, Pure_Text, mixed_text, input_fil_str, NumOfCols, Child_Window, SpecialChar)
            input_fil_str_bk = input_fil_str
        Else
            For i1 = 1 To MSFG_report.Rows - 1
                RwCh = MSFG_report.get_TextMatrix(i1, 8)
                If Not IsNumeric(RwCh) Then
                    FirstRw = i1 + 1
                    DecideWhichTable(msfg_kts, MSFG_report, FirstRw, RwCh, KtsRw, Pure_Text, mixed_text, input_fil_str, NumOfCols, Child_Window, SpecialChar)
                    Exit For
                End If
            Next
            If FirstRw = 0 Then Exit Sub
            input_fil_str_bk = input_fil_str
        End If
        For i1 = FirstRw To MSFG_report.Rows - 1
            RwCh = MSFG_report.get_TextMatrix(i1, 8)
            If Not Child_Window Then
                If Not IsNumeric(RwCh) Then
                    ' ì tables stop at the next heading. ¡ tables step past each heading into its
                    ' block, preparing the table again and saving a new template copy.
                    If SpecialChar = "ì" Then Exit For
                    i1 = i1 + 1
                    DecideWhichTable(msfg_kts, MSFG_report, i1, RwCh, KtsRw, Pure_Text, mixed_text, input_fil_str, NumOfCols, Child_Window, SpecialChar)
                    input_fil_str_bk = input_fil_str
                End If
            End If
            input_fil_str = format_table_str(msfg_format, MSFG_report, input_fil_str, i1, (NumOfCols))
            'Now put the contents in the cells
            For j1 = 1 To Val(RwCh)
                input_fil_str = VB.Replace(input_fil_str, "~" & j1 & "~", MSFG_report.get_TextMatrix(i1, 8 + j1), 1, 1)
            Next
            mixed_text = mixed_text & input_fil_str
            ' The template is restored so the next row starts from unfilled placeholders.
            input_fil_str = input_fil_str_bk
        Next
        Pure_Text = Pure_Text & mixed_text
        PrintLine(output_fil_no, Pure_Text)
        Pure_Text = ""
        Exit Sub

err_handler:

        msglog(Err.Description & "PrintFlexibleRows", False, True)
    End Sub
    ''' <summary>
    ''' Maps the keyword in column 1 to a code from 1 to 5 in the last column; any other keyword
    ''' leaves the value copied from the file.
    ''' </summary>
    Private Sub DecideColNumber(ByRef msfg_format As AxwingridCAERPV1.Axwingrid, ByRef rw As Integer)
        On Error GoTo errcode
        If msfg_format.get_TextMatrix(rw, 1) = "condition" Then
            msfg_format.set_TextMatrix(rw, msfg_format.Cols - 1, 1)
        ElseIf msfg_format.get_TextMatrix(rw, 1) = "underline" Then
            msfg_format.set_TextMatrix(rw, msfg_format.Cols - 1, 2)
        ElseIf msfg_format.get_TextMatrix(rw, 1) = "font" Then
            msfg_format.set_TextMatrix(rw, msfg_format.Cols - 1, 3)
        ElseIf msfg_format.get_TextMatrix(rw, 1) = "space" Then
            msfg_format.set_TextMatrix(rw, msfg_format.Cols - 1, 4)
        ElseIf msfg_format.get_TextMatrix(rw, 1) = "fieldtype" Then
            msfg_format.set_TextMatrix(rw, msfg_format.Cols - 1, 5)
        End If
        Exit Sub
errcode:
        msglog(Err.Description & Space(10) & "DecideColNumber", False, True)
    End Sub

End Module
