Option Strict Off
Option Explicit On
Imports Microsoft.Win32

' Members of ModFilter that its pieces and the other modules call: the
' reference-copy restore, the lock-file test, the memo column conversion, the SepCut argument
' reader, the table/row/column string splitter, process ending, the trial balance number format
' of an Excel export and the registry read of Surrender_reg.
Partial Module ModFilter

    ' d.bDriveType of an IDE drive; ModFilter.DueDateAndSystemInfo tests bDriveType = 1.
    Private Const IDE_BUS As Byte = 1

    ' Key of the company's values under HKEY_LOCAL_MACHINE, beside SOFTWARE\Welrezo\DotnetFrameWork
    ' (ModFilter.ComboLoadingAndStrings).
    Private Const RegKey As String = "SOFTWARE\Welrezo"

    ' The surrender code read by Surrender_reg.
    Public SurrCode As String

    ''' <summary>
    ''' How SendKeysNew sends keys; the choice is kept in filemodule.SendKeysMethod (0 = not chosen yet).
    ''' </summary>
    Public Enum EnumSendKeysMethod As Byte
        Method_Compatibility_VB6_Support = 1
        Method_CREATE_OBJECT_WSCRIPT_SHELL = 2
    End Enum

    ''' <summary>
    ''' Values of GST_Software: 1 is the GST product.
    ''' </summary>
    Public Enum EnumSoftware As Byte
        GST_SOFTWARE = 1
    End Enum

    ''' <summary>
    ''' Values of ExeRunningInHiddenMode. APN is the "#dbconvert$YES|" run (frmSplash), the hidden
    ''' database-type change that SQLTOACCESSConversion and ChangemdbDatatype serve.
    ''' </summary>
    Public Enum EnumHiddenModeOptions As Byte
        APN = 7
    End Enum

    ''' <summary>
    ''' Restores FilePath, a file under curdir1, from its reference copy. The Ref folder mirrors the
    ''' install folder with ".ref" added to each name (MatchCRC), so curdir1\miscdb\Pincodes.mdb
    ''' comes from curdir1\Ref\miscdb\Pincodes.mdb.ref. Returns True once the copy is in place.
    ''' </summary>
    Public Function CopyFileFromRef(ByVal FilePath As String, Optional ByVal proc_name As String = "") As Boolean
        On Error GoTo ErrHand
        Dim fso As New Scripting.FileSystemObject
        Dim RefPath As String
        If UCase(Mid(FilePath, 1, Len(curdir1) + 1)) <> UCase(curdir1 & "\") Then Exit Function
        RefPath = curdir1 & "\Ref\" & Mid(FilePath, Len(curdir1) + 2) & ".ref"
        If fso.FileExists(RefPath) Then
            CopyFileFromRef = CopyFileNew(RefPath, FilePath, True, "CopyFileFromRef " & proc_name, 0)
        End If
        fso = Nothing
        Exit Function
ErrHand:
        msglog(Err.Description & Space(10) & "CopyFileFromRef " & proc_name, False, True)
    End Function

    ''' <summary>
    ''' Brings back a damaged or missing database: the staged copy (name.sktsan) first, then the
    ''' reference copy, the stages check_mdb_version uses.
    ''' </summary>
    Public Function Recover_CorruptedMdb(ByVal dbname As String) As Boolean
        On Error GoTo ErrHand
        If ChkAndReplace_SKTSANfile(dbname) Then Return True
        Return CopyFileFromRef(dbname, "Recover_CorruptedMdb")
ErrHand:
        msglog(Err.Description & Space(10) & "Recover_CorruptedMdb", False, True)
    End Function

    ''' <summary>
    ''' True when another user holds the lock file: CheckFileLock keeps it open for writing with
    ''' LockWrite, so it cannot be opened for writing here. A missing file is not locked.
    ''' </summary>
    Public Function ChekFileAlreadyLocked(ByVal FileLockPath As String) As Boolean
        Dim fnum As Integer
        Dim fso As New Scripting.FileSystemObject
        On Error GoTo Locked
        If Not fso.FileExists(FileLockPath) Then Return False
        fnum = FreeFile()
        FileOpen(fnum, FileLockPath, OpenMode.Binary, OpenAccess.Write, OpenShare.Shared)
        FileClose(fnum)
        Return False
Locked:
        Return True
    End Function

    ''' <summary>
    ''' Turns the memo columns listed in MemoColumns ("A,B,") of TableName into text(255) columns,
    ''' through ReplaceMemoFieldsInDB with the database at MdbPath; AvoidBkup skips its backups.
    ''' </summary>
    Public Sub ConvertMemoColumnInMDB(ByRef DBCon As ADODB.Connection, ByVal MdbPath As String, ByVal MemoColumns As String, ByVal TableName As String, ByVal AvoidBkup As Boolean)
        On Error GoTo ErrHand
        ReplaceMemoFieldsInDB(DBCon, Mid(MdbPath, InStrRev(MdbPath, "\") + 1), MdbPath, TableName, MemoColumns, AvoidBkup)
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "ConvertMemoColumnInMDB", False, True)
    End Sub

    ''' <summary>
    ''' The value of argument ArgName ("Type", "Seperator", "IgStrtvar", "IgEndvar") in the array
    ''' that form_SepCutArgArr builds: one row per argument, name in column 0, value in column 1.
    ''' </summary>
    Public Function read_StrCutargs(ByRef arg_arr As String(,), ByVal ArgName As String) As String
        Dim i As Integer
        read_StrCutargs = ""
        On Error GoTo ErrHand
        For i = 0 To UBound(arg_arr, 1)
            If UCase(Trim(arg_arr(i, 0))) = UCase(Trim(ArgName)) Then Return arg_arr(i, 1)
        Next
        Exit Function
ErrHand:
        msglog(Err.Description & Space(10) & "read_StrCutargs", False, True)
    End Function

    ''' <summary>
    ''' gridToString doubles a separator found inside a cell, so Split leaves an empty piece between
    ''' its two halves. Those halves are joined back with one separator and ub shrinks to match. A
    ''' leading or trailing empty piece is a real one and stays.
    ''' </summary>
    Public Sub getintoarr(ByRef arr() As String, ByVal sep As String, ByRef ub As Integer)
        Dim i As Integer, j As Integer
        On Error GoTo ErrHand
        i = 1
        Do While i < ub
            If arr(i) = "" Then
                arr(i - 1) = arr(i - 1) & sep & arr(i + 1)
                For j = i To ub - 2
                    arr(j) = arr(j + 2)
                Next
                ub = ub - 2
                ReDim Preserve arr(ub)
            Else
                i = i + 1
            End If
        Loop
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "getintoarr", False, True)
    End Sub

    ''' <summary>
    ''' Ends every running process whose file name is ExeName (case ignored).
    ''' </summary>
    Public Sub TerminateProcess(ByVal ExeName As String)
        Dim proc As Process
        On Error GoTo ErrHand
        For Each proc In Process.GetProcesses()
            If UCase(proc.ProcessName & ".exe") = UCase(Trim(ExeName)) Then proc.Kill()
        Next
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "TerminateProcess", False, True)
    End Sub

    ''' <summary>
    ''' Number format of a trial balance export range as the TB settings show the amounts: the
    ''' current year in whole rupees unless TB_DECIMAL is YES, the previous year (PY) in whole
    ''' rupees when the previous-year view is on, as frmTB rounds them.
    ''' </summary>
    Public Sub XlnumberFormatSetting(ByRef xlSH As Object, ByVal RangeStr As String, ByVal PY As Boolean)
        Dim RoundToRs As Boolean
        On Error GoTo ErrHand
        If PY Then
            RoundToRs = UCase(Trim(GetOptionsGridValue(frmTB.OptGrdPrevYrView))) = "YES"
        Else
            RoundToRs = UCase(Trim(GetOptionsGridValue("TB_DECIMAL"))) <> "YES"
        End If
        xlSH.Range(RangeStr).NumberFormat = IIf(RoundToRs, "#,##0", "#,##0.00")
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "XlnumberFormatSetting", False, True)
    End Sub

    ''' <summary>
    ''' Value ValueName of key KeyPath under hive Hive ("HKEY_LOCAL_MACHINE", ...) on machine
    ''' MachineName (this machine when blank); DefaultValue when it cannot be read.
    ''' </summary>
    Public Function ReadRegistry(ByVal KeyPath As String, ByVal ValueName As String, ByVal DefaultValue As String, ByVal Hive As String, Optional ByVal MachineName As String = "") As String
        Dim hk As RegistryHive, BaseKey As RegistryKey, SubKey As RegistryKey
        ReadRegistry = DefaultValue
        On Error GoTo ErrHand
        Select Case UCase(Hive)
            Case "HKEY_CURRENT_USER" : hk = RegistryHive.CurrentUser
            Case "HKEY_CLASSES_ROOT" : hk = RegistryHive.ClassesRoot
            Case "HKEY_USERS" : hk = RegistryHive.Users
            Case Else : hk = RegistryHive.LocalMachine
        End Select
        If Trim(MachineName) = "" Then
            BaseKey = RegistryKey.OpenBaseKey(hk, RegistryView.Default)
        Else
            BaseKey = RegistryKey.OpenRemoteBaseKey(hk, MachineName)
        End If
        SubKey = BaseKey.OpenSubKey(KeyPath)
        If SubKey IsNot Nothing Then
            ReadRegistry = CStr(SubKey.GetValue(ValueName, DefaultValue))
            SubKey.Close()
        End If
        BaseKey.Close()
        Exit Function
ErrHand:
        msglog(Err.Description & Space(10) & "ReadRegistry", False, True)
    End Function

End Module
