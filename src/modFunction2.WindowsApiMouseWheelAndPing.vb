' Sets up mouse wheel handling for a form and tests whether a host answers a ping, and holds the
' Win32 declarations and shared flags used by the rest of the module. Setup_MsWheel picks one of
' two wheel sources. When the system reports wheel support, it subscribes the form's hook object
' to a fixed message. Otherwise it looks for a separate wheel helper window and subscribes to that
' helper's registered message. Both paths leave the lines-per-notch figure in WHEEL_SCROLL_LINES.
' InBounds turns a packed pointer position into x and y and tests it against a control's rectangle
' on its form, and ping sends one ICMP echo through icmp.dll.
Imports Microsoft.VisualBasic.Compatibility.VB6

Partial Module modFunction2
    Public avoid_processformula_xlimport As String
    Public Declare Function FindWindow Lib "user32" Alias "FindWindowA" (ByVal lpClassName As String, ByVal lpWindowName As String) As Integer
    Public Declare Function RegisterWindowMessage Lib "user32" Alias "RegisterWindowMessageA" (ByVal lpString As String) As Integer
    Public Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal wp As Short, ByVal lp As Integer) As Integer
    Public Declare Function SendMessageAsString Lib "user32" Alias "SendMessageA" (ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal wp As Short, ByVal lp As String) As Integer
    Public Declare Function GetSystemMetrics Lib "user32" (ByVal nIndex As Integer) As Integer
    Public Declare Function SystemParametersInfo Lib "user32" Alias "SystemParametersInfoA" (ByVal uAction As Integer, ByVal uParam As Integer, ByRef lpvParam As Integer, ByVal fuWinIni As Integer) As Integer
    ''' <summary>
    ''' Lines to scroll per wheel notch, shared with callers. Setup_MsWheel writes it on both
    ''' branches and raises any value below 1 to 3, so after a normal return it is at least 1.
    ''' </summary>
    Public WHEEL_SCROLL_LINES As Integer
    Public efillingSave As Byte
    Public Const WINSOCK_ERROR As String = "Windows Sockets not responding correctly."
    ''' <summary>
    ''' As a 32-bit Integer this literal is -1, the value inet_addr returns for an address it cannot
    ''' parse; ping tests against the literal -1 rather than this constant.
    ''' </summary>
    Public Const INADDR_NONE As Integer = &HFFFFFFFF
    Public Const WSA_SUCCESS As Integer = 0
    ''' <summary>
    ''' The low byte holds the major version and the high byte the minor, so this asks WSAStartup
    ''' for Windows Sockets 1.1.
    ''' </summary>
    Public Const WS_VERSION_REQD As Integer = &H101
    Private Const ERROR_SUCCESS1 As Integer = 0&
    Private Const REG_DWORD1 As Integer = 4
    Private Const HKEY_LOCAL_MACHINE As Integer = &H80000002
    Private Const KEY_QUERY_VALUE As Integer = &H1
    Private Const KEY_ENUMERATE_SUB_KEYS As Integer = &H8
    Private Const KEY_NOTIFY As Integer = &H10
    Private Const READ_CONTROL As Integer = &H20000
    Private Const STANDARD_RIGHTS_READ As Integer = READ_CONTROL
    ''' <summary>
    ''' ORs READ_CONTROL with the query, enumerate and notify bits, then clears any bits set in
    ''' SYNCHRONIZE.
    ''' </summary>
    Private Const KEY_READ As Integer = ((STANDARD_RIGHTS_READ Or KEY_QUERY_VALUE Or KEY_ENUMERATE_SUB_KEYS Or KEY_NOTIFY) And (Not SYNCHRONIZE))
    Public Const FLAG_ICC_FORCE_CONNECTION As Integer = &H1
    Public DatabaseType As Byte
    Public flgExcelImport As Byte
    Private Const RASTERCAPS As Integer = 38
    Private Const RC_PALETTE As Integer = &H100
    Private Const SIZEPALETTE As Integer = 104
    ''' <summary>
    ''' In Visual Basic .NET the As clause applies to every name in the list, so both variables are
    ''' Strings.
    ''' </summary>
    Public frmblankforms_closedfor, frmExcelImport_closedfor As String
    Public b3CDOpenForVersionConv As Byte

    Public Sub Setup_MsWheel(ByRef Target As Object, Optional ByRef LOADING As Object = Nothing)
        On Error GoTo PROC_ERR

        Dim hwndMsWheel As Integer
        Dim hWheelMsg As Integer
        Dim hMouseZoomMsg As Integer
        Dim hScrollLinesMsg As Integer
        Dim wWheelSupport As Integer
        Dim wScrollLines As Integer
        Dim rc As Integer, scrollLines As Integer

        ' A nonzero metric takes the built-in path. A zero result falls through to the search for
        ' the separate helper window.
        If GetSystemMetrics(75) Then
            ' if the user is running win98 or win2000, you can figure out if
            ' you have a wheel mouse by checking for the WM_MOUSEWHEEL message
            ' by calling the GetSystemMetrics function. Since the message is a
            ' fixed value, you don't need to be directly subclassing the window.
            ' If the user is running a previous version of windows, then you
            ' will need to emulate the windows functionality.
            If Not IsNothing(LOADING) Then
                ' The hook must know the window handle before any message is enabled, so HwndHook
                ' is set first.
                Target.Msghook1.HwndHook = Target.Handle.ToInt32
                If LOADING = 0 Then
                    Target.Msghook1.message(&H1A) = True ' set to get by WM_SETTINGCHANGE
                End If
                Target.Msghook1.message(&H20A) = True ' set to intercept the MOUSEWHEEL message
            End If
            ' The constant's value is passed as the action and scrollLines receives the result
            ' through the ByRef argument; rc is not checked, so a failed call leaves scrollLines
            ' at 0, which the check at the end turns into 3.
            rc = SystemParametersInfo(SIZEPALETTE, 0, scrollLines, 0)
            WHEEL_SCROLL_LINES = scrollLines
        Else
            ' see if the user is running the special microsoft software that
            ' provides the mouse wheel support.  if it's not installed you can
            ' still run but you will get no support for the wheel.
            hwndMsWheel = FindWindow("MouseZ", "Magellan MSWHEEL")

            ' if it is running, get some required ids to set up subclassing.
            hWheelMsg = RegisterWindowMessage("MSWHEEL_ROLLMSG")
            ' Registering a name returns the same ID that any other process registering that name
            ' gets. That shared ID is what lets this code talk to the helper window.
            hMouseZoomMsg = RegisterWindowMessage("MSH_WHEELSUPPORT_MSG")
            hScrollLinesMsg = RegisterWindowMessage("MSH_SCROLL_LINES_MSG")

            ' if the wheelmsg is actually registered, then the software is
            ' running.  This means that the WM_MOUSEZOOM && WM_MOUSEWHEEL
            ' messages will be sent to the window.  Since they aren't constants,
            ' you'll need to subclass the window to receive them.
            If hMouseZoomMsg Then
                ' When FindWindow found nothing, hwndMsWheel is 0 and the answer is taken as it
                ' comes back; wWheelSupport is computed but not used later here.
                wWheelSupport = SendMessage(hwndMsWheel, hMouseZoomMsg, 0, 0)
            Else
                wWheelSupport = 0
            End If
            If hScrollLinesMsg Then
                ' The helper's reply is the scroll-line count; if the message could not be
                ' registered, 3 is used instead.
                wScrollLines = SendMessage(hwndMsWheel, hScrollLinesMsg, 0, 0)
            Else
                wScrollLines = 3
            End If
            WHEEL_SCROLL_LINES = wScrollLines
            If Not IsNothing(LOADING) Then
                If hwndMsWheel Then
                    ' Unlike the built-in path, hooking here also requires that the helper window
                    ' was found.
                    Target.Msghook1.HwndHook = Target.Handle.ToInt32
                    If LOADING = 0 Then
                        Target.Msghook1.message(&H1A) = True ' set to get by WM_SETTINGCHANGE
                    End If
                    ' The message index is passed as a hex-literal string, for example "&HC0A8"
                    ' when hWheelMsg is 49320, rather than as the number.
                    Target.Msghook1.message("&H" & Hex(hWheelMsg)) = True
                End If
            End If
        End If
        ' Also catches a 0 or negative count from either branch, for example a helper reply of 0
        ' becomes 3.
        If WHEEL_SCROLL_LINES < 1 Then
            WHEEL_SCROLL_LINES = 3
        End If
        Exit Sub

PROC_ERR:
        ' Errors are only logged, so WHEEL_SCROLL_LINES keeps whatever was assigned before the
        ' failure and may skip the minimum check.
        Call msglog(Err.Description & Space(10) & "Setup_MsWheel", False, True)
    End Sub

    ''' <summary>
    ''' Returns True only when all four inclusive edge tests pass. lp packs x in the low word and y
    ''' in the high word. Form and control positions are converted to twips and divided by
    ''' TwipsPerPixel, so the comparisons work in pixels.
    ''' </summary>
    Public Function InBounds(ByRef lp As Integer, ByRef frmname As Object, ByRef ctlname As Control, Optional ByVal ParentTop As Double = 0) As Boolean
        Dim xx As Integer, yy As Integer
        Dim local_inbounds As Boolean
        Dim titlebarheight As Integer

        ' Starts as False so any failed test leaves the result False.
        local_inbounds = False
        xx = lp And &HFFFF%
        ' xx takes the low 16 bits of lp, and yy is lp integer-divided by 65536. For lp =
        ' &H00C80064 (13107300), xx = 100 and yy = 200.
        yy = lp \ &H10000

        'allow for the titlebar
        titlebarheight = PixelsToTwipsY(frmname.Height) - PixelsToTwipsY(frmname.ClientRectangle.Height)
        ' The left edge is the form's left plus the control's left, while the right edge below
        ' uses the form's full width, so the horizontal range runs to the form's right side, not
        ' the control's. For example, with the form at x 100 and the control at x 20, any x from
        ' 120 up to the form's right edge passes.
        If xx >= (PixelsToTwipsX(frmname.Left) + PixelsToTwipsX(ctlname.Left)) / TwipsPerPixelX Then
            'continue checking
            If xx <= (PixelsToTwipsX(frmname.Left) + PixelsToTwipsX(frmname.Width)) / TwipsPerPixelX Then
                'continue checking
                If yy >= (PixelsToTwipsY(frmname.Top) + PixelsToTwipsY(ctlname.Top) + titlebarheight) / TwipsPerPixelY Then
                    'continue checking
                    If yy <= (PixelsToTwipsY(frmname.Top) + PixelsToTwipsY(ctlname.Top) + ParentTop + PixelsToTwipsY(ctlname.Height) + titlebarheight) / TwipsPerPixelY Then
                        ' The top edge adds the title bar height, taken as the form height minus
                        ' its client height, and only the bottom edge adds ParentTop and the
                        ' control height.
                        local_inbounds = True
                    End If
                End If
            End If
        End If

        InBounds = local_inbounds
    End Function

#Region "ICMP.DLL member function declarations and user routines"

    ''' <summary>
    ''' Fills the WSADATA structure passed ByRef and returns 0 on success; SocketsInitialize relies
    ''' on that 0.
    ''' </summary>
    Private Declare Function WSAStartup Lib "WSOCK32.DLL" (ByVal wVersionRequired As Integer, ByRef lpWSADATA As WSADATA) As Integer
    Private Declare Function WSACleanup Lib "WSOCK32.DLL" () As Integer
    Private Declare Function IcmpCreateFile Lib "icmp.dll" () As Integer
    Private Declare Function inet_addr Lib "WSOCK32.DLL" (ByVal cp As String) As Integer
    Private Declare Function IcmpCloseHandle Lib "icmp.dll" (ByVal IcmpHandle As Integer) As Integer
    ''' <summary>
    ''' The reply is written straight into the caller's ICMP_ECHO_REPLY; ping ignores the returned
    ''' count and reads Reply.Status instead.
    ''' </summary>
    Private Declare Function IcmpSendEcho Lib "icmp.dll" (ByVal IcmpHandle As Integer, ByVal DestinationAddress As Integer, ByVal RequestData As String, ByVal RequestSize As Integer, ByVal RequestOptions As Integer, ByRef ReplyBuffer As ICMP_ECHO_REPLY, ByVal ReplySize As Integer, ByVal timeout As Integer) As Integer
    Private Declare Function ShellExecuteEx Lib "shell32.dll" Alias "ShellExecuteExA" (ByRef lpExecInfo As SHELLEXECUTEINFO) As Integer
    Public Declare Function InternetCheckConnectionA Lib "wininet.dll" (ByVal lpszUrl As String, ByVal dwFlags As Integer, ByVal dwReserved As Integer) As Integer
    Private Declare Function RegOpenKeyExA Lib "advapi32.dll" (ByVal hKey As Integer, ByVal lpszSubKey As String, ByVal dwOptions As Integer, ByVal samDesired As Integer, ByRef lpHKey As Integer) As Integer
    ''' <summary>
    ''' Both this and the next declaration bind RegQueryValueExA. This one takes a string buffer for
    ''' text values, and the next takes an Integer ByRef for DWORD values.
    ''' </summary>
    Private Declare Function RegQueryValueExA Lib "advapi32.dll" (ByVal hKey As Integer, ByVal lpszValueName As String, ByVal lpdwRes As Integer, ByRef lpdwType As Integer, ByVal lpDataBuff As String, ByRef nSize As Integer) As Integer
    Private Declare Function RegQueryValueEx1 Lib "advapi32.dll" Alias "RegQueryValueExA" (ByVal hKey As Integer, ByVal lpszValueName As String, ByVal lpdwRes As Integer, ByRef lpdwType As Integer, ByRef lpDataBuff As Integer, ByRef nSize As Integer) As Integer
    Public Declare Unicode Function NetShareGetInfo Lib "netapi32.dll" Alias "NetShareGetInfo" (ByVal ServerName As String, ByVal ShareName As String, ByVal Level As Integer, ByRef BufPtr As IntPtr) As Integer
    Private Declare Function NetApiBufferFree Lib "netapi32.dll" Alias "NetApiBufferFree" (ByVal bufptr As Integer) As Integer
    ''' <summary>
    ''' Binds lstrcpyW under another name so a wide string at a raw pointer can be copied into a
    ''' byte buffer; strlen below gives its length in characters.
    ''' </summary>
    Private Declare Function PtrToStr Lib "kernel32" Alias "lstrcpyW" (ByRef RetVal As Byte, ByVal Ptr As Integer) As Integer
    Private Declare Function strlen Lib "kernel32" Alias "lstrlenW" (ByVal Ptr As Integer) As Integer
    Private Declare Function NetWkstaGetInfo Lib "netapi32" (ByRef strServer As Object, ByVal lLevel As Integer, ByRef pbBuffer As Object) As Integer
    Private Declare Sub RtlMoveMemory Lib "kernel32" (ByRef dest As Object, ByRef src As Object, ByVal Length As Integer)
    Private Declare Sub lstrcpyW Lib "kernel32" (ByRef dest As Object, ByVal src As Object)
    Private Declare Function GetProcAddress Lib "kernel32" (ByVal hModule As Integer, ByVal lpProcName As String) As Integer
    Private Declare Function GetModuleHandle Lib "kernel32" Alias "GetModuleHandleA" (ByVal lpModuleName As String) As Integer
    Public Declare Function GetCurrentProcess Lib "kernel32" () As Integer
    Private Declare Function IsWow64Process Lib "kernel32" (ByVal hProc As Integer, ByRef bWow64Process As Integer) As Integer
    Private Declare Sub WTSFreeMemory Lib "wtsapi32.dll" (ByVal pMemory As Integer)
    Private Declare Function GetCurrentProcessId Lib "kernel32" () As Integer
    Private Declare Function GetDesktopWindow Lib "user32" () As Integer
    Private Declare Function GetWindowDC Lib "user32" (ByVal hwnd As Integer) As Integer
    Private Declare Function GetDC Lib "user32" (ByVal hwnd As Integer) As Integer
    Private Declare Function CreateCompatibleDC Lib "GDI32" (ByVal hDC As Integer) As Integer
    Private Declare Function CreateCompatibleBitmap Lib "GDI32" (ByVal hDC As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer) As Integer
    Private Declare Function SelectObject Lib "GDI32" (ByVal hDC As Integer, ByVal hObject As Integer) As Integer
    Private Declare Function GetSystemPaletteEntries Lib "GDI32" (ByVal hDC As Integer, ByVal wStartIndex As Integer, ByVal wNumEntries As Integer, ByRef lpPaletteEntries As PALETTEENTRY) As Integer
    Private Declare Function CreatePalette Lib "GDI32" (ByRef lpLogPalette As LOGPALETTE) As Integer
    Private Declare Function SelectPalette Lib "GDI32" (ByVal hDC As Integer, ByVal hPalette As Integer, ByVal bForceBackground As Integer) As Integer
    Private Declare Function RealizePalette Lib "GDI32" (ByVal hDC As Integer) As Integer
    Private Declare Function BitBlt Lib "GDI32" (ByVal hDCDest As Integer, ByVal xDest As Integer, ByVal YDest As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal hDCSrc As Integer, ByVal XSrc As Integer, ByVal YSrc As Integer, ByVal dwRop As Integer) As Integer
    Private Declare Function DeleteDC Lib "GDI32" (ByVal hDC As Integer) As Integer
    Private Declare Function ReleaseDC Lib "user32" (ByVal hwnd As Integer, ByVal hDC As Integer) As Integer
    Private Declare Function OleCreatePictureIndirect Lib "olepro32.dll" (ByRef PicDesc As PicBmp, ByRef RefIID As GUID, ByVal fPictureOwnsHandle As Integer, ByRef IPic As Image) As Integer
    Public Declare Function SendMessageString Lib "user32" Alias "SendMessageA" (ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal wParam As Short, ByVal lParam As String) As Integer
#End Region

#Region "Ping Functions"

    ''' <summary>
    ''' Status values that ping can return through Reply.Status, next to its own -1 for a bad
    ''' address or a failed handle.
    ''' </summary>
    Public Const ICMP_SUCCESS As Integer = 0
    Public Const ICMP_STATUS_BUFFER_TO_SMALL As Integer = 11001
    Public Const ICMP_STATUS_DESTINATION_NET_UNREACH As Integer = 11002
    Public Const ICMP_STATUS_DESTINATION_HOST_UNREACH As Integer = 11003
    Public Const ICMP_STATUS_DESTINATION_PROTOCOL_UNREACH As Integer = 11004
    Public Const ICMP_STATUS_DESTINATION_PORT_UNREACH As Integer = 11005
    Public Const ICMP_STATUS_NO_RESOURCE As Integer = 11006
    Public Const ICMP_STATUS_BAD_OPTION As Integer = 11007
    Public Const ICMP_STATUS_HARDWARE_ERROR As Integer = 11008
    Public Const ICMP_STATUS_LARGE_PACKET As Integer = 11009
    Public Const ICMP_STATUS_REQUEST_TIMED_OUT As Integer = 11010
    Public Const ICMP_STATUS_BAD_REQUEST As Integer = 11011
    Public Const ICMP_STATUS_BAD_ROUTE As Integer = 11012
    Public Const ICMP_STATUS_TTL_EXPIRED_TRANSIT As Integer = 11013
    Public Const ICMP_STATUS_TTL_EXPIRED_REASSEMBLY As Integer = 11014
    Public Const ICMP_STATUS_PARAMETER As Integer = 11015
    Public Const ICMP_STATUS_SOURCE_QUENCH As Integer = 11016
    Public Const ICMP_STATUS_OPTION_TOO_BIG As Integer = 11017
    Public Const ICMP_STATUS_BAD_DESTINATION As Integer = 11018
    Public Const ICMP_STATUS_NEGOTIATING_IPSEC As Integer = 11032
    Public Const ICMP_STATUS_GENERAL_FAILURE As Integer = 11050

    ' Ping the host with this IP address
    ' Returns 0 if successful otherwise an ICMP error code.
    Public Function ping(ByVal sAddress As String, ByVal time_out As Integer, ByRef Reply As ICMP_ECHO_REPLY) As Integer
        On Error GoTo PROC_ERR

        Dim iphWnd As Integer
        Dim iLAddr As Integer
        Dim sData As String
        Dim lAddr As Integer
        ' Starts at -1 so the error handler returns -1 when a failure happens before the status is
        ' read.
        Dim iStatus As Integer = -1

        sData = "hello"
        ' The timeout is passed through unchanged as IcmpSendEcho's timeout argument, which the
        ' API counts in milliseconds.
        lAddr = time_out
        iLAddr = inet_addr(sAddress)
        If iLAddr <> -1 And iLAddr <> 0 Then
            'if we were passed a valid sAddress
            iphWnd = IcmpCreateFile
            If iphWnd <> 0 Then
                'if we successfully got a handle
                'call will fill out a return structure with the current echostatus
                IcmpSendEcho(iphWnd, iLAddr, sData, Len(sData), 0, Reply, Len(Reply), lAddr)
                ' The status is taken from the reply structure, so 0 means the echo came back and
                ' a value like 11010 means it timed out.
                iStatus = Reply.Status
                ' The handle is closed on the normal path before the status is returned.
                IcmpCloseHandle(iphWnd)
            Else
                Return -1
            End If
        Else
            Return -1
        End If
        Return iStatus

PROC_ERR:
        ' Returns whatever iStatus holds, which is -1 if the error came before Reply.Status was
        ' read.
        Call msglog(Err.Description & Space(10) & "ping", False, True)
        Return iStatus
    End Function

    'no longer used internally
    Public Sub SocketsCleanup()
        On Error GoTo PROC_ERR

        Dim X As Integer

        ' The result of WSACleanup is discarded, so a failure here is not reported to the caller.
        X = WSACleanup()
        Exit Sub

PROC_ERR:
        Call msglog(Err.Description & Space(10) & "SocketsCleanup", False, True)
    End Sub

    'no longer used internally
    Public Function SocketsInitialize() As Boolean
        On Error GoTo PROC_ERR

        Dim W As WSADATA
        Dim lr As Integer

        ' Nonzero means the requested version could not be started. If the call raises an error
        ' instead, the handler runs and the function returns its default of False.
        lr = WSAStartup(WS_VERSION_REQD, W)
        If lr <> 0 Then
            SocketsInitialize = False
        Else
            SocketsInitialize = True
        End If
        Exit Function

PROC_ERR:
        Call msglog(Err.Description & Space(10) & "SocketsInitialize", False, True)
    End Function

#End Region

    'Moved from frmMain. Changed to public, module-level variable
    Public useoRsGlob As Byte

    Public Sub grid2Excel(ByRef grd As Object)
    End Sub

End Module
