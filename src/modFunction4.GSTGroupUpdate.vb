' Propagates an Accept, Reject or Pending decision made on one grid row to the other rows of the
' same category that count as its counterparts. Per-category settings are read from the header
' row's column 27: granularity, primary key and reconcile flags. Together with the origin string,
' they decide which rows match and which origin values take part. Each changed row gets
' processformula run on it unless the change comes from copy-paste. A message then tells the user
' when a non-blank action was overwritten.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Module modFunction4
	
    ''' <summary>
    ''' fromcopypaste turns off both the per-row processformula call and the closing message.
    ''' modifychnage only selects message 2093 instead of 1637 in the Accept/Reject case.
    ''' </summary>
    Public Sub GSTGroupUpdate(ByVal msfg As AxwingridCAERPV1.Axwingrid, ByVal iRow As Integer, Optional ByVal fromcopypaste As Boolean = False, Optional ByVal modifychnage As Boolean = False)
		'=============================================================================================================================================================================================
		'Module					: ModFunction4
		'Routine				: GSTGroupUpdate
		'Accepts				: ByVal msfg As AxwingridCAERPV1.Axwingrid, ByVal iRow As Integer, Optional ByVal fromcopypaste As Boolean = False, Optional ByVal modifychnage As Boolean = False
		'Action					: Applies the action of the row to the matching rows of the same category
		'Revision History		: Rev 1.0 011022
		'=============================================================================================================================================================================================
		Dim bStartTran As Byte
        Dim i As Integer
        Dim flag As Boolean
        Dim grancolval As String
        Dim tempstr3 As String
        Dim tempstr8 As Boolean
        Dim childgranarr_res() As String
        Dim delınecol As Integer
        Dim actionlinecol As Integer
        Dim uploadedcol As Integer
        Dim origrownum As Integer
        Dim actionstring As String
        Dim originstring As String
        Dim origincol As Integer
        Dim origin_str_arr_len As Integer
        Dim granstring As String
        Dim tgranarr() As String
        Dim tgranarr_len As Integer
        Dim pksstr As String
        Dim pksarr() As String
        Dim pksarr_len As Integer
        Dim singlegranflag As Boolean
        Dim catarr_len As Integer
        Dim catarr() As String
        Dim catstr As String
        Dim grangarr_len As Integer = -2
        Dim grangarr() As String
        Dim pykeyarr() As String
        Dim colgranarr() As String
        Dim tempstr11 As String
        Dim tpykeyarr_len As Integer
        Dim rowcol_cat As String
        Dim orgincolpresentflag As Boolean
        Dim origstr As String
        Dim tarr_len As Integer = -2
        Dim origin_str_arr() As String
        Dim accrejstr As String
        Dim recflag As Boolean
        Dim grpupdateflag As Boolean
        Dim visstate As Boolean

        ' Any runtime error jumps to FunErr, which logs the description with the routine name and
        ' leaves the sub.
        On Error GoTo FunErr
        ' -2 marks a length that has not been computed yet. Each split block below sets -1 for an
        ' empty source string, or UBound otherwise.
        tpykeyarr_len = -2
        grancolval = ""
        pykeyarr = Nothing
        accrejstr = ""
        delınecol = -1
        origstr = ""
        tempstr3 = ""
        origin_str_arr = Nothing
        grangarr = Nothing
        pksstr = ""
        pksarr = Nothing
        originstring = ""
        granstring = ""
        ' Split of an empty string gives a one-element array, so tgranarr(0) exists even when the
        ' header has no GRANULARITY entry.
        tgranarr = Split("", ";")
        childgranarr_res = Nothing
        colgranarr = Nothing
        tempstr11 = ""

        ' GRANULARITY holds one entry per category separated by ";", each a "," list of columns.
        ' An entry containing GLOB_ names a global constant instead.
        If VB.InStr(1, msfg.TextMatrix(0, 27), "$%GRANULARITY$%", CompareMethod.Text) > 0 Then
            granstring = getSpaceColSpecialStringValues(Trim(msfg.TextMatrix(0, 27)), "GRANULARITY", 0)
            tgranarr = Split(granstring, ";")
            If granstring = "" Then
                tgranarr_len = -1
            Else
                tgranarr_len = UBound(tgranarr)
            End If
            If VB.InStr(1, granstring, "GLOB_", CompareMethod.Text) > 0 Then
                singlegranflag = True
            End If
        End If
        ' The ";" lists read from the header (granularity, primary key, origin) are matched to
        ' these categories by index. Column 14 holds each row's category.
        catstr = GetFlexRowCategories(msfg, 0, msfg.Rows - 1, "")
        catarr = Split(catstr, ";")
        If catstr = "" Then
            catarr_len = -1
        Else
            catarr_len = UBound(catarr)
        End If
        ' Column numbers are looked up for the edited row's category. When a Delete column exists,
        ' it replaces Action as the column that is read and written.
        origincol = GetGSTColnum(msfg, Trim(msfg.TextMatrix(iRow, 14)), "Origin")
        actionlinecol = GetGSTColnum(msfg, Trim(msfg.TextMatrix(iRow, 14)), "Action")
        delınecol = GetGSTColnum(msfg, Trim(msfg.TextMatrix(iRow, 14)), "Delete")
        If delınecol <> -1 Then
            actionlinecol = delınecol
        End If
        uploadedcol = GetGSTColnum(msfg, Trim(msfg.TextMatrix(iRow, 14)), "Uploaded")

        ' "!" characters are removed before the key string is split per category.
        If VB.InStr(1, msfg.TextMatrix(0, 27), "$%PRIMARYKEY$%", CompareMethod.Text) > 0 Then
            pksstr = getSpaceColSpecialStringValues(Trim(msfg.TextMatrix(0, 27)), "PRIMARYKEY", 0)
            If VB.InStr(1, pksstr, "!") > 0 Then
                pksstr = VB.Replace(pksstr, "!", "")
            End If
            pksarr = Split(pksstr, ";")
            If pksstr = "" Then
                pksarr_len = -1
            Else
                pksarr_len = UBound(pksarr)
            End If
        End If
        ' pksarr_len starts at 0, never -2, so this If always uses pksarr_len. With several
        ' entries, and as many as there are categories, the entry at the row's category index is
        ' used. For example, categories "B2B;CDNR" with keys "GSTIN,INV;GSTIN,NOTE" give
        ' {"GSTIN","NOTE"} for a CDNR row. If the counts differ, pykeyarr stays Nothing.
        If If(pksarr_len <> -2, pksarr_len, UBound(pksarr)) > 0 Then
            If IIf(pksarr_len <> -2, pksarr_len, UBound(pksarr)) = catarr_len Then
                For i = LBound(catarr) To catarr_len
                    If Trim(msfg.TextMatrix(iRow, 14)) = catarr(i) Then
                        pykeyarr = Split((pksarr(i)), ",")
                        If pksarr(i) = "" Then
                            tpykeyarr_len = -1
                        Else
                            tpykeyarr_len = UBound(pykeyarr)
                        End If
                    End If
                Next
            End If
        Else
            ' With a single entry or none, the whole key string is taken as one "," list.
            pykeyarr = Split(pksstr, ",")
            If pksstr = "" Then
                tpykeyarr_len = -1
            Else
                tpykeyarr_len = UBound(pykeyarr)
            End If
        End If
        If Trim(pksstr) <> "" Then
            ' Scans upward from the last row to iRow for a row of the same category whose column
            ' 20 carries the EMPTY marker.
            For i = msfg.Rows - 1 To iRow Step -1
                If VB.InStr(1, msfg.TextMatrix(i, 20), "±A±EMPTY±A±", CompareMethod.Text) > 0 Then
                    If Trim(msfg.TextMatrix(i, 14)) = Trim(msfg.TextMatrix(iRow, 14)) Then
                        origrownum = i
                        Exit For
                    End If
                End If
            Next i

            ' The row just above that marker is used. If no marker row is found, origrownum is
            ' still 0 and becomes -1.
            origrownum = origrownum - 1

            ' colgranarr is then passed, with the matching key list, to every CheckMatchedRowFound
            ' call below.
            GetColTypesFormatchingCols(msfg, pykeyarr, colgranarr, origrownum, tpykeyarr_len)
        End If

        If get_origin_str(origstr, msfg, 1) Then
            origin_str_arr = Split(origstr, ";")
            If origstr = "" Then
                origin_str_arr_len = -1
            Else
                origin_str_arr_len = UBound(origin_str_arr)
            End If
        End If
        'Config Rec change
        If UCase(Trim(getSpaceColSpecialStringValues(Trim(frmfbt.msfg1.TextMatrix(rowselsub, 27)), "GRPUPDATE", 0))) = "SAME_ACTION" Then
            grpupdateflag = True
        End If
        Dim GSTflag As Boolean

        ' GSTflag and recflag together enable the extra reject rule in the Accept/Reject branch.
        If findidentification_fromgstgrouprow(frmfbt.msfg1, rowselsub, "Form_GSTR4", 27, "$%DATFILE$%", 27) Then
            GSTflag = True
        End If
        If VB.InStr(1, msfg.TextMatrix(0, 27), "$%RECONCILE_TBL$%", CompareMethod.Text) > 0 Then
            If UCase(getSpaceColSpecialStringValues(Trim(msfg.TextMatrix(0, 27)), "RECONCILE_TBL", 0)) = "YES" Then
                recflag = True
            End If
        End If
        ' grancolval and accrejstr are the 1A2A_ID and PRSR_ID values of the origin entry for this
        ' category. With several origin entries whose count differs from the category count, both
        ' stay "".
        If Trim(origstr) <> "" Then
            If origin_str_arr_len > 0 Then
                If origin_str_arr_len = catarr_len Then
                    For i = LBound(catarr) To catarr_len
                        If Trim(msfg.TextMatrix(iRow, 14)) = catarr(i) Then
                            grancolval = Trim(getArgColVal("1A2A_ID", origin_str_arr(i)))
                            accrejstr = Trim(getArgColVal("PRSR_ID", origin_str_arr(i)))

                        End If
                    Next
                End If
            Else
                grancolval = Trim(getArgColVal("1A2A_ID", origin_str_arr(0)))
                accrejstr = Trim(getArgColVal("PRSR_ID", origin_str_arr(0)))
            End If
        End If


        ' Without GLOB_, the granularity entry for the row's category is used, or the first entry
        ' when counts differ. It is then split into a column list.
        If singlegranflag = False Then
            If IIf(tgranarr_len <> -2, tgranarr_len, UBound(tgranarr)) = catarr_len Then
                For i = LBound(catarr) To catarr_len
                    If Trim(msfg.TextMatrix(iRow, 14)) = catarr(i) Then
                        granstring = tgranarr(i)
                    End If
                Next
            Else
                granstring = tgranarr(0)
            End If
            grangarr = Split(granstring, ",")
            If granstring = "" Then
                grangarr_len = -1
            Else
                grangarr_len = UBound(grangarr)
            End If
        Else
            If IIf(tgranarr_len <> -2, tgranarr_len, UBound(tgranarr)) = catarr_len Then
                For i = LBound(catarr) To catarr_len
                    If Trim(msfg.TextMatrix(iRow, 14)) = catarr(i) Then
                        tempstr11 = ModProcessFormula.GetGlobalConstantValue(tgranarr(i), "")
                        ' Only the text after the first "]" of the constant is kept. When there is
                        ' no "]", InStr returns 0 and the whole value is kept.
                        tempstr11 = Mid(tempstr11, InStr(1, tempstr11, "]") + 1)
                    End If
                Next
            Else
                tempstr11 = ModProcessFormula.GetGlobalConstantValue(tgranarr(0), "")
                tempstr11 = Mid(tempstr11, InStr(1, tempstr11, "]") + 1)
            End If
        End If
        If Trim(origstr) <> "" Then
            originstring = Trim(msfg.TextMatrix(iRow, origincol))
        End If


        actionstring = Trim(msfg.TextMatrix(iRow, actionlinecol))
        rowcol_cat = Trim(msfg.TextMatrix(iRow, 14))
        ' Here the counterparts receive the opposite decision. For example, accepting a row whose
        ' origin is grancolval sets matched rows from accrejstr to Reject.
        If grpupdateflag = False And (UCase(Trim(actionstring)) = "ACCEPT" Or UCase(Trim(actionstring)) = "REJECT") Then
            If UCase(Trim(actionstring)) = "ACCEPT" Then
                tempstr3 = "Reject"
            Else
                tempstr3 = "Accept"
            End If
            ' The loop exits at the first row of another category after a same-category row was
            ' seen. This relies on rows of one category being contiguous.
            For i = 0 To msfg.Rows - 1
                If i <> iRow Then
                    If Trim(msfg.TextMatrix(i, 14)) = Trim(msfg.TextMatrix(iRow, 14)) Then
                        flag = True
                        ' Counterparts must come from one of the two configured origins, match on
                        ' the primary-key columns, and have a different origin than the edited
                        ' row.
                        If UCase(Trim(msfg.TextMatrix(i, origincol))) = UCase(Trim(grancolval)) Or UCase(Trim(msfg.TextMatrix(i, origincol))) = UCase(Trim(accrejstr)) Then
                            If CheckMatchedRowFound(pykeyarr, iRow, i, msfg, colgranarr, tpykeyarr_len) = True Then
                                If UCase(Trim(msfg.TextMatrix(i, origincol))) = UCase(Trim(originstring)) Then
                                Else
                                    orgincolpresentflag = False
                                    If recflag = True And GSTflag = True Then
                                        ' With reconciliation on a GSTR4 group, rejecting a row
                                        ' whose origin is accrejstr does not flip its
                                        ' counterparts.
                                        If Not ((UCase(Trim(msfg.TextMatrix(iRow, origincol))) = UCase(Trim(accrejstr))) And (UCase(Trim(actionstring)) = "REJECT")) Then
                                            orgincolpresentflag = True
                                        End If
                                    Else
                                        orgincolpresentflag = True
                                    End If
                                    If orgincolpresentflag = True Then
                                        If UCase(Trim(msfg.TextMatrix(i, actionlinecol))) <> UCase(Trim(tempstr3)) Then
                                            ' A MATCHED row from grancolval is left as it is when
                                            ' the opposite decision is Reject.
                                            If UCase(tempstr3) = "REJECT" And (UCase(Trim(msfg.TextMatrix(i, origincol))) = UCase(grancolval)) And (UCase(Trim(msfg.TextMatrix(i, actionlinecol))) = "MATCHED") Then
                                            Else

                                                ' bStartTran = 1 records that a non-blank action was
                                                ' overwritten, which triggers the message after the
                                                ' loop.
                                                If Trim(msfg.TextMatrix(i, actionlinecol)) <> "" Then
                                                    bStartTran = 1
                                                End If

                                                msfg.TextMatrix(i, actionlinecol) = tempstr3
                                                ' processformula receives the row through the global
                                                ' frow. Processformula_calledproc tells it which
                                                ' caller is running and is cleared right after.
                                                frow = i
                                                Processformula_calledproc = "GSTGroupUpdate1"
                                                If fromcopypaste = False Then
                                                    processformula(msfg, frow)
                                                End If
                                                Processformula_calledproc = ""

                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Else
                        If flag = True Then Exit For
                    End If
                End If
            Next i
        ElseIf UCase(Trim(actionstring)) = "PENDING" Or grpupdateflag = True Then
            ' Without an origin column, the copy only happens when SAME_ACTION is configured.
            If Not origincol = -1 Then
                If UCase(Trim(msfg.TextMatrix(iRow, origincol))) = UCase(Trim(grancolval)) Or UCase(Trim(msfg.TextMatrix(iRow, origincol))) = UCase(Trim(accrejstr)) Then
                    orgincolpresentflag = True
                End If
            Else
                If grpupdateflag = True Then
                    orgincolpresentflag = True
                End If
            End If
            If orgincolpresentflag = True Then
                ' Matching uses the granularity columns if given, then the global granularity from
                ' set_granularity, and otherwise the primary keys. tempstr8 records that one of
                ' these lists was chosen.
                If Trim(granstring) <> "" And Not singlegranflag = True Then
                    ' Working on a copy keeps grangarr unchanged when GetColTypesFormatchingCols
                    ' is called with the list.
                    childgranarr_res = VB6.CopyArray(grangarr)
                    tarr_len = grangarr_len
                    tempstr8 = True
                    GetColTypesFormatchingCols(msfg, childgranarr_res, colgranarr, origrownum, tarr_len)
                Else
                    If singlegranflag = True Then
                        granstring = set_granularity(tempstr11, grangarr, msfg, iRow, grangarr_len)
                        childgranarr_res = VB6.CopyArray(grangarr)
                        tarr_len = grangarr_len
                        tempstr8 = True
                        GetColTypesFormatchingCols(msfg, childgranarr_res, colgranarr, origrownum, tarr_len)
                    Else
                        If Trim(pksstr) <> "" Then
                            childgranarr_res = VB6.CopyArray(pykeyarr)
                            tarr_len = tpykeyarr_len
                            tempstr8 = True
                        End If
                    End If
                End If
                Processformula_calledproc = "GSTGroupUpdate2"
                For i = 0 To msfg.Rows - 1
                    If i <> iRow Then
                        If Trim(msfg.TextMatrix(i, 14)) = Trim(msfg.TextMatrix(iRow, 14)) Then
                            flag = True
                            ' With no key list at all, no row is changed.
                            If tempstr8 = True Then
                                If CheckMatchedRowFound(childgranarr_res, iRow, i, msfg, colgranarr, tarr_len) = True Then

                                    If UCase(Trim(msfg.TextMatrix(i, actionlinecol))) <> UCase(Trim(actionstring)) Then
                                        If Trim(msfg.TextMatrix(i, actionlinecol)) <> "" Then
                                            ' bStartTran = 2 selects the copy-to-matches messages
                                            ' below.
                                            bStartTran = 2
                                        End If
                                        msfg.TextMatrix(i, actionlinecol) = actionstring
                                        frow = i
                                        If fromcopypaste = False Then
                                            processformula(msfg, frow)
                                        End If
                                    End If
                                End If
                            End If
                        Else
                            If flag = True Then Exit For
                        End If
                    End If
                Next i
                Processformula_calledproc = ""

            End If
        ElseIf UCase(Trim(actionstring)) = "MODIFY" Then
        End If
        ' The grid is made visible while the message shows, then returned to its earlier
        ' visibility.
        If bStartTran > 0 And Not fromcopypaste Then
            visstate = msfg.Visible
            msfg.Visible = True

            If bStartTran = 1 Then
                ' This comparison is case-sensitive, unlike the origin checks in the loops. It
                ' selects the message that names accrejstr and the Delete or Action column.
                If originstring = grancolval Then
                    If Not modifychnage Then
                        MsgWelrezo("1637", "Origin|CurOriginActionRev|ColName", accrejstr & "|" & tempstr3 & "|" & If(delınecol <> -1, "'Delete'", "'Action'"), "")
                    Else
                        MsgWelrezo("2093", "", "", "")
                    End If
                Else
                    MsgWelrezo("1637", "Origin|CurOriginActionRev", "GSTR " & grancolval & "|" & tempstr3, "")
                End If
            ElseIf bStartTran = 2 Then
                ' Message 1763 is used for SAME_ACTION group updates. Message 1638 names both
                ' origins.
                If grpupdateflag Then
                    MsgWelrezo("1763", "CurOriginAction|ColName", actionstring & "|" & If(delınecol <> -1, "'Delete'", "'Action'"), "")
                Else
                    MsgWelrezo("1638", "OriginMain|OriginRev|CurOriginAction|ColName", "GSTR " & grancolval & "|" & accrejstr & "|" & actionstring & "|" & If(delınecol <> -1, "'Delete'", "'Action'"), "")
                End If
            ElseIf bStartTran = 3 Then
                MsgWelrezo("1636", "CurOrigin|OriginRev", "GSTR" & originstring & "|" & accrejstr, "")
            End If
            msfg.Visible = visstate
        End If
        Exit Sub

FunErr:
        ' Errors are logged, not raised again, so the caller cannot tell whether the update
        ' finished.
        modFunction.msglog(Err.Description & Space(10) & "GSTGroupUpdate", False, True)
    End Sub

End Module
