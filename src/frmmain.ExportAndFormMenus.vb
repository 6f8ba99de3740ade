' Menu handlers on the main form that open modal dialogs, export to Excel, generate paper forms
' and run an external converter to import return data. Most handlers continue only when
' compulsory() returns 1. They disable their menu item or the form while working and re-enable it
' on both the normal path and the errhand path, and every handler logs errors through msglog
' tagged with its own name. The converter import builds a "#KEY$value|" argument string, launches
' converter.exe, blocks until it exits, then reads the first line of converterImport.log to decide
' whether to change year and run frmblankforms' import-all routine. The flags
' Avoidformloadforvarref, impcon and Is3cdImported_succflly carry state between this form and
' frmblankforms.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class frmmain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The main form is disabled while the modal dialog is open. errhand re-enables it too, so an
    ''' exception cannot leave the form locked.
    ''' </summary>
    Private Sub mnucolset_Click()
        On Error GoTo errhand
        Me.Enabled = False
        frmskinbook.ShowDialog() '##33_community
        ' The dialog is disposed only when IsFormLoaded reports it as no longer loaded once
        ' ShowDialog returns.
        If IsFormLoaded("frmskinbook", "") = False Then
            Disposeforms(frmskinbook)
        End If
        Me.Enabled = True
        Exit Sub
errhand:
        Me.Enabled = True
        Call msglog(Err.Description & Space(10) & "mnucolset_Click", False, True)
    End Sub

    ''' <summary>
    ''' IsMassImport = 1 together with a non-blank xmlFolderPath turns on mass XML download. A
    ''' non-blank importAY replaces the default year. Is_3cdjsonImport skips the open-form and
    ''' close-file checks and sends the PAN, the current year and the 3CD tag constants to the
    ''' converter.
    ''' </summary>
    Sub mnuconverterdatabase_Click(Optional ByRef IsMassImport As Byte = 0, Optional ByRef xmlFolderPath As String = "", Optional ByRef importAY As String = "", Optional ByRef Is_3cdjsonImport As Boolean = False)
        On Error GoTo errhand
        Dim fsoEReturn As Scripting.FileSystemObject
        Dim filename As String = ""
        Dim filNum As Integer
        Dim imgclosefilevisiblestatus As Boolean = False
        Dim rtnValue As Double
        Dim filNum1 As Integer
        Dim strbuffer, strbuffer1 As String
        Dim conver As ADODB.Connection
        Dim ckhdotnetframework As Byte
        Dim ProcID As Integer
        fsoEReturn = New Scripting.FileSystemObject
        ' The flag is cleared first so that the check after import-all only sees the result of
        ' this run.
        Is3cdImported_succflly = 0
        ' When the framework check returns 0, the user is offered the download and the import
        ' stops.
        ckhdotnetframework = CheckDotnetFrameworkVersion(imgclosefilevisiblestatus, False)
        If ckhdotnetframework = 0 Then
            CheckAndDownloadOtherfeature(Me, "DOTNET4Full", False, False, False)
            Exit Sub
        End If
        If InstalledSetupOption = 2 Then
            If ChkFeatureAvailable(Me, "OTHERS", True, False) = False Then Exit Sub
        End If
        ' Everything below runs only when check_folder_create_if_not succeeds for the converter
        ' folder and converter.exe. Otherwise the Else branch reports that folder path.
        If check_folder_create_if_not(curdir1 & "\SupportPrg\Converter", False, "converter.exe") = True Then
            filename = curdir1 & "\converterImport.log"
            ' Any old log is deleted first, so a log found after the converter exits can only come
            ' from this run.
            If fsoEReturn.FileExists(filename) = True Then Call DeleteFileNew(filename, "mnuconverterdatabase_Click", "")
            conver = New ADODB.Connection
            ' converted.mdb is opened only as a probe and closed at once. If it fails to open,
            ' message 40 is shown and nothing is launched.
            If OpenCon_ReadonlyMdb(conver, CurUserAPPpath & "\converted.mdb", False, False, -1, True, False, 3) = True Then
                conver.Close()
                conver = Nothing
            Else
                conver = Nothing
                Call MsgWelrezo("40", "", "", "")
                Exit Sub
            End If
            If Is_3cdjsonImport = False Then
                ' The empty Then branch means "proceed". The import needs MDIItax to be focusable,
                ' no active form and Frmsal1 not loaded; otherwise message 3016 is shown.
                If MDIItax.CanFocus = True AndAlso Trim(CurActiveForm) = "" AndAlso IsFormLoaded("Frmsal1", "") = False Then
                Else
                    Call MsgWelrezo("3016", "FormID", "Json/XML", "")
                    Exit Sub
                End If
            End If
            If Is_3cdjsonImport = False Then
                ' A return of 1 from imgclosefile_ClickEvent cancels the import before the
                ' converter starts.
                If imgclosefile_ClickEvent() = 1 Then  '## 4_periodicals
                    Exit Sub
                End If
            End If
            ' An importAY of " 2023-2024 " becomes "2023-2024". A blank value falls back to
            ' "2024-2025".
            If Trim(importAY) <> "" Then
                strbuffer1 = Trim(importAY)
            Else
                strbuffer1 = "2024-2025"
            End If
            ' Each setting is written as "#KEY$value|" for getArgColVal-style parsing. Val turns a
            ' blank or non-numeric global constant into 0.
            strbuffer = "#LOWESTAY$" & Val(GetGlobalConstantValue("lowestEnabledYearXMLimport", "")) & "|#HIGHESTAY$" & "2024-2025" & "|#DEFAULTAY$" & strbuffer1 & "|#BlockConvertorImport$" & Val(GetGlobalConstantValue("BlockConvertorImport", "")) & "|#Registered$" & UnRegister & "|#reg_option$" & CommonObj.get_reg_option_fromDll & "|" '## 13_pepper
            strbuffer = strbuffer & "#ERETURNFOLDERPATH$" & xmlFolderPath & "|"
            If Is_3cdjsonImport = True Then
                ' The PAN comes from txtname(6), uppercased with all spaces removed; for example
                ' "ab cd" becomes "ABCD".
                strbuffer = strbuffer & "#PAN$" & UCase(Replace(txtname(6).Text, " ", "")) & "|#IS_3CDJSONIMPORT$YES|"
                strbuffer = strbuffer & "#CURRENTAY$" & AssYear & "|"
                strbuffer = strbuffer & "#GC_PanTagConst_3CD$PAN|#GC_AYTagConst_3CD$AssessmentYear|#GC_MainTagConst_3CD$PartA|"
            End If
            ' "#BLK$1|" is appended only when ThisFeatureApplicable reports IMPORT as not
            ' applicable.
            If ThisFeatureApplicable("IMPORT", True, "2024-2025") = False Then strbuffer = strbuffer & "#BLK$1|"
            ' A non-zero return is treated as the process id. A return of 0 skips the wait and
            ' goes straight to the log check.
            rtnValue = CheckAndShell(curdir1 & "\SupportPrg\Converter\converter.exe", "#DATAPATH$" & data_folder_path & "|" & strbuffer, False, AppWinStyle.NormalFocus, -1, "")
            If rtnValue <> 0 Then
                ' Waiting with INFINITE on a SYNCHRONIZE handle blocks this thread until
                ' converter.exe exits, so the log is complete before it is read.
                ProcID = OpenProcess(SYNCHRONIZE, -1, CInt(rtnValue))
                Call WaitForSingleObject(ProcID, INFINITE)
                CloseHandle(ProcID)
            End If
            If fsoEReturn.FileExists(filename) = True Then
                filNum = FreeFile()
                FileOpen(filNum, filename, OpenMode.Input, , OpenShare.Shared)
                ' filNum1 mirrors the open file number so errhand can close it. It is reset to 0
                ' right after FileClose so the handler does not close the file a second time.
                filNum1 = filNum
                ' Only the first line of the log is read. It holds the same kind of key/value
                ' string, parsed with getArgColVal.
                If EOF(filNum) = False Then strbuffer = LineInput(filNum)
                FileClose(filNum)
                filNum1 = 0
                If Trim(strbuffer) <> "" Then
                    ' The import continues only when CONTINUE is YES. Any other value just leads
                    ' to the log being deleted.
                    If UCase(Trim(getArgColVal("CONTINUE", strbuffer))) = "YES" Then
                        If Is_3cdjsonImport = True Then
                            ' Avoidformloadforvarref is set to 1 around each touch of
                            ' frmblankforms and set back to 0 afterwards. errhand also resets it.
                            Avoidformloadforvarref = 1
                            frmblankforms.Is_3cdjsonImport = 1
                            Avoidformloadforvarref = 0
                        Else
                            Dim YearImport As String
                            ' If the converter reports a different ASSYEAR, the year is switched
                            ' first. If the switch fails, the log is deleted and the import stops.
                            YearImport = getArgColVal("ASSYEAR", strbuffer)
                            If YearImport <> AssYear Then
                                If Not CBool(SET_Assesyear(False, YearImport, "Individual", "Individual")) Then
                                    DeleteFileNew(filename, "mnuconverterdatabase_Click", "")
                                    Exit Sub
                                End If
                            End If
                        End If
                        ' impcon is set to 2 before import-all runs.
                        impcon = 2
                        Avoidformloadforvarref = 1
                        If IsFormLoaded("frmblankforms", "") = True Then
                        Else
                            ' form_load_manual runs only when frmblankforms is not already loaded.
                            frmblankforms.form_load_manual()
                        End If
                        If IsMassImport = 1 And Trim(xmlFolderPath) <> "" Then frmblankforms.IsMassXMLdownload = 1
                        frmblankforms.MassXMLDwnldPath = Trim(xmlFolderPath)
                        Avoidformloadforvarref = 0
                        ' Import-all runs synchronously here, so the 3CD result flag is already
                        ' set when the next lines read it.
                        frmblankforms.cmdImportAll_Click(Nothing, New System.EventArgs())
                        If Is_3cdjsonImport = True Then
                            Show3cdDetails()
                            FraMassImport.Visible = False
                            ' A value of 1 shows message 242 and any other non-zero value shows
                            ' 245. A value of 0 shows nothing and skips moving the JSON file and
                            ' writing the record.
                            If Is3cdImported_succflly <> 0 Then
                                If Is3cdImported_succflly = 1 Then ShowPopUpMsg("#MsgID$242|", False, "", "") Else ShowPopUpMsg("#MsgID$245|", False, "", "")
                                Dim strPathjsonimport As String = UCase(Trim(getArgColVal("JSONPATH", strbuffer)))
                                Dim twtp_FILENAME_Save1 As String = ""
                                Move3CDJson_ToOrginalPath(strPathjsonimport, AssYear, True, twtp_FILENAME_Save1)
                                ' Cell (5,24) stores the record under "#CY_3CD_ConvertorImport$"
                                ' as batchno^saved file name^timestamp, with the timestamp in
                                ' "dd-mmm-yyyy hh.mm.ss AMPM" form.
                                msfg1.set_TextMatrix(5, 24, GetOrSetArgValue(msfg1.get_TextMatrix(5, 24), "#CY_3CD_ConvertorImport$", "|", "", True, batchno & "^" & twtp_FILENAME_Save1 & "^" & VB6.Format(Now, "dd-mmm-yyyy hh.mm.ss AMPM")))
                            End If
                            Is3cdImported_succflly = 0
                        End If
                    End If
                End If
                ' The log is deleted whether or not the import went ahead.
                Call DeleteFileNew(filename, "mnuconverterdatabase_Click", "")
            End If
            ' frmblankforms is closed after every run, so the next import reaches form_load_manual
            ' again.
            If IsFormLoaded("frmblankforms", "") = True Then
                If frmblankforms.IsHandleCreated = False Then frmblankforms.Select()
                frmblankforms.Close()
            End If
        Else
            Call MsgWelrezo("168", "curdir1", curdir1 & "\SupportPrg\Converter", "")
            Exit Sub
        End If
        Exit Sub
errhand:
        ' errhand resets the form flag, closes the log if it is still open and closes the probe
        ' connection through close_adodbconnection_common.
        Avoidformloadforvarref = 0
        If filNum1 <> 0 Then FileClose(filNum1)
        Call msglog(Err.Description & Space(10) & "mnuconverterdatabase_Click", False, True)
        Call close_adodbconnection_common(conver, True)
    End Sub

    Private Sub mnudefindtemp_Click()
        On Error GoTo errhand
        Me.Enabled = False
        ' temptabno is set before the dialog opens so frmOptions can read it while loading.
        temptabno = 2
        frmOptions.ShowDialog() '##33_community
        If IsFormLoaded("frmOptions", "") = False Then frmOptions.Dispose()
        Me.Enabled = True
        Exit Sub
errhand:
        Me.Enabled = True
        Call msglog(Err.Description & Space(10) & "mnudefindtemp_Click", False, True)
    End Sub

    Public Sub mnuexit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuexit.Click
        On Error GoTo errhand
        ' All exit handling is left to mnu_frmmain_exitclick.
        Call mnu_frmmain_exitclick()
        Exit Sub
errhand:
        Call msglog(Err.Description & Space(10) & "mnuexit_Click", False, True)
    End Sub

    Public Sub mnuexporttoexcel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuexporttoexcel.Click
        On Error GoTo errhand
        ' isview = True marks this as the view path; the save menu below uses the same export with
        ' False.
        isview = True
        If GST_Software = 1 Then
            ' In GST mode picNext_Click is used to try to reach FRMFBT. If the active form is
            ' still not FRMFBT afterwards, the handler exits without exporting.
            If CurActiveForm <> "FRMFBT" Then
                picNext_Click(Nothing, Nothing)
                If CurActiveForm <> "FRMFBT" Then Exit Sub
            End If
            frmfbt.mnuexportexcel_Click(Nothing, New System.EventArgs())
        Else
            ExporttoExcelselect()
        End If
        Exit Sub
errhand:
        Call msglog(Err.Description & Space(10) & "mnuexporttoexcel_Click", False, True)
    End Sub

    Public Sub mnuexporttoexcelsave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuexporttoexcelsave.Click
        On Error GoTo errhand
        isview = False
        ExporttoExcelselect()
        Exit Sub
errhand:
        Call msglog(Err.Description & Space(10) & "mnuexporttoexcelsave_Click", False, True)
    End Sub

    Public Sub mnuform10E_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuform10E.Click
        On Error GoTo errhand
        Dim strChk As String = ""
        Dim strYear As String
        Dim strFormCode As String
        Dim formname As String
        Dim retvalue As String
        If compulsory() = 1 Then
            strChk = GetGlobalConstantValue("Block_10E_paper_return", "")
            ' The global constant is evaluated as a formula against msfg1. A blank constant skips
            ' the check entirely.
            If Trim(strChk) <> "" Then strChk = UCase(Trim(get_result_from_formula(msfg1, strChk)))
            If strChk <> "" Then
                ' The message id is the text after the first "|"; for example "BLOCK|55" gives
                ' "55" and stops. WARNING shows its message and then continues. With no "|", InStr
                ' gives 0 and Mid returns the whole string.
                If InStr(1, strChk, "BLOCK", CompareMethod.Text) > 0 Then
                    retvalue = Mid(strChk, InStr(1, strChk, "|") + 1)
                    Call MsgWelrezo(retvalue, "", "", "")
                    Exit Sub
                ElseIf InStr(1, strChk, "WARNING", CompareMethod.Text) > 0 Then
                    retvalue = Mid(strChk, InStr(1, strChk, "|") + 1)
                    Call MsgWelrezo(retvalue, "", "", "")
                End If
            End If
            ' For AssYear "2024-2025", Mid(,3,2) gives "24" and Mid(,8) gives "25", so the form
            ' code becomes "FORM_10E_2425".
            strYear = Mid(AssYear, 3, 2) & Mid(AssYear, 8)
            formname = "Form10E"
            strFormCode = "FORM_10E_" & strYear
            Call formtogrid(Me, msfg1, -1, -1)
            ' If dataforforms_30 returns False, the handler exits. The menu is disabled only after
            ' this point, so it stays enabled.
            If dataforforms_30(MDIItax.MSFGforms, formname, ConOtherAY, "", False) = False Then Exit Sub
            mnuform10E.Enabled = False
            ' The menu item is disabled while common_click runs to prevent re-entry. errhand
            ' re-enables it if common_click raises.
            common_click(strFormCode, "DOC", 0, 0, -1, False, "", False, 0)
            mnuform10E.Enabled = True
        End If
        Exit Sub
errhand:
        mnuform10E.Enabled = True
        Call msglog(Err.Description & Space(10) & "mnuform10E_Click", False, True)
    End Sub

    Public Sub mnuform16_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuform16.Click
        On Error GoTo errhand
        If compulsory() = 1 Then
            If IsFormLoaded("frmform16", "") = True Then
            Else
                frmform16.form_load_manual()
            End If
            ' The shared frmform16 dialog is set up for part-B entry by hiding the detail and
            ' acknowledgement frames.
            frmform16.Text = "Form 16 part-B data entry"
            frmform16.fradetail.Visible = False
            frmform16.fraacknum.Visible = False
            frmform16.fra16partB.Visible = True
            frmform16.ShowDialog() '##33_community
            If IsFormLoaded("frmform16", "") = False Then Disposeforms(frmform16)
            ' MSFGforms is cleared only when it has rows. The 16AA handler below clears it
            ' unconditionally.
            If MDIItax.MSFGforms.Rows > 0 Then Call cleargrid(MDIItax.MSFGforms)
        End If
        Exit Sub
errhand:
        Call msglog(Err.Description & Space(10) & "mnuform16_Click", False, True)
    End Sub

    Public Sub mnuform16aa_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuform16aa.Click
        On Error GoTo errhand
        If compulsory() = 1 Then
            If IsFormLoaded("frmform16", "") = True Then
            Else
                frmform16.form_load_manual()
            End If
            frmform16.Text = "Tax Computation - Form No. 16AA"
            ' The same dialog serves 16AA by swapping which command button is visible.
            frmform16.cmdform16.Visible = False
            frmform16.cmdform16aa.Visible = True
            frmform16.ShowDialog() '##33_community
            If IsFormLoaded("frmform16", "") = False Then Disposeforms(frmform16)
            Call cleargrid(MDIItax.MSFGforms)
        End If
        Exit Sub
errhand:
        Call msglog(Err.Description & Space(10) & "mnuform16aa_Click", False, True)
    End Sub

    Public Sub mnuform30_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuform30.Click
        On Error GoTo errhand
        mnuform30.Enabled = False
        If compulsory() = 1 Then
            Call formtogrid(Me, msfg1, -1, -1)
            msfg1.set_TextMatrix(1, 1, "Form 30")
            ' Row 1, column 3 takes the first four characters of row 0, column 3; for example
            ' "ABCDEFG" gives "ABCD".
            msfg1.set_TextMatrix(1, 3, Mid(msfg1.get_TextMatrix(0, 3), 1, 4))
            ' Every early exit re-enables mnuform30 first, because it was disabled before
            ' compulsory() ran.
            If dataforforms_30(MDIItax.MSFGforms, "Form30", conothers, "", False) = False Then mnuform30.Enabled = True : Exit Sub
            common_click("FORM_30", "DOC", 0, 0, -1, False, "", False, 0)
        End If
        mnuform30.Enabled = True
        Exit Sub
errhand:
        mnuform30.Enabled = True
        Call msglog(Err.Description & Space(10) & "mnuform30_Click", False, True)
    End Sub

    Public Sub mnuform29bcpaper_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuform29bcpaper.Click
        On Error GoTo errhand
        Dim formcode As String
        If check_Form29B29CBlock() = True Then Exit Sub
        ' A domestic company gets Form 29B and every other status gets 29C. Feature applicability
        ' is checked before the menu item is disabled.
        If UCase(Trim(select_status)) = "DOMESTIC COMPANY" Then
            If ThisFeatureApplicable("29B", False, "") = False Then Exit Sub
            formcode = "FORM29B"
        Else
            If ThisFeatureApplicable("29C", False, "") = False Then Exit Sub
            formcode = "FORM29C"
        End If
        mnuform29bcpaper.Enabled = False
        If compulsory() = 1 Then
            If formcode = "FORM29B" Then
                If BlockFeatures("29BPPRRETURN", "29B", True) = True Then mnuform29bcpaper.Enabled = True : Exit Sub
            ElseIf formcode = "FORM29C" And ay_First_part >= 2016 Then
                If BlockFeatures("29CPPRRETURN", "29C", True) = True Then mnuform29bcpaper.Enabled = True : Exit Sub
                If ay_First_part = 2016 Then
                    Call MsgWelrezo("1712", "", "", "")
                ElseIf ay_First_part < 2021 Then
                    Call MsgWelrezo("1803", "", "", "")
                End If
            End If
            ' Years below 2015 skip the warning grid and open the form directly.
            If ay_First_part < 2015 Then OtherForms_showClick_event(formcode) : mnuform29bcpaper.Enabled = True : Exit Sub
            Form_E_or_Paper = "DOC"
            lblErrWarningButton(0).Visible = False
            ' Button 1 is centred in its form using twips: a 9000-twip form and a 3000-twip button
            ' give a left edge of 3000.
            lblErrWarningButton(1).Left = VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(lblErrWarningButton(1).FindForm.Width) - VB6.PixelsToTwipsX(lblErrWarningButton(1).Width)) / 2)
            msfgWarning.Visible = True
            cmdProc.Text = "Generate Paper Return"
            ' A True result from showWarnings stops paper return generation.
            If showWarnings(msfgWarning, False, formcode, False) = True Then
                mnuform29bcpaper.Enabled = True : Exit Sub
            End If
            OtherForms_showClick_event(formcode)
        End If
        mnuform29bcpaper.Enabled = True
        Exit Sub
errhand:
        mnuform29bcpaper.Enabled = True
        Call msglog(Err.Description & Space(10) & "mnuform29bcpaper_Click", False, True)
    End Sub

    Private Sub mnuhelptopic_Click()
        On Error GoTo errhand
        ' Help is opened by sending an F1 keystroke to the focused control.
        System.Windows.Forms.SendKeys.Send("{F1}")
        Exit Sub
errhand:
        Call msglog(Err.Description & Space(10) & "mnuhelptopic_Click", False, True)
    End Sub
End Class
