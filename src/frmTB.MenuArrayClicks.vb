' Routes clicks from indexed menu control arrays to the form's individual menu actions. Each array
' Click handler finds the clicked item's index, reads that item's Tag string and passes it to a
' matching _Click_event routine, which selects on the tag and calls the specific action. Before
' dispatching, the insert-group and balance-sheet/P&L edit paths check the current grid row and
' column, so a refused request shows a message and changes nothing. Also holds the Tally browse
' checkbox toggle and a converter between minus-sign and bracketed negative amounts. Errors go to
' msglog with the routine name instead of being raised.
Option Strict Off
Option Explicit On
Partial Friend Class frmTB
    Inherits System.Windows.Forms.Form
#Region "Declaration"


    ''' <summary>
    ''' Validates an insert-group request against the trial balance grid's current row, then
    ''' dispatches on the tag. The tag is compared upper-cased, so "insrtgroupabove" and
    ''' "INSRTGROUPABOVE" act the same. Recognised tags are INSRTGROUPABOVE, INSRTGROUPBELOW and
    ''' INSRTSUBGRPUNDER; any other tag passes the checks and does nothing.
    ''' </summary>
    Private Sub mnuInsertGroup_Click_event(ByRef strtag As String)

        Dim objfrmtb As Object, bLock As Boolean, Str_Act_Name As String, _
            str1 As String, str2 As String, str3 As String, strtb As String, _
            str4 As String, bFlg As Boolean, strurditr As String, str5 As String, _
           strKey As String

        On Error GoTo Err

        objfrmtb = Me
        ' Stops before any row check when the unlock check fails, so a locked trial balance is
        ' never edited from here.
        If UnlockWithMsg(objfrmtb, 1, False, False) = False Then Exit Sub

        ' A row with "H" in column 18, or whose column 11 index fails IsNormalindex, refuses group
        ' above/below with message 418 naming the INSERTGROUP menu caption. For the other tags
        ' only the index test below applies, so an "H" row with a normal index can still take a
        ' sub-group.
        If MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 18) = "H" Or Not IsNormalindex(MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 11)) Then
            If UCase(strtag) = "INSRTGROUPABOVE" Or UCase(strtag) = "INSRTGROUPBELOW" Then
                MsgWelrezo("418", "MnuCaption", "'" & GetMnuCaptionWithoutAmp(mnuTbEditArray(menu_index(mnuTbEditArray, "INSERTGROUP")).Text) & "'", "")
                Exit Sub
            Else
                If IsNormalindex(MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 11)) = False Then
                    MsgWelrezo("418", "MnuCaption", "'" & GetMnuCaptionWithoutAmp(mnuTbEditArray(menu_index(mnuTbEditArray, "INSERTGROUP")).Text) & "'", "")
                    Exit Sub
                End If
            End If
        Else
            ' On a profit-and-loss row, a sub-group is refused unless column 18 is "N" and column
            ' 19 is filled. Message 437 names "P&L appropriation" in the vertical layout and "P&L
            ' appropriation entries" otherwise.
            If IsProfitLossRow(MSFgTrialBal, MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 11), MSFgTrialBal.Row, True) = True Then
                If UCase(strtag) = "INSRTSUBGRPUNDER" And (MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 18) <> "N" Or MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 19) = "") Then
                    If IsTBVertical = True Then
                        MsgWelrezo("437", "PLapprEntries", "P&L appropriation", "")
                    Else
                        MsgWelrezo("437", "PLapprEntries", "P&L appropriation entries", "")
                    End If
                    Exit Sub
                End If
            End If
        End If

        If bLock = True Then
            MsgWelrezo("438", "", "", "")
            Exit Sub
        End If

        ' Reached only after every check above has passed.
        Select Case UCase(strtag)
            Case "INSRTGROUPABOVE"
                mnuInsertGroupA_Click()
            Case "INSRTGROUPBELOW"
                mnuInsertGroupB_Click()
            Case "INSRTSUBGRPUNDER"
                ' A sub-group is allowed unless the row's column 21 argument BLNKGRPLDGR is "YES"
                ' (any case) while column 18 is not "N". When refused, message 439 is shown and
                ' focus goes back to the grid.
                If UCase(getArgColVal("BLNKGRPLDGR", MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 21))) <> "YES" Or MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 18) = "N" Then
                    mnuInsertSubGroupB_Click()
                Else
                    MsgWelrezo("439", "group", "sub-group", "")
                    SetBackFocus(MSFgTrialBal)
                End If
        End Select
        Exit Sub
Err:
        ' The error is logged with the routine name after ten spaces, and the sub returns without
        ' rethrowing.
        msglog(Err.Description & Space(10) & "mnuInsertGroup_Click_event", False, True)
    End Sub

    ''' <summary>
    ''' Skipped while the form is initialising, so setting the checkbox during setup does not toggle
    ''' controls. Checked shows the Tally folder path box and user buttons 3 and 4, with a caption
    ''' asking for the install folder. Unchecked hides them and the caption refers to a Tally
    ''' instance open on a network PC.
    ''' </summary>
    Private Sub chkBrowse_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkBrowse.CheckStateChanged
        On Error GoTo Err
        If IsInitializing = True Then Exit Sub
        If chkBrowse.CheckState = System.Windows.Forms.CheckState.Checked Then
            txtTlyPath.Visible = True
            PicUserBtns(4).Visible = True
            PicUserBtns(3).Visible = True
            chkBrowse.Text = "Import from the 'Tally' program located in the following folder." & vbNewLine & "(Select the folder where 'Tally' is installed, click OK. Then, the 'company list' given above will be updated.)"
        Else
            txtTlyPath.Visible = False
            PicUserBtns(4).Visible = False
            PicUserBtns(3).Visible = False
            chkBrowse.Text = "Import from the 'Tally' program, which is open in a network PC."
        End If
        Exit Sub
Err:
        msglog(Err.Description & Space(10) & "chkBrowse_Click", False, True)
    End Sub

    ''' <summary>
    ''' Converts between a signed amount and a bracketed negative display, used only when
    ''' NegetiveAmtOption is 0. Forward, a negative value such as "-1,250.00" loses every minus sign
    ''' and becomes "(1,250.00)", keeping its commas. With Reverse, bracketed text gets "-" prefixed
    ''' to the part midstr takes between "(" and ")". The reverse result always goes through
    ''' val_clear_coma, even when nothing was changed. On error, whatever was assigned before the
    ''' failure is returned.
    ''' </summary>
    Private Function GetNegetiveAmt(ByRef Input_Amount As String, Optional ByRef Reverse As Boolean = False) As String

        On Error GoTo Err

        If Reverse = True Then
            GetNegetiveAmt = Input_Amount
            If NegetiveAmtOption = 0 Then
                If InStr(1, Input_Amount, "(") > 0 Then
                    ' The argument string names the opening and closing bracket as delimiters for
                    ' midstr.
                    GetNegetiveAmt = midstr("MIDSTR(" & Input_Amount & ",,(,,),,0)")
                    GetNegetiveAmt = "-" & GetNegetiveAmt
                End If
            End If
            GetNegetiveAmt = val_clear_coma(GetNegetiveAmt)
        Else
            GetNegetiveAmt = Input_Amount
            ' Val reads only a leading number, so the amount goes through val_clear_coma before
            ' the sign test. The displayed string itself keeps its original form.
            If Val(val_clear_coma(GetNegetiveAmt)) < 0 Then
                If NegetiveAmtOption = 0 Then
                    ' Replace strips every "-", so "-75" becomes "(75)".
                    GetNegetiveAmt = "(" & Replace(GetNegetiveAmt, "-", "") & ")"
                End If
            End If
        End If

        Exit Function
Err:
        msglog(Err.Description & Space(10) & "GetNegetiveAmt", False, True)
    End Function

    ''' <summary>
    ''' The close-image control array reuses existing button handlers by passing the matching
    ''' control as sender. Index 0 closes the file, 1 is schedule view button 0, 2 is user button 6,
    ''' 3 is the form close and 4 is narration button 2. Other indexes do nothing.
    ''' </summary>
    Private Sub imgclose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles imgclose.Click
        Dim Index As Short = imgclose.GetIndex(eventSender)
        On Error GoTo Err
        Select Case Index
            Case 0
                imgclosefile_Click()
            Case 1
                CmdSchView_Click(CmdSchView.Item(0), New System.EventArgs())
            Case 2
                PicUserBtns_Click(PicUserBtns.Item(6), New System.EventArgs())
            Case 3
                cmdclose_Click()
            Case 4
                CmdNarration_Click(CmdNarration.Item(2), New System.EventArgs())
        End Select
        Exit Sub
Err:
        msglog(Err.Description & Space(10) & "imgclose_Click", False, True)
    End Sub

    Private Sub imgclose_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles imgclose.MouseMove
        Try
            lblgtooltip.Visible = False
            ' The map form's tooltip is touched only when IsfrmTBMapLoad is 1, so an unloaded map
            ' form is not referenced.
            If IsfrmTBMapLoad = 1 Then frmTBMap.lbltooltip.Visible = False
        Catch ex As Exception
            msglog(Err.Description + Space(10) + Me.Name + "_imgclose_MouseDown", False, True)
        End Try
    End Sub

    ''' <summary>
    ''' The same forwarding pattern is used by every array Click handler here: GetIndex maps the
    ''' sender to its array position, and that item's Tag selects the action.
    ''' </summary>
    Public Sub mnuBsPlViewArray_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuBsPlViewArray.Click
        Dim Index As Short = mnuBsPlViewArray.GetIndex(eventSender)
        On Error GoTo Err
        mnuBsPlViewArray_Click_event(mnuBsPlViewArray(Index).Tag)
        Exit Sub
Err:
        msglog(Err.Description & Space(10) & "mnuBsPlViewArray_Click", False, True)
    End Sub

    ''' <summary>
    ''' Dispatches view-menu tags. The three sheet views first close an open adjustment-entry frame
    ''' and abandon the switch if cmdadjclose_Click_Event(True) returns False. When IdentifySheet is
    ''' 0, the plain menu handlers run. When it is 1 or 2, the BsPl variants run. Any other value
    ''' does nothing.
    ''' </summary>
    Private Sub mnuBsPlViewArray_Click_event(ByRef Str_Tag As String)
        On Error GoTo Err
        Select Case Str_Tag
            Case "TRIALBALANCE"
                If fraAdjEntry.Visible = True Then
                    If cmdadjclose_Click_Event(True) = False Then Exit Sub
                End If
                mnuTBBsPl_Click()
            Case "PROFIT&LOSS"
                If fraAdjEntry.Visible = True Then
                    If cmdadjclose_Click_Event(True) = False Then Exit Sub
                End If
                If IdentifySheet = 0 Then
                    mnuProfitandLoss_Click()
                Else
                    If IdentifySheet = 1 Or IdentifySheet = 2 Then mnuPLBsPl_Click()
                End If
            Case "BALANCESHEET"
                If fraAdjEntry.Visible = True Then
                    If cmdadjclose_Click_Event(True) = False Then Exit Sub
                End If
                If IdentifySheet = 0 Then
                    mnuBalSheet_Click()
                Else
                    If IdentifySheet = 1 Or IdentifySheet = 2 Then mnuBSBsPl_Click()
                End If
            Case "FIXDASSETSCH"
                ' Only records the requested sub window; nothing is opened here.
                ShowSubWindow = 2
            Case "SHOWNARRATION"
                cmdShowNarration_Click()
            Case "HIDEBLNKNARRATION"
                cmdhideblankNarration_click()
            Case "HIDEALLNARRATIONS"
                cmdhideNarration_Click()
            Case "ADJENTRY"
                mnuAdjBsPl_Click()
            Case "CUSTOMISE"
                mnuSettings_click()
            Case "SIGNDET"
                mnuSignDet_Click()
        End Select
        Exit Sub
Err:
        msglog(Err.Description & Space(10) & "mnuBsPlViewArray_Click_event", False, True)
    End Sub


    ''' <summary>
    ''' Forwards the clicked edit-menu item's Tag to mnuEditBsPlArray_Click_event.
    ''' </summary>
    Public Sub mnuEditBsPlArray_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuEditBsPlArray.Click
        Dim Index As Short = mnuEditBsPlArray.GetIndex(eventSender)
        On Error GoTo Err
        mnuEditBsPlArray_Click_event(mnuEditBsPlArray(Index).Tag)
        Exit Sub
Err:
        msglog(Err.Description & Space(10) & "mnuEditBsPlArray_Click", False, True)
    End Sub

    ''' <summary>
    ''' Forwards the clicked schedule-view item's Tag to mnuViewBsPlScheduleArray_Click_event.
    ''' </summary>
    Public Sub mnuViewBsPlScheduleArray_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuViewBsPlScheduleArray.Click
        Dim Index As Short = mnuViewBsPlScheduleArray.GetIndex(eventSender)
        On Error GoTo Err
        mnuViewBsPlScheduleArray_Click_event(mnuViewBsPlScheduleArray(Index).Tag)
        Exit Sub
Err:
        msglog(Err.Description & Space(10) & "mnuViewBsPlScheduleArray_Click", False, True)
    End Sub

    ''' <summary>
    ''' The P&amp;L grid (IdentifySheet 1) and balance sheet grid (IdentifySheet 2) each hold two
    ''' side-by-side blocks. A current column left of the second description column uses block 1's
    ''' index, argument and description columns; otherwise block 2's are used. stardespcol receives
    ''' the argument column and stargrpcol the description column. With IdentifySheet 0 they stay 0
    ''' and no check runs.
    ''' </summary>
    Private Sub mnuEditBsPlArray_Click_event(ByRef strtag As String)

        Dim strindexcol As Integer, stardespcol As Integer, stargrpcol As Integer

        On Error GoTo Err

        If IdentifySheet = 1 Then
            If MsfgPL.Col < PLDespCol2 Then
                strindexcol = PLTBIndexCol1
                stardespcol = PLArgCol1
                stargrpcol = PLDespCol1
            ElseIf MsfgPL.Col >= PLDespCol2 Then
                strindexcol = PLTBIndexCol2
                stardespcol = PLArgCol2
                stargrpcol = PLDespCol2
            End If
            If frasch.Visible = False Then
                ' The right-click condition check is skipped while the schedule frame is visible;
                ' a False result cancels the action.
                If CheckMouseRightConditionBSpL(MsfgPL, strindexcol, stardespcol, stargrpcol, strtag, False, -1) = False Then Exit Sub
            End If

        ElseIf IdentifySheet = 2 Then
            If MsfgBS.Col < BSDespCol2 Then
                strindexcol = BSTBIndexCol1
                stardespcol = BSArgCol1
                stargrpcol = BSDespCol1
            ElseIf MsfgBS.Col >= BSDespCol2 Then
                strindexcol = BSTBIndexCol2
                stardespcol = BSArgCol2
                stargrpcol = BSDespCol2
            End If
            If frasch.Visible = False Then
                If CheckMouseRightConditionBSpL(MsfgBS, strindexcol, stardespcol, stargrpcol, strtag, False, -1) = False Then Exit Sub
            End If
        End If

        Select Case strtag
            Case "NARRATIONS"
                MnuNarrationBSPL_Click(False)
            Case "SHOWDETAILSINSCHEDULE"
                If IdentifySheet = 2 Then
                    ' A balance sheet row whose argument column has TOTALINNEWROW equal to TrueVal
                    ' cannot be shown in a schedule (message 399).
                    If getArgColVal("TOTALINNEWROW", MsfgBS.TextMatrix(MsfgBS.Row, stardespcol)) = TrueVal Then
                        MsgWelrezo("399", "", "", "")
                        Exit Sub
                    End If
                End If
                ' A schedule-level option of "NO" for the current sheet blocks the toggle with
                ' message 441.
                If (UCase(Trim(GetOptionsGridValue(OptGrdSchBSLevel))) = "NO" And IdentifySheet = 2) Or _
                    (UCase(Trim(GetOptionsGridValue(OptGrdSchPLLevel))) = "NO" And IdentifySheet = 1) Then
                    MsgWelrezo("441", "", "", "")
                Else

                    ' The item's checked state decides the direction: unchecked adds the custom
                    ' schedule, checked removes it.
                    If mnuEditBsPlArray(menu_index(mnuEditBsPlArray, "SHOWDETAILSINSCHEDULE")).Checked = False Then
                        mnuCustSchBSPL_Click()
                    Else
                        mnuRemoveCustSchBSPL_click()
                    End If
                End If
            Case "DONOTPRINTTHISGROUP"

                ' Only allowed when show-details is checked. Turning no-print off clears its check
                ' mark and reapplies the custom schedule. Otherwise message 442 quotes the
                ' show-details caption with "&" removed.
                If mnuEditBsPlArray(menu_index(mnuEditBsPlArray, "SHOWDETAILSINSCHEDULE")).Checked = True Then

                    If mnuEditBsPlArray(menu_index(mnuEditBsPlArray, "DONOTPRINTTHISGROUP")).Checked = False Then
                        mnuCustSchNoPrintBSPL_Click()
                    Else
                        mnuEditBsPlArray(menu_index(mnuEditBsPlArray, "DONOTPRINTTHISGROUP")).Checked = False
                        mnuCustSchBSPL_Click()
                    End If
                Else
                    MsgWelrezo("442", "Replace", Replace(mnuEditBsPlArray(menu_index(mnuEditBsPlArray, "SHOWDETAILSINSCHEDULE")).Text, "&", ""), "")
                End If

            Case "ADJENTRY"
                mnuAdjBsPl_Click()
            Case "CUSTOMISE"
                mnuSettings_click()
            Case "SIGNDET"
                mnuSignDet_Click()

            ' When both grids are visible, the balance sheet grid wins. The Boolean tells the
            ' handler which grid it was given.
            Case GRPBEHAVELIKESUBLEDGER
                If MsfgBS.Visible = True Then
                    mnuBehavelikesubLedger_click(MsfgBS, True)
                ElseIf MsfgPL.Visible = True Then
                    mnuBehavelikesubLedger_click(MsfgPL, False)
                End If

        End Select

        Exit Sub
Err:
        msglog(Err.Description & Space(10) & "mnuEditBsPlArray_Click_event", False, True)
    End Sub

    ''' <summary>
    ''' All schedules are prepared first, then the matching schedule view button (1, 2 or 3) is
    ''' pressed; an unknown tag stops after preparation. strtag is an Object compared with strings
    ''' under Option Strict Off.
    ''' </summary>
    Private Sub mnuViewBsPlScheduleArray_Click_event(ByRef strtag As Object)

        On Error GoTo Err
        mnuAllSchBsPl_Click()
        Select Case strtag
            Case "BALANCESHEET"
                CmdSchView_Click(CmdSchView.Item(1), New System.EventArgs())
            Case "PROFITLOSS"
                CmdSchView_Click(CmdSchView.Item(2), New System.EventArgs())
            Case "VIEWALL"
                CmdSchView_Click(CmdSchView.Item(3), New System.EventArgs())
        End Select

        Exit Sub
Err:
        msglog(Err.Description & Space(10) & "mnuViewBsPlScheduleArray_Click_event", False, True)
    End Sub

    ''' <summary>
    ''' File, level, Tally import, trial balance view and template open menus all forward the
    ''' clicked item's Tag to their own _Click_event routine.
    ''' </summary>
    Public Sub mnuFileArray_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuFileArray.Click
        Dim Index As Short = mnuFileArray.GetIndex(eventSender)
        On Error GoTo Err
        mnuFileArray_Click_event(mnuFileArray(Index).Tag)
        Exit Sub
Err:
        msglog(Err.Description & Space(10) & "mnuFileArray_Click", False, True)
    End Sub

    Public Sub mnuLevels_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuLevels.Click
        Dim Index As Short = mnuLevels.GetIndex(eventSender)
        On Error GoTo Err
        mnuLevels_Click_event(mnuLevels(Index).Tag)
        Exit Sub
Err:
        msglog(Err.Description & Space(10) & "mnuLevels_Click", False, True)
    End Sub

    Public Sub mnuTallyImportArray_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuTallyImportArray.Click
        Dim Index As Short = mnuTallyImportArray.GetIndex(eventSender)
        On Error GoTo Err
        mnuTallyImportArray_Click_event(mnuTallyImportArray(Index).Tag)
        Exit Sub
Err:
        msglog(Err.Description & Space(10) & "mnuTallyImportArray_Click", False, True)
    End Sub

    Public Sub mnuTbViewArray_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuTbViewArray.Click
        Dim Index As Short = mnuTbViewArray.GetIndex(eventSender)
        On Error GoTo Err
        mnuTbViewArray_Click_event(mnuTbViewArray(Index).Tag)
        Exit Sub
Err:
        msglog(Err.Description & Space(10) & "mnuTbViewArray_Click", False, True)
    End Sub


    Public Sub MnuTemplateOpen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuTemplateOpen.Click
        Dim Index As Short = MnuTemplateOpen.GetIndex(eventSender)
        On Error GoTo Err
        MnuTemplateOpen_Click_event(MnuTemplateOpen(Index).Tag)
        Exit Sub
Err:
        msglog(Err.Description & Space(10) & "MnuTemplateOpen_Click", False, True)
    End Sub

    ''' <summary>
    ''' Among the file actions, only the manual Tally import requires the unlock check before
    ''' running.
    ''' </summary>
    Private Sub mnuFileArray_Click_event(ByRef strtag As String)
        Dim objfrmtb As Object, bLock As Boolean
        On Error GoTo Err

        Select Case strtag
            Case "SAVE"
                mnusave_Click()
            Case "EXPRTTOEXCEL"
                ' Export and print share one routine, and the Boolean selects printing.
                mnuexporttoexcel_Click(False)
            Case "PRINT"
                mnuexporttoexcel_Click(True)
            Case "EXPORTTOITR"
                mnutoITR_Click()
            Case "TALLYIMPORTMANUALTB"
                objfrmtb = Me
                If UnlockWithMsg(objfrmtb, 1, False, False) = False Then Exit Sub

                mnuchngcmpny_Click(False)
            Case "DELETETB"
                mnudelTrialBal_Click()
            Case "TEMPLATESAVE"
                mnutemplatesave_Click()

            Case "EXIT"
                mnuexit_Click()
        End Select


        Exit Sub
Err:
        msglog(Err.Description & Space(10) & "mnuFileArray_Click", False, True)
    End Sub

#End Region


End Class
