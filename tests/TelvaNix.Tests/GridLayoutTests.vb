Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Jobs whose grids need the rows and columns their form designed for them (the grid state the
''' designers hand in from the form's .resx).
''' </summary>
Public Class GridLayoutTests

    ' What the user or the window manager does to a control: a click, a key, an activation.
    Private Shared Sub Raise(ByVal target As Control, ByVal method As String, ByVal args As EventArgs)
        target.GetType().GetMethod(method, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(target, New Object() {args})
    End Sub

    ' The user's list database (the install's UserList.mdb) in the user-data folder and in the data
    ' folder's OtherData, opened as the start opens it. Its city, PIN and ward tables are made
    ' with the program's own statement.
    Private Shared Function OpenUserLists() As String()
        Dim install As String = InstallFolder.Prepare()
        TelvaNix.filemodule.Miscdb_Folder_Path = InstallFolder.NewFolder("user")
        TelvaNix.filemodule.data_folder_path = InstallFolder.NewFolder("data")
        Directory.CreateDirectory(Path.Combine(TelvaNix.filemodule.data_folder_path, "Otherdata"))
        Dim dbs As String() = {Path.Combine(TelvaNix.filemodule.Miscdb_Folder_Path, "UserList.mdb"), Path.Combine(TelvaNix.filemodule.data_folder_path, "Otherdata", "UserList.mdb")}
        For Each db As String In dbs
            File.Copy(Path.Combine(install, "miscdb", "UserList.mdb"), db)
            Dim con As New ADODB.Connection
            Assert.True(TelvaNix.ModFilter.OpenMdbConnection(con, db))
            For Each table As String In {"citylist", "pinlist", "wardlist"}
                con.Execute("CREATE TABLE " & table & "(list text(60));")
            Next
            con.Close()
        Next
        TelvaNix.filemodule.condue = New ADODB.Connection
        Assert.True(TelvaNix.ModFilter.OpenDBConnection_Common(TelvaNix.filemodule.condue, dbs(0), False, True, -1, False, 0, False, False, "test"))
        Return dbs
    End Function

    Private Shared Function ListOf(ByVal db As String, ByVal sql As String) As String
        Dim con As New ADODB.Connection, rs As New ADODB.Recordset, found As String = ""
        Assert.True(TelvaNix.ModFilter.OpenMdbConnection(con, db))
        rs.Open(sql, con, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        Do While Not rs.EOF
            found = found & CStr(rs.Fields(0).Value) & ";"
            rs.MoveNext()
        Loop
        rs.Close()
        con.Close()
        Return found
    End Function

    <Fact>
    Public Sub PinList_ListsThePinsTypedIntoIt()
        Dim dbs As String() = OpenUserLists()
        TelvaNix.filemodule.ay_First_part = 2024
        Dim frm As TelvaNix.frmpinlist = TelvaNix.My.MyProject.Forms.frmpinlist
        Try
            frm.Show()
            Application.DoEvents()
            Dim grid As AxwingridCAERPV1.Axwingrid = frm.MSFlexGrid1
            Assert.Equal("Pin Code", grid.get_TextMatrix(0, 2))
            ' A click on the PIN cell of the blank last row opens the box; Enter saves what is
            ' typed there and lists it again.
            For Each pin As String In {"400001", "110001"}
                grid.Row = grid.Rows - 1
                grid.Col = 2
                Raise(grid, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, grid.CellLeft \ 15 + 2, grid.CellTop \ 15 + 2, 0))
                frm.txtmove.Text = pin
                Raise(frm.txtmove, "OnKeyPress", New KeyPressEventArgs(ChrW(13)))
            Next
            Assert.Equal("110 001", grid.get_TextMatrix(1, 2))
            Assert.Equal("400 001", grid.get_TextMatrix(2, 2))
            Assert.Equal(4, grid.Rows)
            For Each db As String In dbs
                Assert.Equal("110 001;400 001;", ListOf(db, "select list from pinlist order by list"))
            Next
        Finally
            frm.Close()
            ' condue closed, as the start, which opens it itself, finds it.
            TelvaNix.filemodule.condue.Close()
        End Try
    End Sub

    <Fact>
    Public Sub DifferentCompany_ListsEveryCompanyTallyHasOpen()
        InstallFolder.Prepare()
        ' A Tally program folder whose Tally.ini names the port Tally answers on: a listener on this
        ' machine that lists two companies.
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Dim tally As String = InstallFolder.NewFolder("tally")
        File.WriteAllText(Path.Combine(tally, "Tally.ini"), "Port=" & port & vbCrLf)
        Dim listener As New HttpListener
        listener.Prefixes.Add("http://localhost:" & port & "/")
        listener.Start()
        Dim request As String = Nothing
        Dim service = Threading.Tasks.Task.Run(
            Sub()
                Dim ctx As HttpListenerContext = listener.GetContext()
                request = New StreamReader(ctx.Request.InputStream).ReadToEnd()
                Dim reply As Byte() = Text.Encoding.UTF8.GetBytes(
                    "<ENVELOPE><BODY><DATA><COLLECTION><COMPANY><COMPANYNAME>Sharma Traders</COMPANYNAME></COMPANY>" &
                    "<COMPANY><COMPANYNAME>Mehta Textiles Pvt Ltd</COMPANYNAME></COMPANY></COLLECTION></DATA></BODY></ENVELOPE>")
                ctx.Response.OutputStream.Write(reply, 0, reply.Length)
                ctx.Response.Close()
            End Sub)
        Dim tb As TelvaNix.frmTB = TrialBalanceWindow()
        Try
            tb.txtTlyPath.Text = tally
            ' File → Tally → Different company.
            tb.mnuTallyImportArray_Click(tb._mnuTallyImportArray_1, EventArgs.Empty)
            Assert.True(service.Wait(10000))
            Assert.Contains("List of Companies", request)
            Dim grid As AxwingridCAERPV1.Axwingrid = tb.msfgCompany
            Assert.Equal(3, grid.Rows)
            Assert.Equal("Sharma Traders", grid.get_TextMatrix(1, 0))
            Assert.Equal("Mehta Textiles Pvt Ltd", grid.get_TextMatrix(2, 0))
            Assert.Equal(tally & "\tally.exe", grid.get_TextMatrix(2, 2))
            Assert.Equal(CStr(port), grid.get_TextMatrix(2, 3))
        Finally
            listener.Close()
            tb.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ClosingTheProgram_WritesTheBackupList()
        InstallFolder.Prepare()
        TelvaNix.filemodule.data_folder_path = InstallFolder.NewFolder("data")
        Dim bkup As String = InstallFolder.NewFolder("backup")
        Dim dat As String = Path.Combine(InstallFolder.NewFolder("user"), "backup.dat")
        Dim grid As AxwingridCAERPV1.Axwingrid = TelvaNix.My.MyProject.Forms.MDIItax.msfg_bkup
        ' As the start leaves it (its heading row), with a file that an earlier backup.dat listed.
        grid.Rows = 0
        grid.AddItem("")
        grid.AddItem("")
        grid.set_TextMatrix(1, 0, TelvaNix.filemodule.data_folder_path & "\Ravi Kumar_24-25.wtx")
        grid.set_TextMatrix(1, 1, "01-Jan-2025")

        TelvaNix.My.MyProject.Forms.MDIItax.bkup_grid_to_bkup_file(bkup, dat)

        Dim rec As New TelvaNix.filemodule.backup_file_info, found As String = ""
        Dim fnum As Integer = FreeFile()
        FileOpen(fnum, dat, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared, Len(rec))
        Do While Not EOF(fnum)
            FileGet(fnum, rec)
            found = found & rec.bkup_filepath & "|" & rec.bkup_file_modidate & ";"
        Loop
        FileClose(fnum)
        Assert.Equal(bkup & "|" & TelvaNix.filemodule.data_folder_path & ";" & TelvaNix.filemodule.data_folder_path & "\Ravi Kumar_24-25.wtx|01-Jan-2025;", found)
    End Sub

    ' The trial balance window as a variable reference, without its load (which needs a
    ' file's return forms).
    Private Shared Function TrialBalanceWindow() As TelvaNix.frmTB
        TelvaNix.modFunction3.Avoidformloadforvarref = 1
        Dim tb As TelvaNix.frmTB = TelvaNix.My.MyProject.Forms.frmTB
        TelvaNix.modFunction3.Avoidformloadforvarref = 0
        Return tb
    End Function

    <Fact>
    Public Sub TrialBalance_BlankLedgerOnTheLastRowIsRemoved()
        InstallFolder.Prepare()
        Dim tb As TelvaNix.frmTB = TrialBalanceWindow()
        Try
            ' A group with one ledger that has a balance and, on the last row, one that has none.
            Dim g As AxwingridCAERPV1.Axwingrid = tb.MSFgTrialBalAdj
            g.Rows = 11
            g.Cols = 22
            g.set_TextMatrix(8, 4, "Capital Account") : g.set_TextMatrix(8, 11, "1") : g.set_TextMatrix(8, 18, "H")
            g.set_TextMatrix(9, 4, "Ravi Kumar") : g.set_TextMatrix(9, 11, "1.1") : g.set_TextMatrix(9, 9, "250000")
            g.set_TextMatrix(10, 4, "Suresh Shah") : g.set_TextMatrix(10, 11, "1.2")
            GetType(TelvaNix.frmTB).GetMethod("RemoveBlankGroupsAndLedgers", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(tb, New Object() {g})
            Assert.Equal(10, g.Rows)
            Assert.Equal("Ravi Kumar", g.get_TextMatrix(9, 4))
        Finally
            tb.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ClosingEntries_MissingLedgerOfTheSecondEntryIsFound()
        InstallFolder.Prepare()
        Dim tb As TelvaNix.frmTB = TrialBalanceWindow()
        Try
            Dim g As AxwingridCAERPV1.Axwingrid = tb.MSFgTrialBal
            g.Rows = 10
            g.Cols = 22
            g.set_TextMatrix(8, 4, "Cash") : g.set_TextMatrix(8, 18, "N")
            g.set_TextMatrix(9, 4, "Rent") : g.set_TextMatrix(9, 18, "N")
            ' Two entries one below the other: Rent to Cash, then Salary (not in the trial balance)
            ' to Cash. Column 2 starts an entry, column 1 holds its number, 9 "E", 4 and 6 the ledgers.
            Dim ce As AxwingridCAERPV1.Axwingrid = tb.MsfgClosingEntry
            ce.Rows = 10
            ce.Cols = 13
            For Each r As Integer In {8, 9}
                ce.set_TextMatrix(r, 1, CStr(r - 7)) : ce.set_TextMatrix(r, 2, CStr(r - 7)) : ce.set_TextMatrix(r, 9, "E")
                ce.set_TextMatrix(r, 4, If(r = 8, "Rent", "Salary")) : ce.set_TextMatrix(r, 6, "Cash")
            Next
            Assert.False(CBool(GetType(TelvaNix.frmTB).GetMethod("CheckIfAdjEntryLedgersExists", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(tb, New Object() {g})))
        Finally
            tb.Close()
        End Try
    End Sub

    <Fact>
    Public Sub TrialBalanceTotal_LeavesTheHeaderRowsAloneWhenNoDifferenceRowIsThere()
        InstallFolder.Prepare()
        Dim tb As TelvaNix.frmTB = TrialBalanceWindow()
        Try
            ' Eight heading rows, a debit of 1000 (code 5.1), a credit of 900 (6.1) and the TOTAL
            ' row (8); no "Difference in trial balance" row below it.
            Dim g As AxwingridCAERPV1.Axwingrid = tb.MSFgTrialBal
            g.Rows = 11
            g.Cols = 28
            g.set_TextMatrix(8, 11, "5.1")
            g.set_TextMatrix(8, 8, "1000")
            g.set_TextMatrix(9, 11, "6.1")
            g.set_TextMatrix(9, 9, "900")
            g.set_TextMatrix(10, 11, "8")

            GetType(TelvaNix.frmTB).GetMethod("trailbal_total", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(tb, New Object() {g, False})

            Assert.Equal({"", "", ""}, {g.get_TextMatrix(0, 8), g.get_TextMatrix(0, 9), g.get_TextMatrix(0, 20)})
        Finally
            tb.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ClosingEntries_EntryRightAfterAnotherIsPosted()
        InstallFolder.Prepare()
        Dim tb As TelvaNix.frmTB = TrialBalanceWindow()
        Try
            Dim g As AxwingridCAERPV1.Axwingrid = tb.MSFgTrialBal
            g.Rows = 11
            g.Cols = 28
            For Each r As Integer In {8, 9, 10}
                g.set_TextMatrix(r, 4, {"Cash", "Rent", "Salary"}(r - 8)) : g.set_TextMatrix(r, 18, "N")
            Next
            g.set_TextMatrix(8, 9, "5000") : g.set_TextMatrix(9, 8, "2000") : g.set_TextMatrix(10, 8, "3000")
            ' Two balanced entries one below the other: Rent to Cash 100, then Salary to Cash 50.
            Dim ce As AxwingridCAERPV1.Axwingrid = tb.MsfgClosingEntry
            ce.Rows = 10
            ce.Cols = 13
            For Each r As Integer In {8, 9}
                ce.set_TextMatrix(r, 1, CStr(r - 7)) : ce.set_TextMatrix(r, 2, CStr(r - 7)) : ce.set_TextMatrix(r, 9, "E") : ce.set_TextMatrix(r, 10, CStr(r - 7))
                ce.set_TextMatrix(r, 4, If(r = 8, "Rent", "Salary")) : ce.set_TextMatrix(r, 6, "Cash")
                ce.set_TextMatrix(r, 5, If(r = 8, "100", "50")) : ce.set_TextMatrix(r, 7, If(r = 8, "100", "50"))
            Next
            Dim args As Object() = {g, ""}
            Assert.False(CBool(GetType(TelvaNix.frmTB).GetMethod("AdjEntriesToBS", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(tb, args)))
            Assert.Equal(3050.0, Val(Replace(g.get_TextMatrix(10, 8), ",", "")))
        Finally
            tb.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ProfitAndLoss_ValueOfInLowerCaseIsReplaced()
        InstallFolder.Prepare()
        Dim tb As TelvaNix.frmTB = TrialBalanceWindow()
        Try
            ' A P&L row "Sales" of 250 (description column 3, value column 4), read by a formula
            ' that writes its value-of call in lower case.
            Dim g As AxwingridCAERPV1.Axwingrid = tb.MsfgPL
            g.Rows = 10
            g.Cols = 6
            g.set_TextMatrix(8, 3, "Sales") : g.set_TextMatrix(8, 4, "250")
            Dim args As Object() = {"10+[valof(Sales)]", 3, 4, g, 8, 9}
            GetType(TelvaNix.frmTB).GetMethod("ReplaceValOfFunction", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(tb, args)
            Assert.Equal("10+250", args(0))
        Finally
            tb.Close()
        End Try
    End Sub

    <Fact>
    Public Sub BalanceSheet_ClearedScheduleNumberLeavesAnotherSchedule()
        InstallFolder.Prepare()
        Dim tb As TelvaNix.frmTB = TrialBalanceWindow()
        Dim bf As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic
        Try
            GetType(TelvaNix.frmTB).GetMethod("SetColNumbersForBSPLGeneration", bf).Invoke(tb, Nothing)
            Dim c As Func(Of String, Integer) = Function(f) CInt(GetType(TelvaNix.frmTB).GetField(f, bf).GetValue(tb))
            Dim orgCol As Integer = c("BSOrgSchCol1"), schCol As Integer = c("BSSchCol1")
            ' Sheet row 2 (origin 7, schedule B9) has no schedule row; schedule B1 (origin 3) has.
            Dim g As AxwingridCAERPV1.Axwingrid = tb.MsfgBS
            g.Rows = 3 : g.Cols = 20
            g.set_TextMatrix(2, orgCol, "7") : g.set_TextMatrix(2, schCol, "B9")
            Dim s As AxwingridCAERPV1.Axwingrid = tb.MsfgSch
            s.Rows = 3 : s.Cols = 8
            s.set_TextMatrix(2, c("SchNumCol"), "B1") : s.set_TextMatrix(2, c("SchOrgNumCol"), "#SCHORGNUM$3|")
            s.set_TextMatrix(2, c("SchTypeCol"), "B/S")
            GetType(TelvaNix.frmTB).GetField("CurRowBs", bf).SetValue(tb, 2)
            GetType(TelvaNix.frmTB).GetField("CurColBs", bf).SetValue(tb, schCol)
            ' The user clears the number of sheet row 2.
            GetType(TelvaNix.frmTB).GetMethod("UpdateBSPLSch", bf).Invoke(tb, New Object() {g, "", "B/S", False, False})
            Assert.Equal("B1", s.get_TextMatrix(2, c("SchNumCol")))
        Finally
            tb.Close()
        End Try
    End Sub

    <Fact>
    Public Sub TrialBalanceCreditView_LeavesABlankSpacerRowAsItIs()
        InstallFolder.Prepare()
        Dim tb As TelvaNix.frmTB = TrialBalanceWindow()
        Try
            ' A group heading, a blank spacer row, a ledger with a credit and the TOTAL row.
            Dim g As AxwingridCAERPV1.Axwingrid = tb.MSFgTrialBal
            g.Rows = 12
            g.Cols = 22
            g.set_TextMatrix(8, 4, "Capital Account") : g.set_TextMatrix(8, 11, "1") : g.set_TextMatrix(8, 18, "H")
            g.set_TextMatrix(10, 4, "Ravi Kumar") : g.set_TextMatrix(10, 11, "1.1") : g.set_TextMatrix(10, 9, "250000")
            g.set_TextMatrix(11, 6, "TOTAL") : g.set_TextMatrix(11, 11, "8")
            ' View → Credit balances.
            GetType(TelvaNix.frmTB).GetMethod("mnuCr_Click", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(tb, Nothing)
            Assert.NotEqual(0, g.get_RowHeight(9))
        Finally
            tb.Close()
        End Try
    End Sub
End Class
