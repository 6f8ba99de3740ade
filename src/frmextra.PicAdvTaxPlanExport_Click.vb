' Exports the MSFGextra grid to a new Excel workbook with the grid transposed, so each shown grid
' column becomes one sheet column. Shown grid rows run down that column from sheet row 2. A column
' is exported if it has a width, or if it is hidden but its code is flagged "1" in msfgMISDetail.
' A first pass over the columns builds merged, coloured assessment-year bands in row 1. A second
' pass walks the same columns in the same order to set each column's width and format and fill in
' its values.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class frmextra
	Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
#End Region 

	Private Sub PicAdvTaxPlanExport_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PicAdvTaxPlanExport.Click
        On Error GoTo ErrHand
        ' Excel enumeration values are declared here because the workbook objects are late bound
        ' through Object.
        Const xlCenter As Integer = -4108
        Const xlRight As Integer = -4152
        Const xlTop As Integer = -4160
        Const xlGeneral As Byte = 1
        Dim ExcelSheet As Object
		Dim S As Boolean
		Dim FirstTime As Integer
		Dim ColCount As Integer
		Dim CurrentYear As String = ""
		Dim ColAYpos As Integer
        Dim ColCodePos As Integer
		Dim RowCodepos As Integer
		Dim RowCount As Integer
		Dim Code As String
		Dim ExcelRow As Integer
		Dim tempstr As String
        Dim ExcelApp As Object
        Dim appWB As Object

		' This is the msfgMISDetail column holding the "1" flag that forces a zero-width grid
		' column into the export.
		ColCodePos = getcolnum("GridColumnwidth", msfgMISDetail, 0, "", False)
		
		' The button stays disabled until the export finishes or fails, so the export cannot be
		' started twice at once.
		PicAdvTaxPlanExport.Enabled = False
		Call CreateExcelappObject(ExcelApp)
        ExcelApp.Workbooks.add()
        appWB = ExcelApp.Workbooks(1)
        ExcelSheet = appWB.Worksheets(1)
        ' Every cell starts as text, and numeric and date columns get their own formats in the
        ' second pass.
        ExcelSheet.Cells.NumberFormat = "@"
        ExcelSheet.Name = MDIItax.mnusubviews(menu_index(MDIItax.mnusubviews, "MIS_DETAILS")).Text

		ExcelSheet.rows("1:1").Font.Bold = True
		ExcelSheet.rows("2:2").Font.Bold = True
		
		ExcelSheet.rows("1:1").Font.color = &H800000
		ExcelSheet.rows("1:1").Font.Name = "Verdana"
		
		ExcelSheet.rows("1:1").Font.Size = 9
		ExcelSheet.rows("1:1").rowheight = 25
		ExcelSheet.rows("2:2").rowheight = 45
		ExcelSheet.rows("1:1").HorizontalAlignment = xlCenter
		ExcelSheet.rows("1:1").VerticalAlignment = xlCenter
		ExcelSheet.rows("2:2").HorizontalAlignment = xlGeneral
		ExcelSheet.rows("2:2").VerticalAlignment = xlTop
		ExcelSheet.rows("2:2").WrapText = True
		' ExcelRow counts sheet columns, not rows, and FirstTime is the sheet column where the
		' current year band starts.
		FirstTime = -1
		For ColCount = 0 To MSFGextra.Cols - 1
			S = False
			If MSFGextra.ColWidth(ColCount) > 0 Then
                S = True
            ElseIf MSFGextra.ColWidth(ColCount) = 0 Then 
                Code = MSFGextra.TextMatrix(0, ColCount)
                RowCodepos = getrownum(Code, 0, msfgMISDetail, 1)
				If Trim(msfgMISDetail.TextMatrix(RowCodepos, ColCodePos)) = "1" Then S = True 
			End If 
			
			If S = True Then
				ExcelRow = ExcelRow + 1
				If FirstTime = -1 Then FirstTime = ExcelRow
				
				' A band closes when the year in grid row RecordStartRow-2 changes. With shown
				' years A, A, B, B, the change at column 3 merges A1:B1 and the band restarts at
				' 3. Bands for years that match neither test below get no label or fill. On the
				' first shown column CurrentYear is still empty.
				If CurrentYear <> MSFGextra.TextMatrix(RecordStartRow - 2, ColCount) Then
					If Trim(CurrentYear) = Trim(AssYear) Then
                        ExcelSheet.Cells(1, FirstTime) = "AY " & CurrentYear
                        ExcelSheet.Cells(1, ExcelRow - 1).HorizontalAlignment = xlCenter
                        Call ExcelCellMerge(ExcelSheet.application, ExcelSheet.Range(excelcol(FirstTime) & "1:" & excelcol(ExcelRow - 1) & "1"))
                        ExcelSheet.Range(excelcol(FirstTime) & "1:" & excelcol(ExcelRow - 1) & "1").Interior.color = &HF0D0D0
					Else
						If Trim(CurrentYear) = Trim((ay_First_part + 1) & "-" & (Val(Mid(AssYear, 6)) + 1)) Then
							ExcelSheet.Cells(1, FirstTime) = Space(10) & "AY " & CurrentYear & Space(140) & "AY " & CurrentYear
                            Call ExcelCellMerge(ExcelSheet.application, ExcelSheet.Range(excelcol(FirstTime) & "1:" & excelcol(ExcelRow - 1) & "1"))
                            ExcelSheet.Range(excelcol(FirstTime) & "1:" & excelcol(ExcelRow - 1) & "1").Interior.color = &HB7CFFF
						End If
					End If						
					CurrentYear = MSFGextra.TextMatrix(RecordStartRow - 2, ColCount)
					FirstTime = ExcelRow
				End If
			End If
		Next ColCount
        ' The last band is closed here up to the final column, C1:D1 in the example. It always
        ' gets the padded label and the second fill, whatever its year.
        If CurrentYear <> "" Then
            ExcelSheet.Cells(1, FirstTime) = Space(10) & "AY " & CurrentYear & Space(140) & "AY " & CurrentYear
            Call ExcelCellMerge(ExcelSheet.application, ExcelSheet.Range(excelcol(FirstTime) & "1:" & excelcol(ExcelRow) & "1"))
            ExcelSheet.Range(excelcol(FirstTime) & "1:" & excelcol(ExcelRow) & "1").Interior.color = &HB7CFFF
        End If
		' The counter is reset so the second pass maps grid columns to the same sheet columns as
		' the first pass.
		ExcelRow = 0
		
		For ColCount = 0 To MSFGextra.Cols - 1
			S = False
			If MSFGextra.ColWidth(ColCount) > 0 Then
                S = True
            ElseIf MSFGextra.ColWidth(ColCount) = 0 Then 
                Code = MSFGextra.TextMatrix(0, ColCount)
                RowCodepos = getrownum(Code, 0, msfgMISDetail, 1)
				If Trim(msfgMISDetail.TextMatrix(RowCodepos, ColCodePos)) = "1" Then S = True 
			End If 

			If S = True Then
				ExcelRow = ExcelRow + 1
                ' Values start at sheet row 2 because row 1 holds the year bands.
                ColAYpos = 2
                ' Grid row 2 of each column holds the width applied to the sheet column.
                ExcelSheet.Cells(, ExcelRow).columnwidth = Val(MSFGextra.TextMatrix(2, ColCount))
				
				tempstr = validation(ColCount)
				' The first letter of the column's validation string picks the format: N or B
				' gives a right-aligned integer format, D gives a date format, and anything else
				' stays as text.
				If Mid(Trim(tempstr), 1, 1) = "N" OrElse Mid(Trim(tempstr), 1, 1) = "B" Then
                    ExcelSheet.columns(excelcol(ExcelRow) & ":" & excelcol(ExcelRow)).NumberFormat = "0"
                    ExcelSheet.columns(excelcol(ExcelRow) & ":" & excelcol(ExcelRow)).HorizontalAlignment = xlRight
				Else
					If Mid(Trim(tempstr), 1, 1) = "D" Then
                        ExcelSheet.columns(excelcol(ExcelRow) & ":" & excelcol(ExcelRow)).NumberFormat = "[$-409]d/mmm/yyyy;@"
					End If
				End If
                ExcelSheet.Cells(1, ExcelRow).HorizontalAlignment = xlCenter
                ExcelSheet.Cells(2, ExcelRow).HorizontalAlignment = xlGeneral
                For RowCount = 0 To MSFGextra.Rows - 1
                    ' Hidden rows are left out, and so is the year row, because it already appears
                    ' in the row 1 bands.
                    If MSFGextra.RowHeight(RowCount) > 0 And RowCount <> RecordStartRow - 2 Then
                        With MSFGextra
                            ExcelSheet.Cells(ColAYpos, ExcelRow).value = .TextMatrix(RowCount, ColCount)
                        End With
                        ColAYpos = ColAYpos + 1
                    End If
                Next RowCount
			End If 
		Next ColCount
        ExcelApp.Visible = True
		
		PicAdvTaxPlanExport.Enabled = True
		Exit Sub
' The button is re-enabled on failure as well, and the error is logged with the handler's name.
ErrHand: 
        PicAdvTaxPlanExport.Enabled = True
		msglog(Err.Description & Space(10) & "PicAdvTaxPlanExport", False, True)
    End Sub

End Class
