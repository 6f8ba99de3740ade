' Partial routines of the trial balance form that restructure trial balance and schedule grids
' loaded from older files, and handle related edits. The routines share the form's grids:
' MSFgTrialBal, MsfgSch, MsfgParentLink, MsfgClosingEntry and msfgDefaultTbt. In the trial balance
' grids, data rows start at 8, column 11 holds a dotted hierarchical index, column 4 the name,
' column 18 the row type flag and column 21 an argument string read through getArgColVal. Every
' routine traps errors with On Error GoTo, logs the message with its own name through msglog, and
' returns without raising.
Imports TelvaNix.ModProcessFormula
Imports TelvaNix.modCR
Partial Friend Class frmTB
    Inherits System.Windows.Forms.Form

#Region "declaration"



#Region "version change start"
#End Region
#End Region

#Region "Routine used"

    Private Sub ShiftRowsVersionConv(ByVal Srcname As String, ByVal Destname As String, _
                            ByVal SrcAcountNature As String, ByVal DestAcountNature As String, ByVal moveToEnd As Boolean)

        On Error GoTo ErrHandler
        Dim i, SrcIndex, DestIndex As Integer, var As String
        ' Both rows must be found (-1 means not found) before anything moves; otherwise the
        ' routine does nothing.
        SrcIndex = GetAcountRow(MSFgTrialBal, Srcname, SrcAcountNature, "", False, False)
        DestIndex = GetAcountRow(MSFgTrialBal, Destname, DestAcountNature, "", False, False)
        If DestIndex <> -1 And SrcIndex <> -1 Then
            ' ShiftRow and ShiftIndex are form-level values set before PasteRowTB, so the paste
            ' targets the destination row and its index.
            ShiftRow = DestIndex
            ShiftIndex = MSFgTrialBal.TextMatrix(DestIndex, 11)
            MSFgTrialBal.Row = SrcIndex
            ' The second PasteRowTB flag is True only when the destination row's type flag is "N".
            If (MSFgTrialBal.TextMatrix(DestIndex, 18) = "N") Then
                PasteRowTB(True, True, False, 0, False, Nothing)
            Else
                PasteRowTB(True, False, False, 0, False, Nothing)
            End If

            If moveToEnd Then
                ' Descendants of the source row have indexes that start with its index plus a dot.
                ' For "3.2" the scan passes "3.2.1" and "3.2.5" and stops at "3.3". The dot also
                ' keeps "3.20" from counting as a child. If every later row matches, i ends at
                ' Rows.
                var = Trim(MSFgTrialBal.TextMatrix(SrcIndex, 11))
                For i = SrcIndex + 1 To MSFgTrialBal.Rows - 1
                    If Mid(Trim(MSFgTrialBal.TextMatrix(i, 11)), 1, Len(var & ".")) <> var & "." Then
                        Exit For
                    End If
                Next
                ' Called with SrcIndex + 1 as the start and i, the first row after the source's
                ' descendants, as the last argument.
                Call MoveToGivenRow(MSFgTrialBal, SrcIndex + 1, "", "", False, i)
            End If
        End If
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "ShiftRowsVersionConv", False, True)
    End Sub
    Private Sub deleteAndPutHeaderForOldFiles()

        On Error GoTo ErrHandler
        Dim i, sno As Integer, txt_c3, txt_c4, txt_c24 As String
        ' Each row of type "H" is replaced with the matching header row from msfgDefaultTbt, found
        ' by the same column 11 index. A blank row is inserted at i, so the old row moves to i +
        ' 1. The default columns are copied into the new row, and then the old row is removed. One
        ' row is added and one removed, so the row count and the loop bound stay the same.
        For i = 8 To MSFgTrialBal.Rows - 1
            If UCase(Trim(MSFgTrialBal.TextMatrix(i, 18))) = "H" Then
                Dim cnt As Integer
                sno = searchInGrid(msfgDefaultTbt, MSFgTrialBal.TextMatrix(i, 11), 11, "H", False, -1, -1, "")
                txt_c4 = MSFgTrialBal.TextMatrix(i, 4)
                txt_c24 = MSFgTrialBal.TextMatrix(i, 24)
                MSFgTrialBal.AddItem("", i)
                Call copyColumns(MSFgTrialBal, i, msfgDefaultTbt, sno)
                Call trailbal_appearence(i, False)
                Call UpdateTreeView(MSFgTrialBal, i, 0, True)
                ' This reads the header's new name from the row just filled, after the appearance
                ' and tree updates.
                txt_c3 = MSFgTrialBal.TextMatrix(i, 4)
                MSFgTrialBal.RemoveItem(i + 1)
                ' Only when the old row had a column 24 value are columns 24 and 25 set to the new
                ' name. Every row whose column 24 starts with the old name plus "±"
                ' (case-insensitive) is then renamed. For example, "Capital±Reserves" becomes
                ' newname & "±Reserves".
                If Trim(txt_c24) <> "" Then
                    MSFgTrialBal.TextMatrix(i, 24) = txt_c3 : MSFgTrialBal.TextMatrix(i, 25) = txt_c3
                    For cnt = 8 To MSFgTrialBal.Rows - 1
                        If UCase(Mid(MSFgTrialBal.TextMatrix(cnt, 24), 1, Len(txt_c4) + 1)) = UCase(txt_c4) & "±" Then
                            MSFgTrialBal.TextMatrix(cnt, 24) = txt_c3 & "±" & Mid(MSFgTrialBal.TextMatrix(cnt, 24), Len(txt_c4) + 2)
                        End If
                    Next
                End If
            End If
        Next
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "deleteAndPutHeaderForOldFiles", False, True)
    End Sub

    Private Sub AddBlnkLedInSch()
        Dim I As Integer, indx As Integer, picked As Integer, schStyle As String
        On Error GoTo ErrHandler

        I = 0
        ' The schedule style decides which column the appended #TOTALCOLUMN$ argument names. With
        ' any other style, picked keeps its value from an earlier row, or 0.
        schStyle = UCase(GetOptionsGridValue(OptGrdSchStyle))
        ' Rows is read again on every pass, so rows inserted below are also walked. The last row
        ' is never examined.
        Do While I < MsfgSch.Rows - 1

            If UCase(Trim(getArgColVal("ADDBLNKLED", MsfgSch.TextMatrix(I, SchOrgNumCol)))) = TrueVal Then
                If schStyle = "SEPARATE COLUMNS" Then
                    If Trim(MsfgSch.TextMatrix(I, SchCrCol)) <> "" Then picked = SchCrCol Else picked = SchDrCol
                ElseIf schStyle = "SINGLE COLUMN" Then
                    picked = SchRsCol
                End If
                MsfgSch.Row = I
                MsfgSch.TextMatrix(MsfgSch.Row, SchOrgNumCol) = MsfgSch.TextMatrix(MsfgSch.Row, SchOrgNumCol) & "#TOTAL$GRP|#TOTALCOLUMN$" & CStr(picked) & "|"

                ' This skips the rows directly below whose TB index is this row's index plus "*N".
                ' The blank row goes right after them, or at the end if they run to the last row.
                For indx = I + 1 To MsfgSch.Rows - 1
                    If MsfgSch.TextMatrix(indx, SchTBIndexCol) <> MsfgSch.TextMatrix(I, SchTBIndexCol) & "*N" Then Exit For
                Next
                MsfgSch.AddItem("", indx)
                MsfgSch.TextMatrix(indx, SchTypeCol) = MsfgSch.TextMatrix(indx - 1, SchTypeCol)
                ' The new index comes from GetNewIndex on MSFgTrialBalAdj. It is given the
                ' previous row's index cut after its last dot, with "*" appended.
                MsfgSch.TextMatrix(indx, SchTBIndexCol) = GetNewIndex(MSFgTrialBalAdj, Mid(MsfgSch.TextMatrix(indx - 1, SchTBIndexCol), 1, InStrRev(MsfgSch.TextMatrix(indx - 1, SchTBIndexCol), ".")) & "*", 11, 8, -1)

            End If
            I = I + 1
        Loop
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "AddBlnkLedInSch", False, True)

    End Sub

    Private Function FindTotalRowInTB(ByVal msfgTB As AxwingridCAERPV1.Axwingrid) As Integer

        Dim i As Integer
        On Error GoTo ErrHandler
        ' The search runs bottom-up, so it returns the last row in the grid whose column 6 reads
        ' "TOTAL", ignoring case. It returns -1 when no row from 8 onward matches, and also when
        ' an error is trapped.
        FindTotalRowInTB = -1
        For i = msfgTB.Rows - 1 To 8 Step -1
            If UCase(Trim(msfgTB.TextMatrix(i, 6))) = "TOTAL" Then
                FindTotalRowInTB = i
                Exit Function
            End If
        Next
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "FindTotalRowInTB", False, True)
    End Function
    '************************************************************************************
    '
    '   Function Name           :OpenParentGrd
    '
    '   Description:    Open Parent link grid if row is contain blank Ledger Group.
    '
    '
    '**************************************************************************************************
    Private Sub OpenParentGrd()
        On Error GoTo OpenParentGrd_Err
        Dim TypeAmount As Double, openWindow, msg, ParamVal, path As String
        ' This acts only on rows with a normal index that are not headers.
        If Not IsNormalIndex(MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 11)) Then Exit Sub
        If MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 18) <> "H" Then
            openWindow = getArgColVal("BLNKGRPLDGR", MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 21))    'Insert Under blank for Ledgeer or Group
            ' For rows without BLNKGRPLDGR=YES, a profit and loss row is refused with message 455.
            ' The message shows the row's name and its parent's name. Any other row opens the
            ' parent link list over column 6, with the parent row selected.
            If openWindow <> "YES" Then 'If not specfied YES AND PRESS SPACE BAR
                If Not AskMessageBeforeEdit(MSFgTrialBal.Row, 26, "") Then Exit Sub
                If IsProfitLossRow(MSFgTrialBal, MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 11), MSFgTrialBal.Row, False) Then
                    msg = "455"
                    path = "link1 | link2"
                    ParamVal = MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 4) & "|" & MSFgTrialBal.TextMatrix(GetParentRow(MSFgTrialBal, MSFgTrialBal.Row, 8), 4)
                    MsgWelrezo(msg, path, ParamVal, "")
                    Exit Sub
                Else
                    ' The parent link grid is loaded only while LoadParentGrid is 1. Its columns 5
                    ' and 7 are then sized to match the trial balance.
                    If LoadParentGrid = 1 Then Call LoadParentLinkGrid()
                    MsfgParentLink.Col = 6
                    Call PlaceList(MSFgTrialBal, MsfgParentLink, 6)
                    MsfgParentLink.ColWidth(5) = MSFgTrialBal.ColWidth(5)
                    MsfgParentLink.ColWidth(7) = MSFgTrialBal.ColWidth(7)
                    MsfgParentLink.Row = GetParentRow(MSFgTrialBal, MSFgTrialBal.Row, 8)
                    MsfgParentLink.Col = 6
                    TypeAmount = MsfgParentLink.CellTop
                End If
            Else
                ' Rows marked for insertion under a blank get message 456 instead. Its second
                ' argument is "ledger" for type "N" and "group" for type "Y". Focus then returns
                ' to the grid.
                If MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 18) = "N" Then
                    MsgWelrezo("456", "ledger", "ledger", "")
                ElseIf MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 18) = "Y" Then
                    MsgWelrezo("456", "ledger", "group", "")
                End If
                MSFgTrialBal.Focus()
            End If
        End If
        Exit Sub

OpenParentGrd_Err:
        msglog(Err.Description & Space(10) & "OpenParentGrd", False, True)

    End Sub

    Private Sub renamPLapprIfLdgrRenamed(ByRef msfg As AxwingridCAERPV1.Axwingrid, ByRef oldrw As Integer, ByRef tempStr As String)

        Dim ArrEntries() As String, entriesCount As Integer, a, dr, cr, ChngName, NewName, argStr As String, i, j As Integer, AccntIndx As Integer, ind As Byte
        On Error GoTo ErrHandler
        dr = ""
        cr = ""
        argStr = getArgColVal(ADJENTRYAMT, msfg.TextMatrix(oldrw, 21))
        ' This works only when the row's name differs from tempStr (trimmed, ignoring case) and
        ' the row has an ADJENTRYAMT argument. With ALTNAME, the new name keeps the alternate
        ' name's bracket suffix: alt "Rent (Office)" with tempStr "Lease" gives "Lease (Office)".
        If UCase(Trim(msfg.TextMatrix(oldrw, 4))) <> UCase(Trim(tempStr)) And argStr <> "" Then
            ChngName = UCase(Trim(msfg.TextMatrix(oldrw, 4)))

            'when altername is applicable
            If InStr(1, Trim(msfg.TextMatrix(oldrw, 21)), "#ALTNAME$", CompareMethod.Text) > 0 Then
                ChngName = getArgColVal("ALTNAME", Trim(msfg.TextMatrix(oldrw, 21)))
                NewName = tempStr & Mid(ChngName, InStrRev(ChngName, " ("))
            Else
                NewName = tempStr
            End If
            ArrEntries = Split(argStr, "/")
            If argStr = "" Then
                entriesCount = -1
            Else
                entriesCount = UBound(ArrEntries)
            End If

            ' Entries are read from index 1, so the part before the first "/" is ignored. A "DR"
            ' entry with a positive number after it sets the "By " prefix, and a positive "CR"
            ' entry sets "To ". For "x/DR500/CR0", entriesCount is 2 and only dr is set.
            For i = 1 To entriesCount
                If InStr(1, ArrEntries(i), "DR") > 0 Then
                    If Val(Mid(ArrEntries(i), InStr(1, ArrEntries(i), "DR", CompareMethod.Text) + Len("DR"))) > 0 Then dr = "By "
                ElseIf InStr(1, ArrEntries(i), "CR") > 0 Then
                    If Val(Mid(ArrEntries(i), InStr(1, ArrEntries(i), "CR", CompareMethod.Text) + Len("CR"))) > 0 Then cr = "To "
                End If
            Next
            If dr <> "" Or cr <> "" Then

                ' The profit and loss appropriation account is searched by column 22 in a vertical
                ' layout, and by the literal name in column 4 otherwise.
                If IsTBvertical() Then
                    AccntIndx = searchInGrid(msfg, GetResNamePLApp(), 22, "Y", False, -1, -1, "")
                Else
                    AccntIndx = searchInGrid(msfg, "P&L appropriation entries", 4, "Y", False, -1, -1, "")
                End If

                a = msfg.TextMatrix(AccntIndx, 11)
                ' Only the account's consecutive child rows are scanned. When dr is set, only "By
                ' " rows are renamed and the cr prefix is never checked. The routine exits once
                ' the number of renamed rows reaches entriesCount.
                For j = AccntIndx + 1 To msfg.Rows - 1

                    If InStr(1, msfg.TextMatrix(j, 11), a & ".") = 1 Then
                        If dr <> "" Then
                            If UCase(Trim(msfg.TextMatrix(j, 4))) = UCase(Trim(dr & ChngName)) Then
                                msfg.TextMatrix(j, 4) = dr & NewName
                                Call UpdateTreeView(msfg, j, 0, True)
                                ind = ind + 1
                            End If
                        ElseIf cr <> "" Then
                            If UCase(Trim(msfg.TextMatrix(j, 4))) = UCase(Trim(cr & ChngName)) Then
                                msfg.TextMatrix(j, 4) = cr & NewName
                                Call UpdateTreeView(msfg, j, 0, True)
                                ind = ind + 1
                            End If
                        End If
                        If ind >= entriesCount Then Exit Sub
                    Else
                        Exit For
                    End If
                Next

            End If
        End If
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "renamPLapprIfLdgrRenamed", False, True)
    End Sub

    Private Function AdjEntryDataExists() As Boolean

        Dim a As Integer
        On Error GoTo ErrHandler
        With MsfgClosingEntry
            ' This returns True when any data row has text other than "NARRATION" in column 6 or
            ' column 4. It returns False for an all-blank or narration-only grid, and when an
            ' error is trapped.
            For a = 8 To .Rows - 1
                If (Trim(.TextMatrix(a, 6)) <> "" And UCase(Trim(.TextMatrix(a, 6))) <> "NARRATION") Or ((Trim(.TextMatrix(a, 4)) <> "" And UCase(Trim(.TextMatrix(a, 4))) <> "NARRATION")) Then
                    AdjEntryDataExists = True
                    Exit For
                End If
            Next
        End With
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "AdjEntryDataExists", False, True)
    End Function

    Private Function vbEsc_event(ByRef msfg As AxwingridCAERPV1.Axwingrid, ByRef txtBox As TextBox, ByRef KeyAscii As Integer, ByRef validationRow As Integer, ByRef oldow As Integer, ByRef oldcol As Integer) As Boolean

        On Error GoTo ErrHandler
        Dim argStr As String
        ' This acts only on Escape and returns True so the caller knows the key was handled. When
        ' row 4 of the edited column holds "N", the text box is restored from the stored cell
        ' without commas. In column 6, it is restored from the name unless BLNKGRPLDGR is YES, in
        ' which case it is cleared.
        If KeyAscii = System.Windows.Forms.Keys.Escape Then
            If UCase(getGridname(msfg)) = UCase("MSFgTrialBal") Then
                If UCase(msfg.TextMatrix(4, oldcol)) = "N" Then
                    txtBox.Text = Replace(Trim(msfg.TextMatrix(oldrow, oldcol)), ",", "")
                Else
                    If oldcol = 6 Then
                        argStr = getArgColVal("BLNKGRPLDGR", msfg.TextMatrix(oldrow, 21))
                        If argStr <> "YES" Then txtBox.Text = Trim(msfg.TextMatrix(oldrow, 4)) Else txtBox.Text = ""
                    End If
                End If
            End If
            If msfg.Visible = True Then msfg.Focus()
            vbEsc_event = True
        End If
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "vbEsc_event", False, True)
    End Function

    Private Sub putDeleteArg(ByRef msfGrd As AxwingridCAERPV1.Axwingrid, ByRef schCols As String, ByRef argCols As String, ByRef StrtRow As Integer)

        On Error GoTo ErrHandler
        Dim schColsArr() As String, strStart As Integer, r, c, strEnd As Integer, argColsArr() As String, schColsArrUb As Integer, argColsArrUb As Integer, str As String
        ' The two comma lists are paired by position. An empty schCols gives an upper bound of -1,
        ' so no column is processed.
        schColsArr = Split(schCols, ",")
        If schCols = "" Then schColsArrUb = -1 Else schColsArrUb = UBound(schColsArr)
        argColsArr = Split(argCols, ",")
        If argCols = "" Then argColsArrUb = -1 Else argColsArrUb = UBound(argColsArr)
        For r = StrtRow To msfGrd.Rows - 1
            For c = 0 To schColsArrUb
                ' A "*" cell is cleared and a DELETE record is appended to its paired argument
                ' column. Any earlier DELETE block there is removed first. With schCols "5,9" and
                ' argCols "21,22", a "*" in column 9 adds
                ' "<DELETE><COL>9</COL><VALUE>*</VALUE><DELETED>TRUE</DELETED></DELETE>" to column
                ' 22.
                If Trim(msfGrd.TextMatrix(r, schColsArr(c))) = "*" Then
                    msfGrd.TextMatrix(r, schColsArr(c)) = ""
                    str = msfGrd.TextMatrix(r, argColsArr(c))
                    strStart = InStr(1, str, "<DELETE>", CompareMethod.Text)
                    If strStart > 0 Then
                        strEnd = InStr(strStart, str, "</DELETE>", CompareMethod.Text) + Len("</DELETE>")
                        str = Mid$(msfGrd.TextMatrix(r, argColsArr(c)), strStart, strEnd - strStart)
                        ' The first DELETE block found is cut out, and every case-insensitive copy
                        ' of that exact text is removed along with it.
                        msfGrd.TextMatrix(r, argColsArr(c)) = Replace(msfGrd.TextMatrix(r, argColsArr(c)), str, "", 1, -1, CompareMethod.Text)
                    End If
                    msfGrd.TextMatrix(r, argColsArr(c)) = msfGrd.TextMatrix(r, argColsArr(c)) & "<DELETE><COL>" & schColsArr(c) & "</COL><VALUE>*</VALUE><DELETED>TRUE</DELETED></DELETE>"
                End If
            Next
        Next
        Erase schColsArr, argColsArr
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "putDeleteArg", False, True)
    End Sub
#End Region

End Class
