' Formats identifier text into space-separated groups chosen by a one-letter type code, tags and
' renumbers schedule rows in report grids, collects existing files listed in a per-year MIS table
' into a file grid, and decides whether ITR MIS recreation or update may go ahead.
' FillSchTypeSchRowNum writes a schedule type and a target row into a grid's last two columns, and
' RenumberCompSchedules later reads those same columns back. So these grids must keep row numbers
' or the SCH_START marker in their third-last column. Every routine traps errors, logs the message
' with its own name through msglog and returns without rethrowing.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Runtime.InteropServices
Imports System.ServiceModel
Partial Module modFunction2

    ''' <summary>
    ''' Returns ValueStr regrouped by the first letter of the trimmed dtype; blank input and
    ''' unlisted letters come back unchanged. For E, F and T, every space is removed and the text is
    ''' uppercased first, so spacing already present never doubles up.
    ''' </summary>
    Public Function FormatForPANTAN(ByVal dtype As String, ByVal ValueStr As String, Optional ByVal strID As String = "") As String
        On Error GoTo L0
        Dim sTemp As String
        If Trim(ValueStr) = "" Then FormatForPANTAN = ValueStr : Exit Function
        If VB.Left(Trim(dtype), 1) = "E" Then
            sTemp = UCase(Replace(ValueStr, " ", "", 1))
            ' Groups of 5, 4 and the rest: abcde1234f becomes ABCDE 1234 F. Short input still gets
            ' both separators, so abc gives ABC followed by two spaces.
            ValueStr = VB.Left(sTemp, 5) & Space(1) & Mid(sTemp, 6, 4) & Space(1) & Mid(sTemp, 10)
        ElseIf VB.Left(Trim(dtype), 1) = "F" Then
            sTemp = UCase(Replace(ValueStr, " ", "", 1))
            ' Groups of 4, 5 and the rest: abcd12345e becomes ABCD 12345 E.
            ValueStr = VB.Left(sTemp, 4) & Space(1) & Mid(sTemp, 5, 5) & Space(1) & Mid(sTemp, 10)
        ElseIf VB.Left(Trim(dtype), 1) = "T" Then
            sTemp = UCase(Replace(ValueStr, " ", "", 1))
            ' Groups of 2, 10 and the rest, so a 14-character value splits 2/10/2.
            ValueStr = VB.Left(sTemp, 2) & Space(1) & Mid(sTemp, 3, 10) & Space(1) & Mid(sTemp, 13)
        ElseIf VB.Left(Trim(dtype), 1) = "P" Then
            ' P values change only when strID is this exact marker; colons then become spaces,
            ' with no uppercasing or regrouping.
            If strID = "±B±26AS±B±" Then ValueStr = Replace(ValueStr, ":", " ")
        End If
        FormatForPANTAN = ValueStr
        Exit Function
' The result is never assigned on this path, so the caller gets Nothing rather than ValueStr.
L0:
        msglog(Err.Description & Space(10) & "FormatForPANTAN", False, True)
        Exit Function
    End Function

    ''' <summary>
    ''' Finds the first row whose third-last column is non-empty and numerically equals
    ''' msfg1_rownum, and stores SchType and SchRowNum in the last two columns. If no row matches,
    ''' the grid is left unchanged.
    ''' </summary>
    Private Sub FillSchTypeSchRowNum(ByVal SchType As String, ByVal SchRowNum As Integer, ByVal msfg1_rownum As Integer, ByRef MSFG_report As AxwingridCAERPV1.Axwingrid)
        On Error GoTo L0
        Dim i As Integer
        With MSFG_report
            For i = 0 To .Rows - 1
                ' The empty check matters because Val of an empty cell is 0, which would otherwise
                ' match a msfg1_rownum of 0.
                If (Not .get_TextMatrix(i, .Cols - 3) = "") And Val(.get_TextMatrix(i, .Cols - 3)) = msfg1_rownum Then
                    .set_TextMatrix(i, .Cols - 2, SchType)
                    .set_TextMatrix(i, .Cols - 1, CStr(SchRowNum))
                    Exit For
                End If
            Next i
        End With
        Exit Sub
L0:
        msglog(Err.Description & Space(10) & "FillSchTypeSchRowNum", False, True)
    End Sub


    ''' <summary>
    ''' Numbers schedules in two passes that share one counter: all V rows first, then all H rows,
    ''' each pass stopping at the first SCH_START row. Example: V at rows 2 and 5 and H at row 3 get
    ''' numbers 1, 2 and 3.
    ''' </summary>
    Private Sub RenumberCompSchedules(ByRef MSFG_report As AxwingridCAERPV1.Axwingrid, ByRef Msfg_reportmorcols As AxwingridCAERPV1.Axwingrid, ByVal Schedule_rpt As Byte)
        On Error GoTo L0
        Dim i As Integer
        Dim SchCounter As Integer = 0
        With MSFG_report
            For i = 0 To .Rows - 1
                If .get_TextMatrix(i, .Cols - 2) = "V" Then
                    SchCounter = SchCounter + 1
                    ' The number goes into column Schedule_rpt of the tagged row. The row named in
                    ' the last column gets the Schedule n caption in column 0 of this same grid.
                    .set_TextMatrix(i, Schedule_rpt, CStr(SchCounter))
                    .set_TextMatrix(CInt(Val(.get_TextMatrix(i, .Cols - 1))), 0, "Schedule " & CStr(SchCounter))
                ElseIf .get_TextMatrix(i, .Cols - 3) = "SCH_START" Then
                    Exit For
                End If
            Next i
            For i = 0 To .Rows - 1
                If .get_TextMatrix(i, .Cols - 2) = "H" Then
                    SchCounter = SchCounter + 1
                    .set_TextMatrix(i, Schedule_rpt, CStr(SchCounter))
                    ' H captions go into Msfg_reportmorcols, not MSFG_report, at the row taken
                    ' from the last column.
                    Msfg_reportmorcols.set_TextMatrix(CInt(Val(.get_TextMatrix(i, .Cols - 1))), 0, "Schedule " & CStr(SchCounter))
                ElseIf .get_TextMatrix(i, .Cols - 3) = "SCH_START" Then
                    Exit For
                End If
            Next i
        End With
        Exit Sub
L0:
        msglog(Err.Description & Space(10) & "RenumberCompSchedules", False, True)
    End Sub

    ''' <summary>
    ''' Adds at most one existing file per qualifying row of the year's MIS table. It writes the
    ''' path and file name into the current last row and then adds a row, so the grid's last row is
    ''' always the free slot for the next entry.
    ''' </summary>
    Private Sub get_itrmisUpdatefiles(ByVal msfg_files As AxwingridCAERPV1.Axwingrid, ByVal Last_udatedatetime As String, ByVal Strassyear As String)
        On Error GoTo L1
        Dim AddFile As Boolean
        Dim strdatabase As String
        Dim Filen As String
        Dim arr() As String
        Dim UpperBound As Integer
        Dim i As Integer
        Dim recinfo As New ADODB.Recordset
        Dim fso As New Scripting.FileSystemObject
        Dim datetm As String
        Dim tablename, commstr As String
        ' Year text 2024-2025 yields table MIS45, from characters 4 and 9.
        tablename = "MIS" & Mid(Strassyear, 4, 1) & Mid(Strassyear, 9, 1)
        commstr = "select * from " & tablename
        recinfo.Open(commstr, ConCommonMIS, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
        While recinfo.EOF = False
            AddFile = True
            datetm = ""
            ' With a blank last-update time every row qualifies. Otherwise a row qualifies only if
            ' its Date_time is present and at least one whole minute later than the last update.
            If Trim(Last_udatedatetime) <> "" Then
                If IsDBNull(recinfo.Fields("Date_time").Value) = False Then datetm = recinfo.Fields("Date_time").Value
                If Trim(datetm) = "" Then
                    AddFile = False
                ElseIf DateDiff(DateInterval.Minute, CDate(Last_udatedatetime), CDate(datetm)) <= 0 Then
                    AddFile = False
                End If
            End If
            If AddFile Then

                If IsDBNull(recinfo.Fields("filepath1").Value) = False Or IsDBNull(recinfo.Fields("filepath2").Value) = False Or IsDBNull(recinfo.Fields("filepath3").Value) = False Then

                    ' Null paths become empty entries; collapsing || and the empty-entry check
                    ' below let the loop skip them.
                    strdatabase = (recinfo.Fields("filepath1").Value).ToString & "|" & (recinfo.Fields("filepath2").Value).ToString & "|" & (recinfo.Fields("filepath3").Value).ToString
                    strdatabase = Replace(strdatabase, "||", "|")
                    ' The $DataPath$ token is replaced with data_folder_path regardless of case.
                    strdatabase = Replace(strdatabase, "$DataPath$", data_folder_path, 1, -1, CompareMethod.Text)

                    arr = Split(strdatabase, "|")
                    If strdatabase = "" Then
                        UpperBound = -1
                    Else
                        UpperBound = UBound(arr)
                    End If
                    For i = LBound(arr) To UpperBound
                        If arr(i) <> "" Then
                            Filen = ""
                            ' An entry written as machine?path applies only when the machine part
                            ' matches pcname(), ignoring case and surrounding spaces. Entries
                            ' without ? apply on any machine.
                            If InStr(1, arr(i), "?") > 0 Then
                                strdatabase = Mid(arr(i), 1, InStr(1, arr(i), "?") - 1)
                                If Trim(UCase(pcname())) = Trim(UCase(strdatabase)) Then
                                    Filen = Mid((arr(i)), InStr(1, arr(i), "?") + 1)
                                End If
                            Else
                                Filen = arr(i)
                            End If
                            If Filen <> "" Then
                                If fso.FileExists(Filen) Then


                                    tablename = fso.GetFileName(Filen)
                                    msfg_files.set_TextMatrix(msfg_files.Rows - 1, 0, Filen)
                                    msfg_files.set_TextMatrix(msfg_files.Rows - 1, 1, tablename)
                                    msfg_files.Rows = msfg_files.Rows + 1
                                    ' Only the first listed path that exists is used for a record;
                                    ' later paths serve as fallbacks.
                                    Exit For
                                End If
                            End If
                        End If
                    Next i
                End If
            End If
            recinfo.MoveNext()
        End While
        recinfo.Close()
        recinfo = Nothing
        fso = Nothing
        Exit Sub
L1:
        msglog(Err.Description & Space(10) & "get_itrmisUpdatefiles", False, True)
        ' The shared helper closes the recordset on the error path too.
        close_recordsetcommon(recinfo, 0, 0, True)
    End Sub
    ''' <summary>
    ''' Starts at True and runs a chain of checks. Any failed check returns False and shows its
    ''' message only when MsgRqd is set.
    ''' </summary>
    Public Function ITRMISRecreateRequired(ByVal recreateAssyr As String, Optional ByVal MsgRqd As Boolean = False, Optional ByVal IrmisRecreatetype As String = "RECREATE", Optional ByRef Check_recreateInuse As Boolean = False) As Boolean
        'Check for ITRMIS recreation and return True/False.
        On Error GoTo L0
        Dim msg As String
        Dim RetVal As Byte
        Dim Recreate_ITR_MIS As String
        Dim ITR_MIS_RecreateBlock As Byte

        ITRMISRecreateRequired = True
        If UnRegister = True Then
            If MsgRqd Then
                MsgWelrezo("250", "", "", "")
            End If
            ITRMISRecreateRequired = False
            Exit Function
        End If

        ' msg fills the message text: Recreation for the default type and Update for any other
        ' value.
        If UCase(Trim(IrmisRecreatetype)) = "RECREATE" Then
            msg = "Recreation"
        Else
            msg = "Update"
        End If

        ' Years before 2016 are rejected using the first four characters, so 2015-2016 stops here.
        If Val(VB.Left(recreateAssyr, 4)) < 2016 Then
            If MsgRqd Then
                MsgWelrezo("1486", "ITRMIS", msg, "")
            End If
            ITRMISRecreateRequired = False
            Exit Function
        End If

        ' Bit 1 of DatabaseType must be set: a value of 2 fails here, while 3 passes.
        If Not (DatabaseType And 1) = 1 Then
            If MsgRqd Then
                MsgWelrezo("1482", "ITRMIS", msg, "")
            End If
            ITRMISRecreateRequired = False
            Exit Function
        End If

        Recreate_ITR_MIS = GetCurSetting(frmmain.MsfgInter(0), "ITR_MIS", 0, False, "", False)
        If Trim(UCase(Recreate_ITR_MIS)) = "NO" Then
            If MsgRqd Then
                MsgWelrezo("1488", "", "", "")
            End If
            ITRMISRecreateRequired = False
            Exit Function
        End If
        If CanEditInserverCopy("RECREATEITRMIS", Not MsgRqd) = False Then
            ITRMISRecreateRequired = False
            Exit Function
        End If

        ' Only 2024-2025 consults the global block flag. When it equals 1, both recreation and
        ' update are refused, and the message verb becomes recreated or updated.
        If Trim(recreateAssyr) = Trim("2024-2025") Then
            ITR_MIS_RecreateBlock = GetGlobalConstantValue("ITR_MISRecreateBlock", "")
            If ITR_MIS_RecreateBlock = 1 Then
                If UCase(Trim(IrmisRecreatetype)) = "RECREATE" Then
                    msg = "recreated"
                Else
                    msg = "updated"
                End If
                If MsgRqd Then
                    MsgWelrezo("1179", "ITRMIS", msg, "")
                End If
                ITRMISRecreateRequired = False
                Exit Function
            End If
        End If

        ' With a temporary data path, an interactive caller can answer Yes to save the path
        ' through save_Data_Path and continue. No, or a call without messages, ends with False.
        If isTempDP = 1 Then
            If MsgRqd Then
                RetVal = MsgWelrezo("27", "MIS", "ITR MIS", "")
                If RetVal = vbYes Then
                    save_Data_Path(False, False)
                Else
                    ITRMISRecreateRequired = False
                    Exit Function
                End If
            Else
                ITRMISRecreateRequired = False
                Exit Function
            End If
        End If
        ' The check for use by another user runs only when Check_recreateInuse is True; this
        ' parameter is read here and never written.
        If Check_recreateInuse = True Then
            If frmmain.BillInfoOpenedByOtherUser(False, "", False, Not MsgRqd, True, 0) = True Then
                ITRMISRecreateRequired = False
                Exit Function
            End If
        End If

        Exit Function
L0:
        msglog(Err.Description & Space(10) & "ITRMISRecreateRequired", False, True)
    End Function
End Module
