' Decides whether a feature (data entry, paper return, e-return or upload) may go ahead for a
' given form, returning True when it must be blocked. The decision comes from settings read
' through ModProcessFormula.GetGlobalConstantValue. A global block type, chosen by gst_software,
' is checked first: 2 allows everything, 1 blocks everything with an optional message, and any
' other value falls through to per-feature settings. Those settings pair a form code with a status
' letter: B blocks, P blocks with a pending message from DisplayPendingBlockMsg, and W asks the
' user through MsgWelrezo and blocks on No. Return features first recurse into their data-entry
' check, so a data-entry block also covers them.
Imports TelvaNix.common
Imports VB = Microsoft.VisualBasic
Partial Module ModFilter
    ''' <summary>
    ''' FeatureName is matched after trimming and upper-casing, and ShowMsg decides whether messages
    ''' and prompts appear. The result stays False unless a branch sets it, so unknown feature names
    ''' and unmatched forms are allowed.
    ''' </summary>
    Public Function BlockFeatures(ByRef FeatureName As String, Optional ByRef FormName As String = "", Optional ByRef ShowMsg As Boolean = False) As Boolean
        On Error GoTo err_
        Dim c As Byte
        Dim Pos As Integer
        Dim Msg As String
        Dim Code_ As String
        If gst_software = 1 Then
            ' CByte raises an error for a setting that is empty, non-numeric or above 255. The
            ' error jumps to err_, which logs it and returns False; this lookup happens before the
            ' year check.
            c = CByte(ModProcessFormula.GetGlobalConstantValue("FormsBlockType_GST", ""))
        Else
            c = CByte(ModProcessFormula.GetGlobalConstantValue("FormsBlockType", ""))
        End If
        ' Only the assessment year "2024-2025" (compared after trimming) is subject to blocking;
        ' any other year returns False without reading further settings.
        If VB.Trim(AssYear) <> VB.Trim("2024-2025") Then
            Exit Function
        End If
        ' A block type of 2 returns False for every feature, and 1 returns True for every feature;
        ' under 1 a message is shown only for the feature names listed below and only when ShowMsg
        ' is True.
        If c = 2 Then
            Exit Function
        ElseIf c = 1 Then
            'To Show the customised Message
            If ShowMsg = True Then
                Select Case VB.UCase(VB.Trim(FeatureName))
                    Case "ITRDATAENTRY", "ITRPAPERRETURN", "ITRERETURN"
                        ' The year label is "2024-" joined with "25", giving "2024-25".
                        MsgWelrezo("1189", "ASMT_YR", Mid("2024-2025", 1, 5) & Mid("2024-2025", 8, 2), "")
                    Case "3CDDATAENTRY", "3CDGENERATE", "3CDERETURN", "29BERETURN", "3CEBERETURN", "10BERETURN", "10BBERETURN", _
                        "3CEBPPRRETURN", "29BPPRRETURN", "10BPPRRETURN", "10BBPPRRETURN", "3CEBDATAENTRY", _
                        "29CERETURN", "29CPPRRETURN"
                        ' "Form" is removed case-insensitively, so "Form29B" becomes "29B"; the
                        ' two values are joined with "|" to match the two placeholder names.
                        MsgWelrezo("1186", "ASMT_YR|formname", Mid("2024-2025", 1, 5) & Mid("2024-2025", 8, 2) & "|" & VB.Replace(FormName, "Form", "", 1, -1, CompareMethod.Text), "")
                    Case "10EERETURN"
                        MsgWelrezo("1358", "AsstYr|sForm", Mid("2024-2025", 1, 5) & Mid("2024-2025", 8, 2) & "|" & VB.Replace(FormName, "Form", "", 1, -1, CompareMethod.Text), "")
                    Case "GSTRERETURN", "GSTRPAPERRETURN"
                        MsgWelrezo("1884", "AsstYr", Mid(AssYear, 1, 5) & Mid(AssYear, 8, 2), "")
                End Select
            End If
            Return True
        End If
        ' Block types other than 1 and 2, such as 0, reach these per-feature checks.
        Select Case VB.UCase(VB.Trim(FeatureName))
            Case "ITRDATAENTRY"
                Code_ = ModProcessFormula.GetGlobalConstantValue("BlockITRDATAENTRY", "")
                ' Wrapping the list in commas makes the match exact. For example, "Form1" gives
                ' code "1", and the list "1|B,11|W" becomes ",1|B,11|W,", which contains ",1|B,";
                ' a code of "11" would not match the entry "1|B".
                If InStr(1, "," & Code_ & ",", "," & VB.Replace(FormName, "form", "", 1, -1, CompareMethod.Text) & "|B,", CompareMethod.Text) > 0 Then
                    BlockFeatures = True
                    ' Rounds xml_err_view down to a multiple of 15, so 37 becomes 30. This is done
                    ' only on the B branch of data entry, whether or not ShowMsg is set.
                    xml_err_view = 15 * (xml_err_view \ 15)
                    If ShowMsg = True Then 'Here ShowMsg is used for xml generation
                        MsgWelrezo("1357", "AsstYr|sForm", Mid("2024-2025", 1, 4) & "-" & Mid("2024-2025", 8, 2) & "|" & VB.Replace(FormName, "form", "", 1, -1, CompareMethod.Text), "")
                    End If
                ElseIf InStr(1, "," & Code_, "," & VB.Replace(FormName, "form", "", 1, -1, CompareMethod.Text) & "|P", CompareMethod.Text) > 0 Then
                    BlockFeatures = True
                    If ShowMsg = True Then 'Here ShowMsg is used for xml generation
                        DisplayPendingBlockMsg(Code_, VB.Replace(FormName, "form", "", 1, -1, CompareMethod.Text), "1357", "data entry", Mid("2024-2025", 1, 4) & "-" & Mid("2024-2025", 8, 2), False)
                    End If
                End If
            Case "ITRPAPERRETURN"
                ' A data-entry block returns True at once. When ShowMsg is True the inner call has
                ' already shown its message, so it is not repeated here.
                If BlockFeatures("ITRDATAENTRY", FormName, ShowMsg) = True Then
                    Return True
                End If
                Code_ = ModProcessFormula.GetGlobalConstantValue("BlockITRPAPERRETURN", "")
                If InStr(1, "," & Code_ & ",", "," & VB.Replace(FormName, "form", "", 1, -1, CompareMethod.Text) & "|B,", CompareMethod.Text) > 0 Then
                    BlockFeatures = True
                    If ShowMsg = True Then 'Here ShowMsg is used for xml generation
                        MsgWelrezo("1357", "AsstYr|sForm", Mid("2024-2025", 1, 4) & "-" & Mid("2024-2025", 8, 2) & "|" & VB.Replace(FormName, "form", "", 1, -1, CompareMethod.Text), "")
                    End If
                ElseIf InStr(1, "," & Code_ & ",", "," & VB.Replace(FormName, "form", "", 1, -1, CompareMethod.Text) & "|W,", CompareMethod.Text) > 0 Then
                    If ShowMsg = True Then 'Here ShowMsg is used for xml generation
                        ' The previous-year placeholder is Val("2024") - 1 joined with "-" and
                        ' "24", giving "2023-24".
                        If MsgWelrezo("20", "ASMT_YR|FRM_NO|ASMT_YR_PREV", Mid("2024-2025", 1, 5) & Mid("2024-2025", 8, 2) & "|" & _
                                     VB.Replace(FormName, "FORM", "", 1, -1, CompareMethod.Text) & "|" & CStr(Val(Mid("2024-2025", 1, 4)) - 1) & "-" & Mid("2024-2025", 3, 2), "") = vbNo Then
                            Return True
                        End If
                    Else
                        Return True
                    End If
                ElseIf InStr(1, "," & Code_, "," & VB.Replace(FormName, "form", "", 1, -1, CompareMethod.Text) & "|P", CompareMethod.Text) > 0 Then
                    BlockFeatures = True
                    If ShowMsg = True Then 'Here ShowMsg is used for xml generation
                        DisplayPendingBlockMsg(Code_, VB.Replace(FormName, "form", "", 1, -1, CompareMethod.Text), "1357", "paper return", Mid("2024-2025", 1, 4) & "-" & Mid("2024-2025", 8, 2), False)
                    End If
                End If
            Case "ITRERETURN"
                If BlockFeatures("ITRDATAENTRY", FormName, ShowMsg) = True Then
                    Return True
                End If
                Code_ = ModProcessFormula.GetGlobalConstantValue("BlockITRERETURN", "")
                If InStr(1, "," & Code_ & ",", "," & VB.Replace(FormName, "form", "", 1, -1, CompareMethod.Text) & "|B,", CompareMethod.Text) > 0 Then
                    BlockFeatures = True
                    If ShowMsg = True Then 'Here ShowMsg is used for xml generation
                        ' The form placeholder is prefixed with "ITR-", so "Form2" becomes
                        ' "ITR-2".
                        MsgWelrezo("1291", "ASMT_YR|Action|Form", Mid("2024-2025", 1, 5) & Mid("2024-2025", 8, 2) & "|e-return|ITR-" & VB.Replace(FormName, "form", "", 1, -1, CompareMethod.Text), "")
                    End If
                ElseIf InStr(1, "," & Code_, "," & VB.Replace(FormName, "form", "", 1, -1, CompareMethod.Text) & "|P", CompareMethod.Text) > 0 Then
                    BlockFeatures = True
                    If ShowMsg = True Then 'Here ShowMsg is used for xml generation
                        DisplayPendingBlockMsg(Code_, VB.Replace(FormName, "form", "", 1, -1, CompareMethod.Text), "1357", "e-return", Mid("2024-2025", 1, 4) & "-" & Mid("2024-2025", 8, 2), False)
                    End If
                End If
            ' Upload checks only W entries; B and P entries in this setting do not block.
            Case "ERETURNUPLOAD"
                Code_ = ModProcessFormula.GetGlobalConstantValue("BlockERETURNUPLOAD", "")
                If InStr(1, "," & Code_ & ",", "," & VB.Replace(FormName, "form", "", 1, -1, CompareMethod.Text) & "|W,", CompareMethod.Text) > 0 Then
                    If ShowMsg = True Then 'Here ShowMsg is used for xml generation
                        If MsgWelrezo("28", "ASMT_YR|FRM_NO", Mid("2024-2025", 1, 5) & Mid("2024-2025", 8, 2) & "|" & _
                                     VB.Replace(FormName, "FORM", "", 1, -1, CompareMethod.Text), "") = vbNo Then
                            Return True
                        End If
                    Else 'Here ShowMsg is used for xml generation
                        Return True
                    End If
                End If
            Case "3CDDATAENTRY"
                Code_ = ModProcessFormula.GetGlobalConstantValue("Block3CDDATAENTRY", "")
                ' 3CD settings hold a single status rather than a per-form list. Exactly "B"
                ' blocks with no message even when ShowMsg is set, anything starting with P blocks
                ' with a pending message, and empty or other values allow.
                If Code_ = "B" Then
                    BlockFeatures = True
                ElseIf Left(Code_, 1) = "P" Then
                    BlockFeatures = True
                    If ShowMsg = True Then 'Here ShowMsg is used for xml generation
                        DisplayPendingBlockMsg(Code_, VB.Replace(FormName, "form", "", 1, -1, CompareMethod.Text), "1241", "data entry", Mid("2024-2025", 1, 5) & Mid("2024-2025", 8, 2), True)
                    End If
                End If
            Case "3CDGENERATE"
                If BlockFeatures("3CDDATAENTRY", FormName, ShowMsg) = True Then
                    Return True
                End If
                ' Generation is governed by the 3CD paper-return setting, after the 3CD data-entry
                ' check.
                Code_ = ModProcessFormula.GetGlobalConstantValue("Block3CDPAPERRETURN", "")
                If Code_ = "B" Then
                    BlockFeatures = True
                ElseIf Left(Code_, 1) = "P" Then
                    BlockFeatures = True
                    If ShowMsg = True Then 'Here ShowMsg is used for xml generation
                        DisplayPendingBlockMsg(Code_, VB.Replace(FormName, "form", "", 1, -1, CompareMethod.Text), "1241", "paper return", Mid("2024-2025", 1, 5) & Mid("2024-2025", 8, 2), True)
                    End If
                End If
            Case "3CDERETURN"
                If BlockFeatures("3CDDATAENTRY", FormName, ShowMsg) = True Then
                    Return True
                End If
                Code_ = ModProcessFormula.GetGlobalConstantValue("Block3CDERETURN", "")
                If Code_ = "B" Then
                    BlockFeatures = True
                ElseIf Left(Code_, 1) = "P" Then
                    BlockFeatures = True
                    If ShowMsg = True Then 'Here ShowMsg is used for xml generation
                        DisplayPendingBlockMsg(Code_, VB.Replace(FormName, "form", "", 1, -1, CompareMethod.Text), "1241", "e-return", Mid("2024-2025", 1, 5) & Mid("2024-2025", 8, 2), True)
                    End If
                End If
            ' These forms share one setting, and FormName is used as given, without removing
            ' "form". The code must therefore match the stored entry prefix, ignoring case.
            Case "29BERETURN", "3CEBERETURN", "10BERETURN", "BBERETURN", "10BBERETURN", "29CERETURN", "10EERETURN"
                Dim OtherforAllYear As String
                OtherforAllYear = ModProcessFormula.GetGlobalConstantValue("BlockOtherFormsERETURN", "")
                ' Pos points at the comma just before the matched entry.
                Pos = InStr(1, "," & OtherforAllYear, "," & FormName & "|", CompareMethod.Text)
                If Pos > 0 Then
                    ' The status letter sits right after "|", at Pos + Len(FormName) + 2. For
                    ' example, with list "29B|B,10B|P" and form "29B", Pos is 1 and 1 + 3 + 2 = 6
                    ' gives "B". Only the first matching entry is read for B, while the P test
                    ' searches the whole list.
                    If VB.UCase(VB.Trim(Mid("," & OtherforAllYear, Pos + VB.Len(FormName) + 2, 1))) = "B" Then
                        BlockFeatures = True
                    ElseIf InStr(1, "," & OtherforAllYear, "," & FormName & "|P", CompareMethod.Text) > 0 Then
                        BlockFeatures = True
                        If ShowMsg = True Then 'Here ShowMsg is used for xml generation
                            DisplayPendingBlockMsg(OtherforAllYear, FormName, "1241", "e-return", Mid("2024-2025", 1, 4) & "-" & Mid("2024-2025", 8, 2), False)
                        End If
                    End If
                End If
            ' This uses the same entry scheme as the e-return group, with the shared paper-return
            ' setting.
            Case "3CEBPPRRETURN", "29BPPRRETURN", "10BPPRRETURN", "BBPAPERRETURN", "10BBPPRRETURN", "29CPPRRETURN"
                Dim OtherforAllYear As String
                OtherforAllYear = ModProcessFormula.GetGlobalConstantValue("BlockOthrFormsPprReturn", "")
                Pos = InStr(1, "," & OtherforAllYear, "," & FormName & "|", CompareMethod.Text)
                If Pos > 0 Then
                    If VB.UCase(VB.Trim(Mid("," & OtherforAllYear, Pos + VB.Len(FormName) + 2, 1))) = "B" Then
                        BlockFeatures = True
                    ElseIf InStr(1, "," & OtherforAllYear, "," & FormName & "|P", CompareMethod.Text) > 0 Then
                        BlockFeatures = True
                        If ShowMsg = True Then 'Here ShowMsg is used for xml generation
                            DisplayPendingBlockMsg(OtherforAllYear, FormName, "1241", "paper return", Mid("2024-2025", 1, 4) & "-" & Mid("2024-2025", 8, 2), False)
                        End If
                    End If
                End If
            ' This uses the same entry scheme, with the shared data-entry setting for other forms.
            Case "3CEBDATAENTRY"
                Dim OtherforAllYear As String
                OtherforAllYear = ModProcessFormula.GetGlobalConstantValue("BlockOtherFormsDataEntry", "")
                Pos = InStr(1, "," & OtherforAllYear, "," & FormName & "|", CompareMethod.Text)
                If Pos > 0 Then
                    If VB.UCase(VB.Trim(Mid("," & OtherforAllYear, Pos + VB.Len(FormName) + 2, 1))) = "B" Then
                        BlockFeatures = True
                    ElseIf InStr(1, "," & OtherforAllYear, "," & FormName & "|P", CompareMethod.Text) > 0 Then
                        BlockFeatures = True
                        If ShowMsg = True Then 'Here ShowMsg is used for xml generation
                            DisplayPendingBlockMsg(OtherforAllYear, FormName, "1241", "data entry", Mid("2024-2025", 1, 4) & "-" & Mid("2024-2025", 8, 2), False)
                        End If
                    End If
                End If
            ' For GST the form code is FormName with "GSTR" removed, and the setting depends on
            ' which of the two features was asked for.
            Case "GSTRERETURN", "GSTRPAPERRETURN"
                Dim Form_Type As String
                If UCase(FeatureName) = "GSTRERETURN" Then
                    Code_ = ModProcessFormula.GetGlobalConstantValue("BlockGSTRERETURN", "")
                    Form_Type = "e-return"
                Else
                    Code_ = ModProcessFormula.GetGlobalConstantValue("BlockGSTRPAPERRETURN", "")
                    Form_Type = "paper return"
                End If
                If InStr(1, "," & Code_ & ",", "," & VB.Replace(FormName, "GSTR", "", 1, -1, CompareMethod.Text) & "|B,", CompareMethod.Text) > 0 Then
                    BlockFeatures = True
                    If ShowMsg = True Then 'Here ShowMsg is used for xml generation
                        ' AssYear is used here instead of a fixed string. The year check at the
                        ' top ensures it equals "2024-2025" after trimming.
                        MsgWelrezo("1886", "AsstYr|Action|Form", Mid(AssYear, 1, 4) & "-" & Mid(AssYear, 8, 2) & "|" & _
                                  Form_Type & "|GSTR-" & VB.Replace(FormName, "GSTR", "", 1, -1, CompareMethod.Text), "")
                    End If
                ElseIf UCase(FeatureName) = "GSTRPAPERRETURN" And InStr(1, "," & Code_ & ",", "," & VB.Replace(FormName, "GSTR", "", 1, -1, CompareMethod.Text) & "|W,", CompareMethod.Text) > 0 Then
                    If ShowMsg = True Then 'Here ShowMsg is used for xml generation
                        If MsgWelrezo("1891", "ASMT_YR|FRM_NO|ASMT_YR_PREV", Mid(AssYear, 1, 5) & Mid(AssYear, 8, 2) & "|" & _
                                     VB.Replace(FormName, "GSTR", "", 1, -1, CompareMethod.Text) & "|" & CStr(ay_First_part - 1) & "-" & Mid(AssYear, 3, 2), "") = vbNo Then
                            Return True
                        End If
                    Else
                        Return True
                    End If
                ElseIf InStr(1, "," & Code_, "," & VB.Replace(FormName, "GSTR", "", 1, -1, CompareMethod.Text) & "|P", CompareMethod.Text) > 0 Then
                    BlockFeatures = True
                    If ShowMsg = True Then 'Here ShowMsg is used for xml generation
                        DisplayPendingBlockMsg(Code_, VB.Replace(FormName, "GSTR", "", 1, -1, CompareMethod.Text), "1887", Form_Type, Mid(AssYear, 1, 5) & Mid(AssYear, 8, 2), False)
                    End If
                End If
        End Select
        ' This exit keeps normal flow from running into the error handler.
        Exit Function
err_:
        ' After an error the description is logged with the function name, and the result is
        ' whatever BlockFeatures held at the failure: False unless a branch had already set it to
        ' True.
        msglog(Err.Description & Space(10) & "BlockFeatures", False, True)
    End Function
End Module
