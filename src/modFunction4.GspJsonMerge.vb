' Gathers the JSON response files downloaded for one group of rows in frmfbt.msfg1 and merges
' their data into a single file. merge_downloaded_json_through_gsp walks the rows tied to GrpID
' and reads tokens and keys packed into columns 27 and 35. It follows token responses with further
' GST_Getrequest calls and collects the paths of data-bearing files into a pipe-separated list.
' When more than one path is listed, each file whose status_cd is not "0" goes to
' get_json_resp_str_write, which appends its body to one output file: the first file with its
' header, the rest after a comma. The caller then closes the JSON with "}}". Problems are reported
' through message boxes, and the return value is the merged path, a single file path, or "".
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Module modFunction4
    ''' <summary>
    ''' Returns the merged file's path, the one collected path when only one exists, or "" when
    ''' nothing usable was produced or an error was trapped. With issubwindowclick = 1 only
    ''' Parent_row is examined. Several exits leave early and skip GSTSave.
    ''' </summary>
    Function merge_downloaded_json_through_gsp(ByVal Parent_row As Integer, ByVal GrpID As String, ByVal ReqUnqkey As String, ByRef ShowInPaperReturn As Boolean, Optional ByRef issubwindowclick As Byte = 0) As String
        Dim str_file_for_catcmdgrp_json As String
        Dim strRespCode As Object
        Dim reqid As String
        Dim strGenMessage As String
        merge_downloaded_json_through_gsp = ""
        On Error GoTo ErrHand
        Dim SncherrorFound As Boolean
        Dim strfilePath As String = ""
        Dim strmsgPath As String = ""
        Dim jsonfinal_all_grp_inv As String = ""
        Dim fold_path_of_original_json As String = ""
        Dim strAllMessages As String = ""
        Dim strAllReqIds As String = ""
        Dim strAllErrorCodes As String = ""
        Dim a_responsetext As String = ""
        Dim arrJSONfiles() As String
        Dim ubnd As Integer
        Dim a_jsonArrindx As Integer
        Dim strfilePathName As String
        Dim filetoimportsavein_json As Integer
        Dim i As Integer
        Dim fs As Scripting.FileSystemObject
        Dim File_handle_23a_client_2 As Integer
        Dim inv_partscnt As Byte
        Dim ActFLToken As String
        Dim resp_id As String
        Dim objFile As Object
        fs = New Scripting.FileSystemObject
        Call SetDesignForJsonImport(ShowInPaperReturn)
        ' Rows are scanned from Parent_row downward. A later row joins only if its PARENTGRPID
        ' list holds GrpID and its JSONSPL part matches Parent_row's.
        For i = Parent_row To (frmfbt.msfg1.Rows - 1)
            If issubwindowclick = 1 Then
                If i <> Parent_row Then Exit For
            End If
            reqid = getSpaceColSpecialStringValues(frmfbt.msfg1.get_TextMatrix(i, 27), "PARENTGRPID", 3)
            ' Wrapping both sides in slashes makes this a whole-item match. GrpID "G1" matches
            ' "G0/G1" but not "G10".
            If InStr(1, "/" & reqid & "/", "/" & GrpID & "/", vbTextCompare) > 0 Then
                inv_partscnt = return_part_value(reqid, GrpID)
                If (Trim(getSpaceColSpecialStringValues(readwrite_GSTcomp("R", i, 27, "", "", "", 0, , ""), "JSONSPL", inv_partscnt)) = Trim(getSpaceColSpecialStringValues(readwrite_GSTcomp("R", Parent_row, 27, "", "", "", 0, , ""), "JSONSPL", inv_partscnt))) Then
                    ActFLToken = frmfbt.msfg1.get_TextMatrix(i, 17)
                    If ActFLToken <> "" Then
                        ' After the call, strmsgPath is read as a comma-separated list of file
                        ' names, and the returned resp_id is used as the folder they sit in. Only
                        ' a list containing a comma is processed.
                        resp_id = Search_And_GetJsonfile(strfilePath, strmsgPath, i, False, inv_partscnt, issubwindowclick)
                        If InStr(1, strmsgPath, ",") > 0 And resp_id <> "" Then
                            fold_path_of_original_json = resp_id
                            arrJSONfiles = Split(strmsgPath, ",")
                            If strmsgPath = "" Then
                                ubnd = -1
                            Else
                                ubnd = UBound(arrJSONfiles)
                            End If
                            ' Each name is joined to the folder saved in
                            ' fold_path_of_original_json. The same folder later receives the
                            ' merged output file.
                            For a_jsonArrindx = LBound(arrJSONfiles) To ubnd
                                If Trim(arrJSONfiles(a_jsonArrindx)) <> "" Then
                                    resp_id = fold_path_of_original_json & arrJSONfiles(a_jsonArrindx)
                                    If fs.FileExists(resp_id) Then
                                        ' A file carrying a "token" value is an intermediate reply
                                        ' rather than data. It is moved away, and when it also has
                                        ' an "est" value the token is stored as FLTOKEN for this
                                        ' row so it can be requested.
                                        ActFLToken = Trim(ReadJsonFile_TagValue(resp_id, """token"":", False, False, False))
                                        If ActFLToken <> "" Then
                                            strGenMessage = Trim(ReadJsonFile_TagValue(resp_id, """est"":", False, False, False))
                                            Call MoveToImportedFldr(resp_id, False, False)
                                            If strGenMessage <> "" Then
                                                Call readwrite_GSTcomp("W", i, 35, "FLTOKEN", ActFLToken, "", 0, , GrpID)
                                                If frmblankforms.cmdGSTnext.Tag <> "FLTOKEN3" Then
                                                    ' A successful request sets i back to Parent_row.
                                                    ' Lines after this use that row, and after Next the
                                                    ' outer loop resumes at Parent_row + 1, rescanning
                                                    ' the group.
                                                    If GST_Getrequest("", 2, 0, "", "", "", "", ActFLToken, i, "", inv_partscnt, 0) = True Then
                                                        i = Parent_row
                                                    End If
                                                End If
                                            End If
                                        Else
                                            ' This duplicate check is a plain substring test on
                                            ' the pipe list, so a path contained inside an earlier
                                            ' path also counts as present.
                                            If InStr(1, jsonfinal_all_grp_inv, resp_id, vbTextCompare) = 0 Then
                                                jsonfinal_all_grp_inv = jsonfinal_all_grp_inv & "|" & resp_id
                                            End If
                                        End If
                                    Else
                                        ' When the listed file is missing, a stored TOKENUNQ key
                                        ' means a follow-up response may already be on disk. The
                                        ' search is repeated in that mode.
                                        strfilePathName = Trim(getSpaceColSpecialStringValues(readwrite_GSTcomp("R", i, 35, "", "", "", 0, , ""), "TOKENUNQ", inv_partscnt))
                                        If strfilePathName <> "" Then
                                            resp_id = Search_And_GetJsonfile(strfilePath, strmsgPath, i, True, 0, 0)
                                            ' The last character of strmsgPath is dropped before
                                            ' joining it to the folder. An empty strmsgPath gives
                                            ' Mid a negative length, which raises an error that
                                            ' ends in ErrHand.
                                            resp_id = resp_id & Mid(strmsgPath, 1, Len(strmsgPath) - 1)
                                            If fs.FileExists(resp_id) Then
                                                strRespCode = Trim(ReadJsonFile_TagValue(resp_id, """status_cd"":", False, False, False))
                                                If strRespCode <> "0" Then
                                                    ' A non-zero status means the files were delivered.
                                                    ' Every .json file in the sibling folder named by
                                                    ' the row's FLTOKEN value is added to the list, and
                                                    ' FLTOKEN and GETUNQKEY are then cleared.
                                                    For Each objFile In fs.GetFolder(fs.GetParentFolderName(resp_id) & "\" & getSpaceColSpecialStringValues(frmfbt.msfg1.get_TextMatrix(i, 35), "FLTOKEN", inv_partscnt)).Files
                                                        If UCase(Trim(fs.GetExtensionName(objFile.path))) = UCase("json") Then
                                                            If InStr(1, jsonfinal_all_grp_inv, objFile.path, vbTextCompare) = 0 Then
                                                                jsonfinal_all_grp_inv = jsonfinal_all_grp_inv & "|" & objFile.path
                                                            End If
                                                        End If
                                                    Next
                                                    Call readwrite_GSTcomp("W", i, 35, "FLTOKEN", "", "", 0, , GrpID)
                                                    frmfbt.msfg1.set_TextMatrix(i, 35, SetSpaceColSpecialStringValues(frmfbt.msfg1.get_TextMatrix(i, 35), "GETUNQKEY", "", inv_partscnt))
                                                Else
                                                    strGenMessage = ReadJsonFile_TagValue(resp_id, """message"":", False, False, False)
                                                    ' A "File Generation is in progress" reply stops the
                                                    ' whole merge. TOKENUNQ is cleared, the message is
                                                    ' shown, and "" is returned without saving.
                                                    If InStr(1, strGenMessage, "File Generation is in progress", vbTextCompare) > 0 Then
                                                        Call readwrite_GSTcomp("W", i, 35, "TOKENUNQ", "", "", 0, , GrpID)
                                                        frmfbt.fraprogress.Visible = False
                                                        Call MsgBoxvb6(strGenMessage, MsgBoxStyle.OkOnly)
                                                        Exit Function
                                                    End If
                                                End If
                                                Call readwrite_GSTcomp("W", i, 35, "TOKENUNQ", "", "", 0, , GrpID)
                                            End If
                                        Else
                                            ' The path is compared with pipes around both sides,
                                            ' so here only an exact list entry clears GETUNQKEY.
                                            If InStr(1, "|" & jsonfinal_all_grp_inv & "|", "|" & resp_id & "|", vbTextCompare) > 0 Then
                                                frmfbt.msfg1.set_TextMatrix(i, 35, SetSpaceColSpecialStringValues(frmfbt.msfg1.get_TextMatrix(i, 35), "GETUNQKEY", "", inv_partscnt))
                                            End If

                                            ' A row still holding an FLTOKEN is requested again
                                            ' unless the button Tag is "FLTOKEN4". This branch
                                            ' passes 0 instead of inv_partscnt.
                                            ActFLToken = getSpaceColSpecialStringValues(frmfbt.msfg1.get_TextMatrix(i, 35), "FLTOKEN", inv_partscnt)
                                            If ActFLToken <> "" Then
                                                If frmblankforms.cmdGSTnext.Tag <> "FLTOKEN4" Then
                                                    If GST_Getrequest("", 2, 0, "", "", "", "", ActFLToken, i, "", 0, 0) = True Then
                                                        i = Parent_row
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            Next
                        End If
                        ' GETUNQKEY is cleared for every matching row with a token, whether or not
                        ' any files were found.
                        frmfbt.msfg1.set_TextMatrix(i, 35, SetSpaceColSpecialStringValues(frmfbt.msfg1.get_TextMatrix(i, 35), "GETUNQKEY", "", inv_partscnt))
                    End If
                End If
            End If
        Next
        ' inv_partscnt keeps the value from the last matching row, or 0 when no row matched.
        frmfbt.msfg1.set_TextMatrix(Parent_row, 35, SetSpaceColSpecialStringValues(frmfbt.msfg1.get_TextMatrix(Parent_row, 35), "GETUNQKEY", "", inv_partscnt))
        ' Every entry was added with a leading "|", so only the first character needs removing.
        If Trim(jsonfinal_all_grp_inv) <> "" Then
            jsonfinal_all_grp_inv = Mid(jsonfinal_all_grp_inv, 2)
        End If
        ' A list holding zero or one path takes this branch. A data file is returned as it is,
        ' with no merging, and a status "0" reply is reported to the user.
        If InStr(1, jsonfinal_all_grp_inv, "|") = 0 Then
            strRespCode = Trim(ReadJsonFile_TagValue(jsonfinal_all_grp_inv, """status_cd"":", False, False, False))
            If strRespCode <> "0" Then
                merge_downloaded_json_through_gsp = jsonfinal_all_grp_inv
            Else
                frmfbt.fraprogress.Visible = False
                a_responsetext = Trim(ReadJsonFile_TagValue(jsonfinal_all_grp_inv, """message"":", False, False, False))
                ' These three phrases are treated as "nothing to import", not as failures, and
                ' they get message 2236. Any other text is looked up by its error_cd.
                If InStr(1, a_responsetext, "No document found", vbTextCompare) > 0 Or InStr(1, a_responsetext, "No data found", vbTextCompare) > 0 Or InStr(1, a_responsetext, "form is not applicable", vbTextCompare) > 0 Then
                    Call MsgWelrezo("2236", "", "", "")
                Else
                    strmsgPath = ReadJsonFile_TagValue(jsonfinal_all_grp_inv, """error_cd"":", False, False, False)
                    a_responsetext = GetResponseText(strmsgPath, a_responsetext)
                    frmfbt.fraprogress.Visible = False
                    If Trim(a_responsetext) <> "" Then
                        Call MsgBoxvb6("Error:" & a_responsetext, MsgBoxStyle.OkOnly)
                    End If
                End If
            End If
            Exit Function
        End If
        ' The output name is built from the request key and group. With ReqUnqkey "R1" and GrpID
        ' "G2" the result is "GSP_R1_G2- Get All Invoices.json" in the response folder.
        str_file_for_catcmdgrp_json = fold_path_of_original_json & "GSP_" & ReqUnqkey & "_" & GrpID & "- Get All Invoices.json"
        ' The file is opened in Append mode, so an old merge has to be deleted first. Otherwise
        ' the new data would follow it.
        If fs.FileExists(str_file_for_catcmdgrp_json) Then
            fs.DeleteFile(str_file_for_catcmdgrp_json, True)
        End If
        arrJSONfiles = Split(jsonfinal_all_grp_inv, "|")
        If jsonfinal_all_grp_inv = "" Then
            ubnd = -1
        Else
            ubnd = UBound(arrJSONfiles)
        End If
        Dim new_file As Boolean
        Dim json_header_with_multi_inv As Boolean
        File_handle_23a_client_2 = FreeFile
        ' filetoimportsavein_json mirrors the handle so that ErrHand closes the file only while it
        ' is open.
        Call FileOpen(File_handle_23a_client_2, str_file_for_catcmdgrp_json, OpenMode.Append, OpenAccess.Write, OpenShare.Shared)
        filetoimportsavein_json = File_handle_23a_client_2
        new_file = True
        For a_jsonArrindx = LBound(arrJSONfiles) To ubnd
            strfilePathName = arrJSONfiles(a_jsonArrindx)
            If fs.FileExists(strfilePathName) Then
                If Not SncherrorFound Then
                    a_responsetext = ""
                    strRespCode = Trim(ReadJsonFile_TagValue(strfilePathName, """status_cd"":", False, False, False))
                    If strRespCode <> "0" Then
                        ' Only the first data file is written with reqheader True, which keeps its
                        ' opening lines. Every later file is preceded by a comma.
                        If new_file = True Then
                            If get_json_resp_str_write(strfilePathName, File_handle_23a_client_2, str_file_for_catcmdgrp_json, True) = "ERROR" Then
                                SncherrorFound = True
                            End If
                            new_file = False
                        Else
                            If get_json_resp_str_write(strfilePathName, File_handle_23a_client_2, str_file_for_catcmdgrp_json, False) = "ERROR" Then
                                SncherrorFound = True
                            End If
                        End If
                        json_header_with_multi_inv = True
                    Else
                        a_responsetext = ReadJsonFile_TagValue(strfilePathName, """message"":", False, False, False)
                        ' A status "0" reply with any message other than the three "no data"
                        ' phrases marks the merge as failed.
                        If InStr(1, a_responsetext, "No document found", vbTextCompare) = 0 And InStr(1, a_responsetext, "No data found", vbTextCompare) = 0 And InStr(1, a_responsetext, "form is not applicable", vbTextCompare) = 0 Then
                            SncherrorFound = True
                        End If
                        ' Each value is prefixed with "%win%", so after Split, element 1 holds the
                        ' first file's value.
                        strAllMessages = strAllMessages & "%win%" & a_responsetext
                        strAllErrorCodes = strAllErrorCodes & "%win%" & ReadJsonFile_TagValue(strfilePathName, """error_cd"":", False, False, False)
                        strAllReqIds = strAllReqIds & "%win%" & ReadJsonFile_TagValue(strfilePathName, """reqid"":", True, False, False)
                    End If
                End If
                Call MoveToImportedFldr(strfilePathName, False, False)
            End If
        Next
        ' The closing "}}" is written only when data was written and no error occurred. Each
        ' copied file loses its last line and the trailing "}" of the line before it.
        If SncherrorFound = False And json_header_with_multi_inv = True Then
            Call PrintLine(File_handle_23a_client_2, "}}")
        End If
        Call FileClose(File_handle_23a_client_2)
        filetoimportsavein_json = 0
        If SncherrorFound = False And json_header_with_multi_inv = True Then
            merge_downloaded_json_through_gsp = str_file_for_catcmdgrp_json
        Else
            frmfbt.fraprogress.Visible = False
            ' a_responsetext is reset only while no error has been found. It therefore holds the
            ' message of the reply that caused the failure, and it stays "" when the failure came
            ' from get_json_resp_str_write, which leads to message 2230.
            If SncherrorFound Then
                If Trim(a_responsetext) <> "" Then
                    Call MsgBoxvb6(a_responsetext, MsgBoxStyle.OkOnly, ProductTitle)
                Else
                    Call MsgWelrezo("2230", "", "", "")
                End If
            Else
                arrJSONfiles = Split(strAllMessages, "%win%")
                If strAllMessages = "" Then
                    ubnd = -1
                Else
                    ubnd = UBound(arrJSONfiles)
                End If
                ' When no file had data, only the first collected message and error code are
                ' shown.
                If Trim(arrJSONfiles(1)) <> "" Then
                    If InStr(1, Trim(arrJSONfiles(1)), "No document found", vbTextCompare) > 0 Or InStr(1, Trim(arrJSONfiles(1)), "No data found", vbTextCompare) > 0 Or InStr(1, Trim(arrJSONfiles(1)), "form is not applicable", vbTextCompare) > 0 Then
                        Call MsgWelrezo("2236", "", "", "")
                    Else
                        a_responsetext = Trim(arrJSONfiles(1))
                        arrJSONfiles = Split(strAllErrorCodes, "%win%")
                        If strAllErrorCodes = "" Then
                            ubnd = -1
                        Else
                            ubnd = UBound(arrJSONfiles)
                        End If
                        strmsgPath = Trim(arrJSONfiles(1))
                        a_responsetext = GetResponseText(strmsgPath, a_responsetext)
                        If Trim(a_responsetext) <> "" Then
                            Call MsgBoxvb6("Error:" & a_responsetext, MsgBoxStyle.OkOnly)
                        End If
                    End If
                End If
            End If
        End If
        ' This point is reached after a merge attempt, whether or not it succeeded. The early
        ' exits above skip these calls.
        Call GSTSave()
        Call setflags_forfile_edit(False)
        fs = Nothing
        Exit Function
ErrHand:
        ' The file is closed only if an error occurred while the merge file was open. The function
        ' then returns whatever value was set before the error.
        If filetoimportsavein_json Then
            Call FileClose(filetoimportsavein_json)
        End If
        Call msglog(Err.Description & Space(10) & "merge_downloaded_json_through_gsp", False, True)
        frmfbt.fraprogress.Visible = False
    End Function
    ''' <summary>
    ''' Copies one response file into the open file dest_fn. The last line is never written, and the
    ''' line before it must end in "}", which is removed. If it does not, "ERROR" is returned. A
    ''' runtime error is logged and gives "ERROR". A one-line file writes nothing apart from the
    ''' leading comma.
    ''' </summary>
    Function get_json_resp_str_write(ByVal filePath As String, ByVal dest_fn As Integer, ByVal dest_filepath As String, Optional ByVal reqheader As Boolean = False) As String
        ' v holds the open handle so that ErrHand can tell whether f needs closing.
        Dim f, v As Integer
        Dim is23a_resp As Byte
        get_json_resp_str_write = ""
        On Error GoTo ErrHand
        Dim is_first_row As Byte
        Dim prev_line As String

        prev_line = ""
        ' The separator comes before this file's content. That lets the caller write the first
        ' file with no comma.
        If Not reqheader Then
            Call PrintLine(dest_fn, ",")
        End If
        f = FreeFile
        is_first_row = 1
        Call FileOpen(f, filePath, OpenMode.Input, OpenAccess.Default, OpenShare.Shared)
        v = f
        ' Each line is written one read late, from prev_line. Once EOF is true after a read,
        ' prev_line is the second-to-last line and sLine, the last line, is discarded.
        Do While Not EOF(f)
            Dim sLine As String
            sLine = LineInput(f)
            If is_first_row = 1 Then
                is_first_row = is_first_row + 1
                prev_line = sLine
            Else
                ' For a file `{"status_cd":"1",` / `"resp":` / `{"a":1}` / `}` read with reqheader
                ' False, the first two lines are skipped. `{"a":1}` loses its "}" and then its
                ' "{", and `"a":1` is written.
                If EOF(f) Then
                    If Right(prev_line, 1) = "}" Then
                        prev_line = VB.Mid(prev_line, 1, Len(prev_line) - 1)
                        If is23a_resp = 1 Then
                            If Left(prev_line, 1) = "{" Then
                                prev_line = VB.Mid(prev_line, 2)
                            End If
                        End If
                        Call PrintLine(dest_fn, prev_line)
                    Else
                        get_json_resp_str_write = "ERROR"
                    End If
                    Exit Do
                ElseIf reqheader Then
                    Call PrintLine(dest_fn, prev_line)
                Else
                    ' In non-header mode, every line up to and including the one containing
                    ' "resp": is dropped. The next line is written only if it starts with "{", and
                    ' without that brace. All later lines are copied.
                    If is23a_resp = 0 Then
                        If InStr(1, prev_line, """resp"":", vbTextCompare) > 0 Then
                            is23a_resp = 1
                        End If
                    ElseIf is23a_resp = 1 Then
                        is23a_resp = is23a_resp + 1
                        If Left(prev_line, 1) = "{" Then
                            prev_line = VB.Mid(prev_line, 2)
                            Call PrintLine(dest_fn, prev_line)
                        End If
                    Else
                        Call PrintLine(dest_fn, prev_line)
                    End If
                End If

                prev_line = sLine
            End If
        Loop

        Call FileClose(f)
        v = 0
        Exit Function
ErrHand:
        ' If the error came before FileOpen, v is 0 and no close is attempted. Otherwise the open
        ' file is closed before the error is logged.
        If v Then
            Call FileClose(f)
        End If
        Dim strErrorValueMatchString As String
        strErrorValueMatchString = Err.Description & Space(10) & "get_json_resp_str_write"
        Call msglog(strErrorValueMatchString, False, True)
        get_json_resp_str_write = "ERROR"
    End Function
End Module
