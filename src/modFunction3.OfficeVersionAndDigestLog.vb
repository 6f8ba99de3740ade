' Handles several separate maintenance jobs. It removes one assessment year's rows from an Access
' MIS table after making a timestamped copy of the file. It finds the version of an installed
' Office application from the registry, or by automation when the registry lookup fails. It sets
' the shared assessment-year globals, reads a flagged cell from a grid, and posts an encrypted
' digest log to a web service. set_assyear_var fills AssYear and ay_First_part, and
' Uploaddigestlog_toweb reads both for its form-name check and the AY field, so set_assyear_var
' has to run first. Every routine logs its own errors to msglog with its name appended.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.Win32
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports ADODB
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic.PowerPacks
Imports TelvaNix.modTB
Partial Module modFunction3

    ''' <summary>
    ''' Runs only when Val(ibatch) is from 1 to 1262; non-numeric text gives 0 and does nothing. The
    ''' caller opens TempConMIS and keeps ownership of it; this routine never closes it.
    ''' </summary>
    Public Sub VC_DeleteNonApplicableRowsFromMIS(ByVal ibatch As String, ByVal MISPath As String, ByVal TempConMIS As ADODB.Connection)
        On Error GoTo ErrHandler

        Dim mbParent As String
        Dim fs As Scripting.FileSystemObject
        Dim TempRsMIS As ADODB.Recordset
        TempRsMIS = New ADODB.Recordset
        fs = New Scripting.FileSystemObject
        Dim rslocal As Boolean = False
        Dim isVCassigned As Boolean
        If Val(ibatch) > 0 And Val(ibatch) < 1263 Then

            ' A forward-only, read-only probe used only to learn whether any matching row exists.
            ' It is closed straight away so the later DELETE runs on the same connection without
            ' an open cursor.
            TempRsMIS.Open("select * from MIS23 where Asstyear= '2012-2013'", TempConMIS, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockReadOnly)
            If Not TempRsMIS.EOF Then
                rslocal = True
            End If
            TempRsMIS.Close()
            TempRsMIS = Nothing

            If rslocal Then
                ' The file copy is made only when bit 0 of DatabaseType is clear. When that bit is
                ' set, the rows are deleted with no backup copy.
                If (modFunction2.DatabaseType And 1) <> 1 Then
                    Dim BackupFolderPath As String = GetBackUpFolderPath()

                    If fs.FileExists(MISPath) Then
                        mbParent = fs.GetParentFolderName(MISPath)

                        If VB.Trim(BackupFolderPath) <> "" Then '  if backupfolder is other than "programfiles"
                            If fs.FolderExists(BackupFolderPath & "\buck1\user_info") Then  'if default user_info exists in backupfolder
                                If CopyFileNew(MISPath, BackupFolderPath & "\buck1\user_info\CommonMIS_1213Removed_" & Format(Now, "dd-MMM-yyyy hh.mm.ss tt") & ".mdb", True, "VC_DeleteNonApplicableRowsFromMIS", 0) = True Then
                                    isVCassigned = True
                                End If
                            End If
                        End If

                        ' isVCassigned stays False if the backup path is blank, the folder is
                        ' missing, or CopyFileNew returned False; the copy then goes beside the
                        ' MIS file.
                        If isVCassigned = False Then
                            CopyFileNew(MISPath, mbParent & "\CommonMIS_1213Removed_" & Format(Now, "dd-MMM-yyyy hh.mm.ss tt") & ".mdb", True, "VC_DeleteNonApplicableRowsFromMIS", 0)
                        End If

                    End If
                End If

                ' The delete runs whether or not the fallback copy succeeded, because its return
                ' value is not checked.
                TempConMIS.Execute("delete from MIS23 where Asstyear= '2012-2013'")
            End If
        End If

        fs = Nothing


        Exit Sub
' If the failure happens after the probe was closed, TempRsMIS is already Nothing when it is
' handed to close_recordsetcommon.
ErrHandler:
        fs = Nothing
        msglog(Err.Description & Space(10) & "VC_DeleteNonApplicableRowsFromMIS", False, True)
        close_recordsetcommon(TempRsMIS, 0, 0, True)
    End Sub
    ''' <summary>
    ''' Looks up the ProgID's CLSID, then that CLSID's LocalServer32 executable path. It reads the
    ''' file's major version number and maps it to a display name.
    ''' </summary>
    Public Function Get_MSoffice_version(ByRef sProgId As String) As String
        On Error GoTo End_sub
        Dim lret As Integer, hKey As Integer, lDataSize As Integer
        Dim CLSID As String = "", sLocalSrv As String
        Dim objOfficeApp As Object
        Dim Mainoffice_version_Num As Integer
        Dim office_version As String = ""
        Get_MSoffice_version = ""
        ''************To find the office version
        ''Open the specified Key and get its handle.
        objOfficeApp = Nothing
        Dim fs As Scripting.FileSystemObject
        fs = New Scripting.FileSystemObject
        ' Opens HKLM\Software\Classes\<ProgID>\CLSID. The default value of that key holds the
        ' CLSID string.
        lret = RegOpenKeyEx(HKEY_LOCAL_MACHINE, "Software\Classes\" & sProgId & "\CLSID", 0, _
                            63, hKey)

        If lret = ERROR_SUCCESS Then

            ''Find out the CLSID for this ProgID
            lret = RegQueryValueEx(hKey, "", 0, 1, "", lDataSize)
            ' The first query, with an empty buffer, only returns the needed size in lDataSize.
            ' The buffer is sized from that, and the trailing null is cut afterwards.
            CLSID = Space(lDataSize)
            ''Make room before reading data.
            lret = RegQueryValueEx(hKey, "", 0, 1, CLSID, lDataSize)

            ''Remove last null character.
            CLSID = Left(CLSID, lDataSize - 1)
            Call RegCloseKey(hKey)
        End If

        ''Get server information for this CLSID
        lret = RegOpenKeyEx(HKEY_LOCAL_MACHINE, "Software\Classes\CLSID\" & CLSID & _
                            "\LocalServer32", 0, 63, hKey)
        If lret = ERROR_SUCCESS Then

            ''CLSID for installed product ( if > 1 )
            lret = RegQueryValueEx(hKey, "", 0, 1, "", lDataSize)

            ''Location of the server file 
            sLocalSrv = Space(lDataSize)
            lret = RegQueryValueEx(hKey, "", 0, 1, sLocalSrv, lDataSize)
            Call RegCloseKey(hKey)

            ''Trim server to get full path
            sLocalSrv = Left(sLocalSrv, lDataSize - 1)
            ' LocalServer32 often holds a quoted path followed by switches. For example,
            ' "C:\dir\APP.EXE" /automation is cut at the ".EXE" position + 4, which keeps the
            ' closing quote; the quotes on both ends are then stripped. An unquoted path keeps one
            ' trailing space, which Trim removes.
            If InStr(1, UCase(sLocalSrv), ".EXE") > 0 Then
                sLocalSrv = Trim(Mid(sLocalSrv, 1, InStr(1, UCase(sLocalSrv), ".EXE") + 4))
            End If
            If InStr(1, sLocalSrv, Chr(34)) = 1 Then
                sLocalSrv = Mid(sLocalSrv, 2)
            End If
            If InStrRev(sLocalSrv, Chr(34)) = Len(sLocalSrv) Then
                sLocalSrv = Mid(sLocalSrv, 1, Len(sLocalSrv) - 1)
            End If
            ' GetFileVersion gives an empty string for a file with no version resource, and the
            ' function then returns the not-installed message at once.
            office_version = fs.GetFileVersion(sLocalSrv)
            If office_version = "" Then
                Return "No Microsoft Office software installed"
            End If

            If InStr(1, office_version, ".") > 0 Then
                Mainoffice_version_Num = Val(VB.Mid(office_version, 1, InStr(1, office_version, ".") - 1))

            End If
        Else
            ''If Regestry key gets affected due to any reasons then office version taking from the normal way(using coding)
            On Error GoTo errhand
            ' The fallback starts the application through automation to read its Version property.
            ' Excel goes through the CreateExcelappObject helper; Word and Access go through
            ' CreateObject.
            If InStr(1, UCase(sProgId), "EXCEL") > 0 Then
                CreateExcelappObject(objOfficeApp)
                office_version = objOfficeApp.version
            ElseIf InStr(1, UCase(sProgId), "WORD") > 0 Then
                objOfficeApp = CreateObject("Word.Application")
                office_version = objOfficeApp.version

            ElseIf InStr(1, UCase(sProgId), "ACCESS") > 0 Then
                objOfficeApp = CreateObject("Access.Application")
                office_version = objOfficeApp.version
            End If
            If InStr(1, office_version, ".") > 0 Then
                Mainoffice_version_Num = Val(VB.Mid(office_version, 1, InStr(1, office_version, ".") - 1))

            End If
            objOfficeApp.Quit()
            objOfficeApp = Nothing

' Reached both after an error and by falling through on success, so Err.Number > 0 tells the two
' apart. If the major version was already parsed, the Select below still overwrites "not
' installed".
errhand:
            If Err.Number > 0 Then
                Get_MSoffice_version = "not installed"
                msglog(Err.Description & Space(10) & "Get_MSoffice_version", False, True)
            End If
            ' Puts the outer handler back for the mapping step.
            On Error GoTo End_sub
        End If
        ' Zero keeps whatever text is already set. Only Excel and Word ProgIDs get product names.
        ' Major 13, and 1 to 7, fall to Case Else; an Access ProgID with a mapped major version
        ' returns an empty string.
        If Mainoffice_version_Num > 0 Then
            Select Case Mainoffice_version_Num
                Case 8
                    If InStr(1, UCase(sProgId), "EXCEL") > 0 Then
                        Get_MSoffice_version = "Microsoft Excel 97"
                    ElseIf InStr(1, UCase(sProgId), "WORD") > 0 Then
                        Get_MSoffice_version = "Microsoft Word 97"
                    End If
                Case 9
                    If InStr(1, UCase(sProgId), "EXCEL") > 0 Then
                        Get_MSoffice_version = "Microsoft Excel 2000"
                    ElseIf InStr(1, UCase(sProgId), "WORD") > 0 Then
                        Get_MSoffice_version = "Microsoft Word 2000"
                    End If
                Case 10
                    If InStr(1, UCase(sProgId), "EXCEL") > 0 Then
                        Get_MSoffice_version = "Microsoft Excel 2002"
                    ElseIf InStr(1, UCase(sProgId), "WORD") > 0 Then
                        Get_MSoffice_version = "Microsoft Word 2002"
                    End If
                Case 11
                    If InStr(1, UCase(sProgId), "EXCEL") > 0 Then
                        Get_MSoffice_version = "Microsoft Excel 2003"
                    ElseIf InStr(1, UCase(sProgId), "WORD") > 0 Then
                        Get_MSoffice_version = "Microsoft Word 2003"
                    End If
                Case 12
                    If InStr(1, UCase(sProgId), "EXCEL") > 0 Then
                        Get_MSoffice_version = "Microsoft Excel 2007"
                    ElseIf InStr(1, UCase(sProgId), "WORD") > 0 Then
                        Get_MSoffice_version = "Microsoft Word 2007"
                    End If
                Case 14
                    If InStr(1, UCase(sProgId), "EXCEL") > 0 Then
                        Get_MSoffice_version = "Microsoft Excel 2010"
                    ElseIf InStr(1, UCase(sProgId), "WORD") > 0 Then
                        Get_MSoffice_version = "Microsoft Word 2010"
                    End If
                Case 15
                    If InStr(1, UCase(sProgId), "EXCEL") > 0 Then
                        Get_MSoffice_version = "Microsoft Excel 2013"
                    ElseIf InStr(1, UCase(sProgId), "WORD") > 0 Then
                        Get_MSoffice_version = "Microsoft Word 2013"
                    End If
                Case Is > 15
                    If InStr(1, UCase(sProgId), "EXCEL") > 0 Then
                        Get_MSoffice_version = "Microsoft Excel >2013"
                    ElseIf InStr(1, UCase(sProgId), "WORD") > 0 Then
                        Get_MSoffice_version = "Microsoft Word >2013"
                    End If
                Case Else
                    Get_MSoffice_version = "Unknown Microsoft Office version installed"
            End Select
        End If
        Exit Function
' Logs the error and returns whatever text was assigned before it.
End_sub:
        msglog(Err.Description & Space(10) & "Get_MSoffice_version", False, True)
    End Function
    ''' <summary>
    ''' Sets ay_First_part to Val of the first four characters. "1234-35" gives 1234; text that does
    ''' not start with digits gives 0.
    ''' </summary>
    Public Sub set_assyear_var(ByVal str_assyear As String)
        On Error GoTo ErrHandler
        AssYear = Trim(str_assyear)
        ay_First_part = Val(VB.Mid(AssYear, 1, 4))
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "set_assyear_var", False, True)
    End Sub
    ''' <summary>
    ''' Header cell (0,27) holds an IGNDIFF setting written as key|column. "ABC|12" searches for ABC
    ''' to find the row and returns the trimmed text at that row in column 12. Rownum and colnum are
    ''' passed back to the caller. colnum is set even when the row search returns -1, in which case
    ''' the result is "".
    ''' </summary>
    Public Function get_IgntaxDiff(ByVal msfg As AxwingridCAERPV1.Axwingrid, Optional ByRef Rownum As Integer = 0, Optional ByRef colnum As Integer = 0) As String
        Dim IgntaxDiff As String
        Dim sgnddiff As String
        On Error GoTo errhand
        get_IgntaxDiff = ""
        IgntaxDiff = UCase(Trim(getSpaceColSpecialStringValues(Trim(msfg.get_TextMatrix(0, 27)), "IGNDIFF", 0)))
        If IgntaxDiff <> "" Then
            ' A value with no "|" makes Mid get a negative length and raise an error. A
            ' non-numeric column part makes CShort fail. Both cases end in errhand and return "".
            sgnddiff = VB.Mid(IgntaxDiff, 1, InStr(1, IgntaxDiff, "|") - 1)
            colnum = CShort(VB.Mid(IgntaxDiff, InStr(1, IgntaxDiff, "|") + 1))
            Rownum = searchforindex(msfg, sgnddiff, 0, 0, False, 1, "")
            If Rownum <> -1 Then
                Return Trim(msfg.get_TextMatrix(Rownum, colnum))
            End If

        End If
        Exit Function
errhand:
        get_IgntaxDiff = ""
        msglog(Err.Description & Space(10) & "get_IgntaxDiff", False, True)
    End Function
    ''' <summary>
    ''' Builds a pipe-separated list of #KEY$value fields, with most values passed through
    ''' AsciiEncrypt. It posts the list through ReturnUpdatelogid_FromWebService, then uses the
    ''' response to queue failed digest logs and update the stored file count.
    ''' </summary>
    Public Sub Uploaddigestlog_toweb(ByVal digestvalue As String, ByVal block_FormName As String, ByVal JsonPath As String, ByVal digestlogreq As Boolean, ByVal avoidxmlgencount_toweb As Byte, ByVal avoiddigetscount_toweb As Byte)
        On Error GoTo errhand
        Dim PostServer As String
        Dim str_response As String = ""
        Dim CRCNumber As String
        Dim winHDkey As String
        Dim objMD5 As New MD5Hash
        Dim FilecountStr As String = ""  ' Avoiding wrongly write to txt in generate xml
        Dim Uploadfilename As String = ""
        Dim sformulaname As String
        Dim getresult As String
        Dim fs As Scripting.FileSystemObject
        fs = New Scripting.FileSystemObject
        ' For the non-GST product and an ay_First_part range, ITR form names are checked with a
        ' grid formula on frmmain.msfg1.
        If GST_Software = 0 Then
            If ay_First_part >= "2020" And ay_First_part <= "2023" Then
                ''ITR form only allows updated return
                If InStr(1, block_FormName, "ITR", CompareMethod.Text) > 0 Then
                    ' The formula gives "Updated Return" when field X says so or when the form-1
                    ' field holds the 139(8A) updated-return text. Otherwise it gives a revised,
                    ' defective, rectified or original label, or a numeric code for years before
                    ' 2013.
                    sformulaname = "S#$X={[GETVALF(@0.03.00.00.00.00IN3)]}," & _
                                   "$Y={[GETVALF(@0.03.00.00.00.00IN4)]}," & _
                                   "$Z={[GETVALF(@0.07.00.00.00.00IN9)]}" & _
                                   "E#[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]<2013)?" & _
                                   "[IF($X=Revised)?" & _
                                   "[IF($Y=Rectified)?3" & _
                                   ":2]:[IF($Y=Rectified)?1" & _
                                   ":0]]" & _
                                   ":[IF($X=Updated Return)?Updated Return" & _
                                   ":[IF([FORM1GETVALF(@1.04.01.00.00.00IN2)]=139(8A) - Updated return)?Updated Return" & _
                                   ":[IF($X=Revised)?[IF($Z=Defective)?Revised_Defective" & _
                                   ":[IF($Y=Rectified)?Revised_Rectified" & _
                                   ":Revised]]" & _
                                   ":[IF($Z=Defective)?Defective" & _
                                   ":[IF($Y=Rectified)?Rectified" & _
                                   ":Original]]]]]]"
                    getresult = get_result_from_formula(frmmain.msfg1, sformulaname)
                    If UCase(Trim(getresult)) = "UPDATED RETURN" Then
                        ' The "U" suffix is carried into the FORMNAME field and into
                        ' updatefilecount.
                        block_FormName = block_FormName & "U"
                    End If

                End If
            End If
        End If
        ''Addded to avoid sending undisposed instances(due to Digest log stop) while excel prog winword.exe & excel.exe 
        If BigFirmLic > 0 Then Exit Sub
        ' The checksum of the file at JsonPath is sent, encrypted, as CRCNUMBER.
        CRCNumber = objMD5.GetCRC(JsonPath)
        ' Reads the disk serial through RetHD_SlNo only when the current path is local and a
        ' registration file path is known. Otherwise it uses the Windows-drive key.
        If Not CurPathIsNetwork(curdir1) And Trim(CommonObj.get_regFilePath_fromDll) <> "" Then
            winHDkey = RetHD_SlNo(1, 0, "")
        Else
            winHDkey = GetWindowsDrive_HDKey()
        End If

        PostServer = "#DIGESTVALUE$" & AsciiEncrypt(digestvalue, 0, "Uploaddigestlog_toweb") & "|" & _
            "#PCNAME$" & AsciiEncrypt(pcname(), 0, "Uploaddigestlog_toweb") & _
            "|#USERNAME$" & AsciiEncrypt(Get_PC_UserName(), 0, "Uploaddigestlog_toweb") & _
            "|#HDKEYVALUE$" & AsciiEncrypt(winHDkey, 0, "Uploaddigestlog_toweb") & _
            "|#LOCALPCTIME$" & AsciiEncrypt(Format(Now, "dd-MMM-yyyy hh:mm:ss tt"), 0, "Uploaddigestlog_toweb") & _
            "|#MACADDRESS$" & AsciiEncrypt(MACaddress, 0, "Uploaddigestlog_toweb") & _
            "|#FORMNAME$" & AsciiEncrypt(block_FormName, 0, "Uploaddigestlog_toweb") & _
            "|#SLNO$" & AsciiEncrypt(frmmain.Label1(13).Text, 0, "Uploaddigestlog_toweb") & _
            "|#AY$" & AsciiEncrypt(AssYear, 0, "Uploaddigestlog_toweb")


        ' Fields added later are appended in the same "|#KEY$value" form. DIGESTLOGREQ,
        ' XMLGENCOUNTREQ, UploadFormName and both batch numbers are sent without encryption.
        If digestlogreq And GST_Software = 0 Then PostServer = PostServer & "|#DIGESTLOGREQ$YES"

        ''For Current Year, if product is GST send as GST to Android app
        If GST_Software = 1 Then
            PostServer = PostServer & "|#PRODUCT$" & AsciiEncrypt("GST", 0, "Uploaddigestlog_toweb")
        Else
            PostServer = PostServer & "|#PRODUCT$" & AsciiEncrypt("SARAL", 0, "Uploaddigestlog_toweb")
        End If

        ''changed on 28-11-2017
        updatefilecount(block_FormName, Uploadfilename, FilecountStr)
        'XMLGENCOUNTREQ
        If Trim(Uploadfilename) <> "" Then
            PostServer = PostServer & "|#XMLGENCOUNTREQ$YES"
            PostServer = PostServer & "|#UploadFormName$" & Uploadfilename

            ''for 'G' product allow only digestvalue Default form and without rectification, Updated return forms
        Else
            ' For the GST product, a form with no upload file name ends here and nothing is
            ' posted.
            If GST_Software = 1 Then Exit Sub
        End If
        ' The trailing "|" closes CRCNUMBER so that SOFTWARE_BATCHNO can follow directly.
        PostServer = PostServer & "|#BATCHNO$" & batchno & "|#CRCNUMBER$" & AsciiEncrypt(CRCNumber, 0, "Uploaddigestlog_toweb") & "|"

        PostServer = PostServer & "#SOFTWARE_BATCHNO$" & batchno & "|"

        ' The web call is skipped only when both flags are non-zero. str_response then stays
        ' empty, so every getArgColVal test below fails.
        If avoidxmlgencount_toweb = 0 Or avoiddigetscount_toweb = 0 Then
            str_response = ReturnUpdatelogid_FromWebService(PostServer)
        End If

        ' A digest log the server did not confirm is kept as a new row in MDIItax.Msfg_digestlog,
        ' holding the full post string. The grid's Tag is set to LOADED.
        If digestlogreq Then
            If getArgColVal("DIGESTLOG", str_response) <> "SUCCESS" Then
                MDIItax.Msfg_digestlog.AddItem("")
                MDIItax.Msfg_digestlog.set_TextMatrix(MDIItax.Msfg_digestlog.Rows - 1, 0, PostServer)
                MDIItax.Msfg_digestlog.Tag = "LOADED"
            End If
        End If

        ' avoidxmlgencount_toweb = 1 updates the local count without a server SUCCESS. Other
        ' non-zero values count only when the server confirms.
        If getArgColVal("XMLGENCOUNT", str_response) = "SUCCESS" Or avoidxmlgencount_toweb = 1 Then

            ' The text upload count is written only when CheckWebfeatureBlocked_new returns True.
            If CheckWebfeatureBlocked_new("AVOID_RETURNUPLOADCOUNT", "UPLOADCOUNT", False, "") = True Then
                update_uploadcount_totxt("Generate_" & AssYear, Uploadfilename)
            End If
            ' FilecountStr is saved to the GST component store, or to cell (6,34) of
            ' frmmain.msfg1, before the file-edit flags are reset.
            If GST_Software = 1 Then
                readwrite_GSTcomp("W", 2, 3, "", FilecountStr, "", 0, Nothing, "")
            Else
                frmmain.msfg1.set_TextMatrix(6, 34, FilecountStr)
            End If

            setflags_forfile_edit(False)
        End If

        Exit Sub
' Any grid rows or counts already written before the error stay in place.
errhand:
        msglog(Err.Description & Space(10) & "Uploaddigestlog_toweb", False, True)

    End Sub
End Module
