Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

' Members of modFunction2 that its callers use: the Excel constants the
' report sheets are formatted with, the process look-ups, the grid helpers of the data-entry
' windows and the exports of grid data to Excel.
Partial Module modFunction2

    ' Excel's own values, set on the late-bound sheet objects (see the xl constants of modFunction4).
    Public Enum XlLineStyle
        xlContinuous = 1
        xlDouble = -4119
    End Enum
    Public Enum XlBorderWeight
        xlThin = 2
        xlThick = 4
    End Enum
    Public Enum XlHAlign
        xlHAlignCenter = -4108
        xlHAlignLeft = -4131
        xlHAlignRight = -4152
    End Enum
    Public Enum XlPageBreak
        xlPageBreakManual = -4135
    End Enum
    Public Enum XlPageOrientation
        xlPortrait = 1
        xlLandscape = 2
    End Enum

    ''' <summary>Row or column of the first/last filled cell of a sheet: get_TextUsedRangeRowCol.</summary>
    Public Function TextUsedRangeRowCol(ByVal xlSH As Object, Optional ByVal FirstRow As Boolean = False, Optional ByVal FirstCol As Boolean = False, Optional ByVal lastrow As Boolean = False, Optional ByVal lastcol As Boolean = False) As Integer
        Return get_TextUsedRangeRowCol(xlSH, FirstRow, FirstCol, lastrow, lastcol)
    End Function

    ''' <summary>
    ''' Number of printed columns in a column-width list of grid column 31 ("10\0\5" gives 2):
    ''' the fields with a width above 0, as set_print_cols counts them.
    ''' </summary>
    Public Function count_cols(ByVal colwidths As String) As Integer
        Dim w As String
        For Each w In Split(colwidths, "\")
            If Val(Trim(w)) > 0 Then count_cols = count_cols + 1
        Next
    End Function

    ''' <summary>
    ''' The pattern kept for column ColNo (colsel when -1) in the pattern list of grid column 27:
    ''' the entry standing where ColNo stands in the input-column list of column 11, the lists
    ''' cut as checkfordatavalidity cuts them ("," outside "[...]").
    ''' </summary>
    Public Function GetPatternString(ByVal InputCol As String, ByVal PatternCol As String, Optional ByVal ColNo As Integer = -1) As String
        On Error GoTo ErrHandler
        Dim cols() As String, patterns() As String, i As Integer
        GetPatternString = ""
        If ColNo = -1 Then ColNo = colsel
        If Trim(InputCol) = "" Or Trim(PatternCol) = "" Then Exit Function
        cols = Split(InputCol, ",")
        For i = 0 To UBound(cols)
            If Val(cols(i)) = ColNo Then
                patterns = str_cut(form_SepCutArgArr("SepCut", ",", "[", "]"), PatternCol, i)
                If i <= UBound(patterns) Then GetPatternString = Trim(patterns(i))
                Exit Function
            End If
        Next
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "GetPatternString", False, True)
    End Function

    ''' <summary>
    ''' Opens every folded heading that hides row rw (column 18 counts them), from the nearest
    ''' heading upward, so that the row is shown.
    ''' </summary>
    Public Sub ExpandAll(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal rw As Integer)
        On Error GoTo ErrHandler
        Dim i As Integer, star As Integer, code As String
        For i = rw - 1 To 1 Step -1
            If Val(Trim(msfg1.get_TextMatrix(rw, 18))) <= 0 Then Exit For
            If Trim(msfg1.get_TextMatrix(i, 0)) = "+" Then
                ' The heading's section is the start of its column 8 code, as foldunfold takes it.
                star = InStr(1, Trim(msfg1.get_TextMatrix(i, 14)), "*")
                code = Mid(Trim(msfg1.get_TextMatrix(i, 8)), 1, IIf(star = 1, 1, star + 2))
                If Mid(Trim(msfg1.get_TextMatrix(rw, 8)), 1, Len(code)) = code Then
                    foldunfold(msfg1, i + 1, "+", 1)
                    msfg1.set_TextMatrix(i, 0, "-")
                End If
            End If
        Next
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "ExpandAll", False, True)
    End Sub

    ''' <summary>
    ''' True when this install's folder is one of the "&gt;&gt;"-separated app paths of a data-path
    ''' entry, matched as UpdateAppPathInDPList matches it.
    ''' </summary>
    Public Function WhetherCurrAppPathInDPList(ByVal DPListAppPaths As String) As Boolean
        Return UpdateAppPathInDPList(DPListAppPaths, 0) <> DPListAppPaths
    End Function

    ''' <summary>
    ''' The file or folder path written in the current grid cell (CtrlType 0) or text box
    ''' (CtrlType 1), from its drive or "\\" on, when that file or folder exists; "" otherwise.
    ''' Words after the path are dropped one by one until the rest exists.
    ''' </summary>
    Public Function extractAndCheck_Pathisvalid(ByVal ctrl As Object, ByVal CtrlType As Byte) As String
        On Error GoTo ErrHandler
        Dim txt As String, st As Integer
        extractAndCheck_Pathisvalid = ""
        If CtrlType = 0 Then txt = ctrl.get_TextMatrix(ctrl.Row, ctrl.Col) Else txt = ctrl.Text
        txt = Trim(Replace(txt, """", ""))
        st = InStr(1, txt, ":\")
        If st > 1 Then
            st = st - 1
        Else
            st = InStr(1, txt, "\\")
        End If
        If st = 0 And txt <> "" AndAlso System.IO.Path.IsPathRooted(txt) Then st = 1
        If st = 0 Then Exit Function
        txt = Mid(txt, st)
        Do While txt <> ""
            If System.IO.File.Exists(txt) Or System.IO.Directory.Exists(txt) Then Return txt
            st = InStrRev(txt, " ")
            If st = 0 Then Exit Do
            txt = RTrim(Left(txt, st - 1))
        Loop
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "extractAndCheck_Pathisvalid", False, True)
    End Function

    ''' <summary>
    ''' For a cell that can be turned between input and output: "I" when it is an input cell now
    ''' (offer output), "O" when it is an output cell, as such a cell is until first turned (offer
    ''' input); "" for any other cell.
    ''' </summary>
    Public Function IOMenuMakeVisible(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal trow As Integer, ByVal tCol As Integer) As String
        On Error GoTo ErrHandler
        Dim iostr As String = ""
        IOMenuMakeVisible = ""
        If IsIOCell(msfg1, trow, tCol, iostr, "", "", "", "", "") Then
            IOMenuMakeVisible = IIf(iostr = "I", "I", "O")
        End If
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "IOMenuMakeVisible", False, True)
    End Function

    ''' <summary>
    ''' Setting FieldName of the open form (frmforms_form_name) from the form settings table
    ''' frmforms of the year's Others database: DATA (the table of its entries), LIST (its list
    ''' items), LBLTABLE, DOTFILE, PDFFILE, PROCEDURE_NUM, XMLTEMPLATE, REF_TABLE. ChkStatus comes
    ''' back True when the table so named has a status column, whose rows are then taken by the
    ''' current status.
    ''' </summary>
    Public Function frmforms_table_get(ByVal FieldName As String, ByRef ChkStatus As Boolean) As String
        On Error GoTo ErrHandler
        Dim cmd As New ADODB.Command
        Dim rs As New ADODB.Recordset
        Dim i As Integer
        frmforms_table_get = ""
        ChkStatus = False
        cmd.ActiveConnection = ConOtherAY
        cmd.CommandText = "select [" & FieldName & "] from frmforms where ucase(trim(form_name)) = ?"
        cmd.Parameters.Append(cmd.CreateParameter("form_name", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 255, UCase(Trim(frmforms_form_name))))
        rs.Open(cmd, , ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
        If Not rs.EOF Then
            If Not IsDBNull(rs.Fields(0).Value) Then frmforms_table_get = Trim(rs.Fields(0).Value)
        End If
        rs.Close()
        If frmforms_table_get <> "" And UCase(FieldName) = "DATA" Then
            rs.Open("select * from [" & frmforms_table_get & "] where 1=0", ConOtherAY, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
            For i = 0 To rs.Fields.Count - 1
                If UCase(rs.Fields(i).Name) = "STATUS" Then ChkStatus = True
            Next
            rs.Close()
        End If
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "frmforms_table_get " & FieldName & " " & frmforms_form_name, False, True)
        close_recordsetcommon(rs, 0, 0, False)
    End Function

    ' One row a running process: 0 name, 1 computer, 2 exe path, 3 command line, 4 exe name,
    ' 5 process id, 6 parent's id, 7 session. WMI where Windows has it, else the process table
    ' and /proc, where a program run by mono is named by its .exe.
    Private Function ProcessRows() As List(Of String())
        Dim rows As New List(Of String())
        Try
            Using searcher As New System.Management.ManagementObjectSearcher("select Name, CSName, ExecutablePath, CommandLine, ProcessId, ParentProcessId, SessionId from Win32_Process")
                For Each mo As System.Management.ManagementObject In searcher.Get()
                    rows.Add(New String() {mo("Name") & "", mo("CSName") & "", mo("ExecutablePath") & "", mo("CommandLine") & "", mo("Name") & "", mo("ProcessId") & "", mo("ParentProcessId") & "", mo("SessionId") & ""})
                Next
            End Using
            Return rows
        Catch ex As Exception
            rows.Clear()
        End Try
        Dim p As Process, exe, path, cmdline, stat, ppid, sess, args() As String
        For Each p In Process.GetProcesses()
            exe = "" : path = "" : cmdline = "" : ppid = "" : sess = ""
            Try
                exe = p.ProcessName
                sess = p.SessionId
                If System.IO.File.Exists("/proc/" & p.Id & "/cmdline") Then
                    cmdline = System.IO.File.ReadAllText("/proc/" & p.Id & "/cmdline")
                    args = Split(cmdline, vbNullChar)
                    cmdline = Trim(Replace(cmdline, vbNullChar, " "))
                    If UBound(args) > 0 AndAlso InStr(1, System.IO.Path.GetFileName(args(0)), "mono", CompareMethod.Text) = 1 Then
                        For Each a As String In args
                            If LCase(Right(a, 4)) = ".exe" Then path = a : exe = System.IO.Path.GetFileName(a) : Exit For
                        Next
                    End If
                    ' /proc/<id>/stat: "id (name) state parent-id ...".
                    stat = System.IO.File.ReadAllText("/proc/" & p.Id & "/stat")
                    ppid = Split(Mid(stat, InStrRev(stat, ")") + 2), " ")(1)
                End If
                If path = "" Then path = p.MainModule.FileName
            Catch ex As Exception
            End Try
            If LCase(Right(exe, 4)) <> ".exe" Then exe = exe & ".exe"
            rows.Add(New String() {exe, Environment.MachineName, path, cmdline, exe, CStr(p.Id), ppid, sess})
        Next
        Return rows
    End Function

    ' "C:\A\B\" and "c:/a/b" are the same folder.
    Private Function SamePath(ByVal path1 As String, ByVal path2 As String) As Boolean
        Return UCase(Trim(Replace(path1, "/", "\"))).TrimEnd("\"c) = UCase(Trim(Replace(path2, "/", "\"))).TrimEnd("\"c)
    End Function

    ''' <summary>
    ''' True when a program named ExeName runs from folder ExePath (or is the file ExePath; any
    ''' place when ""). ProcessId gets the id of the copy found. ProcessExitWait milliseconds are
    ''' given to running copies to end before the answer. CurrentSessionOnly counts only copies
    ''' of this Windows session (a server licence runs one session a user);
    ''' ExcludeCurrentProcess leaves this program's own process out.
    ''' </summary>
    Public Function IsExeRunning(ByVal ExeName As String, ByVal ExePath As String, Optional ByVal ProcessExitWait As Integer = 0, Optional ByRef ProcessId As Integer = 0, Optional ByVal CurrentSessionOnly As Boolean = False, Optional ByVal ExcludeCurrentProcess As Boolean = False) As Boolean
        Dim waituntil As Date = Now.AddMilliseconds(ProcessExitWait)
        Dim row() As String, exefile As String, mysession As String = "", myid As String
        Try
            myid = CStr(Process.GetCurrentProcess().Id)
            If CurrentSessionOnly Then mysession = CStr(Process.GetCurrentProcess().SessionId)
            Do
                For Each row In ProcessRows()
                    If UCase(Trim(row(4))) <> UCase(Trim(ExeName)) Then Continue For
                    exefile = Replace(row(2), "/", "\")
                    If Trim(ExePath) <> "" AndAlso Not (SamePath(exefile, ExePath) Or SamePath(Left(exefile, Math.Max(InStrRev(exefile, "\") - 1, 0)), ExePath)) Then Continue For
                    If CurrentSessionOnly AndAlso row(7) <> mysession Then Continue For
                    If ExcludeCurrentProcess AndAlso row(5) = myid Then Continue For
                    ProcessId = Val(row(5))
                    IsExeRunning = True
                    Exit For
                Next
                If Not IsExeRunning Or Now >= waituntil Then Exit Do
                IsExeRunning = False
                System.Threading.Thread.Sleep(100)
            Loop
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "IsExeRunning", False, True)
        End Try
    End Function

    ''' <summary>
    ''' Lists into grid the running programs whose exe name contains NamePart and ends in Ext
    ''' (PartialName; the whole name otherwise), a row each: column 1 the computer, 2 the exe
    ''' path, 3 the command line, 4 the exe name, 5 the process id, 6 the parent's id and, with
    ''' WindowTitle and an eighth column, 7 the main window title. False when nothing could be
    ''' read.
    ''' </summary>
    Public Function Get_Exe_pathWMI(ByVal NamePart As String, ByVal Ext As String, ByRef grid As AxwingridCAERPV1.Axwingrid, Optional ByVal PartialName As Boolean = True, Optional ByVal WindowTitle As Boolean = False) As Boolean
        Dim row() As String, c As Integer, r As Integer, stem As String
        Try
            stem = UCase(Trim(NamePart))
            If Right(stem, Len(Ext)) = UCase(Ext) Then stem = Left(stem, Len(stem) - Len(Ext))
            grid.Rows = 0
            For Each row In ProcessRows()
                Dim nm As String = UCase(Trim(row(4)))
                If Right(nm, Len(Ext)) <> UCase(Ext) Then Continue For
                If Not If(PartialName, InStr(1, nm, stem) > 0, nm = stem & UCase(Ext)) Then Continue For
                grid.Rows = grid.Rows + 1
                r = grid.Rows - 1
                For c = 0 To 6
                    If c < grid.Cols Then grid.set_TextMatrix(r, c, row(c))
                Next
                If WindowTitle And grid.Cols > 7 Then
                    Try
                        grid.set_TextMatrix(r, 7, Process.GetProcessById(CInt(row(5))).MainWindowTitle)
                    Catch ex As Exception
                    End Try
                End If
            Next
            Return True
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "Get_Exe_pathWMI", False, True)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Ticks the check boxes of row rw (its "C" columns) as the saved column-20 text ValuesString
    ''' keeps them, and draws them; an unsaved box keeps its state.
    ''' </summary>
    Public Sub FillSavedChkVal(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal rw As Integer, ByVal ValuesString As String)
        On Error GoTo ErrHandler
        Dim cols As String = "", c As String, v As String
        If Not ThisColHasControl(msfg1.get_TextMatrix(rw, 10), "C", 0, cols, True) Then Exit Sub
        For Each c In Split(cols, ",")
            v = Trim(GetOrSetArgValue(UCase(ValuesString), "^" & c & "|", "^", ChkBxTypeSep, False, ""))
            If v <> "" Then
                msfg1.set_TextMatrix(rw, 20, GetOrSetArgValue(msfg1.get_TextMatrix(rw, 20), "^" & c & "|", "^", ChkBxTypeSep, True, IIf(Val(v) = 1, "1", "0")))
                SwtchChkBox(msfg1, rw, CInt(c), IIf(Val(v) = 1, 1, 0), False)
            End If
        Next
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "FillSavedChkVal", False, True)
    End Sub

    ''' <summary>
    ''' Gives row rw the default-list marks (the DefaultListSepId part of column 20, see
    ''' DefaultListCheck) that the saved column-20 text ValuesString carries, or none.
    ''' </summary>
    Public Sub FillSavedDefaultListId(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal rw As Integer, ByVal ValuesString As String)
        On Error GoTo ErrHandler
        Dim cur As String = msfg1.get_TextMatrix(rw, 20)
        Dim p As Integer, q As Integer
        p = InStr(1, cur, DefaultListSepId, CompareMethod.Text)
        If p > 0 Then
            q = InStr(p + Len(DefaultListSepId), cur, DefaultListSepId, CompareMethod.Text)
            If q > 0 Then cur = Left(cur, p - 1) & Mid(cur, q + Len(DefaultListSepId))
        End If
        p = InStr(1, ValuesString, DefaultListSepId, CompareMethod.Text)
        If p > 0 Then
            q = InStr(p + Len(DefaultListSepId), ValuesString, DefaultListSepId, CompareMethod.Text)
            If q > 0 Then cur = cur & Mid(ValuesString, p, q + Len(DefaultListSepId) - p)
        End If
        If cur <> msfg1.get_TextMatrix(rw, 20) Then msfg1.set_TextMatrix(rw, 20, cur)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "FillSavedDefaultListId", False, True)
    End Sub

    ''' <summary>
    ''' True when row rw shows an output: one of the output columns OutputCols (column 12) is not
    ''' an input/output cell turned to input.
    ''' </summary>
    Public Function CheckCurRowHasOutput(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal rw As Integer, ByVal OutputCols As String) As Boolean
        On Error GoTo ErrHandler
        Dim c As String, iostr As String
        For Each c In Split(OutputCols, ",")
            If Val(c) > 0 Then
                iostr = ""
                If Not IsIOCell(msfg1, rw, CInt(Val(c)), iostr, "", "", "", "", "") OrElse iostr <> "I" Then Return True
            End If
        Next
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "CheckCurRowHasOutput", False, True)
    End Function

    ''' <summary>
    ''' Adds the rows of sub-window strsubwinname ("name+number") of row rw to the form grid
    ''' MSFG_sub, laid out through MSFG_child as frmforms lays them out, and gives its first row the
    ''' saved stage StageStr ("±P±" part of column 20).
    ''' </summary>
    Public Sub create_form1_subwindow(ByVal strsubwinname As String, ByVal MSFG_sub As AxwingridCAERPV1.Axwingrid, ByVal rw As Integer, ByVal MSFG_child As AxwingridCAERPV1.Axwingrid, Optional ByVal StageStr As String = "")
        On Error GoTo ErrHandler
        Dim first As Integer = MSFG_sub.Rows
        My.Forms.frmforms.create_form1_subwindow_TLY(strsubwinname, MSFG_sub, rw, MSFG_child)
        If Trim(StageStr) <> "" And MSFG_sub.Rows > first Then
            MSFG_sub.set_TextMatrix(first, GridSWcolid.Stage, GetOrSetArgValue(MSFG_sub.get_TextMatrix(first, GridSWcolid.Stage), "±P±", "±P±", "", True, StageStr))
        End If
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "create_form1_subwindow", False, True)
    End Sub

    ''' <summary>
    ''' Puts the saved entries of sub-window subwindowname (the rows of msfgtemp from SavedRow on
    ''' whose column 0 holds it) into its rows of msfg1, row for row: the input cells of each row,
    ''' and rows the layout lacks as whole hidden rows after its last one.
    ''' </summary>
    Public Sub GetUpdateBatchFromGrid(ByVal SavedRow As Integer, ByVal subwindowname As String, ByVal msfgtemp As AxwingridCAERPV1.Axwingrid, ByVal msfg1 As AxwingridCAERPV1.Axwingrid)
        On Error GoTo ErrHandler
        Dim saved As New List(Of Integer), target As New List(Of Integer)
        Dim r As Integer, k As Integer, c As Integer, ic As String, lastrow As Integer
        subwindowname = UCase(Trim(subwindowname))
        For r = SavedRow To msfgtemp.Rows - 1
            If UCase(Trim(msfgtemp.get_TextMatrix(r, 0))) = subwindowname Then
                saved.Add(r)
            ElseIf saved.Count > 0 Then
                Exit For
            End If
        Next
        For r = 0 To msfg1.Rows - 1
            If UCase(Trim(msfg1.get_TextMatrix(r, 0))) = subwindowname Then target.Add(r)
        Next
        If saved.Count = 0 Or target.Count = 0 Then Exit Sub
        lastrow = target(target.Count - 1)
        For k = 0 To saved.Count - 1
            If k < target.Count Then
                For Each ic In Split(msfg1.get_TextMatrix(target(k), 11), ",")
                    c = CInt(Val(ic))
                    If c > 0 And c < msfg1.Cols And c < msfgtemp.Cols Then msfg1.set_TextMatrix(target(k), c, msfgtemp.get_TextMatrix(saved(k), c))
                Next
            Else
                lastrow = lastrow + 1
                msfg1.AddItem("", lastrow)
                For c = 0 To Math.Min(msfg1.Cols, msfgtemp.Cols) - 1
                    msfg1.set_TextMatrix(lastrow, c, msfgtemp.get_TextMatrix(saved(k), c))
                Next
                msfg1.set_RowHeight(lastrow, 0)
            End If
        Next
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "GetUpdateBatchFromGrid", False, True)
    End Sub

    ''' <summary>
    ''' Writes grid row myrow to the B/S, P&amp;L or GST index sheet at row xlrow (exporttoxl's
    ''' layout) and moves xlrow on; a hidden row is left out. Column A (col_No) gets the caption,
    ''' B the row's index, C the column of its amount and D the amount, which the import reads back
    ''' as "B¥D¬C". For the return forms E is the total of the ten amount columns F to O, which D
    ''' follows; with WithValues the amount goes into F. Amount cells are unlocked and shaded
    ''' redcolor, the caption cells of other rows grncolor; a pick list becomes the cell's drop-down.
    ''' </summary>
    Public Sub ExportCurrRowToExcel(ByVal msfgMain As AxwingridCAERPV1.Axwingrid, ByVal myrow As Integer, ByVal mysheet As Object, ByRef xlrow As Integer, ByVal col_No As Integer, ByVal pb As System.Windows.Forms.ProgressBar, ByVal lstitem As WinListBox, ByVal grncolor As Double, ByVal redcolor As Double, Optional ByVal WithValues As Boolean = False, Optional ByVal forGST As Boolean = False, Optional ByVal for_3ceb As Boolean = False, Optional ByVal gstr2a_inv_case As Byte = 0)
        On Error GoTo ErrHandler
        Dim inputcol As Integer, amt As String, captioncols As Integer, i As Integer
        Dim inter As Object, listrow As Integer
        If msfgMain.RowHeight(myrow) <= 0 Then Exit Sub
        captioncols = IIf(forGST Or for_3ceb, 3, 4)
        mysheet.Cells(xlrow, col_No).value = Trim(msfgMain.get_TextMatrix(myrow, 1))
        mysheet.Cells(xlrow, col_No + 1).value = Trim(msfgMain.get_TextMatrix(myrow, 8))
        inputcol = 0
        For Each ic As String In Split(Trim(msfgMain.get_TextMatrix(myrow, 11)), ",")
            If Val(ic) > 0 Then inputcol = CInt(Val(ic)) : Exit For
        Next
        If inputcol = 0 Then
            mysheet.Range(mysheet.Cells(xlrow, col_No), mysheet.Cells(xlrow, captioncols)).Interior.color = grncolor
            If Trim(msfgMain.get_TextMatrix(myrow, 7)) <> "" Or Trim(msfgMain.get_TextMatrix(myrow, 1)) = "" Then mysheet.Cells(xlrow, col_No).Font.Bold = True
        Else
            mysheet.Cells(xlrow, col_No + 2).value = inputcol
            If ThisColHasControl(msfgMain.get_TextMatrix(myrow, 10), "C", inputcol, "", False) Then
                amt = IIf(GetOrPutStr(msfgMain, "CHECKBOX," & inputcol & "," & myrow, False, False) = "Y", "Yes", "No")
            Else
                amt = Trim(msfgMain.get_TextMatrix(myrow, inputcol))
            End If
            If forGST Or for_3ceb Then
                If WithValues Then mysheet.Cells(xlrow, captioncols + 1).value = amt
                With mysheet.Cells(xlrow, captioncols + 1)
                    .Locked = False
                    .Interior.color = redcolor
                End With
            Else
                mysheet.Cells(xlrow, 4).formula = "=E" & xlrow
                mysheet.Cells(xlrow, 5).formula = "=SUM(F" & xlrow & ":O" & xlrow & ")"
                If WithValues Then mysheet.Cells(xlrow, 6).value = amt
                With mysheet.Range(mysheet.Cells(xlrow, 6), mysheet.Cells(xlrow, 15))
                    .Locked = False
                    .Interior.color = redcolor
                End With
            End If
            If ThisColHasControl(msfgMain.get_TextMatrix(myrow, 10), "P", inputcol, "", False) And gstr2a_inv_case = 0 Then
                selectfromlist(msfgMain, "", lstitem, rssublist, myrow, inputcol, False, False, False, False)
                If lstitem.Items.Count > 0 Then
                    ' The items go below what sheet INTER holds, named after this sheet and row.
                    inter = mysheet.Parent.Worksheets("INTER")
                    listrow = get_TextUsedRangeRowCol(inter, False, False, True, False) + 2
                    For i = 0 To lstitem.Items.Count - 1
                        inter.Cells(listrow + i, 1).value = Trim(lstitem.Items(i))
                    Next
                    mysheet.Parent.Names.add(Name:="Sheet_" & mysheet.Index & "_ListRow_" & xlrow, RefersToR1C1:="=" & inter.Name & "!R" & listrow & "C1:R" & (listrow + lstitem.Items.Count - 1) & "C1")
                    With mysheet.Cells(xlrow, IIf(forGST Or for_3ceb, captioncols + 1, 6)).Validation
                        .Delete()
                        .add(Type:=3, AlertStyle:=1, Operator:=1, Formula1:="=Sheet_" & mysheet.Index & "_ListRow_" & xlrow)
                        .IgnoreBlank = True
                        .InCellDropdown = True
                        .ErrorMessage = "Please select from the list."
                        .ShowError = True
                    End With
                End If
            End If
        End If
        xlrow = xlrow + 1
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "ExportCurrRowToExcel", False, True)
        xlrow = xlrow + 1
    End Sub

    ''' <summary>
    ''' Lays a flexible grid out in the import workbook xlWB (ImportSW template), one SHDATA sheet
    ''' for each category of its repeating rows, read back by the Excel import: A1 the window,
    ''' B1 the sheet (the category's "±X±" name), C1 the first data row (5), D1 the column-id mark
    ''' of INTER G1, E1 the last column; row 2 the grid column (or column id) of each sheet column,
    ''' row 3 the captions, row 4 the description row, the rows entered from row 5 when
    ''' ExportExistingData. Pick lists become drop-downs of the whole column (ExcelInstruction).
    ''' Columns of avoidcolumns stay out. Excel's and the grid's state are put back at the end.
    ''' </summary>
    Public Sub ExportGridDesign_new(ByRef msfg As AxwingridCAERPV1.Axwingrid, ByRef subwindowname As String, ByVal xlapp As Object, ByVal xlWB As Object, ByRef ExportExistingData As Boolean, ByRef lstsalaryitems As WinListBox, ByRef PBExportDesign As System.Windows.Forms.ProgressBar, Optional ByVal avoidcolumns As String = "", Optional ByRef fromDataEntryMain As Boolean = False)
        Const DataRow As Integer = 5
        Dim prevScreen As Boolean = xlapp.ScreenUpdating, prevNoRwcl As Byte = no_rwcl_chg, prevfocus As Boolean = Gridfocus
        Dim tmpcolsel As String = colsel, temprowsel As Integer = rowsel
        Dim xlSheet As Object = Nothing, inter As Object
        Dim colid(msfg.Cols - 1) As String, Values(msfg.Cols - 1) As Boolean, skipcol(msfg.Cols - 1) As Boolean, sbwidth(msfg.Cols - 1) As Integer
        Dim colmap(msfg.Cols) As Integer, show As Boolean, ok As Boolean
        Dim cats() As String, widths() As String, vtext As String, shname As String
        Dim ci, i, r, c, j, xr, firstrow, sheetidx, lastlist, nlists, ls, le As Integer
        Dim lists() As listposition = Nothing
        On Error GoTo ErrHandler
        xlapp.ScreenUpdating = False
        no_rwcl_chg = 1
        Gridfocus = True
        show = prepare_for_id_based_xlimport(msfg, 0, colid, Values, skipcol, sbwidth)
        inter = xlWB.Worksheets("INTER")
        inter.Cells.NumberFormat = "@"
        inter.Cells(1, 1).value = "$WiNsArAlXlImPoRt$"
        inter.Cells(1, 2).value = Fileversion_Info
        inter.Cells(1, 3).value = batchno
        inter.Cells(1, 4).value = AssYear
        inter.Cells(1, 5).value = CurStatus_Char
        vtext = Trim(msfg.get_TextMatrix(IIf(fromDataEntryMain, 1, 0), 27))
        i = InStr(1, vtext, "$%V$%", CompareMethod.Text)
        If i > 0 Then
            vtext = Mid(vtext, i + Len("$%V$%"))
            vtext = Mid(vtext, 1, InStrRev(vtext, "$%V$%", , CompareMethod.Text) - 1)
            inter.Cells(1, 6).value = inter.Cells(1, 6).value & "#" & subwindowname & "$" & vtext & "|"
        End If
        If ay_First_part >= 2021 Then inter.Cells(1, 7).value = "1"
        widths = Split(Trim(msfg.get_TextMatrix(IIf(fromDataEntryMain, 2, 1), 31)), "\")
        cats = Split(GetFlexRowCategories(msfg, 0, msfg.Rows - 1, ""), ";")
        PBExportDesign.Visible = True
        PBExportDesign.Value = 0
        PBExportDesign.Maximum = Math.Max(msfg.Rows, 1)
        For ci = 0 To UBound(cats)
            If cats(ci) <> "" Then firstrow = searchforcategory(msfg, cats(ci), 0, 0) Else firstrow = 1
            If firstrow <= 0 Then Continue For
            sheetidx = 0
            For i = 1 To xlWB.Worksheets.count - 2
                If InStr(1, xlWB.Worksheets(i).codename, "SHDATA", CompareMethod.Text) = 1 AndAlso Trim(xlWB.Worksheets(i).Cells(1, 1).value) = "" Then sheetidx = i : Exit For
            Next
            If sheetidx = 0 Then Exit For
            xlSheet = xlWB.Worksheets(sheetidx)
            SetXlSheetVisibility(xlSheet, -1)
            shname = Trim(GetXlShName_GivenCat(msfg, firstrow, "±X±"))
            If shname = "" Then shname = subwindowname
            shname = findall_and_replace(shname, "/\:?*""<>|", "")
            CheckForSheetNameConflict(xlSheet, xlWB, shname)
            xlSheet.Name = shname
            xlSheet.Cells.NumberFormat = "@"
            xlSheet.Cells(1, 1).value = Trim(subwindowname)
            xlSheet.Cells(1, 2).value = shname
            xlSheet.Cells(1, 3).value = DataRow
            xlSheet.Cells(1, 4).value = inter.Cells(1, 7).value
            ' The same columns, in the same order, as ExcelInstruction numbers its lists.
            j = 0
            For c = 1 To msfg.Cols - 1
                If msfg.ColWidth(c) > 0 Then
                    If show Then ok = Not skipcol(c) Else ok = InStr(1, "," & avoidcolumns & ",", "," & c & ",") = 0
                    If ok Then
                        j = j + 1
                        colmap(j) = c
                        xlSheet.Cells(2, j).value = IIf(show, colid(c), CStr(c))
                        If firstrow > 0 Then xlSheet.Cells(DataRow - 2, j).value = msfg.get_TextMatrix(firstrow - 1, c)
                        i = IIf(c >= 30, c - 31, c - 1)
                        If i >= 0 AndAlso i <= UBound(widths) AndAlso Val(widths(i)) > 0 Then
                            xlSheet.columns(j).ColumnWidth = Val(widths(i)) / 100
                        ElseIf show AndAlso sbwidth(c) > 0 Then
                            xlSheet.columns(j).ColumnWidth = sbwidth(c) / 100
                        End If
                        FormatExcelNumeric(msfg, xlSheet, j, checkfordatavalidity(Trim(msfg.get_TextMatrix(firstrow, 11)), Trim(msfg.get_TextMatrix(firstrow, 15)), c), -1)
                    End If
                End If
            Next
            xlSheet.Cells(1, 5).value = j
            xlSheet.Cells(2, j + 1).value = "LASTCOL"
            With xlSheet.Range(xlSheet.Cells(DataRow - 2, 1), xlSheet.Cells(DataRow - 2, j))
                .Font.Bold = True
                .Interior.color = IIf(xlSheet.Application.version >= 12, 15921906, 12632256)
            End With
            xr = DataRow
            If ExportExistingData Then
                For r = firstrow To msfg.Rows - 1
                    If cats(ci) <> "" AndAlso (Trim(msfg.get_TextMatrix(r, 14)) <> cats(ci) Or msfg.get_TextMatrix(r, 9) <> "0") Then Exit For
                    If msfg.RowHeight(r) > 0 Or cats(ci) <> "" Then
                        For i = 1 To j
                            If Trim(msfg.get_TextMatrix(r, colmap(i))) <> "" Then xlSheet.Cells(xr, i).value = msfg.get_TextMatrix(r, colmap(i))
                        Next
                        xr = xr + 1
                    End If
                    If PBExportDesign.Value < PBExportDesign.Maximum Then PBExportDesign.Value = PBExportDesign.Value + 1
                Next
            End If
            lastlist = get_TextUsedRangeRowCol(inter, False, False, True, False) + 1
            nlists = 0
            lists = Nothing
            ExcelInstruction(msfg, xlWB, show, avoidcolumns, lastlist, skipcol, lstsalaryitems, lists, ls, le, firstrow, sheetidx, nlists)
            For i = 0 To nlists - 1
                With xlSheet.Range(xlSheet.Cells(DataRow, lists(i).col), xlSheet.Cells(Math.Max(xr, DataRow) + 1000, lists(i).col)).Validation
                    .Delete()
                    .add(Type:=3, AlertStyle:=IIf(lists(i).AlertStyle <> 0, lists(i).AlertStyle, 1), Operator:=1, Formula1:="=" & lists(i).sourcename)
                    .IgnoreBlank = True
                    .InCellDropdown = True
                    .ErrorMessage = IIf(lists(i).ErrorMessage <> "", lists(i).ErrorMessage, "Please select from the list.")
                    .ShowError = True
                End With
            Next
            xlSheet.Range(xlSheet.rows(1), xlSheet.rows(2)).EntireRow.Hidden = True
            xlSheet.rows(DataRow - 1).EntireRow.Hidden = True
            xlSheet.Select()
            xlSheet.Cells(DataRow, 1).Select()
        Next
        ExportGridDesign_new_Final(xlapp, xlSheet, msfg, prevScreen, prevNoRwcl, tmpcolsel, temprowsel, PBExportDesign, prevfocus)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "ExportGridDesign_new", False, True)
        ExportGridDesign_new_Final(xlapp, xlSheet, msfg, prevScreen, prevNoRwcl, tmpcolsel, temprowsel, PBExportDesign, prevfocus)
    End Sub

    ''' <summary>
    ''' Writes the values of a data-entry grid to mysheet as they are shown: its visible rows
    ''' (catstr: only the rows of that category, after the heading rows listed in gstfilterstr)
    ''' and visible columns (ColCount: only that many), check boxes as Yes/No, with the grid's
    ''' bold cells, output and created-table shading and alignments, and the column widths of
    ''' ColWidthList (the width list of column 31) or of the grid. Sub-window rows are left out;
    ''' with WithSubwindows, or when subwindowlist names them, the sub-windows go to sheets of
    ''' their own (ExportDataEntrySWToExcel) linked from their row. SubwindowExport leaves out the
    ''' window's title row 0; AppendRows writes below what the sheet holds. gstallmonthexport
    ''' appends each month of a GST table (tr_colname) to one sheet: column A the month
    ''' Gstcurmonth, row 1 the marks read afterwards ("FXD", the table, "TOTALCOL" over amount
    ''' columns, "LASTCOL"), row 2 the captions; OnlyHeaderExport writes the captions only. For a
    ''' month's grid itself (no tr_colname) only its tables named in head are exported.
    ''' </summary>
    Public Sub ExportDataEntryValuesToExcel(ByVal msfg As AxwingridCAERPV1.Axwingrid, ByVal mysheet As Object, Optional ByVal WithSubwindows As Boolean = False, Optional ByVal pb As System.Windows.Forms.ProgressBar = Nothing, Optional ByVal SubwindowExport As Boolean = False, Optional ByVal ColWidthList As String = "", Optional ByVal ColCount As Integer = -1, Optional ByVal subwindowlist As String = "", Optional ByVal catstr As String = "", Optional ByVal AppendRows As Boolean = False, Optional ByVal gstallmonthexport As Boolean = False, Optional ByVal gstfilterstr As String = "", Optional ByVal Gstcurmonth As String = "", Optional ByVal head As String = "", Optional ByVal tr_colname As String = "", Optional ByVal amendmentsexport As Boolean = False, Optional ByVal OnlyHeaderExport As Boolean = False, Optional ByVal Smonth As Integer = 0, Optional ByVal sFile As String = "")
        Dim rows As New List(Of Integer), cols As New List(Of Integer)
        Dim links As New Collection
        Dim r, c, k, xr, xc, firstcol, prevRow, prevCol, headrows As Integer
        Dim widths() As String, t As String = "", swname As String, dtype As String
        Dim fmt(5) As Object, seed As Object, link As Object
        Dim prevNoRwcl As Byte = no_rwcl_chg
        Dim writerows As Boolean = Not (gstallmonthexport And Trim(tr_colname) = "")
        On Error GoTo ErrHandler
        prevRow = msfg.Row : prevCol = msfg.Col
        ' Rows: the listed heading rows, then the category's rows or every shown row.
        For Each t In Split(gstfilterstr, ",")
            If Trim(t) <> "" AndAlso Not rows.Contains(CInt(Val(t))) Then rows.Add(CInt(Val(t)))
        Next
        rows.Sort()
        headrows = rows.Count
        For r = IIf(SubwindowExport, 1, 0) To msfg.Rows - 1
            If InStr(1, msfg.get_TextMatrix(r, 0), "+") > 0 Or rows.Contains(r) Then Continue For
            If catstr <> "" Then
                If Trim(msfg.get_TextMatrix(r, 14)) = Trim(catstr) Then rows.Add(r)
            ElseIf msfg.RowHeight(r) > 0 Or Not writerows Then
                rows.Add(r)
            End If
        Next
        If OnlyHeaderExport And gstallmonthexport And headrows > 0 Then rows.RemoveRange(headrows, rows.Count - headrows)
        For c = 1 To msfg.Cols - 1
            If msfg.ColWidth(c) > 0 Then cols.Add(c)
            If ColCount > 0 AndAlso cols.Count = ColCount Then Exit For
        Next
        If rows.Count = 0 Or cols.Count = 0 Then Exit Sub
        If Not pb Is Nothing Then
            pb.Value = 0
            pb.Maximum = rows.Count
        End If
        firstcol = 1
        xr = 1
        If gstallmonthexport And writerows Then
            firstcol = 2
            If Trim(mysheet.Cells(1, 1).value) = "" And Trim(mysheet.Cells(2, 1).value) = "" Then
                If InStr(1, msfg.get_TextMatrix(0, 27), "$%XLFXD$%", CompareMethod.Text) > 0 Then mysheet.Cells(1, 1).value = "FXD"
                mysheet.Cells(1, 2).value = tr_colname
                mysheet.Cells(2, 1).value = "Month"
                For k = 0 To cols.Count - 1
                    dtype = checkfordatavalidity(Trim(msfg.get_TextMatrix(rows(rows.Count - 1), 11)), Trim(msfg.get_TextMatrix(rows(rows.Count - 1), 15)), cols(k))
                    If k > 0 AndAlso InStr(1, "NMKJBZ", Left(dtype, 1)) > 0 AndAlso Left(dtype, 1) <> "" Then mysheet.Cells(1, k + 2).value = "TOTALCOL"
                    If headrows > 0 Then mysheet.Cells(2, k + 2).value = msfg.get_TextMatrix(rows(headrows - 1), cols(k))
                Next
                mysheet.Cells(1, cols.Count + 2).value = "LASTCOL"
                xr = 3
            Else
                xr = get_TextUsedRangeRowCol(mysheet, False, False, True, False) + 1
            End If
            ' The headings are written once, with the first month.
            rows.RemoveRange(0, headrows)
            headrows = 0
            If OnlyHeaderExport Then Exit Sub
        ElseIf AppendRows Then
            If Trim(mysheet.UsedRange.Cells(1, 1).value) <> "" Or mysheet.UsedRange.Cells.count > 1 Then xr = get_TextUsedRangeRowCol(mysheet, False, False, True, False) + 2
        End If
        ' Formats are gathered in unions, seeded on a cell right of the data that is cleared after.
        seed = mysheet.Cells(1, cols.Count + firstcol + 15)
        For k = 0 To 5 : fmt(k) = seed : Next
        no_rwcl_chg = 1
        For Each r In rows
            If gstallmonthexport And writerows Then mysheet.Cells(xr, 1).value = Gstcurmonth
            t = ""
            ThisColHasControl(msfg.get_TextMatrix(r, 10), "C", 0, t, True)
            For k = 0 To IIf(writerows, cols.Count - 1, -1)
                c = cols(k)
                xc = k + firstcol
                If t <> "" AndAlso InStr(1, "," & t & ",", "," & c & ",") > 0 Then
                    mysheet.Cells(xr, xc).value = IIf(GetOrPutStr(msfg, "CHECKBOX," & c & "," & r, False, False) = "Y", "Yes", "No")
                ElseIf Trim(msfg.get_TextMatrix(r, c)) <> "" Then
                    mysheet.Cells(xr, xc).value = msfg.get_TextMatrix(r, c)
                End If
                GetXlCellFormat_DataEntryExport(msfg, r, c, xr, xc, mysheet, fmt(0), fmt(1), fmt(2), fmt(3), fmt(4), fmt(5), "", "")
            Next
            ' A row that opens a sub-window: the sub-window goes to a sheet of its own.
            swname = Trim(msfg.get_TextMatrix(r, 17))
            If InStr(1, swname, "+") > 0 Then
                t = Trim(Mid(swname, 1, InStr(1, swname, "+") - 1))
                If WithSubwindows Or InStr(1, "," & subwindowlist & ",", "," & swname & ",", CompareMethod.Text) > 0 Or InStr(1, "," & subwindowlist & ",", "," & t & ",", CompareMethod.Text) > 0 Or (gstallmonthexport AndAlso InStr(1, "," & head & ",", "," & t & ",", CompareMethod.Text) > 0) Then
                    For k = r + 1 To msfg.Rows - 1
                        If Trim(msfg.get_TextMatrix(k, 0)) = swname Then
                            ExportDataEntrySWToExcel(msfg, mysheet.Cells(xr, firstcol), r, links, gstallmonthexport, Gstcurmonth, pb, amendmentsexport, OnlyHeaderExport, Smonth)
                            Exit For
                        End If
                    Next
                End If
            End If
            xr = xr + 1
            If Not pb Is Nothing AndAlso pb.Value < pb.Maximum Then pb.Value = pb.Value + 1
        Next
        no_rwcl_chg = prevNoRwcl
        msfg.Row = prevRow : msfg.Col = prevCol
        fmt(0).Font.Bold = True
        fmt(1).Interior.color = gridbkcolor
        fmt(2).Interior.color = subwindowcreatdedindication
        fmt(3).HorizontalAlignment = -4152
        fmt(4).HorizontalAlignment = -4108
        fmt(5).HorizontalAlignment = -4131
        seed.Clear()
        widths = Split(Trim(ColWidthList), "\")
        For k = 0 To cols.Count - 1
            c = cols(k)
            ' The list holds column 1's width first; grid columns from 30 on read 31 places back.
            r = IIf(c >= 30, c - 31, c - 1)
            If ColWidthList <> "" AndAlso r >= 0 AndAlso r <= UBound(widths) AndAlso Val(widths(r)) > 0 Then
                mysheet.columns(k + firstcol).ColumnWidth = Val(widths(r)) * 28.43 / 3000
            Else
                mysheet.columns(k + firstcol).ColumnWidth = msfg.ColWidth(c) / 112
            End If
        Next
        For Each link In links
            mysheet.Hyperlinks.add(Anchor:=link(0), Address:="", SubAddress:=link(1))
        Next
        Exit Sub
ErrHandler:
        no_rwcl_chg = prevNoRwcl
        msglog(Err.Description & Space(10) & "ExportDataEntryValuesToExcel", False, True)
    End Sub

End Module
