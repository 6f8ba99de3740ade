' Rotates two text logs into _1 and _2 backups once they pass 5 MB, appends stamped records to the
' difference log, and checks the entered ITR form against the permitted list, marking and locking
' the open file when it fails. It also converts dot time separators to colons in the Date_time
' column of several MIS database tables, guarded by a one-time server setting. Finally, it reads
' or writes a JSON detail cell whose grid location depends on GST mode and on which form is
' loaded. All routines catch their own errors and pass them to msglog rather than raising them.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Scripting

Partial Module ModXML

    ''' <summary>
    ''' Keeps at most three generations of the stack log: the current file, _1 and _2. For example,
    ''' a 6 MB current file with _1 present causes _2 to be deleted, _1 to become _2 and the current
    ''' file to become _1.
    ''' </summary>
    Public Sub RenameOldErrLogfile()
        Dim StackLogfile As String
        Dim fs As FileSystemObject, filesz As String
        Try
            fs = New FileSystemObject
            StackLogfile = CurUserAPPpath & "\WMStackLog.txt"
            If fs.FileExists(StackLogfile) Then
                filesz = fs.GetFile(StackLogfile).Size
                ' The limit is 5 * 1024 * 1024 = 5,242,880 bytes. A file of exactly that size is
                ' not rotated.
                If CDbl(filesz) > CDbl(5 * 1024 * 1024) Then
                    StackLogfile = CurUserAPPpath & "\WMStackLog_1.txt"
                    If Not fs.FileExists(StackLogfile) Then
                        Call Rename(CurUserAPPpath & "\WMStackLog.txt", StackLogfile)
                    Else
                        ' The order matters because Rename fails when the target name already
                        ' exists. _2 must be cleared first, then _1 moved out of the way, before
                        ' the current file can take the _1 name.
                        If fs.FileExists(CurUserAPPpath & "\WMStackLog_2.txt") Then fs.DeleteFile(CurUserAPPpath & "\WMStackLog_2.txt")
                        Call Rename(CurUserAPPpath & "\WMStackLog_1.txt", CurUserAPPpath & "\WMStackLog_2.txt")
                        Call Rename(CurUserAPPpath & "\WMStackLog.txt", CurUserAPPpath & "\WMStackLog_1.txt")
                    End If
                End If
            End If
            fs = Nothing
        Catch ex As Exception
            ' A failure part-way through is only logged, so the files stay however far the renames
            ' got.
            Call msglog(Err.Description & Space(10) & "RenameOldErrLogfile", False)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a diagnostic string such as "Listcount:2,ListItems:A,B," with a trailing comma. An
    ''' empty combo gives "Listcount:0,ListItems:", and any error returns "".
    ''' </summary>
    Public Function ResStatus_ListCount() As String
        Dim Lcount As Integer, Ltext As String
        ResStatus_ListCount = ""
        Try
            Ltext = ""
            For Lcount = 0 To frmmain.cmbResStatus.Items.Count - 1
                Ltext = Ltext & frmmain.cmbResStatus.Items.Item(Lcount).ToString & ","
            Next
            ResStatus_ListCount = "Listcount:" & frmmain.cmbResStatus.Items.Count & ",ListItems:" & Ltext
        Catch ex As Exception
            Call msglog(Err.Description & Space(10) & "ResStatus_ListCount")
        End Try
    End Function

    ''' <summary>
    ''' Rotates the difference log with the same three-generation scheme as the stack log, then
    ''' appends one header line followed by the given details. It uses On Error rather than Try, so
    ''' frt tracks the open handle for the error handler.
    ''' </summary>
    Public Sub Update_To_SW2MW_Diff_Log(ByVal SeriousErrDetails As String)
        Dim Logno As Integer
        On Error GoTo Err_UpdateErrLog
        Dim ErrLogDetails As String = ""
        Dim filesz As String, LogfileName As String, frt As Integer
        Dim fs As FileSystemObject

        fs = New FileSystemObject
        LogfileName = CurUserAPPpath & "\SW2MW_Diff_Log.txt"
        If fs.FileExists(LogfileName) Then
            filesz = fs.GetFile(LogfileName).Size
            If CDbl(filesz) > CDbl(5 * 1024 * 1024) Then
                LogfileName = CurUserAPPpath & "\SW2MW_Diff_Log_1.txt"
                If Not fs.FileExists(LogfileName) Then
                    Call Rename(CurUserAPPpath & "\SW2MW_Diff_Log.txt", LogfileName)
                Else
                    If fs.FileExists(CurUserAPPpath & "\SW2MW_Diff_Log_2.txt") Then fs.DeleteFile(CurUserAPPpath & "\SW2MW_Diff_Log_2.txt")
                    Call Rename(CurUserAPPpath & "\SW2MW_Diff_Log_1.txt", CurUserAPPpath & "\SW2MW_Diff_Log_2.txt")
                    Call Rename(CurUserAPPpath & "\SW2MW_Diff_Log.txt", CurUserAPPpath & "\SW2MW_Diff_Log_1.txt")

                End If

            End If
        End If
        fs = Nothing
        ' The header holds the current file, batch, assessment year and a timestamp whose time
        ' parts are separated by dots. SeriousErrDetails starts on the next line.
        ErrLogDetails = "File: " & curfile & ",BatchNo: " & batchno & ",Product:Welrezo CA ERP" & ",AY: " & AssYear & ",Date: " & VB.Format(VB.Now, "dd-MMM-yyyy hh.mm.ss tt") & vbNewLine & SeriousErrDetails
        Logno = FreeFile
        FileOpen(Logno, CurUserAPPpath & "\SW2MW_Diff_Log.txt", OpenMode.Append, OpenAccess.Write, OpenShare.Shared)
        ' frt is set only after FileOpen succeeds and is reset to 0 after closing. This way the
        ' handler closes a handle only while one is actually open.
        frt = Logno
        PrintLine(Logno, ErrLogDetails)
        FileClose(Logno)
        frt = 0

        ' Prevents normal execution from falling into the error handler.
        Exit Sub
Err_UpdateErrLog:
        Call msglog(Err.Description & Space(10) & "Update_To_SW2MW_Diff_Log")
        If frt <> 0 Then FileClose(frt)
    End Sub


    ''' <summary>
    ''' Does nothing unless GST_Software is 0 and no earlier error has locked the file. Once
    ''' FileLockedByError is set to 1, later calls skip the check entirely.
    ''' </summary>
    Public Sub chk_valid_ITR_entered(ByVal procname As String, Optional ByRef varval As String = "", Optional ByRef msfg As AxwingridCAERPV1.Axwingrid = Nothing, Optional ByVal From_getfromfile As Boolean = False, Optional ByVal frmforms_name As String = "")
        Dim statusVal As Double
        Try
            If GST_Software = 0 Then
                If FileLockedByError = 0 Then
                    If valid_ITR(frmforms_name) = False Then
                        ' During a mass import with importall = 2, the failure is written into the
                        ' current row of the import grid instead of showing a message. The "1" in
                        ' column 2 flags that row.
                        If From_getfromfile = True And importall = 2 Then
                            With CType(frmmain.Controls("PyMassImprtGrd"), AxwingridCAERPV1.Axwingrid)
                                .set_TextMatrix(.Row, 1, "Invalid ITR selected for status =" & select_status)
                                .set_TextMatrix(.Row, 2, "1")
                            End With
                        Else
                            FileLockedByError = 1
                            VC_errmsgid = 3
                            Call MsgWelrezo("1777", "")
                        End If

                        ' Only for an interactive check, not a file import. If the status cell
                        ' (row 5, column 19) is empty or zero, it is set to 3, and a '#'-separated
                        ' snapshot goes into column 21: machine name, date, time, gross total
                        ' income, net tax and net tax payable.
                        If From_getfromfile = False Then
                            statusVal = Val(Trim(frmmain.msfg1.get_TextMatrix(5, 19)))
                            If statusVal = 0 Then
                                frmmain.msfg1.set_TextMatrix(5, 19, CByte(3))

                                If statusVal = 0 Then
                                    frmmain.msfg1.set_TextMatrix(5, 21, pcname() & "#" & Format(Now, "dd-MMM-yyyy") & "#" & Format(Now, "hh:mm:ss tt") & "#" & get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("Gross Total Income", "")) & "#" & get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("Net Tax", "")) & "#" & get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("Net tax payable", "")))
                                End If
                            End If
                            frmmain.chkfillingdate.CheckState = Windows.Forms.CheckState.Unchecked
                            ' Locks the file only if it is not already locked, so locking_file is
                            ' not called twice.
                            If islocked = False Then
                                Call frmmain.locking_file(True)
                            End If
                        End If
                        ' varval is ByRef, so the caller also receives these appended diagnostic
                        ' values.
                        varval = varval & ", itr_alreadyentered= " & itr_alreadyentered & "str_forms=" & str_forms & "frmforms_form_name=" & frmforms_form_name

                        Call SpecialErrorMsgLog("Invalid ITR selected for status =" & select_status, "ProcName:=" & procname, varval, Nothing, True, True)

                        Exit Sub
                    End If
                End If
            End If
            Exit Sub
        Catch ex As Exception
            Call msglog(Err.Description & Space(10) & "chk_valid_ITR_entered")
        End Try

    End Sub
    ''' <summary>
    ''' Returns True unless the assessment year starts at 2023 or later and a non-empty form name is
    ''' missing from str_forms. The already-entered ITR takes priority over frmforms_name. If an
    ''' exception occurs, the result stays True.
    ''' </summary>
    Public Function valid_ITR(Optional ByVal frmforms_name As String = "") As Boolean
        Dim form_name As String
        Try
            valid_ITR = True
            form_name = ""

            If ay_First_part >= 2023 Then
                If Trim(itr_alreadyentered) <> "" Then
                    ' Removes "FORM" case-insensitively and then trims. For example, "Form ITR2"
                    ' becomes "ITR2".
                    form_name = Trim(Replace(itr_alreadyentered, "FORM", "", 1, -1, CompareMethod.Text))
                Else
                    form_name = Trim(Replace(frmforms_name, "FORM", "", 1, -1, CompareMethod.Text))
                End If
                If Trim(form_name) <> "" Then
                    ' Wrapping both sides in commas forces a whole-entry match. With str_forms
                    ' "ITR1,ITR2", ",ITR2," is found, but ",ITR," is not.
                    If InStr("," & str_forms & ",", "," & form_name & ",", CompareMethod.Text) = 0 Then
                        valid_ITR = False
                        Exit Function
                    End If
                End If
            End If
        Catch ex As Exception
            Call msglog(Err.Description & Space(10) & "valid_ITR")
        End Try
    End Function

    ''' <summary>
    ''' Runs only for batch numbers whose value is above 0 and below 1440. It runs only while the
    ''' server setting DATESEPCHANGE is not "YES", which makes the conversion a one-time step.
    ''' </summary>
    Public Sub replace_seperator_inDB(ByVal ibatch As String)
        Dim sepchange As String, tblnames() As String
        Try
            sepchange = ""
            If Val(ibatch) > 0 And Val(ibatch) < 1440 Then
                Call GetCompInfoFromGrid(MDIItax.Msfg_ServerSetting, "DATESEPCHANGE", sepchange)
                If Not UCase(Trim(sepchange)) = "YES" Then
                    tblnames = {"MIS45", "MIS34", "MIS23", "Efiling2425", "Efiling2324", "Efiling2223", "othersEfiling2425", "othersEfiling2324", "othersEfiling2223", "MISupdationlog", "LoginDetails", "static_MIS"}
                    Call replace_seperator_proc("CommonMIS.mdb", tblnames)
                    tblnames = {"MIS34", "MIS23", "Efiling2324", "Efiling2223", "othersEfiling2324", "othersEfiling2223", "MISupdationlog", "LoginDetails", "static_MIS"}
                    Call replace_seperator_proc("GSTMIS.mdb", tblnames)
                    tblnames = {"MISupdationlog", "LoginDetails", "static_MIS"}
                    Call replace_seperator_proc("StaticMIS.mdb", tblnames)

                    ' The flag is saved even if a database inside replace_seperator_proc failed,
                    ' because that routine catches its own errors. A failed database is therefore
                    ' not retried on later calls.
                    Call SaveCompInfoToGrid(MDIItax.Msfg_ServerSetting, "DATESEPCHANGE", "YES")

                End If
            End If

            Exit Sub
        Catch ex As Exception
            Call msglog(Err.Description & Space(10) & "replace_seperator_inDB")
        End Try
    End Sub
    ''' <summary>
    ''' Skips the database if the file is missing or cannot be opened, and skips any listed table
    ''' that does not exist. In each remaining table, every dot in Date_time becomes a colon, so
    ''' "10.15.30" becomes "10:15:30".
    ''' </summary>
    Public Sub replace_seperator_proc(ByVal dbname As String, ByVal tablname() As String)
        Dim RsMisDBUpdates As ADODB.Recordset = Nothing, fs As Scripting.FileSystemObject, MIScn As ADODB.Connection, Lindex As Integer, dtfld As String, Tcnt As Integer
        Try
            fs = New FileSystemObject
            If fs.FileExists(data_folder_path & "\otherdata\" & dbname) = True Then
                MIScn = New ADODB.Connection
                If OpenMdbConnection(MIScn, data_folder_path & "\otherdata\" & dbname) = True Then
                    For Lindex = LBound(tablname) To UBound(tablname)
                        If CheckTableExist(MIScn, tablname(Lindex)) = True Then
                            RsMisDBUpdates = New ADODB.Recordset
                            ' The filter selects only non-empty Date_time values that contain a
                            ' dot. Rows already converted are therefore not touched again.
                            RsMisDBUpdates.Open("select * from " & tablname(Lindex) & " where [Date_time]<>'' and [Date_time] is not null and instr(1,Date_time,'.')>0", MIScn, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
                            While RsMisDBUpdates.EOF = False
                                dtfld = RsMisDBUpdates.Fields("Date_time").Value
                                RsMisDBUpdates.Fields("Date_time").Value = Replace(dtfld, ".", ":", 1, -1, CompareMethod.Text)
                                ' With an optimistic dynamic cursor, ADO saves the pending field
                                ' change when the record pointer moves.
                                RsMisDBUpdates.MoveNext()
                            End While
                            RsMisDBUpdates.Close()
                        End If
                    Next

                End If
                If MIScn.State = ADODB.ObjectStateEnum.adStateOpen Then MIScn.Close()
            End If
            RsMisDBUpdates = Nothing
            MIScn = Nothing
            Exit Sub
        Catch ex As Exception
            Call msglog(Err.Description & Space(10) & "replace_seperator_proc")
            ' Releases the recordset and connection left open by the failure.
            Call close_recordsetcommon(RsMisDBUpdates)
            Call close_adodbconnection_common(MIScn)

        End Try
    End Sub
    ''' <summary>
    ''' Argstr is compared case-insensitively against GETVAL and SETVAL. Any other value does
    ''' nothing and returns "", and SETVAL also returns "".
    ''' </summary>
    Public Function GetOrSet_JsonGenDtls(ByVal Argstr As String, Optional ByVal Setval As String = "") As String
        Dim Dlttoksrch As Object, tokrow As Object, tokindex As Object, dltindex As Integer
        Try
            GetOrSet_JsonGenDtls = ""
            If UCase(Argstr) = "GETVAL" Then
                If GST_Software = 1 Then
                    If IsFormLoaded("frmfbt") = True Then
                        GetOrSet_JsonGenDtls = frmfbt.msfg1.get_TextMatrix(2, 60)
                    Else
                        ' Finds the sub-grid holding the value. The key comes from main grid row
                        ' 7, column 29; searchforindex locates its row; and column 17 of that row
                        ' holds text in which the digits after "+" give the MSFGsw index. For
                        ' example, "X+3" selects MSFGsw(3), row 2, column 60. If there is no "+",
                        ' InStr returns 0, and Val reads the whole text instead.
                        Dlttoksrch = Trim(frmmain.msfg1.get_TextMatrix(7, 29))
                        tokrow = searchforindex(frmmain.msfg1, Dlttoksrch, frmmain.msfg1.Rows - 1, 10, False)
                        tokindex = InStr(1, Trim(frmmain.msfg1.get_TextMatrix(tokrow, 17)), "+")
                        dltindex = Val(Mid(Trim(frmmain.msfg1.get_TextMatrix(CInt(tokrow), 17)), (tokindex + 1)))
                        GetOrSet_JsonGenDtls = frmmain.MSFGsw.Item(dltindex).get_TextMatrix(2, 60)
                    End If
                Else
                    GetOrSet_JsonGenDtls = frmmain.msfg1.get_TextMatrix(8, 20)
                End If
            ElseIf UCase(Argstr) = "SETVAL" Then
                If GST_Software = 1 Then
                    If IsFormLoaded("frmfbt") = True Then
                        frmfbt.msfg1.set_TextMatrix(2, 60, Setval)
                    Else
                        ' Locates the same sub-grid cell as the GETVAL branch before writing
                        ' Setval into it.
                        Dlttoksrch = Trim(frmmain.msfg1.get_TextMatrix(7, 29))
                        tokrow = searchforindex(frmmain.msfg1, Dlttoksrch, frmmain.msfg1.Rows - 1, 10, False)
                        tokindex = InStr(1, Trim(frmmain.msfg1.get_TextMatrix(tokrow, 17)), "+")
                        dltindex = Val(Mid(Trim(frmmain.msfg1.get_TextMatrix(CInt(tokrow), 17)), (tokindex + 1)))
                        frmmain.MSFGsw.Item(dltindex).set_TextMatrix(2, 60, Setval)
                    End If
                Else
                    ' Without GST, the value lives directly in main grid row 8, column 20.
                    frmmain.msfg1.set_TextMatrix(8, 20, Setval)
                End If
            End If

            Exit Function
        Catch ex As Exception
            Call msglog(Err.Description & Space(10) & "GetOrSet_JsonGenDtls")
        End Try
    End Function

End Module
