' Reorders rows of a trial-balance grid whose index in column 11 begins with 3 or 4.
' LiquidFromIllquid first calls ReverseRowsTB on the rows whose index is exactly "3" and exactly
' "4". It then calls it on each 3/4 row whose column 22 matches sCurrasstResName or
' sCurrLiabResName, at one level deeper than that row. ReverseRowsTB repeatedly passes the next
' unmoved child at that level to MoveToGivenRow and rescans. A pipe-delimited list of moved
' indexes tells it when to stop.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class frmTB
	Inherits System.Windows.Forms.Form

	Private Sub LiquidFromIllquid(ByRef MsfgTBGrid As AxwingridCAERPV1.Axwingrid)
		On Error GoTo ERR_GRID
		
        Dim lValFIlter As String = ""
		Dim sIndicatorVal As String
        Dim lVal As Integer
		Dim lCnt As Integer

        ' Pass 0 handles the top-level "3" rows and pass 1 the top-level "4" rows; children have
        ' exactly one dot, such as "3.1".
        For lCnt = 0 To 1
            If lCnt = 0 Then
                sIndicatorVal = "A"
                lValFIlter = CStr(3)
            ElseIf lCnt = 1 Then
                sIndicatorVal = "L"
                lValFIlter = CStr(4)
            End If


            ' Data rows start at row 8, and only the first exact match is used.
            For lVal = 8 To MsfgTBGrid.Rows - 1
                If Trim(MsfgTBGrid.get_TextMatrix(lVal, 11)) = lValFIlter Then
                    ReverseRowsTB(lVal, MsfgTBGrid, lValFIlter, 1)
                    Exit For

                End If
            Next

        Next
                      
		For lVal = 8 To MsfgTBGrid.Rows - 1
            ' InStr = 1 means the index starts with 3 or 4; the first row that does not ends the
            ' scan.
            If InStr(1, MsfgTBGrid.get_TextMatrix(lVal, 11), CStr(3)) = 1 Or InStr(1, MsfgTBGrid.get_TextMatrix(lVal, 11), CStr(4)) = 1 Then
                If UCase(MsfgTBGrid.get_TextMatrix(lVal, 22)) = UCase(sCurrasstResName) Or UCase(MsfgTBGrid.get_TextMatrix(lVal, 22)) = UCase(sCurrLiabResName) Then

                    ' Child depth is this row's dot count plus one: for example "3.2" has one dot,
                    ' so its children "3.2.x" are matched at two.
                    Call ReverseRowsTB(lVal, MsfgTBGrid, CStr(MsfgTBGrid.get_TextMatrix(lVal, 11)), Len(MsfgTBGrid.get_TextMatrix(lVal, 11)) - Len(VB.Replace(MsfgTBGrid.get_TextMatrix(lVal, 11), ".", "")) + 1)

                End If
            Else
                Exit For
            End If

        Next
		Exit Sub
		
ERR_GRID: 
        Call msglog(Err.Description & Space(10) & "LiquidFromIllquid", False, True)
	End Sub
	
    ''' <summary>
    ''' DotCount selects which descendants of CurrMainIndex are moved; rows at other depths are
    ''' skipped.
    ''' </summary>
    Private Sub ReverseRowsTB(ByRef Tbrow As Integer, ByRef MsfgTBGrid As AxwingridCAERPV1.Axwingrid, ByRef CurrMainIndex As String, ByRef DotCount As Integer)
        On Error GoTo ERR_GRID
        Dim i As Integer, j As Integer, k As Integer
        Dim OldIndex As String, newIndex As String
        Dim Lotext As String
        Dim LastFoundRow As Integer

        Lotext = ""
        OldIndex = ""
        LastFoundRow = -1

        ' Scans upward so LastFoundRow is the lowest row under the prefix, bounding the later
        ' loop.
        For i = MsfgTBGrid.Rows - 1 To Tbrow + 1 Step -1

            If InStr(1, MsfgTBGrid.get_TextMatrix(i, 11), CurrMainIndex) = 1 Then

                LastFoundRow = i
                Exit For

            End If

        Next

        ' Nothing to do if there are no rows below under this prefix, or only the one directly
        ' following.
        If LastFoundRow = -1 Or Tbrow + 1 = LastFoundRow Then
            Exit Sub

        End If

        For j = Tbrow + 1 To LastFoundRow

            If InStr(1, MsfgTBGrid.get_TextMatrix(j, 11), CurrMainIndex) = 1 Then

                newIndex = MsfgTBGrid.get_TextMatrix(j, 11)

                If Len(newIndex) - Len(VB.Replace(newIndex, ".", "")) = DotCount Then
                    ' The first child moved has no previous one, so -1 is passed as the target.
                    If Lotext = "" Then
                        Lotext = Lotext & "|" & newIndex & "|"
                        Call MoveToGivenRow(MsfgTBGrid, j, Lotext, "", True, -1)
                        ' Setting j to Tbrow makes Next restart the scan at Tbrow + 1, because
                        ' moving changed row positions.
                        j = Tbrow

                    Else

                        ' k is the row of the child moved last, used as the target for this one.
                        k = FindIndexInTB(MSFgTrialBalAdj, OldIndex, "")

                        If InStr(1, Lotext, "|" & newIndex & "|") = 0 Then
                            Lotext = Lotext & "|" & newIndex & "|"
                            Call MoveToGivenRow(MsfgTBGrid, j, Lotext, "", True, k)

                            j = Tbrow

                        Else
                            ' Meeting an already-moved child first means every child has been
                            ' handled.
                            Exit For
                        End If
                    End If
                    OldIndex = newIndex
                End If
            End If
        Next

        Exit Sub

ERR_GRID:
        Call msglog(Err.Description & Space(10) & "ReverseRowsTB", False, True)
    End Sub

End Class
