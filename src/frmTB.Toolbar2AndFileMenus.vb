Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class frmTB
#Region "GlobalDeclarationsMsfg"
    Inherits System.Windows.Forms.Form

#End Region


#Region "GlobalDeclarations"
    '-INDENTED Class Member Variable(s)
    '-INDENTED Class Member Variable(s)

#End Region

    Private Sub Toolbar2_ButtonClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Toolbar2_Button1.Click, _Toolbar2_Button2.Click, _Toolbar2_Button3.Click, _Toolbar2_Button4.Click, _Toolbar2_Button5.Click

        Dim Button As System.Windows.Forms.ToolStripItem = eventSender
        ' These three hold either the P&L or the balance sheet column set, depending on
        ' IdentifySheet and the current column.
        Dim PlTBIndCol, PlArgCol, PlDespCol As Integer

        On Error GoTo Toolbarerr

        If lbltooltip.Visible = True Then
            pictooltip.Visible = False
            lbltooltip.Visible = False
        End If
        Me.lblgtooltip.Visible = False

        frmTBMap.Visible = False
        Me.MsfgParentLink.Visible = False

        ' Pending input in txtinput is committed first, so the menus work on the updated grid.
        If LostFocusFlag = True Then
            Call txtinput_Leave(txtinput, New System.EventArgs())
        End If

        ' No menu opens while the repair or Tally import frame is shown.
        If FraRepair.Visible = True Then Exit Sub
        If FraTlyImport.Visible = True Then Exit Sub

        ' The pressed button stays checked while its popup is open and is unchecked at the end.
        ' The early exits above run before this line, so they never leave a button checked.
        CType(Toolbar2.Items.Item(Button.Owner.Items.IndexOf(Button)), System.Windows.Forms.ToolStripButton).Checked = True

        'MNUFILE
        Select Case Button.Owner.Items.IndexOf(Button)
            Case 0
                ' The template and delete trial balance entries are hidden on P&L, on the balance
                ' sheet and during an adjustment entry. Only one of the two Tally import entries
                ' is touched, chosen by TallyTB.
                If IdentifySheet = 1 Or IdentifySheet = 2 Or fraAdjEntry.Visible = True Then
                    'when the sheet is trading sheet then under file menu all three options like templatesave,templateopen and delete trial balance will not be allowed
                    mnuFileArray.Item(menu_index(mnuFileArray, "TEMPLATESAVE")).Visible = False
                    mnuFileArray.Item(menu_index(mnuFileArray, "TEMPLATEOPEN")).Visible = False
                    mnuFileArray.Item(menu_index(mnuFileArray, "DELETETB")).Visible = False
                    _mnuFileArray_7.Visible = False
                    mnuFileArray.Item(menu_index(mnuFileArray, "IMPRTFRMXL")).Visible = True
                    ' When TallyTB is set, TALLYIMPORT is hidden; otherwise TALLYIMPORTMANUALTB is
                    ' hidden.
                    If TallyTB = True Then
                        mnuFileArray.Item(menu_index(mnuFileArray, "TALLYIMPORT")).Visible = False
                    Else
                        mnuFileArray.Item(menu_index(mnuFileArray, "TALLYIMPORTMANUALTB")).Visible = False
                    End If
                Else
                    ' Only the trial balance sheet brings the delete and Tally import entries
                    ' back.
                    If IdentifySheet = 0 Then
                        mnuFileArray.Item(menu_index(mnuFileArray, "DELETETB")).Visible = True
                        If TallyTB = True Then
                            mnuFileArray.Item(menu_index(mnuFileArray, "TALLYIMPORT")).Visible = True
                        Else
                            mnuFileArray.Item(menu_index(mnuFileArray, "TALLYIMPORTMANUALTB")).Visible = True
                        End If
                    End If
                End If
                'Show POPUPMenu Function  Left Measure   "Distance of the left side of the form to the left side of the screen."
                '                         Top  Measure   "Distance of the top of the form to the top of the screen."
                'ButtonHeight to sapce between Two menus ie Mainform menu and Toolbar
                ShowPopupMenu(Toolbar2.Left, Toolbar2.Top + Toolbar2.Height + 24, Me, mnufile, False)
                'MENUEdit
            Case 1
                ' These entries are hidden from both edit menus whatever the sheet.
                mnuTbEditArray.Item(menu_index(mnuTbEditArray, "ADJENTRY")).Visible = False
                mnuTbEditArray.Item(menu_index(mnuTbEditArray, "CUSTOMISE")).Visible = False
                mnuTbEditArray.Item(menu_index(mnuTbEditArray, "SIGNDET")).Visible = False

                Me.mnuEditBsPlArray.Item(menu_index(mnuEditBsPlArray, "ADJENTRY")).Visible = False
                Me.mnuEditBsPlArray.Item(menu_index(mnuEditBsPlArray, "CUSTOMISE")).Visible = False
                Me.mnuEditBsPlArray.Item(menu_index(mnuEditBsPlArray, "SIGNDET")).Visible = False
                _mnuTbEditArray_21.Visible = True
                _mnuTbEditArray_24.Visible = False
                _mnuEditBsPlArray_4.Visible = False

                mnuTbEditArray.Item(menu_index(mnuTbEditArray, "IMPRTFRMEXCEL")).Visible = False

                If fraAdjEntry.Visible = True Then

                    'if  select statement is replace iF then not required because iF condition is itself just checking the condition.
                    ShowPopupMenu(Toolbar2.Left + 1 * Toolbar2.Items.Item(0).Width, Toolbar2.Top + Toolbar2.Height + 24, Me, mnuadjEntry, False)
                Else
                    'when the sheet is trading sheet then under editing we cannot use delete,cut ,copy paste option from ledger and group so therefore set visibility to false
                    If IdentifySheet = 0 Then
                        CheckMouseRightCondition(MSFgTrialBal)
                        mnuTbEditArray.Item(menu_index(mnuTbEditArray, "FIND")).Visible = True


                        mnuTbEditArray.Item(menu_index(mnuTbEditArray, "CUTLDGR")).Visible = True
                        mnuTbEditArray.Item(menu_index(mnuTbEditArray, "DELETELEDGER")).Visible = True
                        mnuTbEditArray.Item(menu_index(mnuTbEditArray, "CUTGROUP")).Visible = True
                        mnuTbEditArray.Item(menu_index(mnuTbEditArray, "DELETEGROUP")).Visible = True
                        mnuTbEditArray.Item(menu_index(mnuTbEditArray, "INSERT&PASTELEDGER")).Visible = True
                        mnuTbEditArray.Item(menu_index(mnuTbEditArray, "INSERT&PASTEGROUP")).Visible = True
                        mnuTbEditArray.Item(menu_index(mnuTbEditArray, "RENAMEGROUP")).Visible = True
                        mnuTbEditArray.Item(menu_index(mnuTbEditArray, "RENAMELEDGER")).Visible = True

                        _mnuTbEditArray_1.Visible = True
                        mnuTbEditArray.Item(menu_index(mnuTbEditArray, "FINALACCOUNTSLINK")).Visible = True
                        mnuTbEditArray.Item(menu_index(mnuTbEditArray, "CREATEDEFAULTACCOUNTS")).Visible = True
                        mnuTbEditArray.Item(menu_index(mnuTbEditArray, "PARENTLINK")).Visible = True
                        mnuTbEditArray.Item(menu_index(mnuTbEditArray, "ITRLINKS")).Visible = True

                        mnuedit_Click_event() 'When selection is only of Sub-group and ledger ,not required to only select sub-group.

                        'Show POPUPMenu Function  Left Measure   "Distance of the left side of the form to the left side of the screen."
                        '                         Top  Measure   "Distance of the top of the form to the top of the screen."
                        ShowPopupMenu(Toolbar2.Left + 1 * Toolbar2.Items.Item(0).Width, Toolbar2.Top + Toolbar2.Height + 24, Me, mnuedit, False)

                        'when the sheet is f/sheet then under editing context menus will come but will be disabled
                    Else
                        If IdentifySheet = 1 Or IdentifySheet = 2 Then
                            '------------------Group option----------------------------------------'
                            If IdentifySheet = 1 Then
                                ' Columns left of the second description column use the first
                                ' column set, and all others use the second set. For example, with
                                ' PLDespCol2 = 5, column 3 uses set 1 and column 5 uses set 2.
                                If MsfgPL.Col < PLDespCol2 Then
                                    PlTBIndCol = PLTBIndexCol1
                                    PlArgCol = PLArgCol1
                                    PlDespCol = PLDespCol1
                                ElseIf MsfgPL.Col >= PLDespCol2 Then
                                    PlTBIndCol = PLTBIndexCol2
                                    PlArgCol = PLArgCol2
                                    PlDespCol = PLDespCol2
                                End If
                                CheckMouseRightConditionBSpL(MsfgPL, PlTBIndCol, PlArgCol, PlDespCol, "", True, -1)
                            ElseIf IdentifySheet = 2 Then
                                ' This is the same left/right split as for P&L, using the balance
                                ' sheet column set.
                                If MsfgBS.Col < BSDespCol2 Then
                                    PlTBIndCol = BSTBIndexCol1
                                    PlArgCol = BSArgCol1
                                    PlDespCol = BSDespCol1
                                ElseIf MsfgBS.Col >= BSDespCol2 Then
                                    PlTBIndCol = BSTBIndexCol2
                                    PlArgCol = BSArgCol2
                                    PlDespCol = BSDespCol2
                                End If
                                CheckMouseRightConditionBSpL(MsfgBS, PlTBIndCol, PlArgCol, PlDespCol, "", True, -1)
                            End If
                            '------Parent link option-----------'
                            mnuEditBsPlArray.Item(menu_index(mnuEditBsPlArray, "SHOWDETAILSINSCHEDULE")).Visible = False
                            ' These lines run after CheckMouseRightConditionBSpL, so the
                            ' parent-link entries stay hidden whatever that call set.
                            mnuEditBsPlArray.Item(menu_index(mnuEditBsPlArray, "DONOTPRINTTHISGROUP")).Visible = False
                            _mnuEditBsPlArray_2.Visible = False
                            mnuEditBsPlArray.Item(menu_index(mnuEditBsPlArray, GRPBEHAVELIKESUBLEDGER)).Visible = False
                            'Show POPUPMenu Function  Left Measure   "Distance of the left side of the form to the left side of the screen."
                            '                         Top  Measure   "Distance of the top of the form to the top of the screen."
                            ShowPopupMenu(Toolbar2.Left + 1 * Toolbar2.Items.Item(0).Width, Toolbar2.Top + Toolbar2.Height + 24, Me, mnuEditBsPl, False)
                        End If
                    End If
                End If

                'MENUVIEW
            Case 2
                'In this function only first needs to be initialised , others are paased byref on ShowPopupMenu it simply shows no code is asasigned to it here
                ShowSubWindow = 0
                ' During an adjustment entry the view menu is the BS/PL one, with its adjustment
                ' entry item hidden.
                If fraAdjEntry.Visible = True Then
                    mnuBsPlViewArray.Item(menu_index(mnuBsPlViewArray, "ADJENTRY")).Visible = False
                    mnuTbViewArray.Item(menu_index(mnuTbViewArray, "ADJENTRY")).Visible = False
                    ShowPopupMenu(Toolbar2.Left + 2 * Toolbar2.Items.Item(0).Width, Toolbar2.Top + Toolbar2.Height + 24, Me, mnuViewBsPl, False)
                Else
                    mnuBsPlViewArray.Item(menu_index(mnuBsPlViewArray, "ADJENTRY")).Visible = True
                    mnuTbViewArray.Item(menu_index(mnuTbViewArray, "ADJENTRY")).Visible = True
                    'Show POPUPMenu Function  Left Measure   "Distance of the left side of the form to the left side of the screen."
                    '                         Top  Measure   "Distance of the top of the form to the top of the screen."
                    If IdentifySheet = 0 Then
                        ShowPopupMenu(Toolbar2.Left + 2 * Toolbar2.Items.Item(0).Width, Toolbar2.Top + Toolbar2.Height + 24, Me, mnuview, False)
                    ElseIf IdentifySheet = 1 Or IdentifySheet = 2 Then
                        ShowPopupMenu(Toolbar2.Left + 2 * Toolbar2.Items.Item(0).Width, Toolbar2.Top + Toolbar2.Height + 24, Me, mnuViewBsPl, False)
                    End If
                End If

                If ShowSubWindow = 1 Then
                    ' The flag is cleared before the sub window opens, so a later View click does
                    ' not open it again.
                    ShowSubWindow = 0
                    mnuSignDet_Click_event()
                ElseIf ShowSubWindow = 2 Then
                    ShowSubWindow = 0
                    ShowFixedAssetSubWindow()
                End If
            ' Button index 3 has no case, so clicking it only checks and unchecks the button.
            Case 4
                Show_help(Me, "", "", "", GetGlobalConstantValue("Tb_help", ""))

        End Select

        ' A menu action chosen from the popup can close this form, so the form and toolbar are
        ' checked before the button is unchecked again.
        If IsFormLoaded("frmtb", "") Then
            If Toolbar2.IsDisposed Then Exit Sub
            CType(Toolbar2.Items.Item(Button.Owner.Items.IndexOf(Button)), System.Windows.Forms.ToolStripButton).Checked = False
        End If

        Exit Sub

Toolbarerr:
        ' Errors are logged with the procedure name after ten spaces and are not raised again, so
        ' the caller sees no failure.
        MsgLog(Err.Description & VB.Space(10) & "Toolbar2_ButtonClick", False, True)
    End Sub
    Private Sub frmTB_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim KeyCode As Integer = eventArgs.KeyCode
        ' The modifier bits of KeyData sit above the low 16 bits, so this gives Shift = 1, Ctrl =
        ' 2 and Alt = 4. For example, Ctrl+Shift+S is &H30053, and &H30053 \ &H10000 = 3.
        Dim Shift As Integer = eventArgs.KeyData \ &H10000


        On Error GoTo FormkeydownErr

        FormKeyDownEvent(KeyCode, Shift)

        ' The key is marked handled only when KeyCode comes back as 0 from FormKeyDownEvent.
        If KeyCode = 0 Then
            eventArgs.Handled = True
        End If

        Exit Sub

FormkeydownErr:
        MsgLog(Err.Description & VB.Space(10) & "Form_KeyDown", False, True)

    End Sub
    Private Sub mnuexit_Click()
        On Error GoTo ErrHandler

        ' An open adjustment entry is closed first. If that close returns False, the exit is
        ' abandoned and the form stays open.
        If fraAdjEntry.Visible Then
            If Not cmdadjclose_Click_Event(True) Then Exit Sub
        Else
            If IdentifySheet = 0 Then
                ' AvoidfrmActivated is 1 only while Select runs and is reset to 0 before Close.
                AvoidfrmActivated = 1
                If Not IsHandleCreated Then Me.Select()
                AvoidfrmActivated = 0
                Close()
            ElseIf IdentifySheet = 1 Or IdentifySheet = 2 Then
                mnuExitBsPl_Click()
            End If
        End If

        Exit Sub

ErrHandler:
        MsgLog(Err.Description & VB.Space(10) & "mnuexit_Click", False, True)
    End Sub
    ''' <summary>
    ''' ShowprintView is passed by reference to whichever export runs, so that handler can change
    ''' the caller's value.
    ''' </summary>
    Private Sub mnuexporttoexcel_Click(Optional ByRef ShowprintView As Boolean = False)

        On Error GoTo ErrHandler

        ' An open adjustment entry takes priority over the sheet for export, in the same order as
        ' for exit.
        If fraAdjEntry.Visible Then
            cmdAdjExporttoxl_Click(ShowprintView)
        Else
            If IdentifySheet = 0 Then
                ExportTrialBalGridToExcel(MSFgTrialBal, ShowprintView)
            ElseIf IdentifySheet = 1 Or IdentifySheet = 2 Then
                mnuExptoExlBsPl_Click(ShowprintView)
            End If
        End If

        Exit Sub

ErrHandler:
        MsgLog(Err.Description & VB.Space(10) & "mnuexporttoexcel_Click", False, True)
    End Sub
    Private Sub mnusave_Click()
        On Error GoTo ErrHandler

        SaveTrialBal(1)

        Exit Sub

ErrHandler:
        MsgLog(Err.Description & VB.Space(10) & "mnusave_Click", False, True)
    End Sub
End Class
