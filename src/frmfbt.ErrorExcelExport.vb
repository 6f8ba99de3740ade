' Exports an error grid to a new Excel workbook, one worksheet per run of consecutive rows that
' share the category in column 1. For each run, the sheet name comes from the main or child-window
' grid: the code finds the row for the run's tax id and category, then walks upward to a marker
' text in column 20. Excel's sheets-per-new-workbook setting is set to 1 while the workbook is
' made. It is put back at the end, or by RestoreExcelAfterError on failure.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class frmfbt
	Inherits System.Windows.Forms.Form

    Private Sub ExportErrorsToExcel(ByVal msfg_err As AxwingridCAERPV1.Axwingrid)
        On Error GoTo ErrHandler
        '================================================================================
        Dim billaar_page2(,) As String
        Dim Rowarr As Integer
        Dim row_msfg1 As Integer, col_arr1 As Integer
        Dim aeoa_wrk1 As AxwingridCAERPV1.Axwingrid
        Dim sh As Integer
        Dim ctr As Integer, s_cat As Integer
        Dim catstr1 As String, wintaxid As String
        Dim charttext1 As String = ""
        Dim sht As Object = Nothing, wrkbk As Object, wrksht1 As Object
        ' The buffer is sized to the whole error grid so any run fits. Only columns 2 onward are
        ' copied; the first two (tax id and category) only choose the sheet and its name.
        ReDim billaar_page2(msfg_err.Rows - 1, msfg_err.Cols - 2)
        CreateExcelappObject(sht)
        With sht
            ' The user's setting is kept so it can be restored later; sh stays 0 if a failure
            ' happens before this line, which RestoreExcelAfterError checks.
            sh = .SheetsInNewWorkbook
            .SheetsInNewWorkbook = 1
            .Workbooks.add()
        End With

        wrkbk = sht.Workbooks(1)
        wrksht1 = wrkbk.Worksheets(1)
        ' A child window takes sheet names from msfg_fbt, otherwise from msfg1.
        If inchildwindow = True Then
            aeoa_wrk1 = msfg_fbt
        Else
            aeoa_wrk1 = msfg1
        End If
        wintaxid = msfg_err.TextMatrix(0, 0)
        catstr1 = msfg_err.TextMatrix(0, 1)
        With aeoa_wrk1
            s_cat = searchforsubwindow(aeoa_wrk1, 0, wintaxid, -1, -1)
            s_cat = searchforcategory(aeoa_wrk1, Trim(msfg_err.TextMatrix(0, 1)), s_cat)
            ' Walks upward from the category row to the nearest row whose column 20 holds the
            ' marker. For example, "abc±X±Dept|Payroll±X±xyz" gives "Dept|Payroll" between the
            ' first two markers, then "Payroll" after the first pipe.
            For row_msfg1 = s_cat To 0 Step -1
                If InStr(1, aeoa_wrk1.TextMatrix(row_msfg1, 20), "±X±", VB.CompareMethod.Text) > 0 Then

                    charttext1 = Trim(aeoa_wrk1.TextMatrix(row_msfg1, 20))
                    charttext1 = Mid(charttext1,
                                    InStr(1, charttext1, "±X±",
                                          CompareMethod.Text) + Len("±X±"))
                    charttext1 = Mid(charttext1, 1,
                                    InStr(1, charttext1, "±X±",
                                          CompareMethod.Text) - 1)
                    If InStr(charttext1, "|") > 0 Then
                        charttext1 = Mid(charttext1,
                                         InStr(1, charttext1, "|") + 1)
                    End If
                    Exit For
                Else
                    ' Outside a child window, the walk stops at the first row whose column 0 no
                    ' longer contains the tax id followed by "+", and the tax id itself becomes
                    ' the name. Appending "+" to both sides keeps id "12" from matching "123+".
                    If inchildwindow = False Then
                        If InStr(1, Trim(aeoa_wrk1.TextMatrix(row_msfg1, 0)) & _
                            "+", wintaxid & "+",
                            CompareMethod.Text) = 0 Then
                            charttext1 = wintaxid
                            Exit For
                        End If
                    End If
                End If
            Next row_msfg1
        End With
        wrksht1.Name = charttext1

        For row_msfg1 = 0 To msfg_err.Rows - 1
            ' Rows of the current category accumulate in the buffer; the first row with a
            ' different category closes the current sheet.
            If msfg_err.TextMatrix(row_msfg1, 1) = catstr1 Then
                For col_arr1 = 0 To msfg_err.Cols - 3
                    billaar_page2(Rowarr, col_arr1) = msfg_err.TextMatrix(row_msfg1, col_arr1 + 2)
                Next col_arr1
                Rowarr = Rowarr + 1
            Else
                ' The whole buffer is written, so unused rows land as blanks; the first row of
                ' each sheet is bolded.
                wrksht1.Range(wrksht1.Cells(1, 1), wrksht1.Cells(1 + UBound(billaar_page2, 1), 1 + UBound(billaar_page2, 2))).value = VB6.CopyArray(billaar_page2)
                wrksht1.rows(1).Font.Bold = True
                billaar_page2 = Nothing
                If row_msfg1 <= msfg_err.Rows - 1 Then
                    ctr = ctr + 1
                    ' ctr counts filled sheets. With one starting sheet, ctr reaches the sheet
                    ' count at once, so each new run appends a sheet after the last.
                    If ctr >= wrkbk.Worksheets.count Then
                        wrksht1 = wrkbk.Worksheets.add(After:=wrkbk.Worksheets(wrkbk.Worksheets.count))
                    Else
                        wrksht1 = wrkbk.Worksheets(ctr)
                    End If
                    With aeoa_wrk1
                        wintaxid = msfg_err.TextMatrix(row_msfg1, 0)
                        catstr1 = msfg_err.TextMatrix(row_msfg1, 1)
                        s_cat = searchforsubwindow(aeoa_wrk1, 0, wintaxid, -1, -1)
                        s_cat = searchforcategory(aeoa_wrk1, Trim(msfg_err.TextMatrix(row_msfg1, 1)), s_cat)
                        ' Same name search as above, but Rowarr is reused as the loop counter,
                        ' which is why it is reset to 0 below before copying resumes.
                        For Rowarr = s_cat To 0 Step -1
                            If InStr(1, aeoa_wrk1.TextMatrix(Rowarr, 20), "±X±", VB.CompareMethod.Text) > 0 Then

                                charttext1 = Trim(aeoa_wrk1.TextMatrix(Rowarr, 20))
                                charttext1 = Mid(charttext1,
                                                 InStr(1, charttext1, "±X±",
                                                       CompareMethod.Text) + Len("±X±"))
                                charttext1 = Mid(charttext1, 1,
                                                 InStr(1, charttext1, "±X±",
                                                       CompareMethod.Text) - 1)
                                If InStr(charttext1, "|") > 0 Then
                                    charttext1 = Mid(charttext1,
                                                     InStr(1, charttext1, "|") + 1)
                                End If
                                Exit For
                            Else
                                If inchildwindow = False Then
                                    If InStr(1, Trim(aeoa_wrk1.TextMatrix(Rowarr, 0)) & _
                                               "+", wintaxid & "+",
                                               CompareMethod.Text) = 0 Then
                                        charttext1 = wintaxid
                                        Exit For
                                    End If
                                End If
                            End If
                        Next Rowarr
                    End With
                    ' Excel refuses a name another sheet already has, so such a name gets this
                    ' sheet's number, e.g. "Payroll (3)".
                    If XlSheetExists(Nothing, wrkbk, charttext1, False) Then charttext1 = VB.Left(charttext1, 25) & " (" & ctr + 1 & ")"
                    wrksht1.Name = charttext1
                    ' Steps back one row so Next revisits the row whose category changed and
                    ' copies it into the fresh buffer for the new sheet.
                    row_msfg1 = row_msfg1 - 1
                    Rowarr = 0
                    ReDim billaar_page2(msfg_err.Rows - 1, msfg_err.Cols - 2)
                End If
            End If
        Next row_msfg1

        ' The last run never meets a category change inside the loop, so it is flushed here.
        wrksht1.Range(wrksht1.Cells(1, 1), wrksht1.Cells(1 + UBound(billaar_page2, 1), 1 + UBound(billaar_page2, 2))).value = VB6.CopyArray(billaar_page2)
        wrksht1.rows(1).Font.Bold = True
        billaar_page2 = Nothing

        ' Excel is shown only once every sheet is filled, and the saved setting is put back before
        ' the references are dropped.
        sht.Visible = True
        sht.ScreenUpdating = True
        sht.SheetsInNewWorkbook = sh
        sht = Nothing
        wrkbk = Nothing
        wrksht1 = Nothing
        Exit Sub
ErrHandler:
        '================================================================================
        billaar_page2 = Nothing
        ' The error is logged with the procedure name, then Excel is made visible again with its
        ' setting restored.
        msglog((Err.Description) & Space(10) & "ExportErrorsToExcel")
        RestoreExcelAfterError(sht, sh)
    End Sub

    ''' <summary>
    ''' After a failed export, turns screen updating back on, puts back the user's
    ''' sheets-per-new-workbook setting once it was read, and shows Excel. An Excel that fails here
    ''' is not raised to the caller.
    ''' </summary>
    Private Sub RestoreExcelAfterError(ByVal xlApp As Object, ByVal SheetsInNewWorkbook As Integer)
        On Error Resume Next
        ' sht is Nothing when the Excel object could not be created, leaving nothing to restore.
        If xlApp Is Nothing Then Exit Sub
        xlApp.ScreenUpdating = True
        If SheetsInNewWorkbook > 0 Then xlApp.SheetsInNewWorkbook = SheetsInNewWorkbook
        xlApp.Visible = True
    End Sub
End Class
