' Chooses which income-tax return form fits an individual or HUF assessee from the data in grid
' msfg1, and explains any mismatch with the form the user picked. It also sets up the return menus
' and loads the option settings. itr_form_validation drives the choice. find_hstart_hend locates a
' head's rows by their index prefix in column 8, is_datapresent_in_source tells whether any listed
' column of those rows holds a value, and is_income_otherthan_exceptions classifies the rows of
' the business head. The formula checks depend on the shared row pointer frow, which
' itr_form_validation sets to 20 and then restores.
#Region "Imports"

Imports ADODB
Imports System.Security.Cryptography
Imports System.Math, System.Xml, System.Xml.XPath
Imports System.Xml.Serialization
Imports System.ServiceModel

#End Region

Partial Friend Class frmmain
    Inherits System.Windows.Forms.Form
#Region "declaration"

#End Region

    ''' <summary>
    ''' Returns "ITR1", "ITR2", "ITR3", "ITR4", "ITR4S" or "" when no rule picks a form. message is
    ''' filled only when a non-empty recommendation differs from a non-empty form_name.
    ''' flg_BlockMandatory is only ever set to True here and never reset, so the caller must pass
    ''' False. Entities other than individual or HUF get "" and an empty message.
    ''' </summary>
    Private Function itr_form_validation(ByVal form_name As String, ByRef message As String, Optional ByRef flg_BlockMandatory As Boolean = False) As String
        Dim i_start As Integer
        Dim flg_PF As Boolean = False
        Dim flg_4S_sw As Boolean
        ' Set to 1 when an exceptional case is found and left at 0 otherwise; the later branches
        ' treat any nonzero value as exceptional.
        Dim flg_5A_FA As Byte

        On Error GoTo ErrHandler
        itr_form_validation = ""

        message = ""

        If UCase(select_status) <> "INDIVIDUAL" And UCase(select_status) <> "HUF" Then Exit Function


        ' Keeps the caller's frow so it can be put back after the formula checks and in the error
        ' handler.
        i_start = frow
        exception_msg = ""
        'find out start row of heading, if start row is not found then set the start row
        getheadstartrows(msfg1, False)


        'ITR1 when entity having any income from salary,House property,other sources( Only other source other house hold is allowed), not having other source provided in AOP head
        'any CG

        'if non exceptional cases of income other than business income than recommend ITR 1 and ITR 2
        'exceptional cases are previous year loss, more than one house property, agriculture income more than 5000, income at special rates

        If is_datapresent_in_source("5") = 1 Then
            ' Data under head 5 alone makes the case exceptional; otherwise head 2 counts only
            ' when more than one house property is reported.
            flg_5A_FA = 1
        Else
            If is_datapresent_in_source("2") = 1 Then
                If GetTotalHouseProperty() > 1 Then
                    flg_5A_FA = 1
                End If
            End If
        End If

        If flg_5A_FA = 0 Then
            ' The formula checks run with frow at 20 and only when no earlier test has flagged the
            ' case; the first positive check ends the chain.
            frow = 20
            ' Each check takes Val of a grid formula result: the first, third and fourth flag any
            ' value above zero, the second only a value above 5000, so exactly 5000 is not
            ' exceptional.
            If Val(get_result_from_formula(msfg1, "[MSGETVALF(B/Flosses,@2.04.00.00.00.00IN2)]")) > 0 Then
                flg_5A_FA = 1
            ElseIf Val(get_result_from_formula(msfg1, "[GETVALF(@8.01.00.00.00.00IN3)]")) > 5000 Then
                flg_5A_FA = 1
            ElseIf Val(get_result_from_formula(msfg1, "[ADD([GETVALF(@8.03.01.03.00.00IN3)],[GETVALF(@8.03.01.07.00.00IN3)],[GETVALF(@8.03.01.08.00.00IN3)])]")) > 0 Then
                flg_5A_FA = 1
            ElseIf Val(get_result_from_formula(msfg1, "[GETVALF(@7.01.05.00.00.00IN4)]")) > 0 Then
                flg_5A_FA = 1
            End If
        End If
        frow = i_start


        ' Data under head 3 always leads to a business form; without it the choice is only between
        ' ITR1 and ITR2.
        If is_datapresent_in_source("3") = 1 Then

            If is_datapresent_in_source("3.00.02") = 1 Then

                ' ITR4 is forced when head 3.00.02 is empty or when 3.01 or 3.02 holds data.
                If is_datapresent_in_source("3.01") = 0 And is_datapresent_in_source("3.02") = 0 Then

                    ' The scan sets the two flags as it goes. Example: only a 44AD row filled
                    ' gives False, flg_4S_sw True and flg_PF False, so the result is ITR4S when
                    ' flg_5A_FA is 0 and ITR4 when it is 1. A filled row that is neither
                    ' partnership nor 44AD/44AE returns True at once, giving ITR4 and
                    ' exception_msg "3,4S".
                    If is_income_otherthan_exceptions("3.00.02", flg_4S_sw, flg_PF) = True Then
                        itr_form_validation = "ITR4"
                        exception_msg = "3,4S"
                    Else
                        If flg_PF = True And flg_4S_sw = True Then
                            itr_form_validation = "ITR4"
                        Else
                            If flg_4S_sw = True Then
                                If flg_5A_FA > 0 Then
                                    itr_form_validation = "ITR4"
                                Else
                                    itr_form_validation = "ITR4S"
                                End If
                            Else
                                ' When neither flag is set and no other row is filled, the result
                                ' stays "" and no message is built.
                                If flg_PF = True Then
                                    itr_form_validation = "ITR3"
                                End If
                            End If
                        End If
                    End If
                Else
                    itr_form_validation = "ITR4"
                End If

            Else
                itr_form_validation = "ITR4"
            End If

        Else

            ' Exceptional cases without business data go to ITR2; otherwise ITR1 needs data under
            ' head 1, 6 or 2.
            If flg_5A_FA > 0 Then
                'ITR 2 
                itr_form_validation = "ITR2"
            Else
                'ITR 1 
                If is_datapresent_in_source("1") = 1 Or is_datapresent_in_source("6") Or is_datapresent_in_source("2") = 1 Then
                    itr_form_validation = "ITR1"
                Else
                    itr_form_validation = ""
                End If

            End If
        End If
        ' An HUF never gets ITR1: its recommendation becomes ITR2 before the mismatch check, so
        ' the messages below compare against ITR2.
        If itr_form_validation = "ITR1" And UCase(select_status) = "HUF" Then
            itr_form_validation = "ITR2"
        End If

        If itr_form_validation <> "" And form_name <> "" And itr_form_validation <> form_name Then

            ' Blocking applies only when the user chose ITR1 or ITR4S (in any letter case) while
            ' an exceptional case exists.
            If (UCase(form_name) = "ITR1" Or UCase(form_name) = "ITR4S") And flg_5A_FA = 1 Then
                flg_BlockMandatory = True
            End If

            ' Each message names the chosen form by removing "ITR" without regard to case and
            ' trimming, e.g. form_name "itr4s" shows as "4s".
            Select Case UCase(itr_form_validation)
                Case "ITR1"
                    message = "As Assessee is having income from salary / one house property/ other sources (excluding lottery winnings and income at special rates)/Agriculture income not exceeding Rs. 5000 and not having b/f losses, c/f losses or capital gains, ITR 1 is applicable and not ITR " & Trim(Replace(form_name, "ITR", "", 1, -1, CompareMethod.Text)) & "."
                Case "ITR2"
                    If UCase(form_name) = "ITR1" Then
                        message = "ITR 1 is applicable for assessees having income from salary / one house property/ other sources (excluding lottery winnings and income at special rates)/agriculture income not exceeding Rs. 5000 and not having b/f losses, c/f losses or capital gains." & vbCrLf & vbCrLf & "As assessee is having income other than those mentioned hereinabove, ITR 2 is applicable and not ITR 1."
                    ElseIf UCase(form_name) = "ITR3" Then
                        message = "As Assessee is not having income from Partnership Firm, ITR 2 is applicable and not ITR " & Trim(Replace(form_name, "ITR", "", 1, -1, CompareMethod.Text)) & "."
                    ElseIf UCase(form_name) = "ITR4S" Then
                        message = "ITR 4S is applicable for assessees having profits U/s 44AD / income from Transport business - U/s 44AE / one house property/ other sources (excluding lottery winnings and income at special rates)/agriculture income not exceeding Rs. 5000 and not having b/f losses, c/f losses or capital gains." & vbCrLf & vbCrLf & "As assessee is having income other than those mentioned hereinabove, ITR 2 is applicable and not ITR 4S."
                    ElseIf UCase(form_name) = "ITR4" Then
                        message = "As Assessee is not having income from Business / Profession, ITR 2 is applicable and not ITR " & Trim(Replace(form_name, "ITR", "", 1, -1, CompareMethod.Text)) & "."
                    End If
                Case "ITR3"
                    If UCase(form_name) = "ITR1" Then
                        message = "ITR 1 is applicable for assessees having income from salary / one house property/ other sources (excluding lottery winnings and income at special rates)/agriculture income not exceeding Rs. 5000 and not having b/f losses, c/f losses or capital gains." & vbCrLf & vbCrLf & "As Assessee is having income from Partnership Firm, ITR 3 is applicable and not ITR 1."
                    Else
                        message = "As Assessee is having income from Partnership Firm, ITR 3 is applicable and not ITR " & Trim(Replace(form_name, "ITR", "", 1, -1, CompareMethod.Text)) & "."
                    End If
                Case "ITR4S"
                    message = "As assessee is having profits U/s 44AD / income from Transport business - U/s 44AE / One house property/ other sources (excluding lottery winnings and income at special rates)/agriculture income not exceeding Rs. 5000 and not having b/f losses, c/f losses or capital gains, ITR 4S is applicable and not ITR " & Trim(Replace(form_name, "ITR", "", 1, -1, CompareMethod.Text)) & "."
                Case "ITR4"

                    If UCase(form_name) = "ITR1" Then
                        message = "ITR 1 is applicable for assessees having income from salary / one house property/ other sources (excluding lottery winnings and income at special rates)/agriculture income not exceeding Rs. 5000 and not having b/f losses, c/f losses or capital gains." & vbCrLf & vbCrLf & "As Assessee is having income from Business / Profession, ITR 4 is applicable and not ITR 1."
                    ElseIf UCase(form_name) = "ITR4S" Then
                        message = "ITR 4S is applicable for assessees having profits U/s 44AD / income from Transport business - U/s 44AE / one house property/ other sources (excluding lottery winnings and income at special rates)/agriculture income not exceeding Rs. 5000 and not having b/f losses, c/f losses or capital gains." & vbCrLf & vbCrLf & "As assessee is having income other than those mentioned hereinabove, ITR 4 is applicable and not ITR 4S."
                    Else
                        message = "As Assessee is having income from Business / Profession, ITR 4 is applicable and not ITR " & Trim(Replace(form_name, "ITR", "", 1, -1, CompareMethod.Text)) & "."
                    End If
            End Select

        End If

        Exit Function
' frow is restored and the error logged; the function returns whatever recommendation had been
' assigned before the failure.
ErrHandler:
        frow = i_start
        Call msglog(Err.Description & Space(10) & "itr_form_validation", False, True)

    End Function

    ''' <summary>
    ''' Finds the run of consecutive rows whose trimmed column 8 starts with headindex, beginning at
    ''' the row arrindexposition gives for its first character. hstart is the first match or -1, and
    ''' hend is the last row of the unbroken run. Example: headindex "3.01" (4 characters) matches
    ''' column 8 text "3.01.02", and the run ends before the first row whose first four characters
    ''' differ.
    ''' </summary>
    Public Sub find_hstart_hend(ByVal headindex As String, ByRef hstart As Integer, ByRef hend As Integer)
        Dim k As Integer
        Dim tmpstr As String
        Dim strlen As Integer

        On Error GoTo ErrHandler

        strlen = Len(headindex)
        hstart = -1
        For k = arrindexposition(Mid(headindex, 1, 1)) To msfg1.Rows - 1
            tmpstr = Trim(Mid(Trim(msfg1.TextMatrix(k, 8)), 1, strlen))
            If tmpstr = headindex Then
                hstart = k
                Exit For
            End If
        Next

        ' If the run reaches the last grid row, the For loop finishes with k = Rows, so hend
        ' becomes Rows - 1.
        For k = hstart + 1 To msfg1.Rows - 1
            tmpstr = Trim(Mid(Trim(msfg1.TextMatrix(k, 8)), 1, strlen))
            If tmpstr <> headindex Then Exit For
        Next k
        hend = k - 1

        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "find_hstart_hend", False, True)
    End Sub

    ''' <summary>
    ''' Returns 1 if any row of the head's block has text in one of the columns listed in that row's
    ''' column 12, else 0. The early exits return the Byte default 0 when the head's first character
    ''' has no position or the head is not found. cols_avoidchk is a comma-separated list of column
    ''' numbers to ignore.
    ''' </summary>
    Public Function is_datapresent_in_source(ByVal headindex As String, Optional ByVal cols_avoidchk As String = "") As Byte
        Dim k, j As Integer
        Dim tmpstr As String
        Dim kolnum As Integer
        Dim is_data_present As Boolean

        On Error GoTo ErrHandler

        is_data_present = False
        If arrindexposition(Mid(headindex, 1, 1)) = -1 Then Exit Function

        find_hstart_hend(headindex, j, k)
        If j = -1 Then Exit Function
        For m = j To k
            tmpstr = Trim(msfg1.TextMatrix(m, 12))
            If tmpstr <> "" And tmpstr <> "-" Then
                ' A trailing comma lets the same loop parse the last number. Example: "4,5"
                ' becomes "4,5," and yields 4 then 5; non-numeric entries give 0 and, like column
                ' 1, fail the kolnum > 1 test.
                tmpstr = tmpstr & ","
                While InStr(1, tmpstr, ",") > 0
                    kolnum = Val(Trim(Mid(tmpstr, 1, InStr(1, tmpstr, ",") - 1)))
                    If kolnum > 1 Then
                        ' Both sides are wrapped in commas so only whole numbers match: with
                        ' cols_avoidchk "14", column 4 is still checked.
                        If InStr(1, "," & cols_avoidchk & ",", "," & kolnum & ",") = 0 Then
                            If Trim(msfg1.TextMatrix(m, kolnum)) <> "" Then
                                is_data_present = True
                                ' The first filled cell ends both loops at once.
                                GoTo Jump
                            End If
                        End If
                    End If
                    tmpstr = Mid(tmpstr, InStr(1, tmpstr, ",") + 1)
                End While
            End If
        Next

Jump:
        If is_data_present = True Then
            is_datapresent_in_source = 1
        Else
            is_datapresent_in_source = 0
        End If

        Exit Function
ErrHandler:
        Call msglog(Err.Description & Space(10) & "is_datapresent_in_source", False, True)
    End Function

    'if non exceptional cases of income other than business income than recommend ITR 1 and ITR 2
    Private Function is_income_otherthan_exceptions(ByRef headindex As String, Optional ByRef flg_4S_sw As Boolean = False, Optional ByRef flg_PF As Boolean = False) As Boolean
        ' Reads the label in column 1 and the amount in column 4, matching labels without regard
        ' to case. For head "3.00.02", a filled partnership row sets flg_PF and a filled 44AD or
        ' 44AE row sets flg_4S_sw, while any other filled row returns True. For head "6", the
        ' first filled row passing the label test returns True. Flags are only set, never cleared,
        ' so callers pass them False.
        Dim j, k As Integer
        Dim rowtext As String

        On Error GoTo ErrHandler
        is_income_otherthan_exceptions = False

        If arrindexposition(Mid(headindex, 1, 1)) = -1 Then Exit Function

        find_hstart_hend(headindex, k, j)
        If k = -1 Then Exit Function
        ' The bounds skip the block's first row k and its last two rows, so a block of three rows
        ' or fewer is not scanned and the result is False.
        For m = k + 1 To j - 2
            rowtext = msfg1.TextMatrix(m, 1)
            If headindex = "3.00.02" Then
                If InStr(1, rowtext, "PARTNERSHIP FIRM", CompareMethod.Text) > 0 Then
                    If Trim(msfg1.TextMatrix(m, 4)) <> "" Then
                        flg_PF = True
                    End If
                ElseIf InStr(1, rowtext, "Presumptive profits u/s 44AD:", CompareMethod.Text) > 0 Or InStr(1, rowtext, "Transport business - U/s 44AE", CompareMethod.Text) > 0 Then
                    If Trim(msfg1.TextMatrix(m, 4)) <> "" Then
                        flg_4S_sw = True
                    End If

                Else
                    If Trim(msfg1.TextMatrix(m, 4)) <> "" Then
                        is_income_otherthan_exceptions = True
                        Exit For
                    End If
                End If
            ElseIf headindex = "6" Then
                If (InStr(1, rowtext, "FAMILY", CompareMethod.Text) = 0 Or InStr(1, rowtext, "PENSION", CompareMethod.Text) = 0) And InStr(1, rowtext, "INTEREST", CompareMethod.Text) = 0 Then
                    If Trim(msfg1.TextMatrix(m, 4)) <> "" Then
                        is_income_otherthan_exceptions = True
                        Exit For
                    End If
                End If
            End If
        Next

        Exit Function
ErrHandler:
        Call msglog(Err.Description & Space(10) & "is_income_otherthan_exceptions", False, True)
    End Function

    ''' <summary>
    ''' All items share one handler: GetIndex finds the clicked item, and its Tag prefixed with
    ''' "Form" names the form passed to XMLITRForms.
    ''' </summary>
    Public Sub mnusubEReturn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnusubEReturn.Click
        Dim Index As Integer = mnusubEReturn.GetIndex(eventSender)
        On Error GoTo ErrHandler

        XMLITRForms("Form" & mnusubEReturn(Index).Tag, False, "")

        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "mnusubEReturn_Click", False, True)
    End Sub

    ''' <summary>
    ''' Same pattern as the e-Return handler, but the form name goes to ShowITRForms with output
    ''' type "DOC".
    ''' </summary>
    Public Sub mnusubPaperReturn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnusubPaperReturn.Click
        Dim Index As Integer = mnusubPaperReturn.GetIndex(eventSender)
        On Error GoTo ErrHandler

        ShowITRForms("Form" & mnusubPaperReturn(Index).Tag, False, 0, "DOC", 0, False, "", 0, 0)
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "mnusubPaperReturn_Click", False, True)
    End Sub

    ''' <summary>
    ''' Items 2 to 11 list the available forms, while items 0 and 1 are extra entries for the filled
    ''' and recommended forms; at the end their Tags hold those form numbers.
    ''' </summary>
    Private Sub set_popupitr_visibleproperty(ByRef filled_form_no As String, ByRef recommended_form_no As String)
        Dim k As Integer

        On Error GoTo ErrHandler

        For k = 2 To 11
            ' An item shows only if its Tag appears in str_forms as a whole entry. Only a leading
            ' comma is added, so every entry, the last included, must end with a comma:
            ' "ITR1,ITR2," shows the items tagged ITR1 and ITR2.
            If InStr(1, "," & str_forms, "," & mnuTBItr1(k).Tag & ",") = 0 Then
                mnuTBItr1(k).Visible = False
            Else
                mnuTBItr1(k).Visible = True

                ' When ay_First_part is 2017 the caption comes from GetNewITRNumCaption_1718;
                ' otherwise the tag itself is shown.
                If ay_First_part = "2017" Then
                    mnuTBItr1(k).Text = modFunction4.GetNewITRNumCaption_1718(mnuTBItr1(k).Tag)
                Else
                    mnuTBItr1(k).Text = mnuTBItr1(k).Tag
                End If
            End If
        Next

        ' Blanked before the menu_index lookups below and set again only after them, so during
        ' those lookups slots 0 and 1 carry no form tag.
        mnuTBItr1(0).Tag = ""
        mnuTBItr1(1).Tag = ""


        If filled_form_no <> "" Then
            mnuTBItr1(0).Visible = True
            If ay_First_part = 2017 Then
                mnuTBItr1(0).Text = modFunction4.GetNewITRNumCaption_1718(filled_form_no) & " - filled"
            Else
                mnuTBItr1(0).Text = filled_form_no & " - filled"
            End If
            ' The list entry for the same form is hidden so the form appears once, as the filled
            ' entry.
            mnuTBItr1(menu_index(mnuTBItr1, filled_form_no)).Visible = False

        Else
            mnuTBItr1(0).Visible = False
        End If
        If recommended_form_no <> "" Then
            mnuTBItr1(1).Visible = True
            If ay_First_part = 2017 Then
                mnuTBItr1(1).Text = modFunction4.GetNewITRNumCaption_1718(recommended_form_no) & " - recommended"
            Else
                mnuTBItr1(1).Text = recommended_form_no & " - recommended"
            End If
            ' Likewise the recommended form's list entry is hidden, leaving only the recommended
            ' entry.
            mnuTBItr1(menu_index(mnuTBItr1, recommended_form_no)).Visible = False
        Else
            mnuTBItr1(1).Visible = False
        End If

        mnuTBItr1(0).Tag = filled_form_no
        mnuTBItr1(1).Tag = recommended_form_no

        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "set_popupitr_visibleproperty", False, True)

    End Sub

    ''' <summary>
    ''' Tags both return menus with form_num and captions them "e-Return - ITR n" and "Paper Return
    ''' - ITR n", with &amp; marking the access key. Visibility is switched on only when
    ''' GST_Software is not 1 and is otherwise left as it was.
    ''' </summary>
    Private Sub set_ret_visible_caption(ByRef form_num As String)

        On Error GoTo ErrHandler

        If GST_Software <> 1 Then
            mnuItrEReturn.Visible = True
            mnuItrPaperReturn.Visible = True
        End If
        mnuItrEReturn.Tag = form_num
        mnuItrPaperReturn.Tag = form_num
        If ay_First_part = 2017 Then
            mnuItrEReturn.Text = "&e-Return - " & "ITR " & GetNewITRNumCaption_1718(form_num)
            mnuItrPaperReturn.Text = "&Paper Return - " & "ITR " & GetNewITRNumCaption_1718(form_num)
        Else
            mnuItrEReturn.Text = "&e-Return - " & "ITR " & form_num
            mnuItrPaperReturn.Text = "&Paper Return - " & "ITR " & form_num
        End If

        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "set_ret_visible_caption", False, True)
    End Sub

    Private Sub LoadSettings()
        Dim kk As Integer, rrow As Integer, csdate As String

        On Error GoTo Err_Renamed

        MsfgInter(0).Redraw = False

        ' Fills the options grid MsfgInter(0) from Options.txt, then runs the licence checks and
        ' the default, file-wide and current-user setting steps in this fixed order on that same
        ' grid.
        LoadDesignSettingsGrid(MsfgInter(0), curdir1 & "\miscdb\Options.txt")

        LicTypeCondChk(ServerType, "SERVERTYPE", False)
        LicTypeCondChk(BigFirmType, "BIGFIRMTYPE", False)
        PowerUserCanEditCondChk(False)
        moveDefaultToSavedCol(MsfgInter(0))
        OverrideAllFileUserSettings(MsfgInter(0))
        OverWriteCurUserSettings(MsfgInter(0))
        MoveSavedToDisplayCol(MsfgInter(0))

        'To load default date setting from servers
        csdate = ""
        ' The server's default date value is read, and when present it is blanked in the server
        ' grid. "TRUE" (trimmed, any case) maps to "Current Date" and any other value to "Fixed
        ' Date".
        GetCompInfoFromGrid(MDIItax.Msfg_ServerSetting, "Default_DateSettings", csdate, "", Nothing)
        If csdate <> "" Then
            SaveCompInfoToGrid(MDIItax.Msfg_ServerSetting, "Default_DateSettings", "", "", Nothing, False, False, False)
            If UCase(Trim(csdate)) = "TRUE" Then
                csdate = "Current Date"
            Else
                csdate = "Fixed Date"
            End If
            kk = 15
            ' Column 3 is set before SaveAllFileSettings runs and column 5 only after it; when
            ' getrownum returns -1 neither column is written.
            rrow = getrownum("DEFAULT_DATESETTINGS", kk, MsfgInter(0), 1)
            If rrow <> -1 Then
                MsfgInter(0).TextMatrix(rrow, 3) = csdate
                SaveAllFileSettings(MsfgInter(0))
                MsfgInter(0).TextMatrix(rrow, 5) = csdate
            End If
        End If
        'to load rowheight settings
        GetCompInfoFromGrid(MDIItax.Msfg_UserInfo, "RowHeight_Settings", csdate, "", Nothing)
        ' The row-height value follows the same pattern with the user info grid, columns 22 and
        ' 23, and SaveCurUserSettings in place of SaveAllFileSettings.
        If Trim(csdate) <> "" Then
            SaveCompInfoToGrid(MDIItax.Msfg_UserInfo, "RowHeight_Settings", "", "", Nothing, False, False, False)
            kk = 15
            rrow = getrownum("ROWHEIGHT_SETTINGS", kk, MsfgInter(0), 1)
            If rrow <> -1 Then
                MsfgInter(0).TextMatrix(rrow, 22) = csdate
                SaveCurUserSettings(MsfgInter(0))
                MsfgInter(0).TextMatrix(rrow, 23) = csdate
            End If
        End If
        Exit Sub
Err_Renamed:
        Call msglog(Err.Description & Space(10) & "LoadSettings", False, True)
    End Sub

End Class
