' Fills Excel worksheets from grid data and maintains two kinds of upload-related files.
' find_and_replace_xl_sheetwise clears a sheet's data rows and writes the grid below its header.
' For the sheet named 4A (B2B) it then filters, sorts and merges the grid rows. It copies the
' result into a sheet named B2B, pairing columns by header text. A temporary form grid named
' Msfg_Old is added at the start and removed on both the normal and error paths. The two private
' rename routines append a reference ID to an uploaded JSON file name and roll an oversized log
' over to a single old copy.
Imports VB = Microsoft.VisualBasic
Imports System.Windows.Forms
Imports System.IO
Imports System.data.oledb
Imports VB2 = Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic.FileIO

Partial Module modFunction4
    ''' <summary>
    ''' data_exist is only ever set to True here, when data rows remain after blank-row removal, so
    ''' the caller must initialise it. Any runtime error jumps to Line1 and skips the remaining
    ''' steps.
    ''' </summary>
    Public Sub find_and_replace_xl_sheetwise(ByVal msfgnew As AxwingridCAERPV1.Axwingrid, ByVal xlWB As Object, ByVal sheet_no As Integer, ByRef data_exist As Boolean)
        On Error GoTo Line1


        '*************************************************REPLACER FOR EXCEL **************************************************
        Dim rowvar, colvar, colloop As Integer
        Dim KeyCol2() As String
        Dim KeyCol As String

        Dim textrowcol, exl_row, exl_col, mrow, mcol As Integer
        Dim rowvar2(), colvar2() As String
        Dim ipdate1, dateofbirth1, ipdate, dateofbirth As String
        Dim x2, col_min, col_max As Integer
        Dim custext1, custext2 As String
        Dim keycol2str2() As String
        KeyCol2 = Split("GSTIN|Tax Rate(%)|Reverse Charge", "|")
        Dim keycol2up As Integer = UBound(KeyCol2)
        Dim single_add, double_add, double_add1 As String
        Dim custext As String
        Dim text1, text2 As String
        Dim flagcon As Boolean
        Dim single_add1 As String
        Dim begin_agst, begin_chk As Integer
        Dim end_agst, end_chk, begin_agst1, end_agst1 As Integer
        Dim sheet_new, sheet_p As Integer
        Dim sheet_article, exl_col_st, exl_row_st As String
        KeyCol = ""
        Dim sheet_p1 As Integer
        Dim aoa_mat_new, aoa_row, aoa_col, aoa_arr As Integer
        Dim col_no As Integer
        Dim msfgnew_old As AxwingridCAERPV1.Axwingrid
        Dim imp_exp As String = ""
        Dim arraynew() As String
        Dim kptrxl, kptrxl_b2b As Object

        ' The helper call with the fifth flag set gives the last used column, and the one with the
        ' fourth flag set gives the last used row, as the clearing loops below use them.
        kptrxl = xlWB.Worksheets(sheet_no)
        textrowcol = modFunction3.get_TextUsedRangeRowCol(kptrxl, False, False, False, True)
        addGridControl(frmmain, "Msfg_Old")
        msfgnew_old = DirectCast(frmmain.Controls("Msfg_Old"), AxwingridCAERPV1.Axwingrid)
        msfgnew_old.Rows = 0
        msfgnew_old.Cols = textrowcol
        exl_row = 0
        exl_col = 0

        '***************Clear existing data rows in the sheet ***********************************
        For exl_row = 2 To modFunction3.get_TextUsedRangeRowCol(kptrxl, False, False, True, False)
            For exl_col = 1 To modFunction3.get_TextUsedRangeRowCol(kptrxl, False, False, False, True)
                kptrxl.Cells(exl_row, exl_col) = ""
            Next
        Next
        '****************************************************************

        '**********************Remove blank rows from new grid for match *********************
        For rowvar = msfgnew.Rows - 1 To 1 Step -1
            If Trim(msfgnew.TextMatrix(rowvar, 0)) = "" Then
                msfgnew.RemoveItem(rowvar)
            End If
        Next
        If msfgnew.Rows > 1 Then
            data_exist = True
        End If

        '****************************************************************

        '***********************replace value in excel sheet **********************************
        '***************************************************************************************

        rowvar = 0
        colvar = 0
        ' Grid cell (r, c) goes to sheet cell (r+1, c+1), because sheet row 1 holds the header and
        ' Excel is 1-based. The grid's row-0 header text picks the conversion: date columns pass
        ' through datevalidity. Reverse Charge N/Y become No/Yes in the grid too, so the B2B copy
        ' below receives the long form.
        For rowvar = 1 To msfgnew.Rows - 1
            For colvar = 0 To msfgnew.Cols - 1
                If UCase(Trim(msfgnew.TextMatrix(0, colvar))) = UCase("Credit/Debit note Date") Or UCase(Trim(msfgnew.TextMatrix(0, colvar))) = UCase("Original Credit Note date") Or UCase(Trim(msfgnew.TextMatrix(0, colvar))) = UCase("Invoice Date") Or UCase(Trim(msfgnew.TextMatrix(0, colvar))) = UCase("Original Invoice Date") Then
                    kptrxl.Cells(rowvar + 1, colvar + 1) = modFunction.datevalidity(msfgnew.TextMatrix(rowvar, colvar))
                ElseIf UCase(Trim(msfgnew.TextMatrix(0, colvar))) = UCase("Reverse Charge") Then
                    If Trim(msfgnew.TextMatrix(rowvar, colvar)) = "N" Then
                        kptrxl.Cells(rowvar + 1, colvar + 1) = "No"
                        msfgnew.TextMatrix(rowvar, colvar) = "No"
                    ElseIf Trim(msfgnew.TextMatrix(rowvar, colvar)) = "Y" Then
                        kptrxl.Cells(rowvar + 1, colvar + 1) = "Yes"
                        msfgnew.TextMatrix(rowvar, colvar) = "Yes"
                    End If
                Else
                    kptrxl.Cells(rowvar + 1, colvar + 1) = msfgnew.TextMatrix(rowvar, colvar)

                End If
            Next
        Next

        exl_row = 0
        exl_col = 0


        '*************************************************REPLACER FOR EXCEL END**********************
        With xlWB.Worksheets(sheet_no)
            ' The steps below change only the grid, not this sheet, which already holds every
            ' non-blank row. Their result reaches only the B2B sheet.
            If UCase(Trim(.Name)) = UCase(Trim("4A (B2B)")) Then
                ' Row 0 is the header, so date filtering and merging run only when there is at
                ' least one data row.
                If msfgnew.Rows > 1 Then
                    'remove records dated on or before 31-03 of the assessment year's first year
                    col_no = getcolnum("Invoice Date", msfgnew, 0)
                    If col_no <> -1 Then
                        ' The cut-off is 31 March of the year before the dash in AssYear; for
                        ' example, 2018-19 gives 31-03-2018. Rows dated on or before it are
                        ' dropped bottom-up, and rows whose date comes back blank from
                        ' datevalidity are kept.
                        ipdate = "31-03-" & Mid(AssYear, 1, InStr(1, AssYear, "-", vbBinaryCompare) - 1)
                        ipdate = datevalidity(ipdate)
                        For sheet_p = msfgnew.Rows - 1 To 1 Step -1
                            dateofbirth = ""
                            dateofbirth = datevalidity(msfgnew.TextMatrix(sheet_p, col_no))
                            If Trim(dateofbirth) <> "" Then
                                If DateDiff(DateInterval.Day, CDate(ipdate), CDate(dateofbirth)) <= 0 Then
                                    msfgnew.RemoveItem(sheet_p)
                                End If
                            End If
                        Next

                    End If

                    ' Collects the grid indices of whichever key headers exist, for example
                    ' "0|5|3". aoa_mat_new is the last index (2 here), or -1 when none is found.
                    ' With -1 the key comparison below runs zero times, so every adjacent pair
                    ' counts as matching.
                    single_add = ""
                    For sheet_p1 = LBound(KeyCol2) To keycol2up

                        col_no = getcolnum(KeyCol2(sheet_p1), msfgnew, 0)
                        If col_no <> -1 Then
                            If single_add = "" Then
                                single_add = CStr(col_no)
                            Else
                                single_add = single_add & "|" & CStr(col_no)
                            End If
                        End If
                    Next
                    keycol2str2 = Split(single_add, "|")
                    If single_add = "" Then
                        aoa_mat_new = -1
                    Else
                        aoa_mat_new = UBound(keycol2str2)
                    End If

                    'Merge multiple row which is extra in 4A sotage json format
                    If msfgnew.Rows > 1 Then
                        ' The first two moves put original columns 5 and 11 beside column 0. Rows
                        ' 1 onward are then sorted case-insensitively ascending on positions 0 to
                        ' 2, bringing equal rows together. The second set of moves undoes the
                        ' first in reverse order, restoring the column layout that the merge below
                        ' indexes by number.
                        With msfgnew
                            .ColPosition(5) = 1
                            .ColPosition(11) = 2
                            .ColPosition(7) = 3
                            .ColPosition(8) = 4
                            .Row = 1
                            .Col = 0
                            .RowSel = .Rows - 1
                            .ColSel = 2
                            .Sort = wingridCAERPV1.FlexSortConstants.flexSortStringNoCaseAscending
                            .ColPosition(4) = 8
                            .ColPosition(3) = 7
                            .ColPosition(2) = 11
                            .ColPosition(1) = 5
                        End With
                    End If
                    ' Bottom-up merge: a row folds into the row above when all key columns match.
                    ' A run of equal rows therefore collapses into its first row, with the sums
                    ' carrying upward step by step. The loop stops at row 2 because row 1 has no
                    ' data row above it.
                    For rowvar = msfgnew.Rows - 1 To 2 Step -1
                        flagcon = True
                        For colvar = LBound(keycol2str2) To aoa_mat_new
                            If msfgnew.TextMatrix(rowvar, keycol2str2(colvar)) <> msfgnew.TextMatrix(rowvar - 1, keycol2str2(colvar)) Then
                                flagcon = False
                            End If

                        Next

                        ' When the current row has a positive column 7, the pair is kept apart if
                        ' the row above has a positive column 8 or 9. Otherwise it is kept apart
                        ' if the current row has a positive column 8 or 9 and the row above a
                        ' positive column 7. Commas are stripped before Val, so "1,200" reads as
                        ' 1200.
                        If flagcon = True Then
                            If Val(Replace(msfgnew.TextMatrix(rowvar, 7), ",", "")) > 0 Then
                                If Val(Replace(msfgnew.TextMatrix(rowvar - 1, 8), ",", "")) > 0 Or Val(Replace(msfgnew.TextMatrix(rowvar - 1, 9), ",", "")) > 0 Then
                                    flagcon = False
                                End If
                            Else
                                If Val(Replace(msfgnew.TextMatrix(rowvar, 8), ",", "")) > 0 Or Val(Replace(msfgnew.TextMatrix(rowvar, 9), ",", "")) > 0 Then
                                    If Val(Replace(msfgnew.TextMatrix(rowvar - 1, 7), ",", "")) > 0 Then
                                        flagcon = False
                                    End If
                                End If
                            End If
                        End If

                        ' Columns 6 to 10 are summed into the row above, for example 500 and
                        ' "1,000" give 1500, and the current row is deleted. The sums are written
                        ' back without thousands separators.
                        If flagcon = True Then
                            msfgnew.TextMatrix(rowvar - 1, 6) = Val(Replace(msfgnew.TextMatrix(rowvar - 1, 6), ",", "")) + Val(Replace(msfgnew.TextMatrix(rowvar, 6), ",", ""))
                            msfgnew.TextMatrix(rowvar - 1, 7) = Val(Replace(msfgnew.TextMatrix(rowvar - 1, 7), ",", "")) + Val(Replace(msfgnew.TextMatrix(rowvar, 7), ",", ""))
                            msfgnew.TextMatrix(rowvar - 1, 8) = Val(Replace(msfgnew.TextMatrix(rowvar - 1, 8), ",", "")) + Val(Replace(msfgnew.TextMatrix(rowvar, 8), ",", ""))
                            msfgnew.TextMatrix(rowvar - 1, 9) = Val(Replace(msfgnew.TextMatrix(rowvar - 1, 9), ",", "")) + Val(Replace(msfgnew.TextMatrix(rowvar, 9), ",", ""))
                            msfgnew.TextMatrix(rowvar - 1, 10) = Val(Replace(msfgnew.TextMatrix(rowvar - 1, 10), ",", "")) + Val(Replace(msfgnew.TextMatrix(rowvar, 10), ",", ""))
                            msfgnew.RemoveItem(rowvar)
                        End If
                    Next
                End If

                ' Handles the first sheet whose trimmed name is B2B in any case, then stops
                ' searching.
                x2 = 0
                For x2 = 1 To xlWB.Worksheets.count
                    If UCase(Trim("B2B")) = UCase(Trim(xlWB.Worksheets(x2).Name)) Then
                        kptrxl_b2b = xlWB.Worksheets(x2)

                        ' Each B2B column's row-3 header is compared with this sheet's row-1
                        ' headers, and the first match is recorded as a pair. The B2B column goes
                        ' into KeyCol and this sheet's column into imp_exp, both as pipe-joined
                        ' 1-based numbers in the same order. KeyCol2 is reused below and no longer
                        ' holds the key header names.
                        For colvar = 1 To modFunction3.get_TextUsedRangeRowCol(kptrxl_b2b, False, False, False, True)
                            For colloop = 1 To modFunction3.get_TextUsedRangeRowCol(kptrxl, False, False, False, True)
                                If UCase(Trim(kptrxl_b2b.Cells(3, colvar).value)) = UCase(Trim(kptrxl.Cells(1, colloop).value)) Then

                                    If KeyCol = "" Then
                                        KeyCol = colvar
                                    Else
                                        KeyCol = KeyCol & "|" & colvar
                                    End If

                                    If imp_exp = "" Then
                                        imp_exp = colloop
                                    Else
                                        imp_exp = imp_exp & "|" & colloop
                                    End If

                                    Exit For
                                End If
                            Next
                        Next

                        ' aoa_row and aoa_col are the last pair indices, or -1 when nothing
                        ' matched, which makes the copy loop run zero times.
                        KeyCol2 = Split(KeyCol, "|")
                        If KeyCol = "" Then
                            aoa_row = -1
                        Else
                            aoa_row = UBound(KeyCol2)
                        End If

                        arraynew = Split(imp_exp, "|")
                        If imp_exp = "" Then
                            aoa_col = -1
                        Else
                            aoa_col = UBound(arraynew)
                        End If


                        colvar = 0
                        ' Grid row r is written to B2B row r+4, so data starts at row 5 under the
                        ' row-3 header. The matched 1-based sheet column is reduced by 1 to index
                        ' the 0-based grid; for example, column 3 reads grid column 2.
                        For rowvar = 1 To msfgnew.Rows - 1
                            For colvar = LBound(arraynew) To aoa_col
                                kptrxl_b2b.Cells(Val(rowvar + 4), Val(KeyCol2(colvar))) = msfgnew.TextMatrix(rowvar, Val(CStr(arraynew(colvar) - 1)))
                            Next
                        Next

                        Exit For
                    End If
                Next
            End If


            ' Removes the temporary grid on the normal path. The error handler removes it through
            ' RemoveGridControl instead.
            frmmain.Controls.Remove(frmmain.Controls("Msfg_Old"))
        End With

        Exit Sub

Line1:
        RemoveGridControl("Msfg_Old")
        ' The error is logged with the method name; data_exist and any cells already written keep
        ' whatever state they reached.
        msglog(Err.Description & Space(10) & "find_and_replace_xl_sheetwise", False, True)
    End Sub


    ''' <summary>
    ''' Renames an existing file to base_ReffID.json in the same folder; for example,
    ''' folder\file.json with ReffID R1 becomes folder\file_R1.json. The original extension is
    ''' dropped and .json is always used, and a missing file is ignored. For ay_First_part 2021 or
    ''' later, the form's upload record gets the old and new paths. Errors are logged with the
    ''' method name.
    ''' </summary>
    Private Sub RenameUploadedJsonfile(ByVal jsonfilepath As String, ByVal ReffID As String, Optional ByRef FormName As String = "")
        Dim fi As FileInfo
        On Error GoTo line1
        Dim basefilename As String
        '*************************************************
        Dim kptJCtrl As New Scripting.FileSystemObject
        If kptJCtrl.FileExists(jsonfilepath) Then
            basefilename = kptJCtrl.GetBaseName(jsonfilepath)
            Rename(jsonfilepath, kptJCtrl.GetParentFolderName(jsonfilepath) & "\" & basefilename & "_" & ReffID & ".json")
            If ay_First_part >= 2021 Then

                Updateuploadtime_toprowcell(FormName, True, jsonfilepath, kptJCtrl.GetParentFolderName(jsonfilepath) & "\" & basefilename & "_" & ReffID & ".json")
            End If
        End If
        kptJCtrl = Nothing
        Exit Sub
line1:
        Dim vberrstring1, vbdblquotes1, testerror As String
        Dim converror As Boolean
        vberrstring1 = Err.Description & Space(10) & "RenameUploadedJsonfile"
        testerror = False
        msglog(vberrstring1, testerror, True)

    End Sub

    ''' <summary>
    ''' Rolls over a log larger than 512000 bytes by moving it to GSTEreturn_old.log in
    ''' Miscdb_Folder_Path. Any existing old copy is deleted first, since Rename throws when the
    ''' target exists, so only one old copy is kept. Smaller or missing logs are left alone.
    ''' </summary>
    Private Sub RenameGSTEreturnLogFile(ByVal LogFile As String)
        Dim fi As FileInfo
        ' Any failing step is skipped without logging; default error handling is restored at the
        ' end.
        On Error Resume Next
        Dim basefilename As String
        '*************************************************
        Dim kptLCtrl As New Scripting.FileSystemObject
        If kptLCtrl.FileExists(LogFile) Then
            ' The size is held as a string and converted back to a number for the comparison.
            Dim fis As String = kptLCtrl.GetFile(LogFile).Size
            If fis > 512000 Then
                If kptLCtrl.FileExists(Miscdb_Folder_Path & "\GSTEreturn_old.log") Then DeleteFileNew(Miscdb_Folder_Path & "\GSTEreturn_old.log", "RenameGSTEreturnLogFile")
                Rename(LogFile, Miscdb_Folder_Path & "\GSTEreturn_old.log")
            End If
        End If
        kptLCtrl = Nothing
        On Error GoTo 0
    End Sub

End Module
