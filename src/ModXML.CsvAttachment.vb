' Turns repeated /CC/ record rows of the XML grid into a CSV attachment when there are more
' records than a limit allows. ProcessCSVAtachmentRow runs row by row. On a /CC/ or /CC^/ row it
' stores the record limit and minimum under a key made of the first $%SEP$% part and column 1. In
' its value mode it appends each value to the receiving row's column 0 as one CSV field.
' PrepareAndUpdateCSVAtachment then counts the records for each key. Over the limit, it keeps the
' first minimum records, writes all of them as a base64 text/csv data URI into the group's /CE/
' row and deletes the rest; otherwise it deletes only the attachment rows.
Option Strict Off
Option Explicit On
Imports Scripting
Imports System.Text
Imports ADODB
Partial Module ModXML

    ''' <summary>
    ''' Column 4 carries the /CC/, /CG/, /CE/ and /CF/ markers. Column 0 holds the value or the
    ''' $%SEP$%-joined parts, column 1 the name path used for grouping by prefix, column 2 the field
    ''' name, and column 24 the output text that gets rewritten. Errors are caught, returned in
    ''' error_desc and logged.
    ''' </summary>
    Public Sub PrepareAndUpdateCSVAtachment(ByVal msfgxml As AxwingridCAERPV1.Axwingrid, Optional ByRef error_desc As String = "")
        ' Counts unclosed "{" rows while the last record's trailing rows are deleted; as a Byte it
        ' starts at 0.
        Dim brace_level As Byte
        Dim parts() As String
        Dim cc_row As Long = -1
        Dim cg_row As Long = -1
        Dim csv_atchmt As filemodule.csv_attachment_info
        Dim file_name, ce_value, csv_text As String
        Dim del_count As Long
        Dim del_row As Long = -1
        Dim rec_count As Long
        Dim idx As Long = -1
        Dim cur_row As Long = -1
        csv_text = ""
        ce_value = ""
        file_name = ""
        Dim last_row As Long
        ' Serves only as a one-column list of row numbers to delete, sized to the main grid so
        ' that every row could be listed.
        Dim sort_grid As winhidegrid
        Dim line As String
        Dim group_name As String = ""
        del_count = 0
        last_row = -1
        sort_grid = New winhidegrid
        Dim atchmt_key As String

        Try
            idx = 0
            With msfgxml
                last_row = .Rows - 1
                ' For each key, the first pass records the first /CC/ row (ccrow, where 0 means
                ' unset), the number of /CC/ rows (reccnt), the row of record minrec+1 (delrow)
                ' and the group's /CG/ row.
                Do While idx <= last_row
                    line = .get_TextMatrix(idx, 4)
                    If InStr(1, line, "/CC/", CompareMethod.Text) > 0 OrElse InStr(1, line, "/CC^/", CompareMethod.Text) > 0 Then
                        parts = Split(.get_TextMatrix(idx, 0), "$%SEP$%")
                        ' A key not in the dictionary leaves csv_atchmt at its default, so reclmt
                        ' is 0 and the row is ignored.
                        modFunction3.dic_csvatchmt.TryGetValue(parts(0) & "|" & .get_TextMatrix(idx, 1), csv_atchmt)
                        If csv_atchmt.reclmt > 0 Then
                            If csv_atchmt.ccrow = 0 Then csv_atchmt.ccrow = idx
                            csv_atchmt.reccnt = csv_atchmt.reccnt + 1
                            ' Example: minrec 2 makes the third /CC/ row delrow, so records one
                            ' and two stay in the grid.
                            If csv_atchmt.reccnt = csv_atchmt.minrec + 1 Then csv_atchmt.delrow = idx
                            modFunction3.dic_csvatchmt(parts(0) & "|" & .get_TextMatrix(idx, 1)) = csv_atchmt
                        End If
                    ElseIf InStr(1, line, "/CG/", CompareMethod.Text) > 0 Then
                        parts = Split(.get_TextMatrix(idx, 0), "$%SEP$%")
                        ' This key is built from parts 0 and 1 of column 0 and must equal the /CC/
                        ' key to pair with it. A /CG/ with no entry creates one whose reclmt and
                        ' reccnt are 0.
                        modFunction3.dic_csvatchmt.TryGetValue(parts(0) & "|" & parts(1), csv_atchmt)
                        csv_atchmt.cgrow = idx
                        modFunction3.dic_csvatchmt(parts(0) & "|" & parts(1)) = csv_atchmt
                    End If
                    idx = idx + 1
                Loop

                sort_grid.Rows = .Rows
                sort_grid.Cols = 1

                For Each atchmt_key In modFunction3.dic_csvatchmt.Keys
                    csv_atchmt = modFunction3.dic_csvatchmt(atchmt_key)
                    cg_row = csv_atchmt.cgrow
                    cc_row = csv_atchmt.ccrow
                    del_row = csv_atchmt.delrow
                    If cg_row > 0 Then
                        ' Over the limit, every record goes into the CSV and rows from delrow on
                        ' are queued for deletion. Example: reclmt 3, minrec 2 and five records
                        ' give a five-line CSV, and only records one and two remain.
                        If csv_atchmt.reccnt > csv_atchmt.reclmt Then
                            csv_text = ""
                            rec_count = 0
                            For cur_row = cc_row To last_row
                                If InStr(1, .get_TextMatrix(cur_row, 4), "/CC/", CompareMethod.Text) > 0 OrElse InStr(1, .get_TextMatrix(cur_row, 4), "/CC^/", CompareMethod.Text) > 0 Then
                                    ' Keeps only the text after the first comma, which is where
                                    ' the values appended by ProcessCSVAtachmentRow begin. With no
                                    ' comma, IndexOf gives -1 and the whole text is used.
                                    If .get_TextMatrix(cur_row, 0) <> "" Then csv_text = csv_text & .get_TextMatrix(cur_row, 0).Substring(.get_TextMatrix(cur_row, 0).IndexOf(",") + 1) & vbCrLf
                                    rec_count = rec_count + 1
                                End If
                                If cur_row >= del_row Then
                                    ' At the last record, its nested rows are queued too: first
                                    ' those whose column 1 starts with the record's column 1, then
                                    ' further rows until each "{" counted in column 24 is matched
                                    ' by a row that reads "}" once commas are removed.
                                    If rec_count = csv_atchmt.reccnt Then
                                        Do While InStr(1, .get_TextMatrix(cur_row, 1), .get_TextMatrix(cc_row, 1), CompareMethod.Text) = 1
                                            If .get_TextMatrix(cur_row, 24) = "{" Then brace_level = brace_level + 1
                                            sort_grid.TextMatrix(del_count, 0) = CStr(cur_row)
                                            del_count = del_count + 1
                                            cur_row = cur_row + 1
                                        Loop
                                        Do While brace_level > 0
                                            sort_grid.TextMatrix(del_count, 0) = CStr(cur_row)
                                            del_count = del_count + 1
                                            If Replace(.get_TextMatrix(cur_row, 24), ",", "") = "}" Then brace_level = brace_level - 1
                                            cur_row = cur_row + 1
                                        Loop
                                        Exit For
                                    End If
                                    sort_grid.TextMatrix(del_count, 0) = CStr(cur_row)
                                    del_count = del_count + 1
                                End If
                            Next

                            ' Rewrites the group's rows, those whose column 1 starts with the /CG/
                            ' row's name, as name/value pairs in column 24. A trailing comma is
                            ' kept only if the old text ended with one.
                            cur_row = cg_row
                            group_name = .get_TextMatrix(cur_row, 1)
                            Do While InStr(1, .get_TextMatrix(cur_row, 1), group_name, CompareMethod.Text) = 1
                                line = .get_TextMatrix(cur_row, 4)
                                If InStr(1, line, "/CF/", CompareMethod.Text) > 0 Then
                                    .set_TextMatrix(cur_row, 24, """" & .get_TextMatrix(cur_row, 2) & """:""true""" & If(Right(.get_TextMatrix(cur_row, 24).TrimEnd(), 1) = ",", ",", ""))
                                ElseIf InStr(1, line, "/CE/", CompareMethod.Text) > 0 Then
                                    If .get_TextMatrix(cur_row, 0).Contains("$%SEP$%") Then
                                        parts = Split(.get_TextMatrix(cur_row, 0), "$%SEP$%")
                                        ce_value = parts(2)
                                    Else
                                        ce_value = .get_TextMatrix(cur_row, 0)
                                    End If
                                    ce_value = Replace(ce_value, "vbNewLine", vbCrLf, 1, -1, CompareMethod.Text)
                                    ce_value = Replace(ce_value, "vbLf", vbLf, 1, -1, CompareMethod.Text)
                                    ' The /CE/ value becomes the header line, after the literal
                                    ' texts vbNewLine and vbLf have been turned into real breaks.
                                    ' The final CRLF of the record lines is dropped before the
                                    ' text is UTF-8 encoded to base64.
                                    csv_text = ce_value & vbCrLf & csv_text.Substring(0, csv_text.Length - 2)
                                    csv_text = System.Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(csv_text))
                                    csv_text = "data:text/csv;base64," & csv_text
                                    .set_TextMatrix(cur_row, 24, """" & .get_TextMatrix(cur_row, 2) & """:""" & csv_text & """" & If(Right(.get_TextMatrix(cur_row, 24).TrimEnd(), 1) = ",", ",", ""))
                                ElseIf .get_TextMatrix(cur_row, 2).Trim.ToUpper = "TOTALRECORDS" Then
                                    ' rec_count equals reccnt here when the last record was
                                    ' reached.
                                    .set_TextMatrix(cur_row, 24, """" & .get_TextMatrix(cur_row, 2) & """: " & rec_count & If(Right(.get_TextMatrix(cur_row, 24).TrimEnd(), 1) = ",", ",", ""))
                                ElseIf .get_TextMatrix(cur_row, 2).Trim.ToUpper = "FILENAME" Then
                                    ' Built from up to 10 characters of the main form's first name
                                    ' box, then ay_First_part and ay_First_part+1, each from its
                                    ' third character (1234 gives "34" and "35"), then column 0.
                                    ' The listed file-name characters are passed for replacement
                                    ' with nothing, and .csv is appended.
                                    file_name = Mid(Trim(frmmain.txtname(0).Text), 1, 10) & "_" & Mid(CStr(filemodule.ay_First_part), 3) & Mid(CStr(filemodule.ay_First_part + 1), 3) & "_" & .get_TextMatrix(cur_row, 0)
                                    file_name = ModFilter.findall_and_replace(file_name, "/\:?*""<>|", "") & ".csv"
                                    .set_TextMatrix(cur_row, 24, """" & .get_TextMatrix(cur_row, 2) & """: """ & file_name & """" & If(Right(.get_TextMatrix(cur_row, 24).TrimEnd(), 1) = ",", ",", ""))
                                End If
                                cur_row = cur_row + 1
                            Loop
                        Else
                            ' Within the limit the records stay inline, so the group's /CE/,
                            ' TOTALRECORDS and FILENAME rows are queued for deletion instead.
                            cur_row = cg_row
                            Do While InStr(1, .get_TextMatrix(cur_row, 1), .get_TextMatrix(cg_row, 1), CompareMethod.Text) = 1
                                If InStr(1, .get_TextMatrix(cur_row, 4), "/CE/", CompareMethod.Text) > 0 _
                                OrElse .get_TextMatrix(cur_row, 2).Trim.ToUpper = "TOTALRECORDS" _
                                OrElse .get_TextMatrix(cur_row, 2).Trim.ToUpper = "FILENAME" Then
                                    sort_grid.TextMatrix(del_count, 0) = CStr(cur_row)
                                    del_count = del_count + 1
                                End If
                                cur_row = cur_row + 1
                            Loop
                        End If
                    Else
                        ' A key with /CC/ rows but no /CG/ row is only logged, and its rows are
                        ' left unchanged.
                        If cc_row > 0 Then
                            msglog("'/CG/' not found for '" & atchmt_key & "'" & Space(10) & "PrepareAndUpdateCSVAtachment", False, True)
                        End If
                    End If
                Next

                ' The queued rows are sorted ascending and moved from the highest down, so moving
                ' one row to the end never shifts the rows still waiting. The moved rows then form
                ' the tail, which is cut by shrinking Rows.
                If del_count > 0 Then
                    sort_grid.Rows = del_count
                    If sort_grid.Rows > 1 Then
                        sort_grid.Row = 0
                        sort_grid.Col = 0
                        sort_grid.RowSel = sort_grid.Rows - 1
                        sort_grid.ColSel = 0
                        sort_grid.Sort = wingridCAERPV1.FlexSortConstants.flexSortNumericAscending
                    End If
                    For idx = sort_grid.Rows - 1 To 0 Step -1
                        .set_RowPosition(CInt(sort_grid.TextMatrix(idx, 0)), last_row)
                    Next
                    .Rows = .Rows - del_count
                End If
            End With
        Catch ex As Exception
            error_desc = Err.Description & Space(10) & "PrepareAndUpdateCSVAtachment"
            msglog(Err.Description & Space(10) & "PrepareAndUpdateCSVAtachment", False, True)
        Finally
            ' Runs after success and after errors alike, so the dictionary has to be filled again
            ' before the next call.
            modFunction3.dic_csvatchmt = Nothing
            sort_grid = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' With prepare_csvval, appends value as one CSV field to column 0 of row_for_csv_atchmt.
    ''' Otherwise it inspects cur_row and sets row_for_csv_atchmt to the row that should receive the
    ''' following values, or to -1.
    ''' </summary>
    Private Sub ProcessCSVAtachmentRow(ByVal msfgxml As AxwingridCAERPV1.Axwingrid,
                                       ByRef row_for_csv_atchmt As Long, ByVal cur_row As Long,
    Optional ByVal sw_row_count As Long = -1, Optional ByVal prepare_csvval As Boolean = False, Optional ByVal value As String = "",
    Optional ByRef error_desc As String = "")

        Dim csv_atchmt As filemodule.csv_attachment_info, parts() As String
        Dim prev_row As Long = -1
        Dim line As String

        If value Is Nothing Then value = ""
        Try
            Dim grid As AxwingridCAERPV1.Axwingrid = msfgxml
            If prepare_csvval = True Then
                'format:
                'test1,test2,"test3,test3"cdhsd desc
                'if desc has , or newline, surround desc by qoutation
                'if desc has existing qoutation, then replace existing with xx""xx
                If grid.get_TextMatrix(cur_row, 0) <> "$%CSVNA$%" Then
                    ' A row whose column 0 is $%CSVNA$% adds no field. Quotes take priority: a
                    ' value with a quote is wrapped and each quote doubled, so a"b becomes "a""b".
                    ' A value with a comma or line break is only wrapped, and any other value is
                    ' appended bare after a comma.
                    If value.Contains("""") Then
                        grid.set_TextMatrix(row_for_csv_atchmt, 0, grid.get_TextMatrix(row_for_csv_atchmt, 0) & ",""" & value.Replace("""", """""") & """")
                    ElseIf value.Contains(",") OrElse value.Contains(vbCr) OrElse value.Contains(vbLf) Then
                        grid.set_TextMatrix(row_for_csv_atchmt, 0, grid.get_TextMatrix(row_for_csv_atchmt, 0) & ",""" & value & """")
                    Else
                        grid.set_TextMatrix(row_for_csv_atchmt, 0, grid.get_TextMatrix(row_for_csv_atchmt, 0) & "," & value)
                    End If
                End If
            Else
                line = grid.get_TextMatrix(cur_row, 4)
                If InStr(1, line, "/CC/", CompareMethod.Text) > 0 OrElse InStr(1, line, "/CC^/", CompareMethod.Text) > 0 Then

                    parts = Split(grid.get_TextMatrix(cur_row, 0), "$%SEP$%")

                    ' Only the first /CC/ row of a key stores the limits: parts 1 and 2 of column
                    ' 0 become reclmt and minrec. They are read with Val, so non-numeric text
                    ' gives 0, and a reclmt of 0 leaves the key's rows uncounted later.
                    If dic_csvatchmt.ContainsKey(parts(0) & "|" & grid.get_TextMatrix(cur_row, 1)) = False Then
                        csv_atchmt.reclmt = CShort(Val(parts(1)))
                        csv_atchmt.minrec = CShort(Val(parts(2)))

                        dic_csvatchmt.Add(parts(0) & "|" & grid.get_TextMatrix(cur_row, 1), csv_atchmt)
                    End If
                    ' A /CC^/ row with sw_row_count of 500 or less receives no values, and the
                    ' default of -1 always meets that condition.
                    If Not (InStr(1, line, "/CC^/", CompareMethod.Text) <> 0 AndAlso sw_row_count <= 500) Then
                        row_for_csv_atchmt = cur_row
                    Else
                        row_for_csv_atchmt = -1
                    End If
                Else
                    row_for_csv_atchmt = -1
                End If
            End If

            grid = Nothing

        Catch ex As Exception
            error_desc = Err.Description & Space(10) & "ProcessCSVAtachmentRow"
            msglog(Err.Description & Space(10) & "ProcessCSVAtachmentRow", False, True)
        End Try
    End Sub

End Module
