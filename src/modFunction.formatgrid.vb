' Formats one grid row, or rows rw through RangeLastRow when a last row is given, by moving the
' grid's Row/Col/RowSel/ColSel cursor and setting cell properties on each selection. The row's own
' cells drive the styling. Column 10 holds a style code, columns 11 and 15 pair column numbers
' with formats for FormatSingleCell, columns 12 and 23 control colour hiding, columns 17 and 20
' carry subwindow and alignment markers, and column 27 holds a keyed string read through
' getSpaceColSpecialStringValues. Shared values such as GST_Software, ay_First_part,
' totalsubwindowcolumns and gridbkcolor decide which columns get shaded. The no_rwcl_chg flag, the
' range-mode FillStyle and the current column are saved on entry and put back before the normal
' exit.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Imports System.Drawing
Imports ADODB
Imports VB6 = Microsoft.VisualBasic.Compatibility

Partial Module modFunction



    ''' <summary>
    ''' rw is the row whose cells supply the formatting data. nofontset chooses the styling set:
    ''' "MAIN" and "SUB" each have their own style-code table, and any other value skips both while
    ''' still giving column 1 Arial. RangeLastRow of -1 formats row rw alone. Any other value
    ''' extends each selection down to that row and switches FillStyle to repeat, so one property
    ''' write covers the whole block.
    ''' </summary>
    Public Sub formatgrid(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal rw As Integer, ByVal nofontset As String, Optional ByVal RangeLastRow As Integer = -1)
        'used filemodule.totalsubwindowcolumns

        On Error GoTo ErrorHandler
        ' Holds column-number and format-string pairs read from columns 11 and 15, starting at
        ' index 1. Slot 1 holds the column number and slot 2 its format. A list of more than 40
        ' columns indexes past the bound and goes to the error handler.
        Dim colorindex(40, 2) As String
        Dim ll1 As String
        Dim cclen As Integer
        Dim bb As String
        Dim cc As String
        Dim chkcol As Integer
        Dim i As Integer
        Dim char_chk_format() As String
        Dim clrcolr As String
        Dim brdrcolr As String
        Dim coltocheck As String
        Dim formatcols As String
        Dim frm As String
        Dim row, col As Integer
        Dim coll1, coll2 As Integer
        Dim tmpListFill As wingridCAERPV1.FlexFillStyleConstants
        Dim tmpFillStyle As wingridCAERPV1.FlexFillStyleConstants
        Dim lcv As Integer
        Dim tmpclrfld As String
        Dim tmpfontbold As Boolean
        Dim tmpfontforecolor As Integer
        Dim tmptextsizers As Integer
        Dim jsoninfo As String
        Dim tmplist As String
        Dim currformat As String
        Dim colorcolt As String
        ' Copy of the shared no_rwcl_chg taken on entry. The flag is forced to 1 below and
        ' restored from this value on both the normal and the error exit.
        Dim selmodeset As Byte = no_rwcl_chg


        '18.12.17
        '-----------------------
        Dim currcol As Integer = msfg1.Col
        '-----------------------

        frm = UCase(Trim(msfg1.FindForm.Name))
        ' In GST mode on FRMFBT the shared gridbkcolor is overwritten, so this call and every
        ' later reader of it see the new value.
        If GST_Software = 1 And frm = "FRMFBT" Then
            gridbkcolor = &HEBEBEB 'light grey

        End If

        ' Range mode saves the grid's fill style before anything changes it. It is written back
        ' before the normal exit and in the error handler.
        If Not RangeLastRow = -1 Then
            tmpListFill = msfg1.FillStyle
        End If

        ' The main form's MSFGSW grid is left unformatted unless a GST Excel import is running.
        ' This exit comes before the flag and fill style are changed, so nothing needs restoring.
        If Not (GST_Software = 1 And flgExcelImport > 0) Then

            If UCase(getGridname(msfg1)) = "MSFGSW" Then
                If frm = "FRMMAIN" Then
                    Exit Sub
                End If
            End If
        End If

        If Not RangeLastRow = -1 Then
            msfg1.FillStyle = wingridCAERPV1.FlexFillStyleConstants.flexFillRepeat
        End If

        ' Held at 1 while the cursor is moved from cell to cell, then reset from selmodeset at the
        ' end.
        no_rwcl_chg = 1

        ' Every Cell property write applies to the current Row/Col, or to the block up to
        ' RowSel/ColSel when fill style is repeat. That is why each step moves the cursor first.
        msfg1.Row = rw
        msfg1.Col = 1
        If Not RangeLastRow = -1 Then
            msfg1.RowSel = RangeLastRow
        End If

        msfg1.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignLeftCenter
        ' Columns 2 to 5 take gridbkcolor. Range mode does this with one selection spanning
        ' columns 2-5 and rows rw to RangeLastRow. Single-row mode either selects the four columns
        ' under a temporary repeat fill style (GST, or a year after 2022) or colours them one at a
        ' time.
        If Not RangeLastRow = -1 Then
            ' formatting background from 2 to 5
            msfg1.Col = 2
            msfg1.ColSel = 5
            msfg1.RowSel = RangeLastRow
            msfg1.CellBackColor = ColorTranslator.FromOle(gridbkcolor)
        Else

            ' The fill style is saved and put back around the single write, so the setting in
            ' force before this step is unchanged afterwards.
            If GST_Software = 1 Or ay_First_part > 2022 Then

                '18.12.17
                tmpFillStyle = msfg1.FillStyle
                '---------------------

                '02.11.17
                ' formatting background from 2 to 5
                msfg1.FillStyle = wingridCAERPV1.FlexFillStyleConstants.flexFillRepeat
                msfg1.Col = 2
                msfg1.ColSel = 5
                msfg1.CellBackColor = ColorTranslator.FromOle(gridbkcolor)

                '18.12.17
                msfg1.FillStyle = tmpFillStyle
                '-------------------------

            Else

                '<=2017 begin
                For i = 2 To 5
                    ' formatting background from 2 to 5

                    msfg1.Col = i
                    msfg1.CellBackColor = ColorTranslator.FromOle(gridbkcolor)
                Next
                '<=2017 end
            End If

        End If

        ' Columns from 36 onward follow the subwindow column count. With totalsubwindowcolumns =
        ' 11, ColSel is 36 + 5 = 41, which shades columns 36 to 41. With exactly 6 only column 36
        ' is shaded, and below 6 the whole block is skipped.
        If Not totalsubwindowcolumns < 6 Then
            If Not RangeLastRow = -1 Then

                '20.03.12
                If ay_First_part >= 2015 Then
                    msfg1.Col = 35 'Shaded column
                    msfg1.RowSel = RangeLastRow
                    msfg1.CellForeColor = ColorTranslator.FromOle(gridbkcolor)
                End If
                msfg1.Col = 36 'Shaded column
                msfg1.ColSel = 36 + (totalsubwindowcolumns - 6)
                'Tax %	Surcharge%	Education + Sec.Higher%	TDS %	TCS %
                msfg1.RowSel = RangeLastRow
                msfg1.CellBackColor = ColorTranslator.FromOle(gridbkcolor)
            Else

                ' Same column 35 text colour and column 36-onward shading as the range branch, but
                ' applied to row rw only. The else path colours the columns one by one instead of
                ' using the repeat-fill selection.
                If ay_First_part >= 2015 Then
                    msfg1.Col = 35
                    msfg1.CellForeColor = ColorTranslator.FromOle(gridbkcolor)
                End If

                If GST_Software = 1 Or ay_First_part > 2022 Then

                    '18.12.17
                    tmpFillStyle = msfg1.FillStyle
                    '---------------------
                    '02.11.17
                    msfg1.FillStyle = wingridCAERPV1.FlexFillStyleConstants.flexFillRepeat
                    'Tax %	Surcharge%	Education + Sec.Higher%	TDS %	TCS %
                    msfg1.Col = 36
                    msfg1.ColSel = 36 + (totalsubwindowcolumns - 6)
                    ' Setting RowSel to Row keeps the repeat fill on this single row.
                    msfg1.RowSel = msfg1.Row
                    msfg1.CellBackColor = ColorTranslator.FromOle(gridbkcolor)
                    msfg1.FillStyle = tmpFillStyle
                Else
                    '18.3.12
                    For i = 36 To 36 + (totalsubwindowcolumns - 6)
                        'Tax %	Surcharge%	Education + Sec.Higher%	TDS %	TCS %
                        msfg1.Col = i
                        msfg1.CellBackColor = ColorTranslator.FromOle(gridbkcolor)
                    Next

                End If

            End If
        End If

        ' When samecolwidth is set, columns 2 to 6 and 36 onward are aligned by their own text in
        ' row rw: blank or non-numeric text is right-aligned and numbers are centred. Reaching
        ' column 7 makes i jump to 36, skipping columns 7-35. With Cols = 40 the loop visits 2-6
        ' and then 36-39.
        If samecolwidth Then

            For i = 2 To msfg1.Cols - 1

                If i = 7 Then
                    i = i + 29
                End If

                ' Needed after the jump, since a grid with 36 or fewer columns would otherwise be
                ' moved to a column it does not have.
                If i >= msfg1.Cols Then
                    Exit For
                End If
                msfg1.Col = i

                ll1 = Trim(msfg1.get_TextMatrix(rw, i))

                If ll1 = "" Then
                    msfg1.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignRightCenter
                ElseIf Not IsNumeric(ll1) Then
                    msfg1.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignRightCenter
                Else
                    msfg1.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignCenterCenter
                End If
            Next
        End If


        '16/09/06
        msfg1.Col = 1
        ' Column 1 gets the background colour too, across the range when one is given.
        If Not RangeLastRow = -1 Then
            msfg1.RowSel = RangeLastRow
        End If
        msfg1.CellBackColor = ColorTranslator.FromOle(gridbkcolor)

        ' Column 11 lists target columns separated by commas, such as "3,7". A leading comma is
        ' added so each pass can start from a comma. With cc = ",3,7", the first pass gives coll1
        ' = 2 and coll2 = 3, so entry 1 is "3". row then jumps to 2, so the loop's increment lands
        ' on the next comma, and entry 2 is "7" with coll2 set to cclen + 1. col ends one past the
        ' last entry, here 3.
        formatcols = Trim(msfg1.get_TextMatrix(rw, 11))
        If ((formatcols <> "") And (formatcols <> "-")) Then

            chkcol = 1
            cc = "," & Trim(formatcols)
            cclen = Len(cc)
            col = 1
            For row = chkcol To cclen
                coll1 = InStr(row, cc, ",") + 1
                coll2 = InStr(coll1, cc, ",")

                If (coll2 = 0) Then coll2 = cclen + 1

                ' Val keeps only the leading number, so trailing text after digits is dropped and
                ' a non-numeric entry becomes 0.
                colorindex(col, 1) = Trim(Mid(cc, coll1, coll2 - coll1))
                colorindex(col, 1) = Val(colorindex(col, 1))

                If coll2 = 0 Then
                    Exit For
                End If

                row = coll2 - 1
                col = col + 1
            Next row

            chkcol = 1
            ' Column 15 holds the matching formats in the same order. str_cut splits them on
            ' commas using the SepCut arguments built with "[" and "]", and element k is paired
            ' with the k-th column number from column 11.
            cc = "," & Trim(Trim(msfg1.get_TextMatrix(rw, 15)))
            Dim tmpArgArr(,) As String
            tmpArgArr = modTB.form_SepCutArgArr("SepCut", ",", "[", "]")
            char_chk_format = str_cut(tmpArgArr, cc, -1)
            For row = chkcol To UBound(char_chk_format)
                colorindex(row, 2) = char_chk_format(row)
            Next row
            char_chk_format = Nothing
            tmpArgArr = Nothing

            ' FormatSingleCell is called once per listed column, with that column's format, the
            ' row and the range end.
            msfg1.Row = rw
            For i = 1 To col - 1
                FormatSingleCell(msfg1, colorindex(i, 2), CInt(Val(colorindex(i, 1))), rw, RangeLastRow)
            Next i

        End If

        ' Column 0 alignment depends on column 8. A value whose text from the second character on
        ' is ".00.00.00.00.00", such as "1.00.00.00.00.00", marks a header row and is centred.
        ' "12.00.00.00.00.00" fails because the comparison starts at "2", so that row is
        ' right-aligned like every other row.
        msfg1.Col = 0

        If Not RangeLastRow = -1 Then
            msfg1.RowSel = RangeLastRow
        End If

        If Mid(Trim(msfg1.get_TextMatrix(rw, 8)), 2) = ".00.00.00.00.00" Then ' header
            msfg1.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignCenterCenter
            msfg1.CellPictureAlignment = wingridCAERPV1.FlexPictureAlignmentConstants.flexAlignCenterCenter
        Else
            msfg1.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignRightCenter
            msfg1.CellPictureAlignment = wingridCAERPV1.FlexPictureAlignmentConstants.flexAlignRightCenter
        End If

        '07.10.17
        If nofontset = "MAIN" Then
            '--------

            If Trim(msfg1.get_TextMatrix(rw, 0)) <> "" Then ' header
                ' Only in MAIN styling, and only when column 0 has text, column 0 gets a fixed
                ' 14-point Courier New font.
                msfg1.CellFontSize = 14
                msfg1.CellFontName = "Courier New"
            End If

            '07.10.17
        End If
        '--------

        msfg1.Col = 1
        If Not RangeLastRow = -1 Then
            msfg1.RowSel = RangeLastRow
        End If

        '20.12.08
        If nofontset <> "SUB" Then
            ' Column 1 uses Arial for every styling set except SUB, which keeps the grid's
            ' existing font.
            msfg1.CellFontName = "arial"
        End If

        ' Column 10 holds the style code. Its first three characters pick the style below, and the
        ' full text is also searched for the K, S and \C markers.
        clrcolr = Trim(msfg1.get_TextMatrix(rw, 10))
        coltocheck = Mid(clrcolr, 1, 3)

        '07.10.17
        If nofontset = "MAIN" Then
            '--------
            'heading H11
            If (coltocheck = "H11" Or coltocheck = "H23") Then
                ' MAIN codes style column 1 and the range. H11/H23 and H21/H22 are bold; H11 and
                ' H21 share one colour, and H23 and H22 share another. The 11-point size is
                ' applied only when totalsubwindowcolumns is 6 or fewer.
                msfg1.CellFontBold = True
                If Not totalsubwindowcolumns > 6 Then
                    msfg1.CellFontSize = 11
                End If
                If coltocheck = "H11" Then
                    msfg1.CellForeColor = ColorTranslator.FromOle(&H404000)
                Else
                    msfg1.CellForeColor = ColorTranslator.FromOle(&H80000012)
                End If
            ElseIf coltocheck = "H21" Or coltocheck = "H22" Then 'sub heading
                msfg1.CellFontBold = True
                If coltocheck = "H21" Then
                    msfg1.CellForeColor = ColorTranslator.FromOle(&H404000)
                Else
                    msfg1.CellForeColor = ColorTranslator.FromOle(&H80000012)
                End If
            ElseIf coltocheck = "H12" Then ' NORMAL
                ' H12, H14 and H19 share one dark red tone. H13, H15 and plain H16 have empty
                ' branches, so those codes leave column 1 as it was.
                msfg1.CellForeColor = ColorTranslator.FromOle(RGB(75, 0, 0))
            ElseIf coltocheck = "H13" Then ' Fetched
            ElseIf coltocheck = "H14" Then 'Revised
                msfg1.CellForeColor = ColorTranslator.FromOle(RGB(75, 0, 0))
            ElseIf coltocheck = "H41" Then 'Entered Manually By User
                msfg1.CellForeColor = Color.Blue
            ElseIf coltocheck = "H15" Then 'HELP 
            ElseIf Mid(clrcolr, 1, 4) = "H16U" Then 'draft underline another
                ' H16U is tested before H16, so a code starting with H16U is underlined at size 10
                ' rather than falling into the empty H16 branch.
                msfg1.CellFontUnderline = True
                msfg1.CellFontSize = 10
            ElseIf coltocheck = "H16" Then 'draft underline another
            ElseIf coltocheck = "H17" Then 'mismatch
                ' H17, H18 and H20 colour the text in red shades, and H17 is also bold. As with
                ' the headings, their size grows to 11 points only when there are 6 or fewer
                ' subwindow columns.
                msfg1.CellFontBold = True
                If Not totalsubwindowcolumns > 6 Then
                    msfg1.CellFontSize = 11
                End If
                msfg1.CellForeColor = Color.Red
            ElseIf coltocheck = "H18" Then 'source data has been changed.
                If Not totalsubwindowcolumns > 6 Then
                    msfg1.CellFontSize = 11
                End If
                msfg1.CellForeColor = Color.Red
            ElseIf coltocheck = "H20" Then 'changes by user not in use
                If Not totalsubwindowcolumns > 6 Then
                    msfg1.CellFontSize = 11
                End If
                msfg1.CellForeColor = ColorTranslator.FromOle(RGB(200, 0, 0))

            ElseIf coltocheck = "H19" Then 'subtotal colour
                msfg1.CellForeColor = ColorTranslator.FromOle(RGB(75, 0, 0))
            End If

        ElseIf nofontset = "SUB" Then


            'heading H11
            If (coltocheck = "H11" Or coltocheck = "H23") Then
                ' SUB uses the same code-to-colour table as MAIN. It never changes the font size
                ' except for H16U, and it has no branches for H13, H15 or H16.
                msfg1.CellFontBold = True
                If coltocheck = "H11" Then
                    msfg1.CellForeColor = ColorTranslator.FromOle(&H404000)
                Else
                    msfg1.CellForeColor = ColorTranslator.FromOle(&H80000012)
                End If
            ElseIf coltocheck = "H21" Or coltocheck = "H22" Then 'sub heading
                msfg1.CellFontBold = True
                If coltocheck = "H21" Then
                    msfg1.CellForeColor = ColorTranslator.FromOle(&H404000)
                Else
                    msfg1.CellForeColor = ColorTranslator.FromOle(&H80000012)
                End If
            ElseIf coltocheck = "H12" Then ' NORMAL
                msfg1.CellForeColor = ColorTranslator.FromOle(RGB(75, 0, 0))
            ElseIf coltocheck = "H14" Then 'Revised
                msfg1.CellForeColor = ColorTranslator.FromOle(RGB(75, 0, 0))
            ElseIf coltocheck = "H41" Then 'Entered Manually By User
                msfg1.CellForeColor = Color.Blue
            ElseIf Mid(clrcolr, 1, 4) = "H16U" Then 'draft underline another
                msfg1.CellFontUnderline = True
                msfg1.CellFontSize = 10
            ElseIf coltocheck = "H17" Then 'mismatch
                msfg1.CellFontBold = True
                msfg1.CellForeColor = Color.Red
            ElseIf coltocheck = "H18" Then 'source data has been changed.
                msfg1.CellForeColor = Color.Red
            ElseIf coltocheck = "H20" Then 'changes by user not in use
                msfg1.CellForeColor = ColorTranslator.FromOle(RGB(200, 0, 0))
            ElseIf coltocheck = "H19" Then 'subtotal colour
                msfg1.CellForeColor = ColorTranslator.FromOle(RGB(75, 0, 0))
            End If

            ' A K in the code, as in "H21K4,6", lists extra columns that copy column 1's resulting
            ' bold, colour and size. The text after the first K gets a trailing comma so every
            ' number ends with one: "4,6," yields column 4 and then column 6, and the loop ends
            ' once no comma is left.
            tmpclrfld = clrcolr
            If InStr(1, tmpclrfld, "K") Then
                tmpfontbold = msfg1.CellFontBold
                tmpfontforecolor = ColorTranslator.ToOle(msfg1.CellForeColor)
                tmptextsizers = msfg1.CellFontSize

                tmpclrfld = Trim(Mid(tmpclrfld, InStr(1, tmpclrfld, "K") + 1)) & ","
                Do While InStr(1, tmpclrfld, ",")
                    chkcol = CInt(Val(Mid(tmpclrfld, 1, InStr(1, tmpclrfld, ",") - 1)))
                    ' Zero or non-numeric entries are skipped, and so is any column already listed
                    ' in column 11, so the FormatSingleCell styling there is not overwritten.
                    If chkcol > 0 Then
                        If Not Is_str_Existing(formatcols, CStr(chkcol), ",") Then
                            msfg1.Col = chkcol
                            If Not RangeLastRow = -1 Then
                                msfg1.RowSel = RangeLastRow
                            End If
                            msfg1.CellFontSize = tmptextsizers
                            msfg1.CellFontBold = tmpfontbold
                            msfg1.CellForeColor = ColorTranslator.FromOle(tmpfontforecolor)
                        End If
                    End If
                    tmpclrfld = Mid(tmpclrfld, InStr(1, tmpclrfld, ",") + 1)
                Loop
                ' The cursor goes back to column 1, so the S check below acts on column 1.
                msfg1.Col = 1
                If Not RangeLastRow = -1 Then
                    msfg1.RowSel = RangeLastRow
                End If
            End If

        End If
        '07.10.17
        '-----------
        If InStr(1, UCase(clrcolr), "S") > 0 Then 'source data has been changed.
            ' Any S in the code, in either case, overrides column 1's text colour set above,
            ' whichever styling set is active.
            msfg1.CellForeColor = ColorTranslator.FromOle(RGB(204, 50, 0))
        End If

        ' If column 17 holds anything other than blank or "-", column 1 gets the subwindow picture
        ' and all the GST icon checks below are skipped.
        brdrcolr = Trim(msfg1.get_TextMatrix(rw, 17))
        jsoninfo = msfg1.get_TextMatrix(rw, 27)
        'meaning of indicating subwindow
        If brdrcolr <> "-" And brdrcolr <> "" Then
            msfg1.Col = 1
            msfg1.CellPictureAlignment = wingridCAERPV1.FlexPictureAlignmentConstants.flexAlignRightCenter
            msfg1.CellPicture = WingridCellPicture(subwindowindicationpicture, 0, 0, 0, 0)
        Else
            ' In GST mode on FRMFBT, keys in the column-27 string add icons. SHOWXLXPORT uses
            ' column 1 and JSONGRPID uses column 3, while XLSUM_ANUAL, CRE_LIA and XLSUM3B_ANUAL
            ' give the target column as their value. Each block saves the current column in chkcol
            ' and moves back to it afterwards.
            If GST_Software = 1 Then
                If frm = "FRMFBT" And getSpaceColSpecialStringValues(jsoninfo, "SHOWXLXPORT", 0) <> "" Then
                    chkcol = msfg1.Col
                    msfg1.Col = 1
                    msfg1.CellPictureAlignment = wingridCAERPV1.FlexPictureAlignmentConstants.flexAlignRightCenter
                    msfg1.CellPicture = WingridCellPicture(curdir1 & "\Icons\Excel.ico", 0, 0, 0, 0)
                    msfg1.Col = chkcol
                End If

                'XLSUM_ANUAL
                'CRE_LIA
                'XLSUM3B_ANUAL
                If frm = "FRMFBT" And getSpaceColSpecialStringValues(jsoninfo, "XLSUM_ANUAL", 0) <> "" Then
                    chkcol = msfg1.Col
                    msfg1.Col = Val(getSpaceColSpecialStringValues(jsoninfo, "XLSUM_ANUAL", 0))
                    msfg1.CellPictureAlignment = wingridCAERPV1.FlexPictureAlignmentConstants.flexAlignRightCenter
                    msfg1.CellPicture = WingridCellPicture(curdir1 & "\Icons\GST_SUM.ico", 0, 0, 0, 0)
                    msfg1.Col = chkcol
                End If

                If frm = "FRMFBT" And getSpaceColSpecialStringValues(jsoninfo, "CRE_LIA", 0) <> "" Then
                    chkcol = msfg1.Col
                    msfg1.Col = Val(getSpaceColSpecialStringValues(jsoninfo, "CRE_LIA", 0))
                    msfg1.CellPictureAlignment = wingridCAERPV1.FlexPictureAlignmentConstants.flexAlignRightCenter
                    msfg1.CellPicture = WingridCellPicture(curdir1 & "\Icons\json.bmp", 0, 0, 0, 0)
                    msfg1.Col = chkcol
                End If

                If frm = "FRMFBT" And getSpaceColSpecialStringValues(jsoninfo, "XLSUM3B_ANUAL", 0) <> "" Then
                    chkcol = msfg1.Col
                    msfg1.Col = Val(getSpaceColSpecialStringValues(jsoninfo, "XLSUM3B_ANUAL", 0))
                    msfg1.CellPictureAlignment = wingridCAERPV1.FlexPictureAlignmentConstants.flexAlignRightCenter
                    msfg1.CellPicture = WingridCellPicture(curdir1 & "\Icons\GST_SUM.ico", 0, 0, 0, 0)
                    msfg1.Col = chkcol
                End If

                'JSONGRPID
                If frm = "FRMFBT" And getSpaceColSpecialStringValues(jsoninfo, "JSONGRPID", 0) <> "" And UCase(getSpaceColSpecialStringValues(jsoninfo, "JSONICON", 0)) = "YES" Then
                    ' JSONGRPID alone is not enough; JSONICON must also read YES, in any case.
                    chkcol = msfg1.Col
                    msfg1.Col = 3
                    msfg1.CellPictureAlignment = wingridCAERPV1.FlexPictureAlignmentConstants.flexAlignRightCenter
                    msfg1.CellPicture = WingridCellPicture(curdir1 & "\Icons\json.bmp", 0, 0, 0, 0)
                    msfg1.Col = chkcol
                End If

                '15.03.2020
                If frm = "FRMFBT" And getSpaceColSpecialStringValues(jsoninfo, "GETDATA", 0) <> "" Then
                    ' GETDATA holds a column and a period joined by "|". For example, "9|annual"
                    ' puts the icon on column 9, while any text after the bar other than ANNUAL
                    ' adds no icon.
                    tmplist = getSpaceColSpecialStringValues(jsoninfo, "GETDATA", 0)
                    If UCase(Trim(Mid(tmplist, InStr(1, tmplist, "|") + 1))) = "ANNUAL" Then
                        chkcol = msfg1.Col
                        msfg1.Col = Val(Mid(tmplist, 1, InStr(1, tmplist, "|") - 1))
                        msfg1.CellPictureAlignment = wingridCAERPV1.FlexPictureAlignmentConstants.flexAlignRightCenter
                        msfg1.CellPicture = WingridCellPicture(curdir1 & "\Icons\json.bmp", 0, 0, 0, 0)
                        msfg1.Col = chkcol
                    End If
                End If

            End If

        End If

        ' Fill_ReturnFilllingstage runs only outside child windows, and only for GST on FRMFBT.
        If Not inchildwindow Then
            If GST_Software = 1 And frm = "FRMFBT" Then
                Fill_ReturnFilllingstage(msfg1, rw, jsoninfo)
            End If
        End If
        ' The $%LW$% marker is matched in any case. It sets column 1's picture after the subwindow
        ' and Excel icons, so it replaces either of them.
        If InStr(1, jsoninfo, "$%LW$%", CompareMethod.Text) > 0 Then
            msfg1.Col = 1
            msfg1.CellPictureAlignment = wingridCAERPV1.FlexPictureAlignmentConstants.flexAlignRightCenter
            msfg1.CellPicture = WingridCellPicture(curdir1 & "\Icons\linkedsw.ico", 0, 0, 0, 0)
        End If

        ' Notify icons of kinds NI and WI are set for this row, with NI also given the column-27
        ' string. FRM16 is added only outside GST on the main form.
        set_unset_notifyicon_forcell(msfg1, rw, True, "NI", jsoninfo)
        set_unset_notifyicon_forcell(msfg1, rw, True, "WI", "")

        If GST_Software = 0 Then
            If frm = "FRMMAIN" Then
                set_unset_notifyicon_forcell(msfg1, rw, True, "FRM16", "")
            End If
        End If

        Call SetUnsetHelpPic(msfg1, rw, False, jsoninfo)

        ' coltocheck now holds column 20, which both the Excel-icon check here and the alignment
        ' step further down read.
        coltocheck = msfg1.get_TextMatrix(rw, 20)

        If Not (GST_Software = 1 And flgExcelImport > 0) Then
            If frm = "FRMFORMS" Then
                If UCase(Trim(getGridname(msfg1))) = "MSFGFORM1" Then
                    '*E&* in bitmap dropdown
                    If InStr(1, Trim(remove_imported_sw_identity(coltocheck)), "±E±") > 0 Then
                        ' A ±E± marker in column 20, checked after remove_imported_sw_identity,
                        ' puts a left-aligned Excel icon on column 1 of MSFGFORM1 on FRMFORMS.
                        msfg1.Row = rw
                        msfg1.Col = 1
                        msfg1.CellPicture = WingridCellPicture(curdir1 & "\Icons\Excel.ico", 0, 0, 0, 0)
                        msfg1.CellPictureAlignment = wingridCAERPV1.FlexPictureAlignmentConstants.flexAlignLeftCenter
                    End If
                End If
            End If
        End If

        ' When column 23 holds a comma list, the column named in column 12 gets gridbkcolor as its
        ' text colour. If column 12 lists several columns, the last one is used: "5,8" gives
        ' column 8.
        currformat = msfg1.get_TextMatrix(rw, 23)
        colorcolt = msfg1.get_TextMatrix(rw, 12)
        If Trim(currformat) <> "-" And Trim(currformat) <> "" Then
            If InStr(1, currformat, ",") > 0 Then
                msfg1.Row = rw
                If InStr(colorcolt, ",") = 0 Then
                    msfg1.Col = Val(colorcolt)
                Else
                    msfg1.Col = Val(Mid(colorcolt, InStrRev(colorcolt, ",") + 1))
                End If
                If Not RangeLastRow = -1 Then
                    msfg1.RowSel = RangeLastRow
                End If
                msfg1.CellForeColor = ColorTranslator.FromOle(gridbkcolor)
            End If
        End If

        ' SetControl_Cols with "C" runs for a code containing \C, in any case, unless styling is
        ' SUB.
        If nofontset <> "SUB" Then
            If InStr(1, UCase(clrcolr), "C") > 0 Then
                If InStr(1, UCase(clrcolr), "\C") > 0 Then
                    SetControl_Cols(msfg1, "C", rw)
                End If
            End If
        End If

        If InStr(1, UCase(jsoninfo), "$%TLY$%") > 0 Then
            msfg1.Row = rw
            SetControl_Cols(msfg1, "$%TLY$%", rw)
        End If

        ' AlignMiddleRight runs for the same row and range, given the column-27 string.
        AlignMiddleRight(msfg1, rw, RangeLastRow, jsoninfo)

        ' Column 20's alignment data is the part before any ±, so "abc±E±" is passed to aligning
        ' as "abc". Blank or "-" skips the call.
        bb = Trim(coltocheck)
        If InStr(bb, "±") > 0 Then
            bb = Trim(Mid(bb, 1, InStr(bb, "±") - 1))
        End If
        If bb <> "-" And bb <> "" Then
            aligning(msfg1, rw, bb, RangeLastRow)
        End If

        ' Column 0 gets the control's back colour for both background and text, which makes its
        ' text match the background. The main form is exempt, as are GST Excel imports and non-GST
        ' 92E imports.
        If Not (GST_Software = 1 And flgExcelImport > 0) Then

            If Not (flgExcelImport > 0 And GST_Software = 0 And special_sw_name = "92E") Then
                If UCase(frm) <> "FRMMAIN" Then
                    msfg1.Col = 0
                    msfg1.CellBackColor = msfg1.CtlBackColor
                    msfg1.CellForeColor = msfg1.CellBackColor
                End If
            End If
        End If

        ' Entries whose column number appears in column 12's comma list get setIOCellColor.
        ' Wrapping both sides in commas makes the match whole-number: column 3 matches ",3,13,"
        ' but not ",13,". With no column-11 list, col stays 0 and the loop does not run.
        For lcv = 0 To col - 1
            If InStr(1, "," & Trim(colorcolt) & ",", "," & CStr(Val(colorindex(lcv, 1))) & ",") > 0 Then
                setIOCellColor(msfg1, msfg1.Row, Val(colorindex(lcv, 1)), RangeLastRow, colorindex(lcv, 2), coltocheck, jsoninfo)
            End If

        Next lcv

        Array.Clear(colorindex, 0, colorindex.Length)

        Dim tmpstr As String = ""
        Dim char_format() As String
        Dim num_count1 As Integer
        Dim ctr1 As Integer
        Dim char_colret() As String
        Dim count1 As Integer
        Dim count111 As Integer
        Dim ctr As Integer
        Dim char_mergecell() As String

        ' CEL_FRMT in the column-27 string holds items separated by "|", each split on "/". For
        ' example, "COLR/4,5/RED" colours columns 4 and 5. The third part is either a numeric OLE
        ' colour or RED or YELLOW, and any other name leaves the colour unchanged. A COLR item
        ' with fewer than three parts raises an error that goes to the handler.
        If InStr(1, jsoninfo, "CEL_FRMT", CompareMethod.Text) > 0 Then
            tmpstr = getSpaceColSpecialStringValues(jsoninfo, "CEL_FRMT", 0)
            If Trim(tmpstr) <> "" Then
                char_format = Split(tmpstr, "|")
                If tmpstr = "" Then
                    num_count1 = -1
                Else
                    num_count1 = UBound(char_format)
                End If

                For ctr1 = LBound(char_format) To num_count1
                    If Trim(char_format(ctr1)) <> "" Then
                        char_colret = Split(Trim(char_format(ctr1)), "/")
                        count1 = UBound(char_colret)
                        '
                        If Trim(char_colret(0)) <> "" Then
                            tmpstr = UCase(Trim(char_colret(0)))
                            If tmpstr = "COLR" Then
                                If Trim(char_colret(1)) <> "" Then
                                    char_mergecell = Split(Trim(char_colret(1)), ",")
                                    count111 = UBound(char_mergecell)

                                    For ctr = LBound(char_mergecell) To count111
                                        If (Not Trim(char_mergecell(ctr)) = "") Then
                                            If IsNumeric(Trim(char_mergecell(ctr))) Then
                                                msfg1.Col = CInt(Trim(char_mergecell(ctr)))
                                                If IsNumeric(Trim(char_colret(2))) Then
                                                    msfg1.CellForeColor = ColorTranslator.FromOle(CInt(Trim(char_colret(2))))
                                                Else
                                                    Select Case UCase(Trim(char_colret(2)))
                                                        Case "RED"
                                                            msfg1.CellForeColor = Color.Red
                                                        Case "YELLOW"
                                                            msfg1.CellForeColor = Color.Yellow
                                                    End Select
                                                End If
                                            End If
                                        End If
                                    Next
                                End If

                            ElseIf tmpstr = "MERGE" Then
                                ' MERGE turns on merging for row rw and passes its second part
                                ' unchanged as the row's merge range.
                                If Trim(char_colret(1)) <> "" Then
                                    msfg1.MergeCells = 6
                                    msfg1.MergeRow(rw) = True
                                    msfg1.MergeRowRange(rw) = char_colret(1)
                                End If
                            End If
                        End If
                    End If
                Next
                char_format = Nothing
                char_colret = Nothing
                char_mergecell = Nothing

            End If
        End If

        ' Moving back to the column saved on entry leaves the cursor column as it was before the
        ' call.
        msfg1.Col = currcol

        no_rwcl_chg = selmodeset
        If Not RangeLastRow = -1 Then
            msfg1.FillStyle = tmpListFill
        End If

        Exit Sub
' On any error the flag and the range-mode fill style are restored, and the message is logged with
' " formatgrid" appended.
ErrorHandler:
        no_rwcl_chg = selmodeset
        If Not RangeLastRow = -1 Then
            msfg1.FillStyle = tmpListFill
        End If

        tmpstr = Err.Description & " formatgrid "
        msglog(tmpstr, False, True)
    End Sub
End Module
