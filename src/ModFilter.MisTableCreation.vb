' Creates database tables for the MIS and related stores, on SQL Server or Access depending on bit
' 1 of DatabaseType. CREATE_TABLE_MIS builds a CREATE TABLE statement from the columns of a
' formula recordset. CREATE_TABLE_PCW tells that a table is missing from the error raised when
' opening it, and then creates it. Create_Tables_Fields_MIS opens one connection and uses it for
' every step. With it, it makes sure the per-year Efiling, Others_Efiling, MISAddlData and
' MISUpdationLog tables exist, adds fields to the ones already present, and then runs row clean-up
' routines. CreateDBByCopyingTemplateDB makes a new Access file from a template when the path does
' not yet exist.
Option Strict Off
Option Explicit On

Imports ADODB
Imports Microsoft.VisualBasic.Compatibility
Partial Module ModFilter


    ''' <summary>
    ''' Returns a status text rather than raising: "Table created successfully", "Table already
    ''' exist" or "Database error". Field names of RsFormula become column names. Its row whose
    ''' AssesseeKey is ZeroReplace gives each column's year range, and its SqlDatatype or Datatype
    ''' row gives each column's type. A recordset passed in is left open, while one opened here is
    ''' closed before returning.
    ''' </summary>
    Public Function CREATE_TABLE_MIS(ByRef Table_name As String, _
                                     ByRef TempConMIS As ADODB.Connection, _
                                     ByRef RsFormula As ADODB.Recordset, _
                                     ByRef AYstr As Integer) As String

        On Error GoTo ERR1
        Dim strExecute As String
        Dim i As Integer
        Dim KillRs As Byte
        Dim ColumnDef As String
        Dim msg As String
        Dim flag As Byte
        Dim dbtype_temp As Byte
        ' dbtype_temp is 1 only on SQL Server with a positive AYstr. With AYstr of 0, the
        ' existence check uses the Access form.
        If (DatabaseType And 1) = 1 And AYstr > 0 Then
            dbtype_temp = 1
        Else
            dbtype_temp = 0
        End If
        Dim AccVarErr As String

        ' Nothing is built when the table already exists; the function only reports it.
        If CheckTableExist(TempConMIS, Table_name, dbtype_temp) = False Then

            If RsFormula Is Nothing Then

                RsFormula = New ADODB.Recordset
                ' With no recordset supplied, the whole formula table is read over conothers, and
                ' KillRs marks it to be closed here.
                RsFormula.Open("Select * from " & Formula_Tbl, conothers, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                KillRs = 1
            End If
            If (DatabaseType And 1) = 1 Then
                ' The first field is always the leading column, with a fixed type and no year
                ' check, so the loop below starts at index 1.
                strExecute = "create table " & Table_name & "(" & Trim(RsFormula.Fields.Item(0).Name) & " " & "varchar(50) , "
            Else
                strExecute = "create table " & Table_name & "(" & Trim(RsFormula.Fields.Item(0).Name) & " " & "text(255) , "
            End If

            For i = 1 To RsFormula.Fields.Count - 1
                flag = 0
                ColumnDef = ""
                ' Each field seeks again from the first row, because the previous pass left the
                ' cursor on the data type row. Find with direction 1 searches forward.
                RsFormula.MoveFirst()
                RsFormula.Find("AssesseeKey='ZeroReplace'",, 1)

                If (Not IsDBNull(RsFormula.Fields(i).Value)) AndAlso Trim((RsFormula.Fields(i).Value)) <> "" Then

                    ' A non-blank year range that does not cover AYstr sets flag, so the column is
                    ' left out of the table. A null or blank range keeps the column.
                    If (YearRangeValied(AYstr, Trim(RsFormula.Fields(i).Value))) = False Then flag = 1

                End If
                If flag = 0 Then
                    RsFormula.MoveFirst()
                    If (DatabaseType And 1) = 1 Then

                        RsFormula.Find("AssesseeKey='SqlDatatype'",, 1)
                    Else
                        RsFormula.Find("AssesseeKey='Datatype'",, 1)
                    End If


                    ' The column named PrimaryKey ignores the data type row and always gets a
                    ' 255-character key column.
                    If RsFormula.Fields(i).Name = PrimaryKey Then

                        If (DatabaseType And 1) = 1 Then
                            ColumnDef = "varchar(255) primary key"
                        Else
                            ColumnDef = "text(255) primary key"
                        End If

                    Else
                        ' A null or empty type falls back to a 255-character text column, in the
                        ' form of the database type.
                        If IsDBNull(RsFormula.Fields(i).Value) = False Then ColumnDef = RsFormula.Fields(i).Value
                        If (DatabaseType And 1) = 1 Then


                            If ColumnDef = "" Then
                                ColumnDef = "varchar(255)"
                            End If
                        Else

                            If ColumnDef = "" Then
                                ColumnDef = "text(255)"
                            End If
                        End If

                    End If
                    ' Every kept column is appended with a trailing comma, for example "Amt
                    ' money,".
                    strExecute = strExecute & Trim(RsFormula.Fields(i).Name) & " " & ColumnDef & ","

                End If
            Next

            If KillRs = 1 Then

                RsFormula.Close()
            End If
            ' Cuts at the last comma to drop the trailing one. For example, "create table T(Key
            ' varchar(50) , Amt money," becomes "create table T(Key varchar(50) , Amt money", and
            ' ")" then closes it. If every column was skipped, the comma after the first column is
            ' the one removed.
            strExecute = Mid(strExecute, 1, InStrRev(strExecute, ",") - 1)
            strExecute = strExecute & ")"
            Call TempConMIS.Execute(strExecute)

            ' On Access the connection is closed and reopened with the same connection string, so
            ' the caller gets TempConMIS back open after the table is created.
            If Not ((DatabaseType And 1) = 1) Then
                TempConMIS.Close()
                TempConMIS.ConnectionString = TempConMIS.ConnectionString
                TempConMIS.Open()
            End If
            CREATE_TABLE_MIS = "Table created successfully"
            Exit Function
        Else
            CREATE_TABLE_MIS = "Table already exist"
            Exit Function
        End If


' Any error, including one from Find or Execute, ends here. The error text is logged with the
' function name, and the caller only sees "Database error".
ERR1:
        msg = "Database error"
        AccVarErr = Err.Description & Space(10) & "CREATE_TABLE_MIS"
        Call msglog(AccVarErr, False, True)

        ' Only a recordset opened by this function is closed; a caller's recordset is left alone.
        If KillRs = 1 Then

            close_recordsetcommon(RsFormula, 0, 0, True)

        End If
        CREATE_TABLE_MIS = msg

    End Function

    ''' <summary>
    ''' Checks for Table_name by opening it: success means the table exists, and the error path
    ''' handles creating it. IsSqlTable connects with the SQL Server string, which is filled only
    ''' when bit 1 of DatabaseType is set. Otherwise Db_name is opened as Access, defaulting to
    ''' Userlist.mdb in the Miscdb folder.
    ''' </summary>
    Public Function CREATE_TABLE_PCW(ByRef Table_name As String, Optional ByRef strTable_structure As String = "", Optional ByRef Db_name As String = "", Optional ByRef IsSqlTable As Boolean = False) As String

        On Error GoTo ERR1
        Dim TempCon As ADODB.Connection
        Dim rs As ADODB.Recordset
        Dim CREATED As String
        Dim ConStr As String = ""
        Dim AccVarErr As String

        Dim dbtype_temp As Byte
        If (DatabaseType And 1) = 1 Then
            dbtype_temp = 1
            ConStr = GetSQLConstrFrmSettingValues("", False, Nothing, False)
        End If

        TempCon = New ADODB.Connection
        rs = New ADODB.Recordset

        If Db_name = "" Then Db_name = Miscdb_Folder_Path & "\Userlist.mdb"
        If IsSqlTable Then

            TempCon.ConnectionString = Trim(ConStr)
            TempCon.Open()
        Else
            If OpenDBConnection_Common(TempCon, Db_name, False, False, -1, True, 0, False, False, "CREATE_TABLE_PCW") = False Then
                CREATE_TABLE_PCW = "Database error"
                Exit Function
            End If
        End If


        ' Open modes 2 and 3 are a dynamic cursor with optimistic locking; only whether the open
        ' succeeds matters here.
        rs.Open("select * from " & Table_name, TempCon, 2, 3)
        CREATED = "Table " & Table_name & " already exist"
        rs.Close()
        TempCon.Close()
        CREATE_TABLE_PCW = CREATED
        Exit Function
ERR1:
        If Err.Number = -2147217865 Then ' Table not exist
            ' Creation goes ahead only when the message matches the Jet missing-table text or, for
            ' SQL tables, contains "Invalid object name".
            If (InStr(1, Err.Description, "The Microsoft Jet database engine cannot find the input table or query") > 0 Or InStr(1, Err.Description, "Make sure it exists and that its name is spelled correctly.") Or (InStr(1, UCase(Err.Description), "INVALID OBJECT NAME", CompareMethod.Text) > 0 And IsSqlTable)) Then
                ' On Error GoTo -1 clears the active error so the new Err2 handler can take
                ' effect. Without it, a failure during creation would not be routed to Err2.
                On Error GoTo -1
                On Error GoTo Err2

                ' With no structure given, the table gets a single 60-character text column named
                ' list.
                If Trim(strTable_structure) = "" Then
                    TempCon.Execute("CREATE TABLE " & Table_name & "(list text(60));")
                Else
                    TempCon.Execute(strTable_structure)
                    TempCon.Close()

                End If
                ' Waits half a second after creating the table, before the connection and
                ' recordset are released.
                Sleep(500)
                CREATED = "Table " & Table_name & " created successfully"
            End If
        Else
            ' Any error other than the missing-table code is logged and reported as "Database
            ' error".
            CREATED = "Database error"
            AccVarErr = Err.Description & Space(10) & "CREATE_TABLE_PCW"
            Call msglog(AccVarErr, False, True)
        End If


        close_adodbconnection_common(TempCon, True)

        close_recordsetcommon(rs, 0, 0, True)

        CREATE_TABLE_PCW = CREATED
        Exit Function
' Failures during creation are logged with an "_extra" tag, and the function returns whatever
' status was set before the failure.
Err2:
        AccVarErr = Err.Description & Space(10) & "CREATE_TABLE_PCW_extra"
        Call msglog(AccVarErr, False, True)

        close_adodbconnection_common(TempCon, True)

        close_recordsetcommon(rs, 0, 0, True)
        CREATE_TABLE_PCW = CREATED
        Exit Function

    End Function

    ''' <summary>
    ''' Opens one connection, either SQL Server from settings or the Access file at MISPath, passes
    ''' it to every step and closes it at the end. For each per-year table family it creates the
    ''' tables that are missing. It collects the year ranges of existing ones into a pipe-separated
    ''' list, which is passed to CreateFiledsInEfilingTable in one call per family.
    ''' </summary>
    Public Sub Create_Tables_Fields_MIS(ByRef MISPath As String, Optional ByVal ibatch As String = "", Optional ByVal DoGST_EC_OTP As Boolean = False)

        On Error GoTo ERR1
        Dim k As Integer
        Dim VALUES_STR As String
        Dim Create_MIS_LOG_STAT As String
        Dim ay As String
        Dim EnableMisAdditionalTbl As String
        Dim dbtype_temp As Byte
        Dim rs1 As New ADODB.Recordset
        VALUES_STR = ""

        Dim TempCon As New ADODB.Connection

        Dim j As Integer
        Dim str As String
        str = ""

        If (DatabaseType And 1) = 1 Then
            dbtype_temp = 1
            TempCon.ConnectionString = GetSQLConstrFrmSettingValues("", False, Nothing, False)
            TempCon.Open()
        Else
            dbtype_temp = 0
            If OpenDBConnection_Common(TempCon, MISPath, False, False, -1, True, 0, False, False, "Create_Tables_Fields_MIS") = False Then Exit Sub
        End If

        ' Field creation on the main MIS tables runs first, through frmmain, on the same
        ' connection.
        frmmain.createfieldsmis(MISPath, False, TempCon)
        Dim PreviousAy As String
        Dim Old_ConstrayStrSql As String

        If GST_Software <> 1 Then
            ' The table name is Efiling followed by characters 3-4 and 8-9 of the year range, that
            ' is, the last two digits of each of its two years.
            PreviousAy = "Efiling" & Mid("2024-2025", 3, 2) & Mid("2024-2025", 8)
            If CheckTableExist(TempCon, PreviousAy, dbtype_temp) = False Then
                Old_ConstrayStrSql = GST_saral_Variables("efiling")
                createFilesForEfilingProcessingStatusCheck(MISPath, Old_ConstrayStrSql, "", "2024-2025")
            Else
                ' An existing table is not recreated. Its year range goes into VALUES_STR so that
                ' missing fields can be added to it afterwards.
                VALUES_STR = "2024-2025"
            End If
            ' For the previous year, the first year minus one gives the first pair of digits, and
            ' the current first year's last two digits give the second pair.
            PreviousAy = "Efiling" & Mid(CStr(Val(Mid("2024-2025", 1, 4)) - 1), 3, 2) & Mid("2024-2025", 3, 2)
            If CheckTableExist(TempCon, PreviousAy, dbtype_temp) = False Then
                Old_ConstrayStrSql = GST_saral_Variables("efiling")
                createFilesForEfilingProcessingStatusCheck(MISPath, Old_ConstrayStrSql, "", CStr(Val(Mid("2024-2025", 1, 4)) - 1) & "-" & Mid("2024-2025", 1, 4))
            Else
                VALUES_STR = VALUES_STR & "|" & CStr(Val(Mid("2024-2025", 1, 4)) - 1) & "-" & Mid("2024-2025", 1, 4)
            End If

            ' For two years back, each of the two-digit parts is reduced by one as a number.
            PreviousAy = "Efiling" & CStr(CDbl(Mid(CStr(Val(Mid("2024-2025", 1, 4)) - 1), 3, 2)) - 1) & CStr(CDbl(Mid("2024-2025", 3, 2)) - 1)
            If CheckTableExist(TempCon, PreviousAy, dbtype_temp) = False Then
                Old_ConstrayStrSql = GST_saral_Variables("efiling")
                createFilesForEfilingProcessingStatusCheck(MISPath, Old_ConstrayStrSql, "", CStr(Val(Mid("2024-2025", 1, 4)) - 2) & "-" & CStr(CDbl(Mid("2024-2025", 1, 4)) - 1))
            Else
                VALUES_STR = VALUES_STR & "|" & CStr(Val(Mid("2024-2025", 1, 4)) - 2) & "-" & CStr(CDbl(Mid("2024-2025", 1, 4)) - 1)
            End If
        Else
            ' With GST_Software equal to 1, only the current and previous year are checked.
            PreviousAy = "Efiling" & Mid("2024-2025", 3, 2) & Mid("2024-2025", 8)
            If CheckTableExist(TempCon, PreviousAy, dbtype_temp) = False Then
                Old_ConstrayStrSql = GST_saral_Variables("efiling")
                createFilesForEfilingProcessingStatusCheck(MISPath, Old_ConstrayStrSql, "", "2024-2025")
            Else
                VALUES_STR = "2024-2025"
            End If
            PreviousAy = "Efiling" & Mid(CStr(Val(Mid("2024-2025", 1, 4)) - 1), 3, 2) & Mid("2024-2025", 3, 2)
            If CheckTableExist(TempCon, PreviousAy, dbtype_temp) = False Then
                Old_ConstrayStrSql = GST_saral_Variables("efiling")
                createFilesForEfilingProcessingStatusCheck(MISPath, Old_ConstrayStrSql, "", CStr(Val(Mid("2024-2025", 1, 4)) - 1) & "-" & Mid("2024-2025", 1, 4))
            Else
                VALUES_STR = VALUES_STR & "|" & CStr(Val(Mid("2024-2025", 1, 4)) - 1) & "-" & Mid("2024-2025", 1, 4)
            End If

        End If
        If VALUES_STR <> "" Then
            ' The existing tables collected above, separated by "|", get their fields added in one
            ' pass.
            Old_ConstrayStrSql = GST_saral_Variables("efiling")

            CreateFiledsInEfilingTable(TempCon, MISPath, VALUES_STR, Old_ConstrayStrSql)

        End If
        If GST_Software <> 1 Then
            VALUES_STR = ""
            ' Others_Efiling tables follow the same naming and checks for two years. VALUES_STR is
            ' reset first so this list stays separate from the Efiling one.
            PreviousAy = "Others_Efiling" & Mid("2024-2025", 3, 2) & Mid("2024-2025", 8)

            If CheckTableExist(TempCon, PreviousAy, dbtype_temp) = False Then
                createFilesForEfilingProcessingStatusCheck(MISPath, "Othersefiling", "", "2024-2025")
            Else
                VALUES_STR = "2024-2025"
            End If
            PreviousAy = "Others_Efiling" & Mid(CStr(Val(Mid("2024-2025", 1, 4)) - 1), 3, 2) & Mid("2024-2025", 3, 2)
            If CheckTableExist(TempCon, PreviousAy, dbtype_temp) = False Then
                createFilesForEfilingProcessingStatusCheck(MISPath, "Othersefiling", "", CStr(Val(Mid("2024-2025", 1, 4)) - 1) & "-" & Mid("2024-2025", 1, 4))
            Else
                VALUES_STR = VALUES_STR & "|" & CStr(Val(Mid("2024-2025", 1, 4)) - 1) & "-" & Mid("2024-2025", 1, 4)
            End If
            If VALUES_STR <> "" Then
                CreateFiledsInEfilingTable(TempCon, MISPath, VALUES_STR, "Othersefiling")
            End If
        End If


        If Not ((DatabaseType And 1) = 1) Then
            ' Access only: frmmain.CREATE_TABLE reports an existing MISUpdationLog with this exact
            ' text, and only then are its columns checked.
            If frmmain.CREATE_TABLE("MISUpdationLog", MISPath, "create table MISUpdationLog(Id counter,TblName text(250), PrimarycolName text(250),PrimarycolVal text(250),Operation text(250),ColName text(250) ,Date_Time text(250))", 0, "") = "Table MISUpdationLog already exist" Then
                rs1.Open("select * from MISUpdationLog ", TempCon, 2, 3)
                For j = 0 To rs1.Fields.Count - 1
                    'CONVERT Memo column to CHAR column for sorting properly
                    If rs1.Fields.Item(j).Type = 203 Then
                        ' Type 203 is ADO's long variable-width Unicode type, which is how Access
                        ' memo columns appear; their names are gathered separated by commas.
                        str = str & rs1.Fields.Item(j).Name & ","
                    End If
                Next
                'Converts memo columns to varchar with max length
                If rs1.State = 1 Then rs1.Close()
                rs1 = Nothing
                If str <> "" Then ConvertMemoColumnInMDB(TempCon, MISPath, str, "MISUpdationLog", False)
            End If
        End If

        If GST_Software <> 1 Then
            Dim IsAddTbl As Boolean
            ' MISAddlData tables are handled only on SQL Server, and only when the ADV_MIS_ENABLE
            ' setting reads YES in any letter case.
            IsAddTbl = ((DatabaseType And 1) = 1)
            If IsAddTbl And UCase(Trim(GetCurSetting(frmmain.MsfgInter(0), "ADV_MIS_ENABLE", 0, False, "", False))) = "YES" Then
                VALUES_STR = ""
                ay = Mid("2024-2025", 1, 4)
                ' Walks back ten years from the current first year, with ay dropping by one at the
                ' end of each pass.
                For k = 1 To 10
                    ' The name suffix is the year's last two digits followed by those digits plus
                    ' one, computed through Val so the result is numeric text.
                    PreviousAy = "MISAddlData" & Mid(ay, 3, 2) & CStr(Val(CStr(CDbl(Mid(ay, 3, 2)) + 1)))
                    If CheckTableExist(TempCon, PreviousAy, dbtype_temp) = False Then
                        createFilesForEfilingProcessingStatusCheck(MISPath, "MISadditional", "", ay & "-" & CStr(Val(ay) + 1))
                        ' After a new table is made, the SqlOTPuniqueIndex_PAN_Query constant is
                        ' run with &AY& replaced by the same suffix used in the table name.
                        Create_MIS_LOG_STAT = GetGlobalConstantValue("SqlOTPuniqueIndex_PAN_Query", "")
                        Create_MIS_LOG_STAT = Replace(Create_MIS_LOG_STAT, "&AY&", Mid(ay, 3, 2) & CStr(Val(CStr(CDbl(Mid(ay, 3, 2)) + 1))))
                        ExecuteQuery(Create_MIS_LOG_STAT, TempCon)
                    Else
                        If Trim(VALUES_STR) = "" Then
                            VALUES_STR = ay & "-" & CStr(Val(ay) + 1)
                        Else
                            VALUES_STR = VALUES_STR & "|" & ay & "-" & CStr(Val(ay) + 1)
                        End If
                    End If
                    ay = CStr(Val(ay) - 1)
                Next
                If VALUES_STR <> "" Then
                    CreateFiledsInEfilingTable(TempCon, MISPath, VALUES_STR, "MISadditional")
                End If
            End If
        End If

        ' Row clean-up runs only after all tables exist, for the batch given in ibatch.
        delete_unwanted_otherformrows_from_efiling_table(ibatch, TempCon)

        If GST_Software = 0 Then
            'If it is executed for all batches then it will update column values
            If DP_onetimeproc = 1 Then
                VC_DeleteNonApplicableRowsFromMIS(ibatch, MISPath, TempCon)
                VC_DeleteNARowsFromMIS_1314(ibatch, MISPath, TempCon)
                VC_DeleteNARowsFromMIS_1415(ibatch, MISPath, TempCon)
            End If
        End If

        TempCon.Close()
        Exit Sub
' Errors are logged under the procedure name, reusing EnableMisAdditionalTbl as the message
' buffer, and then the connection and recordset are released.
ERR1:
        EnableMisAdditionalTbl = Err.Description & Space(10) & "Create_Tables_Fields_MIS"
        Call msglog(EnableMisAdditionalTbl, False, True)
        close_adodbconnection_common(TempCon, True)

        close_recordsetcommon(rs1, 0, 0, True)
    End Sub

    ''' <summary>
    ''' Returns True when Dbpath already exists, without touching the file. It also returns True
    ''' when the template copy and the optional TableStruct statement both succeed. Any error
    ''' returns False after logging.
    ''' </summary>
    Public Function CreateDBByCopyingTemplateDB(ByVal Dbpath As String, Optional ByVal TableStruct As String = "") As Boolean
        On Error GoTo ErrHandler
        Dim TemCon As ADODB.Connection
        Dim fObj As New Scripting.FileSystemObject

        Dim returnstatus As Boolean
        returnstatus = True

        If fObj.FileExists(Dbpath) = False Then
            ' The new file is a copy of DBTemplate.mdb from the miscdb folder under curdir1.
            fObj.CopyFile(curdir1 & "\miscdb\DBTemplate.mdb", Dbpath, True)
            If Trim(TableStruct) <> "" Then
                TemCon = New ADODB.Connection

                ' A failed open returns False at once, without logging here.
                If OpenDBConnection_Common(TemCon, Dbpath, False, False, -1, True, 0, False, False, "CreateDBByCopyingTemplateDB") = False Then
                    CreateDBByCopyingTemplateDB = False
                    Exit Function
                End If

                TemCon.Execute(TableStruct)

                close_adodbconnection_common(TemCon, True)

            End If
        End If
        CreateDBByCopyingTemplateDB = returnstatus

        Exit Function

ErrHandler:
        CreateDBByCopyingTemplateDB = False

        Dim errdescrp As String
        errdescrp = Err.Description & Space(10) & "CreateDBByCopyingTemplateDB"
        Call msglog(errdescrp, False, True)

        close_adodbconnection_common(TemCon, True)

    End Function
End Module
