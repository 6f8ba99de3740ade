' Holds several of the main form's checks: a gate that decides whether the loaded return may
' switch to a revised, rectified, defect-rectified or updated type, and a step that reads AIS
' reference ids packed in grid cell (9,1) and adds them to a browser command line. Startup helpers
' start a daily helper-program run, remove a cached browser-version file, and apply a registration
' code from a text file. The close handler clears the form's loaded state. Most routines read from
' and write to the grid msfg1 and log any error through msglog instead of raising it.
Imports Microsoft.VisualBasic.Compatibility

Partial Friend Class frmmain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True only by reaching the end; every earlier Exit Function and the error handler
    ''' leave the default False. The checks run in a fixed order: updated-return restrictions,
    ''' rectification year limit, read-only file, compulsory(), error lock, unlock prompt, an ITR
    ''' already entered, and finally Allow_return. reqoptionselected is passed by reference to
    ''' Allow_return.
    ''' </summary>
    Public Function can_change_filetype(ByVal filetype As String, Optional ByRef reqoptionselected As Boolean = False) As Boolean
        On Error GoTo errHandler
        Dim comment_by_tk As String
        Dim RetTypeText As String
        Dim revisedreturn_optchg As Boolean
        comment_by_tk = ""
        RetTypeText = ""
        ' Once the return is marked "Updated Return", a non-blank cell (1,26) blocks every change,
        ' and a blank one allows only another updated return.
        If Trim(msfg1.TextMatrix(2, 3)) = "Updated Return" Then
            If Trim(msfg1.TextMatrix(1, 26)) <> "" Then
                If UCase(Trim(filetype)) = "REVISED" Then
                    MsgWelrezo("2555", "", "", "")
                Else
                    MsgWelrezo("2546", "", "", "")
                End If
                Exit Function
            Else
                If UCase(Trim(filetype)) <> "UPDATED RETURN" Then
                    MsgWelrezo("2553", "", "", "")
                    Exit Function
                End If
            End If
        End If

        ' These texts fill the placeholders in the messages shown further down; "REVISED" and
        ' "UPDATED RETURN" leave RetTypeText blank.
        If UCase(Trim(filetype)) = "REVISED" Then
            comment_by_tk = "fill revised return"
        ElseIf UCase(Trim(filetype)) = "RECTIFIED" Then
            comment_by_tk = "file rectification return"
            RetTypeText = "Rectified return"
        ElseIf UCase(Trim(filetype)) = "DEFECT RECTIFIED" Then
            comment_by_tk = "file 'Return u/s 139(9)'"
            RetTypeText = "'Return u/s 139(9)'"
        ElseIf UCase(Trim(filetype)) = "UPDATED RETURN" Then
            comment_by_tk = "file updated return"
        End If

        If UCase(Trim(filetype)) = "RECTIFIED" Then
            ' For example, with ay_First_part 2023 and a stored highest year of 2022, message 1988
            ' is shown and the function returns False.
            If ay_First_part > Val(GetGlobalConstantValue("rectification_enabled_highest_AY", "")) Then
                MsgWelrezo("1988", "", "", "")
                Exit Function
            End If
        End If

        If CheckReadOnlyFile() Then
            Exit Function
        End If
        ' Years before 2015 skip compulsory() but still go through the lock and unlock checks.
        If ay_First_part < 2015 Then
            GoTo Not_applicable_for_older_years
        End If

        If compulsory() = 0 Then Exit Function
Not_applicable_for_older_years:
        If FileLockedByError = 1 Then
            MsgWelrezo(VC_errmsgid, "action", comment_by_tk, "")
            Exit Function
        End If

        If LockedFile Then
            If UnlockWithMsg(Me, 1, False, False) = False Then
                Exit Function
            End If
        End If

        ' Both outcomes of a passing ITR check jump to the same label. For non-revised types
        ' before 2015, the ITR check is skipped, while revised returns always need an ITR to be
        ' entered.
        If UCase(Trim(filetype)) <> "REVISED" Then
            If ay_First_part < 2015 Then GoTo Not_applicable_for_older_years1
            If Trim(itr_alreadyentered) = "" Then
                If UCase(Trim(filetype)) = "UPDATED RETURN" Then
                    MsgWelrezo("2547", "", "", "")
                Else
                    MsgWelrezo("1350", "RetType", RetTypeText, "")
                End If
                Exit Function
            Else
                GoTo Not_applicable_for_older_years1
            End If
        Else
            If Trim(itr_alreadyentered) = "" Then
                MsgWelrezo("632", "", "", "")
                Exit Function
            Else
                GoTo Not_applicable_for_older_years1
            End If
        End If
Not_applicable_for_older_years1:
        ' When cell (1,26) is blank, a defect-rectified change on a return whose (6,9) is
        ' DEFECTIVE, or a rectified change on one already marked RECTIFIED and not defective,
        ' skips Allow_return and succeeds directly.
        If Trim(msfg1.TextMatrix(1, 26)) = "" Then
            If UCase(Trim(filetype)) = "DEFECT RECTIFIED" And UCase(Trim(msfg1.TextMatrix(6, 9))) = "DEFECTIVE" Then
                revisedreturn_optchg = True
            ElseIf UCase(Trim(filetype)) = "RECTIFIED" And UCase(Trim(msfg1.TextMatrix(2, 4))) = "RECTIFIED" And Not (UCase(Trim(msfg1.TextMatrix(6, 9))) = "DEFECTIVE") Then
                revisedreturn_optchg = True
            End If
        End If

        If revisedreturn_optchg = False Then
            ' Appends a marker to proc_stack before calling Allow_return.
            proc_stack = (proc_stack + ">am")
            If Allow_return(filetype, reqoptionselected) = False Then
                Exit Function
            End If
        End If
        can_change_filetype = True
        Exit Function
errHandler:
        Call msglog(Err.Description & Space(10) & "can_change_filetype", False, True)
    End Function
    Private Sub ChkandCallPincodeDwnld()
        On Error GoTo ErrHandle
        Dim NeedDwnld As Boolean
        Dim tmpStr As String
        Dim L_Datestr As String
        Dim cust_Needpincode As String
        ' A stored date equal to today sets NeedDwnld, which suppresses the launch, so the helper
        ' runs at most once per day. If bAppOTPRunning is 1, the launch happens even when it
        ' already ran today.
        If GST_Software = 1 Then
            Exit Sub
        End If

        tmpStr = "#BATCHNO$" & batchno & "|"
        tmpStr = tmpStr & "#CUST_SLNO$&" & Label1(13).Text & "|"
        L_Datestr = ""
        Call GetCompInfoFromGrid(MDIItax.Msfg_AppInfo, "PINCODEMDB_DOWNLOAD", L_Datestr, "", Nothing)
        If Trim(L_Datestr) <> "" Then
            ' Both dates are reformatted to dd-mmm-yyyy, so only the day is compared. A stored
            ' value that cannot be parsed as a date raises an error here, which is logged, and
            ' nothing is launched.
            If DateDiff(DateInterval.Day, CDate(VB6.Format(CDate(L_Datestr), "dd-mmm-yyyy")), CDate(VB6.Format(Today, "dd-mmm-yyyy"))) = 0 Then
                NeedDwnld = True
            End If
        End If
        If bAppOTPRunning = 1 Then
            NeedDwnld = False
        End If
        If Not NeedDwnld Then
            cust_Needpincode = "76#NO$DownloadPincodeMdb" & tmpStr
            Call CheckAndShell(curdir1 + "\AutoRepair.exe", cust_Needpincode, False, AppWinStyle.NormalFocus, -1, "")
            ' The date is recorded right after the launch request, so a failed helper run is not
            ' retried until the next day.
            Call SaveCompInfoToGrid(MDIItax.Msfg_AppInfo, "PINCODEMDB_DOWNLOAD", VB6.Format(Today, "dd-mmm-yyyy"), "", Nothing, False, False, False)
        End If
        Exit Sub
ErrHandle:
        Call msglog(Err.Description & Space(10) & "ChkandCallPincodeDwnld", False, True)
    End Sub
    ''' <summary>
    ''' Adds reference ids to cmdLine only when the user confirms. Declining removes the stored key
    ''' and marks the file as edited.
    ''' </summary>
    Public Sub CheckReqAisDownload(ByVal strtag As String, ByRef cmdLine As String)
        On Error GoTo errHandler
        Dim refIdstr As String
        Dim Framestr As String
        Dim RefId As String
        Dim RefId2 As String
        Dim IsReqPdfJson As Integer
        Dim framestr2 As String
        RefId2 = ""
        ' The tag selects which key to read from cell (9,1); any unrecognised tag falls back to
        ' the spreadsheet key.
        If UCase(strtag) = "AIS_PDF" Then
            RefId = GetOrSetArgValue(msfg1.TextMatrix(9, 1), "#AISPDF_REFID$", "|", "", False, "")
            framestr2 = "PDF file"
        ElseIf UCase(strtag) = "ADVANCE TAX" Then
            RefId = GetOrSetArgValue(msfg1.TextMatrix(9, 1), "#AIS_ADVANCETAX_REFID$", "|", "", False, "")
            framestr2 = "data"
        ElseIf UCase(strtag) = "SELF-ASSESSMENT TAX PAID" Then
            RefId = GetOrSetArgValue(msfg1.TextMatrix(9, 1), "#AIS_SELFASSESMNTTAX_REFID$", "|", "", False, "")
            framestr2 = "data"
        Else
            RefId = GetOrSetArgValue(msfg1.TextMatrix(9, 1), "#AISXL_REFID$", "|", "", False, "")
            framestr2 = "data"
        End If
        ' The stored value is "frame^refid", and for self-assessment tax it is
        ' "frame^refid^refid2". For example, "F1^R1^R2" gives Framestr "F1", refIdstr "R1" and
        ' RefId2 "R2". A value without "^" does nothing.
        IsReqPdfJson = InStr(1, RefId, "^", vbTextCompare)
        If IsReqPdfJson > 0 Then
            Framestr = Mid(RefId, 1, IsReqPdfJson - 1)
            refIdstr = Mid(RefId, IsReqPdfJson + 1)
            If UCase(strtag) = "SELF-ASSESSMENT TAX PAID" Then
                IsReqPdfJson = InStr(1, refIdstr, "^", vbTextCompare)
                If IsReqPdfJson > 0 Then
                    RefId2 = Mid(refIdstr, IsReqPdfJson + 1)
                    refIdstr = Mid(refIdstr, 1, IsReqPdfJson - 1)
                End If
            End If
            If MsgWelrezo("2541", "pdforjson|ais_reqdatetime", framestr2 + "|" + refIdstr, "") = vbYes Then
                cmdLine = cmdLine & ChromeCmdlineformat(Framestr, "AIS_REFENCEID", "")
                If Trim(RefId2) <> "" Then
                    cmdLine = cmdLine & ChromeCmdlineformat(RefId2, "REFERENCE_ID_FY", "")
                End If
            Else
                If UCase(strtag) = "AIS_PDF" Then
                    ' The set mode of GetOrSetArgValue with an empty value rewrites the key, so
                    ' the same prompt is not offered again.
                    msfg1.TextMatrix(9, 1) = GetOrSetArgValue(msfg1.TextMatrix(9, 1), "#AISPDF_REFID$", "|", "", True, "")
                ElseIf UCase(strtag) = "ADVANCE TAX" Then
                    msfg1.TextMatrix(9, 1) = GetOrSetArgValue(msfg1.TextMatrix(9, 1), "#AIS_ADVANCETAX_REFID$", "|", "", True, "")
                ElseIf UCase(strtag) = "SELF-ASSESSMENT TAX PAID" Then
                    msfg1.TextMatrix(9, 1) = GetOrSetArgValue(msfg1.TextMatrix(9, 1), "#AIS_SELFASSESMNTTAX_REFID$", "|", "", True, "")
                Else
                    msfg1.TextMatrix(9, 1) = GetOrSetArgValue(msfg1.TextMatrix(9, 1), "#AISXL_REFID$", "|", "", True, "")
                End If
                setflags_forfile_edit(False)
            End If
        End If

        Exit Sub
errHandler:

        Call msglog(Err.Description & Space(10) & "CheckReqAisDownload", False, True)
    End Sub
    ''' <summary>
    ''' Returns True only when the user accepts the recheck prompt and return_recheck() has been
    ''' run. All other paths, including errors, return False.
    ''' </summary>
    Public Function showmsgfordoubticon() As Boolean
        On Error GoTo errHandler
        Dim ais_date As String
        Dim other_date As String
        ais_date = Trim(msfg1.TextMatrix(5, 26))
        other_date = Trim(msfg1.TextMatrix(1, 26))
        ' The prompt needs cell (5,26) to be filled, cell (1,26) to be blank, the RETURNRECHECK
        ' toolbar item to be visible, and no DIGEST_MISMATCH in cell (8,9).
        If ais_date <> "" And other_date = "" Then
            If Toolbar(0).Items(toolbar_index(Toolbar(0), "RETURNRECHECK")).Visible Then
                If InStr(1, Trim(msfg1.TextMatrix(8, 9)), "DIGEST_MISMATCH", vbTextCompare) = 0 Then
                    If MsgWelrezo("2544", "", "", "") = vbYes Then
                        return_recheck()
                        showmsgfordoubticon = True
                        Exit Function
                    End If
                End If
            End If
        End If
        Exit Function
errHandler:
        Call msglog(Err.Description & Space(10) & "showmsgfordoubticon", False, True)
    End Function
    Private Sub Checkchromedriverexist()
        On Error GoTo ErrHandle
        Dim fso As Scripting.FileSystemObject
        Dim tmpStr As String
        fso = New Scripting.FileSystemObject
        ' The cached version file is deleted only when the driver _102 file is present and neither
        ' _103 nor _104 is.
        If fso.FileExists(curdir1 + "\SupportPrg\ChromeWebBrowser\chromedriver_102.exe") And Not (fso.FileExists(curdir1 + "\SupportPrg\ChromeWebBrowser\chromedriver_103.exe")) And Not (fso.FileExists(curdir1 + "\SupportPrg\ChromeWebBrowser\chromedriver_104.exe")) Then
            If fso.FileExists(CurUserAPPpath & "\" & "lastchromeversion.txt") Then
                Call DeleteFileNew(CurUserAPPpath & "\" & "lastchromeversion.txt", "Checkchromedriverexist", "")
            End If
        End If

        fso = Nothing
        Exit Sub
ErrHandle:
        tmpStr = Err.Description & Space(10) & "Checkchromedriverexist"
        Call msglog(tmpStr, False, True)
    End Sub
    Private Sub ChkAndAutoRegister()
        On Error GoTo ErrHandle
        Dim F_No As Integer
        Dim RegStr As String, KeyStr As String
        Dim fso As Scripting.FileSystemObject
        Dim tmpStr As String
        fso = New Scripting.FileSystemObject
        ' UnRegister is checked again after the library call. If it is still set, the surrender
        ' document and a popup are opened.
        If fso.FileExists(curdir1 & "\RegInfo_Register.txt") Then
            If UnRegister Then
                F_No = FreeFile()
                FileOpen(F_No, curdir1 + "\RegInfo_Register.txt", OpenMode.Input, OpenAccess.Default, OpenShare.Shared)
                ' Only the first line of the file is read, and the code comes from its RegCode
                ' entry.
                RegStr = LineInput(F_No)
                FileClose(F_No)
                KeyStr = getArgColVal("RegCode", RegStr)
                If Trim(KeyStr) <> "" Then
                    Call CommonObj.ChkAndAutoRegisterSub_fromDll(KeyStr)

                    If UnRegister Then
                        Call CheckAndShellExecute(Me, "Open", curdir1 & "\SurrenderCode.rtf", "", "", 3, True, 0)
                        Call CheckAndShellExecute(Me, "Open", "\SupportPrg\Welrezo_PopUpMsg\Welrezo_PopUpMsg.exe", "`ST``I`33`I`", "", 1, False, 0)
                    End If
                End If
            End If
            ' The file is deleted whenever it exists, whether or not registration was attempted.
            ' An error before this line skips the delete, so the file is processed again on the
            ' next run.
            Call DeleteFileNew(curdir1 & "\RegInfo_Register.txt", "ChkAndAutoRegister", "")
        End If
        fso = Nothing
        Exit Sub
ErrHandle:
        fso = Nothing
        tmpStr = Err.Description & Space(10) & "ChkAndAutoRegister"
        Call msglog(tmpStr, False, True)
    End Sub
    Private Sub frmmain_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error GoTo ErrHandle
        ' Clearing the loaded-forms entry and IsFrmMainLoad lets other code see that the main form
        ' is no longer open. Errors are logged under the name Form_Unload.
        Call Unset_loadedformslist(Me.Name)
        IsFrmMainLoad = 0
        Exit Sub
ErrHandle:
        Call msglog(Err.Description & Space(10) & "Form_Unload", False, True)
    End Sub

    ''' <summary>
    ''' Exposes the designer's component container so callers can enumerate the form's non-visual
    ''' components.
    ''' </summary>
    Public Function FormComponents() As System.ComponentModel.ComponentCollection
        Return components.Components
    End Function
End Class
