' Adds ten amount columns after a total-amount column on a working sheet, with header labels and,
' optionally, first values drawn from a main sheet. Row 1 of the working sheet holds settings:
' column 3 gives the first data row i, and column 5 gives the total-amount column. Those settings
' are saved before the columns are inserted and written back afterwards, so they keep their
' positions. Headers go on row i-2 and a dash line on row i-1. The sheet is unprotected for the
' edits and protected again at the end or on error.
Option Strict Off
Option Explicit On
Imports ADODB
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Module modFunction2
	
	Public Sub ITRSWXlSheetCreateAmtCols(ByRef SwSheet As Object, ByRef MainSheet As Object, ByRef xlTotAmtCellBackColor As Double, ByRef MainSheetXlRow As Integer, Optional ByVal WithValues As Boolean = False, Optional ByVal MW_Amt As String = "", Optional ByVal Particularscol As Integer = 0)
		'ITRSWPFXlSheet
		'--------------------------------
		On Error GoTo Err_Handler
		Dim i As Integer
		Dim x As Integer
		Dim twolast As Integer
		Dim onelast As Integer
		Dim rng_addr As String
		Dim rng_val(,) As Object
		Dim enableEvents As Boolean
		Dim k_up As Integer
		Dim ii As Integer
		Dim errEx As Exception
		enableEvents = SwSheet.Application.EnableEvents
		SwSheet.Unprotect(db_password)
		' Row i is the first data row, and the headers sit two rows above it, so an i below 3
		' gives an invalid row and drops into the error handler.
		i = Val(SwSheet.Cells(1, 3).value)
		twolast = Val(SwSheet.Cells(1, 5).value)
		With SwSheet.Range(SwSheet.Cells(1, get_TextUsedRangeRowCol(SwSheet, False, True)), SwSheet.Cells(1, get_TextUsedRangeRowCol(SwSheet, False, False, False, True)))
			rng_val = VB6.CopyArray(.value)
			rng_addr = .address
			.ClearContents()
		End With
		' Shift -4161 moves the existing columns right: with twolast = 5, columns 6 to 15 are new
		' and blank, and the old column 6 becomes column 16.
		SwSheet.Range(SwSheet.columns(twolast + 1), SwSheet.columns(twolast + 10)).Insert(Shift:=-4161, copyorigin:=CByte(0))
		'::==> Updating Total Amount
		SwSheet.Range(rng_addr).value = VB6.CopyArray(rng_val)
		'************************************************************************************
		With SwSheet.Range(SwSheet.Cells(i - 2, twolast), SwSheet.Cells(i - 2, twolast + 10))
			.NumberFormat = "General"
			.HorizontalAlignment = -4152
			.columnwidth = 12
			.Locked = True
			.FormulaHidden = True
		End With
		'****************************************************************************************
		'::==> Updates total Amount
		SwSheet.Cells(i - 2, twolast).value = "Total Amount"
		'::==> Updates Year
		For x = 1 To 10
			If x = 1 Then
				' The first header is a live formula. MainSheet F1 holds an address on that sheet,
				' and when that cell equals 1 the header reads "Amount"; otherwise it reads "B/S
				' 1" for the first sheet or "P&L 1" for any other sheet.
				SwSheet.Cells(i - 2, twolast + x).formula = "=IF('" & MainSheet.Name & "'!" & MainSheet.Range("F1").value & "=1,""Amount"",""" & IIf(MainSheet.Index = 1, "B/S", "P&L") & " 1"")"
			Else
				' For example, x = 3 on a main sheet with Index 2 gives "P&L 3".
				SwSheet.Cells(i - 2, twolast + x).value = IIf(MainSheet.Index = 1, "B/S ", "P&L ") & x
			End If
		Next x
		'Printing Description in Cell
		SwSheet.Range(SwSheet.Cells(i - 1, 1), SwSheet.Cells(i - 1, get_TextUsedRangeRowCol(SwSheet, False, False, False, True))).value = "-"
		SwSheet.Range(SwSheet.Cells(1, twolast), SwSheet.Cells(1, twolast + 10)).Orientation = 90
		SwSheet.Cells(1, 6).value = MainSheet.Cells(1, 1).value
		SwSheet.Cells(1, 7).value = MainSheetXlRow
		If WithValues Then
			If MW_Amt <> "" Then
				SwSheet.Cells(i, 1).value = Trim(MainSheet.Cells(MainSheetXlRow, Particularscol).value)
				SwSheet.Cells(i, twolast).value = MW_Amt
			End If
			'****************************************************************************************************************
			'Any Change here Refine with INTERIM CHANGE
			'It is used for dynamic Sheet Change in accordance with the amount of data in the sheet
			If get_TextUsedRangeRowCol(SwSheet, False, False, True, False) >= i Then
				With SwSheet.Range(SwSheet.Cells(i, twolast), SwSheet.Cells(get_TextUsedRangeRowCol(SwSheet, False, False, True, False), twolast))
					enableEvents = SwSheet.Application.EnableEvents
					SwSheet.Application.EnableEvents = True
					' Events are switched on for this copy so the sheet's change handlers react to
					' the values placed in the next column; the earlier event state is restored
					' right after.
					.Offset(columnoffset:=1).value = .value
					SwSheet.Application.EnableEvents = enableEvents
					' Both sheets are unprotected again so later edits still work if those
					' handlers protected them.
					SwSheet.Unprotect(db_password)
					MainSheet.Unprotect(db_password)
				End With
			End If
		End If
		' -4121 is the downward direction, so the range runs from row i to the last filled cell
		' below it in the total column.
		With SwSheet.Range(SwSheet.Cells(i, twolast), SwSheet.Cells(i, twolast).End(-4121))
			.Locked = True
			.Interior.color = xlTotAmtCellBackColor
		End With
		'****************************************************************************************************
		
		SwSheet.Select()
		SwSheet.Cells(i, 1).Select()
		'::==> Protecting The Sheet
		SwSheet.Protect(db_password, DrawingObjects:=True, contents:=True, Scenarios:=True)
		Exit Sub
Err_Handler: 
		' The error is logged with the procedure name, events and sheet protection are restored,
		' and the error is passed to the caller.
		errEx = Err.GetException()
		msglog(Err.Description & Space(10) & "ITRSWXlSheetCreateAmtCols")
		' The event state restored here is whichever state was captured last, either at the start
		' or just before the copy.
		SwSheet.Application.EnableEvents = enableEvents
		SwSheet.Protect(db_password, DrawingObjects:=True, contents:=True, Scenarios:=True)
		Throw errEx
	End Sub
End Module
