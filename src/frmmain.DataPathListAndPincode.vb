' Routines on the main form that locate a company's data-path record among the DP id text files,
' pass PC-name changes on to user folders, and handle the GST quarterly-payment checkbox, pincode
' validation, removal of block-message files and a connectivity check. The PC-name flow takes two
' steps. UpdateallApppath_CAERP_DPListtxt writes a PcNamechange.txt marker into each user folder
' whose DP list points at the old machine. Checkpcnamechnagetxt_and_setDP later reads that marker
' from curdir1, rewrites data_folder_path and deletes the marker. Each routine logs errors through
' msglog with its own name, and handlers close any file number still recorded as open. Gridfocus
' set to True marks control changes made by code, so event handlers can ignore them.
Option Strict Off
Option Explicit On

Imports AxwingridCAERPV1
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class frmmain
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True once a file in the DP id list has a first non-empty line whose trimmed ID
    ''' column equals the trimmed DPidfromcompinfo. An empty id or an empty path list returns False
    ''' without touching any file.
    ''' </summary>
    Public Function matchdpid(ByVal DPidfromcompinfo As String) As Boolean

        On Error GoTo ErrHandler
        Dim p() As String
        Dim ArgDataPath As String
        Dim targetfile As String
        Dim targetdp_path As String
        Dim matchedfilebefore As Boolean
        Dim tmline As String
        Dim writeline As String
        Dim DPfrompath As String
        Dim loopcount As Integer
        Dim firstline As Boolean
        Dim list_dp_ID_textpaths As String
        Dim fsoTaxA As Scripting.FileSystemObject
        Dim fsoTaxA_filenumber As Integer
        Dim c_DpPath As Integer
        Dim d_DpPath As Integer
        Dim odd_print_DPidText As String
        Dim logOn_cs As String
        Dim baseprompt As String
        Dim CurrentSharePath As String
        Dim ArrDataPath() As String
        Dim FileopenFlag As Integer
        Dim delete_file As Boolean
        Dim i_DpPath() As Integer
        Dim fileopenflg_OK As Integer
        Dim Checkpcnamechnagetxt_and_setDP As Boolean

        matchdpid = False
        targetfile = ""
        targetdp_path = ""
        writeline = ""
        ArgDataPath = ""
        odd_print_DPidText = ""

        If Trim(DPidfromcompinfo) = "" Then
            Exit Function
        End If

        ' The result is a "|"-separated list of file paths; empty segments and paths that do not
        ' exist are skipped.
        list_dp_ID_textpaths = modFunction3.GetAll_DP_ID_txt_Paths()

        If Trim(list_dp_ID_textpaths) = "" Then
            Exit Function
        End If


        fsoTaxA = New Scripting.FileSystemObject

        CurrentSharePath = GetCurDPSharedpaths(ArgDataPath)

        If list_dp_ID_textpaths <> "" Then
            p = Split(list_dp_ID_textpaths, "|", , CompareMethod.Binary)
            If list_dp_ID_textpaths = "" Then
                c_DpPath = -1
            Else
                c_DpPath = UBound(p)
            End If
            For d_DpPath = LBound(p) To c_DpPath
                If p(d_DpPath) <> "" Then
                    If fsoTaxA.FileExists(p(d_DpPath)) Then
                        ' delete_file and loopcount are reset for each file, but
                        ' odd_print_DPidText keeps collecting across all files read before a
                        ' match.
                        delete_file = False
                        loopcount = 0
                        ' A file of 1,000,000 bytes or more is read only as far as its first line
                        ' (the loop exits further down). If it matches, it is deleted and
                        ' rewritten from the kept line.
                        If fsoTaxA.GetFile(p(d_DpPath)).Size >= 1000000 Then
                            delete_file = True
                        End If
                        fsoTaxA_filenumber = FreeFile()
                        FileOpen(fsoTaxA_filenumber, p(d_DpPath), OpenMode.Input, OpenAccess.Default, OpenShare.Shared)

                        ' fileopenflg_OK mirrors the open file number so ErrHandler can close it;
                        ' it goes back to 0 after every close.
                        fileopenflg_OK = fsoTaxA_filenumber
                        firstline = True
                        ' matchedfilebefore starts True, so a file that does not match is queued
                        ' for deletion after its loop ends.
                        matchedfilebefore = True

                        While Not EOF(fsoTaxA_filenumber)

                            tmline = LineInput(fsoTaxA_filenumber)

                            If tmline <> "" Then
                                ' Only the first non-empty line of each file is tested for the id,
                                ' and only while no match has been kept yet.
                                If firstline And writeline = "" Then
                                    DPfrompath = getArgColVal("DP", tmline)
                                    ' Example: with the list "A|B", if A's first line has ID X and
                                    ' B's has ID Y, a call with "Y" skips A and matches on B.
                                    If Trim(getArgColVal("ID", tmline)) = Trim(DPidfromcompinfo) Then
                                        writeline = tmline
                                        targetdp_path = p(d_DpPath)
                                        matchedfilebefore = False
                                        matchdpid = True
                                        ' The file is closed before it may be deleted. The GoTo
                                        ' leaves the file loop, so files after the match are
                                        ' neither read nor queued for deletion.
                                        FileClose(fsoTaxA_filenumber)
                                        fileopenflg_OK = 0
                                        ' Checkpcnamechnagetxt_and_setDP here is a local Boolean
                                        ' that shadows the function of the same name. Setting it
                                        ' forces the matched file to be rewritten below.
                                        If delete_file = True Then
                                            If DeleteFileNew(p(d_DpPath), "matchdpid", "") Then
                                                Checkpcnamechnagetxt_and_setDP = True
                                            End If
                                        End If
                                        GoTo LABLMATCHDPID
                                    Else
                                        If writeline = "" Then
                                            ' Up to 20 non-matching lines per file are joined into
                                            ' odd_print_DPidText, each followed by " , ".
                                            If loopcount < 20 Then
                                                odd_print_DPidText = odd_print_DPidText & tmline & " , "
                                                loopcount = loopcount + 1
                                            End If
                                        Else
                                            If CurrentSharePath <> "" Then
                                                baseprompt = CurrentSharePath
                                                If baseprompt <> DPfrompath Then
                                                    If Microsoft.VisualBasic.Right(baseprompt, 2) <> "::" Then baseprompt = baseprompt & "::"
                                                    writeline = Replace(writeline, DPfrompath, baseprompt, , , vbTextCompare)
                                                    Checkpcnamechnagetxt_and_setDP = True
                                                End If
                                            End If
                                        End If
                                    End If
                                Else
                                    If loopcount < 20 Then
                                        odd_print_DPidText = odd_print_DPidText & tmline & " , "
                                        loopcount = loopcount + 1
                                    End If
                                End If
                                firstline = False
                            End If
                            ' For an oversized file, reading stops after the first line read, even
                            ' if that line is empty.
                            If delete_file = True Then
                                matchedfilebefore = True
                                Exit While
                            End If
                        End While

                        i_DpPath = New Integer() {fsoTaxA_filenumber}
                        FileClose(i_DpPath)

                        fileopenflg_OK = 0
                        If matchedfilebefore = True Then
                            ' Paths are prepended, giving for example "A," or "B,A,"; the trailing
                            ' empty element is skipped when deleting.
                            targetfile = p(d_DpPath) & "," & targetfile
                        End If

                    End If
                End If
            Next

LABLMATCHDPID:
            ' Deletion and rewriting happen only after a match; with no match every file is left
            ' as it was.
            If Not writeline = "" Then
                If Not targetfile = "" Then
                    ' Every non-matching file read before the match is deleted here. The matched
                    ' file is not in this list.
                    ArrDataPath = Split(targetfile, ",", , CompareMethod.Binary)
                    If targetfile = "" Then
                        FileopenFlag = -1
                    Else
                        FileopenFlag = UBound(ArrDataPath)
                    End If
                    For d_DpPath = LBound(ArrDataPath) To FileopenFlag
                        If Trim(ArrDataPath(d_DpPath)) <> "" Then
                            DeleteFileNew(ArrDataPath(d_DpPath), "matchdpid", "")
                        End If
                    Next
                End If

                ' The matched file is rewritten with the matched line first, then all collected
                ' lines as one line. In the A/B example, B ends up holding B's first line followed
                ' by A's lines.
                If Not odd_print_DPidText = "" Or Checkpcnamechnagetxt_and_setDP = True Then
                    fsoTaxA_filenumber = FreeFile()
                    If OpenFilewithRetry(targetdp_path, fsoTaxA_filenumber) = True Then
                        fileopenflg_OK = fsoTaxA_filenumber
                        PrintLine(fsoTaxA_filenumber, writeline)
                        If Not odd_print_DPidText = "" Then
                            PrintLine(fsoTaxA_filenumber, odd_print_DPidText)
                        End If
                        i_DpPath = New Integer() {fsoTaxA_filenumber}
                        FileClose(i_DpPath)
                        fileopenflg_OK = 0
                    End If
                End If
            End If
        End If

        Erase p
        fsoTaxA = Nothing
        Exit Function

ErrHandler:
        ' On any error the routine logs, closes the open file if any, and returns whatever
        ' matchdpid held at that point.
        logOn_cs = Err.Description & Space(10) & "matchdpid"
        msglog(logOn_cs, False, True)
        If fileopenflg_OK <> 0 Then
            i_DpPath = New Integer() {fileopenflg_OK}
            FileClose(i_DpPath)
        End If
    End Function

    ''' <summary>
    ''' Keeps the quarterly-payment checkbox (ChkArray(10)) consistent with the months already
    ''' filed. It refreshes the QRMP list and GSTR-2B menus and pushes the form into msfg1.
    ''' </summary>
    Private Sub chkGSTQuarter_monthpayment_Click()
        Dim DPlist As String
        Dim FilingMonthList As String
        Dim sresult As String
        Dim tmpGridfocus As Boolean


        Dim response As String

        On Error GoTo ErrHandler


        Dim msgstr1 As String
        Dim msgstr2 As String
        Dim msgstr3 As String
        Dim Forms_Applicable As String

        ' When Gridfocus is True the change came from code, so the handler returns at once. Lines
        ' below set it around their own CheckState changes so the resulting event does nothing.
        If Gridfocus = True Then Exit Sub
        FilingMonthList = ""
        sresult = ""
        DPlist = ""
        tmpGridfocus = Gridfocus
        ' The three lists read after this call come from it. sresult and DPlist feed the QRMP list
        ' further down.
        get_quarterlist_basedon_returns(sresult, FilingMonthList, DPlist)


        ' And binds tighter than Or, so the test is: box checked and either (year at least 2021
        ' with all of "06", "09", "12" and "03" in FilingMonthList) or (year 2020 with "03").
        ' Example: year 2022 with list "06,09,12,03" unchecks the box again and shows message
        ' 2145.
        If ChkArray(10).CheckState = System.Windows.Forms.CheckState.Checked And (ay_First_part >= 2021 And _
   InStr(1, "," & FilingMonthList & ",", "06") > 0 And InStr(1, "," & FilingMonthList & ",", "09") > 0 And _
InStr(1, "," & FilingMonthList & ",", "12") > 0 And InStr(1, "," & FilingMonthList & ",", "03") > 0 Or _
(ay_First_part = 2020 And InStr(1, "," & FilingMonthList & ",", "03") > 0)) Then


            tmpGridfocus = Gridfocus
            Gridfocus = True
            ChkArray(10).CheckState = System.Windows.Forms.CheckState.Unchecked
            Gridfocus = tmpGridfocus

            msgstr1 = ""
            msgstr2 = ""
            msgstr3 = ""
            MsgWelrezo("2145", msgstr1, msgstr2, msgstr3)
            Exit Sub
        ElseIf ChkArray(10).CheckState = System.Windows.Forms.CheckState.Unchecked And _
                    (ay_First_part >= 2021 And (InStr(1, "," & sresult & ",", "06") > 0 Or InStr(1, "," & sresult & ",", "09") > 0 Or _
                InStr(1, "," & sresult & ",", "12") > 0 Or InStr(1, "," & sresult & ",", "03") > 0) Or _
                    (ay_First_part = 2020 And InStr(1, "," & sresult & ",", "03") > 0)) Then

            ' Reached when the box is unchecked but any quarter-end month appears in sresult (or
            ' "03" in 2020); the box is checked again and message 2148 shown. InStr matches
            ' substrings anywhere, since the searched text has no commas around it.
            tmpGridfocus = Gridfocus
            Gridfocus = True
            ChkArray(10).CheckState = System.Windows.Forms.CheckState.Checked
            Gridfocus = tmpGridfocus

            msgstr1 = ""
            msgstr2 = ""
            msgstr3 = ""
            MsgWelrezo("2148", msgstr1, msgstr2, msgstr3)
            Exit Sub
        End If

        ' A non-empty Q4 frequency value stored in cell (8,24) only triggers notice 2157;
        ' processing continues.
        If InStr(1, msfg1.get_TextMatrix(8, 24), "#" & ay_First_part & "_Q4_FREQUENCY$") > 0 Then
            If Trim(GetOrSetArgValue(msfg1.get_TextMatrix(8, 24), "#" & ay_First_part & "_Q4_FREQUENCY$", "|", "", False, "")) <> "" Then

                MsgWelrezo("2157", "", "", "")
            End If
        End If


        ' The year here comes from the first four characters of txtname(2), not from
        ' ay_First_part.
        If Val(Mid(txtname(2).Text, 1, 4)) >= 2021 Then
            If ChkArray(10).CheckState = System.Windows.Forms.CheckState.Checked Then
                set_QRMPlist(sresult & "," & DPlist)

            Else
                set_QRMPlist("")

            End If
        End If

        set_qrmp_controls_visibility()

        ' Both quarterly GSTR-2B menu items are hidden first; Setgstr2b_Qrtrmenu(False) is then
        ' called only for years from 2021 with a non-empty applicable-forms list.
        mnuGSTR2ereturnArr(menu_index(mnuGSTR2ereturnArr, "DOWNLOAD_GSTR2B_QRTR_EXCEL")).Visible = False
        mnuGSTR2ereturnArr(menu_index(mnuGSTR2ereturnArr, "2BQRTR_GETDATAGSTN")).Visible = False
        Forms_Applicable = GetAplcbleFormsList
        If Forms_Applicable <> "" Then
            If ay_First_part >= 2021 Then

                Call Setgstr2b_Qrtrmenu(False)
            End If
        End If

        ' Form values are copied into msfg1 and the edit flags reset after each change that passes
        ' the checks above.
        formtogrid(Me, msfg1, -1, -1)
        setflags_forfile_edit(False)
        Exit Sub

ErrHandler:
        ' Restores the Gridfocus value saved before the failing step.
        Gridfocus = tmpGridfocus
        response = Err.Description & Space(10) & "chkGSTQuarter_monthpayment_Click"

        msglog(response, False, True)
    End Sub


    ''' <summary>
    ''' For each user folder listed in DPUsers.txt that holds telvanix.exe, it loads that user's
    ''' CAERP_DPList.txt. If a DP row has this DP id and points at \\oldpcname\, it writes a
    ''' PcNamechange.txt marker into the user folder.
    ''' </summary>
    Public Sub UpdateallApppath_CAERP_DPListtxt(ByVal sDatapath As String, ByVal oldpcname As String, ByVal newpcname As String, ByVal DPidfromcompinfo As String)
        On Error GoTo ErrHandler
        Dim fso As Scripting.FileSystemObject
        Dim tmgrid As AxwingridCAERPV1.Axwingrid
        Dim cr As Integer
        Dim dpuser As String
        Dim test As Boolean
        Dim DPusers_fpath As String
        Dim L_DPusers_fpath As Integer
        Dim tmparr(10) As String
        Dim DP_Applist_colhdr(7) As String
        Dim cal_welrezo_rf_pth As String
        Dim Errormessage As String
        Dim controletmp As Object


        fso = New Scripting.FileSystemObject
        If DPidfromcompinfo = "" Then
            Exit Sub
        End If
        ' Nothing happens without a DP id or without DPUsers.txt in the data path's OtherData
        ' folder.
        DPusers_fpath = sDatapath & "\OtherData\DPUsers.txt"
        If Not fso.FileExists(DPusers_fpath) Then
            Exit Sub
        End If

        Dim th As Integer

        controletmp = Me
        ' A temporary grid serves as a buffer for each list file. It is removed at the end, or by
        ' RemoveGridControl in the error handler.
        addGridControl(controletmp, "MSFGDplist")

        L_DPusers_fpath = FreeFile()
        FileOpen(L_DPusers_fpath, sDatapath & "\OtherData\DPUsers.txt", OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)
        ' th keeps the file number so ErrHandler can close DPUsers.txt.
        th = L_DPusers_fpath

        While Not EOF(L_DPusers_fpath)
            cal_welrezo_rf_pth = ""
            dpuser = ""
            ' Each FileGet reads one record into the 11-string tmparr; element 2 holds the user
            ' folder.
            FileGet(L_DPusers_fpath, tmparr)


            dpuser = Trim(tmparr(2))


            ' Only folders holding telvanix.exe are followed.
            If fso.FolderExists(dpuser) And fso.FileExists(dpuser & "\telvanix.exe") = True Then
                cal_welrezo_rf_pth = get_winmanrf_path(dpuser & "\Ulist.txt")
            End If

            ' cal_welrezo_rf_pth stays empty when the folder check above fails.
            If fso.FileExists(cal_welrezo_rf_pth & "\CAERP_DPList.txt") Then

                ' The grid is cleared before every load so rows from the previous user's list do
                ' not carry over.
                CObj(Controls("MSFGDplist")).rows = 0
                CObj(Controls("MSFGDplist")).cols = 0

                FileReadWrite(cal_welrezo_rf_pth & "\CAERP_DPList.txt", False, 7, "DP", "RA", DP_Applist_colhdr, "", CType(Controls("MSFGDplist"), AxwingridCAERPV1.Axwingrid), 0, "", False, False, "UpdateallApppath_CAERP_DPListtxt", False, Nothing)
                test = False

                ' A row qualifies when column 0 is "DP", column 2 equals the DP id
                ' (case-sensitive), column 4 contains \\oldpcname\ and column 7 contains the user
                ' folder (both ignoring case).
                For cr = 0 To (CObj(Controls("MSFGDplist")).rows - 1)
                    If UCase(Trim(CObj(Controls("MSFGDplist")).get_TextMatrix(cr, 0))) = "DP" Then
                        tmgrid = CType(Controls("MSFGDplist"), AxwingridCAERPV1.Axwingrid)
                        If DPidfromcompinfo = tmgrid.get_TextMatrix(cr, 2) And InStr(1, tmgrid.get_TextMatrix(cr, 4), "\\" & oldpcname & "\", CompareMethod.Text) > 0 Then
                            If InStr(1, CObj(Controls("MSFGDplist")).get_TextMatrix(cr, 7), dpuser, CompareMethod.Text) > 0 Then
                                Dim stream As Scripting.TextStream
                                ' The marker is overwritten, so it holds only the latest rename,
                                ' in the form #oldpcname$old|#Newpcname$new|.
                                stream = fso.CreateTextFile(dpuser & "\PcNamechange.txt", True)
                                stream.Write("#oldpcname$" & oldpcname & "|" & "#Newpcname$" & newpcname & "|")
                                stream.Close()
                            End If
                        End If
                    End If
                Next cr

            End If

        End While
LABLEXIT:

        FileClose(L_DPusers_fpath)
        Controls.Remove(Controls("MSFGDplist"))
        th = 0
        Array.Clear(tmparr, 0, tmparr.Length)
        fso = Nothing

        Exit Sub

ErrHandler:
        Errormessage = Err.Description & Space(10) & "UpdateallApppath_CAERP_DPListtxt"
        msglog(Errormessage, False, True)
        If th <> 0 Then
            FileClose(th)
        End If
        ModFilter.RemoveGridControl("MSFGDplist")
    End Sub

    ''' <summary>
    ''' Applies a pending PC rename to data_folder_path when the data folder is on the network. It
    ''' returns True only if the path was switched and saved back to the DP list grid.
    ''' </summary>
    Public Function Checkpcnamechnagetxt_and_setDP(ByVal extracol As Collection, ByVal DPidfromcompinfo As String) As Boolean
        On Error GoTo ErrHandler
        Dim fso As Scripting.FileSystemObject
        Dim protoc As String
        Dim filenumber_tfpct As Integer

        Dim liner, oldpcname, newpcname, checknetworknn As String
        Dim tgcomp_network_fpath(0) As Integer
        Dim Errmessg As String
        Dim frm As MDIItax
        Dim tmgrid As AxwingridCAERPV1.Axwingrid

        fso = New Scripting.FileSystemObject
        liner = ""
        oldpcname = ""
        newpcname = ""
        ' Only data folders reported as "NETWORK" are checked for a rename marker.
        checknetworknn = isNetworkfold(data_folder_path)
        If checknetworknn = "NETWORK" Then
            If fso.FileExists(curdir1 & "\PcNamechange.txt") Then
                filenumber_tfpct = FreeFile()
                FileOpen(filenumber_tfpct, curdir1 & "\PcNamechange.txt", OpenMode.Input, OpenAccess.Default, OpenShare.Shared)
                ' Only the first line is read, and the file is closed at once so it can be deleted
                ' below.
                If Not EOF(filenumber_tfpct) Then
                    liner = LineInput(filenumber_tfpct)
                End If
                tgcomp_network_fpath = New Integer() {filenumber_tfpct}
                FileClose(tgcomp_network_fpath)

                filenumber_tfpct = 0
                If liner <> "" Then
                    oldpcname = getArgColVal("oldpcname", liner)
                    newpcname = getArgColVal("newpcname", liner)
                End If
                If Trim(oldpcname) <> "" Then
                    ' Example: data_folder_path "\\PC1\share\data", oldpcname "pc1" and newpcname
                    ' "PC2" give "\\PC2\share\data", since the match ignores case.
                    If InStr(1, data_folder_path, "\\" & oldpcname & "\", CompareMethod.Text) > 0 Then
                        If newpcname <> "" Then
                            protoc = Replace(data_folder_path, "\\" & oldpcname & "\", "\\" & newpcname & "\", , , vbTextCompare)
                            ' The new path is adopted only if it has an OtherData folder;
                            ' otherwise the path stays unchanged and the result is False.
                            If fso.FolderExists(protoc & "\OtherData") Then
                                data_folder_path = protoc
                                ' Item 1 of extracol gets the new path, and the DP row is saved
                                ' into MDIItax.MSFG_DPList before the grid is assigned back.
                                EditCollectionItem(extracol, 1, data_folder_path)
                                frm = My.Forms.MDIItax
                                tmgrid = frm.MSFG_DPList
                                SaveCompInfoToGrid(tmgrid, "DP", data_folder_path, DPidfromcompinfo, extracol, False, False, True)
                                frm.MSFG_DPList = tmgrid

                                Checkpcnamechnagetxt_and_setDP = True
                            End If
                        End If
                    End If
                End If
                ' The marker is deleted whenever it existed, whether or not the path changed, so
                ' each rename is applied at most once.
                DeleteFileNew(curdir1 & "\PcNamechange.txt", "Checkpcnamechnagetxt_and_setDP", "")
            End If
        End If

LABLEXIT:
        Exit Function
ErrHandler:
        If filenumber_tfpct <> 0 Then
            tgcomp_network_fpath = New Integer() {filenumber_tfpct}
            FileClose(tgcomp_network_fpath)
        End If
        Errmessg = Err.Description & Space(10) & "Checkpcnamechnagetxt_and_setDP"
        msglog(Errmessg, False, True)


    End Function
    ''' <summary>
    ''' Returns True when the trimmed text of txtname(txt_id) equals an entry of lstPin(lst_id),
    ''' ignoring case. When no entry matches, it clears the textbox and its stored selection and
    ''' returns False. Empty text also returns False, with no change.
    ''' </summary>
    Public Function validateinpincodedb(ByVal txt_id As Byte, ByVal lst_id As Byte) As Boolean
        On Error GoTo ErrHandler
        Dim tgGridfocus As Boolean
        Dim i As Integer
        Dim flg_inpincdb As Boolean
        Dim msg As String
        tgGridfocus = Gridfocus

        ' Validation runs only when ay_First_part is at least 2050.
        If (ay_First_part >= "2050") Then
            If Trim(txtname(txt_id).Text) <> "" Then
                validateinpincodedb = False
                ' The pincode list is reloaded before the search so it matches the current text.
                Loadlist_Pincode(lst_id, txt_id, "", False, True, True, False)

                For i = 0 To lstPin(lst_id).Items.Count - 1
                    If UCase(Trim(lstPin(lst_id).Items(i))) = UCase(Trim(txtname(txt_id).Text)) Then
                        flg_inpincdb = True
                        validateinpincodedb = True
                        Exit For
                    End If
                Next i
                If flg_inpincdb = False Then
                    ' Gridfocus is True while the textbox is cleared, so the resulting change is
                    ' treated as made by code.
                    Gridfocus = True
                    txtname(txt_id).Text = ""
                    Gridfocus = False
                    Save_AutoSelectIdentification(txt_id, "")

                End If
            End If
        End If

LABLEXIT:
        Exit Function
ErrHandler:
        Gridfocus = tgGridfocus
        msg = Err.Description & Space(10) & "validateinpincodedb"
        msglog(msg, False, True)
    End Function
    ''' <summary>
    ''' Removes the website-block and schema-block message files, plain and GST, from
    ''' CurUserAPPpath.
    ''' </summary>
    Private Sub DeletewebsiteBlockmsgtxt()

        Dim filename As String
        Dim filename_GST As String
        Dim response As String

        On Error GoTo ErrHandler

        filename = "websiteBlockmsg.txt"
        filename_GST = "websiteBlockmsg_GST.txt"

        'Subfolders have # at the end of folder name
        If InStrRev(CurUserAPPpath, "_#", , CompareMethod.Binary) > 0 Then Exit Sub

        DeleteFileNew(CurUserAPPpath & "\" & filename, "DeletewebsiteBlockmsgtxt", "")
        DeleteFileNew(CurUserAPPpath & "\" & filename_GST, "DeletewebsiteBlockmsgtxt", "")

        DeleteFileNew(CurUserAPPpath & "\schemablock.txt", "DeletewebsiteBlockmsgtxt", "")
        DeleteFileNew(CurUserAPPpath & "\GST_schemablock.txt", "DeletewebsiteBlockmsgtxt", "")

        Exit Sub


ErrHandler:
        response = Err.Description & Space(10) & "DeletewebsiteBlockmsgtxt"

        msglog(response, False, True)

    End Sub
    ''' <summary>
    ''' Returns True only when a GET to ServerIP answers with status 200. Any other status or a
    ''' raised error gives False, and errors are logged.
    ''' </summary>
    Private Function CheckForInternet2(ByVal ServerIP As String) As Boolean

        On Error GoTo ErrHandler

        ServerIP = Replace(ServerIP, "http", "https", 1, , CompareMethod.Text)

        Dim httpRequest As MSXML2.XMLHTTP
        httpRequest = New MSXML2.XMLHTTP

        ' The last argument False makes the request synchronous: Send blocks until a response or
        ' an error arrives.
        httpRequest.Open("GET", ServerIP, False)
        httpRequest.Send()

        If httpRequest.Status = 200 Then
            CheckForInternet2 = True
        Else
            CheckForInternet2 = False
        End If
        httpRequest = Nothing
LABLEXIT:
        Exit Function
ErrHandler:
        CheckForInternet2 = False
        Dim Errormsg As String
        Errormsg = Err.Description & Space(10) & "CheckForInternet2"
        msglog(Errormsg, False, True)


    End Function

End Class
