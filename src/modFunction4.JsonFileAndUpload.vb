' Moves downloaded JSON reply files into a parallel "Imported" folder tree, reads quoted tag
' values out of JSON text by plain string search, and runs a two-stage GST e-filing. In Json_File,
' a first GST_Getrequest call (mode 3, logged as the summary download) writes a reply whose file
' name is built from the values stored under JSONREQUNQKEY and JSONREQID. Its status_cd is checked
' before a second call (mode 6) is made, and that call's reply must carry an acknowledgement
' number. GST_UploadProcess gates and repeatedly shows the upload form, and the two grid helpers
' find category names and header column indexes in a flex grid.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VB = Microsoft.VisualBasic
Imports stdole
Imports Scripting
Imports System.IO

Partial Module modFunction4
	
    ''' <summary>
    ''' Builds the target path by renaming the "Downloaded" segment, creates its folder, then copies
    ''' (overwriting), moves through ChkFilealreadyexist_B4Move, or plainly moves, depending on the
    ''' two flags. A missing source file returns silently, and errors are only logged.
    ''' </summary>
    Public Sub MoveToImportedFldr(ByVal Json_Downloadfile As String, Optional ByRef CopyFile As Boolean = False, Optional ByVal AvoidOverwrite As Boolean = False)
        On Error GoTo ErrHand
        Dim Dirname, MovedFile As String
        Dim FSO As New Scripting.FileSystemObject
        If FSO.FileExists(Json_Downloadfile) = False Then Exit Sub
        ' Start 1 with count -1 replaces every occurrence, and the text compare also matches the
        ' lowercase "downloaded" that Json_File puts in its paths. For example,
        ' ...\E-returns\X\downloaded\Y\a.json becomes ...\E-returns\X\Imported\Y\a.json.
        MovedFile = Replace(Json_Downloadfile, "Downloaded", "Imported", 1, -1, CompareMethod.Text)
        ' Folder part of the target, taken up to the last backslash, so the path must contain at
        ' least one backslash.
        Dirname = Mid(MovedFile, 1, InStrRev(MovedFile, "\") - 1)
        If FSO.FolderExists(Dirname) = False Then
            CreateFolderRecursive(Dirname)
        End If
        If CopyFile = True Then
            CopyFileNew(Json_Downloadfile, MovedFile, True, "MoveToImportedFldr", 0)
        Else
            If AvoidOverwrite = True Then
                ChkFilealreadyexist_B4Move(Json_Downloadfile, MovedFile, 5)
            Else
                MoveFileNew(Json_Downloadfile, MovedFile, "MoveToImportedFldr")
            End If
        End If
        FSO = Nothing
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "MoveToImportedFldr", False, True)
    End Sub

    ''' <summary>
    ''' Returns the text between the first two double quotes that follow TagName, so only quoted
    ''' values come back whole. The file is read as one string with no JSON parsing. The result is
    ''' "" when the file is missing, when the tag is absent, or when the text has no "resp": key and
    ''' read_from_filecontent is False. tag_found is only ever set to True, so callers must start it
    ''' at False.
    ''' </summary>
    Public Function ReadJsonFile_TagValue(ByVal Json_Downloadfile As String, ByVal TagName As String, Optional ByVal read_from_winreq As Boolean = False, Optional ByVal read_from_filecontent As Boolean = False, Optional ByRef tag_found As Boolean = False) As String
        Dim j As Integer
        Dim FSO As Scripting.FileSystemObject
        Dim temppos1 As Integer
        Dim filenum As Integer
        Dim tempstring As String
        Dim temppos2 As Integer
        ReadJsonFile_TagValue = ""
        On Error GoTo ErrHand
        FSO = New Scripting.FileSystemObject
        If FSO.FileExists(Json_Downloadfile) = False Then
            FSO = Nothing
            Exit Function
        End If
        
        filenum = FreeFile()
        FileOpen(filenum, Json_Downloadfile, OpenMode.Input, , OpenShare.Shared)
        ' j holds the open file number so ErrHand can close it. It is reset to 0 after the normal
        ' close so the handler does not close the file twice.
        j = filenum
        ' FileLen returns a Long, and CInt raises an error for files beyond Integer range, which
        ' sends control to ErrHand.
        tempstring = InputString(filenum, CInt(FileLen(Json_Downloadfile)))
        FileClose(filenum)
        j = 0
        FSO = Nothing
        
        Dim xresp As Integer
        ' The text compare makes the key search case-insensitive. A zero result leaves the whole
        ' content in play only when read_from_filecontent is True.
        xresp = InStr(1, tempstring, """resp"":", CompareMethod.Text)
        If xresp > 0 Then
            If read_from_winreq = True Then
                Dim xwinreq As Integer
                xwinreq = InStr(1, tempstring, """winreq"":", CompareMethod.Text)
                ' With read_from_winreq, a leading part of the text is kept. Otherwise the search
                ' starts at the "resp": key, so tags before it are ignored.
                tempstring = Mid(tempstring, 1, xresp - xwinreq)
            Else
                tempstring = Mid(tempstring, xresp)
            End If
        End If
        If read_from_filecontent = True Or xresp > 0 Then
            temppos1 = InStr(1, tempstring, TagName, CompareMethod.Text)
            If temppos1 > 0 Then
                tag_found = True
                tempstring = Mid(tempstring, temppos1)
                
                ' After the Mid above, the tag sits at position 1, so this points just past it.
                temppos1 = InStr(1, tempstring, TagName, CompareMethod.Text) + Len(TagName)
                ' Skips to the character after the opening quote. For example, in "status_cd":"0",
                ' with the tag "status_cd": matched, the opening quote is found and the value
                ' starts at the 0.
                temppos1 = InStr(temppos1, tempstring, """", CompareMethod.Binary) + 1
                
                ' Closing quote of the value, so the value itself cannot contain a double quote.
                temppos2 = InStr(temppos1, tempstring, """", CompareMethod.Binary)
                ReadJsonFile_TagValue = Mid(tempstring, temppos1, temppos2 - temppos1)
                Exit Function
            End If
        End If
        Exit Function
ErrHand:
        msglog(Err.Description & Space(10) & "ReadJsonFile_TagValue", False, True)
        If j <> 0 Then FileClose(j)
    End Function

    ''' <summary>
    ''' Returns False only when the check just below fails or an error occurs before the result is
    ''' set. Every later exit returns True, including failures, which are reported through
    ''' show_response_GSP, the logs, and a JSONUPLOAD status of GETRET.
    ''' </summary>
    Public Function Json_File(ByVal FormName As String, ByVal returnpart As String, ByVal GroupRow As Integer, ByVal GSTIN As String) As Boolean
        On Error GoTo ErrHand
        Dim status_cd, errmsg, errcode, getsubmitackno As String
        Dim Json_Downloadfile, Dirname As String
        Dim _Json_Downloadfile As String = ""
        Dim fname As String = ""
        Dim Category As String
        Dim FSO As Scripting.FileSystemObject
        Dim AuthToken As String = ""
        Dim dummy1 As Boolean
        ' A blank result from this grid formula stops filing before any request is sent: the
        ' upload form is closed, message 2159 is shown, and the state is saved.
        If Trim(get_result_from_formula(frmmain.msfg1, "[MSGETVALF(GSTOtherInfo,@6.54.24.00.00.00IN3)]")) = "" Then
            If IsFormLoaded("frmblankforms", "") Then
                If Not frmblankforms.IsHandleCreated Then frmblankforms.Select()
                frmblankforms.Close()
            End If
            MsgWelrezo("2159", "", "", "")
            GSTSave()
            GSTEreturnLog(GSTIN, "File", "Pan empty", "Json_File", "-")
            Exit Function
        End If
        show_response_GSP("E-filing is under process.", False)
        GSTEreturnLog(GSTIN, AuthToken, "File approval by e-signing has started", "Json_File", "-")
        Json_File = True

        ' The folder segment comes from txtname(11) with spaces removed when grid cell (7,24)
        ' reads GSTIN, otherwise from the txtname entry indexed by xlFilterNoFill.
        If UCase(Trim(frmmain.msfg1.TextMatrix(7, 24))) = "GSTIN" Then
            Dirname = Replace(frmmain.txtname(11).Text, " ", "")
        Else
            Dirname = frmmain.txtname(xlFilterNoFill).Text
        End If
        
        Category = get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GetGSTCurMonth", ""))
        If GST_Getrequest("", 0, 3, FormName, "", _
                        frmblankforms.lblGSTuploadStatus.Tag, "AFTER_SAVE", "", -1, "", 0, 0) Then
            ' The reply file name is key_id.json, using the values stored by the request, and it
            ' sits under
            ' GSTdata_folder_path\E-returns\<txtname(2)>\downloaded\<Dirname>\<Category>\<FormName>.
            fname = SetAndGetGST_EreturnStatus("R", FormName, "JSONREQUNQKEY", "", -1, "AFTER_SAVE", Nothing, 0, False) & "_" & _
            SetAndGetGST_EreturnStatus("R", FormName, "JSONREQID", "", -1, "AFTER_SAVE", Nothing, 0, False) & ".json"
            Json_Downloadfile = GSTdata_folder_path & "\E-returns\" & frmmain.txtname(2).Text & "\" _
            & "downloaded" & "\" & Dirname & "\" & Category & "\" & FormName & "\" & fname

            GSTEreturnLog(GSTIN, AuthToken, "Summary  downloaded.", "Json_File", "-")
        Else
            ' On a failed first request, JSONUPLOAD goes back to GETRET and the stored key and id
            ' are cleared before saving.
            SetAndGetGST_EreturnStatus("W", FormName, "JSONUPLOAD", "GETRET", -1, "AFTER_SAVE", Nothing, 0, False)
            SetAndGetGST_EreturnStatus("W", FormName, "JSONREQUNQKEY", "", -1, "AFTER_SAVE", Nothing, 0, False)
            SetAndGetGST_EreturnStatus("W", FormName, "JSONREQID", "", -1, "AFTER_SAVE", Nothing, 0, False)
            GSTSave()
            show_response_GSP("Summary could not be downloaded. Please try after sometime.", False)
            GSTEreturnLog(GSTIN, AuthToken, "Summary could not be downloaded. Please try after sometime.", "Json_File", "-")
            Exit Function
        End If
        ' The stored key and id are cleared once the path is built, so the second request's values
        ' cannot be confused with these.
        SetAndGetGST_EreturnStatus("W", FormName, "JSONREQUNQKEY", "", -1, "AFTER_SAVE", Nothing, 0, False)
        SetAndGetGST_EreturnStatus("W", FormName, "JSONREQID", "", -1, "AFTER_SAVE", Nothing, 0, False)
        FSO = New Scripting.FileSystemObject
        If FSO.FileExists(Json_Downloadfile) Then
            status_cd = Trim(ReadJsonFile_TagValue(Json_Downloadfile, """status_cd"":", , , dummy1))
            ' A status_cd of "0" marks a rejected summary. The message and error_cd are logged,
            ' "No document found" gets its own message box (2171), and any other text is shown
            ' with GetResponseText.
            If Trim(status_cd) = "0" Then
                errmsg = ReadJsonFile_TagValue(Json_Downloadfile, """message"":", , , dummy1)
                errcode = ReadJsonFile_TagValue(Json_Downloadfile, """error_cd"":", , , dummy1)
                GSTEreturnLog(GSTIN, AuthToken, "For summary download-Errmsg:" & errmsg & " ErrCode:" & errcode, "Json_File", "-")
                If InStr(1, errmsg, "No document found for the provided Inputs", CompareMethod.Text) > 0 Then
                    If IsFormLoaded("frmblankforms", "") Then
                        If Not frmblankforms.IsHandleCreated Then frmblankforms.Select()
                        frmblankforms.Close()
                    End If
                    MsgWelrezo("2171", "", "", "")
                Else
                    show_response_GSP("Error: " & GetResponseText(errcode, errmsg) & ". Error Code: " & errcode, True)
                End If
                SetAndGetGST_EreturnStatus("W", FormName, "JSONUPLOAD", "GETRET", -1, "AFTER_SAVE", Nothing, 0, False)
				GSTSave()
                FSO = Nothing
                Exit Function
            End If
        Else
            show_response_GSP("Summary could not be downloaded. Please try after sometime.", False)
            SetAndGetGST_EreturnStatus("W", FormName, "JSONUPLOAD", "GETRET", -1, "AFTER_SAVE", Nothing, 0, False)
            GSTSave()
            FSO = Nothing
            GSTEreturnLog(GSTIN, AuthToken, "Summary not  downloaded.", "Json_File", "-")
            Exit Function
        End If

        ' The second request receives the summary reply path. Its own reply name is built from the
        ' freshly stored key and id, in the same way as before.
        If GST_Getrequest(Json_Downloadfile, 0, 6, FormName, "", _
                         frmblankforms.lblGSTuploadStatus.Tag, "AFTER_SAVE", "", -1, "", 0, 0) Then
            getsubmitackno = SetAndGetGST_EreturnStatus("R", FormName, "JSONREQUNQKEY", "", -1, "AFTER_SAVE", Nothing, 0, False)
            AuthToken = SetAndGetGST_EreturnStatus("R", FormName, "JSONREQID", "", -1, "AFTER_SAVE", Nothing, 0, False)
            fname = getsubmitackno & "_" & AuthToken & ".json"
            _Json_Downloadfile = GSTdata_folder_path & "\E-returns\" & frmmain.txtname(2).Text & "\" _
            & "downloaded" & "\" & Dirname & "\" & Category & "\" & FormName & "\" & fname
            SetAndGetGST_EreturnStatus("W", FormName, "JSONREQUNQKEY", "", -1, "AFTER_SAVE", Nothing, 0, False)
            SetAndGetGST_EreturnStatus("W", FormName, "JSONREQID", "", -1, "AFTER_SAVE", Nothing, 0, False)
            If FSO.FileExists(_Json_Downloadfile) Then
                status_cd = Trim(ReadJsonFile_TagValue(_Json_Downloadfile, """status_cd"":", , , dummy1))
                ' ack_num is tried first and ack_no second. Any non-blank acknowledgement counts
                ' as filed, whatever status_cd says.
                getsubmitackno = ReadJsonFile_TagValue(_Json_Downloadfile, """ack_num"":", , , dummy1)
                If Trim(getsubmitackno) = "" Then
                    getsubmitackno = ReadJsonFile_TagValue(_Json_Downloadfile, """ack_no"":", , , dummy1)
                End If
                If Trim(getsubmitackno) <> "" Then
                    SetAndGetGST_EreturnStatus("W", FormName, "JSONUPLOAD", "FILED", -1, "AFTER_SAVE", Nothing, 0, False)
                    ' Only a successful filing moves its reply into the Imported tree. The summary
                    ' reply stays in the downloaded folder.
                    MoveToImportedFldr(_Json_Downloadfile)
                    frmblankforms.prgbar_GST.Visible = False
                    show_response_GSP("E-filing is completed successfully.", False)
                    web_file_status_received(Trim(getsubmitackno), FormName, GroupRow, 0, "", "GSP")
                    GSTEreturnLog(GSTIN, AuthToken, "E-filing is completed successfully...", "Json_File", "-")
                Else
                    ' With no acknowledgement, a status_cd of "0" is dispatched on the message
                    ' text. A stale signed summary closes the form, saves, and exits early with
                    ' message 2170.
                    If status_cd = "0" Then
                        SetAndGetGST_EreturnStatus("W", FormName, "JSONUPLOAD", "GETRET", -1, "AFTER_SAVE", Nothing, 0, False)
                        errmsg = ReadJsonFile_TagValue(_Json_Downloadfile, """message"":", , , dummy1)
                        errcode = ReadJsonFile_TagValue(_Json_Downloadfile, """error_cd"":", , , dummy1)
                        GSTEreturnLog(GSTIN, AuthToken, "File API Errmsg:" & errmsg & " ErrCode:" & errcode, "Json_File", "-")
                        If (InStr(1, errmsg, "Signed summary is not the latest one", CompareMethod.Text) > 0) Then
                            If IsFormLoaded("frmblankforms", "") Then
                                If Not frmblankforms.IsHandleCreated Then frmblankforms.Select()
                                frmblankforms.Close()
                            End If
                            GSTSave()
                            MsgWelrezo("2170", "", "", "")
                            FSO = Nothing
                            Exit Function
                        End If
                        ' Signature or emas authentication failures close the form and show
                        ' message 2216.
                        If InStr(1, errmsg, "Invalid DSC Signature", CompareMethod.Text) > 0 Or InStr(1, errmsg, "Authentication has failed at emas", CompareMethod.Text) > 0 Then
                            If IsFormLoaded("frmblankforms", "") Then
                                If Not frmblankforms.IsHandleCreated Then frmblankforms.Select()
                                frmblankforms.Close()
                            End If
                            MsgWelrezo("2216", "", "", "")
                        ElseIf InStr(1, errmsg, "Please submit the invoices before filing", CompareMethod.Text) > 0 Then
                            ' When invoices were not submitted, the submit error state is reset
                            ' and an external popup program is launched with a fixed argument
                            ' string.
                            web_submiterr_reset(FormName, GroupRow, "SUBMIT_ERROR")
                            If IsFormLoaded("frmblankforms", "") Then
                                If Not frmblankforms.IsHandleCreated Then frmblankforms.Select()
                                frmblankforms.Close()
                            End If
                            CheckAndShell(curdir1 & "\SupportPrg\Welrezo_PopUpMsg\" & "Welrezo_PopUpMsg.exe", "`ST``I`86`I`", False, AppWinStyle.NormalFocus, -1, "")
                        Else
                            show_response_GSP("Error: " & GetResponseText(errcode, errmsg) & ". Error Code: " & errcode, True)
                        End If
                    Else
                        ' Any other status without an acknowledgement shows the reply's own
                        ' message text.
                        SetAndGetGST_EreturnStatus("W", FormName, "JSONUPLOAD", "GETRET", -1, "AFTER_SAVE", Nothing, 0, False)
                        show_response_GSP(ReadJsonFile_TagValue(_Json_Downloadfile, """message"":", , , dummy1), True)
                    End If
                End If
            Else
                SetAndGetGST_EreturnStatus("W", FormName, "JSONUPLOAD", "GETRET", -1, "AFTER_SAVE", Nothing, 0, False)
                show_response_GSP("Error occurred. Please try after sometime.", False)
                GSTEreturnLog(GSTIN, AuthToken, "File API error StatusCode:" & status_cd, "Json_File", "-")
            End If
            Json_File = True
        Else
            SetAndGetGST_EreturnStatus("W", FormName, "JSONUPLOAD", "GETRET", -1, "AFTER_SAVE", Nothing, 0, False)
            show_response_GSP("Error occurred. Please try after sometime.", False)
            GSTEreturnLog(GSTIN, AuthToken, "File API request error", "Json_File", "-")
        End If
        ' The final save persists the status written in whichever branch of the second stage ran.
        GSTSave()
        FSO = Nothing
        Exit Function
ErrHand:
        msglog(Err.Description & Space(10) & "Json_File", False, True)
        Exit Function
    End Function

    ''' <summary>
    ''' Refuses to start while FILESTS is "P" (message 1692), or for save type 1 while SUBMITSTS is
    ''' "P" (message 1698). It then requires the copy and login checks to pass and closes any open
    ''' instance of the upload form before showing it.
    ''' </summary>
    Public Sub GST_UploadProcess()
        On Error GoTo errhand
        If UCase(Trim(SetAndGetGST_EreturnStatus("R", getArgColVal("FormName", GSTuploadDetails), "FILESTS", "", -1, "AFTER_SAVE", Nothing, 0, False))) = "P" Then
            MsgWelrezo("1692", "", "", "")
            Exit Sub
        End If
        If getArgColVal("isSaveType", GSTuploadDetails) = 1 Then
            If UCase(Trim(SetAndGetGST_EreturnStatus("R", getArgColVal("FormName", GSTuploadDetails), "SUBMITSTS", "", -1, "AFTER_SAVE", Nothing, 0, False))) = "P" Then
                MsgWelrezo("1698", "", "", "")
                Exit Sub
            End If
        End If
        If Not isThisCopyAllowed(False, "") Then Exit Sub
        If Not Check_LoginAccount(False) Then Exit Sub

        If IsFormLoaded("frmblankforms", "") Then
            If Not frmblankforms.IsHandleCreated Then
                frmblankforms.Select()
            End If
            frmblankforms.Close()
        End If

        ' impcon is set to 36 before the first showing. The loop below re-shows the form while it
        ' remains loaded and leaves as soon as impcon is 0.
        impcon = 36
        frmblankforms.ShowDialog()
        ' The form is disposed once it is no longer loaded after a modal showing.
        If Not IsFormLoaded("frmblankforms", "") Then Disposeforms(frmblankforms)
        Do While IsFormLoaded("frmblankforms", "")
            If impcon = 0 Then Exit Sub
            frmblankforms.ShowDialog()
            If Not IsFormLoaded("frmblankforms", "") Then Disposeforms(frmblankforms)
        Loop
        Exit Sub
errhand:
        msglog(Err.Description & Space(10) & "GST_UploadProcess", False, True)
    End Sub
    ''' <summary>
    ''' Returns at most one category name. If column 27 of row StartRow+1 holds a "$%FlexCat$%"
    ''' entry, its value is returned with one leading and one trailing semicolon removed. Otherwise
    ''' the first row in range whose column 9 is "0" gives its column 14 text, since the loop exits
    ''' after the first addition. For example, col9 "0" and col14 "B2B" gives "B2B".
    ''' </summary>
    Function GetFlexRowCategories(ByVal msfg As AxwingridCAERPV1.Axwingrid, Optional ByVal StartRow As Integer = -1, Optional ByVal EndRow As Integer = -1, Optional ByVal subwindownameInCol0 As String = "") As String
        On Error GoTo errhand
        Dim subwindowStarted As Boolean
        Dim i As Integer
        GetFlexRowCategories = ""
        If StartRow = -1 Then StartRow = 0
        ' The defaults cover the whole grid, but row StartRow+1 must exist for the check below.
        If EndRow = -1 Then EndRow = msfg.Rows - 1
        If (InStr(1, msfg.TextMatrix(StartRow + 1, 27), "$%FlexCat$%", CompareMethod.Text) > 0) Then
            GetFlexRowCategories = getSpaceColSpecialStringValues(msfg.TextMatrix(StartRow + 1, 27), "FlexCat", 0)
            If Mid(GetFlexRowCategories, 1, 1) = ";" Then GetFlexRowCategories = Mid(GetFlexRowCategories, 2)
            If Mid(GetFlexRowCategories, Len(GetFlexRowCategories)) = ";" Then GetFlexRowCategories = Mid(GetFlexRowCategories, 1, Len(GetFlexRowCategories) - 1)
            ' A blank tagged value falls through to the row scan.
            If Trim(GetFlexRowCategories) <> "" Then Exit Function
            GetFlexRowCategories = ""
        End If
        ' With a subwindow name, only the contiguous block of rows whose column 0 equals that name
        ' is scanned. The scan stops at the first row after the block.
        If subwindownameInCol0 <> "" Then
            For i = StartRow To EndRow
                If msfg.TextMatrix(i, 0) = subwindownameInCol0 Then
                    subwindowStarted = True
                    If Trim(msfg.TextMatrix(i, 9)) = "0" Then
                        ' Wrapping both sides in semicolons makes the duplicate check match whole
                        ' names, so "B2B" does not match "B2BA".
                        If InStr(1, ";" & GetFlexRowCategories & ";", ";" & Trim(msfg.TextMatrix(i, 14)) & ";", CompareMethod.Text) = 0 Then
                            GetFlexRowCategories = GetFlexRowCategories & ";" & Trim(msfg.TextMatrix(i, 14))
                            Exit For
                        End If
                    End If
                Else
                    If subwindowStarted = True Then
                        Exit For
                    End If
                End If
            Next i
        Else

            For i = StartRow To EndRow
                If Trim(msfg.TextMatrix(i, 9)) = "0" Then
                    If InStr(1, ";" & GetFlexRowCategories & ";", ";" & Trim(msfg.TextMatrix(i, 14)) & ";", CompareMethod.Text) = 0 Then
                        GetFlexRowCategories = GetFlexRowCategories & ";" & Trim(msfg.TextMatrix(i, 14))
                        Exit For
                    End If
                End If
            Next i
        End If
        ' Drops the separator added before the first name.
        If Mid(GetFlexRowCategories, 1, 1) = ";" Then GetFlexRowCategories = Mid(GetFlexRowCategories, 2)

        Exit Function
errhand:
        msglog(Err.Description & Space(10) & "GetFlexRowCategories", False, True)
    End Function

    ''' <summary>
    ''' Finds the category's start row, either passed in as CategoryStartRow or found by
    ''' searchforcategory from StartRow (or 0). It then matches colName case-insensitively against
    ''' the trimmed cells of the row just above, returning the column index or -1 when nothing
    ''' matches.
    ''' </summary>
    Function GetGSTColnum(ByVal msfg As AxwingridCAERPV1.Axwingrid, ByVal categorystr As String, ByVal colName As String, Optional ByRef StartRow As Integer = -1, Optional ByRef CategoryStartRow As Integer = -1) As Integer
        On Error GoTo errhand
        Dim j, stRow As Integer
        GetGSTColnum = -1
        If CategoryStartRow = -1 Then
            If StartRow <> -1 Then
                stRow = searchforcategory(msfg, categorystr, StartRow, 0, "")
            Else
                stRow = searchforcategory(msfg, categorystr, 0, 0, "")
            End If
        Else
            stRow = CategoryStartRow
        End If
        For j = 0 To msfg.Cols - 1
            If UCase(Trim(msfg.TextMatrix(stRow - 1, j))) = UCase(colName) Then
                GetGSTColnum = j
                Exit Function
            End If
        Next
        Exit Function
errhand:
        msglog(Err.Description & Space(10) & "GetGSTColnum", False, True)
    End Function


End Module
