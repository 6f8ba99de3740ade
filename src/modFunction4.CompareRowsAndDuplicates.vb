' Compares and groups rows of a wingrid whose rows carry a category in column 14 and a working
' status in column 6. SetCellForecolor_OnDifference walks each category in adjacent row pairs. It
' uses CheckMatchedRowFound to confirm that a pair agrees on its key columns, colours the match
' columns that differ, and writes a pair status into column 6. FindDuplicate reuses
' CheckMatchedRowFound to group rows of one category that share key values, marking grouped rows
' with "1" in column 6, so it clears that column for the category first. Get_reqRowNum follows a
' "+" reference in column 17 from the main grid into a sub-grid in frmmain.MSFGsw and then to a
' later row there.
Option Strict Off
Option Explicit On
Partial Module modFunction4

    'Compares the listed match columns of paired rows in each category of the grid.
    'Cells whose values differ are coloured red on the row to change and blue on the
    'source row when MismatchColor is set; otherwise they are set back to black.
    'The rows of a pair are linked by the primary key columns given in the grid's
    'special string (PRIMARYKEY), for each category when RECONCILE_TBL is YES.
    '********************************************************

    Public Function SetCellForecolor_OnDifference(ByVal msfg As AxwingridCAERPV1.Axwingrid, _
                                                  ByVal Frm_Id As String, _
                                                  ByVal strInputCols As String, _
                                                  ByVal strInputvalidations As String, _
                                                  ByVal MatchCols As String, _
                                                  Optional ByVal MismatchColor As Boolean = False, _
                                                  Optional ByRef SW_Closing As Boolean = False) As Boolean
        ' Returns True once any match column differs in any compared pair; it stays False when
        ' RECONCILE_TBL is present but not YES, or when no compared pair differs.
        On Error GoTo ErrorHandler

        Dim ok As Boolean
        Dim strInputCols_a() As String
        Dim ItemNum As Integer
        Dim strDtype As String
        Dim MatchCols_a() As String
        Dim SrcRow As Integer
        Dim ctr As Integer
        Dim colno As Integer
        Dim val_cond As Boolean
        Dim clr_chg As Boolean
        Dim MatchColsStr() As String
        Dim MatchRow As Integer
        Dim MaxRow As Integer
        Dim cat() As String = Nothing, catStr As String
        Dim row As Integer
        Dim ColArr_ub As Integer = -2
        Dim ColArr_copy() As String = Nothing
        Dim CellQty As Integer = -2
        Dim ctr1 As Integer
        Dim ColTypes() As String = Nothing
        Dim PrimaryKey As String = "", PrimaryKeys() As String = Nothing
        Dim PrimaryKeys_ub As Integer = -2
        Dim PrimaryKeys_str As String
        Dim colno2 As Integer
        Dim colno3 As Integer
        Dim colno4 As Integer
        Dim srhcat As Integer
        Dim Frm_Id_Count As Integer
        Dim frm_id_row As Integer
        Dim Id_to_Chng As Integer
        Dim IDsrc_row As Integer
        Dim row_chng_too As Integer
        Dim ctr3 As Integer
        Dim strSrcCellValue As String
        Dim strMatchCellValue As String
        Dim Diff_Found As Boolean
        Dim Mchrp As Byte
        Dim strValue As String
        Dim strDate As String
        Dim strDate1 As String
        Dim OutVal As Byte   'output parameter in datevalidity function
        Dim OutVal1 As Byte  'output parameter in datevalidity function
        Dim FD_RowColor As Color
        Dim FD_BackColor As Color
        Dim colNo_Status As Integer
        Dim colNo_Action As Integer
        Dim colNo_Delete As Integer = -1
        Dim idx As Integer
        Dim reconTbl As Boolean

        SetCellForecolor_OnDifference = False

        '----------------------------------------------------------------------------------
        If InStr(1, msfg.get_TextMatrix(0, 27), "$%RECONCILE_TBL$%", CompareMethod.Text) > 0 Then
            If UCase(Trim(getSpaceColSpecialStringValues(Trim(msfg.get_TextMatrix(0, 27)), "RECONCILE_TBL", 0))) = "YES" Then
                reconTbl = True
                ' The category list covers every row of the grid and is split on semicolons;
                ' ColArr_ub records its upper bound, which is -1 when the list is empty and stays
                ' -2 when RECONCILE_TBL is absent.
                catStr = GetFlexRowCategories(msfg, 0, msfg.Rows - 1, "")
                cat = Split(catStr, ";")
                If catStr = "" Then
                    ColArr_ub = -1
                Else
                    ColArr_ub = UBound(cat)
                End If
            Else
                Exit Function
            End If
        End If

        If InStr(1, msfg.get_TextMatrix(0, 27), "$%PRIMARYKEY$%", CompareMethod.Text) > 0 Then
            PrimaryKey = getSpaceColSpecialStringValues(Trim(msfg.get_TextMatrix(0, 27)), "PRIMARYKEY", 0)
            If InStr(1, PrimaryKey, "!") > 0 Then
                PrimaryKey = Replace(PrimaryKey, "!", "")
            End If
            ' PRIMARYKEY holds one comma list of key columns per category, separated by
            ' semicolons, with any "!" removed first; "1,2;4" gives PrimaryKeys ("1,2","4") and
            ' PrimaryKeys_ub 1, while an empty value gives -1.
            PrimaryKeys = Split(PrimaryKey, ";")
            If PrimaryKey = "" Then
                PrimaryKeys_ub = -1
            Else
                PrimaryKeys_ub = UBound(PrimaryKeys)
            End If
        End If
        '-------------------------------------------------------------------------------------
        colNo_Status = GetGSTColnum(msfg, cat(0), "Origin", -1, -1)
        colNo_Action = GetGSTColnum(msfg, cat(0), "Action", -1, -1)
        colNo_Delete = GetGSTColnum(msfg, cat(0), "Delete", -1, -1)
        If Not colNo_Delete = -1 Then
            colNo_Action = colNo_Delete
        End If

        ReDim strInputCols_a(msfg.Cols - 1)

        '   to create a string that contains an array of strings that have the Dtype value from recon_list
        For ctr = 0 To msfg.Cols - 1
            ' Only columns named in MatchCols get a validation type string; the others stay
            ' Nothing and fall to the text comparison. Wrapping both sides in commas makes the
            ' test exact, so with MatchCols "3,11" column 1 does not match inside 11.
            If InStr(1, "," & MatchCols & ",", "," & ctr & ",") > 0 Then
                strInputCols_a(ctr) = Trim(checkfordatavalidity(strInputCols, strInputvalidations, ctr))
            End If
        Next

        ' Normalised once so that each pair's Origin comparison is trimmed and case-insensitive.
        Frm_Id = UCase(Trim(Frm_Id))
        ' The loop runs over the categories. With no PRIMARYKEY the bound stays -2, and with an
        ' empty one it is -1, so the body never runs.
        For ctr = LBound(cat) To IIf(PrimaryKeys_ub < 0, PrimaryKeys_ub, UBound(cat))
            If Trim(PrimaryKey) <> "" Then

                ' When there are as many key lists as categories, each category uses its own list
                ' by position; otherwise every category uses the first list. With "1,2;4" and
                ' categories A;B, A matches on columns 1 and 2 and B on column 4.
                If (IIf(PrimaryKeys_ub <> -2, PrimaryKeys_ub, UBound(PrimaryKeys)) = IIf(ColArr_ub <> -2, ColArr_ub, UBound(cat))) Then

                    PrimaryKey = PrimaryKeys(ctr)
                Else
                    PrimaryKey = PrimaryKeys(0)

                End If

                ' CellQty becomes the last index of the key column list, or -1 when the list is
                ' empty, and bounds the key comparison in CheckMatchedRowFound.
                ColArr_copy = Split(PrimaryKey, ",") 'how many primarykeys In a row
                If PrimaryKey = "" Then
                    CellQty = -1
                Else
                    CellQty = UBound(ColArr_copy)
                End If
            End If
            '
            srhcat = searchforcategory(msfg, cat(ctr), 0, 0, "")
            If Trim(PrimaryKey) <> "" Then
                'getting the value
                ctr1 = srhcat
                Do Until ctr1 > msfg.Rows - 1
                    If Trim(msfg.get_TextMatrix(ctr1, 14)) <> cat(ctr) Then
                        Exit Do
                    End If
                    ctr1 = ctr1 + 1
                Loop
                ' MaxRow is the second-to-last row of the category, clamped to its first row: rows
                ' 10 to 15 leave ctr1 at 16 and MaxRow at 14, and a single row at 10 gives MaxRow
                ' 10. It is passed with the key columns to GetColTypesFormatchingCols to fill
                ' ColTypes.
                MaxRow = ctr1 - 2
                If MaxRow < srhcat Then
                    MaxRow = srhcat
                End If
                GetColTypesFormatchingCols(msfg, ColArr_copy, ColTypes, MaxRow, CellQty)
            End If

            ' Each row is paired with the one below it. The pointer advances by two after a pair
            ' whose Origins differ, so that partner is not used again, and by one otherwise.
            row = srhcat
            Do Until row > msfg.Rows - 1
                If Trim(msfg.get_TextMatrix(row, 14)) = cat(ctr) Then
                    ' The grid's last row has no row below it; if its column 6 is still empty it
                    ' was never paired, and the missing partner is logged.
                    If row = msfg.Rows - 1 Then
                        If Trim(msfg.get_TextMatrix(row, 6)) = "" Then
                            msglog("Primary Key values Matching row Not found" & Space(10) & "SetCellForecolor_OnDifference", False, True)
                        End If
                    Else
                        SrcRow = row + 1

                        Diff_Found = False
                        clr_chg = False

                        ' When the lower row came from Frm_Id it becomes the row to change (red)
                        ' and the upper row the source (blue); in every other case the upper row
                        ' is the row to change.
                        If UCase(Trim(msfg.get_TextMatrix(SrcRow, colNo_Status))) <> Frm_Id Then
                            IDsrc_row = SrcRow
                            row_chng_too = row
                        Else
                            row_chng_too = SrcRow
                            IDsrc_row = row
                        End If
                        ' A lower row that already has any status in column 6 has been paired or
                        ' visited, so it is not compared again.
                        If Trim(msfg.get_TextMatrix(SrcRow, 6)) = "" Then 'looking for mismatched in row of src
                            ' A pair is compared only when its key columns agree and its two
                            ' Origins differ, meaning the rows come from the two sides.
                            If CheckMatchedRowFound(ColArr_copy, row, SrcRow, msfg, ColTypes, CellQty) = True Then
                                If UCase(Trim(msfg.get_TextMatrix(SrcRow, colNo_Status))) <> UCase(Trim(msfg.get_TextMatrix(row, colNo_Status))) Then
                                    ' Hidden rows (zero height) and rows whose column 35 holds the
                                    ' $%M$%1$%M$% marker are neither coloured nor given a pair
                                    ' status, yet the pair still counts as found below.
                                    If msfg.get_RowHeight(row) > 0 And msfg.get_RowHeight(SrcRow) > 0 And InStr(1, msfg.get_TextMatrix(row, 35), "$%M$%1$%M$%") = 0 And InStr(1, msfg.get_TextMatrix(SrcRow, 35), "$%M$%1$%M$%") = 0 Then
                                        For colno = 0 To msfg.Cols - 1 'color cells with mismatched data


                                            If InStr(1, "," & MatchCols & ",", "," & colno & ",") > 0 Then


                                                val_cond = False

                                                ' The first letter of the column's validation type
                                                ' picks the comparison. N, M, K, J, Z and B compare
                                                ' numerically after removing commas, so "1,200.50"
                                                ' equals "1200.5"; any other type, including a blank
                                                ' one, compares trimmed text without regard to case.
                                                Select Case Mid(Trim(strInputCols_a(colno)), 1, 1)
                                                    Case "N", "M", "K", "J", "Z", "B"

                                                        If Val(Replace(msfg.get_TextMatrix(row, colno), ",", "")) <> Val(Replace(msfg.get_TextMatrix(SrcRow, colno), ",", "")) Then
                                                            val_cond = True
                                                            clr_chg = True
                                                            SetCellForecolor_OnDifference = True
                                                        End If
                                                    Case Else
                                                        If UCase(Trim(msfg.get_TextMatrix(row, colno))) <> UCase(Trim(msfg.get_TextMatrix(SrcRow, colno))) Then
                                                            val_cond = True
                                                            clr_chg = True
                                                            SetCellForecolor_OnDifference = True
                                                        End If
                                                End Select
                                                ' While SW_Closing is True, only the result and the
                                                ' statuses are worked out, and no cell colour
                                                ' changes.
                                                If SW_Closing = False Then
                                                    If val_cond = True And MismatchColor = True Then
                                                        ' CellForeColor acts on the current cell, so Col and
                                                        ' Row must be set before each assignment; the same
                                                        ' column is coloured on both rows.
                                                        msfg.Col = colno
                                                        msfg.Row = row_chng_too
                                                        msfg.CellForeColor = System.Drawing.Color.Red
                                                        msfg.Row = IDsrc_row
                                                        msfg.CellForeColor = System.Drawing.Color.Blue
                                                    Else
                                                        msfg.Col = colno
                                                        msfg.Row = row_chng_too
                                                        ' Colour is only written when it is not already
                                                        ' black, so cells that are already black are left
                                                        ' untouched.
                                                        If Not msfg.CellForeColor.Equals(System.Drawing.Color.Black) Then
                                                            msfg.CellForeColor = System.Drawing.Color.Black
                                                        End If
                                                        msfg.Row = IDsrc_row
                                                        If Not msfg.CellForeColor.Equals(System.Drawing.Color.Black) Then
                                                            msfg.CellForeColor = System.Drawing.Color.Black
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        Next colno
                                        ' Status 1 marks a compared pair with at least one
                                        ' differing column and 2 a pair that matched on all of
                                        ' them; both rows get the same status.
                                        msfg.set_TextMatrix(row, 6, IIf(clr_chg = True, "1", "2"))
                                        msfg.set_TextMatrix(SrcRow, 6, IIf(clr_chg = True, "1", "2"))
                                    End If
                                    ' Set whenever the Origins differ, even for hidden or marked
                                    ' rows, so that the row pointer steps past the partner.
                                    Diff_Found = True
                                End If
                                ' A lower row that matched on keys but was not given a pair status
                                ' (same Origin, hidden or marked) gets 5, so it is not taken as a
                                ' partner again.
                                If msfg.get_TextMatrix(SrcRow, 6) = "" Then
                                    msfg.set_TextMatrix(SrcRow, 6, "5")
                                End If
                            End If
                        End If
                        ' When no partner was found, the upper row's match columns are reset to
                        ' black, so colours left by an earlier run do not remain.
                        If Diff_Found = False And SW_Closing = False Then
                            For colno = 0 To msfg.Cols - 1
                                If InStr(1, "," & MatchCols & ",", "," & colno & ",") > 0 Then
                                    msfg.Col = colno
                                    msfg.Row = row
                                    If Not msfg.CellForeColor.Equals(System.Drawing.Color.Black) Then
                                        msfg.CellForeColor = System.Drawing.Color.Black
                                    End If
                                End If
                            Next colno
                        End If
                    End If
                Else
                    Exit Do
                End If
                ' Every row visited in the category leaves with a status; 5 marks a row that did
                ' not get one from a comparison.
                If msfg.get_TextMatrix(row, 6) = "" Then


                    msfg.set_TextMatrix(row, 6, "5")
                End If
                If Diff_Found Then
                    row = row + 2
                Else
                    row = row + 1
                End If
            Loop

        Next ctr
        cat = Nothing
        ColArr_copy = Nothing
        PrimaryKeys = Nothing
        strInputCols_a = Nothing
        ColTypes = Nothing

        Exit Function

ErrorHandler:
        ' Errors are logged, and the function returns the result set so far, which is False unless
        ' a difference had already been found.
        Call msglog(Err.Description & Space(10) & "SetCellForecolor_OnDifference", False, True)
        Exit Function
    End Function

    'function to check if the match row is found on either frame
    Public Function CheckMatchedRowFound(ByRef ColArr() As String,
                                         ByVal SrcRow As Integer,
                                         ByVal MatchRow As Integer,
                                         ByVal msfg As AxwingridCAERPV1.Axwingrid,
                                         ByRef ColDtype() As String,
                                         ByVal ColArr_UBound As Integer) As Boolean
        ' Returns True only when the two rows are different and every listed key column holds
        ' equal values, so passing the same row twice gives False. ColArr_UBound is the last key
        ' index to check: -2 means the array's own bound is used, and -1 checks nothing, so two
        ' different rows then count as matched.
        On Error GoTo ErrorHandler

        Dim ctr2 As Integer
        Dim Col As Integer
        Dim Srcvalue, Matchvalue As String
        Dim OutVal, OutVal1 As Byte  'output parameter in datevalidity function
        Dim _strSrcValue, _strSrcValue1 As String
        Dim _strMatchValue, _strMatchValue1 As String

        If SrcRow <> MatchRow Then
            CheckMatchedRowFound = True
            For ctr2 = LBound(ColArr) To IIf(ColArr_UBound <> -2, ColArr_UBound, UBound(ColArr))
                Select Case Left(ColDtype(ctr2), 1)
                    Case "N", "M", "K", "J", "Z", "I", "G", "B"
                        Srcvalue = Replace(msfg.get_TextMatrix(SrcRow, ColArr(ctr2)), ",", "")
                        Matchvalue = Replace(msfg.get_TextMatrix(MatchRow, ColArr(ctr2)), ",", "")
                        If Val(Srcvalue) <> Val(Matchvalue) Then
                            Return False
                        End If
                    Case "D"
                        ' Dates match when both cells are blank, and one blank with one filled is
                        ' a mismatch; otherwise each value is normalised by datevalidity and the
                        ' two are compared with DateDiff in days.
                        If Trim(msfg.get_TextMatrix(SrcRow, ColArr(ctr2))) <> "" Or Trim(msfg.get_TextMatrix(MatchRow, ColArr(ctr2))) <> "" Then
                            If Trim(msfg.get_TextMatrix(SrcRow, ColArr(ctr2))) = "" Or Trim(msfg.get_TextMatrix(MatchRow, ColArr(ctr2))) = "" Then
                                Return False
                            End If

                            _strSrcValue = Trim(msfg.get_TextMatrix(SrcRow, ColArr(ctr2)))
                            OutVal = 0
                            OutVal1 = 0
                            _strSrcValue1 = datevalidity(_strSrcValue, OutVal, OutVal1)
                            _strMatchValue = Trim(msfg.get_TextMatrix(MatchRow, ColArr(ctr2)))
                            OutVal1 = 0
                            OutVal = 0
                            _strMatchValue1 = datevalidity(_strMatchValue, OutVal1, OutVal)

                            If DateDiff(DateInterval.Day, CDate(_strSrcValue1), CDate(_strMatchValue1)) <> 0 Then
                                Return False
                            End If
                        End If
                    Case Else

                        ' Other types compare numerically when both cells are numeric, and
                        ' otherwise as trimmed text without regard to case. StrComp returns -1, 0
                        ' or 1, and any non-zero result is a mismatch, so "abc" and "ABC " match.
                        If IsNumeric(Trim(msfg.get_TextMatrix(SrcRow, ColArr(ctr2)))) And IsNumeric(Trim(msfg.get_TextMatrix(MatchRow, ColArr(ctr2)))) Then
                            Srcvalue = Replace(msfg.get_TextMatrix(SrcRow, ColArr(ctr2)), ",", "")
                            Matchvalue = Replace(msfg.get_TextMatrix(MatchRow, ColArr(ctr2)), ",", "")
                            If Val(Srcvalue) <> Val(Matchvalue) Then
                                Return False
                            End If
                        Else
                            If StrComp(Trim(msfg.get_TextMatrix(SrcRow, ColArr(ctr2))), Trim(msfg.get_TextMatrix(MatchRow, ColArr(ctr2))), CompareMethod.Text) Then
                                Return False
                            End If
                        End If
                End Select
            Next ctr2
        End If
        Exit Function
ErrorHandler:
        msglog(Err.Description & Space(10) & "CheckMatchedRowFound", False, True)
        Exit Function
    End Function

    'v3.5.15 Get Row ID for FBT t req by extract program
    Public Function Get_reqRowNum(ByVal MainIndex As String, ByVal fbtindex As String) As Integer
        On Error GoTo ErrorHandler
        ' Stays -1 unless a target row is found.
        Get_reqRowNum = -1

        Dim row As Integer, sw_row As Integer
        Dim msfgSW As AxwingridCAERPV1.Axwingrid = Nothing
        Dim sw As Integer
        Dim num As Integer = -1

        ' An index starting with "@" is looked up in frmmain.msfg1 without the "@". Column 17 of
        ' that row must hold a "+", and the number after it picks the sub-grid, so a value ending
        ' in "+2" selects frmmain.MSFGsw(2); without a "+" the function returns -1.
        If Mid(MainIndex, 1, 1) = "@" Then
            MainIndex = Mid(MainIndex, 2)
            sw = searchforindex(frmmain.msfg1, MainIndex, 0, 0, False, 0, "")
            If InStr(1, frmmain.msfg1.get_TextMatrix(sw, 17), "+") > 0 Then
                num = Val(Mid(frmmain.msfg1.get_TextMatrix(sw, 17), InStr(1, frmmain.msfg1.get_TextMatrix(sw, 17), "+") + 1))
                msfgSW = frmmain.MSFGsw(num)
            End If
            If num = -1 Then Exit Function
        End If


        ' Only the first sub-grid row whose column 8 equals fbtindex (trimmed, ignoring case) is
        ' used. If its column 17 holds a "+", the answer is the first later row whose column 0
        ' equals that whole column 17 value; otherwise the result stays -1.
        If Trim(fbtindex) <> "" Then
            'Get the Fbt flt req parent index
            For row = 0 To msfgSW.Rows - 1
                If UCase(Trim(msfgSW.get_TextMatrix(row, 8))) = UCase(Trim(fbtindex)) Then
                    If InStr(1, msfgSW.get_TextMatrix(row, 17), "+") > 0 Then
                        For sw_row = row + 1 To msfgSW.Rows - 1
                            If UCase(Trim(msfgSW.get_TextMatrix(sw_row, 0))) = UCase(Trim(msfgSW.get_TextMatrix(row, 17))) Then
                                Get_reqRowNum = sw_row
                                Exit Function
                            End If
                        Next sw_row
                    End If
                    Exit For
                End If
            Next
        End If
        Exit Function

ErrorHandler:
        msglog(Err.Description & Space(10) & "Get_reqRowNum", False, True)
        Exit Function
    End Function


    'Finds the rows of a category whose match columns hold the same values and
    'returns the matched values, separated by commas, one finding per semicolon.
    Public Function FindDuplicate(ByVal msfg As AxwingridCAERPV1.Axwingrid,
                                  ByVal StartRow As Integer,
                                  ByVal category As String,
                                  ByVal MatchColsStr As String) As String

        Dim MatchCols() As String
        Dim MaxRow As Integer
        Dim ctr As Integer
        Dim colno As Integer
        Dim MatchColsStr_a() As String
        Dim MatchRow As Integer
        Dim ctrRow As Integer
        Dim ctr1 As Integer
        Dim ColTypes() As String
        Dim ColArr_copy, PrimaryKeys() As String
        Dim CellQty As Integer, PrimaryKeys_ub As Integer
        Dim PrimaryKey As String
        Dim i As Integer

        ' Stays empty when no two rows of the category share their match column values.
        FindDuplicate = ""

        On Error GoTo ErrorHandler

        ColTypes = Nothing

        ' A "%" becomes " " before the list is split on spaces, so "3 5 7" gives three columns.
        MatchColsStr = Replace(MatchColsStr, "%", " ")
        ' PrimaryKeys_ub is set to the last match column index, or -1 for an empty list, and
        ' bounds both the key comparison and the values written out.
        MatchColsStr_a = Split(MatchColsStr, " ")

        If MatchColsStr = "" Then
            PrimaryKeys_ub = -1
        Else
            PrimaryKeys_ub = UBound(MatchColsStr_a)
        End If

        ' The first pass clears column 6 over the category's contiguous rows from StartRow,
        ' because below that column marks rows already grouped, and a stale "1" would make a row
        ' be skipped.
        ctrRow = StartRow
        Do Until ctrRow > msfg.Rows - 1
            If Trim(msfg.get_TextMatrix(ctrRow, 14)) = category Then
                msfg.set_TextMatrix(ctrRow, 6, "")
            Else
                Exit Do
            End If
            ctrRow = ctrRow + 1
        Loop
        'getting the value

        MaxRow = ctrRow - 2

        If MaxRow < StartRow Then MaxRow = StartRow

        ' This is the same bound as in SetCellForecolor_OnDifference: the second-to-last row of
        ' the category, clamped to StartRow.
        GetColTypesFormatchingCols(msfg, MatchColsStr_a, ColTypes, MaxRow, PrimaryKeys_ub)

        ' Each row of the category is tested against every unmarked row from StartRow.
        ' CheckMatchedRowFound rejects the row itself, and each match is marked "1", so a row
        ' joins only one group.
        ctrRow = StartRow
        Do Until ctrRow > msfg.Rows - 1
            If Trim(msfg.get_TextMatrix(ctrRow, 14)) = category Then
                MatchRow = StartRow
                i = 0

                Do Until MatchRow > msfg.Rows - 1
                    If msfg.get_TextMatrix(MatchRow, 6) <> "1" Then

                        If Trim(msfg.get_TextMatrix(MatchRow, 14)) = category Then


                            If CheckMatchedRowFound(MatchColsStr_a, ctrRow, MatchRow, msfg, ColTypes, PrimaryKeys_ub) Then 'row is found true....

                                ' Only the first match writes the group's values, taken from
                                ' ctrRow. Rows 10, 11 and 12 with equal keys therefore give one
                                ' finding, and because rows 11 and 12 are marked here, they add
                                ' nothing later.
                                If i = 0 Then
                                    For ctr1 = LBound(MatchColsStr_a) To PrimaryKeys_ub
                                        FindDuplicate = FindDuplicate & msfg.get_TextMatrix(ctrRow, MatchColsStr_a(ctr1)) & ","
                                    Next ctr1
                                End If

                                msfg.set_TextMatrix(MatchRow, 6, "1")
                                i = i + 1
                            End If
                        Else
                            Exit Do
                        End If
                    End If

                    MatchRow = MatchRow + 1
                Loop

                ' This runs after every outer row while the result is non-empty. A new finding
                ' ends in a comma, which becomes the semicolon; an older result ending in ";"
                ' loses it and gets it back unchanged. With match columns 3 and 5 holding A and
                ' 10, the result is "A,10;".
                If Trim(FindDuplicate) <> "" Then

                    'adding a semicolon to separate possible multiple findings
                    FindDuplicate = Mid(FindDuplicate, 1, Len(FindDuplicate) - 1) 'take off the last comma
                    FindDuplicate = FindDuplicate & ";" ' to separate potential multiple finds
                End If

                ' Marking the outer row keeps the scans of later rows from pairing back to it.
                msfg.set_TextMatrix(ctrRow, 6, "1")
            Else
                Exit Do
            End If
            ctrRow = ctrRow + 1
        Loop

        MatchColsStr_a = Nothing

        Exit Function
ErrorHandler:
        ' Errors are logged, and the findings gathered so far are returned.
        msglog(Err.Description & Space(10) & "FindDuplicate", False, True)
        Exit Function


    End Function

End Module
