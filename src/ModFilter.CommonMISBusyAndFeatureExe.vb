' These procedures extend ModFilter with helpers that share no state beyond module-level globals.
' MakeCommonMISBusy and ISCommonMISBusy form a file-based lock on a shared MIS database: the first
' renames the database to a temporary name and writes a marker file, and the second reads that
' marker to decide whether the lock can be reclaimed. CheckAndCallFeatureExe builds a command
' string and hands a feature request to the update executable. The remaining routines format a
' forms grid, build keys, browse folders, reset the working directory and clean up a TDS
' sub-window. Each routine catches its own errors and logs them through msglog with its name
' appended, instead of raising them.
Option Strict Off
Option Explicit On
Imports ADODB
Imports Microsoft.VisualBasic.Compatibility
Imports Scripting
Partial Module ModFilter

    ''' <summary>
    ''' Maps a colour name to an RTF colour-table entry before applying it. The match ignores case
    ''' and surrounding spaces, so " gray " selects 153 per channel. Any other name leaves the files
    ''' untouched.
    ''' </summary>
    Public Sub BorderColorSettings(ByRef BorderColor As String, ByRef pBar As ProgressBar)
        On Error GoTo Errhand

        Dim strbordercolorforword As String
        If UCase(Trim(BorderColor)) = "BLACK" Then
            strbordercolorforword = "\red0\green0\blue0"
            Call ApplyBorderColorForFiles(strbordercolorforword, pBar)
        ElseIf UCase(Trim(BorderColor)) = "GREY" Or UCase(Trim(BorderColor)) = "GRAY" Then
            strbordercolorforword = "\red153\green153\blue153"
            Call ApplyBorderColorForFiles(strbordercolorforword, pBar)
        End If
        Exit Sub
Errhand:
        Dim errString As String
        errString = Err.Description + Space(10) + "BorderColorSettings"
        msglog(errString)
    End Sub
    ''' <summary>
    ''' Returns the chosen folder path, or an empty string when the dialog is cancelled or an error
    ''' is logged.
    ''' </summary>
    Public Function BrowseFolder(ByVal fbdialog As FolderBrowserDialog, ByRef Titre As String, Optional ByRef BrowseWhat As String = "", Optional ByRef FolderPath As String = "", Optional ByVal bJustPC As Byte = 0) As String
        On Error GoTo Errhand

        Dim oShell, oFolder As String
        Dim FSO As New FileSystemObject
        oFolder = ""
        fbdialog.Description = Titre
        If FolderPath <> "" Then
            ' The starting folder is preselected only if it exists on disk, unless bJustPC = 1
            ' forces it.
            If FSO.FolderExists(FolderPath) Or bJustPC = 1 Then fbdialog.SelectedPath = FolderPath
            FSO = Nothing
        End If

        If fbdialog.ShowDialog() = DialogResult.Cancel Then
            BrowseFolder = oFolder
        Else
            BrowseFolder = fbdialog.SelectedPath
        End If
        Exit Function
Errhand:
        Dim errString As String
        errString = Err.Description + Space(10) + "BrowseFolder"
        msglog(errString)
        BrowseFolder = oFolder
    End Function

    ''' <summary>
    ''' Fills a new last column of MDIItax.MSFGforms with one value per row. Each value comes from
    ''' the row's formula, with column 3 used as the fallback, and is then shaped by the row's
    ''' column-1 code. It returns True only when every row is processed; cancellation or an error
    ''' leaves the default False.
    ''' </summary>
    Function challan_gridfortmat(ByRef ProgressBar1 As ProgressBar) As Boolean
        On Error GoTo errhand
        Dim spos As Integer
        Dim v As Integer
        Dim ckdvalue As String
        Dim formvalue As String
        Dim i As Integer
        Dim j As Integer
        Dim temp As String
        Dim nt As Double
        Dim stm As String
        ' Adds the output column first, so the cancel path below must remove it again to restore
        ' the grid.
        MDIItax.MSFGforms.Cols = MDIItax.MSFGforms.Cols + 1
        For i = 0 To MDIItax.MSFGforms.Rows - 1
            System.Windows.Forms.Application.DoEvents()
            ' can_pro is polled after DoEvents so a user cancel stops the loop; the flag is
            ' cleared so the next run starts fresh.
            If can_pro Then
                MDIItax.MSFGforms.Cols = MDIItax.MSFGforms.Cols - 1
                can_pro = False
                Exit Function
            End If
            ckdvalue = UCase(Trim(MDIItax.MSFGforms.TextMatrix(i, 1)))
            If ckdvalue <> "" Then
                ' Column 1 has the form "code:mask". For example, "C~11NT~:1101" gives the code
                ' "C~11NT~" and the mask "1101"; with no colon the whole text is the code and no
                ' mask applies.
                If InStr(1, ckdvalue, ":") > 0 Then
                    formvalue = Mid(ckdvalue, 1, InStr(1, ckdvalue, ":") - 1)
                    ckdvalue = Mid(ckdvalue, InStr(1, ckdvalue, ":") + 1)
                Else
                    formvalue = ckdvalue
                End If
                frow = 0
                temp = get_result_from_formula(frmmain.msfg1, Trim(MDIItax.MSFGforms.TextMatrix(i, 2)))
                ' A blank or "0" formula result falls back to the literal in column 3. A single
                ' space keeps the cell from being empty.
                If Trim(temp) = "" Or Trim(temp) = "0" Then temp = Trim(MDIItax.MSFGforms.TextMatrix(i, 3))
                If Trim(temp) = "" Then temp = " "
                ' A leading "C" on the code means the value is uppercased; the "C" is stripped
                ' before the code is compared further.
                If Mid(formvalue, 1, 1) = "C" Then
                    temp = UCase(temp)
                    formvalue = Mid(formvalue, 2)
                End If
                ' nt carries the "~11NT~" row's number to later "~18SU" and "~19SU" rows, so such
                ' a row must come before them in the grid.
                If formvalue = "~11NT~" Then
                    nt = Val(temp)
                End If
                If InStr(1, formvalue, "~18SU") > 0 Then
                
                    temp = convert(nt)
                
                    temp = splitvalu(temp, formvalue)
                
                End If
                If InStr(1, formvalue, "~19SU") > 0 Then
                    temp = NumToWord(nt)
                End If
                ' The mask applies only when it is exactly as long as the value; every "0"
                ' position deletes that character. For "ABCD" with "1010", the first pass removes
                ' B (giving "ACD" and "110") and the second removes D, leaving "AC".
                If ckdvalue <> "" And Len(temp) = Len(ckdvalue) Then
                    spos = InStr(1, ckdvalue, "0")
                    Do While spos <> 0
                        temp = Mid(temp, 1, spos - 1) & Mid(temp, spos + 1)
                        ckdvalue = Mid(ckdvalue, 1, spos - 1) & Mid(ckdvalue, spos + 1)
                        spos = InStr(spos, ckdvalue, "0")
                    Loop
                End If
                ProgressBar1.Value = ProgressBar1.Value + 1
                MDIItax.MSFGforms.TextMatrix(i, MDIItax.MSFGforms.Cols - 1) = temp
            End If
        Next
        challan_gridfortmat = True
        Exit Function
errhand:
        Dim errString As String
        errString = Err.Description + " challan_gridfortmat "
        msglog(errString)
    End Function
    ''' <summary>
    ''' Inserts the serial number (if any), option and copy character right after the last "-" of
    ''' the key. For example, "AB-CD-EF" with slNo "7", option "X" and char "1" gives
    ''' "AB-CD-7-X1EF"; with a blank slNo it gives "AB-CD-X1EF". A key with no "-" returns an empty
    ''' string.
    ''' </summary>
    Public Function ChangeComputerKey(ByVal strOption As String, ByVal strcomp_key As String, ByVal curCopyChar As String, ByRef slNo As String) As String
        On Error GoTo Errhand
        Dim ikeyIndex As Integer
        ChangeComputerKey = ""
        ikeyIndex = InStrRev(strcomp_key, "-")
        If ikeyIndex > 0 Then
            If Trim(slNo) <> "" Then
                ChangeComputerKey = Mid(strcomp_key, 1, ikeyIndex) & slNo & "-" & strOption & curCopyChar & Mid(strcomp_key, ikeyIndex + 1)
            Else
                ChangeComputerKey = Mid(strcomp_key, 1, ikeyIndex) & strOption & curCopyChar & Mid(strcomp_key, ikeyIndex + 1)
            End If
        End If
        Exit Function
Errhand:
        Dim ErrString As String
        ErrString = Err.Description & Space(10) & "ChangeComputerKey"
        msglog(ErrString)
    End Function

    '''''''''''''''''''''''''''''
    Public Function ISCommonMISBusy(ByVal sDPPath As String, Optional ByVal IsStatic As Boolean = False) As Boolean
        'This function looks for tempMIS.mdb,If found,check renametxt otherwise rename tempMIS.mdb as MIS.mdb
        On Error GoTo Errhand

        '/////////////////////////////////////////////////////////
        Dim fs As New FileSystemObject
        ' Returns True when the MIS database is held by another PC today, or when it cannot be
        ' renamed back. In every other case it returns the default False.
        Dim f As Integer
        Dim fNum As Integer
        Dim f1(9) As String
        Dim sPCFound As String
        Dim sPCNameOnBusy As String
        Dim movToOLD As Boolean
        '/////////////////////////////////////////////////////////

        Dim ExstMiSFileName As String   ''added on 19/06/2009
        Dim ExstMisRnameFileName As String
        Dim strOLdPath As String
        Dim FrmOLDFileName As String
        Dim FrmRenameFileName As String
        Dim Backupfolderpath As String

        If IsStatic = False Then
            ExstMiSFileName = TempMISMDBname
            FrmOLDFileName = MISMDBname
            FrmRenameFileName = MISRenameTxt
            ' strOLdPath is the temporary file name without ".mdb"; it prefixes the timestamped
            ' archive names built below.
            strOLdPath = Mid(ExstMiSFileName, 1, InStr(1, ExstMiSFileName, ".mdb", vbTextCompare) - 1)
        Else
            ExstMiSFileName = "TempStaticMIS.mdb"
            FrmOLDFileName = "StaticMIS.mdb"
            FrmRenameFileName = "StaticMISRename.txt"
            strOLdPath = Mid(ExstMiSFileName, 1, InStr(1, ExstMiSFileName, ".mdb", vbTextCompare) - 1)
        End If
        If fs.fileexists(sDPPath & "\OtherData\" & ExstMiSFileName) = True Then
            'a temporary MIS file is found
            ExstMisRnameFileName = sDPPath & "\OtherData\" & FrmRenameFileName

            ' If both the temporary and the real database exist, the temporary copy is stale. It
            ' is archived under a timestamped name, and the marker file is deleted so the lock is
            ' cleared.
            If fs.FileExists(sDPPath & "\OtherData\" & FrmOLDFileName) = True Then
                Backupfolderpath = GetBackUpFolderPath()
                If Backupfolderpath <> "" Then
                    If fs.folderexists(Backupfolderpath & "\buck1\user_info") Then
                        FrmRenameFileName = Backupfolderpath & "\buck1\user_info\" & strOLdPath & Format(Now(), "dd-MMM-yyyy hh.mm.ss tt") & ".mdb"
                        MoveFileNew(sDPPath & "\OtherData\" & ExstMiSFileName, FrmRenameFileName, "ISCommonMISBusy1")
                        movToOLD = True
                    End If
                End If
                If Not movToOLD Then
                    MoveFileNew(sDPPath & "\OtherData\" & ExstMiSFileName, fs.GetSpecialFolder(2).Path & "\" & strOLdPath & Format(Now(), "dd-MMM-yyyy hh.mm.ss tt") & ".mdb", "ISCommonMISBusy1.1")
                End If
                If fs.FileExists(ExstMisRnameFileName) = True Then
                    DeleteFileNew(ExstMisRnameFileName, "ISCommonMISBusy3")
                End If
            Else
                If fs.FileExists(Sdppath & "\OtherData\" & FrmRenameFileName) Then 'busy1.txt is found
                    'Open Busy1.txt which has the pc_name and current_date
100:                f = FreeFile()
                    ' Reads the same ten-string array that MakeCommonMISBusy writes: index 0 holds
                    ' the PC name and index 1 the lock timestamp. fNum lets the error handler
                    ' close the file if the read fails.
                    FileOpen(f, Sdppath & "\OtherData\" & FrmRenameFileName, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)
                    fNum = f
102:                FileGet(f, f1)
103:                FileClose(f)
                    fNum = 0
104:                sPCFound = pcname()
105:                sPCNameOnBusy = f1(1)
107:                If DateDiff(DateInterval.Day, CDate(VB6.Format(sPCNameOnBusy, "DD-MMM-YYYY")), CDate(VB6.Format(Now(), "DD-MMM-YYYY"))) <> 0 Then
                        movToOLD = True
106:
                    Else
                        ' On the same day the lock can only be reclaimed by the PC that took it.
                        If UCase(Trim(sPCFound)) = UCase(Trim(f1(0))) Then
                            movToOLD = True
                        End If
                    End If
                Else
                    ' With a temporary database but no marker file, nothing records an owner, so
                    ' the lock is reclaimed.
                    movToOLD = True
                End If
                If movToOLD Then
                    ' Rename errors are caught inline so the code can fall back to MoveFileNew.
                    ' The error is logged without leaving the function.
                    On Error Resume Next
108:                Rename(sDPPath & "\OtherData\" & ExstMiSFileName, sDPPath & "\OtherData\" & FrmOLDFileName)
                    If Err.Number <> 0 Then
                        Dim renameErrString As String
                        renameErrString = Err.Description + Space(10) + "ISCommonMISBusy2 ERL=" & Erl()
                        msglog(renameErrString, False)
                        On Error GoTo Errhand
                        If Not MoveFileNew(sDPPath & "\OtherData\" & ExstMiSFileName, sDPPath & "\OtherData\" & FrmOLDFileName, "ISCommonMISBusy4") Then
                            ISCommonMISBusy = True
                        End If
                    End If
                    On Error GoTo Errhand
                Else
                    ISCommonMISBusy = True
                End If
            End If
        End If
        fs = Nothing

        Exit Function
Errhand:
        Dim errString As String
        errString = Err.Description & ",IsStatic:=" & IsStatic & Space(10) & "ISCommonMISBusy ERL=" & Erl()
        msglog(errString)
        If fNum <> 0 Then FileClose(fNum)
    End Function

    '''''''''''''''''''''''''''''
    Public Function MakeCommonMISBusy(ByVal sDPPath As String, Optional ByRef FromMISRecreation As Boolean = False, Optional ByRef IsStatic As Boolean = False) As Boolean
        ' Takes the lock by renaming the MIS database to its temporary name, then writes a marker
        ' file with this PC's name, the time and curdir1. ISCommonMISBusy later reads that marker
        ' to judge ownership.
        On Error GoTo Errhand
        Dim frenum As Integer, fNum As Integer
        Dim sRenameTxtFileName As String, sMISMdbname, OStempMisReName As String
        Dim f1(9) As String
        Dim fs As New FileSystemObject
        Dim ExitFunAftermsg As Boolean
        Dim sPCName As String
        If IsStatic Then
            sRenameTxtFileName = "StaticMISRename.txt"
            sMISMdbname = "StaticMIS.mdb"
            OStempMisReName = "TempStaticMIS.mdb"
        Else
            sRenameTxtFileName = MISRenameTxt
            sMISMdbname = MISMDBname
            OStempMisReName = TempMISMDBname
        End If
        sRenameTxtFileName = sDPPath & "\OtherData\" & sRenameTxtFileName
        sMISMdbname = sDPPath & "\OtherData\" & sMISMdbname
        ' A missing database counts as success, because there is nothing to lock.
        If fs.fileexists(sMISMdbname) = False Then
            MakeCommonMISBusy = True
            fs = Nothing
            Exit Function
        End If
        sPCName = pcname()
        If FromMISRecreation Then
            ' When called during MIS recreation, the data path and the MIS connection are reset
            ' before the file is renamed.
            UpdateDatapathMisData(False, False, IsStatic, False)
            SetMisConnection("")
        End If
        ''''''''''''''''''''''''''''''
101:    Rename(sMISMdbname, fs.GetParentFolderName(sMISMdbname) & "\" & OStempMisReName)
        ' The result is set right after the rename succeeds, so a later failure while writing the
        ' marker still returns True.
        MakeCommonMISBusy = True
102:    If fs.fileexists(sRenameTxtFileName) = True Then
            DeleteFileNew(sRenameTxtFileName, "MakeCommonMISBusy")
        End If
103:    f1(0) = sPCName
104:    f1(1) = Format(Now(), "dd-MMM-yyyy hh.mm.ss tt")
105:    f1(2) = curdir1
        Dim f As Integer
106:    f = FreeFile()
        ' Writes the array in Binary mode so FileGet in ISCommonMISBusy can read it back with the
        ' same layout.
        FileOpen(f, sRenameTxtFileName, OpenMode.Binary, OpenAccess.Write, OpenShare.Shared)
        frenum = f
108:    FilePut(f, f1)
109:    FileClose(f)
        frenum = 0
        fs = Nothing
        Exit Function
Errhand:
        Dim errString As String
        errString = Err.Description & ",IsStatic:=" & IsStatic & Space(10) & "MakeCommonMISBusy - ERL=" & Erl()
        msglog(errString)
        If frenum <> 0 Then FileClose(frenum)
    End Function

    ''' <summary>
    ''' Asks update\CheckUpdate.exe to fetch or continue a feature download. The request is passed
    ''' as "FEATURE#&lt;batchno&gt;||&lt;Feature&gt;", or with "CONTINUE" in place of the feature;
    ''' for batchno 12 and feature X it is "FEATURE#12||X".
    ''' </summary>
    Public Sub CheckAndCallFeatureExe(ByRef frm As Object, ByRef Feature As String, Optional ByRef DontShowMsg As Boolean = False, Optional ByRef FromRepair As Boolean = False)
        On Error GoTo Errhand
        Dim fs As FileSystemObject
        Dim strText As String, sLoopUntil As Boolean, AfterDownload As Boolean
        Dim MachineIdCheck As Boolean
        Dim SetContinue As Boolean
        '//////////////////
        Dim DownloadList As String, NotBughuntfound As Integer, ContLoop As Byte
        Dim nochk As Integer
        Dim AdditionalString As String
        Dim NoLineDataNotInUse As Integer, validFeatVer As Integer
        Dim customFeature As String
        '//////////////////
        fs = New FileSystemObject
        ' If either of these files is present, the request goes to CheckForUpdate instead, and no
        ' feature request is sent.
        If fs.fileexists(curdir1 & "\temp\Downloads.grd") Or fs.FileExists(curdir1 & "\ChkInst.txt") Then
            If FromRepair Then
                modFunction3.CommonUpdate.CheckForUpdate(1, False, 0, Nothing, 0)
            Else
                modFunction3.CommonUpdate.CheckForUpdate(0, False, 2, Nothing, 0)
            End If
            Exit Sub
        End If
        customFeature = "FEATURE"


        If FromRepair Then
            ' In repair mode a pending FeatDlods.txt alone marks this call as a continuation;
            ' Open.txt is created if it is absent.
            If fs.FileExists(curdir1 & "\feat_temp\FeatDlods.txt") Then
                AfterDownload = True
                If Not fs.FileExists(curdir1 & "\Feat_temp\Open.txt") Then
                    fs.CreateTextFile(curdir1 & "\Feat_temp\Open.txt", True).Close()
                End If
            End If
        Else
            If fs.FileExists(curdir1 & "\feat_temp\FeatDlods.txt") Then
                ' CheckFeatDownloadTextFile fills the counters passed by reference. Pending lines
                ' make this a continuation, and ContLoop = 0 also queues the feature on the
                ' download list.
                Call CheckFeatDownloadTextFile(nochk, NotBughuntfound, NoLineDataNotInUse, Feature, ContLoop, "")
                If NoLineDataNotInUse > 0 Then
                    AfterDownload = True
                    If ContLoop = 0 Then SetContinue = True
                End If
            End If
            If Not DontShowMsg Then
                MsgWelrezo("816")
            End If
            If SetContinue Then
                Call AddFeatureToDownloadList(Feature)
            End If
            Call AddFeatureToMsgFile(Feature)
        End If
        If AfterDownload Then
            strText = customFeature & "#" & batchno & "||" & "CONTINUE"
        Else
            strText = customFeature & "#" & batchno & "||" & Feature
        End If
        If GST_Software = 1 Then
            ' GST builds prefix the request with "GST*#".
            strText = "GST*#" & strText
        End If
        ' The updater is started only when neither updater executable is already running. It
        ' receives the user app path relative to curdir1, with that prefix removed regardless of
        ' case.
        If IsExeRunning("CheckUpdate.exe", curdir1 & "\Update") = False And IsExeRunning("CheckUpdate_new.exe", curdir1 & "\Update") = False Then
            CheckAndShellExecute(frm, "Open", "update\CheckUpdate.exe", strText & "%UP%" & Replace(CurUserAPPpath, curdir1, "", 1, -1, vbTextCompare))
        ElseIf FromRepair Then
            If Not DontShowMsg Then
                MsgWelrezo("816")
            End If
        End If
        fs = Nothing
        Exit Sub
Errhand:
        Dim errString As String
        errString = Err.Description & Space(10) & "ModFunction_CheckAndCallFeatureExe"
        msglog(errString)
    End Sub
    ''' <summary>
    ''' Restores the process working directory to curdir1 when it has drifted, so relative paths
    ''' resolve against the application folder.
    ''' </summary>
    Public Sub checkAndChange_Curdir()
        On Error GoTo Errhand
        Dim path As String
        ' The buffer is prefilled with 255 null characters for the API to write into.
        ' StripTerminator cuts the result at the first null before the case-insensitive
        ' comparison.
        path = New String(Chr(0), 255)
        GetCurrentDirectory(255, path)
        '**********************************
        If UCase(Trim(StripTerminator((path)))) <> UCase(Trim(curdir1)) Then
            Call SetCurrentDirectory(curdir1)
        End If
        '***********************************
        Exit Sub
Errhand:
        Dim errString As String
        errString = Err.Description + Space(10) + "checkAndChange_Curdir"
        msglog(errString)
    End Sub

    ''' <summary>
    ''' Column 17 of the TDS row in msfg1 links a sub-window through a "+N" suffix. If that
    ''' sub-window contains the entry "1.02.02.00.00.00", the main-grid key handler is driven;
    ''' otherwise the sub-window is unloaded and the link removed. TDSSWVersionConversionFlag is
    ''' reset to 0 on every exit, including errors.
    ''' </summary>
    Public Sub CheckAndDeleteOldTDSSubWindow(ByVal sFilename As String)
        On Error GoTo ErrHand
        Dim iRow As Integer, icolrowNo As Integer, iSubWindow As Integer, iCurrRow As Integer, iCurrCol As Integer, iDeleteRowNo As Integer
        Dim selectflag As Boolean
        Dim keydown_not_fired As Boolean
        Dim commandObj As Object
        Dim keycode_send As AxwingridCAERPV1.__wingrid_KeyDownEvent
        Dim tmpMsg1 As String, tmpMsg2 As String, bMsgBox As Boolean
        Dim sFormulaSplitter As String
        iRow = ModProcessFormula.GetSwRowNum("TDS", False)
        ' GetSwRowNum returns -1 when there is no TDS row, and nothing is changed.
        If iRow = -1 Then Exit Sub
        If InStr(1, Trim(frmmain.msfg1.TextMatrix(iRow, 17)), "+") > 0 Then
            icolrowNo = InStr(1, Trim(frmmain.msfg1.TextMatrix(iRow, 17)), "+")
            ' For "ABC+3", icolrowNo is 4 and iSubWindow is 3.
            iSubWindow = Val(Trim(Mid(Trim(frmmain.msfg1.TextMatrix(iRow, 17)), icolrowNo + 1)))
            iDeleteRowNo = modFunction.searchforindex(frmmain.MSFGsw.Item(iSubWindow), "1.02.02.00.00.00", 0, 0, False, 0)
            ' searchforindex must return a row above 0 for the entry to count as found.
            If iDeleteRowNo > 0 Then
                iCurrRow = frmmain.msfg1.Row
                iCurrCol = frmmain.msfg1.Col
                ' The flag stays at 2 while the simulated key and the save run, then returns to 0.
                TDSSWVersionConversionFlag = 2
                'Show TDS main file if GIR is filled, if not Delete Subwindow
                If fullmode = False Then frmmain.changemode()
                frmmain.msfg1.Row = iRow
                frmmain.msfg1.Col = 1
                proc_stack = proc_stack & ">eu"
                ' A KeyDown with code 122 is sent to msfg1 at the TDS row, column 1. The current
                ' row and column are saved first and restored afterwards.
                keycode_send = New AxwingridCAERPV1.__wingrid_KeyDownEvent(122, 0)
                frmmain.MSFG1_KeyDownEvent_proc(commandObj, keycode_send)
                frmmain.changemode()
                Call frmmain.saveselect(False, "", "", False)
                tmpMsg2 = "823"
                tmpMsg1 = "sFilename"
                sFormulaSplitter = ""
                MsgWelrezo(tmpMsg2, tmpMsg1, sFilename, sFormulaSplitter)
                TDSSWVersionConversionFlag = 0
                frmmain.msfg1.Row = iCurrRow
                frmmain.msfg1.Col = iCurrCol
            Else
                'Gir Filled,Remove Subwindow No from the Main TDS formula
                frmmain.MSFGsw.Unload(iSubWindow)
                ' Keeps only the text before "+", so "ABC+3" becomes "ABC", before the edit flags
                ' are set and the file is saved.
                frmmain.msfg1.TextMatrix(iRow, 17) = Trim(Mid(Trim(frmmain.msfg1.TextMatrix(iRow, 17)), 1, icolrowNo - 1))
                'Save Psr File
                Call setflags_forfile_edit()
                Call frmmain.saveselect(bMsgBox, "", "", selectflag)
                TDSSWVersionConversionFlag = 0
            End If
        End If
        TDSSWVersionConversionFlag = 0
        Exit Sub
ErrHand:
        TDSSWVersionConversionFlag = 0
        Dim errString As String
        errString = Err.Description + Space(10) + "CheckAndDeleteOldTDSSubWindow"
        msglog(errString)
    End Sub

End Module
