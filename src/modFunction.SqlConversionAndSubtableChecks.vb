' Holds helpers for moving MIS data between SQL Server and Access databases and for checking
' subtable headers in grids. The database routines work through module-level state shared with the
' rest of the program: the ConCommonMIS and ConStaticMIS connections, DatabaseType, the configured
' database names, and folder settings read from the settings grid. After changing databases, each
' routine reopens those connections so later code uses the new store. The subtable helpers rely on
' an order of calls: PrepareSubtableNameDict must fill Dict_SubtableNames before SubtableMatched
' looks names up in it. If it is still Nothing, the lookup throws, and SubtableMatched's catch
' logs the error.
Option Strict Off
Option Explicit On

Imports ADODB
Imports Microsoft.VisualBasic.Compatibility
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Threading
Imports Scripting
Imports CommonUpdate.CommonPayrollTaxUpdate

Partial Module modFunction

    ''' <summary>
    ''' Starts the converter work on its own thread and returns without waiting. An exception raised
    ''' inside the worker is not caught by this Try. The thread is not marked as background, so by
    ''' default it keeps the process alive until it finishes.
    ''' </summary>
    Public Sub AddXMLConverterCodeToDictnryOledb_Thread(ByVal ConOtherPath As String)
        Dim td As System.Threading.Thread

        Try
            ' Together the two checks let these cases through: any year from 2023 on; year 2022
            ' when GST_Software is not 0; and earlier years when GST_Software is neither 0 nor 1.
            ' For example, 2022 with GST_Software 0 stops here, and 2021 with 1 stops at the next
            ' check.
            If ay_First_part < 2023 And GST_Software = 0 Then
                Exit Sub
            End If

            ' The empty Then branch means only the Else path acts. It exits when the year is below
            ' 2022 and GST_Software is exactly 1.
            If ay_First_part >= 2022 Or GST_Software <> 1 Then
            Else
                Exit Sub

            End If
            ' The lambda captures ConOtherPath by value of the parameter, so the worker sees the
            ' path that was passed in.
            td = New System.Threading.Thread(Sub() AddXMLConverterCodeToDictnryOledb(ConOtherPath))
            td.Name = "AddXMLConverterCodeToDictnryOledb Thread"
            td.Start()
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "AddXMLConverterCodeToDictnryOledb_Thread", False, True)
        End Try

    End Sub


    ' ''  Function searchforsubwindow return the Rowno for	                                        '
    ' ''  grid and col of SubWindowCol having the subwindowname	                                        '
    ' ''  if subwindowname is colname and some formula then it returns rowno of that colname	        '
    ' ''  Otherwise it returns -1                                                                   

    Public Function searchforsubwindow(ByVal msfg As AxwingridCAERPV1.Axwingrid, ByVal SubWindowCol As Integer, ByVal subwindowname As String, Optional ByVal StartRow As Integer = -1, Optional ByVal EndRow As Integer = -1, Optional ByRef check_contains As Boolean = False) As Integer

        On Error GoTo err_searchforsubwindow
        Dim GetSubWindow As String
        Dim RowIndex As Integer

        ' -1 is the result when no row matches. It is also the result when an error is raised
        ' before a match is stored.
        searchforsubwindow = -1


        ' -1 for either bound means the grid edge. Both bounds are inclusive, so a 10-row grid is
        ' searched over rows 0 to 9.
        If StartRow = -1 Then
            StartRow = 0
        End If
        If EndRow = -1 Then
            EndRow = msfg.Rows - 1
        End If

        For RowIndex = StartRow To EndRow

            ' In contains mode a cell matches either exactly or when it holds the name followed by
            ' "+" anywhere. For example, "Salary" matches a cell reading "Salary+2", the suffix
            ' form that write_sw_name_in_grid strips. Here only the cell is trimmed for the "+"
            ' test, not the searched name.
            If check_contains Then ''TelvaNix Automation

                GetSubWindow = Trim(msfg.TextMatrix(RowIndex, SubWindowCol))
                If GetSubWindow = Trim(subwindowname) Or InStr(1, GetSubWindow, subwindowname & "+") > 0 Then

                    searchforsubwindow = RowIndex
                    Exit Function

                End If
            Else
                ' The default mode takes the first row whose trimmed cell equals the trimmed name.
                If Trim(msfg.TextMatrix(RowIndex, SubWindowCol)) = Trim(subwindowname) Then

                    searchforsubwindow = RowIndex
                    Exit Function

                End If
            End If

        Next


        Exit Function

err_searchforsubwindow:

        Call msglog(Err.Description & Space(10) & "searchforsubwindow", False, True)
        Exit Function

End Function
    '***********************************************************************************************
    '	Function createTblMisc
    '	creates table Misc_Data (This table is used for storing Important things in the DB)
    '***********************************************************************************************
    'Microsoft SQL Change
    Public Function createTblMisc(ByVal Constr As String) As Boolean

        On Error GoTo LOCAL_ErrHandler
        Dim sqlstr As String
        Dim con As New ADODB.Connection

        ' The connection is opened through the main form's helper, and the ADODB object is owned
        ' and closed here.
        Call frmmain.openSqlConnection(Constr, con, "createTblMisc", False)

        ' CREATE TABLE raises an error if Misc_Data already exists. The handler then returns
        ' False, and neither seed row is inserted.
        con.Execute("CREATE TABLE [dbo].[Misc_Data]" _
                    & "([Tbl_Identity] [varchar](2000) NULL," _
                    & "[ID] [int] IDENTITY(1,1) NOT NULL," _
                    & "[Tbl_ColCount] [int] NULL," _
                    & "[Col1] [varchar](2000) NULL," _
                    & "[Col2] [varchar](2000) NULL," _
                    & "[Col3] [varchar](2000) NULL," _
                    & "[Col4] [varchar](max) NULL," _
                    & "CONSTRAINT [PK_Misc_Data] PRIMARY KEY CLUSTERED" _
                    & "([id] asc)WITH (PAD_INDEX  = OFF, STATISTICS_NORECOMPUTE  = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS  = ON, ALLOW_PAGE_LOCKS  = ON) ON [PRIMARY]) ON [PRIMARY] TEXTIMAGE_ON [PRIMARY]")

        ' The first VersionDetails row acts as a header: Tbl_ColCount 4 and the column captions
        ' for Col1 to Col4.
        sqlstr = "INSERT INTO [Misc_Data]([Tbl_Identity],[Tbl_ColCount],[Col1],[Col2],[Col3],[Col4])values"
        sqlstr = sqlstr & "('VersionDetails',4,'Object','Version','MinVersionSupported','VersionHistory')"
        con.Execute(sqlstr)

        ' The second VersionDetails row carries the DbVersion values, with a NULL column count.
        sqlstr = "INSERT INTO [Misc_Data]([Tbl_Identity],[Tbl_ColCount],[Col1],[Col2],[Col3],[Col4])values"
        sqlstr = sqlstr & "('VersionDetails',NULL,'DbVersion','1.0.2.0','1.0.0.2',NULL)"
        con.Execute(sqlstr)

        createTblMisc = True
        con.Close()
        con = Nothing

        Exit Function

LOCAL_ErrHandler:
        ' On any failure the function returns False, logs, and closes the connection through the
        ' common helper.
        createTblMisc = False
        msglog(Err.Description & Space(10) & "createTblMisc", False, True)
        Call close_adodbconnection_common(con, True)
    End Function

    'Microsoft SQL Change
    Public Sub Delete_SQLSBAfterconversion(Optional ByVal SQLMasterConStr As String = "", Optional ByVal dbname As String = "")
        On Error GoTo localerr
        Dim con As New ADODB.Connection
        ' A caller-supplied connection string uses dbname exactly as passed. Only the
        ' master-connection default replaces a blank dbname with MIS_SQLDbName.
        If SQLMasterConStr <> "" Then
            con.ConnectionString = (SQLMasterConStr)
        Else
            con.ConnectionString = GetConStr("MASTER")

            If Trim(dbname) = "" Then dbname = MIS_SQLDbName
        End If

        con.Open()

        If CheckDbExist(dbname, con) = True Then
            ' SINGLE_USER WITH ROLLBACK IMMEDIATE ends other sessions so the DROP is not blocked
            ' by open connections. Doubling "]" keeps the bracket-quoted name well formed.
            con.Execute("ALTER DATABASE [" & Replace(dbname, "]", "]]") & "] SET  SINGLE_USER WITH ROLLBACK IMMEDIATE;DROP DATABASE [" & Replace(dbname, "]", "]]") & "]")
        End If

        con.Close()
        con = Nothing
        Exit Sub

localerr:
        msglog(Err.Description & Space(10) & "Delete_SQLSBAfterconversion", False, True)
        Call close_adodbconnection_common(con, True)
    End Sub

    Public Function DettachandAttachDB()
        On Error GoTo LOCAL_ErrHandler
        Dim con As ADODB.Connection
        Dim errlog As Boolean
        Dim attachDbDone As Boolean
        Dim src_path, src_path_log, connstr, destpath, destpath_log, registrypath, sqlstr As String

        Dim fo As Scripting.FileSystemObject
        fo = New Scripting.FileSystemObject

        fo = New Scripting.FileSystemObject

        src_path = ""
        src_path_log = ""

        con = New ADODB.Connection
        con.ConnectionString = GetConStr("MASTER")
        con.Open()

        ' The result starts as True. When the MIS database does not exist, nothing is moved and
        ' True is returned.
        DettachandAttachDB = True

        If CheckDbExist(MIS_SQLDbName, con) = True Then
            ' The target data folder, log folder and server name all come from row 0 of the
            ' settings grid.
            destpath = Trim(GetCurSetting(frmmain.MsfgInter(0), "SQL_MDF", 0, False, "", False))
            destpath_log = Trim(GetCurSetting(frmmain.MsfgInter(0), "SQL_LDF", 0, False, "", False))
            registrypath = Trim(GetCurSetting(frmmain.MsfgInter(0), "SVRNAME", 0, False, "", False))


            ' Hidden mode 7 skips folder creation entirely, and the files are copied into folders
            ' assumed to exist.
            If ExeRunningInHiddenMode <> 7 Then
                ' SVRNAME is read as machine\instance. The text before the backslash (or the whole
                ' name when there is none) decides whether this PC is the server and can create
                ' the folders through the file system.
                If UCase(pcname()) = UCase(Split(registrypath, "\")(0)) Then
                    If fo.FolderExists(destpath) = False Then
                        If CreateFolderRecursive(destpath) = False Then
                            DettachandAttachDB = False
                            MsgWelrezo("1584", "FOLDER", destpath, "")
                            errinSettings = 1
                            Call close_adodbconnection_common(con, True)
                            Exit Function
                        End If
                    End If
                    If fo.FolderExists(destpath_log) = False Then
                        If CreateFolderRecursive(destpath_log) = False Then
                            DettachandAttachDB = False
                            MsgWelrezo("1584", "FOLDER", destpath_log, "")
                            errinSettings = 1
                            Call close_adodbconnection_common(con, True)
                            Exit Function
                        End If
                    End If
                Else
                    ' When the server is on another machine, SQL Server creates the folders
                    ' itself, so the paths are made on the server's disk.
                    con.Execute("declare @FilePath nvarchar(4000)" & vbNewLine & "set @FilePath = N'" & Replace(destpath, "'", "''") & "'" & vbNewLine & "EXEC master.dbo.xp_create_subdir @FilePath")
                    con.Execute("declare @FilePath nvarchar(4000)" & vbNewLine & "set @FilePath = N'" & Replace(destpath_log, "'", "''") & "'" & vbNewLine & "EXEC master.dbo.xp_create_subdir @FilePath")
                End If

            End If

            ' The copy and attach decisions below compare src_path and src_path_log, as left by
            ' this call on ConCommonMIS, against the configured targets.
            GetFilePaths(ConCommonMIS, src_path, src_path_log)

            ' The program's own MIS connection is closed before the detach so it does not hold the
            ' database.
            If ConCommonMIS.State = ObjectStateEnum.adStateOpen Then ConCommonMIS.Close()

            ' The database is forced to single user, rolling back other work, and then detached so
            ' its files can be copied.
            con.Execute("ALTER DATABASE [" & MIS_SQLDbName & "] SET SINGLE_USER WITH ROLLBACK IMMEDIATE EXEC master.dbo.sp_detach_db @dbname = N'" & MIS_SQLDbName & "'")

            ' Three cases are handled. If only the data folder changed, the mdf is copied and
            ' attached alone. If both changed, the mdf is copied here and the ldf below, and both
            ' are attached there. If only the log folder changed, the ldf is copied and attached
            ' with the mdf from destpath. CopyFile overwrites and leaves the source files in
            ' place.
            If Trim(src_path) <> Trim(destpath) Then
                fo.CopyFile(src_path & "\" & MIS_SQLDbName & ".mdf", destpath & "\" & MIS_SQLDbName & ".mdf", True)
                If Trim(src_path_log) = Trim(destpath_log) Then
                    con.Execute("CREATE DATABASE [" & MIS_SQLDbName & "] ON ( FILENAME = N'" & Replace(destpath, "'", "''") & "\" & MIS_SQLDbName & ".mdf'" & ") FOR ATTACH")
                End If
            End If

            If Trim(src_path_log) <> Trim(destpath_log) Then
                fo.CopyFile(src_path_log & "\" & MIS_SQLDbName & "_log.ldf", destpath_log & "\" & MIS_SQLDbName & "_log.ldf", True)
                con.Execute("CREATE DATABASE [" & MIS_SQLDbName & "] ON ( FILENAME = N'" & Replace(destpath, "'", "''") & "\" & MIS_SQLDbName & ".mdf'),( FILENAME = N'" & Replace(destpath_log, "'", "''") & "\" & MIS_SQLDbName & "_log.ldf')FOR ATTACH")
            End If

            ' After a successful attach the database is returned to multi-user access.
            con.Execute("ALTER DATABASE [" & MIS_SQLDbName & "] SET MULTI_USER WITH ROLLBACK IMMEDIATE")
            attachDbDone = True
        End If
        con.Close()
        con = Nothing
        DettachandAttachDB = True
        ' Once an attach has run, ConCommonMIS is reopened from the settings-built connection
        ' string and the MIS connection is reset. Message 1583 is then shown, except in hidden
        ' mode 7.
        If attachDbDone Then
            If ExeRunningInHiddenMode <> 7 Then
                If ConCommonMIS.State = ObjectStateEnum.adStateOpen Then ConCommonMIS.Close()
                connstr = GetSQLConstrFrmSettingValues("", False, Nothing, False)
                frmmain.openSqlConnection(connstr, ConCommonMIS, "DettachandAttachDB", False)
                SetMisConnection("")
                MsgWelrezo("1583", "", "", "")
            End If
        End If
        '*******************************************************************************
        Exit Function

LOCAL_ErrHandler:
        ' An error anywhere, including a failed detach, copy or attach, returns False after
        ' logging and closing the master connection.
        DettachandAttachDB = False
        msglog(Err.Description & Space(10) & "DettachandAttachDB", False, True)
        Call close_adodbconnection_common(con, True)
        Exit Function
    End Function

    Public Function SQLTOACCESSConversion(Optional ByRef MergeFailed As Boolean = False) As Boolean
        On Error GoTo LOCAL_ErrHandler

        SQLTOACCESSConversion = False

        ' The result defaults to True and is set to False only on cancellation or failure.
        SQLTOACCESSConversion = True


        Dim copycomdb As Boolean
        Dim msg, myVBScripts As String
        Dim destcomdbpath, srccomdbpath As String
        Dim refErr As String
        Dim fso As New Scripting.FileSystemObject
        Dim olddatatype As Byte


        If ExeRunningInHiddenMode <> 7 Then
            ' When other client PCs are running the application, message 1490 asks the user to
            ' confirm. A No answer cancels with False before anything is touched.
            If AppRunninginAnyClientPC(CurUserAPPpath, False, False) = True Then
                If MsgWelrezo("1490", "", "", "") = vbNo Then
                    SQLTOACCESSConversion = False
                    Exit Function
                End If
            End If
        End If

        'MIS
        srccomdbpath = data_folder_path & "\otherdata\StaticMIS.mdb"
        ' A missing MIS or StaticMIS mdb is first created from the template database.
        destcomdbpath = data_folder_path & "\otherdata\" & MISMDBname

        If fso.FileExists(destcomdbpath) = False Then
            Call CreateDBByCopyingTemplateDB(destcomdbpath, "")
        End If

        If fso.FileExists(srccomdbpath) = False Then
            Call CreateDBByCopyingTemplateDB(srccomdbpath, "")
        End If

        ' DatabaseType is switched to 0 before the table builders run. The previous value is kept
        ' and passed to ChangemdbDatatype as the source type.
        olddatatype = DatabaseType
        DatabaseType = 0

        Call Create_Tables_Fields_MIS(destcomdbpath, "", False)
        ' StaticMIS is rebuilt and converted only when the program is not hidden: mode 0.
        If ExeRunningInHiddenMode = 0 Then
            Call Create_Tables_Fields_StaticMIS(srccomdbpath, "", False)
        End If

        ' MergeFailed starts as True and is passed by reference, so the caller learns the final
        ' state set during the copy.
        MergeFailed = True
        ' A failed copy returns False before any drop, so the SQL Server databases stay in place.
        If ChangemdbDatatype(destcomdbpath, ConCommonMIS, olddatatype, MergeFailed, 1, 2) = False Then
            SQLTOACCESSConversion = False
            Exit Function
        End If

        If ExeRunningInHiddenMode = 0 Then
            'MIS
            If ChangemdbDatatype(srccomdbpath, ConStaticMIS, olddatatype, MergeFailed, 1, 2) = False Then
                SQLTOACCESSConversion = False
                Exit Function
            End If
        End If

        '    ''*******************************************************************************
        'MIS
        Call Delete_SQLSBAfterconversion("", "")


        ' The SQL Server databases are dropped only after the copies succeed: MIS first through
        ' the defaults, then StaticMIS by name in mode 0.
        If ExeRunningInHiddenMode = 0 Then
            Call Delete_SQLSBAfterconversion("", StaticMIS_SQLDbName)
            'MIS
            ConStaticMIS = New ADODB.Connection
        End If

        ' The fresh MIS connection object is then set up again for the Access file by
        ' CopyMISToUserpath and SetMisConnection.
        ConCommonMIS = New ADODB.Connection
        Call frmmain.CopyMISToUserpath("", False)
        Call SetMisConnection("")

        fso = Nothing
        Exit Function

LOCAL_ErrHandler:
        fso = Nothing
        SQLTOACCESSConversion = False
        refErr = Err.Description & Space(10) & "SQLTOACCESSConversion"
        msglog(refErr, False, True)
        Exit Function
    End Function

    Public Function avoiduser_action(ByVal event_name As String) As Boolean
        Try
            avoiduser_action = False
            ' An open linked window or a nonzero subwindow loop index blocks the action at once.
            If LinkedwindowOpen = 1 Then
                GoTo avoid_action
            End If
            If SwRowNumLoopIndx <> 0 Then
                GoTo avoid_action
            End If

            ' When neither flag is set, the action is blocked only while a convertor import is
            ' running. Otherwise the function returns False.
            If IsConvertorImport() = False Then
                Exit Function
            End If

' Both jumps and the import case end here. True tells the caller to skip the action, and the
' current flag values are logged.
avoid_action:
            avoiduser_action = True
            msglog("Can't process your action Some other Process is going on!  : " & event_name & "," & "LinkedwindowOpen :" & CStr(LinkedwindowOpen) & "," & "SwRowNumLoopIndx :" & CStr(SwRowNumLoopIndx) & "," & "importall :" & CStr(importall), False, True)

        Catch ex As Exception
            msglog(Err.Description & Space(10) & "avoiduser_action", False, True)
        End Try

    End Function

    Public Sub PrepareSubtableNameDict()

        Dim filename As String
        Dim hide As Boolean
        Dim tempheaderarray() As String
        Dim header As String
        Dim maxcol As Short
        Dim curr_details As String
        Dim tempmsfg As AxwingridCAERPV1.Axwingrid
        Try
            ' The name dictionary is built only once, and only when GST_Software is 0.
            If GST_Software = 0 Then
                If Dict_SubtableNames Is Nothing Then
                    ''To handle case for which subwindowlist.txt (But when multiple complete formula of option is there then still we can have multiple sw with same complete formula)		
                    Dim filenum As Integer
                    ' A spare grid is loaded at the next control-array index as scratch space for
                    ' the file reader and unloaded afterwards.
                    filenum = frmmain.MsfgInter.UBound + 1
                    frmmain.MsfgInter.Load(filenum)
                    frmmain.MsfgInter(filenum).Name = getArrayGridname((frmmain.MsfgInter(filenum).Name), filenum)
                    frmmain.MsfgInter(filenum).Rows = 0
                    frmmain.MsfgInter(filenum).Cols = 2
                    filename = curdir1 & "\Miscdb\Subwindownames.txt"
                    hide = False
                    maxcol = 2
                    header = ""
                    curr_details = ""
                    ' Subwindownames.txt is read as two columns. Dict_SubtableNames goes in as the
                    ' last argument, and this call is the only place here that can fill it.
                    FileReadWrite(filename, hide, maxcol, header, "RA", tempheaderarray, "", frmmain.MsfgInter(filenum), "", curr_details, False, False, "getfromfile", True, Dict_SubtableNames)
                    frmmain.MsfgInter.Unload(filenum)
                End If
            End If

        Catch ex As Exception
            msglog(Err.Description & Space(10) & "PrepareSubtableNameDict", False, True)
        End Try
    End Sub

    Public Sub PrepareSubtableMismatchDetailsDict()
        Dim i As Integer
        Dim hidegrid As winhidegrid
        Dim tempheaderarray(25) As String
        Dim curr_details As String
        Try
            ' A winhidegrid is used as the read target because the reader cannot take the
            ' dictionary for this file.
            hidegrid = New winhidegrid  ''using because of dict object..Can't pass dict object to winhidegrid
            ' The mismatch dictionary is built only for GST_Software 0 with assessment year 2024.
            If (GST_Software = 0 And ay_First_part = 2024) Then
                If Dict_SubtableMisDetails Is Nothing Then
                    curr_details = ""
                    FileReadWrite(curdir1 & "\Miscdb\SubtableMismatchDetails.txt", False, 25, "", "RA", tempheaderarray, "", hidegrid, "", curr_details, False, False, "PrepareSubtableMismatchDetailsDict", False, Nothing)
                    ' The dictionary is created only after the file has been read into the hidden
                    ' grid.
                    Dict_SubtableMisDetails = New Dictionary(Of String, String)
                    Dict_SubtableMisDetails.Clear()
                    With hidegrid
                        For i = 0 To .Rows - 1
                            ' Only rows marked "Y" in column 5 are kept, keyed by the trimmed,
                            ' upper-cased column 0. A duplicate key makes Add throw, leaving the
                            ' dictionary partly filled; because it is no longer Nothing, it is
                            ' never rebuilt.
                            If UCase(Trim(.TextMatrix(i, 5))) = "Y" Then ''mark_y_if_error_for_welrezo column is 5th in Subtable mismatch details txt file
                                Dict_SubtableMisDetails.Add(UCase(Trim(.TextMatrix(i, 0))), .TextMatrix(i, 5))
                            End If
                        Next i
                    End With
                End If
            End If


            hidegrid = Nothing
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "PrepareSubtableMismatchDetailsDict", False, True)
        End Try
    End Sub

    Public Sub SubtableMatched(ByVal SubtableName As String, ByVal msfg As AxwingridCAERPV1.Axwingrid, ByRef error_subtable_list As String, ByRef subtable_list As String, ByVal subtablewithindex As String, Optional ByVal PYImport As Boolean = False, Optional ByVal rw As Integer = 0)
        Try
            Dim RowIndex As Integer, row_value As String = "", col_header As String = "", status As Byte
            Dim sArr() As String, sHeader() As String

            col_header = ""
            ' Subtables without an entry add nothing to either list. Each entry lists accepted
            ' headers separated by "$&$", and each header may carry "$CELL$row,col".
            If Dict_SubtableNames.TryGetValue(UCase(Trim(SubtableName)), col_header) Then
                sArr = Split(col_header, "$&$")
                Dim iCol As Integer, rwOfCell As Integer, colOfCell As Integer = 1
                For iCol = 0 To UBound(sArr)
                    sHeader = Split(sArr(iCol), "$CELL$")
                    ' Without a cell part the header is read from row 0, column 1.
                    rwOfCell = 0 : colOfCell = 1
                    If UBound(sHeader) > 0 Then
                        ' The row is the text before the comma and the column the text after it.
                        ' Val turns non-numeric parts into 0. A cell part with no comma makes Mid
                        ' fail, and the catch logs it.
                        rwOfCell = Val(Mid(sHeader(1), 1, InStr(1, sHeader(1), ",") - 1))
                        colOfCell = Val(Mid(sHeader(1), InStr(1, sHeader(1), ",") + 1))
                    End If
                    ' For previous-year imports, the caller's row offset rw is added to the row of
                    ' every header cell.
                    If PYImport Then
                        rwOfCell = rwOfCell + rw    'This is ok in this way as errpos[0] contains maxrow used in subtables as calculated in calculate as does not contain totals
                    End If
                    ' The first accepted header equal to its cell, ignoring case and spaces,
                    ' counts as a match, and the loop stops.
                    If UCase(Trim(sHeader(0))) = UCase(Trim(msfg.TextMatrix(rwOfCell, colOfCell))) Then
                        status = 1
                        Exit For
                    End If
                    ' The text of each checked cell that did not match is collected with "#"
                    ' separators.
                    row_value = row_value & Trim(msfg.TextMatrix(rwOfCell, colOfCell)) & "#"
                Next
                ' For example, the entry "Gross$CELL$2,3$&$Pay" with cells (2,3)="Net" and
                ' (0,1)="Amt" appends "[name|Net#Amt#|Gross$CELL$2,3$&$Pay]," to the error list
                ' and "name|" to the subtable list.
                If status <> 1 Then
                    error_subtable_list = error_subtable_list & "[" & subtablewithindex & "|" & row_value & "|" & col_header & "]" & ","
                    subtable_list = subtable_list & subtablewithindex & "|"
                End If
            End If
            Erase sHeader
            Erase sArr
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "SubtableMatched", False, True)
        End Try
    End Sub

    Public Sub write_sw_name_in_grid(ByVal msfg As AxwingridCAERPV1.Axwingrid, ByVal sw_name As String)
        Try
            ' The name is written into the ±W± argument of cell (0,20) only when that argument is
            ' empty, so the first name written is kept.
            If Trim(GetOrSetArgValue(msfg.TextMatrix(0, 20), "±W±", "±W±", "", False, "")) = "" Then
                ' Any "+" suffix is dropped, so "Salary+2" is stored as "Salary".
                If InStr(1, sw_name, "+") > 0 Then
                    sw_name = Mid(sw_name, 1, InStr(1, sw_name, "+") - 1)
                End If
                msfg.TextMatrix(0, 20) = GetOrSetArgValue(msfg.TextMatrix(0, 20), "±W±", "±W±", "", True, Trim(sw_name))
            End If
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "write_sw_name_in_grid", False, True)
        End Try
    End Sub

End Module
