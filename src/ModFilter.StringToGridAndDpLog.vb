' Groups unrelated helpers for loading grids, creating database tables, handling text and dates,
' maintaining shared log and argument files, and driving shortcuts and workbook macros. The
' routines do not call one another. Each one leans on module-level state such as data_folder_path,
' curdir1, DatabaseType and the open ADODB connections. Every routine traps errors with On Error
' GoTo and passes the message, tagged with its own name, to msglog, so a failure never reaches the
' caller as an exception and a function returns whatever value it had set so far.
Option Strict Off
Option Explicit On

Imports ADODB
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.Win32
Imports System.Drawing.Printing
Imports System.ServiceModel
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports System.Data.OleDb
Imports Microsoft.VisualBasic.DateAndTime

Partial Module ModFilter

    'Posting strng to defined grid
    'For table saperator:- tblsep
    'For row saperator:- rowsep
    'For column saperator:- colsep

    Public Sub StringToGrid(ByRef msfg As AxwingridCAERPV1.Axwingrid,
                            ByRef strng As String, ByRef tblsep As String,
                            ByRef rowsep As String, ByRef colsep As String,
                            Optional ByVal ignoreaddrow As Boolean = False)
        ' Splits strng into tables by tblsep, each table into rows by rowsep and each row into
        ' cells by colsep. It adds one grid row per non-empty row text, and after each non-empty
        ' table it adds an empty grid row unless ignoreaddrow is True.
        On Error GoTo err
        Dim str() As String, i As Integer

        Dim ubstr As Integer, str3() As String
        Dim ubstr1 As Integer
        Dim j As Integer, k As Integer
        Dim temp As String, subtemp() As String, ubsubtemp As Integer

        str = Split(strng, tblsep)
        ' Split of an empty string still returns one empty element, so the upper bound is forced
        ' to -1 to skip the loop; the same guard is repeated for rows and cells.
        If strng = "" Then
            ubstr = -1
        Else
            ubstr = UBound(str)
        End If
        getintoarr(str, tblsep, ubstr)
        For i = 0 To ubstr
            str3 = Split(str(i), rowsep)
            If str(i) = "" Then
                ubstr1 = -1
            Else
                ubstr1 = UBound(str3)
            End If

            getintoarr(str3, rowsep, ubstr1)
            For j = 0 To ubstr1

                temp = ""
                subtemp = Split(str3(j), colsep)
                If str3(j) = "" Then
                    ubsubtemp = -1
                Else
                    ubsubtemp = UBound(subtemp)
                End If

                getintoarr(subtemp, colsep, ubsubtemp)
                For k = 0 To ubsubtemp

                    ' Empty cells are dropped, so consecutive colsep separators collapse, while a
                    ' lone "?" marks a blank cell that still takes a column. Example: "a,?,,b"
                    ' with colsep "," builds a, Tab, Tab, b, Tab, which is three columns.
                    If subtemp(k) <> "" Then

                        If subtemp(k) = "?" Then
                            subtemp(k) = ""
                        End If

                        temp = temp & subtemp(k) & vbTab

                    End If
                Next k
                ' The tab count is the length lost when tabs are removed. Cols only grows here, so
                ' the widest row decides the column count.
                If msfg.Cols < Len(temp) - Len(Replace(temp, vbTab, "")) Then
                    msfg.Cols = Len(temp) - Len(Replace(temp, vbTab, ""))
                End If

                If str3(j) <> "" Then
                    ' AddItem takes the tab-separated text, with any "??" reduced to "?" first.
                    Call msfg.AddItem(Replace(temp, "??", "?"))
                End If
            Next j
            If str(i) <> "" And Not ignoreaddrow Then
                Call msfg.AddItem("")
            End If
        Next i
        Exit Sub
err:
        msglog(Err.Description & Space(10) & "StringToGrid", False, True)
    End Sub

    Public Sub tableCreate_MIS(ByVal MISTblName As String,
                               ByRef TempConMIS As Connection)
        ' Creates MISTblName from the definitions in Formula_Tbl, but only if that table has a row
        ' with AssesseeKey 'dummy'. TempConMIS is then closed and reopened: through the SQL
        ' connection string when bit 1 of DatabaseType is set, otherwise against the MDB under
        ' Miscdb_Folder_Path.
        On Error GoTo err
        Dim rstFormulTbl As Recordset
        Dim connstring As String
        rstFormulTbl = New Recordset
        rstFormulTbl.CursorLocation = CursorLocationEnum.adUseClient
        rstFormulTbl.Open(Formula_Tbl, conothers, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic, CommandTypeEnum.adCmdTable)
        ' Find stops at the first matching row, or at EOF when none matches, which skips the whole
        ' creation step.
        rstFormulTbl.Find("AssesseeKey='dummy'")
        If Not rstFormulTbl.EOF Then

            Call CREATE_TABLE_MIS(MISTblName, TempConMIS, rstFormulTbl, ay_First_part) 'table create
            TempConMIS.Close()
            Dim mismdbpth As String

            If (DatabaseType And 1) = 1 Then
                Dim TempcmpKey As String = ""
                connstring = GetSQLConstrFrmSettingValues(TempcmpKey, False, Nothing, False)
                Call frmmain.openSqlConnection(connstring, TempConMIS, "tableCreate_MIS", False)
            Else
                mismdbpth = Miscdb_Folder_Path & "\" & MISMDBname
                Call OpenMdbConnection(TempConMIS, mismdbpth, True, False, False)
            End If

            ' SetMisConnection runs after the reopen, and the log insert below goes through conmis
            ' rather than TempConMIS.
            Call SetMisConnection("")

            ' Only the file-database branch records the change in MISUpdationLog. The table name
            ' is passed as a parameter of up to 255 wide characters rather than concatenated into
            ' the SQL.
            If Not (DatabaseType And 1) = 1 Then
                Dim cmdMisLog As New ADODB.Command
                cmdMisLog.ActiveConnection = conmis
                cmdMisLog.CommandText = "Insert into MISUpdationLog(TblName,Operation) values(?,'AddFields')"
                cmdMisLog.Parameters.Append(cmdMisLog.CreateParameter("TblName", DataTypeEnum.adVarWChar, ParameterDirectionEnum.adParamInput, 255, MISTblName))
                cmdMisLog.Execute()
            End If

        End If
        rstFormulTbl.Close()
        rstFormulTbl = Nothing

        Exit Sub
err:
        msglog(Err.Description & Space(10) & "tableCreate_MIS", False, True)
        ' The normal Close above is skipped when an error jumps here, so close_recordsetcommon
        ' releases the recordset on this path.
        close_recordsetcommon(rstFormulTbl, 0, 0, True)
    End Sub

    Public Sub TextConvert(ByRef convertString As String)
        ' Trims the text and capitalises the first letter of every space-separated word, then of
        ' every segment after a dot, and writes the result back to convertString; other letters
        ' keep their case. Example: "  hello world.net" becomes "Hello World.Net". Empty or
        ' all-space input leaves convertString untouched because both loops run zero times.
        On Error GoTo err
        Dim i As Integer
        Dim start As Integer
        Dim last As String
        Dim fstr As String
        Dim temp As String
        Dim temp1 As String
        Dim temp2 As String
        start = 1
        temp = Trim(convertString)
        last = Len(temp)
        For i = start To last
            fstr = start
            temp1 = InStr(CShort(fstr), temp, " ") 'next space pos
            ' When no separator remains, temp1 becomes last + 1 and the segment runs to the end.
            ' Setting i to temp1 below makes the For counter jump from one separator to the next.
            If temp1 = 0 Then temp1 = last + 1
            temp2 = Trim(Mid(temp, fstr, temp1 - fstr))
            temp2 = UCase(Mid(temp2, 1, 1)) & Mid(temp2, 2)
            ' The rebuilt string keeps the text before and after the segment as it was, and the
            ' next pass searches the trimmed result from just past this separator.
            convertString = Mid(temp, 1, fstr - 1) & temp2 & Mid(temp, temp1)
            If temp1 = 0 Then Exit For
            start = temp1 + 1
            i = CShort(temp1)
            temp = Trim(convertString)
        Next i
        start = 1
        ' The second pass repeats the scan with dots on the already capitalised text. Its segment
        ' is not trimmed, so a dot followed by a space leaves the next word as the first pass set
        ' it.
        For i = start To last
            fstr = start
            temp1 = InStr(CShort(fstr), temp, ".") 'next dot pos
            If temp1 = 0 Then temp1 = last + 1
            temp2 = Mid(temp, fstr, temp1 - fstr)
            temp2 = UCase(Mid(temp2, 1, 1)) & Mid(temp2, 2)
            convertString = Mid(temp, 1, fstr - 1) & temp2 & Mid(temp, temp1)
            If temp1 = 0 Then Exit Sub
            start = temp1 + 1
            i = CShort(temp1)
            temp = Trim(convertString)
        Next i


        Exit Sub
err:
        msglog(Err.Description & " TextConvert ", False, True)
    End Sub

    Public Function totaldays(ByRef mm As Integer, ByRef yy As Integer) As Integer

        ' Returns the day count of month mm by parity. Odd months up to 7 and even months from 8
        ' have 31 days, other months except February have 30, and February takes 29 or 28 from
        ' isleapyear(yy). A month outside 1 to 12 returns 0. Example: mm = 9 is odd and above 8,
        ' giving 30; mm = 10 is even and above 7, giving 31.
        On Error GoTo err
        Dim mm1 As Integer
        If mm > 12 Or mm < 1 Then Exit Function
        If mm Mod 2 = 1 And mm < 8 Then
            mm1 = 31
        ElseIf mm Mod 2 = 1 And mm > 8 Then
            mm1 = 30
        ElseIf mm Mod 2 = 0 And mm > 7 Then
            mm1 = 31
        ElseIf mm Mod 2 = 0 And mm < 7 And mm <> 2 Then
            mm1 = 30
        ElseIf mm = 2 Then
            If isleapyear(yy) = True Then
                mm1 = 29
            Else
                mm1 = 28
            End If
        End If
        totaldays = mm1
        Exit Function
err:
        msglog(Err.Description & Space(10) & "totaldays", False, True)
    End Function

    Public Sub txtfindgotfocus(ByRef txtFind As TextBox)
        On Error GoTo err
        ' Selecting the whole text means typing replaces it.
        txtFind.SelectionStart = 0
        txtFind.SelectionLength = Len(txtFind.Text)
        Exit Sub
err:
        msglog(Err.Description & Space(10) & "txtfindgotfocus", False, True)
    End Sub

    Public Sub UpdateDPLogFile()
        ' Rewrites DPUsers.txt so this machine's record, dated today, comes first, followed by the
        ' stored records of other machines. The new content is assembled in DP_temp.txt and then
        ' moved over the original.
        On Error GoTo err
        Dim dPUsersFlPath As String = "", tmpFle1 As String, chk As Byte
        Dim i As Integer, cnt As Integer, cnt1 As Integer
        Dim fNum As Integer, fNum1 As Integer
        ' Each record is an 11-element string array written and read whole by FilePut and FileGet,
        ' so both sides must keep this layout. Elements 0 to 3 hold the two machine names, the
        ' user name and the date; the rest stay empty.
        Dim dPUpdTextArr(10) As String
        Dim fso As Scripting.FileSystemObject
        fso = New Scripting.FileSystemObject
        Dim MACHINENAME1 As String
        Dim machinename As String = ""
        Dim username As String = ""

        dPUsersFlPath = fso.BuildPath(data_folder_path, "OtherData\DPUsers.txt")
        tmpFle1 = fso.BuildPath(data_folder_path, "OtherData\DP_temp.txt")
        Call ChkTargetPathServerType(data_folder_path & "\OtherData\ServerSettings.txt", chk)

        MACHINENAME1 = GetAppPCName()

        CommonObj.get_Path_fromDll(machinename, username)

        dPUpdTextArr(0) = MACHINENAME1
        dPUpdTextArr(1) = machinename
        dPUpdTextArr(2) = username

        dPUpdTextArr(3) = Format(Today, "dd-mmm-yyyy")

        fNum = FreeFile()
        FileOpen(fNum, dPUsersFlPath, OpenMode.Binary, OpenAccess.ReadWrite, OpenShare.Shared)

        ' cnt and cnt1 mirror the open file numbers and are zeroed after each close, so the error
        ' handler closes only files still open.
        cnt = fNum

        fNum1 = FreeFile()
        FileOpen(fNum1, tmpFle1, OpenMode.Binary, OpenAccess.Write, OpenShare.Shared)
        cnt1 = fNum1

        FilePut(fNum1, dPUpdTextArr)
        For i = 0 To UBound(dPUpdTextArr)
            dPUpdTextArr(i) = ""
        Next i

        ' When chk is 3 the old records are not copied, and the file ends up holding only the
        ' current record.
        If Not chk = 3 Then
            Do Until EOF(fNum)

                FileGet(fNum, dPUpdTextArr)
                ' Fields are cleared before every read, and records with a blank first field are
                ' skipped. A record whose first two fields both match this machine, ignoring case
                ' and surrounding spaces, is dropped because its fresh copy was written first.
                If Trim(dPUpdTextArr(0)) <> "" Then
                    If UCase(Trim(dPUpdTextArr(1))) = UCase(Trim(machinename)) And
                            UCase(Trim(dPUpdTextArr(0))) = UCase(Trim(MACHINENAME1)) Then

                    Else
                        FilePut(fNum1, dPUpdTextArr)
                    End If

                End If


                For i = 0 To UBound(dPUpdTextArr)
                    dPUpdTextArr(i) = ""
                Next i

            Loop
        End If

        FileClose(fNum)
        cnt = 0

        FileClose(fNum1)
        cnt1 = 0

        ' The original is deleted first because FileSystemObject.MoveFile fails when the
        ' destination already exists.
        If fso.FileExists(dPUsersFlPath) Then
            fso.DeleteFile(dPUsersFlPath, True)
        End If
        fso.MoveFile(tmpFle1, dPUsersFlPath)

        Exit Sub
err:
        msglog(Err.Description & Space(10) & "UpdateDPLogFile", False, True)
        If Not cnt = 0 Then
            FileClose(cnt)
        End If

        If Not cnt1 = 0 Then
            FileClose(cnt1)
        End If
    End Sub

    Public Function WelrezoShortcutinStartMenu(ByRef frm As Object, ByRef checkonly As Boolean) As Boolean
        ' Searches a folder under the path from fGetSpecialFolder(2, frm) for a .lnk file whose
        ' name starts with a product-dependent prefix and whose target contains the executable
        ' path under curdir1. The result starts as True and becomes False only when no such
        ' shortcut is found and checkonly is True, so a logged error also returns True.
        On Error GoTo err
        Dim FSO As Scripting.FileSystemObject
        WelrezoShortcutinStartMenu = True
        Dim Folder As Object
        Dim Files As Object
        Dim File As Object
        Dim Xt As String
        Dim path As String
        Dim MyShortcutObj As Object

        FSO = New Scripting.FileSystemObject

        Dim originaldir As String
        Xt = ""
        originaldir = fGetSpecialFolder(2, frm) & "\" & "Welrezo Software"

        Dim InstallSoftware As String
        InstallSoftware = getinstalled_productinapp_path("")
        ' The name prefix depends on the value returned by getinstalled_productinapp_path.
        If InstallSoftware = "GST" Then
            path = "Welrezo GST"
        Else
            path = "Welrezo CA ERP"
        End If

        Folder = FSO.GetFolder(originaldir)

        Files = Folder.Files

        Dim WshShellObj
        WshShellObj = CreateObject("WScript.Shell")

        For Each File In Files
            If UCase(Trim(FSO.GetExtensionName(File.path))) = "LNK" Then
                ' A matching name sets Xt, which is kept only if the shortcut's target, resolved
                ' through WScript.Shell, contains the executable path; otherwise Xt is cleared and
                ' the scan continues.
                If UCase(Mid(Trim(File.Name), 1, Len(path))) = UCase(path) Then
                    Xt = File.path
                End If

                If Trim(Xt) <> "" Then
                    MyShortcutObj = WshShellObj.CreateShortCut(Xt)
                    ' vbTextCompare makes the target match case-insensitive, and Exit For leaves
                    ' Xt holding the found path.
                    If InStr(1, MyShortcutObj.TargetPath, curdir1 & "\telvanix.exe", vbTextCompare) > 0 Then
                        Exit For
                    Else
                        Xt = ""
                    End If

                End If
            End If
        Next

        If Xt = "" Then
            If checkonly = True Then
                WelrezoShortcutinStartMenu = False
            End If
        End If
        Folder = Nothing
        Files = Nothing
        File = Nothing
        FSO = Nothing
        WshShellObj = Nothing
        MyShortcutObj = Nothing
        Exit Function
    err:
        msglog(Err.Description & Space(10) & "WelrezoShortcutinStartMenu", False, True)
    End Function

    Public Sub WorkBookHideSheets_Macro(ByRef xlapp As Object)
        On Error GoTo err
        ' Runs the macro named WorkBook_HideSheets through the late-bound application object. The
        ' macro must exist in a workbook open in xlapp, or the call fails and the error is logged.
        xlapp.Run("WorkBook_HideSheets")

        Exit Sub
err:
        msglog(Err.Description & Space(10) & "WorkBookHideSheets_Macro", False, True)

    End Sub

    Public Sub WritePriceArgToFile(ByRef TempArg As String)
        ' Writes one key-value argument line to Price\PriceArg.txt under curdir1, replacing any
        ' earlier file. Nothing is written when BigFirmLic is positive.
        On Error GoTo err
        Dim Txt As String = ""
        Dim PriceArg As Integer
        Dim cnt As Integer
        Dim fso As Scripting.FileSystemObject
        fso = New Scripting.FileSystemObject

        If BigFirmLic > 0 Then
            Exit Sub
        End If

        ' The file holds one line of "#key$value|" pairs. For example, "#CompKey$" is followed by
        ' TempArg and "|". DorlavanRegCode carries an empty value.
        Txt = Txt & "#DorlavanRegCode$" & "|"
        ' StoreCompKey comes from return_CompKey applied to the text of frmmain's label 13, while
        ' CompKey carries the caller's TempArg unchanged.
        Txt = Txt & "#StoreCompKey$" & return_CompKey("", "", "", 0, "", frmmain.Label1(13).Text, 0, "") & "|"
        Txt = Txt & "#CompKey$" & TempArg & "|"
        Txt = Txt & "#PendOrTaken$" & "1" & "|"
        Txt = Txt & "#batchno$" & batchno & "|"
        Txt = Txt & "#regcode$" & GetRegCodesFromRegPath() & "|"
        Txt = Txt & "#data_folder_path$" & data_folder_path & "|"

        ' Deleting first and opening in Output mode leave the file holding only this line, which
        ' PrintLine ends with a line break.
        If fso.FileExists(curdir1 & "\Price\PriceArg.txt") Then fso.DeleteFile(curdir1 & "\Price\PriceArg.txt")
        PriceArg = FreeFile()
        FileOpen(PriceArg, curdir1 & "\Price\PriceArg.txt", OpenMode.Output, OpenAccess.Write, OpenShare.Shared)
        ' cnt holds the file number while the file is open, so the error handler can close it.
        cnt = PriceArg
        PrintLine(PriceArg, Txt)
        FileClose(PriceArg)
        cnt = 0
        fso = Nothing
        Exit Sub
err:
        msglog(Err.Description & Space(10) & "WritePriceArgToFile", False, True)
        If Not cnt = 0 Then
            FileClose(cnt)
        End If

    End Sub

End Module
