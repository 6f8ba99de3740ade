' Validates the main form's data entry in one of two modes, chosen by fullmode. In grid mode it
' checks the value being edited in the selected row of msfg1 against a type code taken from that
' row. In the other mode it checks the header text boxes (date of birth, the txtname identifiers,
' filing date, pincode, locality, post office) and then the head selection combo boxes. Dates are
' parsed by datevalidity and confirmed by CommonObj.is_date_fromDLL before any range test, and
' most ranges are anchored on a year taken from the text before the first "-" (grid header cell
' 0,3 or txtname(2)). A rejected value either raises a numbered message and returns focus with the
' text selected, or is silently cleared when the grid editor is hidden; accepted values are
' normalised and written back to the controls or into the tagged string in grid cell 8,17.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class frmmain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True when the checked input is accepted. The function value starts as False, so
    ''' every Exit Function reached before inputvalidations is assigned reports rejection. In the
    ''' visible-editor date branch this means a rejected date returns False.
    ''' </summary>
    Public Function inputvalidations() As Boolean
        Dim aty As Boolean
        Dim senflag As Byte
        Dim child_field_name As String
        Dim newdate, dob_str, param1, crossmsg, m, gstin As String
        Dim len_str As Integer
        Dim v1, q, Formulaparam, x, strmaterialdate, userinputstr As String
        Dim fin_year As Integer
        Dim j, errnumberstorel As Byte
        Dim q1, locality, postoff As String

        ' Any run-time error jumps to L3, which logs it and leaves whatever value inputvalidations
        ' already held. This includes the error Mid raises when a year text has no "-" and the
        ' computed length becomes -1.
        On Error GoTo L3
        If fullmode = True Then
            ' The type code is built from columns 11 and 15 of the selected row. Below, only its
            ' first letter (D for dates; M, N or B for the other checks) is examined, plus the
            ' second letter for dates.
            param1 = checkfordatavalidity(VB.Trim(msfg1.TextMatrix(rowsel, 11)), VB.Trim(msfg1.TextMatrix(rowsel, 15)), -1)
            ' Visible editor: each failure shows a numbered message and puts the caret back in
            ' txtinput with all its text selected, so the user can retype.
            If Mid(VB.Trim(param1), 1, 1) = "D" And txtinput.Visible = True Then
                j = False
                errnumberstorel = False
                ' datevalidity turns the typed text into a date string, and is_date_fromDLL
                ' decides whether it is a real date. An unparseable entry is reported only when
                ' the grid cell text is not blank.
                newdate = datevalidity(Trim(txtinput.Text), j, errnumberstorel)
                If CBool(CommonObj.is_date_fromDLL(newdate) = False And VB.Trim(msfg1.Text) <> "") Then
                    MsgWelrezo("998", "", "", "")
                    txtinput.Visible = True
                    txtinput.BringToFront()
                    txtinput.Focus()
                    txtinput.SelectionStart = 0
                    txtinput.SelectionLength = Len(txtinput.Text)
                    Exit Function
                ElseIf newdate <> "" Then
                    ' The base year is the text before the first "-" in header cell 0,3, so a
                    ' header of 2024-25 gives "2024". The DateSerial calls below convert this text
                    ' implicitly because Option Strict is off.
                    userinputstr = Mid(msfg1.TextMatrix(0, 3), 1, InStr(1, msfg1.TextMatrix(0, 3), "-", CompareMethod.Binary) - 1)
                    If Mid(Trim(param1), 1, 2) = "DS" Then
                        ' DS: the date must be on or after 1 April of the base year, e.g. on or
                        ' after 1-Apr-2024 for a 2024 base.
                        If CDate(newdate) < DateSerial(userinputstr, 4, 1) Then
                            ' The message appears only when GetMsg_SpacesCol returns an empty
                            ' string; the refocus below happens either way.
                            If GetMsg_SpacesCol(msfg1, True, "", "") = "" Then
                                MsgWelrezo("142", "year1", userinputstr, "")
                            End If
                            txtinput.Visible = True
                            txtinput.BringToFront()
                            txtinput.Focus()
                            txtinput.SelectionStart = 0
                            txtinput.SelectionLength = Len(txtinput.Text)
                            Exit Function
                        End If
                    ElseIf Mid(Trim(param1), 1, 2) = "DU" Then
                        ' DU has two windows. The strict one runs from 1 April of the year before
                        ' the base to 31 March of the base year (1-Apr-2023 to 31-Mar-2024 for
                        ' 2024). Dates outside it but no later than 2 April of the base year (1 or
                        ' 2 April 2024) are still accepted, with message 507 shown only when
                        ' changeflag is set.
                        If CDate(newdate) < DateSerial(userinputstr - 1, 4, 1) Or CDate(newdate) > DateSerial(userinputstr, 3, 31) Then
                            If CDate(newdate) < DateSerial(userinputstr - 1, 4, 1) Or CDate(newdate) > DateSerial(userinputstr, 4, 2) Then
                                If GetMsg_SpacesCol(msfg1, True, "", "") = "" Then
                                    MsgWelrezo("143", "y-1 | y", userinputstr - 1 & "|" & userinputstr, "")
                                End If
                                txtinput.Visible = True
                                txtinput.BringToFront()
                                txtinput.Focus()
                                txtinput.SelectionStart = 0
                                txtinput.SelectionLength = Len(txtinput.Text)
                                Exit Function
                            Else
                                If changeflag = True Then
                                    If GetMsg_SpacesCol(msfg1, True, "", "") = "" Then
                                        MsgWelrezo("507", "y-1 | y", userinputstr - 1 & "|" & userinputstr, "")
                                    End If
                                End If
                            End If
                        End If
                    ElseIf Mid(Trim(param1), 1, 2) = "DV" Then
                        ' DV accepts 1 April of the previous year through 30 April of the base
                        ' year, i.e. 1-Apr-2023 to 30-Apr-2024 for a 2024 base.
                        If CDate(newdate) < DateSerial(userinputstr - 1, 4, 1) Or CDate(newdate) > DateSerial(userinputstr, 4, 30) Then
                            If GetMsg_SpacesCol(msfg1, True, "", "") = "" Then
                                MsgWelrezo("144", "", "", "")
                            End If
                            txtinput.Visible = True
                            txtinput.BringToFront()
                            txtinput.Focus()
                            txtinput.SelectionStart = 0
                            txtinput.SelectionLength = Len(txtinput.Text)
                            Exit Function
                        End If
                    ElseIf Mid(Trim(param1), 1, 2) = "DX" Then
                        ' DX accepts only April and May of the base year: 1-Apr-2024 to
                        ' 31-May-2024 for 2024.
                        If CDate(newdate) < DateSerial(userinputstr, 4, 1) Or CDate(newdate) > DateSerial(userinputstr, 5, 31) Then
                            If GetMsg_SpacesCol(msfg1, True, "", "") = "" Then
                                MsgWelrezo("145", "y", userinputstr, "")
                            End If
                            txtinput.Focus()
                            txtinput.SelectionStart = 0
                            txtinput.SelectionLength = Len(txtinput.Text)
                            Exit Function
                        End If

                    ElseIf Mid(Trim(param1), 1, 2) = "DY" Then  ' format should be dd-mm-yy

                        ' DY rejects any date before 1 June of the base year; an accepted date is
                        ' reformatted to the two-digit-year pattern noted above.
                        If CDate(newdate) < DateSerial(userinputstr, 6, 1) Then
                            If GetMsg_SpacesCol(msfg1, True, "", "") = "" Then
                                MsgWelrezo("146", "year1", userinputstr, "")
                            End If
                            txtinput.Focus()
                            txtinput.SelectionStart = 0
                            txtinput.SelectionLength = Len(txtinput.Text)
                            Exit Function
                        Else
                            newdate = VB6.Format(newdate, "dd-mm-yy")
                        End If

                    ElseIf Mid(Trim(param1), 1, 2) = "DC" Then
                        ' DC accepts exactly one April-to-March year ending in the base year:
                        ' 1-Apr-2023 to 31-Mar-2024 for 2024.
                        If CDate(newdate) < DateSerial(userinputstr - 1, 4, 1) Or CDate(newdate) > DateSerial(userinputstr, 3, 31) Then
                            If GetMsg_SpacesCol(msfg1, True, "", "") = "" Then
                                MsgWelrezo("143", "y-1 | y", userinputstr - 1 & "|" & userinputstr, "")
                            End If
                            txtinput.Visible = True
                            txtinput.BringToFront()
                            txtinput.Focus()
                            txtinput.SelectionStart = 0
                            txtinput.SelectionLength = Len(txtinput.Text)
                            Exit Function
                        End If
                    ElseIf Mid(Trim(param1), 1, 2) = "DQ" Then
                        ' DQ first rejects any year up to and including 1900, then leaves the
                        ' upper bound to CheckDateWithinMaxlimit. Its last argument is False here
                        ' for the visible editor and True in the hidden-editor branch.
                        If Year(CDate(newdate)) <= 1900 Then
                            MsgWelrezo("148", "", "", "")
                            txtinput.Visible = True
                            txtinput.BringToFront()
                            txtinput.Focus()
                            txtinput.SelectionStart = 0
                            txtinput.SelectionLength = Len(txtinput.Text)
                            Exit Function
                        Else
                            If CheckDateWithinMaxlimit(msfg1, param1, newdate, "", False) = False Then
                                txtinput.Visible = True
                                txtinput.BringToFront()
                                txtinput.Focus()
                                txtinput.SelectionStart = 0
                                txtinput.SelectionLength = Len(txtinput.Text)
                                Exit Function
                            End If
                        End If
                    ElseIf Mid(Trim(param1), 1, 2) = "DB" Then
                        ' DB works like DQ with a lower floor: years up to 1000 are rejected with
                        ' message 1088.
                        If Year(CDate(newdate)) <= 1000 Then
                            MsgWelrezo("1088", "", "", "")
                            txtinput.Visible = True
                            txtinput.BringToFront()
                            txtinput.Focus()
                            txtinput.SelectionStart = 0
                            txtinput.SelectionLength = Len(txtinput.Text)
                            Exit Function
                        Else
                            If CheckDateWithinMaxlimit(msfg1, param1, newdate, "", False) = False Then
                                txtinput.Visible = True
                                txtinput.BringToFront()
                                txtinput.Focus()
                                txtinput.SelectionStart = 0
                                txtinput.SelectionLength = Len(txtinput.Text)
                                Exit Function
                            End If
                        End If
                    ElseIf Mid(Trim(param1), 1, 2) = "DZ" Then
                        ' DZ spans two April-to-March years around the base year: 1-Apr-2023 to
                        ' 31-Mar-2025 for 2024.
                        If (CDate(newdate) < DateSerial(userinputstr - 1, 4, 1) Or CDate(newdate) > DateSerial(userinputstr + 1, 3, 31)) Then
                            If GetMsg_SpacesCol(msfg1, True, "", "") = "" Then
                                MsgWelrezo("149", "y-1 | y+1", userinputstr - 1 & "|" & userinputstr + 1, "")
                            End If
                            txtinput.Visible = True
                            txtinput.BringToFront()
                            txtinput.Focus()
                            With txtinput
                                .SelectionStart = 0
                                .SelectionLength = Len(.Text)
                            End With
                            Exit Function
                        End If
                    ElseIf Mid(Trim(param1), 1, 2) = "DW" Or Mid(Trim(param1), 1, 2) = "DE" Then ' special case for handling material dates for material changes whose ay year >=2008 validations not to be allowed
                        ' DW and DE take their year from txtname(2) instead of the grid header and
                        ' subtract one. For 2024-25 the floor becomes 1-Apr-2023, and message 1509
                        ' names 2023.
                        strmaterialdate = Val(Mid(txtname(2).Text, 1, InStr(1, txtname(2).Text, "-", CompareMethod.Binary) - 1)) - 1
                        If CDate(newdate) < CDate("1-Apr-" & strmaterialdate) Then
                            If GetMsg_SpacesCol(msfg1, True, "", "") = "" Then
                                MsgWelrezo("1509", "year1", strmaterialdate, "")
                            End If
                            txtinput.Visible = True
                            txtinput.BringToFront()
                            txtinput.Focus()
                            txtinput.SelectionStart = 0
                            txtinput.SelectionLength = Len(txtinput.Text)
                            Exit Function
                        End If
                    End If
                End If
            ElseIf Mid(Trim(param1), 1, 1) = "D" And txtinput.Visible = False Then
                ' This is assigned before the checks, so every early exit in this branch still
                ' reports True to the caller. Only the emptied txtinput shows that the date was
                ' rejected.
                inputvalidations = True
                errnumberstorel = False
                j = False
                newdate = datevalidity(Trim(txtinput.Text), errnumberstorel, j)

                ' A non-blank grid cell whose entry does not parse as a date has its editor text
                ' cleared here.
                If CBool(CommonObj.is_date_fromDLL(newdate) = False And VB.Trim(msfg1.Text) <> "") Then
                    txtinput.Text = ""
                    Exit Function
                ElseIf newdate <> "" Then
                    userinputstr = Mid(msfg1.TextMatrix(0, 3), 1, InStr(1, msfg1.TextMatrix(0, 3), "-", CompareMethod.Binary) - 1)
                    If Mid(Trim(param1), 1, 2) = "DS" Then
                        If CDate(newdate) < DateSerial(userinputstr, 4, 1) Then
                            txtinput.Text = ""
                            Exit Function
                        End If
                    ElseIf Mid(Trim(param1), 1, 2) = "DU" Then
                        ' Unlike the visible branch, DU here uses only the wider window, from 1
                        ' April of the previous year to 2 April of the base year.
                        If CDate(newdate) < DateSerial(userinputstr - 1, 4, 1) Or CDate(newdate) > DateSerial(userinputstr, 4, 2) Then
                            txtinput.Text = ""
                            Exit Function
                        End If
                    ElseIf Mid(Trim(param1), 1, 2) = "DV" Then
                        If CDate(newdate) < DateSerial(userinputstr - 1, 4, 1) Or CDate(newdate) > DateSerial(userinputstr, 4, 30) Then
                            txtinput.Text = ""
                            Exit Function
                        End If
                    ElseIf Mid(Trim(param1), 1, 2) = "DX" Then
                        If CDate(newdate) < DateSerial(userinputstr, 4, 1) Or CDate(newdate) > DateSerial(userinputstr, 5, 31) Then
                            txtinput.Text = ""
                            Exit Function
                        End If

                    ElseIf Mid(Trim(param1), 1, 2) = "DY" Then
                        If CDate(newdate) < DateSerial(userinputstr, 6, 1) Then
                            txtinput.Text = ""
                            Exit Function
                        Else
                            newdate = VB6.Format(newdate, "dd-mm-yy")
                        End If
                    ElseIf Mid(Trim(param1), 1, 2) = "DC" Then
                        If CDate(newdate) < DateSerial(userinputstr - 1, 4, 1) Or CDate(newdate) > DateSerial(userinputstr, 3, 31) Then
                            txtinput.Text = ""
                            Exit Function
                        End If
                    ElseIf Mid(Trim(param1), 1, 2) = "DQ" Then
                        If Year(CDate(newdate)) <= 1900 Then
                            txtinput.Text = ""
                            Exit Function
                        Else
                            If CheckDateWithinMaxlimit(msfg1, param1, newdate, "", True) = False Then
                                txtinput.Text = ""
                                Exit Function
                            End If
                        End If
                    ElseIf Mid(Trim(param1), 1, 2) = "DB" Then
                        If Year(CDate(newdate)) <= 1000 Then
                            txtinput.Text = ""
                            Exit Function
                        Else
                            If CheckDateWithinMaxlimit(msfg1, param1, newdate, "", True) = False Then
                                txtinput.Text = ""
                                Exit Function
                            End If
                        End If

                    ElseIf Mid(Trim(param1), 1, 2) = "DZ" Then
                        If (CDate(newdate) < DateSerial(userinputstr - 1, 4, 1) Or CDate(newdate) > DateSerial(userinputstr + 1, 3, 31)) Then
                            txtinput.Text = ""
                            Exit Function
                        End If
                    ElseIf Mid(Trim(param1), 1, 2) = "DW" Or Mid(Trim(param1), 1, 2) = "DE" Then ' special case for handling material dates for material changes whose ay year >=2008 validations not to be allowed

                        strmaterialdate = Val(Mid(txtname(2).Text, 1, InStr(1, txtname(2).Text, "-", CompareMethod.Binary) - 1)) - 1
                        If CDate(newdate) < CDate("1-Apr-" & strmaterialdate) Then
                            txtinput.Text = ""
                            Exit Function
                        End If
                    End If
                End If

            ElseIf (Mid(Trim(param1), 1, 1) = "M" OrElse Mid(Trim(param1), 1, 1) = "N" OrElse Mid(Trim(param1), 1, 1) = "B") AndAlso txtinput.Visible Then
                m = common_MNJK_validation(msfg1, param1, (txtinput.Text), txtinput)
                If m <> "" Then
                    If txtinput.Visible = True Then
                        MsgBoxvb6(m, MsgBoxStyle.Information, Nothing)
                    End If
                    ' On rejection both the editor and the grid cell are emptied before any
                    ' dependent formula is recomputed, so the recalculation sees the blank value.
                    txtinput.Text = ""
                    msfg1.set_TextMatrix((rowsel), (colsel), "")
                    'Chk if formula present for cell
                    ChkIfCellFormulaPrsnt("", msfg1, rowsel, colsel, True)

                    If changeflag = True Then
                        ' Processformula_calledproc names this function only for the duration of
                        ' the processformula call and is reset right after it.
                        Processformula_calledproc = "inputvalidations"
                        processformula(msfg1, rowsel, False, False, False, False, False, False, "", 0)
                        Processformula_calledproc = ""
                    End If
                End If
                ' This runs whether or not the value was rejected. The editor text is copied into
                ' txtdummy, evaluated by evalrs, formatted by currformat with the same type code,
                ' and written into the selected cell.
                txtdummy.Text = txtinput.Text
                evalrs(txtdummy)
                txtdummy.Text = currformat((txtdummy.Text), True, param1, False, False)
                msfg1.set_TextMatrix((rowsel), (colsel), txtdummy.Text)

            End If
            ' Grid mode ends here with True unless a visible-editor date check exited earlier.
            Return True
        Else  '' for part A below code is for validations on assessee, pan, filing date, header names etc

            ' Header mode handles the fields in a fixed order: date of birth in txtname(3), the
            ' txtname(6) identifier, txtname(11), filing date, pincode, locality and post office,
            ' txtname 9, 14, 15 and 16, and finally the head combos. Most failures end the run at
            ' once.
            ValidateOnAssesseeNameEdit()

            errnumberstorel = False
            j = False
            newdate = datevalidity(Trim(txtname(3).Text), errnumberstorel, j)
            If CommonObj.is_date_fromDLL(newdate) = True Then
                ' aty marks a date whose year should be forced into the 1900s. It is set either
                ' when the parsed year is below 100 and the status is INDIVIDUAL, or when the
                ' number read from the last four typed characters is at least the current year.
                If Val(Mid(newdate, InStrRev(newdate, "-", -1, CompareMethod.Binary) + 1)) < 100 Then
                    If VB.UCase(VB.Trim(select_status)) = "INDIVIDUAL" Then
                        aty = True
                    End If
                ElseIf Val(Mid(txtname(3).Text, Len(txtname(3).Text) - 3)) >= Mid(CStr(Year(Today())), (Len(Year(Today())) - 3)) Then
                    aty = True
                End If
                If aty = True And Val(Mid(txtname(3).Text, Len(txtname(3).Text) - 3)) <> Year(CDate(newdate)) Then
                    ' The last four characters of the date string are replaced by "19" plus its
                    ' last two digits, so a parsed 05-Jun-0045 becomes 05-Jun-1945. The result is
                    ' shown back in txtname(3).
                    newdate = Mid(newdate, 1, Len(newdate) - 4) & "19" & Mid(newdate, (Len(newdate) - 1))
                    txtname(3).Text = newdate
                End If
            End If
            ' A non-blank entry that is still not a date is rejected with message 998. A blank
            ' entry instead clears the senior citizen state.
            If CommonObj.is_date_fromDLL(newdate) = False Then
                If VB.Trim(txtname(3).Text) <> "" Then
                    MsgWelrezo("998", "", "", "")
                    txtname(3).Focus()
                    txtname(3).SelectionStart = 0
                    txtname(3).SelectionLength = Len(txtname(3).Text)
                    Return False
                Else
                    ' senflag records whether the box was ticked before it is cleared, so the
                    ' formula process below runs only when the untick actually changed something.
                    If chkSenior_new(1).CheckState = CheckState.Checked Then
                        senflag = 1
                    End If
                    ' sen_flag is held False only while chkSenior_new(1) is unchecked in code, and
                    ' is set True again immediately afterwards.
                    sen_flag = False
                    chkSenior_new(1).CheckState = System.Windows.Forms.CheckState.Unchecked
                    sen_flag = True
                    ' ChkandCallProcessIndexes runs only when CheckISActiveControl reports
                    ' txtname(3) as the active text box.
                    If CheckISActiveControl(Me, "TextBox", txtname(3).Name, 3) Then ''03.08.2017
                        ChkandCallProcessIndexes("DOB", True, "", False) ''03.08.2017
                    End If
                    If senflag = 1 Then
                        SeniorCitizendAutoclick__Formulaprocess()
                    End If
                    fraSenior.Enabled = True
                End If
            ElseIf (DateDiff(DateInterval.Day, CDate(VB6.Format(newdate, "dd-mmm-yyyy")), CDate(VB6.Format(VB.Today, "dd-mmm-yyyy"))) <= 0) And (Val(Mid(newdate, InStrRev(newdate, "-", -1, CompareMethod.Binary) + 1)) >= 1900) Then
                MsgWelrezo("546", "Caption", (Label1(5).Text), "")
                txtname(3).SelectionStart = 0
                txtname(3).SelectionLength = Len(txtname(3).Text)
                txtname(3).Focus()
                Return False

            Else
                txtname(3).Text = newdate
                ' For an accepted date, the first four characters of txtname(2) give the year,
                ' e.g. 2024 from 2024-25. 31 March of that year (31-Mar-2024) is the reference
                ' date passed with the date of birth to select_chkSenior_basedon_DOB.
                fin_year = CInt(Val(Mid(Trim(txtname(2).Text), 1, 4)))
                newdate = VB6.Format(DateSerial(fin_year, 3, 31), "dd-mmm-yyyy")
                errnumberstorel = False
                j = False
                dob_str = datevalidity(Trim(txtname(3).Text), errnumberstorel, j)
                If CheckISActiveControl(Me, "TextBox", txtname(3).Name, 3) Then ''03.08.2017
                    ChkandCallProcessIndexes("DOB", True, "", False) ''03.08.2017
                End If
                select_chkSenior_basedon_DOB(Me, newdate, dob_str, "", "", True)
            End If
            If VB.Trim(txtname(6).Text) <> "" Then
                ' The txtname(6) value is stripped of spaces and re-spaced as blocks of five, four
                ' and one characters. For example, ABCDE1234F becomes "ABCDE 1234 F", which is
                ' twelve characters long.
                param1 = VB.Replace(txtname(6).Text, " ", "")
                q = Mid(param1, 1, 5)
                Formulaparam = Mid(param1, 6, 4)
                x = Mid(param1, 10, 1)
                txtname(6).Text = q & " " & Formulaparam & " " & x
                param1 = Trim(txtname(6).Text)
                len_str = Len(param1)
                ' Any digit among the first five characters fails with message 995, and only that
                ' five-character block is selected.
                If IsNumeric(Mid(param1, 1, 1)) = True Or IsNumeric(Mid(param1, 2, 1)) = True Or IsNumeric(Mid(param1, 3, 1)) = True Or IsNumeric(Mid(param1, 4, 1)) = True Or IsNumeric(Mid(param1, 5, 1)) = True Then
                    MsgWelrezo("995", "", "", "")
                    txtname(6).SelectionStart = 0
                    txtname(6).SelectionLength = Len(q)
                    txtname(6).Focus()
                    ' Leaving here returns False, because header mode assigns inputvalidations
                    ' only once the filing date is accepted.
                    Exit Function
                Else
                    If VB.Trim(txtname(6).Text) = "" Then
                        Exit Function
                    Else
                        ' Fewer than twelve characters after re-spacing means fewer than ten were
                        ' typed, which fails with message 996.
                        If len_str < 12 Then
                            MsgWelrezo("996", "", "", "")
                            txtname(6).SelectionStart = 0
                            txtname(6).SelectionLength = len_str
                            txtname(6).Focus()
                            Exit Function
                        Else
                            ' The accepted shape is a non-numeric first block, a numeric middle
                            ' block and a non-numeric last character, stored upper-cased. On
                            ' failure the selection starts at 11, the position of the last
                            ' character.
                            If (Not (IsNumeric(q)) And IsNumeric(Formulaparam) = True And Not IsNumeric(x)) Then
                                txtname(6).Text = UCase(q & " " & Formulaparam & " " & x)
                            Else
                                MsgWelrezo("996", "", "", "")
                                txtname(6).SelectionStart = 11
                                txtname(6).SelectionLength = len_str
                                txtname(6).Focus()
                                Exit Function
                            End If
                        End If
                    End If
                End If
            End If

            If VB.Trim(txtname(11).Text) <> "" Then
                ' Spaces are removed and the text upper-cased for the check only; the field keeps
                ' what was typed.
                param1 = UCase(VB.Trim(VB.Replace(txtname(11).Text, " ", "")))


                ' The formula yields D or C depending on a value read with GETVALF, or an empty
                ' string otherwise. That result becomes the code TD, TC or TZ passed to
                ' special_lostfocus_validations.
                crossmsg = get_result_from_formula(msfg1, "[IF([GETVALF(@0.08.00.00.00.00IN19)]=Tax Deductor)?D:[IF([GETVALF(@0.08.00.00.00.00IN19)]=Tax Collector)?C:]]")

                If VB.Trim(crossmsg) = "" Then
                    child_field_name = "letter 'Z'"
                    crossmsg = "TZ"
                Else
                    child_field_name = "letter '" & crossmsg & "'"
                    crossmsg = "T" & crossmsg
                End If

                ' A non-empty result from special_lostfocus_validations is an error text. It is
                ' shown through message 1621 with the whole field selected, and the run returns
                ' False.
                q1 = special_lostfocus_validations(msfg1, param1, crossmsg, True, True, "", 1, False) ' 10.04.2018 v1.0.3 GSTR GST
                If VB.Trim(q1) <> "" Then
                    MsgWelrezo("1621", "Chrstr", q1, "")
                    len_str = Len(VB.Trim(txtname(11).Text))
                    txtname(11).SelectionStart = 0
                    txtname(11).SelectionLength = len_str
                    txtname(11).Focus()
                    Return False

                End If
                ' GSTINStrBeforeEdit holds a three-character prefix before the stored text, so Mid
                ' from position 4 recovers the earlier value. The comparisons below ignore spaces
                ' and case.
                gstin = Mid(GSTINStrBeforeEdit, 4)
                gstin = UCase(VB.Trim(VB.Replace(gstin, " ", "")))
                ' The stored earlier value is replaced when the text has changed, but gstin still
                ' holds the old value. The rename below therefore receives the value from before
                ' the edit, and is skipped when there was no earlier value.
                If gstin <> UCase(VB.Trim(VB.Replace(txtname(11).Text, " ", ""))) Then
                    GSTINStrBeforeEdit = "$%$" & txtname(11).Text
                End If
                If Trim(gstin) <> "" And gstin <> UCase(VB.Trim(VB.Replace(txtname(11).Text, " ", ""))) Then
                    RenameGSTINFolder_OnChange(gstin)
                End If

            End If

            If VB.Trim(txtfildate.Text) <> "" Then
                errnumberstorel = False
                j = False
                ' A non-blank filing date must parse and fall on or after 1 April of the year
                ' before the first part of txtname(2). For 2024-25 the floor is 1-Apr-2023, and
                ' message 522 names 2023.
                newdate = datevalidity(VB.Trim(txtfildate.Text), errnumberstorel, j)
                If CommonObj.is_date_fromDLL(newdate) = False Then
                    MsgWelrezo("998", "", "", "")

                    txtfildate.Focus()
                    txtfildate.SelectionStart = 0
                    txtfildate.SelectionLength = Len(txtfildate.Text)
                    Return False
                Else
                    userinputstr = Val(Mid(txtname(2).Text, 1, InStr(1, txtname(2).Text, "-", CompareMethod.Binary) - 1)) - 1
                    If CDate(newdate) < CDate("1-Apr-" & userinputstr) Then

                        MsgWelrezo("522", "year1", userinputstr, "")
                        txtfildate.Focus()
                        txtfildate.SelectionStart = 0
                        txtfildate.SelectionLength = Len(txtfildate.Text)
                        Exit Function
                    Else
                        txtfildate.Text = newdate
                        ' This is the first point in header mode where the result becomes True;
                        ' later checks can still return False.
                        inputvalidations = True
                        If CheckISActiveControl(Me, "TextBox", txtfildate.Name, -1) Then ''03.08.2017
                            ChkandCallProcessIndexes("FILING_DATE", True, "", False) ''03.08.2017
                        End If
                    End If
                End If
            ElseIf VB.Trim(txtfildate.Text) = "" Then
                ' A blank filing date defaults to 1 April of the first part of txtname(2) when
                ' today is earlier than that day, and to today otherwise. For 2024-25, a run in
                ' March 2024 gives 01-Apr-2024.
                userinputstr = Mid(txtname(2).Text, 1, InStr(1, txtname(2).Text, "-", CompareMethod.Binary) - 1)
                If Today() < CDate("1-Apr-" & userinputstr) Then
                    txtfildate.Text = VB6.Format("1-Apr-" & userinputstr, "dd-mmm-yyyy")
                Else
                    txtfildate.Text = VB6.Format(Today(), "dd-mmm-yyyy")
                End If
                inputvalidations = True
                If CheckISActiveControl(Me, "TextBox", txtfildate.Name, -1) Then ''03.08.2017
                    ChkandCallProcessIndexes("FILING_DATE", True, "", False) ''03.08.2017
                End If
                ' This returns True at once, so with a blank filing date the pincode, locality,
                ' post office, txtname 9, 14, 15, 16 and head checks are skipped for this call.
                Exit Function
            End If

            ' Validations on pincode, locality and post office code
            If VB.Trim(txtname(8).Text) <> "" Then
                param1 = VB.Replace(txtname(8).Text, " ", "")
                ' ay_First_part is compared as text, which works digit by digit for four-digit
                ' years ("2049" sorts before "2050"). In this mode the pincode is validated only
                ' when it differs from the PINCODE value stored in grid cell 8,17, or when none is
                ' stored, and the accepted value is then written into that cell.
                If ay_First_part >= "2050" And GST_Software = 0 Then
                    v1 = GetOrSetArgValue(msfg1.TextMatrix(8, 17), "%S%PINCODE%M%", "%E%", "", False, "")

                    If VB.Trim(v1) <> VB.Trim(txtname(8).Text) Or VB.Trim(v1) = "" Then
                        q1 = special_lostfocus_validations(msfg1, param1, "G", True, True, "", 0, False) ' 10.04.2018 v1.0.3 GSTR GST
                        If q1 <> "" Then
                            MsgBoxvb6(q1, MsgBoxStyle.Information, "Welrezo")
                            txtname(8).Focus()
                            ' Focus returns to the pincode with nothing selected.
                            txtname(8).SelectionLength = 0
                            Return False
                        End If
                        msfg1.TextMatrix(8, 17) = GetOrSetArgValue(msfg1.TextMatrix(8, 17), "%S%PINCODE%M%", "%E%", "", True, txtname(8).Text)
                    End If
                Else
                    ' Outside that mode, every non-blank pincode is validated on each call and
                    ' nothing is stored in the grid.
                    q1 = special_lostfocus_validations(msfg1, param1, "G", True, True, "", 0, False) ' 10.04.2018 v1.0.3 GSTR GST
                    If q1 <> "" Then
                        MsgBoxvb6(q1, MsgBoxStyle.Information, "Welrezo")
                        txtname(8).Focus()
                        txtname(8).SelectionLength = 0
                        Return False
                    End If
                End If
            End If

            ' Locality and post office are kept in the same tagged string in cell 8,17. Each is
            ' written back only when it differs from the stored value, ignoring case, and
            ' validateinpincodedb accepts it; a rejection here does not stop the function.
            If ay_First_part >= "2050" And GST_Software = 0 Then

                If VB.Trim(txtname(22).Text) <> "" Then
                    locality = GetOrSetArgValue((msfg1.TextMatrix(8, 17)), "%S%LOCALITY%M%", "%E%", "", False, "")
                    If UCase(Trim(locality)) <> UCase(Trim(txtname(22).Text)) Then
                        If validateinpincodedb(22, 0) = True Then
                            msfg1.TextMatrix(8, 17) = GetOrSetArgValue(msfg1.TextMatrix(8, 17), "%S%LOCALITY%M%", "%E%", "", True, txtname(22).Text)
                        End If
                    End If
                End If

                If VB.Trim(txtname(21).Text) <> "" Then
                    postoff = GetOrSetArgValue((msfg1.TextMatrix(8, 17)), "%S%POSTOFC%M%", "%E%", "", False, "")
                    If UCase(Trim(postoff)) <> UCase(Trim(txtname(21).Text)) Then
                        If validateinpincodedb(21, 1) = True Then
                            msfg1.TextMatrix(8, 17) = GetOrSetArgValue(msfg1.TextMatrix(8, 17), "%S%POSTOFC%M%", "%E%", "", True, txtname(21).Text)
                        End If
                    End If
                End If
            End If
            If VB.Trim(txtname(9).Text) <> "" Then
                param1 = txtname(9).Text
                ' txtname(9) and txtname(14) share the check code "I". An error text from
                ' special_lostfocus_validations is shown as is and the run returns False.
                q1 = special_lostfocus_validations(msfg1, param1, "I", True, True, "", 0, False) ' 10.04.2018 v1.0.3 GSTR GST
                If q1 <> "" Then
                    MsgBoxvb6(q1, MsgBoxStyle.Information, "Welrezo")
                    txtname(9).Focus()
                    txtname(9).SelectionLength = 0
                    Return False
                End If
            End If

            'PAN No of Karta for  Cashflow 41
            If VB.Trim(txtname(14).Text) <> "" Then
                param1 = txtname(14).Text
                q1 = special_lostfocus_validations(msfg1, param1, "I", True, True, "", 0, False) ' 10.04.2018 v1.0.3 GSTR GST

                If q1 <> "" Then
                    MsgBoxvb6(q1, MsgBoxStyle.Information, "Welrezo")
                    txtname(14).Focus()
                    txtname(14).SelectionLength = 0
                    Return False
                End If
            End If

            If VB.Trim(txtname(15).Text) <> "" Then
                param1 = txtname(15).Text
                ' txtname(15) and txtname(16) use code "KS". Once accepted, each is evaluated with
                ' evalrs and reformatted by currformat with the same code.
                q1 = special_lostfocus_validations(msfg1, param1, "KS", True, True, "", 1, False) ' 10.04.2018 v1.0.3 GSTR GST, ''V1.0.2.1
                If q1 <> "" Then ''V1.0.2.0
                    MsgBoxvb6(q1, MsgBoxStyle.Information, "Welrezo GST")
                    len_str = Len(VB.Trim(txtname(15).Text))
                    txtname(15).SelectionStart = 0
                    txtname(15).SelectionLength = len_str
                    txtname(15).Focus()
                    Return False
                End If
                evalrs(txtname(15))
                txtname(15).Text = currformat((txtname(15).Text), True, "KS", False, False)
            End If

            If VB.Trim(txtname(16).Text) <> "" Then
                param1 = txtname(16).Text
                q1 = special_lostfocus_validations(msfg1, param1, "KS", True, True, "", 1, False) ' 10.04.2018 v1.0.3 GSTR GST, ''V1.0.2.1
                If q1 <> "" Then ''V1.0.2.0
                    MsgBoxvb6(q1, MsgBoxStyle.Information, "Welrezo GST")
                    len_str = Len(VB.Trim(txtname(16).Text))
                    txtname(16).SelectionStart = 0
                    txtname(16).SelectionLength = len_str
                    txtname(16).Focus()
                    Return False
                End If
                evalrs(txtname(16))
                txtname(16).Text = currformat((txtname(16).Text), True, "KS", False, False)
            End If


            ' This is set before the head checks so that passing all of them returns True. Each
            ' enabled combo goes to headsel with its previous value, a head name and the related
            ' head value, and the first False from headsel ends the run with False.
            inputvalidations = True

            If cmbArray(0).Enabled = True Then
                If headsel(cmbArray(0), oldvalueSalary, "SALARY", salaryhead.Value) = False Then
                    Return (False)
                End If
            End If

            ' Self-occupied and let-out property share househead, business and profession share
            ' businesshead, and long term and short term share capitalgainhead.
            If cmbArray(6).Enabled = True Then
                If headsel(cmbArray(6), oldvalueSelfOccupied, "SELFOCCUPIED", househead.Value) = False Then
                    Return (False)
                End If
            End If

            If cmbArray(1).Enabled = True Then
                If headsel(cmbArray(1), oldvalueLetout, "LETOUTPROPERTY", househead.Value) = False Then
                    Return (False)
                End If
            End If

            If cmbArray(2).Enabled = True Then
                If headsel(cmbArray(2), oldvalueBusiness, "BUSINESS", businesshead.Value) = False Then
                    Return (False)
                End If
            End If

            If cmbArray(3).Enabled = True Then
                If headsel(cmbArray(3), oldvalueProfession, "PROFESSION", businesshead.Value) = False Then
                    Return (False)
                End If
            End If

            If cmbArray(4).Enabled = True Then
                If headsel(cmbArray(4), oldvalueLongterm, "LONGTERM", capitalgainhead.Value) = False Then
                    Return (False)
                End If
            End If
            If cmbArray(5).Enabled = True Then
                If headsel(cmbArray(5), oldvalueShortterm, "SHORTTERM", capitalgainhead.Value) = False Then
                    Return (False)
                End If
            End If

        End If

        ' Normal completion ends here; the handler below is reached only through the On Error
        ' jump.
        Exit Function
L3:
        ' The error text is logged, padded with ten spaces and followed by the function name.
        ' Nothing resumes after this, so the return value is whatever had been assigned before the
        ' error.
        msglog(Err.Description & Space(10) & "inputvalidations", False, True)
    End Function
End Class
