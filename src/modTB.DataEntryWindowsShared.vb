Option Strict Off
Option Explicit On
Imports System.Windows.Forms
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

' Members the data-entry windows (frmfbt, frmSal1, frmforms, frmblankforms) share with each other
' and with frmmain and the modules, which call them unqualified, so they live in a module: the
' input/output switch of a cell, the locked pick lists, the multi-select list, undo and redo, the
' error list, the combo pictures, the note of a sub-window and the Excel copy of an import.
Partial Module modTB

    ''' <summary>
    ''' Turns an input/output cell to input ("I") or output ("O"): the state is kept in column 20
    ''' ("±I±^col|I^±I±"), recorded for undo, the cell recoloured, and an output cell recalculated
    ''' (unless AvoidIOProcessFormula is 1). PicOnly only recolours a cell whose state the caller has
    ''' already written.
    ''' </summary>
    Public Sub convert_IO_Click_event(ByVal msfg As AxwingridCAERPV1.Axwingrid, ByVal row As Integer, ByVal col As Integer, ByVal IOType As String, Optional ByVal PicOnly As Boolean = False, Optional ByVal PrevType As String = "")
        On Error GoTo ErrHandler
        Dim curtype As String = ""
        IOType = UCase(Trim(IOType))
        If row < 0 Or row >= msfg.Rows Or col < 1 Or col >= msfg.Cols Then Exit Sub
        If Not IsIOCell(msfg, row, col, curtype) Then Exit Sub
        If Not PicOnly Then
            If curtype = "" Then curtype = "O"
            If curtype = IOType Then Exit Sub
            UndoEventFlag = 1
            AddToUndoGrid(msfg.FindForm, msfg, row, col, curtype, IOType, "IOCONVERSION", True)
            msfg.set_TextMatrix(row, 20, GetOrSetArgValue(msfg.get_TextMatrix(row, 20), "^" & col & "|", "^", "±I±", True, IOType))
            setflags_forfile_edit(False)
            dataentered = True
        End If
        setIOCellColor(msfg, row, col)
        If Not PicOnly And IOType = "O" And AvoidIOProcessFormula <> 1 Then processformula(msfg, row, False, False, False, False, False, False, "", 0)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "convert_IO_Click_event", False, True)
    End Sub

    ''' <summary>
    ''' The text a text box will hold once the key KeyAscii is applied: backspace takes the
    ''' selection or the character before the caret, a printable key replaces the selection.
    ''' </summary>
    Public Function Pre_Text_Change_Event(ByVal txtinput As TextBox, ByVal KeyAscii As Integer) As String
        Dim t As String = txtinput.Text
        Dim s As Integer = txtinput.SelectionStart
        Dim l As Integer = txtinput.SelectionLength
        If KeyAscii = Keys.Back Then
            If l > 0 Then
                t = Left(t, s) & Mid(t, s + l + 1)
            ElseIf s > 0 Then
                t = Left(t, s - 1) & Mid(t, s + 1)
            End If
        ElseIf KeyAscii >= 32 Then
            t = Left(t, s) & ChrW(KeyAscii) & Mid(t, s + l + 1)
        End If
        Return t
    End Function

    ''' <summary>
    ''' A locked list cell takes only text that starts some item of its list (the items of rs for
    ''' the row's category): True when ListText does.
    ''' </summary>
    Public Function LockedListKeyPress(ByVal msfg As AxwingridCAERPV1.Axwingrid, ByVal ListText As String, ByVal rs As ADODB.Recordset, ByVal row As Integer, ByVal col As Integer) As Boolean
        Dim lst As New ListBox
        Try
            selectfromlist(msfg, ListText, lst, rs, row, col)
            Return lst.Items.Count > 0
        Catch ex As Exception
            msglog(ex.Message & Space(10) & "LockedListKeyPress", False, True)
            Return False
        Finally
            lst.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' On leaving a locked list cell: selects in lst the item the text names (the text box's, else
    ''' the cell's; "label: value" counts by its value), or the only item it begins. True when one
    ''' is selected, so that an Enter on the list writes it.
    ''' </summary>
    Public Function LockedListLostfocus(ByVal msfg As AxwingridCAERPV1.Axwingrid, ByVal row As Integer, ByVal col As Integer, ByVal rs As ADODB.Recordset, ByVal txtinput As TextBox, ByVal lst As Object) As Boolean
        On Error GoTo ErrHandler
        Dim txt As String, item As String
        Dim i As Integer, hit As Integer = -1, first As Integer = -1, n As Integer
        txt = IIf(txtinput.Visible, txtinput.Text, msfg.get_TextMatrix(row, col))
        If InStr(txt, ":") > 0 Then txt = Mid(txt, InStr(txt, ":") + 1)
        txt = UCase(Trim(txt))
        If txt = "" Then Exit Function
        If lst.Items.Count = 0 Then selectfromlist(msfg, "", lst, rs, row, col)
        For i = 0 To lst.Items.Count - 1
            item = UCase(Trim(CStr(lst.Items(i))))
            If InStr(item, ":") > 0 And InStr(txt, ":") = 0 Then item = Trim(Mid(item, InStr(item, ":") + 1))
            If item = txt Then hit = i : Exit For
            If item.StartsWith(txt) Then
                n = n + 1
                If first = -1 Then first = i
            End If
        Next
        If hit = -1 And n = 1 Then hit = first
        If hit = -1 Then Exit Function
        lst.SelectedIndex = hit
        LockedListLostfocus = True
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "LockedListLostfocus", False, True)
    End Function

    ''' <summary>
    ''' Shows a window's lock: a locked (finalised) file leaves the cell editor read-only until it is
    ''' unlocked. The lock is the file's, so unlocking frees the editor of every open window.
    ''' </summary>
    Public Sub lockform(ByVal frm As Object, ByVal locked As Boolean)
        On Error Resume Next
        Dim f As Object
        frm.txtinput.ReadOnly = locked
        If Not locked Then
            For Each f In My.Application.OpenForms
                f.txtinput.ReadOnly = False
            Next
        End If
    End Sub

    ''' <summary>
    ''' "" when Value fits the length that its validation code allows (the number in it, e.g. "KT10"
    ''' allows 10, or a formula's result), else the message. Commas and a sign do not count in a
    ''' number; IntegerOnly also leaves out the decimals of a value rounded from Excel.
    ''' </summary>
    Public Function CheckMaxLength(ByVal Validity As String, ByVal Value As String, Optional ByVal IntegerOnly As Boolean = False) As String
        On Error GoTo ErrHandler
        Dim limit As String
        CheckMaxLength = ""
        Validity = UCase(Trim(Validity))
        If Validity = "" Or Trim(Value) = "" Then Exit Function
        limit = get_maxlimit(frmmain.msfg1, Validity)
        If InStr(1, limit, "&") > 0 Then limit = Mid(limit, 1, InStr(1, limit, "&") - 1)
        If Val(limit) <= 0 Then Exit Function
        Value = Trim(Value)
        If InStr(1, "NMJBK", Left(Validity, 1)) > 0 And IsNumeric(Value) Then
            Value = Replace(Replace(Value, ",", ""), "-", "")
            If IntegerOnly And InStr(Value, ".") > 0 Then Value = Left(Value, InStr(Value, ".") - 1)
        End If
        If Len(Value) > Val(limit) Then CheckMaxLength = "Length should not be greater than " & Val(limit) & "."
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "CheckMaxLength", False, True)
    End Function

    ''' <summary>
    ''' Ctrl+K: opens the web address or the file or folder written in the current cell (Source is
    ''' the grid, SourceType 0) or in the text box (SourceType 1).
    ''' </summary>
    Public Sub OpenLinkOrPath(ByVal Source As Object, ByVal SourceType As Integer, ByVal frm As Object)
        On Error GoTo ErrHandler
        Dim s As String, p As Integer
        If SourceType = 0 Then s = Source.get_TextMatrix(Source.Row, Source.Col) Else s = Source.Text
        s = Trim(s)
        For Each key As String In {"http://", "https://", "www."}
            p = InStr(1, s, key, CompareMethod.Text)
            If p > 0 Then
                s = Mid(s, p)
                If InStr(s, " ") > 0 Then s = Left(s, InStr(s, " ") - 1)
                If LCase(Left(s, 4)) = "www." Then s = "http://" & s
                CheckAndShellExecute(frm, "open", s, "", "", 1, False)
                Exit Sub
            End If
        Next
        If s <> "" AndAlso (IO.File.Exists(s) Or IO.Directory.Exists(s)) Then
            CheckAndShellExecute(frm, "open", s, "", "", 1, True)
        Else
            MsgBoxvb6("The cell holds no web address, file or folder to open.", MsgBoxStyle.Information, ProductTitle)
        End If
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "OpenLinkOrPath", False, True)
    End Sub

    ''' <summary>
    ''' Places a window's error list (Fraerr) along the bottom of the window: as wide as the window
    ''' less 200 twips each side, the list inset 100 twips, the buttons kept at the right edge, the
    ''' caption centred and the border shape drawn round the frame.
    ''' </summary>
    Public Sub set_error_frame(ByVal frm As Object, ByVal shape As Object)
        On Error GoTo ErrHandler
        Dim fra As Control = frm.Fraerr
        Dim grd As Control = frm.msfgxmlerr
        Dim ctl As Control
        Dim oldwidth As Integer = fra.Width
        fra.Width = fra.Parent.ClientSize.Width - VB6.TwipsToPixelsX(400)
        fra.Left = VB6.TwipsToPixelsX(200)
        fra.Top = fra.Parent.ClientSize.Height - fra.Height - VB6.TwipsToPixelsY(100)
        grd.Left = VB6.TwipsToPixelsX(100)
        grd.Width = fra.Width - VB6.TwipsToPixelsX(200)
        For Each ctl In fra.Controls
            If TypeOf ctl Is ButtonBase And ctl.Left > oldwidth \ 2 Then ctl.Left = ctl.Left + fra.Width - oldwidth
            If TypeOf ctl Is Label Then ctl.Left = (fra.Width - ctl.Width) \ 2
        Next
        shape.Left = 0
        shape.Top = 0
        shape.Width = fra.Width - 1
        shape.Height = fra.Height - 1
        fra.Visible = True
        fra.BringToFront()
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "set_error_frame", False, True)
    End Sub

    ''' <summary>
    ''' The row of a window's error list that holds the entry selected in the full error or warning
    ''' list (fill_xml_error_grid copies it there, its row column cut after "#"), -1 when none.
    ''' </summary>
    Public Function returnDblClkRow(ByVal msfgxmlerr As AxwingridCAERPV1.Axwingrid, ByVal msfgError_warning As Object) As Integer
        On Error GoTo ErrHandler
        Dim r As Integer, c As Integer, sel As Integer, formrow As Integer
        Dim want As String, have As String
        returnDblClkRow = -1
        If msfgError_warning Is Nothing Then Exit Function
        sel = msfgError_warning.Row
        If sel < 1 Or msfgxmlerr.Rows < 2 Or msfgxmlerr.Cols <> msfgError_warning.Cols Then Exit Function
        formrow = msfgxmlerr.Cols - 4
        For r = 1 To msfgxmlerr.Rows - 1
            For c = 0 To msfgxmlerr.Cols - 1
                want = msfgError_warning.get_TextMatrix(sel, c)
                If c = formrow And InStr(1, want, "#") > 0 Then want = Mid(want, InStr(1, want, "#") + 1)
                have = msfgxmlerr.get_TextMatrix(r, c)
                If Trim(want) <> Trim(have) Then Exit For
            Next c
            If c = msfgxmlerr.Cols Then Return r
        Next r
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "returnDblClkRow", False, True)
    End Function

    ''' <summary>
    ''' On entering a cell of the error list, the whole message of that entry (the column third from
    ''' the end) is given as the list's tooltip, since the column shows only its start.
    ''' </summary>
    Public Sub MSFGXMLerr_EnterCellevent(ByVal frm As Object, ByVal msfgxmlerr As AxwingridCAERPV1.Axwingrid)
        On Error GoTo ErrHandler
        Dim msg As String = ""
        If msfgxmlerr.Row >= msfgxmlerr.FixedRows And msfgxmlerr.Cols > 3 Then msg = Trim(msfgxmlerr.get_TextMatrix(msfgxmlerr.Row, msfgxmlerr.Cols - 3))
        frm.ToolTip1.SetToolTip(msfgxmlerr, msg)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "MSFGXMLerr_EnterCellevent", False, True)
    End Sub

    ''' <summary>
    ''' The multi-select list of heads (Lstfbt): item 0 turns every head on, item 1 clears them all,
    ''' each later item turns its one head (frm.CHKListbox: list index to grid row) on or off by
    ''' column 7. Clearing a head that holds data asks first and erases it with its child table.
    ''' </summary>
    Public Sub Lstfbt_ItemCheck_event(ByVal Index As Integer, ByVal Lstfbt As Object, ByVal msfg As AxwingridCAERPV1.Axwingrid, ByVal txtinput As TextBox, ByVal Fralstfbt As Object, ByVal eventArgs As ItemCheckEventArgs, ByVal frm As Object)
        On Error GoTo ErrHandler
        Dim li, j, i, r, temp, a As Integer
        Dim clrl As Boolean, redraw As Boolean
        Dim insmsg As String = ""
        dataentered = True
        temp = msfg.Row
        setflags_forfile_edit(False)
        If Index < 2 Then
            If eventArgs.NewValue <> CheckState.Checked Then Exit Sub
            li = 2 : j = Lstfbt.Items.Count - 1 : clrl = (Index = 1)
        Else
            li = Index : j = Index
            clrl = (eventArgs.NewValue = CheckState.Unchecked)
        End If
        If Not clrl Then
            For i = li To j
                r = ListRow(frm, i)
                If r >= 0 Then msfg.set_TextMatrix(r, 7, Space(5) & "1")
            Next
            ClearUndoGrid(frm, False, Nothing)
            txtinput.Visible = False
        Else
            For i = li To j
                r = ListRow(frm, i)
                If r < 0 Then Continue For
                If InStr(1, msfg.get_TextMatrix(r, 17), "+") > 1 Or (Trim(msfg.get_TextMatrix(r, 11)) <> "" And Trim(msfg.get_TextMatrix(r, 11)) <> "-" AndAlso isRowhasinput(msfg, r)) Then
                    insmsg = "Data entered in the head will be lost! Do you want to continue?"
                    Exit For
                End If
            Next
            If insmsg <> "" Then
                If MsgBoxvb6(insmsg, MsgBoxStyle.Information + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Erase Data") = MsgBoxResult.No Then
                    eventArgs.NewValue = eventArgs.CurrentValue
                    Lstfbt.Visible = False : Fralstfbt.Visible = False
                    msfg.Row = temp : msfg.Col = 1
                    msfg.Focus()
                    Exit Sub
                End If
            End If
            ClearUndoGrid(frm, False, Nothing)
            redraw = msfg.Redraw
            msfg.Redraw = False
            For i = li To j
                r = ListRow(frm, i)
                If r < 0 Then Continue For
                msfg.set_TextMatrix(r, 7, "0")
                If insmsg <> "" Then
                    no_rwcl_chg = 1
                    If InStr(1, msfg.get_TextMatrix(r, 17), "+") > 0 Then
                        deletechildsubwindow(r, msfg)
                        msfg.Redraw = False
                    ElseIf Trim(msfg.get_TextMatrix(r, 11)) <> "" And Trim(msfg.get_TextMatrix(r, 11)) <> "-" Then
                        inputcells_color_set_or_remove(msfg, r, "REMOVE", True, False)
                    End If
                    no_rwcl_chg = 0
                End If
            Next
            msfg.Redraw = redraw
            ' ItemCheck comes before the list takes the new state, so the count is corrected by it.
            a = Lstfbt.CheckedIndices.Count + IIf(eventArgs.NewValue = CheckState.Checked, 1, -1)
            If Index = 1 Or a = 0 Then txtinput.Visible = False
        End If
        If Index < 2 Or insmsg <> "" Then
            Lstfbt.Visible = False : Fralstfbt.Visible = False
            msfg.Row = temp : msfg.Col = 1
            msfg.Focus()
        End If
        Exit Sub
ErrHandler:
        no_rwcl_chg = 0
        msfg.Visible = True
        msglog(Err.Description & Space(10) & "Lstfbt_ItemCheck_event", False, True)
    End Sub

    ' The grid row that item i of a window's head list stands for (frm.CHKListbox), -1 if none.
    Private Function ListRow(ByVal frm As Object, ByVal i As Integer) As Integer
        Dim map As Generic.Dictionary(Of String, String) = frm.CHKListbox
        If map Is Nothing OrElse Not map.ContainsKey(CStr(i)) Then Return -1
        Return CInt(Val(map(CStr(i))))
    End Function

    ''' <summary>Escape or Enter on the head list closes it and the editor and goes back to the grid.</summary>
    Public Sub Lstfbt_KeyPress_event(ByRef KeyAscii As Integer, ByVal Lstfbt As Object, ByVal txtinput As TextBox, ByVal msfg As AxwingridCAERPV1.Axwingrid, ByVal Fralstfbt As Object)
        On Error GoTo ErrHandler
        If KeyAscii = Keys.Escape Or KeyAscii = Keys.Return Then
            Lstfbt.Visible = False
            Fralstfbt.Visible = False
            txtinput.Visible = False
            msfg.Focus()
        End If
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "Lstfbt_KeyPress_event", False, True)
    End Sub

    ''' <summary>
    ''' Leaving the head list: the editors close and the formulas of its row (row, or the row kept
    ''' in the list's Tag when -1) are worked out again; the grid takes the focus unless AvoidFocus.
    ''' </summary>
    Public Sub Lstfbt_LostFocus_event(ByVal Lstfbt As Object, ByVal msfg As AxwingridCAERPV1.Axwingrid, ByVal txtinput As TextBox, ByVal Fralstfbt As Object, Optional ByVal row As Integer = -1, Optional ByVal AvoidFocus As Boolean = False)
        On Error GoTo ErrHandler
        Dim redraw As Boolean
        Lstfbt.Visible = False
        Fralstfbt.Visible = False
        txtinput.Visible = False
        If row = -1 Then row = CInt(Val(Lstfbt.Tag))
        If row < 0 Or row >= msfg.Rows Then Exit Sub
        redraw = msfg.Redraw
        msfg.Redraw = False
        processformula(msfg, row, False, False, False, False, False, False, "", 0)
        msfg.Redraw = redraw
        msfg.Row = row
        msfg.Col = 1
        If Not AvoidFocus And msfg.FindForm.Visible Then msfg.Focus()
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "Lstfbt_LostFocus_event", False, True)
    End Sub

    ''' <summary>
    ''' Keeps a sub-window's grid in its slot of the main window's array (frmmain.MSFGsw): its size,
    ''' every cell and the row heights (hidden rows stay hidden).
    ''' </summary>
    Public Sub SalGrid_to_ArrayGrid(ByVal msfgSal As AxwingridCAERPV1.Axwingrid, ByVal msfgArray As AxwingridCAERPV1.Axwingrid)
        On Error GoTo ErrHandler
        Dim r As Integer, redraw As Boolean
        redraw = msfgArray.Redraw
        msfgArray.Redraw = False
        GridToGrid(msfgSal, msfgArray, 0, False)
        For r = 0 To msfgSal.Rows - 1
            msfgArray.set_RowHeight(r, msfgSal.get_RowHeight(r))
        Next
        msfgArray.Redraw = redraw
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "SalGrid_to_ArrayGrid", False, True)
    End Sub

    ''' <summary>
    ''' Undoes the last change recorded for frm in MDIItax.MsfgUndo (see AddToUndoGrid): entries
    ''' kept as not to be undone are passed over. A text change opens the editor on its cell with
    ''' the old value and returns True (the caller commits it with Enter); a check box or an
    ''' input/output switch is turned back here. CheckOnly only tells whether there is one;
    ''' AllEntries undoes every entry of the window.
    ''' </summary>
    Public Function UndoEvent(ByVal frm As Object, ByVal msfg As AxwingridCAERPV1.Axwingrid, ByVal txtinput As TextBox, Optional ByVal CheckOnly As Boolean = False, Optional ByVal AllEntries As Boolean = False) As Boolean
        On Error GoTo ErrHandler
        Dim i As Integer
        With MDIItax.MsfgUndo
            Do
                For i = .Rows - 1 To 0 Step -1
                    If .get_TextMatrix(i, 5) = "UNDO" Then Exit For
                Next
                If i < 0 OrElse .get_TextMatrix(i, 7) <> frm.Name Then Exit Do
                If CheckOnly Then Return True
                .set_TextMatrix(i, 5, "REDO")
                If .get_TextMatrix(i, 8) <> "NO" Then
                    UndoEvent = ApplyUndoEntry(msfg, txtinput, i, 3)
                    If Not AllEntries Then Exit Do
                End If
            Loop
            UndoEnableDisable(frm, True, False)
            UndoEnableDisable(frm, .Rows > 0 AndAlso .get_TextMatrix(0, 5) = "UNDO", True)
        End With
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "UndoEvent", False, True)
    End Function

    ''' <summary>
    ''' Redoes the first undone change of frm (the mirror of UndoEvent): the new value of a text
    ''' change goes into the editor on its cell and True is returned for the caller to commit it.
    ''' </summary>
    Public Function RedoEvent(ByVal frm As Object, ByVal msfg As AxwingridCAERPV1.Axwingrid, ByVal txtinput As TextBox) As Boolean
        On Error GoTo ErrHandler
        Dim i As Integer
        With MDIItax.MsfgUndo
            Do
                For i = 0 To .Rows - 1
                    If .get_TextMatrix(i, 5) = "REDO" Then Exit For
                Next
                If i >= .Rows OrElse .get_TextMatrix(i, 7) <> frm.Name Then Exit Do
                .set_TextMatrix(i, 5, "UNDO")
                If .get_TextMatrix(i, 8) <> "NO" Then
                    RedoEvent = ApplyUndoEntry(msfg, txtinput, i, 4)
                    Exit Do
                End If
            Loop
            UndoEnableDisable(frm, True, True)
            UndoEnableDisable(frm, .Rows > 0 AndAlso .get_TextMatrix(.Rows - 1, 5) = "REDO", False)
        End With
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "RedoEvent", False, True)
    End Function

    ' Puts back the value of column ValueCol (3 old, 4 new) of undo entry i on its cell, found by
    ' the row's document id (column 8) and client (column 14). True when the editor holds it.
    Private Function ApplyUndoEntry(ByVal msfg As AxwingridCAERPV1.Axwingrid, ByVal txtinput As TextBox, ByVal i As Integer, ByVal ValueCol As Integer) As Boolean
        Dim r As Integer, col As Integer
        Dim value As String
        col = CInt(Val(MDIItax.MsfgUndo.get_TextMatrix(i, 2)))
        value = MDIItax.MsfgUndo.get_TextMatrix(i, ValueCol)
        For r = 0 To msfg.Rows - 1
            If Trim(msfg.get_TextMatrix(r, 8)) = Trim(MDIItax.MsfgUndo.get_TextMatrix(i, 0)) And Trim(msfg.get_TextMatrix(r, 14)) = Trim(MDIItax.MsfgUndo.get_TextMatrix(i, 1)) Then Exit For
        Next
        If r >= msfg.Rows Or col < 1 Or col >= msfg.Cols Then Return False
        Select Case MDIItax.MsfgUndo.get_TextMatrix(i, 6)
            Case "IOCONVERSION"
                convert_IO_Click_event(msfg, r, col, IIf(Trim(value) = "", "O", value), False, "")
            Case "CHKBOX"
                SwtchChkBox(msfg, r, col, CInt(Val(value)), True)
            Case Else
                msfg.Row = r
                msfg.Col = col
                placetxtinput(msfg, txtinput, r, col)
                txtinput.Text = value
                txtinput.SelectionStart = Len(value)
                changeflag = True
                Return True
        End Select
        Return False
    End Function

    ''' <summary>
    ''' The Excel workbook an import takes its data from: the path that the import window left on
    ''' the clipboard ("±XLPATH±path±XLPATH±", CopyAll gets its "±COPYALL±" value), or the workbook
    ''' of cells copied in Excel (Excel's "Link" clipboard data: "Excel", "folder\[book]sheet",
    ''' "R1C1:R9C5"), with the sheet and the first and last row copied. "" when neither.
    ''' </summary>
    Public Function ValidateExcelCopyForImport(ByRef SheetName As String, ByRef FromRow As Integer, ByRef ToRow As Integer, ByRef CopyAll As String) As String
        On Error GoTo ErrHandler
        Dim clip As String, link As String, area As String
        Dim parts() As String
        Dim data As Object
        Dim p As Integer
        ValidateExcelCopyForImport = ""
        clip = ClipBoardText("ValidateExcelCopyForImport", 0, 0)
        If InStr(1, clip, "±XLPATH±") > 0 Then
            parts = Split(clip, "±XLPATH±")
            If InStr(1, clip, "±COPYALL±") > 0 Then CopyAll = Split(clip, "±COPYALL±")(1)
            Return Trim(parts(1))
        End If
        data = My.Computer.Clipboard.GetData("Link")
        If data Is Nothing Then Exit Function
        If TypeOf data Is IO.MemoryStream Then link = System.Text.Encoding.Default.GetString(CType(data, IO.MemoryStream).ToArray()) Else link = CStr(data)
        parts = Split(link, vbNullChar)
        If UBound(parts) < 2 OrElse UCase(Trim(parts(0))) <> "EXCEL" Then Exit Function
        p = InStr(parts(1), "]")
        If p = 0 Then Exit Function
        SheetName = Mid(parts(1), p + 1)
        area = UCase(parts(2))
        FromRow = CInt(Val(Mid(area, 2)))
        ToRow = IIf(InStr(area, ":R") > 0, CInt(Val(Mid(area, InStr(area, ":R") + 2))), FromRow)
        Return Replace(Left(parts(1), p - 1), "[", "")
ErrHandler:
        msglog(Err.Description & Space(10) & "ValidateExcelCopyForImport", False, False)
    End Function

    ''' <summary>
    ''' Takes a row's column controls off again (see SetControl_Cols): the check boxes of its "C"
    ''' columns, or the pictures of the columns CtrlType lists in column 27.
    ''' </summary>
    Public Sub RemControl_Cols(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal CtrlType As String, ByVal rw As Integer)
        On Error GoTo ErrHandler
        Dim cols As String = "", c As String
        Dim oldRow, oldCol As Integer
        oldRow = msfg1.Row : oldCol = msfg1.Col
        If UCase(CtrlType) = "C" Then
            If Not ThisColHasControl(msfg1.get_TextMatrix(rw, 10), "C", 0, cols, True) Then Exit Sub
        ElseIf Not ThisColHasControl(msfg1.get_TextMatrix(rw, 27), CtrlType, 0, cols, True) Then
            Exit Sub
        End If
        For Each c In Split(cols, ",")
            If Val(c) > 0 And Val(c) < msfg1.Cols Then
                msfg1.Row = rw : msfg1.Col = CInt(Val(c))
                msfg1.CellPicture = ""
            End If
        Next
        msfg1.Row = oldRow : msfg1.Col = oldCol
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "RemControl_Cols", False, True)
    End Sub

    ''' <summary>
    ''' Notes in the file how its data came in (IMPORTED, CONVERTED, 3CD_IMPORTED) and when:
    ''' "#IMPORTEDINFO$status/dd-mmm-yyyy|" in the main grid's cell 1,7.
    ''' </summary>
    Public Sub SaveImportedInfo(ByVal ImportStatus As String)
        On Error GoTo ErrHandler
        frmmain.msfg1.set_TextMatrix(1, 7, GetOrSetArgValue(frmmain.msfg1.get_TextMatrix(1, 7), "#IMPORTEDINFO$", "|", "", True, UCase(Trim(ImportStatus)) & "/" & VB6.Format(Today, "dd-mmm-yyyy")))
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "SaveImportedInfo", False, True)
    End Sub

    ''' <summary>
    ''' Puts the combo picture on every empty pick-list cell of the grid (a "P" column of column 10
    ''' on a data row, as FlexRowCurCellComboPicSet does for one cell), or takes it off with
    ''' bRemoveCombo.
    ''' </summary>
    Public Sub setcombopic(ByVal msfg As AxwingridCAERPV1.Axwingrid, Optional ByVal bRemoveCombo As Boolean = False)
        On Error GoTo ErrHandler
        Dim r, c, oldRow, oldCol As Integer
        Dim cols As String
        Dim redraw As Boolean
        Dim oldflag As Byte = no_rwcl_chg
        oldRow = msfg.Row : oldCol = msfg.Col
        redraw = msfg.Redraw
        msfg.Redraw = False
        no_rwcl_chg = 1
        For r = msfg.FixedRows To msfg.Rows - 1
            If msfg.get_TextMatrix(r, 9) = "*" Or (msfg.get_TextMatrix(r, 9) = "0" And (Trim(msfg.get_TextMatrix(r, 17)) = "" Or Trim(msfg.get_TextMatrix(r, 17)) = "-")) Then
                cols = ""
                If ThisColHasControl(msfg.get_TextMatrix(r, 10), "P", 0, cols, True) Then
                    For Each cs As String In Split(cols, ",")
                        c = CInt(Val(cs))
                        If c > 0 And c < msfg.Cols Then
                            msfg.Row = r : msfg.Col = c
                            If bRemoveCombo Then
                                msfg.CellPicture = ""
                            ElseIf msfg.CellPicture = "" Then
                                msfg.CellPictureAlignment = wingridCAERPV1.FlexPictureAlignmentConstants.flexPicAlignRightCenter
                                msfg.CellPicture = WingridCellPicture(curdir1 & "\Icons\cmb1.ico", 0, 0, 0, 0)
                            End If
                        End If
                    Next
                End If
            End If
        Next
        msfg.Row = oldRow : msfg.Col = oldCol
        no_rwcl_chg = oldflag
        msfg.Redraw = redraw
        Exit Sub
ErrHandler:
        no_rwcl_chg = oldflag
        msfg.Redraw = True
        msglog(Err.Description & Space(10) & "setcombopic", False, True)
    End Sub

    ''' <summary>Takes the combo pictures off the grid (setcombopic with bRemoveCombo).</summary>
    Public Sub removecombopic(ByVal msfg As AxwingridCAERPV1.Axwingrid)
        setcombopic(msfg, True)
    End Sub

    ''' <summary>
    ''' Shows the note of a table ("$%NOTE$%text$%NOTE$%" in cell 0,27) under its grid: the note
    ''' icon and label of the window, the grid made shorter by the label's height, which lbl_Note.Tag
    ''' keeps (twips) for the window to give back on closing. Runs once per opening, when
    ''' Pic_Note.Tag is "READY".
    ''' </summary>
    Public Sub ShowNote(ByVal msfg As AxwingridCAERPV1.Axwingrid)
        On Error GoTo ErrHandler
        Dim frm As Object = msfg.FindForm()
        Dim note As String
        Dim lbl As Label, pic As Control
        Dim h As Integer
        If frm Is Nothing OrElse CStr(frm.Pic_Note.Tag) <> "READY" Then Exit Sub
        lbl = frm.lbl_Note
        pic = frm.Pic_Note
        pic.Tag = ""
        note = Trim(getSpaceColSpecialStringValues(msfg.get_TextMatrix(0, 27), "NOTE", 0))
        If note = "" Then
            lbl.Visible = False
            pic.Visible = False
            Exit Sub
        End If
        lbl.AutoSize = False
        lbl.Text = note
        lbl.Width = msfg.Width - pic.Width - VB6.TwipsToPixelsX(100)
        lbl.Height = TextRenderer.MeasureText(note, lbl.Font, New System.Drawing.Size(lbl.Width, 0), TextFormatFlags.WordBreak).Height + VB6.TwipsToPixelsY(60)
        h = lbl.Height + VB6.TwipsToPixelsY(60)
        msfg.Height = msfg.Height - h
        lbl.Tag = CStr(VB6.PixelsToTwipsY(h))
        If pic.Parent Is msfg.Parent Then
            pic.Left = msfg.Left
            pic.Top = msfg.Top + msfg.Height + VB6.TwipsToPixelsY(30)
            lbl.Left = pic.Left + pic.Width + VB6.TwipsToPixelsX(60)
            lbl.Top = pic.Top
        End If
        pic.Visible = True
        lbl.Visible = True
        lbl.BringToFront()
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "ShowNote", False, True)
    End Sub

    ''' <summary>
    ''' Makes a sub-window's grid tall enough for its visible rows, up to the room below it in its
    ''' frame and at most the main window's height less 3300 twips.
    ''' </summary>
    Public Sub IncreaseSubSubwindowHeight(ByVal msfg As AxwingridCAERPV1.Axwingrid)
        On Error GoTo ErrHandler
        Dim r As Integer, need As Integer, room As Integer
        need = 100
        For r = 0 To msfg.Rows - 1
            If msfg.get_RowHeight(r) > 0 Then need = need + msfg.get_RowHeight(r)
        Next
        room = VB6.PixelsToTwipsY(frmmain.Height) - 3300
        If Not msfg.Parent Is Nothing Then room = Math.Min(room, VB6.PixelsToTwipsY(msfg.Parent.ClientSize.Height - msfg.Top))
        If need > room Then need = room
        If need > VB6.PixelsToTwipsY(msfg.Height) Then msfg.Height = VB6.TwipsToPixelsY(need)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "IncreaseSubSubwindowHeight", False, True)
    End Sub

    ''' <summary>
    ''' The senior-citizen value kept for an individual ("0" below 60, "1" from 60, "2" from 80) by
    ''' the age on RefDate; an age counts from the day before the birthday. Other statuses give "0";
    ''' without a date of birth the form's own choice stands.
    ''' </summary>
    Public Function get_citizen_saveval_basedon_DOB(ByVal frm As Object, ByVal RefDate As String, ByVal DOB As String, ByVal Status As String) As String
        On Error GoTo ErrHandler
        Dim age As Integer
        Dim born, onday As Date
        get_citizen_saveval_basedon_DOB = "0"
        If UCase(Trim(Status)) <> "INDIVIDUAL" Then Exit Function
        If Not IsDate(DOB) Or Not IsDate(RefDate) Then
            get_citizen_saveval_basedon_DOB = get_chkSenior_val_forsave(frm)
            Exit Function
        End If
        born = CDate(DOB)
        onday = CDate(RefDate).AddDays(1)
        age = onday.Year - born.Year
        If onday < born.AddYears(age) Then age = age - 1
        If age >= 80 Then
            get_citizen_saveval_basedon_DOB = "2"
        ElseIf age >= 60 Then
            get_citizen_saveval_basedon_DOB = "1"
        End If
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "get_citizen_saveval_basedon_DOB", False, True)
    End Function

End Module
