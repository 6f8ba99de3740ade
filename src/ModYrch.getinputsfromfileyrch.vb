' Carries the values a user entered in a grid over into the `yearchange` table. Each input row of
' `msfg1` is matched to its description row in `MDIItax.MSFGYRCH`. The matching `yearchange`
' record, looked up by old index, then gets that row's cell values, previous-input markers and
' index position appended. One ADODB recordset stays open across the whole row loop and is rewound
' with `MoveFirst` after each search. Rows that point to a sub-window can hand control to
' `gotosubwindowwhileopen` or `gotochildwindowwhileopen`, and the method returns early if that
' call sets its flag. Once all rows are done, the same open recordset goes to
' `getrowsofcategoryyrch`, unless row deletion is marked "first" for this window.
Option Strict Off
Option Explicit On
Imports ADODB
Partial Module ModYrch
	
	''' <summary>
	''' `windowname` may carry a "+n" suffix selecting one of several instances of a window.
	''' `newarindex` is ByRef and is shortened here, so the caller sees its changed value.
	''' `yrchfbt_child` chooses which `MSFGYRCH` column holds window names.
	''' </summary>
	Private Sub getinputsfromfileyrch(ByRef ConnYrCh As Connection, ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByRef filename As String, ByVal StartRow As Integer, ByVal windowname As String, ByRef yrcharrindexposition() As Integer, Optional ByRef newarindex As String = "", Optional ByRef yrchfbt_child As Boolean = False)
		On Error GoTo ErrHandler
		
		' Holds up to 40 column numbers parsed from a description row, in slots 1 to 40; slot 0 is
		' never filled.
		Dim arnotprint(40) As Integer
		Dim vrcolumn, vrcolumnold, chkrowold, yycc, alias1 As Integer
		Dim mcolleczero, mrowcount, ocollect, chkyrchexist As Boolean
		Dim bwname, tempyearbreak As String
		Dim chkcount1 As Integer
		Dim stsplit As String
		Dim lngstartarindex As Integer
        Dim temprs As ADODB.Recordset
        Dim chkcount3 As Integer
        Dim chkcount4 As Integer
        Dim stsplitstring1 As String
		Dim bwname1 As String
		Dim chkcount2 As Integer
		Dim mchkrowdel As String
		
		Dim cmptablemainindex As Integer
		Dim tabbwname As String
        Dim rs As ADODB.Recordset
		Dim vindexback As String
		Dim blprvidentity As Boolean
		Dim msbrngindex, msbrngnextindex As Integer
		Dim multtableindex, multtableindex2 As Integer
		Dim oldcolumn As String

        ' A client-side cursor lets the loop below call `MoveFirst` repeatedly on the same open
        ' recordset.
        rs = New ADODB.Recordset
        rs.CursorLocation = CursorLocationEnum.adUseClient
        Dim multwindowposition As Integer

        Dim multsubtype As String

        Dim tempyearwindarray As Integer
        Dim windowcol As Integer
        Dim multwindowvrch As Integer

        Dim valstr As String
        Dim windownameorg As String

        ' The full name, suffix included, is kept because `MSFGYRCH` rows and
        ' `getrowsofcategoryyrch` are compared against it, while `windowname` is cut down to the
        ' bare name.
        windownameorg = windowname

        ' For "ABC+2", `multwindowvrch` becomes 2 and `windowname` becomes "ABC". Without a "+",
        ' the instance number is 0.
        If InStr(1, windownameorg, "+") > 0 Then
            multwindowvrch = Val(Trim(Mid(Trim(windownameorg), InStr(1, Trim(windownameorg), "+") + 1)))
            windowname = Trim(Mid(Trim(windownameorg), 1, InStr(1, Trim(windownameorg), "+") - 1))
        Else
            multwindowvrch = 0
        End If

        ' This comparison is case-sensitive, so only these exact spellings skip the transfer
        ' altogether.
        If windowname = "FBR" Or windowname = "WTX" Or windowname = "92E" Or windowname = "GST" Or windowname = "GSTANNUAL" Or UCase(Trim(windowname)) = "GSTCOMPOSITION" Then
            Exit Sub
        End If

        ' Takes characters 3–4 and 8–9 of the text box, at most four characters, so it can equal
        ' "first" only through the assignment below.
        mchkrowdel = Mid(Trim(frmmain.txtname(2).Text), 3, 2) & Mid(Trim(frmmain.txtname(2).Text), 8, 2)
        ' GST builds read only mapping records flagged GST = YES. Other builds from year 2018 on
        ' exclude them, and earlier years read every record for the window.
        If Not (GST_Software = 1) Then
            If ay_First_part < 2018 Then
                rs.Open("select * from yearchange where oldwindowname='" & Replace(windowname, "'", "''") & "' order by oldindex,oldcolumn", ConnYrCh, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
            Else
                rs.Open("select * from yearchange where oldwindowname='" & Replace(windowname, "'", "''") & "' and (ucase(trim(GST))<>'YES' or isnull(GST) = true)  order by oldindex,oldcolumn", ConnYrCh, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)

            End If
        Else
            rs.Open("select * from yearchange where oldwindowname='" & Replace(windowname, "'", "''") & "' and ucase(trim(GST))='YES' order by oldindex,oldcolumn", ConnYrCh, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
        End If

        ' "first" suppresses both the label copy inside the loop and the `getrowsofcategoryyrch`
        ' call at the end.
        If ChkRowDelForsw(windowname) = True Then
            mchkrowdel = "first"
        End If

        mcolleczero = False
        ' Column 0 of `MSFGYRCH` names the window normally; column 32 is used for child windows.
        If Not yrchfbt_child Then windowcol = 0 Else windowcol = 32

        ' Rows before `StartRow` are not examined.
        For yycc = StartRow To msfg1.Rows - 1

            ' Only rows whose column 9 is not "0" and whose column 11 lists columns are carried
            ' over.
            If Not (Trim(msfg1.get_TextMatrix(yycc, 9)) = "0") And Not (Trim(msfg1.get_TextMatrix(yycc, 11)) = "") Then
                ocollect = False
                bwname = Trim(msfg1.get_TextMatrix(yycc, 8))
                ' Column 19 looks like "...\table\pos". `alias1` is the number after the last
                ' backslash and `multtableindex` the number between the first two. For "x\2\6"
                ' these are 6 and 2.
                alias1 = Val(Mid(Trim(msfg1.get_TextMatrix(yycc, 19)), InStrRev(Trim(msfg1.get_TextMatrix(yycc, 19)), "\") + 1))
                If alias1 = 0 Then alias1 = 15
                multtableindex = 0
                If InStr(1, msfg1.get_TextMatrix(yycc, 19), "\") > 0 Then
                    msbrngindex = (InStr(1, Trim(msfg1.get_TextMatrix(yycc, 19)), "\") + 1)
                    msbrngnextindex = InStr(msbrngindex, Trim(msfg1.get_TextMatrix(yycc, 19)), "\")
                    If msbrngnextindex > 0 Then multtableindex = Val(Trim(Mid(Trim(msfg1.get_TextMatrix(yycc, 19)), msbrngindex, msbrngnextindex - msbrngindex)))
                End If


                alias1 = Val(Mid(Trim(msfg1.get_TextMatrix(yycc, 19)), InStrRev(Trim(msfg1.get_TextMatrix(yycc, 19)), "\") + 1))
                ' For MAIN, `yrcharrindexposition` is indexed by the first digit of the row's
                ' index. That gives the first `MSFGYRCH` row of its section, and the next entry
                ' that is not -1 marks where the section ends.
                If UCase(Trim(windowname)) = "MAIN" Then
                    ' The leading character of `bwname` is converted implicitly to an integer
                    ' index, so it must be a digit.
                    tempyearwindarray = yrcharrindexposition(Mid(Trim(bwname), 1, 1))
                    msbrngindex = Val(CStr(Mid(Trim(bwname), 1, 1) + 1))
                    ' Entries equal to -1 are sections with no rows; they are skipped to find the
                    ' next real start.
                    While msbrngindex <= UBound(yrcharrindexposition)
                        cmptablemainindex = yrcharrindexposition(msbrngindex)
                        If cmptablemainindex <> -1 Then Exit While
                        msbrngindex = msbrngindex + 1
                    End While
                    ' When no later section exists, the search runs to the end of `MSFGYRCH`.
                    If cmptablemainindex = -1 Then cmptablemainindex = MDIItax.MSFGYRCH.Rows
                Else
                    ' For other windows, the search starts at the position stored in slot 10. The
                    ' first row whose name column equals the full window name, suffix included,
                    ' becomes the start of the range.
                    For cmptablemainindex = yrcharrindexposition(10) To MDIItax.MSFGYRCH.Rows - 1
                        If (windownameorg = MDIItax.MSFGYRCH.get_TextMatrix(cmptablemainindex, windowcol)) Then
                            tempyearwindarray = cmptablemainindex
                            Exit For
                        End If
                    Next

                    If Not mcolleczero Then
                        ' The range ends at the first following row whose window name differs.
                        For cmptablemainindex = tempyearwindarray + 1 To MDIItax.MSFGYRCH.Rows - 1
                            If windownameorg <> MDIItax.MSFGYRCH.get_TextMatrix(cmptablemainindex, windowcol) Then
                                Exit For
                            End If
                        Next
                    Else

                        For cmptablemainindex = tempyearwindarray + 1 To MDIItax.MSFGYRCH.Rows - 1
                            If windownameorg <> MDIItax.MSFGYRCH.get_TextMatrix(cmptablemainindex, windowcol) Then
                                Exit For
                            Else
                                If InStr(1, MDIItax.MSFGYRCH.get_TextMatrix(cmptablemainindex, 32), "+") > 0 Then Exit For
                            End If
                        Next
                    End If
                End If

                Dim tempstrarr As String
                ' Walks the candidate rows in the range and stops at the first one that matches
                ' the input row.
                While tempyearwindarray < cmptablemainindex
                    If tempyearwindarray >= MDIItax.MSFGYRCH.Rows Then Exit While
                    tempstrarr = MDIItax.MSFGYRCH.get_TextMatrix(tempyearwindarray, windowcol)
                    ' Each candidate row's name is split the same way as the window name, so
                    ' "ABC+2" matches only when the instance number is also 2.
                    If InStr(1, tempstrarr, "+") > 0 Then
                        multwindowposition = Val(Trim(Mid(Trim(tempstrarr), InStr(1, Trim(tempstrarr), "+") + 1)))
                        tempstrarr = Trim(Mid(Trim(tempstrarr), 1, InStr(1, Trim(tempstrarr), "+") - 1))
                    Else
                        multwindowposition = 0
                    End If
                    If UCase(Trim(tempstrarr)) = UCase(Trim(windowname)) And multwindowvrch = multwindowposition Then
                        multtableindex2 = 0
                        ' The candidate's table number is read from its column 19 in the same way
                        ' as for the input row.
                        If InStr(1, MDIItax.MSFGYRCH.get_TextMatrix(tempyearwindarray, 19), "\") > 0 Then
                            msbrngindex = (InStr(1, Trim(MDIItax.MSFGYRCH.get_TextMatrix(tempyearwindarray, 19)), "\") + 1)
                            msbrngnextindex = InStr(msbrngindex, Trim(MDIItax.MSFGYRCH.get_TextMatrix(tempyearwindarray, 19)), "\")
                            If msbrngnextindex > 0 Then multtableindex2 = Val(Trim(Mid(Trim(MDIItax.MSFGYRCH.get_TextMatrix(tempyearwindarray, 19)), msbrngindex, msbrngnextindex - msbrngindex)))
                        End If

                        ' MAIN rows match in several ways. An exact index and table number match.
                        ' An exact index in year 2020 under section "2.01". Or the same index with
                        ' the two characters at `alias1` ignored and the same table number.
                        If UCase(Trim(windowname)) = "MAIN" Then
                            If Trim(MDIItax.MSFGYRCH.get_TextMatrix(tempyearwindarray, 8)) = bwname And multtableindex2 = multtableindex Then
                                ocollect = True

                            ElseIf Trim(MDIItax.MSFGYRCH.get_TextMatrix(tempyearwindarray, 8)) = bwname And ay_First_part = 2020 And Mid(bwname, 1, 4) = "2.01" Then
                                ocollect = True

                            ElseIf Trim(MDIItax.MSFGYRCH.get_TextMatrix(tempyearwindarray, 8)) = bwname And UCase(Trim(windowname)) = "FIXEDASSETCHART" Then
                                ocollect = True
                            ElseIf alias1 > 0 Then
                                If (Trim(Mid(Trim(MDIItax.MSFGYRCH.get_TextMatrix(tempyearwindarray, 8)), 1, alias1 - 1)) = Trim(Mid(bwname, 1, alias1 - 1))) And (Trim(Mid(Trim(MDIItax.MSFGYRCH.get_TextMatrix(tempyearwindarray, 8)), alias1 + 2)) = Trim(Mid(bwname, alias1 + 2))) And multtableindex2 = multtableindex Then
                                    ocollect = True
                                End If
                            End If
                        Else
                            If Trim(MDIItax.MSFGYRCH.get_TextMatrix(tempyearwindarray, 8)) = bwname Then
                                ocollect = True
                            End If
                        End If

                        ' `ocollect` stays True for the rest of this input row and ends the
                        ' candidate search below.
                        If ocollect Then
                            ' Column 11 of the input row must start with "1" or contain ",1". Note
                            ' that ",10" also satisfies the `InStr` test.
                            If (Mid(Trim(msfg1.get_TextMatrix(yycc, 11)), 1, 1) = "1" Or InStr(2, msfg1.get_TextMatrix(yycc, 11), ",1") > 0) And Not (mchkrowdel = "first") Then
                                If InStr(1, MDIItax.MSFGYRCH.get_TextMatrix(tempyearwindarray, 1), ":") > 0 And InStr(1, msfg1.get_TextMatrix(yycc, 1), ":") > 0 Then

                                    ' Keeps the grid's text up to and including its colon and
                                    ' appends what follows the colon in the description row.
                                    ' "Name:abc" with "X:def" gives "Name:def".
                                    msfg1.set_TextMatrix(yycc, 1, Mid(msfg1.get_TextMatrix(yycc, 1), 1, InStr(1, msfg1.get_TextMatrix(yycc, 1), ":")) & Mid(MDIItax.MSFGYRCH.get_TextMatrix(tempyearwindarray, 1), InStr(1, MDIItax.MSFGYRCH.get_TextMatrix(tempyearwindarray, 1), ":") + 1))

                                    ' Column 1 is marked as an imported, final input only when
                                    ' `ChkPrevYearInput` reports a previous-year value for it.
                                    If ChkPrevYearInput(MDIItax.MSFGYRCH, 1, tempyearwindarray, windowname, bwname, windowname, bwname, 1) Then

                                        ImportedCellMakeInputFinal(msfg1, 1, yycc)
                                    End If
                                End If
                            End If
                            ' All records share the same `oldwindowname` because of the query
                            ' filter. This test mainly guards against an empty or null result
                            ' before scanning.
                            If rs.EOF = False Then
                                If (IsDBNull(rs.Fields("oldwindowname").Value)) OrElse UCase(Trim(rs.Fields("oldwindowname").Value)) <> (UCase(Trim(windowname))) Then
                                    vrcolumn = 0
                                Else
                                    vrcolumn = 1
                                End If

                                If vrcolumn Then
                                    rs.MoveFirst()
                                    vindexback = bwname
                                    ' Later copies of a repeated MAIN table use the mapping of the
                                    ' first copy. Their two characters at `alias1` are replaced
                                    ' with "01" before the lookup.
                                    If multtableindex2 > 1 Then
                                        If UCase(Trim(windowname)) = "MAIN" Then
                                            vindexback = Mid(Trim(vindexback), 1, alias1 - 1) & "01" & Mid(Trim(vindexback), alias1 + 2)
                                        End If
                                    End If
                                    ' Scans from the first record for the row's old index and
                                    ' updates only the first record whose condition check passes.
                                    Do While rs.EOF = False
                                        If (IsDBNull(rs.Fields("oldindex").Value)) = False Then
                                            If rs.Fields("oldindex").Value = vindexback Then
                                                mrowcount = 0
                                                ' `IsConditionColumnAcceptable` decides from the
                                                ' description row and the record whether this
                                                ' mapping applies to the current row.
                                                If IsConditionColumnAcceptable(MDIItax.MSFGYRCH, rs, tempyearwindarray, 0) Then
                                                    mrowcount = 1
                                                End If
                                                If mrowcount Then
                                                    ' Builds a comma list from description columns 11
                                                    ' and 12 with dashes removed. "3" and "5" give
                                                    ' ",3,5", while "3" and "-" give ",3," before the
                                                    ' trailing comma is cut.
                                                    tabbwname = "," & (Trim(MDIItax.MSFGYRCH.get_TextMatrix(tempyearwindarray, 11))) & "," & (Trim(MDIItax.MSFGYRCH.get_TextMatrix(tempyearwindarray, 12)))
                                                    tabbwname = Replace(Replace(tabbwname, "-", ""), ",,", ",")
                                                    bwname1 = "\" & Trim(rs.Fields("oldcolumn").Value.ToString())
                                                    tempyearbreak = "\" & Trim(rs.Fields("newcolumn").Value.ToString())
                                                    If Mid(tabbwname, Len(tabbwname)) = "," Then
                                                        tabbwname = Mid(tabbwname, 1, Len(tabbwname) - 1)
                                                    End If
                                                    vrcolumnold = 1
                                                    chkrowold = 1
                                                    chkcount3 = Len(tabbwname)
                                                    ' The loop variable is reassigned to jump from comma
                                                    ' to comma. ",3,5" fills `arnotprint(1)` with 3 and
                                                    ' `arnotprint(2)` with 5. An empty token makes
                                                    ' `CShort` fail, which jumps to the error handler.
                                                    For lngstartarindex = vrcolumnold To chkcount3
                                                        msbrngindex = InStr(lngstartarindex, tabbwname, ",") + 1
                                                        msbrngnextindex = InStr(msbrngindex, tabbwname, ",")
                                                        If msbrngnextindex = 0 Then msbrngnextindex = chkcount3 + 1
                                                        arnotprint(chkrowold) = CShort(Trim(Mid(tabbwname, msbrngindex, msbrngnextindex - msbrngindex)))
                                                        If msbrngnextindex = 0 Then Exit For
                                                        vrcolumnold = msbrngnextindex - 1
                                                        lngstartarindex = vrcolumnold
                                                        chkrowold = chkrowold + 1
                                                    Next
                                                    vrcolumnold = 1
                                                    chkcount4 = 1
                                                    chkrowold = 1
                                                    chkcount3 = Len(bwname1)
                                                    stsplitstring1 = ""
                                                    valstr = ""
                                                    ' Walks the backslash lists of old columns and new
                                                    ' columns in step. Each old column contributes one
                                                    ' value to `stsplitstring1` and one marker to
                                                    ' `valstr`, each ended by `sValSep`.
                                                    For lngstartarindex = vrcolumnold To chkcount3
                                                        msbrngindex = InStr(chkcount4, tempyearbreak, "\") + 1
                                                        msbrngnextindex = InStr(msbrngindex, tempyearbreak, "\")
                                                        If msbrngnextindex = 0 Then msbrngnextindex = Len(tempyearbreak) + 1
                                                        stsplit = Trim(Mid(tempyearbreak, msbrngindex, msbrngnextindex - msbrngindex))
                                                        chkcount4 = msbrngnextindex - 1
                                                        msbrngindex = InStr(lngstartarindex, bwname1, "\") + 1
                                                        msbrngnextindex = InStr(msbrngindex, bwname1, "\")
                                                        If msbrngnextindex = 0 Then msbrngnextindex = chkcount3 + 1
                                                        oldcolumn = Trim(Mid(bwname1, msbrngindex, msbrngnextindex - msbrngindex))

                                                        ' "CHK(4)" becomes the checkbox number "4": `Mid`
                                                        ' from position 5 drops "CHK(" and the closing
                                                        ' bracket. The value is read through `GetOrPutStr`
                                                        ' with description column 20, commas removed.
                                                        If InStr(1, oldcolumn, "CHK(", CompareMethod.Text) = 1 Then 'Checkbox 
                                                            stsplitstring1 = stsplitstring1 & GetOrPutStr(msfg1, "CHECKBOX," & Mid(oldcolumn, 5, Len(oldcolumn) - 5) & "," & Replace(MDIItax.MSFGYRCH.get_TextMatrix(tempyearwindarray, 20), ",", ""), False) & sValSep
                                                            valstr = valstr & sValSep
                                                        Else
                                                            ' If the old column is not in `arnotprint`, the For
                                                            ' loop leaves `chkcount1` at 41, past the bound.
                                                            ' That column then gets an empty value and an empty
                                                            ' marker.
                                                            chkcount2 = Val(oldcolumn)
                                                            For chkcount1 = 1 To UBound(arnotprint)
                                                                If chkcount2 = arnotprint(chkcount1) Then Exit For
                                                            Next
                                                            If chkcount1 <= UBound(arnotprint) Then
                                                                stsplitstring1 = stsplitstring1 & clintreturn(arnotprint(chkcount1), tempyearwindarray) & sValSep
                                                                ' "I%#$#%" flags a value that `ChkPrevYearInput`
                                                                ' treats as a previous-year input for the matching
                                                                ' new column. Otherwise only the separator is added.
                                                                If ChkPrevYearInput(MDIItax.MSFGYRCH, arnotprint(chkcount1), tempyearwindarray, rs.Fields("oldwindowname").Value, rs.Fields("oldindex").Value, rs.Fields("newwindowname").Value, rs.Fields("newindex"), Val(stsplit)) = True Then
                                                                    valstr = valstr & "I%#$#%"
                                                                Else
                                                                    valstr = valstr & sValSep
                                                                End If
                                                            Else
                                                                stsplitstring1 = stsplitstring1 & sValSep
                                                                valstr = valstr & sValSep
                                                            End If
                                                        End If
                                                        If msbrngnextindex = 0 Then Exit For
                                                        vrcolumnold = msbrngnextindex - 1
                                                        lngstartarindex = vrcolumnold
                                                        chkrowold = chkrowold + 1
                                                    Next
                                                    ' Each matched row appends one `sColSep`-terminated
                                                    ' group to `values` and `PrevIpIdentity`. Repeated
                                                    ' rows therefore build up several groups in one
                                                    ' record.
                                                    rs.Fields("values").Value = rs.Fields("values").Value.ToString() & stsplitstring1 & sColSep
                                                    rs.Fields("PrevIpIdentity").Value = rs.Fields("PrevIpIdentity").Value.ToString() & valstr & sColSep
                                                    blprvidentity = False

                                                    ' The index position is recorded only when the
                                                    ' mapping keeps the same window name.
                                                    If Not (IsDBNull(rs.Fields("oldwindowname").Value)) Then
                                                        If Not (IsDBNull(rs.Fields("newwindowname").Value)) Then
                                                            If rs.Fields("oldwindowname").Value = rs.Fields("newwindowname").Value Then blprvidentity = True
                                                        End If
                                                    End If

                                                    If blprvidentity = True Then
                                                        ' Drops everything up to the first "+" of
                                                        ' `newarindex`, which is ByRef. With no "+", `InStr`
                                                        ' returns 0 and the whole string stays. Each such
                                                        ' update shortens the caller's value by one part.
                                                        newarindex = Mid(newarindex, InStr(1, newarindex, "+") + 1)
                                                        rs.Fields("arindexposition").Value = rs.Fields("arindexposition").Value.ToString() & newarindex & sColSep
                                                    Else
                                                        ' Windows that change name get the literal "0#$@$#"
                                                        ' instead of a position.
                                                        rs.Fields("arindexposition").Value = rs.Fields("arindexposition").Value.ToString() & "0#$@$#"
                                                    End If

                                                    ' Except for MAIN rows with a table path, a record
                                                    ' whose `values` contain only separators is reset to
                                                    ' null in all three fields, so it stores no empty
                                                    ' groups.
                                                    If InStr(1, msfg1.get_TextMatrix(yycc, 19), "\") = 0 Or UCase(Trim(windowname)) <> "MAIN" Then

                                                        If IsDBNull(rs.Fields("values").Value) = False Then
                                                            If Trim(Replace(Replace(rs.Fields("values").Value, sValSep, ""), sColSep, "")) = "" Then
                                                                rs.Fields("values").Value = System.DBNull.Value
                                                                rs.Fields("PrevIpIdentity").Value = System.DBNull.Value
                                                                rs.Fields("arindexposition").Value = System.DBNull.Value
                                                            End If
                                                        End If
                                                    End If
                                                    ' Only this one record is saved for the input row,
                                                    ' and the scan stops.
                                                    rs.Update()
                                                    Exit Do
                                                End If
                                            End If
                                        End If
                                        rs.MoveNext()
                                    Loop
                                End If
                                ' Rewinds so the next input row's search starts from the first
                                ' record again.
                                rs.MoveFirst()
                            End If

                            ' Column 17 of the description row names a linked sub-window. Blank or
                            ' "-" means there is none.
                            If (Not (Trim(MDIItax.MSFGYRCH.get_TextMatrix(tempyearwindarray, 17)) = "")) And (Not (Trim(MDIItax.MSFGYRCH.get_TextMatrix(tempyearwindarray, 17)) = "-")) Then

                                msfg1.Col = 1
                                msfg1.Row = yycc

                                ' Only "name+n" entries are followed, and GST sub-windows and
                                ' windows whose rows are deleted "first" are skipped.
                                If InStr(1, MDIItax.MSFGYRCH.get_TextMatrix(tempyearwindarray, 17), "+") > 0 Then
                                    multsubtype = Mid(MDIItax.MSFGYRCH.get_TextMatrix(tempyearwindarray, 17), 1, InStr(1, MDIItax.MSFGYRCH.get_TextMatrix(tempyearwindarray, 17), "+") - 1)
                                    If multsubtype <> "GST" Then
                                        If ChkRowDelForsw(multsubtype) = False Then
                                            rowsel = yycc
                                            ' `colsel` is the last column number in the input
                                            ' row's column 11. ",2,7" gives 7.
                                            colsel = Val(Trim(Mid(Trim(msfg1.get_TextMatrix(yycc, 11)), InStrRev(Trim(msfg1.get_TextMatrix(yycc, 11)), ",") + 1)))
                                            If UCase(Trim(windowname)) <> "FBR" And UCase(Trim(windowname)) <> "WTX" And UCase(Trim(windowname)) <> "92E" And UCase(Trim(windowname)) <> "GST" Then
                                                chkyrchexist = False
                                                ' `gotosubwindowwhileopen` is passed `ConnYrCh` and
                                                ' `rowsel`/`colsel` set here.
                                                ' `totalsubwindowcolumns` is set to 5 after it
                                                ' returns.
                                                gotosubwindowwhileopen(ConnYrCh, msfg1, filename, Trim(MDIItax.MSFGYRCH.get_TextMatrix(tempyearwindarray, 17)), yrcharrindexposition, True, chkyrchexist)
                                                totalsubwindowcolumns = 5
                                                If chkyrchexist = True Then close_recordsetcommon(rs) : Exit Sub
                                            Else
                                                ' On this path, `totalsubwindowcolumns` is saved
                                                ' before `gotochildwindowwhileopen` and restored
                                                ' after it.
                                                chkcount4 = totalsubwindowcolumns
                                                chkyrchexist = False
                                                gotochildwindowwhileopen(ConnYrCh, msfg1, filename, Trim(MDIItax.MSFGYRCH.get_TextMatrix(tempyearwindarray, 17)), yrcharrindexposition, True, -1, "", chkyrchexist)
                                                totalsubwindowcolumns = chkcount4
                                                ' If `chkyrchexist` comes back True, the recordset
                                                ' is closed and the whole method returns without the
                                                ' final category step.
                                                If chkyrchexist = True Then close_recordsetcommon(rs) : Exit Sub
                                            End If
                                        End If
                                    End If
                                End If
                            End If

                            ' Ends the candidate search once a description row has matched this
                            ' input row.
                            rowsel = yycc
                            Exit While
                        End If
                    End If
                    tempyearwindarray = tempyearwindarray + 1
                End While

            End If
        Next

        ' `arnotprint` is not reset between input rows, only here and in the error handler.
        System.Array.Clear(arnotprint, 0, arnotprint.Length)
        ' The open mapping recordset is passed on so `getrowsofcategoryyrch` can work with the
        ' same records. The scratch recordset `temprs` is closed afterwards if it was left open.
        If mchkrowdel <> "first" Then

            temprs = New ADODB.Recordset
            getrowsofcategoryyrch(ConnYrCh, msfg1, filename, StartRow, windownameorg, rs, yrcharrindexposition, yrchfbt_child, temprs)

            If temprs.State = 1 Then
                temprs.Close()

            End If
        End If

        ' A State of 1 means the recordset is still open.
        If rs.State = 1 Then rs.Close()


        Exit Sub
' Any runtime error in the loop, such as a bad `CShort` or `Val` input, is logged with this
' method's name. The mapping recordset is then closed, so rows already saved by `Update` stay
' saved and later rows are skipped.
ErrHandler:

        System.Array.Clear(arnotprint, 0, arnotprint.Length)
        Call msglog(Err.Description & Space(10) & "getinputsfromfileyrch")
        close_recordsetcommon(rs)
    End Sub
End Module
