' Opens downloaded ITR-V PDFs and records the filing details found for them. The PDF opener
' removes the password when the file may be changed, or else puts the known password on the
' clipboard and starts a helper window. The filing recorder either writes the PDF name into the
' grid row with the matching acknowledgement number and saves the whole grid through
' InsertEfiling_Table, or writes straight to a per-year Efiling table on ConCommonMIS. A further
' routine reads or fills the date of birth in a per-year MIS table on conmis, switching that
' connection and resetting it on exit. Acknowledgement number and filing date are also parsed back
' out of a PDF file name.
Imports Microsoft.VisualBasic.Compatibility

Partial Module ModXML

    ''' <summary>
    ''' Returns True only after the file was opened and is no longer password protected; every other
    ''' early exit, including errors (which are logged), leaves the result False.
    ''' </summary>
    Public Function shellExecute_fillPassword_ITRv(ByRef frm As Object, ByRef pdfOrgPath As String, ByRef TempPwd As String, Optional ByRef DonotRemovePdfPassword As Boolean = False, Optional ByRef openfile_avoid As Boolean = False) As Boolean
        On Error GoTo LblError
        Dim retHwnd As Integer
        Dim pdfProtected As Boolean
        Dim bStr As String
        ' For a path ending in "\abc.pdf" the title is "abc.pdf (SECURED) - Adobe Reader"; if a
        ' reader window with that title is already open, nothing is reopened.
        bStr = Mid(pdfOrgPath, InStrRev(pdfOrgPath, "\") + 1) & " (SECURED) - Adobe Reader"
        If checkWindowExists(bStr, False) Then
            Exit Function
        End If
        pdfProtected = IsPdfPwProtected(pdfOrgPath)
        ' Files inside a "\Protected ITRV\" folder (matched case-insensitively) keep their
        ' password, and because the flag is ByRef the caller sees it switched on.
        If TempPwd <> "" And pdfProtected = True And DonotRemovePdfPassword = False And InStr(1, pdfOrgPath, "\Protected ITRV\", CompareMethod.Text) > 0 Then
            DonotRemovePdfPassword = True
        End If
        ' The file is moved to the protected folder before its password is stripped in place, and
        ' protection is checked again so the branches below act on the file's real state.
        If TempPwd <> "" And pdfProtected = True And DonotRemovePdfPassword = False Then
            MovePDFtoOrgProtectedFolder(pdfOrgPath, False)
            RemovePdfPW(pdfOrgPath, pdfOrgPath, TempPwd, False)
            pdfProtected = IsPdfPwProtected(pdfOrgPath)
        End If
        ' Lets a caller only strip the password without opening the file; the result stays False.
        If openfile_avoid Then
            Exit Function
        End If
        ' Window style 3 is passed to the shell helper; a retHwnd of 31 from a failed open shows
        ' message 643 before giving up.
        If CheckAndShellExecute(frm, "open", pdfOrgPath, "", "", 3, True, retHwnd) = False Then
            If retHwnd = 31 Then
                Call MsgWelrezo("643", "", "", "")
            End If
            Exit Function
        End If

        ' The password still being needed means it is copied to the clipboard so the user can
        ' paste it; if the copy fails, no helper window is shown.
        If TempPwd <> "" And pdfProtected = True Then
            If CommonObj.SetClipboardText(TempPwd) = False Then
                Exit Function
            End If
            CheckAndShell(curdir1 & "\SupportPrg\Welrezo_PopUpMsg\Welrezo_PopUpMsg.exe", "`ST``I`36`I`", False, AppWinStyle.NormalFocus, -1, "")
            Exit Function
        ElseIf Trim(TempPwd) = "" And pdfProtected = True Then
            Sleep(2000)
            CheckAndShell(curdir1 & "\SupportPrg\Msg\Msg.exe", "Please fill password to open the pdf (Password is your PAN in small letters and date of birth " & vbCrLf & "Eg. aabbc1234d12021980)" & "##" & "ITR-V Download", False, AppWinStyle.NormalFocus, -1, "")
            Exit Function
        End If
        If pdfProtected Then
            If DonotRemovePdfPassword = False Then
                If IsPdfPwProtected(pdfOrgPath) = False Then
                    Return True
                End If
            End If
        Else
            Return True
        End If
        Exit Function
LblError:
        Call msglog(Err.Description & Space(10) & "shellExecute_fillPassword_ITRv", False, True)
    End Function
    ''' <summary>
    ''' Chooses the grid path when AvoidGridcheck is False and the grid has rows; otherwise writes
    ''' to the database directly. Errors are logged and both recordsets closed.
    ''' </summary>
    Public Sub updateEfilingTable(ByVal ackNo As String, ByVal PAN As String, ByVal filename As String, ByVal efilingDate As String, ByVal ay As String, Optional ByVal ERI_ITRV_Down As Boolean = False, Optional ByVal msfgProcessingSts As AxwingridCAERPV1.Axwingrid = Nothing, Optional ByRef AvoidGridcheck As Boolean = False)
        'Call updateEfilingTable( Ack no,pan,filename,filing date)
        On Error GoTo LblError
        Dim filenamebase As String
        Dim fsoobj As New Scripting.FileSystemObject
        Dim isGridDownload As Boolean
        Dim i As Integer
        Dim rsefiling, rsAdd As ADODB.Recordset
        Dim sql As String
        If AvoidGridcheck = False Then
            If msfgProcessingSts.Rows > 0 Then
                isGridDownload = True
            End If
        End If
        If isGridDownload Then
            If Trim(filename) <> "" Then
                filenamebase = fsoobj.GetFileName(filename)
                ' Names over 255 characters are only logged, and the grid row keeps its old name,
                ' but the grid is still saved below.
                If Len(filenamebase) > 255 Then
                    Call msglog("ITRVpdfFileName column Update text length is >255" & Space(10) & "updateEfilingTable", False, True)
                Else
                    ' Row 0 is not searched; the trimmed, case-insensitive match stops at the
                    ' first row with the same AckNo.
                    For i = 1 To msfgProcessingSts.Rows - 1
                        If Trim(UCase(msfgProcessingSts.TextMatrix(i, getcolnum("AckNo", msfgProcessingSts, 0, "", False)))) = UCase(Trim(ackNo)) Then
                            msfgProcessingSts.TextMatrix(i, getcolnum("ITRVpdfFileName", msfgProcessingSts, 0, "", False)) = filenamebase
                            Exit For
                        End If
                    Next
                End If
            End If
            Call InsertEfiling_Table(msfgProcessingSts, PAN)
        Else
            rsefiling = New ADODB.Recordset
            ' All five values are needed to insert or update a filing row; otherwise the PAN-only
            ' branch below may run instead.
            If Trim(ay) <> "" And Val(ay) > 0 And Trim(ackNo) <> "" And Trim(PAN) <> "" And Trim(efilingDate) <> "" Then
                ' The table name comes from the assessment year, e.g. "2023-2024" gives
                ' "Efiling2324".
                sql = "Efiling" & Mid(ay, 3, 2) & Mid(ay, 8)
                PAN = Replace(PAN, " ", "")
                ' Spaces are removed and then put back at fixed places, so "AAAAA9999A" is stored
                ' as "AAAAA 9999 A", matching how PAN is queried.
                PAN = Mid(PAN, 1, 5) & " " & Mid(PAN, 6, 4) & " " & Mid(PAN, 10, 1)

                'delete misblank enrty without ackno and pan 

                rsAdd = New ADODB.Recordset
                ' Removes a leftover row for this PAN that has neither acknowledgement number nor
                ' filing date; only the first such row is deleted.
                rsAdd.Open("select * from " & sql & " where ([ACKno]='' or [ACKno] is null) and ([filingDate]='' or [filingDate] is null) and PAN='" & Replace(PAN, "'", "''") & "'", ConCommonMIS, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
                If Not rsAdd.EOF Then
                    rsAdd.Delete(ADODB.AffectEnum.adAffectCurrent)
                    ' Changes are written to the updation log only when bit 1 of DatabaseType is
                    ' clear; the same test guards every log call here.
                    If (DatabaseType And 1) <> 1 Then
                        Call SaveMisUpdationINUpdationLog(sql, "|" & Trim(PAN), "DELETE", "", False, False)
                    End If
                End If
                rsAdd.Close()
                rsAdd = Nothing
                ' Looks up by acknowledgement number and PAN together: no match adds a new row, a
                ' match is updated in place with the new file name and time.
                rsefiling.Open("select * from " & sql & " where [ACKno]='" & Replace(ackNo, "'", "''") & "' and PAN='" & Replace(PAN, "'", "''") & "'", ConCommonMIS, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
                If rsefiling.EOF Then
                    rsefiling.AddNew()
                    If Trim(ackNo) = "" And (DatabaseType And 1) = 1 Then
                        rsefiling("ackNo").Value = System.DBNull.Value
                    Else
                        rsefiling("ackNo").Value = ackNo
                    End If
                    rsefiling("PAN").Value = PAN
                    If Trim(efilingDate) = "" And (DatabaseType And 1) = 1 Then
                        rsefiling("filingDate").Value = System.DBNull.Value
                    Else
                        rsefiling("filingDate").Value = efilingDate
                    End If
                    If (DatabaseType And 1) <> 1 Then
                        Call SaveMisUpdationINUpdationLog(sql, Trim(ackNo) & "|" & Trim(PAN), "Addnew", "", False, False)
                    End If
                Else
                    If (DatabaseType And 1) <> 1 Then
                        Call SaveMisUpdationINUpdationLog(sql, Trim(ackNo) & "|" & Trim(PAN), "Update", "ITRVpdfFileName", False, False)
                    End If
                End If
                filenamebase = fsoobj.GetFileName(filename)
                ' A name over 255 characters is logged and left out, but the row is still saved
                ' with its timestamp.
                If Len(filenamebase) > 255 Then
                    Call msglog("ITRVpdfFileName column Update text length is >255" & Space(10) & "updateEfilingTable", False, True)
                Else
                    rsefiling("ITRVpdfFileName").Value = filenamebase
                End If
                ' Stored as text such as day, short month name, four-digit year and 24-hour time,
                ' not as a date value.
                rsefiling("Date_time").Value = Format(Now, "dd-MMM-yyyy HH:mm:ss")
                rsefiling.Update()
                rsefiling.Close()
            Else
                ' When the filing details are incomplete but AvoidGridcheck is set, only makes
                ' sure a row exists for the PAN, filling its name from the main form; existing
                ' rows are left untouched.
                If AvoidGridcheck And Trim(ay) <> "" And Val(ay) > 0 And Trim(PAN) <> "" Then
                    sql = "Efiling" & Mid(ay, 3, 2) & Mid(ay, 8)
                    PAN = Replace(PAN, " ", "")
                    PAN = Mid(PAN, 1, 5) & " " & Mid(PAN, 6, 4) & " " & Mid(PAN, 10, 1)
                    rsefiling.Open("select * from " & sql & " where PAN='" & Replace(PAN, "'", "''") & "'", ConCommonMIS, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
                    If rsefiling.EOF Then
                        rsefiling.AddNew()
                        rsefiling("PAN").Value = PAN
                        rsefiling("Date_time").Value = Format(Now, "dd-MMM-yyyy HH:mm:ss")
                        rsefiling("Name").Value = Trim(My.Forms.frmmain.txtname(0).Text)
                        rsefiling.Update()
                        If (DatabaseType And 1) <> 1 Then
                            Call SaveMisUpdationINUpdationLog(sql, "|" & Trim(PAN), "Addnew", "", False, False)
                        End If
                    End If
                    rsefiling.Close()
                End If
            End If
            rsefiling = Nothing
        End If
        fsoobj = Nothing
        Exit Sub
LblError:
        Call msglog(Err.Description & Space(10) & "updateefilingTable", False, True)
        Call close_recordsetcommon(rsefiling, 0, 0, True)
        Call close_recordsetcommon(rsAdd, 0, 0, True)
    End Sub
    ''' <summary>
    ''' With writeDOB True, fills a blank date of birth and returns "". Otherwise returns the stored
    ''' date after datevalidity and passes back the name through sAssesse_Name, looking in the
    ''' previous year's table when this year has no row for the PAN.
    ''' </summary>
    Public Function get_set_MIS_Data(ByVal PAN As String, ByVal ay As String, ByVal writeDOB As Boolean, Optional ByVal DOB As String = "", Optional ByRef sAssesse_Name As String = "") As String
        On Error GoTo LblError
        Dim rsMIS As ADODB.Recordset
        Dim ayy, sSEARCHaY As String
        Dim val_triError As Byte
        Dim sAssesse_Name_temp As String
        get_set_MIS_Data = ""
        ayy = ay
        PAN = UCase(Replace(PAN, " ", ""))
        ' An empty PAN becomes two spaces here, which Trim reduces to "", so no table is queried.
        PAN = Mid(PAN, 1, 5) & " " & Mid(PAN, 6, 4) & " " & Mid(PAN, 10)
        If Trim(PAN) <> "" Then
            ' A blank year uses AssYear on the current connection; a given year first switches the
            ' MIS connection to it.
            If Trim(ayy) = "" Then
                ayy = AssYear
            Else
                Call SetMisConnection(ayy)
            End If
            sSEARCHaY = ayy
            ' The table suffix takes the last digit of each year, e.g. "2023-2024" gives "MIS34".
            ayy = Mid(ayy, 4, 1) & Mid(ayy, 9, 1)
            rsMIS = New ADODB.Recordset
            rsMIS.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            rsMIS.Open("Select * from MIS" & ayy & " where PAN='" & Replace(UCase(Trim(PAN)), "'", "''") & "'", conmis, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
            If Not rsMIS.EOF Then
                If writeDOB = True Then
                    val_triError = 0
                    ' A null or blank DOB both count as missing; a DOB already present is never
                    ' overwritten.
                    If IsDBNull(rsMIS("DOB__DOI__DOF").Value) Then
                        val_triError = 1
                    Else
                        If Trim(rsMIS("DOB__DOI__DOF").Value) = "" Then
                            val_triError = 1
                        End If
                    End If
                    If val_triError = 1 Then
                        rsMIS("DOB__DOI__DOF").Value = DOB
                        ' The timestamp and the updation log are only written for assessment years
                        ' from 2012 on.
                        If Val(Mid(sSEARCHaY, 1, 4)) >= 2012 Then
                            rsMIS("Date_time").Value = Format(Now, "dd-MMM-yyyy HH:mm:ss")
                        End If
                        rsMIS.Update()
                        If Val(Mid(sSEARCHaY, 1, 4)) >= 2012 And (DatabaseType And 1) <> 1 Then
                            Call SaveMisUpdationINUpdationLog("MIS" & ayy, rsMIS("Assesseekey").Value, "UPDATE", "MISUpdate[DOB]", False, False)
                        End If
                    End If
                Else
                    If Not IsDBNull(rsMIS("DOB__DOI__DOF").Value) Then
                        get_set_MIS_Data = datevalidity(CStr(rsMIS("DOB__DOI__DOF").Value), 0, 0)
                        If Not IsDBNull(rsMIS("Name").Value) Then
                            sAssesse_Name = rsMIS("Name").Value
                        End If
                    End If
                End If
            Else
                If writeDOB = False Then
                    rsMIS.Close() 'searchinpast
                    ' For "2023-2024" this switches to "2022-2023" and, with the last digits "2"
                    ' and "3", reads table "MIS23".
                    sAssesse_Name_temp = Val(Mid(sSEARCHaY, 1, 4)) - 1
                    Call SetMisConnection(sAssesse_Name_temp & "-" & CDbl(sAssesse_Name_temp) + 1)
                    sAssesse_Name_temp = Mid(sAssesse_Name_temp, 4, 1) & Mid((Val(sAssesse_Name_temp) + 1), 4, 1)
                    ' The previous year is only read, so a static read-only cursor is used.
                    rsMIS.Open("Select * from MIS" & sAssesse_Name_temp & " where PAN='" & Replace(UCase(Trim(PAN)), "'", "''") & "'", conmis, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
                    If Not rsMIS.EOF Then
                        If Not IsDBNull(rsMIS("DOB__DOI__DOF").Value) Then
                            get_set_MIS_Data = datevalidity(CStr(rsMIS("DOB__DOI__DOF").Value), 0, 0)
                            If Not IsDBNull(rsMIS("Name").Value) Then
                                sAssesse_Name = rsMIS("Name").Value
                            End If
                        End If
                    End If
                End If
            End If
            rsMIS.Close()
        End If
        rsMIS = Nothing
        ' The MIS connection is set back with an empty year on both the normal and the error exit.
        Call SetMisConnection("")
        Exit Function
LblError:
        Call msglog(Err.Description & Space(10) & "get_set_MIS_Data", False, True)
        Call close_recordsetcommon(rsMIS, 0, 0, True)
        Call SetMisConnection("")
    End Function
    ''' <summary>
    ''' Treats the part after the last underscore of the base name as the acknowledgement number and
    ''' the part before it, back to the previous underscore, as the filing date.
    ''' </summary>
    Public Function returnAckNo_filingDate(ByRef ackNo As String, ByRef filingDate As String, ByVal ITRVfileName As String) As Boolean
        On Error GoTo LblError
        Dim filenamebase As String
        Dim fsoobj As New Scripting.FileSystemObject
        Dim loc As Integer
        filenamebase = fsoobj.GetBaseName(ITRVfileName)
        loc = InStrRev(filenamebase, "_")
        If loc > 0 Then
            ackNo = Mid(filenamebase, loc + 1)
            Dim loc2 As Integer
            ' With only one underscore, InStrRev returns 0, so the date is taken from the start of
            ' the name.
            loc2 = InStrRev(filenamebase, "_", loc - 1) + 1
            If loc2 > 0 Then
                filingDate = datevalidity(Mid(filenamebase, loc2, loc - loc2), 0, 0)
                ' ackNo has already been overwritten even when the date fails datevalidity; the
                ' result is True only when the date is valid.
                If filingDate <> "" Then
                    ' The six-digit ddmmyy filing date is appended, so the number returned is the
                    ' last segment followed by that date.
                    ackNo = ackNo & VB6.Format(CDate(filingDate), "ddmmyy")
                    returnAckNo_filingDate = True
                End If
            End If
        End If
        fsoobj = Nothing
        Exit Function
LblError:
        Call msglog(Err.Description & Space(10) & "returnAckNo_filingDate", False, True)
    End Function
End Module
