Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class frmfbt
	Inherits System.Windows.Forms.Form

    Public Function ReconcileOptionSelect(Optional ByVal oIndex As Integer = 0, Optional ByVal bReconcileInit As Boolean = True, Optional ByRef catstr As String = "", Optional ByRef start_row As Integer = -1, Optional ByRef End_row As Integer = -1, Optional ByVal ComboList As Boolean = False, Optional ByRef FromActivate As Byte = 0) As Integer
        Dim bMsgFmulaexists As Boolean
        On Error GoTo ReconcileOptionSelect_Err

        Dim SelectRow As Integer
        Dim irow As Integer
        Dim rowredraw As Boolean
        Dim r As Integer ' used in loop Later
        Dim StatusBarText As String
        Dim Color As Integer
        Dim ndx As Integer
        Dim Constantstr As String
        SelectRow = RowSel

        rowredraw = msfg_fbt.Redraw
        ' When sinputvalidations fails, nothing is recomputed. The option or combo entry is only
        ' brought back in line with the status already stored in header cell (0,6), and the
        ' function returns 0.
        If Not sinputvalidations(msfg_fbt) Then
            StatusBarText = UCase(Trim(msfg_fbt.get_TextMatrix(0, 6)))
            If StatusBarText = "MISMATCH" Then StatusBarText = "PARTIALLY MATCHED"
            If StatusBarText = "" Then
                Exit Function
            Else
                ' The last option is left out because it stands for the combo list. Its status is
                ' looked up among the combo items below.
                For r = optReconcile.LBound To optReconcile.UBound - 1
                    If StatusBarText = UCase(Trim(optReconcile(r).Text)) Then
                        If optReconcile(r).Checked = False Then
                            optReconcile(r).Enabled = False
                            optReconcile(r).Checked = True
                            optReconcile(r).Enabled = True

                        End If
                        ' Clearing the text marks the status as found, so the combo search below
                        ' is skipped.
                        StatusBarText = ""
                        Exit For
                    End If
                Next r
                ' Give Correction except Partilly matched As cmbreconcile.ListCount - 1 is Constant For cmbreconcile
                If StatusBarText <> "" Then
                    For r = 0 To cmbreconcile.Items.Count - 1
                        If StatusBarText = UCase(Trim(cmbreconcile.Items(r))) Then
                            If cmbreconcile.SelectedIndex <> r Then
                                ' While the combo is disabled, cmbreconcile_SelectedIndexChanged
                                ' returns at once, so setting the index here does not call this
                                ' function again.
                                cmbreconcile.Enabled = False
                                cmbreconcile.SelectedIndex = r
                                cmbreconcile.Enabled = True
                            End If
                            If optReconcile(optReconcile.UBound).Checked = False Then
                                optReconcile(optReconcile.UBound).Enabled = False
                                optReconcile(optReconcile.UBound).Checked = True
                                optReconcile(optReconcile.UBound).Enabled = True
                            End If
                            Exit For
                        End If

                    Next r
                End If
            End If

            Exit Function

        End If
        ' A pending cell edit is committed before the grid is recomputed, so the typed value is
        ' not lost.
        If txtinput.Visible = True Then
            dontgolostfocus = False
            txtinput_Leave(txtinput, New System.EventArgs())
        End If

        makeinvisible()
        ' Redraw stays off while rows are rebuilt and is restored from rowredraw on both exit
        ' paths.
        msfg_fbt.Redraw = False
        ' It is reset to 0 both on normal exit and in the error handler. The early exits above
        ' return before it is set.
        useoRsGlob = 1
        Color = RGB(192, 26, 1)
        'change the font of all options to ordinary
        If ComboList = True Then oIndex = optReconcile.UBound

        For ndx = optReconcile.LBound To optReconcile.UBound
            optReconcile(ndx).ForeColor = System.Drawing.ColorTranslator.FromOle(&H0S)
            optReconcile(ndx).Font = VB6.FontChangeBold(optReconcile(ndx).Font, False)
        Next ndx
        'change the font of selected option
        optReconcile(oIndex).ForeColor = System.Drawing.ColorTranslator.FromOle(Color)
        optReconcile(oIndex).Font = VB6.FontChangeBold(optReconcile(oIndex).Font, True)

        optReconcile(oIndex).Enabled = False
        optReconcile(oIndex).Checked = True
        optReconcile(oIndex).Enabled = True

        If ComboList = False Then
            cmbreconcile.Text = ""
            If oIndex = optReconcile.UBound() Then
                cmbreconcile.Enabled = False
                cmbreconcile.Text = cmbreconcile.Items(cmbreconcile.Items.Count - 1).ToString() ' Now Select the last Position of CMb and cmb_enable
                cmbreconcile.SelectedIndex = cmbreconcile.Items.Count - 1
                cmbreconcile.Enabled = True
                ' From here on the combo path is used for the header, the conditions and the
                ' caption.
                ComboList = True 'Here the condition changes for sake of back_focus when We comes back from PE_Design
                cmbreconcile.Visible = True
            End If
        End If
        Refresh()
        If ComboList Or oIndex = optReconcile.UBound() Then
            msfg_fbt.set_TextMatrix(0, 6, cmbreconcile.Text)

        Else
            'This Code Executes When we Select the radio which comes So No need to get selected Value fromthe cmb
            If optReconcile(oIndex).Text = "Partially Matched" Then
                msfg_fbt.set_TextMatrix(0, 6, "Mismatch")
            Else
                msfg_fbt.set_TextMatrix(0, 6, optReconcile(oIndex).Text)
            End If
        End If


        RowSel = 0 'In processformula we capture value from rowsel(GLOBAL_FAD13) But As here we are scaning one fiel FAD13 is colnle Not made equl to rowss then value get's wrong from rowsel(GLOBAL_FAD13)
        'But In Condition Here We made 2 const values  Added in infolist as it's Not fnd in xmlfile as given for 2 Options as GLOBAL_RECC1 GLOBAL_RECC2
        processformula(msfg_fbt, RowSel, True, False, False, False, False, False, "", 0)
        showrowswhilefromulaprocess(msfg_fbt, 0, 0, False, False, False)

        setflags_forfile_edit(False)
        ' This restores the row saved at entry after processformula has used 0.
        RowSel = SelectRow
        If catstr = "" Then catstr = GetFlexRowCategories(msfg_fbt, 0, msfg_fbt.Rows - 1, "")
        ' Start getting the Position of Current Cat.
        If start_row = -1 Then start_row = searchforcategory(msfg_fbt, catstr, 0, 1, "")
        ' Reconciliation runs only when requested. Otherwise only visibility and filtering are
        ' redone.
        If bReconcileInit = True Then GST_ReconcileRows_New(msfg_fbt, False, msfg_fbt.get_TextMatrix(0, 6), False, PBExportDesign)
        ' But Here End_row's Value is -1 Also because there is No need for End_row as we comes For ForNext From Start_row to Fbt.Rows only
        For irow = start_row To msfg_fbt.Rows - 1
            ' The scan stops at the first row whose column 14 differs from catstr. Rows of one
            ' category must therefore be contiguous from start_row.
            If Trim(msfg_fbt.get_TextMatrix(irow, 14)) <> catstr Then Exit For
            ' When reconciliation is not rerun, hidden rows of the category are made visible
            ' again, so the filter starts from every row.
            If bReconcileInit = False AndAlso msfg_fbt.get_RowHeight(irow) = 0 Then
                'Always we sets every rows where categorycol matches visible=true to modome functionlitys not too decides 
                'which should be visible which not But here reconciliiation put top
                msfg_fbt.set_RowHeight(irow, rowheight)
            End If
        Next irow
        ' work on Edit Design rows ( Full Desing screeen Start)
        End_row = irow - 1
        ' If the category has more than one row, a last row without input is left out of the
        ' filter and sort range.
        If End_row > start_row Then
            If Not Flex_row_hasInput(msfg_fbt, End_row, False) Then
                End_row = End_row - 1
            End If
        End If
        If ComboList Then
            ' The combo path keys its conditions by Tag and text joined with "|". Options use
            ' their own Tag. Both start from the row just above the category.
            GetCondition(msfg_fbt, MSFGFilter, MsfgLstCond, MsfgCond, cmbreconcile.Tag & "|" & cmbreconcile.Text, Me.Name, start_row - 1, -1, MsfgLstMsg, MsfgMsg)
        Else
            GetCondition(msfg_fbt, MSFGFilter, MsfgLstCond, MsfgCond, optReconcile(oIndex).Tag, Me.Name, start_row - 1, -1, MsfgLstMsg, MsfgMsg)
        End If
        ' The function returns this value, and sorting happens only when it is above 0.
        ReconcileOptionSelect = ApplyFilter_VisibleRws(End_row, start_row, 1, msfg_fbt, MsfgCond, Nothing, MsfgMsg, bMsgFmulaexists)

        If ReconcileOptionSelect > 0 Then

            ' The scan runs bottom up, so the last SORT or REVERSE SORT condition wins and only
            ' one sort is applied.
            For r = MsfgCond.Rows - 1 To 1 Step -1

                If Trim(UCase(MsfgCond.get_TextMatrix(r, 2))) = "SORT" Then
                    GST_Reconcile_SortRows(msfg_fbt, start_row, End_row, MsfgCond.get_TextMatrix(r, 1), 7, msfg_fbt.get_TextMatrix(End_row, 11), msfg_fbt.get_TextMatrix(End_row, 15), False, False, 0, False, Nothing, 0, Nothing, "", False)
                    Exit For
                ElseIf Trim(UCase(MsfgCond.get_TextMatrix(r, 2))) = "REVERSE SORT" Then
                    GST_Reconcile_SortRows(msfg_fbt, start_row, End_row, MsfgCond.get_TextMatrix(r, 1), 7, msfg_fbt.get_TextMatrix(End_row, 11), msfg_fbt.get_TextMatrix(End_row, 15), True, False, 0, False, Nothing, 0, Nothing, "", False)
                    Exit For

                End If
            Next r
        End If

        If ComboList = False Then
            Constantstr = GetRecncileCaptn_OF_GivnStp(UCase(Trim(optReconcile(oIndex).Text)))
        Else
            Constantstr = GetRecncileCaptn_OF_GivnStp(UCase(Trim(cmbreconcile.Text)))
        End If


        ' If no caption is found for the status, the label is hidden instead of showing stale
        ' text.
        If Constantstr <> "" Then
            lblreconcile.Text = Constantstr
            lblreconcile.Visible = True
            lblreconcile.BringToFront()
        Else
            lblreconcile.Text = ""
            lblreconcile.Visible = False
        End If
        renumber_flex_rows(msfg_fbt, start_row, False)
        ExpandAllShrinkedRowsCols(msfg_fbt)

        'ReconcileOption Used in Bulk upload also 
        'If there is any Bulk_upload Running RSglob sets which is used because in every loop I am doing resolves and execute not wer I have RSglob Then also it's not clear because of no reset the RSglob to zero after uses
        'As by default we made it zero so If it's 1 Then it must be used by equalentcombo in setformula called under ReconcileOptionSelect if Any row is not proper
        'so same values come by equalentcombo for all the rows ModFUnction2.useoRsGlob = 0 sets at last of this sub and before exit to Fuction ReconcileDisable ..left
        useoRsGlob = 0
        If oRsGlob.State = ADODB.ObjectStateEnum.adStateOpen Then oRsGlob.Close()

        msfg_fbt.Redraw = rowredraw

        setborder4activecell(msfg_fbt, False)

        ' The message from the last MSG condition row is shown only when the call does not come
        ' from activation.
        If FromActivate = 0 Then
            If bMsgFmulaexists Then
                For r = MsfgMsg.Rows - 1 To 1 Step -1
                    If Trim(UCase(MsfgMsg.get_TextMatrix(r, 2))) = "MSG" Then
                        MsgWelrezo(MsfgMsg.get_TextMatrix(r, 3), "", "", "")
                        Exit For
                    End If
                Next r
            End If
        End If
        Exit Function

' This restores the shared flag, the row selection and the redraw state that were changed above,
' so a failure does not leave the grid frozen.
ReconcileOptionSelect_Err:

        useoRsGlob = 0
        RowSel = SelectRow
        msfg_fbt.Redraw = rowredraw
        msglog(Err.Description & Space(10) & "ReconcileOptionSelect", False, True)

    End Function
    Private Sub cmbreconcile_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbreconcile.SelectedIndexChanged

        On Error GoTo cmbreconcile_Click_Error
        ' A disabled combo means ReconcileOptionSelect is changing the index itself, so this
        ' handler skips the work to avoid re-entry.
        If cmbreconcile.Enabled = False Then Exit Sub
        ' Move ClearClosingBalanceFields(Start_row) if Start row =-1 then This Function not executes so 
        ' This functions first time executes From ReconcileOptionSelect then startRow Value Updated and then onward this function runs
        ReconcileOptionSelect(0, True, "", -1, -1, True, 0)

        Exit Sub

cmbreconcile_Click_Error:

        msglog(Err.Description & Space(10) & "cmbreconcile_Click", False, True)

    End Sub


    Private Sub Pic_Name_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Pic_Name.Click
        Dim bExecute As Boolean
        Dim bCustomer As Boolean
        Dim bResult As Boolean
        On Error GoTo Args_Error

        ' The settings in header column 27 are checked for the supplier list first. If both
        ' settings are YES, the supplier list is used and bCustomer stays False.
        If UCase(Trim(getSpaceColSpecialStringValues(Trim(msfg_fbt.get_TextMatrix(0, 27)), "GETFRMSUPLST", 0))) = "YES" Then
            bExecute = True
        ElseIf UCase(Trim(getSpaceColSpecialStringValues(Trim(msfg_fbt.get_TextMatrix(0, 27)), "GETCUSTMRLST", 0))) = "YES" Then
            bCustomer = True
            bExecute = True
        End If
        If bExecute Then
            ExecuteFormulaProceForNameBlank(msfg_fbt, True, bCustomer, 0, False, bResult, True, False)
        End If
        Exit Sub

Args_Error:

        msglog(Err.Description & Space(10) & "Pic_Name_Click", False, True)

    End Sub

    Private Sub Pic_QM_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Pic_QM.Click


        On Error GoTo Pic_QM_Click_Error

        frmmain.mnuWelrezoService_clickEvent(True, "", "", True, Me, False, "", False, "")

        Exit Sub

Pic_QM_Click_Error:

        msglog(Err.Description & Space(10) & "Pic_QM_Click", False, True)

    End Sub


    Private Sub picCmb_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles picCmb.Click


        On Error GoTo picCmb_Click_Error

        ' Only CMP-08 under GSTANNUAL opens the sub-window. Every other form shows the monthly
        ' forms menu below Frame1.
        If FormIn_FormsTextbox("CMP-08", False, "") And special_sw_name = "GSTANNUAL" Then
            OpenGST_SubWindow("GST_SUPPLIER_TAXABLE", 0, False)
        Else
            ShowPopupMenu(CInt(Frame1.Left + VB6.TwipsToPixelsX(25)), Frame1.Top + Frame1.Height + 24, frmmain, frmmain.mnusubGstForms.Item(menu_index(frmmain.mnusubGstForms, "GSTFORMMONTH")), False)
            frmmain.mnusubGstForms.Item(menu_index(frmmain.mnusubGstForms, "GSTFORMMONTH")).Visible = True
        End If

        Exit Sub

picCmb_Click_Error:

        msglog(Err.Description & Space(10) & "picCmb_Click", False, True)

    End Sub


    Private Sub piccomnHelp_Reconcile_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles piccomnHelp_Reconcile.Click

        On Error GoTo piccomnHelp_Reconcile_Click_Error
        Dim help_index_str As String
        If Show_NewFAQ() Then
            help_index_str = Trim(GetGlobalConstantValue("ReconcileCommonHelp_New", ""))
        Else
            help_index_str = Trim(GetGlobalConstantValue("ReconcileCommonHelp", ""))
        End If
        ' A value starting with "[" is a formula and is evaluated against msfg1. Any other value
        ' is passed to WinHelp unchanged.
        If Mid(help_index_str, 1, 1) = "[" Then
            CheckAndShell(curdir1 & "\ST Help\WinHelp.exe", get_result_from_formula(msfg1, help_index_str), False, AppWinStyle.NormalFocus, -1, "")
        Else
            CheckAndShell(curdir1 & "\ST Help\WinHelp.exe", help_index_str, False, AppWinStyle.NormalFocus, -1, "")
        End If

        Exit Sub

piccomnHelp_Reconcile_Click_Error:

        msglog(Err.Description & Space(10) & "piccomnHelp_Reconcile_Click", False, True)

    End Sub
    Private Sub picdelete_KeyPress(ByRef KeyAscii As Integer)

        On Error GoTo picdelete_KeyPress_Error

        ' Enter, key code 13, acts as a click.
        If KeyAscii = System.Windows.Forms.Keys.Return Then
            picdelete_Click(picdelete, New System.EventArgs())
        End If

        Exit Sub

picdelete_KeyPress_Error:

        msglog(Err.Description & Space(10) & "picdelete_KeyPress", False, True)

    End Sub
    Private Sub picEreturn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles picEreturn.Click
        On Error GoTo picEreturn_Click_Error


        Dim searchstr As String
        Dim selectedrow As Integer
        ' The row is read before picok_Click runs, so filing uses the row that was selected when
        ' the icon was clicked.
        selectedrow = filemodule.rowselsub
        searchstr = getSpaceColSpecialStringValues(msfg_fbt.get_TextMatrix(0, 27), "SHOWERETURN", 0)

        searchstr = Replace(searchstr, "FORM", "", 1, -1, CompareMethod.Text) 'for example(3B)
        If searchstr <> "" Then
            called_from_code = 1
            picok_Click(picok, New System.EventArgs())
            ' Each block check leaves the handler before filing starts.
            If BlockFeatures("GSTRERETURN", searchstr, True) Then Exit Sub

            If IsEreturn_blocked(searchstr) Then Exit Sub

            If checkForBlockMonthYearvalidity(UCase(Trim(Replace(searchstr, "form", "", 1, -1, CompareMethod.Text))), True, False) Then Exit Sub
            Ereturn_Basd_On_Setting(searchstr, selectedrow, -1)
        End If

        Exit Sub
picEreturn_Click_Error:

        msglog(Err.Description & Space(10) & "picEreturn_Click", False, True)


    End Sub
	Public Sub Picexit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Picexit.Click
        On Error GoTo picexit_Click_Error
        ' AfterClosingProcess runs only when backtomainwindow returns True.
        If backtomainwindow(False) Then AfterClosingProcess()
        Exit Sub
picexit_Click_Error:
        msglog(Err.Description & Space(10) & "Picexit_Click", False, True)
    End Sub

    Private Sub PicJson_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PicJson.Click
        Dim blnSettingChanged As Boolean
        On Error GoTo PicJson_Click_Error

        ' LOCKTIME in column 35 stops the import. AFTRDUEDT_LOCK_AVOID only shows a message and
        ' lets the import continue.
        If InStr(1, msfg1.get_TextMatrix(rowselsub, 35), "LOCKTIME", CompareMethod.Text) > 0 Then
            MsgWelrezo("1668", "Action", "", "")
            Exit Sub
        ElseIf InStr(1, msfg1.get_TextMatrix(rowselsub, 35), "AFTRDUEDT_LOCK_AVOID", CompareMethod.Text) > 0 Then
            MsgWelrezo(1772, "", "", "")
        Else
            'no action
        End If

        CheckMethodtypefromweb(blnSettingChanged, "PICJSON", "GSTR3B", "GSP")
        ' If the method settings changed, the import is not started in this click.
        If blnSettingChanged Then Exit Sub

        JSONREQ_ImportVAldtn(rowselsub, "", 1, 0, "", "", "", "", "", False, "", 0, False, False, "", "", False, "", False, False, "")

        Exit Sub

PicJson_Click_Error:
        msglog(Err.Description & Space(10) & "PicJson_Click", False, True)
    End Sub
    Private Sub picNext_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles picNext.Click

        On Error GoTo picNext_Click_Error
        NavigateTo_Subtbl(True)
        Exit Sub
picNext_Click_Error:
        msglog(Err.Description & Space(10) & "picNext_Click", False, True)
    End Sub

    Private Sub picPrev_KeyPress(ByRef KeyAscii As Integer)

        On Error GoTo picPrev_KeyPress_Error

        ' Enter moves to the previous sub-table. picNext passes True to move forward.
        If KeyAscii = System.Windows.Forms.Keys.Return Then
            NavigateTo_Subtbl(False)
        End If

        Exit Sub

picPrev_KeyPress_Error:

        msglog(Err.Description & Space(10) & "picPrev_KeyPress", False, True)

    End Sub

    Private Sub picNext_KeyPress(ByRef KeyAscii As Integer)

        On Error GoTo picNext_KeyPress_Error

        If KeyAscii = System.Windows.Forms.Keys.Return Then


            NavigateTo_Subtbl(True)

        End If

        Exit Sub

picNext_KeyPress_Error:

        msglog(Err.Description & Space(10) & "picNext_KeyPress", False, True)

    End Sub
    Public Sub picok_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles picok.Click
        On Error GoTo picok_Click_Error

        'Add the System or Proper message through the FlexFormula ..Else through the Public Variable

        If importall > 0 OrElse ExportDataToTDS > 0 OrElse Mult_cell_Auto_proc > 0 Then
            If called_from_code = 0 Then Exit Sub
        End If
        ' If This Is called from_code then this should not treats as User Clicks on the ok tab
        called_from_code = 0
        If GST_Software = 1 Then
            If Fraerr.Visible = True Then
                If inchildwindow = True Then
                    SetBackFocus(msfg_fbt)
                Else
                    SetBackFocus(msfg1)
                End If
                Fraerr.Visible = False
            End If
            frmerrmax.Visible = False
            ' The selection colour is written only when it differs from &HFFE1E1.
            If System.Drawing.ColorTranslator.ToOle(msfg1.BackColorSel) <> &HFFE1E1 Then msfg1.BackColorSel = System.Drawing.ColorTranslator.FromOle(&HFFE1E1)

        End If
        backtomainwindow(False)
        Exit Sub
picok_Click_Error:
        msglog(Err.Description & Space(10) & "picok_Click", False, True)

    End Sub
    Private Sub picok_KeyPress(ByRef KeyAscii As Integer)

        On Error GoTo picok_KeyPress_Error

        If KeyAscii = System.Windows.Forms.Keys.Return Then
            picok_Click(picok, New System.EventArgs())

        End If

        Exit Sub

picok_KeyPress_Error:

        msglog(Err.Description & Space(10) & "picok_KeyPress", False, True)

    End Sub
End Class
