' Helpers for the formula engine. They put the $X, $Y and $Z variable values and @-index grid
' values into formula text, read values from encoded record files, look up global constants, build
' quarter labels, sum a category's negative amounts, and round and format formula results. Shared
' state comes from module-level values such as varX/varY/varZ, caniE, Dicnry_Err, jsdt and the
' MDIItax constants grid. Most functions trap errors with On Error, log them through msglog and
' then return their type's default value.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic
Imports ADODB

Partial Module ModProcessFormula
    ''' <summary>
    ''' Repeats passes until no $X, $Y or $Z is left in any case. Each pass replaces the first
    ''' occurrence of each variable with varX, varY or varZ. The text on either side is trimmed when
    ''' it is spliced back together.
    ''' </summary>
    Private Function assign_variables(ByVal code As String) As String
        On Error GoTo errproc
        Dim x, y, z, tstrng, tstrng1 As String
        Dim flag_se As Boolean, ind, indices As Integer

        tstrng = code
        'replace $X, $Y ,$Z variables from formula with corresponding values
        indices = 1
        Do While InStr(1, UCase(tstrng), "$X") > 0 Or _
                 InStr(1, UCase(tstrng), "$Y") > 0 Or _
                 InStr(1, UCase(tstrng), "$Z") > 0
            If InStr(1, UCase(tstrng), "$X") > 0 Then
                indices = InStr(1, UCase(tstrng), "$X")
                flag_se = False
                If indices > 1 Then
                    ' A minus just before the variable is dropped when the value is negative, and
                    ' the value's absolute number is inserted instead. For example, "-$X" with
                    ' varX = "-3" gives indices = 2, x = "" and y = "", so the result is "3".
                    If Mid(tstrng, indices - 1, 1) = "-" Then 'check if its a minus sign
                        If Val(varX) < 0 Then
                            x = Trim(Mid(tstrng, 1, indices - 2))
                            y = Trim(Mid(tstrng, indices + 2))
                            tstrng = x & (Val(varX) * -1) & y
                            flag_se = True
                        End If
                    End If

                End If
                ' This is the normal path: the two characters of the token are replaced with the
                ' variable's text exactly as stored.
                If flag_se = False Then
                    x = Trim(Mid(tstrng, 1, indices - 1))
                    y = Trim(Mid(tstrng, indices + 2))
                    tstrng = x & varX & y
                End If
            End If
            If InStr(1, UCase(tstrng), "$Y") > 0 Then
                indices = InStr(1, UCase(tstrng), "$Y")
                flag_se = False
                If indices > 1 Then
                    If Mid(tstrng, indices - 1, 1) = "-" Then 'check if its a minus sign
                        If Val(varY) < 0 Then
                            x = Trim(Mid(tstrng, 1, indices - 2))
                            y = Trim(Mid(tstrng, indices + 2))
                            tstrng = x & (Val(varY) * -1) & y
                            flag_se = True
                        End If
                    End If

                End If
                If flag_se = False Then
                    x = Trim(Mid(tstrng, 1, indices - 1))
                    y = Trim(Mid(tstrng, indices + 2))
                    tstrng = x & varY & y
                End If
            End If
            If InStr(1, UCase(tstrng), "$Z") > 0 Then
                indices = InStr(1, UCase(tstrng), "$Z")
                flag_se = False
                If indices > 1 Then
                    If Mid(tstrng, indices - 1, 1) = "-" Then 'check if its a minus sign
                        If Val(varZ) < 0 Then
                            x = Trim(Mid(tstrng, 1, indices - 2))
                            y = Trim(Mid(tstrng, indices + 2))
                            tstrng = x & (Val(varZ) * -1) & y
                            flag_se = True
                        End If
                    End If

                End If
                If flag_se = False Then
                    x = Trim(Mid(tstrng, 1, indices - 1))
                    y = Trim(Mid(tstrng, indices + 2))
                    tstrng = x & varZ & y
                End If
            End If
        Loop

        assign_variables = tstrng
        Exit Function

errproc:
        msglog(Err.Description & " assign_variables ", False, True)
    End Function
    ''' <summary>
    ''' Replaces @-references with values from get_value_at_index. A reference runs from the @ to
    ''' the next comma, or to the next ")" when no comma follows. When a comma follows, the text
    ''' from the comma onward is kept. Otherwise the whole tail is replaced by a single ")".
    ''' </summary>
    Private Function process_index_parameter(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal code As String, Optional ByRef chkAt As Boolean = False) As String
        On Error GoTo errhand
        Dim tstrng, tstrng1, tstrng2, ind As String
        Dim res As String
        Dim pos, pos1 As Integer
        tstrng = code
        pos = 0
        ' Under Option Strict Off this stores the string "0".
        res = 0
        pos1 = 1
        ' With chkAt set, only references that pass Check_AtContainsIndex are replaced. Any other
        ' @ is stepped over by moving pos1 past it, so the loop can finish.
        If chkAt Then
            Do While InStr(pos1, tstrng, "@") > 0
                pos = InStr(pos1, tstrng, "@")
                If InStr(pos, tstrng, ",") > 0 Then
                    ind = Trim(Mid(tstrng, pos, InStr(pos, tstrng, ",") - pos))
                Else
                    ind = Trim(Mid(tstrng, pos, InStr(pos, tstrng, ")") - pos))
                End If

                If Check_AtContainsIndex(ind) = 1 Then
                    res = get_value_at_index(msfg1, ind, False, False, "")
                    tstrng1 = Trim(Mid(tstrng, 1, pos - 1))
                    If InStr(pos, tstrng, ",") > 0 Then
                        tstrng2 = Trim(Mid(tstrng, InStr(pos, tstrng, ",")))
                    Else
                        tstrng2 = ")"
                    End If
                    tstrng = tstrng1 & res & tstrng2
                    ' A negative value after a minus sign yields "--", and both characters are
                    ' removed. For example, "A(x,-@r,b)" with value "-5" becomes "A(x,--5,b)" and
                    ' then "A(x,5,b)".
                    If InStr(1, tstrng, "--") > 0 Then
                        tstrng1 = Mid(tstrng, 1, InStr(1, tstrng, "--") - 1)
                        tstrng2 = Mid(tstrng, InStr(1, tstrng, "--") + 2, Len(tstrng) - InStr(1, tstrng, "--") - 1)
                        tstrng = tstrng1 & tstrng2
                    End If
                Else
                    pos1 = pos + 1
                End If
            Loop
        Else
            ' Without chkAt, every @ is replaced, always searching from the start. The loop ends
            ' only because each replacement removes the @ it found.
            Do While InStr(1, tstrng, "@") > 0
                pos = InStr(1, tstrng, "@")
                If InStr(pos, tstrng, ",") > 0 Then
                    ind = Trim(Mid(tstrng, pos, InStr(pos, tstrng, ",") - pos))
                Else
                    ind = Trim(Mid(tstrng, pos, InStr(pos, tstrng, ")") - pos))
                End If


                res = get_value_at_index(msfg1, ind, False, False, "")
                tstrng1 = Trim(Mid(tstrng, 1, pos - 1))
                If InStr(pos, tstrng, ",") > 0 Then
                    tstrng2 = Trim(Mid(tstrng, InStr(pos, tstrng, ",")))
                Else
                    tstrng2 = ")"
                End If
                tstrng = tstrng1 & res & tstrng2
                If InStr(1, tstrng, "--") > 0 Then
                    tstrng1 = Mid(tstrng, 1, InStr(1, tstrng, "--") - 1)
                    tstrng2 = Mid(tstrng, InStr(1, tstrng, "--") + 2, Len(tstrng) - InStr(1, tstrng, "--") - 1)
                    tstrng = tstrng1 & tstrng2
                End If

            Loop
        End If
        process_index_parameter = tstrng

        Exit Function
errhand:
        msglog(Err.Description & " process_index_parameter ", False, True)
    End Function

    ''' <summary>
    ''' Returns True only when both dates are found and the PriceCal.txt date is on or after the
    ''' DUECALCDATE from Misc.txt. A price date one day later gives DateDiff = 1, so the result is
    ''' True. A missing date or an error leaves the result False.
    ''' </summary>
    Private Function priceCalcFileIsLatest() As Boolean
        On Error GoTo ERR_Renamed
        Dim filePath, price_misc_path As String
        Dim dueCalcDate, priceCalcDate As String
        filePath = curdir1 + "\Price\PriceCal.txt"
        price_misc_path = curdir1 + "\Price\Misc.txt"
        dueCalcDate = retValueFromFile(price_misc_path, "DUECALCDATE", "")
        priceCalcDate = retValueFromFile(filePath, "RenewalDetail_TABLE", "DATE")
        If Not Trim(dueCalcDate) = "" And Not Trim(priceCalcDate) = "" Then
            If Not DateDiff(DateInterval.Day, CDate(dueCalcDate), CDate(priceCalcDate)) < 0 Then
                priceCalcFileIsLatest = True
            End If
        End If
        Exit Function
ERR_Renamed:
        msglog(Err.Description & Space(10) & "priceCalcFileIsLatest", False, True)
    End Function
    ''' <summary>
    ''' Reads a file of fixed records, each holding 26 strings, and passes every cell through
    ''' Encrypt(...,1) before comparing or returning it. The header record is the first one, or the
    ''' first whose leading cell matches rowname. The function finds searchColName's index in that
    ''' header and returns the same cell from the record that follows. The result stays unset when
    ''' the file is missing or empty, the column is absent, or no record follows the header.
    ''' </summary>
    Function retValueFromFile(ByVal filename As String, ByVal searchColName As String, Optional ByRef rowname As String = "")
        On Error GoTo errHand
        Dim fs As New Scripting.FileSystemObject
        Dim i, Fno As Integer, eod As Integer
        Dim columnname As String
        ' Declaring the upper bound as 25 gives 26 elements, and FileGet reads that many strings
        ' per record.
        Dim arrReadData(25) As String
        Dim rowNumber As Integer = -1
        ' caniE is cleared while cells are decoded, and this saved copy restores it on both the
        ' normal exit and the error exit.
        Dim tempCanIE As Boolean = caniE
        If fs.FileExists(filename) Then
            Fno = FreeFile()
            FileOpen(Fno, filename, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)
            ' eod keeps the open file number so the error handler can close the file. It is reset
            ' to 0 after the normal close.
            eod = Fno
            If Not EOF(Fno) Then
                caniE = False
                If Not Trim(rowname) = "" Then
                    ' If rowname never matches, this loop reads to EOF. The last record then acts
                    ' as the header and no value record follows.
                    While (Not EOF(Fno))
                        FileGet(Fno, arrReadData)
                        If UCase(Trim(Encrypt(arrReadData(0), 1))) = UCase(Trim(rowname)) Then
                            Exit While
                        End If
                    End While
                Else

                    FileGet(Fno, arrReadData)

                End If
                For i = 0 To UBound(arrReadData)
                    columnname = UCase(Trim(Encrypt((arrReadData(i)), 1)))
                    'find column index with rowname value
                    If columnname = UCase(Trim(searchColName)) Then
                        rowNumber = i
                        Exit For
                    End If
                Next
                If Not rowNumber = -1 Then
                    If Not EOF(Fno) Then
                        FileGet(Fno, arrReadData)
                        retValueFromFile = Encrypt(arrReadData(rowNumber), 1)
                    End If
                End If
                caniE = tempCanIE
            End If
            FileClose(Fno)
            eod = 0
        End If
        Exit Function
errHand:
        caniE = tempCanIE
        msglog(Err.Description & Space(10) & "retValueFromFile", False, True)
        If eod <> 0 Then
            FileClose(eod)
        End If
    End Function
    ''' <summary>
    ''' Passes both arguments straight to CommonObj.getRegisteredAstYr_fromdDll. It returns 0 when
    ''' that call raises an error.
    ''' </summary>
    Function getRegisteredAstYr(Optional ByRef RegCode As String = "", Optional gstreg_ay As Boolean = False) As Integer
        On Error GoTo errHand
        getRegisteredAstYr = CommonObj.getRegisteredAstYr_fromdDll(RegCode, gstreg_ay)
        Exit Function
errHand:
        msglog(Err.Description & Space(10) & "getRegisteredAstYr", False, True)
    End Function

    ''' <summary>
    ''' Resolves a constant name, first through GetGlobConstantValue_frmDicnry when Dicnry_Err is 0.
    ''' If that lookup fails, it scans the global constants grid.
    ''' </summary>
    Public Function GetGlobalConstantValue(ByVal constName As String, Optional ByRef schema_error As String = "") As String
        Dim i As Integer
        Dim retValue As String = ""
        GetGlobalConstantValue = ""
        On Error GoTo errHandler
        ' Cuts the name at its last ")", dropping that bracket and anything after it, so "RATE)"
        ' becomes "RATE".
        If InStrRev(constName, ")") > 0 Then
            constName = Mid(constName, 1, InStrRev(constName, ")") - 1)
        End If
        If Not Trim(constName) = "" Then
            If Dicnry_Err = 0 Then
                If GetGlobConstantValue_frmDicnry(constName, retValue, schema_error) Then
                    Return retValue
                End If
            End If

            ' The grid fallback compares trimmed, upper-cased names against column 0, starting at
            ' row 1. It returns column 1 of the first match, or "" when nothing matches.
            constName = UCase(Trim(constName))
            With MDIItax.msfgGlobalConstants
                For i = 1 To .Rows - 1
                    If UCase(Trim(.TextMatrix(i, 0))) = constName Then
                        GetGlobalConstantValue = .TextMatrix(i, 1)
                        Exit For
                    End If
                Next
            End With
        Else
            msglog("Parameter not specified for [GETCONSTANTVALUE()]" & Space(10) & "GetGlobalConstantValue ", False, True)
        End If
        Exit Function
errHandler:
        ' Errors are appended to schema_error between "$%$" markers, so the caller can collect
        ' failures from several lookups.
        schema_error &= Space(10) & "$%$ Proc: GetGlobalConstantValue  Error :" & Err.Description & " $%$"
        msglog(Err.Description & Space(10) & "GetGlobalConstantValue", False, True)
    End Function
    ''' <summary>
    ''' Takes the column name between "[GETQUARTER(" (matched case-insensitively) and the last ")]"
    ''' in FormulaStr. It finds that column's number and reads the cell at currow. A non-blank cell
    ''' gives "Q" followed by Getquarter's result, and a blank cell gives "".
    ''' </summary>
    Public Function GetQuarter_DateValue(ByRef msfgtemp As AxwingridCAERPV1.Axwingrid, ByRef StrtRow As Integer, ByRef currow As Integer, ByRef FormulaStr As String) As String
        On Error GoTo errHandler
        Dim i, ColNumber As Integer
        Dim returnValue As String = ""
        Dim first, last As Integer
        Dim ColName, ValueStr As String
        first = InStr(1, FormulaStr, "[GETQUARTER(", CompareMethod.Text) + Len("[GETQUARTER(")
        last = InStrRev(FormulaStr, ")]")
        ColName = Mid(FormulaStr, first, last - first)
        ' During export (Ais_export > 0), the column lookup goes through getcolnum_with_log
        ' instead of getcolnum.
        If Ais_export > 0 Then
            ColNumber = getcolnum_with_log(ColName, msfgtemp, StrtRow, "", False)
        Else
            ColNumber = getcolnum(ColName, msfgtemp, StrtRow, "", True)
        End If

        ValueStr = Trim(msfgtemp.TextMatrix(currow, ColNumber))
        If Not ValueStr = "" Then
            GetQuarter_DateValue = "Q" & Getquarter(ValueStr)
        Else
            GetQuarter_DateValue = returnValue
        End If
        Exit Function
errHandler:
        msglog(Err.Description & Space(10) & "GetQuarter_DateValue", False, True)
    End Function
    ''' <summary>
    ''' Returns 1 when the code contains "@" and either holds "%%ID%%" or is 18 to 25 characters
    ''' long with exactly five dots. Otherwise it returns the Byte default, 0.
    ''' </summary>
    Private Function Check_AtContainsIndex(ByVal AtCode As String) As Byte
        On Error GoTo errhand
        Dim LenAt As Integer
        If InStr(1, AtCode, "@") > 0 Then
            If InStr(1, AtCode, "%%ID%%") > 0 Then
                Check_AtContainsIndex = 1
                Exit Function
            End If

            LenAt = Len(AtCode)
            If LenAt >= 18 And LenAt <= 25 Then
                ' Removing the dots shortens the string by the number of dots. A 20-character code
                ' with five dots leaves 15, which equals 20 - 5, so it qualifies.
                If Len(Replace(AtCode, ".", "")) = LenAt - 5 Then
                    Check_AtContainsIndex = 1
                    Exit Function
                End If
            End If
        End If
        Exit Function
errhand:
        msglog(Err.Description & Space(10) & "Check_AtContainsIndex", False, True)
    End Function
    Private Sub TestingAtPreVResult(ByVal newAtVal As String, ByVal FormulaCode As String, ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef call_concatstr As Boolean)

    End Sub
    ''' <summary>
    ''' Strips the `NRND`, `NCOMA` and `NBLANK` option markers and evaluates the remaining formula
    ''' through get_result_from_formula. The markers then decide how the result is rounded,
    ''' formatted and blanked.
    ''' </summary>
    Function ProcessFromulaAndGetResult(ByVal msfgtemp As AxwingridCAERPV1.Axwingrid, ByVal code As String) As String
        Dim returnVal As String
        On Error GoTo errHandler
        Dim flagRoundOff As Boolean = False
        Dim flagBlank As Boolean = False
        Dim flag_Num_Comma As Boolean = False
        If InStr(1, code, "`NRND`", CompareMethod.Text) > 0 Then
            code = Replace(code, "`NRND`", "", 1, 1, CompareMethod.Binary)
            flagRoundOff = True
        End If
        If InStr(1, code, "`NCOMA`", CompareMethod.Text) > 0 Then
            code = Replace(code, "`NCOMA`", "", 1, 1, CompareMethod.Binary)
            flag_Num_Comma = True
        End If
        If InStr(1, code, "`NBLANK`", CompareMethod.Text) > 0 Then
            code = Replace(code, "`NBLANK`", "", 1, 1, CompareMethod.Binary)
            flagBlank = True
        End If
        returnVal = get_result_from_formula(msfgtemp, code)
        ' Unless `NRND` was given, numeric results are rounded half up to an integer. For example,
        ' Int(2.5 + 0.5) gives 3 and Int(-2.5 + 0.5) gives -2.
        If IsNumeric(returnVal) AndAlso Not flagRoundOff Then
            returnVal = Int(Val(returnVal) + 0.5)


        End If
        ' The test runs after rounding, so 0.4 becomes 0 and then "" unless `NBLANK` is set.
        ' Non-zero numbers get currency formatting unless `NCOMA` is set.
        If Not Trim(returnVal) = "0" Then

            If IsNumeric(returnVal) Then
                If Not flag_Num_Comma Then
                    returnVal = currformat(returnVal, True, "", False, False)
                End If
            End If
        Else
            If flagBlank = False Then returnVal = ""
        End If
        ProcessFromulaAndGetResult = returnVal
        Exit Function
errhandler:
        msglog(Err.Description & Space(10) & "ProcessFromulaAndGetResult", False, True)
    End Function

    ''' <summary>
    ''' jsdt maps a trimmed, upper-cased tag to a row of grd1. The value comes from the grid's
    ''' current column, or from column 3 for tags that begin with
    ''' "&lt;&gt;\&lt;winreq&gt;\&lt;&gt;\". An unknown tag returns "".
    ''' </summary>
    Private Function Get_jsonfileVal_For_xmltag(ByVal xmltag As String, ByVal grd1 As winhidegrid) As String
        On Error GoTo errHand

        Dim i, coln As Integer
        With grd1
            coln = .Col
            If InStr(1, xmltag, "<>\<winreq>\<>\", CompareMethod.Text) = 1 Then
                coln = 3
            End If

            Get_jsonfileVal_For_xmltag = ""
            If jsdt.TryGetValue(UCase(Trim(xmltag)), i) Then
                Return .TextMatrix(i, coln)
            End If
        End With
        Exit Function
errHand:
        msglog(Err.Description & Space(10) & "Get_jsonfileVal_For_xmltag", False, True)
    End Function
    ''' <summary>
    ''' Starts at the row that searchforcategory returns and walks rows while column 14 still equals
    ''' categorystr, stopping at the first row that differs. This relies on a category's rows being
    ''' contiguous.
    ''' </summary>
    Private Function SumCat_negativeVal(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByRef categorystr As String, ByRef ColumnNum As Integer) As Double
        On Error GoTo errHand

        Dim index, i As Integer
        Dim total As Double = 0
        index = searchforcategory(msfg1, categorystr, 0, 0, "")
        For i = index To msfg1.Rows - 1
            If msfg1.TextMatrix(i, 14) = categorystr Then
                ' Rows whose column 17 contains "+" are skipped. Of the rest, only values below
                ' zero are added after commas are cleared, so "-1,200", "300" and "-50" sum to
                ' -1250.
                If InStr(1, msfg1.TextMatrix(i, 17), "+") = 0 Then
                    If Val(val_clear_coma(msfg1.TextMatrix(i, ColumnNum))) < 0 Then
                        total += val_clear_coma(msfg1.TextMatrix(i, ColumnNum))
                    End If
                End If
            Else
                Exit For
            End If
        Next
        SumCat_negativeVal = total
        Exit Function
errHand:
        msglog(Err.Description & Space(10) & "SumCat_negativeVal", False, True)
    End Function
   
End Module
