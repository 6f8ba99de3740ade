' Decides whether one list-item record may be used in a given grid cell, returning True only on
' paths that set it and False otherwise. The record is first filtered by its Input columns, Status
' and fieldname. It is then matched to the row, either by the header row's index value or by
' comparing its Index and category with the nearest "*" header row above. A match must pass
' CheckListItemBasedOnListCondition and, for single-use items picked from a list, Is_item_exist
' must report the item as not already present.
Partial Module modFunction4
    Public Function Is_CurrRow_ListItem(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByVal row As Integer, ByVal col As Integer, ByVal rssalaryitems As ADODB.Recordset, ByVal rwcondval As String, ByVal rwcatval As String, ByVal rwdispval As String, ByVal rwindxval As String, ByVal rwfieldval As String, ByVal firstval As String, Optional ByVal forSelectFromList As Boolean = False, Optional ByVal DataEntryYrch As Boolean = False, Optional ByVal FromLockedListValidation As Boolean = False, Optional ByRef rw As Integer = -1, Optional ByRef fixedrowindex As String = "", Optional ByRef statusval As String = "", Optional ByRef fixcatgry As String = "") As Boolean
        Dim firstpartcat As Boolean
        Dim txtstr As String
        Dim rwcmp As Integer
        Dim foundMatch As Boolean
        Dim foundcmp As Integer
        Dim listCondOk As Boolean
        ' Any runtime error is logged through msglog and the function returns False.
        On Error GoTo ErrHand
        If Not IsDBNull(rssalaryitems.Fields("Input").Value) Then
            ' Commas wrap both sides so only whole column numbers match: Input "3,5,15" becomes
            ' ",3,5,15,", which contains ",5," for col 5 but not ",1," for col 1. A null Input
            ' places no column restriction.
            If InStr(1, "," & rssalaryitems.Fields("Input").Value & ",", "," & CStr(col) & ",") = 0 Then
                GoTo exitHand
            End If
        End If
        If Not IsDBNull(rssalaryitems.Fields("Status").Value) Then
            ' Status is upper-cased before the search, so CurStatus_Char and CurStatus_List_Char
            ' must be upper case to match. CurStatus_List_Char is skipped when empty, and a Status
            ' of exactly "-" is accepted regardless.
            If InStr(1, UCase(rssalaryitems.Fields("Status").Value), CurStatus_Char) > 0 Or (CurStatus_List_Char <> "" And InStr(1, UCase(rssalaryitems.Fields("Status").Value), CurStatus_List_Char) > 0) Or Trim(rssalaryitems.Fields("Status").Value) = "-" Then
            Else
                GoTo exitHand
            End If
        Else
            ' A null Status rejects the record.
            GoTo exitHand
        End If
        If IsDBNull(rssalaryitems.Fields("fieldname").Value) Then
            GoTo exitHand
        Else
            If Trim(rssalaryitems.Fields("fieldname").Value) = "" Then
                GoTo exitHand
            End If
        End If
        ' A backslash in rwcondval, for a MAIN caller or a grid on a form named FRMFBT, sends even
        ' "*" rows down the header-comparison path below.
        If firstval = "MAIN" And InStr(1, rwcondval, "\") > 0 Then
            firstpartcat = True
        End If
        If UCase(msfg1.FindForm.Name) = "FRMFBT" And InStr(1, rwcondval, "\") > 0 Then
            firstpartcat = True
        End If
        If (rwdispval = "*" And firstpartcat = False) Then
            ' On the direct path the trimmed category must equal rwindxval exactly; a null
            ' category rejects.
            If IsDBNull(rssalaryitems.Fields("category").Value) Then
                GoTo exitHand
            ElseIf rwindxval <> Trim(rssalaryitems.Fields("category").Value) Then
                GoTo exitHand
            Else
                foundMatch = True
            End If
        Else
            ' rw = -1 means the header row is not known yet. The scan walks up until column 9
            ' holds "*" and takes column 8 as fixedrowindex. Both are ByRef, so a caller can pass
            ' them back to skip the scan for later records.
            If rw = -1 Then
                rw = row
                While rw >= 0
                    If Trim(msfg1.TextMatrix(rw, 9)) = "*" Then
                        Exit While
                    End If
                    rw = rw - 1
                End While
                fixedrowindex = Trim(msfg1.TextMatrix(rw, 8))
            End If

            If InStr(rwcondval, "\") > 0 Then
                ' Only the single character after the last backslash counts, so "A\3" gives 3. A
                ' non-digit gives 0.
                rwcmp = Val(Mid(rwcondval, InStrRev(rwcondval, "\") + 1, 1))
            Else
                rwcmp = 0
            End If
            If rwcmp = 0 Then
                ' With no digit, the position of "*" in Index marks the compared position.
                ' Example: Index "1.*.2" gives 3, with fixedrowindex "1.4.2". The prefixes "1."
                ' match, and ".2" after the "*" equals fixedrowindex from its first "." at or
                ' after position 3.
                foundcmp = If(IsDBNull(rssalaryitems.Fields("Index").Value), 0, Val(CStr(InStr(1, Trim(rssalaryitems.Fields("Index").Value), "*"))))
                ' The null and zero tests come first and OrElse stops early, so Mid never gets a
                ' negative length from foundcmp - 1. Any failed test leaves foundMatch False.
                If IsDBNull(rssalaryitems.Fields("Index").Value) OrElse foundcmp = 0 OrElse Mid(Trim(rssalaryitems.Fields("Index").Value), 1, foundcmp - 1) <> Mid(fixedrowindex, 1, foundcmp - 1) OrElse Mid(Trim(rssalaryitems.Fields("Index").Value), foundcmp + 1) <> Trim(Mid(fixedrowindex, InStr(foundcmp, fixedrowindex, "."))) Then
                ElseIf IsDBNull(rssalaryitems.Fields("category").Value) Then
                Else
                    If rwcatval <> Trim(rssalaryitems.Fields("category").Value) Then
                    Else
                        foundMatch = True
                    End If
                End If
            Else
                ' Here the position comes from the condition digit. Index is compared with
                ' fixedrowindex the same way, and at the next check category is compared with
                ' rwcatval using prefix and dotted suffix.
                If (IsDBNull(rssalaryitems.Fields("Index").Value) OrElse Mid(Trim(rssalaryitems.Fields("Index").Value), 1, rwcmp - 1) <> Mid(fixedrowindex, 1, rwcmp - 1) OrElse Mid(Trim(rssalaryitems.Fields("Index").Value), rwcmp + 1) <> Trim(Mid(fixedrowindex, InStr(rwcmp, fixedrowindex, ".")))) Then
                ElseIf IsDBNull(rssalaryitems.Fields("category").Value) Then
                Else
                    If Mid(Trim(rssalaryitems.Fields("category").Value), 1, rwcmp - 1) <> Mid(rwcatval, 1, rwcmp - 1) OrElse Mid(Trim(rssalaryitems.Fields("category").Value), InStr(rwcmp, Trim(rssalaryitems.Fields("category").Value), ".")) <> Trim(Mid(rwcatval, InStr(rwcmp, rwcatval, "."))) Then
                    Else
                        foundMatch = True
                    End If
                End If
            End If
        End If
        If foundMatch Then
            'Now checking the input condition
            listCondOk = True
            ' The list condition is read from "value" or "Single", depending on DataEntryYrch,
            ' inchildwindow and whether the form is FRMFORMS. A null column leaves the condition
            ' satisfied.
            If DataEntryYrch Then
                If inchildwindow Then
                    If Not IsDBNull(rssalaryitems.Fields("value").Value) Then
                        listCondOk = CheckListItemBasedOnListCondition(rssalaryitems.Fields("value").Value, msfg1, row)
                    End If
                Else
                    If Not IsDBNull(rssalaryitems.Fields("Single").Value) Then
                        listCondOk = CheckListItemBasedOnListCondition(rssalaryitems.Fields("Single").Value, msfg1, row)
                    End If
                End If
            Else
                If UCase(msfg1.FindForm.Name) <> "FRMFORMS" Or inchildwindow Then
                    If Not IsDBNull(rssalaryitems.Fields("value").Value) Then
                        listCondOk = CheckListItemBasedOnListCondition(rssalaryitems.Fields("value").Value, msfg1, row)
                    End If
                Else
                    If Not IsDBNull(rssalaryitems.Fields("Single").Value) Then
                        listCondOk = CheckListItemBasedOnListCondition(rssalaryitems.Fields("Single").Value, msfg1, row)
                    End If
                End If
            End If
            If listCondOk Then
                ' Matches found on the direct index path return True here, without the Single flag
                ' checks.
                If rwdispval = "*" And firstpartcat = False Then
                    Is_CurrRow_ListItem = True
                    Exit Function
                End If
                txtstr = ""
                If Not IsDBNull(rssalaryitems.Fields("Single").Value) Then
                    txtstr = rssalaryitems.Fields("Single").Value
                End If
                ' Text from "$%" onward is dropped, so flags are searched only before it: "1N$%x"
                ' becomes "1N".
                If InStr(1, txtstr, "$%") > 0 Then
                    txtstr = Mid(txtstr, 1, InStr(1, txtstr, "$%") - 1)
                End If
                If rwcmp > 0 Then
                    ' A "1" flag makes the item single-use when selecting from a list outside
                    ' locked-list validation. It is accepted only if Is_item_exist does not find
                    ' it for rw.
                    If InStr(1, txtstr, "1") > 0 And forSelectFromList And FromLockedListValidation = False Then
                        If Not Is_item_exist(msfg1, rw, rssalaryitems.Fields("fieldname").Value, rssalaryitems.Fields("aliasname").Value, col, fixcatgry) Then
                            Is_CurrRow_ListItem = True
                            Exit Function
                        End If
                    Else
                        Is_CurrRow_ListItem = True
                        Exit Function
                    End If
                Else
                    ' An empty statusval is filled from row 0, column 15 of frmmain's grid and
                    ' returned through the ByRef argument.
                    If statusval = "" Then statusval = frmmain.msfg1.TextMatrix(0, 15)
                    ' "Non Resident" rows reject items flagged "N", and a null condition also
                    ' rejects.
                    If statusval = "Non Resident" And InStr(1, txtstr, "N") > 0 Then
                    ElseIf Not IsDBNull(rssalaryitems.Fields("condition").Value) Then
                        ' Items whose condition mentions USER are rejected in columns where
                        ' ThisColHasControl reports a "P" control.
                        If ThisColHasControl(rwfieldval, "P", col) And InStr(1, UCase(rssalaryitems.Fields("condition").Value), "USER") > 0 Then
                        Else
                            If InStr(1, txtstr, "1") > 0 And forSelectFromList And FromLockedListValidation = False Then
                                If firstval = "MAIN" Then
                                    If Not Is_item_exist(msfg1, rw, rssalaryitems.Fields("fieldname").Value, rssalaryitems.Fields("aliasname").Value, col, fixcatgry) Then
                                        Is_CurrRow_ListItem = True
                                        Exit Function
                                    End If
                                Else
                                    ' For non-MAIN callers below 2020 in ay_First_part,
                                    ' Is_item_exist is given "-" instead of the alias name.
                                    If ay_First_part >= 2020 Then
                                        If Not Is_item_exist(msfg1, rw, rssalaryitems.Fields("fieldname").Value, rssalaryitems.Fields("aliasname").Value, col, fixcatgry) Then
                                            Is_CurrRow_ListItem = True
                                            Exit Function
                                        End If
                                    Else
                                        If Not Is_item_exist(msfg1, rw, rssalaryitems.Fields("fieldname").Value, "-", col, fixcatgry) Then
                                            Is_CurrRow_ListItem = True
                                            Exit Function
                                        End If
                                    End If
                                End If
                            Else
                                Is_CurrRow_ListItem = True
                                Exit Function
                            End If
                        End If
                    Else
                    End If
                End If
            End If
        End If
        ' Reached when no branch set a result, so the function returns False without running the
        ' error log.
        Exit Function
ErrHand:
        ' After logging, execution falls through to exitHand and returns False.
        msglog(Err.Description & Space(10) & "Is_CurrRow_ListItem", False, True)
exitHand:
    End Function

End Module
