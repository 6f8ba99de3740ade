' Part of the frmfbt form that tidies duplicate rows in a grid and runs the floating error frame.
' Granularity_ActionColChanges groups adjacent rows that share a granularity key and, by the
' Action values in each group, marks them PENDING, MODIFY, cleared or the delete marker, or
' removes the extra rows. CheckPRRowFound tells whether any row in a range came from a given
' register. The remaining routines place, restore, minimise and close the error frame (Fraerr with
' the msfgxmlerr grid), branching on the shared inchildwindow flag and handing most work to shared
' routines that receive this form.
Imports VB = Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic.Compatibility
Imports System.Windows.Forms
Imports System.IO
Partial Friend Class frmfbt
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Walks rows StartRow..EndRow of msfg and treats each unprocessed row plus the matching rows
    ''' right after it as one group; the group's Action column and origin column (checked against
    ''' Reg_Id) decide whether rows are rewritten or removed. Errors are logged through msglog and
    ''' end the pass early, so the grid may be left half processed.
    ''' </summary>
    Public Sub Granularity_ActionColChanges(ByRef msfg As AxwingridCAERPV1.Axwingrid, ByVal StartRow As Integer, ByVal EndRow As Integer, ByVal ActionCol As Integer, ByVal StartRow_Subtbl As Integer, ByVal reconcileRow As Boolean, ByRef grnlrArr() As String, ByVal ExportPRGridOnly As Boolean, ByRef ColTypeArr() As String, ByRef PkArr() As String, ByVal PkArr_Ubound As Integer, ByVal grnlrArr_Ubound As Integer, Optional ByVal GSTRtype As String = "", Optional ByVal msfg_err As AxwingridCAERPV1.Axwingrid = Nothing, Optional ByVal ChecksumCol As Integer = -1, Optional ByVal UploadedCol As Integer = -1, Optional ByVal originCol As Integer = -1, Optional ByVal Reg_Id As String = "", Optional ByRef supActionCol As Integer = 0, Optional ByVal isgstr4 As Boolean = False, Optional ByVal Grnlrformula_Str As String = "", Optional ByVal PKStr As String = "", Optional ByVal DeleteCol As Integer = -1)
        On Error GoTo PROC_ERR
        Dim ItemsPendingfound As Boolean
        Dim ItemsRejectfound As Boolean
        Dim ItemsFound As Boolean
        Dim ItemsFound_str As String
        Dim rowstr As String = ""
        Dim deleteActionStr As String
        ' The delete marker is "YES" when a DeleteCol is supplied and "DELETE" otherwise; every
        ' later write and compare of the delete action uses this value.
        deleteActionStr = If(DeleteCol <> -1, "YES", "DELETE")
        Dim generateDeleteAction As Boolean
        Dim strarr() As String
        Dim UbStrArr As Integer
        Dim iter As Integer
        Dim irow As Integer
        Dim RowOF_ItamsFound As Integer
        Dim icol As Integer
        Dim h1 As Integer

        ' An empty or reversed range, or a negative start, leaves the grid unchanged.
        If StartRow > EndRow Then
            GoTo EndSub
        ElseIf StartRow <= -1 Then
            GoTo EndSub
        End If

        ' Each call appends a new empty column as a "processed" flag; rows get "1" there once
        ' handled, so they are skipped as group heads and as match candidates.
        msfg.Cols = msfg.Cols + 1

        irow = StartRow
        While irow <= EndRow
            ' ItemsFound starts True for each group head and is only kept True when reconciling
            ' with an origin column and every row in the group comes from Reg_Id or has a blank
            ' origin.
            If msfg.TextMatrix(irow, msfg.Cols - 1) <> "1" Then
                ItemsFound = True
                If Trim(Grnlrformula_Str) <> "" Then

                    ' When a granularity formula is given, the key for this row and the column
                    ' types used for matching are worked out before the match loop.
                    ItemsFound_str = set_granularity(Grnlrformula_Str, grnlrArr, msfg, irow, grnlrArr_Ubound, 0)

                    getgrnlrcoltypes(ColTypeArr, grnlrArr, ColTypeArr, PkArr, msfg, irow, ItemsFound_str, PKStr, EndRow, grnlrArr_Ubound, PkArr_Ubound)
                End If
                ' Only the rows right after irow are scanned; the first unflagged row that fails
                ' CheckMatchedRowFound ends the scan, so a group is a run of adjacent rows, with
                ' flagged rows passed over.
                For dblheader As Integer = irow + 1 To EndRow
                    'wcheck
                    If msfg.TextMatrix(dblheader, msfg.Cols - 1) <> "1" Then
                        If CheckMatchedRowFound(grnlrArr, irow, dblheader, msfg, ColTypeArr, grnlrArr_Ubound) Then
                            rowstr = rowstr & CStr(dblheader) & ","
                            ' A PENDING row anywhere in the group wins over a reject result; after
                            ' one is seen, differing actions no longer set ItemsRejectfound.
                            If UCase(Trim(msfg.TextMatrix(dblheader, ActionCol))) = "PENDING" Then
                                ItemsPendingfound = True
                                ItemsRejectfound = False
                            End If
                            If ItemsPendingfound = False Then
                                If UCase(Trim(msfg.TextMatrix(dblheader, ActionCol))) <> UCase(Trim(msfg.TextMatrix(irow, ActionCol))) Then
                                    ItemsRejectfound = True
                                End If
                            End If
                            ' Outside reconcile mode, or with no origin column, ItemsFound is
                            ' always cleared once a match exists.
                            If reconcileRow And (Not originCol = -1) Then
                                If UCase(Trim(msfg.TextMatrix(dblheader, originCol))) <> UCase(Trim(Reg_Id)) And Trim(msfg.TextMatrix(dblheader, originCol)) <> "" Then
                                    ItemsFound = False
                                End If
                            Else
                                ItemsFound = False
                            End If
                        Else
                            Exit For
                        End If
                    End If
                Next

                ' The head row's own origin is tested the same way as the matched rows.
                If ItemsFound Then
                    If reconcileRow And (Not originCol = -1) Then
                        If UCase(Trim(msfg.TextMatrix(irow, originCol))) <> UCase(Trim(Reg_Id)) And Trim(msfg.TextMatrix(irow, originCol)) <> "" Then
                            ItemsFound = False
                        End If
                    Else
                        ItemsFound = False
                    End If
                End If
                Dim heirarchylevelflag As Boolean
                If Trim(rowstr) <> "" Then
                    ' Example: head 5 with matches 6 and 7 gives "6,7," then "5,6,7," then "5,6,7"
                    ' after the trailing comma is dropped, so strarr is ("5","6","7") and UbStrArr
                    ' is 2; index 0 is always the head row.
                    rowstr = CStr(irow) & "," & rowstr

                    rowstr = Mid(rowstr, 1, Len(rowstr) - 1)
                    strarr = Split(rowstr, ",")
                    If rowstr = "" Then
                        UbStrArr = -1
                    Else
                        UbStrArr = UBound(strarr)
                    End If


                    ' The head row's own PENDING action also sends the group down the pending
                    ' path.
                    If ItemsPendingfound = False Then
                        'wupdate
                        If UCase(Trim(msfg.TextMatrix(irow, ActionCol))) = "PENDING" Then
                            ItemsPendingfound = True
                        End If
                    End If
                    'wdelete
                    If ItemsPendingfound = True Then
                        '----------further action for ItemsPendingfound true--------
                        heirarchylevelflag = False
                        ' The group is treated as already uploaded when any row has a checksum or
                        ' uploaded value, but only when ItemsFound holds and both columns were
                        ' supplied.
                        For iter = UbStrArr To LBound(strarr) Step -1
                            If ItemsFound = True Then
                                If ChecksumCol <> -1 And UploadedCol <> -1 Then
                                    If Trim(msfg.TextMatrix(strarr(iter), ChecksumCol)) <> "" Or Trim(msfg.TextMatrix(strarr(iter), UploadedCol)) <> "" Then
                                        heirarchylevelflag = True
                                        Exit For
                                    End If
                                End If
                            End If
                        Next
                        RowOF_ItamsFound = -1
                        ' Rows are visited from the highest index down so that RemoveItem never
                        ' shifts rows still waiting in strarr; EndRow is lowered so the outer loop
                        ' bound tracks the shrinking grid.
                        For h1 = UbStrArr To LBound(strarr) Step -1
                            If heirarchylevelflag = True Then
                                If h1 = 0 Then
                                    ' A supActionCol of -1 skips the UPLOADED guard; otherwise a
                                    ' row marked UPLOADED there keeps its Action value but is
                                    ' still flagged.
                                    If supActionCol = -1 Then
                                        msfg.TextMatrix(strarr(h1), ActionCol) = deleteActionStr
                                    Else
                                        If UCase(Trim(msfg.TextMatrix(strarr(h1), supActionCol))) <> "UPLOADED" Then
                                            msfg.TextMatrix(strarr(h1), ActionCol) = deleteActionStr
                                        End If
                                    End If

                                    msfg.TextMatrix(strarr(h1), msfg.Cols - 1) = "1"
                                Else
                                    ' With ExportPRGridOnly the extra rows are kept and marked
                                    ' instead of removed, so the grid row count does not change.
                                    If Not ExportPRGridOnly Then
                                        msfg.RemoveItem(strarr(h1))
                                        EndRow = EndRow - 1 'wi
                                    Else
                                        msfg.TextMatrix(strarr(h1), ActionCol) = deleteActionStr
                                        msfg.TextMatrix(strarr(h1), msfg.Cols - 1) = "1"
                                    End If
                                End If

                            Else
                                'wpending
                                If h1 = 0 Then
                                    ' In a group with no uploaded data the head becomes PENDING
                                    ' and the duplicates are dropped or marked PENDING.
                                    msfg.TextMatrix(strarr(h1), ActionCol) = "PENDING"

                                    msfg.TextMatrix(strarr(h1), msfg.Cols - 1) = "1"
                                Else
                                    If Not ExportPRGridOnly Then
                                        msfg.RemoveItem(strarr(h1))
                                        EndRow = EndRow - 1 'wi
                                    Else
                                        msfg.TextMatrix(strarr(h1), ActionCol) = "PENDING"
                                        msfg.TextMatrix(strarr(h1), msfg.Cols - 1) = "1"
                                    End If
                                End If


                            End If
                        Next
                    Else
                        'wModify
                        If ItemsRejectfound = True Then
                            'wdeletereject
                            For h1 = UbStrArr To LBound(strarr) Step -1

                                ' Here the group holds mixed actions: rows already set to REJECT
                                ' or the delete marker are removed, and every other row is kept
                                ' and flagged.
                                If UCase(Trim(msfg.TextMatrix(strarr(h1), ActionCol))) = "REJECT" Or UCase(Trim(msfg.TextMatrix(strarr(h1), ActionCol))) = deleteActionStr Then
                                    msfg.RemoveItem(strarr(h1))
                                    EndRow = EndRow - 1 'wi
                                    ' When the head itself is removed the next row moves up into
                                    ' its index, so irow is stepped back and the increment at the
                                    ' loop end lands on that same index again.
                                    If h1 = 0 Then irow = irow - 1

                                Else
                                    ' Kept rows get a cleared Action when the group is all from
                                    ' Reg_Id or blank, and MODIFY otherwise; both writes happen
                                    ' only in reconcile mode.
                                    If ItemsFound Then
                                        If reconcileRow Then
                                            If supActionCol = -1 Then
                                                msfg.TextMatrix(strarr(h1), ActionCol) = ""
                                            Else
                                                If UCase(Trim(msfg.TextMatrix(strarr(h1), supActionCol))) <> "UPLOADED" Then
                                                    msfg.TextMatrix(strarr(h1), ActionCol) = ""
                                                End If
                                            End If

                                        End If
                                    Else
                                        If reconcileRow Then
                                            msfg.TextMatrix(strarr(h1), ActionCol) = "MODIFY"
                                        End If

                                    End If
                                    msfg.TextMatrix(strarr(h1), msfg.Cols - 1) = "1"

                                End If

                            Next
                        Else
                            'wdelete
                            heirarchylevelflag = False
                            ' All rows in this branch share one action; the uploaded test here
                            ' only counts rows whose action is REJECT.
                            For iter = UbStrArr To LBound(strarr) Step -1
                                If StrComp(Trim(msfg.TextMatrix(strarr(iter), ActionCol)), "REJECT", vbTextCompare) = 0 Then
                                    If ItemsFound = True Then
                                        If ChecksumCol <> -1 And UploadedCol <> -1 Then
                                            If Trim(msfg.TextMatrix(strarr(iter), ChecksumCol)) <> "" Or Trim(msfg.TextMatrix(strarr(iter), UploadedCol)) <> "" Then
                                                heirarchylevelflag = True
                                                Exit For
                                            End If
                                        End If
                                    End If
                                End If
                            Next
                            ' For GSTR-4 data the first row, in ascending order, whose origin
                            ' equals Reg_Id is kept instead of the head; -1 means no such row.
                            If isgstr4 Then
                                RowOF_ItamsFound = -1
                                If Not originCol = -1 Then
                                    For iter = LBound(strarr) To UbStrArr
                                        If UCase(Trim(msfg.TextMatrix(strarr(iter), originCol))) = UCase(Trim(Reg_Id)) Then
                                            ' CShort limits the stored row number to 32767; a
                                            ' larger row raises an overflow that jumps to
                                            ' PROC_ERR.
                                            RowOF_ItamsFound = CShort(strarr(iter))
                                            Exit For
                                        End If
                                    Next
                                End If
                            End If

                            ' Only REJECT or delete-marked groups are collapsed; rows left here
                            ' are not flagged, so later rows can still match them as candidates.
                            For h1 = UbStrArr To LBound(strarr) Step -1
                                If StrComp(Trim(msfg.TextMatrix(strarr(h1), ActionCol)), "REJECT", vbTextCompare) = 0 Or StrComp(Trim(msfg.TextMatrix(strarr(h1), ActionCol)), deleteActionStr, vbTextCompare) = 0 Then
                                    If heirarchylevelflag = True Then
                                        If supActionCol = -1 Then
                                            msfg.TextMatrix(strarr(h1), ActionCol) = deleteActionStr
                                        Else
                                            If UCase(Trim(msfg.TextMatrix(strarr(h1), supActionCol))) <> "UPLOADED" Then
                                                msfg.TextMatrix(strarr(h1), ActionCol) = deleteActionStr
                                            End If
                                        End If

                                    End If
                                    If isgstr4 Then
                                        ' With no origin row found, the head (h1 = 0) survives;
                                        ' otherwise only the row recorded above survives, whatever
                                        ' its index.
                                        If (RowOF_ItamsFound = -1 And h1 > 0) Or ((Not RowOF_ItamsFound = -1) And Not RowOF_ItamsFound = strarr(h1)) Then
                                            msfg.RemoveItem(strarr(h1))
                                            EndRow = EndRow - 1 'wi

                                        End If
                                    Else
                                        ' Outside GSTR-4 mode the head always survives and the
                                        ' other duplicates are removed.
                                        If h1 > 0 Then
                                            msfg.RemoveItem(strarr(h1))
                                            EndRow = EndRow - 1 'wi

                                        End If

                                    End If
                                End If
                            Next
                        End If 'delete reject only

                    End If 'modify
                Else   'changes
                    'for Rawexcel file in case of a row match this action col was clear in case of childform
                    If reconcileRow And (Not originCol = -1) And Not ActionCol = -1 And ChecksumCol <> -1 And UploadedCol <> -1 Then
                        ' A row with no duplicates that comes from Reg_Id (or has a blank origin)
                        ' and holds a checksum or uploaded value has PENDING turned into the
                        ' delete marker, unless supActionCol marks it UPLOADED.
                        If UCase(Trim(msfg.TextMatrix(irow, originCol))) = UCase(Trim(Reg_Id)) Or Trim(msfg.TextMatrix(irow, originCol)) = "" Then
                            If Not Trim(msfg.TextMatrix(irow, ChecksumCol)) = "" Or Not Trim(msfg.TextMatrix(irow, UploadedCol)) = "" Then
                                'Updating action  "DELETE"  when there is no matched  row found in IMS register
                                If Not supActionCol = -1 Then
                                    If Not UCase(Trim(msfg.TextMatrix(irow, supActionCol))) = "UPLOADED" And UCase(Trim(msfg.TextMatrix(irow, ActionCol))) = "PENDING" Then
                                        msfg.TextMatrix(irow, ActionCol) = deleteActionStr
                                    End If
                                Else
                                    If UCase(Trim(msfg.TextMatrix(irow, ActionCol))) = "PENDING" Then
                                        msfg.TextMatrix(irow, ActionCol) = deleteActionStr
                                    End If
                                End If
                                'end
                            End If
                        End If
                    End If
                End If
                ' Group flags and the row list are reset so the next head starts clean; ItemsFound
                ' is reset at the top of the loop.
                ItemsRejectfound = False
                ItemsPendingfound = False
                rowstr = ""

            End If 'End if for Msfg.TextMAfox(irow,msfg.col-1)
            irow = irow + 1
        End While
' Normal exits arrive here; an error path skips the Erase and goes straight to logging.
EndSub:
        Erase strarr
        Exit Sub
PROC_ERR:
        ' Errors are logged with the routine name; Err is not cleared and no value is returned to
        ' the caller.
        msglog(Err.Description & Space(10) & "Granularity_ActionColChanges", False, True)
    End Sub

    ''' <summary>
    ''' Returns True at the first row in StartRow..EndRow whose origin matches Reg_Id (trimmed,
    ''' case-insensitive) and whose pkcol cell is not blank.
    ''' </summary>
    Public Function CheckPRRowFound(ByVal msfg As AxwingridCAERPV1.Axwingrid, ByVal StartRow As Integer, ByVal originCol As Integer, ByVal pkcol As Integer, ByVal categorystr As String, ByVal EndRow As Integer, ByVal Reg_Id As String) As Boolean
        On Error GoTo PROC_ERR
        CheckPRRowFound = False

        ' With no origin column the answer is always False; an error also returns False after
        ' logging.
        If originCol = -1 Then Exit Function

        While StartRow <= EndRow
            If UCase(Trim(msfg.TextMatrix(StartRow, originCol))) = UCase(Trim(Reg_Id)) Then
                If Trim(msfg.TextMatrix(StartRow, pkcol)) <> "" Then
                    Return True
                End If
            End If
            StartRow = StartRow + 1
        End While
        Exit Function

PROC_ERR:
        msglog(Err.Description & Space(10) & "CheckPRRowFound", False, True)
    End Function
    ''' <summary>
    ''' Re-shows the error frame on activation and, when returnDblClkRow finds a previously handled
    ''' error row, selects that row at column 2 and replays the double-click handler so the same
    ''' error is shown again.
    ''' </summary>
    Public Sub formActivate_forErrorWindow(ByRef msfgError_warning As Object)
        On Error GoTo PROC_ERR
        Dim lastprocessedrow As Integer
        lastprocessedrow = returnDblClkRow(msfgxmlerr, msfgError_warning)
        set_error_frame(Me, Shape1)
        ' returnDblClkRow reports -1 when there is no earlier row, and then nothing is selected.
        If Not lastprocessedrow = -1 Then
            msfgxmlerr.Row = lastprocessedrow
            msfgxmlerr.Col = 2
            msfgerr_doubleclickevent(Me, msfgxmlerr)
        End If
        pictooltip.Visible = False
        lbltooltip.Visible = False
        Exit Sub
PROC_ERR:
        msglog(Err.Description & Space(10) & "formActivate_forErrorWindow", False, True)
    End Sub
    ''' <summary>
    ''' Places the error frame next to grid row row: above that row when the row sits low on the
    ''' screen, otherwise at the form's default spot. In a child window it hands the whole job to
    ''' XmlError_grd_location_set_ForChild.
    ''' </summary>
    Public Sub XmlError_grd_location_set(ByRef msfg As AxwingridCAERPV1.Axwingrid, ByVal row As Integer, ByRef col As Integer)

        On Error GoTo PROC_ERR
        Dim TopHeight As Integer
        Dim irow As Integer
        Dim IBottomHeight As Integer
        Dim bottom As Integer
        If inchildwindow = False Then
            Dim screenBounds As Rectangle = System.Windows.Forms.Screen.PrimaryScreen.Bounds
            ' Subtracted 1000 to get the bottom height of Error window from the Form's Bottom Height
            bottom = VB6.PixelsToTwipsY(screenBounds.Height) - VB6.PixelsToTwipsY(Fraerr.Height) - 1000

            ' The row's top offset is summed in twips over visible rows only, with CellHeight, the
            ' current cell's height, used for every row. Example: rows 0..3 all visible with
            ' CellHeight 240 give 960, minus 240 = 720.
            For irow = 0 To row
                If msfg.RowHeight(irow) > 0 Then
                    TopHeight = TopHeight + msfg.CellHeight
                End If
            Next irow
            TopHeight = TopHeight - msfg.CellHeight
            ' The offset is turned into a position below the toolbar by adding the grid top and
            ' subtracting the toolbar's bottom edge.
            IBottomHeight = VB6.PixelsToTwipsY(msfg.Top) + TopHeight - (VB6.PixelsToTwipsY(Toolbar1.Top) + VB6.PixelsToTwipsY(Toolbar1.Height))
        Else
            XmlError_grd_location_set_ForChild(msfg, row, col)
            Exit Sub
        End If
        ' When the row is lower than the frame could fit below it, the frame is widened to the
        ' screen width less 800 twips and its bottom edge is set at the row offset.
        If IBottomHeight > bottom And inchildwindow = False Then
            'error window to be shown on bottom of grid

            Fraerr.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width) - 800)
            Fraerr.Left = VB6.TwipsToPixelsX(2 * 100)
            Fraerr.Top = VB6.TwipsToPixelsY(IBottomHeight - VB6.PixelsToTwipsY(Fraerr.Height))

            msfgxmlerr.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Fraerr.Width) - (2 * 100))
            msfgxmlerr.Left = VB6.TwipsToPixelsX(1 * 100)

            ' Buttons are right-aligned from the frame's right edge with 100-twip gaps: Cmdbck2XML
            ' first, then CmderrValid, then CmdMinimizeButton to its left.
            Cmdbck2XML.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Fraerr.Width) - VB6.PixelsToTwipsX(Cmdbck2XML.Width) - (1 * 100))
            CmderrValid.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Cmdbck2XML.Left) - VB6.PixelsToTwipsX(CmderrValid.Width) - (1 * 100))
            CmderrValid.Top = Cmdbck2XML.Top
            CmdMinimizeButton.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(CmderrValid.Left) - VB6.PixelsToTwipsX(CmdMinimizeButton.Width) - (1 * 100))
            CmdMinimizeButton.Top = CmderrValid.Top

            ' Shape1 is stretched to fill the resized frame.
            Shape1.Left = 0
            Shape1.Width = Fraerr.Width
            Shape1.Top = 0
            Shape1.Height = Fraerr.Height


        Else
            'error window to be shown on bottom of main form
            set_error_frame(Me, Shape1)
        End If
        ' Only reached on the main-window path, since the child path exits first.
        cmdcls.Height = cmdminimize.Height
        Exit Sub
PROC_ERR:
        msglog(Err.Description & Space(10) & "XmlError_grd_location_set", False, True)
    End Sub

    ''' <summary>
    ''' Cell entry and double-click on the error grid are both handled by shared routines that take
    ''' this form and the grid.
    ''' </summary>
    Private Sub msfgxmlerr_EnterCell(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles msfgxmlerr.EnterCell
        On Error GoTo PROC_ERR
        MSFGXMLerr_EnterCellevent(Me, msfgxmlerr)
        Exit Sub
PROC_ERR:
        msglog(Err.Description & Space(10) & "MSFGXmlerr_EnterCell", False, True)
    End Sub


    Private Sub msfgxmlerr_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles msfgxmlerr.DblClick
        On Error GoTo PROC_ERR
        msfgerr_doubleclickevent(Me, msfgxmlerr)
        Exit Sub
PROC_ERR:
        msglog(Err.Description & Space(10) & "MSFGXmlerr_DblClick", False, True)
    End Sub

    ''' <summary>
    ''' Hides the error frame and shows the frmerrmax restore button instead, after returning focus
    ''' to the child grid or the main grid.
    ''' </summary>
    Private Sub cmdminimize_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdminimize.Click

        On Error GoTo PROC_ERR
        If inchildwindow Then
            SetBackFocus(msfg_fbt)
        Else
            SetBackFocus(msfg1)
        End If
        Fraerr.Visible = False
        ' The restore button sits 300 twips left of Toolbar3; its top is set to 430 twips only in
        ' the main window.
        frmerrmax.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Toolbar3.Left) - VB6.PixelsToTwipsX(frmerrmax.Width) - (3 * 100))
        frmerrmax.Visible = True
        pictooltip.Visible = False
        lbltooltip.Visible = False
        lstsalaryitems_position(0, lbltooltip)
        If Not inchildwindow Then frmerrmax.Top = VB6.TwipsToPixelsY(430)
        Exit Sub
PROC_ERR:
        msglog(Err.Description & Space(10) & "cmdminimize_Click", False, True)
    End Sub
    ''' <summary>
    ''' Same as minimising except that no restore button is shown, so the frame can only come back
    ''' through other code.
    ''' </summary>
    Private Sub cmdcls_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdcls.Click

        On Error GoTo PROC_ERR
        If inchildwindow Then
            SetBackFocus(msfg_fbt)
        Else
            SetBackFocus(msfg1)
        End If
        Fraerr.Visible = False
        pictooltip.Visible = False
        lbltooltip.Visible = False
        lstsalaryitems_position(0, lbltooltip)
        Exit Sub
PROC_ERR:
        msglog(Err.Description & Space(10) & "cmdcls_Click", False, True)
    End Sub
    ''' <summary>
    ''' The frame's own minimise button reuses cmdminimize_Click.
    ''' </summary>
    Private Sub CmdMinimizeButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdMinimizeButton.Click
        On Error GoTo PROC_ERR
        cmdminimize_Click(cmdminimize, New System.EventArgs())
        Exit Sub
PROC_ERR:
        msglog(Err.Description & Space(10) & "CmdMinimizeButton_Click", False, True)
    End Sub

End Class
