' Helpers shared by the main forms: two routines walk a form's control tree recursively, one
' writing a formula result into a matching control and one adding an entry to matching list
' controls. The rest close an ADODB connection, strip a text box name, round-trip a Double through
' Decimal, decide an allow flag from a config value, restack buttons on frmmain and close MDIItax.
' Every routine catches its errors, logs them through msglog or SpecialErrorMsgLog and returns
' without rethrowing.
Partial Module modFunction3

    ''' <summary>
    ''' Walks frm's controls depth-first and writes into the first control whose name equals txt or
    ''' contains "_txt_", and with a non-empty Index also contains "_txt_" plus Val(Index), so txt
    ''' "Amt" with Index "2" accepts "_Amt_2_x". Ctrlfound is ByRef so a match deep in the tree
    ''' stops every outer loop; callers should pass False. The written text is the formula in column
    ''' 5 of row i of msfg.
    ''' </summary>
    Public Sub set_form_txt_new(ByRef frm As Object, ByRef msfg As AxwingridCAERPV1.Axwingrid, ByVal txt As String, ByVal Index As String, ByRef Ctrlfound As Boolean, ByVal i As Integer)

        On Error GoTo ErrHand:
        Dim j As Integer = 0
        Dim ctrs As System.Windows.Forms.Control
        For j = 0 To CType(frm.Controls.Count() - 1, Integer)
            If frm.Controls(j).Name = txt Or InStr(1, frm.Controls(j).Name, "_" & txt & "_", CompareMethod.Text) > 0 Then
                ' frow is reset on every name match, even when the Index test then fails.
                frow = 0
                If Index = "" Then
                    Ctrlfound = True
                Else
                    If InStr(1, frm.Controls(j).Name, "_" & txt & "_" & Val(Index), CompareMethod.Text) > 0 Then
                        Ctrlfound = True
                    End If
                End If
                If Ctrlfound = True Then

                    ' Only the listed special_sw_name values evaluate against frmfbt's grid when
                    ' specialFBT_flag is 1; every other case uses frmmain's grid.
                    If specialFBT_flag = 1 Then
                        If special_sw_name = "FBR" Or special_sw_name = "WTX" Or special_sw_name = "92E" Or special_sw_name = "GST" Or special_sw_name = "GSTANNUAL" Or Trim(UCase(special_sw_name)) = "GSTCOMPOSITION" Then
                            frm.Controls(j).Text = get_result_from_formula(frmfbt.msfg1, msfg.TextMatrix(i, 5))
                        Else
                            frm.Controls(j).Text = get_result_from_formula(frmmain.msfg1, msfg.TextMatrix(i, 5))
                        End If
                    Else
                        frm.Controls(j).Text = get_result_from_formula(frmmain.msfg1, msfg.TextMatrix(i, 5))
                    End If
                    Exit For
                End If
            End If
            ' Containers are searched after their own name test, and a match inside one ends the
            ' whole walk.
            ctrs = frm.controls(j)
            If ctrs.HasChildren Then
                set_form_txt_new(ctrs, msfg, txt, Index, Ctrlfound, i)
                If Ctrlfound = True Then Exit Sub
            End If
        Next

        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "set_form_txt_new", False, True)
    End Sub
    ''' <summary>
    ''' The target name is SubStr after its first underscore, so "cmb_State" targets "State"; with
    ''' no underscore InStr gives 0 and the whole string is used. Unlike set_form_txt_new, the walk
    ''' never stops early, so every matching list at any depth is updated.
    ''' </summary>
    Public Sub SetFormList_new(ByRef frmthis As Object, ByVal SubStr As String, ByVal fieldnamestr As String)

        On Error GoTo ErrHand:
        Dim j As Integer = 0
        Dim flag As Byte
        Dim i As Integer = 0
        Dim ctrs As System.Windows.Forms.Control
        For j = 0 To CType(frmthis.Controls.Count() - 1, Integer)
            If frmthis.Controls(j).Name = Mid(SubStr, InStr(1, SubStr, "_") + 1) Then
                flag = 0
                For i = 0 To CType(frmthis.Controls(j).items.count() - 1, Integer)
                    If frmthis.Controls(j).items(i) = fieldnamestr Then
                        flag = 1
                    End If
                Next
                ' Blank or already-present values are not added, so repeated calls do not
                ' duplicate entries.
                If flag = 0 And Trim(fieldnamestr) <> "" Then
                    frmthis.Controls(j).items.add(fieldnamestr)
                End If
                ' A list that holds exactly one entry gets it shown as its text.
                If frmthis.Controls(j).items.count() = 1 Then
                    frmthis.Controls(j).Text = frmthis.Controls(j).items(0)
                End If
            End If

            ctrs = frmthis.controls(j)
            If ctrs.HasChildren Then
                SetFormList_new(ctrs, SubStr, fieldnamestr)
            End If
        Next


        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "SetFormList_new", False, True)
    End Sub
    ''' <summary>
    ''' con is ByRef so SetNothing can clear the caller's variable; that happens in Finally, even
    ''' when Close raised.
    ''' </summary>
    Public Sub close_adodbconnection_common(ByRef con As ADODB.Connection, Optional ByVal SetNothing As Boolean = False)
        Try
            If Not con Is Nothing Then
                If con.State = ADODB.ObjectStateEnum.adStateOpen Then
                    con.Close()
                End If
            End If
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "close_adodbconnection_common", False, True)
        Finally
            If Not con Is Nothing AndAlso SetNothing Then
                con = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' A name starting with "_" loses that underscore and everything from its last underscore, so
    ''' "_Amount_3" gives "Amount". "_Amount" has no second underscore, Mid gets length -1 and
    ''' raises, and the handler returns the full name.
    ''' </summary>
    Public Function gettxtboxname(ByVal textbox As System.Windows.Forms.TextBox) As String
        On Error GoTo ErrHand:
        Dim txtName As String = textbox.Name
        If InStr(txtName, "_", CompareMethod.Text) = 1 Then
            txtName = Mid(txtName, 2)
            txtName = Mid(txtName, 1, InStrRev(txtName, "_", -1, CompareMethod.Text) - 1)
            Return txtName
        Else
            Return txtName
        End If
ErrHand:
        txtName = textbox.Name
        msglog(Err.Description & Space(10) & "gettxtboxname", False, True)
        Return txtName
    End Function
    ''' <summary>
    ''' The result is num passed through Decimal and back; a value Decimal cannot hold, such as
    ''' infinity, NaN or beyond its range, is logged and returned unchanged.
    ''' </summary>
    Public Function Convert_to_cdec(ByRef num As Double) As Double
        On Error GoTo ErrHand:
        Dim tmp_num As Double
        tmp_num = num
        Return CDec(num)
ErrHand:
        SpecialErrorMsgLog(Err.Description(), "Convert_to_cdec", "num:=" & num, Nothing, True, False)
        Return tmp_num
    End Function

    ''' <summary>
    ''' BLOCKALL gives False and UNBLOCKALL gives True. A value containing "SLNOBASEDALLOW|" gives
    ''' True when frmmain.Label1(13) ends with one of the comma-separated entries after the first
    ''' "|": with "SLNOBASEDALLOW|12,45" and label "A0045", Mid("A0045", 4) is "45", a match.
    ''' Anything else, including an empty label, returns False.
    ''' </summary>
    Public Function Getvaluefromconfig() As Boolean
        Try
            Getvaluefromconfig = False
            Dim Values() As String = Nothing
            Dim strarray() As String = Nothing
            Dim str As String = frmmain.Label1(13).Text
            Dim j As Integer = 0
            Dim confstr As String = GetWebConfigValue("LINKED_TO_ANOTHER_ADHAAR")

            If UCase(Trim(confstr)) = "BLOCKALL" Then
                Getvaluefromconfig = False
                Exit Function
            ElseIf UCase(Trim(confstr)) = "UNBLOCKALL" Then
                Getvaluefromconfig = True
                Exit Function
            ElseIf InStr(1, UCase(Trim(confstr)), "SLNOBASEDALLOW|", CompareMethod.Text) > 0 Then
                If str = "" Then
                    Exit Function
                End If
                Values = Split(confstr, "|")
                If Values(1) <> "" Then
                    strarray = Split(Values(1), ",")
                    For j = LBound(strarray) To UBound(strarray)
                        ' A suffix longer than str cannot match and is skipped, since Mid would
                        ' start below 1 and raise.
                        If strarray(j) <> "" AndAlso Len(strarray(j)) <= Len(str) AndAlso strarray(j) = Mid(str, Len(str) - Len(strarray(j)) + 1) Then
                            Getvaluefromconfig = True
                            Exit Function
                        End If
                    Next
                End If
            End If

        Catch ex As Exception
            msglog(Err.Description & Space(10) & "Getvaluefromconfig", False, True)
        End Try
    End Function

    Public Sub hide_unhide_customer_goods_list()
        Try
            Dim hidevalue As Boolean
            ' Only the exact text "TAX DEDUCTOR", ignoring case and outer spaces, hides the first
            ' two buttons and labels.
            If UCase(Trim(frmmain.Label1(28).Text)) = "TAX DEDUCTOR" Then
                hidevalue = False
            Else
                hidevalue = True
            End If
            With frmmain
                ._Label1_25.Visible = hidevalue
                ._Label1_26.Visible = hidevalue
                .Command1(0).Visible = hidevalue
                .Command1(0).Enabled = hidevalue
                .Command1(1).Visible = hidevalue
                .Command1(1).Enabled = hidevalue
                ' Hidden slots are reused: labels 27 and 30 and buttons 2 and 3 move up to the
                ' tops of the hidden items.
                If Not hidevalue Then
                    ._Label1_27.Top = ._Label1_25.Top
                    ._Label1_30.Top = ._Label1_26.Top
                    .Command1(2).Top = .Command1(0).Top
                    .Command1(3).Top = .Command1(1).Top
                Else
                    ' The gap is the space below button 0 before button 1; with button 0 at 100,
                    ' height 30 and button 1 at 140, it is 10. Buttons of height 30 then place
                    ' button 2 at 180 and button 3 at 220.
                    Dim increment_top As Double = .Command1(1).Top - (.Command1(0).Top + .Command1(0).Height)
                    .Command1(2).Top = .Command1(1).Top + .Command1(1).Height + increment_top
                    .Command1(3).Top = .Command1(2).Top + .Command1(2).Height + increment_top
                    ._Label1_27.Top = .Command1(1).Top + .Command1(1).Height + increment_top
                    ._Label1_30.Top = .Command1(2).Top + .Command1(2).Height + increment_top
                End If
            End With
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "hide_unhide_customer_goods_list", False, True)
        End Try
    End Sub

    ''' <summary>
    ''' Closes MDIItax only when IsFormLoaded reports it; AvoidfrmActivated is 1 only around the
    ''' Select call, which runs only before the form has a window handle.
    ''' </summary>
    Public Sub mnu_frmmain_exitclick()
        Try
            If IsFormLoaded("MDIItax", "") Then
                AvoidfrmActivated = 1
                If Not MDIItax.IsHandleCreated Then
                    MDIItax.Select()
                End If
                AvoidfrmActivated = 0
                MDIItax.Close()
            End If
        Catch ex As Exception
            Dim msgstr As String = Err.Description & Space(10) & "mnu_frmmain_exitclick"
            msglog(msgstr, False, True)
        End Try
    End Sub


End Module
