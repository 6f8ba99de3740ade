Imports System.IO
Imports System.Windows.Forms
Imports Xunit
Imports TelvaNix
Imports Xunit.Abstractions

<Assembly: TestCollectionOrderer("TelvaNix.Tests.MainWindowLast", "TelvaNix.Tests")>

''' <summary>
''' The main window opened in the test process as the start opens it (frmSplash: the product's
''' settings and libraries, then MDIItax.Show(), which loads the main form). Message boxes the
''' jobs show are answered as a user would: No where offered (do not save the blank file), else
''' OK.
''' </summary>
Friend Module MainWindow
    Private mdi As TelvaNix.MDIItax
    ''' <summary>Title and text of each message box answered, in order.</summary>
    Public ReadOnly Boxes As New List(Of String)
    Private answer As Timer

    Public Function Open() As TelvaNix.MDIItax
        If mdi IsNot Nothing Then Return mdi
        InstallFolder.Prepare()
        ' The start makes the main forms and shows the main form once: the forms that tests of
        ' single parts made are given up (their jobs reach frmmain and MDIItax, and the Export to
        ' TDS shows frmmain, whose load then would not run again), and the once-only steps of
        ' frmmain_Shown and of the splash it hides are still to come.
        TelvaNix.My.MyProject.Forms.frmmain = Nothing
        TelvaNix.My.MyProject.Forms.MDIItax = Nothing
        main_already_activated = 0
        modFunction3.loadingmainformcalled = False
        ' frmSplash_Load: the product CA-ERP.
        batchno = "1450"
        GST_Software = 0
        File_Extnsn = "tax"
        AutorecoverStr = "autorecover"
        Formula_Tbl = "Formula"
        MISMDBname = "CommonMIS.mdb"
        TempMISMDBname = "TempCommonMIS.mdb"
        MIS_SQLDbName_Default = "CA-ERP_MIS"
        MISRenameTxt = "CommonMISRename.txt"
        PrimaryKey = "PAN"
        StaticMIS_SQLDbName_Default = "STATIC_MIS"
        ProductTitle = "Welrezo CA-ERP"
        IsFirtsCopyOpen = 1
        ' frmsplash_Part2_load: the libraries, then frmSplash_Activated1: the main window.
        modFunction3.CommonUpdate = New CommonUpdate.Class1
        modFunction3.CommonObj.loadReqdforms(TelvaNix.My.MyProject.Forms.frmmain._Label1_0, TelvaNix.My.MyProject.Forms.frmmodule.lbl, TelvaNix.My.MyProject.Forms.MDIItax.Label1)
        form2dcolorin = 14278109
        answer = New Timer With {.Interval = 100}
        AddHandler answer.Tick, AddressOf AnswerBoxes
        answer.Start()
        mdi = TelvaNix.My.MyProject.Forms.MDIItax
        mdi.Show()
        Application.DoEvents()
        Return mdi
    End Function

    Private Sub AnswerBoxes(ByVal sender As Object, ByVal e As EventArgs)
        For Each box As Form In Application.OpenForms.Cast(Of Form).ToList()
            If box.GetType().DeclaringType IsNot GetType(MessageBox) OrElse Not box.Visible Then Continue For
            Dim text = box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            Boxes.Add(box.Text & ": " & CStr(text?.GetValue(box)))
            Dim buttons = box.Controls.OfType(Of Button)().ToList()
            Dim no = buttons.FirstOrDefault(Function(b) b.Text.Replace("&", "") = "No")
            Click(If(no, buttons.First()))
        Next
    End Sub

    ''' <summary>Runs a job; hands back the ids of the messages it asked for, in order. The
    ''' maker's message texts are not in the install folder, so the program logs each one it asks
    ''' for to ErrReport.log ("Message not found ... Id=n") in place of showing it.</summary>
    Public Function MessagesAskedBy(ByVal job As Action) As List(Of String)
        Dim first As Integer = ErrReport().Count
        job()
        Dim ids As New List(Of String)
        For Each rec As String In ErrReport().Skip(first)
            Dim m = Text.RegularExpressions.Regex.Match(rec, "Message not found, Proc: MsgWelrezo, Values: Id=(\d+)")
            If m.Success Then ids.Add(m.Groups(1).Value)
        Next
        Return ids
    End Function

    ' The records of ErrReport.log in the order written (records of 1000 characters; the first
    ' holds the number of the next one).
    Friend Function ErrReport() As List(Of String)
        Dim recs As New List(Of String)
        Dim fname As String = CurUserAPPpath & "/ErrReport.log"
        If Not File.Exists(fname) Then Return recs
        Using f As New FileStream(fname, FileMode.Open, FileAccess.Read, FileShare.ReadWrite), r As New StreamReader(f, Text.Encoding.Default)
            Dim all As String = r.ReadToEnd()
            Dim n As Integer = CInt(Val(all.Substring(0, Math.Min(1000, all.Length))))
            For i As Integer = 1 To n - 2
                recs.Add(all.Substring(i * 1000, Math.Min(1000, all.Length - i * 1000)))
            Next
        End Using
        Return recs
    End Function

    ''' <summary>A setting as its file holds it, read back by the program's own reader: fileType
    ''' 0 the user's CompInfo.txt, 1 the data path's OtherData\ServerSettings.txt.</summary>
    Public Function Saved(ByVal fileType As Byte, ByVal code As String, Optional ByVal extra As Integer = 0) As String
        Dim grid As New winhidegrid, value As String = "", extras As New Collection
        modTB.LoadCompInfoFileToGrid(grid, fileType)
        modTB.GetCompInfoFromGrid(grid, code, value, "", extras)
        Return If(extra = 0, value, CStr(extras(extra)))
    End Function

    ''' <summary>Runs a job that opens dialog T, acting in it as the user once it shows. The
    ''' dialog is found among the open forms rather than named beforehand, because naming a
    ''' form's default instance makes it, before the job sets what the form loads by.</summary>
    Public Sub WithDialog(Of T As Form)(ByVal job As Action, ByVal user As Action(Of T))
        Dim seen As Boolean
        Dim poll As New Timer With {.Interval = 50}
        AddHandler poll.Tick, Sub()
                                  Dim dlg As T = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(f) f.Visible)
                                  If dlg Is Nothing OrElse seen Then Return
                                  seen = True
                                  poll.Stop()
                                  user(dlg)
                              End Sub
        poll.Start()
        Try
            job()
        Finally
            poll.Dispose()
        End Try
        Assert.True(seen, GetType(T).Name & " was not shown")
    End Sub

    ''' <summary>A user's click or double click on a control: its protected On... method, which
    ''' raises the event the form handles. (Button.PerformClick also moves the X input focus,
    ''' which a dialog shown without a window manager may not take: Mono then loses its X
    ''' connection.)</summary>
    Public Sub Raise(ByVal ctl As Control, ByVal onEvent As String)
        ctl.GetType().GetMethod(onEvent, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(ctl, New Object() {EventArgs.Empty})
    End Sub

    ''' <summary>A user's click on a button, which only an enabled one takes.</summary>
    Public Sub Click(ByVal button As Control)
        Assert.True(button.Enabled, button.Name & " is disabled")
        Raise(button, "OnClick")
    End Sub

    ''' <summary>Runs a statement on one of the program's databases.</summary>
    Public Sub Execute(ByVal db As String, ByVal sql As String)
        Dim con As New ADODB.Connection
        Assert.True(ModFilter.OpenMdbConnection(con, db))
        con.Execute(sql)
        con.Close()
    End Sub

    ''' <summary>The first column of a query on one of the program's databases.</summary>
    Public Function Column(ByVal db As String, ByVal sql As String) As List(Of String)
        Dim con As New ADODB.Connection, rs As New ADODB.Recordset, values As New List(Of String)
        Assert.True(ModFilter.OpenMdbConnection(con, db))
        rs.Open(sql, con, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        Do While Not rs.EOF
            values.Add(CStr(rs.Fields(0).Value))
            rs.MoveNext()
        Loop
        rs.Close()
        con.Close()
        Return values
    End Function
End Module

''' <summary>
''' Runs the tests of the main window after the others: a test process cannot close the main
''' window it opened, and once it has loaded, the program reads its messages and settings from
''' the main window's grids, which the tests of single parts do not expect.
''' </summary>
Public Class MainWindowLast
    Implements ITestCollectionOrderer

    Public Function OrderTestCollections(ByVal collections As IEnumerable(Of ITestCollection)) As IEnumerable(Of ITestCollection) Implements ITestCollectionOrderer.OrderTestCollections
        Return collections.OrderBy(Function(c) c.DisplayName = "main window").ThenBy(Function(c) c.DisplayName)
    End Function
End Class

''' <summary>The start in the GST product, as the launcher starts it: a separate run of the
''' program on a copy of the install folder.</summary>
<Collection("main window")>
Public Class GstStartTests

    <Fact>
    Public Sub GstStart_MakesTheGstMisAndYearFolderAndShowsTheGstMainWindow()
        Dim app As String = InstallFolder.Copy(InstallFolder.NewFolder("gst"))
        Dim start As New ProcessStartInfo("mono", """" & app & "/TelvaNix.exe"" ""LAUNCHER*##Type$GST|""") With {.UseShellExecute = False, .WorkingDirectory = app}
        start.EnvironmentVariables("APPDATA") = app & "/AppData"
        start.EnvironmentVariables("LANG") = "en_US.UTF-8"
        Dim data As String = app & "/Welrezo_Data/Tax Data"
        Dim window As String = ""
        Using run As Process = Process.Start(start)
            Try
                For i As Integer = 1 To 120
                    Dim find As New ProcessStartInfo("xdotool", "search --name ""^Welrezo GST - Home Page$""") With {.UseShellExecute = False, .RedirectStandardOutput = True}
                    Using xdotool As Process = Process.Start(find)
                        window = xdotool.StandardOutput.ReadToEnd().Trim()
                        xdotool.WaitForExit()
                    End Using
                    ' The user's copy of the GST MIS is made once the main window is up.
                    If window <> "" AndAlso Directory.GetFiles(app & "/UserData", "GSTMIS.mdb", SearchOption.AllDirectories).Length > 0 OrElse run.HasExited Then Exit For
                    Threading.Thread.Sleep(500)
                Next
            Finally
                If Not run.HasExited Then run.Kill()
            End Try
        End Using
        Assert.NotEqual("", window)
        Assert.True(Directory.Exists(data & "/GstData/2023-2024"))
        Assert.True(File.Exists(data & "/OtherData/GSTMIS.mdb"))
        Dim user As String = Directory.GetDirectories(app & "/UserData").Single()
        Assert.True(File.Exists(user & "/GSTMIS.mdb"))
        Assert.False(File.Exists(user & "/CommonMIS.mdb"))
    End Sub
End Class

''' <summary>The jobs of the main window's menus, each through its menu item.</summary>
<Collection("main window")>
Public Class JobTests

    <Fact>
    Public Sub SearchOpenFiles_ListsFindsByNameAndReportsADamagedFile()
        MainWindow.Open()
        Dim yearDir As String = data_folder_path & "\" & AssYear
        Directory.CreateDirectory(yearDir & "\Clients")
        File.WriteAllBytes(yearDir & "\Clients\Ravi Kumar.tax", New Byte() {&HFF, &HFF, 1, 2, 3})
        File.WriteAllText(yearDir & "\Asha.tax", "")
        Dim listed As New List(Of String), found As New List(Of String)
        Dim fm = TelvaNix.My.MyProject.Forms.frmmain
        Dim asked = MainWindow.MessagesAskedBy(
            Sub() MainWindow.WithDialog(Of frmopengrid)(
                Sub() fm.mnusubfile(modTB.menu_index(fm.mnusubfile, "FILEGRIDOPEN")).PerformClick(),
                Sub(dlg)
                    For r As Integer = 0 To dlg.msfg1.Rows - 1 : listed.Add(Trim(dlg.msfg1.get_TextMatrix(r, 0))) : Next
                    dlg.TxtSearch.Text = "Ravi"
                    MainWindow.Raise(dlg.ImgSearch, "OnClick")
                    For r As Integer = 0 To dlg.msfg1.Rows - 1 : found.Add(dlg.msfg1.get_TextMatrix(r, 1).Replace("\", "/")) : Next
                    dlg.msfg1.Row = 0
                    MainWindow.Raise(dlg.msfg1, "OnDoubleClick")
                End Sub))
        Assert.Equal({"Clients", "Asha"}, listed)
        Assert.Equal({(yearDir & "\Clients\Ravi Kumar.tax").Replace("\", "/")}, found)
        ' The file's first field has a negative length: it is reported damaged (3118), not opened.
        Assert.Contains("3118", asked)
        Assert.Equal("", curfile)
    End Sub

    <Fact>
    Public Sub ChangeStatusAndYear_OpensTheYearWithTheStatus()
        Dim mdi = MainWindow.Open()
        MainWindow.WithDialog(Of frmassessmentyearchange)(
            Sub() mdi.mnusubtools(modTB.menu_index(mdi.mnusubtools, "STATUS_ASSTYEAR")).PerformClick(),
            Sub(dlg)
                dlg.cmbassementyeardata.Text = "2015-2016"
                dlg.cmbStatus.Text = "HUF"
                MainWindow.Click(dlg.cmdok)
            End Sub)
        Assert.Equal("2015-2016", AssYear)
        Assert.Equal("HUF", TelvaNix.My.MyProject.Forms.frmmain.lblchangestatus.Text)
        ' The menus follow the year: before 2021 the import reads "from JSON/XML".
        Assert.Equal("Import from JSON/XML", mdi.mnusubtools(modTB.menu_index(mdi.mnusubtools, "IT_IMPORTFROMXML")).Text)
    End Sub

    <Fact>
    Public Sub UpdateMisInstantly_CarriesTheUsersMisToTheDataPathAndTheDataPathsStaticMisBack()
        Dim mdi = MainWindow.Open()
        Dim dataPath As String = data_folder_path & "\OtherData\", user As String = Miscdb_Folder_Path & "\"
        MainWindow.Execute(user & MISMDBname, "create table MisMark (Name text(20))")
        MainWindow.Execute(user & MISMDBname, "insert into MisMark values ('from the user')")
        MainWindow.Execute(dataPath & "StaticMIS.mdb", "create table MisMark (Name text(20))")
        MainWindow.Execute(dataPath & "StaticMIS.mdb", "insert into MisMark values ('from the data path')")
        mdi.mnuToolsOthers(modTB.menu_index(mdi.mnuToolsOthers, "UPDATMIS")).PerformClick()
        Assert.Equal({"from the user"}, MainWindow.Column(dataPath & MISMDBname, "select Name from MisMark"))
        Assert.Equal({"from the data path"}, MainWindow.Column(user & "StaticMIS.mdb", "select Name from MisMark"))
        ' The MIS rows written after the job still reach the user's MIS.
        Assert.Equal(1, ConCommonMIS.State)
    End Sub

    <Fact>
    Public Sub MisMerge_AddsTheSourcesNewKeysAndKeepsExistingOnes_RefusesAnEmptyPath()
        Dim mdi = MainWindow.Open()
        Dim source As String = InstallFolder.NewFolder("merge") & "/" & MISMDBname
        File.WriteAllBytes(source, New Byte() {})
        MainWindow.Execute(source, "create table MIS2425 (AssesseeKey text(20), Name text(50))")
        MainWindow.Execute(source, "insert into MIS2425 values ('AAAPA1111A', 'Asha (other copy)')")
        MainWindow.Execute(source, "insert into MIS2425 values ('BBBPB2222B', 'Ravi')")
        ' This user's MIS, which the merge first carries to the data path and merges into there.
        Dim target As String = Miscdb_Folder_Path & "\" & MISMDBname
        MainWindow.Execute(target, "create table MIS2425 (AssesseeKey text(20), Name text(50))")
        MainWindow.Execute(target, "insert into MIS2425 values ('AAAPA1111A', 'Asha')")
        Dim stayed As Boolean
        Dim asked = MainWindow.MessagesAskedBy(
            Sub() MainWindow.WithDialog(Of frmblankforms)(
                Sub() mdi.mnuToolsOthers(modTB.menu_index(mdi.mnuToolsOthers, "MERGEDB")).PerformClick(),
                Sub(dlg)
                    dlg.txtMISPath.Text = ""
                    MainWindow.Click(dlg.cmdMerge)
                    stayed = dlg.Visible
                    dlg.txtMISPath.Text = source
                    MainWindow.Click(dlg.cmdMerge)
                End Sub))
        Assert.Equal("1472", asked.First())
        Assert.True(stayed)
        Dim merged = MainWindow.Column(target, "select AssesseeKey & ':' & Name from MIS2425 order by AssesseeKey")
        Assert.Equal({"AAAPA1111A:Asha", "BBBPB2222B:Ravi"}, merged)
    End Sub

    <Fact>
    Public Sub MisMerge_AFailedMergeLeavesTheMisUnderItsName()
        Dim mdi = MainWindow.Open()
        Dim source As String = InstallFolder.NewFolder("merge2") & "/" & MISMDBname
        File.WriteAllBytes(source, New Byte() {})
        ' No AssesseeKey column, so the merge of this table fails.
        MainWindow.Execute(source, "create table MIS2324 (PAN text(20), Name text(50))")
        MainWindow.Execute(source, "insert into MIS2324 values ('BBBPB2222B', 'Ravi')")
        MainWindow.Execute(Miscdb_Folder_Path & "\" & MISMDBname, "create table MIS2324 (AssesseeKey text(20), Name text(50))")
        MainWindow.Execute(Miscdb_Folder_Path & "\" & MISMDBname, "insert into MIS2324 values ('AAAPA1111A', 'Asha')")
        MainWindow.MessagesAskedBy(
            Sub() MainWindow.WithDialog(Of frmblankforms)(
                Sub() mdi.mnuToolsOthers(modTB.menu_index(mdi.mnuToolsOthers, "MERGEDB")).PerformClick(),
                Sub(dlg)
                    dlg.txtMISPath.Text = source
                    MainWindow.Click(dlg.cmdMerge)
                End Sub))
        Assert.Equal({"AAAPA1111A:Asha"}, MainWindow.Column(data_folder_path & "\OtherData\" & MISMDBname, "select AssesseeKey & ':' & Name from MIS2324"))
    End Sub

    <Fact>
    Public Sub PeriodicBackup_SavesTheFolderAndFrequency_RefusesAnEmptyFolder()
        Dim mdi = MainWindow.Open()
        Dim folder As String = InstallFolder.NewFolder("backup")
        Dim stayed As Boolean, boxes As Integer = MainWindow.Boxes.Count
        MainWindow.WithDialog(Of frmperiodicbackup)(
            Sub() mdi.mnusubtools(modTB.menu_index(mdi.mnusubtools, "PERIODIC_BACKUP")).PerformClick(),
            Sub(dlg)
                Dim path = dlg.Controls.OfType(Of TextBox).Single()
                Dim ok = dlg.Controls.OfType(Of Button).First(Function(b) b.Text = "&OK")
                path.Text = ""
                MainWindow.Click(ok)
                stayed = dlg.Visible
                path.Text = folder
                dlg.Controls.OfType(Of ComboBox).Single().SelectedIndex = 2
                MainWindow.Click(ok)
            End Sub)
        Assert.True(stayed)
        Assert.Contains("backup folder", MainWindow.Boxes.Skip(boxes).Single())
        Assert.Equal(folder, MainWindow.Saved(1, "PeriodicBackupPath"))
        Assert.Equal("3", MainWindow.Saved(1, "PeriodicBackupFreq"))
    End Sub

    <Fact>
    Public Sub OptionsOthers_SavesTheDefaultStatusAndYear()
        Dim mdi = MainWindow.Open()
        MainWindow.WithDialog(Of frmOptions)(
            Sub() mdi.mnusubtools(modTB.menu_index(mdi.mnusubtools, "OPTIONS")).PerformClick(),
            Sub(dlg)
                dlg.SSTaboption.SelectedIndex = 1
                dlg.cmbassementyeardata.Text = "2023-2024"
                dlg.cmbStatus.Text = "HUF"
                MainWindow.Click(dlg.Cmdok)
            End Sub)
        Assert.Equal("2023-2024", MainWindow.Saved(1, "DefaultAY"))
        Assert.Equal("?HUF", MainWindow.Saved(1, "DefaultStatus", 1))
    End Sub

    <Fact>
    Public Sub FileSecurity_PutsThePasswordAndHintInTheFile_RefusesAWrongConfirmationAndNoHint()
        Dim mdi = MainWindow.Open()
        Dim fm = TelvaNix.My.MyProject.Forms.frmmain
        Dim asked = MainWindow.MessagesAskedBy(
            Sub() MainWindow.WithDialog(Of frmPassword)(
                Sub() mdi.mnusubtools(modTB.menu_index(mdi.mnusubtools, "PASSWORD_SECURITY")).PerformClick(),
                Sub(dlg)
                    dlg.txtpassword.Text = "s3cret"
                    dlg.txtConfirm.Text = "s3cre"
                    MainWindow.Click(dlg.cmdok)
                    dlg.txtConfirm.Text = "s3cret"
                    MainWindow.Click(dlg.cmdok)
                    dlg.txtHintQuestion.Text = "First school?"
                    dlg.txtHintAnswer.Text = "Model School"
                    MainWindow.Click(dlg.cmdok)
                End Sub))
        Assert.Equal({"967", "968"}, asked.Where(Function(id) id.StartsWith("96")))
        Assert.Equal({"s3cret", "First school?", "Model School"}, {fm.msfg1.get_TextMatrix(1, 4), fm.msfg1.get_TextMatrix(1, 5), fm.msfg1.get_TextMatrix(1, 6)})
    End Sub

    <Fact>
    Public Sub Notes_KeepsBothNotesAndShowsThemAgain()
        Dim mdi = MainWindow.Open()
        Dim notes As Action = Sub() mdi.mnusubtools(modTB.menu_index(mdi.mnusubtools, "SARAL_NOTES")).PerformClick()
        MainWindow.WithDialog(Of frmsaralnote)(notes,
            Sub(dlg)
                dlg.txtnote.Text = "Carried: rent receipts pending"
                dlg.TxtCurrentnote.Text = "This year: Form 16 received"
                MainWindow.Click(dlg.cmdattach)
            End Sub)
        Dim shown As String() = Nothing
        MainWindow.WithDialog(Of frmsaralnote)(notes,
            Sub(dlg)
                shown = {dlg.txtnote.Text, dlg.TxtCurrentnote.Text}
                MainWindow.Click(dlg.cmdcancel)
            End Sub)
        Assert.Equal({"Carried: rent receipts pending", "This year: Form 16 received"}, shown)
    End Sub

    <Fact>
    Public Sub About_ShowsTheUnregisteredCopyAndBatch()
        Dim mdi = MainWindow.Open()
        Dim shown As String() = Nothing
        MainWindow.WithDialog(Of frmAbout)(
            Sub() mdi.mnuHelpArray(modTB.menu_index(mdi.mnuHelpArray, "ABOUT")).PerformClick(),
            Sub(dlg)
                shown = {dlg.lblreg.Text, dlg.lblbatchno.Text}
                MainWindow.Click(dlg.cmdok)
            End Sub)
        Assert.Equal("Unregistered Copy", shown(0))
        Assert.EndsWith("1450", shown(1))
    End Sub

    <Fact>
    Public Sub Terms_ShowsTheReadMeOfTheInstallFolder()
        Dim mdi = MainWindow.Open()
        File.WriteAllText(curdir1 & "/read me.txt", "1: Payment by cheque." & vbCrLf & "2: Subject to realisation.")
        Dim shown As String = Nothing
        MainWindow.WithDialog(Of frmpayment)(
            Sub() mdi.mnuHelpArray(modTB.menu_index(mdi.mnuHelpArray, "TERMS")).PerformClick(),
            Sub(dlg)
                shown = dlg.txtlic.Text
                MainWindow.Click(dlg.cmdok)
            End Sub)
        Assert.Equal("1: Payment by cheque." & vbCrLf & "2: Subject to realisation.", shown)
    End Sub

    <Fact>
    Public Sub TipOfTheDay_ShowsTheNextTipAndKeepsTheChoiceNotToShowIt()
        Dim mdi = MainWindow.Open()
        MainWindow.Execute(curdir1 & "\miscdb\others.mdb", "delete * from tips")
        MainWindow.Execute(curdir1 & "\miscdb\others.mdb", "insert into tips values (1, 'Press F5 to compute.')")
        MainWindow.Execute(curdir1 & "\miscdb\others.mdb", "insert into tips values (2, 'Press F6 to change the year.')")
        Dim shown As String = Nothing
        MainWindow.WithDialog(Of frmblankforms)(
            Sub() mdi.mnuOtherArray(modTB.menu_index(mdi.mnuOtherArray, "TIP")).PerformClick(),
            Sub(dlg)
                shown = dlg.lbltips.Text.Trim()
                dlg.chknever.Checked = True
                MainWindow.Click(dlg.cmdtipclose)
            End Sub)
        Assert.Equal("Press F6 to change the year.", shown)
        Assert.Equal("1", MainWindow.Saved(0, "TIPOFDAY"))
        Assert.Equal("2", MainWindow.Saved(0, "LAST_SHOWN_TIP_ID"))
    End Sub

    <Fact>
    Public Sub ContactUs_ShowsCustomerCare()
        Dim mdi = MainWindow.Open()
        Dim shown As String() = Nothing
        MainWindow.WithDialog(Of frmblankforms)(
            Sub() mdi.mnuHelpArray(modTB.menu_index(mdi.mnuHelpArray, "CUSTOMERCARE")).PerformClick(),
            Sub(dlg)
                shown = {dlg.Text, dlg.LblCustCaption.Text, CStr(dlg.LblAddress.Visible)}
                MainWindow.Click(dlg.cmdCustCareOk)
            End Sub)
        Assert.Equal({"Contact us", "Customer care:", "True"}, shown)
    End Sub

    ' The dialog without its load, which would set it up for the last job's impcon.
    Private Shared Function BlankDialog() As frmblankforms
        modFunction3.Avoidformloadforvarref = 1
        Try
            Return New frmblankforms()
        Finally
            modFunction3.Avoidformloadforvarref = 0
        End Try
    End Function

    <Fact>
    Public Sub GroupMembers_TheRecordedMembersStayChecked()
        Using dlg = BlankDialog()
            dlg.Lstcmp.Items.AddRange({"Group Co", "Member Co", "Other Co"})
            dlg.Lstcmp.SetItemChecked(0, True)
            dlg.Lstcmp.SetItemChecked(1, True)
            dlg.CHKListbox = New Dictionary(Of String, String) From {{"0", "1"}, {"1", "1"}}
            dlg.Lstcmp.SetItemChecked(1, False)
            dlg.Lstcmp.SetItemChecked(2, True)
            Assert.Equal({True, True, True}, {dlg.Lstcmp.GetItemChecked(0), dlg.Lstcmp.GetItemChecked(1), dlg.Lstcmp.GetItemChecked(2)})
        End Using
    End Sub

    <Fact>
    Public Sub CALogin_ShowsTheNumberOfTheCAPickedWhateverTheCaseOfItsName()
        Using dlg = BlankDialog()
            dlg.MSF_CADestailsFromFile.Cols = 26
            dlg.MSF_CADestailsFromFile.Rows = 2
            dlg.MSF_CADestailsFromFile.set_TextMatrix(0, 0, "111111")
            dlg.MSF_CADestailsFromFile.set_TextMatrix(0, 5, "Asha Rao")
            dlg.MSF_CADestailsFromFile.set_TextMatrix(1, 0, "222222")
            dlg.MSF_CADestailsFromFile.set_TextMatrix(1, 5, "Ravi Iyer")
            dlg.cmbCAName.Items.AddRange({"Asha Rao", "Ravi Iyer"})
            dlg.cmbCAName.SelectedIndex = 1
            Assert.Equal("222222", dlg.LblCAmemnum.Text)
        End Using
    End Sub
End Class
