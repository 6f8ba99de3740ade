' Decides whether a subwindow grid's formulas need recalculating for a versioned row, then either
' recalculates them at once or queues that grid for later. A version check against the grid's
' current subwindow version can reject the call with False. When CallSWProcessFormula is True, the
' main-grid selection globals are swapped to the target row, processformula runs on the matching
' rows, and the globals are then restored. Otherwise a "frmarr,winname?rwmain#column" entry is
' appended to pending_process, with proID tracking the last used slot, unless that grid is already
' queued.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Module modFunction

    Private Function VC_SW_ProcessFormulaAddtoArray(ByVal Vc_RowVersion As String, ByVal indexval As String, ByVal frmarr As Integer, ByVal rwmain As Integer, ByVal winname As String, ByRef pending_process() As String, ByRef proID As Integer, ByRef VersionCon_FileSave As Byte, Optional ByVal AvoidVersioncheck As Boolean = False, Optional ByRef CallSWProcessFormula As Boolean = False) As Boolean
        On Error GoTo ErrHand
        Dim frmOPtype As Byte
        Dim rwsm, clsm, colInx As Short
        Dim rs As Integer
        Dim rwsmain, clsmain, rw As Integer
        Dim tmpversion As String
        ' The versions are compared as strings, not numbers; an empty grid version skips the check
        ' entirely.
        If AvoidVersioncheck = False Then
            tmpversion = GetSubwindowversion(frmmain.MSFGsw(frmarr))
            If tmpversion <> "" Then
                If Not tmpversion > Vc_RowVersion Then
                    VC_SW_ProcessFormulaAddtoArray = False
                    Exit Function
                End If
            End If
        End If
        VC_SW_ProcessFormulaAddtoArray = True
        If CallSWProcessFormula = True Then

            ' The saved selection must be put back at the end and in the error handler, because
            ' other code reads these shared globals.
            rwsmain = rowselmain
            clsmain = colselmain
            rowselmain = rwmain
            ' Column 11 of the main row holds a comma list, and its last item gives the column, so
            ' "a,b,7" gives 7.
            colselmain = CInt(Val(Mid(frmmain.msfg1.TextMatrix(rowselmain, 11), InStrRev(frmmain.msfg1.TextMatrix(rowselmain, 11), ",") + 1)))
            If InStr(indexval, "*") = 0 Then
                rw = searchforindex(frmmain.MSFGsw(frmarr), indexval, 0, 0, False)
                rowsel = rw
                VersionCon_FileSave = 1
                processformula(frmmain.MSFGsw(frmarr), rowsel, False, False, False, False, False, False, , 0)
            Else
                rw = searchforcategory(frmmain.MSFGsw(frmarr), indexval)
                If rw <> 0 Then
                    ' The loop goes on while the row below still carries this category in column
                    ' 14, so the last row of the category is not recalculated.
                    Do While rw + 1 < frmmain.MSFGsw(frmarr).Rows AndAlso frmmain.MSFGsw(frmarr).TextMatrix(rw + 1, 14) = indexval
                        VersionCon_FileSave = 1
                        rowsel = rw
                        processformula(frmmain.MSFGsw(frmarr), rowsel, False, False, False, False, False, False, , 0)
                        rw = rw + 1
                    Loop
                End If
            End If
            ' Restoring here leaves the caller's main selection unchanged after recalculation.
            rowselmain = rwsmain
            colselmain = clsmain
        Else
            ' A "*" in indexval marks a category, and it is queued only when searchforcategory
            ' finds it; a plain index is always queued.
            If InStr(indexval, "*") > 0 Then
                If searchforcategory(frmmain.MSFGsw(frmarr), indexval, 0, 1) > 0 Then
                    frmOPtype = 1
                End If
            Else
                frmOPtype = 1
            End If
            If frmOPtype = 1 Then
                colInx = Mid(frmmain.msfg1.TextMatrix(rwmain, 11), InStrRev(frmmain.msfg1.TextMatrix(rwmain, 11), ",") + 1)
                Dim duplicate As Integer
                duplicate = 0
                ' Entries start at slot 1, and a grid counts as queued when the number before its
                ' first comma equals frmarr.
                If proID > 0 Then
                    For rs = 1 To proID
                        If Val(Mid(pending_process(rs), 1, InStr(1, pending_process(rs), ",") - 1)) = Val(CStr(frmarr)) Then
                            duplicate = 1
                            Exit For
                        End If
                    Next
                End If
                If duplicate = 0 Then
                    proID = proID + 1
                    ReDim Preserve pending_process(proID)
                    ' For example, frmarr 3, winname "W", rwmain 5 and column 7 give "3,W?5#7".
                    pending_process(proID) = frmarr & "," & winname & "?" & rwmain & "#" & colInx
                End If
            End If
        End If
        Exit Function
ErrHand:
        msglog(Err.Description + Space(10) + "VC_SW_ProcessFormulaAddtoArray", False, True)
        ' The selection was saved only after the result became True, so it is restored only in
        ' that case.
        If CallSWProcessFormula = True AndAlso VC_SW_ProcessFormulaAddtoArray = True Then
            rowselmain = rwsmain
            colselmain = clsmain
        End If
    End Function
End Module
