' Helpers for the DataManager and GST parts of the application. They build "pc?local?network" path
' triples, rewrite the $IMPORTED status of GSTR2B entries held in frmmain.msfg1 cell (7,31),
' compute the April–March financial-year label, check whether an ADODB table has a column, launch
' a DataManager update, keep DMPath.txt mirrored, refresh Pincodes.mdb when its version key
' changes, and split a free-text address into three width-limited fields. Most routines share
' globals such as data_folder_path, curdir1 and the main grid. They report errors through msglog
' and return their default value instead of raising.
Option Strict Off
Option Explicit On

Imports ADODB
Imports Microsoft.Win32.SafeHandles
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports System.Security.Principal
Imports System.IO
Imports System.Security.AccessControl
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Module modFunction3


    ''' <summary>
    ''' Returns "pcname?localpath?networkpath". For a UNC input such as \\PC1\D\Data, the "\\PC1\"
    ''' prefix is removed case-insensitively, leaving D\Data, and a colon goes after the first
    ''' segment, giving "PC1?D:\Data?\\PC1\D\Data". For a local input, this machine's name is used
    ''' and GetNetworkPath supplies the network form.
    ''' </summary>
    Public Function GenerateLocalNtwrkPathStr(ByVal path As String) As String
        Dim slashLenth As Integer
        Dim networkpath, localpath As String
        Dim pcnam, CaerDrive As String

        ' The result is preset to the input, so any error in the handler path returns the path
        ' unchanged.
        GenerateLocalNtwrkPathStr = path

        On Error GoTo ProcError_frmOptn
        localpath = ""
        networkpath = ""
        If isNetworkfold(path) = "NETWORK" Then

            pcnam = CommonObj.GetPcName_fromdll(path)

            networkpath = path
            localpath = Replace(path, "\\" & pcnam & "\", "", , , vbTextCompare)
            slashLenth = InStr(localpath, "\")
            ' If nothing is left after the prefix has no backslash, slashLenth is 0 and Left with
            ' length -1 raises, which lands in the handler and returns the original path.
            localpath = Left(localpath, slashLenth - 1) & ":" & Mid(localpath, slashLenth)
        Else
            pcnam = pcname()
            localpath = path
            networkpath = GetNetworkPath(path)
        End If

        GenerateLocalNtwrkPathStr = pcnam & "?" & localpath & "?" & networkpath
        Exit Function

ProcError_frmOptn:
        msglog(Err.Description & Space$(10) & "GenerateLocalNtwrkPathStr", False, True)
    End Function

    ''' <summary>
    ''' Resets the shared dictionary flag Err_ExportGridDesign_new to "NO". A failure is only
    ''' logged.
    ''' </summary>
    Public Sub globvar_dicnty_set()
        Try
            globvar_Dicnry("Err_ExportGridDesign_new") = "NO"

        Catch ex As Exception
            msglog(Err.Description & Space(10) & "globvar_dicnty_set", False, True)
        End Try
    End Sub
    ''' <summary>
    ''' Runs only for GSTR2B. It lists the software names stored under DLTD_SW_AFT_IMP in column 35
    ''' of that form's group row and asks message 3156. On Yes, every GETALL entry marked $IMPORTED
    ''' is re-marked $DOWNLOADED or $NOTDOWNLOADED depending on whether its file still exists.
    ''' Returns False only when the user cancels; No, no names, other forms and errors all return
    ''' True.
    ''' </summary>
    Public Function if_imprtd_sw_dltd_thn_msg(ByRef FormName As String) As Boolean
        Dim no_dltd_but_imprted_sw As String
        Dim strGetAll, pth As String
        Dim objFSO As Scripting.FileSystemObject
        Dim i As Integer
        Dim splt_a() As String
        Dim Command1 As Integer
        Dim splt_row() As String
        Dim ver_string As String
        Dim msg_id_1, sbfh, mtype As String

        If_imprtd_sw_dltd_thn_msg = True
        On Error GoTo err_

        ver_string = ""
        objFSO = New Scripting.FileSystemObject
        If UCase(Trim(FormName)) = "GSTR2B" Then
            no_dltd_but_imprted_sw = Trim(getSpaceColSpecialStringValues(Trim(frmfbt.msfg1.TextMatrix(GETRowNum_Group(UCase(Trim(FormName)), Nothing, "", Nothing), 35)), "DLTD_SW_AFT_IMP", 0))
            If Trim(no_dltd_but_imprted_sw) <> "" Then
                splt_a = no_dltd_but_imprted_sw.Split(",")
                no_dltd_but_imprted_sw = ""
                For i = LBound(splt_a) To UBound(splt_a)
                    ' Turns the comma list into one bullet line per name, for example "A,B"
                    ' becomes "- A" and "- B" each followed by CRLF.
                    no_dltd_but_imprted_sw = (no_dltd_but_imprted_sw & "- " & splt_a(i) & vbCrLf)
                Next
                splt_a = Nothing

                msg_id_1 = "3156"
                sbfh = "SW_NAMES"
                mtype = ""
                Command1 = MsgWelrezo(msg_id_1, sbfh, no_dltd_but_imprted_sw, mtype)
                If Command1 = vbYes Then

                    strGetAll = frmmain.msfg1.TextMatrix(7, 31)
                    strGetAll = getSpaceColSpecialStringValues(strGetAll, UCase(Trim(FormName)) & "GETALL", 0)
                    If Trim(strGetAll) <> "" Then
                        ' GETALL holds "|"-separated entries whose comma fields start with a
                        ' status and carry a file path in the third field.
                        splt_row = strGetAll.Split("|")
                        For i = LBound(splt_row) To UBound(splt_row)
                            If InStr(1, splt_row(i), "$IMPORTED,", vbTextCompare) > 0 Then
                                splt_a = splt_row(i).Split(",")
                                ' An entry with fewer than three comma fields raises here, and the
                                ' handler leaves the result True.
                                If objFSO.FileExists(splt_a(2)) Then
                                    splt_a(0) = Replace(splt_a(0), "$IMPORTED", "$DOWNLOADED")
                                Else
                                    splt_a(0) = Replace(splt_a(0), "$IMPORTED", "$NOTDOWNLOADED")
                                    ' The path is blanked so the entry no longer points at a
                                    ' missing file.
                                    splt_a(2) = ""
                                End If
                                splt_row(i) = Join(splt_a, ",")
                            End If
                        Next

                        ' The comparison ignores case and outer spaces, so the cell is rewritten
                        ' and GSTSave runs only when a status actually changed.
                        If UCase(Trim(strGetAll)) <> UCase(Trim(Join(splt_row, "|"))) Then
                            ' The cell is re-read because strGetAll now holds only the extracted
                            ' GETALL value, while the setter needs the full cell text.
                            strGetAll = frmmain.msfg1.TextMatrix(7, 31)
                            strGetAll = SetSpaceColSpecialStringValues(Trim(strGetAll), UCase(Trim(FormName)) & "GETALL", Join(splt_row, "|"), 0)
                            frmmain.msfg1.TextMatrix(7, 31) = strGetAll
                            strGetAll = ""
                            GSTSave()
                        End If
                    End If
                    If_imprtd_sw_dltd_thn_msg = True

                ElseIf Command1 = vbCancel Then
                    If_imprtd_sw_dltd_thn_msg = False
                    objFSO = Nothing
                    Exit Function
                End If
            End If
        End If
        objFSO = Nothing
        Exit Function

err_:
        msglog(Err.Description & Space(10) & "if_imprtd_sw_dltd_thn_msg", False, True)
    End Function


    ''' <summary>
    ''' Builds an April-to-March year label. For calendar year Y, months 4 to 12 give "Y-(Y+1)" and
    ''' months 1 to 3 give "(Y-1)-Y". On error it returns an empty string.
    ''' </summary>
    Public Function GetLatestFinancialYear() As String
        Dim curyr, curmonth As String
        GetLatestFinancialYear = ""

        On Error GoTo err_GetLatestFinancialYear
        curyr = ""
        curmonth = ""

        curmonth = VB6.Format(Now, "mm")
        curyr = VB6.Format(Now, "yyyy")
        If Val(curmonth) >= 4 Then
            ' Val(curyr) + 1 is evaluated before the & concatenation, so the second part is the
            ' next year as a number.
            GetLatestFinancialYear = curyr & "-" & Val(curyr) + 1
        Else
            GetLatestFinancialYear = (Val(curyr) - 1) & "-" & curyr
        End If

        Exit Function
err_GetLatestFinancialYear:
        msglog(Err.Description & Space(10) & "GetLatestFinancialYear", False, True)
    End Function

    ''' <summary>
    ''' Opens every row of the table to get its field list and compares each trimmed, uppercased
    ''' field name with the uppercased col_name. col_name itself is not trimmed. Blank arguments or
    ''' any open error give False.
    ''' </summary>
    Public Function chk_col_exist_intable(conTemp As Connection, ByVal table_name As String, ByVal col_name As String) As Boolean
        chk_col_exist_intable = False

        On Error GoTo err_chk_col_exist_intable
        Dim rs1 As ADODB.Recordset
        rs1 = New ADODB.Recordset
        rs1.CursorLocation = CursorLocationEnum.adUseClient

        Dim i As Integer
        If Trim(table_name) <> "" And Trim(col_name) <> "" Then
            rs1.Open("select * from " & table_name, conTemp, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
            For i = 0 To rs1.Fields.Count - 1
                If UCase(Trim(rs1.Fields(i).Name)) = UCase(col_name) Then
                    chk_col_exist_intable = True
                    Exit For
                End If
            Next
        End If
        ' The recordset is passed to the close helper whether or not it was opened, including the
        ' blank-argument case.
        close_recordsetcommon(rs1, 0, 0, True)
        Exit Function
err_chk_col_exist_intable:
        msglog(Err.Description & Space(10) & "chk_col_exist_intable", False, True)
        close_recordsetcommon(rs1, 0, 0, True)
    End Function

    ''' <summary>
    ''' The Try block is empty, so the four ByRef arguments come back exactly as passed. The
    ''' winhidegrid object is only created and released.
    ''' </summary>
    Public Sub Get_Dmfo(ByRef server_used As String, ByRef Server_name As String, ByRef Username As String, ByRef Datapath As String)
        Dim objHideGrid As winhidegrid
        objHideGrid = New winhidegrid

        Try

        Catch ex As Exception
            msglog(Err.Description & Space(10) & "GetDnfo", False, True)
        Finally
            objHideGrid = Nothing
        End Try

    End Sub
    ''' <summary>
    ''' When STaxRunInNW is set, the launcher is not started and message 3191 shows this PC's name.
    ''' Otherwise, with CalledFor 2, it shells the launcher hidden with
    ''' "#FOP$M2|#Update$DATAMANAGER|#UpdateCalledFrom$1|" and then shows message 3128.
    ''' </summary>
    Public Sub CheckForDMUpdate(ByVal DMLauncherPath As String, Optional ByVal CalledFor As Byte = 2)
        Dim tmpstring1 As String
        Try 'Checking for update in DataManager
            If STaxRunInNW = True Then
                MsgWelrezo("3191", "PCName", GetAppPCName(), "")
            Else
                tmpstring1 = "#FOP$M" & CalledFor & "|" & "#Update$DATAMANAGER|" & "#UpdateCalledFrom$1|"
                CheckAndShell(DMLauncherPath, tmpstring1, False, AppWinStyle.Hide, -1, "")
                MsgWelrezo("3128", "", "", "")
            End If
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "CheckForDMUpdate", False, True)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps two copies of DMPath.txt, one in the data folder and one in Mirror_Files. The
    ''' data-folder copy wins whenever it exists; the mirror is only used to restore a missing
    ''' data-folder copy.
    ''' </summary>
    Public Sub CopyModifiedDMPathTxt()
        'copy DMPath.txt if not same from datapath to curdir mirror
        Dim fsrc, ffile As String
        Dim dtm As Date
        Dim dtm_mirr As Date
        Try
            fsrc = data_folder_path & "\" & "DMPath.txt"
            ffile = curdir1 & "\Mirror_Files\" & "DMPath.txt"

            If System.IO.File.Exists(fsrc) = True Then
                dtm = (New System.IO.FileInfo(fsrc)).LastWriteTime
                If System.IO.File.Exists(ffile) = False Then
                    CopyFileNew(fsrc, ffile, True, "CopyModifiedDMPathTxt", 3)
                Else
                    dtm_mirr = (New System.IO.FileInfo(ffile)).LastWriteTime
                    ' Any difference in write time triggers the copy, so an older data-folder file
                    ' still overwrites a newer mirror.
                    If DateTime.Compare(dtm, dtm_mirr) <> 0 Then
                        CopyFileNew(fsrc, ffile, True, "CopyModifiedDMPathTxt", 3)
                    End If
                End If
            Else
                If System.IO.File.Exists(ffile) = True Then
                    CopyFileNew(ffile, fsrc, True, "CopyModifiedDMPathTxt", 3)
                End If
            End If
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "CopyModifiedDMPathTxt", False, True)
        End Try

    End Sub

    ''' <summary>
    ''' Loads DMPath.txt into a hidden grid through FileReadWrite and takes cell (1,1) as the stored
    ''' data path, normalised by GetAppropriatePath. When the file is absent or an error occurs, the
    ''' function is never assigned and returns Nothing.
    ''' </summary>
    Public Function getSQLDataPath() As String
        Dim objwinhid As winhidegrid
        Dim inst_typ() As String
        Dim datpth_mstrtb As String
        Dim DMPath_txt_path, Dm_ins_path As String
        On Error GoTo err_

        objwinhid = New winhidegrid
        ReDim inst_typ(10)
        datpth_mstrtb = ""

        DMPath_txt_path = data_folder_path & "\" & "DMPath.txt"
        If System.IO.File.Exists(DMPath_txt_path) = True Then
            FileReadWrite(DMPath_txt_path, False, TokenStatistics, "", "RA", inst_typ, "", objwinhid, "", "", False, False, "CheckIf_DM_Installed", False, Nothing)

            datpth_mstrtb = objwinhid.TextMatrix(1, 1)
            datpth_mstrtb = GetAppropriatePath(datpth_mstrtb, 0)
            getSQLDataPath = datpth_mstrtb
        Else
            objwinhid = Nothing
            inst_typ = Nothing

        End If

        Exit Function
err_:
        msglog(Err.Description & Space(10) & "getSQLDataPath", False, True)
    End Function
    ''' <summary>
    ''' Only acts when dbmainInLocalAppdata is set. It compares the part of the web-config value
    ''' pincodemdb_verDetails before the first "|" with the versionKey in the first VersionDetails
    ''' row of the local pincode database. If they differ, it copies curdir1\miscdb\Pincodes.mdb
    ''' over the local database.
    ''' </summary>
    Public Sub RecopyMDB_ToAppdata()
        Dim objFSO As Scripting.FileSystemObject
        Dim con_pin As ADODB.Connection
        Dim rs_pin As ADODB.Recordset
        Dim pincodemdb_Recent_versionDetails, versionKey As String
        objFSO = New Scripting.FileSystemObject
        On Error GoTo err_
        con_pin = New ADODB.Connection
        pincodemdb_Recent_versionDetails = ""
        versionKey = ""

        If dbmainInLocalAppdata = True Then
            pincodemdb_Recent_versionDetails = GetWebConfigValue("pincodemdb_verDetails")
            If Trim(pincodemdb_Recent_versionDetails) <> "" Then
                ' If the config value has no "|", InStr gives 0 and Mid with length -1 raises, so
                ' nothing is copied and the error is logged.
                pincodemdb_Recent_versionDetails = Mid(pincodemdb_Recent_versionDetails, 1, InStr(pincodemdb_Recent_versionDetails, "|", CompareMethod.Text) - 1)

                If con_pin.State = 0 Then
                    OpenCon_ReadonlyMdb(con_pin, PinCodemdbPath, False, False, -1, False, False, 2)
                End If

                rs_pin = New ADODB.Recordset
                rs_pin.Open("select * from VersionDetails", con_pin, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockReadOnly)
                If rs_pin.EOF = False Then
                    ' An empty table or a null key leaves versionKey empty, which differs from any
                    ' non-empty config value and forces the copy.
                    If IsDBNull(rs_pin.Fields("versionKey").Value) = False Then
                        versionKey = rs_pin.Fields("versionKey").Value
                    End If
                End If

                If rs_pin.State = 1 Then rs_pin.Close()
                rs_pin = Nothing
                ' The connection is closed before CopyFileNew overwrites the same database file.
                con_pin.Close()

                If versionKey <> pincodemdb_Recent_versionDetails Then
                    CopyFileNew(curdir1 + "\miscdb\Pincodes.mdb", PinCodemdbPath, True, "form_Load_manual", 0)
                End If
            End If
        End If


        Exit Sub
err_:
        objFSO = Nothing
        msglog(Err.Description & Space(10) & "RecopyMDB_ToAppdata", False, True)
        close_recordsetcommon(rs_pin, 0, 0, False)
        close_adodbconnection_common(con_pin)
    End Sub

    ''' <summary>
    ''' Splits an address into flat/door, building and road/street parts through the ByRef
    ''' arguments; the function's own return value is always Nothing. The limits are 15, 60 and 50
    ''' characters out of 125, or 50 each out of 150 when bForSeparateWindow is 1. Each piece
    ''' prefers to break at a line-break marker, then at a comma, then at the last space, as long as
    ''' the remaining text still fits the later fields.
    ''' </summary>
    Public Function Newusr_AddressSplit(ByVal sFullAddress As String, ByRef sFlatDoor As String, ByRef sBuliding As String, ByRef sRoadStreet As String, Optional ByVal bForSeparateWindow As Byte = 0)
        Dim intCnt As Integer
        Dim intTotalLen As Integer
        Dim intLenArr(2) As Integer
        Dim intLen As Integer
        Dim Rem_fulladd As String
        Dim frstcomp As String
        Dim Storevariab As String

        Newusr_AddressSplit = Nothing
        On Error GoTo err

        'Replace new line with symbol ` as user can send one line in many lines
        '//<-User can send one line in many lines, so need to neglect extra space  
        Rem_fulladd = Microsoft.VisualBasic.LTrim(sFullAddress)
        ' Cleanup runs only when the text has CRLFs. Those become "`" markers, and doubled commas
        ' and one trailing comma are removed; single-line input is only left-trimmed.
        If InStr(Rem_fulladd, vbCrLf, CompareMethod.Binary) > 0 Then
            Rem_fulladd = Replace(Rem_fulladd, vbCrLf, "`")
            Rem_fulladd = Replace(Rem_fulladd, ",,", ",")
            Rem_fulladd = Replace(Rem_fulladd, ", , ", ", ")
            Rem_fulladd = Replace(Rem_fulladd, ", , ", ", ")
            Rem_fulladd = Replace(Rem_fulladd, ", , ", ", ")
            If Len(Trim(Rem_fulladd)) <> 0 Then
                If Mid(Trim(Rem_fulladd), Len(Trim(Rem_fulladd)), 1) = "," Then
                    Rem_fulladd = Mid(Trim(Rem_fulladd), 1, Len(Trim(Rem_fulladd)) - 1)
                End If
            End If
        End If


        intTotalLen = 125
        If bForSeparateWindow = 1 Then intTotalLen = 150

        For intCnt = 1 To 3

            If intCnt = 1 Then
                intLen = 15
                If bForSeparateWindow = 1 Then intLen = 50
            ElseIf intCnt = 2 Then
                intLen = 60
                If bForSeparateWindow = 1 Then intLen = 50
            ElseIf intCnt = 3 Then
                intLen = 50
                If bForSeparateWindow = 1 Then intLen = 50
            End If

            ' After subtraction, intTotalLen is the room left for the later fields. In the default
            ' mode it goes 110, then 50, then 0.
            intTotalLen = intTotalLen - intLen


            Storevariab = ""
            frstcomp = ""
            ' For the last field there is no later room, so it simply takes the first intLen
            ' characters and the rest is dropped.
            If intTotalLen = 0 Then
                frstcomp = Mid(Rem_fulladd, 1, intLen)
            ElseIf InStr(1, Rem_fulladd, "`", CompareMethod.Binary) > 0 Then
                Dim str As String
                str = Rem_fulladd
                ' Prefixes grow one "`"-ended segment at a time, and the first one that is within
                ' intLen and leaves a remainder fitting intTotalLen is taken. For example, with 15
                ' and 110, "12A`Rose Apts`MG Road" yields "12A`" because its length of 4 leaves 17
                ' characters.
                While InStr(1, str, "`", CompareMethod.Binary) > 0
                    Storevariab = Storevariab & Mid(str, 1, InStr(1, str, "`", CompareMethod.Binary))
                    str = Mid(str, InStr(1, str, "`", CompareMethod.Binary) + 1)
                    If Len(Rem_fulladd) - Len(Storevariab) <= intTotalLen And Len(Storevariab) <= intLen Then
                        frstcomp = Storevariab
                        Exit While
                    End If
                End While

                ' No segment prefix qualified, so it takes the first intLen characters and backs
                ' up to the last space, unless cutting there would leave too much for the later
                ' fields.
                If frstcomp = "" Then
                    frstcomp = Microsoft.VisualBasic.LTrim(Mid(Rem_fulladd, 1, intLen))
                    If Mid(frstcomp, intLen, 1) <> " " Then
                        If InStr(1, frstcomp, " ", CompareMethod.Binary) > 0 Then
                            Storevariab = Mid(frstcomp, 1, InStrRev(frstcomp, " ", , CompareMethod.Binary))
                            If Len(Rem_fulladd) - Len(Storevariab) <= intTotalLen Then
                                frstcomp = Storevariab
                            End If
                        End If
                    End If

                End If

            ElseIf InStr(1, Rem_fulladd, ",", CompareMethod.Binary) > 0 Then
                Dim str As String
                str = Rem_fulladd
                While InStr(1, str, ",", CompareMethod.Binary) > 0
                    Storevariab = Storevariab & Mid(str, 1, InStr(1, str, ",", CompareMethod.Binary))
                    str = Mid(str, InStr(1, str, ",", CompareMethod.Binary) + 1)
                    If Len(Rem_fulladd) - Len(Storevariab) <= intTotalLen And Len(Storevariab) <= intLen Then
                        frstcomp = Storevariab
                        Exit While
                    End If
                End While

                If frstcomp = "" Then
                    frstcomp = Microsoft.VisualBasic.LTrim(Mid(Rem_fulladd, 1, intLen))
                    If Mid(frstcomp, intLen, 1) <> " " Then
                        If InStr(1, frstcomp, " ", CompareMethod.Binary) > 0 Then
                            Storevariab = Mid(frstcomp, 1, InStrRev(frstcomp, " ", , CompareMethod.Binary))
                            If Len(Rem_fulladd) - Len(Storevariab) <= intTotalLen Then
                                frstcomp = Storevariab
                            End If
                        End If
                    End If
                End If

            ElseIf Len(Rem_fulladd) > intLen Then
                frstcomp = Microsoft.VisualBasic.LTrim(Mid(Rem_fulladd, 1, intLen))
                If Mid(frstcomp, intLen, 1) <> " " Then
                    If InStr(1, frstcomp, " ", CompareMethod.Binary) > 0 Then
                        Storevariab = Mid(frstcomp, 1, InStrRev(frstcomp, " ", , CompareMethod.Binary))
                        If Len(Rem_fulladd) - Len(Storevariab) <= intTotalLen Then
                            frstcomp = Storevariab
                        End If
                    End If
                End If

            Else
                ' Text that already fits is taken whole, leaving nothing for later fields.
                frstcomp = Rem_fulladd
            End If

            ' The remainder is cut using the length before markers are removed, so a trailing "`"
            ' or comma is consumed along with the piece.
            Rem_fulladd = Microsoft.VisualBasic.LTrim(Mid(Rem_fulladd, Len(frstcomp) + 1))

            ' Markers and one trailing comma are stripped only from the stored piece, not from the
            ' remainder.
            frstcomp = Replace(frstcomp, "`", "")
            If InStr(1, frstcomp, ",", CompareMethod.Binary) > 0 Then
                If Mid(frstcomp, Len(frstcomp)) = "," Then
                    frstcomp = Mid(frstcomp, 1, Len(frstcomp) - 1)
                End If
            End If
            frstcomp = Trim(frstcomp)
            If intCnt = 1 Then
                sFlatDoor = frstcomp
            ElseIf intCnt = 2 Then
                sBuliding = frstcomp
            ElseIf intCnt = 3 Then
                sRoadStreet = frstcomp
            End If


        Next intCnt


        Exit Function
err:
        msglog(Err.Description & Space(10) & "Newusr_AddressSplit", False, True)
    End Function

    ''' <summary>
    ''' Wraps a native token handle whose invalid values are 0 and -1, so it is closed through
    ''' CloseHandle when released or finalised.
    ''' </summary>
    Public Class SafeTokenHandle
        Inherits SafeHandleZeroOrMinusOneIsInvalid

        ''' <summary>
        ''' The parameterless constructor lets interop marshaling create the wrapper, and True marks
        ''' the handle as owned and to be released.
        ''' </summary>
        Public Sub New()
            MyBase.New(True)
        End Sub
        ''' <summary>
        ''' Called by the runtime at most once per valid handle. Returning the CloseHandle result
        ''' tells it whether the release succeeded.
        ''' </summary>
        Protected Overrides Function ReleaseHandle() As Boolean
            Return NativeMethods.CloseHandle(MyBase.handle)
        End Function
    End Class
End Module
