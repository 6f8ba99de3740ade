Imports System.IO
Imports Xunit

''' <summary>The e-return (XML/JSON return file) job: reading a return, checking and trimming its rows (ModXML).</summary>
Public Class EReturnTests

    ' A template grid as the e-return builds it: every rule column "-", 40 columns.
    Private Shared Function TemplateGrid(ByVal rows As Integer) As TelvaNix.winhidegrid
        Dim grid As New TelvaNix.winhidegrid
        grid.Rows = rows
        grid.Cols = 40
        For r As Integer = 0 To rows - 1
            For c As Integer = 0 To 39
                grid.TextMatrix(r, c) = "-"
            Next
        Next
        Return grid
    End Function

    <Fact>
    Public Sub Granularity_ActionColChanges_SettlesTheInvoiceAfterOneWhollyRemoved()
        InstallFolder.Prepare()
        ' Column 1 is the invoice and column 2 the action. Invoices 1 and 2 each mix REJECT and
        ' DELETE, so all their rows go; invoice 3 stays.
        Dim grid As TelvaNix.winhidegrid = TemplateGrid(5)
        Dim rows() As String = {"1|REJECT", "1|DELETE", "2|REJECT", "2|DELETE", "3|MODIFY"}
        For r As Integer = 0 To 4
            grid.TextMatrix(r, 1) = Split(rows(r), "|")(0)
            grid.TextMatrix(r, 2) = Split(rows(r), "|")(1)
        Next
        Dim frm As New TelvaNix.frmfbt
        frm.Granularity_ActionColChanges(grid, 0, 4, 2, 0, False, {"1"}, False, {"N"}, {"1"}, 0, 0)
        frm.Dispose()
        Assert.Equal(1, grid.Rows)
        Assert.Equal("3", grid.TextMatrix(0, 1))
    End Sub

    <Fact>
    Public Sub Get_Info_From_XML_ReadsTheOrganisationNameOfAJsonReturn()
        InstallFolder.Prepare()
        Dim file As String = Path.Combine(InstallFolder.NewFolder("ret"), "ITR6.json")
        System.IO.File.WriteAllText(file, "{""ITR"":{""PartA_GEN1"":{""OrgName"":{""SurNameOrOrgName"":""ACME TRADERS PRIVATE LIMITED""},""PAN"":""AAACA1234A""}}}")
        Assert.Equal("ACME TRADERS PRIVATE LIMITED", TelvaNix.ModXML.Get_Info_From_XML(file, "ASSESSE NAME"))
    End Sub

    <Fact>
    Public Sub ReadJsonFile_TagValue_ReadsAnEmptyAcknowledgementNumberAsEmpty()
        InstallFolder.Prepare()
        Dim file As String = Path.Combine(InstallFolder.NewFolder("reply"), "K1_42.json")
        System.IO.File.WriteAllText(file, "{""resp"":{""ack_num"":"""",""status_cd"":""0""}}")
        Assert.Equal("", TelvaNix.modFunction4.ReadJsonFile_TagValue(file, """ack_num"":"))
    End Sub

    <Fact>
    Public Sub XMLValidateData_AcceptsTheOnlyValueOfAOneEntryList()
        InstallFolder.Prepare()
        TelvaNix.filemodule.ay_First_part = 2024
        Dim grid As TelvaNix.winhidegrid = TemplateGrid(2)
        grid.TextMatrix(1, 12) = "STRING"
        grid.TextMatrix(1, 14) = "Y"
        Assert.Equal("", TelvaNix.ModXML.XMLValidateData(grid, 1, "Y"))
    End Sub

    <Fact>
    Public Sub Xml_MaxOcuurlimit_ErrChek_RemovesOnlyTheExcessRepeats()
        InstallFolder.Prepare()
        Dim grid As TelvaNix.winhidegrid = TemplateGrid(6)
        For r As Integer = 1 To 3
            grid.TextMatrix(r, 2) = "Donee"
            grid.TextMatrix(r, 7) = "<Donee>D" & r & "</Donee>"
            grid.TextMatrix(r, 18) = "1"
            grid.TextMatrix(r, 4) = "/DEL/"
        Next
        grid.TextMatrix(4, 2) = "Total"
        grid.TextMatrix(4, 7) = "<Total>9</Total>"
        grid.TextMatrix(5, 1) = "LASTROW"
        TelvaNix.ModXML.Xml_MaxOcuurlimit_ErrChek(grid, 0)
        Assert.Equal(4, grid.Rows)
        Assert.Equal("<Donee>D1</Donee>", grid.TextMatrix(1, 7))
        Assert.Equal("<Total>9</Total>", grid.TextMatrix(2, 7))
        Assert.Equal("LASTROW", grid.TextMatrix(3, 1))
    End Sub

    <Fact>
    Public Sub XMLValidateData_ReportsAnInvalidDateOnARowWithAMaximumDate()
        InstallFolder.Prepare()
        Dim grid As TelvaNix.winhidegrid = TemplateGrid(2)
        grid.TextMatrix(1, 12) = "DATE"
        grid.TextMatrix(1, 22) = "31-Mar-2025"
        Assert.Contains("Invalid Date", TelvaNix.ModXML.XMLValidateData(grid, 1, "31-Feb-2024"))
    End Sub

    ' AIS JSON rows as Ais_proc lays them out (column 1 the path, then the values): a header row,
    ' section A, then section B, each a key row, a label row and a data row.
    Private Shared Function AisGrid() As AxwingridCAERPV1.Axwingrid
        Dim ais As New AxwingridCAERPV1.Axwingrid
        ais.Rows = 7
        ais.Cols = 4
        Dim paths() As String = {"d.downloadDate|01-04-2024", "d.sections[0].sectionKey|A", "d.sections[0].columnLabel[0]|Name", "d.sections[0].columnData[0]|x",
                                 "d.sections[1].sectionKey|B", "d.sections[1].columnLabel[0]|Name", "d.sections[1].columnData[0]|y"}
        For r As Integer = 0 To 6
            ais.set_TextMatrix(r, 1, Split(paths(r), "|")(0))
            ais.set_TextMatrix(r, 2, Split(paths(r), "|")(1))
        Next
        ' Section B has a second column.
        ais.set_TextMatrix(5, 3, "Amount")
        ais.set_TextMatrix(6, 3, "10")
        Return ais
    End Function

    ' The FormAIS rules, each "key|section|format", read into the sections by Ais_proc's step.
    ' The columns end as key, first free column, then the AIS columns.
    Private Shared Function ReadAisSections(ByVal ais As AxwingridCAERPV1.Axwingrid, ParamArray ByVal rule() As String) As AxwingridCAERPV1.Axwingrid
        Dim rules As New AxwingridCAERPV1.Axwingrid
        rules.Rows = rule.Length
        rules.Cols = 12
        For r As Integer = 0 To rule.Length - 1
            rules.set_TextMatrix(r, 0, Split(rule(r), "|")(0))
            rules.set_TextMatrix(r, 4, "#section$" & Split(rule(r), "|")(1) & "|#Format_type$" & Split(rule(r), "|")(2) & "|")
        Next
        GetType(TelvaNix.modFunction4).GetMethod("append_data_to_grd_ais", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic).Invoke(Nothing, New Object() {ais, rules})
        Return rules
    End Function

    <Fact>
    Public Sub AisSections_ASectionWithNoRowsOfItsFormatLeavesTheNextSectionToBeRead()
        ' Section A read as L2, which has no l2 rows, then section B with all rows.
        InstallFolder.Prepare()
        Dim ais As AxwingridCAERPV1.Axwingrid = AisGrid()
        Dim rules As AxwingridCAERPV1.Axwingrid = ReadAisSections(ais, "SA|A|L2", "SB|B|ALLROWS")
        ' Section B's label and data rows stay, keyed SB, and its bounds are stored.
        Assert.Equal(2, ais.Rows)
        Assert.Equal("SB", ais.get_TextMatrix(1, 0))
        Assert.Equal("y", ais.get_TextMatrix(1, 4))
        Assert.Equal("0", rules.get_TextMatrix(1, 5))
        Assert.Equal("1", rules.get_TextMatrix(1, 6))
    End Sub

    <Fact>
    Public Sub AisSections_ASectionReadAfterTheOneBelowItKeepsToItsOwnRows()
        ' The rule of section B comes first; section A, read next, ends where B's rows begin.
        InstallFolder.Prepare()
        Dim ais As AxwingridCAERPV1.Axwingrid = AisGrid()
        Dim rules As AxwingridCAERPV1.Axwingrid = ReadAisSections(ais, "SB|B|ALLROWS", "SA|A|ALLROWS")
        Assert.Equal(4, ais.Rows)
        Assert.Equal({"SA", "SA", "SB", "SB"}, Enumerable.Range(0, 4).Select(Function(r) ais.get_TextMatrix(r, 0)).ToArray())
        ' The first free column of A is counted on A's rows only, and B's on its own.
        Assert.Equal("3", ais.get_TextMatrix(0, 1))
        Assert.Equal("4", ais.get_TextMatrix(2, 1))
        Assert.Equal("y", ais.get_TextMatrix(3, 4))
        Assert.Equal("0", rules.get_TextMatrix(1, 5))
        Assert.Equal("1", rules.get_TextMatrix(1, 6))
    End Sub

    <Fact>
    Public Sub WarningTooltip_ALongWordBesideTheCellOfAGridSetInFromTheLeftIsNotBrokenUp()
        ' The warning grid of the main form set 500 pixels in from the left of its panel; the
        ' cell's message is one word, too long for its narrow column but short enough for the
        ' room from the cell's left edge to the grid's right edge.
        InstallFolder.Prepare()
        Dim fm As TelvaNix.frmmain = TelvaNix.My.MyProject.Forms.frmmain
        Dim g As AxwingridCAERPV1.Axwingrid = fm.msfgWarning
        Dim bounds As Drawing.Rectangle = g.Bounds
        Try
            g.SetBounds(500, 32, 781, 448)
            g.Rows = 2
            g.Cols = 6
            g.FixedCols = 0
            g.set_ColWidth(0, 300)
            g.set_ColWidth(1, 1500)
            Dim word As String = "ASSESSEEREFERENCENUMBERMISSINGFORTHEBANK"
            g.set_TextMatrix(1, 1, word)
            TelvaNix.filemodule.no_rwcl_chg = 0
            ' The user moves from the row's first cell to the message: the grid's EnterCell shows
            ' it in a box.
            g.Row = 1
            g.Col = 0
            g.Col = 1
            Assert.Equal(word, fm.TxtTooltip.Text.Trim())
        Finally
            g.Bounds = bounds
        End Try
    End Sub

    <Fact>
    Public Sub WarningTooltip_ANarrowColumnAtTheGridsRightEdgeStillShowsItsMessage()
        ' The warning grid as the main form lays it out, its second column 4 pixels wide and
        ' ending at the grid's right edge, so less than one letter fits right of its left edge.
        ' The user moves to that cell. A move still going after 20 seconds fails the test, and
        ' the grid is then widened so that the move can end rather than stop the run.
        InstallFolder.Prepare()
        Dim fm As TelvaNix.frmmain = TelvaNix.My.MyProject.Forms.frmmain
        Dim g As AxwingridCAERPV1.Axwingrid = fm.msfgWarning
        Dim bounds As Drawing.Rectangle = g.Bounds
        Dim moved As New Threading.ManualResetEvent(False)
        Dim timedOut As Boolean = False
        Dim watch As New Threading.Thread(
            Sub()
                If Not moved.WaitOne(20000) Then
                    timedOut = True
                    g.Width = 100000
                End If
            End Sub)
        watch.IsBackground = True
        Try
            g.SetBounds(8, 32, 781, 448)
            g.Rows = 2
            g.Cols = 6
            g.FixedCols = 0
            g.set_ColWidth(0, (g.ClientSize.Width - 4) * 15)
            g.set_ColWidth(1, 60)
            g.set_TextMatrix(1, 1, "WW")
            TelvaNix.filemodule.no_rwcl_chg = 0
            g.Row = 1
            g.Col = 0
            watch.Start()
            g.Col = 1
            moved.Set()
            watch.Join()
            Assert.False(timedOut)
            Assert.Equal("WW", Replace(fm.TxtTooltip.Text, " ", ""))
        Finally
            g.Bounds = bounds
        End Try
    End Sub

    ''' <summary>
    ''' import_listWithcols on the detail rows of one list, each "entry|label|value" (columns 9, 10
    ''' and 14), with its arguments after the call: 5 the entries' values, 6 the target columns.
    ''' </summary>
    Private Shared Function ImportListWithColumns(ByVal rows() As String) As Object()
        InstallFolder.Prepare()
        Dim details As New AxwingridCAERPV1.Axwingrid
        details.Rows = rows.Length
        details.Cols = 15
        For r As Integer = 0 To rows.Length - 1
            details.set_TextMatrix(r, 6, "SW")
            details.set_TextMatrix(r, 7, "LIST")
            details.set_TextMatrix(r, 8, "BASE")
            details.set_TextMatrix(r, 9, Split(rows(r), "|")(0))
            details.set_TextMatrix(r, 10, Split(rows(r), "|")(1))
            details.set_TextMatrix(r, 14, Split(rows(r), "|")(2))
        Next
        Dim args As Object() = {0, details, "LIST", "SW", False, "", ""}
        GetType(TelvaNix.modFunction2).GetMethod("import_listWithcols", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic).Invoke(Nothing, args)
        Return args
    End Function

    <Fact>
    Public Sub ImportListWithColumns_ALabelNewToTheListThatSortsAfterEveryOtherGetsTheLastColumn()
        ' The second entry skips B and brings C, new to the list and sorting after A and B.
        Dim args As Object() = ImportListWithColumns({"v1|A|1", "v1|B|2", "v2|A|3", "v2|C|4", "v3|A|5", "v3|C|6"})
        ' C is the last target column; the entries without B hold an empty value under it.
        Assert.Equal("BASE^A^B^C", args(6))
        Assert.Equal("v1" & vbTab & "1" & vbTab & "2" & vbCrLf & "v2" & vbTab & "3" & vbTab & vbTab & "4" & vbCrLf & "v3" & vbTab & "5" & vbTab & vbTab & "6", args(5))
    End Sub

    <Fact>
    Public Sub ImportListWithColumns_ANewLabelInTheMiddleMovesTheLaterValuesOfEveryEntryAfterAShortOne()
        ' The first entry has C only; the second brings D and F; the third E, which goes between
        ' D and F, so the second entry's F value moves one column on, past the first's end.
        Dim args As Object() = ImportListWithColumns({"v1|C|1", "v2|C|2", "v2|D|3", "v2|F|4", "v3|C|5", "v3|D|6", "v3|E|7"})
        Assert.Equal("BASE^C^D^E^F", args(6))
        Assert.Equal("v1" & vbTab & "1" & vbCrLf & "v2" & vbTab & "2" & vbTab & "3" & vbTab & vbTab & "4" & vbCrLf & "v3" & vbTab & "5" & vbTab & "6" & vbTab & "7", args(5))
    End Sub
End Class
