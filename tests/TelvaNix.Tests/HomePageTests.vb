Imports System.IO
Imports System.Windows.Forms
Imports Xunit
Imports TelvaNix

''' <summary>Entries on the Home Page and the open dialog reached from it, as a user makes them.</summary>
<Collection("main window")>
Public Class HomePageTests

    <Fact>
    Public Sub PinCode_AWrongPinIsToldOnceAndTheUserStaysInTheBox()
        Dim mdi = MainWindow.Open()
        Dim fm = TelvaNix.My.MyProject.Forms.frmmain
        Dim pin As TextBox = fm.txtname(8)
        Dim told As Integer = MainWindow.Boxes.Count
        ' The user types "40A601"; the box's key filter keeps the digits.
        pin.Text = "40601"
        pin.Modified = True
        fm.ActiveControl = pin
        Try
            ' Tab, and the main window activated again, as a window manager does when the message closes.
            fm.SelectNextControl(pin, True, True, True, True)
            For i As Integer = 1 To 3
                mdi.Activate()
                Application.DoEvents()
            Next
            Assert.Equal(1, MainWindow.Boxes.Skip(told).Count(Function(b) b.Contains("Invalid PIN code")))
            Assert.Same(pin, fm.ActiveControl)
        Finally
            pin.Modified = False
            fm.SelectNextControl(pin, True, True, True, True)
            pin.Text = ""
        End Try
    End Sub

    <Fact>
    Public Sub City_EnterMovesOnToPinCode()
        Dim mdi = MainWindow.Open()
        Dim fm = TelvaNix.My.MyProject.Forms.frmmain
        Dim city As TextBox = fm.txtname(5)
        ' The keys SendKeysNew sends go to the active window: the main window takes the keyboard,
        ' as a click on it does.
        Process.Start("xdotool", "windowfocus --sync " & mdi.Handle.ToString()).WaitForExit()
        fm.ActiveControl = city
        ' Enter through the box's key handler, in a message loop as the program runs (Mono's DoEvents
        ' leaves Tab to the box, which does not move on).
        Dim run As New ApplicationContext
        mdi.BeginInvoke(Sub()
                            GetType(TextBox).GetMethod("OnKeyPress", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(city, New Object() {New KeyPressEventArgs(ChrW(13))})
                            mdi.BeginInvoke(Sub() run.ExitThread())
                        End Sub)
        Application.Run(run)
        Assert.Same(fm.txtname(8), fm.ActiveControl)
    End Sub

    <Fact>
    Public Sub SearchOpen_ADoubleClickedFolderRowOpensTheFolder()
        MainWindow.Open()
        ' The year folder the dialog lists first.
        Dim folder As String = data_folder_path & "\2024-2025\Clients"
        Dim made As Boolean = Not Directory.Exists(folder)
        Directory.CreateDirectory(folder & "\Sharma")
        Dim listed As New List(Of String)
        Dim fm = TelvaNix.My.MyProject.Forms.frmmain
        Try
            Dim asked = MainWindow.MessagesAskedBy(
                Sub() MainWindow.WithDialog(Of frmopengrid)(
                    Sub() fm.mnusubfile(modTB.menu_index(fm.mnusubfile, "FILEGRIDOPEN")).PerformClick(),
                    Sub(dlg)
                        dlg.msfg1.Row = Enumerable.Range(0, dlg.msfg1.Rows).First(Function(r) Trim(dlg.msfg1.get_TextMatrix(r, 0)) = "Clients")
                        MainWindow.Raise(dlg.msfg1, "OnDoubleClick")
                        For r As Integer = 0 To dlg.msfg1.Rows - 1 : listed.Add(Trim(dlg.msfg1.get_TextMatrix(r, 0))) : Next
                        If dlg.Visible Then MainWindow.Click(dlg.PicUserbtns(1))
                    End Sub))
            Assert.Contains("Sharma", listed)
            Assert.DoesNotContain("571", asked)
        Finally
            Directory.Delete(folder & "\Sharma")
            If made Then Directory.Delete(folder)
        End Try
    End Sub

    <Fact>
    Public Sub IncomeHead_ATickedHeadLetsTheToolsPreCheckGoOn()
        MainWindow.Open()
        Dim fm = TelvaNix.My.MyProject.Forms.frmmain
        Dim counts() As Integer = {headsselected, cntSalary, cntSalarycombo, oldvalueSalary}
        ' The user ticks "Number of Employers", then presses Alt+P, whose Tools button first runs this check.
        MainWindow.Click(fm.ChkArray(0))
        Try
            Assert.Equal(CheckState.Checked, fm.ChkArray(0).CheckState)
            Assert.True(fm.ProcessBeforeToolBarClick(2))
        Finally
            ' The page as it was (an untick here finds none of the head's rows, the maker's, and keeps its counts).
            IsInitializing = True
            fm.ChkArray(0).CheckState = CheckState.Unchecked
            IsInitializing = False
            fm.cmbArray(0).Enabled = False
            headsselected = counts(0) : cntSalary = counts(1) : cntSalarycombo = counts(2) : oldvalueSalary = counts(3)
        End Try
    End Sub

    <Fact>
    Public Sub GridEntry_TextTypedInTheEditorGoesIntoTheCell()
        MainWindow.Open()
        Dim fm = TelvaNix.My.MyProject.Forms.frmmain
        Dim saved() As Integer = {fm.msfg1.Rows, fm.msfg1.Cols, rowsel, colsel}
        ' A first-column row of the worksheet (its input column list is "1"), the editor on it.
        If fm.msfg1.Rows < 21 Then fm.msfg1.Rows = 21
        If fm.msfg1.Cols < 28 Then fm.msfg1.Cols = 28
        rowsel = 20 : colsel = 1
        fm.msfg1.set_TextMatrix(20, 11, "1")
        Try
            fm.txtinput.Text = "ravi kumar"
            Assert.Equal("Ravi kumar", fm.msfg1.get_TextMatrix(20, 1))
        Finally
            placetxtflag = True
            fm.txtinput.Text = ""
            placetxtflag = False
            fm.msfg1.set_TextMatrix(20, 1, "")
            fm.msfg1.set_TextMatrix(20, 11, "")
            fm.msfg1.Rows = saved(0) : fm.msfg1.Cols = saved(1) : rowsel = saved(2) : colsel = saved(3)
        End Try
    End Sub

    <Fact>
    Public Sub GridEntry_OpeningTheEditorOnALabelledCellKeepsItsValue()
        MainWindow.Open()
        Dim fm = TelvaNix.My.MyProject.Forms.frmmain
        Dim saved() As Integer = {fm.msfg1.Rows, fm.msfg1.Cols, rowsel, colsel}
        If fm.msfg1.Rows < 21 Then fm.msfg1.Rows = 21
        If fm.msfg1.Cols < 28 Then fm.msfg1.Cols = 28
        Dim width As Integer = fm.msfg1.get_ColWidth(2)
        ' A shown cell holding a label and its value with no space after the colon.
        fm.msfg1.set_ColWidth(2, 1500)
        fm.msfg1.set_TextMatrix(20, 2, "Rent:500")
        Try
            modFunction.placetxtinput(fm.msfg1, fm.txtinput, 20, 2)
            Assert.Equal("500", fm.txtinput.Text)
            Assert.Equal("Rent: 500", fm.msfg1.get_TextMatrix(20, 2))
        Finally
            placetxtflag = True
            fm.txtinput.Text = ""
            fm.txtinput.Visible = False
            placetxtflag = False
            fm.msfg1.set_TextMatrix(20, 2, "")
            fm.msfg1.set_ColWidth(2, width)
            fm.msfg1.Rows = saved(0) : fm.msfg1.Cols = saved(1) : rowsel = saved(2) : colsel = saved(3)
        End Try
    End Sub
End Class
