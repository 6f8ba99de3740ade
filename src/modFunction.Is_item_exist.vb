' Reports whether an item already appears among the list rows of the grid block below fixrow.
' Item, the optional alias and each row's cell in column col are cut to the text before a colon or
' double space and upper-cased before comparison. Only consecutive rows whose column 14 equals the
' category are scanned. The category is read from the row after fixrow when none is given, and
' written back through the ByRef argument.
Partial Module modFunction
    Public Function Is_item_exist(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByRef fixrow As Integer, ByVal Item As String, ByVal aliasname As String, ByRef col As Integer, Optional ByRef fixcatgry As String = "") As Boolean
        On Error GoTo ER
        Dim Itm1 As String = ""
        Dim row1, i As Integer
        Dim Itm2 As String
        Dim aliasitem As String = ""

        ' Scanning begins one row below fixrow, the same row the category is read from.
        row1 = fixrow + 1
        Is_item_exist = False

        'Text Matrix for sizes
        Itm1 = UCase(Item)

        'Get alias name
        If InStr(1, Itm1, ":", vbBinaryCompare) > 0 Then
            ' A colon takes precedence over a double space: "SIZE:XL  A" becomes "SIZE", and "RED
            ' 12" becomes "RED".
            Itm1 = Mid(Itm1, 1, InStr(1, Itm1, ":", vbBinaryCompare) - 1)
        Else
            If InStr(1, Itm1, Space(2), vbBinaryCompare) > 0 Then
                Itm1 = Mid(Itm1, 1, InStr(1, Itm1, Space(2), vbBinaryCompare) - 1)
            End If
        End If

        ''Get Alias name
        If Trim(aliasname) <> "-" And Trim(aliasname) <> "" Then
            aliasitem = UCase(aliasname)
            If InStr(1, aliasitem, ":", vbBinaryCompare) > 0 Then
                aliasitem = Mid(aliasitem, 1, InStr(1, aliasitem, ":", vbBinaryCompare) - 1)
            Else
                If InStr(1, aliasitem, Space(2), vbBinaryCompare) > 0 Then
                    aliasitem = Mid(aliasitem, 1, InStr(1, aliasitem, Space(2), vbBinaryCompare) - 1)
                End If
            End If
        End If

        'check all item matrix
        If fixcatgry = "" Then
            fixcatgry = msfg1.TextMatrix(fixrow + 1, 14)
        End If

        ' Scans down from the row after fixrow and stops at the first row whose column 14 differs
        ' from the category, or at the end of the grid.
        Do While row1 < msfg1.Rows AndAlso fixcatgry = msfg1.TextMatrix(row1, 14)
            ' Rows not marked "LIST" are skipped but do not end the scan.
            If UCase(Trim(DefaultListCheck(msfg1, row1, col, 0))) = "LIST" Then
                Itm2 = UCase(msfg1.TextMatrix(row1, col))
                'Get Alias name
                If InStr(1, Itm2, ":", vbBinaryCompare) > 0 Then
                    Itm2 = Mid(Itm2, 1, InStr(1, Itm2, ":", vbBinaryCompare) - 1)
                Else
                    If InStr(1, Itm2, Space(2), vbBinaryCompare) > 0 Then
                        Itm2 = Mid(Itm2, 1, InStr(1, Itm2, Space(2), vbBinaryCompare) - 1)
                    End If
                End If

                If Trim(Itm2) = Trim(Itm1) Then
                    Return True
                End If
                If aliasitem <> "" Then
                    If Trim(Itm2) = Trim(aliasitem) Then
                        Return True
                    End If
                End If
            End If
            row1 = row1 + 1
        Loop

        Exit Function
ER:
        ' After logging, the function returns the False set earlier.
        Call msglog(Err.Description & Space(10) & "Is_item_exist", False, True)
    End Function

End Module
