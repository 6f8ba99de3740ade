Imports Xunit

''' <summary>The MIS window's load, which reads its pictures from the install's Icons folder.</summary>
Public Class MisWindowTests

    <Fact>
    Public Sub MisWindowLoad_InTheGstProduct_AsksForTheFinancialYear()
        InstallFolder.Prepare()
        Dim gst As Byte = TelvaNix.filemodule.GST_Software
        TelvaNix.filemodule.GST_Software = 1
        Try
            ' The window's load runs as the program makes the window (View > MIS - Summary Report).
            Dim mis As New TelvaNix.frmMIS
            Dim label As String = mis.LblAY.Text
            InstallFolder.Unload(mis)
            Assert.Equal("Financial Year", label)
        Finally
            TelvaNix.filemodule.GST_Software = gst
        End Try
    End Sub

    <Fact>
    Public Sub ExtraWindowFormula_ATokenNamingNoColumnGivesNothing()
        InstallFolder.Prepare()
        ' The window as a variable reference, without its load (which needs the MIS tables).
        TelvaNix.modFunction3.Avoidformloadforvarref = 1
        Dim extra As New TelvaNix.frmextra
        TelvaNix.modFunction3.Avoidformloadforvarref = 0
        Try
            Dim flags As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
            ' Menu type 1 reads each column's type from row 4; header in row 0, values in row 5.
            GetType(TelvaNix.frmextra).GetField("menuType", flags).SetValue(extra, CByte(1))
            extra.MSFGextra.Rows = 6
            extra.MSFGextra.Cols = 2
            extra.MSFGextra.set_TextMatrix(0, 1, "SALARY")
            extra.MSFGextra.set_TextMatrix(4, 1, "A")
            extra.MSFGextra.set_TextMatrix(5, 1, "1000")
            Dim code As String = CStr(GetType(TelvaNix.frmextra).GetMethod("ReplaceFormulaHeadwithValue", flags).Invoke(extra, New Object() {"5", "[MIS(SALARY)]-[MIS(BONUS)]"}))
            Assert.Equal("1000-", code)
        Finally
            InstallFolder.Unload(extra)
        End Try
    End Sub
End Class
