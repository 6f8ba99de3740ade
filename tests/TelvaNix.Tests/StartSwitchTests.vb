Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports Xunit

''' <summary>
''' The start switches (hidden modes): the regional-settings check every hidden start passes
''' first, and the report-to-vendor switch (#FOROTHERINFOUPDATE$YES|).
''' </summary>
Public Class StartSwitchTests

    <Fact>
    Public Sub getRegionalSettingsString_NamesTheLanguageOfTheRegionalSettings()
        Dim saved As CultureInfo = Thread.CurrentThread.CurrentCulture
        Try
            ' The user's format (frmSplash's check): the name it looks up in the allow list.
            Thread.CurrentThread.CurrentCulture = New CultureInfo("en-IN")
            Assert.Equal("English (India)", TelvaNix.ModProcessFormula.getRegionalSettingsString(False))
            Assert.Contains("English (India)", TelvaNix.ModQSConstant.GC_RegionalSettingsAllowList)
            Assert.Equal("dd-MM-yyyy", TelvaNix.ModProcessFormula.getSystemDateFormat())
            Thread.CurrentThread.CurrentCulture = New CultureInfo("de-DE")
            Assert.Equal("German (Germany)", TelvaNix.ModProcessFormula.getRegionalSettingsString(False))
            ' The machine's language (frmmain's check before a hidden mode), cut at its terminating null.
            Assert.Equal(CultureInfo.InstalledUICulture.DisplayName, TelvaNix.ModProcessFormula.getRegionalSettingsString(True))
        Finally
            Thread.CurrentThread.CurrentCulture = saved
        End Try
    End Sub

    <Fact>
    Public Sub DoReportToweb_WritesTheUserReportBeforeItsHelperStarts()
        Dim report As String = Path.Combine(InstallFolder.Prepare(), "UserData", "UserReport.txt")
        File.Delete(report)
        TelvaNix.filemodule.ExeRunningInHiddenMode = TelvaNix.filemodule.HM_ForotherinfoUpdate
        Try
            ' As frmMain's load does for the switch.
            TelvaNix.modFunction4.DoReportToweb("QM", "")
        Finally
            TelvaNix.filemodule.ExeRunningInHiddenMode = 0
        End Try
        ' The About window that made the report, never shown, is closed again.
        Assert.Equal(0, CInt(TelvaNix.filemodule.IsfrmAboutLoad))
        Dim text As String = File.ReadAllText(report)
        Assert.Contains("<REPORTWEB_REQUEST>AUTO-othInfoUpdtMenuNew</REPORTWEB_REQUEST>", text)
        Assert.Contains("<CalledFrom>QMNW path:</CalledFrom>", text)
        Assert.Contains("<Def_AY>2024-2025</Def_AY>", text)
    End Sub
End Class
