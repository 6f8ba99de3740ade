' Imports GST return data from a portal JSON file, or from a grid string passed in for the web
' GSTR-3B case, into the return-filing grids. For a file, an external JsonToDat converter turns
' the JSON into json.txt, which is read into the hidden grid frmmain.Msfg_JSONFILEDATA, checked
' for portal errors and, for GSTR-1, cleaned. A form-specific .DAT template is then loaded, and
' load_importData_From_FormGST spreads the data into temporary grids. Each grid is pushed into the
' form through ImportSalFromxml and confirmed with frmfbt.picok_Click, then unloaded. Progress is
' shared through the module-level importall, useoRsGlob, oRsGlob and called_from_code, and
' failures are reported through ErrorInImport and Errmsg rather than by raising errors.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports ADODB
Imports Microsoft.VisualBasic.Compatibility.VB6

Partial Module modFunction4
    ''' <summary>
    ''' Issubtable_InsideImport decides whether importall is reset, messages are shown and the row
    ''' is stamped at the end. ErrorInImport, Errmsg and is_Req_typ_exist_in_json are outputs. flagP
    ''' limits the import to the GSTR-1 tables listed below, and PEimport selects the return-status
    ''' templates.
    ''' </summary>
    Sub importGSTRSubtable_FromJson(ByVal parentIndex As String, ByVal Issubtable_InsideImport As Boolean, ByVal gstrform As String, ByVal JsonData_file As String, Optional ByRef Errmsg As String = "", Optional ByRef msfg_importedswdetails As winhidegrid = Nothing, Optional ByRef PEimport As Boolean = False, Optional ByRef AvoidMsg As Boolean = False, Optional ByRef TempGrdGSTN As Object = Nothing, Optional ByRef grdstrval As String = "", Optional ByRef CalledFor As String = "", Optional ByRef ErrorInImport As Boolean = False, Optional ByRef deleted_subtable_list As String = "", Optional ByRef is_gstr2b_qtly_import As Boolean = False, Optional ByRef flagP As Boolean = False, Optional ByRef is_Req_typ_exist_in_json As Boolean = False)
        ' Any runtime error jumps to ErrHandler, which logs it and sets ErrorInImport instead of
        ' passing the error to the caller.
        On Error GoTo ErrHandler
        Dim S As String
        Dim filename1 As String
        Dim datfilename As String
        Dim fobj As Scripting.FileSystemObject
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim l As Integer
        Dim m As Integer
        Dim n As Integer
        Dim p As Integer
        Dim Str1 As String
        Dim Nms As String
        Dim Returnsnms As String
        Dim importdtls As String
        Dim Temp_grid As AxwingridCAERPV1.Axwingrid
        Dim Morethan1scr As Boolean
        Dim Morethan1scr_sw As Boolean
        Dim importdtlsArr() As String
        Dim importdtlslen As Integer
        Dim nmofgridrow() As String
        Dim nmofgridrowlen As Integer
        Dim colstr As String
        Dim lastchar As String
        Dim m1 As Integer
        Dim lastcol As Integer
        Dim monthno As Integer
        Dim hsndesc_check As Boolean
        Dim datfile_str As String
        Dim newfrm As frmmain
        Dim fromidname As String
        Dim grid1 As AxwingridCAERPV1.Axwingrid
        Dim ret As Integer
        Dim k1 As Integer
        Dim k2 As Integer
        Dim Table_name As String
        Dim Outward_supp_deta_13or5a As Boolean
        Dim tg1 As AxwingridCAERPV1.Axwingrid
        Dim UnquieImporerntsw() As String
        Dim MsgBox_content As String
        ' Starts as a one-element array so it is always a valid array. Only the flagP branch fills
        ' it with real table names.
        Dim form_tbl_to_check() As String = {""}

        ' Names are trimmed and upper-cased because they are later matched against an upper-cased
        ' column 17 followed by "+".
        If flagP Then
            form_tbl_to_check = "GSTR1_B2B,GSTR1_Export_NonRecon".Split(",")
            For i = LBound(form_tbl_to_check) To UBound(form_tbl_to_check)
                form_tbl_to_check(i) = form_tbl_to_check(i).Trim.ToUpper
            Next
        End If

        UnquieImporerntsw = Nothing
        Str1 = ""
        Nms = ""
        Returnsnms = ""
        tg1 = Nothing
        MsgBox_content = ""

        ' Any value other than xlFilterNoFill becomes 11. Later checks against xlFilterNoFill
        ' decide whether the imported flag is written and whether earlier rows are deleted.
        If importall <> xlFilterNoFill Then
            importall = 11
        End If

        fobj = New Scripting.FileSystemObject
        parentIndex = Trim(parentIndex)

        ' Web GSTR-3B path: the data arrives as grdstrval and is parsed with the separators ">",
        ' "#" and "/". No converter or template runs, so Str1 stays empty and useoRsGlob is left
        ' unchanged. The trailing column is dropped before lastcol is taken.
        If CalledFor = "GST3BIMPORTTABLEFROMWEB" Then
            fromidname = "FORMGSTR3B"
            frmmain.Msfg_JSONFILEDATA = New winhidegrid
            newfrm = frmmain
            grid1 = newfrm.Msfg_JSONFILEDATA
            StringToGrid(grid1, grdstrval, ">", "#", "/", True)
            newfrm.Msfg_JSONFILEDATA = grid1
            Temp_grid = frmmain.Msfg_JSONFILEDATA
            Temp_grid.Cols = Temp_grid.Cols - 1
            lastcol = frmmain.Msfg_JSONFILEDATA.Cols - 1
        Else
            ' Converter arguments are pipe-separated: input JSON, then output json.txt. PE imports
            ' add an error-report marker in the fourth field and GSTR9OR9A in the fifth. Forms 9,
            ' 9A and 9C leave fields three and four empty, so GSTR9OR9A still lands in the fifth
            ' field.
            S = Miscdb_Folder_Path & "\json.txt"
            importdtls = JsonData_file & "|" & S

            If PEimport Then
                importdtls = importdtls & "||<error_report>\\<{>\\"
                importdtls = importdtls & "|GSTR9OR9A"
            Else
                If gstrform = "9" Or UCase(gstrform) = "9A" Or UCase(gstrform) = "9C" Then
                    importdtls = importdtls & "|||GSTR9OR9A"
                End If
            End If

            ' A leftover json.txt is deleted first so the existence check after conversion cannot
            ' be satisfied by a stale file.
            If fobj.FileExists(S) Then
                DeleteFileNew(S, "importGSTRSubtable_FromJson", "")
            End If

            ' GSTR-2 and 2B get a wait of 1200000 instead of 300000, four times longer, passed to
            ' CheckAndShell.
            If UCase(Trim(gstrform)) = "2B" OrElse UCase(Trim(gstrform)) = "2" Then
                CheckAndShell(curdir1 & "\SupportPrg\JsonToDat\JsonToDat.exe", importdtls, False, AppWinStyle.Hide, 1200000, "")
            Else
                CheckAndShell(curdir1 & "\SupportPrg\JsonToDat\JsonToDat.exe", importdtls, False, AppWinStyle.Hide, 300000, "")
            End If

            ' A missing output file means conversion failed. The sub exits without a message and
            ' sets ErrorInImport.
            If Not fobj.FileExists(S) Then
                ErrorInImport = True
                If Issubtable_InsideImport Then
                    importall = 0
                End If
                Exit Sub
            End If

            ' A fresh hidden grid receives the converted data, so rows from an earlier import
            ' cannot remain.
            frmmain.Msfg_JSONFILEDATA = New winhidegrid

            ' Only a 2B import under GSTANNUAL acts on a failed read, with message 3071. Elsewhere
            ' the read result is ignored, and problems surface through checkErorrInjson or the
            ' template step.
            If UCase(Trim(gstrform)) = "2B" AndAlso special_sw_name = "GSTANNUAL" Then
                If Not FileReadWrite(S, False, 25, "", "RA", UnquieImporerntsw, "", frmmain.Msfg_JSONFILEDATA, "", "", False, True, "importGSTRSubtable_FromJson", False, Nothing) Then
                    ErrorInImport = True
                    MsgWelrezo("3071", "form_name", "GSTR-2B", "")
                    Exit Sub
                End If
            Else
                FileReadWrite(S, False, 25, "", "RA", UnquieImporerntsw, "", frmmain.Msfg_JSONFILEDATA, "", "", False, True, "importGSTRSubtable_FromJson", False, Nothing)
            End If

            ' checkErorrInjson fills MsgBox_content. A text containing "No Invoices found" (any
            ' case) gets message 1684, other errors get 1620. Messages appear only inside a
            ' subtable import with AvoidMsg off. The text always goes back in Errmsg, while
            ' ErrorInImport is left untouched on this path.
            If checkErorrInjson(MsgBox_content, frmmain.Msfg_JSONFILEDATA) Then
                If Issubtable_InsideImport And AvoidMsg = False Then
                    frmfbt.fraprogress.Visible = False
                    If InStr(1, MsgBox_content, "No Invoices found", CompareMethod.Text) = 0 Then
                        MsgWelrezo("1620", "ErrorStr", MsgBox_content, "")
                    Else
                        MsgWelrezo("1684", "ErrorStr", MsgBox_content, "")
                    End If
                    importall = 0
                End If
                If Issubtable_InsideImport Then
                    importall = 0
                End If
                Errmsg = MsgBox_content
                Exit Sub
            End If

            ' HSN description cleanup applies only to an ordinary GSTR-1 import. In year 2021 it
            ' runs for months 5 to 12 and 1 to 3, so April (4) and an unresolved month (0) are
            ' skipped. From 2022 on it always runs.
            If Not PEimport AndAlso Not flagP Then
                If gstrform = "1" Then
                    hsndesc_check = False
                    If ay_First_part = 2021 Then
                        monthno = CInt(Val(RetrunMonthNumber(gst_get_monthname_or_annual())))
                        If monthno <> 0 Then
                            If monthno >= 5 Or monthno <= 3 Then
                                hsndesc_check = True
                            End If
                        End If
                    ElseIf ay_First_part > 2021 Then
                        hsndesc_check = True
                    End If
                    If hsndesc_check Then
                        For p = 1 To frmmain.Msfg_JSONFILEDATA.Rows - 1
                            ' Only the first row whose key path is the HSN data desc entry is
                            ' cleaned, from column 3 onward. One trailing ":", "?", "^" or "$" is
                            ' dropped, then the rest become "-". For example, "NUTS:BOLTS$"
                            ' becomes "NUTS:BOLTS" and then "NUTS-BOLTS".
                            If UCase(Trim(frmmain.Msfg_JSONFILEDATA.get_TextMatrix(p, 0))) = UCase(Trim("<{>\<hsn>\<{>\<data>\<{>\<desc>")) Then
                                For n = 3 To frmmain.Msfg_JSONFILEDATA.Cols - 1
                                    colstr = frmmain.Msfg_JSONFILEDATA.get_TextMatrix(p, n)
                                    If Trim(colstr) <> "" Then
                                        If InStr(1, colstr, ":", CompareMethod.Binary) > 0 Or InStr(1, colstr, "?", CompareMethod.Binary) > 0 Or InStr(1, colstr, "^", CompareMethod.Binary) > 0 Or InStr(1, colstr, "$", CompareMethod.Binary) > 0 Then
                                            lastchar = Mid(colstr, Len(colstr))
                                            If lastchar = ":" Or lastchar = "?" Or lastchar = "^" Or lastchar = "$" Then
                                                colstr = Mid(colstr, 1, Len(colstr) - 1)
                                            End If
                                            colstr = Replace(colstr, ":", "-")
                                            colstr = Replace(colstr, "?", "-")
                                            colstr = Replace(colstr, "^", "-")
                                            colstr = Replace(colstr, "$", "-")
                                            frmmain.Msfg_JSONFILEDATA.set_TextMatrix(p, n, colstr)
                                        End If
                                    End If
                                Next
                                Exit For
                            End If
                        Next
                    End If
                End If
            End If

            ' lastcol is the last data column. The temporary grids built later carry extra values
            ' at lastcol+1, lastcol+2 and lastcol+5, which the loop below reads.
            lastcol = frmmain.Msfg_JSONFILEDATA.Cols - 1

            ' The template name ends with characters 3-4 and 8-9 of AssYear. For an AssYear
            ' written as 2023-2024 that gives _2324.DAT. The 9C prior-year branch subtracts 1 from
            ' each pair, giving _2223.DAT.
            If PEimport Then
                If UCase(gstrform) = "2A" Then
                    Str1 = filemodule.curdir1 + "\docs\Form_GSTR2ReturnStatus_" & Mid(AssYear, 3, 2) & Mid(AssYear, 8, 2) & ".DAT"
                Else
                    Str1 = filemodule.curdir1 + "\docs\Form_GSTR" & gstrform & "ReturnStatus_" & Mid(AssYear, 3, 2) & Mid(AssYear, 8, 2) & ".DAT"
                End If
            Else
                If flagP Then
                    Str1 = filemodule.curdir1 + "\docs\Form_GSTR" & gstrform & "_GET" & gstrform & "_" & Mid(AssYear, 3, 2) & Mid(AssYear, 8, 2) & ".DAT"
                Else
                    If CalledFor = "IMPORT_GSTR9C_DATA_FROM_PY_JSON" Then
                        Str1 = filemodule.curdir1 + "\docs\Form_GSTR9C_GETPYAUDET_" & Mid(AssYear, 3, 2) - 1 & Mid(AssYear, 8, 2) - 1 & ".DAT"
                    ElseIf gstrform = "3B" And ay_First_part < 2020 Then
                        ' Before 2020, the GSTR-3B template name comes from the JSONREQID value in
                        ' column 27 of the selected row, with spaces removed. 3BCASH uses a
                        ' DATFILE/File name only when that column holds the $%DATFILE$% marker.
                        Str1 = filemodule.curdir1 + "\docs\Form_GSTR" & Replace(getSpaceColSpecialStringValues(readwrite_GSTcomp("R", frmfbt.msfg1.Row, 27, "", "", "", 0, Nothing, ""), "JSONREQID", 0), Space(1), "") & "_" & Mid(AssYear, 3, 2) & Mid(AssYear, 8, 2) & ".DAT"
                    ElseIf gstrform = "2B" Then
                        Str1 = filemodule.curdir1 + "\docs\Form_GSTR" & gstrform & "_" & Mid(AssYear, 3, 2) & Mid(AssYear, 8, 2) & ".DAT"
                    Else
                        If gstrform = "3BCASH" And InStr(1, readwrite_GSTcomp("R", frmfbt.msfg1.Row, 27, "", "", "", 0, Nothing, ""), "$%DATFILE$%", CompareMethod.Text) > 0 Then
                            datfile_str = Trim(readwrite_GSTcomp("R", frmfbt.msfg1.Row, 27, "", "", "", 0, Nothing, ""))
                            filename1 = getSpaceColSpecialStringValues(datfile_str, "DATFILE", 0)
                            datfilename = getArgColVal("File", filename1)
                            Str1 = filemodule.curdir1 + "\docs\" & datfilename & "_" & Mid(AssYear, 3, 2) & Mid(AssYear, 8, 2) & ".DAT"
                        Else
                            Str1 = filemodule.curdir1 + "\docs\Form_GSTR" & gstrform & "_GET" & gstrform & "_" & Mid(AssYear, 3, 2) & Mid(AssYear, 8, 2) & ".DAT"
                        End If
                    End If
                End If
            End If

            ' A template that fails to load ends the import with ErrorInImport set, and useoRsGlob
            ' is cleared because nothing will use the shared recordset.
            If xmlTeplateFileToGridd(Str1, 1, 4, -1, False) = False Then
                ErrorInImport = True
                If Issubtable_InsideImport Then
                    importall = 0
                End If
                useoRsGlob = 0
                Exit Sub
            End If

            ' fromidname picks the template section. PE imports use the return-status variants, 2A
            ' maps to FORMGSTR9 under GSTANNUAL and to FORMGSTR2 otherwise, and 3BCASH shares
            ' FORMGSTR3B.
            If PEimport Then
                fromidname = "FORMGSTRRETURNSTATUS"
                If gstrform = "2" Then
                    fromidname = "FORMGSTR2RETURNSTATUS"
                End If
                If gstrform = "4" Then
                    fromidname = "FORMGSTR4RETURNSTATUS"
                End If
                If gstrform = "7" Then
                    fromidname = "FORMGSTR7RETURNSTATUS"
                End If
            Else
                If flagP Then
                    fromidname = "FORMGSTR" + gstrform
                Else
                    If gstrform = "2A" Then
                        If special_sw_name = "GSTANNUAL" Then
                            fromidname = "FORMGSTR9"
                        Else
                            fromidname = "FORMGSTR2"
                        End If
                    ElseIf gstrform = "3B" And ay_First_part < 2020 Then
                        fromidname = "FORMGSTR" + Replace(getSpaceColSpecialStringValues(readwrite_GSTcomp("R", frmfbt.msfg1.Row, 27, "", "", "", 0, Nothing, ""), "JSONREQID", 0), Space(1), "")
                    ElseIf gstrform = "3BCASH" Then
                        fromidname = "FORMGSTR3B"
                    Else
                        fromidname = "FORMGSTR" + gstrform
                    End If
                End If
            End If

            ' This marks the shared oRsGlob recordset as in use for the mapping step. It is set
            ' back to 0 before oRsGlob is closed further down.
            useoRsGlob = 1
        End If

        ' For 2B from 2021 outside GSTANNUAL, cell (2,5) records a quarterly or monthly 2B import.
        ' For 2A and 2 the cell is cleared.
        If importall <> xlFilterNoFill Then
            If gstrform = "2B" And ay_First_part >= "2021" Then
                If special_sw_name <> "GSTANNUAL" Then
                    If is_gstr2b_qtly_import Then
                        frmfbt.msfg1.set_TextMatrix(2, 5, "#GSTR2B_QTLY_Imported$YES|")
                    Else
                        frmfbt.msfg1.set_TextMatrix(2, 5, "#GSTR2B_Imported$YES|")
                    End If
                End If
            ElseIf gstrform = "2A" Or gstrform = "2" Then
                frmfbt.msfg1.set_TextMatrix(2, 5, "")
            End If
        End If
        ' After this call the code reads Nms as a comma list of imported table names and
        ' Returnsnms as the matching comma list of MsfgInter indexes. It also reads tg1 as a
        ' single result grid and Morethan1scr, so the branches below depend on what this call
        ' leaves in them.
        load_importData_From_FormGST(lastcol, frmmain.Msfg_JSONFILEDATA, frmmain.msfgxml, parentIndex, fromidname, Nms, Returnsnms, tg1, PEimport, Morethan1scr, CalledFor, Str1, ErrorInImport, flagP)

        If ErrorInImport Then
            Exit Sub
        End If

        If importall <> xlFilterNoFill AndAlso Not flagP Then
            ' Rows from an earlier 2A/2B import are removed before the new data is written. flagP
            ' imports skip this step.
            delete_Gstr2a_2b_json_import_rows(gstrform, PEimport, Nms, tg1)
        End If

        ' The web path releases its hidden grid here because it skips the subtable clean-up at the
        ' end.
        If CalledFor = "GST3BIMPORTTABLEFROMWEB" Then
            frmmain.Msfg_JSONFILEDATA = Nothing
        End If

        ' For a PE import spread over more than one screen, nothing is imported. The user gets
        ' message 1818 for GSTR-4 or 1816 otherwise, the lock and e-return identity are removed,
        ' and every temporary grid is unloaded.
        If PEimport And Morethan1scr Then
            If gstrform = "4" Then
                MsgWelrezo("1818", "", "", "")
            Else
                MsgWelrezo("1816", "", "", "")
            End If
            'removes the identity
            UpdateAndRemoveFileLockIdentity(frmfbt.msfg1, "GSTR" + gstrform, "", True, False, False)
            UpdateAndRemove_eReturnIdentification(frmfbt.msfg1, Nothing, True, "GSTR" + gstrform, "")

            If tg1 IsNot Nothing Then
                frmmain.MSHFlexInter.Unload(GetGridIndex(tg1, "", ""))
            End If

            ' Positions in the two lists are paired: the m-th name's grid is MsfgInter at the m-th
            ' Returnsnms index. For example, Nms "B2B,,CDNR" with Returnsnms "5,6,7" unloads grids
            ' 5 and 7 and skips the empty name.
            If Nms <> "" Then
                importdtlsArr = Split(Nms, ",")
                If Nms = "" Then
                    importdtlslen = -1
                Else
                    importdtlslen = UBound(importdtlsArr)
                End If


                nmofgridrow = Split(Returnsnms, ",")
                If Returnsnms = "" Then
                    nmofgridrowlen = -1
                Else
                    nmofgridrowlen = UBound(nmofgridrow)
                End If

                For m = LBound(importdtlsArr) To importdtlslen
                    If importdtlsArr(m) <> "" Then
                        frmmain.MsfgInter.Unload(CShort(nmofgridrow(m)))
                    End If
                Next
            End If
            Exit Sub
        End If

        ' The shared recordset is released before the results are written into the form.
        useoRsGlob = 0
        If oRsGlob.State = ADODB.ObjectStateEnum.adStateOpen Then
            oRsGlob.Close()
        End If
        ' Morethan1scr_sw is set when column 17 of the selected row contains "+". Outside a
        ' subtable import, a key-down with code 122 is raised on the grid first and the OK click
        ' follows the import, with called_from_code set to 1.
        If tg1 IsNot Nothing Then

            Morethan1scr_sw = False
            If InStr(1, frmfbt.msfg1.get_TextMatrix(frmfbt.msfg1.Row, 17), "+") > 0 Then
                Morethan1scr_sw = True
            End If

            If Not Issubtable_InsideImport Then
                Call grid_keydown_event(122, 0, frmfbt, frmfbt.msfg1, frmfbt.txtinput)
            End If

            ' Row 1 is selected because ImportSalFromxml starts from it.
            tg1.Row = 1

            ImportSalFromxml("GST_SW", lastcol, tg1, msfg_importedswdetails, PEimport, Morethan1scr_sw, TempGrdGSTN, gstrform, deleted_subtable_list, frmfbt, flagP)

            If Not Issubtable_InsideImport Then
                called_from_code = 1

                frmfbt.picok_Click(Nothing, New System.EventArgs())
            End If

            frmmain.MSHFlexInter.Unload(GetGridIndex(tg1, "", ""))
        End If

        ' Inside a subtable import, one confirming OK click is issued before the per-table grids
        ' are processed.
        If Issubtable_InsideImport And Not Nms = "" Then
            called_from_code = 1
            frmfbt.picok_Click(Nothing, New System.EventArgs())
        End If

        If Nms <> "" Then
            importdtlsArr = Split(Nms, ",")
            If Nms = "" Then
                importdtlslen = -1
            Else
                importdtlslen = UBound(importdtlsArr)
            End If


            nmofgridrow = Split(Returnsnms, ",")
            If Returnsnms = "" Then
                nmofgridrowlen = -1
            Else
                nmofgridrowlen = UBound(nmofgridrow)
            End If

            For m = LBound(importdtlsArr) To importdtlslen
                If importdtlsArr(m) <> "" Then

                    ' With flagP, a grid qualifies only if some frmfbt.msfg1 row has column 8
                    ' starting with the grid's identifier at (1, lastcol+1), case-insensitively,
                    ' and a column 17 containing GSTR1_B2B+ or GSTR1_EXPORT_NONRECON+.
                    If flagP Then
                        Outward_supp_deta_13or5a = False
                        For m1 = 1 To frmfbt.msfg1.Rows - 1
                            If InStr(1, frmfbt.msfg1.get_TextMatrix(m1, 8), frmmain.MsfgInter(CInt(nmofgridrow(m))).get_TextMatrix(1, lastcol + 1), CompareMethod.Text) = 1 Then
                                Table_name = frmfbt.msfg1.get_TextMatrix(m1, 17)

                                For n = LBound(form_tbl_to_check) To UBound(form_tbl_to_check)
                                    If Table_name.Trim.ToUpper.Contains(form_tbl_to_check(n) & "+") Then
                                        Outward_supp_deta_13or5a = True
                                        Exit For
                                    End If
                                Next
                            End If
                        Next
                    Else
                        Outward_supp_deta_13or5a = True
                    End If

                    If Outward_supp_deta_13or5a = True Then
                        Morethan1scr_sw = False
                        ' GetgstrSWmainrow finds the form row for the identifier and updates
                        ' Morethan1scr_sw, and then the grid is imported and confirmed. Failing
                        ' that, a 9C prior-year import copies one value instead: with lastcol 10,
                        ' column 11 holds the row key, column 12 the target column and column 3
                        ' the value. The copy happens only when column 15 is empty.
                        If GetgstrSWmainrow(frmmain.MsfgInter(CInt(nmofgridrow(m))).get_TextMatrix(1, lastcol + 1), Morethan1scr_sw) = True Then
                            frmmain.MsfgInter(CInt(nmofgridrow(m))).Row = 1
                            ImportSalFromxml("GST_SW", lastcol, frmmain.MsfgInter(CInt(nmofgridrow(m))), msfg_importedswdetails, PEimport, Morethan1scr_sw, TempGrdGSTN, gstrform, deleted_subtable_list, frmfbt, flagP)
                            called_from_code = 1

                            frmfbt.picok_Click(Nothing, New System.EventArgs())
                        ElseIf CalledFor = "IMPORT_GSTR9C_DATA_FROM_PY_JSON" Then
                            k = lastcol + 1
                            j = lastcol + 2
                            k1 = lastcol + 5
                            k2 = 3
                            If frmmain.MsfgInter(CInt(nmofgridrow(m))).get_TextMatrix(1, k1) = "" Then
                                ret = searchforindex(frmfbt.msfg1, frmmain.MsfgInter(CInt(nmofgridrow(m))).get_TextMatrix(1, k), 0, 0, False, 1, "")
                                If ret <> -1 Then
                                    frmfbt.msfg1.set_TextMatrix(ret, frmmain.MsfgInter(CInt(nmofgridrow(m))).get_TextMatrix(1, j), frmmain.MsfgInter(CInt(nmofgridrow(m))).get_TextMatrix(1, k2))
                                End If
                            End If
                        End If
                        frmmain.MsfgInter.Unload(CShort(nmofgridrow(m)))
                    End If
                End If
            Next

            ' And binds tighter than Or, so the year test applies only to 2B: GSTR-2 always
            ' qualifies, and 2B qualifies from 2021. Column 4 of the group row gets a caption
            ' based on the GSTR-9/9C caption or on which GSTR-2 menus are available.
            If Issubtable_InsideImport Then
                If importall <> xlFilterNoFill Then
                    If UCase(Trim(gstrform)) = "2" Or UCase(Trim(gstrform)) = "2B" And ay_First_part >= 2021 Then
                        l = GETRowNum_Group("GSTR" & gstrform, Nothing, "", Nothing)
                        If l >= 0 Then
                            If UCase(Trim(special_sw_name)) = "GSTANNUAL" Then
                                If get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GC_GSTR9_9A_CAPTION", "")) = "GSTR-9/9C" Then
                                    frmfbt.msfg1.set_TextMatrix(l, 4, "Reconcile")
                                End If
                            ElseIf frmmain.mnusubGstForms(menu_index(frmmain.mnusubGstForms, "GSTR2_ERET_WEB")).Available Then
                                If frmmain.mnuGSTR2ereturnArr(menu_index(frmmain.mnuGSTR2ereturnArr, "SAVE")).Available Then
                                    frmfbt.msfg1.set_TextMatrix(l, 4, "Reconcile/e-Return Upload")
                                ElseIf frmmain.mnuGSTR2ereturnArr(menu_index(frmmain.mnuGSTR2ereturnArr, "RECONCILE")).Available Then
                                    frmfbt.msfg1.set_TextMatrix(l, 4, "Reconcile")
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

        ' From 2024, an ordinary GSTR-1 import reports whether the JSON has a request type. The
        ' flag is read before the hidden grid is released below, and it is reset first so a
        ' caller's earlier value cannot remain.
        If ay_First_part >= 2024 Then
            If Trim(gstrform) = "1" AndAlso PEimport = False Then
                is_Req_typ_exist_in_json = False 'assign it as false before checking
                If chk_req_typ_exist_inJson(frmmain.Msfg_JSONFILEDATA) Then
                    is_Req_typ_exist_in_json = True
                End If
            End If
        End If

        If Issubtable_InsideImport Then
            frmmain.Msfg_JSONFILEDATA = Nothing
        End If

        ' GETUNQKEY is written to column 35 of the row in filemodule.rowselsub.
        If Issubtable_InsideImport Then
            readwrite_GSTcomp("W", filemodule.rowselsub, 35, "GETUNQKEY", "", "", 0, Nothing, gstrform)
        End If

        ' A finished subtable import clears importall and, unless AvoidMsg is set, hides the
        ' progress frame and shows completion message 1619.
        If Issubtable_InsideImport Then
            importall = 0
            If AvoidMsg = False Then
                frmfbt.fraprogress.Visible = False
                MsgWelrezo("1619", "", "", "")
            End If
        End If

        Exit Sub
' Runtime errors are logged with the procedure name and set ErrorInImport.
ErrHandler:
        ' On a runtime error, useoRsGlob and, inside a subtable import, importall are cleared. The
        ' error text is logged with the procedure name and ErrorInImport is returned as True.
        useoRsGlob = 0
        If Issubtable_InsideImport Then
            importall = 0
        End If

        msglog(Err.Description & Space(10) & "importGSTRSubtable_FromJson", False, True)
        ErrorInImport = True

    End Sub

End Module
