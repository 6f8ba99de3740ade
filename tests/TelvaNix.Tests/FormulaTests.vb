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

    <Fact>
    Public Sub process_all_formula_FillsEveryColumnWhenTheLastFormulaIsOneCharacter()
        InstallFolder.Prepare()
        Dim grid As New TelvaNix.winhidegrid
        grid.Rows = 3
        grid.Cols = 30
        grid.TextMatrix(2, 12) = "5,7"
        TelvaNix.filemodule.frow = 2
        TelvaNix.modFunction.process_all_formula(grid, "1\2")
        Assert.Equal("2", grid.TextMatrix(2, 7))
    End Sub

    <Fact>
    Public Sub get_result_from_formula_ReadsAReferenceWrittenWithLowercaseIn()
        InstallFolder.Prepare()
        Dim grid As New TelvaNix.winhidegrid
        grid.Rows = 2
        grid.Cols = 30
        grid.TextMatrix(1, 8) = "0.01.00.00.00.00"
        grid.TextMatrix(1, 14) = "Individual"
        TelvaNix.filemodule.frow = 1
        Assert.Equal("Individual", TelvaNix.ModProcessFormula.get_result_from_formula(grid, "[SGETVALF(@0.01.00.00.00.00in14)]"))
    End Sub

    <Fact>
    Public Sub get_sum_cat_str_SumsTheColumnAfterDnForAnN4FieldType()
        InstallFolder.Prepare()
        Dim grid As New TelvaNix.winhidegrid
        grid.Rows = 3
        grid.Cols = 30
        grid.TextMatrix(1, 14) = "N4" : grid.TextMatrix(1, 1) = "ABC"
        grid.TextMatrix(1, 4) = "7" : grid.TextMatrix(1, 20) = "100"
        TelvaNix.filemodule.frow = 0
        Assert.Equal("100", TelvaNix.ModProcessFormula.get_sum_cat_str(grid, "(@N4DN20,ABC)`EQ`"))
    End Sub

    <Fact>
    Public Sub get_formula_ReadsAGReferenceWhoseIndexIsInRowZero()
        InstallFolder.Prepare()
        Dim grid As New TelvaNix.winhidegrid
        grid.Rows = 4
        grid.Cols = 30
        grid.TextMatrix(0, 8) = "A12" : grid.TextMatrix(0, 5) = "500"
        grid.TextMatrix(3, 9) = "0" : grid.TextMatrix(3, 13) = "%G%5,A12"
        ' A hidden mode, so that a false corruption report only logs instead of showing a box.
        TelvaNix.filemodule.ExeRunningInHiddenMode = 1
        Try
            Assert.Equal("500", TelvaNix.modFunction3.get_formula(grid, 3))
        Finally
            TelvaNix.filemodule.ExeRunningInHiddenMode = 0
        End Try
    End Sub

    <Fact>
    Public Sub NumToWord_SpellsTheRupeesOfAnAmountWithPaise()
        InstallFolder.Prepare()
        Assert.Equal("One Thousand Two Hundred Thirty-Four only", TelvaNix.modFunction3.NumToWord(1234.5))
    End Sub

    <Fact>
    Public Sub Get_Category_KeepsAnInInsideTheCategoryName()
        InstallFolder.Prepare()
        Assert.Equal("INCOME", TelvaNix.modFunction4.Get_Category("[GETVALF(@INCOMEIN3)]"))
    End Sub

    <Fact>
    Public Sub FindDuplicate_FindsRowsThatMatchOnEachColumnOfAPercentList()
        InstallFolder.Prepare()
        Dim grid As New TelvaNix.winhidegrid
        grid.Rows = 3
        grid.Cols = 30
        ' Rows 0 and 2 of category C hold the same values in columns 3 and 5.
        For r As Integer = 0 To 2
            grid.TextMatrix(r, 14) = "C"
        Next
        grid.TextMatrix(0, 3) = "A" : grid.TextMatrix(0, 5) = "5"
        grid.TextMatrix(1, 3) = "A" : grid.TextMatrix(1, 5) = "6"
        grid.TextMatrix(2, 3) = "A" : grid.TextMatrix(2, 5) = "5"
        Assert.Equal("A,5;", TelvaNix.modFunction4.FindDuplicate(grid, 0, "C", "3%5"))
    End Sub
End Class
