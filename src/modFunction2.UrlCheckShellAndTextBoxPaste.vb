' Checks the current web address against a list of flagged addresses read from a file, runs
' external programs, reads the first line of a text file and validates clipboard text pasted into
' a grid cell editor. URLchangeCheck refreshes the address list at most every two hours: it
' records the time, deletes the old file and launches a downloader. Between refreshes it loads the
' file into a temporary grid and matches each row's first column. TextBoxPaste relies on the
' module-level rowsel and colsel to locate the cell being edited, so these must point at that cell
' before the call.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.PowerPacks
Imports AxwingridCAERPV1

Partial Module modFunction2

    ''' <summary>
    ''' Returns True only when a matching row carries a non-empty message that was shown; every
    ''' other path, including errors, returns False.
    ''' </summary>
    Public Function URLchangeCheck(ByVal FormName As Object, ByVal CurUrl_SearchTxt As String, ByVal TimerCheckReq As Boolean, Optional ByRef TimerforURLcheck As Timer = Nothing, Optional ByRef errordescription As String = "", Optional ByRef ProcName As String = "") As Boolean
        On Error GoTo ErrHandler


        Dim fs As New Scripting.FileSystemObject
        Dim cntr As Integer
        Dim sz As Integer
        Dim lastUrlVisited As String
        Dim lasttime As String = ""
        Dim allLines() As String = Nothing
        Dim filePath As String = ""
        filePath = CurUserAPPpath & "\WebPageErrors.txt"
        ' A blank address returns False before the list file or any grid is touched.
        If Trim(CurUrl_SearchTxt) = "" Then Exit Function

        If TimerCheckReq = True Then
            If Trim(UCase(TimerforURLcheck.Tag)) = "MSG SHOWN" Then Exit Function
        End If

        If InStr(1, CurUrl_SearchTxt, "?") > 0 Then
            'Finding last indexOf "?" so as to take complete substring 
            CurUrl_SearchTxt = Mid(Trim(CurUrl_SearchTxt), 1, InStrRev(Trim(CurUrl_SearchTxt), "?") - 1)
        End If

        ' Only the current address is switched to http:, so entries in the file must be written
        ' with http: to match pages opened over https.
        CurUrl_SearchTxt = Replace(CurUrl_SearchTxt, "https:", "http:")
        GetCompInfoFromGrid(MDIItax.Msfg_AppInfo, "URLCHANGECHECK", lasttime, "01-JAN-1901")
        ' The fallback 01-JAN-1901 makes the first check always exceed two hours, so a refresh
        ' runs on first use.
        If Trim(lasttime) = "" Then lasttime = "01-JAN-1901"
        If DateDiff(DateInterval.Hour, CDate(Trim(lasttime)), CDate(Format(Now, "dd-MMM-yyyy HH:mm:ss"))) >= 2 Then
            ' The new time is saved before the downloader is launched, so the next refresh waits
            ' two hours even if the launch fails.
            SaveCompInfoToGrid(MDIItax.Msfg_AppInfo, "URLCHANGECHECK", Format(Now, "dd-MMM-yyyy HH:mm:ss"), "")
            If fs.FileExists(filePath) Then
                DeleteFileNew(filePath, "URLchangeCheck")
            End If
            'sending request at server after every 2hours time of start of TelvaNixPro
            If fs.FileExists(curdir1 & "\WebDownload.exe") Then
                CheckAndShell(curdir1 & "\WebDownload.exe", "#Identity$BlockonlineFeatures|#Dest$" & CurUserAPPpath & "|#RunAs$AUTO|")
            End If
        End If


        ' A missing file, or one of 10 bytes or fewer, counts as having no entries.
        If Not fs.FileExists(filePath) Then Exit Function

        '10 bytes just to check file content
        If fs.GetFile(filePath).Size <= 10 Then
            Exit Function
        End If


        sz = frmmain.MsfgInter.UBound + 1
        frmmain.MsfgInter.Load(sz)

        frmmain.MsfgInter(sz).Name = getArrayGridname(frmmain.MsfgInter(sz).Name, sz)


        ' The scratch grid is emptied so the loop below sees only rows filled from the file.
        frmmain.MsfgInter(sz).Rows = 0
        frmmain.MsfgInter(sz).Cols = 0

        FileReadWrite(filePath, True, 25, "", "RA", allLines, "", frmmain.MsfgInter(sz), "", "", False, False, "URLchangeCheck", False, Nothing)
        If frmmain.MsfgInter(sz).Rows > 0 Then
            ' Comparison is trimmed and case-insensitive, and the first matching row ends the
            ' loop.
            For cntr = 0 To frmmain.MsfgInter(sz).Rows - 1
                If Not Trim(frmmain.MsfgInter(sz).TextMatrix(cntr, 0)) = "" Then
                    lastUrlVisited = frmmain.MsfgInter(sz).TextMatrix(cntr, 0)
                    If Trim(UCase(CurUrl_SearchTxt)) = Trim(UCase(lastUrlVisited)) Then
                        If TimerCheckReq = True Then
                            ' The tag is set on any match, even when the message column is empty,
                            ' so a timer check is never repeated after a match.
                            TimerforURLcheck.Tag = "Msg shown"
                        End If
                        If Not Trim(frmmain.MsfgInter(sz).TextMatrix(cntr, 1)) = "" Then
                            MsgBoxvb6(frmmain.MsfgInter(sz).TextMatrix(cntr, 1), MsgBoxStyle.Critical, "Web Page error")
                            URLchangeCheck = True
                        End If
                        ' The match is logged through the ByRef errordescription and ProcName,
                        ' whether or not a message was shown.
                        SpecialErrorMsgLog(errordescription, ProcName, "CurUrl_SearchTxt = " & CurUrl_SearchTxt, Nothing, False, True, False, False, -1)
                        Exit For
                    End If
                End If
            Next
        End If
        frmmain.MsfgInter.Unload(sz)
        fs = Nothing
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "URLchangeCheck", False, True)
        ' The sz > 0 guard skips unloading when the error came before the scratch grid was
        ' created.
        If sz > 0 AndAlso sz <= frmmain.MsfgInter.UBound Then frmmain.MsfgInter.Unload(sz)
    End Function

    ''' <summary>
    ''' Returns True as soon as the launch succeeds, so the result says nothing about whether the
    ''' program has finished.
    ''' </summary>
    Public Function shellExecuteAndWait(ByRef frm As Object, strFilePath As String, strCmdLineVal As String, Optional ByRef waitetimeinMilisec As Integer = 0) As Boolean
        On Error GoTo ErrHandler
        Dim ret As Integer
        Dim SEI As SHELLEXECUTEINFO
        SEI = New SHELLEXECUTEINFO

        With SEI
            ' !!! IMPORTANT PROGRAMMING NOTE:
            ' You MUST manually set the size of the data type, like:
            .cbSize = VB.Len(SEI)
            'if we require to wait till execution has completed remove .fMask =64
            .fMask = 64
            ' frm must expose a Handle property, such as a form; that window becomes the owner of
            ' any launch error dialogs.
            .hwnd = frm.Handle.ToInt32()
            .lpVerb = "open"
            .lpFile = strFilePath
            .lpParameters = strCmdLineVal
            .lpDirectory = ""
            ' 1 is SW_SHOWNORMAL.
            .nShow = 1
        End With
        ' ShellExecuteEx returns zero on failure, leaving the function's result False.
        ret = ShellExecuteEx(SEI)
        'this code is used wiat till specified process is over
        If ret = 0 Then
            Exit Function
        End If
        shellExecuteAndWait = True
        ' With the default wait of 0 ms this only polls the process and returns at once; the wait
        ' result in ret is not examined.
        ret = WaitForSingleObject(SEI.hProcess, waitetimeinMilisec)
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "shellExecuteAndWait", False, True)
    End Function

    ''' <summary>
    ''' Passes back only the first line through filecontent; when the file is missing or empty,
    ''' filecontent keeps the value it came in with.
    ''' </summary>
    Public Function getvalfromfile(ByVal filePath As String, ByRef filecontent As String) As Object
        On Error GoTo ErrHandler

        Dim intFile As Integer
        Dim fs As New Scripting.FileSystemObject
        Dim openFileNo As Integer

        If fs.FileExists(filePath) Then
            intFile = FreeFile()
            ' Shared access lets the file be read while another process has it open.
            FileOpen(intFile, filePath, OpenMode.Input, OpenAccess.Default, OpenShare.Shared)
            ' openFileNo is nonzero only while the file is open, so the handler closes it only
            ' when the error happened between open and close.
            openFileNo = intFile
            If Not EOF(intFile) Then
                filecontent = (LineInput(intFile))
            End If
            FileClose(intFile)
            openFileNo = 0
        End If
        fs = Nothing
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "getvalfromfile", False, True)
        If openFileNo <> 0 Then
            FileClose(openFileNo)
        End If
    End Function

#Region "Textbox paste feature "

    ''' <summary>
    ''' Returns True only when the combined text passed every check and was written into txtinput.
    ''' </summary>
    Public Function TextBoxPaste(ByRef Form1 As Object, ByRef msfg1 As Axwingrid, ByRef txtinput As TextBox, ByRef pictooltip As PictureBox, ByRef lbltooltip As Label, Optional ByRef GridCellPaste As Boolean = False, Optional ByVal from_multiplecellpaste As Boolean = False) As Boolean
        On Error GoTo ErrHandler
        'textbox_paste event of form1 calls this function,which is common to all forms
        'If any one wants to use the same function from anyother form, he has to create the  textbox_paste event in that form and call this function after passing proper parameters.
        'GridCellPaste is True, If paste is done into grid cell(Let say by right cilck paste)
        Dim pastedtext As String, tmp2 As String
        Dim datatypez As String
        Dim readonlyCellColor As Integer
        Dim CurInputText As String
        Dim tooltiptext As String
        Dim fs As New Scripting.FileSystemObject
        Dim StartPosCnt As Integer
        Dim controlledFlag As Byte
        tooltiptext = ""
        TextBoxPaste = False

        ' On FRMFORMS a row whose value was imported asks the user (message 678) before pasting,
        ' unless column 27 holds the marker text; answering No aborts.
        If UCase(msfg1.FindForm.Name) = "FRMFORMS" Then
            If TBimportedVal(msfg1, Form1) = True Then
                If InStr(1, msfg1.TextMatrix(rowsel, 27), "$%NO_TB_IMP$%", CompareMethod.Text) = 0 Then
                    If MsgWelrezo("678", "msgStr", "", "") = vbNo Then Exit Function
                End If
            End If
        End If

        'First take data from clipboard
        pastedtext = ClipBoardText("TextBoxPaste", 0, 0)
        'Handling of tab charater
        pastedtext = Replace(pastedtext, vbTab, Space(1))
        ' vbNewLine is replaced before the single CR and LF characters, so "a" CRLF "b" becomes "a
        ' b", not "a  b".
        pastedtext = Replace(pastedtext, vbNewLine, Space(1))
        pastedtext = Replace(pastedtext, Chr(13), Space(1))
        pastedtext = Replace(pastedtext, Chr(10), Space(1))
        pastedtext = removeAccents(pastedtext, False)
        ' Clipboard text that is empty after this cleanup aborts with False.
        If pastedtext = "" Then
            Exit Function
        End If

        ' getting the coulmn datatype and maxlimit ,for performing validations
        StartPosCnt = txtinput.SelectionStart
        datatypez = checkfordatavalidity(Trim(msfg1.TextMatrix(rowsel, 11)), Trim(msfg1.TextMatrix(rowsel, 15)), -1)
        CheckAndChangeLockedCellToEdit(msfg1, datatypez, rowsel, colsel)
        ' For an exact "A" type, an existing local file or folder path is swapped for its network
        ' form. If there is none, the paste is refused with a tooltip.
        If Trim(datatypez) = "A" Then
            'when data type is random alphanumeric and if any file/folder path is there in clipboard only shared path can be paste
            If fs.FileExists((Trim(pastedtext))) = True Or fs.FolderExists((Trim(pastedtext))) = True Then
                pastedtext = GetNetworkPath(Trim(pastedtext))
                If Trim(pastedtext) = "" Then
                    tooltiptext = "Only File/Folder path which is shared can be pasted here."
                    showtooltip(msfg1, tooltiptext, pictooltip, lbltooltip, False)
                    Exit Function
                End If
            End If
        End If
        ' The label column is excluded: column 3 when the row's column 19 contains "F", otherwise
        ' column 1.
        If colsel <> IIf(InStr(1, msfg1.TextMatrix(rowsel, 19), "F") > 0, 3, 1) Then
            If CommonObj.is_date_fromDLL(datevalidity(Trim(pastedtext), 0, 0)) = False And Len(Trim(pastedtext)) <> 0 Then
                If Not Mid(Trim(datatypez), 1, 2) = "KT" Then
                    If Not Mid(datatypez, 1, 1) = "A" Then
                        'when data type is random AlphaNumeric and pasted text is in date format   Replacement fo characters is not correct
                        If GST_Software = 0 Or (Mid(datatypez, 1, 1) <> "X") And (Mid(datatypez, 1, 1) <> "H") Then
                            If GST_Software = 0 Then
                                If Mid(Trim(datatypez), 1, 1) = "X" Then
                                    ' Pasted values for this pattern (three digits, then four
                                    ' digits or capitals) are kept as typed.
                                    If GetPatternString(Trim(msfg1.TextMatrix(rowsel, 11)), Trim(msfg1.TextMatrix(rowsel, 27)), -1) = "[0-9][0-9][0-9][0-9A-Z][0-9A-Z][0-9A-Z][0-9A-Z]" Then
                                        controlledFlag = 1
                                    End If
                                End If
                            End If
                            If controlledFlag = 0 Then
                                tmp2 = Trim(pastedtext)
                                ' The Format result is discarded, and the trimmed original
                                ' restored, when it turns into a date, or when an L type column
                                ' has a P control.
                                pastedtext = Compatibility.VB6.Support.Format(Trim(pastedtext))
                                If CommonObj.is_date_fromDLL(pastedtext) = True Then
                                    pastedtext = tmp2
                                Else
                                    If Mid(UCase(Trim(datatypez)), 1, 1) = "L" And ThisColHasControl(msfg1.TextMatrix(rowsel, 10), "P", colsel, "", False) Then
                                        pastedtext = tmp2
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

        ' E, F and T types are uppercased, have spaces removed and are regrouped with single
        ' spaces. For example, E turns "abcde1234f" into "ABCDE 1234 F". F groups as 4, 5 and the
        ' rest, and T as 2, 10 and the rest. Short input leaves trailing spaces from the empty
        ' groups.
        If Mid(Trim(datatypez), 1, 1) = "E" Then
            pastedtext = UCase(Replace(pastedtext, " ", ""))
            pastedtext = Mid(pastedtext, 1, 5) & Space(1) & Mid(pastedtext, 6, 4) & Space(1) & Mid(pastedtext, 10)
        ElseIf Mid(Trim(datatypez), 1, 1) = "F" Then
            pastedtext = UCase(Replace(pastedtext, " ", ""))
            pastedtext = Mid(pastedtext, 1, 4) & Space(1) & Mid(pastedtext, 5, 5) & Space(1) & Mid(pastedtext, 10)
        ElseIf Mid(Trim(datatypez), 1, 1) = "T" Then
            pastedtext = UCase(Replace(pastedtext, " ", ""))
            pastedtext = Mid(pastedtext, 1, 2) & Space(1) & Mid(pastedtext, 3, 10) & Space(1) & Mid(pastedtext, 13)
        ElseIf Mid(Trim(datatypez), 1, 1) = "G" Then
            pastedtext = Replace(pastedtext, " ", "")
        End If

        'First Get the current value of cell.Text before paste
        'To handle paste from text box(escape handling)
        ' new implementation to replace cursorposition data with new paste data
        If GridCellPaste = True Then
            ' And binds tighter than Or, giving two alternatives: a list cell in column 1 of a row
            ' without "F", or in column 3 of a row with "F".
            If UCase(Trim(DefaultListCheck(msfg1, rowsel, 1, 0))) = "LIST" And colsel = 1 And InStr(1, msfg1.TextMatrix(rowsel, 19), "F") = 0 _
            Or UCase(Trim(DefaultListCheck(msfg1, rowsel, 3, 0))) = "LIST" And colsel = 3 And InStr(1, msfg1.TextMatrix(rowsel, 19), "F") > 0 Then
                If InStr(1, txtinput.Text, ":") > 0 Then
                    ' The list prefix is kept up to one character past the colon, so "Code: old"
                    ' with "X" pasted becomes "Code: X".
                    CurInputText = Mid(txtinput.Text, 1, InStr(1, txtinput.Text, ":") + 1) & pastedtext
                Else
                    If InStr(1, txtinput.Text, "  ") > 0 Then
                        CurInputText = Mid(txtinput.Text, 1, InStr(1, txtinput.Text, "  ") + 1) & pastedtext
                    Else
                        CurInputText = pastedtext
                    End If
                End If
            Else
                CurInputText = pastedtext
            End If
        Else
            ' The selection is replaced. For example, "abcdef" with SelectionStart 2,
            ' SelectionLength 2 and "XY" pasted becomes "abXYef".
            CurInputText = Mid(txtinput.Text, 1, txtinput.SelectionStart) & pastedtext & Mid(txtinput.Text, txtinput.SelectionStart + txtinput.SelectionLength + 1)
        End If
        ' Numeric-type cells (M, N, J and B) reject pasted text that would begin with "=", since
        ' pasting formulas is not supported.
        If Mid(Trim(datatypez), 1, 1) = "M" OrElse Mid(Trim(datatypez), 1, 1) = "N" OrElse Mid(Trim(datatypez), 1, 1) = "J" OrElse Mid(Trim(datatypez), 1, 1) = "B" Then
            If InStr(1, CurInputText, "=") = 1 Then
                tooltiptext = "'Paste' feature is currently not available for formula."
            End If
        End If

        If tooltiptext = "" Then
            tooltiptext = special_lostfocus_validations(msfg1, CurInputText, datatypez, False, False, "", 0, False)
        End If

        If tooltiptext <> "" Then
            showtooltip(msfg1, tooltiptext, pictooltip, lbltooltip, False)
        Else
            ' Text that is too long is refused without changing the text box.
            If InputTextFitWithinTxtBox(Form1, msfg1, txtinput, CurInputText, pictooltip, datatypez) = False Then
                showtooltip(msfg1, "Sorry! Copied text cannot be pasted here as its length is too long.", pictooltip, lbltooltip, False)
                Exit Function
            Else
                If Form1 Is My.Forms.m_frmmain Then
                    ' 22 is passed by reference, and the callee sets it to 0 when the cell must
                    ' not be edited. Forms other than these three skip this check.
                    readonlyCellColor = 22
                    frmmain.textitemchange(readonlyCellColor, 0)
                    If readonlyCellColor = 0 Then Exit Function
                ElseIf (UCase(msfg1.FindForm.Name) = "FRMFBT" Or UCase(msfg1.FindForm.Name) = "FRMFORMS") And inchildwindow = False Then
                    readonlyCellColor = 22
                    textitemchange_forsubwindow(readonlyCellColor, msfg1, txtinput)
                    If readonlyCellColor = 0 Then Exit Function
                End If
                txtinput.Text = CurInputText
                'Need this part of code after setting new value into text box if called is multiple cell past, so that if any validation is failed then error message can be shown to user
                If Not (from_multiplecellpaste = False) Then Inpvaldn_basedonFormula(msfg1, rowsel, False, False, True, -1, "")
                txtinput.SelectionStart = StartPosCnt + Len(pastedtext)
                txtinput.SelectionLength = 0
                TextBoxPaste = True
            End If
        End If
        fs = Nothing
        Exit Function
' Any error is logged and the function returns False.
ErrHandler:
        fs = Nothing
        msglog(Err.Description & Space(10) & "TextBoxPaste", False, True)
    End Function


#End Region


End Module
