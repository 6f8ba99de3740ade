' Applies one border style across a worksheet block from cell (1, 1) to row xlrow and column
' TotalCol through late-bound calls, logging any failure rather than raising it.
Imports System.Data.SqlClient
Imports VB = Microsoft.VisualBasic
Imports TelvaNix.modFunction
Imports TelvaNix.modGlobal
Partial Friend Class frmTB
    Inherits System.Windows.Forms.Form

    Private Sub ExcelBordering(ByRef xlSH As Object, ByRef TotalCol As Integer, ByRef xlrow As Integer)
        On Error GoTo Err_
        ' Border indexes 5 and 6 are cleared with style -4142 before the other six are styled.
        xlSH.Range(xlSH.Cells(1, 1), xlSH.Cells(xlrow, TotalCol)).Borders(5).lineStyle = -4142
        xlSH.Range(xlSH.Cells(1, 1), xlSH.Cells(xlrow, TotalCol)).Borders(6).lineStyle = -4142
        ' Indexes 7 through 12 share one style, weight and color index, so changing the look means
        ' editing all six blocks alike.
        With xlSH.Range(xlSH.Cells(1, 1), xlSH.Cells(xlrow, TotalCol)).Borders(7)
            .lineStyle = 1
            .weight = 2
            .ColorIndex = 15
        End With
        With xlSH.Range(xlSH.Cells(1, 1), xlSH.Cells(xlrow, TotalCol)).Borders(8)
            .lineStyle = 1
            .weight = 2
            .ColorIndex = 15
        End With
        With xlSH.Range(xlSH.Cells(1, 1), xlSH.Cells(xlrow, TotalCol)).Borders(9)
            .lineStyle = 1
            .weight = 2
            .ColorIndex = 15
        End With
        With xlSH.Range(xlSH.Cells(1, 1), xlSH.Cells(xlrow, TotalCol)).Borders(10)
            .lineStyle = 1
            .weight = 2
            .ColorIndex = 15
        End With
        With xlSH.Range(xlSH.Cells(1, 1), xlSH.Cells(xlrow, TotalCol)).Borders(11)
            .lineStyle = 1
            .weight = 2
            .ColorIndex = 15
        End With
        With xlSH.Range(xlSH.Cells(1, 1), xlSH.Cells(xlrow, TotalCol)).Borders(12)
            .lineStyle = 1
            .weight = 2
            .ColorIndex = 15
        End With
        Exit Sub
Err_:
        ' An error stops the remaining steps, leaving the range partly bordered, and is logged
        ' with this routine's name.
        msglog(Err.Description & Space(10) & "ExcelBordering", False, True)
    End Sub

End Class
