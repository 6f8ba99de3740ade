' Records e-filing details for the PAN on the main form into a per-assessment-year Efiling table,
' and removes that PAN's rows whose acknowledgement number is blank. It also gathers GSTR-4
' question answers, reports SQL Server instances found in the registry, counts network paths
' listed in a text file, and marks the first row of each GSTFLEX row group in a grid. The Efiling
' table name is always built from AssYear in the same way, so the insert and cleanup routines work
' on the same table. Errors in each routine are written to msglog, and any open recordset or file
' is then closed.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports ADODB
Imports Scripting
Partial Module modFunction3

    Public Sub add_details_to_efilingtable(ByRef TempConMIS As ADODB.Connection, Optional ByVal is_file_close As Boolean = False)
        'Function add details of efiling return in table after save data
        On Error GoTo err1
        Dim ITR As String
        Dim Sqlstr As String
        Dim RsEfiling As ADODB.Recordset
        Dim TableName As String
        Dim FilingDate As String
        Dim Name As String
        Dim PanNo As String
        Dim Ackno As String
        Dim EFiled As String
        Dim ReturnType As String
        Dim ExeclusionAdd As Boolean
        Dim TdStr As String
        Dim rec_cnt As Object
        Dim page_cnt As Object
        Dim VPAN As String
        Dim ITRName As String
        ' GST builds skip e-filing bookkeeping entirely.
        If (GST_Software = 1) Then Exit Sub

        VPAN = Trim(UCase(frmmain.txtname(6).Text))
        FilingDate = ""
        EFiled = ""
        If Trim(VPAN) <> "" Then
            ' For years before 2013 the formula yields a numeric code: 0 original, 1 rectified, 2
            ' revised, 3 revised and rectified. Later years yield labels such as Updated Return,
            ' Revised_Defective, Revised_Rectified, Revised, Defective, Rectified or Original.
            ReturnType = Trim(get_result_from_formula(frmmain.msfg1, "S#$X={[GETVALF(@0.03.00.00.00.00IN3)]},$Y={[GETVALF(@0.03.00.00.00.00IN4)]},$Z={[GETVALF(@0.07.00.00.00.00IN9)]}E#[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]<2013)?[IF($X=Revised)?[IF($Y=Rectified)?3:2]:[IF($Y=Rectified)?1:0]]:[IF($X=Updated Return)?Updated Return:[IF([FORM1GETVALF(@1.04.01.00.00.00IN2)]=139(8A) - Updated return)?Updated Return:[IF($X=Revised)?[IF($Z=Defective)?Revised_Defective:[IF($Y=Rectified)?Revised_Rectified:Revised]]:[IF($Z=Defective)?Defective:[IF($Y=Rectified)?Rectified:Original]]]]]]"))
            If Trim(ReturnType) <> "" Then
                TdStr = Trim(frmmain.msfg1.get_TextMatrix(5, 25))
                ' Cell (5,25) holds tagged text, and the value looked up under the current
                ' ReturnType is taken as the filing date. It is then formatted day-first with
                ' slashes. If the return type gives no date, nothing is written to the table.
                FilingDate = VB.Replace(VB6.Format(Trim(GetOrSetArgValue(TdStr, "%S%" & ReturnType & "%M%", "%E%", "", False, "")), "DD/MM/YYYY"), "-", "/")
            End If
            If Trim(FilingDate) <> "" Then
                Name = Trim(frmmain.txtname(0).Text)
                ' The acknowledgement from cell (1,26) takes priority, and cell (7,9) is the
                ' fallback.
                If Trim(frmmain.msfg1.get_TextMatrix(1, 26)) <> "" Then
                    Ackno = Trim(frmmain.msfg1.get_TextMatrix(1, 26))
                Else
                    Ackno = Trim(frmmain.msfg1.get_TextMatrix(7, 9))
                End If

                ' The entered form name is turned into the ITR label, for example "Form1" becomes
                ' "ITR-1".
                ITR = VB.Replace(UCase(itr_alreadyentered), "FORM", "ITR-")
                'Opening Recordset depending upon is_file_close value
                If is_file_close = True Then
                    If Trim(Ackno) = "" Then Exit Sub
                    ' The table name keeps two characters from position 3 of AssYear and
                    ' everything from position 8. A value shaped like 2023-2024 would give
                    ' Efiling2324.
                    TableName = "Efiling" & Mid(AssYear, 3, 2) & Mid(AssYear, 8)
                    ' On file close a row is matched by PAN and acknowledgement, so a second
                    ' filing with a new acknowledgement gets its own row. Without an
                    ' acknowledgement there is nothing to record.
                    Sqlstr = "select * from [" & TableName & "] where [PAN]= '" & VB.Replace(Trim(VPAN), "'", "''") & "' and [AckNo]= '" & VB.Replace(Trim(Ackno), "'", "''") & "'"
                Else
                    Sqlstr = "select * from [Efiling" & Mid(AssYear, 3, 2) & Mid(AssYear, 8) & "] where [PAN]= '" & VB.Replace(Trim(VPAN), "'", "''") & "'"
                End If
                TableName = "Efiling" & Mid(AssYear, 3, 2) & Mid(AssYear, 8)
                RsEfiling = New ADODB.Recordset
                With RsEfiling
                    ' A placeholder row has neither an acknowledgement nor a filing date. Only the
                    ' current placeholder row is deleted here, on the common MIS connection rather
                    ' than TempConMIS, before the lookup below.
                    .Open("select * from [" & TableName & "] where ([ACKno]='' or [ACKno] is null) and ([filingDate]='' or [filingDate] is null) and PAN='" & VB.Replace(Trim(VPAN), "'", "''") & "'", ConCommonMIS, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                    If Not .EOF Then
                        .Delete(AffectEnum.adAffectCurrent)
                        ' The change log is written only when bit 1 of DatabaseType is clear. The
                        ' same check is used for every other log call in this module.
                        If Not ((DatabaseType And 1) = 1) Then Call SaveMisUpdationINUpdationLog(TableName, "|" & Trim(VPAN), "DELETE", "", False, False)
                    End If
                    .Close()
                End With
                RsEfiling = Nothing

                RsEfiling = New ADODB.Recordset
                RsEfiling.Open(Sqlstr, TempConMIS, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic, -1)
                ' A row is added only when no matching row exists. Existing rows are left
                ' untouched, so repeated saves do not duplicate or overwrite entries.
                If RsEfiling.EOF = True Then
                    RsEfiling.AddNew()
                    If Trim(Name) <> "" Then RsEfiling.Fields("Name").Value = Name
                    If Trim(FilingDate) <> "" Then RsEfiling.Fields("FilingDate").Value = FilingDate
                    If Trim(VPAN) <> "" Then RsEfiling.Fields("PAN").Value = VPAN
                    If Trim(Ackno) <> "" Then RsEfiling.Fields("AckNo").Value = Ackno
                    If Trim(ReturnType) <> "" Then RsEfiling.Fields("returnType").Value = ReturnType
                    If Trim(ITR) <> "" Then RsEfiling.Fields("ITR").Value = ITR
                    If is_file_close = True Then
                        If Trim(Ackno) <> "" Then
                            ' For a 15-character acknowledgement, the first character of its last
                            ' seven is its ninth character. A 1 there marks the return as
                            ' digitally signed and a 0 as not signed. Any other value leaves
                            ' DigitalSignature empty.
                            If Len(Ackno) = 15 Then
                                If Mid(VB.Right(Ackno, 7), 1, 1) = "1" Then
                                    EFiled = "Yes"
                                ElseIf Mid(VB.Right(Ackno, 7), 1, 1) = "0" Then
                                    EFiled = "No"
                                End If
                            End If
                        End If
                        If Trim(EFiled) <> "" Then RsEfiling.Fields("DigitalSignature").Value = Trim(EFiled)

                        ' A blank EFiled falls into the Else branch, so an unknown acknowledgement
                        ' format is still recorded as "Return uploaded".
                        If EFiled = "No" Then
                            RsEfiling.Fields("Status").Value = "Return uploaded, pending for ITR-V/ E-Verification"
                        Else
                            RsEfiling.Fields("Status").Value = "Return uploaded"
                        End If
                        RsEfiling.Fields("Last_Checked").Value = VB.Format(VB.Today, "dd-MMM-yyyy")
                    End If
                    RsEfiling.Fields("Date_time").Value = VB.Format(VB.Now, "dd-MMM-yyyy HH:mm:ss")
                    RsEfiling.Update()
                    If is_file_close Then
                        ' The log key is "AckNo|PAN", while the deletes above log "|PAN" only.
                        If Not ((DatabaseType And 1) = 1) Then Call SaveMisUpdationINUpdationLog(TableName, Trim(Ackno) & "|" & Trim(VPAN), "Addnew", "", False, False)
                    End If
                End If
                RsEfiling.Close()
                RsEfiling = Nothing
            End If
        End If
        Exit Sub
err1:
        msglog(Err.Description & Space(10) & "add_details_to_efilingtable", False, True)
        ' Releases the recordset even when the failure happened mid-update.
        Call close_recordsetcommon(RsEfiling, 0, 0, True)
    End Sub
    ''' <summary>
    ''' Builds one string from 15 global formula constants, GSTR4_QUESTION_1 to GSTR4_QUESTION_15,
    ''' each evaluated against the main grid. Every answer is wrapped on both sides by its marker,
    ''' for example "$GC_GSTR4_Q1%answer$GC_GSTR4_Q1%". The result is assigned only after the whole
    ''' loop, so an error part-way through returns an empty string.
    ''' </summary>
    Public Function gstr4_Questions() As String
        On Error GoTo err1
        Dim strGSTR4_Questions As String, CType_Key As String
        strGSTR4_Questions = ""
        gstr4_Questions = ""
        For iK As Integer = 1 To 15
            CType_Key = "GSTR4_QUESTION_" & iK
            strGSTR4_Questions = strGSTR4_Questions & "$GC_GSTR4_Q" & iK & "%" & get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue(CType_Key, "")) & "$GC_GSTR4_Q" & iK & "%"
        Next iK
        gstr4_Questions = strGSTR4_Questions
        Exit Function
err1:
        msglog(Err.Description & Space(10) & "GSTR4_Questions", False, True)
    End Function
    ''' <summary>
    ''' Looks first under the native registry path and falls back to the Wow6432Node path only when
    ''' the native path lists no instance with a version. The result is a list of names and
    ''' versions, or empty when none are found.
    ''' </summary>
    Public Function Report_SQL_Installed() As String
        On Error GoTo err1
        Dim sqlExpress As String
        sqlExpress = "SOFTWARE\Microsoft\Microsoft SQL Server"
        Report_SQL_Installed = sql_version_from_regstr(sqlExpress)
        If Report_SQL_Installed = "" Then
            sqlExpress = "SOFTWARE\Wow6432Node\Microsoft\Microsoft SQL Server"
            Report_SQL_Installed = sql_version_from_regstr(sqlExpress)
        End If
        Exit Function
err1:
        msglog(Err.Description & Space(10) & "Report_SQL_Installed", False, True)
    End Function
    Public Function sql_version_from_regstr(ByRef rootKey As String) As String
        On Error GoTo err1
        Dim index1 As Integer
        Dim sqlV As String
        Dim sqlName As String
        Dim sqlInstances As String
        Dim SQLArray() As String
        Dim lastIndex As Integer
        Dim retsqlnames As String = ""
        ' &H80000002 is HKEY_LOCAL_MACHINE. InstalledInstances is a multi-string value, so the
        ' names come back joined by null characters and are uppercased here.
        sqlInstances = VB.UCase(VB.Trim(CStr(regQuery_A_Key(&H80000002, rootKey, "InstalledInstances", ""))))
        If sqlInstances <> "" Then
            ' Splitting on null characters can leave empty trailing entries, which the loop below
            ' skips.
            SQLArray = Split(sqlInstances, vbNullChar)
            If sqlInstances = "" Then
                lastIndex = -1
            Else
                lastIndex = UBound(SQLArray)
            End If
            For index1 = LBound(SQLArray) To lastIndex
                If SQLArray(index1) <> "" Then
                    sqlName = VB.Replace(SQLArray(index1), vbNullChar, "")
                    ' Each instance's version is read from its own MSSQLServer\CurrentVersion key.
                    ' Instances with no version there are left out of the result.
                    sqlV = VB.UCase(VB.Trim(CStr(regQuery_A_Key(&H80000002, rootKey & "\" & sqlName & "\MSSQLServer\CurrentVersion", "CurrentVersion", ""))))
                    If sqlV <> "" Then
                        If retsqlnames <> "" Then
                            ' Entries are separated by a double backtick, for example "SQL Name: A
                            ' Ver: x``SQL Name: B Ver: y".
                            retsqlnames = retsqlnames & "``SQL Name: " & sqlName & " Ver: " & sqlV
                        Else
                            retsqlnames = "SQL Name: " & sqlName & " Ver: " & sqlV
                        End If
                    End If
                End If
            Next index1
        End If
        sql_version_from_regstr = retsqlnames
        Exit Function
err1:
        msglog(Err.Description & Space(10) & "sql_version_from_regstr", False, True)
    End Function
    ''' <summary>
    ''' Counts the non-blank lines of Update\NetAppPaths.txt under curdir1 that isNetworkfold
    ''' classifies as NETWORK or MAP_NET. The count is 0 when the file does not exist. The return
    ''' value itself serves as the counter.
    ''' </summary>
    Function netwrk_path_count() As Integer
        On Error GoTo err1
        Dim index1 As Integer
        Dim FileNumOfNetpath As Integer
        Dim FileSysObjectNetAppPaths As New Scripting.FileSystemObject
        Dim NetAppPathsFilePath As String
        Dim tmpNetwkpath As String
        Dim tmpNetwkpathCriteria1 As String

        NetAppPathsFilePath = curdir1 & "\Update\NetAppPaths.txt"
        If FileSysObjectNetAppPaths.FileExists(NetAppPathsFilePath) Then
            FileNumOfNetpath = FreeFile()
            FileOpen(FileNumOfNetpath, NetAppPathsFilePath, OpenMode.Input, OpenAccess.Default, OpenShare.Shared)

            ' index1 holds the open file number so the error handler can close the file. It is
            ' reset to 0 once the file is closed normally, so the handler does not close it twice.
            index1 = FileNumOfNetpath

            Do While Not EOF(FileNumOfNetpath)
                tmpNetwkpath = LineInput(FileNumOfNetpath)
                If Trim(tmpNetwkpath) <> "" Then
                    tmpNetwkpathCriteria1 = isNetworkfold(tmpNetwkpath)
                    If tmpNetwkpathCriteria1 = "NETWORK" Then
                        netwrk_path_count = netwrk_path_count + 1
                    ElseIf tmpNetwkpathCriteria1 = "MAP_NET" Then
                        netwrk_path_count = netwrk_path_count + 1
                    End If
                End If
            Loop

            FileClose(FileNumOfNetpath)
            index1 = 0
        End If
        Exit Function
err1:
        msglog(Err.Description & Space(10) & "netwrk_path_count", False, True)
        If index1 <> 0 Then
            FileClose(index1)
        End If
    End Function
    Public Sub delete_Invalidrows_efilingtable(ByRef pan_str As String)
        'this sub deletes the record of same PAN in efiling table if ack no. is blank
        On Error GoTo err_handler
        Dim Rs_Efiling As ADODB.Recordset
        Dim StrEfilingSql As String
        Dim TableName As String 'Definition of Efiling Table Name
        Rs_Efiling = Nothing
        ' pan_str is passed by reference, so the caller's variable is trimmed and reformatted as
        ' well.
        pan_str = Trim(pan_str)
        If Len(pan_str) = 10 Then
            ' A 10-character PAN is stored in spaced form, for example "ABCDE1234F" becomes "ABCDE
            ' 1234 F", to match the PAN format used in the table.
            pan_str = Mid(pan_str, 1, 5) + " " + Mid(pan_str, 6, 4) + " " + Mid(pan_str, 10, 1)
        End If

        TableName = "Efiling" & Mid(AssYear, 3, 2) & Mid(AssYear, 8)
        If CheckTableExist(ConCommonMIS, TableName, 0) Then
            Rs_Efiling = New ADODB.Recordset
            StrEfilingSql = "select * from [" & TableName & "] where [PAN]='" & VB.Replace(Trim(pan_str), "'", "''") & "'"
            ' A client-side cursor makes RecordCount return the real row count, which the check
            ' below depends on.
            Rs_Efiling.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            Rs_Efiling.Open(StrEfilingSql, ConCommonMIS, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
            'to delete the extra rows containing null acknumber
            If Not Rs_Efiling.EOF Then
                ' Blank-acknowledgement rows are removed only when the PAN has more than one row.
                ' A single row is kept even if its acknowledgement is blank.
                If Val(Rs_Efiling.RecordCount) > 1 Then
                    Rs_Efiling.MoveFirst()
                    Do While Not Rs_Efiling.EOF
                        ' Null and empty-string acknowledgements are tested separately, because
                        ' comparing a DBNull value with "" cannot be relied on.
                        If IsDBNull(Rs_Efiling.Fields("AckNo").Value) Then
                            Rs_Efiling.Delete(ADODB.AffectEnum.adAffectCurrent)
                            If Not ((DatabaseType And 1) = 1) Then Call SaveMisUpdationINUpdationLog(TableName, "|" & pan_str, "DELETE", "", False, False)
                        ElseIf Rs_Efiling.Fields("AckNo").Value = "" Then
                            Rs_Efiling.Delete(ADODB.AffectEnum.adAffectCurrent)
                            If Not ((DatabaseType And 1) = 1) Then Call SaveMisUpdationINUpdationLog(TableName, "|" & pan_str, "DELETE", "", False, False)
                        End If
                        Rs_Efiling.MoveNext()
                    Loop
                End If
            End If
        End If
        If Not Rs_Efiling Is Nothing Then Rs_Efiling.Close()
        Rs_Efiling = Nothing
        Exit Sub
err_handler:
        msglog(Err.Description & Space(10) & "delete_Invalidrows_efilingtable", False, True)
        Call close_recordsetcommon(Rs_Efiling, 0, 0, True)
    End Sub
    ''' <summary>
    ''' Marks the first row of each run of consecutive rows, from StartRow to EndRow, that share the
    ''' same key columns. The marker "|1STRW|" is set under the FR tag in column 35, and the tag is
    ''' cleared on every following row of the same run. The key columns come from the GSTFLEX
    ''' arguments in the formula of StartRow. Without GSTFLEX nothing changes.
    ''' </summary>
    Public Sub reidentify_gstflex_1st_row(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef StartRow As Integer, ByRef EndRow As Integer, Optional ByRef subwindowstart_row As Integer = 0)

        On Error GoTo err1

        Dim str_formula As String
        Dim str_split() As String
        Dim count_int As Integer
        Dim str_columns() As String
        Dim columncount_int As Integer
        Dim rowindex_int As Integer
        Dim FirstRow As Boolean
        Dim RowsEqual As Boolean

        str_formula = get_formula(msfg1, StartRow, subwindowstart_row)

        If InStr(1, str_formula, "GSTFLEX", CompareMethod.Text) = 0 Then
            Exit Sub
        Else
            ' Drops the keyword and the two characters after it, then keeps the text up to the
            ' first closing parenthesis as a pipe-separated argument list.
            str_formula = Mid(str_formula, InStr(1, str_formula, "GSTFLEX", CompareMethod.Text) + Len("GSTFLEX") + 2)
            str_formula = Mid(str_formula, 1, InStr(1, str_formula, ")") - 1)
            str_split = Split(str_formula, "|")

            If str_formula = "" Then
                count_int = -1
            Else
                count_int = UBound(str_split)
            End If

            ' The third argument lists the key columns separated by backticks. For example,
            ' "x|y|3`5" makes columns 3 and 5 the keys.
            str_columns = Split(str_split(2), "`")
            If str_split(2) = "" Then
                columncount_int = -1
            Else
                columncount_int = UBound(str_columns)
            End If

            FirstRow = True

            For rowindex_int = StartRow To EndRow
                ' Check if Rows are Equal
                If rowindex_int <> EndRow Then
                    ' Two rows count as equal only if every listed key column within the grid's
                    ' width is non-blank and matches the next row's value, ignoring case. The
                    ' first mismatch or blank ends the comparison.
                    For count_int = LBound(str_columns) To columncount_int
                        RowsEqual = False
                        If Trim(str_columns(count_int)) <> "" Then
                            If str_columns(count_int) < msfg1.Cols Then
                                If Trim(msfg1.get_TextMatrix(rowindex_int, str_columns(count_int))) <> "" Then
                                    If UCase(Trim(msfg1.get_TextMatrix(rowindex_int, str_columns(count_int)))) = UCase(Trim(msfg1.get_TextMatrix(rowindex_int + 1, str_columns(count_int)))) Then
                                        RowsEqual = True
                                    Else
                                        RowsEqual = False
                                        Exit For
                                    End If
                                Else
                                    RowsEqual = False
                                    Exit For
                                End If
                            End If
                        End If
                    Next count_int
                End If


                ' Each row's status comes from its comparison with the row before. With key values
                ' A, A, B in rows 10 to 12, row 10 is marked, row 11 is cleared, and row 12 is
                ' marked again.
                If FirstRow Then
                    ' First Row
                    If UCase(Trim(getSpaceColSpecialStringValues(Trim(msfg1.get_TextMatrix(rowindex_int, 35)), "FR", 0))) <> "|1STRW|" Then
                        ' The grid is written only when the marker actually differs, so rows that
                        ' are already correct are left as they are.
                        msfg1.set_TextMatrix(rowindex_int, 35, SetSpaceColSpecialStringValues(msfg1.get_TextMatrix(rowindex_int, 35), "FR", "|1STRW|", 0))
                    End If
                Else
                    If UCase(Trim(getSpaceColSpecialStringValues(Trim(msfg1.get_TextMatrix(rowindex_int, 35)), "FR", 0))) = "|1STRW|" Then
                        msfg1.set_TextMatrix(rowindex_int, 35, SetSpaceColSpecialStringValues(msfg1.get_TextMatrix(rowindex_int, 35), "FR", "", 0))
                    End If
                End If

                ' The last row is never compared, so whatever RowsEqual holds at that point does
                ' not matter, because the loop then ends.
                If RowsEqual Then
                    FirstRow = False
                Else
                    FirstRow = True
                End If
            Next rowindex_int

            str_split = Nothing
            str_columns = Nothing

        End If

        Exit Sub
err1:
        msglog(Err.Description & Space(10) & "reidentify_gstflex_1st_row", False, True)
    End Sub
End Module
