' Removes flagged rows from a grid during a version conversion, reads this PC's MAC address,
' builds a tooltip for space columns and checks the registration type. Row removal starts at a
' category row found from a recordset value, removes rows in that block whose column 9 is "0", and
' then either recalculates formulas at once or queues the next block's row value in a
' "|"-separated pending list. The MAC lookup refreshes a text file through an external helper at
' most once per day and reads the file on later calls. Registration answers come from CommonObj.
#Region "Imports"

Imports ADODB
Imports System.Drawing.Imaging
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.VisualBasic.Compatibility

#End Region

Partial Module modFunction3


    ''' <summary>
    ''' Removes rows in the block that matches rsvmc("row"), keeping rows whose column 9 is not "0",
    ''' and sets VersionCon_FileSave to 1 if any row is removed. When the loop ends, TRow points at
    ''' the first row after the block, or at Rows.
    ''' </summary>
    Public Sub VC_Del_Flexrows__NotSrcwse_Mainwind(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef ErrWhileMinorVerConv As Byte, ByRef VersionCon_FileSave As Byte, ByRef PF_Pending_MAIN As String, ByRef rstsecondary As ADODB.Recordset, ByRef rsvmc As ADODB.Recordset, ByVal extraarg As String)
        ' Count is local, so it keeps its value across each Resume in the handler and limits
        ' retries to three per call.
        On Error GoTo Errhand
        Dim Count As Byte
        Dim TRow As Integer
        TRow = searchforcategory(msfg1, rsvmc("row").Value, 0, 1, "")
        ' A zero result from searchforcategory skips all work, including the header recount and
        ' formula handling.
        If TRow Then
            If Not IsDBNull(rsvmc("row").Value) Then
                ' RemoveItem shifts the next row up into TRow, so TRow only advances when a row is
                ' kept. The loop runs while a row is left and column 14 still holds the same row value.
                While TRow <= msfg1.Rows - 1 AndAlso msfg1.get_TextMatrix(TRow, TokenSessionReference) = rsvmc("row").Value
                    If msfg1.get_TextMatrix(TRow, 9) = "0" Then
                        VersionCon_FileSave = 1
                        ModFilter.ChkRemovalRow(msfg1, TRow, "versionminorconversion2")
                        msfg1.RemoveItem(TRow)
                    Else
                        TRow = TRow + 1
                    End If
                End While
            End If
            ' The recount runs on frmmain.msfg1, not on the msfg1 argument.
            Call getheadstartrows(frmmain.msfg1, False)
            If ay_First_part < 2015 Then
                ' Processformula_calledproc is set only around the call so processformula can see
                ' its caller, then cleared.
                Processformula_calledproc = "VC_Del_Flexrows__NotSrcwse_Mainwind"
                processformula(msfg1, TRow, False, False, False, False, False, False, "", 0)
                Processformula_calledproc = ""
            Else
                ' The pending list is "|"-separated, so both sides are wrapped in "|" to match
                ' whole entries, case-insensitively. For example, "A" is found in "|A|B|", but
                ' "AB" is not. A category at the grid's end has no next row, so nothing is queued.
                If TRow <= msfg1.Rows - 1 AndAlso InStr(1, "|" & PF_Pending_MAIN & "|", "|" & msfg1.get_TextMatrix(TRow, TokenSessionReference) & "|", vbTextCompare) = 0 Then
                    PF_Pending_MAIN = PF_Pending_MAIN & "|" & msfg1.get_TextMatrix(TRow, TokenSessionReference)
                End If
            End If
        End If
        Exit Sub
Errhand:
        ' Resume runs the failing statement again after a one-second wait, up to three times.
        ' After that the conversion is marked failed, and the secondary recordset is closed if
        ' open. Both recordsets are set to Nothing through ByRef, so the caller's variables are
        ' cleared as well.
        If Count < 3 Then
            Count = Count + 1
            Sleep(1000)
            SpecialErrorMsgLog(Err.Description, "VC_Del_Flexrows__NotSrcwse_Mainwind", extraarg & "retry:" & Count, Nothing, True, True, False, False, -1)
            Resume
        Else
            ErrWhileMinorVerConv = 1
            SpecialErrorMsgLog(Err.Description, "VC_Del_Flexrows__NotSrcwse_Mainwind", extraarg, Nothing, True, True, False, False, -1)
            rsvmc = Nothing
            If rstsecondary.State = 1 Then
                rstsecondary.Close()
            End If
            rstsecondary = Nothing
            versionopenflag = False
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Unless this is the first visible copy with onlyshell set, the method only reads
    ''' PCDetails.txt. Otherwise it relaunches ReportToWeb.exe when the stored date is empty or
    ''' older than today. That call then returns without reading a MAC, so a later call picks up the
    ''' new file.
    ''' </summary>
    Public Sub getcurpcmacaddress(Optional ByVal onlyshell As Boolean = True)
        Dim ExceFL As String, bolcurm As Boolean
        Dim statu As String
        On Error GoTo Errhand
        statu = ""
        Dim fso As New Scripting.FileSystemObject
        Dim FileNo As Integer
        Dim compmacpath As String
        compmacpath = "PCDetails.txt"
        compmacpath = GetFileOriginalPath(compmacpath, False)
        If onlyshell = True And IsFirtsCopyOpen = 1 And ExeRunningInHiddenMode = 0 Then
            GetCompInfoFromGrid(MDIItax.Msfg_UserInfo, "MAC_REPORTTOWEB", statu, "", Nothing)
            If Trim(statu) = "" Then
                bolcurm = True
            Else
                ' Formatting both dates as day strings drops the time. If the stored date is
                ' yesterday the difference is 1, so the file is refreshed. Today or a future date
                ' gives 0 or less, so no refresh happens.
                If DateDiff(DateInterval.Day, CDate(VB6.Format(CDate(statu), "dd-mmm-yyyy")), CDate(VB6.Format(Today, "dd-mmm-yyyy"))) > 0 Then
                    bolcurm = True
                End If
            End If
            If bolcurm Then
                statu = VB6.Format(Today, "dd-mmm-yyyy")
                SaveCompInfoToGrid(MDIItax.Msfg_UserInfo, "MAC_REPORTTOWEB", statu, "", Nothing, False, False, False)
                ' The old file is deleted before the helper runs, so a stale file can't be read if
                ' the helper fails to write a new one.
                If (fso.FileExists(compmacpath)) Then
                    DeleteFileNew(compmacpath, "getcurpcmacaddress", "")
                End If
                ExceFL = "#ACTION$GETCURPCMAC|#FILEPATH$" & compmacpath & "|"
                CheckAndShell(curdir1 & "\SupportPrg\ReportToWeb\ReportToWeb.exe", ExceFL, False, AppWinStyle.NormalFocus, -1, "")
                Exit Sub
            End If
        End If
        If (fso.FileExists(compmacpath)) Then
            FileNo = FreeFile()
            FileOpen(FileNo, compmacpath, OpenMode.Input, OpenAccess.Default, OpenShare.Shared)
            Dim s As String
            Dim ExisChance As Integer
            ExisChance = FileNo
            ' Only the first line is read, and MAC is taken from it with getArgColVal.
            s = LineInput(FileNo)
            FileClose(FileNo)
            ' FileNo is reset so the handler does not close the file a second time.
            FileNo = 0
            ExisChance = 0
            If Not (Trim(s) = "") Then
                MACaddress = getArgColVal("MAC", s)
            End If
        End If
        Exit Sub

Errhand:
        msglog(Err.Description & Space(TokenStatistics) & "getcurpcmacaddress", False, True)
        If FileNo <> 0 Then FileClose(FileNo)
    End Sub

    ''' <summary>
    ''' ColNo and RowNo are ByRef, so a -1 default is replaced with colsel and rowsel in the
    ''' caller's variables too.
    ''' </summary>
    Public Function ReturnToolTipText_Spacescolumn(ByVal msfg1 As Object, Optional ByRef ColNo As Integer = -1, Optional ByRef RowNo As Integer = -1) As String
        Dim varlooplen As Integer
        Dim messagetostringarr() As String
        Dim columnlen As Integer
        Dim ReturnString As String
        Dim msgreply As String
        Dim SpaceColNo As String
        ReturnToolTipText_Spacescolumn = ""
        On Error GoTo Errhand
        ReturnString = ""
        If ColNo = -1 Then ColNo = colsel
        If RowNo = -1 Then RowNo = rowsel
        Dim token() As String
        Dim varvaluelen As Integer
        ' Column 27 holds "^"-separated texts, and column TokenRestrictedSids holds a comma list
        ' of column numbers. The text at the same index as ColNo is used. For example, list "3,5"
        ' with texts "A^B" and ColNo 5 gives index 1, so "B".
        If InStr(1, msfg1.get_TextMatrix(RowNo, 27), "$%TM$%", vbTextCompare) > 0 Then
            SpaceColNo = getSpaceColSpecialStringValues(msfg1.get_TextMatrix(RowNo, 27), "TM", 0)
            If Not Trim(SpaceColNo) = "" Then
                token = Split(SpaceColNo, "^")
                If SpaceColNo = "" Then
                    varvaluelen = -1
                Else
                    varvaluelen = UBound(token)
                End If
                messagetostringarr = Split(msfg1.get_TextMatrix(RowNo, TokenRestrictedSids), ",")
                If (msfg1.get_TextMatrix(RowNo, TokenRestrictedSids)) = "" Then
                    columnlen = -1
                Else
                    columnlen = UBound(messagetostringarr)
                End If
                For varlooplen = 0 To columnlen
                    ' Val makes the match numeric, so " 5" in the list matches column 5.
                    If (CDbl(ColNo) = Val(messagetostringarr(varlooplen))) Then
                        ReturnString = Trim(token(varlooplen))
                        Exit For
                    End If
                Next
                If Trim(ReturnString) <> "" Then
                    ' msgreply is preset to "YES". The function returns a non-empty value only
                    ' when MsgWelrezo changes it to something other than YES.
                    msgreply = "YES"
                    Call MsgWelrezo(ReturnString, "", "", msgreply)
                    If UCase(Trim(msgreply)) = "YES" Then
                    Else
                        ReturnToolTipText_Spacescolumn = Trim(msgreply)
                    End If
                End If
            End If
        End If
        Exit Function
Errhand:
        msglog(Err.Description & Space(TokenStatistics) & "ReturnToolTipText_Spacescolumn", False, True)
    End Function

    Public Function getinstalled_productinapp_path(Optional ByVal apppath As String = "") As String
        On Error GoTo Errhand
        ' On error the handler logs the message and the function returns Nothing.
        getinstalled_productinapp_path = CommonObj.getinstalled_productinapp_path_fromDll(apppath)
        Exit Function
Errhand:
        msglog(Err.Description & Space(TokenStatistics) & "getinstalled_productinapp_path", False, True)
    End Function

    Public Function isGSTonlyreg() As Boolean
        On Error GoTo Errhand
        ' Returns True only when neither the current nor the previous year's registration option
        ' is 2 or 3, and the GST option is 1 in either year. For example, options 1 and 0 with GST
        ' 1 give True, while option 2 gives False. And does not short-circuit, so every getter is
        ' called.
        If (CommonObj.get_reg_option_fromDll <> 2) And (CommonObj.get_reg_option_fromDll <> 3) And (CommonObj.get_PrevYearReg_Option_fromDll <> 2) And (CommonObj.get_PrevYearReg_Option_fromDll <> 3) And ((CommonObj.get_GST_reg_option_fromDll = 1) Or (CommonObj.get_PrevYearGST_reg_option_fromDll = 1)) Then
            Return True
        End If
        Exit Function
Errhand:
        msglog(Err.Description & Space(TokenStatistics) & "isGSTonlyreg", False, True)
    End Function

End Module
