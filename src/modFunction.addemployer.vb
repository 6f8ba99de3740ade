' Builds grid rows in msfg1 from the template records in rsemp1 for one employee number. Each
' field is passed through Encrypt, and the employee's number is put into it, either by
' setdatafornextsource or by splicing two characters at empchangepos. The fields are then joined
' into one tab-separated row, which is inserted at RowVal when its display value, or the previous
' row's, is "*". The name of the grid's form picks which fields are read: FRMFBT and FRMFORMS use
' one set, other forms another. With forVC set, only the record the caller has positioned is
' handled. Errors are logged, and in normal mode the connection is reopened and the failing
' statement is retried.
Partial Module modFunction

    Sub addemployer(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal RowVal As Integer, ByVal rsemp1 As ADODB.Recordset, ByVal empno As Integer, ByVal eno As Integer, ByVal empchangepos As Integer, Optional ByRef forVC As Boolean = False)

        Dim txt2, txt4, err_msg, formatted, code, varx, rowcost, cond, index, varz, rowhide, rep2, empnoneno, formula, changedtext As String
        Dim startpos, endpos As Integer
        Dim allformula As String
        Dim header As String
        Dim subwin, typ As String
        Dim crwt, strr As String
        Dim errcount As Byte
        Dim comp, compr, disp, allformula_conditon As String
        Dim errdesc As String


        On Error GoTo err_label
        Dim scriptstr As String = ""

        ' samecolwidth is shared outside this routine; it is cleared here and set True only on the
        ' FRMFBT/FRMFORMS path when disp contains "#".
        samecolwidth = False



        disp = ""

        ' A recordset is empty exactly when EOF and BOF are both true.
        If rsemp1.EOF And rsemp1.BOF = True Then
            SpecialErrorMsgLog("Recordset is empty", "addemployer_1", "Row=" & RowVal & ",empno=" & empno & ",eno=" & eno & ",VC=" & forVC & ",Active=" & main_already_activated, msfg1, True, True)
            If forVC = False Then
                ' In normal mode the connection is reopened, but its result is ignored and the
                ' routine still exits without adding rows or calling getheadstartrows.
                If close_and_open_con_again("addemployer_2", "Disk or network error", 0) Then
                End If
            Else
                ' forVC is ByRef, so clearing it tells the caller that the single-record pass did
                ' not run.
                forVC = False
            End If
            GoTo out_fun

        Else
            ' In VC mode the caller's current record is kept, and the loop exits after that one
            ' record.
            If forVC = False Then
                rsemp1.MoveFirst()
            End If
            Do While rsemp1.EOF = False

                ' Each record starts from "-" defaults, so values from the previous record never
                ' carry over.
                rowcost = "-"
                rowhide = "-"
                txt2 = "-"
                strr = "-"
                varz = "-"
                rep2 = "-"
                crwt = "-"
                formatted = "-"
                empnoneno = ""
                index = CStr(empno)

                ' Pads to two digits: empno 7 gives "07"; 12 stays "12". A three-digit number is
                ' not cut, so the two-character splices below make their strings one character
                ' longer.
                If Len(Trim(index)) < 2 Then
                    index = "0" & Trim(index)
                End If


                formula = rsemp1.Fields("formula").Value

                formula = Trim(Encrypt(formula))

                ' "-" or an empty value means the field has nothing to substitute, so it stays
                ' "-".
                If (formula <> "-" And formula <> "") Then
                    rowcost = setdatafornextsource(formula, empchangepos, index)
                Else
                    rowcost = "-"
                End If

                changedtext = rsemp1.Fields("changedtext").Value

                changedtext = Trim(Encrypt(changedtext))

                If (changedtext <> "-" And changedtext <> "") Then
                    varx = setdatafornextsource(changedtext, empchangepos, index)
                Else
                    varx = "-"
                End If


                comp = rsemp1.Fields("showoutput").Value
                comp = Trim(Encrypt(comp))

                If (comp <> "-" And comp <> "") Then
                    ' Any "@" left in the substituted show-output text is removed.
                    strr = Replace(setdatafornextsource(comp, empchangepos, index), "@", "")
                Else
                    strr = "-"
                End If

                compr = rsemp1.Fields("formulaflow").Value

                compr = Trim(Encrypt(compr))

                If compr <> "-" And compr <> "" Then
                    rowhide = setdatafornextsource(compr, empchangepos, index)
                Else
                    rowhide = "-"
                End If

                comp = rsemp1.Fields("rowhide").Value
                comp = Trim(Encrypt(comp))
                If comp <> "-" And comp <> "" Then
                    varz = setdatafornextsource(comp, empchangepos, index)
                Else
                    varz = "-"
                End If

                compr = rsemp1.Fields("reportrowhide").Value 'report row hide

                compr = Trim(Encrypt(compr))

                If compr <> "-" And compr <> "" Then
                    rep2 = setdatafornextsource(compr, empchangepos, index)
                Else
                    rep2 = "-"
                End If

                comp = rsemp1.Fields("reportcolumnorder").Value

                compr = Trim(Encrypt(comp))

                ' Column order and underline get number substitution only when ay_First_part is at
                ' least 2023; otherwise the trimmed value is used unchanged.
                If ay_First_part >= 2023 Then
                    If compr <> "-" And compr <> "" Then
                        crwt = setdatafornextsource(compr, empchangepos, index)
                    Else
                        crwt = "-"
                    End If
                Else
                    crwt = compr
                End If

                comp = rsemp1.Fields("underline").Value

                compr = Trim(Encrypt(comp))

                If ay_First_part >= 2023 Then
                    If compr <> "-" And compr <> "" Then
                        formatted = setdatafornextsource(compr, empchangepos, index)
                    Else
                        formatted = "-"
                    End If
                Else
                    formatted = compr
                End If

                comp = rsemp1.Fields("category").Value

                compr = Encrypt(comp)

                ' A "*" at empchangepos keeps the category as it is. Otherwise two characters
                ' there are replaced: "AB01CD" with empchangepos 3 and index "07" becomes "AB" &
                ' "07" & "CD" = "AB07CD".
                If Mid(Trim(compr), empchangepos, 1) = "*" Then
                    txt2 = Trim(compr)
                Else


                    txt2 = Mid(Trim(compr), 1, empchangepos - 1) & index & Mid(Trim(compr), empchangepos + 2, Len(compr))

                End If


                comp = rsemp1.Fields("condition").Value
                cond = Encrypt(comp)

                ' The text between the first pair of backslashes becomes eno. The search then
                ' resumes past the new value, so the text between the second and third backslash
                ' becomes index: "A\x\B\y\C" with eno 5 and index "07" gives "A\5\07\y\C".
                If InStr(1, UCase(cond), "\") > 0 Then 'conditionally format for column
                    startpos = InStr(1, Trim(cond), "\") + 1
                    endpos = InStr(startpos, Trim(cond), "\")
                    cond = Trim(Mid(Trim(cond), 1, startpos - 1)) & eno & Trim(Mid(Trim(cond), endpos))

                    startpos = InStr(startpos, Trim(cond), "\") + 1
                    endpos = InStr(startpos, Trim(cond), "\")
                    cond = Trim(Mid(Trim(cond), 1, startpos - 1)) & index & Trim(Mid(Trim(cond), endpos))
                End If

                comp = rsemp1.Fields("Index").Value
                compr = Trim(Encrypt(comp))


                ' index now holds the spliced Index field instead of the padded number. category
                ' and condition above must run first, because they need the padded number.
                index = Mid(compr, 1, empchangepos - 1) & index & Mid(compr, empchangepos + 2, Len(compr))

                ' For "E" field types, the last character of the name (before any ":") is replaced
                ' by eno: "Emp1:Salary" with eno 3 gives "Emp3:Salary". A name that is empty
                ' before the colon makes Mid's length negative, which raises an error and jumps to
                ' err_label.
                If InStr(1, Encrypt(rsemp1.Fields("fieldtype").Value), "E") > 0 Then
                    If UCase(msfg1.FindForm.Name) <> "FRMFBT" And UCase(msfg1.FindForm.Name) <> "FRMFORMS" Then
                        compr = Trim(Encrypt(rsemp1.Fields("fieldname").Value))
                    Else 'FRMFBT OR FORMS FORM
                        compr = Trim(Encrypt(rsemp1.Fields("subfieldname").Value))
                    End If
                    If InStr(1, compr, ":") > 0 Then

                        disp = Trim(Mid(compr, 1, InStr(1, compr, ":") - 1))
                        disp = Trim(Mid(Trim(disp), 1, Len(Trim(disp)) - 1)) & eno
                        disp = disp & Trim(Mid(compr, InStr(1, compr, ":")))
                    Else
                        disp = Trim(Mid(compr, 1, Len(compr) - 1)) & eno
                    End If
                Else
                    If UCase(msfg1.FindForm.Name) <> "FRMFBT" And UCase(msfg1.FindForm.Name) <> "FRMFORMS" Then
                        If IsDBNull(Encrypt(rsemp1.Fields("fieldname").Value)) Then
                            disp = ""
                        Else


                            disp = Encrypt(rsemp1.Fields("fieldname").Value)
                        End If
                    Else
                        If IsDBNull(Encrypt(rsemp1.Fields("subfieldname").Value)) Then
                            disp = ""
                        Else
                            disp = Encrypt(rsemp1.Fields("subfieldname").Value)
                        End If

                    End If
                End If

                ' Main-style forms read validation, subinmain, summary, subwindow, messages and
                ' field type straight from their own columns.
                If UCase(msfg1.FindForm.Name) <> "FRMFORMS" And UCase(msfg1.FindForm.Name) <> "FRMFBT" Then
                    allformula_conditon = Encrypt(rsemp1.Fields("outputvalidation").Value)
                    allformula = rsemp1.Fields("subinmain").Value
                    allformula = Encrypt(allformula)
                    comp = rsemp1.Fields("Summary").Value
                    typ = Encrypt(comp)
                    comp = rsemp1.Fields("subwindow").Value
                    subwin = Encrypt(comp)
                    comp = rsemp1.Fields("messages").Value
                    err_msg = Encrypt(comp)
                    comp = rsemp1.Fields("fieldtype").Value
                    code = Encrypt(comp)
                Else

                    ' A "#" in the display name marks the FRMFBT/FRMFORMS columns for the same
                    ' width.
                    If InStr(1, disp, "#") > 0 Then
                        samecolwidth = True
                    End If

                    allformula_conditon = rsemp1.Fields("subwindowformulaflow").Value
                    allformula_conditon = Encrypt(allformula_conditon)
                    allformula = ""
                    typ = Encrypt(rsemp1.Fields("subtomain").Value)
                    comp = rsemp1.Fields("messages").Value
                    compr = Encrypt(comp)
                    ' Text before "$" becomes the message, and the text after it, minus its last
                    ' character, becomes the subwindow header: "Bad$Head;" gives err_msg "Bad" and
                    ' subwin "Head".
                    startpos = InStr(1, compr, "$") + 1
                    If startpos > 1 Then 'header name is contained
                        subwin = Mid(compr, startpos, Len(compr) - startpos)
                        err_msg = Mid(compr, 1, startpos - 2)

                    Else
                        err_msg = compr
                        subwin = ""
                    End If

                    comp = rsemp1.Fields("fieldtype").Value
                    compr = Encrypt(comp)
                    ' When the field type has an "L" and a "*", the text after the first "L" is a
                    ' header. If the header has no "*" at empchangepos, the padded empno is
                    ' spliced in and the header is re-appended: "XL*A01" with empchangepos 3
                    ' becomes "XL*A07". If it does have a "*" there, the header is dropped and
                    ' compr ends at the "L".
                    startpos = InStr(1, compr, "L")
                    If startpos > 0 And InStr(1, compr, "*") > 0 Then
                        header = Mid(compr, startpos + 1)
                        compr = Mid(compr, 1, startpos)
                        If Mid(Trim(header), empchangepos, 1) <> "*" Then

                            code = CStr(empno)

                            If Len(code) < 2 Then
                                code = "0" & code
                            End If

                            header = Mid(Trim(header), 1, empchangepos - 1) & code & Mid(Trim(header), empchangepos + 2, Len(header))
                            compr = compr & header

                        End If
                    End If

                    ' code held the padded empno only as scratch; from here on it holds the field
                    ' type built above.
                    code = compr
                End If
                comp = rsemp1.Fields("display").Value
                compr = Encrypt(comp)
                ' A display of "*" marks a heading row, whose leading cells carry the name or
                ' column headings.
                If Trim(compr) = "*" Then

                    txt4 = ""

                    If InStr(1, disp, "#") > 0 Then
                        If UCase(msfg1.FindForm.Name) <> "FRMFORMS" And UCase(msfg1.FindForm.Name) <> "FRMFBT" Then
                            txt4 = columnheadings(Trim(disp)) & vbTab & " " & vbTab & " "
                        Else
                            ' empnoneno is passed here and added after typ in the row below, so
                            ' the row ends with whatever it holds after this call.
                            txt4 = columnheadings_sub_fbt(Trim(disp), empnoneno)

                        End If


                        txt4 = txt4 & vbTab & index & vbTab & Encrypt(rsemp1.Fields("display").Value) & vbTab & code & vbTab & Encrypt(rsemp1.Fields("Input").Value) & vbTab & Encrypt(rsemp1.Fields("output").Value) & vbTab & rowcost & vbTab & txt2 & vbTab & Encrypt(rsemp1.Fields("inputvalidation").Value) & vbTab & allformula_conditon & vbTab & subwin & vbTab & "0" & vbTab & cond & vbTab & Encrypt(rsemp1.Fields("value").Value) & vbTab & rowhide & vbTab & varz & vbTab & strr & vbTab & err_msg & vbTab & crwt & vbTab & formatted & vbTab & Encrypt(rsemp1.Fields("Space").Value) & vbTab & varx & vbTab & allformula & vbTab & rep2 & vbTab & typ & empnoneno
                    Else
                        ' Without "#", the name fills one cell followed by six blank cells. This
                        ' keeps index in column 8 and the display value in column 9, as in the row
                        ' built for non-heading records.
                        txt4 = txt4 & disp & vbTab & " " & vbTab & " " & vbTab & " " & vbTab & " " & vbTab & " " & vbTab & " " & vbTab & index & vbTab & Encrypt(rsemp1.Fields("display").Value) & vbTab & code & vbTab & Encrypt(rsemp1.Fields("Input").Value) & vbTab & Encrypt(rsemp1.Fields("output").Value) & vbTab & rowcost & vbTab & txt2 & vbTab & Encrypt(rsemp1.Fields("inputvalidation").Value) & vbTab & allformula_conditon & vbTab & subwin & vbTab & "0" & vbTab & cond & vbTab & Encrypt(rsemp1.Fields("value").Value) & vbTab & rowhide & vbTab & varz & vbTab & strr & vbTab & err_msg & vbTab & crwt & vbTab & formatted & vbTab & Encrypt(rsemp1.Fields("Space").Value) & vbTab & varx & vbTab & allformula & vbTab & rep2 & vbTab & typ
                    End If

                    If UCase(msfg1.FindForm.Name) <> "FRMFORMS" And UCase(msfg1.FindForm.Name) <> "FRMFBT" Then
                        ' Column 0 gets "-" for fold-flagged main-form rows and is empty
                        ' otherwise.
                        If Trim(Encrypt(rsemp1.Fields("foldflag").Value)) = "1" Then
                            txt4 = "-" & vbTab & txt4
                        Else
                            txt4 = vbTab & txt4
                        End If
                    Else
                        txt4 = vbTab & txt4
                    End If

                Else


                    ' Non-heading rows leave column 0, the name cell and the six heading cells
                    ' blank, and share the same later columns.
                    txt4 = vbTab & vbTab & " " & vbTab & " " & vbTab & " " & vbTab & " " & vbTab & " " & vbTab & " " & vbTab & index & vbTab & Encrypt(rsemp1.Fields("display").Value) & vbTab & code & vbTab & Encrypt(rsemp1.Fields("Input").Value) & vbTab & Encrypt(rsemp1.Fields("output").Value) & vbTab & rowcost & vbTab & txt2 & vbTab & Encrypt(rsemp1.Fields("inputvalidation").Value) & vbTab & allformula_conditon & vbTab & subwin & vbTab & "0" & vbTab & cond & vbTab & Encrypt(rsemp1.Fields("value").Value) & vbTab & rowhide & vbTab & varz & vbTab & strr & vbTab & err_msg & vbTab & crwt & vbTab & formatted & vbTab & Encrypt(rsemp1.Fields("Space").Value) & vbTab & varx & vbTab & allformula & vbTab & rep2 & vbTab & typ

                End If

                If forVC = True Then
                    ' In VC mode, column 9 (the display value) of the grid row just above the
                    ' insert point stands in for the previous record's display. The row is read
                    ' only if it exists.
                    If RowVal - 1 >= 0 And RowVal - 1 <= msfg1.Rows - 1 Then
                        scriptstr = msfg1.get_TextMatrix(RowVal - 1, 9)
                    End If

                End If
                ' A row is added when the previous record or this one has a display of "*". The
                ' first record in a pass counts only its own value, because scriptstr starts
                ' empty.
                If scriptstr = "*" Or Encrypt(rsemp1.Fields("display").Value) = "*" Then
                    msfg1.AddItem(txt4, RowVal)
                    ' The row is kept at zero height while formatgrid runs, then set to the shared
                    ' rowheight.
                    msfg1.set_RowHeight(RowVal, 0)

                    formatgrid(msfg1, RowVal, "MAIN")


                    msfg1.set_RowHeight(RowVal, rowheight)
                    ' RowVal is ByVal, so the increment only moves later inserts within this call;
                    ' skipped records do not advance it.
                    RowVal = RowVal + 1

                End If
                If forVC = True Then Exit Do

                ' Remembers this record's display value for the check made on the next record.
                scriptstr = Encrypt(rsemp1.Fields("display").Value)
                rsemp1.MoveNext()
            Loop

        End If


        ' Runs only after a non-empty recordset, and always on frmmain.msfg1 rather than the msfg1
        ' passed in.
        getheadstartrows(frmmain.msfg1)


out_fun:

        Exit Sub

err_label:
        errdesc = Err.Description
        SpecialErrorMsgLog(errdesc, "addemployer", "Row=" & RowVal & ",index=" & index & ",empno=" & empno & ",eno=" & eno & ",VC=" & forVC & ",Active=" & main_already_activated, msfg1, True, False)
        If forVC = False Then
            ' When reconnecting succeeds, Resume re-runs the statement that failed. errcount is
            ' passed along with each attempt. When reconnecting fails, the routine ends with no
            ' rows added after the failure point.
            If close_and_open_con_again("addemployer", errdesc, 0, errcount) Then
                Resume
            End If
        Else
            ' In VC mode nothing is retried; the caller sees forVC cleared instead.
            forVC = False
        End If
    End Sub

End Module
