Partial Module modFunction2
    Public Sub Get_PKChksumCols(ByVal msfg As AxwingridCAERPV1.Axwingrid, ByRef GivenCollection As Collection, ByVal catstr As String, ByVal msfgSrc As AxwingridCAERPV1.Axwingrid, Optional ByVal PEimport As Boolean = False, Optional ByVal flagP As Boolean = False)
        On Error GoTo ErrHandler
        Dim catval As String, Samplestr As Integer
        Dim CatArr() As String
        Dim CatArr_UB As Integer
        Dim CatIndex As Integer
        Dim ChksumCol As Integer
        Dim cnt_UBound As Integer
        Dim pkkeyArray() As String
        Dim pkkeyAr_UBound As Integer
        Dim granArray() As String
        Dim granAr_UBound As Integer = -2
        Dim granvalStr As String
        Dim constGranArray() As String
        Dim PKCol As Integer = -2
        Dim UnLockstr As String = ""
        pkkeyArray = Nothing
        granvalStr = ""
        granArray = Nothing
        constGranArray = Nothing
        pkkeyAr_UBound = -2
        ''default collections
        catval = GetFlexRowCategories(msfg, 0, msfg.Rows - 1, "")
        CatArr = Split(catval, ";")

        ' Split of "" returns one empty element, so -1 is used to skip the loop. When catstr is
        ' not found, CatIndex stays 0.
        If catval = "" Then
            CatArr_UB = -1
        Else
            CatArr_UB = UBound(CatArr)
        End If
        For cnt_UBound = LBound(CatArr) To CatArr_UB
            If Trim(catstr) = CatArr(cnt_UBound) Then
                CatIndex = cnt_UBound
                Exit For
            End If
        Next
        If PEimport = False Then
            ' When flagP is set without a PKLOCK tag, the PRIMARYKEY branch below is used instead.
            If flagP = True AndAlso InStr(1, msfg.TextMatrix(0, 27), "$%PKLOCK$%", CompareMethod.Text) > 0 Then
                If InStr(1, msfg.TextMatrix(0, 27), "$%PKLOCK$%", CompareMethod.Text) > 0 Then
                    ''pklock import of formula
                    UnLockstr = getSpaceColSpecialStringValues(Trim(msfg.TextMatrix(0, 27)), "PKLOCK", 0)
                    If InStr(1, UnLockstr, "!") > 0 Then
                        UnLockstr = Replace(UnLockstr, "!", "")
                    End If

                    pkkeyArray = Split(UnLockstr, ";")

                    If UnLockstr = "" Then
                        PKCol = -1
                    Else
                        PKCol = UBound(pkkeyArray)
                    End If
                End If
            Else
                If InStr(1, msfg.TextMatrix(0, 27), "$%PRIMARYKEY$%", CompareMethod.Text) > 0 Then
                    ''paste column type formula is imported 
                    UnLockstr = getSpaceColSpecialStringValues(Trim(msfg.TextMatrix(0, 27)), "PRIMARYKEY", 0)
                    If InStr(1, UnLockstr, "!") > 0 Then
                        UnLockstr = Replace(UnLockstr, "!", "")
                    End If
                    pkkeyArray = Split(UnLockstr, ";")
                    If UnLockstr = "" Then
                        PKCol = -1
                    Else
                        PKCol = UBound(pkkeyArray)
                    End If
                End If
            End If

        Else
            If InStr(1, msfg.TextMatrix(0, 27), "$%GRANULARITY$%", CompareMethod.Text) > 0 Then
                granvalStr = getSpaceColSpecialStringValues(Trim(msfg.TextMatrix(0, 27)), "GRANULARITY", 0)
                granArray = Split(granvalStr, ";")
                If granvalStr = "" Then
                    granAr_UBound = -1
                Else
                    granAr_UBound = UBound(granArray)
                End If
            End If
        End If

        ' When the selected row is in another category, Samplestr stays 0 and UnLockstr/granvalStr
        ' keep the whole semicolon list.
        If msfg.TextMatrix(filemodule.rowsel, 14) = catstr Then
            If PEimport = False Then
                If Trim(UnLockstr) <> "" Then
                    ' One key per category applies only when the key list has as many entries as
                    ' there are categories. For example, categories "A;B;C" with keys "k1;k2;k3"
                    ' and catstr "B" pick "k2". Any other count falls back to the first key. -2
                    ' means the tag was absent and -1 means it was empty.
                    If IIf(PKCol <> -2, PKCol, UBound(pkkeyArray)) = CatArr_UB Then
                        UnLockstr = pkkeyArray(CatIndex)
                    Else
                        UnLockstr = pkkeyArray(0)
                    End If
                End If

            Else
                If Trim(granvalStr) <> "" Then
                    If IIf(granAr_UBound <> -2, granAr_UBound, UBound(granArray)) = CatArr_UB Then
                        granvalStr = granArray(CatIndex)
                    Else
                        granvalStr = granArray(0)
                    End If
                End If
            End If
            'Prevent error for searchforcategory function
            ''main body section formulae only happen as manual formulae, so here we use msfg.rowsel
            Samplestr = searchforcategory(msfg, catstr, 0, 0, "")
        End If
        ' The checksum column is looked up for the category of the selected row, not for catstr.
        ChksumCol = GetGSTColnum(msfg, msfg.TextMatrix(filemodule.rowsel, 14), "chksum", -1, -1)
        'breaking of the function for done to handle json and excel set
        If PEimport = True AndAlso InStr(1, granvalStr, "GLOB_", CompareMethod.Text) > 0 Then ''Postclosing constant granularity handle
            Dim granval As String
            Dim granvalcol As String = ""
            Dim constvalstr As String

            constvalstr = granvalStr
            granval = ModProcessFormula.GetGlobalConstantValue(constvalstr, granvalcol)
            ' Only the text after the first "]" is kept. Without a "]", InStr gives 0 and the
            ' whole value is kept.
            granval = Mid(granval, InStr(1, granval, "]") + 1)
            granvalStr = set_granularity(granval, constGranArray, msfgSrc, filemodule.rowsel, pkkeyAr_UBound, PEimport)
        End If
        ' Callers read this collection by position: Samplestr, catstr, then UnLockstr and
        ' ChksumCol, or granvalStr for PE import. If an error occurs first, the collection is left
        ' partly filled.
        GivenCollection.Add(Samplestr)
        GivenCollection.Add(catstr)
        If PEimport = False Then
            GivenCollection.Add(UnLockstr)
            GivenCollection.Add(ChksumCol)
        Else
            GivenCollection.Add(granvalStr)
        End If
        CatArr = Nothing
        pkkeyArray = Nothing
        granArray = Nothing
        constGranArray = Nothing
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "Get_PKChksumCols", False, True)
    End Sub
    Private Sub Json_ImportExcelFormatdata(ByRef IRw As Integer, ByRef ValueStr As String, ByRef targetColstr As String, ByRef importstartcol As Integer, ByRef i As Integer, ByVal SwName As String, ByRef msfgDet As AxwingridCAERPV1.Axwingrid, ByVal Valuestartcol As Integer, ByVal valueendcol As Integer, ByVal SWGCCol As Integer, ByVal SWGRCol As Integer, ByVal catstr As String, ByVal SWcol As Integer, ByVal gstrform As String)
        On Error GoTo ErrHandler
        Dim flagmatch As Boolean = False
        importstartcol = -1
        Dim IterationString As String
        Dim colminusmin As String
        Dim j As Integer
        Dim nextRow As Integer
        Dim ShwVal As String
        Dim SameRowFLag As Boolean
        Dim SameRowstr As String
        Dim commaindex As Integer
        Dim stringBuilder As New System.Text.StringBuilder
        IterationString = msfgDet.TextMatrix(IRw, 2) ''setting Value in different variable since variable 2 used in SetingModgstrColval 
        ''Extracting collabel 
        commaindex = InStrRev(IterationString, ",") ''From the end 
        ' The ByVal valueendcol argument is replaced by the number after the last comma of column
        ' 2, e.g. "5,6,9" gives 9. With no comma, the whole text goes to Val, and text that is not
        ' a number gives 0.
        valueendcol = CInt(Val(Mid(IterationString, commaindex + 1))) ''Value after last comma
        colminusmin = msfgDet.TextMatrix(IRw, SWGCCol)
        ' This is only a capacity hint, estimated from the first value's length times the last
        ' column number.
        stringBuilder.EnsureCapacity((Len(msfgDet.TextMatrix(IRw, Valuestartcol)) + 1) * valueendcol)
        For j = Valuestartcol To valueendcol
            ShwVal = msfgDet.TextMatrix(IRw, j)
            ''inStrfunction added becasue sometimes col position in source && target file different and i.e replicated row 
            If InStr(1, "," & IterationString & ",", "," & j & ",", CompareMethod.Text) > 0 Then
                SameRowFLag = False
                SameRowstr = ""
                If ShwVal = "" Then
                    SameRowstr = SameRowstr & vbTab
                Else
                    SameRowstr = SameRowstr & ShwVal & vbTab
                    SameRowFLag = True
                End If
                ' targetColstr is rebuilt for every listed column. After the loop it holds only
                ' the target columns of the last listed column.
                targetColstr = colminusmin
                ' colminusmin must be numeric, or CShort raises. importstartcol stays -1 when no
                ' listed column is found.
                importstartcol = CShort(colminusmin)
                ''handle multiexcel values here 
                For nextRow = IRw + 1 To msfgDet.Rows - 1
                    If msfgDet.TextMatrix(nextRow, SWGRCol) = catstr And UCase(Trim(msfgDet.TextMatrix(nextRow, SWcol))) = SwName Then
                        Dim next_ShwVal As String
                        next_ShwVal = msfgDet.TextMatrix(nextRow, j)
                        If next_ShwVal = "" Then
                            SameRowstr = SameRowstr & vbTab
                        Else
                            SameRowstr = SameRowstr & next_ShwVal & vbTab
                            SameRowFLag = True
                        End If
                        i = nextRow
                        targetColstr = targetColstr & "^" & msfgDet.TextMatrix(nextRow, SWGCCol)
                    Else
                        Exit For
                    End If
                Next
                ' A column whose values are all empty adds no line. Lines after the first are
                ' joined with vbCrLf.
                If SameRowFLag = True Then
                    If flagmatch = False Then
                        flagmatch = True
                        stringBuilder.Append(SameRowstr)
                    Else
                        stringBuilder.Append(vbCrLf & SameRowstr) ''needed in case excel is used to handle multiple rows.
                    End If
                End If
            End If
        Next
        ValueStr = stringBuilder.ToString
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "Json_ImportExcelFormatdata", False, True)
    End Sub
    Private Sub import_listWithcols(ByRef StartRow As Integer, ByVal msfgDet As AxwingridCAERPV1.Axwingrid, ByVal catstr As String, ByVal SwName As String, ByVal Sourceflag As Boolean, ByRef ImportValue As String, ByRef targetColstr As String)
        On Error GoTo ErrHandler
        Dim i As Integer, j As Integer
        Dim vrname As String
        Dim PrevVrname As String
        Dim rowvalstr() As String
        Dim rowval_UB As Integer
        Dim targetCol() As String
        Dim targetColArr_UB As Integer
        Dim targfoundflag As Boolean
        vrname = ""
        PrevVrname = ""
        Dim newRowArr() As String = Nothing
        ''converting to hh9k
        ''This function just reads listwithcolumn formaule import into correctsourceformat(NB)
        targetColstr = msfgDet.TextMatrix(StartRow, 8)
        '''''''converted to hh9k till here 
        For i = StartRow To msfgDet.Rows - 1
            ''target changed to source
            '''''''converted to hh9k(2 times below)
            If msfgDet.TextMatrix(i, 7) = catstr And UCase(Trim(msfgDet.TextMatrix(i, 6))) = SwName Then
                If msfgDet.TextMatrix(i, 9) <> "" Then
                    'If the Var of next row is equal to vr of previous row, then Increase the dimension of existing array by 1 and validate the string and put it in the last value. 
                    ''increase dimension by one.

                    If vrname = "" Or Not vrname = msfgDet.TextMatrix(i, 9) Then
                        If vrname = "" Then
                            ReDim Preserve newRowArr(0)
                        Else
                            ReDim Preserve newRowArr(UBound(newRowArr) + 1)
                        End If
                        vrname = msfgDet.TextMatrix(i, 9) 'store the vr of global var into vr variable. 
                        newRowArr(UBound(newRowArr)) = vrname
                        PrevVrname = msfgDet.TextMatrix(i, 8)
                    End If
                    ' While the first name is read, targetColstr is still just the base from
                    ' column 8, and every label is appended. Later names are matched against that
                    ' list.
                    If PrevVrname = targetColstr Then 'if all row value is same 
                        PrevVrname = PrevVrname & "^" & msfgDet.TextMatrix(i, 10)
                        targetColstr = PrevVrname
                    Else 'same rows present
                        ' The label is already at the next expected position in targetColstr, so
                        ' the value lines up without padding.
                        If InStr(1, targetColstr & "^", PrevVrname & "^" & msfgDet.TextMatrix(i, 10) & "^") = 1 Then
                            PrevVrname = PrevVrname & "^" & msfgDet.TextMatrix(i, 10)
                        Else
                            'use which contain target excel format
                            If InStr(1, targetColstr & "^", "^" & msfgDet.TextMatrix(i, 10) & "^") > 0 Then 'target type contains same col values
                                ''finding Col value, corresponsing to imported type
                                rowvalstr = Split(Mid(targetColstr, Len(PrevVrname) + 2), "^")
                                If Mid(targetColstr, Len(PrevVrname) + 2) = "" Then
                                    rowval_UB = -1
                                Else
                                    rowval_UB = UBound(rowvalstr)
                                End If
                                For j = LBound(rowvalstr) To rowval_UB
                                    If Not rowvalstr(j) = "" Then
                                        If rowvalstr(j) = msfgDet.TextMatrix(i, 10) Then
                                            Exit For
                                        Else
                                            ''checking whether col in imported type is present in previous target type
                                            ''if present ignore
                                            If InStr(1, "^" & PrevVrname & "^", "^" & rowvalstr(j) & "^", CompareMethod.Text) = 0 Then
                                                PrevVrname = PrevVrname & "^" & rowvalstr(j)
                                                newRowArr(UBound(newRowArr)) = newRowArr(UBound(newRowArr)) & vbTab
                                            End If
                                        End If
                                    End If
                                Next
                            Else
                                ''any unsued col is added 
                                targetCol = Split(targetColstr, "^")
                                If targetColstr = "" Then
                                    targetColArr_UB = -1
                                Else
                                    targetColArr_UB = UBound(targetCol)
                                End If
                                targfoundflag = False
                                targetColstr = ""
                                For j = LBound(targetCol) To targetColArr_UB
                                    ''adding thr col A position based on comparing
                                    If targfoundflag = False And targetCol(j) > (msfgDet.TextMatrix(i, 10)) Then
                                        If Not targetColstr = "" Then
                                            targetColstr = targetColstr & "^"
                                        End If
                                        targetColstr = targetColstr & msfgDet.TextMatrix(i, 10)
                                        targfoundflag = True
                                        'adding empty value due to new column added at k th position
                                        AddeEmptyVal_ToImportString(CStr(j), newRowArr)
                                    End If
                                    ' A listed label that this entry skipped before the new one gets an
                                    ' empty value.
                                    If targfoundflag = False And j > UBound(Split(PrevVrname, "^")) Then
                                        PrevVrname = PrevVrname & "^" & targetCol(j)
                                        newRowArr(UBound(newRowArr)) = newRowArr(UBound(newRowArr)) & vbTab
                                    End If

                                    If Not targetColstr = "" Then
                                        targetColstr = targetColstr & "^"
                                    End If
                                    targetColstr = targetColstr & targetCol(j) 'newly added col loop
                                Next
                                ' A label that sorts after every listed one goes at the end.
                                If targfoundflag = False Then targetColstr = targetColstr & "^" & msfgDet.TextMatrix(i, 10)
                            End If
                            ''9 and 8th col is merged to one
                            PrevVrname = PrevVrname & "^" & msfgDet.TextMatrix(i, 10)
                        End If
                    End If
                    ' The value must contain "|". Without one, Mid gets a negative length and
                    ' raises.
                    If Sourceflag = True Then
                        ''removed hh9k only one type of closing constant type 
                        newRowArr(UBound(newRowArr)) = newRowArr(UBound(newRowArr)) & vbTab & Mid(msfgDet.TextMatrix(i, 14), 1, InStr(1, msfgDet.TextMatrix(i, 14), "|") - 1)
                    Else
                        newRowArr(UBound(newRowArr)) = newRowArr(UBound(newRowArr)) & vbTab & msfgDet.TextMatrix(i, 14)
                    End If
                    ' StartRow is left on the last row read so the caller can continue after it.
                    StartRow = i 'This code is to check the next row and gather the row data. 
                Else
                    Exit For
                End If
            Else
                Exit For
            End If
        Next
        ImportValue = Join(newRowArr, vbCrLf) ''store the value of newsarray in ImportValue.
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "import_listWithcols", False, True)
    End Sub
    Private Sub AddeEmptyVal_ToImportString(ByVal Position As String, ByRef valueArray() As String)
        On Error GoTo ErrHandler
        Dim i As Integer
        Dim row_spr() As String
        Dim row_UB As Integer
        ' The loop stops before the last element because that is the row the caller is still
        ' building, and the caller pads it itself.
        For i = LBound(valueArray) To UBound(valueArray) - 1
            row_spr = Split(valueArray(i), vbTab)
            If valueArray(i) = "" Then
                row_UB = -1
            Else
                row_UB = UBound(row_spr)
            End If
            ' Prefixing the field at Position with a tab makes Join insert one empty field before
            ' it, e.g. "v\ta\tb" with Position 1 becomes "v\t\ta\tb". A row that ends before
            ' Position has no value there to move and is kept as it is.
            If CInt(Position) <= row_UB Then row_spr(CInt(Position)) = vbTab & row_spr(CInt(Position))
            valueArray(i) = Join(row_spr, vbTab)
        Next
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "AddeEmptyVal_ToImportString", False, True)
    End Sub

End Module
