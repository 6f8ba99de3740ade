Imports Xunit

''' <summary>The formula engine that computes the tax grids (ModProcessFormula).</summary>
Public Class FormulaTests

    <Fact>
    Public Sub get_result_from_formula_EvaluatesConditionsFunctionsAndVariables()
        InstallFolder.Prepare()
        Dim grid As New TelvaNix.winhidegrid
        grid.Rows = 2
        grid.Cols = 30
        Assert.Equal("YES", TelvaNix.ModProcessFormula.get_result_from_formula(grid, "[IF(1<2)?YES:NO]"))
        Assert.Equal("NO", TelvaNix.ModProcessFormula.get_result_from_formula(grid, "[IF(3<2)?YES:NO]"))
        Assert.Equal("BCD", TelvaNix.ModProcessFormula.get_result_from_formula(grid, "[MID(ABCDEF,2,3)]"))
        Assert.Equal("MATCH", TelvaNix.ModProcessFormula.get_result_from_formula(grid, "S#$X={[MID(ABCDEF,2,3)]},E#[IF($X=BCD)?MATCH:OTHER]"))
        ' Text with no formula comes back as it is.
        Assert.Equal("plain text", TelvaNix.ModProcessFormula.get_result_from_formula(grid, "plain text"))
    End Sub
End Class
