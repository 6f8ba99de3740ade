' Holds module helpers that resume an interrupted MIS recreation, take a folder name from a path,
' compare a PAN name in the main grid, end browser-related processes and clear their lock file,
' map ITR form tags between years, and create or fill the LoginDetails table. Throughout, bit 1 of
' DatabaseType chooses between a SQL connection path and an mdb file path. Resume_RecreateMIS
' gathers its inputs, checks that the shared MIS is free, asks the user, then calls Recreate_MIS
' and removes the lock. Add_to_GST_MIS writes through ConStaticMIS. If the table is missing, it
' calls CheckAndCreateGSTDetailsMDB, reopens the connection and retries once.
Option Strict Off
Option Explicit On
Imports ADODB

Partial Module modFunction4
	
	''' <summary>
	''' In auto-continue mode the AsmntYr value is read from the command line into pan_no. Otherwise
	''' the first record of the list file under curdir1 supplies it. Frommenuclik lets a menu call
	''' prompt and go on in cases where another call just exits.
	''' </summary>
	Public Sub Resume_RecreateMIS(Optional ByVal Frommenuclik As Boolean = False)
		On Error GoTo lineerror
		Dim Arg As String
		Dim pp As Integer
		Dim fso As New Scripting.FileSystemObject
		Dim nn, i As Integer
		' This is False in auto-continue mode and True otherwise. It decides whether busy messages
		' are shown, and it is passed negated to BillInfoOpenedByOtherUser.
		Dim dontopenandniderrormsg As Boolean
		Dim X As Byte
		' Four elements are read as one record by FileGet: 0 is the PAN, 1 the argument string, 2
		' the MIS file path and 3 the client name.
		Dim myarray(3) As String
		Dim pan_no As String = ""
		Dim is_licensed_pc As Boolean
		Dim client_name As String = ""
		Dim MIS_file_path As String = ""
		Dim RecreateMisSqlFilename As String
		Dim RecreateMisListFilename As String
		Dim RecreateMISLock As String
		
		RecreateMisSqlFilename = GST_saral_Variables("SQLRecreation")
		RecreateMisListFilename = GST_saral_Variables("RecreateMISList")
		RecreateMISLock = GST_saral_Variables("ConRecMisLock")
		
		If RecreateMISAutoContinue = True Then
			' The launcher and self markers are stripped, so getArgColVal parses only the
			' key-value arguments.
			Arg = Replace(Interaction.Command(), "LAUNCHER*#", "", 1, -1, CompareMethod.Text)
			Arg = Replace(Arg, "SELF*#", "", 1, -1, CompareMethod.Text)
			pan_no = getArgColVal("AsmntYr", Arg)
			i = 1
			dontopenandniderrormsg = False
		Else
			pp = FreeFile
			FileOpen(pp, curdir1 + RecreateMisListFilename, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)
			' nn mirrors the open file number so the error handler can close it; it is reset to 0
			' once the file is closed.
			nn = pp
			' An empty list file leaves pan_no, client_name and MIS_file_path as empty strings.
			If EOF(pp) = False Then
				FileGet(pp, myarray)
				pan_no = myarray(0)
				Arg = myarray(1)
				client_name = myarray(3)
				MIS_file_path = myarray(2)
			End If
			FileClose(New Integer() {pp})
			nn = 0
			Array.Clear(myarray, 0, myarray.Length)
			' With a server licence, work goes on only if the client name matches the last folder
			' of Miscdb_Folder_Path, trimmed and ignoring case. For example, "D:\Data\ABC" gives
			' "ABC". On a mismatch, a menu call sets is_licensed_pc, which leads to the restore
			' dialog if the user later discards; any other call exits.
			If IsServerLic > 0 Then
				If UCase(Trim(client_name)) = UCase(Trim(Mid(Miscdb_Folder_Path, InStrRev(Miscdb_Folder_Path, "\") + 1))) Then
				Else
					If Frommenuclik = True Then
						is_licensed_pc = True
					Else
						Exit Sub
					End If
				End If
			End If
			' i is set to 1 just above, so this block always runs.
			i = 1
			If i = 1 Then
				' When isTempDP is 1, a menu call must confirm and save a data path before going
				' on; other calls stop here.
				If isTempDP = 1 Then
					If Frommenuclik = True Then
						If MsgWelrezo("27", "MIS", "MIS") = vbYes Then
							save_Data_Path(, )
						Else
							Exit Sub
						End If
					Else
						Exit Sub
					End If
				End If
			End If
			dontopenandniderrormsg = True
		End If
		' The SQL path checks whether bill info is open by another user, and the file path checks
		' the common MIS busy flag. A busy result clears RecreateMISAutoContinue so the next call
		' takes the interactive path.
		If DatabaseType And 1 Then
			If frmmain.BillInfoOpenedByOtherUser(False, "", False, Not dontopenandniderrormsg, True, 0) Then
				RecreateMISAutoContinue = False
				Exit Sub
			End If
		Else
			If ISCommonMISBusy(data_folder_path) Then
				If dontopenandniderrormsg Then
					MsgWelrezo(CStr(5))
				End If
				RecreateMISAutoContinue = False
				Exit Sub
			End If
		End If
		' Return 6 (vbYes) goes on to recreate. Return 7 (vbNo) discards the pending work by
		' deleting the MIS file, the list file and, on SQL, the script file. Any other answer
		' deletes only the SQL script file and keeps the list file for a later resume.
		If RecreateMISAutoContinue = False Then
			X = MsgWelrezo("1547", "AY|User", pan_no & "|" & client_name)
			If X = 7 Then
				DeleteFileNew(data_folder_path + "\otherdata\" + MIS_file_path, "Recreate_MIS")
				DeleteFileNew(curdir1 + RecreateMisListFilename, "Resume_RecreateMIS")
				If DatabaseType And 1 Then
					DeleteFileNew(data_folder_path + RecreateMisSqlFilename, "Resume_RecreateMIS")
				End If
				' Only a mismatched server-licensed menu call opens the restore dialog after
				' discarding; the form is disposed if it is no longer loaded.
				If is_licensed_pc = True Then
					frmmisrestore.ShowDialog()
					If IsFormLoaded("frmmisrestore") = False Then
						frmmisrestore.Dispose()
					End If
				End If
				Exit Sub
			ElseIf X = 6 Then
				If DatabaseType And 1 Then
				Else
					' For file databases the common MIS must be marked busy before recreating; a
					' failure means someone else holds it.
					If MakeCommonMISBusy(data_folder_path, True, False) = False Then
						If dontopenandniderrormsg Then
							MsgWelrezo(CStr(5))
						End If
						Exit Sub
					End If
				End If
			Else
				If DatabaseType And 1 Then
					DeleteFileNew(data_folder_path + RecreateMisSqlFilename, "Resume_RecreateMIS")
				End If
				Exit Sub
			End If
		Else
			' Auto-continue skips the prompt but still needs the busy mark on file databases.
			If DatabaseType And 1 Then
			Else
				If MakeCommonMISBusy(data_folder_path, True, False) = False Then
					Exit Sub
				End If
			End If
		End If
		
		' proc_stack records which branch ran. The file branch also closes the lock handle in
		' ifreeLockfile(4), if it is non-zero, and deletes the lock file named by ConRecMisLock.
		If DatabaseType And 1 Then
			proc_stack = proc_stack + ">ep"
			Recreate_MIS(pan_no, i)
		Else
			proc_stack = proc_stack + ">eo"
			Recreate_MIS(pan_no, i)
			If ifreeLockfile(4) Then
				FileClose(New Integer() {ifreeLockfile(4)})
			End If
			DeleteFileNew(data_folder_path + RecreateMISLock, "cmdrestore_Click")
		End If
		
		' Clearing the flag sends any later call through the interactive path.
		RecreateMISAutoContinue = False
		fso = Nothing
		Exit Sub
' The error handler closes the list file only if it is still open, then logs the error.
lineerror: 
		fso = Nothing
		If nn <> 0 Then
			FileClose(New Integer() {nn})
		End If
		msglog(Err.Description & Space(10) & "Resume_RecreateMIS")
	End Sub
	
	''' <summary>
	''' A trailing backslash is removed first, so "C:\A\B\" and "C:\A\B" both give "B". A path with
	''' no backslash is returned whole, because InStrRev gives 0. An empty path makes Mid raise an
	''' error, which is logged.
	''' </summary>
	Function GetFolderName(ByVal FolderPath As String) As String
		On Error GoTo lineerror
		If Mid(FolderPath, Len(FolderPath), 1) = "\" Then
			FolderPath = Mid(FolderPath, 1, Len(FolderPath) - 1)
		End If
		GetFolderName = Mid(FolderPath, InStrRev(FolderPath, "\") + 1)
		Exit Function
lineerror: 
		msglog(Err.Description & Space(10) & "GetFolderName")
	End Function
	
	''' <summary>
	''' Three grid cells in row 3 are joined with single spaces, and double spaces are collapsed.
	''' For example, "A", "", "C" becomes "A  C" and then "A C". The result is compared, with case,
	''' against the PANNAME value parsed from row 5, column 4; the function returns False unless
	''' they are equal.
	''' </summary>
	Function PANNAMEMatchsWidNameInSplitWindow() As Boolean
		On Error GoTo lineerror
		Dim myarray(4) As String
		Dim masterpanname, ledgerpanname As String
		With frmmain.msfg1
			myarray(0) = Trim(.TextMatrix(3, 21))
			myarray(1) = Space(1)
			myarray(2) = Trim(.TextMatrix(3, 22))
			myarray(3) = Space(1)
			myarray(4) = Trim(.TextMatrix(3, 23))
		End With
		masterpanname = Trim(Replace(Join(myarray, ""), Space(2), Space(1)))
		ledgerpanname = getArgColVal("PANNAME", frmmain.msfg1.TextMatrix(5, 4))
		If masterpanname = Trim(ledgerpanname) Then
			PANNAMEMatchsWidNameInSplitWindow = True
		End If
		Exit Function
lineerror: 
		msglog(Err.Description & Space(10) & "PANNAMEMatchsWidNameInSplitWindow")
		Exit Function
	End Function
	
	''' <summary>
	''' The function acts only when IsChromeBrowserExeRunning reports a process owned by this PC. It
	''' asks first, with the message chosen by calledfrom, unless directlykill is set. It returns
	''' False only when the user declines; otherwise it returns True, including when nothing is
	''' running.
	''' </summary>
	Public Function KillChromeRelatedExes(Optional ByVal calledfrom As String = "", Optional ByVal directlykill As Boolean = False) As Boolean
		On Error GoTo lineerror
		Dim A As Integer
		Dim STR_PID_TaskMgr As Integer
		Dim STR_PID_lodctr As Integer
		Dim PID_First_Proc As Integer
		Dim kill_exes As Byte
		Dim ConEfilngStausAllLock As String
		Dim fso As New Scripting.FileSystemObject
		Dim ConEfilngStausLock As Boolean = True
		Dim myarray(9) As String
		Dim ownername As String = ""
		Dim YesNoval As Byte = 0
		' The call fills the three process ids and the owner name through its ByRef arguments.
		If IsChromeBrowserExeRunning(STR_PID_lodctr, ownername, STR_PID_TaskMgr, A, YesNoval) = True Then
			If Trim(UCase(ownername)) = Trim(UCase(pcname())) Then
				If UCase(Trim(calledfrom)) = "GST_MASS_GET_IMPORT" Then
					If MsgWelrezo("1920") = vbYes Then
						kill_exes = 1
					Else
						ConEfilngStausLock = False
					End If
				Else
					If directlykill = True Then
						kill_exes = 1
					Else
						If MsgWelrezo("1567") = vbYes Then
							kill_exes = 1
						Else
							ConEfilngStausLock = False
						End If
					End If
				End If
			End If
		End If
		If kill_exes = 1 Then
			' Each id is terminated only when it is non-zero.
			If Not Val(CStr(STR_PID_lodctr)) = 0 Then
				TerminateProcessUsingID(STR_PID_lodctr)
			End If
			If Not Val(CStr(A)) = 0 Then
				TerminateProcessUsingID(A)
			End If
			If Not Val(CStr(STR_PID_TaskMgr)) = 0 Then
				TerminateProcessUsingID(STR_PID_TaskMgr)
			End If
			' When GST_Software is 0, the status lock file is removed only if element 1 of its
			' record names this PC. Its handle in ifreeLockfile(6) is closed first so the delete
			' can succeed.
			If GST_Software = 0 Then
				ConEfilngStausAllLock = data_folder_path & "\OtherData\ConEfilngStausAllLock.txt"
				If fso.FileExists(ConEfilngStausAllLock) Then
					PID_First_Proc = FreeFile
					FileOpen(PID_First_Proc, data_folder_path + "\OtherData\ConEfilngStausAllLock.txt", OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)
					FileGet(PID_First_Proc, myarray)
					FileClose(New Integer() {PID_First_Proc})
					' The file number variable is reset to 0 so the error handler does not close
					' it a second time.
					PID_First_Proc = 0
					If myarray(1) = pcname() Then
						If ifreeLockfile(6) Then
							FileClose(New Integer() {ifreeLockfile(6)})
						End If
						DeleteFileNew(ConEfilngStausAllLock, "KillChromeRelatedExes")
					End If
				End If
				fso = Nothing
			End If
		End If
		KillChromeRelatedExes = ConEfilngStausLock
		Exit Function
lineerror: 
		If PID_First_Proc <> 0 Then
			FileClose(New Integer() {PID_First_Proc})
		End If
		msglog(Err.Description & Space(10) & "KillChromeRelatedExes")
		KillChromeRelatedExes = ConEfilngStausLock
	End Function
	
	''' <summary>
	''' This runs only when ay_First_part is 2017. The old "#FORM$x|" segment is removed, matched
	''' without case, and the mapped form is appended at the end. For example, "#FORM$FORM4|#X$1|"
	''' becomes "#X$1|#FORM$FORM3|". Unmapped forms are moved to the end unchanged and leave
	''' VersionCon_FileSave as it was.
	''' </summary>
	Function GetChangedITR_1617To1718(ByVal tagstr As String, Optional ByRef VersionCon_FileSave As Byte = 0) As String
		On Error GoTo lineerror
		Dim form As String
		GetChangedITR_1617To1718 = tagstr
		If ay_First_part = 2017 Then
		Else
			Exit Function
		End If
		form = UCase(Trim(getArgColVal("FORM", tagstr)))
		' A tag with no FORM value is returned unchanged.
		If form = "" Then
			Exit Function
		End If
		GetChangedITR_1617To1718 = Replace(GetChangedITR_1617To1718, "#FORM$" & form & "|", "", 1, -1, CompareMethod.Text)
		If form = "FORM2A" Then
			form = "FORM2"
			VersionCon_FileSave = 1
		ElseIf form = "FORM3" Then
			form = "FORM2"
			VersionCon_FileSave = 1
		ElseIf form = "FORM4S" Then
			form = "FORM4"
			VersionCon_FileSave = 1
		ElseIf form = "FORM4" Then
			form = "FORM3"
			VersionCon_FileSave = 1
		End If
		GetChangedITR_1617To1718 = GetChangedITR_1617To1718 & "#FORM$" & form & "|"
		Exit Function
lineerror: 
		msglog(Err.Description & Space(10) & "GetChangedITR_1617To1718")
		Exit Function
	End Function
	''' <summary>
	''' These captions follow the same mapping as GetChangedITR_1617To1718. The input is trimmed
	''' only for the comparison, so an unmatched value is returned as given.
	''' </summary>
	Function GetNewITRNumCaption_1718(ByVal ITRNum As String) As String
		On Error GoTo lineerror
		If Trim(ITRNum) = "2" Then
			GetNewITRNumCaption_1718 = "2 (old 2/2A/3)"
		ElseIf Trim(ITRNum) = "3" Then
			GetNewITRNumCaption_1718 = "3 (old 4)"
		ElseIf Trim(ITRNum) = "4" Then
			GetNewITRNumCaption_1718 = "4 (old 4S)"
		Else
			GetNewITRNumCaption_1718 = ITRNum
		End If
		Exit Function
lineerror: 
		msglog(Err.Description & Space(10) & "GetNewITRNumCaption_1718")
		Exit Function
	End Function
	
	''' <summary>
	''' The function creates LoginDetails from a stored column list, which differs between SQL and
	''' Access, and then opens a connection. If CREATE_TABLE does not report "created successfully",
	''' the table is taken to exist already, and the newer columns are added. It returns True on
	''' completion and False after a logged error; the connection is closed on both paths.
	''' </summary>
	Function CheckAndCreateGSTDetailsMDB(ByVal MISPath As String) As Boolean
		On Error GoTo lineerror
		Dim ConStructAcessDB As New ADODB.Connection
		Dim result, tbl_name, strcreatetable, mis_con_sqlstr As String
		If DatabaseType And 1 Then
			tbl_name = "LoginDetails"
			strcreatetable = "CREATE TABLE LoginDetails (" & GetGlobalConstantValue("gst_mis_tbl_struct_sql") & ")"
			result = frmmain.CREATE_TABLE(tbl_name, MISPath, strcreatetable, CByte(1))
			mis_con_sqlstr = GetSQLConstrFrmSettingValues("", False, Nothing, False)
			frmmain.openSqlConnection(mis_con_sqlstr, ConStructAcessDB, "CheckAndCreateGSTDetailsMDB", True)
		Else
			tbl_name = "LoginDetails"
			strcreatetable = "CREATE TABLE LoginDetails (" & GetGlobalConstantValue("GSTMISTblStruct") & ")"
			result = frmmain.CREATE_TABLE(tbl_name, MISPath, strcreatetable, 0)
			OpenMdbConnection(ConStructAcessDB, MISPath, True, False, False)
		End If
		If InStr(1, result, "created successfully", CompareMethod.Text) = 0 Then
			frmmain.CreateFieldToGivenTable(tbl_name, GetGlobalConstantValue("GSTMISTblStruct_newcols"), ConStructAcessDB, False, 0, False)
		End If
		CheckAndCreateGSTDetailsMDB = True
		close_adodbconnection_common(ConStructAcessDB)
		Exit Function
lineerror: 
		msglog(Err.Description & Space(10) & "CheckAndCreateGSTDetailsMDB")
		close_adodbconnection_common(ConStructAcessDB)
	End Function
	
	''' <summary>
	''' The function upserts a row keyed by GSTIN, writing one of three credential sets: e-way,
	''' e-invoice, or portal login with the assessee name. The e-way flag wins if both flags are
	''' set. A new row gets every field of its set, but an existing row is overwritten only by
	''' non-blank values. The update log is written only for file databases, because
	''' ispasswd_encryption stays 0 there.
	''' </summary>
	Sub Add_to_GST_MIS(ByRef GSTIN_str As String, ByRef cust_name As String, ByRef user_name As String, ByRef pass_wd As String, Optional ByRef is_e_way_website As Boolean = False, Optional ByRef is_einvoice_website As Boolean = False)
		Dim rs As New ADODB.Recordset
		Dim inscr As String
		Dim first_run As Boolean
		Dim ispasswd_encryption As Byte
		On Error GoTo ErrHnd
		If Trim(GSTIN_str) = "" Then
			Exit Sub
		End If
		' Because GSTIN_str is ByRef, removing the spaces also changes the caller's variable.
		GSTIN_str = Replace(GSTIN_str, " ", "")
		'if password containing file is open then we cant add any data into gst_mis
		If is_file_password_protected() Then
			Exit Sub
		End If
		If DatabaseType And 1 Then
			ispasswd_encryption = 1
		Else
		End If
		' Single quotes are doubled so the GSTIN stays one SQL literal.
		rs.Open("select * from LoginDetails where GSTIN='" & Replace(GSTIN_str, "'", "''") & "'", ConStaticMIS, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
        If rs.EOF Then
            rs.AddNew()
            rs.Fields("GSTIN").Value = GSTIN_str
            If is_e_way_website Then
                rs.Fields("eway_username").Value = user_name
                rs.Fields("eway_password").Value = password_encryption(pass_wd, 0)
                inscr = "eway_username|eway_password|GSTIN"
            ElseIf is_einvoice_website Then
                rs.Fields("einvoice_username").Value = user_name
                rs.Fields("einvoice_password").Value = password_encryption(pass_wd, 0)
                inscr = "einvoice_username|einvoice_password|GSTIN"
            Else
                rs.Fields("assessee_name").Value = cust_name
                rs.Fields("username").Value = user_name
                rs.Fields("password_enc").Value = password_encryption(pass_wd, 0)
                inscr = "Assessee_Name|username|password_enc|GSTIN"
            End If
            rs.Fields("Date_time").Value = Format(Now, "dd-MMM-yyyy HH:mm:ss")
            rs.Update()
            If ispasswd_encryption = 1 Then
            Else
                SaveMisUpdationINUpdationLog("LoginDetails", GSTIN_str, "ADDNEW", inscr)
            End If
        Else
            If is_e_way_website Then
                If Trim(user_name) <> "" Then
                    rs.Fields("eway_username").Value = user_name
                End If
                If Trim(pass_wd) <> "" Then
                    rs.Fields("eway_password").Value = password_encryption(pass_wd, 0)
                End If
                inscr = "eway_username|eway_password"
            ElseIf is_einvoice_website Then
                If Trim(user_name) <> "" Then
                    rs.Fields("einvoice_username").Value = user_name
                End If
                If Trim(pass_wd) <> "" Then
                    rs.Fields("einvoice_password").Value = password_encryption(pass_wd, 0)
                End If
                inscr = "einvoice_username|einvoice_password"
            Else
                If Trim(cust_name) <> "" Then
                    rs.Fields("assessee_name").Value = cust_name
                End If
                If Trim(user_name) <> "" Then
                    rs.Fields("username").Value = user_name
                End If
                If Trim(pass_wd) <> "" Then
                    rs.Fields("password_enc").Value = password_encryption(pass_wd, 0)
                End If
                inscr = "Assessee_Name|username|password_enc"
            End If
            rs.Fields("Date_time").Value = Format(Now, "dd-MMM-yyyy HH:mm:ss")
            rs.Update()
            If ispasswd_encryption = 1 Then
            Else
                SaveMisUpdationINUpdationLog("LoginDetails", GSTIN_str, "UPDATE", inscr)
            End If
        End If
        If rs.State = 1 Then
            rs.Close()
        End If
        rs = Nothing
        Exit Sub
' On that error number, the first failure with a missing-table message creates the table, reopens
' ConStaticMIS and uses Resume to retry the failing statement. first_run allows only one retry.
' And binds tighter than Or here, so the DatabaseType test applies only to the "INVALID OBJECT
' NAME" check.
ErrHnd:
        If Err.Number = -2147217865 And first_run = False Then
            If InStr(1, Err.Description, "The Microsoft Jet database engine cannot find the input table or query") > 0 Or InStr(1, Err.Description, "Make sure it exists and that its name is spelled correctly.") > 0 Or InStr(1, UCase(Err.Description), "INVALID OBJECT NAME", CompareMethod.Text) > 0 And (DatabaseType And 1) = 1 Then
                CheckAndCreateGSTDetailsMDB(Miscdb_Folder_Path & "\StaticMIS.mdb")
                ConStaticMIS.Close()
                If DatabaseType And 1 Then
                    frmmain.openSqlConnection(GetSQLConstrFrmSettingValues(StaticMIS_SQLDbName, False, Nothing, False), ConStaticMIS, "Add_to_GST_MIS", True)
                    SaveMisUpdationINUpdationLog("LoginDetails", "", "CREATEGSTLOGINDATA", "")
                Else
                    OpenMdbConnection(ConStaticMIS, Miscdb_Folder_Path & "\StaticMIS.mdb", True, False, False)
                End If
                first_run = True
                Resume
            End If
        End If
        msglog(Err.Description & Space(10) & "Add_to_GST_MIS")
        close_recordsetcommon(rs)
    End Sub
	
End Module
