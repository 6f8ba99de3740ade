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
End Class
