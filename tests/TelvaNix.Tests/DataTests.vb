Imports System.IO
Imports Xunit

''' <summary>The program's own database helpers on the install folder's databases.</summary>
Public Class DataTests

    <Fact>
    Public Sub OpenMdbConnection_RunsJetSqlOnTheDatabaseFile()
        Dim db As String = Path.Combine(InstallFolder.NewFolder("db"), "Clients.mdb")
        File.WriteAllBytes(db, New Byte() {})
        Dim con As New ADODB.Connection
        Assert.True(TelvaNix.ModFilter.OpenMdbConnection(con, db))

        con.Execute("create table Clients (Id counter, Name text(50), Amt currency)")
        con.Execute("insert into Clients (Name, Amt) values ('Ravi' & ' Kumar', 10)")
        Dim rs As New ADODB.Recordset
        rs.Open("select * from Clients", con, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
        rs.AddNew()
        rs.Fields("Name").Value = "Asha"
        rs.Fields("Amt").Value = 5
        rs.Update()
        rs.Close()
        con.Execute("update Clients set Amt = Amt * 4 where ucase(Name) = 'ASHA'")
        con.Execute("delete * from Clients where Name = 'ravi kumar'")

        rs.Open("select Name, Amt from Clients", con, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        Assert.False(rs.EOF)
        Assert.Equal("Asha", CStr(rs.Fields("Name").Value))
        Assert.Equal(20.0, CDbl(rs.Fields("Amt").Value))
        rs.MoveNext()
        Assert.True(rs.EOF)
        rs.Close()
        con.Close()
    End Sub

    <Fact>
    Public Sub OpenMdbConnection_MissingDatabaseIsReportedCorrupted()
        Dim con As New ADODB.Connection
        Dim corrupted As Boolean
        Dim db As String = Path.Combine(InstallFolder.NewFolder("db"), "Missing.mdb")
        Assert.False(TelvaNix.ModFilter.OpenMdbConnection(con, db, False, False, corrupted))
        Assert.True(corrupted)
    End Sub

    <Fact>
    Public Sub OpenCon_ReadonlyMdb_ReadsTheBatchTheStartChecks()
        Dim con As New ADODB.Connection
        Dim db As String = InstallFolder.Prepare() & "\miscdb\others.mdb"
        Assert.True(TelvaNix.ModFilter.OpenCon_ReadonlyMdb(con, db, True, False))
        Dim rs As New ADODB.Recordset
        rs.Open("select batchno from VersionDetails", con, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        Assert.Equal("1450", CStr(rs.Fields("batchno").Value))
        rs.Close()
        con.Close()
    End Sub

    <Fact>
    Public Sub CheckTableExist_TellsTablesOfTheDatabase()
        Dim con As New ADODB.Connection
        Assert.True(TelvaNix.ModFilter.OpenMdbConnection(con, InstallFolder.Prepare() & "\miscdb\OthersMain.mdb"))
        Assert.True(TelvaNix.modTB.CheckTableExist(con, "Msg"))
        Assert.False(TelvaNix.modTB.CheckTableExist(con, "NoSuchTable"))
        con.Close()
    End Sub

    ' A new empty database of that name in a folder of its own, connected.
    Friend Shared Function NewDatabase(ByVal name As String) As ADODB.Connection
        Dim db As String = Path.Combine(InstallFolder.NewFolder("db"), name)
        File.WriteAllBytes(db, New Byte() {})
        Dim con As New ADODB.Connection
        Assert.True(TelvaNix.ModFilter.OpenMdbConnection(con, db))
        Return con
    End Function

    <Fact>
    Public Sub BillInfoOpenedByOtherUser_TakesOverALockLeftFromAnEarlierDay()
        InstallFolder.Prepare()
        Dim keep As String = TelvaNix.filemodule.data_folder_path
        TelvaNix.filemodule.data_folder_path = InstallFolder.NewFolder("data")
        Directory.CreateDirectory(Path.Combine(TelvaNix.filemodule.data_folder_path, "OtherData"))
        ' A lock another PC left yesterday, e.g. after a crash, as the program writes it: kind,
        ' PC, time, folder.
        Dim lock() As String = {"Billinfo", "OTHERPC", Format(Now.AddDays(-1), "dd-MMM-yyyy hh.mm.ss tt"), "C:\App", "", "", "", "", "", ""}
        Dim f As Integer = FreeFile()
        FileOpen(f, Path.Combine(TelvaNix.filemodule.data_folder_path, "OtherData", "ConBillInfo.txt"), OpenMode.Binary)
        FilePut(f, lock)
        FileClose(f)
        Dim main As TelvaNix.frmmain = TelvaNix.My.MyProject.Forms.frmmain

        ' Stale, so free: this opener's lock is written in its place, and the next opener is told.
        Assert.False(main.BillInfoOpenedByOtherUser(False, "", False, True))
        Assert.True(main.BillInfoOpenedByOtherUser(True, "", False, True))
        TelvaNix.filemodule.data_folder_path = keep
    End Sub

    <Fact>
    Public Sub UpdateEachMisExtraTable_OnYes_DeletesEveryRowOfThePanUnderAnotherKey()
        Dim con As ADODB.Connection = NewDatabase("CommonMIS.mdb")
        con.Execute("create table MISAddlData2425 (AssesseeKey text(20), PAN text(10), NAME text(50), Date_Time text(30))")
        con.Execute("insert into MISAddlData2425 values ('K1', 'AAAPA1111A', 'Asha', '')")
        con.Execute("insert into MISAddlData2425 values ('K2', 'AAAPA1111A', 'Asha', '')")
        con.Execute("insert into MISAddlData2425 values ('K3', 'AAAPA1111A', 'Asha', '')")
        Dim saved As ADODB.Connection = TelvaNix.filemodule.ConCommonMIS
        TelvaNix.filemodule.ConCommonMIS = con
        Try
            ' MsgAction 1: the user has already chosen to delete the conflicting rows.
            TelvaNix.modFunction4.Update_Each_MISExtraTables("[MISAddlData2425]", "Asha", "AAAPA1111A", "K1", True, 1)
        Finally
            TelvaNix.filemodule.ConCommonMIS = saved
        End Try
        Dim rs As New ADODB.Recordset
        rs.Open("select AssesseeKey from MISAddlData2425", con, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        Assert.Equal("K1", CStr(rs.Fields("AssesseeKey").Value))
        rs.MoveNext()
        Assert.True(rs.EOF)
        rs.Close()
        con.Close()
    End Sub

    <Fact>
    Public Sub get_set_MIS_Data_AnOldYearWithoutItsTableGoesBackToTheCommonMis()
        Dim old As ADODB.Connection = NewDatabase("MIS.mdb"), common As New ADODB.Connection
        Dim saved As Object() = {TelvaNix.filemodule.ConCommonMIS, TelvaNix.filemodule.ConOldMIS, TelvaNix.filemodule.conmis, TelvaNix.filemodule.AssYear}
        TelvaNix.filemodule.ConCommonMIS = common
        TelvaNix.filemodule.ConOldMIS = old
        TelvaNix.filemodule.conmis = common
        TelvaNix.filemodule.AssYear = "2024-2025"
        Try
            ' The DOB of an ITR-V of 2010-2011, whose table MIS01 the old MIS does not have.
            Assert.Equal("", TelvaNix.ModXML.get_set_MIS_Data("AAAPA1111A", "2010-2011", False))
            Assert.Same(common, TelvaNix.filemodule.conmis)
        Finally
            TelvaNix.filemodule.ConCommonMIS = CType(saved(0), ADODB.Connection)
            TelvaNix.filemodule.ConOldMIS = CType(saved(1), ADODB.Connection)
            TelvaNix.filemodule.conmis = CType(saved(2), ADODB.Connection)
            TelvaNix.filemodule.AssYear = CStr(saved(3))
            old.Close()
        End Try
    End Sub

    <Fact>
    Public Sub AddRowsfrmTbltoGrid_AMisRowWithoutPanLeavesTheOtherRowsListed()
        Dim con As ADODB.Connection = NewDatabase("CommonMIS.mdb")
        con.Execute("create table MIS45 (Pan text(12), Filepath1 text(100))")
        con.Execute("insert into MIS45 values (null, 'D:\Data\blank.itx')")
        con.Execute("insert into MIS45 values ('AAAPA 1111 A', 'D:\Data\asha.itx')")
        con.Execute("insert into MIS45 values ('BBBPB 2222 B', 'D:\Data\ravi.itx')")
        ' The MIS recreate lists the rows already in the register before it re-imports files.
        Dim grid As New TelvaNix.winhidegrid
        grid.Rows = 0
        grid.Cols = 3
        TelvaNix.modFunction2.AddRowsfrmTbltoGrid("MIS45", grid, con, False)
        con.Close()
        Assert.Equal(2, grid.Rows)
        Assert.Equal("AAAPA 1111 A", grid.TextMatrix(0, 0))
        Assert.Equal("D:\Data\ravi.itx", grid.TextMatrix(1, 1))
    End Sub

    <Fact>
    Public Sub splitValuesAndInsertToEfilingTable_ANewAckTwiceInOneRunKeepsOneRowWithBothStatuses()
        Dim con As ADODB.Connection = NewDatabase("CommonMIS.mdb")
        con.Execute("create table Efiling2425 (AckNo text(20), Status text(255))")
        con.Execute("insert into Efiling2425 values ('999999999999999', 'Processed')")
        Dim rs As New ADODB.Recordset
        rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        rs.Open("select * from Efiling2425", con, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
        ' The processing status grid: header row, one row per acknowledgement number.
        Dim status As New AxwingridCAERPV1.Axwingrid
        status.Rows = 1
        status.Cols = 2
        status.set_TextMatrix(0, 0, "AckNo")
        status.set_TextMatrix(0, 1, "Status")
        Dim seen As String = ""
        ' The portal lists the same return twice: uploaded, then processed.
        TelvaNix.modFunction3.splitValuesAndInsertToEfilingTable("|AckNo|Status", "|123456789012345|Uploaded", rs, "123456789012345", seen, "Efiling2425", status)
        TelvaNix.modFunction3.splitValuesAndInsertToEfilingTable("|AckNo|Status", "|123456789012345|Processed", rs, "123456789012345", seen, "Efiling2425", status)
        rs.Close()
        con.Close()
        Assert.Equal(2, status.Rows)
        Assert.Equal("Uploaded," & vbLf & "Processed", status.get_TextMatrix(1, 1))
    End Sub

    <Fact>
    Public Sub processDataAndUpdateToDb_WithoutAStatusGrid_StillTidiesThePortalsRows()
        Dim con As ADODB.Connection = NewDatabase("CommonMIS.mdb")
        con.Execute("create table Efiling2425 (PAN text(15), AckNo text(20), Status text(255))")
        ' The settings row: the portal's Status goes to the table's Status without its FONT tags.
        Dim settings As New AxwingridCAERPV1.Axwingrid, page As New AxwingridCAERPV1.Axwingrid
        settings.Rows = 2
        settings.Cols = 6
        Dim names() As String = {"", "fromCol", "toCol", "argument", "removeAttribute", "ACKcol"}
        Dim values() As String = {"", "Status", "Status", "", "#FONT$Status|", "Ack. No."}
        For c As Integer = 1 To 5
            settings.set_TextMatrix(0, c, names(c))
            settings.set_TextMatrix(1, c, values(c))
        Next
        ' The page as read: its header row and one return filed earlier.
        page.Rows = 2
        page.Cols = 4
        names = {"", "Ack. No.", "Status", "Filing Date"}
        values = {"", "123456789012345", "<font color=green>Processed</font>", "01-Apr-2024"}
        For c As Integer = 1 To 3
            page.set_TextMatrix(0, c, names(c))
            page.set_TextMatrix(1, c, values(c))
        Next
        Dim saved As ADODB.Connection = TelvaNix.filemodule.ConCommonMIS
        TelvaNix.filemodule.ConCommonMIS = con
        Try
            TelvaNix.modFunction3.processDataAndUpdateToDb(settings, page, "Efiling2425", "", "AAAPA1111A", "", "Asha", "AAAPA1111A")
        Finally
            TelvaNix.filemodule.ConCommonMIS = saved
        End Try
        con.Close()
        Assert.Equal("Processed", page.get_TextMatrix(1, 2))
    End Sub

    <Fact>
    Public Sub VC_update_Digitalsign_efiling_LeavesAnAckNoWithNeitherFlagAsItWas()
        Dim con As ADODB.Connection = NewDatabase("CommonMIS.mdb")
        con.Execute("create table Efiling1516 (AckNo text(15), PAN text(10), DigitalSignature text(5), Date_time text(30))")
        con.Execute("insert into Efiling1516 values ('111111111111111', 'AAAPA1111A', '', '')")
        con.Execute("insert into Efiling1516 values ('111111115000000', 'BBBPB2222B', 'No', '')")
        Dim saved As ADODB.Connection = TelvaNix.filemodule.ConCommonMIS
        Dim savedType As Byte = TelvaNix.modFunction2.DatabaseType
        TelvaNix.filemodule.ConCommonMIS = con
        TelvaNix.modFunction2.DatabaseType = 1
        Try
            TelvaNix.modFunction4.VC_update_Digitalsign_efiling()
        Finally
            TelvaNix.filemodule.ConCommonMIS = saved
            TelvaNix.modFunction2.DatabaseType = savedType
        End Try
        Dim rs As New ADODB.Recordset
        rs.Open("select DigitalSignature from Efiling1516 where PAN = 'BBBPB2222B'", con, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        Assert.Equal("No", CStr(rs.Fields("DigitalSignature").Value))
        rs.Close()
        con.Close()
    End Sub

    <Fact>
    Public Sub mass_Efiling_Check_chrome_WritesEachPendingPansBirthDateWhateverTheOrderOfTheMisRows()
        Dim con As ADODB.Connection = NewDatabase("CommonMIS.mdb")
        con.Execute("create table efiling2425 (PAN text(10), name text(50), efilingStatus_checked text(5))")
        con.Execute("create table static_MIS (username text(10), password_enc text(20))")
        con.Execute("create table MIS45 (PAN text(10), DOB__DOI__DOF text(10))")
        For Each pan As String In New String() {"AAAPA1111A", "BBBPB2222B", "CCCPC3333C"}
            con.Execute("insert into efiling2425 values ('" & pan & "', 'Asha', null)")
            con.Execute("insert into static_MIS values ('" & pan & "', 'x" & pan & "')")
        Next
        ' The MIS rows in another order than the pending PANs, one of them with no birth date.
        con.Execute("insert into MIS45 values ('CCCPC3333C', '03/03/1983')")
        con.Execute("insert into MIS45 values ('BBBPB2222B', null)")
        con.Execute("insert into MIS45 values ('AAAPA1111A', '01/01/1981')")
        Dim saved As Object() = {TelvaNix.filemodule.ConCommonMIS, TelvaNix.filemodule.ConStaticMIS, TelvaNix.filemodule.Miscdb_Folder_Path}
        TelvaNix.filemodule.ConCommonMIS = con
        TelvaNix.filemodule.ConStaticMIS = con
        TelvaNix.filemodule.Miscdb_Folder_Path = InstallFolder.NewFolder("user")
        Dim work As String = TelvaNix.filemodule.Miscdb_Folder_Path & "\MASSSSTATUSFILE.txt"
        Try
            ' The resume of 2024-2025, which asks nothing before it lists the pending PANs.
            TelvaNix.modFunction4.mass_Efiling_Check_chrome(False, True, "2024-2025", True)
        Finally
            TelvaNix.filemodule.ConCommonMIS = CType(saved(0), ADODB.Connection)
            TelvaNix.filemodule.ConStaticMIS = CType(saved(1), ADODB.Connection)
            TelvaNix.filemodule.Miscdb_Folder_Path = CStr(saved(2))
            con.Close()
        End Try
        ' The work file the automation is given: PAN in column 0, birth date in column 4.
        Dim grid As New TelvaNix.winhidegrid
        Assert.True(TelvaNix.modTB.FileReadWrite(work, True, 25, "", "RA", Nothing, "", grid))
        Dim dates As New List(Of String)
        For r As Integer = 0 To grid.Rows - 1
            dates.Add(grid.get_TextMatrix(r, 0) & "=" & grid.get_TextMatrix(r, 4))
        Next
        dates.Sort()
        Assert.Equal("AAAPA1111A=01/01/1981|BBBPB2222B=|CCCPC3333C=03/03/1983", String.Join("|", dates))
    End Sub
End Class

''' <summary>Changing the assessment year opens that year's databases (the start and Tools → Change AY).</summary>
Public Class AssessmentYearTests

    <Fact>
    Public Sub asstyeardbchange_OpensTheDatabasesOfTheYear()
        InstallFolder.Prepare()
        TelvaNix.filemodule.data_folder_path = InstallFolder.NewFolder("data")
        TelvaNix.filemodule.AssYear = "2023-2024"
        TelvaNix.modFunction.asstyeardbchange()

        Dim rs As New ADODB.Recordset
        rs.Open("select batchno from VersionDetails", TelvaNix.filemodule.con, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        Assert.Equal("1449", CStr(rs.Fields("batchno").Value))
        rs.Close()
        rs.Open("select batchno from VersionDetails", TelvaNix.filemodule.ConOtherAY, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        Assert.Equal("1449", CStr(rs.Fields("batchno").Value))
        rs.Close()
    End Sub
End Class

''' <summary>The PIN-code list: a PIN's table in miscdb\Pincodes.mdb.</summary>
Public Class PincodeTests

    <Fact>
    Public Sub Get_PincodeTbl_NamesTheTableOfThePinsRange()
        Dim con As New ADODB.Connection
        Assert.True(TelvaNix.ModFilter.OpenCon_ReadonlyMdb(con, InstallFolder.Prepare() & "\miscdb\Pincodes.mdb", True, False))
        Assert.Equal("51-56", TelvaNix.modFunction3.Get_PincodeTbl("560 001", True))
        Assert.Equal("22", TelvaNix.modFunction3.Get_PincodeTbl("220001", True))
        Assert.True(TelvaNix.modTB.CheckTableExist(con, TelvaNix.modFunction3.Get_PincodeTbl("560001", True)))
        ' Too short, or outside every range: no table.
        Assert.Equal("", TelvaNix.modFunction3.Get_PincodeTbl("5600", True))
        Assert.Equal("", TelvaNix.modFunction3.Get_PincodeTbl("990001", True))
        con.Close()
    End Sub
End Class
