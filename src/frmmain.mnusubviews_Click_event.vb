' Dispatches a menu tag string to the action it names: opening sub-windows through
' openmenusubwindow, permanent info, billing screens, MIS reports and rebuilds, Excel reports and
' several other dialogs. Branches read shared globals such as GST_Software, CurActiveForm,
' ay_First_part and AssYear, and several set a global flag just before a call and clear it just
' after, so the called code sees the flag only during that call. Any runtime error jumps to
' err_Renamed, which logs it and falls through to exiterr, the same exit that normal paths take,
' where the FileSystemObject is released.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic.PowerPacks
Imports VB = Microsoft.VisualBasic
Imports System.Data.OleDb
Imports System.Math
Partial Friend Class frmmain
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' strtag is only read here, and the method calls itself with a literal "PERMANENT INFO" from
	''' the BILL DETAILS branch.
	''' </summary>
	Public Sub mnusubviews_Click_event(ByRef strtag As String)
		On Error GoTo err_Renamed

        Dim IsConBillOpened As Boolean
        ' Needed only for the FileExists check in VIEW BILLS; it is released at exiterr, or
        ' directly before the early exit in GENERATE BILL.
        Dim fs As New Scripting.FileSystemObjectClass

        Dim hform As System.Object
        Dim window_name, header As String
        Dim i As Integer

        Select Case strtag
            Case "Interhead setoff", "Index List"
                ' Exit For makes the body run at most once, and the index is never used; if
                ' mnusubviews has no items, the body is skipped and no window opens.
                For i = 0 To MDIItax.mnusubviews.Count - 1
                    hform = return_mnuobject(strtag, MDIItax.mnuview)
                    ' Window name is the menu object's Tag trimmed, spaces removed, upper-cased
                    ' and stripped of "&"; a Tag of "Interhead &setoff" gives "INTERHEADSETOFF",
                    ' while the header from Text "Interhead &setoff" becomes "Interhead setoff".
                    window_name = UCase(Replace(Trim(hform.Tag), " ", ""))
                    window_name = Replace(Trim(window_name), "&", "")
                    header = Replace(Trim(hform.Text), "&", "")
                    Call openmenusubwindow(window_name, header, False)
                    Exit For
                Next i
            Case "AGRI_INCOME"
                For i = 0 To MDIItax.mnusubviews.Count - 1
                    hform = return_mnuobject(strtag, MDIItax.mnuview)
                    ' Here the window name is fixed and only the header comes from the menu text.
                    window_name = "AGRI INCOME"
                    header = Replace(Trim(hform.Text), "&", "")
                    Call openmenusubwindow(window_name, header, True)
                    Exit For
                Next i
            Case "ADVCURYEAR"
                For i = 0 To MDIItax.mnusubviews.Count - 1
                    hform = return_mnuobject(strtag, MDIItax.mnuview)
                    window_name = "Advancetaxcurrentyear"
                    header = "Advancetaxcurrentyear"
                    ' The third argument is omitted here, so openmenusubwindow's default for it
                    ' applies.
                    Call openmenusubwindow(window_name, header)
                    Exit For
                Next i
            Case "234C_INTEREST_CALC"
                For i = 0 To MDIItax.mnusubviews.Count - 1
                    hform = return_mnuobject(strtag, MDIItax.mnuview)
                    window_name = "234C_Caluclation"
                    header = Replace(Trim(hform.Text), "&", "")
                    Call openmenusubwindow(window_name, header, True)
                    Exit For
                Next i
            Case "PERMANENT INFO"
                ' In GST mode an open FBT form must close first: an extra Picexit_Click runs when
                ' its grid is visible, and if CurActiveForm is still FRMFBT afterwards the method
                ' stops without opening permanent info.
                If GST_Software = 1 Then
                    If UCase(Trim(CurActiveForm)) = "FRMFBT" Then
                        If frmfbt.msfg_fbt.Visible = True Then frmfbt.Picexit_Click(Nothing, New System.EventArgs())
                        frmfbt.Picexit_Click(Nothing, New System.EventArgs())
                        If UCase(Trim(CurActiveForm)) = "FRMFBT" Then Exit Sub
                    End If
                End If

                Call Open_Permenentinfo(strtag)
                GoTo exiterr

            Case "BILL DETAILS"
                ' Billing needs a permanent-info value; if it is blank the user is asked (message
                ' 491), permanent info is opened through a recursive call, and the value is
                ' checked again, stopping with message 492 if it is still blank.
                If ThisFeatureApplicable("BILLING") = False Then Exit Sub
                Call get_Permanent_info(MDIItax.MSFG_Pinfo)
                If Trim(get_result_from_formula(MDIItax.MSFG_Pinfo, "[PINFOVAL(@5.25.00.00.00.00IN4)]")) = "" Then
                    If MsgWelrezo("491") = MsgBoxResult.No Then Exit Sub
                    ' BillStart is 1 only for the duration of the recursive call.
                    BillStart = 1
                    Call mnusubviews_Click_event("PERMANENT INFO")
                    BillStart = 0
                    If Trim(get_result_from_formula(MDIItax.MSFG_Pinfo, "[PINFOVAL(@5.25.00.00.00.00IN4)]")) = "" Then
                        Call MsgWelrezo("492")
                        Exit Sub
                    End If
                End If
                window_name = "BillDetails"
                header = "Bill Details"
                ' IsBilling is 1 only while the window opens, and BillFlag is cleared once it
                ' returns.
                IsBilling = 1
                Call openmenusubwindow(window_name, header, False)
                IsBilling = 0
                BillFlag = 0

            Case "VIEW BILLS"
                If ThisFeatureApplicable("BILLING") = False Then Exit Sub
                ' CheckAndOpenBillinfo sets IsConBillOpened by reference; when True, this method
                ' owns the cleanup after the dialog, deleting ConBillInfo.txt if present and
                ' closing conBill if open.
                If Not CheckAndOpenBillinfo(IsConBillOpened) Then Exit Sub
                frmBill.ShowDialog()
                ' The form is disposed only when it is no longer loaded after the modal dialog
                ' returns.
                If IsFormLoaded("frmBill") = False Then frmBill.Dispose()
                If IsConBillOpened Then
                    If fs.FileExists(data_folder_path & "\OtherData\ConBillInfo.txt") Then DeleteFileNew(data_folder_path & "\OtherData\ConBillInfo.txt", "mnusubviews_Click_event")
                    If conBill.State = ADODB.ObjectStateEnum.adStateOpen Then conBill.Close()
                End If

            Case "GENERATE BILL"

                ' Form data is copied into msfg1 before dataforforms_30 prepares the FormBill
                ' data; when that returns False no document is generated.
                Call formtogrid(Me, msfg1)
                If dataforforms_30(MDIItax.MSFGforms, "FormBill", conothers, "") = False Then
                    ' Exit Sub bypasses exiterr, so fs is released here instead.
                    fs = Nothing
                    Exit Sub
                End If
                Call common_click("Form_Bill", "DOC")
            Case "MIS_REPORT"
                If CanEditInserverCopy("MIS_REPORT") = False Then Exit Sub
                ' In GST mode frmMIS is loaded without being shown, exported to Excel and closed,
                ' with Select called first when its handle does not yet exist; otherwise it is
                ' shown modally and the MIS connection is reset afterwards.
                If GST_Software = 1 Then

                    If IsFormLoaded("frmMIS") = False Then frmMIS.form_load_manual()
                    frmMIS.cmdexporttoexcel_Click_event()
                    If IsFormLoaded("frmMIS") = True Then
                        If frmMIS.IsHandleCreated = False Then
                            frmMIS.Select()
                        End If
                        frmMIS.Close()
                    End If
                Else
                    frmMIS.ShowDialog()
                    If IsFormLoaded("frmMIS") = False Then Disposeforms(frmMIS)
                    SetMisConnection()
                End If
                GoTo exiterr

            Case "MISDATA"
                ' An unregistered copy gets message 250 and nothing is rebuilt.
                If UnRegister = True Then
                    MsgWelrezo("250")
                    Exit Sub
                End If

                If GST_Software = 1 Then
                    If UCase(Trim(CurActiveForm)) = "FRMFBT" Then
                        If frmfbt.msfg_fbt.Visible = True Then frmfbt.Picexit_Click(Nothing, New System.EventArgs())
                        frmfbt.Picexit_Click(Nothing, New System.EventArgs())
                        If UCase(Trim(CurActiveForm)) = "FRMFBT" Then Exit Sub
                    End If
                End If
                If CanEditInserverCopy("RECREATEMIS") = True Then
                    ' The ">f1", ">f2" and ">f3" markers appended to proc_stack record which
                    ' branch made the following call.
                    proc_stack = proc_stack & ">f1"
                    mnurestoremis_Click()
                End If

            Case "MISDATAFAST"
                If UnRegister = True Then
                    MsgWelrezo("250")
                    Exit Sub
                End If
                If CanEditInserverCopy("RECREATEMIS") = True Then
                    ' recreateMISFast is 1 only while mnurestoremis_Click runs, which is the sole
                    ' difference from the MISDATA branch besides the FBT check.
                    recreateMISFast = 1
                    proc_stack = proc_stack & ">f2"
                    mnurestoremis_Click()
                    recreateMISFast = 0
                End If

            Case "MIS_DETAILS"
                ' The feature count is written before the permission check, so attempts that are
                ' then refused are counted too.
                write_featurecount_inuserdata("MASS_ADVCALC")
                If CanEditInserverCopy("MIS_DETAILS") = True Then
                    ' The first four characters of ADV_PLANNER_ENABLED_TILL set the last allowed
                    ' year; with AssYear "2025-2026" and ay_First_part 2025 above that limit, the
                    ' message names AY "2026-27" (2025+1, then 26+1).
                    If ay_First_part > Val(Mid(GetGlobalConstantValue("ADV_PLANNER_ENABLED_TILL"), 1, 4)) Then
                        ' A blank release date picks message 31; otherwise message 1573 also shows
                        ' that date.
                        If Trim(GetGlobalConstantValue("MassAdvTaxplannarReleaseDate")) = "" Then
                            Call MsgWelrezo("31", "AY|MenuName", CStr(ay_First_part + 1) & "-" & CStr(Mid(AssYear, 8) + 1) & "|" & MDIItax.mnusubviews.Item(CShort(menu_index(MDIItax.mnusubviews, "MIS_DETAILS"))).Text)
                        Else
                            Call MsgWelrezo("1573", "AY|MenuName|Date", CStr(ay_First_part + 1) & "-" & CStr(Mid(AssYear, 8) + 1) & "|" & MDIItax.mnusubviews.Item(CShort(menu_index(MDIItax.mnusubviews, "MIS_DETAILS"))).Text & "|" & GetGlobalConstantValue("MassAdvTaxplannarReleaseDate"))
                        End If
                        Exit Sub
                    End If
                    ' A True result from CheckFileLock(7) stops here; after the dialog the lock is
                    ' released by closing its file handle when nonzero and deleting
                    ' ConMassAdvanceTaxLock.txt.
                    If CheckFileLock(7) = True Then Exit Sub

                    'Always Set MIS Connection before doing MIS Operation
                    Call MIS_UpdateFromGrdToDB(False)
                    frmextra.ShowDialog()
                    If IsFormLoaded("frmextra") = False Then frmextra.Dispose()
                    SetMisConnection()

                    If ifreeLockfile(7) <> 0 Then
                        FileClose(ifreeLockfile(7))
                    End If
                    DeleteFileNew(data_folder_path & "\OtherData\ConMassAdvanceTaxLock.txt", "mnusubviews_Click_event2")
                End If

                GoTo exiterr

            Case "COMP", "ASSESSEE"


                If GST_Software = 1 Then
                    ' In GST mode COMP moves to the next GST window unless the FBT form is active,
                    ' and ASSESSEE closes an active FBT form, only logging if it stays active;
                    ' outside GST mode both tags call changemode.
                    If UCase(Trim(strtag)) = "COMP" And UCase(Trim(CurActiveForm)) <> "FRMFBT" Then
                        Call GSTNext_Window()
                    ElseIf UCase(Trim(strtag)) = "ASSESSEE" And UCase(Trim(CurActiveForm)) = "FRMFBT" Then
                        If frmfbt.msfg_fbt.Visible = True Then frmfbt.Picexit_Click(Nothing, New System.EventArgs())
                        frmfbt.Picexit_Click(Nothing, New System.EventArgs())
                        If UCase(Trim(CurActiveForm)) = "FRMFBT" Then
                            SpecialErrorMsgLog("FRMFBT not closed properly", "mnusubviews_Click_event1")
                        End If
                    End If
                Else
                    Call changemode()
                End If

                GoTo exiterr

            Case "SHORTC"
                mnushortcuts_Click()
            Case "CITY_PIN_WARD", "USER_LIST"
                mnuviewlist_Click_event(strtag)
            Case "TRIAL0"
                ' The TRIAL0 menu item's own index is passed to LoadTrailBalance.
                If ThisFeatureApplicable("TRIALBAL") = True Then LoadTrailBalance(menu_index(MDIItax.mnusubviews, "TRIAL0"))
            Case "FINALISEDFILETRACKCHANGES"
                MnuLockTrackChanges_Click()
            Case "EFILING_REPORT"
                If GST_Software = 0 Then
                    ' Years beyond eFilingReport_HighestEnbld_Yr are refused with message 1012.
                    If ay_First_part > Val(GetGlobalConstantValue("eFilingReport_HighestEnbld_Yr")) Then
                        Call MsgWelrezo("1012", "AY", CStr(ay_First_part) & "-" & Mid(AssYear, 8, 2))
                        Exit Sub
                    End If
                    ' The first argument depends on the year: 6 from 2022, 5 for 2021, 4 for 2016
                    ' to 2020, otherwise 3 with a final False; with AssYear "2025-2026" the value
                    ' string is "56|2526|25-26".
                    If ay_First_part >= 2022 Then
                        GenerateReportinXl(6, "AsmtYr_MIS|AsmtYr_Efil|Asmt_Yr", Mid(AssYear, 4, 1) & Mid(AssYear, 9, 1) & "|" & Mid(AssYear, 3, 2) & Mid(AssYear, 8, 2) & "|" & Mid(AssYear, 3, 2) & "-" & Mid(AssYear, 8, 2), "", True, True)
                    ElseIf ay_First_part >= 2021 Then
                        GenerateReportinXl(5, "AsmtYr_MIS|AsmtYr_Efil|Asmt_Yr", Mid(AssYear, 4, 1) & Mid(AssYear, 9, 1) & "|" & Mid(AssYear, 3, 2) & Mid(AssYear, 8, 2) & "|" & Mid(AssYear, 3, 2) & "-" & Mid(AssYear, 8, 2), "", True, True)
                    ElseIf ay_First_part >= 2016 Then
                        GenerateReportinXl(4, "AsmtYr_MIS|AsmtYr_Efil|Asmt_Yr", Mid(AssYear, 4, 1) & Mid(AssYear, 9, 1) & "|" & Mid(AssYear, 3, 2) & Mid(AssYear, 8, 2) & "|" & Mid(AssYear, 3, 2) & "-" & Mid(AssYear, 8, 2), "", True, True)
                    Else
                        GenerateReportinXl(3, "AsmtYr_MIS|AsmtYr_Efil|Asmt_Yr", Mid(AssYear, 4, 1) & Mid(AssYear, 9, 1) & "|" & Mid(AssYear, 3, 2) & Mid(AssYear, 8, 2) & "|" & Mid(AssYear, 3, 2) & "-" & Mid(AssYear, 8, 2), "", True, False)
                    End If

                Else
                    ' Under setup option 2 the OTHERS feature must be available before the GST
                    ' report runs.
                    If InstalledSetupOption = 2 Then 'GSTONLY Option
                        If ChkFeatureAvailable(Me, "OTHERS", True, False) = False Then Exit Sub
                    End If
                    Call GenerateReportinXl_GST()
                End If
            Case "SHOWDATAPATH"
                ' impcon is set to 25 before frmblankforms opens, and
                ' after_blankform_close_process runs once the dialog has closed.
                impcon = 25
                frmblankforms.ShowDialog()
                If IsFormLoaded("frmblankforms") = False Then Disposeforms(frmblankforms)
                proc_stack = proc_stack & ">f3"
                Call after_blankform_close_process()
            Case "SHOWUSERSLIST"
                Call generate_modified_users_report()
            Case "GST"
                OpenGST_EXE()
            Case "FORM3CDREPORT"
                form_3cd_filed_report()
        End Select
        GoTo exiterr
' Logs the error text, ten spaces and the method name, then continues into exiterr so fs is still
' released.
err_Renamed: msglog(Err.Description & Space(10) & "mnusubviews_Click_event")
exiterr: 
        fs = Nothing
		Exit Sub
	End Sub

End Class
