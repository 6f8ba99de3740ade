' Fills a child grid with matching rows from the master grid MDIItax.MSFGYRCH, walking the child's
' category rows downward from StartRow. For each category row it finds a block of master rows. For
' the MAIN window the block comes from the yrcharrindexposition index table; for other windows it
' is found by scanning for rows whose name column equals the window name. It then tests each
' master row against the category's filter text in column 14 and the form number held in column
' 19. Rows that pass and hold a value go to ListItemsExistCheck, and when that returns False a new
' child row is added and filled from master columns 1 and 3. The module-level rowsel, colsel and
' totalsubwindowcolumns are set along the way, and opening a linked window can end the routine
' early.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports System.Data.SqlClient

Partial Module ModYrch
	
	''' <summary>
	''' msfg1 is the grid being filled, and StartRow is the row just before the first one examined.
	''' yrchfbt_child picks the master column that holds the window name: 0 when False, 32 when
	''' True. Rspass is only passed on to ListItemsExistCheck.
	''' </summary>
	Private Sub getrowsofcategoryyrch(ByRef ConnYrCh As ADODB.Connection, ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByRef filename As String, ByVal StartRow As Integer, ByVal windowname As String, ByVal rs As ADODB.Recordset, ByRef yrcharrindexposition() As Integer, Optional ByRef yrchfbt_child As Boolean = False, Optional ByRef Rspass As ADODB.Recordset = Nothing)
		' Any runtime error in the loops below goes to labeldescription.
		On Error GoTo labeldescription
		' rowscount holds how many rows were added under the current category row; the outer loop
		' steps x by rowscount + 1 so those rows are not read as category rows.
		Dim rowscount As Integer
		
		' These bound the master rows searched for one category: from is the first row and to is
		' the exclusive end.
		Dim formulaindex_FilterCateto, formulaindex_FilterCatefrom As Integer
		' flag turns True once a master row has been accepted for the current category; after
		' that, a master row whose column 14 text stops matching the filter ends the scan.
		Dim flag, flag1, NOVALUE As Boolean
		Dim checkforcriteria As String
		Dim j_index As Integer
		Dim mainctrval As Boolean
		' NOWAYTOCHANGE decides whether the column 17 link is followed for the row just handled;
		' it is set True whenever a row is added here.
		Dim NOWAYTOCHANGE As Boolean
		' Holds totalsubwindowcolumns so it can be restored after gotochildwindowwhileopen.
		Dim Temptotalsubwindowcolumns As Integer
		
		Dim xprincomp_filterval As String
		' strnewform is the number between the first and second backslash of a master row's column
		' 19, and strnewform_Comp is the same number for the child category row; a master row is
		' accepted only when they agree.
		Dim strnewform As Integer
		' istrnewform is the number after the last backslash in the child row's column 19 and
		' splits the column 14 filter text: the first istrnewform - 1 characters and the text from
		' istrnewform + 2 onward are compared, and the two characters between are ignored.
		' strnewform_ColorFlag is the master column read for the window name.
		Dim istrnewform, strnewform_Comp, strnewform_ColorFlag As Integer

        Dim fullWindowName As String
        Dim ist, i, PosPlus, RowPosPlus As Integer
        fullWindowName = windowname

		' A window name may carry a "+n" position suffix. For example, "FBT+2" gives windowname
		' "FBT" and PosPlus 2. fullWindowName keeps the full text for matching the master
		' grid's name column.
		If InStr(1, windowname, "+") > 0 Then
			PosPlus = Val(Trim(Mid(Trim(windowname), InStr(1, Trim(windowname), "+") + 1)))
			windowname = Trim(Mid(Trim(windowname), 1, InStr(1, Trim(windowname), "+") - 1))
		Else
			PosPlus = 0
		End If
		
		
		' For FBR the master block also stops at the first row whose column 32 contains "+".
		If UCase(Trim(windowname)) = "FBR" Then
			mainctrval = True
		Else
			mainctrval = False
		End If

        Dim x As Integer

		If (yrchfbt_child = False) Then
			strnewform_ColorFlag = 0
		Else
			strnewform_ColorFlag = 32
		End If
		
		' The loop advances x before reading, so the first row examined is StartRow + 1.
		x = StartRow

        ' msfg1.Rows is read again on each pass, so rows added by addrow extend the walk; the loop
        ' stops when the next x would reach msfg1.Rows - 1.
        Do Until x + rowscount + 1 >= msfg1.Rows - 1
			x = x + rowscount + 1
			rowscount = 0
            ' Only category rows are expanded: column 9 must be "0", and column 11, which is later
            ' searched for "1" and "3" to choose the columns to copy, must be neither empty nor
            ' "-".
            If Trim(msfg1.get_TextMatrix(x, 9)) = "0" And Not Trim(msfg1.get_TextMatrix(x, 11)) = "-" And Not Trim(msfg1.get_TextMatrix(x, 11)) = "" Then
                xprincomp_filterval = Trim(msfg1.get_TextMatrix(x, 14))
                ' Example: column 19 text "A\3\7" gives istrnewform 7 here and strnewform_Comp 3
                ' below. With no backslash, InStrRev returns 0 and Val reads the whole text; a
                ' result of 0 falls back to 15.
                istrnewform = Val(Mid(Trim(msfg1.get_TextMatrix(x, 19)), InStrRev(Trim(msfg1.get_TextMatrix(x, 19)), "\") + 1))
                If istrnewform = 0 Then
                    istrnewform = 15
                End If
				flag = False
				rowscount = 0
				strnewform_Comp = 0
                ' strnewform_Comp is read only when column 19 holds two backslashes; otherwise it
                ' stays 0 and is raised to 1 inside the scan loop.
                If InStr(1, msfg1.get_TextMatrix(x, 19), "\") > 0 Then
                    ist = InStr(1, Trim(msfg1.get_TextMatrix(x, 19)), "\") + 1
                    i = InStr(ist, Trim(msfg1.get_TextMatrix(x, 19)), "\")

                    If i > 0 Then strnewform_Comp = Val(Trim(Mid(Trim(msfg1.get_TextMatrix(x, 19)), ist, i - ist)))

                End If
                ' For MAIN the block comes from yrcharrindexposition, indexed by the first
                ' character of column 8.
                If UCase(Trim(windowname)) = "MAIN" Then
                    ' chekcing the row from the point formulaindex_FilterCatefrom
                    formulaindex_FilterCatefrom = yrcharrindexposition(Mid(Trim(msfg1.get_TextMatrix(x, 8)), 1, 1))

                    ' Example: column 8 starting with "3" gives from = yrcharrindexposition(3); if
                    ' entries 4 and 5 are -1 and entry 6 is 120, the block ends before row 120.
                    ' With Option Strict Off, "3" + 1 is added as numbers, giving 4.
                    For j_index = Val(Mid(Trim(msfg1.get_TextMatrix(x, 8)), 1, 1) + 1) To UBound(yrcharrindexposition)
                        formulaindex_FilterCateto = yrcharrindexposition(j_index)
                        If Not formulaindex_FilterCateto = -1 Then
                            Exit For
                        End If
                    Next
                    ' If every later entry is -1, the block runs to the end of the master grid.
                    If formulaindex_FilterCateto = -1 Then
                        formulaindex_FilterCateto = MDIItax.MSFGYRCH.Rows
                    End If
                Else
                    ' Other windows search from yrcharrindexposition(10) for the first row whose
                    ' name column equals fullWindowName, suffix included. If no row matches, the
                    ' For leaves from at MSFGYRCH.Rows and the guard inside the scan loop exits at
                    ' once.
                    For formulaindex_FilterCatefrom = yrcharrindexposition(10) To MDIItax.MSFGYRCH.Rows - 1
                        If fullWindowName = MDIItax.MSFGYRCH.get_TextMatrix(formulaindex_FilterCatefrom, strnewform_ColorFlag) Then
                            Exit For
                        End If
                    Next
                    If mainctrval = False Then
                        ' The block ends at the first following row with a different name, or at
                        ' MSFGYRCH.Rows if the name runs to the end.
                        For formulaindex_FilterCateto = formulaindex_FilterCatefrom + 1 To MDIItax.MSFGYRCH.Rows - 1
                            If Not fullWindowName = MDIItax.MSFGYRCH.get_TextMatrix(formulaindex_FilterCateto, strnewform_ColorFlag) Then
                                Exit For
                            End If
                        Next
                    Else
                        ' For FBR a "+" in master column 32 also closes the block, even while the
                        ' name column still matches.
                        For formulaindex_FilterCateto = formulaindex_FilterCatefrom + 1 To MDIItax.MSFGYRCH.Rows - 1
                            If Not fullWindowName = MDIItax.MSFGYRCH.get_TextMatrix(formulaindex_FilterCateto, strnewform_ColorFlag) Then
                                Exit For
                            End If
                            If InStr(1, MDIItax.MSFGYRCH.get_TextMatrix(formulaindex_FilterCateto, 32), "+") > 0 Then
                                Exit For
                            End If
                        Next
                    End If

                    ' to find the next seq window's index position
                End If

                ' Scans the master block row by row. formulaindex_FilterCateto is the exclusive end.
                Do Until formulaindex_FilterCatefrom >= formulaindex_FilterCateto
					'added the next line to avoid error

					If formulaindex_FilterCatefrom >= MDIItax.MSFGYRCH.Rows Then Exit Do

                    strnewform = 0

                    ' Parses the master row's form number the same way as strnewform_Comp.
                    If InStr(1, MDIItax.MSFGYRCH.get_TextMatrix(formulaindex_FilterCatefrom, 19), "\") > 0 Then
                        ist = InStr(1, Trim(MDIItax.MSFGYRCH.get_TextMatrix(formulaindex_FilterCatefrom, 19)), "\") + 1
                        i = InStr(ist, Trim(MDIItax.MSFGYRCH.get_TextMatrix(formulaindex_FilterCatefrom, 19)), "\")
                        If i > 0 Then strnewform = Val(Trim(Mid(Trim(MDIItax.MSFGYRCH.get_TextMatrix(formulaindex_FilterCatefrom, 19)), ist, i - ist)))

                    End If
                    ' A form number of 0 (no two backslashes, or no number) becomes 1 on both
                    ' sides, so rows without one count as form 1.
                    If strnewform = 0 Then
						strnewform = 1
					End If
					If strnewform_Comp = 0 Then
						strnewform_Comp = 1
					End If
                    ' VB evaluates And before Or here, so the scan ends in two cases: once a row
                    ' has been accepted and this row's column 14 differs from the filter's prefix
                    ' or suffix, or at any point when this row's form number differs. With
                    ' istrnewform 7, "ABCDEF12XYZ" and "ABCDEF34XYZ" match, because characters 7
                    ' and 8 are skipped.
                    If flag = True And (Not Trim(Mid(Trim(MDIItax.MSFGYRCH.get_TextMatrix(formulaindex_FilterCatefrom, 14)), 1, istrnewform - 1)) = Trim(Mid(xprincomp_filterval, 1, istrnewform - 1)) Or Not Trim(Mid(Trim(MDIItax.MSFGYRCH.get_TextMatrix(formulaindex_FilterCatefrom, 14)), istrnewform + 2)) = Trim(Mid(xprincomp_filterval, istrnewform + 2))) Or Not strnewform = strnewform_Comp Then
						' rowsel is set to x + rowscount - 1 before checkforaddrow runs;
						' checkforaddrow is called only for grids whose row 0 column 19 contains
						' "F".
						rowsel = x + rowscount - 1
                        If InStr(1, msfg1.get_TextMatrix(0, 19), "F") > 0 Then
                            checkforaddrow(msfg1, 0)
                        End If
                        Exit Do
                    Else
                        ' RowPosPlus must equal PosPlus, so "FBT+2" rows serve only the FBT+2
                        ' window and plain "FBT" rows only the unsuffixed one.
                        checkforcriteria = MDIItax.MSFGYRCH.get_TextMatrix(formulaindex_FilterCatefrom, strnewform_ColorFlag)
                        If InStr(1, checkforcriteria, "+") > 0 Then
                            RowPosPlus = Val(Trim(Mid(Trim(checkforcriteria), InStr(1, Trim(checkforcriteria), "+") + 1)))
                            checkforcriteria = Trim(Mid(Trim(checkforcriteria), 1, InStr(1, Trim(checkforcriteria), "+") - 1))
                        Else
                            RowPosPlus = 0
                        End If
                        ' 1 is fbr ,fbt.....hardwritten
                        If UCase(checkforcriteria) = UCase(Trim(windowname)) And Trim(MDIItax.MSFGYRCH.get_TextMatrix(formulaindex_FilterCatefrom, 9)) = "0" And PosPlus = RowPosPlus Then
                            ' the inva in 9 is from rs.recordset fields("inva") which will be "0" for all rows
                            If (Trim(MDIItax.MSFGYRCH.get_TextMatrix(formulaindex_FilterCatefrom, 14)) = xprincomp_filterval And strnewform = strnewform_Comp) Or ((Trim(Mid(Trim(MDIItax.MSFGYRCH.get_TextMatrix(formulaindex_FilterCatefrom, 14)), 1, istrnewform - 1)) = Trim(Mid(xprincomp_filterval, 1, istrnewform - 1))) And (Trim(Mid(Trim(MDIItax.MSFGYRCH.get_TextMatrix(formulaindex_FilterCatefrom, 14)), istrnewform + 2)) = Trim(Mid(xprincomp_filterval, istrnewform + 2)))) And strnewform = strnewform_Comp Then
                                ' A row passes when its column 14 equals the filter exactly or
                                ' matches it outside the two skipped characters, and its form
                                ' number agrees. NOVALUE starts True and is cleared when check_DB
                                ' returns True or AvoidCategory applies; only rows still True go
                                ' on to be added.
                                NOVALUE = True

                                If check_DB(MDIItax.MSFGYRCH.get_TextMatrix(formulaindex_FilterCatefrom, 1), formulaindex_FilterCatefrom, xprincomp_filterval, windowname) = True Then
                                    NOVALUE = False
                                Else
                                    'This logic is to even out avoid row for the main form as well
                                    'This considers Cost of Goods Sold and Other Charges and If cateogory is from "04.COST OF GOODS SOLD" or "06.OTHER CHARGES" then 'At the beginning of year' is same for all

                                    'If the code is for the main form and the category is either 04.COST OF GOODS SOLD or 06.OTHER CHARGES then do not check for At the beginning of year
                                    If AvoidCategory(windowname, xprincomp_filterval) Then
                                        NOVALUE = False
                                    End If
                                End If

                                If NOVALUE = True Then
                                    ' On the unsuffixed window, a row whose column 16 contains
                                    ' "E\" or "C\" is skipped when the next master row is also a
                                    ' column-9 "0" row. The AndAlso checks keep the read of the
                                    ' next row inside MSFGYRCH.Rows.
                                    If Not ((InStr(MDIItax.MSFGYRCH.get_TextMatrix(formulaindex_FilterCatefrom, 16), "E\") > 0 Or InStr(MDIItax.MSFGYRCH.get_TextMatrix(formulaindex_FilterCatefrom, 16), "C\") > 0) And PosPlus = 0 AndAlso formulaindex_FilterCatefrom + 1 < MDIItax.MSFGYRCH.Rows AndAlso Trim(MDIItax.MSFGYRCH.get_TextMatrix(formulaindex_FilterCatefrom + 1, 9)) = "0") Then
                                        ' Setting flag here means later master rows must keep
                                        ' matching the filter text, or the scan for this category
                                        ' ends.
                                        flag = True
                                        ' The value tested is master column 3 when msfg1's row 0
                                        ' column 19 contains "F", otherwise column 1. An empty
                                        ' value still sets flag, but no row is added.
                                        If IIf(InStr(1, msfg1.get_TextMatrix(0, 19), "F") > 0, Trim(MDIItax.MSFGYRCH.get_TextMatrix(formulaindex_FilterCatefrom, 3)), Trim(MDIItax.MSFGYRCH.get_TextMatrix(formulaindex_FilterCatefrom, 1))) <> "" Then
                                            NOWAYTOCHANGE = False
                                            ' ListItemsExistCheck receives rowscount and
                                            ' NOWAYTOCHANGE along with the row positions; when it
                                            ' returns False the row is added here.
                                            If Not ListItemsExistCheck(windowname, msfg1, MDIItax.MSFGYRCH, formulaindex_FilterCatefrom, x, rowscount, NOWAYTOCHANGE, False, False, -1, -1, Rspass) Then
                                                NOWAYTOCHANGE = True
                                                rowscount = rowscount + 1

                                                rowsel = x + rowscount - 1
                                                ' rowsel is set to the target row x + rowscount - 1
                                                ' just before addrow, and the copied values below
                                                ' are written into that same row.
                                                addrow(msfg1, 0, False, False, False)
                                                ' Column 1 is copied only when the category row's
                                                ' column 11 contains "1". ChkPrevYearInput decides
                                                ' whether the copied cell goes through
                                                ' ImportedCellMakeInputFinal, and then
                                                ' Inpvaldn_basedonFormula runs for the row.
                                                If InStr(1, msfg1.get_TextMatrix(x, 11), "1") > 0 Then
                                                    msfg1.set_TextMatrix(x + rowscount - 1, 1, MDIItax.MSFGYRCH.get_TextMatrix(formulaindex_FilterCatefrom, 1))
                                                    If ChkPrevYearInput(MDIItax.MSFGYRCH, 1, formulaindex_FilterCatefrom, "", "", "", "", 1) Then
                                                        ImportedCellMakeInputFinal(msfg1, 1, x + rowscount - 1, False, "")
                                                    End If
                                                    Inpvaldn_basedonFormula(msfg1, x + rowscount - 1, True, True, True, -1, "")
                                                End If

                                                ' Column 3 is copied only for grids whose row 0
                                                ' column 19 contains "F" and when column 11 contains
                                                ' "3". Here Inpvaldn_basedonFormula runs before the
                                                ' previous-year check, the reverse of the column 1
                                                ' order.
                                                If InStr(1, msfg1.get_TextMatrix(0, 19), "F") > 0 Then
                                                    If InStr(1, msfg1.get_TextMatrix(x, 11), "3") > 0 Then
                                                        msfg1.set_TextMatrix(x + rowscount - 1, 3, MDIItax.MSFGYRCH.get_TextMatrix(formulaindex_FilterCatefrom, 3))
                                                        Inpvaldn_basedonFormula(msfg1, x + rowscount - 1, True, True, True, -1, "")
                                                        If ChkPrevYearInput(MDIItax.MSFGYRCH, 3, formulaindex_FilterCatefrom, "", "", "", "", 3) Then
                                                            ImportedCellMakeInputFinal(msfg1, 3, x + rowscount - 1, False, "")
                                                        End If


                                                    End If
                                                End If
                                                ' On MAIN, a new row whose next master row is also a
                                                ' column-9 "0" row gets "-" in column 16; AndAlso
                                                ' keeps that lookahead inside the master grid.
                                                If UCase(Trim(windowname)) = "MAIN" Then
                                                    If formulaindex_FilterCatefrom + 1 < MDIItax.MSFGYRCH.Rows AndAlso Trim(MDIItax.MSFGYRCH.get_TextMatrix(formulaindex_FilterCatefrom + 1, 9)) = "0" Then
                                                        msfg1.set_TextMatrix(x + rowscount - 1, 16, "-")
                                                    End If
                                                End If

                                            End If
                                            ' The link is followed only when both the master row
                                            ' and the target child row have a column 17 value
                                            ' other than empty or "-", and only when the master
                                            ' value carries a "+".
                                            If NOWAYTOCHANGE = True Then
                                                If Not Trim(MDIItax.MSFGYRCH.get_TextMatrix(formulaindex_FilterCatefrom, 17)) = "" And Not Trim(MDIItax.MSFGYRCH.get_TextMatrix(formulaindex_FilterCatefrom, 17)) = "-" Then
                                                    If Not Trim(msfg1.get_TextMatrix(x + rowscount - 1, 17)) = "" And Not Trim(msfg1.get_TextMatrix(x + rowscount - 1, 17)) = "-" Then
                                                        msfg1.Col = 1
                                                        msfg1.Row = x + rowscount - 1
                                                        rowsel = msfg1.Row
                                                        ' colsel is the number after the last comma in the
                                                        ' row's column 11; for example, "1,3" gives 3, and
                                                        ' text with no comma is read whole.
                                                        colsel = Val(Trim(Mid(Trim(msfg1.get_TextMatrix(x + rowscount - 1, 11)), InStrRev(Trim(msfg1.get_TextMatrix(x + rowscount - 1, 11)), ",") + 1)))
                                                        If InStr(1, MDIItax.MSFGYRCH.get_TextMatrix(formulaindex_FilterCatefrom, 17), "+") > 0 Then
                                                            ' The part of column 17 before "+" is checked with
                                                            ' ChkRowDelForsw, while the full column 17 text is
                                                            ' passed to the open call.
                                                            checkforcriteria = Mid(MDIItax.MSFGYRCH.get_TextMatrix(formulaindex_FilterCatefrom, 17), 1, InStr(1, MDIItax.MSFGYRCH.get_TextMatrix(formulaindex_FilterCatefrom, 17), "+") - 1)
                                                            If ChkRowDelForsw(checkforcriteria) = False Then


                                                                ' Windows other than FBR, WTX and 92E open the link
                                                                ' through gotosubwindowwhileopen and then set
                                                                ' totalsubwindowcolumns to 5. Those three windows
                                                                ' use gotochildwindowwhileopen, with
                                                                ' totalsubwindowcolumns saved and restored around
                                                                ' the call.
                                                                If Not UCase(Trim(windowname)) = "FBR" And Not UCase(Trim(windowname)) = "WTX" And Not UCase(Trim(windowname)) = "92E" Then
                                                                    flag1 = False
                                                                    gotosubwindowwhileopen(ConnYrCh, msfg1, filename, Trim(MDIItax.MSFGYRCH.get_TextMatrix(formulaindex_FilterCatefrom, 17)), yrcharrindexposition, True, flag1)
                                                                    totalsubwindowcolumns = 5
                                                                    ' When flag1 comes back True the routine ends at
                                                                    ' once, and the remaining category rows are left
                                                                    ' unprocessed.
                                                                    If flag1 = True Then
                                                                        Exit Sub
                                                                    End If
                                                                Else

                                                                    Temptotalsubwindowcolumns = totalsubwindowcolumns

                                                                    flag1 = False

                                                                    gotochildwindowwhileopen(ConnYrCh, msfg1, filename, Trim(MDIItax.MSFGYRCH.get_TextMatrix(formulaindex_FilterCatefrom, 17)), yrcharrindexposition, True, -1, "", flag1)
                                                                    totalsubwindowcolumns = Temptotalsubwindowcolumns
                                                                    If flag1 = True Then
                                                                        Exit Sub
                                                                    End If
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If


                                        End If
                                    End If
                                    ' in montly file i made the sequence as
                                    ' jan-dec that is jan is the first one so also for the year file....
                                End If
                            End If
                        End If
                    End If
                    ' Moves to the next master row; a row that fails the tests is skipped without
                    ' ending the scan.
                    formulaindex_FilterCatefrom = formulaindex_FilterCatefrom + 1
                Loop

            End If

        Loop

        ' A normal exit skips the error handler below.
        Exit Sub
labeldescription: 
        Const functionname As String = "getrowsofcategoryyrch"
        ' Logs the error text with the routine name, then the Sub ends; rows added before the
        ' error stay in msfg1.
        msglog(Err.Description & Space(10) & functionname, False, True)
    End Sub
	
End Module
