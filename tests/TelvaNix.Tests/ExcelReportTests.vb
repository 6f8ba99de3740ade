Imports System.IO
Imports Xunit

''' <summary>
''' The reports the program hands to Excel, run through the procedures the menus call, on data made
''' here. Excel's stand-in writes each workbook it shows to the temp folder as text, one block a
''' sheet ("[name]" and its rows, cells joined by tabs); the assertions read that text.
''' </summary>
Public Class ExcelReportTests
    Implements IDisposable

    ' The program's globals these tests set, and the main grid's size and the cells they fill,
    ' given back after each test so that the other tests find them as they were.
    Private ReadOnly globals As Object() = {TelvaNix.filemodule.AssYear, TelvaNix.filemodule.ay_First_part, TelvaNix.filemodule.GST_Software, TelvaNix.filemodule.Formula_Tbl, TelvaNix.filemodule.UnRegister, TelvaNix.modFunction3.IsfrmMISLoad, TelvaNix.filemodule.IsFrmMainLoad}
    Private ReadOnly connections As ADODB.Connection() = {TelvaNix.filemodule.conothers, TelvaNix.filemodule.ConCommonMIS, TelvaNix.filemodule.conmis, TelvaNix.filemodule.conBill}
    Private mainGrid As AxwingridCAERPV1.Axwingrid, mainGridSize As Integer()
    Private ReadOnly mainGridCells As New List(Of Integer())

    Public Sub Dispose() Implements IDisposable.Dispose
        TelvaNix.filemodule.AssYear = CStr(globals(0))
        TelvaNix.filemodule.ay_First_part = CInt(globals(1))
        TelvaNix.filemodule.GST_Software = CByte(globals(2))
        TelvaNix.filemodule.Formula_Tbl = CStr(globals(3))
        TelvaNix.filemodule.UnRegister = CBool(globals(4))
        TelvaNix.filemodule.conothers = connections(0)
        TelvaNix.filemodule.ConCommonMIS = connections(1)
        TelvaNix.filemodule.conmis = connections(2)
        TelvaNix.filemodule.conBill = connections(3)
        TelvaNix.modFunction3.IsfrmMISLoad = CByte(globals(5))
        TelvaNix.filemodule.IsFrmMainLoad = CByte(globals(6))
        If mainGrid IsNot Nothing Then
            For Each cell As Integer() In mainGridCells
                mainGrid.set_TextMatrix(cell(0), cell(1), "")
            Next
            mainGrid.Rows = mainGridSize(0)
            mainGrid.Cols = mainGridSize(1)
        End If
    End Sub

    ''' <summary>
    ''' The open file's main grid holding the cells given (row, column, text), as a saved file
    ''' holds them; its size (8 x 35 here) comes with the maker's form definitions, not shipped.
    ''' </summary>
    Private Sub FillMainGrid(ByVal ParamArray cells As Object())
        mainGrid = TelvaNix.My.MyProject.Forms.frmmain.msfg1
        mainGridSize = {mainGrid.Rows, mainGrid.Cols}
        ' Emptied first, as a file opens into it, so that no other test's cells are read.
        mainGrid.Rows = 0
        mainGrid.Rows = 8
        mainGrid.Cols = 35
        For i As Integer = 0 To cells.Length - 1 Step 3
            mainGrid.set_TextMatrix(CInt(cells(i)), CInt(cells(i + 1)), CStr(cells(i + 2)))
            mainGridCells.Add({CInt(cells(i)), CInt(cells(i + 1))})
        Next
    End Sub

    ''' <summary>The text of a workbook Excel shows, deleted first so that only this run's is read.</summary>
    Private Shared Function ShownFile(ByVal workbookName As String) As String
        Dim file As String = Path.Combine(Path.GetTempPath(), workbookName & ".txt")
        System.IO.File.Delete(file)
        Return file
    End Function

    ''' <summary>A copy of an install database in a new folder, connected.</summary>
    Private Shared Function OpenCopy(ByVal con As ADODB.Connection, ByVal installed As String) As String
        Dim copy As String = Path.Combine(InstallFolder.NewFolder("db"), Path.GetFileName(installed))
        File.Copy(Path.Combine(InstallFolder.Prepare(), installed), copy)
        Assert.True(TelvaNix.ModFilter.OpenMdbConnection(con, copy))
        Return copy
    End Function

    Private Shared Sub Execute(ByVal con As ADODB.Connection, ByVal ParamArray sql() As String)
        For Each s As String In sql
            con.Execute(s)
        Next
    End Sub

    ''' <summary>The MIS of 2024-2025 in the income-tax build, as the MIS window reads it: copies of
    ''' the install's others.mdb, whose Formula table the statements formula give the MIS fields,
    ''' and MIS.mdb, where the statements mis make the clients' table.</summary>
    Private Shared Sub OpenMis(ByVal formula() As String, ByVal mis() As String)
        TelvaNix.filemodule.AssYear = "2024-2025"
        TelvaNix.filemodule.GST_Software = 0
        TelvaNix.filemodule.Formula_Tbl = "Formula"
        TelvaNix.filemodule.conothers = New ADODB.Connection
        OpenCopy(TelvaNix.filemodule.conothers, "miscdb/others.mdb")
        Execute(TelvaNix.filemodule.conothers, formula)
        TelvaNix.filemodule.ConCommonMIS = New ADODB.Connection
        OpenCopy(TelvaNix.filemodule.ConCommonMIS, "miscdb/MIS.mdb")
        Execute(TelvaNix.filemodule.ConCommonMIS, mis)
        TelvaNix.filemodule.conmis = TelvaNix.filemodule.ConCommonMIS
    End Sub

    <Fact>
    Public Sub MisSummaryReport_ListsTheCheckedFieldsOfEachClient()
        InstallFolder.Prepare()
        ' The MIS fields as the Formula table describes them: frame 1 lists a field under
        ' Assessee Info, 2 under Computation data; captions, ticks, order and widths.
        OpenMis({"alter table Formula add column Name text, PAN text, Net_Tax text",
                 "insert into Formula values ('Frame', '1', '1', '2')",
                 "insert into Formula values ('InterfaceName', 'Name', 'PAN', 'Net Tax')",
                 "insert into Formula values ('Default_Select', '1', '1', '1')",
                 "insert into Formula values ('ZeroReplace', '', '', '')",
                 "insert into Formula values ('ViewMisXlOrder', '2', '1', '3')",
                 "insert into Formula values ('XLColumnwidth', '20', '12', '10')"},
                {"create table MIS45 (Name text, PAN text, Net_Tax text, Status text, asstyear text)",
                 "insert into MIS45 values ('Ravi Kumar', 'BBBPB2222B', '15000', 'Individual', '2024-2025')",
                 "insert into MIS45 values ('Asha Rao', 'AAAPA1111A', '', 'Individual', '2024-2025')",
                 "insert into MIS45 values ('Old Year', 'CCCPC3333C', '1', 'Individual', '2023-2024')"})
        Dim shown As String = ShownFile("Book1")

        Dim mis As New TelvaNix.frmMIS
        mis.form_load_manual()
        mis.cmdexporttoexcel_Click_event()
        ' The MIS window and the one its load made; frmMIS's close closes that one only when
        ' IsFormLoaded finds it among Application.OpenForms, which Mono lists only once shown.
        InstallFolder.Unload(mis)
        InstallFolder.Unload(TelvaNix.My.MyProject.Forms.frmmisadop)

        Dim lines() As String = File.ReadAllLines(shown)
        Assert.Equal("[Sheet1]", lines(0))
        Assert.StartsWith("Welrezo CA-ERP - MIS report", lines(1))
        Assert.Equal("PAN" & vbTab & "Name" & vbTab & "Net Tax", lines(2))
        Assert.Equal("AAAPA1111A" & vbTab & "Asha Rao", lines(3))
        Assert.Equal("BBBPB2222B" & vbTab & "Ravi Kumar" & vbTab & "15000", lines(4))
        Assert.Equal("", lines(5))
    End Sub

    <Fact>
    Public Sub Form3cdReport_SortsTheAuditCasesIntoNotFiledUploadedAndFiled()
        InstallFolder.Prepare()
        TelvaNix.filemodule.AssYear = "2024-2025"
        TelvaNix.filemodule.ConCommonMIS = New ADODB.Connection
        OpenCopy(TelvaNix.filemodule.ConCommonMIS, "miscdb/MIS.mdb")
        Execute(TelvaNix.filemodule.ConCommonMIS,
                "create table MIS45 (Name text, PAN text, Tax_Audit text, Mobile_Number text, filepath1 text, filepath2 text, filepath3 text)",
                "insert into MIS45 values ('Asha Rao', 'AAAPA1111A', 'Yes', '9800000001', '', '', '')",
                "insert into MIS45 values ('Ravi Kumar', 'BBBPB2222B', 'Yes', '9800000002', '', '', '')",
                "insert into MIS45 values ('Meena Iyer', 'CCCPC3333C', 'Yes', '9800000003', '', '', '')",
                "insert into MIS45 values ('Dev Traders', 'DDDPD4444D', 'Yes', '9800000004', '', '', '')",
                "insert into MIS45 values ('No Audit', 'EEEPE5555E', 'No', '9800000005', '', '', '')",
                "create table Others_Efiling2425 (AssesseePAN text, FormName text, WorkListApprove text, uploaddatetime text, File_type text, CAName text)",
                "insert into Others_Efiling2425 values ('AAAPA1111A', 'FORM3CA', 'Approved', '20-Sep-2024 10:15', 'ORIGINAL', 'CA Suresh')",
                "insert into Others_Efiling2425 values ('BBBPB2222B', 'FORM3CB', '', '22-Sep-2024 11:00', 'ORIGINAL', 'CA Latha')",
                "create table Efiling2425 (PAN text, ITR text, filingDate text, returnType text)",
                "insert into Efiling2425 values ('DDDPD4444D', 'Form 3CB-3CD', '25-Sep-2024', 'Original')")
        ' The workbook is made from the install's template, copied under the report's name.
        Dim shown As String = ShownFile("3CD e-Report not filed_1")

        TelvaNix.My.MyProject.Forms.frmmain.mnusubviews_Click_event("FORM3CDREPORT")

        Dim text As String = File.ReadAllText(shown).Replace(vbCrLf, vbLf)
        Assert.Equal("[Sheet1]" & vbLf & vbLf & vbLf &
                     "Meena Iyer" & vbTab & "CCCPC3333C" & vbTab & "9800000003" & vbLf & vbLf &
                     "[Sheet2]" & vbLf & vbLf & vbLf &
                     "Ravi Kumar" & vbTab & "BBBPB2222B" & vbTab & "FORM3CB" & vbTab & "22-Sep-2024 11:00" & vbTab & "Original" & vbTab & "CA Latha" & vbLf & vbLf &
                     "[Sheet3]" & vbLf & vbLf & vbLf &
                     "Asha Rao" & vbTab & "AAAPA1111A" & vbTab & "FORM3CA" & vbTab & "20-Sep-2024 10:15" & vbTab & "Original" & vbTab & "CA Suresh" & vbTab & "Approved" & vbLf &
                     "Dev Traders" & vbTab & "DDDPD4444D" & vbTab & "FORM3CB" & vbTab & "25-Sep-2024" & vbTab & "Original" & vbTab & "-" & vbTab & "-" & vbLf & vbLf, text)
    End Sub

    <Fact>
    Public Sub RecentFileEditDetails_ListsEachPcUserAndDate()
        InstallFolder.Prepare()
        TelvaNix.filemodule.ay_First_part = 2024
        ' The list of edits: pc-user$D$date, one entry each.
        FillMainGrid(7, 34, "PC1-asha$D$01-Apr-2024 10:00;PC2-ravi-k$D$02-Apr-2024 11:30;")
        Dim shown As String = ShownFile("Book1")

        TelvaNix.My.MyProject.Forms.frmmain.mnusubviews_Click_event("SHOWUSERSLIST")

        Assert.Equal({"[Sheet1]", "Pc Name" & vbTab & "User Name" & vbTab & "Date",
                      "PC1" & vbTab & "asha" & vbTab & "01-Apr-2024 10:00",
                      "PC2" & vbTab & "ravi-k" & vbTab & "02-Apr-2024 11:30", ""},
                     File.ReadAllLines(shown).Take(5).ToArray())
    End Sub

    <Fact>
    Public Sub ChangesSummary_ShowsTheFinalisedTotalsAndEachLaterEdit()
        InstallFolder.Prepare()
        ' The finalising (pc#date#time#three totals) and the edits after it.
        FillMainGrid(5, 19, "YES",
                     5, 21, "PC1#01-Apr-2024#10:00:00#500000#12500#0",
                     5, 20, "PC2#02-Apr-2024#11:00:00##510000#13000#500#1450")
        Dim shown As String = ShownFile("Book1")

        TelvaNix.My.MyProject.Forms.frmmain.mnusubviews_Click_event("FINALISEDFILETRACKCHANGES")

        Assert.Equal({"[Sheet1]",
                      "The file was finalised on 01-Apr-2024 at 10:00:00 in Pc Name 'PC1'. The important data in the file at the time of finalising the file are shown below",
                      vbTab & "Gross Total Income = 500000",
                      vbTab & "Net Tax = 12500",
                      vbTab & "Net tax payable = 0",
                      "",
                      "File was edited after finalising. The list of changes done to the file are as follows.",
                      "Pc Name" & vbTab & "File Open date" & vbTab & "File Open Time" & vbTab & "Last saved time" & vbTab & "Gross Total Income" & vbTab & "Net Tax" & vbTab & "Net tax payable",
                      "PC2" & vbTab & "02-Apr-2024" & vbTab & "11:00:00" & vbTab & vbTab & "510000" & vbTab & "13000" & vbTab & "500", ""},
                     File.ReadAllLines(shown).Take(10).ToArray())
    End Sub

    <Fact>
    Public Sub TrialBalanceExport_WritesTheVisibleRowsAndColumnsOfTheGrid()
        InstallFolder.Prepare()
        ' A trial balance as the grid holds it: the caption in column 6 on the heading row and
        ' column 4 on the others, amounts in 8 and 9, the level in 11, "H" for a ledger head in 18.
        Dim g As AxwingridCAERPV1.Axwingrid = TelvaNix.My.MyProject.Forms.frmTB.MSFgTrialBal
        g.Rows = 6
        g.Cols = 22
        For c As Integer = 0 To 21
            g.set_ColWidth(c, If(c = 6 Or c = 8 Or c = 9, 1500, 0))
        Next
        Dim rows()() As String = {
            New String() {"", "Particulars", "Debit", "Credit", "", ""},
            New String() {"Capital Account", "", "", "250000", "1", "H"},
            New String() {"Cash in hand", "", "250000", "", "1.1", ""},
            New String() {"Hidden ledger", "", "5", "", "1.2", ""},
            New String() {"Blank group", "", "", "", "1.3", ""},
            New String() {"Total", "", "250000", "250000", "8", ""}}
        For r As Integer = 0 To 5
            g.set_TextMatrix(r, 4, rows(r)(0))
            g.set_TextMatrix(r, 6, rows(r)(1))
            g.set_TextMatrix(r, 8, rows(r)(2))
            g.set_TextMatrix(r, 9, rows(r)(3))
            g.set_TextMatrix(r, 11, rows(r)(4))
            g.set_TextMatrix(r, 18, rows(r)(5))
        Next
        g.set_RowHeight(3, 0)
        g.set_TextMatrix(4, 21, "#BLNKGRPLDGR$YES|")
        Dim shown As String = ShownFile("Book1")

        TelvaNix.My.MyProject.Forms.frmTB.ExportTrialBalGridToExcel(g)
        InstallFolder.Unload(TelvaNix.My.MyProject.Forms.frmTB)

        Assert.Equal({"[Trial Balance]",
                      "Particulars" & vbTab & "Debit" & vbTab & "Credit",
                      "Capital Account" & vbTab & vbTab & "250000",
                      "Cash in hand" & vbTab & "250000",
                      "Total" & vbTab & "250000" & vbTab & "250000", ""},
                     File.ReadAllLines(shown).Take(6).ToArray())
    End Sub

    <Fact>
    Public Sub ViewAllBillsExport_PutsCancelledBillsOnTheirOwnSheet()
        InstallFolder.Prepare()
        TelvaNix.filemodule.AssYear = "2024-2025"
        TelvaNix.filemodule.conothers = New ADODB.Connection
        OpenCopy(TelvaNix.filemodule.conothers, "miscdb/others.mdb")
        TelvaNix.filemodule.conBill = New ADODB.Connection
        OpenCopy(TelvaNix.filemodule.conBill, "miscdb/Billinfo.mdb")
        Execute(TelvaNix.filemodule.conBill,
                "select * into Bill2425 from Bill0809",
                "alter table Bill2425 add column Amount text",
                "insert into Bill2425 values (1, 'Asha Rao', '', '10-Apr-2024', 'NO', '12,500.00')",
                "insert into Bill2425 values (2, 'Ravi Kumar', '', '15-May-2024', 'YES', '8000')",
                "insert into Bill2425 values (3, 'Meena Iyer', 'R1', '01-Jun-2024', 'NO', '4000')")
        Dim shown As String = ShownFile("Book1")

        Dim bills As TelvaNix.frmBill = TelvaNix.My.MyProject.Forms.frmBill
        bills.Show()
        bills.cmdXportToXl.PerformClick()
        bills.Close()

        Assert.Equal({"[Bills Details]", "Welrezo's Software Bills Details",
                      "BillNo" & vbTab & "Name" & vbTab & "ReceiptNo" & vbTab & "BillDate" & vbTab & "Amount",
                      "1" & vbTab & "Asha Rao" & vbTab & vbTab & "10-Apr-2024" & vbTab & "12500.00",
                      "3" & vbTab & "Meena Iyer" & vbTab & "R1" & vbTab & "01-Jun-2024" & vbTab & "4000", "",
                      "[Cancelled Bills]", "Welrezo's Software Cancelled Bills Details",
                      "BillNo" & vbTab & "Name" & vbTab & "ReceiptNo" & vbTab & "BillDate" & vbTab & "Amount",
                      "2" & vbTab & "Ravi Kumar" & vbTab & vbTab & "15-May-2024" & vbTab & "8000", ""},
                     File.ReadAllLines(shown).Take(11).ToArray())
    End Sub

    <Fact>
    Public Sub ExportToTds_ReportsTheFilesThatCouldNotBeExported()
        Dim userData As String = Path.Combine(InstallFolder.Prepare(), "UserData")
        ' As frmmain's load asks the licence library: this copy is not registered, so it runs as
        ' the demo copy, whose checks the file steps pass.
        Dim forms = TelvaNix.My.MyProject.Forms
        ' The main window has loaded, as at the start (the export shows it only to add a grid).
        TelvaNix.filemodule.IsFrmMainLoad = 1
        Assert.False(TelvaNix.modFunction.is_registered(forms.frmmain, True))
        For Each old As String In Directory.GetFiles(userData, "ErrorReport_*.xls")
            File.Delete(old)
        Next
        Dim folder As String = InstallFolder.NewFolder("tds")
        File.WriteAllText(Path.Combine(folder, "Bad client.TAX"), "not a tax file")
        ' The files the Export to TDS dialog found, as it hands them on (path, status).
        Dim files As New AxwingridCAERPV1.Axwingrid
        files.Rows = 1
        files.Cols = 2
        files.set_TextMatrix(0, 0, Path.Combine(folder, "Bad client.TAX"))

        TelvaNix.My.MyProject.Forms.frmmain.PrepareXMLFiles(files)

        Dim report() As String = Directory.GetFiles(userData, "ErrorReport_*.xls")
        Assert.Single(report)
        Assert.Equal({"[Sheet1]", "Data from the following files could not be exported.",
                      "File Name" & vbTab & "File path" & vbTab & "Failure Reasons ",
                      "Bad client.TAX" & vbTab & folder & vbTab & "Not a valid Welrezo income-tax file!", ""},
                     File.ReadAllLines(report(0)).Take(5).ToArray())
    End Sub

    <Fact>
    Public Sub MisSummaryReport_WithoutTheAdvanceTaxOption_KeepsAStoredNetTaxOfZero()
        InstallFolder.Prepare()
        OpenMis({"alter table Formula add column Name text, Net_Tax text",
                 "insert into Formula values ('Frame', '1', '2')",
                 "insert into Formula values ('InterfaceName', 'Name', 'Net Tax')",
                 "insert into Formula values ('Default_Select', '1', '1')",
                 "insert into Formula values ('ZeroReplace', '', '')",
                 "insert into Formula values ('ViewMisXlOrder', '1', '2')",
                 "insert into Formula values ('XLColumnwidth', '20', '10')"},
                {"create table MIS45 (Name text, Net_Tax text, Status text, asstyear text)",
                 "insert into MIS45 values ('Asha Rao', '0', 'Individual', '2024-2025')"})
        ShownFile("Book1")

        Dim mis As New TelvaNix.frmMIS
        mis.form_load_manual()
        mis.cmdexporttoexcel_Click_event()
        InstallFolder.Unload(mis)
        InstallFolder.Unload(TelvaNix.My.MyProject.Forms.frmmisadop)

        ' The export reads the table; the zero it holds stays as it was.
        Dim rs As New ADODB.Recordset
        rs.Open("select Net_Tax from MIS45", TelvaNix.filemodule.conmis)
        Assert.Equal("0", CStr(rs.Fields("Net_Tax").Value))
        rs.Close()
    End Sub

    <Fact>
    Public Sub MisSummaryReport_ForAWardWithTheAdvanceTaxOption_ListsThatWardOnly()
        InstallFolder.Prepare()
        OpenMis({"alter table Formula add column Name text, Net_Tax text, TDS text, Ward text",
                 "insert into Formula values ('Frame', '1', '2', '2', '1')",
                 "insert into Formula values ('InterfaceName', 'Name', 'Net Tax', 'TDS', 'Ward')",
                 "insert into Formula values ('Default_Select', '1', '1', '1', '1')",
                 "insert into Formula values ('ZeroReplace', '', '', '', '')",
                 "insert into Formula values ('ViewMisXlOrder', '1', '3', '4', '2')",
                 "insert into Formula values ('XLColumnwidth', '20', '10', '10', '10')"},
                {"create table MIS45 (Name text, Net_Tax text, TDS text, Ward text, Status text, asstyear text)",
                 "insert into MIS45 values ('Asha Rao', '12000', '0', 'W1', 'Individual', '2024-2025')",
                 "insert into MIS45 values ('Ravi Kumar', '12000', '0', 'W2', 'Individual', '2024-2025')"})
        Dim shown As String = ShownFile("Book1")

        Dim mis As New TelvaNix.frmMIS
        mis.form_load_manual()
        ' As the user picks ward W1 and the advance-tax option in the window of options.
        TelvaNix.My.MyProject.Forms.frmmisadop.cmbward.Text = "W1"
        TelvaNix.My.MyProject.Forms.frmmisadop.optadtax.Checked = True
        mis.cmdexporttoexcel_Click_event()
        InstallFolder.Unload(mis)
        InstallFolder.Unload(TelvaNix.My.MyProject.Forms.frmmisadop)

        Dim lines() As String = File.ReadAllLines(shown)
        Assert.Equal("Asha Rao" & vbTab & "W1" & vbTab & "12000" & vbTab & "0", lines(3))
        Assert.Equal("", lines(4))
    End Sub

    <Fact>
    Public Sub Gstr4aB2BSheet_AnInvoiceDatedBeforeTheYearIsLeftOutWhenItIsTheOnlyRow()
        InstallFolder.Prepare()
        TelvaNix.filemodule.AssYear = "2021-2022"
        ' The main window has loaded, as at the start (the sheet's copy adds a grid to it).
        TelvaNix.filemodule.IsFrmMainLoad = 1
        Dim book As Object = CreateObject("Excel.Application").Workbooks.Add()
        book.Worksheets(1).Name = "4A (B2B)"
        ' The GSTR-4A grid: a header row and one invoice of March 2021, before the year began.
        Dim grid As New AxwingridCAERPV1.Axwingrid
        grid.Rows = 2
        grid.Cols = 12
        grid.set_TextMatrix(0, 0, "GSTIN")
        grid.set_TextMatrix(0, 3, "Invoice Date")
        grid.set_TextMatrix(1, 0, "27AAAAA0000A1Z5")
        grid.set_TextMatrix(1, 3, "15-03-2021")
        ' Day-first dates, as on the Indian machines the program is made for.
        Dim saved As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Try
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-IN")
            TelvaNix.modFunction4.find_and_replace_xl_sheetwise(grid, book, 1, False)
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = saved
        End Try

        Assert.Equal(1, grid.Rows)
    End Sub

End Class
