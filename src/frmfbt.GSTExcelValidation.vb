' Checks an Excel workbook against the GST entry form before it is imported, and works out which
' sub-windows an overwrite would replace. ValidateGSTDataEntry_Xl reads the marker in cell A1 of
' the INTER sheet to set the module-level IsTallyImport flag, or to reject the workbook as a
' foreign one. It then compares the workbook's version cells against the version stored in the
' grid. For an overwrite, GetEnteredSubWindowsFromExcel lists the data sheets that hold rows.
' GetEnteredSubWindowsFromGrid then matches those sheets to grid rows. Sheet contents are read
' through the clipboard, so the clipboard is cleared and overwritten along the way.
Imports System.Runtime.InteropServices
Imports AxwingridCAERPV1.Axwingrid
Imports Microsoft.VisualBasic.Compatibility
Imports ADODB
Imports System.Data.SqlClient
Imports TelvaNix.modDeclares
Imports TelvaNix.modEfiling
Imports TelvaNix.modFilter
Imports TelvaNix.modFormat
Imports TelvaNix.modFunction
Imports TelvaNix.modFunction2
Imports TelvaNix.modFunction3
Imports TelvaNix.modFunction4
Imports TelvaNix.modGeneral
Imports TelvaNix.modProcessFormula
Imports TelvaNix.modVariables
Imports System.Math
Partial Friend Class frmfbt
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Returns True only when the end is reached without a rejection. Every early exit, and any
    ''' runtime error sent to ErrHand, leaves the default False. OverWrite and
    ''' OverwriteSubwindowsForMsg are ByRef, so the caller sees the prompt's answer and the list of
    ''' sheets that would be overwritten.
    ''' </summary>
    Private Function ValidateGSTDataEntry_Xl(ByRef xlapp As Object, ByRef xlWB As Object, ByVal FinalInputcol As String, ByVal flgbrowse As Boolean, Optional ByRef OverWrite As Boolean = False, Optional ByRef OverwriteSubwindowsForMsg As String = "") As Boolean
        On Error GoTo ErrHand
        Dim errmsg As String
        Dim msg As String
        Dim msg1, msg2, msg3 As String
        Dim msg4 As String
        Dim memo, buf As String
        Dim IsVAVJExcelImport As Boolean
        Dim strip As String
        Dim strVAT As String
        Dim EnteredSubWindows As String
        Dim arrsub As String
        Dim xlsheets As Object
        Dim sub1 As String
        Dim flgstrip As Object
        Dim varjuri As String
        Dim errormsg1 As String
        Dim styp, PayMode As String
        Dim InfoType, InfoType1 As String
        Dim ArrInfotype As Object
        Dim ActionVAT As String
        Dim datepayment, DatePaid, bsrN, RtnType As String
        Dim srh As Integer
        Dim ActionType As String
        Dim IsTDSTCSChallan, challan49, ISBSRCodeChallan As Boolean
        Dim VatNo As String
        Dim Actionno As String
        xlsheets = Nothing
        msg = ""
        strip = ""
        VatNo = ""
        Actionno = ""
        If XlSheetExists(xlsheets, xlWB, "INTER", True) Then
            ' Workbooks with the two plain import markers get IsTallyImport 0. The three TALLY
            ' markers get 1, 2 or 3. Any other A1 value marks the workbook as foreign, and it is
            ' rejected further down with message 1236.
            If Not Trim(xlsheets.Cells(1, 1).value) = "$WiNsArAlXlImPoRt$" And Not Trim(xlsheets.Cells(1, 1).value) = "$WiNsArAlXlImPoRt2$" Then
                If Trim(xlsheets.Cells(1, 1).value) = "$WiNsArAlXlImPoRtTALLY$" Then
                    IsTallyImport = 1
                Else
                    If Trim(xlsheets.Cells(1, 1).value) = "$WiNsArAlXlImPoRtTALLY2A$" Then
                        IsTallyImport = 2
                    Else
                        If Trim(xlsheets.Cells(1, 1).value) = "$WiNsArAlXlImPoRtTALLY2B$" Then
                            IsTallyImport = 3
                        Else
                            IsVAVJExcelImport = True
                        End If
                    End If
                End If
            Else
                IsTallyImport = 0
                ' A marker in cell J1 sets IsTDSTCSChallan, which later turns on the copy-all
                ' overwrite prompt.
                If Trim(xlsheets.Cells(1, 10).value) = "$%GSTERROREXCEL$%" Then
                    IsTDSTCSChallan = True
                End If
            End If
            If Not IsVAVJExcelImport Then
                memo = UCase(Trim(msfg1.TextMatrix(1, 16)))
                ' Wrapping both sides in commas means this matches only when grid cell (1,16) is
                ' exactly GST, ignoring case. An empty memo gives ",,", which is not found.
                If InStr(1, "," & UCase(Trim("GST")) & ",", "," & memo & ",", CompareMethod.Text) > 0 Then
                    msg = ""
                    ' From year 2022 the template also carries an action number in G1. It is
                    ' compared against strip = "1"; in earlier years both stay empty and Val gives
                    ' 0 for each.
                    If ay_First_part >= 2022 Then strip = "1"
                    VatNo = ModProcessFormula.getArgColVal(memo, Trim(xlsheets.Cells(1, 6).value))
                    If ay_First_part >= 2022 Then
                        Actionno = Trim(xlsheets.Cells(1, 7).value)
                    End If
                    ' Takes the text between the first and last "$%V$%" marker in grid cell
                    ' (1,27). For example, "x$%V$%3$%V$%" first becomes "3$%V$%" and then
                    ' Mid(...,1,1) gives "3".
                    If InStr(1, Trim(msfg1.TextMatrix(1, 27)), "$%V$%", CompareMethod.Text) > 0 Then
                        msg = Trim(msfg1.TextMatrix(1, 27))
                        srh = InStr(1, msg, "$%V$%", CompareMethod.Text)
                        msg = Mid(msg, srh + Len("$%V$%"))
                        msg = Mid(msg, 1, InStrRev(msg, "$%V$%", -1, CompareMethod.Text) - 1)
                    End If

                    ' A grid version lower than the workbook's, such as 3 against 4, or an action
                    ' number above 1, shows message 1407. A higher grid version shows 1408. Either
                    ' way the import stops before any sheet is read.
                    If Val(msg) < Val(VatNo) Or Val(strip) < Val(Actionno) Then
                        msg1 = "1407" : msg2 = "" : msg3 = "" : msg4 = ""
                        MsgWelrezo(msg1, msg2, msg3, msg4)
                        xlsheets = Nothing
                        Exit Function
                    ElseIf Val(msg) > Val(VatNo) Or Val(strip) > Val(Actionno) Then
                        msg4 = "1408" : msg3 = "" : msg2 = "" : msg1 = ""
                        MsgWelrezo(msg4, msg3, msg2, msg1)
                        xlsheets = Nothing
                        Exit Function
                    End If
                End If
                ' This prompt appears only when the clipboard holds the copy-all marker and an
                ' overwrite was asked for. Answering Yes clears OverWrite for the caller and goes
                ' on without the sub-window scan; any other answer aborts.
                If IsTDSTCSChallan And InStr(1, ClipBoardText("GSTExcelImportNew_Init", 0, 0), "±±COPYALL±YES±COPYALL±", CompareMethod.Text) > 0 And OverWrite = True Then
                    msg4 = "2051" : msg3 = "" : msg2 = "" : msg1 = ""
                    If MsgWelrezo(msg4, msg3, msg2, msg1) = MsgBoxResult.Yes Then
                        OverWrite = False
                    Else
                        xlsheets = Nothing
                        Exit Function
                    End If
                End If
            End If
        Else
            ' A workbook without an INTER sheet is rejected only when it came from browsing.
            ' Otherwise validation goes on.
            If flgbrowse = True Then
                IsVAVJExcelImport = True
            End If
        End If
        If OverWrite = True Then
            ' The Excel scan yields entries such as "A1|H1|D1|sheetname" joined by "[". The grid
            ' lookup turns them into the message list in OverwriteSubwindowsForMsg.
            EnteredSubWindows = GetEnteredSubWindowsFromExcel(xlapp, xlWB)
            arrsub = GetEnteredSubWindowsFromGrid(msfg1, EnteredSubWindows, "", OverwriteSubwindowsForMsg)
        End If
        If IsVAVJExcelImport Then
            msg4 = "1236" : msg3 = "" : msg2 = "" : msg1 = ""
            MsgWelrezo(msg4, msg3, msg2, msg1)
            xlsheets = Nothing
            Exit Function
        End If
        ValidateGSTDataEntry_Xl = True
        xlsheets = Nothing
        Exit Function
ErrHand:
        flgstrip = Nothing
        msg4 = Err.Description & Space(10) & "ValidateGSTDataEntry_Xl"
        msglog(msg4, False, True)
    End Function
    ''' <summary>
    ''' Splits the Excel entry string on "[" and "|", and looks up each entry's second field (H1 of
    ''' the sheet) in the grid with searchforindex. If column 17 of the found row contains "+", the
    ''' sheet name (fourth field) is added to the message list. The text before "+" is added to
    ''' OverwriteSubwindows; for "S3+X" that is S3.
    ''' </summary>
    Private Function GetEnteredSubWindowsFromGrid(ByVal msfg As AxwingridCAERPV1.Axwingrid, Optional ByRef EnteredSubWindowsInExcel As String = "", Optional ByRef OverwriteSubwindows As String = "", Optional ByRef OverwriteSubwindowsForMsg As String = "") As String
        On Error GoTo ErrHand
        Dim i, index As Integer
        Dim arrsg(), arrsub() As String
        Dim excelcode As String
        Dim firstcol As String
        Dim ubndarr As Integer
        Dim ubndsub As Integer
        GetEnteredSubWindowsFromGrid = ""
        arrsg = Split(EnteredSubWindowsInExcel, "[")
        ' Split of an empty string still yields one element, so the upper bound is forced to -1
        ' and the loop does not run.
        If EnteredSubWindowsInExcel = "" Then
            ubndarr = -1
        Else
            ubndarr = UBound(arrsg)
        End If
        For i = LBound(arrsg) To ubndarr
            arrsub = Split(Trim(arrsg(i)), "|")
            If Trim(arrsg(i)) = "" Then
                ubndsub = -1
            Else
                ubndsub = UBound(arrsub)
            End If
            index = searchforindex(msfg, Trim(arrsub(1)), 0, 0, False, 0, "")
            firstcol = Trim(msfg.TextMatrix(index, 17))
            If InStr(1, msfg.TextMatrix(index, 17), "+") > 0 Then
                OverwriteSubwindowsForMsg = OverwriteSubwindowsForMsg & vbCrLf & arrsub(3)
                firstcol = Mid(msfg.TextMatrix(index, 17), 1, InStr(1, msfg.TextMatrix(index, 17), "+") - 1)
                ' Duplicates are skipped by a substring test against the comma list built so far.
                If InStr(1, OverwriteSubwindows, firstcol, CompareMethod.Text) = 0 Then
                    OverwriteSubwindows = OverwriteSubwindows & "," & firstcol
                End If
            End If
        Next
        ' Each list was built with a leading separator. Mid from 2 drops the comma, and Mid from 3
        ' drops the two-character vbCrLf.
        GetEnteredSubWindowsFromGrid = Mid(GetEnteredSubWindowsFromGrid, 2)
        OverwriteSubwindows = Mid(OverwriteSubwindows, 2)
        OverwriteSubwindowsForMsg = Mid(OverwriteSubwindowsForMsg, 3)
        Exit Function
ErrHand:
        msglog(Err.Description & Space(10) & "GetEnteredSubWindowsFromGrid", False, True)
    End Function
    ''' <summary>
    ''' Scans sheets whose code name starts with SHDATA or SHEXPORTS and whose A1 is not blank. For
    ''' each, it copies the used range from row C1 downward through the clipboard. A sheet that has
    ''' any non-whitespace text there adds "[A1|H1|D1|name" to the result.
    ''' </summary>
    Private Function GetEnteredSubWindowsFromExcel(ByRef xlapp As Object, ByRef xlWB As Object) As String
        On Error GoTo ErrHand
        Dim i As Integer
        Dim FinalString As String
        Dim EnteredSubWindows As String
        Dim xlsheets As Object
        Dim sub1 As String
        Dim varjuri As String
        Dim arrayrangedata As Object
        Dim jurisantion, CurrRow As String
        Dim lngFirstRow As Integer
        Dim lastrow As Integer
        Dim rng As String
        GetEnteredSubWindowsFromExcel = ""
        Dim xlsname, keywd1 As String
        For i = 1 To xlWB.Worksheets.count
            keywd1 = "SHDATA"
            If InStr(1, xlWB.Worksheets(i).codename, keywd1, CompareMethod.Text) = 1 Or InStr(1, xlWB.Worksheets(i).codename, "SHEXPORTS", CompareMethod.Text) = 1 Then
                If Not Trim(xlWB.Worksheets(i).Cells(1, 1).value) = "" Then
                    xlsheets = xlWB.Worksheets(i)
                    jurisantion = Trim(xlsheets.Cells(1, 1).value)
                    lngFirstRow = Val(Trim(xlsheets.Cells(1, 3).value))
                    ' The clipboard is cleared before copying, so text from an earlier sheet
                    ' cannot be read back as this sheet's data.
                    ClearClipboard("GetEnteredSubWindowsFromExcel", 5)
                    arrayrangedata = xlsheets
                    rng = "A" & lngFirstRow
                    ' Line breaks inside cells are removed first. Otherwise they would appear as
                    ' extra row breaks in the copied text.
                    ModProcessFormula.RemoveNewLineChars_XlImport(arrayrangedata.Range(rng, excelcol(get_TextUsedRangeRowCol(xlsheets, False, False, False, True)) & get_TextUsedRangeRowCol(xlsheets, False, False, True, False)))
                    xlsheets.Range("A" & lngFirstRow, excelcol(get_TextUsedRangeRowCol(xlsheets, False, False, False, True)) & get_TextUsedRangeRowCol(xlsheets, False, False, True, False)).Copy()
                    CurrRow = ClipBoardText("GetEnteredSubWindowsFromExcel", 0, 0)
                    CurrRow = removeAccents(CurrRow, False)
                    ' Tabs, line breaks and spaces are stripped before the check, so a range
                    ' holding only blank cells does not count as entered data.
                    If Not Replace(Replace(Replace(CurrRow, vbNewLine, ""), vbTab, ""), Space(1), "") = "" Then
                        sub1 = Trim(xlsheets.Cells(1, 4).value)
                        varjuri = Trim(xlsheets.Cells(1, 8).value)
                        GetEnteredSubWindowsFromExcel = GetEnteredSubWindowsFromExcel & "[" & jurisantion & "|" & varjuri & "|" & sub1 & "|" & xlsheets.Name
                    End If
                End If
            End If
        Next
        GetEnteredSubWindowsFromExcel = Mid(GetEnteredSubWindowsFromExcel, 2)
        Exit Function
ErrHand:
        FinalString = Err.Description
        msglog(FinalString & Space(10) & "GetEnteredSubWindowsFromExcel", False, True)
        ' After logging, the error is thrown again. In ValidateGSTDataEntry_Xl it reaches that
        ' function's own handler, which logs it again and returns False.
        Throw New Exception(FinalString)
    End Function
End Class
