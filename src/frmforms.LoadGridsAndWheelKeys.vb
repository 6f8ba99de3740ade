' Builds the form's stack of data grids from a field-definition table and handles mouse-wheel and
' keyboard input for the form. loadform1 reads field names in index order, opens each field's rows
' and fills one grid per field: the first grid already exists and later ones are loaded as new
' control-array members. It then hides "+" rows and colours input rows. mswheel fills
' WHEEL_SCROLL_LINES from the system setting, and frmforms_MouseWheel reads it to move VScroll1.
' Key handlers map shortcuts to toolbar clicks and clear the ByRef KeyCode, and key-downs from the
' error grid are passed to FormKeyDownEvent.
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.Text.UnicodeEncoding
Imports System.Text.Encoding

Partial Friend Class frmforms
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills MSFGform1(0..n) with one grid per distinct field name found in the table returned by
    ''' frmforms_table_get. form1_loading_flag and swLoading are set to 1 while it runs, and every
    ''' exit path puts them back to 0.
    ''' </summary>
    Public Sub loadform1()
        Dim rstdatfrmforms As New ADODB.Recordset
        Dim rsdis As New ADODB.Recordset
        Dim array_index, i As Integer
        Dim ref_fieldname As String
        Dim msfgs As AxwingridCAERPV1.Axwingrid
        ref_fieldname = "" : Dim ChkSts_retFlag As Boolean
        On Error GoTo loadform1_Error
        Dim tabl_name As String
        form1_loading_flag = 1
        Dim where_clause As String = "" : Dim chk_2Chk As Byte
        ' ChkSts_retFlag is set by frmforms_table_get and decides whether rows are filtered by
        ' status.
        tabl_name = frmforms_table_get("DATA", ChkSts_retFlag)
        Dim category As String
        i = 0
        rsdis.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        ' chk_2Chk is 1 only around each recordset open or close, so the error handler can tell a
        ' failed database call from any other failure.
        chk_2Chk = 1
        If ref_table_name = "" Then
            If ChkSts_retFlag Then
                ' Matches rows whose comma-delimited status list contains the current status, or
                ' whose status is "-", blank or null. The clause is kept in where_clause because
                ' the per-field query below reuses it.
                where_clause = "(instr(1,'" & Encrypt(",", 0) & "'+status+'" & Encrypt(",", 0) & "','" & Encrypt("," & CurStatus_Char & ",", 0) & "',1)>0 or trim(status)='" & Encrypt("-", 0) & "' or trim(status)='' or isnull(status)=true)"
                rsdis.Open("select fieldname from " & tabl_name & " where " & where_clause & " order by index", ConOtherAY, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic, -1)
            Else
                rsdis.Open("select fieldname from " & tabl_name & " order by index", ConOtherAY, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic, -1)
            End If
        Else
            ' With a reference table, rows are kept only if their forms column holds the form name
            ' from its fifth character on, between commas. For example, Mid$("FORM3CD", 5) gives
            ' "3CD".
            rsdis.Open("select fieldname from " & tabl_name & " where instr(1,forms,'" & Encrypt("," & Mid$(frmforms_form_name, 5) & ",", 0) & "')>0 order by index", ConOtherAY, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic, -1)
        End If
        ' No field rows: from year part 2024 on, the details are logged and the connection is
        ' reopened. In every case the method tidies up and leaves without building any grid.
        If rsdis.EOF = True Or rsdis.BOF = True Then
            If ay_First_part >= 2024 Then
                SpecialErrorMsgLog("loadfrm1 If rsdis.EOF = True Or rsdis.BOF = True Then", "loadfrm11", "tabl_name =" & tabl_name & ", CurStatus_Char=" & CurStatus_Char & ", ref_table_name=" & ref_table_name & ",frmforms_form_name=" & frmforms_form_name, Nothing, True, False, False, False, -1)
                close_and_open_con_again("loadform1", "", chk_2Chk, 4, Nothing, False, False, True, "")
            End If
            rsdis.Close() : rsdis = Nothing : rstdatfrmforms = Nothing : form1_loading_flag = 0
            Exit Sub
        End If
        chk_2Chk = 0
        rsdis.MoveFirst()
        rstdatfrmforms.CursorLocation = ADODB.CursorLocationEnum.adUseClient

        ' msfgs is the source grid that form1_getrowsofcategory reads rows from. It is item 2 of
        ' the MDI grids for FORM3CD and item 1 for every other form.
        If UCase(Trim(frmforms_form_name)) = "FORM3CD" Then
            msfgs = MDIItax.MSFGFRM1.Item(2)
        Else
            msfgs = MDIItax.MSFGFRM1.Item(1)
        End If
        Dim childexpcollapse As Boolean = True
        swLoading = 1
        Do While Not rsdis.EOF
            If Not IsDBNull(rsdis.Fields("fieldname").Value) AndAlso Trim(rsdis.Fields("fieldname").Value) <> "" Then
                ' A field name equal to the previous one is skipped, so consecutive repeated rows
                ' produce only one grid.
                If ref_fieldname <> Trim(rsdis.Fields("fieldname").Value) Then
                    ref_fieldname = Trim(rsdis.Fields("fieldname").Value)
                    chk_2Chk = 1
                    If ref_table_name = "" Then
                        If ChkSts_retFlag Then
                            rstdatfrmforms.Open("select * from " & tabl_name & " where fieldname='" & Replace(ref_fieldname, "'", "''") & "' and " & where_clause, ConOtherAY, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic, -1)
                        Else
                            rstdatfrmforms.Open("select * from " & tabl_name & " where fieldname='" & Replace(ref_fieldname, "'", "''") & "'", ConOtherAY, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic, -1)
                        End If
                    Else
                        rstdatfrmforms.Open("select * from " & tabl_name & " where fieldname='" & Replace(ref_fieldname, "'", "''") & "' and instr(1,forms,'" & Encrypt("," & Mid$(frmforms_form_name, 5) & ",", 0) & "')>0", ConOtherAY, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic, -1)
                    End If
                    chk_2Chk = 0
                    If Not rstdatfrmforms.EOF Then
                        ' i counts the grids built so far. Grid 0 already exists, so only later
                        ' grids are loaded, renamed and shown with their fold picture. i advances
                        ' only when a field returns rows, so the grid indexes have no gaps.
                        If i <> 0 Then
                            MSFGform1.Load(i)
                            MSFGform1(i).Name = getArrayGridname(MSFGform1(i).Name, i)
                            MSFGform1(i).Visible = True
                            picFoldUnfold.Load(i)
                            picFoldUnfold(i).Visible = True
                        End If

                        ' Sorting by index makes MoveFirst land on the lowest-index row, and
                        ' subtomain is read from that row.
                        rstdatfrmforms.Sort = "index asc"
                        rstdatfrmforms.MoveFirst()
                        ' Decrypts subtomain and takes the number before its first backslash as
                        ' the count of sub-window columns. For example, a decrypted value starting
                        ' "7\" gives 7.
                        totalsubwindowcolumns = Val(Trim(Mid$(Trim(Encrypt(rstdatfrmforms.Fields("subtomain").Value, 1)), 1, InStr(1, Trim(Encrypt(rstdatfrmforms.Fields("subtomain").Value, 1)), "\") - 1)))
                        ' For year part 2015 on, up to 5 sub-columns give 35 columns, and more
                        ' give 36 plus the excess: 7 gives 36 + 2 = 38. Earlier years use 35 plus
                        ' the excess over 3: 7 gives 39.
                        If ay_First_part >= 2015 Then
                            If totalsubwindowcolumns <= 5 Then
                                MSFGform1(i).Cols = 35
                            Else
                                MSFGform1(i).Cols = 36 + (totalsubwindowcolumns - 5)
                            End If
                        Else
                            MSFGform1(i).Cols = 35 + (totalsubwindowcolumns - 3)
                        End If
                        MSFGform1(i).Rows = 1
                        ' Redraw is switched off while subformdetails fills the grid and then set
                        ' back to its previous value, not forced on.
                        Dim Redraw_temp As Boolean = MSFGform1(i).Redraw
                        MSFGform1(i).Redraw = False
                        subformdetails(MSFGform1(i), rstdatfrmforms, 0, False, False, False, False)
                        MSFGform1(i).Redraw = Redraw_temp
                        form1_grid_settings(MSFGform1(i))
                        ' Cell (0,16) holds the category. It is swapped for the field name while
                        ' rows of the category are fetched, restored for processformulasub, and
                        ' then set to the field name for good. The order matters because each step
                        ' reads that cell.
                        category = MSFGform1(i).TextMatrix(0, 16)
                        MSFGform1(i).TextMatrix(0, 16) = ref_fieldname
                        MSFGform1(i).set_RowHeight(MSFGform1(i).Rows - 1, 10)
                        If childexpcollapse Then
                            form1_getrowsofcategory(MSFGform1(i), msfgs, False, Me)
                        End If
                        MSFGform1(i).TextMatrix(0, 16) = category
                        processformulasub(MSFGform1(i), 0, False)   ''to set value as zero for empty auto rows before removing.

                        MSFGform1(i).TextMatrix(0, 16) = ref_fieldname

                        ' Inserts a blank spacer row of height 10 at the top. Every row moves down
                        ' by one, and the scan below starts at 0 so the new row is included.
                        MSFGform1(i).AddItem("", 0)
                        MSFGform1(i).set_RowHeight(0, 10)

                        Dim row_inc_no As Integer = 0
                        ' Tag ends up holding the highest number that follows "+" in column 0. For
                        ' example, "X+4" and "Y+9" leave Tag at 9. Those "+" rows are hidden with
                        ' height 0.
                        MSFGform1(i).Tag = ""
                        For array_index = 0 To MSFGform1(i).Rows - 1
                            If InStr(1, MSFGform1(i).TextMatrix(array_index, 0), "+") = 0 Then
                                ' A row without "+" in column 0 but with "+" in column 17 is an
                                ' input row and gets the input-cell colour.
                                If InStr(1, MSFGform1(i).TextMatrix(array_index, 17), "+") > 0 Then
                                    Call inputcells_color_set_or_remove(MSFGform1(i), array_index, "SET", False, True)
                                End If
                            Else
                                row_inc_no = Val(Mid$(MSFGform1(i).TextMatrix(array_index, 0), InStr(1, MSFGform1(i).TextMatrix(array_index, 0), "+") + 1))
                                If row_inc_no > Val(MSFGform1(i).Tag) Then MSFGform1(i).Tag = row_inc_no
                                MSFGform1(i).set_RowHeight(array_index, 0)
                            End If
                        Next
                        checkForEmptyRows(MSFGform1(i), False)
                        i = i + 1
                    Else
                        ' A field that returned no rows is logged from year part 2024 on. No grid
                        ' is built for it and i does not advance.
                        If ay_First_part >= 2024 Then
                            SpecialErrorMsgLog("loadfrm1  If rsnew.EOF = False Then Else  ", "loadfrm12", "ref_table_name=" & ref_table_name & ", frmforms_form_name=" & frmforms_form_name & ", tabl_name=" & tabl_name & ",keyval=" & ref_fieldname, Nothing, True, False, False, False, -1)
                            close_and_open_con_again("loadform1", "loadform1 If rsnew.EOF = False Then Else", 0, 4, Nothing, False, False, True, "")
                        End If
                    End If
                    chk_2Chk = 1
                    rstdatfrmforms.Close() : chk_2Chk = 0
                End If
            End If
            rsdis.MoveNext()
        Loop
        swLoading = 0 : msfgs = Nothing
        ' State 1 means the recordset is still open.
        If rstdatfrmforms.State = 1 Then rstdatfrmforms.Close()
        rstdatfrmforms = Nothing : rsdis.Close() : rsdis = Nothing : form1_loading_flag = 0
        Exit Sub
loadform1_Error:
        swLoading = 0 : form1_loading_flag = 0
        ' chk_2Chk is 1 only while a recordset is being opened or closed, so a failure there
        ' closes the open file through CloseTelvanix; an error anywhere else is only logged.
        If chk_2Chk = 1 Then
            msglog(Err.Description & Space(10) & "loadform1", False, True)
            CloseTelvanix(True, """" & curfile & """", True)
        Else
            msglog(Err.Description & Space(10) & "loadform1", False, True)
        End If
        ' Both recordsets are closed through the common helper in the error path, whichever step
        ' failed.
        close_recordsetcommon(rsdis, 0, 0, True) : close_recordsetcommon(rstdatfrmforms, 0, 0, True)
    End Sub

    ''' <summary>
    ''' Reads the system's wheel-scroll lines into WHEEL_SCROLL_LINES and falls back to 3 when the
    ''' value is below 1. The wheel handler divides this value by 3.
    ''' </summary>
    Private Sub mswheel(ByVal Target As Form)
        Dim ReturnValue As Integer
        On Error GoTo err1
        ReturnValue = SystemParametersInfo(SPI_GETWHEELSCROLLLINES, 0, WHEEL_SCROLL_LINES, 0)
        If WHEEL_SCROLL_LINES < 1 Then WHEEL_SCROLL_LINES = 3
        Exit Sub
err1: msglog(Err.Description & Space(10) & "mswheel", False, True)
    End Sub

    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        Try
            ' Ctrl+Tab returns False, so it is not taken as a command key here and goes on to
            ' normal key handling.
            If keyData = (System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Tab) Then Return False ''reset shortcut on challan page.
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "Challan_ProcessCmdKey", False, True)
        End Try
    End Function

    Private Sub VScroll1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles VScroll1.ValueChanged
        Try
            ' Passes the new scrollbar value to VScroll1_Change, which does the actual
            ' repositioning.
            VScroll1_Change(VScroll1.Value)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "VScroll1_ValueChanged", False, True)
        End Try
    End Sub

    ''' <summary>
    ''' Moves VScroll1 by the wheel direction times WHEEL_SCROLL_LINES / 3. The wheel is ignored
    ''' while the input-editor child window is active.
    ''' </summary>
    Private Sub frmforms_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel
        On Error GoTo err1
        If e.Delta = 0 Then Exit Sub
        If inchildwindow Then Exit Sub
        Dim lMouseWheelSize, lNewValue As Integer
        lMouseWheelSize = WHEEL_SCROLL_LINES
        ' With 3 lines, a delta of +120 gives 1 * 3 / 3 = 1, so the value drops by 1 and the view
        ' scrolls up. With 6 lines it moves by 2.
        lNewValue = VScroll1.Value - Int(e.Delta / Math.Abs(e.Delta) * lMouseWheelSize / 3)
        If lNewValue < 0 Then lNewValue = 0
        ' Maximum - LargeChange + 1 is the highest value a user can reach by scrolling, so the
        ' wheel stops at the same place the thumb does.
        If lNewValue > VScroll1.Maximum - VScroll1.LargeChange + 1 Then lNewValue = VScroll1.Maximum - VScroll1.LargeChange + 1
        VScroll1.Value = lNewValue
        Exit Sub
err1: msglog(Err.Description & Space(10) & "frmforms_MouseWheel", False, True)
    End Sub


    ''' <summary>
    ''' Shift is a bit mask: 1 is Shift, 2 is Ctrl and 4 is Alt. Shortcuts that act set KeyCode,
    ''' which is passed by reference, to 0, so the caller gets the key back as handled.
    ''' </summary>
    Public Sub FormKeyDownEvent(ByRef KeyCode As Integer, ByRef Shift As Integer)
        On Error GoTo err1
        Dim Value, Category As String
        ' Ctrl+Tab and Ctrl+Shift+Tab are swallowed here.
        If KeyCode = System.Windows.Forms.Keys.Tab And (Shift = 2 Or Shift = 3) Then
            KeyCode = 0
            Shift = 0
        ElseIf KeyCode = System.Windows.Forms.Keys.F12 And Shift = 0 Then
            ' F12 does nothing while an import, a TDS export or multi-cell auto processing is
            ' counted as running.
            If importall > 0 OrElse ExportDataToTDS > 0 OrElse Mult_cell_Auto_proc > 0 Then Exit Sub
            If msfg_fbt.Visible Then
                ' With the child editor open, F12 checks for an added row and confirms the editor.
                ' If the form is no longer loaded afterwards, KeyCode is cleared.
                checkforaddrow(msfg_fbt, 0) : picok_Click(picok, New System.EventArgs()) : Value = "Frmforms"
                Category = ""
                If Not IsFormLoaded(Value, Category) Then
                    KeyCode = 0
                End If
            End If
        ElseIf KeyCode = System.Windows.Forms.Keys.R And Shift = 2 Then
            frmmain.mnucalculator_Click()
        ElseIf KeyCode = Asc("Z") And Shift = 2 Then
            KeyCode = 0 : frmFormsUndoEvent()
        ElseIf KeyCode = Asc("Y") And Shift = 2 Then
            KeyCode = 0 : frmFormsRedoEvent()
        ElseIf KeyCode = Asc("O") And (Shift And 4) > 0 Then '' overlap code
            ''call from Code_Grid_KeyDown Module
        ElseIf KeyCode = Asc("D") And (Shift And 4) > 0 Then
            If inchildwindow Then
                picdelete_Click(picdelete, New System.EventArgs()) ''delete_input_cell_remarks
            End If
        ElseIf KeyCode = System.Windows.Forms.Keys.F9 And Shift = 0 Then
            ' F9 and F8 act unless the child editor is both visible and active. Each clicks its
            ' toolbar button only when that button is enabled, and the button is found by key
            ' through toolbar_index.
            If Not (msfg_fbt.Visible And inchildwindow) Then
                If Toolbar1.Items.Item(toolbar_index(Toolbar1, "ERET")).Enabled Then Toolbar1_ButtonClick(Toolbar1.Items.Item(toolbar_index(Toolbar1, "ERET")), New System.EventArgs())
                Value = "frmforms"
                Category = ""
                If Not IsFormLoaded(Value, Category) Then
                    KeyCode = 0
                End If
            End If
        ElseIf KeyCode = System.Windows.Forms.Keys.F8 And Shift = 0 Then
            If Not (msfg_fbt.Visible And inchildwindow) Then
                If Toolbar1.Items.Item(toolbar_index(Toolbar1, "PAPER")).Enabled Then Toolbar1_ButtonClick(Toolbar1.Items.Item(toolbar_index(Toolbar1, "PAPER")), New System.EventArgs())
                Value = "frmforms"
                Category = ""
                If Not IsFormLoaded(Value, Category) Then
                    KeyCode = 0
                End If
            End If
        ElseIf (Not inchildwindow And KeyCode = System.Windows.Forms.Keys.F5) Then
            KeyCode = 0
            Toolbar3_ButtonClick(Toolbar3.Items.Item(1), New System.EventArgs())
        ElseIf KeyCode = System.Windows.Forms.Keys.F1 And Shift = 0 Then
            If cmdTooltip.Visible Then
                cmdTooltip_Click(cmdTooltip, New System.EventArgs())
            Else
                ' With setup option 2, help opens only if the ST_HELP feature check passes.
                If InstalledSetupOption = 2 Then If Not ChkFeatureAvailable(Me, "ST_HELP", True, False) Then Exit Sub
                Show_ITR_3CD_Help()
            End If
        ElseIf Shift = 2 And KeyCode = Asc("S") Then
            If Not inchildwindow Then Toolbar1_ButtonClick(Toolbar1.Items.Item(toolbar_index(Toolbar1, "SAVE")), New System.EventArgs())
        ElseIf Not inchildwindow Then
            If KeyCode = Asc("I") And Shift = 2 Then
                KeyCode = 0
                If UCase(frmforms_form_name) = "FORM3CD" Then Toolbar2_ButtonClick(Toolbar2.Items.Item(toolbar_index(Toolbar2, "ITR")), New System.EventArgs())
            ElseIf KeyCode = Asc("D") And Shift = 2 Then
                KeyCode = 0
                If UCase(frmforms_form_name) <> "FORM3CD" Then Toolbar2_ButtonClick(Toolbar2.Items.Item(toolbar_index(Toolbar2, "3CD")), New System.EventArgs())
            ElseIf KeyCode = Asc("T") And Shift = 2 Then
                KeyCode = 0 : Toolbar2_ButtonClick(Toolbar2.Items.Item(toolbar_index(Toolbar2, "IT")), New System.EventArgs())
            ElseIf KeyCode = Asc("B") And Shift = 2 Then
                KeyCode = 0 : Toolbar2_ButtonClick(Toolbar2.Items.Item(toolbar_index(Toolbar2, "TB")), New System.EventArgs())
            ElseIf KeyCode = Asc("L") And Shift = 2 Then
                KeyCode = 0 : Toolbar2_ButtonClick(Toolbar2.Items.Item(toolbar_index(Toolbar2, "PL")), New System.EventArgs())
            ElseIf (KeyCode = System.Windows.Forms.Keys.Divide Or KeyCode = System.Windows.Forms.Keys.OemQuestion) And Shift = 2 Then
                ''''in mac keypad / is not working so we need oemquestin keycode function also.
                KeyCode = 0 : Toolbar2_ButtonClick(Toolbar2.Items.Item(toolbar_index(Toolbar2, "BS")), New System.EventArgs())
            End If
        End If

        ' If a handler above closed the form, KeyCode is cleared so nothing further acts on the
        ' key.
        If Me.IsDisposed = True Then KeyCode = 0
        Exit Sub
err1: msglog(Err.Description & Space(10) & "FormKeyDownEvent", False, True)
    End Sub

    ''' <summary>
    ''' Sends the key to Code_Grid_KeyDown with the active grid first: the child editor's grid when
    ''' that window is open, otherwise the current form grid. The checks below then see KeyCode as
    ''' that call left it.
    ''' </summary>
    Public Sub FormKeyUpEvent(ByRef KeyCode As Integer, ByRef Shift As Integer)
        On Error GoTo err1
        If inchildwindow Then
            Code_Grid_KeyDown(KeyCode, Shift, msfg_fbt, Me.Name)
        Else
            Code_Grid_KeyDown(KeyCode, Shift, MSFGform1(gridid), Me.Name)
        End If
        If KeyCode = System.Windows.Forms.Keys.Tab And (Shift = 2 Or Shift = 3) Then
            KeyCode = 0
            Shift = 0
            Exit Sub
        ElseIf KeyCode = Asc("O") And (Shift And 4) > 0 Then '' overlap code
            If inchildwindow Then                      'input editor child window
                picok_Click(picok, New System.EventArgs()) ''for pop up error message .so on clicking on OK button out of grid
            End If
        ElseIf KeyCode = Asc("D") And (Shift And 4) > 0 Then
            If inchildwindow Then                      'input editor child window
                picdelete_Click(picdelete, New System.EventArgs())
            End If
        End If
        Exit Sub
err1: msglog(Err.Description & Space(10) & "FormKeyUpEvent", False, True)
    End Sub


    Private Sub msfgxmlerr_KeyDownEvent(ByVal sender As Object, ByVal e As AxwingridCAERPV1.__wingrid_KeyDownEvent) Handles msfgxmlerr.KeyDownEvent
        On Error GoTo err1
        ' The grid tooltip label is hidden before the key is handled.
        If lblgtooltip.Visible = True Then lblgtooltip.Visible = False
        ' e.keyCode and e.shift are passed by reference, so changes made by FormKeyDownEvent are
        ' written back into the event arguments.
        FormKeyDownEvent(e.keyCode, e.shift)
        Exit Sub
err1: msglog(Err.Description & Space(10) & "msfgxmlerr_KeyDownEvent", False, True)
    End Sub

End Class
