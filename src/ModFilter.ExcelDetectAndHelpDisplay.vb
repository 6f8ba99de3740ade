' Support routines for a grid-based module: a demo-extent check, locating or opening an Excel
' workbook for automation, queueing a one-time command-line entry, launching column help, showing
' messages and grid tooltips, and re-registering a DLL. Each routine traps its own errors with On
' Error and reports them through msglog instead of raising them to the caller. The two Excel
' routines share a ByRef contract. They hand back the application and workbook objects, plus a
' BookOpen flag that tells whether the workbook was already open before the call.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports AxwingridCAERPV1

Partial Module ModFilter


#Region "Function for Checking demo version extent (Book, Topic wise)"
    ''' <summary>
    ''' Passes the check straight to CommonObj, and incCount is passed ByRef so the callee can
    ''' change it. On any error it logs, and the function returns its default value of False.
    ''' </summary>
    Function demoExtentCheck(ByVal FeatureName As String, ByRef incCount As Boolean) As Boolean
        On Error GoTo errHandler
        demoExtentCheck = CommonObj.demoExtentCheck_fromDll(FeatureName, incCount)
        Exit Function
errHandler:
        msglog(Err.Description & Space(10) & "demoExtentCheck", False, True)
    End Function
#End Region
#Region "Detection of running excel or opening excel workbook "
    ''' <summary>
    ''' Fills xlapp and wkbobj for the workbook at xlpath. BookOpen is True when an existing open
    ''' copy was reused and False when this call opened it. When GST_Software is 1 the newer lookup
    ''' is tried first, and this older path runs only if that returns False. Any error here is
    ''' logged and retried through detect_excel_new with hideflag forced to False.
    ''' </summary>
    Function detect_excel(ByRef xlpath As String, ByRef xlapp As Object, ByRef wkbobj As Object, Optional ByRef BookOpen As Boolean = False, Optional ByVal hideflag As Boolean = False) As Boolean
        Dim found As Boolean
        Dim i As Integer
        On Error GoTo errhandler
        If GST_Software = 1 Then
            detect_excel = detect_excel_new(xlpath, xlapp, wkbobj, BookOpen, hideflag)
            If detect_excel = True Then
                Exit Function
            End If
        End If
        Dim hwnd As Integer
        hwnd = modFunction.FindWindow("XLMAIN", vbNullString)

        ' A zero handle means no Excel main window was found, so a fresh application is created
        ' and the file is opened in it.
        If hwnd = 0 Then
            CreateExcelappObject(xlapp)
            wkbobj = xlapp.Workbooks.open(xlpath)
            BookOpen = False
        Else
            xlapp = GetObject(, "Excel.Application")
            ' The running instance is reused, and this dictionary flag is reset to "NO" each time
            ' that happens.
            globvar_Dicnry.Item("Err_ExportGridDesign_new") = "NO"
            found = 0
            For i = 1 To xlapp.Workbooks.count
                ' Paths are compared after trimming and upper-casing, so case or stray spaces in
                ' xlpath do not stop a match.
                If UCase(Trim(xlapp.Workbooks.Item(i).fullname)) = UCase(Trim(xlpath)) Then
                    wkbobj = xlapp.Workbooks.Item(i)
                    If wkbobj.Application.Windows(wkbobj.Name).Visible = False Then
                        wkbobj.Application.Windows(wkbobj.Name).Visible = True
                    End If
                    BookOpen = True
                    found = 1
                    Exit For
                End If
            Next i
            If found = 0 Then
                ' GetObject on a file path binds to that workbook. A window that was already
                ' visible counts as already open, and afterwards the window is forced visible
                ' either way.
                wkbobj = GetObject(xlpath)
                If wkbobj.Application.Windows(wkbobj.Name).Visible = True Then
                    BookOpen = True
                Else
                    BookOpen = False
                End If
                wkbobj.Application.Windows(wkbobj.Name).Visible = True
                xlapp = wkbobj.Application
            End If
        End If
        detect_excel = True
        ' Only when hideflag is False is the application shown and its window state set. With
        ' hideflag True the caller controls visibility.
        If hideflag = False Then
            'Application/excel is visible to user
            xlapp.Visible = True
            xlapp.WindowState = -4140
        End If
        Exit Function
errhandler:
        msglog(Err.Description & Space(10) & "detect_excel", False, True)
        detect_excel = detect_excel_new(xlpath, xlapp, wkbobj, BookOpen, False)

    End Function

    ''' <summary>
    ''' Asks GetExcelWorkbookGivenPath for an already-open workbook at the trimmed path and takes
    ''' its application. Otherwise it creates a new application and opens the file, with BookOpen
    ''' False. On error it only logs, so the result stays False.
    ''' </summary>
    Function detect_excel_new(ByRef xlpath As String, ByRef xlapp As Object, ByRef wkbobj As Object, Optional ByRef BookOpen As Boolean = False, Optional ByVal hideflag As Boolean = False) As Boolean
        On Error GoTo errhandler
        If GetExcelWorkbookGivenPath(Trim(xlpath), wkbobj) = True Then
            xlapp = wkbobj.Application
            BookOpen = True
        Else
            CreateExcelappObject(xlapp)
            wkbobj = xlapp.Workbooks.open(Trim(xlpath))
            BookOpen = False
        End If
        detect_excel_new = True
        If hideflag = False Then
            'app visibility is restored as well
            'Application/excel is visible to user
            xlapp.Visible = True
            xlapp.WindowState = -4140
        End If
        Exit Function
errhandler:
        msglog(Err.Description & Space(10) & "detect_excel_new", False, True)

    End Function
#End Region

    ''' <summary>
    ''' Appends a command entry to cmdline_str only when the stored registry value differs from
    ''' "3;2;0". An empty string gets the entry alone, and a non-empty one gets it after the "`AR`"
    ''' separator, so repeated calls add one entry each time.
    ''' </summary>
    Sub DigitGroupingChange_GetCmdLine(ByRef cmdline_str As String)
        On Error GoTo errhandler
        If GetSetting("TelvaNix", "OneTimeProcess", "CurrencyDigitGrouping", "") <> "3;2;0" Then
            If cmdline_str = "" Then
                cmdline_str = "39" & Chr(35) & "NO" & Chr(36) & "Change Currency Digit Grouping"
            Else
                cmdline_str = cmdline_str & "`AR`39" & Chr(35) & "NO" & Chr(36) & "Change Currency Digit Grouping"
            End If
        End If
        Exit Sub
errhandler:
        msglog(Err.Description & Space(10) & "DigitGroupingChange_GetCmdLine", False, True)
    End Sub

#Region "Displaying Help fOR Welrezo Grid Cells"
    ''' <summary>
    ''' Finds the help entry for grid column col in row rw and launches the help executable with
    ''' that entry's argument. The help source is picked by ay_First_part. From 2022 on, only column
    ''' 27 with the "$%HLP$%" marker is used. Before that, column 20 with "±M±" comes first, and
    ''' column 27 is used only when ay_First_part is exactly 2021. Flag records which format
    ''' applies.
    ''' </summary>
    Sub DisplayHelp(ByRef msfg_test As Axwingrid, ByRef col As Integer, ByVal rw As Integer)
        On Error GoTo errhandler
        Dim PosMain() As String
        Dim str_Help As String
        Dim i As Integer
        Dim intPosition As Integer
        Dim strHlp As String
        Dim intStrt As Integer
        Dim intMiddle As Integer
        Dim Flag As Boolean
        Dim TotalCols As Integer
        Dim PosMain2() As String
        Dim UbPosMain2 As Integer
        Dim curactiv As String
        Dim prg As String
        Dim UbPosMain As Integer

        str_Help = ""
        Flag = False
        If ay_First_part >= 2022 Then
            If InStr(1, Trim(msfg_test.get_TextMatrix(rw, 27)), "$%HLP$%", CompareMethod.Text) > 0 Then
                strHlp = Trim(msfg_test.get_TextMatrix(rw, 27))
                Flag = True
            Else
                Exit Sub
            End If
        Else
            If InStr(1, Trim(msfg_test.get_TextMatrix(rw, 20)), "±M±") > 0 Then
                strHlp = Trim(msfg_test.get_TextMatrix(rw, 20))
            Else
                If InStr(1, Trim(msfg_test.get_TextMatrix(rw, 27)), "$%HLP$%", CompareMethod.Text) > 0 Then
                    If ay_First_part = 2021 Then
                        strHlp = Trim(msfg_test.get_TextMatrix(rw, 27))
                        Flag = True
                    Else
                        Exit Sub
                    End If
                Else
                    Exit Sub
                End If
            End If
        End If
        ' In the older format the help text sits between the first two "±M±" markers. Example:
        ' "±M±3¡a^5¡b±M±" gives "3¡a^5¡b".
        If Flag = False Then
            intStrt = InStr(1, strHlp, "±M±")
            If intStrt > 0 Then
                intMiddle = InStr(intStrt + 1, strHlp, "±M±")
                str_Help = Trim(Mid(strHlp, intStrt + Len("±M±"), intMiddle - intStrt - Len("±M±")))
            End If
        Else
            str_Help = getSpaceColSpecialStringValues(strHlp, "HLP", 0)
        End If
        If str_Help <> "" Then
            ' Entries are separated by "^". Each entry is split on "¡" in the older format or ","
            ' in the newer one. Its first part is the column number, read with Val, and its second
            ' part becomes the command line. With the example above and col 5, the second entry
            ' matches and "b" is passed.
            PosMain = Split(str_Help, "^")
            If str_Help = "" Then
                UbPosMain = -1
            Else
                UbPosMain = UBound(PosMain)
            End If
            For i = 0 To UbPosMain
                If Flag = False Then
                    PosMain2 = Split(PosMain(i), "¡")
                    If PosMain(i) = "" Then
                        UbPosMain2 = -1
                    Else
                        UbPosMain2 = UBound(PosMain2)
                    End If
                Else
                    PosMain2 = Split(PosMain(i), ",")
                    If PosMain(i) = "" Then
                        UbPosMain2 = -1
                    Else
                        UbPosMain2 = UBound(PosMain2)
                    End If
                End If
                intPosition = Val(PosMain2(0))

                ' Only the first entry whose column matches is launched, and the loop stops there.
                If intPosition = col Then
                    'Calls the HLP file of WinHelp.exe application
                    Dim fHelp As String
                    fHelp = curdir1 & "\ST Help\WinHelp.exe"
                    Dim cmdline As String
                    cmdline = PosMain2(1)
                    Call CheckAndShell(fHelp, cmdline, False, AppWinStyle.NormalFocus, -1, "")
                    Exit For
                End If
                PosMain2 = Nothing
            Next i
        End If
        Exit Sub
errhandler:
        msglog(Err.Description & Space(10) & "DisplayHelp", False, True)
    End Sub
#End Region

#Region "Common function for message display in different sections"
    ''' <summary>
    ''' Returns "YES", "NO" or "OK" from the user's answer. When importall is 8, or whenever
    ''' importall or ExportDataToTDS is non-zero, nothing is shown and the result is "". A msg_Id
    ''' other than "-1" uses the stored message instead of message. Result codes other than Yes, No
    ''' and OK are returned as their numeric text.
    ''' </summary>
    Function displaymessage(ByRef message As String, Optional ByRef msg_typ As Byte = 0, Optional ByRef msg_Id As String = "-1") As String
        displaymessage = ""
        On Error GoTo errhandler
        If importall = 8 Then
            Exit Function
        End If
        If importall = 0 And ExportDataToTDS = 0 Then
            If msg_Id <> "-1" Then
                displaymessage = MsgWelrezo(msg_Id, "", "", "")
                If displaymessage = CStr(vbYes) Then
                    displaymessage = "YES"
                ElseIf displaymessage = CStr(vbNo) Then
                    displaymessage = "NO"
                ElseIf displaymessage = CStr(vbOK) Then
                    displaymessage = "OK"
                End If
            Else
                ' A msg_typ of 1 shows an OK-only box. Any other value asks Yes/No, and every
                ' answer except Yes maps to "NO".
                If msg_typ = 1 Then
                    Call MsgBoxvb6(message, MsgBoxStyle.OkOnly, "Welrezo")
                    displaymessage = "OK"
                Else
                    If MsgBoxvb6(message, MsgBoxStyle.YesNo + MsgBoxStyle.Information, "Welrezo") = MsgBoxResult.Yes Then
                        displaymessage = "YES"
                    Else
                        displaymessage = "NO"
                    End If
                End If
            End If
        End If
        Exit Function
errhandler:
        msglog(Err.Description & " displaymessage ", False, True)
    End Function
#End Region

#Region "COMMON TOOL TIP DISPLAY"
    '1.DISPLAYS THE HELP MESSAGE AND VALUE MESSAGE IN THE TOOLTIP GIVEN FORM
    'EACH TIME USER MOVES FROM COLUMN
    Sub displaytooltip(ByVal msfg1 As Axwingrid, ByVal row As Integer, ByVal pictooltip As System.Windows.Forms.PictureBox, ByVal lbltooltip As System.Windows.Forms.Label, Optional ByRef ToolTipShown As Boolean = False)
        ' Takes the tooltip for the grid's current column from the backslash-separated list in
        ' column 24 of the row. The Nth segment belongs to column N, counting from 1.
        On Error GoTo errhandler
        Dim i As Integer
        Dim FORM As Object
        Dim tooltiptext As String
        Dim start As Integer, curcol As Integer, newString As String, newStrLen As Integer, iVal As Integer, Pos As Integer
        FORM = msfg1.FindForm()
        tooltiptext = ""
        start = 1
        curcol = 1
        ' The leading "\" lets the first segment be found the same way as the rest, by searching
        ' between one backslash and the next.
        newString = "\" & Trim(msfg1.get_TextMatrix(row, 24))
        newStrLen = Len(newString)
        Pos = 1
        For i = start To newStrLen
            Pos = InStr(Pos, newString, "\")
            iVal = InStr(Pos + 1, newString, "\")
            If iVal = 0 Then
                iVal = newStrLen + 1
            End If
            ' The loop index is moved by hand to jump between segments. Example: with "A\B\C" and
            ' Col 2, the first pass skips "A", moves Pos to the second backslash, and the next
            ' pass extracts "B".
            If curcol = msfg1.Col Then
                tooltiptext = VB.Trim(VB.Mid(newString, Pos + 1, iVal - (Pos + 1)))
                ' From 2021 on, a segment containing "[" is treated as a formula and replaced by
                ' its evaluated result.
                If ay_First_part >= 2021 Then
                    If Trim(tooltiptext) <> "" Then
                        If InStr(1, tooltiptext, "[") > 0 Then
                            tooltiptext = get_result_from_formula(msfg1, Trim(tooltiptext))
                        End If
                    End If
                End If
                Exit For
            Else
                If iVal = 0 Then Exit For
                start = iVal - 1
                i = start
                Pos = i + 1
                curcol = curcol + 1
            End If
        Next i
        If tooltiptext <> "" Then ' if form field is valid tooltip will appear
            Call showtooltip(msfg1, tooltiptext, pictooltip, lbltooltip, False)
            ToolTipShown = True  ' A FLAG TO CHECK WHETHER THE TOOL TIP IS DISPLAYED OR NOT
        Else
            ToolTipShown = False
        End If
        ' The form's txtinput box gets focus back with nothing selected, but only when it is
        ' visible.
        Dim btn As TextBox
        btn = FORM.txtinput
        If btn.Visible = False Then
            Exit Sub
        Else
            btn.Focus()
            btn.SelectionLength = 0
        End If
        Exit Sub
errhandler:
        msglog(Err.Description & " displaytooltip ", False, True)
    End Sub
#End Region

#Region " DLL COPY AND REGISTER"
    ''' <summary>
    ''' Logs the incoming error first unless avoidMsglog is set, then runs WelrezoReg.exe to copy
    ''' and register DllName from the ref folder.
    ''' </summary>
    Sub DllCopyAndRegister(ByVal frm As Object, ByRef err_desc As String, ByRef ProcName As String, ByRef DllName As String, Optional ByRef avoidMsglog As Boolean = False)
        ' Registers DllName by running WelrezoReg.exe from the ref folder with a "SYSCOPYREG#"
        ' argument. It waits up to 3000 ms for that process to finish. Errors raised during
        ' registration are logged only when avoidMsglog is False.
        On Error GoTo errhandler

        Dim Path As String
        Dim shortPath As String
        Dim RegWin As String
        Dim r As Integer
        Dim buflength As Integer

        Dim hProcess As Integer
        Dim taskret As Double
        Dim waitReturn As Integer
        Dim Timeout As Integer

        Dim errmsgbox As String
        Dim tobj_Err As Boolean
        Dim tbo_log As Boolean

        If Not avoidMsglog Then
            errmsgbox = err_desc & Space(10) & ProcName & "-DllCopyAndRegister"
            tobj_Err = False
            tbo_log = True
            msglog(errmsgbox, tobj_Err, tbo_log)
        End If

        ' The 255-character buffer receives the 8.3 short form of the ref folder path. It is then
        ' cut to the returned length r so the trailing nulls are dropped.
        shortPath = New String(Chr(0), 255)
        r = GetShortPathName(curdir1 + "\ReF", shortPath, Len(shortPath))
        shortPath = Left(shortPath, r)

        RegWin = curdir1 & "\ref\WelrezoReg.exe"
        Path = "SYSCOPYREG#" & shortPath & "\" & DllName

        Timeout = 3000
        ' Errors from Shell are checked inline. If Shell fails, shellExecuteAndWait runs the same
        ' command with the same timeout, and the routine returns.
        On Error Resume Next
        taskret = Shell("""" & Trim(RegWin) & """ " & Trim(Path), AppWinStyle.NormalFocus)
        If Err.Number <> 0 Then
            On Error GoTo errhandler
            Call shellExecuteAndWait(frm, RegWin, Trim(Path), Timeout)
            Exit Sub
        End If

        On Error GoTo errhandler

        ' Shell returns the new process id, and a zero id skips the wait. Otherwise the process
        ' handle is opened, waited on for up to Timeout milliseconds, and closed whether or not
        ' the wait timed out.
        If taskret <> 0 Then
            hProcess = OpenProcess(&H100000, True, taskret)
            waitReturn = WaitForSingleObject(hProcess, Timeout)
            CloseHandle(hProcess)
        End If

        Exit Sub
errhandler:

        If Not avoidMsglog Then
            errmsgbox = Err.Description & Space(10) & "DllCopyAndRegister"
            tobj_Err = False
            tbo_log = True
            msglog(errmsgbox, tobj_Err, tbo_log)
        End If
    End Sub
#End Region

End Module
