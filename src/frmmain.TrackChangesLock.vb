' Keeps and reports an edit history for a finalised return, stored as text in row 5 of the main
' grid msfg1. CreateNewTrackChangesRow appends one '$'-separated entry of '#'-separated fields to
' column 20 and keeps at most 20 entries. MnuLockTrackChanges_Click reads the finalisation record
' in column 21 and the history in column 20. It lays them out in a temporary MsfgInter grid and
' copies that grid into a new Excel worksheet. mnuMiscSub_Click forwards two miscellaneous menu
' items to existing view menu handlers.
Imports VB = Microsoft.VisualBasic
Partial Friend Class frmmain
    Inherits System.Windows.Forms.Form

#Region "Windows Code"

    ''' <summary>
    ''' Appends an entry to the history in msfg1 cell (5,20): pc name, date, time, an empty field or
    ''' 'version conversion done', the three totals, then batchno. Only the normal path sets
    ''' LockIdentityUpdated to 1, and any later call then returns at once. Version-conversion calls
    ''' append without setting the flag.
    ''' </summary>
    Public Sub CreateNewTrackChangesRow(Optional ByRef FromVersionConversion As Boolean = False)
        On Error GoTo Err_
        If LockIdentityUpdated = 1 Then Exit Sub
        If Trim(msfg1.TextMatrix(5, 20)) <> "" Then
            ' Separators are counted by the length difference. With 19 separators (20 entries),
            ' everything up to and including the first '$' is cut and '^' is prefixed. After the
            ' append below, the history still holds 20 entries, and '^' marks that older ones were
            ' dropped. Any earlier '^' goes with the cut entry.
            If Len(msfg1.TextMatrix(5, 20)) - Len(Replace(msfg1.TextMatrix(5, 20), "$", "")) > 18 Then
                msfg1.TextMatrix(5, 20) = Mid(msfg1.TextMatrix(5, 20), InStr(1, msfg1.TextMatrix(5, 20), "$") + 1)
                msfg1.TextMatrix(5, 20) = "^" & msfg1.TextMatrix(5, 20)
            End If
            ' A separator is added only when the history already has text, so the first entry has
            ' no leading '$'.
            msfg1.TextMatrix(5, 20) = msfg1.TextMatrix(5, 20) & "$"
        End If
        If FromVersionConversion = False Then
            msfg1.TextMatrix(5, 20) = msfg1.TextMatrix(5, 20) & _
                pcname() + "#" + VB.Format(Now, "dd-MMM-yyyy") + "#" + VB.Format(Now, "hh:mm:ss tt") + "##" & _
                get_result_from_formula(msfg1, GetGlobalConstantValue("Gross Total Income", "")) & "#" & _
                get_result_from_formula(msfg1, GetGlobalConstantValue("Net Tax", "")) & "#" & _
                get_result_from_formula(msfg1, GetGlobalConstantValue("Net tax payable", ""))
            LockIdentityUpdated = 1
        Else
            msfg1.TextMatrix(5, 20) = msfg1.TextMatrix(5, 20) & _
                pcname() + "#" + VB.Format(Now, "dd-MMM-yyyy") + "#" + VB.Format(Now, "hh:mm:ss tt") + "#version conversion done#" & _
                get_result_from_formula(msfg1, GetGlobalConstantValue("Gross Total Income", "")) & "#" & _
                get_result_from_formula(msfg1, GetGlobalConstantValue("Net Tax", "")) & "#" & _
                get_result_from_formula(msfg1, GetGlobalConstantValue("Net tax payable", ""))
        End If

        ' batchno closes the entry as its eighth '#' field.
        msfg1.TextMatrix(5, 20) = msfg1.TextMatrix(5, 20) & "#" & batchno

        Exit Sub
Err_:
        msglog(Err.Description & Space(10) & "CreateNewTrackChangesRow", False, True)
    End Sub

    Private Sub MnuLockTrackChanges_Click()
        On Error GoTo Err_
        Dim tempstring As String
        Dim tempsplit() As String
        Dim i, Initialrow As Integer
        ' Cell (5,19) must be filled before a report is built; otherwise message 13 is shown and
        ' no grid is loaded.
        If Trim(msfg1.TextMatrix(5, 19)) = "" Then Call MsgWelrezo("13", "", "", "") : Exit Sub
        ' A new control-array grid is loaded as scratch space; it is unloaded both after the
        ' export and in the error handler.
        Initialrow = MsfgInter.UBound + 1
        MsfgInter.Load(Initialrow)
        MsfgInter.Item(Initialrow).Name = getArrayGridname(MsfgInter.Item(Initialrow).Name, Initialrow)
        MsfgInter.Item(Initialrow).Rows = 0
        MsfgInter.Item(Initialrow).Cols = 7
        With MsfgInter.Item(Initialrow)
            If Trim(msfg1.TextMatrix(5, 21)) <> "" Then
                ' Column 21 holds one '#'-separated record: pc name, date and time, then Gross
                ' Total Income, Net Tax and Net tax payable in fields 3 to 5.
                tempsplit = Split(msfg1.TextMatrix(5, 21), "#")
                If msfg1.TextMatrix(5, 21) = "" Then i = -1 Else i = UBound(tempsplit)
                tempstring = "The file was finalised on " & tempsplit(1) & " at " & tempsplit(2) & " in Pc Name '" & tempsplit(0) & "'. The important data in the file at the time of finalising the file are shown below"
                .additem("")
                .TextMatrix(.Rows - 1, 0) = tempstring

                .additem("")
                .TextMatrix(.Rows - 1, 1) = "Gross Total Income = " & tempsplit(3)
                .additem("")
                .TextMatrix(.Rows - 1, 1) = "Net Tax = " & tempsplit(4)
                .additem("")
                .TextMatrix(.Rows - 1, 1) = "Net tax payable = " & tempsplit(5)

            End If
            Dim ISedited As Boolean
            If Trim(msfg1.TextMatrix(5, 20)) <> "" Then

                ' '^' appears only after old entries were dropped, and it decides whether the
                ' 20-entry note is added.
                If InStr(1, msfg1.TextMatrix(5, 20), "^") > 0 Then ISedited = True
                .additem("")
                .additem("File was edited after finalising. The list of changes done to the file are as follows.")
                .additem("")
                ' When the four finalisation rows come first, this header is grid row 6, which
                ' becomes the Excel row 7 bolded below.
                .TextMatrix(.Rows - 1, 0) = "Pc Name"
                .TextMatrix(.Rows - 1, 1) = "File Open date"
                .TextMatrix(.Rows - 1, 2) = "File Open Time"
                .TextMatrix(.Rows - 1, 3) = "Last saved time"
                .TextMatrix(.Rows - 1, 4) = "Gross Total Income"
                .TextMatrix(.Rows - 1, 5) = "Net Tax"
                .TextMatrix(.Rows - 1, 6) = "Net tax payable"

                ' Each '$' entry becomes one row. Turning '#' into tabs lets AddItem spread the
                ' fields across columns, so the empty fourth field or the conversion note falls
                ' under 'Last saved time'.
                tempsplit = Split(Replace(msfg1.TextMatrix(5, 20), "^", ""), "$")
                If msfg1.TextMatrix(5, 20) = "" Then i = -1 Else i = UBound(tempsplit)
                For j = LBound(tempsplit) To i
                    .additem(Replace(tempsplit(j), "#", Chr(9)))
                Next
                .additem("")
                If ISedited = True Then .additem("Note: Only recent 20 list of changes are noted.")

            Else
                .additem("")
                .additem("No editing was done after finalising. Therefore, list of changes does not exist.")
            End If

        End With
        Dim excelObj As Object = Nothing
        ' Excel is driven late-bound through Object, so member calls below are resolved at run
        ' time.
        CreateExcelappObject(excelObj)

        excelObj.Workbooks.add()
        Dim MoWOrkbook As Object = excelObj.Workbooks(1)
        Dim MoWorksheet As Object = MoWOrkbook.Worksheets(1)

        ' Every cell is formatted as text so grid values are copied as written; blank grid cells
        ' are skipped in the loop.
        MoWorksheet.Cells.NumberFormat = "@"
        MoWorksheet.Cells.Font.Name = "Times New Roman"
        MoWorksheet.Cells.Font.Size = 11

        MoWorksheet.Cells(, 1).columnwidth = 10
        MoWorksheet.Cells(, 2).columnwidth = 15
        MoWorksheet.Cells(, 3).columnwidth = 15
        MoWorksheet.Cells(, 4).columnwidth = 15
        MoWorksheet.Cells(, 5).columnwidth = 15
        MoWorksheet.Cells(, 6).columnwidth = 15
        MoWorksheet.Cells(, 7).columnwidth = 15
        With MsfgInter.Item(Initialrow)

            For i = 0 To .Rows - 1
                For j = 0 To .Cols - 1
                    If Trim(.TextMatrix(i, j)) <> "" Then MoWorksheet.Cells(i + 1, j + 1).value = .TextMatrix(i, j)
                Next
            Next
        End With

        MoWorksheet.Cells(7, 1).Font.Bold = True
        MoWorksheet.Cells(7, 2).Font.Bold = True
        MoWorksheet.Cells(7, 3).Font.Bold = True
        MoWorksheet.Cells(7, 4).Font.Bold = True
        MoWorksheet.Cells(7, 5).Font.Bold = True
        MoWorksheet.Cells(7, 6).Font.Bold = True
        MoWorksheet.Cells(7, 7).Font.Bold = True
        ' E8:G27 covers the three amount columns of up to 20 history rows below the header.
        ' Writing Value back onto itself makes Excel re-read the text under the new number format.
        MoWorksheet.Range("E8:G27").NumberFormat = "#,##0"
        MoWorksheet.Range("E8:G27").Value = MoWorksheet.Range("E8:G27").Value

        ' The workbook is left open and visible; nothing is saved here.
        excelObj.Visible = True

        MsfgInter.Unload(Initialrow)
        Exit Sub
Err_:
        msglog(Err.Description & Space(10) & "MnuLockTrackChanges_Click", False, True)
        MsfgInter.Unload(Initialrow)
    End Sub

    Public Sub mnuMiscSub_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnumiscsub.Click
        Dim Index As Integer = mnumiscsub.GetIndex(eventSender)

        On Error GoTo Err_

        ' Items are told apart by Tag, not by index. Each known tag reuses mnusubviews_Click at
        ' the index whose entry matches the given name, and other tags do nothing.
        Select Case UCase(Trim(mnumiscsub(Index).Tag))
            Case "WEALTHTAX"
                mnusubviews_Click(menu_index(MDIItax.mnusubviews, "WEALTH"))
            Case "CREATEBILLS"
                mnusubviews_Click(menu_index(MDIItax.mnusubviews, "BILL DETAILS"))
        End Select

        Exit Sub
Err_:
        msglog(Err.Description & Space(10) & "mnumiscsub_Click", False, True)
    End Sub

#End Region
End Class
