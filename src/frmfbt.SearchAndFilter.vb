' Lets the user search and filter the main grid msfg_fbt, plus a few small click and menu handlers
' that pass their work to other routines. cmdSearch_Click checks the search panel's inputs and
' calls GST_Filter. GST_Filter gets the grid's row range and has PrepareCondition_Grid add
' condition rows to the MsfgCond grid. It then applies those conditions to msfg_fbt and renumbers
' and expands the rows that stay visible. MsfgCond keeps its rows between searches, so each new
' search is joined by AND to the earlier ones. Every routine here logs its own errors through
' msglog instead of raising them.
Option Strict Off
Option Explicit On
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class frmfbt
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
    Public WithEvents Shape1 As Microsoft.VisualBasic.PowerPacks.RectangleShape
    ''' <summary>
    ''' lblgtooltip is the label that grid_mousemove_event receives as the tooltip target for
    ''' msfg_fbt.
    ''' </summary>
    Public WithEvents lblgtooltip As System.Windows.Forms.Label
    Public WithEvents mnutallyimpmainannual As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnutallyimpannual_0 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnutallyimpannual_1 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnutallymainimpannual_1 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnutallyPurchases_0 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnutallyPurchases_1 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnutallymainimpannual_2 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnutally2BPurchases_0 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnutally2BPurchases_1 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnutallymainimpannual_3 As System.Windows.Forms.ToolStripMenuItem
#End Region

    ''' <summary>
    ''' Compares the trimmed, upper-cased text, so "between" also counts; BETWEEN shows the second
    ''' date box and its two labels, and any other choice hides them.
    ''' </summary>
    Private Sub cmbCriter_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbCriter.SelectedIndexChanged
        On Error GoTo ErrHand
        If UCase(Trim(cmbCriter.Text)) = "BETWEEN" Then
            txtsearchDate.Visible = True
            Label1.Visible = True
            Label4.Visible = True
        Else
            txtsearchDate.Visible = False
            Label1.Visible = False
            Label4.Visible = False
        End If
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "cmbCriter_Click", False, True)
    End Sub

    Private Sub cmd_getcancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmd_getcancel.Click
        On Error GoTo ErrHand
        cmd_getcancel_click_event()
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "cmd_getcancel_Click", False, True)
    End Sub

    Private Sub cmdcloseframe_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdcloseframe.Click
        On Error GoTo ErrHand
        ' The close button has no logic of its own; it runs picok's click handler with a new
        ' EventArgs.
        picok_Click(picok, New System.EventArgs)
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "cmdFradumyClose", False, True)
    End Sub

    Private Sub msfg_fbt_MouseMoveEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_MouseMoveEvent) Handles msfg_fbt.MouseMoveEvent
        On Error GoTo ErrHand

        ' Passes the grid, the tooltip label, the button and shift state, and the sender's mouse X
        ' and Y (through Val) to the shared mouse-move routine.
        grid_mousemove_event(Me, msfg_fbt, lblgtooltip, eventArgs.button, eventArgs.shift, Val(eventSender.MousePosition.X), Val(eventSender.MousePosition.y), False, False, False)

        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "msfg_fbt_MouseMove", False, True)
    End Sub

    Private Sub picfilter_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles picfilter.Click
        On Error GoTo ErrHand

        ' No filtering happens here; the click only raises MsgWelrezo with code "1749".
        MsgWelrezo("1749", "", "", "")
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "picfilter_Click", False, True)
    End Sub

    ''' <summary>
    ''' Moves the check to the next option in optReconcile(LBound) to optReconcile(UBound - 1); the
    ''' UBound option is never part of the cycle.
    ''' </summary>
    Private Sub cmdReconcile_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdReconcile.Click
        On Error GoTo ErrHand
        ' If the first option is disabled, the whole group is left as it is.
        If optReconcile(0).Enabled = False Then Exit Sub
        Dim R As Integer
        For R = optReconcile.LBound To optReconcile.UBound - 1
            If optReconcile(R).Checked = True Then
                ' Example with indexes 0 to 3: if 1 is checked, 2 gets checked; if 2 is checked it
                ' is the last in the cycle, so 0 gets checked.
                If R < optReconcile.UBound - 1 Then
                    optReconcile(R + 1).Checked = True
                    Exit For
                ElseIf R = (optReconcile.UBound - 1) Then
                    optReconcile(0).Checked = True
                    Exit For
                End If
            Else
                ' If the loop reaches the last option in the cycle and finds nothing checked (for
                ' example only index 3 was), it goes back to option 0.
                If R = (optReconcile.UBound - 1) Then optReconcile(0).Checked = True : Exit For
            End If
        Next R
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "cmdReconcile_Click", False, True)
    End Sub

    Private Sub cmdSearch_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSearch.Click
        On Error GoTo ErrHand
        ' No criterion chosen: warn and put the focus back on the combo.
        If cmbCriter.SelectedIndex < 0 Then
            MsgBoxvb6("Please select value for the 'Criteria' column.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, ProductTitle)
            cmbCriter.Focus()
            Exit Sub
        ElseIf Trim(txtsearchfor.Text) = "" And VB6.GetItemData(cmbCriter, cmbCriter.SelectedIndex) <> 13 And VB6.GetItemData(cmbCriter, cmbCriter.SelectedIndex) <> 14 Then
            MsgBoxvb6("Please enter the value in 'Search for' column.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, ProductTitle)
            If (txtsearchfor.Visible) Then txtsearchfor.Focus()
            txtsearchfor.SelectionLength = 0
            Exit Sub
        ElseIf VB6.GetItemData(cmbCriter, cmbCriter.SelectedIndex) = 13 Or VB6.GetItemData(cmbCriter, cmbCriter.SelectedIndex) = 14 Then
            txtsearchfor.Text = ""
        End If

        ' Only BETWEEN sends the second date box's value as the upper bound.
        If UCase(Trim(cmbCriter.Text)) = "BETWEEN" Then
            GST_Filter(cmbCriter.Text, txtsearchfor.Text, txtsearchDate.Text)
        Else
            GST_Filter(cmbCriter.Text, txtsearchfor.Text)
        End If

        ' GST_Filter handles its own errors, so this reset and hiding of the panel run even if
        ' filtering fails.
        cmbCriter.SelectedIndex = -1
        txtsearchfor.Text = ""
        txtsearchDate.Text = ""
        FraSearch.Visible = False
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "cmdSearch_Click", False, True)
    End Sub

    '==============================================+
    'FUNCTION NAME	: GST_Filter                   '+
    'DESCRIPTION	: This function is used to     '+
    '				  filter data in Grid.          '+
    'LOGIC	    	: Select the category.         '+
    '                 Add the condition for the      '+
    '				  current column and apply it.   '+
    'RETURNS		: Send filtered data in grid.  '+
    '==============================================+
    Public Sub GST_Filter(ByVal condColStr As String, ByVal ValuColStr As String, Optional ByVal ValuColStr2 As String = "")
        ' start_row and EndRowIndex go to GST_GetStartEndRow to be filled in; if it returns False,
        ' filtering stops before any condition is added.
        Dim start_row As Integer
        Dim EndRowIndex As Integer
        On Error GoTo ErrHand

        '====== GETTING ROW BOUNDARY ======
        If GST_GetStartEndRow(msfg_fbt, start_row, EndRowIndex) = False Then Exit Sub
        ' EndRowIndex + 1 is the row just after the data; PrepareCondition_Grid reads its columns
        ' 11 and 15 for data-type information.
        PrepareCondition_Grid(start_row, condColStr, ValuColStr, EndRowIndex + 1, ValuColStr2)
        '====== APPLYING THE CONDITION ======
        ApplyFilter_VisibleRws(EndRowIndex, start_row, 1, msfg_fbt, MsfgCond, Nothing, Nothing, False)
        ' After the filter, the visible rows are renumbered from start_row, collapsed rows and
        ' columns are expanded, and the input box moves back to cell 0,0.
        renumber_flex_rows(msfg_fbt, start_row, False)
        ExpandAllShrinkedRowsCols(msfg_fbt)
        nextinputbox(msfg_fbt, txtinput, 0, 0, False, False, False)
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "GST_Filter", False, True)
    End Sub

    ''' <summary>
    ''' The start_row argument is replaced by searchforcategory before it is used, so the caller's
    ''' value has no effect here.
    ''' </summary>
    Public Sub PrepareCondition_Grid(ByVal start_row As Integer, ByVal condColStr As String, ByVal ValuColStr As String, ByVal last_Empty_Row As Integer, Optional ByVal ValuColStr2 As String = "")
        Dim dateBetwflagforrow As Boolean
        On Error GoTo ErrHand

        Dim ColName_Category As String, ColName As String
        Dim revcol As String
        Dim formulastr As String
        '=========GETTING THE START ROW OF THE CATEGORY======
        If MsfgCond.Rows = 0 Then
            With MsfgCond

                .Cols = 8
                .Rows = 1
                .set_TextMatrix(0, 0, "Conjunction")
                .set_TextMatrix(0, 1, "ColumnName")
                .set_TextMatrix(0, 2, "Condition")

                .set_TextMatrix(0, 3, "Value")
                .set_TextMatrix(0, 4, "ColumnNumber")
                .set_TextMatrix(0, 5, "DataType")
                .set_TextMatrix(0, 6, "CheckCond")
                .set_TextMatrix(0, 7, "FilterIndicator")
            End With
        End If

        ColName_Category = GetFlexRowCategories(msfg_fbt, 0, msfg_fbt.Rows - 1, "")
        start_row = searchforcategory(msfg_fbt, ColName_Category, 0, 1, "")
        formulastr = msfg_fbt.get_TextMatrix(last_Empty_Row, 11)

        ' A new row is added unless the last row's conjunction is ")", in which case that row is
        ' written over.
        If Trim(MsfgCond.get_TextMatrix(MsfgCond.Rows - 1, 0)) <> ")" Then
            MsfgCond.AddItem("")
        End If
        ' First condition: the header is the only row, so a row is added and its conjunction
        ' becomes "(". Second call: a third row is added and gets "" & " AND", which is " AND".
        If MsfgCond.get_TextMatrix(1, 0) = "" Then
            MsfgCond.set_TextMatrix(1, 0, "(")
        Else
            If MsfgCond.Rows > 2 Then
                MsfgCond.set_TextMatrix(MsfgCond.Rows - 1, 0, MsfgCond.get_TextMatrix(MsfgCond.Rows - 1, 0) & " AND")
            End If
        End If
        ColName = GetColName(msfg_fbt, ColName_Category, msfg_fbt.Col, start_row)
        MsfgCond.set_TextMatrix(MsfgCond.Rows - 1, 1, ColName)
        ' BETWEEN is stored as two rows: this one with "Greater Than Or Equal To" and the first
        ' value, and a second row added below with the upper value.
        If UCase(Trim(condColStr)) = "BETWEEN" Then
            MsfgCond.set_TextMatrix(MsfgCond.Rows - 1, 2, "Greater Than Or Equal To")
            dateBetwflagforrow = True
        Else
            MsfgCond.set_TextMatrix(MsfgCond.Rows - 1, 2, condColStr)
        End If
        MsfgCond.set_TextMatrix(MsfgCond.Rows - 1, 3, ValuColStr)

        MsfgCond.set_TextMatrix(MsfgCond.Rows - 1, 4, CStr(msfg_fbt.Col))
        ' Column 11 holds a comma-separated list of column numbers. Adding commas around both
        ' sides makes the match exact: with "3,15" and column 5, ",3,15," does not contain ",5,".
        If InStr(1, "," & formulastr & ",", "," & msfg_fbt.Col & ",") > 0 Then
            ' For a listed column, checkfordatavalidity reads columns 11 and 15. If its result
            ' starts with L or W, the type comes from Decide_DataType over the data rows;
            ' otherwise the upper-cased first letter is the DataType.
            revcol = checkfordatavalidity(Trim(msfg_fbt.get_TextMatrix(last_Empty_Row, 11)), Trim(msfg_fbt.get_TextMatrix(last_Empty_Row, 15)), msfg_fbt.Col)
            If Mid(UCase(Trim(revcol)), 1, 1) = "L" Or Mid(UCase(Trim(revcol)), 1, 1) = "W" Then
                revcol = Decide_DataType(msfg_fbt, start_row, last_Empty_Row - 1, msfg_fbt.Col, ValuColStr)
                MsfgCond.set_TextMatrix(MsfgCond.Rows - 1, 5, revcol)
            Else
                MsfgCond.set_TextMatrix(MsfgCond.Rows - 1, 5, Mid(UCase(Trim(revcol)), 1, 1))
            End If
        Else
            ' For a column not in the list, Decide_DataType looks at the rows from start_row to
            ' last_Empty_Row - 1 together with the search value.
            revcol = Decide_DataType(msfg_fbt, start_row, last_Empty_Row - 1, msfg_fbt.Col, ValuColStr)
            MsfgCond.set_TextMatrix(MsfgCond.Rows - 1, 5, revcol)
        End If

        ' Column 6, CheckCond, is not filled here; only FilterIndicator is set to "1".
        MsfgCond.set_TextMatrix(MsfgCond.Rows - 1, 7, "1")

        ' The upper-bound row uses the same column name and column number. Its DataType is the
        ' upper-cased first letter of revcol, whichever branch set revcol.
        If dateBetwflagforrow = True Then
            MsfgCond.AddItem("")
            MsfgCond.set_TextMatrix(MsfgCond.Rows - 1, 0, "AND")
            MsfgCond.set_TextMatrix(MsfgCond.Rows - 1, 1, ColName)
            MsfgCond.set_TextMatrix(MsfgCond.Rows - 1, 2, "Less Than Or Equal To") 'to date
            MsfgCond.set_TextMatrix(MsfgCond.Rows - 1, 3, ValuColStr2)
            MsfgCond.set_TextMatrix(MsfgCond.Rows - 1, 4, CStr(msfg_fbt.Col))
            MsfgCond.set_TextMatrix(MsfgCond.Rows - 1, 5, Mid(UCase(Trim(revcol)), 1, 1))
            MsfgCond.set_TextMatrix(MsfgCond.Rows - 1, 7, "1")
        End If
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "PrepareCondition_Grid", False, True)
    End Sub

    ''' <summary>
    ''' Clears the same fields that a finished search clears, but leaves MsfgCond and the grid as
    ''' they are.
    ''' </summary>
    Private Sub cmdSearchCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSearchCancel.Click
        On Error GoTo ErrHand
        FraSearch.Visible = False
        cmbCriter.SelectedIndex = -1
        txtsearchfor.Text = ""
        txtsearchDate.Text = ""
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "cmdSearchCancel_Click", False, True)
    End Sub

    Private Sub lbl_month_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lbl_month.Click
        On Error GoTo ErrHand
        ' The month label runs picCmb's click handler.
        picCmb_Click(picCmb, New System.EventArgs)
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "lbl_month_Click", False, True)
    End Sub

    Private Sub lblerrlist_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblerrlist.Click
        On Error GoTo ErrHand
        ' Brings the error-list frame to the front and hides frmerrmax.
        Fraerr.Visible = True
        Fraerr.BringToFront()
        frmerrmax.Visible = False
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "lblerrlist_Click", False, True)
    End Sub

    Public Sub mnu115wjcalculation_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnu115wjcalculation.Click
        On Error GoTo ErrHand
        ' frmmain.fbtflag is set before the first Toolbar3 button's handler is called, so the flag
        ' is already in place when that handler runs.
        frmmain.fbtflag = 5
        Toolbar3_ButtonClick(Toolbar3.Items(0), New System.EventArgs)
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "mnu115wjcalculation_Click", False, True)
    End Sub

    Public Sub mnucon_input_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnucon_input.Click
        On Error GoTo ErrHand

        ' Sends msfg1 and the mode string "SUB" to the shared input conversion routine.
        Call mnuinputconv_click(msfg1, "SUB")

        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "mnucon_input_Click", False, True)
    End Sub

    Public Sub mnucon_output_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnucon_output.Click
        On Error GoTo ErrHand

        ' Same call pattern as mnucon_input_Click, but sent to the output conversion routine.
        Call mnuconoutput_click(msfg1, "SUB")

        Exit Sub

ErrHand:
        msglog(Err.Description & Space(10) & "mnucon_output_Click", False, True)
    End Sub

    Public Sub mnuchngdate_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuchngdate.Click
        On Error GoTo ErrHand
        ' ShowDialog blocks until the settings form closes; the form is then disposed unless
        ' IsFormLoaded still reports it as loaded.
        frmdatesettings.ShowDialog()

        If IsFormLoaded("frmdatesettings", "") = False Then
            frmdatesettings.Dispose()
        End If
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "mnuChngDate", False, True)
    End Sub

End Class
