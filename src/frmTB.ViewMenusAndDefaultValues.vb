' Drives the trial balance grid MSFgTrialBal on this form. The menu handlers either filter the
' grid by building a criteria grid for RsltToGrid or collapse it to a tree level; afterwards they
' move to row 0 and redraw the picture markers with SetPicturesToCol. The close handler sends the
' form back to the TB view through its toolbar, or closes it. getActualValue sets the sign of an
' amount from its debit/credit type and nature. DefaultValueToGrid looks for a trial balance
' account in the model tree frmTBMap.MSFgTree and either applies that row's mapping through
' UpdateTBGrd or returns the row, depending on shared state such as ay_First_part, PLGroupRow and
' TrueVal.
Imports Microsoft.Office.Interop
Imports VB = Microsoft.VisualBasic
Imports STRINGS = Microsoft.VisualBasic.Strings
Imports System.Runtime.InteropServices
Imports System.Math
Imports Microsoft.VisualBasic.PowerPacks.Printing.Compatibility.VB6
Partial Friend Class frmTB
    Inherits System.Windows.Forms.Form

#Region "---------------------------To LEft---------------------------"
    ''' <summary>
    ''' Shows only expense rows by filtering the trial balance with a criteria grid built on the
    ''' fly; income and liabilities use the same steps with a different Index prefix.
    ''' </summary>
    Private Sub mnuExpense_Click()
        On Error GoTo Err_mnuExpense_Click

Dim TempGrid As winhidegrid
Dim TempGridTotalRow As Integer
' The criteria grid starts empty, so StringToGrid fills it from the string alone.
TempGrid = New winhidegrid
TempGrid.Rows = 0

	' Read with "#" between rows and "/" between fields, as the arguments say, the string is a
	' header row and then three OR'ed criteria: Index (column 11) begins with 6, Group (column 18)
	' equals H, or Index equals 8.
	StringToGrid(TempGrid, "conjunction/colname/condition/value/colnum/datatype/Exist#(/Index/BEGINS WITH/6/11/A#OR/Group/EQUALS/H/18/A#OR/Index/EQUALS/8/11/A", "<", "#", "/", False)
' The total row is found before filtering and passed to RsltToGrid along with the criteria.
TempGridTotalRow = FindTotalRowInTB(MSFgTrialBal)
Call RsltToGrid("", "", MSFgTrialBal, TempGrid, 7, True, TempGridTotalRow)
' Row is put back on the header row before the column marker pictures are redrawn.
MSFgTrialBal.Row = 0
SetPicturesToCol(MSFgTrialBal, picL, picT, picB, picR)
TempGrid = Nothing
Exit Sub
Err_mnuExpense_Click:
		msglog(Err.Description & Space(10) & "mnuExpense_Click", False, True)
    End Sub

    Private Sub mnuincome_Click()
        On Error GoTo Err_mnuincome_Click

Dim TempGrid As winhidegrid
Dim TempGridTotalRow As Integer
TempGrid = New winhidegrid
TempGrid.Rows = 0

	' Same criteria as the expense filter, except that Index must begin with 5.
	StringToGrid(TempGrid, "conjunction/colname/condition/value/colnum/datatype/Exist#(/Index/BEGINS WITH/5/11/A#OR/Group/EQUALS/H/18/A#OR/Index/EQUALS/8/11/A", "<", "#", "/", False)
TempGridTotalRow = FindTotalRowInTB(MSFgTrialBal)
Call RsltToGrid("", "", MSFgTrialBal, TempGrid, 7, True, TempGridTotalRow)
MSFgTrialBal.Row = 0
SetPicturesToCol(MSFgTrialBal, picL, picT, picB, picR)
TempGrid = Nothing
Exit Sub
Err_mnuincome_Click:
		msglog(Err.Description & Space(10) & "mnuincome_Click", False, True)
    End Sub


    Private Sub mnuLevel1_Click()
        On Error GoTo Err_mnuLevel1_Click
	' Collapses the grid to tree level 1, passing 8 as the third argument; levels 2 and 3 pass the
	' same 8.
	setTreeLevel(1, MSFgTrialBal, 8)
MSFgTrialBal.Row = 0
SetPicturesToCol(MSFgTrialBal, picL, picT, picB, picR)
        Exit Sub
Err_mnuLevel1_Click:
		msglog(Err.Description & Space(10) & "mnuLevel1_Click", False, True)
    End Sub

    Private Sub mnuLevel2_Click()
        On Error GoTo Err_mnuLevel1_Click
	setTreeLevel(2, MSFgTrialBal, 8)
MSFgTrialBal.Row = 0
SetPicturesToCol(MSFgTrialBal, picL, picT, picB, picR)
        Exit Sub
Err_mnuLevel1_Click:
		msglog(Err.Description & Space(10) & "mnuLevel1_Click", False, True)
    End Sub
    Private Sub mnuLevel3_Click()
        On Error GoTo Err_mnuLevel3_Click
	setTreeLevel(3, MSFgTrialBal, 8)
MSFgTrialBal.Row = 0
SetPicturesToCol(MSFgTrialBal, picL, picT, picB, picR)
        Exit Sub
Err_mnuLevel3_Click:
		msglog(Err.Description & Space(10) & "mnuLevel1_Click", False, True)
    End Sub


    Private Sub mnuLiabilities_click()
        On Error GoTo Err_mnuLiabilities_click

Dim TempGrid As winhidegrid
Dim TempGridTotalRow As Integer
TempGrid = New winhidegrid
TempGrid.Rows = 0
	' Same criteria as the expense filter, except that Index must begin with 4.
	StringToGrid(TempGrid, "conjunction/colname/condition/value/colnum/datatype/Exist#(/Index/BEGINS WITH/4/11/A#OR/Group/EQUALS/H/18/A#OR/Index/EQUALS/8/11/A", "<", "#", "/", False)
TempGridTotalRow = FindTotalRowInTB(MSFgTrialBal)
Call RsltToGrid("", "", MSFgTrialBal, TempGrid, 7, True, TempGridTotalRow)
MSFgTrialBal.Row = 0
SetPicturesToCol(MSFgTrialBal, picL, picT, picB, picR)
TempGrid = Nothing
Exit Sub
Err_mnuLiabilities_click:
		msglog(Err.Description & Space(10) & "mnuLiabilities_click", False, True)
    End Sub
#End Region
    Private Sub imgclosefile_Click()
        On Error GoTo Errprog

        ' On the adjustment entry frame, or when IdentifySheet is 1 or 2, closing acts like
        ' pressing the "TB" toolbar button and the form stays open. Only IdentifySheet 0 closes
        ' the form, and any other value does nothing.
        If fraAdjEntry.Visible = True Or IdentifySheet = 1 Or IdentifySheet = 2 Then
            Toolbar3_ButtonClick(Toolbar3.Items(toolbar_index(Toolbar3, "TB")), New System.EventArgs)
        ElseIf IdentifySheet = 0 Then
            ' AvoidfrmActivated is raised only around the Select call and is lowered again before
            ' Close.
            AvoidfrmActivated = 1

            If Not Me.IsHandleCreated Then
                Me.Select()
            End If

            AvoidfrmActivated = 0

            Me.Close()
        End If

        Exit Sub
Errprog:
		msglog(Err.Description & Space(10) & "imgclosefile_Click", False, True)
    End Sub

    ''' <summary>
    ''' Scans the rows in order and returns the index of the first row whose trimmed text in column
    ''' colnum equals the trimmed strIndex. It returns -1 when no row matches, when the grid has no
    ''' rows, or after an error has been logged.
    ''' </summary>
    Private Function RowExistinTempGrid(ByRef strIndex As String, ByRef tempGrid As AxwingridCAERPV1.Axwingrid, ByRef colnum As Integer) As Integer

        Dim i As Integer
        Dim RowVal As Integer = -1
        On Error GoTo Err_RowExistinTempGrid

        For i = 0 To tempGrid.Rows - 1
            If STRINGS.Trim(strIndex) = STRINGS.Trim(tempGrid.TextMatrix(i, colnum)) Then
                RowExistinTempGrid = i
                Exit Function
            End If
        Next
        Return RowVal
Err_RowExistinTempGrid:
     	msglog(Err.Description & Space(10) & "RowExistinTempGrid", False, True)
        Return RowVal
    End Function


    ''' <summary>
    ''' Returns Cellvalue with its sign set by ValType and nature. Because Cellvalue is ByRef, the
    ''' caller's variable is overwritten as well.
    ''' </summary>
    Public Function getActualValue(ByRef Cellvalue As String, ByRef ValType As String, ByRef nature As String) As String


        'This function will return value being sign converted
        'if PL is -ve then was converting it to BS being +Ve. this was discreapency with TD files
        Dim SecondNature As String = ""
        Dim firstnature As String = ""
        On Error GoTo Err_getActualValue
        ' Everything below works on the amount as GetNegetiveAmt returns it.
        Cellvalue = GetNegetiveAmt(Cellvalue, True)
        If ValType = "D" Then
            SecondNature = "A"
            firstnature = "E"
        ElseIf ValType = "C" Then
            SecondNature = "I"
            firstnature = "L"
        End If

        ' With any other ValType both natures stay empty, so only a blank nature keeps the sign
        ' and every other nature is negated.
        If Not SecondNature = STRINGS.UCase(STRINGS.Trim(nature)) And Not firstnature = STRINGS.UCase(STRINGS.Trim(nature)) Then
            Cellvalue = Val(Cellvalue) * (-1)
        End If
        getActualValue = Cellvalue
        Exit Function
Err_getActualValue:
     	msglog(Err.Description & Space(10) & "getActualValue", False, True)
        ' After an error the function returns without setting a result, so the caller gets
        ' Nothing.
        Exit Function
    End Function
    ''' <summary>
    ''' Finds the model tree row that matches the trial balance row Rowid. With NoMaping it returns
    ''' that row's index; otherwise it applies the row's avoid-mapping value through UpdateTBGrd and
    ''' returns -1. A user mapping found by GetUserMappingFromGrid takes priority and is returned as
    ''' is.
    ''' </summary>
    Public Function DefaultValueToGrid(ByRef TempDataRow As String, ByRef Rowid As Integer, Optional ByRef NoMaping As Boolean = False, Optional ByRef avoid_map_str As String = "") As Integer


        'TempDataRow contains account description (AcctDesc) identifier (TBIndex) identifier (OrignAcct).
        'This Foection will search for AcctDes in frmtbMap MSFgTree treeview if exist it will assine mapping other wise not.

        Dim MAtchFoundRow_AcctDescRow As Integer 'Searched account description found in tree
        Dim BlankRow As Integer 'if row is avilabel but val is blank
        Dim start_index() As Integer
        Dim loop1 As Integer
        Dim loop2 As Integer
        Dim strAcctRow As Integer
        Dim ModelTable_avoid_mapping_rowno As Integer
        Dim AVoidMappinCol As Integer
        Dim tempval As String
        Dim tempval1 As String
        Dim TempArr() As String
        Dim TempDataStr As String
        Dim i As Integer
        Dim j As Integer
        Dim K As Integer
        Dim TempArr1() As String
        Dim AllFound As Boolean
        On Error GoTo Err_DefaultValueToGrid

        DefaultValueToGrid = -1

        ' Past this check the result stays -1 unless the NoMaping branch below sets it.
        DefaultValueToGrid = GetUserMappingFromGrid(Rowid, NoMaping)
        If DefaultValueToGrid <> -1 Then
            Exit Function
        End If

        '' If account is given user mapping through frmTBMapCfm then Get the TB Row where that
        'account is linked. In that linked row if Avoid_Map column is given value YES then set
        'AVOID_MAP arguement in  frmTBMAP.msfgtree in that TBRow and provide Updatetbgrd to set
        'arguement value in Mode table
        If Trim(MSFgTrialBal.TextMatrix(Rowid, 15)) <> "" And Not NoMaping Then
            ' Column 15 is filled only for rows the user has already linked. Such a row is
            ' searched again only when column 21 contains "#DEFAULT$YES|" (case-insensitive),
            ' ay_First_part is 2019, a linked model row exists, and that row's AVOID_MAP argument
            ' is YES. When all four hold, UpdateTBGrd is first called with an empty value and
            ' model row 0, and the normal search then runs.
            If InStr(1, MSFgTrialBal.TextMatrix(Rowid, 21), "#DEFAULT$YES|", CompareMethod.Text) = 0 Then
                Exit Function
            ElseIf Not ay_First_part = 2019 Then
                Exit Function
            Else
                Dim LinkedRow As Integer
                LinkedRow = GetLinkedRow(frmTBMap.MSFgTree, Trim(MSFgTrialBal.TextMatrix(Rowid, 15)), frmTBMap.MSFgTree.TextMatrix(1, 6), Trim(MSFgTrialBal.TextMatrix(Rowid, 10)), frmTBMap.MSFgTree.TextMatrix(1, 7), frmTBMap.MSFgTree.TextMatrix(1, 13))
                If LinkedRow <> -1 Then
                    If getArgColVal("AVOID_MAP", frmTBMap.MSFgTree.TextMatrix(LinkedRow, 30)) <> "YES" Then
                        Exit Function
                    End If
                Else
                    Exit Function
                End If
                UpdateTBGrd(MSFgTrialBal, frmTBMap.MSFgTree, Rowid, "", 0, False, True, -1, False, False)
            End If
        End If
        If Trim(MSFgTrialBal.TextMatrix(Rowid, 18)) = "H" Then Exit Function 'that means it is a coloum title row
        ' When PLGroupRow is set and past row 8, rows from PLGroupRow through PLGroupEndRow are
        ' skipped unless they are PLOpenBalRow. Example: with 40, 60 and 45, row 50 exits, while
        ' rows 45 and 61 go on. When PLOpenBalRow is -1 the inner test is false, so no row in the
        ' block exits.
        If Rowid >= PLGroupRow And PLGroupRow <> -1 And PLGroupRow > 8 Then
            If Not Rowid > PLGroupEndRow Then
                If Rowid <> PLOpenBalRow And PLOpenBalRow <> -1 Then
                    Exit Function
                End If
            End If
        End If
        ' Four match slots, in order of priority: 0 is an exact name match, 1 a "?" whole-word
        ' match, 2 an InstrMatch match, and 3 a match of the opposite nature in an "M" row. Zero
        ' means empty, so a match at model row 0 never counts, and -1 marks a match found in two
        ' different rows.
        ReDim start_index(3)

        ' Row 1 of the model tree holds column numbers: column 7 gives the avoid-mapping column,
        ' column 12 the account name column, and column 15 the column compared with the trial
        ' balance nature.
        AVoidMappinCol = CShort(frmTBMap.MSFgTree.TextMatrix(1, 7))
        strAcctRow = CShort(frmTBMap.MSFgTree.TextMatrix(1, 12))
        ModelTable_avoid_mapping_rowno = CShort(frmTBMap.MSFgTree.TextMatrix(1, 15))

        'start searching
        TempDataStr = Trim(TempDataRow)
        ' A trailing "s" adds the singular as a second candidate. Example: "Loans" becomes
        ' "Loans#Loan".
        If STRINGS.UCase(STRINGS.Right(TempDataStr, 1)) = "S" Then
            TempDataStr = TempDataStr & "#" & Mid(TempDataStr, 1, Len(TempDataStr) - 1) 'removing s if S is present
        End If
        '------------------------------
        'tempval and tempval1 are orignal account name present is Model table
        If StrComp(TempDataRow, MSFgTrialBal.TextMatrix(Rowid, 19), CompareMethod.Text) <> 0 Then
            ' The name in column 19 and its singular are added only if they are not already a
            ' whole "#" item. Example: "Loans#Loan" with column 19 "Bank Loans" becomes
            ' "Loans#Loan#Bank Loans#Bank Loan".
            If Trim(MSFgTrialBal.TextMatrix(Rowid, 19)) <> "" Then
                tempval1 = Trim(MSFgTrialBal.TextMatrix(Rowid, 19))
                If InStr(1, "#" & TempDataStr & "#", "#" & tempval1 & "#", CompareMethod.Text) = 0 Then
                    TempDataStr = TempDataStr & "#" & tempval1
                End If
                If STRINGS.UCase(STRINGS.Right(STRINGS.Trim(tempval1), 1)) = "S" Then
                    tempval1 = Mid(tempval1, 1, Len(tempval1) - 1)
                    If InStr(1, "#" & TempDataStr & "#", "#" & tempval1 & "#", CompareMethod.Text) = 0 Then
                        TempDataStr = TempDataStr & "#" & tempval1
                    End If
                End If
            End If
        End If
        ' The extra "#" leaves an empty last element, which the loops skip by stopping at UBound -
        ' 1. Example: "Loans#Loan#" splits into three items, and K runs from 0 to 1.
        TempArr = Split(TempDataStr & "#", "#")
        '--------------------------------
        'In this loop we first split TempDataStr with "#" delimiter.
        'Each new array contains one particular account name. if that account name is couched by "?" then before 
        'Maping remove "?" from it and search whether that word exist as a single word in user name. 
        'AllFound means I have search each element in Orignal account and method InstrMatch True means else-statement
        For K = 0 To UBound(TempArr) - 1
            ' Each candidate name is checked against every model row that has an account name
            ' other than "-".
            For loop1 = 0 To frmTBMap.MSFgTree.Rows - 1

                'fetching acct name from frmTBmap treeview
                If Not STRINGS.Trim(frmTBMap.MSFgTree.TextMatrix(loop1, strAcctRow)) = "-" And Not STRINGS.Trim(frmTBMap.MSFgTree.TextMatrix(loop1, strAcctRow)) = "" Then
                    TempDataStr = STRINGS.Trim(frmTBMap.MSFgTree.TextMatrix(loop1, strAcctRow))
                    ' For 2019, a model name holding "%M%" is cut in two. When avoid_map_str
                    ' equals TrueVal the text after the marker is used, otherwise the text before
                    ' it. Example: "Rent%M%Lease" gives "Lease" or "Rent".
                    If ay_First_part = 2019 Then
                        If (InStr(1, TempDataStr, "%M%", CompareMethod.Text) > 0) Then
                            If avoid_map_str = TrueVal Then
                                TempDataStr = Mid(TempDataStr, InStr(1, TempDataStr, "%M%", CompareMethod.Text) + 3)
                            Else
                                TempDataStr = Mid(TempDataStr, 1, InStr(1, TempDataStr, "%M%", CompareMethod.Text) - 1)
                            End If
                        End If
                    End If
                    If TempArr(K) <> "" Then
                        If MSFgTrialBal.TextMatrix(Rowid, 20) = frmTBMap.MSFgTree.TextMatrix(loop1, ModelTable_avoid_mapping_rowno) Then 'Natur is equal

                            If MSFgTrialBal.TextMatrix(Rowid, 18) <> "Y" Then

                                ' Items in the model name that start with "?" are matched as whole
                                ' words inside the candidate; spaces are added around both sides
                                ' so that partial words don't count. Example: "?Rent" matches
                                ' "Office Rent Paid" but not "Rental".
                                If InStr(1, TempDataStr, "?") > 0 Then 'if acno containg ? then remove it from acct. name and search again
                                    TempArr1 = Split(TempDataStr & "#", "#")
                                    For loop2 = 0 To UBound(TempArr1) - 1
                                        If STRINGS.Mid(TempArr1(loop2), 1, 1) = "?" Then
                                            TempArr1(loop2) = STRINGS.Mid(TempArr1(loop2), 2) 'START SRINGS from 2 'removing ?


                                            If InStr(1, " " & TempArr(K) & " ", " " & TempArr1(loop2) & " ", CompareMethod.Text) > 0 Then 'If single word is gound in useraccte
                                                ' The first row found is stored; a later hit on a
                                                ' different row sets the slot to -1. Once it is -1,
                                                ' neither branch changes it again.
                                                If start_index(1) > 0 Then
                                                    If start_index(1) <> loop1 Then
                                                        start_index(1) = -1
                                                    End If
                                                Else
                                                    If start_index(1) = 0 Then
                                                        start_index(1) = loop1
                                                    End If
                                                End If
                                                AllFound = True
                                                ' This Exit For leaves only the loop over "?" items;
                                                ' the exact test below still runs for the same model
                                                ' row.
                                                Exit For
                                            Else
                                                ' When the whole-word test fails, InstrMatch is
                                                ' tried next, and its hits go to slot 2 under the
                                                ' same ambiguity rule.
                                                If InstrMatch(TempArr(K), TempArr1(loop2)) Then
                                                    If start_index(2) > 0 Then
                                                        If start_index(2) <> loop1 Then
                                                            start_index(2) = -1
                                                        End If
                                                    Else
                                                        If start_index(2) = 0 Then
                                                            start_index(2) = loop1
                                                        End If
                                                    End If
                                                    AllFound = True
                                                    Exit For
                                                End If
                                            End If

                                        End If

                                    Next 'to find ? in ACCTNAME
                                End If
                            End If
                            ' An exact hit on a whole "#" item of the model name fills slot 0 and
                            ' ends the model row scan; the check after the scan then stops the
                            ' candidate loop too.
                            If InStr(1, "#" & TempDataStr & "#", "#" & TempArr(K) & "#", CompareMethod.Text) > 0 Then
                                start_index(0) = loop1
                                AllFound = True
                                Exit For
                            End If
                        Else
                            If InStr(1, "#" & TempDataStr & "#", "#" & TempArr(K) & "#", CompareMethod.Text) > 0 Then
                                ' Applies when the natures differ: only model rows whose column 15
                                ' starts with "M" count, and only for the pairs E/I and L/A. No
                                ' Exit For follows, so the last such row wins slot 3.
                                If STRINGS.Mid(STRINGS.UCase(STRINGS.Trim(frmTBMap.MSFgTree.TextMatrix(loop1, 15))), 1, 1) = "M" Then
                                    If MSFgTrialBal.TextMatrix(Rowid, 20) = "E" Then
                                        If frmTBMap.MSFgTree.TextMatrix(loop1, ModelTable_avoid_mapping_rowno) = "I" Then
                                            start_index(3) = loop1
                                            AllFound = True
                                        End If
                                    ElseIf MSFgTrialBal.TextMatrix(Rowid, 20) = "I" Then
                                        If frmTBMap.MSFgTree.TextMatrix(loop1, ModelTable_avoid_mapping_rowno) = "E" Then
                                            start_index(3) = loop1
                                            AllFound = True
                                        End If
                                    ElseIf MSFgTrialBal.TextMatrix(Rowid, 20) = "L" Then
                                        If frmTBMap.MSFgTree.TextMatrix(loop1, ModelTable_avoid_mapping_rowno) = "A" Then
                                            start_index(3) = loop1
                                            AllFound = True
                                        End If
                                    ElseIf MSFgTrialBal.TextMatrix(Rowid, 20) = "A" Then
                                        If frmTBMap.MSFgTree.TextMatrix(loop1, ModelTable_avoid_mapping_rowno) = "L" Then
                                            start_index(3) = loop1
                                            AllFound = True
                                        End If

                                    End If

                                End If
                            End If
                        End If
                    End If
                End If
            Next
            If start_index(0) <> 0 Then 'if complete account found
                Exit For
            End If
        Next K

        ' If there is neither an exact match nor a "?" match, a second pass uses only the first
        ' candidate and looks for each "?" word followed by "s". Example: "?Loan" matches "Bank
        ' Loans Taken".
        If start_index(0) = 0 And start_index(1) = 0 Then
            K = 0
            For loop1 = 0 To frmTBMap.MSFgTree.Rows - 1
                If Not STRINGS.Trim(frmTBMap.MSFgTree.TextMatrix(loop1, strAcctRow)) = "-" And Not STRINGS.Trim(frmTBMap.MSFgTree.TextMatrix(loop1, strAcctRow)) = "" Then

                    TempDataStr = STRINGS.Trim(frmTBMap.MSFgTree.TextMatrix(loop1, strAcctRow))
                    If ay_First_part = 2019 Then
                        If (InStr(1, TempDataStr, "%M%", CompareMethod.Text) > 0) Then
                            If avoid_map_str = TrueVal Then
                                TempDataStr = Mid(TempDataStr, InStr(1, TempDataStr, "%M%", CompareMethod.Text) + 3)
                            Else
                                TempDataStr = Mid(TempDataStr, 1, InStr(1, TempDataStr, "%M%", CompareMethod.Text) - 1)
                            End If
                        End If
                    End If
                    If TempArr(K) <> "" Then
                        If MSFgTrialBal.TextMatrix(Rowid, 20) = frmTBMap.MSFgTree.TextMatrix(loop1, ModelTable_avoid_mapping_rowno) Then 'Natur is equal

                            If MSFgTrialBal.TextMatrix(Rowid, 18) <> "Y" Then

                                If InStr(1, TempDataStr, "?") > 0 Then 'if acno containg ? then remove it from acct. name and search again
                                    TempArr1 = Split(TempDataStr & "#", "#")
                                    For loop2 = 0 To UBound(TempArr1) - 1
                                        If InStr(1, STRINGS.Mid(TempArr1(loop2), 1, 1), "?") > 0 Then
                                            TempArr1(loop2) = STRINGS.Mid(TempArr1(loop2), 2) 'removing ?
                                            If InStr(1, " " & TempArr(K) & " ", " " & TempArr1(loop2) & "s ", CompareMethod.Text) > 0 Then 'If single word is gound in useraccte

                                                If start_index(1) > 0 Then
                                                    If start_index(1) <> loop1 Then
                                                        start_index(1) = -1
                                                    End If
                                                Else
                                                    If start_index(1) = 0 Then
                                                        start_index(1) = loop1
                                                    End If
                                                End If
                                                AllFound = True
                                                Exit For
                                            End If
                                        End If
                                    Next 'to find ? in ACCTNAME
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        End If

        ' Slots are tried from 0 to 3, and the first positive one wins, so ambiguous (-1) slots
        ' are passed over. AllFound can be true while every slot is -1, and then nothing is
        ' applied.
        If AllFound Then
            For K = 0 To UBound(start_index)
                If start_index(K) > 0 Then
                    If NoMaping Then
                        DefaultValueToGrid = start_index(K)
                    Else
                        tempval = Trim(frmTBMap.MSFgTree.TextMatrix(start_index(K), AVoidMappinCol))
                        ' For 2019, a model row with AVOID_MAP YES and no "%M%" in its name passes
                        ' an empty value instead of its avoid-mapping column.
                        If ay_First_part = 2019 Then
                            If getArgColVal("AVOID_MAP", frmTBMap.MSFgTree.TextMatrix(start_index(K), 30)) = "YES" Then
                                If InStr(1, Trim(frmTBMap.MSFgTree.TextMatrix(start_index(K), strAcctRow)), "%M%", CompareMethod.Text) = 0 Then
                                    tempval = ""
                                End If

                            End If
                        End If

                        UpdateTBGrd(MSFgTrialBal, frmTBMap.MSFgTree, Rowid, tempval, start_index(K), False, True, -1, False, False)
                    End If
                    Exit For
                End If
            Next
        End If
        Array.Clear(start_index, 0, start_index.Length)
        TempArr = Nothing
        TempArr1 = Nothing

        Exit Function
' After an error is logged, the function returns whatever result was set before it, which is -1 or
' the user mapping's value.
Err_DefaultValueToGrid:
     	msglog(Err.Description & Space(10) & "DefaultValueToGrid", False, True)
    End Function
End Class
