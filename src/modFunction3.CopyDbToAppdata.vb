' Builds a command-line parameter string for a browser-driven online task, and keeps a per-user
' working copy of database files in a local application-data folder.
' Checkwhthr_CopyDBmainToAppdata is the entry point for the copy: it reads a per-PC, per-user
' pointer file that names the local folder, then refreshes that folder, tops up missing files, or
' calls createfolderIn_appdata to make a new randomly named folder and rewrite the pointer. Each
' route ends in CopyDbMainToLocalAppdata, which copies main and others databases for three
' consecutive year codes plus others.mdb and BatchNum.txt, using CopyMDBToLocalPath in overwrite
' mode. The module-level LocalAppdataFolderPath is shared state: it must be set before any copy
' runs, and every copy writes into it. Failures are caught and appended as pipe-separated entries
' to the caller's errstr instead of propagating.
Partial Module modFunction3

    ''' <summary>
    ''' Appends one ChromeCmdlineformat fragment per field and hands the whole string, with the task
    ''' name, to LoginToIT_Chrom. The data folder path always goes first. A runtime error skips the
    ''' launch and is only logged, so the caller gets no signal.
    ''' </summary>
    Public Sub udin_online_feature(task As String)
        On Error GoTo ErrHandler
        Dim cmdchrome_parameterstr As String = ""
        cmdchrome_parameterstr = cmdchrome_parameterstr & ChromeCmdlineformat(data_folder_path, "DATA_FOLDER_PATH", "")

        If GST_Software <> 1 Then
            ' The formula is evaluated against the grid frmmain.msfg1. As written, it tests
            ' whether the value's length is 5 and, if so, concatenates 0 in front of it; otherwise
            ' it passes the value unchanged.
            cmdchrome_parameterstr = cmdchrome_parameterstr & ChromeCmdlineformat(get_result_from_formula(frmmain.msfg1, "[IF([GETSTR(LEN,[3CDVAL(@4.01.05.25.00.00IN2)])]=5)?[CONCATSTR(0,[3CDVAL(@4.01.05.25.00.00IN2)])]:[3CDVAL(@4.01.05.25.00.00IN2)]]"), "CA_MEMNO", "")
            ' Only this task adds the report fields. Any other task sends just the folder path and
            ' membership number.
            If task = "UDIN_GENERATE_3CD" Then
                ' Each field's formula text is looked up by a named global constant and then
                ' evaluated against the same grid. Changing a field therefore means changing the
                ' constant, not this code.
                cmdchrome_parameterstr = cmdchrome_parameterstr & ChromeCmdlineformat(get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GC_UDIN_3CD_SECTION", "")), "UDIN_3CD_SECTION", "")
                cmdchrome_parameterstr = cmdchrome_parameterstr & ChromeCmdlineformat(get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GC_UDIN_3CD_DATEOFREPORT", "")), "UDIN_3CD_DATEOFREPORT", "")
                cmdchrome_parameterstr = cmdchrome_parameterstr & ChromeCmdlineformat(get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GC_UDIN_3CD_TURNOVER", "")), "UDIN_3CD_TURNOVER", "")
                cmdchrome_parameterstr = cmdchrome_parameterstr & ChromeCmdlineformat(AssYear, "UDIN_3CD_ASSTYEAR", "")
                cmdchrome_parameterstr = cmdchrome_parameterstr & ChromeCmdlineformat(get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GC_UDIN_3CD_NETPROFIT", "")), "UDIN_3CD_NETPROFIT", "")
                cmdchrome_parameterstr = cmdchrome_parameterstr & ChromeCmdlineformat(get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GC_UDIN_3CD_FRN", "")), "UDIN_3CD_FRN", "")
                ' Removes every space and uppercases the text box value, so "ab cd 1" is sent as
                ' "ABCD1".
                cmdchrome_parameterstr = cmdchrome_parameterstr & ChromeCmdlineformat(UCase(Replace(frmmain.txtname(6).Text, " ", "")), "UDIN_3CD_ASSESSEE_PAN", "")
                ' Mid(AssYear, 8, 2) takes the two characters from position 8. For a
                ' nine-character "YYYY-YYYY" label, those are the last two digits of the second
                ' year, joined to ay_First_part with a dash.
                cmdchrome_parameterstr = cmdchrome_parameterstr & ChromeCmdlineformat(ay_First_part & "-" & Mid(AssYear, 8, 2), "UDIN_3CD_ASSTYEAR_LIST_NEW", "")
            End If
        Else
            ' The GST product takes the membership number from a configured formula instead of the
            ' fixed one above.
            cmdchrome_parameterstr = cmdchrome_parameterstr & ChromeCmdlineformat(get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GC_GST_CA_MEMNO", "")), "CA_MEMNO", "")
        End If

        LoginToIT_Chrom(task, cmdchrome_parameterstr, True, False, "", False, "", False)

        cmdchrome_parameterstr = ""
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(TokenStatistics) & "udin_online_feature", False, True)

    End Sub

    'function Checkwhthr_CopyDBmainToAppdata created on 20 Jan 2022 to
    'copy dbmain mdb files to local appdata folder
    Public Function Checkwhthr_CopyDBmainToAppdata(ByRef errstr As String) As Boolean
        On Error GoTo ErrHandler
        Checkwhthr_CopyDBmainToAppdata = False
        Dim CurUserAPPpath1 As String
        Dim randomaccesstxtpath As String = ""
        Dim FsoObj1 As New Scripting.FileSystemObject
        Dim folderObj As Object
        Dim filesObj As Object
        Dim fileObj As Object
        Dim fn As Integer = 0
        Dim fn1 As Integer = 0
        ' Cuts everything from the last "_#", so "D:\Apps\abc_#3" becomes "D:\Apps\abc". Every
        ' suffixed variant then uses the same pointer file and recopy marker.
        If InStrRev(CurUserAPPpath, "_#") > 0 Then
            CurUserAPPpath1 = Mid(CurUserAPPpath, 1, InStrRev(CurUserAPPpath, "_#") - 1)
        Else
            CurUserAPPpath1 = CurUserAPPpath
        End If

        ' Names the pointer file from the machine name and the user name, so each PC/user pair
        ' gets its own local folder.
        randomaccesstxtpath = CurUserAPPpath1 & "\" & pcname() & "_" & PC_UserName & ".txt"

        If FsoObj1.FileExists(randomaccesstxtpath) Then
            fn = FreeFile()
            FileOpen(fn, randomaccesstxtpath, OpenMode.Input, OpenAccess.Default, OpenShare.Shared)
            ' fn1 mirrors the open handle so the error handler can close it. It is reset to 0
            ' right after a normal close.
            fn1 = fn
            ' Only the first line is read. An empty file leaves the previous value in place, and
            ' the check below still tests that value.
            If Not EOF(fn) Then
                LocalAppdataFolderPath = LineInput(fn)
            End If

            FileClose(fn)
            fn1 = 0
            LocalAppdataFolderPath = Trim(LocalAppdataFolderPath)
            ' The folder must exist and the path must be non-empty. Otherwise a fresh folder is
            ' created and the pointer rewritten.
            If FsoObj1.FolderExists(LocalAppdataFolderPath) And LocalAppdataFolderPath <> "" Then

                'if recopydbmain.txt present then recopy dbmain mdb files
                Dim batchnum1 As String
                GetBatchNumNExeNumFromFile(LocalAppdataFolderPath & "\BatchNum.txt", batchnum1, "", "", "")
                ' A full refresh happens when the local BatchNum.txt differs from batchno, or when
                ' the recopy marker exists in the base folder.
                If batchnum1 <> batchno Or FsoObj1.FileExists(CurUserAPPpath1 & "\recopydbmain.txt") Then
                    'checking whether same user other copy already running
                    'if any other same user copy is running then do not recopy the mdbmain
                    'the original copy of db will also be used by other copy running.
                    'other copy will be default run with parameter /firsttime
                    'copyDbMainToLocalAppdata orginal copy will be copied fresh
                    '  and recopydbmain file will be deleted and second copy original copy will be copied from appdata
                    If Not AppRunninginAnyClientPC(CurUserAPPpath, True, True) Then
                        ' Deletes every file in the local folder before the overwrite copy, so
                        ' files from an older set do not remain. Subfolders are not touched.
                        folderObj = FsoObj1.GetFolder(LocalAppdataFolderPath)
                        filesObj = folderObj.Files
                        For Each fileObj In filesObj
                            DeleteFileNew(FsoObj1.BuildPath(LocalAppdataFolderPath, fileObj.Name), "Frmmain_Load", "")
                        Next
                        If CopyDbMainToLocalAppdata(True, errstr) Then
                            ' The marker is deleted only after a successful full copy, so a failed
                            ' refresh is tried again on the next run.
                            DeleteFileNew(CurUserAPPpath1 & "\recopydbmain.txt", "Checkwhthr_CopyDBmainToAppdata", "")
                            Checkwhthr_CopyDBmainToAppdata = True
                        End If
                    Else

                        ' In this case nothing is copied, the function stays False and no
                        ' timestamp is written.
                        SpecialErrorMsgLog("Same user other copy is running, So original dbmain mdb is used",
                                           "Checkwhthr_CopyDBmainToAppdata",
                                           "CurUserAPPpath:" + CurUserAPPpath,
                                           Nothing, True, True, False, False, -1)
                    End If

                Else
                    ' Without overwrite, only files missing locally are copied, so an existing
                    ' folder is kept as is.
                    If CopyDbMainToLocalAppdata(False, errstr) Then
                        Checkwhthr_CopyDBmainToAppdata = True
                    End If
                End If
            Else

                ' Cleared because createfolderIn_appdata sets the new path. The old pointer file
                ' is then deleted and rewritten with that path.
                LocalAppdataFolderPath = ""
                If createfolderIn_appdata(errstr) Then
                    DeleteFileNew(randomaccesstxtpath, "Checkwhthr_CopyDBmainToAppdata", "")
                    With FsoObj1.CreateTextFile(randomaccesstxtpath, True, False)
                        .Write(LocalAppdataFolderPath)
                        .Close()
                    End With
                    Checkwhthr_CopyDBmainToAppdata = True
                End If

            End If

        Else
            ' No pointer file yet means first use for this PC/user, so a folder is created and
            ' recorded.
            If createfolderIn_appdata(errstr) Then
                With FsoObj1.CreateTextFile(randomaccesstxtpath, True, False)
                    .Write(LocalAppdataFolderPath)
                    .Close()
                End With
                Checkwhthr_CopyDBmainToAppdata = True
            End If
        End If

        If Checkwhthr_CopyDBmainToAppdata = True Then
            ' Written only on success. It records the current time on a 12-hour clock with an
            ' AM/PM marker.
            With FsoObj1.CreateTextFile(LocalAppdataFolderPath & "\randomaccessdate.txt", True, False)
                .Write(Format(Now, "dd-MMM-yyyy hh:mm:ss tt"))
                .Close()
            End With
        End If
        FsoObj1 = Nothing
        Exit Function
ErrHandler:
        Checkwhthr_CopyDBmainToAppdata = False
        FsoObj1 = Nothing
        errstr = errstr & "|" & "Checkwhthr_CopyDBmainToAppdata:" & Err.Description
        msglog(Err.Description & Space(TokenStatistics) & "Checkwhthr_CopyDBmainToLocal", False, True)
        ' Closes the pointer file if the error happened while it was open.
        If fn1 <> 0 Then FileClose(fn1)
    End Function


    ''' <summary>
    ''' Returns True only if a new folder was created and the full copy into it succeeded.
    ''' LocalAppdataFolderPath is set as soon as the folder exists, even if the copy then fails.
    ''' </summary>
    Public Function createfolderIn_appdata(ByRef errstr As String) As Boolean
        On Error GoTo ErrHandler
        Dim appdata_path As String
        Dim result1 As Boolean
        Dim randomstr As String
        Dim newfoldername As String
        Dim i1 As Integer
        appdata_path = (Trim(fGetSpecialFolder(26, frmmain))) ' Application Data

        If InStrRev(appdata_path, "\AppData\", -1, CompareMethod.Text) > 0 Then
            appdata_path = Mid(appdata_path, 1, InStrRev(appdata_path, "\AppData", -1, CompareMethod.Text) + Len("\AppData") - 1)
        ElseIf InStrRev(appdata_path, "\Application Data\", -1, CompareMethod.Text) > 0 Then
            appdata_path = Mid(appdata_path, 1, InStrRev(appdata_path, "\Application Data", -1, CompareMethod.Text) + Len("\Application Data") - 1)
        End If
        appdata_path = appdata_path & "\Local"
        Dim FsoObj1 As New Scripting.FileSystemObject
        ' If that Local folder is missing, folder 40 is used exactly as returned, with no "\Local"
        ' added.
        If Not FsoObj1.FolderExists(appdata_path) Then
            appdata_path = Trim(fGetSpecialFolder(40, frmmain))
            If FsoObj1.FolderExists(appdata_path) Then
                result1 = True
            End If
        Else
            result1 = True
        End If

        If result1 Then
            If FsoObj1.FolderExists(appdata_path) Then
                appdata_path = appdata_path & "\Welrezo"
                If Not FsoObj1.FolderExists(appdata_path) Then
                    FsoObj1.CreateFolder(appdata_path)
                End If
                ' Makes up to 101 attempts (i1 from 0 to 100) to find an unused key_gen name. If
                ' every candidate already exists, the function returns False with no text added to
                ' errstr.
                Do While i1 <= 100
                    randomstr = ""
                    newfoldername = key_gen(randomstr)
                    If Not FsoObj1.FolderExists(appdata_path & "\" & newfoldername) Then
                        FsoObj1.CreateFolder(appdata_path & "\" & newfoldername)
                        LocalAppdataFolderPath = appdata_path & "\" & newfoldername
                        If CopyDbMainToLocalAppdata(True, errstr) Then
                            createfolderIn_appdata = True
                        End If

                        ' Leaves after the first folder is created, whether or not the copy
                        ' succeeded. That folder stays, and a later call makes another.
                        Exit Do
                    End If

                    i1 = i1 + 1
                Loop
            End If

        End If
        FsoObj1 = Nothing
        Exit Function
ErrHandler:
        createfolderIn_appdata = False
        FsoObj1 = Nothing
        errstr = errstr & "|" & "createfolderIn_appdata:" & Err.Description & ", appdata_path:" & appdata_path &
            ", LocalAppdataFolderPath:" & LocalAppdataFolderPath
        msglog(Err.Description & Space(TokenStatistics) & "createfolderIn_appdata", False, True)
    End Function

    ''' <summary>
    ''' With OverWrite True, copies the full set unconditionally. With False, copies only files
    ''' absent locally. Either way it stops at the first failed copy and returns True only if every
    ''' needed copy succeeded.
    ''' </summary>
    Public Function CopyDbMainToLocalAppdata(Optional OverWrite As Boolean = False, Optional ByRef errstr As String = "") As Boolean
        On Error GoTo ErrHandler
        Dim ayvalstr As String
        Dim toayvalstr As String
        Dim curayvalstr As String
        ' 18-may-2022
        toayvalstr = "2024-2025"
        ' Both labels are fixed to the same value, so the branches below take their equal-label
        ' path.
        curayvalstr = "2024-2025"

        Dim fsoObj As New Scripting.FileSystemObject
        If OverWrite = True Then
            ' The first four characters are the start year that CopyMDBToLocalPath turns into a
            ' file code.
            ayvalstr = Mid(curayvalstr, 1, 4)
            If Not CopyMDBToLocalPath(ayvalstr, 1, errstr) Then Exit Function
            If Not CopyMDBToLocalPath(ayvalstr, 2, errstr) Then Exit Function

            ' When the labels differ, the second set uses the to-label's own start year; when they
            ' are equal, it uses one year earlier. With "1234-1235", the three sets are 1234, 1233
            ' and 1232, which give file codes 3435, 3334 and 3233.
            If toayvalstr <> curayvalstr Then
                ' Val returns a number, which is converted to text when stored in the String.
                ayvalstr = Val(Mid(toayvalstr, 1, 4)) '- 1 - assyear mean copy 3 year (2019-20 if todate is in 2019-20)
            Else
                ayvalstr = Val(Mid(toayvalstr, 1, 4)) - 1
            End If
            '-------------------------------------------------------------------------
            If Not CopyMDBToLocalPath(ayvalstr, 1, errstr) Then Exit Function
            If Not CopyMDBToLocalPath(ayvalstr, 2, errstr) Then Exit Function

            ayvalstr = Val(Mid(toayvalstr, 1, 4)) - 2

            If Not CopyMDBToLocalPath(ayvalstr, 1, errstr) Then Exit Function
            If Not CopyMDBToLocalPath(ayvalstr, 2, errstr) Then Exit Function

            ' others.mdb and BatchNum.txt come from miscdb, not dbmain. BatchNum.txt is copied
            ' last, so after a partial failure the local folder has no new batch number.
            If Not CopyFileNew(curdir1 & "\miscdb\others.mdb", LocalAppdataFolderPath & "\others.mdb", True, "CopyDbMainToLocalAppdata", 5) Then
                errstr = errstr & "|" & "CopyDbMainToLocalAppdata1:Copy to " & LocalAppdataFolderPath & "\others.mdb failed"
                Exit Function
            End If
            If Not CopyFileNew(curdir1 & "\miscdb\BatchNum.txt", LocalAppdataFolderPath & "\BatchNum.txt", True, "CopyDbMainToLocalAppdata", 5) Then
                errstr = errstr & "|" & "CopyDbMainToLocalAppdata2:Copy to " & LocalAppdataFolderPath & "\BatchNum.txt failed"
                Exit Function
            End If
            '------------------------------

        Else
            ' Builds the file code straight from the label: characters 3–4 plus everything from
            ' position 8. "1234-1235" gives "3435", the same code CopyMDBToLocalPath makes from
            ' 1234.
            ayvalstr = Mid(curayvalstr, 3, 2) & Mid(curayvalstr, 8)
            ' Existing local files are kept even if outdated. Only a batch change or the marker,
            ' through the overwrite path, replaces them.
            If Not fsoObj.FileExists(LocalAppdataFolderPath & "\main" & ayvalstr & ".mdb") Then
                If Not CopyFileNew(curdir1 & "\dbmain\main" & ayvalstr & ".mdb", LocalAppdataFolderPath & "\main" & ayvalstr & ".mdb", True, "CopyDbMainToLocalAppdata", 5) Then
                    errstr = errstr & "|" & "CopyDbMainToLocalAppdata3:Copy to " & LocalAppdataFolderPath & "\main" & ayvalstr & ".mdb failed"
                    Exit Function
                End If
            End If
            If Not fsoObj.FileExists(LocalAppdataFolderPath & "\others_" & ayvalstr & ".mdb") Then
                If Not CopyFileNew(curdir1 & "\dbmain\others_" & ayvalstr & ".mdb", LocalAppdataFolderPath & "\others_" & ayvalstr & ".mdb", True, "CopyDbMainToLocalAppdata", 5) Then
                    errstr = errstr & "|" & "CopyDbMainToLocalAppdata4:Copy to " & LocalAppdataFolderPath & "\others_" & ayvalstr & ".mdb failed"
                    Exit Function
                End If

            End If
            If toayvalstr <> curayvalstr Then
                ayvalstr = Val(Mid(toayvalstr, 3, 2)) & Val(Mid(toayvalstr, 8))
            Else
                ' Arithmetic binds before &, so each half is decremented before joining.
                ' "1234-1235" gives "33" & "34" = "3334".
                ayvalstr = Val(Mid(toayvalstr, 3, 2)) - 1 & Val(Mid(toayvalstr, 8)) - 1
            End If

            If Not fsoObj.FileExists(LocalAppdataFolderPath & "\main" & ayvalstr & ".mdb") Then
                If Not CopyFileNew(curdir1 & "\dbmain\main" & ayvalstr & ".mdb", LocalAppdataFolderPath & "\main" & ayvalstr & ".mdb", True, "CopyDbMainToLocalAppdata", 5) Then
                    errstr = errstr & "|" & "CopyDbMainToLocalAppdata5:Copy to " & LocalAppdataFolderPath & "\main" & ayvalstr & ".mdb failed"
                    Exit Function
                End If
            End If
            If Not fsoObj.FileExists(LocalAppdataFolderPath & "\others_" & ayvalstr & ".mdb") Then
                If Not CopyFileNew(curdir1 & "\dbmain\others_" & ayvalstr & ".mdb", LocalAppdataFolderPath & "\others_" & ayvalstr & ".mdb", True, "CopyDbMainToLocalAppdata", 5) Then

                    errstr = errstr & "|" & "CopyDbMainToLocalAppdata6:Copy to " & LocalAppdataFolderPath & "\others_" & ayvalstr & ".mdb failed"
                    Exit Function
                End If
            End If

            ' Goes two years back from the to-label. "1234-1235" gives "3233".
            ayvalstr = Val(Mid(toayvalstr, 3, 2)) - 2 & Val(Mid(toayvalstr, 8)) - 2
            If Not fsoObj.FileExists(LocalAppdataFolderPath & "\main" & ayvalstr & ".mdb") Then
                If Not CopyFileNew(curdir1 & "\dbmain\main" & ayvalstr & ".mdb", LocalAppdataFolderPath & "\main" & ayvalstr & ".mdb", True, "CopyDbMainToLocalAppdata", 5) Then
                    errstr = errstr & "|" & "CopyDbMainToLocalAppdata7:Copy to " & LocalAppdataFolderPath & "\main" & ayvalstr & ".mdb failed"
                    Exit Function
                End If
            End If
            If Not fsoObj.FileExists(LocalAppdataFolderPath & "\others_" & ayvalstr & ".mdb") Then
                If Not CopyFileNew(curdir1 & "\dbmain\others_" & ayvalstr & ".mdb", LocalAppdataFolderPath & "\others_" & ayvalstr & ".mdb", True, "CopyDbMainToLocalAppdata", 5) Then
                    errstr = errstr & "|" & "CopyDbMainToLocalAppdata8:Copy to " & LocalAppdataFolderPath & "\others_" & ayvalstr & ".mdb failed"
                    Exit Function
                End If
            End If
            ' Like the databases above, others.mdb and BatchNum.txt are copied only when missing.
            If Not fsoObj.FileExists(LocalAppdataFolderPath & "\others.mdb") Then
                If Not CopyFileNew(curdir1 & "\miscdb\others.mdb", LocalAppdataFolderPath & "\others.mdb", True, "CopyDbMainToLocalAppdata", 5) Then
                    errstr = errstr & "|" & "CopyDbMainToLocalAppdata9:Copy to " & LocalAppdataFolderPath & "\others.mdb failed"
                    Exit Function
                End If
            End If
            If Not fsoObj.FileExists(LocalAppdataFolderPath & "\BatchNum.txt") Then
                If Not CopyFileNew(curdir1 & "\miscdb\BatchNum.txt", LocalAppdataFolderPath & "\BatchNum.txt", True, "CopyDbMainToLocalAppdata", 5) Then
                    errstr = errstr & "|" & "CopyDbMainToLocalAppdata10:Copy to " & LocalAppdataFolderPath & "\BatchNum.txt failed"
                    Exit Function
                End If
            End If

        End If
        CopyDbMainToLocalAppdata = True
        fsoObj = Nothing
        Exit Function
ErrHandler:
        CopyDbMainToLocalAppdata = False
        errstr = errstr & "|" & "CopyDbMainToLocalAppdata:" & Err.Description
        msglog(Err.Description & Space(TokenStatistics) & "CopyDbMainToLocalTempPath", False, True)
    End Function

    'ay file should be in the format of mainyymm.mdb & others_yymm.mdb
    'where ayvalstr should be in 1920 format for 2019-20
    'serverPath where this ayfile is residing on the server. like if com cec
    'folder is on server then it will  be curdir3 or if comn cec on client
    'computer then it will be curdir1
    'LocalPath where to copy the ay file set it to curdir2
    'if overwrite=true then it will copy even if  file is available on the same path

    Public Function CopyMDBToLocalPath(AYstr As String, MainOrOthers As Byte, Optional ByRef errstr As String = "") As Boolean

        On Error GoTo ErrHandler

        ' Starts True and flips to False on any failed copy. MainOrOthers 1 copies main, 2 copies
        ' others and 3 copies both; any other value copies nothing and returns True. With 3, a
        ' failed main copy does not stop the others copy.
        CopyMDBToLocalPath = True
        Dim ayvalstr As String
        ' AYstr + 1 converts the text to a number. For "1234", that gives 1235, whose characters
        ' 3–4 are "35", so the code is "34" & "35" = "3435".
        ayvalstr = Mid(AYstr, 3, 2) & Mid(Val(AYstr + 1), 3, 2)
        If MainOrOthers = 1 Or MainOrOthers = 3 Then
            If Not CopyFileNew(curdir1 & "\dbmain\main" & ayvalstr & ".mdb", LocalAppdataFolderPath & "\main" & ayvalstr & ".mdb", True, "CopyMDBToLocalPath1", 5) Then
                CopyMDBToLocalPath = False
                errstr = errstr & "|" & "CopyMDBToLocalPath1:Copy to " & LocalAppdataFolderPath & "\main" & ayvalstr & ".mdb failed"
            End If
        End If

        If MainOrOthers = 2 Or MainOrOthers = 3 Then
            If Not CopyFileNew(curdir1 & "\dbmain\others_" & ayvalstr & ".mdb", LocalAppdataFolderPath & "\others_" & ayvalstr & ".mdb", True, "CopyMDBToLocalPath2", 5) Then
                CopyMDBToLocalPath = False
                errstr = errstr & "|" & "CopyMDBToLocalPath2:Copy to " & LocalAppdataFolderPath & "\others_" & ayvalstr & ".mdb failed"
            End If
        End If
        Exit Function
ErrHandler:
        CopyMDBToLocalPath = False
        errstr = errstr & "|" & "CopyMDBToLocalPath:" & Err.Description
        msglog(Err.Description & Space(TokenStatistics) & "CopyMDBToLocalPath", False, True)
    End Function

End Module
