' Handles three save-related jobs, each trapping its own errors and logging them through msglog
' instead of raising them. SaveToFileErrHandle tells the user about a failed save, then logs the
' details. backup_information_stored_to_bkup_file calls check_and_write_to_file, which appends a
' path once to exfilelst.bkp and increments the counter in counter.bkp; it then marks that path in
' the MDIItax.msfg_bkup grid. Save_Details_for_MIS evaluates the formulas from Formula_Tbl against
' a grid, caching them in MDIItax.msfgMISData, and writes the results as a JSON object into
' frmmain.msfg1 cell (0,28).
Option Strict Off
Option Explicit On

Partial Module modFunction

    ''' <summary>
    ''' The message depends on FileSaveFailureMsg. With 1, the external popup program runs. With 0,
    ''' a MsgWelrezo message is shown, and when tflag is False the flag becomes 1 so later failures
    ''' use the popup. Any other value shows nothing. AvoidSaveErrMsg True skips all messages, but
    ''' the log line is still written.
    ''' </summary>
    Private Sub SaveToFileErrHandle(ByVal Errdescription As String, ByVal Linenum As String, ByVal ErrNum As String, ByVal filename As String, ByVal tflag As Boolean, ByVal AvoidSaveErrMsg As Boolean)
        On Error GoTo err_handler

        Dim FileSystemObject As New Scripting.FileSystemObject
        Dim errorNo As Byte
        Dim errlog As String
        If AvoidSaveErrMsg = False Then
            If FileSaveFailureMsg = 1 Then
                CheckAndShell(curdir1 & "\SupportPrg\Welrezo_PopUpMsg\Welrezo_PopUpMsg.exe", "`ST``I`1`I`", False, AppWinStyle.NormalFocus, -1, "")
            ElseIf FileSaveFailureMsg = 0 Then
                Dim itag As String
                Dim citem As String
                Dim swhat As String
                Dim pform As String
                If tflag = True Then
                    itag = "33" 'MsgWelrezo from modtb mdl
                    swhat = ""
                    citem = ""
                    pform = ""
                    MsgWelrezo(itag, citem, swhat, pform)
                Else
                    ' A failure counts as a permission error (errorNo = 1) when the VB error
                    ' number is 70 or the description contains "Permission denied", compared
                    ' case-insensitively.
                    If Val(ErrNum) = 70 Or InStr(1, Errdescription, "Permission denied", vbTextCompare) > 0 Then errorNo = 1
                    ' Whether curfile exists and whether this is a permission error pick one of
                    ' four tags. For ErrNum "70", a missing curfile gives 34 and an existing one
                    ' gives 35; for other errors the tags are 36 and 37.
                    If FileSystemObject.FileExists(curfile) = False Then
                        If errorNo = 1 Then
                            itag = "34" ' MsgWelrezo from modtb mdl
                            citem = "curfile"
                            pform = ""
                            MsgWelrezo(itag, citem, curfile, pform)
                        Else
                            itag = "36" ' MsgWelrezo from modtb mdl
                            citem = "curfile"
                            pform = ""
                            MsgWelrezo(itag, citem, curfile, pform)
                        End If
                    Else
                        If errorNo = 1 Then
                            itag = "35" 'MsgWelrezo from modtb mdl
                            citem = "curfile"
                            pform = ""
                            MsgWelrezo(itag, citem, curfile, pform)
                        Else
                            itag = "37" 'MsgWelrezo from modtb mdl
                            citem = "curfile"
                            pform = ""
                            MsgWelrezo(itag, citem, curfile, pform)
                        End If
                    End If
                    ' Switches later failures in this session to the popup branch.
                    FileSaveFailureMsg = 1
                End If
            End If
        End If
        ' Written on every call, even when messages are suppressed, for example "Access denied
        ' Proc:SaveToFile  ErrNo: 70 line:12 Curfile:x".
        errlog = Errdescription & " Proc:SaveToFile  ErrNo: " & ErrNum & " line:" & Linenum & " Curfile:" & curfile
        ' The case-sensitive compare adds filename only when it differs from curfile.
        If filename <> curfile Then errlog = errlog & " Filename:" & filename
        msglog(errlog, False, True)
        Exit Sub
err_handler:
        errlog = Err.Description + Space(10) & "SaveToFileErrHandle "
        msglog(errlog, False, True)
    End Sub


    ''' <summary>
    ''' fapth is ByRef but never changed. The grid search starts at row 1, so header row 0 is
    ''' skipped, and it compares trimmed, upper-cased paths in column 0. A match sets column 2 to
    ''' "1" and returns; otherwise a new row is added with the path and "1".
    ''' </summary>
    Private Sub backup_information_stored_to_bkup_file(ByRef fapth As String)
        On Error GoTo err_handler

        Dim i As Integer
        Call check_and_write_to_file(fapth)
        For i = 1 To MDIItax.msfg_bkup.Rows - 1

            If UCase(Trim(MDIItax.msfg_bkup.TextMatrix(i, 0))) = UCase(Trim(fapth)) Then
                MDIItax.msfg_bkup.TextMatrix(i, 2) = "1"
                Exit Sub
            End If
        Next
        MDIItax.msfg_bkup.AddItem("")
        MDIItax.msfg_bkup.TextMatrix(MDIItax.msfg_bkup.Rows - 1, 0) = fapth
        MDIItax.msfg_bkup.TextMatrix(MDIItax.msfg_bkup.Rows - 1, 2) = "1"
        Exit Sub
err_handler:
        Dim errlog As String = Err.Description + Space(10) & "back_information_stored_to_bkup_file"
        msglog(errlog, False, True)
    End Sub


    ''' <summary>
    ''' Records in exfilelst.bkp have the fixed length Len(filelistinfo) and are read in order. If
    ''' fpth equals a stored file_name, the routine returns without writing anything. Otherwise it
    ''' increments the first counter.bkp record and appends fpth as a new exfilelst.bkp record.
    ''' </summary>
    Private Sub check_and_write_to_file(ByVal fpth As String)
        On Error GoTo err_handler

        Dim ftemp_handle As Integer
        Dim fpos As Integer
        Dim fapth As String
        Dim exflag As Boolean
        Dim filecountinfo As filecount_info
        Dim filelistinfo As filelist_info
        Dim filecounter As Integer
        Dim Foldername As String
        Dim FileSystemObject As New Scripting.FileSystemObject
        Dim lenth As Integer
        Dim frr1 As String

        ' Resets both records so that leftover field values are not carried into the reads and
        ' writes.
        filelistinfo = Nothing
        filecountinfo = Nothing

        Foldername = fpth

        exflag = True
        fapth = GetFileOriginalPath("exfilelst.bkp", False)

        ftemp_handle = FreeFile()
        FileOpen(ftemp_handle, fapth, OpenMode.Binary, OpenAccess.ReadWrite, OpenShare.Shared, Len(filelistinfo))

        ' lenth and frr1 track the open handle and path so err_handler can close or delete the
        ' file. They are cleared after every FileClose.
        lenth = ftemp_handle ' inorder to close the file in errhandler 
        frr1 = fapth ' inorder to close the file in errhandler 
        While Not EOF(ftemp_handle)
            ' Each FileGet reads the next record and advances until EOF.
            FileGet(ftemp_handle, filelistinfo)
            fapth = filelistinfo.file_name
            If fpth = fapth Then
                exflag = False
                FileClose(ftemp_handle)
                lenth = 0 ' inorder to close the file in errhandler 
                frr1 = "" ' inorder to close the file in errhandler 
                FileSystemObject = Nothing
                Exit Sub
            End If
        End While
        FileClose(ftemp_handle)
        lenth = 0 ' inorder to close the file in errhandler 
        frr1 = "" ' inorder to close the file in errhandler 
        fapth = GetFileOriginalPath("counter.bkp", False)

        ftemp_handle = FreeFile()
        FileOpen(ftemp_handle, fapth, OpenMode.Binary, OpenAccess.ReadWrite, OpenShare.Shared, Len(filecountinfo))

        lenth = ftemp_handle ' inorder to close the file in errhandler 
        frr1 = fapth ' inorder to close the file in errhandler 
        FileGet(ftemp_handle, filecountinfo)
        ' An empty counter counts as 0, and Val gives 0 for text that is not numeric. A stored "7"
        ' is written back as "8".
        If (Trim(filecountinfo.filecounter) = "") Then
            filecounter = 0
        Else
            filecounter = Val(filecountinfo.filecounter)
        End If
        FileClose(ftemp_handle)

        lenth = 0 ' inorder to close the file in errhandler 
        frr1 = "" ' inorder to close the file in errhandler 


        ' After a fresh open, FilePut with no position writes at the start, overwriting the first
        ' record.
        ftemp_handle = FreeFile()
        FileOpen(ftemp_handle, fapth, OpenMode.Binary, OpenAccess.Write, OpenShare.Shared, Len(filecountinfo))

        lenth = ftemp_handle ' inorder to close the file in errhandler 
        frr1 = fapth ' inorder to close the file in errhandler 
        filecountinfo.filecounter = CStr(filecounter + 1)
        filecountinfo.selectedoptn = "0"
        FilePut(ftemp_handle, filecountinfo)

        FileClose(ftemp_handle)
        lenth = 0 ' inorder to close the file in errhandler 
        frr1 = "" ' inorder to close the file in errhandler 
        fapth = GetFileOriginalPath("exfilelst.bkp", False)
        ftemp_handle = FreeFile()

        FileOpen(ftemp_handle, fapth, OpenMode.Binary, OpenAccess.Write, OpenShare.Shared, Len(filelistinfo))

        lenth = ftemp_handle ' inorder to close the file in errhandler 
        frr1 = fapth ' inorder to close the file in errhandler 

        ' Binary-mode positions are 1-based byte offsets, so with LOF 200 the record is written at
        ' byte 201, past the current end.
        fpos = LOF(ftemp_handle) + 1

        filelistinfo.file_name = Foldername
        FilePut(ftemp_handle, filelistinfo, fpos)
        FileClose(ftemp_handle)
        lenth = 0 ' inorder to close the file in errhandler 
        frr1 = "" ' inorder to close the file in errhandler 
        FileSystemObject = Nothing
        Exit Sub
err_handler:

        ' When a file was open, it is closed. Only an "Out of string space" error is then logged,
        ' and that file is deleted. Errors raised while no file is open are always logged.
        If lenth <> Nothing Then
            FileClose(lenth)
            If InStr(1, Err.Description, "Out of string space", vbTextCompare) > 0 Then
                Dim errlog As String = Err.Description + Space(10) & "check_and_write_to_file1"
                msglog(errlog, False, True)
                DeleteFileNew(frr1, "check_and_write_to_file", "")
            End If
        Else
            Dim errlog As String = Err.Description + Space(10) & "check_and_write_to_file"
            msglog(errlog, False, True)
        End If
    End Sub
    ''' <summary>
    ''' msfgMISData stores field names in row 0, formulas in row 1 and results in row 2. Column 0
    ''' holds "AssesseeKey", the first field's formula and the key from msfg1 cell (0,34). A
    ''' matching key reuses the cached formulas; a different key rebuilds the cache from
    ''' Formula_Tbl.
    ''' </summary>
    Public Sub Save_Details_for_MIS(ByRef msfg1 As AxwingridCAERPV1.Axwingrid)
        On Error GoTo err_handler

        Dim frs As ADODB.Recordset
        Dim i As Integer
        Dim frflag, fstr As String
        Dim frr1 As String
        Dim fcolumn_no As String
        Dim fwrongorder As Byte
        Dim fasyear As Integer

        frs = New ADODB.Recordset

        If MDIItax.msfgMISData.Rows > 0 Then
            ' A different key empties the cache, so the table branch below rebuilds it.
            If Trim(MDIItax.msfgMISData.TextMatrix(2, 0)) <> Trim(msfg1.TextMatrix(0, 34)) Then
                MDIItax.msfgMISData.Rows = 0
            End If
        End If
        If MDIItax.msfgMISData.Rows = 0 Then
            MDIItax.msfgMISData.Rows = 3
            MDIItax.msfgMISData.Cols = 1
            MDIItax.msfgMISData.Clear()
            frs.Open("Select * from " & Formula_Tbl, conothers, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
            If Not frs.EOF And Not frs.BOF Then
                frs.MoveFirst()
                ' When the key cell is empty, it is filled by evaluating the first field's
                ' formula. frow is reset to 0 before every get_result_from_formula call in this
                ' routine.
                If Trim(msfg1.TextMatrix(0, 34)) = "" Then
                    frow = 0
                    msfg1.TextMatrix(0, 34) = get_result_from_formula(msfg1, CStr(frs.Fields(0).Value))
                End If
                MDIItax.msfgMISData.TextMatrix(0, 0) = "AssesseeKey"
                MDIItax.msfgMISData.TextMatrix(1, 0) = CStr(frs.Fields(0).Value)
                MDIItax.msfgMISData.TextMatrix(2, 0) = Trim(msfg1.TextMatrix(0, 34))
                For i = 1 To frs.Fields.Count - 1
                    frr1 = ""
                    frs.MoveFirst()
                    ' The "ZeroReplace" record holds an optional year range for each field. A
                    ' non-empty range is checked against the first four characters of
                    ' frmmain.txtname(2), and a failing check sets fwrongorder so that field's
                    ' column is skipped.
                    frs.Find("AssesseeKey='" & "ZeroReplace" & "'", 0)
                    If (IsDBNull(frs.Fields(i).Value) = True OrElse Trim(CStr(frs.Fields(i).Value)) = "") Then
                        fasyear = 0
                    Else
                        fasyear = 1
                    End If
                    If fasyear <> 0 Then
                        fasyear = CShort(Val(Mid(Trim(frmmain.txtname(2).Text), 1, 4)))
                        If Not YearRangeValied(fasyear, CStr(frs.Fields(i).Value)) Then fwrongorder = 1
                    End If
                    If fwrongorder = 0 Then
                        ' Moves back to the first record, which holds the formulas.
                        frs.MoveFirst()
                        If (IsDBNull(frs.Fields(i).Value) = False AndAlso Trim(frs.Fields(i).Value.ToString) <> "-" AndAlso Trim(frs.Fields(i).Value.ToString) <> "") Then
                            frow = 0
                            frr1 = get_result_from_formula(msfg1, CStr(frs.Fields(i).Value))
                            ' A blank result is stored as a single space so the column still
                            ' passes the non-empty check when the JSON is built.
                            If Trim(frr1) = "" Then
                                frr1 = " "
                            End If
                            ' A column is added only for fields with a usable formula, so a grid
                            ' column index can differ from its field index.
                            MDIItax.msfgMISData.Cols = MDIItax.msfgMISData.Cols + 1
                            MDIItax.msfgMISData.TextMatrix(0, MDIItax.msfgMISData.Cols - 1) = frs.Fields(i).Name
                            MDIItax.msfgMISData.TextMatrix(1, MDIItax.msfgMISData.Cols - 1) = CStr(frs.Fields(i).Value)
                            MDIItax.msfgMISData.TextMatrix(2, MDIItax.msfgMISData.Cols - 1) = frr1
                        End If
                    End If
                    ' Cleared for each field so one out-of-range field does not skip the fields
                    ' after it.
                    fwrongorder = 0
                Next
            End If
            frs.Close()
        Else
            ' With a cached layout, only row 2 is refreshed, by evaluating the formulas stored in
            ' row 1.
            For i = 1 To MDIItax.msfgMISData.Cols - 1
                frow = 0
                frr1 = get_result_from_formula(msfg1, MDIItax.msfgMISData.TextMatrix(1, i))
                If Trim(frr1) = "" Then
                    frr1 = " "
                End If
                MDIItax.msfgMISData.TextMatrix(2, i) = frr1
            Next
        End If
        ' Backslashes are escaped before quotes, so the backslashes added for quotes are not
        ' doubled: a name a"b becomes "a\"b". Pairs with an empty name or value are left out.
        fstr = "{"

        ' Every column except the last ends with a comma; the last closes the object. When only
        ' column 0 exists, the object holds just the AssesseeKey pair.
        For i = 1 To MDIItax.msfgMISData.Cols - 2
            frflag = Replace(Replace(MDIItax.msfgMISData.TextMatrix(0, i), "\", "\\"), """", "\""")
            fcolumn_no = Replace(Replace(MDIItax.msfgMISData.TextMatrix(2, i), "\", "\\"), """", "\""")
            If frflag <> "" And fcolumn_no <> "" Then fstr = fstr & """" & frflag & """" & ":" & """" & fcolumn_no & """" & ","

        Next
        frflag = Replace(Replace(MDIItax.msfgMISData.TextMatrix(0, MDIItax.msfgMISData.Cols - 1), "\", "\\"), """", "\""")
        fcolumn_no = Replace(Replace(MDIItax.msfgMISData.TextMatrix(2, MDIItax.msfgMISData.Cols - 1), "\", "\\"), """", "\""")
        If frflag <> "" And fcolumn_no <> "" Then
            fstr = fstr & """" & frflag & """" & ":" & """" & fcolumn_no & """" & "}"
        Else
            fstr = fstr & "}"
        End If

        frmmain.msfg1.TextMatrix(0, 28) = fstr
        Exit Sub
err_handler:
        Dim errlog As String = Err.Description + Space(10) & "Save_Details_for_MIS"
        msglog(errlog, False, True)
        ' Emptying the cache after an error makes the next call rebuild it from Formula_Tbl.
        MDIItax.msfgMISData.Rows = 0
        close_recordsetcommon(frs, 0, 0, True)
    End Sub
End Module
