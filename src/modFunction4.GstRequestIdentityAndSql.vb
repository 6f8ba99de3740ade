' Records the ids sent back for GST requests in grids and status stores, builds a SQL Server
' connection string from stored settings, and sets a default database file folder for a local
' server. SaveGST_ReqSent_Identity reads named values from a details string and branches on the
' request type. It writes the unique key and request id to the grid or status entry that type
' uses, then saves. GetSQLConstrFrmSettingValues reads either a caller's grid or
' frmmain.MsfgInter(0). Every routine here logs errors through msglog instead of raising them.
Option Strict Off
Option Explicit On
Imports ADODB
Partial Module modFunction4

    ''' <summary>
    ''' Values in details are read by name with getArgColVal. ReqType selects SAVE, OFFSET,
    ''' SUMMARY_DOWNLD (only when isSaveType is 10) or GET, and any other type changes nothing. GET
    ''' is tested in a separate If after the first chain.
    ''' </summary>
    Public Sub SaveGST_ReqSent_Identity(details As String, Optional ByRef SubwindowClk As Byte = 0, Optional ByRef EreturnStage As String = "", Optional ByRef isSaveType As Byte = 0, Optional Rowsltmp As Integer = -1, Optional ByRef DownloadedJsonFile_Path As String = "")
        On Error GoTo errfunc
        Dim tmpCaption As String
        Dim Formname As String
        Dim Reqtype As String
        Dim groupid As String
        Dim jsonfile As String
        Dim R1 As Integer
        Dim MainGrpNo As Integer
        Dim j As Integer
        Dim structfilterCnt As Byte
        Dim ArrDetails(25) As String
        Dim tmpDetails As String
        Dim gstRetPeriod As String
        Dim Reqid As String
        Dim ReqUnqKey As String

        ' The key and id are kept exactly as sent. The group, form and type values are trimmed and
        ' upper-cased, so the comparisons below ignore case.
        ReqUnqKey = getArgColVal("REQUNQKEY", details)
        Reqid = getArgColVal("ReqID", details)
        groupid = Trim(UCase(getArgColVal("GroupID", details)))
        Formname = Trim(UCase(getArgColVal("FormName", details)))
        Reqtype = Trim(UCase(getArgColVal("ReqType", details)))

        If Trim(UCase(Reqtype)) = "SAVE" Then

            ' DSC registration replies go into the special-string cell at row 8, column 3 of the
            ' main grid instead of the e-return status.
            If Trim(UCase(Reqid)) = "GST_REGISTER_DSC_API" Then
                frmmain.msfg1.TextMatrix(8, 3) = SetSpaceColSpecialStringValues(frmmain.msfg1.TextMatrix(8, 3), "DSCREQUNQKEY", ReqUnqKey, 0)
                frmmain.msfg1.TextMatrix(8, 3) = SetSpaceColSpecialStringValues(frmmain.msfg1.TextMatrix(8, 3), "DSCREQID", Reqid, 0)
            Else
                ' With no stage given, the values are written under the default stage. isSaveType
                ' 1 also clears the file lock identity on frmfbt's grid if that form is loaded, or
                ' otherwise on the group's sub-window grid.
                If Trim(EreturnStage) = "" Then
                    SetAndGetGST_EreturnStatus("W", Formname, "JSONREQUNQKEY", ReqUnqKey)
                    SetAndGetGST_EreturnStatus("W", Formname, "JSONREQID", Reqid)
                    If isSaveType = 1 Then
                        If modTB.IsFormLoaded("frmfbt") Then
                            UpdateAndRemoveFileLockIdentity(frmfbt.msfg1, Formname)
                        Else
                            Dim r As Integer
                            Dim tmpSelFile As Integer

                            ' CShort raises an error if the cell is not numeric, which jumps to
                            ' errfunc and skips GSTSave.
                            tmpSelFile = CShort(Trim(frmmain.msfg1.TextMatrix(7, 29)))
                            r = searchforindex(frmmain.msfg1, CStr(tmpSelFile), frmmain.msfg1.Rows - 1, 10)
                            ' Column 17 holds text such as "A+3", and the number after the first
                            ' "+" picks MSFGsw(3). With no "+", InStr gives 0, so Val reads the
                            ' whole text.
                            R1 = InStr(1, Trim(frmmain.msfg1.TextMatrix(r, 17)), "+")
                            MainGrpNo = Val(Mid(Trim(frmmain.msfg1.TextMatrix(r, 17)), R1 + 1))
                            UpdateAndRemoveFileLockIdentity(frmmain.MSFGsw(MainGrpNo), Formname)
                        End If
                    End If
                Else
                    ' Any other non-empty stage writes nothing here, but the save below still
                    ' runs.
                    If UCase(Trim(EreturnStage)) = "AFTER_SAVE" Then
                        SetAndGetGST_EreturnStatus("W", Formname, "JSONREQUNQKEY", ReqUnqKey, , "AFTER_SAVE")
                        SetAndGetGST_EreturnStatus("W", Formname, "JSONREQID", Reqid, , "AFTER_SAVE")
                    End If
                End If
            End If
            ' Every SAVE request ends with GSTSave and then resets the file edit flags.
            GSTSave()
            setflags_forfile_edit(False)
        ElseIf Trim(UCase(Reqtype)) = "OFFSET" Then
            j = 2
            ' OFFSET stores its values under OFFSET-prefixed names at stage AFTER_SAVE and saves,
            ' but does not reset the edit flags.
            SetAndGetGST_EreturnStatus("W", Formname, "OFFSETJSONREQUNQKEY", ReqUnqKey, , "AFTER_SAVE")
            SetAndGetGST_EreturnStatus("W", Formname, "OFFSETJSONREQID", Reqid, , "AFTER_SAVE")
            GSTSave()
        ElseIf Trim(UCase(Reqtype)) = "SUMMARY_DOWNLD" And isSaveType = 10 Then
            gstRetPeriod = Get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GetGSTCurMonth"))
            ' For example, key "K1" and id "R2" give "K1_R2.json".
            jsonfile = ReqUnqKey & "_" & Reqid & ".json"
            ' When cell (7,24) reads GSTIN, the group folder is txtname(11) with spaces removed.
            ' Otherwise txtname(12) is used unchanged.
            If UCase(Trim(frmmain.msfg1.TextMatrix(7, 24))) = "GSTIN" Then
                groupid = Replace$(frmmain.txtname(11).Text, " ", "")
            Else
                groupid = frmmain.txtname(12).Text
            End If
            ' The layout is data folder\E-returns\txtname(2)\downloaded\group\period\form\file.
            DownloadedJsonFile_Path = GSTdata_folder_path & "\" & "E-returns" & "\" & frmmain.txtname(2).Text & "\" & "downloaded" & "\" & groupid & "\" & gstRetPeriod & "\" & Formname & "\" & jsonfile
        End If
        If Trim(UCase(Reqtype)) = "GET" Then
            If SubwindowClk = 1 Then
                ' If the PARENTGRPID of the selected sub row contains GSTR3BCASH, the index from
                ' return_part_value picks which part becomes the group. Otherwise structfilterCnt
                ' is still 0 when the part is read.
                If InStr(1, getSpaceColSpecialStringValues(frmfbt.msfg1.TextMatrix(rowselsub, 27), "PARENTGRPID", 3), "GSTR3BCASH") > 0 Then
                    structfilterCnt = return_part_value(getSpaceColSpecialStringValues(readwrite_GSTcomp("R", rowselsub, 27), "PARENTGRPID", 3), "GSTR3BCASH")
                    groupid = getSpaceColSpecialStringValues(readwrite_GSTcomp("R", rowselsub, 27), "PARENTGRPID", structfilterCnt)
                Else
                    groupid = getSpaceColSpecialStringValues(readwrite_GSTcomp("R", rowselsub, 27), "PARENTGRPID", structfilterCnt)
                End If
                readwrite_GSTcomp("W", rowselsub, 35, "GETUNQKEY", ReqUnqKey, , , , groupid)

            ElseIf SubwindowClk = 2 Then
                ' The token key goes to Rowsltmp when the caller passes it, and to rowselsub
                ' otherwise. The group id comes from details.
                If Rowsltmp <> -1 Then
                    readwrite_GSTcomp("W", Rowsltmp, 35, "TOKENUNQ", ReqUnqKey, , , , groupid)
                Else
                    readwrite_GSTcomp("W", rowselsub, 35, "TOKENUNQ", ReqUnqKey, , , , groupid)
                End If
            Else
                ' Otherwise the current frmfbt row is used, and "SPL" is stripped from the group,
                ' e.g. "GSTR1SPL" becomes "GSTR1".
                j = frmfbt.msfg1.Row
                If InStr(1, groupid, "SPL", vbTextCompare) > 0 Then
                    groupid = Replace(groupid, "SPL", "", , , vbTextCompare)
                End If
                tmpCaption = getSpaceColSpecialStringValues(frmfbt.msfg1.TextMatrix(frmfbt.msfg1.Row, 27), "JSONGRPID", 3)
                ' The part index is the position of the form name within the row's JSONGRPID
                ' value.
                structfilterCnt = return_part_value(tmpCaption, Formname)
                ' GSTR3B, GSTR3BCASH, GSTR9 and GSTR9C keep GETUNQKEY in grid column 35. Other
                ' groups store it in the e-return status for that row and part.
                If (UCase(groupid) = "GSTR3B" OrElse UCase(groupid) = "GSTR3BCASH") OrElse (UCase(groupid) = "GSTR9" OrElse UCase(groupid) = "GSTR9C") Then
                    readwrite_GSTcomp("W", j, 35, "GETUNQKEY", ReqUnqKey, , , , groupid)
                Else
                    SetAndGetGST_EreturnStatus("W", groupid, "GETUNQKEY", ReqUnqKey, j, "AFTER_SAVE", , structfilterCnt)
                End If
                ' Later rows get the same key when their PARENTGRPID, split on "/", has groupid as
                ' a whole segment. Wrapping both sides in "/" stops "GSTR1" from matching
                ' "GSTR1A".
                For r1 = j + 1 To frmfbt.msfg1.Rows - 1
                    tmpCaption = getSpaceColSpecialStringValues(frmfbt.msfg1.TextMatrix(r1, 27), "PARENTGRPID", 3)
                    If InStr(1, "/" & tmpCaption & "/", "/" & Trim(groupid) & "/", vbTextCompare) > 0 Then
                        structfilterCnt = return_part_value(tmpCaption, groupid)
                        ' A row only shares the key if its JSONSPL part matches the selected row's
                        ' part at the index recomputed for that row.
                        tmpDetails = Trim(getSpaceColSpecialStringValues(readwrite_GSTcomp("R", r1, 27), "JSONSPL", structfilterCnt))
                        If tmpDetails = Trim(getSpaceColSpecialStringValues(readwrite_GSTcomp("R", j, 27), "JSONSPL", structfilterCnt)) Then
                            If (UCase(groupid) = "GSTR3B" OrElse UCase(groupid) = "GSTR3BCASH") OrElse (UCase(groupid) = "GSTR9" OrElse UCase(groupid) = "GSTR9C") Then
                                readwrite_GSTcomp("W", r1, 35, "GETUNQKEY", ReqUnqKey, , , , groupid)
                            Else
                                SetAndGetGST_EreturnStatus("W", groupid, "GETUNQKEY", ReqUnqKey, r1, "AFTER_SAVE", , structfilterCnt)
                            End If
                        End If
                    End If
                Next
            End If
            GSTSave()
            setflags_forfile_edit(False)
        End If

        Exit Sub
errfunc:
        ' Logging includes the procedure name, and any steps after the failure, including GSTSave,
        ' are skipped.
        msglog(Err.Description & Space(10) & "SaveGST_ReqSent_Identity", False, True)
    End Sub
    ''' <summary>
    ''' Returns "" when the authentication setting is empty or an error occurs. A dbname passed by
    ''' the caller takes precedence over the stored one.
    ''' </summary>
    Public Function GetSQLConstrFrmSettingValues(Optional dbname As String = "", Optional ByRef GetOldVal As Boolean = False, Optional msfgtemp As AxwingridCAERPV1.Axwingrid = Nothing, Optional IsStatic As Boolean = False) As String
        On Error GoTo ErrFunc

        Dim AuthType As String
        Dim mPortnum As String
        Dim Servername As String
        Dim Uname As String
        Dim Password As String

        GetSQLConstrFrmSettingValues = ""
        Uname = ""
        Password = ""
        If GetOldVal = True Then
            AuthType = Trim(GetCurSetting(msfgtemp, "AUTHENTICATION_OPT", 0, False, "", True))
            mPortnum = Trim(GetCurSetting(msfgtemp, "PORTNUM", 0, False, "", True))
            ' A non-empty port is appended after a comma, e.g. "SRV\SQLEXPRESS" with "1433" gives
            ' "SRV\SQLEXPRESS,1433".
            If Trim(mPortnum) <> "" Then Servername = Trim(GetCurSetting(msfgtemp, "SVRNAME", 0, False, "", True)) & "," & mPortnum Else Servername = Trim(GetCurSetting(msfgtemp, "SVRNAME", 0, False, "", True))
            If IsStatic = False Then
                If Trim(dbname) = "" Then dbname = Trim(GetCurSetting(msfgtemp, GST_dorlavan_Variables("SQL_DBNAME"), 0, False, "", False))
            Else
                ' Static databases map the stored name through return_staticmis_database_name. The
                ' current-settings path below passes "" instead.
                If Trim(dbname) = "" Then dbname = return_staticmis_database_name(Trim(GetCurSetting(msfgtemp, GST_dorlavan_Variables("SQL_DBNAME"), 0, False, "", False)))
            End If
            ' User name and password are read only for "SQL". Any other non-empty type leads to
            ' integrated security.
            If UCase(Trim(AuthType)) = "SQL" Then
                Uname = Trim(GetCurSetting(msfgtemp, "UNAME", 0, False, "", True))
                Password = Trim(GetCurSetting(msfgtemp, "PASSWORD", 0, False, "", True))
            End If
        Else
            AuthType = Trim(GetCurSetting(frmmain.MsfgInter(0), "AUTHENTICATION_OPT", 0, False, "", False))
            mPortnum = Trim(GetCurSetting(frmmain.MsfgInter(0), "PORTNUM", 0, False, "", False))
            If Trim(mPortnum) <> "" Then Servername = Trim(GetCurSetting(frmmain.MsfgInter(0), "SVRNAME", 0, False, "", False)) & "," & mPortnum Else Servername = Trim(GetCurSetting(frmmain.MsfgInter(0), "SVRNAME", 0, False, "", False))
            If IsStatic = False Then
                If Trim(dbname) = "" Then dbname = Trim(GetCurSetting(frmmain.MsfgInter(0), GST_dorlavan_Variables("SQL_DBNAME"), 0, False, "", False))
            Else
                If Trim(dbname) = "" Then dbname = return_staticmis_database_name("")
            End If
            If UCase(Trim(AuthType)) = "SQL" Then
                Uname = Trim(GetCurSetting(frmmain.MsfgInter(0), "UNAME", 0, False, "", False))
                Password = Trim(GetCurSetting(frmmain.MsfgInter(0), "PASSWORD", 0, False, "", False))
            End If
        End If
        If Trim(AuthType) <> "" Then
            If UCase(Trim(AuthType)) = "SQL" Then
                ' SQL authentication uses the ODBC SQL Server driver with uid and pwd. Other types
                ' use SQLOLEDB with SSPI.
                GetSQLConstrFrmSettingValues = "driver={SQL Server};server=" & Servername & ";uid=" & Uname & ";pwd=" & Password & ";Initial Catalog=" & dbname & ";"
            Else
                GetSQLConstrFrmSettingValues = "Provider=SQLOLEDB.1;Integrated Security=SSPI;Persist Security Info=False;Initial Catalog=" & dbname & ";server=" & Servername & ";"
            End If
        End If
        Exit Function
ErrFunc:
        msglog(Err.Description & Space(10) & "GetSQLConstrFrmSettingValues", False, True)
    End Function
    ''' <summary>
    ''' Returns True only when the server's machine name equals pcname and the data folder resolves
    ''' to a local path. Otherwise the ByRef paths stay unchanged.
    ''' </summary>
    Public Function SetDefaultmdfPath(ByRef DBMdfPath As String, ByRef DBLdfPath As String, Servernamestr As String) As Boolean
        On Error GoTo ErrAddr
        Dim datafoldpath As String
        Dim fs As New Scripting.FileSystemObject
        Dim tmpsrv As String
        SetDefaultmdfPath = False
        ' Keeps the machine part of "machine\instance", e.g. "PC1\SQLEXPRESS" gives "PC1"; a name
        ' with no backslash is kept whole.
        tmpsrv = Split(Servernamestr, "\")(0)
        ' A network data folder is mapped to its local path, and the function returns False if
        ' none is found.
        If isNetworkfold(data_folder_path) <> "" Then
            datafoldpath = GetLocalPath(data_folder_path)
            If datafoldpath = "" Then Exit Function
        Else
            datafoldpath = data_folder_path
        End If
        '''''If the server name is same as current systemname
        If UCase(Trim(tmpsrv)) <> UCase(Trim(pcname)) Then Exit Function
        ' Keeps the data folder up to "Tax Data" and appends "sqldb", e.g. "D:\App\Tax Data\x"
        ' gives "D:\App\sqldb". If "Tax Data" is absent, Mid gets length -1, which raises an error
        ' and returns False.
        DBMdfPath = Mid(datafoldpath, 1, InStr(1, datafoldpath, "Tax Data", vbTextCompare) - 1) & "sqldb"
        ' Data and log files share one folder.
        DBLdfPath = DBMdfPath
        If Not fs.FolderExists(DBMdfPath) Then CreateFolderRecursive(DBMdfPath)
        ' Passes the folder to GetCurSetting under SQL_MDF and SQL_LDF with write arguments, so
        ' later reads find it.
        GetCurSetting(frmmain.MsfgInter(0), "SQL_MDF", 1, True, DBMdfPath)
        GetCurSetting(frmmain.MsfgInter(0), "SQL_LDF", 1, True, DBLdfPath)
        SetDefaultmdfPath = True
        fs = Nothing
        Exit Function
ErrAddr:
        fs = Nothing
        SetDefaultmdfPath = False
        msglog(Err.Description & Space(10) & "SetDefaultmdfPath", False, True)
    End Function
End Module
