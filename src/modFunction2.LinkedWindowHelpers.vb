Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports Microsoft.VisualBasic.FileIO

Partial Module modFunction2

    ''' <summary>
    ''' Splits Searchindex around position emppos into the text before it and the text from two
    ''' characters after it; for example, "ab#-cd" with emppos 3 gives "ab" and "cd". It then looks
    ''' for a grid row whose column 14, split at the same position, gives both parts.
    ''' </summary>
    Private Function Get_SearchSourceCategory(ByRef emppos As Integer, ByRef Searchindex As String, ByRef lopStartRow As Integer) As String
        On Error GoTo ErrHand
        Dim Effectedrowindex As Integer
        Dim Cat3rdLevelRoot As String, Cat3rdLevel As String
        Dim sourceCate3Name As String, sourceCate3Level As String
        Dim mydelimiterPos As Integer

        ' The result stays at -1 when no row matches or an error occurs.
        Get_SearchSourceCategory = -1
        Cat3rdLevelRoot = Mid(Searchindex, 1, emppos - 1)
        Cat3rdLevel = Mid(Searchindex, emppos + 2)
        For Effectedrowindex = lopStartRow To frmmain.msfg1.Rows - 1
            ' Only rows whose column 19 contains a backslash are compared.
            mydelimiterPos = InStr(1, frmmain.msfg1.TextMatrix(Effectedrowindex, 19), "\", CompareMethod.Binary)
            If mydelimiterPos > 0 Then
                sourceCate3Name = Mid(frmmain.msfg1.TextMatrix(Effectedrowindex, 14), 1, emppos - 1)
                sourceCate3Level = Mid(frmmain.msfg1.TextMatrix(Effectedrowindex, 14), emppos + 2)
                If sourceCate3Name = Cat3rdLevelRoot And Cat3rdLevel = sourceCate3Level Then
                    Get_SearchSourceCategory = frmmain.msfg1.TextMatrix(Effectedrowindex, 14)
                    ' Passes the matched row back through the ByRef argument so a caller can
                    ' resume the search from there.
                    lopStartRow = Effectedrowindex
                    Exit Function
                End If
            End If
        Next
        Exit Function
ErrHand:
        msglog(Err.Description & Space(10) & "Get_SearchSourceCategory", False, True)
    End Function

    Friend Sub clearLinkedwindowDetails()
        On Error GoTo ErrHand

        ' Resets the open flag before the grid is emptied; Rows = 0 removes the rows that Clear
        ' leaves in place.
        LinkedwindowOpen = 0
        MDIItax.MsfgLinkedwindow.Clear()
        MDIItax.MsfgLinkedwindow.Rows = 0
        HidelinkedSTFrame(frmmain.fraprogress, frmmain.ProgressBar2, frmmain.Label4, frmmain._Label2_2)
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "clearLinkedwindowDetails", False, True)
    End Sub


    Private Sub ScollTofocusedRow(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef Rownum As Integer, ByRef colnum As Integer, Optional ByRef Check_after4row_visible As Boolean = True, Optional ByRef Setrowselcolsel As Boolean = False)
        On Error GoTo ErrHand
        Dim actualtoprow As Integer, searchPointer As Integer, newfocusedrow As Integer
        Dim Rcount As Integer

        ' Setting Row and Col selects the target cell before any look-ahead.
        msfg1.Row = Rownum
        msfg1.Col = colnum

        If Setrowselcolsel = True Then
            rowsel = msfg1.Row : colsel = msfg1.Col
        End If

        actualtoprow = msfg1.CellTop
        If Check_after4row_visible Then
            Rcount = 1 : newfocusedrow = -1
            ' Walks up to four following rows with non-zero height, skipping zero-height rows. It
            ' records the last of those rows that is not currently visible.
            For searchPointer = Rownum + 1 To msfg1.Rows - 1
                If msfg1.RowHeight(searchPointer) > 0 Then
                    If Not msfg1.RowIsVisible(searchPointer) Then
                        newfocusedrow = searchPointer
                    End If

                    If Rcount = 4 Then
                        Exit For
                    Else
                        Rcount = Rcount + 1
                    End If

                End If

            Next
            If Not newfocusedrow = -1 Then
                ' Selects that unseen row briefly to read its CellTop, then puts Row back on
                ' Rownum.
                msfg1.Row = newfocusedrow
                actualtoprow = msfg1.CellTop
                msfg1.Row = Rownum
                If Setrowselcolsel = True Then
                    rowsel = msfg1.Row
                End If


            End If
        End If
        ' Gives the grid input focus whether or not the look-ahead ran.
        msfg1.Focus()
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "ScollTofocusedRow", False, True)
    End Sub

End Module
