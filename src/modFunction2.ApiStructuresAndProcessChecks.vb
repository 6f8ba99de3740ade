' Declares the native-layout structures used for Win32 calls (ICMP echo replies, Winsock startup
' data, workstation, terminal-services process, shell-execute, picture, palette and share
' information), plus two record types used for grid-to-Excel work. The procedures cover several
' tasks: building dropdown source lists on an Excel sheet, starting Excel through late-bound COM,
' and reducing a stack trace to a short call chain. Others check a running helper executable's
' window titles, build that helper's command line, and decide from a users file and the main DP
' grid whether more than one DP user exists. Every procedure logs failures through msglog instead
' of rethrowing, so callers see default return values on error.
Imports ADODB
Imports System.Security
Imports Microsoft.Win32
Imports Microsoft.Win32.RegistryKey
Imports System.IO
Imports System.Math
Imports System.Reflection
Imports System.Data.OleDb
Imports System.Security.Cryptography
Imports TelvaNix.modFunction2
Imports TelvaNix.modFunction3

Partial Module modFunction2


    ''' <summary>
    ''' Fields are marshalled in declaration order, so their order and sizes must not change; the
    ''' Options member embeds IP_OPTION_INFORMATION inline, and Data is marshalled inline as a fixed
    ''' block of 250 characters rather than as a pointer.
    ''' </summary>
    Public Structure ICMP_ECHO_REPLY ': To Decleare Public Variable
        Dim address As Integer
        Dim Status As Integer
        Dim RoundTripTime As Integer
        Dim DataSize As Integer
        Dim Reserved As Integer
        Dim ptrData As Integer
        Dim Options As IP_OPTION_INFORMATION
        <VBFixedString(250), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=250)> Public Data() As Char
    End Structure

    ''' <summary>
    ''' Four single-byte fields followed by an Integer, embedded by value inside ICMP_ECHO_REPLY, so
    ''' any change here also shifts the layout of that structure.
    ''' </summary>
    Public Structure IP_OPTION_INFORMATION ': To Decleare Public Variable
        Dim Ttl As Byte
        Dim Tos As Byte
        Dim Flags As Byte
        Dim OptionsSize As Byte
        Dim OptionsData As Integer
    End Structure

    ''' <summary>
    ''' The byte arrays start as Nothing like any array field in a VB structure, so Initialize must
    ''' be called before an instance is passed to native code.
    ''' </summary>
    Private Structure WSADATA
        Dim wVersion As Integer
        Dim wHighVersion As Integer
        <VBFixedArray(256)> Public szDescription() As Byte
        <VBFixedArray(128)> Public szSystemStatus() As Byte
        Dim iMaxSockets As Integer
        Dim iMaxUDPDG As Integer
        Dim lpVendorInfo As Integer
        Public Sub Initialize()
            ReDim szDescription(WS_VERSION_REQD - 1)
            ReDim szSystemStatus(128)
        End Sub
    End Structure

    Private Structure MungeLong
        Dim X As Integer
        Dim Dummy As Integer
    End Structure
    Private Structure MungeInt
        Dim XLo As Integer
        Dim XHi As Integer
        Dim Dummy As Integer
    End Structure

    Public Structure ExcelImport ': To Decleare Public Variable
        Dim InputCol As String
        Dim dtype As String
        Dim Locked As Boolean
        Dim Skip As Boolean
        Dim lst_items As String
        Dim SplProcess As Boolean
        Dim outputcol As String

    End Structure

    ''' <summary>
    ''' ExcelInstruction fills one entry per dropdown list it writes. col is the INTER sheet column
    ''' holding the list, and sourcename is the workbook name defined over those cells. AlertStyle
    ''' and ErrorMessage are set only when a list item contains a colon.
    ''' </summary>
    Private Structure listposition
        Dim col As Integer
        Dim sourcename As String
        Dim AlertStyle As Byte
        Dim ErrorMessage As String
    End Structure

    ''' <summary>
    ''' The name fields are declared as Integer pointers to wide strings, so they must be read
    ''' through a pointer-to-string conversion rather than used as text directly.
    ''' </summary>
    Private Structure WKSTA_INFO_101
        Dim wki101_platform_id As Integer
        Dim wki101_computername As Integer 'LPWSTR
        Dim wki101_langroup As Integer 'LPWSTR
        Dim wki101_ver_major As Integer
        Dim wki101_ver_minor As Integer
        Dim wki101_lanroot As Integer 'LPWSTR
    End Structure

    ''' <summary>
    ''' pProcessName and pUserSid are pointers held as Integer, not the name or SID themselves.
    ''' </summary>
    Private Structure WTS_PROCESS_INFO
        Dim SessionID As Integer
        Dim ProcessId As Integer
        Dim pProcessName As Integer
        Dim pUserSid As Integer
    End Structure

    ''' <summary>
    ''' As with the Win32 API, cbSize must be set to the structure's marshalled size before a call;
    ''' string members are marshalled as pointers by the default rules.
    ''' </summary>
    Private Structure SHELLEXECUTEINFO
        Dim cbSize As Integer
        Dim fMask As Integer
        Dim hwnd As Integer
        Dim lpVerb As String
        Dim lpFile As String
        Dim lpParameters As String
        Dim lpDirectory As String
        Dim nShow As Integer
        Dim hInstApp As Integer
        Dim lpIDList As Integer 'Absolute PIDL
        Dim lpClass As String
        Dim hkeyClass As Integer
        Dim dwHotKey As Integer
        Dim hIcon As Integer
        Dim hProcess As Integer
    End Structure

    Private Structure PicBmp
        Dim Size As Integer
        Dim Type As Integer
        Dim hBmp As Integer
        Dim hPal As Integer
        Dim Reserved As Integer
    End Structure
    Private Structure GUID
        Dim data1 As Integer
        Dim data2 As Integer
        Dim Data3 As Integer
        <VBFixedArray(7)> Public Data4() As Byte
        ''' <summary>
        ''' ReDim Data4(7) gives upper bound 7, i.e. the eight bytes the VBFixedArray attribute
        ''' declares.
        ''' </summary>
        Public Sub Initialize()
            ReDim Data4(7)
        End Sub
    End Structure

    Private Structure LOGPALETTE
        Dim palVersion As Integer
        Dim palNumEntries As Integer
        <VBFixedArray(255)> Public palPalEntry() As PALETTEENTRY
        Public Sub Initialize()
            ReDim palPalEntry(RC_PALETTE - 1)
        End Sub
    End Structure

    Private Structure PALETTEENTRY
        Dim peRed As Byte
        Dim peGreen As Byte
        Dim peBlue As Byte
        Dim peFlags As Byte
    End Structure

    ''' <summary>
    ''' Each string member is marshalled as a pointer to a Unicode string, matching level-2 share
    ''' information used by the NetShare functions.
    ''' </summary>
    Public Structure SHARE_INFO_2 ': To Decleare Public Variable
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPWStr)> Public netname As String
        Public ShareType As Integer
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPWStr)> Public remark As String
        Public permissions As Integer
        Public MaxUsers As Integer
        Public CurrentUsers As Integer
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPWStr)> Public path As String
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPWStr)> Public password As String
    End Structure
    ''' <summary>
    ''' Writes one dropdown list per eligible grid column onto the "INTER" sheet and defines a
    ''' workbook name over each list. LastListRow and c are ByRef so that consecutive calls keep
    ''' stacking lists downward and keep appending to oObj1.
    ''' </summary>
    Private Sub ExcelInstruction(ByRef msfg As AxwingridCAERPV1.Axwingrid, ByVal xlwb As Object, ByVal flg_id_based As Boolean, ByVal avoidcolumns As String, ByRef LastListRow As Integer,
    ByVal col_skp() As Boolean, ByRef lstsalaryitems As WinListBox, ByRef oObj1() As listposition, ByRef CurrListStart As Integer, ByRef CurrListEnd As Integer, ByVal FlexStartRow As Integer, ByVal XlSHnum As Integer,
    ByRef c As Integer)

        Dim lstcol, RowFrom, i, lngCtr As Integer
        Dim ok As Boolean
        Dim cellContent As String
        Dim Sheet1 As Object
        Dim Advice As String
        Dim Conditionmatched As Boolean
        Try
            Sheet1 = xlwb.Worksheets("INTER")
            lstcol = 1
            ' Column 28 of the start row holds markers that can switch a column's list off; column
            ' 10 is the text passed to ThisColHasControl.
            Advice = msfg.TextMatrix(FlexStartRow, 28)
            cellContent = msfg.TextMatrix(FlexStartRow, 10)
            For lngCtr = 1 To msfg.Cols - 1
                ' Zero-width columns are ignored entirely and do not advance lstcol; every other
                ' visible, non-skipped column advances lstcol even when it gets no list.
                If msfg.ColWidth(lngCtr) > 0 Then
                    ok = True
                    If flg_id_based Then
                        If col_skp(lngCtr) Then
                            ok = False
                        End If
                    Else
                        If Trim(avoidcolumns) <> "" Then
                            ' Wrapping both sides in commas makes the match exact: with
                            ' avoidcolumns "3,12", column 2 searches ",2," in ",3,12," and is
                            ' kept, while column 12 finds ",12," and is skipped.
                            If InStr(1, "," & avoidcolumns & ",", "," & lngCtr & ",") > 0 Then
                                ok = False
                            End If
                        End If
                    End If
                    If ok Then
                        ' colsel is module-level state, so other procedures can see the column
                        ' currently being processed.
                        colsel = lngCtr
                        RowFrom = LastListRow + 1
                        Conditionmatched = True
                        ' The "^" terminator keeps marker "ßLß1^" from also matching column 11,
                        ' whose marker is "ßLß11^".
                        If InStr(1, Advice, "ßLß" & lngCtr & "^") > 0 Then
                            Conditionmatched = False
                        End If
                        If ThisColHasControl(cellContent, "P", lngCtr, "", False) And Conditionmatched Then
                            ' Grows oObj1 so index c exists, keeping entries already written for
                            ' earlier lists.
                            ReDim Preserve oObj1(c)
                            Call selectfromlist(msfg, "", lstsalaryitems, rssublist, FlexStartRow, lngCtr, False, False, False, False)
                            oObj1(c).col = lstcol
                            CurrListStart = RowFrom
                            ' Writes the items lstsalaryitems holds after selectfromlist down
                            ' column lstcol; -4131 is Excel's left-alignment constant.
                            For i = 0 To lstsalaryitems.Items.Count - 1
                                Sheet1.Cells(RowFrom, lstcol).value = Trim(lstsalaryitems.Items(i))
                                Sheet1.Cells(RowFrom, lstcol).HorizontalAlignment = -4131
                                If InStr(1, lstsalaryitems.Items(i), ":") > 0 Then
                                    ' Only the first colon-containing item sets the alert; later
                                    ' ones leave it as already set.
                                    If oObj1(c).AlertStyle = 0 Then
                                        oObj1(c).AlertStyle = 2
                                        oObj1(c).ErrorMessage = "Entered value is not found in the list!"
                                    End If
                                End If
                                RowFrom = RowFrom + 1
                            Next i
                            ' Example: LastListRow 0 and three items fill rows 1-3, so CurrListEnd
                            ' is 3 and RowFrom ends at 4. The name then refers to
                            ' "=INTER!R1C1:R3C1" for lstcol 1. With zero items CurrListEnd is one
                            ' row above CurrListStart.
                            CurrListEnd = RowFrom - 1
                            xlwb.Names.add(Name:="Sheet_" & XlSHnum & "_ListCol_" & lstcol, RefersToR1C1:="=" & Sheet1.Name & "!R" & CurrListStart & "C" & lstcol & ":R" & CurrListEnd & "C" & lstcol)

                            oObj1(c).sourcename = "Sheet_" & XlSHnum & "_ListCol_" & lstcol
                            c = c + 1
                            ' LastListRow becomes one past the last written row, so the next list
                            ' starts at LastListRow + 1 and leaves a blank row between lists (4
                            ' here, next list from row 5).
                            If RowFrom > LastListRow Then LastListRow = RowFrom
                        End If
                        lstcol = lstcol + 1
                    End If
                End If
            Next lngCtr
            Exit Sub


        Catch ex As Exception
            Dim msg As String
            msg = Err.Description & Space(10) & "ExcelInstruction"
            msglog(msg, False, True)
        Finally
            ' Runs on every path, including Exit Sub and the logged exception, releasing the
            ' reference to the worksheet.
            Sheet1 = Nothing
        End Try
    End Sub

    Public Sub CreateExcelappObject(ByRef xlapp As Object)
        Try
            ' Late-bound COM creation by ProgID; if it throws, xlapp is left unchanged and the
            ' dictionary flag below is not set.
            xlapp = CreateObject("Excel.application")
            globvar_Dicnry.Item("Err_ExportGridDesign_new") = "NO"
        Catch ex As Exception
            Dim msg As String
            ' Adds the call chain from Get_Procedure_Fromstacktrace so the log shows where the
            ' failure was reached from.
            msg = Err.Description & " ," & Get_Procedure_Fromstacktrace(Environment.StackTrace) & Space(10) & "CreateExcelappObject"
            msglog(msg, False, True)
        End Try
    End Sub
    Public Function Get_Procedure_Fromstacktrace(ByVal stacktrace As String) As String
        Dim strProcedure As String
        strProcedure = ""
        Try
            Dim strOutPut, arr() As String
            Dim i, cntMatch As Integer
            Dim procedureNm As String
            strOutPut = ""
            If stacktrace <> "" Then
                ' The output keeps the text after "TelvaNix." up to "(" for each frame. Every entry
                ' is preceded by a comma, e.g. ",modFunction2.Foo,frmMain.Bar".
                arr = Split(stacktrace, " at ", , vbTextCompare)
                For i = LBound(arr) To UBound(arr)
                    ' InStr locates the first occurrence of the namespace prefix, and the text
                    ' after it up to the first "(" is kept as the frame name.
                    If InStr(1, arr(i), "TelvaNix.") <> 0 Then
                        procedureNm = Mid(Trim(arr(i)), InStr(1, Trim(arr(i)), "TelvaNix.") + Len("TelvaNix."))
                        ' If a matching frame has no "(", the Mid length becomes -1 and throws;
                        ' the catch then logs it and the function returns "" because strProcedure
                        ' is assigned only after the loop.
                        procedureNm = Mid(procedureNm, 1, InStr(1, procedureNm, "(") - 1)
                        strOutPut = strOutPut + "," + procedureNm
                        ' cntMatch is tested before it is incremented, so the 11th matching frame
                        ' is appended with cntMatch 10 and the loop stops: at most 11 names.
                        If cntMatch = 10 Then Exit For
                        cntMatch = cntMatch + 1
                    End If
                Next
            End If
            strProcedure = strOutPut
        Catch ex As Exception
            Dim msg As String
            msg = Err.Description & Space(10) & "Get_Procedure_Fromstacktrace"
            msglog(msg, False, True)

        End Try
        Return strProcedure
    End Function
    Public Function Getdotnetversion() As String
        Dim dnversion As String
        Try
            dnversion = GetDotnetFrameworkVersion(False)
            If Trim(dnversion) <> "" Then
                ' A leading comma is dropped together with the character after it, then everything
                ' from the first "-" on is cut and spaces removed. Example: ", 4.8 - Full" becomes
                ' "4.8 - Full", then "4.8 ", then "4.8".
                If Mid(dnversion, 1, 1) = "," Then
                    dnversion = Mid(dnversion, 3)
                End If
                If InStr(1, Trim(dnversion), "-", vbTextCompare) > 0 Then
                    dnversion = Mid(dnversion, 1, InStr(1, Trim(dnversion), "-", vbTextCompare) - 1)
                End If
                dnversion = Replace(dnversion, " ", "")
            End If
            ' Assigned only on success; after an exception the function returns Nothing.
            Getdotnetversion = dnversion
        Catch xe As Exception
            Dim msg As String
            msg = Err.Description & Space(10) & "Getdotnetversion"
            msglog(msg, False, True)
        End Try

    End Function
    Public Function IsDmExeRunning(ByVal Blockcmdline As String) As Boolean
        Dim dmexepath, DirDmexe, arrchildwindowtitle() As String
        Dim oFS As Scripting.FileSystemObject
        Dim i, j As Integer
        Dim Blok_dmexe As Boolean
        Dim msfgtemp As AxwingridCAERPV1.Axwingrid
        Try
            Blok_dmexe = False
            dmexepath = ""
            DirDmexe = ""
            arrchildwindowtitle = Nothing
            oFS = New Scripting.FileSystemObject
            dmexepath = GetDmExepath(True, True, False, True)
            ' Without a configured executable path nothing can be blocked, so the function returns
            ' its default False.
            If Trim(dmexepath) = "" Then
                oFS = Nothing
                msfgtemp = Nothing
                arrchildwindowtitle = Nothing
                Exit Function
            End If

            DirDmexe = oFS.GetParentFolderName(dmexepath)

            ' Blockcmdline holds window titles separated by "%win%"; each non-empty piece is a
            ' title that blocks.
            arrchildwindowtitle = Split(Blockcmdline, "%win%", , vbBinaryCompare)

            ' The WMI scan below runs only when IsExeRunning reports the executable running from
            ' the same folder as the configured path.
            If IsExeRunning("Welrezo Data Manager.exe", DirDmexe, 0, 0, True, False) Then
                If Not addGridControl(frmmain, "msfgtemp") Then GoTo ExitIsDmExeRunning
                msfgtemp = frmmain.Controls("msfgtemp")
                ' Eight columns are needed because column 2 (matched against the path) and column
                ' 7 (matched against titles) are read from each row.
                msfgtemp.Cols = 8
                If Get_Exe_pathWMI("Welrezo Data Manager.exe", ".exe", msfgtemp, True, True) Then

                    If msfgtemp.Rows > 0 Then
                        For i = 0 To msfgtemp.Rows - 1
                            If InStr(Trim(msfgtemp.TextMatrix(i, 2)), dmexepath, vbTextCompare) > 0 Then
                                'Second check the current running process contains the title of child window intended then stop windows system opening that child window

                                For j = LBound(arrchildwindowtitle) To UBound(arrchildwindowtitle)
                                    ' Empty pieces must be skipped: InStr with an empty search
                                    ' string returns a positive position, which would block on
                                    ' every process.
                                    If Trim(arrchildwindowtitle(j)) <> "" Then
                                        If InStr(Trim(msfgtemp.TextMatrix(i, 7)), arrchildwindowtitle(j), vbTextCompare) > 0 Then
                                            Blok_dmexe = True
                                            oFS = Nothing
                                            msfgtemp = Nothing
                                            arrchildwindowtitle = Nothing
                                            ' The jump stays inside the same Try block, skipping
                                            ' the cleanup already done just above and returning
                                            ' True.
                                            GoTo ExitIsDmExeRunning
                                        End If
                                    End If
                                Next
                            End If
                        Next
                    End If
                End If
            End If

            oFS = Nothing
            msfgtemp = Nothing
            arrchildwindowtitle = Nothing
ExitIsDmExeRunning:
            IsDmExeRunning = Blok_dmexe

        Catch xe As Exception
            Dim msg As String
            msg = Err.Description & Space(10) & "IsDmExeRunning"
            msglog(msg, False, True)
        End Try
    End Function
    Public Function get_eprocedding_dmexe_cmdline(ByVal Dmexepath As String) As String
        Dim retstr As String
        retstr = ""
        Dim ret As String
        Try

            ' Each value is paired with its key through ChromeCmdlineformat and appended in this
            ' fixed order; retstr is set only on the last step, so any failure returns "".
            ret = ChromeCmdlineformat(AssYear, "AY", "")
            ret = ret & ChromeCmdlineformat("API", "AUTOMATION_METHOD", "")
            ret = ret & ChromeCmdlineformat(Dmexepath, "EPROCEEDING_DMEXE", "")
            ret = ret & ChromeCmdlineformat(CAERP_Version_to_Cmdline(""), "CAERPVERSION", "")
            ret = ret & ChromeCmdlineformat(data_folder_path + "\E-pro", "EPROCEEDING_FOLDER", "")
            ret = ret & ChromeCmdlineformat(frmmain.Label1(13).Text, "CUSTSL_NO", "")
            retstr = ret & ChromeCmdlineformat(GetNetworkPath(curdir1) + "\telvanix.exe", "WINTAXEXEPATH", "")
        Catch xe As Exception
            Dim msg As String
            msg = Err.Description & Space(10) & "get_eprocedding_dmexe_cmdline"
            msglog(msg, False, True)

        End Try
        Return retstr
    End Function
    Public Function morethan1DPuserExists(ByVal sDatapath As String) As Boolean
        On Error GoTo ErrHandler

        Dim i, intFile, noofrws As Integer
        Dim arr(10), dparrow(7) As String
        Dim ofso As Scripting.FileSystemObject
        ofso = New Scripting.FileSystemObject
        ' A missing users file returns the default False without consulting the DP grid.
        If Not ofso.FileExists(sDatapath & "\OtherData\DPUsers.txt") Then
            ofso = Nothing
            Exit Function
        End If
        ofso = Nothing
        intFile = FreeFile()

        FileOpen(intFile, sDatapath & "\OtherData\DPUsers.txt", OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)

        ' FF mirrors the open file number so ErrHandler can close it; it is reset to 0 after each
        ' close so the handler never closes twice.
        Dim FF As Integer = intFile
        Do Until EOF(intFile)
            ' Each FileGet fills the 11-element array with the next record from the binary file.
            FileGet(intFile, arr)
            ' A record counts when element 0 is non-blank and element 1 or 2 is non-blank; UCase
            ' does not affect this emptiness test. The second counted record returns True at once.
            If UCase(Trim(arr(0))) <> "" And (UCase(Trim(arr(1))) <> "" Or UCase(Trim(arr(2))) <> "") Then
                noofrws = noofrws + 1
                If noofrws > 1 Then
                    morethan1DPuserExists = True
                    FileClose(intFile)
                    FF = 0
                    Exit Function
                End If
            End If

        Loop
        FileClose(intFile)
        FF = 0
        noofrws = 0
        ' Only reached with fewer than two counted records. The first "DP" row whose column 7
        ' passes WhetherCurrAppPathInDPList decides the result: True when that column contains
        ' ">>", otherwise False.
        For i = 0 To MDIItax.MSFG_DPList.Rows - 1
            If MDIItax.MSFG_DPList.TextMatrix(i, 0) = "DP" Then
                If WhetherCurrAppPathInDPList(MDIItax.MSFG_DPList.TextMatrix(i, 7)) Then
                    If InStr(1, MDIItax.MSFG_DPList.TextMatrix(i, 7), ">>") > 0 Then
                        Return True
                    Else
                        Return False
                    End If
                End If
            End If
        Next i

        Array.Clear(dparrow, 0, dparrow.Length)
        Array.Clear(arr, 0, arr.Length)
        ' No matching DP row leaves the default False.
        Exit Function

ErrHandler:
        ' Reached through On Error from any failing step; the result stays at its default False
        ' unless it was set earlier.
        If FF <> 0 Then
            FileClose(FF)
        End If
        Dim msg As String
        msg = Err.Description & Space(10) & "morethan1DPuserExists"
        msglog(msg, False, True)

    End Function
End Module
