' Totals P&L grid rows for a section and appends schedule rows to the schedule grid for one
' trial-balance row. PL_total sums current amounts as they stand. For previous-year amounts it
' subtracts a row's value when its argument column marks LESS as YES. PL_BS_Sch reads the row's
' main head to choose a schedule class tag and title, and adds a header block only when no row in
' the grid already carries that tag. It then adds the tagged item row and passes the details to
' one of four schedule writers chosen by the options grid, returning the last trial-balance row
' consumed. Both procedures log errors through msglog instead of raising them.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Imports AxwingridCAERPV1
Partial Friend Class frmTB
    Inherits System.Windows.Forms.Form
#Region "Procedure Declaration"

    ''' <summary>
    ''' The four totals are outputs and are reset to zero first, so a strt_sec of zero returns all
    ''' zeros. The range strt_sec to end_sec is inclusive. For example, two rows with previous debit
    ''' 100 (no LESS) and 30 (LESS=YES) give Prevtotal_dr = 100 - 30 = 70.
    ''' </summary>
    Private Sub PL_total(ByRef strt_sec As Integer, ByRef end_sec As Integer, ByRef total_dr As Double, ByRef total_cr As Double, ByRef Prevtotal_dr As Double, ByRef Prevtotal_cr As Double)
        On Error GoTo ErrHandler
        Dim i As Integer
        total_dr = 0
        total_cr = 0
        Prevtotal_cr = 0
        Prevtotal_dr = 0
        Dim strarg As String
        If strt_sec <> 0 Then
            For i = strt_sec To end_sec
                ' Val returns 0 for blank or non-numeric cells, so empty rows add nothing.
                total_dr = total_dr + Val(MsfgPL.get_TextMatrix(i, PLMainamtCol1))
                total_cr = total_cr + Val(MsfgPL.get_TextMatrix(i, PLMainamtCol2))

                strarg = "LESS"
                ' The LESS flag is compared trimmed and upper-cased, so "yes" and " Yes " also
                ' subtract. Debit and credit sides each read their own argument column.
                If UCase(Trim(getArgColVal(strarg, MsfgPL.get_TextMatrix(i, PLArgCol1)))) = "YES" Then
                    Prevtotal_dr = Prevtotal_dr - Val(MsfgPL.get_TextMatrix(i, PLPrevAmtCol1))
                Else
                    Prevtotal_dr = Prevtotal_dr + Val(MsfgPL.get_TextMatrix(i, PLPrevAmtCol1))
                End If

                strarg = "LESS"
                If UCase(Trim(getArgColVal(strarg, MsfgPL.get_TextMatrix(i, PLArgCol2)))) = "YES" Then
                    Prevtotal_cr = Prevtotal_cr - Val(MsfgPL.get_TextMatrix(i, PLPrevAmtCol2))
                Else
                    Prevtotal_cr = Prevtotal_cr + Val(MsfgPL.get_TextMatrix(i, PLPrevAmtCol2))
                End If
            Next i
        End If
        Exit Sub
' On error the outputs keep the partial sums built up to the failing row.
ErrHandler:
        msglog(Err.Description & Space(10) & "PL_total", False, True)
    End Sub


    '----Added to newly develop PL Schedule. - 19.02.07
    Private Function PL_BS_Sch(ByVal TB_Row As Integer, ByVal SchOrg_Num As Integer, ByVal typestr As String, ByVal typeCol As String, ByVal StrAmount As String, ByVal ShowNegative As String, ByVal StrOldAmount As String) As Integer
        ' Returned from both the normal path and the error handler, so it stays 0 when no writer
        ' branch runs.
        Dim RetRecount_Row As Integer
        On Error GoTo ErrHandler
        Dim str As String
        Dim wingridrow As Integer
        Dim sMainHead As String
        Dim sFxdAsstName As String
        Dim isNameFound As Boolean
        Dim sPlBSCodeForSch As String
        Dim sPlBusinessCase As String
        Dim iPrcParam4 As String

        Dim NarrText As String
        Dim NarrOpt As String
        Dim ColIndex As Integer

        'Code to add the PL Schedule
        '-------Added to newly develop PL schedule
        sPlBSCodeForSch = getCurBStype()

        Dim sSchClass As String = "", SchStyle As String = ""

        ' Column 11 holds the trial-balance index, and the text before its first dot is the main
        ' head. For example, "4.012" gives 4 (liabilities). If the prefix is not numeric, CDbl
        ' below raises an error and control goes to the error handler.
        sMainHead = MSFgTrialBalAdj.get_TextMatrix(TB_Row, 11)
        If InStr(1, sMainHead, ".") > 0 Then
            sMainHead = Mid(sMainHead, 1, InStr(1, sMainHead, ".") - 1)
        Else
            sMainHead = Val(sMainHead)
        End If

        iPrcParam4 = GetOptionsGridValue(OptGrdPLHeading)

        ' Heads other than 3 to 6 leave both sSchClass and SchStyle empty. InStr with an empty
        ' search string returns the start position, so an empty class matches the first existing
        ' grid row.
        Select Case CDbl(sMainHead)
            Case 3 'Assets
                sSchClass = "#" & SCHHEAD & "$ASSET|"
                ' getCurBStype decides the wording: V1 and V2 use their own titles, and any other
                ' value takes the generic title.
                If sPlBSCodeForSch = "V1" Then
                    SchStyle = "Schedules to Application of funds as at 31st March " & ay_First_part
                Else
                    If sPlBSCodeForSch = "V2" Then
                        SchStyle = "Notes to Assets as at 31st March " & ay_First_part
                    Else
                        SchStyle = "Schedules to Assets as at 31st March " & ay_First_part
                    End If
                End If

            Case 4 ' Liabilities
                sSchClass = "#" & SCHHEAD & "$LIAB|"
                If sPlBSCodeForSch = "V1" Then
                    SchStyle = "Schedules to Sources of funds as at 31st March " & ay_First_part
                Else
                    If sPlBSCodeForSch = "V2" Then
                        SchStyle = "Notes to Equity and Liabilities as at 31st March " & ay_First_part
                    Else
                        SchStyle = "Schedules to Liabilities as at 31st March " & ay_First_part
                    End If
                End If

            Case 5, 6 'PL
                sSchClass = "#" & SCHHEAD & "$P&L|"

                ' Below code is added on 07-07-2011 for scheduling of ind-ac statements.

                If sPlBSCodeForSch = "V2" Then
                    SchStyle = "Notes to P&L Statement as on 31st March " & ay_First_part
                Else
                    If sPlBSCodeForSch = "V1" Then
                        SchStyle = "Schedules to P&L Statement as on 31st March " & ay_First_part
                    Else
                        ' For other statement types the P&L title depends on the heading option.
                        ' An unmatched heading leaves SchStyle empty.
                        If UCase(Trim(iPrcParam4)) = "PROFIT & LOSS ACCOUNT" Then
                            SchStyle = "Schedules to P&L A/c as on 31st March " & ay_First_part
                        ElseIf UCase(Trim(iPrcParam4)) = "INCOME & EXPENDITURE A/C" Then 'added else condition for not scheduling I and E a/c
                            SchStyle = "Schedules to I&E A/c as on 31st March " & ay_First_part
                        End If
                    End If
                End If

        End Select

        isNameFound = False
        ' Scans every schedule row, so a class gets its header only once, however many items
        ' follow.
        For wingridrow = 0 To MsfgSch.Rows - 1
            If InStr(1, Trim(MsfgSch.get_TextMatrix(wingridrow, SchOrgNumCol)), sSchClass) > 0 Then '-- to check that in each page header is available. once it found at least one head for sch_class.001  then exit to add line down for schedule.
                isNameFound = True
                Exit For
            End If
        Next wingridrow

        If Not isNameFound Then 'To Add Schedule Head in SchOgnum if it is not found for the corresponding SchOgnum
            ' The title is written into every column from SchDespCol onward so the merged row
            ' shows the same text in every cell it spans.
            MsfgSch.AddItem("")
            MsfgSch.set_TextMatrix(MsfgSch.Rows - 1, SchOrgNumCol, sSchClass) ' sSchClass,007 add header above the schedule 
            MsfgSch.set_TextMatrix(MsfgSch.Rows - 1, SchTypeCol, typestr)
            For ColIndex = SchDespCol To MsfgSch.Cols - 1 '007 add schedule name in schorgnum and style
                MsfgSch.Row = MsfgSch.Rows - 1
                MsfgSch.set_TextMatrix(MsfgSch.Rows - 1, ColIndex, SchStyle)
                MsfgSch.Col = ColIndex
                MsfgSch.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignCenterCenter
            Next
            MsfgSch.Row = MsfgSch.Rows - 1
            MsfgSch.RowSel = MsfgSch.Rows - 1
            MsfgSch.set_MergeRow(MsfgSch.Row, True) 'Added on of 002
            MsfgSch.set_RowHeight(MsfgSch.Rows - 1, 400)
            MsfgSch.Col = SchDespCol
            MsfgSch.ColSel = MsfgSch.Cols - 1
            ' Repeat fill makes the next format calls cover the whole selected range. The style is
            ' reset to single afterwards so later formatting touches only one cell.
            MsfgSch.FillStyle = wingridCAERPV1.FlexFillStyleConstants.flexFillRepeat
            MsfgSch.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignCenterCenter
            MsfgSch.CellFontBold = True
            MsfgSch.CellForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
            MsfgSch.FillStyle = wingridCAERPV1.FlexFillStyleConstants.flexFillSingle 'Added on 001
            'Add Scalefactor only for Verticals ,this is repetative condition of schedule style we can reuse
            If IsTBvertical() And ay_First_part >= "2022" And UCase(filemodule.select_status) = "DOMESTIC COMPANY" Then
                'Scale factor is added only for vertical TB from 2022 onwards
                Dim strRoundOffOpg As String

                '''' This Part will be used to add scale factor in all pages of schedule when new page is added, 
                '''' this part add data in next row of Schedule's Header.
                strRoundOffOpg = getScaleFactorString()

                '--![007]---
                MsfgSch.AddItem("")
                ' The scale-factor row is filled from column 0 rather than SchDespCol, so it spans
                ' the full width, right-aligned beneath the header.
                For ColIndex = 0 To MsfgSch.Cols - 1

                    MsfgSch.set_TextMatrix(MsfgSch.Rows - 1, ColIndex, "(" & strRoundOffOpg & ")")
                    MsfgSch.Row = MsfgSch.Rows - 1
                    MsfgSch.Col = ColIndex
                    MsfgSch.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignRightCenter
                Next


                MsfgSch.Row = MsfgSch.Rows - 1

                MsfgSch.set_MergeRow(MsfgSch.Row, True) 'Added for 003

                MsfgSch.set_RowHeight(MsfgSch.Rows - 1, 400)
                MsfgSch.Col = 0
                MsfgSch.ColSel = MsfgSch.Cols - 1
                MsfgSch.FillStyle = wingridCAERPV1.FlexFillStyleConstants.flexFillRepeat
                MsfgSch.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignRightCenter
                MsfgSch.CellFontBold = True

                MsfgSch.CellForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)

                MsfgSch.FillStyle = wingridCAERPV1.FlexFillStyleConstants.flexFillSingle 'Added on 001
            End If


            ' LoadSchDesign runs only when a new header was added.
            LoadSchDesign(typestr)
        End If

        'add the tb_Index at sch_org_num columns
        'code modified because sch_org_num should contains only numeric no and Other MsgBox Info.
        MsfgSch.AddItem("")
        ' Tags take the form #key$value|, and later tags are appended in the same form. For
        ' example, SchOrg_Num 7 gives "#" & SCHORGNUM & "$7|".
        MsfgSch.set_TextMatrix(MsfgSch.Rows - 1, SchOrgNumCol, "#" & SCHORGNUM & "$" & SchOrg_Num & "|")

        'Appending DONOT schedule custom option with indexno
        sPlBusinessCase = SCHCUSTNOPRINT 'constant added to reduce Ambiguity 16.04.07
        ' Any non-blank value for the no-print key in argument column 21 appends a YES flag.
        If Trim(getArgColVal(sPlBusinessCase, MSFgTrialBalAdj.get_TextMatrix(TB_Row, 21))) <> "" Then
            MsfgSch.set_TextMatrix(MsfgSch.Rows - 1, SchOrgNumCol, MsfgSch.get_TextMatrix(MsfgSch.Rows - 1, SchOrgNumCol) & "#" & SCHCUSTNOPRINT & "$YES" & "|")
        End If

        MsfgSch.set_TextMatrix(MsfgSch.Rows - 1, SchTBIndexCol, MSFgTrialBalAdj.get_TextMatrix(TB_Row, 11))

        'add the desc.
        'code modified not to add the desc. directly
        MsfgSch.set_TextMatrix(MsfgSch.Rows - 1, SchTypeCol, typestr)
        'Add HEAD to Schedules
        iPrcParam4 = Replace(MSFgTrialBalAdj.get_TextMatrix(TB_Row, 6), "+", "", 1, 1)
        ' The first "+" anywhere in the description is removed, then a leading "-" if present. For
        ' example, "-Rent" becomes "Rent".
        If InStr(1, Trim(iPrcParam4), "-") = 1 Then iPrcParam4 = Replace(iPrcParam4, "-", "", 1, 1)
        MsfgSch.set_TextMatrix(MsfgSch.Rows - 1, SchDespCol, Trim(iPrcParam4))
        ' Repeat fill, with the full row selected below, makes the bold, grey background and text
        ' colour cover every column of the item row.
        MsfgSch.FillStyle = wingridCAERPV1.FlexFillStyleConstants.flexFillRepeat
        'changes for the appended desc.
        MsfgSch.Row = MsfgSch.Rows - 1
        MsfgSch.RowSel = MsfgSch.Rows - 1
        MsfgSch.Col = 0
        MsfgSch.ColSel = MsfgSch.Cols - 1
        MsfgSch.CellFontBold = True

        MsfgSch.CellBackColor = System.Drawing.ColorTranslator.FromOle(&HF0F0F0)

        MsfgSch.CellForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
        NarrText = getArgColVal("NARRTEXT", Trim(MSFgTrialBalAdj.get_TextMatrix(TB_Row, 21)))
        NarrOpt = getArgColVal("NARROPT", Trim(MSFgTrialBalAdj.get_TextMatrix(TB_Row, 21)))
        ' Narration tags are appended only when both the text and the option are present.
        If Trim(NarrText) <> "" And Trim(NarrOpt) <> "" Then
            MsfgSch.set_TextMatrix(MsfgSch.Rows - 1, SchOrgNumCol, MsfgSch.get_TextMatrix(MsfgSch.Rows - 1, SchOrgNumCol) & "#NARRTEXT$" & NarrText & "|#NARROPT$" & NarrOpt & "|")
        End If

        'For scheduling Fixed Asset (Intangible)-----added on 08/06/2013
        sFxdAsstName = sFxdAsstResName
        ' When column 19 names the fixed-asset schedule, the row is only flagged. No detail writer
        ' runs and no trailing blank row is added.
        If UCase(Trim(MSFgTrialBalAdj.get_TextMatrix(TB_Row, 19))) = UCase(Trim(sFxdAsstName)) Then
            str = MSFgTrialBalAdj.get_TextMatrix(TB_Row, 11)
            MsfgSch.set_TextMatrix(MsfgSch.Rows - 1, SchOrgNumCol, MsfgSch.get_TextMatrix(MsfgSch.Rows - 1, SchOrgNumCol) & "#" & sFxdAsstName & "$YES" & "|")

            ' Walks forward while each index starts with this row's index. For example, with str
            ' "3.005" and rows 3.005, 3.005.01, 3.006, the loop stops on the third row and returns
            ' the second. If every remaining row matches, the loop ends at Rows and Rows - 1 is
            ' returned.
            For wingridrow = TB_Row To MSFgTrialBalAdj.Rows - 1

                If (Mid(MSFgTrialBalAdj.get_TextMatrix(wingridrow, 11), 1, Len(str)) <> str) Then
                    Exit For
                End If
            Next wingridrow

            PL_BS_Sch = wingridrow - 1

            Exit Function
        End If
        'End of fixed asset scheduling---------------------------------------------------------------------------------------------------------
        iPrcParam4 = UCase(GetOptionsGridValue(OptGrdSchStyle))

        ' Style and level options pick one of four writers, and each returns the last
        ' trial-balance row it consumed. Option values outside these pairs leave RetRecount_Row at
        ' 0.
        If iPrcParam4 = "SEPARATE COLUMNS" Then
            If UCase(Trim(GetOptionsGridValue(OptGrdSchLevel))) = "YES" Then
                RetRecount_Row = SchDRCRLevel2(TB_Row, typestr, typeCol, StrAmount, StrOldAmount)
            Else
                If UCase(Trim(GetOptionsGridValue(OptGrdSchLevel))) = "NO" Then
                    RetRecount_Row = SchDRCRLevel1(TB_Row, typestr, typeCol, StrAmount, StrOldAmount)
                End If
            End If

        ElseIf iPrcParam4 = "SINGLE COLUMN" Then
            'add typestr and amount here.
            If UCase(Trim(GetOptionsGridValue(OptGrdSchLevel))) = "YES" Then
                RetRecount_Row = SchSingleLevel2(TB_Row, typestr, typeCol, StrAmount, ShowNegative, StrOldAmount)
            Else
                If UCase(Trim(GetOptionsGridValue(OptGrdSchLevel))) = "NO" Then
                    RetRecount_Row = SchSingleLevel1(TB_Row, typestr, typeCol, StrAmount, ShowNegative, StrOldAmount)
                End If
            End If

        End If

        ' A spacer row carrying only the type follows each scheduled item.
        MsfgSch.AddItem("")
        MsfgSch.set_TextMatrix(MsfgSch.Rows - 1, SchTypeCol, typestr)


        PL_BS_Sch = RetRecount_Row
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "PL_BS_Sch", False, True)
        ' Returns the writer's row if it finished before the error, otherwise 0.
        PL_BS_Sch = RetRecount_Row
    End Function
	
#End Region 
End Class
