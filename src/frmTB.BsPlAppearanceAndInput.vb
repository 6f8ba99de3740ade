' Formats a balance-sheet or profit-and-loss grid and commits edits made in the txtBSPL text box.
' SetAppearenceBsPL bolds the heading rows and picks the P&L or B/S column indexes from StrType.
' It then shows, hides or sizes the previous-year and sub-amount columns according to options-grid
' values, and writes year captions derived from ay_First_part. Finally it reformats the amount
' cells and draws the less lines. Both procedures save ExitRowColChange, force it to True while
' they work, and restore it on the normal path and in the error handler.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility.VB6.Support

Partial Friend Class frmTB
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' FirstRow is ByRef and is handed back to the caller as the first row whose column 0 is blank.
    ''' heading_row must be at least 1, because the row above it is also styled. If StrType is
    ''' neither "P&amp;L" nor "B/S", every column local stays 0.
    ''' </summary>
    Private Sub SetAppearenceBsPL(ByRef MsfgCurr As AxwingridCAERPV1.Axwingrid, ByRef heading_row As Integer _
            , ByRef StrType As String, ByRef FirstRow As Integer _
             , Optional ByRef Is_Vertical As Boolean = False)
        Dim DespCol1 As Integer
        Dim DespCol2 As Integer
        Dim AmtCol1 As Integer
        Dim AmtCol2 As Integer
        Dim PrevAmtCol1 As Integer
        Dim PrevAmtCol2 As Integer
        Dim MainamtCol1 As Integer
        Dim MainamtCol2 As Integer
        Dim ArgCol1 As Integer
        Dim ArgCol2 As Integer
        Dim TBIndexCol1 As Integer
        Dim TBIndexCol2 As Integer
        Dim TempStr As String
        Dim IsOptGrdValue As String
        Dim i As Integer
        Dim ExitRowCol As Boolean
        Dim headerRowNum As Integer
        ' The caller's ExitRowColChange is kept here so that both exit paths can put it back after
        ' it is forced to True.
        On Error GoTo ErrHndl
        ExitRowCol = ExitRowColChange
        ExitRowColChange = True
        ' Captions are written to the row that getrownum finds for "header", which may differ from
        ' heading_row.
        headerRowNum = getrownum("header", 0, MsfgCurr, 1)

        ' With flexFillRepeat, each Cell* assignment below applies to the whole Row..RowSel by
        ' Col..ColSel block. It is switched back to flexFillSingle at the end and in the handler.
        MsfgCurr.FillStyle = wingridCAERPV1.FlexFillStyleConstants.flexFillRepeat

        ' The rows heading_row-1, heading_row and heading_row+1 are bolded across every column
        ' with the same fore color; only the third also gets the light grey back color.
        MsfgCurr.Row = heading_row - 1
        MsfgCurr.RowSel = heading_row - 1
        MsfgCurr.Col = 0
        MsfgCurr.ColSel = MsfgCurr.Cols - 1
        MsfgCurr.CellFontBold = True
        MsfgCurr.CellForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)

        MsfgCurr.Row = heading_row
        MsfgCurr.RowSel = heading_row
        MsfgCurr.Col = 0
        MsfgCurr.ColSel = MsfgCurr.Cols - 1
        MsfgCurr.CellFontBold = True
        MsfgCurr.CellForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)

        MsfgCurr.Row = heading_row + 1
        MsfgCurr.RowSel = heading_row + 1
        MsfgCurr.Col = 0
        MsfgCurr.ColSel = MsfgCurr.Cols - 1
        MsfgCurr.CellBackColor = System.Drawing.ColorTranslator.FromOle(&HF0F0F0)
        MsfgCurr.CellFontBold = True
        MsfgCurr.CellForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)

        ' Each branch copies that statement's column constants into locals, so the code after the
        ' If can work with either grid.
        If StrType = "P&L" Then
            DespCol1 = PLDespCol1
            DespCol2 = PLDespCol2

            AmtCol1 = PLAmtCol1
            AmtCol2 = PLAmtCol2
            MainamtCol1 = PLMainamtCol1
            MainamtCol2 = PLMainamtCol2

            PrevAmtCol1 = PLPrevAmtCol1
            PrevAmtCol2 = PLPrevAmtCol2
            ' When the layout is not vertical, the OptGrdSchPLLevel option set to "NO" hides both
            ' sub-amount columns by giving them zero width.
            If Is_Vertical = False Then

                IsOptGrdValue = GetOptionsGridValue(OptGrdSchPLLevel)
                If UCase(Trim(IsOptGrdValue)) = "NO" Then
                    MsfgCurr.ColWidth(AmtCol1) = 0
                    MsfgCurr.ColWidth(AmtCol2) = 0
                End If
            End If

            ArgCol1 = PLArgCol1
            ArgCol2 = PLArgCol2

            TBIndexCol1 = PLTBIndexCol1
            TBIndexCol2 = PLTBIndexCol2

            IsOptGrdValue = OptGrdPrevYrView
            If UCase(Trim(GetOptionsGridValue(IsOptGrdValue))) = "YES" Then
                ' Example of the caption: ay_First_part "2023" gives (2023-1) & "-" &
                ' Mid("2023",3,2) = "2022-23". The vertical domestic-company layout omits the "
                ' (Rs.)" suffix that the Else branch adds.
                If IsTBvertical() = True And ay_First_part >= "2022" And UCase(select_status) = "DOMESTIC COMPANY" Then
                    MsfgCurr.TextMatrix(headerRowNum, MainamtCol1) = (ay_First_part - 1) & "-" & Mid(ay_First_part, 3, 2)
                    MsfgCurr.TextMatrix(headerRowNum, MainamtCol2) = (ay_First_part - 1) & "-" & Mid(ay_First_part, 3, 2)
                    ' In this layout the first main-amount column gets one 6.5th of the grid
                    ' width, converted to twips.
                    MsfgCurr.ColWidth(MainamtCol1) = (PixelsToTwipsX(MsfgCurr.Width) / 6.5)
                Else
                    MsfgCurr.TextMatrix(headerRowNum, MainamtCol1) = (ay_First_part - 1) & "-" & Mid(ay_First_part, 3, 2) & " (Rs.)"
                    MsfgCurr.TextMatrix(headerRowNum, MainamtCol2) = (ay_First_part - 1) & "-" & Mid(ay_First_part, 3, 2) & " (Rs.)"
                End If

                MsfgCurr.TextMatrix(headerRowNum, PrevAmtCol1) = "Previous Year"
                MsfgCurr.TextMatrix(headerRowNum, PrevAmtCol2) = "Previous Year"

                ' The previous-year headers are right-aligned only for the non-vertical layout
                ' from year 2023 on.
                If Is_Vertical = False And ay_First_part >= 2023 Then
                    With MsfgCurr
                        .Col = PrevAmtCol1
                        .Row = headerRowNum
                        .CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignRightCenter

                        .Col = PrevAmtCol2
                        .Row = headerRowNum
                        .CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignRightCenter
                    End With
                End If

                ' Because FillStyle is repeat, setting RowSel to the last row shades each
                ' previous-year column from below the heading down to the bottom.
                With MsfgCurr
                    .Col = PrevAmtCol1
                    .Row = heading_row + 1
                    .RowSel = .Rows - 1
                    .FillStyle = wingridCAERPV1.FlexFillStyleConstants.flexFillRepeat

                    .CellBackColor = System.Drawing.ColorTranslator.FromOle(&HF0F0F0)


                    .Col = PrevAmtCol2
                    .Row = heading_row + 1
                    .RowSel = .Rows - 1
                    .FillStyle = wingridCAERPV1.FlexFillStyleConstants.flexFillRepeat
                    .CellBackColor = System.Drawing.ColorTranslator.FromOle(&HF0F0F0)
                End With

                ' The width is one tenth plus one 195th of the grid width. For example, 19500
                ' twips gives 1950 + 100 = 2050.
                MsfgCurr.ColWidth(PrevAmtCol1) = (PixelsToTwipsX(MsfgCurr.Width) / 10) + (PixelsToTwipsX(MsfgCurr.Width) / 195)
                If Is_Vertical = False Then
                    MsfgCurr.ColWidth(PrevAmtCol2) = (PixelsToTwipsX(MsfgCurr.Width) / 10) + (PixelsToTwipsX(MsfgCurr.Width) / 195)
                Else
                    ' In the vertical layout only the first previous-year column stays visible.
                    MsfgCurr.ColWidth(PrevAmtCol2) = 0
                End If

            Else
                ' With the previous-year view off, the main captions are cleared only for the
                ' vertical domestic-company case. Both previous-year columns are always hidden.
                If IsTBvertical() = True And ay_First_part >= "2022" And UCase(select_status) = "DOMESTIC COMPANY" Then
                    MsfgCurr.TextMatrix(headerRowNum, MainamtCol1) = ""
                    MsfgCurr.TextMatrix(headerRowNum, MainamtCol2) = ""
                End If

                MsfgCurr.ColWidth(PrevAmtCol1) = 0

                MsfgCurr.ColWidth(PrevAmtCol2) = 0
            End If
        ElseIf StrType = "B/S" Then
            DespCol1 = BSDespCol1
            DespCol2 = BSDespCol2

            AmtCol1 = BSAmtCol1
            AmtCol2 = BSAmtCol2
            MainamtCol1 = BSMainamtCol1
            MainamtCol2 = BSMainamtCol2

            PrevAmtCol1 = BSPrevAmtCol1
            PrevAmtCol2 = BSPrevAmtCol2
            ' Unlike P&L, the B/S level option is applied whatever the value of Is_Vertical.
            IsOptGrdValue = GetOptionsGridValue(OptGrdSchBSLevel)
            If UCase(Trim(IsOptGrdValue)) = "NO" Then
                MsfgCurr.ColWidth(AmtCol1) = 0
                MsfgCurr.ColWidth(AmtCol2) = 0
            End If

            ArgCol1 = BSArgCol1
            ArgCol2 = BSArgCol2
            TBIndexCol1 = BSTBIndexCol1
            TBIndexCol2 = BSTBIndexCol2

            IsOptGrdValue = OptGrdPrevYrView
            If UCase(Trim(GetOptionsGridValue(IsOptGrdValue))) = "YES" Then
                If IsTBvertical() = True And ay_First_part >= "2022" And UCase(select_status) = "DOMESTIC COMPANY" Then
                    MsfgCurr.TextMatrix(headerRowNum, MainamtCol1) = (ay_First_part - 1) & "-" & Mid(ay_First_part, 3, 2)
                    MsfgCurr.TextMatrix(headerRowNum, MainamtCol2) = (ay_First_part - 1) & "-" & Mid(ay_First_part, 3, 2)
                Else
                    MsfgCurr.TextMatrix(headerRowNum, MainamtCol1) = (ay_First_part - 1) & "-" & Mid(ay_First_part, 3, 2) & " (Rs.)"
                    MsfgCurr.TextMatrix(headerRowNum, MainamtCol2) = (ay_First_part - 1) & "-" & Mid(ay_First_part, 3, 2) & " (Rs.)"
                End If
                MsfgCurr.TextMatrix(headerRowNum, PrevAmtCol1) = "Previous Year"
                MsfgCurr.TextMatrix(headerRowNum, PrevAmtCol2) = "Previous Year"



                If Is_Vertical = False And ay_First_part >= 2023 Then
                    With MsfgCurr
                        .Col = PrevAmtCol1
                        .Row = headerRowNum
                        .CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignRightCenter

                        .Col = PrevAmtCol2
                        .Row = headerRowNum
                        .CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignRightCenter
                    End With
                End If


                With MsfgCurr
                    .Col = PrevAmtCol1
                    .Row = heading_row + 1
                    .RowSel = .Rows - 1
                    .FillStyle = wingridCAERPV1.FlexFillStyleConstants.flexFillRepeat
                    .CellBackColor = System.Drawing.ColorTranslator.FromOle(&HF0F0F0)


                    .Col = PrevAmtCol2
                    .Row = heading_row + 1
                    .RowSel = .Rows - 1
                    .FillStyle = wingridCAERPV1.FlexFillStyleConstants.flexFillRepeat
                    .CellBackColor = System.Drawing.ColorTranslator.FromOle(&HF0F0F0)
                End With

                ' B/S columns share one 12.8th of the grid width, so 12800 twips gives 1000 per
                ' column. AmtCol widths are set again only when the level option is not "NO",
                ' which keeps the earlier hiding in place.
                MsfgCurr.ColWidth(PrevAmtCol1) = (PixelsToTwipsX(MsfgCurr.Width) / 12.8)
                IsOptGrdValue = OptGrdSchBSLevel
                If UCase(Trim(GetOptionsGridValue(IsOptGrdValue))) <> "NO" Then
                    MsfgCurr.ColWidth(AmtCol1) = (PixelsToTwipsX(MsfgCurr.Width) / 12.8)
                End If
                ' The vertical domestic-company layout widens the first main-amount column to one
                ' 6.5th, the same as P&L.
                If IsTBvertical() = True And ay_First_part >= "2022" And UCase(select_status) = "DOMESTIC COMPANY" Then
                    MsfgCurr.ColWidth(MainamtCol1) = (PixelsToTwipsX(MsfgCurr.Width) / 6.5)
                Else
                    MsfgCurr.ColWidth(MainamtCol1) = (PixelsToTwipsX(MsfgCurr.Width) / 12.8)
                End If

                ' In the vertical layout only PrevAmtCol2 is hidden; the widths of AmtCol2 and
                ' MainamtCol2 are left as they were.
                If Is_Vertical = False Then
                    MsfgCurr.ColWidth(PrevAmtCol2) = (PixelsToTwipsX(MsfgCurr.Width) / 12.8)
                    IsOptGrdValue = OptGrdSchBSLevel
                    If UCase(Trim(GetOptionsGridValue(IsOptGrdValue))) <> "NO" Then
                        MsfgCurr.ColWidth(AmtCol2) = (PixelsToTwipsX(MsfgCurr.Width) / 12.8)
                    End If
                    MsfgCurr.ColWidth(MainamtCol2) = (PixelsToTwipsX(MsfgCurr.Width) / 12.8)
                Else
                    MsfgCurr.ColWidth(PrevAmtCol2) = 0
                End If
            Else
                If IsTBvertical() = True And ay_First_part >= "2022" And UCase(select_status) = "DOMESTIC COMPANY" Then
                    MsfgCurr.TextMatrix(headerRowNum, MainamtCol1) = ""
                    MsfgCurr.TextMatrix(headerRowNum, MainamtCol2) = ""
                End If

                MsfgCurr.ColWidth(PrevAmtCol1) = 0

                MsfgCurr.ColWidth(PrevAmtCol2) = 0
            End If
        End If

        ' The main amounts in the last row are overwritten with whatever CheckForDecimal returns,
        ' even an empty result, unlike in the loop below.
        MsfgCurr.TextMatrix(MsfgCurr.Rows - 1, MainamtCol1) = CheckForDecimal(MsfgCurr.TextMatrix(MsfgCurr.Rows - 1, MainamtCol1), False, "")
        MsfgCurr.TextMatrix(MsfgCurr.Rows - 1, MainamtCol2) = CheckForDecimal(MsfgCurr.TextMatrix(MsfgCurr.Rows - 1, MainamtCol2), False, "")

        ' The search starts at the header row and stops at the first row with an empty column 0.
        ' If no such row exists, FirstRow stays at the header row.
        FirstRow = getrownum("header", 0, MsfgCurr, 1)


        For i = FirstRow To MsfgCurr.Rows - 1
            If MsfgCurr.TextMatrix(i, 0) = "" Then
                FirstRow = i
                Exit For
            End If
        Next
        ' The decimal-formatted cells are replaced only when CheckForDecimal returns text, so a
        ' blank result keeps the original value. The previous-year cells are always replaced by
        ' the result of GetNegetiveAmt.
        For i = FirstRow To MsfgCurr.Rows - 1
            TempStr = CheckForDecimal(MsfgCurr.TextMatrix(i, MainamtCol1), False, "")
            If TempStr <> "" Then
                MsfgCurr.TextMatrix(i, MainamtCol1) = TempStr
            End If
            TempStr = CheckForDecimal(MsfgCurr.TextMatrix(i, MainamtCol2), False, "")
            If TempStr <> "" Then
                MsfgCurr.TextMatrix(i, MainamtCol2) = TempStr
            End If
            TempStr = CheckForDecimal(MsfgCurr.TextMatrix(i, AmtCol1), False, "")
            If TempStr <> "" Then
                MsfgCurr.TextMatrix(i, AmtCol1) = TempStr
            End If

            TempStr = CheckForDecimal(MsfgCurr.TextMatrix(i, AmtCol2), False, "")
            If TempStr <> "" Then
                MsfgCurr.TextMatrix(i, AmtCol2) = TempStr
            End If
            MsfgCurr.TextMatrix(i, PrevAmtCol1) = GetNegetiveAmt(MsfgCurr.TextMatrix(i, PrevAmtCol1), False)
            MsfgCurr.TextMatrix(i, PrevAmtCol2) = GetNegetiveAmt(MsfgCurr.TextMatrix(i, PrevAmtCol2), False)

        Next i
        ' The less lines are drawn for the left and right halves using each half's amount,
        ' argument and TB-index columns.
        PutLessLines(MsfgCurr, AmtCol1, ArgCol1, TBIndexCol1, False)
        PutLessLines(MsfgCurr, AmtCol2, ArgCol2, TBIndexCol2, False)
        IsOptGrdValue = OptGrdSchStyle
        ' With the single-column schedule style, the schedule grid MsfgSch is also processed,
        ' whichever grid MsfgCurr is.
        If UCase(UCase(Trim(GetOptionsGridValue(IsOptGrdValue)))) = "SINGLE COLUMN" Then
            PutLessLines(MsfgSch, SchRsCol, SchOrgNumCol, SchTBIndexCol, True)
        End If

        ExitRowColChange = ExitRowCol
        ' This resets the fill mode so that later single-cell property assignments on the grid do
        ' not spread over a selection.
        MsfgCurr.FillStyle = wingridCAERPV1.FlexFillStyleConstants.flexFillSingle
Exit Sub
' On any error the flag and fill style are restored and the message is logged with the procedure
' name. FirstRow may be left unchanged.
ErrHndl:
        ExitRowColChange = ExitRowCol
        msglog((Err.Description) & Space(10) & "SetAppearenceBsPL", False, True)
        MsfgCurr.FillStyle = wingridCAERPV1.FlexFillStyleConstants.flexFillSingle
    End Sub

    ''' <summary>
    ''' Enter or Escape commits the edit by calling the Leave handler directly. The Leave event can
    ''' run that logic again when focus actually moves.
    ''' </summary>
    Private Sub txtBSPl_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtBSPL.KeyDown
        Dim KeyCode As Integer = eventArgs.KeyCode
        Dim Shift As Integer = eventArgs.KeyData \ &H10000
        On Error GoTo ErrHandler
        If KeyCode = System.Windows.Forms.Keys.Enter Or KeyCode = System.Windows.Forms.Keys.Escape Then
            txtBSPL_Leave(txtBSPL, New System.EventArgs())
        End If
        ' A key code of 0, which another handler may have set, suppresses the keystroke.
        If KeyCode = 0 Then
            eventArgs.SuppressKeyPress = True
        End If
        Exit Sub
ErrHandler:
        msglog((Err.Description) & Space(10) & "txtBSPl_KeyDown", False, True)
    End Sub

    ''' <summary>
    ''' The B/S grid takes priority when both grids are visible, and nothing is committed when
    ''' neither is. The log label reads txtBSPL_LostFocus.
    ''' </summary>
    Private Sub txtBSPL_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtBSPL.Leave
        Dim ExitRowCol As Boolean
        On Error GoTo ErrHndl
        ExitRowCol = ExitRowColChange
        ExitRowColChange = True

        If MsfgBS.Visible = True Then
            TextLostFocus(MsfgBS, "B/S")
        ElseIf MsfgPL.Visible = True Then
            TextLostFocus(MsfgPL, "P&L")
        End If

        ' The flag is restored only after TextLostFocus returns, so any grid events raised during
        ' the commit still see it as True.
        ExitRowColChange = ExitRowCol

        Exit Sub
ErrHndl:
        ExitRowColChange = ExitRowCol
        msglog((Err.Description) & Space(10) & "txtBSPL_LostFocus", False, True)
    End Sub
End Class
