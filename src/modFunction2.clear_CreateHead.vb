' Matches a trimmed head index by prefix to one of the main form's head checkboxes and ticks it.
' If the DeleteAndImport table lists the head's category with del_type HEAD, an already-ticked box
' is switched off and back on. For salary, self-occupied, let-out, long-term and short-term heads,
' a positive NumOfSources is written into the matching combo and passed to comboclick. Each
' handled head's code is appended to the comma-separated CheckedHeadStr, so callers that pass the
' same string across calls process each head only once. Errors are logged and swallowed rather
' than raised.
Option Strict Off
Option Explicit On
Imports ADODB
Partial Module modFunction2

    ''' <summary>
    ''' headindex is a dotted code such as "2.01.03". The DeleteAndImport lookup runs only when
    ''' IsNewFile is 0. CheckedHeadStr is read and extended in place. NumOfSources defaults to 0,
    ''' which leaves every combo untouched.
    ''' </summary>
    Public Sub clear_CreateHead(ByVal headindex As String, ByVal IsNewFile As Byte, ByRef CheckedHeadStr As String, Optional ByRef NumOfSources As Integer = 0)
        Dim alreadyisselectedcategoryhead As Byte
        On Error GoTo ErrHandler
        Dim RsDeleteAndImport As New ADODB.Recordset
        If IsNewFile = 0 Then
            ' Tests the first 1, 4 and 7 characters of the trimmed index, so "2.01.03" matches
            ' rows whose Category is "2", "2.01" or "2.01.03". Single quotes are doubled so they
            ' stay inside the SQL literals.
            RsDeleteAndImport.Open("Select Category from DeleteAndImport where (Category='" & Replace(Mid(Trim(headindex), 1, 1), "'", "''") & "' or Category='" & Replace(Mid(Trim(headindex), 1, 4), "'", "''") & "' or Category='" & Replace(Mid(Trim(headindex), 1, 7), "'", "''") & "') and trim(ucase(del_type))='HEAD'", ConConvrtFormula, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
            ' Any matching row sets the flag. Otherwise it stays 0, as it does when IsNewFile is
            ' nonzero.
            If RsDeleteAndImport.EOF = False Then alreadyisselectedcategoryhead = 1
            RsDeleteAndImport.Close()
        End If
        RsDeleteAndImport = Nothing

        ' The branches are tested in order and only the first matching prefix is handled. An index
        ' that matches none of them leaves CheckedHeadStr and the form unchanged.
        If Mid(Trim(headindex), 1, Len(salaryhead.Value)) = salaryhead.Value Then
            ' Wrapping both strings in commas makes this an exact token match. With CheckedHeadStr
            ' "2.01,3.01," the search runs over ",2.01,3.01,," and does not find a head such as
            ' "1" inside "2.01".
            If InStr(1, "," & CheckedHeadStr & ",", "," & salaryhead.Value & ",") > 0 Then Exit Sub

            headalreadyselected = False
            ' The combo is set only when this call is the one that ticks the box. A box that was
            ' already ticked keeps its current source count.
            If frmmain.ChkArray.Item(0).CheckState = CheckState.Unchecked Then
                frmmain.ChkArray.Item(0).CheckState = CheckState.Checked
                If NumOfSources > 0 Then
                    ' Salary alone resets its old value to 1 before the call. With NumOfSources 3,
                    ' comboclick sees old value 1 and combo text 3, and afterwards oldvalueSalary
                    ' and cntSalarycombo both become 3.
                    oldvalueSalary = 1
                    frmmain.cmbArray.Item(0).Text = NumOfSources
                    If frmmain.ChkArray.Item(0).CheckState = CheckState.Checked Then
                        comboselected = "SALARY"
                        comboclick(frmmain.msfg1, frmmain.cmbArray.Item(0), oldvalueSalary, salaryhead.Value)
                    End If
                    oldvalueSalary = NumOfSources
                    cntSalarycombo = NumOfSources
                End If
            Else
                ' An already-ticked box is cycled off and on only for a category listed in
                ' DeleteAndImport. Without such a row it is left as it is.
                If alreadyisselectedcategoryhead = 1 Then
                    frmmain.ChkArray.Item(0).CheckState = CheckState.Unchecked
                    frmmain.ChkArray.Item(0).CheckState = CheckState.Checked
                End If
            End If
            ' Recording the code here makes the guard above exit for any later index with this
            ' head prefix.
            CheckedHeadStr = CheckedHeadStr & salaryhead.Value & ","
        ElseIf Mid(Trim(headindex), 1, Len(othersourceshead.Value)) = othersourceshead.Value Then
            If InStr(1, "," & CheckedHeadStr & ",", "," & othersourceshead.Value & ",") > 0 Then Exit Sub

            headalreadyselected = False
            If frmmain.ChkArray.Item(8).CheckState = CheckState.Unchecked Then
                frmmain.ChkArray.Item(8).CheckState = CheckState.Checked
            Else
                If alreadyisselectedcategoryhead = 1 Then
                    frmmain.ChkArray.Item(8).CheckState = CheckState.Unchecked
                    frmmain.ChkArray.Item(8).CheckState = CheckState.Checked
                End If
            End If
            CheckedHeadStr = CheckedHeadStr & othersourceshead.Value & ","

        ElseIf Mid(Trim(headindex), 1, Len("2.01")) = "2.01" Then

            If InStr(1, "," & CheckedHeadStr & ",", ",2.01,") > 0 Then Exit Sub

            headalreadyselected = False
            If frmmain.ChkArray.Item(1).CheckState = CheckState.Unchecked Then
                frmmain.ChkArray.Item(1).CheckState = CheckState.Checked
                ' The self-occupied combo is filled only when ay_First_part is 2020 or more.
                ' Unlike salary, the existing oldvalueSelfOccupied is passed to comboclick
                ' unchanged.
                If NumOfSources > 0 And ay_First_part >= 2020 Then
                    If frmmain.ChkArray.Item(1).CheckState = CheckState.Checked Then
                        frmmain.cmbArray.Item(6).Text = NumOfSources
                        comboselected = "SELFOCCUPIED"
                        comboclick(frmmain.msfg1, frmmain.cmbArray.Item(6), oldvalueSelfOccupied, househead.Value)
                    End If
                    oldvalueSelfOccupied = NumOfSources
                    cntSelfOccupiedcombo = NumOfSources
                End If
            Else
                If alreadyisselectedcategoryhead = 1 Then
                    frmmain.ChkArray.Item(1).CheckState = CheckState.Unchecked
                    frmmain.ChkArray.Item(1).CheckState = CheckState.Checked
                End If
            End If
            CheckedHeadStr = CheckedHeadStr & "2.01,"

        ElseIf Mid(Trim(headindex), 1, Len("2.02")) = "2.02" Then

            If InStr(1, "," & CheckedHeadStr & ",", ",2.02,") > 0 Then Exit Sub

            headalreadyselected = False
            If frmmain.ChkArray.Item(2).CheckState = CheckState.Unchecked Then
                frmmain.ChkArray.Item(2).CheckState = CheckState.Checked
                ' Same pattern as self-occupied but with no year condition: combo 1 takes the
                ' count, and comboclick receives the previous oldvalueLetout.
                If NumOfSources > 0 Then
                    If frmmain.ChkArray.Item(2).CheckState = CheckState.Checked Then
                        frmmain.cmbArray.Item(1).Text = NumOfSources
                        comboselected = "LETOUTPROPERTY"
                        comboclick(frmmain.msfg1, frmmain.cmbArray.Item(1), oldvalueLetout, househead.Value)
                    End If
                    oldvalueLetout = NumOfSources
                    cntLetoutcombo = NumOfSources
                End If
            Else
                If alreadyisselectedcategoryhead = 1 Then
                    frmmain.ChkArray.Item(2).CheckState = CheckState.Unchecked
                    frmmain.ChkArray.Item(2).CheckState = CheckState.Checked
                End If
            End If
            CheckedHeadStr = CheckedHeadStr & "2.02,"

        ElseIf Mid(Trim(headindex), 1, Len("3.00.02")) = "3.00.02" Then

            If InStr(1, "," & CheckedHeadStr & ",", ",3.00.02,") > 0 Then Exit Sub

            headalreadyselected = False
            If frmmain.ChkArray.Item(3).CheckState = CheckState.Unchecked Then
                frmmain.ChkArray.Item(3).CheckState = CheckState.Checked
            Else
                If alreadyisselectedcategoryhead = 1 Then
                    frmmain.ChkArray.Item(3).CheckState = CheckState.Unchecked
                    frmmain.ChkArray.Item(3).CheckState = CheckState.Checked
                End If
            End If
            CheckedHeadStr = CheckedHeadStr & "3.00.02,"

        ElseIf Mid(Trim(headindex), 1, Len("3.01")) = "3.01" Then

            If InStr(1, "," & CheckedHeadStr & ",", ",3.01,") > 0 Then Exit Sub

            headalreadyselected = False
            If frmmain.ChkArray.Item(4).CheckState = CheckState.Unchecked Then
                frmmain.ChkArray.Item(4).CheckState = CheckState.Checked
            Else
                If alreadyisselectedcategoryhead = 1 Then
                    frmmain.ChkArray.Item(4).CheckState = CheckState.Unchecked
                    frmmain.ChkArray.Item(4).CheckState = CheckState.Checked
                End If
            End If
            CheckedHeadStr = CheckedHeadStr & "3.01,"

        ElseIf Mid(Trim(headindex), 1, Len("3.02")) = "3.02" Then

            If InStr(1, "," & CheckedHeadStr & ",", ",3.02,") > 0 Then Exit Sub

            headalreadyselected = False
            If frmmain.ChkArray.Item(5).CheckState = CheckState.Unchecked Then
                frmmain.ChkArray.Item(5).CheckState = CheckState.Checked
            Else
                If alreadyisselectedcategoryhead = 1 Then
                    frmmain.ChkArray.Item(5).CheckState = CheckState.Unchecked
                    frmmain.ChkArray.Item(5).CheckState = CheckState.Checked
                End If
            End If
            CheckedHeadStr = CheckedHeadStr & "3.02,"

        ElseIf Mid(Trim(headindex), 1, Len(businesshead.Value)) = businesshead.Value Then
            If InStr(1, "," & CheckedHeadStr & ",", ",3.01,") > 0 Then Exit Sub

            headalreadyselected = False
            If frmmain.ChkArray.Item(4).CheckState = CheckState.Unchecked Then
                frmmain.ChkArray.Item(4).CheckState = CheckState.Checked
            Else
                If alreadyisselectedcategoryhead = 1 Then
                    frmmain.ChkArray.Item(4).CheckState = CheckState.Unchecked
                    frmmain.ChkArray.Item(4).CheckState = CheckState.Checked
                End If
            End If
            CheckedHeadStr = CheckedHeadStr & "3.01,"

        ElseIf Mid(Trim(headindex), 1, Len("5.01")) = "5.01" Then

            If InStr(1, "," & CheckedHeadStr & ",", ",5.01,") > 0 Then Exit Sub

            headalreadyselected = False
            If frmmain.ChkArray.Item(6).CheckState = CheckState.Unchecked Then
                frmmain.ChkArray.Item(6).CheckState = CheckState.Checked
                If NumOfSources > 0 Then
                    If frmmain.ChkArray.Item(6).CheckState = CheckState.Checked Then
                        frmmain.cmbArray.Item(4).Text = NumOfSources
                        comboselected = "LONGTERM"
                        ' In the capital-gain branches, the old value and count are updated only
                        ' inside the checked test. In the salary and house branches they are
                        ' updated after that test.
                        comboclick(frmmain.msfg1, frmmain.cmbArray.Item(4), oldvalueLongterm, capitalgainhead.Value)
                        oldvalueLongterm = NumOfSources
                        cntLongtermcombo = NumOfSources
                    End If
                End If
            Else
                If alreadyisselectedcategoryhead = 1 Then
                    frmmain.ChkArray.Item(6).CheckState = CheckState.Unchecked
                    frmmain.ChkArray.Item(6).CheckState = CheckState.Checked
                End If
            End If
            CheckedHeadStr = CheckedHeadStr & "5.01,"

        ElseIf Mid(Trim(headindex), 1, Len("5.06")) = "5.06" Then

            If InStr(1, "," & CheckedHeadStr & ",", ",5.06,") > 0 Then Exit Sub

            headalreadyselected = False
            If frmmain.ChkArray.Item(7).CheckState = CheckState.Unchecked Then
                frmmain.ChkArray.Item(7).CheckState = CheckState.Checked
                If NumOfSources > 0 Then
                    If frmmain.ChkArray.Item(7).CheckState = CheckState.Checked Then
                        frmmain.cmbArray.Item(5).Text = NumOfSources
                        comboselected = "SHORTTERM"
                        ' Short-term gains use combo 5 and checkbox 7 but pass the same
                        ' capital-gain head as long-term gains.
                        comboclick(frmmain.msfg1, frmmain.cmbArray.Item(5), oldvalueShortterm, capitalgainhead.Value)
                        oldvalueShortterm = NumOfSources
                        cntShorttermcombo = NumOfSources
                    End If
                End If
            Else
                If alreadyisselectedcategoryhead = 1 Then
                    frmmain.ChkArray.Item(7).CheckState = CheckState.Unchecked
                    frmmain.ChkArray.Item(7).CheckState = CheckState.Checked
                End If
            End If
            CheckedHeadStr = CheckedHeadStr & "5.06,"
        End If
        ' Keeps the normal path out of the handler below.
        Exit Sub
ErrHandler:
        ' The message is tagged with the procedure name. Because the error is not re-raised, the
        ' caller continues and CheckedHeadStr may lack the token for the head that failed.
        msglog(Err.Description & Space(10) & "clear_CreateHead", False, True)
        close_recordsetcommon(RsDeleteAndImport, 0, 0, True)
    End Sub

End Module
