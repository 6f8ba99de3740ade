Imports Xunit

''' <summary>Last year's values carried into the new year's file (ModYrch).</summary>
Public Class YearChangeTests

    <Fact>
    Public Sub clintreturn_AColumnPastTheStoredExtraColumnsIsEmpty()
        Dim year As Integer = TelvaNix.filemodule.ay_First_part
        Dim grid As New TelvaNix.winhidegrid
        grid.Rows = 2
        grid.Cols = 37
        ' From 2016 column 36 holds the extra columns as saved, "\" before each: here only one.
        TelvaNix.filemodule.ay_First_part = 2020
        grid.set_TextMatrix(1, 36, "\5000")
        Try
            Assert.Equal("5000", TelvaNix.ModYrch.clintreturn(36, 1, grid))
            Assert.Equal("", TelvaNix.ModYrch.clintreturn(37, 1, grid))
        Finally
            TelvaNix.filemodule.ay_First_part = year
        End Try
    End Sub

    <Fact>
    Public Sub SubwindowSum_AGroupReachingRowZeroIsCountedOnce()
        Dim grid As New TelvaNix.winhidegrid
        grid.Rows = 2
        grid.Cols = 9
        For r As Integer = 0 To 1
            grid.set_TextMatrix(r, 0, "SAL+1")
            grid.set_TextMatrix(r, 8, "1.2")
        Next
        grid.set_TextMatrix(0, 5, "100")
        grid.set_TextMatrix(1, 5, "200")
        Assert.Equal("300", TelvaNix.ModYrch.search_subwindow_And_GetSumval_yrch(grid, "SAL,@1.2IN5`YG`"))
    End Sub
End Class
