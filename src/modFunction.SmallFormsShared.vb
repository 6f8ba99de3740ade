Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

' Members of the small forms' work (tree map, date settings, report, restore, about, help, bill)
' that other forms and modules call unqualified, so they live in the modules beside the code
' they work with.
Partial Module modTBGrid

    ''' <summary>
    ''' The keyboard and search moves of a tree grid. Mode 0 opens or closes the group on the
    ''' current row (a step off the tree column to the right or left, or a double-click on a
    ''' group). Mode 1 brings the current row, just found by a search, into view by opening every
    ''' group above it; with MainNatureStr (the nature the head was found by) the row's own group
    ''' is opened too, so its heads show.
    ''' </summary>
    Public Sub TreeRowColChangeEvent(ByRef grid As AxwingridCAERPV1.Axwingrid, ByVal Mode As Integer, ByVal MainNatureStr As String)
        On Error GoTo ErrHandler
        Dim Row As Integer = grid.Row
        Dim Groups As New List(Of Integer)
        Dim r As Integer
        If Mode = 0 Then
            TreeHandler(grid, 0, 0, False)
            Exit Sub
        End If
        If Trim(MainNatureStr) <> "" Then Groups.Add(Row)
        r = GetParentRow(grid, Row, 0)
        Do While r <> -1
            Groups.Insert(0, r)
            r = GetParentRow(grid, r, 0)
        Loop
        For Each r In Groups
            If Trim(grid.TextMatrix(r, CInt(Val(grid.TextMatrix(1, 2))))) = "+" Then
                grid.Row = r
                TreeHandler(grid, 0, 0, False)
            End If
        Next
        grid.Row = Row
        If Not grid.RowIsVisible(Row) Then grid.TopRow = Row
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "TreeRowColChangeEvent", False, True)
    End Sub

End Module

Partial Module modFunction

    ''' <summary>
    ''' The way searchforindex is to look for nextformulaindex from row currow when the two
    ''' indexes differ in length: the part both have is compared as text, as indexes of one length
    ''' are; when it is equal the shorter index is the group above. 10 (upward) when the index
    ''' sought comes before the row's own, 2 (downward) otherwise, 1 (whole grid) on an error.
    ''' </summary>
    Public Function ReturnSearchHead(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal currow As Integer, ByVal nextformulaindex As String) As Integer
        On Error GoTo ErrHandler
        Dim cur As String = Trim(msfg1.TextMatrix(currow, 8))
        Dim sought As String = Trim(nextformulaindex)
        Dim n As Integer = Math.Min(Len(cur), Len(sought))
        If Left(cur, n) > Left(sought, n) Or (Left(cur, n) = Left(sought, n) And Len(cur) > Len(sought)) Then
            ReturnSearchHead = 10
        Else
            ReturnSearchHead = 2
        End If
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "ReturnSearchHead", False, True)
        ReturnSearchHead = 1
    End Function

    ''' <summary>
    ''' The file named has been closed: a lock put on it for an error found in its data
    ''' (FileLockedByError, with the message VC_errmsgid that the refused actions show) goes with
    ''' it, so the next file opened or created is not locked.
    ''' </summary>
    Public Sub FileClosed_Event(ByVal filename As String)
        FileLockedByError = 0
        VC_errmsgid = ""
    End Sub

    ''' <summary>
    ''' Puts a date setting into the open file: value goes into column colnum (a number, or a
    ''' column name such as "space") of the row whose index is in_dex, in the main grid for window
    ''' "MAIN", otherwise in that sub-window's rows of the worksheet grids. False when no such row
    ''' is there; showMsg 1 then tells the user.
    ''' </summary>
    Public Function UpdateDateSetingsToGrid(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByVal in_dex As String, ByVal colnum As String, ByVal windowname As String, ByVal value As String, Optional ByVal showMsg As Byte = 0) As Boolean
        On Error GoTo ErrHandler
        Dim col, r, i, sw As Integer
        Dim swCell As String
        col = IIf(IsNumeric(Trim(colnum)), Val(colnum), get_colnumber_for_colname(Trim(colnum)))
        If col > 0 Then
            If UCase(Trim(windowname)) = "MAIN" Then
                r = searchforindex(msfg1, Trim(in_dex), 0, 1, False, 0, "")
                If r > 0 Then msfg1.TextMatrix(r, col) = value : UpdateDateSetingsToGrid = True
            Else
                ' A main row whose column 17 holds "+n" keeps its sub-window in MSFGsw(n).
                For i = 0 To msfg1.Rows - 1
                    swCell = Trim(msfg1.TextMatrix(i, 17))
                    If InStr(1, swCell, "+") > 0 Then
                        sw = CInt(Val(Mid(swCell, InStr(1, swCell, "+") + 1)))
                        r = searchforindex(frmmain.MSFGsw(sw), Trim(in_dex), 0, 1, False, 0, Trim(windowname))
                        If r > 0 Then frmmain.MSFGsw(sw).TextMatrix(r, col) = value : UpdateDateSetingsToGrid = True
                    End If
                Next
            End If
        End If
        If Not UpdateDateSetingsToGrid Then
            msglog("Setting not put into the file: window " & windowname & ", index " & in_dex & ", column " & colnum & Space(10) & "UpdateDateSetingsToGrid", False, True)
            If showMsg = 1 Then MsgBoxvb6("The setting of '" & windowname & "' (" & in_dex & ") could not be put into this file.", MsgBoxStyle.Information, ProductTitle)
        End If
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "UpdateDateSetingsToGrid", False, True)
        UpdateDateSetingsToGrid = False
    End Function

End Module

Partial Module modFunction2

    ''' <summary>
    ''' Writes the report grids of MDIItax to Excel, each line on the sheet row of its report row
    ''' number (MSFG_report column 10, Msfg_reportmorcols column 14), as the report tables lay
    ''' them out: the text in column A, then its amounts (MSFG_report columns 1-4; the wide
    ''' schedule's columns 1-10 and 16-29), bold where its font starts with "B". Page 0 writes
    ''' both grids, any other page only the wide schedule. MSFG_report is the worksheet to write
    ''' into; without one a new workbook is opened and shown.
    ''' </summary>
    Public Sub reportinexcel(Optional ByVal MSFG_report As Object = Nothing, Optional ByVal ProgressBar1 As Object = Nothing, Optional ByVal Page As Byte = 0)
        On Error GoTo ErrHandler
        Dim xlApp As Object = Nothing
        Dim xlSheet As Object = MSFG_report
        Dim grid As AxwingridCAERPV1.Axwingrid
        Dim cols As New List(Of Integer)
        Dim wide As Boolean
        Dim i, k, r, lastRow As Integer
        If xlSheet Is Nothing Then
            CreateExcelappObject(xlApp)
            xlSheet = xlApp.Workbooks.Add.Worksheets(1)
        End If
        If ProgressBar1 IsNot Nothing Then
            ProgressBar1.Maximum = MDIItax.MSFG_report.Rows + MDIItax.Msfg_reportmorcols.Rows
            ProgressBar1.Value = 0
        End If
        For Each grid In If(Page = 0, New AxwingridCAERPV1.Axwingrid() {MDIItax.MSFG_report, MDIItax.Msfg_reportmorcols}, New AxwingridCAERPV1.Axwingrid() {MDIItax.Msfg_reportmorcols})
            wide = grid Is MDIItax.Msfg_reportmorcols
            cols.Clear()
            For k = 1 To IIf(wide, 29, 4)
                If k <= 10 Or k >= 16 Then cols.Add(k)
            Next
            For i = 1 To grid.Rows - 1
                r = CInt(Val(grid.TextMatrix(i, IIf(wide, 14, 10))))
                If r <= 0 Then r = lastRow + 1
                xlSheet.Cells(r, 1).Value = grid.TextMatrix(i, 0)
                For k = 0 To cols.Count - 1
                    If Trim(grid.TextMatrix(i, cols(k))) <> "" Then xlSheet.Cells(r, k + 2).Value = grid.TextMatrix(i, cols(k))
                Next
                If UCase(Left(Trim(grid.TextMatrix(i, IIf(wide, 12, 7))), 1)) = "B" Then xlSheet.Rows(r).Font.Bold = True
                If r > lastRow Then lastRow = r
                If ProgressBar1 IsNot Nothing Then ProgressBar1.Value = Math.Min(ProgressBar1.Value + 1, ProgressBar1.Maximum)
            Next
        Next
        If xlApp IsNot Nothing Then xlApp.Visible = True
        Exit Sub
ErrHandler:
        ' 429 and 91: Excel could not be started.
        If Err.Number = 429 Or Err.Number = 91 Then
            MsgWelrezo("726", "", "", "")
        Else
            msglog(Err.Description & Space(10) & "reportinexcel", False, True)
        End If
    End Sub

End Module

Partial Module modFunction3

    ''' <summary>
    ''' The help bookmark made from a window or head name: each character other than a letter, a
    ''' digit or "_" is replaced by ReplaceWith ("" drops it), so "Salary (Part A)" gives
    ''' "SalaryPartA".
    ''' </summary>
    Public Function SpecialCharsreplaceForSWHelp(ByVal BookMark As String, ByVal ReplaceWith As String) As String
        Dim result As New System.Text.StringBuilder
        For Each ch As Char In Trim(BookMark)
            If Char.IsLetterOrDigit(ch) Or ch = "_"c Then result.Append(ch) Else result.Append(ReplaceWith)
        Next
        Return result.ToString()
    End Function

    ''' <summary>
    ''' Corrupted data found in the open file at the point numbered er_num (a row or index that
    ''' must be there is not). The number goes to the log; displaymsg tells the user; abortFlag
    ''' closes the file unsaved and starts a new one, so the corrupted data is neither worked on
    ''' nor saved. NewFile says the caller starts the new file itself.
    ''' </summary>
    Public Sub corrupr_handler(ByRef er_num As String, Optional ByRef abortFlag As Boolean = True, Optional ByRef displaymsg As Boolean = True, Optional ByRef NewFile As Boolean = False)
        On Error GoTo ErrHandler
        msglog("Corrupted data, error no. " & er_num & Space(10) & "corrupr_handler", False, True)
        If displaymsg And ExeRunningInHiddenMode = 0 Then
            MsgBoxvb6("Corrupted data has been detected in this file (Error No.: " & er_num & "). The file will be closed without saving. Contact Customer Care for further assistance.", MsgBoxStyle.Critical, ProductTitle)
        End If
        If abortFlag And Not NewFile Then
            setflags_forfile_edit(True)
            frmmain.newselect(False, True, "")
        End If
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "corrupr_handler", False, True)
    End Sub

End Module

Partial Module modTB

    ''' <summary>Fits a form to the screen when it is loaded (see resolutionsetings).</summary>
    Public Sub SetResForform(ByVal FormName As String, ByVal frm As Object)
        resolutionsetings(FormName, frm, False)
    End Sub

    ''' <summary>
    ''' The keys a date box takes: digits, letters (a month typed as text), the separators
    ''' ". / - " and space, and control keys. Any other key is refused (KeyAscii 0).
    ''' </summary>
    Public Sub keypress_date_validations(ByVal txtinput As System.Windows.Forms.TextBox, ByRef KeyAscii As Integer)
        If KeyAscii < 32 Then Exit Sub
        If Not (Char.IsLetterOrDigit(ChrW(KeyAscii)) Or InStr(1, "./- ", ChrW(KeyAscii)) > 0) Then KeyAscii = 0
    End Sub

End Module

Partial Module ModFilter

    ''' <summary>
    ''' The computer key shown in About and sent with registration and support requests. Only the
    ''' licence service knows how it is made from this PC and the serial number, so it is asked
    ''' for it; RegType gets the edition letter of the registration from it.
    ''' </summary>
    Public Function return_CompKey(ByVal KeyPart1 As String, ByVal KeyPart2 As String, ByVal KeyPart3 As String, ByVal KeyOption1 As Integer, ByVal KeyPart4 As String, ByVal SerialNo As String, ByVal KeyOption2 As Integer, ByRef RegType As String) As String
        On Error GoTo ErrHandler
        return_CompKey = CommonObj.return_CompKey_fromDll(KeyPart1, KeyPart2, KeyPart3, KeyOption1, KeyPart4, SerialNo, KeyOption2, RegType)
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "return_CompKey", False, True)
        return_CompKey = ""
    End Function

    ''' <summary>
    ''' Brings the user's own list items (ulistitem, ulistitemsub, listitemsfrm of UserList.mdb,
    ''' through ModCon, else condue) up to this version: each item that LstItemVC (others.mdb)
    ''' lists for its table, category, window, index and column and from year gets that row's
    ''' To_Year, is marked VCDone and stamped with the batch, the way Add_items_to_List stamps a
    ''' new item. Rows whose action is DELETE are passed over there and here. FromRestore also
    ''' takes items marked done by an older batch, as a restored list may come from one.
    ''' </summary>
    Public Sub ListItem_versionconversion(Optional ByVal FromRestore As Boolean = False, Optional ByVal ModCon As ADODB.Connection = Nothing)
        On Error GoTo ErrHandler
        Dim rs As New ADODB.Recordset
        Dim cmd As ADODB.Command
        Dim tbl, sql As String
        Dim fromYear As Double
        If ModCon Is Nothing Then ModCon = condue
        rs.Open("select * from LstItemVC where ucase(trim(action))<>'DELETE' or isnull(action)=true", conothers, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
        Do While Not rs.EOF
            tbl = LCase(Trim(rs.Fields("UserdataTableName").Value & ""))
            If tbl = "ulistitem" Or tbl = "ulistitemsub" Or tbl = "listitemsfrm" Then
                ' A from year of 0 or none stands for 2003, as in VersionconversionForF3item.
                fromYear = Val(rs.Fields("From_Year").Value & "")
                If fromYear = 0 Then fromYear = 2003
                sql = "update [" & tbl & "] set To_Year=?, VCDone='YES', BatchNum=? where trim(category)=? and trim([index])=? and trim(input)=?" & _
                      IIf(tbl = "ulistitem", "", " and ucase(trim(mainfieldname))=?") & _
                      IIf(fromYear = 2003, " and (From_Year=? or From_Year=0 or From_Year is null)", " and From_Year=?") & _
                      " and (VCDone is null or ucase(VCDone)<>'YES'" & IIf(FromRestore, " or BatchNum is null or BatchNum<?", "") & ")"
                cmd = New ADODB.Command
                cmd.ActiveConnection = ModCon
                cmd.CommandText = sql
                cmd.Parameters.Append(cmd.CreateParameter("", ADODB.DataTypeEnum.adDouble, ADODB.ParameterDirectionEnum.adParamInput, 0, Val(rs.Fields("To_Year").Value & "")))
                cmd.Parameters.Append(cmd.CreateParameter("", ADODB.DataTypeEnum.adDouble, ADODB.ParameterDirectionEnum.adParamInput, 0, Val(batchno)))
                For Each v As String In {"Category", "index", "col", "windowname"}
                    If v <> "windowname" Or tbl <> "ulistitem" Then cmd.Parameters.Append(cmd.CreateParameter("", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 255, IIf(v = "windowname", UCase(Trim(rs.Fields(v).Value & "")), Trim(rs.Fields(v).Value & ""))))
                Next
                cmd.Parameters.Append(cmd.CreateParameter("", ADODB.DataTypeEnum.adDouble, ADODB.ParameterDirectionEnum.adParamInput, 0, fromYear))
                If FromRestore Then cmd.Parameters.Append(cmd.CreateParameter("", ADODB.DataTypeEnum.adDouble, ADODB.ParameterDirectionEnum.adParamInput, 0, Val(batchno)))
                cmd.Execute()
            End If
            rs.MoveNext()
        Loop
        rs.Close()
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "ListItem_versionconversion", False, True)
        close_recordsetcommon(rs, 0, 0, True)
    End Sub

End Module
