' Finds the PANs in the assessment year's MIS table that have no filing date in the matching
' Efiling table, and fills a temporary grid with each PAN, its stored password and its name. It
' then writes that grid to a text file and passes the file path and flags to LoginToIT_Chrom for a
' mass status run. Table names come from AssYear. With an AssYear such as 2021-2022,
' Mid(AssYear,4,1) & Mid(AssYear,9,1) gives MIS12, and Mid(AssYear,3,2) & Mid(AssYear,8) gives
' Efiling2122. The grid is loaded at the start, and every exit path, including the error handler,
' unloads it again.
Option Strict Off
Option Explicit On

Imports ADODB
Partial Module modFunction4
    Public Sub mass_nonefiling_check_chrome()
        On Error GoTo ErrorHandler
        Dim i, j As Integer
        Dim str, mainstr, efiling_path_check As String
        Dim varFSO As Scripting.FileSystemObject
        Dim rs1 As ADODB.Recordset
        Dim rs_pan As ADODB.Recordset
        Dim rs_static As ADODB.Recordset
        Dim rs_Efiling11 As ADODB.Recordset
        Dim possi_pass As String = ""
        Dim flagstatusentery As Boolean
        Dim array_mismasterefiling(25) As String
        Dim Checkcount As Boolean
        Dim lastupdateddate As String
        Dim Var_Statuscheck As Byte
        Dim Varinstance As Integer
        Var_Statuscheck = 0

        Dim rsautologin As ADODB.Recordset
        Dim flagautologincollect As Boolean
        ' A new member of the MsfgInter control array is loaded one past the current UBound, so it
        ' does not disturb grids already in use. It is renamed and emptied before use.
        Varinstance = frmmain.MsfgInter.UBound + 1
        frmmain.MsfgInter.Load((Varinstance))
        frmmain.MsfgInter(Varinstance).Name = getArrayGridname((frmmain.MsfgInter(Varinstance).Name), Varinstance)
        frmmain.MsfgInter(Varinstance).Rows = 0
        frmmain.MsfgInter(Varinstance).Cols = 0
        Dim MsgnonefilingUp As Object
        MsgnonefilingUp = frmmain.MsfgInter(Varinstance)
        varFSO = New Scripting.FileSystemObject
        rs1 = New ADODB.Recordset
        rs_pan = New ADODB.Recordset
        rs_static = New ADODB.Recordset
        rsautologin = New ADODB.Recordset
        rs_Efiling11 = New ADODB.Recordset
        lastupdateddate = ""
        Checkcount = False
        ' rs1 is only used to test whether the MIS table has any non-empty PAN at all. If it has
        ' none, the Else branch at the end shows message 2425.
        rs1.Open("SELECT distinct [PAN] from MIS" & Mid(AssYear, 4, 1) & Mid(AssYear, 9, 1) & " where PAN<>'' and PAN is not null ", ConCommonMIS, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockReadOnly)
        mainstr = ""
        If Not rs1.EOF Then
            rs_pan.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            ' Client-side cursors are used for the counting queries because ADO gives a real
            ' RecordCount only on them. A forward-only server cursor reports -1. i is the number
            ' of MIS rows whose PAN has no filing date.
            rs_pan.Open("SELECT distinct [PAN],name,[date_time] from MIS" & Mid(AssYear, 4, 1) & Mid(AssYear, 9, 1) & " where PAN not in (select PAN from Efiling" & Mid(AssYear, 3, 2) & Mid(AssYear, 8) & " where FilingDate <> '' or FilingDate is not null)", ConCommonMIS, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockReadOnly)
            i = rs_pan.RecordCount
            rs_pan.Close()
            If i > 0 Then
                rs_Efiling11.CursorLocation = ADODB.CursorLocationEnum.adUseClient
                ' j counts how many of those same unfiled rows already carry a
                ' MISefilingStatus_checked marker from an earlier run.
                rs_Efiling11.Open("SELECT distinct [PAN],name,[date_time] from MIS" & Mid(AssYear, 4, 1) & Mid(AssYear, 9, 1) & " where PAN not in (select PAN from Efiling" & Mid(AssYear, 3, 2) & Mid(AssYear, 8) & " where FilingDate <> '' or FilingDate is not null) and (MISefilingStatus_checked<>'' and MISefilingStatus_checked is not null)", ConCommonMIS, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockReadOnly)
                j = rs_Efiling11.RecordCount
                rs_Efiling11.Close()

                Dim mmddconNFaf As String
                ' When bit 1 of DatabaseType is set, the sort uses cast(... as smalldatetime);
                ' otherwise it uses cdate. Without the conversion, the text dates would sort as
                ' strings.
                If (DatabaseType And 1) = 1 Then
                    mmddconNFaf = "cast([LastStatus_Checked] as smalldatetime)"
                Else
                    mmddconNFaf = "cdate([LastStatus_Checked])"
                End If
                ' The order is newest first, so the first row read gives the most recent
                ' LastStatus_Checked among unfiled PANs.
                rs_Efiling11.Open("SELECT [LastStatus_Checked] from MIS" & Mid(AssYear, 4, 1) & Mid(AssYear, 9, 1) & " where PAN not in (select PAN from Efiling" & Mid(AssYear, 3, 2) & Mid(AssYear, 8) & " where FilingDate <> '' or FilingDate is not null) and [LastStatus_Checked] is not null and [LastStatus_Checked] <>'' order by " & mmddconNFaf & " desc", ConCommonMIS, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockReadOnly)

                If Not (rs_Efiling11.EOF) Then
                    lastupdateddate = rs_Efiling11.Fields("LastStatus_Checked").Value
                End If
                rs_Efiling11.Close()
                ' The user is prompted only when an earlier check left a date. On a first run,
                ' Checkcount stays False and no markers are cleared.
                If Trim(lastupdateddate) <> "" Then
                    ' When every unfiled row is already marked (j = i), Yes clears all markers so
                    ' the whole set is checked again, and No abandons the run.
                    If j = i Then
                        Dim result_yesno As Byte
                        result_yesno = MsgWelrezo("3009", "lastUpdatedDate", lastupdateddate, "")
                        If result_yesno = vbYes Then
                            Checkcount = True
                        ElseIf result_yesno = vbNo Then
                            rs1.Close()
                            frmmain.MsfgInter.Unload(GetGridIndex(MsgnonefilingUp, "", ""))
                            Exit Sub
                        End If

                    ElseIf j > 0 Then

                        Dim result_yesno As Byte

                        ' On a partial run the message receives the counts and the date. For
                        ' example, j=15 and i=40 give the values "15|40|date". No restarts from
                        ' scratch by clearing the markers, Cancel abandons the run, and any other
                        ' answer keeps the markers so that only the 25 unmarked rows are picked
                        ' below.
                        result_yesno = MsgWelrezo("3008", "CHECKEDCOUNT | TOTALCOUNT | lastUpdatedDate", j & "|" & i & "|" & lastupdateddate, "")
                        If result_yesno = vbNo Then
                            Checkcount = True
                        ElseIf result_yesno = vbCancel Then
                            rs1.Close()
                            frmmain.MsfgInter.Unload(GetGridIndex(MsgnonefilingUp, "", ""))
                            Exit Sub

                        End If

                    End If
                End If
                ' Each marked row has its MISefilingStatus_checked set to null and its Date_time
                ' stamped with the current time. This makes the row eligible for the query at the
                ' next step and gives it a non-empty Date_time, which the loop requires.
                If Checkcount Then
                    rs_Efiling11.Open("select * from  MIS" & Mid(AssYear, 4, 1) & Mid(AssYear, 9, 1) & " where MISefilingStatus_checked='1'", ConCommonMIS, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockOptimistic)
                    Do While Not rs_Efiling11.EOF
                        rs_Efiling11.Fields("MISefilingStatus_checked").Value = DBNull.Value
                        rs_Efiling11.Fields("Date_time").Value = Format(Now, "dd-MMM-yyyy HH:mm:ss")
                        rs_Efiling11.Update()


                        ' The change is recorded in the updation log only when bit 1 of
                        ' DatabaseType is clear.
                        If Not (DatabaseType And 1) = 1 Then
                            SaveMisUpdationINUpdationLog("MIS" & Mid(AssYear, 4, 1) & Mid(AssYear, 9, 1), rs_Efiling11.Fields("Assesseekey").Value, "UPDATE", "MISefilingStatus_checked", False, False)
                        End If

                        rs_Efiling11.MoveNext()

                    Loop
                    rs_Efiling11.Close()
                End If
                ' The working set holds unfiled rows with a non-empty PAN and no checked marker.
                ' This is the set that goes into the grid.
                rs_pan.Open("SELECT [PAN],name,[Date_time] from MIS" & Mid(AssYear, 4, 1) & Mid(AssYear, 9, 1) & " where PAN not in (select PAN from Efiling" & Mid(AssYear, 3, 2) & Mid(AssYear, 8) & " where FilingDate <> '' or FilingDate is not null) and PAN<>'' and PAN is not null and (MISefilingStatus_checked='' or MISefilingStatus_checked is null)", ConCommonMIS, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)

                rs_static.CursorLocation = ADODB.CursorLocationEnum.adUseClient
                ' static_MIS is read from ConStaticMIS with a client cursor, so MoveFirst and Find
                ' can be repeated for every PAN.
                rs_static.Open("select * from static_MIS", ConStaticMIS, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)

                MsgnonefilingUp.rows = 0


                ' The grid has 26 columns. Column 0 holds the PAN, column 1 the password and
                ' column 3 the name; FileReadWrite is told to use 25 of them.
                MsgnonefilingUp.cols = 26
                Do While Not rs_pan.EOF
                    ' Rows with a null or blank Date_time are skipped. For year 2021 only, a row
                    ' must also pass mass_nonefiling_year_cndtn_check on that value.
                    Dim PanExists As Boolean = Not IsDBNull(rs_pan.Fields("Date_time").Value) AndAlso Trim(rs_pan.Fields("Date_time").Value.ToString) <> ""

                    If PanExists AndAlso (ay_First_part <> 2021 OrElse mass_nonefiling_year_cndtn_check(rs_pan.Fields("Date_time").Value.ToString)) Then
                        MsgnonefilingUp.AddItem("")
                        MsgnonefilingUp.set_TextMatrix(MsgnonefilingUp.rows - 1, 0, rs_pan.Fields("PAN").Value)
                        If Not (IsDBNull(rs_pan.Fields("Name").Value)) Then
                            If rs_pan.Fields("Name").Value <> "" Then
                                MsgnonefilingUp.set_TextMatrix(MsgnonefilingUp.rows - 1, 3, rs_pan.Fields("Name").Value)
                            End If
                        End If

                        flagstatusentery = False

                        ' Find searches forward from the current record, so the cursor is rewound
                        ' first. After Find, EOF means no username matched the PAN with its spaces
                        ' removed.
                        If rs_static.EOF = False Or rs_static.BOF = False Then
                            rs_static.MoveFirst()
                            str = Replace(rs_pan.Fields("PAN").Value, " ", "")
                            rs_static.Find("[username] ='" & str & "'", , SearchDirectionEnum.adSearchForward)


                            If Not rs_static.EOF Then
                                Var_Statuscheck = 0
                                If Not IsDBNull(rs_static.Fields("password_enc").Value) Then

                                    If Trim(rs_static.Fields("password_enc").Value) <> "" Then
                                        Var_Statuscheck = 1

                                        MsgnonefilingUp.set_TextMatrix(MsgnonefilingUp.rows - 1, 1, rs_static.Fields("password_enc").Value)
                                        flagstatusentery = True


                                    End If
                                End If

                                ' When password_enc is null or blank, return_old_password is asked
                                ' for another value through possi_pass. That variable is reset
                                ' beforehand so a value left from the previous PAN cannot leak
                                ' into this row.
                                If Var_Statuscheck = 0 Then
                                    possi_pass = ""
                                    return_old_password(rs_static, possi_pass)

                                    If Trim(possi_pass) <> "" Then

                                        MsgnonefilingUp.set_TextMatrix(MsgnonefilingUp.rows - 1, 1, possi_pass)
                                        flagstatusentery = True


                                    End If
                                End If

                            End If
                        End If
                        ' When ConStaticMIS gave no password, the same lookup is repeated on
                        ' static_MIS in ConCommonMIS. That recordset is opened only once, on first
                        ' need. On Error Resume Next keeps failures in this fallback from reaching
                        ' ErrorHandler, and the normal handler is restored afterwards.
                        If flagstatusentery = False Then
                            On Error Resume Next
                            If flagautologincollect = False Then
                                rsautologin.CursorLocation = ADODB.CursorLocationEnum.adUseClient
                                rsautologin.Open("select * from static_MIS", ConCommonMIS, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                                flagautologincollect = True
                            End If
                            If rsautologin.EOF = False Or rsautologin.BOF = False Then
                                rsautologin.MoveFirst()
                                str = Replace(rs_pan.Fields("PAN").Value, " ", "")
                                rsautologin.Find("[username] ='" & str & "'", , SearchDirectionEnum.adSearchForward)


                                If Not rsautologin.EOF Then
                                    Var_Statuscheck = 0
                                    If Not IsDBNull(rsautologin.Fields("password_enc").Value) Then

                                        If Trim(rsautologin.Fields("password_enc").Value) <> "" Then
                                            Var_Statuscheck = 1

                                            MsgnonefilingUp.set_TextMatrix(MsgnonefilingUp.rows - 1, 1, rsautologin.Fields("password_enc").Value)


                                        End If
                                    End If

                                    If Var_Statuscheck = 0 Then
                                        possi_pass = ""
                                        return_old_password(rsautologin, possi_pass)

                                        If Trim(possi_pass) <> "" Then

                                            MsgnonefilingUp.set_TextMatrix(MsgnonefilingUp.rows - 1, 1, possi_pass)


                                        End If
                                    End If
                                End If

                            End If
                            On Error GoTo ErrorHandler

                        End If
                    End If
                    rs_pan.MoveNext()
                Loop

                ' The sort runs on column 1 across all rows, in descending string order. Empty
                ' strings sort lowest, so PANs that have a password come before those without one.
                If MsgnonefilingUp.rows > 0 Then


                    MsgnonefilingUp.col = 1
                    MsgnonefilingUp.row = 0
                    MsgnonefilingUp.rowsel = MsgnonefilingUp.rows - 1

                    MsgnonefilingUp.Sort = wingridCAERPV1.FlexSortConstants.flexSortStringDescending
                    ' Any file left from an earlier run is deleted first, so the output holds only
                    ' the current grid.
                    efiling_path_check = Miscdb_Folder_Path & "\MASSSSTATUSNONFILE" & ".txt"
                    If varFSO.FileExists(efiling_path_check) Then
                        DeleteFileNew((efiling_path_check), "mass_Efiling_Check_chrome", "")
                    End If

                    ' The grid is written to the text file, and mainstr is then built from
                    ' formatted command-line arguments: the year, the file path and two YES flags.
                    FileReadWrite((efiling_path_check), True, 25, "", "WA", array_mismasterefiling, "", MsgnonefilingUp, "", "", False, False, "mass_nonefiling_check_chrome", False, Nothing)
                    mainstr = mainstr & ChromeCmdlineformat(AssYear, "AY", "")

                    mainstr = mainstr & ChromeCmdlineformat(efiling_path_check, "efiling_status_all_grid_str", "")

                    mainstr = mainstr & ChromeCmdlineformat("YES", "MASS_NONEFILINGCHECK", "")
                    mainstr = mainstr & ChromeCmdlineformat("YES", "MASS_NOTFILED_STATUS", "")

                    ' The browser run happens only when ChromeVersionValid returns True. Otherwise
                    ' control falls through to the normal cleanup below.
                    If ChromeVersionValid(1, False, False, False, "", False, False, False) Then

                        ' When CheckFileLock returns True, the run is abandoned. All open
                        ' recordsets are closed and the grid is unloaded before returning.
                        If CheckFileLock(6, False, False, "Efiling Processing Status") Then
                            Call close_recordsetcommon(rs1, 0, 0, True)
                            Call close_recordsetcommon(rs_pan, 0, 0, True)
                            Call close_recordsetcommon(rs_static, 0, 0, True)
                            Call close_recordsetcommon(rsautologin, 0, 0, True)
                            frmmain.MsfgInter.Unload(GetGridIndex(MsgnonefilingUp, "", ""))

                            Exit Sub
                        End If
                        LoginToIT_Chrom("EFILINGSTATUSALL", mainstr, True, False, "", False, "", False)

                    End If
                Else
                    ' No PAN passed the filters. The message shown depends on whether
                    ' ay_First_part is below 2021.
                    If Not (ay_First_part < 2021) Then
                        MsgWelrezo("3014", "assyear", AssYear, "")
                    Else
                        MsgWelrezo("2426", "assyear", AssYear, "")
                    End If
                End If


            Else
                ' This branch is reached when i = 0, meaning every PAN in MIS has a filing entry.
                ' rs_pan is already closed at this point, so only rs1 needs closing.
                rs1.Close()

                If Not (ay_First_part < 2021) Then
                    MsgWelrezo("3014", "assyear", AssYear, "")
                Else
                    MsgWelrezo("2426", "assyear", AssYear, "")
                End If

                frmmain.MsfgInter.Unload(GetGridIndex(MsgnonefilingUp, "", ""))
                Exit Sub
            End If
            rs_static.Close()
            ' State 1 is adStateOpen. rsautologin is open only if the fallback lookup ran for at
            ' least one PAN.
            If rsautologin.State = 1 Then
                rsautologin.Close()
            End If
            rs_pan.Close()
            rs1.Close()




            ' The temporary grid is unloaded here on the normal path, once its contents have
            ' already been written to the file.
            frmmain.MsfgInter.Unload(GetGridIndex(MsgnonefilingUp, "", ""))
            MsgnonefilingUp = Nothing
            varFSO = Nothing
        Else
            ' The MIS table holds no PAN at all, so there is nothing to compare against the
            ' Efiling table.
            rs1.Close()
            MsgWelrezo("2425", "assyear", AssYear, "")

            frmmain.MsfgInter.Unload(GetGridIndex(MsgnonefilingUp, "", ""))
            Exit Sub
        End If

        rs_pan = Nothing
        rs_static = Nothing
        rsautologin = Nothing
        Exit Sub
' The error is logged with the procedure name. close_recordsetcommon is then called on every
' recordset, because the failure may have happened while any of them was open or already closed.
ErrorHandler:
        msglog((Err.Description & Space(10) & "mass_nonefiling_check_chrome"), False, True)

        frmmain.MsfgInter.Unload(GetGridIndex(MsgnonefilingUp, "", ""))
        MsgnonefilingUp = Nothing
        Call close_recordsetcommon(rs1, 0, 0, True)
        Call close_recordsetcommon(rs_pan, 0, 0, True)
        Call close_recordsetcommon(rs_static, 0, 0, True)
        Call close_recordsetcommon(rsautologin, 0, 0, True)
        Call close_recordsetcommon(rs_Efiling11, 0, 0, True)

    End Sub

End Module
