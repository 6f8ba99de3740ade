' Applies cell formatting to an Excel worksheet from a keyword string: each setting is looked up
' in FormatStr with getArgColVal, and an empty result skips that setting. Each setting that is
' found is written either to the single cell at xlRw, xlcol or, when RangeStr is not empty, to
' that range address. Character effects are the exception and always go to the single cell. The
' settings run in a fixed order in one late-bound pass. The first COM or string error jumps to the
' handler at the end, which logs it through msglog.
Partial Module ModFilter
    Function ApplyFormatOn(ByRef xlSH As Object, ByRef xlRw As Integer, ByRef xlcol As Integer, ByRef FormatStr As String, Optional ByRef RangeStr As String = "", Optional ByRef ChrStrt As Integer = 0, Optional ByRef ChrLngth As Integer = 0) As Boolean
        On Error GoTo Err
        Dim Col As Integer
        Dim start As Integer
        Dim tchar As Integer
        Dim temp As String
        Dim st_col As String
        Dim end_col As String
        Dim MergeSymbol As String
        ' Reused holder: it first takes the Application for merging, then the target cell or range
        ' for borders, then a Font for character effects, and is reset to Nothing after each
        ' border and font-effect block.
        Dim xlSH_ApplicationFrmt As Object
        Dim borderline As Integer
        Dim borderweight As Integer

        ' -4108, -4152 and -4131 are Excel's center, right and left horizontal alignment
        ' constants. Any other ALIGN value leaves alignment unchanged.
        temp = getArgColVal("ALIGN", FormatStr)
        If temp <> "" Then
            If RangeStr = "" Then
                If temp = "CENTER" Then
                    xlSH.Cells(xlRw, xlcol).HorizontalAlignment = -4108
                ElseIf temp = "RIGHT" Then
                    xlSH.Cells(xlRw, xlcol).HorizontalAlignment = -4152
                ElseIf temp = "LEFT" Then
                    xlSH.Cells(xlRw, xlcol).HorizontalAlignment = -4131
                End If
            Else
                If temp = "CENTER" Then
                    xlSH.Range(RangeStr).HorizontalAlignment = -4108
                ElseIf temp = "RIGHT" Then
                    xlSH.Range(RangeStr).HorizontalAlignment = -4152
                ElseIf temp = "LEFT" Then
                    xlSH.Range(RangeStr).HorizontalAlignment = -4131
                End If
            End If
        End If
        ' Only a value equal to TrueVal switches bold on. Any other value leaves the cell's
        ' existing bold state as it is, and italic and underline below follow the same rule.
        temp = getArgColVal("BOLD", FormatStr)
        If temp <> "" Then
            If (RangeStr = "") Then
                If temp = TrueVal Then
                    xlSH.Cells(xlRw, xlcol).Font.Bold = True
                End If
            Else
                If temp = TrueVal Then
                    xlSH.Range(RangeStr).Font.Bold = True
                End If
            End If
        End If
        temp = getArgColVal("ITALIC", FormatStr)
        If temp <> "" Then
            If (RangeStr = "") Then
                If temp = TrueVal Then
                    xlSH.Cells(xlRw, xlcol).Font.Italic = True
                End If
            Else
                If temp = TrueVal Then
                    xlSH.Range(RangeStr).Font.Italic = True
                End If
            End If
        End If
        temp = getArgColVal("UNDERLINE", FormatStr)
        If temp <> "" Then
            If (RangeStr = "") Then
                If temp = TrueVal Then
                    xlSH.Cells(xlRw, xlcol).Font.Underline = True
                End If
            Else
                If temp = TrueVal Then
                    xlSH.Range(RangeStr).Font.Underline = True
                End If
            End If
        End If

        ' The FONT value is passed straight to Excel as the font name, with no check here.
        temp = getArgColVal("FONT", FormatStr)
        If temp <> "" Then
            If (RangeStr = "") Then
                xlSH.Cells(xlRw, xlcol).Font.Name = temp
            Else
                xlSH.Range(RangeStr).Font.Name = temp
            End If

        End If
        ' Val reads the leading number of the text, so "10.5" gives 10.5 and "12pt" gives 12.
        temp = getArgColVal("FONTSIZE", FormatStr)
        If temp <> "" Then
            If (RangeStr = "") Then
                xlSH.Cells(xlRw, xlcol).Font.Size = Val(temp)
            Else
                xlSH.Range(RangeStr).Font.Size = Val(temp)
            End If

        End If

        ' With RangeStr set, that range is merged and the MERGE value's content is ignored.
        ' Without it, the value carries a column span within row xlRw, such as "(2:5)".
        temp = getArgColVal("MERGE", FormatStr)
        MergeSymbol = ""
        If temp <> "" Then
            If (RangeStr = "") Then
                ' For "(2:5)": start = 1 and tchar = 3, so st_col = "2"; then start = 5, so
                ' end_col = "5". If the ":" or ")" is missing, a Mid length goes negative and the
                ' error lands in Err.
                start = InStr(1, temp, "(")
                tchar = InStr(start + 1, temp, ":")
                st_col = Mid(temp, start + 1, tchar - start - 1)
                start = InStr(tchar + 1, temp, ")")
                end_col = Mid(temp, tchar + 1, start - tchar - 1)
                ' Numeric bounds are column numbers turned into an address through excelcol.
                ' Otherwise st_col and end_col are used as column letters directly, so "(B:E)" in
                ' row 7 gives "B7:E7", and no cell text is gathered.
                If IsNumeric(st_col) And IsNumeric(end_col) Then
                    xlSH.Range(excelcol(CShort((st_col))) & xlRw & ":" & excelcol(CShort((end_col))) & xlRw).WrapText = False
                    For col = CShort(st_col) To CShort(end_col)
                        ' Gathers the span's text before merging. A cell whose trimmed text equals
                        ' everything gathered so far is skipped and keeps its value; any other
                        ' cell is appended and cleared. For example, "Total", "Total", "" yields
                        ' "Total" rather than "TotalTotal".
                        If (MergeSymbol = Trim(xlSH.Cells(xlRw, col).value)) Then
                        Else
                            MergeSymbol = MergeSymbol & xlSH.Cells(xlRw, col).value
                            xlSH.Cells(xlRw, col).value = ""
                        End If
                    Next col
                    ' The first cell of the span was cleared in the loop, so it is rewritten with
                    ' the combined text before the merge.
                    xlSH.Cells(xlRw, CShort(st_col)).value = MergeSymbol
                    ' ExcelCellMerge is given the sheet's Application along with the range to
                    ' merge.
                    xlSH_ApplicationFrmt = xlSH.application
                    ExcelCellMerge(xlSH_ApplicationFrmt, xlSH.Range(excelcol(CShort((st_col))) & xlRw & ":" & excelcol(CShort((end_col))) & xlRw))
                Else
                    xlSH.Range(st_col & xlRw & ":" & end_col & xlRw).WrapText = False
                    xlSH_ApplicationFrmt = xlSH.application
                    ExcelCellMerge(xlSH_ApplicationFrmt, xlSH.Range(st_col & xlRw & ":" & end_col & xlRw))
                End If

            Else
                xlSH.Range(RangeStr).WrapText = False
                xlSH_ApplicationFrmt = xlSH.application
                ExcelCellMerge(xlSH_ApplicationFrmt, xlSH.Range(RangeStr))
            End If

        End If

        ' The default border is line style 1 at weight 2, Excel's continuous and thin. A
        ' BORDERSTYLE of exactly "2" switches to -4119 at weight 4, Excel's double and thick.
        temp = getArgColVal("BORDER", FormatStr)
        If temp <> "" Then
            borderline = 1
            borderweight = 2
            If getArgColVal("BORDERSTYLE", FormatStr) = "2" Then
                borderline = -4119
                borderweight = 4
            End If

            If (RangeStr = "") Then
                ' Borders indices 7, 8, 10 and 9 are Excel's left, top, right and bottom edges.
                ' Sides are matched as substrings of the BORDER value, so "LEFTBOTTOM" sets two
                ' edges, each with the same style, weight and colour index 48.
                xlSH_ApplicationFrmt = xlSH.Cells(xlRw, xlcol)
                If InStr(temp, "LEFT") > 0 Then
                    With xlSH_ApplicationFrmt
                        .Borders(7).lineStyle = borderline
                        .Borders(7).weight = borderweight
                        .Borders(7).ColorIndex = 48
                    End With
                End If
                If InStr(temp, "TOP") > 0 Then
                    With xlSH_ApplicationFrmt
                        .Borders(8).lineStyle = borderline
                        .Borders(8).weight = borderweight
                        .Borders(8).ColorIndex = 48
                    End With
                End If
                If InStr(temp, "RIGHT") > 0 Then
                    With xlSH_ApplicationFrmt
                        .Borders(10).lineStyle = borderline
                        .Borders(10).weight = borderweight
                        .Borders(10).ColorIndex = 48
                    End With
                End If
                If InStr(temp, "BOTTOM") > 0 Then
                    With xlSH_ApplicationFrmt
                        .Borders(9).lineStyle = borderline
                        .Borders(9).weight = borderweight
                        .Borders(9).ColorIndex = 48
                    End With
                End If
                xlSH_ApplicationFrmt = Nothing
            Else
                ' On a range, the edge indices act on the range's outer edges, not on the lines
                ' between its cells.
                xlSH_ApplicationFrmt = xlSH.Range(RangeStr)
                If InStr(temp, "LEFT") > 0 Then
                    With xlSH_ApplicationFrmt
                        .Borders(7).lineStyle = borderline
                        .Borders(7).weight = borderweight
                        .Borders(7).ColorIndex = 48
                    End With
                End If
                If InStr(temp, "TOP") > 0 Then
                    With xlSH_ApplicationFrmt
                        .Borders(8).lineStyle = borderline
                        .Borders(8).weight = borderweight
                        .Borders(8).ColorIndex = 48
                    End With
                End If
                If InStr(temp, "RIGHT") > 0 Then
                    With xlSH_ApplicationFrmt
                        .Borders(10).lineStyle = borderline
                        .Borders(10).weight = borderweight
                        .Borders(10).ColorIndex = 48
                    End With
                End If
                If InStr(temp, "BOTTOM") > 0 Then
                    With xlSH_ApplicationFrmt
                        .Borders(9).lineStyle = borderline
                        .Borders(9).weight = borderweight
                        .Borders(9).ColorIndex = 48
                    End With
                End If
                xlSH_ApplicationFrmt = Nothing
            End If

        End If
        ' -4142 is Excel's no-line style, so each side named in REMBORDER is cleared. Weight and
        ' colour are left untouched.
        temp = getArgColVal("REMBORDER", FormatStr)
        If temp <> "" Then
            If (RangeStr = "") Then
                xlSH_ApplicationFrmt = xlSH.Cells(xlRw, xlcol)
                If InStr(temp, "LEFT") > 0 Then
                    With xlSH_ApplicationFrmt
                        .Borders(7).lineStyle = -4142
                    End With
                End If
                If InStr(temp, "TOP") > 0 Then
                    With xlSH_ApplicationFrmt
                        .Borders(8).lineStyle = -4142
                    End With
                End If
                If InStr(temp, "RIGHT") > 0 Then
                    With xlSH_ApplicationFrmt
                        .Borders(10).lineStyle = -4142
                    End With
                End If
                If InStr(temp, "BOTTOM") > 0 Then
                    With xlSH_ApplicationFrmt
                        .Borders(9).lineStyle = -4142
                    End With
                End If
                xlSH_ApplicationFrmt = Nothing
            Else
                xlSH_ApplicationFrmt = xlSH.Range(RangeStr)
                If InStr(temp, "LEFT") > 0 Then
                    With xlSH_ApplicationFrmt
                        .Borders(7).lineStyle = -4142
                    End With
                End If
                If InStr(temp, "TOP") > 0 Then
                    With xlSH_ApplicationFrmt
                        .Borders(8).lineStyle = -4142
                    End With
                End If
                If InStr(temp, "RIGHT") > 0 Then
                    With xlSH_ApplicationFrmt
                        .Borders(10).lineStyle = -4142
                    End With
                End If
                If InStr(temp, "BOTTOM") > 0 Then
                    With xlSH_ApplicationFrmt
                        .Borders(9).lineStyle = -4142
                    End With
                End If
                xlSH_ApplicationFrmt = Nothing
            End If

        End If
        temp = getArgColVal("NUMBER", FormatStr)
        If temp <> "" Then
            ' CHKSETTINGS and CHKSETTINGSPY hand the range to XlnumberFormatSetting with False or
            ' True respectively, and do nothing for a single cell. Any other value is written as a
            ' literal Excel number format.
            If temp = "CHKSETTINGS" Then
                If RangeStr <> "" Then
                    XlnumberFormatSetting(xlSH, RangeStr, False)
                End If
            Else
                If temp = "CHKSETTINGSPY" Then
                    If RangeStr <> "" Then
                        XlnumberFormatSetting(xlSH, RangeStr, True)
                    End If
                Else
                    If (RangeStr = "") Then
                        xlSH.Cells(xlRw, xlcol).NumberFormat = temp
                    Else
                        xlSH.Range(RangeStr).NumberFormat = temp
                    End If
                End If
            End If
        End If
        ' Character effects ignore RangeStr and act on ChrLngth characters of the cell's text,
        ' starting at ChrStrt, which Excel counts from 1. Each keyword is a substring test, so one
        ' value can switch on several effects.
        temp = getArgColVal("FONTEFFECT", FormatStr)
        If temp <> "" Then
            xlSH_ApplicationFrmt = xlSH.Cells(xlRw, xlcol).characters(ChrStrt, ChrLngth).Font
            If InStr(temp, "SUPERSCRIPT") > 0 Then
                xlSH_ApplicationFrmt.Superscript = True
            End If
            If InStr(temp, "SUBSCRIPT") > 0 Then
                xlSH_ApplicationFrmt.Subscript = True
            End If
            If InStr(temp, "STRIKE") > 0 Then
                xlSH_ApplicationFrmt.Strikethrough = True
            End If
            xlSH_ApplicationFrmt = Nothing
        End If

        Exit Function
' Logs the error text, ten spaces and the function name. Settings applied before the error remain,
' and the later ones in the order above are not attempted.
Err:
        Call msglog(Err.Description & Space(10) & "ApplyFormatOn", False, True)
    End Function
End Module
