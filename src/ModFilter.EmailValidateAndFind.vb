' Helper routines for a shared module: email address checking, spreadsheet column lettering,
' running an ADODB command, launching an external PDF-reading program, reading whole files as
' bytes, and grid searching and lookups. Each routine has its own On Error handler that logs the
' error text plus the routine name through msglog. After a logged error, a function returns its
' type's default value (False, Nothing) unless it set its result earlier. The email check splits
' the address at "@" and then at the first "." after it, so the two domain pieces are tested under
' different character rules.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Imports ADODB
Imports VB = Microsoft.VisualBasic
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports System.Math
Imports System.Security.Cryptography

Partial Module ModFilter
    Public Function email_validate(ByVal strEmail As String) As Boolean
        Dim i As Integer
        Dim charac As String
        Dim booCheck As Boolean

        On Error GoTo ErrHandler
        ' Addresses lacking either "@" or "." anywhere are rejected before any splitting, so the
        ' Left/Right calls below always find an "@".
        If InStr(1, strEmail, "@", CompareMethod.Binary) = 0 Or InStr(1, strEmail, ".", CompareMethod.Binary) = 0 Then
            email_validate = False
            Exit Function
        End If
        Dim first_part As String
        Dim second_part As String
        Dim third_part As String
        first_part = VB.Left(strEmail, InStr(1, strEmail, "@", CompareMethod.Binary) - 1)

        second_part = VB.Right(strEmail, Len(strEmail) - InStr(1, strEmail, "@", CompareMethod.Binary))

        If InStr(1, second_part, ".", CompareMethod.Binary) = 0 Then
            email_validate = False
            Exit Function
        End If
        ' Splits the domain at its first dot. For the example, third_part becomes "example.com"
        ' and second_part becomes "mail". Any further dots stay inside third_part.
        third_part = VB.Right(second_part, Len(second_part) - InStr(1, second_part, ".", CompareMethod.Binary))

        second_part = VB.Left(second_part, InStr(1, second_part, ".", CompareMethod.Binary) - 1)

        If VB.Len(first_part) = 0 Or VB.Len(second_part) = 0 Or VB.Len(third_part) = 0 Then
            email_validate = False
            Exit Function
        End If


        ' Local-part characters may be letters, digits, dot, underscore or hyphen. Any other
        ' character, such as "+", fails the whole address.
        For i = 1 To Len(first_part)
            charac = Mid(first_part, i, 1)
            booCheck = charac Like "[.a-zA-Z0-9_-]"
            If Not booCheck Then
                email_validate = False
                Exit Function
            End If
        Next i

        For i = 1 To Len(second_part)
            If Len(second_part) = 0 Or InStr(1, second_part, "..", CompareMethod.Binary) > 0 Then
                email_validate = False
                Exit Function
            End If
            charac = Mid(second_part, i, 1)
            ' This pattern has no dot, so second_part (the label right after "@") may contain only
            ' letters, digits, underscore and hyphen.
            booCheck = charac Like "[a-zA-Z0-9_-]"

            If Not booCheck Then
                email_validate = False
                Exit Function
            End If
        Next i

        For i = 1 To Len(third_part)
            If Len(third_part) = 0 Or InStr(1, third_part, "..", CompareMethod.Binary) > 0 Then
                email_validate = False
                Exit Function
            End If
            charac = Mid(third_part, i, 1)
            If i = 1 Then
                booCheck = charac Like "[a-zA-Z0-9]"
            Else
                If i < Len(third_part) Then
                    booCheck = charac Like "[.a-zA-Z0-9_-]"
                Else
                    If i = Len(third_part) Then
                        booCheck = charac Like "[a-zA-Z0-9]"
                    End If
                End If
            End If

            If Not booCheck Then
                email_validate = False
                Exit Function
            End If
        Next i

        ' Because every loop exits on the first failure, booCheck is True here whenever the
        ' address reached this point. The stricter checks below apply only when GST_Software is
        ' False and ay_First_part is at least 2022. In that case, addresses longer than 125
        ' characters are rejected and the rest must also match the regular expression.
        If booCheck = True Then
            If GST_Software = False Then
                If ay_First_part >= 2022 Then
                    If Len(strEmail) <= 125 Then
                        Dim isemailuid As Boolean
                        isemailuid = modTB.patternvalidation_regexismatch("^([a-zA-Z0-9]+)(?:[\._]*[a-zA-Z\-0-9]*)+([^<>!#$%\^&*_\-~`\/=+()\[\]\\.,;:\s@""'?{}|]+)@((\[[0-9]{1,3}\.[0-9]{1,3}\.[0-9]{1,3}\.[0-9]{1,3}])|(([a-zA-Z\-0-9]+\.)+[a-zA-Z]{2,}))$", strEmail)
                        If isemailuid = False Then
                            booCheck = False
                        End If
                    Else
                        booCheck = False
                    End If
                End If
                'http://emailregex.com/

            End If
        End If
        email_validate = booCheck
        Exit Function
' The result is never assigned on this path, so an error during checking makes the address count
' as invalid.
ErrHandler:
        msglog(Err.Description & Space(10) & "email_validate", False)
    End Function

    ''' <summary>
    ''' Converts a 1-based column number to letters, where 1 is "A" and 26 is "Z". Two-letter names
    ''' come from integer division and the remainder by 26. For example, 28 gives Int(28/26)=1 → "A"
    ''' and 28 Mod 26=2 → "B", so "AB".
    ''' </summary>
    Public Function excelcol(ByRef c As Integer) As String
        On Error GoTo ErrHandler
        If c <= 26 Then
            excelcol = Chr(64 + c)
        Else
            If c Mod 26 <> 0 Then
                excelcol = Chr(64 + Int(c / 26)) & Chr(64 + c Mod 26)
            Else
                ' A remainder of 0 means the last letter is "Z", and the first letter must step
                ' back by one. For example, 52 gives Chr(64+2-1)="B", so "BZ", and 702 gives "ZZ".
                excelcol = Chr(64 + Int(c / 26) - 1) & "Z"

            End If
        End If
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "excelcol")
    End Function
    ''' <summary>
    ''' Returns True when the command ran and False when Execute raised an error. The result is a
    ''' Boolean boxed as Object.
    ''' </summary>
    Public Function ExecuteQuery(ByRef Querstr As String, ByRef ConQuery As Connection) As Object
        On Error GoTo ErrHandler
        ConQuery.Execute(Querstr)
        ExecuteQuery = True
        Exit Function
ErrHandler:
        ExecuteQuery = False
        msglog(Err.Description & Space(10) & "ExecuteQuery")
    End Function
    ''' <summary>
    ''' MenuTag and AYyear are ByRef, so the caller's MenuTag comes back upper-cased and an empty
    ''' AYyear comes back filled from AssYear. The steps run in this order: feature availability
    ''' check, .NET framework check, pending database-field update, bill-info check, and finally
    ''' building the parameter file and launching the program.
    ''' </summary>
    Public Sub ExecuteReadPdfExe(ByRef frm As Object, ByRef MenuTag As String, Optional ByRef PDFFolderPath As String = "", Optional ByRef AYyear As String = "", Optional ByVal cmdstr As String = "", Optional DontShowMsg As Boolean = False)
        On Error GoTo ErrHandler
        Dim ExecutePath As String
        Dim strCmd As String
        Dim pArr(10) As String
        Dim basevalue As Boolean
        Dim Strsqlcon As String
        Dim Cln_Status As String
        Dim LastDownldSettingValue As String = ""
        MenuTag = UCase(MenuTag)

        If InstalledSetupOption = 2 Then
            If ChkFeatureAvailable(frmmain, "OTHERS", True, False) = False Then
                Exit Sub
            End If
        End If
        ' When the required framework is missing, the download routine is started and the PDF
        ' program is not launched in this call.
        If CheckDotnetFrameworkVersion(DontShowMsg, False) = 0 Then
            CheckAndDownloadOtherfeature(frmmain, "DOTNET4Full", DontShowMsg, DontShowMsg, DontShowMsg)
            Exit Sub
        End If

        GetCompInfoFromGrid(MDIItax.Msfg_ServerSetting, "VCPENDING_READPDF", LastDownldSettingValue, "", Nothing)
        ' A non-empty VCPENDING_READPDF setting marks a pending table update. The fields are
        ' created, and then the setting is saved back empty so the update runs only once.
        If LastDownldSettingValue <> "" Then
            CreateFieldsInIntimationsTable()
            SaveCompInfoToGrid(MDIItax.Msfg_ServerSetting, "VCPENDING_READPDF", "", "", Nothing, False, False, False)
        End If

        If UCase(MenuTag) = "REIMPORT" Then
            basevalue = True
            ' For "REIMPORT", Cln_Status is passed in as "RESTORE". If the check changes it to
            ' anything else, the bill information is treated as unavailable and nothing is
            ' launched.
            Cln_Status = "RESTORE"
            frmmain.BillInfoOpenedByOtherUser(False, Cln_Status, True, False, False, 0)
            If Cln_Status <> "RESTORE" Then
                basevalue = False
            End If
        Else
            basevalue = frmmain.CheckAndOpenBillinfo(False, True, False)
        End If

        If basevalue = True Then
            ExecutePath = curdir1 & "\SupportPrg\ReadPDF\ReadPDF.exe"
            If AYyear = "" Then AYyear = AssYear

            ' Parameters are packed as "#KEY$value|" pairs. The receiving program reads them from
            ' a file rather than from the command line.
            strCmd = "#HIGHEST_AY$2024-2025|#AY$" & AYyear & "|#DATAPATH$" & data_folder_path & "|#MISCPATH$" & Miscdb_Folder_Path & "|#PAN$" & frmmain.txtname(6).Text & "|#MENU$" & MenuTag & "|#BATCH$" & batchno & "|"

            If PDFFolderPath <> "" Then
                strCmd = strCmd & "#PDFPATH$" & PDFFolderPath & "|"
            End If
            ' The SQL flag is added only when bit 1 of DatabaseType is set. It is YES only if a
            ' non-blank connection string can be built from the settings.
            If (DatabaseType And 1) = 1 Then
                Strsqlcon = GetSQLConstrFrmSettingValues("", False, Nothing, False)
                If Trim(Strsqlcon) <> "" Then
                    strCmd = strCmd & "#IsSQL$YES|"
                Else
                    strCmd = strCmd & "#IsSQL$NO|"
                End If

            End If

            If cmdstr <> "" Then
                strCmd = strCmd & cmdstr
            End If
            strCmd = strCmd & "#PrdctNameForFAQ$" & CommandForFAQ & "|"
            strCmd = strCmd & "#SARALTDSTXTHWND$" & frmmain.txtname(10).Handle.ToInt32 & "|"
            ' Removes curdir1 from the user data path, ignoring case, so the path sent is relative
            ' to the program folder.
            strCmd = strCmd & "#userdata$" & Replace(CurUserAPPpath, curdir1, "", 1, -1, CompareMethod.Text) & "|"


            ' Only element 1 of pArr is filled, and it holds the whole command string that
            ' FileReadWrite writes to DownldMailCmdLn.txt.
            pArr(1) = strCmd

            FileReadWrite(curdir1 & "\DownldMailCmdLn.txt", False, 10, "", "W", pArr, "", Nothing, "0", "", False, False, "ExecuteReadPdfExe", False, Nothing)

            ' The parameter file must be written before this call, because its path is the only
            ' argument passed to ReadPDF.exe.
            ShellExecute(frm.Handle.ToInt32, "open", ExecutePath, curdir1 & "\DownldMailCmdLn.txt", "", 1)
        End If
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "ExecuteReadPdfExe", False, True)
    End Sub


    Public Sub exel_lnk_remov()
        On Error GoTo ErrHandler
        ' Runs only while next_add holds a value, and always clears it afterwards. Column 16 of
        ' the selected row is set to "-" only when column 9 of the following row is "0".
        If Trim(next_add) <> "" Then
            If Trim(frmmain.msfg1.get_TextMatrix(rowsel + 1, 9)) = "0" Then
                frmmain.msfg1.set_TextMatrix(rowsel, 16, "-")
            End If
            next_add = ""
        End If

        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "exel_lnk_remov")
    End Sub

    ''' <summary>
    ''' Reads a whole file into a byte array sized from FileLen. On failure it returns Nothing and
    ''' sets ErrOccured to 1, so callers can tell a failed read apart.
    ''' </summary>
    Public Function FileBytesRead(ByVal filename As String, Optional ByRef ErrOccured As Byte = 0) As Byte()

        Dim bytFile() As Byte
        Dim lngFileNum As Integer
        Dim intErrHandleNum As Integer

        On Error GoTo ErrHandle

        ReDim bytFile(0 To (FileLen(filename) - 1))
        lngFileNum = FreeFile
        FileOpen(lngFileNum, filename, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)
        ' intErrHandleNum holds the file number only while the file is open, so the handler closes
        ' a file left open by a failed read. It is reset to 0 after the normal close, so a later
        ' error does not close the file again.
        intErrHandleNum = lngFileNum
        FileGet(lngFileNum, bytFile)
        FileClose(lngFileNum)
        intErrHandleNum = 0
        FileBytesRead = VB6.CopyArray(bytFile)
        Exit Function
ErrHandle:

        ErrOccured = 1
        msglog(Err.Description & Space(10) & "FileBytesRead")

        If intErrHandleNum <> 0 Then
            FileClose(intErrHandleNum)
        End If

    End Function
    ''' <summary>
    ''' Same as FileBytesRead, but a failure is reported only through the log and a Nothing result.
    ''' </summary>
    Public Function FileBytes(ByVal filename As String) As Byte()

        Dim bytFile() As Byte
        Dim lngFileNum As Integer
        Dim intErrHandleNum As Integer

        On Error GoTo ErrHandle

        ReDim bytFile(0 To (FileLen(filename) - 1))
        lngFileNum = FreeFile
        FileOpen(lngFileNum, filename, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)
        intErrHandleNum = lngFileNum
        FileGet(lngFileNum, bytFile)
        FileClose(lngFileNum)
        intErrHandleNum = 0
        FileBytes = VB6.CopyArray(bytFile)
        Exit Function
ErrHandle:

        msglog(Err.Description & Space(10) & "FileBytes" & Space(10))

        If intErrHandleNum <> 0 Then
            FileClose(intErrHandleNum)
        End If

    End Function

    'finding in mfg1
    Public Sub find(ByRef msfgMain As Object, ByRef txtFind As TextBox, ByRef chkMatch As CheckBox, ByRef chkCell As CheckBox, ByRef cmbSearch As ComboBox, ByRef StartRow As Integer, ByRef MatchCols As String)
        On Error GoTo ErrHandler
        ' An empty or blank search text shows message "810" and returns the focus to the search
        ' box without searching.
        If Trim(txtFind.Text) = "" Then
            MsgWelrezo("810", "", "", "")
            txtFind.Focus()
            txtFind.SelectionLength = 0
            Exit Sub
        End If

        ' Highlighting is forced on before the search so the row that FindInGrid selects stays
        ' visible.
        msfgMain.HighLight = wingridCAERPV1.FlexHighLightConstants.flexHighlightAlways
        FindInGrid(msfgMain, 0, txtFind, chkMatch, chkCell, cmbSearch, StartRow, MatchCols)

        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "find")

    End Sub

    ''' <summary>
    ''' Returns True when Spl_Char occurs in the part of validation_str that starts at its second
    ''' character. That part ends before the first "[" if there is one, and otherwise before the
    ''' first digit from position 2 onward. For example, "X.-[10]" is examined as ".-", and "A,.12"
    ''' is examined as ",.". The function falls through to False when there is no match. A "[" in
    ''' the first position makes the Mid length negative, which is logged and also yields False.
    ''' </summary>
    Public Function Find_SplChar(ByVal validation_str As String, ByVal Spl_Char As String) As Boolean
        On Error GoTo ErrHandler

        'Function for Find_SplChar

        Dim LocStr As String
        Dim Length As Integer
        Dim Pnt1 As Integer

        If InStr(validation_str, "[") > 0 Then
            LocStr = Mid(validation_str, 2, InStr(1, validation_str, "[") - 2)
        Else
            LocStr = Mid(validation_str, 2)
            For Pnt1 = 2 To Len(validation_str)
                If IsNumeric(Mid(validation_str, Pnt1, 1)) Then
                    LocStr = Mid(validation_str, 2, Pnt1 - 2)
                    Exit For
                End If
            Next
        End If

        If InStr(1, LocStr, Spl_Char) > 0 Then
            Return True
        End If

        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "Find_SplChar")

    End Function
    ''' <summary>
    ''' Each single character of FindStr is replaced everywhere on its own, not FindStr as a whole.
    ''' The replacements run in FindStr's order, so a ReplaceStr containing a later FindStr
    ''' character is replaced again. When Allow_squarebracket_check returns True, "[" and "]" become
    ''' "(" and ")" instead. For example, "a[b]c" with FindStr "[]" gives "a(b)c".
    ''' </summary>
    Public Function findall_and_replace(ByVal givenstr As String, ByVal FindStr As String, ByVal ReplaceStr As String) As String

        On Error GoTo ErrHandler

        'Function for replace all occurance found in given string

        Dim Pointer As Integer
        Dim charac As String
        Dim Allow_squarebracket As Boolean

        Allow_squarebracket = Allow_squarebracket_check()
        For Pointer = 1 To Len(FindStr)
            charac = Mid(FindStr, Pointer, 1)
            If Allow_squarebracket = True Then
                If charac = "[" Then
                    givenstr = Replace(givenstr, charac, "(")
                ElseIf charac = "]" Then
                    givenstr = Replace(givenstr, charac, ")")
                Else
                    givenstr = Replace(givenstr, charac, ReplaceStr)
                End If
            Else
                givenstr = Replace(givenstr, charac, ReplaceStr)
            End If
        Next Pointer

        Return givenstr

ErrHandler:
        msglog(Err.Description & Space(10) & "findall_and_replace")
    End Function
    ''' <summary>
    ''' Parses a comma-separated argument list ending in ")" and passes the fields to getGridVal.
    ''' Without ForFlexRows, the order is: two caller names, row search, column search, find text,
    ''' and optionally row order and row height. With ForFlexRows, the order is: two caller names,
    ''' find text, column, and optionally row order, row height and jumping row.
    ''' </summary>
    Public Function FindInGrd(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByVal code As String, Optional ByRef ForFlexRows As Boolean = False, Optional ByVal GridFound As Boolean = False) As String
        Dim autogridcol As Integer
        On Error GoTo ErrHandler
        Dim CallFrom1 As String = ""
        Dim rowhgevalue As Integer
        Dim CallFrom2 As String = ""
        Dim jumpingrow As Integer
        Dim rowsrch As String
        Dim colsrch As String = ""
        rowsrch = ""
        Dim SplitArr() As String
        Dim boundvalue As Integer
        Dim findstr As String = ""
        Dim Rows_order As String = ""
        rowhgevalue = -1
        jumpingrow = -1

        ' Drops everything from the last ")" onward. For example, "A,B,1,2,Total)" becomes
        ' "A,B,1,2,Total", giving boundvalue 4. A code with no ")" makes the Mid length negative,
        ' so the error is logged and the result is Nothing.
        code = Mid(code, 1, InStrRev(code, ")", , CompareMethod.Binary) - 1)

        SplitArr = Split(code, ",")

        ' Split of an empty string still returns one element, so the empty case is set to -1
        ' explicitly to mean that no fields were parsed.
        If code = "" Then
            boundvalue = -1
        Else
            boundvalue = UBound(SplitArr)
        End If
        If ForFlexRows = False Then
            If boundvalue > 3 Then
                CallFrom1 = SplitArr(0)
                CallFrom2 = SplitArr(1)
                rowsrch = SplitArr(2)
                colsrch = SplitArr(3)
                findstr = SplitArr(4)
                If boundvalue > 4 Then
                    Rows_order = SplitArr(5)
                End If
                If boundvalue > 5 Then
                    If Trim(SplitArr(6)) <> "" Then
                        rowhgevalue = Val(SplitArr(6))
                    End If
                End If
            ElseIf boundvalue = 2 And GridFound = True Then
                rowsrch = SplitArr(0)
                colsrch = SplitArr(1)
                findstr = SplitArr(2)
            End If
        Else
            If boundvalue >= 3 Then

                CallFrom1 = SplitArr(0)
                CallFrom2 = SplitArr(1)
                findstr = SplitArr(2)
                ' Option Strict Off lets this text field convert implicitly to Integer. A
                ' non-numeric value raises an error, which sends control to the handler.
                autogridcol = SplitArr(3)
                If boundvalue > 3 Then
                    Rows_order = SplitArr(4)
                End If

                If boundvalue > 4 Then
                    If Trim(SplitArr(5)) <> "" Then
                        rowhgevalue = Val(SplitArr(5))
                    End If
                End If
                If boundvalue > 5 Then
                    If Trim(SplitArr(6)) <> "" Then
                        jumpingrow = Val(SplitArr(6))
                    End If
                End If
            End If
        End If
        If GridFound = True Then
            ' The parentheses pass msfg1 by value, so getGridVal cannot replace the caller's grid
            ' reference.
            FindInGrd = getGridVal(CallFrom1, CallFrom2, Rows_order, rowsrch, colsrch, findstr, autogridcol, ForFlexRows, rowhgevalue, (msfg1), jumpingrow)
        Else
            FindInGrd = getGridVal(CallFrom1, CallFrom2, Rows_order, rowsrch, colsrch, findstr, autogridcol, ForFlexRows, rowhgevalue, Nothing, jumpingrow)
        End If
        SplitArr = Nothing
        Exit Function
ErrHandler:
        msglog(Err.Description & " FindInGrd ")

    End Function

End Module
