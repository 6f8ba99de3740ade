' Checks whether the data path can be moved from one folder to another and, if it can, takes the
' MIS databases of both folders for the move. ChkAndContinueDPMerge runs the checks in order: free
' disk space, a running user list database, helper utilities open on other PCs, MIS files in use,
' and then it claims each MIS database through MakeCommonMISBusy. Each failure collects text in
' Infont and ends in one MsgWelrezo call. It temporarily changes the shared MISRenameTxt,
' MISMDBname and TempMISMDBname names and always puts them back. If any MIS database cannot be
' claimed, RenametempCommonMisBack undoes the Temp*.mdb renames in both folders before the user is
' told.
Option Explicit On
Imports System.IO
Imports System.ServiceModel
Partial Friend Class frmOptions
    Inherits System.Windows.Forms.Form
#Region "Variables"
#End Region
#Region "Ctrl + O shortcut  - Change Data Path Related modules"

    ''' <summary>
    ''' Returns True only when the move may go ahead. An identical path (ignoring case) or a missing
    ''' old folder skips every check, so Infont stays empty and the result is True.
    ''' </summary>
    Private Function ChkAndContinueDPMerge(ByVal Old_Data_Path As String, ByVal New_Data_Path As String) As Boolean
        ' Any runtime error jumps to ErrHand, which sets no result, so the Boolean function
        ' returns its default of False without showing a message.
        On Error GoTo ErrHand
        Dim fs As Scripting.FileSystemObject
        Dim new_free_size As Object
        Dim old_folder_size As Object
        Dim new_folder_size As Object = ""
        Dim Infont As String = ""
        Dim OldDataExist As Boolean
        Dim NewDataExist As Boolean
        Dim Srno(9) As String
        Dim FreeSpaceInTmp As Boolean
        Dim FreeSpaceInNew As Boolean
        Dim SpecialFolder As Object
        Dim DrvName As String = ""
        ' These are snapshots of the shared MIS file names, so that each temporary switch below,
        ' and the error handler, can put back the caller's names.
        Dim CurrentMISRenameTxt As String = MISRenameTxt
        Dim CurrentMISMDBName As String = MISMDBname
        Dim CurrentTempMISMDBname As String = TempMISMDBname
        Dim OldBackUpDataPath As String
        Dim OldZIPDataPath As String

        If UCase(Old_Data_Path) <> UCase(New_Data_Path) Then
            fs = New Scripting.FileSystemObject
            If fs.FolderExists(Old_Data_Path) Then
                old_folder_size = fs.GetFolder(Old_Data_Path).Size
                If fs.FolderExists(New_Data_Path) Then
                    new_folder_size = fs.GetFolder(New_Data_Path).Size
                End If
                DrvName = fs.GetDriveName(New_Data_Path)
                new_free_size = fs.GetDrive(DrvName).FreeSpace
                'checking folder size in New path
                If new_free_size <= old_folder_size Then
                    ' The whole old folder must fit on the target drive. For example, with a 5 GB
                    ' old folder and 4 GB free on the target drive, this flag is set and message
                    ' 1081 is shown.
                    FreeSpaceInNew = True
                End If
                'checking folder size in Temp 
                SpecialFolder = fs.GetDriveName(fs.GetSpecialFolder(2).Path)
                ' GetSpecialFolder(2) is the temporary folder. The temp drive check runs only when
                ' the new folder exists and is not empty, which also guarantees that
                ' new_folder_size was given a numeric size before it is added below.
                If fs.FolderExists(New_Data_Path) AndAlso fs.GetFolder(New_Data_Path).Size <> 0 Then
                    ' The temp drive must hold both folders together. For example, with a 5 GB old
                    ' folder, a 3 GB new folder and 6 GB free on the temp drive, 6 <= 8 sets
                    ' FreeSpaceInTmp.
                    If fs.GetDrive(SpecialFolder).FreeSpace <= (old_folder_size + new_folder_size) Then
                        FreeSpaceInTmp = True
                    End If
                End If

                ' The combined case is tested first so the user gets one message naming both
                ' drives instead of only the first shortage found.
                If FreeSpaceInTmp And FreeSpaceInNew Then
                    ' The colon is stripped from the drive names, so "D:" becomes "D" before it is
                    ' passed as the DpShiftDrv value.
                    Call MsgWelrezo("1083", "DpShiftDrv|TmpBkupDrv", Replace(DrvName, ":", "", 1, -1, CompareMethod.Binary) & "|" & Replace(SpecialFolder, ":", "", 1, -1, CompareMethod.Binary), "")
                    ChkAndContinueDPMerge = False
                    fs = Nothing
                    Exit Function
                ElseIf FreeSpaceInTmp Then
                    Call MsgWelrezo("1082", "TmpBkupDrv", Replace(SpecialFolder, ":", "", 1, -1, CompareMethod.Binary), "")
                    ChkAndContinueDPMerge = False
                    fs = Nothing
                    Exit Function
                ElseIf FreeSpaceInNew Then
                    Call MsgWelrezo("1081", "DpShiftDrv", Replace(DrvName, ":", "", 1, -1, CompareMethod.Binary), "")
                    ChkAndContinueDPMerge = False
                    fs = Nothing
                    Exit Function
                End If

                ' This is checked only after the space checks pass. A user list database that is
                ' still running in the new folder blocks the move.
                If chkNewDPUserlistMdbRunning(New_Data_Path) Then
                    Call MsgWelrezo("1153", "", "", "")
                    ChkAndContinueDPMerge = False
                    fs = Nothing
                    Exit Function
                End If

                ' The variable names do not match their use here: OldBackUpDataPath receives the
                ' result for the new folder and OldZIPDataPath the result for the old one. Both
                ' are reused as scratch text for each of the three utility marker files.
                OldBackUpDataPath = UtilityNowUsingPC(New_Data_Path & "\OtherData\ConBillInfo.txt")
                OldZIPDataPath = UtilityNowUsingPC(Old_Data_Path & "\OtherData\ConBillInfo.txt")
                ' The two results are joined as "A, B", with the new folder's result first. Both
                ' variables are cleared after use so the next marker file starts empty.
                If Trim(OldZIPDataPath) <> "" Then
                    If OldBackUpDataPath <> "" Then
                        OldBackUpDataPath = OldBackUpDataPath & ", " & OldZIPDataPath
                    Else
                        OldBackUpDataPath = OldZIPDataPath
                    End If
                    OldZIPDataPath = ""
                End If
                If OldBackUpDataPath <> "" Then
                    ' Keep the backtick markers exactly as written. They are passed to MsgWelrezo
                    ' as part of the message text.
                    If InStr(1, OldBackUpDataPath, ",") = 0 Then
                        ' The verb is chosen by whether a comma is present, so a joined result
                        ' reads "are kept open" and a single one reads "is kept open".
                        Infont = "`$`bold=true`$`'Billing Utility'`$` `$` is kept open in pc " & OldBackUpDataPath
                    Else
                        Infont = "`$`bold=true`$`'Billing Utility'`$` `$` are kept open in pc " & OldBackUpDataPath
                    End If
                    OldBackUpDataPath = ""
                End If

                ' Same pattern for the second utility. A vbCrLf is added only when earlier text
                ' exists, so each utility gets its own line.
                OldBackUpDataPath = UtilityNowUsingPC(New_Data_Path & "\OtherData\ConReadPdfInfo.txt")
                OldZIPDataPath = UtilityNowUsingPC(Old_Data_Path & "\OtherData\ConReadPdfInfo.txt")
                If Trim(OldZIPDataPath) <> "" Then
                    If OldBackUpDataPath <> "" Then
                        OldBackUpDataPath = OldBackUpDataPath & ", " & OldZIPDataPath
                    Else
                        OldBackUpDataPath = OldZIPDataPath
                    End If
                    OldZIPDataPath = ""
                End If
                If OldBackUpDataPath <> "" Then
                    If Infont <> "" Then
                        Infont = Infont & vbCrLf
                    End If
                    If InStr(1, OldBackUpDataPath, ",") = 0 Then
                        Infont = Infont & "`$`bold=true`$`'143(1) Intimation Utility'`$` `$` is kept open in pc " & OldBackUpDataPath
                    Else
                        Infont = Infont & "`$`bold=true`$`'143(1) Intimation Utility'`$` `$` are kept open in pc " & OldBackUpDataPath
                    End If
                    OldBackUpDataPath = ""
                End If

                OldBackUpDataPath = UtilityNowUsingPC(New_Data_Path & "\OtherData\MassPan.txt")
                OldZIPDataPath = UtilityNowUsingPC(Old_Data_Path & "\OtherData\MassPan.txt")
                If Trim(OldZIPDataPath) <> "" Then
                    If OldBackUpDataPath <> "" Then
                        OldBackUpDataPath = OldBackUpDataPath & ", " & OldZIPDataPath
                    Else
                        OldBackUpDataPath = OldZIPDataPath
                    End If
                    OldZIPDataPath = ""
                End If
                If OldBackUpDataPath <> "" Then
                    If Infont <> "" Then
                        Infont = Infont & vbCrLf
                    End If
                    If InStr(1, OldBackUpDataPath, ",") = 0 Then
                        Infont = Infont & "`$`bold=true`$`'MassPAN Validation'`$` `$` is kept open in pc " & OldBackUpDataPath
                    Else
                        Infont = Infont & "`$`bold=true`$`'MassPAN Validation'`$` `$` are kept open in pc " & OldBackUpDataPath
                    End If
                    OldBackUpDataPath = ""
                End If

                ' A folder counts as busy if either its normal MIS database (False) or its static
                ' one (True) is in use.
                OldDataExist = ISCommonMISBusy(Old_Data_Path, False) Or ISCommonMISBusy(Old_Data_Path, True)
                NewDataExist = ISCommonMISBusy(New_Data_Path, False) Or ISCommonMISBusy(New_Data_Path, True)
                Dim Software_Name As String = ""
                Dim oldDataRecreate, NewDataRecreate As Boolean
                ' The second check runs only when nothing was busy under the current names. It
                ' switches the shared names to the set chosen by GST_Software, checks only the
                ' non-static database, and restores the names right away, so later code sees the
                ' caller's names again.
                If Not OldDataExist And Not NewDataExist Then
                    If GST_Software = 0 Then
                        MISRenameTxt = "GSTMISRename.txt"
                        MISMDBname = "GSTMIS.mdb"
                        TempMISMDBname = "TempGSTMIS.mdb"
                        Software_Name = "GST"
                    Else
                        MISRenameTxt = "CommonMISRename.txt"
                        MISMDBname = "CommonMIS.mdb"
                        TempMISMDBname = "TempCommonMIS.mdb"
                        Software_Name = "CA-ERP"
                    End If
                    oldDataRecreate = ISCommonMISBusy(Old_Data_Path, False)
                    NewDataRecreate = ISCommonMISBusy(New_Data_Path, False)
                    MISRenameTxt = CurrentMISRenameTxt
                    MISMDBname = CurrentMISMDBName
                    TempMISMDBname = CurrentTempMISMDBname
                End If
                ' Busy files under the current names take priority in the wording. The
                ' GST_Software name set is reported, with Software_Name added, only when the first
                ' check found nothing.
                If OldDataExist Or NewDataExist Or oldDataRecreate Or NewDataRecreate Then
                    If Infont <> "" Then
                        Infont = Infont & vbCrLf
                    End If
                    If OldDataExist Or NewDataExist Then
                        If OldDataExist And NewDataExist Then
                            Infont = Infont & "Some files in `$`bold=true`$`" & New_Data_Path & "`$` `$` and `$`bold=true`$`" & Old_Data_Path & "`$` `$` are being used either by 'Recreate MIS' or 'Restore MIS' utility."
                        ElseIf OldDataExist Then
                            Infont = Infont & "Some files in `$`bold=true`$`" & Old_Data_Path & "`$` `$` is being used either by 'Recreate MIS' or 'Restore MIS' utility."
                        ElseIf NewDataExist Then
                            Infont = Infont & "Some files in `$`bold=true`$`" & New_Data_Path & "`$` `$` is being used either by 'Recreate MIS' or 'Restore MIS' utility."
                        End If
                    Else
                        If oldDataRecreate And NewDataRecreate Then
                            Infont = Infont & "Some files in `$`bold=true`$`" & New_Data_Path & "`$` `$` and `$`bold=true`$`" & Old_Data_Path & "`$` `$` are being used either by 'Recreate MIS' or 'Restore MIS' utility in " & Software_Name & " software."
                        ElseIf oldDataRecreate Then
                            Infont = Infont & "Some files in `$`bold=true`$`" & Old_Data_Path & "`$` `$` is being used either by 'Recreate MIS' or 'Restore MIS' utility in " & Software_Name & " software."
                        ElseIf NewDataRecreate Then
                            Infont = Infont & "Some files in `$`bold=true`$`" & New_Data_Path & "`$` `$` is being used either by 'Recreate MIS' or 'Restore MIS' utility in " & Software_Name & " software."
                        End If
                    End If
                End If

                ' Every blocker found so far is reported together in one message 1084, before any
                ' database is claimed, so nothing needs undoing on this exit.
                If Trim(Infont) <> "" Then
                    Infont = Infont & vbCrLf & vbCrLf & "Please `$`bold=true`$`close the utility(s)`$``$` mentioned above and then try to shift the data path."
                    ChkAndContinueDPMerge = False
                    Call MsgWelrezo("1084", "msgStr", Infont, "")
                    fs = Nothing
                    Exit Function
                End If

                ' New folder databases are claimed only when bit 0 of DatabaseType is clear. The
                ' old folder databases below are claimed in every case.
                If (DatabaseType And 1) <> 1 Then
                    If fs.FileExists(New_Data_Path & "\OtherData\" & MISMDBname) Then
                        If Not MakeCommonMISBusy(New_Data_Path, False, False) Then
                            ' This is assigned rather than appended, which is safe because Infont
                            ' is empty at this point. Several failures in the new folder still
                            ' name that folder only once.
                            Infont = "`$`bold=true`$`" & New_Data_Path & "`$` `$`"
                        Else
                            ' Once the database under the current names is claimed, the database
                            ' under the GST_Software name set is claimed as well, with the shared
                            ' names switched only for that call.
                            If GST_Software = 0 Then
                                MISRenameTxt = "GSTMISRename.txt"
                                MISMDBname = "GSTMIS.mdb"
                                TempMISMDBname = "TempGSTMIS.mdb"
                            Else
                                MISRenameTxt = "CommonMISRename.txt"
                                MISMDBname = "CommonMIS.mdb"
                                TempMISMDBname = "TempCommonMIS.mdb"
                            End If
                            If Not MakeCommonMISBusy(New_Data_Path, False, False) Then
                                Infont = "`$`bold=true`$`" & New_Data_Path & "`$` `$`"
                            End If
                            MISRenameTxt = CurrentMISRenameTxt
                            MISMDBname = CurrentMISMDBName
                            TempMISMDBname = CurrentTempMISMDBname
                        End If
                    End If
                    ' The static MIS database is claimed separately, with the third argument True.
                    If fs.FileExists(New_Data_Path & "\OtherData\StaticMIS.mdb") Then
                        If Not MakeCommonMISBusy(New_Data_Path, False, True) Then
                            Infont = "`$`bold=true`$`" & New_Data_Path & "`$` `$`"
                        End If
                    End If
                End If
                ' The old folder failures are appended with " and " so a combined message reads
                ' "new and old". The same folder can appear more than once if several claims fail.
                If fs.FileExists(Old_Data_Path & "\OtherData\" & MISMDBname) Then
                    If Not MakeCommonMISBusy(Old_Data_Path, False, False) Then
                        If Infont <> "" Then
                            Infont = Infont & " and "
                        End If
                        Infont = Infont & "`$`bold=true`$`" & Old_Data_Path & "`$` `$`"
                    Else
                        If GST_Software = 0 Then
                            MISRenameTxt = "GSTMISRename.txt"
                            MISMDBname = "GSTMIS.mdb"
                            TempMISMDBname = "TempGSTMIS.mdb"
                        Else
                            MISRenameTxt = "CommonMISRename.txt"
                            MISMDBname = "CommonMIS.mdb"
                            TempMISMDBname = "TempCommonMIS.mdb"
                        End If
                        If Not MakeCommonMISBusy(Old_Data_Path, False, False) Then
                            If Infont <> "" Then
                                Infont = Infont & " and "
                            End If
                            Infont = Infont & "`$`bold=true`$`" & Old_Data_Path & "`$` `$`"
                        End If
                        MISRenameTxt = CurrentMISRenameTxt
                        MISMDBname = CurrentMISMDBName
                        TempMISMDBname = CurrentTempMISMDBname
                    End If
                End If
                If fs.FileExists(Old_Data_Path & "\OtherData\StaticMIS.mdb") Then
                    If Not MakeCommonMISBusy(Old_Data_Path, False, True) Then
                        If Infont <> "" Then
                            Infont = Infont & " and "
                        End If
                        Infont = Infont & "`$`bold=true`$`" & Old_Data_Path & "`$` `$`"
                    End If
                End If
                If Trim(Infont) <> "" Then
                    ' This undoes the Temp*.mdb renames for the normal and the static databases in
                    ' both folders. It also deletes the three utility marker files in the new
                    ' folder.
                    RenametempCommonMisBack(Old_Data_Path, New_Data_Path, False)
                    RenametempCommonMisBack(Old_Data_Path, New_Data_Path, True)
                    ' The collected folder list is wrapped in the final message text, which
                    ' reaches the user through the same 1084 call below.
                    Infont = "`$`bold=true`$`MIS utility`$` `$` of " & Infont & " is kept open by another user." & vbCrLf & "Please `$`bold=true`$`close the utility`$` `$` and then try to shift the data path."
                End If

            End If
        End If

        ' An empty Infont means every check passed. On a True result the databases claimed above
        ' stay claimed.
        If Trim(Infont) = "" Then
            ChkAndContinueDPMerge = True
        Else
            ChkAndContinueDPMerge = False
            Call MsgWelrezo("1084", "msgStr", Infont, "")
        End If

        fs = Nothing
        Exit Function
ErrHand:
        fs = Nothing
        ' The error is only logged, and the shared names are restored because an error can occur
        ' while they are switched.
        Call msglog(Err.Description & Space(10) & "ChkAndContinueDPMerge", False, True)
        MISRenameTxt = CurrentMISRenameTxt
        MISMDBname = CurrentMISMDBName
        TempMISMDBname = CurrentTempMISMDBname
    End Function

    ''' <summary>
    ''' Restores any MIS database left under its Temp name in either folder and deletes the matching
    ''' rename text file. IsStatic selects the static database instead of the normal ones.
    ''' </summary>
    Private Sub RenametempCommonMisBack(ByVal Old_Data_Path As String, ByVal New_Data_Path As String, Optional ByVal IsStatic As Object = False)
        On Error GoTo ErrHand
        Dim fs As New Scripting.FileSystemObject
        Dim MDBName As String
        Dim RenameTxtName As String
        Dim TempMDBName As String

        ' The normal databases are restored twice: first under the current shared names, then
        ' under the name set chosen by GST_Software. Either set left renamed by
        ' ChkAndContinueDPMerge is recovered. When the two sets match, the second pass finds no
        ' Temp file.
        If IsStatic = False Then
            If fs.FileExists(New_Data_Path & "\OtherData\" & TempMISMDBname) Then
                ' Rename overwrites nothing. It assumes the plain .mdb name is free. The lowercase
                ' "otherdata" still names the same folder because Windows paths ignore case.
                Rename(New_Data_Path & "\OtherData\" & TempMISMDBname, New_Data_Path & "\otherdata\" & MISMDBname)
                Call DeleteFileNew(New_Data_Path & "\OtherData\" & MISRenameTxt, "RenameTempCommonMIS", "")
            End If
            If fs.FileExists(Old_Data_Path & "\OtherData\" & TempMISMDBname) Then
                Rename(Old_Data_Path & "\OtherData\" & TempMISMDBname, Old_Data_Path & "\otherdata\" & MISMDBname)
                Call DeleteFileNew(Old_Data_Path & "\OtherData\" & MISRenameTxt, "RenameTempCommonMIS", "")
            End If
            If GST_Software = 0 Then
                RenameTxtName = "GSTMISRename.txt"
                MDBName = "GSTMIS.mdb"
                TempMDBName = "TempGSTMIS.mdb"
            Else
                RenameTxtName = "CommonMISRename.txt"
                MDBName = "CommonMIS.mdb"
                TempMDBName = "TempCommonMIS.mdb"
            End If
            If fs.FileExists(New_Data_Path & "\OtherData\" & TempMDBName) Then
                Rename(New_Data_Path & "\OtherData\" & TempMDBName, New_Data_Path & "\otherdata\" & MDBName)
                Call DeleteFileNew(New_Data_Path & "\OtherData\" & RenameTxtName, "RenameTempCommonMIS", "")
            End If
            If fs.FileExists(Old_Data_Path & "\OtherData\" & TempMDBName) Then
                Rename(Old_Data_Path & "\OtherData\" & TempMDBName, Old_Data_Path & "\otherdata\" & MDBName)
                Call DeleteFileNew(Old_Data_Path & "\OtherData\" & RenameTxtName, "RenameTempCommonMIS", "")
            End If
        Else
            ' The static database has one fixed name set, so one pass per folder is enough.
            If fs.FileExists(New_Data_Path & "\OtherData\TempStaticMIS.mdb") Then
                Rename(New_Data_Path & "\OtherData\TempStaticMIS.mdb", New_Data_Path & "\otherdata\StaticMIS.mdb")
                Call DeleteFileNew(New_Data_Path & "\OtherData\StaticMISRename.txt", "RenameTempCommonMIS", "")
            End If
            If fs.FileExists(Old_Data_Path & "\OtherData\TempStaticMIS.mdb") Then
                Rename(Old_Data_Path & "\OtherData\TempStaticMIS.mdb", Old_Data_Path & "\otherdata\StaticMIS.mdb")
                Call DeleteFileNew(Old_Data_Path & "\OtherData\StaticMISRename.txt", "RenameTempCommonMIS", "")
            End If
        End If

        ' These marker files are deleted in the new folder only, and whichever IsStatic value is
        ' passed. Calling the method twice simply finds them already gone the second time.
        If fs.FileExists(New_Data_Path & "\OtherData\ConBillInfo.txt") Then
            Call DeleteFileNew(New_Data_Path & "\OtherData\ConBillInfo.txt", "RenametempCommonMisBack", "")
        End If
        If fs.FileExists(New_Data_Path & "\OtherData\ConReadPdfInfo.txt") Then
            Call DeleteFileNew(New_Data_Path & "\OtherData\ConReadPdfInfo.txt", "RenametempCommonMisBack", "")
        End If
        If fs.FileExists(New_Data_Path & "\OtherData\MassPan.txt") Then
            Call DeleteFileNew(New_Data_Path & "\OtherData\MassPan.txt", "RenametempCommonMisBack", "")
        End If

        fs = Nothing
        Exit Sub
' An error stops the remaining renames and deletions, so later files in the sequence can stay
' renamed. The error is only logged.
ErrHand:
        fs = Nothing
        Call msglog(Err.Description & Space(10) & "RenametempCommonMisBack", False, True)
    End Sub

#End Region
End Class
