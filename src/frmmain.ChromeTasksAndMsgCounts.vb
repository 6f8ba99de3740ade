' Keeps track of how many copies of the program are open against the server licence and launches
' PAN validation in a browser or embedded web view. It also builds browser command lines from grid
' rows, widens acknowledgement columns in two e-filing tables, reopens a saved GSTR file, and
' fills a state pick-list under a text box. A daily message count is kept in three copies (one
' passed in by the caller and two in the registry) and merged. Every routine logs its own errors
' through msglog rather than raising them.
Option Strict Off
Option Explicit On
Imports wingridCAERPV1
Imports ADODB
Imports Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class frmmain
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each running copy owns one subfolder under SWopenCount, so the subfolder count is the open
    ''' count; returns 0 when the folder is missing or an error is logged. pcnames is appended to,
    ''' not cleared, and gets the machine part of each other copy's folder name, comma-separated.
    ''' </summary>
    Function GetSoftwareOpenCount(Optional ByRef pcnames As String = "") As Integer
        On Error GoTo Err_
        Dim fso As New Scripting.FileSystemObject
        Dim tempSWopenfolder As String
        Dim fcount As Integer
        Dim fname As String
        tempSWopenfolder = curdir1 & "\" & "SWopenCount"
        If fso.FolderExists(tempSWopenfolder) Then
            fcount = fso.GetFolder(tempSWopenfolder).SubFolders.count
            ' The +1 counts this copy as well: with a licence count of 5, three folders give 4 <=
            ' 5 and 3 is returned at once, while five folders go on to the cleanup path.
            If fcount + 1 <= CommonObj.get_ServerLicCount_InDll() Then
                GetSoftwareOpenCount = fcount
            Else
                ' Rebuilds this copy's own folder name: the data folder name cut at "_#", then "_"
                ' and the terminal session id.
                fname = Modfunction4.GetFolderName(Miscdb_Folder_Path)
                If InStr(1, fname, "_#") > 0 Then fname = Mid(fname, 1, InStr(1, fname, "_#") - 1)
                Dim sessionid As String
                sessionid = TerminalServerSessionId(0)
                fname = fname & "_" & sessionid

                ' If our own folder is already there, we are among the counted copies, so one is
                ' taken off and no cleanup is done.
                If fso.FolderExists(tempSWopenfolder & "\" & fname) Then
                    GetSoftwareOpenCount = fcount - 1
                    Exit Function
                End If
                Dim filedat As Object
                Dim pcno As String
                ' Tries to delete every copy's folder with errors ignored; folders that cannot be
                ' deleted survive and are the only ones counted below.
                For Each filedat In fso.GetFolder(tempSWopenfolder).SubFolders
                    On Error Resume Next
                    fso.DeleteFolder(filedat.path, True)
                Next
                ' Restores normal error handling, which the Resume Next inside the loop had
                ' switched off.
                On Error GoTo Err_
                Dim foldercol As Object
                fcount = 0
                For Each foldercol In fso.GetFolder(tempSWopenfolder).SubFolders
                    If UCase(Trim(GetFolderName(foldercol.path))) <> UCase(Trim(fname)) Then
                        fcount = fcount + 1
                        pcno = GetFolderName(foldercol.path)
                        ' Keeps the text before the last underscore, so "PC1_2" gives "PC1".
                        If InStr(1, pcno, "_") > 0 Then pcno = Mid(pcno, 1, InStrRev(pcno, "_") - 1)
                        pcnames = pcnames & pcno & ","
                    End If
                Next foldercol

                If Trim(pcnames) <> "" Then
                    ' Drops the trailing comma left by the loop.
                    If Mid(pcnames, Len(pcnames)) = "," Then pcnames = Mid(pcnames, 1, Len(pcnames) - 1)
                End If

                GetSoftwareOpenCount = fcount
            End If
        End If
        Exit Function
Err_:
        msglog(Err.Description & Space(10) & "GetSoftwareOpenCount", False, True)
    End Function

    ''' <summary>
    ''' Returns True when the browser was launched or when there is no internet (after telling the
    ''' user), and False when the browser choice blocks the request, no browser qualifies, or an
    ''' error occurs.
    ''' </summary>
    Private Function pan_validation_in_chrome() As Boolean
        On Error GoTo err1
        Dim ag As Boolean, chromed As Boolean
        Dim cmdline As String, LoginResult As Boolean
        Dim openuseridpwd As Boolean
        Dim curr_userid As String = ""
        Dim hittoFile As Boolean
        Dim result() As String, browsertoopen As Boolean
        LoginResult = False
        openuseridpwd = False
        Dim msfgtemp As AxwingridCAERPV1.Axwingrid
        ReDim result(25)
        cmdline = ""
        Dim defaultbrowser As String
        defaultbrowser = ""
        If decide_browser_or_block("PAN_VALIDATION_DEFAULT_BROWSER_NEW", "PAN_VALIDATION", defaultbrowser) = True Then
            Exit Function
        End If

        ' Only this default browser setting tries the embedded web view; if that can continue, the
        ' login fields are preset further down.
        If defaultbrowser = "WELREZO BROWSER 2.0" Then
            ag = can_continue_in_Webview()
            If ag = True Then chromed = 1 Else chromed = 0
        Else
            chromed = False
        End If
        If chromed = True Then
            browsertoopen = True
            openuseridpwd = True
        Else
            Dim chrome_version As Integer
            Dim allowUnsupported As Boolean
            Dim allow_newversion As Boolean
            Dim www_site As String
            Dim chrome_hittoFile As Boolean
            chrome_version = 1
            allowUnsupported = False
            allow_newversion = False
            www_site = ""
            chrome_hittoFile = False
            ' Otherwise Chrome must pass the version check before it is opened.
            ag = ChromeVersionValid(chrome_version, allowUnsupported, allow_newversion, chromed, www_site, chrome_hittoFile, False, False)
            If ag = True Then
                browsertoopen = True
            End If
        End If
        ' This check runs even when no browser qualified, so a missing connection still returns
        ' True.
        If IsInternetAvailable(True) = False Then
            MsgWelrezo("655", "", "", "")
            pan_validation_in_chrome = True
            Exit Function
        End If
        If browsertoopen = True Then
            ' A temporary grid is created by name so PANvalid.txt can be loaded into it; it is
            ' removed again once the command line is built.
            If ModFilter.addGridControl(Me, "msfgtemp") = False Then
                Exit Function
            End If
            msfgtemp = Controls("msfgtemp")
            msfgtemp.Cols = 6
            Call FileReadWrite("" & curdir1 & "\miscdb\PANvalid.txt", 1, 25, "", "RA", result, "", msfgtemp, "", "", False, False, "pan_validation_in_chrome", False, Nothing)
            commandline_echallan_chrome(msfgtemp, cmdline)
            ModFilter.RemoveGridControl("msfgtemp")
            Dim Currentpan As String
            Currentpan = UCase(Replace(txtname(6).Text, " ", ""))
            ' Must follow commandline_echallan_chrome, which replaces cmdline instead of appending
            ' to it; the PAN is taken from txtname(6) in upper case with spaces removed.
            cmdline = cmdline & ChromeCmdlineformat(Currentpan, "PAN", "")
            If IsFormLoaded("frmblankforms", "") Then
                If frmblankforms.IsHandleCreated = False Then
                    frmblankforms.Select()
                End If
                frmblankforms.Close()
            End If
            If openuseridpwd = True Then
                ' In the web view path the login is treated as already done for the income-tax
                ' site, so LoginToIT_Chrom gets these values instead of the defaults.
                LoginResult = True : curr_userid = "incometax.gov.in" : hittoFile = False
            End If
            LoginToIT_Chrom("PAN_VALIDATION", cmdline, True, False, "", LoginResult, curr_userid, hittoFile)
            pan_validation_in_chrome = True
            Exit Function
        End If
        Exit Function
err1:
msglog(Err.Description & Space(10) & "pan_validation_in_chrome", False, True)
    End Function

    ''' <summary>
    ''' Columns are found by their header text in row 0, so data rows start at 1. Commandline is
    ''' replaced only when the loop finishes, and stays unchanged if an error is logged.
    ''' </summary>
    Private Sub commandline_echallan_chrome(ByRef msfg As AxwingridCAERPV1.Axwingrid, ByRef Commandline As String)
        Dim newcommandline As String
        Dim idCol As Integer, valuecol As Integer
        Dim formulacol As Integer
        On Error GoTo err1
        newcommandline = ""
        Dim formulares As String, formularesRow As Integer
        formulacol = getcolnum("FORMULA", msfg, 0, "", False)
        idCol = getcolnum("CHROME_KEY", msfg, 0, "", False)
        valuecol = getcolnum("CHROME_VALUE", msfg, 0, "", False)
        For formularesRow = 1 To msfg.Rows - 1
            ' Formulas are evaluated against the main grid msfg1, not against the grid passed in.
            formulares = Trim(get_result_from_formula(msfg1, msfg.get_TextMatrix(formularesRow, formulacol)))
            If Trim(formulares) <> "" Then
                ' A result of "X" means the row's CHROME_VALUE text is sent as it is; any other
                ' non-blank result is itself the value. Either way it goes out under the
                ' CHROME_KEY name, and blank results skip the row.
                If formulares <> "X" Then
                    newcommandline = newcommandline & ChromeCmdlineformat(formulares, msfg.get_TextMatrix(formularesRow, idCol), "")
                Else
                    newcommandline = newcommandline & ChromeCmdlineformat(msfg.get_TextMatrix(formularesRow, valuecol), msfg.get_TextMatrix(formularesRow, idCol), "")
                End If
            End If
        Next
        Commandline = newcommandline
        Exit Sub
err1:
        msglog(Err.Description & Space(10) & "commandline_echallan_chrome", False, True)
    End Sub

    Sub gst_alter_sqldb_datatype()
        On Error GoTo ErrorHandler
        Dim table As String
        ' Runs only when bit 0 of DatabaseType is set. Each table is altered only if it exists,
        ' and an error on the first ALTER jumps to the handler, so the second is then skipped.
        If (DatabaseType And 1) = 1 Then

            table = "Efiling1718"
            If CheckTableExist(ConCommonMIS, table, 1) = True Then
                ConCommonMIS.Execute("ALTER table efiling1718 alter column AckNo varchar(255)")
            End If
            table = "Efiling1819"
            If CheckTableExist(ConCommonMIS, table, 1) = True Then
                ConCommonMIS.Execute("ALTER table efiling1819 alter column AckNo varchar(255)")
            End If

        End If
        Exit Sub
ErrorHandler:
        msglog(Err.Description & Space(10) & "gst_alter_sqldb_datatype", False, True)
    End Sub
    ''' <summary>
    ''' Cell (6,3) of msfg1 holds "|"-separated candidate paths; the first one that exists on disk
    ''' is opened.
    ''' </summary>
    Sub Open_GSTR_Prvfile()
        On Error GoTo err1

        Dim fso As New Scripting.FileSystemObject
        Dim a() As String
        Dim i As Integer
        Dim b As Integer
        Dim Filename As String
        Dim rep_open_result As Byte

        Dim np1 As Integer

        ' With no stored paths, the message shown depends on whether a file is currently open.
        If Trim(msfg1.get_TextMatrix(6, 3)) = "" Then
            If curfile <> "" Then
                MsgWelrezo("2092", "", "", "")
                fso = Nothing
                Exit Sub
            End If
            MsgWelrezo("1223", "", "", "")
            fso = Nothing
            Exit Sub
        End If

        a = Split(msfg1.get_TextMatrix(6, 3), "|")
        If msfg1.get_TextMatrix(6, 3) = "" Then
            b = -1
        Else
            b = UBound(a)
        End If

        For np1 = LBound(a) To b
            Filename = a(np1)
            If Trim(Filename) <> "" Then
                Dim v As Integer
                ' An entry may carry a "machine?" prefix. It is used when the machine matches this
                ' PC, or when the path contains $DataPath$ and so does not depend on the machine.
                ' Otherwise it is skipped.
                v = InStr(1, Filename, "?")
                If v > 0 Then
                    If UCase(pcname()) = UCase(Mid(Filename, 1, v - 1)) Then
                        Filename = Mid(Filename, v + 1)
                    Else
                        If InStr(1, Filename, "$DataPath$", vbTextCompare) > 0 Then
                            Filename = Mid(Filename, v + 1)
                        Else
                            Filename = ""
                        End If
                    End If
                End If
                If Filename <> "" Then
                    ' For example "PC2?$DataPath$\r.gst" on another PC still resolves, to
                    ' data_folder_path & "\r.gst".
                    Filename = Replace(Filename, "$DataPath$", data_folder_path, , , vbTextCompare)
                    If fso.FileExists(Filename) = True Then
                        rep_open_result = 1
                        Exit For
                    End If
                End If
            End If


        Next


        ' Filename still holds the last entry tried when nothing matched, so it is used only when
        ' a file was found.
        If rep_open_result = 1 Then
            openselect(False, False, Filename, 0, "", 0)
            If Gstr9_Blck_Proc() = True Then
                Exit Sub
            End If
            ' The sub-window is opened unless cell (7,29) holds the fixed value compared here.
            If Trim(msfg1.get_TextMatrix(7, 29)) <> Trim("9.90.35.00.00.00") Then
                OpenGST_SubWindow("GST_ANNUALRETURN", 0, False)
            End If
        Else
            MsgWelrezo("1225", "", "", "")
        End If

        Exit Sub
err1:
        msglog(Err.Description & Space(10) & "Open_GSTR_Prvfile", False, True)
    End Sub
    ''' <summary>
    ''' searchText is ByRef, so the caller's string comes back with single quotes doubled.
    ''' </summary>
    Public Sub listloadstate(ByRef table As String, ByRef searchText As String, ByRef keyf4 As Boolean, ByRef txtBox As Integer, Optional ByRef avoid_show As Boolean = False)
        On Error GoTo err1
        If ay_First_part >= CDbl("2050") Then
            Exit Sub
        End If
        lstsalaryitems.Visible = False
        lstsalaryitems.Items.Clear()
        lstsalaryitems.ResetText()
        Dim adors As New Recordset
        adors.CursorLocation = CursorLocationEnum.adUseClient
        ' Doubling quotes keeps the typed text inside the SQL string literal used for the prefix
        ' match.
        searchText = Replace(searchText, "'", "''")
        If Trim(searchText) = "" Then
            adors.Open("Select [List_Items] from " & table & " where Description='State' order by List_Items ", ConOtherAY, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockReadOnly)
        Else
            adors.Open("Select [List_Items] from " & table & " where List_Items like '" & searchText & "%' and Description='State' order by List_Items ", ConOtherAY, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockReadOnly)
        End If
        If adors.BOF = False And adors.EOF = False Then adors.MoveFirst()
        ' Typed text always fills the list; with empty text the full state list is loaded only
        ' when keyf4 is set, so the list otherwise stays empty and hidden.
        If Trim(searchText) <> "" Then
            Do Until adors.EOF
                lstsalaryitems.Items.Add(adors.Fields("List_Items").Value)
                adors.MoveNext()
            Loop
        Else
            If keyf4 = True Then
                Do Until adors.EOF
                    lstsalaryitems.Items.Add(adors.Fields("List_Items").Value)
                    adors.MoveNext()
                Loop
            End If
        End If
        If lstsalaryitems.Items.Count > 0 And avoid_show = False Then
            ' Only text box 19 is positioned: its offset inside fradetail and Frame3 is summed so
            ' the list sits just below it, with the same width and font.
            Select Case txtBox
                Case 19
                    lstsalaryitems.Left = TwipsToPixelsX(PixelsToTwipsX(fradetail.Left) + PixelsToTwipsX(Frame3.Left) + PixelsToTwipsX(txtname(19).Left))
                    lstsalaryitems.Top = TwipsToPixelsY(PixelsToTwipsY(fradetail.Top) + PixelsToTwipsY(Frame3.Top) + PixelsToTwipsY(txtname(19).Top) + PixelsToTwipsY(txtname(19).Height))
                    lstsalaryitems.Width = txtname(19).Width
                    lstsalaryitems.Font = FontChangeName(lstsalaryitems.Font, txtname(19).Font.Name)
                    lstsalaryitems.Font = FontChangeSize(lstsalaryitems.Font, txtname(19).Font.SizeInPoints)
            End Select
            lstsalaryitems.Visible = True
            lstsalaryitems.BringToFront()
            lstsalaryitems.SetSelected(0, True)
            lstsalaryitems.TabIndex = txtname(txtBox).TabIndex + 1
            ' curlst records which text box owns the open list.
            curlst = txtBox
            ' Height is sized in twips of 350 per item. One item gives 700, two to five give
            ' count*350 (3 items give 1050), exactly six give 1800, and more give 2000.
            If lstsalaryitems.Items.Count * 350 < 500 Then
                lstsalaryitems.Height = TwipsToPixelsY(700)
            ElseIf lstsalaryitems.Items.Count * 350 < 2000 Then
                lstsalaryitems.Height = lstsalaryitems.Items.Count * TwipsToPixelsY(350)
            Else
                If lstsalaryitems.Items.Count = 6 Then
                    lstsalaryitems.Height = lstsalaryitems.Items.Count * TwipsToPixelsY(300)
                Else
                    lstsalaryitems.Height = TwipsToPixelsY(2000)
                End If
            End If
        End If
        If adors.State = 1 Then adors.Close()
        adors = Nothing
        Exit Sub
err1:
        msglog(Err.Description & Space(10) & "listload", False, True)
        close_recordsetcommon(adors, 0, 0, False)
    End Sub
    Public Sub mnuGSTR7ereturnArr_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuGSTR7ereturnArr.Click
        Dim Index As Integer = mnuGSTR7ereturnArr.GetIndex(eventSender)
        On Error GoTo ErrHandler
        Dim returnname As String
        returnname = UCase(Trim(mnuGSTR7ereturnArr(Index).Tag))
        ' The menu item is disabled while the return is processed, so a second click cannot start
        ' it again.
        mnuGSTR7ereturnArr(Index).Enabled = False
        mnuGSTRereturnArr_Click_Event("GSTR7", returnname, "", False)
        mnuGSTR7ereturnArr(Index).Enabled = True
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "mnuGSTR7ereturnArr_Click", False, True)
    End Sub
    ''' <summary>
    ''' Each of the three copies has the form "count|year label". A copy whose part after the last
    ''' "|" differs from the fixed label is discarded, and the largest count that remains is
    ''' returned as "count|label".
    ''' </summary>
    Sub GetDailyMsgCount(ByRef DailyMsgCount_appinfo As String)
        On Error GoTo err1
        Dim DailyMsgCount1 As String, DailyMsgCount2 As String
        Dim DailyMsgCount1_withyear As String, DailyMsgCount2_withyear As String, DailyMsgCount_withyear As String
        DailyMsgCount1 = ""
        DailyMsgCount2 = ""
        DailyMsgCount_withyear = ""
        ' After the split below, the *_withyear variables hold the count and DailyMsgCount1/2 hold
        ' the label.
        DailyMsgCount1_withyear = Trim(regQuery_A_Key(&H80000000, "od3bc", "DailyMsgCount", ""))
        DailyMsgCount2_withyear = Trim(regQuery_A_Key(&H80000001, "od3bc", "DailyMsgCount", ""))
        If DailyMsgCount_appinfo <> "" Then
            DailyMsgCount_withyear = Mid(DailyMsgCount_appinfo, InStrRev(DailyMsgCount_appinfo, "|") + 1)
            DailyMsgCount_appinfo = Mid(DailyMsgCount_appinfo, 1, InStrRev(DailyMsgCount_appinfo, "|") - 1)
        End If

        If DailyMsgCount_withyear <> "2024-2025" Then
            DailyMsgCount_appinfo = ""
            DailyMsgCount_withyear = ""
        End If

        If DailyMsgCount1_withyear <> "" Then
            DailyMsgCount1 = Mid(DailyMsgCount1_withyear, InStrRev(DailyMsgCount1_withyear, "|") + 1)
            DailyMsgCount1_withyear = Mid(DailyMsgCount1_withyear, 1, InStrRev(DailyMsgCount1_withyear, "|") - 1)
        End If
        If DailyMsgCount1 <> "2024-2025" Then
            DailyMsgCount1_withyear = ""
            DailyMsgCount1 = ""
        End If
        If DailyMsgCount2_withyear <> "" Then
            DailyMsgCount2 = Mid(DailyMsgCount2_withyear, InStrRev(DailyMsgCount2_withyear, "|") + 1)
            DailyMsgCount2_withyear = Mid(DailyMsgCount2_withyear, 1, InStrRev(DailyMsgCount2_withyear, "|") - 1)
        End If
        If DailyMsgCount2 <> "2024-2025" Then
            DailyMsgCount2_withyear = ""
            DailyMsgCount2 = ""
        End If

        ' Val of an empty string is 0. For example, an argument of "3|label", a first registry
        ' copy of "7|label" and a second of "5|other" give "7|label".
        If Val(DailyMsgCount_appinfo) < Val(DailyMsgCount1_withyear) Then
            DailyMsgCount_appinfo = DailyMsgCount1_withyear
        End If

        If Val(DailyMsgCount_appinfo) < Val(DailyMsgCount2_withyear) Then
            DailyMsgCount_appinfo = DailyMsgCount2_withyear
        End If

        DailyMsgCount_appinfo = DailyMsgCount_appinfo & "|" & "2024-2025"
        Exit Sub
err1:
        msglog(Err.Description & Space(10) & "GetDailyMsgCount", False, True)
    End Sub
    ''' <summary>
    ''' Writes the same "count|label" string under HKEY_CLASSES_ROOT and HKEY_CURRENT_USER, creating
    ''' each key first. These are the two copies GetDailyMsgCount reads back.
    ''' </summary>
    Sub saveDailyMsgCount(ByRef DailyMsgCountwithyear As String)
        On Error GoTo err1:

        CreateKey("HKEY_CLASSES_ROOT\" & "od3bc")
        SetStringValue("HKEY_CLASSES_ROOT\" & "od3bc", "DailyMsgCount", DailyMsgCountwithyear)

        CreateKey("HKEY_CURRENT_USER\" & "od3bc")
        SetStringValue("HKEY_CURRENT_USER\" & "od3bc", "DailyMsgCount", DailyMsgCountwithyear)
        Exit Sub
err1:
        msglog(Err.Description & Space(10) & "saveDailyMsgCount", False, True)
    End Sub

End Class
