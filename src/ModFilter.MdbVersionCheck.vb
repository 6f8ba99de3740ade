' Keeps a database file's version in step with a built-in table of file names and expected batch
' numbers, and replaces the file when they differ. It also holds grid helpers: one sorts through a
' temporary Excel column, and one detects a click on a row's help picture. It also sets SurrCode
' either from a registry value on another machine or from the library object. The version check
' and the replacement strategies share the ByRef tried_cnt counter, so a caller that reopens and
' calls again resumes at the next strategy.
Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports System.Security.Cryptography
Imports System.Data.OleDb
Imports Scripting
Partial Module ModFilter
    ''' <summary>
    ''' Returns True when nothing needs replacing, False after a replacement attempt; reopen is set
    ''' True only when a copy or repair reported success.
    ''' </summary>
    Friend Function check_mdb_version(ByVal con As ADODB.Connection, ByVal db_path As String, ByRef reopen As Boolean, ByVal UseUserdataMDB As Byte, ByRef tried_cnt As Integer, ByRef str1 As String) As Boolean
        On Error GoTo errhandler
        Dim db_ver As String, batchno_QS As String, batchno_table As String, rs_ver As New ADODB.Recordset
        Dim fso As Scripting.FileSystemObject, str9 As String, Db_name As String, scr_path As String
        Dim Msfg As AxwingridCAERPV1.Axwingrid

        check_mdb_version = True
        Db_name = ""

        fso = New Scripting.FileSystemObjectClass
        str9 = fso.GetFileName(db_path)
        ' The "#" and "$" around the name force a whole, case-insensitive name match, so files not
        ' in the table are left alone and reported as current.
        If InStr(1, "#others_1920.mdb$1449|#others_1718.mdb$1449|#main1920.mdb$1445|#others.mdb$1450|#others_1819.mdb$1449|#main1819.mdb$1445|#main1718.mdb$1445|#main2021.mdb$1445|#others_2021.mdb$1449|#converted.mdb$1449|#main2122.mdb$1445|#main2425.mdb$1450|#others_2425.mdb$1450|#main2324.mdb$1449|#others_2324.mdb$1449|#main2223.mdb$1445|#others_2223.mdb$1449|#others_2122.mdb$1449|", "#" & str9 & "$", CompareMethod.Text) = 0 Then
            fso = Nothing
            Exit Function
        End If
        batchno_QS = ModProcessFormula.getArgColVal(str9, "#others_1920.mdb$1449|#others_1718.mdb$1449|#main1920.mdb$1445|#others.mdb$1450|#others_1819.mdb$1449|#main1819.mdb$1445|#main1718.mdb$1445|#main2021.mdb$1445|#others_2021.mdb$1449|#converted.mdb$1449|#main2122.mdb$1445|#main2425.mdb$1450|#others_2425.mdb$1450|#main2324.mdb$1449|#others_2324.mdb$1449|#main2223.mdb$1445|#others_2223.mdb$1449|#others_2122.mdb$1449|")
        If Val(batchno_QS) = 0 Then
            If ay_First_part >= 2024 Then
                SpecialErrorMsgLog("check_mdb_version   If Val(batchno_QS) = 0 Then ", "check_mdb_version1", "Db_name=" & str9, Msfg, True, False, False, False, -1)
            End If
            fso = Nothing
            Exit Function
        End If
        ' Errors are suppressed here so that a missing VersionDetails table leaves batchno_table
        ' empty; Val gives 0, which never equals the nonzero expected value, and the file is
        ' treated as outdated.
        On Error Resume Next
        rs_ver.Open("select * from VersionDetails", con, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockReadOnly)
        If rs_ver.EOF = False Then
            ' Only the first VersionDetails row is read.
            If IsDBNull(rs_ver.Fields("batchno").Value) = False Then batchno_table = rs_ver.Fields("batchno").Value
        Else
            If ay_First_part >= 2024 Then
                SpecialErrorMsgLog("check_mdb_version   If rs_ver.EOF = True Then ", "check_mdb_version2", "Db_name=" & str9, Msfg, True, False, False, False, -1)
            End If
        End If
        If rs_ver.State = 1 Then rs_ver.Close()
        rs_ver = Nothing
        On Error GoTo errhandler

        If Val(batchno_table) = Val(batchno_QS) Then
            fso = Nothing
            Exit Function
        End If

        check_mdb_version = False

        ' The connection is closed before the file under db_path is overwritten or repaired.
        If con.State = 1 Then con.Close()

        ' UseUserdataMDB picks the source copy: 1 uses the dbmain folder, 2 uses the miscdb
        ' folder, otherwise converted.mdb comes from the converter folder and any other name uses
        ' db_path itself.
        If UseUserdataMDB = 1 Then
            scr_path = curdir1 & "\dbmain\" & str9

        Else
            If UseUserdataMDB = 2 Then
                scr_path = curdir1 & "\miscdb\" & str9
            Else
                If UCase(str9) = "CONVERTED.MDB" Then
                    scr_path = curdir1 & "\converter\" & str9
                Else
                    scr_path = db_path
                End If
            End If
        End If
        If UseUserdataMDB > 0 Then

            ' The strategies run in order: plain copy, ChkAndReplace_SKTSANfile then copy,
            ' CopyFileFromRef then copy; each failure advances tried_cnt so the next strategy runs
            ' in the same call.
            If tried_cnt = 0 Then
                If fso.FileExists(scr_path) = True Then
                    If CopyFileNew(scr_path, db_path, True, "check_mdb_version", 5) = True Then
                        reopen = True
                    Else
                        tried_cnt = 1
                    End If
                Else
                    tried_cnt = 1
                End If
            End If

            If tried_cnt = 1 Then
                If ChkAndReplace_SKTSANfile(scr_path) Then
                    If CopyFileNew(scr_path, db_path, True, "check_mdb_version", 5) = True Then
                        reopen = True
                    Else
                        tried_cnt = 2
                    End If
                Else
                    tried_cnt = 2
                End If
            End If

            If tried_cnt = 2 Then


                If CopyFileFromRef(scr_path, "") Then
                    If CopyFileNew(scr_path, db_path, True, "check_mdb_version", 5) = True Then
                        reopen = True
                    End If
                End If
            End If

        Else

            ' With no separate source folder, the repair routines work on the file in place and no
            ' copy follows.
            If tried_cnt = 0 Then
                If ChkAndReplace_SKTSANfile(scr_path) Then
                    reopen = True
                Else
                    tried_cnt = 1
                End If
            End If

            If tried_cnt = 1 Then
                If CopyFileFromRef(scr_path, "") Then
                    reopen = True
                End If
            End If

        End If
        ' tried_cnt always advances here, so a success also moves the next call on. Example: copy
        ' succeeds at tried_cnt 0, the counter leaves as 1, and a repeat call after reopen starts
        ' with ChkAndReplace_SKTSANfile.
        tried_cnt = tried_cnt + 1

        ' The counter and both batch numbers are appended to the caller's log text.
        str1 = str1 & vbCrLf & "tried_cnt=" & tried_cnt & ",batchno_table=" & batchno_table & ", batchno_QS=" & batchno_QS

        fso = Nothing
        Exit Function
errhandler:
        str9 = Err.Description & Space(10) & "check_mdb_version" & Space(10) & db_path
        msglog(str9, False, True)
        ' Closes the recordset if the error struck while it was open.
        close_recordsetcommon(rs_ver, 0, 0, False)

    End Function

    ''' <summary>
    ''' Copies grid column SortTmpCol into a helper column to the right of the worksheet's used
    ''' range and sorts with ExcelSort. The helper column is then deleted.
    ''' </summary>
    Public Sub PrepareColAndSortExcel(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal SortTmpCol As Integer, ByVal importRange As Object, ByVal bDesc As Boolean)

        On Error GoTo ErrHandler

        Dim arr(,) As String, ArrCount As Integer, SortTmpRow As Integer, arrRtnBlr(,) As String, rtnCnt As Integer
        Erase arrRtnBlr

        ReDim arr(msfg1.Rows - 1, 0)
        ReDim Preserve arrRtnBlr(1, ArrCount)

        ' ArrCount is -1 while no long or "@" values have been set aside.
        ArrCount = -1
        For SortTmpRow = 0 To msfg1.Rows - 1
            arr(SortTmpRow, 0) = msfg1.get_TextMatrix(SortTmpRow, SortTmpCol)

            ' Values of 255 or more characters, or starting with "@", are blanked in the bulk
            ' array and kept with their row index to be written one cell at a time.
            If Len(arr(SortTmpRow, 0)) >= 255 Or Left(arr(SortTmpRow, 0), 1) = "@" Then
                ArrCount = ArrCount + 1
                ReDim Preserve arrRtnBlr(1, ArrCount)

                arrRtnBlr(0, ArrCount) = SortTmpRow
                arrRtnBlr(1, ArrCount) = arr(SortTmpRow, 0)
                arr(SortTmpRow, 0) = ""

            End If

        Next

        Dim SortRangeRow, SortRangeCol As Integer

        With importRange

            ' Cell (1,3) of the sheet holds the first data row; grid row 0 maps to that row.
            SortRangeRow = .Worksheet.Cells(1, 3).value

            ' Example: a used range starting at column 2 and 5 columns wide gives helper column 7.
            SortRangeCol = .Worksheet.UsedRange.column + .Worksheet.UsedRange.columns.count

            ' The target height follows importRange's row count, not the grid's.
            .Worksheet.Range(.Worksheet.Cells(SortRangeRow, SortRangeCol), .Worksheet.Cells(SortRangeRow + .rows.count - 1, SortRangeCol)).value = arr


            If ArrCount <> -1 Then
                For rtnCnt = 0 To ArrCount
                    .Worksheet.Cells(SortRangeRow + Val(arrRtnBlr(0, rtnCnt)), SortRangeCol).value = arrRtnBlr(1, rtnCnt)
                Next

            End If
            Call ExcelSort(importRange.worksheet, SortRangeCol, .Worksheet.Cells(SortRangeRow, SortRangeCol), bDesc)

            .Worksheet.columns(SortRangeCol).delete()
        End With

        Exit Sub
ErrHandler:
        Dim str1 As String = Err.Description & Space(10) & "PrepareColAndSortExcel"
        msglog(str1, False, True)

    End Sub

    ''' <summary>
    ''' True only when the current row carries a help marker in column 20 or 27, the current cell
    ''' shows a picture and is_picture_click places the click on it; any error yields False.
    ''' </summary>
    Public Function Check_HelpClicked(ByVal msfg As AxwingridCAERPV1.Axwingrid, ByVal X_pos As Single, ByVal Y_Pos As Single) As Boolean

        On Error GoTo ErrHandler

        If InStr(1, Trim(msfg.get_TextMatrix(msfg.Row, 20)), "±M±") > 0 Or InStr(1, Trim(msfg.get_TextMatrix(msfg.Row, 27)), "$%HLP$%", CompareMethod.Text) > 0 Then
            If msfg.CellPicture <> "" Then
                If is_picture_click(msfg, X_pos, Y_Pos) Then Check_HelpClicked = True

            End If

        End If

        Exit Function
ErrHandler:
        Check_HelpClicked = False
        Dim str1 As String = Err.Description & Space(10) & "Check_HelpClicked"
        msglog(str1, False, True)
    End Function

    Public Sub Surrender_reg()

        On Error GoTo ErrHandler

        Dim temp As String, readonlycheck_dbbkp As String
        temp = CommonObj.get_regFilePath_fromDll

        ' Keeps the registration file's folder, dropping the file name.
        readonlycheck_dbbkp = Mid(temp, 1, InStrRev(temp, "\", -1, CompareMethod.Binary) - 1)
        If read_only_check(readonlycheck_dbbkp) Then

            ' For a path like "\\host\share\dir", removing "\\" and cutting at the next "\" leaves
            ' "host", the machine whose HKEY_LOCAL_MACHINE is read for the SURR value.
            readonlycheck_dbbkp = Replace(readonlycheck_dbbkp, "\\", "", 1, , CompareMethod.Binary)
            If InStr(1, readonlycheck_dbbkp, "\") > 0 Then readonlycheck_dbbkp = Mid(readonlycheck_dbbkp, 1, InStr(1, readonlycheck_dbbkp, "\") - 1)
            SurrCode = ReadRegistry(RegKey, "SURR", "", "HKEY_LOCAL_MACHINE", readonlycheck_dbbkp)

        Else
            CommonObj.generate_SurrCode_fromDll()

        End If
        Exit Sub
ErrHandler:
        Dim str1 As String = Err.Description & Space(10) & "Surrender_reg"
        msglog(str1, False, True)

    End Sub

End Module
