' Maintains a grid of website block notices and a file copy of it, shows and hides a full-window
' progress overlay, runs a background timer that closes the program once an auto-close setting is
' turned on, and decides whether the Data Manager must be installed. ShowlinkedSTFrame saves the
' overlay's original layout in the panel's Tag and HidelinkedSTFrame restores it from there, so
' the two must be called as a pair in that order. launch_backgroundprocess starts
' AutoClose_Thread, which calls Check_for_Autoclose about once a minute. The three module fields
' below are the only state those timer ticks share. CheckAndInstall_DataManager uses
' CheckIf_DM_Installed, which reads and prunes DMPath.txt in the data folder, to pick an install
' status before handing off to the installer.
Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports Microsoft.VisualBasic.Compatibility

Partial Module modFunction3
    ''' <summary>
    ''' Counts the one-minute ticks that pass after the close notice is shown; the fast countdown
    ''' starts once it reaches 3.
    ''' </summary>
    Private close_cite_cnt As Byte
    ''' <summary>
    ''' Grows by 10 on each 10-second tick of the fast countdown, so it tracks seconds; a warning
    ''' shows at 50 and the program ends at 60.
    ''' </summary>
    Private autoclose_cnt As Byte
    ''' <summary>
    ''' Set once AutoClose reads "Y"; from then on the settings are no longer reloaded.
    ''' </summary>
    Private close_desktop_applied As Boolean

    Public Sub DownloadWebconfig_Blocktxt()

        Try
            Dim blocked, dbl_chk As Boolean
            dbl_chk = False
            Dim blocked_str, strline, stempblockmsg, strarr, blocked_filename, AppName, app_list, from_batch As String
            Dim FSO As New Scripting.FileSystemObject
            Dim k As Integer
            Dim line_arr(25) As String
            blocked_str = "" : stempblockmsg = "" : strline = "" : strarr = "" : blocked_filename = ""
            stempblockmsg = CurUserAPPpath
            If InStrRev(stempblockmsg, "_#") > 0 Then stempblockmsg = Mid(stempblockmsg, 1, InStrRev(stempblockmsg, "_#") - 1)
            blocked_filename = "websiteBlockmsg.txt" : AppName = "SARAL"
            If GST_Software = 1 Then blocked_filename = "websiteBlockmsg_GST.txt" : AppName = "GST"

            ' dbl_chk is passed by reference and is read in the Else branch below, so the call
            ' must set it.
            blocked_str = CommonObj.get_ITsite_block_message_from_web_InDll(dbl_chk)

            If Trim(blocked_str) <> "" Then

                MDIItax.Msfg_webblock.Tag = ""
                MDIItax.Msfg_webblock.Clear()
                MDIItax.Msfg_webblock.Rows = 0
                ' The grid is rebuilt from scratch before parsing, so blocks from an earlier load
                ' never carry over into the new list.
                StringToGrid(MDIItax.Msfg_webblock, blocked_str, ">", "#", "/", True)
                ' Row 0 is kept for the timestamp; the loop below stops at row 1 so this header is
                ' never removed.
                MDIItax.Msfg_webblock.AddItem(Format(Now(), "dd-MMM-yyyy hh:mm:ss tt"), 0)


                ' Walks backwards because RemoveItem shifts later rows up; going forward would
                ' skip the row after each removal.
                For k = MDIItax.Msfg_webblock.Rows - 1 To 1 Step -1

                    strarr = Trim(MDIItax.Msfg_webblock.get_TextMatrix(k, 0))
                    app_list = UCase(Trim(MDIItax.Msfg_webblock.get_TextMatrix(k, 7)))
                    blocked = False

                    ' Padding with commas makes the match exact: "SARAL,GST" becomes ",SARAL,GST,"
                    ' and contains ",GST,", while an entry such as "GSTX" would not match.
                    If InStr(1, "," & app_list & ",", "," & AppName & ",", vbTextCompare) > 0 Then
                        If strarr <> "" Then
                            ' Column 0 is overwritten with its encrypted form, so the grid and the
                            ' file written below hold the encrypted text, not the plain message.
                            MDIItax.Msfg_webblock.set_TextMatrix(k, 0, AsciiEncrypt(strarr, 1, "CheckWebfeatureBlocked_new"))

                            from_batch = Trim(MDIItax.Msfg_webblock.get_TextMatrix(k, 5)) : strline = Trim(MDIItax.Msfg_webblock.get_TextMatrix(k, 6))

                            ' Columns 5 and 6 bound the batch range. If both are empty every batch
                            ' is blocked. With 100 and 110, batch 105 is blocked and 111 is not.
                            ' With only 100 set, any batch of 100 or more is blocked.
                            If from_batch = "" And strline = "" Then
                                blocked = True
                            ElseIf from_batch <> "" And strline <> "" Then
                                If Val(batchno) >= Val(from_batch) And Val(batchno) <= Val(strline) Then blocked = True
                            ElseIf from_batch <> "" Then
                                If Val(batchno) >= Val(from_batch) Then blocked = True
                            ElseIf strline <> "" Then
                                If Val(batchno) <= Val(strline) Then blocked = True
                            End If

                        End If
                    End If

                    If blocked = False Then
                        MDIItax.Msfg_webblock.RemoveItem(k)
                    End If

                Next k

                ' Copies column 10 of the first kept block into the header row, so only the first
                ' block's value is kept there.
                If MDIItax.Msfg_webblock.Rows > 1 Then MDIItax.Msfg_webblock.set_TextMatrix(0, 1, MDIItax.Msfg_webblock.get_TextMatrix(1, 10))

                ' The grid is saved only after filtering and encryption, so the file holds just
                ' the blocks that apply to this application and batch.
                FileReadWrite(stempblockmsg & "\" & blocked_filename, False, 25, "", "WA", line_arr, "", MDIItax.Msfg_webblock, "", "", False, False, "", False, Nothing)
                ' LOADED is set only after the file is written.
                MDIItax.Msfg_webblock.Tag = "LOADED"

                ShowPopUpMsg("#MsgID$335|", False, "", "")

            Else
                ' When the second check succeeded and a file exists, the block rows already in the
                ' grid stay and only the timestamp is refreshed; otherwise the grid is reduced to
                ' a lone timestamp row.
                If dbl_chk = True AndAlso FSO.FileExists(stempblockmsg & "\" & blocked_filename) Then
                    MDIItax.Msfg_webblock.set_TextMatrix(0, 0, Format(Now(), "dd-MMM-yyyy hh:mm:ss tt"))  '--- Clearing old datetime
                Else
                    MDIItax.Msfg_webblock.Clear() : MDIItax.Msfg_webblock.Rows = 0  '--- Removing all blocks from grid - file not found (or) dbl check download failed
                    MDIItax.Msfg_webblock.AddItem(Format(Now(), "dd-MMM-yyyy hh:mm:ss tt"), 0)
                End If

                FileReadWrite(stempblockmsg & "\" & blocked_filename, False, 25, "", "WA", line_arr, "", MDIItax.Msfg_webblock, "", "", False, False, "", False, Nothing)

                MDIItax.Msfg_webblock.Tag = "LOADED"
                '--- No blocking msg 
                ShowPopUpMsg("#MsgID$336|", False, "", "")


            End If

            FSO = Nothing

        Catch ex As Exception
            msglog(Err.Description & VB.Space(TokenStatistics) & "DownloadWebconfig_Blocktxt", False, True)
        End Try

    End Sub

    ''' <summary>
    ''' The four controls are passed by reference, but the centring below and pBarIncrement use
    ''' frmmain's ProgressBar2.
    ''' </summary>
    Public Sub ShowlinkedSTFrame(ByRef fraprogress As System.Windows.Forms.Panel, ByRef ProgressBar2 As System.Windows.Forms.ProgressBar, ByRef Label4 As System.Windows.Forms.Label, ByRef _Label2_2 As System.Windows.Forms.Label)
        Try
            ' Stores 13 fields separated by "|": the panel's four bounds, the bar's four bounds,
            ' then the label's left, top, text, font size and font style. HidelinkedSTFrame reads
            ' them back by these positions.
            fraprogress.Tag = (fraprogress.Left & "|" & fraprogress.Top & "|" & fraprogress.Width & "|" & fraprogress.Height & "|" & _
              ProgressBar2.Left & "|" & ProgressBar2.Top & "|" & ProgressBar2.Width & "|" & ProgressBar2.Height & "|" & _
              Label4.Left & "|" & Label4.Top & "|" & Label4.Text & "|" & Label4.Font.Size & "|" & Label4.Font.Style)

            ' The panel is stretched to cover the whole main form, so the centring below is
            ' relative to the form.
            fraprogress.Left = frmmain.Left : fraprogress.Top = frmmain.Top : fraprogress.Size = frmmain.Size
            ProgressBar2.Width = 500 : ProgressBar2.Height = 50
            ' Centres the bar using half its 500x50 size, e.g. on a 1000-wide panel Left becomes
            ' 250.
            ProgressBar2.Left = (fraprogress.Width / 2) - (frmmain.ProgressBar2.Width / 2)
            ProgressBar2.Top = (fraprogress.Height / 2) - (frmmain.ProgressBar2.Height / 2)

            Label4.Font = VB6.FontChangeSize(Label4.Font, 12) : Label4.Font = VB6.FontChangeBold(Label4.Font, True)
            Label4.Left = ProgressBar2.Left : Label4.Top = ProgressBar2.Top - 50 : Label4.Text = "Locating to linked table of IT computation window."

            _Label2_2.Visible = False
            frmmain.ShapeContainer2.Visible = False

            fraprogress.Visible = True
            ProgressBar2.Value = 0 : ProgressBar2.Maximum = 100
            fraprogress.Refresh()
            fraprogress.BringToFront()

            With frmmain
                pBarIncrement(.ProgressBar2, TokenStatistics)
            End With
        Catch ex As Exception
            ' Clearing the Tag makes a later HidelinkedSTFrame return at once, since the layout
            ' was never fully saved.
            frmmain.fraprogress.Visible = False
            fraprogress.Tag = ""
            msglog(Err.Description & VB.Space(TokenStatistics) & "ShowlinkedSTFrame", False, True)
        End Try

    End Sub

    Public Sub HidelinkedSTFrame(ByRef fraprogress As System.Windows.Forms.Panel, ByRef ProgressBar2 As System.Windows.Forms.ProgressBar, ByRef Label4 As System.Windows.Forms.Label, ByRef _Label2_2 As System.Windows.Forms.Label)
        Try
            ' An empty Tag means nothing was saved or it was already restored, which makes repeat
            ' calls harmless.
            If Trim(fraprogress.Tag) = "" Then Exit Sub '- This function is already executed

            frmmain.ProgressBar2.Value = 100 'After locating to linked table window, some time progressbar values not 100. So, forcibly becomes 100

            ' Indexes 0 to 12 must match the order written by ShowlinkedSTFrame; each string is
            ' converted back as it is assigned.
            Dim saved_vals() As String = Split(fraprogress.Tag, "|")

            fraprogress.Visible = False
            fraprogress.Left = saved_vals(0) : fraprogress.Top = saved_vals(1) : fraprogress.Width = saved_vals(2) : fraprogress.Height = saved_vals(3)

            ProgressBar2.Left = saved_vals(4) : ProgressBar2.Top = saved_vals(5) : ProgressBar2.Width = saved_vals(6) : ProgressBar2.Height = saved_vals(7)
            Label4.Left = saved_vals(8) : Label4.Top = saved_vals(9) : Label4.Text = saved_vals(10) : Label4.Font = VB6.FontChangeSize(Label4.Font, saved_vals(11)) : Label4.Font = VB6.FontChangeBold(Label4.Font, saved_vals(12))

            _Label2_2.Visible = True
            frmmain.ShapeContainer2.Visible = True

            ' Clearing the Tag marks the restore as done for the check at the top.
            fraprogress.Tag = ""
            Erase saved_vals

        Catch ex As Exception
            fraprogress.Tag = ""
            msglog(Err.Description & VB.Space(TokenStatistics) & "HidelinkedSTFrame", False, True)
        End Try

    End Sub

    Public Sub launch_backgroundprocess()
        Try
            Dim tTh As Threading.Thread
            tTh = New Threading.Thread(AddressOf AutoClose_Thread)
            ' A background thread does not keep the process alive, so closing the program is never
            ' held up by this endless loop.
            tTh.IsBackground = True
            tTh.Start()

        Catch ex As Exception
            msglog(Err.Description & VB.Space(TokenStatistics) & "launch_backgroundprocess", False, True)
        End Try
    End Sub

    Public Sub AutoClose_Thread()
        Try


            ' sleep_time is passed by reference; Check_for_Autoclose lowers it to 10000 when the
            ' final countdown starts.
            Dim sleep_time As Integer = 60000
Retry:
            Threading.Thread.Sleep(sleep_time)
            Check_for_Autoclose(sleep_time)
            ' Loops without end. Any exception reaches the outer Catch and stops the timer for
            ' good.
            GoTo Retry

        Catch ex As Exception
            msglog(Err.Description & VB.Space(TokenStatistics) & "AutoClose_Thread", False, True)

        End Try
    End Sub

    ''' <summary>
    ''' Trace from the tick that finds AutoClose = "Y" at t: at t+60, t+120 and t+180 close_cite_cnt
    ''' reaches 1, 2 and 3; at t+240 the sleep drops to 10 seconds; at t+290 autoclose_cnt is 50 and
    ''' the warning shows; at t+300 it is 60 and endProg runs.
    ''' </summary>
    Private Sub Check_for_Autoclose(ByRef sleep_time As Integer)
        Try
            Dim LwTime As Date

            If Not close_desktop_applied Then
                Try
                    ' Reloads on every minute tick until close is applied, so a change written to
                    ' the config file by another process is seen.
                    My.Settings.Reload()
                    If My.Settings.AutoClose = "Y" Then
                        close_desktop_applied = True

                        ' The notice shows the config file's last write time plus five minutes,
                        ' which roughly matches the five-minute countdown traced above.
                        LwTime = File.GetLastWriteTime(curdir1 & "/telvanix.exe.config")

                        LwTime = DateAdd(DateInterval.Minute, 5, LwTime)

                        LwTime = Format(LwTime, "hh:mm tt")

                        CheckAndShell(curdir1 & "\SupportPrg\Welrezo_PopUpMsg\Welrezo_PopUpMsg.exe", "`ST``I`332`I``R`ClosingTime`R``L`" & LwTime & "`L`", False, AppWinStyle.NormalFocus, -1, "")
                    End If
                Catch ex As Exception
                End Try

            ElseIf close_cite_cnt < 3 Then
                close_cite_cnt += 1

            Else
                If sleep_time = 60000 Then
                    ' This branch runs once, on the tick when the count reaches 3. Raising the
                    ' count to 4 means later ticks take the Else path.
                    sleep_time = 10000 : close_cite_cnt += 1
                Else
                    autoclose_cnt += 10
                End If

                If autoclose_cnt = 50 Then
                    CheckAndShell(curdir1 & "\SupportPrg\Welrezo_PopUpMsg\Welrezo_PopUpMsg.exe", "`ST``I`333`I`", False, AppWinStyle.NormalFocus, -1, "")
                ElseIf autoclose_cnt = 60 Then
                    endProg("Check_for_Autoclose", True, False)
                End If

            End If
        Catch ex As Exception
            msglog(Err.Description & VB.Space(TokenStatistics) & "Check_for_Autoclose", False, True)
        End Try
    End Sub


    Public Sub CheckAndInstall_DataManager(Optional ByVal ProgramName As String = "IT DATA CAERP", Optional ByVal CalledFrom As Byte = 0, Optional ByVal install_status As Byte = 0, Optional ByVal frm_mnu As Boolean = False)

        Dim Got_Folderlock As Byte

        Dim van_path_name, pc_path_name, dm_path, dm_warn_txt As String

        Try



            ' Returns quietly for temporary data paths and for GST builds.
            If isTempDP = 1 Or GST_Software <> 0 Then Exit Sub '-----Not applicable for GST, as data entry is allowed in winglobal itself.
            If BigFirmLic <> 0 Or UnRegister Then
                ' Only a menu call shows message 3194; calls from elsewhere return without a
                ' message.
                If frm_mnu = True Then
                    dm_warn_txt = "3194" : van_path_name = "" : pc_path_name = "" : dm_path = ""
                    MsgWelrezo(dm_warn_txt, van_path_name, pc_path_name, dm_path)
                End If
                Exit Sub
            End If

            update_dm_install_log("CheckAndInstall_DataManager started for " & ProgramName & ". CalledFrom : " & CalledFrom, False)




            ' A caller that already knows the status passes a non-zero value to skip reading
            ' DMPath.txt.
            If install_status = 0 Then  '----------If install_status is greater than 0, then no need to verify already installed DM path from Van 
                van_path_name = "" : pc_path_name = "" : dm_path = ""
                install_status = CheckIf_DM_Installed(van_path_name, pc_path_name, False, dm_path)
            End If
            update_dm_install_log("DM install status : " & install_status, False)

            If CalledFrom = 1 And install_status < 2 Then
                ' Status below 2 means the Data Manager is missing or its server name is not
                ' confirmed. A startup call then stops here if CheckFileLock returns True, so no
                ' install message appears.
                If CheckFileLock(15, False, False, "") = True Then Exit Sub '------- No Poping up of install message is CWINTAX left with folder lock while exit.
            End If

            '------------ If IsServerLic 1  DataPath should not be network path. So, won't install the DM in such cases. 
            '------------ MS Access should be in Database\PC1 folder in data path to install MS Access type of DM.
            If IsServerLic <> 0 OrElse morethan1DPuserExists(data_folder_path) Then
                ' 0 when a server licence is present or more than one user shares the data path,
                ' otherwise 1. Only this flag and the status reach the installer.
                Got_Folderlock = 0
            Else
                Got_Folderlock = 1
            End If


            If CalledFrom = 1 And install_status < 2 Then
                dm_warn_txt = "3192" : van_path_name = "" : pc_path_name = "" : dm_path = ""
                MsgWelrezo(dm_warn_txt, van_path_name, pc_path_name, dm_path)
            End If
            update_dm_install_log("DM install SQL type : " & Got_Folderlock, False)
            Download_and_Install_DataManager(install_status, Got_Folderlock, ProgramName, CalledFrom)
            update_dm_install_log("CheckAndInstall_DataManager finished", False)

        Catch ex As Exception
            msglog(Err.Description & VB.Space(TokenStatistics) & "CheckAndInstall_DataManager", False, True)
        End Try

    End Sub

    Public Function CheckIf_DM_Installed(Optional ByRef AppPath As String = "", Optional ByRef DataPath As String = "", Optional ByVal Verify As Boolean = False, Optional ByRef CurPC_AppPath As String = "") As Byte
        ' False converts to 0, the result when DMPath.txt is missing, has no entry for this PC, or
        ' when Verify is True.
        CheckIf_DM_Installed = False

        Dim DM_Grid As New winhidegrid
        Dim line_arr(10), app_path_str, cur_path As String
        Try
            ' DMPath.txt in the data folder: row 0 lists the Data Manager's app paths ("\\pc\path"
            ' or "pc?path", each ended by "|"), row 1 its data path, row 2 the app paths whose
            ' server name is set.
            Dim dm_path_file As String = data_folder_path & "\DMPath.txt", dmpcname As String = pcname()
            ' Exit Try still runs Finally, so the grid is disposed even when the file is missing.
            If Not File.Exists(dm_path_file) Then Exit Try
            FileReadWrite(dm_path_file, False, 10, "", "RA", line_arr, "", DM_Grid, "", "", False, False, "CheckIf_DM_Installed", False, Nothing)
            ' AppPath receives the whole "|"-separated list from row 0, not just this PC's entry.
            AppPath = DM_Grid.get_TextMatrix(0, 1)
            line_arr = Split(AppPath, "|")

            For k As Integer = 0 To UBound(line_arr)
                ' An entry counts for this PC if it holds "\\pcname\" or starts with "pcname?";
                ' other entries are skipped.
                If InStr(line_arr(k), "\\" & dmpcname & "\", vbTextCompare) > 0 OrElse InStr(line_arr(k), "|" & dmpcname & "?", vbTextCompare) > 0 Then

                ElseIf InStr(line_arr(k), dmpcname & "?", vbTextCompare) = 1 Then

                Else
                    Continue For
                End If
                cur_path = GetAppropriatePath(line_arr(k), 0)
                ' The first entry whose folder really holds the executable wins.
                If File.Exists(cur_path & "\Welrezo Data Manager.exe") Then
                    CurPC_AppPath = cur_path : app_path_str = line_arr(k) : Exit For
                Else
                    ' A listed path without the executable is dropped from row 0 together with its
                    ' "|", and the file is saved and copied again, so stale entries are pruned as
                    ' they are found.
                    DM_Grid.set_TextMatrix(0, 1, Replace(DM_Grid.get_TextMatrix(0, 1), line_arr(k) & "|", ""))
                    FileReadWrite(dm_path_file, False, 10, "", "WA", line_arr, "", DM_Grid, "", "", False, False, "CheckIf_DM_Installed", False, Nothing)
                    CopyModifiedDMPathTxt()
                End If
            Next

            ' Results: 1 means found on this PC. 2 also needs a data path in row 1 and a set
            ' server name. 3 further needs this entry listed in row 2.
            If Not Verify Then
                If CurPC_AppPath <> "" Then CheckIf_DM_Installed = 1
                DataPath = DM_Grid.get_TextMatrix(1, 1)
                If Not DataPath = "" AndAlso CheckIf_DM_Installed = 1 Then
                    If IsDMServerNameSet(CurPC_AppPath) Then
                        If InStr(DM_Grid.get_TextMatrix(2, 1), app_path_str & "|", vbTextCompare) > 0 Then
                            CheckIf_DM_Installed = 3
                        Else
                            CheckIf_DM_Installed = 2
                        End If
                    End If
                End If
            Else
                If app_path_str <> "" Then
                    ' Verify mode records the found entry in row 2 and saves, so a later
                    ' non-Verify call can return 3; the function itself still returns 0 here.
                    DM_Grid.set_TextMatrix(2, 1, DM_Grid.get_TextMatrix(2, 1) & app_path_str & "|")
                    FileReadWrite(dm_path_file, False, 10, "", "WA", line_arr, "", DM_Grid, "", "", False, False, "CheckIf_DM_Installed", False, Nothing)
                    CopyModifiedDMPathTxt()
                End If
            End If


            ' Returning here still runs the Finally block that disposes the grid.
            Exit Function
        Catch ex As Exception
            msglog(Err.Description & VB.Space(TokenStatistics) & "CheckIf_DM_Installed", False, True)
        Finally
            DM_Grid.Dispose()
            DM_Grid = Nothing
            Erase line_arr
        End Try
    End Function

End Module
