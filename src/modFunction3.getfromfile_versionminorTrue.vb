' Brings a just-opened return file up to the current layout by running, in a fixed order, every
' version conversion whose threshold is above the file's saved version string (`fversion`),
' sometimes limited to a given assessment year (`ay_First_part`) or to the GST or non-GST build.
' Each step that changes data sets `VersionCon_FileSave` to 1, and the file is written back once
' at the end if that flag is set and the file is neither read-only nor locked. The function
' returns True only on the normal path. The two early exits and the error handler return the
' Boolean default, False, after calling `getfromfileErrhndlr`.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Module modFunction3

    Public Function getfromfile_versionminorTrue(ByRef ShowMsg As Boolean, ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef fversion As String, ByRef VersionCon_FileSave As Byte, ByRef Frm1_YRCH_PendingFlag As Boolean, ByRef ErrWhileMinorVerConv As Byte, ByRef i As Integer, ByRef Fileopened As Byte, ByRef filenum As Integer, ByVal filename As String, ByRef ErrorInPartOfProc_getfromfile As Byte, ByRef aychange As Boolean, ByRef getfromfile As Boolean, ByRef bAsseseeInfoFilled As Boolean, ByRef tflag As Boolean, ByRef MsgString As String, ByVal autocreatesubtable As String) As Boolean
        On Error GoTo L0

        Dim strFlat As String
        Dim strroad As String
        Dim strPostOffice As String
        Dim strCity As String
        Dim strval As String
        Dim saveOld_flgExcelImport As Byte
        Dim saveOld_useORs_Glob As Byte
        Dim strData As String
        Dim bAutoSubCreationProcErr As Boolean
        ' Captured at entry so the error handler can put `Gridfocus` back even if a failure
        ' happens while the checkbox step below has changed it.
        Dim saveGridfocus As Boolean = Gridfocus

        ' `VCChangePro` stays 1 while conversions run and is reset to 0 on every exit path: both
        ' early exits, the normal end and the handler.
        VCChangePro = 1
        strFlat = ""
        strroad = ""
        strPostOffice = ""
        strCity = ""
        ' Versions are compared as plain strings, character by character. For example, "3.4.9" <
        ' "3.5.6" because '4' sorts before '5' at the third character.
        If fversion < "3.5.6" Then
            VersionCon_FileSave = 1
            ITRVERSIONConversionNewGrid(frmmain.msfgfocus, Frm1_YRCH_PendingFlag)
        End If
        If fversion < "4.6.7" Then
            ClearAckNo_VC(VersionCon_FileSave)
        End If
        If fversion < "5.3.6" Then
            VC_renumberthesources_for_profession(frmmain.msfg1, VersionCon_FileSave)
        End If
        If fversion < "5.3.7" Then
            VC_Depreciation_BuildingsTemporary(frmmain.msfg1, VersionCon_FileSave)
        End If
        If fversion < "5.6.0" Then
            encrypt_pw_in_file(VersionCon_FileSave)
        End If
        If fversion < "5.8.4" Then
            ' Applies only to 2019 files. The cell is cleared only if it holds something, so an
            ' empty cell does not force a save.
            If ay_First_part = 2019 Then
                If Trim(frmmain.msfg1.TextMatrix(7, 17)) <> "" Then
                    frmmain.msfg1.TextMatrix(7, 17) = ""
                    VersionCon_FileSave = 1
                End If
            End If
        End If
        If GST_Software = False Then
            If fversion < "5.8.9" Then
                If ay_First_part = 2019 Then
                    ' The state is computed from the formula stored under the global constant
                    ' "StateFrmITRDataentry" and written both to the form field and to grid row 0,
                    ' column `TokenStatistics`, so the two stay equal.
                    strData = get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("StateFrmITRDataentry", ""))
                    frmmain.txtname(19).Text = strData
                    frmmain.lstsalaryitems.Visible = False
                    frmmain.txtname(7).Text = ""
                    frmmain.msfg1.TextMatrix(0, TokenStatistics) = strData
                    VersionCon_FileSave = 1
                End If
            End If
        End If
        If GST_Software = False Then
            ' Uses equality, so this runs only for files saved exactly as "5.8.9", and only for
            ' years before 2019.
            If fversion = "5.8.9" Then
                If ay_First_part < 2019 Then
                    If (Trim(frmmain.txtname(7).Text) <> "") Then
                        frmmain.listloadstate("XML_converter", Trim(frmmain.txtname(7).Text), True, 19, True)
                        Dim ScanCount As Integer

                        ' After `listloadstate`, the list is scanned without regard to case or
                        ' surrounding spaces. The first match clears field 7 and stops the scan.
                        ' If nothing matches, the field is kept.
                        For ScanCount = 0 To frmmain.lstsalaryitems.Items.Count - 1
                            If (UCase(Trim(frmmain.lstsalaryitems.Items(ScanCount))) = UCase(Trim(frmmain.txtname(7).Text))) Then
                                frmmain.txtname(7).Text = ""
                                VersionCon_FileSave = 1
                                Exit For
                            End If
                        Next ScanCount
                    End If
                End If
            End If
        End If

        ' The two globals are switched to the old-grid mode only for the `versionminorconversion`
        ' call and are restored straight after, so later steps run with the caller's settings.
        saveOld_flgExcelImport = flgExcelImport
        saveOld_useORs_Glob = useoRsGlob
        flgExcelImport = 4 '##OLDGRID##
        useoRsGlob = 1 '##OLDGRID##
        'Fills oRs recordset with Old grid contents for all Old ver grid stuff
        versionminorconversion(msfg1, fversion, VersionCon_FileSave, False, ErrWhileMinorVerConv, False, "", False)
        'oRs recordset fill for all Old ver grids
        'ensures oRs is filled once alone and then whatever the file needs
        flgExcelImport = saveOld_flgExcelImport '##OLDGRID##
        useoRsGlob = saveOld_useORs_Glob '##OLDGRID##

        ' A `State` of 1 means the global recordset is open. It is closed here so it does not stay
        ' open after the old-grid pass.
        If oRsGlob.State = 1 Then oRsGlob.Close()
        If (ErrWhileMinorVerConv = 1) Then
            ' A failure flagged by the minor conversion aborts all later steps and the final save.
            ' The function then returns False.
            getfromfileErrhndlr("Version MC error", "", filename, ErrorInPartOfProc_getfromfile, aychange, getfromfile, bAsseseeInfoFilled, tflag, MsgString, True)
            UndoEventAvoidMassProcess = 0
            VCChangePro = 0
            Exit Function
        End If
        Dim bsub As Byte
        If (ay_First_part = 2015) Then
            If fversion < "4.4.1" Then
                bsub = 1
                createAutoSubtables(bsub, VersionCon_FileSave, "", "", False)
            End If
        End If
        If (tflag) Then
            If fversion <= "3.4.0" Then
                frmmain.eraseassesseeinfo()
            End If
        End If
        ' Firm details are imported only in the plain interactive open: not import-all, not a TDS
        ' export, not the sample file, `tflag` False, and a file name that does not contain
        ' `AutorecoverStr` (compared in upper case on both sides).
        If importall = False And ExportDataToTDS = False And frmmain.sampleclick = False And tflag = False And InStr(1, UCase(filename), UCase(AutorecoverStr)) = 0 Then
            'Autorecover files do not import firm details here.
            If ImportDataFrom_FirmFile("", True) = 1 Then
                VersionCon_FileSave = 1
            End If
        End If
        If fversion < "4.4.4" Then
            VC_PanValidationReplaceHtml(VersionCon_FileSave)
        End If
        If fversion < "4.5.1" Then
            ClearNameWindowcells(VersionCon_FileSave)
        End If
        If fversion < "4.6.8" Then
            If importall = False And ExportDataToTDS = False And frmmain.sampleclick = False And tflag = False And InStr(1, UCase(filename), UCase(AutorecoverStr)) = 0 Then
                ' `ShowMsg` is raised only in the same interactive case and is then handed to
                ' `seniorCitizen_VC`. Otherwise it keeps the caller's value.
                ShowMsg = True 'True/false , we give option that s/w looked at and taken care for e-gratia
            End If
            seniorCitizen_VC(VersionCon_FileSave, ShowMsg)
        End If
        If fversion < "4.7.6" Then
            If ay_First_part >= 2017 Then
                VersionConv_ClearNameWindowForHUF(VersionCon_FileSave)
            End If
        End If

        If fversion < "4.7.7" Then
            ' The form's `Tag` text is converted only when it is non-blank.
            If Trim(CStr(MDIItax.MSFGFRM1B4YRCH(1).Tag)) <> "" Then
                MDIItax.MSFGFRM1B4YRCH(1).Tag = GetChangedITR_1617To1718(CStr(MDIItax.MSFGFRM1B4YRCH(1).Tag), VersionCon_FileSave)
            End If
        End If

        If fversion < "4.9.0" Then
            Head_selectDeselect_versionconversion(VersionCon_FileSave)
        End If

        If GST_Software = 1 Then
            If fversion < "6.3.3" And ay_First_part = 2017 Then
                ' Removes the GSTR9C_RETURN_STATUSES entry from the special string in cell (7,31).
                ' Files saved exactly as "6.3.2" get one further conversion.
                If getSpaceColSpecialStringValues(frmmain.msfg1.TextMatrix(7, 31), "GSTR9C_RETURN_STATUSES", 0) <> "" Then
                    frmmain.msfg1.TextMatrix(7, 31) = SetSpaceColSpecialStringValues(frmmain.msfg1.TextMatrix(7, 31), "GSTR9C_RETURN_STATUSES", "", 0)
                    VersionCon_FileSave = 1
                    If fversion = "6.3.2" Then
                        vc_gstr9c_Completed_ec()
                    End If
                End If
            End If
        End If

        If GST_Software = 1 Then
            If fversion < "5.1.0" Then
                VC_AddinfoShiftto_Top10Row(VersionCon_FileSave, frmmain.msfg1)
            End If
            If ay_First_part = 2017 Then
                If fversion < "5.2.0" Then
                    bsub = 1
                    createAutoSubtables(bsub, VersionCon_FileSave, "", "", False)
                End If
            End If
        End If

        If GST_Software = 1 Then
            If fversion < "5.1.6" Then
                VC_EreturnStp_BasdOnStats()
            End If
            If fversion < "5.2.4" Then
                If importall <> 8 Then
                    ' Commas are removed before `Val`, so "1,20,00,000" reads as 12000000, which
                    ' is below 15000000. With the "Regular Supplier" label, that triggers the
                    ' message.
                    If Val(Replace(frmmain.txtname(TokenSandBoxInert).Text, ",", "")) < 15000000 And UCase(Trim(frmmain.Label1(28).Text)) = UCase(Trim("Regular Supplier")) Then MsgWelrezo("1798", "", "", "")
                End If
            End If
        End If

        If fversion < "5.3.2" Then
            If ay_First_part < 2019 Then VC_Clear_panholdername_xx(VersionCon_FileSave)
        End If
        If GST_Software = 1 Then
            If ay_First_part = 2017 Then
                If fversion < "6.0.6" Then
                    'Before 6.0.6 Annual window values were enabled for 2018 also
                    'but if file is saved from 61 --> ITR - 18 will be enabled for annual window
                    'but if file is saved from 6.62 --> Annual window will be enabled only upto AY 2017,
                    'so after saving in 6.62 you'll not see annual window anymore and AY 2018 AR will only happen,
                    'but some gst users from 61 might again open the file in this version say GSTR162
                    'and if file is from 2017, after 62 saved file, we will not see annual window values
                    'so to avoid this we are enabling annual window for ay 2018 files
                    VC_GSTAnualWindow(VersionCon_FileSave)
                End If
            End If
        End If
        If GST_Software = 1 Then
            If ay_First_part = 2020 Then
                ' The empty `Then` branch means the body below runs only when `fversion` <
                ' "6.8.2".
                If Not fversion < "6.8.2" Then
                Else
                    ' Skipped when the file is locked by an error or opened read-only, since the
                    ' change could not be saved.
                    If FileLockedByError = 0 And ReadOnlyFile = "" Then
                        ' For 2020 the key searched is "#2020_Q4_FREQUENCY$". The checkbox is
                        ' ticked only when that key's value is "QUARTERLY" and the box is still
                        ' unchecked.
                        If InStr(1, frmmain.msfg1.TextMatrix(8, 24), "#" & ay_First_part & "_Q4_FREQUENCY$") > 0 Then
                            strval = Trim(GetOrSetArgValue(frmmain.msfg1.TextMatrix(8, 24), "#" & ay_First_part & "_Q4_FREQUENCY$", "|", "", False, ""))
                            If Trim(strval) <> "" Then
                                If UCase(Trim(strval)) = "QUARTERLY" Then
                                    If frmmain.ChkArray(TokenStatistics).CheckState = System.Windows.Forms.CheckState.Unchecked Then
                                        saveGridfocus = Gridfocus
                                        ' `Gridfocus` is held True only while the check state
                                        ' changes. It is restored before `formtogrid` runs.
                                        Gridfocus = True
                                        frmmain.ChkArray(TokenStatistics).CheckState = System.Windows.Forms.CheckState.Checked

                                        Gridfocus = saveGridfocus
                                        formtogrid(frmmain, msfg1, -1, -1)
                                        If importall = False Then ShowPopUpMsg("#MsgID$133|", False, "", "")
                                        VersionCon_FileSave = 1
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
        If GST_Software = 1 Then
            If fversion < "6.8.7" And ay_First_part = 2021 Then
                frmmain.msfg1.TextMatrix(7, TokenSandBoxInert) = ""
                frmmain.msfg1.TextMatrix(7, 23) = ""
                VersionCon_FileSave = 1
            End If
        End If
        If GST_Software = False Then
            If fversion < "6.9.8" And ay_First_part = 2021 Then
                VC_RemovePincodeSavedInSubWindow(frmmain.msfg1, VersionCon_FileSave)
            End If
        End If

        If GST_Software = False Then
            If fversion < "8.4.5" And ay_First_part = 2024 Then
                If Trim(frmmain.txtname(4).Text) <> "" Then
                    ' The single address field is split into flat, road, post office and city.
                    ' Only when a city is found is it moved to field 22 and the address rewritten
                    ' as three lines joined by `vbCrLf`.
                    Newusr_AddressSplit_Upto2324(frmmain.txtname(4).Text, strFlat, strroad, strPostOffice, strCity, 1)
                    If (Trim(strCity) <> "") Then
                        Gridfocus = True
                        frmmain.txtname(22).Text = Trim(strCity)
                        Save_PincodeDetails(22)
                        frmmain.txtname(4).Text = strFlat & vbCrLf & strroad & vbCrLf & strPostOffice
                        Gridfocus = False
                        VersionCon_FileSave = 1
                    End If
                End If
            ElseIf fversion >= "8.4.5" AndAlso fversion < "8.4.8" And ay_First_part = 2024 Then
                If Trim(frmmain.txtname(22).Text) <> "" Then
                    Save_PincodeDetails(22)
                    VersionCon_FileSave = 1
                End If
            End If
        End If
        If GST_Software = False Then
            If fversion < "7.0.7" And ay_First_part = 2021 Then
                VC_remove_null_fetchedITname(VersionCon_FileSave)
            End If
        End If
        If GST_Software = False Then
            If fversion < "7.6.8" And ay_First_part = 2022 Then
                VC_UpdateDOF(VersionCon_FileSave)
            End If
        End If

        If ay_First_part >= 2023 Then
            ' Same interactive-only condition as the firm import. A failure here is treated like
            ' the minor-conversion error and skips the final save.
            If importall = False And ExportDataToTDS = False And frmmain.sampleclick = False And tflag = False And InStr(1, UCase(filename), UCase(AutorecoverStr)) = 0 Then
                Auto_subtable_creation_forErrcase(autocreatesubtable, VersionCon_FileSave, bAutoSubCreationProcErr)
                If (bAutoSubCreationProcErr = True) Then
                    getfromfileErrhndlr("Auto subtable creation error - getfromfile_versionminorTrue", "", filename, ErrorInPartOfProc_getfromfile, aychange, getfromfile, bAsseseeInfoFilled, tflag, MsgString, False)
                    UndoEventAvoidMassProcess = 0
                    VCChangePro = 0
                    Exit Function
                End If
            End If
        End If

        ' The single save for all conversions above. It is skipped when the file is read-only or
        ' locked by an error, even if changes were made.
        If (ReadOnlyFile = "") Then
            If (VersionCon_FileSave = 1) Then
                If Not (FileLockedByError = 1) Then
                    SaveToFile(msfg1, filename, False, True, True, False)
                End If
            End If
        End If

        VCChangePro = 0
        ' -120 marks that no file is open. The number is reset to it after closing so a later
        ' close is not repeated.
        If (openfnumber <> -120) Then
            FileClose(openfnumber)
            openfnumber = -120
        End If
        Return True
L0:
        ' The handler clears the loading and conversion globals and restores `Gridfocus`. It
        ' closes `filenum` only when the caller marked it opened and it is non-zero, then reports
        ' the error's description and number.
        VCChangePro = 0
        YearChangePro = 0
        UndoEventAvoidMassProcess = 0
        swLoading = 0
        PYfileVersion = ""
        Gridfocus = saveGridfocus
        If (Fileopened = 1) AndAlso (filenum <> 0) Then
            FileClose(filenum)
        End If
        getfromfileErrhndlr(VB.Err.Description, VB.Err.Number, filename, ErrorInPartOfProc_getfromfile, aychange, getfromfile, bAsseseeInfoFilled, tflag, MsgString, False)
        Exit Function
    End Function
End Module
