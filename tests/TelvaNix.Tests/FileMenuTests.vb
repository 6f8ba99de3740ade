Imports System.IO
Imports Xunit
Imports TelvaNix

''' <summary>The jobs of the main window's File menu, each through its menu item.</summary>
<Collection("main window")>
Public Class FileMenuTests

    <Fact>
    Public Sub SearchOpenFiles_FromAnEmptyYear_ListsAnotherYearsFilesWithTheirPathsHidden()
        MainWindow.Open()
        ' The list opens on 2024-2025, empty here (a new user's year), and the user picks 2023-2024.
        Dim empty As String = data_folder_path & "\2024-2025", aside As String = empty & "-aside"
        Dim older As String = data_folder_path & "\2023-2024"
        If Directory.Exists(empty) Then Directory.Move(empty, aside)
        Directory.CreateDirectory(empty)
        Directory.CreateDirectory(older)
        File.WriteAllText(older & "\Old.tax", "")
        Dim listed As New List(Of String), pathWidth As Integer = -1
        Dim fm = TelvaNix.My.MyProject.Forms.frmmain
        Try
            MainWindow.WithDialog(Of frmopengrid)(
                Sub() fm.mnusubfile(modTB.menu_index(fm.mnusubfile, "FILEGRIDOPEN")).PerformClick(),
                Sub(dlg)
                    dlg.CmbYear.SelectedIndex = dlg.CmbYear.Items.IndexOf("2023-2024")
                    For r As Integer = 0 To dlg.msfg1.Rows - 1 : listed.Add(Trim(dlg.msfg1.get_TextMatrix(r, 0))) : Next
                    pathWidth = dlg.msfg1.get_ColWidth(1)
                    MainWindow.Click(dlg.PicUserbtns(1))
                End Sub)
        Finally
            File.Delete(older & "\Old.tax")
            Directory.Delete(empty)
            If Directory.Exists(aside) Then Directory.Move(aside, empty)
        End Try
        Assert.Equal({"Old"}, listed)
        ' Column 1 holds the file's full path, which opening uses and the list hides.
        Assert.Equal(0, pathWidth)
    End Sub
End Class
