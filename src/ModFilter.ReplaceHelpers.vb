' Helpers that swap in a new CheckUpdate.exe, turn listed memo columns of a database table into
' 255-character text columns, fill in placeholders in a string, and create any missing folders
' along a path. Every routine traps its own errors with On Error GoTo, logs the error text
' followed by the routine name through msglog, and then returns its default value instead of
' raising. ReplaceMemoFieldsInDB can run its schema changes between two Backup_MDB_ForMemo calls.
Option Strict Off
Option Explicit On

Imports ADODB
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports Microsoft.VisualBasic.Compatibility
Partial Module ModFilter
    Public Sub ReplaceLatestCheckupdate(ByVal NewReplaceFile As String, ByVal IsServerLictmp As Byte, Optional ByRef DontTerminate As Boolean = False)
        On Error GoTo errover
        Dim cls_fileob As Scripting.FileSystemObject
        Dim ik As Integer
        cls_fileob = New Scripting.FileSystemObject
        Dim tmppath As String
        Dim tmpmsg As String
        ' The backup name takes only the current seconds, so there are at most 60 names, and a
        ' leftover file with this name is deleted first.
        tmppath = curdir1 & "\Update" & "\" & "CheckUpdate_old_" & VB6.Format(Now, "ss") & ".exe"
        If cls_fileob.FileExists(NewReplaceFile) = True Then
            If cls_fileob.FileExists(tmppath) Then
                DeleteFileNew(tmppath, "ReplaceLatestCheckupdate", "")
            End If
            ' Waits up to 20 × 100 ms, about two seconds, for both CheckUpdate.exe and
            ' CheckUpdate_New.exe to stop, and leaves early once neither is running.
            For ik = 1 To 20
                If IsExeRunning("CheckUpdate.exe", curdir1 & "\Update", IsServerLictmp, 0, False, False) = True Then
                    Sleep(100)
                Else
                    If IsExeRunning("CheckUpdate_New.exe", curdir1 & "\Update", IsServerLictmp, 0, False, False) = True Then
                        Sleep(100)
                    Else
                        Exit For
                    End If
                End If
            Next
            ' Unless the caller sets DontTerminate, both processes are killed whether or not the
            ' wait above ended early.
            If DontTerminate = False Then
                TerminateProcess("CHECKUPDATE.EXE")
                TerminateProcess("CHECKUPDATE_NEW.EXE")
            End If
            ' The current executable is renamed out of the way before the new file takes its name,
            ' and that renamed copy is deleted afterwards.
            If cls_fileob.FileExists(curdir1 & "\Update\CheckUpdate.exe") Then
                Rename(curdir1 & "\Update\CheckUpdate.exe", tmppath)
            End If
            Rename(NewReplaceFile, curdir1 & "\Update\CheckUpdate.exe")
            DeleteFileNew(tmppath, "ReplaceLatestCheckupdate2", "")

        End If
        GoTo closefile
errover:
        tmpmsg = Err().Description & Space(10) & "ReplaceLatestCheckupdate"
        msglog(tmpmsg, False, True)
closefile:
    End Sub
    Public Function ReplaceMemoFieldsInDB(ByRef DBCon As ADODB.Connection, ByVal MDBName As String, ByVal mdbpath As String, ByVal DbTableName As String, ByVal MemoColname As String, Optional ByRef AvoidBkup As Boolean = False) As Boolean
        On Error GoTo errover
        Dim colsarr() As String
        Dim cnt As Integer
        Dim cls_fileob As Scripting.FileSystemObject = New Scripting.FileSystemObject
        Dim ul As Integer
        Dim AlterTblQry As String
        Dim macolnames As String
        Dim ArlterTablQry1 As String
        Dim UpdateQry As String
        Dim AlterTblVarcharQry As String
        Dim numchk As String
        AlterTblQry = ""
        macolnames = ""
        ArlterTablQry1 = ""
        UpdateQry = ""
        AlterTblVarcharQry = ""
        numchk = ""
        ' A blank column list returns True without touching the database or making a backup.
        If Trim(MemoColname) = "" Then Return True
        colsarr = Split(MemoColname, ",")
        If MemoColname = "" Then
            ul = -1
        Else
            ul = UBound(colsarr)
        End If

        If AvoidBkup = False Then
            Call Backup_MDB_ForMemo(MDBName, mdbpath, False, "", False, False)
        End If

        ' Each non-empty name keeps its own index in the temp column name, so "Notes,,Remarks"
        ' gives temp_0 and temp_2.
        For cnt = LBound(colsarr) To ul
            If colsarr(cnt) <> "" Then
                AlterTblQry = AlterTblQry & "temp_" & CStr(cnt) & " text(255)" & ","
                macolnames = macolnames & colsarr(cnt) & ","
                numchk = numchk & "temp_" & CStr(cnt) & ","
                UpdateQry = UpdateQry & "temp_" & CStr(cnt) & " = " & colsarr(cnt) & ","
                AlterTblVarcharQry = AlterTblVarcharQry & colsarr(cnt) & " text(255)" & ","
                ArlterTablQry1 = ArlterTablQry1 & colsarr(cnt) & " = " & "temp_" & CStr(cnt) & ","
            End If
        Next cnt
        ' Each step trims the trailing comma. If every name is empty, as in ",,", these strings
        ' stay empty and Mid gets a length of -1 and raises, so the function logs the error and
        ' returns False.
        AlterTblQry = Mid(AlterTblQry, 1, Len(AlterTblQry) - 1)
        macolnames = Mid(macolnames, 1, Len(macolnames) - 1)
        UpdateQry = Mid(UpdateQry, 1, Len(UpdateQry) - 1)
        numchk = Mid(numchk, 1, Len(numchk) - 1)
        AlterTblVarcharQry = Mid(AlterTblVarcharQry, 1, Len(AlterTblVarcharQry) - 1)
        ArlterTablQry1 = Mid(ArlterTablQry1, 1, Len(ArlterTablQry1) - 1)

        ' The values are copied into temp text columns, the memo columns are dropped, the same
        ' names are added back as text(255), the values are copied back, and the temps are
        ' dropped. A column has to be dropped before its name can be added again, and the temps
        ' hold the data in between.
        DBCon.Execute("alter table " & DbTableName & " add " & AlterTblQry)
        DBCon.Execute("update " & DbTableName & " set " & UpdateQry)
        DBCon.Execute("alter table " & DbTableName & " drop column " & macolnames)
        DBCon.Execute("alter table " & DbTableName & " add " & AlterTblVarcharQry)
        DBCon.Execute("UPDATE " & DbTableName & " " & "set " & ArlterTablQry1)
        DBCon.Execute("alter table " & DbTableName & " drop column " & numchk)

        ' True is set only after all six statements have succeeded. Any failure jumps to errover
        ' and skips the second backup call.
        ReplaceMemoFieldsInDB = True
        If AvoidBkup = False Then
            Call Backup_MDB_ForMemo(MDBName, "", True, "", False, False)
        End If
        cls_fileob = Nothing
        colsarr = Nothing
        GoTo closefile
errover:
        Dim tmperror As String
        tmperror = Err().Description & Space(10) & "ReplaceMemoFieldsInDB"
        msglog(tmperror, False, True)
closefile:
    End Function
    Public Function ReplaceVariables(ByRef strInput As String, ByRef strVars As String, ByRef strVals As String) As String
        On Error GoTo errover

        Dim varPtr As Integer
        Dim innerVarPtr As Integer

        Dim varArr() As String
        Dim varArUb As Integer

        Dim valArr() As String
        Dim valArUb As Integer


        Dim inpArr() As String
        Dim inpArUb As Integer

        varArr = Split(strVars, "|")

        If strVars = "" Then
            varArUb = -1
        Else
            varArUb = UBound(varArr)
        End If

        valArr = Split(strVals, "|")

        If strVals = "" Then
            valArUb = -1
        Else
            valArUb = UBound(valArr)
        End If

        ' Splitting on `V` without regard to case puts placeholder names at the odd indexes: "Hi
        ' `V`name`V`!" gives "Hi ", "name", "!".
        inpArr = Split(strInput, "`V`", , CompareMethod.Text)

        If strInput = "" Then
            inpArUb = -1
        Else
            inpArUb = UBound(inpArr)
        End If


        ' Names are trimmed and compared without regard to case, and the first match wins. A name
        ' with no match stays in the output without its delimiters.
        For varPtr = CStr(LBound(inpArr) + 1) To inpArUb Step 2
            For innerVarPtr = 0 To varArUb
                If UCase(Trim(inpArr(varPtr))) = UCase(Trim(varArr(innerVarPtr))) Then
                    ' The value is taken from the same position as the matched name. If strVals
                    ' has fewer entries, the index fails, the error is logged and the function
                    ' returns Nothing.
                    inpArr(varPtr) = Trim(valArr(innerVarPtr))
                    Exit For
                End If
            Next
        Next

        ReplaceVariables = Join(inpArr, "")

        GoTo closefile
errover:
        Dim tmperror As String
        tmperror = Err().Description & Space(10) & "ReplaceVariables"
        msglog(tmperror, False, True)
closefile:
    End Function
    Public Function ResolveDirectory(ByVal FolderPath As String) As Boolean
        On Error GoTo errover
        Dim strdirarr() As String
        Dim dirind As Integer


        Dim cls_fileob As Scripting.FileSystemObject
        cls_fileob = New Scripting.FileSystemObject

        Dim tmpstr As String
        strdirarr = Nothing


        '''''''''''''''check directories and create if missing''''''''''''''''''
        tmpstr = FolderPath
        ' Strips one segment at a time until an existing folder is found, then recreates the
        ' stripped segments from that folder outward. If only C:\a exists, "C:\a\b\c" records c,
        ' then b, and creates C:\a\b and then C:\a\b\c.
        If cls_fileob.FolderExists(tmpstr) = False Then
            '''''''''''''''first take out all parent dirs that are invalid''''''''''''''''''
            Do Until cls_fileob.FolderExists(tmpstr) = True
                ReDim Preserve strdirarr(dirind)
                strdirarr(dirind) = Mid(tmpstr, InStrRev(tmpstr, "\") + 1)
                dirind = dirind + 1
                ' When no backslash is left, InStrRev returns 0 and Mid raises, which sends
                ' control to errover.
                tmpstr = Mid(tmpstr, 1, InStrRev(tmpstr, "\") - 1)
            Loop
            '''''''' now add the folders first till parent dir is last''''''''''''''''''''
            For dirind = UBound(strdirarr) To LBound(strdirarr) Step -1
                tmpstr = tmpstr & "\" & strdirarr(dirind)
                cls_fileob.CreateFolder(tmpstr)
            Next
            ResolveDirectory = True
        Else
            ResolveDirectory = True
        End If

        cls_fileob = Nothing
        strdirarr = Nothing
        Exit Function
' On error the function logs and returns False, and any folders already created stay in place.
errover:
        Dim ErrDesp As String
        ErrDesp = Err().Description & Space(10) & "ResolveDirectory"
        msglog(ErrDesp, False, True)
    End Function
End Module
