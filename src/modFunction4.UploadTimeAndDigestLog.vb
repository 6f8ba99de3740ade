' Keeps per-form upload timestamps and json paths in a delimited details string, and moves a
' digest log between a grid, text files and the web. Updateuploadtime_toprowcell reads the string
' through GetOrSet_JsonGenDtls, edits the record that runs from "$S$"+form+"$M$" to "$E$", and
' writes the string back. save_updatedigistlog_to_txt dumps the loaded digest grid to
' Digestlog.txt. update_pendingDigestlog_toweb later reloads that file, lets one run through per
' day and uploads either through the ReportToWeb helper or a web service call.
' checkwebconfig_enabled_toupdatetoweb decides whether uploading is on and which of those two
' routes applies.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Module modFunction4

    ''' <summary>
    ''' Inserts the current time, formatted dd-MMM-yyyy hh.mm.ss tt, into the form's record just
    ''' ahead of its closing "$E$". When renaming, it swaps prev_jsonpath for newjsonpath and stamps
    ''' after the path. It exits silently when the string is empty or has no record for FormName.
    ''' </summary>
    Public Sub Updateuploadtime_toprowcell(ByVal FormName As String, Optional ByRef Renamejsonfile As Boolean = False, Optional ByVal prev_jsonpath As String = "", Optional ByVal newjsonpath As String = "")
        On Error GoTo ERR1
        Dim ssx As String, setvalues As String, stpos As String, endpos As Integer, mrg As String, replace1 As String
        ssx = GetOrSet_JsonGenDtls("GETVAL", "")
        If ssx = "" Then Exit Sub
        If InStr(1, ssx, "$S$" & FormName & "$M$", vbTextCompare) = 0 Then Exit Sub
        If Renamejsonfile = True Then
            ' Paths under data_folder_path are stored with "%DP%" in its place. Both paths are
            ' rewritten the same way, first occurrence only, before the string is searched for
            ' them.
            If InStr(1, prev_jsonpath, data_folder_path, vbTextCompare) > 0 Then
                prev_jsonpath = Replace(prev_jsonpath, data_folder_path, "%DP%", 1, 1, vbTextCompare)
                newjsonpath = Replace(newjsonpath, data_folder_path, "%DP%", 1, 1, vbTextCompare)
            End If
            ' If the old path appears nowhere in the string, nothing is saved.
            If InStr(1, ssx, prev_jsonpath, vbTextCompare) > 0 Then
                'chk for end date reset
                stpos = CStr(InStr(1, ssx, "$S$" & FormName & "$M$", vbTextCompare))
                ' Start positions go through CShort, so a record starting past position 32767
                ' overflows into ERR1 and nothing is saved.
                endpos = InStr(CShort(stpos), ssx, "$E$", vbTextCompare)
                ' mrg holds the whole record from "$S$" through "$E$" inclusive, so its length is
                ' endpos + 3 - stpos.
                mrg = Mid(ssx, CInt(stpos), endpos + Len("$E$") - CDbl(stpos))
                If InStr(1, mrg, "<>", vbTextCompare) > 0 Then
                    ' Uses the last occurrence of the old path in the record. Replace with a start
                    ' position returns only the text from that position on, which is why the head
                    ' Mid(mrg, 1, stpos - 1) is added back below.
                    stpos = InStrRev(mrg, prev_jsonpath, , vbTextCompare)
                    replace1 = Replace(mrg, prev_jsonpath, newjsonpath, CShort(stpos), 1, vbTextCompare)
                    If InStr(1, replace1, "<>", vbTextCompare) > 0 Then
                        ' The timestamp goes directly before the first "<>" after the renamed
                        ' path. Any text already between the path and "<>" is kept.
                        mrg = Mid(mrg, 1, CInt(stpos) - 1) & Mid(replace1, 1, InStr(1, replace1, "<>", vbTextCompare) - 1) & Format(Now, "dd-MMM-yyyy hh.mm.ss tt") & Mid(replace1, InStr(1, replace1, "<>", vbTextCompare))
                    Else
                        ' With no "<>" after the path, the stamp goes right before the record's
                        ' "$E$".
                        mrg = Mid(mrg, 1, CInt(stpos) - 1) & Mid(replace1, 1, InStr(1, replace1, "$E$", vbTextCompare) - 1) & Format(Now, "dd-MMM-yyyy hh.mm.ss tt") & "$E$"
                    End If
                Else
                    ' When the record has no "<>", only the first old path is replaced and the
                    ' stamp goes before "$E$". Example: in "$S$F1$M$a.json$E$" the "$E$" sits at
                    ' 15, giving "$S$F1$M$a.json" & time & "$E$".
                    mrg = Replace(mrg, prev_jsonpath, newjsonpath, 1, 1, vbTextCompare)
                    stpos = InStr(1, mrg, "$S$" & FormName & "$M$", vbTextCompare)
                    stpos = InStr(CShort(stpos), mrg, "$E$", vbTextCompare)
                    mrg = Mid(mrg, 1, CDbl(stpos) - 1) & Format(Now, "dd-MMM-yyyy hh.mm.ss tt") & Mid(mrg, CInt(stpos))
                End If
                ' Positions are looked up again in the unchanged ssx, so the original record span
                ' can be cut out and mrg spliced into its place.
                stpos = InStr(1, ssx, "$S$" & FormName & "$M$", vbTextCompare)
                endpos = InStr(CShort(stpos), ssx, "$E$", vbTextCompare)
                setvalues = Mid(ssx, 1, CDbl(stpos) - 1) & mrg & Mid(ssx, endpos + Len("$E$"))
                GetOrSet_JsonGenDtls("SETVAL", setvalues) ' it saves and also checks the formSequence
                setflags_forfile_edit(False)
            End If
        Else
            stpos = InStr(1, ssx, "$S$" & FormName & "$M$", vbTextCompare)
            ' Same stamp insertion as the record-only case, done directly on the full string at
            ' the first "$E$" after the form's marker.
            stpos = InStr(CShort(stpos), ssx, "$E$", vbTextCompare)
            GetOrSet_JsonGenDtls("SETVAL", Mid(ssx, 1, CDbl(stpos) - 1) & Format(Now, "dd-MMM-yyyy hh.mm.ss tt") & Mid(ssx, CInt(stpos)))     'it saves and also checks the formSequence
            setflags_forfile_edit(False)
        End If
        Exit Sub
ERR1:
        ' Every error in this sub is only logged under its name. A save that has already run stays
        ' in place.
        msglog(Err.Description & Space(10) & "Updateuploadtime_toprowcell", False, True)
    End Sub

    ''' <summary>
    ''' Writes the in-memory digest grid to Digestlog.txt, but only when the grid is tagged "LOADED"
    ''' and has rows. GST builds and BigFirmLic &gt; 0 skip it entirely, matching the upload
    ''' routine's guards.
    ''' </summary>
    Public Sub save_updatedigistlog_to_txt()
        On Error GoTo ERR1
        Dim BufferFile As String, shicstr() As String, FILEGET As Integer, RepFilename As String, MssgErr As String
        ' 51-slot buffer passed to FileReadWrite, which gets the grid itself as the data source
        ' with mode "WA".
        ReDim shicstr(0 To 50)
        If GST_Software = 1 Then Exit Sub
        If BigFirmLic > 0 Then Exit Sub
        If MDIItax.Msfg_digestlog.Rows = 0 Then Exit Sub
        If MDIItax.Msfg_digestlog.Tag = "LOADED" Then
            RepFilename = "Digestlog.txt"
            BufferFile = GetFileOriginalPath(RepFilename, False)
            FILEGET = 0
            FileReadWrite(BufferFile, False, FILEGET, "", "WA", shicstr, "", MDIItax.Msfg_digestlog, "", "", False, False, "save_updatedigistlog_to_txt", False, Nothing)
        End If
        Exit Sub
ERR1:
        msglog(Err.Description & Space(10) & "save_updatedigistlog_to_txt", False, True)
    End Sub

    Public Sub update_pendingDigestlog_toweb()
        Dim mr1 As Boolean
        On Error GoTo ERR1
        Dim upd_qry As String = "", resp As String = ""
        Dim shlStr() As String, fbuff As Scripting.FileSystemObject, FILEGET As Integer, fname As String = ""
        Dim BufferFile As String, PendFileNm As String
        ReDim shlStr(0 To 50)
        fbuff = New Scripting.FileSystemObject
        If GST_Software = 1 Then Exit Sub
        If BigFirmLic > 0 Then Exit Sub
        ' Also skipped when IsFirtsCopyOpen exceeds 1.
        If IsFirtsCopyOpen > 1 Then Exit Sub
        BufferFile = GetFileOriginalPath("Digestlog.txt", False)
        PendFileNm = GetFileOriginalPath("DigestlogPending.txt", False)
        ' Runs if either the fresh log or a pending one from an earlier helper run exists. When
        ' only the pending file exists, the grid is not reloaded here.
        If fbuff.FileExists(BufferFile) = True Or fbuff.FileExists(PendFileNm) = True Then
            If fbuff.FileExists(BufferFile) = True Then
                FILEGET = 0
                FileReadWrite(BufferFile, False, FILEGET, "", "RA", shlStr, "", MDIItax.Msfg_digestlog, "", "", False, False, "update_pendingDigestlog_toweb", False, Nothing)
                ' An existing but empty Digestlog.txt ends the run before the daily stamp is
                ' written.
                If MDIItax.Msfg_digestlog.Rows = 0 Then Exit Sub
            End If
            GetCompInfoFromGrid(MDIItax.Msfg_UserInfo, "DIGESTLOGUPDATE_NEW", fname, "", Nothing)
            If Trim(fname) <> "" Then
                If CommonObj.is_date_fromDLL(fname) = True Then
                    ' A stored DIGESTLOGUPDATE_NEW date equal to today (zero-day difference) means
                    ' today's attempt was already made. A blank or non-date value lets the run
                    ' proceed.
                    If DateDiff(DateInterval.Day, CDate(datevalidity(fname, 0, 0)), CDate(VB6.Format(Today, "dd-mmm-yyyy"))) = 0 Then Exit Sub
                End If
            End If
            ' Today is recorded before the web config is checked, so a disabled config or a failed
            ' upload still counts as today's attempt.
            SaveCompInfoToGrid(MDIItax.Msfg_UserInfo, "DIGESTLOGUPDATE_NEW", VB6.Format(Today, "dd-mmm-yyyy"), "1", Nothing, False, False, False)
            If checkwebconfig_enabled_toupdatetoweb("DIGESTLOG_ENABLE_NEW", , mr1) = True Then
                ' mr1 is set True by the config check only when its fourth field is "ZIP".
                If mr1 = True Then
                    If fbuff.FileExists(BufferFile) = True Then
                        ' Helper route: the log is renamed to DigestlogPending.txt in the same
                        ' folder. ReportToWeb.exe is then launched hidden with a "#KEY$value|"
                        ' query carrying the action, batch, serial and that folder, and the grid
                        ' is cleared without waiting for a result.
                        RenameFile(BufferFile, fbuff.GetParentFolderName(BufferFile) & "/DigestlogPending.txt", "update_pendingDigestlog_toweb", 2)
                    End If
                    upd_qry = upd_qry & "#ACTION$DIGESTLOGUPDATE_TXTTOWEB|"
                    upd_qry = upd_qry & "#BATCHNO$" & batchno & "|"
                    upd_qry = upd_qry & "#SERIALNO$" & frmmain.Label1(13).Text & "|"
                    upd_qry = upd_qry & "#MISCPATH$" & fbuff.GetParentFolderName(BufferFile) & "|"
                    CheckAndShell(curdir1 & "\SupportPrg\ReportToWeb\ReportToWeb.exe", upd_qry, False, AppWinStyle.Hide, -1, "")
                    MDIItax.Msfg_digestlog.Rows = 0
                Else
                    resp = "#SOFTWARE_BATCHNO$" & batchno & "|"
                    ' Direct route: the batch number plus the grid rows, serialized with "$%$" and
                    ' "/" separators, go to the web service.
                    resp = resp & gridToString(MDIItax.Msfg_digestlog, "", "$%$", "/", 0, 0)
                    upd_qry = ReturnUpdatelogid_FromWebService(resp)
                    ' Only a reply of "SUCCESS", ignoring case and spaces, deletes Digestlog.txt
                    ' and clears the grid. Any other reply keeps both for a later day's run.
                    If UCase(Trim(upd_qry)) = "SUCCESS" Then
                        DeleteFileNew(BufferFile, "update_pendingDigestlog_toweb", "")
                        MDIItax.Msfg_digestlog.Rows = 0
                    End If
                End If
            End If
        End If
        Exit Sub
ERR1:
        msglog(Err.Description & Space(10) & "update_pendingDigestlog_toweb", False, True)
    End Sub


    ''' <summary>
    ''' Returns True when uploading is enabled. A blank or "NO" value gives False and "YES" gives
    ''' True. Any other value is read as flag|batches|digits|mode: batches is one batch number or an
    ''' inclusive "a-b" range matched against batchno, digits is a comma list compared with the
    ''' serial label, and mode "ZIP" sets uploadzipfile.
    ''' </summary>
    Public Function checkwebconfig_enabled_toupdatetoweb(Optional ByVal configname As String = "", Optional ByVal configvalue As String = "", Optional ByRef uploadzipfile As Boolean = False) As Boolean
        On Error GoTo ERR1
        Dim tmps() As String, sm As Integer, tmp1() As String, tmp2() As String, flag As Boolean, check1 As Boolean, i As Integer
        Dim startpage As String = "", endpage As String = "", tmpbatch As String, tmpser As String = "", silentcall As String = "", machinenos As String = "", serialpart As String
        checkwebconfig_enabled_toupdatetoweb = False
        If Trim(configname) <> "" Then configvalue = GetWebConfigValue(configname)
        If Trim(configvalue) = "" Or UCase(Trim(configvalue)) = "NO" Then
            Exit Function
        End If
        If UCase(Trim(configvalue)) = "YES" Then
            checkwebconfig_enabled_toupdatetoweb = True
        Else
            tmps = Split(configvalue, "|")
            sm = If(configvalue = "", -1, UBound(tmps))
            tmpbatch = tmps(0)
            If sm > 0 Then tmpser = tmps(1)

            If sm > 1 Then machinenos = tmps(2)
            If sm > 2 Then silentcall = tmps(3)

            If Trim(tmpbatch) <> "" Then        'system could be configured to update digestlogtotheweb for a particular batch no. user will define in the siteconfig as20|0 or 30|0
                ' A "-" marks a range. "20-" leaves endpage empty, which matches no batch.
                If InStr(1, tmpser, "-") > 0 Then
                    tmp1 = Split(tmpser, "-")
                    sm = If(tmpser = "", -1, UBound(tmp1))
                    startpage = tmp1(0)
                    endpage = tmp1(1)
                End If
                If startpage = "" And endpage = "" Then
                    ' A blank batch field matches every batch.
                    If Trim(tmpser) = "" Then
                        check1 = True
                    Else
                        If Val(batchno) = Val(tmpser) Then
                            check1 = True
                        End If
                    End If
                Else
                    If startpage <> "" And endpage <> "" Then
                        If Val(batchno) >= Val(startpage) And Val(batchno) <= Val(endpage) Then
                            check1 = True
                        End If
                    End If
                End If
                If check1 = True Then
                    ' With a digit list, flag "YES" allows only serials whose digit is in the list
                    ' and "NO" allows only those not in it; any other flag never enables. Without
                    ' a list, only "YES" enables.
                    If Trim(machinenos) <> "" Then
                        tmpser = Trim(frmmain.Label1(13).Text)
                        If Trim(tmpser) <> "" Then
                            tmp2 = Split(machinenos, ",")
                            sm = If(machinenos = "", -1, UBound(tmp2))
                            ' Takes the second-to-last character. A one-character serial makes Mid
                            ' fail, which ends in ERR1 with False.
                            serialpart = Mid(tmpser, Len(tmpser) - 1, 1)
                            ' Example: "YES|20-30|5,7|ZIP" with batchno 25 and serial "AB57" puts
                            ' 25 inside 20..30, and digit "5" is listed, so the result is True and
                            ' uploadzipfile is True. With serial "AB97" the digit "9" is not
                            ' listed, so the result is False.
                            For i = LBound(tmp2) To sm  'checks whether the machine no. belongs to the unwanted list; if unwanted then it stops updating digestlogtoweb
                                If serialpart = tmp2(i) Then
                                    If UCase(tmpbatch) = "YES" Then
                                        checkwebconfig_enabled_toupdatetoweb = True
                                    End If
                                    flag = True
                                    Exit For
                                End If
                            Next
                            If flag = False Then
                                If UCase(tmpbatch) = "NO" Then
                                    checkwebconfig_enabled_toupdatetoweb = True
                                End If
                            End If
                        End If
                    Else
                        If UCase(tmpbatch) = "YES" Then
                            checkwebconfig_enabled_toupdatetoweb = True
                        End If
                    End If
                End If
            End If
        End If
        If checkwebconfig_enabled_toupdatetoweb = True Then
            If UCase(silentcall) = "ZIP" Then
                ' uploadzipfile is only ever set True here and never reset, so a caller's own
                ' value stays whenever the mode is not ZIP.
                uploadzipfile = True
            End If
        End If
        Exit Function
ERR1:
        msglog(Err.Description & Space(10) & "checkwebconfig_enabled_toupdatetoweb", False, True)
    End Function

End Module
