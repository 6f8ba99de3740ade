' Validates ITR workbooks imported from Excel, lays out the key labels, handles grid leave-cell
' events, exports the ITR format, and finds or creates sub-window rows in a grid. The import check
' reads marker and version cells from an INTER sheet and compares them with row-1 metadata of the
' MSFGform1 grids. It then runs the workbook's own commonvalidation macro and checks the final
' input column. The routines share form state such as gridid, rowsel, colsel and ay_First_part.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports VB = Microsoft.VisualBasic
Partial Class frmforms
    Inherits System.Windows.Forms.Form

#Region "validateitrxl"
    'For new form import from xl
    Private Function ValidateITRDataEntry_Xl(ByRef xlapp As Object, ByRef xlWB As Object, ByVal FinalInputcol As String, ByVal flgbrowse As Boolean) As Boolean
        ' Returns True only when every check passes and then either the final input column has
        ' zero width in both sheets or the user answers Yes to message 1230. Every early exit
        ' leaves the default False, and flg collects any failure.
        On Error GoTo ErrHandler
        Dim flg As Boolean
        Dim i As Integer
        Dim ay_First As String
        Dim tmpext1 As String
        Dim pos As Integer
        Dim VarRowNo As String
        Dim xlValidate As Object
        Dim Subwinname As String, cellval As String
        Dim lErrno As String

        ay_First = ""
        tmpext1 = ""
        xlValidate = Nothing
        ' When INTER exists, cell A1 must hold one of the two marker texts, or flg marks a
        ' failure. When INTER is missing, the workbook fails only if flgbrowse is set.
        If XlSheetExists(xlValidate, xlWB, "INTER", True) Then
            If Not (Trim(xlValidate.Cells(1, 1).value) = "$WiNsArAlXlImPoRt$") And Not (Trim(xlValidate.Cells(1, 1).value) = "$WiNsArAlXlImPoRt2$") Then
                flg = True
            Else

                For i = 0 To MSFGform1.Count - 1
                    'Second Validation
                    Subwinname = UCase(Trim(MSFGform1(i).TextMatrix(1, 16)))
                    ' Only grids whose row-1 column 16 is BalanceSheet or ProfitAndLossAccount are
                    ' compared. The surrounding commas force a whole-name match, so
                    ' ",BALANCESHEET," is found but a fragment such as "SHEET" is not.
                    If InStr(1, "," & UCase(Trim("BalanceSheet,ProfitAndLossAccount")) & ",", "," & Subwinname & ",", vbTextCompare) > 0 Then
                        cellval = ""
                        ' From 2022 on, the form's version "1" is compared with INTER cell G1.
                        ' Earlier, ay_First and tmpext1 both stay empty and Val gives 0 for each,
                        ' so that half of the tests never fires.
                        If ay_First_part >= 2022 Then
                            ay_First = "1"
                        End If

                        VarRowNo = getArgColVal(Subwinname, Trim(xlValidate.Cells(1, 6).value))
                        If ay_First_part >= 2022 Then
                            tmpext1 = Trim(xlValidate.Cells(1, 7).value)
                        End If
                        ' Takes the text between the first and last "$%V$%" markers in column 27.
                        ' For example, "x$%V$%12$%V$%" gives "12".
                        If InStr(1, Trim(MSFGform1(i).TextMatrix(1, 27)), "$%V$%", vbTextCompare) > 0 Then
                            cellval = Trim(MSFGform1(i).TextMatrix(1, 27))
                            pos = InStr(1, cellval, "$%V$%", vbTextCompare)
                            cellval = Mid(cellval, pos + Len("$%V$%"))
                            cellval = Mid(cellval, 1, InStrRev(cellval, "$%V$%", , vbTextCompare) - 1)
                        End If
                        ' A lower grid value or version gives 1407 and a higher one gives 1408,
                        ' and either aborts with False. Only equal values let the loop move on to
                        ' the next grid.
                        If Val(cellval) < Val(VarRowNo) Or (Val(ay_First) < Val(tmpext1)) Then
                            lErrno = "1407"
                            MsgWelrezo(lErrno, "", "", "")
                            xlValidate = Nothing
                            Exit Function
                        ElseIf Val(cellval) > Val(VarRowNo) Or (Val(ay_First) > Val(tmpext1)) Then
                            lErrno = "1408"
                            MsgWelrezo(lErrno, "", "", "")
                            xlValidate = Nothing
                            Exit Function

                        End If
                    End If
                Next

            End If

        Else
            If flgbrowse Then flg = True
        End If
        ' The workbook macro runs only when the earlier checks passed, and a failed macro run
        ' counts as a failure reported with 1236.
        If Not flg Then
            flg = Not RunCommonValidMacro_ITRXl(xlapp, xlWB)
        End If
        If flg Then
            lErrno = "1236"
            MsgWelrezo(lErrno, "", "", "")
            xlValidate = Nothing
            Exit Function
        End If
        ' A final input column that is still visible in sheet 1 or sheet 2 needs the user's
        ' confirmation. If the user declines, the Excel window is brought forward and False is
        ' returned.
        If xlWB.Worksheets(1).columns(FinalInputcol).columnwidth > 0 Or xlWB.Worksheets(2).columns(FinalInputcol).columnwidth > 0 Then

            lErrno = "1230"
            If MsgWelrezo(lErrno, "", "", "") = MsgBoxResult.Yes Then
                ValidateITRDataEntry_Xl = True
            Else
                xlapp.WindowState = -4137
                xlWB.Activate
                AppActivate(xlapp.Caption)
            End If
        Else
            ValidateITRDataEntry_Xl = True
        End If
        xlValidate = Nothing
        Exit Function
ErrHandler:
        ' Runtime errors are logged, and the function returns its default False.
        msglog(Err.Description & Space(10) & "ValidateITRDataEntry_Xl", False, True)

    End Function
    ''' <summary>
    ''' Runs the workbook's commonvalidation macro on worksheets 1 and 2, passing 1, with Excel
    ''' events and screen updating off. Returns True only when both runs finish, and the handler
    ''' turns both settings back on before returning False.
    ''' </summary>
    Function RunCommonValidMacro_ITRXl(ByRef xlapp As Object, ByRef xlWB As Object) As Boolean
        On Error GoTo ErrHandler
        Dim i As Integer

        xlapp.EnableEvents = False
        xlapp.ScreenUpdating = False
        For i = 1 To 2
            xlapp.Run("'" & xlWB.Name & "'!" & "commonvalidation", xlWB.Worksheets(i), 1)

        Next

        xlapp.EnableEvents = True
        xlapp.ScreenUpdating = True

        RunCommonValidMacro_ITRXl = True

        Exit Function
ErrHandler:
        xlapp.EnableEvents = True
        xlapp.ScreenUpdating = True
        msglog(Err.Description & Space(10) & "RunCommonValidMacro_ITRXl", False, True)
        RunCommonValidMacro_ITRXl = False


    End Function

#End Region
#Region "lblkey_setres"
    ''' <summary>
    ''' Flows the lblkey labels left to right across frahead, starting label 0 at the left edge. The
    ''' fit test works in twips, but positions are set in pixels with a 22-pixel gap.
    ''' </summary>
    Private Sub lblkey_setres()
        On Error GoTo ErrHandler
        Dim i As Integer
        Dim leftrefx As Integer

        lblkey(0).Left = 0
        leftrefx = PixelsToTwipsX(lblxmlhelp.Left)


        For i = 1 To lblkey.Count - 1
            If (PixelsToTwipsX(lblkey(i - 1).Left) + PixelsToTwipsX(lblkey(i - 1).Width) + 1000 + PixelsToTwipsX(lblkey(i).Width)) < (PixelsToTwipsX(frahead.Width) - leftrefx) Then
                lblkey(i).Top = lblkey(i - 1).Top
                lblkey(i).Left = lblkey(i - 1).Left + lblkey(i - 1).Width + 22
            Else
                lblkey(i).Top = TwipsToPixelsY(PixelsToTwipsY(lblkey(i - 1).Top) + 300)
                lblkey(i).Left = 0

            End If
            ' Grows frahead whenever a label's bottom passes the frame's bottom, so the last line
            ' of labels stays visible.
            If PixelsToTwipsY(lblkey(i).Top) + PixelsToTwipsY(lblkey(i).Height) > PixelsToTwipsY(frahead.Top) + PixelsToTwipsY(frahead.Height) Then
                frahead.Height = TwipsToPixelsY(PixelsToTwipsY(lblkey(i).Top) + PixelsToTwipsY(lblkey(i).Height))
            End If
        Next
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "lblkey_setres", False, True)
    End Sub
#End Region
#Region "msfg_fbt mouseevents"
    Private Sub msfg_fbt_LeaveCell(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles msfg_fbt.LeaveCell
        On Error GoTo ErrHandler
        ' Passes True to FlexRowCurCellComboPicSet for the fringe-benefit grid as the cell is
        ' left.
        FlexRowCurCellComboPicSet(msfg_fbt, True)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "msfg_fbt_LeaveCell", False, True)
    End Sub

#End Region
#Region "MSFGform1_LeaveCell"
    Private Sub MSFGform1_LeaveCell(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MSFGform1.LeaveCell
        ' Maps the sender to its MSFGform1 index before the error handler is active, so a failure
        ' here is not logged by this routine.
        Dim Index As Integer = MSFGform1.GetIndex(eventSender)
        On Error GoTo ErrHandler
        FlexRowCurCellComboPicSet(MSFGform1(Index), True)

        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "MSFGform1_LeaveCell", False, True)
    End Sub
#End Region
#Region "ExportFormatToExcel_ITR"
    ''' <summary>
    ''' Saves the grid position and refuses to export when FileLockedByError is 1 or the assessment
    ''' year is before the cutoff. It commits any open text edit, exports, and then restores the
    ''' grid, cell and focus.
    ''' </summary>
    Private Sub ExportFormatToExcel_ITR(Optional ByVal WithValues As Boolean = False)
        On Error GoTo ErrHandler
        Dim vartag As String
        Dim varcolno As Integer
        Dim varrowno As Integer
        Dim xlapp As Object
        Dim ExportCancelled As Boolean
        Dim prevgridid As Integer
        Dim varitrfrmpath As String
        prevgridid = gridid
        xlapp = Nothing


        If FileLockedByError = 1 Then
            MsgWelrezo(VC_errmsgid, "action", "export formats", "")
            Exit Sub
        End If
        ' "2024-2025" gives Val("2024") - 2 = 2022, so the message shows "2022-23".
        varitrfrmpath = CStr(Val(Mid("2024-2025", 1, 4)) - 2)

        If ay_First_part < Val(varitrfrmpath) Then
            MsgWelrezo("289", "year", varitrfrmpath & "-" & VB.Right(CStr(Val(varitrfrmpath) + 1), 2), "")
            Exit Sub
        End If
        varrowno = rowsel
        varcolno = colsel
        vartag = checkfordatavalidity(Trim(MSFGform1(gridid).TextMatrix(rowsel, 11)), Trim(MSFGform1(gridid).TextMatrix(rowsel, 15)), -1)
        If txtinput.Visible = True Then
            ' The salary item list is hidden when the tag starts with L or W and the column has a
            ' P control.
            If (Mid(Trim(vartag), 1, 1) = "L" Or Mid(Trim(vartag), 1, 1) = "W") And ThisColHasControl(MSFGform1(gridid).TextMatrix(rowsel, 10), "P", colsel, "", False) Then
                lstsalaryitems.Visible = False
            End If
            ' Calling the leave handler stores the pending txtinput value before the export reads
            ' the grid.
            txtinput_Leave(txtinput, New System.EventArgs())
            txtinput.Visible = False
        End If
        'Export to Excel Comment
        mnuexport_Click_Event(xlapp, ExportCancelled, WithValues)


        rowsel = varrowno
        colsel = varcolno
        ' The export can switch gridid, so the original grid is reinitialised before it becomes
        ' current again.
        If gridid <> prevgridid Then
            set_initial_values_in_grid(prevgridid)
        End If
        gridid = prevgridid
        MSFGform1(gridid).Row = rowsel
        MSFGform1(gridid).Col = colsel
        SetBackFocus(MSFGform1(gridid))

        ' On cancel, the Excel instance passed back through xlapp is made visible.
        If ExportCancelled Then
            MsgWelrezo("288", "", "", "")
            xlapp.Application.Visible = True
        End If
        xlapp = Nothing


        Exit Sub
ErrHandler:
        xlapp = Nothing
        msglog(Err.Description & Space(10) & "ExportFormatToExcel_ITR", False, True)
    End Sub
#End Region
    ''' <summary>
    ''' Scans column 17 for the row whose name matches MySubWindowName, ignoring case and
    ''' surrounding spaces and taking only the text before any "+". Returns that row index, or 0
    ''' when nothing matches, so a match in row 0 looks the same as no match.
    ''' </summary>
    Private Function CheckAndCreateSubWindow(ByVal msfg As AxwingridCAERPV1.Axwingrid, ByRef MySubWindowName As String, Optional ByVal called_from_import_from_excel As Boolean = False) As Integer
        Dim flg As Boolean
        Dim pos As Integer, i As Integer
        Dim cnt As Integer
        On Error GoTo ErrHandler
        For i = 0 To msfg.Rows - 1
            If InStr(1, msfg.TextMatrix(i, 17), MySubWindowName) > 0 Then
                flg = False
                ' With no "+", the name itself must match. With a "+", only the part before it is
                ' compared, so "Sch1+4" matches "Sch1".
                If InStr(1, msfg.TextMatrix(i, 17), "+") = 0 Then
                    If UCase(Trim(msfg.TextMatrix(i, 17))) = UCase(Trim(MySubWindowName)) Then
                        flg = True
                    End If
                Else
                    If UCase(Trim(Mid(msfg.TextMatrix(i, 17), 1, InStr(1, msfg.TextMatrix(i, 17), "+") - 1))) = UCase(Trim(MySubWindowName)) Then
                        flg = True
                    End If
                End If

                If flg Then
                    If InStr(1, msfg.TextMatrix(i, 17), "+") = 0 Then
                        rowsel = i
                        ' msfg.Tag is a running counter, so with Tag "3" the row becomes "Sch1+4"
                        ' before the sub-window is created. It is created in frmfbt's grid when
                        ' specialFBT_flag is 1.
                        msfg.Tag = Val(msfg.Tag) + 1

                        msfg.TextMatrix(rowsel, 17) = msfg.TextMatrix(rowsel, 17) & "+" & msfg.Tag
                        If specialFBT_flag = 1 Then
                            Call create_form1_subwindow_TLY(msfg.TextMatrix(rowsel, 17), msfg, i, frmfbt.msfg_fbt, called_from_import_from_excel)
                        Else
                            Call create_form1_subwindow_TLY(msfg.TextMatrix(rowsel, 17), msfg, i, msfg_fbt, called_from_import_from_excel)

                        End If
                    Else
                        ' An existing sub-window is found as a later row whose column 0 equals the
                        ' full suffixed name.
                        cnt = 0
                        For pos = i + 1 To msfg.Rows - 1
                            If Trim(msfg.TextMatrix(pos, 0)) = Trim(msfg.TextMatrix(i, 17)) Then
                                cnt = pos
                                Exit For
                            End If
                        Next
                        If cnt > 0 Then


                            ' The column count is the number before the first "\" in column 31.
                            ' For example, "12\..." gives 12.
                            totalsubwindowcolumns = Val(Trim(Mid(Trim(msfg.TextMatrix(cnt, 31)), 1, InStr(1, Trim(msfg.TextMatrix(cnt, 31)), "\") - 1)))


                            ' From 2020 on, a non-empty ±P± argument in column 20 is rewritten by
                            ' GetOrSetArgValue in set mode with "E".
                            If ay_First_part >= 2020 Then

                                If Trim(GetOrSetArgValue(msfg.TextMatrix(cnt, 20), "±P±", "±P±", "", False, "")) <> "" Then
                                    msfg.TextMatrix(cnt, 20) = GetOrSetArgValue(msfg.TextMatrix(cnt, 20), "±P±", "±P±", "", True, "E")

                                End If
                            End If
                        End If
                    End If

                    CheckAndCreateSubWindow = i
                    Return CheckAndCreateSubWindow
                End If
            End If
        Next
        Return CheckAndCreateSubWindow
ErrHandler:
        msglog(Err.Description & Space(10) & "CheckAndCreateSubWindow", False, True)

    End Function
End Class
