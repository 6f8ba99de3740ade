' Records who touched the current file in fixed cells of frmmain.msfg1, exports a grid of files
' that were not updated to ITR MIS into a new workbook, copies MIS and e-filing tables from one
' database into another, and checks a server's version number. The routines share no state with
' each other; UpdateFileModifiedBy reads and writes row 5 and row 7 cells of msfg1 directly. Each
' routine catches its own errors, logs them through msglog with the routine's name, and returns
' normally, so callers must check return values rather than expect exceptions.
Option Strict Off
Option Explicit On

Imports ADODB
Imports Microsoft.VisualBasic.Compatibility
Partial Module modFunction4

	''' <summary>
	''' Builds the user identity, then, when avoid is 0, decides whether the file counts as new and
	''' keeps two rolling history cells. The all-users cell (7,14) is updated whatever avoid is.
	''' </summary>
	Public Sub UpdateFileModifiedBy(ByVal sCurFilType As String, ByVal avoid As Byte)
		On Error GoTo lerror
		
        Dim slastModifiedBy As String
		Dim sFlag As Byte
		Dim sTodayDateShort As String
		Dim msNewStr As String
		
		' Format yields dashes and Replace turns them into slashes, giving dd/mmm/yyyy, which is
		' the form stored in the dated history.
		sTodayDateShort = Replace(VB6.Format(Now, "dd-mmm-yyyy"), "-", "/")
        Dim difstr, ms, r As String
		' If the DOMAIN_USER setting is YES, only the login name is used; otherwise the PC name is
		' prefixed, as in "PC1-ann".
		If UCase(Trim(ModProcessFormula.GetCurSetting(frmmain.MsfgInter(0), "DOMAIN_USER", 0, False, "", False))) = "YES" Then
			ms = Trim(Get_PC_UserName)
		Else
            ms = Trim(modTB.pcname) + "-" + Trim(Get_PC_UserName)
		End If
		If avoid = 0 Then
			r = frmmain.msfg1.TextMatrix(5, 1)
			difstr = frmmain.msfg1.TextMatrix(5, 2)
			' Takes the text after the last comma of cell (5,1). InStrRev returns 0 when there is
			' no comma, so the whole string is used; for "Original, Revised" it gives "REVISED".
			msNewStr = Trim(UCase(Mid(r, InStrRev(r, ",") + 1)))
			' sFlag becomes 3 only when the current file type is one of the listed amended types
			' and differs from that last token; otherwise it becomes 1 when both row 5 cells are
			' empty, and stays 0 in every other case.
			If UCase(Trim(sCurFilType)) <> msNewStr And (UCase(Trim(sCurFilType)) = "REVISED" Or UCase(Trim(sCurFilType)) = "RECTIFIED" Or UCase(Trim(sCurFilType)) = "DEFECTIVE" Or UCase(Trim(sCurFilType)) = "REVISED_RECTIFIED" Or UCase(Trim(sCurFilType)) = "REVISED_DEFECTIVE" Or UCase(Trim(sCurFilType)) = "UPDATED RETURN") Then
				sFlag = 3
			ElseIf r = "" And difstr = "" Then 
				sFlag = 1
			End If
			slastModifiedBy = frmmain.msfg1.TextMatrix(7, 13)
			msNewStr = frmmain.msfg1.TextMatrix(7, 34)
			' A new or newly amended file gets the current user as creator (7,12) and as the sole
			' last modifier (7,13).
			If sFlag = 1 Or sFlag = 3 Then  'new file
				frmmain.msfg1.TextMatrix(7, 12) = ms
				frmmain.msfg1.TextMatrix(7, 13) = ms
			ElseIf Trim(slastModifiedBy) = "" Then 
				frmmain.msfg1.TextMatrix(7, 13) = ms
			ElseIf Trim(slastModifiedBy) <> "" Then 
				' Only the final ";" entry is compared, so repeated saves by the same user add
				' nothing, while alternating users are each appended.
				If UCase(Trim(Mid(slastModifiedBy, InStrRev(slastModifiedBy, ";", Len(slastModifiedBy)) + 1))) <> UCase(ms) Then
					slastModifiedBy = slastModifiedBy & "; " & ms
					' Counts semicolons to count entries; above 4 semicolons the oldest entry is
					' dropped. For example, "a; b; c; d; e" plus f has 5 semicolons and becomes
					' "b; c; d; e; f", so at most five names are kept.
					If (Len(Trim(slastModifiedBy)) - Len(Replace(Trim(slastModifiedBy), ";", ""))) > 4 Then
						slastModifiedBy = Trim(Mid(slastModifiedBy, InStr(1, slastModifiedBy, ";") + 1))
					End If
				End If
				frmmain.msfg1.TextMatrix(7, 13) = slastModifiedBy
			End If
			
			If Trim(msNewStr) = "" Then
				frmmain.msfg1.TextMatrix(7, 34) = ms & "$D$" & sTodayDateShort
			ElseIf Trim(msNewStr) <> "" Then 
				' Entries are user$D$date, so a new entry is added only when the user or the day
				' changes.
				If UCase(Trim(Mid(msNewStr, InStrRev(msNewStr, ";", Len(msNewStr)) + 1))) <> UCase(Trim(ms & "$D$" & sTodayDateShort)) Then
                    msNewStr = msNewStr & ";" & ms & "$D$" & sTodayDateShort
					' At 20 semicolons (21 entries) the first entry is cut, which keeps the dated
					' history at 20 entries.
					If Len(Trim(msNewStr)) - Len(Replace(Trim(msNewStr), ";", "")) >= 20 Then
						msNewStr = Trim(Mid(msNewStr, InStr(1, msNewStr, ";") + 1))
					End If
					frmmain.msfg1.TextMatrix(7, 34) = msNewStr
				End If
			End If
		End If
		
		
		' Cell (7,14) lists every distinct user and has no length cap.
		slastModifiedBy = frmmain.msfg1.TextMatrix(7, 14)
		If Trim(slastModifiedBy) = "" Then
			frmmain.msfg1.TextMatrix(7, 14) = ms
			
		ElseIf Trim(slastModifiedBy) <> "" And InStr(1, "; " & slastModifiedBy & "; ", "; " & ms & "; ", CompareMethod.Text) = 0 Then 
            slastModifiedBy = slastModifiedBy & "; " & ms
			frmmain.msfg1.TextMatrix(7, 14) = slastModifiedBy
		End If
		
		Exit Sub
' Cells written before the error keep their new values.
lerror: 
		Call msglog(Err.Description & Space(10) & "UpdateFileModifiedBy", False, True)
	End Sub
	
	
    ''' <summary>
    ''' Writes a title in row 1, the grid's header row in row 2 and its data rows from row 3. The
    ''' workbook is shown only when there was at least one data row; otherwise it is closed without
    ''' saving.
    ''' </summary>
    Public Sub exporttoxl_ITRMIS(ByRef msfg_Del As AxwingridCAERPV1.Axwingrid)
        On Error GoTo lerror
 
        Dim xlapp As Object
        Dim xlwbknew As Object

        Dim rid As Integer
        Dim k, startrid As Integer
        Dim cid As Integer
        Dim sagree As Boolean

        Dim DesttSht As Object
        DesttSht = Nothing
        Call CreateExcelappObject(xlapp)

        xlapp.Workbooks.add()

        xlwbknew = xlapp.Workbooks(1)

        ' Adding two sheets to a one-sheet workbook gives three, although only the first sheet is
        ' filled.
        If xlapp.Worksheets.count = 1 Then
            xlapp.Worksheets.add(count:=2) 'after , before are Microsoft Office Excel Objects
        End If

        k = 1

        startrid = 3
        If msfg_Del.Rows > 1 Then
            DesttSht = xlwbknew.Worksheets(k)
            DesttSht.Name = "Files Not updated"

            DesttSht.Cells(1, 1).value = "Files not updated to ITR MIS"
            DesttSht.Cells(1, 1).Font.Bold = True
            DesttSht.Cells(1, 1).Font.Size = 15
            For cid = 1 To msfg_Del.Cols
                ' Grid columns start at 0 while sheet cells start at 1, hence cid - 1.
                DesttSht.Cells(2, cid).value = msfg_Del.TextMatrix(0, cid - 1)
                DesttSht.Cells(2, cid).Font.Bold = True
            Next
            For rid = 1 To msfg_Del.Rows - 1

                For cid = 1 To msfg_Del.Cols

                    DesttSht.Cells(startrid, cid).value = msfg_Del.TextMatrix(rid, cid - 1)

                Next cid
                startrid = startrid + 1

                sagree = True
            Next
        End If

        ' sagree is set inside the row loop, so it is True only when a data row was copied and
        ' DesttSht was assigned.
        If sagree = True Then

            Call MsgWelrezo("980", "MIS", "ITR MIS", "")

            DesttSht.Cells.WrapText = False

            xlapp.Application.Visible = True
        Else

            Call ExcelWorkBookClose(xlwbknew, False)

        End If
        DesttSht = Nothing

        xlwbknew = Nothing

        xlapp = Nothing

        Exit Sub
lerror: 

        Call msglog(Err.Description & Space(10) & "exporttoxl_ITRMIS", False, True)
    End Sub

	''' <summary>
	''' Lists the source tables, chooses the key column list (vals) for each table family, creates
	''' missing e-filing tables in the destination, then merges each table with MergeTwoMdbTable.
	''' The first failed merge stops the loop and makes the result False.
	''' </summary>
	Public Function MISDataUpdate_FromDifferentDB(ByVal SourceDBMSTYPE As Byte, ByVal DestDBMSTYPE As Byte, ByVal ConSrc As ADODB.Connection, ByVal ConDest As ADODB.Connection, ByVal SrcPath As String, ByVal destpath As String) As Boolean
		On Error GoTo err_chk
		
		Dim vals As String
		Dim OkCopyTable As Boolean
		Dim res As Boolean
		Dim j As String
		Dim OkFlgForEfiling As Boolean
		Dim tableMISAssYrFromDes As Byte
		
		Dim rs As ADODB.Recordset
		rs = New ADODB.Recordset
		
		MISDataUpdate_FromDifferentDB = True
		' Type 2 lists tables through the provider schema and type 1 through INFORMATION_SCHEMA.
		' For any other type rs is never opened, and the EOF test at the loop start raises an
		' error that is handled as a failure.
		If SourceDBMSTYPE = 2 Then
			rs = ConSrc.OpenSchema(ADODB.SchemaEnum.adSchemaTables)
		ElseIf SourceDBMSTYPE = 1 Then 
			rs.Open("SELECT * FROM INFORMATION_SCHEMA.TABLES", ConSrc, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
			
		End If
		
		' The destination type is mapped to the flag CheckTableExist takes: 2 gives 0 and 1 gives
		' 1.
		If DestDBMSTYPE = 2 Then
			tableMISAssYrFromDes = 0
		ElseIf DestDBMSTYPE = 1 Then 
			tableMISAssYrFromDes = 1
		End If

        Dim tname As String
		While Not rs.EOF
			
			OkCopyTable = True
			tname = rs.Fields("Table_Name").Value
			' Tables starting with MSYS and the two named tables are skipped silently.
			If (UCase(Mid(tname, 1, 4)) <> "MSYS") And (UCase(tname) <> UCase("Paste Errors")) And (UCase(tname) <> UCase("MIS_Duplicate")) Then
				vals = "" ''wrong value pass for AssesseeListupdateNotNullOrFilled
				OkFlgForEfiling = False
				
				' MIS tables are merged on AssesseeKey; MISUPDATIONLOG and MISC_DATA are excluded
				' even though they share the prefix.
				If UCase(Mid(Trim(tname), 1, 3)) = "MIS" And UCase(Trim(tname)) <> "MISUPDATIONLOG" And UCase(tname) <> "MISC_DATA" Then
					vals = "AssesseeKey"
					If DestDBMSTYPE = 2 Then
						'''26 apr 2014 start for not updating legal section mis
						If Val(Mid("2024-2025", 1, 4)) >= 2023 Then
							OkFlgForEfiling = True
						Else
							j = Mid(tname, 4)
							If j <> "34" Then
								OkFlgForEfiling = True
							End If
						End If
						'''26 apr 2014 end
					ElseIf DestDBMSTYPE = 1 Then 
						OkFlgForEfiling = True
					End If
				Else
					If UCase(Mid(Trim(tname), 1, 7)) = "EFILING" Then
						'11 jan 2018 start merge all efiling tables
						j = Mid(tname, 8)
                        ' A bare EFILING table with no suffix is not copied.
                        If Trim(j) = "" Then
                            OkCopyTable = False
                        Else
                            If GST_Software = 1 Then
                                vals = GetGlobalConstantValue("EFILINGGST", "")
                            Else
                                vals = GetGlobalConstantValue("EFILING", "")
                            End If

                        End If
						'11 jan 2018 end merge all efiling tables
                    ElseIf UCase(Trim(tname)) = "STATIC_MIS" Then

                        vals = GetGlobalConstantValue("STATIC_MIS", "")

					ElseIf UCase(Trim(tname)) = UCase("LoginDetails") Then 
                        vals = GetGlobalConstantValue("LOGINDETAILS", "")

					ElseIf UCase(Mid(Trim(tname), 1, 14)) = "OTHERS_EFILING" Then 
						'12 jan 2018 start merge all efiling tables
						j = Mid(tname, 15)
						If Trim(j) <> "" Then
							' The first two suffix characters become a "20" year prefix, which is
							' put into the formula text in place of the GETVALF call.
							' get_result_from_formula then evaluates the formula against msfg1 to
							' give the key list.
							j = "20" & Mid(j, 1, 2)
                            j = Replace("[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]<2014)?AssesseePAN|FormName:AssesseePAN|FormName|File_type]", "[GETVALF(@0.01.00.00.00.00IN3)]", j)

                            vals = Trim(get_result_from_formula(frmmain.msfg1, j))
						Else
							OkCopyTable = False

						End If

						'12 jan 2018 end merge all efiling tables

					Else
						' Tables outside these families are never copied.
						OkCopyTable = False
					End If
				End If
				If OkCopyTable Then
					
					' When a table is missing in the destination, only the two e-filing families
					' are created; any other missing table is skipped.
					If CheckTableExist(ConDest, tname, tableMISAssYrFromDes) = False Then
						If UCase(Mid(Trim(tname), 1, 7)) = "EFILING" Then
							j = Mid(tname, 8)
							' The suffix is split after two characters and each part gets "20", so
							' "XXYY" becomes "20XX-20YY".
							j = "20" & Mid(j, 1, 2) & "-" & "20" & Mid(j, 3)
                            createFilesForEfilingProcessingStatusCheck(destpath, "efiling", "", j)
							'15 Apr 2013 start for removing database has been updated with another recordset present
							ConDest.Close()
							ConDest.Open()
							'15 Apr 2013 end
						ElseIf UCase(Mid(Trim(tname), 1, 14)) = "OTHERS_EFILING" Then 
                            
                            j = Mid(tname, 15)
                            If Trim(j) <> "" Then
                                j = "20" & Mid(j, 1, 2) & "-" & "20" & Mid(j, 3)
                                createFilesForEfilingProcessingStatusCheck(destpath, "Othersefiling", "", j)
                                '15 Apr 2013 start for removing database has been updated with another recordset present
                                ConDest.Close()
                                ConDest.Open()
                                '15 Apr 2013 end
                            Else
                                OkCopyTable = False
                            End If
                        Else
                            OkCopyTable = False
                        End If
					End If
				End If
                If OkCopyTable Then
                    ' A False result leaves the function False and the remaining tables are not
                    ' processed.
                    res = MergeTwoMdbTable(ConSrc, ConDest, SrcPath, destpath, tname, tname, SourceDBMSTYPE, DestDBMSTYPE, vals, "SKIP", True, Nothing, -1, OkFlgForEfiling)

                    If res = False Then
                        MISDataUpdate_FromDifferentDB = False
						Exit While
					End If
				End If
			End If
			rs.MoveNext()
		End While
		
		' The State check avoids closing a recordset that is already closed.
		If rs.State = ADODB.ObjectStateEnum.adStateOpen Then rs.Close()
		
		rs = Nothing
		
		Exit Function
err_chk: 
		' Any error also reports failure, and rs is closed through the shared helper.
		MISDataUpdate_FromDifferentDB = False
		Call msglog(Err.Description & Space(10) & "MISDataUpdate_FromDifferentDB", False, True)
		close_recordsetcommon(rs, 0, 0, True)
	End Function
	
	''' <summary>
	''' Returns True when the major version is at least 10, and False on a lower version or an
	''' error.
	''' </summary>
	Function CheckSQLServerVersion(ByVal ConMasterdb As ADODB.Connection) As Boolean
		On Error GoTo err_chk
		
        Dim VersionSqlserver As String

		CheckSQLServerVersion = False
		
		Dim rs As ADODB.Recordset
		rs = New ADODB.Recordset
		rs = New ADODB.Recordset
		
        VersionSqlserver = ("select SERVERPROPERTY('productversion')")
		rs.Open(VersionSqlserver, ConMasterdb, ADODB.CursorTypeEnum.adOpenUnspecified, ADODB.LockTypeEnum.adLockUnspecified)
		
		' Val reads only the leading number, so "11.0.2100.60" gives 11 and "9.0.4035.00" gives 9.
		VersionSqlserver = rs.Fields(0).Value
		If Val(VersionSqlserver) >= CDbl("10.0") Then
			CheckSQLServerVersion = True
		End If
		'10.50.1617.0       Sql Server 2008 Rs
		'10.0.5500.0        Sql Server 2008
		'10.0.1600.22       Sql Server 2008 Express
		'9.0.4035.00        Sql Server 2005
		'8.00.2039          Sql Server 2000
		'7.00.1063          Sql Server 7.0
		'6.50.201           Sql Server 6.5
		
		
		rs.Close()
		
		rs = Nothing

		Exit Function
err_chk: 
		Call msglog(Err.Description & Space(10) & "CheckSQLServerVersion", False, True)
		close_recordsetcommon(rs, 0, 0, True)
	End Function
End Module
