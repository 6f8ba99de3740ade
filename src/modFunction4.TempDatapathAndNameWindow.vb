' Picks and creates the tax data folder, classifies path strings, puts icons on warning-grid rows,
' clears the name-window cells of row 3 in frmmain.msfg1, and runs finalise/lock steps for the
' current file. doRelatedProcessformula and UncheckCurDate share five module-level values:
' specialFBT_flag, totalsubwindowcolumns, ref_table_name, rowsel and colsel. Before calling
' frmmain.ChkandCallProcessIndexes they save these values and reset them to main-window defaults,
' and they restore them on both the normal path and the error path. Each routine catches its own
' errors and sends msglog the error text followed by its own name.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Module modFunction4
    ''' <summary>
    ''' Sets data_folder_path and makes sure the folder and its OtherData subfolder exist. When
    ''' STaxRunInNW is False the folder is based on regFilePath_fromDll; otherwise it is placed on a
    ''' drive root.
    ''' </summary>
    Public Sub CreateTempDatapath()
        On Error GoTo ErrPart
        Dim pass As Integer
        Dim fso As New Scripting.FileSystemObject
        Dim returnstr As String
        Dim tempPath, temp_path_drive As String
        Dim tempSpace As Double
        Dim rtnPath As String
        If STaxRunInNW = False Then
            rtnPath = CommonObj.regFilePath_fromDll
            ' Each Mid/InStrRev pair cuts off the last "\segment". For example, "C:\A\B\x" becomes
            ' "C:\A\B" and then "C:\A". If the path has fewer than two backslashes, Mid gets
            ' length -1, raises an error, and control jumps to ErrPart.
            temp_path_drive = Mid(rtnPath, 1, InStrRev(rtnPath, "\") - 1)
            temp_path_drive = Mid(temp_path_drive, 1, InStrRev(temp_path_drive, "\") - 1)
            data_folder_path = temp_path_drive & "\Welrezo_Data\Tax Data"
        Else
            ' GetSpecialFolder(0) is the Windows folder, so tempPath is its drive name, such as
            ' "C:". That drive is used when GetNonWindowFreeDrive returns an empty string.
            tempPath = fso.GetDriveName(fso.GetSpecialFolder(0).Path)
            tempSpace = 300000000


            temp_path_drive = frmmain.GetNonWindowFreeDrive(tempSpace)
            If temp_path_drive = "" Then temp_path_drive = tempPath
            ' Adds a trailing backslash so the concatenation below yields "C:\Welrezo_Data..." and
            ' not "C:Welrezo_Data...".
            If Mid(temp_path_drive, Len(temp_path_drive)) <> "\" Then
                temp_path_drive = temp_path_drive & "\"
            End If
            data_folder_path = temp_path_drive & "Welrezo_Data\Tax Data"
        End If
        If fso.FolderExists(data_folder_path) = False Then
            ModFilter.CreateFolderRecursive(data_folder_path)
        Else
            ' Tries suffixes _2 through _25 and stops at the first one that does not exist, which
            ' it creates, or at the first one that exists but is not in use. If all 24 candidates
            ' exist and are in use, data_folder_path stays unchanged.
            If DataPathUsedByAnotherServer(data_folder_path) = True Then
                For pass = 2 To 25
                    If fso.FolderExists(data_folder_path & "_" & CStr(pass)) = False Then
                        data_folder_path = data_folder_path & "_" & CStr(pass)
                        fso.CreateFolder(data_folder_path)
                        Exit For
                    Else
                        If DataPathUsedByAnotherServer(data_folder_path & "_" & CStr(pass)) = False Then
                            data_folder_path = data_folder_path & "_" & CStr(pass)
                            Exit For
                        End If
                    End If
                Next
            End If
        End If
        ' Runs after every branch, so the OtherData subfolder also exists in a folder that was
        ' reused.
        If fso.FolderExists(data_folder_path & "\OtherData") = False Then fso.CreateFolder(data_folder_path & "\OtherData")
        fso = Nothing
        Exit Sub
ErrPart:
        returnstr = Err.Description & Space(10) & "CreateTempDatapath"
        msglog(returnstr)
    End Sub

    ''' <summary>
    ''' Returns 1 for a drive root, 0 for a bare name and 2 for anything else. Paths with a colon
    ''' give "C:" → "C:\" → nothing after "\" → 1, and "C:\Data" → 2. Paths without a colon drop any
    ''' trailing "\" and the first two characters, then count backslashes: "\\srv\share" →
    ''' "srv\share" has 1, and "\\srv" has 0.
    ''' </summary>
    Public Function GivenPathIsDriveOrFolder(ByVal GivenPath As String, ByVal Proc_name As String) As Byte
        Dim tmppath As String
        On Error GoTo err_
        tmppath = GivenPath
        ' 2 is set first, so it is also the result when an error occurs. An empty path without a
        ' colon makes Mid(GivenPath, 0) raise an error, so it returns 2.
        GivenPathIsDriveOrFolder = 2
        If InStr(1, GivenPath, ":") > 0 Then
            If InStr(1, GivenPath, "\") = 0 Then GivenPath = GivenPath & "\"
            If Trim(Mid(GivenPath, InStr(1, GivenPath, "\") + 1)) = "" Then
                GivenPathIsDriveOrFolder = 1
            End If
        Else
            If Mid(GivenPath, Len(GivenPath)) = "\" Then
                GivenPath = Mid(GivenPath, 1, Len(GivenPath) - 1)
            End If
            GivenPath = Mid(Trim(GivenPath), 3)
            If Len(GivenPath) - Len(Replace(GivenPath, "\", "")) = 1 Then
                GivenPathIsDriveOrFolder = 1
            ElseIf Len(GivenPath) - Len(Replace(GivenPath, "\", "")) = 0 Then
                GivenPathIsDriveOrFolder = 0
            End If
        End If
        Exit Function
err_:
        msglog(Err.Description & Space(10) & "Called ProcName:" & Proc_name & " GivenPathIsDriveOrFolder")
        Exit Function
    End Function


    ''' <summary>
    ''' Runs only when ay_First_part is 2015 or later. Hidden rows (height 0) and the header row 0
    ''' are skipped, and column 11 holds the marker text that is tested.
    ''' </summary>
    Public Sub ShowHelpPicInWarningWindow(ByRef msfgWarning As Object)
        Dim current_pos As Integer
        Dim getredraw As Boolean
        Dim i As Integer
        On Error GoTo ErrPart
        If ay_First_part >= 2015 Then
            current_pos = msfgWarning.row
            getredraw = msfgWarning.Redraw
            ' Redraw is turned off while the loop moves row and col from cell to cell, and its
            ' earlier value is restored afterwards.
            msfgWarning.Redraw = False
            For i = 1 To msfgWarning.rows - 1
                If msfgWarning.RowHeight(i) > 0 Then
                    ' Rows whose marker contains "$%WHLP$%" get the help icon in the
                    ' second-to-last column. The icon is added only when the cell has no picture
                    ' yet, so repeated calls do not reload it.
                    If InStr(1, VB.UCase(Trim(msfgWarning.TextMatrix(i, 11))), "$%WHLP$%") > 0 Then
                        msfgWarning.col = msfgWarning.cols - 2
                        msfgWarning.row = i
                        If msfgWarning.CellPicture = "" Then
                            msfgWarning.CellPictureAlignment = wingridCAERPV1.FlexPictureAlignmentConstants.flexAlignCenterCenter
                            msfgWarning.CellPicture = WingridCellPicture(curdir1 & "\icons\cellHelpWarning.ico")
                        End If
                    End If
                    ' Every visible row whose marker lacks "$%ERR$%" gets the delete icon in the
                    ' last column.
                    If InStr(1, VB.UCase(Trim(msfgWarning.TextMatrix(i, 11))), "$%ERR$%") = 0 Then
                        msfgWarning.col = msfgWarning.cols - 1
                        msfgWarning.row = i
                        If msfgWarning.CellPicture = "" Then
                            msfgWarning.CellPictureAlignment = wingridCAERPV1.FlexPictureAlignmentConstants.flexAlignCenterCenter
                            msfgWarning.CellPicture = WingridCellPicture(curdir1 & "\icons\delete2.ico")
                        End If
                    End If
                End If
            Next
            msfgWarning.Redraw = getredraw
            no_rwcl_chg = 0
            ' Restores the row that was selected before the loop, then leaves the selection in the
            ' last column.
            msfgWarning.row = current_pos
            msfgWarning.col = 0
            msfgWarning.col = msfgWarning.cols - 1
        End If
        Exit Sub
ErrPart:
        Dim rtn_str As String
        rtn_str = Err.Description & Space(10) & "ShowHelpPicInWarningWindow"
        msglog(rtn_str)
    End Sub

    ''' <summary>
    ''' Only for HUF status when cell (3,24) holds "1": it clears cells 21 to 24 of row 3 and sets
    ''' the ByRef flag to 1 to tell the caller the file changed. In all other cases the flag is left
    ''' untouched.
    ''' </summary>
    Public Function VersionConv_ClearNameWindowForHUF(Optional ByRef VersionCon_FileSave As Byte = 0)
        On Error GoTo ErrPart
        If UCase(select_status) = "HUF" Then
            If frmmain.msfg1.TextMatrix(3, 24) = "1" Then
                frmmain.msfg1.TextMatrix(3, 24) = ""
                frmmain.msfg1.TextMatrix(3, 21) = ""
                frmmain.msfg1.TextMatrix(3, 22) = ""
                frmmain.msfg1.TextMatrix(3, 23) = ""
                VersionCon_FileSave = 1
            End If
        End If
        Exit Function
ErrPart:
        Dim errstr As String
        errstr = Err.Description & Space(10) & "VersionConv_ClearNameWindowForHUF"
        msglog(errstr)
    End Function

    ''' <summary>
    ''' Clears the same four cells without checking cell 24, for every status except INDIVIDUAL and
    ''' HUF, and sets the flag.
    ''' </summary>
    Public Function ClearNameWindowcells(Optional ByRef VersionCon_FileSave As Byte = 0)
        On Error GoTo ErrPart
        If UCase(select_status) <> "INDIVIDUAL" And UCase(select_status) <> "HUF" Then
            frmmain.msfg1.TextMatrix(3, 24) = ""
            frmmain.msfg1.TextMatrix(3, 21) = ""
            frmmain.msfg1.TextMatrix(3, 22) = ""
            frmmain.msfg1.TextMatrix(3, 23) = ""
            VersionCon_FileSave = 1
        End If
        Exit Function
ErrPart:
        Dim errstr As String
        errstr = Err.Description & Space(10) & "ClearNameWindowcells"
        msglog(errstr)
    End Function
    Public Sub doRelatedProcessformula(Optional ByRef strProcessName As String = "")
        Dim tmpspecialFBT_flag As Byte
        Dim tmptotalsubwindowcolumns As Integer
        Dim tmpref_table_name As String, tmprowsel As Integer, tmpcolsel As Integer
        On Error GoTo ErrPart
        tmpspecialFBT_flag = specialFBT_flag
        tmptotalsubwindowcolumns = totalsubwindowcolumns
        tmpref_table_name = ref_table_name
        tmprowsel = rowsel
        tmpcolsel = colsel

        specialFBT_flag = 0
        ref_table_name = ""
        totalsubwindowcolumns = 5
        rowsel = rowselmain
        colsel = colselmain
        ' With no process name, the form name decides between BackFromITR and BackFrom3CD, and
        ' True is passed as the second argument. An explicit name is passed with no second
        ' argument.
        If strProcessName = "" Then
            If UCase(frmforms_form_name) <> "FORM3CD" Then
                frmmain.ChkandCallProcessIndexes("BackFromITR", True)
            Else
                frmmain.ChkandCallProcessIndexes("BackFrom3CD", True)
            End If
        Else
            frmmain.ChkandCallProcessIndexes(strProcessName)
        End If
        specialFBT_flag = tmpspecialFBT_flag
        totalsubwindowcolumns = tmptotalsubwindowcolumns
        ref_table_name = tmpref_table_name
        rowsel = tmprowsel
        colsel = tmpcolsel
        Exit Sub
ErrPart:

        ' The saved values are restored on this path before logging.
        specialFBT_flag = tmpspecialFBT_flag
        totalsubwindowcolumns = tmptotalsubwindowcolumns
        ref_table_name = tmpref_table_name
        rowsel = tmprowsel
        colsel = tmpcolsel

        msglog(Err.Description & Space(10) & "doRelatedProcessformula")
    End Sub
    ''' <summary>
    ''' Saves and resets the shared window values only when specialFBT_flag is nonzero, and takecare
    ''' records that a save happened so the values are restored only then.
    ''' </summary>
    Public Sub UncheckCurDate(ByVal FinalizeIdentity As Double, Optional ByRef Autolock As Boolean = False, Optional ByVal AvoidUploadProcessIndex As Byte = 0, Optional ByVal ereturn_auto_save As Boolean = False)
        Dim takecare As Byte
        Dim specialFBT_flag_takecare As Byte
        Dim totalsubwindowcolumns_takecare As Integer
        Dim ref_table_name_takecare As String = ""
        Dim rowsel_takecare As Integer
        Dim colsel_takecare As Integer
        On Error GoTo Errhandle
        If specialFBT_flag <> 0 Then
            takecare = 1
            specialFBT_flag_takecare = specialFBT_flag
            totalsubwindowcolumns_takecare = totalsubwindowcolumns
            ref_table_name_takecare = ref_table_name
            rowsel_takecare = rowsel
            colsel_takecare = colsel

            specialFBT_flag = 0
            ref_table_name = ""
            totalsubwindowcolumns = 5
            rowsel = rowselmain
            colsel = colselmain

        End If
        If ereturn_auto_save = False Then
            ' Runs when the file is unlocked and either the FINALISE_MSG setting is "YES" or
            ' Autolock is set. Because And does not short-circuit, GetCurSetting is called even
            ' when islocked is True.
            If (islocked = False) And (UCase(Trim(GetCurSetting(frmmain.MsfgInter(0), "FINALISE_MSG"))) = "YES" Or Autolock = True) Then
                ' The upload process runs only when locking is automatic and the caller has not
                ' passed a nonzero AvoidUploadProcessIndex.
                If Autolock = True And AvoidUploadProcessIndex = 0 Then
                    frmmain.ChkandCallProcessIndexes("ERETUPLOAD")
                    setflags_forfile_edit(False)
                End If
                frmmain.MnuLockClickEvent(FinalizeIdentity, , Autolock)
                ereturnupload_curfile = ""
            ElseIf islocked = True And Autolock = True Then
                ' CDbl raises an error on an empty or non-numeric cell, which sends control to
                ' Errhandle. When the cell already holds 0.5, none of these steps runs.
                If CDbl(frmmain.msfg1.TextMatrix(5, 19)) <> 0.5 Then
                    frmmain.msfg1.TextMatrix(5, 19) = 0.5
                    frmmain.ChkandCallProcessIndexes("FINALIZEFILE")
                    If AvoidUploadProcessIndex = 0 Then frmmain.ChkandCallProcessIndexes("ERETUPLOAD")
                    setflags_forfile_edit(False)
                    If curfile <> "" Then frmmain.saveselect(False)
                    ereturnupload_curfile = ""
                End If
            ElseIf islocked = True AndAlso FinalizeIdentity = 1 AndAlso frmmain.msfg1.TextMatrix(2, 3) = "Revised" Then
                If CDbl(frmmain.msfg1.TextMatrix(5, 19)) <> 0.5 Then
                    If CDbl(frmmain.msfg1.TextMatrix(5, 19)) > 1 Then
                        frmmain.msfg1.TextMatrix(5, 19) = CStr(1)
                        setflags_forfile_edit(False)
                        If curfile <> "" Then frmmain.saveselect(False)
                        ereturnupload_curfile = ""
                    End If
                End If
            End If 'end of islocked = False
        Else
            ' On the auto-save path, for ay_First_part 2020 or later, it only clears the edit
            ' flags and saves. No lock or upload runs.
            If ay_First_part >= 2020 Then
                setflags_forfile_edit(False)
                If curfile <> "" Then frmmain.saveselect(False)
                ereturnupload_curfile = ""
            End If
        End If
        If takecare = 1 Then
            specialFBT_flag = specialFBT_flag_takecare
            totalsubwindowcolumns = totalsubwindowcolumns_takecare
            ref_table_name = ref_table_name_takecare
            rowsel = rowsel_takecare
            colsel = colsel_takecare
        End If
        Exit Sub
Errhandle:
        ' Restores the same values as the normal exit so an error does not leave the window values
        ' reset.
        If takecare = 1 Then
            specialFBT_flag = specialFBT_flag_takecare
            totalsubwindowcolumns = totalsubwindowcolumns_takecare
            ref_table_name = ref_table_name_takecare
            rowsel = rowsel_takecare
            colsel = colsel_takecare
        End If
        msglog(Err.Description & Space(10) & "UncheckCurDate")
    End Sub

End Module
