' Chooses the tooltip text and mouse cursor for the grid cell under the pointer, and keeps a
' textbox caret out of a leading label when it is clicked. Most decisions read marker strings from
' column 27 of the hovered row. grid_mousemove_event first picks a context-specific tooltip, for
' GST download rows or Tally import rows, and records whether one was shown in displaytooltip. It
' then tries the NI, WI, right-click arrow and HLP cursors in that order, each only while
' htmlcursorreq is still False. It clears the icon if none applied and finally shows a default
' tooltip or hides the label. textbox_click_event relies on the module-level rowsel and colsel.
Imports System.Math
Imports ADODB
Imports System.Security.Cryptography
Imports Microsoft.Win32
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic

Partial Module modFunction
    
#Region "Grid Functions"
    '05-Mar-2013
    Public Sub grid_mousemove_event(ByRef frm As System.Windows.Forms.Form, ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByVal lblgtooltip As System.Windows.Forms.Label, ByRef Button As Integer, ByRef Shift As Integer, ByRef X As Single, ByRef Y As Single, Optional ByVal rightclikcodereq As Boolean = False, Optional ByVal frmfbtmain As Boolean = False, Optional ByVal frmformsmain As Boolean = False)
        Dim htmlcursorreq As Boolean
        Dim displaytooltip As Boolean
        On Error GoTo ErrHandler
        Dim tempstr As String
        Dim tempstrmonth As String
        Dim tempgrpid As String

        If frmfbtmain = True Then
            If GST_Software = 1 Then
                ' GST tooltips apply only when the row's column 27 carries the JSON icon marker
                ' and the pointer is in column 3.
                If InStr(1, msfg1.get_TextMatrix(msfg1.MouseRow, 27), "$%JSONICON$%YES$%JSONICON$%", CompareMethod.Text) > 0 And msfg1.MouseCol = 3 Then
                    ' The current month is upper-cased and trimmed so the month-name comparisons
                    ' on the non-annual branch match exactly.
                    tempstrmonth = UCase(Trim(result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GetGSTCurMonth", ""))))
                    'GSTANNUAL
                    If special_sw_name = "GSTANNUAL" Then
                        '20.02.2021
                        tempstr = (result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GC_GSTR9_9A_CAPTION", "")))
                        ' Annual-return tooltips appear only when the configured caption is one of
                        ' these two values; any other caption shows nothing on this branch.
                        If tempstr = "GSTR-9A" Or tempstr = "GSTR-9/9C" Then
                            If InStr(1, msfg1.get_TextMatrix(msfg1.MouseRow, 27), "$%JSONGRPID$%GSTR9C$%JSONGRPID$%", CompareMethod.Text) > 0 Then
                                If CanshowTooltip(Val(X), Val(Y), msfg1, frm) Then
                                    ' Assessment years before 2022 get the older "Download Data -
                                    ' Import" wording; later years get the combined
                                    ' download-and-import text.
                                    If ay_First_part < 2022 Then
                                        ' Tooltip coordinates are made relative to the form, e.g.
                                        ' X = 5000 with frm.Left = 1200 places the label at 3800.
                                        showtooltip_new(lblgtooltip, msfg1, "Download GSTR-9 data - Import to software", msfg1.MouseRow, Val(X) - frm.Left, Val(Y) - frm.Top)
                                    Else
                                        showtooltip_new(lblgtooltip, msfg1, "Download & import GSTR-9 data ", msfg1.MouseRow, Val(X) - frm.Left, Val(Y) - frm.Top)
                                    End If
                                    displaytooltip = True
                                End If
                            Else
                                If InStr(1, msfg1.get_TextMatrix(msfg1.MouseRow, 27), "$%JSONGRPID$%GSTR9$%JSONGRPID$%", CompareMethod.Text) > 0 Then
                                    If CanshowTooltip(Val(X), Val(Y), msfg1, frm) Then
                                        If ay_First_part < 2022 Then
                                            showtooltip_new(lblgtooltip, msfg1, "Download Data  -  Import to software", msfg1.MouseRow, Val(X) - frm.Left, Val(Y) - frm.Top)
                                        Else
                                            showtooltip_new(lblgtooltip, msfg1, "Download & import GSTR-9 Auto-computed data  ", msfg1.MouseRow, Val(X) - frm.Left, Val(Y) - frm.Top)
                                        End If
                                        displaytooltip = True
                                    End If
                                Else
                                    If CanshowTooltip(Val(X), Val(Y), msfg1, frm) Then
                                        If ay_First_part < 2022 Then
                                            showtooltip_new(lblgtooltip, msfg1, "Download Data  -  Import to software", msfg1.MouseRow, Val(X) - frm.Left, Val(Y) - frm.Top)
                                        Else
                                            ' Any occurrence of GSTR2B anywhere in column 27
                                            ' selects the 2B wording; otherwise the row is treated
                                            ' as 2A.
                                            If InStr(1, msfg1.get_TextMatrix(msfg1.MouseRow, 27), "GSTR2B", CompareMethod.Text) > 0 Then
                                                showtooltip_new(lblgtooltip, msfg1, "Download & import GSTR-2B data ", msfg1.MouseRow, Val(X) - frm.Left, Val(Y) - frm.Top)
                                            Else
                                                showtooltip_new(lblgtooltip, msfg1, "Download & import GSTR-2A data ", msfg1.MouseRow, Val(X) - frm.Left, Val(Y) - frm.Top)
                                            End If
                                        End If

                                        displaytooltip = True
                                    End If
                                End If
                            End If
                        End If
                    Else

                        ' The year and month gate admits, for example, ay_First_part = 2022 with
                        ' "FEBRUARY", and admits 2023 for any month. It rejects 2022 with "APRIL",
                        ' so no tooltip is set and the fallback at the end runs.
                        If ay_First_part >= 2023 Or (ay_First_part = 2022 And (tempstrmonth = "JANUARY" Or tempstrmonth = "FEBRUARY" Or tempstrmonth = "MARCH")) Then
                            ' The JSONGRPID value is extracted from column 27 and compared exactly
                            ' below; a group id not listed leaves displaytooltip False.
                            tempgrpid = UCase(Trim(getSpaceColSpecialStringValues(msfg1.get_TextMatrix(msfg1.MouseRow, 27), "JSONGRPID", 3)))
                            If tempgrpid = "GSTR1" Then
                                If CanshowTooltip(Val(X), Val(Y), msfg1, frm) Then
                                    showtooltip_new(lblgtooltip, msfg1, "Download & import GSTR-1 data ", msfg1.MouseRow, Val(X) - frm.Left, Val(Y) - frm.Top)
                                    displaytooltip = True
                                End If

                            ElseIf tempgrpid = "GSTR3B/GSTR3BCASH" Then
                                If CanshowTooltip(Val(X), Val(Y), msfg1, frm) Then
                                    showtooltip_new(lblgtooltip, msfg1, "Download & import GSTR-3B data ", msfg1.MouseRow, Val(X) - frm.Left, Val(Y) - frm.Top)
                                    displaytooltip = True
                                End If

                            ElseIf tempgrpid = "GSTR2/GSTR2B" Then
                                If CanshowTooltip(Val(X), Val(Y), msfg1, frm) Then
                                    showtooltip_new(lblgtooltip, msfg1, "Download & import GSTR-2B data ", msfg1.MouseRow, Val(X) - frm.Left, Val(Y) - frm.Top)
                                    displaytooltip = True
                                End If

                            ElseIf tempgrpid = "GSTR7" Then
                                If CanshowTooltip(Val(X), Val(Y), msfg1, frm) Then
                                    showtooltip_new(lblgtooltip, msfg1, "Download & import GSTR-7 data ", msfg1.MouseRow, Val(X) - frm.Left, Val(Y) - frm.Top)
                                    displaytooltip = True
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Else
            ' The Tally branch is considered only when frmfbtmain is False.
            If frmformsmain Then

                If InStr(1, msfg1.get_TextMatrix(msfg1.MouseRow, 27), "$%TLY$%", CompareMethod.Text) > 0 Then

                    ' The TLY marker in the row is not enough; it must also apply to the hovered
                    ' column before the import tooltip is offered.
                    If ThisColHasControl(msfg1.get_TextMatrix(msfg1.MouseRow, 27), "$%TLY$%", msfg1.MouseCol, "", False) Then
                        If CanshowTooltip(Val(X), Val(Y), msfg1, frm) Then
                            ' The wording depends on whether cell (5, 31) of the main form's grid
                            ' is empty: empty means Tally, filled means Trial Balance.
                            If frmmain.msfg1.get_TextMatrix(5, 31) = "" Then
                                showtooltip_new(lblgtooltip, msfg1, "Import from Tally", msfg1.MouseRow, Val(X) - frm.Left, Val(Y) - frm.Top)
                            Else
                                showtooltip_new(lblgtooltip, msfg1, "Import from Trial Balance", msfg1.MouseRow, Val(X) - frm.Left, Val(Y) - frm.Top)
                            End If
                            displaytooltip = True
                        End If
                    End If
                End If
            End If

        End If

        ' NI hand cursors are tried before WI, and the WI check runs only if the NI step left
        ' htmlcursorreq False.
        If InStr(1, msfg1.get_TextMatrix(msfg1.MouseRow, 27), "$%NI$%", CompareMethod.Text) > 0 Then
            set_handcursor_forcell(msfg1, htmlcursorreq, X - frm.Left, Y - frm.Top, "NI", displaytooltip)
        End If
        If htmlcursorreq = False Then
            If InStr(1, msfg1.get_TextMatrix(msfg1.MouseRow, 27), "$%WI$%", CompareMethod.Text) > 0 Then
                set_handcursor_forcell(msfg1, htmlcursorreq, X - frm.Left, Y - frm.Top, "WI", displaytooltip)
            End If
        End If

        If htmlcursorreq = False Then
            If rightclikcodereq Then
                ' The arrow cursor is used only on column 0 of rows whose column 9 holds "0", and
                ' only when the caller asked for right-click handling.
                If msfg1.MouseCol = 0 Then
                    If msfg1.get_TextMatrix(msfg1.MouseRow, 9) = "0" Then
                        msfg1.SetMouseIcon(curdir1 & "\Icons\Arrow.cur")
                        htmlcursorreq = True
                    End If
                End If
            End If
        End If

        If htmlcursorreq = False Then
            If InStr(1, msfg1.get_TextMatrix(msfg1.MouseRow, 27), "$%HLP$%", CompareMethod.Text) > 0 Then
                set_handcursor_forcell_for_help(msfg1, htmlcursorreq, X - frm.Left, Y - frm.Top, "HLP", displaytooltip)
            End If
        End If
        ' If no step set a cursor, the custom icon is cleared so a hand or arrow from a previous
        ' cell does not linger.
        If htmlcursorreq = False Then msfg1.SetMouseIcon("")
        ' The fallback runs only when no specific tooltip was shown. It calls showtooltip_new with
        ' empty text when the position allows a tooltip, and otherwise hides the label.
        If displaytooltip = False Then
            If CanshowTooltip(Val(X), Val(Y), msfg1, frm) Then
                showtooltip_new(lblgtooltip, msfg1, "", msfg1.MouseRow, Val(X) - frm.Left, Val(Y) - frm.Top)
            Else
                lblgtooltip.Visible = False
            End If
        End If
        Exit Sub
ErrHandler:
        ' Errors are logged with the procedure name and not raised, so a failing lookup during
        ' mouse movement only ends this call.
        msglog(Err.Description & Space(10) & "grid_mousemove_event", False, True)
    End Sub
    '05-Mar-2013

    Sub textbox_click_event(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef txtinput As System.Windows.Forms.TextBox)
        On Error GoTo ErrHandler
        ' Caret adjustment applies only in column 1, for rows whose default-list check reports
        ' LIST and whose cell text has no colon.
        If colsel = 1 Then
            If InStr(1, DefaultListCheck(msfg1, rowsel, 1, 0), "LIST") > 0 And InStr(1, msfg1.get_TextMatrix(rowsel, colsel), ":") = 0 Then
                ' The caret is pushed past the first double space. For text "ABC  Sales", InStr
                ' gives 4, so any caret before 5 moves to index 5, just before "S". Text without a
                ' double space gives 0 and is left alone.
                If txtinput.SelectionStart < InStr(1, LTrim(txtinput.Text), "  ") + 1 And InStr(1, LTrim(txtinput.Text), "  ") <> 0 Then
                    txtinput.SelectionStart = InStr(1, LTrim(txtinput.Text), "  ") + 1
                End If
            End If
        End If
        Exit Sub
ErrHandler:
        ' Click errors are logged with the procedure name rather than raised, matching the
        ' mouse-move handler.
        msglog(Err.Description & Space(10) & "textbox_click_event", False, True)
    End Sub

    
#End Region

   
End Module
