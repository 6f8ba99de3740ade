Imports System.IO
Imports Xunit

''' <summary>The common helpers the forms and modules call through modTB and the grid rules they rest on.</summary>
Public Class CommonHelperTests

    <Fact>
    Public Sub FileReadWrite_WritesARecordAndReadsItBackByItsKey()
        Dim file As String = Path.Combine(InstallFolder.NewFolder("rw"), "Features.txt")
        Dim rec() As String = {"FEATURENAME", "STATUS"}
        Assert.True(TelvaNix.modTB.FileReadWrite(file, False, 1, "", "W", rec))
        rec = New String() {"GSTR9", "DOWNLOADED"}
        Assert.True(TelvaNix.modTB.FileReadWrite(file, False, 1, "GSTR9", "W", rec, "", Nothing, "PRYKEY:FEATURENAME"))
        rec = New String() {"GSTR9", "INSTALLED"}
        Assert.True(TelvaNix.modTB.FileReadWrite(file, False, 1, "GSTR9", "W", rec, "", Nothing, "PRYKEY:FEATURENAME"))

        Dim back() As String = Nothing
        Assert.True(TelvaNix.modTB.FileReadWrite(file, False, 1, "GSTR9", "R", back, "", Nothing, "PRYKEY:FEATURENAME"))
        Assert.Equal("INSTALLED", back(1))
        Assert.False(TelvaNix.modTB.FileReadWrite(file, False, 1, "GSTR1", "R", back, "", Nothing, "PRYKEY:FEATURENAME"))
    End Sub

    <Fact>
    Public Sub CopyFileNew_CopiesAndKeepsAnExistingFileUnlessToldToOverwrite()
        Dim dir As String = InstallFolder.NewFolder("copy")
        Dim src As String = Path.Combine(dir, "a.txt"), dst As String = Path.Combine(dir, "b.txt")
        File.WriteAllText(src, "first")
        Assert.True(TelvaNix.modTB.CopyFileNew(src, dst))
        File.WriteAllText(src, "second")
        Assert.False(TelvaNix.modTB.CopyFileNew(src, dst, False))
        Assert.Equal("first", File.ReadAllText(dst))
        Assert.True(TelvaNix.modTB.CopyFileNew(src, dst, True))
        Assert.Equal("second", File.ReadAllText(dst))
        Assert.False(TelvaNix.modTB.CopyFileNew(Path.Combine(dir, "none.txt"), dst))
    End Sub

    <Fact>
    Public Sub MsgWelrezo_GivesTheMessageOfItsIdWithItsValues()
        Dim con As New ADODB.Connection
        Assert.True(TelvaNix.ModFilter.OpenMdbConnection(con, InstallFolder.Prepare() & "\miscdb\OthersMain.mdb"))
        con.Execute("delete * from Msg where Id = 9901")
        con.Execute("insert into Msg (Id, MsgText, MsgStyle, MsgTitle) values (9901, 'File FNAME exists', 4, 'Save')")
        con.Close()
        Dim text As String = "YES"
        TelvaNix.modTB.MsgWelrezo("9901", "FNAME", "abc.tax", text)
        Assert.Equal("File abc.tax exists", text)
        ' A message that is not there leaves the caller's "YES", which validations read as failed.
        text = "YES"
        TelvaNix.modTB.MsgWelrezo("9902", "", "", text)
        Assert.Equal("YES", text)
    End Sub

    <Fact>
    Public Sub MessageBox_WrapsItsTextToTheWidthOfTheForm()
        ' As ShowMsgBox lays out an OK-only message before it shows the form.
        InstallFolder.Prepare()
        Dim box As TelvaNix.frmmsg = TelvaNix.My.MyProject.Forms.frmmsg
        box.ImgMsgPic.Visible = False
        box.lblmsg.Text = New String("x"c, 40) & " " & New String("y"c, 300) & vbCrLf & vbCrLf & "last line"
        box.Tag = 0
        box.Set_FormWidth(0, 0)
        Assert.InRange(box.lblmsg.Width, box.Width * 3 \ 4, box.Width)
        Assert.InRange(box.Height, box.lblmsg.Height, Windows.Forms.Screen.PrimaryScreen.Bounds.Height)
        InstallFolder.Unload(box)
    End Sub

    <Fact>
    Public Sub menu_index_FindsTheMenuItemOfATag()
        InstallFolder.Prepare()
        Dim mdi As New TelvaNix.MDIItax
        Assert.Equal(2S, TelvaNix.modTB.menu_index(mdi.mnuintimations, "IMPORT"))
        Assert.Equal(-1S, TelvaNix.modTB.menu_index(mdi.mnuintimations, "NOSUCHTAG"))
        mdi.Dispose()
    End Sub

    <Fact>
    Public Sub IsFormLoaded_FollowsAFormFromShownToClosed()
        InstallFolder.Prepare()
        Dim frm As New TelvaNix.FrmFind
        frm.Show()
        Assert.True(TelvaNix.modTB.IsFormLoaded("frmfind"))
        frm.Close()
        System.Windows.Forms.Application.DoEvents()
        Assert.False(TelvaNix.modTB.IsFormLoaded("FrmFind"))
    End Sub

    <Fact>
    Public Sub searchforindex_FindsTheRowOfAnIndex()
        Dim grid As New AxwingridCAERPV1.Axwingrid
        grid.Rows = 5
        grid.Cols = 10
        grid.set_TextMatrix(0, 0, "SUB")
        grid.set_TextMatrix(2, 8, "3.2")
        grid.set_TextMatrix(4, 8, "3.4")
        Assert.Equal(4, TelvaNix.modFunction.searchforindex(grid, "3.4", 0, 1))
        Assert.Equal(2, TelvaNix.modFunction.searchforindex(grid, " 3.2 ", 0, 1))
        Assert.Equal(0, TelvaNix.modFunction.searchforindex(grid, "3.9", 0, 1))
    End Sub

    <Fact>
    Public Sub isRowhasinput_ReadsTheInputColumnsOfTheRowAskedFor()
        ' As the Forms list asks before it erases a head's rows: row 2 has an amount in its input
        ' column 3 while the selected row 1 lists column 4.
        Dim frm As New System.Windows.Forms.Form With {.Name = "frmforms"}
        Dim grid As New AxwingridCAERPV1.Axwingrid
        frm.Controls.Add(grid)
        grid.Rows = 3
        grid.Cols = 12
        grid.set_TextMatrix(1, 11, "4")
        grid.set_TextMatrix(2, 11, "3")
        grid.set_TextMatrix(2, 3, "500")
        Dim saved As Integer = TelvaNix.filemodule.rowsel
        TelvaNix.filemodule.rowsel = 1
        Try
            Assert.True(TelvaNix.modFunction.isRowhasinput(grid, 2))
        Finally
            TelvaNix.filemodule.rowsel = saved
            frm.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub ipcol_empty_ReadsAndClearsTheInputColumnsListedInColumn11()
        Dim grid As New AxwingridCAERPV1.Axwingrid
        grid.Rows = 1
        grid.Cols = 12
        grid.set_TextMatrix(0, 11, "3,4")
        grid.set_TextMatrix(0, 4, "500")
        Assert.False(TelvaNix.modFunction3.ipcol_empty(grid, 0))
        TelvaNix.modFunction3.ipcol_empty(grid, 0, True)
        Assert.Equal("", grid.get_TextMatrix(0, 4))
        Assert.Equal("3,4", grid.get_TextMatrix(0, 11))
    End Sub

    <Fact>
    Public Sub CopyFrmClipboardToArr_FillsASingleColumnWhoseFirstCellIsBlank()
        ' A one-column range copied from Excel: first cell blank, then two values.
        Dim arr(,) As Object = Nothing
        TelvaNix.modFunction4.CopyFrmClipboardToArr(vbCrLf & "A" & vbCrLf & "B" & vbCrLf, arr, Nothing)
        Assert.Equal("A", arr(2, 1))
        Assert.Equal("B", arr(3, 1))
    End Sub

    <Fact>
    Public Sub SetSpaceColSpecialStringValues_SetsPartsOfAKeyAndListedKeysWhole()
        ' A download path keeps the part before its slash when only the part after it is set.
        Assert.Equal("$%JSONDWNLOADPATH$%a/x$%JSONDWNLOADPATH$%", TelvaNix.modFunction4.SetSpaceColSpecialStringValues("$%JSONDWNLOADPATH$%a/b$%JSONDWNLOADPATH$%", "JSONDWNLOADPATH", "x", 2))
        ' GETUNQKEY is one of the keys stored whole, whatever part is asked for.
        Assert.Equal("$%GETUNQKEY$%x$%GETUNQKEY$%", TelvaNix.modFunction4.SetSpaceColSpecialStringValues("$%GETUNQKEY$%k1$%GETUNQKEY$%", "GETUNQKEY", "x", 1))
    End Sub

    <Fact>
    Public Sub GivenIndexHeadexist_FindsAPresentSectionFourHead()
        Dim saved As Integer = TelvaNix.filemodule.arrindexposition(4)
        TelvaNix.filemodule.arrindexposition(4) = 5
        Try
            Assert.True(TelvaNix.modFunction4.GivenIndexHeadexist("4.01.00.00.00.00"))
        Finally
            TelvaNix.filemodule.arrindexposition(4) = saved
        End Try
    End Sub

    <Fact>
    Public Sub WorkGrid_StringSortDescendingPutsTheRowWithAPasswordFirst()
        ' As the mass e-proceeding download orders its clients (column 1 the stored password).
        Dim grid As New TelvaNix.winhidegrid
        grid.Rows = 3 : grid.Cols = 2
        grid.TextMatrix(0, 0) = "Asha" : grid.TextMatrix(1, 0) = "Ravi" : grid.TextMatrix(1, 1) = "Ravi@123" : grid.TextMatrix(2, 0) = "Mehta"
        grid.Col = 1
        grid.Row = 0
        grid.RowSel = grid.Rows - 1
        grid.Sort = wingridCAERPV1.FlexSortConstants.flexSortStringDescending
        Assert.Equal("Ravi", grid.TextMatrix(0, 0))
    End Sub

    <Fact>
    Public Sub showtooltip_AskedToKeepItHidden_SizesAndPlacesTheLabelButLeavesItHidden()
        ' As the main form's warning grid asks it, to lay out the text it then shows in a box of
        ' its own.
        InstallFolder.Prepare()
        Dim frm As New Windows.Forms.Form With {.Width = 800, .Height = 600}
        Dim grid As New AxwingridCAERPV1.Axwingrid With {.Left = 10, .Top = 10, .Width = 500, .Height = 300}
        Dim lbltooltip As New Windows.Forms.Label With {.Visible = False}
        Dim pictooltip As New Windows.Forms.PictureBox With {.Visible = False}
        frm.Controls.AddRange({grid, lbltooltip, pictooltip})
        Try
            frm.Show()
            grid.Rows = 3 : grid.Cols = 3
            grid.Row = 1 : grid.Col = 1
            TelvaNix.modFunction.showtooltip(grid, "Enter the date of the challan", pictooltip, lbltooltip, True)
            Assert.False(lbltooltip.Visible)
            Assert.Equal("  Enter the date of the challan", lbltooltip.Text)
            Assert.Equal(lbltooltip.Bounds, pictooltip.Bounds)
        Finally
            frm.Close()
        End Try
    End Sub
End Class
