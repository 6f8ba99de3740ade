Option Strict Off
Option Explicit On
Imports AxwingridCAERPV1

''' <summary>
''' Grid helpers of the trial balance screen that other forms and modules also call: account
''' search, links to the map tree, the tree view of dotted indexes and a few text helpers.
''' A tree grid keeps its layout in row 1: col 2 the mark column ("+ " collapsed, "- " expanded,
''' three spaces of indent per level), col 4 the column shown, col 6 the code column, col 10 the
''' value RemoveEmptyIndexVal drops, col 16 the level column ("text\code").
''' </summary>
Module modTBGrid

    ''' <summary>
    ''' "normal to xml" escapes &amp;, &lt; and &gt; (and quotes and apostrophes when AllEntities);
    ''' "xml to normal" turns them back. Any other direction returns the text unchanged.
    ''' </summary>
    Public Function Replace_str(ByVal str As String, ByVal Direction As String, ByVal AllEntities As Boolean) As String
        Replace_str = str
        If str = "" Then Exit Function
        Select Case UCase(Trim(Direction))
            Case "NORMAL TO XML"
                str = Replace(Replace(Replace(str, "&", "&amp;"), "<", "&lt;"), ">", "&gt;")
                If AllEntities Then str = Replace(Replace(str, """", "&quot;"), "'", "&apos;")
            Case "XML TO NORMAL"
                str = Replace(Replace(Replace(Replace(str, "&lt;", "<"), "&gt;", ">"), "&quot;", """"), "&apos;", "'")
                str = Replace(str, "&amp;", "&")
        End Select
        Replace_str = str
    End Function

    ''' <summary>The value rounded to two decimals, halves away from zero.</summary>
    Public Function twoDigit_decimalNumber(ByVal Value As Object) As Double
        twoDigit_decimalNumber = CDbl(Math.Round(CDec(Val(CStr(Value))), 2, MidpointRounding.AwayFromZero))
    End Function

    ''' <summary>
    ''' Drops the trailing parts of a dotted code whose value is ZeroIndex: "9.18.00.00" with 0
    ''' gives "9.18". Inner parts stay.
    ''' </summary>
    Public Function RemoveEmptyIndexVal(ByVal IndexStr As String, ByVal ZeroIndex As Integer) As String
        IndexStr = Trim(IndexStr)
        Do While InStrRev(IndexStr, ".") > 0
            Dim LastPart As String = Mid(IndexStr, InStrRev(IndexStr, ".") + 1)
            If Not IsNumeric(LastPart) OrElse Val(LastPart) <> ZeroIndex Then Exit Do
            IndexStr = Mid(IndexStr, 1, InStrRev(IndexStr, ".") - 1)
        Loop
        RemoveEmptyIndexVal = IndexStr
    End Function

    ''' <summary>
    ''' First trial balance row, from row 8, whose name (column 4, reserved name 19 or mapped
    ''' reserved name 22; only 22 with MatchOnlyMapRes) is AcName, whose nature (column 20) is in
    ''' the comma list GrpNature and whose level (dots in the index, column 11) is in the comma
    ''' list SearchLevel. Blank lists match all. Rows without a normal index are searched only with
    ''' SearchInSplRow. Returns -1 when none matches.
    ''' </summary>
    Public Function GetAcountRow(ByRef msfg As Axwingrid, ByVal AcName As String, ByVal GrpNature As String, ByVal SearchLevel As String, Optional ByVal SearchInSplRow As Boolean = False, Optional ByVal MatchOnlyMapRes As Boolean = False) As Integer
        On Error GoTo ErrHandler
        Dim i As Integer, Index As String, Found As Boolean
        GetAcountRow = -1
        AcName = UCase(Trim(AcName))
        If AcName = "" Then Exit Function
        For i = 8 To msfg.Rows - 1
            Index = Trim(msfg.TextMatrix(i, 11))
            If SearchInSplRow OrElse IsNormalIndex(Index) Then
                If MatchOnlyMapRes Then
                    Found = UCase(Trim(msfg.TextMatrix(i, 22))) = AcName
                Else
                    Found = UCase(Trim(msfg.TextMatrix(i, 4))) = AcName OrElse UCase(Trim(msfg.TextMatrix(i, 19))) = AcName OrElse UCase(Trim(msfg.TextMatrix(i, 22))) = AcName
                End If
                If Found AndAlso Trim(GrpNature) <> "" Then Found = InStr(1, "," & Replace(GrpNature, " ", "") & ",", "," & Trim(msfg.TextMatrix(i, 20)) & ",", CompareMethod.Text) > 0
                If Found AndAlso Trim(SearchLevel) <> "" Then Found = InStr(1, "," & Replace(SearchLevel, " ", "") & ",", "," & CStr(Len(Index) - Len(Replace(Index, ".", ""))) & ",") > 0
                If Found Then
                    GetAcountRow = i
                    Exit Function
                End If
            End If
        Next
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "GetAcountRow", False, True)
        GetAcountRow = -1
    End Function

    ''' <summary>
    ''' Value of column ColNo in the last row, from the bottom up to row 8, whose index (column
    ''' 11) is SearchIndex. RowNum gets that row, or -1 with "" returned.
    ''' </summary>
    Public Function getLastValue_TB(ByVal SearchIndex As String, ByVal ColNo As Integer, ByRef TBGrid As Axwingrid, ByRef RowNum As Integer) As String
        On Error GoTo ErrHandler
        Dim i As Integer
        getLastValue_TB = ""
        RowNum = -1
        For i = TBGrid.Rows - 1 To 8 Step -1
            If Trim(TBGrid.TextMatrix(i, 11)) = Trim(SearchIndex) Then
                RowNum = i
                getLastValue_TB = TBGrid.TextMatrix(i, ColNo)
                Exit Function
            End If
        Next
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "getLastValue_TB", False, True)
        RowNum = -1
    End Function

    ''' <summary>
    ''' Links trial balance row TBRow to map-tree row TreeRow: column 10 takes LinkDesc and column
    ''' 15 the tree row's code (tree column named in row 1, col 6). A blank LinkDesc or a TreeRow
    ''' below 0 removes the link. CrDrRowNo 0 or 1 sets only the Dr or Cr side of a "Dr | Cr" pair,
    ''' -1 the whole link. DefaultLink marks the link as made by the default mapping ("#DEFAULT$YES|"
    ''' in column 21). NatureAccepted (natures differ and the user accepted) and FromPrevLink
    ''' (a link carried from the saved or previous-year one) change nothing in the row.
    ''' ColorUnlinked recolours the row's head afterwards.
    ''' </summary>
    Public Sub UpdateTBGrd(ByRef TBGrid As Axwingrid, ByRef TreeGrid As Axwingrid, ByVal TBRow As Integer, ByVal LinkDesc As String, ByVal TreeRow As Integer, ByVal NatureAccepted As Boolean, ByVal DefaultLink As Boolean, ByVal CrDrRowNo As Integer, ByVal FromPrevLink As Boolean, ByVal ColorUnlinked As Boolean)
        On Error GoTo ErrHandler
        Dim LinkCode As String = ""
        Dim Descs(1) As String, Codes(1) As String
        Dim Side As Integer

        If Trim(LinkDesc) = "" Or TreeRow < 0 Then
            LinkDesc = ""
        Else
            LinkCode = Trim(TreeGrid.TextMatrix(TreeRow, CInt(Val(TreeGrid.TextMatrix(1, 6)))))
        End If

        If CrDrRowNo = 0 Or CrDrRowNo = 1 Then
            ' A single link belongs to the row's own side: Dr for A and E, Cr for L and I.
            Side = IIf(UCase(Trim(TBGrid.TextMatrix(TBRow, 20))) = "L" Or UCase(Trim(TBGrid.TextMatrix(TBRow, 20))) = "I", 1, 0)
            SplitLinkPair(TBGrid.TextMatrix(TBRow, 10), Side, Descs)
            SplitLinkPair(TBGrid.TextMatrix(TBRow, 15), Side, Codes)
            Descs(CrDrRowNo) = LinkDesc
            Codes(CrDrRowNo) = LinkCode
            If Trim(Descs(0)) = "" And Trim(Descs(1)) = "" Then
                TBGrid.TextMatrix(TBRow, 10) = ""
                TBGrid.TextMatrix(TBRow, 15) = ""
            Else
                TBGrid.TextMatrix(TBRow, 10) = Descs(0) & " | " & Descs(1)
                TBGrid.TextMatrix(TBRow, 15) = Codes(0) & " | " & Codes(1)
            End If
        Else
            TBGrid.TextMatrix(TBRow, 10) = LinkDesc
            TBGrid.TextMatrix(TBRow, 15) = LinkCode
        End If

        TBGrid.TextMatrix(TBRow, 21) = Replace(TBGrid.TextMatrix(TBRow, 21), ISDefault, "", 1, -1, CompareMethod.Text)
        If DefaultLink Then TBGrid.TextMatrix(TBRow, 21) = TBGrid.TextMatrix(TBRow, 21) & ISDefault

        If ColorUnlinked Then frmTB.colorUnlinked_event(Mid(Trim(TBGrid.TextMatrix(TBRow, 11)), 1, 1), False)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "UpdateTBGrd", False, True)
    End Sub

    ''' <summary>
    ''' Splits a "Dr | Cr" link into its two sides; a text without " | " goes to Side.
    ''' </summary>
    Private Sub SplitLinkPair(ByVal Pair As String, ByVal Side As Integer, ByRef Parts() As String)
        Dim Pos As Integer = InStr(1, Pair, " | ")
        If Pos > 0 Then
            Parts(0) = Mid(Pair, 1, Pos - 1) : Parts(1) = Mid(Pair, Pos + 3)
        Else
            Parts(Side) = Pair : Parts(1 - Side) = ""
        End If
    End Sub

    ''' <summary>
    ''' Typing KeyAscii moves to the next shown row, after the current one and wrapping round,
    ''' whose text in column ColNo starts with that character (case ignored). In a tree column the
    ''' indent and the "+ "/"- " mark are skipped.
    ''' </summary>
    Public Sub SetGridCharRow(ByRef grid As Axwingrid, ByVal ColNo As Integer, ByVal KeyAscii As Integer, ByVal IsTreeCol As Boolean)
        On Error GoTo ErrHandler
        Dim k, r As Integer, txt As String
        If KeyAscii < 32 Or grid.Rows = 0 Then Exit Sub
        For k = 1 To grid.Rows
            r = (grid.Row + k) Mod grid.Rows
            If r >= grid.FixedRows AndAlso grid.RowHeight(r) > 0 Then
                txt = LTrim(grid.TextMatrix(r, ColNo))
                If IsTreeCol AndAlso (Left(txt, 2) = "+ " Or Left(txt, 2) = "- ") Then txt = Mid(txt, 3)
                If UCase(Left(txt, 1)) = UCase(Chr(KeyAscii)) Then
                    grid.Row = r
                    If Not grid.RowIsVisible(r) Then grid.TopRow = r
                    Exit Sub
                End If
            End If
        Next
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "SetGridCharRow", False, True)
    End Sub

    ''' <summary>Code of a tree row, read as GetParentRow reads it.</summary>
    Private Function TreeNodeCode(ByRef grid As Axwingrid, ByVal Row As Integer) As String
        Dim txt As String = Trim(grid.TextMatrix(Row, CInt(Val(grid.TextMatrix(1, 16)))))
        If InStr(1, txt, "\") > 0 Then
            txt = Trim(Mid(txt, InStr(1, txt, "\") + 1))
        Else
            txt = Trim(grid.TextMatrix(Row, CInt(Val(grid.TextMatrix(1, 6)))))
        End If
        TreeNodeCode = RemoveEmptyIndexVal(txt, CInt(Val(grid.TextMatrix(1, 10))))
    End Function

    ''' <summary>Whether the row carries a group mark ("+" or "-").</summary>
    Private Function IsTreeGroup(ByRef grid As Axwingrid, ByVal Row As Integer) As Boolean
        Dim m As String = Trim(grid.TextMatrix(Row, CInt(Val(grid.TextMatrix(1, 2)))))
        IsTreeGroup = (m = "+" Or m = "-")
    End Function

    ''' <summary>Sets the group mark of a row, in the mark column and in the shown column.</summary>
    Private Sub SetTreeMark(ByRef grid As Axwingrid, ByVal Row As Integer, ByVal Expanded As Boolean)
        Dim MarkCol As Integer = CInt(Val(grid.TextMatrix(1, 2)))
        Dim ShowCol As Integer = CInt(Val(grid.TextMatrix(1, 4)))
        Dim OldMark As String = grid.TextMatrix(Row, MarkCol)
        Dim NewMark As String
        If Not IsTreeGroup(grid, Row) Then Exit Sub
        NewMark = Space(Len(OldMark) - Len(LTrim(OldMark))) & IIf(Expanded, "- ", "+ ")
        grid.TextMatrix(Row, MarkCol) = NewMark
        If ShowCol <> MarkCol AndAlso OldMark <> "" AndAlso Left(grid.TextMatrix(Row, ShowCol), Len(OldMark)) = OldMark Then
            grid.TextMatrix(Row, ShowCol) = NewMark & Mid(grid.TextMatrix(Row, ShowCol), Len(OldMark) + 1)
        End If
    End Sub

    ''' <summary>Last row of the rows below Row whose code starts with Row's code and ".".</summary>
    Private Function TreeLastChildRow(ByRef grid As Axwingrid, ByVal Row As Integer) As Integer
        Dim Prefix As String = TreeNodeCode(grid, Row) & "."
        TreeLastChildRow = Row
        If Prefix = "." Then Exit Function
        Do While TreeLastChildRow + 1 < grid.Rows
            If Left(TreeNodeCode(grid, TreeLastChildRow + 1), Len(Prefix)) <> Prefix Then Exit Do
            TreeLastChildRow += 1
        Loop
    End Function

    ''' <summary>
    ''' Hides every row under the group at Row and marks it collapsed; the groups under it are
    ''' marked collapsed too.
    ''' </summary>
    Public Sub CollapseGrp(ByVal Row As Integer, ByRef grid As Axwingrid)
        On Error GoTo ErrHandler
        Dim r As Integer
        For r = Row + 1 To TreeLastChildRow(grid, Row)
            grid.RowHeight(r) = 0
            SetTreeMark(grid, r, False)
        Next
        SetTreeMark(grid, Row, False)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "CollapseGrp", False, True)
    End Sub

    ''' <summary>
    ''' Opens or closes the group on the current row. Opening shows the rows under it except those
    ''' inside groups still marked collapsed. With CheckPos only a click (X) on the mark part of the
    ''' cell counts. Returns True when the group was opened or closed.
    ''' </summary>
    Public Function TreeHandler(ByRef grid As Axwingrid, ByVal X As Single, ByVal Y As Single, ByVal CheckPos As Boolean) As Boolean
        On Error GoTo ErrHandler
        Dim Row As Integer = grid.Row
        Dim r As Integer, Code As String, Hidden As String = ""
        Dim MarkCol As Integer = CInt(Val(grid.TextMatrix(1, 2)))
        Dim ShowText As String = grid.TextMatrix(Row, CInt(Val(grid.TextMatrix(1, 4))))
        If Not IsTreeGroup(grid, Row) Then Exit Function
        If CheckPos AndAlso Len(ShowText) > 0 Then
            If X - grid.CellLeft > grid.CellWidth * Len(grid.TextMatrix(Row, MarkCol)) / Len(ShowText) Then Exit Function
        End If
        If Trim(grid.TextMatrix(Row, MarkCol)) = "-" Then
            For r = Row + 1 To TreeLastChildRow(grid, Row)
                grid.RowHeight(r) = 0
            Next
            SetTreeMark(grid, Row, False)
        Else
            For r = Row + 1 To TreeLastChildRow(grid, Row)
                Code = TreeNodeCode(grid, r)
                If Hidden <> "" AndAlso Left(Code, Len(Hidden)) = Hidden Then
                    grid.RowHeight(r) = 0
                Else
                    Hidden = ""
                    grid.RowHeight(r) = rowheight
                    If Trim(grid.TextMatrix(r, MarkCol)) = "+" Then Hidden = Code & "."
                End If
            Next
            SetTreeMark(grid, Row, True)
        End If
        TreeHandler = True
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "TreeHandler", False, True)
    End Function

    ''' <summary>
    ''' A mouse press on the shown tree column opens or closes the group of the current row when it
    ''' falls on the mark. Rows above FirstDataRow are left alone.
    ''' </summary>
    Public Function TreeMousedownEvent(ByRef grid As Axwingrid, ByVal X As Single, ByVal Y As Single, ByVal FirstDataRow As Integer) As Boolean
        On Error GoTo ErrHandler
        If grid.Row < FirstDataRow Then Exit Function
        TreeMousedownEvent = TreeHandler(grid, X, Y, True)
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "TreeMousedownEvent", False, True)
    End Function

    ''' <summary>
    ''' Shows the tree from FirstDataRow down to Level levels (1 = top level only); -1 opens
    ''' everything. Groups whose children are hidden get "+ ", the others "- ".
    ''' </summary>
    Public Sub setTreeLevel(ByVal Level As Integer, ByRef grid As Axwingrid, ByVal FirstDataRow As Integer)
        On Error GoTo ErrHandler
        Dim r, Depth As Integer, Code As String
        For r = FirstDataRow To grid.Rows - 1
            Code = TreeNodeCode(grid, r)
            Depth = Len(Code) - Len(Replace(Code, ".", ""))
            If Level = -1 Or Depth < Level Then
                grid.RowHeight(r) = rowheight
                SetTreeMark(grid, r, Level = -1 Or Depth < Level - 1)
            Else
                grid.RowHeight(r) = 0
                SetTreeMark(grid, r, False)
            End If
        Next
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "setTreeLevel", False, True)
    End Sub

    ''' <summary>
    ''' Brings the group marks in line with the rows shown: "- " when the first row under the group
    ''' is shown, "+ " when it is hidden.
    ''' </summary>
    Public Sub Update_treecols(ByRef grid As Axwingrid)
        On Error GoTo ErrHandler
        Dim r As Integer
        For r = 2 To grid.Rows - 2
            If IsTreeGroup(grid, r) AndAlso TreeLastChildRow(grid, r) > r Then SetTreeMark(grid, r, grid.RowHeight(r + 1) > 0)
        Next
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "Update_treecols", False, True)
    End Sub

    ''' <summary>
    ''' Whether the balance sheet ("BS") or profit and loss ("PL") may be prepared for the current
    ''' status. The global constant "TBFeatureStatus_" &amp; Feature lists the status characters
    ''' that have it; a blank or missing constant means every status has it.
    ''' </summary>
    Public Function CheckIfFeatureAvailableForCurStatus(ByVal Feature As String) As Boolean
        On Error GoTo ErrHandler
        Dim Statuses As String = Replace(GetGlobalConstantValue("TBFeatureStatus_" & UCase(Trim(Feature)), ""), " ", "")
        CheckIfFeatureAvailableForCurStatus = True
        If Statuses = "" Then Exit Function
        If InStr(1, "," & Statuses & ",", "," & CurStatus_Char & ",", CompareMethod.Text) = 0 Then
            CheckIfFeatureAvailableForCurStatus = False
            MsgBoxVb6(IIf(UCase(Trim(Feature)) = "BS", "Balance Sheet", "Profit and Loss account") & " is not available for the status '" & select_status & "'.", MsgBoxStyle.Information, ProductTitle)
        End If
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "CheckIfFeatureAvailableForCurStatus", False, True)
        CheckIfFeatureAvailableForCurStatus = True
    End Function

End Module
