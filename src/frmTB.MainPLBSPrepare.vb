' Builds the profit and loss, balance sheet and schedule grids from the trial balance grid on this
' form. It sets the rounding flag and, when the total row's columns 1 and 2 are blank, switches
' the previous-year view off for the run. It then copies the trial balance into MSFgTrialBalAdj
' and reshapes that copy, loads the layout templates and filters their rule rows. It calls
' PL_Preparation and BS_preparation, then loads and renumbers the schedules. Normal exits restore
' RoundOffToRs and any changed previous-year option; the error handler restores only RoundOffToRs.
Option Strict Off
Option Explicit On
Imports System.Math
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class frmTB
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' NegAmount is passed unchanged to PL_Preparation and BS_preparation. ShowMsg enables the
	''' confirmation prompt for the difference row and the manufacturing notice.
	''' </summary>
	Private Function MainPLBSPrepare(Optional ByRef NegAmount As Boolean = False, Optional ByRef ShowMsg As Boolean = False) As Boolean
		' Any runtime error jumps to ErrHandler, which logs it and returns whatever
		' MainPLBSPrepare holds at that moment.
		On Error GoTo ErrHandler
		Dim TB_line As Integer
		Dim RowNumber As Integer
		Dim preappr, StrNote As String
		Dim tempLenArr() As String
        Dim OldSettingVal, Roundoffnumstr As String
        Dim bl As Boolean
        Dim OldTbRoundOffSetting As Boolean
        Dim TrialBalSetting As String = ""

        Dim NegOption As String
        Dim Doubledecimal As Boolean
        ' Saved so that each exit can put back the shared rounding flag, which stays overridden
        ' only while preparation runs.
        OldTbRoundOffSetting = RoundOffToRs
		' Rounding to whole rupees is on unless the trial balance decimal setting reads "YES".
		If getTBDecimal_SettingVal <> "YES" Then
            RoundOffToRs = True
        Else
            RoundOffToRs = False
        End If

        ' TB_line first holds the total row of the trial balance, and is later reused for the
        ' result of PL_Preparation.
        TB_line = getTotalRowTB(MSFgTrialBal)
        preappr = GetOptionsGridValue(OptGrdPrevYrView)
        If Trim(MSFgTrialBal.get_TextMatrix(TB_line, 2)) = "" And Trim(MSFgTrialBal.get_TextMatrix(TB_line, 1)) = "" Then
            ' The old option value is kept in TrialBalSetting, and a non-empty TrialBalSetting is
            ' what tells each exit to write it back.
            If UCase(preappr) = "YES" Then
                TrialBalSetting = preappr
                Call GetCurSetting(frmmain.MsfgInter(0), OptGrdPrevYrView, 2, True, "No", False)
            End If
        End If
        'Date 20100729 TB Vertical Prepare
        If IsTBvertical() Then
            Doubledecimal = True
        Else
            Doubledecimal = False
        End If


        ' A vertical layout gets a default reserves-and-surplus group ledger, and the other layout
        ' gets a capital one.
        If Doubledecimal = True Then
            Call createDefaultGroupLedger(sReservesAndSurplusAcResName, False, False)
        Else
            Call createDefaultGroupLedger(sCaptAcResName, False, False)
        End If

        Call SetColNumbersForBSPLGeneration()

        ' Cleared before it is handed to each FileReadWrite call below.
        tempLenArr = Nothing
        ' Emptied so that GridToGrid fills the adjustment grid from scratch.
        MSFgTrialBalAdj.Rows = 0

        MsfgBS.RowHeightMin = 340
        MsfgPL.RowHeightMin = 340
        MsfgSch.RowHeightMin = 340

        ' NegetiveAmtOption is 0 for bracketed negatives and 1 for any other setting, including a
        ' blank one.
        NegOption = GetOptionsGridValue("TB_NEG")
        If UCase(Trim(NegOption)) = "BRACKETS" Then
            NegetiveAmtOption = 0
        Else
            NegetiveAmtOption = 1
        End If

        StrNote = ""
        Dim i As Integer
        ' Scans upward from the last row to row 8 and stops early at the first row whose column 11
        ' is "8". Only a "Difference in trial balance" row with column 11 equal to "9.4" is acted
        ' on.
        For i = MSFgTrialBal.Rows - 1 To 8 Step -1
            If Trim(MSFgTrialBal.get_TextMatrix(i, 11)) = "8" Then Exit For
            If UCase(Trim(MSFgTrialBal.get_TextMatrix(i, 4))) = "DIFFERENCE IN TRIAL BALANCE" And Trim(MSFgTrialBal.get_TextMatrix(i, 11)) = "9.4" Then
                ' An amount in column 8 or 9 means the trial balance does not tally. Message 312
                ' shows that amount, taking column 8 first and then column 9, and the run aborts
                ' with settings restored.
                If Trim(MSFgTrialBal.get_TextMatrix(i, 8)) <> "" Or Trim(MSFgTrialBal.get_TextMatrix(i, 9)) <> "" Then
                    Dim Str_diff As String = Trim(MSFgTrialBal.get_TextMatrix(i, 8))
                    If Str_diff = "" Then Str_diff = Trim(MSFgTrialBal.get_TextMatrix(i, 9))

                    MsgWelrezo("312", "str_diff", Str_diff, "")
                    RoundOffToRs = OldTbRoundOffSetting

                    If TrialBalSetting <> "" Then
                        Call GetCurSetting(frmmain.MsfgInter(0), OptGrdPrevYrView, 2, True, TrialBalSetting, False)
                    End If
                    Return False
                Else
                    ' With no amount but text in column 1 or 2, the user is asked whether to
                    ' continue. Answering No aborts with the same restoration.
                    If ShowMsg Then
                        If Trim(MSFgTrialBal.get_TextMatrix(i, 1)) <> "" Or Trim(MSFgTrialBal.get_TextMatrix(i, 2)) <> "" Then
                            Dim NodeText As String = Trim(MSFgTrialBal.get_TextMatrix(i, 1))
                            If NodeText = "" Then NodeText = Trim(MSFgTrialBal.get_TextMatrix(i, 2))
                            ' The note about viewing previous-year figures is added only while the
                            ' View menu item still reads ShowPYStr.
                            If UCase(mnuTbViewArray(menu_index(mnuTbViewArray, "SHOWHIDEPYFIG")).Text) = UCase(ShowPYStr) Then
                                StrNote = vbCrLf & vbCrLf & "[Note: To view the previous year's figures, go to 'View' menu -> '" & GetMnuCaptionWithoutAmp(ShowPYStr) & "']"
                            End If
                            If MsgWelrezo("367", "str_descrp | strmsg", NodeText & "|" & StrNote, "") = vbNo Then
                                RoundOffToRs = OldTbRoundOffSetting
                                If TrialBalSetting <> "" Then
                                    Call GetCurSetting(frmmain.MsfgInter(0), OptGrdPrevYrView, 2, True, TrialBalSetting, False)
                                End If
                                Return False
                            End If
                        End If

                    End If
                End If
            End If
        Next

        ' From assessment year 2021, column 19 is searched for manufacturing expenses, then
        ' opening manufacturing stock, then closing manufacturing stock. A matching row with both
        ' columns 8 and 9 blank counts as not found.
        If ShowMsg And ay_First_part >= 2021 Then
            RowNumber = SearchGrid_GetRowNum(MSFgTrialBal, 19, sManufacturingExpenses, 8, MSFgTrialBal.Rows - 1)
            If RowNumber <> -1 Then
                If Trim(MSFgTrialBal.get_TextMatrix(RowNumber, 8)) = "" And Trim(MSFgTrialBal.get_TextMatrix(RowNumber, 9)) = "" Then
                    RowNumber = -1
                End If
            End If
            If RowNumber = -1 Then
                RowNumber = SearchGrid_GetRowNum(MSFgTrialBal, 19, sOpStkManuACresName, 8, MSFgTrialBal.Rows - 1)
                If RowNumber <> -1 Then
                    If Trim(MSFgTrialBal.get_TextMatrix(RowNumber, 8)) = "" And Trim(MSFgTrialBal.get_TextMatrix(RowNumber, 9)) = "" Then
                        RowNumber = -1
                    End If
                End If
                If RowNumber = -1 Then
                    RowNumber = SearchGrid_GetRowNum(MSFgTrialBal, 19, sClStkManuACResName, 8, MSFgTrialBal.Rows - 1)
                    If RowNumber <> -1 Then
                        If Trim(MSFgTrialBal.get_TextMatrix(RowNumber, 8)) = "" And Trim(MSFgTrialBal.get_TextMatrix(RowNumber, 9)) = "" Then
                            RowNumber = -1
                        End If
                    End If
                End If

                ' This point is reached only after the manufacturing-expenses search came up
                ' empty, so message 2097 depends on the stock rows.
                If RowNumber <> -1 Then
                    MsgWelrezo("2097", "", "", "")
                End If
            End If
        End If

        'To set the radio box to "NO" according to the option in TB
        If Doubledecimal = True Then

            ' The vertical layout forces these schedule options (PL level off, BS level on, PL
            ' prefix off). They are written through GetCurSetting and are not restored at exit.
            If UCase(GetOptionsGridValue(OptGrdSchPLLevel)) = "YES" Then
                Call GetCurSetting(frmmain.MsfgInter(0), OptGrdSchPLLevel, 2, True, "No", False)
            End If

            If UCase(GetOptionsGridValue(OptGrdSchBSLevel)) = "NO" Then
                Call GetCurSetting(frmmain.MsfgInter(0), OptGrdSchBSLevel, 2, True, "Yes", False)
            End If

            If UCase(GetOptionsGridValue(OptGrdPrefixPL)) = "YES" Then
                Call GetCurSetting(frmmain.MsfgInter(0), OptGrdPrefixPL, 2, True, "No", False)
            End If

        End If

        ' The trial balance is hidden while it is copied, and all later reshaping works on
        ' MSFgTrialBalAdj.
        MSFgTrialBal.Visible = False
        Call GridToGrid(MSFgTrialBal, MSFgTrialBalAdj, 0, False)
        Call SaveIndexInArgCol(MSFgTrialBalAdj)
        picB.Visible = False
        picL.Visible = False
        picR.Visible = False
        picT.Visible = False
        MSFgTrialBal.Visible = True

        If Doubledecimal = False Then
            ' Bank and cash ledgers are handled only outside the vertical layout.
            Call DepreciationCurrTaxBSPL(MSFgTrialBalAdj, sBankAccResName, "")
            Call DepreciationCurrTaxBSPL(MSFgTrialBalAdj, sCashResName, "")
        End If

        If Doubledecimal = False Then
            'Date : 20100804 TB Vertical Prepare : Issue : While ledger is placed on liquid side
            '       but due to vertical TB row by row is equated so ledger may come to Assets/Income side.
            Dim Liquid As String = GetOptionsGridValue(OptGrdLiqBS)
            ' Liquid ordering is skipped for the vertical layout, where rows are equated one by
            ' one and could move a ledger to the other side.
            If UCase(Liquid) = UCase("Liquid") Then
                Call LiquidFromIllquid(MSFgTrialBalAdj)
            End If
        End If
        Call UpdateTreeView(MSFgTrialBalAdj, 8, 0, False)
        Call frasch.Hide()
        MsfgPL.Visible = False
        ' Emptied before the templates are read back into them.
        MsfgPL.Rows = 0
        MsfgBS.Rows = 0
        MsfgSch.Rows = 0
        ' Depreciation and current tax are handled in both layouts. The third argument is a
        ' pipe-delimited list of ledger names.
        Call DepreciationCurrTaxBSPL(MSFgTrialBalAdj, sDeprResName, "|Depreciation|")
        Call DepreciationCurrTaxBSPL(MSFgTrialBalAdj, sCurrTaxResName, "|Provision for - Current tax|Provision for - Deferred Tax|")

        Call SetSchColWidth()

        ' Layout files are chosen by the getCurBStype suffix under curdir1\trialBal. For example,
        ' a suffix of "2" reads PLdesign2.txt and Balsheet2.txt, while ProfittoBS.txt always fills
        ' MsfgBsProfit.
        Call FileReadWrite(curdir1 & "\trialBal\PLdesign" & getCurBStype() & ".txt", True, 25, "", "RA", tempLenArr, "", MsfgPL, "", "", False, False, "MainPLBSPrepare", False, Nothing)
        Call FileReadWrite(curdir1 & "\trialBal\Balsheet" & getCurBStype() & ".txt", True, 25, "", "RA", tempLenArr, "", MsfgBS, "", "", False, False, "MainPLBSPrepare1", False, Nothing)
        Call FileReadWrite(curdir1 & "\trialBal\ProfittoBS.txt", True, 25, "", "RA", tempLenArr, "", MsfgBsProfit, "", "", False, False, "MainPLBSPrepare2", False, Nothing)

        MsfgBS.Rows = MsfgBS.Rows - 1
        MsfgPL.Rows = MsfgPL.Rows - 1

        'To remove space when row is hidden
        MsfgPL.set_RowHeight(0, 0)
        ' Row 0 gets zero height so the hidden header leaves no gap.
        MsfgBS.set_RowHeight(0, 0)
        Call BSgroupBehaveLikeSubL()

        'Because blank rows were made visible
        Call RemoveBlankGroupsAndLedgers(MSFgTrialBalAdj)

        If Doubledecimal = True Then
            ' In the vertical layout, the TB and BS rule blocks are filtered between their header
            ' and end marker rows, which getrownum locates in MsfgBS.
            Call FilterRulesgridBasedOnAY(MsfgBS, getrownum("TBRulesHeader", 0, MsfgBS, 1), getrownum("TBRulesEnd", 0, MsfgBS, 1))
            Call FilterRulesgridBasedOnAY(MsfgBS, getrownum("BSRulesHeader", 0, MsfgBS, 1), getrownum("BSRulesEnd", 0, MsfgBS, 1))
            Call FilterRulesgridBasedCurstatus(MsfgBS, getrownum("TBRulesHeader", 0, MsfgBS, 1), getrownum("TBRulesEnd", 0, MsfgBS, 1))
            Call FilterRulesgridBasedCurstatus(MsfgBS, getrownum("BSRulesHeader", 0, MsfgBS, 1), getrownum("BSRulesEnd", 0, MsfgBS, 1))
        End If 'Date 20100805 TB Vertical Prepare.

        If Doubledecimal = True Then
            ' In the vertical layout, display rows stop one row above the "Header" marker, so the
            ' rule blocks below it are not filtered as statement rows. The other layout filters
            ' from "rowDesc" to the grid's row count.
            Call FilterRulesgridBasedOnAY(MsfgBS, getrownum("rowDesc", 0, MsfgBS, 1), getrownum("Header", 0, MsfgBS, 1) - 1)
            Call FilterRulesgridBasedOnAY(MsfgPL, getrownum("rowDesc", 0, MsfgPL, 1), getrownum("Header", 0, MsfgPL, 1) - 1)
            Call FilterRulesgridBasedCurstatus(MsfgBS, getrownum("rowDesc", 0, MsfgBS, 1), getrownum("Header", 0, MsfgBS, 1) - 1)
            Call FilterRulesgridBasedCurstatus(MsfgPL, getrownum("rowDesc", 0, MsfgPL, 1), getrownum("Header", 0, MsfgPL, 1) - 1) 'Date 20100805 TB Vertical Prepare.
        Else
            Call FilterRulesgridBasedOnAY(MsfgBS, getrownum("rowDesc", 0, MsfgBS, 1), MsfgBS.Rows)
            Call FilterRulesgridBasedOnAY(MsfgPL, getrownum("rowDesc", 0, MsfgPL, 1), MsfgPL.Rows)
            Call FilterRulesgridBasedCurstatus(MsfgBS, getrownum("rowDesc", 0, MsfgBS, 1), MsfgBS.Rows)
            Call FilterRulesgridBasedCurstatus(MsfgPL, getrownum("rowDesc", 0, MsfgPL, 1), MsfgPL.Rows)
        End If

        ' For 2023 onward in the non-vertical layout, one extra column is appended and moved to
        ' the separator position. Its appearance is set at the end of the function.
        If Doubledecimal = False And ay_First_part >= 2023 Then
            MsfgBS.Cols = MsfgBS.Cols + 1
            MsfgBS.set_ColPosition(MsfgBS.Cols - 1, BSVerticalSeperatorCol)

            MsfgPL.Cols = MsfgPL.Cols + 1
            MsfgPL.set_ColPosition(MsfgPL.Cols - 1, PLVerticalSeperatorCol)
        End If

        ' Only a vertical domestic company from 2022 onward takes the Else branch, which scales
        ' figures to the rounding place from settings. Every other case uses the plain rupee or
        ' decimal rounding.
        If Not (Doubledecimal = True And ay_First_part >= "2022" And UCase(select_status) = "DOMESTIC COMPANY") Then
            If RoundOffToRs = True Then
                Call TBGridDecOrRoundOff(MSFgTrialBalAdj, True, False)
            End If
            OldSettingVal = GetOptionsGridValue(OptGrdPrevYrView)
            If UCase(Trim(OldSettingVal)) = "YES" Then
                Call TBGridDecOrRoundOff(MSFgTrialBalAdj, True, True)
            End If
        Else
            Call DecideRoundOffToNearestPlace_BasedOnSettings()
            ' Roundoffnumstr is the divisor for current figures. Str stays "1" unless the
            ' previous-year view is on, in which case previous-year figures use the same divisor.
            Roundoffnumstr = getRoundOffPlaceDigit()
            Dim Str As String = "1"
            OldSettingVal = GetOptionsGridValue(OptGrdPrevYrView)
            If UCase(Trim(OldSettingVal)) = "YES" Then
                bl = True
            Else
                bl = False
            End If
            If bl = True Then
                Str = Roundoffnumstr
            End If

            ' In decimal mode the divisor is cut by 100. For example, a place digit of "100000"
            ' becomes 1000.
            If Not RoundOffToRs Then Roundoffnumstr = Val(Roundoffnumstr) / 100
            DevideByRounoffPlaces(Roundoffnumstr, Str)
            Call TBGridDecOrRoundOff(MSFgTrialBalAdj, True, False)
            If bl = True Then
                Call TBGridDecOrRoundOff(MSFgTrialBalAdj, True, True)
            End If
            ' The divisors are reset to "100" and "1" so that later code sees the default scaling
            ' again.
            If RoundOffToRs = False Then
                'set back
                DevideByRounoffPlaces("100", "1")
            End If
        End If


        ' In the vertical layout, the BS rules are applied to the adjusted trial balance before
        ' the statements are built.
        If Doubledecimal = True Then
            Call ApplyVerticalBSPrepareRulesOnTB(MSFgTrialBalAdj, MsfgBS, getrownum("BSRulesHeader", 0, MsfgBS, 1), getrownum("BSRulesEnd", 0, MsfgBS, 1), False)
        End If

        ' PL_Preparation must run first, because its returned row feeds BS_preparation.
        TB_line = PL_Preparation(NegAmount)
        MSFgTrialBal.Visible = False

        ' A failed balance sheet returns False after restoring the rounding flag and the
        ' previous-year option.
        If BS_preparation(TB_line, NegAmount) = False Then
            MainPLBSPrepare = False
            RoundOffToRs = OldTbRoundOffSetting
            If TrialBalSetting <> "" Then
                Call GetCurSetting(frmmain.MsfgInter(0), OptGrdPrevYrView, 2, True, TrialBalSetting, False)
            End If
            Exit Function
        End If

        ' Saved schedules are loaded into the column just after the "Colwidth" marker.
        Call LoadSavedSchBSPL(MsfgBS, "B/S", getrownum("Colwidth", 0, MsfgBS, 1) + 1)


        Dim colPL As Integer
        ' P&L differs by layout: vertical looks up "Colwidth" with argument 1 and adds 2, while
        ' the other layout uses argument 2 and adds 1. The same colPL is used for loading,
        ' renumbering and RearrangeSch.
        If Doubledecimal = True Then
            colPL = getrownum("Colwidth", 0, MsfgPL, 1) + 2
        Else
            colPL = getrownum("Colwidth", 0, MsfgPL, 2) + 1
        End If
        Call LoadSavedSchBSPL(MsfgPL, "P&L", colPL)

        ' exceptRowNum is 0 in every branch below, so both renumbering calls receive 0.
        Dim exceptRowNum As Integer
        exceptRowNum = 0
        ' The balance sheet schedules are numbered before the P&L schedules.
        Call SchBSPLReNumber(MsfgBS, exceptRowNum, "B/S", getrownum("Colwidth", 0, MsfgBS, 1) + 1)
        'Date : 20100731 : Show the SchNo at 0th ColNo for vertical TB
        If Doubledecimal = False Then
            Dim schNoStyle As String = GetOptionsGridValue(OptGrdSchNumStyle)
            Dim schSepFBS As String = GetOptionsGridValue(OptGrdSchSepBSPL)
            If UCase(schNoStyle) = "ALPHANUMERIC" Then
                exceptRowNum = 0
                'Let's make it always blank. As old value is not set properly. We'll change it to always 0. 
            Else
                If UCase(schSepFBS) = "YES" Then
                    exceptRowNum = 0
                End If
            End If
        Else
            Dim sGetSettingValStyle As String = GetOptionsGridValue(OptGrdVerticalSchNumStyle)
            Dim schSepFBS As String = GetOptionsGridValue(OptGrdVerticalSchSepBSPL)
            If UCase(sGetSettingValStyle) = "ALPHANUMERIC" Then
                exceptRowNum = 0
            Else
                If UCase(schSepFBS) = "YES" Then
                    exceptRowNum = 0
                End If
            End If
        End If
        Call SchBSPLReNumber(MsfgPL, exceptRowNum, "P&L", colPL)

        'To remove single child inner amounts from Schedule if setting is YES
        Call RearrangeSch(colPL)
        ' Single-child inner amounts are removed from the schedule only when the schedule-level
        ' option is YES.
        If UCase(Trim(GetOptionsGridValue(OptGrdSchLevel))) = "YES" Then
            Call RemoveSingleChildInnerAmount(MsfgSch)
        End If
        If Doubledecimal = True Then
            Call AddBlnkLedInSch()
        End If

        'To check if carried down row is present on later PL or not
        If Doubledecimal = False Then
            ' The check for a carried-down row applies only outside the vertical layout.
            Call CheckCarriedDownRowPL()
        End If

        'To highlight prev year column
        OldSettingVal = GetOptionsGridValue(OptGrdPrevYrView)
        ' The previous-year debit column is shaded for every row by repeating the fill over the
        ' selection. The credit column is shaded only when its width is above zero.
        If UCase(Trim(OldSettingVal)) = "YES" Then
            MsfgSch.Col = PrevSchDrCol
            MsfgSch.Row = 0
            MsfgSch.RowSel = MsfgSch.Rows - 1
            MsfgSch.FillStyle = wingridCAERPV1.FlexFillStyleConstants.flexFillRepeat
            MsfgSch.CellBackColor = ColorTranslator.FromOle(15790320)

            If MsfgSch.get_ColWidth(PrevSchCrCol) > 0 Then
                MsfgSch.Col = PrevSchCrCol
                MsfgSch.Row = 0
                MsfgSch.RowSel = MsfgSch.Rows - 1
                MsfgSch.FillStyle = wingridCAERPV1.FlexFillStyleConstants.flexFillRepeat
                MsfgSch.CellBackColor = ColorTranslator.FromOle(15790320)
            End If
        End If

        ' The result is set to True before the final layout steps, so an error after this line
        ' still returns True.
        MainPLBSPrepare = True
        fraAdjEntry.Visible = False
        ' Places fraBS_PL just below Toolbar2 by adding one twip to the toolbar's bottom and
        ' converting back to pixels.
        fraBS_PL.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Toolbar2.Height) + VB6.PixelsToTwipsY(Toolbar2.Top) + 1)
        RoundOffToRs = OldTbRoundOffSetting
        If TrialBalSetting <> "" Then
            Call GetCurSetting(frmmain.MsfgInter(0), OptGrdPrevYrView, 2, True, TrialBalSetting, False)
        End If
        ' Styles the separator column added earlier under the same condition.
        If Doubledecimal = False And ay_First_part >= 2023 Then
            Call SetVerticalLineSeperatorAppearance()
        End If

        Exit Function
' The handler restores only the rounding flag and logs the error with the function's name. A
' previous-year option switched off above stays off.
ErrHandler:
        RoundOffToRs = OldTbRoundOffSetting
        msglog(Err.Description & Space(10) & "MainPLBSPrepare", False, True)
    End Function
End Class
