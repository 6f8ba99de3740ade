' Holds one-time schema upgrades for several Access databases, plus an e-return menu handler, a
' parser for a download status file, a check that decides whether a PAN may be edited,
' auto-registration wrappers and a toolbar dispatcher. The upgrade routines open ADODB connections
' to .mdb files under Miscdb_Folder_Path or curdir1\dbmain. They pass column creation to helper
' routines and close the connections they opened. Every routine traps errors with On Error GoTo
' and logs the message followed by its own name through msglog. Shared form-level state includes
' ConOldMIS, the MsfgInter control array, the msfg1 grid and the GST_Software flag.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports ADODB

Imports scripting
Partial Friend Class frmmain
	Inherits System.Windows.Forms.Form

    Private Sub Createfields_Old_MIS_OTP()
        On Error GoTo ErrHandler
        Dim objfso As New Scripting.FileSystemObject
        Dim z As Integer
        Dim inparr(25) As String
        If objfso.FileExists(Miscdb_Folder_Path & "\MassXMLdownloadStatus.txt") = True Then
            ' Loads a new temporary grid at UBound+1 so existing MsfgInter elements are untouched.
            ' It reads the old status file into it as 25 columns ("RA"), widens it to 26, writes
            ' it under the new file name ("WA") and then unloads it.
            z = MsfgInter.UBound + 1
            MsfgInter.Load((z))
            MsfgInter(z).Name = getArrayGridname(MsfgInter(z).Name, z)
            MsfgInter(z).Rows = 0
            MsfgInter(z).Cols = 0
            FileReadWrite((Miscdb_Folder_Path & "\MassXMLdownloadStatus.txt"), True, 25, "", "RA", inparr, "", MsfgInter(z), "", , , , "Createfields_Old_MIS_OTP")
            MsfgInter(z).Cols = 26
            DeleteFileNew((Miscdb_Folder_Path & "\MassXMLdownloadStatus.txt"), "Createfields_Old_MIS_OTP")
            FileReadWrite((Miscdb_Folder_Path & "\MassXMLdownldStatus.txt"), True, 25, "", "WA", inparr, "", MsfgInter(z), "", , , , "Createfields_Old_MIS_OTP1")
            MsfgInter.Unload((z))
        End If
        ' Opens a new ConOldMIS when it is Nothing or closed (State 0) and reuses it when already
        ' open, so createfieldsmis always receives an open connection to MIS.mdb.
        If ConOldMIS Is Nothing Then
            ConOldMIS = New ADODB.Connection
            OpenMdbConnection(ConOldMIS, Miscdb_Folder_Path & "\MIS.mdb")
            createfieldsmis((Miscdb_Folder_Path & "\MIS.mdb"), True, ConOldMIS)
        ElseIf ConOldMIS.State = 0 Then
            ConOldMIS = Nothing
            ConOldMIS = New ADODB.Connection
            OpenMdbConnection(ConOldMIS, Miscdb_Folder_Path & "\MIS.mdb")
            createfieldsmis((Miscdb_Folder_Path & "\MIS.mdb"), True, ConOldMIS)
        Else
            createfieldsmis((Miscdb_Folder_Path & "\MIS.mdb"), True, ConOldMIS)
        End If
        ' Closes ConOldMIS even when it was already open on entry, so anything holding that
        ' connection finds it closed afterwards.
        If ConOldMIS.State = 1 Then
            ConOldMIS.Close()
        End If
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "Createfields_Old_MIS_OTP", False)
    End Sub

    Private Sub EmployeeMdbRelatedOTP()
        On Error GoTo ErrHandler
        Dim localEmployeeMDB As New ADODB.Connection
        ' coladd runs before the Employee.mdb connection is attempted, so it still runs when the
        ' open fails and the routine returns early without logging.
        coladd()
        If OpenDBConnection_Common(localEmployeeMDB, Miscdb_Folder_Path & "\Employee.mdb", False, False, , True, , , , "EmployeeMdbRelatedOTP") = False Then
            Exit Sub
        End If
        ' Called twice on the same connection, first with False and then with True.
        coladdtoemployeeMDB(localEmployeeMDB, False)
        coladdtoemployeeMDB(localEmployeeMDB, True)
        If localEmployeeMDB.State = 1 Then localEmployeeMDB.Close()
        localEmployeeMDB = Nothing
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "EmployeeMdbRelatedOTP", False, True)
        close_adodbconnection_common(localEmployeeMDB)
    End Sub

    ''' <summary>
    ''' StrNewCols is a comma list of column names, each optionally suffixed "!table". The first
    ''' loop opens the oldest existing Others_ database in range and checks only its listitemsfrm1
    ''' for the columns. Only if one is missing does the second loop add the fields to that year and
    ''' every later one. A non-empty filePath limits the work to that one database.
    ''' </summary>
    Private Sub CheckAndCreateExtraFieldsToDBOthers(ByRef StrNewCols As String, Optional ByVal filePath As String = "")
        On Error GoTo ErrHandler
        Dim I As Integer, mxtable As String = "", mcol() As String
        Dim mblift_flg As Boolean, J As Integer, K As Integer
        Dim rs As ADODB.Recordset, agency_other_flg As Boolean
        Dim crptdbpath As String = "", objfso As scripting.FileSystemObject
        Dim OthersCn As New ADODB.Connection, dbmain_str As String = ""
        Dim OthersLocalAppdataCn As New ADODB.Connection
        rs = New ADODB.Recordset
        objfso = New scripting.FileSystemObject
        If dbmainInLocalAppdata = True Then dbmain_str = "2024-2025"

        Dim startyr As Integer
        ' The range runs from nine years to two years before the start year in "2024-2025": 2015
        ' to 2022. For J=2015 the path ends in Others_1516.mdb.
        startyr = Val(VB.Mid("2024-2025", 1, 4)) - 9

        For J = startyr To CInt(Val(VB.Mid("2024-2025", 1, 4)) - 2)
            crptdbpath = curdir1 & "\dbmain\Others_" & VB.Mid(J, 3, 2) & VB.Mid(J + 1, 3, 2) & ".mdb"

            If filePath = "" Or UCase(Trim(filePath)) = UCase(Trim(crptdbpath)) Then
                If objfso.FileExists(crptdbpath) = True Then
                    ' The appended comma makes the last element empty, so looping to UBound-1
                    ' covers every real entry: "A,B!t" gives "A", "B!t", "".
                    mcol = VB.Split(StrNewCols & ",", ",")
                    If OpenDBConnection_Common(OthersCn, crptdbpath, False, False, , True, , , , "CheckAndCreateExtraFieldsToDBOthers") = True Then
                        rs.CursorLocation = 3
                        rs.Open("listitemsfrm1", OthersCn, 3, 1, 2)
                        For I = 0 To UBound(mcol) - 1
                            If Not Trim(mcol(I)) = "" Then
                                mxtable = ""
                                ' For "B!t" the name becomes "B" and "t" is set aside, so only the
                                ' bare column name is compared with the recordset fields.
                                If InStr(1, mcol(I), "!") > 0 Then
                                    mxtable = Mid(mcol(I), InStr(1, mcol(I), "!") + 1)
                                    mcol(I) = Mid(mcol(I), 1, InStr(1, mcol(I), "!") - 1)
                                End If
                                mblift_flg = True
                                For K = rs.Fields.Count - 1 To 0 Step -1
                                    If Trim(rs.Fields(K).Name) = Trim(mcol(I)) Then
                                        mblift_flg = False
                                        Exit For
                                    End If
                                Next
                                ' The first missing column is enough to require field creation, so
                                ' the remaining columns are not checked.
                                If mblift_flg = True Then
                                    Exit For
                                End If
                            End If
                        Next
                        ' Leaves the year loop after the first database that opens, whether or not
                        ' a column was missing; later years are not inspected here.
                        Exit For
                    End If
                End If
                ' When filePath names this database, the loop stops after it even if the file did
                ' not exist or failed to open.
                If Not UCase(Trim(filePath)) = UCase(Trim(crptdbpath)) Then
                Else
                    Exit For
                End If
            End If
        Next
        ' mblift_flg is only True when a column was found missing, and J still holds that year, so
        ' the second loop starts there.
        If mblift_flg = True Then
            startyr = J
            For J = startyr To CInt(Val(VB.Mid("2024-2025", 1, 4)) - 2)
                agency_other_flg = False
                crptdbpath = curdir1 & "\dbmain\Others_" & VB.Mid(J, 3, 2) & VB.Mid(J + 1, 3, 2) & ".mdb"
                If filePath = "" Or UCase(Trim(filePath)) = UCase(Trim(crptdbpath)) Then
                    mcol = VB.Split(StrNewCols & ",", ",")
                    If objfso.FileExists(crptdbpath) = True Then
                        ' Closes the previous year's connection before reusing the same object for
                        ' the next file.
                        If OthersLocalAppdataCn.State = 1 Then OthersLocalAppdataCn.Close()
                        If OpenDBConnection_Common(OthersLocalAppdataCn, crptdbpath, False, False, , True, , , , "CheckAndCreateExtraFieldsToDBOthers") = True Then
                            CreateFieldToGivenTable("listitemsfrm1", StrNewCols, OthersLocalAppdataCn, False, 0, agency_other_flg)
                            ' The two-digit start year picks the extra tables: 7 or more adds
                            ' listitemsfrm3cd, exactly 6 adds listitemsfrm3A and 3B, and 7 to 11
                            ' adds listitemsfrm7. For J=2016 ("16") that is listitemsfrm1 and
                            ' listitemsfrm3cd.
                            If Val(VB.Mid(J, 3, 2)) >= 7 Then CreateFieldToGivenTable("listitemsfrm3cd", StrNewCols, OthersLocalAppdataCn, False, 0, agency_other_flg)
                            If Val(VB.Mid(J, 3, 2)) = 6 Then CreateFieldToGivenTable("listitemsfrm3A", StrNewCols, OthersLocalAppdataCn, False, 0, agency_other_flg)
                            If Val(VB.Mid(J, 3, 2)) = 6 Then CreateFieldToGivenTable("listitemsfrm3B", StrNewCols, OthersLocalAppdataCn, False, 0, agency_other_flg)
                            If Val(VB.Mid(J, 3, 2)) >= 7 And Val(VB.Mid(J, 3, 2)) <= 11 Then CreateFieldToGivenTable("listitemsfrm7", StrNewCols, OthersLocalAppdataCn, False, 0, agency_other_flg)
                            ' Copies the database to the local path only when
                            ' CreateFieldToGivenTable set agency_other_flg, which is reset for
                            ' each year. The year must be at least 2022, two below the dbmain_str
                            ' start year. A failed copy is logged and the loop continues.
                            If dbmainInLocalAppdata = True Then
                                If agency_other_flg = True Then
                                    If Val(CStr(J)) >= Val(VB.Mid(dbmain_str, 1, 4)) - 2 Then
                                        If CopyMDBToLocalPath(CStr(J), 2) = False Then
                                            msglog(crptdbpath & " could not be copied to " & LocalAppdataFolderPath & Space(10) & "CheckAndCreateExtraFieldsToDBOthers")
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                    If Not UCase(Trim(filePath)) = UCase(Trim(crptdbpath)) Then
                    Else
                        Exit For
                    End If
                End If
            Next

        End If
        If rs.State = 1 Then rs.Close()
        rs = Nothing
        If OthersCn.State = 1 Then OthersCn.Close()
        OthersCn = Nothing
        If OthersLocalAppdataCn.State = 1 Then OthersLocalAppdataCn.Close()
        OthersLocalAppdataCn = Nothing
        objfso = Nothing
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "CheckAndCreateExtraFieldsToDBOthers", False, True)
        close_recordsetcommon(rs)
        close_adodbconnection_common(OthersCn)
        close_adodbconnection_common(OthersLocalAppdataCn)
    End Sub
    Public Sub mnuformBA_ereturn(Optional GSTRtag As String = "", Optional offline As Byte = 0)
        On Error GoTo errhand
        ' Outside GST mode the ERETURN menu item is disabled while generation runs and is
        ' re-enabled at the end or in the error handler. A True BlockFeatures result in mode 0
        ' re-enables it and returns without generating.
        If GST_Software = 1 Then
        Else
            mnuformBA_Wtx(menu_index(mnuformBA_Wtx, "ERETURN")).Enabled = False
        End If
        If GST_Software = 0 Then
            If BlockFeatures("BBERETURN", "BB", True) = True Then
                mnuformBA_Wtx(menu_index(mnuformBA_Wtx, "ERETURN")).Enabled = True
                Exit Sub
            End If
        End If
        ' GST mode records the feature use under GSTRtag and passes the offline flag. Any other
        ' mode, including values other than 0 and 1, generates FORMBB.
        If GST_Software = 1 Then
            StoreUsedFeatureInFile(GSTRtag, False)
            OtherFormEReturnGeneration(GSTRtag, offline)
        Else
            OtherFormEReturnGeneration("FORMBB", False)
        End If

        If GST_Software = 1 Then Exit Sub
        mnuformBA_Wtx(menu_index(mnuformBA_Wtx, "ERETURN")).Enabled = True
        Exit Sub
errhand:
        msglog(Err.Description & Space(10) & "mnuformBA_ereturn")
        If GST_Software <> 1 Then mnuformBA_Wtx(menu_index(mnuformBA_Wtx, "ERETURN")).Enabled = True
    End Sub
    ''' <summary>
    ''' Reads the file as binary records of 26 strings. A first field containing [RUN] or
    ''' [DOWNLOADS] switches the section, and rows before any marker are ignored. Returns True only
    ''' if every non-blank DOWNLOADS row and the RUN rows contain FINISHED in the third field. On
    ''' error it returns False after closing the file.
    ''' </summary>
    Public Function readDownloadGrd(ByVal filename1 As String) As Boolean
        On Error GoTo ErrHandler
        Dim fso As Scripting.FileSystemObject, i As Integer
        Dim inparr(25) As String, iSKRunning As Byte
        Dim mblast_dwnld_flg As Boolean, mbfinished As Boolean
        Dim mbfinished_custring As Boolean, mbfirst_dnld_flg As Boolean
        Dim miFileCounter As Integer, mbretrun_flg As Boolean
        fso = New scripting.FileSystemObject
        If fso.FileExists(curdir1 & "\finished.txt") Then
            iSKRunning = 1
        End If
        i = FreeFile()
        FileOpen(i, filename1, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)
        ' Copies the file number so the handler can close it; FreeFile never returns 0, so 0 after
        ' FileClose means nothing is open.
        miFileCounter = i
        mblast_dwnld_flg = True
        mbfinished = True
        Do Until EOF(i)
            FileGet(i, inparr)
            If InStr(1, inparr(0), "[RUN]") > 0 Then
                mbfinished_custring = True
                mbretrun_flg = False
            ElseIf InStr(1, inparr(0), "[DOWNLOADS]") > 0 Then
                mbretrun_flg = True
                mbfinished_custring = False
            ElseIf mbretrun_flg = True Then
                If Trim(inparr(1)) <> "" Then
                    If Not InStr(1, inparr(2), "FINISHED") > 0 Then
                        mblast_dwnld_flg = False
                    End If
                End If
            ElseIf mbfinished_custring = True Then
                If Trim(inparr(1)) <> "" Then
                    ' When finished.txt exists, the first unfinished RUN row is tolerated and only
                    ' clears iSKRunning; a second unfinished row clears mbfinished. With rows A
                    ' and B both unfinished the result is False, and with only A unfinished it can
                    ' still be True.
                    If InStr(1, inparr(2), "FINISHED") <= 0 And iSKRunning = 1 Then
                        iSKRunning = 0
                    ElseIf Not InStr(1, inparr(2), "FINISHED") > 0 Then
                        mbfinished = False
                    End If
                End If
            End If
        Loop
        If mblast_dwnld_flg = True And mbfinished = True Then mbfirst_dnld_flg = True
        FileClose(i)
        miFileCounter = 0
        readDownloadGrd = mbfirst_dnld_flg
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "readDownloadGrd")
        If miFileCounter <> 0 Then FileClose(miFileCounter)
        Exit Function
    End Function
    Public Function Edit_PAN() As Boolean

        On Error GoTo errhand
        Dim v As String
        ' Starts as True, so a grid focus, Allow_PAN_Edit = 1, an empty grid or an error all leave
        ' editing allowed.
        Edit_PAN = True
        If Gridfocus = True Then
            Exit Function
        End If
        If Allow_PAN_Edit = 1 Then Exit Function
        If msfg1.Rows > 0 And msfg1.Cols > 0 Then
            ' Any non-blank value in these six cells of msfg1 blocks editing.
            If Not Trim(msfg1.get_TextMatrix(5, 26)) = "" Or Not Trim(msfg1.get_TextMatrix(5, 13)) = "" Or Not Trim(msfg1.get_TextMatrix(6, 6)) = "" Or Not Trim(msfg1.get_TextMatrix(6, 14)) = "" Or Not Trim(msfg1.get_TextMatrix(5, 25)) = "" Or Not Trim(msfg1.get_TextMatrix(6, 23)) = "" Then
                Edit_PAN = False
                Exit Function
            End If
            Dim strnm As String
            strnm = msfg1.get_TextMatrix(6, 2)
            If strnm <> "" Then
                ' Uses the name in cell (6,2) to build the start marker passed with the text of
                ' cell (6,20). A non-blank result also blocks editing.
                v = GetOrSetArgValue(msfg1.get_TextMatrix(6, 20), "%S%" & strnm & "%M%", "%E%")
                If Trim(v) <> "" Then
                    Edit_PAN = False
                    Exit Function
                End If
            End If
        End If
        Exit Function
errhand:
        msglog(Err.Description & Space(10) & "Edit_PAN" & Space(10))
    End Function
    Public Sub AutoRegUsingKeyFromQM(ByVal CommanLineStr As String)
        'QM MODE FUNCTIONALITY RELATED CODE
        'comma line arguments passed in quick manual from dotnet are only handled here 
        'not from launder or search exe becoz their cmndline str has same hasch as dotmanual
        On Error GoTo errhand
        ' Both prefixes are removed case-insensitively before the string is passed on.
        CommanLineStr = Replace(CommanLineStr, "LAUNCHER*#", "", , , CompareMethod.Text)
        CommanLineStr = Replace(CommanLineStr, "SELF*#", "", , , CompareMethod.Text)
        CommonObj.AutoRegUsingKeyFromQM_fromdotnet(CommanLineStr)
        Exit Sub
errhand:
        msglog(Err.Description & Space(10) & "AutoRegUsingKeyFromQM" & Space(10))
    End Sub
    Public Function AutoRegAccessCode(ByVal AccessCode As String, Optional ByVal TDSOPENTXTHWND As Int32 = 0) As Boolean
        On Error GoTo errhand
        ' If the delegated call raises an error, the handler logs it and the function falls
        ' through with its default result of False.
        Return CommonObj.AutoRegAccessCode_fromdotnet(AccessCode, TDSOPENTXTHWND)
errhand:
        msglog(Err.Description & Space(10) & "AutoRegAccessCode" & Space(10))
    End Function

    Public Sub Toolbar0_ButtonClick(ByVal Button As System.Windows.Forms.ToolStripButton)
        On Error GoTo ErrHandler
        ' Matches the button Tag trimmed and upper-cased; tags not listed are ignored.
        Select Case UCase(Trim(Button.Tag))
            Case "ERETUPLOAD"
                PicUpload_Click()
            Case "RETURNRECHECK"
                return_recheck()
            Case "ITRVERFPEND"
                ' An ay_First_part of 2021 or later shows message 3015 with AssYear substituted
                ' for assyear; earlier years show message 2523.
                If ay_First_part >= 2021 Then
                    MsgWelrezo("3015", "assyear", AssYear, "")
                Else
                    MsgWelrezo("2523")
                End If
        End Select
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "Toolbar0_ButtonClick" & Space(10))
    End Sub


End Class
