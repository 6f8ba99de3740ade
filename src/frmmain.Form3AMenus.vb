Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
#Const WSHShell = 1
Partial Friend Class frmmain
Inherits System.Windows.Forms.Form

    Sub dl_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles dl.Click

        'deletes sources thru DEL button in screens
        On Error GoTo ErrHandler
        Dim rwno As Integer
        Dim oldrwno As Integer
        Dim rows As Integer
        Dim i As Integer
        Dim rwprev As Integer
        Dim rw As Integer
        Dim pvr As String
        Dim flag3 As Boolean
        flag3 = False
        'save current row number to a variable for later use
        oldrwno = msfg1.Row
        ' The position of "*" in column 14 sets how many characters of the column 8 code form the
        ' head code. For example, "*" at position 6 takes 4 characters, such as "1.01", which is
        ' the form the comparisons below expect.
        pvr = Trim(Mid(Trim(msfg1.TextMatrix(msfg1.Row, 8)), 1, InStr(1, Trim(msfg1.TextMatrix(msfg1.Row, 14)), "*") - 2))
        ' The source prefix runs two characters past the "*" position, so it is four characters
        ' longer than the head code. With "*" at 6, the prefix is 8 characters.
        rwprev = InStr(1, Trim(msfg1.TextMatrix(msfg1.Row, 14)), "*") + 2
        singlesourcedeleteflag = False
        Dim pvrcode As String
        Dim langth As Integer
        pvrcode = Trim(Mid(Trim(msfg1.TextMatrix(oldrwno, 8)), 1, rwprev))
        langth = 20


        ' Rows below 20 are never searched. If no row matches, rwno stays 0.
        For rw = langth To msfg1.Rows - 1
            If Trim(Mid(Trim(msfg1.TextMatrix(rw, 8)), 1, rwprev)) = pvrcode Then
                rwno = rw
                Exit For
            End If
        Next rw
        For rw = rwno To msfg1.Rows - 1
            If Trim(Mid(Trim(msfg1.TextMatrix(rw, 8)), 1, rwprev)) <> pvrcode Then
                Exit For
            End If
        Next rw
        ' rw is the first row of another source, or Rows when the grid ends, so rows is the last
        ' row of this source.
        rows = rw - 1

        Dim srccd As Integer
        Dim source As String = ""
        Dim strtemp As String
        'check if there is any detail for this source
        flag3 = False
        If flag3 = False Then 'interest received
            For rw = rwno To rows
                source = Trim(msfg1.TextMatrix(rw, 12))
                If source = "" Or source = "-" Then Continue For
                source = source & ","
                ' Column 12 holds a comma-separated list of column numbers. The trailing comma
                ' added above lets the last entry be parsed. Entries that are not numbers give 0
                ' and are skipped.
                Do While InStr(1, source, ",") > 0
                    srccd = CInt(Val(Trim(Mid(source, 1, InStr(1, source, ",") - 1))))
                    If srccd > 0 Then
                        If Trim(msfg1.TextMatrix(rw, srccd)) <> "" Then
                            flag3 = True
                            ' The first non-blank amount settles the question, so jump out of both
                            ' loops.
                            GoTo outofinteresttotal
                        End If
                    End If
                    source = Mid(source, InStr(1, source, ",") + 1)
                Loop
            Next rw
        End If
outofinteresttotal:
        If flag3 = False Then 'dividends received
            For rw = rwno To rows
                source = Trim(msfg1.TextMatrix(rw, 11))
                If source = "" Or source = "-" Then Continue For
                source = source & ","
                Do While InStr(1, source, ",") > 0
                    srccd = CInt(Val(Trim(Mid(source, 1, InStr(1, source, ",") - 1))))
                    ' Here only columns from 2 upward are examined. The interest check above
                    ' accepts column 1.
                    If srccd > 1 Then
                        If Trim(msfg1.TextMatrix(rw, srccd)) <> "" Then
                            flag3 = True
                            GoTo outofdividendtotal
                        End If
                    End If
                    source = Mid(source, InStr(1, source, ",") + 1)
                Loop
            Next rw
        End If
outofdividendtotal:

        If flag3 = True Then
            'the head has some amount in details.ask whether to delete
            Dim button_pressed As Integer
            ' This is asked only when amounts exist. Answering No leaves the grid, counts and
            ' checkboxes untouched, because nothing above has changed them.
            button_pressed = MsgWelrezo(("115"), ("source"), ("in the head"), "")
            'there is data and the source is to be deleted
            If button_pressed = MsgBoxResult.No Then 'pressed no for delete
                Exit Sub 'do nothing
            End If
        End If

        setflags_forfile_edit(False)
        '---8.4.8
        If pvr = "1.01" Then
            'checks if there are no more other salary incomes
            cntSalarycombo = cntSalarycombo - 1
            cmbArray.Item(0).Text = CStr(Val(cmbArray.Item(0).Text) - 1)
            oldvalueSalary = oldvalueSalary - 1
            ' When the last source of a head goes, the head is unchecked and the method returns
            ' without removing grid rows.
            If cntSalarycombo = 0 Then
                singlesourcedeleteflag = True
                'no more combo heads exists, so uncheck the main head
                ChkArray.Item(0).CheckState = System.Windows.Forms.CheckState.Unchecked
                ' When headsselected is 1, the head must keep one row, so the count is restored to
                ' 1.
                If headsselected = 1 Then 'in hide area head select, the combo complusory, so keep a single row
                    cntSalarycombo = 1
                    cmbArray.Item(0).Text = "1"
                    oldvalueSalary = 1
                End If
                Exit Sub 'does not need to go row by row
            End If
        ElseIf pvr = "2.01" Then
            cntSelfOccupiedcombo = cntSelfOccupiedcombo - 1
            ' Combo and checkbox indices do not run in parallel. This head uses combo 6 but
            ' checkbox 1.
            cmbArray.Item(6).Text = CStr(Val(cmbArray.Item(6).Text) - 1)
            oldvalueSelfOccupied = oldvalueSelfOccupied - 1
            If cntSelfOccupiedcombo = 0 Then
                singlesourcedeleteflag = True
                'no more combo heads exists, so uncheck the main head
                ChkArray.Item(1).CheckState = System.Windows.Forms.CheckState.Unchecked
                If headsselected = 1 Then 'in hide area head select, the combo complusory, so keep a single row
                    cntSelfOccupiedcombo = 1
                    cmbArray.Item(6).Text = "1"
                    oldvalueSelfOccupied = 1
                End If
                Exit Sub 'does not need to go row by row
            End If
        ElseIf pvr = "2.02" Then
            cntLetoutcombo = cntLetoutcombo - 1
            cmbArray.Item(1).Text = CStr(Val(cmbArray.Item(1).Text) - 1)
            oldvalueLetout = oldvalueLetout - 1
            If cntLetoutcombo = 0 Then
                singlesourcedeleteflag = True
                'no more combo heads exists, so uncheck the main head
                ChkArray.Item(2).CheckState = System.Windows.Forms.CheckState.Unchecked
                If headsselected = 1 Then 'in hide area head select, the combo complusory, so keep a single row
                    cntLetoutcombo = 1
                    cmbArray.Item(1).Text = "1"
                    oldvalueLetout = 1
                End If
                Exit Sub 'does not need to go row by row
            End If
        ElseIf pvr = "3.01" Then
            cntBusinesscombo = cntBusinesscombo - 1
            cmbArray.Item(2).Text = CStr(Val(cmbArray.Item(2).Text) - 1)
            oldvalueBusiness = oldvalueBusiness - 1
            If cntBusinesscombo = 0 Then
                singlesourcedeleteflag = True
                'no more combo heads exists, so uncheck the main head
                ChkArray.Item(4).CheckState = System.Windows.Forms.CheckState.Unchecked
                If headsselected = 1 Then 'in hide area head select, the combo complusory, so keep a single row
                    cntBusinesscombo = 1
                    cmbArray.Item(2).Text = "1"
                    oldvalueBusiness = 1
                End If
                Exit Sub 'does not need to go row by row
            End If
        ElseIf pvr = "3.02" Then
            cntProfessioncombo = cntProfessioncombo - 1
            cmbArray.Item(3).Text = CStr(Val(cmbArray.Item(3).Text) - 1)
            oldvalueProfession = oldvalueProfession - 1
            If cntProfessioncombo = 0 Then
                singlesourcedeleteflag = True
                'no more combo heads exists, so uncheck the main head
                ChkArray.Item(5).CheckState = System.Windows.Forms.CheckState.Unchecked
                'puts the precreated default row of OTHERS
                rw = searchforindex(msfg1, "5.06.02.03.00.00", 0, 0, False, 0, "")
                ' processformula is tagged with the caller name only for the duration of this
                ' call, and then the tag is cleared.
                Processformula_calledproc = "dl_Click1"
                ' This recalculates only if the default row was found.
                If rw <> 0 Then processformula((msfg1), (rw), (False), (False), (False), (False), (False), (False), (""), 0)
                Processformula_calledproc = ""
                If headsselected = 1 Then 'in hide area head select, the combo complusory, so keep a single row
                    cntProfessioncombo = 1
                    cmbArray.Item(3).Text = "1"
                    oldvalueProfession = 1
                End If
                Exit Sub 'does not need to go row by row
            End If

        ElseIf pvr = "5.01.01" Then

            'short term otherwise coming as other
            cntLongtermcombo = cntLongtermcombo - 1
            cmbArray.Item(4).Text = CStr(Val(cmbArray.Item(4).Text) - 1)
            oldvalueLongterm = oldvalueLongterm - 1
            If cntLongtermcombo = 0 Then
                singlesourcedeleteflag = True
                'no more combo heads exists, so uncheck the main head
                ChkArray.Item(6).CheckState = System.Windows.Forms.CheckState.Unchecked
                If headsselected = 1 Then 'in hide area head select, the combo complusory, so keep a single row
                    cntLongtermcombo = 1
                    cmbArray.Item(4).Text = "1"
                    oldvalueLongterm = 1
                End If
                Exit Sub 'does not need to go row by row
            End If
        ElseIf pvr = "5.06.01" Then
            cntShorttermcombo = cntShorttermcombo - 1
            cmbArray.Item(5).Text = CStr(Val(cmbArray.Item(5).Text) - 1)
            oldvalueShortterm = oldvalueShortterm - 1
            If cntShorttermcombo = 0 Then
                singlesourcedeleteflag = True
                'no more combo heads exists, so uncheck the main head
                ChkArray.Item(7).CheckState = System.Windows.Forms.CheckState.Unchecked
                If headsselected = 1 Then 'in hide area head select, the combo complusory, so keep a single row
                    cntShorttermcombo = 1
                    cmbArray.Item(5).Text = "1"
                    oldvalueShortterm = 1
                End If
                Exit Sub 'does not need to go row by row
            End If

        Else
            ' For any other head code, nothing is changed, even after the user confirmed.
            Exit Sub
        End If
        'some sources exists
        'releases the source from detail mapping
        srccd = InStr(1, Trim(msfg1.TextMatrix(rwno, 14)), "*")
        releasesub((msfg1), (rwno), (rows))
        removehead((msfg1), (rwno), (rows))
        Call ClearUndoGrid(Me, False, Nothing)
        Me.txtinput.Visible = False
        Dim srccd1 As String
        srccd1 = pvr
        ' This keeps the original start row for renumbering.
        rows = rwno
        ' After removal, rwno may point at a row of another head. In that case, step back so the
        ' upward walk starts inside this head.
        If Trim(Mid(Trim(msfg1.TextMatrix(rwno, 8)), 1, Len(pvr))) <> srccd1 Then rwno = rwno - 1
        For rw = rwno To 0 Step -1
            ' A "*" at the start of column 14 marks the head row, which is the upper limit.
            If Mid(Trim(msfg1.TextMatrix(rw, 14)), 1, 1) = "*" Then Exit For 'exit for head row
            If Trim(Mid(Trim(msfg1.TextMatrix(rw, 8)), 1, Len(pvr))) <> srccd1 Then Exit For 'last row of this source
        Next rw
        ' rw now points to the first row after the head row, or the first row of this head code.
        rw = rw + 1
        For i = rw To msfg1.Rows - 1
            If Trim(Mid(Trim(msfg1.TextMatrix(i, 8)), 1, Len(pvr))) <> srccd1 Then Exit For 'last row of this source
            ' InStr matches the digit anywhere in column 11, so a list such as "12" also stops the
            ' walk.
            If InStr(1, msfg1.TextMatrix(i, 11), "2") > 0 Then Exit For
            If InStr(1, msfg1.TextMatrix(i, 11), "3") > 0 Then Exit For
            If InStr(1, msfg1.TextMatrix(i, 11), "4") > 0 Then Exit For
            If InStr(1, msfg1.TextMatrix(i, 11), "5") > 0 Then Exit For
        Next i
        ' rowsel is the first row that stops the walk, or Rows if none does.
        rowsel = i
        'puts the case justification for the total sorce to match with changed value besides the
        Processformula_calledproc = "dl_Click2"
        processformula(msfg1, rowsel, False, False, False, False, False, False, "", 0) 'only for the source row, the source totals to be calculated
        Processformula_calledproc = ""
        If srccd = InStr(1, Trim(msfg1.TextMatrix(rwno, 14)), "*") Then
            renumberthesources((msfg1), (rows))
        End If

        Exit Sub
ErrHandler:
        ' The error is logged with the procedure name and not raised. Any grid changes made before
        ' the failure remain.
        strtemp = Err.Description & Space(10) & "dl_Click"
        Call msglog((strtemp), (False), (True))

    End Sub

    ''' <summary>
    ''' Opens Form 3A detail entry through the shared routine. Errors are logged under this
    ''' procedure name.
    ''' </summary>
    Private Sub mnuForm3Adetails_Click()
        On Error GoTo fail 'created 12/2006 like form 2 click
        frmforms_form_name = "Form3A"
        Call form1_type_forms_enterdetails_click_event(False, False)
        Exit Sub
fail:
        Dim strtemp As String
        strtemp = Err.Description & Space(10) & "mnuForm3Adetails_Click"
        Call msglog((strtemp), (False), (True))

    End Sub
    ''' <summary>
    ''' Shows Form 3A through the shared display routine. Errors are logged, not raised.
    ''' </summary>
    Public Sub mnuform3Ashow_Click()
        On Error GoTo fail
        frmforms_form_name = "Form3A"
        Call form1_type_forms_show_click_event("DOC", 0, 0, False, "", False, "", 0, 0)
        Exit Sub
fail:
        Dim strtemp As String
        strtemp = Err.Description & Space(10) & "mnuform3Ashow_Click"
        Call msglog((strtemp), (False), (True))
    End Sub
End Class
