' Handles the "proceed to file" step of a GST return and the helpers around it. It maps portal
' error codes to user message text, shares a folder through an external helper program, finds the
' quarter-end month, and copies a filed GSTR3B status from the quarter-end month's grid to the
' current one. gsp_proceedtofile_refid_recived reads a downloaded JSON response. Depending on
' status_cd, isSync and reference_id, it records a failure, prompts the user about a synchronous
' result, or stores the reference ID and sends a Get Return Status request. Progress is kept as
' keys in the e-return status block through SetAndGetGST_EreturnStatus. The form moves to its next
' step when cmdGSTnext.Tag is set to a step label, its click handler is invoked, and the tag is
' cleared. Every routine traps errors and writes them to msglog with its own name.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.PowerPacks
Imports VB = Microsoft.VisualBasic
Imports Scripting
Imports System.Math
Imports ADODB
Imports System.IO
Imports System.ServiceModel

Partial Module modFunction4
    ''' <summary>
    ''' Resolves the message shown for a portal error code. It finds the code's entry, turns it into
    ''' a message ID with return_msgID_from_str, and uses the text the message lookup leaves in MES.
    ''' When no ID is found, the text is blank, or an error is raised, the trimmed error_desc is
    ''' returned instead.
    ''' </summary>
    Public Function GetResponseText(ByVal error_code As String, ByVal error_desc As String) As String
        On Error GoTo ErrHandler
        
        Dim i As Integer
        Dim MESID As String
        Dim MsgID As String = ""
        Dim MES As String
        
        ' Default result, so every path that finds no mapped text still returns the portal's own
        ' description.
        GetResponseText = Trim(error_desc)
        
        MESID = ""
        ' MES starts as "YES" and is passed to MsgWelrezo; whatever non-blank text it holds
        ' afterwards becomes the result.
        MES = "YES"
        ' The two lookups are exclusive: the dictionary is used when GSPR_rspnseERROR is 0, and
        ' the grid scan runs otherwise.
        If GSPR_rspnseERROR = 0 Then
            If getval_from_dictrny(GSPR_response, MESID, Trim(error_code)) = True Then
                MsgID = return_msgID_from_str(MESID, error_desc)
            End If
        End If
        
        If GSPR_rspnseERROR <> 0 Then
            With MDIItax.msfgGSP_Response
                ' Row 0 is not searched. The code is compared trimmed and case-insensitively, and
                ' the first matching row wins, with its column 1 giving the entry.
                For i = 1 To .Rows - 1
                    If UCase(Trim(.TextMatrix(i, 0))) = UCase(Trim(error_code)) Then
                        MsgID = return_msgID_from_str(Trim(.TextMatrix(i, 1)), error_desc)
                        Exit For
                    End If
                Next
            End With
        End If
        
        If Trim(MsgID) <> "" Then
            Dim MsgTitle As String = ""
            Dim arlgt As String = ""
            MsgWelrezo(MsgID, MsgTitle, arlgt, MES)
            If Trim(MES) <> "" Then
                GetResponseText = Trim(MES)
            End If
        End If
        
        If Trim(GetResponseText) = "" Then
            GetResponseText = Trim(error_desc)
        End If
        
        Exit Function
ErrHandler: 
        GetResponseText = Trim(error_desc)
        Call msglog(Err.Description & Space(10) & "GetResponseText")
    End Function
    Public Sub sharegivenpath(ByVal inputPath As String)
        On Error GoTo ErrHandler
        Dim temp As String
        
        ' Builds pipe-delimited #KEY$value pairs: the folder list, the product title, a fixed
        ' executable name, the GST flag and SHOWMSG. For example, inputPath "D:\Data" with
        ' GST_Software = 1 yields
        ' "#FOLDERLIST$D:\Data|#SW_NAME$…|#EXE_TOOPEN$…|#GST$YES|#SHOWMSG$NO|".
        temp = "#FOLDERLIST$" & inputPath + "|" & "#SW_NAME$" & ProductTitle & "|" & "#EXE_TOOPEN$TelvaNix.exe|" & "#GST$" & IIf(GST_Software = 1, "YES", "NO") & "|#SHOWMSG$NO|"
        
        ' Runs ShareFolders.exe from the SupportPrg folder under curdir1 with those arguments,
        ' passing 10000 as the wait argument of shellExecuteAndWait.
        Call shellExecuteAndWait(frmMain, curdir1 + "\SupportPrg\ShareFolders\ShareFolders.exe", temp, 10000)
        
        Exit Sub
ErrHandler: 
        Call msglog(Err.Description & Space(10) & "sharegivenpath")
    End Sub
    ''' <summary>
    ''' Maps a two-digit month to the last month of its calendar quarter, so "05" gives "06" and
    ''' "11" gives "12". The input must be zero-padded: "5" matches no branch and the result stays
    ''' "".
    ''' </summary>
    Public Function return_quatermonth(ByVal currentmonth As String) As String
        return_quatermonth = ""
        On Error GoTo ErrHandler
        
        If currentmonth = "01" Or currentmonth = "02" Or currentmonth = "03" Then
            Return "03"
        End If
        If currentmonth = "04" Or currentmonth = "05" Or currentmonth = "06" Then
            Return "06"
        End If
        If currentmonth = "07" Or currentmonth = "08" Or currentmonth = "09" Then
            Return "09"
        End If
        If currentmonth = "10" Or currentmonth = "11" Or currentmonth = "12" Then
            Return "12"
        End If
        
        Exit Function
ErrHandler: 
        Call msglog(Err.Description & Space(10) & "return_quatermonth")
    End Function
    ''' <summary>
    ''' Marks the GSTR3B entry of the grid linked to index_str as filed. It finds the row of
    ''' index_str in frmMain.msfg1, takes the grid number after "+" in column 17, and sets that
    ''' grid's GSTR3B row to "Completed". It then writes FILESTS = P and METHOD, releases the file
    ''' lock for FormName and clears the edit flags.
    ''' </summary>
    Private Sub find_intergrid_and_update_filing_status(ByRef index_str As String, ByVal upload_method As String, ByVal FormName As String)
        On Error GoTo ERR1
        If Trim(index_str) <> "" Then
            Dim t As Integer = searchforindex(frmMain.msfg1, index_str, 0, 0)
            If t > -1 Then
                If InStr(1, frmMain.msfg1.TextMatrix(t, 17), "+") > 0 Then
                    ' Everything after the first "+" is read with Val; for example "x+3" selects
                    ' MSFGsw item 3. A "+" with nothing after it gives 0.
                    Dim msgridtoupdate As Integer = CInt(Val(Mid(frmMain.msfg1.TextMatrix(t, 17), InStr(1, frmMain.msfg1.TextMatrix(t, 17), "+") + 1)))
                    If Not frmMain.MSFGsw.Item(msgridtoupdate) Is Nothing Then
                        Dim tmppos As Integer = GETRowNum_Group("GSTR3B", frmMain.MSFGsw.Item(msgridtoupdate))
                        ' A negative row only skips the "Completed" cell; the FILESTS and METHOD
                        ' writes below still run.
                        If tmppos >= 0 Then
                            frmMain.MSFGsw.Item(msgridtoupdate).TextMatrix(tmppos, 4) = "Completed"
                        End If
                        readwrite_GSTcomp("W", 2, 39, "FILESTS", "P", , , frmMain.MSFGsw.Item(msgridtoupdate))
                        readwrite_GSTcomp("W", 2, 39, "METHOD", upload_method, , , frmMain.MSFGsw.Item(msgridtoupdate))
                        Call UpdateAndRemoveFileLockIdentity(frmMain.MSFGsw.Item(msgridtoupdate), FormName)
                        Call setflags_forfile_edit(False)
                    End If
                End If
            End If
        End If
        
        Exit Sub
ERR1: 
        Call msglog(Err.Description & Space(10) & "find_intergrid_and_update_filing_status")
    End Sub
    ''' <summary>
    ''' For a QRMP month of a regular supplier from assessment year 2020 onward, copies a filed
    ''' GSTR3B status into the current month's grid. The copy happens only when the current month is
    ''' not itself filed and its quarter-end month already shows FILESTS = P, and the quarter-end
    ''' month's METHOD is carried over.
    ''' </summary>
    Public Sub update_FilesDetails_From_quatermonth_GSTR3B()
        On Error GoTo ERR1
        Dim blok As String
        Dim fymonth As String
        Dim index_str As String
        Dim quatermonth As String
        Dim tmppos As Integer
        Dim upload_method As String
        
        If GST_Software = 1 Then
            If ay_First_part >= 2020 And UCase(Trim(frmMain.Label1.Item(28).Text)) = UCase(Trim("Regular Supplier")) Then
                fymonth = frmFBT.msfg1.TextMatrix(0, 3)
                If is_currmonth_selectd_forQRMP(fymonth) = True Then
                    blok = SetAndGetGST_EreturnStatus("R", "GSTR3B")
                    ' Skips the whole copy when the current month's own GSTR3B status is already
                    ' P.
                    If UCase(Trim(getSpaceColSpecialStringValues(blok, "FILESTS"))) <> "P" Then
                        blok = ""
                        Dim currentmonth_year As String = RetrunMonthNumber(frmFBT.msfg1.TextMatrix(0, 3))
                        quatermonth = return_quatermonth(currentmonth_year)
                        ' Val makes "06" versus "06" compare equal, so a quarter-end month has
                        ' nothing to copy from itself. Example: month "04" gives quarter month
                        ' "06".
                        If Val(currentmonth_year) <> Val(quatermonth) Then
                            ' For quarter month "06" this gives the index "9.80.06.00.00.00",
                            ' which is then looked up in frmMain.msfg1.
                            index_str = Replace("9.80.$M$.00.00.00", "$M$", quatermonth)
                            Dim t As Integer = searchforindex(frmMain.msfg1, index_str, 0, 0)
                            If t > -1 Then
                                If InStr(1, frmMain.msfg1.TextMatrix(t, 17), "+") > 0 Then
                                    Dim msgridtoupdate As Integer = CInt(Val(Mid(frmMain.msfg1.TextMatrix(t, 17), InStr(1, frmMain.msfg1.TextMatrix(t, 17), "+") + 1)))
                                    If Not frmMain.MSFGsw.Item(msgridtoupdate) Is Nothing Then
                                        blok = SetAndGetGST_EreturnStatus("R", "GSTR3B", , , , , frmMain.MSFGsw.Item(msgridtoupdate))
                                        If UCase(Trim(getSpaceColSpecialStringValues(blok, "FILESTS"))) = "P" Then
                                            upload_method = UCase(Trim(getSpaceColSpecialStringValues(blok, "METHOD")))
                                            ' Here the row and the writes target frmFBT.msfg1, the
                                            ' current month's grid, not the quarter-end grid that
                                            ' the status was read from.
                                            tmppos = GETRowNum_Group("GSTR3B", frmFBT.msfg1)
                                            If tmppos >= 0 Then
                                                frmFBT.msfg1.TextMatrix(tmppos, 4) = "Completed"
                                            End If
                                            readwrite_GSTcomp("W", 2, 39, "FILESTS", "P", , , frmFBT.msfg1)
                                            readwrite_GSTcomp("W", 2, 39, "METHOD", upload_method, , , frmFBT.msfg1)
                                            Call UpdateAndRemoveFileLockIdentity(frmFBT.msfg1, "GSTR3B")
                                            Call setflags_forfile_edit(False)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
        
        Exit Sub
ERR1: 
        Call msglog(Err.Description & Space(10) & "update_FilesDetails_From_quatermonth_GSTR3B")
    End Sub
    ''' <summary>
    ''' Returns True when the global constant GST_GSTR3B_QrmpBlock_forGSP is "YES" and the selected
    ''' month is a QRMP month.
    ''' </summary>
    Public Function is_GSP_blocked_forGstr3B(ByRef block_nil_return As Object) As Boolean
        is_GSP_blocked_forGstr3B = False
        On Error GoTo ERR1
        If GetGlobalConstantValue("GST_GSTR3B_QrmpBlock_forGSP") = "YES" Then
            If is_currmonth_selectd_forQRMP() = True Then
                is_GSP_blocked_forGstr3B = True
            End If
        End If
        ' The nil-return check runs only when the caller asks for it and the QRMP rule has not
        ' already blocked. It blocks when the formula named by IS_GSTR3B_NIL_RETURN evaluates to
        ' "YES", compared trimmed and in upper case.
        If block_nil_return = True Then
            If is_GSP_blocked_forGstr3B = False Then
                If UCase(Trim(get_formularesult_frmfbt(GetGlobalConstantValue("IS_GSTR3B_NIL_RETURN")))) = "YES" Then
                    is_GSP_blocked_forGstr3B = True
                    Exit Function
                End If
            End If
        End If
        Exit Function
ERR1: 
        Call msglog(Err.Description & Space(10) & "is_GSP_blocked_forGstr3B")
    End Function
    ''' <summary>
    ''' Sends the proceed-to-file request for FormName with the AFTER_SAVE option. On success it
    ''' records JSONUPLOAD = GST_PROCEDTOFILE_RESP, informs the user, saves, clears the edit flags
    ''' and advances the form with the tag "proceedtofile". On failure it only logs, shows a retry
    ''' message and hides the progress bar.
    ''' </summary>
    Private Sub Gsp_proceesto_file_req(ByVal FormName As String, ByVal GSTIN As String, ByVal ReqID As String)
        On Error GoTo ERR1
        If GST_Getrequest("", 0, xlFilterNoFill, FormName, "", frmBlankforms.lblGSTuploadStatus.Tag, "AFTER_SAVE", "", , "") = True Then
            Call SetAndGetGST_EreturnStatus("W", FormName, "JSONUPLOAD", "GST_PROCEDTOFILE_RESP")
            Call show_response_GSP("Summary generation is requested.")
            Call GSTEreturnLog(GSTIN, ReqID, "Proceed to File response downloaded", "Gsp_proceesto_file_req", "-")
            frmBlankforms.prgbar_GST.Visible = False
            Call GSTSave()
            Call setflags_forfile_edit(False)
            If IsFormLoaded("frmblankforms") Then
                frmBlankforms.cmdGSTnext.Tag = "proceedtofile"
                frmBlankforms.cmdGSTnext_Click(Nothing, New System.EventArgs())
            End If
            ' The form is checked again after the click handler rather than assumed loaded, before
            ' its tag is cleared.
            If IsFormLoaded("frmblankforms") Then
                frmBlankforms.cmdGSTnext.Tag = ""
            End If
        Else
            Call GSTEreturnLog(GSTIN, ReqID, "Function 'GST_Getrequest' for proceedtofile has returned false", "Gsp_proceesto_file_req", "-")
            Call show_response_GSP("Error occurred. Please try after sometime.")
            frmBlankforms.prgbar_GST.Visible = False
        End If
        Exit Sub
ERR1: 
        Call msglog(Err.Description & Space(10) & "Gsp_proceesto_file_req")
    End Sub
    ''' <summary>
    ''' Processes the downloaded proceed-to-file JSON. It returns True only when a reference_id was
    ''' found and a Get Return Status request was attempted, whatever that request returned. All
    ''' early exits return False.
    ''' </summary>
    Private Function gsp_proceedtofile_refid_recived(ByVal FormName As String, ByVal ReqID As String, ByVal GSTIN As String, ByVal Json_Downloadfile As String, ByVal returnpart As Byte) As Boolean
        On Error GoTo ERR1
        Dim filesys As FileSystemObject
        Dim sts As String
        Dim Msg As String
        Dim ErrCode As String
        Dim retRef_id As String = ""
        Dim isSync As String
        
        ' When check_status_IP returns True, nothing else happens here, and the JSON file is
        ' neither read nor moved.
        If check_status_IP(xlFilterNoFill, FormName, returnpart, ReqID, GSTIN) = True Then
            Exit Function
        End If
        filesys = New FileSystemObjectClass
        If filesys.FileExists(Json_Downloadfile) = True Then
            sts = Trim(ReadJsonFile_TagValue(Json_Downloadfile, """status_cd"":"))
            ' A status_cd of "0" marks an error response. That branch always saves and returns
            ' False, without reading reference_id or isSync.
            If Trim(sts) = "0" Then
                Msg = ReadJsonFile_TagValue(Json_Downloadfile, """message"":")
                ErrCode = ReadJsonFile_TagValue(Json_Downloadfile, """error_cd"":")
                Call GSTEreturnLog(GSTIN, ReqID, "Errmsg:" & Msg & " ErrCode:" & ErrCode, "gsp_proceedtofile_refid_recived", "-")
                ' Some status-0 messages still mean success: any message containing "ready to be
                ' filed" or "proceed with filing", matched case-insensitively. In that case the
                ' file is moved, JSONUPLOAD becomes GSTSUM_REQ, and the form advances.
                If InStr(1, Msg, "ready to be filed", CompareMethod.Text) > 0 _
                    Or InStr(1, Msg, "proceed with filing", CompareMethod.Text) > 0 Then
                    Call MoveToImportedFldr(Json_Downloadfile)
                    Call GSTEreturnLog(GSTIN, ReqID, "Proceed to file- ready to be filed", "gsp_proceedtofile_refid_recived", "-")
                    Call show_response_GSP("Summary generation is under process.")
                    Call SetAndGetGST_EreturnStatus("W", FormName, "JSONUPLOAD", "GSTSUM_REQ")
                    If IsFormLoaded("frmblankforms") Then
                        frmBlankforms.cmdGSTnext.Tag = "Proceed to file Get Return Status is P"
                        frmBlankforms.cmdGSTnext_Click(Nothing, New System.EventArgs())
                    End If
                    If IsFormLoaded("frmblankforms") Then
                        frmBlankforms.cmdGSTnext.Tag = ""
                    End If
                Else
                    Call show_response_GSP("Error Code: " & ErrCode & ". Error: " & GetResponseText(ErrCode, Msg) & vbNewLine & "Please try after sometime. If error repeats, please contact Welrezo customer care.", True)
                    frmBlankforms.prgbar_GST.Visible = False
                    ' JSONUPLOAD, JSONREQUNQKEY and JSONREQID for returnpart are written without a
                    ' value. This same trio is written on each failure path below and when the
                    ' user declines the prompt.
                    Call SetAndGetGST_EreturnStatus("W", FormName, "JSONUPLOAD")
                    Call SetAndGetGST_EreturnStatus("W", FormName, "JSONREQUNQKEY")
                    Call SetAndGetGST_EreturnStatus("W", FormName, "JSONREQID", , , , , , returnpart)
                End If
                Call GSTSave()
                filesys = Nothing
                Exit Function
            End If
            retRef_id = ReadJsonFile_TagValue(Json_Downloadfile, """reference_id"":")
            isSync = ReadJsonFile_TagValue(Json_Downloadfile, """isSync"":")
            ' An isSync of "Y" ends the step here. The user is prompted with message 2513; on Yes
            ' the status window is shown, JSONUPLOAD is set to GETRET, and the form advances with
            ' an empty tag. On any other answer the keys are written empty, the data saved, and
            ' the form closed.
            If UCase(Trim(isSync)) = "Y" Then
                Call MoveToImportedFldr(Json_Downloadfile)
                frmBlankforms.Visible = False
                frmBlankforms.Select()
                Call GSTEreturnLog(GSTIN, ReqID, "Proceed to file isSync y case", "gsp_proceedtofile_refid_recived", "-")
                If MsgWelrezo("2513") = MsgBoxResult.Yes Then
                    frmBlankforms.showGST_Upload_StatusWindow(0)
                    Call SetAndGetGST_EreturnStatus("W", FormName, "JSONUPLOAD", "GETRET")
                    Call SetAndGetGST_EreturnStatus("W", FormName, "JSONREQUNQKEY")
                    Call SetAndGetGST_EreturnStatus("W", FormName, "JSONREQID", , , , , , returnpart)
                    Call GSTSave()
                    Call setflags_forfile_edit(False)
                    frmBlankforms.prgbar_GST.Visible = False
                    If IsFormLoaded("frmblankforms") Then
                        frmBlankforms.cmdGSTnext.Tag = ""
                        frmBlankforms.cmdGSTnext_Click(Nothing, New System.EventArgs())
                    End If
                Else
                    Call SetAndGetGST_EreturnStatus("W", FormName, "JSONUPLOAD")
                    Call SetAndGetGST_EreturnStatus("W", FormName, "JSONREQUNQKEY")
                    Call SetAndGetGST_EreturnStatus("W", FormName, "JSONREQID", , , , , , returnpart)
                    Call GSTSave()
                    If IsFormLoaded("frmblankforms") Then
                        If frmBlankforms.IsHandleCreated = False Then
                            frmBlankforms.Select()
                        End If
                        frmBlankforms.Close()
                    End If
                    Call GSTEreturnLog(GSTIN, ReqID, "after procced to file -to file -for msg given NO", "gsp_proceedtofile_refid_recived", "-")
                End If
                filesys = Nothing
                Exit Function
            Else
                If Trim(retRef_id) <> "" Then
                    Call show_response_GSP("Summary generation is under process.")
                    Call GSTEreturnLog(GSTIN, ReqID, "Proceed to file reference ID downloaded.", "gsp_proceedtofile_refid_recived", "-")
                    ' The reference ID is stored with METHOD = GSP and a timestamp formatted
                    ' dd-MMM-yyyy HH:mm:ss with a 24-hour clock. The follow-up request after the
                    ' shared save step uses this same ID.
                    Call SetAndGetGST_EreturnStatus("W", FormName, "PROCDFILE_REFID", Trim(retRef_id))
                    Call SetAndGetGST_EreturnStatus("W", FormName, "METHOD", "GSP")
                    Call SetAndGetGST_EreturnStatus("W", FormName, "DT_TM", Format(Now(), "dd-MMM-yyyy HH:mm:ss"))
                Else
                    Call SetAndGetGST_EreturnStatus("W", FormName, "JSONUPLOAD")
                    Call SetAndGetGST_EreturnStatus("W", FormName, "JSONREQUNQKEY")
                    Call SetAndGetGST_EreturnStatus("W", FormName, "JSONREQID", , , , , , returnpart)
                    Call show_response_GSP("Error occurred. Please try after sometime.")
                    frmBlankforms.prgbar_GST.Visible = False
                    Call GSTEreturnLog(GSTIN, ReqID, "Proceed to file refid not found" & Json_Downloadfile, "gsp_proceedtofile_refid_recived", "-")
                End If
            End If
        Else
            Call SetAndGetGST_EreturnStatus("W", FormName, "JSONUPLOAD")
            Call SetAndGetGST_EreturnStatus("W", FormName, "JSONREQUNQKEY")
            Call SetAndGetGST_EreturnStatus("W", FormName, "JSONREQID", , , , , , returnpart)
            Call show_response_GSP("Error occurred. Please try after sometime.")
            frmBlankforms.prgbar_GST.Visible = False
            Call GSTEreturnLog(GSTIN, ReqID, "Proceed to file-  file not found" & Json_Downloadfile, "gsp_proceedtofile_refid_recived", "-")
        End If
        ' Reached by three paths: a reference ID found, a reference ID missing, and the JSON file
        ' missing. Each saves, clears the edit flags and moves the JSON file before any follow-up
        ' request.
        Call GSTSave()
        Call setflags_forfile_edit(False)
        Call MoveToImportedFldr(Json_Downloadfile)
        If Trim(retRef_id) <> "" Then
            ' The form name comes from frmMain.FrmXML.Tag with every "FORM" removed
            ' case-insensitively; for example "FORMGSTR3B" gives "GSTR3B". On success, JSONUPLOAD
            ' becomes GST_PROCDFILE_RETSTATUS and the form advances with its own tag label.
            If GST_Getrequest("", 0, 2, Replace(frmMain.FrmXML.Tag, "FORM", "", 1, -1, CompareMethod.Text), retRef_id, frmBlankforms.lblGSTuploadStatus.Tag, "AFTER_SAVE", "", , "", returnpart) = True Then
                Call show_response_GSP("Summary generation is under process.")
                Call GSTEreturnLog(GSTIN, ReqID, "Proceed to file Get Return Status request done", "gsp_proceedtofile_refid_recived", "-")
                Call SetAndGetGST_EreturnStatus("W", FormName, "JSONUPLOAD", "GST_PROCDFILE_RETSTATUS")
                frmBlankforms.prgbar_GST.Visible = False
                If IsFormLoaded("frmblankforms") Then
                    frmBlankforms.cmdGSTnext.Tag = "Proceed to file request done"
                    frmBlankforms.cmdGSTnext_Click(Nothing, New System.EventArgs())
                End If
                If IsFormLoaded("frmblankforms") Then
                    frmBlankforms.cmdGSTnext.Tag = ""
                End If
            Else
                Call GSTEreturnLog(GSTIN, ReqID, "Function 'GST_Getrequest' for All - Get Return Status has returned false", "gsp_proceedtofile_refid_recived", "-")
                Call show_response_GSP("Error occurred. Please try after sometime.")
                frmBlankforms.prgbar_GST.Visible = False
            End If
            ' Set even when the status request above returned False, so True means only that a
            ' reference ID was present.
            gsp_proceedtofile_refid_recived = True
        End If
        filesys = Nothing
        Exit Function
ERR1: 
        Call msglog(Err.Description & Space(10) & "gsp_proceedtofile_refid_recived")
    End Function
End Module
