' Closes this form from toolbar buttons and then opens another view, chosen by the button's tag or
' by the saved error-view state; return_gen does the same for a pending close request. The toolbar
' handlers and return_gen share one close pattern. They raise cancels and form_closed_in_code,
' toggle AvoidfrmActivated around Select, call Close, and go on only while the shared movehere or
' frmformsCloseFor values still ask for the follow-up. setPics puts icons on one grid row based on
' marker text in its cells. The convert menu items pass the current grid cell to
' convert_IO_Click_event, and SetReqdFormula returns two formula strings chosen by ay_First_part.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Win32
Imports System.Windows.Forms
Partial Friend Class frmforms
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Routes clicks on the seven Toolbar2 buttons. The form is closed first, then the main window
    ''' is reset with cmdclose_Click_Event, and the button's Tag, trimmed and uppercased, picks the
    ''' next view. A tag matching none of ITR, 3CD, IT, TB, PL or BS gets only the reset.
    ''' </summary>
    Public Sub Toolbar2_ButtonClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Toolbar2_Button1.Click, _Toolbar2_Button2.Click, _Toolbar2_Button3.Click, _Toolbar2_Button4.Click, _Toolbar2_Button5.Click, _Toolbar2_Button6.Click, _Toolbar2_Button7.Click
        Dim Button As System.Windows.Forms.ToolStripItem = CType(eventSender, System.Windows.Forms.ToolStripItem)
        On Error GoTo ErrHandler
        ' movehere is set to 5 before closing and checked again afterwards, so a change made to it
        ' during Close or frmforms_FormClosed skips the whole follow-up navigation.
        movehere = 5
        Dim cancels As Boolean
        ' cancels stays True only while the form is being closed; if an error is raised in that
        ' window, the handler clears form_closed_in_code again.
        cancels = True
        form_closed_in_code = True
        isfprmsfrmclosed_forcefully = 0
        AvoidfrmActivated = 1
        ' When the window handle does not exist yet, Select is called with AvoidfrmActivated
        ' raised, and the flag is dropped again before Close.
        If Not Me.IsHandleCreated() Then
            Me.Select()
        End If
        AvoidfrmActivated = 0
        Me.Close()
        ' The closed-form cleanup is run here explicitly with Nothing for both sender and
        ' arguments, so it must not rely on either.
        frmforms_FormClosed(Nothing, Nothing)
        cancels = False
        Dim btnTag As String
        If movehere = 5 Then
            frmmain.cmdclose_Click_Event(False)
            btnTag = VB.UCase(VB.Trim(Button.Tag))
            If btnTag = "ITR" Then
                frmmain.ITRDataEntry(True, False)
            ElseIf btnTag = "3CD" Then
                Show3cdDetails()
            ElseIf btnTag = "IT" Then
                ' fullmode is tested again after modechange may have run, so the linked window
                ' either gets its timer re-enabled in full mode or has its details cleared.
                If fullmode = False Then frmmain.modechange()
                If LinkedwindowOpen = 1 Then
                    ' The progress bar is advanced by 10 only while frmmain's progress frame is
                    ' showing.
                    If frmmain.fraprogress.Visible = True Then pBarIncrement(frmmain.ProgressBar2, 10)
                    If fullmode = True Then frmmain.timerLinkWindow.Enabled = True Else clearLinkedwindowDetails()
                End If
            ElseIf btnTag = "TB" Then
                ' Both branches open the TB view through Toolbar4_ButtonClick, using the
                ' Toolbar(4) item whose index toolbar_index finds for tag TB. Only when ITR_To_TB
                ' is 1 is the TRIAL0 view also opened, and then only if ThisFeatureApplicable
                ' reports TRIALBAL as applicable.
                If ITR_To_TB <> 1 Then
                    frmmain.Toolbar4_ButtonClick(CType(frmmain.Toolbar(4).Items(toolbar_index(frmmain.Toolbar(4), "TB")), System.Windows.Forms.ToolStripButton), False)
                Else
                    frmmain.Toolbar4_ButtonClick(CType(frmmain.Toolbar(4).Items(toolbar_index(frmmain.Toolbar(4), "TB")), System.Windows.Forms.ToolStripButton), False)
                    If True = ThisFeatureApplicable("TRIALBAL", True, "") Then
                        frmmain.mnusubviews_Click_event("TRIAL0")
                    End If
                End If
            ElseIf btnTag = "PL" Then
                ' PL and BS take the same route as TB: the matching Toolbar(4) button is looked up
                ' by tag and passed with False as the second argument.
                frmmain.Toolbar4_ButtonClick(CType(frmmain.Toolbar(4).Items(toolbar_index(frmmain.Toolbar(4), "PL")), System.Windows.Forms.ToolStripButton), False)
            ElseIf btnTag = "BS" Then
                frmmain.Toolbar4_ButtonClick(CType(frmmain.Toolbar(4).Items(toolbar_index(frmmain.Toolbar(4), "BS")), System.Windows.Forms.ToolStripButton), False)
            End If
        End If
        movehere = 0
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "Toolbar2_ButtonClick", False, True)
        ' After an error the linked window details are cleared if one is open, and
        ' form_closed_in_code is reset only when the error came before the close finished.
        If LinkedwindowOpen = 1 Then clearLinkedwindowDetails()
        If cancels = True Then form_closed_in_code = False
    End Sub
    ''' <summary>
    ''' Handles both Toolbar3 buttons alike by their position in the owning strip. The form is
    ''' closed, and if movehere is still 5 and b3CDOpenForVersionConv is not 1, the error view saved
    ''' before closing is put back.
    ''' </summary>
    Public Sub Toolbar3_ButtonClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Toolbar3_Button1.Click, _Toolbar3_Button2.Click
        Dim Button As System.Windows.Forms.ToolStripItem = CType(eventSender, System.Windows.Forms.ToolStripItem)
        On Error GoTo ErrHandler
        Dim savexml_err_view As Byte
        Dim cancels As Boolean
        Select Case Button.Owner.Items.IndexOf(Button)
            Case 0, 1
                ' xml_err_view is saved before Close and written back afterwards, so whatever
                ' value the close sequence leaves in it is overwritten.
                savexml_err_view = xml_err_view
                movehere = 5
                cancels = True
                form_closed_in_code = True
                isfprmsfrmclosed_forcefully = 0
                AvoidfrmActivated = 1
                If Not Me.IsHandleCreated() Then
                    Me.Select()
                End If
                AvoidfrmActivated = 0
                Me.Close()
                frmforms_FormClosed(Nothing, Nothing)
                cancels = False
                If movehere = 5 Then
                    If b3CDOpenForVersionConv <> 1 Then
                        xml_err_view = savexml_err_view
                        ' A value of 1 returns to the frmmain.msfgxml grid and 16 returns to
                        ' frmmain.msfgWarning. Any other value is rounded down to a multiple of 15
                        ' by integer division: 17 \ 15 = 1 gives 15, and 14 \ 15 = 0 gives 0.
                        If xml_err_view = 1 Then
                            cmdBack2XML_subEvent(frmmain.msfgxml)
                        ElseIf xml_err_view = 16 Then
                            cmdBack2XML_subEvent(frmmain.msfgWarning)
                        Else
                            xml_err_view = (xml_err_view \ 15) * 15
                        End If
                    End If
                End If
                movehere = 0
        End Select
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "Toolbar3_ButtonClick", False, True)
        If cancels = True Then form_closed_in_code = False
    End Sub
    ''' <summary>
    ''' Adds indicator pictures to one row of msfg1 based on marker text in its cells. As a side
    ''' effect it moves the grid's current Row, and Col for the picture cell. rw is only read, even
    ''' though it is ByRef.
    ''' </summary>
    Private Sub setPics(ByRef rw As Integer, ByRef msfg1 As AxwingridCAERPV1.Axwingrid)
        On Error GoTo err_handler
        ' Column 10 is uppercased before the search, so a c in either case triggers the C control
        ' columns.
        If InStr(1, VB.UCase(msfg1.get_TextMatrix(rw, 10)), "C") > 0 Then
            msfg1.Row = rw
            SetControl_Cols(msfg1, "C", rw)
        End If
        ' Column 27 is uppercased and searched with a binary compare; the $%TLY$% marker has no
        ' lowercase letters, so in effect the match ignores case.
        If InStr(1, VB.UCase(msfg1.get_TextMatrix(rw, 27)), "$%TLY$%", CompareMethod.Binary) > 0 Then
            msfg1.Row = rw
            SetControl_Cols(msfg1, "$%TLY$%", rw)
        End If


        Dim val_str As String
        val_str = VB.Trim(msfg1.get_TextMatrix(rw, 17))

        ' Column 17 counts as empty when it is "-" or blank after trimming; any other value puts
        ' the subwindow picture in column 1.
        If val_str <> "-" And val_str <> "" Then
            msfg1.Row = rw
            msfg1.Col = 1
            msfg1.CellPicture = modFunction.WingridCellPicture(subwindowindicationpicture, 0, 0, 0, 0)
        End If

        set_unset_notifyicon_forcell(msfg1, rw, True, "NI", "")

        set_unset_notifyicon_forcell(msfg1, rw, True, "WI", "")

        SetUnsetHelpPic(msfg1, rw, False, "")

        ' The $%LW$% marker is matched with a text compare, so case is ignored; the icon is loaded
        ' from the Icons folder under curdir1.
        If InStr(1, VB.Trim(msfg1.get_TextMatrix(rw, 27)), "$%LW$%", CompareMethod.Text) > 0 Then
            msfg1.Row = rw
            msfg1.Col = 1
            msfg1.CellPicture = modFunction.WingridCellPicture(curdir1 & "\Icons\" & "linkedsw.ico", 0, 0, 0, 0)
        End If

        ' ±E± is looked for in column 20 only after remove_imported_sw_identity has processed it;
        ' a match places Excel.ico at the left-center of column 1.
        If InStr(1, VB.Trim(remove_imported_sw_identity(msfg1.get_TextMatrix(rw, 20))), "±E±") > 0 Then
            msfg1.Row = rw
            msfg1.Col = 1
            msfg1.CellPicture = modFunction.WingridCellPicture(curdir1 & "\Icons\" & "Excel.ico", 0, 0, 0, 0)
            msfg1.CellPictureAlignment = wingridCAERPV1.FlexPictureAlignmentConstants.flexAlignLeftCenter
        End If
        Exit Sub
err_handler:
        msglog(Err.Description & Space(10) & "setPics", False, True)
    End Sub

    ''' <summary>
    ''' Acts on a pending request in frmformsCloseFor, for the listed ITR forms or FORM3CD. A value
    ''' of 1 goes through ShowITRForms or mnuform3CDshow_Click_Event, and 2 through XMLITRForms or
    ''' mnuform3CDeR_Click_Event. The form is closed only when frmmain.FrmXML is visible afterwards;
    ''' otherwise the selection captured on entry is restored. Every exit except the error path
    ''' leaves frmformsCloseFor at 0.
    ''' </summary>
    Private Sub return_gen(Optional ByRef advrecreate As Boolean = False, Optional ByRef AssNamPAN As String = "", Optional ByRef frm3cdunloaddone As Byte = 0, Optional ByRef AvoidDepreciationPF As Byte = 0)
        Dim cancel_unload As Integer
        Dim rowofgrid As Integer
        Dim colofgrid As Integer
        Dim cancels As Boolean
        On Error GoTo DiagnoseError2
        ' rowsel and colsel are captured first so they can be written back whenever the form stays
        ' open after the navigation calls.
        rowofgrid = rowsel
        colofgrid = colsel

        ' A nonzero cancel_unload from form_queryunload_event aborts the request and clears
        ' frmformsCloseFor, so the request is not acted on later.
        form_queryunload_event(cancel_unload, 0, 1)
        If cancel_unload <> 0 Then
            frmformsCloseFor = 0
            Exit Sub
        End If

        ' For any form other than FORM3CD, a pending request also needs
        ' CanContinueITRWithout3CD(False) to return True.
        If UCase(frmforms_form_name) <> "FORM3CD" And frmformsCloseFor <> 0 Then
            If CanContinueITRWithout3CD(False) = False Then
                frmformsCloseFor = 0
                Exit Sub
            End If
        End If
        cleargrid(MDIItax.MSFG_TMP_Forms)
        MDIItax.MSFG_TMP_Forms.Tag = ""
        Dim save_itr_name As String
        ' ref_table_name is saved here and written back at the end. After a successful close
        ' save_itr_name is blanked, so ref_table_name ends up empty; on any other normal path it
        ' returns to its value on entry.
        save_itr_name = ref_table_name

        If frmformsCloseFor <> 0 Then
            Select Case UCase(frmforms_form_name)
                ' Only these form names and FORM3CD are handled. Any other name, or any
                ' frmformsCloseFor other than 1 or 2, just clears the request at the end.
                Case "FORM1", "FORM2A", "FORM2", "FORM3", "FORM4S", "FORM4", "FORM5", "FORM6", "FORM7", "FORM8"
                        If frmformsCloseFor = 1 Then
                            ' In all four paths the error frames are hidden and xml_err_view is
                            ' zeroed before the main window is reset and the new view is opened.
                            xml_err_view = 0
                            Fraerr.Visible = False
                            frmerrmax.Visible = False
                            frmmain.cmdclose_Click_Event(False)
                            frmmain.ShowITRForms(frmforms_form_name, False, 0, "DOC", 0, False, "", 0, 0)
                            If frmmain.FrmXML.Visible = True Then
                                ' ref_table_name is set back before Close, so the close sequence
                                ' sees the value it had on entry.
                                ref_table_name = save_itr_name
                                cancels = True
                                form_closed_in_code = True
                                AvoidfrmActivated = 1
                                If Not Me.IsHandleCreated() Then
                                    Me.Select()
                                End If
                                AvoidfrmActivated = 0
                                Me.Close()
                                cancels = False
                                save_itr_name = ""
                                If frmformsCloseFor = 1 Then FromItr = 1
                            Else
                                rowsel = rowofgrid
                                colsel = colofgrid
                            End If
                        ElseIf frmformsCloseFor = 2 Then
                            xml_err_view = 0
                            Fraerr.Visible = False
                            frmerrmax.Visible = False
                            frmmain.cmdclose_Click_Event(False)
                            frmmain.XMLITRForms(frmforms_form_name, advrecreate, AssNamPAN)
                            ' When advrecreate is True after XMLITRForms, the form is not closed
                            ' and the selection is restored.
                            If advrecreate = False Then
                                If frmmain.FrmXML.Visible = True Then
                                    ref_table_name = save_itr_name
                                    cancels = True
                                    form_closed_in_code = True
                                    AvoidfrmActivated = 1
                                    If Not Me.IsHandleCreated() Then
                                        Me.Select()
                                    End If
                                    AvoidfrmActivated = 0
                                    Me.Close()
                                    cancels = False
                                    save_itr_name = ""
                                    If frmformsCloseFor = 2 Then FromItr = 1
                                Else
                                    rowsel = rowofgrid
                                    colsel = colofgrid
                                End If
                            Else
                                rowsel = rowofgrid
                                colsel = colofgrid
                            End If
                        End If
                Case "FORM3CD"
                        If frmformsCloseFor = 1 Then
                            xml_err_view = 0
                            Fraerr.Visible = False
                            frmerrmax.Visible = False
                            frmmain.cmdclose_Click_Event(False)
                            frmmain.mnuform3CDshow_Click_Event(True, save_itr_name, frm3cdunloaddone, AvoidDepreciationPF)
                            ' frm3cdunloaddone is handed to the 3CD call and read after it; a
                            ' nonzero value means neither closing nor restoring the selection
                            ' happens here.
                            If frm3cdunloaddone = 0 Then
                                If frmmain.FrmXML.Visible = True Then
                                    ref_table_name = save_itr_name
                                    cancels = True
                                    form_closed_in_code = True
                                    AvoidfrmActivated = 1
                                    If Not Me.IsHandleCreated() Then
                                        Me.Select()
                                    End If
                                    AvoidfrmActivated = 0
                                    Me.Close()
                                    cancels = False
                                    save_itr_name = ""
                                    If frmformsCloseFor = 1 Then FromItr = 1
                                Else
                                    rowsel = rowofgrid
                                    colsel = colofgrid
                                End If
                            End If
                        ElseIf frmformsCloseFor = 2 Then
                            xml_err_view = 0
                            Fraerr.Visible = False
                            frmerrmax.Visible = False
                            frmmain.cmdclose_Click_Event(False)
                            frmmain.mnuform3CDeR_Click_Event(True, save_itr_name, frm3cdunloaddone, AvoidDepreciationPF)
                            If frm3cdunloaddone = 0 Then
                                If frmmain.FrmXML.Visible = True Then
                                    ref_table_name = save_itr_name
                                    cancels = True
                                    form_closed_in_code = True
                                    AvoidfrmActivated = 1
                                    If Not Me.IsHandleCreated() Then
                                        Me.Select()
                                    End If
                                    AvoidfrmActivated = 0
                                    Me.Close()
                                    cancels = False
                                    save_itr_name = ""
                                    If frmformsCloseFor = 2 Then FromItr = 1
                                Else
                                    rowsel = rowofgrid
                                    colsel = colofgrid
                                End If
                            End If
                        End If
            End Select
            frmformsCloseFor = 0
        End If
        ref_table_name = save_itr_name
        Exit Sub
DiagnoseError2:
        msglog(Err.Description & Space(10) & "return_gen", False, True)
        If cancels = True Then form_closed_in_code = False
    End Sub

    ''' <summary>
    ''' Starts input conversion on the current cell. msfg_fbt is used when a child window is open
    ''' and that grid is visible or IsConvertorImport is true; otherwise MSFGform1(gridid) is used.
    ''' The chosen grid's Row and Col become the shared rowsel and colsel.
    ''' </summary>
    Public Sub mnu_convert_input_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnu_convert_input.Click
        On Error GoTo DiagnoseError
        Dim required_text As String
        If inchildwindow = True And (msfg_fbt.Visible = True Or IsConvertorImport()) Then
            rowsel = msfg_fbt.Row
            colsel = msfg_fbt.Col
            required_text = "I"
            convert_IO_Click_event(msfg_fbt, rowsel, colsel, required_text, False, "")
        Else
            rowsel = MSFGform1(gridid).Row
            colsel = MSFGform1(gridid).Col
            required_text = "I"
            convert_IO_Click_event(MSFGform1(gridid), rowsel, colsel, required_text, False, "")
        End If
        Exit Sub
DiagnoseError:
        Dim msgstring As String
        msgstring = Err.Description & Space(10) & "mnu_convert_input_Click"
        msglog(msgstring, False, True)
    End Sub

    ''' <summary>
    ''' Starts output conversion on the current cell; unlike the input item, msfg_fbt is chosen only
    ''' when it is visible, without the IsConvertorImport check.
    ''' </summary>
    Public Sub mnu_convert_output_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnu_convert_output.Click
        On Error GoTo DiagnoseError
        Dim msgstring As String
        Dim msgstr1 As String
        Dim msgstr2 As String
        Dim L_Form1Textmatrix2 As String
        Dim L_Form1Textmatrix3 As String
        Dim required_text As String
        Dim required_grid As AxwingridCAERPV1.Axwingrid

        If inchildwindow = True And msfg_fbt.Visible = True Then
            required_grid = msfg_fbt
        Else
            required_grid = MSFGform1(gridid)
        End If

        ' When TBimportedVal is True and column 27 of the current row lacks $%NO_TB_IMP$% (text
        ' compare), MsgWelrezo asks for confirmation. A No answer aborts; otherwise column 16 of
        ' row 1 on frmmain.msfg1 is cleared before converting.
        If TBimportedVal(required_grid, Me) = True Then
            If InStr(1, required_grid.get_TextMatrix(required_grid.Row, 27), "$%NO_TB_IMP$%", CompareMethod.Text) = 0 Then
                L_Form1Textmatrix2 = "678"
                msgstr1 = "msgStr"
                L_Form1Textmatrix3 = ""
                msgstr2 = ""
                If MsgWelrezo(L_Form1Textmatrix2, msgstr1, L_Form1Textmatrix3, msgstr2) = vbNo Then
                    Exit Sub
                End If
                frmmain.msfg1.set_TextMatrix(1, 16, "")
            End If
        End If

        If inchildwindow = True And msfg_fbt.Visible = True Then
            rowsel = msfg_fbt.Row
            colsel = msfg_fbt.Col
            required_text = "O"
            convert_IO_Click_event(msfg_fbt, rowsel, colsel, required_text, False, "")
        Else
            rowsel = MSFGform1(gridid).Row
            colsel = MSFGform1(gridid).Col
            required_text = "O"
            convert_IO_Click_event(MSFGform1(gridid), rowsel, colsel, required_text, False, "")
        End If
        Exit Sub
DiagnoseError:
        msgstring = Err.Description & Space(10) & "mnu_convert_output_Click"
        msglog(msgstring, False, True)
    End Sub
    ''' <summary>
    ''' Returns two formula strings through its ByRef arguments. gridnum is set to 1 only when
    ''' ay_First_part is 2015 or less; otherwise it is left as the caller passed it.
    ''' </summary>
    Public Sub SetReqdFormula(ByRef gridnum As Integer, ByRef required_formula As String, ByRef required_formula1 As String)
        On Error GoTo DiagnoseError
        ' When ay_First_part exceeds 2015, both formulas nest IF tests. The first four characters
        ' of the value at 0.01.00.00.00.00 are compared with 2018 and then 2016. A
        ' GETSTR(ITRDET,CURITR) of 5, or also 7 above 2016, picks the ,2,2 CONCATSTR form over
        ' ,2,1. required_formula first checks a FORM1GETVALF value.
        If ay_First_part > 2015 Then
            required_formula = _
              "[IF([FORM1GETVALF(@1.04.01.00.00.00IN2)]=139(8A) - Updated return)?[CONCATSTR(««1.04.01.00.00.00,2,1»»)]:[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2018)?[CONCATSTR(««1.04.04.00.00.00,2,1»»)]:[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2016)?" & _
              "[IF([IF([GETSTR(ITRDET,CURITR)]=5)?1:[IF([GETSTR(ITRDET,CURITR)]=7)?1:]]>0)?" & _
              "[CONCATSTR(««1.05.01.00.00.00,2,2»»)]" & _
              ":[CONCATSTR(««1.05.01.00.00.00,2,1»»)]]:" & _
              "[IF([GETSTR(ITRDET,CURITR)]=5)?" & _
              "[CONCATSTR(««1.05.01.00.00.00,2,2»»)]" & _
              ":[CONCATSTR(««1.05.01.00.00.00,2,1»»)]]]]]"
            required_formula1 = _
              "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2018)?[CONCATSTR(««1.04.08.00.00.00,2,1»»)]:[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2016)?" & _
              "[IF([IF([GETSTR(ITRDET,CURITR)]=5)?1:[IF([GETSTR(ITRDET,CURITR)]=7)?1:]]>0)?" & _
              "[CONCATSTR(««1.05.03.00.00.00,2,2»»)]" & _
              ":[CONCATSTR(««1.05.03.00.00.00,2,1»»)]]:" & _
              "[IF([GETSTR(ITRDET,CURITR)]=5)?" & _
              "[CONCATSTR(««1.05.03.00.00.00,2,2»»)]" & _
              ":[CONCATSTR(««1.05.03.00.00.00,2,1»»)]]]]"
        Else
            ' Otherwise each formula is a single FORM1GETVALF lookup.
            required_formula = "[FORM1GETVALF(@1.00.06.00.00.00IN4)]"
            required_formula1 = "[FORM1GETVALF(@1.00.07.00.00.00IN4)]"
            gridnum = 1
        End If
        Exit Sub
DiagnoseError:
        msglog(Err.Description & Space(10) & "SetReqdFormula", False, True)
    End Sub
End Class
