' Exports the GST data-entry values for each month of the assessment year, April to March, into
' Excel, either into a new workbook or after the last sheet of a workbook the caller passes in.
' For each month it finds the row coded "9.80.MM.00.00.00" in frmmain.msfg1, reads a sub-grid
' index from column 17 and hands that MSFGsw grid to ExportDataEntryValuesToExcel with a month
' label; msfgswindex holds that index during the call and is reset to -1 afterwards. A normal
' export then uses the marker text in row 1 of each sheet to add total rows and headers, and
' deletes that row. An amendments export instead merges every new sheet flagged
' "AMENDMENTSDATAEXISTS" into one "Amendments" sheet.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Collection
Imports Scripting

Imports AXWINGRDLib
Partial Module modFunction3
    '======================================================================================
    Public Sub export_gst_allmonths(Optional ByVal amendmentsexport As Boolean = False, Optional ByRef wkbk As Object = Nothing)

        ' Any runtime error jumps to the handler, which shows message 1908 and logs the error; the
        ' progress form is closed there.
        On Error GoTo ErrHandler
        Dim rowindex As Integer, wssindex As Integer, monstr As String
        Dim i As Integer, newrowindex As Integer, wsindex As Integer


        Dim AppXls As Object, wks As Object, oldaplcnt As Integer, newaplcnt As Integer
        Dim firstmon As String
        Dim head As String, expcomment As String, BGColor As Double
        firstmon = ""

        Dim ContRange As Object, totalindex As Integer, wsind As Integer, monbreakup As Boolean, rowgap As Integer, totalfound As Boolean


        Dim ret_grace_str As String
        head = GetGlobalConstantValue("GSTRAllMonthExportGroups", "")
        ' The group list starts as a global constant and is then passed through getArgColVal,
        ' keyed by the value of the GSTR9/9A caption formula on msfg1.
        head = getArgColVal(get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GC_GSTR9_9A_CAPTION", "")), head)
        If frmmain.ChkArray(9).CheckState = CheckState.Checked And Trim(frmmain.txtname(18).Text) <> "" And ay_First_part <= 2020 Then
            If (ay_First_part < 2020 Or amendmentsexport = True) Then
                ' firstmon is the text before the first "-" in txtname(18); for example "Jul-Sep"
                ' gives "Jul". With no "-", InStr returns 0, the Mid length becomes -1 and the
                ' resulting error goes to the handler.
                firstmon = Mid(Trim(frmmain.txtname(18).Text), 1, InStr(1, Trim(frmmain.txtname(18).Text), "-") - 1)
            End If
        Else
            ' A quarterly return starts its labels at "Apr", but again only for years before 2020
            ' or an amendments export.
            If UCase(Trim(get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GST_QUATER_IDENTITY", "")))) = "QUATERLY" Then
                If (ay_First_part < 2020 Or amendmentsexport = True) Then
                    firstmon = "Apr"
                End If
            End If
        End If
        If wkbk Is Nothing Then
            ' A new workbook is created with exactly one sheet; the old SheetsInNewWorkbook value
            ' is restored near the end of the sub and in the handler.
            Call CreateExcelappObject(AppXls)
            oldaplcnt = AppXls.SheetsInNewWorkbook
            AppXls.SheetsInNewWorkbook = 1
            AppXls.ScreenUpdating = False
            wkbk = AppXls.Workbooks.add
            wks = wkbk.Worksheets(1)
        Else
            ' The caller's workbook is written from its last sheet, and wsindex records the sheet
            ' count so the amendments merge knows which sheets are new.
            AppXls = wkbk.Application
            AppXls.ScreenUpdating = False
            wsindex = wkbk.Worksheets.count
            wks = wkbk.Worksheets(wsindex)
        End If
        ' Excel version 12 or later gets the first fill colour for total rows, and older versions
        ' get the second.
        If wks.Application.version >= 12 Then
            BGColor = 15921906
        Else
            BGColor = 12632256
        End If


        If amendmentsexport = False Then
            If IsFormLoaded("frmfbt", "") Then
                ' frmfbt.AfterClosingProcess runs only when backtomainwindow(False) returns True.
                If frmfbt.backtomainwindow(False) Then frmfbt.AfterClosingProcess()
            End If
        End If
        With frmReport.pbar_frm1(0)
            .Visible = True
            .Maximum = 12
            .Value = 0
        End With
        ShowPBar_PaperEret = 2
        frmReport.Label6.Text = "Data is being exported to excel. Please wait..."
        frmReport.Label2(3).Visible = False
        frmReport.fraform1.Visible = True
        frmReport.Visible = True
        For wsind = 1 To 2
            totalindex = 0
            ' Pass 2 always runs, but pass 1 runs only when getArgColVal finds a non-blank entry
            ' for ay_First_part in the lookup string. Only pass 1 sends monbreakup = True.
            If wsind = 2 Or Trim(getArgColVal(CStr(ay_First_part), "#2020$GSTR1_CRDR_NonRecon^Aug,GSTR1_CRDR^Aug|#2021$GSTR1_HSN^May|")) <> "" Then

                If wsind = 1 Then monbreakup = True Else monbreakup = False
                For i = 4 To 12
                    totalindex = totalindex + 1
                    If firstmon <> "" And Val(RetrunMonthNumber(firstmon)) >= 4 And i >= Val(RetrunMonthNumber(firstmon)) Then
                        ' The label spans up to three months ending at month i. If the first-month
                        ' number is 7, then i = 8 gives 6 < 7 and starts at firstmon, while i = 9
                        ' starts at month 7. The year part is Mid(AssYear, 3, InStr - 3):
                        ' "2017-2018" gives "17". The leading apostrophe makes Excel keep the
                        ' label as text.
                        monstr = "'" & IIf((i - 2) < Val(RetrunMonthNumber(firstmon)), firstmon, getmonthfromnumber(i - 2, False)) & " - " & getmonthfromnumber(i, False) & " " & Mid(AssYear, 3, InStr(1, AssYear, "-") - 3)
                    Else
                        monstr = "'" & getmonthfromnumber(i, False) & " - " & Mid(AssYear, 3, InStr(1, AssYear, "-") - 3)
                    End If

                    ' Months are zero-padded to two digits: i = 4 gives "9.80.04.00.00.00" and i =
                    ' 10 gives "9.80.10.00.00.00".
                    ret_grace_str = Replace("9.80.$M$.00.00.00", "$M$", IIf(i < 10, "0" & i, i))
                    newrowindex = searchforindex(frmmain.msfg1, ret_grace_str, 0, 0, False, 0, "")
                    If newrowindex > 0 Then
                        ' The sub-grid index is the number after the "+" in column 17; for example
                        ' "x+3" gives 3. A month with no matching row, or with no "+", is skipped,
                        ' but the progress bar still advances.
                        newaplcnt = InStr(1, Trim(frmmain.msfg1.TextMatrix(newrowindex, 17)), "+")
                        If newaplcnt > 0 Then
                            wssindex = Val(Mid$(Trim(frmmain.msfg1.TextMatrix(newrowindex, 17)), newaplcnt + 1))
                            msfgswindex = wssindex
                            Call ExportDataEntryValuesToExcel(frmmain.MSFGsw(wssindex), wks, False, frmReport.pbar_frm1(1), False, "", -1, "", "", False, True, "", monstr, head, "", amendmentsexport, monbreakup, i, "")
                        End If
                    End If
                    Call IncrmtProgressBar(frmReport.pbar_frm1(0), 1, frmReport.lblpercent)
                Next i
                For i = 1 To 3
                    totalindex = totalindex + 1
                    If firstmon <> "" And (i >= Val(RetrunMonthNumber(firstmon)) Or Val(RetrunMonthNumber(firstmon)) > 3) Then
                        ' When the first month number is above 3, the January to March labels
                        ' start at month 1. The year part is the text from three characters after
                        ' the "-": "2017-2018" gives "18".
                        monstr = "'" & IIf((i - 2) < Val(RetrunMonthNumber(firstmon)), IIf(Val(RetrunMonthNumber(firstmon)) > 3, getmonthfromnumber(1, False), firstmon), getmonthfromnumber(i - 2, False)) & " - " & getmonthfromnumber(i, False) & " " & Mid(AssYear, InStr(1, AssYear, "-") + 3)
                    Else
                        monstr = "'" & getmonthfromnumber(i, False) & " - " & Mid(AssYear, InStr(1, AssYear, "-") + 3)
                    End If
                    ret_grace_str = Replace("9.80.$M$.00.00.00", "$M$", "0" & i)
                    newrowindex = searchforindex(frmmain.msfg1, ret_grace_str, 0, 0, False, 0, "")
                    If newrowindex > 0 Then
                        newaplcnt = InStr(1, Trim(frmmain.msfg1.TextMatrix(newrowindex, 17)), "+")
                        If newaplcnt > 0 Then
                            wssindex = Val(Mid$(Trim(frmmain.msfg1.TextMatrix(newrowindex, 17)), newaplcnt + 1))
                            msfgswindex = wssindex
                            Call ExportDataEntryValuesToExcel(frmmain.MSFGsw(wssindex), wks, False, frmReport.pbar_frm1(1), False, "", -1, "", "", False, True, "", monstr, head, "", amendmentsexport, monbreakup, i, "")
                        End If
                    End If
                    Call IncrmtProgressBar(frmReport.pbar_frm1(0), 1, frmReport.lblpercent)
                Next i
            End If
        Next wsind
        ' If the workbook still has only one sheet, it is closed without saving and message 1907
        ' is shown.
        If wkbk.Worksheets.count > 1 Then
            'Checking Rows for formatting
            If amendmentsexport = False Then
                wkbk.Activate()
                AppXls.DisplayAlerts = False
                ' Deleting the workbook's first sheet with alerts off suppresses Excel's
                ' confirmation prompt.
                wkbk.Worksheets(1).delete
                AppXls.DisplayAlerts = True
                For i = 1 To wkbk.Worksheets.count
                    totalfound = False
                    ' The difference of the two get_TextUsedRangeRowCol results plus one is used
                    ' as the last data row, so totals go at newrowindex + 1.
                    newrowindex = get_TextUsedRangeRowCol(wkbk.Worksheets(i), False, False, True, False) - get_TextUsedRangeRowCol(wkbk.Worksheets(i), True, False, False, False) + 1
                    With wkbk.Worksheets(i)
                        .columns(1).columnwidth = 20
                    End With
                    ' Although it is named rowindex, this variable walks across columns, reading
                    ' the marker text in row 1 of each.
                    For rowindex = 2 To get_TextUsedRangeRowCol(wkbk.Worksheets(i), False, False, False, True) - get_TextUsedRangeRowCol(wkbk.Worksheets(i), False, True, False, False) + 1
                        If UCase(Trim(wkbk.Worksheets(i).Cells(1, rowindex).value)) = "TOTALCOL" Then
                            totalfound = True
                            With wkbk.Worksheets(i).Cells(newrowindex + 1, rowindex)
                                ' SUBTOTAL(9, …) sums rows 1 to newrowindex of the column and
                                ' ignores the marker text in row 1. Excel adjusts the reference
                                ' when row 1 is deleted later.
                                .value = "=SUBTOTAL(9," & wkbk.Worksheets(i).Range(wkbk.Worksheets(i).Cells(1, rowindex), wkbk.Worksheets(i).Cells(newrowindex, rowindex)).address & ")"
                            End With
                        End If
                        If totalfound = True Then
                            ' The "Total" label and formatting run from column A to the LASTCOL
                            ' column, and only on a sheet where a TOTALCOL column has already been
                            ' seen.
                            If UCase(Trim(wkbk.Worksheets(i).Cells(1, rowindex).value)) = "LASTCOL" Then
                                wkbk.Worksheets(i).Cells(newrowindex + 1, 1).value = "Total"
                                With wkbk.Worksheets(i).Range(wkbk.Worksheets(i).Cells(newrowindex + 1, 1), wkbk.Worksheets(i).Cells(newrowindex + 1, rowindex))
                                    .Font.Bold = True
                                    .Interior.color = BGColor
                                End With
                            End If
                        End If
                    Next rowindex
                    If AssYear = "2017-2018" Then
                        If Trim(wkbk.Worksheets(i).Cells(1, 2).value) = "GSTR4_Turnover" Then
                            wkbk.Worksheets(i).Cells(newrowindex + 2, 1).value = "Note: Rows containing Amendment details are not exported."
                            wkbk.Worksheets(i).Cells(newrowindex + 2, 1).Font.Bold = True
                        End If
                    End If
                    If UCase(Trim(wkbk.Worksheets(i).Cells(1, 1).value)) = "FXD" Then
                        If (ay_First_part >= 2020) Then
                            wkbk.Worksheets(i).Cells(2, 1).value = "Month"
                            expcomment = "YES"
                            ' expcomment is passed to MsgWelrezo with message 2174 and then
                            ' becomes the text of the comment on A2.
                            Call MsgWelrezo("2174", "", "", expcomment)
                            wkbk.Worksheets(i).Range(excelcol(1) & 2).AddComment(expcomment)
                        Else
                            wkbk.Worksheets(i).Cells(2, 1).value = "Month / Quarter and year"
                        End If
                    End If
                    ' Deleting row 1 must come last, because every check above reads its markers.
                    wkbk.Worksheets(i).rows(1).EntireRow.delete
                Next i
                wkbk.Worksheets(1).Activate()
                AppXls.Visible = True
            Else
                If wkbk.Worksheets.count > wsindex Then
                    AppXls.DisplayAlerts = False
                    i = wsindex + 2
                    ' Sheet wsindex + 2 is always examined and then deleted, so each following
                    ' sheet moves into that position until only wsindex + 1 sheets remain.
                    Do While wkbk.Worksheets.count > wsindex + 1
                        If UCase(Trim(wkbk.Worksheets(i).Cells(1, 3).value)) = "AMENDMENTSDATAEXISTS" Then
                            wkbk.Worksheets(i).rows(1).EntireRow.delete
                            ' The used rows of the flagged sheet are cut and inserted below the
                            ' used rows of sheet wsindex + 1, using Shift -4121 (xlShiftDown).
                            ' They go two rows below, or straight after when the target has only
                            ' one used row. The target is then flagged in C1.
                            ContRange = wkbk.Worksheets(i).Range(wkbk.Worksheets(i).rows(1), wkbk.Worksheets(i).rows(get_TextUsedRangeRowCol(wkbk.Worksheets(i), False, False, True, False)))
                            ContRange.cut()

                            If get_TextUsedRangeRowCol(wkbk.Worksheets(wsindex + 1), False, False, True, False) - get_TextUsedRangeRowCol(wkbk.Worksheets(wsindex + 1), True, False, False, False) + 1 = 1 Then
                                rowgap = 0
                            Else
                                rowgap = 2
                            End If

                            wkbk.Worksheets(wsindex + 1).rows(get_TextUsedRangeRowCol(wkbk.Worksheets(wsindex + 1), False, False, True, False) - get_TextUsedRangeRowCol(wkbk.Worksheets(wsindex + 1), True, False, False, False) + 1 + rowgap).Insert(Shift:=-4121)
                            wkbk.Worksheets(wsindex + 1).Cells(1, 3).value = "AMENDMENTSDATAEXISTS"
                        End If

                        wkbk.Worksheets(i).delete
                    Loop
                    ' A flagged target loses its marker row and becomes the "Amendments" sheet;
                    ' otherwise it is deleted.
                    If UCase(Trim(wkbk.Worksheets(wsindex + 1).Cells(1, 3).value)) = "AMENDMENTSDATAEXISTS" Then

                        wkbk.Worksheets(wsindex + 1).rows(1).EntireRow.delete
                        wkbk.Worksheets(wsindex + 1).columns(1).columnwidth = 20
                        wkbk.Worksheets(wsindex + 1).Name = "Amendments"

                        ' After the loop the Amendments sheet is last, and this moves it in front
                        ' of sheet wsindex.
                        wkbk.Worksheets(wkbk.Worksheets.count).Move(Before:=wkbk.Sheets(wkbk.Worksheets.count - 1))
                    Else
                        wkbk.Worksheets(wsindex + 1).delete
                    End If
                End If
                AppXls.DisplayAlerts = True
                AppXls.ScreenUpdating = True
            End If
        Else
            AppXls.EnableEvents = False
            Call ExcelWorkBookClose(wkbk, False)
            AppXls.EnableEvents = True
            Call MsgWelrezo("1907", "", "", "")
        End If

        ' In amendments mode the caller keeps the workbook and the Excel objects; only a normal
        ' export restores the settings and drops its references.
        If amendmentsexport = False Then
            AppXls.ScreenUpdating = True
            AppXls.SheetsInNewWorkbook = oldaplcnt
            wks = Nothing
            wkbk = Nothing
            AppXls = Nothing
        End If

        If IsFormLoaded("frmReport", "") Then
            ' AvoidfrmActivated is held at 1 only while frmReport is selected before closing.
            AvoidfrmActivated = 1
            If Not frmReport.IsHandleCreated Then frmReport.Select()
            AvoidfrmActivated = 0
            frmReport.Close()
        End If
        msfgswindex = -1
        If amendmentsexport = False Then
            ' totalsubwindowcolumns is reset to 5 only after a normal export.
            totalsubwindowcolumns = 5
        End If
        Exit Sub
ErrHandler:
        msfgswindex = -1
        Call MsgWelrezo("1908", "", "", "")
        ' Excel settings are restored only for a normal export, because an amendments export never
        ' saved them.
        If Not AppXls Is Nothing And amendmentsexport = False Then
            AppXls.ScreenUpdating = True
            AppXls.SheetsInNewWorkbook = oldaplcnt
        End If
        Call msglog(Err.Description & Space(10) & "export_gst_allmonths", False, True)
        If Not AppXls Is Nothing And amendmentsexport = False Then
            If Not wkbk Is Nothing Then
                AppXls.EnableEvents = False
                Call ExcelWorkBookClose(wkbk, False)
                AppXls.EnableEvents = True
            End If
            ' Excel is quit only when no other workbook remains open in that instance.
            If AppXls.Workbooks.count = 0 Then AppXls.Quit()
            wks = Nothing
            wkbk = Nothing
            AppXls = Nothing
        End If
        If IsFormLoaded("frmReport", "") Then
            frmReport.Close()
        End If
    End Sub
    '======================================================================================
End Module
