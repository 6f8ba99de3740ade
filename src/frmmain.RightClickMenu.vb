' Handles the right-click menu and item deletion on the main grid msfg1, and places the
' lstsalaryitems drop-down list. The five menu handlers each pass msfg1 and the tag "MAIN" to a
' modFunction helper and send any error to msglog. textitemchange looks at a key code and the
' current cell (rowsel, colsel). It either refuses the key, or, after a Yes/No prompt that import
' modes and flags can skip, clears the row's item and any linked subwindow grid in MSFGsw. It then
' reruns processformula and refocuses txtinput. displaylistbox puts lstsalaryitems under the
' current cell, flips or shrinks it to stay inside the grid, widens it to its longest entry and
' gives it focus.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class frmmain
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
#End Region

    Public Sub mnurccopy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnurccopy.Click
        'replacement of copy
        On Error GoTo ErrHand
        modFunction.rightclick_copy_row(Me.msfg1, "MAIN", 0, False)
        Exit Sub
' Errors are not rethrown. The description, ten spaces and the handler name go to msglog, and the
' menu action just ends.
ErrHand:
        Call msglog(Err.Description & Space(10) & "mnurccopy_Click", False, True)
    End Sub

    Public Sub mnurcdelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnurcdelete.Click
        'replacement of delete
        On Error GoTo ErrHand
        modFunction.rightclick_delete_row(Me.msfg1, "MAIN")
        Exit Sub
ErrHand:
        Call msglog(Err.Description & Space(10) & "mnurcdelete_Click", False, True)
    End Sub

    Public Sub mnurcinsert_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnurcinsert.Click
        'replacement of insert
        On Error GoTo ErrHand
        modFunction.rightclick_insert_row(msfg1, "MAIN", 0, 0, False, False)
        Exit Sub
ErrHand:
        Call msglog(Err.Description & Space(10) & "mnurcinsert_Click", False, True)
    End Sub

    Public Sub mnurccut_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnurccut.Click
        'replacement of cut
        On Error GoTo ErrHand
        modFunction.rightclick_cut_row(msfg1, "MAIN")
        Exit Sub
ErrHand:
        Call msglog(Err.Description & Space(10) & "mnurccut_Click", False, True)
    End Sub

    Public Sub mnurcpaste_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnurcpaste.Click
        'replacement of paste
        On Error GoTo ErrHand
        modFunction.rightclick_paste_row(Me.msfg1, "MAIN", 0, False)
        Exit Sub
' Beyond logging, a failed paste also empties the form-level pastestr and pastecheck, so they are
' not left filled for a later paste.
ErrHand:
        pastestr = ""
        pastecheck = ""
        Call msglog(Err.Description & Space(10) & "mnurcpaste_Click", False, True)
    End Sub

    ''' <summary>
    ''' key is ByRef. Every path that refuses the keystroke sets it to 0 before returning, so the
    ''' caller sees 0. delautocreatesubtbl other than 0, or importall of 5 or 13, skips the edit
    ''' guards and the confirmation prompts.
    ''' </summary>
    Sub textitemchange(ByRef key As Integer, Optional ByVal delautocreatesubtbl As Byte = 0)
        On Error GoTo ErrHand
        Dim subwndselrow As Integer
        Dim msg As String
        Dim ret As Boolean
        Dim tempstr As String
        Dim cntr As Integer
        Dim resp As Byte
        Dim subwindocellbackcolor As Integer
        Dim DefaultCheck As String
        Dim valoffset As Integer
        If delautocreatesubtbl = 0 And Not importall = 5 And Not importall = 13 Then
            ' In column 1 of a row whose column 17 holds "+" and whose column 1 holds ":", only
            ' key 8 (Backspace) passes. Any other key is zeroed.
            If colsel = 1 And InStr(1, msfg1.get_TextMatrix(rowsel, 17), "+") > 0 And InStr(1, msfg1.get_TextMatrix(rowsel, 1), ":") > 0 Then
                If key <> 8 Then
                    key = 0
                    Exit Sub
                End If
            End If
            ' And binds tighter than Or, so this reads as (not GST and column 20 has "$%SW$%") or
            ' (GST and column 20 has "$%SWGST$%").
            If Not GST_Software = 1 And InStr(1, msfg1.get_TextMatrix(rowsel, 20), "$%SW$%") > 0 Or GST_Software = 1 And InStr(1, msfg1.get_TextMatrix(rowsel, 20), "$%SWGST$%") > 0 Then
                If InStr(1, msfg1.get_TextMatrix(rowsel, 17), "+") > 0 Then
                    ' The last character of column 11 is read as a column number, so "…5" blocks
                    ' column 5 as well as column 1. A non-digit there raises an error that ErrHand
                    ' logs.
                    If colsel = 1 Or colsel = CShort(Mid(msfg1.get_TextMatrix(rowsel, 11), Len(msfg1.get_TextMatrix(rowsel, 11)))) Then
                        key = 0
                        Exit Sub
                    End If
                End If
            End If
        End If

        ' For a row whose column 16 has "C\" or "E\" and whose column 9 is "0", next_add becomes
        ' column 16, a space and column 14. This happens when the next row's column 9 is "0" and
        ' the key is not 32, or when it is "*" and the key is not 46, 8 or 32.
        If (InStr(1, Trim(msfg1.get_TextMatrix(rowsel, 16)), "C\") > 0 Or InStr(1, Trim(msfg1.get_TextMatrix(rowsel, 16)), "E\") > 0) And Trim(msfg1.get_TextMatrix(rowsel, 9)) = "0" Then
            If (Trim(msfg1.get_TextMatrix(rowsel + 1, 9)) = "0" And key <> 32) Or (Trim(msfg1.get_TextMatrix(rowsel + 1, 9)) = "*" And key <> 46 And key <> 8 And key <> 32) Then
                next_add = msfg1.get_TextMatrix(rowsel, 16) & " " & msfg1.get_TextMatrix(rowsel, 14)
            End If
        End If

        ' valoffset is the 1-based position of "+" in the trimmed column 17, or 0 if there is
        ' none. It picks the prompt text and later locates the subwindow number after the "+". For
        ' "AB+3", valoffset is 3 and the number is Val("3") = 3.
        valoffset = InStr(1, Trim(msfg1.get_TextMatrix(rowsel, 17)), "+")
        placetxtflag = False
        If valoffset = 0 Then
            msg = "Do you want to delete this item?"
        Else
            msg = "Do you want to delete the subtable?" & vbCrLf & "If you delete you will lose the data entered in subtable"
        End If
        DefaultCheck = modFunction4.DefaultListCheck(msfg1, rowsel, 1, 0)
        If (UCase(Trim(DefaultCheck)) = "LIST" Or importall = 5 Or importall = 13) And colsel = 1 Then
            ' ret is Boolean, so 1 stores True. Only interactive editing, with no import mode and
            ' no delautocreatesubtbl, leads to a prompt.
            If (Not importall = 5 And Not importall = 13) And delautocreatesubtbl = 0 Then
                ret = 1
            Else
                ret = 0
            End If
            If ret Then
                ' For a plain item, text after the first double space may be typed freely. With "A
                ' B" the gap is at 2, so Backspace at caret 3 reaches the prompt, while caret 4
                ' returns with key unchanged.
                If (InStr(1, LTrim(Me.txtinput.Text), "  ") <= (Len(LTrim(Me.txtinput.Text)) - 1) And txtinput.SelectionStart >= InStr(1, LTrim(Me.txtinput.Text), "  ") + 1) And valoffset = 0 Then
                    If Not (Me.txtinput.SelectionStart = (InStr(1, LTrim(Me.txtinput.Text), "  ") + 1) And key = System.Windows.Forms.Keys.Back) Then
                        Exit Sub
                    End If
                End If

                ' When the cell holds ":" and the row has no "+", only Backspace at caret 0
                ' reaches the prompt.
                If InStr(1, msfg1.get_TextMatrix(rowsel, colsel), ":") > 0 And InStr(1, UCase(Trim(msfg1.get_TextMatrix(rowsel, 17))), "+") = 0 Then
                    If Not (Me.txtinput.SelectionStart = 0 And key = System.Windows.Forms.Keys.Back) Then
                        Exit Sub
                    End If
                End If
                ' DefaultButton2 makes No the default answer. resp holds the vbYes or vbNo result
                ' as a Byte.
                resp = MsgBoxvb6(msg, MsgBoxStyle.Critical + MsgBoxStyle.YesNo + vbDefaultButton2, "Delete item ")
            Else
                resp = vbYes
            End If
            ' On No the key is dropped, the double-space separator is added back if it is missing,
            ' the caret goes to the end, and the hidden input box is refocused on the same cell.
            If resp = vbNo Then
                key = 0
                If InStr(1, LTrim(Me.txtinput.Text), "  ") = 0 Then
                    Me.txtinput.Text = Me.txtinput.Text & "  "
                    Me.txtinput.SelectionStart = Len(LTrim(Me.txtinput.Text)) + 2
                End If
                Me.txtinput.SelectionStart = Len(LTrim(Me.txtinput.Text))
                Me.txtinput.Visible = False
                modTB.focusinputcell(Me.msfg1, Me.txtinput, rowsel, colsel, False)
                Exit Sub
            Else
                placetxtflag = True
                txtinput.Text = ""
                Me.txtinput.Visible = False
                placetxtflag = False
                ' On Yes, DefaultListCheck is called with mode 2, columns 6 and 7 are emptied and
                ' column 34 is set to "-".
                modFunction4.DefaultListCheck(Me.msfg1, rowsel, 1, 2)
                msfg1.set_TextMatrix(rowsel, 6, "")
                msfg1.set_TextMatrix(rowsel, 7, "")
                msfg1.set_TextMatrix(rowsel, 34, "-")
                ' The loop clears cells through Col and Text on the grid's current Row. A cell
                ' whose back colour equals subwindowcreatdedindication turns white, and its column
                ' is kept in subwindocellbackcolor (the last match wins). That cell also sets
                ' column 15 to "A,N".
                For cntr = 1 To totalsubwindowcolumns
                    Me.msfg1.Col = cntr
                    Me.msfg1.Text = ""
                    If System.Drawing.ColorTranslator.ToOle(msfg1.CellBackColor) = subwindowcreatdedindication Then
                        subwindocellbackcolor = cntr
                        msfg1.CellBackColor = System.Drawing.Color.White
                        Me.txtinput.BackColor = System.Drawing.Color.White
                        msfg1.set_TextMatrix(rowsel, 15, "A,N")
                    End If
                Next cntr
                Me.msfg1.Row = rowsel
                Me.msfg1.Col = 1
                Me.msfg1.CellPictureAlignment = wingridCAERPV1.FlexPictureAlignmentConstants.flexAlignTopRightLashcell
                Me.msfg1.CellPicture = ""
                If valoffset > 0 Then
                    subwndselrow = Val(Mid(Trim(Me.msfg1.get_TextMatrix(rowsel, 17)), valoffset + 1))
                End If

                If subwndselrow > 0 Then
                    ' When header cell (0,27) contains "$%MOREDETINXL$%", matched without regard
                    ' to case, column 17 of rowselmain is saved first. The subwindow grid is then
                    ' passed to erasesubwindowinputs and subwindowtomain before MSFGsw.Unload
                    ' removes it.
                    If InStr(1, Me.msfg1.get_TextMatrix(0, 27), "$%MOREDETINXL$%", CompareMethod.Text) > 0 Then
                        Call modFunction4.MoreDetSwXlDet_Save2Top10Rows((Me.msfg1.get_TextMatrix(rowselmain, 17)), "", True)
                    End If
                    modTB.erasesubwindowinputs(Me.MSFGsw(subwndselrow), False)
                    Call subwindowtomain(Me.msfg1, Me.MSFGsw(subwndselrow), Me.msfg1.Row, subwindocellbackcolor, True, 0)
                    msfg1.set_TextMatrix(msfg1.Row, subwindocellbackcolor, "")
                    Me.MSFGsw.Unload((subwndselrow))
                    modFunction3.setflags_forfile_edit(False)
                End If
                ' rowsel is read back from msfg1.Row after these calls. Column 17 then gets "-",
                ' so the row no longer points at a subwindow.
                rowsel = msfg1.Row
                msfg1.set_TextMatrix(rowsel, 17, "-")

                ' Processformula_calledproc names this caller only for the duration of the
                ' processformula call and is then reset to "".
                modFunction3.Processformula_calledproc = "frmmaintextitemchange1"
                modFunction.processformula(msfg1, rowsel, False, False, False, False, False, False, "", 0)
                modFunction3.Processformula_calledproc = ""

                ' After the formulas run, blank rows are removed, the input cell is refocused,
                ' txtContent is emptied and the keystroke is consumed.
                modTB.removeblankrow(msfg1, True, False, 0, False)
                modTB.focusinputcell(msfg1, txtinput, rowsel, colsel, False)
                txtContent = ""
                key = 0
                Exit Sub
            End If
        ElseIf valoffset > 0 And colsel = CShort(Mid(msfg1.get_TextMatrix(rowsel, 11), Len(msfg1.get_TextMatrix(rowsel, 11)))) Then
            If (SwRowNumLoopIndx = 0 And Not importall = 5 And Not importall = 13) And delautocreatesubtbl = 0 Then
                resp = MsgBoxvb6(msg, MsgBoxStyle.DefaultButton2 + MsgBoxStyle.YesNo + MsgBoxStyle.Critical, "Subwindow")
            Else
                resp = vbYes
            End If
            If resp = vbYes Then
                If valoffset > 0 Then
                    subwndselrow = Val(Mid(Trim(Me.msfg1.get_TextMatrix(rowsel, 17)), valoffset + 1))
                End If
                If subwndselrow > 0 Then
                    placetxtflag = True
                    txtinput.Text = ""
                    placetxtflag = False
                    txtinput.ReadOnly = False
                    modFunction3.setflags_forfile_edit(False)
                    Me.msfg1.Row = rowsel
                    Me.msfg1.Col = colsel
                    For cntr = 1 To totalsubwindowcolumns
                        Me.msfg1.Col = cntr
                        If System.Drawing.ColorTranslator.ToOle(msfg1.CellBackColor) = subwindowcreatdedindication Then
                            subwindocellbackcolor = cntr
                            ' Unlike the list branch, the indicator colour stays when the
                            ' checkfordatavalidity result starts with "L" or "W".
                            tempstr = checkfordatavalidity(Me.msfg1.get_TextMatrix(rowsel, 11), Me.msfg1.get_TextMatrix(rowsel, 15), Me.msfg1.Col)
                            If Mid(Trim(tempstr), 1, 1) <> "L" And Mid(Trim(tempstr), 1, 1) <> "W" Then
                                msfg1.CellBackColor = System.Drawing.Color.White
                                Me.txtinput.BackColor = System.Drawing.Color.White
                            End If
                        End If
                    Next cntr
                    If InStr(1, Me.msfg1.get_TextMatrix(0, 27), "$%MOREDETINXL$%", CompareMethod.Text) > 0 Then
                        Call modFunction4.MoreDetSwXlDet_Save2Top10Rows((Me.msfg1.get_TextMatrix(rowselmain, 17)), "", True)
                    End If
                    modTB.erasesubwindowinputs(Me.MSFGsw(subwndselrow), False)
                    Call subwindowtomain(Me.msfg1, Me.MSFGsw(subwndselrow), Me.msfg1.Row, subwindocellbackcolor, True, 0)
                    msfg1.set_TextMatrix(msfg1.Row, subwindocellbackcolor, "")
                    txtContent = ""
                    Me.MSFGsw.Unload((subwndselrow))
                    rowsel = msfg1.Row
                    Me.msfg1.Col = colsel
                    ' Column 17 is cut back to the text before "+", so "AB+3" becomes "AB", and
                    ' column 1 gets subwindowindicationpicture again. UndoEventFlag is then set to
                    ' 2.
                    If InStr(1, msfg1.get_TextMatrix(rowsel, 17), "+") > 0 Then
                        msfg1.set_TextMatrix(rowsel, 17, Trim(Mid(Trim(msfg1.get_TextMatrix(rowsel, 17)), 1, InStr(1, Trim(msfg1.get_TextMatrix(rowsel, 17)), "+") - 1)))
                        msfg1.Col = 1
                        msfg1.CellPictureAlignment = wingridCAERPV1.FlexPictureAlignmentConstants.flexAlignTopRightLashcell
                        msfg1.CellPicture = WingridCellPicture(subwindowindicationpicture, 0, 0, 0, 0)
                    End If
                    UndoEventFlag = 2
                End If
            Else
                ' On No only the key is zeroed. processformula and the refocus below still run.
                key = 0
            End If

            modFunction3.Processformula_calledproc = "frmmaintextitemchange2"
            modFunction.processformula(msfg1, rowsel, False, False, False, False, False, False, "", 0)
            modFunction3.Processformula_calledproc = ""

            modTB.focusinputcell(msfg1, txtinput, rowsel, colsel, False)

        End If
        ' placetxtflag is cleared on each path that reaches this line. Earlier Exit Sub returns
        ' skip it.
        placetxtflag = False
        Exit Sub
ErrHand:
        Call msglog(Err.Description & Space(10) & "textitemchange_EH", False, True)
    End Sub

    Public Sub displaylistbox()
        'places the listbox on main form and handles the containment in window
        'when user selects a transaction code while editing response file
        'see KeyDown event of the column
        On Error GoTo ErrGoLbl
        Dim wdth As Integer
        Dim cntr As Integer

        ' The list is placed only while importall is 0.
        If importall <> 0 Then Exit Sub
        ' The Cell* properties are in twips and Top, Left, Width and Height are in pixels, hence
        ' the VB6 conversions. The first placement is directly under the current cell.
        lstsalaryitems.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Me.msfg1.Top) + msfg1.CellTop + msfg1.CellHeight)
        lstsalaryitems.Left = VB6.TwipsToPixelsX(msfg1.CellLeft)
        lstsalaryitems.Width = VB6.TwipsToPixelsX(msfg1.CellWidth)
        ' If the list runs past the grid bottom, it flips above the cell with a 25-twip gap when
        ' its full height fits there. Otherwise it shrinks by 100 twips at a time to fit the
        ' larger side. Example: cell top 1500, cell height 250, grid 3000, list 2000. The room
        ' above (1500) is at least the room below (1250), so the list shrinks to 1500 and sits
        ' above.
        If (VB6.PixelsToTwipsY(lstsalaryitems.Top) + VB6.PixelsToTwipsY(lstsalaryitems.Height)) > (VB6.PixelsToTwipsY(Me.msfg1.Top) + VB6.PixelsToTwipsY(Me.msfg1.Height)) Then
            If VB6.PixelsToTwipsY(lstsalaryitems.Height) <= msfg1.CellTop Then
                lstsalaryitems.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Me.msfg1.Top) + msfg1.CellTop - VB6.PixelsToTwipsY(lstsalaryitems.Height) - 25)
                lstsalaryitems.Left = VB6.TwipsToPixelsX(msfg1.CellLeft)
            Else
                If msfg1.CellTop >= (VB6.PixelsToTwipsY(Me.msfg1.Height) - (msfg1.CellTop + msfg1.CellHeight)) Then
                    Do Until VB6.PixelsToTwipsY(lstsalaryitems.Height) <= msfg1.CellTop
                        lstsalaryitems.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(lstsalaryitems.Height) - 100)
                    Loop
                    lstsalaryitems.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Me.msfg1.Top) + msfg1.CellTop - VB6.PixelsToTwipsY(lstsalaryitems.Height) - 25)
                Else
                    Do Until VB6.PixelsToTwipsY(lstsalaryitems.Height) <= (VB6.PixelsToTwipsY(Me.msfg1.Top) + VB6.PixelsToTwipsY(Me.msfg1.Height) - VB6.PixelsToTwipsY(lstsalaryitems.Top))
                        lstsalaryitems.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(lstsalaryitems.Height) - 100)
                    Loop
                End If
            End If
        End If

        ' pictooltip takes the list's font so txtsettings can measure each item in twips. The
        ' widest value wins.
        If lstsalaryitems.Items.Count > 0 Then
            Me.pictooltip.Font = VB6.FontChangeName(Me.pictooltip.Font, Me.lstsalaryitems.Font.Name)
            Me.pictooltip.Font = VB6.FontChangeSize(Me.pictooltip.Font, Me.lstsalaryitems.Font.SizeInPoints)
            Me.pictooltip.Font = VB6.FontChangeBold(Me.pictooltip.Font, Me.lstsalaryitems.Font.Bold)
            Me.pictooltip.Font = VB6.FontChangeItalic(Me.pictooltip.Font, Me.lstsalaryitems.Font.Italic)
            Me.pictooltip.Font = VB6.FontChangeName(Me.pictooltip.Font, Me.lstsalaryitems.Font.Name)
            wdth = VB6.PixelsToTwipsX(lstsalaryitems.Width)
            For cntr = 0 To lstsalaryitems.Items.Count - 1
                If (modFunction3.txtsettings((lstsalaryitems.Items.Item(cntr).ToString), pictooltip, False, True)) > wdth Then
                    wdth = (modFunction3.txtsettings((lstsalaryitems.Items.Item(cntr).ToString), pictooltip, False, True))
                End If
            Next cntr
            ' Only a wider result is applied. It is padded by 350 twips when there are more than 9
            ' items, otherwise by 100, and capped at the grid width minus the cell's left edge.
            If wdth > VB6.PixelsToTwipsX(lstsalaryitems.Width) Then
                If lstsalaryitems.Items.Count > 9 Then
                    wdth = wdth + 350
                Else
                    wdth = wdth + 100
                End If
                If wdth > (VB6.PixelsToTwipsX(Me.msfg1.Width) - msfg1.CellLeft) Then
                    wdth = (VB6.PixelsToTwipsX(Me.msfg1.Width) - msfg1.CellLeft)
                End If
                lstsalaryitems.Width = VB6.TwipsToPixelsX(wdth)
            End If
        End If

        ' An empty list is never shown. Otherwise txtinput stays visible, the list comes to the
        ' front, and dontgolostfocus is set before the list takes focus.
        If lstsalaryitems.Items.Count > 0 Then
            txtinput.Visible = True
            lstsalaryitems.BringToFront()
            lstsalaryitems.Visible = True
            dontgolostfocus = True
            lstsalaryitems.Focus()
        End If
        Exit Sub
ErrGoLbl:
        Call msglog(Err.Description & Space(10) & "displaylistbox", False, True)
    End Sub

End Class
