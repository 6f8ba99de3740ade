' Fills the Lst_AssessDetail and Lst_CompDetail checked list boxes from the Frame, Heading,
' InterfaceName, ZeroReplace and Default_Select rows of the formula table. It also saves and
' restores the user's ticks through per-company grid columns. ListBoxLoad walks the table's
' columns, sending odd Frame numbers to Lst_AssessDetail and even ones to Lst_CompDetail. For each
' item it records, at the item's own index in ARR_AssessDetail or ARR_CompDetail, the comma-ended
' column names behind it. Both lists reserve indices 0 and 1 for [Select All] and [Select None],
' so saveMISList and SelectMISListBasedCompInfo start at index 2. saveMISList writes checked texts
' as a comma-joined string or "All", and ListBoxLoad reads the two detail columns back and passes
' them to SelectMISListBasedCompInfo to re-tick items.
Partial Friend Class frmMIS
    Inherits System.Windows.Forms.Form

    '@ Purpose -> To load values in Assessment year dependent listboxes
    Sub ListBoxLoad()
        ' Any error, such as a non-numeric Frame value reaching the Mod 2 test, jumps to
        ' Err_Handler, which logs and closes rst; items added before the error stay in the lists.
        On Error GoTo Err_Handler
        Dim SrcRegistry_Section As String, temp_str As String, i As Integer, j As Integer
        Dim flg_zero As Boolean, Assessment_Field As String, ColCount As Integer, CompCount As Integer
        Dim flg_Even_odd As Boolean
        Dim tempYear As String
        Dim year_range As Boolean
        temp_str = ""
        SrcRegistry_Section = ""
        can_pro = False
        i = 0
        ' Takes the text before the first "-", so "2024-2025" gives "2024"; with no "-" InStr
        ' returns 0, Mid gets length -1 and the error reaches Err_Handler before anything is
        ' inserted.
        tempYear = Mid(Trim(cmbAssessmentyr.Text), 1, InStr(1, Trim(cmbAssessmentyr.Text), "-", vbBinaryCompare) - 1)
        ' Indices 0 and 1 are the select rows, and the ARR arrays get matching placeholders so
        ' that from index 2 onward an array slot and a list item share an index.
        Lst_AssessDetail.Items.Insert(0, "[Select All]")
        Lst_AssessDetail.Items.Insert(1, "[Select None]")
        ReDim Preserve ARR_AssessDetail(0)
        ARR_AssessDetail(0) = "Select All"
        ReDim Preserve ARR_AssessDetail(1)
        ARR_AssessDetail(1) = "Select None"
        Lst_CompDetail.Items.Insert(0, "[Select All]")
        Lst_CompDetail.Items.Insert(1, "[Select None]")
        ReDim Preserve ARR_CompDetail(0)
        ARR_CompDetail(0) = "Select All"
        ReDim Preserve ARR_CompDetail(1)
        ARR_CompDetail(1) = "Select None"
        rst = New ADODB.Recordset
        Dim temp_grid_cell_assess_text As String
        Dim temp_grid_cell_comp_text As String
        temp_grid_cell_assess_text = ""
        temp_grid_cell_comp_text = ""
        ' Saved selections are read only when GST_Software is 0; an empty result means no saved
        ' choice, which lets the Default_Select row decide the initial ticks.
        If GST_Software = 0 Then
            Call modTB.GetCompInfoFromGrid(MDIItax.Msfg_UserInfo, "MISAssessDetailList", temp_grid_cell_assess_text, "", Nothing)
            Call modTB.GetCompInfoFromGrid(MDIItax.Msfg_UserInfo, "MISCompDetailList", temp_grid_cell_comp_text, "", Nothing)
        End If
        ' CursorLocation 3 is a client-side cursor; the marker rows are reached by Find on
        ' AssesseeKey.
        rst.CursorLocation = 3
        rst.Open("Select * from " & Formula_Tbl, conothers, 2, 3)
        rst.MoveFirst()
        ' The Frame row must be current whenever a column's Frame value is read, so every detour
        ' to another marker row ends with MoveFirst and Find back to it.
        rst.Find("AssesseeKey='Frame'")

        ColCount = 0
        CompCount = 0
        flg_zero = False
        flg_Even_odd = False
        ' Starts at field 1, skipping field 0; each column with a non-empty Frame value yields at
        ' most one item unless a heading group absorbs several columns.
        For i = 1 To rst.Fields.Count - 1

            If Not IsDBNull(rst.Fields(i).Value) Then
                If rst.Fields(i).Value <> "" Then
                    temp_str = ""
                    SrcRegistry_Section = ""
                    Assessment_Field = rst.Fields(i).Value

                    ' Logic to  add Heading

                    If InStr(UCase(Assessment_Field), "H") > 0 Then


                        ' A value containing "H" opens a heading group. Its last character is
                        ' dropped, and following columns with the same remaining value join the
                        ' group. Example: columns 3, 4 and 5 hold "1H", "1", "1" and column 6
                        ' holds "2". The group becomes "col3,col4,col5," and takes its text from
                        ' column 3 of the Heading row. j stops at 6 and i becomes 5, so the loop
                        ' resumes at column 6 and later lookups for this item read column 5.
                        Assessment_Field = Mid(Assessment_Field, 1, (Len(Assessment_Field) - 1))
                        SrcRegistry_Section = SrcRegistry_Section & rst.Fields(i).Name & ","
                        ' This Find starts from the Frame row rather than after MoveFirst, so it
                        ' searches forward from there.
                        rst.Find("AssesseeKey='Heading'")
                        temp_str = rst.Fields(i).Value
                        rst.MoveFirst()
                        rst.Find("AssesseeKey='Frame'")
                        ' A null or different Frame value ends the group; if the columns run out
                        ' instead, j ends at Fields.Count and i lands on the last field.
                        For j = i + 1 To rst.Fields.Count - 1
                            If Not IsDBNull(rst.Fields(j).Value) AndAlso Assessment_Field = rst.Fields(j).Value Then
                                SrcRegistry_Section = SrcRegistry_Section & rst.Fields(j).Name & ","
                            Else
                                Exit For
                            End If
                        Next
                        ' With i at j - 1, the loop's Next moves to j, the first column outside
                        ' the group.
                        i = j - 1
                    Else

                        'Logic to Normal Adding to Listbox

                        rst.MoveFirst()
                        ' Plain columns take their text from the InterfaceName row; if that value
                        ' is empty, temp_str and SrcRegistry_Section stay "", so the item falls
                        ' back to the column name and no array slot is written for it.
                        rst.Find("AssesseeKey='InterfaceName'")
                        If Not IsDBNull(rst.Fields(i).Value) Then
                            If Trim(rst.Fields(i).Value) <> "" Then
                                temp_str = Trim(rst.Fields(i).Value)
                                SrcRegistry_Section = rst.Fields(i).Name & ","
                            End If
                        End If
                        rst.MoveFirst()
                        rst.Find("AssesseeKey='Frame'")
                    End If

                    ' Parity picks the list: odd goes to Lst_AssessDetail and even to
                    ' Lst_CompDetail. The first item of each list is added here; later ones set
                    ' flg_zero or flg_Even_odd and are added by the matching blocks after this If,
                    ' in the same pass.
                    If Assessment_Field Mod 2 = 1 Then
                        If ColCount <> 0 Then

                            flg_zero = True
                        Else
                            rst.MoveFirst()
                            rst.Find("AssesseeKey='ZeroReplace'")
                            year_range = True
                            ' A non-empty ZeroReplace value is checked by YearRangeValied against
                            ' the starting year; a null or blank value leaves year_range True, so
                            ' the item is shown.
                            If Not (IsDBNull(rst.Fields(i).Value)) Then
                                If Trim(rst.Fields(i).Value) <> "" Then
                                    year_range = YearRangeValied(CShort(Val(tempYear)), CStr(rst.Fields(i).Value))
                                End If
                            End If
                            If year_range = True Then
                                ' Without display text the column name is used, with "__" turned
                                ' into "/" and "_" into a space, so "Tax__Rebate_Amt" shows as
                                ' "Tax/Rebate Amt".
                                Lst_AssessDetail.Items.Add(IIf(temp_str <> "", temp_str, Replace(Replace(rst.Fields(i).Name, "__", "/"), "_", " ")))
                                If GST_Software = 0 Then
                                    ' Default_Select ticks apply only when no saved selection
                                    ' exists, and only a value of "1" ticks the item just added;
                                    ' temp_str is reused here after the display text was consumed.
                                    If Trim(temp_grid_cell_assess_text) = "" Then
                                        rst.MoveFirst()
                                        rst.Find("AssesseeKey='Default_Select'")
                                        If Not IsDBNull(rst.Fields(i).Value) Then
                                            If Trim(rst.Fields(i).Value) <> "" Then
                                                temp_str = Trim(rst.Fields(i).Value)
                                                If temp_str = "1" Then
                                                    Lst_AssessDetail.SetItemChecked(Lst_AssessDetail.Items.Count - 1, True)
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                                If SrcRegistry_Section <> "" Then
                                    ' The array is grown with Preserve to the new item's index, so
                                    ' ARR_AssessDetail(k) holds the column list for item k; it
                                    ' grows only when a section string exists.
                                    ReDim Preserve ARR_AssessDetail(Lst_AssessDetail.Items.Count - 1)
                                    ARR_AssessDetail(Lst_AssessDetail.Items.Count - 1) = SrcRegistry_Section
                                End If
                            End If
                            ' Returns to the Frame row; ColCount counts odd entries handled,
                            ' passed or not, and once nonzero it routes later odd entries through
                            ' flg_zero.
                            rst.MoveFirst()
                            rst.Find("AssesseeKey='Frame'")
                            ColCount = ColCount + 1
                        End If
                        Assessment_Field = ""
                    ElseIf Assessment_Field Mod 2 = 0 Then
                        If CompCount <> 0 Then
                            flg_Even_odd = True
                        Else
                            rst.MoveFirst()
                            rst.Find("AssesseeKey='ZeroReplace'")
                            year_range = True
                            If Not (IsDBNull(rst.Fields(i).Value)) Then
                                If Trim(rst.Fields(i).Value) <> "" Then
                                    year_range = YearRangeValied(CShort(Val(tempYear)), CStr(rst.Fields(i).Value))
                                End If
                            End If
                            If year_range = True Then
                                Lst_CompDetail.Items.Add(IIf(temp_str <> "", temp_str, Replace(Replace(rst.Fields(i).Name, "__", "/"), "_", " ")))
                                If GST_Software = 0 Then
                                    If Trim(temp_grid_cell_comp_text) = "" Then
                                        rst.MoveFirst()
                                        rst.Find("AssesseeKey='Default_Select'")
                                        If Not IsDBNull(rst.Fields(i).Value) Then
                                            If Trim(rst.Fields(i).Value) <> "" Then
                                                temp_str = Trim(rst.Fields(i).Value)
                                                If temp_str = "1" Then
                                                    Lst_CompDetail.SetItemChecked(Lst_CompDetail.Items.Count - 1, True)
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                                ' Same index pairing as the odd list, here between Lst_CompDetail
                                ' and ARR_CompDetail.
                                If SrcRegistry_Section <> "" Then
                                    ReDim Preserve ARR_CompDetail(Lst_CompDetail.Items.Count - 1)
                                    ARR_CompDetail(Lst_CompDetail.Items.Count - 1) = SrcRegistry_Section
                                End If
                            End If
                            rst.MoveFirst()
                            rst.Find("AssesseeKey='Frame'")
                            ' CompCount plays the same role for even entries, routing later ones
                            ' through flg_Even_odd.
                            CompCount = CompCount + 1
                        End If
                        Assessment_Field = ""
                    End If
                End If
            End If
            ' Deferred add for the second and later odd entries; it repeats the year check,
            ' display text, default tick and array pairing, and clears the flag so each column
            ' adds at most one item.
            If flg_zero Then
                flg_zero = False
                rst.MoveFirst()
                rst.Find("AssesseeKey='ZeroReplace'")
                year_range = True
                If Not (IsDBNull(rst.Fields(i).Value)) Then
                    If Trim(rst.Fields(i).Value) <> "" Then
                        year_range = YearRangeValied(CShort(Val(tempYear)), CStr(rst.Fields(i).Value))
                    End If
                End If
                If year_range = True Then
                    Lst_AssessDetail.Items.Add(IIf(temp_str <> "", temp_str, Replace(Replace(rst.Fields(i).Name, "__", "/"), "_", " ")))
                    If GST_Software = 0 Then
                        If Trim(temp_grid_cell_assess_text) = "" Then
                            rst.MoveFirst()
                            rst.Find("AssesseeKey='Default_Select'")
                            If Not IsDBNull(rst.Fields(i).Value) Then
                                If Trim(rst.Fields(i).Value) <> "" Then
                                    temp_str = Trim(rst.Fields(i).Value)
                                    If temp_str = "1" Then
                                        Lst_AssessDetail.SetItemChecked(Lst_AssessDetail.Items.Count - 1, True)
                                    End If
                                End If
                            End If
                        End If
                    End If
                    If SrcRegistry_Section <> "" Then
                        ReDim Preserve ARR_AssessDetail(Lst_AssessDetail.Items.Count - 1)
                        ARR_AssessDetail(Lst_AssessDetail.Items.Count - 1) = SrcRegistry_Section

                    End If
                End If
                rst.MoveFirst()
                rst.Find("AssesseeKey='Frame'")
                ColCount = ColCount + 1

            End If
            ' Same deferred add for even entries into Lst_CompDetail and ARR_CompDetail.
            If flg_Even_odd Then
                flg_Even_odd = False
                rst.MoveFirst()
                rst.Find("AssesseeKey='ZeroReplace'")
                year_range = True
                If Not (IsDBNull(rst.Fields(i).Value)) Then
                    If Trim(rst.Fields(i).Value) <> "" Then
                        year_range = YearRangeValied(CShort(Val(tempYear)), CStr(rst.Fields(i).Value))
                    End If
                End If
                If year_range = True Then
                    Lst_CompDetail.Items.Add(IIf(temp_str <> "", temp_str, Replace(Replace(rst.Fields(i).Name, "__", "/"), "_", " ")))
                    If GST_Software = 0 Then
                        If Trim(temp_grid_cell_comp_text) = "" Then
                            rst.MoveFirst()
                            rst.Find("AssesseeKey='Default_Select'")
                            If Not IsDBNull(rst.Fields(i).Value) Then
                                If Trim(rst.Fields(i).Value) <> "" Then
                                    temp_str = Trim(rst.Fields(i).Value)
                                    If temp_str = "1" Then
                                        Lst_CompDetail.SetItemChecked(Lst_CompDetail.Items.Count - 1, True)
                                    End If
                                End If
                            End If
                        End If
                    End If
                    If SrcRegistry_Section <> "" Then
                        ReDim Preserve ARR_CompDetail(Lst_CompDetail.Items.Count - 1)
                        ARR_CompDetail(Lst_CompDetail.Items.Count - 1) = SrcRegistry_Section

                    End If
                End If

                rst.MoveFirst()
                rst.Find("AssesseeKey='Frame'")
                CompCount = CompCount + 1
            End If

        Next
        ' Saved selections are applied only after both lists are complete, because matching uses
        ' the finished item texts; each list's Leave handler then runs once as if focus had left
        ' it.
        If GST_Software = 0 Then
            If Trim(temp_grid_cell_comp_text) <> "" Then
                Call SelectMISListBasedCompInfo(temp_grid_cell_comp_text, Lst_CompDetail)
            End If
            If Trim(temp_grid_cell_assess_text) <> "" Then
                Call SelectMISListBasedCompInfo(temp_grid_cell_assess_text, Lst_AssessDetail)
            End If
            Call Lst_CompDetail_Leave(Lst_CompDetail, New System.EventArgs())
            Call Lst_AssessDetail_Leave(Lst_AssessDetail, New System.EventArgs())
        End If

        ' With GST_Software 1 nothing is read from the grid, and each list gets only its [Select
        ' All] row ticked.
        If GST_Software = 1 Then
            Lst_AssessDetail.SetItemChecked(0, True)
            Lst_CompDetail.SetItemChecked(0, True)
        End If

        ' The normal path closes rst here, while the error path uses close_recordsetcommon
        ' instead.
        rst.Close()

        Exit Sub

Err_Handler:
        ' The log text is the error description, ten spaces and the procedure name.
        Dim result As String = Err.Description & Space(10) & "ListBoxLoad"
        Call MsgLog(result, False, True)
        Call close_recordsetcommon(rst, 0, 0, False)
    End Sub

    Private Sub saveMISList(ByVal list_box As WinCheckedListbox, Optional ByVal columnText As String = "")
        ' to save MIS list as per company database
        On Error GoTo Err_Handler
        Dim grid_column_name As String = ""
        Dim temp_string As String = ""
        Dim j As Integer
        ' Saving happens only when the year combo reads exactly "2024-2025"; for any other text
        ' the call does nothing.
        If cmbAssessmentyr.Text = "2024-2025" Then
            ' Lists are matched by control Name; a list that is none of the three leaves
            ' grid_column_name empty, and that empty name is still passed to SaveCompInfoToGrid.
            If list_box.Name = Lst_AssessDetail.Name Then
                grid_column_name = "MISAssessDetailList"
            ElseIf list_box.Name = Lst_CompDetail.Name Then
                grid_column_name = "MISCompDetailList"
            ElseIf list_box.Name = lststatus.Name Then
                grid_column_name = "MISStatusList"
            End If
            ' CompareMethod.Text makes the test case-insensitive and any nonzero position counts
            ' as found, so any columnText containing "all" stores the literal "All".
            If InStr(1, columnText, "All", CompareMethod.Text) <> vbFalse Then
                ' this condition to be used for all the company database
                temp_string = "All"
            Else
                ' Starting at 2 skips the select rows. Example: checked "A" and "C" build ",A,C",
                ' and Mid from 2 gives "A,C", the format SelectMISListBasedCompInfo reads back.
                For j = 2 To list_box.Items.Count - 1
                    If list_box.GetItemChecked(j) Then
                        temp_string = temp_string & "," & list_box.Items(j)
                    End If
                Next
                If Trim(temp_string) <> vbNullString Then
                    temp_string = Mid(temp_string, 2)
                End If
            End If
            Call modTB.SaveCompInfoToGrid(MDIItax.Msfg_UserInfo, grid_column_name, temp_string, "", Nothing, False, False, False)
        End If

        Exit Sub

Err_Handler:
        Dim result As String = Err.Description & Space(10) & "saveOrRemoveMISList"
        Call MsgLog(result, False, True)
    End Sub

    Private Sub SelectMISListBasedCompInfo(ByVal comp_info_txt As String, ByVal temp_lstbox As WinCheckedListbox)
        ' to check items in listbox based comp_info saved in database for MIS
        On Error GoTo Err_Handler
        Dim j As Integer
        ' A stored "All", in any case and trimmed, ticks only the [Select All] row and leaves
        ' individual items as they are.
        If UCase(Trim(comp_info_txt)) = "ALL".ToUpper Then
            temp_lstbox.SetItemChecked(0, True)
        Else
            If temp_lstbox.Items.Count > 0 Then
                For j = 2 To temp_lstbox.Items.Count - 1
                    ' Wrapping both sides in commas matches whole entries only: for "A,Tax Paid",
                    ' item "A" matches ",A," but item "Tax" does not; items are only ever ticked
                    ' here, never unticked.
                    If InStr(1, "," & comp_info_txt & ",", "," & temp_lstbox.Items(j) & ",") <> False Then
                        temp_lstbox.SetItemChecked(j, True)
                    End If
                Next
            End If
        End If
        Exit Sub

Err_Handler:
        Dim result As String = Err.Description & Space(10) & "saveOrRemoveMISList"
        Call MsgLog(result, False, True)
    End Sub

    ''' <summary>
    ''' Exposes the contents of the form's designer components container to callers outside the
    ''' form.
    ''' </summary>
    Public Overloads Function FormComponents() As ComponentModel.ComponentCollection
        Return components.Components
    End Function

End Class
