' Fetches a user's stored login password, name and date of birth, and sends tax error reports to
' the web. The password comes from the static_MIS table, first through ConStaticMIS and then
' through ConCommonMIS; when the file is password protected it comes from frmmain's grid instead.
' OpenStaticMISByPAN runs the parameterized lookup for both database passes. EreturnUpload_RetVal
' calls a SOAP service, closing clients through CloseServiceClient, and falls back to a
' command-line web call when URL lookup reports an error. Tax_Error_ReportToWeb reads a tax error
' file, logs it, rotates logs with RenameFile and sends a report.
Option Strict Off
Option Explicit On

Imports TelvaNix.ModProcessFormula
Imports TelvaNix.ModTaxCalculation
Imports TelvaNix.modTB
Imports TelvaNix.filemodule
Imports TelvaNix.ModFilter
Imports TelvaNix.modFunction2
Imports TelvaNix.modFunction
Imports TelvaNix.modFunction4
Imports TelvaNix.ModuleAmendment

Partial Module modFunction3
	
	
	''' <summary>
	''' Returns the password, or "" when nothing is found or the check is skipped, and fills the
	''' ByRef outputs sName, AsDOB and addPWto_static_fromCommon. Unless for_exportanddelete is set,
	''' it first calls delete_password_db(True), and returns "" at once if
	''' avoid_password_save(False) is True.
	''' </summary>
	Public Function GetlatestLoginPW(ByRef UserPAN As String, Optional ByRef sName As String = "", Optional ByRef ForLogin As Byte = 0, Optional ByRef AsDOB As String = "", Optional ByVal fromchrome As Boolean = False, Optional ByVal for_exportanddelete As Boolean = False, Optional ByVal avoidpasswrdprotectcheck As Boolean = False, Optional ByRef addPWto_static_fromCommon As Boolean = False) As String
		On Error GoTo checkerror
		Dim REsStr As String
		Dim rs As New ADODB.Recordset
		Dim ErrStr As String
		Dim ErrFncName As String
		Dim LogErrornew As Boolean
		Dim recreate_if_corrupt As Boolean
		Dim Fullpath As String
		Dim ira As AxwingridCAERPV1.Axwingrid
		Dim ShowMsgB As Boolean
		Dim FormLoadedAndvisible As Boolean
		Dim pwd_foundfromDb As Boolean
		Dim VATnew As Boolean
		
		GetlatestLoginPW = ""
		REsStr = ""
		Dim db_type As Byte
		
		
		' Only the low bit of DatabaseType counts: 3 gives db_type 1 and 2 gives 0; db_type goes
		' to CheckTableExist.
		If (DatabaseType And 1) = 1 Then
			db_type = 1
		Else
			db_type = 0
		End If
		
		If Not for_exportanddelete Then
			Call delete_password_db(True)
			If avoid_password_save(False) Then
				GetlatestLoginPW = REsStr
				Exit Function
			End If
		End If
		
		' Databases are read only when the protection check is skipped or the file is not
		' protected; otherwise the values come from frmmain's controls.
		If avoidpasswrdprotectcheck OrElse Not is_file_password_protected() Then
			recreate_if_corrupt = True
		Else
			recreate_if_corrupt = False
		End If
		
		If recreate_if_corrupt Then
			Call OpenStaticMISByPAN(rs, ConStaticMIS, UserPAN)
			
			If Not rs.EOF Then
				REsStr = get_password_from_db(rs, UserPAN, pwd_foundfromDb)
				' A blank password with pwd_foundfromDb True causes one reopen and one re-read of
				' the same row, never more.
				If Trim(REsStr) = "" And pwd_foundfromDb Then
					If rs.State = ADODB.ObjectStateEnum.adStateOpen Then rs.Close()
					Call OpenStaticMISByPAN(rs, ConStaticMIS, UserPAN)
					If Not rs.EOF Then
						REsStr = get_password_from_db(rs, UserPAN, pwd_foundfromDb)
					End If
				End If
				If Not IsDBNull(rs.Fields("Name").Value) Then
					sName = rs.Fields("Name").Value
				End If
				' Avoidformloadforvarref is 1 only while usr_name is set, and is reset before
				' txtname gets the PAN with spaces removed.
				If ForLogin = 1 Then
					If Not IsDBNull(rs.Fields("PAN").Value) Then
						If Not fromchrome Then
							Avoidformloadforvarref = 1
							frmEreturnSubmit.usr_name = rs.Fields("PAN").Value
							Avoidformloadforvarref = 0
							frmEreturnSubmit.txtname.Text = Replace(rs.Fields("PAN").Value, " ", "")
						End If
					End If
				End If
				rs.Close()
				rs = Nothing
				
				
			Else 'no pw in new db . check for old db
				' No row in the newer database, so the table in ConCommonMIS is queried, but only
				' if it exists there.
				rs.Close()
				rs = Nothing
				If CheckTableExist(ConCommonMIS, "static_MIS", db_type) Then
					rs = New ADODB.Recordset
					Call OpenStaticMISByPAN(rs, ConCommonMIS, UserPAN)
					
					If Not rs.EOF Then
						REsStr = get_password_from_db(rs, UserPAN, pwd_foundfromDb)
						If Trim(REsStr) = "" And pwd_foundfromDb Then
							If rs.State = ADODB.ObjectStateEnum.adStateOpen Then rs.Close()
							Call OpenStaticMISByPAN(rs, ConCommonMIS, UserPAN)
							If Not rs.EOF Then
								REsStr = get_password_from_db(rs, UserPAN, pwd_foundfromDb)
							End If
						End If
						If Not IsDBNull(rs.Fields("Name").Value) Then
							sName = rs.Fields("Name").Value
						End If
						If ForLogin = 1 Then
							If Not IsDBNull(rs.Fields("PAN").Value) Then
								If Not fromchrome Then
									Avoidformloadforvarref = 1
									frmEreturnSubmit.usr_name = rs.Fields("PAN").Value
									Avoidformloadforvarref = 0
									frmEreturnSubmit.txtname.Text = Replace(rs.Fields("PAN").Value, " ", "")
								End If
							End If
						End If
						' A password found only in the older database sets
						' addPWto_static_fromCommon so the caller can tell, and the miss is logged
						' with the StaticMIS.mdb path.
						If REsStr <> "" Then
							addPWto_static_fromCommon = True
							ErrStr = "static Password details not found in new db but found in old db"
							ErrFncName = "GetlatestLoginPW"
							Fullpath = "DB Name = " & Miscdb_Folder_Path & "\StaticMIS.mdb"
							ira = Nothing
							ShowMsgB = True
							FormLoadedAndvisible = True
							Call SpecialErrorMsgLog(ErrStr, ErrFncName, Fullpath, ira, ShowMsgB, FormLoadedAndvisible, False, False, -1)
						End If
					End If
					rs.Close()
					rs = Nothing
					
				End If
			End If
			
			GetlatestLoginPW = REsStr
		Else
			' VATnew is set here so an error in this branch skips the reconnect retry in the
			' handler.
			VATnew = True
			If ForLogin = 1 Then
				If UCase(Replace(UserPAN, " ", "")) = UCase(Replace(frmmain.txtname.Item(6).Text, " ", "")) Then
					If Not fromchrome Then
						Avoidformloadforvarref = 1
						frmEreturnSubmit.usr_name = UCase(Replace(frmmain.txtname.Item(6).Text, " ", ""))
						Avoidformloadforvarref = 0
						frmEreturnSubmit.txtname.Text = UCase(Replace(frmmain.txtname.Item(6).Text, " ", ""))
					End If
				End If
			End If
			
			' The password is read from grid row 1, column 17 only when UserPAN matches txtname(6)
			' with spaces and case ignored ("ab c" matches "ABC"). It is passed through
			' password_encryption with mode 1.
			If UCase(Replace(UserPAN, " ", "")) = UCase(Replace(frmmain.txtname.Item(6).Text, " ", "")) Then
				If frmmain.msfg1.get_TextMatrix(1, 17) <> "" Then
					GetlatestLoginPW = password_encryption(frmmain.msfg1.get_TextMatrix(1, 17), 1)
				End If
			End If
			If Trim(frmmain.txtname.Item(0).Text) <> "" Then
				sName = UCase(Trim(frmmain.txtname.Item(0).Text))
			End If
		End If
		
		' Login calls use Get_DOB_CurUser; other calls format the text of txtname(3) with
		' get_required_format.
		If ForLogin = 1 Then
			AsDOB = Get_DOB_CurUser(UserPAN)
		Else
			AsDOB = get_required_format(frmmain.txtname.Item(3).Text & ",dd-MMM-yyyy)")
		End If
		
		Exit Function
' On the first error in the database branch, if ConStaticMIS is closed and the DatabaseType low
' bit is 0, StaticMIS.mdb is reopened and Resume retries the failing statement. Because VATnew is
' set first, a second error goes straight to closing the recordset. The return value is whatever
' was assigned before the error.
checkerror: 
		ErrStr = Err.Description & Space(10) & "GetlatestLoginPW"
		LogErrornew = False
		Call msglog(ErrStr, LogErrornew, True)
		
		If Not VATnew Then
			VATnew = True
			
			If ConStaticMIS.State = ADODB.ObjectStateEnum.adStateClosed And (DatabaseType And 1) <> 1 Then
				ShowMsgB = False
				If OpenMdbConnection(ConStaticMIS, Miscdb_Folder_Path & "\StaticMIS.mdb", True, False, ShowMsgB) Then
					Call SpecialErrorMsgLog("Connection Opened", "GetlatestLoginPW2", "DB Name = " & Miscdb_Folder_Path & "\StaticMIS.mdb", Nothing, True, True, False, False, -1)
					Resume 
				End If
			End If
		End If
		
		Call close_recordsetcommon(rs, 0, 0, True)
	End Function
	
	''' <summary>
	''' The recordset is an object, so the caller's rs is opened and must be closed by the caller.
	''' The key is stripped of spaces, and If() turns Nothing into "".
	''' </summary>
	Private Sub OpenStaticMISByPAN(ByVal rs As ADODB.Recordset, ByVal con As ADODB.Connection, ByVal UserPAN As String)
		Dim cmd As New ADODB.Command
		cmd.ActiveConnection = con
		cmd.CommandText = "select * from static_MIS where PAN=?"
		cmd.Parameters.Append(cmd.CreateParameter("PAN", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 255, If(Replace(UserPAN, " ", ""), "")))
		rs.Open(cmd, , ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)
	End Sub
	
	''' <summary>
	''' A faulted channel is aborted rather than closed; if Close throws, the client is aborted;
	''' Nothing is ignored.
	''' </summary>
	Friend Sub CloseServiceClient(ByVal client As System.ServiceModel.ICommunicationObject)
		If client Is Nothing Then Exit Sub
		Try
			If client.State = System.ServiceModel.CommunicationState.Faulted Then
				client.Abort()
			Else
				client.Close()
			End If
		Catch ex As Exception
			client.Abort()
		End Try
	End Sub
	
	''' <summary>
	''' Returns True only after a successful rename. A missing source returns False with nothing
	''' logged. On error it waits 500 ms and Resume retries the failing statement, up to
	''' max_retry_cnt more times (default 2 gives 3 attempts), then logs and returns False.
	''' </summary>
	Public Function RenameFile(ByVal SourcePath As String, ByVal newnamewithfullpath As String, ByVal Proc_name As String, Optional ByVal max_retry_cnt As Byte = 2) As Boolean
		On Error GoTo checkerror
		Dim fso As New Scripting.FileSystemObject
		Dim Retry_cnt As Byte
		
		If fso.FileExists(SourcePath) Then
			Rename(SourcePath, newnamewithfullpath)
			RenameFile = True
			
			fso = Nothing
		End If
		Exit Function
checkerror: 
		If Retry_cnt < max_retry_cnt Then
			Retry_cnt = Retry_cnt + 1
			Sleep(500)
			Resume 
		End If
		Call msglog(Err.Description & Space(10) & "Called ProcName:" & Proc_name & ", FileName:" & SourcePath & Space(10) & "Tried:" & max_retry_cnt & " times." & Space(10) & "RenameFile", False, True)
		fso = Nothing
	End Function
	
	''' <summary>
	''' Returns RETURNVAL from the service or the fallback result. Any exception is appended to
	''' schema_error and logged, leaving "".
	''' </summary>
	Public Function EreturnUpload_RetVal(Optional ByRef sForm_Name As String = "", Optional ByRef sYear As String = "", Optional ByRef schema_error As String = "") As String
		
		EreturnUpload_RetVal = ""
		
		Try
			
			Dim retval As String
			Dim wsServ As winInSecondary.ReturnUploadCountSoapClient
			Dim MyWebURL As String
			Dim blnGotError As Boolean
			Dim ipadd As String
			
			Dim result As winInSecondary.ReqResult
			
			retval = ""
			
			wsServ = New winInSecondary.ReturnUploadCountSoapClient()
			
			' getURL sets blnGotError, which later picks the direct call or the command-line
			' fallback; the client created above is closed first.
			MyWebURL = getURL(True, blnGotError, False, 5000, schema_error)
			
			Call CloseServiceClient(wsServ)
			If Trim(MyWebURL) <> "" Then
				Try
					' The endpoint is the looked-up URL plus "/ReturnUploadCount.asmx"; if that
					' cannot be built, the default configured client is used.
					wsServ = New winInSecondary.ReturnUploadCountSoapClient("ReturnUploadCountSoap", New System.ServiceModel.EndpointAddress(MyWebURL & "/ReturnUploadCount.asmx"))
				Catch ex As Exception
					wsServ = New winInSecondary.ReturnUploadCountSoapClient()
				End Try
			Else
				wsServ = New winInSecondary.ReturnUploadCountSoapClient()
			End If
			
			Try
			' ipadd is built before the error check so the fallback can also send it as
			' batchNumber.
			ipadd = "#BATCHNO$" & batchno & "|" & "#SLNO$" & frmmain.Label1.Item(13).Text & "|" & "#SERVRTYPE$" & IsServerLic & "|"
			If blnGotError = False Then
				' The service call has a 5-second timeout.
				wsServ.InnerChannel.OperationTimeout = New System.TimeSpan(0, 0, 5)
				result = wsServ.ereturnSendWebDetailsTolocal(UCase(Trim(sForm_Name)), sYear, ipadd)
				
				retval = result.RETURNVAL
			End If
			Finally
				Call CloseServiceClient(wsServ)
			End Try
			
			
			' The same form name, year and ipadd, the procedure name and both web names from
			' global constants are packed into a command line for webservice_dotnet.
			If blnGotError Then
				Dim Cmd_cur As String
				Cmd_cur = ChromeCmdlineformat(UCase(Trim(sForm_Name)), "sFormName", schema_error)
				Cmd_cur = Cmd_cur & ChromeCmdlineformat(sYear, "sYear", schema_error)
				Cmd_cur = Cmd_cur & ChromeCmdlineformat(ipadd, "batchNumber", schema_error)
				Cmd_cur = Cmd_cur & ChromeCmdlineformat("ereturnSendWebDetailsTolocal", "Procname", schema_error)
				Cmd_cur = Cmd_cur & ChromeCmdlineformat(Trim(GetGlobalConstantValue("Price_Secondary_Webname", schema_error)), "Sec_webname", schema_error)
				Cmd_cur = Cmd_cur & ChromeCmdlineformat(Trim(GetGlobalConstantValue("Price_Primary_Webname", schema_error)), "prim_webname", schema_error)
				retval = webservice_dotnet(Cmd_cur, schema_error)
			End If
			
			EreturnUpload_RetVal = retval
		Catch ex As Exception
			
			schema_error = schema_error & Space(10) & "$%$ Proc: EreturnUpload_RetVal    Error :" & Err.Description & " $%$"
			
			Call msglog(Err.Description & Space(10) & "EreturnUpload_RetVal", False, True)
			
		End Try
		
	End Function
	
	''' <summary>
	''' Does nothing if CheckWebfeatureBlocked_new reports the feature blocked. The error file is
	''' read from data_folder_path, or from Temp_data_folder_path when that is set and differs.
	''' Temp_data_folder_path is cleared on both normal and error exit, so it applies to one call
	''' only. ReportWebDone is set only on the non-BigFirmLic path.
	''' </summary>
	Public Sub Tax_Error_ReportToWeb(Optional ByRef ReportWebDone As Boolean = False)
		On Error GoTo checkerror
		Dim temptaxestr As String
		Dim errfilepath As String
		Dim fso As New Scripting.FileSystemObject
		Dim FilePath As String
		Dim strtempString As String
		Dim actual_filepath As String
		Dim filenumber As Integer
		Dim openfilenumber As Integer
		Dim Blocked As Boolean
		Dim explicitmailsend As Boolean
		
		Const AvoidReporttoweb As String = "AVOID_REPORTTOWEB"
		Const Auto_SpecialNEW As String = "AUTO-SpecialNEW"
		
		Dim LogdateTime As String
		
		Blocked = False
		temptaxestr = ""
		If CheckWebfeatureBlocked_new(AvoidReporttoweb, Auto_SpecialNEW, Blocked, "") = False Then
			actual_filepath = data_folder_path
			If Trim(Temp_data_folder_path) <> "" Then
				If UCase(Trim(Temp_data_folder_path)) <> UCase(Trim(data_folder_path)) Then
					actual_filepath = Temp_data_folder_path
				End If
			End If
			
			If GST_Software = 1 Then
				FilePath = actual_filepath & "\OtherData\GST_ReportToWebTaxError.txt"
			Else
				FilePath = actual_filepath & "\OtherData\ReportToWebTaxError.txt"
			End If
			If fso.FileExists(FilePath) Then
				
				' BigFirmLic moves the existing ErrReport.log to OLDErrReport.log, deleting the
				' older backup first because Rename fails when the target exists.
				If BigFirmLic Then
					If fso.FileExists(CurUserAPPpath & "\ErrReport.log") Then
						If fso.FileExists(CurUserAPPpath & "\OLDErrReport.log") Then
							Call DeleteFileNew(CurUserAPPpath & "\OLDErrReport.log", "Tax_Error_ReportToWeb", "")
						End If
						Call RenameFile(CurUserAPPpath & "\ErrReport.log", CurUserAPPpath & "\OLDErrReport.log", "Tax_Error_ReportToWeb", 2)
					End If
				End If
				
				
				' openfilenumber tracks the open handle so the error handler can close it; each
				' line is kept with a CRLF.
				filenumber = FreeFile()
				FileOpen(filenumber, FilePath, OpenMode.Input, OpenAccess.Default, OpenShare.Shared)
				openfilenumber = filenumber
				If EOF(filenumber) = False Then
					Do While EOF(filenumber) = False
						
						LogdateTime = LineInput(filenumber)
						temptaxestr = temptaxestr & LogdateTime & vbCrLf
						
					Loop 
				End If
				
				FileClose(filenumber)
				openfilenumber = 0
				
				If Trim(temptaxestr) <> "" Then
					If BigFirmLic Then
						' Only the seventh argument differs, and it is True for BigFirmLic.
						Call SpecialErrorMsgLog(Trim(temptaxestr), "TAX Error Report to web", "DP=" & actual_filepath, Nothing, True, True, True, False, -1)
					Else
						Call SpecialErrorMsgLog(Trim(temptaxestr), "TAX Error Report to web", "DP=" & actual_filepath, Nothing, True, True, False, False, -1)
					End If
				End If
				
				
				errfilepath = CurUserAPPpath & "\ErrReport.log"
				If fso.FileExists(errfilepath) Then
					' Without BigFirmLic the tax file is deleted here, while BigFirmLic keeps it
					' for BigFirm_ReportToWeb.
					If BigFirmLic = 0 Then
						Call DeleteFileNew(FilePath, "Tax_Error_ReportToWeb", "")
					End If
					
					' The log handle held in SpecialLOGNUM is closed before the file size is read
					' and the file is sent.
					If SpecialLOGNUM <> 0 Then
						FileClose(SpecialLOGNUM)
						SpecialLOGNUM = 0
					End If
					
					If fso.GetFile(errfilepath).Size > 0 Then
						
						If BigFirmLic Then
							FilePathTaxErrorReporToweb(actual_filepath)
							Call BigFirm_ReportToWeb(FilePath, Blocked)
							
						Else
							frmAbout.ForSplErrReport = 1
							If Not IsFormLoaded("frmAbout", "") Then frmAbout.form_load_manual()
							frmAbout.imgicon_DblClick_Event(False)
							' Text holding both "UPLOADED_NO_ACK_ERROR" and "-NO_ERROR" (any case)
							' sends the report without attaching ErrReport.log.
							If InStr(1, temptaxestr, "UPLOADED_NO_ACK_ERROR", vbTextCompare) > 0 And InStr(1, temptaxestr, "-NO_ERROR", vbTextCompare) > 0 Then
								
								explicitmailsend = True
							End If
							If explicitmailsend Then
								FilePathTaxErrorReporToweb(actual_filepath)
								Call frmAbout.PrepareUserReport(True, True, True, False, 0, False, "Registration", "", False, True, "AUTO-Special", Blocked)
							Else
								' Otherwise any extra path is appended to the attachment list with
								' "|" as separator.
								strtempString = FilePathTaxErrorReporToweb(actual_filepath)
								If strtempString <> "" Then
									errfilepath = errfilepath & "|" & strtempString
								End If
								Call frmAbout.PrepareUserReport(True, True, True, False, 0, False, "Registration", errfilepath, False, False, "AUTO-Special", Blocked)
							End If
							
							' The flag is reset and frmAbout closed; Select runs first when its
							' handle has not been created.
							frmAbout.ForSplErrReport = 0
							If IsFormLoaded("frmAbout", "") Then
								If frmAbout.IsHandleCreated <> True Then
									frmAbout.Select()
								End If
								frmAbout.Close()
							End If
							ReportWebDone = True
						End If
					End If
				End If
			End If
		End If
		
		fso = Nothing
		
		Temp_data_folder_path = ""
		Exit Sub
' Closes the input file if it is still open, logs the error and clears the temporary folder path.
checkerror: 
		If openfilenumber <> 0 Then
			FileClose(openfilenumber)
		End If
		Call msglog(Err.Description & Space(10) & "Tax_Error_ReportToWeb", False, True)
		Temp_data_folder_path = ""
	End Sub
End Module
