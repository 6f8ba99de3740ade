' Prepares and launches a browser automation run that checks e-filing status for PANs in an
' assessment year's efiling table that are not yet marked as checked. It first compares how many
' distinct PANs are already checked with how many exist, and lets the user decide whether to clear
' the checked flags and start over; a one-time automation call always clears them. It then loads
' the pending PANs into a temporary grid with a stored password and date of birth taken from the
' static and MIS tables. The grid is written to a text file whose path, with the year and options,
' is passed as a command line to LoginToIT_Chrom. The temporary grid and recordsets are released
' at the end and in the error handler.
Option Strict Off
Option Explicit On

Imports ADODB
Imports TelvaNix.modFunction3


Partial Module modFunction4


    '---------------------------------------------------------------------------------
    'Description : Download efiling intimation
    '---------------------------------------------------------------------------------
    Public Sub mass_Efiling_Check_chrome(Optional ByVal onetimeautomation As Boolean = False, Optional ByVal downloadRsume As Boolean = False, Optional ByVal RsumeAy As String = "", Optional ByVal Redownloadall As Boolean = False)
        ' Any untrapped error goes to err, which logs it, unloads the temporary grid and closes
        ' all four recordsets; the fallback password lookup further down switches to Resume Next
        ' for a while.
        On Error GoTo err
        Dim rs1 As ADODB.Recordset
        rs1 = New ADODB.Recordset
        Dim rs2_pass As ADODB.Recordset
        rs2_pass = New ADODB.Recordset
        Dim rs1_static_new As ADODB.Recordset
        rs1_static_new = New ADODB.Recordset
        Dim rs_pass_static_new_Opened As Boolean
        Dim pcnt As Integer, rssav As ADODB.Recordset
        Dim Lastupd As String
        Lastupd = ""
        Dim scipath As String
        Dim Chk_Bulk_Updation As Boolean
        Dim Search_Str As String
        Dim Dref As Boolean

        Dim Automation_Method As String
        Dim tfs As Scripting.FileSystemObject
        Dim txtdataRRR() As String
        ReDim txtdataRRR(25)
        Automation_Method = ""
        Dim passrun As Byte
        passrun = 0
        Dim pwd_cmd As String
        pwd_cmd = ""
        Dim Already_Checked, WebSiteStatus As Integer
        ' A new grid element is loaded at UBound + 1 so it never overwrites an existing element of
        ' the MsfgInter control array; gid keeps a reference to it until it is unloaded.
        Dim number_of_rows As Integer = frmmain.MsfgInter.UBound + 1

        frmmain.MsfgInter.Load(number_of_rows)
        frmmain.MsfgInter(number_of_rows).Name = getArrayGridname(frmmain.MsfgInter(number_of_rows).Name, number_of_rows)
        frmmain.MsfgInter(number_of_rows).Rows = 0
        frmmain.MsfgInter(number_of_rows).Cols = 0
        Dim gid
        gid = frmmain.MsfgInter(number_of_rows)

        Dim Retval As Byte
        Dim condition As String
        Dim condition1 As String
        condition = ""
        condition1 = ""
        tfs = New Scripting.FileSystemObject

        rssav = New ADODB.Recordset
        Dim ayr As String
        ayr = ""

        ' On resume the caller's year drives the pending-PAN query, and the counting, prompting
        ' and reset block below is skipped entirely; that block always works on AssYear.
        If downloadRsume = False Then
            ayr = AssYear
        Else
            ayr = RsumeAy
        End If
        ' A client-side cursor makes RecordCount return the real number of rows, which the two
        ' counts below rely on; the setting stays on rs1 for every later Open.
        rs1.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        If downloadRsume = False Then
            ' From assessment years starting 2021 onward, rows with RowClosed set are left out of
            ' both counts unless Redownloadall is requested.
            If Redownloadall = False And ay_First_part >= 2021 Then
                condition = " (efilingStatus_checked<>'' and efilingStatus_checked is not null) and (RowClosed='' or RowClosed is null)"
                condition1 = " PAN<>'' and PAN is not null  and (RowClosed='' or RowClosed is null)"
            Else
                condition = " efilingStatus_checked<>'' and efilingStatus_checked is not null"
                condition1 = " PAN<>'' and PAN is not null "
            End If

            ' The table name comes from the year text: for 2024-2025, Mid(,3,2) gives 24 and
            ' Mid(,8) gives 25, so the table is efiling2425.
            rs1.Open("select distinct [PAN] from efiling" & Mid(AssYear, 3, 2) & Mid(AssYear, 8) & " where" & condition, ConCommonMIS, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
            Already_Checked = rs1.RecordCount
            rs1.Close()
            rs1.Open("select distinct [PAN] from efiling" & Mid(AssYear, 3, 2) & Mid(AssYear, 8) & " where" & condition1, ConCommonMIS, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
            WebSiteStatus = rs1.RecordCount
            rs1.Close()
            Dim sorton As String
            ' Last_Checked is stored as text, so it is converted before sorting to get date order;
            ' bit 1 of DatabaseType selects a CAST to smalldatetime, otherwise the CDate function
            ' is used.
            If (DatabaseType And 1) = 1 Then
                sorton = "cast([Last_Checked] as smalldatetime)"
            Else
                sorton = "cdate([Last_Checked])"
            End If
            ' Only the first row is read, which is the newest Last_Checked value; it is shown in
            ' the prompts below.
            rs1.Open("select * from efiling" & Mid(AssYear, 3, 2) & Mid(AssYear, 8) & " where [Last_Checked] is not null and [Last_Checked] <>'' order by " & sorton & " desc", ConCommonMIS, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
            If Not rs1.EOF Then
                Lastupd = rs1.Fields("Last_Checked").Value
            End If
            rs1.Close()

            If WebSiteStatus > 0 Then
                If onetimeautomation = False Then
                    ' When every PAN is already checked, Yes clears all flags so everything is
                    ' checked again, No quits, and any other answer keeps the flags, which leaves
                    ' no pending PANs for the query further down.
                    If Already_Checked = WebSiteStatus Then
                        If ay_First_part >= 2021 Then
                            Retval = MsgWelrezo("3013", "lastUpdatedDate", Lastupd, "")
                        Else
                            Retval = MsgWelrezo("255", "lastUpdatedDate", Lastupd, "")
                        End If
                        If Retval = vbYes Then
                            Chk_Bulk_Updation = True
                        ElseIf Retval = vbNo Then
                            Exit Sub
                        End If
                    Else
                        ' On a partial run, for example 40 of 100 PANs checked, Yes keeps the
                        ' flags so only the other 60 are sent, No clears them to start over, and
                        ' Cancel quits.
                        If Already_Checked > 0 Then
                            Retval = MsgWelrezo("256", "alreadyDone | distPANcount | lastUpdatedDate", Already_Checked & "|" & WebSiteStatus & "|" & Lastupd, "")
                            If Retval = vbNo Then
                                Chk_Bulk_Updation = True
                            ElseIf Retval = vbCancel Then
                                Exit Sub
                            End If
                        End If
                    End If
                Else
                    ' One-time automation never prompts and always starts over.
                    Chk_Bulk_Updation = True
                End If
                ' The resume file is deleted only when its ASSESMENTYEAR value equals AssYear; a
                ' file saved for another year is left in place.
                If tfs.FileExists(data_folder_path & "\OtherData\ProStatusResume.txt") Then
                    scipath = My.Computer.FileSystem.ReadAllText(data_folder_path & "\OtherData\ProStatusResume.txt")
                    scipath = getArgColVal("ASSESMENTYEAR", scipath)
                    If scipath = AssYear Then
                        DeleteFileNew(data_folder_path & "\OtherData\ProStatusResume.txt", "mass_Efiling_Check_chrome", "")
                    End If
                End If
            End If


            ' Only rows flagged '1' are cleared; each cleared row gets a fresh Date_time stamp,
            ' and the change is logged only when bit 1 of DatabaseType is clear.
            If Chk_Bulk_Updation Then
                rs1.Open("select * from efiling" & Mid(AssYear, 3, 2) & Mid(AssYear, 8) & " where efilingStatus_checked='1'", ConCommonMIS, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)
                While Not rs1.EOF
                    rs1.Fields("efilingStatus_checked").Value = DBNull.Value
                    rs1.Fields("Date_time").Value = Format(Now, "dd-MMM-yyyy HH:mm:ss")
                    rs1.Update()
                    If (DatabaseType And 1) <> 1 Then
                        SaveMisUpdationINUpdationLog("efiling" & Mid(AssYear, 3, 2) & Mid(AssYear, 8), Trim(rs1.Fields("ackNo").Value.ToString) & "|" & Trim(rs1.Fields("PAN").Value.ToString), "UPDATE", "efilingStatus_checked", False, False)
                    End If


                    rs1.MoveNext()
                End While
                rs1.Close()
            End If

        End If
        ' The same RowClosed rule as in the counts is applied, but this time to the table for ayr.
        If Redownloadall = False And ay_First_part >= 2021 Then
            condition = " and (RowClosed='' or RowClosed is null)"
        Else
            condition = ""
        End If
        ' Because DISTINCT covers both PAN and name, a PAN stored with two different names yields
        ' two grid rows.
        rs1.Open("select distinct [PAN], name from efiling" & Mid(ayr, 3, 2) & Mid(ayr, 8) & " where PAN<>'' and PAN is not null and (efilingStatus_checked='' or efilingStatus_checked is null)" & condition, ConCommonMIS, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
        Dim pwdcommand As String = ""
        If Not rs1.EOF Then
            rs2_pass.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            ' static_MIS opened through ConStaticMIS is the first place a password is looked up;
            ' rssav opens the MIS table named from the 4th and 9th characters of ayr, for example
            ' MIS45 for 2024-2025.
            rs2_pass.Open("select * from static_MIS", ConStaticMIS, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
            rssav.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            rssav.Open("select * from MIS" & Mid(ayr, 4, 1) & Mid(ayr, 9, 1), ConCommonMIS, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
            With gid
                .rows = 0
                ' Of the 26 columns, column 0 holds the PAN, 1 the password, 3 the name and 4 the
                ' date of birth.
                .cols = 26
                While Not rs1.EOF
                    .AddItem("")
                    .set_TextMatrix(.rows - 1, 0, rs1.Fields("PAN").Value)
                    If Not IsDBNull(rs1.Fields("Name").Value) Then
                        If rs1.Fields("Name").Value <> "" Then
                            .set_TextMatrix(.rows - 1, 3, rs1.Fields("Name").Value)
                        End If
                    End If
                    Dref = False
                    ' This test is true whenever static_MIS has any row; MoveFirst is needed
                    ' because Find searches forward from the current row, and the username is
                    ' matched against the PAN with its spaces removed.
                    If Not (rs2_pass.EOF) Or Not (rs2_pass.BOF) Then
                        rs2_pass.MoveFirst()
                        Search_Str = Replace(rs1.Fields("PAN").Value, " ", "")
                        rs2_pass.Find("[username] ='" & Search_Str & "'")
                        If Not rs2_pass.EOF Then
                            passrun = 0
                            ' A non-blank password_enc is used first; only when it is missing or
                            ' blank is return_old_password asked, and its pwd_cmd text is used if
                            ' it comes back non-blank.
                            If Not IsDBNull(rs2_pass.Fields("password_enc").Value) Then
                                If Trim(rs2_pass.Fields("password_enc").Value) <> "" Then
                                    passrun = 1
                                    .set_TextMatrix(.rows - 1, 1, rs2_pass.Fields("password_enc").Value)
                                    pcnt = pcnt + 1
                                    Dref = True
                                End If
                            End If
                            If passrun = 0 Then
                                pwd_cmd = ""
                                return_old_password(rs2_pass, pwd_cmd)
                                If Trim(pwd_cmd) <> "" Then
                                    .set_TextMatrix(.rows - 1, 1, pwd_cmd)
                                    pcnt = pcnt + 1
                                    Dref = True
                                End If
                            End If
                        End If

                        ' The date-of-birth lookup sits inside the static_MIS block, so it runs
                        ' only when static_MIS has rows; here the PAN is matched as stored, spaces
                        ' included.
                        If Not (rssav.EOF) Or Not (rssav.BOF) Then
                            rssav.MoveFirst()
                            Search_Str = rs1.Fields("PAN").Value
                            rssav.Find("[PAN] ='" & Search_Str & "'")
                            If Not rssav.EOF Then
                                If Not IsDBNull(rssav.Fields("DOB__DOI__DOF").Value) Then
                                    .set_TextMatrix(.rows - 1, 4, rssav.Fields("DOB__DOI__DOF").Value)
                                End If
                            End If
                        End If
                    End If

                    ' With no password found, a second static_MIS is tried through ConCommonMIS;
                    ' it is opened only once, on the first such PAN, and errors in this lookup are
                    ' skipped instead of going to err.
                    If Dref = False Then
                        On Error Resume Next
                        If rs_pass_static_new_Opened = False Then
                            rs1_static_new.CursorLocation = ADODB.CursorLocationEnum.adUseClient
                            rs1_static_new.Open("select * from static_MIS", ConCommonMIS, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
                            rs_pass_static_new_Opened = True
                        End If
                        If Not (rs1_static_new.EOF) Or Not (rs1_static_new.BOF) Then
                            rs1_static_new.MoveFirst()
                            Search_Str = Replace(rs1.Fields("PAN").Value, " ", "")
                            rs1_static_new.Find("[username] ='" & Search_Str & "'")
                            If Not rs1_static_new.EOF Then
                                passrun = 0
                                If Not IsDBNull(rs1_static_new.Fields("password_enc").Value) Then
                                    If Trim(rs1_static_new.Fields("password_enc").Value) <> "" Then
                                        passrun = 1
                                        .set_TextMatrix(.rows - 1, 1, rs1_static_new.Fields("password_enc").Value)
                                        pcnt = pcnt + 1
                                    End If
                                End If
                                If passrun = 0 Then
                                    pwd_cmd = ""
                                    return_old_password(rs1_static_new, pwd_cmd)
                                    If Trim(pwd_cmd) <> "" Then
                                        .set_TextMatrix(.rows - 1, 1, pwd_cmd)
                                        pcnt = pcnt + 1
                                    End If
                                End If
                            End If
                        End If
                        ' Error trapping returns to err for the rest of the loop.
                        On Error GoTo err
                    End If
                    rs1.MoveNext()
                End While

                ' Selecting rows 0 to the last and sorting column 1 as descending text puts PANs
                ' that have a password before those with a blank one, since empty text sorts
                ' lowest.
                .col = 1
                .row = 0
                .rowsel = .rows - 1
                .Sort = wingridCAERPV1.FlexSortConstants.flexSortStringDescending
            End With

            Dim imagecapture_file As String
            imagecapture_file = Miscdb_Folder_Path & "\MASSSSTATUSFILE.txt"

            ' Any earlier grid file is deleted first, so FileReadWrite starts from an empty file.
            If tfs.FileExists(imagecapture_file) Then
                DeleteFileNew(imagecapture_file, "mass_Efiling_Check_chrome", "")
            End If

            FileReadWrite(imagecapture_file, True, 25, "", "WA", txtdataRRR, "", gid, "", "", False, False, "mass_Efiling_Check_chrome", False, Nothing)
            ' Each ChromeCmdlineformat call appends one key and value to pwdcommand; the
            ' automation reads the year and the grid file path from it.
            pwdcommand = pwdcommand & ChromeCmdlineformat(ayr, "AY", "")
            pwdcommand = pwdcommand & ChromeCmdlineformat(imagecapture_file, "efiling_status_all_grid_str", "")
            If GetMethodForAutomation(Automation_Method, "DEFAULT_AUTOMATION_METHOD", True) = False Then
                Exit Sub
            End If
            ' A blocked menu feature clears the method, which makes the next check exit without
            ' launching.
            If CheckWebfeatureBlocked_new("CAERP_MENU_BLOCK", "EFILINGSTATUSALL", False, Automation_Method) Then
                Automation_Method = ""
            End If
            ' OrElse means the file lock is checked only when a method is set; on either exit the
            ' recordsets are closed first.
            If Automation_Method = "" OrElse CheckFileLock(6, False, False, "Efiling Processing Status") Then

                close_recordsetcommon(rs1, 0, 0, True)
                close_recordsetcommon(rs1_static_new, 0, 0, True)
                close_recordsetcommon(rs2_pass, 0, 0, True)
                close_recordsetcommon(rssav, 0, 0, True)

                Exit Sub
            End If
            ' The DOWNLOAD_INTIMATION setting is read through grid element 0; when it is YES the
            ' download flag and a HIGHEST_AY value are added.
            If UCase(Trim(GetCurSetting(frmmain.MsfgInter(0), "DOWNLOAD_INTIMATION", 0, False, "", False))) = "YES" Then
                pwdcommand = pwdcommand & ChromeCmdlineformat("YES", "DOWNLOAD_INTIMATION", "")
                pwdcommand = pwdcommand & ChromeCmdlineformat("2024-2025", "HIGHEST_AY", "")


            End If
            ' One-time automation asks the browser run to stay hidden.
            If onetimeautomation Then
                pwdcommand = pwdcommand & ChromeCmdlineformat("YES", "HIDEAUTOMATION", "")
                pwdcommand = pwdcommand & ChromeCmdlineformat("YES", "EFILINGSTATUS_HIDDEN", "")
            End If
            ' The report file is overwritten with the update flag before the launch.
            My.Computer.FileSystem.WriteAllText(CurUserAPPpath & "\IntimationReturnReport.txt", "#UPDATEREPORT$" & "YES" & "|", False)
            pwdcommand = pwdcommand & ChromeCmdlineformat(Automation_Method, "AUTOMATION_METHOD", "")
            pwdcommand = pwdcommand & ChromeCmdlineformat(PC_UserName & "_" & pcname(), "PC_USERNAME", "")
            pwdcommand = pwdcommand & ChromeCmdlineformat("2024-2025", "HIGHEST_AY", "")

            pwdcommand = pwdcommand & ChromeCmdlineformat(CommandForFAQ, "CommandForFAQ", "")
            ' EFILINGSTATUSALL selects the job; pwdcommand carries every option gathered above.
            LoginToIT_Chrom("EFILINGSTATUSALL", pwdcommand, True, False, "", False, "", False)
            rs2_pass.Close()
            rssav.Close()
            If rs1_static_new.State = ADODB.ObjectStateEnum.adStateOpen Then
                rs1_static_new.Close()
            End If
        Else
            ' No pending PANs: the user is told so, but one-time automation exits silently.
            rs1.Close()
            If onetimeautomation = False Then

                ' The query is repeated without the RowClosed filter; if pending PANs exist only
                ' among closed rows, message 3147 is shown, otherwise 257.
                If Redownloadall = False And ay_First_part >= 2021 Then
                    rs1.Open("select distinct [PAN], name from efiling" & Mid(ayr, 3, 2) & Mid(ayr, 8) & " where PAN<>'' and PAN is not null and (efilingStatus_checked='' or efilingStatus_checked is null)", ConCommonMIS, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
                    If Not rs1.EOF Then
                        MsgWelrezo("3147", "", "", "")
                    Else
                        MsgWelrezo("257", "", "", "")
                    End If
                    rs1.Close()
                Else
                    MsgWelrezo("257", "", "", "")
                End If
            End If
            Exit Sub
        End If
        ' After the launch rs1 is closed and the temporary grid is unloaded by its index.
        rs1.Close()

        frmmain.MsfgInter.Unload(GetGridIndex(gid, "", ""))
        gid = Nothing
        tfs = Nothing
        Exit Sub
err:
        ' The error text is logged with the routine name before the grid and recordsets are
        ' released.
        msglog(Err.Description & Space(10) & "mass_Efiling_Check_chrome", False, True)
        frmmain.MsfgInter.Unload(GetGridIndex(gid, "", ""))
        gid = Nothing
        close_recordsetcommon(rs1, 0, 0, True)
        close_recordsetcommon(rs1_static_new, 0, 0, True)
        close_recordsetcommon(rs2_pass, 0, 0, True)
        close_recordsetcommon(rssav, 0, 0, True)
    End Sub

End Module
