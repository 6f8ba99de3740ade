Imports Xunit

''' <summary>The Forms window's load of a form's fields from the year's database.</summary>
Public Class FormsWindowTests

    ' The year's database the window reads (ConOtherAY), connected: the row of form FORM10E
    ' names its data table, which lists no field for it.
    Private Shared Function FormsDatabase() As ADODB.Connection
        Dim con As ADODB.Connection = DataTests.NewDatabase("Others.mdb")
        con.Execute("create table frmforms (form_name text, DATA text)")
        con.Execute("insert into frmforms values ('FORM10E', 'Form10E_Data')")
        con.Execute("create table Form10E_Data (fieldname text, [index] integer)")
        Return con
    End Function

    <Fact>
    Public Sub LoadForm_WithNoFieldsForTheForm_EndsTheLoading()
        InstallFolder.Prepare()
        Dim con As ADODB.Connection = FormsDatabase()
        Dim saved As Object() = {TelvaNix.filemodule.ConOtherAY, TelvaNix.filemodule.frmforms_form_name, TelvaNix.filemodule.ref_table_name, TelvaNix.filemodule.ay_First_part}
        Try
            TelvaNix.filemodule.ConOtherAY = con
            TelvaNix.filemodule.frmforms_form_name = "FORM10E"
            TelvaNix.filemodule.ref_table_name = ""
            TelvaNix.filemodule.ay_First_part = 2023
            Dim forms As New TelvaNix.frmforms
            forms.loadform1()
            InstallFolder.Unload(forms)
            ' While the flag is set, no formula of the open file is worked out.
            Assert.Equal(0, CInt(TelvaNix.filemodule.form1_loading_flag))
        Finally
            TelvaNix.filemodule.form1_loading_flag = 0
            TelvaNix.filemodule.ConOtherAY = CType(saved(0), ADODB.Connection)
            TelvaNix.filemodule.frmforms_form_name = CStr(saved(1))
            TelvaNix.filemodule.ref_table_name = CStr(saved(2))
            TelvaNix.filemodule.ay_First_part = CInt(saved(3))
            con.Close()
        End Try
    End Sub

    <Fact>
    Public Sub SpecialIndex_MapTermWithCaretColumn_WritesThatColumn()
        InstallFolder.Prepare()
        Dim con As ADODB.Connection = FormsDatabase()
        Dim saved As Object() = {TelvaNix.filemodule.ConOtherAY, TelvaNix.filemodule.frmforms_form_name, TelvaNix.filemodule.ay_First_part}
        TelvaNix.filemodule.ConOtherAY = con
        TelvaNix.filemodule.frmforms_form_name = "FORM10E"
        TelvaNix.filemodule.ay_First_part = 2023
        Dim forms As New TelvaNix.frmforms
        Try
            Dim g = forms.MSFGform1(0)
            g.Rows = 3 : g.Cols = 31
            ' The row's MAP argument puts the current value into column 5.
            g.set_TextMatrix(1, 8, "9.2.1")
            g.set_TextMatrix(1, 30, "#MAP$CURVAL()^5|")
            GetType(TelvaNix.frmforms).GetMethod("SpecalIndexProcessing_TLY", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(forms, New Object() {"9.2.1", "123"})
            Assert.Equal(123, Val(Replace(g.get_TextMatrix(1, 5), ",", "")))
        Finally
            InstallFolder.Unload(forms)
            TelvaNix.filemodule.ConOtherAY = CType(saved(0), ADODB.Connection)
            TelvaNix.filemodule.frmforms_form_name = CStr(saved(1))
            TelvaNix.filemodule.ay_First_part = CInt(saved(2))
            con.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ShowUndiddenRows_UnfoldingAGrid_ShowsTheLastRowBeforeTheNextSection()
        InstallFolder.Prepare()
        Dim con As ADODB.Connection = FormsDatabase()
        Dim saved As Object() = {TelvaNix.filemodule.ConOtherAY, TelvaNix.filemodule.frmforms_form_name, TelvaNix.filemodule.ay_First_part, TelvaNix.filemodule.rowheight}
        TelvaNix.filemodule.ConOtherAY = con
        TelvaNix.filemodule.frmforms_form_name = "FORM10E"
        TelvaNix.filemodule.ay_First_part = 2023
        TelvaNix.filemodule.rowheight = 300
        Dim forms As New TelvaNix.frmforms
        Try
            Dim g = forms.MSFGform1(0)
            g.Rows = 6 : g.Cols = 31
            ' Rows 1 to 3 are the folded section; row 4 starts the next one with "+" in column 0.
            For r As Integer = 1 To 4
                g.set_RowHeight(r, 0)
            Next
            g.set_TextMatrix(4, 0, "A+1")
            ' As UnFoldGrid calls it: every row but row 0 and the last.
            GetType(TelvaNix.frmforms).GetMethod("ShowUndiddenRows", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(forms, New Object() {g, 1, g.Rows - 2})
            Assert.Equal(300, CInt(g.get_RowHeight(3)))
            Assert.Equal(0, CInt(g.get_RowHeight(4)))
        Finally
            InstallFolder.Unload(forms)
            TelvaNix.filemodule.ConOtherAY = CType(saved(0), ADODB.Connection)
            TelvaNix.filemodule.frmforms_form_name = CStr(saved(1))
            TelvaNix.filemodule.ay_First_part = CInt(saved(2))
            TelvaNix.filemodule.rowheight = CInt(saved(3))
            con.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ITRImportFlexRows_ASheetWithoutItsFirstDataRow_ReportsTheErrorAndPutsTheSelectionBack()
        InstallFolder.Prepare()
        Dim con As ADODB.Connection = FormsDatabase()
        Dim saved As Object() = {TelvaNix.filemodule.ConOtherAY, TelvaNix.filemodule.frmforms_form_name, TelvaNix.filemodule.ay_First_part, TelvaNix.filemodule.rowsel, TelvaNix.filemodule.colsel}
        TelvaNix.filemodule.ConOtherAY = con
        TelvaNix.filemodule.frmforms_form_name = "FORM10E"
        TelvaNix.filemodule.ay_First_part = 2023
        ' The sheet names itself "Loans" in B1; C1, which gives its first data row, is empty.
        Dim book As Object = CreateObject("Excel.Application").Workbooks.Add()
        book.Worksheets(1).Cells(1, 2).Value = "Loans"
        ' The grid's repeating section, whose row names that sheet in column 20.
        Dim g As New AxwingridCAERPV1.Axwingrid
        g.Rows = 2 : g.Cols = 35
        g.set_TextMatrix(1, 9, "0")
        g.set_TextMatrix(1, 20, "±X±Loans±X±")
        Dim errOcc As Boolean
        Try
            ' The Forms window is open, as when its Excel import runs, on cell (5, 3).
            TelvaNix.My.MyProject.Forms.frmforms.Select()
            TelvaNix.filemodule.rowsel = 5 : TelvaNix.filemodule.colsel = 3
            TelvaNix.modFunction2.ITRImportFlexRows(g, "LOANS", book, New System.Windows.Forms.ProgressBar, New System.Windows.Forms.TextBox, errOcc)
            Assert.True(errOcc)
            Assert.Equal({5, 3}, {TelvaNix.filemodule.rowsel, TelvaNix.filemodule.colsel})
        Finally
            InstallFolder.Unload(TelvaNix.My.MyProject.Forms.frmforms)
            TelvaNix.filemodule.ConOtherAY = CType(saved(0), ADODB.Connection)
            TelvaNix.filemodule.frmforms_form_name = CStr(saved(1))
            TelvaNix.filemodule.ay_First_part = CInt(saved(2))
            TelvaNix.filemodule.rowsel = CInt(saved(3)) : TelvaNix.filemodule.colsel = CInt(saved(4))
            con.Close()
        End Try
    End Sub
End Class
