' Copies the current working file into a year-specific backup folder, checks whether a GSTR-9 or
' GSTR-9A annual return is blocked for the assessment year, and tests whether a tab-separated
' spreadsheet row's key columns match any grid row. The backup routine uses the first free name
' among a base name and numbered variants up to 30. The block check reads the template type from
' the main grid, then reads a configured value of the form "flag,year" or "flag". The key matcher
' scans grid rows from a start row held by the caller. It moves that start row past a match, so
' the next call resumes after it.
Imports VB = Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports System.Math
Imports AxwingridCAERPV1
Imports Microsoft.VisualBasic.PowerPacks
Imports Scripting
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports MSXML2

Partial Module modFunction3
    ''' <summary>
    ''' mainbackup selects the buck1\GstData subfolder instead of GstData. movetobackup becomes True
    ''' only when a copy succeeds and is otherwise left as passed. Errors are logged, not raised.
    ''' </summary>
    Sub move_file_to_spl_path(ByRef splpath As String, ByRef mainbackup As Boolean, Optional ByRef movetobackup As Boolean = False)
        On Error GoTo Err_Handler
        Dim input1 As String, input2 As String, filnam As String
        Dim fso1 As New Scripting.FileSystemObject
        If mainbackup = True Then
            input1 = splpath & "\buck1\GstData\" & AssYear
        Else
            input1 = splpath & "\GstData\" & AssYear
        End If
        ' The folder must exist before CopyFile. CopyFile is called with overwrite False, so an
        ' existing backup is never replaced.
        modFilter.CreateFolderRecursive(input1)
        filnam = fso1.GetBaseName(curfile)
        input2 = filnam & "_PRE_AR.wgst.wb"
        ' For example, curfile "C:\x\Firm.wb" tries Firm_PRE_AR.wgst.wb first, then
        ' Firm_PRE_AR.wgst(2).wb, and so on up to (30).
        If Not fso1.FileExists(input1 & "\" & input2) Then
            fso1.CopyFile(curfile, input1 & "\" & input2, False)
            movetobackup = True
        Else
            For im As Integer = 2 To 30
                If Not fso1.FileExists(input1 & "\" & filnam & "_PRE_AR.wgst" & "(" & im & ")" & ".wb") Then
                    fso1.CopyFile(curfile, input1 & "\" & filnam & "_PRE_AR.wgst" & "(" & im & ")" & ".wb", False)
                    movetobackup = True
                    Exit For
                End If
                ' If name (30) is free, Exit For runs before this test. The message is therefore
                ' logged only when every numbered name already exists.
                If im = 30 Then
                    modFunction.msglog("File:" & filnam & Space(TokenStatistics) & "Backup more than 30 times" & Space(TokenStatistics) & "move_file_to_spl_path", False, True)
                End If
            Next
        End If
        fso1 = Nothing
        Exit Sub
Err_Handler:
        modFunction.msglog(Err.Description & Space(TokenStatistics) & "move_file_to_spl_path", False, True)
    End Sub
    ''' <summary>
    ''' Returns True only after the block message is shown. In every other case, including an error,
    ''' the result stays at its default of False.
    ''' </summary>
    Function Gstr9_Blck_Proc() As Boolean
        On Error GoTo Err_Handler
        Dim Templatetype As String = "", arg1 As String, arg2 As String, gstblock As String
        If get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GC_GSTR9_9A_CAPTION")) = "GSTR-9/9C" Then
            Templatetype = "9"
        Else
            If get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GC_GSTR9_9A_CAPTION")) = "GSTR-9A" Then
                Templatetype = "9A"
            End If
        End If
        If Trim(Templatetype) <> "" Then
            gstblock = getArgColVal(Templatetype, GetGlobalConstantValue("GST_AR_BLOCK"))
            If InStr(1, gstblock, ",") > 0 Then
                arg1 = Mid(gstblock, 1, InStr(1, gstblock, ",") - 1)
                arg2 = Mid(gstblock, InStr(1, gstblock, ",") + 1)
                ' A year in the setting lifts the block for earlier years. For example, with
                ' "1,2020", ay_First_part 2019 gives arg1 "0" (not blocked) and 2021 keeps "1"
                ' (blocked).
                If ay_First_part < Val(arg2) Then
                    arg1 = "0"
                End If
            Else
                arg1 = gstblock
            End If
            If arg1 = "1" Then
                MsgWelrezo("1897")
                Return True
            End If
        End If
        Exit Function
Err_Handler:
        modFunction.msglog(Err.Description & Space(TokenStatistics) & "Gstr9_Blck_Proc", False, True)
    End Function
    ''' <summary>
    ''' ExcelPKCols holds 1-based field positions in the tab-separated ExcelData. GridPKCols holds
    ''' grid columns and ColTypeArr holds type codes. These three arrays run in parallel, indexed
    ''' from LBound(ExcelPKCols) to ExcelPKCols_Ubound.
    ''' </summary>
    Public Function IsExcelPKExistsInGrid(ByVal msfg As Axwingrid, ByVal dataendrow As Integer, _
        ByVal ExcelData As String, ByRef ExcelPKCols() As String, ByRef GridPKCols() As String, _
        ByRef ColTypeArr() As String, ByRef StartRow As Integer, _
        ByVal ExcelPKCols_Ubound As Integer, ByVal GridPKCols_Ubound As Integer) As Boolean
        On Error GoTo Err_Handler
        Dim arr() As String
        Dim i As Integer, j As Integer
        Dim matchedpkcol As Integer, ArrayUbound As Integer
        Dim gridmatchtimes As Integer
        Dim gridValue1 As String, gridValue2 As String, excelValue As String
        arr = Split(ExcelData, Chr(9))
        ' An empty string is given an upper bound of -1 explicitly, so a row with fewer fields
        ' than key columns returns False without any grid scan.
        If ExcelData = "" Then ArrayUbound = -1 Else ArrayUbound = UBound(arr)
        IsExcelPKExistsInGrid = False
        If ArrayUbound < ExcelPKCols_Ubound Then
            Exit Function
        End If
        For j = StartRow To dataendrow
            gridmatchtimes = 0
            For i = LBound(ExcelPKCols) To ExcelPKCols_Ubound
                ' An exact trimmed text match counts first. Only on a mismatch is the type code
                ' used to choose a looser comparison.
                If Trim(msfg.TextMatrix(j, CInt(GridPKCols(i)))) = Trim(arr(ExcelPKCols(i) - 1)) Then
                    gridmatchtimes = gridmatchtimes + 1
                Else
                    ' For these codes, thousands commas are removed and Val compares the numbers,
                    ' so "1,200.00" matches "1200".
                    If Left(ColTypeArr(i), 1) = "N" OrElse Left(ColTypeArr(i), 1) = "M" OrElse _
                    Left(ColTypeArr(i), 1) = "K" OrElse Left(ColTypeArr(i), 1) = "J" OrElse _
                    Left(ColTypeArr(i), 1) = "Z" OrElse _
                    Left(ColTypeArr(i), 1) = "I" OrElse Left(ColTypeArr(i), 1) = "G" OrElse _
                    Left(ColTypeArr(i), 1) = "B" Then
                        gridValue1 = Replace(msfg.TextMatrix(j, CInt(GridPKCols(i))), ",", "")
                        excelValue = Replace(arr(ExcelPKCols(i) - 1), ",", "")
                        If Val(gridValue1) = Val(excelValue) Then
                            gridmatchtimes = gridmatchtimes + 1
                        End If
                    ElseIf Left(ColTypeArr(i), 1) = "D" Then
                        ' Dates are compared after datevalidity normalises both sides, and only
                        ' when both are non-empty. Two blanks would already have matched at the
                        ' exact test.
                        If Trim(msfg.TextMatrix(j, CInt(GridPKCols(i)))) <> "" And Trim(arr(ExcelPKCols(i) - 1)) <> "" Then
                            gridValue1 = datevalidity(Trim(msfg.TextMatrix(j, CInt(GridPKCols(i)))))
                            excelValue = datevalidity(Trim(arr(ExcelPKCols(i) - 1)))
                            If gridValue1 = excelValue Then
                                gridmatchtimes = gridmatchtimes + 1
                            End If
                        End If
                    ElseIf Left(ColTypeArr(i), 1) = "T" Then
                        ' Type T ignores case and every space, so "AB 12" matches "ab12".
                        If StrComp(Replace(msfg.TextMatrix(j, CInt(GridPKCols(i))), " ", ""), _
                        Replace(arr(ExcelPKCols(i) - 1), " ", ""), CompareMethod.Text) = 0 Then
                            gridmatchtimes = gridmatchtimes + 1
                        End If
                    Else
                        ' Other codes compare as numbers when both sides are numeric and otherwise
                        ' as trimmed, case-insensitive text.
                        If IsNumeric(Trim(msfg.TextMatrix(j, CInt(GridPKCols(i))))) And IsNumeric(Trim(arr(ExcelPKCols(i) - 1))) Then
                            gridValue1 = Replace(msfg.TextMatrix(j, CInt(GridPKCols(i))), ",", "")
                            excelValue = Replace(arr(ExcelPKCols(i) - 1), ",", "")
                            If Val(gridValue1) = Val(excelValue) Then
                                gridmatchtimes = gridmatchtimes + 1
                            End If
                        Else
                            If StrComp(Trim(msfg.TextMatrix(j, CInt(GridPKCols(i)))), Trim(arr(ExcelPKCols(i) - 1)), CompareMethod.Text) = 0 Then
                                gridmatchtimes = gridmatchtimes + 1
                            End If
                        End If
                    End If
                End If
            Next i
            'Now check all pks are matched
            If gridmatchtimes = ExcelPKCols_Ubound + 1 Then
                ' A row matches only when every key counted. For example, StartRow 5, dataendrow
                ' 10 and a match at row 7 set StartRow to 8. If StartRow already equals
                ' dataendrow, it is not changed.
                If StartRow < dataendrow Then StartRow = j + 1
                IsExcelPKExistsInGrid = True
                Exit Function
            End If
        Next j
        Exit Function
Err_Handler:
        modFunction.msglog(Err.Description & Space(TokenStatistics) & "IsExcelPKExistsInGrid", False, True)
    End Function
End Module
