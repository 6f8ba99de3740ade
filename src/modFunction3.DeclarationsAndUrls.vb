Imports TelvaNix.modFunction2
Imports TelvaNix.modFunction
Imports System.IO
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports Scripting
Imports ADODB
Imports AxwingridCAERPV1
Imports TelvaNix.winInSecondary

Partial Module modFunction3

    Public msfgswindex As Integer


    Public specialerr_msg_proclist As String
#If Not Netland Then
    Public CommonObj As Object
#End If

    Public xmldwnldimport_ay As String
    Public AvoidfrmActivated As Byte
#If Not Netland Then
    Public frmmainclosingstarted As Byte
#End If
    Public CommonUpdate As CommonUpdate.Class1

    Public ais_json_download_date As String
    Public called_from_code As Byte 'in textbox_lostfocus.  code is calling because of apply code using this var. avoid save popup.


#If Not Netland Then
    'used in form16 med exp part
    Public subtableopened As Byte
    Public gst_b2b_eret_rec_count_sw_lbl, gst_b2b_eret_rec_count_sw_upld As Integer
    Public gst_b2b_eret_delrec_count_sw_lbl, gst_b2b_eret_delrec_count_sw_upld As Integer
    Public Declare Function OpenProcessToken Lib "advapi32" (ByVal ProcessHandle As Integer, ByVal DesiredAccess As Integer, ByRef TokenHandle As Integer) As Integer
#End If

    ''' <summary>
    ''' The empty body is required for a DllImport method: the runtime calls the shell32 export
    ''' instead, and LPWStr passes app_id as a Unicode string.
    ''' </summary>
    <DllImport("shell32.dll", EntryPoint:="SetCurrentProcessExplicitAppUserModelID")>
    Public Sub SetCurrentProcessExplicitAppUserModelID(<MarshalAs(UnmanagedType.LPWStr)> ByVal app_id As String)
    End Sub

    Public Const TOKEN_QUERY = (&H8)
    Private Const TOKEN_READ As Integer = &H20008

    Private Const SECURITY_BUILTIN_DOMAIN_RID As Integer = &H20
    Private Const DOMAIN_ALIAS_RID_ADMINS As Integer = &H220
    '* Identifier authorities
    Private Const SECURITY_NULL_SID_AUTHORITY As Integer = 0
    Private Const SECURITY_WORLD_SID_AUTHORITY As Integer = 1
    Private Const SECURITY_LOCAL_SID_AUTHORITY As Integer = 2
    Private Const SECURITY_CREATOR_SID_AUTHORITY As Integer = 3
    Private Const SECURITY_NON_UNIQUE_AUTHORITY As Integer = 4
    Private Const SECURITY_NT_AUTHORITY As Integer = 5
    ''' <summary>
    ''' TokenStatistics (10) is also reused in this file as the width of Space() in every log and
    ''' error message, so changing it changes the gap in those texts.
    ''' </summary>
    Private Const TokenUser As Integer = 1
    Private Const TokenGroups As Integer = 2
    Private Const TokenPrivileges As Integer = 3
    Private Const TokenOwner As Integer = 4
    Private Const TokenPrimaryGroup As Integer = 5
    Private Const TokenDefaultDacl As Integer = 6
    Private Const TokenSource As Integer = 7
    Private Const TokenType As Integer = 8
    Private Const TokenImpersonationLevel As Integer = 9
    Private Const TokenStatistics As Integer = 10
    Private Const TokenRestrictedSids As Integer = 11
    Private Const TokenSessionId As Integer = 12
    Private Const TokenGroupsAndPrivileges As Integer = 13
    Private Const TokenSessionReference As Integer = 14
    Private Const TokenSandBoxInert As Integer = 15
    ''' <summary>
    ''' nSubAuthorityCount says how many of the eight nSubAuthority values are used. The new SID is
    ''' returned through lpPSid.
    ''' </summary>
    Private Declare Function AllocateAndInitializeSid Lib "advapi32.dll" (ByRef pIdentifierAuthority As SID_IDENTIFIER_AUTHORITY, nSubAuthorityCount As Byte, nSubAuthority0 As Integer, nSubAuthority1 As Integer, nSubAuthority2 As Integer, nSubAuthority3 As Integer, nSubAuthority4 As Integer, nSubAuthority5 As Integer, nSubAuthority6 As Integer, nSubAuthority7 As Integer, ByRef lpPSid As Integer) As Integer
    ''' <summary>
    ''' As the ANSI export, Name and ReferencedDomainName are ANSI string buffers. cbName and
    ''' cbReferencedDomainName pass their sizes in and come back updated by the call.
    ''' </summary>
    Private Declare Function LookupAccountSid Lib "advapi32.dll" Alias "LookupAccountSidA" (ByVal lpSystemName As String, ByVal Sid As Integer, ByVal Name As String, ByRef cbName As Integer, ByVal ReferencedDomainName As String, ByRef cbReferencedDomainName As Integer, ByRef peUse As Integer) As Integer
    ''' <summary>
    ''' The high-order bit of the returned Short is set, making it negative, while the key is down.
    ''' </summary>
    Public Declare Function GetKeyState Lib "user32" (ByVal nVirtKey As Integer) As Short 'for checking Ctrl + Shift + Key pressed
    Private Declare Function RegQueryValueEx Lib "advapi32.dll" Alias "RegQueryValueExA" (ByVal hKey As Integer, ByVal lpValueName As String, ByVal lpReserved As Integer, ByRef lpType As Short, ByVal lpData As String, ByRef lpcbData As Integer) As Integer

    Public Fileversion_Info As String


    Public Const Product_Name = "Welrezo CA ERP"
    ''' <summary>
    ''' &amp;H7A&amp; is 122, the Win32 code a call returns when the supplied buffer is too small.
    ''' </summary>
    Private Const ERROR_INSUFFICIENT_BUFFER As Integer = &H7A&
    Private Const HKEY_LOCAL_MACHINE As Integer = &H80000002
    Private Const ERROR_SUCCESS As Integer = 0
    Public txtExists As Boolean
    Public txtIndexArray(,) As String

    'for avoiding the form load statements in these Public WithEvents variables.  do it in sub form_activated with special checking variable.
    Public Avoidformloadforvarref As Byte = 0
    Public AvoidLstLostfocus As Byte = 0
    Public loadedforms_list As String = ""
    Public filetoopen As String = ""
    Public avoidlist_sort_flag As Boolean = False
    Public Avoid_MDICloseEventCode As Boolean = 0
    Public OS_Version As String = ""
    Public showmsg_forduedate As Boolean = False
    Public FrmMsg_Loaded As Boolean
    Public errorFound_inXL As Boolean

    Public SubtableAlreadyOpened As String = ""
    Public proc_stack As String = ""
    Public prev_proc_stack As String = ""
    Public loadingmainformcalled As Boolean = False
    Public avoidappclosedflg As Byte = 0
    ''' <summary>
    ''' Created when the module initialises, unlike the dictionaries declared below without New.
    ''' Those stay Nothing until assigned, and any member call on them before that throws.
    ''' </summary>
    Public globvar_Dicnry As New Dictionary(Of String, String)

    'for Updating Email
    Public Const New_upload_page_loaded_stage As String = "UPLD_PG_LD"
    Public Const New_Validation_Successful_stage As String = "VALDN_SUCC"
    Public Const New_Aaddhaar_OTP_window_shown_stage As String = "OTP_WIN_SHOWN"
    Public Const New_confirm_submission_window_shown_stage As String = "CONF_SUBM"
    Public Const New_success_string_found_stage As String = "SUCC_STR_FOUND"
    Public Const New_View_Filed_Returns_page_loaded_stage As String = "VIEWFILEDRETURN"
    Public Const New_acknowledgement_number_found_stage As String = "ACK_FOUND_SUCCPAGE"
    Public Const New_ackinvalid_stage As String = "ACK_INVALID"
    Public Const New_acknowledgement_number_itrvfound_stage As String = "ACK_FOUND_ITRVPAGE"
    Public Const New_itrv_downloaded_stage As String = "ITRV_DWNLD"
    Public Const New_returnstatuschecked_unmatchedcase As String = "DIGEST_MISMATCH"
    Public Const New_returnstatuschecked_matchedcase As String = "DIGEST_MATCHED"

    Public Const New_e_verify_SUBMIT_CANCELLED_stage As String = "SUBMIT_CANCELLED"
    ''' <summary>
    ''' This Const has no As clause, so its type is inferred from the string literal.
    ''' </summary>
    Public Const New_e_verify_OTP_WINDOW_CANCELLED = "OTP_WINDOW_CANCELLED"
    Public Const New_e_verify_OTP_SUBMIT_CANCELLED_STAGE As String = "OTP_SUBMIT_CANCELLED"
    Public Const New_e_verify_OTP_CANCELLED_AFTER15MIN_STAGE As String = "OTP_CANCELLED_AFTER15MIN"

    Public Const returnstatuschecked_unmatchedcase As Byte = 7 'for updating e-filing email
    ''' <summary>
    ''' Joined with vbNewLine so the text shows on two lines wherever it is displayed.
    ''' </summary>
    Public Const office_address As String = "Welrezo Software India LLP" & vbNewLine &
                        "12 Sample Street, Example Town - 000 000"

Public grd3CD As Integer '1 based index
Public Frm3cdnavigation As Byte
    Public AvoidNav_NextLink As Boolean    '1 also used inbackto3cd..so changed name from balnc_excess_calculated.
    Public AvoidBackTo3CD As Boolean 'froce save incmtax. don't need more saves. 
    Public DelNotenterdSubtbl As Boolean
    Public PlacetxtcalRecursiveCount As Integer
#If Not Netland Then
    Public Proccheckstrted As Boolean
#End If
    Public Messageshown As Boolean
Public antivirus_installed_name As String
    Public qrmp_del_allsubtable As String '.in form 3.. if Yes, then DEL all subtables..
Public Processformula_calledproc As String
    Public Flg_UseWithoutDSCFile As Byte
    ''' <summary>
    ''' Declared without New, so it is Nothing until a dictionary is assigned to it.
    ''' </summary>
    Public globconst_Dicnry As Dictionary(Of String, String)
    Public dic_csvatchmt As Dictionary(Of String, csv_attachment_info)
    Public Dicnry_Err As Byte
    Public Dict_SubtableNames As Dictionary(Of String, String)
    Public Dict_SubtableMisDetails As Dictionary(Of String, String)
    Public EfilingAckNo As String
    Public DOB_username As String
    Public ITRVDwndFileType As String
    Public XMLCodeDictnry As Dictionary(Of String, String) 'str keeps the code. €  next value keeps description for. which is used to get the xpath from other dic.
    Public XMLListDictnry As Dictionary(Of String, String) 'key is description. value =  next 500 count for each list.. ranges can be calcualted based on this.
    Public msfgformsDictnry As Dictionary(Of String, Short) 'key = str of form list.  value = for getting index to msfgforms.
    Public GridIndexArray(,) As String
    Public gridExists As Boolean
    Public IsfrmSal1Load As Byte
    Public IsfrmSplashLoad As Byte
    Public IsfrmTipLoad As Byte
    Public IsfrmdatesettingsLoad As Byte
    Public IsfrmfbtLoad As Byte
#If Not Netland Then
    Public Isfrmform16Load As Byte
#End If
    Public Frmmain_Loaded As Boolean
    Public Frmopengrid_Loaded As Boolean 'avoid double call when dll loads the module. 3nd class module load also.
    Public IsfrmReportLoad As Byte
    Public IsfrmsaralnoteLoad As Byte
    Public ProductTitle As String
    Public IsfrmformsLoad As Byte
    Public isfrmopengridLoad As Byte
    Public IsfrmassessmentyearchangeLoad As Byte
#If Not Netland Then
    Public IsfrmbillLoad As Byte
#End If
    Public Isfrmchallan0021Load As Byte
    Public IsfrmMISLoad As Byte
    Public IsfrmextraLoad As Byte
    Public IsfrmmisadopLoad As Byte
    Public IsfrmmisrestoreLoad As Byte
    Public IsfrmPasswordLoad As Byte
    Public IsfrmpinlistLoad As Byte
    Public IsfrmRestoreLoad As Byte
    Public IsfrmskinbookLoad As Byte
    Public IsfrmTBLoad As Byte
    Public IsfrmTBMapLoad As Byte
    Public IsfrmexcelpathLoad As Byte
    Public GSPR_response As Dictionary(Of String, String) ' for GSPR ret responses   II1
    Public GSPR_rspnseERROR As Byte

#If Not Netland Then
    ''' <summary>
    ''' Compiled only when the Netland symbol is not defined. The Byte array is left unsized here.
    ''' </summary>
    Public Structure SID_IDENTIFIER_AUTHORITY
        Dim value() As Byte
    End Structure
#End If

    ''' <summary>
    ''' The online payment URL comes from CommonObj when that call succeeds. Any exception switches
    ''' to the Online_Primary_Webname constant. err_occured is only passed through to the DLL call,
    ''' and the fallback path never sets it.
    ''' </summary>
    Public Function getURL_onlinepay(Optional ByVal dotnet_methd_check As Boolean = False, Optional ByRef err_occured As Boolean = False) As String
        Dim PrimaryURL As String
        Dim URL As String = ""
        ' This runs before the Try, so an exception from GetHTTPpart reaches the caller rather
        ' than the Catch below.
        Dim http As String = UCase(Trim(GetHTTPpart((URL))))
        getURL_onlinepay = ""
        Try
            ' CommonObj is typed Object, so this call is late-bound. If it is Nothing or lacks the
            ' member, the call throws and the Catch supplies the URL instead.
            PrimaryURL = CommonObj.getURL_onlinepay_fromDll(dotnet_methd_check, err_occured)
            getURL_onlinepay = PrimaryURL
        Catch ex As Exception
            Dim URLName As String = "Online_Primary_Webname"
            URL = ""
            PrimaryURL = Trim(GetGlobalConstantValue(URLName, URL)) 'changed constant names.

            If http = "HTTP://" Then
                PrimaryURL = Replace(PrimaryURL, "https://", "http://", 1, 1, CompareMethod.Text)
            End If

            getURL_onlinepay = PrimaryURL

            ' URL is reused here only to hold the log message.
            URL = Err.Description & Space(TokenStatistics) & "getURL_onlinepay"
            Call msglog(URL, False)
        End Try
    End Function

    ''' <summary>
    ''' Order of work: check the XML HTTP transport, choose which price constant to try first, build
    ''' a SOAP client for that host, and ask it for the URL through ReturnUrl. An empty answer falls
    ''' back to the other constant. Any exception falls back to Price_Primary_Webname, marks
    ''' err_occured and appends the error to the ByRef schema_error.
    ''' </summary>
    Public Function getURL(Optional ByVal dotnet_methd_check As Boolean = False, Optional ByRef err_occured As Boolean = False, Optional ByRef Geturlfor_report As Boolean = False, Optional ByVal timeout As Integer = 10000, Optional ByRef schema_error As String = "") As String
        'If dotnet_methd_check = True then will check only whether servevrxml respons is available.
        'the above condition is for only the case when called from the online save. other calls setting dotnetcheck = false default.
        Dim PrimaryURL As String
        ' Set first so that the early Exit Function below returns an empty string.
        getURL = ""
        Dim URL As String
        Dim http As String = ""
        ' Starts as Nothing so the Finally block always has a variable to pass to
        ' CloseServiceClient, whichever client exists when it runs.
        Dim client As TelvaNix.winInSecondary.ReturnUploadCountSoapClient = Nothing
        Try
            client = New TelvaNix.winInSecondary.ReturnUploadCountSoapClient
            Dim xtype As Object = Nothing
            ' The call stops early only when the result is 2 and dotnet_methd_check is True. Any
            ' other result carries on to the URL lookup.
            Dim IsServerXmlHttp_result As Byte = modFunction4.IsServerXmlHttp(xtype, timeout, schema_error)
            If IsServerXmlHttp_result = 2 And dotnet_methd_check = True Then
                err_occured = True
                Exit Function
            End If
            Dim PrimaryWebname As String
            Dim SecondaryWebname As String
            ' For reports the constants are used in their natural order. Otherwise they are
            ' swapped, so a normal call first builds the client from Price_Secondary_Webname, and
            ' Price_Primary_Webname becomes the fallback when the service returns nothing.
            If Geturlfor_report = True Then
                PrimaryWebname = "Price_Primary_Webname"
                SecondaryWebname = "Price_Secondary_Webname"
            Else
                PrimaryWebname = "Price_Secondary_Webname"
                SecondaryWebname = "Price_Primary_Webname"
            End If
            http = UCase(Trim(GetHTTPpart(schema_error)))
            PrimaryURL = Trim(GetGlobalConstantValue(PrimaryWebname, schema_error)) 'changed constant names.
            If http = "HTTP://" Then
                PrimaryURL = Replace(PrimaryURL, "https://", "http://", 1, 1, CompareMethod.Text)
            End If
            ' Closes the client created before the check, before a client for the chosen host
            ' replaces it. The Finally block then closes the replacement.
            CloseServiceClient(client)
            If Not Trim(PrimaryURL) = "" Then
                Try
                    ' EndpointAddress throws on a string that is not a valid absolute URI, for
                    ' example a constant with no scheme. The Catch then uses the parameterless
                    ' constructor, which reads its endpoint from configuration.
                    client = New ReturnUploadCountSoapClient("ReturnUploadCountSoap", New System.ServiceModel.EndpointAddress(PrimaryURL + "/ReturnUploadCount.asmx"))
                Catch ex As Exception
                    client = New ReturnUploadCountSoapClient()
                End Try
            Else
                client = New ReturnUploadCountSoapClient()
            End If
            ' TimeSpan(0, 0, 0, 0, timeout) reads timeout as milliseconds, as the check above
            ' does, e.g. 10000 gives a 10-second call limit.
            client.InnerChannel.OperationTimeout = New System.TimeSpan(0, 0, 0, 0, timeout)
            Dim soapResult As ReqResult = client.ReturnUrl
            ' In VB, a Nothing string compares equal to "", so a missing RETURNVAL also falls back
            ' to the secondary constant.
            If Not soapResult.RETURNVAL = "" Then
                PrimaryURL = soapResult.RETURNVAL
            Else
                PrimaryURL = Trim(GetGlobalConstantValue(SecondaryWebname, schema_error)) 'changed constant names.
            End If
            ' The downgrade applies to the URL returned by the service as well as to the constant.
            If http = "HTTP://" Then
                PrimaryURL = Replace(PrimaryURL, "https://", "http://", 1, 1, CompareMethod.Text)
            End If
            getURL = PrimaryURL
        Catch ex As Exception
            ' The marked text is appended to schema_error, so callers see it alongside whatever
            ' GetHTTPpart or GetGlobalConstantValue already wrote there.
            schema_error &= Space(TokenStatistics) & "$%$ Proc: getURL  Error :" & Err.Description & " $%$"
            err_occured = True
            ' This fallback ignores Geturlfor_report. If the exception came before http was set,
            ' http is still "" and no downgrade happens.
            PrimaryURL = Trim(GetGlobalConstantValue("Price_Primary_Webname", schema_error)) 'changed constant names.

            If http = "HTTP://" Then
                PrimaryURL = Replace(PrimaryURL, "https://", "http://", 1, 1, CompareMethod.Text)
            End If

            getURL = PrimaryURL

            URL = Err.Description & Space(TokenStatistics) & "getURL"
            Call msglog(URL, False)
        Finally
            CloseServiceClient(client)
        End Try
    End Function

    ''' <summary>
    ''' Scans every grid row from 0 to Rows-1 and counts rows whose PathCol text starts with baseval
    ''' (InStr returning 1, case-insensitive) and whose pkcol text contains /PK/. For example,
    ''' baseval "a/b" matches a path "A/B/C". An empty baseval makes InStr return 1 for every row,
    ''' so every row with /PK/ is counted. The Byte result overflows past 255; the handler then logs
    ''' the error, and the function keeps the last value it was given.
    ''' </summary>
    Public Function GetPKcountfromxmlxlsx(ByVal baseval As String, ByVal msfgxml As Object, ByVal pkcol As Integer, ByVal PathCol As Integer) As Byte
        On Error GoTo ErrHandler
        Dim Ch1 As Integer
        Dim row As Integer
        Ch1 = 0
        For row = Ch1 To msfgxml.Rows - 1
            If InStr(1, msfgxml.get_TextMatrix(row, PathCol), baseval, CompareMethod.Text) = 1 Then
                If InStr(1, Trim(msfgxml.get_TextMatrix(row, pkcol)), "/PK/", CompareMethod.Text) > 0 Then
                    GetPKcountfromxmlxlsx = GetPKcountfromxmlxlsx + 1 'bse path nd pk struture is there.
                End If
            End If
        Next
        Exit Function
        Dim URL As String
ErrHandler:
        URL = Err.Description & Space(TokenStatistics) & "GetPKcountfromxmlxlsx"
        Call msglog(URL)
    End Function

    ''' <summary>
    ''' Only 2018-2019 and 2019-2020 are handled. Any other year exits without assigning, so the
    ''' result is Nothing and GSTedition is left unchanged.
    ''' </summary>
    Public Function get_keys_gst(ByVal asyear As String, ByVal str_key As String, ByVal sk_hd As String, ByRef GSTedition As String) As String
        On Error GoTo Err_Renamed
        Dim ch1 As Integer
        Dim num As String
        If asyear = "2018-2019" Then
            str_key = Val(str_key) - 10000000
            ' The first four characters of sk_hd are replaced with GSTF. If sk_hd is shorter than
            ' five characters, Mid returns "" and sk_hd becomes just GSTF.
            sk_hd = "GSTF" & Mid(sk_hd, 5)
            For ch1 = Len(sk_hd) To 1 Step -1
                ' Each character adds Asc of its lowercase form × position² × 13084 + position³.
                ' For "g" at position 1: 103 × 1 × 13084 = 1347652, plus 1, gives 1347653.
                num = Val(Asc(LCase(Mid(sk_hd, ch1, 1))))
                num = Val(num) * ch1 ^ 2
                num = Val(num) * 13084
                num = Val(num) + ch1 ^ 3


                str_key = Val(str_key) + Val(num)
            Next
            GSTedition = "F"
            ' The last digit is removed and then subtracted. For example, a str_key of "123457"
            ' gives 12345 − 7 = 12338.
            get_keys_gst = Val(Left(str_key, Len(str_key) - 1)) - Val(Right(str_key, 1))
            Exit Function
        ElseIf asyear = "2019-2020" Then
            str_key = Val(str_key) - 8100000
            sk_hd = "GSTF" & Mid(sk_hd, 5)

            For ch1 = Len(sk_hd) To 1 Step -1
                ' No LCase is applied in this branch, so case matters. For "G" at position 1 the
                ' loop adds 71 × 3³ = 1917, then 1 × 1919, giving 3836.
                str_key = Val(str_key) + Val(Val(Asc(Mid(sk_hd, ch1, 1))) * (ch1 + 2) ^ 3)
                str_key = Val(str_key) + Val(ch1 * 1919)
            Next
            GSTedition = "F"
            get_keys_gst = Val(str_key) + 4995980
            Exit Function
        Else
            Exit Function
        End If
        Exit Function
        Dim URL As String
Err_Renamed:
        URL = Err.Description & Space(TokenStatistics) & "get_keys_gst"
        Call msglog(URL)
    End Function


    ''' <summary>
    ''' Has no As clause, so it returns Object, and the value is never set. The outcome is reported
    ''' only through VersionCon_FileSave, set to 1 when the name cells were rebuilt.
    ''' </summary>
    Public Function VC_Clear_panholdername_xx(Optional ByRef VersionCon_FileSave As Byte = 0)
        On Error GoTo ErrHandler
        Dim tempstr As String
        Dim getarcolval As String = "PANNAME"
        ' Both xx checks remove spaces first and compare case-insensitively, so "X x" also
        ' matches.
        If InStr(1, Replace(ModProcessFormula.getArgColVal(getarcolval, frmmain.msfg1.get_TextMatrix(5, 4)), " ", ""), "xx", CompareMethod.Text) > 0 Then  'this form has no greater name.. so used 4..
            tempstr = frmmain.msfg1.get_TextMatrix(3, 21) & frmmain.msfg1.get_TextMatrix(3, 22) & frmmain.msfg1.get_TextMatrix(3, 23)
            If InStr(1, Replace(tempstr, " ", ""), "xx", CompareMethod.Text) > 0 Then
                'to avoid retaining the old xx names when only single name is there. so first clearing all in case xx found in individual name parts
                frmmain.msfg1.set_TextMatrix(3, 24, "")
                frmmain.msfg1.set_TextMatrix(3, 21, "")
                frmmain.msfg1.set_TextMatrix(3, 22, "")
                frmmain.msfg1.set_TextMatrix(3, 23, "")
                ' Parts 1 to 3 from get_name_part on txtname(0) refill columns 21 to 23. Column 24
                ' was cleared above and is not refilled here.
                frmmain.msfg1.set_TextMatrix(3, 21, Trim(get_name_part("", frmmain.txtname(0).Text, 1)))
                frmmain.msfg1.set_TextMatrix(3, 22, Trim(get_name_part("", frmmain.txtname(0).Text, 2)))
                frmmain.msfg1.set_TextMatrix(3, 23, Trim(get_name_part("", frmmain.txtname(0).Text, 3)))
                ' For example, a single-word name "Abc" gives part 1 "Abc" and an empty part 3.
                ' "Abc" then moves to column 23, and column 21 becomes blank.
                If frmmain.msfg1.get_TextMatrix(3, 23) = "" Then    ''If Only First name Comes, Then Shift It here to the Last Name Column && Make First name blank.
                    frmmain.msfg1.set_TextMatrix(3, 23, frmmain.msfg1.get_TextMatrix(3, 21))
                    frmmain.msfg1.set_TextMatrix(3, 21, "")
                End If
                VersionCon_FileSave = 1
            End If
        End If
        Exit Function
ErrHandler:
        Dim URL As String
        URL = Err.Description & Space(TokenStatistics) & "VC_Clear_panholdername_xx"
        Call msglog(URL)
    End Function

#If Not Netland Then
    ''' <summary>
    ''' Sets the GST or CAERP flag to 1, then opens a per-user lock file with write sharing denied.
    ''' Another process already holding that lock makes the open fail, and the flag becomes 2. The
    ''' file is left open here, so the lock lasts as long as the handle does.
    ''' </summary>
    Public Sub CheckFirstCopyOpen()
        On Error GoTo Err_Renamed
        Dim FirstCopy_file As String
        If GST_Software = 1 Then
            IsFirtsCopyOpen_gst = 1
            FirstCopy_file = CurUserAPPpath & "\FirstCopy_GST.txt"
        Else
            IsFirtsCopyOpen_saral = 1
            FirstCopy_file = CurUserAPPpath & "\FirstCopy_CAERP.txt"
        End If

        ' Resume Next makes a failed FileOpen set Err instead of jumping to the handler, so the
        ' check below can see it.
        On Error Resume Next 'if file already locked don't continue. this will return error for others.

        ' The file number is kept in a shared variable so the open handle, and with it the lock,
        ' can be found later.
        ifree_frstcopy_Lockfile = FreeFile() 'changed here to Freefile . so only once freefile will be called.
        FileOpen(ifree_frstcopy_Lockfile, FirstCopy_file, OpenMode.Binary, OpenAccess.Default, OpenShare.LockWrite, -1)

        ' Any open failure, such as a missing folder, is treated the same way as a lock already
        ' held by another copy. The flag becomes 2 and the file number is reset to 0.
        If Err.Number <> 0 Then 'means already locked don't continue. or don't checklock there are two copies of this program
            ifree_frstcopy_Lockfile = 0
            If Not GST_Software = 1 Then
                IsFirtsCopyOpen_saral = 2
            Else
                IsFirtsCopyOpen_gst = 2
            End If
        End If
        ' Restores the normal handler so later errors in this sub are logged again.
        On Error GoTo Err_Renamed 'so error turned back on
        Exit Sub

Err_Renamed:
        Dim URL As String
        URL = Err.Description & Space(TokenStatistics) & "CheckFirstCopyOpen"
        Call msglog(URL)
    End Sub

#End If
End Module
