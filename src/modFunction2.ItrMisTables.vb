' Keeps a database of ITR tables in step with a layout held in a grid, where each row names a
' table (column 4), a field (column 5) and its type (columns 6 and 7). CreateTableITRMIS drives
' the work. It takes the current table list in the same "[a],[b]" form that getExistingtables
' builds, walks the sorted grid one table at a time, creates missing tables, adds missing columns,
' drops surplus columns through DeleteColsITRMIS, and finally drops tables the grid no longer
' names. GetTablecolumns and GETDataType supply current column lists and SQL type names. The other
' helpers build column/value lists, read a busy-flag file, and map a UNC path on a local share to
' its local path.
Option Strict Off
Option Explicit On

Imports ADODB
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Imports System.IO
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Module modFunction2

    ''' <summary>
    ''' Returns every entry of INFORMATION_SCHEMA.TABLES as a comma-separated list of bracketed
    ''' names, for example "[General Info],[Tax]". When DeleteData is True it also empties each
    ''' table as it goes. On error the result is left unassigned.
    ''' </summary>
    Private Function getExistingtables(ByVal ITRcon As ADODB.Connection, ByVal DeleteData As Boolean) As String
        On Error GoTo ErrHandler
        Dim sTableList As String = ""
        Dim sqlstr As String
        Dim rsExcel01 As New ADODB.Recordset 'Recordset to generalize the query
        ' The rows come from INFORMATION_SCHEMA, so the same list also feeds the DELETE statements
        ' below when DeleteData is set.
        rsExcel01.Open("SELECT * FROM INFORMATION_SCHEMA.TABLES", ITRcon, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
        Do While rsExcel01.EOF = False
            If sTableList <> "" Then sTableList = sTableList & ","
            sTableList = sTableList & "[" & rsExcel01.Fields("Table_name").Value.ToString & "]"
            ' The DELETE runs inside the loop, so if a delete fails part way, the tables before it
            ' are already emptied and the returned list is not produced.
            If DeleteData = True Then
                sqlstr = "delete from [" & rsExcel01.Fields("Table_name").Value.ToString & "]"
                ITRcon.Execute(sqlstr)
            End If
            rsExcel01.MoveNext()
        Loop
        rsExcel01.Close() : rsExcel01 = Nothing
        getExistingtables = sTableList
        Exit Function
ErrHandler:    'Error Handling
        Call MsgLog(Err.Description & Space(10) & "getExistingtables", False, True)
        Call close_recordsetcommon(rsExcel01, 0, 0, True)
    End Function
    ''' <summary>
    ''' Reconciles the database with the grid layout, which lists one table per run of rows.
    ''' existingtables is ByRef: when any table is dropped it is replaced by the list of tables the
    ''' grid names. The function returns Nothing on every path.
    ''' </summary>
    Public Function CreateTableITRMIS(ByVal MSFGAdvRecreate As AxwingridCAERPV1.Axwingrid, ByVal ITRcon As ADODB.Connection, ByRef existingtables As String)
        On Error GoTo ErrHandler
        CreateTableITRMIS = Nothing
        Dim sSqlNew, sFielddata, sFieldnameOrdList, sTableNameList As String
        Dim nLoop1 As Integer
        Dim tablename, tablefields As String
        Dim ordbycol, ordercolval, SEARCHCOL As String
        tablename = "" : sSqlNew = "" : tablefields = "" : sFieldnameOrdList = ""
        Dim TableList() As String
        ' The loop below treats each change in column 4 from the previous row as the end of a
        ' table, so it depends on rows of one table being adjacent after this sort.
        ordbycol = CStr(4) & "#" & CStr(5) & "," & CStr(8) & "#" & CStr(3)
        ordercolval = CStr(4) & "#" & CStr(5)
        Call Sort_GridData(MSFGAdvRecreate, 1, 1, MSFGAdvRecreate.Rows - 1, ordbycol, ordercolval)
        ' Key columns that every created table starts with; PAN is the primary key, so each table
        ' holds one row per PAN.
        SEARCHCOL = "[AssesseeKey]varchar(50),[Name]varchar(255),[PAN]varchar(255) PRIMARY KEY,[ITR Num] varchar(255)"
        sTableNameList = "[" & MSFGAdvRecreate.get_TextMatrix(1, 4) & "]"
        Dim newcolumnval As Boolean
        Dim NewSystemTable As Boolean
        ' The comma-wrapped search matches whole bracketed names only, so "[Tax]" is not found
        ' inside "[Tax Old]".
        If InStr(1, "," & existingtables & ",", "," & "[" & MSFGAdvRecreate.get_TextMatrix(1, 4) & "]" & ",", CompareMethod.Text) = 0 Then
            newcolumnval = True
            ' A non-blank column 6 makes the field XML; otherwise column 7 is turned into a SQL
            ' type by GETDataType.
            If Trim(MSFGAdvRecreate.get_TextMatrix(1, 6)) = "" Then
                sFielddata = "[" & MSFGAdvRecreate.get_TextMatrix(1, 5) & "]" & GETDataType(MSFGAdvRecreate.get_TextMatrix(1, 7))
            Else
                sFielddata = "[" & MSFGAdvRecreate.get_TextMatrix(1, 5) & "]" & "XML"
            End If
            sSqlNew = "create table [" & MSFGAdvRecreate.get_TextMatrix(1, 4) & "] (" & SEARCHCOL
            ' Only the "General Info" table gets the extra DATE_TIME column, both here and in the
            ' expected column lists built below.
            If UCase(Trim(MSFGAdvRecreate.get_TextMatrix(1, 4))) = UCase(Trim("General Info")) Then
                sSqlNew = sSqlNew & ",[DATE_TIME]datetime"
            End If
            If sFielddata <> "" Then
                If InStr(1, "," & sSqlNew & ",", "," & sFielddata & ",", CompareMethod.Text) = 0 Then
                    sSqlNew = sSqlNew & "," & sFielddata
                End If
            End If
        Else
            ' Existing table: sFieldnameOrdList collects the columns the grid expects, in order,
            ' so it can later be compared with the live column list.
            newcolumnval = False
            NewSystemTable = False
            tablename = "[" & MSFGAdvRecreate.get_TextMatrix(1, 4) & "]"
            tablefields = GetTablecolumns(ITRcon, tablename)
            sFielddata = "[" & MSFGAdvRecreate.get_TextMatrix(1, 5) & "]"
            If UCase(Trim(tablename)) = UCase(Trim("[General Info]")) Then
                sFieldnameOrdList = "[AssesseeKey],[Name],[PAN],[ITR Num],[DATE_TIME]," & sFielddata
            Else
                sFieldnameOrdList = "[AssesseeKey],[Name],[PAN],[ITR Num]," & sFielddata
            End If
            ' This is a case-insensitive substring test on the live "[c1],[c2]" list. A hit means
            ' the column exists, so nothing is queued for it.
            If InStr(1, tablefields, sFielddata, CompareMethod.Text) = 0 Then
                NewSystemTable = True
                If Trim(MSFGAdvRecreate.get_TextMatrix(1, 6)) = "" Then
                    sFielddata = "[" & MSFGAdvRecreate.get_TextMatrix(1, 5) & "]" & GETDataType(MSFGAdvRecreate.get_TextMatrix(1, 7))
                Else
                    sFielddata = "[" & MSFGAdvRecreate.get_TextMatrix(1, 5) & "]" & "XML"
                End If
                If InStr(1, "," & sSqlNew & ",", "," & sFielddata & ",", CompareMethod.Text) = 0 Then
                    sSqlNew = sSqlNew & sFielddata
                End If
            End If
        End If
        ' Row 1 was handled above. Each later row either adds a field to the current table or,
        ' when column 4 changes, first flushes the pending statement for the previous table and
        ' then starts the next one.
        For nLoop1 = 2 To MSFGAdvRecreate.Rows - 1
            sFielddata = ""
            If UCase(Trim(MSFGAdvRecreate.get_TextMatrix(nLoop1 - 1, 4))) = UCase(Trim(MSFGAdvRecreate.get_TextMatrix(nLoop1, 4))) Then
                ' A row that repeats the previous row's field name is skipped. Only adjacent
                ' duplicates are caught, which relies on the sort.
                If UCase(Trim(MSFGAdvRecreate.get_TextMatrix(nLoop1 - 1, 5))) <> UCase(Trim(MSFGAdvRecreate.get_TextMatrix(nLoop1, 5))) Then
                    ' A column definition is prepared when the table is being created or when the
                    ' live table lacks the column. Either way, the name joins the expected list.
                    If newcolumnval = True Or (InStr(1, tablefields, "[" & MSFGAdvRecreate.get_TextMatrix(nLoop1, 5) & "]", CompareMethod.Text) = 0) Then
                        If Trim(MSFGAdvRecreate.get_TextMatrix(nLoop1, 6)) = "" Then
                            sFielddata = "[" & MSFGAdvRecreate.get_TextMatrix(nLoop1, 5) & "]" & GETDataType(MSFGAdvRecreate.get_TextMatrix(nLoop1, 7))
                        Else
                            sFielddata = "[" & MSFGAdvRecreate.get_TextMatrix(nLoop1, 5) & "]" & "XML"
                        End If
                    End If
                    sFieldnameOrdList = sFieldnameOrdList & ",[" & MSFGAdvRecreate.get_TextMatrix(nLoop1, 5) & "]"
                End If
            Else
                ' Flush for the finished table: CREATE TABLE when it is new, ALTER TABLE ADD when
                ' columns were queued, otherwise a column cleanup if the live list differs.
                If newcolumnval = True Then
                    sSqlNew = sSqlNew & ")"
                    ITRcon.Execute(sSqlNew)
                Else
                    If NewSystemTable = True Then
                        sSqlNew = "Alter table" & tablename & "ADD " & sSqlNew
                        ITRcon.Execute(sSqlNew)
                    Else
                        ' This is an exact string comparison, so a difference in column order
                        ' alone also triggers DeleteColsITRMIS. That routine drops only the
                        ' columns that are absent from the expected list.
                        If tablefields <> sFieldnameOrdList Then
                            Call DeleteColsITRMIS(tablefields, sFieldnameOrdList, tablename, ITRcon)
                        End If
                    End If
                End If
                ' Every table the grid names is recorded here, so the drop pass at the end keeps
                ' it.
                sTableNameList = sTableNameList & ",[" & MSFGAdvRecreate.get_TextMatrix(nLoop1, 4) & "]"
                If InStr(1, "," & existingtables & ",", "," & "[" & MSFGAdvRecreate.get_TextMatrix(nLoop1, 4) & "]" & ",", CompareMethod.Text) = 0 Then
                    newcolumnval = True
                    sSqlNew = "create table [" & MSFGAdvRecreate.get_TextMatrix(nLoop1, 4) & "] (" & SEARCHCOL
                    If UCase(Trim(MSFGAdvRecreate.get_TextMatrix(nLoop1, 4))) = UCase(Trim("General Info")) Then
                        sSqlNew = sSqlNew & ",[DATE_TIME]datetime"
                    End If
                    If Trim(MSFGAdvRecreate.get_TextMatrix(nLoop1, 6)) = "" Then
                        sFielddata = "[" & MSFGAdvRecreate.get_TextMatrix(nLoop1, 5) & "]" & GETDataType(MSFGAdvRecreate.get_TextMatrix(nLoop1, 7))
                    Else
                        sFielddata = "[" & MSFGAdvRecreate.get_TextMatrix(nLoop1, 5) & "]" & "XML"
                    End If
                Else
                    ' Both flags are reset for each existing table, so an ALTER is issued only if
                    ' this table itself has missing columns.
                    newcolumnval = False : NewSystemTable = False
                    tablename = "[" & MSFGAdvRecreate.get_TextMatrix(nLoop1, 4) & "]"
                    tablefields = GetTablecolumns(ITRcon, tablename)
                    ' For an existing table, sSqlNew collects only the column definitions, and the
                    ' ALTER TABLE prefix is added when the table is flushed.
                    sSqlNew = ""
                    If UCase(Trim(tablename)) = UCase(Trim("[General Info]")) Then
                        sFieldnameOrdList = "[AssesseeKey],[Name],[PAN],[ITR Num],[DATE_TIME]," & "[" & MSFGAdvRecreate.get_TextMatrix(nLoop1, 5) & "]"
                    Else
                        sFieldnameOrdList = "[AssesseeKey],[Name],[PAN],[ITR Num]," & "[" & MSFGAdvRecreate.get_TextMatrix(nLoop1, 5) & "]"
                    End If
                    If InStr(1, tablefields, "[" & MSFGAdvRecreate.get_TextMatrix(nLoop1, 5) & "]", CompareMethod.Text) = 0 Then
                        NewSystemTable = True
                        If Trim(MSFGAdvRecreate.get_TextMatrix(nLoop1, 6)) = "" Then
                            sFielddata = "[" & MSFGAdvRecreate.get_TextMatrix(nLoop1, 5) & "]" & GETDataType(MSFGAdvRecreate.get_TextMatrix(nLoop1, 7))
                        Else
                            sFielddata = "[" & MSFGAdvRecreate.get_TextMatrix(nLoop1, 5) & "]" & "XML"
                        End If
                    End If
                End If
            End If
            ' This step is shared by both branches. A definition is appended once, with a comma
            ' separator, and for an existing table its presence switches the flush to ALTER TABLE.
            If sFielddata <> "" Then
                If InStr(1, "," & sSqlNew & ",", "," & sFielddata & ",", CompareMethod.Text) = 0 Then
                    If newcolumnval = False Then
                        NewSystemTable = True
                    End If
                    If sSqlNew <> "" Then
                        sSqlNew = sSqlNew & ","
                    End If
                    sSqlNew = sSqlNew & sFielddata
                End If
            End If
            ' Advances the mass-import progress bar once per grid row.
            Call IncrmtProgressBar(frmmain.PbarMassImport(0), 10, Nothing)
        Next

        ' The last table has no following row to trigger its flush, so the same three-way flush
        ' runs once more here.
        If newcolumnval = True Then
            sSqlNew = sSqlNew & ")"
            ITRcon.Execute(sSqlNew)
        Else
            If NewSystemTable = True Then
                sSqlNew = "Alter table" & tablename & " ADD " & sSqlNew
                ITRcon.Execute(sSqlNew)
            Else
                If tablefields <> sFieldnameOrdList Then
                    Call DeleteColsITRMIS(tablefields, sFieldnameOrdList, tablename, ITRcon)
                End If
            End If
        End If
        ' Splitting on "]," strips the closing bracket from every name except the last. The loop
        ' puts it back, so "[A],[B]" gives "[A" then "[A]", and "[B]" as is.
        TableList = Split(existingtables, "],")
        Dim tableuBound As Integer
        ' An empty list gets an upper bound of -1, so no table is examined.
        If existingtables = "" Then
            tableuBound = -1
        Else
            tableuBound = UBound(TableList)
        End If
        Dim deletetablecheck As Boolean

        For nLoop1 = LBound(TableList) To tableuBound
            If InStr(1, TableList(nLoop1), "]", CompareMethod.Binary) = 0 Then
                tablename = TableList(nLoop1) & "]"
            Else
                tablename = TableList(nLoop1)
            End If
            deletetablecheck = True
            If tablename <> "" Then
                deletetablecheck = False
                ' This is a case-insensitive substring test against the grid's table list. Any
                ' existing table the grid does not name is dropped, together with its data.
                If InStr(1, sTableNameList, tablename, CompareMethod.Text) = 0 Then
                    deletetablecheck = True
                End If
                If deletetablecheck = True Then
                    existingtables = sTableNameList
                    ITRcon.Execute("drop table " & tablename)
                End If
            End If
        Next
        ' Re-sorts all rows by column 2, ascending numerically, after the table-wise sort above.
        MSFGAdvRecreate.Col = 2
        MSFGAdvRecreate.Row = 0
        MSFGAdvRecreate.RowSel = MSFGAdvRecreate.Rows - 1
        MSFGAdvRecreate.Sort = wingridCAERPV1.FlexSortConstants.flexSortNumericAscending
        Exit Function
ErrHandler:    'Error Handling 
        Call MsgLog(Err.Description & Space(10) & "CreateTableITRMIS", False, True)
    End Function
    ''' <summary>
    ''' Drops from tablename every column in existingcolumns that does not appear in tablecolumns.
    ''' For example, live "[AssesseeKey],[Old],[PAN]" against expected "[AssesseeKey],[PAN]" drops
    ''' only [Old]. Columns in the expected list that the table lacks are left alone.
    ''' </summary>
    Public Sub DeleteColsITRMIS(ByVal existingcolumns As String, ByVal tablecolumns As String, ByVal tablename As String, ByVal ITRcon As ADODB.Connection)
        On Error GoTo ErrHandler
        Dim deletetablecheck As Boolean
        Dim ExistingTables() As String
        Dim Existingtableuboud As Integer
        Dim ExistingTablesname As String
        Dim tablecolsColList() As String
        Dim tablecollist As Integer

        ' The split of the expected list is not used afterwards; the membership test below
        ' searches the tablecolumns string directly.
        tablecolsColList = Split(tablecolumns, "],")
        If tablecolumns = "" Then
            tablecollist = -1
        Else
            tablecollist = UBound(tablecolsColList)
        End If

        ExistingTables = Split(existingcolumns, "],")
        If existingcolumns = "" Then
            Existingtableuboud = -1
        Else
            Existingtableuboud = UBound(ExistingTables)
        End If

        Dim j As Integer
        For j = LBound(ExistingTables) To Existingtableuboud
            ' Restores the "]" that the split on "]," removed, as in CreateTableITRMIS.
            If InStr(1, ExistingTables(j), "]", CompareMethod.Binary) = 0 Then
                ExistingTablesname = ExistingTables(j) & "]"
            Else
                ExistingTablesname = ExistingTables(j)
            End If
            deletetablecheck = True
            If ExistingTablesname <> "" Then
                deletetablecheck = False
                ' The bracketed, case-insensitive substring match treats "[pan]" and "[PAN]" as
                ' the same column.
                If InStr(1, tablecolumns, ExistingTablesname, CompareMethod.Text) = 0 Then
                    deletetablecheck = True
                End If
                If deletetablecheck = True Then
                    ITRcon.Execute("Alter table " & tablename & " drop column " & ExistingTablesname)
                End If
            End If
        Next
        Exit Sub
ErrHandler:    'Error Handling 
        Call MsgLog(Err.Description & Space(10) & "DeleteColsITRMIS", False, True)
    End Sub
    ''' <summary>
    ''' Returns the table's columns as "[c1],[c2]" in the order the recordset reports them. On error
    ''' the result is left unassigned.
    ''' </summary>
    Private Function GetTablecolumns(ByVal ITRcon As ADODB.Connection, ByVal tblename As String) As String
        On Error GoTo ErrHandler
        Dim sColumns As String = ""
        Dim sSql As String
        Dim rsExcel01 As New ADODB.Recordset 'Recordset to generalize the query
        Dim j As Integer
        ' "where 1=2" returns no rows, so only the field metadata is read.
        sSql = "SELECT * from " & tblename & " where 1=2"
        rsExcel01.Open(sSql, ITRcon, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
        For j = 0 To rsExcel01.Fields.Count - 1
            If sColumns <> "" Then sColumns = sColumns & ","
            sColumns = sColumns & "[" & rsExcel01.Fields.Item(j).Name & "]"
        Next
        GetTablecolumns = sColumns
        rsExcel01.Close()
        Exit Function
ErrHandler:    'Error Handling
        Call MsgLog(Err.Description & Space(10) & "GetTablecolumns", False, True)
        Call close_recordsetcommon(rsExcel01, 0, 0, True)
    End Function
    ''' <summary>
    ''' AssNamPAN holds "column#value" pairs separated by "\". Pairs whose column already appears in
    ''' qrycol are skipped. With create0_Insert1 = 1, qrycol "(" and qryval "('", the input
    ''' "[PAN]#X\[Name]#Y" yields "([PAN],[Name]) ('X','Y')". Any other mode appends column plus
    ''' type, for example "([PAN]varchar(10))". qrycol and qryval are both updated ByRef.
    ''' </summary>
    Private Function AddAssNmPan_ITRMIS(ByRef create0_Insert1 As Byte, ByRef AssNamPAN As String, ByRef qrycol As String, Optional ByRef qryval As String = "") As String
        AddAssNmPan_ITRMIS = ""
        On Error GoTo ErrHandler
        Dim AssNamPAnDTL() As String
        Dim AssNamPAnDTLTableuBound As Integer
        Dim AssNamPAnDTLfirst, AssNamPAnDTLsecond As String
        Dim nLoop As Integer
        AssNamPAnDTL = Split(AssNamPAN, "\")
        ' Forces no iterations for an empty input, as in the other list splits.
        If AssNamPAN = "" Then
            AssNamPAnDTLTableuBound = -1
        Else
            AssNamPAnDTLTableuBound = UBound(AssNamPAnDTL)
        End If

        For nLoop = LBound(AssNamPAnDTL) To AssNamPAnDTLTableuBound
            ' A pair without "#" gives Mid a negative length, which raises and sends control to
            ' the handler, so the function returns "".
            AssNamPAnDTLfirst = Mid(AssNamPAnDTL(nLoop), 1, InStr(1, AssNamPAnDTL(nLoop), "#") - 1)
            AssNamPAnDTLsecond = Mid(AssNamPAnDTL(nLoop), InStr(1, AssNamPAnDTL(nLoop), "#") + 1)
            If InStr(1, UCase(Trim(qrycol)), UCase(Trim(AssNamPAnDTLfirst)), CompareMethod.Text) = 0 Then
                If create0_Insert1 = 1 Then
                    qrycol = qrycol & AssNamPAnDTLfirst & ","
                    qryval = qryval & AssNamPAnDTLsecond & "','"
                Else
                    qrycol = qrycol & AssNamPAnDTLfirst & AssNamPAnDTLsecond & ","
                End If
            End If
        Next
        ' Trims the trailing "," from the columns and the trailing "'," from the values, leaving
        ' the closing quote. An empty qrycol also fails here and returns "".
        If create0_Insert1 = 1 Then
            AddAssNmPan_ITRMIS = Mid(qrycol, 1, Len(qrycol) - 1) & ") " & Mid(qryval, 1, Len(qryval) - 2) & ")"
        Else
            AddAssNmPan_ITRMIS = Mid(qrycol, 1, Len(qrycol) - 1) & ")"
        End If
        Exit Function
ErrHandler:    'Error Handling
        Call MsgLog(Err.Description & Space(10) & "AddAssNmPan_ITRMIS", False, True)
    End Function
    ''' <summary>
    ''' Maps a grid type code to SQL by its first letter, ignoring case. "A(50)" becomes
    ''' "varchar(50)", N or B becomes bigint, D becomes Date, Z becomes decimal(20, 2), and anything
    ''' else becomes varchar(MAX).
    ''' </summary>
    Private Function GETDataType(ByRef DataTypestr As String) As String
        On Error GoTo ErrHandler
        If InStr(1, DataTypestr, "A(", CompareMethod.Text) = 1 Then
            GETDataType = Replace(DataTypestr, "A(", "varchar(", 1, -1, CompareMethod.Text)
        ElseIf InStr(1, DataTypestr, "N", CompareMethod.Text) = 1 OrElse InStr(1, DataTypestr, "B", CompareMethod.Text) = 1 Then
            GETDataType = "bigint"
        ElseIf InStr(1, DataTypestr, "D", CompareMethod.Text) = 1 Then
            GETDataType = "Date"
        ElseIf InStr(1, DataTypestr, "Z", CompareMethod.Text) = 1 Then
            GETDataType = "decimal(20, 2)"
        Else
            GETDataType = "varchar(MAX)"
        End If
        Exit Function
ErrHandler:    'Error Handling
        Call MsgLog(Err.Description & Space(10) & "GETDataType", False, True)
    End Function
    ''' <summary>
    ''' Returns a "FeatureName is being used in PC: name" message when the file exists and its
    ''' stored date is today. Otherwise it returns "".
    ''' </summary>
    Private Function ChkOtherFeaturesBusy(ByVal sFilePath As String, ByVal FeatureName As String) As String
        On Error GoTo ErrHandler
        ChkOtherFeaturesBusy = ""
        Dim objFs As New Scripting.FileSystemObject
        Dim nFile As Integer
        ' The binary file is read as ten strings. Element 1 is the computer name and element 2 is
        ' the date.
        Dim ChkArr(0 To 9) As String, ItrNo As Integer
        If objFs.FileExists(sFilePath) = True Then
            nFile = FreeFile()
            FileOpen(nFile, sFilePath, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)
            ' ItrNo holds the file number only while the file is open, so the error handler closes
            ' it only if the failure happened during the read.
            ItrNo = nFile
            FileGet(nFile, ChkArr)
            FileClose(nFile)
            ItrNo = 0
            ' Comparing whole days ignores the time of day. An unparseable stored date raises an
            ' error, and the handler then leaves the result as "".
            If DateDiff(DateInterval.Day, CDate(ChkArr(2)), CDate(VB6.Format(Now, "dd-mmm-yyyy"))) = 0 Then
                Dim ComputerName As String
                ComputerName = ChkArr(1)
                ChkOtherFeaturesBusy = FeatureName & " is being used in PC: " & ComputerName
            End If
        End If
        objFs = Nothing
        Array.Clear(ChkArr, 0, ChkArr.Length)
        Exit Function
ErrHandler:    'Error Handling

        Call MsgLog(Err.Description & Space(10) & "ChkOtherFeaturesBusy", False, True)
        If ItrNo <> 0 Then
            FileClose(ItrNo)
        End If
    End Function

    ' Conversion des noms de lecteur
    Public Function GetLocalPath(ByVal sUNCPath As String, Optional bNwPathReqd As Byte = 0) As String
        Dim sServer As String
        Dim sShare As String
        Dim sTemp As String
        Dim sPath As String
        Dim retVal As Long    'Returns 0 if successful
        Dim iPtr As IntPtr
        GetLocalPath = ""
        Try
            iPtr = New IntPtr(System.Runtime.InteropServices.Marshal.SizeOf(GetType(SHARE_INFO_2)))  'byte memory size needed for filling the API object
            Dim bytBuff(RC_PALETTE - 1) As Byte

            ' Vérification du type de chemin
            If Mid(sUNCPath, 1, 2) <> "\\" Then Exit Function

            ' Extraction du nom du serveur
            sTemp = Mid(sUNCPath, 3)
            ' A path with no "\" after the server name gives Mid a negative length. The resulting
            ' exception is caught, and the function returns "".
            sServer = Mid(sTemp, 1, InStr(1, sTemp, "\") - 1)

            ' S'il s'agit du serveur local, convertir avec API Windows
            If bNwPathReqd = 0 Then
                If UCase(Trim(sServer)) <> UCase(Trim(My.Computer.Name)) Then Exit Function
            End If
            ' Extraction du nom de partage
            sTemp = Mid(sTemp, InStr(1, sTemp, "\") + 1)
            ' sTemp keeps its leading "\" so it can be appended directly to the share's local
            ' path.
            If InStr(1, sTemp, "\") > 0 Then
                sShare = Mid(sTemp, 1, InStr(1, sTemp, "\") - 1)
                sTemp = Mid(sTemp, InStr(1, sTemp, "\"))
            Else
                sShare = sTemp
                sTemp = ""
            End If


            ' NetShareGetInfo at level 2 returns a SHARE_INFO_2 buffer whose path member is the
            ' share's local folder. Zero means success.
            retVal = NetShareGetInfo("\\" & sServer, sShare, 2, iPtr)            'API call to get info about the retrieved share name
            If retVal = 0 Then   'if the return value is successfull
                Dim typ As Type = GetType(SHARE_INFO_2)             'type of memory allocated
                Dim objSize As Integer = Marshal.SizeOf(typ)              'size of memory allocated
                Dim i As Integer = 0
                Dim Size As Integer = iPtr.ToInt32                  'pointer(address) to memory
                Dim ptr As New IntPtr(Size)                         'convertion of pointer to new type
                Dim s2 As SHARE_INFO_2 = CType(Marshal.PtrToStructure(ptr, typ), SHARE_INFO_2)  'To retrieve the values from memory and fills it into a structure.
                ' The structure has already been copied out of the buffer, so the buffer is
                ' released before its path is used.
                NetApiBufferFree(Size)
                sPath = s2.path                                     'pick the sharepath from the string
                If sTemp <> "" Then
                    ' Drops a trailing "\" from the share path so that joining it with sTemp does
                    ' not produce a doubled separator.
                    If Mid(sPath, Len(sPath)) = "\" Then
                        GetLocalPath = Mid(sPath, 1, Len(sPath) - 1) & sTemp
                    Else
                        GetLocalPath = sPath & sTemp
                    End If
                Else
                    GetLocalPath = sPath
                End If
            End If
        Catch ex As Exception
            Call MsgLog(Err.Description & Space(10) & "GetLocalPath", False, True)
        End Try
    End Function
End Module
