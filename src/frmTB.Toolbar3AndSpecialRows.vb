' Handles the trial-balance form's third toolbar, its in-cell editor, the right-click check, the
' find and re-import menus, and the loading of special index rows. Most of it reads and writes the
' MSFgTrialBal grid. Column 18 holds a row's group flag ("Y", "H" or "N"), column 11 its index,
' column 20 its nature, column 21 its argument string and column 4 its particulars. Rows 3 and 4
' of a column hold codes that control editing and the right-click menu. AddSpecialIndexRows_TB
' fills columns 4, 11, 18, 20 and 21, and CheckMouseRightCondition reads them back. Each procedure
' catches its own errors and logs them through msglog with the procedure's name.
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class frmTB
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' One handler serves seven buttons, and the clicked button's Tag, trimmed and upper-cased,
    ''' chooses the action.
    ''' </summary>
    Private Sub Toolbar3_ButtonClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Toolbar3_Button1.Click, _Toolbar3_Button2.Click, _Toolbar3_Button3.Click, _Toolbar3_Button4.Click, _Toolbar3_Button5.Click, _Toolbar3_Button6.Click, _Toolbar3_Button7.Click
        ' The index used for Toolbar3.Items is found through the button's Owner.Items.IndexOf, so
        ' Toolbar3 and the owner must list their items in the same order.
        Dim ButtonMetaData As System.Windows.Forms.ToolStripItem = CType(eventSender, System.Windows.Forms.ToolStripItem)
        On Error GoTo PROC_ERR
        'This proc. has been changed as a requirement of Toolbar3 control

        If lbltooltip.Visible Then
            ' Tooltips, the map form and the parent-link grid are hidden before any view switch,
            ' so they cannot stay over the new view.
            pictooltip.Visible = False
            lbltooltip.Visible = False
        End If
        lblgtooltip.Visible = False
        frmTBMap.Visible = False
        MsfgParentLink.Visible = False


        ' When LostFocusFlag is set, the leave handler runs first, so a pending cell edit is
        ' handled before the grid is replaced.
        If LostFocusFlag = True Then Call txtinput_Leave(txtinput, New EventArgs())
        ' TB, PL and BS return before the button is checked while the repair or FraTlyImport frame
        ' is open; the other tags still go ahead.
        Select Case UCase(Trim(ButtonMetaData.Tag))
            Case "TB", "PL", "BS"
                If FraRepair.Visible = True Then Exit Sub
                If FraTlyImport.Visible = True Then Exit Sub
        End Select
        ' The button shows as pressed while its action runs and is released again after the action
        ' returns.
        CType(Toolbar3.Items(ButtonMetaData.Owner.Items.IndexOf(ButtonMetaData)), System.Windows.Forms.ToolStripButton).Checked = True
        If fraAdjEntry.Visible Then

            ' An open adjustment-entry frame has to close first. If cmdadjclose_Click_Event(True)
            ' returns False, the check is undone and nothing switches.
            If cmdadjclose_Click_Event(True) = False Then
                CType(Toolbar3.Items(ButtonMetaData.Owner.Items.IndexOf(ButtonMetaData)), System.Windows.Forms.ToolStripButton).Checked = False
                Exit Sub
            End If
        End If

        ' IdentifySheet picks the handler. For example, tag "PL" calls mnuProfitandLoss_Click when
        ' IdentifySheet is 0 and mnuPLBsPl_Click when it is 1 or 2; "TB" does nothing when it is
        ' 0.
        Select Case UCase(Trim(ButtonMetaData.Tag))
            Case "TB"
                If IdentifySheet = 1 Or IdentifySheet = 2 Then
                    Call mnuTBBsPl_Click()

                End If

            Case "PL"
                If IdentifySheet = 0 Then
                    Call mnuProfitandLoss_Click()

                ElseIf IdentifySheet = 1 Or IdentifySheet = 2 Then
                    Call mnuPLBsPl_Click()
                End If
            Case "BS"
                If IdentifySheet = 0 Then
                    Call mnuBalSheet_Click()

                ElseIf IdentifySheet = 1 Or IdentifySheet = 2 Then
                    Call mnuBSBsPl_Click()
                End If
            Case "ITR", "3CD", "IT"
                If IdentifySheet = 1 Or IdentifySheet = 2 Then
                    ' imgclose_Click runs twice when IdentifySheet is 1 or 2 and once when it is
                    ' 0, before any of the ITR, 3CD or IT actions.
                    Call imgclose_Click(imgclose.Item(0), New System.EventArgs())
                    Call imgclose_Click(imgclose.Item(0), New System.EventArgs())
                ElseIf IdentifySheet = 0 Then
                    Call imgclose_Click(imgclose.Item(0), New System.EventArgs())
                End If
                If UCase(Trim(ButtonMetaData.Tag)) = "ITR" Then
                    Call frmmain.ITRDataEntry(True, False)


                ElseIf UCase(Trim(ButtonMetaData.Tag)) = "3CD" Then

                    Call Show3cdDetails()

                ElseIf UCase(Trim(ButtonMetaData.Tag)) = "IT" Then
                    ' "IT" calls frmmain.modechange only when fullmode is False, so a second click
                    ' while already in that mode changes nothing.
                    If fullmode = False Then
                        Call frmmain.modechange()
                    End If
                End If
        End Select
        ' The called handler may have unloaded this form or disposed Toolbar3, so both are checked
        ' before the button is released.
        If modTB.IsFormLoaded("frmtb", "") = True AndAlso Toolbar3.IsDisposed = False Then
            CType(Toolbar3.Items(ButtonMetaData.Owner.Items.IndexOf(ButtonMetaData)), System.Windows.Forms.ToolStripButton).Checked = False
        End If


        Exit Sub
PROC_ERR:
        Call msglog(Err.Description & Space(10) & "Toolbar3_ButtonClick", False, True)
    End Sub


    ''' <summary>
    ''' Runs reImport; any error it raises is logged under this procedure's name.
    ''' </summary>
    Private Sub mnureimport_Click()
        On Error GoTo PROC_ERR
        Call reImport()
        If entry_REPEAT = True Then
            Exit Sub
        End If

        Exit Sub
PROC_ERR:
        Call msglog(Err.Description & Space(10) & "mnureimport_Click", False, True)
    End Sub

    ''' <summary>
    ''' Normalizes typed text, limits numeric columns to two decimals, capitalizes on the first
    ''' keystroke and widens the edit box to fit its text.
    ''' </summary>
    Private Sub txtinput_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtinput.TextChanged
        Dim arg1 As String
        Dim selstart As Integer
        On Error GoTo PROC_ERR
        ' Changes made while the form initializes are ignored. Assigning Text below raises this
        ' event again, and the second pass finds nothing left to change.
        If IsInitializing = True Then Exit Sub
        txtinput.Text = Replace(txtinput.Text, vbTab, " ")

        ' Row 4 of the column being edited (oldcol) holds "N" for numeric columns. For "12.345",
        ' Mid from the dot gives ".345" (length 4 > 3), so the text is cut to InStr+2 = 5
        ' characters, "12.34", and the caret moves to the end.
        If MSFgTrialBal.get_TextMatrix(4, oldcol) = "N" Then
            If InStr(1, txtinput.Text, ".") <> 0 Then
                If Len(Mid(txtinput.Text, InStr(1, txtinput.Text, "."))) > 3 Then
                    txtinput.Text = Mid(txtinput.Text, 1, InStr(1, txtinput.Text, ".") + 2)
                    txtinput.SelectionStart = Len(txtinput.Text)
                End If
            End If
        End If

        selstart = txtinput.SelectionStart

        ' Caret position 1 means one character has just been typed at the start. makestartupper is
        ' applied unless the text ends in a space, and then the caret is put back at 1.
        Select Case selstart
            Case 1
                If Len(txtinput.Text) <> 0 Then
                    If Mid(txtinput.Text, Len(txtinput.Text), 1) <> " " Then
                        txtinput.Text = makestartupper(txtinput.Text)
                        txtinput.SelectionStart = selstart
                    End If
                End If


        End Select



        ' The space available is the cell width minus the box's offset from the cell's left edge,
        ' in twips. For example, with a 2000-twip cell and a 100-twip offset, the limit is 1900:
        ' text measuring 2500 widens the box to 2500, and otherwise a box wider than 1900 is cut
        ' back to 1900.
        If txtsettings(LTrim(txtinput.Text), pictooltip, False, True) > MSFgTrialBal.CellWidth - (VB6.PixelsToTwipsX(txtinput.Left) - (VB6.PixelsToTwipsX(MSFgTrialBal.Left) + MSFgTrialBal.CellLeft)) Then
            txtinput.Width = VB6.TwipsToPixelsX(txtsettings(LTrim(txtinput.Text), pictooltip, False, True))
        Else
            If VB6.PixelsToTwipsX(txtinput.Width) > MSFgTrialBal.CellWidth - (VB6.PixelsToTwipsX(txtinput.Left) - (VB6.PixelsToTwipsX(MSFgTrialBal.Left) + MSFgTrialBal.CellLeft)) Then
                txtinput.Width = VB6.TwipsToPixelsX(MSFgTrialBal.CellWidth - (VB6.PixelsToTwipsX(txtinput.Left) - (VB6.PixelsToTwipsX(MSFgTrialBal.Left) + MSFgTrialBal.CellLeft)))
            End If
        End If
        Exit Sub
PROC_ERR:
        arg1 = Err.Description & Space(10) & "txtinput_Change"
        Call msglog(arg1, False, True)
    End Sub

    ''' <summary>
    ''' Returns True when the current cell of msfgMain qualifies for the right-click menu. On the
    ''' way it relabels the Insert Group and Insert Ledger items with the parent code and the row's
    ''' own code.
    ''' </summary>
    Private Function CheckMouseRightCondition(ByRef msfgMain As AxwingridCAERPV1.Axwingrid) As Boolean


        Dim parRow As Integer
        Dim strGroupMenu As String
        Dim strLedgerMenu As String
        Dim StrFilterFromOtherCols As String = ""
        Dim StrParentCode As String
        On Error GoTo PROC_ERR

        With msfgMain
            'Define String Filters
            'Default Appearance of Section-4 Options on opening
            Dim mouseCol As Integer = .MouseCol
            Dim mouseRow As Integer = .MouseRow

            strGroupMenu = "#CUSTSCH$YES|"
            strLedgerMenu = "#SCHCUSTNOPRINT$YES|"
            ' The values read from MouseCol and MouseRow are replaced by the current Col and Row,
            ' so the selected cell decides the result.
            mouseCol = .Col
            mouseRow = .Row

            '''''*****************Automatic Setting ******************'''''''

            StrParentCode = ""

            ' Labels are reset to plain text on every call, so a parent name from an earlier row
            ' cannot remain. The second ledger item reads "Below" for ledger rows ("N") and
            ' "Under" for any other flag.
            mnuInsertGroup.Item(menu_index(mnuInsertGroup, "INSRTGROUPABOVE")).Text = "&Above"
            mnuInsertGroup.Item(menu_index(mnuInsertGroup, "INSRTGROUPBELOW")).Text = "&Below"
            mnuInsertGroup.Item(menu_index(mnuInsertGroup, "INSRTSUBGRPUNDER")).Text = "&Subgroup-Under "
            mnuInsertLedger.Item(menu_index(mnuInsertLedger, "INSRTLEDGERABOVE")).Text = "&Above"
            If .get_TextMatrix(mouseRow, 18) = "N" Then
                mnuInsertLedger.Item(menu_index(mnuInsertLedger, "INSRTLEDGERBELOW")).Text = "&Below"
            Else
                mnuInsertLedger.Item(menu_index(mnuInsertLedger, "INSRTLEDGERBELOW")).Text = "&Under"
            End If
            ' Rows 0 to 7, rows with an empty flag and rows whose column-11 index fails
            ' IsNormalIndex return the default False and keep the plain labels.
            If mouseRow < 8 Then

                Exit Function
            ElseIf .get_TextMatrix(mouseRow, 18) = "" Or IsNormalIndex(MSFgTrialBal.get_TextMatrix(mouseRow, 11)) = False Then
                Exit Function

            Else
                ' Row 3 holds the column's type code, and an empty code gives False. "L" qualifies
                ' only on ledger rows: a non-blank cell qualifies, and a blank one qualifies only
                ' in column 8 with nature A or E or in column 9 with nature L or I. Any other
                ' non-empty code qualifies.
                If .get_TextMatrix(3, mouseCol) <> "" Then
                    If .get_TextMatrix(3, mouseCol) = "L" Then
                        If .get_TextMatrix(mouseRow, 18) = "N" Then
                            If Trim(.get_TextMatrix(mouseRow, mouseCol)) <> "" Then
                                CheckMouseRightCondition = True
                            Else
                                If mouseCol = 8 And (.get_TextMatrix(mouseRow, 20) = "A" Or .get_TextMatrix(mouseRow, 20) = "E") Then
                                    CheckMouseRightCondition = True
                                ElseIf mouseCol = 9 And (.get_TextMatrix(mouseRow, 20) = "L" Or .get_TextMatrix(mouseRow, 20) = "I") Then
                                    CheckMouseRightCondition = True
                                End If
                            End If
                        End If
                    ElseIf .get_TextMatrix(3, mouseCol) = "R" Then
                        CheckMouseRightCondition = True
                    ElseIf .get_TextMatrix(3, mouseCol) = "A" Then
                        CheckMouseRightCondition = True
                    Else
                        CheckMouseRightCondition = True
                    End If
                End If
                Dim ArgCol As String
                ' For "Y" or "H" rows the parent code is the row's own column 4 and is also used
                ' as the ledger label. A BLNKGRPLDGR value of "YES" in column 21 blanks it.
                If .get_TextMatrix(mouseRow, 18) = "Y" Or .get_TextMatrix(mouseRow, 18) = "H" Then
                    ArgCol = "BLNKGRPLDGR"
                    If getArgColVal(ArgCol, .get_TextMatrix(mouseRow, 21)) = "YES" Then
                        StrParentCode = ""
                    Else
                        StrParentCode = .get_TextMatrix(mouseRow, 4)
                    End If
                    StrFilterFromOtherCols = StrParentCode
                ' For ledger rows the ledger label comes from the row's own column 4, and the
                ' group label from the parent row's column 4. A parRow of -1 leaves the parent
                ' code empty.
                ElseIf .get_TextMatrix(mouseRow, 18) = "N" Then
                    parRow = GetParentRowTrailBal(MSFgTrialBal, mouseRow, False)
                    ArgCol = "BLNKGRPLDGR"
                    If getArgColVal(ArgCol, .get_TextMatrix(mouseRow, 21)) = "YES" Then
                        StrFilterFromOtherCols = ""
                    Else
                        StrFilterFromOtherCols = .get_TextMatrix(mouseRow, 4)
                    End If
                    If parRow <> -1 Then
                        ArgCol = "BLNKGRPLDGR"
                        If getArgColVal(ArgCol, .get_TextMatrix(parRow, 21)) = "YES" Then
                            StrParentCode = ""
                        Else
                            StrParentCode = .get_TextMatrix(parRow, 4)
                        End If
                    End If
                End If

                ' Bracketed names are added only when a parent code exists, and ledger items need
                ' their own code as well. "&" is doubled so the menu shows it as text rather than
                ' as an access key.
                If Trim(StrParentCode) <> "" Then

                    mnuInsertGroup.Item(menu_index(mnuInsertGroup, "INSRTGROUPABOVE")).Text = "&Above [" & Replace(StrParentCode, "&", "&&") & "]"
                    mnuInsertGroup.Item(menu_index(mnuInsertGroup, "INSRTGROUPBELOW")).Text = "&Below [" & Replace(StrParentCode, "&", "&&") & "]"
                    mnuInsertGroup.Item(menu_index(mnuInsertGroup, "INSRTSUBGRPUNDER")).Text = "&Subgroup-Under [" & Replace(StrParentCode, "&", "&&") & "]"

                    If StrFilterFromOtherCols <> "" Then


                        mnuInsertLedger.Item(menu_index(mnuInsertLedger, "INSRTLEDGERABOVE")).Text = "&Above [" & Replace(StrFilterFromOtherCols, "&", "&&") & "]"
                        If .get_TextMatrix(mouseRow, 18) = "N" Then
                            mnuInsertLedger.Item(menu_index(mnuInsertLedger, "INSRTLEDGERBELOW")).Text = "&Below [" & Replace(StrFilterFromOtherCols, "&", "&&") & "]"
                        Else
                            mnuInsertLedger.Item(menu_index(mnuInsertLedger, "INSRTLEDGERBELOW")).Text = "&Under [" & Replace(StrFilterFromOtherCols, "&", "&&") & "]"
                        End If
                    End If

                End If
            End If
        End With

        Exit Function
' The return value is False unless it was set to True before the error.
PROC_ERR:
        Dim arg1 As String
        Dim arg2 As Boolean
        Dim arg3 As Boolean
        arg1 = Err.Description & Space(10) & "CheckMouseRightCondition"
        arg2 = False
        arg3 = True
        Call msglog((arg1), (arg2), (arg3))
        Exit Function
    End Function


    ''' <summary>
    ''' Appends one grid row for each rule in trialBal\TBSpecial.txt under curdir1 that fits the
    ''' current balance-sheet type and the selected forms. When IsReImp is set, it also copies
    ''' values for the last two columns from the main grid.
    ''' </summary>
    Private Sub AddSpecialIndexRows_TB(Optional ByRef IsReImp As Boolean = False)
        Dim RowCount As Integer
        Dim StrForms As String
        Dim GrpdetArray(25) As String
        Dim str As String = curdir1 & "\trialBal\TBSpecial.txt"
        Dim ColForms As Byte
        Dim ColGrpNature As Byte
        Dim ColGroup As Byte
        Dim ColTlyArg As Byte
        Dim ColIndex As Byte
        Dim ColOrigPartic As Byte
        Dim ColBSType As Byte
        Dim ReturnRowNo As Integer


        On Error GoTo PROC_ERR
        FileReadWrite(str, True, 25, "", "RA", GrpdetArray, "", msfgtemp, "", "", False, False, "AddSpecialIndexRows_TB", False, Nothing)

        ' Rules are first narrowed by FilterRulesgridBasedOnAY. Each column position is then found
        ' by its header name in row 0, so the order of columns in the file does not matter.
        Call FilterRulesgridBasedOnAY(msfgtemp, 0, msfgtemp.Rows - 1)
        ColForms = getcolnum("Forms", msfgtemp, 0, "", False)
        ColOrigPartic = getcolnum("OrigParticulars", msfgtemp, 0, "", False)
        ColGrpNature = getcolnum("GrpNature", msfgtemp, 0, "", False)
        ColIndex = getcolnum("Index", msfgtemp, 0, "", False)
        ColGroup = getcolnum("Group", msfgtemp, 0, "", False)
        ColTlyArg = getcolnum("TlyArg", msfgtemp, 0, "", False)
        ColBSType = getcolnum("BSType", msfgtemp, 0, "", False)
        ' A comma is put before str_forms so that a match on "," & form & "," cannot fall on part
        ' of another form's name. An empty Forms cell matches any selection.
        StrForms = ("," & str_forms)


        Dim bstype As String
        bstype = getCurBStype()
        For RowCount = 1 To msfgtemp.Rows - 1
            ' BSType holds a comma-separated list, compared without case. For example, the cell
            ' "A,B" with bstype "b" becomes ",A,B,", which contains ",b,".
            If InStr(1, "," & msfgtemp.get_TextMatrix(RowCount, ColBSType) & ",", "," & bstype & ",", vbTextCompare) > 0 Then
                If InStr(1, StrForms, "," & msfgtemp.get_TextMatrix(RowCount, ColForms) & ",") > 0 Or msfgtemp.get_TextMatrix(RowCount, ColForms) = "" Then
                    ' Rules with a blank Index are skipped, and every other matching rule adds one
                    ' row at the bottom of the grid.
                    If Trim(msfgtemp.get_TextMatrix(RowCount, ColIndex)) <> "" Then
                        MSFgTrialBal.Rows = MSFgTrialBal.Rows + 1
                        MSFgTrialBal.set_TextMatrix(MSFgTrialBal.Rows - 1, 6, msfgtemp.get_TextMatrix(RowCount, ColOrigPartic))
                        MSFgTrialBal.set_TextMatrix(MSFgTrialBal.Rows - 1, 4, msfgtemp.get_TextMatrix(RowCount, ColOrigPartic))
                        ' The index gets the prefix "9."; for example, Index 12 is stored as
                        ' "9.12".
                        MSFgTrialBal.set_TextMatrix(MSFgTrialBal.Rows - 1, 11, 9 & "." & msfgtemp.get_TextMatrix(RowCount, ColIndex))
                        MSFgTrialBal.set_TextMatrix(MSFgTrialBal.Rows - 1, 20, msfgtemp.get_TextMatrix(RowCount, ColGrpNature))
                        MSFgTrialBal.set_TextMatrix(MSFgTrialBal.Rows - 1, 18, msfgtemp.get_TextMatrix(RowCount, ColGroup))
                        MSFgTrialBal.set_TextMatrix(MSFgTrialBal.Rows - 1, 21, msfgtemp.get_TextMatrix(RowCount, ColTlyArg))

                        ' Columns 9 and 8 are looked up by that index in MDIItax.GrdTrBalMain(0).
                        ' Both calls share ReturnRowNo by reference.
                        If IsReImp = True Then
                            'AY Change
                            'Period 8 CY
                            MSFgTrialBal.set_TextMatrix(MSFgTrialBal.Rows - 1, 9, getLastValue_TB(MSFgTrialBal.get_TextMatrix(MSFgTrialBal.Rows - 1, 11), 9, MDIItax.GrdTrBalMain.Item(0), ReturnRowNo))
                            'Period 8 LY
                            MSFgTrialBal.set_TextMatrix(MSFgTrialBal.Rows - 1, 8, getLastValue_TB(MSFgTrialBal.get_TextMatrix(MSFgTrialBal.Rows - 1, 11), 8, MDIItax.GrdTrBalMain.Item(0), ReturnRowNo))
                            'AY Change
                        End If

                    End If
                End If
            End If
        Next RowCount
        Exit Sub

PROC_ERR:
        Call msglog(Err.Description & Space(10) & "AddSpecialIndexRowsTB", False, True)


    End Sub


    ''' <summary>
    ''' Opens FrmFind on MSFgTrialBal and passes the header text of column 4 as the caption of the
    ''' Particulars search.
    ''' </summary>
    Private Sub mnufind_Click()
        Dim colSearch As String
        On Error GoTo PROC_ERR

        colSearch = MSFgTrialBal.get_TextMatrix(0, 4)
        FrmFind.fndshow(FrmFind, MSFgTrialBal, 8, "Particulars$" & colSearch & "#")

        Exit Sub
PROC_ERR:
        msglog(Err.Description & Space(10) & "mnufind_Click", False, True)
    End Sub


End Class
