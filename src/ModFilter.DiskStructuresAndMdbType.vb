' Declares interop-style structures and enums for disk extents, drive identification, version data
' and attribute status, and adds several standalone module helpers. The helpers cover a database
' type conversion, a one-time update check, naming of the static database, keystroke sending,
' building of character lookup dictionaries, closing a workbook, launching an e-proceedings login
' and a due-date change check. They share module-level state: settings read and written through
' GetCompInfoFromGrid and SaveCompInfoToGrid, cached choices such as SendKeysMethod, and the
' edt/edt2 dictionaries. Each helper traps its own errors and logs them through msglog with its
' name appended instead of rethrowing.
Imports ADODB

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.Win32.RegistryHive
Imports Microsoft.Win32.RegistryValueKind
Imports Microsoft.Win32
Imports System.Data.SqlClient
Imports System.Collections.Generic
Partial Module ModFilter
    Private Structure ITEMIDLIST

        Dim mkid As SHITEMID

    End Structure
    Private Structure SHITEMID
        Dim cb As Integer
        Dim abID As Byte
    End Structure
    Private Structure VOLUME_DISK_EXTENTS
        Public NumberOfDiskExtents As Decimal
        <VBFixedArray(4)> Dim Extents() As DISK_EXTENT
        ''' <summary>
        ''' Arrays in these structures stay Nothing until Initialize runs. ReDim Extents(4) gives an
        ''' upper bound of 4, so five elements, which matches the VBFixedArray(4) attribute. The
        ''' same pattern repeats in the other Initialize methods.
        ''' </summary>
        Public Sub Initialize()
            ReDim Extents(4)
        End Sub
    End Structure
    Public Structure IDEREGS
        Dim bFeaturesReg As Byte
        Dim bSectorCountReg As Byte
        Dim bSectorNumberReg As Byte
        Dim bCylLowReg As Byte

        Dim bCylHighReg As Byte
        Dim bDriveHeadReg As Byte
        Dim bCommandReg As Byte
        Dim bReserved As Byte

    End Structure
    Public Enum IDE_DRIVE_NUMBER

        PRIMARY_MASTER
        PRIMARY_SLAVE
        SECONDARY_MASTER
        SECONDARY_SLAVE
        TERTIARY_MASTER
        TERTIARY_SLAVE
        QUARTIARY_MASTER
        QUARTIARY_SLAVE
    End Enum

    Friend Structure OSVERSIONINFOEX
        Dim dwOSVersionInfoSize As Integer

        Dim dwMajorVersion As Integer
        Dim dwMinorVersion As Integer
        Dim dwBuildNumber As Integer
        Dim dwPlatformId As Integer
        <VBFixedString(128), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=128)> Dim szCSDVersion() As Char
        Dim wServicePackMajor As Short
        Dim wServicePackMinor As Short

        Dim wSuiteMask As Short

        Dim wProductType As Byte
        Dim wReserved As Byte

    End Structure
    Public Structure GETVERSIONOUTPARAMS
        Dim bVersion As Byte
        Dim bRevision As Byte
        Dim bReserved As Byte
        Dim bIDEDeviceMap As Byte
        Dim fCapabilities As Integer
        <VBFixedArray(3)> Dim dwReserved() As Integer
        Public Sub Initialize()
            ReDim dwReserved(3)
        End Sub
    End Structure

    Public Structure SENDCMDINPARAMS
        Dim cBufferSize As Integer
        Dim irDriveRegs As IDEREGS
        Dim bDriveNumber As Byte
        <VBFixedArray(2)> Dim bReserved() As Byte
        <VBFixedArray(3)> Dim dwReserved() As Integer
        ''' <summary>
        ''' bBuffer has no fixed bound, and Initialize leaves it unallocated.
        ''' </summary>
        Dim bBuffer() As Byte
        Public Sub Initialize()
            ReDim bReserved(2)
            ReDim dwReserved(3)
        End Sub
    End Structure
    Public Structure DRIVERSTATUS
        Dim bDriverError As Byte
        Dim bIDEStatus As Byte
        <VBFixedArray(1)> Dim bReserved() As Byte
        <VBFixedArray(1)> Dim dwReserved() As Integer
        Public Sub Initialize()
            ReDim bReserved(1)
            ReDim dwReserved(1)
        End Sub

    End Structure
    Public Structure IDSECTOR
        Dim wGenConfig As Integer
        Dim wNumCyls As Integer
        Dim wReserved As Integer

        Dim wNumHeads As Integer
        Dim wBytesPerTrack As Integer
        Dim wBytesPerSector As Integer

        Dim wSectorsPerTrack As Integer
        <VBFixedArray(2)> Dim wVendorUnique() As Integer
        <VBFixedArray(19)> Dim sSerialNumber() As Byte
        Dim wBufferType As Integer

        Dim wBufferSize As Integer
        Dim wECCSize As Integer
        <VBFixedArray(7)> Dim sFirmwareRev() As Byte
        <VBFixedArray(39)> Dim sModelNumber() As Byte
        Dim wMoreVendorUnique As Integer

        Dim wDoubleWordIO As Integer
        Dim wCapabilities As Integer
        Dim wReserved1 As Integer
        Dim wPIOTiming As Integer
        Dim wDMATiming As Integer
        Dim wBS As Integer

        Dim wNumCurrentCyls As Integer
        Dim wNumCurrentHeads As Integer
        Dim wNumCurrentSectorsPerTrack As Integer
        Dim ulCurrentSectorCapacity As Integer

        Dim wMultSectorStuff As Integer
        Dim ulTotalAddressableSectors As Integer
        Dim wSingleWordDMA As Integer
        Dim wMultiWordDMA As Integer
        <VBFixedArray(127)> Dim bReserved() As Byte
        Public Sub Initialize()
            ReDim wVendorUnique(2)
            ' Each ReDim uses the same upper bound as its VBFixedArray attribute. For example, 19
            ' gives 20 serial bytes, 7 gives 8 firmware bytes and 39 gives 40 model bytes.
            ReDim sSerialNumber(19)
            ReDim sFirmwareRev(7)
            ReDim sModelNumber(39)
            ReDim bReserved(127)
        End Sub
    End Structure
    Public Structure SENDCMDOUTPARAMS
        Dim cBufferSize As Integer
        Dim DRIVERSTATUS As DRIVERSTATUS
        Dim bBuffer() As Byte
        Public Sub Initialize()
            ' Only the nested DRIVERSTATUS arrays are allocated here; bBuffer is left as Nothing.
            Call DRIVERSTATUS.Initialize()
        End Sub

    End Structure
    Public Structure SCSI_ADDRESS
        Dim Length As Integer
        Dim PortNumber As Byte
        Dim PathId As Byte
        Dim TargetId As Byte
        Dim Lun As Byte
    End Structure
    Public Structure UUID
        Dim data1 As Integer
        Dim data2 As Integer
        Dim Data3 As Integer
        <VBFixedArray(7)> Dim Data4() As Byte
        Public Sub Initialize()
            ReDim Data4(7)
        End Sub
    End Structure
    Private Structure ATTR_DATA
        Dim AttrID As Byte
        Dim AttrName As String
        Dim AttrValue As Byte
        Dim ThresholdValue As Byte
        Dim WorstValue As Byte
        Dim StatusFlags As STATUS_FLAGS
    End Structure
    Private Structure DISK_EXTENT
        Dim DiskNumber As Integer
        Dim StartingOffset As Decimal
        Dim ExtentLength As Decimal
    End Structure
    Private Structure DRIVE_INFO
        Dim bDriveType As Byte
        Dim SerialNumber As String
        Dim Model As String
        Dim FirmWare As String
        Dim Cilinders As Integer
        Dim Heads As Integer
        Dim SecPerTrack As Integer
        Dim BytesPerSector As Integer
        Dim BytesperTrack As Integer
        Dim NumAttributes As Byte
        Dim Attributes() As ATTR_DATA
    End Structure
    ''' <summary>
    ''' Each value is a distinct single bit, so one STATUS_FLAGS value can carry several flags
    ''' combined with Or and tested with And.
    ''' </summary>
    Public Enum STATUS_FLAGS
        PRE_FAILURE_WARRANTY = &H1
        ON_LINE_COLLECTION = &H2
        PERFORMANCE_ATTRIBUTE = &H4
        ERROR_RATE_ATTRIBUTE = &H8
        EVENT_COUNT_ATTRIBUTE = &H10
        SELF_PRESERVING_ATTRIBUTE = &H20
    End Enum
    ''' <summary>
    ''' Copies MIS data from the open connection into a second connection opened on datapath through
    ''' MISDataUpdate_FromDifferentDB. On success it sets MergeFailed to False, closes both
    ''' connections and returns True. On a failed copy it restores DatabaseType to OLdDBMSTYPE, sets
    ''' errinSettings to 1 and returns False.
    ''' </summary>
    Public Function ChangemdbDatatype(datapath As String, conmm As Connection, OLdDBMSTYPE As Byte, ByRef MergeFailed As Boolean, SQl_DBMS As Byte, ACCESS_DBMS As Byte) As Boolean
        On Error GoTo ErrHandler

        Dim olddbase As Connection
        Dim ErrorHasOccurred As Boolean
        Dim msgstr1, msgstr2, msgstr3, msgstr4 As String
        With conmm
            ' State 1 is the open state. If conmm is not open, nothing is copied, MergeFailed is
            ' left unchanged and the function returns False.
            If .State = 1 Then
                olddbase = New Connection
                Call OpenDBConnection_Common(olddbase, datapath, True, False, -1, True, , , , "SQLTOACCESSConversion")
                If MISDataUpdate_FromDifferentDB(SQl_DBMS, ACCESS_DBMS, conmm, olddbase, "", datapath) = False Then
                    olddbase.Close()
                    olddbase = Nothing
                    DatabaseType = OLdDBMSTYPE
                    ' The failure message is suppressed only in the APN hidden mode; every other
                    ' mode shows it.
                    If ExeRunningInHiddenMode <> EnumHiddenModeOptions.APN Then
                        MsgWelrezo("1463", , , )  ' [Server Error!|SQL Server to Access Convertion Done is not successful]
                    End If
                    errinSettings = 1
                    Exit Function
                End If
                MergeFailed = False
                olddbase.Close()
                olddbase = Nothing
                ' conmm is passed ByVal, so setting it to Nothing clears only the local reference.
                ' The caller's connection object is closed but is still held by the caller.
                conmm.Close()
                conmm = Nothing
                Return (True)
            End If
        End With
        Exit Function
ErrHandler:
        ChangemdbDatatype = False
        msgstr4 = Err.Description & Space(10) & "ChangemdbDatatype"
        ErrorHasOccurred = False
        msglog(msgstr4, ErrorHasOccurred, True)
        ' olddbase can still be Nothing here if the error came before it was created, so closing
        ' is left to the common helper.
        Call close_adodbconnection_common(olddbase)
    End Function
    ''' <summary>
    ''' Returns True only once per stored marker: when a one-time flag is set, the marker in the
    ''' user info grid is blank, and MISUpdationLog has a row for the chosen table. In all other
    ''' cases it returns False.
    ''' </summary>
    Public Function shouldupdatetostatic() As Boolean
        On Error GoTo ER

        Dim tablename, okstr As String
        Dim rs As Recordset
        Dim static_tablename As String

        rs = New Recordset
        okstr = ""
        If GST_Software = EnumSoftware.GST_SOFTWARE Then
            tablename = "LoginDetails"
            static_tablename = "GSTSTAICOTP"
        Else
            tablename = "static_MIS"
            static_tablename = "SARALSTAICOTP"
        End If
        ' okstr receives the stored marker. A non-blank value means the check has already run.
        Call GetCompInfoFromGrid(MDIItax.Msfg_UserInfo, static_tablename, okstr, "") 'SARALOTP SARALSTAICOTP

        If (OneTimeProc_saral = 1 Or OneTimeProc_gst = 1) And Trim(okstr) = "" Then

            rs.Open("Select * from MISUpdationLog where   tblName='" & tablename & "'", ConCommonMIS, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
            If (rs.EOF = False) Then
                shouldupdatetostatic = True
            End If

            ' "YES" is stored whether or not a log row was found. The next call therefore reads a
            ' non-blank marker and skips the query.
            Call SaveCompInfoToGrid(MDIItax.Msfg_UserInfo, static_tablename, "YES", "", Nothing)
            If rs.State = 1 Then
                rs.Close()
            End If

        End If
        rs = Nothing
        Exit Function
ER:
        okstr = Err.Description & Space(10) & "shouldupdatetostatic"
        msglog(okstr)
        close_recordsetcommon(rs)
    End Function
    ''' <summary>
    ''' Derives the static database name by keeping whatever the current MIS name adds beyond its
    ''' default name. That extra text is appended to StaticMIS_SQLDbName_Default, and a name with
    ''' nothing extra maps to the default itself.
    ''' </summary>
    Public Function return_staticmis_database_name(Optional mis_dbname As String = "") As String
        On Error GoTo ER

        Dim tmpdbname, okstr1, word_pp2, tmp_static_db, compare_staticdb As String

        tmp_static_db = StaticMIS_SQLDbName_Default
        If GST_Software = EnumSoftware.GST_SOFTWARE Then
            tmpdbname = Trim(GetCurSetting(frmmain.MsfgInter(0), "SQL_DBNAME"))
            ' A blank setting is replaced by the comparison name itself, so the suffix comes out
            ' empty and the default static name is returned.
            If Trim(tmpdbname) = "" Then
                tmpdbname = "CA-ERP_MIS"
                compare_staticdb = "CA-ERP_MIS"
            Else
                compare_staticdb = "CA-ERP_MIS"
            End If

        Else

            ' A non-blank mis_dbname overrides the module's MIS_SQLDbName.
            If Trim(mis_dbname) = "" Then
                tmpdbname = MIS_SQLDbName
            Else
                tmpdbname = mis_dbname
            End If
            compare_staticdb = MIS_SQLDbName_Default
        End If

        ' Replace removes every occurrence of the default name, not only a leading one. For
        ' example, if the current name is the default followed by "_2", the suffix is "_2" and the
        ' result is StaticMIS_SQLDbName_Default & "_2". On an error the function returns Nothing.
        word_pp2 = Trim(Replace(tmpdbname, compare_staticdb, ""))
        If Trim(word_pp2) <> "" Then
            Return StaticMIS_SQLDbName_Default & "" & word_pp2
        Else
            Return tmp_static_db
        End If
        Exit Function
ER:
        okstr1 = Err.Description & Space(10) & "return_staticmis_database_name"
        msglog(okstr1)
    End Function
    ''' <summary>
    ''' Sends keystrokes using a method chosen once and cached in SendKeysMethod, where 0 means not
    ''' yet decided. Later calls skip the version check and use the cached method directly.
    ''' </summary>
    Public Sub SendKeysNew(ByRef data As String, Optional ByRef Wait As Boolean = False)
        Dim res As Integer
        Dim objwshell As Object
        Dim tmpos As OSVERSIONINFOEX

        On Error GoTo errcheck
        If SendKeysMethod = 0 Then
            ' GetVersionEx reads the size field to know which structure it was given, so it is set
            ' before the call.
            tmpos.dwOSVersionInfoSize = 156
            ReDim tmpos.szCSDVersion(127)
            tmpos.szCSDVersion = Space(128)
            res = GetVersionEx(tmpos)
            ' Only platform 2 with product type 1 can select WScript.Shell. With major version 6
            ' it needs minor version 2 or higher; any major version above 6 qualifies. For
            ' example, 6.1 falls through to the VB6 method, while 6.2 or 10.0 selects the shell.
            If tmpos.dwPlatformId = 2 Then
                If tmpos.dwMajorVersion >= 6 Then
                    If tmpos.wProductType = 1 Then
                        If tmpos.dwMajorVersion = 6 Then
                            If tmpos.dwMinorVersion >= 2 Then
                                SendKeysMethod = EnumSendKeysMethod.Method_CREATE_OBJECT_WSCRIPT_SHELL
                            End If
                        Else
                            SendKeysMethod = EnumSendKeysMethod.Method_CREATE_OBJECT_WSCRIPT_SHELL
                        End If
                    End If
                End If
            End If
            If SendKeysMethod = 0 Then
                SendKeysMethod = EnumSendKeysMethod.Method_Compatibility_VB6_Support
            End If
        End If
        If SendKeysMethod = EnumSendKeysMethod.Method_Compatibility_VB6_Support Then
            ' Errors from VB6.SendKeys are caught inline so a failure can fall back to the shell
            ' instead of jumping to the log handler.
            On Error Resume Next
            VB6.SendKeys(data, Wait)
            If Err.Number Then
                On Error GoTo errcheck
                objwshell = CreateObject("WScript.Shell")
                objwshell.SendKeys(data, Wait)
                ' After one VB6 failure the shell method is cached, so later calls go straight to
                ' WScript.Shell.
                SendKeysMethod = EnumSendKeysMethod.Method_CREATE_OBJECT_WSCRIPT_SHELL
            Else
                On Error GoTo errcheck
            End If
        Else
            objwshell = CreateObject("WScript.Shell")
            objwshell.SendKeys(data, Wait)
        End If
        objwshell = Nothing
        Exit Sub
errcheck:
        Dim msgstr As String
        msgstr = Err.Description & Space(10) & "SendKeysNew"
        Call msglog(msgstr)
    End Sub
    ''' <summary>
    ''' Rebuilds edt and edt2 as two inverse character maps from the two-column array filled by
    ''' CommonObj.Encryptstr. Column 0 maps to column 1 in edt, and column 1 maps to column 0 in
    ''' edt2.
    ''' </summary>
    Public Sub fillencdictionary()
        On Error GoTo errcheck
        Dim tmparr1(1, 1) As String
        Dim i As Integer
        edt = New Dictionary(Of Char, Char)
        edt2 = New Dictionary(Of Char, Char)
        ' The array is passed ByRef, and the loop bounds are read only after the call returns.
        Call CommonObj.Encryptstr(tmparr1)
        For i = LBound(tmparr1) To UBound(tmparr1)
            ' Dictionary.Add throws on a repeated key in either column. That jumps to errcheck and
            ' leaves both dictionaries holding only the pairs added before the repeat.
            edt.Add(tmparr1(i, 0), tmparr1(i, 1))
            edt2.Add(tmparr1(i, 1), tmparr1(i, 0))
        Next i
        Exit Sub
errcheck:
        Dim msgstr As String
        msgstr = Err.Description & Space(10) & "fillencdictionary"
        Call msglog(msgstr)
    End Sub

    ''' <summary>
    ''' Works late-bound through Object, so any object with an application property exposing
    ''' CutCopyMode and a Close method can be passed.
    ''' </summary>
    Public Sub ExcelWorkBookClose(ByRef xlWb As Object, Optional ByRef SaveChanges As Boolean = False)
        On Error GoTo ErrHandler

        Dim xlApp As Object
        xlApp = xlWb.application
        ' A pending cut or copy selection is cleared before the workbook is closed.
        If xlApp.CutCopyMode > 0 Then xlApp.CutCopyMode = 0
        xlWb.Close(SaveChanges)
        ' Only the local application reference is released; the application object itself is not
        ' quit here.
        xlApp = Nothing
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "ExcelWorkBookClose")
        xlApp = Nothing
    End Sub
    ''' <summary>
    ''' Opens an e-proceedings login, passing the PANSTR value taken from cmdln. The
    ''' current-proceeding marker is searched in the process command line, not in cmdln, and the
    ''' match ignores case.
    ''' </summary>
    Public Sub eproceeding_rightclickmenu(cmdln As String)
        Dim str, dmexepath, arg As String
        Try
            str = ""
            arg = getArgColVal("PANSTR", cmdln)
            dmexepath = ""
            If InStr(1, Interaction.Command(), "#PROCESS$CURRENT_EPROCEEDING|", vbTextCompare) > 0 Then
                ' The launch goes ahead only when no proceeding is in progress and
                ' BlockOnlineFeatures returns False. Every other combination exits without
                ' launching.
                If CheckEproceedingGoingOn() = False Then
                    If BlockOnlineFeatures("E_PROCEEDINGS_CURRENT", "") = False Then GoTo jump
                End If
                Exit Sub
jump:
                ' A second block check runs after the jump, so a menu block can still stop the
                ' launch.
                If CheckWebfeatureBlocked_new("CAERP_MENU_BLOCK", "EPROCEEDINGS_CURRENT", False, "") Then Exit Sub
                dmexepath = GetDmExepath(True, False, True, True)
                str = get_eprocedding_dmexe_cmdline(dmexepath)
                ' The formatted suffix is appended after the command line built from the exe path,
                ' and both go to the login call.
                str = str & ChromeCmdlineformat("YES", "EPROCEEDING_RIGHTCLICK", "")
                LoginToIT_Chrom("EPROCEEDINGS_CURRENT", str, False, False, arg, False, "", False)
            Else
                ' Without the marker, the general e-proceedings login is used with an empty
                ' command string.
                LoginToIT_Chrom("E_PROCEEDINGS", "", False, False, arg, False, "", False)
            End If

        Catch ex As Exception
            Dim rtnstr As String = Err.Description & Space(10) & "eproceeding_rightclickmenu"
            msglog(rtnstr, False, True)
        End Try

    End Sub
    ''' <summary>
    ''' Accepts ibatch values strictly between 0 and 1440. Val of non-numeric text is 0, so such
    ''' text is skipped; "30" passes, while "1440" and "0" do nothing.
    ''' </summary>
    Public Sub check_duedatechanged(ByVal ibatch As String)
        Dim rs As Recordset
        rs = New Recordset
        Try
            If (Val(ibatch) > 0 And Val(ibatch) < 1440) Then
                rs.Open("select *  from  date_setting", condue, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockReadOnly)

                ' Any row in date_setting counts as a change. Only the presence of a row is
                ' checked, not its contents.
                If rs.EOF = False And rs.BOF = False Then
                    Call SaveCompInfoToGrid(MDIItax.Msfg_ServerSetting, "DUEDATECHANGED", "YES", "", Nothing, False, False, False)
                    ' When the message is shown, the flag is cleared right away, so the change is
                    ' reported once. Otherwise "YES" stays stored.
                    If showmsg_forduedate = True Then
                        Call MsgWelrezo("3114", "", "", "")
                        Call SaveCompInfoToGrid(MDIItax.Msfg_ServerSetting, "DUEDATECHANGED", "", "", Nothing, False, False, False)
                    End If
                End If

                ' The recordset is closed only inside the range check, since outside the range it
                ' was never opened.
                close_recordsetcommon(rs, 0, 0, True)

            End If

        Catch ex As Exception
            Dim rtnstr As String = Err.Description & Space(10) & "check_duedatechanged"
            msglog(rtnstr, False, True)
            close_recordsetcommon(rs, 0, 0, True)
        End Try
    End Sub
End Module
