' Applies version-conversion changes to the main grid. There are three routines. The first
' rewrites one cell of a fixed row found by its index. The second inserts a missing fixed row at a
' position taken from the mainwindow table. The third rewrites a column across the source-wise
' rows that share an index head. Each marks VersionCon_FileSave = 1 when it touches the grid, and
' may then either queue the row index (column 8) in the pipe-separated PF_Pending_MAIN list (from
' 2015) or call processformula at once (before 2015). They share the globals rowsel, colsel,
' totalsubwindowcolumns and SW_AutoCreate_Processing with the grid helpers. On error each retries,
' then sets ErrWhileMinorVerConv = 1, releases the recordsets and clears versionopenflag.
Partial Module modFunction3
    Public Sub VC_ModifyFixedRow_Mainwind(ByRef VersionCon_FileSave As Byte, ByVal colnum As String, ByVal Rowind As String, ByRef rsvmc As ADODB.Recordset, ByVal rw As Integer, ByVal val1 As String, ByRef PF_Pending_MAIN As String, ByRef rstsecondary As ADODB.Recordset, ByRef ErrWhileMinorVerConv As Byte, ByVal extraarg As String, ByVal newvalue As String, ByVal is_yearchange As Boolean)
        On Error GoTo errorhandler
        Dim OldVal As String = ""
        Dim pfstr As String
        Dim totalsubwindowcolumns_old As Integer
        Dim retrycnt As Byte
        Dim rowPos, rowindold As Integer
        ' A result of 0 is treated as not found: the whole body is skipped and VersionCon_FileSave
        ' is left untouched.
        rowPos = searchforindex(frmmain.msfg1, Rowind, rw, 1)
        If rowPos <> 0 Then
            VersionCon_FileSave = 1
            ' formatgrid below is passed rowsel, so rowsel must point at rowPos before that call.
            rowsel = rowPos
            colsel = colnum
            ' From 2017 the previous value comes from the Arguments field of the current rsvmc
            ' record; for earlier years OldVal stays empty.
            If ay_First_part >= 2017 Then
                If Not IsDBNull(rsvmc.Fields("Arguments").Value) Then
                    OldVal = rsvmc.Fields("Arguments").Value
                Else
                    OldVal = ""
                End If
            End If
            ' Three ways to store the value are tried in order: replace_newvalue_ver_mc_yrch, then
            ' if_formula_get_result. Only when both return False is val1 written directly and
            ' check_and_make_input called with the old value.
            If Not replace_newvalue_ver_mc_yrch(frmmain.msfg1, val1, newvalue, colnum, rowPos, OldVal) Then
                If Not if_formula_get_result(frmmain.msfg1, rowPos, colnum, val1, OldVal) Then
                    frmmain.msfg1.TextMatrix(rowPos, colnum) = val1
                    check_and_make_input(frmmain.msfg1, OldVal, rowPos, Val(colnum))
                    ' A subwindow marker written to column 20 triggers automatic subwindow
                    ' creation. The marker checked in the grid depends on GST_Software: $%SWGST$%
                    ' when it is 1, $%SW$% otherwise. Creation is skipped when column 17 contains
                    ' '+'.
                    If Val(colnum) = 20 Then
                        If InStr(1, val1, "$%SW", CompareMethod.Text) > 0 Then
                            If (GST_Software <> 1 And InStr(1, frmmain.msfg1.TextMatrix(rowPos, 20), "$%SW$%") > 0) Or (GST_Software = 1 And InStr(1, frmmain.msfg1.TextMatrix(rowPos, 20), "$%SWGST$%") > 0) Then
                                If InStr(1, frmmain.msfg1.TextMatrix(rowPos, 17), "+") = 0 Then
                                    ' rowsel and totalsubwindowcolumns are saved before and
                                    ' restored after create_subwindow_yrch so the caller's values
                                    ' survive it; SW_AutoCreate_Processing is 1 only for the
                                    ' duration of that call.
                                    rowindold = rowsel
                                    totalsubwindowcolumns_old = totalsubwindowcolumns
                                    SW_AutoCreate_Processing = 1
                                    create_subwindow_yrch(frmmain.msfg1, frmmain.msfg1.TextMatrix(rowPos, 17), rowPos, True, ErrWhileMinorVerConv, True)
                                    rowsel = rowindold
                                    totalsubwindowcolumns = totalsubwindowcolumns_old
                                    SW_AutoCreate_Processing = 0
                                    ' On a reported failure, closebefore_exit is handed both
                                    ' recordsets and the routine stops before any formula
                                    ' processing.
                                    If ErrWhileMinorVerConv = 1 Then Call closebefore_exit(rsvmc, rstsecondary) : Exit Sub
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            ' This runs whichever way the value was stored; totalsubwindowcolumns is forced to 5
            ' before the row at rowsel is reformatted.
            If Val(colnum) = 17 Or Val(colnum) = 15 Then
                totalsubwindowcolumns = 5
                formatgrid(frmmain.msfg1, rowsel, "MAIN", -1)
            End If
            ' Formula work is arranged only for grid rows 20 and beyond and not for column 12. For
            ' example, rowPos 25, column 13, year 2016 and an empty PFAfterVC: the row index is
            ' queued.
            If rowPos >= 20 And Not (colnum = 12) Then
                If ay_First_part >= 2015 Then
                    If Not IsDBNull(rsvmc.Fields("PFAfterVC").Value) Then
                        pfstr = rsvmc.Fields("PFAfterVC").Value
                    Else
                        pfstr = ""
                    End If
                    If Not UCase(Trim(pfstr)) = "NO" Then
                        ' Wrapping both sides in '|' makes the duplicate check match whole entries
                        ' only. With PF_Pending_MAIN = "|1.2|1.20", searching "|1.2|" in
                        ' "||1.2|1.20|" finds it, so 1.2 is not added twice, while an entry 1.20
                        ' alone would not match 1.2.
                        If InStr(1, "|" & PF_Pending_MAIN & "|", "|" & frmmain.msfg1.TextMatrix(rowPos, 8) & "|", CompareMethod.Text) = 0 Then
                            PF_Pending_MAIN = PF_Pending_MAIN & "|" & frmmain.msfg1.TextMatrix(rowPos, 8)
                        End If
                    End If
                Else
                    ' Before 2015 formulas are recalculated immediately, and PFAfterVC is not
                    ' consulted in this path; Processformula_calledproc tags the caller and is
                    ' reset to empty afterwards.
                    Processformula_calledproc = "VC_ModifyFixedRow_Mainwind2"
                    processformula(frmmain.msfg1, rowPos)
                End If
            End If
            Processformula_calledproc = ""
        End If
        Exit Sub
errorhandler:
        ' Resume re-executes the statement that raised the error, so a failure is retried up to
        ' three times with a 1000 ms Sleep between attempts. Each attempt is logged with its count
        ' appended to extraarg.
        If retrycnt < 3 Then
            retrycnt = retrycnt + 1
            Sleep(1000)
            SpecialErrorMsgLog(Err.Description, "VC_ModifyFixedRow_Mainwind", extraarg & "retry:" & retrycnt)
            Resume
        Else
            ' After the third retry fails, the error reaches the caller through
            ' ErrWhileMinorVerConv, and the ByRef recordsets are released.
            ErrWhileMinorVerConv = 1
            Call SpecialErrorMsgLog(Err.Description, "VC_ModifyFixedRow_Mainwind", extraarg)
            rsvmc = Nothing
            If rstsecondary.State = 1 Then
                rstsecondary.Close()
            End If
            rstsecondary = Nothing
            versionopenflag = False
        End If
    End Sub

    ''' <summary>
    ''' Inserts the fixed row Rowind into msfg1 only when it is absent from the grid and
    ''' GivenIndexHeadexist accepts it. The row lands just below the nearest preceding mainwindow
    ''' record already visible in the grid, or at arrindexposition for the head.
    ''' </summary>
    Public Sub VC_AddFixedRow_Mainwind(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByVal Rowind As String, ByVal rw As Integer, ByRef rstsecondary As ADODB.Recordset, ByRef VersionCon_FileSave As Byte, ByVal winname As String, ByRef rsvmc As ADODB.Recordset, ByRef PF_Pending_MAIN As String, ByRef ErrWhileMinorVerConv As Byte, ByVal extraarg As String)
        On Error GoTo errorhandler
        Dim retrycnt As Byte
        Dim pfstr As String
        Dim category_input As String = ""
        Dim rowPos As Integer
        If searchforindex(msfg1, Rowind, rw, 1) = 0 And GivenIndexHeadexist(Rowind) Then
            If rstsecondary.State = 1 Then rstsecondary.Close()
            rstsecondary.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            ' Loads every mainwindow record whose index head (the text before the first '.')
            ' equals Rowind's head and whose status contains CurStatus_Char, ordered by index.
            ' Literals go through Encrypt(…, 0) to match the stored form, and single quotes are
            ' doubled. For example, Rowind "3.07" uses head "3".
            rstsecondary.Open("select * from mainwindow where mid(index,1,instr(1,index,'" & Replace(Encrypt(".", 0), "'", "''") & "')-1)='" & Replace(Encrypt(Mid(Rowind, 1, InStr(1, Rowind, ".") - 1), 0), "'", "''") & "' and instr(1,status,'" & Replace(Encrypt(CurStatus_Char, 0), "'", "''") & "')>0 order by index", con, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
            If Not rstsecondary.EOF And Not rstsecondary.BOF Then
                rstsecondary.MoveFirst()
                ' Rowind must be among these records; otherwise nothing is inserted and the
                ' recordset is just closed.
                rstsecondary.Find("index='" & Replace(Encrypt(Rowind, 0), "'", "''") & "'")
                If Not rstsecondary.EOF Then
                    rowPos = 0
                    rstsecondary.MoveFirst()
                    Dim displaytype As String
                    rstsecondary.Find("index='" & Replace(Encrypt(Rowind, 0), "'", "''") & "'")
                    If Not rstsecondary.EOF Then
                        ' Walks backwards from Rowind's record to find an anchor already in the
                        ' grid. A record whose display equals Encrypt("*", 0) counts as fixed and
                        ' is found by its index; any other counts as flexible and is found by its
                        ' category.
                        rstsecondary.MovePrevious()
                        Do While Not rstsecondary.BOF
                            If Not IsDBNull(rstsecondary.Fields("display").Value) AndAlso Trim(rstsecondary.Fields("display").Value) = Encrypt("*", 0) Then
                                displaytype = "FIXED"
                                rowPos = searchforindex(msfg1, Encrypt(rstsecondary.Fields("Index").Value, 1), 0, 0)
                            Else
                                displaytype = "FLEX"
                                category_input = Encrypt(rstsecondary.Fields("category").Value, 1)
                                rowPos = searchforcategory(msfg1, category_input, 0, 1)
                            End If
                            If rowPos <> 0 Then
                                ' The new row goes directly below the anchor. A flexible anchor
                                ' also skips the rows after it that have the same category and
                                ' column 9 = "0": anchor 30 with two such rows at 31 and 32 gives
                                ' rowPos 33.
                                rowPos = rowPos + 1
                                If displaytype = "FLEX" Then
                                    Do While rowPos < msfg1.Rows AndAlso (msfg1.TextMatrix(rowPos, TokenSessionReference) = category_input And msfg1.TextMatrix(rowPos, 9) = "0")
                                        rowPos = rowPos + 1
                                    Loop
                                End If
                                ' The cursor is put back on Rowind's record so that
                                ' get_for_grid_from_db receives Rowind's record rather than the
                                ' anchor.
                                rstsecondary.MoveFirst()
                                rstsecondary.Find("index='" & Replace(Encrypt(Rowind, 0), "'", "''") & "'")
                                Exit Do
                            End If
                            rstsecondary.MovePrevious()
                        Loop
                        ' When no anchor is found before BOF, the head's default position is used
                        ' and the cursor is reset to Rowind again.
                        If rowPos = 0 Then ' default position
                            rowPos = arrindexposition(Mid(Rowind, 1, InStr(1, Rowind, ".") - 1))
                            rstsecondary.MoveFirst()
                            rstsecondary.Find("index='" & Replace(Encrypt(Rowind, 0), "'", "''") & "'")
                        End If
                        VersionCon_FileSave = 1

                        msfg1.AddItem(get_for_grid_from_db(rstsecondary, 0, winname, ErrWhileMinorVerConv, True), rowPos)
                        If ErrWhileMinorVerConv = 1 Then Call closebefore_exit(rsvmc, rstsecondary) : Exit Sub
                        ' The row stays at height 0 while formatgrid runs and is then shown at the
                        ' global rowheight. getheadstartrows is rerun because the insert shifts
                        ' later rows.
                        msfg1.RowHeight(rowPos) = 0
                        totalsubwindowcolumns = 5
                        Call formatgrid(msfg1, rowPos, "MAIN")
                        msfg1.RowHeight(rowPos) = rowheight
                        Call getheadstartrows(frmmain.msfg1, False)
                        ' Same subwindow auto-creation as when a cell is modified, but decided
                        ' only from the new row's column 20 and column 17.
                        If (GST_Software <> 1 And InStr(1, msfg1.TextMatrix(rowPos, 20), "$%SW$%") > 0) Or (GST_Software = 1 And InStr(1, msfg1.TextMatrix(rowPos, 20), "$%SWGST$%") > 0) Then
                            If InStr(1, msfg1.TextMatrix(rowPos, 17), "+") = 0 Then
                                Dim rowindold As Integer = rowsel
                                Dim totalsubwindowcolumns_old As Integer = totalsubwindowcolumns
                                SW_AutoCreate_Processing = 1
                                create_subwindow_yrch(msfg1, msfg1.TextMatrix(rowPos, 17), rowPos, True, ErrWhileMinorVerConv, True)
                                rowsel = rowindold
                                totalsubwindowcolumns = totalsubwindowcolumns_old
                                SW_AutoCreate_Processing = 0
                                If ErrWhileMinorVerConv = 1 Then Call closebefore_exit(rsvmc, rstsecondary) : Exit Sub
                            End If
                        End If
                        ' Here a PFAfterVC of "NO" (any case, trimmed) suppresses both queued and
                        ' immediate formula processing, whereas VC_ModifyFixedRow_Mainwind applies
                        ' it only to the queued path.
                        If Not IsDBNull(rsvmc.Fields("PFAfterVC").Value) Then
                            pfstr = rsvmc.Fields("PFAfterVC").Value
                        Else
                            pfstr = ""
                        End If
                        If Not UCase(Trim(pfstr)) = "NO" Then
                            If ay_First_part >= 2015 Then
                                If InStr(1, "|" & PF_Pending_MAIN & "|", "|" & msfg1.TextMatrix(rowPos, 8) & "|", CompareMethod.Text) = 0 Then
                                    PF_Pending_MAIN = PF_Pending_MAIN & "|" & msfg1.TextMatrix(rowPos, 8)
                                End If
                            Else
                                Processformula_calledproc = "VC_AddFixedRow_Mainwind1"
                                processformula(msfg1, rowPos)
                            End If
                        End If
                        Processformula_calledproc = ""
                    End If
                End If
            End If
            ' Closed on every normal exit once the head's records are no longer needed; the object
            ' itself stays with the caller.
            If rstsecondary.State = 1 Then rstsecondary.Close()
        End If
        Exit Sub
errorhandler:
        If retrycnt < 3 Then
            retrycnt = retrycnt + 1
            Sleep(1000)
            SpecialErrorMsgLog(Err.Description, "VC_AddFixedRow_Mainwind", extraarg & "retry:" & retrycnt)
            Resume
        Else
            ErrWhileMinorVerConv = 1
            Call SpecialErrorMsgLog(Err.Description, "VC_AddFixedRow_Mainwind", extraarg)
            rsvmc = Nothing
            If rstsecondary.State = 1 Then rstsecondary.Close()
            rstsecondary = Nothing
            versionopenflag = False
        End If
    End Sub

    ''' <summary>
    ''' Rewrites column colnum in each source-wise row of mainind's head from startRw on; the
    ''' incoming rw is only reused as the loop variable. A row matches when its column 8 equals
    ''' mainind everywhere except the two characters at emppos, which hold the source number.
    ''' </summary>
    Public Sub VC_ModifyFixedRow_sourcewise_Mainwind(ByVal rw As Integer, ByVal startRw As Integer, ByVal mainind As String, ByVal emppos As Integer, ByVal colnum As String, ByVal val1 As String, ByRef ErrWhileMinorVerConv As Byte, ByRef VersionCon_FileSave As Byte, ByRef PF_Pending_MAIN As String, ByRef rstsecondary As ADODB.Recordset, ByRef rsvmc As ADODB.Recordset, ByVal extraarg As String, ByVal is_yearchange As Boolean, ByVal newvalue As String)
        On Error GoTo errorhandler
        Dim retrycnt As Byte
        Dim OldVal As String = ""
        Dim TokenSource As String
        Dim TokenValue As String
        Dim totalrows As Integer = frmmain.msfg1.Rows - 1
        For rw = startRw To totalrows
            ' Stops at the first row with a different index head, so one head's rows must be
            ' contiguous from startRw.
            If Not Mid(frmmain.msfg1.TextMatrix(rw, 8), 1, InStr(1, frmmain.msfg1.TextMatrix(rw, 8), ".") - 1) = Mid(mainind, 1, InStr(1, mainind, ".") - 1) Then Exit For

            ' Rows with an empty or "-" column 19 are skipped.
            If Not Trim(frmmain.msfg1.TextMatrix(rw, 19)) = "" And Not Trim(frmmain.msfg1.TextMatrix(rw, 19)) = "-" Then

                ' Example: emppos 3, mainind "5.01.2" and row "5.02.2" both give "5." before and
                ' ".2" after, so the row matches.
                TokenSource = Mid(frmmain.msfg1.TextMatrix(rw, 8), 1, emppos - 1)
                TokenValue = Mid(frmmain.msfg1.TextMatrix(rw, 8), emppos + 2)
                If Mid(mainind, 1, emppos - 1) = TokenSource And Mid(mainind, emppos + 2) = TokenValue Then
                    rowsel = rw
                    colsel = colnum

                    ' For these columns (25 and 26 only from 2023) a non-empty value is rebuilt
                    ' per source by setdatafornextsource. It receives this row's source as two
                    ' digits: Val of the two characters at emppos, zero-padded, so "02" stays "02"
                    ' and "7." becomes "07".
                    If colnum = 21 Or colnum = 13 Or colnum = 28 Or colnum = 23 Or colnum = 22 Or colnum = 30 Or (ay_First_part >= 2023 And (colnum = 25 Or colnum = 26)) Then
                        Dim arrsource2 As String
                        val1 = Trim(val1)
                        If Not val1 = "-" And Not val1 = "" Then
                            TokenSource = Val(Mid(Trim(frmmain.msfg1.TextMatrix(rw, 8)), emppos, 2))
                            If Len(Trim(TokenSource)) < 2 Then TokenSource = "0" & Trim(TokenSource)
                            arrsource2 = setdatafornextsource(val1, emppos, TokenSource)
                            frmmain.msfg1.TextMatrix(rw, colnum) = arrsource2
                        Else
                            frmmain.msfg1.TextMatrix(rw, colnum) = val1
                        End If
                    Else
                        If ay_First_part >= 2017 Then
                            If Not IsDBNull(rsvmc.Fields("Arguments").Value) Then
                                OldVal = rsvmc.Fields("Arguments").Value
                            Else
                                OldVal = ""
                            End If
                        End If
                        If Not replace_newvalue_ver_mc_yrch(frmmain.msfg1, val1, newvalue, colnum, rw, OldVal) Then
                            If Not if_formula_get_result(frmmain.msfg1, rw, colnum, val1, OldVal) Then
                                frmmain.msfg1.TextMatrix(rw, colnum) = val1
                                check_and_make_input(frmmain.msfg1, OldVal, rw, Val(colnum))
                            End If
                        End If
                        ' For column 17, the column-1 cell picture shows the subwindow indicator
                        ' when val1 has content and is cleared otherwise. This moves the grid's
                        ' current Row and Col to this row.
                        If colnum = 17 Then
                            frmmain.msfg1.Row = rw
                            frmmain.msfg1.Col = 1
                            If Not Trim(val1) = "-" And Not Trim(val1) = "" Then
                                frmmain.msfg1.CellPictureAlignment = wingridCAERPV1.FlexPictureAlignmentConstants.flexAlignRightCenter
                                frmmain.msfg1.CellPicture = WingridCellPicture(subwindowindicationpicture, 0, 0, 0, 0)
                            Else
                                frmmain.msfg1.CellPicture = ""
                            End If
                        End If
                    End If


                    ' Unlike the other two routines, PFAfterVC is not checked here; each matching
                    ' row is queued or processed at once.
                    VersionCon_FileSave = 1
                    If ay_First_part >= 2015 Then
                        If InStr(1, "|" & PF_Pending_MAIN & "|", "|" & frmmain.msfg1.TextMatrix(rw, 8) & "|", CompareMethod.Text) = 0 Then
                            PF_Pending_MAIN = PF_Pending_MAIN & "|" & frmmain.msfg1.TextMatrix(rw, 8)
                        End If
                    Else
                        Processformula_calledproc = "VC_ModifyFixedRow_sourcewise_Mainwind"
                        processformula(frmmain.msfg1, rw)
                        Processformula_calledproc = ""
                    End If
                End If
            End If
        Next rw
        Exit Sub
errorhandler:
        ' Same retry scheme as the other routines; Resume re-executes the failing statement inside
        ' the loop with the current rw.
        If retrycnt < 3 Then
            retrycnt = retrycnt + 1
            Sleep(1000)
            SpecialErrorMsgLog(Err.Description, "VC_ModifyFixedRow_sourcewise_Mainwind", extraarg & "retry:" & retrycnt)
            Resume
        Else
            ErrWhileMinorVerConv = 1
            Call SpecialErrorMsgLog(Err.Description, "VC_ModifyFixedRow_sourcewise_Mainwind", extraarg)
            rsvmc = Nothing
            If rstsecondary.State = 1 Then rstsecondary.Close()
            rstsecondary = Nothing
            versionopenflag = False
        End If
    End Sub

End Module
