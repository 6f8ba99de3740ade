' Saves the main grid either in place to the current file or to a new path, and returns "ok" once
' a write was made, or "" when any check stops it first. The read-only, unchanged-file, feature
' and lock guards run first, then a year suffix is built for new names. A non-template save with
' an existing curfile passes the demo, GST-count and password checks and writes straight away.
' Otherwise the filter, target folder and suggested name are set, the same checks run again, and
' the path comes from a save dialog, an automatic path or a unique import name. After the write,
' curfile, the recent-files grid and the GST counters are updated.
Option Strict Off
Option Explicit On

Imports System.Math
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.IO
Partial Module modFunction
    Public Function process_save(ByVal CommonDialog1 As Object, ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByRef tflag As Boolean, Optional ByRef SaveInFolder As String = "", Optional ByRef file_name As String = "") As String
        ' An empty result means nothing was saved, and every early Exit Function leaves it that
        ' way.
        process_save = ""

        'save
        On Error GoTo L1
        Dim check_dir, FInitDir, pathname, file_part, filename, stemp, savedinfilename As String
        Dim fso As Scripting.FileSystemObject
        Dim i As Integer
        Dim msgreply As DialogResult
        Dim tempdemocnt, RetificationLabel As String
        check_dir = ""
        FInitDir = ""
        pathname = ""
        file_part = ""
        RetificationLabel = ""
        filename = ""
        tempdemocnt = ""
        If (CheckReadOnlyFile()) Then
            Exit Function
        End If
        ' A file that already has a path and no unsaved changes is skipped, but a template save
        ' (tflag True) always goes on.
        If Trim(curfile) <> "" And changes_saved = True And tflag = False Then
            Exit Function
        End If
        Dim MenuName, lblcaption As String
        Dim CheckUNreg As Boolean
        MenuName = "SAVE"
        CheckUNreg = False
        lblcaption = ""
        If Not modTB.ThisFeatureApplicable(MenuName, CheckUNreg, lblcaption) Then Exit Function
        If FileLockedByError = 1 Then
            Call modTB.MsgWelrezo(VC_errmsgid, "action", "save this file", "")
            Exit Function
        End If


        fso = New Scripting.FileSystemObject
        Dim retlabel As String = Trim(frmmain.txtname(2).Text)

        ' If curfile already holds the year text, no suffix is added, so a name is not suffixed
        ' twice.
        If InStr(1, curfile, retlabel, CompareMethod.Binary) > 0 Then
            retlabel = ""
        Else
            ' Takes characters 3-4 and 8-9 of the year text, so "2023-2024" gives "_23-24".
            retlabel = "_" & Mid(retlabel, 3, 2) & "-" & Mid(retlabel, 8, 2)
            If GST_Software = 1 Then
            Else
                Call RevisedRetificationLabel(RetificationLabel, True)
            End If
            ' Outside GST mode the label from RevisedRetificationLabel goes in front of the year
            ' suffix; in GST mode that label stays "".
            retlabel = RetificationLabel & retlabel

        End If

        If tflag = False Then
            ' A document whose file still exists is written in place with no dialog, once the
            ' checks below pass.
            If Trim(curfile) <> "" And fso.FileExists(curfile) = True Then

                If UnRegister = True Then
                    If GST_Software <> 1 Then
                        ' With a saving limit the demo extent check decides; otherwise the counter
                        ' is bumped only when it equals 15, and refreshdemolbl decides whether to
                        ' go on.
                        If CommonObj.get_DemoExtentSavingLimit_fromDll > 0 Then
                            If demoExtentCheck("SAVE", False) = False Then
                                Exit Function
                            End If
                        Else
                            If demoremaindate = 15 Then
                                demoremaindate = demoremaindate + 1
                            End If
                            If frmmain.refreshdemolbl(0) = False Then
                                fso = Nothing
                                Exit Function
                            End If
                        End If
                    End If
                End If

                ' Only when neither the current nor the previous year GST registration option is
                ' set is the file count checked, using txtname(11) with its spaces removed.
                If GST_Software = 1 And CommonObj.get_GST_reg_option_fromDll = 0 And CommonObj.get_PrevYearGST_reg_option_fromDll = 0 Then
                    Dim labelData As String = Replace(frmmain.txtname(11).Text, " ", "")
                    If ValidateGSTFileCount(labelData, "") = False Then
                        Call MsgWelrezo("1842", "", "", "")
                        fso = Nothing
                        Exit Function
                    End If
                End If

                If password_compulsory() Then
                    fso = Nothing
                    Exit Function
                End If
                SaveToFile(msfg1, curfile, tflag, True, False)
                modFunction2.efillingSave = 0
                process_save = "ok"
                fso = Nothing
                Exit Function
            End If
            ' A path that no longer exists gets a warning, then falls through to the save-as path
            ' below.
            If Trim(curfile) <> "" And Not fso.FileExists(curfile) Then
                Call MsgWelrezo("722", "curfile", curfile, "")
            End If
            If GST_Software = 1 Then
                CommonDialog1.Filter = "wgst (*.wgst)|*.wgst"
            Else
                CommonDialog1.Filter = "Tax (*.tax)|*.tax"
            End If
            ' The default folder is the data root plus the year text; each level is created if
            ' missing.
            If Trim(SaveInFolder) = "" Then
                If GST_Software = 1 Then
                    check_dir = fso.BuildPath(GSTdata_folder_path, frmmain.txtname(2).Text)
                Else
                    check_dir = fso.BuildPath(data_folder_path, frmmain.txtname(2).Text)
                End If

                check_folder_create_if_not(check_dir, True)
                ' Non-GST years from 2018 add subfolders from grid cells (7,6) and then (7,7), the
                ' second only when the first is filled; "2019-2020" gives Val("2019") = 2019.
                If GST_Software = 0 And (Val(Mid(frmmain.txtname(2).Text, 1, 4)) >= 2018) Then
                    If frmmain.msfg1.get_TextMatrix(7, 6) <> "" Then
                        check_dir = fso.BuildPath(check_dir, Trim(frmmain.msfg1.get_TextMatrix(7, 6)))
                        check_folder_create_if_not(check_dir, True)
                        If frmmain.msfg1.get_TextMatrix(7, 7) <> "" Then
                            check_dir = fso.BuildPath(check_dir, Trim(frmmain.msfg1.get_TextMatrix(7, 7)))
                            check_folder_create_if_not(check_dir, True)
                        End If
                    End If
                End If
            Else
                ' A caller-supplied folder is used as given.
                check_dir = SaveInFolder
                ResolveDirectory(SaveInFolder)
            End If
            CommonDialog1.InitialDirectory = check_dir
        Else
            ' Templates always go to a Template folder under data_folder_path, whatever the GST
            ' mode.
            CommonDialog1.Filter = "Template (*.ttm)|*.ttm"
            check_dir = fso.BuildPath(data_folder_path, "Template")
            check_folder_create_if_not(check_dir, True)
            CommonDialog1.InitialDirectory = check_dir
        End If

        ' A name is suggested only for templates or when there is no usable current file; a
        ' caller's file_name wins over the name field plus retlabel.
        If curfile = "" Or tflag = True Or Not fso.FileExists(curfile) Then
            If Trim(file_name) = "" Then
                ' The required name field is checked only in interactive mode (importall = 0).
                If importall = 0 Then
                    If GST_Software = 0 And Trim(frmmain.txtname(0).Text) = "" Then
                        Call MsgWelrezo("1177", "", "", "")
                        Exit Function
                    End If
                    If GST_Software = 1 And Trim(frmmain.txtname(12).Text) = "" Then
                        Call MsgWelrezo("1622", "", "", "")
                        Exit Function
                    End If

                End If
                If GST_Software = 1 Then
                    filename = Trim(frmmain.txtname(12).Text) & retlabel
                Else
                    filename = Trim(frmmain.txtname(0).Text) & retlabel
                End If
            Else
                filename = file_name
            End If
            CommonDialog1.filename = GetValidTaxFileName(filename)
        End If


        ' These checks repeat because the in-place branch above returned before reaching them;
        ' here the demo counter is bumped every time, not only at 15.
        If UnRegister = True Then
            If GST_Software <> 1 Then
                If CommonObj.get_DemoExtentSavingLimit_fromDll > 0 Then
                    If demoExtentCheck("SAVE", False) = False Then
                        Exit Function
                    End If
                Else
                    demoremaindate = demoremaindate + 1
                    If frmmain.refreshdemolbl(0) = False Then
                        fso = Nothing
                        Exit Function
                    End If
                End If
            End If
        End If

        If GST_Software = 1 And CommonObj.get_GST_reg_option_fromDll = 0 And CommonObj.get_PrevYearGST_reg_option_fromDll = 0 Then
            Dim labelData As String = Replace(frmmain.txtname(11).Text, " ", "")
            If ValidateGSTFileCount(labelData, "") = False Then
                Call MsgWelrezo("1842", "", "", "")
                fso = Nothing
                Exit Function
            End If
        End If
        If password_compulsory() Then
            fso = Nothing
            Exit Function
        End If
        CommonDialog1.Title = "Save"
        CommonDialog1.CheckPathExists = False
        CommonDialog1.OverwritePrompt = True
        CommonDialog1.RestoreDirectory = False
        ' Until L0, an error jumps to L0, and because msgreply is only Cancel after a cancelled
        ' dialog, the save then goes on.
        On Error GoTo L0
        If importall = 0 Then
            ' When AUTOMATIC_SAVE is "NO" the dialog is shown; otherwise a full path is built from
            ' InitialDirectory, and an existing file needs a Yes before it is overwritten.
            stemp = UCase(Trim(GetCurSetting(frmmain.MsfgInter(0), "AUTOMATIC_SAVE")))
            If stemp = "NO" Then
                If tflag = True Then
                    CommonDialog1.filename = CommonDialog1.filename & ".ttm"
                Else
                    CommonDialog1.filename = CommonDialog1.filename & "." & File_Extnsn
                End If
                msgreply = CommonDialog1.ShowDialog(frmmain)
            Else
                If tflag = True Then
                    CommonDialog1.filename = CommonDialog1.InitialDirectory & "\" & CommonDialog1.filename & ".ttm"
                Else
                    CommonDialog1.filename = CommonDialog1.InitialDirectory & "\" & CommonDialog1.filename & "." & File_Extnsn
                End If

                If fso.FileExists(CommonDialog1.filename) Then
                    If MsgWelrezo("1130", "Filename", fso.GetFileName(CommonDialog1.filename), "") = MsgBoxResult.No Then
                        fso = Nothing
                        Exit Function
                    End If
                End If
            End If

            checkAndChange_Curdir()
        Else
            ' In import mode there is no dialog, so a free name is found: first the cell (0,9)
            ' text with spaces removed is appended, then _1, _2 and so on.
            CommonDialog1.filename = CommonDialog1.filename
            If fso.FileExists(CommonDialog1.InitialDirectory & "\" & CommonDialog1.filename & "." & File_Extnsn) Then
                If Trim(frmmain.msfg1.get_TextMatrix(0, 9)) <> "" Then
                    CommonDialog1.filename = CommonDialog1.filename & "_" & Replace(frmmain.msfg1.get_TextMatrix(0, 9), " ", "")
                End If


                If fso.FileExists(CommonDialog1.InitialDirectory & "\" & CommonDialog1.filename & "." & File_Extnsn) Then
                    i = 1
                    ' If "Name_X.tax" and "Name_X_1.tax" exist, i stops at 2 and the name becomes
                    ' "Name_X_2"; the probe always uses File_Extnsn, even for templates.
                    Do While fso.FileExists(CommonDialog1.InitialDirectory & "\" & CommonDialog1.filename & "_" & i & "." & File_Extnsn)
                        i = i + 1
                    Loop
                    CommonDialog1.filename = CommonDialog1.filename & "_" & i
                End If
            End If
            If tflag = True Then
                CommonDialog1.filename = CommonDialog1.filename & ".ttm"
            Else
                CommonDialog1.filename = CommonDialog1.filename & "." & File_Extnsn
            End If
        End If
L0:
        If msgreply = DialogResult.Cancel Then
            fso = Nothing
            Exit Function
        End If
        On Error GoTo L1
        If importall = 0 Then
            ' ChkFileForOverwrite runs only for interactive saves, since import names were already
            ' made unique.
            If Not ChkFileForOverwrite(CommonDialog1.filename) Then
                fso = Nothing
                Exit Function
            End If
        End If

        ' The block count is recorded only for non-template saves where cell (1,29) holds no "#",
        ' and never when importall is 5.
        If tflag = False And InStr(1, frmmain.msfg1.get_TextMatrix(1, 29), "#") = 0 Then
            If importall <> 5 Then BlockCountSavetoRegFile("SAVE")
        End If

        If UnRegister = True Then
            If GST_Software <> 1 Then
                If CommonObj.get_DemoExtentSavingLimit_fromDll > 0 Then
                    ' Called with True only after every check has passed and the save is
                    ' committed.
                    demoExtentCheck("SAVE", True)
                End If
            End If
        End If

        If tflag = False Then
            ' The file key is put into cell (6,5) before writing, so it is stored with the file.
            msfg1.set_TextMatrix(6, 5, get_result_from_formula(msfg1, "[GETFILEKEY()]"))
        End If

        ' Cell (0,19) gets the licence tags; BigFirmLic 2 and IsServerLic 3 give "BigFirm-2
        ' Server 3".
        If BigFirmLic <> 0 Then
            msfg1.set_TextMatrix(0, 19, "BigFirm-" & BigFirmLic)
        End If

        If IsServerLic > 0 Then
            If msfg1.get_TextMatrix(0, 19) <> "" Then
                msfg1.set_TextMatrix(0, 19, msfg1.get_TextMatrix(0, 19) & Space(3) & "Server " & IsServerLic)
            Else
                msfg1.set_TextMatrix(0, 19, "Server " & IsServerLic)
            End If
        End If


        savedinfilename = ""
        ' Dialog and automatic filenames already hold a full path; import names need
        ' InitialDirectory in front.
        If importall = 0 Then
            savedinfilename = CommonDialog1.filename
        Else
            savedinfilename = CommonDialog1.InitialDirectory & "\" & CommonDialog1.filename
        End If
        ' Saving over an existing file sets curfile even for a template, while a new file sets
        ' curfile only for a non-template save.
        If fso.FileExists(savedinfilename) Then
            curfile = savedinfilename
            SaveToFile(msfg1, curfile, tflag, True, False)
            modFunction2.efillingSave = 0
            process_save = "ok"
        Else
            If tflag = False Then
                curfile = savedinfilename
            End If
            SaveToFile(msfg1, savedinfilename, tflag, True, False)
            modFunction2.efillingSave = 0
            process_save = "ok"
            ' When SaveToFile raises the failure flag and curfile was not created, curfile, the
            ' flag and the result are cleared, so the caller sees "".
            If FileSaveFailureMsg = 1 Then
                If fso.FileExists(curfile) = False Then
                    curfile = "" : FileSaveFailureMsg = 0 : process_save = ""
                End If
            End If
        End If
        If importall = 0 Then
            If Trim(curfile) <> "" Then
                ' Only interactive saves with the document extension go to the recent list, as the
                ' bare file name: "C:\d\Ram_23-24.tax" gives "Ram_23-24".
                If UCase(fso.GetExtensionName(savedinfilename)) = UCase(Trim(File_Extnsn)) Then
                    file_part = savedinfilename
                    pathname = Mid(file_part, InStrRev(file_part, "\") + 1)
                    pathname = Mid(pathname, 1, InStrRev(pathname, "." & File_Extnsn, , CompareMethod.Text) - 1)

                    Call frmmain.SaveToRecentGrid(pathname, file_part, MDIItax.MsfgRecent)
                End If
            End If
        End If

        fso = Nothing

        If GST_Software = 1 Then
            Dim labelData As String = Replace(frmmain.txtname(11).Text, " ", "")
            ' In GST mode the file count is checked again after the save, this time with no
            ' blocking result.
            Call ValidateGSTFileCount(labelData, "", False, True, False)
        End If
        Call Setdemotempcounttolbl(0, 0, "")
        If GST_Software = 1 Then
            Call Setdemotempcounttolbl(True, False, tempdemocnt)
            ' A text returned in tempdemocnt is shown to the user as information.
            If tempdemocnt <> "" Then
                Call MsgBoxvb6(tempdemocnt, MsgBoxStyle.Information)
            End If
        End If


        Exit Function
' Errors are logged with the function name, and the function returns whatever process_save held,
' which can be "ok" if the write had already finished.
L1:
        fso = Nothing
        Call msglog(Err.Description + " process_save ")
    End Function

End Module
