' Expands shorthand amounts typed into a text box and writes the total back. A count before C, L
' or T is multiplied by 10,000,000, 100,000 or 1,000, and any trailing digits are added. A minus
' makes the result negative, text starting with = is left alone, and conversion errors are logged
' through msglog.
Imports VB = Microsoft.VisualBasic
Partial Friend Class frmmain
    Inherits System.Windows.Forms.Form

    Sub evalrs(ByRef inp As TextBox)
        On Error GoTo evalerr

        If InStr(1, inp.Text, "=") = 1 Then
            Exit Sub
        End If
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim neg As Boolean
        ' The minus position decides the sign, and parsing continues on the text after it.
        k = InStr(1, inp.Text, "-")
        Dim evalout As Double
        Dim rsdata As String

        If k > 0 Then
            rsdata = Mid(inp.Text, k + 1)
            neg = True
        Else
            neg = False
            rsdata = inp.Text
        End If
        j = InStr(1, rsdata, "T")
        i = InStr(1, rsdata, "L")
        k = InStr(1, rsdata, "C")
        evalout = 0

        If k > 0 Then
            rsdata = Mid(rsdata, 1, k - 1)
            ' A bare letter counts as one, so "C" alone gives 10,000,000; "2C5L3T250" gives
            ' 20,000,000 + 500,000 + 3,000 + 250 = 20,503,250.
            If rsdata = "" Then rsdata = "1"
            evalout = CDbl(rsdata) * 10000000.0#
            If neg = False Then
                rsdata = Mid(inp.Text, k + 1)
            Else
                ' Positions were found after the minus, so +2 maps back into inp.Text when the
                ' minus is its first character.
                rsdata = Mid(inp.Text, k + 2)
            End If
        End If

        If i > 0 Then
            rsdata = Mid(rsdata, 1, InStr(1, rsdata, "L") - 1)
            If rsdata = "" Then rsdata = "1"
            evalout = evalout + CDbl(rsdata) * 100000.0#
            If neg = False Then
                rsdata = Mid(inp.Text, i + 1)
            Else
                rsdata = Mid(inp.Text, i + 2)
            End If
        End If

        If j > 0 Then
            rsdata = Mid(rsdata, 1, InStr(1, rsdata, "T") - 1)
            If rsdata = "" Then rsdata = "1"
            evalout = evalout + CDbl(rsdata) * 1000.0#
            If neg = False Then
                rsdata = Mid(inp.Text, j + 1)
            Else
                rsdata = Mid(inp.Text, j + 2)
            End If
        End If

        If Trim(rsdata) <> "" Then
            evalout = evalout + CDbl(val_clear_coma(rsdata))
        End If

        If neg = True Then
            inp.MaxLength = Len(Str(evalout)) + 1
            If evalout = 0 Then
                inp.Text = evalout
            Else
                inp.Text = "-" & evalout
            End If
        Else
            ' Blank input stays blank rather than becoming 0.
            If Trim(inp.Text) = "" Then
                inp.Text = ""
            Else
                inp.MaxLength = Len(Str(evalout))
                inp.Text = evalout
            End If
        End If

        ' Zero removes the length limit after the result is written.
        inp.MaxLength = 0
        Exit Sub
evalerr:
        msglog(Err.Description & Space(10) & "evalrs", False, True)
    End Sub

End Class
