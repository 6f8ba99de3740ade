' Walks the grid from top to bottom. For each row whose column 20 holds a ±X±, ±AIS± or ±X26AS±
' sheet tag (±X26AS± only when ay_First_part is above 2023), it finds that worksheet, copies its
' data block through the clipboard and passes the text to PasteExcel_Click, which fills the grid
' from the row after the tag. When GST_Software is 1 and IsTallyImport is 1 to 3, template
' formulas are first rebuilt on the source sheet and on any sheet named in its K1. In that case a
' same-named sheet in obj_tempErrorWB may also receive the block and then serve as the source.
' Errors are gathered into ErrOcc and one closing message follows unless NoMsgOnErr is set. Excel
' events are off for the row walk and are switched back on before every return.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.Compatibility
Partial Module modFunction2

    ''' <summary>
    ''' Imports each grid row tagged with a sheet name in column 20 from the matching worksheet.
    ''' When an error workbook is given, a sheet of the same name there can act as the copy source.
    ''' copiedrowstart and copiedrowend are clamped in place, shformulaRange_reset grows across
    ''' calls, and ErrOcc reports paste and runtime errors.
    ''' </summary>
    Public Sub ImportFromExcel(ByRef xlapp As Object, ByRef xlWB As Object, ByRef Form1 As Object, ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef Prg1 As System.Windows.Forms.ProgressBar, ByRef txtinput As System.Windows.Forms.TextBox, ByRef txtdummy As System.Windows.Forms.TextBox, ByRef lstsalaryitems As WinListBox, Optional ByRef OverWrite As Boolean = False, Optional ByRef CopiedSheet As String = "", Optional ByRef copiedrowstart As Integer = 0, Optional ByRef copiedrowend As Integer = 0, Optional ByVal ITRdataentrySWrow As Integer = -1, Optional ByRef ImportStartRow As Integer = 0, Optional ByVal AllChildTablesImport As Boolean = False, Optional ByRef ErrOcc As Boolean = False, Optional ByVal NoMsgOnErr As Boolean = False, Optional ByRef TempGrdGSTN As Object = Nothing, Optional ByRef shformulaRange_reset As String = "", Optional ByRef obj_tempErrorWB As Object = Nothing)
        ' Every runtime error below jumps to L1 and ends the import without the closing message.
        ' This includes a Mid call given a negative length when a closing tag is missing.
        On Error GoTo L1
        Dim blnerrcrtd As Boolean
        Dim firstcolcharahn, firstcolitr, remarkcol, origincol As Integer
        Dim arrmernge() As String
        Dim iMerge As Integer
        Dim aformulac As Object
        Dim maxrowcnt As Integer
        Dim blndeletefrmcoloffset As Boolean
        Dim opentable1 As Object = Nothing
        Dim origindest, remarksdest As Integer
        Dim tmph As String
        Dim formularc As Integer
        Dim aformula As Object
        Dim gst_monthorannual As String
        Dim Cntr, colno As Integer
        Dim aformular As Object = Nothing
        Dim CheckOrigin, ii, j, originsrc, krowno2, kcolno2, remarksrc, rowno As Integer
        Dim secondcolchara As String
        Dim formulasheet As Object = Nothing
        Dim formname As String
        Dim indexrowtext As String = ""
        Dim cliptext As String
        Dim opentable0 As Object = Nothing
        Dim tmp1 As String
        Dim emptyCol As Integer
        Dim opentable As Object = Nothing
        Dim sheetvisible As Integer
        Dim tmp2 As String = ""
        Dim blntmpsheetnamegiven As Boolean
        Dim keycol As Integer
        Dim errmsg As String

        ' Clearing INTER!I1 here means that the HASERROR value checked at the end, under the same
        ' condition, reflects this run.
        If (filemodule.GST_Software = 1 And AllChildTablesImport = False) Then
            xlWB.Worksheets("INTER").Cells(1, 9).value = ""
        End If
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Prg1.Value = 0
        ' The pixels-to-twips-to-pixels round trip keeps the pixel value. The bar sits at the
        ' import picture's top and at the grid's left.
        Prg1.Top = CInt(VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Form1.picExcelImport.Top)))
        Prg1.Left = CInt(VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(msfg1.Left)))
        Prg1.BringToFront()
        Prg1.Visible = True
        ' Maximum equals the grid row count. The wrap checks below reset Value to 0 before an
        ' increment could push it past Maximum, which a ProgressBar rejects with an error.
        Prg1.Maximum = msfg1.Rows

        rowno = filemodule.rowsel
        Cntr = 0
        'Checking grid field for skipping delete of other rows
        'and assigning value to blndeletefrmcoloffset accordingly
        If InStr(1, msfg1.get_TextMatrix(0, 27), "$%DONT_DEL_OTHERS$%", CompareMethod.Text) > 0 Then
            blndeletefrmcoloffset = True
        Else
            blndeletefrmcoloffset = False
        End If
        ' Events stay off for the whole walk, so edits to the sheets below do not trigger the
        ' workbook's event handlers.
        xlapp.EnableEvents = False
        ' Cntr is also advanced inside the body by the skip loop. Rows passed over by that loop,
        ' and the data row it stops on, are never checked for tags themselves.
        Do While Cntr <= msfg1.Rows - 1
            ' Tag detection ignores case. ±X26AS± counts only when ay_First_part is above 2023,
            ' and the same limit gates its lookup below.
            If InStr(1, msfg1.get_TextMatrix(Cntr, 20), "±X±", CompareMethod.Text) > 0 OrElse InStr(1, msfg1.get_TextMatrix(Cntr, 20), "±AIS±", CompareMethod.Text) > 0 OrElse (filemodule.ay_First_part > 2023 AndAlso InStr(1, msfg1.get_TextMatrix(Cntr, 20), "±X26AS±", CompareMethod.Text) > 0) Then
                blntmpsheetnamegiven = False
                ' The sheet name is the text between the first tag and the next copy of the same
                ' tag. For "±X±Sales±X±", krowno2 is 1 and kcolno2 is 9, so Mid takes 5 characters
                ' from position 4, giving "Sales".
                krowno2 = InStr(1, msfg1.get_TextMatrix(Cntr, 20), "±X±", CompareMethod.Binary)
                tmp1 = ""
                If krowno2 > 0 Then
                    kcolno2 = InStr(krowno2 + 1, msfg1.get_TextMatrix(Cntr, 20), Trim("±X±"), CompareMethod.Binary)
                    tmp2 = Mid(msfg1.get_TextMatrix(Cntr, 20), krowno2 + Len("±X±"), kcolno2 - krowno2 - Len("±X±"))
                    ' Text before a pipe goes into tmp1 and only the part after the pipe is used
                    ' as the sheet name, so "±X±A|Sales±X±" still looks up "Sales".
                    If InStr(1, tmp2, "|", CompareMethod.Binary) > 0 Then
                        tmp1 = Mid(tmp2, 1, InStr(1, tmp2, "|", CompareMethod.Binary) - 1)
                        tmp2 = Mid(tmp2, InStr(1, tmp2, "|", CompareMethod.Binary) + 1)
                    End If
                    ' FindNSetXlSheet sets opentable when it returns True. The ±AIS± and then
                    ' ±X26AS± tags are tried only while no sheet has been found.
                    If FindNSetXlSheet(tmp2, xlWB, opentable, 1, 2, False) Then blntmpsheetnamegiven = True
                End If

                If blntmpsheetnamegiven = False Then
                    krowno2 = InStr(1, msfg1.get_TextMatrix(Cntr, 20), "±AIS±", CompareMethod.Binary)
                    If krowno2 > 0 Then
                        kcolno2 = InStr(krowno2 + 1, msfg1.get_TextMatrix(Cntr, 20), Trim("±AIS±"), CompareMethod.Binary)
                        tmp2 = Mid(msfg1.get_TextMatrix(Cntr, 20), krowno2 + Len("±AIS±"), kcolno2 - krowno2 - Len("±AIS±"))
                        If FindNSetXlSheet(tmp2, xlWB, opentable, 1, 2, False) Then blntmpsheetnamegiven = True
                    End If
                End If

                If blntmpsheetnamegiven = False AndAlso filemodule.ay_First_part > 2023 Then
                    krowno2 = InStr(1, msfg1.get_TextMatrix(Cntr, 20), "±X26AS±", CompareMethod.Binary)
                    If krowno2 > 0 Then
                        kcolno2 = InStr(krowno2 + 1, msfg1.get_TextMatrix(Cntr, 20), Trim("±X26AS±"), CompareMethod.Binary)
                        tmp2 = Mid(msfg1.get_TextMatrix(Cntr, 20), krowno2 + Len("±X26AS±"), kcolno2 - krowno2 - Len("±X26AS±"))
                        If FindNSetXlSheet(tmp2, xlWB, opentable, 1, 2, False) Then blntmpsheetnamegiven = True
                    End If
                End If

                ' With CopiedSheet given, only tags naming that sheet are imported, compared after
                ' trimming and ignoring case. A blank CopiedSheet imports every tagged row.
                If Trim(CopiedSheet) = "" Or _
                UCase(Trim(CopiedSheet)) = UCase(Trim(tmp2)) Then
                    ' The target is the first row, at or after the tag row, whose column 9 is "0"
                    ' or whose column 27 carries $%PSEUDOFLEX$%. That index is stored in
                    ' filemodule.rowsel even when no sheet was found.
                    Do Until msfg1.get_TextMatrix(Cntr, 9) = "0" Or _
                    InStr(1, msfg1.get_TextMatrix(Cntr, 27), "$%PSEUDOFLEX$%", CompareMethod.Text) > 0
                        Cntr = Cntr + 1
                        If Prg1.Value >= Prg1.Maximum Then Prg1.Value = 0
                        Prg1.Value = Prg1.Value + 1
                        Prg1.Refresh()
                    Loop
                    filemodule.rowsel = Cntr
                    If blntmpsheetnamegiven = True Then
                        ' keycol is the first data row, read from C1. Row keycol-2 is treated as
                        ' the caption row and row keycol-1 as the template-formula row, so where
                        ' the caption row is read, a C1 under 3 gives a row number below 1 that
                        ' Excel rejects.
                        keycol = Val(Trim(opentable.Cells(1, 3).value))

                        If filemodule.GST_Software = 1 Then
                            remarkcol = -1
                            origincol = -1

                            ' With $%RECONCILE$% in J1, captions are scanned left to right.
                            ' ORIGININTER sets origincol, unhides that column and stops the scan,
                            ' while an ORIGIN caption met before it sets remarkcol. Either one
                            ' stays -1 if not found.
                            If InStr(1, Trim(opentable.Cells(1, 10).value), "$%RECONCILE$%", CompareMethod.Text) > 0 Then
                                For ii = 1 To TextUsedRangeRowCol(opentable, False, False, False, True)
                                    If UCase(Trim(opentable.Cells(keycol - 2, ii).value)) = "ORIGININTER" Then
                                        origincol = ii
                                        opentable.columns(ii).Hidden = False
                                        Exit For
                                    End If
                                    If UCase(Trim(opentable.Cells(keycol - 2, ii).value)) = "ORIGIN" Then
                                        remarkcol = ii
                                    End If
                                Next ii
                            End If
                        End If

                        ' When K1 starts with "$#", it names a formula sheet. The template
                        ' formulas are re-spread so that the formula columns cover the rows about
                        ' to be imported.
                        If filemodule.GST_Software = 1 And (filemodule.IsTallyImport = 1 Or filemodule.IsTallyImport = 2 Or filemodule.IsTallyImport = 3) Then
                            If InStr(1, Trim(opentable.Cells(1, 11).value), "$#", CompareMethod.Binary) > 0 Then
                                aformula = Nothing
                                formularc = -1
                                ' formularc becomes the rightmost column whose template-row cell
                                ' holds a formula, or stays -1. aformula then spans column A
                                ' through that column on the template row.
                                For j = 1 To opentable.UsedRange.columns.count
                                    If opentable.Cells(keycol - 1, j).HasFormula = True Then
                                        formularc = j
                                    End If
                                Next j
                                If formularc <> -1 Then
                                    aformula = opentable.Range(opentable.Cells(keycol - 1, 1), opentable.Cells(keycol - 1, formularc))
                                End If

                                ' Mid drops the first two and last two characters of the trimmed
                                ' K1, so an 11-character K1 gives the 7 characters from position
                                ' 3. The value "SELF" makes the sheet size the template range from
                                ' its own rows.
                                secondcolchara = Mid(Trim(opentable.Cells(1, 11).value), 3, Len(Trim(opentable.Cells(1, 11).value)) - 4)
                                If Trim(UCase(secondcolchara)) <> "SELF" Then
                                    ' Check whether there is formula and delete the existing lines using those formulas
                                    If FindNSetXlSheet(secondcolchara, xlWB, formulasheet, 0, 0, True) Then
                                        ' On the formula sheet, C1 holds the first data row and
                                        ' firstcolitr the last used row. modifyRange_inFormula
                                        ' runs only for SHSALES and SHPURCHASE, and only when that
                                        ' last row is at or below the data start.
                                        firstcolcharahn = formulasheet.Cells(1, 3).value
                                        firstcolitr = TextUsedRangeRowCol(formulasheet, False, False, True, False)
                                        ' shformulaRange_reset is a comma-wrapped list held by the
                                        ' caller, so each formula sheet is reset at most once over
                                        ' a series of calls. "SHSALES" then "SHPURCHASE" build
                                        ' ",SHSALES,SHPURCHASE,", and later calls naming either
                                        ' one skip this block.
                                        If (InStr(1, Trim(shformulaRange_reset), "," & Trim(secondcolchara) & ",", CompareMethod.Text) = 0) Then
                                            If (UCase(secondcolchara) = "SHSALES" Or UCase(secondcolchara) = "SHPURCHASE") Then
                                                If Not (firstcolitr < firstcolcharahn) Then
                                                    modifyRange_inFormula(xlWB, formulasheet, firstcolitr)
                                                End If
                                            End If
                                            If (Trim(shformulaRange_reset) = "") Then
                                                shformulaRange_reset = "," & secondcolchara & ","
                                            Else
                                                shformulaRange_reset = shformulaRange_reset & secondcolchara & ","
                                            End If
                                            tmph = ""
                                            ' Each column with a formula in the template row has
                                            ' its data rows cleared down to the last used row. Its
                                            ' number is collected in tmph, for example "2,5," for
                                            ' columns B and E.
                                            For j = 1 To formulasheet.UsedRange.columns.count
                                                If formulasheet.Cells(firstcolcharahn - 1, j).HasFormula = True Then
                                                    tmph = tmph & j & ","
                                                    If formulasheet.Range(formulasheet.Cells(firstcolcharahn, j), formulasheet.Cells(formulasheet.UsedRange.row + formulasheet.UsedRange.rows.count - 1, j)) IsNot Nothing Then
                                                        formulasheet.Range(formulasheet.Cells(firstcolcharahn, j), formulasheet.Cells(formulasheet.UsedRange.row + formulasheet.UsedRange.rows.count - 1, j)).ClearContents()
                                                    End If
                                                End If
                                            Next j

                                            ' The last used row is measured again after clearing.
                                            ' The trailing comma is cut from tmph, and each
                                            ' collected column gets its template formula filled
                                            ' from the template row down to that last row.
                                            firstcolitr = TextUsedRangeRowCol(formulasheet, False, False, True, False)
                                            If (Trim(tmph) <> "") Then
                                                tmph = Mid(Trim(tmph), 1, Len(Trim(tmph)) - 1)
                                                arrmernge = Split(tmph, ",", , CompareMethod.Binary)
                                                If (tmph = "") Then
                                                    iMerge = -1
                                                Else
                                                    iMerge = UBound(arrmernge)
                                                End If
                                                For j = LBound(arrmernge) To iMerge
                                                    ii = Val(arrmernge(j))
                                                    formulasheet.Range(formulasheet.Cells(firstcolcharahn - 1, ii), formulasheet.Cells(firstcolitr, ii)).formula = formulasheet.Cells(firstcolcharahn - 1, ii).formula
                                                Next j
                                            End If
                                        End If
                                    End If
                                End If

                                ' Old data on the source sheet, from keycol to its last used row
                                ' and across the formula columns, is deleted with a shift before
                                ' the template is written again.
                                If opentable.UsedRange.row + opentable.UsedRange.rows.count - 1 > keycol - 1 AndAlso formularc <> -1 Then
                                    opentable.Range(opentable.Cells(keycol, 1), opentable.Cells(opentable.UsedRange.row + opentable.UsedRange.rows.count - 1, formularc)).delete(-4162)
                                End If

                                ' For SELF, the range runs to the sheet's own last used row.
                                ' Otherwise it covers the template row plus as many rows as the
                                ' formula sheet holds: formula data in rows 5 to 12 with keycol 6
                                ' gives A5 down to row 13, nine rows.
                                If Trim(UCase(secondcolchara)) = "SELF" Then
                                    If formularc <> -1 Then
                                        aformular = opentable.Range("A" & (keycol - 1), opentable.Cells(opentable.UsedRange.row + opentable.UsedRange.rows.count - 1, formularc))
                                    End If
                                Else
                                    If formularc <> -1 Then aformular = opentable.Range("A" & (keycol - 1), opentable.Cells(keycol + (firstcolitr - firstcolcharahn), formularc))
                                End If
                                If formularc <> -1 Then aformular.formula = aformula.formula
                            End If
                        End If

                        ' And binds tighter than Or, so the whole data block is taken when
                        ' CopiedSheet is blank or when both row bounds are 0. Otherwise only the
                        ' requested row span is taken.
                        If Trim(CopiedSheet) = "" Or copiedrowstart = 0 And copiedrowend = 0 Then
                            'Clear clipboard before using any XL copy function wherein clipboard data required in future
                            ClearClipboard("ImportFromExcel", 5)

                            ' emptyCol becomes the rightmost column with any text in rows 3 to
                            ' keycol-2, scanning leftwards from the last used column. Captions
                            ' ending in column H give 8, and with keycol below 5 nothing is
                            ' scanned and it stays 0.
                            emptyCol = 0
                            For colno = TextUsedRangeRowCol(opentable, False, False, False, True) To 1 Step -1
                                For CheckOrigin = keycol - 2 To 3 Step -1
                                    If Trim(opentable.Cells(CheckOrigin, colno).value) <> "" Then
                                        emptyCol = colno
                                        Exit For
                                    End If
                                Next CheckOrigin
                                If emptyCol <> 0 Then Exit For
                            Next colno

                            If filemodule.GST_Software = 1 Then
                                If filemodule.IsTallyImport = 1 Or filemodule.IsTallyImport = 2 Or filemodule.IsTallyImport = 3 Then

                                    ' The block runs from column A to column emptyCol, starting at
                                    ' row keycol and ending at the last used row, or covers only
                                    ' row keycol when no data rows exist. For IsTallyImport 2 or
                                    ' 3, XLImportVC_GSTR2A_PR_AmendmentColsAdd is called before
                                    ' the range is taken.
                                    maxrowcnt = TextUsedRangeRowCol(opentable, False, False, True, False)
                                    If maxrowcnt >= keycol Then
                                        If (filemodule.IsTallyImport = 2 Or filemodule.IsTallyImport = 3) Then
                                            XLImportVC_GSTR2A_PR_AmendmentColsAdd(opentable, keycol, emptyCol, origincol)
                                        End If
                                        aformulac = opentable.Range("A" & keycol, opentable.Cells(maxrowcnt, emptyCol))
                                    Else
                                        aformulac = opentable.Range("A" & keycol, opentable.Cells(keycol, emptyCol))
                                    End If

                                    ' Check Error Workbook
                                    ' Open each Wb and check index using sheet name
                                    If obj_tempErrorWB IsNot Nothing Then
                                        ' The block is pasted into the same-named error sheet at
                                        ' that sheet's own data row, re-read from its C1. That
                                        ' sheet then replaces opentable for the rest of this row,
                                        ' while the original is kept in opentable0 and restored
                                        ' after PasteExcel_Click.
                                        If FindNSetXlSheet(tmp2, obj_tempErrorWB, opentable1, 1, 2, False) Then
                                            keycol = Val(Trim(opentable1.Cells(1, 3).value))
                                            My.Computer.Clipboard.Clear()
                                            ' The source sheet's visibility is saved, the sheet is
                                            ' shown for Activate and Copy, and the saved state is
                                            ' set back once the paste work is done.
                                            sheetvisible = opentable.Visible
                                            If sheetvisible <> -1 Then
                                                SetXlSheetVisibility(opentable, -1)
                                            End If
                                            opentable.Activate()
                                            ModProcessFormula.RemoveNewLineChars_XlImport(aformulac)
                                            aformulac.Copy()
                                            If opentable1.Visible <> -1 Then
                                                SetXlSheetVisibility(opentable1, -1)
                                            End If
                                            obj_tempErrorWB.activate()
                                            opentable1.Select()
                                            opentable1.Activate()
                                            opentable1.Range("A" & keycol).Select()
                                            ' A failed paste sets ErrOcc, hides the bar, restores
                                            ' events and cursor and leaves at once. This skips the
                                            ' closing message and the reset of the grid selection.
                                            If PasteSpecial_Retry(opentable1, opentable1.Range("A" & keycol), Nothing, -4163, -4122, "") = False Then
                                                ErrOcc = True
                                                Prg1.Visible = False
                                                xlapp.EnableEvents = True
                                                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                                                Exit Sub
                                            End If
                                            ' This step applies for ay_First_part 2021 with
                                            ' IsTallyImport 2 or 3, on a GSTR2A_PR sheet, when
                                            ' gst_get_monthname_or_annual returns January,
                                            ' February or March. The remarks just pasted are moved
                                            ' to the error sheet's own REMARKS column, and the
                                            ' pasted ORIGIN values are removed.
                                            If filemodule.ay_First_part = 2021 Then
                                                If filemodule.IsTallyImport = 2 Or filemodule.IsTallyImport = 3 Then
                                                    If UCase(Trim(opentable1.Cells(1, 1).value)) = "GSTR2A_PR" Then
                                                        gst_monthorannual = UCase(gst_get_monthname_or_annual())
                                                        If gst_monthorannual = "JANUARY" Or gst_monthorannual = "FEBRUARY" Or gst_monthorannual = "MARCH" Then
                                                            originsrc = -1
                                                            remarksrc = -1
                                                            origindest = -1
                                                            remarksdest = -1
                                                            ' maxrowcnt here is the error sheet's last used row.
                                                            ' Source ORIGIN and REMARKS columns come from the
                                                            ' source sheet's caption row, found through its own
                                                            ' C1, and each scan stops once both are found.
                                                            maxrowcnt = TextUsedRangeRowCol(opentable1, False, False, True, False)
                                                            For ii = emptyCol To 1 Step -1
                                                                If UCase(Trim(opentable.Cells(Val(Trim(opentable.Cells(1, 3).value)) - 2, ii).value)) = "ORIGIN" Then
                                                                    originsrc = ii
                                                                ElseIf UCase(Trim(opentable.Cells(Val(Trim(opentable.Cells(1, 3).value)) - 2, ii).value)) = "REMARKS" Then
                                                                    remarksrc = ii
                                                                End If
                                                                If originsrc <> -1 And remarksrc <> -1 Then Exit For
                                                            Next ii

                                                            ' emptyCol is recomputed for the error sheet, and
                                                            ' this width is the one used for the final copy
                                                            ' further down.
                                                            emptyCol = 0
                                                            For colno = TextUsedRangeRowCol(opentable1, False, False, False, True) To 1 Step -1
                                                                For CheckOrigin = keycol - 2 To 3 Step -1
                                                                    If Trim(opentable1.Cells(CheckOrigin, colno).value) <> "" Then
                                                                        emptyCol = colno
                                                                        Exit For
                                                                    End If
                                                                Next CheckOrigin
                                                                If emptyCol <> 0 Then Exit For
                                                            Next colno

                                                            For ii = emptyCol To 1 Step -1
                                                                If UCase(Trim(opentable1.Cells(keycol - 2, ii).value)) = "ORIGIN" Then
                                                                    origindest = ii
                                                                ElseIf UCase(Trim(opentable1.Cells(keycol - 2, ii).value)) = "REMARKS" Then
                                                                    remarksdest = ii
                                                                End If
                                                                If origindest <> -1 And remarksdest <> -1 Then Exit For
                                                            Next ii

                                                            ' The paste kept the source column positions, so the
                                                            ' remarks sit in column remarksrc of the error
                                                            ' sheet. They are copied to remarksdest, and the
                                                            ' remarksrc cells are cleared afterwards.
                                                            If remarksrc <> -1 And remarksdest <> -1 Then
                                                                My.Computer.Clipboard.Clear()
                                                                If maxrowcnt >= keycol Then
                                                                    aformulac = opentable1.Range(opentable1.Cells(keycol, remarksrc), opentable1.Cells(maxrowcnt, remarksrc))
                                                                Else
                                                                    aformulac = opentable1.Range(opentable1.Cells(keycol, remarksrc), opentable1.Cells(keycol, remarksrc))
                                                                End If
                                                                ModProcessFormula.RemoveNewLineChars_XlImport(aformulac)
                                                                aformulac.Copy()
                                                                opentable1.Range(opentable1.Cells(keycol, remarksdest), opentable1.Cells(maxrowcnt, remarksdest)).Select()
                                                                If PasteSpecial_Retry(opentable1, opentable1.Range(opentable1.Cells(keycol, remarksdest), opentable1.Cells(maxrowcnt, remarksdest)), Nothing, -4163, -4122, "") = False Then
                                                                    xlapp.EnableEvents = True
                                                                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                                                                    Exit Sub
                                                                End If
                                                                opentable1.Range(opentable1.Cells(keycol, remarksrc), opentable1.Cells(maxrowcnt, remarksrc)).ClearContents()
                                                            End If

                                                            ' The pasted ORIGIN cells are cleared and their fill
                                                            ' reset only when ORIGIN exists in both layouts.
                                                            If originsrc <> -1 And origindest <> -1 Then
                                                                opentable1.Range(opentable1.Cells(keycol, originsrc), opentable1.Cells(maxrowcnt, originsrc)).ClearContents()
                                                                opentable1.Range(opentable1.Cells(keycol, originsrc), opentable1.Cells(maxrowcnt, originsrc)).Interior.color = -4142
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If

                                            ' For a GSTR1_B2CS error sheet, K1 is kept, columns K
                                            ' and J are deleted and K1 is written back. Deleting
                                            ' column 11 before column 10 means the second delete
                                            ' still hits the original column J.
                                            If UCase(Trim(opentable1.Cells(1, 1).value)) = "GSTR1_B2CS" Then
                                                formname = Trim(opentable1.Cells(1, 11).value)
                                                opentable1.columns(11).delete()
                                                opentable1.columns(10).delete()
                                                If formname <> "" Then
                                                    opentable1.Cells(1, 11) = formname
                                                End If
                                            End If
                                            opentable1.Range("A" & keycol).Select()
                                            SetXlSheetVisibility(opentable, sheetvisible)
                                            opentable0 = opentable
                                            ' From here on, every later step for this grid row
                                            ' reads and clears the error sheet, not the source
                                            ' sheet.
                                            opentable = opentable1
                                        End If
                                    End If
                                Else
                                    ' When GST_Software is 1 but IsTallyImport is not 1 to 3, the
                                    ' sheet is only made visible and no error-workbook step runs.
                                    If opentable.Visible <> -1 Then
                                        SetXlSheetVisibility(opentable, -1)
                                    End If
                                End If
                            End If

                            ClearClipboard("ImportFromExcel", 5)
                            If filemodule.GST_Software = 0 Or filemodule.ay_First_part >= 2022 Then
                                If filemodule.ay_First_part >= 2021 Then
                                    ' When INTER!G1 is 1 or more, row 2 is copied as text into
                                    ' indexrowtext for PasteExcel_Click. A row holding only tabs,
                                    ' line breaks and spaces counts as empty and is passed as "".
                                    If Val(xlWB.Worksheets("INTER").Cells(1, 7).value) >= 1 Then
                                        aformulac = opentable.Range(opentable.Cells(2, 1), opentable.Cells(2, TextUsedRangeRowCol(opentable, False, False, False, True)))
                                        opentable.rows(2).Hidden = False
                                        opentable.rows(2).NumberFormat = "@"
                                        ModProcessFormula.RemoveNewLineChars_XlImport(aformulac)
                                        aformulac.Copy()
                                        indexrowtext = ClipBoardText("ImportFromExcel-IndexCopy1", 0, 0)
                                        If Replace(Replace(Replace(indexrowtext, vbCrLf, ""), vbTab, ""), Space(1), "") = "" Then indexrowtext = ""
                                        ClearClipboard("ImportFromExcel-IndexCopy1", 5)
                                        ' Orphan value in GSTN column not invalidating the sheet for upload
                                        opentable.rows(2).Hidden = True
                                    End If
                                End If
                            End If

                            ' maxrowcnt is measured again because opentable may now be the error
                            ' sheet. With no data rows, the copy is the single empty keycol row,
                            ' so the clipboard text holds only separators.
                            maxrowcnt = TextUsedRangeRowCol(opentable, False, False, True, False)
                            If maxrowcnt < keycol Then
                                aformular = opentable.Range("A" & keycol, opentable.Cells(keycol, emptyCol))
                            Else
                                If filemodule.GST_Software = 1 Then
                                    XLImportVC_GSTR2A_PR_AmendmentColsAdd(opentable, keycol, emptyCol, origincol)
                                End If
                                aformular = opentable.Range("A" & keycol, opentable.Cells(maxrowcnt, emptyCol))
                            End If
                            ModProcessFormula.RemoveNewLineChars_XlImport(aformular)
                            aformular.Copy()
                        Else
                            ' Exit Do ends the whole grid walk, not just this row, when the span
                            ' ends above the data area or is empty after clamping. For keycol 6,
                            ' requested rows 2 to 50 and last used row 30, the span becomes 6 to
                            ' 30 and is written back to the caller.
                            If copiedrowend < keycol Then Exit Do
                            If copiedrowstart < keycol Then copiedrowstart = keycol

                            maxrowcnt = TextUsedRangeRowCol(opentable, False, False, True, False)
                            If copiedrowend > maxrowcnt Then copiedrowend = maxrowcnt
                            If copiedrowend < copiedrowstart Then Exit Do

                            ClearClipboard("ImportFromExcel", 5)
                            If filemodule.GST_Software = 0 Or filemodule.ay_First_part >= 2022 Then
                                If filemodule.ay_First_part >= 2021 Then
                                    If Val(xlWB.Worksheets("INTER").Cells(1, 7).value) >= 1 Then
                                        aformulac = opentable.Range(opentable.Cells(2, 1), opentable.Cells(2, TextUsedRangeRowCol(opentable, False, False, False, True)))
                                        opentable.rows(2).Hidden = False
                                        opentable.rows(2).NumberFormat = "@"
                                        ModProcessFormula.RemoveNewLineChars_XlImport(aformulac)
                                        aformulac.Copy()
                                        indexrowtext = ClipBoardText("ImportFromExcel-IndexCopy1", 0, 0)
                                        If Replace(Replace(Replace(indexrowtext, vbCrLf, ""), vbTab, ""), Space(1), "") = "" Then indexrowtext = ""
                                        ClearClipboard("ImportFromExcel-IndexCopy1", 5)
                                        ' Orphan value in GSTN column not invalidating the sheet for upload
                                        opentable.rows(2).Hidden = True
                                    End If
                                End If
                            End If
                            ' The span runs from column A to the last used column, named through
                            ' excelcol, rather than stopping at emptyCol.
                            aformular = opentable.Range("A" & copiedrowstart, excelcol(TextUsedRangeRowCol(opentable, False, False, False, True)) & copiedrowend)
                            ModProcessFormula.RemoveNewLineChars_XlImport(aformular)
                            aformular.Copy()
                        End If

                        ' The clipboard text, after removeAccents, is the data handed to
                        ' PasteExcel_Click and tested for blankness below.
                        cliptext = ClipBoardText("ImportFromExcel", 0, 0)
                        cliptext = removeAccents(cliptext, False)

                        ' The copied block loses its fill and comments only after its text has
                        ' been taken from the clipboard.
                        If filemodule.GST_Software = 1 Then
                            aformular.Interior.color = -4142
                            aformular.ClearComments()
                        End If

                        If filemodule.GST_Software = 1 Then
                            If AllChildTablesImport = False Then
                                If Form1 Is frmfbt Then
                                    RemoveFilter(msfg1, True, True)
                                End If
                            End If
                        End If
                        ' With OverWrite, the grid rows of the group named in column 14 of the
                        ' target row are deleted, but only when the sheet text holds more than
                        ' separators. An empty sheet therefore leaves existing rows in place.
                        If OverWrite = True Then
                            If Replace(Replace(Replace(cliptext, vbCrLf, ""), vbTab, ""), Space(1), "") <> _
                            "" Then
                                DeleteFlexRowsForExcelImport(msfg1, Trim(msfg1.get_TextMatrix(Cntr, 14)), False, blndeletefrmcoloffset, "")
                            End If
                        End If

                        If filemodule.GST_Software = 1 Then

                            ' The ORIGININTER column, unhidden during the caption scan, is hidden
                            ' again before the paste.
                            If origincol > 0 Then
                                opentable.columns(origincol).Hidden = True
                            End If

                            ' blnerrcrtd, read after the loop as the error flag, goes to each
                            ' PasteExcel_Click call. This path also passes ImportStartRow, the
                            ' child-table flag, TempGrdGSTN, remarkcol and origincol, which the
                            ' other path replaces with defaults.
                            PasteExcel_Click(cliptext, "±B±EXCEL±B±", Form1, msfg1, txtinput, txtdummy, lstsalaryitems, Prg1, Nothing, "", "", blnerrcrtd, -1, False, Nothing, ImportStartRow, AllChildTablesImport, TempGrdGSTN, remarkcol, aformular, indexrowtext, origincol, False, "")
                            If filemodule.IsTallyImport = 1 Or filemodule.IsTallyImport = 2 Or filemodule.IsTallyImport = 3 Then
                                If opentable1 IsNot Nothing Then
                                    ' A HASERROR mark in the error workbook's INTER!I1 is copied
                                    ' to the original workbook's INTER. opentable then points back
                                    ' at the original sheet for the next tagged row.
                                    If Trim(opentable1.Parent.Worksheets("INTER").Cells(1, 9).value) = "HASERROR" Then
                                        opentable0.Parent.Worksheets("INTER").Cells(1, 9).value = "HASERROR"
                                    End If
                                    opentable = opentable0
                                End If
                            End If
                            If Replace(Replace(Replace(cliptext, vbCrLf, ""), vbTab, ""), Space(1), "") <> _
                            "" Then
                                ' When the header's SAVEPRXL option is YES and the sheet was not
                                ' blank, SaveImportedExcel runs with ImportStartRow, the sheet
                                ' name and column 8 of row filemodule.rowselsub in Form1's grid.
                                If UCase(Trim(getSpaceColSpecialStringValues(Trim(msfg1.get_TextMatrix(0, 27)), "SAVEPRXL", 0))) = "YES" Then
                                    SaveImportedExcel(msfg1, ImportStartRow, tmp2, Trim(Form1.msfg1.get_TextMatrix(filemodule.rowselsub, CByte(8))))
                                End If
                            End If
                        Else
                            PasteExcel_Click(cliptext, "±B±EXCEL±B±", Form1, msfg1, txtinput, txtdummy, lstsalaryitems, Prg1, Nothing, "", "", blnerrcrtd, -1, False, Nothing, 0, False, Nothing, -1, aformular, indexrowtext, -1, False, "")
                        End If

                        ClearClipboard("ImportFromExcel", 5)
                    End If
                End If
            End If
            Cntr = Cntr + 1
            If Prg1.Value >= Prg1.Maximum Then Prg1.Value = 0
            Prg1.Value = Prg1.Value + 1
            Prg1.Refresh()
        Loop
        xlapp.EnableEvents = True
        ' ErrOcc is only ever set to True, never cleared, so a caller's True is kept. Within this
        ' method blnerrcrtd is passed only to the PasteExcel_Click calls and assigned nowhere
        ' else.
        If blnerrcrtd Then
            ErrOcc = blnerrcrtd
        End If
        ' The messages are chosen as follows. Errors with HASERROR give 1809; other errors give
        ' 2067 on the GST path or 190 elsewhere. No errors but HASERROR give 1808, and NoMsgOnErr
        ' suppresses all of them.
        If NoMsgOnErr = False Then
            If blnerrcrtd Then
                If filemodule.GST_Software = 1 And AllChildTablesImport = False And Trim(xlWB.Worksheets("INTER").Cells(1, 9).value) = "HASERROR" Then
                    MsgWelrezo("1809", "", "", "")
                Else
                    If filemodule.GST_Software = 1 And AllChildTablesImport = False Then
                        If filemodule.IsTallyImport = 0 Then
                            If errorFound_inXL = True Then
                                ' With IsTallyImport 0 and errorFound_inXL set, the workbook is
                                ' saved with events off, so its save handlers do not run, and
                                ' events are then turned back on.
                                If xlWB.Application.EnableEvents <> False Then xlWB.Application.EnableEvents = False
                                xlWB.save()
                                xlWB.Application.EnableEvents = True
                            End If
                        End If

                        MsgWelrezo("2067", "", "", "")
                    Else
                        MsgWelrezo("190", "", "", "")
                    End If
                End If
            Else
                If filemodule.GST_Software = 1 And AllChildTablesImport = False And Trim(xlWB.Worksheets("INTER").Cells(1, 9).value) = "HASERROR" Then
                    MsgWelrezo("1808", "", "", "")
                End If
            End If
        End If
        opentable = Nothing
        aformular = Nothing
        aformula = Nothing
        aformulac = Nothing
        opentable1 = Nothing
        opentable0 = Nothing
        Prg1.Visible = False
        ' The grid selection is reset to row 0 and column 0 and handed to nextinputbox. This also
        ' happens after a walk cut short by Exit Do.
        filemodule.rowsel = 0
        filemodule.colsel = 0
        nextinputbox(msfg1, txtinput, filemodule.rowsel, filemodule.colsel, False, False, False)
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Exit Sub
L1:
        ' Any runtime error ends the import here. Events and cursor are restored, ErrOcc is set and
        ' the error is logged with the method name instead of being raised to the caller.
        xlapp.EnableEvents = True
        ErrOcc = True
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        ' The log entry is the error description followed by ten spaces and the method name.
        errmsg = Err.Description & Space(10) & "ImportFromExcel"
        msglog(errmsg, False, True)
    End Sub

End Module
