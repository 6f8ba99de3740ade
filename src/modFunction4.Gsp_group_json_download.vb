' Starts or finishes the download of GST return data for one grid row's JSON group, then imports
' it into the return's subtables. A request key, or a finished delete of all subtables, leads
' straight to merging (or reusing a recorded path) and importing. Otherwise the user may first
' confirm overwriting entered data. The GSP route then removes old child-row files, marks those
' rows for a new key, saves and sends a request. The web or paper-return route reuses a stored
' download or opens the online invoice request menu.
Option Strict Off
Option Explicit On

Imports AxwingridCAERPV1.Axwingrid
Imports ADODB
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.Runtime.InteropServices
Imports System.IO
Partial Module modFunction4

    ''' <summary>
    ''' row is the grid row being fetched and GroupRow the row whose column 35 holds the group's
    ''' stored download paths. returnpart selects which part of the special-string columns is read.
    ''' tryCount limits the hand-off into JSONREQ_ImportVAldtn to the first attempt.
    ''' </summary>
    Private Sub Gsp_group_json_download(ByVal FormName As String, ByVal isSaveType As Byte, ByVal FromChromeweb As Boolean, ByVal ackNo As String, ByVal Web_referenceid As String, ByVal web_status As String, ByVal Curtask As String, ByVal GST_DatFile As String, ByVal ereturnsetting_method As String, ByVal jsonfilepath As String, ByVal row As Integer, ByVal GroupRow As Integer, ByVal returnpart As Byte, ByVal msg_asked As Boolean, ByVal ReqUnqkey As String, ByVal tryCount As Byte, ByVal ShowInPaperReturn As Boolean, ByVal Get2APR As Boolean, ByVal GSTIN As String, ByVal ReqID As String, ByVal downloadwithoutrequestcase As Boolean, Optional ByVal MenuTag As String = "", Optional ByVal Is_qrtr As Boolean = False)
        ' Errors raised here, or passed up from called routines, jump to ErrHand.
        On Error GoTo ErrHand
        Dim alt_msgname As String, filestring As String, Filenamewithoutext As String, jsonimpfilepath As String, nameid() As String, nameidindex As Integer, nametemp As Integer, ObjFSO As Scripting.FileSystemObject
        Dim rowsrch As Integer, file_download_grp_string_array As String, path As String = "", jsonfilenames As String = ""
        Dim Import_From_File_Dt As String, WEB_REQ_DT_ORG As String, MsgboxValue As Byte
        Dim fullcenter_name As String, gsteinvtext As String, groupid_of_child As String
        Dim Jsonqetgrpid As String
        ObjFSO = New Scripting.FileSystemObject
        frmfbt.msfg1.Row = row
        ' The group id from column 27 of this row names the merge and import target, is matched
        ' against child rows' parent ids, and builds the online menu id further down.
        Jsonqetgrpid = Trim(getSpaceColSpecialStringValues(readwrite_GSTcomp("R", row, 27, "", ""), "JSONGRPID", returnpart))
        Dim async_flag As Byte

        ' async_flag becomes 1 only when this row has a JSONSPL value and the GSTR2 JSON status
        ' reads P. It then sends the fetch down the web branch even when the method is GSP.
        If Trim(getSpaceColSpecialStringValues(readwrite_GSTcomp("R", row, 27, "", ""), "JSONSPL", returnpart)) <> "" Then
            If UCase(Trim(SetAndGetGST_EreturnStatus("R", "GSTR2", "JSONSTATUS", , -1, "", Nothing, returnpart))) = "P" Then async_flag = 1
        End If

        ' A non-empty request key, or a finished delete of all subtables, means the data is
        ' already fetched and only needs merging and importing. No overwrite prompts are shown on
        ' this path.
        If ReqUnqkey <> "" Or UCase(getArgColVal("DEL_SUBTABLE_DONE", qrmp_del_allsubtable)) = "YES" Then
            Call GSTEreturnLog(GSTIN, ReqID, "json merge started", "Gsp_group_json_download", "-")

            If UCase(getArgColVal("DEL_SUBTABLE_DONE", qrmp_del_allsubtable)) = "YES" Then
                ' After a subtable delete, the JSON path was recorded alongside the delete flag,
                ' so no merge is done.
                jsonimpfilepath = getArgColVal("JSON_FILEPATH", qrmp_del_allsubtable)
            Else
                jsonimpfilepath = merge_downloaded_json_through_gsp(row, Jsonqetgrpid, ReqUnqkey, ShowInPaperReturn)
            End If
            Call GSTEreturnLog(GSTIN, ReqID, "json merge done", "Gsp_group_json_download", "-")
            ' An empty path means the merge produced nothing to import.
            If Trim(jsonimpfilepath) = "" Then Exit Sub

            ImportGSTAllSubtable_fromJson(row, Jsonqetgrpid, "", "WebDownAndImport", jsonimpfilepath, , , ShowInPaperReturn, Get2APR, , , , msg_asked)

        Else

            ' Overwrite warnings appear only for a normal, non-paper-return fetch that has not
            ' already asked and whose row already has subwindow data. A No answer ends the method
            ' before any request.
            If Not ShowInPaperReturn Then
                If Not msg_asked Then
                    If frmfbt.IsAnySubwindowEntered(row) Then
                        If UCase(Trim(FormName)) <> "GSTR9A" And UCase(Trim(FormName)) <> "GSTR9" And UCase(Trim(FormName)) <> "GSTR9C" Then
                            ' For GSTR2/GSTR2B from 2021, later years and January to March 2021
                            ' get the 2B-only wording and other 2021 months get the 2A/2B wording.
                            ' A stored import date switches to the message that shows it.
                            If ay_First_part >= 2021 AndAlso (UCase(Trim(FormName)) = "GSTR2" OrElse UCase(Trim(FormName)) = "GSTR2B") Then
                                ' The current month name, upper-cased from the main grid, tells
                                ' January to March 2021 apart from the rest of that year.
                                fullcenter_name = UCase(Trim(get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GetGSTCurMonth"))))
                                Import_From_File_Dt = Trim(getSpaceColSpecialStringValues(readwrite_GSTcomp("R", row, 35, "", ""), "JSONIMPDT", returnpart))
                                If (ay_First_part >= 2022) Or (ay_First_part = 2021 And (fullcenter_name = "JANUARY" Or fullcenter_name = "FEBRUARY" Or fullcenter_name = "MARCH")) Then
                                    If Trim(Import_From_File_Dt) = "" Then
                                        If MsgWelrezo("2473") = vbNo Then Exit Sub
                                    Else
                                        ' The stored import date, formatted with FullDateFormat,
                                        ' and the form label go in as a pipe-separated pair
                                        ' matching the key list importDate|Formname.
                                        If MsgWelrezo("3155", "importDate|Formname", VB6.Format(Import_From_File_Dt, FullDateFormat) & "|2B") = vbNo Then Exit Sub
                                    End If
                                Else
                                    If Trim(Import_From_File_Dt) = "" Then
                                        If MsgWelrezo("2194") = vbNo Then Exit Sub
                                    Else
                                        If MsgWelrezo("3155", "importDate|Formname", VB6.Format(Import_From_File_Dt, FullDateFormat) & "|2A/2B") = vbNo Then Exit Sub
                                    End If
                                End If
                            Else
                                ' GSTR3BCASH is fetched without the overwrite warning.
                                If FormName <> "GSTR3BCASH" Then
                                    If MsgWelrezo("1726") = vbNo Then Exit Sub
                                End If
                            End If
                        Else
                            ' For annual forms the warning appears only when no earlier download
                            ' path is stored on the group row. GSTR9 for 2018 keeps its path under
                            ' JSONDWNLOADPATH_NEW instead of JSONDWNLOADPATH, and the same key
                            ' split recurs below.
                            If (ay_First_part = 2018 And UCase(Trim(FormName)) = "GSTR9") Then
                                If Trim(getSpaceColSpecialStringValues(readwrite_GSTcomp("R", GroupRow, 35, "", ""), "JSONDWNLOADPATH_NEW", returnpart)) = "" Then
                                    If MsgWelrezo("1726") = vbNo Then Exit Sub
                                End If
                            Else
                                If Trim(getSpaceColSpecialStringValues(readwrite_GSTcomp("R", GroupRow, 35, "", ""), "JSONDWNLOADPATH", returnpart)) = "" Then
                                    If MsgWelrezo("1726") = vbNo Then Exit Sub
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            ' The GSP route runs only when no asynchronous GSTR2 fetch is pending.
            If ereturnsetting_method = "GSP" And async_flag = 0 Then
                For rowsrch = 0 To frmfbt.msfg1.Rows - 1
                    groupid_of_child = getSpaceColSpecialStringValues(frmfbt.msfg1.TextMatrix(rowsrch, 27), "PARENTGRPID", 3)

                    ' Wrapping both sides in slashes limits the match to whole ids. With
                    ' PARENTGRPID GSTR2/GSTR2B, the text /GSTR2/GSTR2B/ contains /GSTR2/, but a
                    ' group id GSTR finds no /GSTR/. The comparison ignores case.
                    If InStr(1, "/" & groupid_of_child & "/", "/" & Jsonqetgrpid & "/", vbTextCompare) > 0 Then
                        ' Only child rows in the same JSONSPL set as the current row are reset.
                        If Trim(getSpaceColSpecialStringValues(readwrite_GSTcomp("R", rowsrch, 27, "", ""), "JSONSPL", returnpart)) = Trim(getSpaceColSpecialStringValues(readwrite_GSTcomp("R", row, 27, "", ""), "JSONSPL", returnpart)) Then

                            gsteinvtext = readwrite_GSTcomp("R", rowsrch, 17, "", "")
                            ' Rows with empty column-17 text are left alone, so they neither lose
                            ' files nor get a GETUNQKEY mark.
                            If gsteinvtext <> "" Then
                                filestring = Search_And_GetJsonfile(path, jsonfilenames, rowsrch, False, 0)
                                ' Deletion runs only when the returned name list contains a comma
                                ' and a base name came back.
                                If InStr(1, jsonfilenames, ",", vbBinaryCompare) > 0 And filestring <> "" Then

                                    Filenamewithoutext = filestring
                                    nameid = Split(jsonfilenames, ",")

                                    If jsonfilenames = "" Then
                                        nameidindex = -1
                                    Else
                                        nameidindex = UBound(nameid)
                                    End If

                                    For nametemp = LBound(nameid) To nameidindex
                                        If Trim(nameid(nametemp)) <> "" Then
                                            ' Each list entry is appended to the returned base.
                                            ' Base r1 with list _a.json,_b.json, gives r1_a.json
                                            ' and r1_b.json, and the empty entry after the
                                            ' trailing comma is skipped by the Trim check.
                                            filestring = Filenamewithoutext & nameid(nametemp)
                                            If ObjFSO.FileExists(filestring) Then
                                                DeleteFileNew(filestring, "JSONREQ_ImportVAldtn")
                                            End If
                                        End If
                                    Next nametemp
                                End If

                                ' GETUNQKEY is written into column 35 of the child row, marking it
                                ' for a new request key.
                                Call readwrite_GSTcomp("W", rowsrch, 35, "GETUNQKEY", "", "", 0, , FormName)

                            End If

                        End If

                    End If

                Next rowsrch

                ' Saving happens after every matching child row has been reset and before
                ' GST_Getrequest is called.
                Call GSTSave()
                setflags_forfile_edit()

                display_chrome_automation_frame(True)
                ' On a successful request with tryCount 0, validation and import continue at once
                ' through JSONREQ_ImportVAldtn, which receives 1 as its try count. A call here
                ' with any nonzero tryCount skips this hand-off.
                If GST_Getrequest("", 0, 0, "", "", "", "", "", -1, "", returnpart, 0) = True Then
                    If tryCount = 0 Then
                        frmfbt.fragetimport.Visible = False
                        Call JSONREQ_ImportVAldtn(row, jsonfilepath, 0, isSaveType, FormName, Web_referenceid, web_status, Curtask, GST_DatFile, FromChromeweb, ackNo, 1, ShowInPaperReturn, Get2APR, , , , , msg_asked)
                        ObjFSO = Nothing
                        Exit Sub
                    End If
                End If
                ' Reached when the request fails or on a retry. The import frame is hidden either
                ' way.
                frmfbt.fragetimport.Visible = False
            ElseIf ereturnsetting_method = "WEB" Or async_flag = 1 Or ShowInPaperReturn = True Then
                ' A stored WEB_REQ_DT shows a web request was already made, so its data is
                ' downloaded using the original date from WEB_REQ_DT_ORG.
                ' downloadwithoutrequestcase forces the download even without one.
                Import_From_File_Dt = Trim(getSpaceColSpecialStringValues(readwrite_GSTcomp("R", row, 35, "", ""), "WEB_REQ_DT", returnpart))
                WEB_REQ_DT_ORG = Trim(getSpaceColSpecialStringValues(readwrite_GSTcomp("R", row, 35, "", ""), "WEB_REQ_DT_ORG", returnpart))
                If Trim(Import_From_File_Dt) <> "" Or downloadwithoutrequestcase = True Then
                    GSTR_Invoice_Dwnlod_Web("MENU", Jsonqetgrpid, "", ShowInPaperReturn, WEB_REQ_DT_ORG, Get2APR, downloadwithoutrequestcase, Is_qrtr)
                Else
                    If Not ShowInPaperReturn Then
                        ' Annual forms may reuse a file already downloaded for the group row
                        ' before a new request is raised.
                        If UCase(Trim(FormName)) = "GSTR9A" Or UCase(Trim(FormName)) = "GSTR9" Or UCase(Trim(FormName)) = "GSTR9C" Then
                            If UCase(Trim(FormName)) = "GSTR9" And ay_First_part = 2018 Then
                                file_download_grp_string_array = Trim(getSpaceColSpecialStringValues(readwrite_GSTcomp("R", GroupRow, 35, "", ""), "JSONDWNLOADPATH_NEW", returnpart))
                            Else
                                file_download_grp_string_array = Trim(getSpaceColSpecialStringValues(readwrite_GSTcomp("R", GroupRow, 35, "", ""), "JSONDWNLOADPATH", returnpart))
                            End If
                            If Trim(file_download_grp_string_array) <> "" Then
                                If ObjFSO.FileExists(file_download_grp_string_array) Then
                                    ' For GSTR9 from the GETDATAGSTN menu with a stored import
                                    ' date, message 2139 decides. No re-imports the stored file
                                    ' after an Excel export, Cancel stops, and Yes falls through
                                    ' to clear the path and request afresh. Without a stored date
                                    ' it also falls through.
                                    If Trim(FormName) = "GSTR9" And UCase(Trim(MenuTag)) = "GETDATAGSTN" Then
                                        Import_From_File_Dt = Trim(getSpaceColSpecialStringValues(readwrite_GSTcomp("R", row, 35, "", ""), "JSONIMPDT", returnpart))

                                        If Trim(Import_From_File_Dt) <> "" Then
                                            MsgboxValue = MsgWelrezo("2139", "DOWNLOAD_DATE", VB6.Format(Import_From_File_Dt, "dd-mmm-yyyy"))
                                            If MsgboxValue = vbNo Then
                                                alt_msgname = getSpaceColSpecialStringValues(frmfbt.msfg1.TextMatrix(GroupRow, 27), "SHOWXLXPORT", 0)
                                                ' The Excel export of the group row runs before the
                                                ' import replaces its subtable data.
                                                frmfbt.ExportFormatToExcel_GST(True, alt_msgname, False)
                                                Call ImportGSTAllSubtable_fromJson(GroupRow, Jsonqetgrpid, "", "WebDownAndImport", file_download_grp_string_array)
                                                Exit Sub
                                            ElseIf MsgboxValue = vbCancel Then
                                                Exit Sub
                                            End If
                                        End If
                                    Else
                                        ' Other annual cases ask message 1985. Yes exports and
                                        ' re-imports the stored file, and the method ends whatever
                                        ' the answer, so no new request is raised.
                                        If MsgWelrezo("1985") = vbYes Then
                                            alt_msgname = getSpaceColSpecialStringValues(frmfbt.msfg1.TextMatrix(GroupRow, 27), "SHOWXLXPORT", 0)
                                            frmfbt.ExportFormatToExcel_GST(True, alt_msgname, False)
                                            Call ImportGSTAllSubtable_fromJson(GroupRow, Jsonqetgrpid, "", "WebDownAndImport", file_download_grp_string_array)
                                        End If
                                        Exit Sub
                                    End If

                                End If
                            End If

                            ' Reached when no stored file is usable or a fresh request was chosen.
                            ' The path key is removed from the group row's column 35 so it no
                            ' longer points at the old file.
                            If UCase(Trim(FormName)) = "GSTR9" And ay_First_part = 2018 Then
                                frmfbt.msfg1.TextMatrix(GroupRow, 35) = RemoveSpaceColSpecialStringValues(frmfbt.msfg1.TextMatrix(GroupRow, 35), "JSONDWNLOADPATH_NEW")
                            Else
                                frmfbt.msfg1.TextMatrix(GroupRow, 35) = RemoveSpaceColSpecialStringValues(frmfbt.msfg1.TextMatrix(GroupRow, 35), "JSONDWNLOADPATH")
                            End If
                        End If
                        ' Opens the menu whose id is the upper-cased group id plus
                        ' _INVOICE_REQUEST, for example GSTR9_INVOICE_REQUEST. The group id is
                        ' passed between markers: $GSTFORMNAME%GSTR9$GSTFORMNAME%. Non-annual,
                        ' non-paper-return forms reach this call directly without any path check.
                        Call GST_OnlineMenuloginBasedonId(UCase(Trim(Jsonqetgrpid)) & "_INVOICE_REQUEST", "$GSTFORMNAME%" & Jsonqetgrpid & "$GSTFORMNAME%")
                    Else
                        If Get2APR = True Then
                            ' A GroupRow of 0 is replaced by the GSTR2 group row, whose download
                            ' path is read next.
                            If GroupRow = 0 Then GroupRow = GETRowNum_Group("GSTR2")
                            file_download_grp_string_array = Trim(getSpaceColSpecialStringValues(readwrite_GSTcomp("R", GroupRow, 35, "", ""), "JSONDWNLOADPATH", returnpart))
                            If Trim(file_download_grp_string_array) <> "" Then
                                If ObjFSO.FileExists(file_download_grp_string_array) Then
                                    ' The prompt is shown only when LAST_IMPORTED_DT holds a valid
                                    ' date. Otherwise a fresh request follows.
                                    Dim lastImportedDt As String = Trim(getSpaceColSpecialStringValues(readwrite_GSTcomp("R", GroupRow, 35, "", ""), "LAST_IMPORTED_DT", returnpart))
                                    If IsDate(lastImportedDt) Then
                                        MsgboxValue = MsgWelrezo("2077", "DATE_TIME", Format(CDate(lastImportedDt), "dd-MMM-yyyy hh:mm tt"))
                                    End If
                                    ' Yes imports the stored file with ShowInPaperReturn and
                                    ' Get2APR both True, and Cancel stops. No, or no prompt,
                                    ' continues to a new request.
                                    If MsgboxValue = vbYes Then
                                        Call ImportGSTAllSubtable_fromJson(GroupRow, "GSTR2", "", "WebDownAndImport", Trim(file_download_grp_string_array), , , True, True)
                                        Exit Sub
                                    ElseIf MsgboxValue = vbCancel Then
                                        Exit Sub
                                    End If
                                End If
                            End If
                            ' Paper-return requests add $SHOWINPAPERRETURN%YES$SHOWINPAPERRETURN%,
                            ' and this Get2APR case also adds $GETPRGSTR2A%YES$GETPRGSTR2A%, in
                            ' the same marker format as the form name.
                            Call GST_OnlineMenuloginBasedonId(UCase(Trim(Jsonqetgrpid)) & "_INVOICE_REQUEST", "$GSTFORMNAME%" & Jsonqetgrpid & "$GSTFORMNAME%" & "$SHOWINPAPERRETURN%" & "YES" & "$SHOWINPAPERRETURN%" & "$GETPRGSTR2A%" & "YES" & "$GETPRGSTR2A%")
                        Else
                            Call GST_OnlineMenuloginBasedonId(UCase(Trim(Jsonqetgrpid)) & "_INVOICE_REQUEST", "$GSTFORMNAME%" & Jsonqetgrpid & "$GSTFORMNAME%" & "$SHOWINPAPERRETURN%" & "YES" & "$SHOWINPAPERRETURN%")
                        End If
                    End If
                End If
            End If
        End If
        ObjFSO = Nothing
        Exit Sub

' The error path hides the import frame that the GSP route may have left visible and logs the
' error text with this method's name. Nothing is rethrown, so callers see a normal return.
ErrHand:
        frmfbt.fragetimport.Visible = False
        Call msglog(Err.Description & Space(10) & "Gsp_group_json_download", False, True)
    End Sub

End Module
