' Menu click handlers for the main form. Each handler turns the clicked item's index in a menu
' control array into that item's Tag, upper-cases it, and uses Select Case to pick an action: an
' online portal login, a download helper launch, a GST window, a recent file, a clipboard copy or
' a file command. Several branches read or set shared module state, such as AssYear,
' ay_First_part, FORMGSTR3B_Ereturn, proc_stack and CurActiveForm. Every handler catches runtime
' errors with On Error GoTo and writes the error text plus its own name to msglog instead of
' raising it.
Imports ADODB
Imports TelvaNix.ModFilter
Imports TelvaNix.filemodule

Partial Friend Class frmmain
    Inherits System.Windows.Forms.Form

    Public Sub mnuOtherFormsOnline_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuOtherFormsOnline.Click

        Dim Index As Integer = mnuOtherFormsOnline.GetIndex(eventSender)
        On Error GoTo errHandler
        Dim UserName1 As String
        Dim Tablenm As String
        Dim formname As String
        Dim AY As String
        ' Tags are upper-cased, so menu Tag values match regardless of case. A Tag that matches no
        ' Case does nothing. In most branches the feature-block check runs first and the Chrome
        ' version check second, and login happens only if both pass.
        Select Case UCase(mnuOtherFormsOnline(Index).Tag)
            Case "FORM15CA"
                If modFunction2.BlockOnlineFeatures("ONLINE_OTHER_FORMS_15CA") Then Exit Sub
                If ChromeVersionValid(1) = True Then LoginToIT_Chrom("ONLINE_OTHER_FORMS_15CA")
            Case "FORM10E"
                If modFunction2.BlockOnlineFeatures("ONLINE_OTHER_FORMS_10E") Then Exit Sub
                If ChromeVersionValid(1) = True Then
                    ' For assessment years starting in 2018 or later, the shared
                    ' FORMGSTR3B_Ereturn value is set before mnuform10E_Click runs, so it is
                    ' already in place during that call. Earlier years log in to the portal
                    ' directly instead.
                    If ay_First_part >= 2018 Then
                        FORMGSTR3B_Ereturn = "FORM10E_ONLINE"
                        mnuform10E_Click(mnuform10E, New System.EventArgs())
                    Else
                        ' The year marker is built from AssYear. For example, a value of
                        ' "2023-2024" gives Mid(1,5) = "2023-" and Mid(8,2) = "24", so the marker
                        ' is "$AY%2023-24$AY%".
                        LoginToIT_Chrom("ONLINE_OTHER_FORMS_10E", "$AY%" & Mid(AssYear, 1, 5) & Mid(AssYear, 8, 2) & "$AY%")
                    End If
                End If
            Case "OTHER_ONLINE_FORMS"
                If modFunction2.BlockOnlineFeatures("ONLINE_OTHER_FORMS") Then Exit Sub
                If ChromeVersionValid(1) = True Then LoginToIT_Chrom("ONLINE_OTHER_FORMS", "$AY%" & Mid(AssYear, 1, 5) & Mid(AssYear, 8, 2) & "$AY%")
            Case "FORM9A"
                If modFunction2.BlockOnlineFeatures("ONLINE_OTHER_FORMS_9A") Then Exit Sub
                If ChromeVersionValid(1) = True Then LoginToIT_Chrom("ONLINE_OTHER_FORMS_9A", "$AY%" & Mid(AssYear, 1, 5) & Mid(AssYear, 8, 2) & "$AY%")
            Case "FORM10"
                If modFunction2.BlockOnlineFeatures("ONLINE_OTHER_FORMS_10") Then Exit Sub
                If ChromeVersionValid(1) = True Then LoginToIT_Chrom("ONLINE_OTHER_FORMS_10", "$AY%" & Mid(AssYear, 1, 5) & Mid(AssYear, 8, 2) & "$AY%")
            Case "FORM_67"
                If modFunction2.BlockOnlineFeatures("ONLINE_OTHER_FORMS_67") Then Exit Sub
                ' From 2018 on, Form 67 is prepared locally instead of through a portal login. For
                ' earlier years this branch falls through to the Chrome login with the AY marker.
                If ay_First_part >= 2018 Then
                    FORMGSTR3B_Ereturn = "FORM67_ONLINE"
                    ' FORMGSTR3B_Ereturn is cleared again when compulsory() does not return 1.
                    ' This way the value stays set only while the Form 67 document is actually
                    ' being produced.
                    If compulsory() <> 1 Then
                        FORMGSTR3B_Ereturn = ""
                    Else
                        ' For AssYear "2023-2024", Mid(3,2) = "23" and Mid(8) = "24". AY becomes
                        ' "2324" and formname becomes "FORM_67_2324".
                        AY = Mid(AssYear, 3, 2) & Mid(AssYear, 8)
                        Tablenm = "Form67"
                        formname = "FORM_67_" & AY
                        Call formtogrid(Me, msfg1)
                        ' Grid data is copied into MDIItax.MSFGforms for the Form67 table. If that
                        ' load fails, the shared value is cleared and no document is created.
                        If dataforforms_30(MDIItax.MSFGforms, Tablenm, ConOtherAY, , False) = False Then
                            FORMGSTR3B_Ereturn = ""
                            Exit Sub
                        End If
                        ' mnuform10E is disabled only for the duration of common_click. An error
                        ' raised inside common_click jumps straight to errHandler, which does not
                        ' re-enable it.
                        mnuform10E.Enabled = False
                        common_click(formname, "DOC", 0, 0, -1, False, "", False, 0)
                        mnuform10E.Enabled = True
                    End If
                Else
                    If ChromeVersionValid(1) = True Then LoginToIT_Chrom("ONLINE_OTHER_FORMS_67", "$AY%" & Mid(AssYear, 1, 5) & Mid(AssYear, 8, 2) & "$AY%")
                End If
            Case "FORM10BD"
                If modFunction2.BlockOnlineFeatures("FORM10BD") Then Exit Sub
                If ChromeVersionValid(1) Then
                    ' The financial year is the year before ay_First_part. For ay_First_part =
                    ' 2024, Mid("2024",3,2) = "24", so FYString is "$FY%2023-24$FY%".
                    Dim FYString As String = "$FY%" & (ay_First_part - 1) & "-" & Mid(ay_First_part, 3, 2) & "$FY%"
                    LoginToIT_Chrom("FORMS_10BD", FYString)
                End If
        End Select
        Exit Sub
errHandler:
        UserName1 = Err.Description & Space(10) & "mnuOtherFormsOnline_Click"
        Call msglog(UserName1)
    End Sub
    Public Sub mnuOtherFormsDept_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuOtherFormsDept.Click
        Dim Index As Integer = mnuOtherFormsDept.GetIndex(eventSender)
        On Error GoTo errHandler
        Dim FileSearch As String
        Dim UserName1 As String
        Select Case UCase(mnuOtherFormsDept(Index).Tag)
            Case "DEPT_FORM15CB"
                ' With setup option 2, the feature check must pass before the download helper may
                ' be launched. Other setup options skip the check.
                If InstalledSetupOption = 2 Then
                    If Not ChkFeatureAvailable(Me, "BLANKS", True, False) Then Exit Sub
                End If
                ' WebDownload.exe is expected in curdir1. The argument string passes
                ' pipe-separated #Key$Value pairs that choose which form the helper downloads.
                FileSearch = curdir1 & "\WebDownload.exe"
                Call CheckAndShell(FileSearch, "#Identity$Hiddendownload15CB|#RunAs$DIRECTPLAY|#GetDownloadDetailsFromGrid$YES|", False)
            Case "DEPT_FORM15CA"
                If InstalledSetupOption = 2 Then
                    If Not ChkFeatureAvailable(Me, "BLANKS", True, False) Then Exit Sub
                End If
                FileSearch = curdir1 & "\WebDownload.exe"
                Call CheckAndShell(FileSearch, "#Identity$Hiddendownload15CA|#RunAs$DIRECTPLAY|#GetDownloadDetailsFromGrid$YES|", False)
        End Select

        Exit Sub
errHandler:
        UserName1 = Err.Description & Space(10) & "mnuOtherFormsDept_Click"
        Call msglog(UserName1)
    End Sub
    Public Sub mnuQutrGSTmonth_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuQutrGSTmonth.Click
        Dim Index As Integer = mnuQutrGSTmonth.GetIndex(eventSender)
        On Error GoTo errHandler
        ' A GST window cannot open while txtname(12) is blank. The user gets message 1670 and
        ' focus moves to that box.
        If Trim(txtname(12).Text) = "" Then
            MsgWelrezo("1670")
            txtname(12).Focus()
            Exit Sub
        End If
        Select Case UCase(Trim(mnuQutrGSTmonth(Index).Tag))
            ' Each quarter is passed as the number of its last month: Apr-Jun is 6, Jul-Sep is 9,
            ' Oct-Dec is 12 and Jan-Mar is 3.
            Case "QTR_APRJUN"
                Call OpenGST_SubWindow("GST_MONTH", 6)
            Case "QTR_JULSEP"
                Call OpenGST_SubWindow("GST_MONTH", 9)
            Case "QTR_OCTDEC"
                Call OpenGST_SubWindow("GST_MONTH", 12)
            Case "QTR_JANMAR"
                Call OpenGST_SubWindow("GST_MONTH", 3)
        End Select
        Exit Sub

errHandler:
        Dim UserName1 As String
        UserName1 = Err.Description & Space(10) & "mnuQutrGSTmonth_Click"
        Call msglog(UserName1)
    End Sub
    Public Sub mnuRecentList_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuRecentList.Click
        Dim AY_Check As String
        Dim lstr As String
        Dim rs As Scripting.FileSystemObject
        Dim Index As Integer = mnuRecentList.GetIndex(eventSender)
        On Error GoTo errHandler
        lstr = ""

        rs = New Scripting.FileSystemObjectClass
        ' Index 0 and the highest index in the menu array are excluded, so only the items in
        ' between open recent files.
        If Index > 0 And mnuRecentList.UBound > Index Then
            Dim i As Integer
            ' Rows of MDIItax.MsfgRecent hold the menu index in column 0, the assessment year in
            ' column 1 and the file path in column 2. The first row whose column 0 equals Index
            ' wins.
            For i = 1 To MDIItax.MsfgRecent.Rows - 1
                If Index = MDIItax.MsfgRecent.get_TextMatrix(i, 0) Then
                    AY_Check = MDIItax.MsfgRecent.get_TextMatrix(i, 1)
                    lstr = MDIItax.MsfgRecent.get_TextMatrix(i, 2)
                    Exit For
                End If
            Next i
            ' If no grid row matched, lstr stays empty. FileExists then fails and message 475 is
            ' shown with an empty path.
            If rs.FileExists(lstr) Then
                ' A trail marker is appended to proc_stack before each open call. The same pattern
                ' is used for the file-menu commands below.
                proc_stack &= ">av"
                openselect(False, False, lstr)
            Else
                MsgWelrezo("475", "filePath", lstr)
            End If
        End If
        rs = Nothing

        Exit Sub
errHandler:
        Dim UserName1 As String
        UserName1 = Err.Description & Space(10) & "mnuRecentList_Click"
        Call msglog(UserName1)
    End Sub

    Public Sub mnurightclick_copy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnurightclick_copy.Click
        On Error GoTo errHandler
        ' Integer division picks the grid. Values 0 to 14 copy the current cell of msfgxml, values
        ' 15 to 29 copy the current cell of msfgWarning, and any other value copies nothing.
        If xml_err_view \ 15 = 0 Then
            If CommonObj.SetClipboardText(msfgxml.get_TextMatrix(msfgxml.Row, msfgxml.Col)) = False Then Exit Sub
        ElseIf xml_err_view \ 15 = 1 Then
            If CommonObj.SetClipboardText(msfgWarning.get_TextMatrix(msfgWarning.Row, msfgWarning.Col)) = False Then Exit Sub
        End If
        Exit Sub
errHandler:
        Dim UserName1 As String
        UserName1 = Err.Description & Space(10) & "mnurightclick_copy_Click"
        Call msglog(UserName1)
    End Sub
    ''' <summary>
    ''' Unlike the other handlers, this one receives Index directly and reads its Tag from
    ''' MDIItax.mnuGSTService rather than from a control array on this form.
    ''' </summary>
    Public Sub mnuGSTService_Click(ByRef Index As Integer)
        On Error GoTo errHandler
        Select Case UCase(Trim(MDIItax.mnuGSTService(Index).Tag))
            Case "VIEWSUBMSN"
                GST_OnlineMenuloginBasedonId("GST_VIEWSUBMSN")
            Case "VIEWNOTICE"
                ' The notice and certificate views pass True as the third argument, which the
                ' submission view leaves at its default.
                GST_OnlineMenuloginBasedonId("GST_VIEWNOTICE", , True)
            Case "VIEWCERT"
                GST_OnlineMenuloginBasedonId("GST_VIEWCERT", , True)
        End Select
        Exit Sub
errHandler:
        Dim UserName1 As String
        UserName1 = Err.Description & Space(10) & "mnuGSTService_Click"
        Call msglog(UserName1)
    End Sub

    ''' <summary>
    ''' The four quarterly handlers differ only in the quarter code they pass. Apr-Jun is "1",
    ''' Jul-Sep is "2", Oct-Dec is "3" and Jan-Mar is "4". Each disables its own menu item while the
    ''' call runs, so it cannot be clicked again during processing.
    ''' </summary>
    Public Sub mnusubcmpAprJun_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnusubcmpAprJun.Click
        Dim Index As Integer = mnusubcmpAprJun.GetIndex(eventSender)
        On Error GoTo errHandler
        Dim str1 As String
        str1 = UCase(Trim(mnusubcmpAprJun(Index).Tag))
        mnusubcmpAprJun(Index).Enabled = False
        mnuGSTRereturnArr_Click_Event("GSTRCMP", str1, "1")
        mnusubcmpAprJun(Index).Enabled = True
        Exit Sub
errHandler:
        Dim UserName1 As String
        UserName1 = Err.Description & Space(10) & "mnusubcmpAprJun_Click"
        Call msglog(UserName1)
    End Sub

    Public Sub mnusubcmpJanMar_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnusubcmpJanMar.Click
        Dim Index As Integer = mnusubcmpJanMar.GetIndex(eventSender)
        On Error GoTo errHandler
        Dim str1 As String
        str1 = UCase(Trim(mnusubcmpJanMar(Index).Tag))
        mnusubcmpJanMar(Index).Enabled = False
        mnuGSTRereturnArr_Click_Event("GSTRCMP", str1, "4")
        mnusubcmpJanMar(Index).Enabled = True
        Exit Sub
errHandler:
        Dim UserName1 As String
        UserName1 = Err.Description & Space(10) & "mnusubcmpJanMar_Click"
        Call msglog(UserName1)
    End Sub

    Public Sub mnusubcmpJulSep_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnusubcmpJulSep.Click
        Dim Index As Integer = mnusubcmpJulSep.GetIndex(eventSender)
        On Error GoTo errHandler
        Dim str1 As String
        str1 = UCase(Trim(mnusubcmpJulSep(Index).Tag))
        mnusubcmpJulSep(Index).Enabled = False
        mnuGSTRereturnArr_Click_Event("GSTRCMP", str1, "2")
        mnusubcmpJulSep(Index).Enabled = True
        Exit Sub
errHandler:
        Dim UserName1 As String
        UserName1 = Err.Description & Space(10) & "mnusubcmpJulSep_Click"
        Call msglog(UserName1)
    End Sub

    Public Sub mnusubcmpOctDec_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnusubcmpOctDec.Click
        Dim Index As Integer = mnusubcmpOctDec.GetIndex(eventSender)
        On Error GoTo errHandler
        Dim str1 As String
        str1 = UCase(Trim(mnusubcmpOctDec(Index).Tag))
        mnusubcmpOctDec(Index).Enabled = False
        mnuGSTRereturnArr_Click_Event("GSTRCMP", str1, "3")
        mnusubcmpOctDec(Index).Enabled = True
        Exit Sub
errHandler:
        Dim UserName1 As String
        UserName1 = Err.Description & Space(10) & "mnusubcmpOctDec_Click"
        Call msglog(UserName1)
    End Sub

    Public Sub mnusubDownData2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnusubDownData2.Click
        Dim Index As Integer = mnusubDownData2.GetIndex(eventSender)
        On Error GoTo errHandler
        Dim strTag As String
        strTag = UCase(Trim(mnusubDownData2(Index).Tag))
        If strTag = "GSTR9CDWDTWORD" Then
        ElseIf strTag = "GSTR9CDWDTPDF" Then
        ElseIf strTag = "GSTR9CDWDTIMPORT" Then
        End If

        Exit Sub
errHandler:
        Dim UserName1 As String
        UserName1 = Err.Description & Space(10) & "mnusubDownData2_Click"
        Call msglog(UserName1)
    End Sub
    Public Sub mnusubfile_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnusubfile.Click
        Dim Index As Integer = mnusubfile.GetIndex(eventSender)
        On Error GoTo errHandler
        proc_stack &= ">aw"
        ' File-menu clicks are routed through mnusubfile_Click_Event, so other code can run the
        ' same commands by passing a tag string.
        mnusubfile_Click_Event(CStr(mnusubfile(Index).Tag))
        Exit Sub
errHandler:
        Dim UserName1 As String
        UserName1 = Err.Description & Space(10) & "mnusubfile_Click"
        Call msglog(UserName1)
    End Sub
    Public Sub mnusubfile_Click_Event(ByRef sTag As String)
        On Error GoTo errHandler
        Select Case UCase(Trim(sTag))
            Case "FILEGRIDOPEN"
                ' When the GST edition is active and frmfbt is the current form, that form must
                ' close before a grid or file opens. If its grid is visible, the first
                ' Picexit_Click closes the grid and the second closes the form.
                If GST_Software = 1 Then
                    If UCase(Trim(CurActiveForm)) = "FRMFBT" Then
                        If frmfbt.msfg_fbt.Visible Then
                            frmfbt.Picexit_Click(Nothing, New System.EventArgs())
                        End If
                        Call frmfbt.Picexit_Click(Nothing, New System.EventArgs())
                        ' If CurActiveForm is still FRMFBT after the exit calls, the form did not
                        ' close. The open is then abandoned.
                        If UCase(Trim(CurActiveForm)) = "FRMFBT" Then Exit Sub
                    End If
                End If
                proc_stack &= ">b1"
                Call mnuopengrid_Click()
            Case "FILEOPEN"
                If GST_Software = 1 Then
                    If UCase(Trim(CurActiveForm)) = "FRMFBT" Then
                        If frmfbt.msfg_fbt.Visible Then
                            frmfbt.Picexit_Click(Nothing, New System.EventArgs())
                        End If
                        Call frmfbt.Picexit_Click(Nothing, New System.EventArgs())

                        If UCase(Trim(CurActiveForm)) = "FRMFBT" Then Exit Sub
                    End If
                End If
                proc_stack &= ">b2"
                openselect(False, False, "", 0, "", 0)
            Case "FILESAVE"
                ' Save goes to frmfbt's own save handler only when the GST edition is active and
                ' frmfbt is the current form. In every other case the main form's save runs.
                If GST_Software = 1 And UCase(Trim(CurActiveForm)) = "FRMFBT" Then
                    Call frmfbt.mnusave_Click(Nothing, New System.EventArgs())
                Else
                    Call mnusave_Click()
                End If
            Case "ANOTHER_CAERP"
                Call MnuPYCurrFileOpen_Click("ANOTHER_CAERP")
            ' "ANOTHER_CAERP" and "LASTAY_FILE" share MnuPYCurrFileOpen_Click and are told apart
            ' only by the tag string passed to it.
            Case "LASTAY_FILE"
                Call MnuPYCurrFileOpen_Click("LASTAY_FILE")
            Case "FILEGRDVAL"
                Call mnu_gridval_chg_Click()
            Case "FILEOLDPYIMPORT"
                proc_stack &= ">b3"
                Call mnuyrchange_Click()
            Case "FILESAVEAS"
                Call mnusaveas_Click()
        End Select
        Exit Sub
errHandler:
        Dim UserName1 As String
        UserName1 = Err.Description & Space(10) & "mnusubfile_Click_Event"
        Call msglog(UserName1)
    End Sub

End Class
