Imports System.Windows.Forms
Imports Xunit
Imports TelvaNix

''' <summary>A client's details typed into the Home Page box by box, as a new user enters them.</summary>
<Collection("main window")>
Public Class ClientEntryTests

    <Fact>
    Public Sub State_FromAY2019TheStateBoxFollowsThePanUnderItsOwnLabel()
        Dim mdi = MainWindow.Open()
        Dim fm = TelvaNix.My.MyProject.Forms.frmmain
        MainWindow.WithDialog(Of frmassessmentyearchange)(
            Sub() mdi.mnusubtools(modTB.menu_index(mdi.mnusubtools, "STATUS_ASSTYEAR")).PerformClick(),
            Sub(dlg)
                dlg.cmbassementyeardata.Text = "2024-2025"
                MainWindow.Click(dlg.cmdok)
            End Sub)
        ' Enter on the PAN moves on as Tab does.
        fm.ActiveControl = fm.txtname(6)
        fm.SelectNextControl(fm.txtname(6), True, True, True, True)
        Assert.Same(fm.txtname(19), fm.ActiveControl)
        Dim labels = fm.Frame3.Controls.OfType(Of Label)().Where(Function(l) l.Visible AndAlso l.Location = fm.Label1(7).Location)
        Assert.Equal({"State"}, labels.Select(Function(l) l.Text))
    End Sub
End Class
