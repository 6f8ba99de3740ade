' Declares the Windows API entry points and constants used for reading drive, registry,
' shell-folder and window information, together with the column layout shared by the filter
' condition grids. GetCondition is the one routine here with a body. It rebuilds a condition grid,
' and optionally a message grid, from master lists of stored rows. It picks the stored rows whose
' Id matches the filter chosen in the filter grid, copies their conjunction, column, condition and
' value, and then resolves each column name against the main grid to fill in its column number and
' data type.
Option Strict Off
Option Explicit On

Imports adodb
Imports Microsoft.VisualBasic.Compatibility
Partial Module ModFilter

    Private edt As Dictionary(Of Char, Char)
    Private edt2 As Dictionary(Of Char, Char)

#Region "To Get Drive Serial Number"

    ''' <summary>
    ''' Public overload that takes filemodule.OSVERSIONINFO, while the private overload below takes
    ''' the extended OSVERSIONINFOEX layout of the same GetVersionExA export.
    ''' </summary>
    Declare Function GetVersionEx Lib "kernel32" Alias "GetVersionExA" (ByRef lpVersionInformation As filemodule.OSVERSIONINFO) As Integer


    'Declares for reading S.M.A.R.T. information

    Private Declare Function GetVersionEx Lib "kernel32" Alias "GetVersionExA" (ByRef lpVersionInformation As OSVERSIONINFOEX) As Integer
    ''' <summary>
    ''' Same CreateFileA export as CreateFile below, declared again under a second name.
    ''' </summary>
    Private Declare Function CreateFile2 Lib "kernel32" Alias "CreateFileA" ( _
                ByVal lpFileName As String, _
                ByVal dwDesiredAccess As Integer, _
                ByVal dwShareMode As Integer, _
                ByVal lpSecurityAttributes As Integer, _
                ByVal dwCreationDisposition As Integer, _
                ByVal dwFlagsAndAttributes As Integer, _
                ByVal hTemplateFile As Integer) As Integer
    Private Declare Function CloseHandle Lib "kernel32" ( _
                ByVal hObject As Integer) As Integer
    Private Declare Function GetWindowsDirectory Lib "KERNEL32.DLL" _
                Alias "GetWindowsDirectoryW" ( _
                ByVal lpBuffer As Integer, _
                ByVal uSize As Integer) As Integer

    Private Declare Function CreateFile Lib "kernel32" Alias "CreateFileA" ( _
            ByVal lpFileName As String, _
            ByVal dwDesiredAccess As Integer, _
            ByVal dwShareMode As Integer, _
            ByVal lpSecurityAttributes As Integer, _
            ByVal dwCreationDisposition As Integer, _
            ByVal dwFlagsAndAttributes As Integer, _
            ByVal hTemplateFile As Integer) As Integer
    ''' <summary>
    ''' Bound to RtlMoveMemory so raw identify bytes at Source can be copied into an IDSECTOR
    ''' structure.
    ''' </summary>
    Private Declare Sub CopyMemory Lib "kernel32" Alias "RtlMoveMemory" ( _
            ByVal Destination As IDSECTOR, _
            ByVal Source As IntPtr, ByVal Length As Long)

    ''' <summary>
    ''' Overload whose buffers are typed as SENDCMDINPARAMS/SENDCMDOUTPARAMS, for the drive command
    ''' and receive codes defined further down.
    ''' </summary>
    Private Declare Function DeviceIoControl Lib "kernel32" ( _
            ByVal hDevice As Integer, _
            ByVal dwIoControlCode As Integer, _
            ByRef lpInBuffer As SENDCMDINPARAMS, ByVal nInBufferSize As Integer, _
            ByRef lpOutBuffer As SENDCMDOUTPARAMS, _
            ByVal nOutBufferSize As Integer, _
            ByRef lpbytesReturned As Integer, _
            ByVal lpOverlapped As Integer) As Integer
    ''' <summary>
    ''' Overload whose output is GETVERSIONOUTPARAMS, for the DFP_GET_VERSION query, with the input
    ''' passed as a bare pointer.
    ''' </summary>
    Private Declare Function DeviceIoControl Lib "kernel32" ( _
            ByVal hDevice As Integer, _
            ByVal dwIoControlCode As Integer, _
            ByRef lpInBuffer As IntPtr, ByVal nInBufferSize As Integer, _
            ByRef lpOutBuffer As GETVERSIONOUTPARAMS, _
            ByVal nOutBufferSize As Integer, _
            ByRef lpBytesReturned As Integer, _
            ByVal lpOverlapped As IntPtr) As Integer

    ''' <summary>
    ''' Three aliases of RegQueryValueExA differ only in how lpData is marshalled: a null pointer
    ''' (to learn type and size first), a string buffer for REG_SZ values, and an Integer by
    ''' reference for REG_DWORD values.
    ''' </summary>
    Private Declare Function RegQueryValueExNULL Lib "advapi32.dll" Alias "RegQueryValueExA" (ByVal hKey As Integer, ByVal lpValueName As String, ByVal lpReserved As Integer, ByRef lpType As Integer, ByVal lpData As Integer, ByRef lpcbData As Integer) As Integer
    Private Declare Function RegQueryValueExString Lib "advapi32.dll" Alias "RegQueryValueExA" (ByVal hKey As Integer, ByVal lpValueName As String, ByVal lpReserved As Integer, ByRef lpType As Integer, ByVal lpData As String, ByRef lpcbData As Integer) As Integer
    Private Declare Function RegQueryValueExLong Lib "advapi32.dll" Alias "RegQueryValueExA" (ByVal hKey As Integer, ByVal lpValueName As String, ByVal lpReserved As Integer, ByRef lpType As Integer, ByRef lpData As Integer, ByRef lpcbData As Integer) As Integer
    Private Declare Function OSGetShortPathName Lib "kernel32" Alias "GetShortPathNameA" (ByVal lpszLongPath As String, ByVal lpszShortPath As String, ByVal cchBuffer As Integer) As Integer
    ''' <summary>
    ''' nFolder takes one of the CSIDL_ constants declared at the end of this region.
    ''' </summary>
    Private Declare Function SHGetSpecialFolderLocation Lib "shell32.dll" (ByVal HwndOwner As Integer, ByVal nFolder As Integer, ByRef pidl As ITEMIDLIST) As Integer
    Private Declare Function FindWindowEx Lib "user32" Alias "FindWindowExA" (ByVal hWnd1 As Integer, ByVal hwnd2 As Integer, ByVal lpsz1 As String, ByVal lpsz2 As String) As Integer
    ''' <summary>
    ''' Writes the window's class name into the StringBuilder, and nMaxCount must not exceed that
    ''' builder's capacity.
    ''' </summary>
    Public Declare Auto Function GetClassName Lib "User32.dll" (ByVal hwnd As IntPtr, <System.Runtime.InteropServices.Out()> ByVal lpClassName As System.Text.StringBuilder, ByVal nMaxCount As Integer) As Integer
    ''' <summary>
    ''' Converts a GUID string such as IID_IDispatch into the Guid structure
    ''' AccessibleObjectFromWindow expects for riid.
    ''' </summary>
    Private Declare Function IIDFromString Lib "ole32" (ByVal lpsz As String, ByRef lpiid As Guid) As IntPtr
    ''' <summary>
    ''' With dwId = OBJID_NATIVEOM and riid = IDispatch, the window is asked for its native object
    ''' model. The result is returned through ppvObject as a COM object.
    ''' </summary>
    Private Declare Function AccessibleObjectFromWindow Lib "oleacc" (ByVal Hwnd As Integer, ByVal dwId As Integer, ByRef riid As Guid, <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IUnknown)> ByRef ppvObject As Object) As Integer

    Private Const REG_SZ As Integer = 1
    Public Const REG_DWORD As Integer = 4

    Private Const IOCTL_VOLUME_BASE As Integer = 86
    Private Const METHOD_BUFFERED As Integer = 0
    Private Const FILE_READ_ACCESS As Integer = 1
    Private Const FILE_ANY_ACCESS As Integer = 0
    ''' <summary>
    ''' Built the CTL_CODE way: IOCTL_VOLUME_BASE 86 is &amp;H56, shifted left 16 bits gives
    ''' &amp;H560000, and function 0, METHOD_BUFFERED and FILE_ANY_ACCESS add nothing.
    ''' </summary>
    Private Const IOCTL_VOLUME_GET_VOLUME_DISK_EXTENTS As Integer = &H560000

    Private Const HKEY_LOCAL_MACHINE As Integer = &H80000002
    Private Const KEY_QUERY_VALUE As Integer = &H1
    Private Const ERROR_NONE As Integer = 0

    ''' <summary>
    ''' Access masks and share flags are ORed together when opening a device with CreateFile,
    ''' usually with OPEN_EXISTING, because a physical drive cannot be created.
    ''' </summary>
    Private Const GENERIC_READ As Integer = &H80000000
    Private Const GENERIC_WRITE As Integer = &H40000000

    Private Const FILE_SHARE_READ As Integer = 1
    Private Const FILE_SHARE_WRITE As Integer = 2
    Private Const OPEN_EXISTING As Integer = 3
    Private Const CREATE_NEW As Integer = 1
    ''' <summary>
    ''' CreateFile returns this value when it fails, so handles must be compared against it before
    ''' use.
    ''' </summary>
    Private Const INVALID_HANDLE_VALUE As Integer = -1
    Friend Const VER_PLATFORM_WIN32_NT As Integer = 2

    ''' <summary>
    ''' ATA identify data fills one 512-byte sector, and the cylinder low/high pair marks a command
    ''' as a SMART command rather than a plain IDE one.
    ''' </summary>
    Private Const IDENTIFY_BUFFER_SIZE As Integer = 512
    Private Const OUTPUT_DATA_SIZE As Integer = 528
    Private Const IDE_ID_FUNCTION As Integer = &HEC
    Private Const IDE_EXECUTE_SMART_FUNCTION As Integer = &HB0
    Private Const SMART_CYL_LOW As Integer = &H4F
    Private Const SMART_CYL_HI As Integer = &HC2
    Private Const SMART_ENABLE_SMART_OPERATIONS As Integer = &HD8

    ' constants to check software change of hard disk
    Private Const DFP_GET_VERSION As Integer = &H74080
    ''' <summary>
    ''' Control codes handed to DeviceIoControl to send an IDE command and to receive the drive's
    ''' answer.
    ''' </summary>
    Private Const DFP_SEND_DRIVE_COMMAND As Integer = &H7C084
    Private Const DFP_RECEIVE_DRIVE_DATA As Integer = &H7C088

    Private defaultstr As String

    Public Const CSIDL_DESKTOP As Integer = 0
    Public Const CSIDL_PROGRAMS As Integer = 2
    Public Const CSIDL_ALLUSER_PROGRAMS As Integer = 23
    Public Const CSIDL_ALLUSER_DESKTOP As Integer = 25
    Public Const CSIDL_USERAPPDATA As Integer = 26
    Public Const CSIDL_USER As Integer = 40
#End Region
#Region "Declaring constant variables to be used among procedures"
    ''' <summary>
    ''' Column indexes of every condition and message grid, and GetCondition writes its header row
    ''' in this order. Moving an index changes where copied data and resolved column numbers land.
    ''' </summary>
    Public Const ConjunctCol As Integer = 0
    Public Const ColumnNam As Integer = 1
    Public Const CondnCol As Integer = 2
    Public Const valuecol As Integer = 3
    Public Const SrcColNum As Integer = 4
    Public Const Datatyp As Integer = 5
    Public Const CheckCond As Integer = 6
    Public Const RemFilterIdentity As Integer = 7
    Public Const TrueVal As String = "TRUE"
    Public Const FalseVal As String = "FALSE"
    ''' <summary>
    ''' Paired with OBJID_NATIVEOM for the AccessibleObjectFromWindow call, with the string turned
    ''' into a Guid by IIDFromString first.
    ''' </summary>
    Private Const IID_IDispatch As String = "{00020400-0000-0000-C000-000000000046}"
    Private Const OBJID_NATIVEOM As Integer = -16
    Public ArrDType As Object

#End Region

    Private sb As New System.Text.StringBuilder()

#Region "Collecting Conjunct, Column, Condition & Value in MSFGCondition from  MSFGFilter"
    ''' <summary>
    ''' Fills MsfgCondition, and MsfgMsg when both optional message grids are given, with the stored
    ''' rows for the filter identified by IdentityText. ColnumSrchRow is the row of msfgMain
    ''' searched for column names. Datatyperow is the msfgMain row holding data types, and -1 means
    ''' every condition is typed "A".
    ''' </summary>
    Public Sub GetCondition(ByRef msfgMain As AxwingridCAERPV1.Axwingrid, ByRef MSFGFilter As AxwingridCAERPV1.Axwingrid, ByRef MsfgLstCond As AxwingridCAERPV1.Axwingrid, ByRef MsfgCondition As AxwingridCAERPV1.Axwingrid, ByRef IdentityText As String, ByRef form_name As String, ByRef ColnumSrchRow As Integer, ByRef Datatyperow As Integer, Optional ByVal MsfgLstMsg As AxwingridCAERPV1.Axwingrid = Nothing, Optional ByVal MsfgMsg As AxwingridCAERPV1.Axwingrid = Nothing)
        ' Any runtime error jumps to LABEL and is only logged, so rows added before the failure
        ' stay in the grids.
        On Error GoTo LABEL
        Dim intCnt, intColmn As Integer
        Dim lngRow As String
        Dim strid As String
        ' Dropping to zero rows and then setting one leaves only a fresh header row, so earlier
        ' conditions never survive a second call.
        If MsfgCondition.Rows <> 0 Then MsfgCondition.Rows = 0
        With MsfgCondition
            .Cols = 8
            .Rows = 1
            .set_TextMatrix(0, ConjunctCol, "Conjunction")
            .set_TextMatrix(0, ColumnNam, "ColumnName")
            .set_TextMatrix(0, CondnCol, "Condition")
            .set_TextMatrix(0, valuecol, "Value")
            .set_TextMatrix(0, SrcColNum, "ColumnNumber")
            .set_TextMatrix(0, Datatyp, "DataType")
            .set_TextMatrix(0, CheckCond, "CheckCond")
            .set_TextMatrix(0, RemFilterIdentity, "FilterIndicator")
        End With
        ' The message grid gets the same eight-column header only when the caller supplied it.
        If Not MsfgMsg Is Nothing Then
            If MsfgMsg.Rows <> 0 Then MsfgMsg.Rows = 0
            With MsfgMsg
                .Cols = 8
                .Rows = 1
                .set_TextMatrix(0, ConjunctCol, "Conjunction")
                .set_TextMatrix(0, ColumnNam, "ColumnName")
                .set_TextMatrix(0, CondnCol, "Condition")
                .set_TextMatrix(0, valuecol, "Value")
                .set_TextMatrix(0, SrcColNum, "ColumnNumber")
                .set_TextMatrix(0, Datatyp, "DataType")
                .set_TextMatrix(0, CheckCond, "CheckCond")
                .set_TextMatrix(0, RemFilterIdentity, "FilterIndicator")
            End With
        End If

        With MSFGFilter
            ' Resolves the identity text selected in the filter grid's Identification combo to its
            ' Id for this form, via getGridVal.
            strid = getGridVal(form_name, .Name, "", "Identification|comboText", IdentityText, "Id", 0, False, -1, Nothing, -1)
        End With

        ' The Id column of the stored-condition list is found by header name in row 0, and the
        ' search for the first matching row starts at row 1. A result of -1 skips the copy and
        ' leaves just the header.
        lngRow = getrownum(strid, getcolnum("Id", MsfgLstCond, 0, "", False), MsfgLstCond, 1)
        If lngRow <> -1 Then
        For intCnt = CInt(lngRow) To MsfgLstCond.Rows - 1
            ' Val compares numerically, so a stored "07" matches an Id of "7".
            If Val(MsfgLstCond.get_TextMatrix(intCnt, 0)) = Val(strid) Then
                MsfgCondition.AddItem("")
                ' Cols is 8, so Cols - 5 is 3 and columns 0 to 3 receive source columns 1 to 4
                ' (conjunction, column name, condition, value), because source column 0 holds the
                ' Id.
                For intColmn = 0 To MsfgCondition.Cols - 5
                    MsfgCondition.set_TextMatrix(MsfgCondition.Rows - 1, intColmn, MsfgLstCond.get_TextMatrix(intCnt, intColmn + 1))
                Next
                ' Rows with a blank column name keep an empty column number and data type.
                If MsfgCondition.get_TextMatrix(MsfgCondition.Rows - 1, ColumnNam) <> "" Then
                    ' When GST_Software is 1 and the name carries the "$%C$%" marker, the marker
                    ' is stripped and the rest becomes the column number, so "$%C$%7" yields "7".
                    ' Otherwise the name is looked up among msfgMain's headers in ColnumSrchRow.
                    If GST_Software = 1 And InStr(1, MsfgCondition.get_TextMatrix(MsfgCondition.Rows - 1, ColumnNam), "$%C$%", CompareMethod.Text) > 0 Then
                        MsfgCondition.set_TextMatrix(MsfgCondition.Rows - 1, 4, Replace(MsfgCondition.get_TextMatrix(MsfgCondition.Rows - 1, ColumnNam), "$%C$%", "", 1, , CompareMethod.Text))
                    Else
                        MsfgCondition.set_TextMatrix(MsfgCondition.Rows - 1, 4, getcolnum(MsfgCondition.get_TextMatrix(MsfgCondition.Rows - 1, ColumnNam), msfgMain, ColnumSrchRow, "", False))
                    End If
                    If Datatyperow = -1 Then
                        MsfgCondition.set_TextMatrix(MsfgCondition.Rows - 1, Datatyp, "A")
                    Else
                        ' The column number just stored is used as the column index into msfgMain,
                        ' and Option Strict Off lets the text convert. An empty data-type cell
                        ' falls back to "A".
                        If msfgMain.get_TextMatrix(Datatyperow, MsfgCondition.get_TextMatrix(MsfgCondition.Rows - 1, 4)) <> "" Then
                            MsfgCondition.set_TextMatrix(MsfgCondition.Rows - 1, Datatyp, msfgMain.get_TextMatrix(Datatyperow, MsfgCondition.get_TextMatrix(MsfgCondition.Rows - 1, 4)))
                        Else
                            MsfgCondition.set_TextMatrix(MsfgCondition.Rows - 1, Datatyp, "A")
                        End If
                    End If
                End If
            Else
                ' Copying stops at the first row with a different Id, so each filter's rows must
                ' sit together directly after the row getrownum found.
                Exit For
            End If
        Next
        End If
        ' Mirrors the condition copy above for the stored message list, using the same Id, column
        ' resolution and "A" default.
        If Not MsfgLstMsg Is Nothing And Not MsfgMsg Is Nothing Then
            lngRow = getrownum(strid, getcolnum("Id", MsfgLstMsg, 0, "", False), MsfgLstMsg, 1)
            If lngRow <> -1 Then
                For intCnt = CInt(lngRow) To MsfgLstMsg.Rows - 1
                    If Val(MsfgLstMsg.get_TextMatrix(intCnt, 0)) = Val(strid) Then
                        MsfgMsg.AddItem("")
                        For intColmn = 0 To MsfgMsg.Cols - 5
                            MsfgMsg.set_TextMatrix(MsfgMsg.Rows - 1, intColmn, MsfgLstMsg.get_TextMatrix(intCnt, intColmn + 1))
                        Next
                        If MsfgMsg.get_TextMatrix(MsfgMsg.Rows - 1, ColumnNam) <> "" Then
                            If GST_Software = 1 And InStr(1, MsfgMsg.get_TextMatrix(MsfgMsg.Rows - 1, ColumnNam), "$%C$%", CompareMethod.Text) > 0 Then
                                MsfgMsg.set_TextMatrix(MsfgMsg.Rows - 1, 4, Replace(MsfgMsg.get_TextMatrix(MsfgMsg.Rows - 1, ColumnNam), "$%C$%", "", 1, , CompareMethod.Text))
                            Else
                                MsfgMsg.set_TextMatrix(MsfgMsg.Rows - 1, 4, getcolnum(MsfgMsg.get_TextMatrix(MsfgMsg.Rows - 1, ColumnNam), msfgMain, ColnumSrchRow, "", False))
                            End If
                            If Datatyperow = -1 Then
                                MsfgMsg.set_TextMatrix(MsfgMsg.Rows - 1, Datatyp, "A")
                            Else
                                If msfgMain.get_TextMatrix(Datatyperow, MsfgMsg.get_TextMatrix(MsfgMsg.Rows - 1, 4)) <> "" Then
                                    MsfgMsg.set_TextMatrix(MsfgMsg.Rows - 1, Datatyp, msfgMain.get_TextMatrix(Datatyperow, MsfgMsg.get_TextMatrix(MsfgMsg.Rows - 1, 4)))
                                Else
                                    MsfgMsg.set_TextMatrix(MsfgMsg.Rows - 1, Datatyp, "A")
                                End If
                            End If
                        End If
                    Else
                        Exit For
                    End If
                Next
            End If
        End If
        ' Returns before the handler so a successful run is not logged as an error.
        Exit Sub
LABEL:
        ' Logs the error text followed by ten spaces and the procedure name, and nothing is raised
        ' to the caller.
        msglog(Err().Description & Space(10) & "GetCondition", False, True)
    End Sub
#End Region
End Module
