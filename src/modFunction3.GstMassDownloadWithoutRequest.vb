' Decides, for one GST form, which months still need fetching from the portal, then starts a
' browser automation run for them, merges files already downloaded, or shows a message. Month
' status is kept as a pipe-separated string of "#Month$status,..." entries under the key
' FORMNAMEGETALL in cell (7,31) of the main grid, and GSTSave is called after each change to it. A
' second routine walks the forms chosen for an annual return and hands each one, except GSTR3B, to
' gst_mass_download_and_import. A third copies the current file to a configured backup folder, or
' to a fixed folder on an available drive when that fails.
Option Strict Off
Option Explicit On

Partial Module modFunction3

    ''' <summary>
    ''' Returns True only when downloaded files were merged and merge_multiple_json_file left tel
    ''' False; every other path, including an exception logged in the Catch, returns False.
    ''' </summary>
    Public Function gst_mass_download_and_import_without_request(ByRef FormName As String) As Boolean

        Dim imp_formslist, xtrxn_frm As String
        Dim imp_stus_n_date As String
        Dim frms_dwnlod_yes As Boolean
        Dim a, begn_1, endn_3, a_dat As Integer
        Dim xipm, xdwnld, dwnlmsg_rprt, user_sel_msg_data_1, mISCITEMS As String
        Dim xsarr(), show_dwnld_lst_1 As String
        Dim tel, elmnt_xst As Boolean
        Dim imp_stus_n_date_arr() As String
        gst_mass_download_and_import_without_request = False

        Try
            XIPM = ""
            mISCITEMS = ""
            dwnlmsg_rprt = ""
            frms_dwnlod_yes = False
            ' When this check fails the function ends at once, returning False without touching
            ' the grid.
            If Not if_imprtd_sw_dltd_thn_msg(FormName) = True Then
                Exit Function
            End If
            ' An empty result means no month is tracked yet for this form, so the whole period
            ' list is seeded below.
            XDWNLD = getSpaceColSpecialStringValues(frmmain.msfg1.TextMatrix(7, 31), UCase(Trim(FormName)) & "GETALL", 0)
            If Trim(XDWNLD) = "" Then
                frms_dwnlod_yes = False
                ' When the first part of the assessment year is 2017 the list starts in July;
                ' otherwise it runs over all twelve months from April to March.
                If ay_First_part = 2017 Then
                    imp_formslist = "July,August,September,October,November,December,January,February,March"
                Else
                    imp_formslist = "April,May,June,July,August,September,October,November,December,January,February,March"
                End If


                xsarr = Split(imp_formslist, ",")
                If imp_formslist = "" Then
                    endn_3 = -1
                Else
                    endn_3 = UBound(xsarr)
                End If

                ' Each month is stored as "NOTDOWNLOADED,<timestamp>", so a fresh form requests
                ' every month in the list.
                For a_dat = LBound(xsarr) To endn_3
                    If Trim(xsarr(a_dat)) <> "" Then
                        XIPM = GetOrSetArgValue(XIPM, "#" & xsarr(a_dat) & "$", "|", "", True, "NOTDOWNLOADED," _
                                                & Format(Now, "dd-MMM-yyyy hh:mm:ss"))

                    End If
                Next

                ' The report's NOTDOWNLOADED bucket holds the comma list of months that is later
                ' turned into the period list for the automation.
                dwnlmsg_rprt = GetOrSetArgValue(dwnlmsg_rprt, "#NOTDOWNLOADED$", "|", "", True, imp_formslist)
                frmmain.msfg1.TextMatrix(7, 31) = SetSpaceColSpecialStringValues(frmmain.msfg1.TextMatrix(7, 31), UCase(Trim(FormName)) & "GETALL", XIPM, 0)
                GSTSave()
            Else


                xsarr = Split(XDWNLD, "|")
                If XDWNLD = "" Then
                    endn_3 = -1
                Else
                    endn_3 = UBound(xsarr)
                End If


                ' VB evaluates a For upper bound once at loop entry, so reassigning endn_3 inside
                ' the loop does not change how many entries are visited.
                For a_dat = LBound(xsarr) To endn_3
                    elmnt_xst = False
                    If Trim(xsarr(a_dat)) <> "" Then
                        ' The month lies between the first "#" and the first "$"; for
                        ' "#May$DOWNLOADED,..." begn_1 is 2, endn_3 is 5 and Mid takes 3
                        ' characters, giving "May".
                        begn_1 = InStr(1, xsarr(a_dat), "#") + 1
                        endn_3 = InStr(1, xsarr(a_dat), "$")
                        xtrxn_frm = Mid(xsarr(a_dat), begn_1, endn_3 - begn_1)
                        ' A trailing "|" gives the last entry the same delimiter after its value
                        ' as any other entry. In the parsed value index 0 is the status, and index
                        ' 2 is used as a file path.
                        imp_stus_n_date = Trim(GetOrSetArgValue(xsarr(a_dat) & "|", "#" & xtrxn_frm & "$", "|", "", False, ""))
                        imp_stus_n_date_arr = Split(imp_stus_n_date, ",")
                        If imp_stus_n_date = "" Then
                            a = -1
                        Else
                            a = UBound(imp_stus_n_date_arr)
                        End If
                        ' Only these seven statuses are handled; an entry with any other status is
                        ' skipped and never reaches the report.
                        If UCase(Trim(imp_stus_n_date_arr(0))) = "NOTDOWNLOADED" Or UCase(Trim(imp_stus_n_date_arr(0))) = "DOWNLOADED" _
                            Or UCase(Trim(imp_stus_n_date_arr(0))) = "IMPORTED" Or UCase(Trim(imp_stus_n_date_arr(0))) = "NOTAVAILABLE" _
                            Or UCase(Trim(imp_stus_n_date_arr(0))) = "NILDATA" Or UCase(Trim(imp_stus_n_date_arr(0))) = "OPTED_QUARTERLY" _
                            Or UCase(Trim(imp_stus_n_date_arr(0))) = "NORECORD" Then
                            If Trim(xtrxn_frm) <> "" Then
                                If UCase(Trim(imp_stus_n_date_arr(0))) = "DOWNLOADED" OrElse UCase(Trim(imp_stus_n_date_arr(0))) = "IMPORTED" Then
                                    ' A DOWNLOADED or IMPORTED month whose file is gone is moved
                                    ' back to NOTDOWNLOADED in both the report and the stored grid
                                    ' string, so it is requested again.
                                    If is_file_exists_proc(Trim(imp_stus_n_date_arr(2))) = False Then
                                        show_dwnld_lst_1 = GetOrSetArgValue(dwnlmsg_rprt, "#NOTDOWNLOADED$", "|", "", False, "")
                                        If show_dwnld_lst_1 = "" Then
                                            dwnlmsg_rprt = GetOrSetArgValue(dwnlmsg_rprt, "#NOTDOWNLOADED$", "|", "", True, xtrxn_frm)
                                        Else
                                            dwnlmsg_rprt = GetOrSetArgValue(dwnlmsg_rprt, "#NOTDOWNLOADED$", "|", "", True, show_dwnld_lst_1 & "," &
                                                                       xtrxn_frm)
                                        End If
                                        ' The stored string is read again rather than rebuilt from
                                        ' xsarr, so resets made earlier in this loop are kept.
                                        user_sel_msg_data_1 = getSpaceColSpecialStringValues(frmmain.msfg1.TextMatrix(7, 31), UCase(Trim(FormName)) & "GETALL", 0)
                                        user_sel_msg_data_1 = GetOrSetArgValue(user_sel_msg_data_1, "#" & xtrxn_frm & "$", "|", "", True, "NOTDOWNLOADED," & Format(Now, "dd-MMM-yyyy hh:mm:ss"))
                                        frmmain.msfg1.TextMatrix(7, 31) = SetSpaceColSpecialStringValues(frmmain.msfg1.TextMatrix(7, 31), UCase(Trim(FormName)) &
                                                                  "GETALL", user_sel_msg_data_1, 0)


                                        GSTSave()


                                        ' Setting elmnt_xst stops the month from also being filed
                                        ' under its old status below.
                                        elmnt_xst = True
                                    Else
                                        ' Records that at least one downloaded file is on disk;
                                        ' this later adds IMPORT_AVAILBLE to the command line.
                                        If UCase(Trim(imp_stus_n_date_arr(0))) = "DOWNLOADED" Then
                                            frms_dwnlod_yes = True
                                        End If
                                    End If
                                End If
                                ' The month is added to the bucket named by its status; May then
                                ' July, both DOWNLOADED, give "#DOWNLOADED$May,July".
                                If elmnt_xst = False Then
                                    show_dwnld_lst_1 = GetOrSetArgValue(dwnlmsg_rprt, "#" & UCase(Trim(imp_stus_n_date_arr(0))) & "$", "|", "", False, "")
                                    If show_dwnld_lst_1 = "" Then
                                        dwnlmsg_rprt = GetOrSetArgValue(dwnlmsg_rprt, "#" & UCase(Trim(imp_stus_n_date_arr(0))) & "$", "|", "", True, xtrxn_frm)
                                    Else
                                        dwnlmsg_rprt = GetOrSetArgValue(dwnlmsg_rprt, "#" & UCase(Trim(imp_stus_n_date_arr(0))) & "$", "|", "", True, show_dwnld_lst_1 & "," & xtrxn_frm)
                                    End If
                                End If
                            End If

                        End If
                    End If
                Next
            End If

            ' NOTAVAILABLE, NORECORD and NILDATA months are folded into NOTDOWNLOADED and their
            ' buckets emptied, so they are fetched again; NOTDOWNLOADED "April" plus NOTAVAILABLE
            ' "June" becomes "April,June".
            If Trim(GetOrSetArgValue(dwnlmsg_rprt, "#NOTAVAILABLE$", "|", "", False, "")) <> "" Then
                If Trim(GetOrSetArgValue(dwnlmsg_rprt, "#NOTDOWNLOADED$", "|", "", False, "")) = "" Then
                    dwnlmsg_rprt = GetOrSetArgValue(dwnlmsg_rprt, "#NOTDOWNLOADED$", "|", "", True, Trim(GetOrSetArgValue(dwnlmsg_rprt, "#NOTAVAILABLE$", "|", "", False, "")))
                Else
                    dwnlmsg_rprt = GetOrSetArgValue(dwnlmsg_rprt, "#NOTDOWNLOADED$", "|", "", True, Trim(GetOrSetArgValue(dwnlmsg_rprt, "#NOTDOWNLOADED$", "|", "", False, "")) & "," &
                                                          Trim(GetOrSetArgValue(dwnlmsg_rprt, "#NOTAVAILABLE$", "|", "", False, "")))
                End If

                dwnlmsg_rprt = GetOrSetArgValue(dwnlmsg_rprt, "#NOTAVAILABLE$", "|", "", True, "")

            End If

            If Trim(GetOrSetArgValue(dwnlmsg_rprt, "#NORECORD$", "|", "", False, "")) <> "" Then
                If Trim(GetOrSetArgValue(dwnlmsg_rprt, "#NOTDOWNLOADED$", "|", "", False, "")) = "" Then
                    dwnlmsg_rprt = GetOrSetArgValue(dwnlmsg_rprt, "#NOTDOWNLOADED$", "|", "", True, Trim(GetOrSetArgValue(dwnlmsg_rprt, "#NORECORD$", "|", "", False, "")))
                Else
                    dwnlmsg_rprt = GetOrSetArgValue(dwnlmsg_rprt, "#NOTDOWNLOADED$", "|", "", True, Trim(GetOrSetArgValue(dwnlmsg_rprt, "#NOTDOWNLOADED$", "|", "", False, "")) & "," &
                                                          Trim(GetOrSetArgValue(dwnlmsg_rprt, "#NORECORD$", "|", "", False, "")))
                End If

                dwnlmsg_rprt = GetOrSetArgValue(dwnlmsg_rprt, "#NORECORD$", "|", "", True, "")

            End If

            If Trim(GetOrSetArgValue(dwnlmsg_rprt, "#NILDATA$", "|", "", False, "")) <> "" Then
                If Trim(GetOrSetArgValue(dwnlmsg_rprt, "#NOTDOWNLOADED$", "|", "", False, "")) = "" Then
                    dwnlmsg_rprt = GetOrSetArgValue(dwnlmsg_rprt, "#NOTDOWNLOADED$", "|", "", True, Trim(GetOrSetArgValue(dwnlmsg_rprt, "#NILDATA$", "|", "", False, "")))
                Else
                    dwnlmsg_rprt = GetOrSetArgValue(dwnlmsg_rprt, "#NOTDOWNLOADED$", "|", "", True, Trim(GetOrSetArgValue(dwnlmsg_rprt, "#NOTDOWNLOADED$", "|", "", False, "")) & "," &
                                                          Trim(GetOrSetArgValue(dwnlmsg_rprt, "#NILDATA$", "|", "", False, "")))
                End If

                dwnlmsg_rprt = GetOrSetArgValue(dwnlmsg_rprt, "#NILDATA$", "|", "", True, "")

            End If


            ' The command line is built from "$KEY%value$KEY%" pairs, starting with the form name.
            mISCITEMS = mISCITEMS & "$GSTFORMNAME%" & UCase(Trim(FormName)) & "$GSTFORMNAME%"


            ' The order of precedence is: any month to fetch starts the automation run; otherwise
            ' downloaded files are merged; otherwise an imported-only state shows a message.
            If Trim(GetOrSetArgValue(dwnlmsg_rprt, "#NOTDOWNLOADED$", "|", "", False, "")) <> "" Then
                ' The period list uses "|" between months, so the commas from the report are
                ' replaced.
                mISCITEMS = mISCITEMS & "$GST_PERIOD_ALL%" & Replace(Trim(GetOrSetArgValue(dwnlmsg_rprt, "#NOTDOWNLOADED$", "|", "", False, "")), ",", "|").ToString & "$GST_PERIOD_ALL%"
                mISCITEMS = mISCITEMS & GST_GetBasicDetailsForCmdLine(True, False)
                mISCITEMS = mISCITEMS & GSTreq_CommandLine(8, 0, UCase(Trim(FormName)), 0, "", "", True, "", "", -1, 0)
                If frms_dwnlod_yes = True Then
                    mISCITEMS = mISCITEMS & "$IMPORT_AVAILBLE%YES$IMPORT_AVAILBLE%"
                End If
                display_chrome_automation_frame(False, "")
                ' The task name is the upper-cased form name followed by _INVOICE_DWNLOD_ALL, and
                ' mISCITEMS carries all the parameters built above.
                LoginToIT_Chrom(UCase(Trim(FormName)) & "_INVOICE_DWNLOD_ALL", mISCITEMS, True, False, "", False, "", False)
            Else
                If Trim(GetOrSetArgValue(dwnlmsg_rprt, "#DOWNLOADED$", "|", "", False, "")) <> "" Then

                    ' tel is read after the call, and a False value there is what makes this
                    ' function return True.
                    merge_multiple_json_file(FormName, tel, False)
                    If tel = False Then
                        gst_mass_download_and_import_without_request = True
                    End If

                Else

                    If Trim(GetOrSetArgValue(dwnlmsg_rprt, "#IMPORTED$", "|", "", False, "")) <> "" Then

                        ' Reached only when nothing is left to fetch or merge and at least one
                        ' month is IMPORTED.
                        MsgWelrezo("3062", "", "", "")

                    End If
                End If

            End If

        Catch ex As Exception
            msglog(Err.Description & Space(10) & "gst_mass_download_and_import_without_request", False, True)
        End Try
    End Function


    ''' <summary>
    ''' Runs only when column 1 of the selected row in the main grid is GSTANNUALRETURN; any other
    ''' row does nothing.
    ''' </summary>
    Public Sub GST_CheckAllInvoiceDwnlod_annualreturn()
        On Error GoTo err
        Dim a, b As Integer
        Dim userselfrm_arr() As String
        Dim res_back_gstans As Boolean
        Dim userselfrm As String = ""
        Dim res_back_gstans_frm, xrno As String
        If frmmain.msfg1.TextMatrix(filemodule.rowselmain, 1) = "GSTANNUALRETURN" Then
            ' userselfrm receives a comma list of form numbers, each prefixed with "GSTR"; "1,2"
            ' yields GSTR1 and GSTR2.
            FormIn_FormsTextbox("GSTR", True, userselfrm)
            userselfrm_arr = Split(userselfrm, ",")
            If userselfrm = "" Then
                a = -1
            Else
                a = UBound(userselfrm_arr)
            End If
            For b = 0 To a
                xrno = "GSTR" & userselfrm_arr(b)
                res_back_gstans = False
                ' For GSTR2 in assessment year 2021 under GSTANNUAL, a YES from the
                ' IS_GSTRANNUAL_BLOCK formula ends the whole routine, so any later forms are
                ' skipped too.
                If special_sw_name = "GSTANNUAL" Then
                    If UCase(xrno) = "GSTR2" Then
                        If ay_First_part = 2021 Then
                            If UCase(get_result_from_formula(frmfbt.msfg1, GetGlobalConstantValue("IS_GSTRANNUAL_BLOCK", ""))) = "YES" Then
                                res_back_gstans = True
                                Return
                            End If
                        End If
                    End If
                End If
                If res_back_gstans = False Then
                    If UCase(Trim(xrno)) <> "GSTR3B" Then
                        res_back_gstans_frm = UCase(Trim(xrno))
                        ' The routine returns at the first form for which download-and-import
                        ' reports True, leaving the remaining forms unprocessed.
                        If gst_mass_download_and_import(res_back_gstans_frm, "DATAENTRYOPEN") = True Then
                            Return
                        End If

                    End If
                End If
            Next
        End If
        Exit Sub
' Errors are logged with the routine name and the sub then ends.
err:
        xrno = Err.Description & Space(10) & "GST_CheckAllInvoiceDwnlod_annualreturn"
        msglog(xrno, False, True)
    End Sub

    Public Sub backup_file_before_import()
        On Error GoTo err

        Dim combackUpType As String = ""
        Dim backup_path, backup_path_full As String
        Dim my_backup_file_path_set As Boolean
        Dim fso As New Scripting.FileSystemObject

        ' Nothing is backed up when no current file is set.
        If Not Trim(curfile) = "" Then
            ' The PeriodicBackupPath setting from the server grid is turned into a folder by
            ' retutnbackUpPath; an empty result skips straight to the fallback.
            Call modTB.GetCompInfoFromGrid(MDIItax.Msfg_ServerSetting, "PeriodicBackupPath", combackUpType, "", Nothing)
            backup_path = retutnbackUpPath(combackUpType, False, "", "")

            If Not Trim(backup_path) = "" Then
                backup_path_full = create_win_folder(backup_path, True, 0)
                ' my_backup_file_path_set stays False unless this call sets it, and False sends
                ' control to the fallback folder below.
                Call move_file_to_spl_path(backup_path_full, True, my_backup_file_path_set)
            End If
            If my_backup_file_path_set = False Then


                ' The fallback is a fixed folder with a "Tax" subfolder on the drive returned by
                ' get_available_drives(curdir1); each level is created only if it is absent.
                backup_path = fso.BuildPath(get_available_drives(curdir1), "Welrezo's mir bkup")
                If Not fso.FolderExists(backup_path) Then
                    fso.CreateFolder(backup_path)
                End If
                backup_path = fso.BuildPath(backup_path, "Tax")
                If Not fso.FolderExists(backup_path) Then
                    fso.CreateFolder(backup_path)
                End If
                Call move_file_to_spl_path(backup_path, False, False)

            End If
        End If
        fso = Nothing
        Exit Sub
' Any failure, including in folder creation, is logged with the routine name and the backup is
' abandoned.
err:
        Call msglog(Err.Description & Space(10) & "backup_file_before_import", False, True)
    End Sub

End Module
