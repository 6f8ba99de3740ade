' Handles startup and update setup plus some shared bookkeeping: a version check on a support DLL,
' connecting the CommonUpdate library to this program's menu, picture box and a text box handle, a
' comma-separated list of loaded form names, reading a firm's server type from a settings file,
' and checking which assessment year a formula row applies to. The largest part maintains one DP
' details file. ReadDP_ID reads the ID from a single file and otherwise calls
' Merge_DP_Detail_FIles. That routine keeps the file that matches the current shared paths, folds
' the lines of the other files into it and deletes them, or creates a new file. Errors go to
' msglog with the procedure name instead of being raised to the caller.
Imports CommonUpdate
Imports TelvaNix.modTB
Imports Microsoft.VisualBasic.Compatibility
Imports System.Windows.Forms
Imports TelvaNix.ModProcessFormula
Imports TelvaNix.ModFilter


Imports System.IO
Imports System.ServiceModel


Partial Module modFunction3




    Public Sub Chk_SARALsupportdll_Version()

        On Error GoTo ErrHandler
        Dim fileexists As Boolean = False
        Dim fileexists_filesystem As Scripting.FileSystemObject = New Scripting.FileSystemObject

        If fileexists_filesystem.FileExists(curdir1 & "\SARALsupport.dll") Then
            If fileexists_filesystem.GetFileVersion(curdir1 & "\SARALsupport.dll") = "1.1.0.0" Then
                fileexists = True
            End If
        End If

        If Not fileexists Then

            ' The message box appears only when ExeRunningInHiddenMode is 0, but endProg runs
            ' either way, so a hidden run ends without a message.
            If ExeRunningInHiddenMode = 0 Then
                MsgBoxvb6("Welrezo SARAL has encountered a problem. Please contact Welrezo's Customer Care for further assistance.", 0 & 16, Product_Name)
            End If
            endProg("Chk_SARALsupportdll_Version1", False, False)

        End If
        fileexists_filesystem = Nothing
        Exit Sub

' An error raised by the file checks is only logged, and endProg is not reached.
ErrHandler:

        msglog(Err.Description & Space(TokenStatistics) & "Chk_SARALsupportdll_Version", False, True)
        fileexists_filesystem = Nothing

    End Sub

    ''' <summary>
    ''' Replaces whatever targetfile held with TmpReportStr and a line break, because Output mode
    ''' truncates an existing file. opened_freefile is nonzero only while the handle is open, so the
    ''' Catch closes it only after a failed write, never twice.
    ''' </summary>
    Public Sub WriteToFile(ByVal TmpReportStr As String, ByVal targetfile As String)

        Dim opened_freefile As Integer
        Dim retrieve_freefile As Integer

        Try
            retrieve_freefile = FreeFile()
            FileOpen(retrieve_freefile, targetfile, OpenMode.Output, OpenAccess.Write, OpenShare.Shared)
            opened_freefile = retrieve_freefile
            PrintLine(retrieve_freefile, TmpReportStr)
            FileClose(retrieve_freefile)
            opened_freefile = 0
        Catch ex As Exception
            msglog(Err.Description & Space(TokenStatistics) & "WriteToFile", False, True)
            If opened_freefile Then
                FileClose(opened_freefile)
            End If
        End Try

    End Sub

    Public Sub SetInitialVariablesForUpdate()
        Dim prod_name As String
        Dim Downloadsxml As String
        Dim RefHelpMenuCtrl As Object
        Dim RefPicboxDownloadCtrl As Object
        Dim IconPath As String

        Try

            prod_name = ""
            Downloadsxml = ""
            RefHelpMenuCtrl = Nothing
            RefPicboxDownloadCtrl = Nothing
            IconPath = ""
            ' Only GST_Software = 1 selects the GST name; any other value, 0 included, gives
            ' SARAL.
            If GST_Software = 1 Then
                prod_name = "GST"
            Else
                prod_name = "SARAL"
            End If

            ' Passed as a relative path starting with a backslash, separately from CurUserAPPpath.
            Downloadsxml = "\temp\Downloads.grd"

            RefHelpMenuCtrl = MDIItax.mnuHelpArray(modTB.menu_index(MDIItax.mnuHelpArray, "DOWNUPDATE"))
            RefPicboxDownloadCtrl = frmmain.PicDownloadUpdate
            IconPath = curdir1 & "\icons"
            ' SetGlobalVariables is reached only if every lookup above succeeds; an exception
            ' leaves CommonUpdate without these values and is only logged.
            CommonUpdate.SetGlobalVariables(ProductTitle, prod_name, batchno, Downloadsxml, CurUserAPPpath, MDIItax, RefHelpMenuCtrl, RefPicboxDownloadCtrl, IconPath, ExeRunningInHiddenMode)

        Catch ex As Exception
            msglog(Err.Description & Space(TokenStatistics) & "SetInitialVariablesForUpdate", False, True)
        End Try

    End Sub

    ''' <summary>
    ''' Publishes the window handle of one of frmmain's txtname boxes in two ways: directly to
    ''' CommonUpdate, and by writing it to txtcominter.txt in the user's app folder.
    ''' </summary>
    Public Sub SetTxtlinkhandleForUpdate()
        Dim txtcominterfile As String
        Dim txtcominterfiledata As String

        Dim textlinkhandle As Long

        Try

            txtcominterfile = ""
            txtcominterfiledata = ""
            textlinkhandle = 0
            textlinkhandle = frmmain.txtname(TokenStatistics).Handle.ToInt32
            CommonUpdate.SetInterCommtxtHandle(textlinkhandle)
            txtcominterfile = CurUserAPPpath & "\txtcominter.txt"
            ' The text is the handle, the "$%SEP$%" separator and a 12-hour timestamp with AM/PM,
            ' e.g. handle 1234 gives "1234$%SEP$%" followed by the date and time; it is encrypted
            ' before WriteToFile overwrites the previous file.
            txtcominterfiledata = textlinkhandle & "$%SEP$%" & Format(Now, "dd-MMM-yyyy hh:mm:ss tt")
            txtcominterfiledata = Encrypt(txtcominterfiledata, 0)
            WriteToFile(txtcominterfiledata, txtcominterfile)
        Catch ex As Exception
            msglog(Err.Description & Space(TokenStatistics) & "SetTxtlinkhandleForUpdate", False, True)
        End Try

    End Sub

    ''' <summary>
    ''' Returns the whole menu item array, not the single item, for the first array in frmmain with
    ''' an item whose name contains "_menuname_" (case-insensitive). Returns Nothing if no item
    ''' matches or an error reaches the handler.
    ''' </summary>
    Public Function get_arr_control(ByVal menuname As String) As Object
        Dim menu_ctl As Object
        Dim itm_index As Object
        Dim bool As Boolean

        get_arr_control = Nothing
        On Error GoTo ErrHandler
        For Each menu_ctl In frmmain.FormComponents
            If TypeOf menu_ctl Is VB6.ToolStripMenuItemArray Then
                For itm_index = menu_ctl.lbound To menu_ctl.ubound
                    ' Error trapping is relaxed around the element access because a control array
                    ' may have gaps between lbound and ubound; an item's name is tested only when
                    ' the index was read without an error.
                    On Error Resume Next
                    If menu_ctl(itm_index) Is Nothing Then

                    End If
                    If Err.Number = 0 Then
                        On Error GoTo ErrHandler
                        If InStr(1, menu_ctl(itm_index).name, "_" & menuname & "_", CompareMethod.Text) > 0 Then
                            get_arr_control = menu_ctl
                            bool = True
                            ' Exit For leaves only the index loop; bool carries the match out so
                            ' the outer loop over components stops too.
                            Exit For
                        End If
                    End If
                    On Error GoTo ErrHandler
                Next
                itm_index = Nothing
                If bool Then
                    Exit For
                End If
            End If
        Next
        menu_ctl = Nothing

        Exit Function
ErrHandler:
        msglog(Err.Description & Space(TokenStatistics) & "get_arr_control", False, True)
        Exit Function
    End Function

    ''' <summary>
    ''' Keeps loadedforms_list as an upper-case, comma-separated list without duplicates. Example:
    ''' with "FRMA,FRMB", adding " frmb " finds ",FRMB," and returns unchanged; adding "frmc" gives
    ''' "FRMA,FRMB,FRMC".
    ''' </summary>
    Public Sub set_loadedformslist(ByVal form_name As String)

        Try
            form_name = UCase(Trim(form_name))
            If Trim(loadedforms_list) = "" Then
                loadedforms_list = form_name
            ElseIf InStr("," & loadedforms_list & ",", "," & form_name & ",", CompareMethod.Text) > 0 Then
                Exit Sub
            Else
                loadedforms_list = loadedforms_list & "," & form_name
            End If
        Catch ex As Exception
            msglog(Err.Description & Space(TokenStatistics) & "set_loadedformslist", False, True)
        End Try
    End Sub

    Public Sub Unset_loadedformslist(ByVal form_name As String)

        Try
            form_name = UCase(Trim(form_name))
            ' Wrapping the list in commas lets one Replace remove a first, middle or last entry;
            ' e.g. removing FRMB from "FRMA,FRMB,FRMC" gives ",FRMA,FRMC," before the outer commas
            ' are trimmed. This Replace is case-sensitive, which works because set_loadedformslist
            ' stores names in upper case.
            loadedforms_list = Replace("," & loadedforms_list & ",", "," & form_name & ",", ",")
            ' Removing the only entry leaves ",", which the leading-comma trim turns into an empty
            ' string.
            If Trim(loadedforms_list) <> "" Then
                If Left(loadedforms_list, 1) = "," Then
                    loadedforms_list = Mid(loadedforms_list, 2)
                End If
                If Right(loadedforms_list, 1) = "," Then
                    loadedforms_list = Mid(loadedforms_list, 1, Len(loadedforms_list) - 1)
                End If
                loadedforms_list = Replace(loadedforms_list, ",,", ",")
            End If
        Catch ex As Exception
            msglog(Err.Description & Space(TokenStatistics) & "Unset_loadedformslist", False, True)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the rule line at index 1 of the array filled by FileReadWrite into a hidden grid and
    ''' looks up key rows in column 0 with values in column 1. TagetDP_Type gains 1 when a
    ''' SERVERTYPE row exists and 2 when a BIGFIRMTYPE row exists, so 3 means both were found. It is
    ''' added to rather than reset, so the caller's starting value carries into the result. Returns
    ''' 0 when the file can't be read or the line is empty.
    ''' </summary>
    Public Function ChkTargetPathServerType(ByVal filePath As String, ByRef TagetDP_Type As Byte) As Byte
        '01/June/2017 function added to fetch & return targeted firm servertype and bigFirmtype from singlefirm.txt file
        '21st March 2018 Fetching for BigFirmType added
        'BigFirmType value checked in increasing ratio..means suppose bigfirmtype =3 then it will also come under bigfirmtype =1 ...not 2      
        ' Bigfirmtype=2 Source DP, no target DP used to maintain large no of assessees in one complete SARAL software
        ChkTargetPathServerType = 0
        On Error GoTo ErrHandler
        Dim refsingleruletxt(7) As String
        Dim FileStatus_F As Boolean
        Dim filedesc As String
        Dim retValue As String
        Dim ServerType_grid As winhidegrid
        Dim RefGrid As AxwingridCAERPV1.Axwingrid
        Dim SingleFirmRowNum As String
        Dim ArgStr As String
        Dim SingRuleCol As Integer
        FileStatus_F = FileReadWrite(filePath, 0, 7, "TBOpt", "R", refsingleruletxt, "", Nothing, 0, 0, 0, 0, "ChkTargetPathServerType", 0, Nothing)
        If Not FileStatus_F Then Exit Function

        ArgStr = refsingleruletxt(1)
        If ArgStr <> "" Then
            'assigning singleFirm.txt row values into  grid
            ServerType_grid = New winhidegrid
            ServerType_grid.Rows = 0
            ServerType_grid.Cols = 0
            RefGrid = ServerType_grid
            filedesc = ">"
            Call StringToGrid(RefGrid, ArgStr, filedesc, "#", "/", True)
            'Branch to fetch ServerType
            ServerType_grid = CType(RefGrid, winhidegrid)
            SingRuleCol = 0
            'key="ServerType" key
            RefGrid = ServerType_grid
            SingleFirmRowNum = getrownum(UCase(Trim("SERVERTYPE")), SingRuleCol, RefGrid, 1)
            ServerType_grid = CType(RefGrid, winhidegrid)
            ' -1 means the key row was not found; in that case neither the return value nor the
            ' flag changes.
            If SingleFirmRowNum <> -1 Then
                retValue = ServerType_grid.TextMatrix(SingleFirmRowNum, 1)
                ' Removes "type" in any case before Val, e.g. "Type2" becomes 2; text that is not
                ' numeric gives 0.
                ChkTargetPathServerType = Val(Replace(retValue, "type", "", , , CompareMethod.Text))

                TagetDP_Type = 1
            End If
            'end of branch to fetch ServerType

            'Branch to fetch BigFirmType
            SingRuleCol = 1
            'key="BigFirmType" key
            RefGrid = ServerType_grid
            SingleFirmRowNum = getrownum(UCase(Trim("BIGFIRMTYPE")), 0, RefGrid, 1)
            ServerType_grid = CType(RefGrid, winhidegrid)
            If SingleFirmRowNum <> -1 Then
                retValue = ServerType_grid.TextMatrix(SingleFirmRowNum, 1)
                ' When a BIGFIRMTYPE row exists, its number becomes the return value in place of
                ' the ServerType number.
                ChkTargetPathServerType = Val(Replace(retValue, "type", "", , , CompareMethod.Text))

                TagetDP_Type = TagetDP_Type + 2
            End If
            'End of Branch to fetch BigFirmType

            ServerType_grid = Nothing
        End If

        Exit Function
ErrHandler:
        msglog(Err.Description & Space(TokenStatistics) & "ChkTargetPathServerType", False, True)

    End Function

    ''' <summary>
    ''' Returns the ID field of the DP details file. GetAll_DP_ID_txt_Paths ends each path with "|",
    ''' so a single "|" means exactly one file, which is read directly. Two or more files, or none,
    ''' go through Merge_DP_Detail_FIles, which also creates a file when no existing one matches.
    ''' </summary>
    Public Function ReadDP_ID() As String
        '12th Dec Saral 2018 DP_ID read function
        On Error GoTo ErrHandler
        Dim DP_ID As String
        Dim Ref_line As String
        Dim file_num As Integer
        Dim open_filenum As Integer
        DP_ID = ""

        Dim TmpDPPaths As String

        TmpDPPaths = GetAll_DP_ID_txt_Paths()
        If Trim(TmpDPPaths) <> "" Then
            ' Counts the "|" characters by the change in length; e.g. "a.txt|b.txt|" has 2, so the
            ' files are merged.
            If Len(TmpDPPaths) - Len(Replace(TmpDPPaths, "|", "")) > 1 Then
                Call Merge_DP_Detail_FIles(DP_ID, "")
            Else
                ' Removes the trailing "|" to leave the single path.
                TmpDPPaths = Mid(TmpDPPaths, 1, Len(TmpDPPaths) - 1)
                file_num = FreeFile()
                FileOpen(file_num, TmpDPPaths, OpenMode.Input, , OpenShare.Shared)
                open_filenum = file_num
                ' Only the first line is read, because it holds the ID field.
                Ref_line = LineInput(file_num)

                DP_ID = getArgColVal("ID", Ref_line)
                FileClose(file_num)
                open_filenum = 0
            End If
        Else
            Call Merge_DP_Detail_FIles(DP_ID, "")
        End If
        ' Return leaves before ErrHandler, so the handler runs only after an error; it closes any
        ' open file, and the function returns no value.
        Return DP_ID
ErrHandler:
        msglog(Err.Description & Space(TokenStatistics) & "ReadDP_ID", False, True)
        If open_filenum Then
            FileClose(open_filenum)
        End If
    End Function

    ''' <summary>
    ''' Picks one DP details file whose first line has a DP field sharing a path with the current
    ''' shared paths, deletes every other file, and writes one up-to-date file. On return, DP_ID
    ''' holds only the ID field, and Old_DP_ID holds the collected lines, each followed by " , ".
    ''' </summary>
    Public Sub Merge_DP_Detail_FIles(ByRef DP_ID As String, ByRef Old_DP_ID As String)
        Dim Write_DP_ID_Log As Boolean

        '12th Dec Saral 2018 DP_ID merge function
        On Error GoTo ErrHandler
        Dim refDPtxtPath() As String
        Dim DP_Path As String
        Dim file_num As Integer
        Dim open_filenum As Integer
        Dim skipfile As Boolean
        Dim append_Dpid As String
        Dim error_count As Integer
        Dim DeleteFile As Boolean
        Dim DP_Sharedpath As String
        Dim BasePCName As String
        Dim refDPsharedpath() As String
        Dim Ref_line As String
        Dim i, j As Integer
        Dim fso As Scripting.FileSystemObject
        DP_Path = ""
        BasePCName = ""
        fso = New Scripting.FileSystemObject
        Dim TmpDPPaths As String

        TmpDPPaths = GetAll_DP_ID_txt_Paths()
        ' BasePCName is passed by reference and later written into a newly built ID line.
        DP_Sharedpath = GetCurDPSharedpaths(BasePCName)
        Dim cnt, chkcnt As Integer
        If TmpDPPaths <> "" Then
            ' The trailing "|" leaves an empty last element, which the loop skips.
            refDPtxtPath = Split(TmpDPPaths, "|")
            If TmpDPPaths = "" Then
                cnt = -1
            Else
                cnt = UBound(refDPtxtPath)
            End If
            If DP_Sharedpath <> "" Then
                refDPsharedpath = Split(DP_Sharedpath, "::")

            End If
            If DP_Sharedpath = "" Then
                chkcnt = -1
            Else
                chkcnt = UBound(refDPsharedpath)
            End If
            For i = LBound(refDPtxtPath) To cnt 'old_dp_name path To Merge DP_ID
                If refDPtxtPath(i) <> "" Then
                    If fso.FileExists(refDPtxtPath(i)) Then
                        DeleteFile = False
                        error_count = 0
                        ' A file of 1,000,000 bytes or more is read only up to its first line and
                        ' then deleted; if it is the matching file, the write below recreates it
                        ' at DP_Path.
                        If fso.GetFile(refDPtxtPath(i)).Size >= 1000000 Then
                            DeleteFile = True
                        End If
                        file_num = FreeFile()
                        FileOpen(file_num, refDPtxtPath(i), OpenMode.Input, , OpenShare.Shared)
                        open_filenum = file_num
                        Dim first_line As Boolean = True
                        skipfile = True
                        Do While EOF(file_num) = False
                            Ref_line = LineInput(file_num)
                            If Ref_line <> "" Then
                                ' Only the first non-empty line of a file is tested, and only
                                ' while no match has been found; other lines are added to
                                ' Old_DP_ID. With no shared paths, first lines are neither tested
                                ' nor recorded, every file is deleted, and a new file is created.
                                If first_line And DP_ID = "" Then '12th Dec Saral 2018 DP_ID merge function
                                    If DP_Sharedpath <> "" Then
                                        Dim dp_arg As String = getArgColVal("DP", Ref_line)
                                        For j = LBound(refDPsharedpath) To chkcnt
                                            If refDPsharedpath(j) <> "" Then
                                                ' Both sides are wrapped in "::" so only whole paths
                                                ' match, case-insensitively. The first matching file
                                                ' wins; every later file skips the test and is
                                                ' deleted.
                                                If InStr(1, "::" & dp_arg & "::", "::" & refDPsharedpath(j) & "::", CompareMethod.Text) > 0 Then
                                                    DP_ID = Ref_line
                                                    DP_Path = refDPtxtPath(i)
                                                    skipfile = False
                                                    Exit For
                                                End If
                                            End If
                                        Next
                                        If DP_ID = "" Then
                                            ' error_count is reset for each file, so each file
                                            ' adds at most 20 lines to Old_DP_ID.
                                            If error_count < 20 Then
                                                Old_DP_ID = Old_DP_ID & Ref_line & " , "
                                                error_count = error_count + 1
                                            End If
                                        Else
                                            '06th April 2019 single DP_ID append funtion
                                            append_Dpid = dp_arg
                                            ' Adds current shared paths that the stored DP field
                                            ' lacks; e.g. a stored "P1::" with shared paths
                                            ' "P1::P2" becomes "P1::P2::".
                                            For j = LBound(refDPsharedpath) To chkcnt
                                                If refDPsharedpath(j) <> "" Then
                                                    If InStr(1, "::" & append_Dpid & "::", "::" & refDPsharedpath(j) & "::", CompareMethod.Text) = 0 Then
                                                        If Right(append_Dpid, 2) = "::" Then
                                                            append_Dpid = append_Dpid & refDPsharedpath(j)
                                                        Else
                                                            append_Dpid = append_Dpid & "::" & refDPsharedpath(j)
                                                        End If

                                                    End If
                                                End If
                                            Next
                                            If append_Dpid <> dp_arg Then
                                                If Right(append_Dpid, 2) <> "::" Then
                                                    append_Dpid = append_Dpid & "::"
                                                End If
                                                ' The extended DP text is written back into the full
                                                ' line, and the flag makes the file be rewritten.
                                                DP_ID = Replace(DP_ID, dp_arg, append_Dpid, , , CompareMethod.Text)
                                                Write_DP_ID_Log = True
                                            End If
                                        End If
                                    End If
                                Else
                                    If error_count < 20 Then
                                        Old_DP_ID = Old_DP_ID & Ref_line & " , "
                                        error_count = error_count + 1
                                    End If
                                End If
                                first_line = False
                            End If
                            If DeleteFile Then
                                Exit Do
                            End If

                        Loop

                        FileClose(file_num)
                        open_filenum = 0
                        ' A file that did not match is deleted whatever its size; a large matching
                        ' file is deleted too and, if the delete succeeds, written again below.
                        If skipfile Then
                            DeleteFileNew(refDPtxtPath(i), "Merge_DP_Detail_FIles", "")
                        ElseIf DeleteFile Then
                            If DeleteFileNew(refDPtxtPath(i), "Merge_DP_Detail_FIles", "") Then
                                Write_DP_ID_Log = True
                            End If
                        End If
                    End If

                End If
            Next
        End If
        ' With no match, a new file under OtherData is named from a 12-hour timestamp with AM/PM,
        ' while the new ID uses a 24-hour ddMMyyyyHHmmss timestamp.
        If DP_Path = "" Then

            DP_Path = data_folder_path & "\OtherData\DP_Details_" & Format(Now, "ddMMyyyyhhmmsstt") & ".txt"
            ' The line uses the #KEY$value| layout from which the final getArgColVal call reads
            ' the ID back.
            DP_ID = "#ID$" & Format(Now, "ddMMyyyyHHmmss") & "|#DP$" & DP_Sharedpath & "|#PCNAME$" & BasePCName & "|"
            Write_DP_ID_Log = True
        Else
            ' A matching file is rewritten only if lines were collected, shared paths were added,
            ' or a large file was deleted.
            If Old_DP_ID <> "" Then
                Write_DP_ID_Log = True
            End If
        End If
        If Write_DP_ID_Log Then
            file_num = FreeFile()
            ' If OpenFilewithRetry fails, nothing is written, but DP_ID is still reduced to its ID
            ' below.
            If OpenFilewithRetry(DP_Path, file_num) Then
                open_filenum = file_num
                PrintLine(file_num, DP_ID)
                If Old_DP_ID <> "" Then
                    PrintLine(file_num, Old_DP_ID)
                End If
                FileClose(file_num)
                open_filenum = 0
            End If
        End If
        ' The caller receives only the ID field; the full line stays in the file.
        DP_ID = getArgColVal("ID", DP_ID)
        refDPtxtPath = Nothing
        fso = Nothing
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(TokenStatistics) & "Merge_DP_Detail_FIles", False, True)
        If open_filenum Then
            FileClose(open_filenum)
        End If
    End Sub

    ''' <summary>
    ''' Checks whether a formula row applies to the current assessment year, coded from two
    ''' two-digit parts of AssYear, e.g. "2023-2024" gives "2324". ApplicableStr may be empty
    ''' (always applies), a single code, a comma-separated list of codes, or a four-character code
    ''' followed by A (this code and later) or B (this code and earlier, lowercase b also accepted).
    ''' For example, "2122A" applies from 2122 on. The comparison is a string comparison, which
    ''' orders four-digit codes correctly. Returns False otherwise, including after an error.
    ''' </summary>
    Public Function IsFormulaRowApplicable(ByRef ApplicableStr As String) As Boolean
        On Error GoTo ErrHandler

        Dim DynasystemIDate As String
        DynasystemIDate = Mid(AssYear, 3, 2) & Mid(AssYear, 8, 2)
        If ApplicableStr = "" Or DynasystemIDate = ApplicableStr Or InStr("," & ApplicableStr & ",", "," & DynasystemIDate & ",") > 0 Or (InStr(1, ApplicableStr, "A") > 0 And DynasystemIDate >= Mid(ApplicableStr, 1, 4)) Or (InStr(1, UCase(ApplicableStr), "B") > 0 And DynasystemIDate <= Mid(ApplicableStr, 1, 4)) Then

            Return True
        End If

        Exit Function


ErrHandler:
        msglog(Err.Description & Space(TokenStatistics) & "IsFormulaRowApplicable", False, True)
    End Function

End Module
