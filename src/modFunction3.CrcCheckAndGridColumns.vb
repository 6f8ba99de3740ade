' Checks files on disk against a stored hash list, lets callers remove or add grid columns by
' index lists, and releases two recordsets. MatchCRC reads CRC.txt in up to two passes: first the
' Ref folder, with a ".ref" suffix on every path, then the application folder. It collects each
' mismatch or missing file into a pipe-delimited report, Update\MismatchCRC.txt. At the end it
' moves CRC.txt into Update\UpdateLog under the batch number, so a later call for the same batch
' returns early. CheckNSISRplc_log sorts each mismatch by whether it is listed in NSISRplc.txt.
Imports ADODB
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Win32
Imports System.Data.OleDb
Imports System.IO

Partial Module modFunction3



    Public Function MatchCRC(Optional ByVal RefOnly As Boolean = False) As Boolean
        On Error GoTo L0
        Dim CrcFile, templine, templine1, str As String
        Dim FileCRC, FilePath As String
        Dim FileSize As String
        Dim FileStatus As Byte
        Dim FileDate As String
        Dim Filenum As Integer
        Dim MismatchCRCFile As String
        Dim mdcode As MD5Hash
        Dim str4() As String, str41() As String
        Dim cntr1, cntr2 As Int32
        Dim fso As Scripting.FileSystemObject
        Dim ilMax As Int32
        Dim ilMax2 As Int32
        Dim CRCFileArr(25) As String
        Dim NSISRplc_Line As String
        Dim SktSaneFileCRC As String
        Dim cntr As Int32
        Dim path As String
        Dim batchnoval As String
        Dim folderflag As Boolean
        Dim fileext As String
        Dim FilePath1, FileSkt As String
        mdcode = New MD5Hash
        batchnoval = ""
        msglog("MatchCRC Start time: " & Format(Now, "dd-MMM-yyyy hh:mm:ss tt") & Space(10) & "MatchCRC", False, True)
        MismatchCRCFile = curdir1 & "\Update\MismatchCRC.txt"
        NSISRplc_Line = "BatchNo|FilePath|FileSize|FileCRC|FileDate|TargetCRC|NSIS_Replace_Pending|SktSanFileCRC||||||||||||||||||"
        fso = New Scripting.FileSystemObject
        If RefOnly = False Then
            ' When CRC.txt is gone but this batch's archived copy exists, the check counts as
            ' already done and passes.
            If (fso.FileExists(curdir1 & "\miscdb\CRC.txt") = False) And fso.FileExists(curdir1 & "\Update\UpdateLog\" & batchno & "_CRC.txt") Then
                MatchCRC = True
                fso = Nothing
                Exit Function
            End If
        End If
        ' Pass 0 checks the Ref folder against its own BatchNum.txt; pass 1 checks the application
        ' folder against the global batchno.
        For cntr2 = 0 To 1
            If cntr2 = 0 Then
                path = curdir1 & "\Ref"
                fileext = ".ref"
                folderflag = True
                ModFilter.GetBatchNumNExeNumFromFile(path & "\BatchNum.txt", batchnoval, "", "", "")
                If InStr(1, batchnoval, ".") > 0 Then
                    ' Anything from the first dot on is dropped, so "12.3" is compared as "12".
                    batchnoval = Mid(batchnoval, 1, InStr(1, batchnoval, ".") - 1)
                End If
            Else
                path = curdir1
                fileext = ""
                batchnoval = batchno
                If InStr(1, batchnoval, ".") > 0 Then
                    batchnoval = Mid(batchnoval, 1, InStr(1, batchnoval, ".") - 1)
                End If
            End If
            CrcFile = path & "\miscdb\CRC.txt" & fileext
            ' The result starts as True only before the first pass; later steps can only turn it
            ' False.
            If cntr2 = 0 Then MatchCRC = True
            If fso.FileExists(CrcFile) Then
                Filenum = FreeFile
                FileOpen(Filenum, CrcFile, OpenMode.Binary, OpenAccess.ReadWrite, OpenShare.Shared)
                cntr = Filenum
                ' The first record read carries the list's batch number in element 0; each later
                ' record carries a relative path, a status and an expected hash in elements 0 to
                ' 2.
                FileGet(Filenum, CRCFileArr)
                'Check for CRC file Mismatch
                If Val(Trim(CRCFileArr(0))) <> Val(batchnoval) Then
                    MatchCRC = False
                    If cntr2 = 0 Then
                        SpecialErrorMsgLog("Batch number mismatch", "MatchCRC-1", "Ref batch=" & batchnoval & ", CRC file batch=" & CRCFileArr(0), Nothing, True, True, False, False, -1)
                    Else
                        SpecialErrorMsgLog("Batch number mismatch", "MatchCRC-2", "App path batch=" & batchno & ", CRC file batch=" & CRCFileArr(0), Nothing, True, True, False, False, -1)
                    End If
                    FileClose(Filenum)
                    ' Resetting cntr to zero tells the error handler that no file is open any
                    ' more.
                    cntr = 0
                    If fso.FileExists(curdir1 & "\miscdb\CRC.txt") Then
                        If fso.FileExists(curdir1 & "\Update\UpdateLog\" & batchno & "_CRC.txt") Then
                            DeleteFileNew(curdir1 & "\Update\UpdateLog\" & batchno & "_CRC.txt", "MatchCRC", "")
                        End If
                        MoveFileNew(curdir1 & "\miscdb\CRC.txt", curdir1 & "\Update\UpdateLog\" & batchno & "_CRC.txt", "MatchCRC")
                    End If
                    If RefOnly = True Then
                        If fso.FileExists(curdir1 & "\Ref\MatchRefCRC.txt") Then
                            DeleteFileNew(curdir1 & "\Ref\MatchRefCRC.txt", "MatchCRC", "")
                        End If
                    End If
                    Exit Function
                End If
                'Check for CRC file Mismatch
                While EOF(Filenum) = False
                    FileGet(Filenum, CRCFileArr)
                    ' Records with a blank path or a blank expected hash are skipped.
                    If Trim(CRCFileArr(0)) <> "" And Trim(CRCFileArr(2)) <> "" Then
                        FilePath = path & "\" & Trim(CRCFileArr(0)) & fileext
                        FileSkt = Trim(CRCFileArr(2))
                        ' A non-numeric status cannot convert to Byte and sends control to the
                        ' error handler.
                        FileStatus = Trim(CRCFileArr(1))

                        If fso.FileExists(FilePath) Then
                            FileCRC = mdcode.GetCRC(FilePath)
                            If Trim(FileCRC) <> Trim(FileSkt) Then
                                MatchCRC = False
                                ' folderflag is cleared only by a mismatch in the Ref pass, and it
                                ' chooses the Ref Path or App Path wording of the final log entry.
                                If Trim(fileext) <> "" Then
                                    folderflag = False
                                End If
                                FileSize = fso.GetFile(FilePath).size
                                FileDate = Format(fso.GetFile(FilePath).DateLastModified, "dd-MMM-yyyy hh:mm:ss tt")
                                ' A listed file counts as pending replacement; its expected hash
                                ' is compared with the hash of the sibling ".SktSan" file. A match
                                ' with status 0 is reported as "Yes", a match with any other
                                ' status is not reported, and a different hash is reported as "Yes
                                ' - Wrong file".
                                If CheckNSISRplc_log(FilePath) = True Then
                                    SktSaneFileCRC = mdcode.GetCRC(FilePath & ".SktSan")
                                    If FileSkt = SktSaneFileCRC Then
                                        If FileStatus = 0 Then
                                            NSISRplc_Line = NSISRplc_Line & vbCrLf & batchno & "|" & FilePath & "|" & FileSize & "|" & FileCRC & "|" & FileDate & "|" & FileSkt & "|Yes|" & SktSaneFileCRC & "||||||||||||||||||"
                                        End If
                                    Else
                                        NSISRplc_Line = NSISRplc_Line & vbCrLf & batchno & "|" & FilePath & "|" & FileSize & "|" & FileCRC & "|" & FileDate & "|" & FileSkt & "|Yes - Wrong file|" & SktSaneFileCRC & "||||||||||||||||||"
                                    End If
                                Else
                                    NSISRplc_Line = NSISRplc_Line & vbCrLf & batchno & "|" & FilePath & "|" & FileSize & "|" & FileCRC & "|" & FileDate & "|" & FileSkt & "|No|||||||||||||||||||"
                                End If
                            End If
                        Else
                            ' A missing file goes through the same NSISRplc classification, with
                            ' FILE NOT FOUND in place of its size, hash and date.
                            If CheckNSISRplc_log(FilePath) = True Then
                                SktSaneFileCRC = mdcode.GetCRC(FilePath & ".SktSan")
                                If FileSkt = SktSaneFileCRC Then
                                    If FileStatus = 0 Then
                                        NSISRplc_Line = NSISRplc_Line & vbCrLf & batchno & "|" & FilePath & "|FILE NOT FOUND|FILE NOT FOUND|FILE NOT FOUND|" & FileSkt & "|Yes|" & SktSaneFileCRC & "||||||||||||||||||"
                                    End If
                                Else
                                    NSISRplc_Line = NSISRplc_Line & vbCrLf & batchno & "|" & FilePath & "|FILE NOT FOUND|FILE NOT FOUND|FILE NOT FOUND|" & FileSkt & "|Yes - Wrong file|" & SktSaneFileCRC & "||||||||||||||||||"
                                End If
                            Else
                                NSISRplc_Line = NSISRplc_Line & vbCrLf & batchno & "|" & FilePath & "|FILE NOT FOUND|FILE NOT FOUND|FILE NOT FOUND|" & FileSkt & "|No|||||||||||||||||||"
                            End If
                        End If
                    End If
                End While
                FileClose(Filenum)
                cntr = 0
            Else
                ' A missing list is logged only when the Ref pass finds TelvaNix.exe.ref, or when
                ' the app pass finds no archived copy for this batch.
                If (cntr2 = 0 And fso.FileExists(curdir1 & "\Ref\TelvaNix.exe.ref")) Or (cntr2 = 1 And fso.FileExists(curdir1 & "\Update\UpdateLog\" & batchno & "_CRC.txt") = False) Then
                    SpecialErrorMsgLog("CRC File not found", "MatchCRC-3", "Error=CRC file not found in path " & CrcFile & ", BatchNo=" & batchno, Nothing, True, True, False, False, -1)
                End If
            End If
            ' With RefOnly the loop stops after the Ref pass, whose suffix is non-empty.
            If fileext <> "" And RefOnly Then
                Exit For
            End If
        Next

        If NSISRplc_Line <> "" Then
            If InStr(1, NSISRplc_Line, vbCrLf) > 0 Then
                ' The old report is deleted first, because opening a file in Binary mode does not
                ' truncate it and older bytes would otherwise remain past the new end.
                If fso.FileExists(MismatchCRCFile) Then DeleteFileNew(MismatchCRCFile, "MatchCRC", "")
                Filenum = FreeFile
                FileOpen(Filenum, MismatchCRCFile, OpenMode.Binary, OpenAccess.Write, OpenShare.LockWrite)
                cntr = Filenum
                str4 = Split(NSISRplc_Line, vbCrLf)
                If NSISRplc_Line = "" Then
                    ilMax = -1
                Else
                    ' ilMax is the index of the last line, so it equals the number of record
                    ' lines: the header plus three records gives 3, which is logged as the
                    ' mismatch count.
                    ilMax = UBound(str4)
                End If
                For cntr1 = LBound(str4) To ilMax
                    str41 = Split(str4(cntr1), "|")
                    If str4(cntr1) = "" Then
                        ilMax2 = -1
                    Else
                        ilMax2 = UBound(str41)
                    End If
                    ' Each line is written as a string array split on "|", the same way the list
                    ' itself is read with FileGet.
                    FilePut(Filenum, str41)
                Next
                FileClose(Filenum)
                cntr = 0
                If folderflag = False Then
                    SpecialErrorMsgLog("CRC mismatch", "MatchCRC-4", "BatchNo=" & batchno & ", Path=Ref Path, Mismatch count=" & ilMax, Nothing, True, True, False, False, -1)
                Else
                    SpecialErrorMsgLog("CRC mismatch", "MatchCRC-5", "BatchNo=" & batchno & ", Path=App Path, Mismatch count=" & ilMax, Nothing, True, True, False, False, -1)
                End If
            End If
        End If

        ' Archiving CRC.txt is what makes the early exit at the top apply to later calls for this
        ' batch.
        If fso.FileExists(curdir1 & "\miscdb\CRC.txt") Then
            If fso.FileExists(curdir1 & "\Update\UpdateLog\" & batchno & "_CRC.txt") Then
                DeleteFileNew(curdir1 & "\Update\UpdateLog\" & batchno & "_CRC.txt", "MatchCRC", "")
            End If
            MoveFileNew(curdir1 & "\miscdb\CRC.txt", curdir1 & "\Update\UpdateLog\" & batchno & "_CRC.txt", "MatchCRC")
        End If
        If RefOnly = True Then
            ' MatchRefCRC.txt is removed only for Ref-only calls, both here and on the
            ' batch-mismatch exit.
            If fso.FileExists(curdir1 & "\Ref\MatchRefCRC.txt") Then
                DeleteFileNew(curdir1 & "\Ref\MatchRefCRC.txt", "MatchCRC", "")
            End If
        End If

        msglog("MatchCRC End time: " & Format(Now, "dd-MMM-yyyy hh:mm:ss tt") & Space(10) & "MatchCRC", False, True)
        fso = Nothing
        Exit Function
L0:
        MatchCRC = False
        msglog(Err.Description & Space(10) & "MatchCRC", False, True)
        ' cntr holds the number of any file still open, so only that file is closed here.
        If cntr Then FileClose(cntr)
        SpecialErrorMsgLog("CRC mismatch", "MatchCRC-5", "Error in CRC matching: BatchNo=" & batchno & ", Path=" & path & ", RefOnly=" & IIf(RefOnly, "True", "False"), Nothing, True, True, False, False, -1)
    End Function

    ''' <summary>
    ''' Returns True only when the first line of NSISRplc.txt contains the given path with curdir1
    ''' removed, ignoring case; it returns False if the file is missing or an error occurs. For
    ''' example, with curdir1 "C:\App", the path "C:\App\Ref\bin\x.dll.ref" is searched as
    ''' "\Ref\bin\x.dll.ref".
    ''' </summary>
    Public Function CheckNSISRplc_log(ByVal filePath As String) As Boolean
        On Error GoTo L0
        Dim fso As Scripting.FileSystemObject
        Dim NSISRFileNo, NSISRCntr As Integer
        Dim NSISRplc_str, NSISRFilePath As String
        NSISRplc_str = ""
        NSISRFilePath = curdir1 & "\NSISRplc.txt"

        fso = New Scripting.FileSystemObject
        If fso.FileExists(NSISRFilePath) = True Then
            NSISRFileNo = FreeFile
            FileOpen(NSISRFileNo, NSISRFilePath, OpenMode.Input, , OpenShare.Shared)
            NSISRCntr = NSISRFileNo
            If EOF(NSISRFileNo) = False Then
                ' Only the first line of the file is read, so entries on any later line are never
                ' matched.
                NSISRplc_str = LineInput(NSISRFileNo)
            End If
            ' Both the removal of curdir1 and the search use text comparison, so case is ignored.
            If InStr(1, NSISRplc_str, Replace(filePath, curdir1, "", 1, -1, CompareMethod.Text), CompareMethod.Text) > 0 Then
                CheckNSISRplc_log = True
            End If
            FileClose(NSISRFileNo)
        Else
            CheckNSISRplc_log = False
        End If
        NSISRCntr = 0
        fso = Nothing
        Exit Function
L0:
        msglog(Err.Description & Space(10) & "CheckNSISRplc_log", False, True)
        If NSISRCntr Then FileClose(NSISRCntr)
    End Function

    ''' <summary>
    ''' Expands a list such as "1,3-5" into single indices and removes those columns from the grid.
    ''' </summary>
    Public Sub deletecolsfromgrid(ByVal msfg As AxwingridCAERPV1.Axwingrid, ByVal cols_str As String)
        On Error GoTo L0
        Dim str() As String
        Dim ilmax, i As Int32
        Dim temp_str As String
        Dim a, b, k As Int32
        temp_str = ""
        If Trim(cols_str) <> "" Then
            str = Split(cols_str, ",")
            If cols_str = "" Then
                ilmax = -1
            Else
                ilmax = UBound(str)
            End If
            For i = LBound(str) To ilmax
                If InStr(1, str(i), "-") > 0 Then
                    ' A range takes its start from the text before the first dash and its end from
                    ' the text after the last dash; non-numeric parts raise an error, which is
                    ' logged.
                    a = Mid(str(i), 1, InStr(1, str(i), "-") - 1)
                    b = Mid(str(i), InStrRev(str(i), "-") + 1)
                    For k = a To b
                        ' Each index gets a leading comma, so "1,3-5" becomes ",1,3,4,5" and the
                        ' first split element is empty, which the Trim test skips.
                        temp_str = temp_str & "," & k
                    Next
                Else
                    temp_str = temp_str & "," & str(i)
                End If
            Next
            str = Split(temp_str, ",")
            If temp_str = "" Then
                ilmax = -1
            Else
                ilmax = UBound(str)
            End If
            ' Working backwards means that, for an ascending list, removing a higher column does
            ' not shift the indices of lower ones still to be removed.
            For i = ilmax To LBound(str) Step -1
                If Trim(str(i)) <> "" Then
                    ' A column is deleted by moving it to the last position and then shrinking
                    ' Cols by one.
                    msfg.set_ColPosition(CInt(str(i)), msfg.Cols - 1)
                    msfg.Cols = msfg.Cols - 1
                End If
            Next
        End If
        str = Nothing
        Exit Sub
L0:
        msglog(Err.Description & Space(10) & "deletecolsfromgrid", False, True)
    End Sub

    ''' <summary>
    ''' Inserts new columns at the listed indices, expanding ranges the same way as
    ''' deletecolsfromgrid, then optionally pads the grid up to TotalCols columns.
    ''' </summary>
    Public Sub insertcolstogrid(ByVal msfg As AxwingridCAERPV1.Axwingrid, ByVal cols_str As String, Optional ByVal TotalCols As Int32 = -1)
        On Error GoTo L0
        Dim str() As String
        Dim ilmax, i As Int32
        Dim temp_str As String
        Dim a, b, k As Int32
        temp_str = ""
        If Trim(cols_str) <> "" Then
            str = Split(cols_str, ",")
            If cols_str = "" Then
                ilmax = -1
            Else
                ilmax = UBound(str)
            End If
            For i = LBound(str) To ilmax
                If InStr(1, str(i), "-") > 0 Then
                    a = Mid(str(i), 1, InStr(1, str(i), "-") - 1)
                    b = Mid(str(i), InStrRev(str(i), "-") + 1)
                    For k = a To b
                        temp_str = temp_str & "," & k
                    Next
                Else
                    temp_str = temp_str & "," & str(i)
                End If
            Next
            str = Split(temp_str, ",")
            If temp_str = "" Then
                ilmax = -1
            Else
                ilmax = UBound(str)
            End If
            ' Indices are handled in list order, so with an ascending list each new column is
            ' already at its final index when the next one is placed.
            For i = LBound(str) To ilmax
                If Trim(str(i)) <> "" Then
                    ' A column is inserted by appending one at the end and moving it to the
                    ' requested index.
                    msfg.Cols = msfg.Cols + 1
                    msfg.set_ColPosition(msfg.Cols - 1, CInt(str(i)))
                End If
            Next
            If TotalCols <> -1 Then
                ' Padding only adds columns; a grid already at or beyond TotalCols is left as it
                ' is.
                While msfg.Cols < TotalCols
                    msfg.Cols = msfg.Cols + 1
                End While
            End If
        End If
        str = Nothing
        On Error GoTo 0
        Exit Sub
L0:
        msglog(Err.Description & Space(10) & "insertcolstogrid", False, True)
    End Sub

    Public Sub closebefore_exit(ByRef rsvmc As Recordset, ByRef rstsecondary As Recordset)
        On Error GoTo L0
        rsvmc = Nothing
        ' Only an open secondary recordset is closed before its reference is released; rsvmc is
        ' released without a Close call.
        If rstsecondary.State = ObjectStateEnum.adStateOpen Then rstsecondary.Close()
        rstsecondary = Nothing
        ' versionopenflag is shared module state and is cleared here on every path that doesn't
        ' hit an error.
        versionopenflag = False
        Exit Sub
L0:
        msglog(Err.Description & Space(10) & "closebefore_exit", False, True)
    End Sub

End Module
