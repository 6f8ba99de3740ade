' Reports the outcome of a pending DSC registration by reading its downloaded JSON response file,
' then clears the stored request keys and moves the file. The keys are kept in a packed string in
' grid cell (8,3). The file path is built from the data folder, text field 2, a GSTIN-dependent
' name and the current period. With no stored key, it calls GST_Getrequest and, if that returns
' True, reruns itself once.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Partial Module modFunction4
	
	
	
    Public Sub GSTregDSC(Optional ByRef tryCount As Byte = 0)
		On Error GoTo ferror
				
        Dim FSO As Scripting.FileSystemObject
		FSO = New Scripting.FileSystemObject
		
        Dim filePath As String
		Dim JsonData1, JsonData2, Filename, Msg As String
		Dim Success As Boolean
		Dim curr_gstperiod, gstatus As String
		
		Dim ReqUnqKey As String
		' Both keys come from the same cell string and are blanked at 58-59 once a response is
		' handled, so the next call takes the empty-key branch.
		ReqUnqKey = Trim(getSpaceColSpecialStringValues(frmmain.msfg1.TextMatrix(8, 3), "DSCREQUNQKEY", 0))
        Dim ReqId As String = Trim(getSpaceColSpecialStringValues(frmmain.msfg1.TextMatrix(8, 3), "DSCREQID", 0))
		curr_gstperiod = get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GetGSTCurMonth", ""))
		' For example, key "K1" and id "R9" give "K1_R9.json".
		Filename = ReqUnqKey & "_" & ReqId & ".json"
		Dim GSTIName As String
		' When cell (7,24) reads GSTIN, text field 11 is used with every space removed, so "07 AB"
		' becomes "07AB".
		If UCase(Trim(frmmain.msfg1.TextMatrix(7, 24))) = "GSTIN" Then
			GSTIName = Replace(frmmain.txtname(11).Text, " ", "")
		Else
			GSTIName = frmmain.txtname(xlFilterNoFill).Text
		End If
		
		filePath = GSTdata_folder_path & "\E-returns\" & frmmain.txtname(2).Text & "\downloaded\" & GSTIName & "\" & curr_gstperiod & "\GSTR1\" & Filename
		
		If Not Trim(ReqUnqKey) = "" Then
			
			
			If FSO.FileExists(filePath) = False Then
                GSTEreturnLog("", ReqId, "'Json_Downloadfile' Doesnot exists", "regDSC", "-")
			End If
			
			
			If FSO.FileExists(filePath) Then
                GSTEreturnLog("", ReqId, "'Json_Downloadfile' file exists", "regDSC", "-")

                JsonData1 = ReadJsonFile_TagValue(filePath, """message"":", False, False, False)
                JsonData2 = ReadJsonFile_TagValue(filePath, """errors"":", False, False, False)
                gstatus = ReadJsonFile_TagValue(filePath, """status"":", False, False, False)
				
                ' Any status other than SUCCESS, including an empty one, is reported as a failure;
                ' message and errors are appended only when errors is non-empty.
                If UCase(Trim(gstatus)) = "SUCCESS" Then
                    Msg = "DSC registration status: SUCCESS"
                Else
                    Msg = "DSC registration status: " & gstatus & vbCrLf
                    If Not Trim(JsonData2) = "" Then Msg = Msg & JsonData1 & " (" & JsonData2 & ")" & vbCrLf
                    Msg = Msg & "Please try again to register DSC. If problem persists, please contact Welrezo Customer Care."
                End If
                MsgBoxvb6(Msg, vbOKOnly, ProductTitle)
				' Clearing the keys before moving the file keeps the same response from being
				' reported twice.
				frmmain.msfg1.TextMatrix(8, 3) = SetSpaceColSpecialStringValues(frmmain.msfg1.TextMatrix(8, 3), "DSCREQUNQKEY", "", 0)
				frmmain.msfg1.TextMatrix(8, 3) = SetSpaceColSpecialStringValues(frmmain.msfg1.TextMatrix(8, 3), "DSCREQID", "", 0)
                setflags_forfile_edit(False)
                MoveToImportedFldr(filePath, False, False)
            Else
                ' The keys stay set, so a later call can check for the file again.
                MsgWelrezo("1654", "", "", "")
                GSTEreturnLog("", ReqId, "DSC reg Response pending from GSTN", "regDSC", "-")
            End If
        Else
            GSTEreturnLog("", ReqId, "ReqUnqkey is empty", "regDSC", "-")
            If tryCount = 0 Then
                ' tryCount goes from 0 to 1 on the rerun, so a missing key leads to at most one
                ' new request and one repeat check.
                If GST_Getrequest("", 0, 7, "", "", "", "", "", -1, "", 0, 0) Then GSTregDSC(CByte(tryCount + 1))
            End If
			
		End If
		
		FSO = Nothing
		Exit Sub
		
FError: 
		' Errors are only logged here, and FSO is not released on this path.
		msglog(Err.Description & Space(10) & "GSTregDSC", False, True)
	End Sub
	
End Module
