' Provides helpers for the GST e-return workflow: a gate that checks whether the current month and
' year fall inside enabled periods, a month-name-to-number converter, a keyed status store kept in
' grid cells, and a delete guard. checkForBlockMonthYearvalidity builds a "MM-YYYY" string using
' RetrunMonthNumber and checks it against up to three period settings in order: file, then submit,
' then save. SetAndGetGST_EreturnStatus first resolves which grid to use. It then reads or writes
' keyed values in a status cell of that grid, and each overwrite of a non-empty value appends the
' old value to a parallel "<key>_HISTORY" entry. Errors in every function are logged through
' msglog rather than raised.
Partial Module modFunction4
    Function checkForBlockMonthYearvalidity(ByRef GSTRtag As String, ByVal Issave As Boolean, ByVal Issubmit As Boolean) As Boolean
        Dim Cmonth As String
        Dim csmonth As String
        Dim CsYear As String

        On Error GoTo ErrHandle
        ' For GSTANNUAL with GSTR9A, GSTR9 or GSTR9C, and for any GSTCOMPOSITION run, the function
        ' exits before any check, so it returns the Boolean default False.
        If special_sw_name = "GSTANNUAL" Then
            If UCase(Trim(GSTRtag)) = "GSTR9A" Or UCase(Trim(GSTRtag)) = "GSTR9" Or UCase(Trim(GSTRtag)) = "GSTR9C" Then
                Exit Function
            End If
        ElseIf UCase(special_sw_name) = "GSTCOMPOSITION" Then
            Exit Function
        End If
        ' The current month name is read from the main grid through a formula, then converted, so
        ' "Mar" or "MARCH" becomes "03"; an unknown name gives "" and csmonth starts with "-".
        Cmonth = get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GetGSTCurMonth"))
        Cmonth = RetrunMonthNumber(Cmonth)
        ' Takes the text of AssYear before its first hyphen; if AssYear has no hyphen, InStr
        ' returns 0, Mid$ gets a length of -1 and raises, so control jumps to ErrHandle and the
        ' result stays False.
        CsYear = Mid$(AssYear, 1, InStr(1, AssYear, "-", vbBinaryCompare) - 1)
        csmonth = Cmonth & "-" & CsYear

        ' Checks are cumulative: the file period is always checked, the submit period only when
        ' saving or submitting, and the save period only when saving; the first failing check
        ' returns False at once.
        checkForBlockMonthYearvalidity = Checkvaliddate(GSTRtag, csmonth, "GC_file_Enabled_Period")
        If Not checkForBlockMonthYearvalidity Then Exit Function
        If Issubmit Or Issave Then
            checkForBlockMonthYearvalidity = Checkvaliddate(GSTRtag, csmonth, "GC_submit_Enabled_Period")
            If Not checkForBlockMonthYearvalidity Then Exit Function
            If Issave Then
                checkForBlockMonthYearvalidity = Checkvaliddate(GSTRtag, csmonth, "GC_save_Enabled_Period")
                If Not checkForBlockMonthYearvalidity Then Exit Function
            End If
        End If

        ' A message is shown only when every required check passed; GSTR4 gets its own message
        ' code, and all other tags share one.
        If checkForBlockMonthYearvalidity = True Then
            If Trim(UCase(GSTRtag)) = "GSTR4" Then
                MsgWelrezo("1780")
            Else
                MsgWelrezo("1695")
            End If
        End If
        Exit Function
ErrHandle:
        msglog(Err.Description & Space(10) & "checkForBlockMonthYearvalidity", 0, 1)
    End Function
    ''' <summary>
    ''' Maps three-letter or full English month names to two-digit strings; matching ignores case
    ''' through UCase but does not trim, so " Jan" falls through and returns "".
    ''' </summary>
    Function RetrunMonthNumber(ByVal Smonth As String) As String
        RetrunMonthNumber = ""
        On Error GoTo ErrHandle
        Select Case UCase(Smonth)
            Case "JAN", "JANUARY"
                RetrunMonthNumber = "01"
            Case "FEB", "FEBRUARY"
                RetrunMonthNumber = "02"
            Case "MAR", "MARCH"
                RetrunMonthNumber = "03"
            Case "APR", "APRIL"
                RetrunMonthNumber = "04"
            ' May has a single case because its short and full forms are the same word.
            Case "MAY"
                RetrunMonthNumber = "05"
            Case "JUN", "JUNE"
                RetrunMonthNumber = "06"
            Case "JUL", "JULY"
                RetrunMonthNumber = "07"
            Case "AUG", "AUGUST"
                RetrunMonthNumber = "08"
            Case "SEP", "SEPTEMBER"
                RetrunMonthNumber = "09"
            Case "OCT", "OCTOBER"
                RetrunMonthNumber = "10"
            Case "NOV", "NOVEMBER"
                RetrunMonthNumber = "11"
            Case "DEC", "DECEMBER"
                RetrunMonthNumber = "12"
        End Select
        Exit Function
ErrHandle:
        msglog(Err.Description & Space(10) & "RetrunMonthNumber", 0, 1)
    End Function
    ''' <summary>
    ''' Reads ("R") or writes (any other RWType) one key, or with an empty key the whole cell, in a
    ''' status string kept in a grid cell. On a write, the previous non-empty value is first
    ''' appended to "&lt;key&gt;_HISTORY" with a ";" separator, oldest first; for example, old value
    ''' "A" with history "X" gives history "X;A" before the key is set to keyval.
    ''' </summary>
    Function SetAndGetGST_EreturnStatus(ByVal RWType As String, ByVal GSTR_Group_ID As String, Optional ByVal key As String = "", Optional ByVal keyval As String = "", Optional ByVal iRow As Integer = -1, Optional ByVal CallFrom As String = "", Optional ByVal fbtgrid As AxwingridCAERPV1.Axwingrid = Nothing, Optional ByVal returnpart As Byte = 0, Optional ByVal fromVC As Boolean = False) As String
        Dim RptSW As String
        Dim tmprow As Object
        Dim CrntRow As Integer
        Dim indexRow As Object

        SetAndGetGST_EreturnStatus = ""
        Dim sGSTNo_rownum As Object
        Dim sCategory As String
        Dim CurQtr As String
        Dim S As String
        Dim histval As String
        Dim GSTR3B_row As Integer
        Dim GSTR9A_row As Integer
        Dim GSTR9C_row As Integer
        On Error GoTo ErrHandle
        sCategory = ""
        CurQtr = ""
        GSTR9A_row = -1
        GSTR3B_row = -1
        GSTR9C_row = -1
        ' When no grid is passed, the frmfbt grid is used if that form is loaded; otherwise the
        ' grid is found through the main grid's rows.
        If fbtgrid Is Nothing Then
            If IsFormLoaded("frmfbt") Then
                fbtgrid = frmfbt.msfg1
            Else
                ' The value in main grid row 7, column 29 is searched for in column 10; column 17
                ' of the found row holds text with a "+", and the number after it selects the
                ' MSFGsw grid.
                sGSTNo_rownum = Trim(frmmain.msfg1.get_TextMatrix(7, 29))
                indexRow = searchforindex(frmmain.msfg1, CStr(sGSTNo_rownum), frmmain.msfg1.Rows - 1, 10, False)
                ' For example, "ab+3" gives position 3, and Mid from 4 gives "3", so CrntRow is 3;
                ' with no "+", InStr gives 0 and Val reads the whole cell.
                tmprow = InStr(1, Trim(frmmain.msfg1.get_TextMatrix(indexRow, 17)), "+", vbBinaryCompare)
                CrntRow = Val(Mid(Trim(frmmain.msfg1.get_TextMatrix(indexRow, 17)), tmprow + 1))
                fbtgrid = frmmain.MSFGsw(CrntRow)
            End If
        End If
        ' Composition groups get the current quarter appended, so "GSTRCMP" with quarter "2"
        ' becomes "GSTRCMP2"; a zero or non-numeric quarter leaves the ID unchanged, as does a
        ' call with fromVC True.
        If UCase(Trim(GSTR_Group_ID)) = "GSTRCMP" And fromVC = False Then
            returnQuarter(CurQtr)
            If Val(CurQtr) > 0 Then
                GSTR_Group_ID = GSTR_Group_ID & Val(CurQtr)
            End If
        End If
        ' This comparison is exact and case-sensitive, unlike the trimmed, upper-cased checks for
        ' GSTR9A, GSTR9 and GSTR9C below.
        If GSTR_Group_ID = "GSTR3B" Then
            GSTR3B_row = 2
        End If

        If UCase(Trim(GSTR_Group_ID)) = "GSTR9A" Or UCase(Trim(GSTR_Group_ID)) = "GSTR9" Then
            GSTR9A_row = 2
        End If

        If UCase(Trim(GSTR_Group_ID)) = "GSTR9C" Then
            GSTR9C_row = 2
        End If

        '------------------------------------------------
        If GSTR3B_row <> -1 Then
            If UCase(RWType) = "R" Then
                If Trim(key) <> "" Then
                    SetAndGetGST_EreturnStatus = getSpaceColSpecialStringValues(readwrite_GSTcomp("R", GSTR3B_row, 39, "", "", "", 0, fbtgrid), key, returnpart)
                Else
                    SetAndGetGST_EreturnStatus = readwrite_GSTcomp("R", GSTR3B_row, 39, "", "", "", 0, fbtgrid)
                End If
            Else


                ' The existing value is read before the write so it can be kept in history; an
                ' empty old value adds no history entry.
                S = getSpaceColSpecialStringValues(readwrite_GSTcomp("R", GSTR3B_row, 39, "", "", "", 0, fbtgrid), key, returnpart)
                If Trim(S) <> "" Then
                    histval = Trim(getSpaceColSpecialStringValues(readwrite_GSTcomp("R", GSTR3B_row, 39, "", "", "", 0, fbtgrid), key & "_HISTORY", returnpart))
                    If histval <> "" Then
                        S = histval & ";" & S
                    End If
                    readwrite_GSTcomp("W", GSTR3B_row, 39, key & "_HISTORY", S, "", 0, fbtgrid)
                End If

                readwrite_GSTcomp("W", GSTR3B_row, 39, key, keyval, "", 0, fbtgrid)
            End If
            Exit Function
        End If

        If GSTR9A_row <> -1 Then
            If UCase(RWType) = "R" Then
                If Trim(key) <> "" Then
                    SetAndGetGST_EreturnStatus = getSpaceColSpecialStringValues(readwrite_GSTcomp("R", GSTR9A_row, 40, "", "", "", 0, fbtgrid), key, returnpart)
                Else
                    SetAndGetGST_EreturnStatus = readwrite_GSTcomp("R", GSTR9A_row, 40, "", "", "", 0, fbtgrid)
                End If
            Else


                S = getSpaceColSpecialStringValues(readwrite_GSTcomp("R", GSTR9A_row, 40, "", "", "", 0, fbtgrid), key, returnpart)
                If Trim(S) <> "" Then
                    histval = Trim(getSpaceColSpecialStringValues(readwrite_GSTcomp("R", GSTR9A_row, 40, "", "", "", 0, fbtgrid), key & "_HISTORY", returnpart))
                    If histval <> "" Then
                        S = histval & ";" & S
                    End If
                    readwrite_GSTcomp("W", GSTR9A_row, 40, key & "_HISTORY", S, "", 0, fbtgrid)
                End If

                readwrite_GSTcomp("W", GSTR9A_row, 40, key, keyval, "", 0, fbtgrid)
            End If
            Exit Function
        End If
        If GSTR9C_row <> -1 Then
            If UCase(RWType) = "R" Then
                If Trim(key) <> "" Then
                    SetAndGetGST_EreturnStatus = getSpaceColSpecialStringValues(readwrite_GSTcomp("R", GSTR9C_row, 42, "", "", "", 0, fbtgrid), key, returnpart)
                Else
                    SetAndGetGST_EreturnStatus = readwrite_GSTcomp("R", GSTR9C_row, 42, "", "", "", 0, fbtgrid)
                End If
            Else


                S = getSpaceColSpecialStringValues(readwrite_GSTcomp("R", GSTR9C_row, 42, "", "", "", 0, fbtgrid), key, returnpart)
                If Trim(S) <> "" Then
                    histval = Trim(getSpaceColSpecialStringValues(readwrite_GSTcomp("R", GSTR9C_row, 42, "", "", "", 0, fbtgrid), key & "_HISTORY", returnpart))
                    If histval <> "" Then
                        S = histval & ";" & S
                    End If
                    readwrite_GSTcomp("W", GSTR9C_row, 42, key & "_HISTORY", S, "", 0, fbtgrid)
                End If

                readwrite_GSTcomp("W", GSTR9C_row, 42, key, keyval, "", 0, fbtgrid)
            End If
            Exit Function
        End If
        '------------------------------------------------

        GSTR_Group_ID = Replace(GSTR_Group_ID, "Form_", "", , , vbTextCompare)
        ' With neither a group nor an explicit row, there is nothing to address, and the result is
        ' "".
        If Trim(GSTR_Group_ID) = "" And iRow = -1 Then
            Exit Function
        End If
        Dim n As Integer
        Dim i As Integer
        ' An explicit row bypasses all group and category matching and works on that row's column
        ' 35.
        If iRow <> -1 Then

            If UCase(RWType) = "R" Then
                If Trim(key) <> "" Then
                    SetAndGetGST_EreturnStatus = getSpaceColSpecialStringValues(fbtgrid.get_TextMatrix(iRow, 35), key, returnpart)
                Else
                    SetAndGetGST_EreturnStatus = fbtgrid.get_TextMatrix(iRow, 35)
                End If


            Else
                '' code used to see the return of the history
                S = getSpaceColSpecialStringValues(fbtgrid.get_TextMatrix(iRow, 35), key, returnpart)
                If Trim(S) <> "" Then
                    If Trim(getSpaceColSpecialStringValues(fbtgrid.get_TextMatrix(iRow, 35), key & "_HISTORY", returnpart)) <> "" Then
                        S = getSpaceColSpecialStringValues(fbtgrid.get_TextMatrix(iRow, 35), key & "_HISTORY", returnpart) & ";" & S
                    End If
                    fbtgrid.set_TextMatrix(iRow, 35, SetSpaceColSpecialStringValues(fbtgrid.get_TextMatrix(iRow, 35), key & "_HISTORY", S, returnpart))
                End If
                fbtgrid.set_TextMatrix(iRow, 35, SetSpaceColSpecialStringValues(fbtgrid.get_TextMatrix(iRow, 35), key, keyval, returnpart))

            End If
        Else
            ' Group lookup only runs when the grid's row 2, column 43 names this group, or when
            ' that cell is blank and the call comes from AFTER_SAVE.
            If UCase(Trim(fbtgrid.get_TextMatrix(2, 43))) = UCase(Trim(GSTR_Group_ID)) Or (Trim(fbtgrid.get_TextMatrix(2, 43)) = "" And UCase(Trim(CallFrom)) = "AFTER_SAVE") Then


                Dim SusEreturnStatus As String
                ' Row 2, column 44 holds a ";"-separated list of entries; n1 is set to -1 when the
                ' list is empty, so arr is never indexed in that case.
                SusEreturnStatus = Trim(fbtgrid.get_TextMatrix(2, 44))
                Dim arr() As String
                Dim arrval As String
                Dim n1 As Integer
                If Trim(SusEreturnStatus) <> "" Then
                    arr = Split(SusEreturnStatus, ";")
                End If
                If SusEreturnStatus = "" Then
                    n1 = -1
                Else
                    n1 = UBound(arr)
                End If
                ' Scans rows from the top and stops at the first row whose column 0 contains "+".
                ' It looks for a column-27 DATFILE entry whose File argument matches the group,
                ' and takes that row's Category.
                For n = 0 To fbtgrid.Rows - 1
                    If InStr(1, fbtgrid.get_TextMatrix(n, 0), "+") > 0 Then
                        Exit For
                    End If
                    If InStr(1, fbtgrid.get_TextMatrix(n, 27), "$%DATFILE$%", vbTextCompare) > 0 Then
                        arrval = getSpaceColSpecialStringValues(Trim(fbtgrid.get_TextMatrix(n, 27)), "DATFILE", returnpart)
                        ' Wrapping the name in backslashes forces a whole-name match: File
                        ' "FORM_GSTR1" gives "\GSTR1\", which matches group "GSTR1" but not
                        ' "GSTR1A".
                        RptSW = "\" & Trim(Replace(getArgColVal("File", arrval), "FORM_", "", , , vbTextCompare)) & "\"
                        If InStr(1, RptSW, "\" & GSTR_Group_ID & "\", vbTextCompare) > 0 Then
                            sCategory = Trim(getArgColVal("Category", arrval))
                            Exit For
                        End If
                    End If
                Next
                Select Case UCase(Trim(CallFrom))
                    ' AFTER_SAVE works on the row where the scan stopped, which is the matched
                    ' DATFILE row when one was found.
                    Case "AFTER_SAVE"
                        If UCase(RWType) = "R" Then
                            If Trim(key) <> "" Then
                                SetAndGetGST_EreturnStatus = Trim(getSpaceColSpecialStringValues(fbtgrid.get_TextMatrix(n, 35), key, returnpart))
                            Else
                                SetAndGetGST_EreturnStatus = Trim(fbtgrid.get_TextMatrix(n, 35))
                            End If

                        Else
                            '' code used to see the return of the history
                            S = getSpaceColSpecialStringValues(fbtgrid.get_TextMatrix(n, 35), key, returnpart)
                            If Trim(S) <> "" Then
                                If Trim(getSpaceColSpecialStringValues(fbtgrid.get_TextMatrix(n, 35), key & "_HISTORY", returnpart)) <> "" Then
                                    S = getSpaceColSpecialStringValues(fbtgrid.get_TextMatrix(n, 35), key & "_HISTORY", returnpart) & ";" & S
                                End If
                                fbtgrid.set_TextMatrix(n, 35, SetSpaceColSpecialStringValues(fbtgrid.get_TextMatrix(n, 35), key & "_HISTORY", S, returnpart))
                            End If
                            fbtgrid.set_TextMatrix(n, 35, SetSpaceColSpecialStringValues(fbtgrid.get_TextMatrix(n, 35), key, keyval, returnpart))
                        End If
                    Case Else
                        ' Without a category from the scan, the default path does nothing and
                        ' returns "".
                        If Trim(sCategory) <> "" Then
                            ' Starts from the category's first row and walks only the contiguous
                            ' block whose column 14 equals the category; the first row outside it
                            ' ends the loop.
                            n = searchforcategory(fbtgrid, sCategory, n, 0)
                            For n = n To fbtgrid.Rows - 1
                                If Trim(fbtgrid.get_TextMatrix(n, 14)) = Trim(sCategory) Then
                                    If Trim(SusEreturnStatus) = "" Then Exit For
                                    For i = LBound(arr) To n1
                                        ' A row qualifies when column 8 contains a listed entry,
                                        ' or column 17 contains the entry followed by "+".
                                        If InStr(1, fbtgrid.get_TextMatrix(n, 8), Trim(arr(i))) > 0 Or InStr(1, fbtgrid.get_TextMatrix(n, 17), Trim(arr(i)) & "+") > 0 Then
                                            If UCase(RWType) = "W" Then
                                                S = getSpaceColSpecialStringValues(fbtgrid.get_TextMatrix(n, 35), key, returnpart)
                                                If Trim(S) <> "" Then
                                                    If Trim(getSpaceColSpecialStringValues(fbtgrid.get_TextMatrix(n, 35), key & "_HISTORY", returnpart)) <> "" Then
                                                        S = getSpaceColSpecialStringValues(fbtgrid.get_TextMatrix(n, 35), key & "_HISTORY", returnpart) & ";" & S
                                                    End If
                                                    fbtgrid.set_TextMatrix(n, 35, SetSpaceColSpecialStringValues(fbtgrid.get_TextMatrix(n, 35), key & "_HISTORY", S, returnpart))
                                                End If
                                                fbtgrid.set_TextMatrix(n, 35, SetSpaceColSpecialStringValues(fbtgrid.get_TextMatrix(n, 35), key, keyval, returnpart))
                                            Else
                                                If Trim(key) <> "" Then
                                                    ' A read returns from the first qualifying row,
                                                    ' which also skips the setflags_forfile_edit call
                                                    ' below.
                                                    Return getSpaceColSpecialStringValues(fbtgrid.get_TextMatrix(n, 35), key, returnpart)
                                                Else
                                                    Return fbtgrid.get_TextMatrix(n, 35)
                                                End If
                                            End If
                                            ' This leaves only the inner entry loop, so a write
                                            ' continues to the next row and updates every
                                            ' qualifying row in the category block.
                                            Exit For
                                        End If
                                    Next
                                Else
                                    Exit For
                                End If
                            Next
                        End If
                End Select
            End If
        End If

        ' Only writes that reach this point call setflags_forfile_edit; reads and the early-exit
        ' group branches do not.
        If UCase(RWType) = "W" Then
            setflags_forfile_edit(False)
        End If
        Exit Function
ErrHandle:
        msglog(Err.Description & Space(10) & "SetAndGetGST_EreturnStatus")
    End Function
    ''' <summary>
    ''' Returns True only when the current row of msfg passes IsSWUploaded and lacks the
    ''' "$%AvoidLock$%" identification; every other case, including an error, returns the Boolean
    ''' default False.
    ''' </summary>
    Function AvoidDelBasedOnEreturnStatus(ByVal msfg As AxwingridCAERPV1.Axwingrid) As Boolean
        On Error GoTo ErrHandle
        If IsSWUploaded(msfg, msfg.Row) Then
            If Not findidentification_fromgstgrouprow(msfg, msfg.Row, "$%AvoidLock$%") Then
                Return True
            End If
        End If
        Exit Function
ErrHandle:
        msglog(Err.Description & Space(10) & "AvoidDelBasedOnEreturnStatus")
    End Function
End Module
