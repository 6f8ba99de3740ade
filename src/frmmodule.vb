''' <summary>
''' This hidden form is a bridge that exposes shared variables, constants and helper routines to
''' another component. Every public member catches its own errors and logs them through msglog, with
''' the member name added after ten spaces. On failure a function returns the default for its type
''' (0, False or Nothing). A caller therefore cannot tell a failure apart from a genuine value of
''' zero, False or Nothing.
''' </summary>
Partial Public Class frmmodule

    ''' <summary>
    ''' Finds a control on one of four known forms. With a grid index, it tries the direct name
    ''' first, then the GridIndexArray table, then one rebuild of that table. Every failure returns
    ''' Nothing rather than raising an error.
    ''' </summary>
    Public Function getControl(ByVal ctrlname As String, ByVal gridindex As String, ByVal frmname As String, Optional ByVal Avoidflag As Boolean = False) As Object
        ' The On Error handler covers every statement in this call, including the late-bound
        ' frm.controls lookups, so any run-time error here ends at proc_err instead of reaching
        ' the caller.
        On Error GoTo proc_err
        Dim tempstr() As String
        Dim formname As String
        Dim varctlname As String
        Dim varrowno As String
        Dim frm As Object
        Dim i As Integer
        Dim ctrl As Object
        ' Both references start as Nothing, so the Is Nothing tests below only see a control that
        ' a lookup in this call has actually assigned.
        ctrl = Nothing
        frm = Nothing

        ' frmname is matched without regard to case. Any other name leaves frm as Nothing, and the
        ' first frm.controls call then fails into proc_err.
        If UCase(frmname) = "FRMMAIN" Then
            ' frm is declared as Object, so each controls(...) call made through it is resolved at
            ' run time against whichever of the four forms was picked here.
            frm = frmmain
        ElseIf UCase(frmname) = "FRMCHALLAN" Then
            frm = frmchallan0021
        ElseIf UCase(frmname) = "FRMSAL" Then
            frm = frmSal1
        ElseIf UCase(frmname) = "MDIITAX" Then
            frm = MDIItax
        End If

        ' gridindex is a String compared with a number, so it is converted to a number first. "-1"
        ' or lower goes to the plain lookup below. Text that is not a number raises an error,
        ' which proc_err logs, and the function returns Nothing.
        If gridindex > -1 Then
            ' GridIndexArray is shared state. A call that finds it unset tries the direct name
            ' lookup before anything walks or rebuilds the table.
            If GridIndexArray Is Nothing Then
                ' Grid cells are named "_" & ctrlname & "_" & gridindex. For example, ctrlname
                ' "txt" with gridindex "3" looks for "_txt_3".
                ctrl = frm.controls("_" & ctrlname & "_" & gridindex)
                If ctrl Is Nothing Then
                    ' If the control is not found directly on the form, GetGridIndex is called and
                    ' the search carries on through GridIndexArray below, instead of returning
                    ' here.
                    GetGridIndex(Nothing, "_" & ctrlname & "_" & gridindex, frmname)
                Else
                    ' A direct hit returns without touching GridIndexArray, so on this path the
                    ' table can stay unset for later calls as well.
                    Return ctrl
                End If
            End If
            ' Each entry i of GridIndexArray has two parts. Element (0, i) holds
            ' "control|form|container", and element (1, i) holds that control's grid index. If
            ' GetGridIndex above left the array as Nothing, UBound raises an error here and the
            ' function returns Nothing through proc_err.
            For i = 0 To UBound(GridIndexArray, 2)
                ' Every entry must have at least three "|"-separated parts. A shorter entry makes
                ' tempstr(1) or tempstr(2) raise an error and ends the whole search.
                tempstr = Split(GridIndexArray(0, i), "|")
                ' Part 1 of an entry names its form. Only entries whose form matches frmname are
                ' considered, so controls with the same name on two forms do not clash.
                formname = tempstr(1)
                ' Part 0 is the full control name as stored in the table, for example "_txt_3".
                varctlname = tempstr(0)
                ' Part 2 names a container on the form. It is used only when the stored name is
                ' not found directly on the form.
                varrowno = tempstr(2)
                ' Both sides are upper-cased, so a table entry for "frmMain" matches a frmname of
                ' "FRMMAIN".
                If UCase(formname) = UCase(frmname) Then
                    ' Element (1, i) must equal the requested gridindex, so entries for the same
                    ' control in other grid rows are skipped. For example, with gridindex "3", an
                    ' entry whose index is "4" is passed over even if its name contains "_txt_".
                    If GridIndexArray(1, i) = gridindex Then
                        ' This is a substring test on "_" & ctrlname & "_". For ctrlname "txt" it
                        ' matches "_txt_3" and also any longer name that contains "_txt_". The
                        ' first entry for this form and grid index wins.
                        If InStr(varctlname, "_" & ctrlname & "_") > 0 Then
                            ' The first attempt looks up the stored control name directly on the
                            ' chosen form.
                            ctrl = frm.controls(varctlname)
                            ' The control is not directly on the form, so it is looked up inside
                            ' the container named in the third part of the entry. Only one level
                            ' of nesting is searched.
                            If ctrl Is Nothing Then
                                ' frm is replaced by the container here. Nothing after the next
                                ' two lines reads frm again, so the form reference is no longer
                                ' needed.
                                frm = frm.controls(varrowno)
                                ' The same stored name is then looked up inside that container.
                                ctrl = frm.controls(varctlname)
                                ' Whatever the container lookup yields is returned at once. A miss
                                ' inside the container therefore comes back as Nothing and does
                                ' not reach the rebuild-and-retry step below.
                                Return ctrl
                            Else
                                Return ctrl
                            End If
                        End If
                    End If
                End If
            Next
            ' The loop only falls through to here when no entry matched and returned, so ctrl is
            ' still Nothing at this point.
            If ctrl Is Nothing Then
                ' Avoidflag False means this is the caller's own request and not the retry, so the
                ' table is rebuilt once and the whole lookup is repeated.
                If Avoidflag = False Then
                    ' GetGridIndex receives the same composite name and form name as in the
                    ' direct-lookup branch above.
                    GetGridIndex(Nothing, "_" & ctrlname & "_" & gridindex, frmname)
                    ' Avoidflag is True on the recursive call, so the rebuild and retry happen at
                    ' most once. A second miss is logged instead of recursing again.
                    Return getControl(ctrlname, gridindex, frmname, True)
                Else
                    ' The message lists all three inputs, so the lookup that failed on both passes
                    ' can be identified from the log alone.
                    msglog("Control Not Found.ctrlname:" & ctrlname & ",gridindex:" & gridindex & ",frmname:" & frmname & Space(10) & "getControl")
                End If
            End If
        Else
            ' A gridindex of -1 or lower means a plain control name on the form, with no grid
            ' suffix.
            Return frm.Controls(ctrlname)
        End If
        ' Reaching this point means nothing was found. The function returns Nothing, the same
        ' result as on an error.
        Exit Function
' The handler only logs. No value was assigned to the function name, so the caller receives
' Nothing.
proc_err:
        msglog(Err.Description & Space(10) & "getControl")
    End Function

    ''' <summary>
    ''' Sets Enabled, Visible or Checked on one of three supported controls. Any other combination
    ''' of form and control leaves ctrl as Nothing. The property assignment then raises an error,
    ''' which is only logged.
    ''' </summary>
    Public Sub SetReqdControl(ByVal ctrlname As String, ByVal frmname As String, ByVal propname As String, ByVal propvalue As String, Optional ByVal tagname As String = "")
        ' Errors from any late-bound property set below jump to proc_err and are not raised to the
        ' caller. This includes a set on a ctrl that is still Nothing.
        On Error GoTo proc_err
        Dim ctrl As Object
        ctrl = Nothing
        ' frmname is compared without regard to case, but ctrlname must match exactly, including
        ' case.
        If UCase(frmname) = "MDIITAX" And ctrlname = "mnuHelpArray" Then
            ' A menu item is chosen by its tag. An empty tagname leaves ctrl as Nothing, so the
            ' later assignment fails and is logged.
            If tagname <> "" Then
                ' menu_index turns the tag text into a position within mnuHelpArray, and that
                ' position selects the menu item whose property is changed below.
                ctrl = MDIItax.mnuHelpArray(menu_index(MDIItax.mnuHelpArray, tagname))
            End If
        ElseIf UCase(frmname) = "FRMMAIN" And ctrlname = "_lblreg_1" Then
            ' This label is fixed and needs no tag, so tagname is ignored in this branch. The name
            ' follows the same "_name_index" pattern that getControl uses for grid cells.
            ctrl = frmmain.lblreg(1)
        ElseIf UCase(frmname) = "MDIITAX" And ctrlname = "mnusubtools" Then
            If tagname <> "" Then
                ' This uses the same tag-based selection as above, applied to the mnusubtools menu
                ' array.
                ctrl = MDIItax.mnusubtools(menu_index(MDIItax.mnusubtools, tagname))
            End If
        End If
        ' Only "TRUE" in any case gives True. Every other propvalue, including an empty string,
        ' gives False. An unrecognised propname changes nothing and raises no error.
        If UCase(propname) = "ENABLED" Then
            If UCase(propvalue) = "TRUE" Then
                ' ctrl is Object, so the property is set by late binding. A control that has no
                ' such property raises an error, which proc_err logs.
                ctrl.enabled = True
            Else
                ' For example, propvalue "True" or "true" takes the branch above. "1", "yes" or ""
                ' come here and disable the control.
                ctrl.enabled = False
            End If
        ElseIf UCase(propname) = "VISIBLE" Then
            If UCase(propvalue) = "TRUE" Then
                ' Visible follows the same rule as Enabled: only "TRUE" in any case shows the
                ' control.
                ctrl.visible = True
            Else
                ctrl.visible = False
            End If
        ElseIf UCase(propname) = "CHECKED" Then
            If UCase(propvalue) = "TRUE" Then
                ' Checked follows the same rule. For the label case, the late-bound set raises an
                ' error if that control has no checked property, and the error is only logged.
                ctrl.checked = True
            Else
                ctrl.checked = False
            End If
        End If
        ' Normal completion leaves here, so the handler below runs only after an error.
        Exit Sub
proc_err:
        msglog(Err.Description & Space(10) & "SetReqdControl")
    End Sub

    ''' <summary>
    ''' Reads Checked or Visible from a menu item chosen by tag. An unknown propname, an unknown
    ''' control or an error all return False. That is the same value as an unchecked or hidden item.
    ''' </summary>
    Public Function GetReqdControl(ByVal ctrlname As String, ByVal frmname As String, ByVal propname As String, Optional ByVal tagname As String = "") As Boolean
        ' Any error, including reading a property from a ctrl that is still Nothing, lands in
        ' proc_err. The function then returns its Boolean default.
        On Error GoTo proc_err
        Dim ctrl As Object
        ctrl = Nothing
        ' "_lblreg_1" is not recognised here, unlike in SetReqdControl. Asking for it returns
        ' False.
        If UCase(frmname) = "MDIITAX" And ctrlname = "mnusubtools" Then
            If tagname <> "" Then
                ' This is the same tag lookup SetReqdControl uses. A value set there for a given
                ' tag can be read back here with the same ctrlname, frmname and tagname.
                ctrl = MDIItax.mnusubtools(menu_index(MDIItax.mnusubtools, tagname))
            End If
        ElseIf UCase(frmname) = "MDIITAX" And ctrlname = "mnuHelpArray" Then
            If tagname <> "" Then
                ' The help menu array is resolved by tag in the same way, and an empty tagname
                ' leaves ctrl as Nothing.
                ctrl = MDIItax.mnuHelpArray(menu_index(MDIItax.mnuHelpArray, tagname))
            End If
        End If
        If UCase(propname) = "CHECKED" Then
            ' The late-bound property value is converted to Boolean on return.
            Return ctrl.checked
        ElseIf UCase(propname) = "VISIBLE" Then
            Return ctrl.visible
        End If
        Exit Function
proc_err:
        msglog(Err.Description & Space(10) & "getReqdControl")
    End Function


    ''' <summary>
    ''' This getter and set_avoid_pro_formula_Insaral expose one shared flag, so a value written
    ''' through the setter is what this returns.
    ''' </summary>
    Public Function get_avoid_pro_formula_Insaral() As Byte
        Try
            ' The shared value is converted to Byte on return. If that conversion fails, the Catch
            ' logs it and the caller gets 0.
            Return (avoid_pro_formula)
        Catch ex As Exception
            ' Inside a Catch block, Err is filled from the caught exception, so Err.Description
            ' carries that exception's message.
            msglog(Err.Description & Space(10) & "get_avoid_pro_formula_Insaral")
        End Try
    End Function
    ''' <summary>
    ''' This is the read side of the flag that set_avoid_pf_sub_Insaral writes.
    ''' </summary>
    Public Function get_avoid_pf_sub_Insaral() As Byte
        Try
            Return (avoid_pf_sub)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_avoid_pf_sub_Insaral")
        End Try
    End Function
    ''' <summary>
    ''' Only a getter exists for avoid_pf_all in this class, so the value can be read through it but
    ''' not changed.
    ''' </summary>
    Public Function avoid_pf_all_Insaral() As Byte
        Try
            Return (avoid_pf_all)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "avoid_pf_all_Insaral")
        End Try
    End Function
    ''' <summary>
    ''' ay_First_part is returned as Integer. No setter is offered here.
    ''' </summary>
    Public Function ay_First_part_Insaral() As Integer
        Try
            Return (ay_First_part)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "ay_First_part_Insaral")
        End Try
    End Function

    ''' <summary>
    ''' The final -1 is always passed. Callers of this wrapper cannot supply that argument.
    ''' </summary>
    Public Sub SpecialErrorMsgLog_Insaral(ByVal msgStr As String, ByRef ProcName As String, ByRef VarVal As String, ByRef msfgtemp As AxwingridCAERPV1.Axwingrid, Optional ByRef CallMsglog As Boolean = True, Optional ByRef AvoidCondChk As Boolean = False, Optional ByVal ForBigFirmReptoweb As Boolean = False, Optional ByVal immediate_reptoweb As Boolean = False)
        Try
            ' The call is qualified with modTB, so it reaches that module's SpecialErrorMsgLog.
            ' ByRef arguments pass straight through, so changes the callee makes to ProcName,
            ' VarVal, msfgtemp, CallMsglog or AvoidCondChk reach the caller.
            Call modTB.SpecialErrorMsgLog(msgStr, ProcName, VarVal, msfgtemp, CallMsglog, AvoidCondChk, ForBigFirmReptoweb, immediate_reptoweb, -1)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "SpecialErrorMsgLog_Insaral")
        End Try
    End Sub
    Public Sub msglog_Insaral(ByRef msgstr As String, ByRef flg As Boolean, Optional ByRef ShowMsg As Boolean = True)
        Try
            ' flg and ShowMsg are handed on unchanged and by reference, unlike in
            ' msglog_fromvb6dll.
            Call msglog(msgstr, flg, ShowMsg)
        Catch ex As Exception
            ' If msglog itself throws, this handler calls msglog again. A failure inside the Catch
            ' is not caught here and propagates to the caller.
            msglog(Err.Description & Space(10) & "msglog_Insaral")
        End Try
    End Sub
    ''' <summary>
    ''' Fixed value, not read from any shared variable.
    ''' </summary>
    Public Function get_toprow_Insaral() As Byte
        Try
            Return (20)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_toprow_Insaral")
        End Try
    End Function
    Public Function get_rowsel_Insaral() As Integer
        Try
            ' This is the read side of rowsel, which set_rowsel_Insaral writes. get_colsel_Insaral
            ' reads the matching column value.
            Return (rowsel)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_rowsel_Insaral")
        End Try
    End Function
    Public Function get_totalrowsinmaingrid_Insaral() As Integer
        Try
            ' Only a getter exists for totalrowsinmaingrid, so the count cannot be changed through
            ' this class.
            Return (totalrowsinmaingrid)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_totalrowsinmaingrid_Insaral")
        End Try
    End Function
    Public Sub getheadstartrows_Insaral(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, Optional ByRef from_vc As Boolean = False)
        On Error GoTo proc_err
        ' from_vc is ByRef, so a value getheadstartrows writes to it reaches the caller. The grid
        ' is passed ByVal, which copies only the reference, so changes to the grid itself are
        ' still shared.
        Call getheadstartrows(msfg1, from_vc)
        Exit Sub
proc_err:
        msglog(Err.Description & Space(10) & "getheadstartrows_Insaral")
    End Sub
    Public Function get_no_rwcl_chg_Insaral() As Byte
        Try
            ' This is the read side of no_rwcl_chg, which set_no_rwcl_chg_Insaral writes.
            Return (no_rwcl_chg)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_no_rwcl_chg_Insaral")
        End Try
    End Function
    Public Function get_frow_Insaral() As Integer
        Try
            ' This is the read side of frow, which set_frow_Insaral writes.
            Return (frow)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_frow_Insaral")
        End Try
    End Function
    Public Function get_NextflexRowGlob_Insaral() As String
        Try
            ' NextflexRowGlob is returned as text. set_NextflexRowGlob_Insaral stores a new value.
            Return (NextflexRowGlob)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_NextflexRowGlob_Insaral")
        End Try
    End Function
    Public Function get_TestingFlg_Insaral() As Byte
        Try
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_TestingFlg_Insaral")
        End Try
    End Function
    Public Function get_GridInit_Insaral() As Byte
        Try
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_GridInit_Insaral")
        End Try
    End Function
    ' A formula result the support library reports is put in the log (file 254): the index and
    ' column it is for, the formula, its evaluated and replaced forms, the result and the
    ' procedure, with the test row when there is one.
    Private Sub WriteResultToGrid(ByRef ReportResult As Boolean, ByRef SetResultGrid As Boolean, ByVal IndexStr As String, ByVal colnum As String, ByVal FormulaStr As String, ByVal EvalStr As String, ByVal RplcStr As String, ByVal resultstr As String, ByRef ProcedureStr As String, ByRef TestGrdRowNum As Integer)
        ' For example, ReportResult False with SetResultGrid True gets past this check and logs.
        ' Only both False skips it.
        If Not ReportResult And Not SetResultGrid Then Exit Sub
        ' msglog receives False and False as its second and third arguments. IIf evaluates both
        ' branches, so the testrow text is built on every call, but it is appended only when
        ' TestGrdRowNum is 0 or more. For example, 4 adds ", testrow=4", while the wrapper's
        ' default of -1 adds nothing.
        msglog("Formula result: index=" & IndexStr & ", col=" & colnum & ", formula=" & FormulaStr & ", eval=" & EvalStr & ", replaced=" & RplcStr & ", result=" & resultstr & ", proc=" & ProcedureStr & IIf(TestGrdRowNum >= 0, ", testrow=" & TestGrdRowNum, ""), False, False)
    End Sub
    Public Sub WriteResultToGrid_Insaral(Optional ByRef ReportResult As Boolean = False, Optional ByRef SetResultGrid As Boolean = False, Optional ByVal IndexStr As String = "", Optional ByVal colnum As String = "", Optional ByVal FormulaStr As String = "", Optional ByVal EvalStr As String = "", Optional ByVal RplcStr As String = "", Optional ByVal resultstr As String = "", Optional ByRef ProcedureStr As String = "", Optional ByRef TestGrdRowNum As Integer = -1)
        On Error GoTo proc_err
        ' With the wrapper's defaults both flags are False, so a call that sets neither flag
        ' returns without logging anything.
        Call WriteResultToGrid(ReportResult, SetResultGrid, IndexStr, colnum, FormulaStr, EvalStr, RplcStr, resultstr, ProcedureStr, TestGrdRowNum)
        Exit Sub
proc_err:
        msglog(Err.Description & Space(10) & "WriteResultToGrid_Insaral")
    End Sub
    Public Function get_ForTestChk_Insaral() As String
        Try
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_ForTestChk_Insaral")
        End Try
    End Function
    Public Function get_temp_rwselmain_Insaral() As Integer
        Try
            ' This is the read side of temp_rwselmain, which set_temp_rwselmain_Insaral writes.
            Return (temp_rwselmain)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_temp_rwselmain_Insaral")
        End Try
    End Function
    Public Function subwindowtomain_Insaral(ByVal msfgMain As AxwingridCAERPV1.Axwingrid, ByVal MsfgSub As AxwingridCAERPV1.Axwingrid, ByVal row As Integer, ByVal col As Integer, Optional ByRef delsub As Boolean = False, Optional ByRef first_row As Integer = 0) As String
        Try
            ' delsub and first_row are ByRef, so values subwindowtomain writes to them reach the
            ' caller. Both grids are object references, so changes made to their contents are
            ' shared.
            Call subwindowtomain(msfgMain, MsfgSub, row, col, delsub, first_row)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "subwindowtomain_Insaral")
        End Try
    End Function
    Public Function get_temp_rwselsub_Insaral() As Integer
        Try
            ' This is the read side of temp_rwselsub, the sub-grid counterpart of temp_rwselmain,
            ' written by set_temp_rwselsub_Insaral.
            Return (temp_rwselsub)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_temp_rwselsub_Insaral")
        End Try
    End Function
    Public Function get_inchildwindow_Insaral() As Boolean
        Try
            ' This is the read side of inchildwindow, which set_inchildwindow_Insaral writes.
            Return (inchildwindow)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_inchildwindow_Insaral")
        End Try
    End Function
    Public Sub process_all_formula_Insaral(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal code As String, Optional ByRef ForInterITR3cd As Boolean = False)
        On Error GoTo proc_err
        ' ForInterITR3cd is ByRef and passed through, so any value process_all_formula assigns to
        ' it reaches the caller.
        Call process_all_formula(msfg1, code, ForInterITR3cd)
        Exit Sub
proc_err:
        msglog(Err.Description & Space(10) & "process_all_formula_Insaral")
    End Sub
    Public Function get_GST_Software_Insaral() As Byte
        Try
            ' Only a getter exists for GST_Software in this class.
            Return (GST_Software)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_GST_Software_Insaral")
        End Try
    End Function
    Public Function get_result_from_formula_Insaral(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal code As String) As String
        Try
            ' The formula result for the given grid and code comes back from
            ' get_result_from_formula as text.
            Return (get_result_from_formula(msfg1, code))
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_result_from_formula_Insaral")
        End Try
    End Function
    Public Function get_versionopenflag_Insaral() As Boolean
        Try
            ' This is the read side of versionopenflag, which set_versionopenflag_Insaral writes.
            Return (versionopenflag)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_versionopenflag_Insaral")
        End Try
    End Function
    Public Function ReturnSearchHead_Insaral(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal currow As Integer, ByVal nextformulaindex As String) As Integer
        Try
            ' The grid, row and formula index pass unchanged to ReturnSearchHead, and its Integer
            ' result is returned.
            Return (ReturnSearchHead(msfg1, currow, nextformulaindex))
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "ReturnSearchHead_Insaral")
        End Try
    End Function
    Public Function searchforindex_Insaral(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal in_dex As String, ByVal row As Integer, ByVal Head As Integer, Optional ByRef ForYrchMainGrd As Boolean = False, Optional ByVal RetMinus As Byte = 0, Optional ByVal Subwindow_Zerocol As String = "") As Integer
        Try
            ' All seven arguments pass through in order. The Optional defaults here (False, 0 and
            ' "") are what searchforindex receives when the caller omits them.
            Return (searchforindex(msfg1, in_dex, row, Head, ForYrchMainGrd, RetMinus, Subwindow_Zerocol))
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "searchforindex_Insaral")
        End Try
    End Function
    Public Function get_templateflag_Insaral() As Boolean
        Try
            ' Only a getter exists for templateflag in this class.
            Return (templateflag)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_templateflag_Insaral")
        End Try
    End Function
    Public Sub showrowswhilefromulaprocess_Insaral(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal hstart As Integer, ByVal hend As Integer, Optional ByVal HideRowEmpty As Boolean = False, Optional ByRef SecondHideReqd As Boolean = False, Optional ByVal DoFoldedRowsAlso As Boolean = False)
        Try
            ' The arguments pass through unchanged. SecondHideReqd is the only ByRef one, so it
            ' alone can carry a value back to the caller.
            Call showrowswhilefromulaprocess(msfg1, hstart, hend, HideRowEmpty, SecondHideReqd, DoFoldedRowsAlso)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "showrowswhilefromulaprocess_Insaral")
        End Try
    End Sub
    Public Function get_colsel_Insaral() As Integer
        Try
            ' This is the read side of colsel, which set_colsel_Insaral writes.
            Return (colsel)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_colsel_Insaral")
        End Try
    End Function
    Public Function get_changeflag_Insaral() As Boolean
        Try
            ' This is the read side of changeflag, which set_changeflag_Insaral writes.
            Return (changeflag)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_changeflag_Insaral")
        End Try
    End Function
    Public Sub corrupr_handler_Insaral(ByRef er_num As String, Optional ByRef abortFlag As Boolean = True, Optional ByRef displaymsg As Boolean = True, Optional ByRef NewFile As Boolean = False)
        Try
            ' er_num and all three flags are ByRef, so changes corrupr_handler makes to them reach
            ' the caller. abortFlag and displaymsg default to True when omitted.
            Call corrupr_handler(er_num, abortFlag, displaymsg, NewFile)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "corrupr_handler_Insaral")
        End Try
    End Sub
    Public Function get_AvoidF1Refresh_Insaral() As Byte
        Try
            ' This is the read side of AvoidF1Refresh, which set_AvoidF1Refresh_Insaral writes.
            Return (AvoidF1Refresh)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_AvoidF1Refresh_Insaral")
        End Try
    End Function
    Public Function get_swLoading_Insaral() As Byte
        Try
            ' This is the read side of swLoading, which set_swLoading_Insaral writes.
            Return (swLoading)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_swLoading_Insaral")
        End Try
    End Function
    Public Function get_notblank_Insaral() As Boolean
        Try
            ' This is the read side of notblank, which set_notblank_Insaral writes.
            Return (notblank)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_notblank_Insaral")
        End Try
    End Function
    Public Function get_Processformula_calledproc_Insaral() As String
        Try
            ' This is the read side of Processformula_calledproc, which
            ' set_Processformula_calledproc_Insaral writes.
            Return (Processformula_calledproc)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_Processformula_calledproc_Insaral")
        End Try
    End Function
    Public Function get_arrindexposition_Insaral(ByVal index As Integer) As Integer
        Try
            ' index selects an element of the shared arrindexposition array. An index outside its
            ' bounds raises an error that is caught below, and the result is then 0.
            Return (arrindexposition(index))
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_arrindexposition_Insaral")
        End Try
    End Function
    Public Function get_bWebIndex_Insaral() As Byte
        Try
            ' bWebIndex is exposed through this getter and set_bWebIndex_Insaral just below.
            Return (bWebIndex)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_bWebIndex_Insaral")
        End Try
    End Function
    Public Sub set_bWebIndex_Insaral(ByVal bwInd As Byte)
        Try
            bWebIndex = bwInd

        Catch ex As Exception
            msglog(Err.Description & Space(10) & "set_bWebIndex_Insaral")
        End Try
    End Sub
    Public Function get_Slnofrom_rep_Insaral() As String

        Try
            ' This is the read side of Slnofrom_rep, which set_Slnofrom_rep_Insaral writes.
            Return (Slnofrom_rep)

        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_Slnofrom_rep_Insaral")
        End Try
    End Function
    Public Function GetAppPCName_Insaral() As String
        Try
            ' GetAppPCName's result is passed back unchanged. On error the String result is
            ' Nothing.
            Return (GetAppPCName())
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "GetAppPCName_Insaral")
        End Try
    End Function
    Public Function get_Tdscustinforowid_Insaral() As String
        Try
            ' This is the read side of Tdscustinforowid, which set_Tdscustinforowid_Insaral
            ' writes.
            Return (Tdscustinforowid)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_Tdscustinforowid_Insaral")
        End Try
    End Function
    Public Function get_custinforowid_Insaral() As String
        Try
            ' This is the read side of custinforowid, which set_custinforowid_Insaral writes.
            Return (custinforowid)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_custinforowid_Insaral")
        End Try
    End Function
    Public Function get_batchno_Insaral() As String
        Try
            ' Only a getter exists for batchno in this class.
            Return (batchno)

        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_batchno_Insaral")
        End Try
    End Function
    Public Function getArgColVal_Insaral(ByRef key As String, ByVal col As String) As String
        Try


            ' key is ByRef, so any change getArgColVal makes to it reaches the caller. col is
            ' passed by value.
            Return (getArgColVal(key, col))

        Catch ex As Exception
            msglog(Err.Description & Space(10) & "getArgColVal_Insaral")
        End Try
    End Function
    Public Function get_frmAutoRegistration_flag_Insaral() As Byte
        Try
            ' frmAutoRegistration_flag is written by two setters,
            ' set_frmAutoRegistration_flag__Insaral and set_frmAutoRegistration_flag_Insaral,
            ' which make the same assignment. This getter sees whichever one ran last.
            Return (frmAutoRegistration_flag)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_frmAutoRegistration_flag_Insaral")
        End Try
    End Function
    Public Sub SaveCompInfoToGrid_Insaral(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByVal sCode As String, ByVal sUser As String, Optional ByVal sDefault As String = "", Optional ByRef extraValues As Collection = Nothing, Optional ByRef Avoid_Save As Boolean = False, Optional ByRef bShowMsg As Boolean = False, Optional ByRef DP_MergeAllUsers As Boolean = False)
        Try
            ' The grid comes from the caller. SaveCompInfoToGrid_Insaral_appinfo makes the same
            ' call but always against MDIItax.Msfg_AppInfo.
            Call SaveCompInfoToGrid(msfg1, sCode, sUser, sDefault, extraValues, Avoid_Save, bShowMsg, DP_MergeAllUsers)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "SaveCompInfoToGrid_Insaral")
        End Try
    End Sub
    Public Function get_WebRetValue_ValidateUser_Insaral() As Byte
        Try
            ' WebRetValue_ValidateUser is read here and written by
            ' set_WebRetValue_ValidateUser_Insaral.
            Return (WebRetValue_ValidateUser)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_WebRetValue_ValidateUser_Insaral")
        End Try
    End Function
    Public Sub set_WebRetValue_ValidateUser_Insaral(ByVal value As Byte)
        Try

            WebRetValue_ValidateUser = value
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "set_WebRetValue_ValidateUser_Insaral")
        End Try
    End Sub
    Public Function get_BigFirmLic_Insaral() As Byte
        Try
            ' This is the read side of BigFirmLic, which set_BigFirmLic_Insaral writes.
            Return (BigFirmLic)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_BigFirmLic_Insaral")
        End Try
    End Function
    Public Function get_Renewal_year_Insaral() As String
        Try
            ' This is a fixed string, and get_Highest_asst_year_Insaral and
            ' get_GST_Highest_asst_year_Insaral each return their own copy of it. Editing one
            ' return does not change the others.
            Return ("2024-2025")
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_Renewal_year_Insaral")
        End Try
    End Function
    Public Function get_curdir1_Insaral() As String
        Try
            ' Only a getter exists for curdir1 in this class.
            Return (curdir1)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_curdir1_Insaral")
        End Try
    End Function
    Public Function pcname_Insaral() As String
        Try

            ' pcname and GetAppPCName are separate routines, each with its own wrapper here.
            Return pcname()

        Catch ex As Exception
            msglog(Err.Description & Space(10) & "pcname_Insaral")
        End Try
    End Function
    Public Function Ret_PINFO_for_RptWeb_Insaral() As String
        Try
            Return (Ret_PINFO_for_RptWeb())
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "Ret_PINFO_for_RptWeb_Insaral")
        End Try
    End Function
    Public Function get_BigFirmType_Insaral() As Byte
        Try
            ' This is the read side of BigFirmType, which set_BigFirmType_Insaral writes.
            Return (BigFirmType)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_BigFirmType_Insaral")
        End Try
    End Function
    Public Function get_IsServerLic_Insaral() As Byte
        Try
            ' This is the read side of IsServerLic, which set_IsServerLic_Insaral writes.
            Return (IsServerLic)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_IsServerLic_Insaral")
        End Try
    End Function
    ''' <summary>
    ''' mnuGroup must hold a ToolStripMenuItemArray. Any other type fails the implicit cast below
    ''' and the function returns 0. A return of 0 is indistinguishable from a match at index 0.
    ''' </summary>
    Public Function menu_index_Insaral(ByRef mnuGroup As Object, ByVal strtag As String) As Integer
        Try
            Dim mtoolGroup As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray = mnuGroup
            ' modTB is named explicitly, so this reaches that module's menu_index. The tag is
            ' matched there, and the resulting position is kept in idx.
            Dim idx As Integer = modTB.menu_index(mtoolGroup, strtag)
            ' mnuGroup is passed by reference, so the caller's variable is reassigned with the
            ' array after the lookup.
            mnuGroup = mtoolGroup
            Return idx
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "menu_index_Insaral")
        End Try
    End Function
    Public Function MsgWelrezo_Insaral(ByRef id As String, Optional ByRef varstr As String = "", Optional ByRef ValStr As String = "", Optional ByRef ReturnOnlyMsgStr As String = "") As Integer
        Try
            ' id and the three optional strings are all ByRef, so changes MsgWelrezo makes to any
            ' of them reach the caller.
            Return MsgWelrezo(id, varstr, ValStr, ReturnOnlyMsgStr)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "MsgWelrezo_Insaral")
        End Try
    End Function
    Public Function get_form2dcolorin_Insaral() As Integer
        Try
            ' Only a getter exists for form2dcolorin in this class.
            Return (form2dcolorin)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_form2dcolorin_Insaral")
        End Try
    End Function
    Public Function get_data_folder_path_Insaral() As String
        Try
            ' Only a getter exists for data_folder_path in this class.
            Return (data_folder_path)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_data_folder_path_Insaral")
        End Try
    End Function
    Public Function GetGlobalConstantValue_Insaral(ByVal str_Renamed As String) As String
        ' proc_name is declared outside the Try block, so the Catch block can reuse it for the log
        ' text.
        Dim proc_name As String = ""
        Try
            ' proc_name is passed in as an empty string together with the key str_Renamed.
            Return (GetGlobalConstantValue(str_Renamed, proc_name))
        Catch ex As Exception
            ' On error proc_name is overwritten with the log text, so it no longer holds anything
            ' GetGlobalConstantValue set.
            proc_name = Err.Description & Space(10) & "GetGlobalConstantValue_Insaral"
            Call msglog(proc_name)
        End Try
    End Function
    Public Function get_IsNWCopy_Insaral(ByVal spath As String, Optional ByRef FromFrmSplash As Boolean = False) As Boolean
        Try

            ' spath is passed by value and FromFrmSplash by reference, both unchanged.
            Return (IsNWCopy(spath, FromFrmSplash))

        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_IsNWCopy_Insaral")
        End Try
    End Function
    Public Function get_caniE_Insaral() As Boolean
        Try
            ' caniE is read here and written by set_caniE_Insaral just below.
            Return (caniE)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_caniE_Insaral")
        End Try
    End Function
    Public Sub set_caniE_Insaral(ByVal cannie As Boolean)
        Try
            caniE = cannie
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "set_caniE_Insaral")
        End Try
    End Sub

    Public Function get_MoveFileNew_Insaral(ByVal SourceFile As String, ByVal DestFilePath As String, ByVal Proc_name As String) As Boolean
        Try
            ' The caller's Proc_name is passed through to MoveFileNew, and its Boolean result is
            ' returned.
            Return (MoveFileNew(SourceFile, DestFilePath, Proc_name))
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_MoveFileNew_Insaral")
        End Try
    End Function
    Public Function get_InstalledSetupOption_Insaral() As Byte
        Try
            ' Only a getter exists for InstalledSetupOption in this class.
            Return (InstalledSetupOption)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_InstalledSetupOption_Insaral")
        End Try
    End Function
    Public Function get_ChkFeatureAvailable_Insaral(ByRef frm As Object, ByRef FeatureName As String, ByRef CallDownload As Boolean, Optional ByRef DontShowMsg As Boolean = False) As Boolean
        Try
            ' frm, FeatureName, CallDownload and DontShowMsg are all ByRef, so changes
            ' ChkFeatureAvailable makes to them reach the caller.
            Return (ChkFeatureAvailable(frm, FeatureName, CallDownload, DontShowMsg))
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_ChkFeatureAvailable_Insaral")
        End Try
    End Function
    Public Sub get_Show_help_Insaral(ByRef frm As Object, ByRef bookmarkName As String, ByRef SWHELPFILE As String, ByRef SWHELPMAIN As String, Optional ByRef STHelpCmdln As String = "")
        Try
            ' All five arguments are ByRef and pass through in the same order to Show_help.
            Call Show_help(frm, bookmarkName, SWHELPFILE, SWHELPMAIN, STHelpCmdln)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_Show_help_Insaral")
        End Try
    End Sub
    Public Function get_Get_BKM_OSwise_Insaral(ByVal FAQ_CMDLine As String) As String
        Try
            ' The command-line text is passed by value, and Get_BKM_OSwise's String result is
            ' returned.
            Return (Get_BKM_OSwise(FAQ_CMDLine))
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_Get_BKM_OSwise_Insaral")
        End Try
    End Function
    Public Function get_isSaralOnlyreg_Insaral() As Boolean
        Try
            Return (isSaralOnlyreg())
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_isSaralOnlyreg_Insaral")
        End Try
    End Function
    Public Function get_isGSTonlyreg_Insaral() As Boolean
        Try
            Return (isGSTonlyreg())
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_isGSTonlyreg_Insaral")
        End Try
    End Function
    Public Function get_isNetworkfold_Insaral(ByRef foldpath As String) As String
        Try
            ' foldpath is ByRef, so any change isNetworkfold makes to the path reaches the caller.
            ' The result is returned as text.
            Return (isNetworkfold(foldpath))
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_isNetworkfold_Insaral")
        End Try
    End Function
    Public Function get_OS_Version_Insaral() As String
        Try
            ' proc_name is declared inside the Try block, so the Catch block declares its own
            ' copy.
            Dim proc_name As String = ""
            ' The empty proc_name is the only argument get_OS_Version receives.
            Return (get_OS_Version(proc_name))
        Catch ex As Exception
            Dim proc_name As String
            ' This proc_name is a separate local of the Catch block and holds only the log text.
            proc_name = Err.Description & Space(10) & "get_OS_Version_Insaral"
            Call msglog(proc_name)
        End Try
    End Function
    Public Function get_CheckSharePermission_Insaral(ByVal FolderPath As String) As Boolean
        Try
            ' FolderPath is passed by value, and CheckSharePermission's Boolean result is
            ' returned.
            Return (CheckSharePermission(FolderPath))
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_CheckSharePermission_Insaral")
        End Try
    End Function
    Public Function CurPathIsNetwork_Insaral(ByVal spath As String) As Boolean
        Try
            Return (CurPathIsNetwork(spath))
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "CurPathIsNetwork_Insaral")
        End Try
    End Function
    Public Function CheckAndShell_Insaral(ByVal filePath As String, ByVal cmdLine As String, Optional ByVal FromsaralRepair As Boolean = False, Optional ByRef WindowStyle As Microsoft.VisualBasic.AppWinStyle = vbNormalFocus, Optional ByRef lngWait As Integer = -1) As Double
        Dim proc_name As String = ""
        Try
            ' WindowStyle defaults to vbNormalFocus and lngWait to -1. Both are ByRef and reach
            ' CheckAndShell in order, with the empty proc_name last. The result is a Double.
            Return (CheckAndShell(filePath, cmdLine, FromsaralRepair, WindowStyle, lngWait, proc_name))
        Catch ex As Exception
            proc_name = Err.Description & Space(10) & "CheckAndShell_Insaral"
            Call msglog(proc_name)
        End Try
    End Function
    Public Function removeAccents_Insaral(ByVal orig_str As String, Optional ByVal RemoveLessThan32Char As Boolean = False) As Object
        Try
            ' The result is typed Object, so on error the caller receives Nothing rather than an
            ' empty string.
            Return (removeAccents(orig_str, RemoveLessThan32Char))
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "removeAccents_Insaral")
        End Try
    End Function
    Public Function get_IsFirtsCopyOpen_Insaral() As Byte
        Try
            ' Only a getter exists for IsFirtsCopyOpen in this class.
            Return (IsFirtsCopyOpen)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_IsFirtsCopyOpen_Insaral")
        End Try
    End Function
    Public Function GetFolderName_Insaral(ByVal FolderPath As String) As String
        Try
            Return (GetFolderName(FolderPath))
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "GetFolderName_Insaral")
        End Try
    End Function
    Public Function get_Miscdb_Folder_Path_Insaral() As String
        Try
            ' Only a getter exists for Miscdb_Folder_Path in this class.
            Return (Miscdb_Folder_Path)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_Miscdb_Folder_Path_Insaral")
        End Try
    End Function
    Public Function get_FileBytesRead_Insaral(ByVal filename As String, Optional ByRef ErrOccured As Byte = 0) As Byte()
        Try
            ' ErrOccured is ByRef, so FileBytesRead can report through it. On an exception the
            ' array result is Nothing, not an empty array, so reading its Length without a Nothing
            ' check raises an error.
            Return (FileBytesRead(filename, ErrOccured))
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_FileBytesRead_Insaral")
        End Try
    End Function
    Public Sub set_frmAutoRegistration_flag__Insaral(ByVal frmautoflag As Byte)
        Try
            ' This makes the same assignment as set_frmAutoRegistration_flag_Insaral further down.
            frmAutoRegistration_flag = frmautoflag
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "set_frmAutoRegistration_flag__Insaral")
        End Try
    End Sub
    Public Sub find_and_replace_rtf_Insaral(ByRef MSFGforms As AxwingridCAERPV1.Axwingrid, ByRef rtf_filename As String, ByRef ProgressBar1 As Windows.Forms.ProgressBar, ByRef form1_flag As Boolean, Optional ByRef pronum As Byte = 0, Optional ByRef strReturnPath As String = "", Optional ByRef isError_occrd As Boolean = False)
        Try
            ' All arguments except none are ByRef as declared, so values find_and_replace_rtf
            ' assigns to pronum, strReturnPath or isError_occrd reach the caller.
            Call find_and_replace_rtf(MSFGforms, rtf_filename, ProgressBar1, form1_flag, pronum, strReturnPath, isError_occrd)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "find_and_replace_rtf_Insaral")
        End Try
    End Sub
    Public Function fGetSpecialFolder_Insaral(ByRef CSIDL As Integer, Optional ByRef frm As Object = Nothing) As String
        Try
            ' CSIDL and frm are ByRef. frm defaults to Nothing and is passed on as is, without the
            ' fallback to this form used in get_CheckAndShellExecute_Insaral.
            Return (fGetSpecialFolder(CSIDL, frm))
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "fGetSpecialFolder_Insaral")
        End Try
    End Function
    Public Function get_CheckAndShellExecute_Insaral(ByRef frm As Object, ByRef lpoperation As String, ByVal RelativeExePath As String, ByVal lp_parameters As String, Optional ByRef lp_Directory As String = "", Optional ByRef lp_Showcmd As Integer = 1, Optional ByRef ForFile As Boolean = False, Optional ByRef return_var As Integer = 0) As Boolean
        Try
            ' When no owner form is given, this hidden form is used instead. Because frm is ByRef,
            ' the caller's variable is also set to this form.
            If frm Is Nothing Then
                frm = Me
            End If
            ' Because of the check above, frm is never Nothing at this call. return_var is ByRef,
            ' so a value CheckAndShellExecute writes to it reaches the caller.
            Return (CheckAndShellExecute(frm, lpoperation, RelativeExePath, lp_parameters, lp_Directory, lp_Showcmd, ForFile, return_var))
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_CheckAndShellExecute_Insaral")
        End Try
    End Function
    Public Sub get_cleargrid_Insaral(ByRef msfg1 As AxwingridCAERPV1.Axwingrid)
        Try
            ' cleargrid receives the caller's grid reference.
            Call cleargrid(msfg1)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_cleargrid_Insaral")
        End Try
    End Sub
    Public Function get_STaxRunInNW_Insaral() As Boolean
        Try
            ' Only a getter exists for STaxRunInNW in this class.
            Return (STaxRunInNW)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_STaxRunInNW_Insaral")
        End Try
    End Function
    Public Function Setdemotempcounttolbl_Insaral(ByVal forMsg As Boolean, Optional ByVal forhelp As Boolean = False, Optional ByRef msgStr As String = "", Optional ByRef frm As Object = Nothing) As Boolean
        Try
            ' frm defaults to Nothing and passes through unchanged. msgStr is ByRef, so text
            ' Setdemotempcounttolbl writes to it reaches the caller.
            Return (Setdemotempcounttolbl(forMsg, forhelp, msgStr, frm))
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "Setdemotempcounttolbl_Insaral")
        End Try
    End Function
    Public Function GetColNumFromArray_Insaral(ByRef colName As String, ByRef odata() As String, Optional ByRef IsEncrypted As Boolean = False) As Integer
        Try
            ' odata is a ByRef array, so if GetColNumFromArray reassigns it, the caller sees the
            ' new array.
            Return (GetColNumFromArray(colName, odata, IsEncrypted))
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "GetColNumFromArray_Insaral")
        End Try
    End Function
    Public Function get_CopyFileFromRef_Insaral(ByVal filePath As String) As Boolean
        Dim proc_name As String = ""
        Try
            ' proc_name starts empty, as in GetGlobalConstantValue_Insaral, and is replaced by the
            ' log text only on error.
            Return (CopyFileFromRef(filePath, proc_name))
        Catch ex As Exception
            proc_name = Err.Description & Space(10) & "get_CopyFileFromRef_Insaral"
            Call msglog(proc_name)
        End Try
    End Function

    Public Function get_ExeRunningInHiddenMode_Insaral() As Byte
        Try
            ' Only a getter exists for ExeRunningInHiddenMode in this class.
            Return (ExeRunningInHiddenMode)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_ExeRunningInHiddenMode_Insaral")
        End Try
    End Function
    Public Function get_HM_runningSilent_Insaral() As Byte
        Try
            ' Returns the constant 8 regardless of any shared state.
            Return (8)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_HM_runningSilent_Insaral")
        End Try
    End Function
    Public Function ValidateGSTFileCount_Insaral(ByVal GSTIN As String, ByVal Month As String, Optional ByVal CountOnly As Boolean = False, Optional ByVal ForUpdate As Boolean = False, Optional ByVal forereturn As Boolean = False, Optional ByRef allowedfilecount As Integer = -1, Optional ByRef remainingfilecount As Integer = -1, Optional ByRef allowedereturncount As Integer = -1, Optional ByRef remainingereturncount As Integer = -1) As Boolean
        Try
            ' The four count parameters are ByRef with -1 defaults, so a caller that passes
            ' variables receives whatever counts ValidateGSTFileCount writes into them.
            Return (ValidateGSTFileCount(GSTIN, Month, CountOnly, ForUpdate, forereturn, allowedfilecount, remainingfilecount, allowedereturncount, remainingereturncount))
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "ValidateGSTFileCount_Insaral")
        End Try
    End Function
    Public Function get_Unregister_Insaral() As Boolean
        Try
            ' This is the read side of UnRegister, which set_Unregister_Insaral writes.
            Return (UnRegister)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_Unregister_Insaral")
        End Try
    End Function
    Public Function read_only_check_Insaral(ByRef path As String) As Boolean
        Try
            ' path is ByRef and passes through to read_only_check.
            Return (read_only_check(path))
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "read_only_check_Insaral")
        End Try
    End Function
    Public Sub get_Permanent_info_Insaral(ByRef MSFG_Pinfo As AxwingridCAERPV1.Axwingrid)
        Try
            ' get_Permanent_info receives the caller's grid by reference.
            Call get_Permanent_info(MSFG_Pinfo)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_Permanent_info_Insaral")
        End Try
    End Sub
    ''' <summary>
    ''' The path begins with a backslash, so it is meant to be appended to a folder path. Appending
    ''' it to a folder that already ends in a separator gives a doubled separator.
    ''' </summary>
    Public Function get_Your_info_file_path_Insaral() As String
        Try
            Return ("\OtherData\Your_Info.txt")
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_Your_info_file_path_Insaral")
        End Try
    End Function
    ''' <summary>
    ''' The trailing False is always passed to saral_repair and cannot be set through this wrapper.
    ''' </summary>
    Public Sub saral_repair_Insaral(ByRef solnum As Integer, ByRef frm As Object, ByRef saral_desc As String, ByRef show_saral As String, Optional ByRef CheckedTwice As Boolean = False, Optional ByVal ForITRVDownload As Boolean = False)
        Try
            Call saral_repair(solnum, frm, saral_desc, show_saral, CheckedTwice, ForITRVDownload, False)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "saral_repair_Insaral")
        End Try
    End Sub
    Public Sub set_custinforowid_Insaral(ByVal str As String)
        Try
            ' The value written here is what get_custinforowid_Insaral returns.
            custinforowid = str
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "set_custinforowid_Insaral")
        End Try
    End Sub
    Public Sub set_Tdscustinforowid_Insaral(ByVal str As String)
        Try
            ' The value written here is what get_Tdscustinforowid_Insaral returns.
            Tdscustinforowid = str
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "set_Tdscustinforowid_Insaral")
        End Try
    End Sub
    ''' <summary>
    ''' Always returns 0.
    ''' </summary>
    Public Function get_grdSettings_Insaral() As Byte
        Dim proc_name As String
        Try
            Return (0)
        Catch ex As Exception
            proc_name = Err.Description & Space(10) & "get_grdSettings_Insaral"
            Call msglog(proc_name)
        End Try
    End Function
    Public Function GetCurSetting_Insaral(ByRef MsfgOptionsGrid As AxwingridCAERPV1.Axwingrid, ByVal optionID As String, Optional ByVal bGetAllFileSetting As Byte = 0, Optional ByRef SetFlag As Boolean = False, Optional ByVal SetStr As String = "", Optional ByRef Getsavedcolval As Boolean = False) As String
        Try
            ' SetFlag and Getsavedcolval are ByRef. The other optional values pass by value with
            ' the defaults shown when omitted.
            Return (GetCurSetting(MsfgOptionsGrid, optionID, bGetAllFileSetting, SetFlag, SetStr, Getsavedcolval))
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "GetCurSetting_Insaral")
        End Try
    End Function
    Public Function GetCustType_Insaral(ByRef slNum As String, Optional ByRef SaralPercent As String = "", Optional ByRef TDSPercent As String = "", Optional ByRef giveTotal As String = "", Optional ByRef BlockDate As String = "", Optional ByRef Discount As String = "", Optional ByRef updationYr As String = "", Optional ByRef SlNumExists As Boolean = False, Optional ByRef ReminderCnt As String = "", Optional ByRef PurchaseDate As String = "", Optional ByVal Avoidrenewalchk As Boolean = False, Optional ByRef commonSlno As String = "") As String
        Try
            ' Every parameter except Avoidrenewalchk is ByRef, so detail values that GetCustType
            ' assigns, such as BlockDate or SlNumExists, reach the caller.
            Return (GetCustType(slNum, SaralPercent, TDSPercent, giveTotal, BlockDate, Discount, updationYr, SlNumExists, ReminderCnt, PurchaseDate, Avoidrenewalchk, commonSlno))
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "GetCustType_Insaral")
        End Try
    End Function
    Public Sub DoReportToweb_Insaral(Optional ByVal calledfrom As String = "Registration", Optional ByVal NWpath As String = "")
        Try
            ' calledfrom defaults to "Registration" and NWpath to an empty string when omitted.
            Call DoReportToweb(calledfrom, NWpath)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "DoReportToweb_Insaral")
        End Try
    End Sub
    Public Sub delete_checkupdateservice_Insaral()
        Try
            Call delete_checkupdateservice()
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "delete_checkupdateservice_Insaral")
        End Try
    End Sub
    ''' <summary>
    ''' Always returns 0.
    ''' </summary>
    Public Function get_RenewalType_Insaral() As Byte
        Try
            Return CByte(0)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_RenewalType_Insaral")
        End Try
    End Function
    Public Function midstr_Insaral(ByVal ipstr As String) As String
        Try
            ' The call is qualified with ModFilter, so it reaches that module's midstr.
            Return (ModFilter.midstr(ipstr))
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "midstr_Insaral")
        End Try
    End Function
    Public Function renewalApplicable_Insaral(Optional ByVal CurProductOnly As Boolean = False, Optional ByRef saralbasic As Boolean = False) As Byte
        Try
            ' IsRenewal_applicable's result is converted to Byte on return. saralbasic is ByRef
            ' and can carry a value back.
            Return (IsRenewal_applicable(CurProductOnly, saralbasic))
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "renewalApplicable_Insaral")
        End Try
    End Function
    ''' <summary>
    ''' Writes the serial number only when the label is currently blank after trimming, so an
    ''' existing value is kept. Labels 12 and 13 are shown only if the label is non-blank
    ''' afterwards.
    ''' </summary>
    Public Sub set_slnumInlabel(ByVal slnum As String)
        Try
            ' Trim makes a label that holds only spaces count as blank, so such a label is
            ' overwritten.
            If Trim(frmmain.Label1(13).Text) = "" Then
                frmmain.Label1(13).Text = slnum

                ' The check after writing keeps an empty or all-space slnum from revealing the
                ' labels. For example, slnum "   " is written, but both labels keep their current
                ' visibility.
                If Trim(frmmain.Label1(13).Text) <> "" Then
                    frmmain.Label1(13).Visible = True
                    frmmain.Label1(12).Visible = True
                End If
            End If
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "set_slnumInlabel")
        End Try
    End Sub
    Public Sub set_Unregister_Insaral(ByVal unreg As Boolean)
        Try
            ' The value written here is what get_Unregister_Insaral returns.
            UnRegister = unreg
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "set_Unregister_Insaral")
        End Try
    End Sub
    Public Sub set_PaymentBlock_Insaral(ByVal pblock As Byte)
        Try
            ' The value written here is what get_PaymentBlock_Insaral returns.
            PaymentBlock = pblock
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "set_PaymentBlock_Insaral")
        End Try
    End Sub
    Public Function get_CommandForFAQ_Insaral() As String
        Try
            ' Only a getter exists for CommandForFAQ in this class.
            Return (CommandForFAQ)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_CommandForFAQ_Insaral")
        End Try
    End Function
    Public Sub GetServerOrBigfirmTypeFromCompInfo_Insaral(ByRef OptioType As String, ByRef SearchString As String)
        Try
            ' Both arguments are ByRef, so changes GetServerOrBigfirmTypeFromCompInfo makes to
            ' them reach the caller.
            Call GetServerOrBigfirmTypeFromCompInfo(OptioType, SearchString)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "GetServerOrBigfirmTypeFromCompInfo_Insaral")
        End Try
    End Sub
    Public Function get_bAppOTPRunning_Insaral() As Byte
        Try
            ' Only a getter exists for bAppOTPRunning in this class.
            Return (bAppOTPRunning)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_bAppOTPRunning_Insaral")
        End Try
    End Function
    Public Sub set_DemoRemainDate_Insaral(ByVal demoremain As Integer)
        Try
            ' demoremaindate is read back by get_DemoRemainDate_Insaral. The constant from
            ' get_demo_time_Insaral is separate.
            demoremaindate = demoremain

        Catch ex As Exception
            msglog(Err.Description & Space(10) & "set_DemoRemainDate_Insaral")
        End Try
    End Sub
    Public Sub set_demoremainprint_Insaral(ByVal demoprint As Integer)
        Try
            ' The value written here is what get_demoremainprint_Insaral returns.
            demoremainprint = demoprint

        Catch ex As Exception
            msglog(Err.Description & Space(10) & "set_demoremainprint_Insaral")
        End Try
    End Sub
    Public Sub set_demoremainEreturn_Insaral(ByVal demoreturn As Integer)
        Try
            ' The value written here is what get_demoremainEreturn_Insaral returns as text.
            demoremainEreturn = demoreturn

        Catch ex As Exception
            msglog(Err.Description & Space(10) & "set_demoremainEreturn_Insaral")
        End Try
    End Sub
    Public Sub set_demoremain_3cd_Ereturn_Insaral(ByVal demo3cd As Integer)
        Try
            ' The value written here is what get_demoremain_3cd_Ereturn_Insaral returns as text.
            demoremain_3cd_Ereturn = demo3cd

        Catch ex As Exception
            msglog(Err.Description & Space(10) & "set_demoremain_3cd_Ereturn_Insaral")
        End Try
    End Sub
    Public Sub set_demoremain_ServiceTax_Ereturn_Insaral(ByVal demostax As Integer)
        Try
            ' The value written here is what get_demoremain_ServiceTax_Ereturn_Insaral returns as
            ' text.
            demoremain_ServiceTax_Ereturn = demostax
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "set_demoremain_ServiceTax_Ereturn_Insaral")
        End Try
    End Sub
    Public Function get_DemoRemainDate_Insaral() As Integer
        Try
            ' This counter is returned as Integer, while the three e-return counters further down
            ' are returned as text.
            Return (demoremaindate)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_DemoRemainDate_Insaral")
        End Try
    End Function
    Public Function get_demoremainprint_Insaral() As Integer
        Try
            Return (demoremainprint)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_demoremainprint_Insaral")
        End Try
    End Function
    Public Function get_Highest_asst_year_Insaral() As String
        Try
            ' This is a fixed string, independent of any shared variable or setter.
            Return ("2024-2025")
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_Highest_asst_year_Insaral")
        End Try
    End Function
    Public Function FileReadWrite_fromvb6dll(ByVal filepath As String, ByRef FileEncrypted As Boolean, ByVal FileArraySize As Integer, ByVal MainDesc As String, ByVal Operation As String, ByRef oData() As String, Optional ByVal ColNums As String = "", Optional ByRef MSFG As Object = Nothing, Optional ByVal PryKeyStr As String = "", Optional ByRef HeaderCol As String = "", Optional ByRef bLockFile As Boolean = False) As Boolean
        ' FileReadWrite is called with fifteen arguments. The first eleven mirror this wrapper's
        ' parameters in order, and FileEncrypted, oData, MSFG, HeaderCol and bLockFile stay ByRef.
        Try
            ' The last four arguments to FileReadWrite are fixed at False, "", False and Nothing.
            Return (FileReadWrite(filepath, FileEncrypted, FileArraySize, MainDesc, Operation, oData, ColNums, MSFG, PryKeyStr, HeaderCol, bLockFile, False, "", False, Nothing))
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "FileReadWrite_fromvb6dll")
        End Try
    End Function
    ''' <summary>
    ''' Errors here are swallowed without logging. The result is then 0, which equals no
    ''' MsgBoxResult button value, so a comparison with any button fails.
    ''' </summary>
    Public Function MsgBoxvb6_fromvb6dll(ByVal prompt As Object, Optional ByVal buttons As MsgBoxStyle = MsgBoxStyle.OkOnly, Optional ByVal title As Object = Nothing) As MsgBoxResult
        Try
            ' prompt, buttons and title pass through unchanged. buttons defaults to OkOnly when
            ' omitted.
            Return (MsgBoxvb6(prompt, buttons, title))
        Catch ex As Exception

        End Try
    End Function
    Public Sub set_EndPrgFor(ByVal varvalue As Byte)
        Try
            ' EndPrgFor has no getter in this class.
            EndPrgFor = varvalue

        Catch ex As Exception
            msglog(Err.Description & Space(10) & "set_EndPrgFor")
        End Try
    End Sub
    ''' <summary>
    ''' The wrapper name is appended to the message. The caller's flg and ShowMsg are not passed on;
    ''' False and True are always used.
    ''' </summary>
    Public Sub msglog_fromvb6dll(ByRef msgstr As String, ByRef flg As Boolean, Optional ByRef ShowMsg As Boolean = True)
        Try
            Call msglog(msgstr & Space(10) & "msglog_fromvb6dll", False, True)
        Catch ex As Exception
            ' The fallback message carries only the caught exception's description and this
            ' wrapper's name, not the caller's msgstr.
            Call msglog(Err.Description & Space(10) & "msglog_fromvb6dll")
        End Try
    End Sub
    Public Sub Setpictureboxtooltip_fromvb6dll(ByVal stooltiptext As String)
        ' The tooltip target is fixed by this wrapper, and only the text comes from the caller.
        Try
            ' Always targets the download-update picture box and the shared tooltip on frmmain.
            Setpictureboxtooltip(frmmain.ToolTip1, frmmain.PicDownloadUpdate, stooltiptext)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "Setpictureboxtooltip_fromvb6dll")
        End Try
    End Sub
    ''' <summary>
    ''' Leading and trailing spaces are trimmed from the tooltip text before it is set.
    ''' </summary>
    Public Sub Setpictureboxtooltip(ByVal ToolTip1 As Windows.Forms.ToolTip, ByVal picture1 As PictureBox, ByVal stooltiptext As String)
        Try
            ToolTip1.SetToolTip(picture1, Trim(stooltiptext))
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "Setpictureboxtooltip")
        End Try
    End Sub
    Public Function GetUncName_fromvb6dll(ByVal FileSpec As String, Optional ByRef GetAllNames As Boolean = False, Optional ByRef avoidMsglog As Boolean = False) As String

        Try
            ' The call goes to CommonObj's GetUncName_fromdotnet. GetAllNames and avoidMsglog are
            ' ByRef and pass through.
            Return (CommonObj.GetUncName_fromdotnet(FileSpec, GetAllNames, avoidMsglog))

        Catch ex As Exception
            Dim proc_name As String
            ' The log text is built in a local of the Catch block and passed to msglog.
            proc_name = Err.Description & Space(10) & "GetUncName_fromvb6dll"
            Call msglog(proc_name)
        End Try
    End Function
    Public Function TerminalServerSessionId_fromvb6dll(Optional ByVal CheckForProcessID As Integer = 0) As String
        Try
            ' CheckForProcessID defaults to 0 and is passed to CommonObj's
            ' TerminalServerSessionId_fromdotnet.
            Return (CommonObj.TerminalServerSessionId_fromdotnet(CheckForProcessID))
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "TerminalServerSessionId_fromvb6dll")
        End Try
    End Function
    ''' <summary>
    ''' These demo values are constants. The set_demoremain* methods do not change what they return.
    ''' </summary>
    Public Function get_demo_time_Insaral() As Integer
        Try
            Return 15
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_demo_time_Insaral")
        End Try
    End Function
    Public Function get_demo_print_Insaral() As Integer
        Try
            Return 25
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_demo_print_Insaral")
        End Try
    End Function
    Public Function get_demo_E_Return_Insaral() As Integer
        Try
            Return 5
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_demo_E_Return_Insaral")
        End Try
    End Function
    Public Function get_demo_3cd_EReturn_Insaral() As Integer
        Try
            Return 3
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_demo_3cd_EReturn_Insaral")
        End Try
    End Function
    Public Function get_demo_SVTAX_EReturn_Insaral() As Integer
        Try
            Return 5
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_demo_SVTAX_EReturn_Insaral")
        End Try
    End Function
    Public Function datevalidity_Insaral(ByVal Source As String, Optional ByRef mmddcheck As Byte = 0, Optional ByRef yyyycheck As Byte = 0) As String
        Try
            ' mmddcheck and yyyycheck are ByRef, so values datevalidity writes to them reach the
            ' caller.
            Return (datevalidity(Source, mmddcheck, yyyycheck))
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "datevalidity_Insaral")
        End Try
    End Function
    Public Function get_ServerBackupFolder_Insaral() As String
        Try
            ' Returns a fixed folder name with no path.
            Return ("Mirror_Files")
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_ServerBackupFolder_Insaral")
        End Try
    End Function
    Public Sub endProg_Insaral(ByVal ProcName As String, Optional ByVal avoidMsglog As Boolean = False, Optional ByVal openSW_again As Boolean = False)
        Try
            ' ProcName, avoidMsglog and openSW_again are all passed by value to endProg.
            Call endProg(ProcName, avoidMsglog, openSW_again)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "endProg_Insaral")
        End Try
    End Sub
    Public Function Allow_All_Features_Insaral() As Boolean
        Try
            Return (Allow_All_Features())
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "Allow_All_Features_Insaral")
        End Try
    End Function
    Public Function get_AssYear_Insaral() As String
        Try
            ' Only a getter exists for AssYear in this class.
            Return (AssYear)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_AssYear_Insaral")
        End Try
    End Function
    ''' <summary>
    ''' The counter is converted to text on return. On error the result is Nothing, not "0".
    ''' </summary>
    Public Function get_demoremainEreturn_Insaral() As String
        Try
            Return (demoremainEreturn)

        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_demoremainEreturn_Insaral")
        End Try
    End Function
    Public Function get_demoremain_3cd_Ereturn_Insaral() As String
        Try
            Return (demoremain_3cd_Ereturn)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_demoremain_3cd_Ereturn_Insaral")
        End Try
    End Function
    Public Function get_demoremain_ServiceTax_Ereturn_Insaral() As String
        Try
            Return (demoremain_ServiceTax_Ereturn)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_demoremain_ServiceTax_Ereturn_Insaral")
        End Try
    End Function
    Public Function GetPathsForFile_Insaral(Optional ByRef File_Path As String = "") As String
        Try
            ' File_Path is ByRef, so any change GetPathsForFile makes to it reaches the caller.
            Return (GetPathsForFile(File_Path))
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "GetPathsForFile_Insaral")
        End Try
    End Function
    Public Function get_slnumInlabel_insaral() As String
        Try
            ' This reads back the label that set_slnumInlabel and set_slnumcaption write. On error
            ' the result is Nothing.
            Return (frmmain.Label1(13).Text)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_slnumInlabel_insaral")
        End Try
    End Function
    ''' <summary>
    ''' Unlike set_slnumInlabel, this always overwrites the label and shows both labels, even when
    ''' slnum is empty.
    ''' </summary>
    Public Sub set_slnumcaption(ByVal slnum As String)
        Try
            frmmain.Label1(13).Text = slnum
            frmmain.Label1(13).Visible = True
            frmmain.Label1(12).Visible = True
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "set_slnumcaption")
        End Try
    End Sub
    ''' <summary>
    ''' Each frame is refreshed straight after its label is hidden, so the change is painted at
    ''' once.
    ''' </summary>
    Public Sub set_lblReg()
        Try
            frmmain.lblreg(1).Visible = False
            frmmain.Frame2.Refresh()
            frmmain.lblunregcopy.Visible = False
            frmmain.fraGSTdetail.Refresh()
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "set_lblReg")
        End Try
    End Sub
    Public Sub set_lblRegVisible(ByVal Valu As Boolean)
        Try
            ' No Refresh call follows here, unlike in set_lblReg.
            frmmain.lblreg(1).Visible = Valu
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "set_lblRegVisible")
        End Try
    End Sub
    Public Sub set_lblRegPosition()
        Try
            ' Places label 0 a fixed 800 units to the right of the border's right edge. For
            ' example, a border with Left 100 and Width 200 gives a Left of 1100.
            frmmain.lblreg(0).Left = frmmain.shpassessborder.Left + frmmain.shpassessborder.Width + 800
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "set_lblRegPosition")
        End Try
    End Sub
    ''' <summary>
    ''' Fixed value, not read from any shared variable.
    ''' </summary>
    Public Function Get_bPriceCalulator_Insaral() As Integer
        Try
            Return (3)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "Get_bPriceCalulator_Insaral")
        End Try
    End Function
    Public Sub EditPfofilePageNavigate_InSaral(Optional ByVal lngWait As Integer = -1, Optional ByVal waitprofile As Boolean = False, Optional ByVal Auto_show As Boolean = False, Optional ByVal fromrepreg As Byte = 0)
        Try
            ' The first and third arguments are fixed at -1 and False. Only waitprofile and
            ' fromrepreg come from the caller.
            Call frmmain.EditPfofilePageNavigate(-1, waitprofile, False, fromrepreg)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "EditPfofilePageNavigate_InSaral")
        End Try
    End Sub
    Public Function refreshdemolbl_InSaral(Optional ByRef pclick As Byte = 0, Optional ByRef demoCheck_date As String = "") As Boolean
        Try
            ' pclick and demoCheck_date are ByRef and pass straight to frmmain.refreshdemolbl.
            frmmain.refreshdemolbl(pclick, demoCheck_date)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "refreshdemolbl_InSaral")
        End Try
    End Function
    Public Sub GetCompInfoFromGrid_Insaral(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByVal sCode As String, ByRef sUser As String, ByRef sDefault As String, Optional ByRef extracol As Collection = Nothing)
        Try
            ' The grid comes from the caller. GetCompInfoFromGrid_Insaral_appinfo makes the same
            ' call against MDIItax.Msfg_AppInfo.
            Call GetCompInfoFromGrid(msfg1, sCode, sUser, sDefault, extracol)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "GetCompInfoFromGrid_Insaral")
        End Try
    End Sub

    Public Function GetLocalPath_Insaral(ByVal sUNCPath As String, Optional ByVal bNwPathReqd As Byte = 0) As String
        Try
            ' bNwPathReqd defaults to 0 and is passed with the UNC path to GetLocalPath.
            Return (GetLocalPath(sUNCPath, bNwPathReqd))
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "GetLocalPath_Insaral")
        End Try
    End Function
    Public Sub set_frmAutoRegistration_flag_Insaral(ByVal autoflag As Byte)
        Try
            ' This makes the same assignment as set_frmAutoRegistration_flag__Insaral, and
            ' get_frmAutoRegistration_flag_Insaral reads it.
            frmAutoRegistration_flag = autoflag
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "set_frmAutoRegistration_flag_Insaral")
        End Try
    End Sub
    Public Sub set_IsServerLic_Insaral(ByVal serverlic As Byte)
        Try
            ' The value written here is what get_IsServerLic_Insaral returns.
            IsServerLic = serverlic
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "set_IsServerLic_Insaral")
        End Try
    End Sub
    Public Function get_ServerType_Insaral() As Byte
        Try
            ' This is the read side of ServerType, which set_serverType_Insaral writes.
            Return (ServerType)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_ServerType_Insaral")
        End Try
    End Function
    Public Sub MnuSettings_Click_Event_Insaral(Optional ByVal SettingGrp As Integer = -1, Optional ByVal windowname As String = "", Optional ByRef FromFileOpen As Boolean = False, Optional ByRef flgBigFirmServerSettings As Byte = 0)
        Try
            ' The optional defaults (-1, "", False and 0) are what MnuSettings_Click_Event
            ' receives when the caller omits them.
            Call MnuSettings_Click_Event(SettingGrp, windowname, FromFileOpen, flgBigFirmServerSettings)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "MnuSettings_Click_Event_Insaral")
        End Try
    End Sub
    Public Sub Menu_Visiblity_Settings_Insaral()
        Try
            Call Menu_Visiblity_Settings()
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "Menu_Visiblity_Settings_Insaral")
        End Try
    End Sub
    Public Sub ShowNewFeatureORRenewalLabel_Insaral()
        Try
            Call ShowNewFeatureORRenewalLabel()
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "ShowNewFeatureORRenewalLabel_Insaral")
        End Try
    End Sub
    Public Function Get_AppInfoFile_Insaral() As String
        Try
            ' Returns a bare file name with no folder.
            Return ("Appinfo.txt")
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "Get_AppInfoFile_Insaral")
        End Try
    End Function
    Public Sub set_time_demo_Insaral(ByVal time_demo_flag As Boolean)
        Try
            ' time_demo has no getter in this class.
            time_demo = time_demo_flag
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "set_time_demo_Insaral")
        End Try
    End Sub
    Public Sub get_UpdateRegistration_DetailsToFile_Insaral()
        Try
            Call UpdateRegistration_DetailsToFile()
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "set_time_demo_Insaral")
        End Try
    End Sub
    Public Sub SaveCompInfoToGrid_Insaral_appinfo(ByVal sCode As String, ByVal sUser As String, Optional ByVal sDefault As String = "", Optional ByRef extraValues As Collection = Nothing, Optional ByRef Avoid_Save As Boolean = False, Optional ByRef bShowMsg As Boolean = False, Optional ByRef DP_MergeAllUsers As Boolean = False)
        Try
            ' Same as SaveCompInfoToGrid_Insaral, but always uses the application-info grid on
            ' MDIItax instead of a grid supplied by the caller.
            Call SaveCompInfoToGrid(MDIItax.Msfg_AppInfo, sCode, sUser, sDefault, extraValues, Avoid_Save, bShowMsg, DP_MergeAllUsers)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "SaveCompInfoToGrid_Insaral")
        End Try
    End Sub

    Public Sub GetCompInfoFromGrid_Insaral_appinfo(ByVal sCode As String, ByRef sUser As String, ByRef sDefault As String, Optional ByRef extracol As Collection = Nothing)
        ' This reads from the fixed application-info grid. sUser, sDefault and extracol are ByRef,
        ' so values GetCompInfoFromGrid fills reach the caller.
        Try
            ' Reads from the same application-info grid that SaveCompInfoToGrid_Insaral_appinfo
            ' writes to.
            Call GetCompInfoFromGrid(MDIItax.Msfg_AppInfo, sCode, sUser, sDefault, extracol)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "GetCompInfoFromGrid_Insaral_appinfo")
        End Try
    End Sub
    Public Sub UpdateCALoginFileSlno_Insaral(Optional ByVal FromOTP As Boolean = False, Optional ByVal slNo As String = "")
        Try
            ' slNo defaults to an empty string and FromOTP to False.
            Call UpdateCALoginFileSlno(FromOTP, slNo)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "UpdateCALoginFileSlno_Insaral")
        End Try
    End Sub
    Public Function ClipBoardText_Insaral(ByVal Proc_name As String, Optional ByRef LinkFormat As Integer = 0, Optional ByVal Retrycount_if_val_empty As Integer = 0) As String
        Try
            ' LinkFormat is ByRef. Retrycount_if_val_empty defaults to 0 and passes by value.
            Return (ClipBoardText(Proc_name, LinkFormat, Retrycount_if_val_empty))
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "ClipBoardText_Insaral")
        End Try
    End Function
    Public Sub set_PriceCalExe_Insaral(ByVal PriceCalExeval As Byte)
        Try
            ' PriceCalExe has no getter in this class.
            PriceCalExe = PriceCalExeval
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "set_PriceCalExe_Insaral")
        End Try
    End Sub
    Public Sub RunPriceCalculator_Insaral()
        Try
            ' Both flags are passed as False from locals. Whatever RunPriceCalculator writes back
            ' to them is not used after the call.
            Dim showproprietorship As Boolean = False
            Dim subuser_locationchange As Boolean = False
            Call modTB.RunPriceCalculator(showproprietorship, subuser_locationchange)
        Catch ex As Exception
            ' msglog receives False as its second argument and True as its third, the same pair
            ' msglog_fromvb6dll passes.
            Dim nonretflag As Boolean = False
            Dim proc_name As String
            Dim abortFlag As Boolean = True
            proc_name = Err.Description & Space(10) & "RunPriceCalculator_Insaral"
            Call msglog(proc_name, nonretflag, abortFlag)
        End Try
    End Sub
    Public Sub PicBtnTransform_Insaral(ByVal picCur As Button, ByRef CurAction As Byte)
        Try
            ' CurAction is ByRef, so a value PicBtnTransform writes to it reaches the caller.
            Call PicBtnTransform(picCur, CurAction)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "PicBtnTransform_Insaral")
        End Try
    End Sub
    Public Function get_PaymentBlock_Insaral() As Byte
        Try
            Return (PaymentBlock)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_PaymentBlock_Insaral")
        End Try
    End Function
    Public Sub set_unregcopylbl_GST_Insaral(ByVal tempregcaption As Boolean)
        Try
            Call set_unregcopylbl_GST(tempregcaption)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "set_unregcopylbl_GST_Insaral")
        End Try
    End Sub
    Public Function get_HM_ServiceOTP_Insaral() As Byte
        Try
            ' Returns the constant 4 regardless of any shared state.
            Return (4)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_HM_ServiceOTP_Insaral")
        End Try
    End Function
    Public Function CreateShortCutforsharing_Insaral() As String
        Try
            Return CreateShortCutforsharing()
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "CreateShortCutforsharing")
        End Try
    End Function
    Public Function ConvertToLongPath_Insaral(ByVal sShortPath As String, Optional ByVal FromFrmSplash As Boolean = False) As String
        Try
            ' FromFrmSplash defaults to False and passes by value with the short path.
            Return (ConvertToLongPath(sShortPath, FromFrmSplash))
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "ConvertToLongPath_Insaral")
        End Try
    End Function
    Public Sub set_IsNWRegDone_Insaral(ByVal newregval As Byte)
        Try
            ' IsNWRegDone has no getter in this class.
            IsNWRegDone = newregval
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "ConvertToLongPath")
        End Try
    End Sub
    Public Function AppRunninginAnyClientPC_Insaral(ByVal Userdatafolderpath As String, Optional ByVal sameuser_anothercopy As Boolean = False, Optional ByVal CheckSameUserOnly As Boolean = False) As Boolean
        Try
            ' All three arguments pass by value, and AppRunninginAnyClientPC's Boolean result is
            ' returned.
            Return (AppRunninginAnyClientPC(Userdatafolderpath, sameuser_anothercopy, CheckSameUserOnly))
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "AppRunninginAnyClientPC_Insaral")
        End Try
    End Function
    Public Function get_RecreateMISAutoContinue_Insaral() As Boolean
        Try
            ' Only a getter exists for RecreateMISAutoContinue in this class.
            Return (RecreateMISAutoContinue)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_RecreateMISAutoContinue_Insaral")
        End Try
    End Function
    Public Sub set_LockedFile_Insaral(ByVal lockedfileflag As Boolean)
        Try
            ' LockedFile has no getter in this class.
            LockedFile = lockedfileflag
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "set_LockedFile_Insaral")
        End Try
    End Sub
    Public Sub set_Slnofrom_rep_Insaral(ByVal Slnofrom_repval As String)
        Try
            ' The value written here is what get_Slnofrom_rep_Insaral returns.
            Slnofrom_rep = Slnofrom_repval
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "set_Slnofrom_rep_Insaral")
        End Try
    End Sub
    Public Sub set_avoid_pf_sub_Insaral(ByVal avoid_pf_sub_val As Byte)
        Try
            avoid_pf_sub = avoid_pf_sub_val
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_avoid_pf_sub_Insaral")
        End Try
    End Sub
    Public Sub set_avoid_pro_formula_Insaral(ByVal avoid_pro_formula_val As Byte)
        Try
            ' The value written here is what get_avoid_pro_formula_Insaral returns.
            avoid_pro_formula = avoid_pro_formula_val
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "set_avoid_pro_formula_Insaral")
        End Try
    End Sub
    Public Sub set_swLoading_Insaral(ByVal swLoading_val As Byte)
        Try
            ' The value written here is what get_swLoading_Insaral returns.
            swLoading = swLoading_val
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "set_swLoading_Insaral")
        End Try
    End Sub
    Public Sub set_frow_Insaral(ByVal crw As Integer)
        Try
            frow = crw
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_frow_Insaral")
        End Try
    End Sub
    Public Sub set_notblank_Insaral(ByVal notblank_val As Boolean)
        Try
            notblank = notblank_val
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_notblank_Insaral")
        End Try
    End Sub
    Public Sub set_no_rwcl_chg_Insaral(ByVal no_rwcl_chg_val As Byte)
        Try
            ' The value written here is what get_no_rwcl_chg_Insaral returns.
            no_rwcl_chg = no_rwcl_chg_val
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "set_no_rwcl_chg_Insaral")
        End Try
    End Sub
    Public Sub set_NextflexRowGlob_Insaral(ByVal NextflexRowGlob_val As String)
        Try
            ' The value written here is what get_NextflexRowGlob_Insaral returns.
            NextflexRowGlob = NextflexRowGlob_val
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "set_NextflexRowGlob_Insaral")
        End Try
    End Sub
    Public Sub set_temp_rwselmain_Insaral(ByVal temp_rwselmain_val As Integer)
        Try
            ' The value written here is what get_temp_rwselmain_Insaral returns.
            temp_rwselmain = temp_rwselmain_val
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "set_temp_rwselmain_Insaral")
        End Try
    End Sub
    Public Sub set_temp_rwselsub_Insaral(ByVal temp_rwselsub_val As Integer)
        Try
            temp_rwselsub = temp_rwselsub_val
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "set_temp_rwselsub_Insaral")
        End Try
    End Sub
    Public Sub set_inchildwindow_Insaral(ByVal inchildwindow_val As Boolean)
        Try
            ' The value written here is what get_inchildwindow_Insaral returns.
            inchildwindow = inchildwindow_val
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "set_inchildwindow_Insaral")
        End Try
    End Sub
    Public Sub set_changeflag_Insaral(ByVal changeflag_val As Boolean)
        Try
            changeflag = changeflag_val
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "set_changeflag_Insaral")
        End Try
    End Sub
    Public Sub set_ForTestChk_Insaral(ByVal ForTestChk_val As String)
        Try
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "set_ForTestChk_Insaral")
        End Try
    End Sub
    Public Sub set_rowsel_Insaral(ByVal rowsel_val As Integer)
        Try
            ' The value written here is what get_rowsel_Insaral returns.
            rowsel = rowsel_val
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "set_rowsel_Insaral")
        End Try
    End Sub
    Public Sub set_AvoidF1Refresh_Insaral(ByVal AvoidF1Refresh_val As Byte)
        Try
            AvoidF1Refresh = AvoidF1Refresh_val
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "set_AvoidF1Refresh_Insaral")
        End Try
    End Sub
    Public Sub set_colsel_Insaral(ByVal colsel_val As Integer)
        Try
            ' The value written here is what get_colsel_Insaral returns.
            colsel = colsel_val
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "set_colsel_Insaral")
        End Try
    End Sub
    Public Sub set_Processformula_calledproc_Insaral(ByVal Processformula_calledproc_val As String)
        Try
            Processformula_calledproc = Processformula_calledproc_val
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "set_Processformula_calledproc_Insaral")
        End Try
    End Sub
    Public Sub set_versionopenflag_Insaral(ByVal versionopenflag_val As Boolean)
        Try
            ' The value written here is what get_versionopenflag_Insaral returns.
            versionopenflag = versionopenflag_val
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "set_versionopenflag_Insaral")
        End Try
    End Sub
    ''' <summary>
    ''' An out-of-range idx raises an error that is logged, and the function returns Nothing. The
    ''' same applies to get_msfgInter and get_MSFGFRM1.
    ''' </summary>
    Public Function get_msfgsw(ByVal idx As Integer) As Object
        Try
            ' The grid comes back as Object, so the caller has to cast it. An index outside
            ' frmmain's MSFGsw array raises the error described above.
            Return (frmmain.MSFGsw(idx))
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_msfgsw")
        End Try
    End Function
    Public Function get_msfgInter(ByVal idx As Integer) As Object
        Try
            ' This reads element idx of frmmain's MsfgInter array by the same pattern as
            ' get_msfgsw.
            Return (frmmain.MsfgInter(idx))
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_msfgInter")
        End Try
    End Function
    Public Function get_MSFGFRM1(ByVal idx As Integer) As Object
        Try
            ' This reads from MDIItax, not frmmain. The pattern is otherwise the same as the two
            ' getters above.
            Return (MDIItax.MSFGFRM1(idx))
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_MSFGFRM1")
        End Try
    End Function
    ' The indexes an edit in the support library's edit window has changed ("%%F%%ED%%" marks
    ' them) are recalculated, as CALL_processIndexes does for the program's own edits.
    Private Sub CALL_ED_processIndexes(ByVal strProcessIndexes As String, ByRef msfg As AxwingridCAERPV1.Axwingrid)
        ' Replace with CompareMethod.Text removes every "ED%%", in any case, before the text is
        ' processed. For example, "%%F%%ED%%A1" becomes "%%F%%A1". CALL_processIndexes always
        ' receives False as its third argument.
        CALL_processIndexes(Replace(strProcessIndexes, "ED%%", "", , , CompareMethod.Text), msfg, False)
    End Sub
    Public Sub CALL_ED_processIndexes_Insaral(ByVal strProcessIndexes As String, ByRef msfg As AxwingridCAERPV1.Axwingrid)
        Try
            ' This is the public entry to the private CALL_ED_processIndexes. An exception from
            ' the index processing is logged here.
            Call CALL_ED_processIndexes(strProcessIndexes, msfg)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "CALL_ED_processIndexes_Insaral")
        End Try
    End Sub
    Public Sub set_BigFirmLic_Insaral(ByVal bglic As Byte)
        Try
            ' The value written here is what get_BigFirmLic_Insaral returns.
            BigFirmLic = bglic
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "set_BigFirmLic_Insaral")
        End Try
    End Sub
    Public Sub set_TestingFlg_Insaral(ByVal tflag As Byte)
        Try
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "set_TestingFlg_Insaral")
        End Try
    End Sub
    Public Sub set_ITR_To_TB_Insaral(ByVal ITR_To_TB_Insaral_val As Byte)
        Try
            ' ITR_To_TB has no getter in this class.
            ITR_To_TB = ITR_To_TB_Insaral_val
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "set_ITR_To_TB_Insaral")
        End Try
    End Sub
    Public Sub set_BigFirmType_Insaral(ByVal BigfirmtypFrmDll As Byte)
        Try
            ' The value written here is what get_BigFirmType_Insaral returns.
            BigFirmType = BigfirmtypFrmDll
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "set_BigFirmType_Insaral")
        End Try
    End Sub
    Public Sub set_serverType_Insaral(ByVal servertypFrmDll As Byte)
        Try
            ' The value written here is what get_ServerType_Insaral returns.
            ServerType = servertypFrmDll
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "set_serverType_Insaral")
        End Try
    End Sub
    Public Function get_FormulaResultGrd_rows() As Integer
        ' Assigning to the function name sets the value returned when no Return statement runs, so
        ' the result is -1.
        get_FormulaResultGrd_rows = -1
        Try
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_FormulaResultGrd_rows")
        End Try
    End Function
    Public Function get_GST_Highest_asst_year_Insaral() As String
        Try
            ' This is a fixed string, kept apart from the equal values returned by
            ' get_Renewal_year_Insaral and get_Highest_asst_year_Insaral.
            Return ("2024-2025")
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_GST_Highest_asst_year_Insaral")
        End Try
    End Function
    Public Function get_GC_BatchNo_RenewalKey_Insaral() As String
        Try
            ' Returns a fixed string rather than a shared variable, so no setter can change it.
            Return ("1043")
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_GC_BatchNo_RenewalKey_Insaral")
        End Try
    End Function
    Public Function get_GC_OtherForms_Insaral() As String
        Try
            ' The list starts and ends with "|", so searching for "|NAME|" matches whole names
            ' only. For example, "|FORMGSTR9|" does not match inside "|FORMGSTR9A|".
            Return ("|FORM10BB|FORMGSTR1|FORMGSTR2|FORMGSTR3|FORMGSTR3B|FORMGSTR4|FORMGSTR5|FORMGSTR6|FORMGSTR7|FORMGSTR8|FORM29C|FORMGSTR1A|FORMGSTR9|FORMGSTR9A|FORMGSTR9C|FORMGSTRCMP|")
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "get_GC_OtherForms_Insaral")
        End Try
    End Function
End Class
