Imports Microsoft.VisualBasic.Compatibility
Imports adodb
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Win32
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Module modFunction
    ''' <summary>
    ''' Registry API result and value-type codes, plus access-right bits. KEY_WRITE ORs three of
    ''' them into one mask: &amp;H20000 Or &amp;H2 Or &amp;H4 gives &amp;H20006.
    ''' </summary>
    Const ERROR_SUCCESS = 0
    Const REG_SZ = 1
    Const REG_MULTI_SZ = 7
    Const KEY_SET_VALUE = &H2
    Const KEY_CREATE_SUB_KEY = &H4
    Const STANDARD_RIGHTS_WRITE = &H20000
    Const KEY_WRITE = (STANDARD_RIGHTS_WRITE Or KEY_SET_VALUE Or KEY_CREATE_SUB_KEY)
    ''' <summary>
    ''' Module-level registry handle and return-code holders, so their values persist between calls
    ''' instead of being local to one procedure.
    ''' </summary>
    Dim hKey As Integer
    Dim rtn As Integer
    Dim MainKeyHandle As Integer
    Private m_lngRetVal As Integer
    Public bDontDisplayListBox As Byte
    ''' <summary>
    ''' Flag for CreateToolhelp32Snapshot that asks for a snapshot of running processes.
    ''' </summary>
    Public Const TH32CS_SNAPPROCERSS = &H2
    Public Corpted_ITcomp_xl As String
    'win32 api declarations
    Public Declare Function ClosePrinter Lib "winspool.drv" (ByVal hPrinter As Integer) As Integer
    'declare a function to start a print job
    Public Declare Function StartDocPrinter Lib "winspool.drv" Alias "StartDocPrinterA" (ByVal hPrinter As Integer, ByVal Level As Integer, ByRef pDocInfo As Byte) As Integer

    'declare a function to end a print job
    Public Declare Function EndDocPrinter Lib "winspool.drv" (ByVal hPrinter As Integer) As Integer

    ''' <summary>
    ''' GWL_STYLE is the GetWindowLong/SetWindowLong index for a window's style bits. WS_DISABLED
    ''' and WS_VSCROLL are bits within that style. EM_LINEFROMCHAR asks an edit control for the line
    ''' that holds a character index.
    ''' </summary>
    Public Const GWL_STYLE = (-16)
    Public Const WS_DISABLED = &H8000000
    Public Const WS_VSCROLL = &H200000
    Public Const EM_LINEFROMCHAR = &HC9

    ' ***** DLL function call declaration
    Public Declare Function LockWindowUpdate Lib "user32" Alias "LockWindowUpdate" (ByVal hwnd As Integer) As Integer ' Lock / Unlock screen update
    ''' <summary>
    ''' These ANSI calls write into a String the caller must pre-size, and they return the number of
    ''' characters written.
    ''' </summary>
    Declare Function GetWindowsDirectory Lib "kernel32" Alias "GetWindowsDirectoryA" (ByVal lpBuffer As String, ByVal nSize As Integer) As Integer
    Declare Function GetTempPath Lib "kernel32" Alias "GetTempPathA" (ByVal nBufferLength As Integer, ByVal lpBuffer As String) As Integer
    Public Declare Sub Sleep Lib "kernel32" (ByVal dwMilliseconds As Integer)
    Public Declare Function GetDeviceCaps Lib "GDI32" (ByVal hDC As Integer, ByVal nIndex As Integer) As Integer
    Public Declare Function GetShortPathName Lib "kernel32" Alias "GetShortPathNameA" (ByVal lpszLongPath As String, ByVal lpszShortPath As String, ByVal cchBuffer As Integer) As Integer

    ''' <summary>
    ''' SHBrowseForFolder returns an item-ID list pointer, or 0 on cancel. SHGetPathFromIDList turns
    ''' that pointer into a path inside a pre-sized string buffer.
    ''' </summary>
    Declare Function SHBrowseForFolder Lib "shell32" (ByRef lpbi As filemodule.T_BROWSEINFO) As Integer
    Declare Function SHGetPathFromIDList Lib "shell32" (ByVal pidList As Integer, ByVal lpBuffer As String) As Integer
    Public Declare Function lstrcat Lib "kernel32" Alias "lstrcatA" (ByVal lpString1 As String, ByVal lpString2 As String) As Integer

    Declare Function CloseHandle Lib "kernel32" (ByVal hObject As Integer) As Integer
    Declare Function WaitForSingleObject Lib "kernel32" (ByVal hHandle As Integer, ByVal dwMilliseconds As Integer) As Integer
    Declare Function OpenProcess Lib "kernel32" (ByVal dwDesiredAccess As Integer, ByVal bInheritHandle As Integer, ByVal dwProcessId As Integer) As Integer
    Declare Function ShellExecute Lib "shell32.dll" Alias "ShellExecuteA" (ByVal hwnd As Integer, ByVal lpoperation As String, ByVal lpFile As String, ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Integer) As Integer
    Private Declare Function SendMessageLong Lib "user32" Alias "SendMessageA" (ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
    Public Const STATE_OUTSIDE_INDIA As String = "STATE OUTSIDE INDIA"
    ''' <summary>
    ''' Root key handle and read-only access right used when opening registry keys.
    ''' </summary>
    Const HKEY_LOCAL_MACHINE = &H80000002
    Const KEY_QUERY_VALUE = &H1
    Public Const WS_SYSMENU = &H80000
    ''' <summary>
    ''' nSize goes in as the buffer length and comes back as the number of characters copied. The
    ''' buffer is then usually trimmed with StripTerminator.
    ''' </summary>
    Public Declare Function GetComputerName Lib "kernel32" Alias "GetComputerNameA" (ByVal lpBuffer As String, ByRef nSize As Integer) As Integer
    Public Declare Function RegOpenKey Lib "advapi32.dll" Alias "RegOpenKeyA" (ByVal lngRootKey As Integer, ByVal lpSubKey As String, ByRef phkResult As Integer) As Integer
    Public Declare Function RegCloseKey Lib "advapi32.dll" (ByVal hKey As Integer) As Integer
    ''' <summary>
    ''' lpData is a pre-sized String buffer, and lpcbData is its size in bytes on input and the
    ''' stored size on output.
    ''' </summary>
    Private Declare Function RegQueryValueEx Lib "advapi32.dll" Alias "RegQueryValueExA" (ByVal lngRootKey As Integer, ByVal lpValueName As String, ByVal lpReserved As Integer, ByRef lpType As Integer, ByVal lpData As String, ByRef lpcbData As Integer) As Integer
    Declare Function RegCreateKey Lib "advapi32.dll" Alias "RegCreateKeyA" (ByVal hKey As Integer, ByVal lpSubKey As String, ByRef phkResult As Integer) As Integer
    ''' <summary>
    ''' samDesired takes an access mask such as KEY_QUERY_VALUE or KEY_WRITE.
    ''' </summary>
    Declare Function RegOpenKeyEx Lib "advapi32.dll" Alias "RegOpenKeyExA" _
         (ByVal hKey As Integer, _
          ByVal lpSubKey As String, _
          ByVal ulOptions As Integer, _
          ByVal samDesired As Integer, _
          ByRef phkResult As Integer) As Integer
    ''' <summary>
    ''' cbData is the byte count of lpData. For REG_SZ that count normally includes the terminating
    ''' null.
    ''' </summary>
    Declare Function RegSetValueEx Lib "advapi32.dll" Alias "RegSetValueExA" (ByVal hKey As Integer, ByVal lpValueName As String, ByVal Reserved As Integer, ByVal dwType As Integer, ByVal lpData As String, ByVal cbData As Integer) As Integer
    Declare Function RegEnumKeyEx Lib "advapi32.dll" Alias "RegEnumKeyExA" (ByVal hKey As Integer, ByVal dwIndex As Integer, ByVal lpName As String, ByRef lpcbName As Integer, ByVal lpReserved As Integer, ByVal lpClass As String, ByRef lpcbClass As Integer, ByRef lpftLastWriteTime As FILETIME) As Integer
    Public Declare Function OSRegDeleteKey Lib "Advapi32" Alias "RegDeleteKeyA" (ByVal hKey As Integer, ByVal lpszSubKey As String) As Integer
    ''' <summary>
    ''' Process enumeration order: take a snapshot, call Process32First, then call Process32Next
    ''' until it returns 0, then close the snapshot with CloseHandle. PROCESSENTRY32.dwSize must be
    ''' set before the first call.
    ''' </summary>
    Declare Function CreateToolhelp32Snapshot Lib "kernel32" (ByVal dwFlags As Integer, ByVal th32ProcessID As Integer) As Integer
    Declare Function Process32First Lib "kernel32" (ByVal hSnapshot As Integer, ByRef lppe As PROCESSENTRY32) As Integer
    Declare Function Process32Next Lib "kernel32" (ByVal hSnapshot As Integer, ByRef lppe As PROCESSENTRY32) As Integer
    Public IsNWRegDone As Byte
    Public Declare Function SetCurrentDirectory Lib "kernel32" Alias "SetCurrentDirectoryA" (ByVal lpPathName As String) As Integer
    Public Declare Function GetCurrentDirectory Lib "kernel32" Alias "GetCurrentDirectoryA" (ByVal nBufferLength As Integer, ByVal lpBuffer As String) As Integer
    Public Declare Function SHFileOperation Lib "shell32.dll" Alias "SHFileOperationA" (ByRef lpFileOp As SHFILEOPSTRUCT) As Integer
    Private Declare Function IsWindow Lib "user32" (ByVal hwnd As Integer) As Integer
    Private Declare Function GetWindowLong Lib "user32" Alias "GetWindowLongA" (ByVal hwnd As Integer, ByVal nIndex As Integer) As Integer
    Private Declare Function PostMessage Lib "user32" Alias "PostMessageA" (ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
    Public Declare Function FindWindow Lib "user32" Alias "FindWindowA" (ByVal lpClassName As String, ByVal lpWindowName As String) As Integer
    Public Const pseudo_flex_row_id As String = "$%PSEUDOFLEX$%"
    ''' <summary>
    ''' The keyboard state is exchanged as a 256-byte block, so the String passed in must already
    ''' hold 256 characters.
    ''' </summary>
    Declare Sub GetKeyboardStateByString Lib "user32" Alias "GetKeyboardState" (ByVal pbKeyState As String)
    Declare Sub SetKeyboardStateByString Lib "user32" Alias "SetKeyboardState" (ByVal lppbKeyState As String)
    ''' <summary>
    ''' Used together with GWL_STYLE to add or clear style bits such as WS_DISABLED or WS_SYSMENU.
    ''' </summary>
    Declare Function SetWindowLong Lib "user32" Alias "SetWindowLongA" (ByVal hwnd As Integer, ByVal nIndex As Integer, ByVal wNewLong As Integer) As Integer
    Private Sub crystalformsdb(ByRef Fil_name As String, ByRef Db_name As String, ByRef pb As ProgressBar)
        On Error GoTo L0
        Exit Sub
' The error handler hides the wait and form labels, shows the progress bar and label again, and
' logs the error text with the procedure name.
L0:
        frmmain.lblwaitfew.Visible = False
        frmmain.lblform.Visible = False
        pb.Visible = True
        frmmain.Label2(2).Visible = True
        msglog(Err.Description & " crystalformsdb ", False, True)
    End Sub
    Declare Function GetUserName Lib "advapi32.dll" Alias "GetUserNameA" (ByVal username As String, ByRef buffsize As Integer) As Integer
    ''' <summary>
    ''' Finds the first grid row, at or after a start row, whose column 8 begins with the trimmed
    ''' index and whose column 19 contains "D". The start row is raised to arrindexposition(first
    ''' digit) when that is larger. Example: " 12 " becomes "12", so int_x = 1 and int_z = 2. A row
    ''' with "123" in column 8 and a "D" in column 19 is returned. The function returns 0 (the
    ''' Integer default) when nothing matches, the start is -1, or an error is logged.
    ''' </summary>
    Public Function searchforsourcerow(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal in_dex As String, ByVal row As Int32) As Integer
        On Error GoTo L0
        Dim k As Integer
        in_dex = Trim(in_dex)
        Dim int_x As Integer
        Dim int_z As Integer
        ' Val of a non-digit first character yields 0, so such indexes are grouped under 0.
        int_x = Val(Left(in_dex, 1))
        int_z = Len(in_dex)
        k = arrindexposition(int_x)
        If k > row Then row = k
        If row = -1 Then Exit Function
        Dim i As Integer
            Dim txtsn As String
            For i = row To msfg1.Rows - 1
                txtsn = msfg1.get_TextMatrix(i, 8)
                If Val(Left(Trim(txtsn), 1)) <> int_x Then Exit Function 'check for the first character of index in grid,if the character is not similar to our source row no move to anothe source row as it is already sorted.
                If Mid(Trim(txtsn), 1, int_z) = in_dex Then If InStr(1, msfg1.get_TextMatrix(i, 19), "D") > 0 Then Return i
            Next
        Exit Function
L0:
        msglog(Err.Description & Space(10) & "searchforsourcerow_EH", False, True)
    End Function
    ''' <summary>
    ''' Returns True on the normal path. The recordset is created but never opened before it is
    ''' released. On error the result stays False and the recordset goes through
    ''' close_recordsetcommon.
    ''' </summary>
    Public Function can_change_asstyear(ByRef Ayear As String, ByRef showForm As Byte) As Boolean
        On Error GoTo L0
        Dim rs101 As New ADODB.Recordset
        can_change_asstyear = True
        rs101 = Nothing
        Exit Function
L0:
        msglog(Err.Description & Space(10) & "can_change_asstyear", False, True)
        close_recordsetcommon(rs101, 0, 0, True)
    End Function
    ''' <summary>
    ''' Delegates the check to CommonObj.is_registered_fromDll and passes the flags through
    ''' unchanged. It refreshes the main frame and hides the demo label only on success. An error
    ''' leaves the result False.
    ''' </summary>
    Public Function is_registered(ByRef frm As Object, ByRef FromLoadInitialize As Boolean, Optional ByRef sSharedAppPath As String = "", Optional ByRef Slno_show As Boolean = False) As Boolean
        On Error GoTo L0
        is_registered = CommonObj.is_registered_fromDll(FromLoadInitialize, sSharedAppPath, Slno_show)
        frmmain.Frame2.Refresh()
        If is_registered = True Then frmmain.lbldemo.Visible = False
        Exit Function
L0:
        msglog(Err.Description & Space(10) & "is_registered", False, True)
    End Function
    ''' <summary>
    ''' Uses the function name as the loop variable. It returns the first row from i whose row
    ''' height is not 0, that is, a row that is not hidden. The search runs downward when up is
    ''' False and toward row 0 when up is True. If every row is hidden the loop runs out, giving
    ''' msfg1.rows when going down or -1 when going up. Example: with 10 rows, i = 3, and rows 3 and
    ''' 4 at height 0, the result is 5.
    ''' </summary>
    Public Function grid_scrol(ByRef i As Integer, ByRef msfg1 As Object, ByRef up As Boolean) As Integer
        On Error GoTo L0
        If Not up Then
            For grid_scrol = i To msfg1.rows - 1
                If msfg1.get_rowheight(grid_scrol) <> 0 Then
                    Exit Function
                End If
            Next
        Else
            For grid_scrol = i To 0 Step -1
                If msfg1.get_rowheight(grid_scrol) <> 0 Then
                    Exit Function
                End If
            Next
        End If
        Exit Function
L0:
        msglog(Err.Description & Space(10) & "grid_scrol", False, True)
    End Function
    ''' <summary>
    ''' Cuts a string at its first Chr(0), as left by API calls that fill fixed-size buffers.
    ''' Example: "ABC" &amp; Chr(0) &amp; "xyz" gives "ABC". A string with no null, including an
    ''' empty one, is returned unchanged.
    ''' </summary>
    Public Function StripTerminator(strstring As String) As String
        On Error GoTo L0
        Dim intZeroPos As Integer

        intZeroPos = InStr(strstring, Chr(0))
        If intZeroPos > 0 Then
            StripTerminator = Left$(strstring, intZeroPos - 1)
        Else
            StripTerminator = strstring
        End If
        Exit Function
L0:
        msglog(Err.Description & Space(10) & "StripTerminator", False, True)
    End Function
End Module
