' Two web helpers that share the module's logging through msglog. The first asks a SOAP service
' for a string, using an endpoint from getURL, but only while FirmVerified is still False after
' that call. The second matches a URL and the current task against rows loaded once from a
' block-message text file into the msfgmsg grid on frmEreturnSubmit. It returns True when a
' matching row's action is "BLOCK". The Proccheckstrted and Messageshown flags keep the check from
' running twice at once and stop it once a matching row has been acted on.
Imports System.Windows.Forms
Imports Microsoft.VisualBasic.PowerPacks
Imports System.Drawing.Printing
Partial Module modFunction3


    ''' <summary>
    ''' Returns an empty string on any exception or when FirmVerified is True; otherwise returns the
    ''' service's RETURNVAL.
    ''' </summary>
    Public Function send_gstr3berror_gstinlist_str_from_web() As String
        Dim FirmVerified As Boolean
        Dim valuestr As String = ""
        Dim mdnobj As winInSecondary.ReturnUploadCountSoapClient = Nothing
        Try
            ' A default client exists from the start, so the Finally block always has a client to
            ' close.
            mdnobj = New winInSecondary.ReturnUploadCountSoapClient

            Dim url1 As String
            url1 = getURL(True, FirmVerified, False, 10000, "")
            If FirmVerified = False Then
                ' The default client is closed before it is replaced, so only one channel stays
                ' open.
                CloseServiceClient(mdnobj)
                If Trim(url1) <> "" Then
                    Try
                        ' The endpoint is url1 plus "/ReturnUploadCount.asmx"; if building it
                        ' throws, the default configured endpoint is used instead.
                        mdnobj = New winInSecondary.ReturnUploadCountSoapClient("ReturnUploadCountSoap", New System.ServiceModel.EndpointAddress(url1 & "/ReturnUploadCount.asmx"))
                    Catch ex1 As Exception
                        mdnobj = New winInSecondary.ReturnUploadCountSoapClient
                    End Try
                Else
                    mdnobj = New winInSecondary.ReturnUploadCountSoapClient
                End If

                ' A call slower than five seconds throws into the Catch block, which logs it and
                ' leaves valuestr empty.
                mdnobj.InnerChannel.OperationTimeout = New TimeSpan(0, 0, 5)

                Dim RESULT1 As winInSecondary.ReqResult
                RESULT1 = mdnobj.send_gstr3berror_gstinlist_str()
                valuestr = RESULT1.RETURNVAL

            End If
        Catch ex As Exception
            Dim logmsg As String = Err.Description & Space(TokenStatistics) & "send_gstr3berror_gstinlist_str_from_web"
            Dim isbatchprocess As Boolean
            isbatchprocess = False
            msglog(logmsg, isbatchprocess, True)
        Finally
            ' Closes whichever client is current at that point, including after an exception.
            CloseServiceClient(mdnobj)
        End Try
        Return valuestr
    End Function

    ''' <summary>
    ''' Returns False on every early exit and from the error handler; True only when the first
    ''' matching row's action is BLOCK.
    ''' </summary>
    Public Function CheckWebfeatureBlocked(URL As String, eventstr As String) As Boolean
        On Error GoTo ErrorHandler

        ' Guards against re-entry while a check is running; the flag is cleared before every
        ' exit.
        If Proccheckstrted Then Exit Function
        Proccheckstrted = True
        If Messageshown Then
            Proccheckstrted = False
            Exit Function
        End If

        ' With a batch number of zero, no check is made.
        If Val(batchno) = 0 Then
            Proccheckstrted = False
            Exit Function
        End If

        Dim custnamestr As String
        Dim eventtype As String
        Dim MsgArr(25) As String
        Dim shwmsg As Boolean

        custnamestr = CurUserAPPpath
        ' Cuts the path at the last "_#", so "C:\Apps\Firm_#2" becomes "C:\Apps\Firm".
        If InStrRev(custnamestr, "_#") > 0 Then
            custnamestr = Mid(custnamestr, 1, InStrRev(custnamestr, "_#") - 1)
        End If
        eventtype = xml_submit_cur_task

        If eventtype = "" Then eventtype = "ERETRUNSUBMIT"

        Dim FileReadErr As String
        Dim ActualVal As String
        Dim MsgFilename As String = "websiteBlockmsg.txt"
        If gst_software = 1 Then MsgFilename = "websiteBlockmsg_GST.txt"
        Dim scriptobj As New Scripting.FileSystemObjectClass
        Dim EventStrippedFromURL As String
        Dim BlockTyp As String
        ' Drops everything from the last "?", so "page.aspx?id=5" compares as "page.aspx".
        If InStr(1, URL, "?") > 0 Then
            URL = Mid(Trim(URL), 1, InStrRev(Trim(URL), "?") - 1)
        End If
        ' The file is read only once; if it is missing, Tag stays unset and the read is retried on
        ' the next call.
        If frmEreturnSubmit.msfgmsg.Tag <> "LOADED" Then
            If scriptobj.FileExists(custnamestr & "\" & MsgFilename) Then
                FileReadWrite(custnamestr & "\" & MsgFilename, False, 25, "", "RA", MsgArr, "", frmEreturnSubmit.msfgmsg, "", "", False, False, "", False, Nothing)
                frmEreturnSubmit.msfgmsg.Tag = "LOADED"
            End If
        End If

        If frmEreturnSubmit.msfgmsg.Tag = "LOADED" Then
            Dim TokenStatisticsi As Integer
            ' One row means only the header row exists, so nothing can match.
            If frmEreturnSubmit.msfgmsg.Rows = 1 Then
                Proccheckstrted = False
                Exit Function
            End If

            ' Column 0 holds the URL, 1 an optional event filter (empty matches any event), 2 the
            ' message text, 3 the action.
            For TokenStatisticsi = 1 To frmEreturnSubmit.msfgmsg.Rows - 1

                ActualVal = UCase(Trim(frmEreturnSubmit.msfgmsg.TextMatrix(TokenStatisticsi, 0)))
                EventStrippedFromURL = UCase(Trim(frmEreturnSubmit.msfgmsg.TextMatrix(TokenStatisticsi, 1)))
                BlockTyp = Trim(frmEreturnSubmit.msfgmsg.TextMatrix(TokenStatisticsi, 2))
                FileReadErr = UCase(Trim(frmEreturnSubmit.msfgmsg.TextMatrix(TokenStatisticsi, 3)))
                shwmsg = True
                If ActualVal = UCase(Trim(URL)) Then
                    If EventStrippedFromURL <> "" Then
                        If EventStrippedFromURL <> UCase(Trim(eventtype)) Then shwmsg = False
                    End If
                    If shwmsg Then

                        ' Placeholders in the stored text are turned back into ?, #, / and >.
                        If InStr(1, BlockTyp, "$QN$", CompareMethod.Text) > 0 Then
                            BlockTyp = Replace(BlockTyp, "$QN$", "?", 1, -1, CompareMethod.Text)
                        End If
                        If InStr(1, BlockTyp, "$HASH$", CompareMethod.Text) > 0 Then
                            BlockTyp = Replace(BlockTyp, "$HASH$", "#", 1, -1, CompareMethod.Text)
                        End If
                        If InStr(1, BlockTyp, "$FWSLASH$", CompareMethod.Text) > 0 Then
                            BlockTyp = Replace(BlockTyp, "$FWSLASH$", "/", 1, -1, CompareMethod.Text)
                        End If
                        If InStr(1, BlockTyp, "$GREATER$", CompareMethod.Text) > 0 Then
                            BlockTyp = Replace(BlockTyp, "$GREATER$", ">", 1, -1, CompareMethod.Text)
                        End If

                        ' Only BLOCK shows the message and returns True; any other action still
                        ' ends the search.
                        If FileReadErr = "BLOCK" Then
                            MsgWelrezo("2197", "IT_BLOCK_STR", BlockTyp, "")
                            CheckWebfeatureBlocked = True
                        End If
                        ' The first row that matches wins, and the flag set here makes later calls
                        ' return at once.
                        Messageshown = True
                        Exit For
                    End If
                End If
            Next TokenStatisticsi
        End If
        Proccheckstrted = False
        Exit Function
' Clears the re-entry flag so that an error does not block every later check.
ErrorHandler:
        Proccheckstrted = False
        Dim logmsg As String = Err.Description & Space(TokenStatistics) & "CheckWebfeatureBlocked"
        Dim isbatchprocess As Boolean
        isbatchprocess = False
        msglog(logmsg, isbatchprocess, True)
    End Function
End Module
