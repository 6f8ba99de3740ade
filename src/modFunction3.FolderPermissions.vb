' Checks whether CheckFolderPermission accepts each of the program's working folders and, when
' asked, passes the failing ones to an external ShareFolders tool. The folders are the current
' program folder, the data folder's parent, the folder holding the settings file and the backup
' folder's parent. GetWelrezoFolderPermissionInfo does the checking and returns its results
' through ByRef strings whose entries are joined by "*", plus a numbered list of every folder it
' checked. SetPermissionFor_WelrezoFolders is the entry point: it requires an administrator, turns
' those strings into numbered message text, picks the message to show, and launches the tool with
' a "#KEY$value|" command line. Both routines are compiled only when CompWHTDB is not 1.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Partial Module modFunction3

#If CompWHTDB <> 1 Then
    ''' <summary>
    ''' manualflag selects a report-only path that shows which folders pass or fail and always exits
    ''' before the tool is launched. AvoidMsg skips every message and goes straight to launching the
    ''' tool.
    ''' </summary>
    Public Sub SetPermissionFor_WelrezoFolders(Optional ByVal manualflag As Boolean = False, Optional ByVal AvoidMsg As Boolean = False)
        On Error GoTo ERR1
        Dim sch_orgdatapath As String
        Dim folderlist() As String
        Dim Reccount As Integer
        Dim i As Integer
        Dim shortcutname As String = ""
        Dim dispfolders As String
        Dim srno As Integer
        Dim sharingpending As Boolean = False
        Dim lclpathpending As Boolean = False
        Dim listoflcl_nwfolders As String = ""
        Dim listofsharedpaths As String = ""

        Dim listoflclfolders As String = ""

        Dim lclfoldermsg As String = ""
        Dim manuallclfoldermsg As String = ""
        Dim FSO As New Scripting.FileSystemObject

        ' Without administrator rights nothing is checked, and message 1865 is shown unless
        ' AvoidMsg is set.
        If IsAdministrator() = False Then
            Dim RsNo As String
            Dim p_int As String = ""
            Dim p_msgbox As String = ""
            Dim p_Msgboxtitle As String = ""
            If AvoidMsg = False Then
                RsNo = "1865"
                MsgWelrezo(RsNo, p_int, p_msgbox, p_Msgboxtitle)
            End If
            FSO = Nothing
            Exit Sub
        End If

        ' The ByRef arguments come back filled. listoflclfolders gets the "*"-joined PC names of
        ' failing network folders, listoflcl_nwfolders gets the failing folders each prefixed by
        ' "*", and listofsharedpaths gets the passing folders, also "*"-prefixed.
        sch_orgdatapath = GetWelrezoFolderPermissionInfo(sharingpending, lclpathpending, listoflclfolders, listoflcl_nwfolders, listofsharedpaths, manualflag)

        If Trim(listoflclfolders) <> "" Then
            ' Reversing the string lets a single-count Replace hit the last "*" instead of the
            ' first, so "PC1*PC2*PC3" becomes "PC1*PC2 and PC3". The replacement text is reversed
            ' as well, so it reads correctly after the second StrReverse.
            If InStr(1, listoflclfolders, "*") > 0 Then
                listoflclfolders = Replace(StrReverse(listoflclfolders), "*", StrReverse(" and "), 1, 1, vbTextCompare)
                listoflclfolders = StrReverse(listoflclfolders)
            End If
        End If
        If AvoidMsg = False Then

            If Trim(listoflcl_nwfolders) <> "" Then
                srno = 1
                ' The leading "*" makes the first Split element empty, and the Trim test skips it.
                ' So "*C:\A*D:\B" yields "     1. C:\A" and "     2. D:\B" on separate lines,
                ' numbered by srno rather than by array index.
                folderlist = Split(listoflcl_nwfolders, "*")
                If listoflcl_nwfolders = "" Then
                    Reccount = -1
                Else
                    Reccount = UBound(folderlist)
                End If

                For i = LBound(folderlist) To Reccount
                    If Trim(folderlist(i)) <> "" Then

                        If lclfoldermsg = "" Then
                            lclfoldermsg = Space(5) & srno & ". " & Trim(folderlist(i))
                        Else
                            lclfoldermsg = lclfoldermsg & vbNewLine & Space(5) & srno & ". " & Trim(folderlist(i))
                        End If
                        srno = srno + 1
                    End If
                Next i
            End If
            ' Only manual mode also lists the folders that passed, numbered the same way.
            If manualflag Then
                If Trim(listofsharedpaths) <> "" Then
                    srno = 1
                    folderlist = Split(listofsharedpaths, "*")
                    If listofsharedpaths = "" Then
                        Reccount = -1
                    Else
                        Reccount = UBound(folderlist)
                    End If

                    For i = LBound(folderlist) To Reccount
                        If Trim(folderlist(i)) <> "" Then

                            If manuallclfoldermsg = "" Then
                                manuallclfoldermsg = Space(5) & srno & ". " & Trim(folderlist(i))
                            Else
                                manuallclfoldermsg = manuallclfoldermsg & vbNewLine & Space(5) & srno & ". " & Trim(folderlist(i))
                            End If
                            srno = srno + 1
                        End If
                    Next i
                End If
            End If
            ' The remaining "*" separators become commas and the text is upper-cased, so the
            ' example above shows as "PC1,PC2 AND PC3" in message 1517.
            dispfolders = Replace(listoflclfolders, "*", ",", , -1, vbBinaryCompare)
            dispfolders = UCase(dispfolders)
            ' Manual mode always stops after one message. It shows 2149 when no folder passed and
            ' 2150 when some passed and some failed; both open the sharing help topic on Yes. It
            ' shows 2151 with the full numbered list when nothing failed.
            If manualflag Then
                If sharingpending Then
                    If Trim(manuallclfoldermsg) = "" Then
                        If MsgWelrezo("2149", "folderlist", lclfoldermsg, "") = vbYes Then
                            Show_help(frmmain, "", "", "", Get_BKM_OSwise(GetGlobalConstantValue("ShareFolder_Help", "")))
                        End If
                    Else
                        If MsgWelrezo("2150", "folderlist|folderlist2", manuallclfoldermsg & "|" & lclfoldermsg, "") = vbYes Then
                            Show_help(frmmain, "", "", "", Get_BKM_OSwise(GetGlobalConstantValue("ShareFolder_Help", "")))
                        End If
                    End If
                Else
                    MsgWelrezo("2151", "folderlist", sch_orgdatapath, "")
                End If
                FSO = Nothing
                Exit Sub
            End If
            ' A failing local folder brings up message 2152 and goes on to the tool unless the
            ' answer is No. Failures on network folders only create the sharing shortcut, name the
            ' PCs in message 1517 and stop. With no failures, message 2151 is shown and the
            ' routine stops.
            If sharingpending Then
                If lclpathpending Then
                    If MsgWelrezo("2152", "folderlist", lclfoldermsg, "") = vbNo Then
                        Exit Sub
                    End If
                Else
                    shortcutname = CreateShortCutforsharing()
                    MsgWelrezo("1517", "PCNAMES|SHORTCUT", dispfolders & "|" & shortcutname, "")
                    FSO = Nothing
                    Exit Sub
                End If
            Else
                MsgWelrezo("2151", "folderlist", sch_orgdatapath, "")
                FSO = Nothing
                Exit Sub
            End If

        End If


        ' The shortcut is made whenever a network PC was named, including on the AvoidMsg and 2152
        ' paths, so its name can go into the command line.
        If Trim(listoflclfolders) <> "" Then
            shortcutname = CreateShortCutforsharing()
        End If

        ' FOLDERLIST carries the failing folders with their leading "*" kept. NW_PCNAMES below
        ' carries the PC names with the " and " rewrite already applied.
        Dim cmd As String = "#FOLDERLIST$" & listoflcl_nwfolders & "|"

        ' The tool is started only when at least one folder was listed as failing.
        If Trim(listoflcl_nwfolders) <> "" Then
            cmd = cmd & "#SW_NAME$" & ProductTitle & "|" & "#EXE_TOOPEN$TelvaNix.exe|" & "#GST$" & IIf(GST_Software = 1, "YES", "NO") & "|" & "#NW_PCNAMES$" & listoflclfolders & "|" & "#SHOWMSG$" & IIf(AvoidMsg = False, "YES", "NO") & "|" & "#SHORTCUTNAME$" & shortcutname & "|" & "#PERMISSIONONLY$YES" & "|"
            shellExecuteAndWait(frmmain, curdir1 & "\SupportPrg\ShareFolders\ShareFolders.exe", cmd, 10000)
        End If

        FSO = Nothing
        Exit Sub
' A runtime error ends the routine with a log entry naming it, and no further message or launch
' happens.
ERR1:
        FSO = Nothing
        Call msglog(Err.Description + Space(10) + "SetPermissionFor_WelrezoFolders", False, True)
    End Sub
    ''' <summary>
    ''' Checks up to four folders in a fixed order and returns a numbered list of every non-blank
    ''' one, whether it passed or not. The program folder's results overwrite listoflcl_nwfolders
    ''' and listofnwpcs; later folders append to the ByRef strings. sharingpending is set on any
    ''' failure, lclpathpending only on a failure treated as local.
    ''' </summary>
    Public Function GetWelrezoFolderPermissionInfo(Optional ByRef sharingpending As Boolean = False, Optional ByRef lclpathpending As Boolean = False, Optional ByRef listofnwpcs As String = "", Optional ByRef listoflcl_nwfolders As String = "", Optional ByRef listofsharedpaths As String = "", Optional ByRef manualflag As Boolean = False) As String
        On Error GoTo ERR1
        Dim appdatapath As String = ""
        Dim ret_string As String = ""
        Dim FSO As New Scripting.FileSystemObject
        Dim DiaryBKUPPath As String
        Dim globalcnstfilepath As String
        Dim i As Byte = 1
        ' The thread cursor is reset to the default while the main window shows a wait cursor.
        ' Both cursors are restored on the normal exit and the error exit.
        Dim Permissioncur As Cursor = Cursor.Current
        Cursor.Current = Cursors.Default

        Dim CurCursor As Cursor = MDIItax.Cursor
        MDIItax.Cursor = Cursors.WaitCursor
        Dim initialstr As String = curdir1

        Dim pcname As Object
        globalcnstfilepath = FSO.GetParentFolderName(CommonObj.regFilePath_fromDll)
        DiaryBKUPPath = FSO.GetParentFolderName(ModFilter.GetBackUpFolderPath())
        ' When isTempDP is 1, appdatapath stays empty, so the data folder is neither checked nor
        ' numbered in the result.
        If isTempDP <> 1 Then
            appdatapath = FSO.GetParentFolderName(data_folder_path)
        End If
        ' canadd is cleared by a failure so that the folder stays out of listofsharedpaths. It is
        ' reset before each folder.
        Dim canadd As Boolean = True

        If Trim(initialstr) <> "" Then
            ' The program folder is classed by STaxRunInNW, not by its path. Outside a network run
            ' it counts as local and pending. Otherwise only its PC name is recorded, and the
            ' folder itself is listed only in manual mode.
            If CheckFolderPermission(initialstr) = False Then
                sharingpending = True : canadd = False
                If STaxRunInNW = False Then
                    listoflcl_nwfolders = "*" & initialstr
                    lclpathpending = True
                Else
                    pcname = CommonObj.GetPcName_fromdll(initialstr)
                    If manualflag Then listoflcl_nwfolders = "*" & initialstr
                    listofnwpcs = pcname
                End If
            End If
            If canadd Then listofsharedpaths = listofsharedpaths & "*" & initialstr

            ret_string = Space(5) & i & ". " & initialstr
            i = i + 1
        End If
        canadd = True

        If Trim(appdatapath) <> "" Then
            ' A path that CurPathIsNetwork treats as local but that is written in "\\" form is
            ' converted by GetLocalPath before the existence and permission checks. A local folder
            ' that does not exist is never checked, so it is recorded as passing.
            If CurPathIsNetwork(appdatapath) = False Then
                If Mid(appdatapath, 1, 2) = "\\" Then
                    appdatapath = GetLocalPath(appdatapath, 0)
                End If
                If FSO.FolderExists(appdatapath) Then
                    If CheckFolderPermission(appdatapath) = False Then
                        sharingpending = True : lclpathpending = True : canadd = False
                        listoflcl_nwfolders = listoflcl_nwfolders & "*" & appdatapath
                    End If
                End If
            Else
                If CheckFolderPermission(appdatapath) = False Then
                    pcname = CommonObj.GetPcName_fromdll(appdatapath)
                    sharingpending = True : canadd = False
                    If manualflag Then
                        listoflcl_nwfolders = listoflcl_nwfolders & "*" & appdatapath
                    End If
                    If Trim(listofnwpcs) <> "" Then
                        ' Wrapping both the list and the name in "*" matches whole entries only,
                        ' so "PC1" is found in "PC1*PC2" but not in "PC12". The comparison ignores
                        ' case.
                        If InStr(1, "*" & listofnwpcs & "*", "*" & pcname & "*", vbTextCompare) = 0 Then listofnwpcs = listofnwpcs & "*" & pcname
                    Else
                        listofnwpcs = pcname
                    End If
                End If
            End If
            If canadd Then listofsharedpaths = listofsharedpaths & "*" & appdatapath
            ret_string = ret_string & vbNewLine & Space(5) & i & ". " & appdatapath
            i = i + 1
        End If

        canadd = True
        ' Same local-or-network handling as the data folder, applied to the folder of the settings
        ' file.
        If Trim(globalcnstfilepath) <> "" Then
            If CurPathIsNetwork(globalcnstfilepath) = False Then
                If Mid(globalcnstfilepath, 1, 2) = "\\" Then
                    globalcnstfilepath = GetLocalPath(globalcnstfilepath, 0)
                End If
                If FSO.FolderExists(globalcnstfilepath) Then
                    If CheckFolderPermission(globalcnstfilepath) = False Then
                        sharingpending = True : lclpathpending = True : canadd = False
                        listoflcl_nwfolders = listoflcl_nwfolders & "*" & globalcnstfilepath

                    End If
                End If
            Else
                If CheckFolderPermission(globalcnstfilepath) = False Then
                    pcname = CommonObj.GetPcName_fromdll(globalcnstfilepath)
                    sharingpending = True : canadd = False
                    If manualflag Then
                        listoflcl_nwfolders = listoflcl_nwfolders & "*" & globalcnstfilepath
                    End If
                    If Trim(listofnwpcs) <> "" Then
                        If InStr(1, "*" & listofnwpcs & "*", "*" & pcname & "*", vbTextCompare) = 0 Then listofnwpcs = listofnwpcs & "*" & pcname
                    Else
                        listofnwpcs = pcname
                    End If
                End If
            End If
            If canadd Then listofsharedpaths = listofsharedpaths & "*" & globalcnstfilepath

            ret_string = ret_string & vbNewLine & Space(5) & i & ". " & globalcnstfilepath
            i = i + 1
        End If

        canadd = True
        ' The backup folder's parent gets the same handling once more; the four blocks differ only
        ' in their path.
        If Trim(DiaryBKUPPath) <> "" Then
            If CurPathIsNetwork(DiaryBKUPPath) = False Then
                If Mid(DiaryBKUPPath, 1, 2) = "\\" Then
                    DiaryBKUPPath = GetLocalPath(DiaryBKUPPath, 0)
                End If
                If FSO.FolderExists(DiaryBKUPPath) Then
                    If CheckFolderPermission(DiaryBKUPPath) = False Then
                        sharingpending = True : lclpathpending = True : canadd = False
                        listoflcl_nwfolders = listoflcl_nwfolders & "*" & DiaryBKUPPath
                    End If
                End If
            Else
                If CheckFolderPermission(DiaryBKUPPath) = False Then
                    pcname = CommonObj.GetPcName_fromdll(DiaryBKUPPath)
                    sharingpending = True : canadd = False
                    If manualflag Then
                        listoflcl_nwfolders = listoflcl_nwfolders & "*" & DiaryBKUPPath
                    End If
                    If Trim(listofnwpcs) <> "" Then
                        If InStr(1, "*" & listofnwpcs & "*", "*" & pcname & "*", vbTextCompare) = 0 Then listofnwpcs = listofnwpcs & "*" & pcname
                    Else
                        listofnwpcs = pcname
                    End If
                End If
            End If
            If canadd Then listofsharedpaths = listofsharedpaths & "*" & DiaryBKUPPath
            ret_string = ret_string & vbNewLine & Space(5) & i & ". " & DiaryBKUPPath
            i = i + 1
        End If



        ' The returned list holds every folder checked, for example "     1. C:\Prog" and then "
        ' 2. D:\Data" on the next line. The caller shows it as-is when nothing failed.
        GetWelrezoFolderPermissionInfo = ret_string
        Cursor.Current = Permissioncur
        MDIItax.Cursor = CurCursor
        FSO = Nothing
        Exit Function
' On error the function's value stays unset, and the ByRef outputs keep whatever had been built
' before the failure.
ERR1:
        Cursor.Current = Permissioncur
        MDIItax.Cursor = CurCursor
        Call msglog(Err.Description + Space(10) + "GetWelrezoFolderPermissionInfo", False, False)
    End Function
#End If
End Module
