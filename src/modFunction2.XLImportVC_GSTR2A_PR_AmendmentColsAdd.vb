' Reshapes the header columns of a GSTR2A_PR sheet around its ORIGIN column, but only when the
' assessment year's first part is 2021 and the period is annual. If both the amendment-type and
' amendment-month columns exist, they are removed. If no ITC Availability column exists, five ITC
' columns are inserted before ORIGIN, REMARKS is moved beside them, and a Mismatch Reason column
' is added after ORIGIN. The column indexes passed by reference are shifted to match, and INTER
' cell F1 is updated.
Partial Module modFunction2
    Public Sub XLImportVC_GSTR2A_PR_AmendmentColsAdd(ByRef xlSH As Object, ByRef xlStartRow As Integer, ByRef xldataEntrylastcol As Integer, ByRef xlOriginInterCol As Integer)
        On Error GoTo proc_err

        Dim I As Integer
        Dim J As Integer
        Dim xlShInter
        Dim lTypeOfAmemdentCol As Integer, lOriginCol As Integer, lMonthOfAmendCol As Integer, lItcAvailCol As Integer, lRemarksCol As Integer

        xlShInter = xlSH.Parent.Worksheets("INTER")

        If filemodule.ay_First_part <> 2021 Then
            GoTo proc_Exit
        End If
        If UCase(Trim(xlSH.Cells(1, 1).value)) <> "GSTR2A_PR" Then
            GoTo proc_Exit
        End If
        If UCase(gst_get_monthname_or_annual()) <> "ANNUAL" Then
            GoTo proc_Exit
        End If


        lTypeOfAmemdentCol = -1
        lOriginCol = -1
        lMonthOfAmendCol = -1
        lItcAvailCol = -1
        lRemarksCol = -1
        ' The header row sits two rows above xlStartRow. The scan runs right to left, so when a
        ' heading repeats, the leftmost match overwrites the others; -1 means the heading was not
        ' found.
        For I = xldataEntrylastcol To 1 Step -1

            If UCase(Trim(xlSH.Cells(xlStartRow - 2, I).value)) = "TYPE OF AMENDMENT" Then
                lTypeOfAmemdentCol = I
            ElseIf UCase(Trim(xlSH.Cells(xlStartRow - 2, I).value)) = "ORIGIN" Then
                lOriginCol = I
            ElseIf UCase(Trim(xlSH.Cells(xlStartRow - 2, I).value)) = "MONTH OF AMENDMENT, IF AMENDED" Then
                lMonthOfAmendCol = I
            ElseIf UCase(Trim(xlSH.Cells(xlStartRow - 2, I).value)) = "ITC AVAILABILITY" Then
                lItcAvailCol = I
            ElseIf UCase(Trim(xlSH.Cells(xlStartRow - 2, I).value)) = "REMARKS" Then
                lRemarksCol = I
            End If
        Next
        If lOriginCol = -1 Then
            GoTo proc_Exit
        End If

        ' The higher index is deleted first so the lower index still names the intended column.
        ' Shifting ORIGIN and REMARKS by two takes both deleted columns to be left of them.
        If lTypeOfAmemdentCol <> -1 And lMonthOfAmendCol <> -1 Then
            xlSH.columns(Math.Max(lTypeOfAmemdentCol, lMonthOfAmendCol)).delete()
            xlSH.columns(Math.Min(lTypeOfAmemdentCol, lMonthOfAmendCol)).delete()
            lOriginCol = lOriginCol - 2
            If lRemarksCol <> -1 Then lRemarksCol = lRemarksCol - 2
            xldataEntrylastcol = xldataEntrylastcol - 2
            If xlOriginInterCol <> -1 Then xlOriginInterCol = xlOriginInterCol - 2
        End If

        If lItcAvailCol = -1 Then
            ' Each insert at lOriginCol pushes the previous heading right. With ORIGIN at 10,
            ' columns 10 to 14 become ITC Availability through Cess ITC, and ORIGIN ends at 15.
            xlSH.columns(lOriginCol).Insert()
            xlSH.Cells(xlStartRow - 2, lOriginCol) = "Cess ITC"

            xlSH.columns(lOriginCol).Insert()
            xlSH.Cells(xlStartRow - 2, lOriginCol) = "State Tax ITC"

            xlSH.columns(lOriginCol).Insert()
            xlSH.Cells(xlStartRow - 2, lOriginCol) = "Central Tax ITC"

            xlSH.columns(lOriginCol).Insert()
            xlSH.Cells(xlStartRow - 2, lOriginCol) = "IGST ITC"

            xlSH.columns(lOriginCol).Insert()
            xlSH.Cells(xlStartRow - 2, lOriginCol) = "ITC Availability"
            lOriginCol = lOriginCol + 5

            If lRemarksCol <> -1 Then
                lRemarksCol = lRemarksCol + 5
                ' Inserting the cut REMARKS at ORIGIN's index places it just before ORIGIN, so
                ' ORIGIN moves one right and REMARKS takes ORIGIN's old index.
                xlSH.columns(lRemarksCol).cut() : xlSH.columns(lOriginCol).Insert()
                J = lOriginCol : lOriginCol = lOriginCol + 1 : lRemarksCol = J
            End If

            xlSH.columns(lOriginCol + 1).Insert()
            xlSH.Cells(xlStartRow - 2, lOriginCol + 1) = "Mismatch Reason"

            ' Six columns are added: five ITC columns plus Mismatch Reason. Moving REMARKS adds
            ' none.
            xldataEntrylastcol = xldataEntrylastcol + 6
            If xlOriginInterCol <> -1 Then xlOriginInterCol = xlOriginInterCol + 6

            With xlSH.Parent.Worksheets("INTER")
                .Cells(1, 6).value = GetOrSetArgValue(.Cells(1, 6).value, "#" & UCase(xlSH.Cells(1, 1).value) & "$", "|", "", True, "1253")
            End With
        End If
proc_Exit:
        Exit Sub
proc_err:
        ' The error is logged and the routine exits without raising it, so any by-ref indexes
        ' changed before the failure stay changed.
        msglog(Err.Description & Space(10) & "XLImportVC_GSTR2A_PR_AmendmentColsAddf", False, True)
        GoTo proc_Exit
    End Sub

End Module
