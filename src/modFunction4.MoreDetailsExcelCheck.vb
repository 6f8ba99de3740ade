' Checks that an Excel workbook linked to a sub-window carries the expected marker, year and
' version values, and turns clipboard text into a two-dimensional array. ValidateMoreDetails_Excel
' finds the sub-window grid and takes a tag value from its cell (0,27). It compares that value
' with cells on the INTER sheet and reports each kind of failure through a Removelink code.
' CopyFrmClipboardToArr splits clipboard text into rows and tab-separated cells and fills a
' 1-based array, reading marked cells back from the worksheet.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports Scripting.FileSystemObject
Partial Module modFunction4
    Function ValidateMoreDetails_Excel(ByRef xlapp As Object, ByRef xlWB As Object, ByRef BookOpen As Boolean, ByVal subwindowname As String, Optional ByVal AvoidMsg As Boolean = False, Optional ByRef msfg1 As AxwingridCAERPV1.Axwingrid = Nothing, Optional ByRef Removelink As Integer = 0) As Boolean
        On Error GoTo getErr

        Dim tagvalue As String, i As Integer, j As Integer, temp_last_mf As String = ""
        Dim k As Integer, Last_MF As String
        Dim xlSH As Object = Nothing
        tagvalue = ""
        ' Stays 0 only on success; the failures below set it to 1 through 4.
        Removelink = 0
        Dim fstrow, lstrow As Integer
        fstrow = 0
        lstrow = frmmain.msfg1.Rows - 1
        ' Column 17 holds "name+index"; for example "Details+3" gives i=7, name "Details" and grid
        ' MSFGsw(3).
        If cur_frmArrayIndex = -1 Then
            For j = fstrow To lstrow
                i = InStr(1, frmmain.msfg1.get_TextMatrix(j, 17), "+") - 1
                If i > 0 Then
                    If UCase(Trim(Mid(frmmain.msfg1.get_TextMatrix(j, 17), 1, i))) = UCase(Trim(subwindowname)) Then
                        i = CShort(Mid(frmmain.msfg1.get_TextMatrix(j, 17), i + 2))
                        msfg1 = frmmain.MSFGsw(i)
                        Exit For
                    End If
                End If
                i = 0
            Next
        End If
        If Not msfg1 Is Nothing Then
            ' Keeps the text between the first and last "$%V$%"; for example "a$%V$%12$%V$%"
            ' yields "12".
            If InStr(1, msfg1.get_TextMatrix(0, 27), "$%V$%", CompareMethod.Text) > 0 Then
                tagvalue = msfg1.get_TextMatrix(0, 27)
                k = InStr(1, tagvalue, "$%V$%", CompareMethod.Text)
                tagvalue = Mid(tagvalue, k + Len("$%V$%"))
                tagvalue = Mid(tagvalue, 1, InStrRev(tagvalue, "$%V$%", , CompareMethod.Text) - 1)
            End If
        End If

        Dim Sheetname As String
        Sheetname = "INTER"
        If XlSheetExists(xlSH, xlWB, Sheetname, True) Then
            ' xlSH is read here only after the existence check succeeds.
            Last_MF = Trim(xlSH.Cells(1, 1).value)
            temp_last_mf = getArgColVal(subwindowname, Trim(xlSH.Cells(1, 6).value))
        Else
            Last_MF = ""
        End If


        ' A missing sheet leaves Last_MF empty, so it fails here before xlSH is used again.
        If Last_MF <> "$WinSaralXtraDetXl$" Then
            If Not AvoidMsg Then MsgWelrezo("1532", "", "", "")
            Removelink = 1
            Return False
        End If

        ' The first four characters of D1 must equal ay_First_part. The tag is then compared with
        ' the value derived from F1: lower gives code 3, higher gives code 4, equal passes. Val
        ' turns non-numeric text into 0.
        If Val(Mid(Trim(xlSH.Cells(1, 4).value), 1, 4)) <> ay_First_part Then
            If Not AvoidMsg Then MsgWelrezo("1530", "dest_ay", Mid(AssYear, 3, 2) & "-" & Mid(AssYear, 8, 2), "")
            Removelink = 2
            Return False
        ElseIf Val(tagvalue) < Val(temp_last_mf) Then
            If Not AvoidMsg Then
                MsgWelrezo("1535", "", "", "")
            End If
            Removelink = 3
            Return False
        ElseIf Val(tagvalue) > Val(temp_last_mf) Then
            If Not AvoidMsg Then
                MsgWelrezo("1537", "", "", "")
            End If
            Removelink = 4
            Return False
        End If

        Return True
        Exit Function
' Errors are logged and the function falls through, returning the Boolean default False.
getErr:
        msglog(Err.Description & Space(10) & "ValidateMoreDetails_Excel", False, True)
    End Function

    Sub CopyFrmClipboardToArr(ByVal clipboard_text As String, ByRef target_array(,) As Object, ByRef xlSH As Object, Optional ByRef xlCopyStartRow As Integer = 1, Optional ByRef XlCopyStartCol As Integer = 1)
        On Error GoTo getErr

        Dim colseperationSingleFrm As String = New String("#"c, 255)

        Dim i, j As Integer, temp_arr() As String, ubound_col As Integer, col_exceed As Boolean
        Dim temp_clp_arr() As String = Split(clipboard_text, vbCrLf)
        Dim ubound_row As Integer

        ' Empty text gives -1, so no rows are copied.
        If clipboard_text = "" Then
            ubound_row = -1
        Else
            ubound_row = UBound(temp_clp_arr)
        End If

        ' The text after the final CRLF is skipped, since the loop stops one short of the last
        ' segment.
        For j = LBound(temp_clp_arr) To ubound_row - 1
            temp_arr = Split(temp_clp_arr(j), vbTab)

            If temp_clp_arr(j) = "" Then
                ubound_col = -1
            Else
                ubound_col = UBound(temp_arr)
            End If

            If col_exceed = False Then
                ' Sized once, from the first row's column count; index 0 is left unused because
                ' cells are stored from 1.
                ReDim target_array(ubound_row, UBound(temp_arr) + 1)
                col_exceed = True
            End If

            For i = 0 To ubound_col
                If InStr(1, temp_arr(i), colseperationSingleFrm, CompareMethod.Text) > 0 Then
                    ' Offset by the start cell; for example j=0 and i=2 with start (1,1) read cell
                    ' (1,3).
                    temp_arr(i) = xlSH.Cells(xlCopyStartRow + j, XlCopyStartCol + i).value
                End If

                ' Collapses each run of three double quotes into one.
                temp_arr(i) = Replace(temp_arr(i), """""""", """")
                target_array(j + 1, i + 1) = temp_arr(i)
            Next
        Next
        Exit Sub
getErr:
        msglog(Err.Description & Space(10) & "CopyFrmClipboardToArr", False, True)
    End Sub

End Module
