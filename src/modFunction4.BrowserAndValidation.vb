' Collects validation and environment helpers: date and PAN checks that return an error message or
' a formatted value, Chrome version and antivirus detection from installed-program listings, a
' report of the default browser, worksheet name deduplication, an encoded current-settings string,
' and promotion of staged update executables. Each routine traps errors, passes the message with
' its own name to msglog, and keeps whatever return value was assigned before the failure. They
' share form state through frmmain (txtName items 2 and 3, MsfgInter item 0) and module state such
' as select_status and curdir1.
Option Strict Off
Option Explicit On

Imports CommonUpdate
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Module modFunction4
    ''' <summary>
    ''' Returns an empty string when the text passes, otherwise a message for the user; only dtype
    ''' prefixes "DB", "DW" and "DE" are checked, and any other prefix passes.
    ''' </summary>
    Function OtherCommmonValidation(ByVal dtype As String, ByVal strTxt As String) As String
        OtherCommmonValidation = ""
        On Error GoTo ErrPart
        Dim leap_year As Boolean
        ' The flag named leap_year actually marks a date later than 31-Mar of the year in the
        ' first four characters of txtName(3).
        If Mid(Trim(dtype), 1, 2) = "DB" Then
            strTxt = datevalidity(Trim(strTxt), 0, 0)
            If CommonObj.is_date_fromDLL(strTxt) = True Then
                If DateDiff(DateInterval.Day, CDate("31-Mar-" & Mid(frmmain.txtName.Item(3).Text, 1, 4)), CDate(strTxt)) > 0 Then
                    leap_year = True
                End If
            End If
            If CommonObj.is_date_fromDLL(strTxt) = True Then
                ' When that flag is set and the date's year differs from the last four characters
                ' of txtName(3), the century is rewritten as 19. For example, if txtName(3) starts
                ' with 2023 and ends with 2024, 15/06/2030 becomes 15/06/1930, provided the
                ' normalized text ends in a four-digit year.
                If leap_year = True And Val(Mid(frmmain.txtName.Item(3).Text, Len(frmmain.txtName.Item(3).Text) - 3)) <> Year(CDate(strTxt)) Then
                    strTxt = Mid(strTxt, 1, Len(strTxt) - 4) & "19" & Mid(strTxt, Len(strTxt) - 1)
                End If
            End If
            If CommonObj.is_date_fromDLL(strTxt) = False Then
                OtherCommmonValidation = "Invalid Date! Format-dd/mm/yy "
                Exit Function
            End If
            ' The order of this ElseIf chain matters. INDIVIDUAL needs a year above 1900, and
            ' every status except HUF needs a year above 1000. Each date that gets this far must
            ' be strictly before today, so today's date is rejected.
            If Year(CDate(strTxt)) <= 1900 And UCase(Trim(select_status)) = "INDIVIDUAL" Then
                OtherCommmonValidation = "Year of the Date of Birth should be greater than 1900."
                Exit Function
            ElseIf Year(CDate(strTxt)) <= 1000 And UCase(Trim(select_status)) <> "HUF" Then
                OtherCommmonValidation = "Year should be greater than 1000."
                Exit Function
            ElseIf Not (DateDiff(DateInterval.Day, CDate(VB6.Format(strTxt, "dd-mmm-yyyy")), CDate(VB6.Format(Today, "dd-mmm-yyyy"))) > 0) Then
                OtherCommmonValidation = "Invalid date."
                Exit Function
            End If
        ElseIf Mid(Trim(dtype), 1, 2) = "DW" Or Mid(Trim(dtype), 1, 2) = "DE" Then
            strTxt = datevalidity(Trim(strTxt), 0, 0)
            If CommonObj.is_date_fromDLL(strTxt) = False Then
                OtherCommmonValidation = "Invalid Date! Format-dd/mm/yy "
                Exit Function
            End If
            Dim pre_year As String
            ' Takes the number before the first "-" in txtName(2) and subtracts one, so "2024-25"
            ' gives 2023 and dates before 1-Apr-2023 are rejected. If the text has no "-", Mid
            ' gets a negative length and raises an error, which is logged, and the function
            ' returns empty.
            pre_year = Val(Mid(frmmain.txtName.Item(2).Text, 1, InStr(1, frmmain.txtName.Item(2).Text, "-") - 1)) - 1
            If CDate(strTxt) < CDate("1-Apr-" & pre_year) Then
                OtherCommmonValidation = "Date should be on or after 1-Apr-" & pre_year
                Exit Function
            End If
        End If
        Exit Function
ErrPart:
        msglog(Err.Description & Space(10) & "OtherCommmonValidation", False, True)
    End Function
    ''' <summary>
    ''' Reads installed-program listings whose entries look like "Google Chrome,Ver:..." and are
    ''' separated by CrLf. It tries the current-user listing first and then the listing requested
    ''' with an empty argument. ChromeExist and anti_virus_name are ByRef outputs.
    ''' </summary>
    Function GetChromeVersion(Optional ByRef ChromeExist As Boolean = False, Optional ByRef get_antivirus As Boolean = False, Optional ByRef anti_virus_name As String = "") As String
        On Error GoTo Errhand
        Dim strinstalledSoftware As String, Index As Integer
        Dim ChromeDetails As String, strinstalledSoftware_tmp As String, ChromeVersion As String = ""
        ChromeDetails = ""
        strinstalledSoftware = List_Installed_Prgs("Current_User")
        strinstalledSoftware_tmp = strinstalledSoftware
        ' The antivirus name comes from the current-user listing first. If that is blank, it is
        ' taken from the listing used for Chrome, and then from a fresh full listing.
        If get_antivirus = True Then
            anti_virus_name = get_antivirus_name(strinstalledSoftware_tmp)
        End If
        If InStr(1, strinstalledSoftware, "Google Chrome,Ver", vbTextCompare) = 0 Then
            strinstalledSoftware = List_Installed_Prgs("")
        End If
        If get_antivirus = True And Trim(anti_virus_name) = "" Then
            anti_virus_name = get_antivirus_name(strinstalledSoftware)
            If Trim(anti_virus_name) = "" Then
                anti_virus_name = get_antivirus_name(List_Installed_Prgs(""))
            End If
        End If
        If InStr(1, strinstalledSoftware, "Google Chrome,Ver", vbTextCompare) > 0 Then
            ChromeExist = True
            ' Cuts the entry from "Google Chrome,Ver" up to the next CrLf, or to the end of the
            ' listing when it is the last entry.
            If InStr(InStr(1, strinstalledSoftware, "Google Chrome,Ver", vbTextCompare) + 1, strinstalledSoftware, vbCrLf) > 0 Then
                ChromeDetails = Mid(strinstalledSoftware, InStr(1, strinstalledSoftware, "Google Chrome,Ver", vbTextCompare), InStr(InStr(1, strinstalledSoftware, "Google Chrome,Ver", vbTextCompare) + 1, strinstalledSoftware, vbCrLf) - InStr(1, strinstalledSoftware, "Google Chrome,Ver", vbTextCompare))
            Else
                ChromeDetails = Mid(strinstalledSoftware, InStr(1, strinstalledSoftware, "Google Chrome,Ver", vbTextCompare))
            End If
        End If
        If Trim(ChromeDetails) <> "" Then
            ' The extra +1 skips one character after ",Ver:", so "Google Chrome,Ver: 120.0" yields
            ' "120.0".
            ChromeVersion = Mid(ChromeDetails, InStr(1, ChromeDetails, ",Ver:", vbTextCompare) + Len(",Ver:") + 1)
        End If
        If Trim(ChromeVersion) <> "" Then GetChromeVersion = ChromeVersion : Exit Function
        ' Fallback when no versioned entry gave a value: it matches a bare "Google Chrome" entry,
        ' preferring the current-user listing when that listing contains one.
        If InStr(1, strinstalledSoftware_tmp, "Google Chrome", vbTextCompare) > 0 Then
            strinstalledSoftware = strinstalledSoftware_tmp
        End If
        Index = InStr(1, strinstalledSoftware, "Google Chrome", vbTextCompare)
        If Index > 0 Then
            ChromeExist = True
            If InStr(Index, strinstalledSoftware, vbCrLf) > 0 Then
                ChromeDetails = Mid(strinstalledSoftware, Index, InStr(Index, strinstalledSoftware, vbCrLf) - Index)
            Else
                ChromeDetails = Mid(strinstalledSoftware, Index)
            End If
        End If
        If Trim(ChromeDetails) <> "" Then
            GetChromeVersion = Mid(ChromeDetails, InStr(1, ChromeDetails, ",Ver:", vbTextCompare) + Len(",Ver:") + 1)
        Else
            GetChromeVersion = ChromeVersion
        End If
        Exit Function
Errhand:
        msglog(Err.Description & Space(10) & "GetChromeVersion", False, True)
    End Function
    ''' <summary>
    ''' Appends " (2)", " (3)" and so on to the original name until XlSheetExists reports no match,
    ''' then writes the result back through shtName. If "Data" and "Data (2)" exist, the result is
    ''' "Data (3)".
    ''' </summary>
    Sub CheckForSheetNameConflict(ByRef xlSH As Object, ByVal xlWB As Object, ByRef shtName As String)
        Dim tmpSheetName As String, Cnt As Integer
        On Error GoTo Errhand
        tmpSheetName = shtName
        Cnt = 2
        Do While XlSheetExists(xlSH, xlWB, tmpSheetName, False)
            tmpSheetName = shtName & " (" & CStr(Cnt) & ")"
            Cnt = Cnt + 1
        Loop
        shtName = tmpSheetName
        Exit Sub
Errhand:
        msglog(Err.Description & Space(10) & "CheckForSheetNameConflict", False, True)
    End Sub
    ''' <summary>
    ''' Reads pipe-separated setting IDs from the global constant "ReadCurSettings" and looks up
    ''' each ID's current value. Pairs are joined as "A - x /B - y", encoded with AsciiEncrypt,
    ''' prefixed with "#CurrentSettings$" and ended with "|".
    ''' </summary>
    Function GetSettingsBasedOnIDs() As String
        On Error GoTo Errhand
        Dim tmpString As String = "", Cnt As Integer, DataStr As String, str As String, tmpArr() As String, tmp_current_setting As String, ubounder As Integer
        str = ModProcessFormula.GetGlobalConstantValue("ReadCurSettings", "")
        tmpArr = Split(str, "|")
        ubounder = UBound(tmpArr)
        ' Split of an empty string still returns one empty element, so the upper bound is forced
        ' to -1 and the loop does not run.
        If str = "" Then
            ubounder = -1
        End If
        For Cnt = LBound(tmpArr) To ubounder
            If tmpArr(Cnt) <> "" Then
                tmp_current_setting = Trim(ModProcessFormula.GetCurSetting(frmmain.MsfgInter.Item(0), tmpArr(Cnt), 0, False, "", False))
                tmpString = tmpString & " /" & tmpArr(Cnt) & " - " & tmp_current_setting
            End If
        Next
        ' Removes the separator added before the first pair.
        If Mid(tmpString, 1, 2) = " /" Then tmpString = Mid(tmpString, 3)
        DataStr = "#CurrentSettings$" & AsciiEncrypt(tmpString, 0, "GetSettingsBasedOnIDs")
        GetSettingsBasedOnIDs = DataStr & "|"
        Exit Function
Errhand:
        msglog(Err.Description & Space(10) & "GetSettingsBasedOnIDs", False, True)
    End Function
    ''' <summary>
    ''' Returns four labelled values, each separated by three spaces: the DEFAULT_BROWSER setting
    ''' (Soft), the TEMP_DEFAULT_BROWSER setting (26AS), the registry default under
    ''' HKEY_CURRENT_USER (PC), and DEFAULT_LOGIN_BROWSER_NEW (LOGIN).
    ''' </summary>
    Function GetDefaultBrowserof_PC_and_Software() As String
        Dim RegDefaultBrowser_path As String, strRegistry As String, soft_BrwsrStr As String, _
        s_26as_BrwsrStr As String, i As Integer, login_BrwsrStr As String, os_Ver As String
        On Error GoTo Errhand
        soft_BrwsrStr = Trim(ModProcessFormula.GetCurSetting(frmmain.MsfgInter.Item(0), "DEFAULT_BROWSER", 0, False, "", False))
        s_26as_BrwsrStr = Trim(ModProcessFormula.GetCurSetting(frmmain.MsfgInter.Item(0), "TEMP_DEFAULT_BROWSER", 0, False, "", False))
        login_BrwsrStr = Trim(ModProcessFormula.GetCurSetting(frmmain.MsfgInter.Item(0), "DEFAULT_LOGIN_BROWSER_NEW", 0, False, "", False))


        os_Ver = UCase(Trim(ModProcessFormula.get_OS_Version("")))
        If InStr(1, os_Ver, "WINDOWS XP", vbTextCompare) > 0 Then
            ' On XP the open command for https is read, and the executable name between the last
            ' backslash and ".EXE" is kept. For example, a path ending in \IEXPLORE.EXE yields
            ' "IEXPLORE".
            strRegistry = Trim(regQuery_A_Key(&H80000001, "Software\classes\https\Shell\open\command", "", ""))
            strRegistry = UCase(strRegistry)
            If InStrRev(strRegistry, "\") > 0 Then
                i = InStrRev(strRegistry, "\")
            End If
            If InStrRev(strRegistry, ".EXE", -1, vbTextCompare) > 0 Then
                strRegistry = Mid(strRegistry, i + 1, InStrRev(strRegistry, ".EXE", -1, vbTextCompare) - i - 1)
            End If
        Else
            ' On later Windows versions the UserChoice ProgId for http is read instead, for
            ' example "ChromeHTML".
            RegDefaultBrowser_path = "Software\Microsoft\Windows\Shell\Associations\UrlAssociations\http\UserChoice"
            strRegistry = UCase(Trim(regQuery_A_Key(&H80000001, RegDefaultBrowser_path, "progid", "")))
        End If
        ' Only Chrome and Internet Explorer identifiers get friendly names; any other value passes
        ' through in upper case.
        If InStr(1, strRegistry, "CHROMEHTML", vbTextCompare) > 0 Then
            strRegistry = "Chrome"
        ElseIf InStr(1, strRegistry, "IE.HTTP", vbTextCompare) > 0 Or InStr(1, strRegistry, "IEXPLORE", vbTextCompare) > 0 Then
            strRegistry = "Internet Explorer"
        End If
        GetDefaultBrowserof_PC_and_Software = soft_BrwsrStr & "(Soft)" & Space(3) & s_26as_BrwsrStr & "(26AS)" & Space(3) & strRegistry & "(PC)" & Space(3) & login_BrwsrStr & "(LOGIN)"
        Exit Function
Errhand:
        msglog(Err.Description & Space(10) & "GetDefaultBrowserof_PC_and_Software", False, True)
    End Function
    ''' <summary>
    ''' Returns the cleaned value, or an empty string when the value fails its check or the key is
    ''' neither "PAN" nor "DB".
    ''' </summary>
    Function ITweb_LoginDetails_ValidationFormat(ByVal strvalue As String, ByVal key As String) As String
        ITweb_LoginDetails_ValidationFormat = ""
        On Error GoTo Errhand
        Dim LoopCount As Integer
        ' A PAN must have 10 characters once spaces are removed: five letters, four characters
        ' that IsNumeric accepts, then a letter. For example, "abcde 1234 f" becomes "ABCDE1234F".
        If key = "PAN" Then
            strvalue = Replace(strvalue, " ", "")
            If Len(strvalue) <> 10 Then Exit Function
            For LoopCount = 1 To 5 Step 1
                If AscW(UCase(Mid(strvalue, LoopCount, 1))) >= 65 And AscW(UCase(Mid(strvalue, LoopCount, 1))) <= 90 Then
                Else
                    Exit Function
                End If
            Next LoopCount
            If Not IsNumeric(Mid(strvalue, 6, 4)) Or (AscW(UCase(Mid(strvalue, 10, 1))) < 65 Or AscW(UCase(Mid(strvalue, 10, 1))) > 90) Then
                Exit Function
            End If
            ' The spaces inserted here are removed again on return, so the net effect is
            ' upper-casing the value.
            strvalue = UCase(Mid(strvalue, 1, 5) & " " & Mid(strvalue, 6, 4) & " " & Mid(strvalue, 10, 1))
            Return Replace(strvalue, " ", "")
        ElseIf key = "DB" Then
            ' A date must be strictly before today. It is then reformatted through
            ' get_required_format with a DD/MM/YYYY pattern; today, future and unparseable dates
            ' return empty.
            strvalue = datevalidity((strvalue), 0, 0)
            If Trim(strvalue) <> "" Then
                If Not (DateDiff(DateInterval.Day, CDate(VB6.Format(strvalue, "dd-mmm-yyyy")), CDate(VB6.Format(Today, "dd-mmm-yyyy"))) > 0) Then
                    strvalue = ""
                Else
                    strvalue = get_required_format(strvalue & ",DD\/MM\/YYYY)")
                End If
            End If
            Return strvalue
        End If
        Exit Function
Errhand:
        msglog(Err.Description & Space(10) & "ITweb_LoginDetails_ValidationFormat", False, True)
    End Function
    ''' <summary>
    ''' Checks three staged copies in a fixed order: CheckUpdate.exe.sktsan, NewFile.exe and
    ''' CheckUpdate_new.exe. Each one found is handed to ReplaceLatestCheckupdate when
    ''' CheckUpdate.exe is missing or older. IsServerLictmp and DontTerminate are passed through
    ''' unchanged.
    ''' </summary>
    Sub Replace_LatestRenamed_CheckUpdateExe(ByVal IsServerLictmp As Byte, Optional ByVal DontTerminate As Boolean = False)
        On Error GoTo Errhand
        Dim objFF As New Scripting.FileSystemObject
        ' Tries to restore a missing CheckUpdate.exe from a reference copy before the comparisons.
        ' If it is still missing, the first staged copy found is used without any date check.
        If objFF.FileExists(curdir1 + "\Update\CheckUpdate.exe") = False Then
            CopyFileFromRef(curdir1 + "\Update\CheckUpdate.exe", "")
        End If
        If objFF.FileExists(curdir1 & "\Update\CheckUpdate.exe.sktsan") Then
            If objFF.FileExists(curdir1 & "\Update\CheckUpdate.exe") Then
                If objFF.GetFile(curdir1 & "\Update\CheckUpdate.exe.sktsan").DateLastModified > objFF.GetFile(curdir1 & "\Update\CheckUpdate.exe").DateLastModified Then
                    ReplaceLatestCheckupdate(curdir1 & "\Update\CheckUpdate.exe.sktsan", IsServerLictmp, DontTerminate)
                End If
            Else
                ReplaceLatestCheckupdate(curdir1 & "\Update\CheckUpdate.exe.sktsan", IsServerLictmp, DontTerminate)
            End If
        End If
        If objFF.FileExists(curdir1 & "\Update\NewFile.exe") Then
            ' The current file's timestamp is read afresh for each staged copy, so each comparison
            ' sees whatever an earlier replacement left in place.
            If objFF.FileExists(curdir1 & "\Update\CheckUpdate.exe") Then
                If objFF.GetFile(curdir1 & "\Update\NewFile.exe").DateLastModified > objFF.GetFile(curdir1 & "\Update\CheckUpdate.exe").DateLastModified Then
                    ReplaceLatestCheckupdate(curdir1 & "\Update\NewFile.exe", IsServerLictmp, DontTerminate)
                End If
            Else
                ReplaceLatestCheckupdate(curdir1 & "\Update\NewFile.exe", IsServerLictmp, DontTerminate)
            End If
        End If
        If objFF.FileExists(curdir1 & "\Update\CheckUpdate_new.exe") Then
            If objFF.FileExists(curdir1 & "\Update\CheckUpdate.exe") Then
                If objFF.GetFile(curdir1 & "\Update\CheckUpdate_new.exe").DateLastModified > objFF.GetFile(curdir1 & "\Update\CheckUpdate.exe").DateLastModified Then
                    ReplaceLatestCheckupdate(curdir1 & "\Update\CheckUpdate_new.exe", IsServerLictmp, DontTerminate)
                End If
            Else
                ReplaceLatestCheckupdate(curdir1 & "\Update\CheckUpdate_new.exe", IsServerLictmp, DontTerminate)
            End If
        End If
        Exit Sub
Errhand:
        msglog(Err.Description & Space(10) & "Replace_LatestRenamed_CheckUpdateExe", False, True)
    End Sub
End Module
