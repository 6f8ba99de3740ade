Imports System.IO
Imports System.Reflection
Imports Xunit

''' <summary>
''' The jobs reach the tables of the install folder's databases through the program's own code:
''' the user list (as Add to List writes it) and the due dates in UserList.mdb (made by the
''' start's one-time step), Form 16 part B's layout in others.mdb, and the assessee's row that
''' printing the computation writes to RptTemplate.mdb.
''' </summary>
Public Class ShippedTablesTests

    ''' <summary>A copy of an install database in a new folder of its own.</summary>
    Private Shared Function CopyOf(ByVal db As String, ByVal folder As String) As String
        File.Copy(Path.Combine(InstallFolder.Prepare(), "miscdb", db), Path.Combine(folder, db))
        Return Path.Combine(folder, db)
    End Function

    Private Shared Sub Execute(ByVal con As ADODB.Connection, ByVal sql As String, ParamArray values() As Object)
        Dim cmd As New ADODB.Command
        cmd.ActiveConnection = con
        cmd.CommandText = sql
        For Each v As Object In values
            cmd.Parameters.Append(cmd.CreateParameter("", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 255, v))
        Next
        cmd.Execute()
    End Sub

    ''' <summary>
    ''' The user folder with its UserList.mdb open as condue, as the start leaves it, after the
    ''' start's one-time step that makes the list and due-date tables in it.
    ''' </summary>
    Private Shared Function UserFolder(ByVal name As String) As String
        Dim folder As String = InstallFolder.NewFolder(name)
        TelvaNix.filemodule.Miscdb_Folder_Path = folder
        TelvaNix.filemodule.condue = New ADODB.Connection
        Assert.True(TelvaNix.ModFilter.OpenDBConnection_Common(TelvaNix.filemodule.condue, CopyOf("UserList.mdb", folder), False, False))
        TelvaNix.filemodule.ay_First_part = 2024
        TelvaNix.My.MyProject.Forms.frmmain.DoDataPathOTP_UserlistMdb(1)
        Return folder
    End Function

    <Fact>
    Public Sub UserList_ListsTheUsersOwnItemsOfEachTable()
        UserFolder("userlist")
        ' The user's own items as Add to List keeps them: in the main list, the sub-list and a
        ' form's list.
        Execute(TelvaNix.filemodule.condue, "insert into ulistitem ([index], fieldname, category) values (?, ?, ?)", "12", "Acme Traders", "EMPLOYER")
        Execute(TelvaNix.filemodule.condue, "insert into ulistitemsub ([index], fieldname, category) values (?, ?, ?)", "30", "Flat rent", "HP")
        Execute(TelvaNix.filemodule.condue, "insert into listitemsfrm (mainfieldname, [index], fieldname, category, status, Forms) values (?, ?, ?, ?, ?, ?)",
                "FORM3CD", "1", "Own item", "1", "-", ",3CD,")

        ' View → User List shows the list as a dialog; once it is shown, the window manager
        ' activates it, and the list is read and closed.
        Dim list As TelvaNix.frmUserlist = TelvaNix.My.MyProject.Forms.frmUserlist
        Dim rows As New List(Of String), hiddenWidth As Integer = -1
        AddHandler list.Shown,
            Sub()
                GetType(Windows.Forms.Form).GetMethod("OnActivated", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(list, New Object() {EventArgs.Empty})
                For r As Integer = 1 To list.msfglist.Rows - 1
                    rows.Add(list.msfglist.get_TextMatrix(r, 1) & "|" & list.msfglist.get_TextMatrix(r, 2) & "|" & list.msfglist.get_TextMatrix(r, 3) & "|" & list.msfglist.get_TextMatrix(r, 4))
                Next
                hiddenWidth = list.msfglist.get_ColWidth(4)
                list.Close()
            End Sub
        TelvaNix.My.MyProject.Forms.frmmain.mnusubviews_Click_event("USER_LIST")
        TelvaNix.filemodule.condue.Close()
        ' Each table's items, a blank row between the tables; the hidden columns keep each item's
        ' index, category and table.
        Assert.Equal({"Acme Traders|12|EMPLOYER|M", "|||", "Flat rent|30|HP|S", "|||", "Own item|1|1|E"}, rows.ToArray())
        Assert.Equal(0, hiddenWidth)
    End Sub

    ''' <summary>
    ''' F3, Add to List, on the main grid's employer's name cell (column 2) that the user filled:
    ''' the program's list row that the cell takes its items from (selectlistrecords hands the add
    ''' the group's list), its condition left empty, and a new data path, with its own copy of the
    ''' user list (which the add writes as well) when withOwnList. Answers what the add answers.
    ''' </summary>
    Private Shared Function AddEmployersName(ByVal folder As String, ByVal withOwnList As Boolean) As Boolean
        Dim savedCon As ADODB.Connection = TelvaNix.filemodule.con, savedData As String = TelvaNix.filemodule.data_folder_path
        Dim main As AxwingridCAERPV1.Axwingrid = TelvaNix.My.MyProject.Forms.frmmain.msfg1
        Try
            File.Copy(Path.Combine(InstallFolder.Prepare(), "dbmain", "main2425.mdb"), Path.Combine(folder, "main2425.mdb"))
            TelvaNix.filemodule.con = New ADODB.Connection
            Assert.True(TelvaNix.ModFilter.OpenMdbConnection(TelvaNix.filemodule.con, Path.Combine(folder, "main2425.mdb")))
            Execute(TelvaNix.filemodule.con, "insert into listitems ([index], fieldname, input, category) values (?, ?, ?, ?)", "1.*.01.00.00.00", "Government", "2", "EMPLOYER")
            TelvaNix.filemodule.data_folder_path = InstallFolder.NewFolder("addtolist-data")
            If withOwnList Then
                Directory.CreateDirectory(Path.Combine(TelvaNix.filemodule.data_folder_path, "OtherData"))
                File.Copy(Path.Combine(folder, "UserList.mdb"), Path.Combine(TelvaNix.filemodule.data_folder_path, "OtherData", "UserList.mdb"))
            End If
            TelvaNix.modFunction.selectlistrecords()

            ' The open file's main grid: the employer's head row, then the row whose name cell the
            ' user filled and pressed F3 on.
            main.Rows = 0
            main.Rows = 4
            main.Cols = 30
            main.set_TextMatrix(0, 0, "MAIN")
            main.set_TextMatrix(1, 8, "1.5.01.00.00.00")
            main.set_TextMatrix(1, 9, "*")
            main.set_TextMatrix(2, 2, "Sharma Exports")
            main.set_TextMatrix(2, 9, "0")
            main.set_TextMatrix(2, 14, "EMPLOYER")
            TelvaNix.filemodule.rowsel = 2
            main.Row = 2
            main.Col = 2
            Return TelvaNix.ModFilter.Add_items_to_List(main, TelvaNix.filemodule.rssalaryitems(1), 2, 2, Nothing)
        Finally
            TelvaNix.filemodule.con.Close()
            TelvaNix.filemodule.con = savedCon
            TelvaNix.filemodule.data_folder_path = savedData
        End Try
    End Function

    <Fact>
    Public Sub AddToList_WritesTheTypedItemToTheUserListPastAnOldItemWhoseIndexHasNoStar()
        Dim folder As String = UserFolder("addtolist")
        ' The user's own item of an earlier version, its index without a star.
        Execute(TelvaNix.filemodule.condue, "insert into ulistitem ([index], fieldname, input, category) values (?, ?, ?, ?)", "12", "Acme Traders", "2", "EMPLOYER")
        Try
            AddEmployersName(folder, True)
            Dim rs As New ADODB.Recordset
            rs.Open("select [index], category, condition from ulistitem where fieldname='Sharma Exports'", TelvaNix.filemodule.condue, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
            Assert.False(rs.EOF)
            Assert.Equal("1.*.01.00.00.00|EMPLOYER|USER ", rs.Fields("index").Value & "|" & rs.Fields("category").Value & "|" & rs.Fields("condition").Value)
            rs.Close()
        Finally
            TelvaNix.filemodule.condue.Close()
        End Try
    End Sub

    <Fact>
    Public Sub AddToList_AnswersNotAddedWhenTheDataPathsUserListCannotBeWritten()
        ' A data path with no user list of its own, so the add's second write fails after the
        ' shared list took the item.
        Dim folder As String = UserFolder("addfails")
        Try
            Assert.False(AddEmployersName(folder, False))
        Finally
            TelvaNix.filemodule.condue.Close()
        End Try
    End Sub

    <Fact>
    Public Sub DeleteInvalidPincodes_InAYearWhosePincodesAreNotChecked_KeepsTheUsersPincodes()
        ' The user's pincode list in the data path's copy of UserList.mdb, which the start's
        ' clean-up of invalid pincodes reads; the year open is 2024, below the year from which
        ' pincodes are checked.
        Dim folder As String = UserFolder("pinlist")
        Execute(TelvaNix.filemodule.condue, "insert into pinlist (list) values (?)", "560001")
        TelvaNix.filemodule.condue.Close()
        Dim savedData As String = TelvaNix.filemodule.data_folder_path
        Try
            TelvaNix.filemodule.data_folder_path = InstallFolder.NewFolder("pinlist-data")
            Directory.CreateDirectory(Path.Combine(TelvaNix.filemodule.data_folder_path, "OtherData"))
            File.Copy(Path.Combine(folder, "UserList.mdb"), Path.Combine(TelvaNix.filemodule.data_folder_path, "OtherData", "UserList.mdb"))
            TelvaNix.modFunction3.DeleteInvalid_PincodesInUserlist()

            Dim con As New ADODB.Connection
            Assert.True(TelvaNix.ModFilter.OpenDBConnection_Common(con, Path.Combine(TelvaNix.filemodule.data_folder_path, "OtherData", "UserList.mdb"), False, False))
            Dim rs As New ADODB.Recordset
            rs.Open("select list from pinlist", con, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
            Assert.False(rs.EOF)
            Assert.Equal("560001", rs.Fields("list").Value)
            rs.Close()
            con.Close()
        Finally
            TelvaNix.filemodule.data_folder_path = savedData
        End Try
    End Sub

    <Fact>
    Public Sub DueDates_TheSavedDueDateGoesIntoTheOpenedFile()
        Dim folder As String = UserFolder("duedates")
        TelvaNix.filemodule.conothers = New ADODB.Connection
        Assert.True(TelvaNix.ModFilter.OpenMdbConnection(TelvaNix.filemodule.conothers, CopyOf("others.mdb", folder)))
        Execute(TelvaNix.filemodule.conothers, "insert into status_chr (Actual_Status, Actual_Status_Chr, Display_Status) values (?, ?, ?)", "INDIVIDUAL", "I", "Individual")
        ' The due date the user saved under Tools, Change Due Dates for 2024-2025.
        Execute(TelvaNix.filemodule.condue, "insert into date_setting (asstyear, windowname, in_dex, colnum, status, [values]) values (?, ?, ?, ?, ?, ?)",
                "2024", "MAIN", "0.14.00.00.00.00", "3", "I", "31-Jul-2025")

        Dim file As New AxwingridCAERPV1.Axwingrid
        file.Rows = 5
        file.Cols = 21
        file.set_TextMatrix(0, 3, "2024-2025")
        file.set_TextMatrix(0, 14, "Individual")
        file.set_TextMatrix(3, 8, "0.14.00.00.00.00")
        Dim procFormulaReqd As Boolean
        TelvaNix.modFunction.check_old_file_date_settings(file, True, procFormulaReqd)
        Assert.True(procFormulaReqd)
        Assert.Equal(TelvaNix.modFunction.datevalidity("31-Jul-2025"), file.get_TextMatrix(3, 3))
        TelvaNix.filemodule.condue.Close()
        TelvaNix.filemodule.conothers.Close()
    End Sub

    <Fact>
    Public Sub Form16PartB_ItsLayoutIsReadAndTheEmployerGoesIntoTheFile()
        Dim folder As String = InstallFolder.NewFolder("form16")
        TelvaNix.filemodule.conothers = New ADODB.Connection
        Assert.True(TelvaNix.ModFilter.OpenMdbConnection(TelvaNix.filemodule.conothers, CopyOf("others.mdb", folder)))
        TelvaNix.filemodule.ay_First_part = 2024
        ' The open file's main grid, emptied first as a file opens into it.
        Dim main As AxwingridCAERPV1.Axwingrid = TelvaNix.My.MyProject.Forms.frmmain.msfg1
        main.Rows = 0
        main.Rows = 5
        main.Cols = 13

        Dim form16 As New TelvaNix.frmform16
        form16.txtemployernam_16B.Item(0).Text = "Asha"
        GetType(TelvaNix.frmform16).GetMethod("cmdform16partb_Click", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(form16, New Object() {form16.cmdform16partb, EventArgs.Empty})
        ' The layout of 2024-2025 was read, so the form was made from the file's grid.
        Assert.Equal("Form16", main.get_TextMatrix(4, 1))
        Assert.Equal("Asha", main.get_TextMatrix(4, 10))
        InstallFolder.Unload(form16)
        TelvaNix.filemodule.conothers.Close()
    End Sub

    <Fact>
    Public Sub PrintComputation_TheAssesseesRowTakesTheRevisedReturn()
        Dim folder As String = InstallFolder.NewFolder("print")
        TelvaNix.filemodule.conRpt = New ADODB.Connection
        Assert.True(TelvaNix.ModFilter.OpenMdbConnection(TelvaNix.filemodule.conRpt, CopyOf("RptTemplate.mdb", folder)))
        TelvaNix.filemodule.ay_First_part = 2024
        ' The open file's main grid, emptied first as a file opens into it.
        Dim main As AxwingridCAERPV1.Axwingrid = TelvaNix.My.MyProject.Forms.frmmain.msfg1
        main.Rows = 0
        main.Rows = 5
        main.Cols = 30
        main.set_TextMatrix(0, 1, "Ravi Kumar")
        main.set_TextMatrix(2, 3, "Revised")

        TelvaNix.modFunction2.assessee_info_to_db(main, False)
        Dim rs As New ADODB.Recordset
        rs.Open("select Name, revised from assesseeinfo", TelvaNix.filemodule.conRpt, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        Assert.False(rs.EOF)
        Assert.Equal("Ravi Kumar", CStr(rs.Fields("Name").Value))
        Assert.Equal("Revised", CStr(rs.Fields("revised").Value))
        rs.Close()
        TelvaNix.filemodule.conRpt.Close()
    End Sub
End Class
