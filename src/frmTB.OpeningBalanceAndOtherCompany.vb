' Fills the trial balance grid MSFgTrialBal with opening-stock item rows built from XML data read
' into the working grid msfgmainsdf. GetOpeningBalance finds the stock reserved row and clears
' earlier stock sections. Depending on msfg1 cell (1,19), it reads either inventory masters plus
' an inventory group summary, or a plain group summary. It then inserts one row per summary item
' under the opening-stock row, matches each to its master row, and re-indexes the kept rows.
' XmlreadOtherCmpny repeats XML reads once per `<SEPG>` segment of msfg1 cell (1,15), restoring
' the cell afterwards; GetOpeningBalance calls it while IsgrpComp is temporarily 2. The help and
' Deactivate handlers are independent of this flow.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class frmTB
	Inherits System.Windows.Forms.Form


	' To fill Stock-in-hand returned by GetOpeningBalance function in TB.
    Public Sub GetOpeningBalance(ByRef flag_stock As Integer)
        ' Any runtime error jumps to the handler, which only logs it, so rows already inserted or
        ' removed in either grid stay as they are.
        On Error GoTo ErrorHandler
        'flag_stock :- If entry of stock is deleted then flag is set to stop creation of Shadow entry

        Dim k, totalstockrows, i, col_tbName, col_xmlnaturecol, col_xmlopngblcol, l, rw As Integer
        Dim rowno_index As Double
        Dim cnt As Integer
        Dim i_Reserverved, i_parent As Integer
        Dim prevname As String = ""
        Dim previndex As String = ""
        Dim tmpStkResgrp, storeopngblbeforeRev, storelibility As String
        Dim rowno, totalstockrows1 As Integer

        Dim masterstart, masterend As Integer
        Dim stkrevrowendgrpres As Integer
        Dim LedgrStart, LedgrEnd, rowno_opngbal As Integer

        Dim storeCntrldInvGrp, rettemplname As String
        Dim temp_val As String = ""

        ' Scans upward from the last row and stops at row 8, so the bottom-most row whose column
        ' 19 equals sStkResName wins; if none matches the value stays 0.
        For rowno = MSFgTrialBal.Rows - 1 To 8 Step -1
            If MSFgTrialBal.get_TextMatrix(rowno, 19) = sStkResName Then
                stkrevrowendgrpres = rowno
                Exit For
            End If
        Next

        ' Without a stock reserved row there is nothing to attach items to, so flag_stock is left
        ' untouched.
        If stkrevrowendgrpres = 0 Then
            Exit Sub
        End If

        col_tbName = ModProcessFormula.getcolnum("NAME=", msfgmainsdf, masterstart, "True", False)
        col_xmlnaturecol = ModProcessFormula.getcolnum("RESERVEDNAME=", msfgmainsdf, masterstart, "True", False)
        totalstockrows1 = ModProcessFormula.getcolnum("grptype", msfgmainsdf, masterstart, "True", False)

        If IsTallyPrime = True Then
            i_parent = ModProcessFormula.getcolnum("<PARENT", msfgmainsdf, masterstart, "True", False)
        Else
            i_parent = ModProcessFormula.getcolnum("<PARENT>", msfgmainsdf, masterstart, "True", False)

        End If

        totalstockrows = msfgmainsdf.Cols - 1
        ' tmpStkResgrp is the stock group's name; it is the parent given to orphan items and the
        ' parent every kept item must have.
        tmpStkResgrp = talyCurName(sStkResName, col_xmlnaturecol, col_tbName)
        Call findstartend_subgrid("MASTER", masterstart, masterend, "", 0)
        ' Runs bottom-up so RemoveItem never shifts a row that is still to be visited; it drops
        ' all stock sections from earlier runs so the reads below do not duplicate them.
        For i = msfgmainsdf.Rows - 1 To 0 Step -1
            If msfgmainsdf.get_TextMatrix(i, 0) = "STOCKSUMMARY" Then
                Call msfgmainsdf.RemoveItem(i)
            ElseIf msfgmainsdf.get_TextMatrix(i, 0) = "MASTERINVENTORY" Then
                Call msfgmainsdf.RemoveItem(i)
            ElseIf msfgmainsdf.get_TextMatrix(i, 0) = "STOCKSUMMARYINVENTORY" Then
                Call msfgmainsdf.RemoveItem(i)
            ElseIf msfgmainsdf.get_TextMatrix(i, 0) = "GRPSUMMARYSTOCK" Then
                Call msfgmainsdf.RemoveItem(i)
            ElseIf msfgmainsdf.get_TextMatrix(i, 0) = "GRPSUMMARYINVENTORY" Then
                Call msfgmainsdf.RemoveItem(i)
            End If
        Next

        ' A value of 1 selects the inventory path; any other value takes the group-summary path in
        ' the Else branch.
        If Val(frmmain.msfg1.get_TextMatrix(1, 19)) = 1 Then

            ' Val applies to the first four characters of txtname(2), and subtraction binds
            ' tighter than &, so "2024…" gives "#FRMDT$20220401|#TODT$20230331|".
            rettemplname = "#FRMDT$" & Val(VB.Mid(frmmain.txtname(2).Text, 1, 4)) - 2 & "0401|#TODT$" & Val(VB.Mid(frmmain.txtname(2).Text, 1, 4)) - 1 & "0331|"
            If IsTallyPrime = True Then


                If IsgrpComp = 1 Then
                    storelibility = frmmain.msfg1.get_TextMatrix(1, 15)
                    temp_val = storelibility
                    storelibility = VB.Mid(storelibility, InStr(1, storelibility, "<SEPG>") + 6)
                    frmmain.msfg1.set_TextMatrix(1, 15, storelibility)
                End If

                Call xmlread("MASTERINVENTORYGROUP", 0, 0, rettemplname)
                Call xmlread("MASTERINVENTORYLEDGER", 0, 0, rettemplname)
                If IsgrpComp = 1 Then
                    frmmain.msfg1.set_TextMatrix(1, 15, temp_val)
                End If
            Else
                Call xmlread("MASTERINVENTORY", 0, 0, rettemplname)

            End If
            Call findstartend_subgrid("MASTERINVENTORY", masterstart, masterend, "", 0)
            ' IsgrpComp is held at 2 only for the duration of the call. The section bounds are
            ' then recomputed because the call appends rows to msfgmainsdf.
            If IsgrpComp = 1 Then
                IsgrpComp = 2
                If IsTallyPrime = True Then
                    storeCntrldInvGrp = "MASTERINVENTORYGROUP|MASTERINVENTORYLEDGER"
                Else
                    storeCntrldInvGrp = "MASTERINVENTORY"
                End If
                Call XmlreadOtherCmpny(storeCntrldInvGrp, 0, 0, "", 0, masterstart, masterend)
                IsgrpComp = 1
                Call findstartend_subgrid("MASTERINVENTORY", masterstart, masterend, "", 0)
            End If
            ' Columns are looked up again inside the MASTERINVENTORY section, and "<PARENT>" is
            ' used here for both Tally variants.
            i_parent = ModProcessFormula.getcolnum("<PARENT>", msfgmainsdf, masterstart, "True", False)
            col_tbName = ModProcessFormula.getcolnum("NAME=", msfgmainsdf, masterstart, "True", False)
            totalstockrows1 = msfgmainsdf.Cols - 1

            If masterstart <> masterend Then
                For i = masterstart + 1 To masterend
                    If Trim(msfgmainsdf.get_TextMatrix(i, i_parent)) = "" Then
                        Call msfgmainsdf.set_TextMatrix(i, i_parent, tmpStkResgrp)
                    End If
                Next
            End If

            ' The added last column's index goes to find_repeat here and to correct_repeat later.
            msfgmainsdf.Cols = msfgmainsdf.Cols + 1
            totalstockrows = msfgmainsdf.Cols - 1

            Call find_repeat(masterstart, masterend, col_tbName, totalstockrows, totalstockrows1, 0, 0, 0)

            ' When entry_REPEAT is set, the method stops before any trial-balance row is inserted.
            If entry_REPEAT = True Then
                Exit Sub
            End If

            ' The STKNAME argument names the section that findstartend_subgrid then locates among
            ' the STOCKSUMMARYINVENTORY rows.
            rettemplname = rettemplname & "#STKTYPE$STOCKSUMMARYINVENTORY|" & "#STKNAME$STOCKINVENTORY|"
            Call xmlread("GRPSUMMARYINVENTORY", 0, 0, rettemplname)
            'find start end for stock-in-hand
            'LedgrStart, LedgrEnd
            Call findstartend_subgrid(getArgColVal("STKNAME", rettemplname), LedgrStart, LedgrEnd, "STOCKSUMMARYINVENTORY", find_xmlColNum("GRPSUMMARYINVENTORY"))
            Call RemoveBlankItems(LedgrStart, LedgrEnd, True)
        Else
            ' Both date arguments are April 1 of the previous year; for "2024…" each becomes
            ' 20230401.
            rettemplname = tmpStkResgrp
            rettemplname = "#GrpName$" & rettemplname & "|" & "#FRMDT$" & Val(VB.Mid(frmmain.txtname(2).Text, 1, 4)) - 1 & "0401|" & "#TODT$" & Val(VB.Mid(frmmain.txtname(2).Text, 1, 4)) - 1 & "0401|"
            rettemplname = rettemplname & "#STKTYPE$STOCKSUMMARY|"
            Call xmlread("GRPSUMMARY", col_xmlnaturecol, col_tbName, rettemplname)
            Call findstartend_subgrid(tmpStkResgrp, LedgrStart, LedgrEnd, "STOCKSUMMARY", find_xmlColNum("GRPSUMMARY"))
            Call RemoveBlankItems(LedgrStart, LedgrEnd, False)
        End If
        '*****************************************************************
        'code for removing existing grp lgr rows
        If LedgrEnd <> LedgrStart Then

            Call SplChar_Correction_TB(msfgmainsdf, LedgrStart + 1, LedgrEnd, col_tbName, msfgmainsdf, masterstart + 1, masterend, col_tbName)

            ' Marks the opening-stock row "Y" in column 18 and saves its column 20 value so it can
            ' be copied onto the item rows below it.
            For rowno = MSFgTrialBal.Rows - 1 To 8 Step -1
                If MSFgTrialBal.get_TextMatrix(rowno, 19) = sOpStkresName Then
                    rowno_opngbal = rowno
                    MSFgTrialBal.set_TextMatrix(rowno, 18, "Y")
                    storeopngblbeforeRev = MSFgTrialBal.get_TextMatrix(rowno, 20)
                    Exit For
                End If
            Next
            If rowno_opngbal = 0 Then
                Exit Sub
            End If

            For rowno = MSFgTrialBal.Rows - 1 To 8 Step -1
                If MSFgTrialBal.get_TextMatrix(rowno, 19) = sStkResName Then
                    stkrevrowendgrpres = rowno
                    Exit For
                End If
            Next

            rw = ModProcessFormula.getcolnum("<DSPDISPNAME>", msfgmainsdf, LedgrStart, "True", False)
            ' In the Crdr mode (0) the debit column gives the amount, and any non-blank credit
            ' cell sets flag_stock.
            If Val(frmmain.msfg1.get_TextMatrix(1, 19)) = 0 Then        'Crdr
                'Rows and Cols in xml
                i_Reserverved = ModProcessFormula.getcolnum("<DSPCLCRAMTA>", msfgmainsdf, LedgrStart, "True", False)
                col_xmlopngblcol = ModProcessFormula.getcolnum("<DSPCLDRAMTA>", msfgmainsdf, LedgrStart, "True", False)
            ElseIf Val(frmmain.msfg1.get_TextMatrix(1, 19)) = 1 Then
                i_Reserverved = ModProcessFormula.getcolnum("<DSPCLAMTA>", msfgmainsdf, LedgrStart, "True", False)
            End If
            'Rows and Cols in xml

            For rowno = LedgrStart + 1 To LedgrEnd
                cnt = cnt + 1
                ' Items go directly below the opening row in summary order; for opening row 20 and
                ' three items they become rows 21, 22 and 23.
                MSFgTrialBal.AddItem("", rowno_opngbal + cnt)

                MSFgTrialBal.set_TextMatrix(rowno_opngbal + cnt, 6, msfgmainsdf.get_TextMatrix(rowno, rw))
                If Val(frmmain.msfg1.get_TextMatrix(1, 19)) = 0 Then        'Crdr
                    MSFgTrialBal.set_TextMatrix(rowno_opngbal + cnt, 8, Math.Abs(Val(msfgmainsdf.get_TextMatrix(rowno, col_xmlopngblcol))))
                    If Trim(msfgmainsdf.get_TextMatrix(rowno, i_Reserverved)) <> "" Then
                        flag_stock = 1
                    End If
                ElseIf Val(frmmain.msfg1.get_TextMatrix(1, 19)) = 1 Then
                    ' In inventory mode a positive amount only sets flag_stock, a negative one is
                    ' stored as its absolute value, and zero leaves column 8 blank.
                    If Val(msfgmainsdf.get_TextMatrix(rowno, i_Reserverved)) > 0 Then
                        flag_stock = 1
                    ElseIf Val(msfgmainsdf.get_TextMatrix(rowno, i_Reserverved)) < 0 Then
                        MSFgTrialBal.set_TextMatrix(rowno_opngbal + cnt, 8, Math.Abs(Val(msfgmainsdf.get_TextMatrix(rowno, i_Reserverved))))
                    End If
                End If
            Next

            rowno = rowno_opngbal + 1
            ' k is the last inserted row, since LedgrEnd - LedgrStart equals the number of rows
            ' added.
            k = rowno_opngbal + (LedgrEnd - LedgrStart)
            Do Until rowno > k
                l = 0
                MSFgTrialBal.set_TextMatrix(rowno, 21, MSFgTrialBal.get_TextMatrix(rowno, 21) & iscreated)
                ' Matching is by name and ignores case. correct_repeat may return a different
                ' master row, which then becomes the loop position.
                For rw = masterstart + 1 To masterend

                    l = 0
                    If UCase(MSFgTrialBal.get_TextMatrix(rowno, 6)) = UCase(msfgmainsdf.get_TextMatrix(rw, col_tbName)) Then

                        If Val(frmmain.msfg1.get_TextMatrix(1, 19)) = 0 Then        'crdr
                            rw = correct_repeat(rowno, col_xmlnaturecol, col_tbName, totalstockrows, rw, masterend, totalstockrows1, "STOCK", False)
                        Else
                            rw = correct_repeat(rowno, col_xmlnaturecol, col_tbName, totalstockrows, rw, masterend, totalstockrows1, "INVENTORY", False)
                        End If

                        'Repeated Items selected
                        If UCase(Trim(msfgmainsdf.get_TextMatrix(rw, i_parent))) = UCase(Trim(tmpStkResgrp)) Then
                            'If the parent is same as item name, LedgrStart, LedgrEnd must change
                            'check whether present row has sub Grp or has ledger 
                            If ISSubGroup(rw, totalstockrows1, i_parent) = True Then
                                prevname = ""
                                previndex = ""
                                MSFgTrialBal.set_TextMatrix(rowno, 11, getIndex_frmTB(msfgmainsdf.get_TextMatrix(rw, i_parent), prevname, previndex, rowno_index))
                                MSFgTrialBal.set_TextMatrix(rowno, 18, "N")
                                MSFgTrialBal.set_TextMatrix(rowno, 19, msfgmainsdf.get_TextMatrix(rw, col_xmlnaturecol))

                                prevname = MSFgTrialBal.get_TextMatrix(rowno, 6)
                                previndex = MSFgTrialBal.get_TextMatrix(rowno, 11)
                                MSFgTrialBal.set_TextMatrix(rowno, 20, storeopngblbeforeRev)
                                rowno_index = rowno
                                l = 1

                            ElseIf Trim(msfgmainsdf.get_TextMatrix(rw, i_parent)) = "" And UCase(Trim(msfgmainsdf.get_TextMatrix(rw, totalstockrows1))) = "LED" Then
                                '<PARENT> is not available(Older version in Tally)
                                'At Master repeat name is present but grp is missing
                                l = 0
                            Else
                                ' Ledger-level items are indexed against the last recorded group,
                                ' and their nature comes from the saved opening-row column 20
                                ' value.
                                MSFgTrialBal.set_TextMatrix(rowno, 11, getIndex_frmTB(msfgmainsdf.get_TextMatrix(rw, i_parent), prevname, previndex, rowno_index))
                                MSFgTrialBal.set_TextMatrix(rowno, 18, "N")
                                MSFgTrialBal.set_TextMatrix(rowno, 19, msfgmainsdf.get_TextMatrix(rw, col_xmlnaturecol))
                                find_nature(storeopngblbeforeRev, rowno, MSFgTrialBal)
                                l = 1
                            End If
                            'code added for moving opening bal into indented item
                            If l = 1 Then Exit For
                        Else
                            Call MSFgTrialBal.RemoveItem(rowno)
                            rowno = rowno - 1
                            k = k - 1
                            Exit For
                        End If
                    End If
                Next
                rowno = rowno + 1
            Loop
            ' If the stock row lies below the opening row, it has moved down by the inserted
            ' count; for stock row 30, opening row 20 and k = 23 it becomes 33.
            If stkrevrowendgrpres > rowno_opngbal Then stkrevrowendgrpres = stkrevrowendgrpres + (k - rowno_opngbal)
            For rowno = rowno_opngbal + 1 To k
                ' Only the first occurrence of the stock row's index in column 11 is swapped for
                ' the opening row's index, which re-bases each item under the opening row.
                MSFgTrialBal.set_TextMatrix(rowno, 11, Replace(MSFgTrialBal.get_TextMatrix(rowno, 11), MSFgTrialBal.get_TextMatrix(stkrevrowendgrpres, 11), MSFgTrialBal.get_TextMatrix(rowno_opngbal, 11), 1, 1))
                If MSFgTrialBal.get_TextMatrix(rowno, 18) = "N" Then
                    l = 0
                    filling_msfgroundoff(MSFgTrialBal.get_TextMatrix(rowno, 8), MSFgTrialBal.get_TextMatrix(rowno, 9), MSFgTrialBal.get_TextMatrix(rowno, 11), True, False)
                    l = 1
                End If
            Next
            '*****************************************************************
        End If
        '*****************************************************************

        Exit Sub
ErrorHandler:
        ' The method name is appended to the logged message so the entry can be traced to this
        ' routine.
        Call msglog(VB.Err.Description & Space(10) & "GetOpeningBalance", False, True)
    End Sub

	
	Private Sub Show_TB_BS_PL_Help()
		'Show help - Trial balance and BS and PL
		
		On Error GoTo ErrorHandler
		
		' Any IdentifySheet value other than 0, 1 or 2 shows no help.
		If IdentifySheet = 0 Then
			Call Show_help(Me, "", "", "", GetGlobalConstantValue("Tb_help", ""))
		ElseIf IdentifySheet = 1 Or IdentifySheet = 2 Then 
			Call Show_help(Me, "", "", "", GetGlobalConstantValue("BSPL_Help", ""))
		End If
		Exit Sub
ErrorHandler: 
		Call msglog(VB.Err.Description & Space(10) & "Show_TB_BS_PL_Help", False, True)
	End Sub
	
    Private Sub frmTB_Deactivate(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Deactivate
        On Error GoTo ErrHandler
		'If any of the child Tab (Tab Utility) is open then avoid
		If IsFormLoaded("FRMTBMAP", "") = True Then
			If frmTBMap.Visible = False Then
				Call midChildTabAvoid()
			End If
		End If
		Exit Sub
ErrHandler: 
		Call msglog(VB.Err.Description & Space(10) & "Form_Deactivate", False, True)
    End Sub
	
	
    Private Sub XmlreadOtherCmpny(ByVal Str_Type As String, Optional ByRef reservedname_col As Integer = 0, Optional ByRef namecol As Integer = 0, Optional ByRef strArg As String = "", Optional ByVal appendflg As Byte = 0, Optional ByVal master_start As Integer = 0, Optional ByVal master_end As Integer = 0)
        On Error GoTo ERR_GLB
        Dim xmlinst() As String
        Dim i, UBvar As Integer
        Dim temp_headquarter As String
        Dim removeBraces_headquarter As String
        Dim Storestr_Type As String
        temp_headquarter = frmmain.msfg1.get_TextMatrix(1, 15)
        removeBraces_headquarter = temp_headquarter
        ' The first two `<SEPG>` segments are skipped; for "A`<SEPG>`B`<SEPG>`C`<SEPG>`D" the loop
        ' reads once with C and once with D.
        temp_headquarter = VB.Mid(temp_headquarter, InStr(1, temp_headquarter, "<SEPG>") + 6)
        temp_headquarter = VB.Mid(temp_headquarter, InStr(1, temp_headquarter, "<SEPG>") + 6)
        Do While temp_headquarter <> ""
            If InStr(1, temp_headquarter, "<SEPG>", CompareMethod.Text) > 0 Then
                Storestr_Type = VB.Mid(temp_headquarter, 1, InStr(1, temp_headquarter, "<SEPG>") - 1)
            Else
                Storestr_Type = temp_headquarter
            End If
            ' Every xmlread in this pass sees only the current segment in cell (1,15).
            frmmain.msfg1.set_TextMatrix(1, 15, Storestr_Type)
            ' On Tally Prime a "|"-joined type list is read one section type at a time; otherwise
            ' a single read is done.
            If IsTallyPrime = True And InStr(1, Str_Type, "|") > 0 Then
                xmlinst = Split(Str_Type, "|")
                If Str_Type = "" Then
                    UBvar = -1
                Else
                    UBvar = UBound(xmlinst)
                End If
                For i = 0 To UBvar
                    Call xmlread(xmlinst(i), reservedname_col, namecol, strArg)
                Next
            Else
                Call xmlread(Str_Type, reservedname_col, namecol, strArg)
            End If

            ' Without a further separator this segment was the last one, and the loop ends.
            If InStr(1, temp_headquarter, "<SEPG>", CompareMethod.Text) > 0 Then
                temp_headquarter = VB.Mid(temp_headquarter, InStr(1, temp_headquarter, "<SEPG>") + 6)
            Else
                temp_headquarter = ""
            End If
        Loop
        frmmain.msfg1.set_TextMatrix(1, 15, removeBraces_headquarter)
        If appendflg = 0 Then
            ' When appendflg is 0, removeDuplicateMaster runs from master_start for every type
            ' except the plain master reads.
            If (IsTallyPrime = True And Str_Type <> "MASTERGROUP|MASTERLEDGER") Or (IsTallyPrime = False And Str_Type <> "MASTER") Then
                Call removeDuplicateMaster(master_start)
            End If
        End If
        Exit Sub
ERR_GLB:
        ' The method name is appended to the logged message so the entry can be traced to this
        ' routine.
        Call msglog(VB.Err.Description & Space(10) & "XmlreadOtherCmpny", False, True)
    End Sub
End Class
