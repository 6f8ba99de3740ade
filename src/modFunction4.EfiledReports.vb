Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System
Imports ADODB
Imports Microsoft.VisualBasic.FileIO

Partial Module modFunction4

#Region "Generic Function"

    ''' <summary>
    ''' Sets the result to True straight away and returns, so callers get True on any normal return.
    ''' </summary>
    Public Function CheckUserHav_Permmision_forForm(ByVal ReqID As String, ByVal GSTINstr As String, ByVal isSaveType As Byte, Optional ByRef frmname As String = "") As Boolean

        Try
            CheckUserHav_Permmision_forForm = True

            Exit Function
        Catch ex As Exception
            Call msglog(Err.Description & Space(10) & "CheckUserHav_Permmision_forForm", False, True)
        End Try
    End Function


    ''' <summary>
    ''' Asks the online-payment web service whether the user name and password pair is accepted and
    ''' returns its RETURNVAL string; any exception is logged and the empty string set at the start
    ''' is returned.
    ''' </summary>
    Public Function ReturnValueFromWebService_OnlinePay(ByVal UserNamestr As String, ByVal PWstr As String) As String

        Dim proxy As OnlineSecondary.GeneralWebServiceSoapClient

        Dim WebURl_Str_forOnlinePayment As String
        Dim retStr As OnlineSecondary.ReqResult

        ReturnValueFromWebService_OnlinePay = ""

        Try
            ' When this comes back blank, or the endpoint cannot be built from it, the client
            ' falls back to its parameterless constructor and whatever endpoint that uses.
            WebURl_Str_forOnlinePayment = getURL_onlinepay(False, False)
            If Trim(WebURl_Str_forOnlinePayment) <> "" Then
                Try
                    ' The service address is the returned base URL with "/GeneralWebService.asmx"
                    ' appended, bound through the "GeneralWebServiceSoap" endpoint configuration.
                    proxy = New OnlineSecondary.GeneralWebServiceSoapClient("GeneralWebServiceSoap", New System.ServiceModel.EndpointAddress(WebURl_Str_forOnlinePayment & "/GeneralWebService.asmx"))
                Catch ex1 As Exception
                    proxy = New OnlineSecondary.GeneralWebServiceSoapClient
                End Try
            Else
                proxy = New OnlineSecondary.GeneralWebServiceSoapClient
            End If

            ' Limits each call to 10 seconds so an unreachable server ends in the catch block
            ' instead of blocking the caller for long.
            proxy.InnerChannel.OperationTimeout = New TimeSpan(0, 0, 10)

            retStr = proxy.isUserOK(UserNamestr, PWstr, "SUBLOGINCHECKWIN")

            ReturnValueFromWebService_OnlinePay = retStr.RETURNVAL

        Catch ex As Exception
            Call msglog(Err.Description & Space(10) & "ReturnValueFromWebService_OnlinePay", False, True)
        End Try
    End Function


#End Region


#Region "Etds report generation"

    ''' <summary>
    ''' Generates the e-return filed/not-filed Excel report at most once per report id, and only
    ''' within a window around either of two configured due dates; does nothing in GST mode.
    ''' </summary>
    Public Sub CheckAndShowEfiledReport()
        On Error GoTo Err_Handler
        If GST_Software = 1 Then Exit Sub
        Dim lastshown_EfiledRepAsmtYr As String
        Dim AYStr As String
        Dim EfiledRepAsmtYr As String = ""
        Dim EFILING_REPORT_DATE As String = ""
        Dim FirstDueDate_str As String
        Dim Days_To_gen As Integer
        Dim DateToGen As String
        Dim SecondDueDate_str As String
        Dim DaysToMidDec As Integer
        Dim DaysTo15Jan As Integer
        Dim StrArr As String


        Call GetCompInfoFromGrid(MDIItax.Msfg_UserInfo, "EFILING_REPORT", EfiledRepAsmtYr, "", Nothing)

        lastshown_EfiledRepAsmtYr = GetGlobalConstantValue("eFilingReportID", "")

        ' The stored id is replaced by the global id after generation, so once they match this
        ' exits on every later call.
        If Val(EfiledRepAsmtYr) >= Val(lastshown_EfiledRepAsmtYr) Then Exit Sub

        Call GetCompInfoFromGrid(MDIItax.Msfg_UserInfo, "EFILING_REPORT_DATE", EFILING_REPORT_DATE, "", Nothing)

        FirstDueDate_str = GetGlobalConstantValue("FirstDueDate", "")

        SecondDueDate_str = GetGlobalConstantValue("SecondDueDate", "")

        ' DateDiff gives today minus the due date in days, for example 29 July against a 31 July
        ' due date gives -2.
        Days_To_gen = DateDiff(DateInterval.Day, CDate(VB6.Format(FirstDueDate_str, FullDateFormat)), CDate(VB6.Format(Today, FullDateFormat)))

        DaysToMidDec = DateDiff(DateInterval.Day, CDate(VB6.Format(SecondDueDate_str, FullDateFormat)), CDate(VB6.Format(Today, FullDateFormat)))

        ' Today must fall between 2 days before and 15 days after a due date; the first due date
        ' is checked before the second.
        If (Days_To_gen >= -2 And Days_To_gen <= 15) Then
            DateToGen = VB6.Format(FirstDueDate_str, FullDateFormat)
        ElseIf (DaysToMidDec >= -2 And DaysToMidDec <= 15) Then
            DateToGen = VB6.Format(SecondDueDate_str, FullDateFormat)
        Else
            Exit Sub
        End If

        ' No previous report date yields 30, which is outside -2..15 and so forces generation.
        If EFILING_REPORT_DATE = "" Then
            DaysTo15Jan = 30
        Else
            DaysTo15Jan = DateDiff(DateInterval.Day, CDate(VB6.Format(DateToGen, FullDateFormat)), CDate(VB6.Format(EFILING_REPORT_DATE, FullDateFormat)))
        End If

        ' Skips generation when the last report date already lies inside the same window around
        ' the chosen due date.
        If DaysTo15Jan < -2 Or DaysTo15Jan > 15 Then

            AYStr = Trim(GetGlobalConstantValue("eFilingReport_AutoGen_AY", ""))
            StrArr = "Report of 'e-Return not filed cases' and 'e-Return filed cases' has been generated in an Excel file in two sheets." & "##Welrezo CA-ERP"

            ' The Val of the first four characters picks the first argument: 6 from 2022, 5 for
            ' 2021, 4 otherwise.
            If Val(Mid(AYStr, 1, 4)) >= 2022 Then
                ' For an AYStr laid out like 2022-2023 the second list becomes "23|2223|22-23":
                ' last digits of both years, two-digit pair, and hyphenated pair.
                Call GenerateReportinXl(6, "AsmtYr_MIS|AsmtYr_Efil|Asmt_Yr", Mid(AYStr, 4, 1) & Mid(AYStr, 9, 1) & "|" & Mid(AYStr, 3, 2) & Mid(AYStr, 8, 2) & "|" & Mid(AYStr, 3, 2) & "-" & Mid(AYStr, 8, 2), StrArr, False, True, AYStr)
            ElseIf Val(Mid(AYStr, 1, 4)) >= 2021 Then
                Call GenerateReportinXl(5, "AsmtYr_MIS|AsmtYr_Efil|Asmt_Yr", Mid(AYStr, 4, 1) & Mid(AYStr, 9, 1) & "|" & Mid(AYStr, 3, 2) & Mid(AYStr, 8, 2) & "|" & Mid(AYStr, 3, 2) & "-" & Mid(AYStr, 8, 2), StrArr, False, True, AYStr)
            Else
                Call GenerateReportinXl(4, "AsmtYr_MIS|AsmtYr_Efil|Asmt_Yr", Mid(AYStr, 4, 1) & Mid(AYStr, 9, 1) & "|" & Mid(AYStr, 3, 2) & Mid(AYStr, 8, 2) & "|" & Mid(AYStr, 3, 2) & "-" & Mid(AYStr, 8, 2), StrArr, False, True, AYStr)
            End If

            ' Saving the global id and today's date makes the checks at the top and the window
            ' test stop a repeat run.
            Call SaveCompInfoToGrid(MDIItax.Msfg_UserInfo, "EFILING_REPORT", lastshown_EfiledRepAsmtYr, "", Nothing, False, False, False)
            Call SaveCompInfoToGrid(MDIItax.Msfg_UserInfo, "EFILING_REPORT_DATE", VB6.Format(Today, FullDateFormat), "", Nothing, False, False, False)

        End If

        Exit Sub
Err_Handler:
        Call msglog(Err.Description & Space(10) & "CheckAndShowEfiledReport", False, True)
    End Sub

    ''' <summary>
    ''' Same once-per-id, windowed generation for the 3CD filed report, using a single tax audit due
    ''' date, a wider window of 5 days before to 15 days after, and its own stored keys.
    ''' </summary>
    Public Sub CheckAndShow3CDEfiledReport()
        On Error GoTo Err_Handler
        If GST_Software = 1 Then Exit Sub
        Dim lastshown_EfiledRepAsmtYr As String
        Dim AYStr As String
        Dim EfiledRepAsmtYr As String = ""
        Dim EFILING_REPORT_DATE As String = ""
        Dim FirstDueDate_str As String
        Dim Days_To_gen As Integer
        Dim DateToGen As String
        Dim DaysTo15Jan As Integer


        Call GetCompInfoFromGrid(MDIItax.Msfg_UserInfo, "3CD_EFILING_REPORT", EfiledRepAsmtYr, "", Nothing)

        lastshown_EfiledRepAsmtYr = GetGlobalConstantValue("3CDeFilingReportID", "")

        ' Exits when the stored 3CD id is already at or above the global 3CD id.
        If Val(EfiledRepAsmtYr) >= Val(lastshown_EfiledRepAsmtYr) Then Exit Sub

        Call GetCompInfoFromGrid(MDIItax.Msfg_UserInfo, "3CD_EFILING_REPORT_DATE", EFILING_REPORT_DATE, "", Nothing)

        FirstDueDate_str = GetGlobalConstantValue("TaxAuditDueDate", "")

        Days_To_gen = DateDiff(DateInterval.Day, CDate(VB6.Format(FirstDueDate_str, FullDateFormat)), CDate(VB6.Format(Today, FullDateFormat)))

        ' For example, a due date five days ahead gives -5 and still qualifies; six days ahead
        ' exits.
        If (Days_To_gen >= -5 And Days_To_gen <= 15) Then
            DateToGen = VB6.Format(FirstDueDate_str, FullDateFormat)
        Else
            Exit Sub
        End If

        If EFILING_REPORT_DATE = "" Then
            DaysTo15Jan = 30
        Else
            DaysTo15Jan = DateDiff(DateInterval.Day, CDate(VB6.Format(DateToGen, FullDateFormat)), CDate(VB6.Format(EFILING_REPORT_DATE, FullDateFormat)))
        End If

        ' A blank last date gives 30 here and always generates; a last date within -5..15 of the
        ' due date skips.
        If DaysTo15Jan < -5 Or DaysTo15Jan > 15 Then
            AYStr = Trim(GetGlobalConstantValue("3CD_eFilingReport_AutoGen_AY", ""))
            ' The true argument is passed through together with the assessment year text read from
            ' the global constant.
            Call form_3cd_filed_report(AYStr, True)

            Call SaveCompInfoToGrid(MDIItax.Msfg_UserInfo, "3CD_EFILING_REPORT", lastshown_EfiledRepAsmtYr, "", Nothing, False, False, False)
            Call SaveCompInfoToGrid(MDIItax.Msfg_UserInfo, "3CD_EFILING_REPORT_DATE", VB6.Format(Today, FullDateFormat), "", Nothing, False, False, False)

        End If

        Exit Sub
Err_Handler:
        Call msglog(Err.Description & Space(10) & "CheckAndShow3CDEfiledReport", False, True)
    End Sub

#End Region 'Etds report generation

#Region "Hard disk key"

    ''' <summary>
    ''' Builds the hard disk key for the drive holding Windows, first from an external helper
    ''' program's output file, then from drive details, then from a DLL call.
    ''' </summary>
    Public Function GetWindowsDrive_HDKey() As String
        Dim WindowsDrive As Integer
        On Error GoTo Err_Handler

        Dim retNoOFdrives As Integer
        Dim hdkey As String
        Dim fso As Scripting.FileSystemObject
        Dim windrive As String
        Dim hdkey_path As String
        Dim TempShellCmdStr As String
        Dim Cntr As Integer
        Dim FileNamefolder As String
        Dim FileNo3 As Integer
        Dim abcd As Boolean

        hdkey = ""
        fso = New Scripting.FileSystemObject

        ' GetDriveName returns the drive part such as "C:", and only its first character goes into
        ' the command string.
        windrive = fso.GetDriveName(fso.GetSpecialFolder(Scripting.SpecialFolderConst.WindowsFolder).Path)

        hdkey_path = curdir1 & "\WelrezoLic.exe"

        FileNamefolder = fso.GetSpecialFolder(Scripting.SpecialFolderConst.TemporaryFolder).Path & "\TempHdkeyWindowsDrive.txt"

        ' A leftover file from an earlier run is deleted so only output written by this run is
        ' read.
        If fso.FileExists(FileNamefolder) Then
            Call DeleteFileNew(FileNamefolder, "GetWindowsDrive_HDKey", "")
        End If

        ' The argument string uses #name$value pairs separated by "|", giving the drive letter,
        ' product tag and the file path the helper should write to.
        TempShellCmdStr = ("#RegDrive$" & Mid(windrive, 1, 1) & "|#Product$Saral" & "|#HdkeyWirtepath$" & FileNamefolder & "|")

        ' Runs the helper from the application folder; the 2000 argument is passed on to
        ' CheckAndShell.
        Call CheckAndShell(hdkey_path, TempShellCmdStr, False, AppWinStyle.NormalFocus, 2000, "")

        ' Only the first line of the output file is used, and the file is deleted after reading.
        If fso.FileExists(FileNamefolder) Then

            FileNo3 = FreeFile()
            FileOpen(FileNo3, FileNamefolder, OpenMode.Input, , OpenShare.Shared)
            ' Cntr holds the open file number so the error handler can close it; it is reset to 0
            ' once the file is closed.
            Cntr = FileNo3
            If Not EOF(FileNo3) Then
                hdkey = LineInput(FileNo3)
            End If
            FileClose(FileNo3)
            Cntr = 0
            Call DeleteFileNew(FileNamefolder, "GetWindowsDrive_HDKey", "")
            ' caniE is cleared around the Encrypt call and restored afterwards, so its previous
            ' value survives the call.
            abcd = caniE
            caniE = False
            hdkey = Encrypt(hdkey, 1)
            caniE = abcd
        End If

        ' A key that is blank or shorter than 5 characters after ReplaceSplCharFromHdKey falls
        ' back to drive details, then to the DLL.
        If Trim(hdkey) = "" Or Len(ReplaceSplCharFromHdKey(hdkey)) < 5 Then
            retNoOFdrives = GetBootPhysicalDrive(windrive, WindowsDrive)
            hdkey = Ret_AllDrvDet(retNoOFdrives)

            If Trim(hdkey) = "" Then
                hdkey = GetHDKeyFromDll(retNoOFdrives, WindowsDrive)
                ' Line feeds become ``` separators and spaces are dropped, so "\nABC\nDEF\n"
                ' becomes "```ABC```DEF```".
                hdkey = Replace(hdkey, Chr(10), "```")
                hdkey = Replace(hdkey, " ", "")

                ' Removes a leading separator, turning the example into "ABC```DEF```".
                If InStr(1, hdkey, "```") = 1 Then hdkey = Mid(hdkey, 4)

                ' A separator ending the string starts at Len minus 2, here 12-2=10, and is cut
                ' off, leaving "ABC```DEF"; an empty key gives 0 against -2 and is left alone.
                If InStrRev(hdkey, "```") = Len(hdkey) - 2 Then
                    hdkey = Mid(hdkey, 1, Len(hdkey) - 3)
                End If
            Else
                hdkey = Replace(hdkey, " ", "")
            End If

        End If

        ' Accented characters are replaced in the trimmed key before it is returned.
        GetWindowsDrive_HDKey = removeAccents(Trim(hdkey), True)

        fso = Nothing

        Exit Function

Err_Handler:
        Call msglog(Err.Description & Space(10) & "GetWindowsDrive_HDKey", False, True)

        ' Closes the output file only if the error happened while it was open.
        If Cntr <> 0 Then FileClose(Cntr)
    End Function

#End Region

End Module
