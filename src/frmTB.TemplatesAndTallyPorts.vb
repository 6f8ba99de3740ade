' Handles several trial-balance screen actions on frmTB: deciding whether a right-click menu
' action on a balance-sheet or P&L grid row is allowed, opening a template file, and managing the
' port list and company grid for the import panel. With BeforeClick True,
' CheckMouseRightConditionBSpL sets menu check marks. With BeforeClick False and the chosen item's
' tag in strtag, it decides whether that action may go ahead. It links a grid row to the trial
' balance grid MSFgTrialBal through FindIndexInTB and reads that row's columns 4, 11, 18 and 21.
' CmdRefresh_Click reads a stored comma-separated port list, hands it to the refresh or repair
' routine, then writes it back through SaveUsedPorts. Every routine traps errors and logs them
' through msglog with its own name appended.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class frmTB
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True unless the row has no trial balance match or the requested action is refused,
    ''' and refusals show a message first. The group level of the matched row is the count of dots
    ''' in its column 11: "2.1" is level 1 and "2.1.3" is level 2. Column 18 must be "Y" for any
    ''' level rule to apply. Column 21 holds pipe-terminated flags, such as the three tag constants
    ''' below, tested with InStr.
    ''' </summary>
    Private Function CheckMouseRightConditionBSpL(ByRef MsfgBSPL As AxwingridCAERPV1.Axwingrid, ByRef indexCol As Integer, ByRef ArgCol As Integer, ByRef DescCol As Integer, Optional ByRef strtag As String = "", Optional ByRef BeforeClick As Boolean = False, Optional ByRef Cur_SchCol As Integer = -1) As Boolean
        On Error GoTo ErrHandler
        Dim str As String
        Dim tbindex As Integer
        Dim tbdesc As String
        Const GrpBehaveLikeSubLedTag As String = "#GRPBEHAVELIKESUBLEDGER$YES|"
        Const CustSchTag As String = "#CUSTSCH$YES|"
        Const SchCustNoPrintTag As String = "#SCHCUSTNOPRINT$YES|"
        Dim GrpBehaveLikeSubLed As Boolean
        CheckMouseRightConditionBSpL = True
        Dim RwIdx As Integer = -1

        ' The reset runs only while the schedule frame frasch is hidden. Every check mark is
        ' cleared and the items are shown again, so the marks set below reflect only the current
        ' row.
        If BeforeClick And Not frasch.Visible Then
            mnuEditBsPlArray(menu_index(mnuEditBsPlArray, "DONOTPRINTTHISGROUP")).Checked = False
            mnuEditBsPlArray(menu_index(mnuEditBsPlArray, "SHOWDETAILSINSCHEDULE")).Checked = False
            mnuEditBsPlArray(menu_index(mnuEditBsPlArray, "SHOWDETAILSINSCHEDULE")).Visible = True
            mnuEditBsPlArray(menu_index(mnuEditBsPlArray, "DONOTPRINTTHISGROUP")).Visible = True
            _mnuEditBsPlArray_2.Visible = True
            mnuEditBsPlArray(menu_index(mnuEditBsPlArray, GRPBEHAVELIKESUBLEDGER)).Checked = False
            mnuEditBsPlArray(menu_index(mnuEditBsPlArray, GRPBEHAVELIKESUBLEDGER)).Visible = True
        Else
            ' Otherwise these three tags need no row check and return True at once.
            If strtag = "ADJENTRY" Or strtag = "SIGNDET" Or strtag = "CUSTOMISE" Then
                Exit Function
            End If
        End If

        ' A blank index cell leaves RwIdx at -1, which takes the not-found branch.
        If Trim(MsfgBSPL.get_TextMatrix(MsfgBSPL.Row, indexCol)) <> "" Then
            RwIdx = Me.FindIndexInTB(MSFgTrialBal, Trim(MsfgBSPL.get_TextMatrix(MsfgBSPL.Row, indexCol)), Trim(MsfgBSPL.get_TextMatrix(MsfgBSPL.Row, ArgCol)))
        End If

        If RwIdx <> -1 Then
            ' Level-1 groups flagged "Y" can act like a sub-ledger, and their schedule menu items
            ' are checked from the flags in column 21.
            If MSFgTrialBal.get_TextMatrix(RwIdx, 18) = "Y" And Len(MSFgTrialBal.get_TextMatrix(RwIdx, 11)) - Len(Replace(MSFgTrialBal.get_TextMatrix(RwIdx, 11), ".", "")) = 1 Then
                ' With neither custom-schedule flag, the schedule item is checked only when the
                ' caller gave Cur_SchCol and the row has text in that column.
                If InStr(1, MSFgTrialBal.get_TextMatrix(RwIdx, 21), CustSchTag) = 0 And InStr(1, MSFgTrialBal.get_TextMatrix(RwIdx, 21), SchCustNoPrintTag) = 0 Then
                    If BeforeClick Then
                        If Cur_SchCol <> -1 Then
                            If MsfgBSPL.get_TextMatrix(MsfgBSPL.Row, Cur_SchCol) <> "" Then
                                mnuEditBsPlArray(menu_index(mnuEditBsPlArray, "SHOWDETAILSINSCHEDULE")).Checked = True
                            End If
                        End If
                    End If
                Else
                    ' With no custom-schedule flag but the no-print flag set, both the schedule
                    ' and do-not-print items are checked.
                    If InStr(1, MSFgTrialBal.get_TextMatrix(RwIdx, 21), CustSchTag) = 0 Then
                        If BeforeClick Then
                            mnuEditBsPlArray(menu_index(mnuEditBsPlArray, "SHOWDETAILSINSCHEDULE")).Checked = True
                            mnuEditBsPlArray(menu_index(mnuEditBsPlArray, "DONOTPRINTTHISGROUP")).Checked = True
                        End If
                    Else
                        ' A custom schedule without the no-print flag checks only the schedule
                        ' item; with both flags nothing is checked here.
                        If InStr(1, MSFgTrialBal.get_TextMatrix(RwIdx, 21), SchCustNoPrintTag) = 0 Then
                            If BeforeClick Then
                                mnuEditBsPlArray(menu_index(mnuEditBsPlArray, "SHOWDETAILSINSCHEDULE")).Checked = True
                            End If
                        End If
                    End If
                End If

                ' This check runs even when BeforeClick is False.
                If InStr(1, MSFgTrialBal.get_TextMatrix(RwIdx, 21), GrpBehaveLikeSubLedTag) > 0 Then
                    mnuEditBsPlArray(menu_index(mnuEditBsPlArray, GRPBEHAVELIKESUBLEDGER)).Checked = True
                End If
                ' Any level-1 "Y" group permits the group actions tested at the end.
                GrpBehaveLikeSubLed = True

            Else
                If BeforeClick Then
                    If Cur_SchCol <> -1 Then
                        If MsfgBSPL.get_TextMatrix(MsfgBSPL.Row, Cur_SchCol) <> "" Then
                            mnuEditBsPlArray(menu_index(mnuEditBsPlArray, "SHOWDETAILSINSCHEDULE")).Checked = True
                        End If
                    End If
                End If
                GrpBehaveLikeSubLed = False
            End If

            ' For level-2 groups flagged "Y", the flags are mirrored onto the menu before the
            ' click.
            If MSFgTrialBal.get_TextMatrix(RwIdx, 18) = "Y" And Len(MSFgTrialBal.get_TextMatrix(RwIdx, 11)) - Len(Replace(MSFgTrialBal.get_TextMatrix(RwIdx, 11), ".", "")) = 2 Then
                If BeforeClick Then
                    If InStr(1, MSFgTrialBal.get_TextMatrix(RwIdx, 21), SchCustNoPrintTag) > 0 Then
                        mnuEditBsPlArray(menu_index(mnuEditBsPlArray, "DONOTPRINTTHISGROUP")).Checked = True
                    End If
                    If InStr(1, MSFgTrialBal.get_TextMatrix(RwIdx, 21), GrpBehaveLikeSubLedTag) > 0 Then
                        mnuEditBsPlArray(menu_index(mnuEditBsPlArray, GRPBEHAVELIKESUBLEDGER)).Checked = True
                    End If
                Else
                    ' The flag is always False here, because a two-dot row took the non-level-1
                    ' branch above, so either tag sets it. And still binds tighter than Or in this
                    ' expression.
                    If GrpBehaveLikeSubLed = False And strtag = "DONOTPRINTTHISGROUP" Or strtag = GRPBEHAVELIKESUBLEDGER Then
                        GrpBehaveLikeSubLed = True

                    End If
                End If
            End If

            ' Vertical layout with ay_First_part at 2021 or more also allows level-3 groups. This
            ' applies only to the two descriptions compared in upper case against
            ' OtherPayableDescInBS and DuesOfMicroAndSmallDescInBS.
            If IsTBvertical() Then
                If (ay_First_part >= 2021) Then
                    If MSFgTrialBal.get_TextMatrix(RwIdx, 18) = "Y" And Len(MSFgTrialBal.get_TextMatrix(RwIdx, 11)) - Len(Replace(MSFgTrialBal.get_TextMatrix(RwIdx, 11), ".", "")) = 3 And (UCase(Trim(MsfgBSPL.get_TextMatrix(MsfgBSPL.Row, DescCol))) = OtherPayableDescInBS Or UCase(Trim(MsfgBSPL.get_TextMatrix(MsfgBSPL.Row, DescCol))) = DuesOfMicroAndSmallDescInBS) Then

                        If BeforeClick Then
                            If InStr(1, MSFgTrialBal.get_TextMatrix(RwIdx, 21), SchCustNoPrintTag) > 0 Then
                                mnuEditBsPlArray(menu_index(mnuEditBsPlArray, "DONOTPRINTTHISGROUP")).Checked = True
                            End If
                            If InStr(1, MSFgTrialBal.get_TextMatrix(RwIdx, 21), GrpBehaveLikeSubLedTag) > 0 Then
                                mnuEditBsPlArray(menu_index(mnuEditBsPlArray, GRPBEHAVELIKESUBLEDGER)).Checked = True
                            End If
                        Else
                            ' As at level 2, the flag is False on entry here, so either tag sets
                            ' it.
                            If GrpBehaveLikeSubLed = False And strtag = "DONOTPRINTTHISGROUP" Or strtag = GRPBEHAVELIKESUBLEDGER Then
                                GrpBehaveLikeSubLed = True
                            End If
                        End If
                    End If
                End If
            End If
        Else
            ' With no matching trial balance row, NARRATIONS shows message 399 here. The three
            ' group actions are then refused with a message at the final check.
            If strtag = "NARRATIONS" Then
                MsgWelrezo("399", "", "", "")
            End If
            CheckMouseRightConditionBSpL = False
            GrpBehaveLikeSubLed = False
        End If
        If RwIdx <> -1 Then
            tbdesc = UCase(Trim(MSFgTrialBal.get_TextMatrix(RwIdx, 4)))
            If BeforeClick = False Then
                If GrpBehaveLikeSubLed = True Then
                    If strtag = GRPBEHAVELIKESUBLEDGER Then
                        ' Reserves and surplus, capital and P&L appropriation groups may not be
                        ' made sub-ledger-like. Clearing the flag sends them to the refusal below.
                        If tbdesc = UCase(sReservesAndSurplusAcResName) Or tbdesc = UCase(sCaptAcResName) Then
                            GoTo not_possible
                        ElseIf tbdesc = UCase("P&L appropriation") Then
                            GoTo not_possible
                        End If
                    End If
                End If
            End If
            GoTo possible

not_possible:
            GrpBehaveLikeSubLed = False
possible:
        End If
        ' Any group action still not permitted is refused. Message 401 shows when the trial
        ' balance row has "N" in column 18, otherwise 399.
        If GrpBehaveLikeSubLed = False And (strtag = "SHOWDETAILSINSCHEDULE" Or strtag = "DONOTPRINTTHISGROUP" Or strtag = GRPBEHAVELIKESUBLEDGER) Then
            tbindex = FindIndexInTB(MSFgTrialBal, MsfgBSPL.get_TextMatrix(MsfgBSPL.Row, indexCol), MsfgBSPL.get_TextMatrix(MsfgBSPL.Row, ArgCol))
            If tbindex <> -1 Then
                If UCase(Trim(MSFgTrialBal.get_TextMatrix(tbindex, 18))) = "N" Then
                    MsgWelrezo("401", "", "", "")
                Else
                    MsgWelrezo("399", "", "", "")
                End If
            Else
                MsgWelrezo("399", "", "", "")
            End If
            CheckMouseRightConditionBSpL = False
        End If
        Exit Function
' Errors are only logged, and the return value keeps whatever was set before the error, True if
' nothing changed it.
ErrHandler:
        str = Err.Description & Space(10) & "CheckMouseRightConditionBSpL"
        msglog(str, False, True)
    End Function
    ''' <summary>
    ''' TallyTB picks which of the two import menu items is visible and sets the matching tooltip on
    ''' the TALLYRE button.
    ''' </summary>
    Private Sub SetTallyManualTBCaption()
        On Error GoTo ErrHandler
        If TallyTB Then
            mnuFileArray(menu_index(mnuFileArray, "TALLYIMPORT")).Visible = True
            mnuFileArray(menu_index(mnuFileArray, "TALLYIMPORTMANUALTB")).Visible = False
            Toolbar1.Items.Item(toolbar_index(Toolbar1, "TALLYRE")).ToolTipText = "re-Import [Ctrl+R]"
        Else
            mnuFileArray(menu_index(mnuFileArray, "TALLYIMPORT")).Visible = False
            mnuFileArray(menu_index(mnuFileArray, "TALLYIMPORTMANUALTB")).Visible = True
            Toolbar1.Items.Item(toolbar_index(Toolbar1, "TALLYRE")).ToolTipText = "Import from Tally [Ctrl+R]"
        End If
        Exit Sub
ErrHandler:
        Dim st As String
        st = Err.Description & Space(10) & "SetTallyManualTBCaption"
        msglog(st, False, True)
    End Sub
    ''' <summary>
    ''' Index 0 asks for confirmation, then loads the default template file under curdir1; Index 1
    ''' lets the user pick a .tbt file.
    ''' </summary>
    Private Sub mnuOpenTemplete_Click(ByRef Index As Integer)
        On Error GoTo ErrHandler

        Dim choice As Integer
        Dim msgstr1, MsgStr2, MsgStr3, MsgStr4 As String
        MsgStr2 = ""
        MsgStr3 = ""
        MsgStr4 = ""
        If Index = 0 Then
            msgstr1 = "389"
            MsgStr2 = ""
            MsgStr3 = ""
            MsgStr4 = ""
            choice = MsgWelrezo(CStr(msgstr1), MsgStr2, MsgStr3, MsgStr4)
            If choice = MsgBoxResult.Yes Then
                LoadTrailBalTemplate(curdir1 & "\trialBal\Defaulttbt.txt", True, False, False, True)
            End If
        ElseIf Index = 1 Then
            OpenTemplate()
        End If
        Exit Sub
ErrHandler:
        Dim Stemp As String
        Stemp = Err.Description & Space(10) & "mnuOpenTemplete_Click"
        msglog(Stemp, False, True)
        Exit Sub
    End Sub
    Private Sub OpenTemplate()

        On Error GoTo ErrHandler
        Dim d As Scripting.FileSystemObject
        d = New Scripting.FileSystemObject
        Dim choice As DialogResult
        Dim msgstr1, MsgStr2, MsgStr3, MsgStr4 As String
        ' The Template folder is created if absent, while the dialog below starts in TB Templates
        ' under the name from frmmain.txtname(2).
        If Not d.FolderExists(data_folder_path & "\Template") Then
            Call check_folder_create_if_not(data_folder_path & "\Template", True, "Nothing")
        End If

        CommonDialog1Open.FileName = ""
        CommonDialog1Open.Filter = "Template (*.tbt)|*.tbt"
        CommonDialog1Open.InitialDirectory = data_folder_path & "\TB Templates\" & frmmain.txtname(2).Text
        CommonDialog1Open.Title = "Open"
        CommonDialog1Open.ShowReadOnly = False
        CommonDialog1Open.CheckFileExists = True
        CommonDialog1Open.CheckPathExists = True
        CommonDialog1Open.RestoreDirectory = False

        CommonDialog1Open.FileName = "*.tbt"
        ' An error raised by ShowDialog jumps to AfterDialog instead of the logger, leaving choice
        ' at its default, which is not Cancel.
        On Error GoTo AfterDialog
        choice = CommonDialog1Open.ShowDialog
AfterDialog:
        If choice = System.Windows.Forms.DialogResult.Cancel Then Exit Sub
        On Error GoTo ErrHandler

        ' The text after the last dot is compared case-insensitively, so "Plant.TBT" loads;
        ' anything else shows message 388.
        If LCase(Mid(CommonDialog1Open.FileName, InStrRev(CommonDialog1Open.FileName, ".") + 1)) = "tbt" Then
            LoadTrailBalTemplate(CommonDialog1Open.FileName, False, False, False, True)
        Else
            msgstr1 = "388"
            MsgStr2 = ""
            MsgStr3 = ""
            MsgStr4 = ""
            MsgWelrezo(CStr(msgstr1), MsgStr2, MsgStr3, MsgStr4)
        End If
        d = Nothing
        Exit Sub
ErrHandler:
        Dim Stemp As String
        Stemp = Err.Description & Space(10) & "OpenTemplate"
        msglog(Stemp, False, True)
        Exit Sub
    End Sub
    Private Sub CmdRefresh_Click()
        On Error GoTo ErrHandler
        Dim Stemp As String
        Dim UsedSerialPorts As String
        ' Comma-separated ports already used, read from stored settings. The list is passed by
        ' reference to the refresh and repair routines and saved again at the end.
        UsedSerialPorts = Getsetting_Value("TelvaNix", "PCWiseSetting", "TLYUSEDPORTS", "", "")
        ' A visible, non-empty path box replaces the refresh with a click on user button 4.
        If txtTlyPath.Visible = True And Trim(txtTlyPath.Text) <> "" Then
            PicUserBtns_Click(PicUserBtns(4), New System.EventArgs())
        Else
            Call CmdRefresh_Click_Event(Me, msfgTally, msfgCompany, pb1, UsedSerialPorts, False)
            If Trim(txtTlyPath.Text) <> "" Then
                chkBrowse.CheckState = System.Windows.Forms.CheckState.Checked
            End If
            ' Rows = 1 means only the header row is present, so no company was listed. The count
            ' is read again before falling back to repair.
            If msfgCompany.Rows = 1 And Trim(txtTlyPath.Text) <> "" Then
                PicUserBtns_Click(PicUserBtns(4), New System.EventArgs())
            End If
            If msfgCompany.Rows = 1 Then
                Call cmdRepair_Click_Event(Me, msfgTally, pb1, UsedSerialPorts)

            End If

        End If
        Call SaveUsedPorts(UsedSerialPorts)
        ' Focus moves to the top-left cell only when the grid and the import frame are both
        ' showing.
        If msfgCompany.Visible = True And FraTlyImport.Visible = True Then
            msfgCompany.Row = 0 : msfgCompany.Col = 0
            msfgCompany.Focus()
        End If
        Exit Sub
ErrHandler:
        Stemp = Err.Description & Space(10) & "CmdRefresh_Click_frmTB"
        msglog(Stemp, False, True)
    End Sub
    ''' <summary>
    ''' Appends each port in column 3 of msfgTally that is not yet in the list or in strporst, so
    ''' grid duplicates are added once. Wrapping the search in commas makes matches whole-entry.
    ''' With UsedPorts "9000,9001,", a row value 9001 finds ",9001," and is skipped. A value of 9002
    ''' is added, and "9000,9001,9002," is saved.
    ''' </summary>
    Private Sub SaveUsedPorts(ByRef UsedPorts As String)
        On Error GoTo ErrHandler
        Dim strporst As String
        Dim i As Integer
        Dim Stemp As String
        strporst = ""
        For i = 0 To msfgTally.Rows - 1
            If InStr(1, "," & UsedPorts & "," & strporst, "," & Trim(msfgTally.get_TextMatrix(i, 3)) & ",") = 0 Then
                strporst = strporst & Trim(msfgTally.get_TextMatrix(i, 3)) & ","
            End If
        Next i
        Call SaveSetting("TelvaNix", "PCWiseSetting", "TLYUSEDPORTS", UsedPorts & strporst)
        Exit Sub
ErrHandler:
        Stemp = Err.Description & Space(10) & "SaveUsedPorts"
        msglog(Stemp, False, True)
    End Sub
    Private Sub LoadTlyLinkGrid()
        On Error GoTo ErrHandler
        Dim Stemp As String
        ' Six columns with only the header row. The -1 width call comes before the per-column
        ' widths, which override it.
        With msfgCompany
            .Cols = 6
            .Rows = 1
            .Clear()
            .set_ColWidth(-1, 0)
            .set_TextMatrix(0, 0, "Company Name")
            ' Widths are fractions of the control width converted to twips. For example, 900
            ' pixels at 15 twips per pixel gives 13500 twips, so the name column gets 4500.
            .set_ColWidth(0, CInt(VB6.PixelsToTwipsX(msfgCompany.Width) / 3))
            .set_TextMatrix(0, 1, "PC Name")
            .set_ColWidth(1, CInt(VB6.PixelsToTwipsX(msfgCompany.Width) / 5))
            .set_TextMatrix(0, 2, "Tally Program Path")
            .set_ColWidth(2, CInt(VB6.PixelsToTwipsX(msfgCompany.Width) / 2))
            .set_TextMatrix(0, 3, "Port")
            ' The port column has zero width, so its values stay in the grid for
            ' SaveUsedPorts-style reads without showing.
            .set_ColWidth(3, 0)
            ' Selecting row 0 across columns 0 to 5 with the repeat fill style makes CellFontBold
            ' apply to the whole header row.
            .Row = 0 : .RowSel = 0
            .Col = 0 : .ColSel = 5
            .FillStyle = wingridCAERPV1.FlexFillStyleConstants.flexFillRepeat
            .CellFontBold = True
        End With
        Exit Sub
ErrHandler:
        Stemp = Err.Description & Space(10) & "LoadTlyLinkGrid_frmTB"
        msglog(Stemp, False, True)
    End Sub
End Class
