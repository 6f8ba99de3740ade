' Reads line items from an Excel workbook into one delimited string for import. If validating the
' clipboard copy yields no workbook path, it shows the import dialog and validates again,
' returning True with import_data "CANCEL" if there is still no path or validation fails. Once the
' workbook is bound, it may copy it to a timestamped "_Errors_" file and reopen that copy. It then
' appends one block per qualifying sheet, with errors logged through msglog.
Option Strict Off
Option Explicit On
Partial Friend Class frmfbt
	Inherits System.Windows.Forms.Form

    Function GSTExcelImportNew_Init(ByRef xlapp As Object, ByRef xlWB As Object, ByRef import_data As String, Optional ByRef OverWrite As Boolean = False, Optional ByRef OverwriteMessageStr As String = "", Optional ByRef ImportCategory As String = "", Optional ByRef newErrorXL_set As Boolean = False) As Boolean
        On Error GoTo ErrorHandler
        Dim Alreadypasted, beingprocessed As Boolean
        Dim tallyDataFound As Byte
        Dim yr_text, y4 As String
        yr_text = ""
        Dim xlws As Object
        Dim objFSO3 As New Scripting.FileSystemObject
        Dim xlsheet As Object
        Dim x, z, x1 As String
        newErrorXL_set = False
        x = ""
        Dim cnt_emptyCells, temp_cnt_emptyCells As Int32
        Dim lnItm As String
        Dim limitemp, i As Integer

        xlsheet = Nothing
        ' Stays False on early exits; a cancel is told apart from a failure by True together with
        ' "CANCEL".
        GSTExcelImportNew_Init = False

        cnt_emptyCells = 0 : temp_cnt_emptyCells = 0
        ' ValidateExcelCopyForImport fills x and yr_text by reference, and its trimmed result is
        ' used as the workbook path passed to SetXlObjects.
        y4 = Trim(ValidateExcelCopyForImport(x, cnt_emptyCells, temp_cnt_emptyCells, yr_text))
        ' The dialog opens only when no path was found and the clipboard text does not start with
        ' "»", the marker this function writes at the start of each sheet block.
        If y4 = "" And Not Mid(ClipBoardText("GSTExcelImportNew_Init", 0, 0), 1, 1) = "»" Then
            frmExcelImport.Tag = "ITR_BSPL_XLIMPORT"

            If ClipBoardText("ITRExcelImportNew_Init", 0, 0) = "??" Then MsgWelrezo("1337", "", "", "")
            frmExcelImport.ShowDialog(MDIItax)
            If Not IsFormLoaded("frmExcelImport", "") Then frmExcelImport.Dispose()
            Call after_frmExcelImport_close_process()

            ' Counters are reset so the second validation starts from zero, not from the first
            ' pass's totals.
            cnt_emptyCells = 0 : temp_cnt_emptyCells = 0
            y4 = Trim(ValidateExcelCopyForImport(x, cnt_emptyCells, temp_cnt_emptyCells, yr_text))
            ' Clearing the clipboard once it holds the path marker keeps that content from being
            ' read again as a path.
            If InStr(1, ClipBoardText("GSTExcelImportNew_Init", 0, 0), "±XLPATH±", CompareMethod.Text) > 0 Then My.Computer.Clipboard.Clear()
            If y4 = "" Then
                import_data = "CANCEL"
                GSTExcelImportNew_Init = True
                Exit Function
            End If
            ' This flag is passed to validation and gates the sales-sheet macro check below.
            beingprocessed = True
        End If

        If y4 <> "" Then
            If SetXlObjects("±XLPATH±" + y4 + "±XLPATH±", xlapp, xlWB, False, False) = False Then Exit Function

            Alreadypasted = True
            If Not ValidateGSTDataEntry_Xl(xlapp, xlWB, "D", beingprocessed, OverWrite, OverwriteMessageStr) Then
                Alreadypasted = False
            ElseIf beingprocessed And IsTallyImport = 1 Then
                ' Runs a macro inside the workbook through Application.Run; a False result leads
                ' to the "CANCEL" exit.
                If xlapp.Run("'" & xlWB.Name & "'!validate_SalesSheet") = False Then
                    MsgBoxvb6("In 'Sales' sheet, either 'State of Supply' / 'Tax Rate' is not filled or wrong 'Tax rate' is filled for some rows having details of Supply to unregistered person (B2C others). Such rows are highlighted in 'Pale Yellow' colour." & vbCrLf & _
                              vbCrLf & _
                              "Please do necessary corrections and then import the data to software.", vbInformation, "Welrezo GST")
                    Alreadypasted = False
                End If
            End If
            If Not Alreadypasted Then
                import_data = "CANCEL"
                GSTExcelImportNew_Init = True
                Exit Function
            End If

            If IsTallyImport = 0 Then
                If objFSO3.FolderExists(xlWB.path) Then
                    ' For "Sales.xlsx", x1 becomes "Sales" and z ".xlsx"; an existing "_Errors_"
                    ' suffix is cut so suffixes do not stack on a reopened copy.
                    x1 = Mid$(xlWB.Name, 1, InStrRev(xlWB.Name, ".") - 1)
                    z = Mid$(xlWB.Name, InStrRev(xlWB.Name, "."))
                    If InStr(1, x1, "_Errors_") > 0 Then x1 = Mid$(x1, 1, InStr(1, x1, "_Errors_") - 1)
                    x1 = xlWB.path & "\" & x1 & "_Errors_" & Format(Now, "ddMMMyyyy_HH-mm-ss") & z
                    DeleteFileNew(x1, "SetXlObjects", "")
                    CopyFileNew(xlWB.path & "\" & xlWB.Name, x1, True, "SetXlObjects", 0)
                    xlapp.visible = False
                    ' xlWB is ByRef, so the caller ends up holding the copy, not the original.
                    xlWB = xlapp.Workbooks.open(Trim(x1))

                    xlWB.Application.WindowState = -4140
                    xlapp.visible = True

                    ' Writes a marker into J1 of the INTER sheet so the copy can be recognised.
                    If XlSheetExists(xlsheet, xlWB, "INTER", True) Then xlsheet.Cells(1, 10).value = "$%GSTERROREXCEL$%"
                    newErrorXL_set = True
                    xlsheet = Nothing
                End If
            End If

            If ImportCategory <> "" Then
                ' On mismatch the caller gets the workbook's INTER H1 value back in
                ' ImportCategory, and the function returns False.
                If Trim(CStr(xlWB.Worksheets("INTER").Cells(1, 8).value)) <> ImportCategory Then ImportCategory = xlWB.Worksheets("INTER").Cells(1, 8).value : Exit Function
            End If

            For Each xlws In xlWB.Worksheets
                If GST_Software = 1 And (IsTallyImport = 1 Or IsTallyImport = 2 Or IsTallyImport = 3) Then
                    If Trim(xlws.Cells(1, 11).value) <> "" Then tallyDataFound = 1
                End If

                ' And binds tighter than Or: a sheet qualifies by codename or yr_text "YES", and
                ' A1 must be "GST" under GST_Software 1, or "3CEB" under the other settings.
                If (UCase(Trim(xlws.codename)) = UCase(Trim(x)) Or UCase(Trim(yr_text)) = "YES") _
                    And (GST_Software = 0 And InStr(1, "," & Trim("3CEB") & ",", "," & Trim(xlws.Cells(1, 1).value) & ",", CompareMethod.Text) > 0 And special_sw_name = "92E" And ay_First_part >= 2020 _
                    Or GST_Software = 1 And InStr(1, "," & Trim("GST") & ",", "," & Trim(xlws.Cells(1, 1).value) & ",", CompareMethod.Text) > 0) Then

                    lnItm = ""

                    limitemp = xlws.UsedRange.rows.count
                    For i = 8 To limitemp ' for all rows
                        If Trim(xlws.Range("B" & i).value) <> "" Then
                            ' Each non-blank column B row from row 8 adds B¥D¬C and a tab.
                            lnItm = lnItm & xlws.Range("B" & i).value & "¥" & xlws.Range("D" & i).value & "¬" & xlws.Range("C" & i).value & vbTab
                        End If
                    Next

                    ' With C1 "X", B1 "Y", A1 "Z" and row 8 values B "1", D "2", C "3", the block
                    ' is "»X«YâZà1¥2¬3" plus a tab.
                    lnItm = "»" & xlws.Range("C1").value & "«" & xlws.Range("B1").value & "â" & xlws.Range("A1").value & "à" & lnItm
                    import_data = import_data & lnItm

                    GSTExcelImportNew_Init = True
                End If
            Next

            ' The workbook is saved only when a sheet's K1 held data during a tally import.
            If GSTExcelImportNew_Init And tallyDataFound = 1 Then
                If xlWB.Saved = False Then
                    xlWB.save()
                End If
            End If
        End If

        Exit Function
ErrorHandler:
        xlsheet = Nothing
        msglog(Err.Description & Space(10) & "GSTExcelImportNew_Init", False, True)
    End Function
End Class
