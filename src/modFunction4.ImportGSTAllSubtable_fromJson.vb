' Imports downloaded GST return JSON into the subtable rows that belong to one parent group row of
' the frmfbt.msfg1 grid. First it works out mode flags from CalledFor and prepares hidden helper
' grids plus a temporary MsfgInter item, clearing existing subtables first for some modes. It then
' scans down from Parent_row for rows whose PARENTGRPID list holds GrpID and whose JSONSPL value
' equals the parent's, and passes the first such row to importGSTRSubtable_FromJson. Afterwards it
' removes leftover subtables, moves the JSON file to the imported folder or builds a paper return,
' writes timestamps and pending state into column 35, and shows a result message. The helper grids
' and the MsfgInter item are released on the early exits, at the end and in the error handler
' whenever they were created.
Partial Module modFunction4

    ''' <summary>
    ''' GrpID is a group id such as "GSTR3B", and most branches reduce it to GrpNo by removing
    ''' "GSTR" ("GSTR3B" gives "3B"). JsonPath is the file that gets imported. isDownladPending and
    ''' isQRMP are ByRef and can be set here for the caller. ShowInPaperReturn True collects file
    ''' paths for a paper return instead of importing into the grid.
    ''' </summary>
    Public Sub ImportGSTAllSubtable_fromJson(ByVal Parent_row As Integer, ByVal GrpID As String, ByVal ReqUnqkey As String, ByVal CalledFor As String, Optional ByRef JsonPath As String = "", Optional ByRef isDownladPending As Boolean = False, Optional ByRef tryCount As Byte = 0, Optional ByRef ShowInPaperReturn As Boolean = False, Optional ByRef Get2APR As Boolean = False, Optional ByRef Avoid_msg As Boolean = False, Optional ByRef gstr4a_annual_xl_report As Boolean = False, Optional ByVal nildatajson_periods As String = "", Optional ByRef isQRMP As Boolean = False, Optional ByVal is_gstr2b_qtly_import As Boolean = False, Optional ByVal montharr() As String = Nothing)
        ' Any runtime error jumps to ErrorHandler, which logs it and undoes the grid and progress
        ' state set up here.
        On Error GoTo ErrorHandler

        Dim str_subtable As String
        Dim JsonPathMTD As String = ""
        Dim GrpNo As String = ""
        Dim ErrorString As String = ""
        Dim fs As Scripting.FileSystemObject
        Dim subrowpos As Integer
        Dim sgstrid As String
        Dim single_subtable As String
        Dim rowstr As Integer
        Dim i As Integer
        Dim pos As Integer
        Dim s As Boolean
        Dim flag As Boolean
        Dim strSublineevalution As Boolean
        Dim imported_subtables As String = ""
        Dim getall_val As String = ""
        Dim flagpe As Boolean
        ' Upper-cased row-id prefixes that the "P*" mode accepts. The one-element default keeps
        ' LBound/UBound valid before the mode is known.
        Dim parentunderlines() As String = {""}
        Dim month_text As String = ""
        Dim highest_imp_date As String
        Dim delimiters() As String
        Dim subStartIndex As Integer
        Dim boot As String
        Dim SaveWinIndex As Byte = 0
        Dim delete_allsubtables As Boolean
        Dim delete_allsubtables_val As String
        Dim del_all_sub_jsonpath As Boolean
        Dim JsonPath_Del As String
        Dim getunqkey_val As String
        Dim respdt As String
        Dim resptym As String
        Dim imp_subtable As Boolean
        Dim ay_2021_jul_onwards As Boolean = False
        Dim load_data As Boolean
        Dim monthval() As String
        Dim is_latest_month_imp As Boolean
        ' Used as a 0/1 flag so JSONIMPDT is written to the parent row only once, at 164, 366 or
        ' 483.
        Dim is_last_parent_imported As Byte
        ' Part index of GrpID inside the row's PARENTGRPID list. It stays 0 until the scan sets
        ' it, so writes made before the scan use part 0.
        Dim RowPartID As Byte
        Dim out_val1 As String
        Dim errmsg_latestregmonth As String
        Dim is_currmonthselected As Boolean = False
        Dim cur_month As String
        Dim RowNum As Integer

        respdt = ""
        resptym = ""
        errmsg_latestregmonth = ""
        monthval = Nothing

        ' Only grid imports need the hidden grids. The new MsfgInter item is appended at UBound+1,
        ' and its index subrowpos is passed to the importer and later used to unload exactly this
        ' item.
        If ShowInPaperReturn = False Then
            frmmain.Msfg_JSONFILEDATA = New winhidegrid
            frmmain.msfg_importedSWDAta = New winhidegrid

            subrowpos = frmmain.MsfgInter.UBound + 1
            frmmain.MsfgInter.Load(subrowpos)
            frmmain.MsfgInter.Item(subrowpos).Name = getArrayGridname(frmmain.MsfgInter.Item(subrowpos).Name, subrowpos)
            frmmain.MsfgInter.Item(subrowpos).Rows = 0
            frmmain.MsfgInter.Item(subrowpos).Cols = 4
            frmmain.msfg_importedSWDAta.Rows = 0
            frmmain.msfg_importedSWDAta.Cols = 2
        End If


        ' The "PE" and "P*" tests are not trimmed, while the later CalledFor tests are. "PE" sets
        ' flagpe, and "P*" sets load_data and limits which rows are imported.
        If UCase(CalledFor) = "PE" Then
            flagpe = True
        ElseIf UCase(CalledFor) = "P*" Then
            load_data = True
            ' The text comparison ignores case, so "gstr1" and "GSTR1" both give "1".
            GrpNo = Replace(GrpID, "GSTR", "", , , CompareMethod.Text)
            ' In load_data mode, a row is imported only when its column 17 id contains one of
            ' these names followed by "+".
            parentunderlines = "GSTR1_B2B,GSTR1_Export_NonRecon".Split(","c)
            For i = LBound(parentunderlines) To UBound(parentunderlines)
                parentunderlines(i) = parentunderlines(i).Trim.ToUpper
            Next
        ElseIf UCase(Trim(CalledFor)) = "BROWSEANDIMPORT" Then
            delete_allsubtables = True
            If UCase(Trim(GrpID)) = "GSTR3B" Then
                ' For a GSTR3B browse import, a QRMP result here sends the 3B block below down the
                ' three-month deletion path.
                If is_currmonth_selectd_forQRMP("", True, False) Then
                    isQRMP = True
                End If
            End If

        ElseIf UCase(Trim(CalledFor)) = "WEBDOWNANDIMPORT" Or UCase(Trim(CalledFor)) = "BROWSEIMPORT_MSWORD" Or UCase(Trim(CalledFor)) = "IMPORT_GSTR9C_DATA_FROM_PY_JSON" Then
            GrpNo = Replace(GrpID, "GSTR", "", , , CompareMethod.Text)
        End If

        Call SetDesignForJsonImport(ShowInPaperReturn)
        fs = New Scripting.FileSystemObject

        If ShowInPaperReturn = False Then

            If delete_allsubtables = True Then
                filemodule.importall = xlFilterNoFill
                GrpNo = Replace(GrpID, "GSTR", "", , , CompareMethod.Text)
                ' GSTR2 is not wiped here. Its stale rows are handled by delete_remaing_subtable
                ' at 268, and del_all_sub_jsonpath True stops that later call for the groups wiped
                ' now.
                If GrpNo <> "2" Then
                    Call gst_delete_all_subtables(frmfbt.msfg1, GrpNo, True, True)
                    del_all_sub_jsonpath = True
                End If
            Else
                filemodule.importall = 11

                If flagpe = True Or load_data = True Then
                    GrpNo = Replace(GrpID, "GSTR", "", , , CompareMethod.Text)
                End If

            End If

            'For GSTR3B this part is isolated here from the above code.
            'Here, while live-import we are not sending true to delete_allsubtables. So, while live-import the above Call gst_delete_all_subtables is not executed.

            If GrpNo = "3B" And flagpe = False And load_data = False Then
                delete_allsubtables_val = "DEL_SUBTABLE_DONE"
                If UCase(getArgColVal(delete_allsubtables_val, qrmp_del_allsubtable)) <> "YES" Then
                    If is_gst_return_completed(GrpNo, True) Then
                        is_latest_month_imp = True
                    End If

                    ' The QRMP path deletes three months of subtables and then sets the global
                    ' marker with YES and the JSON path. It re-runs the GSTR3B GETDATAGSTN menu
                    ' action, so any check made during that action finds YES and skips deletion.
                    ' Afterwards it clears the marker, releases the grids and exits without
                    ' importing in this call.
                    If isQRMP Then
                        delete_QRMP_3months_allsubtable(GrpNo, is_latest_month_imp)
                        qrmp_del_allsubtable = "#DEL_SUBTABLE_DONE$YES|#JSON_FILEPATH$" & JsonPath & "|"
                        mnuGSTRereturnArr_Click_Event("GSTR" & GrpNo, "GETDATAGSTN", "", False)
                        qrmp_del_allsubtable = ""
                        frmmain.MsfgInter.Unload(subrowpos)
                        frmmain.Msfg_JSONFILEDATA = Nothing
                        frmmain.msfg_importedSWDAta = Nothing
                        Exit Sub
                    Else
                        ' The first flag passed to gst_delete_all_subtables depends only on
                        ' whether is_gst_return_completed returned True.
                        If is_latest_month_imp = True Then
                            Call gst_delete_all_subtables(frmfbt.msfg1, GrpNo, False, False)
                        Else
                            Call gst_delete_all_subtables(frmfbt.msfg1, GrpNo, True, False)
                        End If

                    End If
                End If
                ' The marker is cleared and del_all_sub_jsonpath is set on every 3B path that gets
                ' here, so delete_remaing_subtable never runs for this group.
                qrmp_del_allsubtable = ""
                del_all_sub_jsonpath = True

            Else
                ' For other groups except 3BCASH, a web-download import wipes all subtables only
                ' when is_gst_return_completed is true.
                If GrpNo <> "3BCASH" Then
                    If UCase(Trim(CalledFor)) = "WEBDOWNANDIMPORT" Then
                        GrpNo = Replace(GrpID, "GSTR", "", , , CompareMethod.Text)
                        If is_gst_return_completed(GrpNo, True) Then
                            Call gst_delete_all_subtables(frmfbt.msfg1, GrpNo, False, False)
                            del_all_sub_jsonpath = True
                        End If
                    End If
                End If
            End If

        End If
        ' For GSTR2 under GSTANNUAL from AY 2021 onward, the response date and time are read from
        ' the JSON and stamped into JSONIMPDT before the scan. respdt is still empty at this
        ' point, so the stamp always happens in grid mode.
        If filemodule.ay_First_part >= 2021 Then
            If GrpID = "GSTR2" Then
                If UCase(Trim(filemodule.special_sw_name)) = "GSTANNUAL" Then

                    If ShowInPaperReturn = False Then
                        If Trim(respdt) = "" Then
                            respdt = ReadJsonFile_TagValue(JsonPath, """Respdate"":", True, False, False)
                            resptym = ReadJsonFile_TagValue(JsonPath, """resptime"":", True, False, False)
                            frmfbt.msfg1.set_TextMatrix(Parent_row, 35, SetSpaceColSpecialStringValues(frmfbt.msfg1.get_TextMatrix(Parent_row, 35), "JSONIMPDT", respdt & " " & resptym, RowPartID))

                            is_last_parent_imported = 1
                        End If
                    End If

                End If
            End If
        End If

        ' The scan covers every row from the parent row to the end of the grid. Rows of other
        ' groups are skipped by the PARENTGRPID test.
        For rowstr = Parent_row To frmfbt.msfg1.Rows - 1

            str_subtable = getSpaceColSpecialStringValues(frmfbt.msfg1.get_TextMatrix(rowstr, 27), "PARENTGRPID", 3)

            ' Both sides are wrapped in slashes so only whole ids match. For example "/GSTR2/" is
            ' not found in "/GSTR2B/GSTR3B/", but "/GSTR2B/" is. The comparison ignores case.
            If InStr(1, "/" & str_subtable & "/", "/" & GrpID & "/", CompareMethod.Text) > 0 Then

                RowPartID = return_part_value(str_subtable, GrpID)

                boot = Trim(getSpaceColSpecialStringValues(readwrite_GSTcomp("R", rowstr, 27, "", "", "", 0, Nothing, ""), "JSONSPL", RowPartID))

                ' The row must share the parent's JSONSPL value for the same part. The parent row
                ' passes this test against itself whenever its own PARENTGRPID holds GrpID.
                If boot = Trim(getSpaceColSpecialStringValues(readwrite_GSTcomp("R", Parent_row, 27, "", "", "", 0, Nothing, ""), "JSONSPL", RowPartID)) Then
                    sgstrid = frmfbt.msfg1.get_TextMatrix(rowstr, 17)
                    single_subtable = frmfbt.msfg1.get_TextMatrix(rowstr, 8)
                    ' Column 17 holds the row id checked against parentunderlines, and column 8
                    ' holds the subtable name given to the importer. Rows with no id are never
                    ' imported.
                    If sgstrid <> "" Then
                        If load_data Then
                            strSublineevalution = False
                            For i = LBound(parentunderlines) To UBound(parentunderlines)
                                If sgstrid.Trim.ToUpper.Contains(parentunderlines(i) & "+") Then
                                    strSublineevalution = True
                                    Exit For
                                End If
                            Next
                        Else
                            strSublineevalution = True
                        End If

                        If strSublineevalution Then
                            ' flag turns True once JsonPath is non-empty and is never reset. With
                            ' an empty JsonPath nothing is imported and s stays False.
                            If JsonPath <> "" Then
                                JsonPathMTD = JsonPath
                                flag = True
                            End If
                            If flag = True Then
                                If fs.FileExists(JsonPathMTD) = True Then
                                    ' s becomes True after the first matching row whose file
                                    ' exists. The next such row hits Exit For, so each call
                                    ' imports or collects one row at most.
                                    If s = False Then
                                        If ShowInPaperReturn = False Then
                                            ' The grid cursor and the global colsel/rowsel are
                                            ' moved to column 1 of this row just before the import
                                            ' call.
                                            frmfbt.msfg1.Row = rowstr
                                            frmfbt.msfg1.Col = 1
                                            colsel = frmfbt.msfg1.Col
                                            rowsel = frmfbt.msfg1.Row

                                            ' str_subtable is reused as the importer's output
                                            ' text. It is cleared so that any text found after the
                                            ' call comes only from this import.
                                            str_subtable = ""

                                            ' imp_subtable, month_text and ay_2021_jul_onwards are
                                            ' not assigned anywhere else here. Any non-default
                                            ' value they hold later therefore arrives through this
                                            ' call.
                                            importGSTRSubtable_FromJson(single_subtable, False, GrpNo, JsonPathMTD, str_subtable, frmmain.msfg_importedSWDAta, flagpe, False, frmmain.MsfgInter.Item(subrowpos), "", CalledFor, imp_subtable, month_text, is_gstr2b_qtly_import, load_data, ay_2021_jul_onwards)

                                            ' When imp_subtable comes back True, the whole import
                                            ' is abandoned. Progress is hidden, importall is reset
                                            ' and the grids are released, with no
                                            ' leftover-subtable cleanup and no message.
                                            If imp_subtable = True Then
                                                frmfbt.fraprogress.Visible = False
                                                filemodule.importall = 0
                                                frmmain.MsfgInter.Unload(subrowpos)
                                                frmmain.Msfg_JSONFILEDATA = Nothing
                                                frmmain.msfg_importedSWDAta = Nothing
                                                Exit Sub
                                            End If

                                            s = True
                                            If str_subtable <> "" Then
                                                ' "No Invoices found" replies are not treated as
                                                ' errors. Other replies are added once each as
                                                ' "caption - message", with & in the caption
                                                ' doubled. For example, caption "B2B & CDN" with
                                                ' reply "X" adds "B2B && CDN - X".
                                                If InStr(1, str_subtable, "No Invoices found", CompareMethod.Text) = 0 Then
                                                    If InStr(1, ErrorString, Replace(Trim(frmfbt.msfg1.get_TextMatrix(rowstr, 1)), "&", "&&") & " - " & str_subtable, CompareMethod.Text) = 0 Then
                                                        ErrorString = ErrorString & vbCrLf & Replace(Trim(frmfbt.msfg1.get_TextMatrix(rowstr, 1)), "&", "&&") & " - "
                                                        ErrorString = ErrorString & str_subtable
                                                    End If
                                                End If
                                            End If
                                        Else
                                            ' In paper-return mode the file is not imported here.
                                            ' Its path is added to a "|"-separated list that is
                                            ' used after the scan.
                                            If Trim(imported_subtables) = "" Then
                                                imported_subtables = JsonPathMTD
                                            Else
                                                imported_subtables = imported_subtables & "|" & JsonPathMTD
                                            End If
                                            s = True
                                        End If
                                    Else
                                        Exit For
                                    End If

                                    ' The response date and time are taken from the first file
                                    ' that was used, because later rows end the loop.
                                    If Trim(respdt) = "" Then
                                        respdt = ReadJsonFile_TagValue(JsonPathMTD, """Respdate"":", True, False, False)
                                        resptym = ReadJsonFile_TagValue(JsonPathMTD, """resptime"":", True, False, False)
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            If rowstr >= frmfbt.msfg1.Rows - 1 Then Exit For
        Next

        ' This cleanup applies only to normal imports that did not already wipe all subtables. For
        ' 2, 2B and 3BCASH, only a GSTR2 browse import runs it, and SaveWinIndex then holds
        ' xlFilterNoFill so the Reconcile caption step at 448 is skipped.
        If flagpe = False And load_data = False Then
            If ShowInPaperReturn = False Then
                If del_all_sub_jsonpath = False Then
                    If UCase(Trim(GrpNo)) <> "2" And UCase(Trim(GrpNo)) <> "2B" And UCase(Trim(GrpNo)) <> "3BCASH" Then
                        delete_remaing_subtable(month_text, Parent_row, GrpID, "")
                    Else
                        If filemodule.importall = xlFilterNoFill And GrpNo = "2" Then
                            delete_remaing_subtable(month_text, Parent_row, GrpID, GrpNo)
                            SaveWinIndex = filemodule.importall
                        End If
                    End If
                End If
            End If
        End If

        filemodule.importall = 0
        frmfbt.fraprogress.Visible = False

        ' GrpNo "2A" is mapped to "2" for the file name. For an AssYear of the form "2023-2024",
        ' Mid(3,2) gives "23" and Mid(8,2) gives "24", so GSTR3B produces
        ' "Form_GSTR3B_GET3B_2324.DAT".
        If ShowInPaperReturn = True Then

            If Trim(imported_subtables) <> "" Then
                If UCase(GrpNo) = "2A" Then
                    GrpNo = "2"
                End If

                If Get2APR Then
                    JsonPath_Del = "Form_GSTR2A_GET2A_" & Mid(filemodule.AssYear, 3, 2) & Mid(filemodule.AssYear, 8, 2) & ".DAT"
                ElseIf gstr4a_annual_xl_report Then
                    JsonPath_Del = "Form_GSTR4A_GET4A_" & Mid(filemodule.AssYear, 3, 2) & Mid(filemodule.AssYear, 8, 2) & ".DAT"
                Else
                    JsonPath_Del = "Form_GSTR" & GrpNo & "_GET" & GrpNo & "_" & Mid(filemodule.AssYear, 3, 2) & Mid(filemodule.AssYear, 8, 2) & ".DAT"
                End If

                If gstr4a_annual_xl_report Then
                    Call GeneratePaperRetrunForJSON("FORMGSTR4A", imported_subtables, JsonPath_Del, "", "", True, gstr4a_annual_xl_report, nildatajson_periods, "", "", False)
                Else
                    ' GSTR3B uses the "summary" form name, passed both as the first and as a later
                    ' argument. The GSTR4A annual report passes its own flag and the nil-data
                    ' periods.
                    If GrpNo = "3B" Then
                        Call GeneratePaperRetrunForJSON("FORMGSTR" & GrpNo & "summary", imported_subtables, JsonPath_Del, "", "", True, False, "", "", "FORMGSTR" & GrpNo & "summary", True)
                    Else
                        Call GeneratePaperRetrunForJSON("FORMGSTR" & GrpNo, imported_subtables, JsonPath_Del, "", "", True, False, "", "", "", False)
                    End If
                End If

                ' Split returns one element even for an empty string, so subStartIndex -1 is what
                ' makes the loop run zero times in that case.
                delimiters = Split(imported_subtables, "|")
                If imported_subtables = "" Then
                    subStartIndex = -1
                Else
                    subStartIndex = UBound(delimiters)
                End If

                For rowstr = LBound(delimiters) To subStartIndex

                    ' Each collected JSON file is moved once its paper return has been generated.
                    Call MoveToImportedFldr(delimiters(rowstr), False, False)

                Next
            End If
        Else
            ' In grid mode the hidden grids are released here. The MsfgInter item is unloaded
            ' later, at 500 or 507.
            frmmain.Msfg_JSONFILEDATA = Nothing
            frmmain.msfg_importedSWDAta = Nothing
        End If

        ' PE and web-download imports move the used JSON file. GSTR2B under GSTANNUAL passes True
        ' as the third argument.
        If flagpe = True Or UCase(Trim(CalledFor)) = "WEBDOWNANDIMPORT" Then
            If GrpID = "GSTR2B" And UCase(Trim(filemodule.special_sw_name)) = "GSTANNUAL" Then
                Call MoveToImportedFldr(JsonPathMTD, False, True)
            Else
                Call MoveToImportedFldr(JsonPathMTD, False, False)
            End If
        End If

        ' s True means a matching row with an existing file was found and handled.
        If s = True Then

            isDownladPending = False
            If flag = False Then
                For rowstr = Parent_row To frmfbt.msfg1.Rows - 1

                    str_subtable = getSpaceColSpecialStringValues(frmfbt.msfg1.get_TextMatrix(rowstr, 27), "PARENTGRPID", 3)

                    If InStr(1, "/" & str_subtable & "/", "/" & GrpID & "/", CompareMethod.Text) > 0 Then

                        RowPartID = return_part_value(str_subtable, GrpID)

                        boot = Trim(getSpaceColSpecialStringValues(readwrite_GSTcomp("R", rowstr, 27, "", "", "", 0, Nothing, ""), "JSONSPL", RowPartID))

                        If boot = Trim(getSpaceColSpecialStringValues(readwrite_GSTcomp("R", Parent_row, 27, "", "", "", 0, Nothing, ""), "JSONSPL", RowPartID)) Then
                            getunqkey_val = Trim(getSpaceColSpecialStringValues(frmfbt.msfg1.get_TextMatrix(rowstr, 35), "GETUNQKEY", RowPartID))
                            If getunqkey_val <> "" Then
                                isDownladPending = True
                                Exit For
                            End If
                        End If
                    End If
                Next
                If isDownladPending = False Then
                    frmfbt.msfg1.set_TextMatrix(Parent_row, 35, SetSpaceColSpecialStringValues(frmfbt.msfg1.get_TextMatrix(Parent_row, 35), "GETUNQKEY", "", RowPartID))
                End If
            End If

            ' Result messages are shown only for normal imports with no download pending. Any
            ' collected error text goes to message 1646 instead of the success messages.
            If flagpe = False And load_data = False And isDownladPending = False Then
                If ErrorString = "" Then
                    If CalledFor = "IMPORT_GSTR9C_DATA_FROM_PY_JSON" Then
                        Call MsgWelrezo("2087", "", "", "")
                    Else
                        ' For annual-software GSTR2B, each month in montharr has its "#Month$"
                        ' entry in the GETALL value (frmmain.msfg1 row 7, col 31) rewritten. An
                        ' old value "A,B,C" becomes "IMPORTED,<now as dd-MMM-yyyy hh:mm:ss>,C".
                        ' The old value needs at least three comma fields, otherwise indexing
                        ' monthval(2) raises an error and control goes to ErrorHandler.
                        If GrpID = "GSTR2B" Then
                            If UCase(Trim(filemodule.special_sw_name)) = "GSTANNUAL" Then
                                If ShowInPaperReturn = False Then
                                    frmfbt.msfg1.set_TextMatrix(Parent_row, 35, SetSpaceColSpecialStringValues(frmfbt.msfg1.get_TextMatrix(Parent_row, 35), "JSONIMPDT", respdt & " " & resptym, RowPartID))
                                    is_last_parent_imported = 1
                                    getall_val = getSpaceColSpecialStringValues(frmmain.msfg1.get_TextMatrix(7, 31), UCase(Trim(GrpID)) & "GETALL", 0)
                                    If IsNothing(montharr) = False Then

                                        For pos = LBound(montharr) To UBound(montharr)
                                            out_val1 = Trim(GetOrSetArgValue(getall_val, "#" & montharr(pos) & "$", "|", "", False, ""))
                                            monthval = Split(out_val1, ",")
                                            getall_val = GetOrSetArgValue(getall_val, "#" & montharr(pos) & "$", "|", "", True, "IMPORTED," & Format(Now(), "dd-MMM-yyyy hh:mm:ss") & "," & monthval(2))
                                        Next
                                        frmmain.msfg1.set_TextMatrix(7, 31, SetSpaceColSpecialStringValues(frmmain.msfg1.get_TextMatrix(7, 31), UCase(Trim(GrpID)) & "GETALL", getall_val, 0))
                                        ' The highest imported month gets a year. January to March
                                        ' use Mid(AssYear, 6), and other months use ay_First_part.
                                        ' For "2023-2024", "FEBRUARY" becomes "FEBRUARY-2024" and
                                        ' "APRIL" becomes "APRIL-2023". The parent row's formulas
                                        ' are then recalculated if frmfbt is open.
                                        highest_imp_date = GetMonthBasedOnstage(GrpID, "HIGHESTMONTH")
                                        If Trim(highest_imp_date) <> "" Then
                                            If UCase(highest_imp_date) = "JANUARY" Or UCase(highest_imp_date) = "FEBRUARY" Or UCase(highest_imp_date) = "MARCH" Then
                                                highest_imp_date = highest_imp_date & "-" & Mid(filemodule.AssYear, 6)
                                            Else
                                                highest_imp_date = highest_imp_date & "-" & filemodule.ay_First_part
                                            End If
                                            frmfbt.msfg1.set_TextMatrix(Parent_row, 35, SetSpaceColSpecialStringValues(frmfbt.msfg1.get_TextMatrix(Parent_row, 35), "HIGHESTIMPDTMONTH", highest_imp_date, 0))
                                            If IsFormLoaded("frmfbt", "") Then
                                                processformula(frmfbt.msfg1, Parent_row, False, False, False, False, False, False, "", 0)
                                            End If
                                        End If
                                        'To remove styles while import
                                        If Trim(getSpaceColSpecialStringValues(Trim(frmfbt.msfg1.get_TextMatrix(GETRowNum_Group(UCase(Trim(GrpID)), Nothing, "", Nothing), 35)), "DLTD_SW_AFT_IMP", 0)) <> "" Then
                                            frmfbt.msfg1.set_TextMatrix(GETRowNum_Group(UCase(Trim(GrpID)), Nothing, "", Nothing), 35, SetSpaceColSpecialStringValues(Trim(frmfbt.msfg1.get_TextMatrix(GETRowNum_Group(UCase(Trim(GrpID)), Nothing, "", Nothing), 35)), "DLTD_SW_AFT_IMP", "", 0))
                                        End If
                                    End If

                                    ' The data is saved before the NORECORD check. If
                                    ' GetMonthBasedOnstage names a month, message 3072 reports
                                    ' that month instead of the plain success message.
                                    Call GSTSave()
                                    If InStr(getall_val, "NORECORD", CompareMethod.Text) > 0 Then
                                        errmsg_latestregmonth = GetMonthBasedOnstage(GrpID, "NORECORD")
                                        If Trim(errmsg_latestregmonth) <> "" Then
                                            is_currmonthselected = True
                                        End If
                                    End If
                                End If
                            End If
                        End If

                        If ShowInPaperReturn = False Then
                            If Avoid_msg = False Then
                                If delete_allsubtables = True Then
                                    ' Message 3208 is used for GSTR1 from AY 2024 onward when the
                                    ' import set ay_2021_jul_onwards. Otherwise browse imports get
                                    ' 2445.
                                    If filemodule.ay_First_part >= 2024 And UCase(GrpID) = "GSTR1" And ay_2021_jul_onwards = True Then
                                        Call MsgWelrezo("3208", "", "", "")
                                    Else
                                        Call MsgWelrezo("2445", "", "", "")
                                    End If
                                Else

                                    ' This applies to GSTR1 outside the annual software, when the
                                    ' upload method is not GSP. For AY 2021 onward, or January to
                                    ' March in AY 2020, the GSTR3B checkbox is ticked if the
                                    ' current month is selected for QRMP.
                                    If UCase(Trim(GST_EretrunUploadMethod("", False))) <> "GSP" Then

                                        If UCase(GrpID) = "GSTR1" And (Not filemodule.special_sw_name = "GSTANNUAL") Then
                                            cur_month = UCase(Trim(get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GetGSTCurMonth", ""))))
                                            If filemodule.ay_First_part >= 2021 Or (filemodule.ay_First_part = 2020 And (cur_month = "JANUARY" Or cur_month = "FEBRUARY" Or cur_month = "MARCH")) Then
                                                If is_currmonth_selectd_forQRMP(cur_month, False, False) Then
                                                    gstr3b_iffchekbox_tick()
                                                End If
                                            End If
                                        End If
                                    End If

                                    If filemodule.ay_First_part >= 2024 And UCase(GrpID) = "GSTR1" AndAlso ay_2021_jul_onwards = True Then
                                        Call MsgWelrezo("3208", "", "", "")
                                    Else

                                        If is_currmonthselected Then
                                            Call MsgWelrezo("3072", "NoRecondMonth", errmsg_latestregmonth, "")

                                        Else
                                            Call MsgWelrezo("1645", "", "", "")
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                Else
                    Call MsgWelrezo("1646", "errostr", ErrorString, "")

                End If
                ' For GSTR2, or for GSTR2B from AY 2021 onward, column 4 of the group row gets an
                ' action caption. Under GSTANNUAL it is set only when the formula caption is
                ' "GSTR-9/9C". Otherwise an available SAVE menu item gives "Reconcile/e-Return
                ' Upload", and failing that an available RECONCILE item gives "Reconcile".
                If ShowInPaperReturn = False Then
                    If SaveWinIndex <> xlFilterNoFill Then
                        If UCase(Trim(GrpID)) = "GSTR2" Or (UCase(Trim(GrpID)) = "GSTR2B" And filemodule.ay_First_part >= 2021) Then

                            RowNum = GETRowNum_Group(GrpID, Nothing, "", Nothing)
                            If RowNum >= 0 Then
                                If UCase(Trim(filemodule.special_sw_name)) = "GSTANNUAL" Then
                                    If get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GC_GSTR9_9A_CAPTION", "")) = "GSTR-9/9C" Then
                                        frmfbt.msfg1.set_TextMatrix(RowNum, 4, "Reconcile")
                                    End If
                                Else
                                    If frmmain.mnusubGstForms.Item(menu_index(frmmain.mnusubGstForms, "GSTR2_ERET_WEB")).Available Then
                                        If frmmain.mnuGSTR2ereturnArr.Item(menu_index(frmmain.mnuGSTR2ereturnArr, "SAVE")).Available = True Then
                                            frmfbt.msfg1.set_TextMatrix(RowNum, 4, "Reconcile/e-Return Upload")
                                        Else
                                            If frmmain.mnuGSTR2ereturnArr.Item(menu_index(frmmain.mnuGSTR2ereturnArr, "RECONCILE")).Available Then
                                                frmfbt.msfg1.set_TextMatrix(RowNum, 4, "Reconcile")
                                            End If
                                        End If
                                    End If
                                End If
                            End If

                        End If
                    End If
                End If
            Else

                ' For PE or P* imports, or when a download is still pending, only collected errors
                ' are reported.
                If Trim(ErrorString) <> "" Then
                    Call MsgWelrezo("1646", "errostr", ErrorString, "")
                End If

            End If

            ' JSONIMPDT is stamped here unless 164 or 366 already did it. For GSTR9, 9A and 9C the
            ' file's path is also stored once, with \Downloaded\ changed to \Imported\ (for
            ' example ...\Downloaded\a.json becomes ...\Imported\a.json). AY 2018 GSTR9 stores it
            ' under the _NEW key.
            If Trim(respdt) <> "" Then
                If is_last_parent_imported = 0 Then
                    frmfbt.msfg1.set_TextMatrix(Parent_row, 35, SetSpaceColSpecialStringValues(frmfbt.msfg1.get_TextMatrix(Parent_row, 35), "JSONIMPDT", respdt & " " & resptym, RowPartID))
                End If
                If UCase(Trim(GrpID)) = "GSTR9A" Or UCase(Trim(GrpID)) = "GSTR9" Or UCase(Trim(GrpID)) = "GSTR9C" Then

                    If filemodule.ay_First_part = 2018 And UCase(Trim(GrpID)) = "GSTR9" Then
                        If Trim(getSpaceColSpecialStringValues(readwrite_GSTcomp("R", Parent_row, 35, "", "", "", 0, Nothing, ""), "JSONDWNLOADPATH_NEW", RowPartID)) = "" Then
                            frmfbt.msfg1.set_TextMatrix(Parent_row, 35, SetSpaceColSpecialStringValues(frmfbt.msfg1.get_TextMatrix(Parent_row, 35), "JSONDWNLOADPATH_NEW", Replace(JsonPathMTD, "\Downloaded\", "\Imported\", , , CompareMethod.Text), RowPartID))
                        End If
                    Else
                        If Trim(getSpaceColSpecialStringValues(readwrite_GSTcomp("R", Parent_row, 35, "", "", "", 0, Nothing, ""), "JSONDWNLOADPATH", RowPartID)) = "" Then
                            frmfbt.msfg1.set_TextMatrix(Parent_row, 35, SetSpaceColSpecialStringValues(frmfbt.msfg1.get_TextMatrix(Parent_row, 35), "JSONDWNLOADPATH", Replace(JsonPathMTD, "\Downloaded\", "\Imported\", , , CompareMethod.Text), RowPartID))
                        End If
                    End If

                End If
            End If

            If ShowInPaperReturn = False Then frmmain.MsfgInter.Unload(subrowpos)
        Else

            ' No row was handled, so at most the collected errors are shown before the temporary
            ' grid item is unloaded.
            If Trim(ErrorString) <> "" Then
                Call MsgWelrezo("1646", "errostr", ErrorString, "")
            End If

            If ShowInPaperReturn = False Then frmmain.MsfgInter.Unload(subrowpos)
        End If

        Exit Sub

' The error is logged together with the procedure name. The unload is guarded so that an item
' never loaded (subrowpos still 0) or no longer within the array bounds is not unloaded.
ErrorHandler:
        Call msglog(Err.Description & Space(10) & "ImportGSTAllSubtable_fromJson", False, True)
        frmfbt.fraprogress.Visible = False
        filemodule.importall = 0
        If ShowInPaperReturn = False Then
            frmmain.Msfg_JSONFILEDATA = Nothing
            frmmain.msfg_importedSWDAta = Nothing
            If subrowpos > 0 And subrowpos <= frmmain.MsfgInter.UBound Then frmmain.MsfgInter.Unload(subrowpos)
        End If
    End Sub

End Module
