' Converts a parsed Form 26AS text grid into blocks, one for each section described by a rules
' grid, and writes each section's start and end rows back into the rules grid. For each rules row
' the routine does one of two things. It appends prefill JSON data held in a temporary
' frmmain.MsfgInter grid (assessment years from 2023), or it finds the section between text
' markers. It then copies parent-row fields into detail rows, tags each row with the section id
' and deletes rows flagged for removal. Three helper columns are added first; two are moved to the
' front at the end and the flag column is dropped.
Imports System.Math
Imports System.Security.Cryptography.X509Certificates
Imports System.Security.Principal
Imports AxwingridCAERPV1

Partial Friend Class frmEreturnSubmit
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Rules grid columns used: 0 is the section id (may be "|"-separated alternatives), 4 is an
    ''' argument string read with getArgColVal, 5 and 6 receive the start and end rows (-1 when
    ''' skipped), 9 and 10 hold start and end marker texts, 11 holds the "by" spec.
    ''' inform_user_data_not_imported is set to 1 when prefill tags only partly match and to 3 when
    ''' an error is trapped.
    ''' </summary>
    Private Sub Append_data_to_grd(ByRef Msfg_form26ASgrid As AxwingridCAERPV1.Axwingrid, ByRef Msfg_Read26AS As AxwingridCAERPV1.Axwingrid, Optional ByRef inform_user_data_not_imported As Byte = 0)
        Dim destaddr As String
        Dim m As Integer, k As Integer, n As Integer
        Dim appriskcol As Integer, selectcolnum As Integer
        Dim granddate As String, vignumstr As String, by As String
        Dim numofcombinefieldsafter As Integer, AcknowledgementNo_ColNo As Integer
        Dim numtospr As Integer
        Dim i As Integer, c As Integer, r As Integer
        Dim results() As String
        Dim AR() As String = Nothing
        Dim CAP(), CAM() As String, p As Integer, FP As Integer
        Dim cmr As Integer, tr As Integer, ProperCase As Integer, TanSpace As Integer, fromAyRowStart As Integer
        Dim Add_SlNo_AyCol_CellPos As Integer, SAlNo_ColNo As Integer, remove_flag_col As Integer, sourcerowposfromAyCol As Integer, destrowposfromAyCol As Integer, totalrowsmatched As Integer
        Dim XValue_count As Integer, XValue_Blank_col_num As Integer
        Dim temprownum As Integer, Line_No_flag As Integer, copyRowNo As Integer, tempcolnum As Integer
        Dim array_form26as_data() As String
        Dim blankrow As Byte, tag_matched As Byte, all_cols_blank As Byte
        Dim regex_tokens_pointer_val As Byte, cnt_ui_blank_tag As Integer
        Dim cnt_ui_ignore_tag As Integer

        Dim errmsg As String = ""
        On Error GoTo erl
        Dim AD As Integer, AV As Integer, ctr As Integer
        Dim ui_tag_found As Boolean

        ctr = 0
        ' Three helper columns go on the right edge: the remove flag (Cols-3), the count of used
        ' columns written on each section's first row (Cols-2) and the section id for each row
        ' (Cols-1). Data columns thus stay at 0..Cols-4.
        Msfg_form26ASgrid.Cols = Msfg_form26ASgrid.Cols + 3
        Add_SlNo_AyCol_CellPos = Msfg_form26ASgrid.Cols - 1
        SAlNo_ColNo = Msfg_form26ASgrid.Cols - 2
        remove_flag_col = Msfg_form26ASgrid.Cols - 3
        Dim key As String = "26AS_SlNoColName"
        Dim asrRowStartPos As Integer
        Dim ToFindSign As String = ""
        ' Text in column 1 that marks a "Sl.No." heading row inside a section; it is compared
        ' upper-cased and trimmed.
        Dim slnocolname As String = UCase(Trim(GetGlobalConstantValue(key, "")))
        CAP = Nothing
        CAM = Nothing
        FP = -1

        ' Loads prefill JSON into an MsfgInter element. The code below treats FP other than -1 as
        ' an element to unload and regex_tokens_pointer_val = 1 as data ready to use. Setting it
        ' to 0 later turns prefill off for all remaining rules rows.
        import_adv_sa_tax_from_prefill_json(FP, regex_tokens_pointer_val, inform_user_data_not_imported)
        Dim array_ignore_ui_tags() As String
        Dim array_ui_tag_name() As String
        Dim ui_col_count As Integer
        asrRowStartPos = -1
        ' Counters and positions for each section are reset here because they are shared across
        ' iterations; asrRowStartPos = -1 means the last used row has not been found yet.
        For fromAyRowStart = 0 To Msfg_Read26AS.Rows - 1
            AD = 0
            ui_col_count = 0
            selectcolnum = 1
            asrRowStartPos = -1
            temprownum = -1
            XValue_count = 0
            tempcolnum = -1
            cnt_ui_blank_tag = 0
            cnt_ui_ignore_tag = 0
            tag_matched = 0
            totalrowsmatched = 0
            ToFindSign = "PREFILL_JSON"
            ' VB And evaluates both sides. The prefill path applies only when the rules row asks
            ' for it and the assessment year starts at 2023 or later.
            If getArgColVal(ToFindSign, Msfg_Read26AS.get_TextMatrix(fromAyRowStart, 4)) = "YES" And filemodule.ay_First_part >= 2023 Then
                If regex_tokens_pointer_val = 1 Then

                    ToFindSign = "PREFILL_JSON_COLTAGS"
                    ' Both tag lists are "^"-separated and line up by position with
                    ' PREFILL_JSON_COLNAMES read further down, so the Nth tag fills the Nth column
                    ' name.
                    array_ui_tag_name = Split(getArgColVal(ToFindSign, Msfg_Read26AS.get_TextMatrix(fromAyRowStart, 4)), "^")
                    ToFindSign = "PREFILL_JSON_IGNORE_TAGS"
                    array_ignore_ui_tags = Split(getArgColVal(ToFindSign, Msfg_Read26AS.get_TextMatrix(fromAyRowStart, 4)), "^")
                    ui_tag_found = False
                    ' Each expected tag counts as found when column 0 of the MsfgInter grid holds
                    ' it, ignoring case and spaces. Otherwise it counts as ignored when it appears
                    ' in the ignore list; the ignore entries themselves are not trimmed.
                    For AD = LBound(array_ui_tag_name) To UBound(array_ui_tag_name)
                        tag_matched = 0
                        For AV = 0 To frmmain.MsfgInter(FP).Rows - 1
                            If UCase(Trim(frmmain.MsfgInter(FP).get_TextMatrix(AV, 0))) = UCase(Trim(array_ui_tag_name(AD))) Then
                                cnt_ui_blank_tag = cnt_ui_blank_tag + 1
                                tag_matched = 1
                                Exit For
                            End If
                        Next
                        If tag_matched = 0 Then
                            For ctr = LBound(array_ignore_ui_tags) To UBound(array_ignore_ui_tags)
                                If UCase(Trim(array_ui_tag_name(AD))) = UCase(array_ignore_ui_tags(ctr)) Then
                                    cnt_ui_ignore_tag = cnt_ui_ignore_tag + 1
                                    Exit For
                                End If
                            Next
                        End If
                    Next
                    ' Every tag must be found or ignored. Example: 5 tags, 3 found and 1 ignored
                    ' gives 4 against 5, so the section is skipped. Because 3 were found, the user
                    ' is told data was not imported and prefill is switched off for the rest. With
                    ' 0 found the section is skipped silently.
                    If array_ui_tag_name.Length <> cnt_ui_blank_tag + cnt_ui_ignore_tag Then
                        If cnt_ui_blank_tag <> 0 Then
                            inform_user_data_not_imported = 1
                            regex_tokens_pointer_val = 0
                            SpecialErrorMsgLog("Form26as_Prefill_json_Error_Tag_mismatch", "Append_data_to_grd", "", Nothing, True, False, False, False, -1)
                        End If
                        ' -1 in columns 5 and 6 marks the section as absent. The state for this
                        ' section is cleared here because the reset at the end of the loop is
                        ' bypassed.
                        Msfg_Read26AS.set_TextMatrix(fromAyRowStart, 5, "-1")
                        Msfg_Read26AS.set_TextMatrix(fromAyRowStart, 6, "-1")
                        numtospr = 0
                        blankrow = 0
                        appriskcol = -1
                        AR = Nothing
                        CAP = Nothing
                        CAM = Nothing
                        array_ui_tag_name = Nothing
                        array_ignore_ui_tags = Nothing
                        Continue For
                    End If

                    ' Scans from the bottom for the last row with any non-blank cell. The new
                    ' block starts two rows below it, leaving one blank row that becomes the
                    ' section's start row.
                    For AD = Msfg_form26ASgrid.Rows - 1 To 0 Step -1
                        For AV = 0 To Msfg_form26ASgrid.Cols - 1
                            If Trim(Msfg_form26ASgrid.get_TextMatrix(AD, AV)) <> "" Then
                                asrRowStartPos = AD
                                Exit For
                            End If
                        Next
                        If asrRowStartPos <> -1 Then
                            temprownum = asrRowStartPos + 2
                            Exit For
                        End If
                    Next
                    ToFindSign = "PREFILL_JSON_COLNAMES"
                    array_form26as_data = Split(getArgColVal(ToFindSign, Msfg_Read26AS.get_TextMatrix(fromAyRowStart, 4)), "^")
                    For AD = LBound(array_ui_tag_name) To UBound(array_ui_tag_name)
                        tempcolnum = AD + 1
                        ' The header row can lie up to two rows past the end. Example: a 10-row
                        ' grid whose last used row is 9 gives temprownum 11; the first check grows
                        ' Rows to 11 and the second to 12, so row 11 exists.
                        If Msfg_form26ASgrid.Rows <= temprownum Then
                            Msfg_form26ASgrid.Rows = Msfg_form26ASgrid.Rows + 1
                        End If
                        If Msfg_form26ASgrid.Rows <= temprownum Then
                            Msfg_form26ASgrid.Rows = Msfg_form26ASgrid.Rows + 1
                        End If
                        ' Column names go into the header row from column 1 onward; column 0 is
                        ' left for the section id after the helper columns move.
                        Msfg_form26ASgrid.set_TextMatrix(temprownum, tempcolnum, array_form26as_data(AD))
                        For AV = 0 To frmmain.MsfgInter(FP).Rows - 1
                            If UCase(Trim(frmmain.MsfgInter(FP).get_TextMatrix(AV, 0))) = UCase(Trim(array_ui_tag_name(AD))) Then
                                ' MsfgInter column 2 holds how many values the tag has, and
                                ' columns 3 onward hold the values. Value k therefore goes to row
                                ' temprownum + k under this tag's column. Rows are appended one at
                                ' a time as a longer tag needs them.
                                XValue_count = CInt(Val(frmmain.MsfgInter(FP).get_TextMatrix(AV, 2)))
                                copyRowNo = 0
                                For ui_col_count = 1 To XValue_count
                                    copyRowNo = copyRowNo + 1
                                    If Msfg_form26ASgrid.Rows <= temprownum + copyRowNo Then
                                        Msfg_form26ASgrid.Rows = Msfg_form26ASgrid.Rows + 1
                                        ' Only rows actually added are counted.
                                        totalrowsmatched = totalrowsmatched + 1
                                    End If
                                    ToFindSign = "FORMAT_DATE_COLUMN_NAME"
                                    ' Only the column named by FORMAT_DATE_COLUMN_NAME is passed
                                    ' through datevalidity; all other values are copied as they
                                    ' are.
                                    If UCase(Trim(getArgColVal(ToFindSign, Msfg_Read26AS.get_TextMatrix(fromAyRowStart, 4)))) = UCase(Trim(array_form26as_data(AD))) Then
                                        Msfg_form26ASgrid.set_TextMatrix(temprownum + copyRowNo, tempcolnum, datevalidity(frmmain.MsfgInter(FP).get_TextMatrix(AV, 2 + ui_col_count), 0, 1))
                                    Else
                                        Msfg_form26ASgrid.set_TextMatrix(temprownum + copyRowNo, tempcolnum, frmmain.MsfgInter(FP).get_TextMatrix(AV, 2 + ui_col_count))
                                    End If
                                Next
                                Exit For
                            End If
                        Next
                    Next
                    array_ui_tag_name = Nothing
                    array_form26as_data = Nothing
                    array_ignore_ui_tags = Nothing
                    ' ui_col_count is reused here as a row index. Walking upward from the last row
                    ' to the header row, rows whose every cell is blank are removed; going
                    ' bottom-up keeps the indices still to be visited valid.
                    For ui_col_count = Msfg_form26ASgrid.Rows - 1 To temprownum Step -1
                        For c = 0 To Msfg_form26ASgrid.Cols - 1
                            If Trim(Msfg_form26ASgrid.get_TextMatrix(ui_col_count, c)) = "" Then
                                all_cols_blank = 1
                            Else
                                all_cols_blank = 0
                                Exit For
                            End If
                        Next
                        If all_cols_blank = 1 Then
                            Msfg_form26ASgrid.RemoveItem(ui_col_count)
                            totalrowsmatched = totalrowsmatched - 1
                        End If
                    Next
                    XValue_Blank_col_num = -1
                    ToFindSign = "VALUE_BLANK_COLS_NAME"
                    ' When a column name is given, it is looked up in the header row, and its
                    ' blank cells in the rows below are filled with the VALUE_FOR_BLANK_COLUMN
                    ' argument. A result of -1 from getcolnum leaves the rows untouched.
                    If Trim(getArgColVal(ToFindSign, Msfg_Read26AS.get_TextMatrix(fromAyRowStart, 4))) <> "" Then
                        ToFindSign = "VALUE_BLANK_COLS_NAME"
                        XValue_Blank_col_num = getcolnum(Trim(getArgColVal(ToFindSign, Msfg_Read26AS.get_TextMatrix(fromAyRowStart, 4))), Msfg_form26ASgrid, temprownum, "", False)
                    End If
                    If XValue_Blank_col_num <> -1 Then
                        For ui_col_count = temprownum + 1 To Msfg_form26ASgrid.Rows - 1
                            If Trim(Msfg_form26ASgrid.get_TextMatrix(ui_col_count, XValue_Blank_col_num)) = "" Then
                                Msfg_form26ASgrid.set_TextMatrix(ui_col_count, XValue_Blank_col_num, Trim(getArgColVal("VALUE_FOR_BLANK_COLUMN", Msfg_Read26AS.get_TextMatrix(fromAyRowStart, 4))))
                            End If
                        Next
                    End If
                Else
                    ' Prefill is requested but was not loaded, or an earlier mismatch switched it
                    ' off, so this section is marked absent and skipped.
                    Msfg_Read26AS.set_TextMatrix(fromAyRowStart, 5, "-1")
                    Msfg_Read26AS.set_TextMatrix(fromAyRowStart, 6, "-1")
                    numtospr = 0
                    blankrow = 0
                    appriskcol = -1
                    AR = Nothing
                    CAP = Nothing
                    CAM = Nothing
                    Continue For
                End If
            End If

            Line_No_flag = 0

            ' Start markers, end markers and the "by" spec for the section, taken from columns 9,
            ' 10 and 11.
            granddate = Msfg_Read26AS.get_TextMatrix(fromAyRowStart, 9)
            vignumstr = Msfg_Read26AS.get_TextMatrix(fromAyRowStart, 10)
            by = Trim(Msfg_Read26AS.get_TextMatrix(fromAyRowStart, 11))

            ToFindSign = "PREFILL_JSON"
            If getArgColVal(ToFindSign, Msfg_Read26AS.get_TextMatrix(fromAyRowStart, 4)) = "YES" And filemodule.ay_First_part >= 2023 And regex_tokens_pointer_val = 1 Then

                ' For prefill data the range starts at the blank separator row, so row start+1 is
                ' the header just written. The range runs to one past the last grid row.
                sourcerowposfromAyCol = asrRowStartPos + 1
                destrowposfromAyCol = Msfg_form26ASgrid.Rows

            Else
                results = Nothing
                ' With "|"-separated markers, the first one that getrownum finds in column 1 gives
                ' the start row; later alternatives are not tried once one matches. -1 means none
                ' was found.
                If InStr(1, granddate, "|") > 0 Then
                    results = Split(granddate, "|")
                    If granddate = "" Then
                        m = -1
                    Else
                        m = UBound(results)
                    End If
                    For i = LBound(results) To m
                        destaddr = results(i)
                        sourcerowposfromAyCol = getrownum(destaddr, 1, Msfg_form26ASgrid, 1)
                        If sourcerowposfromAyCol <> -1 Then
                            Exit For
                        End If
                    Next

                Else
                    destaddr = granddate
                    sourcerowposfromAyCol = getrownum(destaddr, 1, Msfg_form26ASgrid, 1)
                End If

                results = Nothing
                ' End markers are resolved the same way; the range used below stops one row before
                ' the end marker row.
                If InStr(1, vignumstr, "|") > 0 Then
                    results = Split(vignumstr, "|")
                    If vignumstr = "" Then
                        k = -1
                    Else
                        k = UBound(results)
                    End If
                    For i = LBound(results) To k
                        destaddr = results(i)
                        destrowposfromAyCol = getrownum(destaddr, 1, Msfg_form26ASgrid, 1)
                        If destrowposfromAyCol <> -1 Then
                            Exit For
                        End If
                    Next

                Else
                    destaddr = vignumstr
                    destrowposfromAyCol = getrownum(destaddr, 1, Msfg_form26ASgrid, 1)
                End If
            End If

            ' The last non-blank column of the row after the start row decides where copied fields
            ' go. If that row is blank, the loop finishes with c = -1.
            If by <> "" Then
                For c = (Msfg_form26ASgrid.Cols - 1) To 0 Step -1
                    If Trim(Msfg_form26ASgrid.get_TextMatrix(sourcerowposfromAyCol + 1, c)) <> "" Then
                        appriskcol = c
                        Exit For
                    End If
                Next
                ' "YES" copies two fields into the two columns right after the last used one;
                ' their source columns are named by the ProperCase and TanSpace arguments.
                ' Example: a last used column of 6 gives targets 7 and 8.
                If UCase(Trim(by)) = "YES" Then
                    AcknowledgementNo_ColNo = c + 1
                    numofcombinefieldsafter = c + 2
                    ProperCase = getcolnum(getArgColVal("ProperCase", Msfg_Read26AS.get_TextMatrix(fromAyRowStart, 4)), Msfg_form26ASgrid, sourcerowposfromAyCol + 1, "", True)
                    TanSpace = getcolnum(getArgColVal("TanSpace", Msfg_Read26AS.get_TextMatrix(fromAyRowStart, 4)), Msfg_form26ASgrid, sourcerowposfromAyCol + 1, "", True)
                Else
                    ' Any other value is a "|"-separated list of heading names; CAP holds their
                    ' source columns and CAM the target columns.
                    Line_No_flag = 1
                    AR = Split(by, "|")
                    If by = "" Then
                        p = -1
                    Else
                        p = UBound(AR)
                    End If
                    ReDim CAP(p)
                    ReDim CAM(p)
                    For i = 0 To p
                        CAP(i) = getcolnum(AR(i), Msfg_form26ASgrid, sourcerowposfromAyCol + 1, "", True)
                    Next i
                    ' Targets are placed after the last used column of row start+3, but only when
                    ' that row lies inside both the grid and the section; otherwise CAM entries
                    ' stay empty. Example: two names and a last used column of 9 give CAM 10 and
                    ' 11.
                    If Msfg_form26ASgrid.Rows - 1 >= sourcerowposfromAyCol + 3 And destrowposfromAyCol - 1 >= sourcerowposfromAyCol + 3 Then
                        For c = (Msfg_form26ASgrid.Cols - 1) To 0 Step -1
                            If Trim(Msfg_form26ASgrid.get_TextMatrix(sourcerowposfromAyCol + 3, c)) <> "" Then
                                appriskcol = c
                                For i = 0 To p
                                    appriskcol = appriskcol + 1
                                    CAM(i) = appriskcol
                                Next i
                                Exit For
                            End If
                        Next c
                    End If
                End If
            End If

            If Line_No_flag = 1 Then
                ' Every row of the section gets the section id; the start row itself is always
                ' flagged for removal.
                For r = sourcerowposfromAyCol To destrowposfromAyCol - 1
                    Msfg_form26ASgrid.set_TextMatrix(r, Add_SlNo_AyCol_CellPos, Msfg_Read26AS.get_TextMatrix(fromAyRowStart, 0))
                    If r <> sourcerowposfromAyCol Then
                        If by <> "" Then
                            ' The first "Sl.No." row gets the cells of row start+1 copied into the
                            ' target columns; later "Sl.No." rows are flagged for removal.
                            ' numtospr then points at the row above the "Sl.No." row, which is
                            ' read as the parent of the detail rows that follow.
                            If UCase(Trim(Msfg_form26ASgrid.get_TextMatrix(r, 1))) = slnocolname Then
                                'Sl.No.
                                If numtospr = 0 Then
                                    For i = 0 To p
                                        If filemodule.ay_First_part >= 2023 Then
                                            ' When a target column reaches the helper area, one
                                            ' column is added. The three helper columns are moved
                                            ' to the last three positions and their indices
                                            ' updated. Example: with 20 columns the helpers sit at
                                            ' 17 to 19; a target of 17 makes 21 columns with
                                            ' helpers at 18 to 20.
                                            If CDbl(CAM(i)) >= Msfg_form26ASgrid.Cols - 3 Then
                                                Msfg_form26ASgrid.Cols = Msfg_form26ASgrid.Cols + 1
                                                Msfg_form26ASgrid.set_ColPosition(Add_SlNo_AyCol_CellPos, Msfg_form26ASgrid.Cols - 1)
                                                Msfg_form26ASgrid.set_ColPosition(SAlNo_ColNo, Msfg_form26ASgrid.Cols - 2)
                                                Msfg_form26ASgrid.set_ColPosition(remove_flag_col, Msfg_form26ASgrid.Cols - 3)
                                                Add_SlNo_AyCol_CellPos = Msfg_form26ASgrid.Cols - 1
                                                SAlNo_ColNo = Msfg_form26ASgrid.Cols - 2
                                                remove_flag_col = Msfg_form26ASgrid.Cols - 3
                                            End If
                                        End If
                                        Msfg_form26ASgrid.set_TextMatrix(r, CInt(CAM(i)), Msfg_form26ASgrid.get_TextMatrix(sourcerowposfromAyCol + 1, CInt(CAP(i))))
                                    Next
                                Else
                                    Msfg_form26ASgrid.set_TextMatrix(r, remove_flag_col, "1")
                                End If
                                numtospr = r - 1
                            Else
                                ' A detail row has a positive number in column 1 and a blank
                                ' column 0, and it receives the parent's fields. Any other row is
                                ' flagged for removal.
                                If Val(Msfg_form26ASgrid.get_TextMatrix(r, 1)) > 0 And Trim(Msfg_form26ASgrid.get_TextMatrix(r, 0)) = "" Then
                                    For i = 0 To p
                                        Msfg_form26ASgrid.set_TextMatrix(r, CInt(CAM(i)), Msfg_form26ASgrid.get_TextMatrix(numtospr, CInt(CAP(i))))
                                    Next
                                Else
                                    Msfg_form26ASgrid.set_TextMatrix(r, remove_flag_col, "1")
                                End If
                            End If
                        End If
                    Else
                        Msfg_form26ASgrid.set_TextMatrix(r, remove_flag_col, "1")
                    End If
                Next
            Else
                ' Same walk as above for the "YES" form, copying the two fixed fields instead of
                ' the listed ones. With an empty "by" spec, only the section id is written and the
                ' start row flagged.
                For r = sourcerowposfromAyCol To destrowposfromAyCol - 1
                    Msfg_form26ASgrid.set_TextMatrix(r, Add_SlNo_AyCol_CellPos, Msfg_Read26AS.get_TextMatrix(fromAyRowStart, 0))
                    If r <> sourcerowposfromAyCol Then
                        If by <> "" Then
                            If UCase(Trim(Msfg_form26ASgrid.get_TextMatrix(r, 1))) = slnocolname Then
                                'Sl.No.
                                If numtospr = 0 Then
                                    Msfg_form26ASgrid.set_TextMatrix(r, AcknowledgementNo_ColNo, Msfg_form26ASgrid.get_TextMatrix(sourcerowposfromAyCol + 1, ProperCase))
                                    Msfg_form26ASgrid.set_TextMatrix(r, numofcombinefieldsafter, Msfg_form26ASgrid.get_TextMatrix(sourcerowposfromAyCol + 1, TanSpace))
                                Else
                                    Msfg_form26ASgrid.set_TextMatrix(r, remove_flag_col, "1")
                                End If
                                numtospr = r - 1
                            Else
                                If Val(Msfg_form26ASgrid.get_TextMatrix(r, 1)) > 0 And Trim(Msfg_form26ASgrid.get_TextMatrix(r, 0)) = "" Then
                                    Msfg_form26ASgrid.set_TextMatrix(r, AcknowledgementNo_ColNo, Msfg_form26ASgrid.get_TextMatrix(numtospr, ProperCase))
                                    Msfg_form26ASgrid.set_TextMatrix(r, numofcombinefieldsafter, Msfg_form26ASgrid.get_TextMatrix(numtospr, TanSpace))
                                Else
                                    Msfg_form26ASgrid.set_TextMatrix(r, remove_flag_col, "1")
                                End If
                            End If
                        End If
                    Else
                        Msfg_form26ASgrid.set_TextMatrix(r, remove_flag_col, "1")
                    End If
                Next r
            End If
            ' blankrow becomes 1 when at least one row of the section is not flagged.
            For r = sourcerowposfromAyCol To destrowposfromAyCol - 1
                If Trim(Msfg_form26ASgrid.get_TextMatrix(r, remove_flag_col)) = "" Then
                    blankrow = 1
                    Exit For
                End If
            Next
            ' If every row was flagged, the row after the start row is unflagged so the section
            ' keeps at least one row.
            If blankrow <> 1 Then
                Msfg_form26ASgrid.set_TextMatrix(sourcerowposfromAyCol + 1, remove_flag_col, "")
            End If 'with the help of blankrow filling YES was not cleared so it is needed

            ' Flagged rows are removed from the bottom up so earlier indices in the range stay
            ' valid.
            For r = destrowposfromAyCol - 1 To sourcerowposfromAyCol Step -1
                If Trim(Msfg_form26ASgrid.get_TextMatrix(r, remove_flag_col)) = "1" Then
                    Msfg_form26ASgrid.RemoveItem(r)
                End If
            Next
            results = Nothing
            ' Removals have shifted the rows, so the start is found again as the first row whose
            ' section-id column matches one of the section ids.
            If InStr(1, Msfg_Read26AS.get_TextMatrix(fromAyRowStart, 0), "|") > 0 Then
                results = Split(Msfg_Read26AS.get_TextMatrix(fromAyRowStart, 0), "|")
                If Msfg_Read26AS.get_TextMatrix(fromAyRowStart, 0) = "" Then
                    n = -1
                Else
                    n = UBound(results)
                End If
                For i = LBound(results) To n
                    destaddr = results(i)
                    sourcerowposfromAyCol = getrownum(destaddr, Add_SlNo_AyCol_CellPos, Msfg_form26ASgrid, 1)
                    If sourcerowposfromAyCol <> -1 Then
                        Exit For
                    End If
                Next
            Else
                sourcerowposfromAyCol = getrownum(Msfg_Read26AS.get_TextMatrix(fromAyRowStart, 0), Add_SlNo_AyCol_CellPos, Msfg_form26ASgrid, 1)
            End If

            results = Nothing
            ' The end is also recomputed. It is found by end marker text, or for prefill data as
            ' one past the last row carrying this section id.
            If InStr(1, vignumstr, "|") > 0 Then
                results = Split(vignumstr, "|")
                If vignumstr = "" Then
                    k = -1
                Else
                    k = UBound(results)
                End If
                For i = LBound(results) To k
                    destaddr = results(i)
                    destrowposfromAyCol = getrownum(destaddr, 1, Msfg_form26ASgrid, 1)
                    If destrowposfromAyCol <> -1 Then
                        Exit For
                    End If
                Next

            Else
                ToFindSign = "PREFILL_JSON"
                If getArgColVal(ToFindSign, Msfg_Read26AS.get_TextMatrix(fromAyRowStart, 4)) = "YES" And filemodule.ay_First_part >= 2023 And regex_tokens_pointer_val = 1 Then
                    For AD = Msfg_form26ASgrid.Rows - 1 To 0 Step -1
                        If UCase(Trim(Msfg_form26ASgrid.get_TextMatrix(AD, Add_SlNo_AyCol_CellPos))) = UCase(Trim(Msfg_Read26AS.get_TextMatrix(fromAyRowStart, 0))) Then

                            destrowposfromAyCol = AD + 1
                            Exit For
                        End If
                    Next
                Else
                    destrowposfromAyCol = getrownum(vignumstr, 1, Msfg_form26ASgrid, 1)
                End If
            End If
            ' Column 5 gets the start row, and column 6 gets the row before the end marker, which
            ' is the last row of the section.
            Msfg_Read26AS.set_TextMatrix(fromAyRowStart, 5, sourcerowposfromAyCol)
            Msfg_Read26AS.set_TextMatrix(fromAyRowStart, 6, destrowposfromAyCol - 1)

            ' Only data columns are scanned, since the helper columns are the last three. The
            ' value written is one more than the last used column of the start row. Example: a
            ' last used column of 5 writes 6.
            For m = 0 To Msfg_form26ASgrid.Cols - 4
                If Trim(Msfg_form26ASgrid.get_TextMatrix(sourcerowposfromAyCol, m)) <> "" Then
                    appriskcol = m
                End If
            Next

            Msfg_form26ASgrid.set_TextMatrix(sourcerowposfromAyCol, SAlNo_ColNo, appriskcol + 1)
            ' numtospr must be 0 again so the next section's first "Sl.No." row is treated as the
            ' first.
            numtospr = 0
            blankrow = 0
            appriskcol = -1
            AR = Nothing
            CAP = Nothing
            CAM = Nothing
        Next

        ' The temporary prefill grid element is unloaded once all sections are done.
        If FP <> -1 Then
            frmmain.MsfgInter.Unload(CShort(FP))
            FP = -1
        End If

        ' Moving the count column to 0 and then the section-id column to 0 leaves the section id
        ' in column 0 and the count in column 1.
        Msfg_form26ASgrid.set_ColPosition(SAlNo_ColNo, 0)
        Msfg_form26ASgrid.set_ColPosition(Add_SlNo_AyCol_CellPos, 0)

        'to remove SlNo blank
        For tr = Msfg_form26ASgrid.Rows - 1 To 0 Step -1
            ' Rows with no section id belong to no section and are removed.
            If Trim(Msfg_form26ASgrid.get_TextMatrix(tr, 0)) = "" Then
                Msfg_form26ASgrid.RemoveItem(tr)
            End If
        Next tr

        ' Row positions changed again, so from 2023 on each section's start and end are taken from
        ' the first contiguous run of rows whose column 0 equals its id. The scan stops when that
        ' run ends.
        If filemodule.ay_First_part >= 2023 Then
            Dim index_form26as As Integer = 0
            For index_form26as = 0 To Msfg_Read26AS.Rows - 1
                Dim index_form26as_end As Integer = -1
                Dim index_form26as_start As Integer = -1
                For i = 0 To Msfg_form26ASgrid.Rows - 1
                    If Msfg_form26ASgrid.get_TextMatrix(i, 0) = Msfg_Read26AS.get_TextMatrix(index_form26as, 0) Then
                        If index_form26as_start = -1 Then index_form26as_start = i
                        index_form26as_end = i
                    Else
                        If index_form26as_start > -1 And index_form26as_end > -1 Then
                            Exit For
                        End If
                    End If
                Next i
                If index_form26as_start > -1 And index_form26as_end > -1 Then
                    Msfg_Read26AS.set_TextMatrix(index_form26as, 5, index_form26as_start)
                    Msfg_Read26AS.set_TextMatrix(index_form26as, 6, index_form26as_end)
                End If
            Next index_form26as
        End If

        ' Rows with id "id=parth" are collected from anywhere in the grid. Only a span of more
        ' than one row that starts after row 0 updates the rules row and sets
        ' Form26as_gstr3b_appl_case, which otherwise stays False.
        If filemodule.ay_First_part >= 2021 Then
            Form26as_gstr3b_appl_case = False
            Dim index_form26as_end As Integer = -1
            Dim index_form26as_start As Integer = -1
            For i = 0 To Msfg_form26ASgrid.Rows - 1
                If Msfg_form26ASgrid.get_TextMatrix(i, 0) = "id=parth" Then
                    If index_form26as_start = -1 Then index_form26as_start = i
                    index_form26as_end = i
                End If
            Next i
            If index_form26as_start > 0 And index_form26as_end > 0 Then
                If index_form26as_start <> index_form26as_end Then
                    For index_form26as As Integer = 0 To Msfg_Read26AS.Rows - 1
                        If Msfg_Read26AS.get_TextMatrix(index_form26as, 0) = "id=parth" Then
                            Form26as_gstr3b_appl_case = True
                            Msfg_Read26AS.set_TextMatrix(index_form26as, 5, index_form26as_start)
                            Msfg_Read26AS.set_TextMatrix(index_form26as, 6, index_form26as_end)
                            Exit For
                        End If
                    Next index_form26as
                End If
            End If
        End If
        ' Drops the last column, which after the moves above is the removal-flag column.
        Msfg_form26ASgrid.Cols = Msfg_form26ASgrid.Cols - 1


        Dim slnocol As Integer, AYcolno As Integer
        ' The row and column of a cell to test are read from the "row" and "aycol" arguments in
        ' cell (0,5) of frmmain's rulesGrid.
        AYcolno = CInt(getArgColVal("row", CStr(CObj(frmmain.Controls("rulesGrid")).get_TextMatrix(0, 5))))
        slnocol = CShort(getArgColVal("aycol", CStr(CObj(frmmain.Controls("rulesGrid")).get_TextMatrix(0, 5))))

        ' Only when that cell holds a seven-character value is the "Date of Deposit" heading
        ' searched for in "id=partc" rows. The first row where it is found has it rewritten with
        ' two spaces between "of" and "Deposit", and the loop then stops.
        If Len(Trim(Msfg_form26ASgrid.get_TextMatrix(AYcolno, slnocol))) = 7 Then
            For cmr = 0 To Msfg_form26ASgrid.Rows - 1
                If UCase(Msfg_form26ASgrid.get_TextMatrix(cmr, 0)) = UCase("id=partc") Then
                    Dim DepositDateCol As Integer
                    DepositDateCol = getcolnum("Date of Deposit", Msfg_form26ASgrid, cmr, "", False) 'Date of  Deposit
                    If DepositDateCol >= 0 Then
                        Msfg_form26ASgrid.set_TextMatrix(cmr, DepositDateCol, "Date of  Deposit")
                        Exit For
                    End If
                End If
            Next cmr
        End If

        Exit Sub
' Any trapped error sets status 3 and unloads the prefill grid if it is still loaded. It shows one
' message for the grid size limit error text and another for all other errors, then logs the
' description with the routine name.
erl:
        errmsg = Err.Description
        inform_user_data_not_imported = 3
        If FP <> -1 Then
            frmmain.MsfgInter.Unload(CShort(FP))
            FP = -1
        End If

        If InStr(errmsg, "Invalid Col value. (Rows X Cols) cannot exceed (30000 X 100) in Limited version.", vbTextCompare) > 0 Then
            MsgWelrezo("3077", "", "", "")
        Else
            MsgWelrezo("3078", "", "", "")
        End If
        msglog(errmsg & Space(10) & "FrmEret_Append_data_to_grd", False, True)

        errmsg = ""
    End Sub

End Class
