' Holds shared module routines for several tasks: copying an edited value into matching rows of
' the main flex grid, turning a stored quarter code into a quarter name, starting the
' browser-based GST CMP return, swapping in a staged .sktsan file, going back to the ITR forms,
' and sharing data folders over the network. VC_flexrw_src_main relies on the main grid's layout:
' column 8 holds each row's key, column 9 a blank marker and column 14 the qualified row id. It
' reports its results through ByRef flags that the caller owns. Module globals such as
' ay_First_part, rowsel, colsel, FromItr and Processformula_calledproc carry state between these
' routines and their callees. Every routine traps its errors at an ErrHand label and logs them.
Option Strict Off
Option Explicit On
Imports ADODB
Imports VB = Microsoft.VisualBasic
Partial Module modFunction3

    ''' <summary>
    ''' Writes val1 into column colnum of every grid row that shares Rowind's key prefix and matches
    ''' it outside a two-character slot. On success it sets VersionCon_FileSave to 1 and either
    ''' queues the row id in PF_Pending_MAIN or recalculates the row at once. If a conversion step
    ''' or any runtime error fails, ErrWhileMinorVerConv is set to 1.
    ''' </summary>
    Public Sub VC_flexrw_src_main(ByVal Rowind As String, ByRef startRw As Integer, ByVal val1 As String, ByRef colnum As String, ByRef ErrWhileMinorVerConv As Byte, ByRef new_Value As String, ByRef strtemp As String, ByRef VersionCon_FileSave As Byte, ByRef argument_col_str As String, ByRef PF_Pending_MAIN As String, ByRef rsvmc As ADODB.Recordset)
        ''if you change anything in this function then please change the copy of function sourcerw_flex_main
        On Error GoTo ErrHand
        Dim ind As String
        Dim rowindCroppedE As String
        Dim ErecordInd As String
        Dim rowno As Integer
        Dim Irow As Integer
        Dim sourcequalrwE As String
        Dim copyqualrwE As String
        Dim checkForblank As Boolean

        Dim Blankargumentstr As String
        ' Rowind is split at its first "E". For example, "12.3.04E5" gives rowindCroppedE
        ' "12.3.04" and ErecordInd "5". When there is no "E", Mid receives a length of -1 and
        ' raises, so control goes to ErrHand.
        rowindCroppedE = Mid(Rowind, 1, InStr(1, UCase(Trim(Rowind)), "E") - 1)
        ErecordInd = Mid(Rowind, InStr(1, UCase(Trim(Rowind)), "E") + 1)
        ' startRw is looked up from the text before the first dot ("12" in the example). A result
        ' of -1 means no row is touched and the method returns normally.
        startRw = arrindexposition(Mid(rowindCroppedE, 1, InStr(1, rowindCroppedE, ".") - 1))
        If startRw <> -1 Then

            checkForblank = False

            ' From 2021 on, an ONLYFLEX=YES entry in the record's Arguments limits writes to rows
            ' whose column 9 is "0".
            If ay_First_part >= 2021 Then
                If Not IsDBNull(rsvmc.Fields("Arguments").Value) Then
                    Blankargumentstr = getArgColVal("ONLYFLEX", CStr(rsvmc.Fields("Arguments").Value))
                    If UCase(Trim(Blankargumentstr)) = "YES" Then checkForblank = True
                End If
            End If

            With frmmain.msfg1

                ' Rows with the same key prefix must be contiguous from startRw, because the loop
                ' ends at the first row whose prefix differs.
                For Irow = startRw To .Rows - 1

                    ind = .TextMatrix(Irow, 8)

                    If Mid(ind, 1, InStr(1, ind, ".") - 1) = Mid(rowindCroppedE, 1, InStr(1, rowindCroppedE, ".") - 1) Then
                        If checkForblank = False Or .TextMatrix(Irow, 9) = "0" Then

                            ' The two characters at ErecordInd and ErecordInd+1 are left out of
                            ' the comparison. With ErecordInd 5, characters 1–4 and 7 onward must
                            ' equal those of rowindCroppedE, while characters 5–6 may differ, so
                            ' every copy of the source row matches.
                            sourcequalrwE = Mid(.TextMatrix(Irow, 14), 1, (ErecordInd - 1))
                            copyqualrwE = Mid(.TextMatrix(Irow, 14), (ErecordInd + 2))


                            If Mid(rowindCroppedE, 1, ErecordInd - 1) = sourcequalrwE And Mid(rowindCroppedE, ErecordInd + 2) = copyqualrwE Then


                                ' strtemp is reset to val1 for each row so that one row's
                                ' conversion never feeds into the next.
                                strtemp = val1

                                ' For these columns, and for 25/26 from 2023, the value is
                                ' converted using this row's own two-character slot from column 8.
                                ' A conversion failure sets ErrWhileMinorVerConv and stops the
                                ' whole loop.
                                If Val(colnum) = 21 OrElse Val(colnum) = 13 OrElse Val(colnum) = 28 OrElse Val(colnum) = 23 OrElse Val(colnum) = 22 OrElse Val(colnum) = 30 OrElse (ay_First_part >= 2023 AndAlso (Val(colnum) = 25 OrElse Val(colnum) = 26)) Then
                                    VersionCon_FileSave = 1
                                    strtemp = setdatafornextsource(strtemp, ErecordInd, Mid(.TextMatrix(Irow, 8), ErecordInd, 2), ErrWhileMinorVerConv, True)
                                    If ErrWhileMinorVerConv = 1 Then Exit Sub
                                End If

                                rowsel = Irow
                                colsel = CShort(colnum)

                                ' rowno is the position of "*" in the cropped key. ind is the
                                ' column-8 text from that position up to the next dot; for
                                ' example, key "12.07.4" with rowno 4 gives "07". Without a "*",
                                ' rowno is 0, and Mid raises.
                                If colnum = 13 Then ''Pls keep formula column at last bcz they change the original formula in this col.
                                    rowno = InStr(1, Trim(rowindCroppedE), "*")
                                    ind = .TextMatrix(rowsel, 8)
                                    ind = Mid(ind, CShort(rowno), (InStr(CShort(rowno), ind, ".") - CShort(rowno)))
                                    .TextMatrix(rowsel, CInt(colnum)) = setdatafornextFlexRow(strtemp, rowno, ind, ErrWhileMinorVerConv, True)
                                    If ErrWhileMinorVerConv = 1 Then Exit Sub
                                Else

                                    ' For other columns, the value is first tried as a replacement
                                    ' rule and then as a formula. Only when both decline is it
                                    ' written raw and the input check run.
                                    If Not replace_newvalue_ver_mc_yrch(frmmain.msfg1, strtemp, new_Value, colnum, Irow, argument_col_str) Then
                                        If Not if_formula_get_result(frmmain.msfg1, Irow, colnum, strtemp, argument_col_str) Then


                                            .TextMatrix(Irow, CInt(colnum)) = strtemp

                                            check_and_make_input(frmmain.msfg1, argument_col_str, Irow, CInt(Val(colnum)))
                                        End If
                                    End If

                                End If

                                VersionCon_FileSave = 1 ''this is stored in Fileversion_mincon from ProcessFormula after loadright

                                ' From 2015 on, recalculation is deferred by collecting row ids.
                                ' Earlier years run processformula immediately for the row.
                                If ay_First_part >= 2015 Then
                                    ' Wrapping both sides in pipes makes only whole ids match. For
                                    ' example, "A" is found in "|A|B" but not in "|AB".
                                    If InStr(1, "|" & PF_Pending_MAIN & "|", "|" & .TextMatrix(Irow, 14) & "|", CompareMethod.Text) = 0 Then
                                        PF_Pending_MAIN = PF_Pending_MAIN & "|" & .TextMatrix(Irow, 14)
                                    End If
                                Else
                                    ' Processformula_calledproc names the caller only for the
                                    ' duration of this call and is cleared afterwards.
                                    Processformula_calledproc = "VC_flexrw_src_main"
                                    processformula(frmmain.msfg1, Irow, False, False, False, False, False, False, "", 0)
                                    Processformula_calledproc = ""
                                End If
                            End If
                        End If
                    Else
                        Exit For
                    End If
                Next
            End With
        End If
        Exit Sub
ErrHand:
        ' rsvmc is ByRef, so clearing it here also clears the caller's recordset variable.
        ErrWhileMinorVerConv = 1
        rsvmc = Nothing
        Call SpecialErrorMsgLog(Err.Description, "VC_flexrw_src_main", "Rowind:" & Rowind & ",colnum:" & colnum & ",startRw:" & startRw & ",strtemp:" & strtemp, Nothing, True, True, False, False, -1)
    End Sub


    ''' <summary>
    ''' Derives the GST CMP quarter from cell (2,57) of frmfbt.msfg1 and returns its month range,
    ''' also passing back the quarter number and the quarter's last month. Any result other than 1
    ''' to 4, or an error, returns "" and leaves month_val unchanged.
    ''' </summary>
    Public Function returnQuarter(Optional ByRef quarterval As String = "", Optional ByRef month_val As String = "") As String
        Dim quartertemp As String
        Dim getTotalOfQ As String
        returnQuarter = ""
        On Error GoTo ErrHand

        quartertemp = Trim(frmfbt.msfg1.TextMatrix(2, 57))
        getTotalOfQ = GetGlobalConstantValue("GSTCMPQUARTERID", "")
        ' Two characters are read at the position of "*" in the GSTCMPQUARTERID pattern. The
        ' quarter is then 1 + that value − GSTCMPQUARTERVALUE; for example, "05" with a base of 4
        ' gives 2, which is "Jul-Sep" and "September".
        quarterval = Mid(Trim(frmfbt.msfg1.TextMatrix(2, 57)), InStr(1, getTotalOfQ, "*"), 2)
        quarterval = 1 + Val(quarterval) - Val(GetGlobalConstantValue("GSTCMPQUARTERVALUE", ""))
        Select Case Trim(quarterval)
            Case "1"
                returnQuarter = "Apr-Jun"
                month_val = "June"
            Case "2"
                returnQuarter = "Jul-Sep"
                month_val = "September"
            Case "3"
                returnQuarter = "Oct-Dec"
                month_val = "December"
            Case "4"
                returnQuarter = "Jan-Mar"
                month_val = "March"
        End Select
        Exit Function
ErrHand:
        Call msglog(Err.Description & Space(TokenStatistics) & "returnQuarter", False, True)
    End Function


    ''' <summary>
    ''' Builds a command line for the GST CMP return and passes it to LoginToIT_Chrom as a
    ''' GSTRCMP_SAVE request. The command line is the basic details, then the form name, then either
    ''' the form data or a nil-return flag.
    ''' </summary>
    Public Sub FormGSTRcmp_EreturnToChrome()
        Dim s_cmdline As String
        Dim BasicDetailStr As String
        s_cmdline = ""
        On Error GoTo ErrHand
        ' If the nil-return formula evaluates to YES, only the nil-return marker is sent instead
        ' of the form labels.
        If UCase(Trim(get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("IS_GSTRCMP_NIL_RETURN", "")))) <> "YES" Then
            Call PrepareCmndlneFormsLable(s_cmdline)
        Else
            s_cmdline = ChromeCmdlineformat("YES", "GSTRCMP_NILRETURN", "")
        End If
        BasicDetailStr = GST_GetBasicDetailsForCmdLine(False, False)

        BasicDetailStr = BasicDetailStr & ChromeCmdlineformat("GSTRCMP", "GSTFORMNAME", "")
        Call LoginToIT_Chrom("GSTRCMP_SAVE", BasicDetailStr & s_cmdline, True, False, "", False, "", False)

        Exit Sub
ErrHand:
        Call msglog(Err.Description & Space(TokenStatistics) & "FormGSTR3B_EreturnToChrome", False, True)
    End Sub

    ''' <summary>
    ''' Replaces filename with its staged filename.sktsan copy. It returns True only when the staged
    ''' file existed and was moved into place. If there is no staged file, or the delete or move
    ''' fails, it returns False.
    ''' </summary>
    Public Function ChkAndReplace_SKTSANfile(ByRef filename As String) As Boolean
        On Error GoTo ErrHand
        ChkAndReplace_SKTSANfile = False
        Dim fs As New Scripting.FileSystemObject
        ' The existing target is deleted first so that the move does not collide with it.
        If fs.FileExists(filename & ".sktsan") Then
            If fs.FileExists(filename) Then
                If Not DeleteFileNew(filename, "ChkAndReplace_SKTSANfile", "") Then Exit Function
            End If
            If Not MoveFileNew(filename & ".sktsan", filename, "ChkAndReplace_SKTSANfile") Then Exit Function
            ChkAndReplace_SKTSANfile = True
        End If
        fs = Nothing
        Exit Function
ErrHand:
        fs = Nothing
        Call msglog(Err.Description & Space(TokenStatistics) & "ChkAndReplace_SKTSANfile", False, True)

    End Function

    ''' <summary>
    ''' Clears the FromItr flag, re-enters the ITR form named by frmforms_form_name and then opens
    ''' its enter-details view. The flag is cleared on the error path as well.
    ''' </summary>
    Public Sub BackToITR()
        On Error GoTo ErrHand
        FromItr = 0
        frmmain.EnterITRForms(frmforms_form_name, True, False, False)
        frmmain.toolbar_enterdetailsclick(False, False, "")
        Exit Sub
ErrHand:
        FromItr = 0
        Call msglog(Err.Description & Space(TokenStatistics) & "BackToITR", False, True)

    End Sub


    ''' <summary>
    ''' Shares the program's data folders through the external ShareFolders.exe, and afterwards
    ''' re-saves any stored paths that now point into a shared folder. Administrator rights are
    ''' required. When messages are allowed, the user is guided through dialogs and sharing only
    ''' goes ahead for a multi-user setup that already has its shortcut. With AvoidMsg, all dialogs
    ''' are skipped and sharing runs directly.
    ''' </summary>
    Public Sub ShareWelrezoFolders(Optional ByVal manualflag As Boolean = False, Optional ByVal AvoidMsg As Boolean = False)

        'Called from ShareFolders ocx or if Rtool active.
        'If manualflag =true then we will open a msgscreen how to share dataforlders manually.

        On Error GoTo ErrHand
        Dim CMD As String
        Dim retval_check As String
        Dim selected_folders, selected_folders_add, selected_folders_add_Manual, selected_pcnames As String
        Dim Selected_folder_shortcutname As String = ""
        Dim Slect_shareFolders_row As String
        Dim commonfolder_forshare As String
        Dim selected_folders_array() As String
        Dim ubnd2, intloop, label_count As Integer
        Dim multiuser_flag, shortcuticon_created, backup_flag As Boolean
        Dim managementfolder, commonVCfolder As String
        Dim fs As Scripting.FileSystemObject
        Dim selectedfolder_label As String

        selected_folders_add = ""
        selected_folders_add_Manual = ""
        selected_pcnames = ""
        selectedfolder_label = ""
        Slect_shareFolders_row = ""

        fs = New Scripting.FileSystemObject
        If Not IsAdministrator() Then
            If Not AvoidMsg Then Call MsgWelrezo("1865", "", "", "")
            fs = Nothing
            Exit Sub
        End If
        selected_folders = GetWelrezoFolderShaingInfo(multiuser_flag, shortcuticon_created, selected_pcnames, selected_folders_add, selected_folders_add_Manual, manualflag)

        ' The last "*" in the PC list becomes " and " by way of reversal. For example,
        ' "PC1*PC2*PC3" is reversed to "3CP*2CP*1CP", the first "*" is replaced with " dna ", and
        ' reversing back gives "PC1*PC2 and PC3". This edited list is also what goes into the
        ' command.
        If Trim(selected_pcnames) <> "" Then
            If InStr(1, selected_pcnames, "*") > 0 Then
                selected_pcnames = Replace(StrReverse(selected_pcnames), "*", StrReverse(" and "), 1, 1, CompareMethod.Text)
                selected_pcnames = StrReverse(selected_pcnames)
            End If
        End If

        ' The numbered lists built here take the form "     1. folder" and are used only by the
        ' dialogs below.
        If Not AvoidMsg Then
            If Trim(selected_folders_add) <> "" Then
                label_count = 1
                selected_folders_array = Split(selected_folders_add, "*")

                If selected_folders_add = "" Then
                    ubnd2 = -1
                Else
                    ubnd2 = UBound(selected_folders_array)
                End If
                For intloop = LBound(selected_folders_array) To ubnd2
                    If Trim(selected_folders_array(intloop)) <> "" Then
                        If selectedfolder_label = "" Then
                            selectedfolder_label = Space(5) & label_count & ". " & Trim(selected_folders_array(intloop))
                        Else
                            selectedfolder_label = selectedfolder_label & vbCrLf & Space(5) & label_count & ". " & Trim(selected_folders_array(intloop))
                        End If
                        label_count = label_count + 1
                    End If
                Next
            End If

            If manualflag = True Then
                If Trim(selected_folders_add_Manual) <> "" Then
                    label_count = 1
                    selected_folders_array = Split(selected_folders_add_Manual, "*")

                    If selected_folders_add_Manual = "" Then
                        ubnd2 = -1
                    Else
                        ubnd2 = UBound(selected_folders_array)
                    End If
                    For intloop = LBound(selected_folders_array) To ubnd2
                        If Trim(selected_folders_array(intloop)) <> "" Then
                            If Slect_shareFolders_row = "" Then
                                Slect_shareFolders_row = Space(5) & label_count & ". " & Trim(selected_folders_array(intloop))
                            Else
                                Slect_shareFolders_row = Slect_shareFolders_row & vbCrLf & Space(5) & label_count & ". " & Trim(selected_folders_array(intloop))
                            End If
                            label_count = label_count + 1
                        End If
                    Next
                End If
            End If
            commonfolder_forshare = UCase(Replace(selected_pcnames, "*", ","))

            ' Manual mode only shows instructions and optional help, then returns without sharing
            ' anything.
            If manualflag = True Then
                If multiuser_flag = True Then
                    If Trim(Slect_shareFolders_row) = "" Then
                        If MsgWelrezo("1519", "folderlist", selectedfolder_label, "") = vbYes Then
                            Call Show_help(frmmain, "", "", "", Get_BKM_OSwise(GetGlobalConstantValue("ShareFolder_Help", "")))
                        End If
                    Else
                        If MsgWelrezo("1229", "folderlist|folderlist2", Slect_shareFolders_row & "|" & selectedfolder_label, "") = vbYes Then
                            Call Show_help(frmmain, "", "", "", Get_BKM_OSwise(GetGlobalConstantValue("ShareFolder_Help", "")))
                        End If
                    End If
                Else
                    MsgWelrezo("1520", "folderlist", selected_folders, "")
                End If
                fs = Nothing
                Exit Sub
            End If

            ' A multi-user setup without a shortcut gets one created and is told about it, then
            ' the method returns. Sharing continues only once the shortcut exists and the user
            ' does not answer No.
            If multiuser_flag = True Then
                If shortcuticon_created Then
                    If MsgWelrezo("1518", "folderlist", selectedfolder_label, "") = vbNo Then Exit Sub
                Else
                    Selected_folder_shortcutname = CreateShortCutforsharing()
                    MsgWelrezo("1517", "PCNAMES|SHORTCUT", commonfolder_forshare & "|" & Selected_folder_shortcutname, "")
                    fs = Nothing
                    Exit Sub
                End If
            Else
                MsgWelrezo("1520", "folderlist", selected_folders, "")
                fs = Nothing
                Exit Sub
            End If
        End If
        If Trim(selected_pcnames) <> "" Then
            Selected_folder_shortcutname = CreateShortCutforsharing()
        End If

        ' The command is a sequence of "#KEY$value|" pairs. Only FOLDERLIST is sent when the
        ' folder list is blank, and in that case the tool is not run.
        CMD = "#FOLDERLIST$" & selected_folders_add & "|"
        If Trim(selected_folders_add) <> "" Then
            CMD = CMD & "#SW_NAME$" & ProductTitle & "|" & "#EXE_TOOPEN$TelvaNix.exe|" & "#GST$" & IIf(GST_Software = 1, "YES", "NO") & "|#NW_PCNAMES$" & selected_pcnames & "|#SHOWMSG$" & IIf(AvoidMsg = False, "YES", "NO") & "|#SHORTCUTNAME$" & Selected_folder_shortcutname & "|"

            shellExecuteAndWait(frmmain, curdir1 & "\SupportPrg\ShareFolders\ShareFolders.exe", CMD, 10000)

            ' Each of the data, management and backup folder parents is matched against the shared
            ' list by case-insensitive substring. When it is found and confirmed as shared, its
            ' stored path is saved again.
            If InStr(1, selected_folders_add, fs.GetParentFolderName(data_folder_path), CompareMethod.Text) > 0 Then
                If ispathalreadyshared(fs.GetParentFolderName(data_folder_path)) = True Then
                    Call save_Data_Path(False, False)
                End If
            End If
            managementfolder = CommonObj.get_regFilePath_fromDll()
            If InStr(1, selected_folders_add, fs.GetParentFolderName(managementfolder), CompareMethod.Text) > 0 Then
                If ispathalreadyshared(fs.GetParentFolderName(managementfolder)) = True Then Call getRegFilePath()
            End If
            commonVCfolder = fs.GetParentFolderName(GetBackUpFolderPath())
            If InStr(1, selected_folders_add, commonVCfolder, CompareMethod.Text) > 0 Then
                If ispathalreadyshared(commonVCfolder) = True Then
                    retval_check = GetBackUpPath(commonVCfolder, False, backup_flag, False, Nothing)
                    Call SaveCompInfoToGrid(MDIItax.Msfg_ServerSetting, "PeriodicBackupPath", retval_check, "", Nothing, False, False, False)
                End If
            End If
        End If
        fs = Nothing
        Exit Sub
ErrHand:
        fs = Nothing
        Call msglog(Err.Description & Space(TokenStatistics) & "ShareWelrezoFolders", False, True)
    End Sub
End Module
