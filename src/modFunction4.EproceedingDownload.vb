' Builds a list of taxpayer PANs and hands it to LoginToIT_Chrom so that e-proceedings are
' downloaded for all of them in one run. mass_eproceeding_download reads PANs from five yearly MIS
' tables and merges in PANs from a CSV that an external data-manager process writes. It fills a
' hidden grid with each PAN, its password and its display name, writes that grid to a text file,
' and starts the launcher with that file on its command line. ParseCSVStr turns the CSV text into
' a two-dimensional array, and GetDmExepath finds the data-manager executables and reports whether
' they are compatible. CheckEproceedingGoingOn blocks a new run while an E-pro folder exists, and
' the abort and error paths close a lock-file handle and delete ConEfilngStausAllLock.txt.
Option Strict Off
Option Explicit On

Partial Module modFunction4

    ''' <summary>
    ''' Fills grid rows with the PAN in column 0, the password from GetpasswordfromStaticMis in
    ''' column 1 and the display name in column 3. The order of steps matters: the old CSV is
    ''' deleted before the data-manager step runs, and the process wait finishes before the CSV is
    ''' read.
    ''' </summary>
    Public Sub mass_eproceeding_download()
        On Error GoTo ErrHandlers
        Dim rs_PAN_g As New ADODB.Recordset
        Dim rs_mis2 As New ADODB.Recordset
        Dim rs_mis2_ref As New ADODB.Recordset
        Dim Dispstr As String
        Dim pan_l As String
        Dim gridstr(25) As String
        Dim g_gridstr As New winhidegrid
        Dim csvfile As String
        Dim fl_no As Integer
        Dim gridtoarray(,) As Object
        Dim fso_GS As Scripting.FileSystemObject
        Dim lngReturnValue As Integer
        Dim g_csvFilecontent As String = ""
        Dim input_file As Integer
        Dim centerpan As String
        Dim i_input As Integer
        Dim eproceeding_mis_sql As String = ""
        Dim cmdline As String = ""
        Dim lnghnd As Integer
        Dim fn_pass As String = ""
        Dim masstxtfile As String
        Dim file_exist As Boolean = False
        Dim indav_itr_only_go As Boolean = False
        Dim divPath As String = ""
        Dim compatibleDM As Boolean

        fso_GS = New Scripting.FileSystemObjectClass

        ' Deleting a leftover CSV means the later FileExists check only sees a file produced by
        ' this run.
        csvfile = CurUserAPPpath & "\eproceedingpanlist.csv"
        If fso_GS.FileExists(csvfile) = True Then
            DeleteFileNew(csvfile, "mass_eproceeding_download")
        End If
        ' GetDmExepath returns the data-manager executable path (first argument True) and sets
        ' compatibleDM through its ByRef argument. An empty path means the data manager is missing
        ' or was not installed, and the run aborts.
        divPath = GetDmExepath(True, , True, compatibleDM)
        If CheckEproceedingGoingOn() = True Or Trim(divPath) = "" Then
            ' On abort, the handle held in ifreeLockfile(6) is closed and the lock file is
            ' deleted, so a later run is not blocked.
            If ifreeLockfile(6) <> 0 Then FileClose(ifreeLockfile(6))
            DeleteFileNew(data_folder_path & "\OtherData\ConEfilngStausAllLock.txt", "mass_eproceeding_download")
            fso_GS = Nothing
            Exit Sub
        End If
        write_featurecount_inuserdata("EPROCEEDING")
        rs_PAN_g.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        ' This setting limits the list to PANs whose return type starts with ITR 3, 5, 6 or 7;
        ' otherwise every nonblank PAN is taken. Each branch unions five MIS tables named from the
        ' last digit of each year, going back one year per table: "2024-2025" gives MIS45, then
        ' 2023/2024 gives MIS34, then MIS23, MIS12 and MIS01.
        If UCase(Trim(GetCurSetting(frmmain.MsfgInter(0), "ITR_MASS_EPROCEEDING"))) = "ITR-3,5,6 & 7 ONLY" Then
            ' GROUP BY [PAN] with MAX(name) keeps one row per PAN, even when a PAN appears under
            ' different names across years.
            eproceeding_mis_sql = "SELECT DISTINCT [PAN], MAX(name) AS name FROM (" &
                                  "SELECT DISTINCT [PAN], name FROM MIS" & Mid("2024-2025", 4, 1) & Mid("2024-2025", 9, 1) &
                                  " WHERE PAN <> '' AND PAN IS NOT NULL AND (ITR_Return_Type LIKE 'ITR 3%' OR ITR_Return_Type LIKE 'ITR 5%' OR ITR_Return_Type LIKE 'ITR 6%' OR ITR_Return_Type LIKE 'ITR 7%')" &
                                  " UNION " &
                                  "SELECT DISTINCT [PAN], name FROM MIS" & Mid(Val(Mid("2024-2025", 1, 4) - 1), 4, 1) & Mid(Val(Mid("2024-2025", 6) - 1), 4, 1) &
                                  " WHERE PAN <> '' AND PAN IS NOT NULL AND (ITR_Return_Type LIKE 'ITR 3%' OR ITR_Return_Type LIKE 'ITR 5%' OR ITR_Return_Type LIKE 'ITR 6%' OR ITR_Return_Type LIKE 'ITR 7%')" &
                                  " UNION " &
                                  "SELECT DISTINCT [PAN], name FROM MIS" & Mid(Val(Mid("2024-2025", 1, 4) - 2), 4, 1) & Mid(Val(Mid("2024-2025", 6) - 2), 4, 1) &
                                  " WHERE PAN <> '' AND PAN IS NOT NULL AND (ITR_Return_Type LIKE 'ITR 3%' OR ITR_Return_Type LIKE 'ITR 5%' OR ITR_Return_Type LIKE 'ITR 6%' OR ITR_Return_Type LIKE 'ITR 7%')" &
                                  " UNION " &
                                  "SELECT DISTINCT [PAN], name FROM MIS" & Mid(Val(Mid("2024-2025", 1, 4) - 3), 4, 1) & Mid(Val(Mid("2024-2025", 6) - 3), 4, 1) &
                                  " WHERE PAN <> '' AND PAN IS NOT NULL AND (ITR_Return_Type LIKE 'ITR 3%' OR ITR_Return_Type LIKE 'ITR 5%' OR ITR_Return_Type LIKE 'ITR 6%' OR ITR_Return_Type LIKE 'ITR 7%')" &
                                  " UNION " &
                                  "SELECT DISTINCT [PAN], name FROM MIS" & Mid(Val(Mid("2024-2025", 1, 4) - 4), 4, 1) & Mid(Val(Mid("2024-2025", 6) - 4), 4, 1) &
                                  " WHERE PAN <> '' AND PAN IS NOT NULL AND (ITR_Return_Type LIKE 'ITR 3%' OR ITR_Return_Type LIKE 'ITR 5%' OR ITR_Return_Type LIKE 'ITR 6%' OR ITR_Return_Type LIKE 'ITR 7%')" &
                                  ") AS CombinedData" &
                                  " GROUP BY [PAN]"

        Else
            ' UNION ALL keeps duplicates inside the subquery, and the blank/NULL PAN filter runs
            ' once on the combined rows; GROUP BY still reduces the result to one row per PAN.
            eproceeding_mis_sql = "SELECT DISTINCT [PAN], MAX(name) AS name FROM (" &
                                  "SELECT [PAN], name FROM MIS" & Mid("2024-2025", 4, 1) & Mid("2024-2025", 9, 1) &
                                  " UNION ALL " &
                                  "SELECT [PAN], name FROM MIS" & Mid(Val(Mid("2024-2025", 1, 4) - 1), 4, 1) & Mid(Val(Mid("2024-2025", 6) - 1), 4, 1) &
                                  " UNION ALL " &
                                  "SELECT [PAN], name FROM MIS" & Mid(Val(Mid("2024-2025", 1, 4) - 2), 4, 1) & Mid(Val(Mid("2024-2025", 6) - 2), 4, 1) &
                                  " UNION ALL " &
                                  "SELECT [PAN], name FROM MIS" & Mid(Val(Mid("2024-2025", 1, 4) - 3), 4, 1) & Mid(Val(Mid("2024-2025", 6) - 3), 4, 1) &
                                  "  UNION ALL " &
                                  "SELECT [PAN], name FROM MIS" & Mid(Val(Mid("2024-2025", 1, 4) - 4), 4, 1) & Mid(Val(Mid("2024-2025", 6) - 4), 4, 1) &
                                  ") AS CombinedData WHERE [PAN] <> '' AND [PAN] IS NOT NULL" &
                                  " GROUP BY [PAN]"

        End If
        ' The client-side cursor set above allows the recordset to be rewound with MoveFirst and
        ' searched with Find for each CSV row.
        rs_PAN_g.Open(eproceeding_mis_sql, ConCommonMIS, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)

        If Not rs_PAN_g.EOF() Then
            ' The 26 columns match gridstr(25), the 26-element array passed to FileReadWrite.
            g_gridstr.Rows = 0
            g_gridstr.Cols = 26

            Do While Not rs_PAN_g.EOF()
                Dispstr = ""
                g_gridstr.AddItem("")
                g_gridstr.set_TextMatrix(g_gridstr.Rows - 1, 0, rs_PAN_g.Fields("PAN").Value)
                ' Dispstr is filled by the lookup and takes priority over the MIS name for column
                ' 3.
                fn_pass = GetpasswordfromStaticMis(rs_PAN_g.Fields("PAN").Value, rs_mis2, rs_mis2_ref, Dispstr)
                If Trim(Dispstr) <> "" Then
                    g_gridstr.set_TextMatrix(g_gridstr.Rows - 1, 3, Dispstr)
                Else
                    If Not IsDBNull(rs_PAN_g.Fields("Name").Value) AndAlso rs_PAN_g.Fields("Name").Value <> "" Then
                        g_gridstr.set_TextMatrix(g_gridstr.Rows - 1, 3, rs_PAN_g.Fields("Name").Value)
                    End If
                End If

                If Trim(fn_pass) <> "" Then g_gridstr.set_TextMatrix(g_gridstr.Rows - 1, 1, fn_pass)
                rs_PAN_g.MoveNext()
            Loop
            ' Rewinds the recordset so the CSV merge below can search all of it.
            rs_PAN_g.MoveFirst()
        Else
            ' An empty MIS result closes the recordset and switches to CSV-only mode, where the
            ' grid is built only from CSV PANs.
            rs_PAN_g.Close()
            indav_itr_only_go = True
        End If

        'Get Centerpan Data
        If compatibleDM Then
            ' The command line comes from a stored template whose ± placeholders are replaced with
            ' the CSV path, an executable under the network path of curdir1, the version string
            ' and the serial number from frmmain.Label1(13).
            centerpan = Replace(GetGlobalConstantValue("EproceedingGetPanlist"), "±CSVPATH±", csvfile)
            centerpan = Replace(centerpan, "±V±WINTAXEXEPATH±V±", GetNetworkPath(curdir1) & "\telvanix.exe")
            centerpan = Replace(centerpan, "±V±CAERPVERN±V±", CAERP_Version_to_Cmdline())
            centerpan = Replace(centerpan, "±V±CUSTSL_NO±V±", frmmain.Label1(13).Text)

            ' A nonzero return is used as a process id. Waiting on it with INFINITE blocks until
            ' the external process ends, so the CSV is complete before it is read.
            lngReturnValue = CheckAndShell(divPath, centerpan, False)
            If lngReturnValue <> 0 Then
                lnghnd = OpenProcess(SYNCHRONIZE, True, lngReturnValue)
                WaitForSingleObject(lnghnd, INFINITE)
                CloseHandle(lnghnd)
            End If
        Else
            ' With an incompatible data manager no CSV is requested, so the merge below runs only
            ' if the file exists.
            CheckForDMUpdate(divPath, 2)
        End If

        If fso_GS.FileExists(csvfile) = True Then
            input_file = FreeFile()
            FileOpen(input_file, csvfile, OpenMode.Input, OpenAccess.Default, OpenShare.[Shared])
            fl_no = input_file

            If Not EOF(input_file) Then
                ' The EOF check skips a zero-length file; otherwise the whole file is read in one
                ' call of FileLen characters.
                g_csvFilecontent = InputString(input_file, FileLen(csvfile))
            End If

            FileClose(input_file)

            fl_no = 0
            If Trim(g_csvFilecontent) <> "" Then
                gridtoarray = ParseCSVStr(g_csvFilecontent)
                If gridtoarray.Length > 0 Then
                    If Not indav_itr_only_go Then
                        ' Starting at LBound + 1 skips the first CSV row as a header.
                        For i_input = LBound(gridtoarray, 1) + 1 To UBound(gridtoarray, 1)
                            ' Find searches forward from the current record, so each lookup
                            ' rewinds first; starting mid-recordset could miss an earlier match.
                            rs_PAN_g.MoveFirst()
                            ' MIS PANs are compared in spaced form: "ABCDE1234F" becomes "ABCDE
                            ' 1234 F" (characters 1–5, 6–9 and 10).
                            pan_l = Mid(gridtoarray(i_input, 0), 1, 5) & " " & Mid(gridtoarray(i_input, 0), 6, 4) & " " & Mid(gridtoarray(i_input, 0), 10, 1)
                            If Trim(gridtoarray(i_input, 0)) <> "" Then
                                rs_PAN_g.Find("[PAN] ='" & Replace(pan_l, "'", "''") & "'", 0, ADODB.SearchDirectionEnum.adSearchForward)
                                ' EOF after Find means no MIS row has this PAN, so only new PANs
                                ' are appended, stored unspaced as read from the CSV.
                                If rs_PAN_g.EOF Then
                                    g_gridstr.AddItem("")
                                    Dispstr = ""
                                    g_gridstr.set_TextMatrix(g_gridstr.Rows - 1, 0, gridtoarray(i_input, 0))
                                    fn_pass = GetpasswordfromStaticMis(gridtoarray(i_input, 0), rs_mis2, rs_mis2_ref, Dispstr)
                                    If Trim(Dispstr) <> "" Then
                                        g_gridstr.set_TextMatrix(g_gridstr.Rows - 1, 3, Dispstr)
                                    End If

                                    If (Trim(fn_pass) <> "") Then
                                        g_gridstr.set_TextMatrix(g_gridstr.Rows - 1, 1, fn_pass)
                                    End If
                                End If
                            End If
                        Next i_input
                    Else
                        ' Resets the grid, because in CSV-only mode nothing was added from MIS.
                        g_gridstr.Rows = 0
                        g_gridstr.Cols = 26

                        For i_input = LBound(gridtoarray, 1) + 1 To UBound(gridtoarray, 1)
                            If Trim(gridtoarray(i_input, 0)) <> "" Then
                                ' Records that at least one nonblank CSV PAN was added; without
                                ' this flag the run ends with a message below.
                                file_exist = True
                                Dispstr = ""
                                g_gridstr.AddItem("")
                                g_gridstr.set_TextMatrix(g_gridstr.Rows - 1, 0, gridtoarray(i_input, 0))
                                fn_pass = GetpasswordfromStaticMis(gridtoarray(i_input, 0), rs_mis2, rs_mis2_ref, Dispstr)
                                If Trim(Dispstr) <> "" Then
                                    g_gridstr.set_TextMatrix(g_gridstr.Rows - 1, 3, Dispstr)
                                End If

                                If (Trim(fn_pass) <> "") Then
                                    g_gridstr.set_TextMatrix(g_gridstr.Rows - 1, 1, fn_pass)
                                End If
                            End If
                        Next i_input
                    End If
                End If
            End If
        End If

        ' The run continues when MIS returned PANs, or, in CSV-only mode, when the CSV supplied at
        ' least one.
        If indav_itr_only_go = False Or file_exist = True Then
            g_gridstr.Col = 1
            g_gridstr.Row = 0
            g_gridstr.RowSel = g_gridstr.Rows - 1
            ' Sorting column 1 descending over all rows puts rows with a password before rows with
            ' a blank password, since an empty string sorts last in descending order.
            g_gridstr.Sort = wingridCAERPV1.FlexSortConstants.flexSortStringDescending

            masstxtfile = Miscdb_Folder_Path & "\MASSEPROCEEDINGTXT.txt"
            If fso_GS.FileExists(masstxtfile) = True Then
                DeleteFileNew(masstxtfile, "mass_eproceeding_download")
            End If

            ' The grid is written to a fresh MASSEPROCEEDINGTXT.txt, whose path is then passed on
            ' the launcher's command line.
            FileReadWrite(masstxtfile, True, 25, "", "WA", gridstr, , g_gridstr, , , False, , "mass_Efiling_Check_chrome")
            ' The launcher is expected in the same folder as the data-manager executable, so its
            ' path is built from divPath's parent folder.
            divPath = fso_GS.GetParentFolderName(divPath) & "\Welrezo_Launcher.exe"
            cmdline = get_eprocedding_dmexe_cmdline(divPath)
            cmdline = cmdline & ChromeCmdlineformat(masstxtfile, "eproceeding_all_grid_str")
            LoginToIT_Chrom("EPROCEEDINGSMASS", cmdline)
        Else
            ' With no PANs from either source, message 3104 is shown and the lock is released
            ' before returning.
            Call MsgWelrezo("3104")
            g_gridstr = Nothing
            close_recordsetcommon(rs_PAN_g)
            close_recordsetcommon(rs_mis2_ref)
            close_recordsetcommon(rs_mis2)
            If ifreeLockfile(6) <> 0 Then FileClose(ifreeLockfile(6))
            DeleteFileNew(data_folder_path & "\OtherData\ConEfilngStausAllLock.txt", "mass_eproceeding_download")
            Exit Sub
        End If
        close_recordsetcommon(rs_PAN_g)
        close_recordsetcommon(rs_mis2_ref)
        close_recordsetcommon(rs_mis2)
        g_gridstr = Nothing
        fso_GS = Nothing
        Exit Sub
ErrHandlers:
        ' Errors are logged with the method name. The grid is unloaded from frmmain.MsfgInter by
        ' its index, the recordsets are closed and the lock is released, the same cleanup as the
        ' abort paths.
        msglog(Err.Description & Space(10) & "mass_eproceeding_download", False, True)
        frmmain.MsfgInter.Unload(GetGridIndex(g_gridstr))
        g_gridstr = Nothing
        close_recordsetcommon(rs_PAN_g)
        close_recordsetcommon(rs_mis2_ref)
        close_recordsetcommon(rs_mis2)
        If ifreeLockfile(6) <> 0 Then FileClose(ifreeLockfile(6))
        DeleteFileNew(data_folder_path & "\OtherData\ConEfilngStausAllLock.txt", "mass_eproceeding_download")
    End Sub

    ''' <summary>
    ''' Parses CSV text one character at a time into a zero-based Object(row, col) array with six
    ''' columns (0 to 5) per row. Quoted fields may contain commas and line breaks, and a doubled
    ''' quote inside quotes yields one quote character. Only CR followed by LF outside quotes ends a
    ''' row; a lone CR or LF stays in the field. For example, "PAN,Name" &amp; vbCrLf &amp;
    ''' "ABCDE1234F,X" gives (0,0)="PAN", (0,1)="Name", (1,0)="ABCDE1234F" and (1,1)="X". Errors are
    ''' re-raised with the function name appended.
    ''' </summary>
    Private Function ParseCSVStr(ByVal CSV As String) As Object
        On Error GoTo ErrHandler
        Dim I As Integer
        Dim strg_Char As String
        Dim X As Integer
        Dim inQuotes As Boolean
        Dim field As String = ""
        Dim iCol As Integer
        Dim iRow As Integer
        Dim new_str(,) As Object
        Dim intcount As Integer
        Dim field1(,) As Object
        ' The array starts with one row and grows by one row each time a row ends.
        ReDim field1(0, 5)

        For I = 1 To Len(CSV)
            strg_Char = Mid(CSV, I, 1)

            Select Case strg_Char
                Case """" ' " marks the start and end of a quoted field.

                    'This next little bit is to Take care of the rare time we
                    ' have 2 qoutes in a row. In EXCEL, a 2 qoutes in a row
                    ' causes "" ,showing a single qoute in a cell.
                    ' We only want to strip out quotes, if they start and end
                    ' the cell entry.
                    If inQuotes AndAlso I < Len(CSV) AndAlso Mid(CSV, (I + 1), 1) = """" Then
                        field = field & """"
                        I = I + 1
                    Else
                        ' A lone quote only toggles the quoted state and adds nothing to the
                        ' field.
                        inQuotes = Not inQuotes
                    End If

                Case "," '  ' is the comma
                    If inQuotes = False Then
                        'This is an actual end of field record
                        'Remember in CSV, strgs are separated by commas
                        field1(iRow, iCol) = field
                        iCol = iCol + 1
                        field = ""
                    Else
                        field = field & strg_Char
                    End If

                Case Chr(13) 'Alt 013 is carriage return (CR)
                    If inQuotes = False Then
                        If I < Len(CSV) Then
                            If Mid(CSV, (I + 1), 1) = Chr(10) Then
                                'Alt 010 is a line feed (LF)
                                'Don't add CRLF to the entry
                                I = I + 1
                                field1(iRow, iCol) = field
                                iRow = iRow + 1
                                iCol = 0

                                ' ReDim Preserve can only resize the last dimension, so rows are
                                ' added by copying all earlier rows into a new array one row
                                ' larger.
                                ReDim new_str(iRow, 5)

                                For X = 0 To iRow - 1
                                    For intcount = 0 To 5
                                        new_str(X, intcount) = field1(X, intcount)
                                    Next intcount

                                Next X
                                ReDim field1(iRow, 5)
                                field1 = new_str
                                field = ""
                            Else
                                field = field & strg_Char
                            End If
                        Else
                            'Not in quotes, and no more string
                            field = field & strg_Char
                        End If
                    Else
                        'If we are "in quotes", then the CRLF is part of the cell
                        field = field & strg_Char
                    End If

                Case Else
                    field = field & strg_Char

            End Select
        Next
        ' Stores the last field, which has no trailing delimiter. Text ending in CRLF therefore
        ' leaves an empty last row.
        field1(iRow, iCol) = field


        Return field1

ErrHandler:
        Err.Raise(Err.Number, , Err.Description & Space(10) & "ParseCSVStr")

    End Function

    ''' <summary>
    ''' Returns True and shows message 3124 when an E-pro folder exists under data_folder_path;
    ''' otherwise it returns False. Exceptions are logged, and the result stays False.
    ''' </summary>
    Function CheckEproceedingGoingOn() As Boolean
        Dim fso_GS As Scripting.FileSystemObject
        Dim gstrg_return As String
        Try
            CheckEproceedingGoingOn = False
            fso_GS = New Scripting.FileSystemObjectClass
            If fso_GS.FolderExists(data_folder_path & "\E-pro") Then
                Call MsgWelrezo("3124")
                CheckEproceedingGoingOn = True
                Exit Function
            End If

            fso_GS = Nothing
            Exit Function
        Catch ex As Exception
            gstrg_return = Err.Description & Space(10) & "CheckEproceedingGoingOn"
            Call msglog(gstrg_return, False, True)
        End Try
    End Function

    ''' <summary>
    ''' Returns the full path of the data-manager executable (getdmexe True) or the launcher, inside
    ''' the folder reported by CheckIf_DM_Installed. It returns an empty string when no folder is
    ''' available or an error occurs. compatibleDM starts True and becomes False only when
    ''' DM_Compatibility rejects the data-manager executable.
    ''' </summary>
    Function GetDmExepath(Optional getdmexe As Boolean = False, Optional ByVal fromswclose As Boolean = False, Optional ByVal frm_mnu As Boolean = False, Optional ByRef compatibleDM As Boolean = True) As String
        Dim exepath As String = ""
        compatibleDM = True
        Try
            Dim byt_return As Byte = 0
            Dim error_class, tmpexepath As String
            tmpexepath = ""
            error_class = ""
            byt_return = CheckIf_DM_Installed(error_class, , , tmpexepath)
            ' A status below 3 triggers an install attempt, unless fromswclose is set, which
            ' returns the empty path without installing.
            If byt_return < 3 Then
                If fromswclose = True Then Return exepath
                Call CheckAndInstall_DataManager("IT DATA CAERP", 1, byt_return, frm_mnu)
                ' If the status is still below 2 after the install call, the folder is discarded
                ' and the result stays empty.
                If byt_return < 2 Then
                    tmpexepath = ""
                End If
            End If

            If Not tmpexepath = "" Then
                ' Compatibility is always checked against the data-manager executable, even when
                ' the launcher path is returned.
                If Not DM_Compatibility(tmpexepath & "\Welrezo Data Manager.exe", True) Then compatibleDM = False
                If getdmexe = True Then
                    tmpexepath = tmpexepath & "\Welrezo Data Manager.exe"
                Else
                    tmpexepath = tmpexepath & "\Welrezo_Launcher.exe"
                End If
                exepath = tmpexepath
            End If

        Catch ex As Exception
            Dim error_class As String = Err.Description & Space(10) & "GetDmExepath"
            msglog(error_class, False, True)
        End Try
        Return exepath
    End Function
End Module
