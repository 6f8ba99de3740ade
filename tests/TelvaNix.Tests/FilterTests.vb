Imports Xunit

''' <summary>The filters that keep or hide grid rows by their conditions (ModFilter).</summary>
Public Class FilterTests

    <Fact>
    Public Sub EvalauteCondn_LetsAndBindBeforeOr()
        InstallFolder.Prepare()
        Assert.Equal("FALSE", TelvaNix.ModFilter.EvalauteCondn("(TRUE AND FALSE OR FALSE)"))
        Assert.Equal("TRUE", TelvaNix.ModFilter.EvalauteCondn("(FALSE AND TRUE OR TRUE)"))
    End Sub

    <Fact>
    Public Sub ChkCondition_DateDoesNotEqual_TwoBlanksAreEqual()
        InstallFolder.Prepare()
        Dim src As New TelvaNix.winhidegrid, cond As New TelvaNix.winhidegrid
        src.Rows = 2 : src.Cols = 1
        cond.Rows = 2 : cond.Cols = 7
        cond.set_TextMatrix(1, 2, "DOES NOT EQUAL")
        cond.set_TextMatrix(1, 4, "0")
        cond.set_TextMatrix(1, 5, "D")
        ' Two blank dates are equal, so the row is hidden.
        Assert.Equal(0, CInt(TelvaNix.ModFilter.ChkCondition(src, cond, 1, 0, 0, 1)))
        Assert.Equal(0, src.get_RowHeight(1))
        ' A blank date is not equal to a filled one, so the row stays.
        cond.set_TextMatrix(1, 3, "01/04/2023")
        Assert.Equal(1, CInt(TelvaNix.ModFilter.ChkCondition(src, cond, 1, 0, 0, 1)))
    End Sub

    <Fact>
    Public Sub CheckDelCopyRCMenuEnabled_RefusesDeletingAnUploadedRowOfANarrowGrid()
        InstallFolder.Prepare()
        Dim gst As Byte = TelvaNix.filemodule.GST_Software, inchild As Boolean = TelvaNix.filemodule.inchildwindow
        Dim grid As New TelvaNix.winhidegrid
        grid.Rows = 2 : grid.Cols = 20
        grid.set_TextMatrix(0, 16, "Uploaded")
        grid.set_TextMatrix(1, 14, "B2B")
        grid.set_TextMatrix(1, 16, "Y")
        Try
            TelvaNix.filemodule.GST_Software = 1
            TelvaNix.filemodule.inchildwindow = True
            Assert.False(TelvaNix.ModFilter.CheckDelCopyRCMenuEnabled(grid, 1, True))
        Finally
            TelvaNix.filemodule.GST_Software = gst
            TelvaNix.filemodule.inchildwindow = inchild
        End Try
    End Sub
End Class
