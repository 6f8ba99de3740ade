' Exports the e-filing status records for the current year into a new Excel workbook. It loads a
' column-layout list from EfilingMIS.txt into a temporary grid control, keeps and sorts the rows
' that apply, and builds three parallel strings from them: the SELECT field list, the column
' widths and the headings. The query then runs against ConCommonMIS and each record is written to
' a text-formatted sheet, with the status, return type and name columns reshaped on the way. The
' temporary grid is removed on the cancel, normal and error paths, and Excel is left open for the
' user.
Option Strict Off
Option Explicit On
Imports ADODB
Imports Microsoft.VisualBasic.Compatibility

Partial Friend Class frmmain
    Inherits System.Windows.Forms.Form

    Public Sub efilingStatusExporToExcel()
        ' Any failure jumps to L0, which reports the error, closes the recordset and quits an
        ' Excel instance that has not yet been shown.
        On Error GoTo L0


        Dim myarray1(25) As String
        Dim sheet_name As String
        Dim str2 As String
        Dim AckNoColVal As String
        Dim Griditem As Boolean
        Dim ackstr1 As String = ""
        Dim wingrid1 As AxwingridCAERPV1.Axwingrid

        Dim sheet As Object

        sheet_name = "MsfgEfilingDetails"
        Dim PRfm91width_string As String = ""
        Dim xlapp As Object
        Dim excelwb As Object
        Dim yearstr1, misstr1 As String
        Dim AY_Validate As Byte
        Dim y, OldStstusColumn, ReturnTypeColumn, MisNameColumn, NameColumn As Integer

        Dim ttcol, colnameindx, typeindx, sencolindx, prfmf91a_width_indx As Integer
        Dim dirIdCodeindx As String
        Dim rowno, colno, str_dbindx As Integer
        Dim ulimit, prarraycnt As Integer
        Dim PRarray(), ackarr() As String

        Dim Column_name_new As String = ""
        Dim PRfm91columnheading As String = ""
        Dim sheetPRFMF91 As String = ""
        Dim objrs As ADODB.Recordset = New ADODB.Recordset

        ' For an AssYear such as "2018-2019", yearstr1 is "18" & "19" = "1819" (table Efiling1819)
        ' and misstr1 is "8" & "9" = "89" (table MIS89).
        yearstr1 = Mid(AssYear, 3, 2) & Mid(AssYear, 8)
        misstr1 = Mid(AssYear, 4, 1) & Mid(AssYear, 9)

        ' -1 marks a special column as absent from the recordset, so the comparisons in the row
        ' loop never match it.
        str_dbindx = -1
        ReturnTypeColumn = -1
        OldStstusColumn = -1

        ' The count uses the same filters as the export query, so the progress bar maximum matches
        ' the number of rows read.
        If GST_Software = 1 Then
            objrs.Open("Select count(*) as cnt from Efiling" & yearstr1 & " where ([FilingDate] is not null and [FilingDate] <> '') and ([legalName] is not null and [legalName]<>'')", ConCommonMIS, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
        Else
            objrs.Open("Select count(*) as cnt from Efiling" & yearstr1 & " where ([FilingDate] is not null and [FilingDate] <> '') and ([Name] is not null and [Name]<>'')", ConCommonMIS, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
        End If


        If IsDBNull(objrs.Fields(0).Value) = False Then
            If objrs.Fields(0).Value > 0 Then
                ProgressBar2.Maximum = objrs.Fields(0).Value
            End If
        End If
        objrs.Close()
        ' addGridControl adds the temporary grid named sheet_name; later lookups reach it through
        ' Controls.Item.
        If addGridControl(Me, sheet_name) = False Then Exit Sub

        Call FileReadWrite(curdir1 & "\miscdb\EfilingMIS.txt", True, 25, "", "RA", myarray1, "", CType(Controls.Item(sheet_name), AxwingridCAERPV1.Axwingrid), "", "", False, False, "efilingStatusExporToExcel", False, Nothing)
        wingrid1 = CType(Controls.Item(sheet_name), AxwingridCAERPV1.Axwingrid)
        ' The last row left by the load is dropped so that it is not treated as a layout row.
        wingrid1.Rows = wingrid1.Rows - 1

        ' Each layout column is found by its heading in grid row 0; the indices are used for every
        ' later read of the layout rows.
        Column_name_new = "XLCOLORDER"
        ttcol = getcolnum(Column_name_new, CType(Controls.Item(sheet_name), AxwingridCAERPV1.Axwingrid), 0, "", False)

        Column_name_new = "XLCOLUMNNAME"
        colnameindx = getcolnum(Column_name_new, CType(Controls.Item(sheet_name), AxwingridCAERPV1.Axwingrid), 0, "", False)

        Column_name_new = "TYPE"
        typeindx = getcolnum(Column_name_new, CType(Controls.Item(sheet_name), AxwingridCAERPV1.Axwingrid), 0, "", False)

        Column_name_new = "YEARRANGE"
        sencolindx = getcolnum(Column_name_new, CType(Controls.Item(sheet_name), AxwingridCAERPV1.Axwingrid), 0, "", False)

        Column_name_new = "XlCOLUMN WIDTH"
        prfmf91a_width_indx = getcolnum(Column_name_new, CType(Controls.Item(sheet_name), AxwingridCAERPV1.Axwingrid), 0, "", False)

        Column_name_new = "tableIdentity"
        dirIdCodeindx = getcolnum(Column_name_new, CType(Controls.Item(sheet_name), AxwingridCAERPV1.Axwingrid), 0, "", False)

        ' Rows are walked from the bottom up, so RemoveItem never shifts a row that has not been
        ' checked yet.
        y = CObj(Controls.Item(sheet_name)).rows - 1
        While y >= 1
            If GST_Software = 1 Then
                If UCase(Trim(CObj(Controls.Item(sheet_name)).get_TextMatrix(y, dirIdCodeindx))) <> UCase(Trim(("EFILINGGST"))) Then
                    CObj(Controls.Item(sheet_name)).RemoveItem(y)
                End If
            Else
                If UCase(Trim(CObj(Controls.Item(sheet_name)).get_TextMatrix(y, dirIdCodeindx))) <> UCase(Trim(("EFILING"))) Then
                    CObj(Controls.Item(sheet_name)).RemoveItem(y)
                End If
            End If
            y = y - 1
        End While


        ' Selecting the XLCOLORDER column from row 1 to the last row limits Sort to the layout
        ' rows. That sort order becomes the left-to-right order of the sheet columns.
        CObj(Controls.Item(sheet_name)).col = ttcol
        CObj(Controls.Item(sheet_name)).row = 1

        wingrid1.RowSel = wingrid1.Rows - 1

        CObj(Controls.Item(sheet_name)).Sort = wingridCAERPV1.FlexSortConstants.flexSortNumericAscending 'sorting in ascending numeric order
        y = 1
        ' Rows with an empty order are skipped, and so are rows whose non-empty YEARRANGE is
        ' rejected for ay_First_part. Each kept row adds its column-0 field name, its width and
        ' its heading at the same position in the three lists, so index n of each list refers to
        ' one column.
        While y <= CObj(Controls.Item(sheet_name)).rows - 1
            If CObj(Controls.Item(sheet_name)).get_TextMatrix(y, ttcol) <> "" Then
                AY_Validate = 1
                If Trim(CObj(Controls.Item(sheet_name)).get_TextMatrix(y, sencolindx)) <> "" Then
                    If YearRangeValied(ay_First_part, Trim(CObj(Controls.Item(sheet_name)).get_TextMatrix(y, sencolindx))) = False Then
                        AY_Validate = 0
                    End If
                End If
                If AY_Validate = 1 Then
                    If PRfm91width_string <> "" Then
                        PRfm91width_string = PRfm91width_string & ", "
                    End If
                    If sheetPRFMF91 <> "" Then
                        sheetPRFMF91 = sheetPRFMF91 & ", "
                    End If
                    If PRfm91columnheading <> "" Then
                        PRfm91columnheading = PRfm91columnheading & ","
                    End If
                    If GST_Software = 1 Then
                        ' Non-GST field names carry the Asmt alias because that query joins a
                        ' second table.
                        sheetPRFMF91 = sheetPRFMF91 & " [" & Trim(CObj(Controls.Item(sheet_name)).get_TextMatrix(y, 0)) & "]"
                    Else
                        sheetPRFMF91 = sheetPRFMF91 & " Asmt.[" & Trim(CObj(Controls.Item(sheet_name)).get_TextMatrix(y, 0)) & "]"
                    End If

                    PRfm91width_string = PRfm91width_string & Trim(CObj(Controls.Item(sheet_name)).get_TextMatrix(y, prfmf91a_width_indx))

                    PRfm91columnheading = PRfm91columnheading & Trim(CObj(Controls.Item(sheet_name)).get_TextMatrix(y, colnameindx))

                End If
            End If
            y = y + 1
        End While
        If GST_Software = 1 Then
            sheetPRFMF91 = "select " & sheetPRFMF91 & " from Efiling" & yearstr1 & " where ([FilingDate] is not null and [FilingDate] <> '') and ([legalName] is not null and [legalName]<>'')"

        Else
            ' MISName is appended after the layout fields and has no heading or width. Its value
            ' is never written; it only replaces Name.
            sheetPRFMF91 = sheetPRFMF91 & ",  MIS.name as MISName"

            ' The two branches differ only in how date_time is converted for sorting: a cast to
            ' smalldatetime or cdate. The subquery keeps the lowest serialno for each pan and
            ' AckNo pair, so duplicate filings are dropped.
            If (DatabaseType And 1) = 1 Then
                sheetPRFMF91 = "select " & sheetPRFMF91 & " from Efiling" & yearstr1 & " as Asmt left join MIS" & misstr1 & " as MIS on Asmt.Pan=MIS.Pan where (Asmt.FilingDate is not null and Asmt.FilingDate <> '') and (Asmt.Name is not null and Asmt.Name<>'') and Asmt.serialno in (select min(serialno) from Efiling" & yearstr1 & " where Name <>'' and Name is not null and FilingDate <> '' and FilingDate is not null group by pan,AckNo) order by Asmt.Name asc,Asmt.AckNo desc,cast(Asmt.date_time as smalldatetime) desc"
            Else
                sheetPRFMF91 = "select " & sheetPRFMF91 & " from Efiling" & yearstr1 & " as Asmt left join MIS" & misstr1 & " as MIS on Asmt.Pan=MIS.Pan where (Asmt.FilingDate is not null and Asmt.FilingDate <> '') and (Asmt.Name is not null and Asmt.Name<>'') and Asmt.serialno in (select min(serialno) from Efiling" & yearstr1 & " where Name <>'' and Name is not null and FilingDate <> '' and FilingDate is not null group by pan,AckNo) order by Asmt.Name asc,Asmt.AckNo desc,cdate(Asmt.date_time) desc"
            End If
        End If



        objrs.Open(sheetPRFMF91, ConCommonMIS, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
        ' When the query returns no rows, no workbook is created and one of the messages below is
        ' shown instead.
        If Not objrs.EOF Then
            Cursor = Windows.Forms.Cursors.WaitCursor

            CreateExcelappObject(xlapp)
            xlapp.Workbooks.add()

            excelwb = xlapp.Workbooks(1)
            sheet = excelwb.Worksheets(1)

            ' Setting every cell to text format stops Excel from reinterpreting values such as
            ' acknowledgement numbers or dates.
            sheet.Cells.NumberFormat = "@"

            ' can_pro is cleared here and checked before each written record; once it is set, the
            ' export is abandoned and the workbook is closed without saving.
            can_pro = False


            str2 = Label4.Text
            Label4.Text = "The e-filing processing status report is being exported to excel..."


            Label2.Item(2).Visible = False
            ' The progress frame is centred on the form, with the arithmetic done in twips and
            ' converted back to pixels.
            fraprogress.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Height) / 2 - VB6.PixelsToTwipsY(fraprogress.Height) / 2)
            fraprogress.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Width) / 2 - VB6.PixelsToTwipsX(fraprogress.Width) / 2)
            fraprogress.Visible = True
            ProgressBar2.Value = 0
            If GST_Software = 1 Then
                sheet.Cells(1, 1).value = "e-Filing Report for the Financial Year " & AssYear & ":"
            Else
                sheet.Cells(1, 1).value = "e-Filing status for the A.Y. " & AssYear & ":"
            End If


            sheet.Cells(1, 1).Font.Bold = True
            rowno = 2


            ' Sheet column n+1 holds field n, so these field indices also locate the matching
            ' sheet columns.
            For colno = 0 To objrs.Fields.Count - 1
                If "STATUS" = UCase(objrs.Fields(colno).Name) Then
                    str_dbindx = colno
                ElseIf "OLDSTATUS" = UCase(objrs.Fields(colno).Name) Then
                    OldStstusColumn = colno
                ElseIf "RETURNTYPE" = UCase(objrs.Fields(colno).Name) Then
                    ReturnTypeColumn = colno
                ElseIf GST_Software = 0 And UCase(Trim(objrs.Fields(colno).Name)) = "NAME" Then
                    NameColumn = colno
                ElseIf GST_Software = 0 And UCase(Trim(objrs.Fields(colno).Name)) = "MISNAME" Then
                    MisNameColumn = colno
                End If
            Next

            ' Splitting on "," leaves the leading space that the ", " separator added, but the
            ' widths stay aligned with the headings by index.
            ackarr = Split(PRfm91width_string, ",")
            If PRfm91width_string = "" Then
                ulimit = -1
            Else
                ulimit = UBound(ackarr)
            End If

            PRarray = Split(PRfm91columnheading, ",")
            ' A count of -1 for an empty heading list keeps the heading loop below from running.
            If PRfm91columnheading = "" Then
                prarraycnt = -1
            Else
                prarraycnt = UBound(PRarray)
            End If

            For colno = LBound(PRarray) To prarraycnt

                ' Headings go on row 2. Because rowno is raised before each record is written,
                ' data starts on row 3.
                sheet.cells(rowno, colno + 1).value = PRarray(colno)
                sheet.cells(rowno, colno + 1).Font.Bold = True
                sheet.cells(rowno, colno + 1).Font.Size = 11
                sheet.columns(colno + 1).columnwidth = ackarr(colno)

            Next


            While objrs.EOF = False
                AckNoColVal = ""

                If GST_Software = 0 Then

                    If IsDBNull(objrs.Fields(MisNameColumn).Value) = False Then
                        If Trim(objrs.Fields(MisNameColumn).Value) <> "" Then
                            AckNoColVal = objrs.Fields(MisNameColumn).Value
                        End If
                    End If
                End If
                ' DoEvents keeps the form responsive during a long export and lets a cancel that
                ' sets can_pro be seen.
                System.Windows.Forms.Application.DoEvents()
                Griditem = True
                ' For 1819 non-GST data, a record is skipped when its AckNo equals the previous
                ' record's AckNo. Only adjacent duplicates are caught, which relies on the ORDER
                ' BY placing AckNo after Name.
                If GST_Software = 0 And yearstr1 = "1819" Then
                    If IsDBNull(objrs.Fields("AckNo").Value) = False Then
                        If Trim(objrs.Fields("AckNo").Value) <> "" Then
                            If ackstr1 = objrs.Fields("AckNo").Value Then
                                Griditem = False
                            Else
                                ackstr1 = objrs.Fields("AckNo").Value
                            End If
                        End If
                    End If
                End If

                If Griditem = True Then
                    If can_pro = True Then
                        fraprogress.Visible = False
                        Label4.Text = str2
                        ExcelWorkBookClose(excelwb, False)
                        xlapp.Quit()
                        Cursor = Windows.Forms.Cursors.Arrow
                        Controls.Remove(Controls.Item(sheet_name))
                        ackarr = Nothing : PRarray = Nothing
                        Exit Sub
                    End If

                    ' The bar wraps instead of overflowing. With a maximum of 10 and a value of 9,
                    ' 9+1<10 is false, so the value resets to 0 and then becomes 1.
                    If ProgressBar2.Value + 1 < ProgressBar2.Maximum Then
                        ProgressBar2.Value = ProgressBar2.Value + 1
                    Else
                        ProgressBar2.Value = 0
                        ProgressBar2.Value = ProgressBar2.Value + 1
                    End If
                    rowno = rowno + 1
                    For colno = 0 To objrs.Fields.Count - 1
                        If IsDBNull(objrs.Fields(colno).Value) = False Then
                            If colno = str_dbindx Then
                                ' A multi-line status is split at its last line feed. For
                                ' "Processed" & CR & LF & "Refund issued", the LF is at position
                                ' 11, so the status column gets "Refund issued" and OldStatus gets
                                ' Mid(...,1,9) = "Processed", which drops the CR.
                                If InStr(1, objrs.Fields(colno).Value, Chr(10)) > 0 Then
                                    sheet.Cells(rowno, colno + 1) = Mid(objrs.Fields(colno).Value, InStrRev(objrs.Fields(colno).Value, Chr(10)) + 1)
                                    If OldStstusColumn <> -1 Then
                                        sheet.Cells(rowno, OldStstusColumn + 1).Value = Mid(objrs.Fields(colno).Value, 1, InStrRev(objrs.Fields(colno).Value, Chr(10)) - 2)
                                    End If
                                Else
                                    sheet.Cells(rowno, colno + 1).Value = objrs.Fields(colno).Value

                                End If
                            ElseIf colno = OldStstusColumn Then

                            ElseIf colno = ReturnTypeColumn Then
                                ' The codes "O" and "R" are spelled out; any other value is copied
                                ' unchanged.
                                If UCase(Trim(objrs.Fields(colno).Value)) = "O" Then
                                    sheet.Cells(rowno, colno + 1).Value = "Original"
                                ElseIf UCase(Trim(objrs.Fields(colno).Value)) = "R" Then
                                    sheet.Cells(rowno, colno + 1).Value = "Revised"
                                Else
                                    sheet.Cells(rowno, colno + 1).Value = objrs.Fields(colno).Value
                                End If
                            ElseIf GST_Software = 0 And colno = MisNameColumn Then

                            ElseIf GST_Software = 0 And colno = NameColumn Then
                                ' When the joined MIS table has a non-blank name for the PAN, that
                                ' name replaces the e-filing Name.
                                If AckNoColVal <> "" Then
                                    sheet.Cells(rowno, colno + 1).Value = AckNoColVal
                                Else
                                    sheet.Cells(rowno, colno + 1).Value = objrs.Fields(colno).Value
                                End If
                            Else
                                sheet.Cells(rowno, colno + 1).Value = objrs.Fields(colno).Value

                            End If
                        End If
                    Next

                End If
                objrs.MoveNext()
            End While

            fraprogress.Visible = False
            Label4.Text = str2

            ' Excel is made visible and the workbook is left unsaved for the user to review.
            sheet.UsedRange.WrapText = False

            xlapp.Visible = True 'making excel-file visible

        ElseIf GST_Software = 1 Then
            Call MsgWelrezo("1820", "assyear", AssYear, "")
        ElseIf ay_First_part >= 2021 Then
            Call MsgWelrezo("3012", "assyear", AssYear, "")
        Else
            Call MsgWelrezo("627", "assyear", AssYear, "")
        End If
        ' The normal end, including the no-data case, removes the temporary grid and releases the
        ' recordset.
        Cursor = Windows.Forms.Cursors.Arrow
        Controls.Remove(Controls.Item(sheet_name))
        ackarr = Nothing : PRarray = Nothing
        close_recordsetcommon(objrs, 0, 0, True)

        Exit Sub
L0:
        Cursor = Windows.Forms.Cursors.Arrow
        ' This error number, combined with Jet's missing-table text, means no Efiling table exists
        ' for the year, so a download hint is shown instead of logging the error.
        If Err.Number = -2147217865 Then
            If (InStr(1, Err.Description, "The Microsoft Jet database engine cannot find the input table or query", CompareMethod.Binary) > 0 Or InStr(1, Err.Description, "Make sure it exists and that its name is spelled correctly.", CompareMethod.Binary) > 0) Then
                If GST_Software = 1 Then
                    Call MsgWelrezo("1820", "assyear", AssYear, "")
                Else
                    MsgBoxvb6("For A.Y " & AssYear & ", no e-filing status data is available in database. To download the data, please Click on Online > e-Return Processing status > Download - Current assessee", MsgBoxStyle.Information, Nothing)
                End If
            Else
                Call msglog(Err.Description & Space(10) & "efilingStatusExporToExcel", False, True)
            End If
        Else
            Call msglog(Err.Description & Space(10) & "efilingStatusExporToExcel", False, True)
        End If
        close_recordsetcommon(objrs, 0, 0, False)
        ' GoTo -1 clears the active error so that Resume Next applies to the cleanup lines, which
        ' must still run if one of them fails.
        On Error GoTo -1
        On Error Resume Next
        ' Only an Excel instance that has not yet been shown is quit. A workbook already handed to
        ' the user stays open.
        If xlapp IsNot Nothing AndAlso xlapp.Visible = False Then
            If excelwb IsNot Nothing Then ExcelWorkBookClose(excelwb, False)
            xlapp.Quit()
        End If
        Controls.Remove(Controls.Item(sheet_name))
    End Sub


End Class
