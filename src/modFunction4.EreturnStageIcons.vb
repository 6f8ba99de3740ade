' Decides which single e-return status icon the main toolbar shows, by reading fixed cells of
' frmmain.msfg1, and provides two match checks used before importing: one tests an argument string
' against the open file's PAN, assessment year and UFN cell, the other tests a GST JSON file's
' GSTIN, checksum and period. show_ereturnupload_stage_icon always calls ereturnsatge_icons_hide
' first, then makes at most one of ERETUPLOAD, RETURNRECHECK or ITRVERFPEND visible. Every routine
' logs errors through modFunction.msglog with its own name, and the Boolean functions then return
' False.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Module modFunction4
    Public Sub show_ereturnupload_stage_icon()

        On Error GoTo ErrHandler
        Dim ITR_Verif_pending_date As String
        Dim formid_LastGenerated As String
        Dim str_ITRFV_date As String
        Dim DDEstring As String

        ' Row 5 col 26 is the date put in the "e-Filed on" tooltip. Row 8 col 9 is the status
        ' string that chooses the branch below.
        ITR_Verif_pending_date = Trim(frmmain.msfg1.get_TextMatrix(5, 26))
        str_ITRFV_date = Trim(frmmain.msfg1.get_TextMatrix(1, 26))
        formid_LastGenerated = Trim(frmmain.msfg1.get_TextMatrix(8, 28))
        DDEstring = Trim(frmmain.msfg1.get_TextMatrix(8, 9))

        ' Starting from all icons hidden means any path that shows nothing leaves the toolbar with
        ' no stage icon.
        ereturnsatge_icons_hide()


        ' Only the text before the first pipe is kept, so "4|abc" becomes "4". Any marker after a
        ' pipe is never seen by the InStr tests further down.
        If VB.InStr(1, DDEstring, "|") > 0 Then
            DDEstring = VB.Mid(DDEstring, 1, VB.InStr(1, DDEstring, "|") - 1)
        End If

        ' Taken when the status is empty and the AY starts before 2022, or when the status is
        ' numeric. An empty status from 2022 on, or any non-numeric status, goes to the Else
        ' branch.
        If (Trim(DDEstring) = "" And filemodule.ay_First_part < 2022) Or (Not Trim(DDEstring) = "" And IsNumeric(DDEstring)) Then

            If ITR_Verif_pending_date <> "" Then
                frmmain.Toolbar(0).Items(ModFilter.toolbar_index(frmmain.Toolbar(0), "ERETUPLOAD")).Visible = True

                ' This is an exact, case-sensitive compare, so only "TRUE" selects the "later
                ' edited" tooltip.
                If frmmain.msfg1.get_TextMatrix(9, 4) = "TRUE" Then
                    frmmain.Toolbar(0).Items(ModFilter.toolbar_index(frmmain.Toolbar(0), "ERETUPLOAD")).ToolTipText = "e-Filed on : " & ITR_Verif_pending_date & " and later edited. To view Summary of changes, go to 'View' menu --> Changes summary."
                Else
                    frmmain.Toolbar(0).Items(ModFilter.toolbar_index(frmmain.Toolbar(0), "ERETUPLOAD")).ToolTipText = "e-Filed on : " & ITR_Verif_pending_date & "."
                End If


            Else
                If filemodule.ay_First_part >= 2021 Then
                    ' Val gives 3, 4 or 5 for the recheck icon. For example "5" shows it, while
                    ' "6" or an empty status (Val 0) shows nothing.
                    If Val(DDEstring) >= 3 And Val(DDEstring) < 6 Then
                        frmmain.Toolbar(0).Items(ModFilter.toolbar_index(frmmain.Toolbar(0), "RETURNRECHECK")).Visible = True
                        frmmain.Toolbar(0).Items(ModFilter.toolbar_index(frmmain.Toolbar(0), "RETURNRECHECK")).Enabled = True
                        frmmain.Toolbar(0).Items(ModFilter.toolbar_index(frmmain.Toolbar(0), "RETURNRECHECK")).ToolTipText = "Click here to verify the e-Filing status"
                    End If
                End If
            End If
        Else
            ' The upload icon needs all three cells filled: date, row 1 col 26 and row 8 col 28.
            If ITR_Verif_pending_date <> "" And str_ITRFV_date <> "" And formid_LastGenerated <> "" Then
                frmmain.Toolbar(0).Items(ModFilter.toolbar_index(frmmain.Toolbar(0), "ERETUPLOAD")).Visible = True
                If frmmain.msfg1.get_TextMatrix(9, 4) = "TRUE" Then
                    frmmain.Toolbar(0).Items(ModFilter.toolbar_index(frmmain.Toolbar(0), "ERETUPLOAD")).ToolTipText = "e-Filed on : " & ITR_Verif_pending_date & " and later edited. To view Summary of changes, go to 'View' menu --> Changes summary."
                Else
                    frmmain.Toolbar(0).Items(ModFilter.toolbar_index(frmmain.Toolbar(0), "ERETUPLOAD")).ToolTipText = "e-Filed on : " & ITR_Verif_pending_date & "."
                End If
            ElseIf ITR_Verif_pending_date <> "" And str_ITRFV_date <> "" Then
                ' With both dates but no row 8 col 28 value, the upload icon still shows for a
                ' "RECTIFIED" row 2 col 4 or a "DEFECTIVE" row 6 col 9, compared without regard to
                ' case. Any other value shows verification pending.
                If UCase(frmmain.msfg1.get_TextMatrix(2, 4)) = "RECTIFIED" Or UCase(Trim(frmmain.msfg1.get_TextMatrix(6, 9))) = "DEFECTIVE" Then
                    frmmain.Toolbar(0).Items(ModFilter.toolbar_index(frmmain.Toolbar(0), "ERETUPLOAD")).Visible = True
                    If frmmain.msfg1.get_TextMatrix(9, 4) = "TRUE" Then
                        frmmain.Toolbar(0).Items(ModFilter.toolbar_index(frmmain.Toolbar(0), "ERETUPLOAD")).ToolTipText = "e-Filed on : " & ITR_Verif_pending_date & " and later edited. To view Summary of changes, go to 'View' menu --> Changes summary."
                    Else
                        frmmain.Toolbar(0).Items(ModFilter.toolbar_index(frmmain.Toolbar(0), "ERETUPLOAD")).ToolTipText = "e-Filed on : " & ITR_Verif_pending_date & "."
                    End If
                Else
                    frmmain.Toolbar(0).Items(ModFilter.toolbar_index(frmmain.Toolbar(0), "ITRVERFPEND")).Visible = True
                    frmmain.Toolbar(0).Items(ModFilter.toolbar_index(frmmain.Toolbar(0), "ITRVERFPEND")).Enabled = True
                    frmmain.Toolbar(0).Items(ModFilter.toolbar_index(frmmain.Toolbar(0), "ITRVERFPEND")).ToolTipText = "ITR-Verification pending"
                End If
            Else
                ' A cancelled-submission marker, matched case-insensitively, keeps recheck hidden
                ' and disabled even when a date exists.
                If InStr(1, DDEstring, "/SUBMIT_CANCELLED", vbTextCompare) > 0 Or InStr(1, DDEstring, "/OTP_WINDOW_CANCELLED", vbTextCompare) > 0 Or InStr(1, DDEstring, "/OTP_SUBMIT_CANCELLED", vbTextCompare) > 0 Or InStr(1, DDEstring, "/OTP_CANCELLED_AFTER15MIN", vbTextCompare) > 0 Then
                    frmmain.Toolbar(0).Items(ModFilter.toolbar_index(frmmain.Toolbar(0), "RETURNRECHECK")).Visible = False
                    frmmain.Toolbar(0).Items(ModFilter.toolbar_index(frmmain.Toolbar(0), "RETURNRECHECK")).Enabled = False
                Else
                    ' Recheck is offered when a date exists or the OTP window or
                    ' confirm-submission marker appears. It still needs AY 2021 or later.
                    If ITR_Verif_pending_date <> "" Or InStr(1, DDEstring, "/OTP_WIN_SHOWN", vbTextCompare) > 0 Or InStr(1, DDEstring, "/CONF_SUBM", vbTextCompare) > 0 Then
                        If filemodule.ay_First_part >= 2021 Then
                            frmmain.Toolbar(0).Items(ModFilter.toolbar_index(frmmain.Toolbar(0), "RETURNRECHECK")).Visible = True
                            frmmain.Toolbar(0).Items(ModFilter.toolbar_index(frmmain.Toolbar(0), "RETURNRECHECK")).Enabled = True
                            frmmain.Toolbar(0).Items(ModFilter.toolbar_index(frmmain.Toolbar(0), "RETURNRECHECK")).ToolTipText = "Click here to verify the e-Filing status"
                        End If
                    End If
                End If
            End If

        End If


        Exit Sub
ErrHandler:
        ' Any error leaves the icons as they stood when it was raised.
        modFunction.msglog(Err.Description & Space(10) & "show_ereturnupload_stage_icon", False, True)
    End Sub
    ''' <summary>
    ''' Each property change repeats the toolbar_index lookup by key. If one key fails, the items
    ''' after it keep their previous state.
    ''' </summary>
    Public Sub ereturnsatge_icons_hide()
        On Error GoTo ErrHandler

        frmmain.Toolbar(0).Items(ModFilter.toolbar_index(frmmain.Toolbar(0), "ERETUPLOAD")).Visible = False
        frmmain.Toolbar(0).Items(ModFilter.toolbar_index(frmmain.Toolbar(0), "RETURNRECHECK")).Visible = False
        frmmain.Toolbar(0).Items(ModFilter.toolbar_index(frmmain.Toolbar(0), "RETURNRECHECK")).Enabled = False
        frmmain.Toolbar(0).Items(ModFilter.toolbar_index(frmmain.Toolbar(0), "ITRVERFPEND")).Visible = False
        frmmain.Toolbar(0).Items(ModFilter.toolbar_index(frmmain.Toolbar(0), "ITRVERFPEND")).Enabled = False

        Exit Sub
ErrHandler:
        modFunction.msglog(Err.Description & Space(10) & "ereturnsatge_icons_hide", False, True)
    End Sub
    Public Function is_same_taxfile(ByVal DDEstring As Object) As Boolean
        On Error GoTo ErrHandler
        Dim pan_val_in_file, val_in_file As String
        ' For a deceased assessee the PAN comes from a grid formula. That formula picks one of two
        ' form fields depending on whether the first four characters of another value exceed 2015.
        If Trim(UCase(ModProcessFormula.getArgColVal("DESCEASEDASSESSE", DDEstring))) = "YES" Then 'CAP:3667
            pan_val_in_file = Replace(ModProcessFormula.get_result_from_formula(frmmain.msfg1, "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2015)?[REPLACE([FORM1GETVALF(@6.55.04.00.00.00IN2)]|&| |&|)]:[REPLACE([FORM1GETVALF(@1.00.17.09.00.00IN4)]|&| |&|)]]"), " ", "")
        Else
            ' Otherwise the PAN is txtname(6) with spaces removed.
            pan_val_in_file = Replace(frmmain.txtname(6).Text, " ", "")
        End If
        ' An empty file PAN never matches. PANs are compared trimmed, upper-cased and spaceless,
        ' while the AY must equal filemodule.AssYear exactly after trimming.
        If Not (Trim(pan_val_in_file) = "") _
        And Trim(UCase(pan_val_in_file)) = Trim(UCase(Replace(ModProcessFormula.getArgColVal("ASSEESSEE_PAN", DDEstring), " ", ""))) _
        And Trim(ModProcessFormula.getArgColVal("AY", DDEstring)) = filemodule.AssYear Then 'CAP:3894 
            ' The final test compares grid cell row 6 col 5 with UFNKEY, ignoring case. Only when
            ' all three tests pass is True set; otherwise the default False is returned.
            val_in_file = Trim(UCase(frmmain.msfg1.get_TextMatrix(6, 5)))
            If val_in_file = Trim(UCase(ModProcessFormula.getArgColVal("UFNKEY", DDEstring))) Then
                is_same_taxfile = True
            End If
        End If
        Exit Function
ErrHandler:
        modFunction.msglog(Err.Description & Space(10) & "is_same_taxfile", False, True)
    End Function
    Public Function isjson_validforbrowseimport(ByVal jsonfilepath As String, Optional ByVal gstr_tag As String = "") As Boolean
        On Error GoTo ErrHandler
        Dim leftstr As String
        Dim mon As String
        Dim jsondata As String
        Dim chksum_flag As Boolean

        ' The checks run in order: gstin, then chksum, then fp. Each failure shows one message
        ' code and returns False.
        leftstr = UCase(Trim(ReadJsonFile_TagValue(jsonfilepath, """gstin"":", False, True, False)))
        If leftstr = "" Then
            modTB.MsgWelrezo("2484", "", "", "")
        ElseIf leftstr <> UCase(Trim(Replace(ModProcessFormula.get_result_from_formula(frmmain.msfg1, "[GETVALF(@0.08.00.00.00.00IN22)]"), " ", ""))) Then
            modTB.MsgWelrezo("2415", "", "", "")
        Else
            leftstr = ReadJsonFile_TagValue(jsonfilepath, """chksum"":", False, True, chksum_flag)
            ' The file is rejected with 2485 whenever chksum_flag is True after the read.
            If chksum_flag Then
                modTB.MsgWelrezo("2485", "", "", "")
            Else
                leftstr = ReadJsonFile_TagValue(jsonfilepath, """fp"":", False, True, False)
                If Trim(leftstr) = "" Then
                    modTB.MsgWelrezo("2484", "", "", "")
                ElseIf Not Len(leftstr) = 6 Then
                    modTB.MsgWelrezo("2484", "", "", "")
                Else
                    mon = Mid(leftstr, 1, 2)
                    jsondata = Mid(leftstr, 3)
                    ' CShort fails on a non-numeric month, which sends control to the handler and
                    ' message 2484. The month name must equal the current GST month from the
                    ' formula.
                    If UCase(Trim(modFunction3.getmonthfromnumber(CShort(mon), True))) = UCase(Trim(ModProcessFormula.get_result_from_formula(frmmain.msfg1, ModProcessFormula.GetGlobalConstantValue("GetGSTCurMonth", "")))) Then
                        ' And binds tighter than Or. For months 1 to 3 the fp year is compared
                        ' with AssYear from its sixth character on; for later months it is
                        ' compared with ay_First_part. Thus "072023" passes only when
                        ' ay_First_part is 2023.
                        If mon <= 3 And Val(Mid(filemodule.AssYear, 6)) = Val(jsondata) Or mon > 3 And filemodule.ay_First_part = Val(jsondata) Then
                            Return True
                        Else
                            modTB.MsgWelrezo("2416", "", "", "")
                        End If
                    Else
                        modTB.MsgWelrezo("2416", "", "", "")
                    End If
                End If
            End If
        End If
        Exit Function
ErrHandler:
        ' Any runtime error is reported as the generic 2484 message before logging, and the
        ' function returns False.
        modTB.MsgWelrezo("2484", "", "", "")
        modFunction.msglog(Err.Description & Space(10) & "isjson_validforbrowseimport", False, True)
    End Function
    Public Function FormsToDispayinHomewindw() As String
        On Error GoTo ErrHandler

        ' On success the value returns here, so the handler is reached only on an error. In that
        ' case the function ends without setting a value and returns Nothing.
        Return ModProcessFormula.get_result_from_formula(frmmain.msfg1, ModProcessFormula.GetGlobalConstantValue("FormBasedOnTaxPayer_ForDisplay", ""))
ErrHandler:
        modFunction.msglog(Err.Description & Space(10) & "FormsToDispayinHomewindw", False, True)
    End Function

End Module
