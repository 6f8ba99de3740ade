' Returns a comment's text after its first colon, or the whole text if it has no colon, with all
' carriage returns and line feeds removed.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Module modFunction2
    Private Function XL_coment_trim(ByRef comment As String) As String

        On Error GoTo ErrorHandler
        If InStr(1, comment, ":") > 0 Then
            ' Only the first colon splits the text, so "a:b:c" keeps "b:c".
            XL_coment_trim = Replace(Mid(comment, InStr(1, comment, ":") + 1), VB.vbCr, "")
            XL_coment_trim = Replace(XL_coment_trim, VB.vbLf, "")
        Else
            XL_coment_trim = Replace(comment, VB.vbCr, "")
            XL_coment_trim = Replace(XL_coment_trim, VB.vbLf, "")
        End If
        Exit Function
ErrorHandler:
        ' The error is logged and not raised.
        msglog(Err.Description & Space(10) & "XL_coment_trim", False, True)
    End Function

End Module
