' Collects facts about the machine: its LAN workgroup name, the newest .NET Framework level found
' in the registry, whether the process runs under WOW64, and the terminal server session id. It
' also captures the primary screen to a bitmap and wires an Excel combo box to a generated list of
' numbers. Every registry read goes through RegGetValue2, which GetDotnetFrameworkVersion calls
' repeatedly. Each routine traps errors with On Error, logs them through msglog with its own name,
' and returns the value built so far or the type's default.
Imports ADODB
Imports Scripting
Imports System.Data.SqlClient
Imports System.Math
Imports System.Runtime.InteropServices
Imports System.Reflection.Assembly
Imports TelvaNix.modfrmUpdateRoutines

Partial Module modFunction2

    Public Function GetWorkgroup() As String
        On Error GoTo ErrHand
        Dim bBuf() As Byte
        Dim lRes As Integer, lBufPtr As Integer
        Dim udtInfo As WKSTA_INFO_101
        Dim sName As String
        Dim i As Integer
        Dim sReturn As String
        Dim FSO As Scripting.FileSystemObject
        Dim TraceFileName As String
        sReturn = ""
        ' The workgroup name is copied here as UTF-16, so each character takes two bytes of this
        ' 513-byte buffer.
        ReDim bBuf(512)
        sName = ""
        FSO = New Scripting.FileSystemObjectClass
        TraceFileName = curdir1 & "\WorkGroupError.txt"
        ' The trace file exists only if an earlier call stopped between creating and deleting it,
        ' and then the native read is skipped and "" is returned.
        If (FSO.FileExists(TraceFileName)) Then
            FSO = Nothing
            Return (sReturn)
        End If
        ' Level 101 fills a WKSTA_INFO_101 structure in a buffer the API allocates; lBufPtr must
        ' later be released with NetApiBufferFree.
        lRes = NetWkstaGetInfo(0, 101, lBufPtr)
        If lRes <> 0 Then
            FSO = Nothing
            Return (sReturn)
        End If
        ' The marker file brackets the raw memory copy below, so it outlives the call only when
        ' the process dies during the copy.
        FSO.CreateTextFile(TraceFileName, Not False).Close()
        RtlMoveMemory(udtInfo, lBufPtr, Len(udtInfo))
        DeleteFileNew(TraceFileName, "GetWorkgroup", "")
        ' wki101_langroup holds a pointer, and lstrcpyW copies the wide string it points to into
        ' bBuf.
        lstrcpyW(bBuf(0), udtInfo.wki101_langroup)
        i = 0
        ' Only the low byte of each two-byte unit is read, and the loop ends at the first zero low
        ' byte. For example, bytes 87,0,79,0,0,0 give "WO".
        Do While bBuf(i) <> 0
            sName = sName & Chr(bBuf(i))
            i = i + 2
        Loop
        lRes = NetApiBufferFree(lBufPtr)
        sReturn = sName
        FSO = Nothing
        Return (sReturn)
ErrHand:
        ' The error path frees the API buffer when one was allocated, so it is not leaked.
        If lBufPtr <> 0 Then NetApiBufferFree(lBufPtr)
        msglog(Err.Description & Space(10) & "GetWorkgroup", False, True)
        Return (sReturn)
    End Function
    Private Sub FillAmtColsComboListInXl(ByRef mysheet As Object, ByVal sheet_id As Integer, ByVal sListLinkedCell As String, ByVal sPrevAmtColsCountCell As String)
        On Error GoTo ErrHand
        Dim sName As String
        Dim i As Integer
        Dim amtColsCount As Integer
        Dim BsplSheet As Object

        ' Only sheet_id 1 builds the list source on the INTER sheet; any other id reuses the
        ' workbook name made by an earlier call with 1.
        If sheet_id = 1 Then   ' balsheet
            BsplSheet = mysheet.Parent.Worksheets("INTER")

            ' The list starts six rows past the used row count. For example, a result of 449 gives
            ' 455, so the values 1 to 10 go into A456:A465.
            amtColsCount = get_TextUsedRangeRowCol(BsplSheet, False, False, True, False) + 6

            For i = 1 To 10
                BsplSheet.Cells(amtColsCount + i, 1).value = i
            Next
            ' The name is added to the workbook (the sheet's Parent), so combo boxes on other
            ' sheets can use it as their list.
            mysheet.Parent.Names.add(Name:="BSPL_AmtColsList", RefersToR1C1:="=" & BsplSheet.Name & "!R" & amtColsCount + 1 & "C1:R" & amtColsCount + 10 & "C1")       '   ='BSPL-INTER'!R455C1:R464C1

            sName = "BSCount"
        Else   ' Pandlsheet
            sName = "PLCount"
        End If

        ' Selecting the shape makes Application.Selection the combo box, whose list source and
        ' linked cell are then set.
        mysheet.Shapes(sName).Select()
        With mysheet.Application.Selection
            .ListFillRange = "=BSPL_AmtColsList"
            .LinkedCell = sListLinkedCell
        End With
        ' These two cells are unlocked so they stay editable when the sheet is protected.
        mysheet.Range(sListLinkedCell).Locked = False
        mysheet.Range(sPrevAmtColsCountCell).Locked = False

        BsplSheet = Nothing
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "FillAmtColsComboListInXl", False, True)
    End Sub

    ''' <summary>
    ''' Checks framework keys from newest to oldest and returns at the first match, so results keep
    ''' a leading ", ". TrustDotNetExePath is set True only for 3.0 and 2.0 results and is otherwise
    ''' left as passed in.
    ''' </summary>
    Public Function GetDotnetFrameworkVersion(ByRef TrustDotNetExePath As Boolean) As String
        Dim strVersion As String = ""
        On Error GoTo ErrHand
        Dim value As String
        Dim v45, InstallStatus As Integer
        Dim rsv45Installpath As String

        InstallStatus = Val(RegGetValue2(HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\NET Framework Setup\NDP\v4\Full", "Install"))
        If (InstallStatus = 1) Then
            v45 = Val(RegGetValue2(HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\NET Framework Setup\NDP\v4\Full", "Release"))
            ' A Release value of 378389 or more is reported as 4.5; a lower value is reported as
            ' 4.
            If (v45 >= 378389) Then
                Return (strVersion & ", 4.5 - Full")
            Else
                Return (strVersion & ", 4 - Full")
            End If
        End If

        ' The reduced version number is appended as is. For example, Reduced_Version 1 gives ", 4
        ' - Reduced1", but only when the Client InstallPath is non-blank.
        InstallStatus = Val(RegGetValue2(HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\NET Framework Setup\NDP\v4\Full", "Reduced_Version"))
        If (InstallStatus > 0) Then
            rsv45Installpath = RegGetValue2(HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\NET Framework Setup\NDP\v4\Client", "InstallPath")
            If (Trim(rsv45Installpath) <> "") Then Return (strVersion & ", 4 - Reduced" & InstallStatus)
        End If

        InstallStatus = Val(RegGetValue2(HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\NET Framework Setup\NDP\v4\Client", "Install"))
        If (InstallStatus = 1) Then
            v45 = Val(RegGetValue2(HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\NET Framework Setup\NDP\v4\Client", "Release"))
            If (v45 >= 378389) Then
                Return (strVersion & ", 4.5 - client")
            Else
                Return (strVersion & ", 4 - client")
            End If
        End If

        InstallStatus = Val(RegGetValue2(HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\NET Framework Setup\NDP\v3.5", "Install"))
        If (InstallStatus = 1) Then
            strVersion = strVersion & ", 3.5"
            InstallStatus = Val(RegGetValue2(HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\NET Framework Setup\NDP\v3.5", "SP"))
            If (InstallStatus = 1) Then
                Return (strVersion & " - Service Pack 1")
            ElseIf (InstallStatus = 0) Then
                Return (strVersion & " - Original Release")
            Else
                ' Any SP value other than 0 or 1 returns just ", 3.5".
                Return (strVersion)
            End If
        End If

        value = RegGetValue2(HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\NET Framework Setup\NDP\v3.0", "SP")
        ' Having an SP value at all identifies 3.0. SP 0 is reported without reading Install, and
        ' SP 1 or 2 is named only when Install is 1.
        If (value <> "") Then
            If (Val(value) = 0) Then
                strVersion = strVersion & ", 3.0 - Original Release"
            Else
                InstallStatus = Val(RegGetValue2(HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\NET Framework Setup\NDP\v3.0", "Install"))
                strVersion = strVersion & ", 3.0"
                If (InstallStatus = 1) Then
                    If (Val(value) = 1) Then
                        strVersion = strVersion & " - Service Pack 1"
                    ElseIf (Val(value) = 2) Then
                        strVersion = strVersion & " - Service Pack 2"
                    End If
                End If
            End If
            TrustDotNetExePath = True
            Return (strVersion)
        End If

        ' Without an SP value, a successful setup flag is the last test for 3.0.
        InstallStatus = Val(RegGetValue2(HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\NET Framework Setup\NDP\v3.0\Setup", "InstallSuccess"))
        If (InstallStatus = 1) Then
            strVersion = strVersion & ", 3.0 - Original Release"
            TrustDotNetExePath = True
            Return (strVersion)
        End If

        InstallStatus = Val(RegGetValue2(HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\NET Framework Setup\NDP\v2.0.50727", "Install"))
        If (InstallStatus = 1) Then
            strVersion = strVersion & ", 2.0"
            InstallStatus = Val(RegGetValue2(HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\NET Framework Setup\NDP\v2.0.50727", "SP"))
            If (InstallStatus = 1) Then
                strVersion = strVersion & " - Service Pack 1"
            ElseIf (InstallStatus = 2) Then
                strVersion = strVersion & " - Service Pack 2"
            ElseIf (InstallStatus = 0) Then
                strVersion = strVersion & " - Original Release"
            End If
            TrustDotNetExePath = True
            Return (strVersion)
        End If

        ' Each earlier match has already returned, so this point is reached with an empty
        ' strVersion, and the result is "Not installed".
        strVersion = Trim(strVersion)
        If (strVersion = "") Then
            Return ("Not installed")
        Else
            If (Mid(strVersion, 1, 1) = ",") Then
                Return (Mid(strVersion, 2))
            Else
                Return (strVersion)
            End If
        End If
ErrHand:
        msglog(Err.Description & Space(10) & "GetDotnetFrameworkVersion", False, True)
        ' On error, whatever text was built so far is returned, usually "".
        Return (strVersion)
    End Function
    ''' <summary>
    ''' Returns "" when the root key is outside the predefined range, the subkey cannot be opened,
    ''' or the value cannot be read.
    ''' </summary>
    Public Function RegGetValue2(ByRef MainKey As Integer, ByRef SubKey As String, ByRef value As String) As String
        Dim lResult As Integer
        Dim hSubKey As Integer
        Dim lBuffer As Integer
        Dim lBufferSize As Integer
        Dim sBuffer As String
        Dim y2 As Integer

        RegGetValue2 = ""
        On Error GoTo ErrHand

        ' &H80000000 through &H80000006 are the predefined HKEY root handles; any other MainKey is
        ' rejected without calling the API.
        If MainKey >= &H80000000 And MainKey <= &H80000006 Then
            lResult = RegOpenKeyExA(MainKey, SubKey, 0, KEY_READ, hSubKey)
            If lResult = 0 Then
                ' On return, lBufferSize holds the bytes written, including the terminating null,
                ' which Left drops by taking one character less.
                lBufferSize = 255
                sBuffer = Space(lBufferSize)
                lResult = RegQueryValueExA(hSubKey, value, 0, lBuffer, sBuffer, lBufferSize)
                If lResult = 0 Then
                    ' Type 4 is REG_DWORD, so the value is read again into an Integer and returned
                    ' as decimal text; for example, DWORD 1 gives "1".
                    If lBuffer = 4 Then ' STS 0803906
                        lResult = RegQueryValueEx1(hSubKey, value, 0, lBuffer, y2, 4)
                        If lResult = 0 Then RegGetValue2 = CStr(y2)
                    Else
                        RegGetValue2 = Left(sBuffer, lBufferSize - 1)
                    End If
                Else
                    RegGetValue2 = ""
                End If
                ' The handle is closed only on the path where the key was opened.
                lResult = RegCloseKey(hSubKey)
            End If
        End If
        Exit Function
ErrHand:
        msglog(Err.Description & Space(10) & "RegGetValue2", False, True)
    End Function

    Public Function Is64bit() As Boolean
        On Error GoTo ErrHand
        Dim WOW64AVAIL As Integer
        Dim ret As Integer
        ret = 0
        ' IsWow64Process is looked up first because older kernel32 builds lack it; if it is
        ' absent, the result stays False.
        WOW64AVAIL = GetProcAddress(GetModuleHandle("kernel32"), "IsWow64Process")
        If WOW64AVAIL > 0 Then
            IsWow64Process(GetCurrentProcess(), ret)
        End If
        ' The result is True only for a 32-bit process on 64-bit Windows, since a native 64-bit
        ' process does not report WOW64.
        Is64bit = (ret <> 0)
        Exit Function
ErrHand:
        msglog(Err.Description & Space(10) & "Is64bit", False, True)
    End Function
    Public Function TerminalServerSessionId(Optional ByVal CheckForProcessID As Integer = 0) As String
        On Error GoTo ErrHand
        ' All the work is delegated to CommonObj; on error the function logs and returns Nothing.
        Return (CommonObj.TerminalServerSessionId_fromdotnet(CheckForProcessID))
ErrHand:
        msglog(Err.Description & Space(10) & "ErrNotTerminalServer", False, True)
    End Function

#Region "CaptureScreen"
    Public Function CaptureScreen() As Image
        On Error GoTo ErrHand
        Dim k As Integer
        k = GetDesktopWindow()

        ' The capture is done by CaptureWindow called without a form, which grabs the whole
        ' primary screen.
        Return (CaptureWindow())
ErrHand:
        msglog(Err.Description & Space(10) & "CaptureScreen", False, True)
    End Function

    ''' <summary>
    ''' With a form, the bitmap takes the form's size, but pixels are still copied from the primary
    ''' screen's origin. The image therefore shows the top-left area of the screen at that size.
    ''' </summary>
    Public Function CaptureWindow(Optional ByVal frm As Form = Nothing) As Image
        On Error GoTo ErrHand
        If frm Is Nothing Then
            Dim screengrab As New System.Drawing.Bitmap(Screen.PrimaryScreen.Bounds.Width, Screen.PrimaryScreen.Bounds.Height, System.Drawing.Imaging.PixelFormat.Format32bppArgb)
            Dim memoryImage As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(screengrab)

            memoryImage.CopyFromScreen(Screen.PrimaryScreen.Bounds.X, Screen.PrimaryScreen.Bounds.Y, 0, 0, Screen.PrimaryScreen.Bounds.Size, System.Drawing.CopyPixelOperation.SourceCopy)
            ' Only the Graphics object is disposed here; the returned bitmap belongs to the
            ' caller.
            memoryImage.Dispose()
            Return (screengrab)
        Else
            Dim screengrab As New System.Drawing.Bitmap(frm.Width, frm.Height, System.Drawing.Imaging.PixelFormat.Format32bppArgb)
            Dim memoryImage As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(screengrab)
            memoryImage.CopyFromScreen(Screen.PrimaryScreen.Bounds.X, Screen.PrimaryScreen.Bounds.Y, 0, 0, Screen.PrimaryScreen.Bounds.Size, System.Drawing.CopyPixelOperation.SourceCopy)
            memoryImage.Dispose()
            Return (screengrab)
        End If
ErrHand:
        msglog(Err.Description & Space(10) & "CaptureWindow", False, True)
    End Function

#End Region

End Module
