' Functions for turning Form 26AS grid rows into tab-separated text, and small helpers for Windows
' paths, the short date format and Excel column and file names. GetSwValueFrm26As walks a grid
' range and keeps each row that passes CheckConditionForm26As. For each kept row it reads the
' configured columns or evaluates formula entries, then joins the rows with new lines. The global
' frow is zeroed while the grid is walked and restored on every exit. getsyspath depends on
' GetWindowsDir, and the remaining helpers stand alone.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.PowerPacks
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic
Imports System
Imports System.Security.Cryptography
Imports Scripting
Imports System.Runtime.InteropServices.Marshal
Imports AxwingridCAERPV1.Axwingrid
Imports System.Windows.Forms
Imports TelvaNix.filemodule
Partial Module ModProcessFormula

    ''' <summary>
    ''' Returns one line per matching row, with fields separated by tabs and a trailing new line
    ''' when any row matched. With Ais_export zero, the row at StrtRow is the header. With
    ''' Ais_export set, heading rows found inside the range supply column positions for the rows
    ''' after them. SwColNameArr is ByRef and is rewritten with column numbers.
    ''' </summary>
    Public Function GetSwValueFrm26As(ByVal StrtRow As Integer, ByVal EndRow As Integer, ByRef Conditionstr As String, ByVal msfgtempGrd As AxwingridCAERPV1.Axwingrid, ByVal MsfgBankGrd As AxwingridCAERPV1.Axwingrid, ByRef SwColNameArr() As String, ByVal Frm26ASArg As String, ByVal SwColNameArr_Ubound As Integer) As String

        On Error GoTo ErrPart

        Dim Frm26ASArgTArr() As String
        Dim Frm26ASArgT As String

        Dim twovaluesBlank As String
        Dim twovaluesBlankFound As Boolean
        Dim twovaluesBlankColNum As Integer
        Dim IsChk26ASPartA2 As Boolean
        Dim IsStitchAlgo As Boolean
        Dim RowIsUnderPartAHeading As Boolean

        Dim Temp_Frm26AS_V() As String  ' Only rows whose condition is true are added; each holds the column values joined by tabs.
        Dim i As Integer, K As Integer
        Dim DetailedTotalRow As Integer
        Dim SwColNameClonArr() As String
        Dim CurrentRowNum As Integer
        Dim sngMsfgCurrentRow As Integer, EndCol_Detlisht As String
        Dim TrgtCol_Detlisht As Integer

        Dim Temp_Frm26AS As String
        Dim CheckCondtnFrm26As As Boolean
        Dim ColnumFrm26AS As Integer
        Dim FindWhatfrm26 As String
        Dim iRw As Integer
        Dim TotalStr As String
        Dim Msfg1StartCol As String
        Dim Msfg1EndCol As String
        Dim ll_rw As Integer

        Dim FrnDateValidtyColArr() As String

        Dim Msfg1StartColInt As Integer
        Dim Msfg1EndColInt As Integer
        Dim FomulCol As Integer
        Dim i2 As Integer
        Dim BankOrBranchReturned As String
        Dim CurrentRowNum2 As Integer
        Dim ExistingHeadRowNum As Integer
        Dim DateValidityColStr As String
        Dim DateValidityNum As Integer
        Dim DValidityarr() As String

        Dim CellValueStr As String
        Dim CellValueStrTemp As String
        Dim datefound As Byte
        Dim valfound As Byte
        Dim RowCntr12 As Integer
        Dim ArrCntrFrm26Ass3_1 As Integer
        Dim ArrCntrFrm26Ass3 As Integer

        DateValidityColStr = ""

        ' Saves the global frow and clears it for the run; both the normal exit and the error
        ' handler put it back.
        sngMsfgCurrentRow = frow
        frow = 0

        RowIsUnderPartAHeading = False

        ' Only the Ais_export = 0 path reads this column, where a row whose cell here is blank is
        ' skipped entirely.
        ColnumFrm26AS = If(Ais_export > 0, getcolnum_with_log(getArgColVal("SLNOCOL", Frm26ASArg), msfgtempGrd, StrtRow, "", False), getcolnum(getArgColVal("SLNOCOL", Frm26ASArg), msfgtempGrd, StrtRow, "", True))

        IsChk26ASPartA2 = False

        twovaluesBlank = UCase(Trim(getArgColVal("26ASPARTA2", Frm26ASArg)))

        ' When 26ASPARTA2 is TRUE, blank cells in the NAMEBLANK column are later replaced by a
        ' fixed text instead of being left empty.
        If twovaluesBlank = "TRUE" Then
            IsChk26ASPartA2 = True

            twovaluesBlankColNum = If(Ais_export > 0, getcolnum_with_log(getArgColVal("NAMEBLANK", Frm26ASArg), msfgtempGrd, StrtRow, "", False), getcolnum(getArgColVal("NAMEBLANK", Frm26ASArg), msfgtempGrd, StrtRow, "", True))
        End If

        ' A single-entry array (upper bound 0) falls through to the AllCols branch, not to
        ' column-by-column extraction.
        If SwColNameArr_Ubound > 0 Then

            If Ais_export = 0 Then

                ' Names are resolved once against the header row StrtRow and stored back as column
                ' numbers. Entries containing "[" are formulas and are kept as text.
                For i = 0 To SwColNameArr_Ubound
                    If SwColNameArr(i) <> "" And (InStr(1, SwColNameArr(i), "[") = 0) Then
                        SwColNameArr(i) = getcolnum(SwColNameArr(i), msfgtempGrd, StrtRow, "", True)
                    End If
                Next
            Else

                ' The clone keeps the original names, because SwColNameArr is overwritten with
                ' column numbers at every heading row and must be re-resolved from the names each
                ' time.
                ReDim SwColNameClonArr(SwColNameArr_Ubound)
                SwColNameClonArr = SwColNameArr.Clone

            End If

            ' -1 means no heading row has been seen yet.
            CurrentRowNum = -1
            ' In export mode StrtRow itself may be a heading row, so it is scanned. Otherwise it
            ' is the header and is skipped.
            For iRw = IIf(Ais_export = 1, StrtRow, StrtRow + 1) To EndRow

                If Ais_export = 0 Then
                    Temp_Frm26AS = msfgtempGrd.TextMatrix(iRw, ColnumFrm26AS)
                Else

                    ' A case-insensitive ".columnLabel[" in column 3 marks a heading row.
                    ' Following rows are tested against it, and the flag makes the first matching
                    ' row re-resolve the columns.
                    If InStr(1, Trim$(msfgtempGrd.TextMatrix(iRw, 3)), ".columnLabel[", CompareMethod.Text) > 0 Then
                        CurrentRowNum = iRw
                        RowIsUnderPartAHeading = True
                    End If


                End If

                ' In export mode every row passes this gate, since Temp_Frm26AS is not read from
                ' the SLNOCOL column there.
                If (Trim$(Temp_Frm26AS) <> "") Or (Ais_export > 0) Then

                    CheckCondtnFrm26As = False
                    If Ais_export > 0 Then
                        ' The heading row itself, and any row before the first heading, are never
                        ' accepted in export mode.
                        If iRw <> CurrentRowNum And CurrentRowNum <> -1 Then
                            CheckCondtnFrm26As = CheckConditionForm26As(msfgtempGrd, Conditionstr, iRw, CurrentRowNum)
                        End If
                    Else
                        CheckCondtnFrm26As = CheckConditionForm26As(msfgtempGrd, Conditionstr, iRw, -1)

                    End If
                    If CheckCondtnFrm26As Then
                        ' Column lookup against the heading happens at most once per heading and
                        ' only when some row under it matches.
                        If RowIsUnderPartAHeading Then

                            RowIsUnderPartAHeading = False

                            'store column numbers found under the ".columnLabel[" heading row
                            For i = 0 To SwColNameArr_Ubound
                                If SwColNameClonArr(i) <> "" And (InStr(1, SwColNameClonArr(i), "[") = 0) Then
                                    SwColNameArr(i) = getcolnum_with_log(SwColNameClonArr(i), msfgtempGrd, CurrentRowNum, "", False)
                                Else
                                    SwColNameArr(i) = SwColNameClonArr(i)
                                End If
                            Next

                            ' Builds a list like ",4,7" of the column numbers, under this heading,
                            ' whose cells get date-validity processing.
                            DateValidityColStr = ""
                            If Trim$(getArgColVal("DATEVALIDITYCOLS", Frm26ASArg)) <> "" Then

                                CellValueStrTemp = getArgColVal("DATEVALIDITYCOLS", Frm26ASArg)
                                FrnDateValidtyColArr = Split(CellValueStrTemp, ",")

                                DateValidityNum = If(CellValueStrTemp = "", -1, UBound(FrnDateValidtyColArr))

                                For i = LBound(FrnDateValidtyColArr) To DateValidityNum
                                    DateValidityColStr = DateValidityColStr & "," & getcolnum_with_log(FrnDateValidtyColArr(i), msfgtempGrd, CurrentRowNum, "", False)
                                Next

                                FrnDateValidtyColArr = Nothing

                            End If

                        End If

                        ' Each entry produces one field. An empty entry leaves its slot empty, so
                        ' field positions stay aligned with SwColNameArr.
                        For i = 0 To SwColNameArr_Ubound

                            ReDim Preserve Frm26ASArgTArr(i)

                            If SwColNameArr(i) <> "" Then
                                ' Entries containing "[" are formulas. GETBANK and GETBRANCH call
                                ' the same routine with the branch flag False or True.
                                If InStr(1, SwColNameArr(i), "[") > 0 Then

                                    If InStr(1, SwColNameArr(i), "GETBANK") > 0 Then
                                        Frm26ASArgTArr(i) = GetBankOrBranch(MsfgBankGrd, msfgtempGrd, StrtRow, iRw, SwColNameArr(i), False, CurrentRowNum)
                                    ElseIf InStr(1, SwColNameArr(i), "GETBRANCH") > 0 Then
                                        Frm26ASArgTArr(i) = GetBankOrBranch(MsfgBankGrd, msfgtempGrd, StrtRow, iRw, SwColNameArr(i), True, CurrentRowNum)

                                    ElseIf InStr(1, SwColNameArr(i), "GETQUARTER", CompareMethod.Text) > 0 Then
                                        Frm26ASArgTArr(i) = GetQuarter_DateValue(msfgtempGrd, StrtRow, iRw, SwColNameArr(i))

                                    Else

                                        ' The financial-year placeholder is written back into
                                        ' SwColNameArr. Later rows reuse the substituted text
                                        ' until the names are re-resolved from the clone at a new
                                        ' heading.
                                        If InStr(1, SwColNameArr(i), "[FORM26ASFY()]", CompareMethod.Text) > 0 Then

                                            CellValueStr = GetForm26ASRelatedTopRowInfo("FYCOL")

                                            ' Increment year
                                            If Len(Trim(CellValueStr)) = "7" Then
                                                ' For a seven-character value such as "2019-20",
                                                ' this gives "2019-" & (2019 + 1) = "2019-2020".
                                                CellValueStr = Mid(CellValueStr, 1, 5) & Val(Mid(CellValueStr, 1, 4)) + 1
                                            End If

                                            SwColNameArr(i) = Replace(SwColNameArr(i), "[FORM26ASFY()]", CellValueStr, 1, -1, CompareMethod.Text)

                                        End If


                                        ' The row placeholders are replaced in a local copy, so
                                        ' the stored formula keeps [CURROW()] and [HEADROW()] for
                                        ' the next row.
                                        If Ais_export > 0 Then
                                            Dim CellFormula As String
                                            CellFormula = SwColNameArr(i)
                                            CellFormula = Replace(CellFormula, "[CURROW()]", iRw)
                                            CellFormula = Replace(CellFormula, "[HEADROW()]", CurrentRowNum)
                                            Frm26ASArgTArr(i) = get_result_from_formula(frmmain.msfg1, CellFormula)
                                        Else
                                            Frm26ASArgTArr(i) = get_result_from_formula(frmmain.msfg1, SwColNameArr(i))
                                        End If

                                    End If
                                Else
                                    ' The entry now holds a column number as text, and Option
                                    ' Strict Off converts it for TextMatrix.
                                    Temp_Frm26AS = msfgtempGrd.TextMatrix(iRw, SwColNameArr(i))
                                    If Ais_export > 0 Then
                                        If DateValidityColStr <> "" Then

                                            If Trim$(Temp_Frm26AS) <> "" Then
                                                ' Both sides are wrapped in commas so that column 4
                                                ' matches ",4," and not ",14,".
                                                If InStr(1, "," & DateValidityColStr & ",", "," & Val(SwColNameArr(i)) & ",", CompareMethod.Text) > 0 Then
                                                    Temp_Frm26AS = modFunction.datevalidity(Temp_Frm26AS, 0, 0)
                                                End If
                                            End If

                                        End If
                                    End If

                                    ' Only the NAMEBLANK column is affected, and only when its
                                    ' trimmed cell is empty.
                                    If IsChk26ASPartA2 Then
                                        If Val(SwColNameArr(i)) = twovaluesBlankColNum Then
                                            If Trim$(Temp_Frm26AS) = "" Then
                                                Temp_Frm26AS = "Not available in 26AS"
                                            End If
                                        End If
                                    End If

                                    Frm26ASArgTArr(i) = Trim$(Temp_Frm26AS)

                                End If

                            End If

                        Next

                        ' The row buffer grows by one entry per accepted row; ArrCntrFrm26Ass3
                        ' starts at 0.
                        ReDim Preserve Temp_Frm26AS_V(ArrCntrFrm26Ass3)
                        Temp_Frm26AS_V(ArrCntrFrm26Ass3) = Join(Frm26ASArgTArr, vbTab)

                        ' Resets the field array so the next row's ReDim Preserve starts from an
                        ' empty slot.
                        ReDim Frm26ASArgTArr(0)
                        ArrCntrFrm26Ass3 = ArrCntrFrm26Ass3 + 1

                    End If

                End If

                IncrmtProgressBar(frmmain.PbarMassImport(0), 2, Nothing)

            Next

        Else

            ' Export mode does not support the AllCols form, so it only logs and returns no rows.
            If Ais_export > 0 Then
                msglog("'AllCols' case given for AIS. Please inform Coding/tax manager.", False, True)
            Else

                FindWhatfrm26 = getArgColVal("AllCols", Frm26ASArg)

                If Trim(FindWhatfrm26) <> "" Then

                    Dim currRw As Integer
                    Dim MsfgDetailedExport As AxwingridCAERPV1.Axwingrid
                    Dim DisplayCol As String

                    ' The target grid is looked up by name on frmmain and emptied, so rows from an
                    ' earlier call cannot leak into this one.
                    MsfgDetailedExport = CType(frmmain.Controls("MsfgDetailedToExport"), AxwingridCAERPV1.Axwingrid)


                    MsfgDetailedExport.Rows = 0
                    MsfgDetailedExport.Cols = 0

                    ' Fills MsfgDetailedExport from the Msfg26ASTempDetailed grid for the StrtRow
                    ' to EndRow range. The loop below reads only the filled grid.
                    CopyForm26ToDetailedsheet(Frm26ASArg, CType(frmmain.Controls("Msfg26ASTempDetailed"), AxwingridCAERPV1.Axwingrid), MsfgDetailedExport, StrtRow, EndRow)


                    ' Every column from 0 to the last column is copied. Rows start at 0, so no
                    ' header row is skipped here.
                    Msfg1StartCol = 0
                    EndCol_Detlisht = MsfgDetailedExport.Cols - 1

                    For iRw = 0 To MsfgDetailedExport.Rows - 1

                        CurrentRowNum2 = 0

                        CheckCondtnFrm26As = False
                        CheckCondtnFrm26As = CheckConditionForm26As(MsfgDetailedExport, Conditionstr, iRw, -1)

                        If CheckCondtnFrm26As Then

                            For i = Msfg1StartCol To EndCol_Detlisht

                                ReDim Preserve Frm26ASArgTArr(CurrentRowNum2)
                                Frm26ASArgTArr(CurrentRowNum2) = Trim(MsfgDetailedExport.TextMatrix(iRw, i))
                                CurrentRowNum2 = CurrentRowNum2 + 1

                            Next

                            ReDim Preserve Temp_Frm26AS_V(ArrCntrFrm26Ass3)
                            Temp_Frm26AS_V(ArrCntrFrm26Ass3) = Join(Frm26ASArgTArr, vbTab)
                            ReDim Frm26ASArgTArr(0)
                            ArrCntrFrm26Ass3 = ArrCntrFrm26Ass3 + 1

                        End If
                        IncrmtProgressBar(frmmain.PbarMassImport(0), 2, Nothing)
                        frmmain.PbarMassImport(0).Refresh()
                    Next


                End If

            End If

        End If

        ' Rows are separated by new lines. The check below adds a final new line only when at
        ' least one row was produced.
        TotalStr = Join(Temp_Frm26AS_V, vbNewLine)

        If TotalStr <> "" Then
            TotalStr = TotalStr & vbNewLine
        End If

        GetSwValueFrm26As = TotalStr
        frow = sngMsfgCurrentRow
        Exit Function

ErrPart:
        ' On error the function result is never assigned, so rows gathered before the failure are
        ' discarded.
        frow = sngMsfgCurrentRow
        msglog(Err.Description & Space(10) & "GetSwValueFrm26As", False, True)
    End Function



    ''' <summary>
    ''' Builds the system folder from the Windows directory and the platform id reported by
    ''' GetVersionEx.
    ''' </summary>
    Public Function getsyspath() As String

        '  This function is used for getting System Path of Operating System...
        '  Windows NT, Windows 2000 : C:\WINNT\System32
        '  Windows 95, Windows 98, Windows Me : C:\Windows\System

        getsyspath = ""

        On Error GoTo errpart

        Dim ret As Integer
        Dim os As OSVERSIONINFO
        Dim winDir As String

        ' GetVersionEx needs the structure size filled in before the call.
        os.dwOSVersionInfoSize = Len(os)

        winDir = GetWindowsDir()
        ret = GetVersionEx(os)
        ' If the version query fails, the result falls back to the 95/98-style "System" folder
        ' under the Windows directory.
        If ret = 0 Then
            Return System.IO.Path.Combine(winDir, "System")
        End If

        Select Case os.dwPlatformId

            Case 0                                      ' Win32s
                getsyspath = winDir & "\System"
            Case 1                                      ' Windows 95, 98, Me
                getsyspath = winDir & "\System"
            Case 2                                      ' WIndows NT, 2000, XP,Vista 2008,7
                getsyspath = winDir & "\System32"
            ' An unknown platform id returns the empty string set at the start.
            Case Else
                Exit Function

        End Select

        Exit Function

errpart:
        msglog(Err.Description & Space(10) & "getsyspath", False, True)
    End Function


    ''' <summary>
    ''' Returns the user's short date pattern, using a two-call pattern: a sizing call with a
    ''' zero-length buffer, then a call to fill a buffer of that size.
    ''' </summary>
    Public Function getSystemDateFormat() As String
        On Error GoTo errpart

        Dim ret As Integer
        Dim ss As String
        Dim Locale As Integer, LCIDval As Short
        Dim ival As Integer

        ss = ""
        ' Get the Locale ID.
        LCIDval = GetUserDefaultLCID()
        ' Call the function once to get the length of the short date format (LOCALE_SSHORTDATE).
        ret = GetLocaleInfo(LCIDval, &H1F, ss, 0)

        ' Set the length of the string to the returned length.
        Dim sData As String = New String(vbNullChar, ret)
        ' Call again to fill the sData buffer.
        ret = GetLocaleInfo(LCIDval, &H1F, sData, ret)

        ' If successful, the value returned in the sData buffer.
        ' Lop off the terminating NULL.
        ival = InStr(sData, vbNullChar)
        ' Keeps the text up to the first null character written by the API.
        getSystemDateFormat = Strings.Left(sData, ival - 1)

        Exit Function

errpart:
        msglog(Err.Description & Space(10) & "getSystemDateFormat", False, True)

    End Function


    ''' <summary>
    ''' Returns the Windows directory, or an unassigned result if GetWindowsDirectory reports zero
    ''' characters.
    ''' </summary>
    Public Function GetWindowsDir() As String

        On Error GoTo errpart

        Dim ret As Integer
        Dim comP As String


        Dim winDir As String
        ' The 255-character buffer is filled by the API and padded with a terminator, which
        ' StripTerminator removes.
        comP = Space(255)
        ret = modFunction.GetWindowsDirectory(comP, 255)
        If ret > 0 Then
            comP = modFunction.StripTerminator(comP)


            winDir = comP
            GetWindowsDir = winDir
        End If
        Exit Function
errpart:
        msglog(Err.Description & Space(10) & "GetWindowsDir", False, True)

    End Function


    ''' <summary>
    ''' Gives the 1-based position of GrdCol in a "|"-separated list. For example "A|B|C" with
    ''' GrdCol "B" gives 2. When there is no match, the result is 0.
    ''' </summary>
    Public Function GetXlColNumFromOrderStr(ByVal orderStr As String, ByRef GrdCol As String) As Integer

        On Error GoTo errpart

        Dim i As Integer
        Dim ordArr() As String
        Dim ordArrUBound As Integer

        ordArr = Split(orderStr, "|")
        ' An empty order string gives an upper bound of -1, so the loop does not run and 0 is
        ' returned.
        ordArrUBound = IIf(orderStr = "", -1, UBound(ordArr))

        For i = 0 To ordArrUBound
            If ordArr(i) = GrdCol Then Return i + 1
        Next i

        Exit Function

errpart:
        msglog(Err.Description & Space(10) & "GetXlColNumFromOrderStr", False, True)

    End Function


    ''' <summary>
    ''' Shortens strInput into a file-name base and appends Suffix with underscore separators that
    ''' depend on tmplt.
    ''' </summary>
    Public Function GetXlFileName(ByVal strInput As String, Optional ByVal Suffix As String = "", Optional ByVal tmplt As Boolean = True) As String

        On Error GoTo errpart

        ' Names over 30 characters are cut to 30, then trimmed back to the last space if that
        ' space is at position 15 or later. "Quarterly Deduction Statement Report" becomes
        ' "Quarterly Deduction Statement " and then "Quarterly Deduction Statement".
        If Len(Trim(strInput)) > 30 Then
            GetXlFileName = Mid(Trim(strInput), 1, 30)
            If InStrRev(GetXlFileName, " ") >= 15 Then
                GetXlFileName = Mid(GetXlFileName, 1, InStrRev(GetXlFileName, " ") - 1)
            End If
        Else
            GetXlFileName = Trim(strInput)
        End If

        ' Without the template form, the result is name_suffix with no trailing underscore, even
        ' when Suffix is blank (for example "X_").
        If tmplt = False Then
            GetXlFileName = Trim(GetXlFileName) + "_" + Trim(Suffix)
            Exit Function
        End If
        ' In template form, a blank name stays empty. Otherwise it ends in an underscore, as
        ' name_suffix_ or name_.
        If Trim(GetXlFileName) <> "" Then
            If Trim(Suffix) <> "" Then
                GetXlFileName = Trim(GetXlFileName) + "_" + Trim(Suffix) + "_"
            Else
                GetXlFileName = Trim(GetXlFileName) + "_"
            End If
        End If

        Exit Function

errpart:
        msglog(Err.Description & Space(10) & "GetXlFileName", False, True)
    End Function

End Module
