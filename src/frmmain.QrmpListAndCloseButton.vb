' Handles the quarter check list and the close button of the main form. Checking a quarter in
' lst_qrmp is validated against the return type that a grid formula yields for that quarter. An
' accepted change is copied forward to later quarters that have no type, and the period summary in
' txtname(20) is rebuilt. Leaving the list hides it and calls formtogrid for msfg1. The shared
' Gridfocus flag turns validation off in the check handler and decides the menu updates on Leave.
' Close resets error, tooltip and menu state through cmdclose_Click_Event, whose flag decides
' whether BackTo_DataEntry and FromItr survive for the click handler to read afterwards.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class frmmain
    Inherits System.Windows.Forms.Form

    Public WithEvents cmdclose As System.Windows.Forms.Button

    ''' <summary>
    ''' Runs before the check state changes, so eventArgs.NewValue is the pending state while the
    ''' list still shows the old one. The handler may veto the change, copy it forward to later
    ''' quarters, and then rewrite the period summary.
    ''' </summary>
    Private Sub lst_qrmp_ItemCheck(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ItemCheckEventArgs) Handles lst_qrmp.ItemCheck
        On Error GoTo ErrHandler
        Dim s, str_QRMP As String
        Dim i, cnt_chk As Integer
        Dim multicheck, avoid_changes, avoid_grid_qtr_mon As Boolean
        Dim is_QRMP, qrmp_msg, avoid_grid_leave As Boolean

        ' qrmp_msg keeps Gridfocus as it was on entry; str_QRMP collects the summary text.
        str_QRMP = "" : multicheck = False : qrmp_msg = filemodule.Gridfocus
        ' An item is processed only when nothing is selected or when it is the selected item. The
        ' empty Then branch ignores other items, including ItemCheck events that the
        ' SetItemChecked calls below raise while another item is selected.
        If lst_qrmp.SelectedIndex <> -1 AndAlso lst_qrmp.SelectedIndex <> eventArgs.Index Then
        Else
            ' Validation and copying forward happen only while Gridfocus is False; with it True
            ' the change is accepted as is.
            If filemodule.Gridfocus = False Then
                avoid_grid_leave = False
                ' Indexes 0 to 3 read the AprJun, JulSep, OctDec and JanMar return-type constants.
                ' QUARTERLY marks a quarter that may not be unchecked and MONTHLY one that may not
                ' be checked; any other value leaves both flags False.
                Select Case eventArgs.Index
                    Case 0
                        s = UCase(Trim(get_result_from_formula(msfg1, ModProcessFormula.GetGlobalConstantValue("GST_Return_AprJun", ""))))
                        If s = "QUARTERLY" Then
                            avoid_grid_leave = True
                        ElseIf s = "MONTHLY" Then
                            is_QRMP = True
                        End If
                    Case 1
                        s = UCase(Trim(get_result_from_formula(msfg1, ModProcessFormula.GetGlobalConstantValue("GST_Return_JulSep", ""))))
                        If s = "QUARTERLY" Then
                            avoid_grid_leave = True
                        ElseIf s = "MONTHLY" Then
                            is_QRMP = True
                        End If
                    Case 2
                        s = UCase(Trim(get_result_from_formula(msfg1, ModProcessFormula.GetGlobalConstantValue("GST_Return_OctDec", ""))))
                        If s = "QUARTERLY" Then
                            avoid_grid_leave = True
                        ElseIf s = "MONTHLY" Then
                            is_QRMP = True
                        End If
                    Case 3
                        s = UCase(Trim(get_result_from_formula(msfg1, ModProcessFormula.GetGlobalConstantValue("GST_Return_JanMar", ""))))
                        If s = "QUARTERLY" Then
                            avoid_grid_leave = True
                        ElseIf s = "MONTHLY" Then
                            is_QRMP = True
                        End If
                End Select
                ' A veto sets NewValue back to CurrentValue so the box keeps its state, with
                ' Gridfocus raised only around that assignment. It then shows the matching message
                ' and skips the summary rebuild.
                If eventArgs.NewValue = System.Windows.Forms.CheckState.Checked And is_QRMP = True Then
                    Gridfocus = True
                    eventArgs.NewValue = eventArgs.CurrentValue
                    Gridfocus = False
                    modTB.MsgWelrezo("2145", "", "", "")
                    Exit Sub
                ElseIf eventArgs.NewValue = System.Windows.Forms.CheckState.Unchecked And avoid_grid_leave = True Then
                    Gridfocus = True
                    eventArgs.NewValue = eventArgs.CurrentValue
                    Gridfocus = False
                    modTB.MsgWelrezo("2148", "", "", "")
                    Exit Sub
                End If
                ' Reached only when no veto fired; this enables copying the change forward below.
                avoid_changes = True
            End If
            ' CheckedIndices still holds the old state during ItemCheck, so the pending change is
            ' added by hand.
            cnt_chk = lst_qrmp.CheckedIndices.Count
            If eventArgs.NewValue = System.Windows.Forms.CheckState.Checked Then
                cnt_chk = cnt_chk + 1
            Else
                cnt_chk = cnt_chk - 1
            End If
            ' When no quarter will remain checked, ChkArray(10) is cleared as well.
            If cnt_chk = 0 Then
                ChkArray(10).CheckState = System.Windows.Forms.CheckState.Unchecked
            End If
            ' The new state is copied to each following quarter whose formula yields an empty
            ' string, stopping at the first one that has a type. For example, checking index 1
            ' with OctDec empty and JanMar MONTHLY checks index 2 only.
            If avoid_changes = True Then
                If eventArgs.Index = 0 Then
                    s = ""
                    s = UCase(Trim(get_result_from_formula(msfg1, ModProcessFormula.GetGlobalConstantValue("GST_Return_JulSep", ""))))
                    If s = "" Then
                        lst_qrmp.SetItemChecked(1, eventArgs.NewValue)
                        s = ""
                        s = UCase(Trim(get_result_from_formula(msfg1, ModProcessFormula.GetGlobalConstantValue("GST_Return_OctDec", ""))))
                        If s = "" Then
                            lst_qrmp.SetItemChecked(2, eventArgs.NewValue)
                            s = ""
                            s = UCase(Trim(get_result_from_formula(msfg1, ModProcessFormula.GetGlobalConstantValue("GST_Return_JanMar", ""))))
                            If s = "" Then
                                lst_qrmp.SetItemChecked(3, eventArgs.NewValue)
                            End If
                        End If
                    End If
                ElseIf eventArgs.Index = 1 Then
                    s = ""
                    s = UCase(Trim(get_result_from_formula(msfg1, ModProcessFormula.GetGlobalConstantValue("GST_Return_OctDec", ""))))
                    If s = "" Then
                        lst_qrmp.SetItemChecked(2, eventArgs.NewValue)
                        s = ""
                        s = UCase(Trim(get_result_from_formula(msfg1, ModProcessFormula.GetGlobalConstantValue("GST_Return_JanMar", ""))))
                        If s = "" Then
                            lst_qrmp.SetItemChecked(3, eventArgs.NewValue)
                        End If
                    End If
                ElseIf eventArgs.Index = 2 Then
                    s = ""
                    s = UCase(Trim(get_result_from_formula(msfg1, ModProcessFormula.GetGlobalConstantValue("GST_Return_JanMar", ""))))
                    If s = "" Then
                        lst_qrmp.SetItemChecked(3, eventArgs.NewValue)
                    End If
                End If
            End If
            ' Builds the summary from the post-change states: each checked item gives its first
            ' three characters, a dash and up to four trimmed characters after its first dash.
            ' Adjacent checked items extend the current range's end, and an unchecked item after
            ' index 0 sets avoid_grid_qtr_mon so the next checked one opens a new comma-separated
            ' range. With items reading Apr-Jun, Jul-Sep, Oct-Dec and Jan-Mar and indexes 0, 1 and
            ' 3 checked, the steps give Apr-Jun, then Apr-Sep, then Apr-Sep,Jan-Mar.
            For i = 0 To lst_qrmp.Items.Count - 1
                multicheck = False
                If i = eventArgs.Index Then
                    If eventArgs.NewValue = System.Windows.Forms.CheckState.Checked Then
                        multicheck = True
                    End If
                Else
                    If lst_qrmp.GetItemChecked(i) = True Then
                        multicheck = True
                    End If
                End If
                If multicheck = True Then
                    If str_QRMP = "" Then
                        str_QRMP = Mid(lst_qrmp.Items(i), 1, 3) & "-" & Trim(Mid(lst_qrmp.Items(i), InStr(1, lst_qrmp.Items(i), "-") + 1, 4))
                        avoid_grid_qtr_mon = False
                    Else
                        If avoid_grid_qtr_mon = False Then
                            ' With a comma present, the second range keeps its start (the three
                            ' characters after the comma) and takes the new end. For example,
                            ' Apr-Jun,Oct-Dec followed by a checked Jan-Mar becomes
                            ' Apr-Jun,Oct-Mar.
                            If InStr(1, str_QRMP, ",") = 0 Then
                                str_QRMP = Mid(str_QRMP, 1, 3) & "-" & Trim(Mid(lst_qrmp.Items(i), InStr(1, lst_qrmp.Items(i), "-") + 1, 4))
                            Else
                                str_QRMP = Mid(str_QRMP, 1, InStr(1, str_QRMP, ",")) & Mid(str_QRMP, InStr(1, str_QRMP, ",") + 1, 3) & "-" & Trim(Mid(lst_qrmp.Items(i), InStr(1, lst_qrmp.Items(i), "-") + 1, 4))
                            End If
                        Else
                            str_QRMP = str_QRMP & "," & Mid(lst_qrmp.Items(i), 1, 3) & "-" & Trim(Mid(lst_qrmp.Items(i), InStr(1, lst_qrmp.Items(i), "-") + 1, 4))
                            avoid_grid_qtr_mon = False
                        End If
                    End If
                Else
                    If i <> 0 Then
                        avoid_grid_qtr_mon = True
                    End If
                End If
            Next i
            txtname(20).Text = str_QRMP
            ' Puts the caret after the last character of the summary.
            txtname(20).SelectionStart = Len(txtname(20).Text)
            setflags_forfile_edit(False)
        End If
        Exit Sub
ErrHandler:
        ' Restores the entry value of Gridfocus in case the failure came between raising and
        ' lowering it during a veto.
        Gridfocus = qrmp_msg
        s = Err.Description & Space(10) & "lst_qrmp_ItemCheck"
        msglog(s, False, True)
    End Sub

    ''' <summary>
    ''' Does nothing while avoid_list_event is 1 or while IsFormLoaded reports frmmsg as loaded.
    ''' </summary>
    Private Sub lst_qrmp_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lst_qrmp.Leave
        Dim s, f As String
        On Error GoTo ErrHandler
        If avoid_list_event = 1 Then Exit Sub
        f = "frmmsg"
        If Not IsFormLoaded(f, "") Then
            ' Hides the list, clears ChkArray(10) when no quarter is checked, and calls formtogrid
            ' for msfg1 with -1 and -1.
            lst_qrmp.Visible = False
            If lst_qrmp.CheckedIndices.Count = 0 Then ChkArray(10).CheckState = System.Windows.Forms.CheckState.Unchecked
            formtogrid(Me, msfg1, -1, -1)
            ' With Gridfocus False, shows message 2143 and hides the two quarterly GSTR-2B menu
            ' entries found by key through menu_index. When ay_First_part is 2021 or more and
            ' GetAplcbleFormsList returns a non-empty string, it also calls
            ' Setgstr2b_Qrtrmenu(False).
            If Not Gridfocus Then
                modTB.MsgWelrezo("2143", "", "", "")
                mnuGSTR2ereturnArr(modTB.menu_index(mnuGSTR2ereturnArr, "DOWNLOAD_GSTR2B_QRTR_EXCEL")).Visible = False
                mnuGSTR2ereturnArr(modTB.menu_index(mnuGSTR2ereturnArr, "2BQRTR_GETDATAGSTN")).Visible = False
                If ay_First_part >= 2021 Then
                    s = GetAplcbleFormsList()
                    If s <> "" Then Setgstr2b_Qrtrmenu(False)
                End If
            End If
        End If
        Exit Sub
ErrHandler:
        s = Err.Description & Space(10) & "lst_qrmp_LostFocus"
        msglog(s, False, True)
    End Sub

    ''' <summary>
    ''' Calls UnlockWithMsg on Me each time the drop-down opens; both outcomes end the handler.
    ''' </summary>
    Private Sub lstDuedate_DropDown(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstDuedate.DropDown
        On Error GoTo ErrHandler
        If UnlockWithMsg(Me, 1, False, False) = False Then Exit Sub
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "lstDuedate_DropDown", False, True)
    End Sub

    Private Sub mnu_gridval_chg_Click()

    End Sub

    ''' <summary>
    ''' Passes True so cmdclose_Click_Event keeps BackTo_DataEntry and FromItr, which are read next
    ''' to return to data entry or to the ITR. A False call here would clear both flags before they
    ''' are read.
    ''' </summary>
    Public Sub cmdclose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdclose.Click
        On Error GoTo ErrHandler
        cmdclose_Click_Event(True)
        If BackTo_DataEntry Then BackToRespectiveDataEntry()
        If FromItr = 1 Then BackToITR()
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "cmdclose", False, True)
    End Sub

    ''' <summary>
    ''' Resets the form's transient display state. Callers pass True to keep BackTo_DataEntry and
    ''' FromItr; otherwise both are cleared at the end.
    ''' </summary>
    Public Sub cmdclose_Click_Event(Optional ByRef avoid_BackTo_DataEntry_Zero As Boolean = False)
        On Error GoTo ErrHandler
        chkShowAll(2).CheckState = System.Windows.Forms.CheckState.Unchecked
        ' Re-enables and unchecks the ERETURN entry of MDIItax's online menu, found by key through
        ' menu_index.
        MDIItax.mnuOnlineArray_Chrome(menu_index(MDIItax.mnuOnlineArray_Chrome, "ERETURN")).Enabled = True
        MDIItax.mnuOnlineArray_Chrome(menu_index(MDIItax.mnuOnlineArray_Chrome, "ERETURN")).Checked = False
        lblErrWarningButton(1).Tag = ""
        ' The XML view is closed and both of its grids are cleared only when xml_err_view is a
        ' multiple of 15 (0 included) and FrmXML is visible.
        If xml_err_view Mod 15 = 0 Then
            If FrmXML.Visible = True Then
                FrmXML.Visible = False
                XML_clear_grid(msfgxml)
                XML_clear_grid(msfgWarning)
                chkShowAll(0).CheckState = System.Windows.Forms.CheckState.Unchecked
            End If
        End If
        ' Sets lbltooltip to 8 point Microsoft Sans serif and copies its size and name to
        ' pictooltip so the two fonts match.
        lbltooltip.Font = VB6.FontChangeSize(lbltooltip.Font, 8)
        pictooltip.Font = VB6.FontChangeSize(pictooltip.Font, lbltooltip.Font.SizeInPoints)
        lbltooltip.Font = VB6.FontChangeName(lbltooltip.Font, "Microsoft Sans serif")
        pictooltip.Font = VB6.FontChangeName(pictooltip.Font, lbltooltip.Font.Name)
        pictooltip.Visible = False : lbltooltip.Visible = False : lstsalaryitems_position(0, lbltooltip) 'tooltip
        If TxtTooltip.Visible = True Then TxtTooltip.Visible = False 'tooltip
        lbltooltip.AutoSize = True
        If Fraerr.Visible Or lblerrlist.Visible Then 'hide error panel if visible
            ' Zeroing xml_err_view also makes the Mod 15 check above pass on the next call.
            xml_err_view = 0
            Fraerr.Visible = False
            lblerrlist.Visible = False
        End If
        If avoid_BackTo_DataEntry_Zero = False Then BackTo_DataEntry = False
        If avoid_BackTo_DataEntry_Zero = False Then FromItr = 0
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "cmdclose_Click_Event", False, True)
    End Sub
End Class
