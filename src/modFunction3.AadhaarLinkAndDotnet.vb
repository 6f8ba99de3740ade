Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Imports ADODB
Imports VB = Microsoft.VisualBasic
Imports System.Security.Cryptography
Imports System.Math
Imports System
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.PowerPacks
Imports System.ServiceModel

Partial Module modFunction3
	
    ''' <summary>
    ''' Runs its update at most once per setting store. A stored marker of "YES" or "NOERROR" skips
    ''' all work, and any other value lets it go ahead. If an exception escapes, no marker is saved,
    ''' so the next call tries again.
    ''' </summary>
    Public Sub Remove_identific_from_static()
        Try
            Dim Panstrinbracket As String = ""
            Dim Panstrinbracket_notfound As String = ""
            Dim contafter2ndcheck As String = ""
            Dim res As String = ""
            Dim tempconmis As New ADODB.Connection
            Dim args As String = ""
            Dim msfg_ptr As AxwingridCAERPV1.Axwingrid
            msfg_ptr = MDIItax.Msfg_ServerSetting
            Call GetCompInfoFromGrid(msfg_ptr, "Remove_identific_from_static", res, "", Nothing)
            MDIItax.Msfg_ServerSetting = msfg_ptr
            If Trim(res) <> "YES" And Trim(res) <> "NOERROR" Then
                contafter2ndcheck = readcontentfromfile(data_folder_path + "\OtherData\" + "AADHAAR_LINK_TO_PAN_CHECK_Report_2nd.txt")
                ' The second-check report has to mention at least one of the two keys. The value
                ' read for each key is handed to ExecuteLinkAadhaarUpdate as a comma-separated PAN
                ' list.
                If Trim(contafter2ndcheck) <> "" AndAlso (InStr(1, contafter2ndcheck, "PAN_LINK_DOUBT", vbTextCompare) > 0 OrElse InStr(1, contafter2ndcheck, "NOT_LINKED", vbTextCompare) > 0) Then
                    args = "PAN_LINK_DOUBT"
                    Panstrinbracket = getArgColVal(args, contafter2ndcheck)
                    args = "NOT_LINKED"
                    Panstrinbracket_notfound = getArgColVal(args, contafter2ndcheck)
                    ' With Option Strict Off, a non-zero result of the And makes the If true, so
                    ' bit 1 of DatabaseType selects the shared ConStaticMIS connection.
                    If DatabaseType And 1 Then
                        If Trim(Panstrinbracket) <> "" Then
                            ' PANs in doubt get Link_Aadhaar "?", and PANs reported as not linked
                            ' get an empty string.
                            Call ExecuteLinkAadhaarUpdate(ConStaticMIS, "?", Panstrinbracket)
                        End If
                        If Trim(Panstrinbracket_notfound) <> "" Then
                            Call ExecuteLinkAadhaarUpdate(ConStaticMIS, "", Panstrinbracket_notfound)
                        End If
                    Else
                        args = data_folder_path + "\OtherData\StaticMIS.mdb"
                        Call OpenMdbConnection(tempconmis, args, True, False, False)
                        ' The Finally closes the temporary Access connection even when an update
                        ' throws. The exception still reaches the outer Catch, so the YES marker
                        ' is not written.
                        Try
                        args = "static_MIS"
                        ' If the table is missing, nothing is updated, but the YES marker below is
                        ' still saved.
                        If CheckTableExist(tempconmis, args, 0) Then
                            If Trim(Panstrinbracket) <> "" Then
                                Call ExecuteLinkAadhaarUpdate(tempconmis, "?", Panstrinbracket)
                            End If
                            If Trim(Panstrinbracket_notfound) <> "" Then
                                Call ExecuteLinkAadhaarUpdate(tempconmis, "", Panstrinbracket_notfound)
                            End If
                        End If
                        Finally
                            Call close_adodbconnection_common(tempconmis)
                        End Try
                    End If
                    Call SaveCompInfoToGrid(MDIItax.Msfg_ServerSetting, "Remove_identific_from_static", "YES", "", Nothing, False, False, False)
                Else
                    ' An empty report, or one with neither key, is recorded as NOERROR, which also
                    ' stops later runs.
                    Call SaveCompInfoToGrid(MDIItax.Msfg_ServerSetting, "Remove_identific_from_static", "NOERROR", "", Nothing, False, False, False)
                End If
            End If
        Catch ex As Exception
            Call SpecialErrorMsgLog(Err.Description, "Remove_identific_from_static", "", Nothing, True, False, False, False, -1)
        End Try
    End Sub
    ''' <summary>
    ''' Builds one parameterised UPDATE for the whole list. Each entry is trimmed, and an entry
    ''' wrapped in single quotes has the quotes removed and doubled quotes collapsed, so 'AB''C'
    ''' becomes AB'C. Blank entries are dropped. For example, "'ABCDE1234F', XYZ" gives two PAN
    ''' parameters and the clause PAN IN (?,?).
    ''' </summary>
    Private Sub ExecuteLinkAadhaarUpdate(ByVal con As ADODB.Connection, ByVal linkValue As String, ByVal panList As String)
        Dim pans() As String = Split(panList, ",")
        Dim cmd As New ADODB.Command
        Dim placeholders As String = ""
        Dim pan As String
        Dim i As Integer
        cmd.ActiveConnection = con
        cmd.CommandType = ADODB.CommandTypeEnum.adCmdText
        ' Positional ? markers bind in append order, so linkValue has to be appended first to
        ' match the ? in the SET clause.
        cmd.Parameters.Append(cmd.CreateParameter("", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 255, linkValue))
        For i = 0 To UBound(pans)
            pan = Trim(pans(i))
            If Len(pan) >= 2 AndAlso VB.Left(pan, 1) = "'" AndAlso VB.Right(pan, 1) = "'" Then
                pan = Replace(Mid(pan, 2, Len(pan) - 2), "''", "'")
            End If
            If pan <> "" Then
                cmd.Parameters.Append(cmd.CreateParameter("", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, Math.Max(Len(pan), 1), pan))
                placeholders = placeholders + IIf(placeholders = "", "?", ",?")
            End If
        Next
        ' When no PAN survives, it returns without running SQL, because an empty IN () list would
        ' be invalid.
        If placeholders = "" Then Exit Sub
        cmd.CommandText = "update static_MIS set Link_Aadhaar=? where PAN IN (" + placeholders + ")"
        cmd.Execute()
    End Sub
    ''' <summary>
    ''' Splits txt on jl_sep and ticks the first list item that matches each token, ignoring case
    ''' and surrounding spaces. Items that are already checked are never unchecked, and tokens with
    ''' no matching item are ignored.
    ''' </summary>
    Public Sub set_checked_items(ByVal jl_sep As String, ByVal txt As String, ByVal lst As WinCheckedListbox)
        Try
           
            Dim found As Boolean = False
            ' For blank text it only clears the selection and returns.
            If Trim(txt) = "" Then
                lst.ClearSelected()
                Exit Sub
            End If
            Dim arr_str() As String
            arr_str = Split(txt, jl_sep)
            Dim z As Integer
            Dim i As Integer

            For z = 0 To UBound(arr_str)
                For i = 0 To lst.Items.Count - 1
                    If Trim(UCase(arr_str(z))) = Trim(UCase(lst.Items(i))) Then
                        lst.SetItemChecked(i, True)
                        Exit For
                    End If
                Next i
            Next z


        Catch ex As Exception
            Call msglog(Err.Description + Space(TokenStatistics) + "set_checked_items", False, True)
        End Try
    End Sub
    ''' <summary>
    ''' Clears a 'Yes' Link_Aadhaar on rows whose PAN is non-empty and whose fourth character is not
    ''' 'P'. For example, ABCDE1234F (fourth character D) is cleared and ABCPE1234F is kept. It runs
    ''' a read-only existence query first and issues the UPDATE only when a row matched.
    ''' </summary>
    Public Sub DeleteIdentfromStatic_forNotInd(ByVal TempConMIS As ADODB.Connection)
        Dim con_str_find As ADODB.Recordset
        Dim foundrec As Boolean
        Try
            con_str_find = New ADODB.Recordset
            Dim fsolocal As New Scripting.FileSystemObject
            If DatabaseType And 1 Then
                ' Server SQL takes substring, while the Access branch below uses Mid with the same
                ' 1-based position and length.
                con_str_find.Open("select * from static_MIS where PAN<>'' and PAN is not null and Link_Aadhaar='Yes' and substring(PAN,4,1) <> 'P'", TempConMIS, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
                If Not con_str_find.EOF Then
                    foundrec = True
                End If
                con_str_find.Close()
                con_str_find = Nothing
                If foundrec Then
                    TempConMIS.Execute("update static_MIS set Link_Aadhaar='' where PAN<>'' and PAN is not null and Link_Aadhaar='Yes' and substring(PAN,4,1) <> 'P'")
                End If
            Else
                con_str_find.Open("select * from static_MIS where PAN<>'' and PAN is not null and Link_Aadhaar='Yes' and mid(PAN,4,1) <> 'P'", TempConMIS, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
                If Not con_str_find.EOF Then
                    foundrec = True
                End If
                con_str_find.Close()
                con_str_find = Nothing
                If foundrec Then
                    TempConMIS.Execute("update static_MIS set Link_Aadhaar='' where PAN<>'' and PAN is not null and Link_Aadhaar='Yes' and mid(PAN,4,1) <> 'P'")
                End If
            End If


        Catch ex As Exception
            Call msglog(Err.Description + Space(TokenStatistics) + "DeleteIdentfromStatic_forNotInd", False, True)
        End Try
    End Sub
    ''' <summary>
    ''' Launches Autorepair.exe to install the framework only when all of these hold: a version is
    ''' reported, it is below "4.5" and is not NOTINSTALLED, the download report has both DATE and
    ''' COUNT, the stored date is not today, and the count is under 5. This routine never writes
    ''' that report, so date and count change only through whatever updates the file.
    ''' </summary>
    Public Sub checkandDownloadDotnet()
        Dim contafterchk As String
        Dim dotnetver As String
        Dim Datevalue As String
        Dim CountValue As String
        Try
            contafterchk = ""
            dotnetver = ""
            Datevalue = ""
            CountValue = ""
            contafterchk = readcontentfromfile(data_folder_path + "\OtherData\" + "Dotnet_download_report.txt")
            dotnetver = Getdotnetversion()
            If Trim(dotnetver) <> "" Then
                ' This is a textual comparison done character by character, so "4.0" sorts before
                ' "4.5".
                If dotnetver < "4.5" AndAlso UCase(Trim(dotnetver)) <> "NOTINSTALLED" Then

                    ' An empty report, or one missing either key, takes the empty Then branch and
                    ' does nothing.
                    If Trim(contafterchk) = "" OrElse InStr(1, contafterchk, "DATE", vbTextCompare) <= 0 OrElse InStr(1, contafterchk, "COUNT", vbTextCompare) <= 0 Then
                    Else
                        Dim args As String
                        args = "DATE"
                        Datevalue = getArgColVal(args, contafterchk)
                        args = "COUNT"
                        CountValue = getArgColVal(args, contafterchk)
                        ' Both dates are reformatted to day-month-year before DateDiff so that
                        ' only calendar days count. A Datevalue that CDate cannot parse throws and
                        ' ends up in the Catch.
                        If DateDiff(DateInterval.Day, CDate(VB6.Format(CDate(Datevalue), "dd-mmm-yyyy")), CDate(VB6.Format(Now, "dd-mmm-yyyy"))) <> 0 Then

                            ' Under Option Strict Off, the string count is converted to a number
                            ' for this comparison.
                            If CountValue < 5 Then

                                CheckAndShell(curdir1 + "\Autorepair.exe", "79" + "#NO" + "$" + "Install Dotnet Framework" + "#" + "DataPath" + "$" + data_folder_path + "|#" + "DOTNETVER_SARAL" + "$" + dotnetver + "|", False, AppWinStyle.NormalFocus, -1, "")

                            End If
                        End If

                    End If
                End If
            End If


        Catch ex As Exception
            Call msglog(Err.Description + Space(TokenStatistics) + "checkandDownloadDotnet", False, True)
        End Try
    End Sub
    ''' <summary>
    ''' Returns True only when the normalised version text compares at or above "4.5" as text. Empty
    ''' input, NOTINSTALLED and any error leave it False. As an example, ", 4.8 - Full" loses its
    ''' first two characters to become "4.8 - Full", is cut at the hyphen to "4.8 ", and has its
    ''' spaces removed to give "4.8", which returns True.
    ''' </summary>
    Public Function check_dotnetver_4point5() As Boolean
        Dim dotnetver As String
        check_dotnetver_4point5 = False
        Try
            dotnetver = ""
            dotnetver = GetDotnetFrameworkVersion(False)
            If Trim(dotnetver) <> "" Then
                If Mid(dotnetver, 1, 1) = "," Then
                    dotnetver = Mid(dotnetver, 3)
                End If
                If InStr(1, Trim(dotnetver), "-", vbTextCompare) > 0 Then
                    dotnetver = Mid(dotnetver, 1, InStr(1, Trim(dotnetver), "-", vbTextCompare) - 1)
                End If
                dotnetver = Replace(dotnetver, " ", "")
                If UCase(Trim(dotnetver)) = "NOTINSTALLED" Then
                    check_dotnetver_4point5 = False
                ElseIf dotnetver >= "4.5" Then
                    check_dotnetver_4point5 = True
                End If
            End If
        Catch ex As Exception
            Call msglog(Err.Description + Space(TokenStatistics) + "check_dotnetver_4point5", False, True)
        End Try
    End Function
    ''' <summary>
    ''' Reads the ADHAAR_PAN_LINK_FINAL web setting. BLOCKALL returns False and UNBLOCKALL returns
    ''' True. A value containing SLNOBASEDALLOW| allows only client codes that end with one of the
    ''' comma-separated entries after the first "|". Any other value, or a blank client code,
    ''' returns the default False.
    ''' </summary>
    Public Function Getconfigvalue_viewAdhaarPanLinkReport() As Boolean
        Try
            Dim PanInfo() As String
            Dim arr() As String
            Dim clientcode As String
            Dim ct As Integer = 0
            clientcode = frmmain.Label1(TokenGroupsAndPrivileges).Text
            Dim contafterchk As String
            contafterchk = GetWebConfigValue("ADHAAR_PAN_LINK_FINAL")
            If UCase(Trim(contafterchk)) = "BLOCKALL" Then
                Getconfigvalue_viewAdhaarPanLinkReport = False
                Exit Function
            ElseIf UCase(Trim(contafterchk)) = "UNBLOCKALL" Then
                Getconfigvalue_viewAdhaarPanLinkReport = True
                Exit Function
            ElseIf InStr(1, UCase(Trim(contafterchk)), "SLNOBASEDALLOW" & "|", vbTextCompare) > 0 Then
                If clientcode = "" Then
                    Exit Function
                End If
                PanInfo = Split(contafterchk, "|")
                ' Index 1 exists here because the "|" was found in the value.
                If PanInfo(1) <> "" Then
                    arr = Split(PanInfo(1), ",")
                    For ct = LBound(arr) To UBound(arr)
                        ' Each list entry is matched against the end of the client code. With code
                        ' "100245" and entry "245", Mid starts at 6-3+1=4 and yields "245". An
                        ' entry longer than the code cannot match and is skipped.
                        If arr(ct) <> "" AndAlso Len(arr(ct)) <= Len(clientcode) AndAlso arr(ct) = Mid(clientcode, Len(clientcode) - Len(arr(ct)) + 1) Then
                            Getconfigvalue_viewAdhaarPanLinkReport = True
                            Exit For
                        End If
                    Next

                End If
            End If


        Catch ex As Exception
            Call msglog(Err.Description + Space(TokenStatistics) + "Getvaluefromconfig", False, True)
        End Try
    End Function
    ''' <summary>
    ''' Opens the status workbook, preferring .xlsx over .xls. It runs automatically only while the
    ''' Aadhar_Pan_Link_Msg.txt marker file exists, and always runs on a menu click.
    ''' </summary>
    Public Sub show_adhaar_link_pan_reportToCust(Optional ByVal menu_click As Boolean = False)
        ' This is Excel's WindowState value for a maximised window.
        Const xlMaximized As Integer = -4137
        Dim fileadhaar_path As String
        Dim fsolocal As Scripting.FileSystemObject
        Dim res As String

        Try
            fileadhaar_path = ""
            res = ""

            fsolocal = New Scripting.FileSystemObject
            If fsolocal.FileExists(data_folder_path + "\OtherData\AADHAAR_LINK_TO_PAN_STATUS.xlsx") Then
                fileadhaar_path = data_folder_path + "\OtherData\AADHAAR_LINK_TO_PAN_STATUS.xlsx"
            ElseIf fsolocal.FileExists(data_folder_path + "\OtherData\AADHAAR_LINK_TO_PAN_STATUS.xls") Then
                fileadhaar_path = data_folder_path + "\OtherData\AADHAAR_LINK_TO_PAN_STATUS.xls"
            End If
            If Trim(fileadhaar_path) <> "" Then

                If fsolocal.FileExists(data_folder_path + "\OtherData\Aadhar_Pan_Link_Msg.txt") OrElse menu_click = True Then

                    Dim ObjExcel As Object = Nothing
                    Dim ObjWb As Object = Nothing
                    Dim is_already_open As Boolean = False
                    Call detect_excel_new(fileadhaar_path, ObjExcel, ObjWb, is_already_open, False)
                    ' Brings the main window to the front so the message box appears over it.
                    ' Excel is then maximised and activated afterwards.
                    AppActivate(MDIItax.Text)
                    If menu_click = True Then
                        Call MsgWelrezo("3067", "ADHAAR_PAN_REPORT", fileadhaar_path, "")
                    Else
                        Call MsgWelrezo("3064", "ADHAAR_PAN_REPORT", fileadhaar_path, "")
                        ' On automatic display, a PANLINKMSG setting of "1" deletes the marker
                        ' file, so the next automatic call finds no marker and shows nothing.
                        Call GetCompInfoFromGrid(MDIItax.Msfg_ServerSetting, "PANLINKMSG", res, "", Nothing)
                        If res = "1" Then
                            Call DeleteFileNew(data_folder_path + "\OtherData\Aadhar_Pan_Link_Msg.txt", "show_adhaar_link_pan_reportToCust", "")
                        End If
                    End If
                    ObjExcel.WindowState = xlMaximized
                    ObjWb.Activate()
                    AppActivate(ObjExcel.Caption)

                    ObjWb = Nothing
                    ObjExcel = Nothing
                End If
            End If

        Catch ex As Exception
            Call msglog(Err.Description + Space(TokenStatistics) + "show_adhaar_link_pan_reportToCust", False, True)
        End Try

    End Sub
    ''' <summary>
    ''' When GST_Software is 1, the function returns the default False. Otherwise it returns True
    ''' when the assessment year is 2023 or later, cell (9,4) of frmmain.msfg1 reads "TRUE", and
    ''' either the current form is not FORM3CD or the call comes from the main screen.
    ''' </summary>
    Public Function e_return_block(Optional ByVal frommain As Boolean = False) As Boolean
        Try
            If GST_Software <> 1 Then
                e_return_block = False
                If ay_First_part >= 2023 AndAlso frmmain.msfg1.TextMatrix(9, 4) = "TRUE" AndAlso (UCase(frmforms_form_name) <> "FORM3CD" Or frommain = True) Then
                    e_return_block = True
                End If
            End If
        Catch ex As Exception
            Call msglog(Err.Description + Space(TokenStatistics) + "e_paper_return_block", , True)
        End Try
    End Function
    ''' <summary>
    ''' Copies curfile into a backup folder as name_FINALBKP_timestamp.tax.wb. The ".tax" is removed
    ''' from the name without regard to case, so Client.tax becomes
    ''' Client_FINALBKP_&lt;day&gt;-&lt;month name&gt;-&lt;year&gt; &lt;hh.mm.ss&gt;
    ''' &lt;AM/PM&gt;.tax.wb. The timestamp uses dots because colons cannot appear in file names.
    ''' </summary>
    Public Sub copy_and_backup(filename As String)

        Try
            Dim activefile As String = ""
            Dim FOLDERPATH1 As String = ""
            Dim FOLDERPATH2 As String = ""
            Dim foundold As Boolean = False
            Dim foldername As String = ""
            Dim res As String = ""
            Dim fsolocal As Scripting.FileSystemObject
            Dim i As Integer
            Dim displayname As String
            fsolocal = New Scripting.FileSystemObject
            displayname = fsolocal.GetFileName(curfile)
            displayname = Replace(displayname, ".tax", "", 1, -1, vbTextCompare)
            Call GetCompInfoFromGrid(MDIItax.Msfg_ServerSetting, "PeriodicBackupFreq", res, "", Nothing)
            ' A PeriodicBackupFreq of "0" skips the search of the configured backup path and goes
            ' straight to the fallback folder.
            If res <> "0" Then
                activefile = GetBackUpFolderPath()

                If Trim(activefile) <> "" Then
                    ' The first of buck1 to buck4 that already holds a subfolder for AssYear is
                    ' used.
                    For i = 1 To 4
                        foldername = activefile + "\" + "buck" + CStr(i)
                        If fsolocal.FolderExists(foldername + "\" + AssYear) Then
                            foundold = True
                            FOLDERPATH1 = foldername + "\" + AssYear
                            Exit For
                        End If
                    Next

                End If
            End If
            ' Otherwise the folder chain under the path from get_available_drives is built one
            ' level at a time, because FileSystemObject.CreateFolder fails when the parent folder
            ' does not exist.
            If Not foundold Then

                FOLDERPATH1 = fsolocal.BuildPath(get_available_drives(curdir1), "Welrezo's mir bkup")
                If Not fsolocal.FolderExists(FOLDERPATH1) Then
                    fsolocal.CreateFolder(FOLDERPATH1)
                End If
                FOLDERPATH1 = fsolocal.BuildPath(FOLDERPATH1, "Tax")
                If Not fsolocal.FolderExists(FOLDERPATH1) Then
                    fsolocal.CreateFolder(FOLDERPATH1)
                End If
                FOLDERPATH1 = fsolocal.BuildPath(FOLDERPATH1, AssYear)
                If Not fsolocal.FolderExists(FOLDERPATH1) Then
                    fsolocal.CreateFolder(FOLDERPATH1)
                End If

            End If
            ' The timestamp has one-second resolution and uses a 12-hour clock with an AM/PM
            ' marker.
            Call CopyFileNew(curfile, FOLDERPATH1 + "\" + displayname + "_FINALBKP_" + Format(Now, "dd-MMMM-yyyy hh.mm.ss tt") + ".tax.wb", False, "copy_and_backup", 0)
            fsolocal = Nothing

        Catch ex As Exception
            Call msglog(Err.Description + Space(TokenStatistics) + "copy_and_backup", False, True)
        End Try
    End Sub
End Module
