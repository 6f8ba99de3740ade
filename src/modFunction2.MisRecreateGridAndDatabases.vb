' Restores MIS data after databases are recreated. writetogrid copies chosen columns from an old
' MIS table into a grid, with field names in row 0 and AssesseeKey in column 0. load_mis_details
' then writes those grid values back into the matching rows of the new MIS tables. For years after
' 2011, GetReqdAdvTaxCols builds the column list from the formula grid on frmMISRestore, so the
' read and the write-back can use the same columns. renameDb renames SQL Server databases,
' DeleteAllTable drops all tables but one, create_win_folder resolves the backup folder and
' XmlStrng4Db turns a grid into XML.
Imports ADODB
Imports Microsoft.VisualBasic.PowerPacks
Partial Module modFunction2

    ''' <summary>
    ''' Fills msfg1 from the old MIS data so load_mis_details can copy it back later. When bit 1 of
    ''' DatabaseType is set, it reads from the Temp MIS SQL database; otherwise it opens the backup
    ''' file at BackUp_Path.
    ''' </summary>
    Private Sub writetogrid(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef BackUp_Path As String, ByRef RecreateAy As String, Optional ByRef Backup_tblname As String = "")
        'Code Added On 4 Sep 2008
        On Error GoTo ErrHand
        Dim i As Integer
        Dim TempCon As New Connection
        Dim Common_select As String
        Dim rs_table_common As New Recordset
        frmmain.PbarMassImport(0).Value = 0
        frmmain.PbarMassImport(0).Maximum = 10
        frmmain.LblMassImport.Text = "MIS recovery process from old database is being carried out....."
        frmmain.LblMassImport.Refresh()
        ' Only the SQL route opens the Temp MIS database by connection string. The file route
        ' returns without touching the grid if the open fails.
        If (DatabaseType And 1) = 1 Then
            TempCon.ConnectionString = modFunction4.GetConStr(TempMIS_SQLDbName)
            TempCon.Open()
        Else
            If OpenDBConnection_Common(TempCon, BackUp_Path, False, False, -1, True, 0, False, False, "writetogrid") = False Then Exit Sub
        End If
        ' Clearing to zero rows and columns drops every old cell before the header row is rebuilt.
        msfg1.Rows = 0
        msfg1.Cols = 0
        ' Years up to 2011 use a fixed refund and filing column set. Later years take their
        ' columns from the formula grid, with AssesseeKey and Asstyear placed first so they land
        ' in columns 0 and 1.
        If Val(Mid(RecreateAy, 1, 4)) <= 2011 Then
            Common_select = "AssesseeKey,Asstyear,Ack_Number,Actual_Date_of_Filing,Refund_date,Refund_received,Interest_on_refund,difference_of_refund "
        Else
            Common_select = GetReqdAdvTaxCols(RecreateAy)
            Common_select = "AssesseeKey,Asstyear," & Common_select
        End If
        msfg1.Rows = 1
        ' Post-2011 SQL data is read from the table named by Backup_tblname. Every other case
        ' builds the name from the year text: for 2010-2011, characters 4 and 9 give MIS01.
        If (DatabaseType And 1) = 1 And Val(Mid(RecreateAy, 1, 4)) > 2011 Then
            rs_table_common.Open("Select " & Common_select & " from " & Backup_tblname, TempCon, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
        Else
            rs_table_common.Open("Select " & Common_select & " from MIS" & Mid(RecreateAy, 4, 1) & Mid(RecreateAy, 9, 1), TempCon, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
        End If
        If rs_table_common.EOF = False Then
            msfg1.Cols = rs_table_common.Fields.Count
            ' Rows is 1 at this point, so row 0 always receives the field names; data rows are
            ' appended below it.
            If msfg1.Rows = 1 Then
                For i = 0 To msfg1.Cols - 1
                    msfg1.TextMatrix(0, i) = rs_table_common.Fields.Item(i).Name
                Next
            End If
            While Not rs_table_common.EOF
                msfg1.Rows = msfg1.Rows + 1
                For i = 0 To msfg1.Cols - 1
                    ' Null fields leave the cell blank, and load_mis_details treats a blank cell
                    ' as "keep the existing value".
                    If IsDBNull(rs_table_common.Fields.Item(i).Value) = False Then msfg1.TextMatrix(msfg1.Rows - 1, i) = rs_table_common.Fields.Item(i).Value
                Next
                rs_table_common.MoveNext()
            End While
        End If
        If rs_table_common.State = ObjectStateEnum.adStateOpen Then rs_table_common.Close()
        ' The progress bar advances one step per call and wraps back to 0 once it reaches its
        ' maximum.
        If frmmain.PbarMassImport(0).Value = frmmain.PbarMassImport(0).Maximum Then
            frmmain.PbarMassImport(0).Value = 0
        Else
            frmmain.PbarMassImport(0).Value = frmmain.PbarMassImport(0).Value + 1
        End If
        If rs_table_common.State = ObjectStateEnum.adStateOpen Then rs_table_common.Close()
        If TempCon.State = ObjectStateEnum.adStateOpen Then TempCon.Close()
        Exit Sub
ErrHand:
        ' On failure the error is logged, and the connection and recordset are closed; the grid
        ' keeps whatever rows were already loaded.
        msglog(Err.Description & Space(10) & "writetogrid", False, True)
        close_adodbconnection_common(TempCon, True)
        close_recordsetcommon(rs_table_common, 0, 0, True)
    End Sub

    ''' <summary>
    ''' Writes each grid row back into its row in the MIS table for that row's year, matching on
    ''' AssesseeKey in grid column 0. When MISCommon is False, only the six fixed refund and filing
    ''' columns are copied; otherwise the advance-tax columns are copied.
    ''' </summary>
    Private Sub load_mis_details(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef TempConMIS As ADODB.Connection, ByRef MISCommon As Boolean, ByRef recreateAssyr As String)
        'Code Added On 08-Sep 2008
        On Error GoTo ErrHand
        Dim i, j As Integer
        Dim strsrch, column_value As String
        Dim Common_select, Adtaxreqdcols As String
        Dim rs_mis As New Recordset
        Common_select = ""
        If MISCommon Then
            Adtaxreqdcols = GetReqdAdvTaxCols(recreateAssyr)
            ' Wrapping the list in commas lets the InStr test below match whole names only, so a
            ' field named Tax does not match Tax1 in ",Tax1,Tax2,".
            Common_select = "," & Adtaxreqdcols & ","
        End If
        ' Adds one progress step per data row on top of the steps writetogrid already used.
        frmmain.PbarMassImport(0).Maximum = frmmain.PbarMassImport(0).Maximum + msfg1.Rows - 1
        For i = 1 To msfg1.Rows - 1
            strsrch = msfg1.TextMatrix(i, getcolnum("Asstyear", msfg1, 0, "", False))
            ' Builds the table suffix from the 4th and last characters of the year: 2010-2011
            ' gives 0 and 1, so the table is MIS01.
            strsrch = Mid(strsrch, 4, 1) & Mid(strsrch, Len(strsrch), 1)
            ' Single quotes in the key are doubled so the key stays a single SQL literal.
            rs_mis.Open("select * from MIS" & strsrch & " where AssesseeKey='" & Replace(msfg1.TextMatrix(i, 0), "'", "''") & "'", TempConMIS, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
            If rs_mis.EOF = False And rs_mis.BOF = False Then
                For j = 0 To rs_mis.Fields.Count - 1
                    ' Each matched field takes the grid cell under the column with the same
                    ' header. An empty cell never overwrites the value already in the database.
                    If MISCommon = False Then
                        If rs_mis.Fields.Item(j).Name = "Ack_Number" Then
                            column_value = msfg1.TextMatrix(i, getcolnum("Ack_Number", msfg1, 0, "", False))
                            If column_value <> "" Then rs_mis.Fields.Item(j).Value = column_value
                        ElseIf rs_mis.Fields.Item(j).Name = "Actual_Date_of_Filing" Then
                            column_value = msfg1.TextMatrix(i, getcolnum("Actual_Date_of_Filing", msfg1, 0, "", False))
                            If column_value <> "" Then rs_mis.Fields.Item(j).Value = column_value
                        ElseIf rs_mis.Fields.Item(j).Name = "Refund_date" Then
                            column_value = msfg1.TextMatrix(i, getcolnum("Refund_date", msfg1, 0, "", False))
                            If column_value <> "" Then rs_mis.Fields.Item(j).Value = column_value
                        ElseIf rs_mis.Fields.Item(j).Name = "Refund_received" Then
                            column_value = msfg1.TextMatrix(i, getcolnum("Refund_received", msfg1, 0, "", False))
                            If column_value <> "" Then rs_mis.Fields.Item(j).Value = column_value
                        ElseIf rs_mis.Fields.Item(j).Name = "Interest_on_refund" Then
                            column_value = msfg1.TextMatrix(i, getcolnum("Interest_on_refund", msfg1, 0, "", False))
                            If column_value <> "" Then rs_mis.Fields.Item(j).Value = column_value
                        ElseIf rs_mis.Fields.Item(j).Name = "difference_of_refund" Then
                            column_value = msfg1.TextMatrix(i, getcolnum("difference_of_refund", msfg1, 0, "", False))
                            If column_value <> "" Then rs_mis.Fields.Item(j).Value = column_value
                        End If
                    Else
                        If InStr(1, Common_select, "," & rs_mis.Fields.Item(j).Name & ",", CompareMethod.Text) > 0 Then
                            column_value = msfg1.TextMatrix(i, getcolnum(rs_mis.Fields.Item(j).Name, msfg1, 0, "", False))
                            If column_value <> "" Then rs_mis.Fields.Item(j).Value = column_value
                        End If
                    End If

                Next
                ' The row is saved only when a matching record exists; grid rows with no match are
                ' skipped without notice.
                rs_mis.Update()
            End If
            If rs_mis.State = ObjectStateEnum.adStateOpen Then rs_mis.Close()
            frmmain.PbarMassImport(0).Value = frmmain.PbarMassImport(0).Value + 1
        Next
        Exit Sub
ErrHand:
        ' An error stops the loop, so earlier rows stay updated and later rows are not processed.
        msglog(Err.Description & Space(10) & "load_mis_details", False, True)
        close_recordsetcommon(rs_mis, 0, 0, True)
    End Sub

    ''' <summary>
    ''' Returns a comma-separated list of column names, taken from column 0 of the formula grid. A
    ''' row is included only if it has an ADTAXCOLORDER value and passes the ZEROREPLACE year test.
    ''' Editable rows also need a non-blank ADTAXFORMULA; non-editable rows are always kept.
    ''' </summary>
    Private Function GetReqdAdvTaxCols(ByRef recreateAssyr As String) As String
        'Code Added On 08-Sep 2008
        On Error GoTo ErrHand
        Dim i As Integer
        Dim Adtaxreqd_cols As String
        Dim AsstFromMIS As Integer
        Dim FindYear As Byte
        Dim AdTaxColOrderCol, AdTaxFormulaCol, AdTaxEditableCol, ZeroReplaceCol As Integer
        Adtaxreqd_cols = ""
        ' The formula grid is reloaded on every call, so the column positions below are looked up
        ' again each time.
        LoadFormualDetailsToGrid(frmMISRestore.msfgFormula)
        AdTaxColOrderCol = getcolnum("ADTAXCOLORDER", frmMISRestore.msfgFormula, 0, "", False)
        AdTaxEditableCol = getcolnum("AdTaxEditable", frmMISRestore.msfgFormula, 0, "", False)
        AdTaxFormulaCol = getcolnum("ADTAXFORMULA", frmMISRestore.msfgFormula, 0, "", False)
        ZeroReplaceCol = getcolnum("ZEROREPLACE", frmMISRestore.msfgFormula, 0, "", False)

        ' Only the first four characters of the year are compared against the ZEROREPLACE range,
        ' e.g. 2012 for 2012-2013.
        AsstFromMIS = Val(Mid(recreateAssyr, 1, 4))
        For i = 1 To frmMISRestore.msfgFormula.Rows - 1
            If Trim(frmMISRestore.msfgFormula.TextMatrix(i, AdTaxColOrderCol)) <> "" Then
                FindYear = 1
                ' An empty ZEROREPLACE cell means the row applies to every year.
                If frmMISRestore.msfgFormula.TextMatrix(i, ZeroReplaceCol) <> "" Then
                    If YearRangeValied(AsstFromMIS, frmMISRestore.msfgFormula.TextMatrix(i, ZeroReplaceCol)) = False Then FindYear = 0
                End If
                If FindYear = 1 Then
                    'Changed on 17-April 2018
                    If Trim(frmMISRestore.msfgFormula.TextMatrix(i, AdTaxEditableCol)) = "1" Then
                        If Trim(frmMISRestore.msfgFormula.TextMatrix(i, AdTaxFormulaCol)) <> "" Then
                            Adtaxreqd_cols = Adtaxreqd_cols & "," & Trim(frmMISRestore.msfgFormula.TextMatrix(i, 0))
                        End If
                    Else
                        Adtaxreqd_cols = Adtaxreqd_cols & "," & Trim(frmMISRestore.msfgFormula.TextMatrix(i, 0))
                    End If
                End If
            End If
        Next
        ' Each name is added with a leading comma, so the first comma is removed: ",A,B" becomes
        ' "A,B".
        If Mid(Adtaxreqd_cols, 1, 1) = "," Then
            Adtaxreqd_cols = Mid(Adtaxreqd_cols, 2)
        End If
        GetReqdAdvTaxCols = Adtaxreqd_cols
        Exit Function
ErrHand:
        ' On error the failure is only logged, and no column list is built.
        msglog(Err.Description & Space(10) & "GetReqdAdvTaxCols", False, True)
    End Function

    ''' <summary>
    ''' Returns the path &lt;drive or folder&gt;\welrezo_backup\tax, creating both folders only
    ''' when create is True.
    ''' </summary>
    Function create_win_folder(ByRef tar_fold As String, ByRef create As Boolean, ByRef m As Byte) As String
        'Added on 4th Sep 2008
        On Error GoTo ErrHand
        Dim fso As Scripting.FileSystemObject
        Dim Dir1, s, BackupFolder As String
        Dim foundWinsql As Integer
        ' If no backup segment is found, the given path is used as the base unchanged.
        Dir1 = tar_fold
        s = UCase(tar_fold)
        ' Strips an existing welrezo_backup segment so the folder is not nested twice, e.g.
        ' "D:\Data\Welrezo_Backup\tax" becomes "D:\Data". The match ignores case.
        If InStr(1, s, "\WELREZO_BACKUP\") > 0 Then
            Dir1 = Mid(tar_fold, 1, InStr(1, s, "\WELREZO_BACKUP\") - 1)
        Else
            ' Also handles a path that ends in the backup segment with no trailing slash: for
            ' example, "D:\Data\Welrezo_Backup" becomes "D:\Data".
            foundWinsql = InStrRev(tar_fold, "\")
            If foundWinsql > 0 Then
                If UCase(Trim(Mid(tar_fold, foundWinsql))) = "\WELREZO_BACKUP" Then
                    Dir1 = Mid(tar_fold, 1, foundWinsql - 1)
                End If
            End If
        End If
        fso = New Scripting.FileSystemObjectClass
        BackupFolder = fso.BuildPath(Dir1, "welrezo_backup")
        ' The two folders are created in order, outer first, because the inner tax folder needs
        ' its parent. When create is False, the path is only composed.
        If create = True Then
            If fso.FolderExists(BackupFolder) = False Then
                fso.CreateFolder(BackupFolder)
            End If
        End If
        BackupFolder = fso.BuildPath(BackupFolder, "tax")
        If create = True Then
            If fso.FolderExists(BackupFolder) = False Then
                fso.CreateFolder(BackupFolder)
            End If
        End If
        create_win_folder = BackupFolder
        fso = Nothing
        Exit Function
ErrHand:
        ' These error numbers retry on the drive returned by get_available_drives, with creation
        ' turned on. Because m is passed ByRef and must stay below 3, a call starting at m = 0
        ' retries at most twice.
        If Err.Number = 70 Or Err.Number = 75 Then 'Added on 22 Apr 2010
            GoTo DriveNotFound
        ElseIf Err.Number = 5 Then
DriveNotFound:
            m = m + 1
            If m < 3 Then
                Return create_win_folder(get_available_drives(filemodule.curdir1), True, m)
            End If
        ElseIf Err.Number = -2147024784 Then
            ' Any other error number falls through to a message or a log entry, and the function
            ' then returns no path.
            MsgWelrezo("981", "", "", "")
        Else
            msglog(Err.Description & Space(10) & "create_win_folder", False, True)
        End If
    End Function
    ''' <summary>
    ''' Serialises grid rows 1 onward into &lt;Root&gt;&lt;Row&gt;...&lt;/Row&gt;...&lt;/Root&gt;,
    ''' using the row 0 headers as tag names and the Val of column 0 as each row's Rowid.
    ''' </summary>
    Function XmlStrng4Db(ByVal msfg As AxwingridCAERPV1.Axwingrid) As String
        'Code Added On 22 Mar 2013
        Dim str As String = ""
        On Error GoTo ErrHand
        Dim xml_Str As String
        Dim xml_strng() As String
        Dim col As Integer
        Dim row As Integer
        Dim start_index As Integer
        Dim Firstrow As Integer
        Dim Lastrow As Integer
        Dim xmlid As Integer
        Dim Colname As String
        Dim Cellval As String
        xml_Str = ""
        xml_strng = Nothing
        start_index = 0
        Firstrow = -1
        Lastrow = -1
        ' Despite its name, Firstrow ends up holding the rightmost column index that has any
        ' non-blank cell in any row, header included.
        For col = msfg.Cols - 1 To 0 Step -1
            For row = 0 To msfg.Rows - 1
                If Trim(msfg.TextMatrix(row, col)) <> "" Then
                    Firstrow = col
                    Exit For
                End If
            Next
            If Firstrow <> -1 Then
                Exit For
            End If
        Next
        ' Lastrow ends up holding the lowest-placed row with a non-blank cell in columns 1 to
        ' Firstrow; column 0 alone does not count.
        For row = msfg.Rows - 1 To 0 Step -1
            For col = 1 To Firstrow
                If Trim(msfg.TextMatrix(row, col)) <> "" Then
                    Lastrow = row
                    Exit For
                End If
            Next
            If Lastrow <> -1 Then
                Exit For
            End If
        Next
        For row = 1 To Lastrow
            For col = 0 To Firstrow
                Cellval = msfg.TextMatrix(row, col)
                ' Row 1 writes every column, even empty ones, so the first row names each column.
                ' Later rows write only non-empty cells. Column 0 always opens a <Row>.
                If Cellval <> "" Or row = 1 Then
                    ReDim Preserve xml_strng(start_index)
                    Colname = (msfg.TextMatrix(0, col))
                    If col = 0 Then
                        ' Example: headers ID,Name,Amt with row 1 = 5,A,(blank) gives
                        ' <Row><Name>A</Name><Amt></Amt><Rowid>5</Rowid></Row>. A row 2 of
                        ' 6,(blank),10 gives <Row><Amt>10</Amt><Rowid>6</Rowid></Row>.
                        xmlid = Val(Cellval)
                        xml_strng(start_index) = "<Row>"
                    Else
                        ' Cell text passes through Replace_str before being placed between tags;
                        ' header names are used as tags unchanged.
                        Cellval = Replace_str(Cellval, "normal to xml", False)
                        xml_strng(start_index) = "<" & Colname & ">" & Cellval & "</" & Colname & ">"
                    End If
                    start_index = start_index + 1
                Else
                    '20 Apr 2013
                    'Added Following Lines
                    If col = 0 Then
                        ReDim Preserve xml_strng(start_index)
                        xmlid = Val(Cellval)
                        xml_strng(start_index) = "<Row>"
                        start_index = start_index + 1
                    End If
                End If
            Next
            ' Rowid and the closing tag are appended to the last piece written for this row, so
            ' each row closes after its own columns.
            xml_strng(start_index - 1) = xml_strng(start_index - 1) & "<Rowid>" & xmlid & "</Rowid>"
            xml_strng(start_index - 1) = xml_strng(start_index - 1) & "</Row>"
        Next
        If Trim(Join(xml_strng, "")) <> "" Then
            xml_Str = "<Root>"
            xml_Str = xml_Str & Join(xml_strng, "")
            ' Maxrowid is the column 0 value of the last row processed, not the largest value
            ' found.
            xml_Str = xml_Str & "<Maxrowid>" & xmlid & "</Maxrowid>"
            xml_Str = xml_Str & "</Root>"
        End If
        Return xml_Str
ErrHand:
        msglog(Err.Description & Space(10) & "XmlStrng4Db", False, True)
        ' On error the failure is logged and an empty string is returned.
        Return str
    End Function
    ''' <summary>
    ''' Renames the MIS database or the year's ITR_MIS database to its Temp name, or back when
    ''' renameBack is True. Returns "" on success, "CANCEL" if the user declines a retry of the
    ''' forward rename, and "FAILED" on any other failure.
    ''' </summary>
    Private Function renameDb(ByRef dbname As String, ByRef recreateAssyr As String, Optional ByRef renameBack As Boolean = False) As String
        Dim Retrystatus As Boolean
        Dim mystr As String
        Dim mysqlConstr As String
        Dim NewDbname As String
        Dim ftConnection As New ADODB.Connection
        renameDb = ""
        NewDbname = ""
        mysqlConstr = ""
        On Error GoTo ErrHand
        ' For the year database, characters 3–4 and 8–9 of the year form the name: 2010-2011 gives
        ' ITR_MIS1011 and TempITR_MIS1011.
        Select Case dbname
            Case MIS_SQLDbName
                NewDbname = TempMIS_SQLDbName
                ' The forward rename connects with the saved server settings. The rename back
                ' connects through the Temp database's own connection string.
                If renameBack = False Then
                    mysqlConstr = modFunction4.GetSQLConstrFrmSettingValues("", False, Nothing, False)
                Else
                    mysqlConstr = modFunction4.GetConStr(TempMIS_SQLDbName)
                End If
            Case "ITR_MIS" & Mid(recreateAssyr, 3, 2) & Mid(recreateAssyr, 8, 2)
                NewDbname = "TempITR_MIS" & Mid(recreateAssyr, 3, 2) & Mid(recreateAssyr, 8, 2)
                If renameBack = False Then
                    mysqlConstr = modFunction4.GetConStr("ITR_MIS" & Mid(recreateAssyr, 3, 2) & Mid(recreateAssyr, 8, 2))
                Else
                    mysqlConstr = modFunction4.GetConStr("TempITR_MIS" & Mid(recreateAssyr, 3, 2) & Mid(recreateAssyr, 8, 2))
                End If
        End Select
        ' If dbname matches neither case, the connection string stays empty and this open decides
        ' the result.
        If frmmain.openSqlConnection(mysqlConstr, ftConnection, "renameDb", False) = False Then renameDb = "FAILED" : Exit Function
        If renameBack = False Then
            ' Every name is bracketed with any ] doubled, so the name stays a single identifier.
            mystr = "ALTER DATABASE [" & Replace(dbname, "]", "]]") & "] MODIFY NAME = [" & Replace(NewDbname, "]", "]]") & "]"
            ' Forces other sessions off with immediate rollback before the rename. The statement
            ' then reopens the database under its new name to all users.
            mystr = "ALTER DATABASE [" & Replace(dbname, "]", "]]") & "] SET SINGLE_USER WITH ROLLBACK IMMEDIATE; " & mystr
            mystr = mystr & "; ALTER DATABASE [" & Replace(NewDbname, "]", "]]") & "] SET MULTI_USER WITH ROLLBACK IMMEDIATE"
            Retrystatus = True
        Else
            mystr = "ALTER DATABASE [" & Replace(NewDbname, "]", "]]") & "] MODIFY NAME = [" & Replace(dbname, "]", "]]") & "]"
            mystr = "ALTER DATABASE [" & Replace(NewDbname, "]", "]]") & "] SET SINGLE_USER WITH ROLLBACK IMMEDIATE; " & mystr
            mystr = mystr & "; ALTER DATABASE [" & Replace(dbname, "]", "]]") & "] SET MULTI_USER WITH ROLLBACK IMMEDIATE"
            Retrystatus = False
        End If

        ' Sqlretry runs the batch with its own retry handling and reports progress on the
        ' mass-import bar.
        If Sqlretry(mystr, ftConnection, "recreate", frmmain.PbarMassImport(0), 5) = False Then
            If renameBack = False Then
                ' If the forward rename fails, the user decides: No returns CANCEL, and Yes
                ' retries through a fresh recursive call. There is no fixed limit on retries.
                If MsgWelrezo("1174", "", "", "") = vbNo Then
                    renameDb = "CANCEL"
                    close_adodbconnection_common(ftConnection, True)
                    Exit Function
                Else
                    ftConnection.Close()
                    renameDb = renameDb(dbname, recreateAssyr, renameBack)
                End If
            Else
                ' A failed rename back gets no retry and is reported as FAILED.
                renameDb = "FAILED"
            End If
        End If
        If ftConnection.State = ObjectStateEnum.adStateOpen Then ftConnection.Close()
        ftConnection = Nothing
        Exit Function
ErrHand:
        msglog(Err.Description & Space(10) & "RenameDb", False, True)
        renameDb = "FAILED"
        close_adodbconnection_common(ftConnection, True)
    End Function

    ''' <summary>
    ''' Drops every table listed by INFORMATION_SCHEMA.TABLES on TempCon, except the one whose name
    ''' matches AvoidDeltablename, ignoring case and surrounding spaces. The return value is always
    ''' Nothing.
    ''' </summary>
    Private Function DeleteAllTable(ByRef AvoidDeltablename As String, ByRef TempCon As ADODB.Connection)
        'Code Added On 20 Feb 2010
        DeleteAllTable = Nothing
        On Error GoTo ErrHand
        Dim Tablename As String
        Dim rs_table As New Recordset
        rs_table.Open("SELECT * FROM INFORMATION_SCHEMA.TABLES", TempCon)
        Do While rs_table.EOF = False
            Tablename = rs_table.Fields("Table_name").Value
            If UCase(Tablename) <> UCase(Trim(AvoidDeltablename)) Then
                ' The table name is bracketed with any ] doubled, so names with spaces or brackets
                ' still drop correctly.
                TempCon.Execute("drop  table  [" & Replace(Tablename, "]", "]]") & "]")
            End If
            rs_table.MoveNext()
        Loop
        close_recordsetcommon(rs_table, 0, 0, True)
        Exit Function
ErrHand:
        ' An error stops the loop, so tables after the failing one are left in place.
        msglog(Err.Description & Space(10) & "DeleteAllTable", False, True)
        close_recordsetcommon(rs_table, 0, 0, True)
    End Function
End Module
