' Keeps a ring of log records in one of two open record files and remembers the last two logged
' lines in memory. It also reacts to certain message texts: it forwards form-tagged messages to
' URL checks, reconnects after a bad-signature error, and records grid state when the grid limit
' is hit. The other routines support this work. They reset reconnect flags, reconnect after
' recordset errors, and ask an external program for a fresh configuration file when the stored one
' is at least an hour old. They also read keys from that file through a grid cache on the main
' form, compare numbers under named operators, build picture argument strings, and retry Excel
' paste-special calls.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports Microsoft.VisualBasic.Compatibility
Imports Scripting

Partial Module modFunction

    ''' <summary>
    ''' Record 1 of the chosen file holds the next slot number, and records 2 to 1000 form a ring.
    ''' For example, a header of 1000 makes the message land in record 1000, and the header then
    ''' becomes 1001, which wraps to 2.
    ''' </summary>
    Public Sub msglog(ByRef msgStr As String, Optional ByRef flg As Boolean = False, Optional ByRef ShowMsg As Boolean = True)

        Dim msgstr2 As String
        Dim msg As VB6.FixedLengthString = New VB6.FixedLengthString(500)
        Dim ctr As Integer
        Dim logstr As String = ""
        Dim logstrsent As Boolean = False

        On Error Resume Next

        Dim strTemp As String

        ' Callers add ten spaces and then the procedure name, so this takes the text after the
        ' first ten-space run. When there is no such run, InStr gives 0 and the text is taken from
        ' its tenth character.
        strTemp = Mid(msgStr, InStr(1, msgStr, Space(10), vbTextCompare) + 10)
        ' Once shutdown has reached stage 2, the program ends here and nothing is logged.
        If frmmainclosingstarted = 2 Then End

        ' The marker in the message picks which form receives a URL change check, and the check
        ' runs only if that form is loaded.
        If InStr(1, Trim(msgStr), "FrmEret_", vbTextCompare) > 0 Then
            If IsFormLoaded("frmEreturnSubmit") Then
                URLchangeCheck(frmEreturnSubmit, msgStr, True, frmEreturnSubmit.TmrURLchange, msgStr, strTemp)
            End If
        ElseIf InStr(1, Trim(msgStr), "FrmVbBrowsPop_", vbTextCompare) > 0 Then
            If IsFormLoaded("frmVbBrowserPopUp") Then
                URLchangeCheck(frmVbBrowserPopUp, msgStr, True, frmVbBrowserPopUp.TmrURLchange, msgStr, strTemp)
            End If
        ElseIf InStr(1, Trim(msgStr), "FrmPANval_", vbTextCompare) > 0 Then
            If IsFormLoaded("FrmPANvalidation") Then
                URLchangeCheck(FrmPANvalidation, msgStr, True, FrmPANvalidation.TmrURLchange, msgStr, strTemp)
            End If
        End If

        ' The database password is removed case-insensitively before the text can reach the file
        ' or the in-memory copies.
        If InStr(1, msgStr, db_password, vbTextCompare) > 0 Then
            msgStr = Replace(msgStr, db_password, "", 1, -1, vbTextCompare)
        End If

        ' A message that is empty or only spaces gives length 0, so nothing is written and logstr
        ' stays empty. The checks further down still run.
        If Len(Trim(msgStr)) Then

            If ShowMsg Then
                ' Reads the stored slot counter from record 1, with 255 for shown messages and 254
                ' for silent ones.
                FileGet(255, msg.Value, 1, True)
            Else
                FileGet(254, msg.Value, 1, True)
            End If

            ' Val of a blank or unreadable header gives 0, which is raised to 2. This keeps record
            ' 1 from being overwritten by a message.
            ctr = Val(msg.Value)
            If ctr < 2 Then
                ctr = 2
            ElseIf ctr > 1000 Then
                ctr = 1000
            End If

            If Processformula_calledproc <> "" Then
                ' Each entry carries the current assessment year, file, status, lock flag and
                ' batch, plus the formula procedure when one is set.
                msg.Value = VB6.Format(Now, "dd-mmm-yyyy hh:mm:ss AMPM") & " " & Trim(msgStr) & ", A.Y: " & AssYear & ", CurFile: " & curfile & ", Status: " & CurStatus_Char & ", FLE: " & FileLockedByError & ", Batch: " & batchno & ", PF_called: " & Processformula_calledproc
            Else
                msg.Value = VB6.Format(Now, "dd-mmm-yyyy hh:mm:ss AMPM") & " " & Trim(msgStr) & ", A.Y: " & AssYear & ", CurFile: " & curfile & ", Status: " & CurStatus_Char & ", FLE: " & FileLockedByError & ", Batch: " & batchno
            End If
            If GST_Software = 1 Then msg.Value = "GST - " & msg.Value
            ' The text is cut to 498 characters and LF and CR are appended, giving exactly the
            ' 500-character record length. This way each message fills one slot.
            msg.Value = Left$(msg.Value, 498) & vbLf & vbCr
            If ShowMsg Then
                FilePut(255, msg.Value, ctr, True)
            Else
                FilePut(254, msg.Value, ctr, True)
            End If

            'otherwise output in reversed order is displayed
            logstr = msg.Value
            ' Advances to the next slot for the following call. For example, 1000 becomes 1001,
            ' which is above the limit and wraps to 2.
            ctr = ctr + 1
            If ctr > 1000 Then
                ctr = 2
            End If
            ' Str adds a leading space before positive numbers, and Val skips it when the header
            ' is read back.
            msg.Value = Str(ctr)
            msg.Value = Left$(msg.Value, 498) & vbLf & vbCr
            If ShowMsg Then
                FilePut(255, msg.Value, 1, True)
            Else
                FilePut(254, msg.Value, 1, True)
            End If

        End If


        If ShowMsg Then
40:
50:
        End If

        ' Only shown messages are kept. The previous Last entry is relabelled LastButOne before
        ' the new line replaces it.
        If ShowMsg Then
60:        If LastandPrevMsg(0) = "" Then
70:            LastandPrevMsg(0) = "Blackbox(Last): " & logstr & "|||" & VB6.Format(Now, "dd-mmm-yyyy hh:mm:ss AMPM")
80:        Else
90:            LastandPrevMsg(1) = Replace(LastandPrevMsg(0), "Blackbox(Last)", "Blackbox(LastButOne)", 1, -1, vbTextCompare)
100:            LastandPrevMsg(0) = "Blackbox(Last): " & logstr & "|||" & VB6.Format(Now, "dd-mmm-yyyy hh:mm:ss AMPM")
110:        End If
        End If

        ' The nested call passes False, so it only logs the end marker and cannot recurse again
        ' before endProg runs.
        If flg Then
120:         msglog("*** Processing ended!! ", False)
130:         endProg("msglog", True)
        End If

        ' A bad binary signature is recorded as a special error, and then the main connection is
        ' closed and reopened.
        If InStr(1, msgStr, "Bad binary signature", vbTextCompare) > 0 Then
            SpecialErrorMsgLog(msgStr, _
                            "msglog prog end", "", Nothing, False, False)

            close_and_open_con_again("msglog2", "Bad binary signature", 0, 4, con, False, False, True)
        End If


        ' When the grid size limit is reached, the active form, grid, row and reference table are
        ' logged with the current stack trace to show where it happened.
        If InStr(1, Trim(msgStr), "(Rows X Cols) cannot exceed (30000 X 100)", vbTextCompare) > 0 Then

            msgstr2 = "CurAFrm=" & CurActiveForm & ",frmforms=" & frmforms_form_name & ",loaded=" & loaded_enterdet_grd & ",frow=" & frow & ",ref=" & ref_table_name & vbCrLf & System.Environment.StackTrace

            SpecialErrorMsgLog("Grid Limit Reached: (Rows X Cols) cannot exceed (30000 X 100) ", _
                        strTemp, msgstr2, Nothing, False, False)

        End If

        On Error GoTo 0

    End Sub

    'reopen err handling
    Public Sub set_var_forcon_reopen(ByRef setvar As Boolean, ByRef RSopen As Byte, ByRef retrycount As Byte, Optional ByRef con_type As Byte = 0, Optional ByRef con_type_value As Byte = 0)
        On Error GoTo err1

        ' All four arguments are ByRef, so the caller's variables are changed. True marks the
        ' recordset open, clears retries and takes the given connection type, while False clears
        ' all three.
        If setvar Then
            RSopen = 1
            retrycount = 0
            con_type = con_type_value
        Else
            RSopen = 0
            retrycount = 0
            con_type = 0
        End If

        Exit Sub
err1:
        msglog(Err.Description & Space(10) & "set_var_forcon_reopen", False)
    End Sub
    'end

    Public Function do_recordset_error_VC(ByVal ErrDesc As String, ByVal con_type As Byte, _
                                            ByVal RSopen As Byte, ByRef retrycount As Byte, ByRef ErrWhileMinorVerConv As Byte, ByVal extraarg As String) As Boolean

        On Error GoTo err1

        SpecialErrorMsgLog(ErrDesc, _
                        "versionminorconversion-7", extraarg, Nothing, True, True)

        ' A con_type of 1 reconnects ConOtherAY, and any other value reconnects con. True is
        ' returned only when the reconnect reports success, and otherwise the function falls
        ' through with False.
        If con_type = 1 Then
            If close_and_open_con_again("versionminorconversion-7", ErrDesc, RSopen, retrycount, ConOtherAY, False, True, False) Then Return True
        Else
            If close_and_open_con_again("versionminorconversion-7", ErrDesc, RSopen, retrycount, con, False, True, True) Then Return True
        End If

        Exit Function

err1:
        msglog(Err.Description & Space(10) & "do_recordset_error_VC", False)
    End Function

    Public Sub WebconfigTxt_dwnld()
        On Error GoTo err1:
        Dim BatchData As String = ""
        Dim ReadVal() As String
        Dim FilsearchBatchNo As Integer
        Dim ReportedBatchDet As String
        Dim fo As New Scripting.FileSystemObject
        Dim product As String, configfilpath As String
        Dim ReportToWebFilePath As String

        ' The product code picks which configuration file is used and is also sent in the download
        ' request.
        If GST_Software = 0 Then
            product = "CAERP"
        Else
            product = "GST"
        End If

        configfilpath = curdir1 & "\ConfigDetails_" & product & ".txt"
        If fo.FileExists(configfilpath) Then
            ' versionDetails is split on '|', and field 1 holds the time of the last download.
            ReportedBatchDet = GetWebConfigValue("versionDetails")

            If Trim$(ReportedBatchDet) = "" Then GoTo UpdateFile

            ReadVal = Split(ReportedBatchDet, "|", , vbBinaryCompare)

            If ReportedBatchDet = "" Then
                FilsearchBatchNo = -1
            Else
                FilsearchBatchNo = UBound(ReadVal)
            End If

            If Trim(ReadVal(1)) = "" Then GoTo UpdateFile

            ' If fewer than 60 minutes have passed, the stored time is kept and no download is
            ' requested. For example, a stored 10:15 checked at 11:00 gives 45 and is skipped,
            ' while a check at 11:20 gives 65 and downloads.
            If DateDiff(DateInterval.Minute, CDate(VB6.Format(CDate(ReadVal(1)), "dd-MMM-yyyy hh:mm:ss AMPM")), _
                     CDate(VB6.Format(Now, "dd-MMM-yyyy hh:mm:ss AMPM"))) < 60 Then
                webconfiglastdownloadtime = VB6.Format(ReadVal(1), "dd-MMM-yyyy hh:mm:ss AMPM")
                Exit Sub
            End If
        End If
UpdateFile:
        ' Clearing the tag makes the next GetWebConfigValue call reload the grid from the file.
        ' This lets it pick up the downloaded content.
        MDIItax.msfg_webconfigCearp.Tag = ""
        ' The request is a string of #KEY$value| pairs, which is passed to ReportToWeb.exe through
        ' CheckAndShell.
        BatchData = BatchData & "#ACTION$WEBCONFIG_DOWNLD|"
        BatchData = BatchData & "#BATCHNO$" & batchno & "|"
        BatchData = BatchData & "#PRODUCT$" & product & "|"
        BatchData = BatchData & "#SERIALNO$" & frmmain.Label1(13).Text & "|"
        BatchData = BatchData & "#MISCPATH$" & Miscdb_Folder_Path & "|"

        ReportToWebFilePath = curdir1 & "\SupportPrg\ReportToWeb\ReportToWeb.exe"
        'Cr:23 VBFC
        CheckAndShell(ReportToWebFilePath, BatchData)
        'end
        Exit Sub

err1:
        msglog(Err.Description & Space(10) & "WebconfigTxt_dwnld", False)
    End Sub

    Public Function GetWebConfigValue(ByVal key As String) As Object

        On Error GoTo err1
        Dim webconfigdata As New Scripting.FileSystemObject
        GetWebConfigValue = ""
        Dim product As String
        Dim i As Integer
        Dim readvalues() As String

        If GST_Software = 0 Then
            product = "CAERP"
        Else
            product = "GST"
        End If

        ' The file is loaded into the grid once and the grid is tagged LOADED, so later lookups
        ' read the grid only. A missing file returns the empty default.
        If MDIItax.msfg_webconfigCearp.Tag <> "LOADED" Then
            If webconfigdata.FileExists(curdir1 & "\ConfigDetails_" & product & ".txt") Then
                FileReadWrite(curdir1 & "\ConfigDetails_" & product & ".txt", True, 1, "", "RA", readvalues, "", MDIItax.msfg_webconfigCearp)
                MDIItax.msfg_webconfigCearp.Tag = "LOADED"
            Else
                Exit Function
            End If
        End If
        ' The first row whose column 0 matches the key, trimmed and ignoring case, returns its
        ' column 1. If no row matches, the result is empty.
        For i = 0 To MDIItax.msfg_webconfigCearp.Rows - 1
            If UCase$(Trim(MDIItax.msfg_webconfigCearp.TextMatrix(i, 0))) = UCase$(Trim(key)) Then
                GetWebConfigValue = MDIItax.msfg_webconfigCearp.TextMatrix(i, 1)
                Exit Function
            End If
        Next i

        Exit Function

err1:
        msglog(Err.Description & Space(10) & "GetWebConfigValue", False)
    End Function

    Public Function check_condition_cdbl(ByVal value1 As Integer, ByVal value2 As String, ByVal opertorcase As String) As Boolean
        Dim bln As Boolean = False

        Try

            ' When value2 is not numeric, NOTEQUAL, LESSERTHAN and LESSERTHANANDEQUAL return True,
            ' and the other operators return False. For example, 5 with "7" and LESSERTHAN gives
            ' True, and 5 with "abc" and EQUAL gives False. An unknown operator also gives False.
            Select Case UCase(opertorcase)
                Case "EQUAL"
                    If IsNumeric(value2) Then
                        If value1 = CDbl(value2) Then
                            bln = True
                        End If
                    End If
                Case "NOTEQUAL"
                    If IsNumeric(value2) Then
                        If value1 <> CDbl(value2) Then
                            bln = True
                        End If
                    Else
                        bln = True
                    End If
                Case "GREATERTHAN"
                    If IsNumeric(value2) Then
                        If value1 > CDbl(value2) Then
                            bln = True
                        End If
                    End If
                Case "LESSERTHAN"
                    If IsNumeric(value2) Then
                        If value1 < CDbl(value2) Then
                            bln = True
                        End If
                    Else
                        bln = True
                    End If
                Case "GREATERTHANANDEQUAL"
                    If IsNumeric(value2) Then
                        If value1 >= CDbl(value2) Then
                            bln = True
                        End If
                    End If
                Case "LESSERTHANANDEQUAL"
                    If IsNumeric(value2) Then
                        If value1 <= CDbl(value2) Then
                            bln = True
                        End If
                    Else
                        bln = True
                    End If

            End Select

        Catch ex As Exception
            msglog(Err.Description & Space(10) & "check_condition_cdbl", False)
        End Try

        Return bln
    End Function

    Public Function WingridCellPicture(ByVal FileName As String, Optional ByVal Size As Long = 0, _
                            Optional ByVal ColorDepth As Long = 0, Optional ByVal X As Long = 0, Optional ByVal Y As Long = 0) As String

        WingridCellPicture = ""
        Try
            ' The string starts empty, and each value is set through GetOrSetArgValue under its
            ' own %S%name%M% key ending in %E%. Optional values are added only when they are
            ' non-zero, so a zero is never stored.
            WingridCellPicture = Trim(GetOrSetArgValue(WingridCellPicture, "%S%FileName%M%", "%E%", , True, FileName))

            If Size <> 0 Then
                WingridCellPicture = Trim(GetOrSetArgValue(WingridCellPicture, "%S%Size%M%", "%E%", , True, Size))
            End If

            If ColorDepth <> 0 Then
                WingridCellPicture = Trim(GetOrSetArgValue(WingridCellPicture, "%S%ColorDepth%M%", "%E%", , True, ColorDepth))
            End If

            If X <> 0 Then
                WingridCellPicture = Trim(GetOrSetArgValue(WingridCellPicture, "%S%X%M%", "%E%", , True, X))
            End If

            If Y <> 0 Then
                WingridCellPicture = Trim(GetOrSetArgValue(WingridCellPicture, "%S%Y%M%", "%E%", , True, Y))
            End If

        Catch ex As Exception
            msglog(Err.Description & Space(10) & "WingridCellPicture", False)
        End Try

    End Function

    Public Function PasteSpecial_Retry(ByVal xlsh As Object, Optional ByVal PasteRange As Object = Nothing, Optional ByVal PasteSheet As Object = Nothing, Optional ByVal RangeValue As Integer = 0, Optional ByVal RangeFormat As Integer = 0, Optional ByVal SheetFormat As String = "") As Boolean
        On Error GoTo ExError

        Excelsheetactivate(xlsh)

        Dim errpresent As Byte = 1

        ' With a range, a non-zero RangeValue pastes with that type, and RangeFormat adds a second
        ' paste. A zero RangeValue does a plain paste. With only a sheet, the sheet is pasted only
        ' when SheetFormat is given, and otherwise nothing is pasted yet True is still returned.
        If PasteRange IsNot Nothing Then
            If RangeValue <> 0 Then
                PasteRange.PasteSpecial(RangeValue)
                If RangeFormat <> 0 Then
                    PasteRange.PasteSpecial(RangeFormat)
                End If
            Else
                PasteRange.PasteSpecial()
            End If
        Else
            If PasteSheet IsNot Nothing Then
                If SheetFormat <> "" Then
                    PasteSheet.PasteSpecial(SheetFormat)
                End If
            End If
        End If

        errpresent = 0
        PasteSpecial_Retry = True
        Exit Function
' Resume re-runs the statement that failed after a 500 ms pause. The counter keeps its value
' across resumes within one call, so the fourth failure is logged and the function returns False.
ExError:
        Dim retrycntpaste As Integer
        If errpresent = 1 Then
            retrycntpaste += 1
            If retrycntpaste <= 3 Then
                Sleep(500)
                Resume
            End If
        End If

        msglog(Err.Description & Space(10) & "PasteSpecial_Retry", False)
    End Function

End Module
