' Responds to a double-click on an error or warning grid row by finding which data-entry window
' the row points at and opening it. The target name comes from the column headed ERRWINDOWNAME,
' and is evaluated first if it holds a bracketed formula. Its text before any "|" picks the
' branch: the main XML error list, a form chosen by FrmXML.Tag, the Form 3CD toolbar path, a
' not-locatable message, or a search of msfg1 column 17. frow and BackTo_DataEntry are saved and
' restored around the work, including on the error path. xml_err_view holds the view mode in its
' multiple of 15 and a located flag in the remainder.
Option Strict Off
Option Explicit On

Partial Friend Class frmmain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' msfgError_warning is the grid that was double-clicked; its current Row, and in error view
    ''' its Col, decide what is done.
    ''' </summary>
    Private Sub MsfgError_warning_DblClick_event(ByRef msfgError_warning As Object)

        Dim go_in_this As Boolean
        Dim FIRST_ERR_SCRPT As Integer, COMP_NAME As String
        Dim errmsg As String, i As Integer, j As Integer
        Dim sr As Integer, sr1 As Integer, k As Integer, x As Integer, y As Integer, z As Integer
        Dim POS1 As Integer, updatechk As String, formula As String, TOGO1 As Integer, tmptag As String
        Dim firstcond_pos As Integer, CODE1 As String, ItrTy As String, firsterrblock As Integer
        Dim lasterrblock As Integer, backto_dtent As Byte, m As Byte
        Dim frow_saved As Boolean, togo_saved As Boolean

        On Error GoTo errhand
        Me.pictooltip.Visible = False
        lbltooltip.Visible = False
        If TxtTooltip.Visible = True Then TxtTooltip.Visible = False

        errmsg = ""

        ' Integer division by 15 gives the view mode, 0 for errors and 1 for warnings; for example
        ' 16 \ 15 = 1 selects the warning text. Any other quotient leaves errmsg empty.
        If xml_err_view \ 15 = 0 Then
            errmsg = "Error cell cannot be located. Please try yourself."
        ElseIf xml_err_view \ 15 = 1 Then
            errmsg = "Warning cell cannot be located. Please try yourself."
        End If

        With msfgError_warning
            If xml_err_view \ 15 = 0 Then
                ' In error view the last column is handed to PlaceXMLTxtInput instead of being
                ' navigated, and the header search below stops one column short of it.
                If .Col = .Cols - 1 Then
                    PlaceXMLTxtInput()
                    Exit Sub
                End If
            End If
            ' If no header matches, firstcond_pos stays 0 and column 0 is read as the window name.
            For i = 0 To .Cols - 2
                If UCase(.get_TextMatrix(0, i)) = "ERRWINDOWNAME" Then
                    firstcond_pos = i
                    Exit For
                End If
            Next i
            ' frow is zeroed while the formula is evaluated and put back after; frow_saved tells
            ' the error handler to restore it if evaluation fails.
            lasterrblock = frow
            frow = 0
            frow_saved = True

            If xml_err_view \ 15 = 0 Then
                modFunction4.ChkAndGet_LR_ErrLinkDet(msfgError_warning, .Row)
            End If
            ' A "[" marks a formula, and its result is written back into the cell. Text with "!!"
            ' goes to the repeat-link evaluator with this grid and row; other formulas are
            ' evaluated against msfg1.
            If InStr(1, .get_TextMatrix(.Row, firstcond_pos), "[") > 0 Then
                If InStr(1, .get_TextMatrix(.Row, firstcond_pos), "!!") = 0 Then
                    .set_TextMatrix(.Row, firstcond_pos, get_result_from_formula(msfg1, .get_TextMatrix(.Row, firstcond_pos)))
                Else
                    .set_TextMatrix(.Row, firstcond_pos, ModXML.EvaluateRepeatErrLinkFormula(msfgError_warning, .get_TextMatrix(.Row, firstcond_pos), .Row, True))
                End If
            End If
            ErrWindowNme = .get_TextMatrix(.Row, firstcond_pos)
            frow = lasterrblock
            frow_saved = False


            If Trim(ErrWindowNme) = "" Then
                MsgBoxvb6(errmsg, MsgBoxStyle.OkOnly, ProductTitle)
                ' Clearing the remainder keeps the mode but drops the located flag, so 16 becomes
                ' 15 and 1 becomes 0. Adding 1 sets the flag, so 15 becomes 16, and every failure
                ' path below clears it again.
                xml_err_view = 15 * (xml_err_view \ 15)
                Exit Sub
            Else
                xml_err_view = 15 * (xml_err_view \ 15) + 1
            End If

            FromItr = 0

            ' Only the text before the first "|" selects the branch, so "MAIN|x" gives MAIN.
            If InStr(1, ErrWindowNme, "|") > 0 Then
                ItrTy = Mid$(ErrWindowNme, 1, InStr(1, ErrWindowNme, "|") - 1)
            Else
                ItrTy = ErrWindowNme
            End If

            For j = 0 To msfgError_warning.Cols - 1
                If UCase(msfgError_warning.get_TextMatrix(0, j)) = "ERRINDEX" Then
                    firsterrblock = j
                    Exit For
                End If
            Next j

            ' Read from the ERRINDEX column, or from column 0 if that header is absent.
            CODE1 = msfgError_warning.get_TextMatrix(msfgError_warning.Row, firsterrblock)
            ' BackTo_DataEntry is saved here and put back after the branch, so the branch cannot
            ' change it. The error path also puts it back.
            TOGO1 = BackTo_DataEntry
            togo_saved = True
            Select Case ItrTy
                Case "MAIN"
                    ' ay_First_part is compared as a string, so the second code prefix is accepted
                    ' only when that value sorts at or after "2024".
                    If InStr(1, CODE1, "0.01.00.00.00.00") = 1 OrElse (ay_First_part >= "2024" AndAlso InStr(1, CODE1, "0.04.00.00.00.00") = 1) Then
                        FrmXML.Visible = False
                        fill_xml_error_grid(msfgxmlerr, msfgError_warning, cmdErrorWindow(3))
                        ' The list label and its tooltip are reworded to match the current mode
                        ' before a row is selected.
                        If (xml_err_view \ 15) = 0 Then
                            lblerrlist.Text = Replace(lblerrlist.Text, "Warning", "Error", 1, -1, CompareMethod.Text)
                            ToolTip1.SetToolTip(lblerrlist, Replace(ToolTip1.GetToolTip(lblerrlist), "Warning", "Error", 1, -1, CompareMethod.Text))
                        ElseIf (xml_err_view \ 15) = 1 Then
                            lblerrlist.Text = Replace(lblerrlist.Text, "Error", "Warning", 1, -1, CompareMethod.Text)
                            ToolTip1.SetToolTip(lblerrlist, Replace(ToolTip1.GetToolTip(lblerrlist), "Error", "Warning", 1, -1, CompareMethod.Text))
                        End If

                        ' -1 means no matching row in msfgxmlerr. Otherwise column 2 of that row
                        ' is selected, F5 is simulated in full mode, and the row's double-click
                        ' handler is run directly.
                        y = returnDblClkRow(msfgxmlerr, msfgError_warning)
                        If y <> -1 Then
                            msfgxmlerr.Row = y
                            msfgxmlerr.Col = 2
                            If fullmode = True Then frmmain_KeyDown_proc(Me, New KeyEventArgs(System.Windows.Forms.Keys.F5))
                            msfgerr_doubleclickevent(Me, msfgxmlerr)
                        End If
                    Else
                        xml_err_view = 15 * (xml_err_view \ 15)
                        MsgBoxvb6(errmsg, MsgBoxStyle.OkOnly, ProductTitle)
                    End If
                Case "FRM1"
                    ' These tags go through ITRDataEntry. If it returns False in go_in_this, the
                    ' tag is stored on the error/warning button and the located flag is cleared.
                    If UCase(FrmXML.Tag) = "FORM3CD" Or UCase(FrmXML.Tag) = "FORM29B" Or UCase(FrmXML.Tag) = "FORM29C" Or UCase(FrmXML.Tag) = "FORM10B" Or UCase(FrmXML.Tag) = "FORM3CEB" Or UCase(FrmXML.Tag) = "FORMBB" Or InStr(1, "|FORM10BB|FORMGSTR1|FORMGSTR2|FORMGSTR3|FORMGSTR3B|FORMGSTR4|FORMGSTR5|FORMGSTR6|FORMGSTR7|FORMGSTR8|FORM29C|FORMGSTR1A|FORMGSTR9|FORMGSTR9A|FORMGSTR9C|FORMGSTRCMP|", "|" & FrmXML.Tag & "|", CompareMethod.Text) > 0 Then
                        ITRDataEntry(True, go_in_this)
                        If go_in_this = False Then
                            lblErrWarningButton(1).Tag = FrmXML.Tag
                            xml_err_view = 15 * (xml_err_view \ 15)
                        End If
                        pictooltip.Visible = False
                        lbltooltip.Visible = False
                    Else
                        ' Any other tag is logged and its ITR forms are entered before the details
                        ' toolbar action runs.
                        AddToLast100EventsGrid("ErWrDblClk~" & FrmXML.Tag)
                        EnterITRForms(FrmXML.Tag, False, False, False)
                        pictooltip.Visible = False
                        lbltooltip.Visible = False
                        toolbar_enterdetailsclick(False, False, "")
                    End If
                Case "FRM3CD"
                    Form3CDToolBarMenuClick()
                    pictooltip.Visible = False
                    lbltooltip.Visible = False
                    toolbar_enterdetailsclick(False, False, "")
                Case "FBR", "WTX", "92E"
                    MsgBoxvb6(errmsg, MsgBoxStyle.OkOnly, ProductTitle)
                    xml_err_view = 15 * (xml_err_view \ 15)
                Case Else
                    If Not ErrWindowNme = "-" And Not ErrWindowNme = "" Then
                        If InStr(1, ErrWindowNme, "!!") = 0 Then
                            ' GST types look up the company named in msfg1 cell (7, 29) and count
                            ' as exactly one match.
                            If UCase$(Trim(ItrTy)) = "GST" Or UCase$(Trim(ItrTy)) = "GSTANNUAL" Or UCase$(Trim(ItrTy)) = "GSTCOMPOSITION" Then
                                COMP_NAME = msfg1.get_TextMatrix(7, 29)
                                z = searchforindex(msfg1, COMP_NAME, 0, 0, False, 0, "")
                                y = 1
                            Else
                                ' Other types scan msfg1 from row 20, comparing column 17 (its
                                ' part before any "+") with the window name case-insensitively. y
                                ' counts the matches and z keeps the last matching row.
                                For x = 20 To msfg1.Rows - 1
                                    If InStr(1, msfg1.get_TextMatrix(x, 17), "+") > 0 Then
                                        If UCase(Trim(Mid$(msfg1.get_TextMatrix(x, 17), 1, InStr(1, msfg1.get_TextMatrix(x, 17), "+") - 1))) = UCase(Trim(ErrWindowNme)) Then
                                            y = y + 1
                                            z = x
                                        End If
                                    Else
                                        If UCase(msfg1.get_TextMatrix(x, 17)) = UCase(ErrWindowNme) Then
                                            y = y + 1
                                            z = x
                                        End If
                                    End If
                                Next x
                            End If

                            ' Exactly one match is required; none, or two or more, is treated as
                            ' not locatable.
                            If y < 2 And y > 0 Then
                                x = z
                                COMP_NAME = Trim(msfg1.get_TextMatrix(x, 17))
                                ' Only an entry with "+" in column 17 is opened, with a marker
                                ' added to proc_stack before the call.
                                If InStr(1, COMP_NAME, "+") > 0 Then
                                    proc_stack = proc_stack + ">y1"
                                    OpenSwForErrorLink(x)
                                Else
                                    xml_err_view = 15 * (xml_err_view \ 15)
                                    MsgBoxvb6(errmsg, MsgBoxStyle.OkOnly, ProductTitle)
                                End If
                            Else
                                xml_err_view = 15 * (xml_err_view \ 15)
                                MsgBoxvb6(errmsg, MsgBoxStyle.OkOnly, ProductTitle)
                            End If
                        Else
                            proc_stack = proc_stack + ">y2"
                            ' Names containing "!!" are resolved by LocateRepeatSourceErrLink, and
                            ' a False result shows the message.
                            If Not ModXML.LocateRepeatSourceErrLink(msfgError_warning, ErrWindowNme) Then
                                xml_err_view = 15 * (xml_err_view \ 15)
                                MsgBoxvb6(errmsg, MsgBoxStyle.OkOnly, ProductTitle)
                            End If
                        End If
                    Else
                        xml_err_view = 15 * (xml_err_view \ 15)
                        MsgBoxvb6(errmsg, MsgBoxStyle.OkOnly, ProductTitle)
                    End If
            End Select
            BackTo_DataEntry = TOGO1
            togo_saved = False
        End With

        Exit Sub

errhand:
        ' An error anywhere clears the located flag and restores whichever shared values were
        ' saved at that point. The message is then logged with this procedure's name rather than
        ' shown.
        xml_err_view = 15 * (xml_err_view \ 15)
        If frow_saved Then frow = lasterrblock
        If togo_saved Then BackTo_DataEntry = TOGO1

        msglog(Err.Description & Space(10) & "MsfgError_warning_DblClick_event", False, True)
    End Sub

End Class
