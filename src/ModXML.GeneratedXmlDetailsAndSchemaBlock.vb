' Keeps a per-form history of generated return files inside the string that GetOrSet_JsonGenDtls
' reads and writes, and keeps a small text-file cache of values per form name and ay.
' Updategeneratedxml_details builds one entry and splices it into that form's $S$...$M$...$E$
' block, with at most 25 entries per block. exit_required turns a non-empty error text into a
' logged error, a message and a finished progress display. schemablockmsgfromtxt only reads the
' cache file and accepts rows up to 24 hours old. update_msfgschemablock updates or appends that
' form's row and saves the grid again.
Option Strict Off
Option Explicit On

Imports ADODB
Imports AxwingridCAERPV1.AxWinGrid

Partial Module ModXML

    ''' <summary>
    ''' Builds "path&gt;time&gt;value&gt;" for the file just written and records it under FormName
    ''' in the stored digest string; setflags_forfile_edit(False) runs only after a successful save.
    ''' </summary>
    Sub Updategeneratedxml_details(ByVal filePath As String, ByVal FormName As String, Optional ByVal digestno As String = "")
        On Error GoTo Errorhandle

        Dim digest_data, Jsonstring, curquarter, Repperiodicity As String
        Dim form_updated_valstring, itr_json_string As String
        Dim StrArr() As String
        Dim CurPos, i, lngcount As Integer
        itr_json_string = ""
        ' The current digest string is read before anything else, so the splice below works on the
        ' latest stored text.
        digest_data = GetOrSet_JsonGenDtls("GETVAL", "")
        ' In GST mode the value is "periodicity>period caption"; otherwise it is "encoded
        ' digestno>filing type".
        If GST_Software = 1 Then
            If UCase(Trim(FormName)) <> "FORMGSTR3B" Then
                ' The periodicity formula is evaluated against frmfbt's grid when that form is
                ' loaded, and against frmmain's grid otherwise.
                If IsFormLoaded("frmfbt", "") Then
                    If UCase(Trim(FormName)) = "FORMGSTR1" Then
                        Repperiodicity = get_result_from_formula(frmfbt.msfg1, GetGlobalConstantValue("GST_RET_PERIODICITY", ""))
                    Else
                        Repperiodicity = get_result_from_formula(frmfbt.msfg1, GetGlobalConstantValue("GST_RET_PERIOD_OTHERS", ""))
                    End If
                Else
                    If UCase(Trim(FormName)) = "FORMGSTR1" Then
                        Repperiodicity = get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GST_RET_PERIODICITY", ""))
                    Else
                        Repperiodicity = get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GST_RET_PERIOD_OTHERS", ""))
                    End If
                End If
            Else
                ' FORMGSTR3B gets its periodicity from this inline formula on frmmain rather than
                ' from a global constant; any result other than Quarterly falls through to the
                ' month or annual caption.
                Repperiodicity = UCase(Trim(get_result_from_formula(frmmain.msfg1, "[IF([GETVALF(@0.01.00.00.00.00IN3)]=2020-2021)?[IF([GETVALF(@0.09.00.00.00.00IN23)]=1)?[IF([MID([MWIND()],7,2)]=3)?Quarterly:]:]:[IF([MSGETVALF([MWIND()],@1.01.10.00.00.00IN40)]=1)?[IF([MSGETVALF([MWIND()],@1.01.10.00.00.00IN41)]>0)?Quarterly:]:]]")))
            End If

            ' The match is case-insensitive because both sides are upper-cased, so "quarterly" and
            ' "QUARTERLY" both pick the quarter caption.
            If UCase(Repperiodicity) = "QUARTERLY" Then
                curquarter = CaptionFor_Quartrperiod()
            Else
                curquarter = gst_get_monthname_or_annual()
            End If
            form_updated_valstring = Repperiodicity + ">" + curquarter
        Else
            ' Form names outside these cases leave itr_json_string empty, so the entry still gets
            ' written with an empty filing-type field.
            Select Case UCase(Trim(FormName))
                ' The S# part binds $X, $Y and $Z to three cell values, and the E# part uses them;
                ' the result is upper-cased, unlike the other forms' results.
                Case "ITR-1", "ITR-2", "ITR-3", "ITR-4", "ITR-5", "ITR-6", "ITR-7"
                    ' Includes follwing sample 
                    'If($X={[GETVALF(@0.03.00.00.00.00IN3)]}, $Y={[GETVALF(@0.03.00.00.00.00IN4)]},$Z={[GETVALF(@0.07.00.00.00.00IN9)]})
                    'E#[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]<2013)?
                    '[IF($X=Revised)?[IF($Y=Rectified)?3:2]:[IF($Y=Rectified)?1:0]]:
                    '[IF($X=Updated Return)?Updated Return:
                    '[IF([FORM1GETVALF(@1.04.01.00.00.00IN2)]=139(8A) - Updated return)?Updated Return:
                    '[IF($X=Revised)?[IF($Z=Defective)?Revised_Defective:
                    '[IF($Y=Rectified)?Revised_Rectified:Revised]]:
                    '[IF($Z=Defective)?Defective:
                    '[IF($Y=Rectified)?Rectified:Original]]]]]]
                    itr_json_string = UCase(Trim(get_result_from_formula(frmmain.msfg1, "S#$X={[GETVALF(@0.03.00.00.00.00IN3)]},$Y={[GETVALF(@0.03.00.00.00.00IN4)]},$Z={[GETVALF(@0.07.00.00.00.00IN9)]}" & _
                                                                             "E#[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]<2013)?" & _
                                                                             "[IF($X=Revised)?[IF($Y=Rectified)?3:2]:[IF($Y=Rectified)?1:0]]:" & _
                                                                             "[IF($X=Updated Return)?Updated Return:" & _
                                                                             "[IF([FORM1GETVALF(@1.04.01.00.00.00IN2)]=139(8A) - Updated return)?Updated Return:" & _
                                                                             "[IF($X=Revised)?[IF($Z=Defective)?Revised_Defective:" & _
                                                                             "[IF($Y=Rectified)?Revised_Rectified:Revised]]:" & _
                                                                             "[IF($Z=Defective)?Defective:" & _
                                                                             "[IF($Y=Rectified)?Rectified:Original]]]]]]")))
                Case "FORM10B"
                    ' For years after 2022 the type comes from a form cell and may be empty if
                    ' that cell is neither Original nor Revised; earlier years give Original when
                    ' the GETSTR lookup is empty and Revised otherwise.
                    itr_json_string = Trim(get_result_from_formula(frmmain.msfg1, "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2022)?" & _
                                                                                  "[IF([FORM1GETVALF(@4.95.08.00.00.00IN2)]=Original)?Original:" & _
                                                                                  "[IF([FORM1GETVALF(@4.95.08.00.00.00IN2)]=Revised)?Revised:]]:" & _
                                                                                  "[IF([GETSTR(ARGVAL,FORM10B,[GETVALF(@0.06.00.00.00.00IN13)])]=)?Original:Revised]]"))

                Case "FORM10BB"
                    itr_json_string = Trim(get_result_from_formula(frmmain.msfg1, "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2022)?" & _
                                                                                  "[FORM1GETVALF(@6.03.05.05.00.00IN2)]:" & _
                                                                                  "[IF([GETSTR(ARGVAL,FORM10BB,[GETVALF(@0.06.00.00.00.00IN13)])]=)?Original:Revised]]"))

                Case "FORM3CEB"
                    itr_json_string = Trim(get_result_from_formula(frmmain.msfg1, "[IF([GETSTR(ARGVAL,FORM3CEB,[GETVALF(@0.06.00.00.00.00IN13)])]=)?Original:Revised]"))


                Case "FORM29B"
                    itr_json_string = Trim(get_result_from_formula(frmmain.msfg1, "[IF([GETSTR(ARGVAL,FORM29B,[GETVALF(@0.06.00.00.00.00IN13)])]=)?Original:Revised]"))

                Case "FORM29C"
                    ' For years up to 2016 this formula yields an empty string, so no filing type
                    ' is recorded.
                    itr_json_string = Trim(get_result_from_formula(frmmain.msfg1, "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2016)?" & _
                                                                                  "[IF([GETSTR(ARGVAL,FORM29C,[GETVALF(@0.06.00.00.00.00IN13)])]=)?Original:Revised]:]"))

                Case "FORM3CD"
                    ' The year tests run from newest to oldest: after 2016 the value comes from
                    ' 3CDVAL, for 2016 it depends on nested cell checks, and earlier years use a
                    ' single cell.
                    itr_json_string = Trim(get_result_from_formula(frmmain.msfg1, "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2016)?" & _
                                                                                   "[3CDVAL(@4.01.05.10.05.00IN2)]:" & _
                                                                                   "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2015)?" & _
                                                                                   "[IF([GETVALF(@0.07.00.00.00.00IN6)]=)?" & _
                                                                                   "[IF([IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2018)?" & _
                                                                                   "[IF([FORM1GETVALF(@6.99.47.00.00.00IN3)]=)?" & _
                                                                                   "[IF([FORM1GETVALF(@6.99.48.00.00.00IN3)]=)?:1]:1]:" & _
                                                                                   "[FORM1GETVALF(@1.06.03.00.00.00IN2)]]=)?Original:Revised]:" & _
                                                                                   "Revised]:" & _
                                                                                   "[IF([GETVALF(@0.07.00.00.00.00IN6)]=)?Original:Revised]]]"))

            End Select
            ' digestno is passed through AsciiEncrypt before storing; with the default empty
            ' digestno the first field is whatever AsciiEncrypt returns for an empty string.
            form_updated_valstring = ModFilter.AsciiEncrypt(digestno, 0, "Updategeneratedxml_details") & ">" & itr_json_string
        End If

        ' Only the first case-insensitive occurrence of data_folder_path is swapped for the %DP%
        ' token, so the stored path is kept relative to that folder.
        If InStr(1, filePath, data_folder_path, vbTextCompare) > 0 Then
            filePath = Replace(filePath, data_folder_path, "%DP%", 1, 1, vbTextCompare)
        End If
        ' Each entry has four ">"-ended fields: path, time with dots as time separators, then the
        ' two value fields built above.
        form_updated_valstring = filePath & ">" & Format(Now, "dd-MMM-yyyy hh.mm.ss tt") & ">" & form_updated_valstring & ">"

        ' An empty digest gets a fresh block holding only this entry.
        If Trim(digest_data) = "" Then
            GetOrSet_JsonGenDtls("SETVAL", "$S$" & FormName & "$M$" & form_updated_valstring & "$E$")
        Else
            ' The block search is case-insensitive on FormName, so the same form under different
            ' casing shares one block.
            If InStr(1, digest_data, "$S$" & FormName & "$M$", vbTextCompare) > 0 Then
                CurPos = InStr(1, digest_data, "$S$" & FormName & "$M$", vbTextCompare)
                Jsonstring = Mid(digest_data, CurPos + Len("$S$" & FormName & "$M$"))
                ' Jsonstring is cut at the first $E$ after the form marker, so it holds only this
                ' form's entries, which are separated by "<>".
                Jsonstring = Mid(Jsonstring, 1, InStr(1, Jsonstring, "$E$", vbTextCompare) - 1)
                StrArr = Split(Jsonstring, "<>")
                ' Split on an empty string still returns one element, so an empty block is forced
                ' to a count of -1 instead of 0.
                If Jsonstring = "" Then
                    lngcount = -1
                Else
                    lngcount = UBound(StrArr)
                End If
                ' UBound 24 means 25 stored entries, so the oldest (first) entry and its separator
                ' are dropped before appending; for example, 25 entries become 24 and then 25
                ' again, keeping the block at that cap.
                If lngcount = 24 Then
                    digest_data = Replace(digest_data, StrArr(0) + "<>", "", 1, 1, vbTextCompare)
                End If
                ' The position is searched again because the removal above may have shortened
                ' digest_data and moved this block's $E$.
                CurPos = InStr(1, digest_data, "$S$" & FormName & "$M$", vbTextCompare)
                CurPos = InStr(CurPos, digest_data, "$E$", vbTextCompare)
                ' The new entry is inserted just before this block's $E$, after a "<>" separator,
                ' so entries stay in oldest-to-newest order.
                GetOrSet_JsonGenDtls("SETVAL", Mid(digest_data, 1, CurPos - 1) & "<>" & form_updated_valstring & Mid(digest_data, CurPos))
            Else
                ' A digest that has no block for this form gets a new block appended at its end,
                ' and other forms' blocks stay unchanged.
                GetOrSet_JsonGenDtls("SETVAL", digest_data & "$S$" & FormName & "$M$" & form_updated_valstring & "$E$")
            End If
        End If
        setflags_forfile_edit(False)
        Exit Sub

' Any runtime error is only logged, so a failed update leaves the stored digest as it was at the
' point of failure, and the edit flag is not reset.
Errorhandle:
        Dim msg As String
        msg = Err.Description & Space(10) + "Updategeneratedxml_details"
        msglog(msg, False, True)
    End Sub
    ''' <summary>
    ''' Returns True only when err_desc is non-empty; callers can pass their error text after each
    ''' step and stop on True.
    ''' </summary>
    Function exit_required(ByRef err_desc As String, ByVal Proc_name As String, ByRef Prg As System.Windows.Forms.ProgressBar) As Boolean
        On Error GoTo Errorhandle
        exit_required = False
        If Trim(err_desc) <> "" Then
            ' The error is logged before the user message, so the log keeps the text even though
            ' err_desc is cleared below.
            SpecialErrorMsgLog(err_desc & " proc_name:-" & Proc_name, "XMLFileGenerate_speacialError_handle", "", Nothing, True, False, False, False, -1)
            exit_required = True
            If GST_Software = 1 Then
                ' Only in GST mode does an out-of-memory text get its own message code; every
                ' other case uses 2539.
                If InStr(err_desc, "Out of memory", vbTextCompare) > 0 Then
                    MsgWelrezo("3119", "", "", "")
                Else
                    MsgWelrezo("2539", "", "", "")
                End If
            Else
                MsgWelrezo("2539", "", "", "")
            End If
            ' err_desc is ByRef, so clearing it resets the caller's variable and stops the same
            ' error from being reported on the next call.
            err_desc = ""

            ' Both progress bars are pushed to their maximum so the display shows completion even
            ' though generation stopped.
            Prg.Value = Prg.Maximum
            frmReport.pbar_frm1(1).Value = frmReport.pbar_frm1(1).Maximum
            ' The percentage is Value times 4, so a bar with a Maximum of 25 reads 100%.
            frmReport.lblpercent.Text = (Prg.Value * 4) & "%"
            frmReport.lblpercent.Refresh()
            frmReport.pbar_frm1(2).Visible = False
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Arrow
        End If
        Exit Function
Errorhandle:
        ' A failure in the UI steps is logged under this routine's name; the function still
        ' returns True if the error came after the flag was set.
        msglog(Err.Description & Space(10) + "exit_required", False, False)
        Exit Function
    End Function


 ''' <summary>
 ''' Returns True and fills webreceived_value_local only from the first row for FormName
 ''' (case-insensitive) and ay whose stored time is no more than 24 hours old; otherwise it returns
 ''' False and leaves the ByRef value unchanged.
 ''' </summary>
 Function schemablockmsgfromtxt(ByVal FormName As String, ByVal ay As String, ByRef webreceived_value_local As String) As Boolean
        On Error GoTo Errorhandle
        Dim FileName As String
        Dim APP_path As String
        Dim fas As New Scripting.FileSystemObject
        Dim curpos As Integer
        Dim txt_webreceived_file As winhidegrid
        Dim SHIFT_arr(25) As String
        APP_path = CurUserAPPpath
        ' Anything from the last "_#" onward is cut from the user path, so all users sharing that
        ' prefix share one cache file.
        If InStrRev(APP_path, "_#") > 0 Then
            APP_path = Mid(APP_path, 1, InStrRev(APP_path, "_#") - 1)
        End If
        ' GST mode and other modes keep separate cache files, so a value saved in one mode is
        ' never found in the other.
        If GST_Software = 0 Then
            FileName = APP_path + "\schemablock.txt"
        Else
            FileName = APP_path + "\GST_schemablock.txt"
        End If

        If fas.FileExists(FileName) Then
            ' The cache is read into a 4-column grid: form name, ay, value and save time.
            txt_webreceived_file = New winhidegrid
            txt_webreceived_file.Rows = 0
            txt_webreceived_file.Cols = 4
            Call FileReadWrite(FileName, True, 3, "", "RA", SHIFT_arr, "", txt_webreceived_file, "", "", False, False, "schemablockmsgfromtxt", False, Nothing)
            For curpos = 0 To txt_webreceived_file.Rows - 1
                If UCase(Trim(txt_webreceived_file.TextMatrix(curpos, 0))) = UCase(Trim(FormName)) And Trim(txt_webreceived_file.TextMatrix(curpos, 1)) = Trim(ay) Then
                    ' Times are saved with dots between the time parts, so the dots are turned
                    ' back into colons before CDate parses them; a row whose time cannot be parsed
                    ' raises an error, and that error ends the search with a log entry.
                    If DateDiff(DateInterval.Hour, CDate(Replace(txt_webreceived_file.TextMatrix(curpos, 3), ".", ":")), CDate(Format(Now, "dd-MMM-yyyy hh:mm:ss tt"))) <= 24 Then
                        webreceived_value_local = Trim(txt_webreceived_file.TextMatrix(curpos, 2))
                        schemablockmsgfromtxt = True
                        Exit Function
                    End If
                End If
            Next
        End If


        Exit Function

Errorhandle:
       
        msglog(Err.Description & Space(10) + "schemablockmsgfromtxt", False, False)
        Exit Function
    End Function

    ''' <summary>
    ''' Updates the value and time of the first row matching FormName (case-insensitive) and ay, or
    ''' adds a new row, and then saves the whole grid back to the same file read by
    ''' schemablockmsgfromtxt; no value is ever assigned to its result.
    ''' </summary>
    Function update_msfgschemablock(ByVal FormName As String, ByVal ay As String, ByVal webreceived_value As String)
        On Error GoTo Errorhandle
        Dim FileName As String
        Dim APP_path As String
        Dim found As Boolean
        Dim fas As New Scripting.FileSystemObject
        Dim curpos As Integer
        Dim txt_webreceived_file As winhidegrid
        Dim SHIFT_arr(25) As String
        APP_path = CurUserAPPpath
        If InStrRev(APP_path, "_#") > 0 Then
            APP_path = Mid(APP_path, 1, InStrRev(APP_path, "_#") - 1)
        End If
        If GST_Software = 0 Then
            FileName = APP_path + "\schemablock.txt"
        Else
            FileName = APP_path + "\GST_schemablock.txt"
        End If
        ' found starts True and means that no row matched yet, so it also leads to an append when
        ' the file does not exist.
        found = True
        txt_webreceived_file = New winhidegrid
        txt_webreceived_file.Rows = 0
        txt_webreceived_file.Cols = 4
        If fas.FileExists(FileName) Then
            Call FileReadWrite(FileName, True, 3, "", "RA", SHIFT_arr, "", txt_webreceived_file, "", "", False, False, "update_msfgschemablock", False, Nothing)
            If txt_webreceived_file.Rows > 0 Then
                ' A trailing row with an empty form-name column is dropped, so the appended row
                ' follows the real data instead of a blank line.
                If Trim(txt_webreceived_file.TextMatrix(txt_webreceived_file.Rows - 1, 0)) = "" Then
                    txt_webreceived_file.Rows = txt_webreceived_file.Rows - 1
                End If
            End If
            For curpos = 0 To txt_webreceived_file.Rows - 1
                If UCase(Trim(txt_webreceived_file.TextMatrix(curpos, 0))) = UCase(Trim(FormName)) And Trim(txt_webreceived_file.TextMatrix(curpos, 1)) = Trim(ay) Then
                    txt_webreceived_file.TextMatrix(curpos, 2) = webreceived_value
                    ' The time is written with dots between the time parts, the form that
                    ' schemablockmsgfromtxt turns back into colons before parsing.
                    txt_webreceived_file.TextMatrix(curpos, 3) = Format(Now, "dd-MMM-yyyy hh.mm.ss tt")
                    found = False
                    Exit For
                End If
            Next
        End If
        If found Then
            ' AddItem grows Rows by one, so Rows - 1 addresses the row just added.
            txt_webreceived_file.AddItem("")
            txt_webreceived_file.TextMatrix(txt_webreceived_file.Rows - 1, 0) = FormName
            txt_webreceived_file.TextMatrix(txt_webreceived_file.Rows - 1, 1) = ay
            txt_webreceived_file.TextMatrix(txt_webreceived_file.Rows - 1, 2) = webreceived_value
            txt_webreceived_file.TextMatrix(txt_webreceived_file.Rows - 1, 3) = Format(Now, "dd-MMM-yyyy hh.mm.ss tt")
        End If
        ' The grid is passed to FileReadWrite in WA mode whether a row was updated or added, so
        ' the file's contents follow the grid's rows.
        Call FileReadWrite(FileName, True, 3, "", "WA", SHIFT_arr, "", txt_webreceived_file, "", "", False, False, "update_msfgschemablock2", False, Nothing)

        Exit Function

Errorhandle:
        
        msglog(Err.Description & Space(10) + "update_msfgschemablock", False, False)
        Exit Function
    End Function

End Module
