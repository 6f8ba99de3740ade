' Evaluates bracketed formula strings against a grid and returns the text result. Optional $X=,
' $Y= and $Z= definitions are each evaluated first into the shared varX, varY and varZ, and then
' the main expression is evaluated. formula_bfor_eval holds the formula only while each
' FormulaProcess call runs. A result holding an "@" index reference is then rewritten in place.
' Other helpers find columns by header text, read or write option-grid settings by a precedence
' flag, map status aliases and BSR codes through database queries, parse "r,g,b" colours and work
' out the application's host name.
Option Strict Off
Option Explicit On
Imports System.text
Imports VB = Microsoft.VisualBasic
Imports Scripting
Imports AxwingridCAERPV1

Partial Module ModProcessFormula
    Function get_result_from_formula(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal code As String) As String
        On Error GoTo errget_result_from_formula
        Dim Result, resultA, stdmsg, X As String
        Dim S_tmp As String
        Dim N, Nst As Integer
        ' Text with no "[" is returned as it is, and varX, varY and varZ keep whatever the
        ' previous formula left in them.
        If InStr(1, code, "[", CompareMethod.Binary) = 0 Then
            get_result_from_formula = code
            Exit Function
        End If
        ' Cleared here so that a formula without a definition cannot pick up a value left by an
        ' earlier formula.
        varX = ""
        varY = ""
        varZ = ""
        If InStr(1, code, "#", CompareMethod.Binary) > 0 Then
            If InStr(1, UCase(code), "$X=", CompareMethod.Binary) > 0 Then
                N = InStr(1, UCase(code), "$X=", CompareMethod.Binary)
                ' The text starts two characters past "=" and ends before the next "}". For
                ' "$X={[A]}" N is 1, so Mid(code, 5, 8 - 5) gives "[A]". With no "}" after it, the
                ' length is negative and Mid raises an error, which goes to the handler.
                X = Trim(Mid(code, N + 4, InStr(N + 4, code, "}", CompareMethod.Binary) - (N + 4)))
                S_tmp = X
                ' formula_bfor_eval is set to the full formula only for the length of the
                ' FormulaProcess call, and it is cleared straight afterwards.
                formula_bfor_eval = code
                Resulta = FormulaProcess(msfg1, S_tmp)
                formula_bfor_eval = ""
                varX = Resulta
            End If
            If InStr(1, UCase(code), "$Y=", CompareMethod.Binary) > 0 Then
                N = InStr(1, UCase(code), "$Y=", CompareMethod.Binary)
                X = Trim(Mid(code, N + 4, InStr(N + 4, code, "}", CompareMethod.Binary) - (N + 4)))
                S_tmp = X
                formula_bfor_eval = code
                Resulta = FormulaProcess(msfg1, S_tmp)
                formula_bfor_eval = ""
                varY = Resulta
            End If
            If InStr(1, UCase(code), "$Z=", CompareMethod.Binary) > 0 Then
                N = InStr(1, UCase(code), "$Z=", CompareMethod.Binary)
                X = Trim(Mid(code, N + 4, InStr(N + 4, code, "}", CompareMethod.Binary) - (N + 4)))
                S_tmp = X
                formula_bfor_eval = code
                Resulta = FormulaProcess(msfg1, S_tmp)
                formula_bfor_eval = ""
                varZ = Resulta
            End If
            ' The search is on the upper-cased text, so "e#" also counts. The text after it
            ' becomes both the expression to evaluate and the new code, so the log and
            ' formula_bfor_eval then see only that part.
            If InStr(1, UCase(code), "E#", CompareMethod.Binary) > 0 Then
                X = Trim(Mid(code, InStr(1, UCase(code), "E#", CompareMethod.Binary) + 2))
                code = Trim(Mid(code, InStr(1, UCase(code), "E#", CompareMethod.Binary) + 2))
            Else
                ' When there is a "#" but no "E#", the whole text, definitions included, is passed
                ' to FormulaProcess.
                X = code
            End If
        Else
            X = code
        End If
        formula_bfor_eval = code
        Resulta = FormulaProcess(msfg1, X)
        formula_bfor_eval = ""
        ' ResultProcessAgain takes Resulta ByRef and may replace it. Its own return value is
        ' ignored.
        ResultProcessAgain(Resulta, msfg1)
        get_result_from_formula = Resulta
        Exit Function
errget_result_from_formula:
        ' After logging, the function returns the String default, because no result was assigned.
        SpecialErrorMsgLog(Err.Description, "get_result_from_formula", "Formula=" & code, msfg1, True, False, False, False, -1)
    End Function
    ''' <summary>
    ''' Works only through the ByRef Result. The return value is always empty, so callers must read
    ''' the argument.
    ''' </summary>
    Function ResultProcessAgain(ByRef Result As String, ByRef msfg1 As Axwingrid) As String
        Dim IsminusAtValueFound, booSkipZValOneActive As Boolean
        Dim N As Integer
        ResultProcessAgain = ""
        On Error GoTo errResultProcessAgain
        ' When ay_First_part is below 2015, Result is left untouched.
        If ay_First_part < 2015 Then Exit Function
        N = InStr(1, Result, "@", CompareMethod.Binary)
        If N > 0 Then
            ' Needs an "@" and then IN, DN or UP, in any case, at or after that "@".
            If InStr(N, Result, "IN", CompareMethod.Text) > 0 Or InStr(N, Result, "DN", CompareMethod.Text) > 0 Or InStr(N, Result, "UP", CompareMethod.Text) > 0 Then

                If Check_AtContainsIndex(Result) = 1 Then

                    If InStrRev(Result, "-", N, CompareMethod.Binary) > 0 Then
                        ' Only the last "-" at or before "@" is removed, wherever it sits. For
                        ' "-A@IN", N is 3, the "-" is at 1, and Result becomes "A@IN".
                        Result = Mid(Result, 1, InStrRev(Result, "-", N, CompareMethod.Binary) - 1) & Mid(Result, InStrRev(Result, "-", N, CompareMethod.Binary) + 1)
                        IsminusAtValueFound = True
                    End If
                    Result = get_value_at_index(msfg1, Result, False, False, "")
                    If IsminusAtValueFound Then
                        ' The sign is put back after the lookup. If the looked-up value is itself
                        ' negative, "-" & "-7" gives "--7".
                        Result = "-" & Result
                    End If
                    ' Every "--" is deleted, so in the example above two minus signs cancel and
                    ' "--7" becomes "7".
                    Result = Replace(Result, "--", "", , , CompareMethod.Binary)
                End If
            End If
        End If
        Exit Function
errResultProcessAgain:
        msglog(Err.Description & Space(10) & "ResultProcessAgain", False, True)
    End Function
    Function get_status_name(ByVal Status As String, ByRef want_alias As Boolean) As String
        On Error GoTo err_fun
        Dim RS As New ADODB.Recordset, fatalerr As Byte, st As Integer
        ' With want_alias False there is no query, and Status comes back unchanged.
        If want_alias = True Then
            fatalerr = 1
            ' Single quotes in Status are doubled before it goes into the SQL literal. Only the
            ' first matching row is read.
            RS.Open("select * from status_chr where Display_status='" & Replace(Status, "'", "''") & "'", conothers, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
            fatalerr = 0
            If Not RS.EOF And Not RS.BOF Then
                ' st is 1 only when Actual_Status is non-null and non-blank, so a blank mapping
                ' keeps the display status.
                st = If(IsDBNull(RS.Fields("Actual_Status").Value) = True OrElse Trim(RS.Fields("Actual_Status").Value) = "", 0, 1)
                If st Then Status = Trim(RS.Fields("Actual_Status").Value)
            End If
            RS.Close()
        End If
        get_status_name = Status
        RS = Nothing
        Exit Function
err_fun:
        ' fatalerr is 1 only while the query opens, so only a failed open also calls CloseTelvanix.
        ' Later errors are logged and the status comes back as passed.
        If fatalerr = 1 Then
            msglog(Err.Description & Space(10) & "get_status_name", False, True)
            get_status_name = Status
            CloseTelvanix(True, """" & curfile & """", True)
        Else
            msglog(Err.Description & Space(10) & "get_status_name", False, True)
            get_status_name = Status
        End If
        close_recordsetcommon(RS, 0, 0, True)
    End Function
    Function GetAppPCName() As String
        On Error GoTo errGetAppPCName
        Dim tmpstr, TstrVar As String
        tmpstr = curdir1
        ' Outside network mode the local PC name is used, and curdir1 is ignored.
        If STaxRunInNW = False Then
            GetAppPCName = pcname()
            Exit Function
        End If
        If Mid(tmpstr, 1, 2) = "\\" Then
            ' For "\\SRV1\app", InStr(3, tmpstr, "\") is 7, so Mid(tmpstr, 3, 4) gives "SRV1". A
            ' path with no later "\" makes the length negative, which is logged, and the function
            ' returns "".
            GetAppPCName = Mid(tmpstr, 3, InStr(3, tmpstr, "\") - 3)
        Else
            ' A path that is not UNC is first converted to its UNC form by the DLL helper, then
            ' cut the same way.
            tmpstr = CStr(CommonObj.GetGivenPathUNCname_InDll(tmpstr))
            GetAppPCName = Mid(tmpstr, 3, InStr(3, tmpstr, "\") - 3)
        End If
        Exit Function
errGetAppPCName:
        msglog(Err.Description & Space(10) & "GetAppPCName", False, True)
    End Function


    Function getArgColVal(ByRef key As String, ByVal col As String) As String
        On Error GoTo errgetArgColVal_eh
        getArgColVal = ""
        ' The key is matched case-insensitively as "#key$". When it is absent the function returns
        ' "".
        If InStr(1, col, "#" & key & "$", CompareMethod.Text) > 0 Then
            col = Mid(col, InStr(1, col, "#" & key & "$", CompareMethod.Text))
            ' The text from "#key$" onward is wrapped in a MIDSTR(...) expression and passed to
            ' midstr with "$" and "|" as its delimiter arguments.
            getArgColVal = midstr("MIDSTR(" & col & ",,$,,|,,0" & ")")
        End If
        Exit Function
errgetArgColVal_eh:
        msglog(Err.Description & Space(10) & "getArgColVal_eh", False, True)
    End Function
    Function GetBankOrBranch(ByRef MsfgBankGrd As Axwingrid, ByRef MsfgBsrCode As Axwingrid, ByRef StrtRow As Integer, ByRef currow As Integer, ByRef FormulaStr As String, Optional ByRef GetBranch As Boolean = False, Optional ByVal headrow As Integer = -1) As String
        On Error GoTo errGetBankOrBranch
        Dim BsrColNum, bsrstrt, bsrEnd As Integer
        Dim Bsrcode, tmpvar1, tmpvar As String
        Dim N As Integer
        Dim RS As ADODB.Recordset
        GetBankOrBranch = ""
        If GetBranch = False Then
            ' 9 and 11 are the lengths of "[GETBANK(" and "[GETBRANCH(". The argument runs up to
            ' the last ")]" in FormulaStr.
            bsrstrt = InStr(1, FormulaStr, "[GETBANK(") + 9
        Else
            bsrstrt = InStr(1, FormulaStr, "[GETBRANCH(") + 11
        End If
        bsrEnd = InStrRev(FormulaStr, ")]")
        tmpvar1 = Mid(FormulaStr, bsrstrt, bsrEnd - bsrstrt)
        ' An argument containing "[" is a nested formula. Its row placeholders are filled in, and
        ' it is evaluated against frmmain.msfg1, not against either grid passed in.
        If InStr(1, tmpvar1, "[", CompareMethod.Text) > 0 Then
            tmpvar1 = Replace(tmpvar1, "[CURROW()]", currow)
            tmpvar1 = Replace(tmpvar1, "[HEADROW()]", headrow)
            Bsrcode = get_result_from_formula(frmmain.msfg1, tmpvar1)
        Else
            ' Otherwise the argument is a header name looked up in row StrtRow of MsfgBsrCode. The
            ' export path uses the logging lookup with exact matching, and the other path uses
            ' substring matching.
            If Ais_export > 0 Then
                BsrColNum = getcolnum_with_log(tmpvar1, MsfgBsrCode, StrtRow, "", False)
            Else
                BsrColNum = getcolnum(tmpvar1, MsfgBsrCode, StrtRow, "", True)
            End If
            Bsrcode = Trim(MsfgBsrCode.get_TextMatrix(currow, BsrColNum))
        End If
        ' A blank BSR code returns "" before any query is made.
        If Trim(Bsrcode) = "" Then Exit Function
        RS = New ADODB.Recordset
        RS.Open("Select * from BSRCode where BsrCode = '" & Replace(Bsrcode, "'", "''") & "'", conothers, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
        If Not RS.EOF And Not RS.BOF Then
            If GetBranch = False Then
                If Not IsDBNull(RS.Fields("BankName").Value) Then GetBankOrBranch = RS.Fields("BankName").Value
            Else
                If Not IsDBNull(RS.Fields("BranchName").Value) Then GetBankOrBranch = RS.Fields("BranchName").Value
            End If
        End If
        ' A bank lookup never returns empty. The first MsfgBankGrd row, from row 1, whose column 1
        ' starts Bsrcode gives the name in column 0. If no row matches, the result is "Bank".
        ' Branch lookups have no such fallback.
        If GetBranch = False And GetBankOrBranch = "" Then
            For N = 1 To MsfgBankGrd.Rows - 1
                If InStr(1, Bsrcode, MsfgBankGrd.get_TextMatrix(N, 1)) = 1 Then
                    GetBankOrBranch = MsfgBankGrd.get_TextMatrix(N, 0)
                    Exit For
                End If

            Next
            If GetBankOrBranch = "" Then GetBankOrBranch = "Bank"
        End If
        RS.Close()
        RS = Nothing
        Exit Function
errGetBankOrBranch:
        msglog(Err.Description & Space(10) & "GetBankOrBranch", False, True)
        close_recordsetcommon(RS, 0, 0, True)
    End Function
    ''' <summary>
    ''' Returns the first matching column or -1. colName is ByRef, so the caller's variable is left
    ''' trimmed and upper-cased.
    ''' </summary>
    Function getcolnum(ByRef colName As String, ByRef msfg1 As Axwingrid, Optional ByVal headrow As Integer = 0, Optional ByRef SubGrid As String = "", Optional ByRef instr_Srch As Boolean = False) As Integer
        Dim Strt, strt2 As Integer
        On Error GoTo errgetcolnum
        getcolnum = -1
        ' A non-empty SubGrid starts the search at column 2, skipping columns 0 and 1.
        If SubGrid <> "" Then Strt = 2
        colName = UCase(Trim(colName))
        If instr_Srch = False Then
            For Strt2 = Strt To msfg1.Cols - 1
                If UCase(Trim(msfg1.get_TextMatrix(headrow, Strt2))) = colName Then
                    getcolnum = Strt2
                    Exit For
                End If
            Next
        Else
            For Strt2 = Strt To msfg1.Cols - 1
                ' Substring mode is case-insensitive and does not trim the header, so "AMT"
                ' matches a header such as "Net Amt".
                If InStr(1, msfg1.get_TextMatrix(headrow, Strt2), colName, vbTextCompare) > 0 Then
                    getcolnum = Strt2
                    Exit For
                End If
            Next
        End If
        Exit Function
errgetcolnum:
        msglog(Err.Description & Space(10) & "getcolnum", False, True)
    End Function
    ''' <summary>
    ''' Returns the index of the first element equal to colName after trimming and ignoring case, or
    ''' -1 if none matches. An error instead leaves the Integer default of 0.
    ''' </summary>
    Public Function GetColNumFromArray(ByRef colName As String, ByRef odata() As String, Optional ByRef IsEncrypted As Boolean = False) As Integer
        On Error GoTo errGetColNumFromArray
        Dim df2 As Integer
        Dim df As String
        Dim n As Integer
        df2 = -1
        For n = 0 To UBound(odata)
            If IsEncrypted = True Then
                ' With IsEncrypted set, each element is passed through Encrypt(…, 1) before the
                ' comparison, and colName is compared as given.
                df = Encrypt(odata(n), 1)
            Else
                df = odata(n)
            End If
            If UCase(Trim(colName)) = UCase(Trim(df)) Then
                df2 = n
                Exit For
            End If

        Next
        GetColNumFromArray = df2
        Exit Function
errGetColNumFromArray:
        msglog(Err.Description & Space(10) & "GetColNumFromArray", False, True)
    End Function
    Function getcolor(ByVal incol As String) As Integer
        Dim r1, g1, b1, K As Integer
        On Error GoTo errgetcolor_eh
        Dim Str As Integer
        ' With no comma, Str is -1 and Mid raises an error. The error is logged and the function
        ' returns 0.
        Str = InStr(1, incol, ",", CompareMethod.Binary) - 1
        r1 = Val(Mid(incol, 1, Str))
        ' The Mid length overshoots into the blue part, but Val stops at the comma. For
        ' "10,20,30", Mid gives "20,30" and Val gives 20, and blue is read from character 7 as 30.
        g1 = Val(Mid(incol, Str + 2, InStr(Str + 2, incol, ",", CompareMethod.Binary) - 1))
        Str = InStr(Str + 2, incol, ",", CompareMethod.Binary) + 1
        b1 = Val(Mid(incol, Str, Len(incol)))
        getcolor = RGB(r1, g1, b1)
        Exit Function
errgetcolor_eh:
        msglog(Err.Description & " getcolor ", False, True)
    End Function
    Function GetCurSetting(ByRef MsfgOptionsGrid As Axwingrid, ByVal optionID As String, Optional ByVal bGetAllFileSetting As Byte = 0, Optional ByRef SetFlag As Boolean = False, Optional ByVal SetStr As String = "", Optional ByRef Getsavedcolval As Boolean = False) As String
        Dim RownumOptionG, ColNum2WIdth, ColNum2Sml, ColNum2big, ColNum2Self, ColNum2, ColNumForSaveActiveGrid As Integer
        Dim GetCurSetting2, filenonstr As String
        On Error GoTo errGetCurSetting
        GetCurSetting = ""
        ' Without a matching option row the result is "", and nothing is written even in set mode.
        RownumOptionG = getrownum(optionID, 15, MsfgOptionsGrid, 1)
        ColNum2WIdth = 8
        ' Getsavedcolval switches the small, big and self columns from 4, 3 and 22 to 6, 5 and 23.
        If Getsavedcolval = False Then
            ColNum2Sml = 4 : ColNum2big = 3 : ColNum2Self = 22
        Else
            ColNum2Sml = 6 : ColNum2big = 5 : ColNum2Self = 23
        End If
        ColNum2 = 7 : ColNumForSaveActiveGrid = 9
        If RownumOptionG = -1 Then GetCurSetting = "" : Exit Function
        If UCase(getGridname(MsfgOptionsGrid)) = "MSFGOPTIONSGRID" Then
            ' A row with height 0 in the grid named MSFGOPTIONSGRID reads as "" unless saved
            ' values are requested. This also blocks writes.
            If MsfgOptionsGrid.get_RowHeight(RownumOptionG) = 0 And Getsavedcolval = False Then GetCurSetting = "" : Exit Function
        End If
        If SetFlag = False Then
            If bGetAllFileSetting = 0 Then

                GetCurSetting2 = MsfgOptionsGrid.get_TextMatrix(RownumOptionG, ColNum2WIdth)
                ' The flag in column 8 picks the source column. "F" reads small and "P" reads big.
                ' "P,U" reads big unless self is non-blank. "U" reads self. A blank flag reads
                ' small, or big when small is blank. Any other flag gives "".
                If UCase(Trim(GetCurSetting2)) = "F" Then
                    GetCurSetting = MsfgOptionsGrid.get_TextMatrix(RownumOptionG, ColNum2Sml)
                ElseIf UCase(Trim(GetCurSetting2)) = "P" Then
                    GetCurSetting = MsfgOptionsGrid.get_TextMatrix(RownumOptionG, ColNum2big)
                ElseIf UCase(Trim(GetCurSetting2)) = "P,U" Then
                    GetCurSetting = MsfgOptionsGrid.get_TextMatrix(RownumOptionG, ColNum2big)
                    If Trim(MsfgOptionsGrid.get_TextMatrix(RownumOptionG, ColNum2Self)) <> "" Then
                        GetCurSetting = Trim(MsfgOptionsGrid.get_TextMatrix(RownumOptionG, ColNum2Self))
                    End If
                ElseIf UCase(Trim(GetCurSetting2)) = "U" Then

                    GetCurSetting = Trim(MsfgOptionsGrid.get_TextMatrix(RownumOptionG, ColNum2Self))
                ElseIf Trim(GetCurSetting2) = "" Then
                    If Trim(MsfgOptionsGrid.get_TextMatrix(RownumOptionG, ColNum2Sml)) = "" Then
                        GetCurSetting = MsfgOptionsGrid.get_TextMatrix(RownumOptionG, ColNum2big)
                    Else
                        GetCurSetting = MsfgOptionsGrid.get_TextMatrix(RownumOptionG, ColNum2Sml)
                    End If
                End If
            ElseIf bGetAllFileSetting = 1 Then
                GetCurSetting = MsfgOptionsGrid.get_TextMatrix(RownumOptionG, ColNum2big)
            ElseIf bGetAllFileSetting = 2 Then
                GetCurSetting = MsfgOptionsGrid.get_TextMatrix(RownumOptionG, ColNum2Sml)
            ElseIf bGetAllFileSetting = 3 Then
                GetCurSetting = MsfgOptionsGrid.get_TextMatrix(RownumOptionG, ColNum2)
            End If
        Else
            ' In set mode the return stays "". Each branch writes the value, calls its save
            ' routine, and only then copies the same value into column 5, 6 or 23.
            If bGetAllFileSetting = 1 Then
                MsfgOptionsGrid.set_TextMatrix(RownumOptionG, ColNum2big, SetStr)
                Call SaveAllFileSettings(MsfgOptionsGrid)
                MsfgOptionsGrid.set_TextMatrix(RownumOptionG, 5, SetStr)
            ElseIf bGetAllFileSetting = 2 Then
                MsfgOptionsGrid.set_TextMatrix(RownumOptionG, ColNum2Sml, SetStr)
                ' Mode 2 saves under the text in column 9, or under "#MAINWINDOW#" when that cell
                ' is blank.
                filenonstr = Trim(MsfgOptionsGrid.get_TextMatrix(RownumOptionG, ColNumForSaveActiveGrid))
                If filenonstr = "" Then filenonstr = "#MAINWINDOW#"
                Call SaveCurFileSettings(MsfgOptionsGrid, filenonstr)
                MsfgOptionsGrid.set_TextMatrix(RownumOptionG, 6, SetStr)
            ElseIf bGetAllFileSetting = 3 Then
                MsfgOptionsGrid.set_TextMatrix(RownumOptionG, ColNum2Self, SetStr)
                SaveCurUserSettings(MsfgOptionsGrid)
                MsfgOptionsGrid.set_TextMatrix(RownumOptionG, 23, SetStr)
            End If
        End If
        Exit Function
errGetCurSetting:
        msglog(Err.Description & Space(10) & "GetCurSetting", False, True)
    End Function


End Module
