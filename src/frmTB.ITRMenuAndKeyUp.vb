' Handles three trial-balance form actions: sending the trial balance on to ITR data entry,
' resetting the tree view of MSFgTrialBal, and passing the grid's key-up events to the form's
' shared handler. mnutoITR_Click runs a chain of checks in order: unlock, feature block, a formula
' condition for domestic companies, an unbalanced difference row, and intraday heads. It then
' fills MSFgTrialBalAdj from MSFgTrialBal, rounds it and prepares the map grid, then hides the
' form and opens an ITR data-entry menu item chosen from str_forms and the assessment year. Each
' handler logs runtime errors through msglog instead of raising them.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class frmTB
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True only after every check passes and the form is hidden; each earlier exit leaves
    ''' the default False.
    ''' </summary>
    Private Function mnutoITR_Click() As Boolean
        On Error GoTo MnuHandler
        Dim i As Integer

        Dim Temp2 As Integer

        If UnlockWithMsg(Me, 1, False, False) = False Then Exit Function

        If BlockFeatures("ITRDATAENTRY", returnTB_ITRFormname(), True) Then Exit Function

        mnutoITR_Click = False
        If UCase(select_status) = "DOMESTIC COMPANY" And ay_First_part >= 2018 Then

            Dim Val As String
            ' The formula is evaluated against frmmain.msfg1, and its text is trimmed and
            ' upper-cased, so " yes " also blocks.
            Val = get_result_from_formula(frmmain.msfg1, "[IF([FORM1GETVALF(@2.69.50.00.00.00IN6)]=1)?Yes:No]")
            If UCase(Trim(Val)) = "YES" Then
                MsgWelrezo("1867", "", "", "")
                Exit Function
            End If
        End If

        ' All later checks, rounding and mapping read MSFgTrialBalAdj, which is filled here from
        ' MSFgTrialBal.
        GridToGrid(MSFgTrialBal, MSFgTrialBalAdj, 0, False)
        SaveIndexInArgCol(MSFgTrialBalAdj)

        ' Walks upward from the last row and stops at the first row whose column 11 does not start
        ' with "9". For example, rows coded 9.4, 9.3 and then 2.1 stop at 2.1, so only the
        ' trailing "9" block is searched.
        For i = MSFgTrialBalAdj.Rows - 1 To 8 Step -1
            Dim acctRowStr As String
            'exit if row is getting closed
            If InStr(1, Trim(MSFgTrialBalAdj.get_TextMatrix(i, 11)), "9") <> 1 Then
                Exit For
            End If
            If UCase(Trim(MSFgTrialBalAdj.get_TextMatrix(i, 4))) = "DIFFERENCE IN TRIAL BALANCE" And Trim(MSFgTrialBalAdj.get_TextMatrix(i, 11)) = "9.4" Then
                If Trim(MSFgTrialBalAdj.get_TextMatrix(i, 8)) <> "" Or Trim(MSFgTrialBalAdj.get_TextMatrix(i, 9)) <> "" Then
                    acctRowStr = Trim(MSFgTrialBalAdj.get_TextMatrix(i, 8))
                    ' The column 8 amount is shown when present; otherwise the column 9 amount is
                    ' used.
                    If acctRowStr = "" Then acctRowStr = Trim(MSFgTrialBalAdj.get_TextMatrix(i, 9))
                    MsgWelrezo("312", "str_diff", acctRowStr, "")
                    Exit Function
                End If
            End If
        Next

        If ay_First_part = 2023 Then
            For i = MSFgTrialBalAdj.Rows - 1 To 8 Step -1
                If UCase(Trim(MSFgTrialBalAdj.get_TextMatrix(i, 10))) = "TURNOVER FROM INTRADAY TRADING" OrElse UCase(Trim(MSFgTrialBalAdj.get_TextMatrix(i, 10))) = "DIRECT EXPENSES OF INTRADAY TRADING" Then
                    MsgWelrezo("3087", "", "", "")
                    mnuExitBsPl_Click()
                    Exit Function
                End If
            Next
        End If

        ' Rounding runs before mapping, so PrepareMapGridValues receives rounded amounts.
        TBGridDecOrRoundOff(MSFgTrialBalAdj, True, False)
        If PrepareMapGridValues(frmTBMap.MSFgTree, MSFgTrialBalAdj) = False Then
            mnuExitBsPl_Click()
            Exit Function
        End If

        If IsTBvertical() = True And ay_First_part >= 2020 Then
            ' Only the first "9.3" row from the bottom is examined; the Exit For below ends the
            ' scan whether or not that row was blank.
            For i = MSFgTrialBalAdj.Rows - 1 To 0 Step -1
                If MSFgTrialBalAdj.get_TextMatrix(i, 11) = "9.3" Then
                    If MSFgTrialBalAdj.get_TextMatrix(i, 8) = "" And MSFgTrialBalAdj.get_TextMatrix(i, 9) = "" Then
                        Dim SectionCode As String
                        Dim idx As Integer
                        SectionCode = "2.77.25.11.03.00"
                        idx = -1
                        ' idx stays -1 when the section row is not found, and the prompt is then
                        ' skipped.
                        idx = CInt(getIndexRow_frmMapGrd(SectionCode, frmTBMap.MSFgTree, 8))
                        If idx <> -1 Then
                            ' Row 1, column 17 of the map tree holds the column index that the
                            ' section value is read from.
                            Temp2 = CShort(frmTBMap.MSFgTree.get_TextMatrix(1, 17))
                            If Val(frmTBMap.MSFgTree.get_TextMatrix(idx, Temp2)) > 0 Then
                                ' Answering No abandons the move; any other answer continues.
                                If MsgWelrezo("2098", "", "", "") = vbNo Then
                                    mnuExitBsPl_Click()
                                    Exit Function
                                End If
                            End If
                        End If
                    End If
                    Exit For
                End If
            Next
        End If

        ' From here on the move is committed: caption restored, form hidden and fromExportBtn set
        ' before navigating.
        MDIItax.Text = MainCaption
        Me.Visible = False
        fromExportBtn = 1

        mnutoITR_Click = True


        '27.07.2010
        If InStr(1, "," & str_forms, ",3,") > 0 And ay_First_part >= 2017 Then
            frmmain.mnuItrdata_Click(frmmain.mnuItrdata.Item(4), New System.EventArgs())
            frmmain.toolbar_enterdetailsclick(False, False, "")
            Exit Function
        ElseIf InStr(1, "," & str_forms, ",4,") > 0 And ay_First_part < 2017 Then
            frmmain.mnuItrdata_Click(frmmain.mnuItrdata.Item(6), New System.EventArgs())
            frmmain.toolbar_enterdetailsclick(False, False, "")
        ElseIf InStr(1, "," & str_forms, ",5,") > 0 Then
            frmmain.mnuItrdata_Click(frmmain.mnuItrdata.Item(7), New System.EventArgs())
            frmmain.toolbar_enterdetailsclick(False, False, "")
        ElseIf InStr(1, "," & str_forms, ",6,") > 0 Then
            frmmain.mnuItrdata_Click(frmmain.mnuItrdata.Item(8), New System.EventArgs())
            frmmain.toolbar_enterdetailsclick(False, False, "")
        End If
        Exit Function
MnuHandler: 'frmTB
        ' If an error occurs after the return value is set to True, the function still returns
        ' True.
        msglog(Err.Description & Space(10) & "mnutoITR_Click_frmTB", False, True)
    End Function

    Private Sub mnuviewall_Click()
        On Error GoTo MnuHandler


        RowViews = 0
        setTreeLevel(-1, MSFgTrialBal, 8)
        Exit Sub
MnuHandler: 'frmTB
        msglog(Err.Description & Space(10) & "mnuviewall_Click", False, True)
    End Sub

    Private Sub MSFgTrialBal_KeyUpEvent(ByVal eventSender As Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_KeyUpEvent) Handles MSFgTrialBal.KeyUpEvent
        On Error GoTo MnuHandler
        Dim KeyCode As Integer = eventArgs.keyCode
        Dim Shift As Integer = eventArgs.shift

        ' Key code and shift are written back to the event arguments, so any change FormKeyUpEvent
        ' makes through its arguments reaches the grid.
        FormKeyUpEvent(KeyCode, Shift)
        eventArgs.shift = CShort(Shift)
        eventArgs.keyCode = CShort(KeyCode)


        If eventArgs.keyCode = 0 Then Exit Sub

        Exit Sub
MnuHandler: 'frmTB
        msglog(Err.Description & Space(10) & "MSFgTrialBal_KeyUpEvent", False, True)
    End Sub
End Class
