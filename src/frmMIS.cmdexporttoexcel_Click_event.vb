' Exports rows of a year-specific MIS table to a new Excel workbook, limited to the fields ticked
' in two checked lists and filtered by ticked statuses. In income-tax mode it also filters by a
' name prefix, the ward and option buttons on another form. The ticked fields drive the SELECT
' list of the data query, a lookup in a formula table of each field's order, width and heading,
' and the rows of a hidden grid. The grid holds one row per field and one column per record. After
' its rows are sorted by the configured order, it is transposed into an array written to the sheet
' in one block, with a cell-by-cell path when that fails. Every exit closes or shows the workbook
' and re-enables the export button.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class frmMIS
    Inherits System.Windows.Forms.Form
#Region "Functions"
    Public Sub cmdexporttoexcel_Click_event()

        On Error GoTo Errhand
        Dim xlApp As Object
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim arr(,) As String
        Dim recordsetothers As Recordset

        Dim strTaxCategorywhere As String
        Dim s As Integer
        Dim x As Integer
        Dim wbname As String
        Dim xlwb As Object
        Dim Editing_Region(,) As String
        Dim c As Integer
        Dim x1 As Integer
        Dim rec_mis As Integer
        Dim strAssyr As String
        Dim strmisno As String
        Dim tempstr, strtemp As String
        Dim infostr As String
        Dim strstatus As String
        Dim shtOrder As Object



        'initialize the query string, to filter out the biodata
        strTaxCategorywhere = ""
        ' The three selection lists are hidden before their checked items are read; no exit of
        ' this routine shows them again.
        If Lst_AssessDetail.Visible Then
            Lst_AssessDetail.Visible = False
        End If
        If Lst_CompDetail.Visible Then
            Lst_CompDetail.Visible = False
        End If
        If lststatus.Visible Then
            lststatus.Visible = False
        End If

        ' Every exit path, including the error handler, turns the button back on, so any new exit
        ' must do the same.
        cmdExporttoexcel.Enabled = False

        recordsetothers = New ADODB.Recordset
        Call CreateExcelappObject(xlApp)


        xlwb = xlApp.Workbooks.add
        shtOrder = xlApp.ActiveSheet

        If rst.State = ADODB.ObjectStateEnum.adStateOpen Then rst.Close()
        strAssyr = cmbAssessmentyr.Text
        ' The table suffix is the fourth character of the year text followed by its last
        ' character, so "2019-20" gives "9" and "0" and the table read is MIS90.
        strAssyr = Mid(strAssyr, 4, 1) & Mid(strAssyr, Len(strAssyr), 1)


        rst.Open("Select * from MIS" & strAssyr, conmis, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

        tempstr = ""

        'Generate query string for exporting fields
        For j = 2 To Lst_AssessDetail.Items.Count - 1
            ' Items 0 and 1 of each list are never exported. A checked item uses its matching
            ' array entry when one exists and is non-empty, otherwise a column name built from the
            ' item text.
            If Lst_AssessDetail.GetItemChecked(j) = True Then

                ' Guards against the array being shorter than the list, which would raise an
                ' out-of-range error.
                If Not UBound(ARR_AssessDetail) < j Then
                    If ARR_AssessDetail(j) <> "" Then
                        tempstr = tempstr & ARR_AssessDetail(j)
                    Else

                        ' Spaces become "_" and "/" becomes "__", so "Gross Total/Income" yields
                        ' "Gross_Total__Income,"; the heading code reverses these two
                        ' replacements.
                        tempstr = tempstr & Replace(Replace(Lst_AssessDetail.Items(j), " ", "_"), "/", "__") & ","
                    End If
                Else

                    tempstr = tempstr & Replace(Replace(Lst_AssessDetail.Items(j), " ", "_"), "/", "__") & ","
                End If
            End If
        Next
        For j = 2 To Lst_CompDetail.Items.Count - 1
            If Lst_CompDetail.GetItemChecked(j) = True Then

                If Not UBound(ARR_CompDetail) < j Then

                    If ARR_CompDetail(j) <> "" Then
                        ' Array entries are appended as they stand with no comma added, so each
                        ' has to carry its own trailing separator for the column list to stay
                        ' valid.
                        tempstr = tempstr & ARR_CompDetail(j)
                    Else

                        tempstr = tempstr & Replace(Replace(Lst_CompDetail.Items(j), " ", "_"), "/", "__") & ","
                    End If
                Else

                    tempstr = tempstr & Replace(Replace(Lst_CompDetail.Items(j), " ", "_"), "/", "__") & ","
                End If
            End If
        Next
        ' Nothing ticked, so the message is shown, the workbook and Excel instance are discarded,
        ' and the routine leaves.
        If tempstr = "" Then
            strmisno = 976
            strtemp = ""
            infostr = ""
            strstatus = ""
            MsgWelrezo(strmisno, strtemp, infostr, strstatus)
            rst.Close()
            ExcelWorkBookClose(xlwb, False)
            xlwb = Nothing
            xlApp.Quit
            xlApp = Nothing
            shtOrder = Nothing
            cmdExporttoexcel.Enabled = True
            Exit Sub
        End If
        ' Drops the final character, the separator after the last column name.
        tempstr = Mid(tempstr, 1, Len(tempstr) - 1)

        strstatus = "("
        ' Builds "(cond OR cond OR " from ticked status items from index 2 on, testing status in
        ' income-tax mode and Taxpayer_type in GST mode.
        For j = 2 To lststatus.Items.Count - 1
            If lststatus.GetItemChecked(j) = True Then
                If GST_Software = False Then ''24-Jul-2018 new income tax operation
                    ' The ITR 7 trust item is matched case-insensitively and sent as TRUST; other
                    ' item texts go in verbatim.
                    strstatus = strstatus & "status='" & IIf(UCase(Trim(lststatus.Items(j))) = UCase("Trust (ITR 7)"), "TRUST", lststatus.Items(j)) & "' OR "
                Else
                    strstatus = strstatus & "Taxpayer_type='" & lststatus.Items(j) & "' OR "
                End If
            End If
        Next
        If Trim(strstatus) <> "(" Then
            If GST_Software = False Then
                ' Cutting the four characters " OR " closes the group, so ticking Individual and
                ' Firm gives "(status='Individual' OR status='Firm') AND". The AND joins the
                ' assessment-year test of the income-tax query; the GST query puts the group right
                ' after WHERE.
                strstatus = Mid(strstatus, 1, Len(strstatus) - 4) & ") AND"
            Else
                strstatus = Mid(strstatus, 1, Len(strstatus) - 4) & ")"
            End If
        Else
            strstatus = ""
        End If
        ' GST_Software is compared with False above and with 0 here; both select income-tax mode.
        If GST_Software = 0 Then
            If CheckFieldvalid(cmbAssessmentyr.Text, "Senior_Citizen") Then
                ' Blanks the senior-citizen field of every non-individual row in the table before
                ' it is read, and only when CheckFieldvalid accepts that field for the year.
                conmis.Execute("UPDATE MIS" & strAssyr & " SET MIS" & strAssyr & ".Senior_Citizen = '  ' WHERE MIS" & strAssyr & ".Status <> 'Individual'")  ''01-Oct-2019
            End If
        End If

        If rst.State = ADODB.ObjectStateEnum.adStateOpen Then rst.Close()
        If GST_Software = 0 Then
            wbname = "Welrezo CA-ERP - MIS report - "
            'Generate the header for the excel sheet
            If frmmisadop.cmbward.Text <> "" Then
                wbname = wbname & frmmisadop.cmbward.Text & " - "
            End If
            If Trim(frmmisadop.cmbward.Text) <> "" Then
                ' Quotes in the ward are doubled so the text stays inside the SQL literal.
                strTaxCategorywhere = strTaxCategorywhere & " And ward ='" & Replace(frmmisadop.cmbward.Text, "'", "''") & "'"
            End If

            If frmmisadop.optadtax.Checked = True Then
                ' Blank or null Net_Tax values are written as '0' so the filter below can compute
                ' with them; after the query opens they are set back to blank.
                conmis.Execute("Update MIS" & strAssyr & " SET MIS" & strAssyr & ".Net_Tax = '0' WHERE (MIS" & strAssyr & ".Net_Tax=' ') Or (MIS" & strAssyr & ".Net_Tax Is Null);") ''17-Jun-2019
                ' This is appended to the ward condition built above. For example, Net_Tax 12000
                ' and tds 6000 leave 6000, which is over 5000, so the row is included.
                strTaxCategorywhere = strTaxCategorywhere & " And (iif(isnull(Net_Tax),0,val(Net_Tax)) - iif(isnull(tds),0,val(tds)))>5000 "       '01-Apr-2019
                wbname = wbname & "Advance tax payable cases , "
            End If

            If frmmisadop.optackno.Checked = True Then
                strTaxCategorywhere = strTaxCategorywhere & "And (IsNull(Ack_Number) = True or Ack_Number = ' ') "  ''19-Mar-2019
                wbname = wbname & "without Ack No cases , "
            End If


            ' The name box is a prefix match, strstatus (empty or ending in AND) comes before the
            ' assessment-year test, and the category conditions follow; rows are ordered by
            ' status, then name.
            rst.Open("select " & tempstr & " from MIS" & strAssyr & " where name like '" & Replace(txtNamesearch.Text, "'", "''") & "%' And " & strstatus & " asstyear like '" & Replace(cmbAssessmentyr.Text, "'", "''") & "'" & strTaxCategorywhere & " order by status,name", conmis, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
            If frmmisadop.optadtax.Checked = True And CheckFieldvalid(cmbAssessmentyr.Text, "Net_Tax") Then
                ' Runs after rst is opened and restores the blank Net_Tax values, only when
                ' CheckFieldvalid accepts Net_Tax for the year.
                conmis.Execute("Update MIS" & strAssyr & " SET MIS" & strAssyr & ".Net_Tax = ' ' WHERE (MIS" & strAssyr & ".Net_Tax='0');") ''24-Jul-2018
            End If
        Else
            wbname = "Welrezo GST - MIS report - "
            ' GST mode has no name, ward or category filter, and WHERE is added only when a status
            ' group was built.
            rst.Open("select " & tempstr & " from MIS" & strAssyr & IIf(strstatus = "", "", " where " & strstatus) & " order by [Taxpayer_type],[Legal_Name]", conmis, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
        End If

        ' EOF and BOF both true means no row matched.
        If rst.EOF And rst.BOF Then
            strmisno = 977
            strtemp = ""
            infostr = ""
            strstatus = ""
            MsgWelrezo(strmisno, strtemp, infostr, strstatus)
            ExcelWorkBookClose(xlwb, False)
            xlwb = Nothing
            xlApp.Quit
            xlApp = Nothing
            shtOrder = Nothing
            rst.Close()
            cmdExporttoexcel.Enabled = True
            Exit Sub
        End If

        ' Cleared before the record loop, which checks it once per record to cancel the export.
        can_pro = False

        'Initiate the progress bar
        Me.Enabled = False
        ProgressBar1.Visible = True
        Label2.Visible = True

        ' Two steps for setup plus one per record; the later column loops also call the increment
        ' helper.
        ProgressBar1.Maximum = rst.RecordCount + 2
        ProgressBar1.Value = 1

        ' Cuts the last two characters, so "... - MIS report - " becomes "... - MIS report " and
        ' "... cases , " becomes "... cases ", which then takes "only " when a ward or category
        ' filter was added.
        wbname = Mid(wbname, 1, Len(wbname) - 2)
        If strTaxCategorywhere <> "" Then
            wbname = wbname & "only "
        End If

        shtOrder.Cells(1, 1) = wbname
        shtOrder.Cells(1, 1).Font.Bold = True
        shtOrder.Cells(1, 1).Font.Name = "Arial"
        shtOrder.Cells(1, 1).Font.Size = 10
        shtOrder.Cells(1, 1).rowheight = 25
        shtOrder.Cells(1, 1).VerticalAlignment = -4108

        'Add the header row
        'Append in grid the column heading and column width [ and Interface name de-tail ] 
        msfgMISExportData.Cols = 3
        ' The grid is used transposed: each selected field becomes a row whose columns 0, 1 and 2
        ' hold sort order, column width and heading, and each record later adds a column.
        msfgMISExportData.Rows = 0
        msfgMISExportData.Clear()
        ' Selecting the same column list keeps field i here aligned with field i-1 of rst and grid
        ' row i-1. The static cursor lets MoveFirst and Find be repeated for every field.
        recordsetothers.Open("Select AssesseeKey," & tempstr & " from " & Formula_Tbl, conothers, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If Not recordsetothers.EOF Then
            For i = 1 To recordsetothers.Fields.Count - 1
                recordsetothers.MoveFirst()
                ' Three key rows of the table supply, per field, the export order, the Excel
                ' column width and the display heading.
                recordsetothers.Find("AssesseeKey='ViewMisXlOrder'")

                msfgMISExportData.AddItem("")

                If Not recordsetothers.EOF Then
                    If Not IsDBNull(recordsetothers.Fields(i).Value) Then
                        msfgMISExportData.set_TextMatrix(i - 1, 0, recordsetothers.Fields(i).Value)
                    End If
                End If

                If msfgMISExportData.get_TextMatrix(i - 1, 0) = "" Then
                    ' A field with no stored order gets the table's field count, so it sorts after
                    ' fields with smaller order values.
                    msfgMISExportData.set_TextMatrix(i - 1, 0, CStr(recordsetothers.Fields.Count))
                End If

                recordsetothers.MoveFirst()
                recordsetothers.Find("AssesseeKey='XLColumnwidth'")
                If Not recordsetothers.EOF Then
                    If Not IsDBNull(recordsetothers.Fields(i).Value) Then
                        msfgMISExportData.set_TextMatrix(i - 1, 1, CStr(Val(recordsetothers.Fields(i).Value)))

                    End If
                End If

                recordsetothers.MoveFirst()
                recordsetothers.Find("AssesseeKey='InterfaceName'")
                If Not recordsetothers.EOF Then
                    If Not IsDBNull(recordsetothers.Fields(i).Value) Then

                        msfgMISExportData.set_TextMatrix(i - 1, 2, Trim((CStr(recordsetothers.Fields(i).Value))))

                    Else

                        ' With no heading stored, the column name is turned back into text, "__"
                        ' to "/" first and then "_" to a space; if the InterfaceName row is
                        ' missing the heading stays empty.
                        msfgMISExportData.set_TextMatrix(i - 1, 2, Replace(Replace(recordsetothers.Fields(i).Name, "__", "/"), "_", " "))
                    End If
                End If

            Next
        End If

        recordsetothers.Close()
        recordsetothers = Nothing

        'Add 1 to progress bar
        ProgressBar1.Value = 2

        'Generate the data for the columns and add to grid
        For i = 0 To rst.RecordCount - 1

            ' When the flag is set, the workbook is discarded, the form re-enabled and the flag
            ' cleared before leaving.
            If can_pro Then
                ExcelWorkBookClose(xlwb, False)
                xlwb = Nothing
                xlApp.Quit
                xlApp = Nothing
                shtOrder = Nothing
                ProgressBar1.Visible = False
                Label2.Visible = False
                Me.Enabled = True
                can_pro = False
                cmdExporttoexcel.Enabled = True
                Exit Sub
            End If
            ' One grid column per record, starting at index 3 after the three header columns.
            msfgMISExportData.Cols = msfgMISExportData.Cols + 1


            For j = 0 To rst.Fields.Count - 1
                If Not IsDBNull(rst.Fields(j).Value) Then
                    ' Field j lands in grid row j, matching the header rows; null values leave the
                    ' cell empty and line breaks become spaces so each value stays on one line.
                    msfgMISExportData.set_TextMatrix(j, msfgMISExportData.Cols - 1, Replace(rst.Fields(j).Value, vbCrLf, " "))
                End If
            Next
            rst.MoveNext()

            'Increment the progress bar
            IncrmtProgressBar(ProgressBar1, 1, Nothing)
        Next

        msfgMISExportData.Col = 0
        ' Sorting on column 0 reorders the field rows by their configured order, carrying widths,
        ' headings and data with them.
        msfgMISExportData.Sort = wingridCAERPV1.FlexSortConstants.flexSortNumericAscending

        shtOrder.rows("2:2").Font.Bold = True
        shtOrder.rows("2:2").rowheight = 30
        shtOrder.rows("2:2").WrapText = True
        shtOrder.rows("2:2").HorizontalAlignment = CByte(1) ''17-Jun-2019
        shtOrder.rows("2:2").VerticalAlignment = -4160

        ' First index is the sheet row and second the sheet column; filling starts at row 2 and
        ' column 1, and the shift below moves everything to index 0.
        ReDim Editing_Region(msfgMISExportData.Cols, msfgMISExportData.Rows)
        Dim xlTellRange As Object
        ' Seed cell for the Union calls, in row 1 well right of any field column, so the
        ' text-format range always has a starting range; it is cleared after formatting.
        xlTellRange = shtOrder.Cells(1, msfgMISExportData.Rows + 10)
        rec_mis = 2

        For j = 2 To msfgMISExportData.Cols - 1

            For k = 0 To msfgMISExportData.Rows - 1
                ' Grid column 2 holds the headings, so this first pass also colours the heading
                ' cells and sets each sheet column width, using 17 when none is stored.
                If j = 2 Then
                    With shtOrder.Cells(rec_mis, k + 1).Font
                        .color = 128
                    End With
                    If Trim(msfgMISExportData.get_TextMatrix(k, 1)) <> "" Then
                        shtOrder.Cells(, k + 1).columnwidth = Val(msfgMISExportData.get_TextMatrix(k, 1))
                    Else
                        shtOrder.Cells(, k + 1).columnwidth = 17
                    End If

                End If
                ' Grid column j goes to sheet row rec_mis and field k to sheet column k+1; with
                ' three records the headings fill row 2 and the data rows 3 to 5.
                Editing_Region(rec_mis, k + 1) = msfgMISExportData.get_TextMatrix(k, j)
            Next
            rec_mis = rec_mis + 1

            'Increment the progress bar
            IncrmtProgressBar(ProgressBar1, 1, Nothing)

        Next


        'Traverse array in Excel sheet
        x1 = -1
        For x = LBound(Editing_Region, 1) To UBound(Editing_Region, 1)

            For c = LBound(Editing_Region, 2) To UBound(Editing_Region, 2)
                ' Values of 255 or more characters, or starting with "@", are blanked in the array
                ' and kept in arr as (row, column, text) to be written cell by cell after the
                ' block write.
                If Len(Editing_Region(x, c)) >= 255 Or Microsoft.VisualBasic.Left(Editing_Region(x, c), 1) = "@" Then
                    x1 = x1 + 1
                    ' ReDim Preserve can only grow the last dimension, so the entry index is the
                    ' second subscript.
                    ReDim Preserve arr(2, x1)
                    arr(0, x1) = x
                    arr(1, x1) = c
                    arr(2, x1) = Editing_Region(x, c)
                    Editing_Region(x, c) = ""
                ElseIf IsNumeric(Editing_Region(x, c)) Then
                    ' Numeric text that Excel would otherwise convert is collected for text
                    ' format: more than 11 characters without commas, a leading zero without a
                    ' decimal point, or an E as in exponent notation.
                    If Len(Editing_Region(x, c)) > 11 Then ''24-Jul-2018
                        If InStr(1, Editing_Region(x, c), ",") = 0 Then ''24-Jul-2018
                            xlTellRange = shtOrder.Application.Union(xlTellRange, shtOrder.Cells(x, c)) ''14-Oct-2019
                        End If
                    ElseIf Microsoft.VisualBasic.Left(Editing_Region(x, c), 1) = "0" Then
                        If InStr(1, Editing_Region(x, c), ".") = 0 Then
                            xlTellRange = shtOrder.Application.Union(xlTellRange, shtOrder.Cells(x, c)) ''14-Oct-2019
                        End If
                    ElseIf InStr(1, Editing_Region(x, c), "E", CompareMethod.Text) > 0 Then ''24-Jul-2018  
                        xlTellRange = shtOrder.Application.Union(xlTellRange, shtOrder.Cells(x, c)) ''14-Oct-2019
                    End If
                End If
            Next
        Next
        ' Set before any data is written so these values are stored exactly as typed.
        xlTellRange.NumberFormat = "@"


        'Clear old data from sheet  since sometime data remains in sheet rows after the set of records required for the excel file 
        shtOrder.Cells(1, msfgMISExportData.Rows + 10).Clear()


        'Transfer data from grid to Excel file assigned to variable
        On Error Resume Next
        ' Errors are ignored until the block write is checked. Each value moves two rows up and
        ' one column left, so what belongs in sheet cell (2,1) sits at array index (0,0), as the
        ' zero-based copy needs.
        For x = LBound(Editing_Region) To UBound(Editing_Region) - 2
            For s = LBound(Editing_Region, 2) To UBound(Editing_Region, 2) - 1

                Editing_Region(x, s) = Editing_Region(x + 2, s + 1) 'SHIFT FROM SECOND COLUMN TO SECOND LAST COLUMN 
                'in the biginning the grid was extened these columns are  bind it again
            Next
        Next

        ' Writes the whole array into the range starting at row 2, column 1 in one call; any
        ' failure shows up in Err below.
        shtOrder.Range(shtOrder.Cells(2, 1), shtOrder.Cells(UBound(Editing_Region), UBound(Editing_Region, 2))).FormulaArray = VB6.CopyArray(Editing_Region)

        ' On failure every heading and value is written cell by cell straight from the grid, which
        ' still holds the long values, so x1 is reset to skip the arr pass.
        If Err.Number <> 0 Then
            On Error GoTo Errhand
            rec_mis = 2

            For j = 2 To msfgMISExportData.Cols - 1

                For k = 0 To msfgMISExportData.Rows - 1

                    shtOrder.Cells(rec_mis, k + 1).value = msfgMISExportData.get_TextMatrix(k, j)

                Next
                rec_mis = rec_mis + 1

                'Increment the progress bar
                IncrmtProgressBar(ProgressBar1, 1, Nothing)
            Next
            x1 = -1
        Else
            On Error GoTo Errhand
        End If

        If x1 <> -1 Then
            For i = LBound(arr, 2) To UBound(arr, 2)
                ' Row and column were stored as strings and are read back with Val.
                shtOrder.Cells(Val(arr(0, i)), Val(arr(1, i))).value = arr(2, i)
            Next
        End If
        arr = Nothing
        xlTellRange = Nothing

        ' Success path: the form is restored and the filled workbook is handed over by making
        ' Excel visible.
        ProgressBar1.Visible = False
        Label2.Visible = False
        Me.Enabled = True
        'Set Excel file visible
        xlApp.Visible = True

        cmdExporttoexcel.Enabled = True
        Exit Sub
Errhand:
        cmdExporttoexcel.Enabled = True
        ProgressBar1.Visible = False
        Label2.Visible = False
        Me.Enabled = True
        ' These two error numbers only get the standard message; any other error is logged with
        ' the routine name, and the workbook and Excel instance are closed while cleanup errors
        ' are ignored.
        If Err.Number = 429 Or Err.Number = 91 Then
            strmisno = 978
            strtemp = ""
            infostr = ""
            strstatus = ""
            MsgWelrezo(strmisno, strtemp, infostr, strstatus)
        Else
            tempstr = Err.Description & Space(10) & "cmdexporttoexcel_Click_event"
            msglog(tempstr, False, True)
            On Error Resume Next
            ExcelWorkBookClose(xlwb, False)
            xlwb = Nothing
            xlApp.Quit
            xlApp = Nothing
            shtOrder = Nothing
            On Error GoTo Errhand
        End If
        ' Both recordsets are closed at the end of the error path, recordsetothers through the
        ' shared close helper.
        If rst.State = ADODB.ObjectStateEnum.adStateOpen Then rst.Close()
        close_recordsetcommon(recordsetothers, 0, 0, False)

    End Sub
#End Region
End Class
