Option Strict Off
Option Explicit On
Imports ADODB
Imports ADODB.DataTypeEnum
Partial Module modFunction4
    ''' <summary>
    ''' Returns 2 when the first record is not a client file or its year is wrong. Returns 1 when a
    ''' data marker is found, and 0 when the file ends without one. caniE is forced False while
    ''' reading and restored from iCEE on every exit.
    ''' </summary>
    Public Function Ret_FileValues(ByVal filePath As String, ByRef sPAN As String, ByRef ITR_Date As String, ByRef filetype As String) As Byte
        Dim MatchFound As Boolean
        Dim FNo As Integer, ei As Integer, iCEE As Boolean
        'Checks if file is of no use according to master border year
        'returns 0 if the file is for current year
        'returns 1 if the file is supposed to be converted with another tool to make eligible for current ay
        'returns 2 if the file is of any other ay
        On Error GoTo ErrHandler
        Dim RecNo As Integer, k As String, I As Byte, sTomain As String
        Dim recClient As client_info
        sTomain = ""
        iCEE = caniE
        FNo = FreeFile
        FileOpen(FNo, filePath, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared, Len(recClient))
        ' ei holds the open handle for the error handler. It is zeroed after every close, so the
        ' handler never closes twice.
        ei = FNo

        RecNo = 1
        caniE = False
        While Not EOF(FNo)
            'Get the next header record
            FileGet((FNo), recClient)
            If RecNo = 1 Then
                If Not InStr(1, UCase(Trim(Encrypt(recClient.windowname))), "CLIENT") > 0 And Not InStr(1, UCase(Trim(Encrypt(recClient.windowname))), "WELREZO") > 0 Then
                    FileClose(FNo)
                    ei = 0
                    I = 2
                    caniE = iCEE
                    Ret_FileValues = I
                    Exit Function
                End If
                ' With ay_First_part 2024, formulaflow must start with 2023.
                If Not (Val(Mid(Encrypt(recClient.formulaflow), 1, 4)) = ay_First_part - 1) Then
                    FileClose(FNo)
                    ei = 0
                    I = 2
                    caniE = iCEE
                    Ret_FileValues = I
                    Exit Function
                End If
                If GST_Software = False Then
                    sPAN = Encrypt(recClient.in_put)
                    ITR_Date = Encrypt(recClient.rowhide)
                    filetype = Encrypt(recClient.subwindowvalue1)
                    ' Keeps the text after the last comma. Without a comma, InStrRev gives 0 and
                    ' the whole value stays.
                    If Trim(filetype) <> "" Then filetype = Mid(filetype, InStrRev(filetype, ",") + 1)
                    If Trim(ITR_Date) <> "" Then
                        MatchFound = True
                    End If
                Else
                    ' In GST mode, any file whose header passes returns 1 without reading further
                    ' records.
                    sPAN = Encrypt(recClient.Value)
                    MatchFound = True
                    Exit While
                End If
            Else
                If UCase(Trim(Encrypt(recClient.windowname))) = "MAIN" Then
                    If Trim(Encrypt(recClient.in_dex)) = "0.01.00.00.00.00" Then
                        If UCase(Trim(Encrypt(recClient.reportrowhide))) = "TRUE" Then
                            MatchFound = True
                        End If
                    ElseIf Trim(Encrypt(recClient.in_dex)) = "0.02.00.00.00.00" Then
                        If InStr(1, Trim(Encrypt(recClient.subinmain)), "#") = 0 Then
                            MatchFound = True
                        End If
                    ElseIf Trim(Encrypt(recClient.in_dex)) = "0.06.00.00.00.00" Then
                        If Trim(Encrypt(recClient.formula)) <> "" Then MatchFound = True
                        ' sTomain from the 0.06 record decides at the 0.09 record whether scanning
                        ' goes on. If it is empty, the loop stops there.
                        sTomain = Encrypt(recClient.subtomain)
                    ElseIf Trim(Encrypt(recClient.in_dex)) = "0.07.00.00.00.00" Then
                        If Trim(Encrypt(recClient.subwindowvalue1)) <> "" Then
                            MatchFound = True
                        ElseIf Trim(Encrypt(recClient.category)) <> "" Then
                            MatchFound = True
                        Else
                            k = Encrypt(recClient.Value)
                            ' Ret_PY_Upld_Det returns its input unchanged when the
                            ' "%S%ITR_TYPE%M%" marker is missing. So any non-empty Value counts as
                            ' data. Only an empty Value, or an empty tail after "%E%", fails here.
                            If Ret_PY_Upld_Det(k) <> "" Then
                                MatchFound = True
                            End If
                        End If
                    ElseIf Trim(Encrypt(recClient.in_dex)) = "0.09.00.00.00.00" Then
                        If Trim(Encrypt(recClient.output)) <> "" Then
                            MatchFound = True
                        ElseIf Trim(Encrypt(recClient.Value)) <> "" Then
                            MatchFound = True
                        End If
                        If sTomain = "" Then Exit While
                    End If
                ElseIf UCase(Trim(Encrypt(recClient.windowname))) = "TRLBAL" Then
                    If check_condition_cdbl(8, Trim(Encrypt(recClient.in_put)), "EQUAL") Then
                        ' AndAlso binds tighter than OrElse, so a non-zero in_dex or a non-zero
                        ' display each counts. The loop stops at the first TRLBAL row with in_put
                        ' 8, matched or not.
                        If (Trim(Encrypt(recClient.in_dex)) <> "" AndAlso check_condition_cdbl(0, Trim(Encrypt(recClient.in_dex)), "NOTEQUAL")) OrElse _
                            Trim(Encrypt(recClient.display)) <> "" AndAlso check_condition_cdbl(0, Trim(Encrypt(recClient.display)), "NOTEQUAL") Then
                            MatchFound = True
                        End If
                        Exit While
                    End If
                End If
            End If

            If MatchFound Then Exit While
            RecNo = RecNo + 1
        End While
        FileClose(FNo)
        ei = 0

        If MatchFound Then I = 1
        caniE = iCEE
        Ret_FileValues = I
        Exit Function
ErrHandler:
        caniE = iCEE
        msglog(Err.Description & Space(10) & "Ret_FileValues")
        If ei Then FileClose(ei)
        Ret_FileValues = I
    End Function
    ''' <summary>
    ''' Example: "A%S%ITR_TYPE%M%X%E% ITR4" gives "ITR4". The marker search ignores case.
    ''' </summary>
    Public Function Ret_PY_Upld_Det(ByRef sTemp As String) As String
        Dim n2 As Integer, n1 As Integer
        Dim KeyCode As String

        'returns the substring in SavingAppforfile represents unique values defined in
        'function cmddownload_click(), function check_ValidRoot_log(), function wingrid_change_key_value()
        'Error handling is at module level 1. So no error return status
        'n1 security, n2 for start
        On Error GoTo ErrHandler

        KeyCode = sTemp
        n1 = InStr(1, sTemp, "%S%ITR_TYPE%M%", CompareMethod.Text)
        If n1 > 0 Then
            n2 = InStr(n1, sTemp, "%E%", CompareMethod.Text)
            If n2 > 0 Then
                n2 = n2 + 3
                Return Trim$(Mid(sTemp, n2))
            End If
        End If
        Return KeyCode
ErrHandler:
        msglog(Err.Description & Space(10) & "CalcSortID")
        Return KeyCode


    End Function
    Public Function IsConvertorImport() As Boolean
        On Error GoTo ErrHandler

        ' Any other importall value falls through with the default False.
        If CBool(importall = 1 Or importall = 6 Or importall = 7 Or importall = 15) Then Return True
        Exit Function

ErrHandler:
        msglog(Err.Description & Space(10) & "IsConvertorImport")

    End Function
    ''' <summary>
    ''' Returns "True" as text on success. Returns "" when the user cancels saving, a feature or
    ''' year check fails, or an error occurs.
    ''' </summary>
    Public Function SET_Assesyear(ByVal user_F6 As Boolean, ByVal AYstr As String, ByVal Statusstr As String, ByVal current_select_status As String) As String
        Dim g2 As String
        'returns true - if assesment year changed to other successfully
        'else - failure code
        'ASSUMPTION - ay validation is already done before entering into this function
        '           - and this function simply sets the ay and redirects to required status
        'from where this function is called check the Function Called By column to know whethe the function is called from same form or other form

        SET_Assesyear = ""
        On Error GoTo ErrHandler

        Dim collurdet As Boolean

        If user_F6 Then
            If save_validate(frmmain.CommonDialog1Save, frmmain.msfg1, "Do you want to save the changes you made just now? ") = "cancel" Then
                Exit Function
            End If
            'returns true if able to change ay
            'The function does necessary validations, warning messages and closes file if opened
            If Not ThisFeatureApplicable("NEW", False, AYstr) Then Exit Function
            If can_change_asstyear(Trim(AYstr), 1) Then
                frmmain.txtname(2).Text = Trim(AYstr)
            Else
                Exit Function
            End If

            ' -120 marks no open file. The sentinel is restored before curfile is cleared.
            If Not openfnumber = -120 Then
                FileClose(openfnumber)
                openfnumber = -120
            End If
            FileClosed_Event(curfile)
            curfile = ""
            ReadOnlyFile = ""

        End If
        ' When user_F6 is False, no save prompt or file close happens here, so the caller must
        ' already have done them.
        frmmain.txtname(2).Text = Trim(AYstr) 'setting the ay text box on the form
        'initializing w.r.t AY
        set_dof()   'sets dof to 1/1/20AY
        set_assyear_var(AYstr)  'sets to ay upto which gRate entry is to be shown and ay_first/second part variables for application.
        'Considering : setting variable these options are called(from frmmain.load at beginig, every TB call, new()) and at each of the calls either database or file can be opend 
        'So no point in storing the last selected status value in the database. 

        'IF THERE IS ANY THING PENDING TO BE SAVED IN CURRENT FILE IT WILL SAVED BY NOW (ALL THE BELOW FUNCTIONS SAVE 
        If fullmode = True Then frmmain.modechange()

        'setting the db status value to current AY.
        asstyeardbchange() 'asstyear will contain new ay here

        forstatuschange(current_select_status, False, False, Statusstr)


        'only when file is not saved at all even at first tb item, then there will be update form date property variable and that will be used here

        setflags_forfile_edit(True) 'resets saving flags
        Return CStr(True)
ErrHandler:
        msglog(Err.Description & Space(10) & "SET_Assesyear", False, True)

    End Function
    ''' <summary>
    ''' Returns 1 when the update is due, and 2 when no dated log entry exists or an error occurs.
    ''' Returns 0 when the oldest entry is too recent or the connection could not be opened.
    ''' </summary>
    Public Function CommonMIS_CanBe_Updated(ByRef ConDatapathMIs As ADODB.Connection, Optional ByRef rows_exists_updationlog As Boolean = False, Optional ByVal IsStatic As Object = False) As Byte
        'This function will decide whether to call common mis function or not
        '1 - can be called just now
        '2 - can't call now (but flag can be set so that it can be called at appropriate time
        '--------- Called when ever file is opened or created
        'System shows warning message if the common mis is not updated in more than 10 files.
        Dim strRestTime As String, sMISUpdate As String
        Dim rsMisUpdateLog As New Recordset, mdbname As String

        On Error GoTo ErrHandler
        rsMisUpdateLog.CursorLocation = CursorLocationEnum.adUseClient

        If IsStatic = True Then
            mdbname = "StaticMIS.mdb"
        Else
            mdbname = MISMDBname
        End If

        If ConDatapathMIs.State = ObjectStateEnum.adStateClosed Then
            OpenMdbConnection(ConDatapathMIs, CurUserAPPpath & "\" & mdbname)
        End If
        If ConDatapathMIs.State = 1 Then
            rsMisUpdateLog.Open("Select * from MISUpdationLog", ConDatapathMIs, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
            ' At 10 or more log rows the update is due at once. Fewer rows fall through to the age
            ' check.
            If Not rsMisUpdateLog.RecordCount < 10 Then
                CommonMIS_CanBe_Updated = 1
            Else
                rsMisUpdateLog.Close()
                strRestTime = Strings.Format(Now(), "dd-MMM-yyyy hh:mm:ss")
                ' An aggregate without GROUP BY returns one row even on an empty table. So this
                ' usually sets rows_exists_updationlog, and a Null minimum falls to 2 below.
                rsMisUpdateLog.Open("Select min(cdate([Date_Time])) as [DateTime] from [MISUpdationLog] where [Date_Time] is not null", ConDatapathMIs, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                If Not rsMisUpdateLog.EOF Then
                    rows_exists_updationlog = True
                    If Not IsDBNull(rsMisUpdateLog.Fields("DateTime").Value) AndAlso _
                        rsMisUpdateLog.Fields("DateTime").Value.ToString <> "" Then
                        ' DateDiff counts calendar boundaries, not elapsed time. An oldest entry
                        ' at 06:10 with now at 10:05 gives 4 hours, so 1 is returned after 3h55.
                        ' Any date change also returns 1, even 23:50 to 00:05. On the same day
                        ' below 4 the result stays 0.
                        sMISUpdate = CStr(rsMisUpdateLog.Fields("DateTime").Value)

                        'if the day has changed or 4 hours have passed since the oldest logged update, then only set the flag again otherwise no need to set the flag again.
                        If DateDiff(DateInterval.Day, CDate(sMISUpdate), CDate(strRestTime)) <> 0 Then
                            CommonMIS_CanBe_Updated = 1
                        ElseIf DateDiff(DateInterval.Hour, CDate(sMISUpdate), CDate(strRestTime)) >= 4 Then
                            CommonMIS_CanBe_Updated = 1
                        End If
                    Else
                        CommonMIS_CanBe_Updated = 2
                    End If
                Else
                    CommonMIS_CanBe_Updated = 2
                End If
            End If
            If rsMisUpdateLog.State = 1 Then rsMisUpdateLog.Close()
        End If
        rsMisUpdateLog = Nothing
        Exit Function
ErrHandler:
        CommonMIS_CanBe_Updated = 2
        msglog(Err.Description & ", IsStaticMIS:=" & IsStatic & Space(10) & "CommonMIS_CanBe_Updated")
        close_recordsetcommon(rsMisUpdateLog)
    End Function
    ''' <summary>
    ''' From ay_First_part 2016 on, column 20 holds listed columns between two "±DL±" markers.
    ''' Earlier years use column 23 with "LIST" or "-". fWrite 0 reads, 1 adds, 2 removes and 3
    ''' clears. Writes return "".
    ''' </summary>
    Public Function DefaultListCheck(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByVal trow As Integer, _
    ByVal tCol As Integer, Optional ByVal fWrite As Byte = 0) As String
        Dim itize As Integer
        Dim itext As String, DL_text As String

        DefaultListCheck = ""
        On Error GoTo ErrHandler

        If Not ay_First_part < 2016 Then
            itext = msfg1.get_TextMatrix(trow, 20)
            If fWrite > 0 Then
                ' Writes are accepted only for tCol -1 or the value column. That column is 3 when
                ' column 19 contains "F", otherwise 1.
                If (Not tCol = -1) And tCol <> IIf(InStr(1, msfg1.get_TextMatrix(trow, 19), "F") = 0, 1, 3) Then Exit Function
                If InStr(1, itext, "±DL±", CompareMethod.Text) = 0 Then
                    ' Without markers, removing or clearing leaves the cell unchanged.
                    If fWrite = 1 Then itext = itext + "±DL±" & tCol & "±DL±"
                Else
                    DL_text = Mid(itext, InStr(1, itext, "±DL±", CompareMethod.Text) + Len("±DL±"))
                    DL_text = Mid(DL_text, 1, InStr(1, DL_text, "±DL±", CompareMethod.Text) - 1)
                    Select Case fWrite
                        Case 1
                            ' Wrapping in commas keeps column 1 from matching inside 11.
                            If InStr(1, "," + DL_text + ",", "," + CStr(tCol) + ",") = 0 Then
                                DL_text = DL_text + "," + CStr(tCol)
                            End If
                        Case 2
                            ' Example: removing 3 from "1,3" gives ",1,3," then ",1," then "1".
                            DL_text = Replace("," + DL_text + ",", "," + CStr(tCol) + ",", ",")
                            If Left(DL_text, 1) = "," Then DL_text = Mid(DL_text, 2)
                            If Right(DL_text, 1) = "," Then DL_text = Left(DL_text, Len(DL_text) - 1)
                        Case 3
                            DL_text = ""
                    End Select
                    ' An empty list drops the markers entirely.
                    If DL_text <> "" Then DL_text = "±DL±" & DL_text & "±DL±"
                    itize = InStr(1, itext, "±DL±", CompareMethod.Text)
                    ' Only the first marker pair is replaced. Text before and after it is kept.
                    itext = Mid(itext, 1, itize - 1) & DL_text & _
                            Mid(itext, InStr(itize + Len("±DL±"), itext, "±DL±", CompareMethod.Text) + Len("±DL±"))
                End If
                msfg1.set_TextMatrix(trow, 20, itext)
            Else
                If InStr(1, itext, "±DL±", CompareMethod.Text) > 0 Then
                    itext = Mid(itext, InStr(1, itext, "±DL±", CompareMethod.Text) + Len("±DL±"))
                    itext = Mid(itext, 1, InStr(1, itext, "±DL±", CompareMethod.Text) - 1)
                    If InStr(1, "," + itext + ",", "," + CStr(tCol) + ",") > 0 Then
                        Return "LIST"
                    End If
                End If
            End If
        Else
            ' fWrite 3 has no effect before 2016.
            If fWrite > 0 Then
                If fWrite = 1 Then
                    msfg1.set_TextMatrix(trow, 23, "LIST")
                ElseIf fWrite = 2 Then
                    msfg1.set_TextMatrix(trow, 23, "-")
                End If
            Else
                Return msfg1.get_TextMatrix(trow, 23)
            End If
        End If

        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "DefaultListCheck")

    End Function
    ''' <summary>
    ''' Paths reported as NETWORK are returned as given, and others are converted to UNC form. On
    ''' error the result is Nothing.
    ''' </summary>
    Public Function GetNetworkPath(ByVal path As String) As String
        Dim sFolderType As String

        On Error GoTo ErrHandler

        sFolderType = isNetworkfold(path)
        If sFolderType = "NETWORK" Then
            Return path
        End If
        Return CommonObj.GetGivenPathUNCname_InDll(path)
ErrHandler:
        msglog(Err.Description & Space(10) & "GetNetworkPath")

    End Function

End Module
