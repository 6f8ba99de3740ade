' Evaluates one formula keyword against a grid and either reads a value or, when PutFlag is set,
' writes one, returning the result as text. The keyword is the text before the first comma of
' argStr, and each Select Case branch parses its own comma-separated arguments, usually through
' Split with an ArgUbound check. Most branches pass the work to helpers such as GetOrSetArgValue,
' searchforindex, GetCurSetting or is_datapresent_in_source. The IO and CHK branches edit tagged
' values kept in column 20 of a grid row. GSTFLEX groups rows that share key-column values, writes
' a summary string into each of them, and then calls GetOrPutStr again in IO put mode for chosen
' columns. Row-level work relies on the shared current row frow and on the globals
' AvoidIOProcessFormula, GST_Software and importall, and any runtime error is logged at L0 while
' the result keeps whatever was set before the failure.
Partial Module ModProcessFormula
    Public Function GetOrPutStr(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByVal argStr As String, Optional ByVal PutFlag As Boolean = False, Optional ByVal changePic As Boolean = False) As String
        'putFlag function put else get
        'if putflag then function returns true or false

        Dim comparecheck As Boolean
        Dim onerowvalidexpr As Boolean
        Dim grouphierarchy As Boolean
        Dim ArgArr() As String
        Dim mainargarr() As String '|A|col|0`col1|1|
        Dim mainargubound As Integer
        Dim ArgUbound As Integer
        Dim getformstatus
        Dim gstcolnum As String
        Dim savedexprrow As String 'to show msg from row for shortof in expr other than current row
        Dim colsindex As Integer
        Dim colnum
        Dim checkflexstr As String
        Dim tempstr As String
        Dim tempstr2 As String
        Dim add1 As String
        Dim city As String
        Dim fromarr() As String
        Dim FromUbound As Integer
        Dim itemval As Double
        Dim actdate As String
        Dim stdt As String
        Dim enddt As String
        Dim pDate
        Dim tempexprval As String
        Dim copycurexprval As String
        Dim processgstflexnew As String 'specialstringvalue of col 35 before this function process ends
        Dim processgstflexold As String 'specialstringvalue of col 35 before this function process starts
        Dim ioval As Integer
        Dim getgridfromindex As AxwingridCAERPV1.Axwingrid
        Dim actualcurexprval As String
        Dim simvalarr() As String '|col1`col2`col3`|
        Dim simvalubound As Integer
        Dim grdval3
        Dim cellval As String
        Dim ind As Integer
        Dim categoryval As String
        Dim formcolindicator As String
        Dim nomaparr() As String
        Dim nomapubound As Integer
        Dim onlyexpr As Boolean
        Dim linkcolindarr() As String
        Dim linkcolindubound As Integer
        Dim colattribute As String
        Dim argcnt As Integer
        Dim in2 As Integer
        Dim mystr As String
        Dim ind2 As Integer
        Dim twoindargarr() As String '|row|col#col1
        Dim twoargindubound As Integer
        Dim postrowarr() As String
        Dim postrowubound As Integer
        Dim mypostgstflexrows As String
        Dim matchonlymapres
        Dim msfgwin As Object
        Dim frm1 As Object
        Dim triggerval As String
        Dim tmpval1 As String
        Dim chkval
        Dim avoidlinkproct As String
        Dim exprcolindarr() As String
        Dim exprcolindubound As Integer
        Dim cellstyle
        Dim ratewdv As Double
        Dim exprnewval As String
        Dim compareval As String
        Dim pincode As String
        Dim catnum As Integer
        Dim catstartrow As Integer
        Dim rowind As Integer
        Dim inds As Integer
        Dim searchinsplrow
        Dim ArgUUU As String
        Dim comparestr As String, comparesubstr As String, comparendstr As String
        Dim filenameval As String
        Dim filenamepart2 As String
        Dim spcolname As String
        Dim ssval As String
        Dim rowselind
        Dim catrownum As Integer
        Dim pdata As String
        Dim duedatetype As String
        Dim temp As Integer
        Dim inpos As Integer
        Dim exprvalarr() As String '|col1`col2`col3`|
        Dim exprvalubound As Integer
        Dim exprnextindstr As String
        ' Holds AvoidIOProcessFormula while GSTFLEX makes a nested IO put, so the global flag can
        ' be set back to the caller's value afterwards.
        Dim oldavoidio As Byte
        Dim tmpval As String
        Dim mycolatt As String
        Dim colwidthval
        ' One running total for each entry of the summed-column list, kept as text; Val of an
        ' empty slot is 0, so the first addition starts from zero.
        Dim exprresarr() As String
        Dim legth As Double
        Dim comarr() As String
        Dim coubound As Integer
        Dim arr2() As String
        Dim nubound As Integer
        Dim eachrowonecateg()
        Dim exedettype As String
        Dim batchnotype As String
        Dim fromstr As String
        Dim COMMAval As String
        Dim sDate

        ' The untyped locals are cleared first; msfgwin is the form that hosts the grid, and only
        ' the MWINDCHILD branch reads it, through its msfg1 member.
        pDate = Nothing
        msfgwin = msfg1.FindForm()
        sDate = Nothing
        matchonlymapres = Nothing
        searchinsplrow = Nothing
        grdval3 = Nothing
        cellstyle = Nothing

        ' From here on any runtime error, such as reading past the end of a short split array or a
        ' failed CByte or CDate, jumps to L0, and the caller receives whatever result had been
        ' assigned before the failure.
        On Error GoTo L0
        GetOrPutStr = ""

        ' The keyword is the trimmed, upper-cased text before the first comma, so "gstflex,@7|..."
        ' gives GSTFLEX; when GST_Software is 1, an argument with no comma is taken whole, which
        ' lets bare keywords such as VCGOINGON work.
        If GST_Software = 1 Then
            If InStr(1, argStr, ",") = 0 Then
                ArgUUU = UCase(Trim(argStr))
            Else
                ArgUUU = UCase(Trim(Mid(argStr, 1, InStr(1, argStr, ",") - 1)))
            End If
        Else
            ArgUUU = UCase(Trim(Mid(argStr, 1, InStr(1, argStr, ",") - 1)))
        End If

        ' ioval stays -1 when no grid row is resolved; the IO and CHK branches then apply
        ' GetOrSetArgValue to the argument text itself instead of to column 20 of a row.
        ioval = -1
        tmpval1 = ""
        checkflexstr = ""
        exprnewval = ""
        mypostgstflexrows = ""
        colattribute = ""
        copycurexprval = ""
        processgstflexnew = ""
        savedexprrow = ""
        compareval = ""

        ' Each Case parses argStr on its own; Split keeps the keyword at index 0, so in most
        ' branches the first real argument is ArgArr(1).
        Select Case UCase(Trim(ArgUUU))
            Case "IOCELL", "IO"
                ArgArr = Split(argStr, ",")
                If argStr = "" Then
                    ArgUbound = -1
                Else
                    ArgUbound = UBound(ArgArr)
                End If
                ' The long form IOCELL,column,row,value is used as split and needs at least a
                ' column and a row; the short form IO,rowINcolumn[,value] is rewritten below into
                ' the same slot order.
                If UCase(Trim(ArgUUU)) = "IOCELL" Then
                    If ArgUbound < 2 Then
                        Exit Function
                    End If
                Else
                    If UCase(Trim(ArgUUU)) = "IO" Then
                        If ArgUbound < 1 Then
                            Exit Function
                        End If
                        If ArgUbound > 1 Then
                            tmpval1 = ArgArr(2)
                        End If
                        'IO,Column@SourceColnum IN CategoryN,Conversation
                        If InStr(1, ArgArr(1), "@") > 0 Then
                            ' A reference that contains "@" is treated as a group reference and is
                            ' not looked up as a row, unless it starts with "@" and
                            ' Check_AtContainsIndex returns 1; the start position is 1 in both
                            ' cases, so the "@" stays in the row text.
                            grouphierarchy = True
                            If InStr(1, ArgArr(1), "@") = 1 Then
                                If Check_AtContainsIndex(ArgArr(1)) = 1 Then
                                    grouphierarchy = False
                                End If
                            End If
                            temp = 1
                        Else
                            temp = 1
                        End If

                        ' The last "IN" separates row from column. For "IO,5IN12,I", ArgArr(1) is
                        ' "5IN12", inpos is 2, tempstr is "5" and tempstr2 is "12", so after
                        ' reshaping ArgArr holds column 12 at index 1, row 5 at index 2 and "I" at
                        ' index 3, the same order IOCELL uses.
                        inpos = InStrRev(ArgArr(1), "IN", , vbTextCompare)
                        tempstr = Trim(Mid(ArgArr(1), temp, inpos - temp))
                        tempstr2 = Trim(Mid(ArgArr(1), inpos + 2))
                        ' ReDim Preserve trims or grows the split array to exactly the slots in
                        ' use, so the ArgUbound recomputed below is 2 without a value and 3 with
                        ' one.
                        ReDim Preserve ArgArr(1)
                        ArgArr(1) = tempstr2
                        ReDim Preserve ArgArr(2)
                        ArgArr(2) = tempstr

                        If Not Trim(tmpval1) = "" Then
                            ReDim Preserve ArgArr(3)
                            ArgArr(3) = tmpval1
                        End If

                        ArgUbound = UBound(ArgArr)
                    End If
                End If
                ' An "@name" row is resolved with searchforindex, and a number is taken as the row
                ' itself; any other text leaves ioval at -1.
                If Mid(Trim(ArgArr(2)), 1, 1) = "@" And grouphierarchy = False Then 'initialize for update purpose
                    ioval = searchforindex(msfg1, Mid(Trim(ArgArr(2)), 2), 0, 1, False, 0, "")
                ElseIf IsNumeric(ArgArr(2)) Then
                    ioval = Val(Trim(ArgArr(2)))
                End If

                ' Put mode returns "FALSE" unless the write completes, and it needs exactly four
                ' slots with a non-empty value; any value other than I, in any case, is stored as
                ' O.
                If PutFlag Then
                    GetOrPutStr = "FALSE"
                    If Not ArgUbound = 3 Then
                        Exit Function
                    End If
                    If Trim(ArgArr(3)) = "" Then
                        Exit Function
                    End If
                    ' Entries are addressed by the key "^column|", with "^" as separator and "±I±"
                    ' as marker; when no row was resolved, the string from GetOrSetArgValue is
                    ' returned as is instead of TRUE or FALSE.
                    If ioval = -1 Then
                        GetOrPutStr = GetOrSetArgValue(Trim(ArgArr(2)), "^" & Trim(ArgArr(1)) & "|", "^", "±I±", True, IIf(UCase(Trim(ArgArr(3))) = "I", "I", "O"))
                    Else
                        GetOrPutStr = GetOrSetArgValue(msfg1.TextMatrix(ioval, 20), "^" & Trim(ArgArr(1)) & "|", "^", "±I±", True, IIf(UCase(Trim(ArgArr(3))) = "I", "I", "O"))
                        ' A non-empty result is taken as the new column 20 text; an empty one
                        ' means nothing was written, and the call reports FALSE.
                        If GetOrPutStr <> "" Then
                            ' The undo entry is recorded before column 20 is overwritten, and only
                            ' when the requested style differs from the one left in cellstyle; an
                            ' empty current style counts as O, so asking for O on such a cell
                            ' records nothing.
                            If IsIOCell(msfg1, ioval, Val(Trim(ArgArr(1))), cellstyle, "", "", "", "", "") = True Then
                                If UCase(Trim(ArgArr(3))) <> UCase(Trim(cellstyle)) Then
                                    If Not (cellstyle = "" And UCase(Trim(ArgArr(3))) = "O") Then
                                        UndoEventFlag = 1
                                        AddToUndoGrid(msfg1.FindForm, msfg1, ioval, Val(Trim(ArgArr(1))), cellstyle, UCase(Trim(ArgArr(3))), "IOCONVERSION", False)
                                    End If
                                End If
                                ' The empty style becomes O here so that convert_IO_Click_event
                                ' receives a definite old style when the picture is refreshed.
                                If cellstyle = "" Then
                                    cellstyle = "O"
                                End If
                            End If
                            msfg1.TextMatrix(ioval, 20) = GetOrPutStr
                            ' changePic decides whether the cell's display is refreshed as well;
                            ' the nested GSTFLEX calls pass True.
                            If changePic Then
                                convert_IO_Click_event(msfg1, ioval, Val(Trim(ArgArr(1))), UCase(Trim(ArgArr(3))), True, cellstyle)
                            End If
                            GetOrPutStr = "TRUE"
                        Else
                            GetOrPutStr = "FALSE"
                        End If
                    End If
                Else
                    If ioval = -1 Then
                        GetOrPutStr = IIf(UCase(Trim(GetOrSetArgValue(Trim(ArgArr(2)), "^" & Trim(ArgArr(1)) & "|", "^", "±I±", False, ""))) = "I", "I", "O")
                    Else
                        GetOrPutStr = IIf(UCase(Trim(GetOrSetArgValue(msfg1.TextMatrix(ioval, 20), "^" & Trim(ArgArr(1)) & "|", "^", "±I±", False, ""))) = "I", "I", "O")
                    End If
                End If

            Case "CHECKBOX", "CHK"
                ArgArr = Split(argStr, ",")
                If argStr = "" Then
                    ArgUbound = -1
                Else
                    ArgUbound = UBound(ArgArr)
                End If
                If UCase(Trim(ArgUUU)) = "CHECKBOX" Then
                    If ArgUbound < 2 Then
                        Exit Function
                    End If
                Else
                    If UCase(Trim(ArgUUU)) = "CHK" Then
                        If ArgUbound < 1 Then
                            Exit Function
                        End If
                        If ArgUbound > 1 Then
                            tmpval1 = ArgArr(2)
                        End If
                        ' Unlike IO, the row text starts at the "@" and the first "IN" after it is
                        ' used, so any text before the "@" is dropped; "CHK,3IN4,Y" gives column
                        ' 4, row 3, value Y.
                        If InStr(1, ArgArr(1), "@") > 0 Then
                            temp = InStr(1, ArgArr(1), "@")
                        Else
                            temp = 1
                        End If

                        inpos = InStr(temp, ArgArr(1), "IN", vbTextCompare)
                        tempstr = Trim(Mid(ArgArr(1), temp, inpos - temp))
                        tempstr2 = Trim(Mid(ArgArr(1), inpos + 2))
                        ReDim Preserve ArgArr(1)
                        ArgArr(1) = tempstr2
                        ReDim Preserve ArgArr(2)
                        ArgArr(2) = tempstr

                        If Not Trim(tmpval1) = "" Then
                            ReDim Preserve ArgArr(3)
                            ArgArr(3) = tmpval1
                        End If

                        ArgUbound = UBound(ArgArr)
                    End If
                End If
                ' The "@" reference is always looked up here, without the group check that the IO
                ' branch makes.
                If Mid(Trim(ArgArr(2)), 1, 1) = "@" Then
                    ioval = searchforindex(msfg1, Mid(Trim(ArgArr(2)), 2), 0, 1, False, 0, "")
                ElseIf IsNumeric(ArgArr(2)) Then
                    ioval = Val(Trim(ArgArr(2)))
                End If

                If PutFlag Then
                    GetOrPutStr = "FALSE"
                    If Not ArgUbound = 3 Then
                        Exit Function
                    End If
                    If Trim(ArgArr(3)) = "" Then
                        Exit Function
                    End If
                    ' Only Y or YES, in any case, store 1; every other non-empty value stores 0,
                    ' under the marker "±C±".
                    chkval = IIf(UCase(Trim(ArgArr(3))) = "Y" Or UCase(Trim(ArgArr(3))) = "YES", "1", "0")
                    If ioval = -1 Then
                        GetOrPutStr = GetOrSetArgValue(Trim(ArgArr(2)), "^" & Trim(ArgArr(1)) & "|", "^", "±C±", True, chkval)
                    Else
                        GetOrPutStr = GetOrSetArgValue(msfg1.TextMatrix(ioval, 20), "^" & Trim(ArgArr(1)) & "|", "^", "±C±", True, chkval)
                        If GetOrPutStr <> "" Then
                            msfg1.TextMatrix(ioval, 20) = GetOrPutStr
                            If changePic Then
                                ' SwtchChkBox redraws the box from the 1 or 0 just stored, and
                                ' only when changePic is set.
                                SwtchChkBox(msfg1, ioval, Val(Trim(ArgArr(1))), Val(chkval), False)
                            End If
                            GetOrPutStr = "TRUE"
                        Else
                            GetOrPutStr = "FALSE"
                        End If
                    End If
                Else
                    If ioval = -1 Then
                        GetOrPutStr = Trim(GetOrSetArgValue(Trim(ArgArr(2)), "^" & Trim(ArgArr(1)) & "|", "^", "±C±", False, ""))
                    Else
                        GetOrPutStr = Trim(GetOrSetArgValue(msfg1.TextMatrix(ioval, 20), "^" & Trim(ArgArr(1)) & "|", "^", "±C±", False, ""))
                    End If
                    ' A stored 1 reads as Y and any other stored value as N; a missing entry stays
                    ' empty, so callers can tell an unset box from an unchecked one.
                    If GetOrPutStr <> "" Then
                        GetOrPutStr = IIf(GetOrPutStr = "1", "Y", "N")
                    End If
                End If

            Case "IGNSYMBOL"
                ' The layout is IGNSYMBOL,mode,text; the text is everything after the second
                ' comma, commas included.
                tmpval1 = Mid(argStr, InStr(1, argStr, ",") + 1)
                tmpval = Mid(tmpval1, 1, InStr(1, tmpval1, ",") - 1)
                tmpval1 = Mid(tmpval1, InStr(1, tmpval1, ",") + 1)
                'to remove specified symbol from string
                If tmpval = "T1" Then
                    ' Mode T1, compared case-sensitively, strips every slash, space, backslash and
                    ' hyphen and then the leading zeros, so "00 12/3-4" becomes "001234" and then
                    ' "1234"; a text made only of zeros and those symbols ends up empty. Other
                    ' modes return the text unchanged.
                    For ind2 = 1 To Len("/ \-")
                        If InStr(1, tmpval1, Mid("/ \-", ind2, 1), vbBinaryCompare) > 0 Then
                            tmpval1 = Replace(tmpval1, Mid("/ \-", ind2, 1), "")
                        End If
                    Next
                    Do While Left(tmpval1, 1) = "0"
                        tmpval1 = Mid(tmpval1, 2)
                    Loop
                End If
                GetOrPutStr = tmpval1

            Case "OPTION"
                ArgArr = Split(argStr, ",")
                If argStr = "" Then
                    ArgUbound = -1
                Else
                    ArgUbound = UBound(ArgArr)
                End If
                ' The layout is OPTION,name[,index[,EDITVAL]]; an empty name returns empty.
                If Trim(ArgArr(1)) = "" Then
                    Exit Function
                End If

                If ArgUbound = 3 Then
                    grdval3 = ArgArr(3)
                End If

                ' A fourth argument of EDITVAL, in any case, reads from the settings form's
                ' options grid; otherwise the first MsfgInter grid of the main form is used.
                If UCase(grdval3) = "EDITVAL" Then
                    frm1 = frmSettings.MsfgOptionsGrid
                Else
                    frm1 = frmmain.MsfgInter(0)
                End If

                ' The index defaults to 0; a given index goes through CByte, so a value outside 0
                ' to 255 raises an error that ends at L0 with an empty result.
                Select Case ArgUbound
                    Case 1
                        GetOrPutStr = GetCurSetting(frm1, ArgArr(1), 0, False, "", False)
                    Case Is >= 2
                        GetOrPutStr = GetCurSetting(frm1, ArgArr(1), CByte(Val(ArgArr(2))), False, "", False)
                End Select
                frm1 = Nothing

            Case "GETFLEXVALS"
                ' Both flex keywords share GetFlexValues with the same marker; the last argument
                ' asks for a count instead of the values.
                GetOrPutStr = GetFlexValues(argStr, "±s±", False)

            Case "GETFLEXCOUNT"
                GetOrPutStr = GetFlexValues(argStr, "±s±", True)

            Case "SCHCOUNT"
                ArgArr = Split(argStr, ",")
                If argStr = "" Then
                    ArgUbound = -1
                Else
                    ArgUbound = UBound(ArgArr)
                End If
                GetOrPutStr = frmTB.GetSchCount(UCase(ArgArr(1)))

            Case "COLWIDTH"
                ' The current width spec in row 1, column 31 is saved first so it can be restored
                ' if SetColWidth rejects the new one; in get mode this branch does nothing else.
                colwidthval = msfg1.TextMatrix(1, 31)
                ArgArr = Split(argStr, ",")
                If argStr = "" Then
                    ArgUbound = -1
                Else
                    ArgUbound = UBound(ArgArr)
                End If
                If PutFlag Then
                    getformstatus = False
                    ' The group path is taken only when ay_First_part is at least 2018, the
                    ' current row's column 0 contains "+", and the grid is MSFGFORM1 on FRMFORMS
                    ' or MSFG1 on FRMFBT.
                    If ay_First_part >= 2018 Then
                        If InStr(1, msfg1.TextMatrix(frow, 0), "+") > 0 Then
                            If UCase(Trim(getGridname(msfg1))) = "MSFGFORM1" And UCase(Trim(msfg1.FindForm.Name)) = "FRMFORMS" Then
                                getformstatus = True
                            ElseIf UCase(Trim(getGridname(msfg1))) = "MSFG1" And UCase(Trim(msfg1.FindForm.Name)) = "FRMFBT" Then
                                getformstatus = True
                            End If
                        End If
                    End If
                    If getformstatus = True Then 'SWT indicator setting
                        ArgArr(1) = Replace(ArgArr(1), "/", "\")
                        ' Walks up from the row above frow while column 0 matches frow's; ind ends
                        ' on the first row that differs, or at -1 if none does. If rows 7 to 10
                        ' share frow 10's value and row 6 differs, ind is 6 and the spec goes to
                        ' row 8.
                        For ind = frow - 1 To 0 Step -1
                            If msfg1.TextMatrix(frow, 0) <> msfg1.TextMatrix(ind, 0) Then
                                Exit For
                            End If
                        Next
                        msfg1.TextMatrix(ind + 2, 31) = ArgArr(1)
                    Else
                        ArgArr(1) = Replace(ArgArr(1), "/", "\")
                        ' While ay_First_part is below 2021 the spec is always rewritten and
                        ' applied; from 2021 on, only when it differs from what row 1 already
                        ' holds. A result other than True from SetColWidth restores the saved
                        ' spec.
                        If (ay_First_part < 2021) Or Not (msfg1.TextMatrix(1, 31) = ArgArr(1)) Then
                            msfg1.TextMatrix(1, 31) = ArgArr(1)
                            If Not SetColWidth(msfg1, 0, "", False) = True Then
                                msfg1.TextMatrix(1, 31) = colwidthval
                            End If
                        End If
                    End If
                End If

            Case "GETTBVAL"
                ArgArr = Split(argStr, ",")
                If argStr = "" Then
                    ArgUbound = -1
                Else
                    ArgUbound = UBound(ArgArr)
                End If

                ' The layout is GETTBVAL,account,column,flag,flag; both flag slots must be present
                ' even when empty, and only the exact words SEARCHINSPLROW and MATCHONLYMAPRES
                ' turn the options on.
                If UCase(Trim(ArgArr(3))) = "SEARCHINSPLROW" Then
                    searchinsplrow = True
                End If
                If UCase(Trim(ArgArr(4))) = "MATCHONLYMAPRES" Then 'Ad hoc solution for FBT key value axis coming
                    matchonlymapres = True
                End If

                rowselind = GetAcountRow(msfg1, ArgArr(1), "", "", searchinsplrow, matchonlymapres)
                ' PYCR and PYDR map to the fixed columns 2 and 1; any other name goes through
                ' getcolnum, and the next check treats -1 from either lookup as not found.
                Select Case UCase(Trim(ArgArr(2)))
                    Case "PYCR"
                        colnum = CByte(2)
                    Case "PYDR"
                        colnum = CByte(1)
                    Case Else
                        colnum = getcolnum(ArgArr(2), msfg1, 0, "", False)
                End Select
                If rowselind <> -1 And colnum <> -1 Then
                    GetOrPutStr = msfg1.TextMatrix(rowselind, colnum)
                End If

                ' Values from columns 1, 2, 8 and 9 lose their thousands commas, so "1,20,000" is
                ' returned as "120000".
                If colnum = CByte(8) Or colnum = CByte(9) Or colnum = CByte(1) Or colnum = CByte(2) Then
                    GetOrPutStr = Replace(GetOrPutStr, ",", "") 'value in gsp_value form should be returned
                End If

            Case "FRM16TDS" 'for frm16parts only
                ArgArr = Split(argStr, ",")
                If argStr = "" Then
                    ArgUbound = -1
                Else
                    ArgUbound = UBound(ArgArr)
                End If
                If ArgUbound < 2 Then
                    Exit Function
                End If

                ' The second character of the first argument goes to get_date, which fills sDate
                ' and pDate as the bounds used below.
                Call get_date(Mid(ArgArr(1), 2, 1), sDate, pDate) 'last day of sel fin yr

                ''added because of 18-D and 18-S data came order in form16
                For ind = 1 To frmform16.MSFGform16.Rows - 1
                    ' Rows with an empty column 2 are skipped. A row counts when its column 2 date
                    ' lies between sDate and pDate inclusive: the first DateDiff is zero or less
                    ' when the row date is on or after sDate, and the second is zero or more when
                    ' it is on or before pDate.
                    If Trim(frmform16.MSFGform16.TextMatrix(ind, 2)) <> "" Then
                        'sdate is before to creditdate of txn and pdate is after creditdate of txn so pass
                        If DateDiff(DateInterval.Day, CDate(datevalidity(Trim(frmform16.MSFGform16.TextMatrix(ind, 2)))), CDate(datevalidity(sDate))) <= 0 And DateDiff(DateInterval.Day, CDate(datevalidity(Trim(frmform16.MSFGform16.TextMatrix(ind, 2)))), CDate(datevalidity(pDate))) >= 0 Then
                            ' The running total is kept in the result string itself; Val of the
                            ' initial empty result is 0, and if no row qualifies the result stays
                            ' empty rather than 0.
                            GetOrPutStr = Val(GetOrPutStr) + val_clear_coma(frmform16.MSFGform16.TextMatrix(ind, ArgArr(2)))
                        End If
                    End If
                Next 'to calc totals

            Case "UPPER"
                argcnt = InStr(1, argStr, ",")
                ' Everything after the first comma is converted, commas included, so "UPPER,ab,c"
                ' gives "AB,C".
                pdata = Mid(argStr, argcnt + 1, Len(argStr) - argcnt)
                GetOrPutStr = UCase(pdata)

            Case "LOWER"
                argcnt = InStr(1, argStr, ",")
                pdata = Mid(argStr, argcnt + 1, Len(argStr) - argcnt)
                GetOrPutStr = LCase(pdata)

            Case "EXEDET"
                exedettype = UCase(Trim(Mid(argStr, InStr(1, argStr, ",") + 1)))
                ' Each keyword returns one global or helper value; an unknown keyword leaves the
                ' result empty, and GSTDEMO always returns N.
                Select Case exedettype
                    Case "BATCH"
                        GetOrPutStr = batchno
                    Case "BIGFIRM_LIC"
                        GetOrPutStr = BigFirmLic
                    Case "IS_SRVR"
                        GetOrPutStr = IsServerLic
                    Case "POWER_USR_COND_CHK"
                        GetOrPutStr = PowerUserCanEditCondChk(True)
                    Case "SERVER_TYPE"
                        GetOrPutStr = LicTypeCondChk(ServerType, "SERVERTYPE", True)
                    Case "BIGFIRM_TYPE"
                        GetOrPutStr = LicTypeCondChk(BigFirmType, "BIGFIRMTYPE", True)
                    Case "SERVER_LICCOUNT"
                        GetOrPutStr = CommonObj.get_ServerLicCount_InDll
                    Case "GST"
                        If GST_Software = 1 Then
                            GetOrPutStr = "Y"
                        Else
                            GetOrPutStr = "N"
                        End If
                    Case "GSTDEMO"
                        GetOrPutStr = "N"
                End Select

            Case "MAINNEGATIVESUM"
                ArgArr = Split(argStr, ",")
                If argStr = "" Then
                    ArgUbound = -1
                Else
                    ArgUbound = UBound(ArgArr)
                End If
                ' The category name and the second argument go to SumCat_negativeVal; Val turns a
                ' non-numeric second argument into 0.
                GetOrPutStr = SumCat_negativeVal(msfg1, ArgArr(1), Val(ArgArr(2)))

            Case "LEN"
                ' The length counts every character after the first comma, so "LEN,ab,c" returns
                ' 4.
                pdata = Mid(argStr, InStr(1, argStr, ",") + 1)
                GetOrPutStr = Len(pdata)

            Case "ARGVAL"
                pdata = Mid(argStr, InStr(1, argStr, ",") + 1)
                ' The layout is ARGVAL,name,text: the value is looked up in text between
                ' "%S%name%M%" and "%E%", and the text may itself contain commas.
                tempstr = Trim(Mid(pdata, 1, InStr(1, pdata, ",") - 1))
                tempstr2 = Mid(pdata, InStr(1, pdata, ",") + 1)
                GetOrPutStr = GetOrSetArgValue(tempstr2, "%S%" & tempstr & "%M%", "%E%", "", False, "")

            Case "SWCREATBATCH"
                pdata = Mid(argStr, InStr(1, argStr, ",") + 1)
                tempstr2 = ""
                ' Takes the text between the first two "±N±" markers, keeps what follows its last
                ' "\VC", then cuts at the first backslash: "x±N±C:\a\VC12\b±N±" gives
                ' "C:\a\VC12\b", then "12\b", then "12". Without a marker the result is empty.
                If InStr(1, pdata, "±N±", vbTextCompare) > 0 Then
                    pdata = Mid(pdata, InStr(1, pdata, "±N±", vbTextCompare) + 3)
                    tempstr2 = Mid(pdata, 1, InStr(1, pdata, "±N±", vbTextCompare) - 1)
                    If InStr(1, tempstr2, "\VC", vbTextCompare) > 0 Then
                        tempstr2 = Mid(tempstr2, InStrRev(tempstr2, "\VC", , vbTextCompare) + 3)
                    End If
                    If InStr(1, tempstr2, "\") > 0 Then
                        tempstr2 = Mid(tempstr2, 1, InStr(1, tempstr2, "\") - 1)
                    End If
                End If
                GetOrPutStr = tempstr2

            Case "ITRDET"
                batchnotype = UCase(Trim(Mid(argStr, InStr(1, argStr, ",") + 1)))
                Select Case batchnotype
                    Case "CURITR"
                        ' Only CURITR is handled; it returns the stored value with every "Form"
                        ' removed, ignoring case, and trimmed.
                        GetOrPutStr = Trim(Replace(itr_alreadyentered, "Form", "", 1, , vbTextCompare))
                End Select

            Case "NAMEPART"
                ' Mid from position 10 skips "NAMEPART,"; the last comma separates the text from
                ' the part number, so "NAMEPART,A, B,2" passes "A, B" and part 2, which must fit
                ' in a CByte.
                pdata = Mid(argStr, 10)
                temp = InStrRev(pdata, ",")
                tempstr2 = Mid(pdata, temp + 1)
                pdata = Mid(pdata, 1, temp - 1)
                GetOrPutStr = Trim(get_name_part("", pdata, CByte(tempstr2), 1, False))

            Case "WDVRATE"
                ArgArr = Split(argStr, ",")
                If argStr = "" Then
                    ArgUbound = -1
                Else
                    ArgUbound = UBound(ArgArr)
                End If
                ' The layout is WDVRATE,value,rate,start,length,end, and all six slots are
                ' required.
                If ArgUbound < 5 Then
                    Exit Function
                End If
                itemval = Val(ArgArr(1))
                ratewdv = Val(ArgArr(2))
                stdt = ArgArr(3)
                legth = ArgArr(4)
                ' A rate above the item value, or a length of zero or less, returns "0" at once
                ' without calling wdvrateformula; the length slot converts implicitly to Double,
                ' so non-numeric text raises an error caught at L0.
                If ratewdv > itemval Or legth <= 0 Then Return "0"
                enddt = ArgArr(5)
                stdt = datevalidity(stdt)
                enddt = datevalidity(enddt)
                GetOrPutStr = wdvrateformula(itemval, ratewdv, stdt, legth, enddt)

            Case "HPCOUNT"
                ' Each data-present check reads the columns to ignore from the global constant
                ' AvoidCols_IsDatapresentInSource and passes a section code to
                ' frmmain.is_datapresent_in_source; HPCOUNT asks for the total only when that
                ' check returns 1.
                checkflexstr = Trim(GetGlobalConstantValue("AvoidCols_IsDatapresentInSource", ""))
                If frmmain.is_datapresent_in_source("2", checkflexstr) = 1 Then
                    GetOrPutStr = frmmain.GetTotalHouseProperty()
                Else
                    GetOrPutStr = "0"
                End If

            Case "CGEXISTS"
                checkflexstr = Trim(GetGlobalConstantValue("AvoidCols_IsDatapresentInSource", ""))
                GetOrPutStr = frmmain.is_datapresent_in_source("5", checkflexstr)

            Case "OIEXISTS"
                checkflexstr = Trim(GetGlobalConstantValue("AvoidCols_IsDatapresentInSource", ""))
                GetOrPutStr = frmmain.is_datapresent_in_source("6", checkflexstr)

            Case "PGBUSEXISTS"
                checkflexstr = Trim(GetGlobalConstantValue("AvoidCols_IsDatapresentInSource", ""))
                GetOrPutStr = frmmain.is_datapresent_in_source("3", checkflexstr)

            Case "PROEXIST"
                checkflexstr = Trim(GetGlobalConstantValue("AvoidCols_IsDatapresentInSource", ""))
                GetOrPutStr = frmmain.is_datapresent_in_source("3.02", checkflexstr)

            Case "SPLBUSONLY", "SPBUSONLY"
                checkflexstr = Trim(GetGlobalConstantValue("AvoidCols_IsDatapresentInSource", ""))
                ind = 0
                ' Returns 1 only when sections 3 and 3.00.02 report data and neither 3.01 nor 3.02
                ' does; every other combination returns 0.
                If frmmain.is_datapresent_in_source("3", checkflexstr) = 1 Then
                    If frmmain.is_datapresent_in_source("3.00.02", checkflexstr) = 1 Then
                        If frmmain.is_datapresent_in_source("3.01", checkflexstr) = 0 And frmmain.is_datapresent_in_source("3.02", checkflexstr) = 0 Then
                            ind = 1
                        End If
                    End If
                End If
                GetOrPutStr = ind

            Case "COMMA"
                COMMAval = Trim(Mid(argStr, InStr(1, argStr, ",") + 1))
                GetOrPutStr = currformat(COMMAval, True, "", False, False)

            Case "GSTFORMMENU"
                If Not PutFlag Then
                    ' Get mode only: the text after the first comma is split at its next comma
                    ' into a file name and a second part, and that second part may contain further
                    ' commas.
                    pdata = Mid(argStr, InStr(1, argStr, ",") + 1)
                    filenameval = Trim(Mid(pdata, 1, InStr(1, pdata, ",") - 1))
                    filenamepart2 = Mid(pdata, InStr(1, pdata, ",") + 1)
                    Call GSTFormmenuvisibility(filenameval, filenamepart2)
                End If

            Case "COPYPASTEROW"
                If PutFlag Then
                    ' Put mode only; the whole argument string goes to Copy_PasteRow, which parses
                    ' it itself.
                    Copy_PasteRow(msfg1, argStr)
                End If

            Case "FINDDUPLICATE" 'SearchforCategory,CatN,,Column1~Column2~ColumnN
                ' Mid from position 15 skips "FINDDUPLICATE,"; slots 0 and 1 give the category
                ' number, slot 2 is the category searched from that number, and slot 3 lists the
                ' columns to check.
                pdata = Mid(argStr, 15)
                ArgArr = Split(pdata, ",")
                If pdata = "" Then
                    ArgUbound = -1
                Else
                    ArgUbound = UBound(ArgArr)
                End If
                catnum = Get_reqRowNum(ArgArr(0), ArgArr(1))
                catrownum = searchforcategory(msfg1, ArgArr(2), catnum, 0, "")
                GetOrPutStr = FindDuplicate(msfg1, catrownum, ArgArr(2), ArgArr(3))

            Case "ROWCRC" 'actual example CRC#ColChk~NAMB
                ' Mid from position 8 skips "ROWCRC,"; slot 0 is a row name with an optional
                ' leading "@", slot 1 is the column spec, and an unknown name leaves the result
                ' empty.
                pdata = Mid(argStr, 8)
                ArgArr = Split(pdata, ",")
                If pdata = "" Then
                    ArgUbound = -1
                Else
                    ArgUbound = UBound(ArgArr)
                End If
                categoryval = ArgArr(0)
                If InStr(1, categoryval, "@") = 1 Then categoryval = Mid(categoryval, 2)
                inds = searchforindex(msfg1, categoryval, 0, 0, False, 1, "")
                If Not inds = -1 Then
                    GetOrPutStr = Rowcrc(msfg1, inds, ArgArr(1))
                End If

            Case "VCGOINGON"
                ' These two keywords report the global progress flags as TRUE or FALSE.
                If VCChangePro = 1 Then
                    GetOrPutStr = "TRUE"
                Else
                    GetOrPutStr = "FALSE"
                End If

            Case "YRCHGOINGON"
                If YearChangePro = 1 Then
                    GetOrPutStr = "TRUE"
                Else
                    GetOrPutStr = "FALSE"
                End If

            Case "XMLTAGVAL"
                ArgArr = Split(argStr, ",")
                If argStr = "" Then
                    ArgUbound = -1
                Else
                    ArgUbound = UBound(ArgArr)
                End If
                GetOrPutStr = Get_jsonfileVal_For_xmltag(ArgArr(1), frmmain.Msfg_JSONFILEDATA)

            Case "XMLPATHEXISTS"
                ArgArr = Split(argStr, ",")
                If argStr = "" Then
                    ArgUbound = -1
                Else
                    ArgUbound = UBound(ArgArr)
                End If
                GetOrPutStr = XMLPathExists(ArgArr(1), msfg1)

            Case "MWINDCHILD"
                ' msfgwin is late-bound, so its msfg1 member is resolved at run time. The row
                ' comes from the side grid's rowselsub when msfgswindex is set, else from
                ' temp_rwselsub, else from rowselsub; column 8 is returned with an "@" prefix, the
                ' form that IO and ROWCRC accept as a row reference.
                getgridfromindex = msfgwin.msfg1
                If Not msfgswindex = -1 Then
                    GetOrPutStr = "@" & Trim(frmmain.MSFGsw(msfgswindex).TextMatrix(rowselsub, 8))
                ElseIf Not temp_rwselsub = -1 Then
                    GetOrPutStr = "@" & Trim(getgridfromindex.TextMatrix(temp_rwselsub, 8))
                Else
                    GetOrPutStr = "@" & Trim(getgridfromindex.TextMatrix(rowselsub, 8))
                End If

            Case "ISGSTSAVED"
                ArgArr = Split(argStr, ",")
                If argStr = "" Then
                    ArgUbound = -1
                Else
                    ArgUbound = UBound(ArgArr)
                End If
                ' The current and history status values are joined with ";" and the whole string
                ' is wrapped in ";" so that only whole entries match: "A;PE" becomes ";A;PE;" and
                ' returns P, while "PEX" does not match. No match returns empty.
                mystr = UCase(Trim(getSpaceColSpecialStringValues(ArgArr(1), "JSONSTATUS", 0)))
                mystr = mystr & ";" & UCase(Trim(getSpaceColSpecialStringValues(ArgArr(1), "JSONSTATUS_HISTORY", 0)))
                If InStr(1, ";" & mystr & ";", ";P;", vbTextCompare) > 0 Or InStr(1, ";" & mystr & ";", ";PE;", vbTextCompare) > 0 Then
                    GetOrPutStr = "P"
                End If

            Case "SPCLSTRVAL"
                ' Mid from position 12 skips "SPCLSTRVAL,"; slot 0 is the column on frow, slot 1
                ' the sub-value name, and in put mode slot 2 is the new value.
                pdata = Mid(argStr, 12)
                ArgArr = Split(pdata, ",")
                If pdata = "" Then
                    ArgUbound = -1
                Else
                    ArgUbound = UBound(ArgArr)
                End If
                colsindex = CShort(ArgArr(0))
                spcolname = ArgArr(1)
                If Not PutFlag Then
                    GetOrPutStr = getSpaceColSpecialStringValues(msfg1.TextMatrix(frow, colsindex), spcolname, 0)
                Else
                    ssval = ArgArr(2)
                    msfg1.TextMatrix(frow, colsindex) = SetSpaceColSpecialStringValues(msfg1.TextMatrix(frow, colsindex), spcolname, ssval, 0)
                End If

            Case "GSTFLEX"
                ' Arguments containing "$%U$%" go to gstflex_new; the older layout is parsed here.
                If InStr(1, argStr, "$%U$%", vbTextCompare) > 0 Then
                    GetOrPutStr = gstflex_new(msfg1, argStr)
                Else
                    onlyexpr = False
                    ArgArr = Split(argStr, ",")
                    If argStr = "" Then
                        ArgUbound = -1
                    Else
                        ArgUbound = UBound(ArgArr)
                    End If
                    ' The second comma field is split at "|" into sections: 0 category, 1 target
                    ' column, 2 key columns, 3 columns copied from the first matched row, 4
                    ' columns to total, 5 columns for nested IO puts, 6 message trigger, then an
                    ' optional 7 for link columns and 8 for columns forced to O. Lists inside a
                    ' section use backticks, and sections 0 to 6 are required.
                    mainargarr = Split(ArgArr(1), "|")
                    If ArgArr(1) = "" Then
                        mainargubound = -1
                    Else
                        mainargubound = UBound(mainargarr)
                    End If
                    ' The category loses every "@" and anything from the first "IN" on, so
                    ' "@A1IN4" becomes "A1".
                    gstcolnum = Replace(mainargarr(0), "@", "")
                    If InStr(1, gstcolnum, "IN", vbTextCompare) > 0 Then gstcolnum = Mid(gstcolnum, 1, InStr(1, gstcolnum, "IN", vbTextCompare) - 1)
                    exprnextindstr = mainargarr(1)

                    twoindargarr = Split(mainargarr(2), "`")
                    If mainargarr(2) = "" Then
                        twoargindubound = -1
                    Else
                        twoargindubound = UBound(twoindargarr)
                    End If

                    simvalarr = Split(mainargarr(3), "`")
                    If mainargarr(3) = "" Then
                        simvalubound = -1
                    Else
                        simvalubound = UBound(simvalarr)
                    End If

                    exprvalarr = Split(mainargarr(4), "`")
                    If mainargarr(4) = "" Then
                        exprvalubound = -1
                    Else
                        exprvalubound = UBound(exprvalarr)
                    End If

                    nomaparr = Split(mainargarr(5), "`")
                    If mainargarr(5) = "" Then
                        nomapubound = -1
                    Else
                        nomapubound = UBound(nomaparr)
                    End If

                    triggerval = mainargarr(6)
                    ' exprresarr gets one slot for each total column.
                    ReDim exprresarr(exprvalubound)
                    catstartrow = searchforcategory(msfg1, gstcolnum, 0, 0, "")
                    ReDim eachrowonecateg(twoargindubound)
                    ' The key stored in frow's column 35 by the previous run is read before it can
                    ' be replaced.
                    processgstflexold = getSpaceColSpecialStringValues(msfg1.TextMatrix(frow, 35), "PROCESSGSTFLEX", 0)
                    ' Builds frow's key as "#col$value|" for each key column; with key columns 3`4
                    ' holding A and B it is "#3$A|#4$B|". Any blank key value empties the whole
                    ' key.
                    For ind = LBound(twoindargarr) To twoargindubound
                        If Trim(msfg1.TextMatrix(frow, twoindargarr(ind))) <> "" Then
                            copycurexprval = copycurexprval & "#" & twoindargarr(ind) & "$" & msfg1.TextMatrix(frow, twoindargarr(ind)) & "|"
                        Else
                            copycurexprval = ""
                            Exit For
                        End If
                    Next
                    ' A changed key, compared without case, is saved; when an older key existed,
                    ' it is kept in processgstflexnew so the row's former group can be found and
                    ' the message raised later.
                    If Not UCase(Trim(processgstflexold)) = UCase(Trim(copycurexprval)) Then
                        msfg1.TextMatrix(frow, 35) = SetSpaceColSpecialStringValues(msfg1.TextMatrix(frow, 35), "PROCESSGSTFLEX", copycurexprval, 0)
                        If Not processgstflexold = "" Then processgstflexnew = processgstflexold 'for qtrly
                    End If

                    ' onlyexpr means the row had a key before but now has a blank key column;
                    ' matching then uses the old key, and the current row's own values are left
                    ' out of the copies and totals.
                    If Not Trim(processgstflexold) = "" And Trim(copycurexprval) = "" Then
                        onlyexpr = True
                    Else
                        onlyexpr = False
                    End If

                    ' Scans forward from the category start, so the rows must be contiguous: the
                    ' first row whose column 14 is not the category ends the scan.
                    For rowind = catstartrow To msfg1.Rows - 1
                        If msfg1.TextMatrix(rowind, 14) = gstcolnum Then
                            copycurexprval = ""
                            ' Each usable key column must be non-blank and equal, trimmed and
                            ' ignoring case, to the reference value. The flag is reset at every
                            ' key column, so a row matches only when the last listed key column is
                            ' itself usable and equal.
                            For ind = LBound(twoindargarr) To twoargindubound
                                onerowvalidexpr = False
                                If Not Trim(twoindargarr(ind)) = "" Then
                                    If CDbl(twoindargarr(ind)) < msfg1.Cols Then
                                        actualcurexprval = ""
                                        tempexprval = ""
                                        If onlyexpr = True Then
                                            actualcurexprval = getArgColVal(twoindargarr(ind), processgstflexold)
                                            ' In onlyexpr mode the current row is compared through
                                            ' its old key values, so it still matches its former
                                            ' group; other rows use their present values.
                                            If rowind = frow Then
                                                tempexprval = getArgColVal(twoindargarr(ind), processgstflexold)
                                            Else
                                                tempexprval = msfg1.TextMatrix(rowind, twoindargarr(ind))
                                            End If
                                        Else
                                            actualcurexprval = msfg1.TextMatrix(frow, twoindargarr(ind))
                                            tempexprval = msfg1.TextMatrix(rowind, twoindargarr(ind))
                                        End If
                                        If Not Trim(tempexprval) = "" Then
                                            If UCase(Trim(tempexprval)) = UCase(Trim(actualcurexprval)) Then
                                                onerowvalidexpr = True
                                            Else
                                                onerowvalidexpr = False
                                                Exit For
                                            End If
                                        Else
                                            onerowvalidexpr = False
                                            Exit For
                                        End If
                                    End If
                                End If
                            Next
                            ' Matched rows are listed as "r|" in scan order; the first row able to
                            ' supply values fills exprnewval once, and later rows do not overwrite
                            ' those copies.
                            If onerowvalidexpr = True Then
                                mypostgstflexrows = mypostgstflexrows & CStr(rowind) & "|"
                                If Trim(exprnewval) = "" Then
                                    If Not (onlyexpr And rowind = frow) Then
                                        For ind2 = LBound(simvalarr) To simvalubound
                                            If Not Trim(simvalarr(ind2)) = "" Then
                                                If CDbl(simvalarr(ind2)) < msfg1.Cols Then
                                                    ' Copied values are written as "|col|`value`", and
                                                    ' numeric cells lose their commas first.
                                                    cellval = msfg1.TextMatrix(rowind, simvalarr(ind2))
                                                    If IsNumeric(cellval) Then cellval = Replace(cellval, ",", "")
                                                    If Trim(exprnewval) = "" Then
                                                        exprnewval = "|" & simvalarr(ind2) & "|`" & cellval & "`"
                                                    Else
                                                        exprnewval = exprnewval & "|" & simvalarr(ind2) & "|`" & cellval & "`"
                                                    End If
                                                End If
                                            End If
                                        Next
                                        ' Link columns are read only when there are exactly eight
                                        ' sections, and each must be below Cols - 1. Each becomes
                                        ' "|colIO|`attr`", where attr comes from IsIOCell or, when
                                        ' that returns False, from whether the row's column 11 (I)
                                        ' or column 12 (O) lists the column.
                                        If mainargubound = 7 Then
                                            linkcolindarr = Split(mainargarr(7), "`")
                                            If mainargarr(7) = "" Then
                                                linkcolindubound = -1
                                            Else
                                                linkcolindubound = UBound(linkcolindarr)
                                            End If
                                            For ind2 = LBound(linkcolindarr) To linkcolindubound
                                                If Not Trim(linkcolindarr(ind2)) = "" AndAlso CDbl(linkcolindarr(ind2)) < msfg1.Cols - 1 Then
                                                    mycolatt = ""
                                                    If IsIOCell(msfg1, rowind, Val(linkcolindarr(ind2)), mycolatt, "", "", "", "", "") = False Then
                                                        If InStr(1, "," & Trim(msfg1.TextMatrix(rowind, 11)) & ",", "," & Trim(linkcolindarr(ind2)) & ",") > 0 Then
                                                            mycolatt = "I"
                                                        ElseIf InStr(1, "," & Trim(msfg1.TextMatrix(rowind, 12)) & ",", "," & Trim(linkcolindarr(ind2)) & ",") > 0 Then
                                                            mycolatt = "O"
                                                        End If
                                                    End If
                                                    colattribute = Trim(colattribute) & "|" & Trim(linkcolindarr(ind2)) & "IO|`" & Trim(mycolatt) & "`"
                                                End If
                                            Next
                                        End If
                                    End If
                                End If
                                ' Totals add each matched row's value with commas cleared; if two
                                ' rows hold "1,200" and "300" in a total column, the slot becomes
                                ' 1500.
                                If Not (onlyexpr And rowind = frow) Then
                                    For ind2 = LBound(exprvalarr) To exprvalubound
                                        If Not Trim(exprvalarr(ind2)) = "" Then
                                            If CDbl(exprvalarr(ind2)) < msfg1.Cols Then
                                                exprresarr(ind2) = Val(exprresarr(ind2)) + Val(val_clear_coma(msfg1.TextMatrix(rowind, exprvalarr(ind2))))
                                            End If
                                        End If
                                    Next
                                End If
                            Else
                                ' For a row that does not match, when frow's key has changed, the
                                ' first row whose values equal the old key gives its column 8 to
                                ' savedexprrow, so the current row can still point at the group it
                                ' left. Only frow's non-blank key columns are used, stopping at
                                ' the first blank.
                                If Not Trim(processgstflexnew) = "" And Trim(savedexprrow) = "" Then
                                    For ind = LBound(twoindargarr) To twoargindubound
                                        If Not Trim(msfg1.TextMatrix(frow, twoindargarr(ind))) = "" Then
                                            copycurexprval = copycurexprval & "#" & twoindargarr(ind) & "$" & msfg1.TextMatrix(rowind, twoindargarr(ind)) & "|"
                                        Else
                                            Exit For
                                        End If
                                    Next
                                    If UCase(Trim(processgstflexnew)) = UCase(Trim(copycurexprval)) Then
                                        savedexprrow = msfg1.TextMatrix(rowind, 8)
                                    End If
                                End If
                            End If
                        Else
                            Exit For
                        End If
                    Next

                    ' The rest runs only when some matched row supplied copied values. Totals are
                    ' appended as "|colS|`sum`", with removeExponent applied when Val produced
                    ' exponent notation.
                    If Not Trim(exprnewval) = "" Then
                        For ind2 = LBound(exprvalarr) To exprvalubound
                            If Not Trim(exprvalarr(ind2)) = "" Then
                                If InStr(1, exprresarr(ind2), "E", vbTextCompare) > 0 Then exprresarr(ind2) = removeExponent(exprresarr(ind2))
                                exprnewval = exprnewval & "|" & exprvalarr(ind2) & "S|`" & exprresarr(ind2) & "`"
                            End If
                        Next
                        ' The trailing "|" is dropped before the matched row list is split.
                        mypostgstflexrows = Mid(mypostgstflexrows, 1, Len(mypostgstflexrows) - 1)
                        postrowarr = Split(mypostgstflexrows, "|")
                        If mypostgstflexrows = "" Then
                            postrowubound = -1
                        Else
                            postrowubound = UBound(postrowarr)
                        End If
                        ' Each matched row gets a "|NXTIND|`col8`" link to another matched row,
                        ' skipping frow. With rows 5|7|9 and frow 7, row 5 links to row 9, row 7
                        ' links to row 5, and row 9, which is last and not frow, gets none; a
                        ' single matched row gets none either.
                        For ind2 = LBound(postrowarr) To postrowubound
                            avoidlinkproct = ""
                            If Not Trim(postrowarr(ind2)) = "" Then
                                If Not postrowubound = LBound(postrowarr) Then
                                    If ind2 = postrowubound Then
                                        If CDbl(postrowarr(ind2)) = frow Then avoidlinkproct = "|NXTIND|`" & msfg1.TextMatrix(postrowarr(LBound(postrowarr)), 8) & "`"
                                    Else
                                        If CDbl(postrowarr(ind2)) = frow Then
                                            If ind2 = LBound(postrowarr) Then
                                                If Not (ind2 + 1) > postrowubound Then
                                                    avoidlinkproct = "|NXTIND|`" & msfg1.TextMatrix(postrowarr(ind2 + 1), 8) & "`"
                                                End If
                                            Else
                                                avoidlinkproct = "|NXTIND|`" & msfg1.TextMatrix(postrowarr(LBound(postrowarr)), 8) & "`"
                                            End If
                                        Else
                                            If Not (ind2 + 1) > postrowubound Then
                                                If Not CDbl(postrowarr(ind2 + 1)) = frow Then
                                                    avoidlinkproct = "|NXTIND|`" & msfg1.TextMatrix(postrowarr(ind2 + 1), 8) & "`"
                                                ElseIf Not (ind2 + 2) > postrowubound Then
                                                    avoidlinkproct = "|NXTIND|`" & msfg1.TextMatrix(postrowarr(ind2 + 2), 8) & "`"
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                                ' A row left without a link points at savedexprrow, the current
                                ' row's former group, when one was found.
                                If Trim(avoidlinkproct) = "" And Not Trim(savedexprrow) = "" Then
                                    avoidlinkproct = "|NXTIND|`" & savedexprrow & "`"
                                End If

                                If ind2 = LBound(postrowarr) Then
                                    msfg1.TextMatrix(postrowarr(ind2), CInt(exprnextindstr)) = Trim(exprnewval) & Trim(avoidlinkproct) & Trim(colattribute) & "|1STRW|"
                                    formcolindicator = "I"
                                Else
                                    msfg1.TextMatrix(postrowarr(ind2), CInt(exprnextindstr)) = Trim(exprnewval) & Trim(avoidlinkproct) & Trim(colattribute) & "|"
                                    formcolindicator = "O"
                                End If
                                ''precondition for main gstflex function solved start
                                processgstflexold = getSpaceColSpecialStringValues(msfg1.TextMatrix(postrowarr(ind2), 35), "PROCESSGSTFLEX", 0)
                                ' Matched rows with no stored key yet get one built from their own
                                ' key columns, so a later run on them has an old key to compare
                                ' against; a blank key column leaves them without one.
                                If Trim(processgstflexold) = "" Then
                                    copycurexprval = ""
                                    For ind = LBound(twoindargarr) To twoargindubound
                                        If Not Trim(msfg1.TextMatrix(postrowarr(ind2), twoindargarr(ind))) = "" Then
                                            copycurexprval = copycurexprval & "#" & twoindargarr(ind) & "$" & msfg1.TextMatrix(postrowarr(ind2), twoindargarr(ind)) & "|"
                                        Else
                                            copycurexprval = ""
                                            Exit For
                                        End If
                                    Next
                                    If Not UCase(Trim(copycurexprval)) = "" Then
                                        msfg1.TextMatrix(postrowarr(ind2), 35) = SetSpaceColSpecialStringValues(msfg1.TextMatrix(postrowarr(ind2), 35), "PROCESSGSTFLEX", copycurexprval, 0)
                                    End If
                                End If
                                ''precondition for main gstflex function solved end
                                For ind = LBound(nomaparr) To nomapubound
                                    If Not Trim(nomaparr(ind)) = "" Then
                                        oldavoidio = AvoidIOProcessFormula
                                        AvoidIOProcessFormula = 1
                                        GetOrPutStr(msfg1, "IO," & postrowarr(ind2) & "IN" & nomaparr(ind) & "," & formcolindicator, True, True)
                                        AvoidIOProcessFormula = oldavoidio
                                    End If
                                Next

                                ' With a ninth section, every matched row except the first has
                                ' each listed column forced to O by a nested IO put.
                                If Not mainargubound < 8 Then
                                    If postrowarr(LBound(postrowarr)) <> postrowarr(ind2) Then
                                        exprcolindarr = Split(mainargarr(8), "`")
                                        If mainargarr(8) = "" Then
                                            exprcolindubound = -1
                                        Else
                                            exprcolindubound = UBound(exprcolindarr)
                                        End If
                                        For in2 = LBound(exprcolindarr) To exprcolindubound
                                            If Not Trim(exprcolindarr(in2)) = "" Then
                                                GetOrPutStr(msfg1, "IO," & postrowarr(ind2) & "IN" & exprcolindarr(in2) & ",O", True, True)
                                            End If
                                        Next
                                    End If
                                End If
                            End If
                        Next

                        ' The result is frow's target cell as just written, or its earlier text if
                        ' frow was not among the matched rows.
                        GetOrPutStr = msfg1.TextMatrix(frow, CInt(exprnextindstr))
                        ' The message for triggerval appears only when the key changed, onlyexpr
                        ' is off, frow is the first of two or more matched rows, and importall is
                        ' not 8.
                        If Not Trim(processgstflexnew) = "" Then
                            If frow = CDbl(postrowarr(LBound(postrowarr))) And Not onlyexpr Then
                                If postrowubound > LBound(postrowarr) Then
                                    If Not importall = 8 Then
                                        MsgWelrezo(Trim(triggerval), "", "", "")
                                    End If
                                End If
                            End If
                        End If
                    End If
                    ' The GSTFLEX lists are erased whether or not any row matched.
                    Erase mainargarr
                    Erase twoindargarr
                    Erase simvalarr
                    Erase exprvalarr
                    Erase nomaparr
                End If

            Case "AND" 'expr is original full expression
                ' Conditions after the first comma are separated by "|&|" and each goes to
                ' eval_ANDOR. AND stops at the first exact "FALSE" and otherwise returns TRUE, so
                ' any other reply counts as passing, and an empty list gives TRUE.
                tempstr2 = Trim(Mid(argStr, InStr(1, argStr, ",") + 1))
                fromarr = Split(tempstr2, "|&|")
                If tempstr2 = "" Then
                    FromUbound = -1
                Else
                    FromUbound = UBound(fromarr)
                End If
                For ind = LBound(fromarr) To FromUbound
                    fromstr = eval_ANDOR(msfg1, fromarr(ind))
                    If fromstr = "FALSE" Then
                        GetOrPutStr = "FALSE"
                        Exit For
                    End If
                Next
                If GetOrPutStr = "" Then GetOrPutStr = "TRUE"
                Erase fromarr

            Case "OR"
                ' OR stops at the first exact "TRUE"; when no condition gives it, and for an empty
                ' list, it returns FALSE.
                tempstr2 = Trim(Mid(argStr, InStr(1, argStr, ",") + 1))
                fromarr = Split(tempstr2, "|&|")
                If tempstr2 = "" Then
                    FromUbound = -1
                Else
                    FromUbound = UBound(fromarr)
                End If
                For ind = LBound(fromarr) To FromUbound
                    fromstr = eval_ANDOR(msfg1, fromarr(ind))
                    If fromstr = "TRUE" Then
                        GetOrPutStr = "TRUE"
                        Exit For
                    End If
                Next
                If GetOrPutStr = "" Then GetOrPutStr = "FALSE"
                Erase fromarr

            Case "CHANGEDUEDATE"
                tempstr2 = Trim(Mid(argStr, InStr(1, argStr, ",") + 1))
                fromarr = Split(tempstr2, "|")
                If tempstr2 = "" Then
                    FromUbound = -1
                Else
                    FromUbound = UBound(fromarr)
                End If
                ' The layout is CHANGEDUEDATE,type|date; the type fills the key
                ' "0.type.00.00.00.00", so type 3 gives "0.3.00.00.00.00".
                duedatetype = "0." & fromarr(0) & ".00.00.00.00"
                actdate = datevalidity(fromarr(1))
                Call UpdateDateSetingsToGrid(frmmain.msfg1, duedatetype, "space", "MAIN", actdate, 1)
                ' The date is written first, then row 1, column 28 of the main grid is marked with
                ' DUEDT_CURFLE_FRML, and only after that is duedatestolist called on the same
                ' grid.
                frmmain.msfg1.TextMatrix(1, 28) = "DUEDT_CURFLE_FRML"
                Call duedatestolist(frmmain.msfg1, False, False, False, False, False)

            Case "XL_XPRT_WITHDATA"
                ' This keyword only logs a message and returns empty.
                msglog("'$%XL_XPRT_WITHDATA$%' is no more a formula. Please inform Tax team to do version conversion.", False, True)

            Case "COMPARE"
                ArgArr = Split(argStr, ",")
                If argStr = "" Then
                    ArgUbound = -1
                Else
                    ArgUbound = UBound(ArgArr)
                End If
                comparestr = ArgArr(1)
                comparesubstr = ArgArr(2)
                comparendstr = ArgArr(3)
                ' The layout is COMPARE,sep,list,reference, so the separator cannot be a comma
                ' because argStr is split on commas. If the reference wrapped in sep contains the
                ' whole list wrapped in sep, the result is empty.
                If InStr(1, comparestr & comparendstr & comparestr, comparestr & comparesubstr & comparestr, vbTextCompare) > 0 Then
                    compareval = ""
                Else
                    comarr = Split(comparesubstr, comparestr)
                    If comparesubstr = "" Then
                        coubound = -1
                    Else
                        coubound = UBound(comarr)
                    End If
                    arr2 = Split(comparendstr, comparestr)
                    If comparendstr = "" Then
                        nubound = -1
                    Else
                        nubound = UBound(arr2)
                    End If
                    ' Otherwise each list item not found in the reference, trimmed and in any
                    ' case, is kept with sep after it; with sep ";", list "a;b;c" and reference
                    ' "b;d", the result builds up as "a;c;".
                    For ind = LBound(comarr) To coubound
                        For in2 = LBound(arr2) To nubound
                            If UCase(Trim(comarr(ind))) = UCase(Trim(arr2(in2))) Then
                                comparecheck = True
                                Exit For
                            End If
                        Next
                        If comparecheck = False Then
                            compareval = compareval & comarr(ind) & comparestr
                        End If
                        comparecheck = False
                    Next
                End If
                ' The trailing separator is cut, giving "a;c"; an empty result has no separator
                ' and is left as it is.
                If InStr(1, compareval, comparestr, vbTextCompare) > 0 Then compareval = Mid(compareval, 1, Len(compareval) - Len(comparestr))

                GetOrPutStr = compareval
                Erase ArgArr
                Erase comarr
                Erase arr2

            Case "PINDET"
                If Trim(argStr) <> "" Then
                    ' The layout is PINDET,address,city,pin: the address runs to the next comma,
                    ' the pin follows the last comma, and the city is everything between, so
                    ' "PINDET,A1,C1,C2,P9" gives A1, "C1,C2" and P9.
                    tmpval = Trim(Mid(argStr, InStr(1, argStr, ",") + 1))
                    add1 = Trim(Mid(tmpval, 1, InStr(1, tmpval, ",") - 1))
                    tmpval = Trim(Mid(tmpval, InStr(1, tmpval, ",") + 1))
                    city = Trim(Mid(tmpval, 1, InStrRev(tmpval, ",") - 1))
                    pincode = Trim(Mid(tmpval, InStrRev(tmpval, ",") + 1))
                    GetOrPutStr = get_pincodeDtl(add1, city, pincode)
                End If
        End Select
        ' A normal exit clears the argument array and leaves before the handler.
        ArgArr = Nothing
        Exit Function
L0:
        ' Errors are logged with the function name, and the function then ends with the result
        ' assigned before the failure, such as FALSE in the put branches or empty elsewhere.
        msglog(Err.Description & " GetOrPutStr ", False, True)
    End Function
End Module
