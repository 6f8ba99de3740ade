Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports ADODB

Partial Module modFunction2
    ''' <summary>
    ''' Returns True when the requested online action is switched off, after showing its message;
    ''' returns False when the action may go ahead. The return value is False unless a branch sets
    ''' it, so an unknown Curtask, or a switch that is not exactly 1, leaves the action allowed.
    ''' filePath is only read when Curtask is blank.
    ''' </summary>
    Public Function BlockOnlineFeatures(ByVal Curtask As String, Optional ByRef filePath As String = "") As Boolean
        ' Holds the formula text read for the Form 10E branch. No other branch sets or reads it.
        Dim sFORM10Ebloc As String
        ' Any runtime error jumps to ERR1, which logs it and returns whatever result was set
        ' before the error, which is False in most branches.
        On Error GoTo ERR1
        ' Each settings lookup gets this value, and it is reset to "" before every one. Only the
        ' Form 10E branch gives it a real value, "10E", and only for its BlockFeatures call.
        Dim sSQL As String
        ' Holds the master switch name. That switch is read once, before any per-task switch, and
        ' its value decides whether the per-task Select is reached at all.
        Dim sBlockAll_ITOnlineFeature As String
        ' Byte holds only 0 to 255. A master switch value outside that range raises an overflow,
        ' which goes to ERR1 and leaves the action allowed.
        Dim BlockITFeatures As Byte
        ' This variable has two roles. It first names the switch to read. Afterwards it holds
        ' either a message code (master switch and FORM26AS) or the feature key passed to
        ' BlockFeatures. So its value after a lookup does not reliably tell which switch was read.
        Dim sCaption As String
        ' Holds the trimmed, upper-cased result of the Form 10E formula. It stays blank in every
        ' other branch.
        Dim sMsgComesFrom As String
        ' Holds the message code cut from the Form 10E formula result. It is used both when the
        ' formula blocks and when it only warns.
        Dim sValue As String
        ' Set to True only just before the BlockFeatures call in the Form 10E branch. Everywhere
        ' else it keeps its default False and is never read.
        Dim Instruction As Boolean

        ' Starting from blank matters for Form 10E. When the formula setting is blank, the later
        ' test on this variable sees "" and skips both the block and warning checks.
        sMsgComesFrom = ""
        sBlockAll_ITOnlineFeature = "BlockAll_ITOnlineFeature"
        ' The master lookup gets a cleared sSQL, the same as each per-task lookup below.
        sSQL = ""
        ' Val turns a blank or non-numeric setting into 0, so a missing master switch falls
        ' through to the per-task checks below.
        BlockITFeatures = Val(GetGlobalConstantValue(sBlockAll_ITOnlineFeature, sSQL))
        ' A master value of 2 skips every per-task switch and returns False, so nothing is blocked
        ' even where a task's own switch is 1.
        If BlockITFeatures = 2 Then Exit Function
        ' A master value of 1 blocks every task, including ones not listed below, with one common
        ' message. Any other value, such as 0, goes on to the per-task check.
        If (BlockITFeatures = 1) Then
            ' True is set before the message here, the reverse of the per-task branches. If
            ' MsgWelrezo raises an error, ERR1 logs it and the function still returns True. An
            ' error in a per-task message call returns False instead, because True has not been
            ' set yet.
            BlockOnlineFeatures = True
            ' The master block's message code goes through sCaption. Most per-task branches pass
            ' their message code as a literal instead.
            sCaption = "1117"
            Call MsgWelrezo(sCaption, "", "", "")
            Exit Function
        End If
        ' Curtask is trimmed before matching, so surrounding spaces do not matter. A task with no
        ' Case here is never blocked by its own switch.
        Select Case Trim(Curtask)
            ' Each Case follows the same pattern. sCaption first holds the switch name to look up
            ' and is then reused for the message code. sSQL is cleared before every lookup. Only a
            ' switch equal to 1 blocks. The message is shown before True is returned, so the
            ' caller should not show its own.
            Case "FORM26AS"
                ' FORM26AS, like the master switch, sends its message code 1123 through sCaption
                ' after the lookup. Example: with Block_IT_Form26AS set to 1, the user sees
                ' message 1123 and the call returns True. With 0 or 2, control falls out of the
                ' Select and the call returns False.
                sCaption = "Block_IT_Form26AS"
                sSQL = ""
                ' With Option Strict Off, the setting is converted so it can be compared with the
                ' number 1. A value that cannot be converted raises an error, which goes to ERR1,
                ' is logged, and leaves the action allowed.
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    sCaption = "1123"
                    Call MsgWelrezo(sCaption, "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If
            ' From FORMV onward, most branches pass the message code as a literal. sCaption still
            ' holds the switch name after the lookup, but this branch does not read it again.
            Case "FORMV"
                sCaption = "Block_IT_FORMV"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("1118", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If
            ' EFILINGSTATUS and EFILINGSTATUSALL are separate Case strings with separate switches.
            ' Blocking one does not block the other, because Select Case compares the whole
            ' trimmed string, not a prefix.
            Case "EFILINGSTATUS"
                sCaption = "Block_IT_EFILINGSTATUS"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("1119", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If
            Case "EFILINGSTATUSALL"
                sCaption = "Block_IT_EFILINGSTATUSALL"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("1120", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If
            ' NONEFILINGSTATUS is also matched as a whole string. A switch set for EFILINGSTATUS
            ' has no effect on it.
            Case "NONEFILINGSTATUS"
                sCaption = "Block_IT_NONEFILINGSTATUS"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("2424", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If
                'AIS option block check
            Case "AIS_PDF"
                ' AIS_PDF and AIS_EXCEL read separate switches, Block_IT_AISPDF and
                ' Block_IT_AISEXCEL, so either can be blocked alone.
                sCaption = "Block_IT_AISPDF"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("2435", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If
            Case "TIS_SUMMARY"
                ' The task is TIS_SUMMARY, but the switch read is Block_IT_TISPDF. To find the
                ' setting, go by this line, not by the task name.
                sCaption = "Block_IT_TISPDF"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("2436", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If


            Case "AIS_EXCEL"
                sCaption = "Block_IT_AISEXCEL"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("2446", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If
            Case "RECTIFICATIONSTATUSCHECK"
                ' This switch controls only RECTIFICATIONSTATUSCHECK. It does not depend on the
                ' e-filing status switches above.
                sCaption = "Block_IT_RECTIFICATIONSTATUSCHECK"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("1121", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If

            Case "MENU"
                ' The MENU task reads the switch Block_IT_eRetSubmit and shows message 1122. This
                ' switch name does not follow the task name.
                sCaption = "Block_IT_eRetSubmit"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("1122", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If
            Case "LOGIN"
                ' LOGIN has its own switch. Setting it to 1 does not stop other tasks; only the
                ' master switch does that.
                sCaption = "Block_IT_LoginToIT"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("1124", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If
            ' A blank Curtask stands for the automated income-tax e-return upload. It is checked
            ' only when a non-blank filePath is passed, so a blank task with no path is never
            ' blocked here.
            Case "" 'Automated e-return upload status for IT
                ' A filePath made only of spaces counts as blank after trimming, so it also skips
                ' the check. filePath is passed ByRef, but this function only reads it and never
                ' assigns it.
                If Trim(filePath) <> "" Then
                    sCaption = "Block_IT_Auto_ITRERetUpld"
                    sSQL = ""
                    If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                        MsgWelrezo("1095", "", "", "")
                        BlockOnlineFeatures = True
                        Exit Function
                    End If
                End If
            Case "REFUNDSTATUS"
                ' REFUNDSTATUS and REFUNDREISSUE further below read different switches, so refund
                ' status and reissue can be blocked separately.
                sCaption = "Block_IT_REFUNDSTATUS"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("1096", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If
            Case "UPDATECERTIFICATE"
                ' UPDATECERTIFICATE reads Block_IT_RegisterDigiSign, another switch whose name
                ' does not repeat the task name.
                sCaption = "Block_IT_RegisterDigiSign"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("1097", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If
            Case "CHANGEITPW"
                ' CHANGEITPW and FORGOTPW read separate switches, so one can be blocked while the
                ' other stays allowed.
                sCaption = "Block_IT_CHANGEITPW"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("1098", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If
            Case "PANREGISTRATION"
                sCaption = "Block_IT_PANREGISTRATION"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("1099", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If
            Case "REFUNDREISSUE"
                sCaption = "Block_IT_REFUNDREISSUE"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("1101", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If
            Case "REQ_INTIMATION"
                sCaption = "Block_IT_REQ_INTIMATION"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("1102", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If
            Case "REG_LEGAL_HEIR"
                sCaption = "Block_IT_REG_LEGAL_HEIR"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("1103", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If
            Case "OUTSTANDING_TAX_DEMAND"
                sCaption = "Block_IT_OUTSTANDING_TAX_DEMAND"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("1104", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If
            Case "JURISDICTIONAO"
                sCaption = "Block_IT_JURISDICTIONAO"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("1106", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If
            Case "FORGOTPW"
                sCaption = "Block_IT_FORGOTPW"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("1107", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If
            Case "CA_REGISTRATION"
                sCaption = "Block_IT_CA_REGISTRATION"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("1108", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If
            Case "ADDCA_OTHERS"
                ' ADDCA_OTHERS reads Block_IT_ADDCA. ADDCA_3CA_3CB further below has a switch of
                ' its own, so the two can be blocked separately.
                sCaption = "Block_IT_ADDCA"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("1109", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If
            Case "MNU_WORKLIST"
                sCaption = "Block_IT_MNU_WORKLIST"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("1110", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If

            Case "3CD_ERETURN_UPLOAD"
                ' The 3CD upload reads Block_IT_Auto_3CDERetUpld. The income-tax e-return upload
                ' under the blank task reads Block_IT_Auto_ITRERetUpld, so each upload has its own
                ' switch.
                sCaption = "Block_IT_Auto_3CDERetUpld"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("1113", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If
            ' The upload Case strings mix letter case (form29B, form29C, form10B and form3CEB
            ' against FORM10BB and FORMBB). A caller should pass each one exactly as written here.
            Case "OTHERS_ERETURN_UPLOAD_form29B"
                sCaption = "Block_IT_Auto_29BERetUpld"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("1114", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If
            ' Form 29C shares message 1114 with Form 29B, but it has its own switch, so each form
            ' can be blocked on its own.
            Case "OTHERS_ERETURN_UPLOAD_form29C"
                sCaption = "Block_IT_Auto_29CERetUpld"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("1114", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If
            Case "OTHERS_ERETURN_UPLOAD_form10B"
                ' Form 10B and Form 10BB read different switches and show different messages (1115
                ' and 1392). Blocking one leaves the other allowed.
                sCaption = "Block_IT_Auto_10BERetUpld"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("1115", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If
            Case "OTHERS_ERETURN_UPLOAD_FORM10BB"
                sCaption = "Block_IT_Auto_10BBERetUpld"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("1392", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If
                'Form3CEB Block Online
            Case "OTHERS_ERETURN_UPLOAD_form3CEB"
                sCaption = "Block_IT_Auto_3CEBERetUpld"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("1161", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If
            Case "COMPLIANCE_SUBMIT"
                ' COMPLIANCE_SUBMIT has its own switch. No other case reads it.
                sCaption = "Block_IT_compliance_submit"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("1231", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If
            Case "ONLINE_OTHER_FORMS"
                ' ONLINE_OTHER_FORMS and the suffixed tasks such as ONLINE_OTHER_FORMS_15CA are
                ' distinct Case strings. Setting Block_IT_online_other_forms to 1 does not stop
                ' 15CA, 10E, 9A, 67, 10BA or 10, each of which reads its own switch.
                sCaption = "Block_IT_online_other_forms"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("1232", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If
            Case "OTHERS_ERETURN_UPLOAD_FORMBB"
                sCaption = "Block_IT_Auto_FormBB_Ereturn"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("1258", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If
            Case "ONLINE_OTHER_FORMS_15CA"
                sCaption = "Block_IT_Online_Form15CA"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("1395", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If
            ' Form 10E goes through up to three checks in order: its own switch, a formula-driven
            ' block or warning, and then BlockFeatures. A block at any stage stops the later ones.
            Case "ONLINE_OTHER_FORMS_10E"
                ' Form 10E's own switch is read first. Only when that switch is not 1 does the
                ' Else run the formula check and then BlockFeatures.
                sCaption = "Block_IT_Online_Form10E"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("1396", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                Else
                    ' This setting holds formula text rather than a flag. It is only evaluated
                    ' when it is non-blank after trimming.
                    sCaption = "Block_10Eonline"
                    ' The formula setting is looked up with a cleared sSQL, like every other
                    ' switch.
                    sSQL = ""
                    ' The setting's value is kept as text so it can be handed whole to
                    ' get_result_from_formula.
                    sFORM10Ebloc = GetGlobalConstantValue(sCaption, sSQL)
                    ' A formula made only of spaces counts as blank and is never evaluated.
                    ' sMsgComesFrom then keeps its starting value "".
                    If Trim(sFORM10Ebloc) <> "" Then
                        ' The formula is evaluated against the main grid frmmain.msfg1. The result
                        ' is trimmed and upper-cased, so the BLOCK and WARNING tests below see a
                        ' single case.
                        sMsgComesFrom = UCase(Trim(get_result_from_formula(frmmain.msfg1, sFORM10Ebloc)))
                    End If
                    ' A blank formula, or a formula that gives a blank result, skips both the
                    ' block test and the warning test.
                    If sMsgComesFrom <> "" Then
                        ' BLOCK is tested before WARNING, so a result that contains both words is
                        ' treated as a block. The match is by substring, so the word may appear
                        ' anywhere in the result.
                        If InStr(1, sMsgComesFrom, "BLOCK", CompareMethod.Text) > 0 Then
                            ' The message code is the text after the first "|". For example,
                            ' "BLOCK|ABC" gives "ABC". With no "|", InStr returns 0 and Mid starts
                            ' at position 1, so the whole result, such as "BLOCK", is passed on as
                            ' the message code.
                            sValue = Mid(sMsgComesFrom, InStr(1, sMsgComesFrom, "|") + 1)
                            ' The whole result was upper-cased earlier, so the message code is
                            ' upper-case too. Example: a result of "block|abc" becomes
                            ' "BLOCK|ABC", and the code passed is "ABC". Text after a second "|"
                            ' stays in the code, so "BLOCK|A|B" gives "A|B".
                            Call MsgWelrezo(sValue, "", "", "")
                            BlockOnlineFeatures = True
                            Exit Function
                        ElseIf InStr(1, sMsgComesFrom, "WARNING", CompareMethod.Text) > 0 Then
                            ' The message code is taken the same way as for a block: the text
                            ' after the first "|", or the whole result when there is no "|".
                            sValue = Mid(sMsgComesFrom, InStr(1, sMsgComesFrom, "|") + 1)
                            ' A warning shows its message but neither sets True nor exits. Control
                            ' goes on to the BlockFeatures check below, so the form can still be
                            ' allowed after a warning.
                            Call MsgWelrezo(sValue, "", "", "")
                        End If
                    End If
                    ' Unlike the other branches, sSQL is set here to "10E" and passed to
                    ' BlockFeatures together with sCaption and Instruction set to True. Only a
                    ' True result from BlockFeatures blocks the form.
                    sCaption = "10EERETURN"
                    ' BlockFeatures is reached whenever the Form 10E switch is not 1 and the
                    ' formula did not block. That includes a blank formula, a blank result and a
                    ' warning.
                    sSQL = "10E"
                    Instruction = True
                    ' This branch shows no message of its own for this check. A False result
                    ' leaves the Select, and the function returns False. An error raised inside
                    ' BlockFeatures goes to ERR1, which also leaves the form allowed.
                    If BlockFeatures(sCaption, sSQL, Instruction) = True Then
                        BlockOnlineFeatures = True
                        Exit Function
                    End If
                End If
            Case "ONLINE_OTHER_FORMS_9A"
                ' Form 9A and Form 67 below each read their own Block_IT_Online_ switch. Neither
                ' depends on the general ONLINE_OTHER_FORMS switch.
                sCaption = "Block_IT_Online_Form9A"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("1445", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If
            Case "ONLINE_OTHER_FORMS_67"
                sCaption = "Block_IT_Online_Form67"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("1889", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If
            Case "MASS_XMLDOWNLOAD"
                ' MASS_XMLDOWNLOAD and SINGLE_XMLDOWNLOAD read separate switches,
                ' Block_IT_MassXMLdownload and Block_IT_SingleXMLdownload, so bulk and single
                ' downloads can be blocked independently.
                sCaption = "Block_IT_MassXMLdownload"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("1499", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If
            Case "KNOW_YOUR_PAN"
                ' This switch name has no IT part, unlike most income-tax switches. It is passed
                ' exactly as written.
                sCaption = "Block_KNOW_YOUR_PAN"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("1550", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If
            Case "GST_REG"
                ' GST_REG and GST_LOGIN read all-capital BLOCK_ switch names, unlike the Block_IT_
                ' names of the income-tax cases. Each name is passed as written.
                sCaption = "BLOCK_GST_REGISTRATION"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("1558", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If
            Case "GST_LOGIN"
                sCaption = "BLOCK_GST_LOGIN"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("1559", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If

            Case "LINK_AADHAAR"
                sCaption = "BLOCK_LINK_AADHAAR"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("1574", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If
            Case "FORM61"
                ' FORM61 and FORM61_REGISTER further below are matched as whole strings and read
                ' different switches, BLOCK_FORM61 and Block_FORM61_REGISTER.
                sCaption = "BLOCK_FORM61"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("1577", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If
            Case "ANOTHERPERSON_REPRESENTATIVE"
                ' ANOTHERPERSON_REPRESENTATIVE and YOURSELF_REPRESENTATIVE read separate switches
                ' and show different messages (1585 and 1586).
                sCaption = "BLOCK_ANOTHERPERSON_REPRESENTATIVE"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("1585", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If
            Case "YOURSELF_REPRESENTATIVE"
                sCaption = "BLOCK_YOURSELF_REPRESENTATIVE"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("1586", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If
            Case "E_PROCEEDINGS"
                ' E_PROCEEDINGS has its own switch. E_PROCEEDINGS_CURRENT, _MASS and _REPORT
                ' further below each read a different one, so blocking E_PROCEEDINGS alone leaves
                ' them allowed.
                sCaption = "BLOCK_E_PROCEEDINGS"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("1682", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If
            Case "SINGLE_XMLDOWNLOAD"
                sCaption = "Block_IT_SingleXMLdownload"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("1810", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If
            Case "PANVALIDATION"
                sCaption = "Block_PANVALIDATION"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("1821", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If

            Case "FORM61_REGISTER"
                sCaption = "Block_FORM61_REGISTER"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("1844", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If

            Case "EVC_WITHOUT_LOGIN"
                ' EVC_WITHOUT_LOGIN reads its own switch. Setting the LOGIN switch does not affect
                ' it.
                sCaption = "BLOCK_EVC_WITHOUT_LOGIN"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("2072", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If
            Case "ACT_ON_OTHERS_BEHALF"
                sCaption = "BLOCK_ACT_ON_OTHERS_BEHALF"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("2089", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If
            Case "EVERIFY_PREVYEAR"
                sCaption = "BLOCK_EVERIFY_PREVYEAR"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("2116", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If
            Case "CA_UDIN_UPDATE"
                sCaption = "BLOCK_CA_UDIN_UPDATE"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("2142", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If
            Case "OPT_QUARTER"
                sCaption = "BLOCK_OPT_QUARTER"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("2146", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If
            Case "PMT_MONTHPAY"
                sCaption = "BLOCK_PMT_MONTHPAY"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("2147", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If
            Case "DOWNLOAD_GSTR2B_EXCEL"
                ' The monthly GSTR2B Excel download and the quarterly one below read separate
                ' switches (messages 2154 and 2440), so either can be blocked alone.
                sCaption = "BLOCK_DOWNLOAD_GSTR2B_EXCEL"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("2154", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If

            Case "DOWNLOAD_GSTR2B_QRTR_EXCEL"
                sCaption = "BLOCK_DOWNLOAD_GSTR2B_QRTR_EXCEL"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("2440", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If

            Case "2BQRTR_GETDATAGSTN"
                ' This switch is separate from the quarterly GSTR2B Excel download switch above,
                ' even though both names refer to the quarterly 2B data.
                sCaption = "BLOCK_2BQRTR_GETDATAGSTN"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("2441", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If

            Case "REQUEST_DOWNLOAD_GSTR2A_EXCEL"
                ' GSTR2A has a switch of its own. It is not tied to the GSTR2B switches above.
                sCaption = "BLOCK_REQUEST_DOWNLOAD_GSTR2A_EXCEL"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("2447", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If
            Case "APPLICATION_REFUND"
                sCaption = "BLOCK_APPLICATION_REFUND"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("2155", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If
            ' Uses the same switch name as the earlier LINK_AADHAAR case, but shows a different
            ' message code.
            Case "LINK_AADHAAR"
                sCaption = "BLOCK_LINK_AADHAAR"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("1123", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If
            Case "ADDCA_3CA_3CB"
                ' The switch name is used exactly as written, slash included, so the stored
                ' setting must match it character for character.
                sCaption = "Block_IT_ADDCA_3CB/3CB"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("2412", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If
            Case "TDS_TCS_CREDITFILE"
                sCaption = "BLOCK_TDS_TCS_CREDITFILE"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("2463", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If
            Case "3CD_JSON_DWNLOD_IMPRT"
                sCaption = "BLOCK_3CD_JSON_DWNLOD_IMPRT"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("2470", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If
            Case "FORM10BD"
                ' FORM10BD reads BLOCK_FORMS_10BD, which has an S that the task name does not.
                sCaption = "BLOCK_FORMS_10BD"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("2527", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If
                'GST NEW
            Case "ITC_FILEONLINE"
                ' ITC_FILEONLINE and GST_UPDATE_ITC further below read different switches
                ' (messages 2520 and 3090).
                sCaption = "BLOCK_ITC_FILEONLINE"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("2520", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If
            Case "MNU_EINVOICELOGIN"
                ' The e-invoice tasks (login, upload, PDF download, online cancel and bulk cancel)
                ' each read a separate switch. Any one of them can be blocked while the rest stay
                ' allowed.
                sCaption = "BLOCK_MNU_EINVOICELOGIN"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("2566", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If
            Case "MNU_EINVOICEUPLOAD"
                sCaption = "BLOCK_MNU_EINVOICEUPLOAD"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("2567", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If
            Case "CANCELIRN_ONLINE"
                sCaption = "BLOCK_CANCELIRN_ONLINE"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("2568", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If
            Case "CANCELIRN_BULK"
                ' CANCELIRN_BULK is independent of CANCELIRN_ONLINE above. Setting one switch to 1
                ' does not block the other.
                sCaption = "BLOCK_CANCELIRN_BULK"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("2569", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If
            Case "MNU_EINVOICEDWLDPDF"
                sCaption = "BLOCK_MNU_EINVOICEDWLDPDF"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("2577", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If
            Case "TAX_LIABILITY_BREAKUP"
                sCaption = "BLOCK_TAX_LIABILITY_BREAKUP"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("2464", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If
            Case "ECHALLAN"
                ' ECHALLAN has its own switch. ECHALLAN_REG_ASSTAX, ECHALLAN_SELF_ASSTAX,
                ' ECHALLAN_CRCTN_RQUST and ECHALLAN_CRCTN_STATUS each match only their own string
                ' and read their own switch, so blocking ECHALLAN leaves them allowed.
                sCaption = "BLOCK_ECHALLAN"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("3045", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If
            Case "ECHALLAN_REG_ASSTAX"
                sCaption = "BLOCK_ECHALLAN_REG_ASSTAX"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("3046", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If
            Case "ECHALLAN_SELF_ASSTAX"     'Self assessment tax in e-challan
                sCaption = "BLOCK_ECHALLAN_SELF_ASSTAX"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("3165", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If
            Case "ONLINE_OTHER_FORMS_10BA"
                sCaption = "Block_IT_Online_Form10BA"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("3017", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If
            Case "SECTION_NUM_ACT"
                sCaption = "Block_SECTION_NUM_ACT"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("3091", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If
            Case "GST_UPDATE_ITC"
                sCaption = "Block_GST_UPDATE_ITC"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("3090", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If
            Case "ECHALLAN_CRCTN_RQUST"
                ' The correction request and correction status tasks read separate
                ' Block_IT_ECHALLAN_CRCTN_ switches (messages 3097 and 3098).
                sCaption = "Block_IT_ECHALLAN_CRCTN_RQUST"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("3097", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If
            Case "ECHALLAN_CRCTN_STATUS"
                sCaption = "Block_IT_ECHALLAN_CRCTN_STATUS"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("3098", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If
            Case "ONLINE_OTHER_FORMS_10"
                ' ONLINE_OTHER_FORMS_10 is matched as a whole string. It does not catch
                ' ONLINE_OTHER_FORMS_10E or ONLINE_OTHER_FORMS_10BA, which have their own cases
                ' above.
                sCaption = "Block_IT_ONLINE_OTHER_FORMS_10"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("3095", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If
            Case "E_PROCEEDINGS_CURRENT"
                sCaption = "BLOCK_E_PROCEEDINGS_CURRENT"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("3106", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If
            Case "E_PROCEEDINGS_MASS"
                sCaption = "BLOCK_E_PROCEEDINGS_MASS"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("3107", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If
            Case "E_PROCEEDINGS_REPORT"
                sCaption = "BLOCK_E_PROCEEDINGS_REPORT"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("3108", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If
            Case "GST_DRC01B"
                ' DRC01B and DRC01C further below read separate switches, Block_GST_DRC01B and
                ' Block_GST_DRC01C.
                sCaption = "Block_GST_DRC01B"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("3094", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If
            Case "GST_DRC01C"
                sCaption = "Block_GST_DRC01C"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("3150", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If
            Case "GSTR1_EINVOICE_EXCEL"
                ' This is the last Case. When its switch is not 1, control leaves the Select and
                ' reaches the normal exit with the result still False.
                sCaption = "BLOCK_GSTR1_EINVOICE_EXCEL"
                sSQL = ""
                If GetGlobalConstantValue(sCaption, sSQL) = 1 Then
                    MsgWelrezo("3183", "", "", "")
                    BlockOnlineFeatures = True
                    Exit Function
                End If
        End Select
        ' This exit must stay ahead of ERR1, so that a normal run never reaches the error logging.
        Exit Function
' This label is reached only through On Error. Err.Description carries the text of the error that
' was raised.
ERR1:
        ' The function name is appended to the logged error so the entry can be traced to this
        ' check. No message is shown for the blocked action in this case.
        Call msglog(Err.Description & Space(10) & "BlockOnlineFeatures", False, True)
    End Function
End Module
