' Keeps per-cell formulas on grid rows, filters keystrokes while a formula is typed into the cell
' editor, and copies values computed in a sub-window grid back into the main grid. A row's
' formulas live in column 27 as a chain of "$%F<col>$%<text>$%" entries, which
' ChkIfCellFormulaPrsnt writes and getTxtboxformula reads. Column 11 of a row holds a comma list
' of input columns, which the two checkwhether functions test. Column 31 of a sub-grid row holds
' backslash-separated formulas that subwindowtomain_frm1 evaluates into main-grid columns. Every
' routine logs its errors through msglog instead of raising them.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.Win32
Imports System.Math
Imports Microsoft.VisualBasic.Compatibility
Imports System.Runtime.InteropServices
Imports ADODB
Partial Module modFunction
    ''' <summary>
    ''' Stores, replaces or (with MakeEmpty) removes the formula text for one column in the row's
    ''' column 27. For col 3, a row with no entry gains "$%F3$%=A+B$%", and a later call with "=C"
    ''' rewrites that entry to "$%F3$%=C$%". The trailing "$%" in the marker stops col 1 from
    ''' matching the entry for col 12.
    ''' </summary>
    Public Sub ChkIfCellFormulaPrsnt(ByRef txtContent As String, ByRef msfgMain As AxwingridCAERPV1.Axwingrid, ByRef row As Integer, ByRef col As Integer, Optional ByRef MakeEmpty As Boolean = False)
        On Error GoTo fin
        Dim retval As Integer, temp As String
        temp = msfgMain.TextMatrix(row, 27)
        retval = InStr(1, temp, "$%F" & CStr(col) & "$%")
        ' No entry exists for this column, so one is appended unless the call only asked to clear
        ' it.
        If retval = 0 Then
            If Not MakeEmpty Then
                msfgMain.TextMatrix(row, 27) = msfgMain.TextMatrix(row, 27) & "$%F" & CStr(col) & "$%" & txtContent & "$%"
            End If
            Exit Sub
        End If
        retval = retval + Len("$%F" & CStr(col) & "$%")
        ' The old text runs from just after the marker to the next "$%", so stored text cannot
        ' itself contain "$%".
        temp = Mid(temp, retval, InStr(retval, temp, "$%") - retval)
        If MakeEmpty Then
            ' Replace works on the whole entry (marker, old text, terminator), so neighbouring
            ' entries are untouched.
            temp = Replace(msfgMain.TextMatrix(row, 27), "$%F" & col & "$%" & temp & "$%", "")
            msfgMain.TextMatrix(row, 27) = temp
        Else
            temp = Replace(msfgMain.TextMatrix(row, 27), "$%F" & col & "$%" & temp & "$%", "$%F" & col & "$%" & txtContent & "$%")
            msfgMain.TextMatrix(row, 27) = temp
        End If
        Exit Sub
fin:
        msglog(Err.Description & Space(10) & "ChkIfCellFormulaPrsnt", False, True)
    End Sub
    ''' <summary>
    ''' Reads back the text saved by ChkIfCellFormulaPrsnt for the given column. It returns an empty
    ''' string when the row has no entry for that column or when an error is logged.
    ''' </summary>
    Public Function getTxtboxformula(ByRef msfgMain As AxwingridCAERPV1.Axwingrid, ByRef row As Integer, ByRef col As Integer) As String
        getTxtboxformula = ""
        On Error GoTo fin
        Dim retval As Integer, temp As String
        temp = msfgMain.TextMatrix(row, 27)
        retval = InStr(1, temp, "$%F" & CStr(col) & "$%")
        If retval = 0 Then Exit Function
        retval = retval + Len("$%F" & CStr(col) & "$%")
        getTxtboxformula = Mid(temp, retval, InStr(retval, temp, "$%") - retval)
        Exit Function
fin:
        msglog(Err.Description & Space(10) & "getTxtboxformula", False, True)
    End Function
    ''' <summary>
    ''' KeyPress filter for the grid's cell editor. It returns True while the key belongs to a
    ''' formula starting with "=", and it may set KeyAscii to 0 to drop the key. The module-level
    ''' rowsel and colsel give the current cell.
    ''' </summary>
    Public Function IsCellFormula(ByRef KeyAscii As Integer, ByRef txtinput As System.Windows.Forms.TextBox, ByVal dtype As String, ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef frmname As Object) As Boolean
        On Error GoTo fin
        Dim par_col As Integer
        Dim datactrl As String
        ' Types whose code starts with M, N, J or B never take formulas, and the result stays
        ' False.
        If Mid(VB.Trim(dtype), 1, 1) = "M" Or Mid(VB.Trim(dtype), 1, 1) = "N" Or Mid(VB.Trim(dtype), 1, 1) = "J" Or Mid(VB.Trim(dtype), 1, 1) = "B" Then Exit Function
        If Not UnlockWithMsg(txtinput.FindForm, 0, True, False) Then
            KeyAscii = 0
            Exit Function
        End If
        ' The key column is 1, or 3 when header column 19 contains "F" and column 3 is in the
        ' row's input list in column 11.
        par_col = 1
        If InStr(1, msfg1.TextMatrix(0, 19), "F") > 0 Then
            If InStr(1, "," & msfg1.TextMatrix(rowsel, 11) & ",", ",3,") > 0 Then
                par_col = 3
            End If
        End If
        ' Outside the key column, a formula is refused while the key column is empty. Column 19
        ' (with "USER" removed) may name a prerequisite column as the digit just before "R". For
        ' example, "2R" with colsel 4 refuses while column 2 is blank.
        If colsel <> par_col Then
            If Trim(msfg1.TextMatrix(rowsel, par_col)) = "" Then Exit Function
            If InStr(1, Replace(msfg1.TextMatrix(rowsel, 19), "USER", ""), "R") > 0 Then
                datactrl = Replace(msfg1.TextMatrix(rowsel, 19), "USER", "")
                If InStr(1, datactrl, "R") > 1 AndAlso Val(Mid(datactrl, InStr(1, datactrl, "R") - 1, 1)) < colsel AndAlso Trim(msfg1.TextMatrix(rowsel, Val(Mid(datactrl, InStr(1, datactrl, "R") - 1, 1)))) = "" Then Exit Function
            End If
        End If

        If txtinput.Text <> "" Then
            ' The text does not start with "=". Only "=" typed at caret 0 makes it a formula, and
            ' on frmmain textitemchange can veto this by zeroing KeyAscii.
            If Mid(txtinput.Text, 1, 1) <> "=" Then
                If (KeyAscii = VB.Asc("=")) And (txtinput.SelectionStart = 0) Then
                    If frmname.Name = "frmmain" Then
                        frmmain.textitemchange(KeyAscii, 0)
                        If KeyAscii Then IsCellFormula = True Else Exit Function
                    Else
                        IsCellFormula = True
                        Exit Function
                    End If
                End If
                Exit Function
            End If
            ' The text is already a formula, so a second "=" is dropped. Before the "=", only
            ' Enter, Esc and Backspace pass. Backspace at caret 1 is blocked unless "=" is the
            ' only character.
            IsCellFormula = True
            If KeyAscii = VB.Asc("=") Then
                KeyAscii = 0
            Else
                If txtinput.SelectionStart = 0 Then
                    If (KeyAscii <> VB.Asc(Chr(13))) And (KeyAscii <> VB.Asc(Chr(27))) And (KeyAscii <> Keys.Back) Then KeyAscii = 0
                Else
                    If txtinput.SelectionStart = 1 Then
                        If KeyAscii = Keys.Back And Len(txtinput.Text) > 1 Then KeyAscii = 0
                    End If
                End If
            End If
        Else
            ' In an empty editor only "=" starts a formula, with the same frmmain veto as above.
            If KeyAscii <> VB.Asc("=") Then Exit Function

            If frmname.Name = "frmmain" Then
                frmmain.textitemchange(KeyAscii, 0)
                If KeyAscii Then IsCellFormula = True Else Exit Function
            Else
                IsCellFormula = True
                Exit Function
            End If
            Exit Function
        End If
        ' One formula may mix only + and -, or only *, / and %. With "=12+" in the box, "*" is
        ' dropped; with "=12*", "-" is dropped.
        If KeyAscii = VB.Asc("+") Or KeyAscii = VB.Asc("-") Or KeyAscii = VB.Asc("*") Or KeyAscii = VB.Asc("/") Or KeyAscii = VB.Asc("%") Then
            If KeyAscii = VB.Asc("+") Or KeyAscii = VB.Asc("-") Then
                If InStr(1, txtinput.Text, "*") > 0 Or InStr(1, txtinput.Text, "/") > 0 Or InStr(1, txtinput.Text, "%") > 0 Then KeyAscii = 0 : Exit Function
            ElseIf KeyAscii = VB.Asc("*") Or KeyAscii = VB.Asc("/") Or KeyAscii = 37 Then
                If InStr(1, txtinput.Text, "+") > 0 Or InStr(1, txtinput.Text, "-") > 0 Then KeyAscii = 0 : Exit Function
            End If
        Else
            ' Enter, Esc and Backspace leave KeyAscii unchanged and return False. Any other
            ' non-digit key is dropped.
            If (KeyAscii = VB.Asc(Chr(13))) Or (KeyAscii = VB.Asc(Chr(27))) Or KeyAscii = VB.Asc(Chr(8)) Then
                IsCellFormula = False
                Exit Function
            Else
                If Not IsNumeric(Chr(KeyAscii)) Then
                    KeyAscii = 0
                    Exit Function
                End If
            End If
        End If
        ' Keys are dropped once the editor's right edge comes within 40 units of the form width.
        If (txtinput.Left + txtinput.Width) >= (frmname.Width - 40) Then
            KeyAscii = 0
            Exit Function
        End If
        ' An accepted digit or operator sets the module flags that mark the cell as edited.
        traverseflag = False
        changeflag = True
        Exit Function
fin:
        msglog(Err.Description & Space(10) & "IsCellFormula", False, True)
    End Function
    Public Sub SubwindowValToMain(ByRef RowColStr As String, ByRef gridVal As String)
        On Error GoTo fin
        Dim reqRow As Integer, reqcol As Integer
        Dim strTemp As String, rowStr As String, strVariableName As String
        strTemp = Mid(RowColStr, InStr(1, RowColStr, "(") + 1, InStrRev(RowColStr, ")") - InStr(1, RowColStr, "(") - 1)
        strVariableName = Mid(RowColStr, 2, InStr(1, RowColStr, "(") - 2)
        Select Case UCase(strVariableName)
            Case "PUT"
                ' The split uses the last "IN", so a row name containing "IN" still parses.
                ' Without "@", or when the search returns 0, reqRow is 0 and nothing is written.
                rowStr = Mid(strTemp, 1, InStrRev(strTemp, "IN") - 1)
                If InStr(1, rowStr, "@") > 0 Then reqRow = searchforindex(frmmain.msfg1, Mid(rowStr, 2), 0, 0, False, 0, "")
                reqcol = CShort(Mid(strTemp, InStrRev(strTemp, "IN") + 2))
                If reqRow Then frmmain.msfg1.TextMatrix(reqRow, reqcol) = gridVal
        End Select
        Exit Sub
fin:
        msglog(Err.Description & " SubwindowValToMain ", False, True)
    End Sub
    ''' <summary>
    ''' Copies sub-grid results into a main-grid row in two stages: first a label suffix in column
    ''' 1, then formula values from column 31 of first_row. With delsub set, the targets are blanked
    ''' instead. It returns the value of the combined formula after "|" in column 31, or an empty
    ''' string.
    ''' </summary>
    Public Function subwindowtomain_frm1(ByRef msfgMain As AxwingridCAERPV1.Axwingrid, ByRef MsfgSub As AxwingridCAERPV1.Axwingrid, _
   ByVal row As Integer, ByVal col As Integer, Optional ByRef delsub As Boolean = False, Optional ByRef first_row As Integer = 0) As String
        On Error GoTo fin
        Dim rowstr As String, reptcol As Integer, nextgrid As Integer
        nextgrid = first_row
        ' With first_row > 0, the scan stays inside the group of rows that share first_row's
        ' column 0 text. Only the first row flagged "S" in column 10 is used.
        While nextgrid <= MsfgSub.Rows - 1
            If first_row > 0 Then If UCase(VB.Trim(MsfgSub.TextMatrix(nextgrid, 0))) <> UCase(VB.Trim(MsfgSub.TextMatrix(first_row, 0))) Then Exit While
            If InStr(1, UCase(MsfgSub.TextMatrix(nextgrid, 10)), "S") > 0 Then
                reptcol = 1
                If InStr(1, MsfgSub.TextMatrix(nextgrid, reptcol), ":") > 0 Then
                    rowstr = Trim(Mid(MsfgSub.TextMatrix(nextgrid, reptcol), InStr(1, MsfgSub.TextMatrix(nextgrid, reptcol), ":") + 1))
                Else
                    rowstr = Trim(MsfgSub.TextMatrix(nextgrid, reptcol))
                End If
                If delsub Then rowstr = ""
                ' Two leading spaces act as a separator. Main "Rent: old" with sub "Tenant: ABC"
                ' gives rowstr "  ABC" and main "Rent: ABC". Without ":", text from the first
                ' double space on is replaced, so "Rent  old" becomes "Rent  ABC".
                If Trim(rowstr) <> "" Then rowstr = "  " & rowstr Else rowstr = "  "

                If Trim(msfgMain.TextMatrix(row, 1)) <> "" Then
                    If InStr(1, msfgMain.TextMatrix(row, 1), ":") > 0 Then
                        msfgMain.TextMatrix(row, 1) = Trim(Mid(msfgMain.TextMatrix(row, 1), 1, InStr(1, msfgMain.TextMatrix(row, 1), ":"))) & Mid(rowstr, 2)
                    Else
                        If InStr(1, msfgMain.TextMatrix(row, 1), "  ") > 0 Then
                            msfgMain.TextMatrix(row, 1) = Trim(Mid(msfgMain.TextMatrix(row, 1), 1, InStr(1, msfgMain.TextMatrix(row, 1), "  ") - 1)) & rowstr
                        Else
                            msfgMain.TextMatrix(row, 1) = msfgMain.TextMatrix(row, 1) & rowstr
                        End If
                    End If
                End If
                Exit While
            End If
            nextgrid = nextgrid + 1
        End While
        Dim strdet As String, i As Integer, j As Integer
        ' When ay_First_part is 2015 or later, subwindowtomain_common performs the formula stage
        ' instead.
        If ay_First_part >= 2015 Then Return subwindowtomain_common(msfgMain, MsfgSub, row, col, delsub, first_row, True)
        i = 1
        strdet = Trim(Trim(MsfgSub.TextMatrix(first_row, 31)))
        Dim strlen As Integer, str1 As String, start As Integer, strend As Integer, fld_col As Integer
        strlen = Len(strdet)
        j = 1
        ' Walks backslash-separated segments, each running from one "\" to the next or to the end.
        ' "\A+B^4\-\C" with col 5 writes A+B to column 4, skips "-" and writes C to column 5. Text
        ' before the first "\" is skipped unless the string has no "\" at all.
        For i = i To strlen
            start = InStr(i, strdet, "\") + 1
            strend = InStr(start, strdet, "\")
            If strend = 0 Then strend = strlen + 1
            str1 = Trim(Mid(strdet, start, strend - start))
            If InStr(1, str1, "^") > 0 Then
                ' The target column is read before any "|" suffix is cut, so "^n" works on either
                ' side of "|". Val stops at the first non-digit.
                fld_col = Val(Trim(Mid(str1, InStr(1, str1, "^") + 1)))
            Else
                fld_col = col
            End If
            If str1 <> "" And str1 <> "-" Then
                frow = 0
                If InStr(1, str1, "|") > 0 Then str1 = Trim(Mid(str1, 1, InStr(1, str1, "|") - 1))

                If InStr(1, str1, "^") > 0 Then
                    reptcol = Val(Trim(Mid(str1, InStr(1, str1, "^") + 1)))
                    str1 = Trim(Mid(str1, 1, InStr(1, str1, "^") - 1))
                Else
                    reptcol = fld_col
                End If
                ' Numeric results are formatted with currformat, and other results are written as
                ' text.
                If delsub Then rowstr = "" Else rowstr = get_result_from_formula(MsfgSub, str1)
                If IsNumeric(rowstr) Then
                    msfgMain.TextMatrix(row, reptcol) = currformat(rowstr, True, "", False, False)
                Else
                    msfgMain.TextMatrix(row, reptcol) = rowstr
                End If
            End If
            If strend = 0 Then Exit For
            ' This jumps to the closing backslash. The Next step lands on it, and that backslash
            ' opens the next segment.
            i = strend - 1
            j = j + 1
        Next
        'for subformula combined
        If InStr(1, MsfgSub.TextMatrix(first_row, 31), "|") > 0 Then
            ' Text after the first "|" is a combined formula over the sub grid, and its result
            ' becomes the return value.
            str1 = Trim(Mid(Trim(MsfgSub.TextMatrix(first_row, 31)), InStr(1, Trim(MsfgSub.TextMatrix(first_row, 31)), "|") + 1))
            rowstr = get_result_from_formula(MsfgSub, str1)
            If Trim(rowstr) <> "" Then
                subwindowtomain_frm1 = rowstr
            Else
                subwindowtomain_frm1 = ""
            End If
        Else
            subwindowtomain_frm1 = ""
        End If
        Exit Function
fin:
        msglog(Err.Description & " subwindowtomain_frm1 ", False, True)
    End Function
    ''' <summary>
    ''' Private wrapper that forwards to CommonObj and logs any error.
    ''' </summary>
    Private Sub effecttothersubwindows(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal row As Integer)
        On Error GoTo fin
        CommonObj.effecttothersubwindows(msfg1, row)
        Exit Sub
fin:
        msglog(Err.Description & " effecttothersubwindows ", False, True)
    End Sub
    ''' <summary>
    ''' Returns cl when it appears in the row's comma list in column 11, and -1 otherwise. Wrapping
    ''' the list in commas forces whole-number matches: for "1,3,15", cl 3 gives 3 and cl 5 gives
    ''' -1. After a logged error the result is 0.
    ''' </summary>
    Public Function checkwhetherinputposition(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal rw As Integer, ByVal cl As Integer) As Integer
        On Error GoTo fin
        Dim str1 As String
        str1 = Trim(msfg1.TextMatrix(rw, 11))
        If InStr(1, "," & str1 & ",", "," & cl & ",") > 0 Then checkwhetherinputposition = cl Else checkwhetherinputposition = -1
        Exit Function
fin:
        msglog(Err.Description & " checkwhetherinputposition ", False, True)
    End Function
    ''' <summary>
    ''' Has three outcomes. It returns -1 when cl is not in column 11, cl when it is listed and an
    ''' acceptance rule below holds, and 0 otherwise.
    ''' </summary>
    Public Function checkwhetherinputexists(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal rw As Integer, ByVal cl As Integer) As Integer
        On Error GoTo fin
        Dim str1 As String, cntr As Integer, retval As Integer
        Dim str_start As Integer, str_end As Integer
        str1 = Trim(msfg1.TextMatrix(rw, 11))
        retval = InStr(1, "," & str1 & ",", "," & cl & ",")
        If retval > 0 Then
            ' retval is the position of the comma in the padded list, which equals cl's start in
            ' the unpadded list. The token read here is therefore cl itself.
            str_start = InStrRev(str1, ",", retval)
            If str_start = 0 Then
                str_start = 1
            Else
                str_start = str_start + 1
            End If
            str_end = InStr(str_start, str1, ",")
            If str_end = 0 Then
                str_end = Len(str1) + 1
            Else
                str_end = str_end
            End If
            cntr = CShort(Trim(Mid(str1, str_start, str_end - str_start)))
            ' cl is accepted when it is column 1, when GST_Software is 1 with special_sw_name GST,
            ' GSTANNUAL or GSTCOMPOSITION, when ay_First_part is 2019 or later and column 27 holds
            ' "$%FirstcolNR$%" (case ignored), or when column 1 is non-empty.
            If cntr = 1 Then Return cntr
            If GST_Software = 1 And (special_sw_name = "GST" Or special_sw_name = "GSTANNUAL" Or UCase(Trim(special_sw_name)) = "GSTCOMPOSITION") Then Return cntr
            If ay_First_part >= 2019 And InStr(1, msfg1.TextMatrix(rw, 27), "$%FirstcolNR$%", CompareMethod.Text) > 0 Then Return cntr

            If cntr <> 1 And Trim(msfg1.TextMatrix(rw, 1)) <> "" Then Return cntr
        Else
            checkwhetherinputexists = -1
            Exit Function
        End If
        Exit Function
fin:
        msglog(Err.Description & " checkwhetherinputexists ", False, True)
    End Function

End Module
