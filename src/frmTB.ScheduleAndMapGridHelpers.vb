' Post-processes the form's grids: it warns about balances on the wrong side, moves carried-down
' rows of the PL grid into blank slots and underlines them, filters the schedule grid by type,
' builds a mapping grid from a template grid, and decides which schedule rows are skipped. The
' mapping flow is driven by loadMapGridFromDefaulttbt, which copies qualifying template rows,
' calls addRes to insert copies of rows tagged with a duplicate head, and finally calls
' ReplaceParent_mapGrd to fill each row's parent name from its dotted index in column 9. Each
' routine traps errors with On Error GoTo and logs the error description plus the routine name
' through msglog instead of raising.
Option Strict Off
Option Explicit On
Imports wingridCAERPV1
Imports AxwingridCAERPV1
Imports ADODB
Imports System.Security.Cryptography
Imports System.IO.Ports
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class frmTB
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Left-side column index in MsfgPL. It serves as one end of the copy range for carried-down
    ''' rows and as a column that gets the underline picture; being a Byte, it can only hold 0 to
    ''' 255.
    ''' </summary>
    Dim PLPrevAmtCol1 As Byte

    ''' <summary>
    ''' Builds one message from the balance checks on both grids and shows it as message 445 only
    ''' when at least one check finds a problem.
    ''' </summary>
    Private Sub displayNegativeBalMsg()
        On Error GoTo LABEL1
        Dim msgstr As String
        Dim plstring As String
        Dim msgno, msgtype, repCaption As String
        plstring = ""
        msgstr = ""
        ' CheckNegativeBal codes map as follows: 1 flags the first side, 2 the second, and 3 both.
        ' Any other return leaves the text empty, so that grid adds nothing to the message.
        Select Case CheckNegativeBal(MsfgBS, "BS")
            Case 1
                msgstr = "Some of the Assets have credit balances."
            Case 2
                msgstr = "Some of the Liabilities have debit balances."
            Case 3
                msgstr = "Some of the Assets have credit balances." & vbCrLf & "Some of the Liabilities have debit balances."
        End Select
        Select Case CheckNegativeBal(MsfgPL, "PL")
            Case 1
                plstring = "Some of the Incomes have debit balances."
            Case 2
                plstring = "Some of the Expenses have credit balances."
            Case 3
                plstring = "Some of the Incomes have debit balances." & vbCrLf & "Some of the Expenses have credit balances."
        End Select

        ' Balance-sheet lines come before PL lines, joined by a line break, whenever both have
        ' text.
        If plstring <> "" And msgstr <> "" Then
            msgstr = msgstr & vbCrLf & plstring
        ElseIf plstring <> "" Then
            msgstr = plstring
        End If
        If msgstr <> "" Then
            msgno = "445"
            msgtype = "msgStr"
            repCaption = ""
            MsgWelrezo(msgno, msgtype, msgstr, repCaption)
        End If
        Exit Sub
LABEL1:
        repCaption = Err.Description & Space(10) & "displayNegativeBalMsg"
        msglog(repCaption, False, True)
    End Sub
    
    ''' <summary>
    ''' Scans the PL grid for rows marked "#C/D$YES" and moves each one up into the first fully
    ''' blank slot on the same side of the current section. It then draws an underline picture on
    ''' the resulting row.
    ''' </summary>
    Private Sub CheckCarriedDownRowPL()
        On Error GoTo LABEL1
        Dim hdstr As String
        Dim sr_start, r, c1, hdrow, frow, lrow, crow, imp_crow As Integer

        Dim docpl As Boolean
        Dim del_lft, del_rht, retcol1, retcol2 As Byte
        Dim pl_col, pr_col, row, col As Integer
        hdstr = "To"
        hdstr = "By"
        docpl = False
        hdrow = getrownum("header", 0, MsfgPL, 1)
        frow = -1
        lrow = -1
        ' Scanning starts three rows below the header row returned by getrownum.
        r = hdrow + 3
        Do While r <= MsfgPL.Rows - 1
            pl_col = -1
            pr_col = -1
            ' A section begins at the first row with "To" in the left prefix column or "By" in the
            ' right one. Until then, no rows are examined.
            If MsfgPL.TextMatrix(r, PLPrefixCol1) = "To" Or MsfgPL.TextMatrix(r, PLPrefixCol2) = "By" Then
                docpl = True
            End If
            If docpl Then
                If MsfgPL.TextMatrix(r, PLArgCol1) = "#C/D$YES" Then
                    pl_col = r
                ElseIf MsfgPL.TextMatrix(r, PLArgCol2) = "#C/D$YES" Then
                    pr_col = r
                Else
                    ' Records the first row that is blank in all five left-side columns, and
                    ' separately the first row blank on the right. Because this is an ElseIf
                    ' chain, a row that fills frow is not also tested for lrow.
                    If frow = -1 And Trim(MsfgPL.TextMatrix(r, PLMainamtCol1)) = "" And Trim(MsfgPL.TextMatrix(r, PLArgCol1)) = "" And Trim(MsfgPL.TextMatrix(r, PLAmtCol1)) = "" And Trim(MsfgPL.TextMatrix(r, PLTBIndexCol1)) = "" And Trim(MsfgPL.TextMatrix(r, PLDespCol1)) = "" Then
                        frow = r
                    ElseIf lrow = -1 And Trim(MsfgPL.TextMatrix(r, PLMainamtCol2)) = "" And Trim(MsfgPL.TextMatrix(r, PLArgCol2)) = "" And Trim(MsfgPL.TextMatrix(r, PLAmtCol2)) = "" And Trim(MsfgPL.TextMatrix(r, PLTBIndexCol2)) = "" And Trim(MsfgPL.TextMatrix(r, PLDespCol2)) = "" Then
                        lrow = r
                    ElseIf InStr(1, MsfgPL.TextMatrix(r, PLArgCol1), "#TOTAL$END|") > 0 Or InStr(1, MsfgPL.TextMatrix(r, PLArgCol2), "#TOTAL$END|") > 0 Then
                        frow = -1
                        lrow = -1
                    End If
                End If
                If pl_col <> -1 Then
                    If frow <> -1 Then
                        ' The range of columns copied depends on ay_First_part. At 2023 or more it
                        ' runs from the prefix column to the previous-amount column; otherwise it
                        ' runs from the previous-amount column to the main-amount column. If the
                        ' start index is greater than the end index, the For loop copies nothing.
                        If ay_First_part >= 2023 Then
                            retcol1 = PLPrefixCol1
                            del_lft = PLPrevAmtCol1
                        Else
                            retcol1 = PLPrevAmtCol1
                            del_lft = PLMainamtCol1
                        End If
                        For c1 = retcol1 To del_lft
                            MsfgPL.TextMatrix(frow, c1) = MsfgPL.TextMatrix(pl_col, c1)
                            CopyBSPLFormat(MsfgPL, frow, pl_col, c1)
                        Next
                        ' Removing the row shifts later rows up. Stepping r back keeps the r + 1
                        ' at the end of the loop from skipping the row that moved into the removed
                        ' position.
                        MsfgPL.RemoveItem(pl_col)
                        r = r - 1
                    End If
                    frow = -1
                    lrow = -1
                    docpl = False
                ElseIf pr_col <> -1 Then
                    If lrow <> -1 Then
                        If ay_First_part >= 2023 Then
                            retcol2 = PLPrefixCol2
                            del_rht = PLPrevAmtCol2
                        Else
                            retcol2 = PLPrevAmtCol2
                            del_rht = PLMainamtCol2
                        End If
                        For c1 = retcol2 To del_rht
                            MsfgPL.TextMatrix(lrow, c1) = MsfgPL.TextMatrix(pr_col, c1)
                            'Copying back ground color .
                            CopyBSPLFormat(MsfgPL, lrow, pr_col, c1)
                        Next
                        MsfgPL.RemoveItem(pr_col)
                        r = r - 1
                    End If
                    frow = -1
                    lrow = -1
                    docpl = False
                End If
                ' docpl is False only right after a carried-down row was handled. Row r is then
                ' the row above the removed one, or the unmoved carried-down row itself, and it
                ' gets the underline picture in both main-amount and both previous-amount columns.
                If Not docpl Then
                    MsfgPL.Col = PLMainamtCol1
                    MsfgPL.Row = r
                    MsfgPL.CellPictureAlignment = wingridCAERPV1.FlexPictureAlignmentConstants.flexAlignLeftBottom
                    MsfgPL.CellPicture = WingridCellPicture(curdir1 + "\Icons\UndLine.BMP", 0, 0, 0, 0)
                    MsfgPL.Col = PLMainamtCol2
                    MsfgPL.CellPictureAlignment = wingridCAERPV1.FlexPictureAlignmentConstants.flexAlignLeftBottom
                    MsfgPL.CellPicture = WingridCellPicture(curdir1 + "\Icons\UndLine.BMP", 0, 0, 0, 0)
                    MsfgPL.Col = PLPrevAmtCol1
                    MsfgPL.Row = r
                    MsfgPL.CellPictureAlignment = wingridCAERPV1.FlexPictureAlignmentConstants.flexAlignLeftBottom
                    MsfgPL.CellPicture = WingridCellPicture(curdir1 + "\Icons\UndLine.BMP", 0, 0, 0, 0)
                    MsfgPL.Col = PLPrevAmtCol2
                    MsfgPL.CellPictureAlignment = wingridCAERPV1.FlexPictureAlignmentConstants.flexAlignLeftBottom
                    MsfgPL.CellPicture = WingridCellPicture(curdir1 + "\Icons\UndLine.BMP", 0, 0, 0, 0)
                End If
            End If
            r = r + 1
        Loop
        Exit Sub
LABEL1:
        hdstr = Err.Description & Space(10) & "CheckCarriedDownRowPL"
        msglog(hdstr, False, True)
    End Sub
    ''' <summary>
    ''' Hides every schedule row and then shows only those whose type code appears in Type_str. Rows
    ''' flagged YES under the fixed-asset argument stay hidden.
    ''' </summary>
    Private Sub ShowSchBasedOnType(ByRef Type_str As String)
        On Error GoTo LABEL1
        Dim r As Double
        Dim hdstr As String
        Dim argVal As String
        ' A row index of -1 sets the height of all rows at once. Row 0 is then restored so the
        ' header stays visible.
        MsfgSch.RowHeight(-1) = 0
        MsfgSch.RowHeight(0) = rowheight
        For r = 1 To MsfgSch.Rows - 1
            ' This is a substring test, so Type_str can list several codes. A blank type cell also
            ' matches whenever Type_str is not empty, because InStr returns the start position for
            ' an empty search string.
            If InStr(1, Type_str, MsfgSch.TextMatrix(CInt(r), SchTypeCol)) > 0 Then
                'Not showing Fixed Assets Schedule
                hdstr = sFxdAsstResName
                argVal = getArgColVal(hdstr, Trim(MsfgSch.TextMatrix(CInt(r), SchOrgNumCol)))
                If argVal <> "YES" Then
                    MsfgSch.RowHeight(CInt(r)) = rowheight
                    ' For a row whose original number contains SchDescr, the row above it is shown
                    ' too.
                    If InStr(1, Trim(MsfgSch.TextMatrix(CInt(r), SchOrgNumCol)), SchDescr) > 0 Then
                        MsfgSch.RowHeight(CInt(r - 1)) = rowheight
                    End If
                End If
            End If
        Next
        ' When there are data rows, the first one is selected and the grid is scrolled back to the
        ' top.
        If MsfgSch.Rows > 1 Then
            MsfgSch.Row = 1
            MsfgSch.Col = 0
            MsfgSch.TopRow = 0
            MsfgSch.Focus()
        End If
        r = MsfgSch.CellTop
        Exit Sub
LABEL1:
        hdstr = Err.Description & Space(10) & "ShowSchBasedOnType"
        msglog(hdstr, False, True)
    End Sub
    ''' <summary>
    ''' Appends template rows that apply to the current status into msfGrid. It then inserts
    ''' duplicate rows and fills in parent names.
    ''' </summary>
    Private Sub loadMapGridFromDefaulttbt(ByRef msfgtemp As Axwingrid, ByRef msfGrid As Axwingrid)
        On Error GoTo LABEL1
        Dim reqCol As Integer
        Dim toPopulateCol As Integer
        Dim colname As String
        Dim argval As String
        Dim r, c, statCol, BSTypCol As Integer
        Dim BSType As String
        ' Columns are located by their header text in row 0 of the template. Rows that do not
        ' apply are removed before the copy starts.
        statCol = getcolnum("Status", msfgtemp, 0, "", False)
        toPopulateCol = getcolnum("ToMapGrid", msfgtemp, 0, "", False)
        BSTypCol = getcolnum("BSType", msfgtemp, 0, "", False)
        BSType = getCurBStype()
        removeNonApplicableRows("Y", BSType, msfgtemp)
        ' Data starts at row 8. The status check pads with commas, so a status of "A,B" becomes
        ' ",A,B," and matches the character B. A status of "A, B" does not match B, because only
        ' the outer spaces are trimmed. A status of "%" matches every status.
        For r = 8 To msfgtemp.Rows - 1
            If msfgtemp.TextMatrix(r, statCol) = "%" Or InStr(1, "," + Trim(msfgtemp.TextMatrix(r, statCol)) + ",", "," + CurStatus_Char + ",", CompareMethod.Text) > 0 Then
                If UCase(msfgtemp.TextMatrix(r, toPopulateCol)) = "Y" Then
                    msfGrid.AddItem("")
                    For c = 0 To msfGrid.Cols - 1
                        ' Row 5 of the target grid holds, for each column, the template column to
                        ' copy from. A blank cell there leaves that column empty.
                        reqCol = Val(msfGrid.TextMatrix(5, c))
                        If Trim(msfGrid.TextMatrix(5, c)) <> "" Then
                            If c = 0 Then
                                ' Column 0 takes the mapped template column only when template
                                ' column 11 contains a dot; otherwise it takes template column 4.
                                If InStr(1, msfgtemp.TextMatrix(r, 11), ".") > 0 Then
                                    msfGrid.TextMatrix(msfGrid.Rows - 1, c) = msfgtemp.TextMatrix(r, reqCol)
                                Else
                                    msfGrid.TextMatrix(msfGrid.Rows - 1, c) = msfgtemp.TextMatrix(r, 4)
                                End If
                            Else
                                msfGrid.TextMatrix(msfGrid.Rows - 1, c) = msfgtemp.TextMatrix(r, reqCol)
                            End If
                        End If
                    Next
                End If
            End If
        Next
        ' A Do While loop re-reads Rows on every pass, so rows inserted by addRes are visited as
        ' well. Only column 3 is checked for a DuplicateRESNUMBER argument.
        r = 8
        Do While r < msfGrid.Rows
            For c = 0 To msfGrid.Cols - 1
                If c = 3 Then
                    colname = "DuplicateRESNUMBER"
                    argval = getArgColVal(colname, msfGrid.TextMatrix(r, c))
                    If argval <> "" Then addRes(r, argval, msfGrid, -1)
                End If
            Next
            r = r + 1
        Loop
        ' Parent names are filled in only after all inserts, because inserts shift row positions.
        ReplaceParent_mapGrd(r, msfGrid)
        Exit Sub
LABEL1:
        colname = Err.Description & Space(10) & "loadMapGridFromDefaulttbt"
        msglog(colname, False, True)
    End Sub
    ''' <summary>
    ''' Inserts a copy of row Rownum under the first row from row 8 whose column 0 equals underHead,
    ''' ignoring case and surrounding spaces. If no row matches, nothing is inserted.
    ''' </summary>
    Private Sub addRes(ByVal Rownum As Integer, ByVal underHead As String, ByRef msfGrid As Axwingrid, Optional ByVal orderUnderParent As Integer = -1)
        On Error GoTo LABEL1
        Dim r, insrow As Integer
        Dim PAr As String
        For r = 8 To msfGrid.Rows - 1
            If UCase(Trim(msfGrid.TextMatrix(r, 0))) = UCase(Trim(underHead)) Then
                PAr = msfGrid.TextMatrix(r, 9)
                insrow = r
                ' Moves down while column 9 still contains the head's index, stopping at the last
                ' row or at r + orderUnderParent. With the default of -1 that stop row is never
                ' reached, because insrow starts at r.
                Do While InStr(1, msfGrid.TextMatrix(insrow, 9), PAr, CompareMethod.Text) > 0 And msfGrid.Rows - 1 > insrow
                    insrow = insrow + 1
                    If insrow = r + orderUnderParent Then Exit Do
                Loop
                msfGrid.AddItem("", insrow + 1)
                msfGrid.TextMatrix(insrow + 1, 3) = msfGrid.TextMatrix(Rownum, 3)
                ' The copy keeps the tags in column 3 of the source row except the duplicate tag
                ' for this head.
                msfGrid.TextMatrix(insrow + 1, 3) = Replace(msfGrid.TextMatrix(insrow + 1, 3), "#DuplicateRESNUMBER$" + underHead + "|", "", 1, -1, CompareMethod.Text)
                msfGrid.TextMatrix(insrow + 1, 0) = msfGrid.TextMatrix(Rownum, 0)
                msfGrid.TextMatrix(insrow + 1, 5) = getGrpNature(msfGrid.TextMatrix(r, 9))
                msfGrid.TextMatrix(insrow + 1, 7) = msfGrid.TextMatrix(Rownum, 7)
                'Included column for previous year data
                msfGrid.TextMatrix(insrow + 1, 8) = msfGrid.TextMatrix(Rownum, 8)
                ' Group nature comes from the head's index. The new column 9 index is generated
                ' from the pattern "<head index>.*".
                msfGrid.TextMatrix(insrow + 1, 9) = GetNewIndex(msfGrid, PAr + ".*", 9, insrow, -1)
                Exit For
            End If
        Next
        Exit Sub
LABEL1:
        PAr = Err.Description & Space(10) & "addRes"
        msglog(PAr, False, True)
    End Sub
    ''' <summary>
    ''' Walks rows bottom-up and writes the parent's column 0 name into column 4, using the dotted
    ''' index in column 9.
    ''' </summary>
    Private Sub ReplaceParent_mapGrd(ByRef currow As Integer, ByRef msfGrid As Axwingrid)
        Dim parentRow As Integer
        On Error GoTo LABEL1
        Dim PAr As String
        Dim r, p As Integer
        For r = msfGrid.Rows - 1 To 8 Step -1
            PAr = msfGrid.TextMatrix(r, 9)
            ' Counts dots by comparing lengths. "1.2.3" has two dots, so the code searches upward
            ' for the row whose index is "1.2". Indexes with one dot or none get column 4 cleared.
            If Len(PAr) - Len(Replace(PAr, ".", "")) > 1 Then
                For p = r To 8 Step -1
                    If msfGrid.TextMatrix(p, 9) = Mid(PAr, 1, InStrRev(PAr, ".") - 1) Then
                        parentRow = p
                        Exit For
                    End If
                Next
                ' When the upward search finds no parent, p ends at 7 and column 4 is left
                ' unchanged.
                If p >= 8 Then msfGrid.TextMatrix(r, 4) = msfGrid.TextMatrix(parentRow, 0)
            Else
                msfGrid.TextMatrix(r, 4) = ""
            End If
        Next
        Exit Sub
LABEL1:
        PAr = Err.Description & Space(10) & "findReplaceParent_mapGrd"
        msglog(PAr, False, True)
    End Sub
    ''' <summary>
    ''' Decides whether schedule row IRw is skipped for typestr; the result defaults to CurrskipVal.
    ''' </summary>
    Public Function ChkSchSkip(ByRef g1 As Axwingrid, ByVal IRw As Integer, ByRef typestr As String, ByVal CurrskipVal As Boolean, Optional ByRef noWrapFormattingReq As Boolean = False) As Boolean
        On Error GoTo LABEL1
        Dim ArgCol As String
        ChkSchSkip = CurrskipVal
        ' Row 0 is always skipped.
        If IRw <> 0 Then
            If Trim(g1.TextMatrix(IRw, SchNumCol)) <> "" Then
                If InStr(1, g1.TextMatrix(IRw, SchOrgNumCol), SchDescr, CompareMethod.Text) > 0 Then
                    ' noWrapFormattingReq is only ever set to True here, never reset.
                    noWrapFormattingReq = True
                End If
                Dim fstchar As Boolean = UCase(Mid$(g1.TextMatrix(IRw, SchTypeCol), 1, 1)) <> UCase(Mid$(typestr, 1, 1))

                Dim RowNumSchMtchAstrsk As Boolean = Trim(g1.TextMatrix(IRw, SchNumCol)) = "*"
                ArgCol = SCHCUSTNOPRINT

                ' A row is skipped when the first letter of its type differs from the first letter
                ' of typestr (compared in upper case, so "b" matches "B"), when its number is "*",
                ' or when its no-print argument is YES.
                If fstchar Or RowNumSchMtchAstrsk Or getArgColVal(ArgCol, g1.TextMatrix(IRw, SchOrgNumCol)) = "YES" Then
                    ChkSchSkip = True
                Else
                    ChkSchSkip = False
                End If
            Else
                'The condition is to handle schedule heading.
                If InStr(1, g1.TextMatrix(IRw, SchOrgNumCol), SCHHEAD) > 0 And UCase(Mid$(g1.TextMatrix(IRw, SchTypeCol), 1, 1)) <> UCase(Mid$(typestr, 1, 1)) Then
                    ChkSchSkip = True
                ElseIf InStr(1, g1.TextMatrix(IRw, SchOrgNumCol), SCHHEAD) > 0 And UCase(Mid$(g1.TextMatrix(IRw, SchTypeCol), 1, 1)) = UCase(Mid$(typestr, 1, 1)) Then
                    ChkSchSkip = False
                End If
            End If
        Else
            ChkSchSkip = True
        End If
        Exit Function
LABEL1:
        ' Any error makes the function return False, which means the row is not skipped.
        ChkSchSkip = False
        ArgCol = Err.Description & Space(10) & "ChkSchSkip"
        msglog(ArgCol, False, True)
    End Function
    ''' <summary>
    ''' Finds the parent rows of the source and destination rows through GetParentRow, starting at
    ''' row 8, and passes the source's parent back through SourceParentRow. Each branch of the
    ''' comparison returns True; only an error reaching the handler ends the function with the
    ''' default False.
    ''' </summary>
    Private Function CheckIfDefaultGroupCanBePasted(ByRef msfgTB As Axwingrid, ByRef SourceRow As Integer, ByRef DestRow As Integer, Optional ByRef SourceParentRow As Integer = 0) As Boolean
        On Error GoTo LABEL1
        Dim targetParentRow As Integer
        targetParentRow = GetParentRow(msfgTB, DestRow, 8)
        SourceParentRow = GetParentRow(msfgTB, SourceRow, 8)
        If SourceParentRow = targetParentRow Or SourceParentRow = DestRow Then
            Return True
        ElseIf IsTBvertical Then
            Return True
        Else
            Return True
        End If
        Exit Function
LABEL1:

        Dim procName As String
        procName = Err.Description & Space(10) & "CheckIfDefaultGroupCanBePasted"
        msglog(procName, False, True)
    End Function

    ''' <summary>
    ''' Saves the fixed-asset sub-window through menu_sw_save and sets its column count to 5. In the
    ''' vertical layout, when IdentifySheet is 1 or 2, it then hides and re-prepares whichever of
    ''' the PL or BS grids is visible, checking PL first.
    ''' </summary>
    Private Sub ShowFixedAssetSubWindow()
        On Error GoTo LABEL1
        Dim errMsg As String
        ' no_print_doc stays True for both the save call and the column-count assignment, and is
        ' cleared afterwards.
        no_print_doc = True
        menu_sw_save(FixdAssetSWindex, Me, False, False)
        totalsubwindowcolumns = 5
        no_print_doc = False
        If IsTBvertical() Then
            If IdentifySheet = 1 Or IdentifySheet = 2 Then
                If MsfgPL.Visible Then
                    MsfgPL.Visible = False
                    PreparePL(False, False)
                ElseIf MsfgBS.Visible Then
                    MsfgBS.Visible = False
                    PrepareBS(False, False)
                End If
            End If
        End If

        Exit Sub
LABEL1:
        errMsg = Err.Description & Space(10) & "ShowFixedAssetSubWindow"
        msglog(errMsg, False, True)
    End Sub

End Class
