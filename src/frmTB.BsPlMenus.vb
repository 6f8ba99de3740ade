' Exports the adjustment-entries grid to a visible Excel workbook through late-bound automation,
' and switches the trial-balance form between its schedule, balance-sheet and trial-balance views.
' The view handlers show and hide the frames and grids, move focus, and enable or disable the
' matching menu items and toolbar buttons so that the active view cannot be chosen again.
' IdentifySheet holds the current view: 2 for the balance sheet and 0 for the trial balance. Every
' handler sends run-time errors to msglog with its own name appended.
Imports Microsoft.VisualBasic.PowerPacks
Imports VB = Microsoft.VisualBasic
Imports AxwingridCAERPV1
Imports System.ComponentModel


Partial Friend Class frmTB
    Inherits System.Windows.Forms.Form
#Region "Object Decleration"

#End Region


#Region "Adjustment Entry Module coding"

    Private Sub mnuAdjExporttoxl_Click(Optional ByRef ShowprintView As Boolean = False)
        On Error GoTo ErrHandler
        Dim xlApp As Object
        CreateExcelappObject(xlApp)
        xlApp.Workbooks.add()

        Dim xlWkb As Object
        Dim xlWks As Object
        xlWkb = xlApp.Workbooks(1)
        xlWks = xlWkb.Worksheets(1)
        xlWks.Name = "Adjustment entries"
        Dim k As Integer
        Dim xlRowNo As Integer
        ' The helper writes the grid from row 1 and returns a row number, which is used as the
        ' last row for the borders, alignment and row height below.
        xlRowNo = FrmTBExportGridToExecl(MsfgClosingEntry, 1, xlApp, xlWkb, xlWks, False)
        k = 0

        ' Only columns wider than 50 are counted, so k is the number of columns treated as
        ' exported; for example, six columns with one of width 0 give k = 5.
        For i = 0 To MsfgClosingEntry.Cols - 1
            If (MsfgClosingEntry.ColWidth(i) > 50) Then
                k = k + 1
            End If
        Next
        ExcelBordering(xlWks, k, xlRowNo)

        For K1 = 1 To k
            ' Columns 3 and 5 keep Excel's default alignment and are not autofitted; every other
            ' counted column is right-aligned (-4152 is Excel's right-alignment constant).
            If Not K1 = 3 And Not K1 = 5 Then
                With xlWks
                    .Range(xlWks.Cells(1, K1), xlWks.Cells(xlRowNo, K1)).HorizontalAlignment = -4152
                    ' Column 2 holds dates, so it gets a d/mmm/yyyy format.
                    If K1 = 2 Then
                        With xlWks
                            .Range(xlWks.Cells(1, K1), xlWks.Cells(xlRowNo, K1)).NumberFormat = "[$-409]d/mmm/yyyy;@"
                        End With
                    End If

                End With
                xlWks.columns(K1).EntireColumn.AutoFit()
                xlWks.Cells(1).HorizontalAlignment = -4152
            End If

        Next
        With xlWks
            ' Sets a uniform height of 18 across the whole exported block of rows and columns.
            .Range(xlWks.Cells(1, 1), xlWks.Cells(xlRowNo, k)).rowheight = 18
        End With

        xlWks.PageSetup.LeftMargin = xlWks.Application.InchesToPoints(0.4)
        xlWks.PageSetup.RightMargin = xlWks.Application.InchesToPoints(0.4)
        xlWks.PageSetup.TopMargin = xlWks.Application.InchesToPoints(0.4)
        xlWks.PageSetup.BottomMargin = xlWks.Application.InchesToPoints(0.4)
        ' The workbook is shown to the user rather than saved or closed.
        xlApp.Visible = True
        xlWks.Select()
        xlWks.DisplayAutomaticPageBreaks = True
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "mnuAdjExporttoxl_Click", False, True)
    End Sub

#End Region


#Region "Bsplshow root module codeing"
    Private Sub mnuAllSchBsPl_Click()
        On Error GoTo ErrHandler
        frasch.Visible = True
        MsfgSch.Visible = True
        Call ShowSchBasedOnType("B/S,P&L")

        ' This guard avoids setting a cursor position on an empty grid.
        If MsfgSch.Rows > 0 Then
            MsfgSch.Row = 0
            MsfgSch.Col = 0
            MsfgSch.Focus()
        End If

        frasch.BringToFront()
        lblgtooltip.Visible = False
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "mnuAllSchBsPl_Click", False, True)
    End Sub


    Private Sub mnuBSBsPl_Click()
        On Error GoTo ErrHandler
        txtBSPL.Visible = False
        fraBS_PL.Visible = True
        frasch.Visible = False
        MsfgPL.Visible = False
        MsfgSch.Visible = False
        MsfgBS.Visible = True
        MSFgTrialBal.Visible = False
        ' Puts focus on the first merged row of the balance-sheet grid and copies its first-column
        ' text into the hidden txtBSPL; if no row is merged, txtBSPL keeps its earlier text.
        For i = 0 To MsfgBS.Rows - 1
            If MsfgBS.MergeRow(i) = True Then
                MsfgBS.Row = i
                MsfgBS.Col = 3
                MsfgBS.Focus()
                txtBSPL.Text = MsfgBS.TextMatrix(i, 0)
                Exit For
            End If
        Next
        ToolTip1.SetToolTip(PicBack, "Back to Trial Balance [F5]")

        ' Balance sheet is disabled because it is now showing, while the trial-balance and
        ' profit-and-loss choices are enabled so the user can leave it.
        mnuBsPlViewArray(menu_index(mnuBsPlViewArray, "BALANCESHEET")).Enabled = False
        Toolbar3.Items.Item(toolbar_index(Toolbar3, "BS")).Enabled = False
        Toolbar3.Items.Item(toolbar_index(Toolbar3, "TB")).Enabled = True

        Toolbar1.Items.Item(toolbar_index(Toolbar1, "TALLYRE")).Visible = False
        Toolbar1.Items.Item(toolbar_index(Toolbar1, "NORMAL")).Visible = False


        mnuBsPlViewArray(menu_index(mnuBsPlViewArray, "PROFIT&LOSS")).Enabled = True
        Toolbar3.Items.Item(toolbar_index(Toolbar3, "PL")).Enabled = True
        fraBS_PL.BringToFront()
        IdentifySheet = 2
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "mnuBSBsPl_Click", False, True)
    End Sub

    Private Sub mnuExitBsPl_Click()
        On Error GoTo ErrHandler
        fraAdjEntry.Visible = False
        fraBS_PL.Visible = False
        frasch.Visible = False
        FraNarration.Visible = False
        PicBack.BringToFront()
        picB.Visible = True
        picL.Visible = True
        picR.Visible = True
        picT.Visible = True
        MSFgTrialBal.Visible = True
        ' The fixed cursor cell assumes the trial-balance grid has at least 9 rows and 7 columns.
        MSFgTrialBal.Row = 8
        MSFgTrialBal.Col = 6
        MSFgTrialBal.Focus()
        Toolbar1.Items.Item(toolbar_index(Toolbar1, "TALLYRE")).Visible = True
        Toolbar1.Items.Item(toolbar_index(Toolbar1, "NORMAL")).Visible = True
        ' Resetting to 0 marks the trial-balance view, matching the TB button being disabled
        ' below.
        IdentifySheet = 0
        ToolTip1.SetToolTip(PicBack, "Back to Tax Computation [F5]")
        Toolbar3.Items.Item(toolbar_index(Toolbar3, "PL")).Enabled = True
        Toolbar3.Items.Item(toolbar_index(Toolbar3, "BS")).Enabled = True
        Toolbar3.Items.Item(toolbar_index(Toolbar3, "TB")).Enabled = False
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "mnuExitBsPl_Click", False, True)
    End Sub
#End Region

End Class
