' Builds and runs an editable grid form for assessee records, where fixed header rows describe
' each column and data rows mirror records in rsmaster. SetGridForAdvancetaxPanner lays out
' columns from the metadata rows in msfgMISDetail and builds the field list in fldstr.
' setGridColwidth then styles the header rows, and ColorNoneditableAdvanceTaxCells shades cells
' that cannot be edited. A double-click opens the text editor over a cell through placetxt and
' records that cell in prerow/precol. txt_to_grid later validates that text, writes it into the
' grid and saves the row through updatetodb, which first recomputes formula cells when menuType is
' 1. Closing the form runs the same commit, and a failed validation cancels the close.
#Region "Imports"

Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports System.Runtime.InteropServices

#End Region

Partial Friend Class frmextra
	Inherits System.Windows.Forms.Form
	
#Region "Function"

    ''' <summary>
    ''' Returns True when there is nothing to commit or the commit succeeds, and False only when
    ''' validation rejects the text. A runtime error jumps to the handler with the result still
    ''' True, so callers such as FormClosing and DblClick carry on after an error.
    ''' </summary>
    Private Function txt_to_grid() As Boolean

        Dim val_str As String
        txt_to_grid = True
        On Error GoTo e_handler
        pictooltip.Visible = False
        lbltooltip.Visible = False

        If (prerow > MSFGextra.Rows - 1 And prerow < RecordStartRow) Then Return True

        ' Only a visible editor holds pending text; when it is hidden the function returns True
        ' without touching the grid or the database.
        If txtextra.Visible = True Then

            Dim ok As Byte
            ok = 1
            ' The validation code for the edited column comes from the hidden header row 4, which
            ' SetGridForAdvancetaxPanner fills in.
            val_str = validation(precol)
            If menuType = 2 Then
                If Not entry_validity((txtextra.Text), val_str) Then
                    ok = 0
                End If
            Else
                ' Blank text skips the special validations entirely, so clearing a cell is always
                ' accepted outside menuType 2.
                isdt = Trim(txtextra.Text)
                If isdt <> "" Then
                    msg = special_lostfocus_validations(MSFGextra, txtextra.Text, _
                                    val_str, True, False, isdt, 1, False)
                    If Trim(msg) <> "" Then
                        ok = 0
                    End If
                End If
            End If
            If ok = 1 Then
                If menuType = 1 Then 'work for advance tax pannar
                    ' A result of 2 from checkCellEditable marks this cell for tracking. Its
                    ' column name is appended to the row's ADTaxIOCols cell between `IO` markers,
                    ' e.g. blank, then "`IO`", then "`IO`TAX`IO`", and a later edit of INT gives
                    ' "`IO`TAX`IO`INT`IO`".
                    If checkCellEditable(prerow, precol, False) = 2 Then
                        If Trim(MSFGextra.get_TextMatrix(prerow, ADTaxIOColsNo)) = "" Then
                            MSFGextra.set_TextMatrix(prerow, ADTaxIOColsNo, "`IO`")
                        End If
                        MSFGextra.set_TextMatrix(prerow, ADTaxIOColsNo, MSFGextra.get_TextMatrix(prerow, ADTaxIOColsNo) & MSFGextra.get_TextMatrix(0, precol) & "`IO`")
                    End If
                End If
                ' The text is written to the grid only when the editor still sits on the cell it
                ' was opened for, crow/ccol matching prerow/precol.
                If prerow = crow And precol = ccol Then
                    txtextra.Text = isdt
                    MSFGextra.set_TextMatrix(prerow, precol, Trim(txtextra.Text))
                End If
                ' The flag is raised only while the editor is hidden, so that leave handling can
                ' tell this hide apart from the user leaving the textbox.
                avoid_txtextra_leave = True
                txtextra.Visible = False
                avoid_txtextra_leave = False
                ' Column 0 of the row holds the record key, which updatetodb uses to find the
                ' matching rsmaster record.
                updatetodb(MSFGextra.get_TextMatrix(prerow, 0), prerow)
            Else
                ' On failure the grid cursor goes back to the edited cell and all the editor text
                ' is selected, so the user can retype it at once.
                MSFGextra.Row = prerow
                MSFGextra.Col = precol
                MsgBoxvb6(msg, MsgBoxStyle.Information, ProductTitle)
                txtextra.Focus()
                txtextra.SelectionStart = 0
                txtextra.SelectionLength = Len(txtextra.Text)
                Return False
            End If
        End If
        Exit Function
e_handler:
        avoid_txtextra_leave = False
        msglog(Err.Description & Space(10) & "txt_to_grid", False, True)
        Exit Function
    End Function

    ''' <summary>
    ''' Copies one grid row into the rsmaster record whose AssesseeKey equals key. Grid column n is
    ''' written to recordset field n, so the grid columns must stay in the same order as the fields
    ''' selected through fldstr.
    ''' </summary>
    Private Sub updatetodb(ByRef key As String, ByRef rw As Integer)

        On Error GoTo e_handler
        Dim col As Integer
        If menuType = 1 Then 'work for advance tax pannar
            ' Formula cells are recomputed before the copy, so derived values are saved together
            ' with the edited cell.
            ExecuteNonEditableCellFormula(rw)
        End If
        ' The search always starts from the first record; if no record matches, EOF is set and
        ' nothing is written.
        rsmaster.MoveFirst()
        rsmaster.Find("AssesseeKey='" & key & "'", , ADODB.SearchDirectionEnum.adSearchForward)
        If Not rsmaster.EOF Then
            ' The loop starts at field 3, so the first three fields are never overwritten from the
            ' grid.
            For col = 3 To rsmaster.Fields.Count - 1
                If UCase(rsmaster.Fields(col).Name) = "DATE_TIME" And menuType = 1 Then
                    rsmaster.Fields("Date_Time").Value = Format(Now, "dd-MMM-yyyy HH:mm:ss")
                Else
                    If Trim(MSFGextra.get_TextMatrix(rw, col)) <> "" Then
                        rsmaster.Fields(col).Value = Trim(MSFGextra.get_TextMatrix(rw, col))
                    Else
                        ' An empty cell becomes DBNull only for menuType 1 on databases with bit 1
                        ' of DatabaseType set; in every other case a single space is stored.
                        If menuType = 1 And (DatabaseType And 1) = 1 Then
                            rsmaster.Fields(col).Value = System.DBNull.Value
                        Else
                            rsmaster.Fields(col).Value = " "
                        End If
                    End If
                End If
            Next
            rsmaster.Update()
            If menuType = 1 And Not ((DatabaseType And 1) = 1) Then
                ' The log table name takes the 4th and 9th characters of AssYear. For an AssYear
                ' such as 2023-2024 this gives "MIS34".
                SaveMisUpdationINUpdationLog("MIS" & Mid(AssYear, 4, 1) & Mid(AssYear, 9, 1), key, "UPDATE", "MISUpdate[AdvPlnr]", False, False)
            End If
        End If
        Exit Sub
e_handler:
        msglog(Err.Description & Space(10) & "updatetodb", False, True)
    End Sub

    ''' <summary>
    ''' Paints every data row of one column with the grid background colour, then leaves the cursor
    ''' on the first data row. The current Row and Col are moved as a side effect.
    ''' </summary>
    Private Sub ColorNoNEditableColumn(ByRef colnum As Integer)
        On Error GoTo e_handler
        Dim TempRow As Integer
        For TempRow = MSFGextra.FixedRows To MSFGextra.Rows - 1
            MSFGextra.Row = TempRow
            MSFGextra.Col = colnum
            MSFGextra.CellBackColor = System.Drawing.ColorTranslator.FromOle(gridbkcolor)
        Next
        MSFGextra.Row = MSFGextra.FixedRows
        Exit Sub
e_handler:
        msglog(Err.Description & Space(10) & "ColorNoNEditableColumn", False, True)
    End Sub

#End Region

#Region "Form Events"

    ''' <summary>
    ''' Acts once per load: frmextra_loadcompleted is consumed and reset, and AvoidMainActv blocks
    ''' any repeat. An advance-tax grid with no data rows below the header band closes itself right
    ''' away.
    ''' </summary>
    Private Sub frmextra_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated

        Dim FormActivated_Error As Boolean
        On Error GoTo e_handler

        If AvoidfrmActivated = 1 Then
            Exit Sub
        End If
        If frmextra_loadcompleted = 0 Then Exit Sub
        frmextra_loadcompleted = 0

        If AvoidMainActv = 1 Then Exit Sub
        AvoidMainActv = 1
        If menuType = 1 And MSFGextra.Rows <= RecordStartRow Then
            FormActivated_Error = True
            ' form_closed_in_code tells FormClosing that this close was started by code. The error
            ' path resets it only if the close had already begun.
            form_closed_in_code = True
            AvoidfrmActivated = 1
            If Not Me.IsHandleCreated Then
                Me.Select()
            End If
            AvoidfrmActivated = 0
            Me.Close()
            FormActivated_Error = False
        End If
        Exit Sub
e_handler:
        msglog(Err.Description & Space(10) & "Form_Activate", False, True)
        If FormActivated_Error = True Then
            form_closed_in_code = False
        End If
    End Sub

    ''' <summary>
    ''' Before the form may close, the pending edit is committed through txt_to_grid. A rejected
    ''' edit sets Cancel, which keeps the form open.
    ''' </summary>
    Private Sub frmextra_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim Cancel As Boolean = eventArgs.Cancel
        Dim UnloadMode As System.Windows.Forms.CloseReason = eventArgs.CloseReason
        Dim Formclosed As Boolean
        On Error GoTo e_handler
        Formclosed = False
        If form_closed_in_code = True Then
            Formclosed = True
            form_closed_in_code = False
        End If
        If txt_to_grid() = False Then
            Cancel = True
        Else
            ' For menuType 1 on non-temporary data with DatabaseType bit 1 clear, the shared MIS
            ' data is refreshed twice, with the third flag False and then True. Each refresh is
            ' skipped while ISCommonMISBusy reports that variant as busy.
            If menuType = 1 And isTempDP = 0 Then
                If Not ((DatabaseType And 1) = 1) Then
                    If Not ISCommonMISBusy(data_folder_path, False) Then
                        UpdateDatapathMisData(True, False, False, False) 'AdvanceTaxPlaner
                    End If
                    If Not ISCommonMISBusy(data_folder_path, True) Then
                        UpdateDatapathMisData(True, False, True, False) 'AdvanceTaxPlaner
                    End If
                End If
            End If
        End If
        eventArgs.Cancel = Cancel
        Exit Sub
e_handler:
        msglog(Err.Description & Space(10) & "Form_QueryUnload", False, True)
        eventArgs.Cancel = Cancel
        If Formclosed = True Then
            form_closed_in_code = False
        End If
    End Sub

#End Region

#Region "Grid Events"

    ''' <summary>
    ''' Double-clicking a data cell first commits any open edit, then opens the editor on the new
    ''' cell. Header rows, the PAN column in menuType 2, and cells that checkCellEditable reports as
    ''' 1 in menuType 1 are ignored.
    ''' </summary>
    Private Sub MSFGextra_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MSFGextra.DblClick
        On Error GoTo e_handler
        If MSFGextra.Row < RecordStartRow Then Exit Sub
        If menuType = 2 Then
            If MSFGextra.Col = getcolnum("PAN", MSFGextra, 0, "", False) Then Exit Sub
        Else
            If menuType = 1 Then
                If checkCellEditable((MSFGextra.Row), (MSFGextra.Col), True) = 1 Then Exit Sub
            End If
        End If
        If txt_to_grid() = False Then
            Exit Sub
        Else
            placetxt((MSFGextra.Row), (MSFGextra.Col))
        End If
        ' The position in crow/ccol is recorded as the cell being edited, so the next txt_to_grid
        ' call commits to it.
        precol = ccol
        prerow = crow
        Exit Sub
e_handler:
        msglog(Err.Description & Space(10) & "MSFGextra_DblClick", False, True)
    End Sub

    ''' <summary>
    ''' Each metadata row in msfgMISDetail that has a column order, and whose year range admits the
    ''' current year, becomes one grid column. Its settings go into header rows 0 to 6: name,
    ''' formula, Excel width, editability, validation, year band and caption.
    ''' </summary>
    Private Sub SetGridForAdvancetaxPanner()
        On Error GoTo e_handler
        Dim TempCol, CurrYear, TempRow, CountOfcol As Integer
        Dim YNBcol, Interfacecol, Formulacol, Categorycol As Integer
        Dim ValidationCol, ZeroReplacecol As Integer
        Dim GColWidth, XlColwidth As Integer
        Dim YearSelectioncol As Integer
        Dim ColSelected As Byte
        MSFGextra.Clear()
        ' Rows is raised to 8 before FixedRows is set to 7, so that the fixed rows stay fewer than
        ' the total rows. Cutting back to 7 then leaves a grid with no data rows.
        MSFGextra.Rows = 8
        RecordStartRow = 7
        MSFGextra.FixedRows = 7
        MSFGextra.Rows = RecordStartRow
        Categorycol = getcolnum("ADTAXCATEGORY", msfgMISDetail, 0, "", False)
        YNBcol = getcolnum("ADTAXCOLORDER", msfgMISDetail, 0, "", False)
        Formulacol = getcolnum("ADTAXFORMULA", msfgMISDetail, 0, "", False)
        Interfacecol = getcolnum("INTERFACENAME", msfgMISDetail, 0, "", False)
        ZeroReplacecol = getcolnum("ZEROREPLACE", msfgMISDetail, 0, "", False)
        ValidationCol = getcolnum("VALIDATION", msfgMISDetail, 0, "", False)
        GColWidth = getcolnum("GridColumnwidth", msfgMISDetail, 0, "", False)
        XlColwidth = getcolnum("XLColumnwidth", msfgMISDetail, 0, "", False)
        YearSelectioncol = getcolnum("AdTaxEditable", msfgMISDetail, 0, "", False)

        'Sort grid velu on YNBcol
        msfgMISDetail.Col = YNBcol
        msfgMISDetail.Row = 1
        msfgMISDetail.RowSel = msfgMISDetail.Rows - 1
        ' Sorting the metadata rows numerically on ADTAXCOLORDER sets the left-to-right order of
        ' the grid columns and of the fields in fldstr.
        msfgMISDetail.Sort = wingridCAERPV1.FlexSortConstants.flexSortNumericAscending

        MSFGextra.Cols = 1
        MSFGextra.set_TextMatrix(0, 0, msfgMISDetail.get_TextMatrix(0, 0))
        ' Column 0 keeps the key field with zero width, so updatetodb can read the key while the
        ' user never sees it.
        MSFGextra.set_ColWidth(0, 0) 'for hide update column
        CurrYear = ay_First_part

        fldstr = msfgMISDetail.get_TextMatrix(0, 0) 'comma seprated values 
        For TempRow = 1 To msfgMISDetail.Rows - 1
            If msfgMISDetail.get_TextMatrix(TempRow, YNBcol) <> "" Then
                ColSelected = 1
                'check min and max year for coulmn 
                If msfgMISDetail.get_TextMatrix(TempRow, ZeroReplacecol) <> "" Then
                    ' The ZEROREPLACE value is used as a year range here. Columns outside it are
                    ' left out of both the grid and the field list.
                    If Not YearRangeValied(CurrYear, msfgMISDetail.get_TextMatrix(TempRow, ZeroReplacecol)) Then
                        ColSelected = 0
                    End If
                End If

                If ColSelected = 1 Then
                    MSFGextra.Cols = MSFGextra.Cols + 1
                    If UCase(msfgMISDetail.get_TextMatrix(TempRow, 0)) = "NAME" Then

                        If (DatabaseType And 1) = 1 Then
                            fldstr = fldstr & "," & msfgMISDetail.get_TextMatrix(TempRow, 0)
                        Else
                            ' On databases without bit 1 set, NAME is selected as strconv(NAME,3),
                            ' which is proper case, and aliased back to NAME so the column keeps
                            ' its header.
                            fldstr = fldstr & ",strconv(" & msfgMISDetail.get_TextMatrix(TempRow, 0) & ",3) as " & msfgMISDetail.get_TextMatrix(TempRow, 0) 'for all desktop database
                        End If

                    Else
                        fldstr = fldstr & "," & msfgMISDetail.get_TextMatrix(TempRow, 0)
                    End If

                    MSFGextra.set_TextMatrix(0, MSFGextra.Cols - 1, msfgMISDetail.get_TextMatrix(TempRow, 0))
                    MSFGextra.set_TextMatrix(1, MSFGextra.Cols - 1, msfgMISDetail.get_TextMatrix(TempRow, Formulacol))
                    MSFGextra.set_TextMatrix(2, MSFGextra.Cols - 1, Trim(msfgMISDetail.get_TextMatrix(TempRow, XlColwidth)))
                    MSFGextra.set_TextMatrix(3, MSFGextra.Cols - 1, Trim(msfgMISDetail.get_TextMatrix(TempRow, YearSelectioncol)))
                    If UCase(Trim(msfgMISDetail.get_TextMatrix(TempRow, Categorycol))) = "CURRENT YEAR" Then
                        ' For an AssYear such as 2023-2024, a current-year column gets the band
                        ' label 2024-2025, while a previous-year column shows AssYear itself.
                        MSFGextra.set_TextMatrix(5, MSFGextra.Cols - 1, Mid(AssYear, 6, 4) & "-" & Val(Mid(AssYear, 6, 4)) + 1)
                    Else
                        If UCase(Trim(msfgMISDetail.get_TextMatrix(TempRow, Categorycol))) = "PREVIOUS YEAR" Then
                            MSFGextra.set_TextMatrix(5, MSFGextra.Cols - 1, AssYear)
                        End If
                    End If
                    MSFGextra.set_ColWidth(MSFGextra.Cols - 1, CInt(Val(msfgMISDetail.get_TextMatrix(TempRow, GColWidth))))

                    If Trim(msfgMISDetail.get_TextMatrix(TempRow, Interfacecol)) <> "" Then
                        MSFGextra.set_TextMatrix(6, MSFGextra.Cols - 1, msfgMISDetail.get_TextMatrix(TempRow, Interfacecol))
                    Else
                        ' Without an interface name, the caption comes from the field name: "__"
                        ' becomes "/" first, then "_" becomes a space, e.g. Tax__Interest_Due
                        ' becomes Tax/Interest Due.
                        MSFGextra.set_TextMatrix(6, MSFGextra.Cols - 1, Replace(Replace(MSFGextra.get_TextMatrix(0, MSFGextra.Cols - 1), "__", "/"), "_", " "))
                    End If
                    ' Validation codes starting with N or B are right-aligned, and
                    ' ReplaceFormulaHeadwithValue strips commas from their values.
                    If UCase(Mid(Trim(msfgMISDetail.get_TextMatrix(TempRow, ValidationCol)), 1, 1)) = "N" Or UCase(Mid(Trim(msfgMISDetail.get_TextMatrix(TempRow, ValidationCol)), 1, 1)) = "B" Then
                        MSFGextra.set_ColAlignment(MSFGextra.Cols - 1, wingridCAERPV1.FlexAlignmentConstants.flexAlignRightCenter)
                    Else
                        MSFGextra.set_ColAlignment(MSFGextra.Cols - 1, wingridCAERPV1.FlexAlignmentConstants.flexAlignLeftCenter)
                    End If
                    MSFGextra.set_TextMatrix(4, MSFGextra.Cols - 1, UCase(Trim(msfgMISDetail.get_TextMatrix(TempRow, ValidationCol))))
                End If
            End If
        Next
        MSFGextra.Font = VB6.FontChangeName(MSFGextra.Font, "Arial")
        MSFGextra.Font = VB6.FontChangeSize(MSFGextra.Font, 9)
        setGridColwidth()
        cn = True
        setgrid("")
        cn = False
        ' The IO tracking column can only be looked up after its header has been written into row
        ' 0.
        ADTaxIOColsNo = getcolnum("ADTaxIOCols", MSFGextra, 0, "", False)
        Exit Sub
e_handler:
        msglog(Err.Description & Space(10) & "SetGridForAdvancetaxPanner", False, True)
    End Sub

    ''' <summary>
    ''' Recomputes every formula column of one row. The formula text comes from header row 1, and
    ''' the result overwrites the cell. Any nonzero value from checkCellEditable counts as True
    ''' here.
    ''' </summary>
    Private Sub ExecuteNonEditableCellFormula(ByVal valRow As Integer)
        On Error GoTo e_handler
        Dim temp_frml As String
        Dim TempCol As Integer
        For TempCol = MSFGextra.FixedCols To MSFGextra.Cols - 1
            temp_frml = ""
            If MSFGextra.get_TextMatrix(1, TempCol) <> "" Then
                If checkCellEditable(valRow, TempCol, False) Then
                    temp_frml = ReplaceFormulaHeadwithValue(valRow, Trim(MSFGextra.get_TextMatrix(1, TempCol)))
                    ' Any double minus left after substitution is removed before the formula is
                    ' evaluated.
                    temp_frml = Replace(temp_frml, "--", "")
                    frow = 0
                    temp_frml = ProcessFromulaAndGetResult(MSFGextra, temp_frml)
                    MSFGextra.set_TextMatrix(valRow, TempCol, temp_frml)
                End If
            End If
        Next
        Exit Sub
e_handler:
        msglog(Err.Description & Space(10) & "ExecuteNonEditableCellFormula", False, True)
    End Sub

    ''' <summary>
    ''' Replaces each [MIS(field)] reference with the trimmed value of the matching column in
    ''' valRow; header names are compared without regard to case. A reference to an unknown field
    ''' becomes empty text. For example, "[MIS(TAX)]*2" with TAX holding 500 becomes "500*2". After
    ''' an error the function returns Nothing.
    ''' </summary>
    Private Function ReplaceFormulaHeadwithValue(ByVal valRow As String, ByVal code As String) As String
        On Error GoTo e_handler
        Dim Cod, srchstr, repstr As String
        Dim popstr2, res As String
        Dim endp As String
        Dim sttp, trll As Integer
        res = ""
        While InStr(1, code, "[MIS(", CompareMethod.Text) > 0
            res = ""
            sttp = InStr(1, code, "[MIS(", CompareMethod.Text) + Len("[MIS(")
            Cod = Mid(code, sttp)
            ' The field name runs up to the first ")", while the text resumes after the first ")]"
            ' found past the opening marker.
            Cod = Mid(Cod, 1, InStr(1, Cod, ")") - 1)
            endp = InStr(sttp, code, ")]") + 2
            For trll = 0 To MSFGextra.Cols - 1
                If UCase(Trim(MSFGextra.get_TextMatrix(0, trll))) = UCase(Cod) Then
                    res = Trim(MSFGextra.get_TextMatrix(valRow, trll))
                    If Mid(validation(trll), 1, 1) <> "N" And Mid(validation(trll), 1, 1) <> "B" Then
                    Else
                        res = val_clear_coma(res)
                    End If
                    Exit For
                End If
            Next trll
            ' sttp-6 is the length of the text before "[MIS(", so the whole reference, brackets
            ' included, is swapped for res.
            code = Mid(code, 1, sttp - (Len("[MIS(") + 1)) & res & Mid(code, endp)
        End While
        Return code
e_handler:
        msglog(Err.Description & Space(10) & "ReplaceFormulaHeadwithValue", False, True)
    End Function

    ''' <summary>
    ''' Hides header rows 0 to 4 by giving them zero height and keeps two visible bands: row 5, 400
    ''' high, merged so equal year labels join, and row 6, 1000 high, for captions. The first three
    ''' columns are fixed.
    ''' </summary>
    Private Sub setGridColwidth()
        On Error GoTo e_handler
        Dim TempCol As Integer
        Dim TempRow As Integer
        MSFGextra.FixedCols = 3
        For TempRow = 0 To RecordStartRow - 2
            MSFGextra.set_RowHeight(TempRow, 0)
        Next
        MSFGextra.MergeCells = wingridCAERPV1.FlexMergeCellsConstants.flexMergeRestrictRows
        MSFGextra.set_MergeRow(RecordStartRow - 2, True)
        MSFGextra.set_RowHeight(RecordStartRow - 2, 400)
        MSFGextra.set_RowHeight(RecordStartRow - 1, 1000)

        For TempCol = 0 To MSFGextra.Cols - 1
            MSFGextra.Col = TempCol
            MSFGextra.Row = RecordStartRow - 2
            MSFGextra.CellForeColor = System.Drawing.ColorTranslator.FromOle(&H800000)
            MSFGextra.CellFontName = "Verdana"
            MSFGextra.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignCenterCenter
            MSFGextra.CellFontSize = 10

            MSFGextra.Row = RecordStartRow - 1
            MSFGextra.CellForeColor = System.Drawing.ColorTranslator.FromOle(&H800000)
            MSFGextra.CellFontName = "Verdana"
            MSFGextra.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignLeftCenter
            MSFGextra.CellFontSize = 10
        Next
        MSFGextra.WordWrap = True

        Exit Sub
e_handler:
        msglog(Err.Description & Space(10) & "SetGridColWidth", False, True)
    End Sub

    ''' <summary>
    ''' Header row 3 controls editability for each visible column. "1" shades the whole column, "0"
    ''' leaves it editable, and any other text is treated as a formula that is evaluated for each
    ''' data row; a result of 1 shades just that cell.
    ''' </summary>
    Private Sub ColorNoneditableAdvanceTaxCells()
        On Error GoTo e_handler
        Dim TempCol, TempRow As Integer
        Dim temp_str As String
        Dim temp As Integer

        For TempCol = MSFGextra.FixedCols To MSFGextra.Cols - 1
            If MSFGextra.get_ColWidth(TempCol) > 0 Then
                temp_str = Trim(MSFGextra.get_TextMatrix(3, TempCol))
                If temp_str = "1" Then
                    ColorNoNEditableColumn(TempCol)
                Else
                    If temp_str <> "0" Then
                        MSFGextra.Col = TempCol
                        For TempRow = MSFGextra.FixedRows To MSFGextra.Rows - 1
                            temp_str = ReplaceFormulaHeadwithValue(TempRow, Trim(MSFGextra.get_TextMatrix(3, TempCol)))
                            frow = 0
                            temp_str = get_result_from_formula(MSFGextra, temp_str)
                            If (Val(temp_str) = 1) Then
                                MSFGextra.Row = TempRow
                                MSFGextra.CellBackColor = System.Drawing.ColorTranslator.FromOle(gridbkcolor)
                            End If
                        Next
                    End If
                End If
            End If
        Next
        ' All data rows are finally set to height 300, whatever shading was applied above.
        For TempRow = MSFGextra.FixedRows To MSFGextra.Rows - 1
            MSFGextra.set_RowHeight(TempRow, 300)
        Next
        Exit Sub
e_handler:
        msglog(Err.Description & Space(10) & "ColorNoneditableAdvanceTaxCells", False, True)
    End Sub

#End Region

End Class
