' Rebuilds the trial balance grid from a fresh import and then restores the user's layout and data
' around it: mappings on re-import, previous-year figures, the vertical layout, and adjustment
' entries. A single combined message is shown at the end. A main grid with more than eight rows
' marks the run as a re-import, and that flag decides which restore steps run. During the rebuild,
' ExitTrialBalAppearance is held at 1, ExitRowColChange is set, and Timer1 is disabled; the normal
' and error paths both put Timer1 and ExitTrialBalAppearance back. findstartend_subgrid finds the
' run of MsfgMainSdf rows that match a ledger name and, optionally, a type.
Partial Friend Class frmTB
    Inherits System.Windows.Forms.Form

#Region "Declaration"



#End Region

    Private Sub cmd_master_outgrid_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmd_master_outgrid.Click
        ' Any runtime error jumps to err_handler, which puts back only the timer and the
        ' appearance value.
        On Error GoTo err_handler
        Dim ExitTrialBalAppearance_prev As Byte
        Dim masterTBout_not_tally As Boolean
        Dim msg_str As String = ""

        Dim msgsty As MsgBoxStyle

        IncrmtProgressBar(pb1, 5)

        ' Kept so the value can be restored after it is forced to 1 for the import, both at the
        ' end and in err_handler.
        ExitTrialBalAppearance_prev = ExitTrialBalAppearance

        ' Rows from index 8 onward hold data, so more than eight rows means data already exists.
        ' For example, 8 rows counts as a fresh import and 9 rows counts as a re-import.
        If MDIItax.GrdTrBalMain(0).Rows > 8 Then
            re_import = True
        Else
            re_import = False
        End If

        ' From assessment year 2024 on, for a status other than domestic company, a fresh import
        ' first stores the chosen TB_FORMAT if it changed. It then reapplies the defaults and
        ' reloads the default template and the mapping grid.
        If ay_First_part >= 2024 AndAlso UCase(select_status) <> "DOMESTIC COMPANY" Then

            If Not re_import Then
                If UCase(Trim(GetOptionsGridValue("TB_FORMAT"))) <> UCase(Trim(cmbtlycompnyStatus.Text)) Then
                    GetCurSetting(frmmain.MsfgInter(0), "TB_FORMAT", 2, True, cmbtlycompnyStatus.Text, False)

                    IsSettingsTemp = False
                    ApplydefaultsettingforTB(frmmain.MsfgInter(0))

                    load_msfgDefaultTbt()
                    LoadMapGrid()
                End If

            End If

        End If

        ' Set before the grid is cleared and reloaded, and cleared only once the rebuilt grid is
        ' visible again.
        ExitRowColChange = True

        frapb.Visible = True
        frapb.BringToFront()
        lblpb.Text = "Trial Balance is being imported from 'Tally'. Please wait for a few seconds."
        picB.Visible = False
        picR.Visible = False
        picL.Visible = False
        picT.Visible = False
        Me.Refresh()

        MSFgTrialBal.Visible = False
        MSFgTrialBal.Rows = 0
        IncrmtProgressBar(pb1, 3)

        mnuTbEditArray(menu_index(mnuTbEditArray, "AUTOINSRTBLNKLDGR")).Text = InsertBlnkLedg_Cap
        mnuTbEditArray(menu_index(mnuTbEditArray, "AUTOINSRTBLNKGRPS")).Text = InsertBlnkGrp_Cap


        mnuTbViewArray(menu_index(mnuTbViewArray, "SHOWHIDEPYFIG")).Text = ShowPYStr

        mnuTbViewArray(menu_index(mnuTbViewArray, "TREEVIEW")).Text = "Hide &Tree View"
        ' Removes the view marker from argument column 27 so the stored state matches the "Hide
        ' Tree View" caption set just above.
        frmmain.msfg1.TextMatrix(1, 27) = Replace(frmmain.msfg1.TextMatrix(1, 27), "#VIEW$1|", "")

        LoadMSFgTrialBal(MSFgTrialBal, True, True)
        MSFgTrialBal.Visible = False

        IncrmtProgressBar(pb1, 3)
        Loadxmlcolumn()

        MSFgTrialBal.TextMatrix(0, 6) = ""

        oldrow = 0
        oldcol = 0

        MSFgTrialBal.Col = 10

        If Not IsFormLoaded("frmTBMap", "") Then frmTBMap.form_load_manual()

        copiedString = ""
        ExitTrialBalAppearance = 1

        frmmain.Timer1.Enabled = False
        ' master_outgrid sets masterTBout_not_tally by reference, and that value later decides
        ' whether the not-tally warning is added.
        Call master_outgrid(masterTBout_not_tally)

        ' On this path the form closes straight after the import and every later restore step is
        ' skipped. AvoidfrmActivated is 1 only around the Select call.
        If entry_REPEAT = True Then
            AvoidfrmActivated = 1
            If Not Me.IsHandleCreated Then
                Call Me.Select()
            End If
            AvoidfrmActivated = 0
            Me.Close()
            Exit Sub
        End If

        MSFgTrialBal.Visible = False
        'This function will update the figures of Previous year in trial balance based on previous year data in trial balance.
        HandlePrevYrAppropriation()

        'in case of re-import-transport the mapped values also
        If re_import = True Then
            ' Saved mappings and narrations are restored only on re-import, and only after the
            ' previous-year appropriation has been applied.
            RestoreSavedMapping(False, False)
            RestoreNarrationForNonNormalIndex()
        End If


        If prevYrFigExist(MDIItax.GrdTrBalMain(0)) = True Then
            GetPrevYearValue()
        End If

        'Column headings of MSFgTrialBal needs to be changed for vertical BS
        If IsTBvertical() Then

            Dim visible_timebasapnd As Boolean
            visible_timebasapnd = MSFgTrialBal.Visible
            MSFgTrialBal.Visible = False


            ChangeTBAccordingToVerticalBS("TB")

            ' Scrolls the vertical layout so the first data row, row 8, is at the top, and then
            ' restores the visibility it had before.
            MSFgTrialBal.TopRow = 8

            MSFgTrialBal.Visible = visible_timebasapnd
        End If

        If re_import = True Then
            frmmain.msfg1.TextMatrix(5, 9) = ""

        End If
        DefaultMaping()

        colorUnlinked_event("", True)

        ' Brings back the value saved before the import, now that the forced value 1 is no longer
        ' needed.
        ExitTrialBalAppearance = ExitTrialBalAppearance_prev

        IncrmtProgressBar(pb1, 3)
        setflags_forfile_edit(False)
        frmmain.Timer1.Enabled = True
        pb1.Value = pb1.Maximum
        frapb.Visible = False
        MSFgTrialBal.Visible = True
        ExitRowColChange = False
        setMapValue_All_Indx()

        ' The argument column is rebuilt only when the new grid has previous-year figures and the
        ' ISEDITED flag in column 27 is not YES.
        If prevYrFigExist(MSFgTrialBal) = True Then
            If getArgColVal("ISEDITED", Trim(frmmain.msfg1.TextMatrix(1, 27))) <> "YES" Then
                updateArgumentCol(False)
            End If
        End If

        trailbal_appearence(0, False)

        If MSFgTrialBal.Rows > 8 Then
            MSFgTrialBal.Row = 8
            MSFgTrialBal.Col = 6
            MSFgTrialBal.Focus()
        End If

        ' Messages build up in msg_str, so one box appears after the view-all step instead of one
        ' per condition.
        If masterTBout_not_tally = True Then
            msg_str = "Attention please! Trial Balance imported now does not tally! Please check."
            msgsty = MsgBoxStyle.Information
        End If

        'condiion check is for adj entry exists

        If AdjEntryDataExists() Then

            ' When the not-tally warning is already present, two line breaks separate it from the
            ' adjustment-entry text.
            If msg_str = "" Then
                msgsty = MsgBoxStyle.Information
            Else
                msg_str = msg_str & vbCrLf & vbCrLf
            End If

            ' Checked in order: missing ledgers first, then improper entries (AdjEntriesToBS
            ' returns True), and otherwise the entries are reported as applied. Both failure cases
            ' open the adjustment-entry screen.
            If CheckIfAdjEntryLedgersExists(MSFgTrialBal) = False Then
                msg_str = msg_str & "Some of the ledgers included in the Adjustment entries don't exist in the Trial Balance. These ledgers are shown in red colour. Please delete such ledgers from the concerned Adjustment entries."

                mnuAdjtEntry_Click()

            ElseIf AdjEntriesToBS(MSFgTrialBal, "") = True Then
                msg_str = msg_str & "The adjustment entries are not proper. Please correct them to view the trial balance."
                mnuAdjtEntry_Click()
            Else
                msg_str = msg_str & "The balances in trial Balance (after re-import from Tally) are updated after giving effect of the Adjustment entries. Please check as to whether these adjustment entries are necessary and correct."
            End If
        End If

        mnuviewall_Click()

        'Msgbox after view all 
        If msg_str <> "" Then
            MsgBoxvb6(msg_str, msgsty, ProductTitle)

        End If

        ' The PREVYEAR marker is removed case-insensitively, while the AMOUNTEDITED marker below
        ' uses the default comparison.
        frmmain.msfg1.TextMatrix(1, 23) = Replace(frmmain.msfg1.TextMatrix(1, 23), "#PREVYEAR$YES|", "", , , CompareMethod.Text)

        frmmain.msfg1.TextMatrix(1, 27) = Replace(frmmain.msfg1.TextMatrix(1, 27), "#AMOUNTEDITED$YES|", "")

        MSFgTrialBal.TextMatrix(0, 4) = MSFgTrialBal.TextMatrix(0, 6)

        Exit Sub
err_handler:

        frmmain.Timer1.Enabled = True
        ExitTrialBalAppearance = ExitTrialBalAppearance_prev
        msglog(Err.Description & Space(10) & "cmd_master_outgrid_Click", False, True)

    End Sub


    ''' <summary>
    ''' Scans MsfgMainSdf for the first row whose column 0 matches the name, ignoring case and
    ''' surrounding spaces, and also whose xml_col matches the type if one is given. It then returns
    ''' the bounds of that contiguous block through strt and ed.
    ''' </summary>
    Private Function findstartend_subgrid(ByVal str_name As String, ByRef strt As Integer, ByRef ed As Integer, Optional ByVal Str_Type As String = "", Optional ByRef xml_col As Integer = 0)
        'xml_col basically indicates column where the main ledgertag is stored-replaces the hardcoded values to find the ledger tag
        'if we do not pass an argument then by default the xml_col = 0


        Dim i As Integer

        On Error GoTo err_handler
        strt = 0
        ed = 0

        ' With a type given, the arguments trade places: the second argument is matched against
        ' column 0 and the first against xml_col.
        If Str_Type <> "" Then 'swap..since if only 2 strings are passed we want them in orders ledger name and ledger type
            Dim temp As String
            temp = str_name
            str_name = Str_Type
            Str_Type = temp
        End If
        ' If nothing matches, strt stays 0 and the next loop starts scanning from row 1.
        For i = 0 To MsfgMainSdf.Rows - 1

            If UCase(Trim(MsfgMainSdf.TextMatrix(i, 0))) = UCase(Trim(str_name)) And (Trim(Str_Type) = "" Or UCase(Trim(Str_Type)) = UCase(Trim(MsfgMainSdf.TextMatrix(i, xml_col)))) Then

                strt = i
                Exit For
            End If
        Next
        ' ed becomes the row just before the first row that stops matching. For example, if rows 3
        ' to 5 match and row 6 differs, then strt is 3 and ed is 5.
        For i = strt + 1 To MsfgMainSdf.Rows - 1
            If Str_Type = "" Then
                If UCase(Trim(MsfgMainSdf.TextMatrix(i, 0))) <> UCase(Trim(str_name)) Then
                    ed = i - 1
                    Exit For
                End If


            ElseIf UCase(Trim(MsfgMainSdf.TextMatrix(i, 0))) <> UCase(Trim(str_name)) Or UCase(Trim(Str_Type)) <> UCase(Trim(MsfgMainSdf.TextMatrix(i, xml_col))) Then
                ed = i - 1
                Exit For
            End If
        Next i

        ' ed stays 0 when no row after strt differs, so the block is taken to run to the last row
        ' of the grid.
        If ed = 0 Then
            ed = MsfgMainSdf.Rows - 1
        End If
        Exit Function

err_handler:
        ' The error is only logged, and strt and ed keep whatever values had been set before the
        ' failure.
        msglog(Err.Description & Space(10) & "findstartend_subgrid", False, True)
    End Function


End Class
