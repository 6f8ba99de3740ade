' Builds and reorders the schedule grid MsfgSch so that its P&L schedules follow the order in
' which MsfgPL refers to them. LoadSchDesign appends a heading row for one schedule type and
' labels its amount columns from option-grid settings and the assessment year. RearrangeSch walks
' the MsfgPL references in two passes and, for each one, finds both the slot the schedule should
' hold and the row where it now sits. It then calls ShiftSch, which moves that schedule's whole
' block of rows. Each routine logs any runtime error, tagged with its own name, through msglog and
' returns, keeping any grid changes already made.
Imports ADODB
Imports wingridCAERPV1.FlexAlignmentConstants
Imports wingridCAERPV1.FlexFillStyleConstants

Partial Friend Class frmTB
    Inherits System.Windows.Forms.Form

#Region "Variable Declaration"
#End Region

#Region "        Rearrange the Schedule Data's"
    ''' <summary>
    ''' Starts scanning MsfgPL at heading_row and puts the schedule named by the nth non-empty
    ''' reference into the slot of the nth schedule row whose type is P&amp;L and whose SCHORGNUM
    ''' argument is non-empty.
    ''' </summary>
    Private Sub RearrangeSch(ByVal heading_row As Integer)
        On Error GoTo ErrHand
        Dim DrOrCr As Integer, PLCol As Integer, PLOrgCol As Integer
        Dim SchOrgNumLen As Integer
        Dim BsPlRow As Integer, SchRow As Integer, last_pl_row As Integer
        Dim MapRow As Integer, curActPlRow As Integer
        Dim PL_count As Integer, msg As String
        Dim PLSchCount As Integer

        ' The first pass reads PLOrgSchCol2/PLSchCol2 and the second reads PLOrgSchCol1/PLSchCol1;
        ' PL_count is not reset between passes, so numbering in the second pass carries on from
        ' where the first pass stopped.
        last_pl_row = 0 : PL_count = 0 : DrOrCr = 1
        Do While DrOrCr <= 2
            If DrOrCr = 1 Then
                PLOrgCol = PLOrgSchCol2 : PLCol = PLSchCol2
            ElseIf DrOrCr = 2 Then
                PLOrgCol = PLOrgSchCol1 : PLCol = PLSchCol1
            End If
            For BsPlRow = heading_row To MsfgPL.Rows - 1
                If Trim(MsfgPL.TextMatrix(BsPlRow, PLOrgCol)) <> "" Then
                    ' curActPlRow (the nth P&L slot) and MapRow (where the matching schedule sits)
                    ' start at -1 and are filled in by whichever row the scan reaches first; the
                    ' move happens as soon as both are known.
                    PL_count = PL_count + 1 : curActPlRow = -1 : MapRow = -1
                    last_pl_row = 0 : PLSchCount = 0
                    ' Rows 0 and 1 of MsfgSch are never examined; only rows that start a P&L
                    ' schedule are counted.
                    For SchRow = 2 To MsfgSch.Rows - 1
                        SchOrgNumLen = Len(getArgColVal(SCHORGNUM, Trim(MsfgSch.TextMatrix(SchRow, SchOrgNumCol))))
                        If SchOrgNumLen <> 0 And UCase(Trim(MsfgSch.TextMatrix(SchRow, SchTypeCol))) = "P&L" Then
                            last_pl_row = last_pl_row + 1 : PLSchCount = PLSchCount + 1
                            ' Reaching the nth P&L heading row marks the target slot; if the
                            ' matching schedule was already met higher up, it is moved up into
                            ' this slot.
                            If PLSchCount = PL_count Then
                                curActPlRow = SchRow
                                If MapRow > 0 Then ShiftSch(curActPlRow, MapRow) : Exit For
                            End If
                            ' A number match at the nth row itself means the schedule is already
                            ' in place, so nothing moves; a match anywhere else records the source
                            ' row and moves it down once the slot has been found.
                            If Trim(MsfgSch.TextMatrix(SchRow, SchNumCol)) = Trim(MsfgPL.TextMatrix(BsPlRow, PLCol)) Then
                                If last_pl_row <> PL_count Then
                                    MapRow = SchRow
                                    If curActPlRow > 0 Then
                                        ShiftSch(curActPlRow, MapRow) : Exit For
                                    End If
                                Else : Exit For
                                End If
                            End If
                        End If
                    Next
                End If
            Next
            DrOrCr = DrOrCr + 1
        Loop
        Exit Sub
ErrHand:
        msg = Err.Description & Space(10) & "RearrangeSch"
        Call msglog(msg, False, True)
    End Sub

    ''' <summary>
    ''' Moves the block of rows that starts at PLCurrRow so that it starts at PLActRow, copying text
    ''' and cell format one row at a time. Both arguments are ByRef and are changed as rows shift,
    ''' so callers must not reuse them afterwards.
    ''' </summary>
    Private Sub ShiftSch(ByRef PLActRow As Integer, ByRef PLCurrRow As Integer)
        On Error GoTo ErrHand
        Dim RearrangePLCount As Integer, SchOrgLen As Integer
        Dim RefRow As Integer, LoopCnt As Integer, ScheduleCol As Integer
        Dim OrgNum As String, equaldestnsrce As Boolean
        Dim opt As String, FormatRefRow As Integer
        Dim opt1 As String
        equaldestnsrce = False
        opt1 = OptGrdSchStyle

        If UCase(GetOptionsGridValue(opt1)) = "SEPARATE COLUMNS" Then
            equaldestnsrce = True
        End If
        ' FormatRefRow = 1 means the target lies above or at the source, so every inserted row
        ' pushes the source down by one and the insert point has to advance.
        If PLActRow > PLCurrRow Then
            FormatRefRow = 0
        Else : FormatRefRow = 1
        End If
        RearrangePLCount = 0
        ' Counts the rows of the block. With PLCurrRow = 10, body rows 11 and 12, and row 13
        ' starting the next schedule (or holding another type), the count reaches 3 on row 13,
        ' which covers rows 10 to 12.
        For RefRow = PLCurrRow + 1 To MsfgSch.Rows - 1
            RearrangePLCount = RearrangePLCount + 1 : OrgNum = SCHORGNUM
            SchOrgLen = Len(getArgColVal(OrgNum, Trim(MsfgSch.TextMatrix(RefRow, SchOrgNumCol))))
            If SchOrgLen <> 0 Then Exit For
            If UCase(Trim(MsfgSch.TextMatrix(PLCurrRow, SchTypeCol))) <> UCase(Trim(MsfgSch.TextMatrix(RefRow, SchTypeCol))) Then Exit For
        Next
        ' If the scan ran off the grid without meeting a stopping row, the last row was not
        ' counted; for example, Rows = 13 and PLCurrRow = 10 give 2 + 1 = 3.
        If RefRow > MsfgSch.Rows - 1 Then RearrangePLCount = RearrangePLCount + 1
        For LoopCnt = 1 To RearrangePLCount
            ' Inserts a blank row at the target and copies the current source row into it. When
            ' the target lies below the source, removing the source row pulls the target position
            ' up by one, so the next insert at the same index lands right after the row just
            ' copied.
            MsfgSch.AddItem("", PLActRow)
            If FormatRefRow = 1 Then PLCurrRow = PLCurrRow + 1
            For ScheduleCol = 0 To MsfgSch.Cols - 1
                MsfgSch.TextMatrix(PLActRow, ScheduleCol) = MsfgSch.TextMatrix(PLCurrRow, ScheduleCol)
                CopyBSPLFormat(MsfgSch, PLActRow, PLCurrRow, ScheduleCol)
            Next
            If FormatRefRow = 1 Then PLActRow = PLActRow + 1

            ' Deleting the source row brings the next row of the block up to index PLCurrRow for
            ' the next iteration.
            MsfgSch.RemoveItem(PLCurrRow)

        Next
        Exit Sub
ErrHand:
        opt = Err.Description & Space(10) & "ShiftSch"
        Call msglog(opt, False, True)
    End Sub

    ''' <summary>
    ''' Appends one heading row for schedule type Type_str to MsfgSch. Its number column, its
    ''' SCHORGNUM marker and its type column are what RearrangeSch later uses to recognise the start
    ''' of a schedule.
    ''' </summary>
    Private Sub LoadSchDesign(ByRef Type_str As String)
        On Error GoTo ErrHand
        Dim opt As String, equaldestnsrce As String
        Dim splyear As String

        opt = OptGrdSchStyle
        equaldestnsrce = UCase(GetOptionsGridValue(opt))
        opt = OptGrdSchLevel
        splyear = GetOptionsGridValue(opt)
        MsfgSch.AddItem("")
        ' The number-column caption is "Note" for balance-sheet type V2 and "Sch." for every other
        ' type.
        If getCurBStype() = "V2" Then
            MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchNumCol) = "Note"
        Else : MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchNumCol) = "Sch."
        End If
        MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchOrgNumCol) = "#SCHDESCR$" & Type_str & "|"
        MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchTypeCol) = Type_str
        MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchDespCol) = ""
        MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchTBIndexCol) = "TBIndex"
        MsfgSch.ColAlignment(SchNumCol) = wingridCAERPV1.FlexAlignmentConstants.FlexAlignCenterCenter
        MsfgSch.ColAlignment(SchDespCol) = wingridCAERPV1.FlexAlignmentConstants.FlexAlignLeftCenter
        ' The amount captions depend on the style option, "SEPARATE COLUMNS" or "SINGLE COLUMN";
        ' any other value leaves the amount columns unlabelled and their alignment unchanged.
        If equaldestnsrce = "SEPARATE COLUMNS" Then

            MsfgSch.ColAlignment(SchDrCol) = wingridCAERPV1.FlexAlignmentConstants.FlexAlignRightCenter
            MsfgSch.ColAlignment(SchCrCol) = wingridCAERPV1.FlexAlignmentConstants.FlexAlignRightCenter

            ' The two extra columns SchDrCol1/SchCrCol1 are cleared and right-aligned only when
            ' the OptGrdSchLevel value is YES; a value other than YES or NO sets no Dr/Cr captions
            ' at this point.
            If UCase(Trim(splyear)) = "YES" Then
                MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchDrCol1) = ""
                MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchDrCol) = "Dr (Rs)"
                MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchCrCol1) = ""
                MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchCrCol) = "Cr (Rs)"
                MsfgSch.ColAlignment(SchDrCol1) = wingridCAERPV1.FlexAlignmentConstants.FlexAlignRightCenter
                MsfgSch.ColAlignment(SchCrCol1) = wingridCAERPV1.FlexAlignmentConstants.FlexAlignRightCenter
            ElseIf UCase(Trim(splyear)) = "NO" Then
                MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchDrCol) = "Dr (Rs)"
                MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchCrCol) = "Cr (Rs)"
            End If
            ' With the previous-year view on, the year caption replaces "Dr (Rs)"/"Cr (Rs)". For
            ' ay_First_part "2023" it is 2022 & "-" & "23", giving "2022-23 Dr" or "2022-23 Dr
            ' (Rs.)".
            opt = OptGrdPrevYrView
            If UCase(Trim(GetOptionsGridValue(opt))) = "YES" Then
                If modTB.IsTBvertical = True Then
                    ' The year is compared as a string, which orders the same way as a number only
                    ' for four-digit years.
                    If (filemodule.ay_First_part >= "2022") Then

                        If UCase(filemodule.select_status) = "DOMESTIC COMPANY" Then
                            MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchDrCol) = filemodule.ay_First_part - 1 & "-" & Mid(filemodule.ay_First_part, 3, 2) & " Dr"
                            MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchCrCol) = filemodule.ay_First_part - 1 & "-" & Mid(filemodule.ay_First_part, 3, 2) & " Cr"
                        Else
                            MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchDrCol) = filemodule.ay_First_part - 1 & "-" & Mid(filemodule.ay_First_part, 3, 2) & " Dr (Rs.)"
                            MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchCrCol) = filemodule.ay_First_part - 1 & "-" & Mid(filemodule.ay_First_part, 3, 2) & " Cr (Rs.)"
                        End If
                    Else
                        MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchDrCol) = filemodule.ay_First_part - 1 & "-" & Mid(filemodule.ay_First_part, 3, 2) & " Dr (Rs.)"
                        MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchCrCol) = filemodule.ay_First_part - 1 & "-" & Mid(filemodule.ay_First_part, 3, 2) & " Cr (Rs.)"
                    End If

                Else
                    MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchDrCol) = filemodule.ay_First_part - 1 & "-" & Mid(filemodule.ay_First_part, 3, 2) & " Dr (Rs.)"
                    MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchCrCol) = filemodule.ay_First_part - 1 & "-" & Mid(filemodule.ay_First_part, 3, 2) & " Cr (Rs.)"
                End If

                MsfgSch.TextMatrix(MsfgSch.Rows - 1, PrevSchDrCol) = "Previous Yr.(Dr)"
                MsfgSch.TextMatrix(MsfgSch.Rows - 1, PrevSchCrCol) = "Previous Yr.(Cr)"

            Else
                ' Without the previous-year view, only a vertical layout, assessment year 2022 or
                ' later and a domestic company together shorten the captions to plain "Dr"/"Cr".
                If modTB.IsTBvertical = True Then

                    If (filemodule.ay_First_part >= "2022") Then

                        If UCase(filemodule.select_status) = "DOMESTIC COMPANY" Then
                            MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchDrCol) = "Dr"
                            MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchCrCol) = "Cr"
                        End If

                    End If
                End If
            End If
        ElseIf equaldestnsrce = "SINGLE COLUMN" Then
            ' In single-column style one amount column holds the caption. The previous-year view
            ' labels only PrevSchDrCol, and the vertical domestic 2022+ case without that view
            ' blanks the caption.
            MsfgSch.ColAlignment(SchRsCol) = wingridCAERPV1.FlexAlignmentConstants.FlexAlignRightCenter
            MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchRsCol) = "Rs"
            opt = OptGrdPrevYrView
            If UCase(Trim(GetOptionsGridValue(opt))) = "YES" Then
                If modTB.IsTBvertical = True Then
                    If (filemodule.ay_First_part >= "2022") Then

                        If UCase(filemodule.select_status) = "DOMESTIC COMPANY" Then
                            MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchRsCol) = filemodule.ay_First_part - 1 & "-" & Mid(filemodule.ay_First_part, 3, 2)
                        Else
                            MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchRsCol) = filemodule.ay_First_part - 1 & "-" & Mid(filemodule.ay_First_part, 3, 2) & " (Rs.)"
                        End If
                    Else
                        MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchRsCol) = filemodule.ay_First_part - 1 & "-" & Mid(filemodule.ay_First_part, 3, 2) & " (Rs.)"
                    End If
                Else
                    MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchRsCol) = filemodule.ay_First_part - 1 & "-" & Mid(filemodule.ay_First_part, 3, 2) & " (Rs.)"
                End If
                MsfgSch.TextMatrix(MsfgSch.Rows - 1, PrevSchDrCol) = "Previous Year"
            Else
                If modTB.IsTBvertical = True Then
                    If (filemodule.ay_First_part >= "2022") Then

                        If UCase(filemodule.select_status) = "DOMESTIC COMPANY" Then
                            MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchRsCol) = ""
                        End If

                    End If
                End If
            End If
            If UCase(Trim(splyear)) = "YES" Then
                MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchRsCol1) = ""
                MsfgSch.ColAlignment(SchRsCol1) = wingridCAERPV1.FlexAlignmentConstants.FlexAlignRightCenter
            ElseIf UCase(Trim(splyear)) = "NO" Then
            End If
        End If
        ' Selects the new row from the number column to the last column so that the colour set
        ' next applies to the whole selection.
        MsfgSch.Row = MsfgSch.Rows - 1
        MsfgSch.RowSel = MsfgSch.Rows - 1
        MsfgSch.Col = SchNumCol
        MsfgSch.ColSel = MsfgSch.Cols - 1
        MsfgSch.FillStyle = wingridCAERPV1.FlexFillStyleConstants.FlexFillRepeat
        MsfgSch.CellForeColor = ColorTranslator.FromOle(&H80000008)
        ' Switches back to single-cell fill so that later cell-format settings affect only the
        ' current cell.
        MsfgSch.FillStyle = wingridCAERPV1.FlexFillStyleConstants.FlexFillSingle
        Exit Sub
ErrHand:
        opt = Err.Description & Space(10) & "LoadSchDesign"
        Call msglog(opt, False, True)
    End Sub
#End Region
End Class
