Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

' Members of the advance tax planner window that only its own pieces call.
Partial Friend Class frmextra
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Frames the current row of the grid with the four thin boxes (left, top, bottom, right)
    ''' across the visible columns. A hidden row leaves them as they are; a row scrolled out of
    ''' view hides them.
    ''' </summary>
    Private Sub SetPicturesToCol(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal picL As PictureBox, ByVal picT As PictureBox, ByVal picB As PictureBox, ByVal picR As PictureBox)
        On Error GoTo ErrHandler
        Dim ctr, rowTop, rowHeight, width As Integer
        If msfg1.RowHeight(msfg1.Row) <= 0 Then Exit Sub
        If Not msfg1.RowIsVisible(msfg1.Row) Then
            picL.Visible = False : picT.Visible = False : picB.Visible = False : picR.Visible = False
            Exit Sub
        End If
        ' Grid measures are in twips and control positions in pixels.
        rowTop = VB6.PixelsToTwipsY(msfg1.Top) + msfg1.RowPos(msfg1.Row)
        rowHeight = msfg1.RowHeight(msfg1.Row)
        For ctr = 0 To msfg1.Cols - 1
            If msfg1.ColIsVisible(ctr) Then width = width + msfg1.ColWidth(ctr)
        Next
        If width > VB6.PixelsToTwipsX(msfg1.Width) Then width = VB6.PixelsToTwipsX(msfg1.Width)
        picT.SetBounds(msfg1.Left, VB6.TwipsToPixelsY(rowTop), VB6.TwipsToPixelsX(width), picT.Height)
        picB.SetBounds(msfg1.Left, VB6.TwipsToPixelsY(rowTop + rowHeight), VB6.TwipsToPixelsX(width + 20), picB.Height)
        picL.SetBounds(msfg1.Left, VB6.TwipsToPixelsY(rowTop), picL.Width, VB6.TwipsToPixelsY(rowHeight))
        picR.SetBounds(msfg1.Left + VB6.TwipsToPixelsX(width), VB6.TwipsToPixelsY(rowTop), picR.Width, VB6.TwipsToPixelsY(rowHeight))
        picL.BringToFront() : picT.BringToFront() : picB.BringToFront() : picR.BringToFront()
        picL.Visible = True : picT.Visible = True : picB.Visible = True : picR.Visible = True
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "SetPicturesToCol", False, True)
    End Sub

End Class

' Helpers of the planner that other windows and modules call unqualified.
Partial Module modTB

    ''' <summary>
    ''' The key-by-key side of special_lostfocus_validations: checks a typed key against the
    ''' validation code of the box or cell. A refused key is set to 0 and the text returned (blank
    ''' when there is nothing to say) is shown as a tool tip by the caller. Control keys always
    ''' pass. Amounts (M, N, J, K, B) take digits, one point, commas and a leading minus, and stop
    ''' at the limit of the code; PAN (E) is upper-cased and kept to 5 letters, 4 digits and a
    ''' letter; PIN (G) 6 digits; digits only (I); time (T) hh:mm; W cells take no typing.
    ''' </summary>
    Public Function special_keypress_validations(ByVal txtinput As System.Windows.Forms.TextBox, ByRef KeyAscii As Integer, ByVal ValidType As String, ByVal msfg1 As Object, Optional ByVal FromMainWindow As Boolean = False) As String
        On Error GoTo ErrHandler
        Dim code, ch, newtext, maxlimit, value As String
        Dim k As Integer
        special_keypress_validations = ""
        If KeyAscii < 32 Then Exit Function
        code = UCase(Trim(ValidType))
        If code = "" Then Exit Function
        ch = Chr(KeyAscii)
        newtext = VB.Left(txtinput.Text, txtinput.SelectionStart) & ch & Mid(txtinput.Text, txtinput.SelectionStart + txtinput.SelectionLength + 1)
        Select Case VB.Left(code, 1)
            Case "M", "N", "J", "K", "B"
                If VB.Left(code, 2) = "KT" Or VB.Left(code, 2) = "KS" Or VB.Left(code, 2) = "KA" Then Exit Function
                If Not (ch Like "[0-9]" Or ch = "," Or (ch = "." And InStr(1, txtinput.Text, ".") = 0) Or (ch = "-" And txtinput.SelectionStart = 0 And InStr(1, txtinput.Text, "-") = 0)) Then
                    KeyAscii = 0
                    Exit Function
                End If
                If msfg1 Is Nothing Then Exit Function
                maxlimit = get_maxlimit(msfg1, code)
                If InStr(1, maxlimit, "&") > 0 Then maxlimit = VB.Left(maxlimit, InStr(1, maxlimit, "&") - 1)
                value = Replace(newtext, ",", "")
                If Trim(maxlimit) <> "" AndAlso IsNumeric(maxlimit) AndAlso IsNumeric(value) AndAlso Val(value) > Val(maxlimit) Then
                    KeyAscii = 0
                    special_keypress_validations = "Value should be lesser than or equal to " & maxlimit & "."
                End If
            Case "E"
                KeyAscii = Asc(UCase(ch))
                value = UCase(Replace(newtext, " ", ""))
                For k = 1 To Len(value)
                    If Len(value) > 10 Or Not Mid(value, k, 1) Like IIf(k <= 5 Or k = 10, "[A-Z]", "[0-9]") Then
                        KeyAscii = 0
                        special_keypress_validations = "Invalid PAN. PAN should be of 5 letters, 4 digits and 1 letter (e.g. ABCDE1234F)."
                        Exit For
                    End If
                Next
            Case "G"
                If Not ch Like "[0-9]" Or Len(Replace(newtext, " ", "")) > 6 Then KeyAscii = 0
            Case "I"
                If Not ch Like "[0-9]" Then KeyAscii = 0
            Case "T"
                If Len(code) = 1 Then
                    If Not (ch Like "[0-9]" Or ch = ":") Or Len(newtext) > 5 Then KeyAscii = 0
                Else
                    KeyAscii = Asc(UCase(ch))
                    If Len(Replace(newtext, " ", "")) > 15 Then KeyAscii = 0
                End If
            Case "W"
                KeyAscii = 0
        End Select
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "special_keypress_validations", False, True)
    End Function

    ''' <summary>
    ''' Loads the MIS column definitions (the formula table, Formula or FormulaGST in others.mdb)
    ''' into a grid turned on its side: row 0 holds "AssesseeKey" and then each definition row's
    ''' key (ADTAXCOLORDER, ADTAXFORMULA, ZEROREPLACE, VALIDATION, ...), and from row 1 each row is
    ''' one MIS field: its name in column 0 and its value for each key beside it.
    ''' </summary>
    Public Sub LoadFormualDetailsToGrid(ByVal msfg As AxwingridCAERPV1.Axwingrid)
        On Error GoTo ErrHandler
        Dim rs As New ADODB.Recordset
        Dim r, c As Integer
        rs.Open("Select * from " & Formula_Tbl, conothers, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
        msfg.Clear()
        msfg.Rows = rs.Fields.Count
        msfg.Cols = 1
        For r = 0 To rs.Fields.Count - 1
            msfg.TextMatrix(r, 0) = rs.Fields(r).Name
        Next
        Do While Not rs.EOF
            msfg.Cols = msfg.Cols + 1
            c = msfg.Cols - 1
            For r = 0 To rs.Fields.Count - 1
                If Not IsDBNull(rs.Fields(r).Value) Then msfg.TextMatrix(r, c) = CStr(rs.Fields(r).Value)
            Next
            rs.MoveNext()
        Loop
        rs.Close()
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "LoadFormualDetailsToGrid", False, True)
        close_recordsetcommon(rs, 0, 0, True)
    End Sub

End Module
