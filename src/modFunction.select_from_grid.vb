Option Strict Off
Option Explicit On
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Module modFunction

    Public Function select_from_grid(ByRef msfg As AxwingridCAERPV1.Axwingrid, ByVal row As Integer, ByRef lst As Object, ByRef catogaorey As String, Optional ByRef repeatList As Integer = 0, Optional ByRef ColNumAppnd As String = "", Optional ByVal frm As Object = Nothing) As Boolean
        On Error GoTo ErrHandler
        Dim i As Integer
        Dim itemIndex As Integer
        Dim Var_desc As String
        Dim res As Integer, res2 As String
        Dim special_grid_string_value As String = ""
        Dim boolreplacespecialstring As Boolean = False
        Dim specialColumnSeparation As Boolean = False
        Dim sortedListbox As Boolean
        Dim boolAutoSkip As Boolean


        res = False
        'If cell value is zero then cell category will be used otherwise cell value will be used.
        res2 = ""
        special_grid_string_value = ""
        boolreplacespecialstring = False
        boolAutoSkip = True
        ' A "0" in column 9 means the category comes from column 14 instead, and because
        ' catogaorey is ByRef the caller also sees the replaced value.
        If msfg.TextMatrix(row, 9) = "0" Then
            catogaorey = msfg.TextMatrix(row, 14)
            boolreplacespecialstring = True
        End If
        If InStr(1, msfg.TextMatrix(row, 27), "$%JL$%", CompareMethod.Text) > 0 Then
            special_grid_string_value = getSpaceColSpecialStringValues(msfg.TextMatrix(row, 27), "JL", 0)
            specialColumnSeparation = True
        End If

        If boolreplacespecialstring = True Then
            If specialColumnSeparation = False Then
                ' Unless the next row has the same category or the list is still empty, the
                ' function returns False here and leaves the list unchanged.
                If msfg.TextMatrix(row + 1, 14) = catogaorey Or lst.Items.Count = 0 Then
                    'Nothing to do
                Else
                    Exit Function
                End If
            End If
            ' Sorting is switched off around the insert so "[Select All]" stays at index 0, and
            ' avoidlist_sort_flag is set while it is off.
            sortedListbox = lst.sorted
            If (sortedListbox) Then lst.sorted = False
            'to avoid the autoSort
            If (sortedListbox) Then avoidlist_sort_flag = True
            lst.Items.Insert(0, "[Select All]")
            'to avoid the autoSort
            If (sortedListbox) Then lst.sorted = True
            If (sortedListbox) Then avoidlist_sort_flag = False

            row = searchforcategory(msfg, catogaorey, 0, 0, "")
            ' The Tag holds the first grid row of the category, found from row 0.
            lst.Tag = row
        Else
            lst.Items.Clear()
            lst.ResetText()
            lst.Items.Add("[Select All]")
            lst.Items.Add("[Select None]")

        End If

        If boolreplacespecialstring = True Then
            ' The search starts at index 1 so the "[Select All]" entry at index 0 is never
            ' removed.
            i = 1
            If repeatList = 1 Then 'do here stuff related to auto skipping of checked list items in groups.
                ' Only a contiguous block of rows with the same category is read; the first
                ' different row ends the loop.
                Do While row < msfg.Rows AndAlso msfg.TextMatrix(row, 14) = catogaorey
                    If Trim(msfg.TextMatrix(row, 1)) <> "" Then
                        res = InStr(1, msfg.TextMatrix(row, 1), ":")
                        If res > 0 Then
                            ' Text before the first colon is compared, trimmed and uppercased, so
                            ' "Rent: monthly" matches a list entry " rent ". Only the first match
                            ' is removed for each row.
                            Var_desc = UCase(Trim(Mid(msfg.TextMatrix(row, 1), 1, res - 1)))
                        Else
                            Var_desc = UCase(Trim(msfg.TextMatrix(row, 1)))
                        End If

                        For itemIndex = i To lst.Items.Count - 1
                            If UCase(Trim(lst.items(itemIndex))) = Var_desc Then
                                lst.items.RemoveAt(itemIndex)
                                Exit For
                            End If
                        Next
                    End If

                    row = row + 1
                Loop
            End If

            'MODIFIED TO GIVE OPTION TO APPEND ADDITIONAL COLUMN WHEN CALLED FROM clscategory.clsmethods.addcatitems

        Else

            If ColNumAppnd <> "" Then

                ' ColNumAppnd holds a separator, then "û", then a column number; " - û5" gives the
                ' separator " - " and column "5", and the caller's string is cut down to "5".
                ' Without "û" the separator is one space.
                If InStr(1, ColNumAppnd, "û") <> 0 Then
                    res2 = Mid(ColNumAppnd, 1, InStr(1, ColNumAppnd, "û") - 1)
                    ColNumAppnd = Mid(ColNumAppnd, InStr(1, ColNumAppnd, "û") + 1)
                Else
                    res2 = " "
                End If

            End If
            Do While row < msfg.Rows AndAlso msfg.TextMatrix(row, 14) = catogaorey
                If Trim(msfg.TextMatrix(row, 1)) <> "" Then
                    i = InStr(1, msfg.TextMatrix(row, 1), ":")
                    If UCase(Trim(CType(lst.FindForm(), Object).Name)) = "FRMSAL1" Then
                        ' in ASPIEE, since the category for State is shown as ST-State, these items start with special tag $%ST$%
                        ' if category is not @end or @separater. Spliting all items upto the first colon in one of the columns
                        ' is not applicable in this case. Alterantely, in case of these kind of tags, the user should ask the
                        ' system to show the items using this tag in groups, which will start displaying the items till the @end or 
                        ' @separater or some other tags (includignthis one too)
                        i = 0
                    End If
                    If i > 0 Then

                        ' From year 2017 on, entries are trimmed.
                        If ay_First_part >= 2017 Then
                            lst.Items.Add(Trim(Mid(msfg.TextMatrix(row, 1), 1, i - 1)))
                        Else
                            lst.Items.Add(Mid(msfg.TextMatrix(row, 1), 1, i - 1))
                        End If
                    Else
                        If ColNumAppnd <> "" Then
                            If ay_First_part >= 2017 Then
                                lst.Items.Add(Trim(msfg.TextMatrix(row, 1) & res2 & msfg.TextMatrix(row, Val(ColNumAppnd))))
                            Else
                                lst.Items.Add(msfg.TextMatrix(row, 1) & res2 & msfg.TextMatrix(row, Val(ColNumAppnd)))
                            End If

                        Else
                            If ay_First_part >= 2017 Then
                                lst.Items.Add(Trim(msfg.TextMatrix(row, 1)))
                            Else
                                lst.Items.Add(msfg.TextMatrix(row, 1))
                            End If

                        End If
                    End If                  

                    ' For checked lists the entry index is mapped to its grid row in
                    ' frm.CHKListbox, so frm must be given; any old key is removed first so it
                    ' holds only the latest row.
                    If UCase(TypeName(lst)) = "CHECKEDLISTBOX" Or UCase(TypeName(lst)) = "WINCHECKEDLISTBOX" Then                        
                        If (CType(frm, Object).CHKListbox.containskey(lst.Items.Count - 1) = True) Then
                            CType(frm, Object).CHKListbox.remove(lst.Items.Count - 1)
                        End If
                        CType(frm, Object).CHKListbox.Add(lst.Items.Count - 1, row)
                    Else
                        VB6.SetItemData(lst, lst.Items.Count - 1, row)
                    End If

                    ' A "1" in column 7 marks the row as already chosen.
                    If Trim(msfg.TextMatrix(row, 7)) = "1" Then
                        If UCase(TypeName(lst)) = "LISTBOX" Or UCase(TypeName(lst)) = "WINLISTBOX" Then
                            lst.SetSelected(lst.Items.Count - 1, True)
                        Else
                            lst.setitemchecked(lst.Items.Count - 1, True)
                        End If
                    End If
                End If

                row = row + 1
            Loop
        End If
        'The below line set the value in the hidden field of checkedlistbox
        '                    this enable preparing the selected items list from the global list
        '                    AND  enable listing all selected records from each category seperately in field recall
        If specialColumnSeparation = True Then
            If UCase(TypeName(lst)) = "CHECKEDLISTBOX" Or UCase(TypeName(lst)) = "WINCHECKEDLISTBOX" Then
                set_checked_items(special_grid_string_value, msfg.TextMatrix(msfg.Row, msfg.Col), lst)
            End If
        End If

        lst.SelectedIndex = 0
        If boolreplacespecialstring = False Then
            lst.Tag = rowsel
        End If

        lst.Font = VB6.FontChangeName(lst.Font, "Arial")
        lst.Font = VB6.FontChangeSize(lst.Font, "9")

        ' At 96 DPI, 300 twips is 20 pixels, so 5 entries give 100 pixels; from 15 entries on, the
        ' height stays at 4000 twips.
        If lst.Items.Count < 2 Then
            lst.Height = VB6.TwipsToPixelsY(700)
        ElseIf lst.Items.Count < 9 Then
            lst.Height = lst.Items.Count * VB6.TwipsToPixelsY(300)
        ElseIf lst.Items.Count < 15 Then
            lst.Height = lst.Items.Count * VB6.TwipsToPixelsY(270)
        Else
            lst.Height = VB6.TwipsToPixelsY(4000)
        End If


        select_from_grid = True
        Exit Function
' The error is logged, and the function returns False.
ErrHandler:
        Call msglog(Err.Description & Space(10) & "select_from_grid", False, True)
    End Function

  
End Module
