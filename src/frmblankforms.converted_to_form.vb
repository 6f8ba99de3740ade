' Moves one staged import record into the main return form; the record is held as one row per
' staging table, keyed by the ID in chk. The staging tables named by
' GetTableNamelist_FromconvertorFormula are opened through impc. The record is then screened for a
' PAN already saved as a file, a blank status, a blank residential status and a status blocked for
' the year; a rejection deletes the staged rows, reports the reason and returns 0. An accepted
' record drives a walk over the year's formula table, whose matching rows pull values out of the
' staging recordsets and fill three detail grids through Convertor_importAndPrepareGrid. Those
' grids are imported into the main grid, formulas are recomputed, return details are filled and
' the staged rows are deleted before returning 1. With IsMassImport set, outcomes become rows in
' msfgImported instead of messages, and a nonzero is_3cdjsonImport skips the screening and the
' main-grid status steps.
Imports Scripting
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class frmblankforms
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns 1 when the main path finishes, including when the first staging table has no row.
    ''' Each early rejection exit and the error handler leave the Byte at its default 0.
    ''' </summary>
    Private Function converted_to_form(ByVal IsMassImport As Boolean) As Byte
        On Error GoTo ErrHandler

        Dim frow As Integer
        Dim ay As String
        Dim cw As Boolean
        Dim dd As Integer
        Dim da As String
        Dim tt As Integer
        Dim Cant_import As Boolean
        Dim allocatedRows As Integer
        Dim fldItemLeft() As String
        Dim rec_Loop As ADODB.Recordset
        Dim s1 As String
        Dim cntrow As Integer
        Dim arrcape2() As String
        Dim v As Integer
        Dim v1 As Integer
        Dim loop_colname As Byte
        Dim strCallArr() As String
        Dim FormName As String
        Dim cnt As Integer
        Dim strt As Integer
        Dim UI1BtnCap As String
        Dim UI2BtnCap As String
        Dim UI3BtnCap As String
        Dim tbllst() As String
        Dim cntTblLst As Integer
        Dim rec_res() As ADODB.Recordset
        Dim s2 As String
        Dim s3 As String
        Dim savInfoptr As Integer

        Dim pBar As ProgressBar
        Dim s_Frm As String

        Dim fs As FileSystemObject
        Dim xp As String
        Dim iRowNowI As Integer
        Dim s_Msg As String
        Dim s_New As String
        Dim s As String
        Dim loopColNames As String
        Dim strPat As String
        Dim strPatPart1 As String
        Dim lColSel As Integer
        Dim lindex As Integer
        Dim lleft As Integer
        Dim strmu() As String
        Dim gOnErAr_colValDet(,) As String
        Dim s_Formula As String
        Dim ss_Formula As String
        Dim xmlitrnum As String
        Dim tx_w3 As String
        Dim tx_w4 As String
        Dim tx_w5 As String
        Dim tmp_formula As String
        Dim datevalue As String
        Dim ayYear As Integer

        ' -2 means the table list has not been split yet. The error handler tests for it and skips
        ' closing the staging recordsets.
        cntTblLst = -2
        lleft = -2
        rec_Loop = Nothing
        strPatPart1 = ""
        strPat = ""
        fldItemLeft = Nothing
        gOnErAr_colValDet = Nothing
        strmu = Nothing
        s3 = ""
        tx_w5 = ""
        xmlitrnum = ""

        Dim LockDisp As Boolean
        ' LockDisp captures the main grid's redraw state before anything changes it, so the error
        ' handler can put it back if a failure happens while redraw is switched off during
        ' recalculation.
        LockDisp = frmmain.msfg1.Redraw
        fs = New FileSystemObject

        ' msfgDet starts empty here; its column count is widened again once the shared column
        ' layout is known.
        msfgDet.Rows = 0
        msfgDet.Cols = 3


        ' frow is copied from filemodule and written back before the later exits, since routines
        ' called below can move filemodule.frow.
        frow = filemodule.frow
        ' At or past the tested year, the formula table name is built from characters 3–4 and 8–9
        ' of AssYear; earlier years share one fixed table.
        If filemodule.ay_First_part >= 2016 Then
            ay = "Formula_" & Mid(AssYear, 3, 2) & Mid(AssYear, 8, 2)
        Else
            ay = "Formula_1516B"
        End If

        ' Table names arrive '|'-separated. An empty list sets cntTblLst to -1 so the table loops
        ' run zero times.
        s2 = GetTableNamelist_FromconvertorFormula()
        tbllst = Split(s2, "|")

        If s2 = "" Then
            cntTblLst = -1
        Else
            cntTblLst = UBound(tbllst)
        End If

        ' One recordset per staging table, each filtered to the ID in chk and opened updatable so
        ' its current row can be deleted later.
        ReDim rec_res(cntTblLst)
        For tt = LBound(tbllst) To cntTblLst
            rec_res(tt) = New ADODB.Recordset
            rec_res(tt).Open("select * from " & tbllst(tt) & " where ID=" & chk, impc, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
        Next
        ' The whole import depends on the first staging table having a row; otherwise the function
        ' only closes the recordsets and returns 1.
        If Not rec_res(0).EOF And Not rec_res(0).BOF Then
            For tt = LBound(tbllst) To cntTblLst
                If Not rec_res(tt).EOF Then
                    rec_res(tt).MoveFirst()
                End If
                ' savInfoptr indexes the staging table named Details, which supplies PAN, name,
                ' status and year below; without such a table it stays 0.
                If tbllst(tt) = "Details" Then
                    savInfoptr = tt
                End If
            Next
            ' The four screening checks below run only when is_3cdjsonImport is zero.
            If is_3cdjsonImport = 0 Then
                If Not IsDBNull(rec_res(savInfoptr).Fields("PAN").Value) Then
                    da = rec_res(savInfoptr).Fields("PAN").Value
                    da = Replace(da, " ", "")
                    If Not da = "" Then
                        ' The PAN, with spaces removed, is looked up for a saved file path; a
                        ' returned path that also exists on disk counts as a duplicate.
                        xp = GetFirmFilePathFromMISGivenPAN(da, False, False, "", False)

                        If Not xp = "" Then

                            If fs.FileExists(xp) Then
                                ' In mass import the duplicate is only logged and Cant_import
                                ' stays False, so the record is always discarded. Interactively, a
                                ' Yes answer sets Cant_import, which skips the discard and lets
                                ' the import carry on.
                                If IsMassImport = True Then
                                    msfgImported.AddItem("")
                                    iRowNowI = msfgImported.Rows - 1
                                    msfgImported.set_TextMatrix(iRowNowI, 0, rec_res(savInfoptr).Fields("Name").Value)
                                    msfgImported.set_TextMatrix(iRowNowI, 1, rec_res(savInfoptr).Fields("PAN").Value)
                                    ' The year column shows the stored year, a hyphen and Str of
                                    ' the next year; Str puts a leading space before a positive
                                    ' number.
                                    msfgImported.set_TextMatrix(iRowNowI, 2, rec_res(savInfoptr).Fields("AssessmentYear").Value.ToString & "-" & Str(Val(rec_res(savInfoptr).Fields("AssessmentYear").Value) + 1))
                                    msfgImported.set_TextMatrix(iRowNowI, 3, "File having same PAN already exists. (Tax File path:" & xp & ")")
                                Else
                                    s_Msg = "The following file with same PAN has been already saved. Please check whether you are creating a duplicate file!" & vbCrLf & _
                                             vbCrLf & "File name         - " & fs.GetFileName(xp) & vbCrLf & _
                                             "Path of the file - " & fs.GetParentFolderName(xp) & vbCrLf & _
                                             "Do you want to continue importing?"

                                    If MsgBoxvb6(s_Msg, MsgBoxStyle.Information + MsgBoxStyle.YesNo, "Welrezo") = vbYes Then
                                        Cant_import = True
                                    End If
                                End If

                                ' Discarding deletes the current row in each staging table before
                                ' closing it, so the same ID is not staged again.
                                If Not Cant_import Then
                                    For tt = LBound(tbllst) To cntTblLst
                                        If Not rec_res(tt).EOF Then rec_res(tt).Delete(ADODB.AffectEnum.adAffectCurrent)
                                    Next tt
                                    For tt = LBound(tbllst) To cntTblLst
                                        rec_res(tt).Close()
                                        rec_res(tt) = Nothing
                                    Next tt
                                    chk = ""
                                    fs = Nothing
                                    Exit Function
                                End If
                            End If
                        End If
                    End If
                End If

                ' The Then branch is empty: a status that is present and not blank passes, while a
                ' null or blank one falls to the rejection below.
                If Not IsDBNull(rec_res(savInfoptr).Fields("status").Value) AndAlso Not Trim(rec_res(savInfoptr).Fields("status").Value.ToString) = "" Then
                Else
                    If IsMassImport = True Then
                        msfgImported.AddItem("")
                        iRowNowI = msfgImported.Rows - 1
                        msfgImported.set_TextMatrix(iRowNowI, 0, rec_res(savInfoptr).Fields("Name").Value)
                        msfgImported.set_TextMatrix(iRowNowI, 1, rec_res(savInfoptr).Fields("PAN").Value)
                        msfgImported.set_TextMatrix(iRowNowI, 2, rec_res(savInfoptr).Fields("AssessmentYear").Value.ToString & "-" & Str(Val(rec_res(savInfoptr).Fields("AssessmentYear").Value) + 1))
                        msfgImported.set_TextMatrix(iRowNowI, 3, "You have not selected valid status in 'Status Error List' window. Hence, XML file cannot be imported. Please re-import the XML file and select valid status in 'Status Error List'.")
                    Else
                        ' The interactive path shows a numbered message in place of a grid row;
                        ' each later rejection follows the same pattern.
                        s_Frm = CStr(1525)
                        s2 = ""
                        s3 = ""
                        UI1BtnCap = ""
                        MsgWelrezo(s_Frm, s2, s3, UI1BtnCap)
                    End If
                    For tt = LBound(tbllst) To cntTblLst
                        If Not rec_res(tt).EOF Then rec_res(tt).Delete(ADODB.AffectEnum.adAffectCurrent)
                    Next tt
                    For tt = LBound(tbllst) To cntTblLst
                        rec_res(tt).Close()
                        rec_res(tt) = Nothing
                    Next tt
                    filemodule.frow = frow
                    chk = ""
                    fs = Nothing
                    Exit Function
                End If

                ' s3 keeps the raw status for the partnership-firm check made after the form name
                ' is resolved.
                s2 = IIf(IsDBNull(rec_res(savInfoptr).Fields("residential status").Value), "", rec_res(savInfoptr).Fields("residential status").Value)
                s3 = rec_res(savInfoptr).Fields("status").Value
                If Trim(s2) = "" Then
                    If IsMassImport = True Then
                        msfgImported.AddItem("")
                        iRowNowI = msfgImported.Rows - 1
                        msfgImported.set_TextMatrix(iRowNowI, 0, rec_res(savInfoptr).Fields("Name").Value)
                        msfgImported.set_TextMatrix(iRowNowI, 1, rec_res(savInfoptr).Fields("PAN").Value)
                        msfgImported.set_TextMatrix(iRowNowI, 2, rec_res(savInfoptr).Fields("AssessmentYear").Value.ToString & "-" & Str(Val(rec_res(savInfoptr).Fields("AssessmentYear").Value) + 1))
                        msfgImported.set_TextMatrix(iRowNowI, 3, "Residential Status in the XML file is invalid or Residential Status is not available for the given Status in Welrezo CA-ERP.")
                    Else
                        UI3BtnCap = "1146"
                        UI2BtnCap = "file1"
                        UI1BtnCap = IIf(IsDBNull(rec_res(savInfoptr).Fields("name").Value), "", rec_res(savInfoptr).Fields("name").Value)
                        s2 = ""
                        MsgWelrezo(UI3BtnCap, UI2BtnCap, UI1BtnCap, s2)
                    End If
                    For tt = LBound(tbllst) To cntTblLst
                        If Not rec_res(tt).EOF Then rec_res(tt).Delete(ADODB.AffectEnum.adAffectCurrent)
                    Next tt
                    For tt = LBound(tbllst) To cntTblLst
                        rec_res(tt).Close()
                        rec_res(tt) = Nothing
                    Next tt
                    filemodule.frow = frow
                    chk = ""
                    fs = Nothing
                    Exit Function
                End If

                ' stat_as_yr_block gets the status and the year text from txtname(2). A True
                ' result rejects the record, and the message says the status does not apply to
                ' that year.
                If stat_as_yr_block(rec_res(savInfoptr).Fields("status").Value, frmmain.txtname(2).Text, True) = True Then
                    If IsMassImport = True Then
                        msfgImported.AddItem("")
                        iRowNowI = msfgImported.Rows - 1
                        msfgImported.set_TextMatrix(iRowNowI, 0, rec_res(savInfoptr).Fields("Name").Value)
                        msfgImported.set_TextMatrix(iRowNowI, 1, rec_res(savInfoptr).Fields("PAN").Value)
                        msfgImported.set_TextMatrix(iRowNowI, 2, rec_res(savInfoptr).Fields("AssessmentYear").Value.ToString & "-" & Str(Val(rec_res(savInfoptr).Fields("AssessmentYear").Value) + 1))
                        msfgImported.set_TextMatrix(iRowNowI, 3, "Assessee's status is '" + rec_res(savInfoptr).Fields("status").Value.ToString & "'. This status is not applicable for Asst. Year " & frmmain.txtname(2).Text & ".")
                    Else
                        UI3BtnCap = "239"
                        UI2BtnCap = "rstcolor | text"
                        UI1BtnCap = rec_res(savInfoptr).Fields("status").Value.ToString & "|" & frmmain.txtname(2).Text
                        s2 = ""
                        MsgWelrezo(UI3BtnCap, UI2BtnCap, UI1BtnCap, s2)
                    End If
                    For tt = LBound(tbllst) To cntTblLst
                        If Not rec_res(tt).EOF Then rec_res(tt).Delete(ADODB.AffectEnum.adAffectCurrent)
                    Next tt
                    For tt = LBound(tbllst) To cntTblLst
                        rec_res(tt).Close()
                        rec_res(tt) = Nothing
                    Next tt
                    filemodule.frow = frow
                    chk = ""
                    fs = Nothing
                    Exit Function
                End If
            End If

            ' These 14 names fix the column layout shared by all three detail grids. cnt is 13, so
            ' each grid gets 15 columns, and lColSel is 14, the extra last column.
            strCallArr = Split("target_col,WindowName,gr,gc,Year_applicable,listitem,SubWindow,Sw_Index,Sw_Col,SW_List,Col,validation,ParentIdentification,argument", ",")
            cnt = UBound(strCallArr)

            CObj(frmmain.Controls("Msfg3cdDet")).rows = 0
            CObj(frmmain.Controls("Msfg3cdDet")).cols = cnt + 2
            CObj(frmmain.Controls("Msfg3cdDet")).Clear()
            lColSel = CObj(frmmain.Controls("Msfg3cdDet")).cols - 1
            msfgDet.Cols = cnt + 2
            MsfgComputationDet.Rows = 0
            MsfgComputationDet.cols = cnt + 2
            MsfgComputationDet.Clear()

            ' Row_Applicable is matched by wrapping it in commas; for example 'C,P' becomes
            ' ',C,P,', which contains ',C,'. A null or blank value matches any year. The default
            ' letter O, with importall 7, covers years other than current and previous.
            s_Formula = "(isnull(Row_Applicable)=true or trim(Row_Applicable)='' or instr(1,','+ trim(ucase(Row_Applicable)) + ',',',O,')>0)"
            importall = 7
            If is_3cdjsonImport = 0 Then
                If Not IsDBNull(rec_res(savInfoptr).Fields("AssessmentYear").Value) Then
                    ' A staged year equal to ay_First_part selects C and importall 1; one less
                    ' selects P and importall 6. A null year keeps O and 7.
                    If Val(rec_res(savInfoptr).Fields("AssessmentYear").Value) = filemodule.ay_First_part Then 'that current year
                        s_Formula = "(isnull(Row_Applicable)=true or trim(Row_Applicable)='' or instr(1,','+ trim(ucase(Row_Applicable)) + ',',',C,')>0)"
                        importall = 1
                    ElseIf Val(rec_res(savInfoptr).Fields("AssessmentYear").Value) = filemodule.ay_First_part - 1 Then  'preveoius year
                        s_Formula = "(isnull(Row_Applicable)=true or trim(Row_Applicable)='' or instr(1,','+ trim(ucase(Row_Applicable)) + ',',',P,')>0)"
                        importall = 6
                    End If
                End If
            Else
                ' For 3CD import only rows explicitly tagged 3CDImport qualify; here a null or
                ' blank Row_Applicable does not match.
                s_Formula = "instr(1,','+ trim(ucase(Row_Applicable)) + ',',',3CDImport,')>0"
                importall = 15
            End If
            If Not IsDBNull(rec_res(savInfoptr).Fields("Form Name").Value) Then
                FormName = rec_res(savInfoptr).Fields("Form Name").Value
                ' The staged form name is mapped to a return number using the staged year and the
                ' first four characters of txtname(2). xmlitrnum keeps the full result, while
                ' FormName is uppercased and has 'ITR-' removed, so 'ITR-4S' becomes '4S'.
                FormName = GetNewITRNumForXMLImport(FormName, rec_res(savInfoptr).Fields("AssessmentYear").Value, CShort(Mid(frmmain.txtname(2).Text, 1, 4)))
                xmlitrnum = FormName
                FormName = Trim(Replace(UCase(Trim(FormName)), "ITR-", ""))

                ' The 4S form with a partnership firm status is rejected when the year in
                ' txtname(2) equals the year tested.
                If UCase(Trim(FormName)) = "4S" And Val(Mid(frmmain.txtname(2).Text, 1, 4)) = 2015 And UCase(Trim(s3)) = "PARTNERSHIP FIRM" Then
                    If IsMassImport = True Then
                        msfgImported.AddItem("")
                        iRowNowI = msfgImported.Rows - 1
                        msfgImported.set_TextMatrix(iRowNowI, 0, rec_res(savInfoptr).Fields("Name").Value)
                        msfgImported.set_TextMatrix(iRowNowI, 1, rec_res(savInfoptr).Fields("PAN").Value)
                        msfgImported.set_TextMatrix(iRowNowI, 2, rec_res(savInfoptr).Fields("AssessmentYear").Value.ToString & "-" & Str(Val(rec_res(savInfoptr).Fields("AssessmentYear").Value) + 1))
                        msfgImported.set_TextMatrix(iRowNowI, 3, "For Partnership Firm Status, ITR-" & FormName & " is applicable from AY 2016-17 only.")
                    Else
                        UI3BtnCap = "1526"
                        UI2BtnCap = ""
                        UI1BtnCap = ""
                        s2 = ""
                        MsgWelrezo(UI3BtnCap, UI2BtnCap, UI1BtnCap, s2)
                    End If
                    For tt = LBound(tbllst) To cntTblLst
                        If Not rec_res(tt).EOF Then rec_res(tt).Delete(ADODB.AffectEnum.adAffectCurrent)
                    Next tt
                    For tt = LBound(tbllst) To cntTblLst
                        rec_res(tt).Close()
                        rec_res(tt) = Nothing
                    Next tt
                    filemodule.frow = frow
                    chk = ""
                    fs = Nothing
                    Exit Function
                End If

                ' Applicable_Forms uses the same comma-wrapped match, with quotes doubled so the
                ' form name stays inside its literal. Without a form name, only rows with no
                ' Applicable_Forms remain.
                s_Formula = s_Formula & "and (isnull(Applicable_Forms)=true or trim(Applicable_Forms)='' or instr(1,','+ trim(ucase(Applicable_Forms)) + ',','," & Replace(FormName, "'", "''") & ",')>0)"
            Else
                s_Formula = s_Formula & "and (isnull(Applicable_Forms)=true or trim(Applicable_Forms)='')"
            End If
            ' ss_Formula keeps the bare filter, so GetConvertorValue and
            ' ExportNotImportedvaluesToGrid apply the same row selection as this query.
            ss_Formula = s_Formula

            ' Only formula rows with a gc value are read, in Sl_No order, which fixes the order of
            ' entries in the detail grids.
            s_Formula = "Select * from " & ay & " where isnull(gc)<>True and " & s_Formula & " order by Sl_No"
            rec_Loop = New ADODB.Recordset
            rec_Loop.Open(s_Formula, impc, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)

            ' The status goes to row 0 column 14, and any differing raw status text to column 20,
            ' before forstatuschange and formtogrid run. This way the form holds the status before
            ' imported values arrive.
            If is_3cdjsonImport = 0 Then
                select_status = get_status_name(rec_res(savInfoptr).Fields("status").Value, True)
                frmmain.msfg1.set_TextMatrix(0, 14, select_status)

                If IsMassImport = True Then
                    pBarIncrement(frmmain.PbarMassImport.Item(1), 10)
                Else
                    pBarIncrement(frmmain.PbarMassImport.Item(0), 10)
                End If

                ' A TRUST status is stored as given, with a fixed column-20 label. Other statuses
                ' are mapped through get_status_name, and tx_w5 keeps the raw text only when the
                ' mapped name differs, ignoring case and spaces.
                If Not IsDBNull(rec_res(savInfoptr).Fields("status").Value) AndAlso UCase(rec_res(savInfoptr).Fields("status").Value) = "TRUST" Then
                    select_status = rec_res(savInfoptr).Fields("status").Value
                    frmmain.msfg1.set_TextMatrix(0, 14, select_status)
                    tx_w5 = "Trust (ITR 7)"
                    frmmain.msfg1.set_TextMatrix(0, 20, tx_w5)
                Else
                    select_status = get_status_name(rec_res(savInfoptr).Fields("status").Value, True)
                    frmmain.msfg1.set_TextMatrix(0, 14, select_status)

                    If Not IsDBNull(rec_res(savInfoptr).Fields("status").Value) Then
                        If UCase(Trim(select_status)) <> UCase(Trim(rec_res(savInfoptr).Fields("status").Value)) Then
                            tx_w5 = Trim(rec_res(savInfoptr).Fields("status").Value)
                        End If
                    End If
                    frmmain.msfg1.set_TextMatrix(0, 20, tx_w5)

                End If
                forstatuschange(select_status, False, True, tx_w5)
                formtogrid(frmmain, frmmain.msfg1, -1, -1)
            End If

            If Not rec_Loop.EOF Then rec_Loop.MoveFirst()
            If IsMassImport = True Then
                pBarIncrement(frmmain.PbarMassImport.Item(1), 10)
            Else
                pBarIncrement(frmmain.PbarMassImport.Item(0), 10)
            End If

            ' cntrow starts at -1 and is treated as the index of the last row written by
            ' Convertor_importAndPrepareGrid. Rows are preallocated in blocks of 10000: once
            ' cntrow reaches 9999 another block is added, and after the loop the grid is trimmed
            ' to cntrow + 1 rows.
            cntrow = -1
            MsfgComputationDet.Rows = 10000
            allocatedRows = MsfgComputationDet.Rows
            Do While rec_Loop.EOF = False
                ' IsFormulaRowApplicable decides from Year_applicable; FormName is only reused as
                ' a scratch string here.
                If IsDBNull(rec_Loop.Fields("Year_applicable").Value) Then
                    FormName = ""
                Else
                    FormName = rec_Loop.Fields("Year_applicable").Value
                End If

                If IsFormulaRowApplicable(FormName) = True Then
                    loop_colname = 0
                    ' s is reset for each formula row, so a null target value leaves it blank and
                    ' the row is skipped.
                    s_New = "" : s = "" : strt = 0
                    If Not IsDBNull(rec_Loop.Fields("argument").Value) Then
                        s_New = rec_Loop.Fields("argument").Value
                    End If
                    ' TableName picks which staging recordset to read and defaults to Details. If
                    ' no listed table matches, dd keeps its value from the previous row, which is
                    ' 0 at first.
                    s1 = "Details"
                    If Not IsDBNull(rec_Loop.Fields("TableName").Value) Then
                        s1 = rec_Loop.Fields("TableName").Value
                    End If
                    For tt = LBound(tbllst) To cntTblLst
                        If Trim(UCase(tbllst(tt))) = Trim(UCase(s1)) Then
                            dd = tt
                        End If
                    Next

                    ' When the argument names Loop_ColName, the target value is a '^'-separated
                    ' list and each item becomes its own grid entry. For example, target 'A^B'
                    ' gives lindex 1, and Loop_ColName 'X,Y' gives lleft 1 and a 3 by 3 array. In
                    ' that array gOnErAr_colValDet(col, item) holds the item-th value of column
                    ' col.
                    If InStr(1, s_New, "Loop_ColName", vbTextCompare) > 0 Then
                        loop_colname = 1
                        FormName = ""
                        If Not IsDBNull(rec_res(dd).Fields(rec_Loop.Fields("target_col").Value).Value) Then
                            FormName = Trim(rec_res(dd).Fields(rec_Loop.Fields("target_col").Value).Value)
                        End If
                        '' and check grd col fld
                        If FormName <> "" Then
                            strt = 1
                            strmu = Split(FormName, "^")
                            If FormName = "" Then
                                lindex = -1
                            Else
                                lindex = UBound(strmu)
                            End If
                            loopColNames = getArgColVal("Loop_ColName", s_New)
                            fldItemLeft = Split(loopColNames, ",")
                            If loopColNames = "" Then
                                lleft = -1
                            Else
                                lleft = UBound(fldItemLeft)
                            End If
                            ReDim gOnErAr_colValDet(lleft + 1, lindex + 1)
                            For tt = LBound(fldItemLeft) To lleft
                                FormName = fldItemLeft(tt)

                                ' Each loop column name is resolved by GetConvertorValue against
                                ' the same staging recordsets and filter. It returns its own
                                ' '^'-separated values, which line up with the target items by
                                ' position.
                                FormName = GetConvertorValue(tbllst, rec_res, impc, FormName, ss_Formula, cntTblLst)

                                If Trim(FormName) <> "" Then
                                    arrcape2 = Split(FormName, "^")
                                    If FormName = "" Then
                                        v = -1
                                    Else
                                        v = UBound(arrcape2)
                                    End If
                                    For v1 = LBound(arrcape2) To v
                                        gOnErAr_colValDet(tt, v1) = arrcape2(v1)
                                    Next v1
                                End If
                            Next tt
                        End If
                    End If
                    If loop_colname = 1 Then
                        If strt = 1 Then
                            ' Each item that is not blank or '0' is passed with its position tt,
                            ' so the callee can pick the matching column values.
                            For tt = LBound(strmu) To lindex
                                s = strmu(tt)
                                If Not Trim(s) = "" And Not Trim(s) = "0" Then
                                    Convertor_importAndPrepareGrid(rec_Loop, s, strCallArr, strPat, strPatPart1, lColSel, fldItemLeft, gOnErAr_colValDet, cnt, lleft, tt, cntrow)
                                End If
                            Next
                        End If
                    Else
                        If Not IsDBNull(rec_res(dd).Fields(rec_Loop.Fields("target_col").Value).Value) Then
                            s = rec_res(dd).Fields(rec_Loop.Fields("target_col").Value).Value
                        End If
                        If Not Trim(s) = "" And Not Trim(s) = "0" Then
                            ' A plain row is passed with item index 0.
                            Convertor_importAndPrepareGrid(rec_Loop, s, strCallArr, strPat, strPatPart1, lColSel, fldItemLeft, gOnErAr_colValDet, cnt, lleft, 0, cntrow)
                        End If
                    End If
                End If
                rec_Loop.MoveNext()
                If cntrow >= allocatedRows - 1 Then
                    MsfgComputationDet.Rows = MsfgComputationDet.Rows + 10000
                    allocatedRows = MsfgComputationDet.Rows
                End If
            Loop
            MsfgComputationDet.Rows = cntrow + 1

            ' For 3CD import, the two return grids on MDIItax are cleared before the detail grids
            ' are imported into them.
            If is_3cdjsonImport = 1 Then
                ClearITRGrid(MDIItax.MSFGFRM1(2))
                ClearITRGrid(MDIItax.MSFGFRM1B4YRCH(2))
            End If

            ' Each detail grid is handed over together with lColSel, the index of its extra last
            ' column.
            Mainimport_slectlistandimportGrid(MsfgComputationDet, lColSel)
            Mainimport_slectlistandimportGrid(msfgDet, lColSel)
            Mainimport_slectlistandimportGrid(frmmain.Controls("Msfg3cdDet"), lColSel)

            filemodule.frow = frow

            If is_3cdjsonImport = 0 Then
                If Not Trim(frmmain.msfg1.TextMatrix(0, 4)) = "" Then
                    ' When column 4 holds a date of birth, the reference date is 31 March of the
                    ' year in the first four characters of column 3.
                    ' get_citizen_saveval_basedon_DOB turns that date, the validated birth date
                    ' and the status into the value stored in column 6.
                    ayYear = CInt(Val(Mid(Trim(frmmain.msfg1.TextMatrix(0, 3)), 1, 4)))
                    tx_w4 = VB6.Format(DateSerial(ayYear, 3, 31), "dd-mmm-yyyy")
                    datevalue = datevalidity(Trim(frmmain.msfg1.TextMatrix(0, 4)), 0, 0)
                    frmmain.msfg1.set_TextMatrix(0, 6, Val(get_citizen_saveval_basedon_DOB(frmmain, tx_w4, datevalue, select_status)))
                End If

                frmmain.sen_flag = False
                gridtoform(frmmain, frmmain.msfg1)

                frmmain.FraMassImport.BringToFront()
                frmmain.FraMassImport.Refresh()

                ' fResStatus is True only while the residential status combo and gender buttons
                ' are set in code. cmbResVal appends the combo text before and after the change,
                ' each with a timestamp.
                If Not frmmain.msfg1.TextMatrix(0, 15) = "" Then
                    filemodule.fResStatus = True
                    cmbResVal = cmbResVal & " converted_to_form_bfr" & frmmain.cmbResStatus.Text & "," & Format(Now, "dd-MMM-yyyy hh:mm:ss tt")
                    frmmain.cmbResStatus.Text = frmmain.msfg1.TextMatrix(0, 15)
                    cmbResVal = cmbResVal & " converted_to_form_aftr" & frmmain.cmbResStatus.Text & "," & Format(Now, "dd-MMM-yyyy hh:mm:ss tt")
                    filemodule.fResStatus = False
                End If

                If UCase(Trim(frmmain.msfg1.TextMatrix(0, 16))) = "FEMALE" Then
                    filemodule.fResStatus = True
                    frmmain.optfemale.Checked = True
                    filemodule.fResStatus = False
                ElseIf UCase(Trim(frmmain.msfg1.TextMatrix(0, 16))) = "MALE" Then
                    filemodule.fResStatus = True
                    frmmain.optmale.Checked = True
                    filemodule.fResStatus = False
                End If
            End If
            frmmain.lstsalaryitems.Visible = False
            If is_3cdjsonImport = 0 Then
                ' The import is recorded with a tag for its kind. On the return path the form is
                ' refreshed from the grid, a current-year import unchecks the filing-date box, and
                ' due dates are recomputed before the form is written back to the grid.
                SaveImportedInfo("CONVERTED")
                gridtoform(frmmain, frmmain.msfg1)
                frmmain.FraMassImport.BringToFront()
                frmmain.FraMassImport.Refresh()

                If importall = 1 Then
                    frmmain.chkfillingdate.CheckState = System.Windows.Forms.CheckState.Unchecked
                End If
                duedatestolist(frmmain.msfg1, True, False, True, False, False)
                formtogrid(frmmain, frmmain.msfg1, -1, -1)
            Else
                SaveImportedInfo("3CD_IMPORTED")
            End If

            ' Row 5 column 24 gets a marker naming the import kind and batchno; a 3CD import
            ' (importall 15) writes none.
            If importall = 6 Then
                frmmain.msfg1.set_TextMatrix(5, 24, "#" + "PY_COnvertorImportt" + "$" + batchno + " |")
            ElseIf importall = 7 Then
                frmmain.msfg1.set_TextMatrix(5, 24, "#" + "OY_COnvertorImportt" + "$" + batchno + " |")
            ElseIf importall = 1 Then
                frmmain.msfg1.set_TextMatrix(5, 24, "#" + "CY_COnvertorImportt" + "$" + batchno + " |")
            End If

            ' Computation values are pushed only when the detail loop wrote at least one row;
            ' ImportComputationData advances the chosen progress bar.
            If MsfgComputationDet.Rows > 0 Then
                frmmain.modechange()
                If IsMassImport = True Then
                    pBar = frmmain.PbarMassImport.Item(1)
                Else
                    pBar = frmmain.PbarMassImport.Item(0)
                End If

                proc_stack = proc_stack & ">dh"
                ImportComputationData(MsfgComputationDet, 1, lColSel, pBar, Nothing)
                pBar = Nothing

                Processformula_calledproc = "converted_to_form1"
                ' From the tested year on, redraw is switched off during recalculation and
                ' restored to cw afterwards.
                If ay_First_part >= 2022 Then
                    cw = frmmain.msfg1.Redraw
                    frmmain.msfg1.Redraw = False
                End If
                ' The scan stops at the second-last row because the test also reads the next row.
                ' A visible row with a formula in column 11 is recomputed when column 9 is '*', or
                ' when it and the next row both hold '0'. colsel is the number after the last
                ' comma, so '3,5' gives 5.
                For tt = 20 To frmmain.msfg1.Rows - 2
                    tmp_formula = frmmain.msfg1.get_TextMatrix(tt, 11)
                    If Not tmp_formula = "" And Not tmp_formula = "-" Then
                        If frmmain.msfg1.get_RowHeight(tt) > 0 Then
                            tx_w3 = frmmain.msfg1.get_TextMatrix(tt, 9)
                            If tx_w3 = "*" Or (tx_w3 = "0" And frmmain.msfg1.get_TextMatrix(tt + 1, 9) = "0") Then
                                If InStr(1, tmp_formula, ",") > 0 Then
                                    filemodule.colsel = CShort(Mid(tmp_formula, InStrRev(tmp_formula, ",") + 1))
                                Else
                                    filemodule.colsel = CShort(tmp_formula)
                                End If
                                filemodule.rowsel = tt
                                ' versionopenflag stays True for the whole scan and is cleared
                                ' after it; the error handler clears it too.
                                filemodule.versionopenflag = True

                                processformula(frmmain.msfg1, filemodule.rowsel, False, False, False, False, False, False, "", 0)
                            End If
                        End If
                    End If
                Next tt
                filemodule.versionopenflag = False

                Processformula_calledproc = "converted_to_form2"
                ' A final processformula pass from row 20 follows the per-row passes.
                processformula(frmmain.msfg1, 20, False, False, False, False, False, False, "", 0)
                If ay_First_part >= 2022 Then
                    frmmain.msfg1.Redraw = cw
                End If

                Processformula_calledproc = ""
                ' After the scan, tt is one past its limit, which is msfg1.Rows - 1 when the scan
                ' ran, and rowsel is left at that value.
                filemodule.rowsel = tt
            End If
            ' The return number found during screening is reused, or recomputed with ay_First_part
            ' if that lookup gave an empty result. An open frmforms is closed, with
            ' AvoidfrmActivated set to 1 around Select.
            If Not IsDBNull(rec_res(savInfoptr).Fields("Form Name").Value) Then
                If xmlitrnum = "" Then
                    xmlitrnum = GetNewITRNumForXMLImport(rec_res(savInfoptr).Fields("Form Name").Value, rec_res(savInfoptr).Fields("AssessmentYear").Value, ay_First_part)
                End If
                fillITRdetails(xmlitrnum)

                If IsFormLoaded("frmforms", "") = True Then
                    AvoidfrmActivated = 1
                    If Not frmforms.IsHandleCreated Then
                        frmforms.Select()
                    End If
                    AvoidfrmActivated = 0

                    frmforms.Close()
                End If

                converterToITR = 0
            End If

            ' converterToITR is 2 while Show3cdDetails runs and is reset to 0 afterwards.
            If CObj(frmmain.Controls("Msfg3cdDet")).rows > 0 Then
                converterToITR = 2
                Show3cdDetails()
                If IsFormLoaded("frmforms", "") = True Then
                    AvoidfrmActivated = 1
                    If Not frmforms.IsHandleCreated Then
                        frmforms.Select()
                    End If
                    AvoidfrmActivated = 0
                    frmforms.Close()
                End If
                converterToITR = 0
            End If
            ' Values that were not imported are listed only for current-year and 3CD imports, and
            ' only from the tested year on.
            If ay_First_part >= 2015 Then  ' added this because in older F.Y values are not populating error comes
                If importall = 1 Or importall = 15 Then
                    ExportNotImportedvaluesToGrid(chk, ss_Formula)
                End If
            End If

            ' A successful mass-import row leaves the reason column blank, which sets it apart
            ' from the rejection rows.
            If IsMassImport = True Then
                If Not IsDBNull(rec_res(savInfoptr).Fields("PAN").Value) Then
                    msfgImported.AddItem("")
                    iRowNowI = msfgImported.Rows - 1
                    msfgImported.set_TextMatrix(iRowNowI, 0, rec_res(savInfoptr).Fields("Name").Value)
                    msfgImported.set_TextMatrix(iRowNowI, 1, rec_res(savInfoptr).Fields("PAN").Value)
                    msfgImported.set_TextMatrix(iRowNowI, 2, rec_res(savInfoptr).Fields("AssessmentYear").Value.ToString & "-" & Str(Val(rec_res(savInfoptr).Fields("AssessmentYear").Value) + 1))
                End If
            End If
            ' Staged rows are deleted on success as well, so each processed ID leaves the staging
            ' tables.
            For tt = LBound(tbllst) To cntTblLst
                If Not rec_res(tt).EOF Then
                    rec_res(tt).Delete(ADODB.AffectEnum.adAffectCurrent)
                End If
            Next tt
        End If
        ' This point is reached after a success and also when the first staging table had no row,
        ' in which case rec_Loop is still Nothing.
        close_recordsetcommon(rec_Loop, 0, 0, False)

        For tt = LBound(tbllst) To cntTblLst
            If rec_res(tt).State = ADODB.ObjectStateEnum.adStateOpen Then
                rec_res(tt).Close()
            End If
            rec_res(tt) = Nothing
        Next tt
        filemodule.frow = frow
        fs = Nothing
        converted_to_form = 1

        Exit Function

' The handler has no Resume, so after logging and closing, the function returns 0. Before that it
' resets frow and versionopenflag and, from the tested year on, restores redraw from LockDisp.
ErrHandler:
        filemodule.frow = frow
        filemodule.versionopenflag = False
        If ay_First_part >= 2022 Then
            frmmain.msfg1.Redraw = LockDisp
        End If
        Call msglog(Err.Description & Space(10) & "converted_to_form", False, True)
        close_recordsetcommon(rec_Loop, 0, 0, False)
        If Not cntTblLst = -2 Then
            For tt = LBound(tbllst) To cntTblLst
                close_recordsetcommon(rec_res(tt), 0, 0, False)
            Next tt
        End If
    End Function

End Class
