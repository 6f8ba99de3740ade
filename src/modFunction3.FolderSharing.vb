' Checks whether the program's working folders are shared and reachable over the network, and runs
' shell commands through a temporary batch file to inspect or change shares.
' GetWelrezoFolderShaingInfo walks up to four folders in a fixed order and fills caller-supplied
' ByRef strings with "*"-prefixed entries. It also returns a numbered list of the folders it
' checked. CheckSharePermission finds a folder's share name through WMI (getFolderShareName), then
' runs NET SHARE through RunBatFile and looks for "Everyone, FULL" in the output.
' checkandsharefolder decides whether a folder still needs sharing and then either shares it
' directly or asks the user first. isElevated and Get_BKM_OSwise are small helpers for the
' administrator-role check and for OS-specific text.
Option Strict Off
Option Explicit On
Partial Module modFunction3

    ''' <summary>
    ''' Checks up to four folders in this order: curdir1, the parent of data_folder_path, the parent
    ''' of the registry file's folder, and the parent of the backup folder. A folder that is
    ''' unshared or fails CheckFolderPermission sets sharingpending. A local failure also sets
    ''' lclpathpending and adds the path to listoflcl_nwfolders. A network failure adds the owning
    ''' PC's name to listofnwpcs. A folder that passes is appended to listofsharedpaths. The list
    ''' outputs are appended to, so callers should pass empty strings.
    ''' </summary>
    Public Function GetWelrezoFolderShaingInfo(Optional ByRef sharingpending As Boolean = False, Optional ByRef lclpathpending As Boolean = False, Optional ByRef listofnwpcs As String = "", Optional ByRef listoflcl_nwfolders As String = "", Optional ByRef listofsharedpaths As String = "", Optional ByRef manualflag As Boolean = False) As String

        'The function is to get the shairng path's info like
        'TAXDPCC\Datapath etc.

        On Error GoTo ErrHandler


        Dim ObjFSO As Scripting.FileSystemObject
        Dim msgstring As String
        Dim oldpath As String
        Dim cursor_save1 As System.Windows.Forms.Cursor
        Dim cursor_save2 As System.Windows.Forms.Cursor
        ' x is the 1-based counter for the numbered lines of the returned message.
        Dim x As Byte
        Dim pcResult As Object

        Dim BackUpPath As String

        Dim RegFilepath As String

        Dim strsitepcname As String
        Dim chknwdrv As Boolean

        strsitepcname = ""
        msgstring = ""

        ObjFSO = New Scripting.FileSystemObject
        x = 1

        ' Both cursors are saved here and restored on the normal exit and in ErrHandler, so the
        ' wait cursor never outlives the call.
        cursor_save1 = System.Windows.Forms.Cursor.Current
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        cursor_save2 = MDIItax.Cursor

        MDIItax.Cursor = System.Windows.Forms.Cursors.WaitCursor

        oldpath = curdir1

        ' The checks work on parent folders, so for a registry file at C:\A\B\reg.dat this yields
        ' C:\A\B.
        RegFilepath = ObjFSO.GetParentFolderName(CommonObj.get_regFilePath_fromDll)
        BackUpPath = ObjFSO.GetParentFolderName(GetBackUpFolderPath())


        ' When isTempDP is 1, strsitepcname stays "" and the whole second folder block is skipped.
        If isTempDP <> 1 Then

            strsitepcname = ObjFSO.GetParentFolderName(data_folder_path)

        End If


        ' chknwdrv starts each folder block as True and is cleared by any failed check; only a
        ' path still True is added to listofsharedpaths.
        chknwdrv = True

        ' For curdir1 the local/network branch is chosen by STaxRunInNW, whereas the later folders
        ' use CurPathIsNetwork on the path itself.
        If Trim(oldpath) <> "" Then
            If STaxRunInNW = False Then
                If CommonObj.isFolderShared_fromDll(oldpath, True) = False Then
                    sharingpending = True
                    lclpathpending = True
                    ' This is plain assignment, not append, so a failure here replaces anything
                    ' the caller passed in listoflcl_nwfolders; the later blocks append to it.
                    listoflcl_nwfolders = "*" & oldpath
                    chknwdrv = False
                Else
                    If CheckFolderPermission(oldpath) = False Then
                        sharingpending = True
                        lclpathpending = True
                        listoflcl_nwfolders = "*" & oldpath
                        chknwdrv = False
                    End If
                End If

            Else
                If CheckFolderPermission(oldpath) = False Then


                    ' In the network branch lclpathpending is left unchanged; only sharingpending
                    ' and the owning PC name record the failure.
                    pcResult = CommonObj.GetPcName_fromdll(oldpath)

                    ' With manualflag set, failing network paths are also listed in
                    ' listoflcl_nwfolders.
                    If manualflag = True Then
                        listoflcl_nwfolders = "*" & oldpath
                    End If

                    sharingpending = True
                    listofnwpcs = pcResult
                    chknwdrv = False
                End If
            End If

            If chknwdrv = True Then
                listofsharedpaths = listofsharedpaths & "*" & oldpath
            End If


            ' Each message line is five spaces, the counter, ". " and the path, for example "
            ' 1. C:\Data".
            msgstring = Space(5) & x & ". " & oldpath
            x = x + 1
        End If

        chknwdrv = True
        'network drive check not required for taxdpcc
        If Trim(strsitepcname) <> "" Then

            If CurPathIsNetwork(strsitepcname) = False Then


                ' A UNC path that CurPathIsNetwork treats as local is converted by GetLocalPath
                ' before the existence and share checks.
                If Mid(strsitepcname, 1, 2) = "\\" Then
                    strsitepcname = GetLocalPath(strsitepcname, 0)
                End If

                ' A missing folder sets no flags, so chknwdrv stays True and the path is still
                ' appended to listofsharedpaths.
                If ObjFSO.FolderExists(strsitepcname) = True Then

                    If CommonObj.isFolderShared_fromDll(strsitepcname, True) = False Then
                        sharingpending = True
                        lclpathpending = True
                        chknwdrv = False
                        listoflcl_nwfolders = listoflcl_nwfolders & "*" & strsitepcname
                    Else
                        If Not CheckFolderPermission(strsitepcname) Then
                            sharingpending = True
                            lclpathpending = True
                            chknwdrv = False
                            listoflcl_nwfolders = listoflcl_nwfolders & "*" & strsitepcname
                        End If
                    End If
                End If

            Else

                If CheckFolderPermission(strsitepcname) = False Then

                    pcResult = CommonObj.GetPcName_fromdll(strsitepcname)
                    sharingpending = True
                    chknwdrv = False

                    If manualflag = True Then
                        listoflcl_nwfolders = listoflcl_nwfolders & "*" & strsitepcname
                    End If
                    ' PC names are added only if InStr finds no text-compare match. With
                    ' listofnwpcs = "PC1", a pcResult of "pc1" is not added again.
                    If Trim$(listofnwpcs) <> "" Then
                        If InStr(1, listofnwpcs, pcResult, CompareMethod.Text) = 0 Then
                            listofnwpcs = listofnwpcs & "*" & pcResult
                        End If
                    Else
                        listofnwpcs = pcResult
                    End If
                End If
            End If

            If chknwdrv = True Then
                listofsharedpaths = listofsharedpaths & "*" & strsitepcname
            End If

            ' From the second entry on, each message line is preceded by vbNewLine, so the result
            ' has no leading or trailing line break.
            msgstring = msgstring & vbNewLine & Space(5) & x & ". " & strsitepcname
            x = x + 1
        End If

        chknwdrv = True
        ' Same checks as the data-folder block, applied to the registry file's parent folder.
        If Trim(RegFilepath) <> "" Then

            If CurPathIsNetwork(RegFilepath) = False Then


                If Mid(RegFilepath, 1, 2) = "\\" Then
                    RegFilepath = GetLocalPath(RegFilepath, 0)
                End If

                If ObjFSO.FolderExists(RegFilepath) = True Then
                    If CommonObj.isFolderShared_fromDll(RegFilepath, True) = False Then
                        sharingpending = True
                        lclpathpending = True
                        chknwdrv = False
                        listoflcl_nwfolders = listoflcl_nwfolders & "*" & RegFilepath
                    Else
                        If Not CheckFolderPermission(RegFilepath) Then
                            sharingpending = True
                            lclpathpending = True
                            chknwdrv = False
                            listoflcl_nwfolders = listoflcl_nwfolders & "*" & RegFilepath
                        End If
                    End If
                End If
            Else

                If CheckFolderPermission(RegFilepath) = False Then

                    pcResult = CommonObj.GetPcName_fromdll(RegFilepath)

                    sharingpending = True
                    chknwdrv = False
                    If manualflag = True Then
                        listoflcl_nwfolders = listoflcl_nwfolders & "*" & RegFilepath
                    End If

                    If Trim(listofnwpcs) <> "" Then
                        If InStr(1, listofnwpcs, pcResult, CompareMethod.Text) = 0 Then
                            listofnwpcs = listofnwpcs & "*" & pcResult
                        End If
                    Else
                        listofnwpcs = pcResult
                    End If
                End If
            End If

            If chknwdrv = True Then
                listofsharedpaths = listofsharedpaths & "*" & RegFilepath
            End If

            msgstring = msgstring & vbNewLine & Space(5) & x & ". " & RegFilepath
            x = x + 1
        End If

        chknwdrv = True

        ' Same checks again, applied to the backup folder's parent.
        If Trim(BackUpPath) <> "" Then

            If CurPathIsNetwork(BackUpPath) = False Then


                If Mid(BackUpPath, 1, 2) = "\\" Then
                    BackUpPath = GetLocalPath(BackUpPath, 0)
                End If

                If ObjFSO.FolderExists(BackUpPath) = True Then
                    If CommonObj.isFolderShared_fromDll(BackUpPath, True) = False Then
                        sharingpending = True
                        lclpathpending = True
                        chknwdrv = False
                        listoflcl_nwfolders = listoflcl_nwfolders & "*" & BackUpPath
                    Else
                        If Not CheckFolderPermission(BackUpPath) Then
                            sharingpending = True
                            lclpathpending = True
                            chknwdrv = False
                            listoflcl_nwfolders = listoflcl_nwfolders & "*" & BackUpPath
                        End If
                    End If
                End If

            Else

                If CheckFolderPermission(BackUpPath) = False Then

                    pcResult = CommonObj.GetPcName_fromdll(BackUpPath)

                    sharingpending = True
                    chknwdrv = False
                    If manualflag = True Then
                        listoflcl_nwfolders = listoflcl_nwfolders & "*" & BackUpPath
                    End If

                    If Trim(listofnwpcs) <> "" Then
                        If InStr(1, listofnwpcs, pcResult, CompareMethod.Text) = 0 Then
                            listofnwpcs = listofnwpcs & "*" & pcResult
                        End If
                    Else
                        listofnwpcs = pcResult
                    End If
                End If
            End If

            If chknwdrv = True Then
                listofsharedpaths = listofsharedpaths & "*" & BackUpPath
            End If

            msgstring = msgstring & vbNewLine & Space(5) & x & ". " & BackUpPath
            x = x + 1

        End If


        ' Returns only the numbered list of checked folders; the pending/shared results reach the
        ' caller only through the ByRef arguments.
        GetWelrezoFolderShaingInfo = msgstring

        System.Windows.Forms.Cursor.Current = cursor_save1
        MDIItax.Cursor = cursor_save2

        ObjFSO = Nothing

        Exit Function

' On error the cursors are restored and the error is logged, and the ByRef outputs keep whatever
' was filled in before the failure.
ErrHandler:
        System.Windows.Forms.Cursor.Current = cursor_save1
        MDIItax.Cursor = cursor_save2

        Call msglog(Err.Description & Space(TokenStatistics) & "GetWelrezoFolderShaingInfo", False, False)
    End Function

    ''' <summary>
    ''' Returns True only for a non-network folder that has a share name and whose NET SHARE output
    ''' contains "Everyone, FULL"; every other case, including errors, leaves the default False.
    ''' </summary>
    Public Function CheckSharePermission(ByVal FolderPath As String) As Boolean

        'The function is to check either a given path is sharing access as Everyone,Full
        'It checks if a given path is Administrator user access only then it return false else it return true"

        On Error GoTo ErrHandler

        Dim msgstring As String
        Dim ShareName As String
        Dim sharedetails As String
        Dim osname As String
        Dim opr_sysver As String

        Dim cmdline As String


        If CurPathIsNetwork(FolderPath) = False Then

            'get foldr sharename
            ShareName = getFolderShareName(FolderPath)

            If Trim(ShareName) <> "" Then

                ' Percent signs are doubled because the command is written into a batch file,
                ' where a single % would be read as variable expansion.
                ShareName = Replace(ShareName, "%", "%%")

                osname = ""
                opr_sysver = get_OS_Version(osname)


                If (InStr(1, opr_sysver, "Windows XP", CompareMethod.Text) > 0) Or (InStr(1, opr_sysver, "Windows Server 2003", CompareMethod.Text) > 0) Then

                    cmdline = "NET SHARE """ & ShareName & """ | find /i """ & ShareName & """"


                Else

                    cmdline = "NET SHARE """ & ShareName & """ | find /i ""everyone, FULL"""

                End If

                ' RunBatFile is called with read_fulldata False, so sharedetails is only the last
                ' line the filtered command printed.
                sharedetails = RunBatFile(cmdline, True, False)


                If InStr(1, Trim(sharedetails), "Everyone, FULL", CompareMethod.Text) > 0 Then
                    CheckSharePermission = True
                End If

            End If

        End If

        Exit Function

ErrHandler:

        msgstring = Err.Description & Space(TokenStatistics) & "CheckSharePermission"

        Call msglog(msgstring, False, False)

    End Function

    ''''' to run the given commands(multiline valid) using batch file. is used for all python scripts accross the product  
    Public Function RunBatFile(ByVal cmdLine As String, Optional ByVal runasadmin As Boolean = False, Optional ByVal read_fulldata As Boolean = False) As String

        ' Writes cmdLine into WinTemp.bat under the temp folder's Win_BatFileRun subfolder, runs
        ' it hidden, waits, and returns the text from BatResult.txt. Errors are logged and leave
        ' the "" set at the start.
        Dim tmpfolderpath As String
        Dim batchfilepath As String
        Dim outputfilepath As String
        Dim errorfilepath As String


        Dim hFile As Integer
        Dim objshell As Scripting.FileSystemObject
        Dim lSplit As Integer
        Dim cmdbatresult As String
        Dim cnt As Integer
        Dim returnvalue As Integer


        RunBatFile = ""
        On Error GoTo ErrHandler

        cmdbatresult = ""

        objshell = New Scripting.FileSystemObject

        If Trim(cmdLine) = "" Then
            Exit Function
        End If

        tmpfolderpath = objshell.GetSpecialFolder(Scripting.SpecialFolderConst.TemporaryFolder).Path & "\Win_BatFileRun"

        ' The folder is deleted and recreated on every call because the batch appends (>>) to
        ' BatResult.txt, so an old file would otherwise be returned with the new output.
        If Not objshell.FolderExists(tmpfolderpath) Then
            CreateFolderNew(tmpfolderpath, "RunBatFile")
        Else
            deleteFolderNew(tmpfolderpath, "RunBatFile")
            CreateFolderNew(tmpfolderpath, "RunBatFile")
        End If

        batchfilepath = tmpfolderpath & "\WinTemp.bat"

        outputfilepath = tmpfolderpath & "\BatResult.txt"

        errorfilepath = tmpfolderpath & "\BatError.txt"

        hFile = FreeFile
        FileOpen(hFile, batchfilepath, OpenMode.Output, OpenAccess.Write, OpenShare.Shared)

        ' The redirections are appended to the end of cmdLine, so with multi-line input only the
        ' last line's output and errors reach the two files.
        PrintLine(hFile, cmdLine & " >>""" & outputfilepath & """ 2>""" & errorfilepath & """")
        FileClose(hFile)


        'open the quitstatus file which gets the working status of the batch file script
        'If File doesn't exist in cmd then wait for some time

        If runasadmin = True And isElevated() = True Then
            ' When the process already holds the Administrator role, the batch file is opened
            ' directly with ShellExecute, hidden (show command 0).
            returnvalue = ShellExecute(frmmain.Handle.ToInt32(), "Open", """" & batchfilepath & """", "", "", 0)
        ElseIf runasadmin = True And IsAdministrator() = True Then
            ' When IsAdministrator is true but the process is not elevated, the batch path is
            ' handed to ShareFolders.exe under curdir1 as "RUNBATFILE|" plus the path.
            cmdLine = ""
            cmdLine = "RUNBATFILE|" & batchfilepath
            returnvalue = ShellExecute(frmmain.Handle.ToInt32(), "Open", curdir1 & "\SupportPrg\ShareFolders\ShareFolders.exe", cmdLine, "", 0)
        Else
            ' Otherwise Shell starts the batch hidden without waiting; its return value is the
            ' started process id.
            returnvalue = Shell("""" & batchfilepath & """", AppWinStyle.Hide, False)
        End If

        ' The return value is passed to OpenProcess as a process id with SYNCHRONIZE access, so
        ' WaitForSingleObject can block for up to 60 seconds until the batch ends.
        If returnvalue <> 0 Then
            ' Get the process handle.
            lSplit = OpenProcess(&H100000, True, returnvalue)
            ' Wait max One minute for the process to end.
            WaitForSingleObject(lSplit, 60000)
            CloseHandle(lSplit)
            ' The loop always sleeps at least five times 100 ms and keeps polling while
            ' BatResult.txt is still absent.
            Do While cnt < 5 Or (Not objshell.FileExists(outputfilepath))
                'This loop is some hack
                'Some times, there is delay in file handle release at OS level due to
                'system performance wherein File Exist function-fileexists() throws exception 'file is in use"
                'hence, small hack to wait for few milliseconds and check for file availability
                Sleep(100)
                cnt += 1
            Loop
        End If

        If (objshell.FileExists(outputfilepath)) Then
            hFile = FreeFile
            FileOpen(hFile, outputfilepath, OpenMode.Input, , OpenShare.Shared)
            ' With read_fulldata the whole file is returned; otherwise each LineInput overwrites
            ' cmdbatresult, so output "a" then "b" yields just "b".
            If read_fulldata = True Then
                cmdbatresult = InputString(hFile, CInt(FileLen(outputfilepath)))
            Else
                Do Until EOF(hFile)
                    cmdbatresult = LineInput(hFile)
                Loop
            End If

            FileClose(hFile)

        End If

        RunBatFile = cmdbatresult

        objshell = Nothing

        Exit Function
ErrHandler:

        Call msglog(Err.Description & Space(TokenStatistics) & "RunBatFile", False, True)

    End Function


    ''''''''''''' to get the share folder name for the given folder, this will work for windows 7
    Private Function getFolderShareName(ByVal FolderPath As String) As String

        ' Queries WMI Win32_Share and returns the Name of the first share whose Path equals
        ' FolderPath, ignoring case. No match or an error returns "". Only the share's path is
        ' trimmed, so FolderPath must be given without surrounding spaces.
        getFolderShareName = ""


        On Error GoTo ErrHandler

        Dim objWMIService As Object
        Dim objItem As Object
        Dim colSharedFolders As Object

        objWMIService = GetObject("winmgmts:\\.\root\cimv2")
        colSharedFolders = objWMIService.ExecQuery("select * from Win32_Share")

        For Each objItem In colSharedFolders
            If UCase(Trim(objItem.path)) = UCase(FolderPath) Then
                getFolderShareName = objItem.Name
                Exit For
            End If
        Next objItem

        objWMIService = Nothing
        colSharedFolders = Nothing

        Exit Function

ErrHandler:

        Call msglog(Err.Description & Space(TokenStatistics) & "getFolderShareName", False, False)

    End Function

    ''' <summary>
    ''' Replaces every "±V±OS±V±" token in FAQ_CMDLine, ignoring case, with an OS tag. XP and Server
    ''' 2003 give WINXP and an empty OS name gives ALL. Any other name goes on to the older-systems
    ''' list test and, failing that, gets WIN7.
    ''' </summary>
    Public Function Get_BKM_OSwise(ByVal FAQ_CMDLine As String) As String

        On Error GoTo ErrHandler

        Dim OS_Name As String

        OS_Name = Trim(get_OS_Version(""))

        If (InStr(1, OS_Name, "Windows XP", CompareMethod.Text) > 0) Or (InStr(1, OS_Name, "Windows Server 2003", CompareMethod.Text) > 0) Then

            Get_BKM_OSwise = Replace(FAQ_CMDLine, "±V±OS±V±", "WINXP", 1, , CompareMethod.Text)

        ElseIf Trim(OS_Name) = "" Or (InStr(1, "|" & OS_Name & "|", "|Windows 95|Windows 98|Windows Millennium|Windows NT 3.51|Windows NT 4.0|Windows 2000|Failed|", CompareMethod.Text) > 0) Then

            Get_BKM_OSwise = Replace(FAQ_CMDLine, "±V±OS±V±", "ALL", 1, , CompareMethod.Text)

        Else

            Get_BKM_OSwise = Replace(FAQ_CMDLine, "±V±OS±V±", "WIN7", 1, , CompareMethod.Text)

        End If

        Exit Function
ErrHandler:

        Call msglog(Err.Description & Space(TokenStatistics) & "Get_BKM_OSwise", False, True)

    End Function

    ''' <summary>
    ''' Tests the current Windows identity for the built-in Administrator role. When GetCurrent or
    ''' IsInRole raises an error, the handler leaves the default False and logs nothing.
    ''' </summary>
    Public Function isElevated() As Boolean
        Dim wi As Security.Principal.WindowsIdentity
        Dim wp As Object
        On Error GoTo ErrHandler

        wi = Security.Principal.WindowsIdentity.GetCurrent()
        wp = New Security.Principal.WindowsPrincipal(wi)

        isElevated = wp.IsInRole(Security.Principal.WindowsBuiltInRole.Administrator)

        Exit Function
ErrHandler:
        '' err is raised here when process u r running us as guest user. 
        ''' so donot log any err here .DOC on windows identity class
    End Function
    '''to check given path is administrator shared or not

    Public Sub checkandsharefolder(ByVal FolderPath As String, Optional ByRef pathName As String = "", Optional ByRef permissionflag As Boolean = False, Optional ByVal share_givenfolderonly As Boolean = False)

        ' Shares FolderPath only when it is local, not yet shared (or fails the permission check
        ' when permissionflag is set), and the user is an administrator. It then shares either the
        ' given path alone or, after a prompt, through ShareWelrezoFolders.
        On Error GoTo ErrHandler

        Dim isalreadyshared As Boolean
        Dim msgstring As String
        Dim strboxmsg As String
        Dim rsltmsgbox As MsgBoxResult
        Dim msgselection As String
        Dim msgpathnames As String


        If Trim(FolderPath) = "" Then
            Exit Sub
        End If

        '' lets check the network path condition for foldre to be shared   

        If Mid(FolderPath, 1, 2) = "\\" Then
            ' UNC paths are skipped because they already point at another share.
            Exit Sub
        End If

        '' if path is network path dont check that

        If isNetworkfold(FolderPath) = "MAP_NET" Then
            ' Folders that isNetworkfold reports as "MAP_NET" (mapped network drives) are skipped.
            Exit Sub
        End If

        '' check if given folder is already shared\\ if it is already shared thn skip it.. for performance
        isalreadyshared = ispathalreadyshared(FolderPath)

        ''' if file is already shared check the permission flag or not

        If isalreadyshared = True Then
            ' With permissionflag set, an existing share also has to pass CheckFolderPermission,
            ' or the folder is handled as not yet shared.
            If permissionflag = True Then
                isalreadyshared = CheckFolderPermission(FolderPath)
            End If
        End If

        If isalreadyshared = True Then
            Exit Sub
        End If

        ' Sharing needs administrator rights, so a non-administrator only logs the folder that
        ' could not be shared.
        If IsAdministrator() = False Then
            msgstring = "Could not share the folder due to insufficient permission. Folder to be shared: " & FolderPath & Space(TokenStatistics) & "checkandsharefolder"
            Call msglog(msgstring, False, True)
            Exit Sub
        End If

        If share_givenfolderonly = True Then
            Call sharegivenpath(FolderPath)
        Else
            msgstring = "1355"
            msgselection = "pathname|folderpath|Softwarename"
            msgpathnames = pathName & "|" & FolderPath & "|" & ProductTitle
            strboxmsg = ""

            ' Message "1355" is filled by matching the three "|"-separated placeholder names in
            ' msgselection with the three values in msgpathnames, in the same order.
            rsltmsgbox = CType(MsgWelrezo(msgstring, msgselection, msgpathnames, strboxmsg), MsgBoxResult)

            ' Yes calls ShareWelrezoFolders with False as its first argument and No with True; any
            ' other answer shares nothing.
            If rsltmsgbox = MsgBoxResult.Yes Then
                Call ShareWelrezoFolders(False, False)
            ElseIf rsltmsgbox = MsgBoxResult.No Then
                Call ShareWelrezoFolders(True, False)
            End If
        End If


        Exit Sub
ErrHandler:

        Call msglog(Err.Description & Space(TokenStatistics) & "checkandsharefolder", False, True)

    End Sub

End Module
