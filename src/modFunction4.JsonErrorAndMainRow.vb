' Scans grids row by row: one finds an error entry in a flattened JSON grid and copies its
' message, the other selects the first main-grid row matching a prefix and fires key code 122 on
' it. Failures are logged, not raised.
Imports Microsoft.VisualBasic.Compatibility
Imports System.Security.Cryptography
Imports System.Security.Permissions

Partial Module modFunction4

    Private Function checkErorrInjson(ByRef ErrorStr As String, ByRef msfgjsondatarows As winhidegrid) As Boolean
        checkErorrInjson = False
        On Error GoTo merror
        Dim i As Integer
        Dim srcvar As String
        For i = 0 To msfgjsondatarows.Rows - 1
            srcvar = msfgjsondatarows.TextMatrix(i, 0)
            ' A message row also contains the error path, so it only sets the flag here; message
            ' text is taken only from a row reached after the flag is set.
            If checkErorrInjson = False And InStr(1, srcvar, "<{>\<error>", vbTextCompare) > 0 Then
                checkErorrInjson = True
            ElseIf InStr(1, srcvar, "<{>\<error>\<{>\<message>", vbTextCompare) > 0 Then
                ErrorStr = msfgjsondatarows.TextMatrix(i, 3)
                Exit For
            End If
        Next
        Exit Function
merror:
        msglog(Err.Description & Space(10) & "checkErorrInjson", False, True)
    End Function

    Private Function GetgstrSWmainrow(ByVal grVal As String, Optional ByRef SubtableAlreadyEntered As Boolean = False) As Boolean
        On Error GoTo merror
        Dim i As Integer
        Dim GrValue As String
        For i = 1 To frmfbt.msfg1.Rows - 1
            ' A result of 1 means column 8 starts with grVal, ignoring case; an empty grVal
            ' matches every row.
            If InStr(1, frmfbt.msfg1.TextMatrix(i, 8), grVal, vbTextCompare) = 1 Then
                GrValue = frmfbt.msfg1.TextMatrix(i, 17)
                If GrValue <> "" Then
                    frmfbt.msfg1.Row = i
                    frmfbt.msfg1.Col = 1
                    colsel = frmfbt.msfg1.Col
                    rowsel = frmfbt.msfg1.Row
                    If InStr(1, frmfbt.msfg1.TextMatrix(frmfbt.msfg1.Row, 17), "+") > 0 Then
                        ' Only ever set, never cleared, so the caller's value stands without a
                        ' plus sign.
                        SubtableAlreadyEntered = True
                    End If
                    grid_keydown_event(122, 0, frmfbt, frmfbt.msfg1, frmfbt.txtinput)
                    Return True
                End If
            End If
        Next
        ' No qualifying row leaves the result False.
        Exit Function
merror:
        msglog(Err.Description & Space(10) & "GetgstrSWmainrow", False, True)
    End Function


End Module
