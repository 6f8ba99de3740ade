Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

' The common helpers of the program: messages by id, menus and forms, the record files, the
' company-information grids, file copies, starting other programs and the error logs.
Module modTB

    ' Set while code itself puts a value in the residential-status combo, so its TextChanged
    ' handler does not report the box as blank.
    Public Avoid_ResBlankChk As Boolean

    ' Columns of the message grid MDIItax.MsfgMsg, loaded by "select * from Msg order by [Id]":
    ' 0 the id, 1 the text, 2 the MsgBoxStyle number, 3 the title. Text, style and title are
    ' kept encrypted and are read back through Encrypt(x, 1).
    Private Const MsgTextCol As Integer = 1
    Private Const MsgStyleCol As Integer = 2
    Private Const MsgTitleCol As Integer = 3
    ' The message grid this module filled itself, until the main window loads all messages.
    Private MsgDbGrid As winhidegrid

    ' Columns of the company-information grids: 0 the code, 1 the value, 2 the default value,
    ' 4 onward the extra values (item 1 of the collection is column 4).
    Private Const CompInfoFirstExtraCol As Integer = 4
    Private Const CompInfoArraySize As Integer = 7

    '-------------------Start-----------------------------------
    'Purpose       : Shows the message msgId of the Msg table. MsgVar names the words of the text
    '                to replace and MsgVal their values, each "|"-separated in the same order.
    '                A MsgBox2 of "YES" shows nothing and hands the text back in MsgBox2.
    'Outputs       : The button clicked (MsgBoxResult), 0 when nothing was shown
    '------------------End------------------------------------
    Public Function MsgWelrezo(ByRef msgId As String, Optional ByRef MsgVar As String = "", Optional ByRef MsgVal As String = "", Optional ByRef MsgBox2 As String = "") As Integer
        On Error GoTo ErrPart
        Dim i As Integer
        Dim r As Integer
        Dim msgtext As String
        Dim msgtitle As String
        Dim msgstyle As Integer
        Dim vars() As String
        Dim vals() As String

        MsgWelrezo = 0
        r = -1
        If Not MDIItax.MsfgMsg Is Nothing Then
            With MDIItax.MsfgMsg
                For i = 0 To .Rows - 1
                    If SameMsgId(.get_TextMatrix(i, 0), msgId) Then
                        r = i
                        Exit For
                    End If
                Next
            End With
        End If
        ' Before the main window has loaded the messages, the message is read from the table.
        If r = -1 AndAlso (MDIItax.MsfgMsg Is Nothing OrElse MDIItax.MsfgMsg.Rows = 0 OrElse MDIItax.MsfgMsg Is MsgDbGrid) Then r = MsgRowFromDb(msgId)
        If r = -1 Then
            SpecialErrorMsgLog("Message not found", "MsgWelrezo", "Id=" & msgId & ",Var=" & MsgVar & ",Val=" & MsgVal, Nothing, True, True, False, False, -1)
            Exit Function
        End If

        With MDIItax.MsfgMsg
            msgtext = Encrypt(.get_TextMatrix(r, MsgTextCol), 1)
            If .Cols > MsgStyleCol Then msgstyle = CInt(Val(Encrypt(.get_TextMatrix(r, MsgStyleCol), 1)))
            If .Cols > MsgTitleCol Then msgtitle = Encrypt(.get_TextMatrix(r, MsgTitleCol), 1)
        End With

        ' Each named word of the text gets the value at the same place in MsgVal.
        If Trim(MsgVar) <> "" Then
            vars = Split(MsgVar, "|")
            vals = Split(MsgVal, "|")
            For i = 0 To UBound(vars)
                If Trim(vars(i)) <> "" Then
                    If i <= UBound(vals) Then
                        msgtext = Replace(msgtext, Trim(vars(i)), vals(i))
                    Else
                        msgtext = Replace(msgtext, Trim(vars(i)), "")
                    End If
                End If
            Next
        End If

        If UCase(Trim(MsgBox2)) = "YES" Then
            MsgBox2 = msgtext
            Exit Function
        End If

        If Trim(msgtitle) = "" Then msgtitle = ProductTitle
        MsgWelrezo = MsgBoxvb6(msgtext, msgstyle, msgtitle)
        Exit Function
ErrPart:
        msglog(Err.Description & Space(10) & "MsgWelrezo", False, True)
    End Function

    ' Reads message msgId from the Msg table of miscdb\OthersMain.mdb into the message grid;
    ' its row there, -1 when it cannot be read.
    Private Function MsgRowFromDb(ByVal msgId As String) As Integer
        Static reading As Boolean
        Dim con As ADODB.Connection = Nothing
        Dim cmd As ADODB.Command
        Dim rs As ADODB.Recordset
        Dim i As Integer
        MsgRowFromDb = -1
        If reading Then Exit Function
        reading = True
        On Error GoTo ErrPart
        con = New ADODB.Connection
        con.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source= " & curdir1 & "\miscdb\OthersMain.mdb;Jet oledb:database password =" & db_password & ";")
        cmd = New ADODB.Command
        cmd.ActiveConnection = con
        cmd.CommandText = "select * from Msg where [Id] = ?"
        cmd.Parameters.Append(cmd.CreateParameter("Id", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 20, Trim(CStr(msgId))))
        rs = cmd.Execute()
        If Not rs.EOF Then
            If MDIItax.MsfgMsg Is Nothing OrElse MDIItax.MsfgMsg.Rows = 0 Then
                MsgDbGrid = New winhidegrid
                MDIItax.MsfgMsg = MsgDbGrid
            End If
            With MDIItax.MsfgMsg
                If .Cols < rs.Fields.Count Then .Cols = rs.Fields.Count
                .Rows = .Rows + 1
                For i = 0 To rs.Fields.Count - 1
                    If Not IsDBNull(rs.Fields(i).Value) Then .set_TextMatrix(.Rows - 1, i, CStr(rs.Fields(i).Value))
                Next
                MsgRowFromDb = .Rows - 1
            End With
        End If
        rs.Close()
        con.Close()
        reading = False
        Exit Function
ErrPart:
        reading = False
        msglog(Err.Description & Space(10) & "MsgRowFromDb", False, True)
        If Not con Is Nothing AndAlso con.State = ADODB.ObjectStateEnum.adStateOpen Then con.Close()
    End Function

    ' Ids match as numbers when both are numbers ("012" is 12), as trimmed text otherwise.
    Private Function SameMsgId(ByVal gridId As String, ByVal msgId As String) As Boolean
        If IsNumeric(gridId) AndAlso IsNumeric(msgId) Then Return Val(gridId) = Val(msgId)
        Return UCase(Trim(gridId)) = UCase(Trim(msgId))
    End Function

    '-------------------Start-----------------------------------
    'Purpose       : Index, in the menu control array, of the item whose Tag is strtag
    'Outputs       : The index, -1 when no item has that Tag
    '------------------End------------------------------------
    Public Function menu_index(ByRef mnuGroup As VB6.ToolStripMenuItemArray, ByVal strtag As String) As Short
        On Error GoTo SubErr
        Dim i As Short
        menu_index = -1
        For i = mnuGroup.LBound To mnuGroup.UBound
            If MenuItemAt(mnuGroup, i) IsNot Nothing Then
                If CStr(MenuItemAt(mnuGroup, i).Tag) = strtag Then
                    menu_index = i
                    Exit Function
                End If
            End If
        Next
        Exit Function
SubErr:
        Call msglog(Err.Description & Space(10) & "menu_index", False, True)
    End Function

    ' The element at index i, Nothing for a gap in the control array.
    Private Function MenuItemAt(ByRef mnuGroup As VB6.ToolStripMenuItemArray, ByVal i As Short) As ToolStripMenuItem
        Try
            Return mnuGroup(i)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    '-------------------Start-----------------------------------
    'Purpose       : Whether a form named FormName is loaded: listed in loadedforms_list, where
    '                each form puts itself on load and takes itself off on close (shown or not),
    '                or open; with FormTag, only an open one whose Tag is it
    '------------------End------------------------------------
    Public Function IsFormLoaded(ByRef FormName As String, Optional ByRef FormTag As String = "") As Boolean
        On Error GoTo ErrPart
        Dim frm As Form
        IsFormLoaded = Trim(FormTag) = "" AndAlso InStr("," & loadedforms_list & ",", "," & UCase(Trim(FormName)) & ",") > 0
        If IsFormLoaded Then Exit Function
        For Each frm In Application.OpenForms
            If Not frm.IsDisposed Then
                If UCase(Trim(frm.Name)) = UCase(Trim(FormName)) Then
                    If Trim(FormTag) = "" OrElse UCase(Trim(CStr(frm.Tag))) = UCase(Trim(FormTag)) Then
                        IsFormLoaded = True
                        Exit Function
                    End If
                End If
            End If
        Next
        Exit Function
ErrPart:
        msglog(Err.Description & Space(10) & "IsFormLoaded", False, True)
    End Function

    '-------------------Start-----------------------------------
    'Purpose       : Disposes a form that is no longer open, so its next use starts afresh
    '------------------End------------------------------------
    Public Sub Disposeforms(ByRef frm As Form)
        On Error GoTo ErrPart
        If frm Is Nothing Then Exit Sub
        If Not frm.IsDisposed Then frm.Dispose()
        frm = Nothing
        Exit Sub
ErrPart:
        msglog(Err.Description & Space(10) & "Disposeforms", False, True)
    End Sub

    '-------------------Start-----------------------------------
    'Purpose       : Reads and writes the record files: each record is a string array of
    '                FileArraySize + 1 elements put with FilePut, encrypted element by element when
    '                FileEncrypted. Operation
    '                  "RA" every record into the grid MSFG, one row each (and into Dicnry, column
    '                       0 to column 1, when FillDictionary)
    '                  "R"  the record whose key is MainDesc into oData
    '                  "W"  oData as the record whose key is MainDesc, the others kept
    '                  "WA" every row of the grid MSFG
    '                The key is column 0, or with PryKeyStr "PRYKEY:<name>" the column headed
    '                <name> in the first record. ArrayIsDynamic reads records that carry their own
    '                length. bLockFile keeps others out while the file is written.
    'Outputs       : True when the file was read or written (for "R": the record was found)
    '------------------End------------------------------------
    Public Function FileReadWrite(ByVal filepath As String, ByRef FileEncrypted As Boolean, ByVal FileArraySize As Integer, Optional ByVal MainDesc As String = "", Optional ByVal Operation As String = "RA", Optional ByRef oData() As String = Nothing, Optional ByVal ColNums As String = "", Optional ByRef MSFG As Object = Nothing, Optional ByVal PryKeyStr As String = "", Optional ByRef HeaderCol As String = "", Optional ByRef bLockFile As Boolean = False, Optional ByVal ArrayIsDynamic As Boolean = False, Optional ByVal ProcName As String = "", Optional ByVal FillDictionary As Boolean = False, Optional ByRef Dicnry As Dictionary(Of String, String) = Nothing) As Boolean
        On Error GoTo ErrPart
        Dim records As New List(Of String())
        Dim rec() As String
        Dim keycol As Integer
        Dim found As Integer
        Dim i As Integer
        Dim j As Integer
        Dim maxcols As Integer

        FileReadWrite = False
        If FileArraySize < 0 Then FileArraySize = 0
        Operation = UCase(Trim(Operation))

        Select Case Operation
            Case "RA"
                If Not ReadRecordFile(filepath, FileEncrypted, FileArraySize, ArrayIsDynamic, records) Then Exit Function
                If FillDictionary Then
                    If Dicnry Is Nothing Then Dicnry = New Dictionary(Of String, String)
                    Dicnry.Clear()
                End If
                If Not MSFG Is Nothing Then
                    maxcols = FileArraySize + 1
                    For Each rec In records
                        If rec.Length > maxcols Then maxcols = rec.Length
                    Next
                    MSFG.Rows = 0
                    MSFG.Cols = maxcols
                    MSFG.Rows = records.Count
                End If
                For i = 0 To records.Count - 1
                    rec = records(i)
                    If Not MSFG Is Nothing Then
                        For j = 0 To rec.Length - 1
                            MSFG.set_TextMatrix(i, j, rec(j))
                        Next
                    End If
                    If FillDictionary AndAlso rec.Length > 1 Then
                        If Trim(rec(0)) <> "" AndAlso Not Dicnry.ContainsKey(UCase(Trim(rec(0)))) Then
                            Dicnry.Add(UCase(Trim(rec(0))), rec(1))
                        End If
                    End If
                Next
                FileReadWrite = True

            Case "R"
                If Not ReadRecordFile(filepath, FileEncrypted, FileArraySize, ArrayIsDynamic, records) Then Exit Function
                keycol = RecordKeyCol(records, PryKeyStr)
                found = FindRecord(records, keycol, MainDesc)
                If found = -1 Then Exit Function
                rec = records(found)
                If oData Is Nothing OrElse UBound(oData) < rec.Length - 1 Then ReDim Preserve oData(rec.Length - 1)
                For j = 0 To UBound(oData)
                    If j < rec.Length Then oData(j) = rec(j) Else oData(j) = ""
                Next
                FileReadWrite = True

            Case "W"
                If oData Is Nothing Then Exit Function
                ReDim rec(FileArraySize)
                For j = 0 To FileArraySize
                    If j <= UBound(oData) Then rec(j) = oData(j) Else rec(j) = ""
                Next
                If MainDesc <> "" Then
                    ReadRecordFile(filepath, FileEncrypted, FileArraySize, ArrayIsDynamic, records)
                    keycol = RecordKeyCol(records, PryKeyStr)
                    found = FindRecord(records, keycol, MainDesc)
                    If keycol < rec.Length AndAlso Trim(rec(keycol)) = "" Then rec(keycol) = MainDesc
                    If found = -1 Then records.Add(rec) Else records(found) = rec
                Else
                    records.Add(rec)
                End If
                FileReadWrite = WriteRecordFile(filepath, FileEncrypted, FileArraySize, records, bLockFile)

            Case "WA"
                If MSFG Is Nothing Then Exit Function
                For i = 0 To MSFG.Rows - 1
                    ReDim rec(FileArraySize)
                    For j = 0 To FileArraySize
                        If j < MSFG.Cols Then rec(j) = MSFG.get_TextMatrix(i, j) Else rec(j) = ""
                    Next
                    records.Add(rec)
                Next
                FileReadWrite = WriteRecordFile(filepath, FileEncrypted, FileArraySize, records, bLockFile)
        End Select
        Exit Function
ErrPart:
        SpecialErrorMsgLog(Err.Description, "FileReadWrite", "File=" & filepath & ",Operation=" & Operation & ",MainDesc=" & MainDesc & ",CalledFrom=" & ProcName, Nothing, True, True, False, False, -1)
        FileReadWrite = False
    End Function

    ' Every record of the file into records, decrypted when FileEncrypted. False when the file is
    ' missing or cannot be read.
    Private Function ReadRecordFile(ByVal filepath As String, ByVal FileEncrypted As Boolean, ByVal FileArraySize As Integer, ByVal ArrayIsDynamic As Boolean, ByRef records As List(Of String())) As Boolean
        Dim fnum As Integer
        Dim rec() As String
        Dim j As Integer
        On Error GoTo ErrPart
        records.Clear()
        If Trim(filepath) = "" OrElse Not System.IO.File.Exists(filepath) Then Return False
        fnum = FreeFile()
        FileOpen(fnum, filepath, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)
        Do While Not EOF(fnum)
            If ArrayIsDynamic Then
                ReDim rec(0)
                FileGet(fnum, rec, , True)
            Else
                ReDim rec(FileArraySize)
                FileGet(fnum, rec)
            End If
            For j = 0 To UBound(rec)
                If rec(j) Is Nothing Then rec(j) = ""
                If FileEncrypted Then rec(j) = Encrypt(rec(j), 1)
            Next
            records.Add(rec)
        Loop
        FileClose(fnum)
        Return True
ErrPart:
        msglog(Err.Description & Space(10) & "ReadRecordFile " & filepath, False, True)
        If fnum <> 0 Then FileClose(fnum)
        Return False
    End Function

    ' The records written afresh (a binary file keeps its old tail otherwise).
    Private Function WriteRecordFile(ByVal filepath As String, ByVal FileEncrypted As Boolean, ByVal FileArraySize As Integer, ByVal records As List(Of String()), ByVal bLockFile As Boolean) As Boolean
        Dim fnum As Integer
        Dim rec() As String
        Dim outrec() As String
        Dim j As Integer
        On Error GoTo ErrPart
        If System.IO.File.Exists(filepath) Then
            System.IO.File.SetAttributes(filepath, System.IO.FileAttributes.Normal)
            System.IO.File.Delete(filepath)
        End If
        fnum = FreeFile()
        FileOpen(fnum, filepath, OpenMode.Binary, OpenAccess.Write, IIf(bLockFile, OpenShare.LockReadWrite, OpenShare.Shared))
        For Each rec In records
            ReDim outrec(FileArraySize)
            For j = 0 To FileArraySize
                If j <= UBound(rec) Then outrec(j) = rec(j) Else outrec(j) = ""
                If outrec(j) Is Nothing Then outrec(j) = ""
                If FileEncrypted Then outrec(j) = Encrypt(outrec(j), 0)
            Next
            FilePut(fnum, outrec)
        Next
        FileClose(fnum)
        Return True
ErrPart:
        msglog(Err.Description & Space(10) & "WriteRecordFile " & filepath, False, True)
        If fnum <> 0 Then FileClose(fnum)
        Return False
    End Function

    ' Column 0, or the column of the first record headed by the name after "PRYKEY:".
    Private Function RecordKeyCol(ByVal records As List(Of String()), ByVal PryKeyStr As String) As Integer
        Dim keyname As String
        Dim j As Integer
        RecordKeyCol = 0
        If UCase(Left(Trim(PryKeyStr), 7)) = "PRYKEY:" Then
            keyname = UCase(Trim(Mid(Trim(PryKeyStr), 8)))
            If records.Count > 0 Then
                For j = 0 To UBound(records(0))
                    If UCase(Trim(records(0)(j))) = keyname Then Return j
                Next
            End If
        ElseIf IsNumeric(PryKeyStr) Then
            RecordKeyCol = CInt(Val(PryKeyStr))
        End If
    End Function

    ' The first record whose key column is key (trimmed, any case), -1 if none.
    Private Function FindRecord(ByVal records As List(Of String()), ByVal keycol As Integer, ByVal key As String) As Integer
        Dim i As Integer
        For i = 0 To records.Count - 1
            If keycol <= UBound(records(i)) Then
                If UCase(Trim(records(i)(keycol))) = UCase(Trim(key)) Then Return i
            End If
        Next
        Return -1
    End Function

    '-------------------Start-----------------------------------
    'Purpose       : Copies a file (into a folder when Destination ends with "\"), trying again
    '                up to RetryCount times while the file is busy
    'Outputs       : True when copied
    '------------------End------------------------------------
    Public Function CopyFileNew(ByVal Source As String, ByVal Destination As String, Optional ByVal OverWrite As Boolean = True, Optional ByVal CallingProc As String = "", Optional ByVal RetryCount As Integer = 0) As Boolean
        Dim attempt As Integer
        Dim errtext As String = ""
        CopyFileNew = False
        If Right(Destination, 1) = "\" Or Right(Destination, 1) = "/" Then Destination = Destination & System.IO.Path.GetFileName(Replace(Source, "\", "/"))
        For attempt = 0 To RetryCount
            Try
                If OverWrite AndAlso System.IO.File.Exists(Destination) Then System.IO.File.SetAttributes(Destination, System.IO.FileAttributes.Normal)
                System.IO.File.Copy(Source, Destination, OverWrite)
                Return True
            Catch ex As Exception
                errtext = ex.Message
                ' A missing source or an existing target kept on purpose won't change by waiting.
                If Not System.IO.File.Exists(Source) OrElse (Not OverWrite AndAlso System.IO.File.Exists(Destination)) Then Exit For
                If attempt < RetryCount Then System.Threading.Thread.Sleep(500)
            End Try
        Next
        SpecialErrorMsgLog(errtext, "CopyFileNew", "Source=" & Source & ",Destination=" & Destination & ",CalledFrom=" & CallingProc, Nothing, True, True, False, False, -1)
    End Function

    '-------------------Start-----------------------------------
    'Purpose       : Runs filePath with cmdLine. lngWait -1 returns at once, otherwise waits up
    '                to lngWait milliseconds for the program to end.
    'Outputs       : The process id (0 once a waited program has ended, or on failure)
    '------------------End------------------------------------
    Public Function CheckAndShell(ByVal filePath As String, Optional ByVal cmdLine As String = "", Optional ByVal FromsaralRepair As Boolean = False, Optional ByRef WindowStyle As AppWinStyle = AppWinStyle.NormalFocus, Optional ByRef lngWait As Integer = -1, Optional ByRef proc_name As String = "") As Double
        On Error GoTo ErrPart
        CheckAndShell = 0
        If Not System.IO.File.Exists(filePath) Then
            ' The repair tool itself missing is only logged, so a repair never calls a repair.
            proc_name = proc_name & Space(10) & "$%$ Proc: CheckAndShell  Error :File not found " & filePath & " $%$"
            msglog("File not found: " & filePath & IIf(FromsaralRepair, " (repair)", "") & Space(10) & "CheckAndShell", False, True)
            Exit Function
        End If
        If lngWait = -1 Then
            CheckAndShell = Shell("""" & filePath & """ " & cmdLine, WindowStyle, False)
        Else
            CheckAndShell = Shell("""" & filePath & """ " & cmdLine, WindowStyle, True, lngWait)
        End If
        Exit Function
ErrPart:
        proc_name = proc_name & Space(10) & "$%$ Proc: CheckAndShell  Error :" & Err.Description & " $%$"
        msglog(Err.Description & Space(10) & "CheckAndShell " & filePath, False, True)
    End Function

    '-------------------Start-----------------------------------
    'Purpose       : Opens a file, folder or address with the program the system has for it (or
    '                runs RelativeExePath under the program folder when it is no full path)
    '                A program given parameters starts through Shell, which hands them on as built
    'Outputs       : True when started; return_var gets the error number on failure
    '------------------End------------------------------------
    Public Function CheckAndShellExecute(ByRef frm As Object, ByRef lpoperation As String, ByVal RelativeExePath As String, Optional ByVal lp_parameters As String = "", Optional ByRef lp_Directory As String = "", Optional ByRef lp_Showcmd As Integer = 1, Optional ByRef ForFile As Boolean = False, Optional ByRef return_var As Integer = 0) As Boolean
        On Error GoTo ErrPart
        Dim target As String
        Dim info As ProcessStartInfo
        CheckAndShellExecute = False
        target = Trim(RelativeExePath)
        If InStr(1, target, "://") = 0 AndAlso Not System.IO.Path.IsPathRooted(Replace(target, "\", "/")) AndAlso Mid(target, 2, 1) <> ":" Then
            If System.IO.File.Exists(curdir1 & "\" & target) Then target = curdir1 & "\" & target
        End If
        If ForFile AndAlso InStr(1, target, "://") = 0 Then
            If Not System.IO.File.Exists(target) AndAlso Not System.IO.Directory.Exists(target) Then
                return_var = 2
                msglog("File not found: " & target & Space(10) & "CheckAndShellExecute", False, True)
                Exit Function
            End If
        End If
        info = New ProcessStartInfo(target)
        info.UseShellExecute = True
        If Trim(lp_Directory) <> "" Then info.WorkingDirectory = lp_Directory
        If LCase(Trim(lpoperation)) <> "" AndAlso LCase(Trim(lpoperation)) <> "open" Then info.Verb = lpoperation
        If lp_Showcmd = 0 Then info.WindowStyle = ProcessWindowStyle.Hidden
        If lp_Showcmd = 3 Then info.WindowStyle = ProcessWindowStyle.Maximized
        If lp_parameters <> "" Then Shell("""" & target & """ " & lp_parameters, lp_Showcmd) Else Process.Start(info)
        return_var = 0
        CheckAndShellExecute = True
        Exit Function
ErrPart:
        return_var = Err.Number
        msglog(Err.Description & Space(10) & "CheckAndShellExecute " & RelativeExePath, False, True)
    End Function

    '-------------------Start-----------------------------------
    'Purpose       : Ends the program: logs who ended it, closes the open files, and with
    '                openSW_again starts it anew first
    '------------------End------------------------------------
    Public Sub endProg(ByVal ProcName As String, Optional ByVal avoidMsglog As Boolean = False, Optional ByVal openSW_again As Boolean = False)
        On Error Resume Next
        If Not avoidMsglog Then msglog("Program ended by " & ProcName & Space(10) & "endProg", False, False)
        If openSW_again Then
            ' Under Mono the program is started through the mono runtime.
            If Type.GetType("Mono.Runtime") Is Nothing Then
                Process.Start(Application.ExecutablePath, """" & self_cmdln & """")
            Else
                Process.Start("mono", """" & Application.ExecutablePath & """ """ & self_cmdln & """")
            End If
        End If
        frmmainclosingstarted = 2
        FileClose()
        SpecialLOGNUM = 0
        End
    End Sub

    '-------------------Start-----------------------------------
    'Purpose       : Name of this computer
    '------------------End------------------------------------
    Public Function pcname() As String
        On Error GoTo ErrPart
        pcname = Environment.MachineName
        Exit Function
ErrPart:
        pcname = ""
        msglog(Err.Description & Space(10) & "pcname", False, True)
    End Function

    '-------------------Start-----------------------------------
    'Purpose       : "NETWORK" for a \\server\share path, "MAP_NET" for a drive mapped to a
    '                network share, "" for a local path
    '------------------End------------------------------------
    Public Function isNetworkfold(ByRef foldpath As String) As String
        On Error GoTo ErrPart
        isNetworkfold = ""
        If Left(Trim(foldpath), 2) = "\\" Then
            isNetworkfold = "NETWORK"
        ElseIf Mid(Trim(foldpath), 2, 1) = ":" Then
            If New System.IO.DriveInfo(Left(Trim(foldpath), 1)).DriveType = System.IO.DriveType.Network Then isNetworkfold = "MAP_NET"
        End If
        Exit Function
ErrPart:
        isNetworkfold = ""
    End Function

    '-------------------Start-----------------------------------
    'Purpose       : The forms of a path that other computers know it by: the path, and its
    '                UNC name when that differs, "|"-separated (File_Path "" means the open file)
    '------------------End------------------------------------
    Public Function GetPathsForFile(Optional ByRef File_Path As String = "") As String
        On Error GoTo ErrPart
        Dim uncname As String
        Dim givenpath As String
        givenpath = IIf(Trim(File_Path) = "", curfile, File_Path)
        GetPathsForFile = givenpath
        If Trim(givenpath) = "" Then Exit Function
        uncname = Trim(CStr(CommonObj.GetGivenPathUNCname_InDll(givenpath)))
        If uncname <> "" AndAlso UCase(uncname) <> UCase(givenpath) Then GetPathsForFile = givenpath & "|" & uncname
        Exit Function
ErrPart:
        msglog(Err.Description & Space(10) & "GetPathsForFile", False, True)
    End Function

    '-------------------Start-----------------------------------
    'Purpose       : Logs an error with its procedure and values to ErrReport.log (records of
    '                1000 characters; record 1 holds the next record to write, 2 to 1000 ring).
    '                Unless AvoidCondChk, a procedure is logged once per open file.
    '------------------End------------------------------------
    Public Sub SpecialErrorMsgLog(ByVal msgStr As String, ByRef ProcName As String, Optional ByRef VarVal As String = "", Optional ByRef msfgtemp As AxwingridCAERPV1.Axwingrid = Nothing, Optional ByRef CallMsglog As Boolean = True, Optional ByRef AvoidCondChk As Boolean = False, Optional ByVal ForBigFirmReptoweb As Boolean = False, Optional ByVal immediate_reptoweb As Boolean = False, Optional ByVal ErrLevel As Integer = -1)
        Dim msg As VB6.FixedLengthString = New VB6.FixedLengthString(1000)
        Dim ctr As Integer
        Dim logstr As String
        On Error Resume Next

        If CallMsglog Then msglog(msgStr & Space(10) & ProcName, False, True)

        If Not AvoidCondChk Then
            If InStr(1, "|" & specialerr_msg_proclist & "|", "|" & ProcName & "|", CompareMethod.Text) > 0 Then Exit Sub
            specialerr_msg_proclist = specialerr_msg_proclist & "|" & ProcName
        End If

        logstr = VB6.Format(Now, "dd-mmm-yyyy hh:mm:ss AMPM") & " " & Trim(msgStr) & ", Proc: " & ProcName & ", Values: " & VarVal
        If Not msfgtemp Is Nothing Then
            logstr = logstr & ", Grid: " & msfgtemp.Name & ", Rows: " & msfgtemp.Rows & ", Row: " & msfgtemp.Row & ", Col: " & msfgtemp.Col
        End If
        logstr = logstr & ", A.Y: " & AssYear & ", CurFile: " & curfile & ", Batch: " & batchno
        If ForBigFirmReptoweb Then logstr = logstr & ", BigFirm"
        If immediate_reptoweb Then logstr = logstr & ", Immediate"
        If ErrLevel <> -1 Then logstr = logstr & ", Level: " & ErrLevel
        If GST_Software = 1 Then logstr = "GST - " & logstr
        ' The database password never reaches the log.
        If db_password <> "" Then logstr = Replace(logstr, db_password, "", 1, -1, CompareMethod.Text)

        On Error GoTo ErrPart
        If SpecialLOGNUM = 0 Then
            SpecialLOGNUM = FreeFile()
            FileOpen(SpecialLOGNUM, CurUserAPPpath & "\ErrReport.log", OpenMode.Random, OpenAccess.ReadWrite, OpenShare.LockWrite, 1000)
        End If
        If LOF(SpecialLOGNUM) >= 1000 Then FileGet(SpecialLOGNUM, msg.Value, 1, True)
        ctr = CInt(Val(msg.Value))
        If ctr < 2 Or ctr > 1000 Then ctr = 2
        msg.Value = Left(logstr, 998) & vbLf & vbCr
        FilePut(SpecialLOGNUM, msg.Value, ctr, True)
        ctr = ctr + 1
        If ctr > 1000 Then ctr = 2
        msg.Value = Left(Str(ctr), 998) & vbLf & vbCr
        FilePut(SpecialLOGNUM, msg.Value, 1, True)
        Exit Sub
ErrPart:
        msglog(Err.Description & Space(10) & "SpecialErrorMsgLog", False, True)
    End Sub

End Module
