Imports System.IO
Imports Xunit
Imports TelvaNix

''' <summary>
''' The main window's menu items that start one of the maker's helper programs through
''' CheckAndShellExecute; each helper is a copy of the stand-in stubs/HelperProgram, which logs
''' its name and command line to HelperProgram.log beside itself.
''' </summary>
<Collection("main window")>
Public Class HelperLaunchTests

    ''' <summary>The line the helper named logs in the log of its folder, waiting up to 30 s.</summary>
    Private Shared Function LoggedBy(ByVal folder As String, ByVal helper As String) As String
        For i As Integer = 1 To 300
            Dim log As String = Path.Combine(folder, "HelperProgram.log")
            Dim line As String = If(File.Exists(log), File.ReadAllLines(log).FirstOrDefault(Function(l) l.StartsWith(helper & " ")), Nothing)
            If line IsNot Nothing Then Return line
            Threading.Thread.Sleep(100)
        Next
        Return ""
    End Function

    <Fact>
    Public Sub Utilities_HandsTheDataPathAsBuiltToTheRepairHelper()
        Dim mdi = MainWindow.Open()
        File.Delete(Path.Combine(curdir1, "HelperProgram.log"))
        mdi.mnusubtools(modTB.menu_index(mdi.mnusubtools, "UTILITIES")).PerformClick()
        Assert.Contains("#DataPath$" & data_folder_path & "|#Utilities$TRUE|", LoggedBy(curdir1, "Autorepair.exe"))
    End Sub

    <Fact>
    Public Sub TeamViewer_StartsTheRemoteSupportHelper()
        Dim mdi = MainWindow.Open()
        File.Delete(Path.Combine(curdir1, "ref", "HelperProgram.log"))
        mdi.mnuHelpArray(modTB.menu_index(mdi.mnuHelpArray, "TEAM_VIEWER")).PerformClick()
        Assert.Equal("TeamviewerQS.exe", LoggedBy(Path.Combine(curdir1, "ref"), "TeamviewerQS.exe").Trim())
    End Sub
End Class
