' Copies the user's edits from the options grid into the main settings grid frmmain.MsfgInter(0),
' then carries out each changed setting's side effects. The first pass matches rows by the
' uppercased text in column 15 and copies each changed value pair. It writes the "old" column only
' in the main grid, so MsfgOptionsGrid still shows which rows changed. The second pass uses that
' difference, or row visibility when grpTypeDisplayed is -1, and branches on the internal name in
' column 17. Local flags order the database and connection cases, and gathered messages are shown
' at the end.
Imports ADODB
Imports System
Imports System.Math
Imports Microsoft.VisualBasic.Compatibility
Imports System.Runtime.InteropServices
Partial Friend Class frmSettings
    Inherits System.Windows.Forms.Form
   
    ''' <summary>
    ''' AvoidUnload is set True when a database conversion or connection change fails and the row is
    ''' reverted; it is never set back to False here, so a True passed in stays True.
    ''' </summary>
    Sub ApplySettings(Optional ByRef AvoidUnload As Boolean = False)
        On Error GoTo ErrLabel

        Dim donesvrchng As Boolean
        Dim donefrmchng As Boolean
        Dim donessncusrpass As Boolean
        Dim donemdfldf As Boolean
        Dim ExportPassword As Boolean
        Dim Msg As String
        Dim RowCount As Integer
        Dim ServerConfigChange As Boolean

        Dim ColExeFldName As Integer
        Dim colInterSkipServer As Integer
        Dim colInterFormNameonScreen As Integer
        Dim colNewVal As Integer
        Dim colrecFlg As Integer
        Dim colInternalName As Integer
        Dim colOption As Integer
        Dim colOldVal As Integer
        Dim colUserPrg As Integer
        Dim colUserPrgOld As Integer
        Dim colUsrNAmeOld As Integer
        Dim colUsrNameNew As Integer

        Dim InitRow As Integer
        Dim lastRow As Integer
        Dim curRow As Integer
        Dim GetCurr As Integer
        Dim colSerial As Integer
        Dim msgg As String
        Dim InternalNm, Formname As String
        Dim DataFound As Boolean
        ' Column map used by both passes, in pairs of current and previous value: 4 with 6, 3 with
        ' 5, and 22 with 23; column 15 keys the lookup, 17 holds the internal name, 8 the option
        ' code, 9 the "TB" marker and 20 the "O"/"C" code.
        colInterFormNameonScreen = 15
        colInterSkipServer = 12
        ' With 10 rows, lastRow is 9 and both passes read rows 3 to 9; with 3 rows or fewer
        ' neither pass runs.
        lastRow = MsfgOptionsGrid.Rows - 1
        colExeFldName = 9
        colInternalName = 17
        colSerial = 7
        colOption = 8
        colOldVal = 20
        ' Rows 0 to 2 are never read; the second loop repeats this start as a literal 3, so both
        ' must change together.
        InitRow = 3
        colNewVal = 4
        colrecFlg = 6
        colUserPrg = 3
        colUserPrgOld = 5
        ServerConfigChange = False
        GetCurr = 0
        Msg = ""
        msgg = ""

        colUsrNAmeOld = 23
        colUsrNameNew = 22

        For curRow = InitRow To lastRow
            InternalNm = UCase(Trim(MsfgOptionsGrid.get_TextMatrix(curRow, colInterFormNameonScreen)))

            ' A result of -1 means no main-grid row has this key, and the row is left out of the
            ' first pass.
            GetCurr = getrownum(InternalNm, colInterFormNameonScreen, frmmain.MsfgInter(0), 1)
            If GetCurr <> -1 Then
                ' Option code picks which value pairs are compared: "F" uses 4/6, "P" uses 3/5,
                ' opt_PrgAndUserLevel uses both 3/5 and 22/23, "U" uses 22/23, and blank uses 4/6
                ' and 3/5; any other code copies nothing.
                If UCase(Trim(MsfgOptionsGrid.get_TextMatrix(curRow, colOption))) = "F" Then
                    ' Comparison trims and ignores case, so "yes" against "YES " is not a change,
                    ' while the copy below keeps the text exactly as typed.
                    If UCase(Trim(MsfgOptionsGrid.get_TextMatrix(curRow, colNewVal))) <> UCase(Trim(MsfgOptionsGrid.get_TextMatrix(curRow, colrecFlg))) Then
                        frmmain.MsfgInter(0).set_TextMatrix(GetCurr, colNewVal, MsfgOptionsGrid.get_TextMatrix(curRow, colNewVal))
                        ' Setting the previous-value column equal to the new one leaves the
                        ' main-grid row reading as unchanged.
                        frmmain.MsfgInter(0).set_TextMatrix(GetCurr, colrecFlg, frmmain.MsfgInter(0).get_TextMatrix(GetCurr, colNewVal))

                    End If
                ElseIf UCase(Trim(MsfgOptionsGrid.get_TextMatrix(curRow, colOption))) = "P" Then
                    If UCase(Trim(MsfgOptionsGrid.get_TextMatrix(curRow, colUserPrg))) <> UCase(Trim(MsfgOptionsGrid.get_TextMatrix(curRow, colUserPrgOld))) Then
                        frmmain.MsfgInter(0).set_TextMatrix(GetCurr, colUserPrg, MsfgOptionsGrid.get_TextMatrix(curRow, colUserPrg))
                        frmmain.MsfgInter(0).set_TextMatrix(GetCurr, colUserPrgOld, frmmain.MsfgInter(0).get_TextMatrix(GetCurr, colUserPrg))

                    End If
                ElseIf UCase(Trim(MsfgOptionsGrid.get_TextMatrix(curRow, colOption))) = opt_PrgAndUserLevel Then
                    If UCase(Trim(MsfgOptionsGrid.get_TextMatrix(curRow, colUserPrg))) <> UCase(Trim(MsfgOptionsGrid.get_TextMatrix(curRow, colUserPrgOld))) Then
                        frmmain.MsfgInter(0).set_TextMatrix(GetCurr, colUserPrg, MsfgOptionsGrid.get_TextMatrix(curRow, colUserPrg))
                        frmmain.MsfgInter(0).set_TextMatrix(GetCurr, colUserPrgOld, frmmain.MsfgInter(0).get_TextMatrix(GetCurr, colUserPrg))

                    End If
                    If UCase(Trim(MsfgOptionsGrid.get_TextMatrix(curRow, colUsrNameNew))) <> UCase(Trim(MsfgOptionsGrid.get_TextMatrix(curRow, colUsrNAmeOld))) Then
                        frmmain.MsfgInter(0).set_TextMatrix(GetCurr, colUsrNameNew, MsfgOptionsGrid.get_TextMatrix(curRow, colUsrNameNew))
                        frmmain.MsfgInter(0).set_TextMatrix(GetCurr, colUsrNAmeOld, frmmain.MsfgInter(0).get_TextMatrix(GetCurr, colUsrNameNew))

                    End If

                ElseIf UCase(Trim(MsfgOptionsGrid.get_TextMatrix(curRow, colOption))) = "U" Then
                    If UCase(Trim(MsfgOptionsGrid.get_TextMatrix(curRow, colUsrNameNew))) <> UCase(Trim(MsfgOptionsGrid.get_TextMatrix(curRow, colUsrNAmeOld))) Then
                        frmmain.MsfgInter(0).set_TextMatrix(GetCurr, colUsrNameNew, MsfgOptionsGrid.get_TextMatrix(curRow, colUsrNameNew))
                        frmmain.MsfgInter(0).set_TextMatrix(GetCurr, colUsrNAmeOld, frmmain.MsfgInter(0).get_TextMatrix(GetCurr, colUsrNameNew))

                    End If
                ElseIf Trim(MsfgOptionsGrid.get_TextMatrix(curRow, colOption)) = "" Then

                    If UCase(Trim(MsfgOptionsGrid.get_TextMatrix(curRow, colNewVal))) <> UCase(Trim(MsfgOptionsGrid.get_TextMatrix(curRow, colrecFlg))) Then
                        frmmain.MsfgInter(0).set_TextMatrix(GetCurr, colNewVal, MsfgOptionsGrid.get_TextMatrix(curRow, colNewVal))
                        frmmain.MsfgInter(0).set_TextMatrix(GetCurr, colrecFlg, frmmain.MsfgInter(0).get_TextMatrix(GetCurr, colNewVal))

                    End If
                    If UCase(Trim(MsfgOptionsGrid.get_TextMatrix(curRow, colUserPrg))) <> UCase(Trim(MsfgOptionsGrid.get_TextMatrix(curRow, colUserPrgOld))) Then
                        frmmain.MsfgInter(0).set_TextMatrix(GetCurr, colUserPrg, MsfgOptionsGrid.get_TextMatrix(curRow, colUserPrg))
                        frmmain.MsfgInter(0).set_TextMatrix(GetCurr, colUserPrgOld, frmmain.MsfgInter(0).get_TextMatrix(GetCurr, colUserPrg))

                    End If
                End If

            End If
        Next
        ' These flags link the connection cases below: a failure sets donesvrchng, a successful
        ' server or port change sets donefrmchng, and the other two limit their cases to one call
        ' per pass.
        donesvrchng = False
        donefrmchng = False

        donessncusrpass = False
        donemdfldf = False
        Dim UpdateControlVal As Boolean
        For curRow = 3 To MsfgOptionsGrid.Rows - 1
            ' Rows marked "TB" were still copied in the first pass but get no side effects here.
            If UCase(Trim(MsfgOptionsGrid.get_TextMatrix(curRow, colExeFldName))) = "TB" Then
                GoTo Nextrow
            End If

            InternalNm = UCase(Trim(MsfgOptionsGrid.get_TextMatrix(curRow, colInternalName)))



            If InternalNm <> "" Then
                UpdateControlVal = False
                Dim HiddeninCurClient As Boolean

                HiddeninCurClient = False

                ' In this display mode any visible row counts as changed, except rows whose column
                ' 20 is "O" or "C"; those, and every row in other modes, use the same old/new
                ' comparison as the first pass.
                If grpTypeDisplayed = -1 Then
                    If (UCase(Trim(MsfgOptionsGrid.get_TextMatrix(curRow, colOldVal))) = "O") Or (UCase(Trim(MsfgOptionsGrid.get_TextMatrix(curRow, colOldVal))) = "C") Then
                        'there is no need to change options
                        HiddeninCurClient = True
                    End If
                End If

                If grpTypeDisplayed = -1 And HiddeninCurClient = False Then
                    ' Zero height marks a hidden row, so only rows the user could see are applied.
                    If MsfgOptionsGrid.get_RowHeight(curRow) > 0 Then
                        UpdateControlVal = True

                    End If
                Else
                    If UCase(Trim(MsfgOptionsGrid.get_TextMatrix(curRow, colOption))) = "F" Then
                        If UCase(Trim(MsfgOptionsGrid.get_TextMatrix(curRow, colNewVal))) <> UCase(Trim(MsfgOptionsGrid.get_TextMatrix(curRow, colrecFlg))) Then
                            UpdateControlVal = True
                        End If
                    ElseIf UCase(Trim(MsfgOptionsGrid.get_TextMatrix(curRow, colOption))) = "P" Then
                        If UCase(Trim(MsfgOptionsGrid.get_TextMatrix(curRow, colUserPrg))) <> UCase(Trim(MsfgOptionsGrid.get_TextMatrix(curRow, colUserPrgOld))) Then
                            UpdateControlVal = True
                        End If
                    ElseIf UCase(Trim(MsfgOptionsGrid.get_TextMatrix(curRow, colOption))) = opt_PrgAndUserLevel Then
                        If UCase(Trim(MsfgOptionsGrid.get_TextMatrix(curRow, colUserPrg))) <> UCase(Trim(MsfgOptionsGrid.get_TextMatrix(curRow, colUserPrgOld))) Then
                            UpdateControlVal = True
                        End If
                        If UCase(Trim(MsfgOptionsGrid.get_TextMatrix(curRow, colUsrNameNew))) <> UCase(Trim(MsfgOptionsGrid.get_TextMatrix(curRow, colUsrNAmeOld))) Then
                            UpdateControlVal = True
                        End If

                    ElseIf UCase(Trim(MsfgOptionsGrid.get_TextMatrix(curRow, colOption))) = "U" Then
                        If UCase(Trim(MsfgOptionsGrid.get_TextMatrix(curRow, colUsrNameNew))) <> UCase(Trim(MsfgOptionsGrid.get_TextMatrix(curRow, colUsrNAmeOld))) Then
                            UpdateControlVal = True
                        End If
                    ElseIf Trim(MsfgOptionsGrid.get_TextMatrix(curRow, colOption)) = "" Then
                        If UCase(Trim(MsfgOptionsGrid.get_TextMatrix(curRow, colNewVal))) <> UCase(Trim(MsfgOptionsGrid.get_TextMatrix(curRow, colrecFlg))) Then
                            UpdateControlVal = True
                        End If
                        If UCase(Trim(MsfgOptionsGrid.get_TextMatrix(curRow, colUserPrg))) <> UCase(Trim(MsfgOptionsGrid.get_TextMatrix(curRow, colUserPrgOld))) Then
                            UpdateControlVal = True
                        End If

                    End If
                End If

                If UpdateControlVal Then
                    If UCase(Trim(InternalNm)) = "SETCOLOR" Then
                        If InstalledSetupOption = 1 Then
                            ' Centers the progress frame on the form by working in twips and
                            ' converting back; for a 400-pixel-high form and a 100-pixel frame,
                            ' Top comes out at about 150 pixels.
                            fraPBar.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Me.Height) / 2 - VB6.PixelsToTwipsY(fraPBar.Height) / 2)
                            fraPBar.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.Width) / 2 - VB6.PixelsToTwipsX(fraPBar.Width) / 2)
                            fraPBar.BringToFront()
                            fraPBar.Visible = True
                            fraPBar.Refresh()
                            ' The chosen colour comes from column 3 of this row, and the progress
                            ' bar shows the work while the frame is visible.
                            BorderColorSettings(MsfgOptionsGrid.get_TextMatrix(curRow, colUserPrg), pBar)
                            fraPBar.Visible = False
                        Else
                            msgg = "Border colour could not be changed as you have installed 'Express' version of the software. After full installation of the software, try again."
                            ' The message text is kept for the final prompt, and GetCurSetting is
                            ' called for BORDERCOL with the row's previous value from column 5.
                            Call GetCurSetting(frmmain.MsfgInter(0), "BORDERCOL", 1, True, MsfgOptionsGrid.get_TextMatrix(curRow, colUserPrgOld), False)
                        End If
                    ElseIf UCase(Trim(InternalNm)) = "ICONCHANGE" Then
                        frmmain.Form3CDToolBarImageLoad()
                        '*** the structure of database will be changed when changed from access to sql. then quickly apply the settings.
                    ElseIf UCase(Trim(InternalNm)) = "DBTYPECHNG" Then
                        ' Set before the conversion runs, so even a failed conversion makes every
                        ' later server, port, login, file and path row in this pass skip its own
                        ' change.
                        ServerConfigChange = True
                        ' DATABASE_OPT is read from the main grid, which the first pass has
                        ' already updated, so this sees the newly chosen type.
                        If UCase(Trim(GetCurSetting(frmmain.MsfgInter(0), "DATABASE_OPT", 0, False, , False))) = "ACCESS" Then
                            'Do Some Conversion Here for first time only.
                            If SQLTOACCESSConversion(False) = False Then
                                ' A failed conversion reverts this row and asks the caller to keep
                                ' the form open.
                                SetBackSetting(curRow)
                                AvoidUnload = True
                            Else
                                CallExetoApplyDBtypesetting(InternalNm, MsfgOptionsGrid)
                            End If
                        Else
                            'Do Some Conversion Here for first time only .the structure of tables should be changed.
                            If UCase(Trim(GetCurSetting(frmmain.MsfgInter(0), "DATABASE_OPT", 0, False, , False))) = "MS SQL" Then
                                If SQLConversion(2) = False Then
                                    SetBackSetting(curRow)
                                    AvoidUnload = True
                                Else
                                    '***Server is changed. database is changed so copy the latest client/Server exe
                                    CallExetoApplyDBtypesetting(InternalNm, MsfgOptionsGrid)
                                End If

                            End If
                        End If
                    ElseIf UCase(Trim(InternalNm)) = "SVRCHNG" Then
                        ' Skipped when a database type change has already been handled earlier in
                        ' this pass.
                        If Not ServerConfigChange Then
                            If SQLConnectionChange_ApplySetting(3) = False Then
                                SetBackSetting(curRow)
                                ' Marks the failure so later port, login and file rows revert
                                ' themselves instead of trying another connection change.
                                donesvrchng = True
                                AvoidUnload = True
                            Else
                                ' After a successful server change, later port, login and file
                                ' rows are skipped without being reverted.
                                donefrmchng = True
                                '***Server name changed. copy the latest client/Server exe

                                CallExetoApplyDBtypesetting(InternalNm, MsfgOptionsGrid)
                            End If
                        End If
                    ElseIf UCase(Trim(InternalNm)) = "PORTNUMCHNG" Then
                        ' Runs only if neither a database type change nor a server change has
                        ' already been applied in this pass.
                        If (Not ServerConfigChange) And (Not donefrmchng) Then
                            If donesvrchng Then
                                SetBackSetting(curRow)
                            Else
                                If SQLConnectionChange_ApplySetting(4) = False Then
                                    SetBackSetting(curRow)
                                    donesvrchng = True
                                    AvoidUnload = True
                                Else
                                    donefrmchng = True
                                    ' *** Server port changed copy the latest client/Server exe
                                    CallExetoApplyDBtypesetting(InternalNm, MsfgOptionsGrid)
                                End If

                            End If
                        End If
                    ElseIf UCase(Trim(InternalNm)) = "AUTHCHNG" Or UCase(Trim(InternalNm)) = "UNAMECHNG" Or UCase(Trim(InternalNm)) = "PWDCHNG" Then
                        ' The three login settings share one connection change, and
                        ' donessncusrpass keeps it to a single call however many of them changed.
                        If (Not ServerConfigChange) And (Not donefrmchng) And (Not donessncusrpass) Then
                            If donesvrchng Then
                                SetBackSetting(curRow)
                            Else
                                If SQLConnectionChange_ApplySetting(1) = False Then
                                    SetBackSetting(curRow)
                                    donesvrchng = True
                                    AvoidUnload = True
                                Else
                                    ' Unlike the server, port and file cases, success here calls
                                    ' CallExetoApplyDBtypesetting nowhere.
                                    donessncusrpass = True

                                End If

                            End If
                        End If
                    ElseIf UCase(Trim(InternalNm)) = "MDFCHNG" Or UCase(Trim(InternalNm)) = "LDFCHNG" Then
                        ' MDFCHNG and LDFCHNG share one connection change, limited to a single
                        ' call by donemdfldf.
                        If (Not ServerConfigChange) And (Not donefrmchng) And (Not donemdfldf) Then
                            If (donesvrchng) Then
                                SetBackSetting(curRow)
                            Else
                                If SQLConnectionChange_ApplySetting(2) = False Then
                                    SetBackSetting(curRow)
                                    donesvrchng = True
                                    AvoidUnload = True
                                Else
                                    donemdfldf = True
                                    '***mdf,ldf loc changed copy the latest client/Server exe
                                    CallExetoApplyDBtypesetting(InternalNm, MsfgOptionsGrid)
                                End If

                            End If

                        End If
                    ElseIf UCase(Trim(InternalNm)) = "DBPATHCHNG" Then
                        ' A path change makes no connection call of its own; it is only reverted
                        ' when an earlier connection change in this pass failed.
                        If (Not ServerConfigChange) And (Not donefrmchng) And (Not donemdfldf) Then
                            If donesvrchng Then
                                SetBackSetting(curRow)
                            End If
                        End If
                    ElseIf UCase(Trim(InternalNm)) = "DOMAINUSER" Then
                        DomainUser_Onchange()
                  
                    ElseIf UCase(Trim(InternalNm)) = "UPDATEPOWERUSER" Then
                        ' The power-user update runs only when CanEdit is 1.
                        If CanEdit = 1 Then SetPowerUserVriable()

                    ElseIf UCase(Trim(InternalNm)) = UCase("ViewMenuChanges") Then
                        ' The menu items are touched only when bit 1 of DatabaseType is set; for
                        ' example DatabaseType 3 qualifies and 2 does not.
                        If (DatabaseType And 1) = 1 Then
                            If UCase(Trim(GetCurSetting(frmmain.MsfgInter(0), "ITR_MIS", 0, False, , False))) = "YES" Then
                                ' Each menu item's visibility follows its setting in the main
                                ' grid: "YES" shows it and any other value hides it.
                                MDIItax.mnusubviews(menu_index(MDIItax.mnusubviews, "ADV_MIS")).Visible = True
                            Else
                                MDIItax.mnusubviews(menu_index(MDIItax.mnusubviews, "ADV_MIS")).Visible = False
                            End If
                            If UCase(Trim(GetCurSetting(frmmain.MsfgInter(0), "ADV_MIS_ENABLE", 0, False, , False))) = "YES" Then
                                MDIItax.mnusubviews(menu_index(MDIItax.mnusubviews, "MIS_EXTRA_DET")).Visible = True
                            Else
                                MDIItax.mnusubviews(menu_index(MDIItax.mnusubviews, "MIS_EXTRA_DET")).Visible = False
                            End If
                        End If
                    ElseIf UCase(Trim(InternalNm)) = "EFILE_PSWD" Or UCase(Trim(InternalNm)) = "GST_EFILE_PSWD" Then

                        ' Both e-file password settings lead to the same call, with False passed
                        ' in each case.
                        If avoid_password_save(False) Then
                            delete_password_db(False)
                        End If

                    ElseIf UCase(Trim(InternalNm)) = "EFILE_PSWD_GTI" Then
                        ' Runs only when FileLockedByError is 0 and ReadOnlyFile is empty.
                        If FileLockedByError = 0 And ReadOnlyFile = "" Then
                            If avoid_password_save(ExportPassword) Then
                                ' ExportPassword starts False, so the export and message steps run
                                ' only if it is True after the call above.
                                If ExportPassword Then
                                    If frmmain.PassworExportToXl(True) Then

                                        delete_password_db(False)
                                        ' The stored password is deleted from the database only
                                        ' after the spreadsheet export reports success.
                                        MsgWelrezo("2099", "SETTING_GTI", currformat(Trim(GetCurSetting(frmmain.MsfgInter(0), "EFILE_PSWD_GTI", 0, False, , False)), True, "", False, False), "")
                                    End If
                                End If
                            End If
                        End If
                    ElseIf GST_Software = 1 And UCase(Trim(InternalNm)) = "GSP_UPLOAD_METHOD" Then
                        ' With the GSP upload method the API menu is shown; in both branches the
                        ' DSC registration item ends up hidden.
                        If UCase(Trim(GST_EretrunUploadMethod("", False))) = "GSP" Then
                            MDIItax.mnuGSTusrsrvcs(menu_index(MDIItax.mnuGSTusrsrvcs, ("GST_ENABLE_API_WEB"))).Visible = True
                            MDIItax.mnuOnlineArray(menu_index(MDIItax.mnuOnlineArray, "REG_DSC")).Visible = False
                        Else
                            MDIItax.mnuOnlineArray(menu_index(MDIItax.mnuOnlineArray, "REG_DSC")).Visible = False
                            MDIItax.mnuGSTusrsrvcs(menu_index(MDIItax.mnuGSTusrsrvcs, ("GST_ENABLE_API_WEB"))).Visible = False
                            ' For other upload methods the API menu reappears only when the
                            ' formula behind GST_GSTR3B_GETGIVEN_SLNO evaluates to "YES".
                            If UCase(Trim(get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GST_GSTR3B_GETGIVEN_SLNO", "")))) = "YES" Then
                                MDIItax.mnuGSTusrsrvcs(menu_index(MDIItax.mnuGSTusrsrvcs, ("GST_ENABLE_API_WEB"))).Visible = True
                            End If
                        End If

                    ElseIf UCase(Trim(InternalNm)) = "ROWHEIGHT_SETTINGS" Then
                        ' Val turns a non-numeric entry in column 22 into 0, which is what
                        ' row_height_setting then receives.
                        row_height_setting(Val(MsfgOptionsGrid.get_TextMatrix(curRow, colUsrNameNew)))

                    ElseIf UCase(Trim(InternalNm)) = "DEFAULT_DATESETTINGS" Then
                        ' Any value in column 3 other than "CURRENT DATE", after trim and case
                        ' folding, clears the flag.
                        If UCase(Trim(MsfgOptionsGrid.get_TextMatrix(curRow, colUserPrg))) = "CURRENT DATE" Then
                            defaultfillingdate = True
                        Else : defaultfillingdate = False
                        End If

                    Else

                        ' Every internal name not matched above sets this warning; repeats
                        ' reassign the same text, so it appears once.
                        Msg = "Changes made here will affect computation. Please re-check computation!" & vbCrLf & vbCrLf
                        If InStr(1, InternalNm, "%%F%%ED%%", vbTextCompare) > 0 Then
                            'caller form is edit.vb.no need to call process variables
                        Else
                            ' Passing the internal name to CALL_processIndexes with frmmain.msfg1
                            ' reprocesses the computation tied to this setting.
                            Call CALL_processIndexes(InternalNm, frmmain.msfg1, False)

                        End If
                    End If
                End If
            End If
Nextrow:
        Next


        ' Messages are shown only outside GST mode, when flgBigFirmSettings is not 1 and
        ' grpTypeDisplayed is not -1; otherwise they are dropped silently.
        If Trim(Msg) <> "" Or Trim(msgg) <> "" Then
            If GST_Software <> 1 Then
                If flgBigFirmSettings <> 1 AndAlso grpTypeDisplayed <> -1 Then
                    MsgBoxvb6((Msg & msgg), MsgBoxStyle.Information, "Welrezo")
                End If
            End If
        End If
        Exit Sub
ErrLabel:
        ' Any runtime error stops the rest of the pass and is only logged with the method name, so
        ' changes already applied stay in place and AvoidUnload keeps whatever value it had
        ' reached.
        msglog((Err.Description & Space(10) & "ApplySettings"), False, True)
    End Sub


End Class
