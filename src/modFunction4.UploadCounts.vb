' Chooses between web and GSP upload for GST returns, keeps per-form upload counts, and reports
' pending counts to a web service. It also drives the GSP upload status display and progress bar,
' picks block messages, removes the GSP upload setting from company info, and files 3CD JSON files
' under the data folder. The upload counts live in MDIItax.Msfg_uploadcount, whose Tag holds
' state: "" means not yet read from the counts file, "LOADED" means read, and "EDITED" means
' changed since loading. update_uploadcount_totxt reads the file lazily and increments a cell, and
' save_uploadcount_to_txt writes the grid back only when it is EDITED.
' update_pendinguploadcount_toweb reads the same file into a temporary grid, sends it, and deletes
' the file once the send succeeds.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.io
Imports Microsoft.VisualBasic.Compatibility
Partial Module modFunction4



    ''' <summary>
    ''' Returns "WEB" or "GSP". The stored setting is checked first, then the Iswebmethod override,
    ''' then the GSTR3B block. If an error occurs, it is logged and no method string is assigned.
    ''' </summary>
    Function GST_EretrunUploadMethod(Optional FormName As String = "", Optional block_GSPnil_return As Boolean = False) As String
        On Error GoTo eventErr
        ' Years before 2021, an unregistered copy, or an empty frmmain.Label1(13) force WEB before
        ' any setting is read.
        If ay_First_part < 2021 Then GST_EretrunUploadMethod = "WEB" : Exit Function

        If UnRegister = True Or frmmain.Label1(13).Text = "" Then
            GST_EretrunUploadMethod = "WEB" : Exit Function
        End If

        Dim sreturnmeth1 As String
        Dim curval As String


        ' Only a trimmed, case-insensitive "YES" selects GSP. Any other value, including empty,
        ' selects WEB, and both branches continue at the override step.
        curval = UCase(Trim(GetCurSetting(frmmain.MsfgInter(0), "GSP_UPLOAD_METHOD", 0, False, "", False)))
        If UCase(Trim(curval)) = "YES" Then
            sreturnmeth1 = "GSP" : GoTo GSPFound_Exit
        Else
            sreturnmeth1 = "WEB" : GoTo GSPFound_Exit
        End If
GSPFound_Exit:

        ' Iswebmethod takes priority over the stored setting: 1 forces WEB, 2 forces GSP, and any
        ' other value keeps the setting.
        If Iswebmethod = 1 Then
            sreturnmeth1 = "WEB"

        ElseIf Iswebmethod = 2 Then
            sreturnmeth1 = "GSP"
        End If

        ' This check runs last, so a GSTR3B upload can fall back to WEB even when Iswebmethod
        ' forced GSP.
        If sreturnmeth1 = "GSP" Then
            If Trim(FormName) = "GSTR3B" Then
                Dim Valueout As Boolean
                Valueout = is_GSP_blocked_forGstr3B(block_GSPnil_return)
                If Valueout = True Then sreturnmeth1 = "WEB"
            End If
        End If

        GST_EretrunUploadMethod = sreturnmeth1
        Exit Function
eventErr:
        msglog(Err.Description & Space(10) & "GST_EretrunUploadMethod", False, True)
    End Function

    ''' <summary>
    ''' Returns 1 when the month counts as selected for quarterly filing. Otherwise it returns the
    ''' Byte default of 0, which includes an empty month and the error path. The year 2020 goes
    ''' through both checks below.
    ''' </summary>
    Function IsCurrentmonthquaterlyselected(strMonth As String) As Byte
        On Error GoTo ErrHandl
        If strMonth = "" Then Exit Function

        Dim last_month As String
        Dim tmpval As String
        ' From 2020 onward, modTB.is_currmonth_selectd_forQRMP is asked first, and a True result
        ' returns at once.
        If ay_First_part >= 2020 Then
            If modTB.is_currmonth_selectd_forQRMP(strMonth, True, False) = True Then
                Return 1
            End If
        End If


        ' From the fifth character onward, txtname(18) is turned into last_month by month_in_word.
        ' The result is 1 unless last_month's priority is greater than strMonth's. For example,
        ' with priorities 6 and 7, 6 > 7 is false, so it returns 1; with 6 and 5, it falls through
        ' to 0.
        If ay_First_part <= 2020 Then

            If frmmain.ChkArray(9).CheckState = CheckState.Checked And Trim(frmmain.txtname(18).Text) <> "" Then
                tmpval = Mid(frmmain.txtname(18).Text, 5)
                last_month = month_in_word(tmpval, 1)

                ' GOTO RETURN UPTO PREVIOUS QUATER PER SWITCH, IF CURR MONTH IE REPO MONTH IS AFTER LAST MONTH OF PREVIOUS QUATER
                If Not (Gstgetmonthpriority(last_month) > Gstgetmonthpriority(strMonth)) Then
                    Return 1
                End If
            End If
        End If
        Exit Function
ErrHandl:
        tmpval = Err.Description & Space(10) & "IsCurrentmonthquaterlyselected"
        msglog(tmpval, False, True)
    End Function

    ''' <summary>
    ''' Gives frmfbt.pictooltip the option button's font name, size and italic setting, always in
    ''' bold, then lets the button size itself. Each VB6.FontChange call returns a new Font, so
    ''' every result must be assigned back.
    ''' </summary>
    Sub setwidthfor_optbutton(opt_index As Integer)
        On Error GoTo Lb_Err

        frmfbt.pictooltip.Font = VB6.FontChangeName(frmfbt.pictooltip.Font, frmfbt.optReconcile(opt_index).Font.Name)
        frmfbt.pictooltip.Font = VB6.FontChangeSize(frmfbt.pictooltip.Font, frmfbt.optReconcile(opt_index).Font.SizeInPoints)
        frmfbt.pictooltip.Font = VB6.FontChangeBold(frmfbt.pictooltip.Font, True)
        frmfbt.pictooltip.Font = VB6.FontChangeItalic(frmfbt.pictooltip.Font, frmfbt.optReconcile(opt_index).Font.Italic)
        frmfbt.optReconcile(opt_index).AutoSize = True
        Exit Sub
Lb_Err:
        Dim tmpval As String = Err.Description & Space(10) & "setwidthfor_optbutton"
        msglog(tmpval, False, True)
    End Sub

    ''' <summary>
    ''' Adds one to the count cell found by upload_type in column 0 and FormName in header row 0,
    ''' adding that row or column if it is missing.
    ''' </summary>
    Sub update_uploadcount_totxt(upload_type As String, FormName As String)
        On Error GoTo ErrHandl
        Dim filepath As String
        Dim fso As New Scripting.FileSystemObject
        Dim clm As Integer, rw As Integer, ctr As Integer
        Dim arr(50) As String

        ' GST_Software picks the counts file: 0 uses Genval.txt and any other value uses
        ' GST_Genval.txt. The other count routines use the same rule, so they share one file.
        If GST_Software = 0 Then
            filepath = GetFileOriginalPath("Genval.txt", False)
        Else
            filepath = GetFileOriginalPath("GST_Genval.txt", False)
        End If

        If fso.FileExists(filepath) Then
            ' The file is read only while Tag is empty, and a trailing blank row left by the read
            ' is dropped.
            If MDIItax.Msfg_uploadcount.Tag = "" Then
                FileReadWrite(filepath, True, 50, "", "RA", arr, "", MDIItax.Msfg_uploadcount, "", "", False, False, "update_uploadcount_totxt1", False, Nothing)

                If MDIItax.Msfg_uploadcount.Rows > 1 Then
                    If Trim(MDIItax.Msfg_uploadcount.TextMatrix(MDIItax.Msfg_uploadcount.Rows - 1, 0)) = "" Then
                        MDIItax.Msfg_uploadcount.RemoveItem(MDIItax.Msfg_uploadcount.Rows - 1)
                    End If
                End If
                MDIItax.Msfg_uploadcount.Tag = "LOADED"
            End If
        End If

        ' -1 means not found. On an empty grid, a blank header row is added and both values stay
        ' -1. The next block then appends row 1 holding upload_type, so rw becomes 1.
        rw = -1 : clm = -1

        If MDIItax.Msfg_uploadcount.Rows = 0 Then
            MDIItax.Msfg_uploadcount.AddItem("")
        Else
            rw = getrownum(upload_type, 0, MDIItax.Msfg_uploadcount, 1)
            clm = getcolnum(FormName, MDIItax.Msfg_uploadcount, 0, "", False)
        End If

        If rw = -1 Then
            MDIItax.Msfg_uploadcount.AddItem("")
            MDIItax.Msfg_uploadcount.TextMatrix(MDIItax.Msfg_uploadcount.Rows - 1, 0) = upload_type
            rw = MDIItax.Msfg_uploadcount.Rows - 1
        End If

        ' A new form name takes the first empty header cell from column 1 onward. If every column
        ' is filled, clm stays -1 and no count is recorded.
        If clm = -1 Then
            For ctr = 1 To MDIItax.Msfg_uploadcount.Cols - 1
                If Trim(MDIItax.Msfg_uploadcount.TextMatrix(0, ctr)) = "" Then
                    MDIItax.Msfg_uploadcount.TextMatrix(0, ctr) = FormName
                    clm = ctr
                    Exit For
                End If
            Next
        End If

        If clm <> -1 And rw <> -1 Then
            ' Val turns an empty cell into 0, so the first upload writes 1. The EDITED tag makes
            ' save_uploadcount_to_txt write the grid.
            MDIItax.Msfg_uploadcount.TextMatrix(rw, clm) = Val(MDIItax.Msfg_uploadcount.TextMatrix(rw, clm)) + 1
            MDIItax.Msfg_uploadcount.Tag = "EDITED"
        End If

        fso = Nothing
        Exit Sub
ErrHandl:
        filepath = Err.Description & Space(10) & "update_uploadcount_totxt"
        msglog(filepath, False, True)
    End Sub

    ''' <summary>
    ''' Sends pending counts unless CheckWebfeatureBlocked_new reports AVOID_RETURNUPLOADCOUNT as
    ''' blocked. The counts are placed in a temporary grid on frmmain and joined with the "&gt;",
    ''' "#", "/" delimiters. If addGridControl fails, the routine exits before reading the file.
    ''' </summary>
    Sub update_pendinguploadcount_toweb()
        On Error GoTo ErrHandl
        Dim filepath As String, tmpstr As String
        Dim fso As New Scripting.FileSystemObject
        Dim gridobj As AxwingridCAERPV1.Axwingrid = Nothing
        Dim arr(50) As String

        If GST_Software = 0 Then
            filepath = GetFileOriginalPath("Genval.txt", False)
        Else
            filepath = GetFileOriginalPath("GST_Genval.txt", False)
        End If
        If fso.FileExists(filepath) Then
            If CheckWebfeatureBlocked_new("AVOID_RETURNUPLOADCOUNT", "UPLOADCOUNT", False, "") = False Then
                If addGridControl(frmmain, "Msfg_uploadcount") = False Then Exit Sub

                FileReadWrite(filepath, True, 50, "", "RA", arr, "",
                              frmmain.Controls("Msfg_uploadcount"), "", "", False, False,
                              "update_pendinguploadcount_toweb", False, Nothing)
                gridobj = frmmain.Controls("Msfg_uploadcount")
                If Trim(gridobj.TextMatrix(gridobj.Rows - 1, 0)) = "" Then
                    gridobj.RemoveItem(gridobj.Rows - 1)
                End If
                tmpstr = gridToString(frmmain.Controls("Msfg_uploadcount"), ">", "#", "/", 0, 0)
                If Trim(tmpstr) <> "" Then
                    ' The file is deleted only when the reply is exactly "SUCESS", so counts that
                    ' were not sent stay in the file for a later call.
                    If UpdateInWebservice("", True, tmpstr) = "SUCESS" Then
                        DeleteFileNew(filepath, "update_pendinguploadcount_toweb", "")
                    End If
                End If
                ' The temporary grid is removed whether or not the upload succeeded.
                frmmain.Controls.Remove(frmmain.Controls("Msfg_uploadcount"))
            End If
        End If
        Exit Sub
ErrHandl:
        tmpstr = Err.Description & Space(10) & "update_pendinguploadcount_toweb"
        msglog(tmpstr, False, True)
    End Sub

    ''' <summary>
    ''' Writes the grid back in "WA" mode only when Tag is "EDITED". Tag is not reset here, so later
    ''' calls write the grid again.
    ''' </summary>
    Sub save_uploadcount_to_txt()
        On Error GoTo ErrHandl
        Dim filepath As String
        Dim arr(50) As String

        If GST_Software = 0 Then
            filepath = GetFileOriginalPath("Genval.txt", False)
        Else
            filepath = GetFileOriginalPath("GST_Genval.txt", False)
        End If

        If MDIItax.Msfg_uploadcount.Tag = "EDITED" Then
            FileReadWrite(filepath, True, 50, "", "WA", arr, "", MDIItax.Msfg_uploadcount, "", "", False, False, "save_uploadcount_to_txt", False, Nothing)
        End If
        Exit Sub
ErrHandl:
        filepath = Err.Description & Space(10) & "save_uploadcount_to_txt"
        msglog(filepath, False, True)
    End Sub

    ''' <summary>
    ''' Shows the block message for the selected origin row, or the caller's message when nothing
    ''' blocks. Before 2021, the caller's message is always shown.
    ''' </summary>
    Sub delete_blockmsg(ByVal msfg As AxwingridCAERPV1.Axwingrid, ByVal msg_Id As String, ByVal msg_argvar As String, ByVal msg_argval As String)
        On Error GoTo ErrHandl
        Dim origin_sec_type As String

        Dim tmpstr As String = ""
        Dim is_2A_block As Boolean = False
        Dim is_2AB_blocked As Boolean = False
        Dim is_curr_month_3B_block As Boolean = False
        If ay_First_part >= 2021 Then
            ' In GSTANNUAL, an origin row whose 1A2A_ID is "2A" sets both flags and skips the 3B
            ' month check.
            If special_sw_name = "GSTANNUAL" Then
                If get_origin_str(tmpstr, msfg, 1, -1, False) Then
                    origin_sec_type = getArgColVal("1A2A_ID", tmpstr)
                    If origin_sec_type = "2A" Then
                        is_2A_block = True
                        is_2AB_blocked = True
                    End If
                End If
            End If
            If is_2A_block = False Then
                ' In 2021 the 3B check applies only when the current month number is "02" or "03";
                ' from 2022 on it always applies. When it applies, an origin 1A2A_ID of "2B"
                ' blocks the upload.
                If ay_First_part = 2021 Then
                    Dim tmpmonth As String
                    Dim curmonthno As String
                    ' The month comes from evaluating the GetGSTCurMonth global constant against
                    ' frmmain.msfg1, and RetrunMonthNumber turns it into a two-digit string.
                    tmpmonth = ModProcessFormula.get_result_from_formula(frmmain.msfg1, ModProcessFormula.GetGlobalConstantValue("GetGSTCurMonth", ""))
                    tmpmonth = UCase(Trim(tmpmonth))
                    curmonthno = RetrunMonthNumber(tmpmonth)
                    If curmonthno = "02" Or curmonthno = "03" Then   ' FEB OR MAR ONLY ALLOW FOR 3B
                        is_curr_month_3B_block = True
                    End If
                Else
                    is_curr_month_3B_block = True
                End If
                If is_curr_month_3B_block = True Then
                    If get_origin_str(tmpstr, msfg, 1, -1, False) Then
                        origin_sec_type = getArgColVal("1A2A_ID", tmpstr)
                        If origin_sec_type = "2B" Then
                            is_2AB_blocked = True
                        End If
                    End If
                End If
            End If
        End If


        ' A 2B block shows 2472. A 2A block shows 3083 when, from 2022 on, column 17 of
        ' frmfbt.msfg1 at rowselsub contains GSTR2A_TCS2 or GSTR2A_TDS; otherwise it shows 2533.
        If is_2AB_blocked = True Then
            If is_2A_block = False Then
                MsgWelrezo("2472", "", "", "")  '-------- Upload to Web& GSP blocked for month ----
            Else
                If ay_First_part >= 2022 AndAlso (InStr(1, frmfbt.msfg1.TextMatrix(rowselsub, 17), "GSTR2A_TCS2") > 0 OrElse InStr(1, frmfbt.msfg1.TextMatrix(rowselsub, 17), "GSTR2A_TDS") > 0) Then
                    MsgWelrezo("3083", "", "", "") '---------------------------- GST Returns Upload Blocked -------------------------------
                Else
                    MsgWelrezo("2533", "", "", "")   'upload blocked on 2A table
                End If
            End If
            Exit Sub
        End If

        MsgWelrezo(msg_Id, msg_argvar, msg_argval, "")
        Exit Sub
ErrHandl:
        tmpstr = Err.Description & Space(10) & "delete_blockmsg"
        msglog(tmpstr, False, True)
    End Sub

    ''' <summary>
    ''' Shows the message in exactly one of two places: the response textbox or the status label.
    ''' </summary>
    Sub show_response_GSP(msg_str As String, Optional show_intextbox As Boolean = False)
        On Error GoTo ErrHandl
        If show_intextbox = True Then
            frmblankforms.lblGSTuploadStatus.Visible = False
            frmblankforms.txt_response.Text = msg_str
            ' When the cancel button is visible, the textbox takes the label's height. Otherwise
            ' it fills the frame less 600 twips, converting pixels to twips and back.
            If frmblankforms.cmdGSTCancel.Visible = True Then
                frmblankforms.txt_response.Height = frmblankforms.lblGSTuploadStatus.Height
            Else
                frmblankforms.txt_response.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(frmblankforms.FraGSTupload.Height) - 600)
            End If
            frmblankforms.txt_response.Visible = True
        Else
            frmblankforms.txt_response.Visible = False
            frmblankforms.lblGSTuploadStatus.Text = msg_str
            frmblankforms.lblGSTuploadStatus.Visible = True
        End If
        Exit Sub
ErrHandl:
        Dim tmpstr As String
        tmpstr = Err.Description & Space(10) & "show_response_GSP"
        msglog(tmpstr, False, True)
    End Sub

    ''' <summary>
    ''' Advances the progress bar by step_count. When the new value would reach or pass Maximum, it
    ''' wraps to 0, so the bar cycles instead of showing full. With Maximum 100 and Value 99, a step
    ''' of 1 gives 100, which is not less than 100, so Value becomes 0.
    ''' </summary>
    Sub increment_progreessbar_GSP(Optional step_count As Integer = 1)
        On Error GoTo ErrHandl

        If (frmblankforms.prgbar_GST.Value + step_count) < frmblankforms.prgbar_GST.Maximum Then
            frmblankforms.prgbar_GST.Value = frmblankforms.prgbar_GST.Value + step_count
        Else
            frmblankforms.prgbar_GST.Value = 0
        End If

        Exit Sub
ErrHandl:
        Dim tmpstr As String
        tmpstr = Err.Description & Space(10) & "increment_progreessbar_GSP"
        msglog(tmpstr, False, True)
    End Sub

    ''' <summary>
    ''' Removes the GSP_UPLOAD_METHOD row from the TBOpt part of the company info in
    ''' MDIItax.Msfg_UserInfo, but only when CompInfo.txt exists. The string is split into a
    ''' temporary grid that has the same column count as Msfg_UserInfo.
    ''' </summary>
    Sub remove_settingsfrom_compinfo()
        On Error GoTo ErrHandl
        Dim fso As Scripting.FileSystemObject, filepath As String, tmpstr As String
        Dim rw As Integer
        tmpstr = ""
        fso = New Scripting.FileSystemObjectClass
        filepath = GetFileOriginalPath("CompInfo.txt", False)
        If fso.FileExists(filepath) Then
            GetCompInfoFromGrid(MDIItax.Msfg_UserInfo, "TBOpt", tmpstr, "", Nothing)
            If tmpstr <> "" Then
                If addGridControl(frmmain, "msfg_compinfo") = False Then Exit Sub
                CObj(frmmain.Controls("msfg_compinfo")).rows = 0
                CObj(frmmain.Controls("msfg_compinfo")).cols = MDIItax.Msfg_UserInfo.Cols
                StringToGrid(frmmain.Controls("msfg_compinfo"), tmpstr, ">", "#", "/", True)
                rw = getrownum("GSP_UPLOAD_METHOD", 0, frmmain.Controls("msfg_compinfo"), 1)
                If rw <> -1 Then
                    ' If that row is the only one, the grid is not changed and an empty string is
                    ' saved instead.
                    If CObj(frmmain.Controls("msfg_compinfo")).rows > 1 Then
                        CObj(frmmain.Controls("msfg_compinfo")).RemoveItem(rw)
                        tmpstr = gridToString(frmmain.Controls("msfg_compinfo"), ">", "#", "/", 0, 0)
                    Else
                        tmpstr = ""
                    End If
                    SaveCompInfoToGrid(MDIItax.Msfg_UserInfo, "TBOpt", tmpstr, "", Nothing, False, False, False)
                End If
                frmmain.Controls.Remove(frmmain.Controls("msfg_compinfo"))
            End If
        End If
        Exit Sub

ErrHandl:
        filepath = Err.Description & Space(10) & "remove_settingsfrom_compinfo"
        msglog(filepath, False, True)
    End Sub

    ''' <summary>
    ''' Copies the file into data_folder_path\3CD_JSON\&lt;dwnloaday&gt;, under Downloads or
    ''' Imported, overwriting any file of the same name. For Downloads, the source is then deleted,
    ''' so the file is moved. For Imported, the source is kept and Importedpath receives the
    ''' destination's full path.
    ''' </summary>
    Sub Move3CDJson_ToOrginalPath(ByRef filename As String, dwnloaday As String, Optional ByRef IsImportFolder As Boolean = False, Optional ByRef Importedpath As String = "")
        On Error GoTo ErrHandl
        Dim fso As Scripting.FileSystemObject, orgin_saveloc As String
        fso = New Scripting.FileSystemObjectClass


        If IsImportFolder = False Then
            orgin_saveloc = data_folder_path & "\3CD_JSON\" & Trim(dwnloaday) & "\Downloads"
        Else
            orgin_saveloc = data_folder_path & "\3CD_JSON\" & Trim(dwnloaday) & "\Imported"
            Importedpath = orgin_saveloc & "\" & fso.GetFileName(filename)
        End If

        If fso.FolderExists(orgin_saveloc) = False Then CreateFolderRecursive(orgin_saveloc)
        ' The trailing backslash makes FileSystemObject.CopyFile treat the destination as a folder
        ' and keep the source file name.
        orgin_saveloc &= "\"

        fso.CopyFile(filename, orgin_saveloc, True)

        If IsImportFolder = False Then DeleteFileNew(filename, "Move3CDJson_ToOrginalPath", "")
        fso = Nothing
        Exit Sub

ErrHandl:
        Dim tmpstr As String
        tmpstr = Err.Description & Space(10) & "Move3CDJson_ToOrginalPath"
        msglog(tmpstr, False, True)
    End Sub

End Module
