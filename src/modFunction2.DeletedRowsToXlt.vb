' Exports flagged grid rows, one row per call, into a per-return Excel template file under the GST
' data folder, and reports whether a grid holds more than one "±X±" category header. On the first
' call the exporter finds the row's category header, opens or creates the workbook, replaces the
' sheet named for that category and writes the header in bold. Later calls only append rows. The
' caller must keep the ByRef Excel objects, the row counter and the created flag between calls,
' since they are the only state carried over.
Partial Module modFunction2

    ''' <summary>
    ''' Each call writes the grid row Rownum at sheet row xlrow and advances xlrow; fileCreated
    ''' decides whether workbook setup runs first.
    ''' </summary>
    Private Sub ExprtDelrowsToxlt_Jsonimport(ByRef xlapp As Object, ByRef xlWB As Object, ByRef mysheet As Object, ByRef fileCreated As Boolean, ByRef Is_existFile As Boolean, ByRef filePath As String, ByRef xlrow As Integer, ByVal msfgtem As AxwingridCAERPV1.Axwingrid, ByVal Rownum As Integer) 'EXPORT DATA ROW CONTAINNING DELETE TAG TO EXCEL
        On Error GoTo Err_Renamerecordelete_Click
        Dim sht_name As String, filename As String, FSO As New Scripting.FileSystemObject
        Dim j As Integer, k As Integer
        Dim New_gst_no As String, category As String
        Dim mystring As String = "", categry_main$
        Dim lNG_ As Integer, c_column As Integer, test1 As String


        If (fileCreated = False) Then
            lNG_ = Rownum

            ' Rows whose column 9 is "0" are skipped upward; if every row up to the top is "0",
            ' nothing is exported.
            While (Trim$(msfgtem.get_TextMatrix(lNG_, 9)) = "0")
                lNG_ = lNG_ - 1

                If lNG_ < 0 Then
                    Exit Sub
                End If
            End While

            ' Walks up to the nearest row whose column 20 holds the "±X±" marker, stopping early
            ' at a row whose column 9 is "0"; that row becomes the header.
            While (lNG_ >= 0)

                If (Trim(msfgtem.get_TextMatrix(lNG_, 9)) <> "0") Then

                    If InStr(1, msfgtem.get_TextMatrix(lNG_, 20), "±X±", vbTextCompare) > 0 Then
                        Exit While
                    End If
                Else
                    Exit While
                End If

                lNG_ = lNG_ - 1
            End While

            categry_main = "±X±"
            sht_name = GetXlShName_GivenCat(msfgtem, lNG_, categry_main)

            test1 = ModFilter.get_excel_version()

            If (test1 <> "") Then

                ' For example, a version of "16.0" becomes "16", which gives ".xltx"; a version
                ' with no dot leaves the extension empty.
                If InStr(1, test1, ".") > 0 Then
                    test1 = Mid(test1, 1, InStr(1, test1, ".") - 1)

                    If (Val(test1) >= 12) Then
                        mystring = ".xltx"
                    Else
                        mystring = ".xlt"
                    End If
                End If
            End If

            filename = modFunction4.getSpaceColSpecialStringValues(modFunction4.readwrite_GSTcomp("R", filemodule.rowselsub, 27, "", "", "", 0, Nothing, ""), "JSONREQID", 0)

            ' Keeps the text before the first "-", or the whole id when it has none.
            If InStr(1, filename, "-") > 0 Then filename = Mid(filename, 1, InStr(1, filename, "-") - 1)
            filename = Trim(filename) & mystring
            category = gst_get_monthname_or_annual

            If UCase(Trim(frmmain.msfg1.get_TextMatrix(7, 24))) = "GSTIN" Then
                New_gst_no = Replace(frmmain.txtname(11).Text, " ", "")
            Else
                New_gst_no = frmmain.txtname(12).Text
            End If

            filePath = GSTdata_folder_path + "\E-returns\" + frmmain.txtname(2).Text + "\downloaded\" & New_gst_no & "\" & category & "\Deleted Data\"
            ' Replacing from position 2 keeps the first character, so a UNC prefix such as
            ' "\\server\..." keeps both backslashes while later doubled ones collapse.
            filePath = Mid(filePath, 1, 1) + Replace(filePath, "\\", "\", 2)
            CreateFolderRecursive(filePath)
            filePath = filePath & filename
            filename = filePath
            CreateExcelappObject(xlapp)
            xlapp.DisplayAlerts = False

            If (FSO.FileExists(filename)) Then

                xlWB = xlapp.Workbooks.open(filename)

                For j = 1 To xlWB.Sheets.count

                    If UCase(Trim(xlWB.Sheets(j).Name)) = UCase(Trim(sht_name)) Then

                        ' Excel will not delete a workbook's only sheet, so a spare is added
                        ' before the matching sheet is removed.
                        If (xlWB.Sheets.count = 1) Then
                            xlWB.Worksheets.Add(After:=xlWB.Worksheets(xlWB.Worksheets.count))
                        End If

                        xlWB.Sheets(j).delete
                        Exit For
                    End If
                Next

                ' The new sheet is appended at the end, so a sheet of the same name deleted above
                ' is effectively recreated empty.
                If (mysheet Is Nothing) Then
                    xlWB.Worksheets.Add(After:=xlWB.Worksheets(xlWB.Worksheets.count))
                    mysheet = xlWB.Sheets.Item(xlWB.Worksheets.count)
                    mysheet.Name = sht_name
                End If

                Is_existFile = True
            Else
                xlWB = xlapp.Workbooks.Add()
                mysheet = xlWB.Sheets.Item(1)
                mysheet.Name = sht_name

                ' Deleting from the last index down keeps the lower indexes valid while sheets are
                ' removed.
                For j = xlWB.Sheets.count To 2 Step -1
                    xlWB.Sheets(j).delete
                Next
            End If

            xlapp.DisplayAlerts = True
            xlrow = 1
            c_column = 1

            ' Column 0 and zero-width columns are left out, so sheet columns stay contiguous and
            ' match the data rows written below.
            For k = 1 To msfgtem.Cols - 1

                If msfgtem.get_ColWidth(k) > 0 Then '24feb2010
                    mysheet.Cells(xlrow, c_column).value = msfgtem.get_TextMatrix(lNG_, k)
                    mysheet.Cells(xlrow, c_column).Font.Bold = True
                    c_column = c_column + 1
                End If

            Next

            xlrow = xlrow + 1
            fileCreated = True
        End If

        ' This runs on every call, including the first, so the header row's own data follows its
        ' bold copy.
        c_column = 1

        For k = 1 To msfgtem.Cols - 1

            If msfgtem.get_ColWidth(k) > 0 Then '24feb2010
                mysheet.Cells(xlrow, c_column).value = msfgtem.get_TextMatrix(Rownum, k)
                c_column = c_column + 1
            End If

        Next

        xlrow = xlrow + 1
        FSO = Nothing
        Exit Sub
Err_Renamerecordelete_Click:
        mystring = Err.Description & Space(10) & "ExprtDelrowsToxlt_Jsonimport"
        ' Excel is quit only if setup failed, leaving an open export in place.
        If fileCreated = False And Not xlapp Is Nothing Then xlapp.Quit() : xlapp = Nothing
        msglog(mystring, False, True)
    End Sub

    ''' <summary>
    ''' Returns True as soon as a second row with the marker in column 20 is found; XlCatPresent is
    ''' set on the first one and is never set back to False.
    ''' </summary>
    Function xlImport_MultipleCategoriesPresent(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, Optional ByRef XlCatPresent As Boolean = False, Optional ByVal xlsplchr As String = "±X±") As Boolean

        On Error GoTo Err_gstin_addinputfromjson_pur
        Dim i As Integer, b As Integer
        For i = 0 To msfg1.Rows - 1 'GSTIN

            If InStr(1, msfg1.get_TextMatrix(i, 20), xlsplchr, vbTextCompare) > 0 Then
                XlCatPresent = True
                b = b + 1
                If (b > 1) Then
                    Return True
                End If
            End If
        Next
        ' Reaching here with zero or one marker row returns the default False, as does the error
        ' path.
        Exit Function
Err_gstin_addinputfromjson_pur:
        Dim str$ = Err.Description & Space(10) & "xlImport_MultipleCategoriesPresent"
        msglog(str, False, True)
    End Function

End Module
