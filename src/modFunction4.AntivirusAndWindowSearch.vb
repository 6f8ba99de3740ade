' Provides string and grid helpers: sorting delimited text, picking Java and antivirus entries out
' of an installed-programs list, parsing formula text, finding and evaluating grid rows, reading
' marker-delimited sections, checking an OTP file, and removing repeated login rows from an Access
' database. Most routines catch errors, log the message with the routine name through msglog, and
' return whatever they have built so far. The formula routines share the grid's column layout:
' column 0 holds row keys, 8 row ids, 14 categories, 17 window headers, 20 and 27 marker text.
Imports ADODB
Imports Scripting
Imports System.Math
Imports VB = Microsoft.VisualBasic
Imports System.Text.RegularExpressions
Imports System.Type

Partial Module modFunction4

#Region "BubbleSort"

    ''' <summary>
    ''' Splits sTmp on Separator, sorts the pieces in place and joins them back with the same
    ''' separator. The order is case-insensitive by default, or by Val when numeric is non-zero. For
    ''' example, "b,A,c" with "," gives "A,b,c", and "10|9|2" sorted numerically with "|" gives
    ''' "2|9|10".
    ''' </summary>
    Public Function BubbleSort(ByVal sTmp As String, Optional ByVal numeric As Byte = 0, Optional ByRef Separator As Object = vbCrLf) As String
        On Error GoTo generateerror
        Dim TempArr
        Dim TmpVar
        Dim ub As Integer
        Dim a, b
        TempArr = Split(sTmp, Separator) 'a string,to be splitted on the basis of separator
        ' Split of an empty string still yields one element, so ub is forced to -1 and both loops
        ' are skipped, leaving Join to return empty text.
        If sTmp = "" Then
            ub = -1
        Else
            ub = UBound(TempArr)
        End If
        ' Each pass moves the largest of elements 0 to a+1 into slot a+1. A single element gives
        ' ub-1 = -1, so no pass runs.
        For a = ub - 1 To 0 Step -1
            If numeric = 0 Then 'if  alphanumerical
                For b = 0 To a
                    If LCase$(TempArr(b)) > LCase$(TempArr(b + 1)) Then
                        TmpVar = TempArr(b + 1)
                        TempArr(b + 1) = TempArr(b)
                        TempArr(b) = TmpVar
                    End If
                Next
            Else 'if numeric
                For b = 0 To a
                    ' Val reads only a leading number, so text that does not start with a number
                    ' compares as 0 and ties keep their current order.
                    If Val(TempArr(b)) > Val(TempArr(b + 1)) Then
                        TmpVar = TempArr(b + 1)
                        TempArr(b + 1) = TempArr(b)
                        TempArr(b) = TmpVar
                    End If
                Next
            End If
        Next
        BubbleSort = Join(TempArr, Separator)
        Exit Function
generateerror:
        msglog(Err.Description & Space(10) & "BubbleSort", False, True)
        Exit Function
    End Function
#End Region

#Region "Report_AV_Installed_subscript"

    ''' <summary>
    ''' With bSplit = 1 the result lists every line that starts with "java" (any case) and follows a
    ''' line break, each ended by " ~~ ", then appends the antivirus report. Otherwise the result is
    ''' the whole program list. AntiVirus always receives the antivirus report with its trailing
    ''' separator and line break removed.
    ''' </summary>
    Public Function Split_java_AntiVirus_And_Report(Optional ByVal bSplit As Byte = 0, Optional ByRef AntiVirus As String = "") As String
        On Error GoTo generateerror
        Dim TotList As String, NewList As String, AVList As String
        Dim Idx As Integer, FoundAt As Integer, LfAt As Integer, i As Integer
        NewList = ""
        TotList = List_Installed_Prgs("")
        If bSplit = 1 Then
            FoundAt = InStr(1, TotList, vbCrLf & "java", vbTextCompare)
            If FoundAt > 0 Then
                AVList = TotList
                While FoundAt > 0
                    ' Mid starts two characters past FoundAt to skip the CRLF and stops before the
                    ' next CR. For example, "x\r\njava 8\r\ny" gives FoundAt 2 and LfAt 10, so
                    ' Mid(4, 6) is "java 8". When no CRLF follows, InStr returns 0 and the loop
                    ' ends.
                    LfAt = InStr(FoundAt + 3, AVList, vbCrLf)
                    If LfAt < FoundAt Then Exit While
                    NewList = NewList & Mid(AVList, FoundAt + 2, LfAt - FoundAt - 2) & " ~~ "
                    ' Searching from LfAt lets the CRLF that ends this line also begin the next
                    ' match.
                    FoundAt = InStr(LfAt, AVList, vbCrLf & "java", vbTextCompare)
                End While
            End If
            NewList = "Only Java and AntiVirus --> " & NewList & Report_AV_Installed(TotList)
        Else
            NewList = TotList 'full application details
        End If
Report_Function:
        Split_java_AntiVirus_And_Report = NewList
        AntiVirus = Report_AV_Installed(TotList)
        ' Each report entry ends with the line's CR followed by "``". Removing "``" leaves a bare
        ' CR, which the vbCr check below strips, since the vbCrLf check does not match it.
        If Right(AntiVirus, 2) = "``" Then AntiVirus = Left(AntiVirus, Len(AntiVirus) - 2)
        If Right(AntiVirus, 2) = vbCrLf Then AntiVirus = Left(AntiVirus, Len(AntiVirus) - 2)
        If Right(AntiVirus, 1) = vbCr Then AntiVirus = Left(AntiVirus, Len(AntiVirus) - 1)
        If Right(AntiVirus, 1) = vbLf Then AntiVirus = Left(AntiVirus, Len(AntiVirus) - 1)
        Exit Function
generateerror:
        msglog(Err.Description & Space(10) & "Split_java_AntiVirus_And_Report", False, True)
    End Function

    ''' <summary>
    ''' Checks each vendor name in list order and takes the first case-insensitive hit at or after
    ''' nxt. It copies from the match, not the line start, through the line's CR, then appends "``".
    ''' After a hit, nxt becomes FAt + 2, so a later name is only sought beyond the previous hit.
    ''' </summary>
    Private Function Report_AV_Installed(ByVal sTotList As String) As String
        On Error GoTo generateerror
        Dim AvNm() As String, AvNmUbnd As Integer, ii As Integer
        Dim FAt As Integer, nxt As Object
        Dim AVReportLine As String
        AVReportLine = ""
        AvNm = Split("avast|AVG|Avira|Bitdefender|Comodo|ESET|Fortinet|G DATA|K7|Kaspersky|McAfee|" & _
                    "Microsoft security|Net Protector|Norton|Panda|Quick Heal|Symantec|Titanium|" & _
                    "Windows Defender|WardWiz", "|")
        AvNmUbnd = UBound(AvNm)
        nxt = 1
        For ii = LBound(AvNm) To AvNmUbnd
            FAt = InStr(CInt(nxt), sTotList, AvNm(ii), vbTextCompare)
            If FAt > 0 Then
                ' If no CRLF follows the match, the Mid length becomes negative. The resulting
                ' error goes to the handler, which returns the entries gathered so far.
                AVReportLine = AVReportLine & Mid(sTotList, FAt, InStr(FAt, sTotList, vbCrLf, vbBinaryCompare) - FAt + 1) & "``"
                nxt = FAt + 2
            End If
        Next
        Erase AvNm
        Report_AV_Installed = AVReportLine
        Exit Function
generateerror:
        msglog(Err.Description & Space(10) & "Report_AV_Installed", False, True)
        Report_AV_Installed = AVReportLine
    End Function

#End Region

#Region "AllRowValueFromGivenCategory_SUBScript"

    Public Function Get_windowname(ByVal FormulaValue As String) As String
        On Error GoTo generateerror
        Dim temp As String
        Dim firstbracket As String
        Dim FirstOpenbracket As String
        temp = ""
        firstbracket = InStr(1, FormulaValue, "@")
        FirstOpenbracket = InStrRev(FormulaValue, "(", CShort(firstbracket)) + 1
        If (firstbracket - FirstOpenbracket > 0) Then
            temp = Mid(FormulaValue, FirstOpenbracket, firstbracket - FirstOpenbracket)
        End If
        If InStr(1, temp, ",") > 0 Then Get_windowname = Trim(Mid(temp, 1, InStr(1, temp, ",") - 1)) : Exit Function
        Get_windowname = ""
        Exit Function
generateerror:
        msglog(Err.Description & Space(10) & "Get_windowname", False, True)
    End Function

    ''' <summary>
    ''' Scans rows from StartRow for a column 17 header whose text before "+" equals windowname,
    ''' trimmed and case-insensitive. It moves StartRow to that header, then returns the first later
    ''' row whose column 0 equals the full header text. It returns -1 if none is found. A header
    ''' with no matching row below lets the scan continue with later headers.
    ''' </summary>
    Public Function SearchWindowName(ByVal SearchGrid As AxwingridCAERPV1.Axwingrid, ByVal windowname As String, ByRef StartRow As Integer) As Integer
        On Error GoTo generateerror
        Dim i As Integer, J As Integer, OKFlag As Boolean
        SearchWindowName = -1
        For i = StartRow To SearchGrid.Rows - 1
            ' This InStr is only a quick filter, and the exact match is decided on the text before
            ' "+".
            If InStr(1, SearchGrid.TextMatrix(i, 17), windowname, vbTextCompare) > 0 Then
                OKFlag = False
                If InStr(1, SearchGrid.TextMatrix(i, 17), "+") > 0 Then
                    If UCase$(Trim$(Mid$(SearchGrid.TextMatrix(i, 17), 1, InStr(1, SearchGrid.TextMatrix(i, 17), "+") - 1))) = _
                                    UCase$(Trim$(windowname)) Then
                        OKFlag = True
                        StartRow = i
                    End If
                End If
                If OKFlag = True Then
                    OKFlag = False
                    For J = i + 1 To SearchGrid.Rows - 1
                        If Trim(UCase$(SearchGrid.TextMatrix(J, 0))) = Trim(UCase$(SearchGrid.TextMatrix(i, 17))) Then
                            SearchWindowName = J
                            Exit Function
                        End If
                    Next
                End If
            End If
        Next

        Exit Function
generateerror:
        msglog(Err.Description & Space(10) & "SearchWindowName", False, True)
        Exit Function
    End Function

    ''' <summary>
    ''' Walks rows from categrow while column 14 still equals CurCategory and skips rows marked
    ''' empty in column 20. For each row it rewrites the formula with that row's id and index,
    ''' evaluates it on frmmain.msfg1, and formats the result. The values are joined with a trailing
    ''' "^" on each.
    ''' </summary>
    Public Function AllRowValueFromGivenCategory(ByVal SearchGrid As AxwingridCAERPV1.Axwingrid, ByVal label As String, ByVal rw As Integer, ByVal categrow As Integer, ByVal CurCategory As String, ByVal givenformula As String, ByVal Window_Name As String, ByVal flg_genpdf As Boolean, ByVal advrecreate As Boolean) As String
        Dim serial_no As Integer
        On Error GoTo generateerror
        Dim i As Integer, RowFormula As String, ReturnValue As String
        Dim rowid As String
        Dim AllRowValue As String
        AllRowValue = ""
        For i = categrow To SearchGrid.Rows - 1
            If SearchGrid.TextMatrix(i, 14) <> CurCategory Then Exit For
            If InStr(SearchGrid.TextMatrix(i, 20), "±A±EMPTY±A±") <> 0 Then GoTo next_Id
            rowid = Trim(SearchGrid.TextMatrix(i, 8))
            ' The category name becomes "rowid%%ID%%i%%ID%%", and "(Window_Name," becomes "(!!i,",
            ' so the formula refers to this row. For example, row 12 turns "(Sales," into
            ' "(!!12,".
            RowFormula = Replace(givenformula, CurCategory, rowid & "%%ID%%" & i & "%%ID%%", 1, -1, vbBinaryCompare)
            RowFormula = Replace(RowFormula, "(" & Window_Name & ",", "(!!" & i & ",", 1, -1, vbBinaryCompare)
            frow = 0
            serial_no = serial_no + 1
            ' A label containing "RN" yields a running serial number instead. Empty-marked rows
            ' are skipped before counting, so with three rows and the middle one empty the values
            ' are 1 and 2.
            If InStr(1, label, "RN", vbTextCompare) > 0 Then
                ReturnValue = serial_no
            Else
                ReturnValue = get_result_from_formula(frmmain.msfg1, RowFormula)
            End If
            ' Results equal to "%%`EX`%%" are dropped and add nothing, not even a "^".
            If ReturnValue = "%%`EX`%%" Then GoTo next_Id

            ReturnValue = get_format_value(rw, ReturnValue, label, False, flg_genpdf, 0, 0, advrecreate)

            AllRowValue = AllRowValue & ReturnValue & "^"
next_Id:
        Next
        AllRowValueFromGivenCategory = AllRowValue
        Exit Function
generateerror:
        msglog(Err.Description & Space(10) & "AllRowValueFromGivenCategory", False, True)
        Exit Function
    End Function

    Public Function Get_Category(ByVal FormulaValue As String) As String
        On Error GoTo generateerror
        Dim firstbracket As String, secondbracket As String, temp As String, firstOpenbracket As String
        firstbracket = InStr(1, FormulaValue, "@") + 1
        secondbracket = InStr(CShort(firstbracket), FormulaValue, "IN")
        Do While secondbracket > 0 And Not Mid(FormulaValue, secondbracket + 2, 1) Like "#"
            secondbracket = InStr(CShort(secondbracket + 1), FormulaValue, "IN")
        Loop
        ' The category is the trimmed text between the first "@" and the next case-sensitive "IN"
        ' that is followed by the column number, so an "IN" inside the name is skipped.
        ' For example, "@SALES INCOMEIN3" gives "SALES INCOME".
        temp = Trim(Mid(FormulaValue, firstbracket, secondbracket - firstbracket))
        Get_Category = temp
        Exit Function
generateerror:
        msglog(Err.Description & Space(10) & "Get_Category", False, True)
    End Function
#End Region

#Region "Code_Grid_KeyDown_subm_Code"

    Public Sub Code_Grid_KeyDown(ByVal KeyCode As Integer, ByVal Shift As Integer, ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal FormName As String)
    End Sub

    Public Function Get_IT_ACT_Section(ByVal SpacesColVal As String) As String
        On Error GoTo generateerror

        ' Builds a MIDSTR call text naming the value with $%IT_ACT$% as both the start and end
        ' marker, and returns what midstr makes of it.
        Get_IT_ACT_Section = midstr("MIDSTR(" & SpacesColVal & ",,$%IT_ACT$%,,$%IT_ACT$%,,0")
        Exit Function
generateerror:
        msglog(Err.Description & Space(10) & "Get_IT_ACT_Section", False, True)
        Exit Function
    End Function

    Public Sub ChkNDisplayRowEditWarnMsg(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal row1 As Integer)
        Dim cur_msgid As String
        On Error GoTo generateerror

        cur_msgid = ""
        ' The marker test ignores case, but the MIDSTR text passes the marker in upper case.
        If InStr(1, msfg1.TextMatrix(row1, 27), "$%RW_MSGID$%", vbTextCompare) > 0 Then
            cur_msgid = midstr("MIDSTR(" & msfg1.TextMatrix(row1, 27) & ",,$%RW_MSGID$%,,$%RW_MSGID$%,,0")
        End If

        If cur_msgid <> "" Then MsgWelrezo(cur_msgid, "", "", "")

        Exit Sub
generateerror:
        msglog(Err.Description & Space(10) & "ChkNDisplayRowEditWarnMsg", False, True)
    End Sub

#End Region

#Region "IsAppOneTime_Subm_Code"

    ''' <summary>
    ''' Returns True only when OTP.txt in curdir1 is missing or its first line is blank. Otherwise
    ''' it returns False. It also raises a running flag when the line lacks "GST" on GST builds or
    ''' "CAERP" on other builds. The flags are only ever set to 1 here. On error it returns False,
    ''' closes the file if it is still open, and logs nothing.
    ''' </summary>
    Public Function IsAppOneTime() As Boolean
        On Error GoTo ErrHndl
        Dim flnm As Integer
        Dim temp_filenum As Integer
        Dim string_in_OTP_file As String
        Dim otp_filenm As String
        string_in_OTP_file = ""
        otp_filenm = curdir1 & "\OTP.txt"
        If (Dir$(otp_filenm, vbNormal) = "") = False Then
            flnm = FreeFile()
            FileOpen(flnm, otp_filenm, OpenMode.Input, , OpenShare.Shared)
            ' temp_filenum records the open file so the handler can close it if LineInput fails.
            temp_filenum = flnm
            If EOF(flnm) = False Then string_in_OTP_file = LineInput(flnm)
            FileClose(flnm)
            temp_filenum = 0
        End If

        If Trim$(string_in_OTP_file) = "" Then
            IsAppOneTime = True
        End If
        If (GST_Software = 1 And InStr(1, string_in_OTP_file, "GST", vbTextCompare) = 0) Then
            bAppOTPRunning_gst = 1
        End If
        If (GST_Software = 0 And InStr(1, string_in_OTP_file, "CAERP", vbTextCompare) = 0) Then
            bAppOTPRunning_saral = 1 'for showing entry page only - when OTP not given
        End If

        Exit Function
ErrHndl:
        If temp_filenum <> 0 Then
            FileClose(temp_filenum)
        End If
        Exit Function
    End Function

#End Region

#Region "STLoginDetailsVC"

    ''' <summary>
    ''' Opens ST_MIS.mdb under the service tax data folder. It finds each UserName with more than
    ''' one LoginDetails row and deletes all of that user's rows, not just the extra ones. A missing
    ''' file skips the work but the connection is still closed.
    ''' </summary>
    Public Sub STLoginDetailsVC()
        On Error GoTo generateerror
        Dim fs As New FileSystemObject
        Dim ST_Mis_Path As String, Connection As Connection
        Dim st_userNm As String, SqlStr As String, RS_LoginDetails As Recordset
        ST_Mis_Path = ServiceTax_data_folder_path & "\OtherData\ST_MIS.mdb"
        Connection = New ADODB.Connection
        RS_LoginDetails = New ADODB.Recordset

        If fs.FileExists(ST_Mis_Path) Then
            If Connection.State <> ADODB.ObjectStateEnum.adStateOpen Then
                If OpenDBConnection_Common(Connection, ST_Mis_Path, False, False, -1, True, 0, False, False, "STLoginDetailsVC") = False Then Exit Sub
            End If
            RS_LoginDetails.Open("select UserName from LoginDetails group by UserName having COUNT(*)>1", Connection, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
            While RS_LoginDetails.EOF = False
                st_userNm = RS_LoginDetails.Fields("UserName").Value
                ' Single quotes are doubled so that the name stays inside the SQL string literal.
                SqlStr = "Delete * from LoginDetails where UserName = '" & Replace(st_userNm, "'", "''") & "'"
                ExecuteQuery(SqlStr, Connection)
                RS_LoginDetails.MoveNext()
            End While
            RS_LoginDetails.Close()
        End If
        RS_LoginDetails = Nothing

        close_adodbconnection_common(Connection, True)
        Exit Sub
generateerror:
        SqlStr = Err.Description & Space(10) & "STLoginDetailsVC"
        msglog(SqlStr, False, True)
        close_adodbconnection_common(Connection, True)
        close_recordsetcommon(RS_LoginDetails, 0, 0, True)
    End Sub

#End Region

End Module
