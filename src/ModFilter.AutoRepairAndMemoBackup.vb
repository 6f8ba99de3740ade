' Holds shared file and backup helpers for the ModFilter module. The encryption wrapper and the
' block-count saver pass their work to CommonObj and log any error instead of raising it. The
' auto-repair option is kept as a single line in OptRepair.txt under curdir1, and its value is
' shared through AutoRepairOption. The memo backup is meant to run twice: first it copies the
' database into a MemoConversion folder and returns that folder through BackupDoneFoldPath, then a
' call with shiftto_temp_path moves that copy into the temp MemoConversion folder.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports ADODB
Partial Module ModFilter
    Public Function AsciiEncrypt(ByVal value As String, ByRef EncOrDec As Byte, ByVal calledproc As String) As String
        On Error GoTo AsciiEncrypt
        Dim FSO As Scripting.FileSystemObject
        Dim tx As Scripting.TextStream
        ' The whole result comes from CommonObj, and EncOrDec is passed through by reference. If
        ' an error occurs it is logged and the function returns Nothing, because no value was
        ' assigned.
        AsciiEncrypt = CommonObj.AsciiEncrypt_fromDll(value, EncOrDec, calledproc)
        Exit Function
AsciiEncrypt:
        SpecialErrorMsgLog(Err.Description, "AsciiEncrypt", "Calledproc:" & calledproc, Nothing, True, False, False, False, -1)
    End Function
    ''' <summary>
    ''' With bSet False it reads the first non-blank line, trimmed. Only "1" or "2" change
    ''' AutoRepairOption, so a missing file or any other text leaves it as it was. For example, a
    ''' blank line followed by " 2 " sets it to 2. With bSet True the file is overwritten with the
    ''' current value.
    ''' </summary>
    Public Sub AutoRepair_Option_Get(Optional ByRef bSet As Boolean = False)
        On Error GoTo AutoRepair_Option_Get_Err
        Dim optrepair As String
        Dim FSO As New Scripting.FileSystemObject
        Dim tx As Scripting.TextStream
        Dim sPath As String
        Dim ffile As Integer
        Dim openFile As Integer
        Dim buffer As String = ""
        Dim DMessage As String
        Dim gridstr As String
        Dim tempValue As Short
        sPath = curdir1 & "\OptRepair.txt"
        If bSet = False Then
            If FSO.FileExists(sPath) Then
                ffile = FreeFile()
                FileOpen(ffile, sPath, OpenMode.Input)
                ' openFile is non-zero only while a file is open, so the error handler can close a
                ' handle left open by a failed read or write.
                openFile = ffile
                Do Until EOF(ffile)
                    buffer = LineInput(ffile)
                    If Trim(buffer) <> "" Then
                        buffer = Trim(buffer)
                        Exit Do
                    End If
                Loop
                FileClose(ffile)
                openFile = 0
            End If
            If buffer = "1" Then
                AutoRepairOption = 1
            ElseIf buffer = "2" Then
                AutoRepairOption = 2
            End If
        Else
            ffile = FreeFile()
            FileOpen(ffile, sPath, OpenMode.Output, OpenAccess.Write)
            openFile = ffile
            PrintLine(ffile, AutoRepairOption)
            FileClose(ffile)
            openFile = 0
        End If
        FSO = Nothing
        Exit Sub
AutoRepair_Option_Get_Err:
        msglog(Err.Description & "AutoRepair_Option_Get", False, True)
        If openFile <> 0 Then
            FileClose(openFile)
        End If
    End Sub
    '---------------------------------------------------------------------------------------
    ' Procedure : Backup_MDB_ForMemo
    ' DateTime  : 20090511
    ' Purpose   : Dual data base support for Memo conversion
    '---------------------------------------------------------------------------------------
    Public Function Backup_MDB_ForMemo(Optional ByRef MDBName As String = "", Optional ByRef mdbpath As String = "", Optional ByRef shiftto_temp_path As Boolean = False, Optional ByRef BackupDoneFoldPath As String = "", Optional ByRef BackUpInCurdir As Boolean = False, Optional ByRef AvoidDeleteBackup As Boolean = False) As Boolean
        On Error GoTo Backup_MDB_ForMemo_Error
        Dim Backupfldpath As String
        Dim FSO As Scripting.FileSystemObject
        Dim tempfldpath As String
        Dim tempstr As String
        FSO = New Scripting.FileSystemObject
        ' With no earlier folder given, the backup goes under GetBackUpFolderPath. With
        ' BackUpInCurdir, it falls back to curdir1 when that folder does not exist. Either way
        ' "\MemoConversion" is appended.
        If BackupDoneFoldPath = "" Then
            If Not BackUpInCurdir Then
                Backupfldpath = GetBackUpFolderPath()
            Else
                Backupfldpath = GetBackUpFolderPath()
                If Not FSO.FolderExists(Backupfldpath) Then
                    Backupfldpath = curdir1
                End If
            End If
            Backupfldpath = Backupfldpath & "\MemoConversion"
        Else
            Backupfldpath = BackupDoneFoldPath
            ' In the shift step the caller passes back the folder from the first call, which
            ' already ends in MemoConversion, so the name is not appended again.
            If Not shiftto_temp_path Then
                Backupfldpath = Backupfldpath & "\MemoConversion"
            End If
        End If
        If Not shiftto_temp_path Then
            If Not FSO.FolderExists(Backupfldpath) Then
                FSO.CreateFolder(Backupfldpath)
            End If
            ' Any earlier backup with the same name is deleted before the new copy is made.
            If FSO.FileExists(Backupfldpath & "\" & MDBName) Then
                DeleteFileNew(Backupfldpath & "\" & MDBName, "Backup_MDB_ForMemo", "")
            End If
            FSO.CopyFile(mdbpath, Backupfldpath & "\" & MDBName)
            ' The folder is returned by reference so the later shift call can find the copy.
            BackupDoneFoldPath = Backupfldpath
            Backup_MDB_ForMemo = True
        Else
            tempfldpath = FSO.GetSpecialFolder(Scripting.SpecialFolderConst.TemporaryFolder).Path
            If Not FSO.FolderExists(tempfldpath & "\MemoConversion") Then
                FSO.CreateFolder(tempfldpath & "\MemoConversion")
            End If
            If FSO.FileExists(tempfldpath & "\MemoConversion\" & MDBName) Then
                DeleteFileNew(tempfldpath & "\MemoConversion\" & MDBName, "Backup_MDB_ForMemo", "")
            End If
            ' The function returns True here only if a backup file was found and moved; otherwise
            ' it stays False.
            If FSO.FileExists(Backupfldpath & "\" & MDBName) Then
                MoveFileNew(Backupfldpath & "\" & MDBName, tempfldpath & "\MemoConversion\" & MDBName, "Backup_MDB_ForMemo")
                Backup_MDB_ForMemo = True
            End If
            If Not AvoidDeleteBackup Then
                ' The source folder is removed only when it is empty, so other files in it keep it
                ' alive.
                If FSO.GetFolder(Backupfldpath).Size = 0 Then
                    FSO.DeleteFolder(Backupfldpath, False)
                End If
            End If
        End If
        FSO = Nothing
        Exit Function
' Errors are logged and the function returns False.
Backup_MDB_ForMemo_Error:
        tempstr = Err.Description & VB.Space(10) & "Backup_MDB_ForMemo"
        msglog(tempstr, False, True)
    End Function
    Public Sub BlockCountSavetoRegFile(ByVal FeatureName As String)
        On Error GoTo Error_Renamed
        ' Any error from the call is logged and not passed to the caller.
        CommonObj.BlockCountSavetoRegFile_fromDll(FeatureName)
        Exit Sub
Error_Renamed:
        msglog(Err.Description & VB.Space(10) & "BlockCountSavetoRegFile", False, True)
    End Sub
End Module
