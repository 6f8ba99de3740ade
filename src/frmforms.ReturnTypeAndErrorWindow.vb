' Moves focus in the form grids to chosen cells and handles leaving the error and warning window.
' Each focus routine gets a formula string and reads it one of two ways. It either evaluates it
' with get_result_from_formula and splits the comma-separated result, or it parses a single
' "@rowIN col" lookup from the text. Either way the result picks a grid in MSFGform1, a row found
' by searchforindex and a column. The error-window routines reopen a chosen error row, or use
' xml_err_view to decide whether to regenerate the return or stay on the error list.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VB = Microsoft.VisualBasic
Partial Friend Class frmforms
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Selects a fixed cell, opens its input with a simulated key press, and, when the list shown
    ''' then offers a "REVISED" entry, picks it and may show a message and move focus again.
    ''' </summary>
    Private Sub SelectReturnType()
        On Error GoTo GenerateReturnError
        Dim strformula, strid As String
        Dim ay_ids() As String
        Dim intUbound, introw, intcol, intcolno, exitFlag As Integer

        strformula = ""

        set_dof()
        ' Which branch runs below depends on whether strformula now holds exactly the long
        ' conditional formula, or a simple lookup formula.
        SetReqdFormula(intcol, strformula, "")

        If strformula = "[IF([FORM1GETVALF(@1.04.01.00.00.00IN2)]=139(8A) - Updated return)?[CONCATSTR(««1.04.01.00.00.00,2,1»»)]:[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2018)?[CONCATSTR(««1.04.04.00.00.00,2,1»»)]:[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2016)?[IF([IF([GETSTR(ITRDET,CURITR)]=5)?1:[IF([GETSTR(ITRDET,CURITR)]=7)?1:]]>0)?[CONCATSTR(««1.05.01.00.00.00,2,2»»)]:[CONCATSTR(««1.05.01.00.00.00,2,1»»)]]:[IF([GETSTR(ITRDET,CURITR)]=5)?[CONCATSTR(««1.05.01.00.00.00,2,2»»)]:[CONCATSTR(««1.05.01.00.00.00,2,1»»)]]]]]" Then
            strformula = get_result_from_formula(frmmain.msfg1, "[IF([FORM1GETVALF(@1.04.01.00.00.00IN2)]=139(8A) - Updated return)?[CONCATSTR(««1.04.01.00.00.00,2,1»»)]:[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2018)?[CONCATSTR(««1.04.04.00.00.00,2,1»»)]:[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2016)?[IF([IF([GETSTR(ITRDET,CURITR)]=5)?1:[IF([GETSTR(ITRDET,CURITR)]=7)?1:]]>0)?[CONCATSTR(««1.05.01.00.00.00,2,2»»)]:[CONCATSTR(««1.05.01.00.00.00,2,1»»)]]:[IF([GETSTR(ITRDET,CURITR)]=5)?[CONCATSTR(««1.05.01.00.00.00,2,2»»)]:[CONCATSTR(««1.05.01.00.00.00,2,1»»)]]]]]")
            ' The evaluated result is used as row key, column number and grid index, in that
            ' order. Fewer than three parts makes the indexing raise an error, which goes to the
            ' error handler.
            ay_ids = Split(strformula, ",")
            If strformula = "" Then intUbound = -1 Else intUbound = UBound(ay_ids)
            intcol = Val(ay_ids(2))
            introw = searchforindex(MSFGform1(intcol), ay_ids(0), 0, 0, False, 0, "")
            strid = ay_ids(1)
        Else
            ' Worked example for a formula like "[FORM1GETVALF(@1.00.91.02.00.00IN4)]": the text
            ' after "@" up to "IN" gives the row key "1.00.91.02.00.00". The text after "IN" up to
            ' ")" gives column "4".
            strid = Mid(strformula, InStr(1, strformula, "@") + 1)
            strid = Mid(strid, 1, InStr(1, strid, "IN") - 1)
            introw = searchforindex(MSFGform1(intcol), strid, 0, 0, False, 0, "")
            strid = Mid(strformula, InStr(1, strformula, "IN") + 2)
            strid = Mid(strid, 1, InStr(1, strid, ")") - 1)
        End If
        ' Both branches leave the column text in strid. CShort fails on non-numeric text and jumps
        ' to the handler.
        intcolno = CShort(strid)

        ' The target grid is initialised first when it differs from gridid, before its Row and Col
        ' are set.
        If gridid <> intcol Then set_initial_values_in_grid(intcol)

        MSFGform1(intcol).Row = introw
        MSFGform1(intcol).Col = intcolno
        ' Setting Row and Col before this call makes the simulated key act on the chosen cell.
        grid_keydown_event(115, 0, Me, MSFGform1(intcol), txtinput)
        If lstsalaryitems.Visible = True Then
            For exitFlag = 0 To ((lstsalaryitems.Items.Count) - 1)
                ' The match ignores case and surrounding spaces. Only the first matching item is
                ' handled, because of the Exit For below.
                If UCase(VB.Trim(CStr(lstsalaryitems.Items(exitFlag)))) = "REVISED" Then
                    lstsalaryitems.Text = CStr(lstsalaryitems.Items(exitFlag))
                    ' The mouse-up handler is called directly so that selecting "REVISED" has the
                    ' same effect as a click.
                    lstsalaryitems_MouseUp(lstsalaryitems, New System.Windows.Forms.MouseEventArgs(System.Windows.Forms.MouseButtons.Left, 0, 0, 0, 0), False)

                    If ay_First_part < 2022 Then
                        MsgWelrezo("1973", "", "", "")
                    Else
                        ' The constant's result is read as message code, grid index, row key and
                        ' column. An empty result skips all of this. An empty first or second part
                        ' skips only its own step.
                        strformula = Trim(get_result_from_formula(MSFGform1(intcol), GetGlobalConstantValue("DOF_ACKnum_fillreqd", "")))
                        If Trim(strformula) <> "" Then
                            ay_ids = Split(strformula, ",")
                            If Trim(ay_ids(0)) <> "" Then
                                MsgWelrezo(Trim(ay_ids(0)), "", "", "")
                            End If
                            If Trim(ay_ids(1)) <> "" Then
                                intcol = Val(ay_ids(1))
                                MSFGform1(intcol).Row = searchforindex(MSFGform1(intcol), ay_ids(2), 0, 0, False, 0, "")
                                MSFGform1(intcol).Col = CInt(Val(Trim(ay_ids(3))))
                            End If
                        End If
                    End If

                    Exit For
                End If
            Next
        End If
        ' intcol may have been changed by the block above, so focus goes to whichever grid was
        ' last positioned.
        MSFGform1(intcol).Focus()
        Exit Sub
GenerateReturnError:
        msglog(Err.Description & Space(10) & "SelectReturnType", False, True)
    End Sub
    ''' <summary>
    ''' Puts the cursor on a fixed cell and, when bolShowMsg is True, also runs the
    ''' DOF_ACKnum_fillreqd step.
    ''' </summary>
    Private Sub SetFocus_OriginalDOF_ForRectified(Optional ByRef bolShowMsg As Boolean = False)
        On Error GoTo GenerateReturnError
        Dim strformula, strid As String
        Dim ay_ids() As String
        Dim intUbound, introw, intcol, intcolno As Integer

        ' For values from 2016 up, strformula is set to the same literal tested below, so the
        ' evaluated branch always runs. Below 2016, the simple lookup picks row
        ' "1.00.91.02.00.00", column 4 of grid 1.
        If ay_First_part >= 2016 Then
            strformula = "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2018)?[CONCATSTR(««1.04.08.00.00.00,2,1»»)]:[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2016)?[IF([IF([GETSTR(ITRDET,CURITR)]=5)?1:[IF([GETSTR(ITRDET,CURITR)]=7)?1:]]>0)?[CONCATSTR(««1.05.03.00.00.00,2,2»»)]:[CONCATSTR(««1.05.03.00.00.00,2,1»»)]]:[IF([GETSTR(ITRDET,CURITR)]=5)?[CONCATSTR(««1.05.03.00.00.00,2,2»»)]:[CONCATSTR(««1.05.03.00.00.00,2,1»»)]]]]"
        Else
            strformula = "[FORM1GETVALF(@1.00.91.02.00.00IN4)]"
            intcol = 1
        End If

        If strformula = "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2018)?[CONCATSTR(««1.04.08.00.00.00,2,1»»)]:[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2016)?[IF([IF([GETSTR(ITRDET,CURITR)]=5)?1:[IF([GETSTR(ITRDET,CURITR)]=7)?1:]]>0)?[CONCATSTR(««1.05.03.00.00.00,2,2»»)]:[CONCATSTR(««1.05.03.00.00.00,2,1»»)]]:[IF([GETSTR(ITRDET,CURITR)]=5)?[CONCATSTR(««1.05.03.00.00.00,2,2»»)]:[CONCATSTR(««1.05.03.00.00.00,2,1»»)]]]]" Then
            strformula = get_result_from_formula(frmmain.msfg1, "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2018)?[CONCATSTR(««1.04.08.00.00.00,2,1»»)]:[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2016)?[IF([IF([GETSTR(ITRDET,CURITR)]=5)?1:[IF([GETSTR(ITRDET,CURITR)]=7)?1:]]>0)?[CONCATSTR(««1.05.03.00.00.00,2,2»»)]:[CONCATSTR(««1.05.03.00.00.00,2,1»»)]]:[IF([GETSTR(ITRDET,CURITR)]=5)?[CONCATSTR(««1.05.03.00.00.00,2,2»»)]:[CONCATSTR(««1.05.03.00.00.00,2,1»»)]]]]")
            ay_ids = Split(strformula, ",")
            If strformula = "" Then intUbound = -1 Else intUbound = UBound(ay_ids)
            intcol = Val(ay_ids(2))
            introw = searchforindex(MSFGform1(intcol), ay_ids(0), 0, 0, False, 0, "")
            strid = ay_ids(1)
        Else
            strid = Mid(strformula, InStr(1, strformula, "@") + 1)
            strid = Mid(strid, 1, InStr(1, strid, "IN") - 1)
            introw = searchforindex(MSFGform1(intcol), strid, 0, 0, False, 0, "")
            strid = Mid(strformula, InStr(1, strformula, "IN") + 2)
            strid = Mid(strid, 1, InStr(1, strid, ")") - 1)
        End If
        intcolno = CShort(strid)

        ' The grid must be initialised before Row and Col are set on it.
        If gridid <> intcol Then set_initial_values_in_grid(intcol)

        MSFGform1(intcol).Row = introw
        MSFGform1(intcol).Col = intcolno
        If bolShowMsg = True Then
            ' Parsed the same way as in SelectReturnType: message code, grid index, row key,
            ' column.
            strformula = Trim(get_result_from_formula(MSFGform1(intcol), GetGlobalConstantValue("DOF_ACKnum_fillreqd", "")))
            If Trim(strformula) <> "" Then
                ay_ids = Split(strformula, ",")
                If Trim(ay_ids(0)) <> "" Then
                    MsgWelrezo(Trim(ay_ids(0)), "", "", "")
                End If
                If Trim(ay_ids(1)) <> "" Then
                    intcol = Val(ay_ids(1))
                    MSFGform1(intcol).Row = searchforindex(MSFGform1(intcol), ay_ids(2), 0, 0, False, 0, "")
                    MSFGform1(intcol).Col = CInt(Val(Trim(ay_ids(3))))
                End If
            End If
        End If
        MSFGform1(intcol).Focus()
        Exit Sub
GenerateReturnError:
        msglog(Err.Description & Space(10) & "SetFocus_OriginalDOF_ForRectified", False, True)
    End Sub

    ''' <summary>
    ''' Runs when the error window is activated. It restores the error row returned for
    ''' msfgError_warning and replays its double-click, then hides the tooltip picture and label.
    ''' </summary>
    Private Sub formActivate_forErrorWindow(ByRef msfgError_warning As Object)
        On Error GoTo gen_eh
        Dim rowCount As Integer

        rowCount = returnDblClkRow(msfgxmlerr, msfgError_warning)
        set_error_frame(Me, Shape1)
        ' -1 from returnDblClkRow means there is no row to restore, so no double-click is
        ' replayed.
        If rowCount <> -1 Then
            msfgxmlerr.Row = rowCount : msfgxmlerr.Col = 2
            msfgerr_doubleclickevent(Me, msfgxmlerr)
        End If

        pictooltip.Visible = False : lbltooltip.Visible = False
        Exit Sub
gen_eh:
        msglog(Err.Description & Space(10) & "formActivate_forErrorWindow", False, True)
    End Sub

    Private Sub cmdBack2XML_subEvent(ByRef msfgError_warning As Object)
        On Error GoTo cmdBack2XML_subEvent_eh
        ' When the XML frame's tag differs from the current form name, the name is cleared for any
        ' tag in the listed groups and copied from the tag otherwise.
        If Trim(frmforms_form_name) <> "" And Trim(frmmain.FrmXML.Tag) <> "" Then
            If Trim(frmforms_form_name) <> Trim(frmmain.FrmXML.Tag) Then
                If UCase(Trim(frmmain.FrmXML.Tag)) = "FORM10B" Or UCase(Trim(frmmain.FrmXML.Tag)) = "FORM29B" Or UCase(Trim(frmmain.FrmXML.Tag)) = "FORM29C" Or UCase(Trim(frmmain.FrmXML.Tag)) = "FORM3CEB" Or UCase(Trim(frmmain.FrmXML.Tag)) = "FORMBB" Or InStr(1, "|FORM10BB|FORMGSTR1|FORMGSTR2|FORMGSTR3|FORMGSTR3B|FORMGSTR4|FORMGSTR5|FORMGSTR6|FORMGSTR7|FORMGSTR8|FORM29C|FORMGSTR1A|FORMGSTR9|FORMGSTR9A|FORMGSTR9C|FORMGSTRCMP|", "|" & Trim(frmmain.FrmXML.Tag) & "|", vbTextCompare) > 0 Then
                    frmforms_form_name = ""
                Else
                    frmforms_form_name = frmmain.FrmXML.Tag
                End If
            End If
        End If
        ' Records the current xml_err_view value in the recent-events log before it changes.
        AddToLast100EventsGrid("B2XMLSUB~" & xml_err_view)
        If frmmain.checkAllErrorsCleared(msfgError_warning) Then
            ' xml_err_view holds a group in its quotient by 15 and a step in its remainder. For
            ' example, 17 is group 1, step 2. "15 * (x \ 15) + 3" keeps the group and sets step 3,
            ' so 17 becomes 18, and "15 * (x \ 15)" resets 17 to 15.
            If xml_err_view \ 15 = 0 Then
                XML_clear_grid(frmmain.msfgxml)
                xml_err_view = 15 * (xml_err_view \ 15) + 3
                ReGenerateEReturn()
            ElseIf xml_err_view \ 15 = 1 Then
                If Form_E_or_Paper = "XML" Then
                    ' For XML output, a True result from showWarnings resets the step, so the
                    ' warnings remain on screen instead of regenerating.
                    If showWarnings(frmmain.msfgWarning, True, "", False) Then
                        xml_err_view = 15 * (xml_err_view \ 15)
                    Else
                        If frmmain.checkAllErrorsCleared(frmmain.msfgxml) Then
                            XML_clear_grid(frmmain.msfgxml)
                            xml_err_view = 15 * (xml_err_view \ 15) + 3
                            ReGenerateEReturn()
                        Else
                            ' When the XML grid still has errors, the first error/warning button
                            ' is clicked programmatically to bring that list forward.
                            frmmain.lblErrWarningButton_Click(frmmain.lblErrWarningButton(0), New System.EventArgs())
                        End If
                    End If
                Else
                    xml_err_view = 15 * (xml_err_view \ 15)
                    ReGeneratePaperRetrun()
                End If
            End If
        Else
            If xml_err_view \ 15 = 1 Then
                ShowHelpPicInWarningWindow(msfgError_warning)
            End If
            xml_err_view = 15 * (xml_err_view \ 15)
            SetErrandWarningCount()
        End If
        Exit Sub
cmdBack2XML_subEvent_eh:
        msglog(Err.Description & Space(10) & "cmdBack2XML_subEvent_eh", False, True)
    End Sub
End Class
