' Routes keyboard shortcuts from the form and its grids into the existing toolbar and menu
' handlers, hides tooltip labels as the mouse moves, and holds a few helpers that read or rewrite
' the trial balance grid. FormKeyDownEvent turns a key code and modifier value into either a fixed
' Toolbar2 position or a caption that toolbar_index looks up in Toolbar1 or Toolbar3, then calls
' that toolbar's ButtonClick handler. It sets KeyCode to 0 to mark a key as handled. The grid
' KeyUp and KeyDown handlers pass the event's keyCode and shift ByRef, so a zeroed value is copied
' back into the event arguments. Shift follows the VB6 modifier mask, where 1 is Shift, 2 is Ctrl
' and 4 is Alt, so 3 means Ctrl+Shift.
Partial Friend Class frmTB
    Inherits System.Windows.Forms.Form

#Region "Variables "

#End Region

#Region "Keyboard Events"

    ''' <summary>
    ''' The branches are tested in order and only the first match runs. The F5 test accepts Ctrl
    ''' too, so Ctrl+F5 is taken there and never reaches the Ctrl branch. Escape, Enter and F1 are
    ''' matched with any modifier.
    ''' </summary>
    Public Sub FormKeyDownEvent(ByRef KeyCode As Integer, ByRef Shift As Integer)
        '======================================================================================================
        '   Module          :   frmTB
        '   DESCRIPTION     :   This procedure works on Keydown event of form which captures all key combinations
        '======================================================================================================
        On Error GoTo ErrHandler
        ' Holds the caption passed to toolbar_index. It is cleared after each lookup, so the
        ' Toolbar1 pass cannot leak a caption into the Toolbar3 pass.
        Dim curtoolbarCaption As String

        Dim index As Integer

        'REPEAT Command
        If KeyCode = System.Windows.Forms.Keys.Tab And (Shift = 2 Or Shift = 3) Then
            ' Ctrl+Tab and Ctrl+Shift+Tab are swallowed by zeroing both values. FormKeyUpEvent
            ' does the same on release.
            KeyCode = 0
            Shift = 0
        ElseIf Shift = 4 And (KeyCode = System.Windows.Forms.Keys.D Or KeyCode = System.Windows.Forms.Keys.N Or KeyCode = System.Windows.Forms.Keys.I Or KeyCode = System.Windows.Forms.Keys.S) Then
            index = -1
            Select Case KeyCode
                Case System.Windows.Forms.Keys.D   'Delete
                    index = 0
                Case System.Windows.Forms.Keys.N   'New/ Insert
                    index = 1
                Case System.Windows.Forms.Keys.I   'Insert Remark
                    index = 2
                Case System.Windows.Forms.Keys.S   'Save
                    index = 4
            End Select
            If index <> -1 Then
                Toolbar2_ButtonClick(Toolbar2.Items(index), New System.EventArgs())
            End If

        ElseIf KeyCode = System.Windows.Forms.Keys.F5 And (Shift = 0 Or Shift = 2) Then

            ' Nothing happens while the Tally import frame is shown. Otherwise, if an adjustment
            ' entry list or textbox is showing, focus returns to the grid and DoEvents lets the
            ' focus events run before PicBack_Click.
            KeyCode = 0
            If FraTlyImport.Visible = False Then
                If fraAdjEntry.Visible = True Then
                    If lstAdjentry.Visible = True Or txtAdjentry.Visible = True Then
                        setFocusToGrid_basedOnFlag(IdentifySheet)
                        System.Windows.Forms.Application.DoEvents()
                    End If
                End If

                PicBack_Click(PicBack, New System.EventArgs())
            End If
        ElseIf Shift = 2 Then
            ' Ctrl keys go through two lookups. The first looks in Toolbar1. The second looks in
            ' Toolbar3 and uses whatever KeyCode is left. Each key handled in the first pass
            ' zeroes KeyCode, so the second pass then matches nothing.
            index = -1
            curtoolbarCaption = ""
            Select Case KeyCode
                Case System.Windows.Forms.Keys.S   'Save
                    curtoolbarCaption = "SAVE"
                Case System.Windows.Forms.Keys.P   'print preview
                    curtoolbarCaption = "PRINTPREV"
                Case System.Windows.Forms.Keys.E   'Export
                    curtoolbarCaption = "EXPORTEXCEL"
                Case System.Windows.Forms.Keys.T 'tally return
                    ' Ctrl+T means the Tally return only on sheet 0. For example, with
                    ' IdentifySheet = 1 the caption stays empty and index stays -1, so T falls
                    ' through to the second pass and opens the "IT" button of Toolbar3.
                    If IdentifySheet = 0 Then curtoolbarCaption = "TALLYRE"
                Case System.Windows.Forms.Keys.K
                    curtoolbarCaption = "EXPORTITR"
                Case System.Windows.Forms.Keys.F
                    ' The find dialog opens only on sheet 0 with the adjustment frame hidden, but
                    ' the key is consumed in every case.
                    If IdentifySheet = 0 And fraAdjEntry.Visible = False Then mnufind_Click()
                    KeyCode = 0
                    Shift = 0
                Case System.Windows.Forms.Keys.A 'adj entry
                    KeyCode = 0
                    Shift = 0
                    If Not fraAdjEntry.Visible Then
                        ' On sheet 0, while txtinput is showing, focus goes back to the grid and
                        ' DoEvents runs before the adjustment entry is opened.
                        If IdentifySheet = 0 And (txtinput.Visible) Then
                            setFocusToGrid_basedOnFlag(IdentifySheet)
                            System.Windows.Forms.Application.DoEvents()
                        End If

                        mnuAdjtEntry_Click()
                    End If
                Case System.Windows.Forms.Keys.D2 'signing details
                    If Not frasch.Visible Then
                        mnuSignDet_Click_event()
                    End If
            End Select
            ' If toolbar_index yields -1, KeyCode stays unchanged and the second pass below can
            ' still act on the same key.
            If curtoolbarCaption <> "" Then
                index = toolbar_index(Toolbar1, curtoolbarCaption)
            End If
            curtoolbarCaption = ""
            If index <> -1 Then
                KeyCode = 0
                Toolbar1_ButtonClick(Toolbar1.Items(index), New System.EventArgs())
                'used for Toolbar1 right click options
                If entry_REPEAT = True Then
                    Exit Sub
                End If
            End If

            ' The sheet-switch keys B, L and W (or keypad Divide) are ignored when that sheet is
            ' already current, unless the adjustment frame is visible. For example, Ctrl+B on
            ' sheet 0 with the frame hidden leaves the caption empty. I, D and T always map, but T
            ' only arrives here when the Tally return did not consume it.
            index = -1
            Select Case KeyCode
                Case System.Windows.Forms.Keys.B
                    If IdentifySheet <> 0 Or fraAdjEntry.Visible = True Then curtoolbarCaption = "TB"

                Case System.Windows.Forms.Keys.L
                    If IdentifySheet <> 1 Or fraAdjEntry.Visible = True Then curtoolbarCaption = "PL"
                Case Keys.W, Keys.Divide
                    If IdentifySheet <> 2 Or fraAdjEntry.Visible = True Then

                        curtoolbarCaption = "BS"
                    End If

                Case System.Windows.Forms.Keys.I
                    curtoolbarCaption = "ITR"
                Case System.Windows.Forms.Keys.D
                    curtoolbarCaption = "3CD"
                Case System.Windows.Forms.Keys.T
                    curtoolbarCaption = "IT"

            End Select
            If curtoolbarCaption <> "" Then
                index = toolbar_index(Toolbar3, curtoolbarCaption)
            End If
            curtoolbarCaption = ""
            If index <> -1 Then
                KeyCode = 0
                ' This is the same focus handoff as the F5 path. It happens before switching
                ' sheets so that the adjustment editors release focus first.
                If fraAdjEntry.Visible = True Then
                    If lstAdjentry.Visible = True Or txtAdjentry.Visible = True Then

                        setFocusToGrid_basedOnFlag(IdentifySheet)

                        System.Windows.Forms.Application.DoEvents()
                    End If
                End If
                Toolbar3_ButtonClick(Toolbar3.Items(index), New System.EventArgs())
            End If
        ElseIf KeyCode = System.Windows.Forms.Keys.Escape Then
            ' Escape hides the tooltips, then closes only the first visible of the Tally import
            ' frame, the delete frame (user button 6) or the debit/credit grid.
            If lbltooltip.Visible = True Then
                pictooltip.Visible = False
                lbltooltip.Visible = False
            End If
            lblgtooltip.Visible = False
            If FraTlyImport.Visible = True Then

                cmdclose_Click()
                KeyCode = 0
            ElseIf (fraDelTB.Visible = True) Then

                PicUserBtns_Click(PicUserBtns(6), New System.EventArgs())

            ElseIf MsfgCrDr.Visible = True Then

                MsfgCrDr.Visible = False
            End If
        ElseIf KeyCode = System.Windows.Forms.Keys.Enter Then

            ' Enter confirms the delete frame through user button 7, or else the repair frame
            ' through user button 5.
            If fraDelTB.Visible = True Then

                PicUserBtns_Click(PicUserBtns(7), New System.EventArgs())
            ElseIf FraRepair.Visible = True Then
                PicUserBtns_Click(PicUserBtns(5), New System.EventArgs())
            End If

        ElseIf KeyCode = System.Windows.Forms.Keys.F1 Then

            Show_TB_BS_PL_Help()

        End If
        ' A handler called above may have closed the form. Zeroing KeyCode then stops the caller
        ' from acting further on the key.
        If Me.IsDisposed Then KeyCode = 0
        Exit Sub
ErrHandler:
        ' With On Error GoTo, any failure skips the remaining steps. The error is only logged with
        ' the procedure name, and KeyCode keeps whatever value it had when the failure happened.
        msglog(Err.Description & Space(10) & "FormKeyDownEvent", False, True)
    End Sub

    ''' <summary>
    ''' Only the Ctrl+Tab and Ctrl+Shift+Tab suppression is mirrored on key release. Every other key
    ''' passes through unchanged.
    ''' </summary>
    Public Sub FormKeyUpEvent(ByRef KeyCode As Integer, ByRef Shift As Integer)
        '======================================================================================================
        '   Module          :   frmTB
        '   DESCRIPTION     :   This procedure works on Keyup event of form which captures all key combinations
        '======================================================================================================
        On Error GoTo ErrHandler
        'REPEAT Command
        If KeyCode = System.Windows.Forms.Keys.Tab And (Shift = 2 Or Shift = 3) Then
            KeyCode = 0
            Shift = 0
        End If
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "FormKeyUpEvent", False, True)
    End Sub

    ''' <summary>
    ''' e.keyCode and e.shift are properties passed ByRef. VB copies them in, and copies the
    ''' possibly zeroed values back after FormKeyUpEvent returns.
    ''' </summary>
    Private Sub MsfgSch_KeyUpEvent(ByVal sender As Object, ByVal e As AxwingridCAERPV1.__wingrid_KeyUpEvent) Handles MsfgSch.KeyUpEvent
        On Error GoTo ErrHandler
        FormKeyUpEvent(e.keyCode, e.shift)
        If (e.keyCode = 0) Then Exit Sub
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "MSFgSch_KeyUpEvent", False, True)
    End Sub

    Private Sub MsfgPL_KeyUpEvent(ByVal sender As Object, ByVal e As AxwingridCAERPV1.__wingrid_KeyUpEvent) Handles MsfgPL.KeyUpEvent
        On Error GoTo ErrHandler
        FormKeyUpEvent(e.keyCode, e.shift)
        If (e.keyCode = 0) Then Exit Sub
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "MSFgPL_KeyUpEvent", False, True)
    End Sub

    Private Sub MsfgLedgers_KeyUpEvent(ByVal sender As Object, ByVal e As AxwingridCAERPV1.__wingrid_KeyUpEvent) Handles MsfgLedgers.KeyUpEvent
        On Error GoTo ErrHandler
        FormKeyUpEvent(e.keyCode, e.shift)
        If (e.keyCode = 0) Then Exit Sub
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "MSFgledgers_KeyUpEvent", False, True)
    End Sub

    Private Sub MsfgClosingEntry_KeyUpEvent(ByVal sender As Object, ByVal e As AxwingridCAERPV1.__wingrid_KeyUpEvent) Handles MsfgClosingEntry.KeyUpEvent
        On Error GoTo ErrHandler
        FormKeyUpEvent(e.keyCode, e.shift)
        If (e.keyCode = 0) Then Exit Sub
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "MsfgClosingEntry_KeyUpEvent", False, True)
    End Sub

    ''' <summary>
    ''' msfgCompany is the only grid here that forwards KeyDown, so the shortcuts in
    ''' FormKeyDownEvent reach the form from this grid.
    ''' </summary>
    Private Sub msfgCompany_KeyDownEvent(ByVal sender As Object, ByVal e As AxwingridCAERPV1.__wingrid_KeyDownEvent) Handles msfgCompany.KeyDownEvent
        On Error GoTo ErrHandler
        FormKeyDownEvent(e.keyCode, e.shift)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "msfgCompany_KeyDownEvent", False, True)
    End Sub

    Private Sub msfgCompany_KeyUpEvent(ByVal sender As Object, ByVal e As AxwingridCAERPV1.__wingrid_KeyUpEvent) Handles msfgCompany.KeyUpEvent

        On Error GoTo ErrHandler
        FormKeyUpEvent(e.keyCode, e.shift)
        If (e.keyCode = 0) Then Exit Sub
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "msfgCompany_KeyUpEvent", False, True)
    End Sub

#End Region

#Region "Form"

    Private Sub FraTlyImport_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles FraTlyImport.MouseMove
        Try
            lblgtooltip.Visible = False
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "FraTlyImport_MouseMove", False, True)
        End Try
    End Sub

    ''' <summary>
    ''' The tooltip on frmTBMap is touched only when IsfrmTBMapLoad is 1.
    ''' </summary>
    Private Sub frmTB_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        Try
            lblgtooltip.Visible = False
            If IsfrmTBMapLoad = 1 Then
                frmTBMap.lbltooltip.Visible = False
            End If
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "frmTB_MouseMove", False, True)
        End Try
    End Sub

    Private Sub fraBS_PL_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles fraBS_PL.MouseMove
        Try
            lblgtooltip.Visible = False
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "fraBS_PL_MouseMove", False, True)
        End Try
    End Sub

    Private Sub MsfgPL_MouseMoveEvent(ByVal sender As Object, ByVal e As AxwingridCAERPV1.__wingrid_MouseMoveEvent) Handles MsfgPL.MouseMoveEvent
        Try
            ' As with MsfgBS, the tooltip is left alone while the pointer stays on the current
            ' row.
            If MsfgPL.MouseRow = MsfgPL.Row Then Exit Sub
            lblgtooltip.Visible = False
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "MsfgPL_MouseMoveEvent", False, True)
        End Try
    End Sub

    Private Sub MsfgBS_MouseMoveEvent(ByVal sender As Object, ByVal e As AxwingridCAERPV1.__wingrid_MouseMoveEvent) Handles MsfgBS.MouseMoveEvent
        ''condition added because flicker occured when cursur moves on current active row
        Try
            If MsfgBS.MouseRow = MsfgBS.Row Then Exit Sub
            lblgtooltip.Visible = False
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "MsfgBS_MouseMoveEvent", False, True)
        End Try
    End Sub

    Private Sub Toolbar_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Toolbar1.MouseMove, Toolbar2.MouseMove, Toolbar3.MouseMove
        Try
            lblgtooltip.Visible = False
            If IsfrmTBMapLoad = 1 Then
                frmTBMap.lbltooltip.Visible = False

            End If
        Catch ex As Exception
            msglog(Err.Description & Space(10) & Me.Name & "_Toolbar_MouseMove", False, True)
        End Try
    End Sub

    ''' <summary>
    ''' One handler covers nine Toolbar1 buttons, five Toolbar2 buttons and seven Toolbar3 buttons,
    ''' and hides the same tooltips as the toolbar-level handler.
    ''' </summary>
    Private Sub ToolbarButton_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _Toolbar1_Button1.MouseMove, _Toolbar1_Button2.MouseMove, _Toolbar1_Button3.MouseMove, _Toolbar1_Button4.MouseMove, _Toolbar1_Button5.MouseMove, _Toolbar1_Button6.MouseMove, _Toolbar1_Button7.MouseMove, _Toolbar1_Button8.MouseMove, _Toolbar1_Button9.MouseMove, _Toolbar2_Button1.MouseMove, _Toolbar2_Button2.MouseMove, _Toolbar2_Button3.MouseMove, _Toolbar2_Button4.MouseMove, _Toolbar2_Button5.MouseMove, _Toolbar3_Button1.MouseMove, _Toolbar3_Button2.MouseMove, _Toolbar3_Button3.MouseMove, _Toolbar3_Button4.MouseMove, _Toolbar3_Button5.MouseMove, _Toolbar3_Button6.MouseMove, _Toolbar3_Button7.MouseMove
        Try
            lblgtooltip.Visible = False
            If IsfrmTBMapLoad = 1 Then
                frmTBMap.lbltooltip.Visible = False
            End If
        Catch ex As Exception
            msglog(Err.Description & Space(10) & Me.Name & "_ToolbarButton_MouseMove", False, True)
        End Try
    End Sub


    ''' <summary>
    ''' Returns "0" only when TBArgVal carries an #ACTUALINDEX$ tag, its value is found in column 11
    ''' of MSFgTrialBal, and that row's TBamountCol cell is not blank. In every other case,
    ''' including errors, it returns "" because the result is set to "" first.
    ''' </summary>
    Public Function SchEmptyAmountMakeZero(ByVal TBArgVal As String, ByVal TBamountCol As Integer) As String
        On Error GoTo ErrHandler
        Dim stracolval As String
        Dim SchRowNum As Long

        SchEmptyAmountMakeZero = ""

        stracolval = ""
        If InStr(1, TBArgVal, "#ACTUALINDEX$") > 0 Then
            stracolval = ModProcessFormula.getArgColVal("ACTUALINDEX", Trim(TBArgVal))
        End If

        'Get the Row number on TB
        SchRowNum = -1
        If stracolval <> "" Then
            ' SchRowNum stays -1 when the tag is missing or its value is empty, so the grid is
            ' read only for a located row.
            SchRowNum = getrownum(stracolval, 11, MSFgTrialBal, 1)
        End If

        'MakeAmount as zero
        If SchRowNum <> -1 Then
            If Trim(MSFgTrialBal.get_TextMatrix(CInt(SchRowNum), TBamountCol)) <> "" Then SchEmptyAmountMakeZero = "0"
        End If

        Exit Function

ErrHandler:
        msglog(Err.Description & Space(10) & "SchEmptyAmountMakeZero", False, True)
        Exit Function
    End Function


    ''' <summary>
    ''' Removes rules rows strictly between headrow and EndRow whose Status cell does not contain
    ''' filemodule.CurStatus_Char (case-insensitive) and is not "%". The loop runs backward so that
    ''' RemoveItem does not shift rows still to be checked. If CurStatus_Char is empty or the Status
    ''' column is missing, no row is removed.
    ''' </summary>
    Private Sub FilterRulesgridBasedCurstatus(ByRef msfg_rules As AxwingridCAERPV1.Axwingrid, ByVal headrow As Integer, ByVal EndRow As Integer)
        Dim collIndex As String
        Dim Sch_ClmnNo As Integer

        Try
            collIndex = "Status"
            Sch_ClmnNo = ModProcessFormula.getcolnum(collIndex, msfg_rules, headrow, "", False)
            If Sch_ClmnNo <> -1 Then
                For intLoop As Integer = EndRow - 1 To headrow + 1 Step -1
                    If filemodule.CurStatus_Char <> "" And InStr(1, msfg_rules.get_TextMatrix(intLoop, Sch_ClmnNo), filemodule.CurStatus_Char, CompareMethod.Text) <= 0 And Trim(msfg_rules.get_TextMatrix(intLoop, Sch_ClmnNo)) <> "%" Then
                        msfg_rules.RemoveItem(intLoop)
                    End If
                Next intLoop
            End If
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "FilterRulesgridBasedCurstatus", False, True)
        End Try
    End Sub

    ''' <summary>
    ''' Reports whether the trial balance has real data. An empty grid returns False. Any non-blank
    ''' cell in columns 8, 9, 1 or 2 of the total row returns True.
    ''' </summary>
    Public Function IsTBdataEntered() As Boolean
        Dim TBRow, intRow As Integer
        IsTBdataEntered = False
        Try
            If MSFgTrialBal.Rows = 0 Then
                Exit Function
            End If

            TBRow = getTotalRowTB(MSFgTrialBal)
            If MSFgTrialBal.get_TextMatrix(TBRow, 8) <> "" OrElse MSFgTrialBal.get_TextMatrix(TBRow, 9) <> "" OrElse MSFgTrialBal.get_TextMatrix(TBRow, 1) <> "" OrElse MSFgTrialBal.get_TextMatrix(TBRow, 2) <> "" Then
                IsTBdataEntered = True
            Else
                ' Rows 8 through TBRow - 1 are scanned, and a row is skipped when column 27 is
                ' filled, column 21 has the #BLNKGRPLDGR$YES| tag, or column 18 is "H". The first
                ' row that is not skipped returns True. If every row is skipped, the result is
                ' False.
                For intRow = 8 To TBRow - 1
                    If MSFgTrialBal.get_TextMatrix(intRow, 27) <> "" OrElse InStr(MSFgTrialBal.get_TextMatrix(intRow, 21), "#BLNKGRPLDGR$YES|") <> 0 OrElse MSFgTrialBal.get_TextMatrix(intRow, 18) = "H" Then
                    Else
                        IsTBdataEntered = True
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "IsTBdataEntered", False, True)
        End Try
    End Function

    Private Sub cmbtlycompnyStatus_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmbtlycompnyStatus.MouseWheel
        '' condition used to preventall type of combo from mousewheel
        Try
            ' All wheel handling is passed to cmb_mousewheel_event along with the combo and the
            ' original event arguments.
            cmb_mousewheel_event(cmbtlycompnyStatus, sender, e)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "cmbtlycompnyStatus_MouseWheel", False, True)
        End Try
    End Sub

    ''' <summary>
    ''' Takes the first normal-index row from row 8 onward whose column 19 is "Profit &amp; Loss
    ''' A/c" and whose column 4 is "P&amp;L appropriation entries". The first later normal-index row
    ''' labelled "P&amp;L A/c (Opening Balance)" gets "Profit &amp; Loss A/c" in column 19.
    ''' </summary>
    Private Sub PLhorizontaltovertical()
        Dim PLRow1, PLRow2 As Integer
        Try
            For PLRow1 = 8 To MSFgTrialBal.Rows - 1
                If IsNormalIndex(Trim(MSFgTrialBal.get_TextMatrix(PLRow1, 11))) Then
                    If Trim(MSFgTrialBal.get_TextMatrix(PLRow1, 19)) = "Profit & Loss A/c" Then
                        If Trim(MSFgTrialBal.get_TextMatrix(PLRow1, 4)) = "P&L appropriation entries" Then
                            For PLRow2 = PLRow1 + 1 To MSFgTrialBal.Rows - 1
                                If IsNormalIndex(Trim(MSFgTrialBal.get_TextMatrix(PLRow2, 11))) Then
                                    If Trim(MSFgTrialBal.get_TextMatrix(PLRow2, 4)) = "P&L A/c (Opening Balance)" Then
                                        MSFgTrialBal.set_TextMatrix(PLRow2, 19, "Profit & Loss A/c")
                                        Exit For
                                    End If
                                End If
                            Next PLRow2

                            ' The appropriation row then takes PLApprEntryAccountNameInAdjEntry
                            ' and is relabelled "P&L appropriation". Because of this relabel, a
                            ' second run finds no matching row and changes nothing.
                            MSFgTrialBal.set_TextMatrix(PLRow1, 19, PLApprEntryAccountNameInAdjEntry)
                            MSFgTrialBal.set_TextMatrix(PLRow1, 4, "P&L appropriation")
                            Exit For
                        End If
                    End If
                End If
            Next PLRow1
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "PLhorizontaltovertical", False, True)
        End Try
    End Sub


#End Region

End Class
