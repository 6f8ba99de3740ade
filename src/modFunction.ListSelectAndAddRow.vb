' Reads a list box's trimmed selection and hides the box, and decides whether a grid needs a new
' row after the current cell is edited. Both routines work from shared module state such as
' rowsel, colsel and special_sw_name, and they log errors through msglog instead of raising them.
Option Strict Off
Option Explicit On

Imports System.IO.Directory
Imports Microsoft.Win32
Partial Module modFunction

    Function listselect(ByVal lstsalaryitems As WinListBox) As String
        On Error GoTo e
        ' The result is set before the list is hidden, so the error handler still returns the text
        ' if hiding or refreshing fails.
        listselect = Trim(lstsalaryitems.Text)

        lstsalaryitems.Visible = False
        lstsalaryitems.Parent.Refresh()
        Exit Function
e:      msglog(Err.Description & " listselect ")
        Return (listselect)
    End Function
    Public Sub checkforaddrow(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, Optional ByVal RowHeight_dntSet As Byte = 0)
        On Error GoTo e
        Dim flg_NoblamisCheck As Boolean
        Dim colz As Integer
        ' The GST variants always set the flag. Other types set it from 2019 onward when column 27
        ' holds the marker.
        If special_sw_name <> "GST" And special_sw_name <> "GSTANNUAL" And UCase(Trim(special_sw_name)) <> "GSTCOMPOSITION" Then
            If ay_First_part >= 2019 And InStr(1, msfg1.TextMatrix(rowsel, 27), "$%FirstcolNR$%", CompareMethod.Text) > 0 Then
                flg_NoblamisCheck = True
            End If
        Else
            flg_NoblamisCheck = True
        End If
        If flg_NoblamisCheck = False Then
            If InStr(1, UCase(msfg1.TextMatrix(rowsel, 19)), "F") > 0 Then
                colz = 3
            Else
                colz = 1
            End If
        Else
            ' Here colz becomes colsel, so the colsel = colz test below always passes.
            If Trim(msfg1.TextMatrix(rowsel, 9)) = "0" Then
                colz = colsel
            Else
                If InStr(1, UCase(msfg1.TextMatrix(rowsel, 19)), "F") > 0 Then
                    colz = 3
                Else
                    colz = 1
                End If
            End If
        End If

        ' Skipping the last row keeps rowsel + 1 inside the grid.
        If colsel = colz And rowsel <> msfg1.Rows - 1 Then
            If Trim(msfg1.TextMatrix(rowsel, colz)) <> "" And Trim(msfg1.TextMatrix(rowsel + 1, colz)) = "" And Trim(msfg1.TextMatrix(rowsel + 1, 9)) = "" Then
                Call addrow(msfg1, RowHeight_dntSet)
                ' If addrow moved the current row, this puts it back on the edited row.
                If msfg1.Row = rowsel + 1 Then msfg1.Row = rowsel
            ElseIf Trim(msfg1.TextMatrix(rowsel, colz)) <> "" And Trim(msfg1.TextMatrix(rowsel + 1, colz)) <> "" And Trim(msfg1.TextMatrix(rowsel, 9)) = "0" And Trim(msfg1.TextMatrix(rowsel + 1, 9)) = "*" Then
                Call addrow(msfg1, RowHeight_dntSet)
                If msfg1.Row = rowsel + 1 Then msfg1.Row = rowsel
            ElseIf Trim(msfg1.TextMatrix(rowsel, colz)) <> "" And Trim(msfg1.TextMatrix(rowsel, 9)) = "0" And Trim(msfg1.TextMatrix(rowsel + 1, 9)) = "*" Then
                Call addrow(msfg1, RowHeight_dntSet)
                If msfg1.Row = rowsel + 1 Then msfg1.Row = rowsel
            End If
            exel_lnk_remov()
            ' Serial numbers are regenerated only for rows whose column 19 contains F.
            If InStr(1, UCase(msfg1.TextMatrix(rowsel, 19)), "F") > 0 Then
                Call gen_SlNo(msfg1, msfg1.TextMatrix(rowsel, 14), 1)
            End If
        End If

        Exit Sub
e:      msglog(Err.Description & " checkforaddrow ")
    End Sub
End Module
