' Decides whether a pending conversion on the main grid may run and then runs it, tests which
' control has focus, checks the user through a web-validation flag, and builds backup-path
' strings. ChkAndCallPendingVC reads an identifier from row 0, column 24 of frmmain.msfg1. Unless
' it is called from the revised menu, it first asks CheckVcCanBeDone, then runs
' versionminorconversion with flgExcelImport forced to 4 and useoRsGlob to 1. Backup paths are
' stored as three fields joined by "?": a UNC path, the machine name from pcname, and a local
' path. GetBackUpPath builds that string, and changePeriodic_BackupPathFormat rewrites a stored
' PeriodicBackupPath into it. Every routine reports errors through msglog instead of raising them.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports Scripting
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports CrplControlLibrary
Imports Microsoft.VisualBasic.FileIO
Imports System.ComponentModel

Partial Module modFunction4


    ''' <summary>
    ''' Returns True only when the form has an active control that passes each filter given: a type
    ''' name (TEXTBOX, LISTBOX or WINLISTBOX, COMMANDBUTTON, WINGRID), a name compared
    ''' case-insensitively after trimming, and an index suffix. Blank filters are skipped. A type
    ''' name not listed falls through the Select and leaves the result True. Option Strict Off lets
    ''' any object with an ActiveControl member be passed.
    ''' </summary>
    Function CheckISActiveControl(ByVal ActiveCntrlFrmName As Object, ByVal Checktype As String, ByVal checkName As String, Optional ByRef checkindex As Integer = -1) As Boolean
        On Error GoTo ErrHandler
        CheckISActiveControl = False
        If ActiveCntrlFrmName.ActiveControl Is Nothing Then
            Exit Function
        End If
        CheckISActiveControl = True
        If Trim(Checktype) <> "" Then
            CheckISActiveControl = False
            Select Case UCase(Trim(Checktype))
                Case "TEXTBOX"
                    If TypeOf ActiveCntrlFrmName.ActiveControl Is TextBox = False Then Exit Function
                Case "LISTBOX", "WINLISTBOX"
                    If TypeOf ActiveCntrlFrmName.ActiveControl Is ListBox = False Then Exit Function
                Case "COMMANDBUTTON"
                    If TypeOf ActiveCntrlFrmName.ActiveControl Is Button = False Then Exit Function
                Case "WINGRID"
                    If TypeOf ActiveCntrlFrmName.ActiveControl Is AxwingridCAERPV1.Axwingrid = False Then Exit Function
            End Select
            CheckISActiveControl = True
        End If
        If Trim(checkName) <> "" Then
            If UCase(Trim(checkName)) <> UCase(Trim(ActiveCntrlFrmName.ActiveControl.Name)) Then
                CheckISActiveControl = False
                Exit Function
            End If
            ' The index check runs only after the name matched, so it tests checkName itself:
            ' checkName "txtAmt_3" with checkindex 3 passes, while checkindex 4 returns False.
            If checkindex <> -1 Then
                If ActiveCntrlFrmName.ActiveControl.Name.ToString.EndsWith("_" & checkindex) = False Then
                    CheckISActiveControl = False
                    Exit Function
                End If
            End If
        End If
        Exit Function
ErrHandler:
        ' On an error the result keeps the value it held at that moment: False before the focus
        ' test succeeds, True after it.
        Call msglog(Err().Description & Space(10) & "CheckISActiveControl", False, True)
    End Function
    ''' <summary>
    ''' Starts at True and returns False only in the blocking cases below. With ChkforITR False it
    ''' returns True without reading the grid.
    ''' </summary>
    Function CheckVcCanBeDone(Optional ByVal ChkforITR As Boolean = True) As Boolean
        On Error GoTo ErrHandler
        Dim Dvc As String, BIsDispo As Boolean
        Dim Bdefe As Boolean
        CheckVcCanBeDone = True
        If ChkforITR = True Then
            ' The formula produces a return-kind label. When the first four characters of one
            ' value are below 2013 it gives a number from 0 to 3 built from the revised and
            ' rectified flags. Otherwise it gives Updated Return, Revised_Defective,
            ' Revised_Rectified, Revised, Defective, Rectified or Original.
            Dvc = Trim(get_result_from_formula(frmmain.msfg1, "S#$X={[GETVALF(@0.03.00.00.00.00IN3)]},$Y={[GETVALF(@0.03.00.00.00.00IN4)]},$Z={[GETVALF(@0.07.00.00.00.00IN9)]}E#[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]<2013)?[IF($X=Revised)?[IF($Y=Rectified)?3:2]:[IF($Y=Rectified)?1:0]]:[IF($X=Updated Return)?Updated Return:[IF([FORM1GETVALF(@1.04.01.00.00.00IN2)]=139(8A) - Updated return)?Updated Return:[IF($X=Revised)?[IF($Z=Defective)?Revised_Defective:[IF($Y=Rectified)?Revised_Rectified:Revised]]:[IF($Z=Defective)?Defective:[IF($Y=Rectified)?Rectified:Original]]]]]]"))
            ' BIsDispo is set when GetOrSetArgValue returns non-blank text for the marker "%S%" &
            ' label & "%M%", ended by "%E%", in cell (5,25).
            If GetOrSetArgValue(frmmain.msfg1.TextMatrix(5, 25), "%S%" & Dvc & "%M%", "%E%", "", False, "") <> "" Then
                BIsDispo = True
            End If
            If UCase(Trim(frmmain.msfg1.TextMatrix(0, 30))) = "TRUE" Then
                Bdefe = True
            End If
            ' With BIsDispo, the label Original always blocks, and any other label blocks only
            ' when cell (0,30) reads TRUE. Without BIsDispo, blocking needs cell (0,30) TRUE and
            ' cell (5,19) equal to 1 or 2.
            If BIsDispo = True Then
                If UCase(Trim(Dvc)) = "ORIGINAL" Then
                    CheckVcCanBeDone = False
                    Exit Function
                Else
                    If Bdefe = True Then
                        CheckVcCanBeDone = False
                        Exit Function
                    End If
                End If
            Else
                If Bdefe = True Then
                    If (check_condition_cdbl(1, Trim(frmmain.msfg1.TextMatrix(5, 19)), "EQUAL") = True) Then
                        CheckVcCanBeDone = False
                        Exit Function
                    End If
                    If (check_condition_cdbl(2, Trim(frmmain.msfg1.TextMatrix(5, 19)), "EQUAL") = True) Then
                        CheckVcCanBeDone = False
                        Exit Function
                    End If
                End If
            End If
        Else
        End If
        Exit Function
ErrHandler:
        Call msglog(Err().Description & Space(10) & "CheckVcCanBeDone", False, True)
    End Function
    ''' <summary>
    ''' Does nothing when row 0, column 24 is blank. bFromRevisedMenu skips the CheckVcCanBeDone
    ''' gate.
    ''' </summary>
    Sub ChkAndCallPendingVC(Optional ByVal bFromRevisedMenu As Boolean = False)
        On Error GoTo ErrHandler
        Dim bCallVc As Boolean
        If Trim(frmmain.msfg1.TextMatrix(0, 24)) <> "" Then
            Dim VID As String, OldFlgExcelImport As Byte, Old_useoRsGlob As Byte
            Dim bIsVC As Byte
            If bFromRevisedMenu Then
                bCallVc = True
            Else
                If CheckVcCanBeDone() = True Then
                    bCallVc = True
                End If
            End If
            If bCallVc = True Then
                VID = Trim(frmmain.msfg1.TextMatrix(0, 24))
                ' The two globals are saved before the conversion and put back after it, so later
                ' code sees their earlier values.
                OldFlgExcelImport = flgExcelImport
                Old_useoRsGlob = useoRsGlob
                flgExcelImport = 4
                useoRsGlob = 1
                versionminorconversion(frmmain.msfg1, VID, bIsVC, True, 0, False, "", False)
                flgExcelImport = OldFlgExcelImport
                useoRsGlob = Old_useoRsGlob

                ' Closes the shared recordset if the conversion left it open (State 1 is the ADODB
                ' open state).
                If oRsGlob.State = 1 Then
                    oRsGlob.Close()
                End If
                ' When the conversion leaves bIsVC at 1, the edit flags are reset.
                If bIsVC = 1 Then
                    setflags_forfile_edit(False)
                End If
            End If
        End If

        Exit Sub
ErrHandler:
        Call msglog(Err().Description & Space(10) & "ChkAndCallPendingVC", False, True)
    End Sub

    ''' <summary>
    ''' Returns True at once when WebRetValue_ValidateUser is already 1. Only with forcheck False is
    ''' the DLL form shown, with bWebIndex set to 6 around the call. Otherwise the result stays at
    ''' its default of False.
    ''' </summary>
    Function ChkValidUser(Optional ByRef forcheck As Boolean = True) As Boolean
        On Error GoTo ErrHandler
        If WebRetValue_ValidateUser = 1 Then
            ChkValidUser = True
            Exit Function
        End If

        If forcheck = False Then
            bWebIndex = 6
            CommonObj.ShowfrmCR_fromDll()
            bWebIndex = 0
            If WebRetValue_ValidateUser = 1 Then
                ChkValidUser = True
                Exit Function
            End If
        End If
        Exit Function
ErrHandler:
        ' Resets bWebIndex here as well, so an error inside the DLL call does not leave it at 6.
        bWebIndex = 0
        Call msglog(Err().Description & Space(10) & "ChkValidUser", False, True)
    End Function
    Sub changePeriodic_BackupPathFormat()
        On Error GoTo ErrHandler
        Dim backupPath As String = ""
        Dim FSO As New Scripting.FileSystemObject
        Dim InputLen As Integer
        Dim UNCnamePath As String
        Dim GetUNCname As String
        Dim LocalPath As String
        Dim netType As String
        Dim userName As String = pcname()
        Dim concaedPath As String

        Call GetCompInfoFromGrid(MDIItax.Msfg_ServerSetting, "PeriodicBackupPath", backupPath, "", Nothing)
        InputLen = Len(backupPath)
        ' Exits when the stored value is blank or already has exactly two "?" characters. For
        ' example, "\\srv\bk?PC1?D:\bk" loses exactly 2 characters when "?" is removed.
        If Trim(backupPath) = "" Or (Len(Replace(backupPath, "?", "")) = InputLen - 2) Then Exit Sub
        ' A value with no "?" is treated as a plain path. GetBackUpPath then builds the three-part
        ' string with messages off and IsFrom_otp True.
        If (InStr(1, backupPath, "?") <= 0) Then
            backupPath = GetBackUpPath(backupPath, False, False, True, Nothing)
            Call SaveCompInfoToGrid(MDIItax.Msfg_ServerSetting, "PeriodicBackupPath", backupPath, "", Nothing, False, False, False)
        Else
            ' Otherwise the text before the first "?" becomes the path and the text after it the
            ' middle field: "D:\bk?PC1" gives backupPath "D:\bk" and concaedPath "PC1".
            concaedPath = Mid(backupPath, InStr(1, backupPath, "?") + 1)
            backupPath = Mid(backupPath, 1, InStr(1, backupPath, "?") - 1)


            ' A NETWORK path is kept as the UNC part and its local form is looked up. The middle
            ' field becomes this machine's name only when a local path was found. The jump to 10
            ' skips the local checks below.
            netType = isNetworkfold(backupPath)
            Select Case netType
                Case "NETWORK"
                    UNCnamePath = backupPath

                    LocalPath = GetLocalPath(backupPath, 0)
                    If Trim(LocalPath) <> "" Then
                        concaedPath = userName
                    End If
                    GoTo 10
            End Select

            ' When the middle field names this machine, a missing folder is replaced by the drive
            ' from get_available_drives, and that drive's UNC name is kept only if it classifies
            ' as NETWORK. When the field names another machine, the path is kept as the local part
            ' with an empty UNC part.
            If UCase(Trim(concaedPath)) = UCase(Trim(userName)) Then
                UNCnamePath = ""

                If FSO.FolderExists(backupPath) = False Then

                    backupPath = get_available_drives(My.Application.Info.DirectoryPath)
                    GetUNCname = CommonObj.GetGivenPathUNCname_InDll(backupPath)

                    UNCnamePath = GetUNCname
                    If Trim(UNCnamePath) <> "" Then netType = isNetworkfold(UNCnamePath)
                    If netType <> "NETWORK" Then
                        UNCnamePath = ""
                    End If
                End If
                LocalPath = backupPath
            Else

                LocalPath = backupPath
                UNCnamePath = ""
            End If
10:
            ' Reassembles the fields as "UNC?machine?local" and saves them back under the same
            ' key.
            backupPath = UNCnamePath & "?" & concaedPath & "?" & LocalPath
            Call SaveCompInfoToGrid(MDIItax.Msfg_ServerSetting, "PeriodicBackupPath", backupPath, "", Nothing, False, False, False)
        End If
        FSO = Nothing
        Exit Sub
ErrHandler:
        Call msglog(Err().Description & Space(10) & "changePeriodic_BackupPathFormat", False, True)
    End Sub
    ''' <summary>
    ''' Returns "UNC?machine?local", or "" when the user must correct the path. showForm tells the
    ''' caller to stay on the form. frm must expose txtpbdestpath whenever the folder is read-only
    ''' or showForm ends True on the local branch.
    ''' </summary>
    Function GetBackUpPath(ByVal inputPath As String, ByVal ShowMsg As Boolean, Optional ByRef showForm As Boolean = False, Optional ByRef IsFrom_otp As Boolean = False, Optional ByRef frm As Object = Nothing) As Object
        On Error GoTo ErrHandler

        GetBackUpPath = ""
        Dim FileNamber As Integer
        Dim FSO As Scripting.FileSystemObject
        Dim LocalPath As String
        Dim userName As String
        Dim confirmVal As String
        Dim userRecord(10) As String
        Dim UNCnamePath As String = ""
        Dim closefileNumber As Integer
        Dim GetUNCname As String
        Dim netType As String
        userName = pcname()
        FSO = New Scripting.FileSystemObject
        showForm = False
        ' With ShowMsg, a missing folder is created recursively. A failed create or a read-only
        ' existing folder shows a message and sets showForm.
        If ShowMsg = True Then
            If FSO.FolderExists(inputPath) = False Then
                If CreateFolderRecursive(inputPath) = False Then
                    Call MsgWelrezo("1191", "", "", "")
                    showForm = True
                End If
            Else
                If read_only_check(inputPath) = True Then
                    Call MsgWelrezo("1461", "folderpath", inputPath, "")
                    frm.txtpbdestpath.SelectionStart = 0
                    frm.txtpbdestpath.SelectionLength = Len(frm.txtpbdestpath.Text)
                    frm.txtpbdestpath.Focus()
                    showForm = True
                End If
            End If
        End If

10:     netType = isNetworkfold(inputPath)
        ' The NETWORK case never reaches the showForm check at the end, so it returns the
        ' three-part string even when showForm was set above.
        Select Case netType
            Case "NETWORK"
                UNCnamePath = inputPath
                LocalPath = GetLocalPath(inputPath, 0)

            Case Else
                LocalPath = inputPath

                ' With IsFrom_otp, a local folder that doesn't exist is swapped for the drive from
                ' get_available_drives before its UNC name is looked up.
                If IsFrom_otp Then
                    If FSO.FolderExists(LocalPath) = False Then

                        LocalPath = get_available_drives(My.Application.Info.DirectoryPath)
                        inputPath = LocalPath
                    End If
                End If


                GetUNCname = CommonObj.GetGivenPathUNCname_InDll(inputPath)

                If Trim(GetUNCname) <> "" Then netType = isNetworkfold(GetUNCname)
                ' The UNC part is kept when the DLL's UNC name classifies as NETWORK or MAP_NET.
                If netType = "NETWORK" Or netType = "MAP_NET" Then
                    UNCnamePath = GetUNCname
                End If


                ' A local path with no UNC name leads to the sharing prompt only when commondp.txt
                ' exists, or when DPUsers.txt holds a record whose first field is non-blank and
                ' differs from this machine's name.
                If ShowMsg = True And GetUNCname = "" Then
                    ShowMsg = False
                    If FSO.FileExists(data_folder_path & "\commondp.txt") Then
                        ShowMsg = True
                    End If
                    If ShowMsg = False Then
                        confirmVal = data_folder_path & "\OtherData\DPUsers.txt"
                        If FSO.FileExists(confirmVal) = True Then
                            FileNamber = FreeFile()


                            FileOpen(FileNamber, confirmVal, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)

                            closefileNumber = FileNamber
                            ' Each FileGet reads one record of 11 strings in binary mode.
                            ' closefileNumber holds the open handle so the error handler can close
                            ' it.
                            Do Until EOF(FileNamber)
                                FileGet(FileNamber, userRecord)
                                If (UCase(Trim(userRecord(0))) <> UCase(Trim(userName))) And (Trim(userRecord(0)) <> "") Then
                                    ShowMsg = True
                                    Exit Do
                                End If
                            Loop
                            FileClose(FileNamber)
                            closefileNumber = Nothing

                        End If
                    End If
                    If ShowMsg Then
                        ' Clears any showForm set by the folder checks, so this branch returns a
                        ' path. The UNC part defaults to the local path and is replaced by the
                        ' DLL's UNC name once the folder is confirmed shared.
                        showForm = False
                        UNCnamePath = inputPath
                        If MsgWelrezo("1207", "BackUpPath", inputPath, "") = MsgBoxResult.Yes Then
                            checkandsharefolder(inputPath, "", False, True)
                            If ispathalreadyshared(inputPath) Then
                                Call MsgWelrezo("2409", "", "", "")
                                GetUNCname = CommonObj.GetGivenPathUNCname_InDll(inputPath)

                                UNCnamePath = GetUNCname
                            Else
                                ' A result of 17 from either failure message opens the
                                ' share-folder help topic.
                                If MsgWelrezo("2407", "", "", "") = 17 Then
                                    Show_help(frmmain, "", "", "", Get_BKM_OSwise(GetGlobalConstantValue("ShareFolder_Help", "")))
                                End If
                            End If
                        Else
                            If MsgWelrezo("2408", "", "", "") = 17 Then
                                Show_help(frmmain, "", "", "", Get_BKM_OSwise(GetGlobalConstantValue("ShareFolder_Help", "")))
                            End If
                        End If
                    End If
                End If
                ' When showForm is still True, the path text is selected and focused, and the
                ' function returns the "" set at its start.
                If showForm = True Then
                    frm.txtpbdestpath.SelectionStart = 0
                    frm.txtpbdestpath.SelectionLength = Len(frm.txtpbdestpath.Text)
                    frm.txtpbdestpath.Focus()
                    Exit Function
                End If
        End Select
        GetBackUpPath = UNCnamePath & "?" & userName & "?" & LocalPath
        FSO = Nothing
        Exit Function
ErrHandler:
        Call msglog(Err().Description & Space(10) & "GetBackUpPath", False, True)
        ' Closes DPUsers.txt if the error happened while it was open.
        If closefileNumber <> 0 Then
            FileClose(closefileNumber)
        End If
        Exit Function
    End Function

End Module
