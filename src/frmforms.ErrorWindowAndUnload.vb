' Handles the closing checks of the forms window and the buttons of its error panel.
' form_queryunload_event commits any open edit, reruns formulas and copies the form back to the
' grid. For forms other than FORM3CD it then works out the return type and filing date into
' frmmain.msfg1, setting Cancel and focusing the cell to fix when the date check fails.
' Cmdbck2XML_Click and CmderrValid_Click close the window through shared flags (movehere,
' form_closed_in_code, AvoidfrmActivated) and continue only if movehere is still 5 afterwards; the
' 10 left by a cancelled check stops them. The remaining handlers place, hide, minimise and
' restore the error panel.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class frmforms
	Inherits System.Windows.Forms.Form

    'variable is made global since unload event is called when close() is called on this object

Private Sub form_queryunload_event(ByRef Cancel As Boolean, ByRef UnloadMode As Integer, Optional ByRef for_saving As Byte = 0)

    ' Cancel is set True to stop the unload when a filing date fails its check. A nonzero
    ' for_saving keeps the current grid and edit state instead of resetting it at the end.
    Dim inc_row As Integer
    Dim inc_col As Integer

    Dim msfg As AxwingridCAERPV1.Axwingrid
    Dim record_row As Integer

    Dim xmlmatrix As String

    On Error GoTo form_queryunload_event_err

    lstsalaryitems.Visible = False
    ' Commit the visible edit box through its Leave handler first. dontgolostfocus is held True
    ' only while it is hidden, so lost-focus handling that checks this flag ignores the hide.
    If txtinput.Visible Then
        txtinput_Leave(txtinput, New System.EventArgs())
        dontgolostfocus = True
        txtinput.Visible = False
        dontgolostfocus = False
    End If


    ' Formulas for the selected row of the current grid are rerun before form1_to_grid copies the
    ' form back. The related formulas run afterwards, so the return-type formulas below read final
    ' values.
    msfg = MSFGform1.Item(gridid)
    record_row = rowsel

    processformula(msfg, record_row, False, False, False, False, False, False, "", 0)

    form1_to_grid()
    Dim itemstr As String = ""
    doRelatedProcessformula(itemstr)

    Dim xmlrevised As String
    Dim formulacheck As Integer

    xmlmatrix = ""
    xmlrevised = ""
    Dim messagestr As String
    ' FORM3CD skips all return-type and date checks; only the state reset at the end runs.
    If UCase(frmforms_form_name) = "FORM3CD" Then

    Else
        ' SetReqdFormula fills xmlmatrix with the return-type formula and xmlrevised with the
        ' formula whose result is date-checked when the type is Revised. An empty xmlmatrix skips
        ' this whole block.
        SetReqdFormula(formulacheck, xmlmatrix, xmlrevised)
        If xmlmatrix <> "" Then
            Dim existitr As String
            ' The temporary grid and its Tag are cleared before each formula evaluation.
            ModFilter.cleargrid(MDIItax.MSFG_TMP_Forms)
            CType(MDIItax.MSFG_TMP_Forms, Control).Tag = "" 'For Duplicate Records
            existitr = get_result_from_formula(frmmain.msfg1, xmlmatrix)
            ' When the formula is exactly this built-in text, its result is a location, not a
            ' value: a comma list "rowkey,column,gridindex". The key is looked up with
            ' searchforindex in grid MSFGform1(gridindex) and that cell is read. For example
            ' "K,2,1" reads column 2 of the row keyed K in grid 1.
            If xmlmatrix = "[IF([FORM1GETVALF(@1.04.01.00.00.00IN2)]=139(8A) - Updated return)?[CONCATSTR(««1.04.01.00.00.00,2,1»»)]:[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2018)?[CONCATSTR(««1.04.04.00.00.00,2,1»»)]:[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2016)?[IF([IF([GETSTR(ITRDET,CURITR)]=5)?1:[IF([GETSTR(ITRDET,CURITR)]=7)?1:]]>0)?[CONCATSTR(««1.05.01.00.00.00,2,2»»)]:[CONCATSTR(««1.05.01.00.00.00,2,1»»)]]:[IF([GETSTR(ITRDET,CURITR)]=5)?[CONCATSTR(««1.05.01.00.00.00,2,2»»)]:[CONCATSTR(««1.05.01.00.00.00,2,1»»)]]]]]" Then

                Dim r() As String
                Dim passrow As Integer
                r = Split(existitr, ",")
                If existitr = "" Then
                    passrow = -1
                Else
                    passrow = UBound(r)
                End If

                formulacheck = Val(r(2))
                inc_row = searchforindex(MSFGform1.Item(formulacheck), r(0), 0, 0, False, 0, "")
                inc_col = Val(CType(r(1), Short))
                existitr = MSFGform1.Item(formulacheck).get_TextMatrix(inc_row, inc_col)
            End If
            ' This exact text, in any case and with spaces trimmed, is stored as "Updated Return".
            ' Old_Is_Original is set only if the header already held "Revised".
            If UCase(Trim(existitr)) = "139(8A) - UPDATED RETURN" Then
                existitr = "Updated Return"
                If frmmain.msfg1.get_TextMatrix(2, 3) = "Revised" Then
                    Old_Is_Original = True
                End If
            End If
            ' Row 2, column 3 of frmmain.msfg1 holds the return type used by the checks below.
            frmmain.msfg1.set_TextMatrix(2, 3, existitr)
            If existitr = "Revised" Then
                existitr = get_result_from_formula(frmmain.msfg1, xmlrevised)
                If xmlrevised = "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2018)?[CONCATSTR(««1.04.08.00.00.00,2,1»»)]:[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2016)?[IF([IF([GETSTR(ITRDET,CURITR)]=5)?1:[IF([GETSTR(ITRDET,CURITR)]=7)?1:]]>0)?[CONCATSTR(««1.05.03.00.00.00,2,2»»)]:[CONCATSTR(««1.05.03.00.00.00,2,1»»)]]:[IF([GETSTR(ITRDET,CURITR)]=5)?[CONCATSTR(««1.05.03.00.00.00,2,2»»)]:[CONCATSTR(««1.05.03.00.00.00,2,1»»)]]]]" Then
                    Dim r() As String
                    Dim passrow As Integer
                    r = Split(existitr, ",")
                    If existitr = "" Then
                        passrow = -1
                    Else
                        passrow = UBound(r)
                    End If


                    formulacheck = Val(r(2))
                    inc_row = searchforindex(MSFGform1.Item(formulacheck), r(0), 0, 0, False, 0, "")
                    inc_col = Val(CType(r(1), Short))
                    existitr = MSFGform1.Item(formulacheck).get_TextMatrix(inc_row, inc_col)
                End If
                Dim valok As Boolean
                valok = True
                ' txtrfildate_check with mode 0 validates the resolved date of a Revised return.
                If txtrfildate_check(existitr, valok, 0) = False Then
                    Dim rowstring As String
                    ' For any other formula text, the cell is read out of the text itself. The row
                    ' key is what lies between the first "@" and the first "IN", and the column is
                    ' what lies between "IN" and the next ")". For example, "[GETVALF(@A1IN4)]"
                    ' gives key "A1" and column 4. formulacheck keeps its earlier value as the
                    ' grid index.
                    If xmlrevised <> "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2018)?[CONCATSTR(««1.04.08.00.00.00,2,1»»)]:[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2016)?[IF([IF([GETSTR(ITRDET,CURITR)]=5)?1:[IF([GETSTR(ITRDET,CURITR)]=7)?1:]]>0)?[CONCATSTR(««1.05.03.00.00.00,2,2»»)]:[CONCATSTR(««1.05.03.00.00.00,2,1»»)]]:[IF([GETSTR(ITRDET,CURITR)]=5)?[CONCATSTR(««1.05.03.00.00.00,2,2»»)]:[CONCATSTR(««1.05.03.00.00.00,2,1»»)]]]]" Then
                        rowstring = Mid(xmlrevised, (InStr(1, xmlrevised, "@") + 1))
                        rowstring = Mid(rowstring, 1, (InStr(1, rowstring, "IN") - 1))
                        inc_row = searchforindex(MSFGform1.Item(formulacheck), rowstring, 0, 0, False, 0, "")
                        rowstring = Mid(xmlrevised, (InStr(1, xmlrevised, "IN") + 2))
                        rowstring = Mid(rowstring, 1, (InStr(1, rowstring, ")") - 1))
                        inc_col = CType(rowstring, Short)
                    End If
                    ' On failure the close is cancelled. A simulated left click on the first tab
                    ' label and a move to the cell put the cursor on the field to correct.
                    ' movehere = 10 stops the calling button handlers from going on.
                    Cancel = True
                    lblkey_MouseDown(lblkey.Item(0), New System.Windows.Forms.MouseEventArgs(System.Windows.Forms.MouseButtons.Left, 0, 0, 0, 0))
                    MSFGform1.Item(formulacheck).Row = inc_row
                    MSFGform1.Item(formulacheck).Col = inc_col
                    MSFGform1.Item(formulacheck).Focus()
                    movehere = 10
                    Exit Sub
                Else
                    ' A valid date is kept in row 2, column 11.
                    frmmain.msfg1.set_TextMatrix(2, 11, existitr)
                End If
            End If
            ' For a Revised or Updated return with Old_Is_Original set, the rectification cells
            ' are cleared. This way the rectification check below is not run.
            If (frmmain.msfg1.get_TextMatrix(2, 3) = "Revised" Or frmmain.msfg1.get_TextMatrix(2, 3) = "Updated Return") And Old_Is_Original = True Then
                frmmain.msfg1.set_TextMatrix(2, 4, "")
                frmmain.msfg1.set_TextMatrix(6, 9, "")
            Else
                If ay_First_part >= 2015 Then

                    ' Mode 1 means row 2, column 4 is "Rectified" and row 6, column 9 is not
                    ' "Defective". Mode 2 means row 6, column 9 is "Defective". Mode 0 skips the
                    ' check. Years before 2015 never reach it.
                    Dim currency_and_Rectification As Byte = 0
                    If frmmain.msfg1.get_TextMatrix(2, 4) = "Rectified" And Trim(frmmain.msfg1.get_TextMatrix(6, 9)) <> "Defective" Then
                        currency_and_Rectification = 1
                    ElseIf frmmain.msfg1.get_TextMatrix(6, 9) = "Defective" Then
                        currency_and_Rectification = 2
                    End If
                    If currency_and_Rectification > 0 Then
                        ModFilter.cleargrid(MDIItax.MSFG_TMP_Forms)
                        CType(MDIItax.MSFG_TMP_Forms, Control).Tag = "" 'For Duplicate Records
                        ' From 2016 the same location-list parsing is used; 2015 reads the date
                        ' through a direct formula.
                        If ay_First_part >= 2016 Then
                            existitr = get_result_from_formula(frmmain.msfg1, "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2018)?[CONCATSTR(««1.04.08.00.00.00,2,1»»)]:[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2016)?[IF([IF([GETSTR(ITRDET,CURITR)]=5)?1:[IF([GETSTR(ITRDET,CURITR)]=7)?1:]]>0)?[CONCATSTR(««1.05.03.00.00.00,2,2»»)]:[CONCATSTR(««1.05.03.00.00.00,2,1»»)]]:[IF([GETSTR(ITRDET,CURITR)]=5)?[CONCATSTR(««1.05.03.00.00.00,2,2»»)]:[CONCATSTR(««1.05.03.00.00.00,2,1»»)]]]]")
                            Dim r() As String
                            Dim passrow As Integer
                            r = Split(existitr, ",")
                            If existitr = "" Then
                                passrow = -1
                            Else
                                passrow = UBound(r)
                            End If


                            formulacheck = Val(r(2))
                            inc_row = searchforindex(MSFGform1.Item(formulacheck), r(0), 0, 0, False, 0, "")
                            inc_col = Val(CType(r(1), Short))
                            existitr = MSFGform1.Item(formulacheck).get_TextMatrix(inc_row, inc_col)
                        Else
                            existitr = get_result_from_formula(frmmain.msfg1, "[FORM1GETVALF(@1.00.91.02.00.00IN4)]")
                        End If
                        Dim valok As Boolean
                        valok = True
                        If txtrfildate_check(existitr, valok, currency_and_Rectification) = False Then
                            ' A failed rectification date cancels the close the same way. Focus is
                            ' placed by SetFocus_OriginalDOF_ForRectified instead of a computed
                            ' cell.
                            Cancel = True
                            lblkey_MouseDown(lblkey.Item(0), New System.Windows.Forms.MouseEventArgs(System.Windows.Forms.MouseButtons.Left, 0, 0, 0, 0))
                            SetFocus_OriginalDOF_ForRectified(False)
                            movehere = 10
                            Exit Sub
                        End If
                    End If
                End If

            End If

            RevisedRetificationLabel("", False)
        End If
    End If

    ' Only a real close resets edit flags, leaves full mode, returns gridid to 0 and restores the
    ' row and column selection saved in rowselmain and colselmain.
    If for_saving = 0 Then
        setflags_forfile_edit(False)
        If modeval = 1 Then
            modeval = 0
            fullmode = False
        End If
        gridid = 0
        rowsel = rowselmain
        colsel = colselmain
    End If

    Exit Sub
' Errors are logged and the sub returns with Cancel unchanged by the failed step.
form_queryunload_event_err:
    messagestr = Err.Description & Space(10) & "form_queryunload_event"
    msglog(messagestr, False, True)
End Sub
Private Sub Cmdbck2XML_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Cmdbck2XML.Click
    'This has been added to add error handling feature.
    On Error GoTo Cmdbck2XML_Click_Err
    ' The local flag records whether this handler set form_closed_in_code, so the error path
    ' resets only its own change.
    Dim inform_closed_in_code As Boolean
    ' In a child window, backtosubwindow must succeed first. An ErrWindowNme containing "|" also
    ' stops the jump.
    If inchildwindow = True Then
        If backtosubwindow(MSFGform1.Item(gridid), False) = False Then
            Exit Sub
        End If
        If InStr(1, ErrWindowNme, "|") > 0 Then
            Exit Sub
        End If
    End If

    ' movehere = 5 marks this close. If the closing checks change it, for example to 10, the jump
    ' back to the XML grid is skipped.
    movehere = 5
    inform_closed_in_code = True
    form_closed_in_code = True
    isfprmsfrmclosed_forcefully = 0
    ' AvoidfrmActivated is 1 only while Select forces handle creation, so activation handling that
    ' checks it is bypassed.
    AvoidfrmActivated = 1
    If Me.IsHandleCreated = False Then
        Me.Select()
    End If
    AvoidfrmActivated = 0
    Me.Close()
    ' FormClosed is called directly after Close with Nothing arguments.
    frmforms_FormClosed(Nothing, Nothing)
    inform_closed_in_code = False
    If movehere = 5 Then
        ' The quotient of xml_err_view by 15 picks the target grid: 0 for msfgxml and 1 for
        ' msfgWarning. For example, 18 \ 15 = 1. Other quotients do nothing.
        If (xml_err_view \ 15) = 0 Then
            cmdBack2XML_subEvent(frmmain.msfgxml)
        ElseIf (xml_err_view \ 15) = 1 Then
            cmdBack2XML_subEvent(frmmain.msfgWarning)
        End If
    End If
    movehere = 0
    Exit Sub
Cmdbck2XML_Click_Err:
    Dim messagestr As String
    messagestr = Err.Description & Space(10) & "Cmdbck2XML_Click"
    msglog(messagestr, False, True)
    If inform_closed_in_code = True Then
        form_closed_in_code = False
    End If
End Sub

Private Sub msfgxmlerr_DblClick(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles msfgxmlerr.DblClick

    'This has been added to add error handling feature.
    On Error GoTo MSFGXmlerr_dblclick_Err

    ' Double-click handling is handed to msfgerr_doubleclickevent with this form and the error
    ' grid.
    msfgerr_doubleclickevent(Me, msfgxmlerr)


    Exit Sub
MSFGXmlerr_dblclick_Err:
    Dim messagestr As String
    messagestr = Err.Description & Space(10) & "MSFGXmlerr_DblClick"
    msglog(messagestr, False, True)

End Sub
''' <summary>
''' Places the error panel so it does not cover the given grid row. Outside a child window, the
''' row's offset is the sum of CellHeight for each row 0..row with a nonzero height, minus one cell.
''' For example, five visible rows of 300 twips with row = 4 give 1200. Adding the grid top and
''' removing the toolbar bottom gives row_pos. window_width is the screen height less the panel
''' height less 1000 twips. A row below that gets a wide panel just above it; otherwise
''' set_error_frame lays it out. In a child window row_pos stays 0.
''' </summary>
Public Sub XmlError_grd_location_set(ByRef msfg As AxwingridCAERPV1.Axwingrid, ByVal row As Integer, ByRef col As Integer)
    Dim i As Integer
    Dim row_pos As Integer
    Dim temp_pos As Integer
    Dim window_width As Integer


    On Error GoTo XmlError_grd_location_set_err
    '**********************************************************
    'to prevent the grid row to overlap the
    'error window, adjust the error displayed
    'row no here
    '**********************************************************
    If inchildwindow = False Then
        window_width = VB6.PixelsToTwipsY(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height) - VB6.PixelsToTwipsY(Fraerr.Height) - 1000
        For i = 0 To row
            If msfg.get_RowHeight(i) > 0 Then temp_pos = temp_pos + msfg.CellHeight
        Next
        temp_pos = temp_pos - msfg.CellHeight
        row_pos = VB6.PixelsToTwipsY(msfg.Top) + temp_pos - (VB6.PixelsToTwipsY(Toolbar1.Top) + VB6.PixelsToTwipsY(Toolbar1.Height))
    End If
    If row_pos > window_width And inchildwindow = False Then
        ' The panel spans the screen width less 800 twips, and the grid inside it is 200 twips
        ' narrower. The three buttons line up from the right edge leftward with 100-twip gaps.
        Fraerr.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width) - 800)
        Fraerr.Left = VB6.TwipsToPixelsX(200)
        Fraerr.Top = VB6.TwipsToPixelsY(row_pos - VB6.PixelsToTwipsY(Fraerr.Height))
        msfgxmlerr.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Fraerr.Width) - 200)
        msfgxmlerr.Left = VB6.TwipsToPixelsX(100)
        Cmdbck2XML.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Fraerr.Width) - VB6.PixelsToTwipsX(Cmdbck2XML.Width) - 100)
        CmderrValid.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Cmdbck2XML.Left) - VB6.PixelsToTwipsX(CmderrValid.Width) - 100)
        CmderrValid.Top = Cmdbck2XML.Top
        CmdMinimizeButton.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(CmderrValid.Left) - VB6.PixelsToTwipsX(CmdMinimizeButton.Width) - 100)
        CmdMinimizeButton.Top = CmderrValid.Top
        Fraerr.Visible = True
        Fraerr.BringToFront()
        Shape1.Left = 0
        Shape1.Width = Fraerr.Width
        Shape1.Top = 0
        Shape1.Height = Fraerr.Height
    Else
        set_error_frame(Me, Shape1)
    End If
    ' cmdcls is kept as tall as cmdminimize in both layouts.
    cmdcls.Height = cmdminimize.Height
    Exit Sub
XmlError_grd_location_set_err:
    Dim messagestr As String
    messagestr = Err.Description & Space(10) & "XmlError_grd_location_set"
    msglog(messagestr, False, True)
End Sub
''' <summary>
''' The panel and tooltips are hidden; the window stays open.
''' </summary>
Private Sub cmdcls_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles cmdcls.Click
    On Error GoTo cmdcls_click_err

    Fraerr.Visible = False
    pictooltip.Visible = False
    lbltooltip.Visible = False
    lblgtooltip.Visible = False

    Exit Sub
cmdcls_click_err:
    Dim messagestr As String
    messagestr = Err.Description & Space(10) & "cmdcls_Click"
    msglog(messagestr, False, True)
End Sub
Private Sub cmdminimize_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles cmdminimize.Click
    On Error GoTo cmdminimize_click_err
    Fraerr.Visible = False
    ' The minimised marker sits 300 twips left of Toolbar3. In a child window it goes 430 twips
    ' above the bottom of VScroll1 and focus moves to msfg_fbt; otherwise it goes 430 twips from
    ' the top and focus returns to the current grid.
    frmerrmax.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Toolbar3.Left) - VB6.PixelsToTwipsX(frmerrmax.Width) - 300)
    frmerrmax.Visible = True
    pictooltip.Visible = False
    lbltooltip.Visible = False
    lstsalaryitems_position(0, lbltooltip)
    If inchildwindow = True Then
        msfg_fbt.Focus()
        frmerrmax.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(VScroll1.Height) - 430)
    Else
        frmerrmax.Top = VB6.TwipsToPixelsY(430)
        MSFGform1.Item(gridid).Focus()
    End If


    Exit Sub
cmdminimize_click_err:
    Dim messagestr As String
    messagestr = Err.Description & Space(10) & "cmdminimize_Click"
    msglog(messagestr, False, True)
End Sub
Private Sub lblerrlist_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles lblerrlist.Click
    On Error GoTo lblerrlist_click_err
    ' lblerrlist restores the full panel and hides the minimised marker.
    Fraerr.Visible = True
    Fraerr.BringToFront()
    frmerrmax.Visible = False
    Exit Sub
lblerrlist_click_err:
    Dim messagestr As String
    messagestr = Err.Description & Space(10) & "lblerrlist_Click"
    msglog(messagestr, False, True)
End Sub
Private Sub CmderrValid_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles CmderrValid.Click

    'This has been added to add error handling feature.
    On Error GoTo CmderrValid_Click_Err

    Dim inform_closed_in_code As Boolean

    ' Works like Cmdbck2XML_Click, but passes True to backtosubwindow, has no ErrWindowNme check,
    ' logs a "CMDEV" event and hides the panel before closing.
    If inchildwindow = True Then
        If backtosubwindow(MSFGform1.Item(gridid), True) = False Then
            Exit Sub
        End If
    End If
    AddToLast100EventsGrid("CMDEV")
    Fraerr.Visible = False
    movehere = 5
    inform_closed_in_code = True
    form_closed_in_code = True

    'variable is made global
    'since isfprmsfrmclosed_forcefully is made global
    isfprmsfrmclosed_forcefully = 0
    AvoidfrmActivated = 1
    If Me.IsHandleCreated = False Then
        Me.Select()
    End If
    AvoidfrmActivated = 0
    Me.Close()
    frmforms_FormClosed(Nothing, Nothing)
    inform_closed_in_code = False

    ' After a completed close, the XML grid is cleared and the remainder of xml_err_view is set to
    ' 3 while its quotient by 15 is kept. For example, 17 becomes 15 * 1 + 3 = 18. The return is
    ' then regenerated. If the close was stopped, the panel is shown again.
    If movehere = 5 Then
        XML_clear_grid(frmmain.msfgxml)
        xml_err_view = (15 * (xml_err_view \ 15)) + 3
        ReGenerateEReturn()
    Else
        Fraerr.Visible = True
        Fraerr.BringToFront()
    End If
    movehere = 0

    Exit Sub
CmderrValid_Click_Err:
    Dim messagestr As String
    messagestr = Err.Description & Space(10) & "CmderrValid_Click"
    msglog(messagestr, False, True)
    ' Only a flag set by this handler is reset here.
    If inform_closed_in_code = True Then
        form_closed_in_code = False
    End If

End Sub
End Class
