' Menu handlers on the main form read the clicked item's Tag, upper-case it and branch to GST,
' ITR, tax-audit JSON and MIS routines kept in shared modules. Most browser-driven actions first
' call ChromeVersionValid and stop when it sets retval to True. They then pass a tag-specific
' keyword and an optional command line to LoginToIT_Chrom. Each handler uses On Error GoTo, so any
' failure is logged through msglog with the handler's name instead of being raised.
Imports ADODB
Imports System.Data.OleDb

Partial Friend Class frmmain
	Inherits System.Windows.Forms.Form
	
    Public Sub mnuGSTR6ereturnArr_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuGSTR6ereturnArr.Click
		Dim Index As Integer = mnuGSTR6ereturnArr.GetIndex(eventSender)
		On Error GoTo ErrHandler
		Dim cal_code As String
		' The Tag, not the caption, selects the return type. Trimming and upper-casing make the
		' match ignore case and padding.
		cal_code = UCase(Trim(mnuGSTR6ereturnArr(Index).Tag))
		' The item is disabled while the shared routine runs so it cannot be clicked again
		' mid-run. The error handler re-enables it if that routine fails.
		mnuGSTR6ereturnArr(Index).Enabled = False
        modFunction4.mnuGSTRereturnArr_Click_Event("GSTR6", cal_code, "", False)
		mnuGSTR6ereturnArr(Index).Enabled = True
		Exit Sub
ErrHandler: 
        msglog(Err.Description & Space(10) & "mnuGSTR6ereturnArr_Click", False, True)
        mnuGSTR6ereturnArr(Index).Enabled = True
    End Sub
	
    Public Sub mnuGStRinstructions_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuGStRinstructions.Click
        On Error GoTo ErrHandler
        ' ShellExecute opens the instruction page with the system's default handler for the
        ' address. A show flag of 1 displays the launched window normally.
        ShellExecute(Me.Handle.ToInt32, "Open", "http://software-vendor.example/CAERP_Instructions.htm", "", "", 1)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "mnuGStRinstructions_Click", False, True)
    End Sub
    ''' <summary>
    ''' A Tag that matches no branch falls through to Exit Sub and does nothing.
    ''' </summary>
    Public Sub mnuGSTusrsrvcs_Click(ByRef Index As Integer)
        Dim retval As Boolean
        On Error GoTo ErrHandler
        Dim cal_code As String

        cal_code = UCase(Trim(MDIItax.mnuGSTusrsrvcs(Index).Tag))

        If cal_code = "CRTCHALAN_WITHOUTLOGIN" Then 'Added for chromeversion login process
            ' ChromeVersionValid reports through its ByRef retval argument. True means the browser
            ' check failed or was refused, so the handler stops before any automation starts.
            Call ChromeVersionValid(1, False, retval, False, "", False, False, False)
            If retval Then
                Exit Sub
            End If
            LoginToIT_Chrom("GST_CRTCHALAN_WITHOUTLOGIN", "", True, False, "", False, "", False)

        ElseIf cal_code = "TRACKPAY" Then 'Added for chromeversion login process
            Call ChromeVersionValid(1, False, retval, False, "", False, False, False)
            If retval Then
                Exit Sub
            End If
            ' The GSTIN is read from the grid through a formula and has all spaces removed. It is
            ' then wrapped by ChromeCmdlineformat under the key AssesseGSTIN, so the portal page
            ' can open for that taxpayer.
            LoginToIT_Chrom("GST_TRACKPAY", ChromeCmdlineformat(Replace(get_result_from_formula(msfg1, "[GETVALF(@0.08.00.00.00.00IN22)]"), " ", ""), "AssesseGSTIN", ""), True, False, "", False, "", False)

        ElseIf cal_code = "SEARCH_TAXPAY_INOUT" Then 'Added for chromeversion login process
            Call ChromeVersionValid(1, False, retval, False, "", False, False, False)
            If retval Then
                Exit Sub
            End If
            LoginToIT_Chrom("GST_SEARCH_TAXPAY_INOUT", "", True, False, "", False, "", False)

        ElseIf cal_code = "HOLIDAY_LIST" Then 'Added for chromeversion login process
            Call ChromeVersionValid(1, False, retval, False, "", False, False, False)
            If retval Then
                Exit Sub
            End If
            LoginToIT_Chrom("GST_HOLIDAYLIST", "", True, False, "", False, "", False)
        ElseIf cal_code = "SEARCHOFFICEADDR" Then 'Added for chromeversion login process
            Call ChromeVersionValid(1, False, retval, False, "", False, False, False)
            If retval Then
                Exit Sub
            End If
            LoginToIT_Chrom("GST_SEARCHOFFICEADDR", "", True, False, "", False, "", False)
        ElseIf cal_code = "TRACKAPPSTATUS" Then 'Added for chromeversion login process
            Call ChromeVersionValid(1, False, retval, False, "", False, False, False)
            If retval Then
                Exit Sub
            End If
            LoginToIT_Chrom("GST_TRACKAPPSTATUS", "", True, False, "", False, "", False)
        ElseIf cal_code = "GST_ENABLE_API_WEB" Then
            ' This is the only branch that skips the browser-version check.
            GST_Enable_API_Access(True)
        End If

        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "mnuGSTusrsrvcs_Click", False, True)
    End Sub
	
    Public Sub mnuItrXMLimport_Click(ByRef Index As Integer)
		On Error GoTo ErrHandler
        Dim cal_code As Object
        ' The converter database is copied from the install folder into the per-user application
        ' folder before any branch runs, so every import sees a fresh copy.
        CopyFileNew(curdir1 & "\converter\converted.mdb", CurUserAPPpath & "\converted.mdb", True, "mnuItrXMLimport_Click", 0)
        cal_code = UCase(MDIItax.mnuItrXMLimport(Index).Tag)
        Select Case cal_code
            Case "MASS_XML_DOWNLOAD_IMPORT"
                MassItrXMLdownload(False, False)
            Case "UPDTCONVDB2013ABOVE"
                mnuconverterdatabase_Click(0, "", "", False)
            Case "DIFF_SNGLE_XML_DWNLOD_IMPRT"
                ' The currently open file must close first. A return value of 1 cancels the
                ' import.
                If imgclosefile_ClickEvent() = 1 Then
                    Exit Sub
                End If
                ' The two single-file variants differ only in the second argument: True for a
                ' different file, False for the current one.
                MassItrXMLdownload(True, True)

            Case "CUR_SNGLE_XML_DWNLOD_IMPRT"
                MassItrXMLdownload(True, False)
        End Select
        Exit Sub

ErrHandler:
        msglog(Err.Description & Space(10) & "mnuItrXMLimport_Click", False, True)
    End Sub
	
    Public Sub mnu3cdJSONimport_Click(ByRef Index As Integer)
        On Error GoTo ErrHandler
        Dim cal_code As Object
        Dim filepath As String = ""
        Dim automation_method As String = ""
        Dim command_line As String = ""
        ' Pipes are added to both sides so that only whole entries match. For example, constant
        ' "A|B" becomes "|A|B|", and year B is found as "|B|", while a partial value like "A|" in
        ' a longer entry cannot match.
        If InStr("|" & GetGlobalConstantValue("FORM3CD_ENABLEDYEAR", "") & "|", "|" & AssYear & "|") = 0 Then
            ' The year shown in the message is formed from characters 1–5 and 8–9 of AssYear, so
            ' "ABCDEFGHI" becomes "ABCDEFGHI" cut to "ABCDEHI".
            Call MsgWelrezo("2526", "AsstYr", Mid(AssYear, 1, 5) & Mid(AssYear, 8, 2), "")
            Exit Sub
        End If
        ' The guards run in a fixed order: read-only file, no open file, file locked by an error,
        ' unlock refused, then an empty txtname(6) after spaces are removed. Each failing guard
        ' shows its own message code and leaves nothing copied.
        If CheckReadOnlyFile() Then Exit Sub
        If curfile = "" Then
            MsgWelrezo("2471", "", "", "")
            Exit Sub
        ElseIf FileLockedByError = 1 Then
            MsgWelrezo("2493", "", "", "")
            Exit Sub
        End If
        If UnlockWithMsg(Me, 1, False, False) = False Then Exit Sub
        If Trim(Replace(txtname(6).Text, " ", "")) = "" Then
            MsgWelrezo("1534", "", "", "")
            Exit Sub
        End If
        CopyFileNew(curdir1 & "\converter\converted.mdb", CurUserAPPpath & "\converted.mdb", True, "mnu3cdJSONimport_Click", 0)
        cal_code = UCase(MDIItax.mnu3cdJSONimport(Index).Tag)

        Select Case cal_code
            Case "3CD_JSON_DWNLOD_IMPRT"
                If BlockOnlineFeatures("3CD_JSON_DWNLOD_IMPRT", "") = True Then Exit Sub
                ' GetMethodForAutomation fills automation_method by reference. That value is
                ' reused by the block check and is also passed on in the command line.
                If GetMethodForAutomation(automation_method, "DEFAULT_3CDJSON_IMPORT", False) = False Then Exit Sub
                '''''block menu for unregistered users.
                If CheckWebfeatureBlocked_new("CAERP_MENU_BLOCK", "3CDJSONDOWNLOAD", False, automation_method) Then Exit Sub
                ' Automation starts only if the confirmation dialog returns Yes.
                If MsgWelrezo("2469", "", "", "") = MsgBoxResult.Yes Then
                    filepath = CreatePathForChrom26asDown()
                    command_line = command_line & ChromeCmdlineformat(filepath, "ZIPPATH", "")
                    command_line = command_line & ChromeCmdlineformat(automation_method, "AUTOMATION_METHOD", "")
                    ' Data folder and year are appended as $KEY%value$KEY% segments, the same
                    ' delimiter form used for $AY% in the login case.
                    command_line = command_line & "$DATA_FOLDER_PATH%" & data_folder_path & "$DATA_FOLDER_PATH%" & _
                                        "$AY%" & AssYear & "$AY%"
                    LoginToIT_Chrom("3CD_JSON_DWNLOD_IMPRT", command_line, False, False, "", False, "", False)
                End If
            Case "3CD_JSON_IMPRT"
                ' This passes True as the last argument, unlike the converter update in the ITR
                ' import menu, which passes False.
                mnuconverterdatabase_Click(0, "", "", True)

        End Select
        Exit Sub

ErrHandler:
        msglog(Err.Description & Space(10) & "mnu3cdJSONimport_Click", False, True)
    End Sub
	
    Public Sub mnuOnlineArray_Chrome_Click(ByRef Index As Integer)
        Dim retval As Boolean
        Dim AadhaarMobileNoLinked As String
        On Error GoTo ErrHandler
        ' The browser check runs before the Tag is read, so every tag in this menu requires it.
        Call ChromeVersionValid(1, False, retval, False, "", False, False, False)
        If retval Then
            Exit Sub
        End If
        Dim cal_code As Object
        cal_code = UCase(MDIItax.mnuOnlineArray_Chrome(Index).Tag)

        Select Case cal_code
            Case "LOGIN"
                ' For setup option 2, an extra feature check gates login and e-return.
                If filemodule.InstalledSetupOption = 2 Then
                    If Not ChkFeatureAvailable(Me, "OTHERS", True, False) Then
                        Exit Sub
                    End If
                End If
                LoginToIT_Chrom("LOGIN", "$AY%" & AssYear & "$AY%", False, False, "", False, "", False)
            Case "ERETURN"
                ' The formula returns a return-type label built from several form fields. Only
                ' labels that trim and upper-case to ORIGINAL, REVISED or UPDATED RETURN continue;
                ' any other result shows message 2021 and stops.
                AadhaarMobileNoLinked = get_result_from_formula(msfg1, "S#$X={[GETVALF(@0.03.00.00.00.00IN3)]},$Y={[GETVALF(@0.03.00.00.00.00IN4)]},$Z={[GETVALF(@0.07.00.00.00.00IN9)]}" & _
                "E#[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]<2013)?" & _
                "[IF($X=Revised)?[IF($Y=Rectified)?3:2]:[IF($Y=Rectified)?1:0]]" & _
                ":[IF($X=Updated Return)?Updated Return:[IF([FORM1GETVALF(@1.04.01.00.00.00IN2)]=139(8A) - Updated return)?Updated Return:[IF($X=Revised)?[IF($Z=Defective)?Revised_Defective:" & _
                "[IF($Y=Rectified)?Revised_Rectified:Revised]]:[IF($Z=Defective)?Defective:[IF($Y=Rectified)?Rectified:Original]]]]]]")
                If Not (UCase(Trim(AadhaarMobileNoLinked)) = "ORIGINAL" Or UCase(Trim(AadhaarMobileNoLinked)) = "REVISED" Or UCase(Trim(AadhaarMobileNoLinked)) = "UPDATED RETURN") Then
                    MsgWelrezo("2021", "", "", "")
                    Exit Sub
                End If
                If filemodule.InstalledSetupOption = 2 Then
                    If Not ChkFeatureAvailable(Me, "OTHERS", True, False) Then
                        Exit Sub
                    End If
                End If


                ' The ERETURN item is marked checked and disabled before XML generation. It stays
                ' that way after XMLITRForms runs, and is reverted only when no ITR form has been
                ' entered.
                MDIItax.mnuOnlineArray_Chrome(menu_index(MDIItax.mnuOnlineArray_Chrome, "ERETURN")).Checked = True
                MDIItax.mnuOnlineArray_Chrome(menu_index(MDIItax.mnuOnlineArray_Chrome, "ERETURN")).Enabled = False
                If Trim(filemodule.itr_alreadyentered) <> "" Then

                    XMLITRForms(Trim(filemodule.itr_alreadyentered), False, "")
                Else
                    MsgWelrezo("1266", "", "", "")
                    MDIItax.mnuOnlineArray_Chrome(menu_index(MDIItax.mnuOnlineArray_Chrome, "ERETURN")).Checked = False
                    MDIItax.mnuOnlineArray_Chrome(menu_index(MDIItax.mnuOnlineArray_Chrome, "ERETURN")).Enabled = True
                End If

        End Select
        Exit Sub

ErrHandler:
        msglog(Err.Description & Space(10) & "mnuOnlineArray_Chrome_Click", False, True)
    End Sub
	
    Public Sub mnuOpenpath_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuOpenpath.Click
        On Error GoTo ErrHandler
        ' The handler only records this item's name in mnuOther.Tag and does no other work.
        mnuOther.Tag = mnuOpenpath.Name
        Exit Sub

ErrHandler:
        msglog(Err.Description & Space(10) & "mnuOpenpath_Click", False, True)
    End Sub
    ''' <summary>
    ''' The attribute stops the JIT from inlining or optimising this method, so it always runs as
    ''' its own stack frame.
    ''' </summary>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining Or System.Runtime.CompilerServices.MethodImplOptions.NoOptimization)>
    Public Sub mnuITRMIS_Click(ByRef Index As Integer)
        On Error GoTo ErrHandler
        Dim cal_code As String
        Dim command_line As String

        cal_code = UCase(Trim(MDIItax.mnuITRMIS(Index).Tag))

        Select Case cal_code
            Case "RECREATE"
                ' ITRMISRecreation is True only while the MIS work runs. It is cleared on the
                ' early exit, after the work, and in the error handler.
                ITRMISRecreation = True
                If Not ITRMISRecreateRequired(AssYear, True, "RECREATE", False) Then
                    ITRMISRecreation = False
                    Exit Sub
                End If
                ' ">a" is appended to proc_stack before the restore runs.
                proc_stack = proc_stack & ">" & "a"
                mnurestoremis_Click()
                ITRMISRecreation = False

            Case "UPDATE"
                ITRMISRecreation = True
                If Not ITRMISRecreateRequired(AssYear, True, "UPDATE", True) Then
                    ITRMISRecreation = False
                    Exit Sub
                End If
                MsgWelrezo("1487", "", "", "")
                ' With AssYear X, the argument becomes
                ' "SELF*##Type$UPDATEMIS|#AsmntYr$X|#MsgReq$YES|#AvoidChk$TRUE|". Each setting is
                ' a #Key$Value pair ending in a pipe.
                command_line = "#Type$" & "UPDATEMIS" & "|" & "#AsmntYr$" & AssYear & "|" & "#MsgReq$" & "YES" & "|#AvoidChk$TRUE|"
                ' A new instance of this same executable is launched from curdir1 to perform the
                ' update. The flag is then cleared at once, because ShellExecute does not wait for
                ' that process to finish.
                ShellExecute(Me.Handle.ToInt32, "Open", curdir1 & "\" & My.Application.Info.AssemblyName & ".exe", "SELF*#" & command_line, "", 1)
                ITRMISRecreation = False
        End Select
        Exit Sub

ErrHandler:
        msglog(Err.Description & Space(10) & "mnuITRMIS_Click", False, True)
        ITRMISRecreation = False
    End Sub
	
End Class
