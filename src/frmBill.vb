Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
''' <summary>
''' Grid layout: row 0 holds field names, hidden rows 1 to 12 hold per-column settings from
''' Bill_formula, and bills start at bill_top_row. ViewBill builds either the bills view or the
''' receipts view.
''' </summary>
Partial Friend Class frmBill
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The cell under edit, set when the textbox is placed.
    ''' </summary>
    Public oldrow, oldcol As Integer
    Public novalidation As Byte ' to test entered data if not valid when we change the row or col
    ''' <summary>
    ''' A NO here hides the column in the bills view.
    ''' </summary>
    Const bill_Display_row As Byte = 1
    ''' <summary>
    ''' This row holds the column order in the receipts view.
    ''' </summary>
    Const bill_receiptorder_row As Byte = 5
    ''' <summary>
    ''' Below 2 the column cannot be edited; 1 or less opens the bill on double-click.
    ''' </summary>
    Const bill_Receipt_row As Byte = 7
    Const bill_Colwidth_row As Byte = 8
    ''' <summary>
    ''' Validation codes: D is a date, anything containing N is numeric, and NC is numeric without
    ''' currency format.
    ''' </summary>
    Const bill_Validation_row As Byte = 9
    Const bill_top_row As Byte = 13
    ''' <summary>
    ''' This row holds the column order in the bills view.
    ''' </summary>
    Const order_row As Byte = 11
    ''' <summary>
    ''' This row holds the column width in the receipts view; a blank hides the column.
    ''' </summary>
    Const bill_receiptwidth_row As Byte = 10
    ''' <summary>
    ''' This formula is recomputed into each bill row in the receipts view.
    ''' </summary>
    Const bill_receiptFormula_row As Byte = 12
    Dim frmBill_loadcompleted As Byte = 0

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        IsInitializing = True
        InitializeComponent()
        IsInitializing = False
        ' The grid loads here when Avoidformloadforvarref is 0. The later call from frmBill_Load
        ' then returns early on IsfrmbillLoad.
        If Avoidformloadforvarref = 0 Then form_load_manual()
    End Sub

    Private Sub Cmdback_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdback.Click
        On Error GoTo LocalErr
        Call ViewBill()
        Me.Text = "Bills Details"
        Label1.Visible = True
        cmdback.Visible = False
        cmdreceipt.Visible = True
        cmdCancelbill.Visible = True
        cmdOpen.Visible = True
        cmddelete.Visible = True
        cmdPrint.Visible = True
        MSFGViewbill.Row = bill_top_row
        MSFGViewbill.Col = 0
        Exit Sub
LocalErr:
        msglog((Err.Description & Space(10) & "FrmBill_cmdback_Click"), False, True)
    End Sub

    Private Sub cmdCancelbill_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancelbill.Click
        Dim rs As Recordset
        Dim rowindex As Integer
        Dim billdate, billnumb As String
        Dim iCancelCol As Integer
        Dim msg, Style, Title, Help As String
        On Error GoTo LocalErr
        rs = New Recordset

        ' The table suffix comes from AssYear characters 3-4 and 8-9. An AssYear of "2019-2020"
        ' gives "1920", so the table is Bill1920.
        Dim acsnyear As String = Mid(AssYear, 3, 2) & Mid(AssYear, 8, 2)
        ' If no heading reads CANCELLED, iCancelCol stays 0 and column 0 is tested.
        For rowindex = 0 To MSFGViewbill.Cols - 1 Step 1
            If UCase(Trim(MSFGViewbill.TextMatrix(0, rowindex))) = "CANCELLED" Then
                iCancelCol = rowindex
                Exit For
            End If
        Next
        If UCase(Trim(MSFGViewbill.TextMatrix(MSFGViewbill.Row, iCancelCol))) = "YES" Then
            msg = "155"
            Style = ""
            Title = ""
            Help = ""
            Call MsgWelrezo(msg, Style, Title, Help)
            MSFGViewbill.Focus()

            rs = Nothing
            Exit Sub
        End If

        billnumb = Trim(MSFGViewbill.TextMatrix(MSFGViewbill.Row, 0))
        billdate = Trim(MSFGViewbill.TextMatrix(MSFGViewbill.Row, 3)) 'now passing billnumber and date(yyyy-mm-dd)
        msg = "156"
        Help = ""
        Title = ""
        Style = ""
        If MsgWelrezo(msg, Help, Title, Style) = MsgBoxResult.Yes Then


            ' From 2018 a bill is matched by BillNo alone. For earlier years the date in grid
            ' column 3 must match too. Delete and the cell save use the same split.
            If ay_First_part >= 2018 Then
                Call rs.Open(CreateBillCommand("select * from Bill" & acsnyear & " where BillNo=?", billnumb), , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)

            Else
                Call rs.Open(CreateBillCommand("select * from Bill" & acsnyear & " where BillNo=? and [Billdate]=?", billnumb, billdate), , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)

            End If

            If Not rs.EOF Then
                rs.MoveFirst()
                rs.Fields("Cancelled").Value = "YES"
                MSFGViewbill.TextMatrix(MSFGViewbill.Row, iCancelCol) = "YES"
                'change back color of cancelled bill
                MSFGViewbill.Col = 0
                ' Spanning column 0 to the last column with flexFillRepeat makes the CellBackColor
                ' below paint the whole row.
                MSFGViewbill.ColSel = MSFGViewbill.Cols - 1
                MSFGViewbill.FillStyle = wingridCAERPV1.FlexFillStyleConstants.flexFillRepeat
                'set color
                MSFGViewbill.CellBackColor = System.Drawing.ColorTranslator.FromOle(&HEBFFFF) 'Light yellow
                'restore to single cell operations
                MSFGViewbill.FillStyle = wingridCAERPV1.FlexFillStyleConstants.flexFillSingle
                MSFGViewbill.Col = 0
            End If
            rs.Update()
            rs.Close()
        Else 'answer is no
            MSFGViewbill.Focus()
        End If
        rs = Nothing
        Exit Sub
LocalErr:
        msglog(Err.Description & Space(10) & "cmdCancelbill_Click", False, True)
        close_recordsetcommon(rs, 0, 0, True)
    End Sub

    Private Sub cmddelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmddelete.Click
        Dim rs As Recordset
        Dim rowindex As Integer
        Dim billno, billdate As String
        Dim msg, Style, Title, Help As String
        On Error GoTo LocalErr
        rs = New Recordset
        Dim acsnyear As String = Mid(AssYear, 3, 2) & Mid(AssYear, 8, 2)
        ' Only the last grid row can be deleted, because afterwards the grid is shrunk by dropping
        ' its last row.
        If MSFGViewbill.Row = MSFGViewbill.Rows - 1 Then
            msg = "157"
            Style = ""
            Title = ""
            Help = ""

            If MsgWelrezo(msg, Style, Title, Help) = MsgBoxResult.Yes Then
                Call rs.Open("select * from DeletedBills", conBill, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)

                rs.AddNew()
                For rowindex = 0 To MSFGViewbill.Cols - 1 Step 1
                    ' Every grid heading must exist as a field of DeletedBills. Values are copied
                    ' as displayed text, including hidden columns.
                    rs.Fields(Trim(MSFGViewbill.TextMatrix(0, rowindex))).Value = Trim(MSFGViewbill.TextMatrix(MSFGViewbill.Row, rowindex))
                Next rowindex
                rs.Fields("Asstyear").Value = AssYear
                rs.Update()

                billno = Trim(MSFGViewbill.TextMatrix(MSFGViewbill.Row, 0))
                billdate = Trim(MSFGViewbill.TextMatrix(MSFGViewbill.Row, 3)) 'now passing billnumber and date(yyyy-mm-dd)
                If ay_First_part >= 2018 Then
                    CreateBillCommand("delete * from Bill" & acsnyear & " where BillNo=?", billno).Execute()

                Else
                    CreateBillCommand("delete * from Bill" & acsnyear & " where BillNo=? and [BillDate]=?", billno, billdate).Execute()

                End If
                rs.Close()
                ' This removes the deleted bill's row. It is correct only because the selection
                ' was checked to be the last row.
                MSFGViewbill.Rows = MSFGViewbill.Rows - 1
                ' No bill rows remain, so message 158 is shown and the form closes.
                If MSFGViewbill.Rows <= bill_top_row Then
                    msg = "158"
                    Style = ""
                    Title = ""
                    Help = ""
                    Call MsgWelrezo(msg, Style, Title, Help)
                    ' AvoidfrmActivated = 1 makes frmBill_Activated return at once while the form
                    ' is selected and closed.
                    AvoidfrmActivated = 1
                    If Me.IsHandleCreated = False Then
                        Me.Select()
                    End If
                    AvoidfrmActivated = 0
                    Me.Close() 'the last bill was deleted, so no record is left
                End If
            Else
                MSFGViewbill.Focus()
            End If 'cancel due to yes no
        Else
            msg = "159"
            Style = ""
            Title = ""
            Help = ""
            Call MsgWelrezo(msg, Style, Title, Help)
            MSFGViewbill.Focus()
        End If
        rs = Nothing
        Exit Sub
LocalErr:
        msglog(Err.Description & Space(10) & "FrmBill_cmddelete_Click", False, True)
        close_recordsetcommon(rs, 0, 0, True)
    End Sub

    Private Sub cmdExit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdExit.Click
        On Error GoTo LocalErr
        AvoidfrmActivated = 1
        If Me.IsHandleCreated = False Then
            Me.Select()
        End If
        AvoidfrmActivated = 0
        Me.Close()
        Exit Sub
LocalErr:
        msglog((Err.Description & Space(10) & "FrmBill_cmdExit_Click"), False, True)
    End Sub

    Private Sub cmdopen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOpen.Click
        On Error GoTo LocalErr
        If MSFGViewbill.Row < bill_top_row Then
            Exit Sub
        End If

        ' BillFlag is 1 only during this call. The form stays hidden and then closes.
        Me.Visible = False
        BillFlag = 1
        frmmain.mnusubviews_Click_event("BILL DETAILS")
        BillFlag = 0

        AvoidfrmActivated = 1
        If Me.IsHandleCreated = False Then
            Me.Select()
        End If
        AvoidfrmActivated = 0
        Me.Close()
        Exit Sub
LocalErr:
        msglog((Err.Description & Space(10) & "FrmBill_cmdOpen_Click"), False, True)
    End Sub

    Private Sub CmdPrint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPrint.Click
        On Error GoTo LocalErr
        BillFlag = 2
        frmmain.mnusubviews_Click_event("BILL DETAILS")
        BillFlag = 0
        Exit Sub
LocalErr:
        msglog((Err.Description & Space(10) & "FrmBill_cmdPrint_Click"), False, True)
    End Sub

    Private Sub cmdreceipt_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdreceipt.Click
        On Error GoTo LocalErr
        Call ViewBill(True)
        Label1.Visible = False
        Me.Text = "Receipts Details"
        cmdreceipt.Visible = False
        cmdback.Visible = True
        cmdCancelbill.Visible = False
        cmdOpen.Visible = False
        cmddelete.Visible = False
        cmdPrint.Visible = False
        Exit Sub
LocalErr:
        msglog((Err.Description & Space(10) & "cmdreceipt_Click"), False, True)
    End Sub

    Private Sub cmdXportToXl_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdXportToXl.Click
        Dim r1sheet As Object 'Excel.Application
        Dim xlSheet, xlSheet1 As Object 'Excel.Worksheet
        Dim xlbook As Object 'Excel.Workbook
        Dim c As String
        Dim j, strrow, col, i, iCancelCol, row As Integer
        On Error GoTo LocalErr
        cmdXportToXl.Enabled = False
        Call CreateExcelappObject(r1sheet)

        xlbook = r1sheet.Workbooks.add

        ' Sheet 2 holds the cancelled bills, so at least two sheets are needed. A one-sheet
        ' default gets one more sheet; with two or more, none are added.
        col = 2 - r1sheet.Worksheets.count
        If col > 0 Then
            r1sheet.Worksheets.add(count:=col)
        End If

        xlSheet = xlbook.Worksheets(1)
        ' The sheet takes the form caption, which is either Bills Details or Receipts Details.
        xlbook.Worksheets(1).Name = Me.Text
        c = "Welrezo's Software " & Me.Text
        xlSheet.Cells(1, 1) = c
        xlSheet.Cells(1, 1).Font.Bold = True
        xlSheet.Cells(1, 1).Font.Name = "Arial"
        xlSheet.Cells(1, 1).Font.Size = 10
        xlSheet.Cells(1, 1).rowheight = 25
        ' -4108 is Excel's xlCenter.
        xlSheet.Cells(1, 1).VerticalAlignment = -4108
        'bold heading
        xlSheet.rows("2:2").Font.Bold = True

        xlSheet1 = xlbook.Worksheets(2)
        xlbook.Worksheets(2).Name = "Cancelled Bills"
        xlSheet1.Cells(1, 1) = "Welrezo's Software Cancelled Bills Details"
        xlSheet1.Cells(1, 1).Font.Bold = True
        xlSheet1.Cells(1, 1).Font.Name = "Arial"
        xlSheet1.Cells(1, 1).Font.Size = 10
        xlSheet1.Cells(1, 1).rowheight = 25
        xlSheet1.Cells(1, 1).VerticalAlignment = -4108
        'bold heading
        xlSheet1.rows("2:2").Font.Bold = True
        For col = 0 To MSFGViewbill.Cols - 1
            If UCase(Trim(MSFGViewbill.TextMatrix(0, col))) = "CANCELLED" Then
                iCancelCol = col
                Exit For
            End If
        Next
        strrow = 2
        j = 2
        ' Row 2 of each sheet holds the headings from grid row 0, and data follows from row 3.
        Call ToExcel(strrow, 0, xlSheet, MSFGViewbill, iCancelCol) 'heading row
        Call ToExcel(j, 0, xlSheet1, MSFGViewbill, iCancelCol) 'heading row

        'now transfer all rows, cancelled bills to the second sheet
        For row = 13 To MSFGViewbill.Rows - 1
            ' Only the exact text YES sends a row to sheet 2. The receipts view has no cancelled
            ' rows, so there sheet 2 holds headings only.
            If MSFGViewbill.TextMatrix(row, iCancelCol) <> "YES" Then
                strrow = strrow + 1
                Call ToExcel(strrow, row, xlSheet, MSFGViewbill, iCancelCol)
            Else

                ' Cancelled rows are exported only while their row height is above zero.
                If MSFGViewbill.RowHeight(row) > 0 Then
                    j = j + 1
                    Call ToExcel(j, row, xlSheet1, MSFGViewbill, iCancelCol)

                End If 'row height not zero

            End If 'Flag for cancelled or not
        Next 'variable row here
        col = 1
        For i = 1 To MSFGViewbill.Cols
            If MSFGViewbill.ColWidth(i - 1) > 0 Then
                ' Grid widths are divided by 105 to get Excel column widths, so 1575 becomes 15.
                ' Hidden columns are skipped so the sheet columns stay packed.
                xlSheet.Cells(, col).columnwidth = MSFGViewbill.ColWidth(i - 1) / 105
                xlSheet1.Cells(, col).columnwidth = MSFGViewbill.ColWidth(i - 1) / 105
                col = col + 1
            End If 'for colwidth
        Next i
        r1sheet.Visible = True
        cmdXportToXl.Enabled = True
        r1sheet = Nothing
        xlbook = Nothing
        xlSheet = Nothing
        xlSheet1 = Nothing
        Exit Sub
LocalErr:
        msglog((Err.Description & Space(10) & "FrmBill_cmdXportToXl_Click"), False, True)
        cmdXportToXl.Enabled = True
    End Sub

    Private Sub frmBill_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
        On Error GoTo LocalErr
        If AvoidfrmActivated = 1 Then
            Exit Sub
        End If
        ' This check runs once per load: frmBill_Load sets the flag and it is cleared here. Later
        ' activations skip the empty-grid check and the row reset.
        If frmBill_loadcompleted = 0 Then
            Exit Sub
        End If
        frmBill_loadcompleted = 0
        If MSFGViewbill.Rows <= bill_top_row Then
            Dim msg, Style, Title, Help As String
            msg = "158"
            Style = ""
            Title = ""
            Help = ""
            Call MsgWelrezo(msg, Style, Title, Help)
            AvoidfrmActivated = 1
            If Me.IsHandleCreated = False Then
                Me.Select()
            End If
            AvoidfrmActivated = 0
            Me.Close()
        Else
            MSFGViewbill.Row = bill_top_row 'solving the bug of down arrow cursor not moving forward if the frmbill form become active and then press the cursor,also here will reach top row of grid after activate 
        End If
        Exit Sub
LocalErr:
        msglog((Err.Description & Space(10) & "FrmBill_Activate"), False, True)
    End Sub

    Private Sub frmBill_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim KeyCode As Integer = eventArgs.KeyCode
        ' KeyData holds the modifiers in its high word. Dividing by &H10000 gives 1 for Shift, 2
        ' for Control and 4 for Alt, so Shift+Control gives 3.
        Dim Shift As Integer = eventArgs.KeyData \ &H10000
        On Error GoTo LocalErr
        Call FormKeyDownEvent(KeyCode, Shift)
        If KeyCode = 0 Then
            eventArgs.Handled = True
        End If
        Exit Sub
LocalErr:
        msglog((Err.Description & Space(10) & "FrmBill_KeyDown"), False, True)
    End Sub

    Public Sub frmBill_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error GoTo LocalErr

        Call form_load_manual()
        Call frmBill_Resize(eventSender, eventArgs)
        frmBill_loadcompleted = 1 ' to avoid activate procedure changes
        Exit Sub
LocalErr:
        msglog((Err.Description & Space(10) & "FrmBill_Load"), False, True)
    End Sub

    Private Sub ViewBill(Optional ByRef is_reciept As Boolean = False)
        Dim rs, rs1 As Recordset
        Dim acsnyear As String
        Dim flg, i As Integer
        On Error GoTo LocalErr
        rs = New Recordset 'get code from database
        rs1 = New Recordset
        Me.MSFGViewbill.Visible = False
        ' Rows is raised to 2 before FixedRows is set, so there is a non-fixed row when FixedRows
        ' becomes 1. It is then cut back to the heading row alone.
        Me.MSFGViewbill.Rows = 2
        Me.MSFGViewbill.FixedRows = 1
        Me.MSFGViewbill.Rows = 1
        acsnyear = Mid(AssYear, 3, 2) & Mid(AssYear, 8, 2)
        If is_reciept = False Then 'then here we will show all bills no matter what is the reciept no 
            ' Dates sort as yyyy-MM-dd text, so the order is chronological. A null BillDate sorts
            ' as 0001-01-01, which puts undated bills first, and BillNo breaks ties.
            Call rs.Open("select * from Bill" & acsnyear & " order by Format(iif(isnull([BillDate]),'01-jan-0001',[BillDate]),'yyyy-MM-dd'),BillNo", conBill, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
        Else

            On Error Resume Next 'for ignoring the crash when receiptno column not present
            ' In the receipts view, bills with a receipt number come first, ordered numerically by
            ' it. Cancelled bills never appear in this view.
            Call rs.Open("select * from Bill" & acsnyear & " where ucase(Cancelled)<>'YES' and isnull(ReceiptNo)=false and trim(ReceiptNo)<>'' order by clng(ReceiptNo)", conBill, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
            ' Only this error number triggers the retry ordered by Name. While Resume Next is
            ' active, any other error from the first Open passes silently.
            If Err.Number = &H80040E57 Then
                On Error GoTo LocalErr
                Call rs.Open("select * from Bill" & acsnyear & " where ucase(Cancelled)<>'YES' and isnull(ReceiptNo)=false and trim(ReceiptNo)<>'' order by Name", conBill, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
            End If

            On Error GoTo LocalErr
            ' Bills still without a receipt number are appended after the receipted ones, ordered
            ' by Name.
            Call rs1.Open("select * from Bill" & acsnyear & " where ucase(Cancelled)<>'YES' and (ReceiptNo='' or isnull(ReceiptNo)=true) order by Name", conBill, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
        End If

        ' Grid columns follow the table's fields one to one, in field order. db_to_grid copies by
        ' field index, so rs and rs1 must return the same field list.
        MSFGViewbill.Cols = rs.Fields.Count

        For flg = 0 To Me.MSFGViewbill.Cols - 1
            Me.MSFGViewbill.TextMatrix(0, flg) = rs.Fields(flg).Name 'set bill itself heading
        Next

        'set grid rows rowheight and column width at top without copy paste
        MSFGViewbill.Rows = 13
        ' -1 addresses every row. The settings rows 1 to 12 are hidden but keep their text, and
        ' the heading row then gets its default height back. With rows 0 to 12 in place,
        ' db_to_grid appends the first bill at bill_top_row.
        Me.MSFGViewbill.RowHeight(-1) = 0
        Me.MSFGViewbill.RowHeight(0) = -1
        Call db_to_grid(rs)
        If is_reciept = True Then
            Call db_to_grid(rs1)
        End If
        rs.Close()
        If is_reciept = True Then
            rs1.Close()
        End If

        'copy all bill settings rows from the formula table into the top rows of the grid
        Call rs.Open("select * from Bill_formula", conothers, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)

        If Not rs.EOF And Not rs.BOF Then
            rs.MoveFirst()
            Do While Not rs.EOF

                ' Each Bill_formula record describes one grid column (record i fills column i),
                ' and field k fills settings row k. Field 0 is skipped. For example, field 9 of
                ' the third record becomes the validation code of column 2. i is still 0 when this
                ' loop starts.
                For flg = 1 To rs.Fields.Count - 1
                    If Not IsDBNull(rs.Fields(flg).Value) Then
                        'just place the files value in specific position
                        Me.MSFGViewbill.TextMatrix(flg, i) = rs.Fields(flg).Value
                    End If
                Next
                i = i + 1
                rs.MoveNext()
            Loop
        End If
        'arrangement of numeric and other type of col alignment
        For i = 0 To Me.MSFGViewbill.Cols - 1
            ' A validation code containing N right-aligns the column. The editor uses the same
            ' test to treat the column as numeric.
            If InStr(1, UCase(Trim(Me.MSFGViewbill.TextMatrix(bill_Validation_row, i))), "N") > 0 Then
                Me.MSFGViewbill.ColAlignment(i) = wingridCAERPV1.FlexAlignmentConstants.flexAlignRightCenter
            Else
                Me.MSFGViewbill.ColAlignment(i) = wingridCAERPV1.FlexAlignmentConstants.flexAlignLeftCenter
            End If
        Next

        If is_reciept = False Then

            Call setGridColwidth(1)
        Else
            Call setGridColwidth(2)
        End If

        'Now by using this formula show the result


        rs.Close()
        If is_reciept = True Then
            For i = bill_top_row To MSFGViewbill.Rows - 1
                For flg = 0 To MSFGViewbill.Cols - 1
                    If MSFGViewbill.ColWidth(flg) > 0 Then
                        If Trim(MSFGViewbill.TextMatrix(bill_receiptFormula_row, flg)) <> "" Then
                            ' get_result_from_formula gets no row argument, so oldrow is set to
                            ' the row being recalculated before each call.
                            oldrow = i
                            MSFGViewbill.TextMatrix(oldrow, flg) = currformat(get_result_from_formula(MSFGViewbill, MSFGViewbill.TextMatrix(bill_receiptFormula_row, flg)), True, "", False, False)
                        End If
                    End If 'not zero column width then only

                Next
            Next
        End If

        MSFGViewbill.Visible = True
        rs = Nothing
        rs1 = Nothing
        Exit Sub
LocalErr:
        ' The grid is hidden while it fills, so the error path shows it again.
        MSFGViewbill.Visible = True
        Call msglog(Err.Description & Space(10) & "ViewBill", False, True)
        Call close_recordsetcommon(rs, 0, 0, True)
        Call close_recordsetcommon(rs1, 0, 0, True)
    End Sub

    Private Sub frmBill_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
        Static resizing_form As Boolean
        On Error GoTo LocalErr

        If IsfrmbillLoad = 0 Then
            Exit Sub
        End If
        If IsInitializing Then
            Exit Sub
        End If
        If resizing_form Then
            Exit Sub
        End If
        ' This static flag blocks re-entry if resolutionsetings resizes the form and raises Resize
        ' again.
        resizing_form = True
        Dim ScreenBounds As System.Drawing.Rectangle
        Dim ScreenWidth As Integer
        ScreenBounds = System.Windows.Forms.Screen.PrimaryScreen.Bounds
        ScreenWidth = VB6.PixelsToTwipsX(ScreenBounds.Width) \ VB6.TwipsPerPixelX

        Call resolutionsetings("frmBill", Me, False)
        resizing_form = False
        Exit Sub
LocalErr:
        resizing_form = False
        msglog((Err.Description & Space(10) & "FrmBill_Resize"), False, True)
    End Sub

    Private Sub MSFGViewbill_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MSFGViewbill.DblClick
        On Error GoTo LocalErr
        ' In the bills view (cmdback hidden), a bill_Receipt_row value of 1 or less opens the
        ' bill. Other columns start in-place editing.
        If Val(MSFGViewbill.TextMatrix(bill_Receipt_row, MSFGViewbill.Col)) <= 1 Then
            If Not cmdback.Visible Then
                Call cmdopen_Click(cmdOpen, New System.EventArgs())
            End If

        Else
            Call grid_DblClick_event(txtinput)
        End If
        Exit Sub
LocalErr:
        msglog((Err.Description & Space(10) & "MSFGViewbill_DblClick"), False, True)
    End Sub
    Private Sub frmBill_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error GoTo LocalErr

        ' This reset lets the next frmBill instance run its full load in form_load_manual.
        IsfrmbillLoad = 0
        Call Unset_loadedformslist(Me.Name)
        BillFlag = 0
        Exit Sub
LocalErr:
        msglog((Err.Description & Space(10) & "FrmBill_Unload"), False, True)
    End Sub

    Private Sub ToExcel(ByRef strrow As Integer, ByRef rw As Integer, ByRef wksheet As Object, ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef iCancelCol As Integer)
        Dim col As Integer
        Dim col1 As Integer

        On Error GoTo LocalErr
        col1 = 1
        For col = 0 To MSFGViewbill.Cols - 1
            ' Hidden columns and the CANCELLED column are left out. Sheet columns fill left to
            ' right from 1.
            If MSFGViewbill.ColWidth(col) > 0 And Not (col = iCancelCol) Then

                If IsNumeric(MSFGViewbill.TextMatrix(rw, col)) Then
                    ' Numeric text is written without commas so that Excel stores a number, so
                    ' "12,500.00" becomes "12500.00".
                    wksheet.Cells(strrow, col1) = Replace(MSFGViewbill.TextMatrix(rw, col), ",", "")
                Else
                    wksheet.Cells(strrow, col1) = MSFGViewbill.TextMatrix(rw, col)
                End If
                col1 = col1 + 1
            End If 'datacopy
        Next
        Exit Sub
LocalErr:
        msglog((Err.Description & Space(10) & "ToExcel"), False, True)
    End Sub
    Private Sub MSFGViewbill_KeyDownEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_KeyDownEvent) Handles MSFGViewbill.KeyDownEvent
        On Error GoTo LocalErr
        Call FormKeyDownEvent(eventArgs.keyCode, eventArgs.shift)
        If eventArgs.keyCode = 0 Then
            Exit Sub
        End If
        Call grid_keydown_event(eventArgs.keyCode, eventArgs.shift, txtinput)
        Exit Sub
LocalErr:
        msglog((Err.Description & Space(10) & "MSFGViewbill_KeyDown"), False, True)
    End Sub

    Private Sub MSFGViewbill_KeyPressEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_KeyPressEvent) Handles MSFGViewbill.KeyPressEvent
        On Error GoTo LocalErr
        Call grid_keypress_event(eventArgs.keyAscii, txtinput)
        Exit Sub
LocalErr:
        msglog((Err.Description & Space(10) & "MSFGViewbill_KeyPress"), False, True)
    End Sub

    Private Sub MSFGViewbill_RowColChange(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MSFGViewbill.RowColChange
        On Error GoTo LocalErr
        Dim top_place As Object 'single

        top_place = MSFGViewbill.CellTop
        Exit Sub
LocalErr:
        msglog((Err.Description & Space(10) & "MSFGViewbill_RowColChange"), False, True)
    End Sub

    Private Sub MSFGViewbill_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MSFGViewbill.Scroll
        'here if any textbox from grid will be visible then it will be hidden on scroll
        On Error GoTo LocalErr
        ' After a scroll the editor no longer sits over its cell. Setting novalidation lets the
        ' save on leaving clear an invalid entry instead of prompting.
        If txtinput.Visible Then
            novalidation = 1
            txtinput.Visible = False
            MSFGViewbill.Focus()
        End If
        Exit Sub
LocalErr:
        msglog((Err.Description & Space(10) & "MSFGViewbill_Scroll"), False, True)
    End Sub

    Private Sub txtinput_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtinput.TextChanged
        On Error GoTo LocalErr
        If IsInitializing Then
            Exit Sub
        End If
        Call bill_textbox_Change_event(txtinput)
        Exit Sub
LocalErr:
        msglog((Err.Description & Space(10) & "txtinput_Change"), False, True)
    End Sub


    Private Sub txtinput_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtinput.KeyDown
        Dim KeyCode As Integer = eventArgs.KeyCode
        Dim Shift As Integer = eventArgs.KeyData \ &H10000
        On Error GoTo LocalErr
        Call bill_textbox_KeyDown_event(KeyCode, Shift, txtinput)
        If KeyCode = 0 Then
            eventArgs.SuppressKeyPress = True
        End If
        Exit Sub
LocalErr:
        msglog((Err.Description & Space(10) & "txtinput_KeyDown"), False, True)
    End Sub

    Private Sub txtinput_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtinput.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        On Error GoTo LocalErr
        Call bill_textbox_KeyPress_event(KeyAscii, txtinput)
        GoTo EventExitSub
LocalErr:
        msglog((Err.Description & Space(10) & "txtinput_KeyPress"), False, True)
EventExitSub:
        ' KeyAscii is written back so that changes made by the validators apply. A value of 0
        ' discards the key; the error path passes here too.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub txtinput_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtinput.Leave
        On Error GoTo LocalErr

        Call bill_textbox_LostFocus_event(txtinput)
        Exit Sub
LocalErr:
        msglog((Err.Description & Space(10) & "txtinput_LostFocus"), False, True)
    End Sub
    Private Sub grid_keypress_event(ByRef KeyAscii As Integer, ByRef txtinput As TextBox)
        On Error GoTo LocalErr
        If KeyAscii <> Keys.Return And KeyAscii <> Keys.Escape Then 'chr(13)=enter,chr(27)=escape
            Call bill_place_textbox(txtinput)
            'after editing ,set text with new char
            If txtinput.Visible = True Then
                ' The grid consumed this keypress, so the character is re-sent to the focused
                ' textbox, where it is appended because the caret is at the end. The braces make
                ' SendKeys send + ^ % ~ literally.
                SendKeys.Send("{" & Chr(KeyAscii) & "}")
            End If
        End If
        Exit Sub
LocalErr:
        msglog((Err.Description & Space(10) & "grid_keypress_event"), False, True)
    End Sub

    Private Sub grid_keydown_event(ByRef KeyCode As Integer, ByRef Shift As Integer, ByRef txtinput As TextBox)
        On Error GoTo LocalErr
        If KeyCode = Keys.Enter Then

            'handle enter key to move to next cell
            If Shift = 0 Then
                Call Bill_NextInput()
            ElseIf Shift = 1 Then
                Call Bill_PrevInput()
            End If

        ElseIf KeyCode = Keys.F2 Then

            'handle the F2 key for editing
            Call bill_place_textbox(txtinput)

        ElseIf KeyCode = Keys.Delete Then
            Call bill_place_textbox(txtinput)
            If txtinput.Visible = True Then
                ' The caret is at the end, so Shift+Home selects all the text and DEL clears the
                ' cell.
                SendKeys.Send("+{HOME}")
                SendKeys.Send("{DEL}")

            End If
        End If
        Exit Sub
LocalErr:
        msglog((Err.Description & Space(10) & "grid_keydown_event"), False, True)
    End Sub
    Private Sub grid_DblClick_event(ByRef txtinput As TextBox)
        On Error GoTo LocalErr

        Call bill_place_textbox(txtinput)
        Exit Sub
LocalErr:
        msglog((Err.Description & Space(10) & "grid_dblClick_event"), False, True)
    End Sub
    Private Sub bill_textbox_Change_event(ByRef txtinput As TextBox)
        Dim sellen As Integer
        On Error GoTo LocalErr
        If novalidation = 1 Or txtinput.Visible = False Then
            Exit Sub
        End If

        ' Picbox gets the textbox's font so that txtsettings measures the text as the editor shows
        ' it.
        Picbox.Font = VB6.FontChangeName(Picbox.Font, txtinput.Font.Name)
        Picbox.Font = VB6.FontChangeSize(Picbox.Font, txtinput.Font.SizeInPoints)
        Picbox.Font = VB6.FontChangeBold(Picbox.Font, txtinput.Font.Bold)
        Picbox.Font = VB6.FontChangeItalic(Picbox.Font, txtinput.Font.Italic)
        'assign new width to the textbox
        If txtsettings(txtinput.Text, Picbox, False, True) > MSFGViewbill.CellWidth Then
            txtinput.Width = VB6.TwipsToPixelsX(txtsettings(txtinput.Text, Picbox, False, True))
            sellen = txtinput.SelectionStart
            ' Moving the caret to 0 and back scrolls the widened text to its start without
            ' changing the caret position.
            txtinput.SelectionStart = 0 'sends cursor to beginning
            txtinput.SelectionStart = sellen 'returns cursor to previous posi
        Else
            ' When text is removed, the editor shrinks back to the cell width and never goes
            ' narrower.
            If VB6.PixelsToTwipsX(txtinput.Width) > MSFGViewbill.CellWidth Then 'if text are deleted i,e reduced
                txtinput.Width = VB6.TwipsToPixelsX(MSFGViewbill.CellWidth)
            End If
        End If
        Exit Sub
LocalErr:
        msglog((Err.Description & Space(10) & "bill_textbox_Change_event"), False, True)
    End Sub
    Private Sub bill_textbox_KeyDown_event(ByRef KeyCode As Integer, ByRef Shift As Integer, ByRef txtinput As TextBox)
        On Error GoTo LocalErr
        If KeyCode = Keys.Enter Then

            'handle enter key to move to next cell
            If Shift = 0 Then
                Call Bill_NextInput()
            ElseIf Shift = 1 Then
                Call Bill_PrevInput()
            End If
            ' Moving focus to the grid fires txtinput_Leave, which saves the edit to oldrow and
            ' oldcol.
            MSFGViewbill.Focus()

        ElseIf KeyCode = Keys.Down Then                          'down arrow

            If oldrow < MSFGViewbill.Rows - 1 Then
                MSFGViewbill.Row = oldrow + 1
            End If
            'else do nothing

            MSFGViewbill.Focus()
        ElseIf KeyCode = Keys.Up Then                                'Up arrow

            If oldrow > MSFGViewbill.FixedRows Then
                MSFGViewbill.Row = oldrow - 1
            End If
            'else do nothing
            MSFGViewbill.Focus()

        End If

        Exit Sub
LocalErr:
        msglog((Err.Description & Space(10) & "bill_textbox_KeyDown_event"), False, True)
    End Sub

    Private Sub bill_textbox_KeyPress_event(ByRef KeyAscii As Integer, ByRef txtinput As TextBox)
        On Error GoTo LocalErr
        'validate if the key press is number
        'chr(13)=enter,chr(8)=backspace,chr(27)=escape
        Dim msg As String, Style As String, Title As String, Help As String
        If KeyAscii <> Keys.Return And KeyAscii <> Keys.Back And KeyAscii <> Keys.Escape _
            Then
            Picbox.Font = VB6.FontChangeName(Picbox.Font, txtinput.Font.Name)
            Picbox.Font = VB6.FontChangeSize(Picbox.Font, txtinput.Font.SizeInPoints)
            Picbox.Font = VB6.FontChangeBold(Picbox.Font, txtinput.Font.Bold)
            Picbox.Font = VB6.FontChangeItalic(Picbox.Font, txtinput.Font.Italic)

            'restrict entered characters depending on column validation type
            If txtsettings(txtinput.Text, Picbox, False, True) >= VB6.PixelsToTwipsX(Me.Width) - VB6.PixelsToTwipsX(txtinput.Left) - 300 Then   'word wrap is set to true in picturebox

                ' Further characters are refused once the measured text comes within 300 twips of
                ' the form's right edge, so the editor cannot grow past the form.
                KeyAscii = 0
            ElseIf UCase(Trim(MSFGViewbill.TextMatrix(bill_Validation_row, oldcol))) = "D" Then

                'Date validations
                'perform date only validations
                Call keypress_date_validations(txtinput, KeyAscii)

            ElseIf InStr(1, UCase(Trim(MSFGViewbill.TextMatrix(bill_Validation_row, oldcol))), "N") > 0 Then
                'perform numeric only validations
                'numeric and text validation begin

                If Not IsNumeric(Chr(KeyAscii)) Then
                    ' Numeric columns refuse any non-digit. A period also shows message 161.
                    If KeyAscii = 46 Then
                        KeyAscii = 0
                        msg = "161"
                        Style = ""
                        Title = ""
                        Help = ""
                        Call MsgWelrezo(msg, Style, Title, Help)

                    End If
                    KeyAscii = 0
                End If
            End If
        End If
        Exit Sub
LocalErr:
        Help = (Err.Description & Space(10) & "bill_textbox_KeyPress_event")
        msglog(Help, False, True)
    End Sub

    Private Sub bill_textbox_LostFocus_event(ByRef txtinput As TextBox)
        Dim msg As String
        Dim iRow As Integer
        Dim acsnyear As String = (Mid(AssYear, 3, 2) & Mid(AssYear, 8, 2))

        On Error GoTo LocalErr
        ' The raw text goes into the cell first because billinputvalidation reformats the cell in
        ' place (normalized date, currency format, leading capital). The UPDATE below saves that
        ' reformatted cell, not txtinput.Text.
        MSFGViewbill.TextMatrix(oldrow, oldcol) = txtinput.Text
        msg = billinputvalidation(txtinput)
        If msg = "" Then
            If ay_First_part >= 2018 Then
                CreateBillCommand("UPDATE Bill" & acsnyear & " SET Bill" & acsnyear & ".[" & MSFGViewbill.TextMatrix(0, oldcol) & "] = ? where BillNo=?", MSFGViewbill.TextMatrix(oldrow, oldcol), MSFGViewbill.TextMatrix(oldrow, 0)).Execute()
            Else
                CreateBillCommand("UPDATE Bill" & acsnyear & " SET Bill" & acsnyear & ".[" & MSFGViewbill.TextMatrix(0, oldcol) & "] = ? where BillNo=? And [Billdate] =?", MSFGViewbill.TextMatrix(oldrow, oldcol), MSFGViewbill.TextMatrix(oldrow, 0), MSFGViewbill.TextMatrix(oldrow, 3)).Execute()
            End If
            txtinput.Visible = False
            txtinput.Text = ""
        Else
            ' novalidation is 1 when a scroll hid the editor. In that case the invalid entry is
            ' blanked in both the grid and the table instead of prompting, and the flag is reset.
            If novalidation = 1 Then
                txtinput.Text = ""
                MSFGViewbill.TextMatrix(oldrow, oldcol) = ""
                'for blank the cell if sequence effect the next cell that passed validation
                If ay_First_part >= 2018 Then
                    CreateBillCommand("UPDATE Bill" & acsnyear & " SET Bill" & acsnyear & ".[" & MSFGViewbill.TextMatrix(0, oldcol) & "] = '' where BillNo=?", MSFGViewbill.TextMatrix(oldrow, 0)).Execute()
                Else
                    CreateBillCommand("UPDATE Bill" & acsnyear & " SET Bill" & acsnyear & ".[" & MSFGViewbill.TextMatrix(0, oldcol) & "] = '' where BillNo=? and [Billdate] = ?", MSFGViewbill.TextMatrix(oldrow, 0), MSFGViewbill.TextMatrix(oldrow, 3)).Execute()
                End If
                novalidation = 0
            Else
                ' The message is shown and the text reselected. Returning here skips both the save
                ' and the formula recalculation, and the editor stays open.
                MsgBoxvb6(msg, MsgBoxStyle.Information, "Welrezo CA-ERP")
                txtinput.Focus()
                txtinput.SelectionStart = 0
                txtinput.SelectionLength = Len(txtinput.Text)
                Exit Sub
            End If
        End If

        'Here will be the total formula of each fields and put into different row

        If Not InStr(1, MSFGViewbill.TextMatrix(bill_Validation_row, oldcol), "N") = 0 Then
            ' Formulas are recalculated for the edited row only, and only when the edited column's
            ' validation code contains N. The results are shown in the grid only; this loop writes
            ' nothing to the table.
            For iRow = 0 To MSFGViewbill.Cols - 1
                If MSFGViewbill.ColWidth(iRow) > 0 Then
                    If Trim(MSFGViewbill.TextMatrix(bill_receiptFormula_row, iRow)) <> "" Then
                        MSFGViewbill.TextMatrix(oldrow, iRow) = currformat(get_result_from_formula(MSFGViewbill, MSFGViewbill.TextMatrix(bill_receiptFormula_row, iRow)), True, "", False, False)
                    End If
                End If
            Next
        End If
        Exit Sub
LocalErr:
        msglog((Err.Description & Space(10) & "bill_textbox_LostFocus_event"), False, True)
    End Sub
    Private Function billinputvalidation(ByRef txtinput As TextBox) As String
        billinputvalidation = ""
        On Error GoTo LocalErr
        Dim new_date As String
        If UCase(Trim(MSFGViewbill.TextMatrix(bill_Validation_row, oldcol))) = "D" Then
            'date validations
            If txtinput.Text <> "" Then
                new_date = datevalidity(txtinput.Text, 0, 0)
                If new_date = "" Then
                    billinputvalidation = "Invalid date.Please enter the valid date."
                Else
                    MSFGViewbill.TextMatrix(oldrow, oldcol) = new_date
                End If
            End If
        ElseIf InStr(1, UCase(Trim(MSFGViewbill.TextMatrix(bill_Validation_row, oldcol))), "N") > 0 Then 'numeric data processing
            If Not IsNumeric(txtinput.Text) And Trim(txtinput.Text) <> "" Then
                billinputvalidation = "Please enter number only in this cell."
            ElseIf IsNumeric(txtinput.Text) Then 'or textbox is blank can bee postive and negative values
                'negative values can be assigned also here

                If InStr(1, UCase(Trim(MSFGViewbill.TextMatrix(bill_Validation_row, oldcol))), "NC") = 0 Then
                    ' Codes containing NC store the plain Val of the text; other numeric codes
                    ' store it currency-formatted.
                    MSFGViewbill.TextMatrix(oldrow, oldcol) = currformat(txtinput.Text, True, "", False, False)
                Else
                    MSFGViewbill.TextMatrix(oldrow, oldcol) = Val(Trim(txtinput.Text)) 'only for formula like customer code,whose width we not displayed  we will remove trailing and leading space as we con remove it for all not necessary to apply for formula 
                End If
            End If
        Else 'always applicable
            'to set first char of string always in uppercase
            MSFGViewbill.TextMatrix(oldrow, oldcol) = UCase(Mid(LTrim(MSFGViewbill.TextMatrix(oldrow, oldcol)), 1, 1)) & Mid(LTrim(MSFGViewbill.TextMatrix(oldrow, oldcol)), 2)
        End If
        Exit Function
LocalErr:
        Dim msg As String
        msg = (Err.Description & Space(10) & "billinputvalidation")
        msglog(msg, False, True)
    End Function
    Private Sub bill_place_textbox(ByRef txtinput As TextBox)
        Dim col As Integer
        On Error GoTo LocalErr
        'if negative row is selected then dont place txtbox
        If MSFGViewbill.Row < bill_top_row Then
            Exit Sub
        End If
        ' A bill_Receipt_row value below 2 means the column cannot be edited.
        If Val(MSFGViewbill.TextMatrix(bill_Receipt_row, MSFGViewbill.Col)) < 2 Then 'passsword column of access if cell width is negative or zero 
            Exit Sub
        End If

        ' Cells of cancelled bills are never edited. The CANCELLED column is found by its heading.
        For col = MSFGViewbill.Cols - 1 To 0 Step -1
            If UCase(Trim(MSFGViewbill.TextMatrix(0, col))) = "CANCELLED" Then
                If UCase(Trim(MSFGViewbill.TextMatrix(MSFGViewbill.Row, col))) = "YES" Then
                    Exit Sub 'if flag for cancelled value is yes then skip the process
                End If
                Exit For
            End If
        Next
        txtinput.Font = VB6.FontChangeName(txtinput.Font, Me.MSFGViewbill.CellFontName)
        txtinput.Font = VB6.FontChangeSize(txtinput.Font, Me.MSFGViewbill.CellFontSize)

        'place the text box
        txtinput.Left = VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(MSFGViewbill.Left) + MSFGViewbill.CellLeft))
        txtinput.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Me.MSFGViewbill.Top) + MSFGViewbill.CellTop)

        txtinput.Width = VB6.TwipsToPixelsX(MSFGViewbill.CellWidth)
        txtinput.Height = VB6.TwipsToPixelsY(MSFGViewbill.CellHeight)
        ' oldrow and oldcol pin the edited cell. Enter and the arrow keys move the grid selection
        ' before focus leaves the textbox, so the save in bill_textbox_LostFocus_event must use
        ' these and not Row and Col.
        oldrow = MSFGViewbill.Row
        oldcol = MSFGViewbill.Col
        'assign the value to the text box
        If InStr(1, UCase(Trim(MSFGViewbill.TextMatrix(bill_Validation_row, oldcol))), "N") > 0 Then
            ' Non-zero numbers are edited without their display formatting. Zero or blank cells
            ' are copied as shown.
            If Val(MSFGViewbill.Text) <> 0 Then
                'provide textbox a exact midvalue of numeric value stored in db replacing commma,rupee sign by empty char
                txtinput.Text = val_clear_coma(MSFGViewbill.Text)
            Else

                'other sign also as it is not the part of number so will not clear them
                'here no need to clear comma because if we directly press a number then keypress event will check for comma and if 
                'comma press occur then it will not allow to enter in txbox because comma not allowed be directly entered
                'directly show the comma separated value for numeric column
                txtinput.Text = MSFGViewbill.Text
            End If
            txtinput.TextAlign = HorizontalAlignment.Right 'for numeric values
        Else
            'make txtinput textalign to left for other values
            txtinput.Text = MSFGViewbill.Text
            txtinput.TextAlign = HorizontalAlignment.Left
        End If

        Picbox.Font = VB6.FontChangeName(Picbox.Font, txtinput.Font.Name)
        Picbox.Font = VB6.FontChangeSize(Picbox.Font, txtinput.Font.SizeInPoints)
        Picbox.Font = VB6.FontChangeBold(Picbox.Font, txtinput.Font.Bold)
        Picbox.Font = VB6.FontChangeItalic(Picbox.Font, txtinput.Font.Italic)

        'assign the new width to the textbox
        If txtsettings(txtinput.Text, Picbox, False, True) > MSFGViewbill.CellWidth Then

            txtinput.Width = VB6.TwipsToPixelsX(txtsettings(txtinput.Text, Picbox, False, True))
        Else
            If VB6.PixelsToTwipsX(txtinput.Width) > MSFGViewbill.CellWidth Then 'if text have been deleted i,e reduced
                txtinput.Width = VB6.TwipsToPixelsX(MSFGViewbill.CellWidth)
            End If
        End If
        'put the cursor at the end of the characters on the textbox
        txtinput.SelectionStart = Len(txtinput.Text)
        'show the text box at the required position
        txtinput.Visible = True
        txtinput.BringToFront()
        txtinput.Focus()
        Exit Sub
LocalErr:
        Dim msg As String
        msg = (Err.Description & Space(10) & "bill_place_textbox")
        msglog(msg, False, True)
    End Sub

    Private Sub setGridColwidth(ByRef iViewMode As Byte)
        On Error GoTo LocalErr
        Dim col, lastcol, intlastcol As Integer
        ' A value of 1 (bill_Display_row) selects the bills view; any other value selects the
        ' receipts view.
        If iViewMode = bill_Display_row Then
            For col = 0 To MSFGViewbill.Cols - 1
                ' In the bills view, NO hides the column; otherwise bill_Colwidth_row gives the
                ' width, and a blank gives the default (-1).
                If UCase(Trim(MSFGViewbill.TextMatrix(bill_Display_row, col))) = "NO" Then
                    MSFGViewbill.ColWidth(col) = 0
                ElseIf MSFGViewbill.TextMatrix(bill_Colwidth_row, col) <> "" Then
                    MSFGViewbill.ColWidth(col) = Val(MSFGViewbill.TextMatrix(bill_Colwidth_row, col))
                Else
                    MSFGViewbill.ColWidth(col) = -1
                End If
            Next
            For lastcol = 0 To MSFGViewbill.Cols - 2
                If MSFGViewbill.ColWidth(lastcol) > 0 Then
                    'if this col is visible only then check else skip as no need 
                    For intlastcol = lastcol + 1 To MSFGViewbill.Cols - 1

                        ' Only visible columns are compared. A later column with a lower order
                        ' value is moved to position lastcol.
                        If MSFGViewbill.ColWidth(intlastcol) > 0 Then
                            If Val(MSFGViewbill.TextMatrix(order_row, lastcol)) > Val(MSFGViewbill.TextMatrix(order_row, intlastcol)) Then
                                'swap the two column
                                MSFGViewbill.ColPosition(intlastcol) = lastcol
                            End If
                        End If
                    Next
                End If
            Next
        Else
            For col = 0 To MSFGViewbill.Cols - 1
                ' In the receipts view, a blank width hides the column, and ordering uses
                ' bill_receiptorder_row.
                If MSFGViewbill.TextMatrix(bill_receiptwidth_row, col) = "" Then
                    MSFGViewbill.ColWidth(col) = 0

                Else
                    MSFGViewbill.ColWidth(col) = Val(MSFGViewbill.TextMatrix(bill_receiptwidth_row, col))

                End If
            Next
            For lastcol = 0 To MSFGViewbill.Cols - 2
                If MSFGViewbill.ColWidth(lastcol) > 0 Then
                    'if this col is visible only then check else skip as no need 
                    For intlastcol = lastcol + 1 To MSFGViewbill.Cols - 1
                        If MSFGViewbill.ColWidth(intlastcol) > 0 Then
                            If Val(MSFGViewbill.TextMatrix(bill_receiptorder_row, lastcol)) > Val(MSFGViewbill.TextMatrix(bill_receiptorder_row, intlastcol)) Then
                                'swap the two column
                                MSFGViewbill.ColPosition(intlastcol) = lastcol
                            End If
                        End If
                    Next
                End If
            Next
        End If
        Exit Sub
LocalErr:
        Dim msg As String
        msg = (Err.Description & Space(10) & "view_database_in_grid")
        msglog(msg, False, True)
    End Sub

    Private Sub db_to_grid(ByVal rs As Recordset)
        On Error GoTo LocalErr
        Dim col As Integer
        If Not rs.EOF Then
            rs.MoveFirst()
            Do While Not rs.EOF
                MSFGViewbill.Rows = MSFGViewbill.Rows + 1 '+1 row
                For col = 0 To MSFGViewbill.Cols - 1
                    If Not IsDBNull(rs.Fields(col).Value) Then
                        Me.MSFGViewbill.TextMatrix(MSFGViewbill.Rows - 1, col) = rs.Fields(col).Value 'the tricky part the rw no get changed while adding recored so not use a constant value
                    End If
                Next

                ' Every table shown here needs a Cancelled field. YES paints the new row light
                ' yellow across all columns.
                If Not IsDBNull(rs.Fields("Cancelled").Value) Then
                    If UCase(Trim(rs.Fields("Cancelled").Value)) = "YES" Then
                        'change back color of cancelled bill
                        MSFGViewbill.Row = MSFGViewbill.Rows - 1
                        MSFGViewbill.Col = 0
                        MSFGViewbill.ColSel = MSFGViewbill.Cols - 1
                        MSFGViewbill.FillStyle = wingridCAERPV1.FlexFillStyleConstants.flexFillRepeat
                        'set color
                        MSFGViewbill.CellBackColor = System.Drawing.ColorTranslator.FromOle(&HEBFFFF) 'Light yellow
                        'restore to single cell operations
                        MSFGViewbill.FillStyle = wingridCAERPV1.FlexFillStyleConstants.flexFillSingle
                        MSFGViewbill.Col = 0
                    End If
                End If 'check for cancelled bill 
                rs.MoveNext()
            Loop 'main loop for record of bill
        End If
        Exit Sub
LocalErr:
        msglog((Err.Description & Space(10) & "db_to_grid"), False, True)
    End Sub


    ''' <summary>
    ''' Sums row heights, or column widths when colflag is True, over indices 0 to uptorow. An
    ''' uptorow of 2 adds three values.
    ''' </summary>
    Private Function sumheight(ByVal uptorow As Integer, Optional ByRef colflag As Boolean = False) As Integer
        Dim row As Integer
        On Error GoTo LocalErr
        If colflag = False Then
            For row = 0 To uptorow
                sumheight = sumheight + MSFGViewbill.RowHeight(row)
            Next
        Else
            'if column have to be added for width
            For row = 0 To uptorow
                sumheight = sumheight + MSFGViewbill.ColWidth(row)
            Next
        End If
        Exit Function
LocalErr:
        Dim msg As String
        msg = (Err.Description & Space(10) & "sumheight")
        msglog(msg, False, True)
    End Function
    Private Sub Bill_NextInput()
        'handle the next input move
        Dim col As Integer
        Dim flag As Boolean
        Dim row As Integer
        On Error GoTo LocalErr

        'move to next visble cell
        For col = MSFGViewbill.Col + 1 To MSFGViewbill.Cols - 1
            If MSFGViewbill.ColWidth(col) > 0 Then
                MSFGViewbill.Col = col
                flag = True
                Exit For
            End If
        Next

        ' When no visible column lies to the right, the selection moves to the first visible
        ' column of the next row whose height is above zero. At the last cell it stays put.
        If flag = False Then
            For row = MSFGViewbill.Row + 1 To MSFGViewbill.Rows - 1
                If MSFGViewbill.RowHeight(row) > 0 Then
                    MSFGViewbill.Row = row
                    For col = 0 To MSFGViewbill.Cols - 1
                        If MSFGViewbill.ColWidth(col) > 0 Then
                            MSFGViewbill.Col = col
                            Exit For
                        End If
                    Next
                    Exit For
                End If
            Next row
        End If
        Exit Sub
LocalErr:
        Dim msg As String
        msg = (Err.Description & Space(10) & "Bill_NextInput")
        msglog(msg, False, True)
    End Sub

    Private Sub Bill_PrevInput()
        'handle the previous input move
        Dim flag As Boolean
        Dim row, col As Integer
        On Error GoTo LocalErr
        For col = MSFGViewbill.Col - 1 To 0 Step -1
            If MSFGViewbill.ColWidth(col) > 0 Then
                MSFGViewbill.Col = col
                flag = True
                Exit For
            End If
        Next
        If flag = False Then
            ' The loop stops at bill_top_row, so the hidden settings rows are never entered.
            For row = MSFGViewbill.Row - 1 To bill_top_row Step -1
                If MSFGViewbill.RowHeight(row) > 0 Then
                    MSFGViewbill.Row = row
                    For col = MSFGViewbill.Cols - 1 To 0 Step -1
                        If MSFGViewbill.ColWidth(col) > 0 Then
                            MSFGViewbill.Col = col
                            Exit For
                        End If
                    Next
                    Exit For
                End If
            Next row
        End If
        Exit Sub
LocalErr:
        Dim msg As String
        msg = (Err.Description & Space(10) & "Bill_PrevInput")
        msglog(msg, False, True)
    End Sub
    Public Function FormComponents() As System.ComponentModel.ComponentCollection
        Return components.Components
    End Function
    Private Function CreateBillCommand(ByVal sql As String, ByVal ParamArray values() As String) As Command
        Dim cmd As New Command
        Dim value As String
        cmd.ActiveConnection = conBill
        cmd.CommandText = sql
        For Each value In values
            ' Parameters bind by position, so values must follow the order of the ? marks. Size is
            ' at least 1 so that an empty string still gives a valid variable-length parameter.
            cmd.Parameters.Append(cmd.CreateParameter("", DataTypeEnum.adVarWChar, ParameterDirectionEnum.adParamInput, Math.Max(1, Len(value)), value))
        Next
        Return cmd
    End Function
    Public Sub form_load_manual()
        On Error GoTo LocalErr
        set_loadedformslist(Me.Name)
        ' Both the constructor and frmBill_Load call this; after the first call only
        ' set_loadedformslist runs.
        If IsfrmbillLoad = 1 Then Exit Sub
        IsfrmbillLoad = 1 'to avoid reload as it is called more than once
        txtinput.AutoSize = False
        MSFGViewbill.FixedRows = 1 'to specify heading
        MSFGViewbill.Rows = 1

        Call ViewBill()
        Call SetResForform("frmBill", Me)

        Me.BackColor = System.Drawing.ColorTranslator.FromOle(form2dcolorin)
        If System.Drawing.ColorTranslator.ToOle(MSFGViewbill.BackColorSel) <> &HFFE1E1 Then
            MSFGViewbill.BackColorSel = System.Drawing.ColorTranslator.FromOle(&HFFE1E1)
        End If
        If System.Drawing.ColorTranslator.ToOle(MSFGViewbill.ForeColorSel) <> &HE1 Then
            MSFGViewbill.ForeColorSel = System.Drawing.ColorTranslator.FromOle(&HE1)
        End If
        'command button backcolor change
        cmdOpen.BackColor = System.Drawing.ColorTranslator.FromOle(form2dcolorin)
        cmdCancelbill.BackColor = System.Drawing.ColorTranslator.FromOle(form2dcolorin)
        cmddelete.BackColor = System.Drawing.ColorTranslator.FromOle(form2dcolorin)
        cmdPrint.BackColor = System.Drawing.ColorTranslator.FromOle(form2dcolorin)
        cmdXportToXl.BackColor = System.Drawing.ColorTranslator.FromOle(form2dcolorin)
        cmdExit.BackColor = System.Drawing.ColorTranslator.FromOle(form2dcolorin)
        cmdreceipt.BackColor = System.Drawing.ColorTranslator.FromOle(form2dcolorin)
        cmdback.BackColor = System.Drawing.ColorTranslator.FromOle(form2dcolorin)
        Me.Icon = New System.Drawing.Icon(curdir1 & "\icons\ico7ico.ico")
        Exit Sub
LocalErr:
        Dim msg As String
        msg = (Err.Description & Space(10) & "FrmBill_form_load_manual")
        msglog(msg, False, True)
    End Sub
    Public Sub FormKeyDownEvent(ByRef KeyCode As Integer, ByRef Shift As Integer)
        On Error GoTo LocalErr
        If KeyCode = Keys.F1 And Shift = 0 Then
            If InstalledSetupOption = 2 Then
                If ChkFeatureAvailable(Me, "ST_HELP", True, False) = False Then Exit Sub
            End If
            Call CheckAndShell(curdir1 & "\ST Help\WinHelp.exe", "", False, AppWinStyle.NormalFocus, -1, "")
        End If
        If Me.IsDisposed Then
            ' KeyCode 0 marks the key as consumed. frmBill_KeyDown then sets Handled, and grid key
            ' handling is skipped.
            KeyCode = 0
        End If

        Exit Sub
LocalErr:
        Dim msg As String
        msg = (Err.Description & Space(10) & "FormKeyDownEvent")
        msglog(msg, False, True)
    End Sub
End Class
