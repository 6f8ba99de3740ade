' Fills the options window from the company-info grids on the main MDI form, sets up the data-path
' controls, and forwards mouse-wheel scrolling on two combo boxes to a shared routine. A flag lets
' the load body run only once. ShowOptionWindowForDP decides the mode: 0 also loads the
' assessment-year and status combos, template check boxes and the repair option, while other
' values only prepare the data path. Errors are written to msglog and are not raised again.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class frmOptions
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Called in place of the normal Load handler; it reads shared module state such as
    ''' GST_Software, curdir1, pcname and temptabno.
    ''' </summary>
    Sub form_load_manual()
        On Error GoTo ErrHandler

        set_loadedformslist(Me.Name)
        txtdatapath.AutoSize = False
        If IsFrmOptionsLoad = 1 Then     'frmOptions_Load is called twice. (2-times) First call to here(frmoption_form_load)and second call to filter form load then it calls to here in filter form_load event.
            Exit Sub
        End If

        IsFrmOptionsLoad = 1
        txtdatapath.Height = VB6.TwipsToPixelsY(360)
        Dim TempDP_Arr As Collection
        Dim DPCommaCnt As Integer
        TempDP_Arr = New Collection
        Dim tempdp, Location As String
        Location = ""
        picDataPathMergeHelp.Image = ImageFromFile(curdir1 & "\Icons\cellHelp.ico")


        lblServerLicence.Text = "Note: Changes done in options will be applicable for all other copies of the software using the same Data-path. Therefore, the other copies need to be closed and re-opened for these changes to take effect in those copies."
        If GST_Software = 1 Then
            Me.Icon = New Icon(curdir1 & "\Icons\GST_win.ico")

            SSTaboption.TabPages.Remove(SSTaboption.TabPages(2))
            lbldefaltasyearstatus.Text = "Select the default Financial year which should be shown at the time of opening 'Welrezo GST'."
            Label9.Text = "Financial year"

            Label10(0).Visible = False
            cmbStatus.Visible = False
        Else
            Me.Icon = New Icon(curdir1 & "\Icons\Tax.ico")
        End If

        If ay_First_part < 2019 Then
            chktempset(3).Visible = True
        Else
            chktempset(3).Visible = False
        End If

        lblServerLicence.Text = "Note: Changes done in this window will be applicable for all other copies of the software using the same Data-path. Therefore, the other copies need to be closed and re-opened for these changes to take effect in those copies."

        tempdp = ""
        Dim tmpcol As New Collection
        ' Only in mode 0 are the default year, status and template settings read, so in other
        ' modes those controls keep their designer values.
        If ShowOptionWindowForDP = 0 Then  'not opened from winobj execute2 with FF option i.e ShowOptionWindowForDP = 2
            LoadCompInfoFileToGrid(MDIItax.Msfg_UserInfo, 0)
            LoadCompInfoFileToGrid(MDIItax.Msfg_ServerSetting, 1)
            Dim TemplateSetting As String
            TemplateSetting = ""
            GetCompInfoFromGrid(MDIItax.Msfg_UserInfo, "Template_Settings", TemplateSetting)
            If TemplateSetting <> "" Then
                ' Only the first five characters of the template setting are kept; the padding
                ' loop further down fills any extra check boxes with zeros.
                tempsetting = Mid(TemplateSetting, 1, 5)
            End If

            CenterToScreen()
            ' When lock 11 is held, the method stops here, so the combos, data path and tab
            ' selection below are never filled.
            If CheckFileLock(11) Then
                AlreayInUse = True
                Exit Sub
            End If
            load_asst_yr_combo(Me.cmbassementyeardata, False)

            load_status_combo(Me.cmbStatus, False)

            If GST_Software = 1 Then
                GetCompInfoFromGrid(MDIItax.Msfg_ServerSetting, "DefaultAYGSTNew", tempdp)
            Else

                GetCompInfoFromGrid(MDIItax.Msfg_ServerSetting, "DefaultAY", tempdp)
            End If
            If tempdp <> "" Then
                ' The database file name takes two digits from each half of the year, so
                ' "2019-2020" gives main1920.mdb; when that file is missing, a default year is
                ' used instead.
                If Not fs.FileExists(curdir1 & "\dbmain\main" & Mid(tempdp, 3, 2) & Mid(tempdp, 8, 2) & ".mdb") Then
                    If InstalledSetupOption = 0 Then
                        CheckIfLiteVersion()
                    End If

                    If InstalledSetupOption = 2 Then   'it lite-setup
                        ' For the lite setup the year becomes a range ending at the product's
                        ' default year, so a value starting "2020" gives "2019-2020".
                        tempdp = Val(CStr(Mid(Trim(defeault_ay_current_product()), 1, 4) - 1)) & "-" & Mid(Trim(defeault_ay_current_product()), 1, 4)
                    Else    ' it is not lite setup..ie. 2016-17
                        tempdp = defeault_ay_current_product()
                    End If
                End If
                cmbassementyeardata.Text = tempdp
            End If

            tempdp = ""

            If GST_Software = 0 Then
                GetCompInfoFromGrid(MDIItax.Msfg_ServerSetting, "DefaultStatus", tempdp, "", tmpcol)
                If tempdp <> "" Then
                    ' A leading "?" in the first collected value is dropped before it is shown, so
                    ' "?ABC" displays as "ABC".
                    If Mid(tmpcol.Item(1), 1, 1) = "?" Then
                        cmbStatus.Text = Mid(tmpcol.Item(1), 2)
                    Else
                        cmbStatus.Text = tempdp
                    End If
                End If
            End If
        End If

        GetCompInfoFromGrid(MDIItax.MSFG_DPList, "DP", Location, "", TempDP_Arr)
        fs = New Scripting.FileSystemObject

        data_path_change_flag = False

        ' When the third DP entry names another machine, the first entry is used, or failing that
        ' "machine-" plus the value already read; for this machine, the value from the grid is
        ' kept as it is.
        If UCase(Trim(TempDP_Arr.Item(3))) <> UCase(Trim(pcname)) Then
            If TempDP_Arr.Item(1) <> "" Then
                Location = TempDP_Arr.Item(1)
            Else
                If Trim(TempDP_Arr.Item(3)) <> "" Then
                    Location = TempDP_Arr.Item(3) & "-" & Location
                End If
            End If
        End If

        ' In these cases the path box starts empty, so the user must enter a data path.
        If TempDPtoAvoidDeskToServer = 1 Or ShowOptionWindowForDP = 2 Then
            Location = ""
        End If

        txtdatapath.Text = Location
        Old_Data_Path = Location
        If fs.FolderExists(Location) Then
            dirpath.Path = Location
        Else
            ' When the folder does not exist, a white label is laid exactly over the directory
            ' list and folder creation is disabled.
            lbldummydir.Visible = True : dirpath.Visible = False : cmdcreatfolder.Enabled = False
            lbldummydir.Left = dirpath.Left : lbldummydir.Top = dirpath.Top
            lbldummydir.Height = dirpath.Height : lbldummydir.Width = dirpath.Width
            lbldummydir.BackColor = System.Drawing.Color.White
            lbldummydir.BringToFront()

            lblDPnotfound.Visible = True

            ' The message is inset 100 twips on each side and its height is measured for that
            ' width.
            lblDPnotfound.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(lbldummydir.Left) + 100)
            lblDPnotfound.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(lbldummydir.Width) - 200)
            lblDPnotfound.Height = VB6.TwipsToPixelsY(CommonObj.lbl_height_InDll(lblDPnotfound, lblDPnotfound.Text, VB6.PixelsToTwipsX(lblDPnotfound.Width)))

            ' The message is centred vertically: for a 1500-twip box and a 500-twip message, the
            ' top offset is (1500-500)/2 = 500 twips.
            lblDPnotfound.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(lbldummydir.Top) + ((VB6.PixelsToTwipsY(lbldummydir.Height) - VB6.PixelsToTwipsY(lblDPnotfound.Height)) / 2))

            lblDPnotfound.BringToFront()

        End If

        data_path_change_flag = False
        If ShowOptionWindowForDP = 0 Then
            ' Appends "0" until the setting has one character per check box, so 5 characters with
            ' 7 boxes gains two zeros and the Mid below never reads past the end.
            For DPCommaCnt = 1 To chktempset.Count() - Len(tempsetting)
                tempsetting = tempsetting & "0"
            Next
            For DPCommaCnt = 0 To chktempset.Count - 1
                ' Each digit becomes the state of the matching box by index; 0 is Unchecked, 1 is
                ' Checked.
                chktempset(DPCommaCnt).CheckState = Val(Mid(tempsetting, DPCommaCnt + 1, 1))
            Next
            AutoRepair_Option_Get()
            ' Only repair option 2 ticks the disable box; every other value leaves it clear.
            If (AutoRepairOption = 2) Then
                ChKDisableRepair.CheckState = System.Windows.Forms.CheckState.Checked
            Else
                ChKDisableRepair.CheckState = System.Windows.Forms.CheckState.Unchecked
            End If
        End If
        SSTaboption.SelectedIndex = temptabno


        If ShowOptionWindowForDP = 0 Then
            lblServerLicence.Visible = True
            ' The taller window is set only in full mode, which also shows the shared-data-path
            ' note.
            Me.Height = VB6.TwipsToPixelsY(7245)
        End If

        Exit Sub
ErrHandler:
        ' The error is logged with the routine name and not raised again, so any steps after the
        ' failing one are skipped.
        msglog(Err.Description & Space(10) & "frmoptions_form_load_manual")
    End Sub

    ''' <summary>
    ''' Both wheel handlers pass their combo to cmb_mousewheel_event and log any exception under
    ''' their own name, so a wheel error never reaches the form.
    ''' </summary>
    Private Sub cmbassementyeardata_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmbassementyeardata.MouseWheel
        Try
            cmb_mousewheel_event(cmbassementyeardata, sender, e)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "cmbassementyeardata_MouseWheel")
        End Try
    End Sub

    Private Sub cmbStatus_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmbStatus.MouseWheel
        Try
            cmb_mousewheel_event(cmbStatus, sender, e)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "cmbStatus_MouseWheel")
        End Try
    End Sub

End Class
