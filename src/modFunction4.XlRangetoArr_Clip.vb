' Reads a block of a worksheet into a two-dimensional array by way of the clipboard. Before the
' copy, it records each active autofilter criterion and then switches filtering off. It also notes
' which columns and rows are hidden and unhides them, so that every cell in the block is copied.
' After the array is filled, it hides those columns and rows again and reapplies the saved
' filters.
Option Strict Off
Option Explicit On

Imports ADODB
Partial Module modFunction4
	
	Public Function XlRangetoArr_Clip(ByRef xlSH As Object, ByRef arraydata(,) As Object, Optional ByRef StartRow As Integer = 1, Optional ByRef startCol As Integer = 1, Optional ByRef EndRow As Integer = -1, Optional ByRef EndCol As Integer = -1) As Boolean
		On Error GoTo ErrHandler
		Dim i As Object
		Dim arrstr() As String
		Dim slashcount As Integer
		Dim rw As Integer
		Dim FilterApplied As Boolean
		Dim r As Integer
		
		Dim j As Integer
		
		Dim Filters(,) As String
		Dim filterAddress As String

		Dim p As Integer
        Dim cellCount As Integer
        Dim arrHcols() As String = Nothing
        Dim arrHrows() As String = Nothing
        Dim clipboardRng As String
		
		Filters = Nothing
		filterAddress = "" 
		clipboardRng = "" 
		cellCount = - 1
		p = - 1
		
		Dim IsClipCopied As Object
		Dim hiddencolAdded As Boolean = False
		' An end of -1 means none was given, so the used-range helper supplies the last used row
		' or column.
		If EndRow = - 1 Then
			EndRow = get_TextUsedRangeRowCol(xlSH, False, False, True, False)
		End If
		If EndCol = - 1 Then
			EndCol = get_TextUsedRangeRowCol(xlSH, False, False, False, True)
		End If
		
		IsClipCopied = xlSH.Range(xlSH.Cells(StartRow, startCol), xlSH.Cells(EndRow, EndCol))
		
		If xlSH.AutoFilterMode = True Then
			
			FilterApplied = True
			With xlSH.AutoFilter
				filterAddress = .Range.address
				With .Filters
					' Rows are indexed by filter field number from 1, and row 0 stays unused.
					' Column 1 holds Criteria1, column 2 the operator and column 3 Criteria2.
					ReDim Filters(.count, 3)
					For j = 1 To .count
						With .Item(j)
							If .On Then
								If IsArray(.Criteria1) Then
									i = .Criteria1
									For r = LBound(i) To UBound(i)
										' List criteria are joined with "|" and their "=" is
										' dropped. For example, {"=A","=B"} is stored as "A|B".
										If r = 1 Then
											Filters(j, 1) = Replace(i(r), "=", "")
										Else
											Filters(j, 1) = Filters(j, 1) & "|" & Replace(i(r), "=", "")
										End If
									Next 
									i = Nothing
								Else
									Filters(j, 1) = .Criteria1
									If .Operator Then
										Filters(j, 2) = .Operator
										Filters(j, 3) = .Criteria2
									End If
								End If
							End If
						End With
					Next 
				End With
			End With
			' Removing the autofilter shows the filtered-out rows, so they are copied too.
			xlSH.AutoFilterMode = False
		End If
		
		With xlSH
			j = 1
			Do Until j > EndCol
				
				If .columns(j).Hidden = True Then
					If p =  - 1 Then p = 0
					ReDim Preserve arrHcols(p)
					' Hidden column addresses such as "C:C," are packed into chunks that stay at
					' or under 255 characters, so that each chunk can be passed whole to Range
					' later. When an address would push a chunk past that length, a new chunk is
					' started.
					If Len(arrHcols(p) & Replace(.columns(j).address, "$", "") & ",") > 255 Then
						p = p + 1
						ReDim Preserve arrHcols(p)
					End If
					arrHcols(p) = arrHcols(p) & Replace(.columns(j).address, "$", "") & ","
				End If
				j = j + 1
			Loop 
		End With
		
		xlSH.Range(xlSH.columns(1), xlSH.columns(EndCol)).EntireColumn.Hidden = False
		
		With xlSH
			j = 1
			Do Until j > EndRow
				
				If .rows(j).Hidden = True Then
					' cellCount is the index of the last hidden-row chunk, and -1 means no row was
					' hidden.
					If cellCount =  - 1 Then cellCount = 0
					ReDim Preserve arrHrows(cellCount)
					If Len(arrHrows(cellCount) & Replace(.rows(j).address, "$", "") & ",") > 255 Then
						cellCount = cellCount + 1
						ReDim Preserve arrHrows(cellCount)
					End If
					arrHrows(cellCount) = arrHrows(cellCount) & Replace(.rows(j).address, "$", "") & ","
				End If
				j = j + 1
			Loop 
		End With
		
		xlSH.Range(xlSH.rows(1), xlSH.rows(EndRow)).EntireRow.Hidden = False
		
		modFunction2.ExcelRangeCopy(IsClipCopied, clipboardRng)
		' The clipboard text is passed with the sheet and start position to fill arraydata.
		CopyFrmClipboardToArr(clipboardRng, arraydata, xlSH, StartRow, startCol)
		
		If p <>  - 1 Then
			For j = 0 To UBound(arrHcols)
				
				' The trailing comma is trimmed so the chunk is a valid multi-area address.
				arrHcols(j) = Mid(arrHcols(j), 1, Len(arrHcols(j)) - 1)
				xlSH.Range(arrHcols(j)).EntireColumn.Hidden = True
			Next 
		End If
		
		Erase arrHcols
		
		If cellCount <>  - 1 Then
			For j = 0 To UBound(arrHrows)
				
				arrHrows(j) = Mid(arrHrows(j), 1, Len(arrHrows(j)) - 1)
				xlSH.Range(arrHrows(j)).EntireRow.Hidden = True
			Next 
		End If
		
		Erase arrHrows
		
		If FilterApplied = True Then
			
			For rw = 1 To UBound(Filters)
				
				If Filters(rw, 1) <> "" Then
					
					If InStr(1, Filters(rw, 1), "|") > 0 Then
						
						arrstr = Split(Filters(rw, 1), "|")
						If Filters(rw, 1) = "" Then
							slashcount =  - 1
						Else
							slashcount = UBound(arrstr)
						End If
						
						' Operator 7 is xlFilterValues, which restores a multi-value list filter.
						xlSH.Range(filterAddress).AutoFilter(Field:=rw, Criteria1:=arrstr, Operator:=7)
						arrstr = Nothing
					Else
						
						If Filters(rw, 2) <> "" Then
							xlSH.Range(filterAddress).AutoFilter(Field:=rw, Criteria1:=Filters(rw, 1), Operator:=Filters(rw, 2), Criteria2:=Filters(rw, 3))
						Else
							xlSH.Range(filterAddress).AutoFilter(Field:=rw, Criteria1:=Filters(rw, 1))
						End If
					End If
				End If
			Next 
		End If
		
		' True only when copying produced clipboard text; otherwise the result stays False.
		If clipboardRng <> "" Then XlRangetoArr_Clip = True
		
		Exit Function
ErrHandler: 
		msglog(Err.Description & Space(10) & "XlRangetoArr_Clip", False, True)
	End Function
End Module
