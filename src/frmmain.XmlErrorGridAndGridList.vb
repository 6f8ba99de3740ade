' Manages the main form's XML error and warning grids and its shared list box, lstGrids.
' XmlErrGridSet chooses which error rows stay visible, and the Excel export copies only the rows
' and columns that are visible in the grid. Rows hidden in the grid are therefore left out of the
' workbook. lstGrids.Tag holds the list's current mode, and each list handler branches on it.
' Gridfocus is a form-wide flag that makes SelectedIndexChanged do nothing while it is True.
Option Strict Off
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class frmmain
	Inherits System.Windows.Forms.Form

	Public WithEvents cmdXmlExcel As System.Windows.Forms.Button

    Private Sub XmlErrGridSet(Optional ByRef Specialxmlflag As Byte = 0)
        On Error GoTo ERR_
        Dim i As Integer
        Dim lvtext As Integer

        ' lvtext is the row count from XMLMSFGXMLRows for this flag. The loops start at 1, so row
        ' 0, the header, keeps its height.
        lvtext = XMLMSFGXMLRows(msfgxml, Specialxmlflag)
        If chkShowAll(0).CheckState = System.Windows.Forms.CheckState.Unchecked Then
            For i = 1 To lvtext
                ' The height is reset to 0 first, so a row's visibility depends only on the test
                ' below and not on an earlier filter.
                msfgxml.RowHeight(i) = 0

                ' A cell counts as filled only if something other than dashes and spaces remains.
                ' For example, "- -" trims to "", so the row stays hidden.
                If Trim(Replace(msfgxml.TextMatrix(i, msfgxml.Cols - 3), "-", "")) <> "" Then
                    msfgxml.RowHeight(i) = rowheight + 110
                End If
            Next i

        Else
            For i = 1 To lvtext
                msfgxml.RowHeight(i) = 0

                ' With "show all" checked, a row is shown if column 2 or column Cols-3 holds real
                ' text.
                If Trim(Replace(msfgxml.TextMatrix(i, 2), "-", "")) <> "" Then
                    msfgxml.RowHeight(i) = rowheight + 110
                ElseIf Trim(Replace(msfgxml.TextMatrix(i, msfgxml.Cols - 3), "-", "")) <> "" Then
                    msfgxml.RowHeight(i) = rowheight + 110
                End If
            Next i

        End If
        ' This runs after all heights are set, so SplCharErrlinkFormula is applied only to visible
        ' rows.
        For i = 1 To lvtext
            If msfgxml.RowHeight(i) > 0 Then
                SplCharErrlinkFormula(msfgxml, i)
            End If
        Next i

        FrmXML.Visible = True
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Arrow
        Exit Sub
ERR_:
        msglog(Err.Description & Space(10) & "XmlErrGridSet", False, True)
    End Sub

    'added for getting the message back on 10.12.2013
    Private Sub cmdXmlExcel_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmdXmlExcel.Click
        On Error GoTo ErrHandler

        ' Integer division by 15 picks the view. Values 0 to 14 give 0, the error view, and 15 to
        ' 29 give 1, the warning view. Any other value does nothing.
        If Xml_err_view \ 15 = 0 Then
            'Error View

            Dim Specialxmlflag As Byte

            Dim str As Object
            ' The tag is upper-cased for Select Case. The InStr fallback compares without regard
            ' to case and wraps the tag in pipes, so "FORMGSTR1" cannot match inside
            ' "|FORMGSTR1A|".
            str = UCase(FrmXML.Tag)

            Select Case str
                Case "FORM3CD"
                    ' Specialxmlflag reaches XMLMSFGXMLRows and changes the row count used for
                    ' export: 3 for FORM3CD, 4 for the listed forms, 0 otherwise.
                    Specialxmlflag = 3
                Case "FORM29B", "FORM10B", "FORM3CEB", "FORMBB"
                    Specialxmlflag = 4
                Case Else
                    If InStr(1, "|FORM10BB|FORMGSTR1|FORMGSTR2|FORMGSTR3|FORMGSTR3B|FORMGSTR4|FORMGSTR5|FORMGSTR6|FORMGSTR7|FORMGSTR8|FORM29C|FORMGSTR1A|FORMGSTR9|FORMGSTR9A|FORMGSTR9C|FORMGSTRCMP|", "|" & Trim(FrmXML.Tag) & "|", CompareMethod.Text) > 0 Then
                        Specialxmlflag = 4
                    End If
            End Select

            cmdXmlExcel_Click_event(msfgxml, Specialxmlflag)

        ElseIf Xml_err_view \ 15 = 1 Then
            'Warning View
            cmdXmlExcel_Click_event(msfgWarning)
        End If

        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "cmdXmlExcel", False, True)
    End Sub

    'newly added sub for getting this excel print on 10.12.2013 (update the highlighted message in excel as bold)

    Public Sub cmdXmlExcel_Click_event(ByRef msfgError_warning As AxwingridCAERPV1.Axwingrid, Optional ByRef Specialxmlflag As Byte = 0, Optional ByRef error_desc As String = "")
        ' Copies the visible cells of the given grid into a new workbook. On failure, the ByRef
        ' error_desc receives the message, so callers can check it as well as the log.
        On Error GoTo ErrHandler

        Dim ObjExcel As Object
        Dim vrow As Integer
        Dim vCol As Integer
        Dim vrow1 As Integer
        Dim vCol1 As Integer
        Dim ObjNewWorkBook As Object 'excel.Workbook
        Dim xlsheet As Object
        Dim rowsvalue As Integer

        CreateExcelappObject(ObjExcel)

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        ' Uses the same view test as the caller. If Xml_err_view fits neither view, rowsvalue
        ' stays 0 and no rows are copied, but the workbook is still shown.
        If Xml_err_view \ 15 = 0 Then
            'Error View
            rowsvalue = XMLMSFGXMLRows(msfgError_warning, Specialxmlflag)
        ElseIf Xml_err_view \ 15 = 1 Then
            'Warning View
            rowsvalue = msfgError_warning.Rows
        End If

        ObjExcel.Workbooks.add()
        ObjNewWorkBook = ObjExcel.Workbooks(1)
        pictooltip.Visible = False
        lbltooltip.Visible = False


        xlsheet = ObjNewWorkBook.Worksheets(1)

        ' vrow1 and vCol1 are sheet positions that advance only when something is written, so
        ' hidden rows and zero-width columns leave no gaps. For example, if grid rows 0, 1 and 3
        ' are visible and row 2 is hidden, they land in sheet rows 1, 2 and 3.
        vrow1 = 1

        ' The loop counters are 1-based while the grid indexes are 0-based, hence vrow - 1 and
        ' vCol - 1. This includes the header row 0.
        For vrow = 1 To rowsvalue
            vCol1 = 1
            'To avoid the hidden rows
            If msfgError_warning.RowHeight(vrow - 1) > 0 Then
                For vCol = 1 To msfgError_warning.Cols
                    If msfgError_warning.ColWidth(vCol - 1) > 0 Then

                        '  'added on 07-10-2011 to get the number in proper format (formatted value)
                        With msfgError_warning
                            ' Each cell receives the grid text with a trailing space appended.
                            xlsheet.Cells(vrow1, vCol1).value = (.TextMatrix(vrow - 1, vCol - 1)) & " "
                        End With

                        ''to make the first row bold

                        If vrow1 = 1 Then

                            ' Sheet row 1 is the first visible grid row, normally the header, and
                            ' is set bold.
                            xlsheet.Cells(vrow1, vCol1).Font.Bold = True

                        End If

                        vCol1 = vCol1 + 1
                    End If
                Next vCol

                vrow1 = vrow1 + 1
            End If
        Next vrow

        If Xml_err_view \ 15 = 0 Then
            'Error View

            xlsheet.Cells(, 1).columnwidth = 4
            xlsheet.Cells(, 2).columnwidth = 25

            ' rowsvalue is recomputed from two TextUsedRangeRowCol calls (the second is
            ' subtracted, then 1 is added). It becomes the last row of the wrap ranges, which
            ' start at row 2 so the header row is left unwrapped.
            rowsvalue = TextUsedRangeRowCol(xlsheet, False, False, True, False) - TextUsedRangeRowCol(xlsheet, True, False, False, False) + 1

            xlsheet.Range("B2:B" & rowsvalue).WrapText = True

            xlsheet.Cells(, 3).columnwidth = 25
            xlsheet.Range("C2:C" & rowsvalue).WrapText = True

            xlsheet.Cells(, 4).columnwidth = 9
            xlsheet.Range("D2:D" & rowsvalue).WrapText = True

            xlsheet.Cells(, 5).columnwidth = 52
            xlsheet.Range("E2:E" & rowsvalue).WrapText = True

            xlsheet.Cells(, 6).columnwidth = 20
            xlsheet.Range("F2:F" & rowsvalue).WrapText = True

            xlsheet.Cells(, 7).columnwidth = 20

        ElseIf Xml_err_view \ 15 = 1 Then
            'Warning View

            xlsheet.Cells(, 1).columnwidth = 25
            xlsheet.Cells(, 2).columnwidth = 80
        End If


        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Arrow

        ' Excel is made visible with the new workbook open. The references are then released
        ' without closing the workbook or quitting Excel, so the user keeps the sheet.
        ObjExcel.Visible = True ' we get the object referenced for excel

        ObjNewWorkBook = Nothing
        ObjExcel = Nothing

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Arrow

        Exit Sub

ErrHandler:
        error_desc = Err.Description & Space(10) & "cmdXmlExcel_Click_event"
        msglog(Err.Description & Space(10) & "cmdXmlExcel_Click_event", False, True)

    End Sub

    Private Sub Label1_DoubleClick(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Label1.DoubleClick
        Dim Index As Integer = Label1.GetIndex(eventSender)

        On Error GoTo ErrHandler
        ' Only the label with index 11 reacts, and only while caniE is True.
        If Not caniE Or Not (Index = 11) Then Exit Sub
        Label1_DblClick_event()

        Exit Sub
ErrHandler:

        msglog(Err.Description & Space(10) & "label1_DblClick", False, True)

    End Sub

    Private Sub Label1_DblClick_event()

        On Error GoTo ErrHandler

        ' The list is filled from this form's grids and then from MDIItax's grids. The True and
        ' False arguments are the only difference between the two calls.
        GetGrids(Me, lstGrids, True)
        GetGrids(MDIItax, lstGrids, False)

        lstGrids.Top = VB6.TwipsToPixelsY(1195)
        ' The list is placed 200 twips to the right of the left edge of label 11, with sizes
        ' converted from twips to pixels.
        lstGrids.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Label1(11).Left) + 200)
        lstGrids.Width = VB6.TwipsToPixelsX(3100)
        lstGrids.Height = VB6.TwipsToPixelsY(2190)
        ' This tag makes the DoubleClick and Leave handlers return at once, so the list stays open
        ' and unchanged in export mode.
        lstGrids.Tag = "OFFICEGRIDEXPORT"

        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "Label1_DblClick_event", False, True)

    End Sub

    Private Sub lstGrids_SelectedIndexChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles lstGrids.SelectedIndexChanged
        On Error GoTo ErrHandler

        ' Programmatic changes made while Gridfocus is True, as in the taxpayer-type branch, are
        ' ignored here.
        If Gridfocus = True Then Exit Sub ' Added this constant for avoiding from the del button click issue (27feb12)

        If UCase(Trim(lstGrids.Tag)) = "QUARTERMONTH" Then
            txtname(18).Text = lstGrids.Text 'No need to do UCase for name
            chkQuarterMonthvalEnterd()
            lstGrids.Visible = False
            formtogrid(Me, msfg1, -1, -1)
        End If

        Exit Sub
ErrHandler:
        msglog(Err.Description & "lstGrids_Click", False, True)
    End Sub

    Private Sub lstGrids_DoubleClick(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles lstGrids.DoubleClick
        On Error GoTo ErrHandler
        Dim gridChange As Boolean = Gridfocus
        Dim mssg As String

        ' If no item is selected, nothing is applied.
        If lstGrids.SelectedIndex < 0 Then Exit Sub

        If UCase(Trim(lstGrids.Tag)) = "OFFICEGRIDEXPORT" Then Exit Sub

        If UCase(Trim(lstGrids.Tag)) = "TAXPAYERTYPE" Then

            ' Changing to a different taxpayer type is refused with message "1779" when
            ' CheckMonthlySubtbl_Entered returns True. The list is hidden and nothing else
            ' changes.
            If UCase(Trim(lstGrids.Text)) <> UCase(Trim(msfg1.TextMatrix(7, 19))) Then
                If CheckMonthlySubtbl_Entered() = True Then
                    mssg = "1779"
                    MsgWelrezo(mssg, "", "", "")
                    lstGrids.Visible = False
                    Exit Sub
                End If
            End If

            Label1(28).Text = lstGrids.Text

            If GST_Software = 1 Then hide_unhide_customer_goods_list()

            If UCase(Trim(lstGrids.Text)) <> UCase(Trim(msfg1.TextMatrix(7, 19))) Then
                ' msfg1 row 7, column 19 holds the taxpayer type. Column 29 of that row is cleared
                ' only when the type actually changes.
                msfg1.TextMatrix(7, 29) = ""
            End If
            msfg1.TextMatrix(7, 19) = lstGrids.Text
            If GST_Software = 1 Then Enable_Einvoice()
            lstGrids.Visible = False
            txtname(17).Text = Set_Forms_BasedOnTaxPayerType()
            txtname(23).Text = FormsToDispayinHomewindw()
            txtname(11).Focus()
            txtname(11).SelectionLength = 0

            ShowMonthMenu_BasedonPeriod()

            'Setting the qrmp plist as empty, then the plist q should be invisible.
            gridChange = Gridfocus
            ' Gridfocus is held True while the checkbox and the QRMP list are reset, so
            ' SelectedIndexChanged ignores those changes. It is then restored to its earlier
            ' value.
            Gridfocus = True
            ChkArray(10).CheckState = System.Windows.Forms.CheckState.Unchecked
            set_QRMPlist("")
            Gridfocus = gridChange
            set_qrmp_controls_visibility()

            GST_E_retrnnPaprRetrnVisblty(False, Nothing)
            ChkArray(9).CheckState = System.Windows.Forms.CheckState.Unchecked

            '''''Quarterly return comparision
            Quarter_chkboxVsblty()
            toolbarvisible()
        ElseIf UCase(Trim(lstGrids.Tag)) = "QUARTERMONTH" Then
            txtname(18).Text = lstGrids.Text 'No need for UCase for names
            chkQuarterMonthvalEnterd()
            formtogrid(Me, msfg1, -1, -1)
            lstGrids.Visible = False
        End If
        Exit Sub
ErrHandler:
        ' Restores the flag saved at entry, so that an error does not leave list selection events
        ' suppressed.
        Gridfocus = gridChange
        msglog(Err.Description & "lstGrids_DblClick", False, True)
    End Sub

    Private Sub lstGrids_KeyPress(ByVal eventSender As Object, ByVal eventArgs As KeyPressEventArgs) Handles lstGrids.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        On Error GoTo ErrHandler
        ' Pressing Enter acts as a double click, but only in TAXPAYERTYPE mode.
        If KeyAscii = System.Windows.Forms.Keys.Return Then
            If UCase(Trim(lstGrids.Tag)) = "TAXPAYERTYPE" Then
                lstGrids_DoubleClick(lstGrids, New System.EventArgs())
            End If
        End If
        GoTo EventExitSub
ErrHandler:
        msglog(Err.Description & "lstGrids_KeyPress", False, True)
EventExitSub:
        ' The key is passed back unchanged. It is marked handled only when KeyAscii is 0.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub lstGrids_Leave(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles lstGrids.Leave
        On Error GoTo ErrHandler

        ' In export mode the list stays visible when it loses focus. In every other mode
        ' LSTGridVisibility(False) hides it.
        If UCase(Trim(lstGrids.Tag)) = "OFFICEGRIDEXPORT" Then Exit Sub

        LSTGridVisibility(False)

        Exit Sub
ErrHandler:
        msglog(Err.Description & "lstGrids_LostFocus", False, True)
    End Sub

End Class
