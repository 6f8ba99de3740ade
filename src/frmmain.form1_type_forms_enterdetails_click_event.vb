' Handles the click that opens detail entry for the chosen form, which is either an ITR form or
' Form 3CD. It first checks whether data entry is blocked for that form, then applies any pending
' year change, and continues only if compulsory() passes. For ITR forms it validates the entered
' data. When another ITR form was already entered, it asks the user to confirm a switch that may
' lose data. Shared fields such as itr_alreadyentered, msg_alreadygivenfor and ShowEnterDetailsMsg
' carry state between clicks, and every error falls through to one logging handler.
Option Strict Off
Option Explicit On

Imports TelvaNix.modFunction
Imports TelvaNix.ResourcesXML

Partial Friend Class frmmain
	Inherits System.Windows.Forms.Form


    Private Sub form1_type_forms_enterdetails_click_event(ByVal ItrInvalidMsg As Boolean, Optional ByRef FromConvertedData As Boolean = False)
        ' Any runtime error jumps to ERR1, which only logs it, so steps already done before the
        ' failure stay applied.
        On Error GoTo ERR1

        Dim msg As String
        Dim msg_param As String = ""
        Dim Msg_Style As String
        Dim first_wrong_field As String
        Dim formnumber As String
        Dim ITR_Msg_Style As String = ""

        ' The block checks are skipped when the call comes from converted data.
        If FromConvertedData = False Then
            If UCase(Trim(frmforms_form_name)) <> "FORM3CD" Then
                If BlockFeatures("ITRDATAENTRY", frmforms_form_name, True) Then
                    ' Resetting ShowEnterDetailsMsg here means the next entry starts without the
                    ' returning-message variant chosen further down.
                    ShowEnterDetailsMsg = 0
                    Exit Sub
                End If
            Else
                If b3CDOpenForVersionConv = 0 Then
                    If UCase(Trim(GetCurSetting(MsfgInter(0), "ITRwithout3CD", 0, False, "", False))) = "YES" Then
                        ' Counting commas detects a single selected form: for example, str_forms
                        ' "3," has one comma, so formnumber becomes "Form3".
                        If Len(str_forms) - Len(Replace(str_forms, ",", "")) = 1 Then
                            formnumber = "Form" & Replace(str_forms, ",", "")
                        Else
                            If Trim(itr_alreadyentered) = "" Then
                                ' The leading comma lets ",5," match a 5 at the start: for
                                ' example, "5,4," becomes ",5,4," and gives Form5. With several
                                ' forms and no 5, assessment year 2017 or later picks Form3, and
                                ' earlier years pick Form4.
                                If InStr(1, "," & str_forms, ",5,") > 0 Then
                                    formnumber = "Form5"
                                ElseIf ay_First_part >= 2017 Then
                                    formnumber = "Form3"
                                Else
                                    formnumber = "Form4"
                                End If
                            Else
                                formnumber = itr_alreadyentered
                            End If
                        End If
                        ' With the ITR-without-3CD setting on, the ITR data entry feature is
                        ' checked for the inferred form instead of the 3CD feature.
                        If BlockFeatures("ITRDATAENTRY", formnumber, True) Then
                            Exit Sub
                        End If
                    Else
                        If BlockFeatures("3CDDATAENTRY", frmforms_form_name, True) Then
                            Exit Sub
                        End If
                    End If
                End If
            End If
        End If

        ' Index 1 of the year-change grids serves ITR forms and index 2 serves Form 3CD; a
        ' non-empty Tag marks a pending change to apply.
        If UCase(Trim(frmforms_form_name)) <> "FORM3CD" Then
            If MDIItax.MSFGFRM1B4YRCH(1).Tag <> "" Then
                Form1And3CDYearChangeEvent(MDIItax.MSFGFRM1B4YRCH(1), MDIItax.MSFGFRM1(1))
            End If
        Else

            If MDIItax.MSFGFRM1B4YRCH(2).Tag <> "" Then
                Form1And3CDYearChangeEvent(MDIItax.MSFGFRM1B4YRCH(2), MDIItax.MSFGFRM1(2))
            End If

        End If

        If compulsory() = False Then Exit Sub


        If UCase(frmforms_form_name) <> "FORM3CD" Then

            If Trim(itr_alreadyentered) = "" Then
                ' This runs only while no ITR form has yet been recorded as entered.
                chk_valid_ITR_entered("form1_type_forms_enterdetails_click_event", "FromConvertedData=" + CStr(FromConvertedData), Nothing, False, frmforms_form_name)

            End If

        End If

        If UCase(frmforms_form_name) <> "FORM3CD" And ItrInvalidMsg = True Then
            ' The form number is passed without its prefix, so "FORM4" gives "4". msg_param and
            ' ITR_Msg_Style come back by reference.
            first_wrong_field = itr_form_validation_new(Trim(Replace(frmforms_form_name, "FORM", "", 1, -1, CompareMethod.Text)), msg_param, ITR_Msg_Style)
            If first_wrong_field <> "" Then
                first_wrong_field = "ITR" & first_wrong_field
            End If

            If UCase(Trim(ITR_Msg_Style)) = "ALLOWWITHWARNING" Then
                ' Clearing msg_param makes the later branches treat an allowed warning as if no
                ' validation message existed.
                msg_param = ""
            End If

        End If

        ' The confirmation dialogs are skipped during export and when ref_table_name is empty.
        If fromExportBtn = 0 Then
            If ref_table_name <> "" Then
                Dim GivenITRform As String
                Dim CurrentITRForm As String
                Dim formname_alreadyentered As String
                GivenITRform = itr_alreadyentered
                CurrentITRForm = Trim(frmforms_form_name)
                If GivenITRform = "" Then
                    If msg_param <> "" Then
                        If ShowEnterDetailsMsg = 1 Then
                            msg = "484"
                            Msg_Style = "message_ret | Trim"
                        Else
                            msg = "479"
                            Msg_Style = "message | Trim"
                        End If
                        ' A result of 7 cancels the entry. Otherwise the form number is remembered
                        ' so the same warning is not repeated for this form.
                        If MsgWelrezo(msg, Msg_Style, msg_param & "|" & Trim(Replace(CurrentITRForm, "Form", "", 1, -1, CompareMethod.Text)), "") = 7 Then
                            ShowEnterDetailsMsg = 0
                            Exit Sub
                        End If
                        msg_alreadygivenfor = Trim(Replace(CurrentITRForm, "Form", "", 1, -1, CompareMethod.Text))
                    End If
                Else
                    ' A switch to another ITR form is confirmed with message 480 when validation
                    ' found nothing, or 481 when it also reported a message.
                    If DataLossOnITRswitch(GivenITRform, CurrentITRForm) Then
                        If msg_param = "" Then

                            msg = "480"
                            Msg_Style = "Trim1|Trim2"
                            If MsgWelrezo(msg, Msg_Style, Trim(Replace(CurrentITRForm, "Form", "", 1, -1, CompareMethod.Text)) & "|" & Trim(Replace(GivenITRform, "Form", "", 1, -1, CompareMethod.Text)), "") = 7 Then
                                Exit Sub
                            End If
                        Else
                            Msg_Style = "481"
                            msg = "Trim1 | Trim2 | message"
                            If MsgWelrezo(Msg_Style, msg, Trim(Replace(CurrentITRForm, "Form", "", 1, -1, CompareMethod.Text)) & "|" & Trim(Replace(GivenITRform, "Form", "", 1, -1, CompareMethod.Text)) & "|" & msg_param, "") = 7 Then
                                Exit Sub
                            End If
                            msg_alreadygivenfor = Trim(Replace(CurrentITRForm, "Form", "", 1, -1, CompareMethod.Text))
                        End If
                    Else
                        If msg_param <> "" Then
                            ' msg_alreadygivenfor keeps the validation warning from repeating for
                            ' the same form across clicks.
                            If msg_alreadygivenfor <> Trim(Replace(CurrentITRForm, "Form", "", 1, -1, CompareMethod.Text)) Then

                                Msg_Style = "479"
                                msg = "message | Trim"
                                If MsgWelrezo(Msg_Style, msg, msg_param & "|" & Trim(Replace(CurrentITRForm, "Form", "", 1, -1, CompareMethod.Text)), "") = 7 Then
                                    Exit Sub
                                End If
                                msg_alreadygivenfor = Trim(Replace(CurrentITRForm, "Form", "", 1, -1, CompareMethod.Text))
                            End If
                        End If
                    End If

                    ' On an actual form change, the remembered warning is cleared if there is no
                    ' new message. Cell (5,17) of msfg1 is then rewritten through
                    ' GetOrSetArgValue, using a %S%…%M% marker built from the earlier form's name
                    ' and %E%.
                    If UCase(CurrentITRForm) <> UCase(GivenITRform) Then
                        setflags_forfile_edit(False)
                        If msg_param = "" Then
                            msg_alreadygivenfor = ""
                        End If

                        formname_alreadyentered = get_FormName_ForWarningDeletion(GivenITRform)
                        msfg1.set_TextMatrix(5, 17, GetOrSetArgValue(UCase(msfg1.get_TextMatrix(5, 17)), "%S%" & UCase(formname_alreadyentered) & "%M%", "%E%", "", True, ""))
                    End If
                End If
            End If
        End If

        ' Switching to a different ITR form unchecks the Show All box at index 1.
        If UCase(frmforms_form_name) <> "FORM3CD" And UCase(itr_alreadyentered) <> UCase(frmforms_form_name) Then chkShowAll(1).CheckState = System.Windows.Forms.CheckState.Unchecked

1:      get_Permanent_info(MDIItax.MSFG_Pinfo)

        ' fbtflag becomes 11 only when the routine reaches its end without an early exit.
        fbtflag = 11
        Exit Sub
' The logged text is the error description, ten spaces, and the routine name.
ERR1:   msglog(Err.Description & Space(10) & "form1_type_forms_enterdetails", False, True)
    End Sub


End Class
