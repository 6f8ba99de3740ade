Option Strict Off
Option Explicit On

Partial Friend Class frmforms
    Inherits System.Windows.Forms.Form

    ' SystemParametersInfo action that reads the lines one wheel notch scrolls.
    Private Const SPI_GETWHEELSCROLLLINES As Integer = &H68

    ''' <summary>
    ''' The import of the older ITR workbooks, which carry the values of a table as one list,
    ''' "¥"-separated, in the order of its input cells (row by row, each row's input columns of
    ''' column 11). A value lands in an empty cell, or in any cell with xlRepAll; importFlag becomes
    ''' 1 once something was written.
    ''' </summary>
    Private Sub import_from_excel_old(ByVal msfg As AxwingridCAERPV1.Axwingrid, ByVal txtinput As System.Windows.Forms.TextBox, ByVal pb As System.Windows.Forms.ProgressBar, ByVal IDvalueStr As String, ByRef xlRepAll As Boolean, ByVal lst As Object, ByRef importFlag As Byte)
        On Error GoTo errhandler
        Dim values() As String
        Dim k, r As Integer
        values = Split(IDvalueStr, "¥")
        If Not pb Is Nothing Then
            pb.Minimum = 0
            pb.Maximum = Math.Max(1, msfg.Rows)
            pb.Value = 0
        End If
        k = 0
        For r = 1 To msfg.Rows - 1
            If k > UBound(values) Then Exit For
            If Trim(msfg.get_TextMatrix(r, 11)) <> "" And Trim(msfg.get_TextMatrix(r, 11)) <> "-" Then
                For Each c As String In Split(Trim(msfg.get_TextMatrix(r, 11)), ",")
                    If k > UBound(values) Then Exit For
                    If Val(c) > 0 And Val(c) < msfg.Cols Then
                        If Trim(values(k)) <> "" And (xlRepAll Or Trim(msfg.get_TextMatrix(r, CInt(Val(c)))) = "") Then
                            msfg.set_TextMatrix(r, CInt(Val(c)), Trim(values(k)))
                            importFlag = 1
                        End If
                        k = k + 1
                    End If
                Next
            End If
            If Not pb Is Nothing Then pb.Value = Math.Min(pb.Maximum, r)
        Next
        If importFlag = 1 Then
            processformula(msfg, 0, False, False, False, False, False, False, "", 0)
            setflags_forfile_edit(False)
        End If
        Exit Sub
errhandler:
        msglog(Err.Description & Space(10) & "import_from_excel_old", False, True)
    End Sub
End Class
