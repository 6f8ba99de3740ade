Imports Xunit
Imports TelvaNix

''' <summary>The Home Page's income heads, whose rows showhead loads under the painting lock
''' (LockWindowUpdate, which src/app.config lets run under Mono).</summary>
<Collection("main window")>
Public Class PaintLockTests

    <Fact>
    Public Sub TickingAnIncomeHead_LoadsItsRowsWithoutAnError()
        MainWindow.Open()
        Dim fm = TelvaNix.My.MyProject.Forms.frmmain
        Dim before As Integer = MainWindow.ErrReport().Count
        Dim counts() As Integer = {headsselected, cntSalary, cntSalarycombo, oldvalueSalary}
        Dim saved As Boolean = changes_saved, edited As Byte = is_subtable_edited
        ' A failed lock sends showhead to the reconnect ladder, which in a plain start ends the
        ' program and starts it again, and in a hidden mode only logs, as this test needs.
        ExeRunningInHiddenMode = 1
        Try
            ' A letter typed on the box the start focuses ticks it ("s" of Number of Employer&s).
            fm.ChkArray(0).CheckState = Windows.Forms.CheckState.Checked
        Finally
            ExeRunningInHiddenMode = 0
            IsInitializing = True
            fm.ChkArray(0).CheckState = Windows.Forms.CheckState.Unchecked
            fm.cmbArray(0).Enabled = False
            IsInitializing = False
            headsselected = counts(0) : cntSalary = counts(1) : cntSalarycombo = counts(2) : oldvalueSalary = counts(3)
            changes_saved = saved : auto_changes_saved = saved : is_subtable_edited = edited
        End Try
        Assert.DoesNotContain(MainWindow.ErrReport().Skip(before), Function(r) r.Contains("Proc: showhead,"))
    End Sub
End Class
