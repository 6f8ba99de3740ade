Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Runtime.InteropServices

' Members of modFunction3 that its callers use: the grid column names of
' the data-entry grid, the product switch, the Windows token calls behind IsAdministrator, the
' context-menu relays, the network-path checks and the pin code list.
Partial Module modFunction3

    ''' <summary>
    ''' Column numbers of the data-entry grid (msfg1) that the GST bank/row checks read by name.
    ''' </summary>
    Public Enum FC
        DESCRIPTION = 5
        GTI_SLAB = 11
        REMARKS_INDIC = 19
        UNIQUE_ID = 27
    End Enum

    ''' <summary>
    ''' Values of GST_Software as the password code uses them: 0 keeps the password in static_MIS
    ''' (PAN) and in grid cell (1,17), 1 keeps it in LoginDetails (GSTIN).
    ''' </summary>
    Public Enum eGST_Software As Byte
        eIndirectTax = 0
        eDirectTax = 1
    End Enum

    Public Enum TOKEN_INFORMATION_CLASS
        TokenGroups = 2
    End Enum

    Public Enum SID_NAME_USE
        SidTypeUser = 1
    End Enum

    <StructLayout(LayoutKind.Sequential)>
    Public Structure SID_AND_ATTRIBUTES
        Public Sid As IntPtr
        Public Attributes As Integer
    End Structure

    ''' <summary>A SID allocated by AllocateAndInitializeSid, freed with FreeSid.</summary>
    Public Class SafeSidHandle
        Inherits Microsoft.Win32.SafeHandles.SafeHandleZeroOrMinusOneIsInvalid

        Public Sub New()
            MyBase.New(True)
        End Sub
        Protected Overrides Function ReleaseHandle() As Boolean
            Return NativeMethods.FreeSid(MyBase.handle) = IntPtr.Zero
        End Function
    End Class

    ''' <summary>The Windows calls IsAdministrator, GetNameAndDomainName and SafeTokenHandle make.</summary>
    Friend NotInheritable Class NativeMethods
        <DllImport("kernel32.dll")>
        Friend Shared Function GetCurrentProcess() As IntPtr
        End Function
        <DllImport("kernel32.dll", SetLastError:=True)>
        Friend Shared Function CloseHandle(ByVal hObject As IntPtr) As Boolean
        End Function
        <DllImport("advapi32.dll", SetLastError:=True)>
        Friend Shared Function OpenProcessToken(ByVal ProcessHandle As IntPtr, ByVal DesiredAccess As Integer, ByRef TokenHandle As SafeTokenHandle) As Boolean
        End Function
        <DllImport("advapi32.dll", SetLastError:=True)>
        Friend Shared Function GetTokenInformation(ByVal TokenHandle As SafeTokenHandle, ByVal TokenInformationClass As TOKEN_INFORMATION_CLASS, ByVal TokenInformation As IntPtr, ByVal TokenInformationLength As Integer, ByRef ReturnLength As Integer) As Boolean
        End Function
        <DllImport("advapi32.dll", SetLastError:=True)>
        Friend Shared Function AllocateAndInitializeSid(ByRef pIdentifierAuthority As SID_IDENTIFIER_AUTHORITY, ByVal nSubAuthorityCount As Byte, ByVal dwSubAuthority0 As Integer, ByVal dwSubAuthority1 As Integer, ByVal dwSubAuthority2 As Integer, ByVal dwSubAuthority3 As Integer, ByVal dwSubAuthority4 As Integer, ByVal dwSubAuthority5 As Integer, ByVal dwSubAuthority6 As Integer, ByVal dwSubAuthority7 As Integer, ByRef pSid As SafeSidHandle) As Boolean
        End Function
        <DllImport("advapi32.dll")>
        Friend Shared Function FreeSid(ByVal pSid As IntPtr) As IntPtr
        End Function
        <DllImport("advapi32.dll", CharSet:=CharSet.Auto, SetLastError:=True)>
        Friend Shared Function LookupAccountSid(ByVal lpSystemName As String, ByVal Sid As IntPtr, ByVal lpName As System.Text.StringBuilder, ByRef cchName As Integer, ByVal ReferencedDomainName As System.Text.StringBuilder, ByRef cchReferencedDomainName As Integer, ByRef peUse As SID_NAME_USE) As Boolean
        End Function
    End Class

    ''' <summary>
    ''' Relay for the context menu built from a form's menu strip: a click on the menu item made
    ''' for mnuItem clicks mnuItem itself. The Level2 and Level3 relays serve the second and third menu levels.
    ''' </summary>
    Public Class ContextMenuRelay
        Public mnuItem As System.Windows.Forms.ToolStripItem
        Public Sub RunMnu(ByVal sender As Object, ByVal e As EventArgs)
            If mnuItem IsNot Nothing Then mnuItem.PerformClick()
        End Sub
    End Class
    Public Class ContextMenuRelayLevel2
        Inherits ContextMenuRelay
    End Class
    Public Class ContextMenuRelayLevel3
        Inherits ContextMenuRelay
    End Class

    ''' <summary>
    ''' True when the path lies on another computer: a UNC path whose server is not this PC, or a
    ''' drive mapped to a network share. A UNC path to this PC counts as local (see GetLocalPath).
    ''' </summary>
    Public Function CurPathIsNetwork(ByVal spath As String) As Boolean
        Try
            spath = Trim(spath)
            If Mid(spath, 1, 2) = "\\" Then Return UCase(UNCServerName(spath)) <> UCase(Trim(My.Computer.Name))
            Return IsNetworkDrive(spath)
        Catch ex As Exception
            msglog(Err.Description & Space(TokenStatistics) & "CurPathIsNetwork", False, True)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' True when the path is reached through the network: any UNC path, this PC's own shares
    ''' included, or a mapped network drive. FromFrmSplash marks the start-up call, made before the
    ''' support library is loaded; the check needs nothing from it.
    ''' </summary>
    Public Function IsNWCopy(ByVal spath As String, Optional ByRef FromFrmSplash As Boolean = False) As Boolean
        Try
            spath = Trim(spath)
            If Mid(spath, 1, 2) = "\\" Then Return UNCServerName(spath) <> ""
            Return IsNetworkDrive(spath)
        Catch ex As Exception
            msglog(Err.Description & Space(TokenStatistics) & "IsNWCopy", False, True)
        End Try
        Return False
    End Function

    ' "\\PC1\Share\Dir" gives "PC1".
    Private Function UNCServerName(ByVal spath As String) As String
        Dim server As String = Mid(spath, 3)
        If InStr(1, server, "\") > 0 Then server = Mid(server, 1, InStr(1, server, "\") - 1)
        Return Trim(server)
    End Function

    Private Function IsNetworkDrive(ByVal spath As String) As Boolean
        Dim root As String = ""
        If spath <> "" Then root = System.IO.Path.GetPathRoot(spath)
        If root = "" Then Return False
        Return New System.IO.DriveInfo(root).DriveType = System.IO.DriveType.Network
    End Function

    ''' <summary>Zero-based position of findstr in source, or -1 when it is not there.</summary>
    Public Function Returnindex(ByVal source As String, ByVal findstr As String) As Integer
        Return InStr(1, source, findstr, CompareMethod.Binary) - 1
    End Function

    ''' <summary>
    ''' The registration file path as the licence service gives it, in its network (UNC) form once
    ''' its folder is shared, so that other PCs can reach it.
    ''' </summary>
    Public Function getRegFilePath() As String
        Dim regpath As String = ""
        Try
            regpath = CommonObj.get_regFilePath_fromDll()
            Dim uncpath As String = CommonObj.GetGivenPathUNCname_InDll(regpath)
            If Trim(uncpath) <> "" Then regpath = uncpath
        Catch ex As Exception
            msglog(Err.Description & Space(TokenStatistics) & "getRegFilePath", False, True)
        End Try
        Return regpath
    End Function

    ''' <summary>
    ''' Fills frmmain.lstPin(Index) from the pin code table Loc_PinTit: list 0 with the localities
    ''' of the pin code (for txtname(22)), list 1 with its post offices (for txtname(21)), narrowed
    ''' to the locality already entered. listtext keeps only names starting with it. A single name
    ''' is filled into the empty box unless AvoidAutoselect; after a pin code change a name that is
    ''' not in the list is cleared. With Showlist the list opens under its box. Returns True when
    ''' the list holds names; an empty list gives message 2189 unless avoidshwmsg.
    ''' </summary>
    Public Function listloadLocality_postOfice(ByVal Loc_PinTit As String, ByVal pincodestr As String, ByVal Index As Integer, ByVal curtxt As Integer, Optional ByVal listtext As String = "", Optional ByVal PincodeChange As Boolean = False, Optional ByVal AvoidAutoselect As Boolean = False, Optional ByVal avoidshwmsg As Boolean = False, Optional ByVal Showlist As Boolean = False) As Boolean
        On Error GoTo chkerror
        Dim rst As ADODB.Recordset = Nothing
        Dim cmd As ADODB.Command
        Dim fieldname, sqlstr As String
        Dim lst As Object = frmmain.lstPin(Index)
        Dim prevfocus As Boolean = Gridfocus

        lst.Visible = False
        lst.Items.Clear()
        If conPinCode.State = ADODB.ObjectStateEnum.adStateClosed Then
            RecopyMDB_ToAppdata()
            OpenCon_ReadonlyMdb(conPinCode, PinCodemdbPath, False, False, -1, False, False, 2)
        End If
        cmd = New ADODB.Command
        cmd.ActiveConnection = conPinCode
        If Index = 0 Then fieldname = "[Locality Name]" Else fieldname = "[Post Office Name]"
        sqlstr = "select distinct " & fieldname & " from [" & Loc_PinTit & "] where trim(pin_cd) = ?"
        cmd.Parameters.Append(cmd.CreateParameter("pin", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 50, CStr(Val(Replace(pincodestr, " ", "")))))
        If Index = 1 And Trim(frmmain.txtname(22).Text) <> "" Then
            sqlstr = sqlstr & " and trim([Locality Name]) = ?"
            cmd.Parameters.Append(cmd.CreateParameter("loc", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 255, Trim(frmmain.txtname(22).Text)))
        End If
        If Trim(listtext) <> "" Then
            sqlstr = sqlstr & " and " & fieldname & " like ?"
            cmd.Parameters.Append(cmd.CreateParameter("txt", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 255, Trim(listtext) & "%"))
        End If
        cmd.CommandText = sqlstr & " order by " & fieldname
        rst = New ADODB.Recordset
        rst.Open(cmd, , ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        Do While Not rst.EOF
            If Not IsDBNull(rst.Fields(0).Value) Then lst.Items.Add(Trim(rst.Fields(0).Value))
            rst.MoveNext()
        Loop
        close_recordsetcommon(rst, 0, 0, False)

        If lst.Items.Count = 0 Then
            If Not avoidshwmsg Then MsgWelrezo("2189", "", "", "")
            Exit Function
        End If
        If PincodeChange And Trim(frmmain.txtname(curtxt).Text) <> "" Then
            If Not Check_ItemInList(Index, curtxt) Then
                Gridfocus = True
                frmmain.txtname(curtxt).Text = ""
                Gridfocus = prevfocus
                Save_AutoSelectIdentification(curtxt, "")
            End If
        End If
        If lst.Items.Count = 1 And Not AvoidAutoselect And Trim(frmmain.txtname(curtxt).Text) = "" Then
            Gridfocus = True
            frmmain.txtname(curtxt).Text = Trim(lst.Items(0))
            Gridfocus = prevfocus
            Save_AutoSelectIdentification(curtxt, "YES")
        End If
        If Showlist Then
            With frmmain.txtname(curtxt)
                lst.Left = .Left
                lst.Top = .Top + .Height
                lst.Width = .Width
            End With
            ' One row of 350 twips an item, between 700 and 2000 twips, as the other drop lists.
            lst.Height = VB6.TwipsToPixelsY(Math.Min(Math.Max(lst.Items.Count * 350, 700), 2000))
            lst.Visible = True
            lst.BringToFront()
            lst.SetSelected(0, True)
        End If
        listloadLocality_postOfice = True
        Exit Function
chkerror:
        Gridfocus = prevfocus
        SpecialErrorMsgLog(Err.Description, "listloadLocality_postOfice", "PinocodeTable =" & Loc_PinTit & ",Pincode =" & pincodestr, Nothing, True, False, False, False, -1)
        close_recordsetcommon(rst, 0, 0, False)
    End Function

End Module
