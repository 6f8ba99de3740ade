Imports System.IO
Imports Xunit

''' <summary>Tools → Options, a new data path: the data folders are moved to it.</summary>
Public Class DataMoveTests

    <Fact>
    Public Sub copy_folders_to_new_datapath_MovesOtherDataOnceUnderItsOtherSpellings()
        ' Two data folders as datapathsetting makes them: OtherData, which the code also names
        ' otherdata and Otherdata, names that on Windows are the one folder.
        InstallFolder.Prepare()
        Dim keep As String = TelvaNix.filemodule.data_folder_path
        Dim old As String = InstallFolder.NewFolder("olddp")
        Dim newdp As String = InstallFolder.NewFolder("newdp")
        Dim notShifted As String = InstallFolder.NewFolder("notshifted")
        Dim overwritten As String = InstallFolder.NewFolder("overwritten")
        Assert.True(TelvaNix.modTB.datapathsetting(old, "", True))
        Assert.True(TelvaNix.modTB.datapathsetting(newdp, "", True))
        TelvaNix.filemodule.data_folder_path = keep
        File.WriteAllText(Path.Combine(old, "OtherData", "ServerSettings.txt"), "server")
        Dim frm As TelvaNix.frmOptions = TelvaNix.My.MyProject.Forms.frmOptions
        Dim failed As Func(Of Integer) = Function() MainWindow.ErrReport().Where(Function(r) r.Contains("CopyFileNew")).Count()
        Dim failedBefore As Integer = failed()
        frm.copy_folders_to_new_datapath(old, newdp, notShifted, overwritten, frm.pb)
        Assert.Equal("server", File.ReadAllText(Path.Combine(newdp, "OtherData", "ServerSettings.txt")))
        ' Each file was moved once: none is kept as not shifted, and no copy failed.
        Assert.Empty(Directory.GetFiles(notShifted, "*", SearchOption.AllDirectories))
        Assert.Equal(failedBefore, failed())
        InstallFolder.Unload(frm)
    End Sub

    <Fact>
    Public Sub transfer_to_new_datapath_KeepsTheOldDataWhenAFileInItIsInUse()
        ' Tools → Options, a new data path, while another program holds a file of the old one open.
        InstallFolder.Prepare()
        Dim keep As String = TelvaNix.filemodule.data_folder_path
        Dim keepST As String = TelvaNix.filemodule.ServiceTax_data_folder_path
        Dim old As String = InstallFolder.NewFolder("olddp")
        Dim newdp As String = InstallFolder.NewFolder("newdp")
        Assert.True(TelvaNix.modTB.datapathsetting(old, "", True))
        Assert.True(TelvaNix.modTB.datapathsetting(newdp, "", True))
        TelvaNix.filemodule.data_folder_path = keep
        Dim inUse As String = Path.Combine(old, "OtherData", "Notes.txt")
        File.WriteAllText(inUse, "notes")
        Dim frm As TelvaNix.frmOptions = TelvaNix.My.MyProject.Forms.frmOptions
        Using New FileStream(inUse, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
            frm.transfer_to_new_datapath(old, newdp, frm.pb, False)
        End Using
        TelvaNix.filemodule.ServiceTax_data_folder_path = keepST
        Assert.Equal("notes", File.ReadAllText(inUse))
        InstallFolder.Unload(frm)
    End Sub

    <Fact>
    Public Sub ChkAndContinueDPMerge_TakesANewDataPathThatDoesNotExistYet()
        ' Tools → Options, a new data path typed as a folder the shift is to make.
        InstallFolder.Prepare()
        Dim old As String = InstallFolder.NewFolder("olddp")
        File.WriteAllText(Path.Combine(old, "a.tax"), "data")
        Dim newdp As String = Path.Combine(InstallFolder.NewFolder("parent"), "newdp")
        Dim frm As TelvaNix.frmOptions = TelvaNix.My.MyProject.Forms.frmOptions
        Dim chk = GetType(TelvaNix.frmOptions).GetMethod("ChkAndContinueDPMerge", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
        Assert.True(CBool(chk.Invoke(frm, New Object() {old, newdp})))
        InstallFolder.Unload(frm)
    End Sub

    <Fact>
    Public Sub deleteFileFromAllUserData_DeletesTheMisDatabaseInEachUserFolder()
        ' Tools → Options, a new data path made afresh: the MIS database that another user's
        ' folder holds is deleted.
        InstallFolder.Prepare()
        Dim keepUser As String = TelvaNix.filemodule.CurUserAPPpath
        Dim keepMis As String = TelvaNix.filemodule.MISMDBname
        Dim users As String = InstallFolder.NewFolder("users")
        Dim mis As String = Path.Combine(Directory.CreateDirectory(Path.Combine(users, "Ravi")).FullName, "CommonMIS.mdb")
        File.WriteAllText(mis, "mis")
        TelvaNix.filemodule.CurUserAPPpath = users & "\Asha"
        TelvaNix.filemodule.MISMDBname = "CommonMIS.mdb"
        Try
            TelvaNix.modFunction4.deleteFileFromAllUserData()
        Finally
            TelvaNix.filemodule.CurUserAPPpath = keepUser
            TelvaNix.filemodule.MISMDBname = keepMis
        End Try
        Assert.False(File.Exists(mis))
    End Sub
End Class
