' Groups grid rows that share a client and prep type under one inserted header row, and tells
' whether the current import mode is a converter import. The grouping method rewrites the passed
' grid in place, inserting, editing and removing rows as it goes. Errors in either routine are
' logged through msglog, tagged with the routine's name, instead of being raised.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

Partial Friend Class frmblankforms
	Inherits System.Windows.Forms.Form

    Sub Mainimport_slectlistandimportGrid(ByRef MSFGDetails As Object, ByVal ValCol As Integer)
        On Error GoTo ErrHand
        Dim Flag As Byte
        Dim i As Integer
        Dim j As Integer
        Dim LastRow As Integer
        Dim getFormType As String
        Dim k As Integer
        ' LastRow is the most recent inserted header row and i is the original row under it.
        ' LastRow of -1 means no group has been started yet.
        LastRow = -1
        k = 0
        i = -1
        ' Rows is read again on every pass, because the loop inserts and removes rows.
        Do While k <= MSFGDetails.Rows - 1
            Dim AClientTaxId As String = MSFGDetails.TextMatrix(k, ValCol)

            If Trim(AClientTaxId) <> "" Then

                Dim AFormType As String = MSFGDetails.TextMatrix(k, 5)
                Dim AEDESC As String = MSFGDetails.TextMatrix(k, 6)

                ' Only rows with a form type in column 5 and no description in column 6 are
                ' grouped; dashes alone count as blank.
                If Replace(Trim(AFormType), "-", "") <> "" And Replace(Trim(AEDESC), "-", "") = "" Then
                    If LastRow = -1 Then
                        Flag = 0
                    Else
                        Dim ClientID As Boolean = UCase(Trim(MSFGDetails.TextMatrix(LastRow, 2))) = UCase(Trim(MSFGDetails.TextMatrix(k, 2)))
                        Dim PrepType As Boolean = UCase(Trim(MSFGDetails.TextMatrix(LastRow, 3))) = UCase(Trim(MSFGDetails.TextMatrix(k, 3)))
                        If ClientID And PrepType Then
                            Flag = 1
                        Else
                            Flag = 0
                        End If
                    End If
                    getFormType = ""
                    If Flag = 0 Then
                        MSFGDetails.Rows = MSFGDetails.Rows + 1
                        For j = 0 To MSFGDetails.Cols - 1
                            If j = 5 Or j = 6 Or j = 7 Or j = 8 Or j = 10 Then
                                MSFGDetails.TextMatrix(MSFGDetails.Rows - 1, j) = ""
                            Else
                                MSFGDetails.TextMatrix(MSFGDetails.Rows - 1, j) = MSFGDetails.TextMatrix(k, j)
                            End If
                        Next j
                        ' Moving the appended copy to index k puts the header above the original
                        ' row, which shifts down to k+1.
                        MSFGDetails.RowPosition(MSFGDetails.Rows - 1) = k
                        LastRow = k
                        i = k + 1
                        ' Advancing k here, plus the step at the end of the loop, skips the
                        ' original row that was just paired with the header.
                        k = k + 1
                        MSFGDetails.TextMatrix(LastRow, ValCol) = MSFGDetails.TextMatrix(i, 5)
                        MSFGDetails.TextMatrix(i, 3) = MSFGDetails.TextMatrix(i, 10)
                        MSFGDetails.TextMatrix(i, 5) = ""
                        MSFGDetails.TextMatrix(i, 10) = ""
                        MSFGDetails.TextMatrix(i, 12) = MSFGDetails.TextMatrix(LastRow, 0)
                        MSFGDetails.TextMatrix(i, 0) = MSFGDetails.TextMatrix(LastRow, 0) & "SUB"
                    Else
                        ' For example, if rows for client X with prep type P have forms 1040 and
                        ' then 1120, the header's column ValCol ends as "1040^1120". The later row
                        ' is then folded in and deleted.
                        MSFGDetails.TextMatrix(LastRow, ValCol) = MSFGDetails.TextMatrix(LastRow, ValCol) & "^" & MSFGDetails.TextMatrix(k, 5)
                        MSFGDetails.TextMatrix(i, ValCol) = MSFGDetails.TextMatrix(i, ValCol) & "^" & MSFGDetails.TextMatrix(k, ValCol)
                        MSFGDetails.RemoveItem(k)
                        ' This undoes the step at the end of the loop, so the row that moves up
                        ' into index k is checked next.
                        k = k - 1
                    End If
                End If
            End If

            k = k + 1
        Loop
        Exit Sub
ErrHand:
        Call msglog(Err.Description & Space(10) & "Mainimport_slectlistandimportGrid", False, True)
    End Sub

    Function IsConvertorImport() As Boolean
        On Error GoTo ErrHand
        ' Any other importall value leaves the default result of False.
        If filemodule.importall = 1 Or filemodule.importall = 6 Or filemodule.importall = 7 Or filemodule.importall = 15 Then
            IsConvertorImport = True
        End If
        Exit Function
ErrHand:
        Call msglog(Err.Description & Space(10) & "IsConvertorImport", False, True)
    End Function
End Class
