' Copies the rows of a grid into a worksheet and turns the sheet into a protected, frozen form
' with its own headers. Row 1 is a hidden metadata row, and when gstr2a_inv_case is 0 a shared
' "INTER" sheet also gets summary values. Each grid row is handed to ExportCurrRowToExcel with
' row_Ctr1 as the target sheet row, and the progress bar steps once per row. After the loop the
' descriptive columns are locked, unused columns and rows are hidden, and the sheet is protected
' again. The shared caniE flag is saved first and restored on both the normal and the error exit.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Module modFunction2
    Sub exporttoxl(ByRef msfgMain As AxwingridCAERPV1.Axwingrid, ByRef pb As System.Windows.Forms.ProgressBar, ByRef lstitem As WinListBox, ByRef mysheet As Object, Optional ByVal WithValues As Boolean = False, Optional ByVal forGST As Boolean = False, Optional ByRef ExportExcelcategory As String = "", Optional ByVal for_3ceb As Boolean = False, Optional ByRef gstr2a_inv_case As Byte = 0)
    
        On Error GoTo ErrHandler
        Dim col_No As Integer
        Dim row_Ctr As Integer, cand_row As Boolean
        Dim caniEtmp As Boolean, startcat As Integer, myvisible As Integer
        Dim myrow As Integer, cptamt As Boolean
        Dim sheet_of_inter As Object, banksectstr As String, interpos As Integer
        Dim redcolor As Double, grncolor As Double
        
        caniEtmp = caniE
        
        pb.Visible = True
        pb.Value = 0
        ' Every increment below first checks Value < Maximum, so Value can never pass the grid's
        ' row count.
        pb.Maximum = msfgMain.Rows
        
        Dim row_Ctr1 As Integer = 4
        ' row_Ctr is a column number, not a row. Columns 1 to row_Ctr-1 hold descriptions. In the
        ' normal layout, column row_Ctr is "Total Amount" and the next ten columns hold amounts.
        If forGST = True Or for_3ceb = True Then
            row_Ctr = 4
        Else
            row_Ctr = 5
        End If
        col_No = 1
        mysheet.Cells.Locked = False
        
        If forGST = True Then
            mysheet.Range("A1").value = "GST"
        Else
            If for_3ceb = True Then
                mysheet.Range("A1").value = "3CEB"
            Else
                mysheet.Range("A1").value = msfgMain.TextMatrix(1, KEY_NOTIFY)
            End If
        End If
        
        ' Cells A1:H1 hold export metadata, and the zero row height keeps that row out of sight.
        mysheet.Range("A1").rowheight = 0
        mysheet.Range("B1").value = AssYear
        mysheet.Range("C1").value = Replace(frmforms_form_name, "Form", "ITR", 1, -1, CompareMethod.Text)
        mysheet.Range("D1").value = Fileversion_Info
        mysheet.Range("E1").value = batchno
        
        If gstr2a_inv_case = 0 Then
            sheet_of_inter = mysheet.Parent.Worksheets("INTER")
            banksectstr = Trim(msfgMain.TextMatrix(1, 27))
            ' Keeps only the text between the first and last "$%V$%" markers. For example,
            ' "x$%V$%abc$%V$%y" becomes "abc$%V$%y" and then "abc".
            interpos = InStr(1, banksectstr, "$%V$%", CompareMethod.Text)
            If interpos > 0 Then
                banksectstr = Mid(banksectstr, (interpos + Len("$%V$%")))
                banksectstr = Mid(banksectstr, 1, InStrRev(banksectstr, "$%V$%", -1, CompareMethod.Text) - 1)
                ' Appends "#key$section|" to INTER!F1, so each sheet exported adds one more entry.
                sheet_of_inter.Cells(1, 6).value = sheet_of_inter.Cells(1, 6).value & _
                                    "#" & msfgMain.TextMatrix(1, KEY_NOTIFY) & "$" & banksectstr & "|"
            End If
            
            If ay_First_part >= 2021 Then
                sheet_of_inter.Cells(1, 7).value = "1"
            End If
            
            If GST_Software = 1 Then
                If ExportExcelcategory <> "" Then
                    sheet_of_inter.Cells(1, 8).value = ExportExcelcategory
                End If
                sheet_of_inter.Cells(1, 9).value = get_result_from_formula(frmmain.msfg1, "[GETVALF(@0.08.00.00.00.00IN22)]")
            End If
        End If
        ' F1 and G1 hold the addresses of the selector cells B4 and C4, which the formulas and
        ' combo lists below depend on.
        mysheet.Range("F1").value = "$B$4"
        mysheet.Range("G1").value = "$C$4"
        mysheet.Range("H1").value = 10S
        If mysheet.Application.version >= 12 Then
            grncolor = &HF2F2F2: redcolor = &HEEFFFF
        Else
            grncolor = &HC0C0C0: redcolor = &HCCFFFF
        End If
        
        If forGST = True Or for_3ceb = True Then
            mysheet.Cells(row_Ctr1, col_No).value = VB.Trim(MDIItax.Text)
        Else
            mysheet.Cells(row_Ctr1, col_No).value = "A.Y:" & AssYear & VB.Space(23) & Replace(frmforms_form_name, "Form", "ITR", 1, -1, CompareMethod.Text) & VB.Space(22) & IIf(mysheet.Index = 1, "B/S Count", "P&L Count")
        End If
        ' The title goes in row 4, the header in row 7, and grid rows start at row 8.
        row_Ctr1 = row_Ctr1 + 3
        
        If pb.Value < pb.Maximum Then pb.Value = pb.Value + 1
        If forGST = True Or for_3ceb = True Then
            mysheet.Range(mysheet.Cells(row_Ctr1, 1), mysheet.Cells(row_Ctr1, row_Ctr + 2)).Interior.color = grncolor
        Else
            With mysheet.Range(mysheet.Cells(row_Ctr1, 1), mysheet.Cells(row_Ctr1, row_Ctr + 10))
                .NumberFormat = "General"
                ' The Excel constants -4152 and -4108 are right and centre alignment.
                .HorizontalAlignment = -4152
                .Font.Bold = True
                .Interior.color = grncolor
                .Locked = True
                .FormulaHidden = True
            End With
            mysheet.Cells(row_Ctr1, col_No).HorizontalAlignment = -4108
            mysheet.Range(mysheet.Cells(row_Ctr1, row_Ctr), mysheet.Cells(row_Ctr1, row_Ctr + 10)).columnwidth = 12
            mysheet.Range(mysheet.Cells(1, row_Ctr), mysheet.Cells(1, row_Ctr + 10)).Orientation = 90
            mysheet.Cells(row_Ctr1, row_Ctr).value = "Total Amount"
            
            For myvisible = 1 To 10
                If myvisible = 1 Then
                    ' The first amount header shows "Amount" while B4 is 1. Otherwise it shows
                    ' "B/S 1" on the workbook's first sheet and "P&L 1" on any other sheet.
                    mysheet.Cells(row_Ctr1, row_Ctr + myvisible).formula = "=IF(" & "$B$4" & "=1,""Amount"",""" & IIf(mysheet.Index = 1, "B/S", "P&L") & " 1"")"
                Else
                    mysheet.Cells(row_Ctr1, row_Ctr + myvisible).value = IIf(mysheet.Index = 1, "B/S ", "P&L ") & myvisible
                End If
            Next
        End If
        row_Ctr1 = row_Ctr1 + 1
        
        ' -1 makes the sheet visible. The sheet must be visible and selected before FreezePanes,
        ' which freezes rows 1-7 and columns 1 to row_Ctr.
        If mysheet.Visible <> -1 Then mysheet.Visible = -1
        mysheet.Select()
        mysheet.Cells(row_Ctr1, row_Ctr + 1).Select()
        mysheet.Application.ActiveWindow.FreezePanes = True
              
        If GST_Software = 1 Then
            ' A category search that returns 0 falls back to row 2. The loop below then exports
            ' only the unbroken block of rows whose column 14 matches the category.
            If ExportExcelcategory <> "" Then startcat = searchforcategory(msfgMain, ExportExcelcategory, 0, 0, "")
            If startcat = 0 Then startcat = 2
        Else
            startcat = 2
        End If
        
        For myrow = startcat To msfgMain.Rows - 1
            
            If GST_Software = 1 And ExportExcelcategory <> "" Then
                If msfgMain.TextMatrix(myrow, 14) <> ExportExcelcategory Then Exit For
            End If
            
            ' For grids on FRMFBT or FRMFORMS, the first row with "+" in column 0 ends the export.
            If (UCase(msfgMain.FindForm.Name)) = "FRMFBT" Or UCase(msfgMain.FindForm.Name) = "FRMFORMS" Then
                cand_row = 1
            Else
                cand_row = 0
            End If
            If cand_row Then
                If InStr(1, msfgMain.TextMatrix(myrow, 0), "+") > 0 Then
                    Exit For
                End If
            End If
            
            ExportCurrRowToExcel(msfgMain, myrow, mysheet, row_Ctr1, col_No, pb, lstitem, grncolor, redcolor, WithValues, forGST, for_3ceb, gstr2a_inv_case)
            
            If pb.Value < pb.Maximum Then pb.Value = pb.Value + 1
        Next
        
        caniE = caniEtmp
        
        ' Colours the descriptive columns of the row just above row_Ctr1.
        mysheet.Range(mysheet.Cells(row_Ctr1 - 1, col_No), mysheet.Cells(row_Ctr1 - 1, row_Ctr - 1)).Interior.color = grncolor
        
        mysheet.Activate()
        ' Locks the descriptive columns from row 1 down to that same row.
        mysheet.Range(excelcol(col_No) & "1:" & excelcol(row_Ctr - 1) & (row_Ctr1 - 1)).Locked = True
            
        If forGST = True Or for_3ceb = True Then
            ' For GST or 3CEB, hides every column after row_Ctr+2 and every row from row_Ctr1
            ' down.
            mysheet.Range(mysheet.columns(row_Ctr + 3), mysheet.columns(mysheet.columns.count)).EntireColumn.Hidden = True
            mysheet.Range(mysheet.rows(row_Ctr1), mysheet.rows(mysheet.rows.count)).EntireRow.Hidden = True
        Else
            FillAmtColsComboListInXl(mysheet, mysheet.Index, "$B$4", "$C$4")
            mysheet.Range("$C$4").value = 1
            ' Turns events on only for the write to B4, so workbook handlers react to the change,
            ' then puts the old setting back.
            cptamt = mysheet.Application.EnableEvents
            mysheet.Application.EnableEvents = True
            mysheet.Range("$B$4").value = 1
            mysheet.Application.EnableEvents = cptamt
            ' The sheet is unprotected for the hiding below. The Protect call near the end applies
            ' protection again on this path.
            mysheet.Unprotect(db_password)
                
            ' -4161 (toward the right) and -4121 (down) extend the hidden ranges to the end of the
            ' sheet from the first unused column and row.
            mysheet.Range(mysheet.columns(row_Ctr + 10 + 1), mysheet.columns(row_Ctr + 10 + 1).End(-4161)).EntireColumn.Hidden = True
        
            mysheet.Range(mysheet.rows(row_Ctr1), mysheet.rows(row_Ctr1).End(-4121)).EntireRow.Hidden = True
       
            ' Puts the cursor on the first unlocked cell in the first amount column, starting at
            ' row 7.
            For myrow = 7 To row_Ctr1
                If mysheet.Cells(myrow, row_Ctr + 1).Locked = False Then
                    mysheet.Cells(myrow, row_Ctr + 1).Select()
                    Exit For
                End If
            Next
        End If
        
        mysheet.Protect(db_password)
        pb.Visible = False
        Exit Sub

ErrHandler:
        ' Restores caniE, shows the grid again, hides the progress bar, and logs the error with
        ' this procedure's name.
        caniE = caniEtmp
        msfgMain.Visible = True
        pb.Visible = False
        Dim myerrorlogfuncText As String = Err.Description & Space(10) & "exporttoxl"
        Dim myerrorlogfunccontinuecode As Boolean = 0
        Dim myerrorlogfuncShowmsg As Boolean = 1
        msglog(myerrorlogfuncText, myerrorlogfunccontinuecode, myerrorlogfuncShowmsg)
    End Sub
End Module
