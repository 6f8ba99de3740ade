Option Strict Off
Option Explicit On

imports Microsoft.VisualBasic.Compatibility
Imports Microsoft
Imports System.Data.OleDb
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.[Shared]
Imports System.Runtime.InteropServices

Imports System.IO
Imports System.Windows.Forms

Partial Module modFunction3
	
    ''' <summary>
    ''' Returns whether the GSTIN (and, when given, the month) may be processed, and reports allowed
    ''' and remaining GSTIN and e-return counts through the ByRef parameters. With ForUpdate True it
    ''' records the GSTIN and month in WMdata1.txt instead of judging. Any error goes to
    ''' Err_Handler, so the result stays at whatever was set before the error, False by default.
    ''' </summary>
    Function ValidateGSTFileCount(ByVal GSTIN As String, ByVal Month_Renamed As String, Optional ByVal CountOnly As Boolean = False, Optional ByVal ForUpdate As Boolean = False, Optional ByVal forereturn As Boolean = False, Optional ByRef allowedfilecount As Integer = - 1, Optional ByRef remainingfilecount As Integer = - 1, Optional ByRef allowedereturncount As Integer = - 1, Optional ByRef remainingereturncount As Integer = - 1) As Boolean

        On Error GoTo Err_Handler
        Dim Extented_FeatureString As String
        Dim ponumstr As String
        Dim checklist_of_months As String
        Dim File_val_Date As String
        Dim REGFILEPATH As String
        Dim checkfilepath As String

        Dim fs As Scripting.FileSystemObject
        Dim MYFILE As String
        Dim mirrorfolder_path As String
        Dim dim_arr(25) As String
        Dim Lastelement As Integer
        Dim ponumstr1 As String
        Dim Lastelement1 As Integer
        Dim ponumstr2 As String
        Dim Lastelement2 As Integer

        Dim ponumstr3 As String

        Dim newfilename As String

        Dim MD5Hash As MD5Hash
        MD5Hash = New MD5Hash
        fs = New Scripting.FileSystemObject

        ' The Allow_All_Features shortcut applies only when a decision is asked for; CountOnly
        ' callers still go on to get the counts computed.
        If CountOnly = False Then
            'Gst Extent Trial Section
            If Allow_All_Features Then Return True
        End If
        ' When the GST registration option is positive, the function returns True before any
        ' counting, so the ByRef counts keep their caller-supplied values (-1 by default).
        If CommonObj.get_GST_reg_option_fromDll > 0 Then
            Return True
        Else
            If CommonObj.get_PrevYearGST_reg_option_fromDll > 0 Then
                Dim extentlimit As Integer = CommonObj.get_ExtentSavingLimit_fromDll
                If extentlimit > 0 Then
                    Extented_FeatureString = "GSTEXTENT" & Val(Mid("2024-2025", 1, 4))
                    ' The GSTIN allowance is the extent limit divided by 5, rounded half up by
                    ' adding 0.5 before Int. For example, a limit of 12 gives Int(2.9) = 2, and a
                    ' limit of 13 gives Int(3.1) = 3. The e-return allowance equals the full
                    ' limit.
                    allowedfilecount = Int((extentlimit / 5) + 0.5)
                    allowedereturncount = extentlimit
                    ' For any other assessment year the answer is True. A CountOnly caller still
                    ' falls through so the counts are filled in under the "GSTEXTENT" record key.
                    If AssYear <> "2024-2025" Then
                        ValidateGSTFileCount = True
                        If CountOnly = False Then Return ValidateGSTFileCount
                    End If
                Else
                    Return True
                End If
            Else
                Dim extentlimit As Integer = CommonObj.get_DemoExtentSavingLimit_fromDll
                If extentlimit > 0 Then
                    Extented_FeatureString = "GSTDEMO"
                    allowedfilecount = Int((extentlimit / 5) + 0.5)
                    allowedereturncount = extentlimit
                Else
                    ' The trial allowances come from global constants, with separate keys
                    ' depending on whether either registration option is set. Val of an empty
                    ' value gives 0, which later makes remainingfilecount 1.
                    Extented_FeatureString = "GSTTRIAL_NEW"
                    If CommonObj.get_reg_option_fromDll = 0 And CommonObj.get_PrevYearReg_Option_fromDll = 0 Then
                        allowedereturncount = Val(GetGlobalConstantValue("GSTTrialEreturnCount", ""))
                        allowedfilecount = Val(GetGlobalConstantValue("GSTTrialEreturnGSTINCount", ""))
                    Else
                        allowedereturncount = Val(GetGlobalConstantValue("GSTTrialEreturnCount_ForSaral", ""))
                        allowedfilecount = Val(GetGlobalConstantValue("GSTTrialEreturnGSTINCount_ForSaral", ""))
                    End If
                End If
            End If
        End If
        REGFILEPATH = CommonObj.get_regFilePath_fromDll
        ' checkfilepath is the folder of the registration file, meaning everything before its last
        ' backslash.
        checkfilepath = Mid(REGFILEPATH, 1, InStrRev(REGFILEPATH, "\", Len(REGFILEPATH), CompareMethod.Binary) - 1)
        MYFILE = data_folder_path & "\OtherData"
        mirrorfolder_path = curdir1 & "\Mirror_Files"
        ' The month is suffixed with ay_First_part, so stored entries take the form
        ' GSTIN:month+suffix and are matched the same way below.
        If Month_Renamed <> "" Then Month_Renamed &= ay_First_part
        ' Three copies of WMdata1.txt are kept: beside the registration file, under OtherData in
        ' the data folder, and in Mirror_Files. This block restores whichever copies are missing
        ' from the ones that exist.
        If ForUpdate = False Then
            If fs.FileExists(checkfilepath & "\WMdata1.txt") = False Then
                If fs.FileExists(MYFILE & "\WMdata1.txt") Then
                    fs.CopyFile(MYFILE & "\WMdata1.txt", checkfilepath & "\WMdata1.txt", True)
                    If fs.FileExists(mirrorfolder_path & "\WMdata1.txt") = False Then
                        fs.CopyFile(checkfilepath & "\WMdata1.txt", mirrorfolder_path & "\WMdata1.txt", True)
                    End If
                Else
                    If fs.FileExists(mirrorfolder_path & "\WMdata1.txt") Then
                        fs.CopyFile(mirrorfolder_path & "\WMdata1.txt", checkfilepath & "\WMdata1.txt", True)
                        fs.CopyFile(mirrorfolder_path & "\WMdata1.txt", MYFILE & "\WMdata1.txt", True)
                    Else
                        'Else data file not available validate file count is incomplete
                        If allowedfilecount > 0 Then
                            remainingfilecount = allowedfilecount
                        Else
                            remainingfilecount = 1
                        End If
                        remainingereturncount = allowedereturncount
                        Return True
                    End If
                End If
            Else
                If fs.FileExists(MYFILE & "\WMdata1.txt") = False Then
                    If fs.FileExists(mirrorfolder_path & "\WMdata1.txt") Then
                        fs.CopyFile(mirrorfolder_path & "\WMdata1.txt", MYFILE & "\WMdata1.txt", True)
                    Else
                        ' The registration-folder copy exists here but the data copy does not and
                        ' there is no mirror, so the registration copy seeds both.
                        fs.CopyFile(checkfilepath & "\WMdata1.txt", MYFILE & "\WMdata1.txt", True)
                        fs.CopyFile(checkfilepath & "\WMdata1.txt", mirrorfolder_path & "\WMdata1.txt", True)
                    End If
                Else
                    If fs.FileExists(mirrorfolder_path & "\WMdata1.txt") = False Then
                        fs.CopyFile(checkfilepath & "\WMdata1.txt", mirrorfolder_path & "\WMdata1.txt", True)
                    End If
                End If
            End If
            ' If the copies disagree with the data-folder copy, the one whose field 2 holds the
            ' most semicolon-separated entries wins and overwrites the other two. On a tie between
            ' the first two, the else branch runs. For example, counts 3, 3 and 2 (registration,
            ' mirror, data) pick the mirror, because 3 > 2.
            If (MD5Hash.GetCRC(checkfilepath & "\WMdata1.txt") <> MD5Hash.GetCRC(MYFILE & "\WMdata1.txt")) Or (MD5Hash.GetCRC(mirrorfolder_path & "\WMdata1.txt") <> MD5Hash.GetCRC(MYFILE & "\WMdata1.txt")) Then
                FileReadWrite(checkfilepath & "\WMdata1.txt", True, 25, Extented_FeatureString, "R", dim_arr, "", Nothing, 0, "", False, False, "ValidateGSTFileCount", False, Nothing)
                If Trim(dim_arr(0)) = Extented_FeatureString Then ponumstr1 = Trim(dim_arr(2))
                ' The number of entries is the number of semicolons. For example,
                ' "01-Jan-2025;A:x;B:y" gives 2.
                Lastelement1 = Len(ponumstr1) - Len(Replace(ponumstr1, ";", ""))
                FileReadWrite(mirrorfolder_path & "\WMdata1.txt", True, 25, Extented_FeatureString, "R", dim_arr, "", Nothing, 0, "", False, False, "ValidateGSTFileCount1", False, Nothing)
                If Trim(dim_arr(0)) = Extented_FeatureString Then ponumstr2 = Trim(dim_arr(2))
                Lastelement2 = Len(ponumstr2) - Len(Replace(ponumstr2, ";", ""))
                FileReadWrite(MYFILE & "\WMdata1.txt", True, 25, Extented_FeatureString, "R", dim_arr, "", Nothing, 0, "", False, False, "ValidateGSTFileCount2", False, Nothing)
                If Trim(dim_arr(0)) = Extented_FeatureString Then ponumstr3 = Trim(dim_arr(2))
                Lastelement = Len(ponumstr3) - Len(Replace(ponumstr3, ";", ""))
                If Lastelement1 > Lastelement2 Then
                    If Lastelement1 > Lastelement Then
                        newfilename = checkfilepath & "\WMdata1.txt"
                    Else
                        newfilename = MYFILE & "\WMdata1.txt"
                    End If
                Else
                    If Lastelement2 > Lastelement Then
                        newfilename = mirrorfolder_path & "\WMdata1.txt"
                    Else
                        newfilename = MYFILE & "\WMdata1.txt"
                    End If
                End If
                If UCase(newfilename) <> UCase(checkfilepath & "\WMdata1.txt") Then fs.CopyFile(newfilename, checkfilepath & "\WMdata1.txt", True)
                If UCase(newfilename) <> UCase(mirrorfolder_path & "\WMdata1.txt") Then fs.CopyFile(newfilename, mirrorfolder_path & "\WMdata1.txt", True)
                If UCase(newfilename) <> UCase(MYFILE & "\WMdata1.txt") Then fs.CopyFile(newfilename, MYFILE & "\WMdata1.txt", True)
            End If
            ' In the record, field 0 is the key, field 1 the semicolon list of GSTINs, field 2 a
            ' date followed by GSTIN:month entries, and field 3 an optional validity date.
            FileReadWrite(checkfilepath & "\WMdata1.txt", True, 25, Extented_FeatureString, "R", dim_arr, "", Nothing, 0, "", False, False, "ValidateGSTFileCount3", False, Nothing)
            If Trim(dim_arr(0)) = Extented_FeatureString Then
                checklist_of_months = Trim(dim_arr(1))
                ponumstr = Trim(dim_arr(2))
                File_val_Date = Trim(dim_arr(3))
            End If
            If File_val_Date <> "" Then
                ' If the validity date is earlier than today, the difference is negative. In that
                ' case all four counts are zeroed and the call is refused.
                If DateDiff(DateInterval.Day, CDate(VB6.Format(Now, "dd-mmm-yyyy")), CDate(VB6.Format(CDate(File_val_Date), "dd-mmm-yyyy"))) < 0 Then
                    remainingereturncount = 0
                    remainingfilecount = 0
                    allowedereturncount = 0
                    allowedfilecount = 0
                    ValidateGSTFileCount = False
                    Exit Function
                End If
            End If
            ' Field 2 starts with a date stamp written at update time, so each semicolon marks one
            ' used e-return. For example, an allowance of 10 with "01-Jan-2025;A:x;B:y" leaves 8.
            ' Field 1 is built as list & ";" & GSTIN, so each semicolon there is one recorded
            ' GSTIN.
            remainingereturncount = allowedereturncount - (Len(ponumstr) - Len(Replace(ponumstr, ";", "")))
            If allowedfilecount > 0 Then
                remainingfilecount = allowedfilecount - (Len(checklist_of_months) - Len(Replace(checklist_of_months, ";", "")))
            Else
                ' A non-positive GSTIN allowance means there is no GSTIN limit. Reporting 1 lets
                ' the remainingfilecount > 0 checks below pass.
                remainingfilecount = 1
            End If
            ' Negative remainders, which occur when more entries exist than are allowed, are
            ' reported as 0.
            If remainingereturncount < 0 Then remainingereturncount = 0
            If remainingfilecount < 0 Then remainingfilecount = 0
            If CountOnly = False Then
                ' A GSTIN:month pair that is already recorded is allowed whatever the remaining
                ' counts are. InStr with CompareMethod.Text matches case-insensitively and also as
                ' a substring.
                If (Trim(Month_Renamed) <> "") And (InStr(1, ponumstr, GSTIN & ":" & Month_Renamed, CompareMethod.Text) > 0) Then
                    ValidateGSTFileCount = True
                Else
                    If forereturn Then
                        ' For e-returns, the GSTIN must be already listed or fit in a spare GSTIN
                        ' slot, and e-return quota must remain in either case.
                        If ((InStr(1, checklist_of_months, GSTIN, CompareMethod.Text) > 0) And remainingereturncount > 0) Or (remainingfilecount > 0 And remainingereturncount > 0) Then
                            ValidateGSTFileCount = True
                        End If
                    Else
                        If (InStr(1, checklist_of_months, GSTIN, CompareMethod.Text) > 0) Or remainingfilecount > 0 Then
                            ValidateGSTFileCount = True
                        End If
                    End If
                End If
            Else
                ' In CountOnly mode the answer is simply whether quota of the requested kind
                ' remains.
                If forereturn Then
                    If remainingereturncount > 0 Then ValidateGSTFileCount = True
                Else
                    If remainingfilecount > 0 Then ValidateGSTFileCount = True
                End If
            End If
        Else
            If ForUpdate Then
                ' An empty GSTIN means there is nothing to record, so the function exits and
                ' returns False.
                If GSTIN = "" Then Exit Function 'Delete() function is calling the function then no need to add GSTIN if delete the record of information
                If fs.FileExists(checkfilepath & "\WMdata1.txt") Then
                    FileReadWrite(checkfilepath & "\WMdata1.txt", True, 25, Extented_FeatureString, "R", dim_arr, "", Nothing, 0, "", False, False, "ValidateGSTFileCount4", False, Nothing)
                    If Trim(dim_arr(0)) = Extented_FeatureString Then
                        checklist_of_months = Trim(dim_arr(1))
                        ponumstr = Trim(dim_arr(2))
                    End If
                End If
                ' The file is rewritten only when something new has to be added: a month entry not
                ' yet present, or a GSTIN not yet listed. When the GSTIN is already listed,
                ' dim_arr(1) keeps the list read just above.
                If (Month_Renamed <> "" And InStr(1, ponumstr, GSTIN & ":" & Month_Renamed, CompareMethod.Text) = 0) Or (InStr(1, checklist_of_months, GSTIN, CompareMethod.Text) = 0) Then
                    If (InStr(1, checklist_of_months, GSTIN, CompareMethod.Text) = 0) Then dim_arr(1) = checklist_of_months & ";" & GSTIN
                    ' The first entry of field 2 is a date stamp, which is what makes the
                    ' semicolon count at the top equal the number of GSTIN:month entries.
                    If Trim(ponumstr) = "" Then ponumstr = VB6.Format(Now, "dd-mmm-yyyy")
                    If Month_Renamed <> "" Then ponumstr = ponumstr + ";" & GSTIN & ":" & Month_Renamed
                    dim_arr(2) = ponumstr
                    FileReadWrite(checkfilepath & "\WMdata1.txt", True, 25, Extented_FeatureString, "W", dim_arr, "", Nothing, 0, "", False, False, "ValidateGSTFileCount5", False, Nothing)
                    ' After writing, the other two copies are overwritten so all three match,
                    ' which keeps the consistency check above from firing on the next call.
                    fs.CopyFile(checkfilepath & "\WMdata1.txt", mirrorfolder_path & "\WMdata1.txt", True)
                    fs.CopyFile(checkfilepath & "\WMdata1.txt", MYFILE & "\WMdata1.txt", True)
                End If
            End If
        End If
        fs = Nothing
        Exit Function
Err_Handler: 
        ' The error text is logged through msglog with the function name appended, and the
        ' function returns without rethrowing.
        msglog(Err.Description + Space(TokenStatistics) + "ValidateGSTFileCount", False, True)
        Exit Function
    End Function

    ''' <summary>
    ''' Limits repeated navigation to the same page. URLs are compared case-insensitively, ignoring
    ''' the https/http difference and any query string. count rises on a repeat and resets to 1 on a
    ''' new URL. After 4 repeats (or 19 for the completeCaList page), count becomes -1 and False is
    ''' returned. The next call with the same URL then starts again from 0.
    ''' </summary>
    Public Function cannavigateurl(ByVal URL As String, ByRef ref_urlstr As String, ByRef count As Integer) As Boolean
        On Error GoTo Err_Handler
        Dim temp_url As String = ""
        cannavigateurl = False
        If Trim(URL) <> "" Then
            temp_url = Replace(URL, "https:", "http:")
        End If
        If Trim(ref_urlstr) <> "" Then
            ' ref_urlstr is ByRef, so the caller's stored URL is normalised in place and remembers
            ' the last distinct page.
            ref_urlstr = Replace(ref_urlstr, "https:", "http:")
        End If
        If InStr(1, ref_urlstr, "?") > 0 Then
            ref_urlstr = Mid(ref_urlstr, 1, InStr(1, ref_urlstr, "?") - 1)
        End If
        If InStr(1, temp_url, "?") > 0 Then
            temp_url = Mid(temp_url, 1, InStr(1, temp_url, "?") - 1)
        End If

        If Trim(UCase(temp_url)) = Trim(UCase(ref_urlstr)) Then
            count = count + 1
        Else
            count = 1
            ' The new, normalised URL becomes the reference for the following calls.
            ref_urlstr = temp_url
        End If
        If count < 5 Then
            cannavigateurl = True
        ElseIf (count < 20) And InStr(1, ref_urlstr, "/MyAccount/completeCaList.html", CompareMethod.Text) > 0 Then
            cannavigateurl = True
        Else
            ' Setting -1 means the next matching call increments to 0, which again allows
            ' navigation.
            count = -1
            cannavigateurl = False
        End If
        Exit Function
Err_Handler:
        msglog(Err.Description + Space(TokenStatistics) + "cannavigateurl", False, True)
    End Function
    ''' <summary>
    ''' frm is late bound and must expose cur_url and last_doc_url. Submission is allowed unless the
    ''' marker "#url$#element$" for this page and element has already been appended by
    ''' set_Submitdone_identity. On error the function returns False.
    ''' </summary>
    Public Function Can_Submit(ByRef frm As Object, ByVal element_Name As String, Optional ByRef URL As String = "") As Boolean
        On Error GoTo Err_Handler
        Dim temp_url As String
        If Trim(URL) <> "" Then
            temp_url = Replace(URL, "https:", "http:")
        Else
            temp_url = Replace(frm.cur_url, "https:", "http:")
        End If
        If InStr(1, temp_url, "?") > 0 Then
            temp_url = Mid(temp_url, 1, InStr(1, temp_url, "?") - 1)
        End If

        If InStr(1, frm.last_doc_url, "#" & temp_url & "$#" & element_Name & "$", CompareMethod.Text) = 0 Then
            Can_Submit = True
        End If
        Exit Function
Err_Handler:
        msglog(Err.Description + Space(TokenStatistics) + "Can_Submit", False, True)
    End Function
    ''' <summary>
    ''' Appends the "#url$#element$" marker to frm.last_doc_url, so that later Can_Submit calls for
    ''' the same page (ignoring scheme and query string) and element return False. The marker format
    ''' here must stay identical to the one in Can_Submit.
    ''' </summary>
    Public Sub set_Submitdone_identity(ByRef frm As Object, ByVal element_Name As String, Optional ByRef URL As String = "")
        On Error GoTo Err_Handler
        Dim temp_url As String

        If Trim(URL) <> "" Then
            temp_url = Replace(URL, "https:", "http:")
        Else
            temp_url = Replace(frm.cur_url, "https:", "http:")
        End If
        If InStr(1, temp_url, "?") > 0 Then
            temp_url = Mid(temp_url, 1, InStr(1, temp_url, "?") - 1)
        End If
        ' last_doc_url only grows, so a marker stays in place for as long as the form keeps that
        ' string.
        frm.last_doc_url = frm.last_doc_url & "#" & temp_url & "$#" & element_Name & "$"
        Exit Sub
Err_Handler:
        msglog(Err.Description + Space(TokenStatistics) + "set_Submitdone_identity", False, True)
    End Sub
End Module
