' Moves the static_MIS and LoginDetails tables into one static MIS store and prepares that store,
' for SQL Server when bit 1 of DatabaseType is set and for Access .mdb files otherwise.
' Create_Tables_Fields_StaticMIS opens the store and creates or widens both tables. For early
' batch numbers it then calls VC_ShiftStaticAndLoginDetails, which fills each table only while it
' is empty, copying from the older common and GST MIS databases or files.
' IfVCShiftStaticMISSuccess runs the same copy on a connection it is given or on StaticMIS.mdb. A
' grid entry named VC_ShiftStaticAndLoginDetails gates the copy and is set to YES afterwards.
' createSTATIC_db, SQLConversionfromAccess and SetMdbPath create the SQL database, move Access MIS
' data to SQL and choose which mdb to process.
Imports ADODB.Recordset
Imports Scripting
Imports Microsoft.VisualBasic.Compatibility
Imports System.IO

Partial Module ModFilter

    ''' <summary>
    ''' Fills LoginDetails and static_MIS on TempStaticMIS from older sources, each only when the
    ''' target table has no rows, so rows already present are not copied again. The source depends
    ''' on DatabaseType bit 1 (SQL Server database names versus Access files in otherdata) and on
    ''' GST_Software, which decides which database holds which table. Duplicate-key errors are
    ''' ignored, and a missing-table error triggers one reconnect and a retry of the same line.
    ''' </summary>
    Public Function VC_ShiftStaticAndLoginDetails(ByVal TempStaticMIS As ADODB.Connection)
        On Error GoTo errHandler
        Dim TbNotexist_GstMis As Boolean
        Dim TbNotexist_Static As Boolean
        Dim TmpInti As Integer
        Dim TempCommonMIS As ADODB.Connection
        Dim ConTemp As ADODB.Connection
        Dim TmpInti2 As Integer
        Dim objFSO As Scripting.FileSystemObject
        Dim SQL_DBName As String
        Dim tmpstr As String
        Dim tmpsourcestr As String
        Dim rs As ADODB.Recordset
        Dim RecCount As Integer
        Dim con_Str As String
        Dim errDesc As String


        errDesc = ""
        TempCommonMIS = New ADODB.Connection

        ConTemp = New ADODB.Connection
        ' TmpInti2 counts reconnect retries in the error handler and never exceeds 1, so a missing
        ' table is retried only once.
        TmpInti2 = 0
        objFSO = New Scripting.FileSystemObject
        Dim SQL_Path As AxwingridCAERPV1.Axwingrid
        SQL_Path = MDIItax.Msfg_ServerSetting

        ' Gate: the shift runs only when errDesc is still blank after this read of the entry named
        ' VC_ShiftStaticAndLoginDetails, the same entry that is set to YES at the end.
        Call GetCompInfoFromGrid(SQL_Path, "VC_ShiftStaticAndLoginDetails", errDesc, "", Nothing)

        rs = New ADODB.Recordset
        If Trim(errDesc) = "" Then
            ' Modes 2 and 3 are ADO's dynamic cursor and optimistic locking. EOF right after
            ' opening means the table holds no rows, which marks it for filling; despite the flag
            ' names, an empty table is what sets them.
            rs.Open("select * from LoginDetails", TempStaticMIS, 2, 3)
            If rs.EOF Then
                TbNotexist_GstMis = True
            End If
            If rs.State = 1 Then rs.Close()
            rs = Nothing

            rs = New ADODB.Recordset
            rs.Open("select * from static_MIS", TempStaticMIS, 2, 3)
            If rs.EOF Then
                TbNotexist_Static = True
            End If
            If rs.State = 1 Then rs.Close()
            rs = Nothing

            ' SQL Server branch. When GST_Software is 1, LoginDetails comes from MIS_SQLDbName and
            ' static_MIS from the SQL_DBNAME setting. Otherwise static_MIS comes from
            ' MIS_SQLDbName and LoginDetails from the SQL_DBNAMEGST setting.
            If (DatabaseType And 1) = 1 Then
                If GST_Software = 1 Then
                    SQL_DBName = MIS_SQLDbName
                    tmpstr = Trim(GetCurSetting(frmmain.MsfgInter(0), "SQL_DBNAME", 0, False, "", False))
                Else
                    tmpstr = MIS_SQLDbName
                    SQL_DBName = Trim(GetCurSetting(frmmain.MsfgInter(0), "SQL_DBNAMEGST", 0, False, "", False))
                End If
                If GST_Software = 1 Then
                    If TbNotexist_GstMis Then
                        ' The source table is checked on the shared ConCommonMIS connection. The
                        ' copy uses a three-part name, with any ] doubled so the bracketed
                        ' database name stays one identifier, and only the thirteen listed columns
                        ' are copied, matched by name.
                        If CheckTableExist(ConCommonMIS, "LoginDetails", 1) Then
                            TempStaticMIS.Execute("Insert into LoginDetails([PAN],[Assessee_Name],[Username],[Password],[Email_ID],[Phone_no],[GSTIN],[Date_time],[password_enc],[eway_username],[eway_password],[einvoice_username],[einvoice_password]) " & _
                                            " select [PAN],[Assessee_Name],[Username],[Password],[Email_ID],[Phone_no],[GSTIN],[Date_time],[password_enc],[eway_username],[eway_password],[einvoice_username],[einvoice_password] from [" & Replace(SQL_DBName, "]", "]]") & "].dbo.[LoginDetails]")
                        End If
                    End If
                    If TbNotexist_Static Then

                        ' Here static_MIS lives in the database named by tmpstr, so a separate
                        ' connection is opened just to confirm the table exists before the
                        ' cross-database insert.
                        con_Str = GetSQLConstrFrmSettingValues(tmpstr, False, Nothing, False)  'lvl1 or both
                        If frmmain.openSqlConnection(con_Str, TempCommonMIS, "VC_ShiftStaticAndLoginDetails", False) = True Then
                            If CheckTableExist(TempCommonMIS, "static_MIS", 1) Then
                                TempStaticMIS.Execute("Insert into static_MIS  select * from [" & Replace(tmpstr, "]", "]]") & "].dbo.[static_MIS]")
                            End If

                        End If
                    End If
                Else
                    ' In this branch tmpstr is MIS_SQLDbName, so the check uses ConCommonMIS,
                    ' while LoginDetails below needs its own connection to the SQL_DBNAMEGST
                    ' database.
                    If TbNotexist_Static Then
                        If CheckTableExist(ConCommonMIS, "static_MIS", 1) Then
                            TempStaticMIS.Execute("Insert into static_MIS  select * from [" & Replace(tmpstr, "]", "]]") & "].dbo.[static_MIS]")
                        End If
                    End If
                    If TbNotexist_GstMis Then
                        con_Str = GetSQLConstrFrmSettingValues(SQL_DBName, False, Nothing, False)
                        If frmmain.openSqlConnection(con_Str, TempCommonMIS, "VC_ShiftStaticAndLoginDetails", False) = True Then
                            If CheckTableExist(TempCommonMIS, "LoginDetails", 1) Then
                                TempStaticMIS.Execute("Insert into LoginDetails([PAN],[Assessee_Name],[Username],[Password],[Email_ID],[Phone_no],[GSTIN],[Date_time],[password_enc],[eway_username],[eway_password],[einvoice_username],[einvoice_password]) " & _
                                                          " select [PAN],[Assessee_Name],[Username],[Password],[Email_ID],[Phone_no],[GSTIN],[Date_time],[password_enc],[eway_username],[eway_password],[einvoice_username],[einvoice_password] from [" & Replace(SQL_DBName, "]", "]]") & "].dbo.[LoginDetails]")
                            End If
                        End If
                    End If
                End If
            Else
                ' Access branch: each source is an .mdb in the otherdata folder. The file is
                ' opened only to confirm that the table exists; the insert reads it through Jet's
                ' bracketed external-database syntax with the database password appended.
                If GST_Software = 1 Then
                    If TbNotexist_GstMis Then
                        If objFSO.FileExists(data_folder_path & "\otherdata\GSTMIS.mdb") Then
                            Dim TmpMisdb As String
                            tmpstr = data_folder_path & "\otherdata\GSTMIS.mdb"
                            If OpenMdbConnection(ConTemp, tmpstr, False, False, False) Then
                                If CheckTableExist(ConTemp, "LoginDetails", 0) Then
                                    ' select * without a column list relies on the source and
                                    ' target LoginDetails having the same column order.
                                    TempStaticMIS.Execute("Insert into LoginDetails " & _
                                                " select * from [" & data_folder_path & "\otherdata\GSTMIS.mdb;PWD=" & db_password & "].LoginDetails")
                                End If
                            End If
                        End If
                    End If
                    If TbNotexist_Static Then
                        If objFSO.FileExists(data_folder_path & "\otherdata\CommonMIS.mdb") Then
                            tmpstr = data_folder_path & "\otherdata\CommonMIS.mdb"
                            If OpenMdbConnection(TempCommonMIS, tmpstr, False, False, False) Then
                                If CheckTableExist(TempCommonMIS, "static_MIS", 0) Then
                                    TempStaticMIS.Execute("Insert into static_MIS  select * from [" & data_folder_path & "\otherdata\CommonMIS.mdb;PWD=" & db_password & "].static_MIS")
                                End If
                            End If
                        End If
                    End If
                Else
                    If TbNotexist_Static Then
                        If objFSO.FileExists(data_folder_path & "\otherdata\CommonMIS.mdb") Then
                            tmpstr = data_folder_path & "\otherdata\CommonMIS.mdb"
                            If OpenMdbConnection(ConTemp, tmpstr, False, False, False) Then
                                If CheckTableExist(ConTemp, "static_MIS", 0) Then
                                    TempStaticMIS.Execute("Insert into static_MIS  select * from [" & data_folder_path & "\otherdata\CommonMIS.mdb;PWD=" & db_password & "].static_MIS")
                                End If
                            End If
                        End If
                    End If
                    ' ConTemp and TempCommonMIS swap roles between the GST and non-GST paths; both
                    ' are closed after the branch either way.
                    If TbNotexist_GstMis Then
                        If objFSO.FileExists(data_folder_path & "\otherdata\GSTMIS.mdb") Then
                            tmpstr = data_folder_path & "\otherdata\GSTMIS.mdb"
                            If OpenMdbConnection(TempCommonMIS, tmpstr, False, False, False) Then
                                If CheckTableExist(TempCommonMIS, "LoginDetails", 0) Then
                                    TempStaticMIS.Execute("Insert into LoginDetails " & _
                                                " select * from [" & data_folder_path & "\otherdata\GSTMIS.mdb;PWD=" & db_password & "].LoginDetails")
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            ' Also reached after a duplicate-key error has been skipped by Resume Next. Any other
            ' error leaves through the handler without storing YES.
            Call SaveCompInfoToGrid(MDIItax.Msfg_ServerSetting, "VC_ShiftStaticAndLoginDetails", "YES", "", Nothing, False, False, False)
        End If
        objFSO = Nothing
        close_adodbconnection_common(TempCommonMIS, True)
        close_adodbconnection_common(ConTemp, True)
        Exit Function
errHandler:
        errDesc = Err.Description
        ' Duplicate-key messages, Jet's "create duplicate values" or SQL Server's "duplicate key
        ' in object", are treated as harmless: Resume Next skips the failing statement and carries
        ' on.
        If InStr(1, errDesc, "create duplicate values", CompareMethod.Text) > 0 Or InStr(1, errDesc, "duplicate key in object", CompareMethod.Text) > 0 Then
            Resume Next
        End If
        ' A missing-table error is retried once. TempStaticMIS is closed and reopened with its
        ' existing connection string, the counter goes to 1, and Resume re-executes the same
        ' statement. The connection is a reference, so the caller's object is the one reopened. A
        ' second such error falls through to logging.
        If InStr(1, errDesc, "Could not find output table", CompareMethod.Text) > 0 Or InStr(1, errDesc, "The Microsoft Jet database engine cannot find the input table", CompareMethod.Text) > 0 Then
            If TmpInti2 < 1 Then
                TempStaticMIS.Close()
                TempStaticMIS.Open()
                TmpInti2 = TmpInti2 + 1
                Resume
            End If
        End If
        ' Any other error is logged with the function name, the local connections are released and
        ' the function exits.
        errDesc = Err.Description & Space(10) & "VC_ShiftStaticAndLoginDetails"
        msglog(errDesc, False, True)

        close_recordsetcommon(rs, 0, 0, True)
        close_adodbconnection_common(TempCommonMIS, True)
        close_adodbconnection_common(ConTemp, True)
        Exit Function
    End Function

    ''' <summary>
    ''' Makes sure the SQL Server database StaticMIS_SQLDbName exists, creating it with misc tables
    ''' and an extended property when it does not. It returns True when the database already existed
    ''' or was built. A failed create, a failed table setup, or an error raised before the True
    ''' assignment leaves the default False.
    ''' </summary>
    Public Function createSTATIC_db() As Boolean
        On Error GoTo errHandler
        Dim ConMaster As New ADODB.Connection
        ConMaster.ConnectionString = GetConStr("MASTER")
        ConMaster.Open()
        Dim ConStaticNew As ADODB.Connection
        If CheckDbExist(StaticMIS_SQLDbName, ConMaster) = False Then
            Dim SQL_MDFLocation As String
            Dim SQL_LDFLocation As String
            Dim SQL_LOGTYPE As String
            SQL_MDFLocation = Trim(GetCurSetting(frmmain.MsfgInter(0), "SQL_MDF", 0, False, "", False))
            SQL_LDFLocation = Trim(GetCurSetting(frmmain.MsfgInter(0), "SQL_LDF", 0, False, "", False))  'lvl2 or both
            ' An empty LDF setting puts the log beside the data file and passes SIMPLE as the log
            ' type; a separate log folder passes FULL. Example: SQL_MDF set and SQL_LDF blank
            ' gives both files in the MDF folder with SIMPLE.
            If SQL_LDFLocation = "" Then
                SQL_LDFLocation = SQL_MDFLocation
                SQL_LOGTYPE = "SIMPLE"
            Else
                SQL_LOGTYPE = "FULL"
            End If
            If createNewDb(StaticMIS_SQLDbName, SQL_MDFLocation, SQL_LDFLocation, SQL_LOGTYPE) = True Then
                ' If the misc tables cannot be created, Delete_SQLSBAfterconversion is called with
                ' the new database name before returning False.
                If createTblMisc(GetSQLConstrFrmSettingValues(StaticMIS_SQLDbName, False, Nothing, False)) = False Then
                    Delete_SQLSBAfterconversion("", StaticMIS_SQLDbName)
                    createSTATIC_db = False
                    close_adodbconnection_common(ConMaster, True)
                    Exit Function
                End If
            Else
                createSTATIC_db = False
                close_adodbconnection_common(ConMaster, True)
                Exit Function
            End If
            ConStaticNew = New ADODB.Connection 'StaticMIS_SQLDbName
            ' The extended property is written only on first creation, through a fresh connection
            ' to the new database.
            frmmain.openSqlConnection(GetSQLConstrFrmSettingValues(StaticMIS_SQLDbName, False, Nothing, False), ConStaticNew, "createSTATIC_db", False)
            SaveSQLExtendedProperty(ConStaticNew)
            ConStaticNew.Close()
        End If
        createSTATIC_db = True
        ConMaster.Close()
        ConMaster = Nothing
        Exit Function
errHandler:
        Dim errDesc As String
        errDesc = Err.Description & Space(10) & "createSTATIC_db"
        msglog(errDesc, False, True)
        close_adodbconnection_common(ConMaster, True)
        close_adodbconnection_common(ConStaticNew, True)
    End Function

    ''' <summary>
    ''' Copies the Access MIS at Datapath_MIS into SQL Server through MISDataUpdate_FromDifferentDB
    ''' and, on success, reopens the caller's ConMIS on sqlconstring. Every failure path, including
    ''' a busy common MIS or a raised error, restores DatabaseType to tempdbtype, sets SQLConversion
    ''' False and sets errinSettings to 1. Success leaves SQLConversion as the caller passed it.
    ''' </summary>
    Public Function SQLConversionfromAccess(ByVal Datapath_MIS As String, ByVal sqlconstring As String, ByVal MISname As String, ByRef ConMIS As ADODB.Connection, ByVal tempdbtype As Byte, ByRef SQLConversion As Boolean, Optional ByVal IsStatic As Boolean = False)
        On Error GoTo errHandler
        Dim ADOconMis As New ADODB.Connection, connection As New ADODB.Connection
        ' Nothing is copied while the common MIS is reported busy for the data folder; message
        ' 1459 is shown instead.
        If ISCommonMISBusy(data_folder_path, IsStatic) = False Then
            UpdateDatapathMisData(True, False, IsStatic, False)

            ADOconMis = New ADODB.Connection
            connection = New ADODB.Connection
            OpenDBConnection_Common(ADOconMis, Datapath_MIS, True, False, -1, True, 0, False, False, "SQLConversion")
            frmmain.openSqlConnection(sqlconstring, connection, "SQLConversion", False)

            ' If the copy fails, message 1454 is shown and the settings are rolled back before
            ' ConMIS is touched, so the caller keeps its old connection.
            If MISDataUpdate_FromDifferentDB(2, 1, ADOconMis, connection, data_folder_path & "\OtherData\" & MISname, "") = False Then
                MsgWelrezo("1454", "", "", "")
                DatabaseType = tempdbtype
                SQLConversion = False
                errinSettings = 1
                close_adodbconnection_common(ADOconMis, True)
                connection.Close()
                Exit Function
            End If
            ADOconMis.Close()
            ' ConMIS is ByRef and shared with the caller, so it is closed and reopened on the SQL
            ' connection string before SetMisConnection is called.
            If ConMIS.State = 1 Then ConMIS.Close()
            connection.Close()
            frmmain.openSqlConnection(sqlconstring, ConMIS, "SQLConversion", False)
            Call SetMisConnection("")
        Else
            MsgWelrezo("1459", "", "", "")
            DatabaseType = tempdbtype
            SQLConversion = False
            errinSettings = 1
            Exit Function
        End If
        Exit Function
errHandler:
        DatabaseType = tempdbtype
        SQLConversion = False
        errinSettings = 1
        Dim errDesc As String
        errDesc = Err.Description & Space(10) & "SQLConversionfromAccess"
        msglog(errDesc, False, True)
        close_adodbconnection_common(ADOconMis, True)
        close_adodbconnection_common(connection, True)
    End Function

    ''' <summary>
    ''' Prepares the static MIS store. It opens the SQL database StaticMIS_SQLDbName or the mdb at
    ''' StaticMISPath, then creates static_MIS and LoginDetails from structure strings held as
    ''' global constants, or adds newer columns when they already exist. In Access it also maintains
    ''' MISUpdationLog. During one-time process 1 it may run the data shift and identifier cleanup,
    ''' depending on ibatch.
    ''' </summary>
    Public Sub Create_Tables_Fields_StaticMIS(ByRef StaticMISPath As String, Optional ByVal ibatch As String = "", Optional ByVal DoGST_EC_OTP As Boolean = False)
        On Error GoTo errHandler
        Dim SqlStr As String, SqlStr2 As String, FinalSql As String, Tbl_name As String
        Dim Is_temp_tblexist As Boolean
        Dim rs As ADODB.Recordset = New ADODB.Recordset
        Dim i As Integer, IssqlTempDB As Byte
        Dim ConStatic_MIS As ADODB.Connection

        Dim errDesc As String
        SqlStr2 = ""
        ConStatic_MIS = New ADODB.Connection

        If (DatabaseType And 1) = 1 Then
            IssqlTempDB = 1
            ConStatic_MIS.ConnectionString = GetSQLConstrFrmSettingValues(StaticMIS_SQLDbName, False, Nothing, False)
            ConStatic_MIS.Open()
        Else
            IssqlTempDB = 0
            If OpenDBConnection_Common(ConStatic_MIS, StaticMISPath, False, False, -1, True, 0, False, False, "Create_Tables_Fields_StaticMIS") = False Then Exit Sub
        End If
        If (DatabaseType And 1) = 1 Then
            SqlStr = frmmain.CREATE_TABLE("static_MIS", StaticMISPath, "create table static_MIS (" & GetGlobalConstantValue("static_mis_tbl_struct_sql", "") & ")", _
                             IssqlTempDB, StaticMIS_SQLDbName)
        Else
            SqlStr = frmmain.CREATE_TABLE("static_MIS", StaticMISPath, "create table static_MIS (" & GetGlobalConstantValue("static_mis_tbl_struct_mdb", "") & ")", _
                                        0, "")
        End If
        ' CREATE_TABLE reports through its returned text. Any reply without "created successfully"
        ' is taken to mean the table was already there, so the newer column list is applied to it.
        If InStr(1, SqlStr, "created successfully", CompareMethod.Text) = 0 Then
            frmmain.CreateFieldToGivenTable("static_MIS", GetGlobalConstantValue("static_mis_tbl_struct_NEWcols", ""), ConStatic_MIS, False, 0, False)
            'Add new columns 
        End If

        SqlStr = ""
        If (DatabaseType And 1) = 1 Then
            SqlStr = frmmain.CREATE_TABLE("LoginDetails", StaticMISPath, "CREATE TABLE LoginDetails (" & GetGlobalConstantValue("gst_mis_tbl_struct_sql", "") & ")", _
                              IssqlTempDB, StaticMIS_SQLDbName)
        Else
            SqlStr = frmmain.CREATE_TABLE("LoginDetails", StaticMISPath, "CREATE TABLE LoginDetails (" & GetGlobalConstantValue("GSTMISTblStruct", "") & ")", _
                                        0, "")
        End If
        If InStr(1, SqlStr, "created successfully", CompareMethod.Text) = 0 Then
            frmmain.CreateFieldToGivenTable("LoginDetails", GetGlobalConstantValue("GSTMISTblStruct_newcols", ""), ConStatic_MIS, False, 0, False)
            'Add new columns 
        End If
        ' MISUpdationLog exists only in Access and is checked only on an exact "already exist"
        ' reply. Every field of ADO type 203 (long Unicode text, a Jet memo) is collected into a
        ' comma-terminated list such as "TblName,ColName," and passed to ConvertMemoColumnInMDB;
        ' with no memo fields there is no call.
        If (DatabaseType And 1) <> 1 Then
            If frmmain.CREATE_TABLE("MISUpdationLog", StaticMISPath, "create table MISUpdationLog(Id counter,TblName text(250), PrimarycolName text(250),PrimarycolVal text(250),Operation text(250),ColName text(250) ,Date_Time text(250))", _
                                   0, "") = "Table MISUpdationLog already exist" Then
                rs.Open("select * from MISUpdationLog ", ConStatic_MIS, 2, 3)

                For i = 0 To rs.Fields.Count - 1

                    If rs.Fields(i).Type = 203 Then
                        SqlStr2 = SqlStr2 & rs.Fields(i).Name & ","
                    End If
                Next
                If rs.State = 1 Then rs.Close()
                rs = Nothing

                If SqlStr2 <> "" Then
                    Call ConvertMemoColumnInMDB(ConStatic_MIS, StaticMISPath, SqlStr2, "MISUpdationLog", False)
                End If

            End If
        End If
        ' Batch gates: Val turns ibatch into a number, and the default empty string gives 0, which
        ' skips both steps. Example: ibatch "1350" is not below 1334, so there is no shift, but it
        ' is below 1374, so DeleteIdentfromStatic_forNotInd runs when GST_Software is 0.
        If DP_onetimeproc = 1 Then
            If Val(ibatch) > 0 And Val(ibatch) < 1334 Then
                ' The open connection is passed in; the shift's retry path may close and reopen
                ' it, and it is closed here afterwards.
                VC_ShiftStaticAndLoginDetails(ConStatic_MIS)
            End If

            If GST_Software = 0 Then
                If Val(ibatch) > 0 And Val(ibatch) < 1374 Then
                    DeleteIdentfromStatic_forNotInd(ConStatic_MIS)
                End If
            End If

        End If

        ConStatic_MIS.Close() 'close at end
        Exit Sub
errHandler:
        errDesc = Err.Description & Space(10) & "Create_Tables_Fields_StaticMIS"
        msglog(errDesc, False, True)
        close_adodbconnection_common(ConStatic_MIS, True)
        close_recordsetcommon(rs, 0, 0, True)
    End Sub

    ''' <summary>
    ''' Runs the static and login shift outside table setup, gated on the same grid entry as the
    ''' shift itself. With issql 1 the caller's connection is used. Otherwise StaticMIS.mdb in
    ''' otherdata is opened, shifted and closed, and nothing happens when that file is missing.
    ''' </summary>
    Public Sub IfVCShiftStaticMISSuccess(ByVal TempCon As ADODB.Connection, ByVal ibatch As String, ByVal issql As Byte)
        On Error GoTo errHandler
        Dim errDesc As String, rsTemp As ADODB.Recordset
        Dim ConTemp As ADODB.Connection
        Dim TmpStr As String
        Dim objFSO As Scripting.FileSystemObject
        errDesc = ""
        objFSO = New Scripting.FileSystemObject
        Dim SQL_Path As AxwingridCAERPV1.Axwingrid
        SQL_Path = MDIItax.Msfg_ServerSetting

        Call GetCompInfoFromGrid(SQL_Path, "VC_ShiftStaticAndLoginDetails", errDesc, "", Nothing)
        If errDesc = "" Then
            If issql = 1 Then
                VC_ShiftStaticAndLoginDetails(TempCon)
            Else
                ConTemp = New ADODB.Connection
                If objFSO.FileExists(data_folder_path & "\otherdata\StaticMIS.mdb") Then
                    ' errDesc is blank at this point and is reused to hold the mdb path.
                    errDesc = data_folder_path & "\otherdata\StaticMIS.mdb"
                    If OpenMdbConnection(ConTemp, errDesc, False, False, False) Then
                        VC_ShiftStaticAndLoginDetails(ConTemp)
                        ConTemp.Close()
                    End If
                End If
            End If
        End If
        objFSO = Nothing
        Exit Sub
errHandler:
        errDesc = Err.Description & Space(10) & "IfVCShiftStaticMISSuccess"
        msglog(errDesc, False, True)
        close_adodbconnection_common(ConTemp, True)

    End Sub


    ''' <summary>
    ''' Chooses ProcessingMDBpath between the data-folder file datapath and the user copy UserPath,
    ''' and sets the ByRef flags that signal follow-up work. Flags that the chosen branch does not
    ''' touch keep the caller's values.
    ''' </summary>
    Public Function SetMdbPath(ByRef ProcessingMDBpath As String, ByVal datapath As String, ByVal UserPath As String, ByVal mdbname As String, ByRef UpdateReqd As Byte, ByRef DeleteDP_Updationlog As Byte, ByRef PendingOTPInDP As Boolean, ByVal MIS_is_busy As Boolean, ByRef DoOtP As Byte, ByRef AvoidCopy As Boolean, ByRef Presentflag As Boolean) As Boolean

        On Error GoTo errHandler
        Dim objFSO As FileSystemObject
        objFSO = New FileSystemObject

        ' Normal route: DP_onetimeproc is not 2, the MIS is not busy and the data path is not
        ' temporary. Neither file present: recover datapath and set DoOtP. Only datapath: use it.
        ' Only UserPath: use it with UpdateReqd 2. Both present: use datapath with UpdateReqd 1.
        If DP_onetimeproc <> 2 And MIS_is_busy = False And isTempDP = 0 Then

            If objFSO.FileExists(datapath) = False And objFSO.FileExists(UserPath) = False Then

                ' Presentflag is cleared only when recovery fails; datapath is still chosen and
                ' DoOtP is set either way.
                If Recover_CorruptedMdb(datapath) = False Then
                    Presentflag = False
                End If

                DoOtP = 1
                ProcessingMDBpath = (datapath)
            ElseIf objFSO.FileExists(datapath) = True And objFSO.FileExists(UserPath) = False Then

                ProcessingMDBpath = (datapath)
            ElseIf objFSO.FileExists(datapath) = False And objFSO.FileExists(UserPath) = True Then
                ProcessingMDBpath = (UserPath)
                UpdateReqd = 2
            ElseIf objFSO.FileExists(datapath) = True And objFSO.FileExists(UserPath) = True Then
                ProcessingMDBpath = (datapath)
                UpdateReqd = 1

            End If

        Else
            'delete only when DP file not exists
            If DP_onetimeproc <> 2 And isTempDP = 1 And objFSO.FileExists(datapath) = False Then
                ' On the other route UserPath is processed. Copying is allowed and the updation
                ' log is marked for deletion only for a temporary data path whose datapath file is
                ' missing, outside one-time process 2; every other case sets AvoidCopy.
                AvoidCopy = False
                DeleteDP_Updationlog = 1
            Else
                AvoidCopy = True
            End If

            ' PendingOTPInDP is raised for any nonzero DP_onetimeproc, and the success marker
            ' below is cleared unless that value is 2.
            If DP_onetimeproc <> 0 Then
                PendingOTPInDP = True
            End If

            ProcessingMDBpath = (UserPath)
            ' A missing UserPath is created from the template database, and DoOtP is set to 1, as
            ' when both files were missing on the normal route.
            If objFSO.FileExists(UserPath) = False Then
                CreateDBByCopyingTemplateDB(UserPath, "")   'DB Creation
                DoOtP = 1
            End If
            If DP_onetimeproc <> 2 Then
                DP_OneTimeProc_Sucesss = 0
            End If


        End If
        objFSO = Nothing
        Exit Function
' Errors are only logged; outputs assigned before the failure keep their new values.
errHandler:
        objFSO = Nothing
        Dim errDesc As String
        errDesc = Err.Description & Space(10) & "SetMdbPath"
        msglog(errDesc, False, True)

    End Function
End Module
