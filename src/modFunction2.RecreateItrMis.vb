Partial Module modFunction2
    Public Sub Recreate_ITRMIS(ByVal recreateAssyr As String, ByVal Delete_existVal As Boolean)
        On Error GoTo LocalErr
        'This function usually inserts data into all those ITRMIS tables which has to be enterd manually when the user deletes those tables
        'In case if the user does not want to delete the data present in all those tables then his can also be done by passing the veriable value Delete_existVal=false.
        Dim getasskeyNam_panRes As Boolean
        Dim getasskeyNam_panRes_pdil As Boolean
        Dim Qstr, val_asskey As String
        Dim dbnam, MasterCon, i, flname As String
        Dim files_total, file_tot As Integer
        Dim existingtables As String = ""
        Dim ITRcon, PDILcon As ADODB.Connection
        Dim sourcefile, forminfo, itrmisRecreatePath As String
        Dim allfiles As String = ""
        Dim ITRDone, ITRVerificationDone, UpdateStartTime, SQL_MDF, SQL_LDF As String
        Dim recrea_msg As Boolean
        Dim retun_val As Boolean
        Dim update_recordset As ADODB.Recordset
        Dim rowtoupdate As Integer
        Dim getassnam_pan As Boolean

        Dim UpdateStartTinmeValue, SaveReqd As String
        Dim intFile, valpro As Integer
        Dim can_pri As Boolean
        ' The start time is taken before any file is read, and this is the value stored at the
        ' end.
        UpdateStartTime = Format(Now, "dd-MMM-yyyy HH:mm:ss")
        val_asskey = ""
        ''Make the missing grid used for the recreation of ITR MIS empty
        frmmisrestore.msfg_files.Cols = 3
        frmmisrestore.msfg_files.Rows = 1

        ' Mode 5 takes its settings from the command line. When AsmntYr is missing, the year
        ' defaults to "2024-2025".
        If ExeRunningInHiddenMode = 5 Then
            recreateAssyr = ModProcessFormula.getArgColVal("AsmntYr", Command)
            If Trim(recreateAssyr) = "" Then
                recreateAssyr = "2024-2025"
            End If

            If UCase(Trim(ModProcessFormula.getArgColVal("MsgReq", Command))) = "YES" Then
                recrea_msg = True
            End If

            ' Passing AVOIDCHK=TRUE skips the ITRMISRecreateRequired check and always rebuilds.
            If UCase(ModProcessFormula.getArgColVal("AVOIDCHK", Command)) <> "TRUE" Then
                If Not ITRMISRecreateRequired(recreateAssyr, recrea_msg, "UPDATE", True) Then
                    Exit Sub
                End If
            End If

            Call modTB.GetCompInfoFromGrid(MDIItax.msfg_DateTimeInfo, "ITRMIS_UPDATE", allfiles, "", Nothing)
            Call get_itrmisUpdatefiles(frmmisrestore.msfg_files, allfiles, recreateAssyr)
        Else
            ''Total no.of files present in the data folder for the selected Assessment year
            frmmisrestore.total_files(data_folder_path & "\" & recreateAssyr, False)
        End If

        ''Fill the grid with the file which has not entered any value in the ITR MIS Tables
        frmmisrestore.msfg_files.Row = 0

        ' Only the header row is left, so no file matched the year.
        If frmmisrestore.msfg_files.Rows = 1 Then
            If ExeRunningInHiddenMode <> 5 Then
                MsgWelrezo("42", "AY", recreateAssyr, "") ''There is no bak file for the selected year to create ITR MIS data, '@@', ''
                frmmain.FraMassImport.Visible = False
            Else
                If recrea_msg Then
                    MsgWelrezo("1495", "AY", recreateAssyr, "") ''There is no bak file for the selected year to create ITR MIS data, '@@', ''
                End If
            End If

            ' The ITRMISRecreation.txt marker is removed on each normal exit. The error path below
            ' does not remove it.
            DeleteFileNew(data_folder_path & "\OtherData\ITRMISRecreation.txt", "Recreate_ITRMIS", "")
            Exit Sub
        Else
            If ExeRunningInHiddenMode <> 5 Then
                frmmain.LblMassImport.Text = "Please wait! ITR MIS Recreation process is about to start. "
                frmmain.FraMassImport.Top = 0
                frmmain.FraMassImport.Visible = True
                frmmain.FraMassImport.BringToFront()
                frmmain.PbarMassImport(0).Visible = True
                frmmain.PbarMassImport(0).Maximum = 100
                frmmain.PbarMassImport(0).Value = 0
                frmmain.PbarMassImport(1).Visible = False
                frmmain.CmdCancelMI.Visible = True
                frmmain.CmdCancelMI.Text = "Cancel"
                frmmain.Refresh()

                frmmain.PbarMassImport(0).Style = ProgressBarStyle.Continuous
                frmmain.lblResumeRecreateMIS.Visible = False
            End If

            ' The database name is built from the year text by position, e.g. "2024-2025" gives
            ' "24" and "25", so the name is "ITR_MIS2425". The year must follow the "yyyy-yyyy"
            ' layout.
            dbnam = "ITR_MIS" & Mid(recreateAssyr, 3, 2) & Mid(recreateAssyr, 8, 2)

            ITRcon = New ADODB.Connection
            ITRcon.ConnectionString = GetConStr("MASTER")
            ITRcon.Open()

            PDILcon = New ADODB.Connection
            'Check the existence of the ITR MIS database if it exists
            PDILcon.ConnectionString = GetConStr(dbnam)
            ' An existing database keeps its tables. getExistingtables lists them for the later
            ' deletes, and CreateTableITRMIS receives the list.
            If CheckDbExist(dbnam, ITRcon) Then
                PDILcon.Open()
                ''Get the existing tables if already exists
                existingtables = getExistingtables(PDILcon, Delete_existVal)

                loaddetails_forOtherRecreate(MDIItax.MSFGrecreateOthers, PDILcon, recreateAssyr)

                CreateTableITRMIS(MDIItax.MSFGrecreateOthers, PDILcon, existingtables)
            Else ''IF the devloped database does not exists then create a new db
                SQL_MDF = Trim(ModProcessFormula.GetCurSetting(frmmain.MsfgInter(0), "SQL_MDF", 0, False, "", False))
                SQL_LDF = Trim(ModProcessFormula.GetCurSetting(frmmain.MsfgInter(0), "SQL_LDF", 0, False, "", False))
                If createNewDb(dbnam, SQL_MDF, SQL_LDF, "SIMPLE") Then ''IF A NEW DATABSE IS CREATED
                    PDILcon.Open()

                    loaddetails_forOtherRecreate(MDIItax.MSFGrecreateOthers, PDILcon, recreateAssyr)
                    CreateTableITRMIS(MDIItax.MSFGrecreateOthers, PDILcon, "")
                    existingtables = getExistingtables(PDILcon, False)
                Else ''IF THE DATABSE IS NOT CREATED THEK SHOW AN ERROR MESSAGE
                    If ExeRunningInHiddenMode <> 5 Then
                        MsgWelrezo("1483", "", "", "")
                    Else
                        If recrea_msg Then
                            MsgWelrezo("1483", "", "", "")
                        End If
                    End If

                    DeleteFileNew(data_folder_path & "\OtherData\ITRMISRecreation.txt", "Recreate_ITRMIS", "")
                    ITRcon.Close()
                    ITRcon = Nothing
                    Exit Sub
                End If

            End If

            ' The master connection is only needed to check for or create the database, so it is
            ' closed before the file loop.
            ITRcon.Close()
            ITRcon = Nothing

            If ExeRunningInHiddenMode <> 5 Then
                modTB.IncrmtProgressBar(frmmain.PbarMassImport(0), 10, Nothing)
                frmmain.LblMassImport.Text = "ITR MIS Recreation process is going on for AY '" & recreateAssyr & "'."
            End If

            ''Delete_rows for showing hte reason for not getting recreated
            frmmisrestore.MSFG_dele_Rows.Rows = 0
            frmmisrestore.MSFG_dele_Rows.Cols = 2
            frmmisrestore.MSFG_dele_Rows.AddItem("")
            frmmisrestore.MSFG_dele_Rows.TextMatrix(0, 0) = "File Path"
            frmmisrestore.MSFG_dele_Rows.TextMatrix(0, 1) = "Reason"

            ''This flag is setting to allow the file to create the data in ITRMIS tables and avoid the deletion of of those entered dataif itrmis is deleted.
            importall = 8
            can_pro = False
            ' The loop only counts files. The grid row actually read is msfg_files.Row, which is
            ' moved forward at the end of each pass.
            For intFile = 1 To (frmmisrestore.msfg_files.Rows - 1)
                If ExeRunningInHiddenMode <> 5 Then
                    System.Windows.Forms.Application.DoEvents()
                    ' can_pro is checked right after DoEvents so a Cancel click is seen between
                    ' files. Rows saved for earlier files are kept.
                    If can_pro Then '' IF USER CLICKS THE CANCEL BUTTON ON THE PROGRESS BAR INSIDE THE FORM1 LOAD THEN CLOSE THE ITEM
                        can_pro = False
                        PDILcon.Close()
                        DeleteFileNew(data_folder_path & "\OtherData\ITRMISRecreation.txt", "Recreate_ITRMIS", "")
                        PDILcon = Nothing
                        ' importall is reset on every exit path, including cancel and error, so
                        ' that later file opens are not handled as part of recreation.
                        importall = 0
                        frmmain.FraMassImport.Visible = False

                        Exit Sub
                    End If

                    modTB.IncrmtProgressBar(frmmain.PbarMassImport(0), 10, Nothing)
                End If
                flname = frmmisrestore.msfg_files.TextMatrix(frmmisrestore.msfg_files.Row, 0)
                proc_stack = proc_stack & ">fl"
                frmmain.openselect(False, False, flname, 0, "", 0) ''Open the file
                If ExeRunningInHiddenMode <> 5 Then
                    modTB.IncrmtProgressBar(frmmain.PbarMassImport(0), 10, Nothing)
                End If
                ''Condition for not getting recreated data
                If rowtoupdate + 1 = frmmisrestore.MSFG_dele_Rows.Rows Then
                    ' Cell (0,3) of the opened file holds its assessment year. Files of another
                    ' year only get a reason row.
                    If Trim(frmmain.msfg1.TextMatrix(0, 3)) <> Trim(recreateAssyr) Then
                        frmmisrestore.MSFG_dele_Rows.AddItem("")
                        frmmisrestore.MSFG_dele_Rows.TextMatrix(frmmisrestore.MSFG_dele_Rows.Rows - 1, 1) = "File not of the Recreated Assessment Year"
                    ElseIf Trim(itr_alreadyentered) = "" Then
                        frmmisrestore.MSFG_dele_Rows.AddItem("")
                        frmmisrestore.MSFG_dele_Rows.TextMatrix(frmmisrestore.MSFG_dele_Rows.Rows - 1, 1) = "Data not entered in ITR data entry window of the file"
                    End If
                End If
                'Condition for not getting recreated data
                If rowtoupdate + 1 = frmmisrestore.MSFG_dele_Rows.Rows Then
                    val_asskey = ""
                    getasskeyNam_panRes = GetasskeyNamePan(val_asskey, existingtables, PDILcon)
                    ''Condition for not getting recreated data
                    If getasskeyNam_panRes Then
                        'called function to save the data and insert into the respective tables
                        saveDetails_OtherRecreate(val_asskey)
                    End If
                End If
                ' A reason row was added for this file, so count it and write the file path into
                ' column 0 of that row. This keeps the equality above true for the next file.
                If Not rowtoupdate + 1 = frmmisrestore.MSFG_dele_Rows.Rows Then
                    rowtoupdate = rowtoupdate + 1
                    frmmisrestore.MSFG_dele_Rows.TextMatrix(frmmisrestore.MSFG_dele_Rows.Rows - 1, 0) = frmmisrestore.msfg_files.TextMatrix(frmmisrestore.msfg_files.Row, 0)
                End If

                ' Each file is closed before the next one opens. Column 2 set to "1" marks the
                ' file as processed.
                setflags_forfile_edit(True)
                frmmain.imgclosefile_ClickEvent()
                frmmisrestore.msfg_files.TextMatrix(frmmisrestore.msfg_files.Row, 2) = "1"

                frmmisrestore.msfg_files.Row = frmmisrestore.msfg_files.Row + 1

                ' These increments also run in hidden mode, unlike the ones above.
                modTB.IncrmtProgressBar(frmmain.PbarMassImport(0), 10, Nothing)    ' The following function increments the progressbar by a given value (<=100)
                modTB.IncrmtProgressBar(frmmain.PbarMassImport(0), 10, Nothing)    ' The following function increments the progressbar by a given value (<=100)
            Next

            If ExeRunningInHiddenMode <> 5 Then
                exporttoxl_ITRMIS(frmmisrestore.MSFG_dele_Rows)
                MsgWelrezo("1484", "", "", "")
            Else
                If recrea_msg Then
                    CheckAndShell(curdir1 & "\SupportPrg\Welrezo_PopUpMsg\Welrezo_PopUpMsg.exe", "`ST``I`29`I`", False, AppWinStyle.NormalFocus, -1, "")
                End If
            End If

            PDILcon.Close()
            PDILcon = Nothing
            DeleteFileNew(data_folder_path & "\OtherData\ITRMISRecreation.txt", "Recreate_ITRMIS", "")
            If ExeRunningInHiddenMode <> 5 Then
                frmmain.FraMassImport.Visible = False
            End If
            importall = 0

            ' The stored update time is the start time, not the finish time.
            Call modTB.SaveCompInfoToGrid(MDIItax.msfg_DateTimeInfo, "ITRMIS_UPDATE", UpdateStartTime, "", Nothing, False, False, False)
        End If
        Exit Sub
' Both connections are closed here whichever step failed, and importall is cleared.
LocalErr:
        MsgLog(Err.Description & Space(10) & "Recreate_ITRMIS", False, True)
        importall = 0
        close_adodbconnection_common(PDILcon, True)
        close_adodbconnection_common(ITRcon, True)
    End Sub

    ''' <summary>
    ''' Returns True only when the opened file should be saved, after deleting any stored rows it
    ''' replaces. On rejection or error it returns False, and rejections add a reason row.
    ''' </summary>
    Private Function GetasskeyNamePan(ByRef GetasskeyNamePanval As String, ByVal existingtables As String, ByVal ITRcon As ADODB.Connection) As Boolean
        'This function used for to compare and match the asskeyname and pan combination of the MIS records and the Given file(source one)
        On Error GoTo LocalErr
        Dim misRs As ADODB.Recordset
        Dim curassky, curname, curpan, delfilename, dbPan As String
        Dim exec_query, delcondi, asskeyexist As String
        Dim mis_rs As ADODB.Recordset

        Dim MISpriorityChanged As String = ""
        filemodule.frow = 0
        Dim delexisstsatus As Boolean
        Dim new_priority As String
        'Get the Current asskeyname,pan of the opened file
        curname = get_result_from_formula(frmmain.msfg1, "[GETVALF(@0.01.00.00.00.00IN1)]")
        curpan = get_result_from_formula(frmmain.msfg1, "[GETVALF(@0.01.00.00.00.00IN9)]")
        curassky = Trim(frmmain.msfg1.TextMatrix(0, 34))
        ' A file without PAN cannot be matched for duplicates, so it is rejected with a reason.
        ' The return value stays False.
        If Trim(curpan) = "" Then
            GetasskeyNamePan = False
            frmmisrestore.MSFG_dele_Rows.AddItem("")
            frmmisrestore.MSFG_dele_Rows.TextMatrix(frmmisrestore.MSFG_dele_Rows.Rows - 1, 1) = "PAN is not entered for the file"
            Exit Function
        End If
        ' This builds the key passed to saveDetails_OtherRecreate, e.g.
        ' "[Assesseekey]#K1\[Name]#N\[PAN]#P\[ITR Num]#1" when itr_alreadyentered is "FORM1".
        ' "FORM" is removed without regard to case.
        GetasskeyNamePanval = "[Assesseekey]#" & Trim(frmmain.msfg1.TextMatrix(0, 34)) & "\[Name]#" & curname & "\[PAN]#" & curpan & "\[ITR Num]#" & Trim(Replace(itr_alreadyentered, "FORM", "", 1, -1, CompareMethod.Text))
        'Select query for firstly check the asskey of the current opened file is already exists or not
        exec_query = "select Assesseekey,PAN, [ITR MIS priority] from [General Info] where Assesseekey='" & Replace(curassky, "'", "''") & "'"
        misRs = New ADODB.Recordset
        mis_rs = New ADODB.Recordset
        misRs.Open(exec_query, ITRcon, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
        ' When the key is not found, duplicates are looked up by PAN alone.
        If misRs.EOF Then ''Iif the asskey does not exists
            misRs.Close()
            ''Check for the pan existence
            mis_rs.Open("Select * from [General Info] where PAN ='" & Replace(curpan, "'", "''") & "'", ITRcon, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
            If mis_rs.EOF Then ''if The pan does not exists then return true so that in the calling function the current file will be recreated
                GetasskeyNamePan = True
                mis_rs.Close()
            Else
                If Not IsDBNull(mis_rs.Fields("ITR MIS priority").Value) Then ''Get the mis priority value of the MISpan
                    MISpriorityChanged = Ret_MIS_Priority(mis_rs.Fields("ITR MIS priority").Value)
                End If
                'FInd the MIS priority of the Opened file
                new_priority = Ret_MIS_Priority(get_result_from_formula(frmmain.msfg1, "S#$X={[GETVALF(@0.03.00.00.00.00IN3)]},$Y={[GETVALF(@0.03.00.00.00.00IN4)]},$Z={[GETVALF(@0.07.00.00.00.00IN9)]}E#[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]<2013)?[IF($X=Revised)?[IF($Y=Rectified)?3:2]:[IF($Y=Rectified)?1:0]]:[IF($X=Updated Return)?Updated Return:[IF([FORM1GETVALF(@1.04.01.00.00.00IN2)]=139(8A) - Updated return)?Updated Return:[IF($X=Revised)?[IF($Z=Defective)?Revised_Defective:[IF($Y=Rectified)?Revised_Rectified:Revised]]:[IF($Z=Defective)?Defective:[IF($Y=Rectified)?Rectified:Original]]]]]]"))
                ' Priorities are compared as strings. If the stored priority is null,
                ' MISpriorityChanged stays "" and is never greater, so the new file replaces the
                ' stored row. On equal priority the new file also wins.
                If MISpriorityChanged > new_priority Then '' The new file is old than the file which is already existing based on the MIS priority hence we cannot recreat the new file
                    mis_rs.Close()
                    frmmisrestore.MSFG_dele_Rows.AddItem("")
                    frmmisrestore.MSFG_dele_Rows.TextMatrix(frmmisrestore.MSFG_dele_Rows.Rows - 1, 1) = "File with same PAN already exists"
                    Exit Function
                Else '' If the pan is exists then get the mis value of the existing file and compare it with the new file and delete the existing file from the MIS tables if it is old
                    ' The key is read before Close because the recordset's fields are no longer
                    ' available after it is closed.
                    delcondi = "Assesseekey='" & Replace(mis_rs.Fields("Assesseekey").Value.ToString(), "'", "''") & "'"
                    mis_rs.Close()
                    DeleteITRMISROWS(existingtables, delcondi, ITRcon)
                    GetasskeyNamePan = True
                End If
            End If
        Else ''IF the asskey already exists
            'FInd the MIS priority of the Opened file
            new_priority = Ret_MIS_Priority(get_result_from_formula(frmmain.msfg1, "S#$X={[GETVALF(@0.03.00.00.00.00IN3)]},$Y={[GETVALF(@0.03.00.00.00.00IN4)]},$Z={[GETVALF(@0.07.00.00.00.00IN9)]}E#[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]<2013)?[IF($X=Revised)?[IF($Y=Rectified)?3:2]:[IF($Y=Rectified)?1:0]]:[IF($X=Updated Return)?Updated Return:[IF([FORM1GETVALF(@1.04.01.00.00.00IN2)]=139(8A) - Updated return)?Updated Return:[IF($X=Revised)?[IF($Z=Defective)?Revised_Defective:[IF($Y=Rectified)?Revised_Rectified:Revised]]:[IF($Z=Defective)?Defective:[IF($Y=Rectified)?Rectified:Original]]]]]]"))
            ' PANs are matched trimmed and case-insensitively. A null stored PAN counts as a
            ' mismatch.
            If IsDBNull(misRs.Fields("PAN").Value) OrElse UCase(Trim(misRs.Fields("PAN").Value)) <> UCase(Trim(curpan)) Then '' if the asskey exists but the pan does not exists or either the pan does not match
                delexisstsatus = False
            Else '' if the asskey exists and pan also exists
                delexisstsatus = True
            End If
            If delexisstsatus Then
                If Not IsDBNull(misRs.Fields("ITR MIS priority").Value) Then ''Get the mis priority value of the MISasskey and compare to the new file and make the files delete if it is old and recreate the new file
                    MISpriorityChanged = Ret_MIS_Priority(misRs.Fields("ITR MIS priority").Value)
                End If
                misRs.Close()
                If MISpriorityChanged <= new_priority Then
                    ''if The MIS priority of the older file is less than the new file , then delete the old file and recreate the new file
                    delcondi = "Assesseekey='" & Replace(curassky, "'", "''") & "'"
                    DeleteITRMISROWS(existingtables, delcondi, ITRcon)
                    GetasskeyNamePan = True
                Else
                    frmmisrestore.MSFG_dele_Rows.AddItem("")
                    frmmisrestore.MSFG_dele_Rows.TextMatrix(frmmisrestore.MSFG_dele_Rows.Rows - 1, 1) = "File with same PAN already exists"
                    Exit Function
                End If
            Else '' if the asskey exists but the pan does not exists or either the pan does not match the given pan
                misRs.Close()
                'search for the PAN existance in other assey if exist then non recreate ELSE recreate create and delete the asskey from table
                mis_rs.Open("Select * from [General Info] where PAN ='" & Replace(curpan, "'", "''") & "' and Assesseekey<>'" & Replace(curassky, "'", "''") & "'", ITRcon, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
                If mis_rs.EOF Then
                    mis_rs.Close()
                    delcondi = "Assesseekey='" & Replace(curassky, "'", "''") & "'"
                    DeleteITRMISROWS(existingtables, delcondi, ITRcon)
                    GetasskeyNamePan = True
                Else
                    If Not IsDBNull(mis_rs.Fields("ITR MIS priority").Value) Then ''Get the mis priority value of the MISpan
                        MISpriorityChanged = Ret_MIS_Priority(mis_rs.Fields("ITR MIS priority").Value)
                    End If

                    If MISpriorityChanged <= new_priority Then
                        ' The file is accepted under its own key, so rows for both the other key
                        ' holding this PAN and the current key are removed before saving.
                        delcondi = "Assesseekey='" & Replace(mis_rs.Fields("Assesseekey").Value.ToString(), "'", "''") & "' OR Assesseekey='" & Replace(curassky, "'", "''") & "'"
                        mis_rs.Close()
                        DeleteITRMISROWS(existingtables, delcondi, ITRcon)
                        GetasskeyNamePan = True
                    Else
                        mis_rs.Close()
                        frmmisrestore.MSFG_dele_Rows.AddItem("")
                        frmmisrestore.MSFG_dele_Rows.TextMatrix(frmmisrestore.MSFG_dele_Rows.Rows - 1, 1) = "File with same PAN already exists"
                        Exit Function
                    End If

                End If
            End If
        End If

        close_recordsetcommon(misRs, 0, 0, True)
        close_recordsetcommon(mis_rs, 0, 0, True)

        Exit Function
LocalErr:
        MsgLog(Err.Description & Space(10) & "GetasskeyNamePan", False, True)
        close_recordsetcommon(misRs, 0, 0, True)
        close_recordsetcommon(mis_rs, 0, 0, True)
    End Function
    ''' <summary>
    ''' DeleteCon is placed as-is after WHERE, so callers must escape quotes in it, as done with
    ''' Replace above.
    ''' </summary>
    Private Sub DeleteITRMISROWS(ByVal itrmisTbles As String, ByVal DeleteCon As String, ByVal ITRcon As ADODB.Connection)
        ''itrmisTbles -> means already the existing ITR MIS tables to be fetched and stored in the arrray for deletion
        On Error GoTo LocalErr
        Dim i As Integer
        Dim DelQstr As String
        ' Splitting on "]," strips the closing bracket from every name except the last, e.g.
        ' "[A],[B]" gives "[A" and "[B]". The check below adds it back.
        Dim tableList() As String = Split(itrmisTbles, "],")
        Dim lastIndex As Integer
        ' An empty list still splits into one element, so the bound is forced to -1 and no delete
        ' is run.
        If itrmisTbles = "" Then
            lastIndex = -1
        Else
            lastIndex = UBound(tableList)
        End If
        Dim curtable As String
        For i = LBound(tableList) To lastIndex ''Pass through the whole array
            If InStr(1, tableList(i), "]") = 0 Then
                curtable = tableList(i) & "]"
            Else
                curtable = tableList(i)
            End If


            If curtable <> "" Then
                DelQstr = "delete from " & curtable & " where " & DeleteCon
                ' Each table gets its own delete with the same condition. An error on one table
                ' jumps to LocalErr, leaving the later tables untouched. The error is only logged,
                ' and the caller is not told.
                ITRcon.Execute(DelQstr)
            End If
        Next

        Exit Sub
LocalErr:
        MsgLog(Err.Description & Space(10) & "DeleteITRMISROWS", False, True)
    End Sub
End Module
