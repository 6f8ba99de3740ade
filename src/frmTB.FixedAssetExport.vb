#Region "Comments"
' -------------------------------------------------------------------------------------------------------
' Purpose      : To create Trial Balance 
' 
' ------------------------------------------------------------------------------------------------------- 
#End Region

Imports Microsoft.VisualBasic
Imports System.Windows.Forms.Form
Imports AxwingridCAERPV1
Imports adodb
Imports System.ServiceModel

Partial Friend Class frmTB
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the fixed-asset schedule sheet of the Trial Balance Excel workbook. It loads the
    ''' FixedAssetChart subwindow into the shared MDIItax report grids, writes them to the sheet
    ''' with reportinexcel, and formats the sheet from the TBxlFormat.txt and TBsign.txt settings
    ''' files. It then adds the heading rows. When the chart subwindow is not found, or the schedule
    ''' is marked as not applicable for the organisation, the sheet is hidden instead.
    ''' IsFixedAssetGroup separately tests whether a trial-balance row belongs to the fixed-asset
    ''' group.
    ''' </summary>
    Private Sub exportFixdAssetSWToExcel(ByRef CurExcelSheet As Object)
        On Error GoTo ErrHandle:
        Dim Heading_lastrow As Integer
        Dim val1 As String = ""
        Dim rngcellanum2 As String
        Dim chartName As String
        Dim sShortExcelFixAssetName As String
        Dim sCIN_LLPIN As String = ""
        Dim sFARowIndex As Integer

        ' val1 is only computed for assessment years from 2017. It holds a CIN or LLPIN line built
        ' by the formula, or stays empty. An empty value later skips the extra heading row.
        If filemodule.ay_First_part >= 2017 Then
            val1 = get_result_from_formula(frmmain.msfg1, "S#$X={[MSGETVALF(SignDetails,@1.02.03.00.00.00IN5)]}E#[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>=2020)?[IF($X=)?:[IF([GETVALF(@0.01.00.00.00.00IN14)]=Domestic Company)?[CONCATSTR(CIN:,!!,$X)]:[IF([GETVALF(@0.01.00.00.00.00IN20)]=LLP)?[CONCATSTR(LLPIN:,!!,$X)]:]]]:[IF([GETVALF(@0.01.00.00.00.00IN14)]=Domestic Company)?[IF($X=)?:[CONCATSTR(CIN:,!!,$X)]]:]]")
        End If

        chartName = "FixedAssetChart"
        Dim arrNum As Integer
        ' A result of -1 means the chart subwindow does not exist. Heading_lastrow is later used
        ' as a row of frmmain.msfg1 when the subwindow is copied.
        arrNum = GetSubwindowArrayNum(chartName, Heading_lastrow)

        If arrNum <> -1 Then

            sFARowIndex = GetRowWithReservename(sFxdAsstResName, -1, False)

            If sFARowIndex <> -1 Then
                'Sch. NA for Org
                If getArgColVal(SCHCUSTNOPRINT, MSFgTrialBal.TextMatrix(sFARowIndex, 21)) = "YES" Then
                    ' The sheet is hidden and the export returns before the shared report grids
                    ' are cleared, so the grids keep their previous contents.
                    SetXlSheetVisibility(CurExcelSheet, 0)
                    Exit Sub
                End If
            End If

            ' MSFG_report and Msfg_reportmorcols are shared MDIItax grids, so they are emptied
            ' first. Their 13 columns match the A:M range the FA layout uses.
            MDIItax.MSFG_report.Clear()
            MDIItax.Msfg_reportmorcols.Clear()
            MDIItax.Msfg_reportmorcols.Rows = 1
            MDIItax.MSFG_report.Rows = 1
            MDIItax.MSFG_report.Cols = 13
            'Change_26.8.2021 starts
            If getCurBStype() = "V2" And filemodule.ay_First_part >= 2019 Then
                'Change_26.8.2021 ends
                If filemodule.ay_First_part < "2022" Then
                    ' The sheet name depends on the balance-sheet type and the year. V2 from 2019
                    ' to 2021 uses sPropPlantEquipResName, V2 from 2022 on uses a fixed title, and
                    ' every other case uses sFxdAsstResName.
                    CurExcelSheet.Name = sPropPlantEquipResName '16.4.2019
                Else
                    CurExcelSheet.Name = "Property,Plant,Intangible asset" '22.1.2022
                End If

            Else
                CurExcelSheet.Name = sFxdAsstResName
            End If

            'Change_27.6.2020 Starts
            subwindowtodatabase(frmmain.MSFGsw(arrNum), frmmain.MSFGsw(arrNum).TextMatrix(0, 1), 1, 0, 0, 0, (MDIItax.MSFG_report), (MDIItax.Msfg_reportmorcols), frmmain.msfg1.TextMatrix(Heading_lastrow, 17), 0, -1)
            'Change_27.6.2020 Ends

            MDIItax.Msfg_reportmorcols.TextMatrix(MDIItax.Msfg_reportmorcols.Rows - 1, 11) = "-"

            'Changes_13.1.2019 starts
            report_grid_to_db((MDIItax.MSFG_report), (MDIItax.Msfg_reportmorcols), 0) 'Aug11
            'Changes_13.1.2019 Ends

            'Changes_28.8.2018 starts
            ApplyNearValueRoundOffToFA(MDIItax.Msfg_reportmorcols) '14.2.2018
            'Changes_28.8.2018 ends
            sub_excel_print = True

            ' A domestic company always gets the FA layout. Other entities get FAW only when the
            ' chart's method value is WDV, ignoring case and spaces.
            If UCase(select_status) = UCase("DOMESTIC COMPANY") Then
                sShortExcelFixAssetName = "FA"
            Else
                If UCase(Trim(get_result_from_formula(frmmain.msfg1, "[MSGETVALF(FixedAssetChart,@1.00.00.00.00.00IN4)]"))) = UCase("WDV") Then
                    sShortExcelFixAssetName = "FAW"
                Else
                    sShortExcelFixAssetName = "FA"
                End If
            End If
            ' Formatting runs twice: with the "(Bfr)" prefix before reportinexcel and without it
            ' afterwards. sub_excel_print is True only across the first pass and the write.
            FormatXlUsingSettingsTxt(CurExcelSheet, 0, 0, "(Bfr)" & sShortExcelFixAssetName, (filemodule.curdir1 & "\TrialBal\" & "TBxlFormat.txt"), (MDIItax.Msfg_reportmorcols), 0, MDIItax.Msfg_reportmorcols.Rows - 1, sCIN_LLPIN, "")  '14.2.2018

            reportinexcel(CurExcelSheet, pb1, 0)
            sub_excel_print = False
            FormatXlUsingSettingsTxt(CurExcelSheet, 0, 0, sShortExcelFixAssetName, (filemodule.curdir1 & "\TrialBal\" & "TBxlFormat.txt"), (MDIItax.Msfg_reportmorcols), 0, MDIItax.Msfg_reportmorcols.Rows - 1, sCIN_LLPIN, "")  '14.2.2018


            If sShortExcelFixAssetName = "FA" Or sShortExcelFixAssetName = "FAG" Then
                ' The FA layout spans columns A to M (13 columns), so the heading fills A1:M1. The
                ' WDV layout fills only A1:H1.
                CurExcelSheet.Range("A1:M1").value = Trim(getHeadingValue) 'Aug11
            Else
                CurExcelSheet.Range("A1:H1").value = Trim(getHeadingValue) 'Aug11
            End If

            ' -4121 shifts cells down. This opens row 2 for the Note or Sch. caption written in
            ' the loop below.
            CurExcelSheet.rows("2:2").Insert(Shift:=-4121)


            ' Only the first schedule row whose organisation number is flagged for fixed assets
            ' writes the caption, because the loop exits after it.
            For i = 0 To MsfgSch.Rows - 1
                If getArgColVal(sFxdAsstResName, Trim(MsfgSch.TextMatrix(i, SchOrgNumCol))) = "YES" Then
                    'changes_06.04.2018
                    CurExcelSheet.Cells(2, 2).WrapText = False

                    'Change_26.8.2021 starts
                    If (getCurBStype = "V2" And filemodule.ay_First_part >= 2019) Then
                        'Change_26.8.2021 ends
                        If filemodule.ay_First_part < "2022" Then
                            CurExcelSheet.Cells(2, 2).value = "Note. " & Trim(MsfgSch.TextMatrix(i, SchNumCol)) & "-" & sPropPlantEquipResName 'changes_06.04.2018
                        Else
                            CurExcelSheet.Cells(2, 2).value = "Note. " & Trim(MsfgSch.TextMatrix(i, SchNumCol)) & "-Property, Plant & Equipment and Intangible assets" '22.1.2022
                        End If
                    Else
                        CurExcelSheet.Cells(2, 2).value = "Sch. " & Trim(MsfgSch.TextMatrix(i, SchNumCol)) & "-" & sFxdAsstResName 'changes_06.04.2018
                    End If
                    'changes_06.04.2018
                    CurExcelSheet.Cells(2, 2).Font.Bold = True
                    'changes_06.04.2018
                    CurExcelSheet.Cells(2, 2).HorizontalAlignment = xlLeft
                    Exit For
                End If
            Next i
            'Change_12.7.2019 starts
            CurExcelSheet.Cells(6, 4).value = "," & CurExcelSheet.Cells(6, 4).value
            ' The comma added to D6 is removed again by this Replace. LookAt 2 matches partial
            ' text, so every comma in D6 down to the last used row of column M is stripped.
            CurExcelSheet.Range("D6:M" & CStr(get_TextUsedRangeRowCol(CurExcelSheet, False, False, True, False))).Replace(What:=",", Replacement:="", LookAt:=2, SearchOrder:=1, MatchCase:=False)
            'Change_12.7.2019 ends
            rngcellanum2 = MDIItax.Msfg_reportmorcols.Rows
            FormatXlUsingSettingsTxt(CurExcelSheet, MDIItax.Msfg_reportmorcols.Rows, 0, sShortExcelFixAssetName, (filemodule.curdir1 & "\TrialBal\" & "TBsign.txt"), (MDIItax.Msfg_reportmorcols), 0, MDIItax.Msfg_reportmorcols.Rows - 1, sCIN_LLPIN, "")
            CurExcelSheet.rows(rngcellanum2 & ":" & CStr(get_TextUsedRangeRowCol(CurExcelSheet, False, False, True, False) - get_TextUsedRangeRowCol(CurExcelSheet, True, False, False, False) + 1)).WrapText = False

            'Changes_3.7.2018 starts
            If filemodule.ay_First_part >= 2017 Then ' Change_08_07_2016
                If val1 <> "" Then
                    ' A second row is inserted at row 2, which pushes the caption to row 3. The
                    ' CIN/LLPIN line is then merged across as many columns as the merged heading
                    ' in A1.
                    CurExcelSheet.rows("2").Insert(Shift:=-4121)
                    CurExcelSheet.Cells(2, 1).value = val1
                    CurExcelSheet.Cells(2, 1).Font.Bold = True
                    CurExcelSheet.Cells(2, 1).HorizontalAlignment = xlCenter

                    'Changes_4.12.2018
                    ExcelCellMerge(CurExcelSheet.Application, CurExcelSheet.Range(CurExcelSheet.Cells(2, 1), CurExcelSheet.Cells(2, CurExcelSheet.Cells(1, 1).MergeArea.columns.count)))
                End If
            End If
            'Changes_3.7.2018 ends
            Call SetPageBreakForSignDet(CurExcelSheet, frmmain.MSFGsw(arrNum).Rows, 13)

        Else
            ' The chart subwindow is absent, so the sheet is hidden rather than left empty.
            SetXlSheetVisibility(CurExcelSheet, 0)
        End If
        Exit Sub
ErrHandle:
        ' The error is logged with the method name and the sub ends. The sheet keeps whatever was
        ' written before the failure.
        msglog(Err.Description & Space(10) & "exportFixdAssetSWToExcel", False, True)

    End Sub


    ''' <summary>
    ''' Returns True only when column 19 of the trial-balance row found for tbIndex and strArg
    ''' equals the fixed-asset reserve name, ignoring case and surrounding spaces. Otherwise it
    ''' keeps the default False, including when an error is logged before the assignment.
    ''' </summary>
    Private Function IsFixedAssetGroup(ByRef tbIndex As String, ByRef strArg As String) As Boolean
        On Error GoTo ErrHandle:
        Dim i As Integer
        Dim sFixedAssetName As String = sFxdAsstResName
        i = FindIndexInTB(MSFgTrialBal, tbIndex, strArg)
        If UCase(Trim(MSFgTrialBal.TextMatrix(i, 19))) = UCase(Trim(sFixedAssetName)) Then
            IsFixedAssetGroup = True
        End If
        Exit Function
ErrHandle:
        msglog(Err.Description & Space(10) & "IsFixedAssetGroup", False, True)
    End Function

End Class
