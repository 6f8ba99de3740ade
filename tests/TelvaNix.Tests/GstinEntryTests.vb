Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit
Imports TelvaNix

''' <summary>The GSTIN box of the GST Home Page, typed into as a user types.</summary>
<Collection("main window")>
Public Class GstinEntryTests

    <Fact>
    Public Sub Gstin_ARegularGstinTypedKeyByKeyStandsInTheBox()
        MainWindow.Open()
        Dim box As TextBox = TelvaNix.My.MyProject.Forms.frmmain.txtname(11)
        Dim onKeyPress = GetType(TextBox).GetMethod("OnKeyPress", BindingFlags.Instance Or BindingFlags.NonPublic)
        box.Text = ""
        Try
            ' Each key goes through the box's key filter; a key it does not refuse is put in at the caret.
            For Each ch As Char In "27abcpk1234f1z5"
                Dim e As New KeyPressEventArgs(ch)
                onKeyPress.Invoke(box, New Object() {e})
                If Not e.Handled Then box.SelectedText = e.KeyChar
            Next
            Assert.Equal("27ABCPK1234F1Z5", box.Text)
        Finally
            box.Text = ""
            box.Modified = False
        End Try
    End Sub

    <Fact>
    Public Sub AssesseeHistory_AChangedBoxAddsToItsOwnHistoryOnly()
        MainWindow.Open()
        Dim box As TextBox = TelvaNix.My.MyProject.Forms.frmmain.txtname(12)
        Dim history As String = "$%11$%ABC,01-04-2024$%11$%$%12$%ABC,01-04-2024$%12$%"
        box.Text = "XYZ"
        Try
            ' Box 11 holds the same value and date as box 12 held; only box 12 changes.
            TelvaNix.modFunction4.getGSTAssessee_ChangedValues(12, history, TelvaNix.My.MyProject.Forms.frmmain)
            Assert.Equal("$%11$%ABC,01-04-2024$%11$%$%12$%ABC,01-04-2024||XYZ," & Today & "$%12$%", history)
        Finally
            box.Text = ""
            box.Modified = False
        End Try
    End Sub
End Class
