' Fills a return form from downloaded JSON files by running the external JsonToDat converter on
' each file, loading its text output into a hidden grid and copying the values into the forms
' grid. GeneratePaperRetrunForJSON drives that loop: on the first file only, it resolves the table
' name, loads the .dat template and builds the form grid, and later files only add values. It then
' writes the result through a .kts template, and PaperReturn_Auto is reset to 0 before every exit.
' Search_And_GetJsonfile builds the download folder and JSON file names for a selected row, and
' find_and_replace_GStr4a_xl finds one named worksheet and processes it.
Option Strict Off
Option Explicit On

Partial Module modFunction4

    ''' <summary>
    ''' JsonData_file is a pipe-separated list of JSON paths. The result is False on any failure and
    ''' True only when the run ends with PaperReturn_Auto not set to 3 by the code it calls.
    ''' </summary>
    Public Function GeneratePaperRetrunForJSON(ByVal FormName As String, _
                                               ByVal JsonData_file As String, _
                                               ByVal DatFileName As String, _
                                               Optional ByVal paperRetrunfile As String = "", _
                                               Optional ByVal cmdLine As String = "", _
                                               Optional ByVal GetPR As Boolean = False, _
                                               Optional ByVal gstr4a_annual_xl_report As Boolean = False, _
                                               Optional ByVal nildatajson_periods As String = "", _
                                               Optional ByRef sortcol As String = "", _
                                               Optional ByRef tblName As String = "", _
                                               Optional ByRef is_summary As Boolean = False) As Boolean
        'In FormName the Form Name GSTR1 compulsory send. 
        'In JsonData_file the Like all invoice/creditdebit note etc this data base. 
        'In filename the Genrated json data put in it .
        'if it is Herror occure then it return false and procdure call in oof_credit Return in frmmain.

        Dim tempstring As String
        Dim json_file_Arry() As String
        Dim geninvX As Integer

        Dim strval As Integer
        Dim ans As String
        Dim FSO As Scripting.FileSystemObject
        Dim is_paircoljson As Boolean
        Dim FOLDERNAME As String
        Dim firstTimeData As Byte
        Dim formname_ As String
        Dim Value_D As String
        On Error GoTo FuncError:

        GeneratePaperRetrunForJSON = False
        FSO = New Scripting.FileSystemObject

        ' Splitting an empty string still yields one empty element, so strval is forced to -1 to
        ' skip the loop entirely.
        json_file_Arry = Split(JsonData_file, "|")
        If JsonData_file = "" Then
            strval = -1
        Else
            strval = UBound(json_file_Arry)
        End If

        For geninvX = LBound(json_file_Arry) To strval

            ' firstTimeData starts at 0, so it is 1 for the first file and 2 for every later one.
            If firstTimeData = 0 Then
                firstTimeData = 1
            Else
                firstTimeData = 2
            End If

            ' One missing file stops the whole run and returns False, even if earlier files were
            ' already merged.
            If FSO.FileExists(json_file_Arry(geninvX)) = False Then
                ans = "File Not yet downlaodd.plz try after some time" & Space(10) & "GeneratePaperRetrunForJSON"
                msglog(ans, False, True)
                PaperReturn_Auto = 0
                FSO = Nothing
                Exit Function
            End If

            ' Every file's converter output goes to this same path, so it is overwritten on each
            ' pass.
            FOLDERNAME = Miscdb_Folder_Path & "\Json.txt"

            ' The converter argument is input|output, followed by cmdLine when one is given, or by
            ' an error-report field for the return-status forms.
            If Trim(cmdLine) <> "" Then
                tempstring = json_file_Arry(geninvX) & "|" & FOLDERNAME & "|" & cmdLine

            Else


                tempstring = json_file_Arry(geninvX) & "|" & FOLDERNAME

                If UCase(Trim(FormName)) = "FORMGSTRRETURNSTATUS" Or _
                    UCase(Trim(FormName)) = "FORMGSTR2RETURNSTATUS" Or _
                    UCase(Trim(FormName)) = "FORMGSTR4RETURNSTATUS" Or _
                    UCase(Trim(FormName)) = "FORMGSTR9ARETURNSTATUS" Or _
                    UCase(Trim(FormName)) = "FORMGSTR9RETURNSTATUS" Or _
                    UCase(Trim(FormName)) = "FORMGSTRCMPRETURNSTATUS" Or _
                    UCase(Trim(FormName)) = "FORMGSTR7RETURNSTATUS" Then
                    tempstring += "||<error_report>\<{>\"
                End If
            End If


            If InStr(1, FormName, "FORMGSTR9", vbTextCompare) > 0 Then
                Dim nilDataListCount As Integer

                ' The pipes are counted so that GSTR9OR9A always lands in the fifth field. For
                ' example, "a.json|x\Json.txt" has 1 pipe and gets "|||GSTR9OR9A" appended, giving
                ' 4 pipes. Strings with more than 3 pipes get no marker.
                nilDataListCount = Len(tempstring) - Len(Replace(tempstring, "|", ""))
                If nilDataListCount = 1 Then
                    tempstring = tempstring + "|||GSTR9OR9A"
                ElseIf nilDataListCount = 2 Then
                    tempstring = tempstring + "||GSTR9OR9A"

                ElseIf nilDataListCount = 3 Then
                    tempstring = tempstring + "|GSTR9OR9A"

                End If

            End If
            ' The old output is deleted first, so the existence check after the shell only passes
            ' if this run produced the file.
            If FSO.FileExists(FOLDERNAME) Then
                DeleteFileNew(FOLDERNAME, "GeneratePaperRetrunForJSON", "")
            End If
            modTB.CheckAndShell(curdir1 & "\SupportPrg\JsonToDat\JsonToDat.exe", tempstring, False, AppWinStyle.Hide, 300000, "")
            If FSO.FileExists(FOLDERNAME) = False Then
                PaperReturn_Auto = 0
                FSO = Nothing
                Exit Function
            End If
            frmmain.Msfg_JSONFILEDATA = New winhidegrid
            ' A fresh hidden grid receives the converter output for each file and is released
            ' after its values are copied.
            FileReadWrite(FOLDERNAME, False, 25, "", "RA", Nothing, "", frmmain.Msfg_JSONFILEDATA, "", "", False, True, "GeneratePaperRetrunForJSON", False, Nothing)

            If firstTimeData = 1 Then


                ' IFF pairing applies only to GSTR1 when IFF invoice upload is selected. It
                ' switches both the table name here and the .kts template name later from GSTR1 to
                ' GSTR1IFF.
                If UCase(Trim(FormName)) = "FORMGSTR1" Then
                    If isGST_UploadinvoiceIFF_selected(False, Nothing) Then
                        is_paircoljson = True 'when json generate purpose thn no issue bcoz is_piar alwayz false but when uplodinviocoice for iff invoice end than it issue
                    End If
                End If

                frmforms_form_name = UCase(Trim(FormName))
                ' frmforms_form_name is set only briefly, so that frmforms_table_get reads this
                ' form's table. In a summary run, the caller's ByRef tblName is used unchanged.
                If is_summary = False Then tblName = frmforms_table_get("LBLTABLE", False)   'if Summary Return then remove bcoz not need any table
                If UCase(Trim(tblName)) = "FORMGSTR2A" Then
                    tblName = "FORMGSTR2"
                End If
                If gstr4a_annual_xl_report And UCase(Trim(tblName)) = "FORMGSTR4A" Then
                    tblName = "FORMGSTR4"
                End If
                If is_summary = False Then
                    If is_paircoljson = True Then   'when any cond true thn it get true 
                        tblName = Replace(tblName, "GSTR1", "GSTR1IFF")
                    End If
                End If
                frmforms_form_name = ""

                ' The template path is built under the docs folder. A failure to load it aborts
                ' the run before any form data is built.
                DatFileName = curdir1 & "\docs" & "\" & DatFileName
                If xmlTeplateFileToGridd(DatFileName, 1, 4, -1, False) = False Then
                    'PaperReturn
                    PaperReturn_Auto = 0
                    PaperReturn_AutoFileName = ""
                    frmforms_form_name = ""
                    FSO = Nothing
                    Exit Function
                End If
            End If


            ' strval is reused as the last column index. The For bound was evaluated when the loop
            ' began, so this does not change how many files are processed.
            strval = frmmain.Msfg_JSONFILEDATA.Cols - 1
            PaperReturn_Auto = 2 'if 2 than Jsondata extract in frm_forms
            ' Only the first file builds the form grid from the table; later files merge their
            ' values into it.
            If firstTimeData = 1 Then
                'IF make value false then plz goes into procedure for more info go in it
                If dataforforms_30(MDIItax.MSFGforms, tblName, ConOtherAY, sortcol, GetPR) = False Then
                    'PaperReturn
                    PaperReturn_Auto = 0
                    PaperReturn_AutoFileName = ""
                    frmforms_form_name = ""
                    frmmain.Msfg_JSONFILEDATA = Nothing
                    FSO = Nothing
                    Exit Function
                End If
            End If


            GetValuesFromJSON_ForPaperReturn(strval, frmmain.Msfg_JSONFILEDATA, frmmain.msfgxml)
            frmmain.Msfg_JSONFILEDATA = Nothing
        Next

        ' The target file name is published in PaperReturn_AutoFileName during the template fill
        ' and cleared afterwards, and any old copy of that file is deleted first.
        PaperReturn_AutoFileName = paperRetrunfile
        If FSO.FileExists(PaperReturn_AutoFileName) Then DeleteFileNew(PaperReturn_AutoFileName, "GeneratePaperRetrunForJSON", "")
        ' The caller's frmforms_form_name is saved here and restored after the DOTFILE lookup,
        ' which reads it.
        formname_ = frmforms_form_name
        frmforms_form_name = UCase(Trim(FormName))
        Value_D = frmforms_table_get("DOTFILE", False) & ".kts"
        If is_paircoljson = True Then
            Value_D = Replace(Value_D, "GSTR1", "GSTR1IFF")
        End If

        RestructureValueCol_GST(MDIItax.MSFGforms, True)
        ' The annual 4A Excel report skips the template fill and keeps only the restructured
        ' values in MSFGforms.
        If gstr4a_annual_xl_report Then
        Else
            find_and_replace_rtf(MDIItax.MSFGforms, Value_D, Nothing, False, 0, "", False)
        End If
        frmforms_form_name = formname_
        PaperReturn_AutoFileName = ""
        If PaperReturn_Auto <> 3 Then
            GeneratePaperRetrunForJSON = True
        End If
        PaperReturn_Auto = 0

        FSO = Nothing
        Exit Function

' The return value stays False, and the error-path state is cleared the same way as the other
' failure exits.
FuncError:
        'PaperReturn
        PaperReturn_Auto = 0
        PaperReturn_AutoFileName = ""
        frmforms_form_name = ""

        ans = Err.Description & Space(10) & "GeneratePaperRetrunForJSON"
        msglog(ans, False, True)
    End Function

    ''' <summary>
    ''' Returns the folder holding the JSON files for the row, or "" on error. It also sets gstrform
    ''' to the form number and FileNameStr to the comma-separated file names.
    ''' </summary>
    Private Function Search_And_GetJsonfile(ByRef gstrform As String, _
                                            ByRef FileNameStr As String, _
                                            ByVal SubtbleParentrow As Integer, _
                                            Optional ByVal Tokeylogic As Boolean = False, _
                                            Optional ByVal returnpart As Byte = 0, _
                                            Optional ByRef issubwindowclick As Byte = 0) As String
        Dim tempstring As String
        Dim json_file_Arry() As String
        Dim strval As Integer
        Dim Param_string As String
        Dim ans As String
        Dim quater_tositename As String
        Dim geninvoiceID As String
        Dim geninvoiceUNQKey As String
        Dim geninvX As Integer
        Dim NParent As String


        On Error GoTo FuncError
        Search_And_GetJsonfile = ""
        tempstring = ""
        geninvoiceID = ""

        ' A click from the sub-window takes returnpart from the GSTR3BCASH parent group instead of
        ' the argument.
        If issubwindowclick = 1 Then
            If InStr(1, getSpaceColSpecialStringValues(frmfbt.msfg1.TextMatrix(filemodule.rowselsub, 27), "PARENTGRPID", 3), "GSTR3BCASH") > 0 Then
                returnpart = return_part_value(getSpaceColSpecialStringValues(readwrite_GSTcomp("R", filemodule.rowselsub, 27, "", "", "", 0, Nothing, ""), "PARENTGRPID", 3), "GSTR3BCASH")
            End If
        End If

        ' Normal mode reads the request ids from column 27 and the unique key from column 35.
        ' Token mode uses a fixed request label and takes the key from TOKENUNQ instead.
        If Tokeylogic = False Then

            NParent = frmfbt.msfg1.TextMatrix(SubtbleParentrow, 27)
            Param_string = getSpaceColSpecialStringValues(NParent, "JSONREQID", returnpart)

            NParent = frmfbt.msfg1.TextMatrix(SubtbleParentrow, 35)
            geninvoiceUNQKey = getSpaceColSpecialStringValues(NParent, "GETUNQKEY", returnpart)
        Else
            Param_string = "All - Get File Details"
            NParent = frmfbt.msfg1.TextMatrix(SubtbleParentrow, 35)
            geninvoiceUNQKey = getSpaceColSpecialStringValues(NParent, "TOKENUNQ", returnpart)
            NParent = frmfbt.msfg1.TextMatrix(SubtbleParentrow, 27)
            geninvoiceID = getSpaceColSpecialStringValues(NParent, "JSONREQID", returnpart)

        End If

        ' Each non-blank id becomes key_id.json, joined by commas. For example, key K with ids
        ' "A,B" gives "K_A.json,K_B.json", while a single id A gives "K_A.json," with a trailing
        ' comma.
        If InStr(1, Param_string, ",") > 0 Then
            json_file_Arry = Split(Param_string, ",")
            If Param_string = "" Then
                strval = -1
            Else
                strval = UBound(json_file_Arry)
            End If

            For geninvX = LBound(json_file_Arry) To strval
                If Trim(json_file_Arry(geninvX)) <> "" Then
                    If Trim(tempstring) <> "" Then
                        tempstring = tempstring & "," & geninvoiceUNQKey & "_" & json_file_Arry(geninvX) & ".json"
                    Else
                        tempstring = geninvoiceUNQKey & "_" & json_file_Arry(geninvX) & ".json"
                    End If
                End If
            Next
        Else
            tempstring = geninvoiceUNQKey & "_" & Param_string & ".json,"
        End If
        FileNameStr = tempstring

        ' The form comes from the parent group when there is no hyphen, otherwise from the text
        ' before the first hyphen. In token mode this is "All ", which is trimmed into the "All"
        ' folder.
        If InStr(1, Param_string, "-") = 0 Then
            gstrform = Trim(getSpaceColSpecialStringValues(readwrite_GSTcomp("R", SubtbleParentrow, 27, "", "", "", 0, Nothing, ""), "PARENTGRPID", returnpart))
        Else
            gstrform = Mid(Param_string, 1, InStr(1, Param_string, "-") - 1)
        End If
        ' Keeps only the text after GSTR, so "GSTR3B" becomes "3B", which is used in the folder
        ' name below.
        If Tokeylogic = False Then
            gstrform = Trim(Mid(gstrform, InStr(1, gstrform, "GSTR", vbTextCompare) + Len("GSTR")))
        End If
        ' With no unique key, the path stays "", though FileNameStr and gstrform are already set.
        If geninvoiceUNQKey = "" Then
            Exit Function
        End If

        If UCase(Trim(frmmain.msfg1.TextMatrix(7, 24))) = "GSTIN" Then
            quater_tositename = Replace$(frmmain.txtname(11).Text, " ", "") 'GSTIN = 11
        Else
            quater_tositename = frmmain.txtname(xlFilterNoFill).Text
        End If

        Dim Strs2 As String
        ' The period folder is the current month, or "Annual" when no month is selected.
        Strs2 = get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GetGSTCurMonth", ""))

        If UCase$(Trim(Strs2)) = "SELECT MONTH" Then
            Strs2 = "Annual"
        End If

        ' For example: <GSTdata>\E-returns\<txtname(2)>\downloaded\<site>\<month>\GSTR3B\.
        If Tokeylogic = False Then
            Search_And_GetJsonfile = filemodule.GSTdata_folder_path & "\E-returns\" & frmmain.txtname(2).Text & "\downloaded\" & quater_tositename & "\" & Strs2 & "\GSTR" & gstrform & "\"
        Else
            Search_And_GetJsonfile = filemodule.GSTdata_folder_path & "\E-returns\" & frmmain.txtname(2).Text & "\downloaded\" & quater_tositename & "\" & Strs2 & "\" & Trim(gstrform) & "\"

            ' In token mode, gstrform is replaced by the request id's prefix with GSTR removed, so
            ' the caller still receives a bare form number.
            If InStr(1, geninvoiceID, "-") > 0 Then gstrform = Mid(geninvoiceID, 1, InStr(1, geninvoiceID, "-") - 1)
            gstrform = Replace$(Trim(gstrform), "GSTR", "", 1, -1, vbTextCompare)

        End If

        Exit Function
FuncError:
        ans = Err.Description & Space(10) & "Serach_And_GetJsonfile"
        msglog(ans, False, True)


    End Function
    ''' <summary>
    ''' Processes only the first worksheet whose name matches sheetname, ignoring case.
    ''' cr_amendments_exists is only ever set True, for the three 4A credit-note and amendment
    ''' sheets, so it accumulates across calls.
    ''' </summary>
    Public Sub find_and_replace_GStr4a_xl(ByRef MSFGforms As AxwingridCAERPV1.Axwingrid, ByVal ExcelPath As String, sheetname As String, ByRef xlapp As Object, ByRef xlWB As Object, ByRef xlSH As Object, ByRef cr_amendments_exists As Boolean)
        Dim last_row_LBL As Integer, I As Integer
        Dim Row_start As Integer
        Dim ans As String
        Dim is_sheet_exists As Boolean
        On Error GoTo FuncError:


        Row_start = 1

        ' Excel worksheet indexes start at 1, which is why Row_start is 1 and the loop runs to the
        ' sheet count.
        last_row_LBL = xlWB.Worksheets.count()

        'work should be compared if any .Maybe skipping in the case of variables name
        For I = Row_start To last_row_LBL


            If UCase(Trim(sheetname)) = UCase(Trim(xlWB.Worksheets(I).Name)) Then
                find_and_replace_xl_sheetwise(MSFGforms, xlWB, I, is_sheet_exists)
                If is_sheet_exists Then
                    If UCase(Trim(sheetname)) = UCase(Trim("4A (B2B amendment)")) Or _
                       UCase(Trim(sheetname)) = UCase(Trim("4A (Cr. Notes)")) Or _
                       UCase(Trim(sheetname)) = UCase(Trim("4A (Cr. notes amendment)")) Then
                        cr_amendments_exists = True
                    End If
                End If
                Exit For
            End If

        Next

        Exit Sub
FuncError:

        ans = Err.Description & Space(10) & "find_and_replace_GStr4a_xl_xl"
        msglog(ans, False, True)

    End Sub


End Module
