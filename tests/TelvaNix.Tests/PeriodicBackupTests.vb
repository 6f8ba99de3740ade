Imports System.IO
Imports System.Reflection
Imports Xunit
Imports TelvaNix

''' <summary>
''' The periodic backup that the start takes when it is due (Tools, Periodic Auto Backup sets its
''' folder and how often), in the folder the program sets by default: backup.exe is started with
''' it, and the folder is made.
''' </summary>
<Collection("main window")>
Public Class PeriodicBackupTests

    <Fact>
    Public Sub DueBackup_MakesTheDefaultFolderAndStartsTheBackup()
        MainWindow.Open()
        Dim fm = TelvaNix.My.MyProject.Forms.frmmain, mdi = TelvaNix.My.MyProject.Forms.MDIItax
        Dim path As String = "", freq As String = "", last As String = ""
        modTB.GetCompInfoFromGrid(mdi.Msfg_ServerSetting, "PeriodicBackupPath", path, "", Nothing)
        modTB.GetCompInfoFromGrid(mdi.Msfg_ServerSetting, "PeriodicBackupFreq", freq, "", Nothing)
        modTB.GetCompInfoFromGrid(mdi.Msfg_AppInfo, "PeriodicBackupDate", last, "", Nothing)
        Dim folder As String = "/welrezo_backup", log As String = System.IO.Path.Combine(curdir1, "HelperProgram.log")
        If Directory.Exists(folder) Then Directory.Delete(folder, True)
        File.Delete(log)
        Try
            ' A new user's settings, as the start makes them, and a daily backup last taken long ago.
            modTB.SaveCompInfoToGrid(mdi.Msfg_ServerSetting, "PeriodicBackupPath", "", "", Nothing)
            GetType(frmmain).GetMethod("periodic_backup_settings", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(fm, Nothing)
            modTB.SaveCompInfoToGrid(mdi.Msfg_ServerSetting, "PeriodicBackupFreq", "1", "", Nothing)
            modTB.SaveCompInfoToGrid(mdi.Msfg_AppInfo, "PeriodicBackupDate", "01-Jan-2020", "", Nothing)
            Dim taken = GetType(frmmain).GetMethod("BackupFilesMain", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(fm, Nothing)
            Assert.True(CBool(taken))
            Assert.True(Directory.Exists(folder))
            Assert.StartsWith("backup.exe ", HelperProgramTests.WaitForText(log))
        Finally
            modTB.SaveCompInfoToGrid(mdi.Msfg_ServerSetting, "PeriodicBackupPath", path, "", Nothing)
            modTB.SaveCompInfoToGrid(mdi.Msfg_ServerSetting, "PeriodicBackupFreq", freq, "", Nothing)
            modTB.SaveCompInfoToGrid(mdi.Msfg_AppInfo, "PeriodicBackupDate", last, "", Nothing)
            If Directory.Exists(folder) Then Directory.Delete(folder, True)
        End Try
    End Sub
End Class
