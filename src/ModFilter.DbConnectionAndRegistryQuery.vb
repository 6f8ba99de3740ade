' Opens password-protected Jet databases through ADO, reads string or DWORD values from
' HKEY_LOCAL_MACHINE, checks whether a folder can be written to, and normalizes text by stripping
' accents and converting a fixed set of HTML tags and entities. OpenDBConnection_Common relies on
' its On Error handler: each recovery step either copies a replacement file or waits, then uses
' Resume to re-run the failed Open. Local flags and a retry counter keep that loop bounded.
' QueryValue opens a key and hands the read to QueryValueEx, which first asks for the value's type
' and size and then reads it with a call matching that type.
Imports VB = Microsoft.VisualBasic
Imports System.Security.Cryptography
Imports Microsoft.Win32
Imports System.IO


Partial Module ModFilter

    ''' <summary>
    ''' Returns True only when the Open succeeds; every path through the handler leaves the result
    ''' at its default False. AvoidResume is ByVal, so when the handler sets it True this affects
    ''' only later failures in the same call: they skip every retry and recovery branch and go to
    ''' the final logging Else.
    ''' </summary>
    Public Function OpenDBConnection_Common(ByRef DBCon As ADODB.Connection, ByRef dbname As String, ByVal AvoidResume As Boolean, ByVal Abort_OnError As Boolean, Optional ByVal RunOneTimeProc As Integer = -1, Optional ByRef Avoid_spclErrLog As Boolean = False, Optional ByVal RecoverFrom As Byte = 0, Optional ByVal SWClose As Boolean = False, Optional ByVal MDBCorrupted As Boolean = False, Optional ByVal CalledProcedure As String = "") As Boolean
        On Error GoTo eh
        ' stt is never reset, so the disk/network, "Too many active users" and lock-state branches
        ' all count against the same retry total.
        Dim stt As Integer
        Dim bakfile As String, err_capt As String
        Dim fso As New Scripting.FileSystemObject
        Dim useBakfile As Boolean = False
        Dim tmpstr As String
        Dim sJustWTCollblRenamed As String = ""
        ' Each flag lets one recovery source for UserList.mdb be used at most once, so a copied
        ' file that still fails to open moves on to the next source instead of looping.
        Dim fromBakFile As Boolean = False, other_dir_copy_mdb As Boolean = False

        ' The data source is dbname and the password comes from module-level db_password. Any
        ' failure jumps to eh, and each Resume there runs this line again.
        DBCon.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source= " & dbname & ";Jet oledb:database password =" & db_password & ";")

        OpenDBConnection_Common = True
        ' useBakfile turns True only after the handler has replaced UserList.mdb and resumed, so
        ' this block runs only after a recovered open. If DUEDATECHANGED reads "YES", message 3114
        ' is shown and the setting is cleared; otherwise showmsg_forduedate is set.
        If useBakfile Then
            Call GetCompInfoFromGrid(MDIItax.Msfg_ServerSetting, "DUEDATECHANGED", sJustWTCollblRenamed, "", Nothing)
            If Trim(sJustWTCollblRenamed) = "YES" Then
                Call MsgWelrezo("3114", "", "", "")
                Call SaveCompInfoToGrid(MDIItax.Msfg_ServerSetting, "DUEDATECHANGED", "", "", Nothing, False, False, False)
            Else
                showmsg_forduedate = True
            End If

        End If
        Exit Function
eh:

        err_capt = Err.Description

        ' AvoidResume False means retries and file recovery may be attempted; True means the error
        ' is logged once and the program may end.
        If Not AvoidResume Then
            ' Missing file, concurrent edit, unrecognized format and invalid bookmark are handled
            ' as a damaged file. Only UserList.mdb gets file recovery; any other name is just
            ' logged below.
            If InStr(1, err_capt, "Could not find file", vbTextCompare) > 0 Or InStr(1, err_capt, "The Microsoft Jet database engine stopped the process because you and another user are attempting to change the same data at the same time.", vbTextCompare) > 0 Or InStr(1, err_capt, "Unrecognized database format", vbTextCompare) > 0 Or InStr(1, Err.Description, "Not a Valid Bookmark", vbTextCompare) > 0 Then
                ' Takes the text after the last backslash, e.g. "C:\Data\OtherData\UserList.mdb"
                ' gives "UserList.mdb", which is then compared trimmed and upper-cased.
                tmpstr = Mid(dbname, InStrRev(dbname, "\") + 1)
                If UCase(Trim(tmpstr)) = "USERLIST.MDB" Then
                    bakfile = GetBackUpFolderPath() & "\buck1\user_info\" & tmpstr
                    ' First source: the copy under the backup folder. It overwrites dbname and the
                    ' OtherData copy, then Resume retries the Open with useBakfile set.
                    If fso.FileExists(bakfile) And (Not useBakfile) Then
                        CopyFileNew(bakfile, dbname, True, "OpenCon_ReadonlyMdb", 5)
                        CopyFileNew(bakfile, data_folder_path & "\OtherData\UserList.mdb", True, "OpenCon_ReadonlyMdb", 0)
                        useBakfile = True
                        Resume
                    End If

                    ' Second source: the miscdb copy under curdir1, used only when the first
                    ' source was absent or has already failed.
                    If fso.FileExists(curdir1 & "\miscdb\" & tmpstr) And (Not fromBakFile) Then
                        CopyFileNew(curdir1 & "\miscdb\" & tmpstr, dbname, True, "OpenCon_ReadonlyMdb", 5)
                        CopyFileNew(curdir1 & "\miscdb\" & tmpstr, data_folder_path & "\OtherData\UserList.mdb", True, "OpenCon_ReadonlyMdb", 0)
                        useBakfile = True
                        fromBakFile = True
                        Resume
                    End If

                    ' Third source: runs only when CopyFileFromRef returns True for the miscdb
                    ' path, and then copies that same miscdb file to both targets.
                    If CopyFileFromRef(curdir1 & "\miscdb\" & tmpstr, "") And (Not other_dir_copy_mdb) Then
                        CopyFileNew(curdir1 & "\miscdb\" & tmpstr, dbname, True, "OpenCon_ReadonlyMdb", 5)
                        CopyFileNew(curdir1 & "\miscdb\" & tmpstr, data_folder_path & "\OtherData\UserList.mdb", True, "OpenCon_ReadonlyMdb", 0)
                        useBakfile = True
                        other_dir_copy_mdb = True
                        Resume
                    End If
                    ' All sources were absent or already used. The failure is logged under the tag
                    ' OpenDBConnection_Common4 and the program ends.
                    Call MsgWelrezo("40", "", "", "")
                    Call SpecialErrorMsgLog(err_capt & " Userlist mdb recovering failed", "OpenDBConnection_Common4", "DBName = " & dbname & ", AvoidResume = " & AvoidResume & ", Abort_OnError = " & Abort_OnError & ", RecoverFrom=" & RecoverFrom & ",SWClose=" & SWClose & ",MDBCorrupted=" & MDBCorrupted & ",CalledProcedure=" & CalledProcedure, Nothing, True, True, False, False, -1)
                    Call endProg("OpenDBConnection_Common", False, False)
                End If
                ' Avoid_spclErrLog chooses plain msglog over SpecialErrorMsgLog. The same choice
                ' repeats in every logging branch, always with the full argument list.
                If Not Avoid_spclErrLog Then
                    Call SpecialErrorMsgLog(err_capt, "OpenDBConnection_Common", "DBName = " & dbname & ", AvoidResume = " & AvoidResume & ", Abort_OnError = " & Abort_OnError & ", RecoverFrom=" & RecoverFrom & ",SWClose=" & SWClose & ",MDBCorrupted=" & MDBCorrupted & ",CalledProcedure=" & CalledProcedure, Nothing, True, True, False, False, -1)
                Else
                    Call msglog(err_capt & Space(10) & "OpenDBConnection_Common DBName = " & dbname & ", AvoidResume = " & AvoidResume & ", Abort_OnError = " & Abort_OnError & ", RecoverFrom=" & RecoverFrom & ",SWClose=" & SWClose & ",MDBCorrupted=" & MDBCorrupted & ",CalledProcedure=" & CalledProcedure, False, True)
                End If

                ' Ensures that any later failure in this call skips the retry branches.
                AvoidResume = True
                If RecoverFrom > 0 Then
                End If
                If Abort_OnError Then
                    Call MsgWelrezo("40", "", "", "")
                    Call endProg("OpenDBConnection_Common", False, False)
                End If
            ElseIf InStr(1, err_capt, "Disk or network error", vbTextCompare) > 0 Or InStr(1, err_capt, "Cannot start your application. The workgroup information file is missing or opened exclusively by another user", vbTextCompare) > 0 Then
                ' Retries at once with no delay. Trace: failures one to five raise stt to 1
                ' through 5 and resume, and the fifth also sets AvoidResume. A sixth failure
                ' therefore goes to the final Else, which shows repair screen 36 and ends the
                ' program when Abort_OnError is set.
                If stt < 5 Then
                    stt = stt + 1
                    If stt = 5 Then AvoidResume = True
                    Resume
                End If

            ElseIf stt < 3 And InStr(1, err_capt, "Too many active users.", vbTextCompare) > 0 Then
                ' Up to 3 retries, one second apart. If stt is already 3 or more from earlier
                ' retries, the error goes to the logging branch below instead.
                stt = stt + 1
                ' After the third retry, a fourth failure skips this handler's retry branches and
                ' is logged.
                If stt = 3 Then AvoidResume = True
                Sleep(1000)
                Resume

            ElseIf stt < 3 And InStr(1, err_capt, "The database has been placed in a state by user", vbTextCompare) > 0 And InStr(1, err_capt, "on machine", vbTextCompare) > 0 And InStr(1, err_capt, "that prevents it from being opened or locked", vbTextCompare) > 0 Then
                ' All three message fragments must be present. This branch waits two seconds
                ' between attempts and shares the stt limit of 3.
                stt = stt + 1
                If stt = 3 Then AvoidResume = True
                Sleep(2000)
                Resume
            Else
                ' Unmatched errors with Abort_OnError are logged. The program then ends, either
                ' through repair screen 36 for disk/network or workgroup-file messages, or through
                ' message 40.
                If Abort_OnError Then
                    If Not Avoid_spclErrLog Then
                        Call SpecialErrorMsgLog(err_capt, "OpenDBConnection_Common", "DBName = " & dbname & ", AvoidResume = " & AvoidResume & ", Abort_OnError = " & Abort_OnError & ", RecoverFrom=" & RecoverFrom & ",SWClose=" & SWClose & ",MDBCorrupted=" & MDBCorrupted & ",CalledProcedure=" & CalledProcedure, Nothing, True, True, False, False, -1)
                    Else
                        Call msglog(err_capt & Space(10) & "OpenDBConnection_Common DBName = " & dbname & ", AvoidResume = " & AvoidResume & ", Abort_OnError = " & Abort_OnError & ", RecoverFrom=" & RecoverFrom & ",SWClose=" & SWClose & ",MDBCorrupted=" & MDBCorrupted & ",CalledProcedure=" & CalledProcedure, False, True)
                    End If

                    If InStr(1, err_capt, "Disk or network error", vbTextCompare) > 0 Or InStr(1, err_capt, "Cannot start your application. The workgroup information file is missing or opened exclusively by another user", vbTextCompare) > 0 Then
                        Call saral_repair(36, frmmain, (err_capt & Space(10) & "OpenDBConnection_Common"), "SHOW", False, False, False)
                        Call endProg("OpenDBConnection_Common2", False, False)
                    Else
                        Call MsgWelrezo("40", "", "", "")
                        Call endProg("OpenDBConnection_Common3", False, False)
                    End If
                Else
                    ' Without Abort_OnError the error is only logged and the caller gets False
                    ' with DBCon not open.
                    If Not Avoid_spclErrLog Then
                        Call SpecialErrorMsgLog(err_capt, "OpenDBConnection_Common", "DBName = " & dbname & ", AvoidResume = " & AvoidResume & ", Abort_OnError = " & Abort_OnError & ", RecoverFrom=" & RecoverFrom & ",SWClose=" & SWClose & ",MDBCorrupted=" & MDBCorrupted & ",CalledProcedure=" & CalledProcedure, Nothing, True, True, False, False, -1)
                    Else
                        Call msglog(err_capt & Space(10) & "OpenDBConnection_Common DBName = " & dbname & ", AvoidResume = " & AvoidResume & ", Abort_OnError = " & Abort_OnError & ", RecoverFrom=" & RecoverFrom & ",SWClose=" & SWClose & ",MDBCorrupted=" & MDBCorrupted & ",CalledProcedure=" & CalledProcedure, False, True)
                    End If
                End If
            End If
        Else
            ' Reached on the first failure when the caller passes AvoidResume, or after the retry
            ' limits set it. No Resume happens here.
            If Not Avoid_spclErrLog Then
                Call SpecialErrorMsgLog(err_capt, "OpenDBConnection_Common", "DBName = " & dbname & ", AvoidResume = " & AvoidResume & ", Abort_OnError = " & Abort_OnError & ", RecoverFrom=" & RecoverFrom & ",SWClose=" & SWClose & ",MDBCorrupted=" & MDBCorrupted & ",CalledProcedure=" & CalledProcedure, Nothing, True, True, False, False, -1)
            Else
                Call msglog(err_capt & Space(10) & "OpenDBConnection_Common DBName = " & dbname & ", AvoidResume = " & AvoidResume & ", Abort_OnError = " & Abort_OnError & ", RecoverFrom=" & RecoverFrom & ",SWClose=" & SWClose & ",MDBCorrupted=" & MDBCorrupted & ",CalledProcedure=" & CalledProcedure, False, True)
            End If
            If Abort_OnError Then
                If InStr(1, err_capt, "Disk or network error", vbTextCompare) > 0 Or InStr(1, err_capt, "Cannot start your application. The workgroup information file is missing or opened exclusively by another user", vbTextCompare) > 0 Then
                    Call saral_repair(36, frmmain, (err_capt & Space(10) & "OpenDBConnection_Common"), "SHOW", False, False, False)
                    Call endProg("OpenDBConnection_Common2", False, False)
                Else
                    Call MsgWelrezo("40", "", "", "")
                    Call endProg("OpenDBConnection_Common3", False, False)
                End If
            End If
        End If

    End Function
    ''' <summary>
    ''' The result comes only from vValue. If QueryValueEx never assigns it, CType of Nothing gives
    ''' Nothing. On an error the result is also Nothing.
    ''' </summary>
    Public Function QueryValue(ByRef sKeyName As String, ByRef sValueName As String) As String
        Dim hKey As Integer
        On Error GoTo eh
        Dim lRetVal As Integer
        Dim vValue As Object
        vValue = Nothing
        lRetVal = RegOpenKeyEx(HKEY_LOCAL_MACHINE, sKeyName, 0, 1, hKey) 'Open registry key
        ' QueryValueEx fills vValue by reference; its return code is kept in lRetVal.
        lRetVal = QueryValueEx(hKey, sValueName, vValue)
        QueryValue = CType(vValue, String)
        Call RegCloseKey(hKey) 'Close the key
        Exit Function
eh:
        Call msglog(Err.Description & Space(10) & "QueryValue_eh", False, True)
    End Function

    ''' <summary>
    ''' Reads in two steps: the first call passes no buffer and gets back the data type and size in
    ''' cch; the second call reads into a buffer of that size. The return value is the registry
    ''' code, or -1 for an unsupported type.
    ''' </summary>
    Public Function QueryValueEx(ByVal lhKey As Integer, ByVal szValueName As String, ByRef vValue As Object) As Integer
        Dim cch As Integer
        Dim lType As Integer
        Dim lValue As Integer
        On Error GoTo eh1
        Dim lrc As Integer
        Dim sValue As String
        ' This second On Error replaces eh1. From here any error, including the Error 5 raised
        ' below, jumps to QueryValueExExit and returns the current lrc.
        On Error GoTo QueryValueExExit
        ' Determine the size and type of data to be read
        lrc = RegQueryValueExNULL(lhKey, szValueName, 0&, lType, 0&, cch)
        If lrc <> ERROR_NONE Then Error 5
        Select Case lType
            ' For strings
            Case REG_SZ
                ' Fills the buffer with cch null characters so the second call has room for the
                ' whole value.
                sValue = New String(Chr(0), cch)
                lrc = RegQueryValueExString(lhKey, szValueName, 0&, lType, sValue, cch)
                If lrc = ERROR_NONE Then
                    ' Drops the final counted character, which is the terminating null. If cch
                    ' were 0, Left with length -1 raises an error, which exits with vValue
                    ' unchanged.
                    vValue = Left$(sValue, cch - 1)
                Else
                    vValue = ""
                End If
                ' For DWORDS
            Case REG_DWORD
                lrc = RegQueryValueExLong(lhKey, szValueName, 0&, lType, lValue, cch)
                If lrc = ERROR_NONE Then vValue = lValue
            ' Types other than REG_SZ and REG_DWORD leave vValue untouched and return -1.
            Case Else
                'all other data types not supported
                lrc = -1
        End Select
QueryValueExExit:
        QueryValueEx = lrc
        Exit Function
eh1:
        Call msglog(Err.Description & Space(10) & "QueryValueEx_eh", False, True)
    End Function
    ''' <summary>
    ''' Returns True when the folder cannot be written to. Creating or deleting the probe file
    ''' read_only.tmp raises an error, and the handler sets the result. On success the result stays
    ''' False.
    ''' </summary>
    Public Function read_only_check(ByRef path As String) As Boolean

        On Error GoTo eh
        Dim str As String, objStream As Scripting.TextStream
        Dim fso As Scripting.FileSystemObject
        fso = New Scripting.FileSystemObject
        str = fso.BuildPath(path, "\read_only.tmp")
        If Not fso.FileExists(str) Then
            objStream = fso.CreateTextFile(str, True) 'create temp file
            objStream.Close()
            fso.DeleteFile(str)
        Else
            ' A leftover probe file is only deleted. A failed delete still reports the folder as
            ' read-only.
            fso.DeleteFile(str)
        End If
        Exit Function
eh:
        read_only_check = True
        Call msglog(Err.Description & Space(10) & "read_only_check", False, True)
    End Function


    ''' <summary>
    ''' Returns Nothing if an error occurs. Example: "Crème" becomes "Creme". A character with code
    ''' above 127 that is not in the accented list is removed entirely.
    ''' </summary>
    Function removeAccents(ByVal orig_str As String, Optional ByVal RemoveLessThan32Char As Boolean = False) As Object
        On Error GoTo eh
        Dim i As Integer, tmpstr As String
        Dim HowMany As Integer
        Dim noaccents As String = orig_str
        For HowMany = 1 To Len(orig_str)
            tmpstr = Mid(orig_str, HowMany, 1)
            If Asc(tmpstr) > 127 Then
                ' The accented list and the plain list below are parallel: position i in one maps
                ' to position i in the other, so both must keep the same length and order.
                i = InStr(1, "ŠŽšžŸÀÁÂÃÄÅÇÈÉÊËÌÍÎÏÐÑÒÓÔÕÖØÙÚÛÜÝŸàáâãäåçèéêëìíîïðñòóôõöøùúûüýÿ", tmpstr, vbBinaryCompare)
                If i > 0 Then
                    ' Replace changes every occurrence at once. When the loop reaches the same
                    ' character later in orig_str, the replace finds nothing to change.
                    noaccents = Replace(noaccents, tmpstr, Mid("SZszYAAAAAACEEEEIIIIDNOOOOOOUUUUYYaaaaaaceeeeiiiidnoooooouuuuyy", i, 1), , , vbBinaryCompare)
                Else
                    noaccents = Replace(noaccents, tmpstr, "", , , vbBinaryCompare)
                End If
            Else
                ' When the flag is set, control characters below 32, such as tab or line feed, are
                ' removed as well.
                If RemoveLessThan32Char Then
                    If Asc(tmpstr) < 32 Then
                        noaccents = Replace(noaccents, tmpstr, "", , , vbBinaryCompare)
                    End If
                End If
            End If
        Next
        removeAccents = noaccents
        Exit Function
eh:
        Call msglog(Err.Description & Space(10) & "removeAccents", False, True)
    End Function
    ''' <summary>
    ''' HTMLstr is ByRef, so the caller's string is changed too. Replace uses binary comparison
    ''' here, so only the exact upper-case tags listed are stripped; "&lt;br&gt;" in lower case
    ''' stays.
    ''' </summary>
    Public Function replaceHTMLtoNormal(ByRef HTMLstr As String) As String
        On Error GoTo eh
        Dim splHTMLstr As String, splnHTMLstr As String
        Dim Ptr2() As String, i As Integer, hgh2 As Integer
        Dim Ptr() As String, hgh As Integer

        ' Builds two lists separated by "$": patterns, and their replacements at the same index.
        ' No pattern or replacement may contain "$", or the two arrays fall out of step.
        splHTMLstr = "&nbsp;"
        splnHTMLstr = " "

        splHTMLstr = splHTMLstr + "$<BR>"
        splnHTMLstr = splnHTMLstr + "$"

        splHTMLstr = splHTMLstr + "$<B>"
        splnHTMLstr = splnHTMLstr + "$"

        splHTMLstr = splHTMLstr + "$</B>"
        splnHTMLstr = splnHTMLstr + "$"

        splHTMLstr = splHTMLstr + "$&quot;"
        splnHTMLstr = splnHTMLstr + "$" + """"

        splHTMLstr = splHTMLstr + "$&lt;"
        splnHTMLstr = splnHTMLstr + "$" + "<"

        splHTMLstr = splHTMLstr + "$&gt;"
        splnHTMLstr = splnHTMLstr + "$" + ">"

        splHTMLstr = splHTMLstr + "$&rdquo;"
        splnHTMLstr = splnHTMLstr + "$" + """"

        splHTMLstr = splHTMLstr + "$&ldquo;"
        splnHTMLstr = splnHTMLstr + "$" + """"

        splHTMLstr = splHTMLstr + "$&lsquo;"
        splnHTMLstr = splnHTMLstr + "$" + "'"

        splHTMLstr = splHTMLstr + "$&rsquo;"
        splnHTMLstr = splnHTMLstr + "$" + "'"

        splHTMLstr = splHTMLstr + "$&sbquo;"
        splnHTMLstr = splnHTMLstr + "$" + "‚"

        splHTMLstr = splHTMLstr + "$&circ;"
        splnHTMLstr = splnHTMLstr + "$" + "ˆ"

        splHTMLstr = splHTMLstr + "$&tilde;"
        splnHTMLstr = splnHTMLstr + "$" + "˜"

        splHTMLstr = splHTMLstr + "$<STRONG>"
        splnHTMLstr = splnHTMLstr + "$"

        splHTMLstr = splHTMLstr + "$</STRONG>"
        splnHTMLstr = splnHTMLstr + "$"

        splHTMLstr = splHTMLstr + "$<U>"
        splnHTMLstr = splnHTMLstr + "$"

        splHTMLstr = splHTMLstr + "$</U>"
        splnHTMLstr = splnHTMLstr + "$"

        ' &amp; is replaced last, so "&amp;lt;" ends up as "&lt;", not "<".
        splHTMLstr = splHTMLstr + "$&amp;"
        splnHTMLstr = splnHTMLstr + "$" + "&"

        Ptr2 = Split(splHTMLstr, "$")
        If splHTMLstr = "" Then
            hgh2 = -1
        Else
            hgh2 = UBound(Ptr2)
        End If

        Ptr = Split(splnHTMLstr, "$")
        If splnHTMLstr = "" Then
            hgh = -1
        Else
            hgh = UBound(Ptr)
        End If


        ' Patterns are applied in list order, each replaced throughout the string before the next
        ' one is applied.
        For i = 0 To hgh2
            HTMLstr = Replace(HTMLstr, Ptr2(i), Ptr(i))
        Next
        ' Collapses runs of spaces, including those made from &nbsp;. Example: "a&nbsp;&nbsp; b"
        ' becomes "a b".
        While InStr(1, HTMLstr, "  ", vbBinaryCompare) > 0
            HTMLstr = Replace(HTMLstr, "  ", " ")
        End While
        replaceHTMLtoNormal = HTMLstr
        Exit Function
eh:
        Call msglog(Err.Description & Space(10) & "replaceHTMLtoNormal", False, True)
    End Function

End Module
