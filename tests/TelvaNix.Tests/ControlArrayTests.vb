Imports System.IO
Imports Xunit
Imports TelvaNix

''' <summary>The main window's grid arrays: a job's error path that unloads an element the
''' designer made leaves it in place, as VB6 refuses that unload.</summary>
<Collection("main window")>
Public Class ControlArrayTests

    <Fact>
    Public Sub PrintAfterChangesSummaryWithNoFileOpen_StartsTheReport()
        MainWindow.Open()
        Dim fm = TelvaNix.My.MyProject.Forms.frmmain
        ' View > Changes summary (run once the View menu closes). With no file open it fails on
        ' the empty grid, and its error path unloads the settings grid MsfgInter(0) Print reads.
        fm.mnusubviews_Click_event("FINALISEDFILETRACKCHANGES")
        Dim log As String = curdir1 & "/HelperProgram.log"
        File.Delete(log)
        Dim asked = MainWindow.MessagesAskedBy(Sub() fm.mnuprint.PerformClick())
        Assert.DoesNotContain("1051", asked)
        Assert.Equal("welrezo_report.exe #Rpt_Type$MAIN|", HelperProgramTests.WaitForText(log).Trim())
    End Sub
End Class
