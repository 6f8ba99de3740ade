' Manages the MIS SQL Server databases and the tables around them. It covers busy-lock messages,
' connection strings, creating and restoring databases, finding database file folders and checking
' whether a database exists. It also records deleted MIS rows in the restore grid and keeps the
' per-assessee rows of extra MIS tables in step with an assessee's PAN. createNewDb, RestoreDb and
' CheckDbExist work through a connection to master, and createNewDb and RestoreDb open it with
' GetConStr("Master"). Each routine catches its own errors, passes the error text with its routine
' name to msglog, and closes any recordset or connection it opened.
Imports ADODB

Partial Module modFunction4

    Public Sub ShowDPBusyMsg(ByVal filename As String, ByVal sPCname As String)
        On Error GoTo ErrHand
        Dim OpName = "", msgstring = "", ErrorFlag As String = "", Errmsg As String = ""
        ' The lock file name is trimmed and upper-cased before matching, so "conrecmislock.txt "
        ' selects the same text as "CONRECMISLOCK.TXT". Any name not listed falls to the generic
        ' data-path text in the Else branch.
        If UCase(Trim(filename)) = "CONPYMASSIMPO.TXT" Then
            OpName = "Previous year mass import process is going on"
        ElseIf UCase(Trim(filename)) = "CONTDSXMLIMPO.TXT" Then
            OpName = "TDS xml import process is going on"
        ElseIf UCase(Trim(filename)) = "CONRECMISLOCK.TXT" Then
            OpName = "MIS recreation process is going on"
        ElseIf UCase(Trim(filename)) = "CONEXPORTTDSLOCK.TXT" Then
            OpName = "TDS export process is going on"
        ElseIf UCase(Trim(filename)) = "CONEFILNGSTAUSALLLOCK.TXT" Then
            OpName = "Downloading of e-Return processing status of all assessee is going on"
        ElseIf UCase(Trim(filename)) = "CONMASSADVANCETAXLOCK.TXT" Then
            OpName = "Mass Advance Tax Planner window is kept open"
        ElseIf UCase(Trim(filename)) = "CONALLFILESSETTINGSLOCK.TXT" Then
            OpName = "Under 'Tools' menu, 'Settings' window is kept open"
        ElseIf UCase(Trim(filename)) = "CONPERMINFOLOCK.TXT" Then
            OpName = "Under 'View' menu, 'Permanent Info' window is kept open"
        ElseIf UCase(Trim(filename)) = "CONDATECHNAGELOCK.TXT" Then
            OpName = "Under 'Tools' menu, 'Change Due Dates' window is kept open"
        ElseIf UCase(Trim(filename)) = "CONVIEWOPTIONSLOCK.TXT" Then
            OpName = "Under 'Tools' menu, 'Options' window is kept open"
        ElseIf UCase(Trim(filename)) = "MASSPAN.TXT" Then
            OpName = "Mass PAN Validation process is going on"
        Else
            OpName = "Data-path related feature is being used"
        End If
        ' The placeholder names and the values are both joined with "|", and each value lines up
        ' by position with its placeholder: OpName fills msgStr and sPCname fills sPCname.
        msgstring = "msgStr|sPCname"
        Errmsg = OpName + "|" + sPCname
        modTB.MsgWelrezo("1221", msgstring, Errmsg, ErrorFlag)
        Exit Sub
ErrHand:
        Errmsg = Err.Description + Space(10) + "ShowDPBusyMsg"
        msglog(Errmsg, False, True)
    End Sub

    Public Function GetConStr(ByVal dbname As String) As String
        On Error GoTo ErrHand
        Dim Constr As String = ""
        ' Connection text comes from GetSQLConstrFrmSettingValues with fixed flags. If that call
        ' raises an error, the handler below returns Constr, which is still the empty string.
        Return GetSQLConstrFrmSettingValues(dbname, False, Nothing, False)
ErrHand:
        Call msglog(Err.Description + Space(10) + "GetConStr", False, True)
        Return Constr
    End Function

    Public Sub SaveDeletedRows(ByVal rstmis As ADODB.Recordset, Optional ByRef RecordEmpty As Boolean = False, Optional ByRef Reason As String = "")
        On Error GoTo ErrHand
        Dim path As String
        Dim Errmsg As String
        ' A blank row is added to the grid before any path is read, so a row stays in the grid
        ' even when no path is found. NewsIndex then points at that new last row.
        frmmisrestore.MSFG_dele_Rows.AddItem("")
        Dim NewsIndex As Integer = frmmisrestore.MSFG_dele_Rows.Rows - 1
        Dim strGetFileName() As String, ColIndex As Integer, SBUBIER As Integer
        If Not RecordEmpty Then
            ' FilePath2 is used first. FilePath1 is read only when FilePath2 is DBNull, and if
            ' both are DBNull the new row stays blank.
            If Not IsDBNull(rstmis.Fields("FilePath2").Value) Then
                path = rstmis.Fields("FilePath2").Value
                ' The $DataPath$ token is matched without regard to case and replaced with
                ' data_folder_path, which turns a stored relative path into a full one.
                If InStr(1, path, "$DataPath$", vbTextCompare) > 0 Then
                    path = Replace(path, "$DataPath$", data_folder_path, , , vbTextCompare)
                End If
                frmmisrestore.MSFG_dele_Rows.TextMatrix(NewsIndex, 0) = path
                frmmisrestore.MSFG_dele_Rows.TextMatrix(NewsIndex, 1) = Reason
            ElseIf Not IsDBNull(rstmis.Fields("FilePath1").Value) Then
                path = rstmis.Fields("FilePath1").Value
                ' Only the text after the first "?" is kept. For example, "x?$DataPath$\a.txt"
                ' becomes "$DataPath$\a.txt", and the token is then expanded below.
                If InStr(1, path, "?", vbBinaryCompare) > 0 Then
                    path = Mid(path, InStr(1, path, "?", vbBinaryCompare) + 1)
                End If
                If InStr(1, path, "$DataPath$", vbTextCompare) > 0 Then
                    path = Replace(path, "$DataPath$", data_folder_path, , , vbTextCompare)
                End If
                frmmisrestore.MSFG_dele_Rows.TextMatrix(NewsIndex, 0) = path
                frmmisrestore.MSFG_dele_Rows.TextMatrix(NewsIndex, 1) = Reason
            End If
        Else
            ' When there is no record, the path is read from the grid instead. Header row 0 is
            ' searched for a column titled FILEPATH1, and its value is taken from grid row 2.
            For SBUBIER = 0 To MDIItax.msfgMISData.Cols - 1
                If Trim(UCase(MDIItax.msfgMISData.TextMatrix(0, SBUBIER))) = "FILEPATH1" Then
                    If Trim(MDIItax.msfgMISData.TextMatrix(2, SBUBIER)) <> "" Then
                        ' The cell must hold at least two "|"-separated parts, because only
                        ' element 1 is used as the path. For "k|x?$DataPath$\f.txt", that element
                        ' is "x?$DataPath$\f.txt".
                        strGetFileName = Split(MDIItax.msfgMISData.TextMatrix(2, SBUBIER), "|")
                        If MDIItax.msfgMISData.TextMatrix(2, SBUBIER) = "" Then
                            ColIndex = -1
                        Else
                            ColIndex = UBound(strGetFileName)
                        End If
                        If Trim(strGetFileName(1)) <> "" Then
                            If InStr(1, strGetFileName(1), "?", vbBinaryCompare) > 0 Then
                                strGetFileName(1) = Mid(strGetFileName(1), InStr(1, strGetFileName(1), "?", vbBinaryCompare) + 1)
                            End If
                            If InStr(1, strGetFileName(1), "$DataPath$", vbTextCompare) > 0 Then
                                strGetFileName(1) = Replace(strGetFileName(1), "$DataPath$", data_folder_path, , , vbTextCompare)
                            End If
                            frmmisrestore.MSFG_dele_Rows.TextMatrix(NewsIndex, 0) = strGetFileName(1)
                            frmmisrestore.MSFG_dele_Rows.TextMatrix(NewsIndex, 1) = Reason
                        End If
                    End If
                    ' The search stops at the first FILEPATH1 column, whether or not it held a
                    ' path.
                    Exit For
                End If
            Next
        End If

        Exit Sub
ErrHand:
        Errmsg = Err.Description + Space(10) + "SaveDeletedRows"
        msglog(Errmsg, False, True)
    End Sub

    ''' <summary>
    ''' The routine always returns Nothing; its real outputs are the database writes and MsgAction.
    ''' Because MsgAction is ByRef, a caller can pass the same variable across several tables so the
    ''' user is asked only once. extraTabl is placed into the SQL exactly as given, so it must
    ''' already be a valid table name, with or without brackets.
    ''' </summary>
    Public Function Update_Each_MISExtraTables(ByVal extraTabl As String, ByVal Name As String, ByVal PAN As String, ByVal Asskey As String, Optional ByVal bPanPresentinFile As Boolean = False, Optional ByRef MsgAction As Byte = MsgReturn._NotApplicable) As Object
        Dim rstExtr As ADODB.Recordset, rstExtr2 As ADODB.Recordset, StrVal As String, emptyCarr As String = "", Errmsg As String = ""
        On Error GoTo ErrHand
        Update_Each_MISExtraTables = Nothing
        rstExtr = New ADODB.Recordset
        rstExtr.Open("Select * from " & extraTabl & " where AssesseeKey='" & Replace(Asskey, "'", "''") & "'", ConCommonMIS, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
        ' No row exists yet for this AssesseeKey. If the file has no PAN, nothing is changed.
        If rstExtr.EOF And rstExtr.BOF Then
            If Not bPanPresentinFile Then
                rstExtr.Close()
                rstExtr = Nothing
                Exit Function
            End If
            rstExtr.Close() 'to check if PAN exist with other assessee key
            rstExtr.Open("Select * from " & extraTabl & " where PAN='" & Replace(PAN, "'", "''") & "'", ConCommonMIS, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
            ' If no row carries this PAN, a new row is added for the key. Otherwise the first row
            ' found with the PAN is handed over to this assessee key.
            If rstExtr.EOF And rstExtr.BOF Then
                rstExtr.AddNew()
                rstExtr.Fields("AssesseeKey").Value = Asskey
            Else
                rstExtr.Fields("AssesseeKey").Value = Asskey
            End If
        Else
            ' A row exists but the file no longer has a PAN, so that assessee's row is deleted.
            If Not bPanPresentinFile Then
                rstExtr.Delete()
                rstExtr.Close()
                rstExtr = Nothing
                Exit Function
            End If
            rstExtr2 = New Recordset
            ' This looks for other assessees that already hold the same PAN, which would leave the
            ' PAN on more than one key.
            rstExtr2.Open("Select * from " & extraTabl & " where PAN='" & Replace(PAN, "'", "''") & "' and  AssesseeKey<>'" & Replace(Asskey, "'", "''") & "'", ConCommonMIS, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
            If Not (rstExtr2.EOF) And Not (rstExtr2.BOF) Then
                ' The user is asked only when no earlier answer was passed in. Brackets are
                ' removed from the table name before it is shown in message 1175.
                If MsgAction = MsgReturn._NotApplicable Then
                    StrVal = extraTabl
                    If InStr(1, StrVal, "[") > 0 Then
                        StrVal = Replace(StrVal, "[", "")
                    End If
                    If InStr(1, StrVal, "]") > 0 Then
                        StrVal = Replace(StrVal, "]", "")
                    End If
                    If modTB.MsgWelrezo("1175", "TableName", StrVal, emptyCarr) = msgButton.vbYesbutton Then
                        MsgAction = MsgReturn._Yes
                    End If
                End If
                If MsgAction = MsgReturn._Yes Then
                    ' Every row of rstExtr2 is deleted. rstExtr is requeried so the later field
                    ' writes and Update run against fresh data.
                    Do While Not rstExtr2.EOF
                        rstExtr2.Delete()
                        rstExtr2.MoveNext()
                    Loop
                    rstExtr.Requery()
                Else
                    ' Any answer other than Yes is stored as _No, and the routine leaves without
                    ' writing anything. A later call that reuses MsgAction then skips the question
                    ' and also writes nothing.
                    MsgAction = MsgReturn._No
                    rstExtr.Close()
                    rstExtr2.Close()
                    rstExtr2 = Nothing
                    rstExtr = Nothing
                    Exit Function
                End If

            End If
            rstExtr2.Close()
            rstExtr2 = Nothing
        End If
        rstExtr.Fields("NAME").Value = Name
        rstExtr.Fields("PAN").Value = PAN
        ' The write time is stored as text in the format dd-MMM-yyyy HH:mm:ss.
        rstExtr.Fields("Date_Time").Value = Format(Now(), "dd-MMM-yyyy HH:mm:ss")
        rstExtr.Update()
        rstExtr.Close()
        rstExtr = Nothing
        Exit Function


ErrHand:
        Errmsg = Err.Description + Space(10) + "Update_Each_MISExtraTables"
        msglog(Errmsg, False, True)
        close_recordsetcommon(rstExtr2, 0, 0, True)
        close_recordsetcommon(rstExtr, 0, 0, True)
    End Function

    Function validatedata_4ItrMIS(ByVal valu As String, ByVal DataType As String, Optional ByRef ISxmlVal As Boolean = False) As String
        On Error GoTo ErrHand
        Dim Leng As String, DType As Byte, i As Byte
        Dim Errmsg As String
        valu = Trim(valu)
        DataType = UCase(Trim(DataType))
        ' For "A(n)", the number between "A(" and the closing bracket sets the maximum length. For
        ' "A(50)", Mid(DataType, 3, 5 - 3) gives "50", and longer text is cut to 50 characters.
        ' "A(MAX)" and any value from XML are not cut.
        If InStr(1, DataType, "A(", vbTextCompare) = 1 Then
            If Not ISxmlVal Then
                Leng = Mid(DataType, 3, Len(DataType) - 3)
                If UCase(Leng) <> "MAX" Then
                    If Len(valu) > Val(Leng) Then
                        valu = Mid(valu, 1, Val(Leng))
                    End If
                End If
            End If
        ElseIf DataType = "N" Or DataType = "B" Then
            ' Non-numeric text becomes "". Int(x + 0.5) then rounds to a whole number, with halves
            ' going up: a value that reaches Int as 12.5 becomes 13, and -2.5 becomes -2.
            If Not IsNumeric(valu) Then valu = ""
            valu = val_clear_coma(valu)
            valu = Int(twoDigit_decimalNumber(Val(valu)) + 0.5)
        ElseIf DataType = "Z" Then
            ' For "Z", a numeric value is kept as text with no rounding, and anything else becomes
            ' "".
            If Not IsNumeric(valu) Then valu = ""
        ElseIf DataType = "D" Then
            valu = datevalidity(valu, DType, i)
            If (ISxmlVal) Then
                If valu <> "" Then
                    ' For XML output, a valid date is reformatted by passing the value followed by
                    ' ",yyyy-MM-dd)" to get_required_format.
                    valu = ModProcessFormula.get_required_format(valu & ",yyyy-MM-dd)")
                End If
            End If

        End If
        validatedata_4ItrMIS = valu
        Exit Function
ErrHand:
        Errmsg = Err.Description + Space(10) + "validatedata_4ItrMIS"
        msglog(Errmsg, False, True)
    End Function

    Public Function createNewDb(ByVal dbname As String, ByVal DBMdfPath As String, ByVal DBLdfPath As String, Optional ByVal RecoveryMode As String = "SIMPLE") As Boolean
        On Error GoTo ErrHand
        Dim mastercon As New ADODB.Connection, rst As New ADODB.Recordset, strsql As String, DBSize As String, DBLogSize As String
        Dim Errmsg As String
        DBSize = ""
        DBLogSize = ""
        rst = New ADODB.Recordset
        ' sysaltfiles stores size in 8 KB pages, so size*8 gives kilobytes. The first row read
        ' becomes the data file size and any later row becomes the log size.
        strsql = "select (size*8) as Size from sys.sysaltfiles where db_name(dbid)='model'"
        frmmain.openSqlConnection(GetConStr("Master"), mastercon, "createNewDb", False)
        rst.Open(strsql, mastercon, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
        If Not (rst.EOF) And Not (rst.BOF) Then
            rst.MoveFirst()
            Do While Not rst.EOF
                If DBSize = "" Then
                    DBSize = rst.Fields(0).Value.ToString & "KB"
                Else
                    DBLogSize = rst.Fields(0).Value.ToString & "KB"
                End If
                rst.MoveNext()
            Loop
        Else
            ' If the model database returns no rows, fixed sizes of 3072KB for data and 1024KB for
            ' the log are used.
            DBSize = "3072KB"
            DBLogSize = "1024KB"
        End If
        close_recordsetcommon(rst, 0, 0, True)
        ' xp_create_subdir creates the data folder and the log folder before CREATE DATABASE needs
        ' them.
        strsql = "declare @FilePath nvarchar(4000)" & vbNewLine &
                "set @FilePath = N'" & Replace(DBMdfPath, "'", "''") & "'" & vbNewLine &
                "EXEC master.dbo.xp_create_subdir @FilePath"
        mastercon.Execute(strsql)
        strsql = "declare @FilePath nvarchar(4000)" & vbNewLine &
                "set @FilePath = N'" & Replace(DBLdfPath, "'", "''") & "'" & vbNewLine &
                "EXEC master.dbo.xp_create_subdir @FilePath"
        mastercon.Execute(strsql)

        strsql = ""
        ' "]" is doubled inside the bracketed name and "'" is doubled inside the string literals,
        ' so a name with those characters stays one identifier. Full-text is disabled when it is
        ' installed, AUTO_CLOSE is turned off, and RecoveryMode is added to the SQL unquoted.
        strsql = "CREATE DATABASE [" & Replace(dbname, "]", "]]") & "] ON  PRIMARY " &
                "( NAME = '" & Replace(dbname, "'", "''") & "', FILENAME = N'" & Replace(DBMdfPath, "'", "''") & "\" & Replace(dbname, "'", "''") & ".mdf' , SIZE =" & DBSize & " , FILEGROWTH = 1024KB ) " &
                "LOG ON ( NAME = '" & Replace(dbname, "'", "''") & "_log', FILENAME = N'" & Replace(DBLdfPath, "'", "''") & "\" & Replace(dbname, "'", "''") & "_log.ldf' , SIZE = " & DBLogSize & " , FILEGROWTH = 10%) " &
                "IF (1 = FULLTEXTSERVICEPROPERTY('IsFullTextInstalled')) begin EXEC [" & Replace(dbname, "]", "]]") & "].[dbo].[sp_fulltext_database] @action = 'disable'end " &
                "ALTER DATABASE [" & Replace(dbname, "]", "]]") & "] SET AUTO_CLOSE OFF " &
                "ALTER DATABASE [" & Replace(dbname, "]", "]]") & "] SET RECOVERY " & RecoveryMode
        mastercon.Execute(strsql)
        ' The result is True only after every statement has run. Any error sends control to the
        ' handler, which returns False.
        createNewDb = True
        mastercon.Close()
        mastercon = Nothing
        Exit Function
ErrHand:
        createNewDb = False
        Errmsg = Err.Description + Space(10) + "createNewDb"
        msglog(Errmsg, False, True)
        close_adodbconnection_common(mastercon, True)
        close_recordsetcommon(rst, 0, 0, True)
    End Function

    Public Sub GetFilePaths(ByVal ConDb As ADODB.Connection, ByRef DBMdfPath As String, ByRef DBLdfPath As String)
        On Error GoTo ErrHand
        Dim rst As New ADODB.Recordset, Path As String
        Dim Errmsg As String

        Path = ""
        ' The query reads sys.database_files of whichever database ConDb is connected to. For each
        ' .mdf or .ldf file, the folder is the text before the last backslash: "D:\Data\X.mdf"
        ' gives "D:\Data".
        rst.Open("select * from sys.database_files", ConDb, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockReadOnly)
        Do While Not rst.EOF
            If Not IsDBNull(rst.Fields("physical_name").Value) Then
                Path = rst.Fields("physical_name").Value
                If InStr(1, Path, ".ldf", vbTextCompare) > 0 Then
                    ' If no file of a kind is found, the matching ByRef output keeps the value the
                    ' caller passed in.
                    DBLdfPath = Mid(Path, 1, InStrRev(Path, "\") - 1)
                ElseIf InStr(1, Path, ".mdf", vbTextCompare) > 0 Then
                    DBMdfPath = Mid(Path, 1, InStrRev(Path, "\") - 1)
                End If
            End If
            rst.MoveNext()
        Loop
        rst.Close()
        rst = Nothing
        Exit Sub
ErrHand:
        Errmsg = Err.Description + Space(10) + "GetFilePaths"
        msglog(Errmsg, False, True)
        close_recordsetcommon(rst, 0, 0, True)
    End Sub

    Public Function RestoreDb(ByVal backupPath As String, ByRef dbname As String, ByVal DBMdfPath As String, ByVal DBLdfPath As String, Optional ByRef Errmsg As String = "") As Boolean
        On Error GoTo ErrHand
        Dim mastercon As New ADODB.Connection, Path As String, sqllogfile As String, sqldatafile As String, strsql As String
        Dim rst As New ADODB.Recordset
        Dim LogMsg As String
        sqllogfile = ""
        sqldatafile = ""
        frmmain.openSqlConnection(GetConStr("Master"), mastercon, "RestoreDb", False)
        ' FILELISTONLY lists the files inside the backup. The physical name's extension picks out
        ' the logical names of the data file and the log file, which the MOVE clauses below need.
        rst.Open("RESTORE FILELISTONLY FROM DISK = '" & Replace(backupPath, "'", "''") & "'", mastercon, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockReadOnly)
        Do While Not rst.EOF
            If Not IsDBNull(rst.Fields("physicalname").Value) Then
                Path = rst.Fields("physicalname").Value
                If InStr(1, Path, ".ldf", vbTextCompare) > 0 Then
                    sqllogfile = rst.Fields("LogicalName").Value
                ElseIf InStr(1, Path, ".mdf", vbTextCompare) > 0 Then
                    sqldatafile = rst.Fields("LogicalName").Value
                End If
            End If
            rst.MoveNext()
        Loop
        rst.Close()
        ' FILE = 1 restores the first backup set in the file. The MOVE clauses place the files at
        ' DBMdfPath\dbname.mdf and DBLdfPath\dbname_log.ldf, whatever their paths were when the
        ' backup was taken.
        strsql = "RESTORE DATABASE [" & Replace(dbname, "]", "]]") & "] FROM  DISK = N'" & Replace(backupPath, "'", "''") & "'" &
                 " WITH  FILE = 1,  MOVE N'" & Replace(sqldatafile, "'", "''") & "' TO N'" & Replace(DBMdfPath, "'", "''") & "\" & Replace(dbname, "'", "''") & ".mdf',  " &
                 "MOVE N'" & Replace(sqllogfile, "'", "''") & "' TO N'" & Replace(DBLdfPath, "'", "''") & "\" & Replace(dbname, "'", "''") & "_log.ldf',  NOUNLOAD,  STATS = 10;"
        mastercon.Execute(strsql)
        RestoreDb = True
        rst = Nothing
        mastercon.Close()
        mastercon = Nothing
        Exit Function
ErrHand:
        ' The caller gets the bare error text through Errmsg, while the log entry also names the
        ' routine.
        Errmsg = Err.Description
        LogMsg = Err.Description + Space(10) + "RestoreDb"
        msglog(LogMsg, False, True)
        close_adodbconnection_common(mastercon, True)
        close_recordsetcommon(rst, 0, 0, True)
    End Function

    Public Function CheckDbExist(ByRef dbname As String, ByRef MasterCon As ADODB.Connection) As Boolean
        On Error GoTo ErrHand
        Dim rst As New ADODB.Recordset
        Dim Errmsg As String
        ' database_id > 4 leaves out SQL Server's four system databases, and distribution
        ' databases are also excluded. A database whose name contains ReportServer is skipped only
        ' when it also has the Latin1_General_CI_AS_KS_WS collation.
        rst.Open("SELECT * FROM sys.databases WHERE database_id > 4 and (name NOT LIKE '%ReportServer%' OR collation_name <> 'Latin1_General_CI_AS_KS_WS') and is_distributor <> 1 and name='" & Replace(dbname, "'", "''") & "'", MasterCon, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockReadOnly)
        ' The result stays False when no row matches or when an error is raised.
        If Not rst.EOF Then CheckDbExist = True
        close_recordsetcommon(rst, 0, 0, True)
        Exit Function
ErrHand:
        Errmsg = Err.Description + Space(10) + "CheckDbExist"
        msglog(Errmsg, False, True)
        close_recordsetcommon(rst, 0, 0, True)
    End Function

End Module
