' Refreshes the data-entry form each time it is brought up, then carries out whatever work
' module-level flags have left pending. New_Form_Activate evaluates row 1 of every grid in
' MSFGform1, builds lblkey labels from grid messages, sizes the vertical scrollbar and restores a
' saved scroll position. It then branches on fromExportBtn, b3CDOpenForVersionConv,
' ShowEnterDetailsMsg and the revised, updated and rectified return flags to delete or import
' trial balance data, show messages or generate a return. Most paths call
' SubToMainErrorFormulaProcess, which re-evaluates at most one marked row per grid while keeping
' rowsel unchanged. Every exit after swLoading is set, including the error handler, clears it
' again for assessment years from 2015.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.Data.SqlClient

Partial Friend Class frmforms
	Inherits System.Windows.Forms.Form

    Public WithEvents Shape1 As Microsoft.VisualBasic.PowerPacks.RectangleShape
    Public WithEvents lblgtooltip As System.Windows.Forms.Label

    ''' <summary>
    ''' Reads the window style (GWL_STYLE, -16) and tests the WS_HSCROLL bit &amp;H100000; a nonzero
    ''' result converts to True. On an error the handler logs and falls out of the function, so the
    ''' result is the default False.
    ''' </summary>
    Private Function HasHorizontalScrollbar(ByRef ctrl As Control) As Boolean
        On Error GoTo errHandler
        Return (GetWindowLong((ctrl).Handle.ToInt32, -16) And &H100000)
errHandler:
        msglog(Err.Description & Space(10) & "HasHorizontalScrollbar", False, True)
    End Function
    'm<function name="New_Form_Activate">
    'm<summary>
    'm  Do not rely on Form Load routine. that is called only
    'm  once when the form variable is set, after that this
    'm  routine is executed every time the windows is called.
    'm  This is form activate
    'm</summary>
    Sub New_Form_Activate(Optional ByRef advrecreate As Boolean = False, Optional ByRef AssNamPAN As String = "")
        On Error GoTo errHandler
        Dim msgline As String = ""
        Dim i As Integer, t_srr As String, fun_name As String
        Dim toten As Byte
        Dim msgKey As String
        Dim msg_val As Boolean
        ''for loading msg when student give ctrl I in main form
        If IsConvertorImport() Then Exit Sub
        If ay_First_part >= 2015 Then swLoading = 1
        CurActiveForm = "FRMFORMS"
        HscrollGridsList = ""
        ' Grid indexes whose horizontal scrollbar is showing are kept as a comma-terminated list,
        ' e.g. grids 0 and 2 give "0,2,".
        For i = 0 To MSFGform1.Count - 1
            If HasHorizontalScrollbar(MSFGform1(i)) = True Then
                HscrollGridsList = HscrollGridsList & i & ","
            End If
            rowsel = 1
            ' show_msg_sw_open is raised only around this processformula call, and only when not
            ' coming from an export button; it is cleared right after the call.
            If fromExportBtn = 0 Then
                show_msg_sw_open = 1
            End If

            processformula(MSFGform1(i), rowsel, False, False, False, False, False, False, "", 0)
            show_msg_sw_open = 0
            ' A "¦" in row 1, column 10 marks a grid that carries a key message in column 24. Text
            ' containing "[" is resolved as a formula against that grid first, and an empty or "-"
            ' result produces no label.
            If InStr(MSFGform1(i).TextMatrix(1, 10), "¦") > 0 Then
                msgline = MSFGform1(i).TextMatrix(1, 24)
                If InStr(1, msgline, "[") > 0 Then msgline = get_result_from_formula(MSFGform1(i), msgline)
                If msgline <> "" And msgline <> "-" Then
                    ' lblkey(0) already exists, so only later labels are loaded. toten is a Byte,
                    ' so a 257th label would overflow and go to the error handler. The & is
                    ' doubled so the label shows it rather than treating it as a mnemonic, and Tag
                    ' keeps the index of the grid the label belongs to.
                    If toten Then lblkey.Load((toten))
                    lblkey(toten).Visible = True
                    lblkey(toten).Text = Replace(msgline, "&", "&&")
                    lblkey(toten).Tag = i
                    toten = toten + 1
                End If
            End If

        Next
        If importall = 0 Then
            lblkey_setres()
        End If
        set_grid_height_and_top()
        LoadFoldUnfoldPics(False)

        ' A scrollbar's highest reachable Value is Maximum - LargeChange + 1, so this makes
        ' scroll_max_val() reachable. For example, with 500 and LargeChange 50, Maximum is 549 and
        ' the top value is 500.
        VScroll1.Maximum = scroll_max_val() + VScroll1.LargeChange - 1

        VScroll1.Value = 0

        If Not UnlockWithMsg(Me, 0, True, False) Then lockform(Me, islocked)
        'for warnings toolbar enable disable condn on open
        set_initial_values_in_grid(0)

        load_val = 1
        nextinputbox(MSFGform1(0), Me.txtinput, 0, 0, False, False, False)
        ''R120_2010
        If Not ForRevisedReturn = 1 And Not ForRectifiedReturn = 1 And Not ForRectifiedReturn = 2 And Not ForupdatedReturn = 1 Then
            ' The saved position for this form is read from the "#name$value|" list, and that
            ' entry is removed so the position is restored only once. A value past the reachable
            ' top is ignored, and one equal to it is stepped down by one, e.g. a saved 500 with
            ' top 500 becomes 499.
            t_srr = getArgColVal(frmforms_form_name, DataEntry_ScrollPos)
            DataEntry_ScrollPos = Replace(DataEntry_ScrollPos, "#" + frmforms_form_name + "$" + t_srr + "|", "")
            If (VScroll1.Maximum - VScroll1.LargeChange + 1) >= Val(t_srr) Then
                If Val(t_srr) = VScroll1.Maximum - VScroll1.LargeChange + 1 Then
                    t_srr = Val(t_srr) - 1
                End If
                VScroll1.Value = Val(t_srr)
            End If
        End If
        'help text
        lblxmlhelp.Top = VB6.TwipsToPixelsY(85)
        ' Places the help label 85 twips from the top and 25 twips left of Toolbar1. ShXml is then
        ' sized to frame it, with 25 twips on the left, 10 above and extra width and height, and
        ' the label is brought in front of the shape.
        lblxmlhelp.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Toolbar1.Left) - VB6.PixelsToTwipsX(lblxmlhelp.Width) - 25)
        lblxmlhelp.Font = VB6.FontChangeSize(lblxmlhelp.Font, 8)
        ShXml.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(lblxmlhelp.Left) - 25)
        ShXml.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(lblxmlhelp.Top) - 10)
        ShXml.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(lblxmlhelp.Width) + 55)
        ShXml.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(lblxmlhelp.Height) + 50)
        lblxmlhelp.BringToFront()
        ' The error window is reopened from frmmain.msfgxml when xml_err_view is 1, or from
        ' frmmain.msfgWarning when it is 16. Neither happens while b3CDOpenForVersionConv is 1.
        If b3CDOpenForVersionConv <> 1 Then
            If xml_err_view = 1 Then
                formActivate_forErrorWindow(frmmain.msfgxml)
            ElseIf xml_err_view = 16 Then
                formActivate_forErrorWindow(frmmain.msfgWarning)
            End If
        End If

        'changes for OSD Student Edition
        If ShowEnterDetailsMsg <> 0 And ShowEnterDetailsMsg < 5 Then
            If ShowEnterDetailsMsg = 1 Or ShowEnterDetailsMsg = 3 Then
                msgline = Replace(frmforms_form_name, "FORM", "ITR ", , , CompareMethod.Text)
            ElseIf ShowEnterDetailsMsg = 2 Or ShowEnterDetailsMsg = 4 Then
                msgline = Replace(frmforms_form_name, "Form", "", , , CompareMethod.Text)
            End If
            If ShowEnterDetailsMsg = 1 Or ShowEnterDetailsMsg = 2 Then
                MsgWelrezo("306", "sTemp", msgline, "")
            ElseIf ShowEnterDetailsMsg = 3 Or ShowEnterDetailsMsg = 4 Then
                If InStr(1, frmmain.msfg1.TextMatrix(5, 24), "CY_COnvertorImportt") > 0 Then
                    MsgWelrezo("1435", "", "", "")
                ElseIf InStr(1, frmmain.msfg1.TextMatrix(5, 24), "PY_COnvertorImportt") > 0 Then
                    MsgWelrezo("1436", "", "", "")
                Else
                    MsgWelrezo("307", "", "", "")
                End If
            End If
            ShowEnterDetailsMsg = 0
        End If
        ' On the 3CD form its own 3CD button is disabled, and PAPER and ERET are hidden and
        ' disabled when the ITRwithout3CD setting is YES. On other forms the ITR button is
        ' disabled instead.
        If UCase(frmforms_form_name) = "FORM3CD" Then

            Toolbar2.Items.Item(toolbar_index(Toolbar2, "3CD")).ToolTipText = "Tax Audit Report"
            Toolbar2.Items.Item(toolbar_index(Toolbar2, "3CD")).Enabled = False
            If UCase(Trim(GetCurSetting(frmmain.MsfgInter.Item(0), "ITRwithout3CD", 0, False, "", False))) = "YES" Then

                Toolbar1.Items.Item(toolbar_index(Toolbar1, "PAPER")).Visible = False
                Toolbar1.Items.Item(toolbar_index(Toolbar1, "ERET")).Visible = False
                Toolbar1.Items.Item(toolbar_index(Toolbar1, "PAPER")).Enabled = False
                Toolbar1.Items.Item(toolbar_index(Toolbar1, "ERET")).Enabled = False
            End If
        Else
            Toolbar2.Items.Item(toolbar_index(Toolbar2, "ITR")).Enabled = False
        End If
        ' This form's CREATEBILLS menu follows frmmain's disabled state, and it is hidden whenever
        ' BigFirmLic is positive.
        If frmmain.mnumiscsub.Item(menu_index(frmmain.mnumiscsub, "CREATEBILLS")).Enabled = False Then mnumiscsub.Item(menu_index(mnumiscsub, "CREATEBILLS")).Enabled = False
        If BigFirmLic > 0 Then mnumiscsub.Item(menu_index(mnumiscsub, "CREATEBILLS")).Visible = False
        ' fromExportBtn values 2 and 3 clear the BalanceSheet and ProfitAndLossAccount values and
        ' return early, with 2 also showing frmTB. Any other positive value imports from the trial
        ' balance. Each path resets fromExportBtn to 0.
        If fromExportBtn > 0 Then
            AddToLast100EventsGrid("NFAct~" & fromExportBtn)
            If fromExportBtn = 2 Or fromExportBtn = 3 Then

                pb_event(1, "Please wait. Delete process is going on...", 40)
                deleteOldValues("BalanceSheet,ProfitAndLossAccount", pb1, 0, True, False)
                pb_event(0, "", 0)
                Toolbar3_ButtonClick(Toolbar3.Items.Item(0), New System.EventArgs()) 'to disable the toolbar3 buttons

                If fromExportBtn = 2 Then
                    ref_table_name = get_ref_table_name("")
                    frmTB.Visible = True
                End If
                fromExportBtn = 0
                If ay_First_part >= 2015 Then swLoading = 0
                Call SubToMainErrorFormulaProcess()
                Exit Sub
            End If
            pb_event(1, "Please wait. Importing data from Trial Balance...", 0)
            If FillTrialBalToEnterDetails() Then
                check_specialIndex_ValueExist_frmTB()
                pb_event(0, "", 0)
                ' str_forms is searched as ",n," after a leading comma is added, so each entry
                ' must be followed by a comma to match, e.g. "3,5," matches 5. Message 1071 is
                ' chosen for forms 5 or 6, for form 3 from assessment year 2017 and for form 4
                ' before it; otherwise message 308 is shown.
                If InStr(1, "," & str_forms, ",5,") > 0 Or InStr(1, "," & str_forms, ",6,") > 0 Then ''Date : 03082012
                    MsgWelrezo("1071", "", "", "") ''Date : 18062012
                ElseIf ay_First_part >= 2017 And InStr(1, "," & str_forms, ",3,") > 0 Then ''Date : 13122017
                    MsgWelrezo("1071", "", "", "")
                ElseIf ay_First_part < 2017 And InStr(1, "," & str_forms, ",4,") > 0 Then ''Date : 13122017
                    MsgWelrezo("1071", "", "", "")
                Else
                    MsgWelrezo("308", "", "", "")
                End If

                ' frmTB is moved off screen, and avoidTBresize and AvoidfrmActivated are raised
                ' around the Select call, which runs only when its handle is not yet created. Both
                ' flags are cleared again before Close.
                If IsFormLoaded("frmTB", "") Then
                    frmTB.Top = 10000 ''wordc
                    frmTBMap.Top = 10000
                    frmTB.avoidTBresize = True
                    AvoidfrmActivated = 1
                    If frmTB.IsHandleCreated = False Then
                        frmTB.Select()
                    End If
                    AvoidfrmActivated = 0
                    frmTB.avoidTBresize = False
                    frmTB.Close()
                End If
                ref_table_name = get_ref_table_name("")

                SetFocusToBS() ''Date : 30052012
            Else
                ' A failed import leaves frmTB visible and exits without clearing the undo grid.
                Toolbar3_ButtonClick(Toolbar3.Items.Item(0), New System.EventArgs()) 'to disable the toolbar3 buttons
                frmTB.Visible = True
                fromExportBtn = 0
                If ay_First_part >= 2015 Then swLoading = 0
                Call SubToMainErrorFormulaProcess()
                Exit Sub
            End If
            ClearUndoGrid(Me, False, Nothing)
            fromExportBtn = 0
        End If
        ' While the 3CD form is opened for version conversion, activation stops here after
        ' disabling Toolbar3. Moving the flag to 2 means later activations are no longer treated
        ' this way.
        If b3CDOpenForVersionConv = 1 Then
            Toolbar3_ButtonClick(Toolbar3.Items.Item(0), New System.EventArgs()) 'to disable the toolbar3 buttons
            b3CDOpenForVersionConv = 2
            If ay_First_part >= 2015 Then swLoading = 0
            Exit Sub
        End If
        'R120_2010
        If ForRevisedReturn = 1 Then
            SelectReturnType()
            ForRevisedReturn = 0
        ElseIf ForupdatedReturn = 1 Then
            SelectupdatedReturnType()
            ForupdatedReturn = 0
        ElseIf ForRectifiedReturn > 0 And ay_First_part >= 2015 Then 'for ay 2015
            SetFocus_OriginalDOF_ForRectified(True)
        End If
        Call PincodeErrorcorrection_VC()
        Call SubToMainErrorFormulaProcess()
        ''for frmforms hide change paper icon makes visible
        ''b3CDOpenForVersionConv =2 when GO TO 3CD for viewing
        If UCase(frmforms_form_name) <> "FORM3CD" Then
            ' Removes this form's "#ITR$YES|" or "#3CD$YES|" marker from frmmain.msfg1 row 3,
            ' column 31, compared case-insensitively.
            frmmain.msfg1.TextMatrix(3, 31) = Replace(frmmain.msfg1.TextMatrix(3, 31), "#ITR$YES|", "", , , CompareMethod.Text)
        Else
            frmmain.msfg1.TextMatrix(3, 31) = Replace(frmmain.msfg1.TextMatrix(3, 31), "#3CD$YES|", "", , , CompareMethod.Text)
        End If
        If UCase(frmforms_form_name) <> "FORM3CD" Then
            ChangePaperReturnIcon(Toolbar1, "paper.ico", "PaperComp.ico", "PAPER", False)
        End If
        '' creating new form for after clicking yes option in message.
        If ShowEnterDetailsMsg > 4 And ShowEnterDetailsMsg < 9 Then
            ' Codes 5 and 7 generate the return with close mode 1, and codes 6 and 8 use close
            ' mode 2 with the recreate arguments. For code 6 with advrecreate this form is closed
            ' here, and msg_val lets the error handler clear form_closed_in_code if closing fails.
            If ShowEnterDetailsMsg = 7 Or ShowEnterDetailsMsg = 5 Then
                ''close form with msg (filter)
                frmformsCloseFor = 1
                'Generation Process
                return_gen(False, "", 0, 1)

                ShowEnterDetailsMsg = 0
                If ay_First_part >= 2015 Then swLoading = 0
                Exit Sub
            ElseIf ShowEnterDetailsMsg = 8 Or ShowEnterDetailsMsg = 6 Then ''added for recreate

                frmformsCloseFor = 2
                return_gen(advrecreate, AssNamPAN, 0, 1)
                ''grid remove from memory
                If ShowEnterDetailsMsg = 6 And advrecreate = True Then
                    msg_val = True
                    form_closed_in_code = True 'other wise cause issue in mutl file import
                    AvoidfrmActivated = 1
                    If Me.IsHandleCreated = False Then
                        Me.Select()
                    End If
                    AvoidfrmActivated = 0
                    Me.Close()
                    msg_val = False
                End If
                ShowEnterDetailsMsg = 0
                If ay_First_part >= 2015 Then swLoading = 0
                Exit Sub

            End If

        End If

        ShowEnterDetailsMsg = 0

        If ay_First_part >= 2015 Then swLoading = 0
        Exit Sub

errHandler:
        show_msg_sw_open = 0
        If ay_First_part >= 2015 Then swLoading = 0
        ShowEnterDetailsMsg = 0
        If b3CDOpenForVersionConv = 1 Then
            b3CDOpenForVersionConv = 2
        End If
        ' The error handler resets the same flags as the normal exits and moves
        ' b3CDOpenForVersionConv from 1 to 2. An "Object already loaded" error shows message 1259
        ' and ends the program through endProg.
        fun_name = Err.Description
        msglog(Err.Description & Space(10) & "frmforms_New_Form_Activate", False, True)
        If InStr(1, fun_name, "Object already loaded", CompareMethod.Text) > 0 Then
            msgKey = "1259" ''Date : 17052012
            MsgWelrezo(msgKey, "", "", "")
            endProg("frmforms_New_Form_Activate File: " & curfile, False, False)
        End If
        If msg_val = True Then form_closed_in_code = False
        Exit Sub
    End Sub
    'm</function>
    Private Sub SubToMainErrorFormulaProcess()
        ' oldRow starts at -1 so that the error handler restores rowsel only once it has been
        ' saved.
        Dim i, j As Integer, oldRow As Integer = -1
        On Error GoTo errHandler
        ' Does nothing in a child window, before assessment year 2023, when GST_Software is
        ' nonzero, or on FORM3CD.
        If inchildwindow = True Then Exit Sub
        Dim MakePrcss As Integer
        If ay_First_part >= 2023 AndAlso GST_Software = 0 Then MakePrcss = 1

        If MakePrcss Then ''added in Jan-2023 - On closing each, forms console shud not throw BS errors during edit - needed only for 042 plan3
            If UCase(Trim(frmforms_form_name)) = "FORM3CD" Then Exit Sub ''In AUDIT Console, this processing not needed.
            oldRow = rowsel
            ' In each grid, the first row whose column 27 contains "$%SWDIFF$%" is re-evaluated
            ' with True in the first two processformula flags. The scan of that grid stops there,
            ' or at the first row whose column 0 contains "+", so at most one row per grid is
            ' processed. rowsel points at that row during the call and is restored afterwards.
            For i = 0 To MSFGform1.Count - 1
                For j = 0 To MSFGform1(i).Rows - 1
                    If InStr(MSFGform1(i).TextMatrix(j, 27), "$%SWDIFF$%", CompareMethod.Text) > 0 Then
                        rowsel = j
                        processformula(MSFGform1(i), j, True, True, False, False, False, False, "", 0)
                        Exit For
                    End If
                    If InStr(MSFGform1(i).TextMatrix(j, 0), "+") > 0 Then
                        Exit For
                    End If
                Next
            Next
            rowsel = oldRow
        End If
        Exit Sub
errHandler:
        If oldRow <> -1 Then
            rowsel = oldRow
        End If
        msglog(Err.Description & Space(10) & "SubToMainErrorFormulaProcess", False, True)
    End Sub
End Class
