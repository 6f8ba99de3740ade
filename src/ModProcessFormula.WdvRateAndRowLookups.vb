' Helper routines for the formula processor. They cover a written-down-value depreciation rate
' solver, a getter and setter for delimited values inside a string, lookups that find rows in the
' application's grids by text, parent code or folder reference, and small path and locale helpers.
' The rate solver loads its own element of the frmmain.MsfgInter control array as scratch space
' and unloads it on both its normal and error paths. The row lookups report a miss as -1, except
' the forward search of GetSpecialRowNum, which returns the grid's row count. Each routine catches
' its own errors and logs them through msglog.
Option Strict Off
Option Explicit On
Imports ADODB

Partial Module ModProcessFormula

    ''' <summary>
    ''' Finds the yearly written-down-value rate, in percent, that brings cost down to residuval
    ''' over useFulLife years, with the first and last years pro-rated by days. It lays out one row
    ''' per financial year in a scratch grid, then bisects the rate until the closing book value net
    ''' of the residual rounds to zero at two decimals.
    ''' </summary>
    Private Function wdvrateformula(ByVal cost As Double, ByVal residuval As Double, ByVal dtPur As String, ByVal useFulLife As Double, ByVal dtYearend As String) As Double
        On Error GoTo ErrHandler
        Dim FinishFlag As Boolean
        Dim Formula As Double
        Dim Rate As Double
        Dim FirstLastDate As String
        Dim FirstMonth As String
        Dim fraction As Double
        Dim j As Integer
        Dim sum As Double
        Dim UBoundfrmmain As Integer
        Dim RowDepRate As Double
        Dim CurrentDepValue As Double
        Dim CurrentNbr As Double
        Dim FixedVal As Double
        Dim pur_mm, yrend_mm As Integer
        Dim yrend_dt As String
        Dim pur_year As String
        Dim TillYear As Integer
        Dim flgYearChanged As Integer


        pur_mm = DatePart(Microsoft.VisualBasic.DateInterval.Month, CDate(dtPur))
        yrend_mm = DatePart(Microsoft.VisualBasic.DateInterval.Month, CDate(dtYearend))
        yrend_dt = CStr(DatePart(Microsoft.VisualBasic.DateInterval.Day, CDate(dtYearend)))
        pur_year = CStr(DatePart(Microsoft.VisualBasic.DateInterval.Year, CDate(dtPur)))
        ' TillYear is the useful life rounded up, so a life of 4.5 gives 5 year rows.
        TillYear = Int(useFulLife)
        fraction = (useFulLife - Int(useFulLife))
        If fraction > 0 Then TillYear = TillYear + 1
        ' A purchase in a month after the year-end month falls in the financial year that closes
        ' in the next calendar year. For example, with a March year end, a May purchase moves its
        ' first year end forward one year.
        If pur_mm > yrend_mm Then pur_year = CStr(DatePart(Microsoft.VisualBasic.DateInterval.Year, CDate(dtPur)) + 1)


        ' dtYearend now holds the first year end after purchase. FirstLastDate holds the first day
        ' of that financial year: 1 January when the year ends in December, otherwise the first of
        ' the month after the year-end month, in the previous year.
        dtYearend = yrend_dt & "-" & yrend_mm & "-" & pur_year
        If yrend_mm = "12" Then
            FirstMonth = 1
            FirstLastDate = "01-" & FirstMonth & "-" & pur_year
        Else
            FirstMonth = yrend_mm + 1
            FirstLastDate = "01" & "-" & FirstMonth & "-" & (CDbl(pur_year) - 1)
        End If

        FirstLastDate = datevalidity(FirstLastDate, 0, 0)
        dtYearend = datevalidity(dtYearend, 0, 0)

        ' The new control array element is unloaded at the end of the function and, if it was
        ' loaded, in the error handler.
        UBoundfrmmain = frmmain.MsfgInter.UBound + 1
        frmmain.MsfgInter.Load(UBoundfrmmain)
        frmmain.MsfgInter(UBoundfrmmain).Name = getArrayGridname(frmmain.MsfgInter(UBoundfrmmain).Name, UBoundfrmmain)
        With frmmain.MsfgInter(UBoundfrmmain)
            ' Columns are 0 period number, 1 negated cost in row 0 and residual in the last row, 2
            ' opening book value (kept negative), 3 that year's depreciation, 4 days used, 5 days
            ' in the financial year, 6 fraction of the year. The last row holds only the residual;
            ' the rows before it are periods.
            .Rows = TillYear + 1
            .Cols = 7
            .set_TextMatrix(0, 1, CStr(cost * -1))
            .set_TextMatrix(0, 2, CStr(cost * -1))
            ' Row 0 counts only the days from purchase to the first year end, inclusive; later
            ' rows copy their whole year's days into column 4.
            .set_TextMatrix(0, 4, CStr(DateDiff(Microsoft.VisualBasic.DateInterval.Day, CDate(dtPur), CDate(dtYearend)) + 1))
            sum = 0
            j = 0
            Do
                .set_TextMatrix(j, 0, CStr(j))
                .set_TextMatrix(j, 5, CStr(DateDiff(Microsoft.VisualBasic.DateInterval.Day, CDate(FirstLastDate), CDate(dtYearend)) + 1))
                If j > 0 Then
                    .set_TextMatrix(j, 4, CStr(Val(.get_TextMatrix(j, 5))))
                End If
                ' The last period row gets no fraction here; after the loop it receives whatever
                ' part of the life the earlier rows did not use.
                If j < .Rows - 2 Then
                    .set_TextMatrix(j, 6, CStr(Val(.get_TextMatrix(j, 4)) / Val(.get_TextMatrix(j, 5))))
                    sum = sum + Val(.get_TextMatrix(j, 6))
                End If
                pur_year = CStr(DatePart(Microsoft.VisualBasic.DateInterval.Year, CDate(FirstLastDate)) + 1)
                FirstLastDate = "01-" & FirstMonth & "-" & pur_year
                pur_year = CStr(DatePart(Microsoft.VisualBasic.DateInterval.Year, CDate(dtYearend)) + 1)
                dtYearend = yrend_dt & "-" & CStr(yrend_mm) & "-" & pur_year

                FirstLastDate = datevalidity(FirstLastDate, 0, 0)
                dtYearend = datevalidity(dtYearend, 0, 0)

                If flgYearChanged = 1 Then GoTo lbl_continue
                ' If more than a year of life remains at the last period row, one row is added and
                ' this row gets a full fraction. With a life of 3 and a half first year, the
                ' fractions become 0.5, 1, 1, and then 0.5 in the added row. flgYearChanged
                ' prevents a second extension.
                If j = .Rows - 2 Then
                    If (useFulLife - sum) > 1 Then
                        .Rows = .Rows + 1
                        flgYearChanged = 1
                        .set_TextMatrix(j, 6, CStr(Val(.get_TextMatrix(j, 4)) / Val(.get_TextMatrix(j, 5))))
                        sum = sum + Val(.get_TextMatrix(j, 6))
                    End If
                End If
lbl_continue:
                j = j + 1
            Loop Until j > .Rows - 2
            ' The last period's fraction is the unused life, and its used days are that fraction
            ' of its year, rounded to the nearest day.
            .set_TextMatrix(.Rows - 2, 6, CStr(useFulLife - sum))
            .set_TextMatrix(.Rows - 2, 4, CStr(Int(Val(CStr(Val(.get_TextMatrix(.Rows - 2, 5)) * Val(.get_TextMatrix(.Rows - 2, 6)))) + 0.5)))
            .set_TextMatrix(.Rows - 1, 1, CStr(residuval))

            RowDepRate = 0
            ' Bisection starts with a low bound of 0 and a high bound of 100 times the last
            ' period's year length over its used days. For example, the high bound is 200 when the
            ' last period is half a year.
            CurrentDepValue = Val(.get_TextMatrix(.Rows - 2, 5)) * 100 / Val(.get_TextMatrix(.Rows - 2, 4))
            Do
                FinishFlag = False
                Rate = (RowDepRate + CurrentDepValue) / 2
                ' The loop also stops when the midpoint equals a bound, meaning the interval
                ' cannot shrink further in Double precision; Rate is then returned as it stands.
                If RowDepRate = Rate Or CurrentDepValue = Rate Then Exit Do
                Formula = Rate / 100
                For j = 0 To .Rows - 2
                    If j > 0 Then
                        ' Each opening value is the previous opening value plus the previous
                        ' depreciation. Because values are negative, a positive result means the
                        ' asset was written off before its life ended, so the rate is too high.
                        .set_TextMatrix(j, 2, CStr(Val(.get_TextMatrix(j - 1, 2)) + Val(.get_TextMatrix(j - 1, 3))))
                        If Val(.get_TextMatrix(j, 2)) > 0 Then
                            FinishFlag = True
                            Exit For
                        End If
                    End If
                    ' Depreciation is the opening value times the rate times the year fraction,
                    ' with the sign flipped to positive. A rate of 40 on -1000 over half a year
                    ' gives 200.
                    .set_TextMatrix(j, 3, CStr(Val(.get_TextMatrix(j, 2)) * Formula * (Val(.get_TextMatrix(j, 4)) / Val(.get_TextMatrix(j, 5))) * -1))
                Next j
                ' This is the closing value of the last period plus the residual. A negative
                ' result means too much value is left, so the rate must rise; a positive result
                ' means too little, so it must fall.
                .set_TextMatrix(.Rows - 1, 2, CStr(Val(.get_TextMatrix(.Rows - 2, 2)) + Val(.get_TextMatrix(.Rows - 2, 3)) + residuval))
                CurrentNbr = Math.Round(Val(.get_TextMatrix(.Rows - 1, 2)), 2)
                ' An early write-off lowers the upper bound whatever CurrentNbr shows, because the
                ' later rows were not recomputed on that pass.
                If FinishFlag Then
                    CurrentDepValue = Rate
                ElseIf CurrentNbr = 0 Then
                    Exit Do
                ElseIf CurrentNbr < 0 Then
                    RowDepRate = Rate
                ElseIf CurrentNbr > 0 Then
                    CurrentDepValue = Rate
                End If
            Loop Until CurrentNbr = 0
        End With
        FixedVal = Rate

        Call frmmain.MsfgInter.Unload(UBoundfrmmain)
        wdvrateformula = FixedVal

        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "wdvrateformula", False, True)
        ' The scratch grid is unloaded only if its index was actually loaded. FixedVal is
        ' returned, and it is still 0 unless the search had already finished.
        If UBoundfrmmain > 0 AndAlso UBoundfrmmain <= frmmain.MsfgInter.UBound Then Call frmmain.MsfgInter.Unload(UBoundfrmmain)
        wdvrateformula = FixedVal

    End Function
    ''' <summary>
    ''' Reads or replaces the value between StartSep and EndSep. With a TypeSep, only the section
    ''' between its first and second occurrences in Mainstr is used; otherwise the whole string is.
    ''' With SetFlag, the new value replaces the old pair, or is appended when neither a value nor
    ''' StartSep is found, and the rebuilt string is returned.
    ''' </summary>
    Public Function GetOrSetArgValue(ByVal Mainstr As String, ByVal StartSep As String, ByVal EndSep As String, Optional ByRef TypeSep As String = "", Optional ByRef SetFlag As Boolean = False, Optional ByRef nwValue As String = "") As String
        On Error GoTo ErrHandler
        Dim strTemp As String
        Dim MidSep As String
        Dim SpaceSep As Integer
        Dim another_space As Integer
        If Trim(TypeSep) <> "" Then
            SpaceSep = InStr(1, Mainstr, Trim(TypeSep), CompareMethod.Binary)
            If SpaceSep > 0 Then
                another_space = InStr(SpaceSep + 1, Mainstr, Trim(TypeSep), CompareMethod.Binary)
                ' The section excludes both TypeSep markers; another_space is the position of the
                ' second marker.
                MidSep = Mid(Mainstr, SpaceSep + Len(Trim(TypeSep)), another_space - SpaceSep - Len(Trim(TypeSep)))
            Else
                MidSep = ""
            End If
        Else
            MidSep = Mainstr
        End If
        ' midstr receives the section and both separators as a MIDSTR(...) call text with ,,
        ' between arguments. Its result is the current value, used both for reading and for
        ' replacing.
        strTemp = midstr("MIDSTR(" & MidSep & ",," & StartSep & ",," & EndSep & ",,)")
        ' The section is trimmed only after its value has been read, so the rebuilt string loses
        ' any spaces at the section's edges.
        MidSep = Trim(MidSep)
        If SetFlag = False Then GetOrSetArgValue = strTemp : Exit Function
        If Trim(TypeSep) <> "" Then
            If MidSep <> "" Then
                If strTemp <> "" Or InStr(1, MidSep, StartSep, CompareMethod.Binary) > 0 Then
                    ' Replace changes every occurrence of the old StartSep-value-EndSep pair in
                    ' the section. For example, with a value of 1 and a new value of 5, each [1]
                    ' becomes [5].
                    MidSep = Replace(MidSep, StartSep & strTemp & EndSep, StartSep & nwValue & EndSep, , , CompareMethod.Binary)
                Else
                    MidSep = MidSep & StartSep & nwValue & EndSep
                End If
                ' Mainstr is rebuilt as the text up to and including the first TypeSep, then the
                ' new section, then everything from the second TypeSep onward.
                GetOrSetArgValue = Mid(Mainstr, 1, SpaceSep + Len(Trim(TypeSep)) - 1) & MidSep & Mid(Mainstr, another_space)
            Else
                MidSep = StartSep & nwValue & EndSep
                If SpaceSep = 0 Then
                    ' No section exists, so a new one wrapped in TypeSep on both sides is appended
                    ' to the end.
                    GetOrSetArgValue = Mainstr & Trim(TypeSep) & MidSep & Trim(TypeSep)
                Else
                    GetOrSetArgValue = Mid(Mainstr, 1, SpaceSep + Len(Trim(TypeSep)) - 1) & MidSep & Mid(Mainstr, another_space)
                End If
            End If
        Else
            If MidSep = "" Then
                ' An empty string with no TypeSep becomes just the new separator pair around
                ' nwValue.
                GetOrSetArgValue = StartSep & nwValue & EndSep
            Else
                If strTemp <> "" Or InStr(1, MidSep, StartSep, CompareMethod.Binary) > 0 Then
                    GetOrSetArgValue = Replace(MidSep, StartSep & strTemp & EndSep, StartSep & nwValue & EndSep, , , CompareMethod.Binary)
                Else
                    GetOrSetArgValue = MidSep & StartSep & nwValue & EndSep
                End If
            End If
        End If
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "GetOrSetArgValue", False, True)
    End Function

    ''' <summary>
    ''' Finds the nearest row above ChildRow whose tree code is the child's code minus its last
    ''' dotted part; the parent of 1.2.3 is the row with code 1.2. Row 1 of the grid supplies the
    ''' level-text column (col 16), the code column (col 6) and the index passed to
    ''' RemoveEmptyIndexVal (col 10). Returns -1 if no row down to TreeGrdFirstDataRow matches, or
    ''' on error.
    ''' </summary>
    Public Function GetParentRow(ByRef MSFgTree As AxwingridCAERPV1.Axwingrid, ByRef ChildRow As Integer, ByRef TreeGrdFirstDataRow As Integer) As Integer
        On Error GoTo ErrHandler
        Dim ZeroLevelCol As Integer, ZeroLevelCodeCol As Integer
        Dim currentrow As Integer
        Dim ParentText As String
        Dim CurrentText As String
        Dim Zeroindex As Integer
        Dim ErrCode As Integer = -1

        ZeroLevelCol = CShort(Trim(MSFgTree.get_TextMatrix(1, 16)))
        ZeroLevelCodeCol = CShort(MSFgTree.get_TextMatrix(1, 6))
        Zeroindex = CInt(Val(MSFgTree.get_TextMatrix(1, 10)))
        ParentText = Trim(MSFgTree.get_TextMatrix(ChildRow, ZeroLevelCol))
        ' A row's code is the level text after its first backslash; without a backslash, the code
        ' column is used instead.
        If InStr(1, MSFgTree.get_TextMatrix(ChildRow, ZeroLevelCol), "\") > 0 Then
            ParentText = Trim(Mid(MSFgTree.get_TextMatrix(ChildRow, ZeroLevelCol), InStr(1, MSFgTree.get_TextMatrix(ChildRow, ZeroLevelCol), "\") + 1))
        Else
            ParentText = Trim(MSFgTree.get_TextMatrix(ChildRow, ZeroLevelCodeCol))
        End If
        ParentText = RemoveEmptyIndexVal(ParentText, Zeroindex)
        For currentrow = ChildRow - 1 To TreeGrdFirstDataRow Step -1
            CurrentText = Trim(MSFgTree.get_TextMatrix(currentrow, ZeroLevelCol))
            If InStr(1, MSFgTree.get_TextMatrix(currentrow, ZeroLevelCol), "\") > 0 Then
                CurrentText = Trim(Mid(MSFgTree.get_TextMatrix(currentrow, ZeroLevelCol), InStr(1, MSFgTree.get_TextMatrix(currentrow, ZeroLevelCol), "\") + 1))
            Else
                CurrentText = Trim(MSFgTree.get_TextMatrix(currentrow, ZeroLevelCodeCol))
            End If
            CurrentText = RemoveEmptyIndexVal(CurrentText, Zeroindex)
            If CurrentText <> "" And ParentText <> "" Then
                CurrentText = CurrentText & "."
                ' The child prefix runs up to and including its last dot. A child code without a
                ' dot gives an empty prefix, which no candidate ending in a dot can equal, so such
                ' rows get -1.
                If CurrentText = Mid(Trim(ParentText), 1, InStrRev(ParentText, ".")) Then
                    GetParentRow = currentrow
                    Exit Function
                End If
            End If
        Next currentrow
        GetParentRow = ErrCode
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "GetParentRow_frmTB", False, True)
        GetParentRow = ErrCode
    End Function

    ''' <summary>
    ''' Returns the welrezo subfolder of APPDATA, creating it if missing, or the Windows folder when
    ''' APPDATA is empty. On error it logs and returns no path.
    ''' </summary>
    Public Function GetRecentFileFolder() As String
        On Error GoTo ErrHandler
        Dim fso As New Scripting.FileSystemObject
        Dim tmpStr As String

        tmpStr = Environ("APPDATA")
        If Trim(tmpStr) = "" Then
            tmpStr = fso.GetSpecialFolder(Scripting.SpecialFolderConst.WindowsFolder).Path
        Else
            If fso.FolderExists(tmpStr & "\welrezo") = False Then fso.CreateFolder(tmpStr & "\welrezo")
            tmpStr = tmpStr & "\welrezo"
        End If
        GetRecentFileFolder = tmpStr
        fso = Nothing
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "ForRecentFiles", False, True)
    End Function

    ''' <summary>
    ''' Passes through the result of CommonObj.GetRegCodesFromRegPath_FromDll; an error is logged
    ''' and leaves no value.
    ''' </summary>
    Public Function GetRegCodesFromRegPath() As String
        On Error GoTo ErrHandler
        GetRegCodesFromRegPath = CommonObj.GetRegCodesFromRegPath_FromDll
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "GetRegCodeFromRegPath", False, True)
        Exit Function
    End Function

    ''' <summary>
    ''' Reads one locale string for the user default locale, or the system default when AdvTab is
    ''' True. It uses the two-call GetLocaleInfo pattern: ask for the needed length, allocate a
    ''' null-filled buffer of that length, then fill it and cut at the first null.
    ''' </summary>
    Public Function getRegionalSettingsString(Optional ByRef AdvTab As Boolean = False) As String
        On Error GoTo ErrHandler
        Dim result As Integer
        Dim result3 As Integer
        Dim LCType As Integer
        Dim strData As String = ""
        Dim lcid As Integer
        Dim NullPos As Integer
        Dim tmpstr As String

        LCType = 2&

        If AdvTab = False Then
            'User Default
            lcid = GetUserDefaultLCID()
            'First, ask for all the needed space
            result = GetLocaleInfo(lcid, LCType, strData, 0&)
            'Now, to get the effective string, make room
            tmpstr = New String(vbNullChar, result)

            'This time give room for your string
            result3 = GetLocaleInfo(lcid, LCType, tmpstr, result)
            'Ok -- where is the first vbNullChar?
            NullPos = InStr(tmpstr, vbNullChar)
            ' If the length call returns 0, the buffer is empty, InStr gives 0 and Left raises, so
            ' the handler logs the error and no string is returned.
            getRegionalSettingsString = Left$(tmpstr, NullPos - 1)

        Else
            'System Setting
            lcid = GetSystemDefaultLCID()
            'First, ask for all the needed space
            result = GetLocaleInfo(lcid, LCType, strData, 0&)
            'Now, to get the effective string, make room
            tmpstr = New String(vbNullChar, result)

            'This time give room for your string
            result3 = GetLocaleInfo(lcid, LCType, tmpstr, result)
            'Ok -- where is the first vbNullChar?
            NullPos = InStr(tmpstr, vbNullChar)
            tmpstr = Left$(tmpstr, NullPos - 1)
            getRegionalSettingsString = tmpstr
        End If
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "getRegionalSettingsString", False, True)
    End Function

    ''' <summary>
    ''' Returns the row where the trimmed cell in col_num matches search_str, ignoring case, for the
    ''' RepeatCount-th time, scanning from row 0; a RepeatCount of 2 skips the first match.
    ''' search_str itself is not trimmed. Returns -1 when there are fewer matches or RepeatCount is
    ''' below 1.
    ''' </summary>
    Public Function getrownum(ByVal search_str As String, ByRef col_num As Integer, ByRef MsfgCurr As AxwingridCAERPV1.Axwingrid, Optional ByRef RepeatCount As Integer = 1) As Integer

        On Error GoTo ErrHandler
        Dim Newcnt As Integer = 0

        getrownum = -1
        search_str = UCase(search_str)
        For i As Integer = 0 To MsfgCurr.Rows - 1
            If UCase(Trim(MsfgCurr.get_TextMatrix(i, col_num))) = search_str Then
                Newcnt = Newcnt + 1
                If Newcnt = RepeatCount Then
                    getrownum = i
                    Exit For
                End If
            End If
        Next i
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "getrownum", False, True)
        getrownum = -1
    End Function

    ''' <summary>
    ''' Maps a row of the design grid to a row of TBGrid. A design row counts only if its form
    ''' column is empty or listed in the comma-separated str_forms. Its index forms the key
    ''' 9.&lt;index&gt;, looked up in column 11 of TBGrid through getLastValue_TB, and any RowNum
    ''' other than -1 is taken as a hit.
    ''' </summary>
    Public Function GetSpecialRowNum(ByRef SPDesignGrd As AxwingridCAERPV1.Axwingrid, ByVal currow As Integer, ByRef TBGrid As AxwingridCAERPV1.Axwingrid, ByVal Formcol As Integer, ByVal spIndexCol As Integer, ByVal FindNext As Boolean) As Integer
        On Error GoTo ErrHandler
        Dim counter As Integer = 1
        Dim i As Integer
        Dim SearchVal As String
        Dim RowNum As Integer
        Dim CurrentCol As Byte
        Dim ErrCode As Integer = -1

        ' The forward search returns the first hit among later design rows. If none hits, it
        ' returns TBGrid.Rows, a position just past the last row.
        If FindNext Then
            For i = currow + 1 To SPDesignGrd.Rows - 1
                If InStr(1, "," & str_forms, "," & SPDesignGrd.get_TextMatrix(i, Formcol) & ",") > 0 Or SPDesignGrd.get_TextMatrix(i, Formcol) = "" Then
                    If Trim(SPDesignGrd.get_TextMatrix(i, spIndexCol)) <> "" Then
                        SearchVal = CStr(9) & "." & Trim(SPDesignGrd.get_TextMatrix(i, spIndexCol))
                        CurrentCol = 11
                        Call getLastValue_TB(SearchVal, CurrentCol, TBGrid, RowNum)
                        If RowNum <> ErrCode Then GetSpecialRowNum = RowNum : Exit Function
                    End If
                End If
            Next i
            GetSpecialRowNum = TBGrid.Rows
        Else
            ' The backward search checks only the row directly above currow and returns the row
            ' after its hit, or -1.
            i = currow - 1
            If InStr(1, "," & str_forms, "," & SPDesignGrd.get_TextMatrix(i, Formcol) & ",") > 0 Or SPDesignGrd.get_TextMatrix(i, Formcol) = "" Then
                If Trim(SPDesignGrd.get_TextMatrix(i, spIndexCol)) <> "" Then
                    SearchVal = CStr(9) & "." & Trim(SPDesignGrd.get_TextMatrix(i, spIndexCol))
                    CurrentCol = 11
                    Call getLastValue_TB(SearchVal, CurrentCol, TBGrid, RowNum)
                    If RowNum <> ErrCode Then GetSpecialRowNum = RowNum + 1 : Exit Function
                End If
            End If
            GetSpecialRowNum = ErrCode
        End If
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "GetSpecialRowNum", False, True)
        GetSpecialRowNum = ErrCode
    End Function

    ''' <summary>
    ''' Scans column 17 of frmmain.msfg1 from the bottom up to row 20 for an entry NAME+number whose
    ''' name matches SwName, ignoring case. It returns the number and sets SWRowNum to that row; the
    ''' bottom-up order means the last such entry wins. Entries without a + are skipped, and with no
    ''' match both results are -1.
    ''' </summary>
    Public Function GetSubwindowArrayNum(ByRef SwName As String, Optional ByRef SWRowNum As Integer = 0) As Integer
        On Error GoTo ErrHandler
        Dim DataInMsfg As String
        Dim MsfgRow As Integer
        Dim plus_sign As Integer
        Dim SWArrnum As Integer = -1
        Dim MsfgCol As Integer = 17
        Dim FirstDataRow As Integer = 20
        MsfgRow = frmmain.msfg1.Rows - 1
        SWArrnum = -1 'this flg is used for finding the last occurence value in case of RECORD
        SWRowNum = -1
        For i As Integer = MsfgRow To FirstDataRow Step -1
            DataInMsfg = UCase(Trim(frmmain.msfg1.get_TextMatrix(i, MsfgCol)))
            plus_sign = InStr(1, DataInMsfg, "+")
            If plus_sign > 0 Then
                If Trim(Mid(DataInMsfg, 1, plus_sign - 1)) = UCase(Trim(SwName)) Then
                    'SWArrnum = &(SWArrNo). since in Macro language, remaining from left side is zero so to avoid .+ kind of situation, remaining has been made 0.
                    SWArrnum = CShort(Trim(Mid(DataInMsfg, plus_sign + 1)))
                    SWRowNum = i
                    Return SWArrnum
                End If
            End If
            plus_sign = 0
        Next i
        Return SWArrnum
ErrHandler:
        msglog(Err.Description & Space(10) & "GetSubwindowArrayNum", False, True)
        Return SWArrnum
    End Function

    ''' <summary>
    ''' Returns the bottom-most row whose column-17 reference, up to any +, equals SwName ignoring
    ''' case, or -1. With ForItR3cd, the form grid MSFGform1(id_grid) is searched down to row 0;
    ''' otherwise frmmain.msfg1 is searched down to row 20. Unlike GetSubwindowArrayNum, entries
    ''' without a + can also match.
    ''' </summary>
    Public Function GetSwRowNum(ByVal SwName As String, Optional ByVal ForItR3cd As Boolean = False, Optional ByVal id_grid As Integer = 0) As Integer
        On Error GoTo ErrHandler
        Dim ErrCode As Integer = -1
        Dim DataInMsfg As String
        Const FolderRefCol As Integer = 17
        Dim LowRowLmt As Integer
        Dim iRow As Integer
        Dim msfgRef As AxwingridCAERPV1.Axwingrid

        If ForItR3cd Then
            msfgRef = frmforms.MSFGform1(id_grid)
            LowRowLmt = 0
        Else
            msfgRef = frmmain.msfg1
            LowRowLmt = 20
        End If

        'For ITR, search for folder reference at all the rows
        For iRow = msfgRef.Rows - 1 To LowRowLmt Step -1
            DataInMsfg = Trim(msfgRef.get_TextMatrix(iRow, FolderRefCol))
            If InStr(1, DataInMsfg, "+") > 0 Then DataInMsfg = Trim(Mid(DataInMsfg, 1, (InStr(1, DataInMsfg, "+") - 1)))
            If UCase(Trim(DataInMsfg)) = UCase(Trim(SwName)) Then
                GetSwRowNum = iRow
                Exit Function
            End If
        Next iRow
        GetSwRowNum = ErrCode
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "GetSwRowNum", False, True)
        GetSwRowNum = ErrCode
    End Function


End Module
