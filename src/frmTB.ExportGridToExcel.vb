' Copies a grid control's visible rows and sufficiently wide columns into a late-bound Excel
' worksheet, bolding header cells and merging runs of equal text on rows the grid flags for
' merging. A separate recursive helper appends Excel column letters for a 1-based column number.
' Both routines send errors to a log routine instead of raising them.
Option Strict Off
Option Explicit On
Partial Friend Class frmTB
	Inherits System.Windows.Forms.Form
    Private Function FrmTBExportGridToExecl(ByRef g1 As AxwingridCAERPV1.Axwingrid, ByRef sheetnum As Integer, ByRef xlapp As Object, ByRef xlWB As Object, ByRef xlSH As Object, Optional ByRef MergeFirstRow As Boolean = False) As Integer
        On Error GoTo ErrHandler

        Dim i As Integer
        Dim excelcellname As String
        Dim startfrom As Integer
        Dim FirstOcc As Boolean = True
        Dim k As Integer
        Dim r As Integer
        Dim srt As String
        Dim ExcelColNum As Integer = 0
        Dim ExcelRowNum As Integer = 0
        ' Columns 50 wide or less count as hidden; every later loop repeats this test so Excel
        ' column numbers stay aligned with the kept grid columns.
        For i = 0 To g1.Cols - 1
            If g1.get_ColWidth(i) > 50 Then

                ExcelColNum = ExcelColNum + 1
                xlSH.Cells(, ExcelColNum).columnwidth = 10
            End If
        Next i
        For r = 0 To g1.Rows - 1
            If g1.get_RowHeight(r) > 0 Then
                g1.Row = r

                ExcelColNum = 0
                ' With MergeFirstRow set, the first visible row becomes one bold title in column
                ' A. FirstOcc stays True, so the next row is also bolded as a header.
                If FirstOcc And MergeFirstRow Then
                    For i = 0 To g1.Cols - 1
                        If g1.get_ColWidth(i) > 50 Then
                            If ExcelColNum = 0 Then
                                xlSH.Cells(ExcelRowNum + 1, ExcelColNum + 1).value = g1.get_TextMatrix(r, i)

                                xlSH.Cells(ExcelRowNum + 1, ExcelColNum + 1).Font.Bold = True
                                startfrom = ExcelRowNum + 1

                            End If
                            ExcelColNum = ExcelColNum + 1
                        End If
                    Next i
                    ' MergeFirstRow is ByRef, so clearing it here also clears the caller's
                    ' variable.
                    MergeFirstRow = False
                    ExcelRowNum = ExcelRowNum + 1

                Else
                    For i = 0 To g1.Cols - 1
                        If g1.get_ColWidth(i) > 50 Then
                            ' Selecting the column lets CellFontBold below read this cell's font.
                            g1.Col = i

                            xlSH.Cells(ExcelRowNum + 1, ExcelColNum + 1).value = g1.get_TextMatrix(r, i)
                            srt = g1.get_TextMatrix(r, i)
                            If srt <> "" Then
                                ' Example: text "X" in wide grid columns 2, 3 and 4, starting at
                                ' Excel column 1, advances ExcelColNum to 2 and merges Excel
                                ' columns 1 to 3. Setting i to 4 makes the loop resume at grid
                                ' column 5.
                                If g1.get_MergeRow(r) = True Then
                                    excelcellname = ModFilter.excelcol((ExcelColNum + 1)) + CStr(ExcelRowNum + 1)
                                    For k = i + 1 To g1.Cols - 1
                                        If g1.get_TextMatrix(r, k) <> srt Then Exit For
                                        If g1.get_ColWidth(k) > 50 Then ExcelColNum = ExcelColNum + 1

                                    Next
                                    i = k - 1
                                    'Creating Merge Column Range
                                    Dim CellRangeMerge As String
                                    CellRangeMerge = ModFilter.excelcol((ExcelColNum + 1)) + CStr(ExcelRowNum + 1)
                                    'Merge the cells above mentioned
                                    modFunction2.ExcelCellMerge(xlSH.application, xlSH.Range(excelcellname, CellRangeMerge))
                                End If
                            End If

                            ' After a merge, ExcelColNum points at the span's last column, so bold
                            ' lands there.
                            If g1.CellFontBold = True Then xlSH.Cells(ExcelRowNum + 1, ExcelColNum + 1).Font.Bold = True

                            If FirstOcc Then xlSH.Cells(ExcelRowNum + 1, ExcelColNum + 1).Font.Bold = True

                            ExcelColNum = ExcelColNum + 1
                        End If
                    Next i
                    ExcelRowNum = ExcelRowNum + 1
                    FirstOcc = False
                End If

            End If

        Next
        ' Returns the number of worksheet rows written, including any title row.
        FrmTBExportGridToExecl = ExcelRowNum
        xlSH.Cells.NumberFormat = "General"
        Exit Function
ErrHandler:
        modFunction.msglog(Err.Description & Space(10) & "FrmTBExportGridToExecl", False, True)
    End Function


    Private Sub GetExcelColNum(ByRef colnum As Integer, ByRef ExcelStr As String)
        On Error GoTo ErrHandler

        If colnum < 0 Then
            Exit Sub
        End If
        ' Example: 28 gives quotient 1 and remainder 2, appending "A" then "B"; 52 divides evenly,
        ' so it recurses with 1 and appends "Z", giving "AZ". Results are appended to whatever
        ' ExcelStr already holds.
        If colnum > 26 Then
            Dim quot As Integer
            quot = colnum \ 26
            If colnum Mod 26 = 0 Then
                GetExcelColNum((quot - 1), ExcelStr)
                ExcelStr = ExcelStr & "Z"
            Else
                GetExcelColNum(quot, ExcelStr)
                GetExcelColNum(colnum Mod 26, ExcelStr)
            End If
        Else
            ' Values 1 to 26 map to "A" through "Z".
            ExcelStr = ExcelStr & Chr(64 + colnum)
        End If
        Exit Sub
ErrHandler:
        modFunction.msglog(Err.Description & Space(10) & "GetExcelColNum", False, True)

    End Sub



End Class
