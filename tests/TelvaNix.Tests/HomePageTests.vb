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
End Class
