' Runs the checks that decide whether a return can be produced for the form named in
' frmforms_form_name, then hands off to showClick_event. FormType "XML" takes the electronic path
' and "DOC" the paper path. Names in a fixed list (3CD, BA, 3CEB, BB and the GSTR family) follow
' the validform branch; every other name follows the branch that matches the entered form against
' the FORM value in MDIItax.MSFGFRM1(1).Tag. Returning 1 asks the caller to show the message
' chosen in ShowEnterDetailsMsg, and 0 means either stop or done. With advrecreate set, messages
' become rows in frmmisrestore.MSFG_dele_Rows instead of message boxes.
#Region "Imports"
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports ADODB
Imports wwUpdate
Imports System.Data.OleDb
#End Region

Partial Friend Class frmmain
    Inherits System.Windows.Forms.Form

#Region "Form1 Type form dll"

    ''' <summary>
    ''' Several ByRef arguments are written back: RefTblName is cleared and frm3cdunloaddone is set
    ''' to 1 when the forms window is closed for 3CD data entry. Specialxmlflag 0 and 3 pick
    ''' different demo-limit checks, and other values skip them. A nonzero AvoidDepreciationPF skips
    ''' the 3CD depreciation step.
    ''' </summary>
    Private Function form1_type_forms_show_click_event(ByRef FormType As String, Optional ByRef Normal_Show As Byte = 0, Optional ByRef Specialxmlflag As Byte = 0, Optional ByRef advrecreate As Boolean = False, Optional ByRef AssNamPAN As String = "", Optional ByVal from3cddataentry As Boolean = False, Optional ByRef RefTblName As String = "", Optional ByRef frm3cdunloaddone As Byte = 0, Optional ByRef AvoidDepreciationPF As Byte = 0) As Byte
        'it is important that the code in_form1_type_paper must reside on form_active event of the form ,because in advance regeneration it'll not show the msgbox,even non utility forms will not show the required msgbox :-
        'if it is in click event then too call of showclickevent is multiple 
        On Error GoTo labl
        ' Holds the FORM value read from the first form's tag. Later it is reused as a "1" flag
        ' when the 3CD tag matches.
        Dim strtag As String
        Dim form As AxwingridCAERPV1.Axwingrid
        Dim formtype_year As String
        Dim Entered_3cdType As String
        Dim BSRError_to_3CD As Integer
        Dim BSRError_to_3CD_string As String = ""
        Dim new_result As String
        ' Set by a pending year change or a converted tag. Later it makes the function return 1
        ' with ShowEnterDetailsMsg 3 or 4.
        Dim flgfrmyearchange As Boolean

        ' Every Exit Function that comes before an explicit Return 1 therefore reports 0, and so
        ' does the error handler.
        form1_type_forms_show_click_event = 0

        ' Without the compulsory details nothing goes on. A running automatic paper-return run,
        ' meaning PaperReturn_Auto is nonzero, is moved to state 3 before leaving.
        If compulsory() = 0 Then
            If advrecreate Then
                frmmisrestore.MSFG_dele_Rows.AddItem("")
                ' AddItem appends a row, so Rows - 1 points at it. Column 1 carries the text. The
                ' same pattern is used for every advance-regeneration message below.
                frmmisrestore.MSFG_dele_Rows.set_TextMatrix((frmmisrestore.MSFG_dele_Rows.Rows - 1), 1, "Name Not Entered in the File.")
            End If
            If PaperReturn_Auto <> 0 Then
                PaperReturn_Auto = 3
            End If
            Exit Function
        End If

        If FormType = "XML" Then
            chk_valid_ITR_entered("form1_type_forms_show_click_event", "", Nothing, False, "")
            ' A file flagged as locked cannot generate a return, whatever the later checks would
            ' say.
            If FileLockedByError = 1 Then
                MsgWelrezo(VC_errmsgid, "action", "generate return for this file", "")
                Exit Function
            End If

            Dim iCheckLessFileCount As Integer
            iCheckLessFileCount = CommonObj.LessFileCount_fromDll
            ' A zero count from the library turns the file-count check off.
            If iCheckLessFileCount <> 0 Then

                ' All spaces are stripped from the name field before it is checked against the
                ' file count.
                Dim name As String = Replace(Trim(txtname(6).Text), " ", "")
                If ValidateLessFileCount((name), False, iCheckLessFileCount) = False Then
                    MsgWelrezo("1560", "", "", "")
                    Exit Function
                End If
            End If

            '***************'do not remove any of the code written here,it has been shifted from"form command"
            'checks are applied
            If Specialxmlflag = 0 Then
                ' For flag 0 the demo and feature checks are skipped during advance regeneration.
                ' The flag-3 branch below applies them whether or not advrecreate is set.
                If Not advrecreate Then
                    If UnRegister Then
                        If Not GST_Software = 1 Then
                            ' A positive saving limit selects demoExtentCheck. Otherwise the
                            ' counters are pushed past their thresholds first, for example
                            ' demoremainEreturn 5 becomes 6 and demoremaindate 15 becomes 16, and
                            ' only then is refreshdemolbl(2) consulted.
                            If CommonObj.DemoExtentSavingLimit_fromDll > 0 Then
                                If demoExtentCheck("ERETLIMIT", False) = False Then
                                    Exit Function
                                End If
                            Else
                                If demoremainEreturn = 5 Then
                                    demoremainEreturn = demoremainEreturn + 1
                                End If
                                If demoremaindate = 15 Then
                                    demoremaindate = demoremaindate + 1
                                End If
                                If refreshdemolbl(2, "") = False Then
                                    Exit Function
                                End If
                            End If
                        End If
                    End If
                    ' Both features must be applicable. Either one failing ends the function with
                    ' 0.
                    If ThisFeatureApplicable("ERET", False, "") = False Then
                        Exit Function
                    End If
                    If ThisFeatureApplicable("ERETLIMIT", False, "") = False Then
                        Exit Function
                    End If
                End If
            ElseIf Specialxmlflag = 3 Then
                If UnRegister Then
                    If Not GST_Software = 1 Then
                        If CommonObj.DemoExtentSavingLimit_fromDll > 0 Then
                            If demoExtentCheck("3CD_ERETLIMIT", False) = False Then
                                Exit Function
                            End If
                        Else
                            ' This mirrors the flag-0 checks, but uses the 3CD counter (3 becomes
                            ' 4) and refreshdemolbl(3).
                            If demoremain_3cd_Ereturn = 3 Then
                                demoremain_3cd_Ereturn = demoremain_3cd_Ereturn + 1
                            End If
                            If demoremaindate = 15 Then
                                demoremaindate = demoremaindate + 1
                            End If
                            If refreshdemolbl(3, "") = False Then
                                Exit Function
                            End If
                        End If
                    End If
                End If
                If ThisFeatureApplicable("ERET", False, "") = False Then Exit Function
                If ThisFeatureApplicable("3CD_ERETLIMIT", False, "") = False Then
                    Exit Function
                End If

            End If
        End If

        ' Stored globally, and read again further down to choose the paper-return warnings.
        Form_E_or_Paper = FormType

        ' The replacement ignores case, so "Form4" becomes "ITR 4". The result is used only in
        ' messages.
        formtype_year = Replace(frmforms_form_name, "FORM", "ITR ", , , CompareMethod.Text)

        Dim formlist As String, formname As String, validform As Boolean
        ' The list is comma-terminated so that the last entry is also extracted. Each pass takes
        ' the text before the first comma and compares it without regard to case, so
        ' "FormGSTR1SUMMARY" matches "FORMGSTR1SUMMARY". It then drops that entry. A name missing
        ' from the list leaves validform False.
        formlist = "FORM3CD,FORMBA,FORM3CEB,FORMBB,FORMGSTR1,FORMGSTR2,FORMGSTR3,FORMGSTR4,FORMGSTR5,FORMGSTR6,FORMGSTR7,FORMGSTR8,FORMGSTR3B,FormGSTR1SUMMARY,FormGSTR2SUMMARY,FORMGSTRRETURNSTATUS,FORMGSTR2RETURNSTATUS,FORMGSTR4RETURNSTATUS,FORMGSTR9,FORMGSTR9A,FORMGSTR9C,FORMGSTR9SUMMARY,FORMGSTR9ASUMMARY,FORMGSTR4SUMMARY,FORMGSTR7RETURNSTATUS,FORMGSTRCMP,FORMGSTRCMPRETURNSTATUS,FORMGSTR9SUMMARY3B,"

        While InStr(1, formlist, ",") > 0
            formname = Mid(formlist, 1, InStr(1, formlist, ",") - 1)
            If UCase(frmforms_form_name) = UCase(formname) Then
                validform = True
                Exit While
            End If
            formlist = Mid(formlist, InStr(1, formlist, ",") + 1)
        End While

        Dim blockitrstr As String
        blockitrstr = ""
        If Not validform Then
            If FormType = "XML" Then
                If BlockFeatures("ITRERETURN", frmforms_form_name, True) Then Exit Function
                ' Upload_sts_msgshown is set before showmsgfordoubticon runs. That limits the
                ' prompt to one showing while the flag stays 1, and it applies only when
                ' GST_Software is 0 and the year is 2022 or later.
                If Upload_sts_msgshown = 0 And GST_Software = 0 Then
                    If ay_First_part >= 2022 Then
                        Upload_sts_msgshown = 1
                        If showmsgfordoubticon() = True Then
                            Exit Function
                        End If
                    End If
                End If
            ElseIf FormType = "DOC" Then
                If BlockFeatures("ITRPAPERRETURN", frmforms_form_name, True) Then Exit Function
            End If

            ' A non-empty tag on the before-year-change grid means a conversion is pending. The
            ' conversion runs here, but the return of 1 happens only after the tag checks below.
            If MDIItax.MSFGFRM1B4YRCH(1).Tag <> "" Then
                Form1And3CDYearChangeEvent(MDIItax.MSFGFRM1B4YRCH(1), MDIItax.MSFGFRM1(1))
                flgfrmyearchange = True
            End If
            ' For FORM8, any non-empty value from the formula, evaluated with frow at 0, rejects
            ' the return.
            If UCase(frmforms_form_name) = "FORM8" And (FormType = "XML" Or FormType = "DOC") Then
                frow = 0
                frow = 0
                Dim sValue As String
                sValue = ModProcessFormula.get_result_from_formula(msfg1, "[GETVALF(@7.00.00.00.00.00IN5)]")
                If sValue <> "" Then
                    If Not advrecreate Then

                        MsgWelrezo("482", "", "", "")

                    Else
                        frmmisrestore.MSFG_dele_Rows.AddItem("")
                        frmmisrestore.MSFG_dele_Rows.set_TextMatrix((frmmisrestore.MSFG_dele_Rows.Rows - 1), 1, "ITR 8 is the Return for Fringe Benefits.As you have entered income details, ITR 8 is not applicable in this case.")

                    End If
                    Exit Function
                End If
            End If
            strtag = ""
            ' An empty result means no details were entered for any form, which is handled below.
            strtag = ModProcessFormula.getArgColVal("FORM", MDIItax.MSFGFRM1(1).Tag)

            ' A converted file is treated the same as one that has just had its year changed.
            If UCase(Trim(ModProcessFormula.getArgColVal("ISCONVERTED", MDIItax.MSFGFRM1(1).Tag))) = "TRUE" Then
                flgfrmyearchange = True
            End If

            Dim strBlockInteritr As String
            strBlockInteritr = ""
            ' The number is passed without the FORM prefix, so "FORM4" becomes "4". Afterwards
            ' blockitrstr decides what happens: BLOCK stops, and ALLOWWITHWARNING asks the user.
            new_result = itr_form_validation_new(Trim(Replace(frmforms_form_name, "FORM", "", , , CompareMethod.Text)), strBlockInteritr, blockitrstr)

            If itr_alreadyentered <> "" And UCase(Trim(blockitrstr)) = "BLOCK" Then
                If Not advrecreate Then

                    MsgWelrezo("483", "message_ret | Trim", strBlockInteritr & "|" & Trim(Replace(UCase(Trim(new_result)), "ITR", "")), "")

                Else

                    frmmisrestore.MSFG_dele_Rows.AddItem("")
                    frmmisrestore.MSFG_dele_Rows.set_TextMatrix((frmmisrestore.MSFG_dele_Rows.Rows - 1), 1, strBlockInteritr & " Please select ITR " & Trim(Replace(UCase(Trim(new_result)), "ITR", "")))

                End If
                Exit Function
            ElseIf itr_alreadyentered <> "" And UCase(Trim(blockitrstr)) = "ALLOWWITHWARNING" Then

                If Not advrecreate Then
                    ' Answering No stops. In both modes msg_alreadygivenfor is set only when a
                    ' year change is pending.
                    If MsgWelrezo("484", "message_ret | Trim", strBlockInteritr & "|" & Trim(Replace(itr_alreadyentered, "FORM", "", , , CompareMethod.Text)), "") = vbNo Then Exit Function

                    If flgfrmyearchange = True Then
                        msg_alreadygivenfor = Trim(Replace(frmforms_form_name, "Form", "", , , CompareMethod.Text))
                    End If
                Else
                    If flgfrmyearchange = True Then
                        msg_alreadygivenfor = Trim(Replace(frmforms_form_name, "Form", "", , , CompareMethod.Text))
                    End If
                End If
            End If

            ' Nothing entered at all gives return 1 with message 1.
            If Trim(strtag) = "" Then
                form1_type_forms_show_click_event = 1
                ShowEnterDetailsMsg = 1
                Exit Function
            End If

            ' FORMV is exempt from the rule that the entered form must match the selected one.
            If UCase(Trim(strtag)) <> UCase(Trim(frmforms_form_name)) And UCase(frmforms_form_name) <> "FORMV" Then
                If advrecreate Then
                    frmmisrestore.MSFG_dele_Rows.AddItem("")
                    frmmisrestore.MSFG_dele_Rows.set_TextMatrix((frmmisrestore.MSFG_dele_Rows.Rows - 1), 1, "You have not entered details for '" & formtype_year & "' but for '" & Replace(strtag, "FORM", "ITR ", , , CompareMethod.Text) & "'.")
                Else
                    MsgWelrezo("485", "strITR | Replace", formtype_year & "|" & Replace(strtag, "FORM", "ITR ", , , CompareMethod.Text), "")
                End If
                Exit Function
            End If
            ' A year change or conversion gives return 1 with message 3, after the form match has
            ' been confirmed.
            If flgfrmyearchange = True Then
                form1_type_forms_show_click_event = 1
                ShowEnterDetailsMsg = 3
                Exit Function
            End If

            Select Case FormType

                Case "XML"
                    ' Cell (3,31) of msfg1 holds a flag string. A YES for ITR gives return 1 with
                    ' message 6 on the electronic path and 5 otherwise.
                    If UCase(Trim(getArgColVal("ITR", msfg1.get_TextMatrix(3, 31)))) = "YES" Then
                        ShowEnterDetailsMsg = 6
                        Return 1
                    End If

                Case Else
                    If UCase(Trim(getArgColVal("ITR", msfg1.get_TextMatrix(3, 31)))) = "YES" Then
                        ShowEnterDetailsMsg = 5
                        Return 1
                    End If
            End Select

            ' Without the 3CD details the function stops. A row is logged only in advance
            ' regeneration, because interactive mode relies on the called function.
            If Not CanContinueITRWithout3CD(advrecreate) Then
                If advrecreate Then
                    frmmisrestore.MSFG_dele_Rows.AddItem("")
                    frmmisrestore.MSFG_dele_Rows.set_TextMatrix((frmmisrestore.MSFG_dele_Rows.Rows - 1), 1, "tax audit details in '3CD'/'OI' window is not entered.")
                End If
                Exit Function
            End If

            If UCase(FormType) = "XML" Then
                If Not advrecreate Then
                    panexist(txtname(6).Text, "", False, "", "")
                End If
            End If

            ' For paper returns the first warning label is hidden and the second is centred. The
            ' centre is computed in twips as (form width - label width) / 2, so an 800-pixel form
            ' and a 200-pixel label give a left edge of 300 pixels. A True from showWarnings
            ' stops.
            If Form_E_or_Paper <> "XML" Then
                lblErrWarningButton(0).Visible = False
                lblErrWarningButton(1).Left = VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(lblErrWarningButton(1).FindForm.Width) - VB6.PixelsToTwipsX(lblErrWarningButton(1).Width)) / 2)
                msfgWarning.Visible = True
                cmdProc.Text = "Generate Paper Return"
                If showWarnings(msfgWarning, False, "", False) = True Then Exit Function
            End If
        Else
            'will generate depreciation work for 3cd - paper return(for utility it is coded in error check btn click event
            If UCase(Trim(frmforms_form_name)) = "FORM3CD" Then
                If AvoidDepreciationPF = 0 Then
                    'for printing 3cd in pdf or 3cd doc file of DFC folder,removing the pf depreciation data,and importing the last row showing data of work dep pf
                    Dim sel_col, sel_row As Integer
                    ' The grid selection is saved here and restored on every way out of this
                    ' block, including the unload failure.
                    sel_row = rowselmain
                    sel_col = colselmain
                    If CheckDepreciationPF_Reqd(msfg1, BSRError_to_3CD, BSRError_to_3CD_string) Then
                        ' When called from 3CD data entry, the forms window is closed first.
                        ' AvoidfrmActivated is raised around Select so the activation code is
                        ' skipped. The table name moves into ref_table_name and the caller's copy
                        ' is cleared.
                        If from3cddataentry Then
                            ref_table_name = RefTblName
                            If IsFormLoaded("frmforms", "") Then
                                AvoidfrmActivated = 1
                                If frmforms.IsHandleCreated = False Then frmforms.Select()
                                AvoidfrmActivated = 0
                                frmforms.Close()
                            End If
                            RefTblName = ""
                            frm3cdunloaddone = 1

                            'unloading the both instances of forms.vb running in the process
                            If frmformsCloseFor = 1 Or frmformsCloseFor = 2 Then
                                ' A close reason of 1 or 2 sets FromItr, which allows BackToITR
                                ' after showClick_event. A reason of 0 logs the failure and stops.
                                ' Other values carry on without setting FromItr.
                                FromItr = 1
                            ElseIf frmformsCloseFor = 0 Then
                                msglog("unload failed" & Space(10) & "form1_type_forms_show_click_event1", False, True)
                                rowselmain = sel_row
                                colselmain = sel_col
                                Exit Function
                            End If
                        End If
                        ' Runs only when CheckDepreciationPF_Reqd returned True. The progress is
                        ' reported through ProgressBar2.
                        DepreciationPF_3cd_papereret(msfg1, BSRError_to_3CD, BSRError_to_3CD_string, ProgressBar2)
                    End If
                    rowselmain = sel_row
                    colselmain = sel_col
                End If

                ' The "-3CD" suffix builds the key between %S% and %M% that is used to look up the
                ' filing date further down.
                Entered_3cdType = ModProcessFormula.get_result_from_formula(msfg1, ModProcessFormula.GetGlobalConstantValue("3CDEnteredForm", "")) & "-3CD"
                If UCase(FormType) = "DOC" Then

                    If BlockFeatures("3CDGENERATE", "3CD", True) Then
                        Exit Function
                    End If

                    ' frow is saved and set to 0 so that the formula reads its fields from the
                    ' first row. It is restored after the checks.
                    Dim sel_row As Integer
                    sel_row = frow
                    frow = 0

                    Dim iCheck As String
                    iCheck = get_result_from_formula(msfg1, "S#$X={[MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]}E#[IF($X<2014)?[IF([3CDVAL(@1.00.00.05.00.00IN6)]=)?1:[3CDVAL(@1.00.00.05.00.00IN6)]]:[IF($X>2015)?[IF($X>2022)?0:[IF([3CDVAL(@1.00.00.06.00.00IN3)]=)?[IF([ADD([IF([GETVALF(@0.07.00.00.00.00IN6)]=)?[IF([GETSTR(ARGVAL,Original,[GETVALF(@0.06.00.00.00.00IN25)])]=)?1:]:],[IF([DTDIF([GETVALF(@0.07.00.00.00.00IN6)],19-08-2018)]=0)?:1],[IF([DTDIF([GETSTR(ARGVAL,Original,[GETVALF(@0.06.00.00.00.00IN25)])],19-08-2018)]=0)?:1])]>0)?0:2]:[3CDVAL(@1.00.00.06.00.00IN6)]]]:[IF([3CDVAL(@1.00.00.05.00.00IN6)]=)?[IF([ADD([IF([GETVALF(@0.07.00.00.00.00IN6)]=)?[IF([GETSTR(ARGVAL,Original,[GETVALF(@0.06.00.00.00.00IN25)])]=)?1:]:],[IF([DTDIF([GETVALF(@0.07.00.00.00.00IN6)],24-07-2014)]=0)?:1],[IF([DTDIF([GETSTR(ARGVAL,Original,[GETVALF(@0.06.00.00.00.00IN25)])],24-07-2014)]=0)?:1])]>0)?2:1]:[3CDVAL(@1.00.00.05.00.00IN6)]]]]")

                    ' Only the numeric value of the formula result is used. Val gives 0 for empty
                    ' or non-numeric text, and 0 skips these checks entirely.
                    If Val(iCheck) > 0 Then
                        frow = sel_row

                        'Finding KYC return filing date for DFC renewal
                        Dim kycdate = msfg1.get_TextMatrix(6, 14)

                        Dim kycFiledate As String
                        ' The date is taken from the keyed argument in cell (6,14). If that is
                        ' empty, cell (6,6) is formatted as dd-mmm-yyyy instead.
                        kycFiledate = ModProcessFormula.GetOrSetArgValue(kycdate, "%S%" & Trim(Entered_3cdType) & "%M%", "%E%", "", False, "")

                        If kycFiledate = "" Then
                            kycFiledate = VB6.Format(Trim(msfg1.get_TextMatrix(6, 6)), "dd-mmm-yyyy")
                        End If

                        ' Only a result of 2 with a year of 2016 or later prompts. The date
                        ' decides which confirmation is shown. CDate raises an error on a
                        ' malformed date, and that error goes to the handler.
                        If Val(iCheck) = 2 And ay_First_part >= 2016 Then
                            If kycFiledate <> "" Then
                                If CDate(kycFiledate) <= CDate(VB6.Format("20-Aug-2018", "dd-mmm-yyyy")) Then
                                    If MsgWelrezo("1872", "", "", "") = vbNo Then
                                        Exit Function
                                    End If

                                Else
                                    If MsgWelrezo("1874", "", "", "") = vbNo Then
                                        Exit Function
                                    End If
                                End If

                            Else
                                If MsgWelrezo("1874", "", "", "") = vbNo Then
                                    Exit Function
                                End If
                            End If
                        End If
                    End If

                    frow = sel_row
                Else
                    If BlockFeatures("3CDERETURN", "3CD", True) Then
                        Exit Function
                    End If

                    ' On this path a 3CD e-return is refused for any year up to and including
                    ' 2016.
                    If ay_First_part <= 2016 Then   'done only for 2017 onwards
                        MsgWelrezo("2411", "AY", ay_First_part & "-" & Mid(AssYear, 8), "")
                        Exit Function
                    Else
                        'for 3cd btn click event the below line(fetching last row, is only utilised,later the row is restored)
                        Dim sel_row As Integer
                        sel_row = frow
                        frow = 0

                        Dim iCheck As String
                        iCheck = get_result_from_formula(msfg1, "S#$X={[MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]}E#[IF($X<2014)?[IF([3CDVAL(@1.00.00.05.00.00IN6)]=)?1:[3CDVAL(@1.00.00.05.00.00IN6)]]:[IF($X>2015)?[IF($X>2022)?0:[IF([3CDVAL(@1.00.00.06.00.00IN3)]=)?[IF([ADD([IF([GETVALF(@0.07.00.00.00.00IN6)]=)?[IF([GETSTR(ARGVAL,Original,[GETVALF(@0.06.00.00.00.00IN25)])]=)?1:]:],[IF([DTDIF([GETVALF(@0.07.00.00.00.00IN6)],19-08-2018)]=0)?:1],[IF([DTDIF([GETSTR(ARGVAL,Original,[GETVALF(@0.06.00.00.00.00IN25)])],19-08-2018)]=0)?:1])]>0)?0:2]:[3CDVAL(@1.00.00.06.00.00IN6)]]]:[IF([3CDVAL(@1.00.00.05.00.00IN6)]=)?[IF([ADD([IF([GETVALF(@0.07.00.00.00.00IN6)]=)?[IF([GETSTR(ARGVAL,Original,[GETVALF(@0.06.00.00.00.00IN25)])]=)?1:]:],[IF([DTDIF([GETVALF(@0.07.00.00.00.00IN6)],24-07-2014)]=0)?:1],[IF([DTDIF([GETSTR(ARGVAL,Original,[GETVALF(@0.06.00.00.00.00IN25)])],24-07-2014)]=0)?:1])]>0)?2:1]:[3CDVAL(@1.00.00.05.00.00IN6)]]]]")

                        If Val(iCheck) > 0 Then
                            frow = sel_row

                            'Finding KYC return filing date for DFC renewal
                            Dim kycdate = msfg1.get_TextMatrix(6, 14)

                            Dim kycFiledate As String
                            kycFiledate = ModProcessFormula.GetOrSetArgValue(kycdate, "%S%" & Trim(Entered_3cdType) & "%M%", "%E%", "", False, "")

                            If kycFiledate = "" Then
                                kycFiledate = VB6.Format(Trim(msfg1.get_TextMatrix(6, 6)), "dd-mmm-yyyy")
                            End If

                            ' A result of 1 needs nothing. A result of 2 with a year of 2016 or
                            ' later blocks outright for 2017 and 2018 and asks for confirmation
                            ' for other years. The message depends on whether the date is at or
                            ' before the fixed cutoff, or is later or empty.
                            If Val(iCheck) = 1 Then
                            ElseIf Val(iCheck) = 2 And ay_First_part >= 2016 Then
                                If kycFiledate <> "" Then
                                    If CDate(kycFiledate) <= CDate(VB6.Format("20-Aug-2018", "dd-mmm-yyyy")) Then
                                        If ay_First_part = 2018 Or ay_First_part = 2017 Then
                                            MsgWelrezo("2529", "", "", "")
                                            Exit Function
                                        End If
                                        If MsgWelrezo("1873", "", "", "") = vbNo Then
                                            Exit Function
                                        End If
                                    ElseIf CDate(kycFiledate) > CDate(VB6.Format("20-Aug-2018", "dd-mmm-yyyy")) Then
                                        If ay_First_part = 2018 Or ay_First_part = 2017 Then
                                            MsgWelrezo("2528", "", "", "")
                                            Exit Function
                                        End If
                                        If MsgWelrezo("1875", "", "", "") = vbNo Then
                                            Exit Function
                                        End If
                                    End If
                                Else
                                    If ay_First_part = 2018 Or ay_First_part = 2017 Then
                                        MsgWelrezo("2528", "", "", "")
                                        Exit Function
                                    End If
                                    If MsgWelrezo("1875", "", "", "") = vbNo Then
                                        Exit Function
                                    End If
                                End If
                            End If
                        End If

                        frow = sel_row

                    End If
                End If

                ' The ITRwithout3CD setting on the first inter grid blocks 3CD generation when it
                ' reads YES.
                form = MsfgInter(0)
                If UCase(Trim(GetCurSetting(form, "ITRwithout3CD", 0, False, "", False))) = "YES" Then
                    MsgWelrezo("1137", "", "", "")
                    Exit Function
                End If
            End If

            If UCase(Trim(frmforms_form_name)) = "FORM3CD" Then
                ' Slot 2 holds the 3CD year-change tag, in the same way that slot 1 does for the
                ' other forms.
                If MDIItax.MSFGFRM1B4YRCH(2).Tag <> "" Then
                    Form1And3CDYearChangeEvent(MDIItax.MSFGFRM1B4YRCH(2), MDIItax.MSFGFRM1(2))
                    flgfrmyearchange = True
                End If
            End If
            ' BA, BB, 3CEB and every name containing FORMGSTR fail this test, so of the listed
            ' names only FORM3CD passes it.
            If UCase(frmforms_form_name) <> "FORMBA" And UCase(frmforms_form_name) <> "FORM3CEB" And UCase(frmforms_form_name) <> "FORMBB" And InStr(1, frmforms_form_name, "FORMGSTR", CompareMethod.Text) = 0 Then

                If ThisFeatureApplicable("3CD", False, "") = False Then Exit Function
                strtag = ""
                ' strtag is reused as a match flag, and it stays empty when the 3CD tag names a
                ' different form.
                If UCase(Trim(frmforms_form_name)) = UCase(Trim(getArgColVal("FORM", MDIItax.MSFGFRM1(2).Tag))) Then strtag = "1"
                ' These return 1 in order: message 2 when there is no matching 3CD entry, 4 when a
                ' year change is pending, and 8 for electronic or 7 for paper when the 3CD flag in
                ' cell (3,31) is YES.
                If Trim(strtag) = "" Then
                    ShowEnterDetailsMsg = 2
                    Return 1
                End If
                If flgfrmyearchange = True Then
                    ShowEnterDetailsMsg = 4
                    Return 1
                End If
                If UCase(Trim(getArgColVal("3CD", msfg1.get_TextMatrix(3, 31)))) = "YES" Then
                    Select Case FormType
                        Case "XML"
                            ShowEnterDetailsMsg = 8
                        Case Else
                            ShowEnterDetailsMsg = 7
                    End Select
                    Return 1
                End If
            Else

                ' Only BA and BB reach the WTX feature check, and only outside automatic
                ' paper-return runs.
                If InStr(1, frmforms_form_name, "FORMGSTR", CompareMethod.Text) = 0 Then
                    If UCase(frmforms_form_name) <> "FORM3CEB" Then
                        If PaperReturn_Auto = 0 Then
                            If ThisFeatureApplicable("WTX", False, "") = False Then Exit Function
                        End If
                    End If
                End If

            End If

            ' These are the same paper-return warnings as on the other branch, limited to 2015
            ' onwards and to interactive runs. The GSTR3B offset mode relabels the button as
            ' "Continue".
            If ay_First_part >= 2015 Then

                If PaperReturn_Auto = 0 Then
                    If Form_E_or_Paper <> "XML" Then
                        lblErrWarningButton(0).Visible = False
                        lblErrWarningButton(1).Left = VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(lblErrWarningButton(1).FindForm.Width) - VB6.PixelsToTwipsX(lblErrWarningButton(1).Width)) / 2)
                        msfgWarning.Visible = True
                        cmdProc.Text = "Generate Paper Return"
                        If GST_Software = 1 AndAlso UCase(frmforms_form_name) = "FORMGSTR3B" AndAlso UCase(Trim(FORMGSTR3B_Ereturn)) = "GSTR3B_OFFSET" Then
                            cmdProc.Text = "Continue"
                        End If
                        If showWarnings(msfgWarning, False, "", False) = True Then Exit Function
                    End If
                End If

            End If

        End If

        ' This is reached only when every check has passed, and the function still returns 0. A
        ' completed 3CD unload then returns to the ITR screen, but only while FrmXML is hidden and
        ' FromItr is 1.
        Call showClick_event(validform, FormType, Normal_Show, False, Specialxmlflag, advrecreate, AssNamPAN)
        If from3cddataentry Then
            If frm3cdunloaddone = 1 Then
                If FrmXML.Visible = False Then
                    If FromItr = 1 Then BackToITR()
                End If
            End If
        End If
        Exit Function

' Any runtime error is logged. The processing flag and the cursor are reset, and the report grid
' is shrunk to 1 row and 13 columns. The function then returns the 0 set at the start.
labl:
        msglog(Err.Description & Space(10) & "form1_type_forms_show_click_event", False, True)
        can_pro = False
        Me.Cursor = Cursors.Default
        MDIItax.MSFG_report.Rows = 1
        MDIItax.MSFG_report.Cols = 13
    End Function

#End Region

End Class
