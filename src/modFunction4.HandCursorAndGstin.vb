' Provides the grid hover, GSTIN validation, business/profession prompt and GST menu helpers for
' the main form and its grids. The two set_handcursor routines run on mouse move: they read a
' special string from column 27 of the hovered row and, if the hovered column is listed there, set
' biconset, switch to the link icon and may show a tooltip message. validate_GSTIN returns an
' empty string when the number passes and message text when it fails. ShowMsgToSelect_BusProf_Head
' returns "BUSINESS", "PROFESSION" or "", which AutoSelect_BusProf_Head turns into a ticked
' checkbox. set_menusfor_quaterlypaymnt keeps the indices of the dropdown items it hid in
' QRMP_visible_menuindex and shows them again at the start of its next call, so the calls pair up.
Partial Module modFunction4

    Public Sub set_handcursor_forcell(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByRef biconset As Boolean, ByRef X As Single, ByRef Y As Single, Optional ByVal spacescol_id As String = "NI", Optional ByRef tooltipset As Boolean = False)
        On Error GoTo err1
        ' The check below never runs when get_Cell with selector 4 is empty for the hovered cell,
        ' so such cells keep the current cursor.
        If msfg1.get_Cell(4, msfg1.MouseRow, msfg1.MouseCol, msfg1.MouseRow, msfg1.MouseCol) = "" Then Exit Sub
        Dim k As Integer
        Dim sspecial As String
        Dim sarr() As String
        Dim spacedstr() As String
        Dim spacedstr_libr As Integer
        Dim spacedstr_linkmsg As String
        Dim spacedstr_linkmsgshow As String

        'OnMouseMove - msfg3,msfg1 and others where handcursor is needed when moue is over a cell with some value going on a special string                    

        If InStr(1, "|" & getSpaceColSpecialStringValues(msfg1.get_TextMatrix(msfg1.MouseRow, 27), spacescol_id, 0), "|" & msfg1.MouseCol & ",") > 0 Then
            ' The test above puts a "|" in front so the first entry can match, and needs a
            ' trailing comma so column 1 does not match "12,". For the string "3,a|12,b" and
            ' MouseCol 12, "|3,a|12,b" contains "|12,", so the cursor is set.
            biconset = True
            sspecial = getSpaceColSpecialStringValues(msfg1.get_TextMatrix(msfg1.MouseRow, 27), spacescol_id, 0)
            sarr = Split(sspecial, "|")
            ' The k = -1 guard stops the loop from indexing a Split of an empty string.
            If sspecial = "" Then
                k = -1
            Else
                k = UBound(sarr)
            End If
            For i = 0 To k
                ' Wrapping the entry in commas and requiring position 1 means the column must be
                ' the entry's first field. For "5,a,b,c,d,m" and MouseCol 5, ",5," is found at 1.
                If InStr(1, "," + sarr(i) + ",", "," & msfg1.MouseCol & ",") = 1 Then
                    spacedstr = Split(sarr(i), ",")
                    If sarr(i) = "" Then
                        spacedstr_libr = -1
                    Else
                        spacedstr_libr = UBound(spacedstr)
                    End If
                    ' The message id is the sixth field (index 5). Shorter entries still get the
                    ' link icon, but no tooltip is shown.
                    If spacedstr_libr >= 5 Then
                        spacedstr_linkmsg = spacedstr(5)
                        If Trim(spacedstr_linkmsg) <> "" Then
                            spacedstr_linkmsgshow = "YES"
                            Dim dummystupp1 = ""
                            Dim dummystupp2 = ""
                            ' The "YES" passed in is replaced by whatever MsgWelrezo leaves in
                            ' spacedstr_linkmsgshow, and that text is what the tooltip shows.
                            MsgWelrezo(spacedstr_linkmsg, dummystupp1, dummystupp2, spacedstr_linkmsgshow)
                            '--------------------set tooltip to show link msg
                            Dim f As Object
                            ' The form is late-bound, so it must expose lblgtooltip. If it
                            ' doesn't, the error goes to err1 and is logged.
                            f = msfg1.FindForm
                            Dim t As Label = f.lblgtooltip
                            showtooltip_new(t, msfg1, spacedstr_linkmsgshow, msfg1.MouseRow, Val(X), Val(Y))
                            f.lblgtooltip = t
                            tooltipset = True
                        End If
                    End If
                    ' Only the first entry for this column is used. Later entries for the same
                    ' column are ignored.
                    Exit For
                End If
            Next
            ' The link icon is set whenever the column is listed, even when no entry carried a
            ' message.
            msfg1.SetMouseIcon(curdir1 & "\Icons\link.ico")
        End If
        Exit Sub
err1:
        ' Errors are only logged. biconset and tooltipset keep whatever values they held when the
        ' error happened.
        msglog(Err.Description & Space(10) & "set_handcursor_forcell", False, True)
    End Sub

    ''' <summary>
    ''' Works the same way as set_handcursor_forcell, except that entries are separated by "^", the
    ''' message id is the fourth field (index 3) and is checked without Trim, and the default
    ''' special-string id is "HLP".
    ''' </summary>
    Public Sub set_handcursor_forcell_for_help(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByRef biconset As Boolean, ByRef X As Single, ByRef Y As Single, Optional ByVal spacescol_id As String = "HLP", Optional ByRef tooltipset As Boolean = False)
        On Error GoTo err1
        If msfg1.get_Cell(4, msfg1.MouseRow, msfg1.MouseCol, msfg1.MouseRow, msfg1.MouseCol) = "" Then Exit Sub
        Dim k As Integer
        Dim sspecial As String
        Dim sarr() As String
        Dim spacedstr() As String
        Dim spacedstr_libr As Integer
        Dim spacedstr_linkmsg As String
        Dim spacedstr_linkmsgshow As String

        'OnMouseMove - msfg3,msfg1 and others where handcursor is needed when moue is over a cell with some value going on a special string                    

        If InStr(1, "^" & getSpaceColSpecialStringValues(msfg1.get_TextMatrix(msfg1.MouseRow, 27), spacescol_id, 0), "^" & msfg1.MouseCol & ",") > 0 Then
            ' The "^" prefix and trailing comma make the same whole-entry, first-field membership
            ' test as the "|" version.
            biconset = True
            sspecial = getSpaceColSpecialStringValues(msfg1.get_TextMatrix(msfg1.MouseRow, 27), spacescol_id, 0)
            sarr = Split(sspecial, "^")
            If sspecial = "" Then
                k = -1
            Else
                k = UBound(sarr)
            End If
            For i = 0 To k
                If InStr(1, "," + sarr(i) + ",", "," & msfg1.MouseCol & ",") = 1 Then
                    spacedstr = Split(sarr(i), ",")
                    If sarr(i) = "" Then
                        spacedstr_libr = -1
                    Else
                        spacedstr_libr = UBound(spacedstr)
                    End If
                    ' This needs at least four fields. An entry such as "7,a,b,m" gives the
                    ' message id "m".
                    If spacedstr_libr >= 3 Then
                        spacedstr_linkmsg = spacedstr(3)
                        If spacedstr_linkmsg <> "" Then
                            spacedstr_linkmsgshow = "YES"
                            Dim dummystupp1 = ""
                            Dim dummystupp2 = ""
                            MsgWelrezo(spacedstr_linkmsg, dummystupp1, dummystupp2, spacedstr_linkmsgshow)
                            '--------------------set tooltip to show link msg
                            Dim f As Object
                            f = msfg1.FindForm
                            Dim t As Label = f.lblgtooltip
                            showtooltip_new(t, msfg1, spacedstr_linkmsgshow, msfg1.MouseRow, Val(X), Val(Y))
                            f.lblgtooltip = t
                            tooltipset = True
                        End If
                    End If
                    Exit For
                End If
            Next
            msfg1.SetMouseIcon(curdir1 & "\Icons\link.ico")
        End If
        Exit Sub
err1:
        msglog(Err.Description & Space(10) & "set_handcursor_forcell_help", False, True)
    End Sub

    ''' <summary>
    ''' dtype picks which layout GSTIN_str must match. Format, state code and embedded PAN/TAN
    ''' errors each return message text, and passing returns "".
    ''' </summary>
    Public Function validate_GSTIN(ByVal dtype As String, ByVal GSTIN_str As String) As String
        On Error GoTo err1
        Dim errorrowinterms As String = ""
        Dim pos4 As String
        Dim my_pattern As String
        Dim msgstring1 As String
        Dim my_retval As String
        Dim my_check_string As String
        Dim Valchkdgt As Boolean

        pos4 = ""
        ' From year 2021 onward, every call is handed to validate_GSTIN_new and nothing below
        ' runs.
        If ay_First_part >= 2021 Then
            Return validate_GSTIN_new(dtype, GSTIN_str)
        End If
        ' "?" characters are removed from dtype. A two-character result gives its second character
        ' as pos4, which becomes a one-character class at position 14 of the pattern. For example,
        ' "TD?" becomes "TD", so pos4 is "D" and position 14 must be "D".
        dtype = Replace(dtype, "?", "")
        If Len(Trim(dtype)) = 2 Then
            pos4 = Mid(Trim(dtype), 2, 1)
        End If

        ' For "TZ", a digit in the third character selects a layout ending in U or O and then N,
        ' with no check-digit step. Otherwise the GSTIN layout is used and the check-digit step is
        ' turned on.
        If Mid(Trim(dtype), 1, 2) = "TZ" Then
            If IsNumeric(Mid(GSTIN_str, 3, 1)) Then
                my_pattern = "[0-9][0-9][0-9][0-9][A-Z][A-Z][A-Z][0-9][0-9][0-9][0-9][0-9][UO][N][0-9A-Z]"
            Else
                my_pattern = "[0-9][0-9][A-Z][A-Z][A-Z][A-Z][0-9A-Z][0-9][0-9][0-9][0-9][A-Z][1-9A-Z][1-9A-JZ][0-9A-Z]"
                Valchkdgt = True
            End If

        ElseIf Mid(Trim(dtype), 1, 2) = "TD" Then

            ' The "TD" layout lets position 7 be a digit or a letter, fixes position 14 to pos4
            ' and turns on the check-digit step.
            my_pattern = "[0-9][0-9][A-Z][A-Z][A-Z][A-Z][0-9A-Z][0-9][0-9][0-9][0-9][A-Z][1-9A-Z]" & "[" & pos4 & "]" & "[0-9A-Z]"
            Valchkdgt = True
        ElseIf Trim(pos4) <> "" Then
            my_pattern = "[0-9][0-9][A-Z][A-Z][A-Z][A-Z][A-Z][0-9][0-9][0-9][0-9][A-Z][1-9A-Z]" & "[" & pos4 & "]" & "[0-9A-Z]"
        Else
            ' This is the default layout for an empty or longer dtype: position 14 is 1–9, A–J or
            ' Z, and the check-digit step is on.
            my_pattern = "[0-9][0-9][A-Z][A-Z][A-Z][A-Z][A-Z][0-9][0-9][0-9][0-9][A-Z][1-9A-Z][1-9A-JZ][0-9A-Z]"
            Valchkdgt = True
        End If

        my_retval = GSTIN_str
        ' A non-empty return means failure. msgstring1 starts as "YES" and holds whatever
        ' MsgWelrezo leaves in it. An empty return means the GSTIN passed, and the error handler
        ' also returns empty.
        If Not my_retval Like my_pattern Then
            msgstring1 = "YES"
            Dim msg_id = "1933"
            Dim dumstuff1 = ""
            Dim dumstuff2 = ""
            Call MsgWelrezo(msg_id, dumstuff1, dumstuff2, msgstring1)
            Return msgstring1
        End If

        ' The first two characters must be a valid state code.
        my_check_string = Mid(my_retval, 1, 2)
        Dim dumstff = ""
        If Validate_StateCode(my_check_string, dumstff) = False Then
            msgstring1 = "YES"
            Dim msg_id = "1686"
            Dim dumstuff1 = ""
            Dim dumstuff2 = ""
            Call MsgWelrezo(msg_id, dumstuff1, dumstuff2, msgstring1)
            Return msgstring1
        End If

        If Valchkdgt = True Then 'checkdigitcheck
            Valchkdgt = False
            ' Characters 3 to 12 are the ten-character PAN or TAN embedded in the GSTIN.
            my_retval = Mid(GSTIN_str, 3, 10)
            If my_retval Like PAN_pattern Then

                ' A non-blank result from PANcharCheck is returned to the caller as the error
                ' text.
                msgstring1 = PANcharCheck(my_retval, True)              'Check for PAN

                If Trim(msgstring1) = "" Then                           'Pan is ok

                    ' Spaces are removed and the text is upper-cased before the whole string is
                    ' given to Validate_CheckDigit.
                    my_retval = UCase(Replace(GSTIN_str, " ", ""))      'Check for valid gstin

                    If Validate_CheckDigit(my_retval) = False Then

                        msgstring1 = "YES"
                        Dim msg_id = "1933"
                        Dim dumstuff1 = ""
                        Dim dumstuff2 = ""
                        Call MsgWelrezo(msg_id, dumstuff1, dumstuff2, msgstring1)

                        Return msgstring1
                    End If
                Else
                    Return msgstring1                                   'return pan error message
                End If
            ElseIf UCase(Trim(dtype)) = "TZ" Or UCase(Trim(dtype)) = "TD" Then   'For TAN
                If my_retval Like TAN_pattern Then
                    If TanValidateByCheckBit(my_retval) = False Then
                        msgstring1 = "YES"
                        Dim msg_id = "1933"
                        Dim dumstuff1 = ""
                        Dim dumstuff2 = ""
                        Call MsgWelrezo(msg_id, dumstuff1, dumstuff2, msgstring1)

                        Return msgstring1

                    End If
                End If
            Else
                ' For any other type, a middle part that is not shaped like a PAN fails with
                ' message 1933.
                msgstring1 = "YES"
                Dim msg_id = "1933"
                Dim dumstuff1 = ""
                Dim dumstuff2 = ""
                Call MsgWelrezo(msg_id, dumstuff1, dumstuff2, msgstring1)

                Return msgstring1
            End If
        End If
        Return errorrowinterms
err1:
        Dim errmsg As String
        errmsg = Err.Description & Space(10) & "validate_pantanchar"
        msglog(errmsg, False, True)
        Return errorrowinterms
    End Function

    Public Function ShowMsgToSelect_BusProf_Head(ByRef msfg As AxwingridCAERPV1.Axwingrid) As String
        Dim showbypass As Boolean
        Dim msgs As Byte
        Dim res As String
        Dim b_form4_clas_frmpage_num As Integer
        Dim retelect As String = ""
        On Error GoTo err1
        ' This prompt applies only from year 2020 onward, when GST_Software is 0.
        If ay_First_part >= 2020 And GST_Software = 0 Then
            If Trim(frmmain.msfg1.get_TextMatrix(8, 15)) = "" Then
                ' frow is saved and set to 0 so the formula is evaluated with frow at 0, then
                ' restored afterwards.
                b_form4_clas_frmpage_num = frow
                frow = 0
                res = get_result_from_formula(msfg, "[IF([FORM1GETVALF(@2.80.12.09.00.00IN6)]=1)?TRUE:FALSE]")
                frow = b_form4_clas_frmpage_num

                If UCase(res) = "TRUE" Then
                    ' The user is asked only while neither checkbox 4 nor checkbox 5 is ticked.
                    If frmmain.ChkArray(4).CheckState = CheckState.Unchecked And frmmain.ChkArray(5).CheckState = CheckState.Unchecked Then
                        ' When checkbox 5 is disabled, message 2095 is shown and only a Yes answer
                        ' gives "BUSINESS".
                        If frmmain.ChkArray(5).Enabled = False Then showbypass = True
                        If showbypass = True Then
                            msgs = MsgWelrezo("2095", "", "", "")
                            If msgs = vbYes Then
                                retelect = ("BUSINESS")
                            End If
                        Else
                            ' Otherwise message 2094 is shown: result 13 gives "BUSINESS", 14
                            ' gives "PROFESSION", and any other result gives "".
                            msgs = MsgWelrezo("2094", "", "", "")
                            If msgs = 13 Then
                                retelect = "BUSINESS"
                            ElseIf msgs = 14 Then
                                retelect = "PROFESSION"
                            End If
                        End If
                        ' The flag is set whatever the user answered, so the prompt is not shown
                        ' again until the cell is cleared.
                        frmmain.msfg1.set_TextMatrix(8, 15, "MSGSHOWN")
                    End If
                End If
            End If
        End If
        Return retelect
err1:
        msglog(Err.Description & Space(10) & "ShowMsgToSelect_BusProf_Head", False, True)
        Return retelect
    End Function

    ''' <summary>
    ''' The match is case-insensitive. Any value other than BUSINESS or PROFESSION changes nothing,
    ''' and neither value clears the other checkbox.
    ''' </summary>
    Public Sub AutoSelect_BusProf_Head(ByVal HeadType As String)
        On Error GoTo err1
        If UCase(HeadType) = "BUSINESS" Then
            frmmain.ChkArray(4).CheckState = CheckState.Checked
        ElseIf UCase(HeadType) = "PROFESSION" Then
            frmmain.ChkArray(5).CheckState = CheckState.Checked
        End If
        Exit Sub
err1:
        msglog(Err.Description & Space(10) & "AutoSelect_BusProf_Head", False, True)
    End Sub

    Public Sub set_menusfor_quaterlypaymnt(Optional ByVal frm = Nothing)
        On Error GoTo err1
        Dim i, j As Integer
        ' The defaults are set first: the quarterly option is hidden and the GSTR-1 captions are
        ' restored, so each call starts from a known state.
        frmmain.mnusubGstForms(menu_index(frmmain.mnusubGstForms, "OPT_QUARTER")).Visible = False
        frmmain.mnusubGstForms(menu_index(frmmain.mnusubGstForms, "GSTR1_ERET_WEB")).Text = "GSTR-1"
        frmmain.mnusubGSTErtrn(menu_index(frmmain.mnusubGSTErtrn, "GSTR1")).Text = "GSTR-1"
        frmmain.mnusubGSTPapertrn(menu_index(frmmain.mnusubGSTPapertrn, "GSTR1_FULL")).Text = "GSTR-1"

        ' The items hidden by the previous call are shown again. Each pass consumes one
        ' comma-terminated index until the string is empty or no comma remains.
        If Trim(QRMP_visible_menuindex) <> "" Then
            While QRMP_visible_menuindex <> "" And QRMP_visible_menuindex <> "," And InStr(1, QRMP_visible_menuindex, ",") > 0
                i = CShort(Mid(QRMP_visible_menuindex, 1, InStr(1, QRMP_visible_menuindex, ",")))
                frmmain._mnusubGstForms_8.DropDownItems(i).Visible = True
                QRMP_visible_menuindex = Mid(QRMP_visible_menuindex, InStr(1, QRMP_visible_menuindex, ",") + 1)
            End While
        End If

        ' The monthly payment menu is hidden by default and is shown again only on the QRMP path
        ' below.
        frmmain.mnuGST3B_Web(menu_index(frmmain.mnuGST3B_Web, "PMT_MONTHPAY")).Visible = False
        If UCase(Trim(frmmain.Label1(28).Text)) = UCase(Trim("Regular Supplier")) And ay_First_part >= 2020 Then
            frmmain.mnusubGstForms(menu_index(frmmain.mnusubGstForms, "OPT_QUARTER")).Visible = True
            ' When the current month is a QRMP month, the monthly payment menu appears. Every
            ' other available item in _mnusubGstForms_8 is hidden, and its index is recorded so
            ' the next call can show it again.
            If is_currmonth_selectd_forQRMP("", False, False) = True Then
                frmmain.mnuGST3B_Web(menu_index(frmmain.mnuGST3B_Web, "PMT_MONTHPAY")).Visible = True
                ' The list is cleared before recording, so it holds only the items this call hid.
                QRMP_visible_menuindex = ""
                'redmine 25072 visible monthly menu for choosen month pmt
                For i = 0 To frmmain._mnusubGstForms_8.DropDownItems.Count - 1
                    If frmmain._mnusubGstForms_8.DropDownItems(i).Available = True Then
                        If UCase(Trim(frmmain._mnusubGstForms_8.DropDownItems(i).Tag)) <> "PMT_MONTHPAY" Then
                            QRMP_visible_menuindex = QRMP_visible_menuindex & i & ","
                            frmmain._mnusubGstForms_8.DropDownItems(i).Visible = False
                        End If
                    End If
                Next

                ' Passing True skips the supplier, checkbox and month checks, so only the IFF
                ' formula decides whether the captions become "IFF (for GSTR-1)".
                If isGST_UploadinvoiceIFF_selected(True, frm) = True Then
                    frmmain.mnusubGstForms(menu_index(frmmain.mnusubGstForms, "GSTR1_ERET_WEB")).Text = "IFF (for GSTR-1)"
                    frmmain.mnusubGSTErtrn(menu_index(frmmain.mnusubGSTErtrn, "GSTR1")).Text = "IFF (for GSTR-1)"
                    frmmain.mnusubGSTPapertrn(menu_index(frmmain.mnusubGSTPapertrn, "GSTR1_FULL")).Text = "IFF (for GSTR-1)"
                End If
            End If
        End If

        ' From 2023, the e-invoice Excel item is hidden only when the QRMP check with True in its
        ' second argument holds. Before 2023 it is hidden on every call. This routine never makes
        ' it visible.
        If ay_First_part >= 2023 Then
            If is_currmonth_selectd_forQRMP("", True, False) = True Then
                frmmain.mnuGSTR1ereturnArr(menu_index(frmmain.mnuGSTR1ereturnArr, "EINVCEXCEL")).Visible = False
            End If
        Else
            frmmain.mnuGSTR1ereturnArr(menu_index(frmmain.mnuGSTR1ereturnArr, "EINVCEXCEL")).Visible = False
        End If

        Exit Sub
err1:
        msglog(Err.Description & Space(10) & "set_menusfor_quaterlypaymnt", False, True)
    End Sub

    ''' <summary>
    ''' The function returns True only when the IFF formula gives "YES". Every other path, including
    ''' an error, ends with the default False.
    ''' </summary>
    Public Function isGST_UploadinvoiceIFF_selected(Optional ByVal avoid_othercond As Boolean = False, Optional ByVal frm As Object = Nothing) As Boolean
        On Error GoTo err1
        Dim sel As Boolean
        Dim k As Integer
        Dim givemsfgtour_frm As AxwingridCAERPV1.Axwingrid
        Dim load_supply As Object
        ' When avoid_othercond is True, the year, Regular Supplier, checkbox 10 and QRMP month
        ' conditions are all skipped.
        If avoid_othercond = True Then
            sel = True
        Else
            If ay_First_part >= 2020 And UCase(Trim(frmmain.Label1(28).Text)) = UCase(Trim("Regular Supplier")) And frmmain.ChkArray(10).CheckState = CheckState.Checked Then
                If is_currmonth_selectd_forQRMP("", False, False) = True Then
                    sel = True
                End If
            End If
        End If
        If sel = True Then
            If IsFormLoaded("frmfbt", "") = True Then
                ' Avoidformloadforvarref is 1 only while frmfbt is referenced, and err1 resets it
                ' too so it is not left at 1.
                Avoidformloadforvarref = 1
                If frm Is Nothing Then frm = frmfbt
                Avoidformloadforvarref = 0
                givemsfgtour_frm = frm.msfg1
            Else
                ' Otherwise the key in cell (7,29) is looked up in column 10. Column 17 of that
                ' row holds text whose number after "+" selects the MSFGsw grid. For example,
                ' "x+3" gives k = 3. With no "+", the whole text goes to Val.
                load_supply = Trim(frmmain.msfg1.get_TextMatrix(7, 29))
                Dim row_pos = searchforindex(frmmain.msfg1, load_supply, frmmain.msfg1.Rows - 1, 10, False, 0, "")
                Dim spc = InStr(1, Trim(frmmain.msfg1.get_TextMatrix(row_pos, 17)), "+")
                k = Val(Mid(Trim(frmmain.msfg1.get_TextMatrix(row_pos, 17)), spc + 1))
                givemsfgtour_frm = frmmain.MSFGsw(k)
            End If
            ' The formula text comes from the global constant GST_UploadinvoiceIFF_Ticked and is
            ' evaluated against the chosen grid.
            If UCase(Trim(get_result_from_formula(givemsfgtour_frm, GetGlobalConstantValue("GST_UploadinvoiceIFF_Ticked", "")))) = "YES" Then
                Return True
            End If
        End If
        Exit Function
err1:
        Avoidformloadforvarref = 0
        msglog(Err.Description & Space(10) & "isGST_UploadinvoiceIFF_selected", False, True)
    End Function

End Module
