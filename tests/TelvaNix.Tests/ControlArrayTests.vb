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

    <Fact>
    Public Sub ImportGSTAllSubtable_fromJson_WithNoJsonFile_LeavesNoScratchGridBehind()
        MainWindow.Open()
        Dim fm = TelvaNix.My.MyProject.Forms.frmmain
        Dim grid = TelvaNix.My.MyProject.Forms.frmfbt.msfg1
        Dim rows As Integer = grid.Rows, cols As Integer = grid.Cols
        Dim before As Integer = fm.MsfgInter.UBound
        Try
            ' A GSTR1 load with no JSON path over one blank return row imports no row.
            grid.Rows = 1
            grid.Cols = 40
            TelvaNix.modFunction4.ImportGSTAllSubtable_fromJson(0, "GSTR1", "", "P*")
            Assert.Equal(before, fm.MsfgInter.UBound)
        Finally
            grid.Rows = rows
            grid.Cols = cols
        End Try
    End Sub
End Class
