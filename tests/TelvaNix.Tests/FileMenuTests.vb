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

    <Fact>
    Public Sub VersionConversion_DeletingTheEmptyRowsOfTheLastCategory_EndsWithoutAnError()
        ' A rule of an older file deletes the empty rows (column 9 "0") of category 2.01*, which
        ' are the grid's last rows.
        Dim grid As New AxwingridCAERPV1.Axwingrid
        grid.Rows = 4
        grid.Cols = 15
        grid.set_TextMatrix(1, 14, "1.01*")
        For r As Integer = 2 To 3
            grid.set_TextMatrix(r, 9, "0")
            grid.set_TextMatrix(r, 14, "2.01*")
        Next
        Dim failed, changed As Byte, pending As String = ""
        RunVerMcRule("2.01*", Sub(rule) modFunction3.VC_Del_Flexrows__NotSrcwse_Mainwind(grid, failed, changed, pending, New ADODB.Recordset, rule, ""))
        Assert.Equal(0, CInt(failed))
        Assert.Equal(2, grid.Rows)
    End Sub

    <Fact>
    Public Sub VersionConversion_DeletingTheGridsLastFixedRow_EndsWithoutAnError()
        ' A "#D" rule of an older file deletes fixed row 1.02, the grid's last row.
        Dim grid As New AxwingridCAERPV1.Axwingrid
        grid.Rows = 3
        grid.Cols = 9
        grid.set_TextMatrix(1, 8, "1.01")
        grid.set_TextMatrix(2, 8, "1.02")
        Dim failed, changed As Byte, pending As String = ""
        RunVerMcRule("1.02", Sub(rule) modFunction3.VC_DeleteFixedRow_Mainwind(rule, changed, grid, pending, failed))
        Assert.Equal(0, CInt(failed))
        Assert.Equal(2, grid.Rows)
    End Sub

    ''' <summary>Runs a version conversion step in AY 2024-25 on a ver_mc rule for the row key.</summary>
    Private Shared Sub RunVerMcRule(ByVal row As String, ByVal runStep As Action(Of ADODB.Recordset))
        Dim con As ADODB.Connection = DataTests.NewDatabase("Others.mdb")
        con.Execute("create table ver_mc ([row] text(20))")
        Dim rule As New ADODB.Recordset
        rule.Open("select * from ver_mc", con, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
        rule.AddNew()
        rule.Fields("row").Value = row
        rule.Update()
        Dim year As Integer = filemodule.ay_First_part
        filemodule.ay_First_part = 2024
        Try
            runStep(rule)
        Finally
            filemodule.ay_First_part = year
            con.Close()
        End Try
    End Sub

    <Fact>
    Public Sub VersionConversion_WithBusinessSelected_KeepsTheRowsWithABlankHead()
        ' An older file (4.8.8) opening with Business selected; rows 20 and 21 carry no head.
        Dim fm = TelvaNix.My.MyProject.Forms.frmmain
        Dim grid = fm.msfg1, size As Integer() = {fm.msfg1.Rows, fm.msfg1.Cols}
        Dim chk As Windows.Forms.CheckState = fm.ChkArray(4).CheckState
        grid.Rows = 0
        grid.Rows = 23
        grid.Cols = 35
        grid.set_TextMatrix(1, 30, "4.8.8")
        grid.set_TextMatrix(20, 1, "Note 1")
        grid.set_TextMatrix(21, 1, "Note 2")
        grid.set_TextMatrix(22, 8, "7.00.00.00.00.00")
        filemodule.IsInitializing = True
        fm.ChkArray(4).CheckState = Windows.Forms.CheckState.Checked
        filemodule.IsInitializing = False
        Try
            TelvaNix.modFunction.Head_selectDeselect_versionconversion(0)
            Assert.Equal(23, grid.Rows)
            Assert.Equal("Note 2", grid.get_TextMatrix(21, 1))
        Finally
            filemodule.IsInitializing = True
            fm.ChkArray(4).CheckState = chk
            filemodule.IsInitializing = False
            grid.Rows = 0
            grid.Rows = size(0)
            grid.Cols = size(1)
        End Try
    End Sub

    <Fact>
    Public Sub Save_AfterTheOpenFileWasDeleted_SavesUnderTheClientsName()
        MainWindow.Open()
        ' A return with unsaved changes whose file was deleted since it was opened; the grids are
        ' laid out as opening a file lays them (the form definitions that fill them are the maker's).
        Dim fm = TelvaNix.My.MyProject.Forms.frmmain, mdi = TelvaNix.My.MyProject.Forms.MDIItax
        Dim grid = fm.msfg1, size As Integer() = {fm.msfg1.Rows, fm.msfg1.Cols}
        grid.Rows = 0
        grid.Rows = 10
        grid.Cols = 40
        ModFilter.ClearITRGrid(mdi.MSFGFRM1(1))
        ModFilter.ClearITRGrid(mdi.MSFGFRM1(2))
        mdi.GrdTrBalMain(0).Cols = 34
        mdi.GrdTrBalMain(1).Cols = 13
        Dim yearDir As String = data_folder_path & "\" & fm.txtname(2).Text
        fm.txtname(0).Text = "Asha"
        curfile = yearDir & "\Ravi.tax"
        changes_saved = False
        Try
            fm.mnusubfile(modTB.menu_index(fm.mnusubfile, "FILESAVE")).PerformClick()
            Assert.Single(Directory.GetFiles(yearDir, "Asha*.tax"))
        Finally
            For Each saved As String In Directory.GetFiles(yearDir, "Asha*.tax") : File.Delete(saved) : Next
            curfile = ""
            fm.txtname(0).Text = ""
            grid.Rows = 0
            grid.Rows = size(0)
            grid.Cols = size(1)
        End Try
    End Sub
End Class
