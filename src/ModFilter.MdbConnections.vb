' Helpers for cutting a marked span out of a packed argument string, mapping month abbreviations,
' moving files with retries, and opening password-protected Jet 4.0 .mdb files through ADODB. Both
' connection openers work the same way: they try Open, then read the text of Err.Description to
' choose between an immediate retry, a timed retry, restoring the file from a copy, or giving up.
' Resume re-runs the failing statement, so each recovery loops back to the open. Locals such as
' CheckCounter, AvoidRecovery, sider and CheckCopyMdb limit those loops, and they last only for
' one call. Failures go to msglog or SpecialErrorMsgLog, and the fatal paths end the program
' through endProg.
Option Strict Off
Option Explicit On

Imports System.IO
Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports Scripting
Imports AxwingridCAERPV1.Axwingrid

Partial Module ModFilter

    ''' <summary>
    ''' Expects input shaped like "name(text,,start,,end,,col)". It peels fields off the right by
    ''' the last ",," each time, so text may itself contain ",,". It then searches text for start
    ''' from position col. Example "f(abc[def]ghi,,[,,],,0)": col 0 returns "def", the inner part
    ''' only. With col 1 it returns "[def]", markers included. If start or end is not found, it
    ''' returns "".
    ''' </summary>
    Function midstr(ByVal ipstr As String) As String
        Dim cnt As Integer
        Dim spc_str As String
        Dim start_str As String
        Dim col_no As Integer
        Dim spc1 As Integer
        Dim spc2 As Integer
        Dim myRet As String = ""
        Dim _check_f_c_rv As Boolean
        On Error GoTo Err_ 'Label
        ' Width of the ",," separator, used to step past it when reading each field.
        cnt = Len(",,")
        If ipstr = "" Then Return ""
        ' Keeps what follows the first "(" and then drops the last character, whatever that
        ' character is, meant to be the closing bracket.
        ipstr = Mid(ipstr, InStr(1, ipstr, "(") + 1)
        ipstr = Mid(ipstr, 1, Len(ipstr) - 1)
        ' Val turns a missing or non-numeric column into 0, which also takes the inner-span
        ' branch.
        col_no = Val(Trim(Mid(ipstr, InStrRev(ipstr, ",,") + cnt)))
        ' Column 0 selects the exclusive mode and is turned into 1, because InStr needs a start
        ' position of 1 or more.
        If col_no = 0 Then
            _check_f_c_rv = True
            col_no = 1
        End If
        ' Each cut drops the last field just read, so the reads go col, then end marker, then
        ' start marker, and what remains is the text.
        ipstr = Mid(ipstr, 1, InStrRev(ipstr, ",,") - 1)
        spc_str = Trim(Mid(ipstr, InStrRev(ipstr, ",,") + cnt))
        ipstr = Mid(ipstr, 1, InStrRev(ipstr, ",,") - 1)
        start_str = Trim(Mid(ipstr, InStrRev(ipstr, ",,") + cnt))
        ipstr = Mid(ipstr, 1, InStrRev(ipstr, ",,") - 1)
        spc1 = 0
        Dim _str As String
        _str = Trim(ipstr)
        ' The search is case-insensitive, and so is the later search for the end marker.
        spc1 = InStr(col_no, _str, start_str, CompareMethod.Text)
        If spc1 > 0 Then
            If _check_f_c_rv Then
                spc1 = spc1 + Len(start_str)
                ' The end marker is searched for only after the start marker, so a start and end
                ' that are equal (e.g. "|") still give the text between two bars.
                spc2 = InStr(spc1, _str, spc_str, CompareMethod.Text)
                If spc2 > 0 Then
                    spc2 = spc2 - spc1
                    Return Mid(_str, spc1, spc2)
                End If
            Else
                If InStr(spc1 + Len(start_str), _str, spc_str, CompareMethod.Text) > 0 Then
                    ' The length runs from the start of the start marker through the end of the
                    ' end marker. In the "[def]" example: 8 - 4 + 1 = 5.
                    spc2 = InStr(((spc1 + Len(start_str))), _str, spc_str, CompareMethod.Text) - spc1 + Len(spc_str)
                    Return Mid(_str, spc1, spc2)
                End If

            End If
        End If
        Return myRet
' Any runtime error is logged with the function name and gives "".
Err_: 'Label
        msglog(Err.Description & Space(10) & "midstr", False, True)
        Return myRet
    End Function

    ''' <summary>
    ''' mnth is ByRef and is uppercased in place, so the caller's variable changes. c = 1 gives the
    ''' full name, c = 2 the two-digit number, and any other c gives "". An unknown abbreviation
    ''' gives "" for both.
    ''' </summary>
    Function month_in_word(ByRef mnth As String, ByRef c As Byte) As String
        Dim _word As String, _ContNo As String = ""
        On Error GoTo Err_   'label
        _word = ""
        mnth = UCase(mnth)
        Select Case mnth
            Case "JAN"
                _word = "January"
                _ContNo = "01"

            Case "FEB"
                _word = "February"
                _ContNo = "02"

            Case "MAR"
                _word = "March"
                _ContNo = "03"

            Case "APR"
                _word = "April"
                _ContNo = "04"

            Case "MAY"
                _word = "May"
                _ContNo = "05"

            Case "JUN"
                _word = "June"
                _ContNo = "06"

            Case "JUL"
                _word = "July"
                _ContNo = "07"

            Case "AUG"
                _word = "August"
                _ContNo = "08"

            Case "SEP"
                _word = "September"
                _ContNo = "09"

            Case "OCT"
                _word = "October"
                _ContNo = "10"

            Case "NOV"
                _word = "November"
                _ContNo = "11"

            Case "DEC"
                _word = "December"
                _ContNo = "12"

        End Select
        ' _word and _ContNo stay "" when no Case matched, so the result then is "".
        If c = 1 Then
            Return _word
        ElseIf c = 2 Then
            Return _ContNo
        End If
        Return ""
Err_: 'label
        msglog(Err.Description & Space(10) & "month_in_word", False, True)
        Return ""
    End Function

    ''' <summary>
    ''' Exits straight away without using frm, so the error label is never reached.
    ''' </summary>
    Sub MonthlyTwiceProcess(ByRef frm As Object)
        On Error GoTo Err_    'label
        Exit Sub
Err_: 'label
        msglog(Err.Description & Space(10) & "MonthlyTwiceProcess", False, True)
        Exit Sub
    End Sub


    ''' <summary>
    ''' Returns True only once MoveFile succeeds; every failing path leaves the default False.
    ''' </summary>
    Function MoveFileNew(ByVal SourceFile As String, ByVal DestFilePath As String, ByVal Proc_name As String) As Boolean
        Dim errCount As Integer
        On Error GoTo Err_    'label
        Dim objfsomain As FileSystemObject
        objfsomain = New FileSystemObject
        objfsomain.MoveFile(SourceFile, DestFilePath)
        MoveFileNew = True
Quit_:  'label
        objfsomain = Nothing
        Exit Function
Err_: 'label
        ' Resume re-executes the statement that failed, usually MoveFile. With errCount starting
        ' at 0, that gives one try plus five retries 500 ms apart before this branch is skipped.
        If errCount < 5 Then
            errCount = errCount + 1
            msglog(Err.Description & Space(10) & "Called ProcName:" & Proc_name & ", errorCount:" & errCount & Space(10) & "MoveFileNew", False, True)
            Sleep(500)
            Resume  'Label
        End If
        ' Only the final failure logs the source and destination paths.
        msglog(Err.Description & Space(10) & "Called ProcName:" & Proc_name & "Src: " & SourceFile & "Dest: " & DestFilePath & "MoveFileNew", False, True)
        GoTo Quit_  'Label
    End Function


#Region ""

    ''' <summary>
    ''' Opens dbname with user "admin" and then loops on check_mdb_version, reopening when it sets
    ''' Reopen. Open errors go to the recovery handler below. RunOneTimeProc = -1 means
    ''' frmmain.one_time_process is not run after a reopen or a file restore. UseUserdataMDB chooses
    ''' the folder a missing or damaged file is restored from: 1 = dbmain, 2 = miscdb, 0 = the
    ''' reference copy of dbname itself.
    ''' </summary>
    Function OpenCon_ReadonlyMdb(ByRef DBCon As ADODB.Connection, ByRef dbname As String, ByVal AvoidRecovery As Boolean, ByVal Abort_OnError As Boolean, _
                                 Optional ByVal RunOneTimeProc As Integer = -1, Optional ByRef Avoid_spclErrLog As Boolean = False, Optional ByVal bAvoidCopyFromRef As Boolean = False, Optional ByVal UseUserdataMDB As Byte = 0) As Boolean
        Dim CheckCounter As Integer, CheckCopyMdb As Boolean
        Dim DBNameCaption As String
        Dim Reopen As Boolean
        Dim Reopened As Boolean
        Dim sider As Byte
        Dim _AvoidRecovery As Boolean
        ' sider and CheckCopyMdb record that a first, cheaper restore was already tried, so a
        ' second error moves to a fuller restore.
        Dim fsomain As New FileSystemObject, log_str As String = ""
        Dim _err_no As Integer
        On Error GoTo Err_    'label

        ' An error here or at the reopen below jumps to Err_, and Resume there repeats this Open.
        DBCon.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source= " & dbname & ";Jet oledb:database password =" & db_password & ";", "admin")
        _AvoidRecovery = AvoidRecovery

        ' check_mdb_version fills Reopen, _err_no and log_str. The loop repeats until it returns
        ' True or the error limit below is hit.
        Do Until check_mdb_version(DBCon, dbname, Reopen, UseUserdataMDB, _err_no, log_str) = True
            If Reopen Then
                ' A reopen puts back the caller's AvoidRecovery, which an earlier restore may have
                ' set to True.
                AvoidRecovery = _AvoidRecovery
                DBCon.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source= " & dbname & ";Jet oledb:database password =" & db_password & ";", "admin")
                Reopened = True
            End If
            ' And binds tighter than Or, so the limit is _err_no >= 3 when UseUserdataMDB > 0 and
            ' >= 2 when it is 0. The limit is checked only on passes that did not ask to reopen.
            If Reopen = False And (UseUserdataMDB > 0 And _err_no >= 3 Or UseUserdataMDB = 0 And _err_no >= 2) Then
                If Not Avoid_spclErrLog Then
                    SpecialErrorMsgLog("mdb_version Mismatch", "OpenCon_ReadonlyMdb", "DBName = " & dbname & ", AvoidRecovery = " & AvoidRecovery & ", Abort_OnError = " _
                                   & Abort_OnError & ", bAvoidCopyFromRef=" & bAvoidCopyFromRef & ",UseUserdataMDB=" & UseUserdataMDB & ",reopen=" & Reopen & ",log_str=" & log_str, Nothing, True, True, False, False, -1)
                End If
                If Abort_OnError Then
                    MsgWelrezo("40", "", "", "")
                    endProg("OpenCon_ReadonlyMdb mdb_version problem", False, False)
                End If
                Return False
            End If
            Reopen = False
        Loop

        ' The one-time process runs only when the version check forced a reopen.
        If Reopened And RunOneTimeProc <> -1 Then
            frmmain.one_time_process(0, RunOneTimeProc, dbname, "")
        End If
        Return True
' Falling out of this handler without Resume or endProg returns False.
Err_: 'label
        DBNameCaption = Err.Description
        ' Missing-file, conflicting-update and unrecognized-format errors count as a damaged or
        ' absent file, and restoring it from a copy is tried. The error is logged on every pass,
        ' including passes that then recover.
        If InStr(1, DBNameCaption, "Could not find file", CompareMethod.Text) > 0 Or InStr(1, DBNameCaption, "The Microsoft Jet database engine stopped the process because you and another user are attempting to change the same data at the same time.", CompareMethod.Text) > 0 Or InStr(1, DBNameCaption, "Unrecognized database format", CompareMethod.Text) > 0 Then
            If Not Avoid_spclErrLog Then
                SpecialErrorMsgLog(DBNameCaption, "OpenCon_ReadonlyMdb", "DBName = " & dbname & ", AvoidRecovery = " & AvoidRecovery & ", Abort_OnError = " & Abort_OnError & ", bAvoidCopyFromRef=" & bAvoidCopyFromRef, Nothing, True, True, False, False, -1)
            Else
                msglog(DBNameCaption & Space(10) & "OpenCon_ReadonlyMdb ", False, True)
            End If
            If Not AvoidRecovery Then
                If bAvoidCopyFromRef = False Then
                    Dim _dbname As String
                    ' Takes the file name after the last backslash. A path without one gives the
                    ' whole string.
                    _dbname = Mid(dbname, InStrRev(dbname, "\") + 1)
                    If UCase(Trim(_dbname)) = "RPTTEMPLATE.MDB" Then
                        ' First failure: copy from the misc db only. Second failure: refresh the
                        ' Miscdb copy from the reference first, then copy, and set AvoidRecovery
                        ' so a third failure is not retried.
                        If sider = 0 Then
                            If CopyFileFromMiscDb(dbname, _dbname) Then
                                sider = 1
                                If RunOneTimeProc <> -1 Then
                                    frmmain.one_time_process(0, RunOneTimeProc, dbname, "")
                                End If
                                Resume  'Label
                            End If
                        Else
                            If CopyFileFromRef(curdir1 & "\Miscdb\" & _dbname, "") Then
                                If CopyFileFromMiscDb(dbname, _dbname) Then
                                    AvoidRecovery = True
                                    If RunOneTimeProc <> -1 Then
                                        frmmain.one_time_process(0, RunOneTimeProc, dbname, "")
                                    End If
                                    Resume  'Label
                                End If
                            End If
                        End If
                    Else
                        ' Same two-step scheme against curdir1\dbmain. The first step copies only
                        ' if that file exists. The second refreshes it from the reference, runs
                        ' the one-time process on that copy, copies it over dbname and stops
                        ' further restores.
                        If UseUserdataMDB = 1 Then
                            _dbname = Mid(dbname, InStrRev(dbname, "\") + 1)
                            If CheckCopyMdb = False Then
                                If fsomain.FileExists(curdir1 & "\dbmain\" & _dbname) Then
                                    CopyFileNew(curdir1 & "\dbmain\" & _dbname, dbname, True, "OpenCon_ReadonlyMdb", 5)
                                    CheckCopyMdb = True
                                    Resume  'Label
                                End If
                            Else
                                If CopyFileFromRef(curdir1 & "\dbmain\" & _dbname, "") Then
                                    If RunOneTimeProc <> -1 Then
                                        frmmain.one_time_process(0, RunOneTimeProc, curdir1 & "\dbmain\" & _dbname, "")
                                    End If
                                    CopyFileNew(curdir1 & "\dbmain\" & _dbname, dbname, True, "OpenCon_ReadonlyMdb", 5)
                                    AvoidRecovery = True
                                    Resume  'Label
                                End If
                            End If
                        ElseIf UseUserdataMDB = 2 Then
                            _dbname = Mid(dbname, InStrRev(dbname, "\") + 1)
                            If CheckCopyMdb = False Then
                                If fsomain.FileExists(curdir1 & "\miscdb\" & _dbname) Then
                                    CopyFileNew(curdir1 & "\miscdb\" & _dbname, dbname, True, "OpenCon_ReadonlyMdb", 5)

                                    CheckCopyMdb = True
                                    Resume  'Label
                                End If
                            Else
                                If CopyFileFromRef(curdir1 & "\miscdb\" & _dbname, "") Then
                                    If RunOneTimeProc <> -1 Then
                                        frmmain.one_time_process(0, RunOneTimeProc, curdir1 & "\miscdb\" & _dbname, "")
                                    End If
                                    CopyFileNew(curdir1 & "\miscdb\" & _dbname, dbname, True, "OpenCon_ReadonlyMdb", 5)
                                    AvoidRecovery = True
                                    Resume  'Label
                                End If
                            End If
                        Else
                            ' With no side folder, dbname is restored straight from the reference
                            ' copy, and only once, since AvoidRecovery is then True.
                            If CopyFileFromRef(dbname, "") Then
                                AvoidRecovery = True
                                If RunOneTimeProc <> -1 Then
                                    frmmain.one_time_process(0, RunOneTimeProc, dbname, "")
                                End If
                                Resume  'Label
                            End If
                        End If
                    End If
                End If
            End If
            ' Reached when no restore applied or the copy failed.
            If Abort_OnError Then
                MsgWelrezo("40", "", "", "")
                endProg("OpenCon_ReadonlyMdb", False, False) : Exit Function
            Else
                Exit Function
            End If
        ElseIf Not AvoidRecovery And (InStr(1, DBNameCaption, "Disk or network error", CompareMethod.Text) > 0 Or InStr(1, DBNameCaption, "Cannot start your application. The workgroup information file is missing or opened exclusively by another user", CompareMethod.Text) > 0) Then
            ' Disk/network and workgroup-file errors retry at once with no pause. The fifth retry
            ' sets AvoidRecovery, so a sixth failure drops to the final Else.
            If CheckCounter < 5 Then
                CheckCounter = CheckCounter + 1
                If CheckCounter = 5 Then AvoidRecovery = True
                Resume  'Label
            End If
        ElseIf Not AvoidRecovery And CheckCounter < 3 And InStr(1, DBNameCaption, "Too many active users.", CompareMethod.Text) > 0 Then
            ' CheckCounter is shared by all retry kinds, so retries of different errors add up
            ' toward the same 3 or 5 limit.
            CheckCounter = CheckCounter + 1
            If CheckCounter = 3 Then AvoidRecovery = True
            Sleep(1000)
            Resume  'Label
        ElseIf Not AvoidRecovery And CheckCounter < 3 And InStr(1, DBNameCaption, "The database has been placed in a state by user", CompareMethod.Text) > 0 And InStr(1, DBNameCaption, "on machine", CompareMethod.Text) > 0 And InStr(1, DBNameCaption, "that prevents it from being opened or locked", CompareMethod.Text) > 0 Then
            ' A database locked into an exclusive state by another machine gets up to three
            ' retries 2 s apart.
            CheckCounter = CheckCounter + 1
            If CheckCounter = 3 Then AvoidRecovery = True
            Sleep(2000)
            Resume  'Label
        Else
            ' With Abort_OnError the program always ends here. Disk and workgroup failures first
            ' go to saral_repair with code 36, and the others show message "40".
            If Abort_OnError Then
                If Not Avoid_spclErrLog Then
                    SpecialErrorMsgLog(DBNameCaption, "OpenCon_ReadonlyMdb", "DBName = " & dbname & ", AvoidRecovery = " & AvoidRecovery & ", Abort_OnError = " _
                                   & Abort_OnError & ", bAvoidCopyFromRef=" & bAvoidCopyFromRef, Nothing, True, True, False, False, -1)
                Else
                    msglog(DBNameCaption & Space(10) & "OpenCon_ReadonlyMdb ", False, True)
                End If
                If InStr(1, DBNameCaption, "Disk or network error", CompareMethod.Text) > 0 Or InStr(1, DBNameCaption, "Cannot start your application. The workgroup information file is missing or opened exclusively by another user", CompareMethod.Text) > 0 Then

                    saral_repair(36, frmmain, DBNameCaption & Space(10) & "OpenCon_ReadonlyMdb", "SHOW", False, False, False)
                    endProg("OpenCon_ReadonlyMdb2", False, False)
                Else
                    MsgWelrezo("40", "", "", "")
                    endProg("OpenCon_ReadonlyMdb3", False, False)
                End If
            Else
                ' Without Abort_OnError the error is only logged, and the function returns False.
                If Not Avoid_spclErrLog Then
                    SpecialErrorMsgLog(DBNameCaption, "OpenCon_ReadonlyMdb", "DBName = " & dbname & ", AvoidRecovery = " & AvoidRecovery & ", Abort_OnError = " _
                                   & Abort_OnError & ", bAvoidCopyFromRef=" & bAvoidCopyFromRef, Nothing, True, True, False, False, -1)
                Else
                    msglog(DBNameCaption & Space(10) & "OpenCon_ReadonlyMdb ", False, True)
                End If
            End If
        End If


    End Function

    ''' <summary>
    ''' Opens dbname without a user ID. Returns True on success and False otherwise. MDBCorrupted is
    ''' set when the failure looked like a damaged or missing file. SWClose is only written into the
    ''' log text.
    ''' </summary>
    Function OpenMdbConnection(ByRef DBCon As ADODB.Connection, ByRef dbname As String, Optional ByVal AvoidRecovery As Boolean = False, Optional ByVal SWClose As Boolean = False, Optional ByRef MDBCorrupted As Boolean = False) As Boolean
        Dim CheckCounter As Integer
        On Error GoTo Err_    'label

        DBCon.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & dbname & ";Jet oledb:database password =" & db_password & ";")
        Return True
Err_: 'label
        ' Damage-type errors get one repair attempt via Recover_CorruptedMdb. AvoidRecovery is set
        ' before the repair, so if the reopen fails again it goes to the Else branch and not back
        ' into repair.
        If Not AvoidRecovery And (InStr(1, Err.Description, "The Microsoft Jet database engine stopped the process because you and another user are attempting to change the same data at the same time.", CompareMethod.Text) > 0 Or InStr(1, Err.Description, "Unrecognized database format", CompareMethod.Text) > 0 Or InStr(1, Err.Description, "Not a Valid Bookmark", CompareMethod.Text) > 0 Or InStr(1, Err.Description, "Could not find file", CompareMethod.Text) > 0) Then
            Dim _strErr As String
            _strErr = Err.Description
            SpecialErrorMsgLog(_strErr, "OpenMdbConnection", "DB Name = " & dbname & ", SWClose=" & SWClose, Nothing, True, True, False, False, -1)
            AvoidRecovery = True
            ' Only a successful repair retries the Open; a failed repair marks the file corrupted
            ' and returns False.
            If Recover_CorruptedMdb(dbname) = True Then
                SpecialErrorMsgLog(dbname & ":Recovered", "OpenMdbConnection", "", Nothing, True, True, False, False, -1)
                Resume  'Label
            End If
            MDBCorrupted = True
        ElseIf Not AvoidRecovery And (InStr(1, Err.Description, "Disk or network error", CompareMethod.Text) > 0 Or InStr(1, Err.Description, "Cannot start your application. The workgroup information file is missing or opened exclusively by another user", CompareMethod.Text) > 0) Then
            ' Same limits as OpenCon_ReadonlyMdb: five immediate retries for disk/workgroup
            ' errors, and three timed retries for busy or locked files, sharing one counter.
            If CheckCounter < 5 Then
                CheckCounter = CheckCounter + 1
                If CheckCounter = 5 Then AvoidRecovery = True
                Resume  'Label
            End If
        ElseIf Not AvoidRecovery And CheckCounter < 3 And InStr(1, Err.Description, "Too many active users.", CompareMethod.Text) > 0 Then
            CheckCounter = CheckCounter + 1
            If CheckCounter = 3 Then AvoidRecovery = True
            Sleep(1000)
            Resume  'Label
        ElseIf Not AvoidRecovery And CheckCounter < 3 And InStr(1, Err.Description, "The database has been placed in a state by user", CompareMethod.Text) > 0 And InStr(1, Err.Description, "on machine", CompareMethod.Text) > 0 And InStr(1, Err.Description, "that prevents it from being opened or locked", CompareMethod.Text) > 0 Then
            CheckCounter = CheckCounter + 1
            If CheckCounter = 3 Then AvoidRecovery = True
            Sleep(2000)
            Resume  'Label
        Else
            ' Also covers a damage-type error that comes back after the single repair, or that
            ' came with recovery turned off.
            If InStr(1, Err.Description, "The Microsoft Jet database engine stopped the process because you and another user are attempting to change the same data at the same time.", CompareMethod.Text) > 0 Or InStr(1, Err.Description, "Unrecognized database format", CompareMethod.Text) > 0 Or InStr(1, Err.Description, "Not a Valid Bookmark", CompareMethod.Text) > 0 Or InStr(1, Err.Description, "Could not find file", CompareMethod.Text) > 0 Then
                MDBCorrupted = True
            End If
            Dim _strErr As String
            _strErr = Err.Description
            SpecialErrorMsgLog(_strErr, "OpenMdbConnection", "DB Name = " & dbname & ", SWClose=" & SWClose, Nothing, True, True, False, False, -1)
        End If
    End Function

#End Region

End Module
