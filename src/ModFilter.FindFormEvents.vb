' Helpers for an Excel-backed find form: one finds a worksheet in a late-bound workbook by its
' code name or by the text in one cell, and two fill and save the form's options. Each logs errors
' through msglog, tagged with its own name.
Option Strict Off
Option Explicit On
Imports ADODB
Imports VB = Microsoft.VisualBasic

Partial Module ModFilter

    ''' <summary>
    ''' The first sheet that matches, ignoring case and outer spaces, is returned through xlSH. With
    ''' no match or an error, the function returns False.
    ''' </summary>
    Public Function FindNSetXlSheet(ByRef xlSheetName As String, ByRef xlWB As Object, ByRef xlSH As Object, ByVal xRow As Integer, ByVal xCol As Integer, Optional ByRef codename As Boolean = False) As Boolean
        On Error GoTo errhand
        Dim I As Integer
        If codename = True Then
            For I = 1 To xlWB.Worksheets.count
                If UCase(Trim(xlWB.Worksheets(I).codename)) = UCase(Trim(xlSheetName)) Then
                    xlSH = xlWB.Worksheets(I)
                    Return True
                End If
            Next
        Else
            For I = 1 To xlWB.Worksheets.count
                ' xRow and xCol are only read in this branch.
                If UCase(Trim(xlWB.Worksheets(I).Cells(xRow, xCol).value)) = UCase(Trim(xlSheetName)) Then
                    xlSH = xlWB.Worksheets(I)
                    Return True
                End If
            Next
        End If
        Exit Function
errhand:
        msglog(Err.Description & Space(10) & "FindNSetXlSheet", False, True)
    End Function
    Public Sub frmfindload(ByRef cmbSearch As System.Windows.Forms.ComboBox, ByRef txtFind As System.Windows.Forms.TextBox)
        On Error GoTo errhand
        cmbSearch.Items.Add("By Rows")
        cmbSearch.Items.Add("By Columns")
        ' "By Rows", item 0, is the default direction.
        cmbSearch.Text = cmbSearch.Items(0)
        txtFind.Text = defaultstr
        Exit Sub
errhand:
        msglog(Err.Description & Space(10) & "frmfindload", False, True)

    End Sub
    Public Sub frmfindqueryunload(ByRef Cancel As Boolean, ByRef UnloadMode As Integer, ByRef txtFind As System.Windows.Forms.TextBox, ByRef cmbSearch As System.Windows.Forms.ComboBox, ByRef chkMatch As System.Windows.Forms.CheckBox, ByRef chkCell As System.Windows.Forms.CheckBox)

        On Error GoTo errhand
        ' SelectedIndex is stored as text and is "-1" when nothing is selected.
        SaveSetting("TelvaNix", "Find", "cmbSearch", CStr(cmbSearch.SelectedIndex))
        SaveSetting("TelvaNix", "Find", "MatchCase", CStr(chkMatch.CheckState))
        SaveSetting("TelvaNix", "Find", "EntireCell", CStr(chkCell.CheckState))
        Exit Sub
errhand:
        msglog(Err.Description & Space(10) & "frmfindqueryunload", False, True)
    End Sub

End Module
