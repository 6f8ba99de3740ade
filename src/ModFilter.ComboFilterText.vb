Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Module ModFilter
	
	
	
	''' <summary>
	''' Appends every source row, including row 0, after the last destination row with its text,
	''' cell colors and height, then sorts the destination.
	''' </summary>
	Public Sub CombineGridsAndSort(ByRef msfgDest As AxwingridCAERPV1.Axwingrid, ByRef msfgSrc As AxwingridCAERPV1.Axwingrid, Optional ByRef StartRow_Sort As Integer = 0, Optional ByRef StartCol_sort As Integer = 0)
		
		' Errors are logged and swallowed, so the destination may be left partly filled and
		' unsorted.
		On Error GoTo ErrOccured
		
		Dim intCol As Integer
		Dim intRow As Integer
		
		For intRow = 0 To msfgSrc.Rows - 1
			msfgDest.AddItem("")
			For intCol = 0 To msfgSrc.Cols - 1
				' CellBackColor works on the current Row and Col, so both grids must point at the
				' cell before its color is copied.
				msfgDest.Row = msfgDest.Rows - 1
				msfgDest.Col = intCol
				msfgSrc.Row = intRow
				msfgSrc.Col = intCol
				msfgDest.TextMatrix(msfgDest.Rows - 1, intCol) = msfgSrc.TextMatrix(intRow, intCol)
				msfgDest.CellBackColor = msfgSrc.CellBackColor
			Next 
			msfgDest.RowHeight(msfgDest.Rows - 1) = msfgSrc.RowHeight(intRow)
		Next intRow
		' Only StartRow_Sort through the last row are sorted; rows above stay where they are.
		msfgDest.Row = StartRow_Sort
		msfgDest.RowSel = msfgDest.Rows - 1
		msfgDest.Col = StartCol_sort
		msfgDest.Sort = wingridCAERPV1.FlexSortConstants.flexSortStringAscending
		
		Exit Sub
		
ErrOccured: 
		Dim strMsg As String
        strMsg = Err.Description & VB.Space(10) & "CombineGridsAndSort"
        msglog(strMsg, False, True)
		
	End Sub
	
	
	Public Function GetfilterTextForCombo(ByRef cmbFilter As System.Windows.Forms.ComboBox, ByRef MSFGFilter As AxwingridCAERPV1.Axwingrid, ByRef MsfgLstCond As AxwingridCAERPV1.Axwingrid, ByVal cmbIdentity As String, Optional ByRef msfg1 As AxwingridCAERPV1.Axwingrid = Nothing, Optional ByRef MsfgLstMsg As AxwingridCAERPV1.Axwingrid = Nothing, Optional ByRef frm As Object = Nothing) As String


        '************* Instead of using grid column no. we r using column name
        Dim col2() As String
        Dim i As Integer
        Dim j As Integer
        Dim idcolno As Integer 'Column No of ChkCond
        Dim CondExp As Integer 'Column No of Condition Exp
        Dim msgCondExp As Integer 'Column No of Message Condition
        Dim CondExp_id As Integer 'CondExp_id Nos.
        Dim CorrColno As Integer 'Corresponding Column No

        ' The return value stays empty on every path; the results are the filled grids and combo
        ' items.
        GetfilterTextForCombo = "" 'out string for return value
        Dim str_gstform As String 'To Store GSTform Condition
        Dim retvalue As Boolean 'To Store Condition Result

        On Error GoTo ErrPart

        str_gstform = ""

        'Converts the billing info string to upper case
        cmbIdentity = UCase(Trim(cmbIdentity))
        'redim the array
        ReDim col2(CSIDL_USERAPPDATA - 1)

        'create the axMsafr ctl. dummy
        'these msfg. r created to store the condition text dt.
        If msfg1 Is Nothing And GST_Software = 1 Then
            ' msfg1 is ByRef, so a caller's variable gets frmfbt.msfg_fbt when it was passed as
            ' Nothing.
            msfg1 = frmfbt.msfg_fbt
        End If

        ' If the dummy grid cannot be added, the function leaves with the combo and grids
        ' unchanged.
        If Not addGridControl(frmmain, "MsfgDummy") Then
            GoTo NormalExit
        End If

        'Makes a link to the file holding filter text
        'Reads the file CustomFilter from the misc directory
        Call FileReadWrite(curdir1 & "\Miscdb\CustomFilter.txt", True, CSIDL_ALLUSER_DESKTOP, "", "RA", col2, "", frmmain.Controls("MsfgDummy"), "", "", False, False, "GetfilterTextForCombo", False, Nothing)

        'Records the data in the appropriate fields
        idcolno = -1 'Creation Of new Col. No
        ' -1 means the file has no ApplicableConditn column, so every row is kept.
        CorrColno = getcolnum("ApplicableConditn", frmmain.Controls("MsfgDummy"), 0, "", False)
        'Retrieves the correct combination of prefix and its corresponding suffix
        'apart from filtercondition
        For i = 0 To CObj(frmmain.Controls("MsfgDummy")).rows - 1
            retvalue = True
			If CorrColno <> -1 And i <> 0 Then
				If CObj(frmmain.Controls("MsfgDummy")).TextMatrix(i, CorrColno) <> "" Then
                    ' A row is dropped only when its ApplicableConditn formula gives "NO",
                    ' compared trimmed and case-insensitively. The header row (i = 0) and rows
                    ' with an empty condition are always kept.
                    If UCase(Trim(get_result_from_formula(msfg1, CObj(frmmain.Controls("MsfgDummy")).TextMatrix(i, CorrColno)))) = "NO" Then
                        retvalue = False
                    End If
                End If
            End If

            If retvalue Then
                If UCase(Trim(CObj(frmmain.Controls("MsfgDummy")).TextMatrix(i, 0))) = "FILTERCASE" Then
                    ' The column count comes from column 1 of the first FILTERCASE row only, and
                    ' values start at column 2 (type, count, values), so later rows' counts are
                    ' ignored.
                    If MSFGFilter.Cols = 0 Then
                        'add the column header to the msfg.
                        MSFGFilter.Cols = CObj(frmmain.Controls("MsfgDummy")).TextMatrix(i, 1)
                    End If
                    'add the data for each header to the msfg.
                    MSFGFilter.AddItem("")
                    For j = 0 To MSFGFilter.Cols - 1
                        MSFGFilter.TextMatrix(MSFGFilter.Rows - 1, j) = CObj(frmmain.Controls("MsfgDummy")).TextMatrix(i, j + 2)
                    Next
                ElseIf UCase(Trim(CObj(frmmain.Controls("MsfgDummy")).TextMatrix(i, 0))) = "CONDITION" Then
                    If MsfgLstCond.Cols = 0 Then
                        'add the column header to the msfg.
                        MsfgLstCond.Cols = CObj(frmmain.Controls("MsfgDummy")).TextMatrix(i, 1)
                    End If
                    'add the data for each header to the msfg.
                    MsfgLstCond.AddItem("")
                    For j = 0 To MsfgLstCond.Cols - 1
                        MsfgLstCond.TextMatrix(MsfgLstCond.Rows - 1, j) = CObj(frmmain.Controls("MsfgDummy")).TextMatrix(i, j + 2)
                    Next

                    '---------Message Condition---------

                    If GST_Software = 1 Then
                        ' idcolno is shared by both grids. The first CONDITION or MSGCONDTN row
                        ' only fixes the ColumnName column, and later rows are evaluated against
                        ' that position.
                        If idcolno = -1 Then
                            idcolno = getcolnum("ColumnName", MsfgLstCond, 0, "", False)
                        Else
                            'Dnt alter Col. no. of []#f1 fields for filter wheras its just showing text
                            'replace the col. position of []01 fields as per user's modification in headings
                            If Left(LTrim(MsfgLstCond.TextMatrix(MsfgLstCond.Rows - 1, idcolno)), 1) = "[" Or _
                            Left(LTrim(MsfgLstCond.TextMatrix(MsfgLstCond.Rows - 1, idcolno)), 2) = "S#" Then
                                ' Only values starting with "[" or "S#" are replaced by their
                                ' formula result; any other text is kept as it is.
                                MsfgLstCond.TextMatrix(MsfgLstCond.Rows - 1, idcolno) = get_result_from_formula(msfg1, MsfgLstCond.TextMatrix(MsfgLstCond.Rows - 1, idcolno))
                            End If
                        End If
                    End If

                    '-----------------------------------

                ElseIf UCase(Trim(CObj(frmmain.Controls("MsfgDummy")).TextMatrix(i, 0))) = "MSGCONDTN" Then 'Message Condition

                    'Record  to  the Message  Condition Grid..when Called From FBT. Forms
                    If Not MsfgLstMsg Is Nothing Then
                        If MsfgLstMsg.Cols = 0 Then
                            'add the column header to the msfg.
                            MsfgLstMsg.Cols = CObj(frmmain.Controls("MsfgDummy")).TextMatrix(i, 1)
                        End If
                        'add the data for each header to the msfg.
                        MsfgLstMsg.AddItem("")
                        For j = 0 To MsfgLstMsg.Cols - 1
                            MsfgLstMsg.TextMatrix(MsfgLstMsg.Rows - 1, j) = CObj(frmmain.Controls("MsfgDummy")).TextMatrix(i, j + 2)
                        Next

                        '---------Message Condition---------

                        If GST_Software = 1 Then
                            If idcolno = -1 Then
                                idcolno = getcolnum("ColumnName", MsfgLstMsg, 0, "", False)
                            Else
                                'Dnt alter Col. no. of []#f1 fields for filter wheras its just showing text
                                'replace the col. position of []01 fields as per user's modification in headings
                                If Left(LTrim(MsfgLstMsg.TextMatrix(MsfgLstMsg.Rows - 1, idcolno)), 1) = "[" Or _
                                Left(LTrim(MsfgLstMsg.TextMatrix(MsfgLstMsg.Rows - 1, idcolno)), 2) = "S#" Then
                                    MsfgLstMsg.TextMatrix(MsfgLstMsg.Rows - 1, idcolno) = get_result_from_formula(msfg1, MsfgLstMsg.TextMatrix(MsfgLstMsg.Rows - 1, idcolno))
                                End If
                            End If
                        End If

                        '-----------------------------------

                    End If
                End If
            End If
        Next

        'destroy the dummy axmsafr control
        RemoveGridControl("MsfgDummy")

        'Checks for the text in file that matches the OSS/TX/CST...
        CondExp = getcolnum("comboText", MSFGFilter, 0, "", False)
        CondExp_id = getcolnum("Value", MsfgLstCond, 0, "", False)

        'this col. is not mendatory in FBT. form but pur/sales/magn.tax. forms r using this col.
        If Not MsfgLstMsg Is Nothing Then
            msgCondExp = getcolnum("Value", MsfgLstMsg, 0, "", False)
        End If
        If GST_Software = 1 Then
            ' Every $%GSTFORM$% placeholder in the filter text and condition values is replaced,
            ' ignoring case. Row 0 is the header and is skipped.
            If get_origin_str(str_gstform, msfg1, 1, -1, False) = True Then
                str_gstform = getArgColVal("1A2A_ID", str_gstform)
                For i = 1 To MSFGFilter.Rows - 1
                    MSFGFilter.TextMatrix(i, CondExp) = Replace(MSFGFilter.TextMatrix(i, CondExp), "$%GSTFORM$%", str_gstform, 1, -1, CompareMethod.Text)
                Next i
                For i = 1 To MsfgLstCond.Rows - 1
                    MsfgLstCond.TextMatrix(i, CondExp_id) = Replace(MsfgLstCond.TextMatrix(i, CondExp_id), "$%GSTFORM$%", str_gstform, 1, -1, CompareMethod.Text)
                Next i
                If Not MsfgLstMsg Is Nothing Then
                    For i = 1 To MsfgLstMsg.Rows - 1
                        MsfgLstMsg.TextMatrix(i, msgCondExp) = Replace(MsfgLstMsg.TextMatrix(i, msgCondExp), "$%GSTFORM$%", str_gstform, 1, -1, CompareMethod.Text)
                    Next i
                End If
            End If
        End If
        'updates the combo box with the appropriate data
        For i = 1 To MSFGFilter.Rows - 1
            ' Column 0 holds a comma-separated list of screen identities, and both sides are
            ' wrapped in commas so only whole entries match, case-insensitively: "PUR,SAL" matches
            ' "SAL" but not "SA". The combo shows column 2.
            If InStr(1, "," & MSFGFilter.TextMatrix(i, 0) & ",", "," & cmbIdentity & ",", CompareMethod.Text) > 0 Then
                cmbFilter.Items.Add(MSFGFilter.TextMatrix(i, 2))
            End If
        Next i

        'add the string "All"
        'if "All" is not there in combo
        'this func. should be called for any combo.
        'restricted for custom folder & GSTsoftware
        If cmbIdentity = "ADVPLNR" Then
            ' For ADVPLNR, frm must be given because bFromComboClick is set on it late-bound. It
            ' is reset to 0 at the end and on error.
            Avoidformloadforvarref = 1
            frm.bFromComboClick = 1
            Avoidformloadforvarref = 0

        End If

        ' Sorted is turned off before inserting, so "All" stays at index 0 and is selected. GST
        ' software gets no "All" entry.
        If GST_Software <> 1 Then
            'to remove duplicacy after combining of other projects
            cmbFilter.Sorted = False

            cmbFilter.Items.Insert(0, "All")
            'Defaults to 'All'
            cmbFilter.Text = "All"
        End If


        Avoidformloadforvarref = 1

        If cmbIdentity = "ADVPLNR" Then
            frm.bFromComboClick = 0
        End If
        Avoidformloadforvarref = 0

NormalExit:
        Exit Function
ErrPart:
        RemoveGridControl("MsfgDummy")
        Avoidformloadforvarref = 1

        If cmbIdentity = "ADVPLNR" Then
            frm.bFromComboClick = 0
        End If
        Avoidformloadforvarref = 0

        Dim strMsg As String
        strMsg = Err.Description & VB.Space(10) & "GetfilterTextForCombo"
        msglog(strMsg, False, True)


    End Function
    '-----------------------------------------------------------------------------------------
    'Name         : FilterForComboTxt
    'Description  : Its filters the data depending on the input text.
    '-----------------------------------------------------------------------------------------
    Public Sub FilterForComboTxt(ByRef msfgMain As AxwingridCAERPV1.Axwingrid, ByRef msfgtemp As AxwingridCAERPV1.Axwingrid, ByRef MSFGFilter As AxwingridCAERPV1.Axwingrid, ByRef MsfgLstCond As AxwingridCAERPV1.Axwingrid, ByRef MsfgCondition As AxwingridCAERPV1.Axwingrid, ByVal cmbIdentity As String, ByVal cmbFilterText As String, ByVal FormName As String, ByVal StartRow As Integer, ByVal validationRow As Integer, ByVal StartCol_sort As Integer)
        Dim Filterval As String
        Dim i As Integer

        On Error GoTo ErrPart
        'sort n combine only those rows that does not meet the condition
        'becoz the rows that meet condition is already sorted
        If msfgtemp.Rows <> 0 Then
            Call CombineGridsAndSort(msfgMain, msfgtemp, StartRow, StartCol_sort)
            msfgtemp.Rows = 0
        End If
        If cmbFilterText <> "All" Then

            ' The lookup key is identity and filter text joined by "|".
            Call GetCondition(msfgMain, MSFGFilter, MsfgLstCond, MsfgCondition, cmbIdentity & "|" & cmbFilterText, FormName, StartRow - 1, validationRow, Nothing, Nothing)

            If GST_Software = 1 Then
                'make the grid visible/invisible based on filter condition
                ApplyFilter_VisibleRws(msfgMain.Rows - 1, StartRow, 0, msfgMain, MsfgCondition, msfgtemp, Nothing, False)
            Else


                ' Goes from the bottom up, so if ChkCondition moves row i into msfgtemp, the rows
                ' still to check above it keep their indices.
                For i = msfgMain.Rows - 1 To StartRow Step -1
                    ChkCondition(msfgMain, MsfgCondition, i, StartRow, 0, 0, msfgtemp)
                Next i
            End If


        End If

NormalExit:
        Exit Sub
ErrPart:

        Filterval = Err.Description & VB.Space(10) & "FilterForComboTxt"
        msglog(Filterval, False, True)
    End Sub

End Module
