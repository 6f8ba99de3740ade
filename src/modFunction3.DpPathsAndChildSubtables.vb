' Helpers for a GST-enabled grid application that share module-level globals such as
' data_folder_path, ay_First_part, GST_Software and the main grid frmmain.msfg1. The routines
' build "::"-separated path strings for the data folder, open output files with retries,
' auto-create child subtables by replaying grid key events and check whether those subtables hold
' data, and build month and year filters for queries and menu items. Others launch external helper
' programs, read the last log record from file number 255 (which must already be open), and
' resolve a folder from an encoded list file. Every routine reports errors to msglog with its own
' name appended.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility

Partial Module modFunction3
    ''' <summary>
    ''' Sets sPCname to the host that owns data_folder_path, taking the text between the leading
    ''' "\\" and the next backslash: "\\SRV1\data" gives InStr = 7, so Mid(…, 3, 4) = "SRV1". A
    ''' mapped drive is first resolved to its UNC form. On error the result is left unset and only a
    ''' log entry is written.
    ''' </summary>
    Public Function GetCurDPSharedpaths(ByRef sPCname As String) As String
        'SHARED ACCESS
        On Error GoTo ErrPart
        Dim isnetpath As String
        isnetpath = modTB.isNetworkfold(data_folder_path)

        If UCase(isnetpath) = "NETWORK" Then
            sPCname = Mid(data_folder_path, 3, InStr(3, data_folder_path, "\") - 3)
        ElseIf UCase(isnetpath) = "MAP_NET" Then
            sPCname = CommonObj.GetGivenPathUNCname_InDll(data_folder_path)
            sPCname = Mid(sPCname, 3, InStr(3, sPCname, "\") - 3)
        Else
            sPCname = modTB.pcname()
        End If
        Dim sPath As String
        If UCase(isnetpath) = "NETWORK" Then
            Dim loc_path As String
            loc_path = GetLocalPath((data_folder_path), 1)
            ' A trailing backslash is dropped so the local path has the same form as the ones
            ' GetPathsForFile receives elsewhere.
            If loc_path <> "" Then
                If Mid(loc_path, Len(loc_path)) = "\" Then
                    loc_path = Mid(loc_path, 1, Len(loc_path) - 1)
                End If
                'shared access
                If UCase(Trim(sPCname)) = UCase(Trim(modTB.pcname())) Then
                    sPath = modTB.GetPathsForFile(loc_path)
                Else
                    sPath = "|" & sPCname & "?" & loc_path & "|" & data_folder_path & "|"
                End If
            Else
                ' No local path could be found for the share, so only the UNC path is listed.
                sPath = "|" & data_folder_path & "|"
            End If
        Else
            sPath = modTB.GetPathsForFile(data_folder_path)
        End If
        ' Every "|" separator becomes "::", so "|A|B|" is returned as "::A::B::".
        sPath = Replace(sPath, "|", "::")
        GetCurDPSharedpaths = sPath
        Exit Function
        'shared access
ErrPart:
        msglog(Err.Description & Space(TokenStatistics) & "GetCurDPSharedpaths", False, True)
    End Function
    ''' <summary>
    ''' Opens filePath for Output with shared write access on the caller's file number. On failure
    ''' it logs, sleeps 500 ms and retries up to five times, so there are at most six attempts. If
    ''' all fail, it logs again and returns False.
    ''' </summary>
    Public Function OpenFilewithRetry(ByVal filePath As String, ByRef filenum As Integer) As Boolean
        'shared access
        Dim try_cnt As Integer
        On Error GoTo ErrHandler
        FileOpen(filenum, filePath, OpenMode.Output, OpenAccess.Write, OpenShare.Shared)
        OpenFilewithRetry = True
        Exit Function
ErrHandler:
        If try_cnt < 5 Then
            try_cnt = try_cnt + 1
            msglog(Err.Description & Space(TokenStatistics) & "OpenFilewithRetry, FileName:" & filePath & ", try_cnt:" & try_cnt & ", Filenum:" & filenum, False, True)
            Sleep(500)
            ' Resume runs FileOpen again; try_cnt keeps its count across retries because it is a
            ' local of this call.
            Resume
        End If
        msglog(Err.Description & Space(TokenStatistics) & "OpenFilewithRetry", False, True)
        Exit Function
    End Function

    ''' <summary>
    ''' Runs only when GST_Software is 1. It saves totalsubwindowcolumns, swLoading, rowsel and the
    ''' grid cursor, holds swLoading at 1 while it works, and restores all of them on both the
    ''' normal and the error exit. The form is late-bound and must expose fradummy, txtinput and
    ''' picok_Click.
    ''' </summary>
    Public Sub createAutoChildSubtables(ByVal msfg As AxwingridCAERPV1.Axwingrid)
        Dim parentform As Object
        On Error GoTo errhandle
        parentform = msfg.FindForm
        If GST_Software <> 1 Then
            Exit Sub
        End If
        Dim tsc As Integer
        Dim chsw As Byte
        Dim rws As Integer
        tsc = totalsubwindowcolumns
        chsw = swLoading
        rws = rowsel
        Dim rw As Integer, cl As Integer
        rw = msfg.Row
        cl = msfg.Col
        swLoading = 1
        Dim fradummy As Panel
        Dim txtinput As TextBox
        fradummy = parentform.fradummy
        txtinput = parentform.txtinput
        Dim i As Integer
        For i = 0 To msfg.Rows - 1
            ' The scan stops at the first row whose column 0 contains "+". Rows carrying "$%SW$%"
            ' in column 20 are handled only when column 17 has no "+".
            If InStr(1, msfg.get_TextMatrix(i, 0), "+") > 0 Then
                Exit For
            ElseIf InStr(1, msfg.get_TextMatrix(i, 20), "$%SW$%") > 0 Then
                If InStr(1, msfg.get_TextMatrix(i, 17), "+") = 0 Then
                    msfg.Row = i
                    msfg.Col = 1
                    ' A key event is simulated on column 1 of the row. If that leaves a child
                    ' window open, its OK handler is invoked to close it.
                    grid_keydown_event(ERROR_INSUFFICIENT_BUFFER, 0, msfg.FindForm, msfg, txtinput)
                    fradummy.Visible = False
                    If inchildwindow = True Then
                        parentform.picok_Click((Nothing), New System.EventArgs())
                    End If

                End If
            End If
        Next
        totalsubwindowcolumns = tsc
        swLoading = chsw
        rowsel = rws
        msfg.Row = rw
        msfg.Col = cl
        Exit Sub
' Restores the same saved state before logging, so a failure does not leave the grid cursor or the
' globals changed.
errhandle:
        totalsubwindowcolumns = tsc
        swLoading = chsw
        rowsel = rws
        msfg.Row = rw
        msfg.Col = cl
        msglog(Err.Description & Space(TokenStatistics) & " createAutoChildSubtables ", False, True)
    End Sub
    ''' <summary>
    ''' Takes column 17 of row rw as a key and checks the rows below whose column 0 equals it. For
    ''' each such row, column TokenRestrictedSids lists column indices, and the function returns
    ''' True as soon as one listed cell is not blank, "0" or "NIL". Otherwise it returns False.
    ''' </summary>
    Public Function CheckAutocreatedChildSubtbls_dataEntered(ByVal msfgMain As AxwingridCAERPV1.Axwingrid, ByVal rw As Integer) As Boolean
        On Error GoTo errhandler
        Dim rns As Integer
        Dim rws As String
        Dim i As Integer, j As Integer
        Dim key_value As String = msfgMain.get_TextMatrix(rw, 17)
        For i = rw + 1 To msfgMain.Rows - 1
            If msfgMain.get_TextMatrix(i, 0) = key_value Then
                For j = i To msfgMain.Rows - 1
                    If msfgMain.get_TextMatrix(j, 0) <> key_value Then
                        Exit For
                    End If
                    If Trim(msfgMain.get_TextMatrix(j, TokenRestrictedSids)) <> "" And Trim(msfgMain.get_TextMatrix(j, TokenRestrictedSids)) <> "-" Then
                        ' A comma is appended so the last index is parsed too: "5,8" becomes
                        ' "5,8,", and columns 5 and then 8 are checked.
                        rws = msfgMain.get_TextMatrix(j, TokenRestrictedSids) & ","
                        Do While InStr(1, rws, ",") > 0
                            ' Val of a non-numeric entry is 0, which makes column 0 the one
                            ' tested.
                            rns = Val(Mid(rws, 1, InStr(1, rws, ",") - 1))
                            If Trim(msfgMain.get_TextMatrix(j, rns)) <> "" And Trim(msfgMain.get_TextMatrix(j, rns)) <> "0" And Trim(msfgMain.get_TextMatrix(j, rns)) <> "NIL" Then
                                Return True
                            End If
                            rws = Mid(rws, InStr(rws, ",") + 1)
                        Loop
                    End If
                Next
            End If
        Next
        Exit Function
errhandler:
        msglog(Err.Description & Space(TokenStatistics) & "CheckAutocreatedChildSubtbls_dataEntered", False, True)
    End Function
    ''' <summary>
    ''' Returns "" unless GST_Software is 1 and ay_First_part is 2020 or later. cur_month is
    ''' returned by reference as a two-character month.
    ''' </summary>
    Public Function returnmonth_qry_forxmlconverter(ByRef cur_month As String) As String
        returnmonth_qry_forxmlconverter = ""
        On Error GoTo errhandler
        If GST_Software = 1 And ay_First_part >= 2020 Then
            Dim month_val As String
            ' In Like, "." is literal and each "[0-9]" matches one digit, so "9.80.07.00.00.00"
            ' matches.
            Dim gi_pat As String = Replace("9.80.$M$.00.00.00", "$M$", "[0-9][0-9]")
            month_val = Trim(frmmain.msfg1.get_TextMatrix(7, 29))
            If month_val Like gi_pat Then
                cur_month = GetGSTRmonthFromIndex(month_val, "")
            Else
                ' A cell that does not match gives "04" for 2021 and "03" for other years; a blank
                ' month lookup also falls back to "03".
                If ay_First_part = 2021 Then
                    cur_month = "04"
                Else
                    cur_month = "03"
                End If
            End If
            If Trim(cur_month) = "" Then
                cur_month = "03"
            End If
            ' For cur_month "05" the clause keeps rows whose Month text contains ",05," and rows
            ' whose Month is blank, null or "-".
            returnmonth_qry_forxmlconverter = " (instr(1, Month,'," & cur_month & ",')>0 or trim(Month)='' or isnull(Month)=True or trim(Month)='-')"
            Return returnmonth_qry_forxmlconverter
        Else
            Return returnmonth_qry_forxmlconverter
        End If
        Exit Function
errhandler:
        msglog(Err.Description & Space(TokenStatistics) & "returnmonth_qry_forxmlconverter", False, True)
    End Function
    ''' <summary>
    ''' Checks whether ay_First_part lies in an inclusive year range. Both bounds empty means any
    ''' year matches, and an empty upper bound means no upper limit. Example: "2019" to "2021" with
    ''' 2020 gives True. Val("") is 0, so an empty lower bound with an upper bound means no lower
    ''' limit.
    ''' </summary>
    Public Function isYearmatching_inmenulist(ByVal from_fy_val As String, ByVal to_fy_val As String) As Boolean
        On Error GoTo errhandler
        If from_fy_val = "" And to_fy_val = "" Then
            Return True
        End If
        If to_fy_val <> "" Then
            If Val(from_fy_val) <= ay_First_part And Val(to_fy_val) >= ay_First_part Then
                Return True
            End If
        Else
            If Val(from_fy_val) <= ay_First_part Then
                Return True
            End If
        End If

        Exit Function
errhandler:
        msglog(Err.Description & Space(TokenStatistics) & "isYearmatching_inmenulist", False, True)
    End Function
    ''' <summary>
    ''' A blank applicable_month matches every month. Otherwise the current month comes from
    ''' evaluating the "GetGSTCurMonth" constant as a formula on frmmain.msfg1. A month number of 0
    ''' or less never matches.
    ''' </summary>
    Public Function isMonthmatching_inmenulist(ByVal applicable_month As String) As Boolean
        On Error GoTo errhandler
        Dim month_var As String
        If Trim(applicable_month) <> "" Then
            month_var = get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GetGSTCurMonth", ""))
            month_var = RetrunMonthNumber(Trim(month_var))
            If Val(month_var) > 0 Then
                ' Both sides are wrapped in commas so the match is exact: month "4" matches
                ' ",1,4,10," through ",4,", while month "1" does not match the "1" inside ",10,".
                If InStr(1, "," & applicable_month & ",", "," & month_var & ",", vbTextCompare) > 0 Then
                    Return True
                End If
            End If
        Else
            Return True
        End If
        Exit Function
errhandler:
        msglog(Err.Description & Space(TokenStatistics) & "isMonthmatching_inmenulist", False, True)
    End Function
    ''' <summary>
    ''' Unless donot_askmsg is set, message "2121" is loaded into resp and shown as a system-modal
    ''' Yes/No prompt. On Yes, or when the prompt is skipped, Autorepair.exe in curdir1 is run with
    ''' a fixed argument and the function returns True. No returns False.
    ''' </summary>
    Public Function install_ITcertificate(Optional ByVal donot_askmsg As Boolean = False) As Boolean
        Dim resp As String
        Dim do_install As Boolean
        On Error GoTo errhandler
        If donot_askmsg = True Then
            do_install = True
        Else
            resp = "YES"
            Dim msgno As String
            msgno = "2121"
            MsgWelrezo(msgno, "", "", resp)
            If MsgBoxvb6(resp, MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.SystemModal, "Welrezo") = MsgBoxResult.Yes Then
                do_install = True
            End If
        End If
        If do_install = True Then
            Call CheckAndShell(curdir1 & "\Autorepair.exe", "69#NO$Install Entrust certificate", False, AppWinStyle.NormalFocus, -1, "")
            Return True
        End If
        Exit Function
errhandler:
        msglog(Err.Description & Space(TokenStatistics) & "install_ITcertificate", False, True)
        Exit Function
    End Function

    ''' <summary>
    ''' File 255 must already be open for random access with 500-character records. Record 1 holds a
    ''' number lno, and the record read is lno - 1, or lno - 2 for LastButOne. The result is
    ''' non-empty only when that record is dated today.
    ''' </summary>
    Public Function getTodaysBlackboxerr_fromlog(Optional ByVal LastButOne As Boolean = False) As String
        getTodaysBlackboxerr_fromlog = ""
        On Error GoTo errhandler
        Dim lno As Integer
        Dim msg As New VB6.FixedLengthString(500)
        Dim st As String
        st = ""
        FileGet(255, msg.Value, 1, True)
        lno = Val(msg.Value)
        If lno > 0 Then
            If LastButOne = True Then
                FileGet(255, msg.Value, lno - 2, True)
                st = "Blackbox(LastButOne): "
            Else
                FileGet(255, msg.Value, lno - 1, True)
                st = "Blackbox(Last): "
            End If
            Dim s_var As String, real_msg As String
            ' A leading "GST - " is stripped before the first space-separated word is parsed as
            ' the record's date.
            If InStr(1, msg.Value, "GST - ", vbTextCompare) = 1 Then
                real_msg = Replace(msg.Value, "GST - ", "")
            Else
                real_msg = msg.Value
            End If
            ' A record with no space makes the Mid length -1 and raises an error, so the function
            ' logs it and returns "".
            s_var = Mid(real_msg, 1, InStr(1, real_msg, " ") - 1)
            If Trim(s_var) <> "" Then
                If DateDiff(DateInterval.Day, CDate(VB6.Format(Now, "dd-mmm-yyyy")), CDate(VB6.Format(CDate(s_var), "dd-mmm-yyyy"))) = 0 Then
                    ' Returns the label, the raw record, "|||" and the current time.
                    Return st & msg.Value & "|||" & Format(Now, "dd-MMM-yyyy hh:mm:ss tt")
                End If
            End If
        End If
        Exit Function
errhandler:
        msglog(Err.Description & Space(TokenStatistics) & "getTodaysBlackboxerr_fromlog", False, True)
    End Function
    ''' <summary>
    ''' Reads the file count and the last backup date from the server-settings grid; with no stored
    ''' date, both dates are today. If externabkupset(periods, 0) allows it and the last date is not
    ''' after today, the backup dialog is shown, except in hidden mode or when EndPrgFor is 8.
    ''' </summary>
    Sub external_backup_process()
        On Error GoTo errhandler
        Dim periods As Integer
        Dim cc As Double
        Dim cbak_date As String = ""
        GetCompInfoFromGrid((MDIItax.Msfg_ServerSetting), "EXTRNL_BKP_FILECNT", cbak_date, "", Nothing)
        periods = Val(cbak_date)
        cbak_date = ""
        GetCompInfoFromGrid((MDIItax.Msfg_ServerSetting), "EXTRNL_BKP_DATE", cbak_date, "", Nothing)
        Dim last_bk_date As String, today_date As String
        If cbak_date <> "" Then
            last_bk_date = datevalidity(cbak_date, 0, 0)
            If Trim(last_bk_date) <> "" Then
                last_bk_date = VB6.Format(last_bk_date, "dd-mmm-yyyy")
            End If
            today_date = VB6.Format(Today, "dd-mmm-yyyy")
        Else
            last_bk_date = VB6.Format(Today, "dd-mmm-yyyy")
            today_date = last_bk_date
        End If
        If MDIItax.externabkupset(periods, 0) = True Then
            If Trim(last_bk_date) <> "" And Trim(today_date) <> "" Then
                If CDate(last_bk_date) <= CDate(today_date) Then
                    showperiod = 1
                    If ExeRunningInHiddenMode = 0 And EndPrgFor <> 8 Then
                        frmperiodicbackup.ShowDialog()
                        If IsFormLoaded("frmperiodicbackup", "") = False Then
                            Disposeforms(frmperiodicbackup)
                        End If
                        ' The dialog sets showperiod to 3 to request a backup. backup.exe then
                        ' receives "4%UP%" plus CurUserAPPpath with curdir1 removed
                        ' case-insensitively, and externabkupset(periods, 1) is called afterwards.
                        If showperiod = 3 Then
                            cc = CheckAndShell(curdir1 & "\backup.exe", "4%UP%" & Replace(CurUserAPPpath, curdir1, "", , , vbTextCompare), False, AppWinStyle.NormalFocus, -1, "")
                            MDIItax.externabkupset(periods, 1)
                        End If
                    End If
                End If
            End If
        End If
        Exit Sub
errhandler:
        msglog(Err.Description & Space(TokenStatistics) & "external_backup_process", False, True)
    End Sub
    ''' <summary>
    ''' Reads a string array from the binary list file and decodes entries 2 and 4 with Encrypt(…,
    ''' 1). Entry 2 is used if that file exists; otherwise the first existing "|"-separated entry of
    ''' entry 4 without a "?" is used. The result is that file's parent folder, or "" when none is
    ''' found.
    ''' </summary>
    Public Function get_winmanrf_path(ByVal Ulisttxtpath As String) As String
        Dim isf As Scripting.FileSystemObject
        Dim isstreamtxt As Integer
        Dim strUnamerecd() As String
        Dim utring As String, path As String, Unofuser As Integer
        get_winmanrf_path = ""
        On Error GoTo errhandler
        ' The array is sized to entries 0 to 10 before FileGet fills it from the file.
        ReDim strUnamerecd(10)
        isf = New Scripting.FileSystemObject
        Dim winmanreffile As String = ""
        If isf.FileExists(Ulisttxtpath) = True Then
            isstreamtxt = FreeFile()
            FileOpen(isstreamtxt, Ulisttxtpath, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)
            ' Unofuser keeps the open file number so the error handler can close the file if
            ' reading or decoding fails.
            Unofuser = isstreamtxt
            FileGet(isstreamtxt, strUnamerecd)
            utring = Encrypt(strUnamerecd(2), 1)
            path = Encrypt(strUnamerecd(4), 1)
            FileClose(isstreamtxt)
            Unofuser = 0
            If Trim(utring) <> "" Then
                If isf.FileExists(utring) = True Then
                    winmanreffile = utring
                Else
                    If Trim(path) <> "" Then
                        Dim path_parts() As String, xtring As Integer, u As Integer
                        path_parts = Split(path, "|")
                        If path = "" Then
                            xtring = -1
                        Else
                            xtring = UBound(path_parts)
                        End If
                        For u = LBound(path_parts) To xtring
                            If Trim(path_parts(u)) <> "" And InStr(path_parts(u), "?") = 0 Then
                                If isf.FileExists(Trim(path_parts(u))) = True Then
                                    winmanreffile = Trim(path_parts(u))
                                    Exit For
                                End If
                            End If
                        Next
                    End If
                End If
            End If
        End If
        If winmanreffile <> "" Then
            get_winmanrf_path = isf.GetParentFolderName(winmanreffile)
        End If
        isf = Nothing
        Exit Function
errhandler:
        If Unofuser <> 0 Then
            FileClose(Unofuser)
        End If
        msglog(Err.Description & Space(TokenStatistics) & "get_winmanrf_path", False, True)
    End Function
End Module
