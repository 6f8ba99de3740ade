' Handles startup chores on the main form. It reads block dates from an encoded record file and
' decides whether a stored reminder count still holds, based on how old the last due calculation
' is. It warns when the system date is earlier than a stored date, and places the data folder two
' levels above the registration file. It also copies or checks the three Access databases, picks a
' non-Windows fixed drive by free space, and saves grid rows to a binary file.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic.DateAndTime
Imports Microsoft.VisualBasic.FileSystem
Imports System.IO
Imports System.Security.Cryptography
Imports vb2002 = Microsoft.VisualBasic
Imports Scripting

Partial Friend Class frmmain
    Inherits System.Windows.Forms.Form
	
	
    ''' <summary>
    ''' The file holds two records of 26 strings each. The first record holds the key names, which
    ''' are decoded through Encrypt to find the slot indexes for MAXBLOCKDATE and
    ''' MAXBLOCKDATE_STATEWISE_ST. The second record holds the values at those same indexes. caniE
    ''' is switched off during the read and restored on both exit paths.
    ''' </summary>
    Private Sub GetBlockDatesFromMiscFile(ByVal MiscFile As String, ByRef MaxBlockDate_StateWise As String, ByRef BlockDate As String)
        On Error GoTo ErrorHandler

        Dim fl As Integer
        Dim OpenFl As Integer
        Dim mstr() As String
        Dim StCnt As Integer

        Dim MaxBlockDate As Integer
        Dim MaxBlockDate_ST As Integer

        Dim TmpStr As String

        Dim SavCanie As Boolean
        SavCanie = caniE
        caniE = False

        ReDim mstr(25)

        Dim fs As New Scripting.FileSystemObject
        If fs.FileExists(MiscFile) Then

            fl = FreeFile()
            FileOpen(fl, MiscFile, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)
            OpenFl = fl

            If Not EOF(fl) Then
                FileGet(fl, mstr)
                ' The loop stops at the statewise key. A MAXBLOCKDATE entry that comes after it is
                ' never seen, and an index that is not found stays 0.
                For StCnt = 0 To UBound(mstr)
                    TmpStr = UCase(Trim(Encrypt(mstr(StCnt), 1)))
                    If TmpStr = "MAXBLOCKDATE" Then
                        MaxBlockDate = StCnt
                    ElseIf TmpStr = "MAXBLOCKDATE_STATEWISE_ST" Then
                        MaxBlockDate_ST = StCnt
                        Exit For
                    End If
                Next

                If Not EOF(fl) Then
                    FileGet(fl, mstr)
                    ' An incoming BlockDate is kept. Only an empty one is filled from the file,
                    ' while MaxBlockDate_StateWise is always overwritten when the second record
                    ' exists.
                    If BlockDate = "" Then
                        BlockDate = datevalidity(Encrypt(mstr(MaxBlockDate), 1), 0, 0)
                    End If
                    MaxBlockDate_StateWise = datevalidity(Encrypt(mstr(MaxBlockDate_ST), 1), 0, 0)
                End If
            End If

            FileClose(fl)
            OpenFl = 0
        End If

        ' A missing file, a missing second record or an empty decoded value all fall back to a
        ' fixed default date.
        If Trim(BlockDate) = "" Then
            BlockDate = "01-Jul-2024"
        End If
        caniE = SavCanie
        fs = Nothing

    Exit Sub
ErrorHandler:
        caniE = SavCanie

        msglog(Err.Description & Space(10) & "GetBlockDatesFromMiscFile", False, True)
        If OpenFl <> 0 Then
            FileClose(OpenFl)
        End If
    End Sub


    Private Sub CheckNResetReminderCount(ByRef DueCalcOlderThan1Month As Byte, ByRef ReminderCnt As String)
        ' Checks the due calculation date in Misc.txt and PriceCal.txt. If neither is less than 30 days old then Reminder Count will be reset to default '

        On Error GoTo ErrorHandler

        Dim Misc As String
        Dim PriceCal As String

        Misc = curdir1 & "\Price\Misc.txt"
        PriceCal = curdir1 & "\Price\PriceCal.txt"

        ' The flag starts at 1, meaning old, and is cleared only by a parseable date less than 30
        ' days before now. Misc.txt is checked first, and PriceCal.txt (section MISC) only when
        ' Misc.txt did not clear it. For example, a date 10 days ago gives a DateDiff of 10, so
        ' the flag becomes 0.
        DueCalcOlderThan1Month = 1

        Dim tmpStr As String
        tmpStr = retValueFromFile(Misc, "DUECALCDATE", "")

        If Trim(tmpStr) <> "" Then
            If DateDiff(DateInterval.Day, CDate(tmpStr), Now) < 30 Then
                DueCalcOlderThan1Month = 0
            End If
        End If

        If DueCalcOlderThan1Month = 1 Then
            tmpStr = retValueFromFile(PriceCal, "DUECALCDATE", "MISC")

            If Trim(tmpStr) <> "" Then
                If DateDiff(DateInterval.Day, CDate(tmpStr), Now) < 30 Then
                    DueCalcOlderThan1Month = 0
                End If
            End If
        End If

        If DueCalcOlderThan1Month = 1 Then
            ReminderCnt = 0

            msglog("Remdiner count from file is ignored as due calc date is more than one month older" & Space(10) & "CheckNResetReminderCount", False, True)
        End If

        ' The count has a floor of 5. "3" becomes 5, and a count reset to 0 above also ends up as
        ' 5.
        If Val(ReminderCnt) < 5 Then
            ReminderCnt = 5
        End If

        Exit Sub
ErrorHandler:
        msglog(Err.Description & Space(10) & "CheckNResetReminderCount", False, True)

    End Sub


    Private Sub CheckSysDate()
        On Error GoTo ErrorHandler

        Dim fl As Integer
        Dim LastCurrDate As String
        Dim flg_CurrDate_Updated As Boolean
        Dim fs As New Scripting.FileSystemObject

        ' On the one-time pass, the setup date replaces the stored date when the stored date is
        ' empty or earlier. flg_CurrDate_Updated records that the comparison date came from setup,
        ' which selects message 603 instead of 602.
        LastCurrDate = Getsetting_Value("TelvaNix", "PCWiseSetting", "SYSDATECHK", "", "")
        If OneTimeProc = 1 Then
            Dim setupdate1 As String
            setupdate1 = get_setupdate()

            If setupdate1 <> "" Then
                If Trim(LastCurrDate) = "" Then
                    flg_CurrDate_Updated = True
                    LastCurrDate = setupdate1
                Else
                    If CDate(VB6.Format(LastCurrDate, "DD-MMM-YYYY")) < CDate(VB6.Format(Trim(setupdate1), "DD-MMM-YYYY")) Then
                        flg_CurrDate_Updated = True
                        LastCurrDate = setupdate1
                    End If
                End If

            End If
        End If

        If LastCurrDate <> "" Then
            If CommonObj.is_date_fromDLL(LastCurrDate) = True Then
                ' When today is earlier than the comparison date, the user is warned and the
                ' Windows Date and Time control panel is opened without waiting for it to close.
                If CDate(VB6.Format(Today, "DD-MMM-YYYY")) < CDate(VB6.Format(Trim(LastCurrDate), "DD-MMM-YYYY")) Then
                    If flg_CurrDate_Updated = False Then
                        MsgWelrezo("602", "Date1 | Date2", VB6.Format(Today, "DD-MMM-YYYY") & "|" & VB6.Format(Trim(LastCurrDate), "DD-MMM-YYYY"), "")
                    Else
                        MsgWelrezo("603", "", "", "")
                    End If
                    Shell("rundll32.exe shell32.dll,Control_RunDLL timedate.cpl", AppWinStyle.MinimizedFocus, False)
                End If
            End If
        End If

        fs = Nothing

        Exit Sub
ErrorHandler:
        msglog(Err.Description & Space(10) & "CheckSysDate", False, True)

        If fl <> 0 Then
            FileClose(fl)
        End If
    End Sub

    ''' <summary>
    ''' Each database is copied only when it is absent at Miscdb_Folder_Path, so existing files are
    ''' never overwritten. A failed copy jumps to the handler and skips the remaining files.
    ''' </summary>
    Private Sub Trans_MiscDb(ByRef SourcePath As String, ByRef RegCust As Boolean, Optional ByRef ForServerLic As Boolean = False)
        On Error GoTo ErrorHandler


        Dim fs As New Scripting.FileSystemObject
        If fs.FileExists(Miscdb_Folder_Path & "\Employee.mdb") = False Then
            fs.CopyFile(SourcePath & "\Employee.mdb", Miscdb_Folder_Path & "\Employee.mdb")
        End If

        If fs.FileExists(Miscdb_Folder_Path & "\MIS.mdb") = False Then
            fs.CopyFile(SourcePath & "\MIS.mdb", Miscdb_Folder_Path & "\MIS.mdb")
        End If
        If fs.FileExists(Miscdb_Folder_Path & "\userlist.mdb") = False Then
            fs.CopyFile(SourcePath & "\userlist.mdb", Miscdb_Folder_Path & "\userlist.mdb")
        End If
        fs = Nothing

        Exit Sub
ErrorHandler:
        msglog(Err.Description & Space(10) & "Trans_MiscDb", False, True)
    End Sub

    Private Sub DecideDataPath()
        On Error GoTo ErrorHandler
        Dim Path As String
        Dim tmpStr As String
        Dim fs As New Scripting.FileSystemObject

        ' Two trailing path parts are cut from the registration file path. For example,
        ' D:\App\Bin\reg.dat becomes D:\App\Bin, then D:\App, giving D:\App\Welrezo_Data\Tax Data.
        tmpStr = CommonObj.get_regFilePath_fromDll
        Path = Mid(tmpStr, 1, InStrRev(tmpStr, "\") - 1)

        Path = Mid(Path, 1, InStrRev(Path, "\") - 1)

        data_folder_path = Path & "\Welrezo_Data\Tax Data"

        If Not fs.FolderExists(data_folder_path) Then
            Call CreateFolderRecursive(data_folder_path)
        End If

        Call save_Data_Path(False, False)

        Dim TmpDrv As String
        ' For a UNC path, the drive letter is taken as the first character of the segment after
        ' the server name. For example, \\srv\Cshare\x yields C, which triggers the same warning
        ' as a local C: drive.
        If Mid(data_folder_path, 1, 2) = "\\" Then
            TmpDrv = Mid(data_folder_path, InStr(1, data_folder_path, "\\") + 2)
            TmpDrv = Mid(TmpDrv, InStr(1, TmpDrv, "\") + 1, 1)
        Else
            TmpDrv = (Mid(data_folder_path, 1, 1))
        End If

        If UCase(Trim(TmpDrv)) = "C" Then
            MsgWelrezo("1479", "", "", "")
        End If
        fs = Nothing

        Exit Sub
ErrorHandler:
        msglog(Err.Description & Space(10) & "DecideDataPath", False, True)

    End Sub

    ''' <summary>
    ''' Only fixed drives other than the Windows drive and C are considered. The first one whose
    ''' free space exceeds RequiredSize is returned at once. Otherwise the function returns the
    ''' drive with the most free space seen, or "" if none qualify. For example, with 50 required, D
    ''' at 20 and E at 80, E is returned.
    ''' </summary>
    Function GetNonWindowFreeDrive(ByRef RequiredSize As Double, Optional ByRef MiscSearchPath As String = "") As String

        On Error GoTo ErrorHandler
        Dim D As Scripting.Drive
        Dim FreeSpace As Double
        Dim FreeSize As Double
        Dim Drv As String

        Dim tmpDrv As String
        Dim driveName As String = ""
        Dim fs As New Scripting.FileSystemObject

        tmpDrv = fs.GetDriveName(fs.GetSpecialFolder(SpecialFolderConst.WindowsFolder).Path)
        For Each D In fs.Drives
            Drv = fs.GetDriveName(D.Path)

            If D.DriveType = DriveTypeConst.Fixed Then
                If Drv <> tmpDrv And UCase(Mid(Drv, 1, 1)) <> "C" Then

                    FreeSize = fs.GetDrive(Drv).FreeSpace

                    If FreeSize > FreeSpace Then
                        FreeSpace = FreeSize
                        driveName = Drv
                    End If

                    If FreeSize > RequiredSize Then
                        GetNonWindowFreeDrive = Drv
                        fs = Nothing
                        Exit Function
                    End If
                End If
            End If
        Next D

        GetNonWindowFreeDrive = driveName

        ' When a search path is given, the Windows drive wins if it has more free space than the
        ' best candidate found.
        If MiscSearchPath <> "" Then
            If fs.GetDrive(tmpDrv).FreeSpace > FreeSpace Then
                GetNonWindowFreeDrive = tmpDrv
            End If
        End If

        fs = Nothing
    Exit Function
ErrorHandler:
        GetNonWindowFreeDrive = ""

        msglog(Err.Description & Space(10) & "GetNonWindowFreeDrive", False, True)
    End Function


    ''' <summary>
    ''' The function returns True only when MIS.mdb, Employee.mdb and userlist.mdb all exist in the
    ''' folder. Any missing file, or any error, leaves the default False.
    ''' </summary>
    Private Function ValidateMiscDb(ByRef MiscDbFold As String) As Boolean
        On Error GoTo ErrorHandler

        Dim fs As New Scripting.FileSystemObject

        If fs.FileExists(MiscDbFold & "\MIS.mdb") = False Then
            Exit Function
        End If
        If fs.FileExists(MiscDbFold & "\Employee.mdb") = False Then
            Exit Function
        End If
        If fs.FileExists(MiscDbFold & "\userlist.mdb") = False Then
            Exit Function
        End If

        ValidateMiscDb = True

        fs = Nothing


        Exit Function
ErrorHandler:

        msglog(Err.Description & Space(10) & "ValidateMiscDb", False, True)
    End Function

    Private Sub grid_to_file(ByRef msfg As AxwingridCAERPV1.Axwingrid, ByRef f_name As String)
        On Error GoTo ErrorHandler
        Dim ctr As Integer
        Dim fl As Integer
        Dim OpenFl As Integer

        ' The array has ten slots but only slots 0 to 4 are filled, so every record is written
        ' with five trailing empty strings.
        Dim MStr(9) As String
        Dim fs As New Scripting.FileSystemObject
        ' Any existing file is deleted first, because a binary write would otherwise leave old
        ' bytes beyond the new data.
        If fs.FileExists(f_name) Then
            DeleteFileNew(f_name, "grid_to_file", "")
        End If
        fl = FreeFile()
        FileOpen(fl, f_name, OpenMode.Binary, OpenAccess.Write, OpenShare.Shared)
        OpenFl = fl


        ' Row 0 is skipped as the header. Each data row is written as one record, sequentially,
        ' taking columns 7, 9, 10, 11 and 6 in that order.
        For ctr = 1 To msfg.Rows - 1
            MStr(0) = msfg.TextMatrix(ctr, 7)
            MStr(1) = msfg.TextMatrix(ctr, 9)
            MStr(2) = msfg.TextMatrix(ctr, 10)
            MStr(3) = msfg.TextMatrix(ctr, 11)
            MStr(4) = msfg.TextMatrix(ctr, 6)
            FilePut(fl, MStr)

        Next

        FileClose(fl)
        OpenFl = 0
        fs = Nothing

        Exit Sub
ErrorHandler:
        msglog(Err.Description & Space(10) & "grid_to_file", False, True)
        If OpenFl <> 0 Then
            FileClose(OpenFl)

        End If

    End Sub

End Class
