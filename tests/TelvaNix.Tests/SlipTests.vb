Imports System.IO
Imports System.Reflection
Imports Xunit

''' <summary>Jobs that gave a wrong result through a slip: the template save, the data-path change, the restore and the paper return.</summary>
Public Class SlipTests

    <Fact>
    Public Sub process_save_TemplateSavedWithoutTheDialogIsATtmFile()
        ' File → Template → Save As with automatic save (the setting is not "NO"), in an
        ' unregistered copy of the tax build as the start leaves it, with a main grid of rows
        ' (the form definitions that fill it are the maker's), emptied first as a file opens
        ' into it.
        InstallFolder.Prepare()
        Dim data As String = InstallFolder.NewFolder("data")
        TelvaNix.filemodule.data_folder_path = data
        TelvaNix.filemodule.UnRegister = True
        TelvaNix.filemodule.File_Extnsn = "tax"
        Dim main As TelvaNix.frmmain = TelvaNix.My.MyProject.Forms.frmmain
        main.msfg1.Rows = 0
        main.msfg1.Rows = 10
        main.msfg1.Cols = 40
        main.txtname(0).Text = "Asha"
        main.txtname(2).Text = "2024-2025"
        Assert.Equal("ok", TelvaNix.modFunction.process_save(main.CommonDialog1Save, main.msfg1, True))
        ' Template → Open lists *.ttm of this folder.
        Assert.Equal({"Asha_24-25.ttm"}, Directory.GetFiles(Path.Combine(data, "Template")).Select(Function(f) Path.GetFileName(f)).ToArray())
    End Sub

    <Fact>
    Public Sub datapathsetting_TakesTheNewDataPathIntoUse()
        ' Tools → Options: the settings and the transfer that follow use data_folder_path.
        Dim old As String = InstallFolder.NewFolder("olddp")
        Dim newdp As String = InstallFolder.NewFolder("newdp")
        TelvaNix.filemodule.data_folder_path = old
        Assert.True(TelvaNix.modTB.datapathsetting(newdp, "2024-2025", True))
        Assert.Equal(newdp, TelvaNix.filemodule.data_folder_path)
        Assert.True(Directory.Exists(Path.Combine(newdp, "OtherData")))
        Assert.True(Directory.Exists(Path.Combine(newdp, "2024-2025")))
        ' The code also names OtherData otherdata and Otherdata (RenametempCommonMisBack): where
        ' names are matched by case, these lead to it as well.
        For Each otherName As String In New String() {"otherdata", "Otherdata"}
            Assert.True(Directory.Exists(Path.Combine(newdp, otherName)))
        Next

        ' A path that cannot hold the folders (here a file) is refused and the old one stays.
        Dim notAFolder As String = Path.Combine(old, "file.txt")
        File.WriteAllText(notAFolder, "x")
        TelvaNix.filemodule.data_folder_path = old
        Assert.False(TelvaNix.modTB.datapathsetting(notAFolder, "2024-2025", True))
        Assert.Equal(old, TelvaNix.filemodule.data_folder_path)
    End Sub

    <Fact>
    Public Sub save_Data_Path_TheStartAfterADataPathChangeReadsTheNewPath()
        ' Tools → Options moves this install from its data path to a new one (datapathsetting,
        ' then save_Data_Path, frmOptions.Cmdok_Click.vb); the program then starts again and reads the
        ' data-path list with no path or id given (frmmain.loadInitialize.vb).
        InstallFolder.Prepare()
        Dim listFile As String = Path.Combine(Path.GetDirectoryName(CStr(TelvaNix.modFunction3.CommonObj.get_regFilePath_fromDll()).Replace("\"c, "/"c)), "CAERP_DPList.txt")
        Directory.CreateDirectory(Path.GetDirectoryName(listFile))
        File.Delete(listFile)
        Dim dpList As AxwingridCAERPV1.Axwingrid = TelvaNix.My.MyProject.Forms.MDIItax.MSFG_DPList
        dpList.Rows = 0
        Dim old As String = InstallFolder.NewFolder("olddp")
        Dim newdp As String = InstallFolder.NewFolder("newdp")
        ' This install's row as the start writes it (frmmain.loadInitialize.vb, a path from the user's settings).
        Dim startRow As New Collection
        startRow.Add(old)
        startRow.Add("")
        startRow.Add(TelvaNix.modTB.pcname())
        startRow.Add(TelvaNix.modTB.GetPathsForFile(TelvaNix.filemodule.curdir1))
        Try
            TelvaNix.modTB.SaveCompInfoToGrid(dpList, "DP", old, "", startRow, False, False, False)
            Assert.True(TelvaNix.modTB.datapathsetting(newdp, "2024-2025", True))
            TelvaNix.modTB.save_Data_Path(False, False)

            dpList.Rows = 0
            Dim dp As String = ""
            Dim dpId As String = ""
            Dim dpInfo As New Collection
            TelvaNix.modTB.GetCompInfoFromGrid(dpList, "DP", dp, dpId, dpInfo)
            Assert.Equal(newdp, dp)
            ' The old path keeps its row, for the search of all data paths (modFunction3.Form3cdLinkNavigation.vb).
            Assert.Equal(2, dpList.Rows)
        Finally
            ' The list as the next start is to find it: none, as a first start finds it.
            File.Delete(listFile)
            dpList.Rows = 0
        End Try
    End Sub

    <Fact>
    Public Sub RestoreBkUp_RestoresTheBackupFilesOfAFolder()
        ' Tools → Restore All Backup, Tax data ticked, a backup folder picked with Browse.
        InstallFolder.Prepare()
        Dim backup As String = InstallFolder.NewFolder("backup")
        Dim data As String = InstallFolder.NewFolder("taxdata")
        File.WriteAllText(Path.Combine(backup, "Asha_24-25.tax.WB"), "one")
        File.WriteAllText(Path.Combine(backup, "Ravi_24-25.tax.WB"), "two")
        Dim frm As New TelvaNix.frmRestore
        Dim restore As MethodInfo = GetType(TelvaNix.frmRestore).GetMethod("RestoreBkUp", BindingFlags.Instance Or BindingFlags.NonPublic)
        Assert.True(CBool(restore.Invoke(frm, New Object() {backup, data, frm.PrgRestore})))
        Assert.Equal("one", File.ReadAllText(Path.Combine(data, "Asha_24-25.tax")))
        Assert.Equal("two", File.ReadAllText(Path.Combine(data, "Ravi_24-25.tax")))
        ' The restore window, and the Options window whose folder copy the restore used.
        InstallFolder.Unload(frm)
        InstallFolder.Unload(TelvaNix.My.MyProject.Forms.frmOptions)
    End Sub

    <Fact>
    Public Sub RestoreWindow_WithNoPeriodicBackupFolder_StillFillsItsPaths()
        ' Tools → Restore All Backup before any periodic backup folder was set.
        InstallFolder.Prepare()
        Dim mdi = TelvaNix.My.MyProject.Forms.MDIItax, kept As String = ""
        TelvaNix.modTB.GetCompInfoFromGrid(mdi.Msfg_ServerSetting, "PeriodicBackupPath", kept, "", Nothing)
        TelvaNix.modTB.SaveCompInfoToGrid(mdi.Msfg_ServerSetting, "PeriodicBackupPath", "", "", Nothing)
        Dim frm As New TelvaNix.frmRestore
        Try
            Assert.EndsWith("Buck1", frm.txtBackUpPath.Text)
        Finally
            InstallFolder.Unload(frm)
            TelvaNix.modTB.SaveCompInfoToGrid(mdi.Msfg_ServerSetting, "PeriodicBackupPath", kept, "", Nothing)
        End Try
    End Sub

    ' The lines of the paper return find_and_replace_rtf writes from a template of these lines
    ' in the install's docs folder, saved under the automatic paper-return name.
    Private Shared Function PaperReturn(ByVal grid As AxwingridCAERPV1.Axwingrid, ByVal template As String(), ByRef failed As Boolean) As String()
        Dim name As String = "FORM_16_slip" & Guid.NewGuid().ToString("N") & ".rtf"
        File.WriteAllLines(Path.Combine(TelvaNix.filemodule.curdir1, "docs", name), template)
        Dim output As String = Path.Combine(InstallFolder.NewFolder("paper"), "form16.rtf")
        Dim keptAuto As Byte = TelvaNix.filemodule.PaperReturn_Auto
        Dim keptName As String = TelvaNix.filemodule.PaperReturn_AutoFileName
        TelvaNix.filemodule.PaperReturn_Auto = 1
        TelvaNix.filemodule.PaperReturn_AutoFileName = output
        Try
            TelvaNix.modFunction2.find_and_replace_rtf(grid, name, Nothing, False, 0, "YES", failed)
            Return File.ReadAllLines(output)
        Finally
            TelvaNix.filemodule.PaperReturn_Auto = keptAuto
            TelvaNix.filemodule.PaperReturn_AutoFileName = keptName
        End Try
    End Function

    <Fact>
    Public Sub find_and_replace_rtf_ARepeatHeaderFormWritesItsLastLinesOnce()
        ' A Form 16 paper return (a repeat-header form) from a template with no field to fill.
        InstallFolder.Prepare()
        Dim template As String() = {"{\rtf1\ansi", "{\pard Form 16\par}", "{\pard Part B\par}", "}"}
        Dim grid As New AxwingridCAERPV1.Axwingrid
        grid.Rows = 2
        grid.Cols = 28
        Dim failed As Boolean = False
        Dim written As String() = PaperReturn(grid, template, failed)
        Assert.False(failed)
        Assert.Equal(template, written)
    End Sub

    <Fact>
    Public Sub find_and_replace_rtf_ATableWithAnEmptyColumnIsWrittenRowByRow()
        ' A Form 16 paper return whose table has two entries in its first column and none in
        ' its second (the grid keeps a table's entries "^"-separated in column 6).
        InstallFolder.Prepare()
        Dim grid As New AxwingridCAERPV1.Axwingrid
        grid.Rows = 3
        grid.Cols = 28
        grid.TextMatrix(1, 1) = "R1"
        grid.TextMatrix(1, 5) = "1"
        grid.TextMatrix(1, 6) = "Salary^Rent^"
        grid.TextMatrix(2, 1) = "R2"
        grid.TextMatrix(2, 5) = "1"
        Dim keptGst As Byte = TelvaNix.filemodule.GST_Software
        TelvaNix.filemodule.GST_Software = 0
        Try
            Dim written As String() = PaperReturn(grid, {"{\rtf1\ansi", "{\pard !. R1 R2\par}", "}"}, False)
            Assert.Equal({"{\rtf1\ansi", "{\pard 1. Salary \par}{\pard 2. Rent \par}", "}"}, written)
        Finally
            TelvaNix.filemodule.GST_Software = keptGst
        End Try
    End Sub

    <Fact>
    Public Sub AddDetails_ADownloadGoesIntoItsOwnSectionOfTheHistoryOnly()
        ' The download history of the tax file: an AIS PDF and a TIS PDF fetched in the same
        ' second, then a second TIS PDF.
        Dim history As String = "$S$AISPDF$M$17-12-2026 10:00:00>WEB$E$$S$TISPDF$M$17-12-2026 10:00:00>WEB$E$"
        Assert.Equal("$S$AISPDF$M$17-12-2026 10:00:00>WEB$E$$S$TISPDF$M$17-12-2026 11:00:00>WEB<>17-12-2026 10:00:00>WEB$E$",
                     TelvaNix.modFunction4.AddDetails(history, "TISPDF", "17-12-2026 11:00:00>WEB"))
    End Sub

    <Fact>
    Public Sub ParseCSVStr_AnEmptyQuotedFieldEndsWithItsRow()
        ' The PAN list of the mass e-proceeding download, a name left empty as "".
        Dim parse As MethodInfo = GetType(TelvaNix.modFunction4).GetMethod("ParseCSVStr", BindingFlags.Static Or BindingFlags.NonPublic)
        Dim rows(,) As Object = CType(parse.Invoke(Nothing, New Object() {"PAN,Name" & vbCrLf & "ABCDE1234F,""""" & vbCrLf & "PQRSX5678K,""Ravi """"R"""" Kumar""" & vbCrLf}), Object(,))
        Assert.Equal("", rows(1, 1))
        Assert.Equal("PQRSX5678K", rows(2, 0))
        Assert.Equal("Ravi ""R"" Kumar", rows(2, 1))
    End Sub
End Class
