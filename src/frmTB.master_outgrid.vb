' Imports a Tally trial balance into MSFgTrialBal. Masters and balances are read as XML into the
' scratch grid msfgmainsdf. Each trial-balance row is matched by name to its master row and given
' a dotted hierarchy index in column 11, whose first part is 3, 4, 5 or 6 for asset, liability,
' income or expense. The Profit & Loss ledger is moved to the end and rebuilt from its vouchers,
' stock items are inserted from an inventory or stock-summary read, and a closing-stock block and
' an opening-balance difference row are derived from the totals. Group companies are read member
' by member with IsgrpComp set to 2 during those reads. Error text returned by the master or
' trial-balance reads ends the import with entry_REPEAT set.
Partial Friend Class frmTB
    Inherits System.Windows.Forms.Form

#Region "TBimport Tally Xml"

    ''' <summary>
    ''' Builds the imported trial balance in place on the form's grids and never assigns a return
    ''' value. FlagDifference is set True only when a 'Difference in opening balance' row was
    ''' created and later found and removed.
    ''' </summary>
    Private Function master_outgrid(ByRef FlagDifference As Boolean)
        ' Any run-time error jumps to L0, which only logs the error text with this function's
        ' name. Grid changes made before the error are left as they are.
        On Error GoTo L0

        Dim Appr As Boolean
        Dim ShowAppr As String
        Dim blnAsAsset As Boolean
        Dim i As Integer
        Dim resFixed_Asset As String
        Dim fix As String
        ' ObjSaveQry collects '#KEY$VALUE|' argument pairs for the stock-summary reads near the
        ' end.
        Dim ObjSaveQry As String = ""
        Dim changes_ledger As String = ""
        Dim Index_Stock_Cr As String = ""
        Dim prev_result As String = ""
        Dim Temp_Sundry As String = ""
        Dim RowIndx As Integer
        Dim col_master_FLAGS As Integer
        Dim Index_Name As Integer
        Dim ind As Integer
        ' The expense counter starts at 1, not 0. The first expense found therefore gets '6.2',
        ' leaving '6.1' free for the opening stock row added after the main loop.
        Dim temp_nature As Integer = 1
        Dim Pr_A As Integer
        Dim Pr_L As Integer
        Dim D_P As Integer
        Dim TBname As String
        Dim STRTLines As Integer
        Dim StrEndLine As Integer
        Dim i1 As Integer
        Dim inte1 As Integer
        Dim const_resStock As String
        Dim const_ResSundryDebtor As String
        Dim ISEX As Integer
        Dim ISIN As Integer
        Dim ColNum_IsDeemedPositive As Integer
        Dim ColNum_grptype As Integer
        Dim ColNum_PARENT As Integer
        Dim ColNum_aftgroup As Integer
        Dim ColNumNature As Integer
        Dim col_forumila As Integer
        Dim indexcr As String
        Dim flg As Integer
        Dim L_Temp As Integer
        ' PL_rslt holds the leading index digit chosen from a row's nature: 3, 4, 5 or 6.
        Dim PL_rslt As Integer = 0
        Dim plntme As String = ""
        ' repeatflag is 1 once a master row has resolved the current trial-balance row, which ends
        ' the master search for it.
        Dim repeatflag As Integer
        ' PreCredit becomes 1 when a row sits under the stock reserved group (the row is then
        ' removed) or when a stock item has a closing credit. After the main loop a value of 1
        ' shows message 317 near the end.
        Dim PreCredit As Integer
        ' FLAG_STOCK ends at 3 only when the Opening Stock row was moved out from under the
        ' current-asset group.
        Dim FLAG_STOCK As Integer
        Dim Index_Stock As Double
        Dim Index_sundryCr As Integer
        Dim Index_Expense As Integer
        Dim Min_Opening As Double
        Dim Len_tot As Integer
        Dim Len_sing As Integer
        Dim Get_Ind_Dot As String
        Dim nature As String
        Dim Direct_Indirect As Boolean
        ' balrowNature records the digit (5 or 6) of a row classified by its balance; any nonzero
        ' value ends the main loop.
        Dim balrowNature As Integer
        ' ISIndex names the amount column (8 or 9) that holds the classified row's balance, and
        ' ISOutdex names the other column.
        Dim ISIndex As Integer
        Dim ISOutdex As Integer
        Dim startsubindex As Integer
        Dim endsubindex As Integer
        ' newly_rows counts the rows appended for P&L appropriation entries, so the group-company
        ' completeness check can allow for them.
        Dim newly_rows As Integer
        Dim Count_ind As Integer
        Dim ColNum_DSPVCHEXPLACCOUNT As Integer
        Dim ColNum_DspVchExpCrAmt As Integer
        Dim ColNum_DspVchExpDrAmt As Integer
        Dim ColNum_DSPVCHLEDACCOUNT As Integer
        Dim ColNum_DspVchDrAmt As Integer
        Dim ColNum_DspVchCrAmt As Integer
        Dim Amount As Double
        Dim Amount1 As Double
        Dim TB_Name As String
        Dim appropriate As Boolean
        Dim Total_notused1 As Double
        Dim Total_notused2 As Double
        Dim lntemp_bs As String
        Dim D As Double
        Dim F As Double
        Dim count_msfg As Integer
        Dim inc_lib As Integer
        Dim LoopVar As Integer
        Dim Pr_Cr_temp As Double
        Dim Pr_Dr_temp As Double
        Dim startsubindex_inventory As Integer
        Dim endsubindex_inventory As Integer
        Dim Temp_sundry_gr As Integer
        Dim parent_filling As String
        Dim ColNum_DSPDISPNAME As Integer
        Dim ColNum_DspClCrAmtA As Integer
        Dim ColNum_DspClDrAmtA As Integer
        Dim ColNum_DspClAmtA As Integer
        Dim tempSaleVal As Double
        Dim tempClosVal As Double
        Dim Subtract As Double
        Dim Open_Stock As Double
        Dim DotCount As Integer
        Dim tempNM As String
        Dim tempValue As Double
        Dim tempIn_Val As Double
        Dim tempOut_Val As Double
        Dim tempin_frm_msfgrdf As String
        Dim AdjName As String = ""
        Dim tmpComp As String
        Dim tmpGrpComp As String = ""
        Dim xmlSend As String
        Dim TmpGrpcmp As String

        ' Decides whether P&L appropriation entries are itemised (Appr True). The default option
        ' itemises them except for INDIVIDUAL or HUF status, YES and NO force the choice, and any
        ' other text leaves Appr at False.
        ShowAppr = UCase(Trim(GetOptionsGridValue(OptGrdTBShowAppr)))
        If ShowAppr = AppEntries_DefaultVal Then
            If UCase(filemodule.select_status) = "INDIVIDUAL" Or UCase(filemodule.select_status) = "HUF" Then
                Appr = False
            Else
                Appr = True
            End If
        ElseIf ShowAppr = "YES" Then
            Appr = True
        ElseIf ShowAppr = "NO" Then
            Appr = False
        End If

        ' blnAsAsset is assigned only here, so the opening balance read and the mirrored
        ' closing-stock item rows further down run whenever their other conditions hold.
        blnAsAsset = True
        ' Column 21 of each matched row gets this key plus the master's AFFECTSGROSSPROFIT value
        ' and a bar, for example '#AffectGP$YES|'.
        TBname = "#AffectGP$"
        resFixed_Asset = sFxdAsstResName
        fix = sCaptAcResName
        ' RoundOffToRs starts False. Every Int(x + 0.5) round-half-up step below runs only if a
        ' called routine turns the setting on.
        RoundOffToRs = False

        ' The grid is hidden while rows are rebuilt. msfgmainsdf is emptied so that later subgrid
        ' bounds refer only to this import's reads, and msfgroundoff is reset to two columns with
        ' no rows.
        MSFgTrialBal.Visible = False
        entry_REPEAT = False
        msfgmainsdf.Rows = 0
        msfgmainsdf.Cols = 0
        msfgroundoff.Cols = 2
        msfgroundoff.Rows = 0

        ' Row 0 column 6 takes the company text from msfg1. That text can hold several names
        ' joined by <SEPG> and is cut down to the first name further on.
        MSFgTrialBal.TextMatrix(0, 6) = Trim(frmmain.msfg1.TextMatrix(1, 15))
        TallyTB = True
        SetTallyManualTBCaption()

        MSFgTrialBal.TextMatrix(0, 1) = "Previous Year (Dr)"
        MSFgTrialBal.TextMatrix(0, 2) = "Previous Year (Cr)"

        If IsTallyPrime Then
            ' For a Tally Prime group company, the child companies are fetched and merged into the
            ' company list before any masters are read.
            If IsgrpComp = 1 Then
                Dim TlyXml As String = TlyRead("GETCHILD COMPANY", 0, 0, "")
                TlyXml = Replace_str(TlyXml, "xml to normal", False)
                Dim strCompanyName As String = GetXmlKeyVal(TlyXml, "LISTOFCOMPANIES")
                If Trim(strCompanyName) <> "" Then
                    Dim strnm As String = GetXmlKeyVal(strCompanyName, "NAME")
                    Do While Trim(strnm) <> ""
                        ' Both sides are wrapped in <SEPG>, so this is a whole-name,
                        ' case-insensitive test. A child named 'ABC' is not skipped just because
                        ' 'ABC Ltd' is already listed.
                        If InStr(1, "<SEPG>" & frmmain.msfg1.TextMatrix(1, 15) & "<SEPG>", "<SEPG>" & strnm & "<SEPG>", vbTextCompare) = 0 Then
                            frmmain.msfg1.TextMatrix(1, 15) = frmmain.msfg1.TextMatrix(1, 15) & "<SEPG>" & strnm
                        End If
                        ' The consumed NAME element is deleted so that the next GetXmlKeyVal call
                        ' returns the following name. The loop ends when no name is left.
                        strCompanyName = Replace(strCompanyName, "<NAME>" & strnm & "</NAME>", "", 1, -1, vbBinaryCompare)
                        strnm = GetXmlKeyVal(strCompanyName, "NAME")
                    Loop
                End If
                ' The full list is kept in tmpGrpComp while msfg1 temporarily holds everything
                ' after the first separator. For 'P<SEPG>C1<SEPG>C2' that is 'C1<SEPG>C2'; the
                ' full list is restored once the masters are read.
                tmpComp = frmmain.msfg1.TextMatrix(1, 15)
                tmpGrpComp = tmpComp
                tmpComp = Mid(tmpComp, InStr(1, tmpComp, "<SEPG>", vbBinaryCompare) + 6)
                frmmain.msfg1.TextMatrix(1, 15) = tmpComp
            End If

            ' MASTERLEDGER is read only when MASTERGROUP returned empty text. An error from the
            ' first read is therefore reported without attempting the second.
            xmlSend = xmlread("MASTERGROUP", 0, 0, "")
            If Trim(xmlSend) = "" Then
                xmlSend = xmlread("MASTERLEDGER", 0, 0, "")
            End If

            If IsgrpComp = 1 Then
                frmmain.msfg1.TextMatrix(1, 15) = tmpGrpComp
            End If

        Else
            ' Non-Prime imports reset IsgrpComp to 0 and read a single MASTER block, so the
            ' group-company branches below are skipped for them.
            IsgrpComp = 0
            xmlSend = xmlread("MASTER", 0, 0, "")
        End If

        ' Non-empty text from the read is an error description. It is shown, entry_REPEAT is set
        ' and the function returns before any grid is filled.
        If Trim(xmlSend) <> "" Then
            MsgWelrezo("1961", "ErrDescription", xmlSend, "")
            entry_REPEAT = True
            Exit Function
        End If

        Const sepg_chk_txt = "<SEPG>"

        If IsgrpComp = 1 Then
            ' When the caption holds only one company name, the member-selection dialog (impcon
            ' 26) is shown first. A list starting with <EXIT> means the dialog was cancelled, so
            ' the list is restored from the caption and the import stops.
            If InStr(1, MSFgTrialBal.TextMatrix(0, 6), sepg_chk_txt, vbTextCompare) = 0 And IsTallyPrime = False Then
                impcon = 26
                frmblankforms.ShowDialog()
                If IsFormLoaded("frmblankforms", "") = False Then
                    Disposeforms(frmblankforms)
                End If

                If InStr(1, frmmain.msfg1.TextMatrix(1, 15), "<EXIT>", vbTextCompare) = 1 Then
                    frmmain.msfg1.TextMatrix(1, 15) = MSFgTrialBal.TextMatrix(0, 6)
                    entry_REPEAT = True
                    Exit Function
                End If
            End If

            ' IsgrpComp is 2 only while the other members' masters are read and is set back to 1
            ' afterwards. Each XmlreadOtherCmpny call in this function is bracketed the same way.
            IsgrpComp = 2
            If IsTallyPrime = True Then
                TmpGrpcmp = "MASTERGROUP|MASTERLEDGER"
            Else
                TmpGrpcmp = "MASTER"
            End If

            XmlreadOtherCmpny(TmpGrpcmp, 0, 0, "", 0, 0, 0)
            IsgrpComp = 1
        End If

        ' The caption keeps only the text before the first separator; 'P<SEPG>C1' becomes 'P'.
        If InStr(1, MSFgTrialBal.TextMatrix(0, 6), sepg_chk_txt, vbTextCompare) > 0 Then
            MSFgTrialBal.TextMatrix(0, 6) = Mid(MSFgTrialBal.TextMatrix(0, 6), 1, InStr(1, MSFgTrialBal.TextMatrix(0, 6), sepg_chk_txt) - 1)
        End If

        'Master
        findstartend_subgrid("MASTER", STRTLines, StrEndLine, "", 0)

        ' The findstartend_subgrid call above sets STRTLines to the header row of the MASTER block
        ' in msfgmainsdf and StrEndLine to its last row. All master lookups below search that
        ' range.
        IncrmtProgressBar(pb1, 3, Nothing)

        If RowIndx > msfgmainsdf.Rows - 1 Then
            StrEndLine = msfgmainsdf.Rows - 1
        End If

        ' A Nature column is set up. With exactly ten columns an eleventh is appended; otherwise
        ' column 10 is reused and given the Nature title.
        If msfgmainsdf.Cols = 10 Then
            msfgmainsdf.Cols = msfgmainsdf.Cols + 1
            msfgmainsdf.TextMatrix(STRTLines, msfgmainsdf.Cols - 1) = "Nature"
            ColNumNature = msfgmainsdf.Cols - 1
        Else
            msfgmainsdf.TextMatrix(STRTLines, 10) = "Nature"
            ColNumNature = 10
        End If

        ' One more column is appended for find_repeat to write into, and column 1 of the header
        ' row records the new column count.
        msfgmainsdf.Cols = msfgmainsdf.Cols + 1
        col_forumila = msfgmainsdf.Cols - 1
        msfgmainsdf.TextMatrix(STRTLines, 1) = msfgmainsdf.Cols

        ' Tally Prime headers are matched on the tag prefix without its closing bracket, while
        ' other imports need the exact '<TAG>' text.
        If IsTallyPrime = True Then
            ISEX = getcolnum("<ISSUBLEDGER", msfgmainsdf, STRTLines, "True", False)
            ISIN = getcolnum("<ISREVENUE", msfgmainsdf, STRTLines, "True", False)
            ColNum_IsDeemedPositive = getcolnum("<ISDEEMEDPOSITIVE", msfgmainsdf, STRTLines, "True", False)
        Else
            ISEX = getcolnum("<ISSUBLEDGER>", msfgmainsdf, STRTLines, "True", False)
            ISIN = getcolnum("<ISREVENUE>", msfgmainsdf, STRTLines, "True", False)
            ColNum_IsDeemedPositive = getcolnum("<ISDEEMEDPOSITIVE>", msfgmainsdf, STRTLines, "True", False)
        End If

        ColNum_grptype = getcolnum("grptype", msfgmainsdf, STRTLines, "True", False)

        If IsTallyPrime = True Then
            ColNum_PARENT = getcolnum("<PARENT", msfgmainsdf, STRTLines, "True", False)
            ColNum_aftgroup = getcolnum("<AFFECTSGROSSPROFIT", msfgmainsdf, STRTLines, "True", False)
        Else
            ColNum_PARENT = getcolnum("<PARENT>", msfgmainsdf, STRTLines, "True", False)
            ColNum_aftgroup = getcolnum("<AFFECTSGROSSPROFIT>", msfgmainsdf, STRTLines, "True", False)
        End If

        ' Each primary group (empty PARENT) gets a nature letter. Not revenue and deemed positive
        ' gives A, not revenue otherwise gives L, revenue and not deemed positive gives I, and
        ' revenue otherwise gives E. ISREVENUE values other than YES or NO leave Nature blank.
        For RowIndx = STRTLines + 1 To StrEndLine
            If Trim(msfgmainsdf.TextMatrix(RowIndx, ColNum_PARENT)) = "" Then
                If UCase(msfgmainsdf.TextMatrix(RowIndx, ISIN)) = "NO" Then
                    If UCase(msfgmainsdf.TextMatrix(RowIndx, ColNum_IsDeemedPositive)) = "YES" Then
                        msfgmainsdf.TextMatrix(RowIndx, ColNumNature) = "A"
                    Else
                        msfgmainsdf.TextMatrix(RowIndx, ColNumNature) = "L"
                    End If
                ElseIf UCase(msfgmainsdf.TextMatrix(RowIndx, ISIN)) = "YES" Then
                    If UCase(msfgmainsdf.TextMatrix(RowIndx, ColNum_IsDeemedPositive)) = "NO" Then
                        msfgmainsdf.TextMatrix(RowIndx, ColNumNature) = "I"
                    Else
                        msfgmainsdf.TextMatrix(RowIndx, ColNumNature) = "E"
                    End If
                End If
            End If

            ' A group flagged as a sub-ledger is retyped 'led' so it is treated as a ledger from
            ' here on. In a single-company import the scan stops at the first non-GRP row, so only
            ' the leading run of group rows is retyped or given a nature.
            If UCase(msfgmainsdf.TextMatrix(RowIndx, ColNum_grptype)) = "GRP" Then
                If UCase(msfgmainsdf.TextMatrix(RowIndx, ISEX)) = "YES" Then
                    msfgmainsdf.TextMatrix(RowIndx, ColNum_grptype) = "led"
                End If
            ElseIf IsgrpComp = 0 Then
                Exit For
            End If
        Next

        IncrmtProgressBar(pb1, 2, Nothing)

        Index_Name = getcolnum("NAME=", msfgmainsdf, STRTLines, "True", False)
        col_master_FLAGS = getcolnum("RESERVEDNAME=", msfgmainsdf, STRTLines, "True", False)

        ' A ledger row for sOpStkresName under sCurrasstResName, with nature L, is appended to the
        ' master block. StrEndLine grows by one to cover it, so an opening stock row in the trial
        ' balance can be matched by name.
        msfgmainsdf.AddItem("")
        msfgmainsdf.TextMatrix(msfgmainsdf.Rows - 1, Index_Name) = sOpStkresName
        msfgmainsdf.TextMatrix(msfgmainsdf.Rows - 1, ColNum_PARENT) = sCurrasstResName
        msfgmainsdf.TextMatrix(msfgmainsdf.Rows - 1, ColNumNature) = "L"
        msfgmainsdf.TextMatrix(msfgmainsdf.Rows - 1, ColNum_grptype) = "led"
        StrEndLine += 1

        ' The trial balance rows are used from row 8 of MSFgTrialBal onward; rows 0 to 7 are
        ' header rows. A read error is handled like the master read.
        xmlSend = xmlread("TRIALBAL", 0, 0, "")

        If Trim(xmlSend) <> "" Then
            MsgWelrezo("1961", "ErrDescription", xmlSend, "")
            entry_REPEAT = True
            Exit Function
        End If

        ' For a group company, duplicate master rows from the members are removed and the MASTER
        ' bounds are found again. StrEndLine is then extended by one again so the appended opening
        ' stock row stays inside the range.
        If IsgrpComp = 1 Then
            removeDuplicateMaster(STRTLines)
            findstartend_subgrid("MASTER", STRTLines, StrEndLine, "", 0)
            StrEndLine += 1
        End If

        SplChar_Correction_TB(MSFgTrialBal, 8, MSFgTrialBal.Rows - 1, 6, msfgmainsdf, STRTLines + 1, StrEndLine, Index_Name)
        IncrmtProgressBar(pb1, 3, Nothing)

        ' find_repeat works over the master block using the extra column. If it sets entry_REPEAT,
        ' the import stops before the trial balance rows are changed.
        indexcr = find_repeat(STRTLines, StrEndLine, Index_Name, col_forumila, ColNum_grptype, ISEX, ColNum_PARENT, col_master_FLAGS)

        IncrmtProgressBar(pb1, 3, Nothing)
        If entry_REPEAT = True Then
            Exit Function
        End If

        ' Rows where neither column 8 nor column 9 is numeric are dropped. RowIndx steps back
        ' after each removal so the row that moves up into that slot is checked too.
        RowIndx = 8
        Do While RowIndx < MSFgTrialBal.Rows
            If Not IsNumeric(Trim(MSFgTrialBal.TextMatrix(RowIndx, 8))) And Not IsNumeric(Trim(MSFgTrialBal.TextMatrix(RowIndx, 9))) Then
                MSFgTrialBal.RemoveItem(RowIndx)
                RowIndx = RowIndx - 1
            End If

            RowIndx = RowIndx + 1
        Loop

        IncrmtProgressBar(pb1, 2, Nothing)

        ' Exactly eight rows means only the header rows 0 to 7 survived, so nothing was imported.
        ' The grid is refilled from MDIItax.GrdTrBalMain(0) when that holds rows. Message 315 is
        ' shown with the year before, the first four characters of txtname(2) and the first
        ' company name, and the import stops.
        If MSFgTrialBal.Rows = 8 Then

            If MDIItax.GrdTrBalMain(0).Rows <> 0 Then
                MSFgTrialBal.Rows = MDIItax.GrdTrBalMain(0).Rows
                For count_msfg = 0 To MDIItax.GrdTrBalMain(0).Rows - 1
                    For i = 0 To MDIItax.GrdTrBalMain(0).Cols - 1
                        MSFgTrialBal.TextMatrix(count_msfg, i) = MDIItax.GrdTrBalMain(0).TextMatrix(count_msfg, i)
                    Next
                Next
                trailbal_appearence(0, False)
            End If

            If InStr(1, frmmain.msfg1.TextMatrix(1, 15), "<SEPG>", vbTextCompare) > 0 Then
                MsgWelrezo("315", "val | Mid | Trim", Val(Mid(frmmain.txtname(2).Text, 1, 4)) - 1 & "|" & Mid(frmmain.txtname(2).Text, 1, 4) & "|" & Trim(Mid(frmmain.msfg1.TextMatrix(1, 15), 1, InStr(1, frmmain.msfg1.TextMatrix(1, 15), "<SEPG>", vbBinaryCompare) - 1)), "")
            Else
                MsgWelrezo("315", "val | Mid | Trim", Val(Mid(frmmain.txtname(2).Text, 1, 4)) - 1 & "|" & Mid(frmmain.txtname(2).Text, 1, 4) & "|" & Trim(frmmain.msfg1.TextMatrix(1, 15)), "")
            End If
            entry_REPEAT = True
            Exit Function

        Else
            ' Column 8 values are made non-negative; column 9 is left as read.
            For i = 8 To MSFgTrialBal.Rows - 1
                If Trim(MSFgTrialBal.TextMatrix(i, 8)) <> "" Then
                    MSFgTrialBal.TextMatrix(i, 8) = Math.Abs(Val(MSFgTrialBal.TextMatrix(i, 8)))
                End If
            Next
        End If

        IncrmtProgressBar(pb1, 2, Nothing)

        ' These are the names under which the current-asset and stock reserved groups appear in
        ' this company's masters. Trial balance names are compared with them case-insensitively.
        const_ResSundryDebtor = talyCurName(sCurrasstResName, col_master_FLAGS, Index_Name)
        const_resStock = talyCurName(sStkResName, col_master_FLAGS, Index_Name)

        ' The main pass walks the trial balance from row 8 and skips heading rows (H in column
        ' 18). It gives each row its index in column 11, group flag Y or N in column 18, reserved
        ' name in column 19 and nature letter in column 20.
        adding_heading("ALIE", True, "")
        i = 8
        Do While Not i > MSFgTrialBal.Rows - 1
            If UCase(Trim(MSFgTrialBal.TextMatrix(i, 18))) <> "H" Then
                IncrmtProgressBar(pb1, 1, Nothing)
                ' The latest current-asset group row is remembered so that an Opening Stock row
                ' after it can be placed as its child.
                If UCase(MSFgTrialBal.TextMatrix(i, 6)) = UCase(const_ResSundryDebtor) Then
                    Index_sundryCr = i
                End If

                If UCase(MSFgTrialBal.TextMatrix(i, 6)) = "OPENING STOCK" Then
                    Index_Expense = i
                    Dim ledger_str As String
                    ledger_str = MSFgTrialBal.TextMatrix(Index_sundryCr, 11)

                    ' When Opening Stock directly follows that group, it becomes its first child:
                    ' group index '3.2' gives '3.2.1'.
                    If Index_sundryCr + 1 = i Then
                        MSFgTrialBal.TextMatrix(i, 11) = ledger_str + ".1"
                        Temp_Sundry = MSFgTrialBal.TextMatrix(i, 11)
                    Else
                        Min_Opening = 0
                        ' Otherwise the last row between them with exactly two dots is taken. The
                        ' number of dots is the length lost when the dots are removed, so '3.2.4'
                        ' (5 characters, 3 without dots) counts as two.
                        For count_msfg = Index_sundryCr + 1 To i - 1
                            Len_tot = Len(Trim(MSFgTrialBal.TextMatrix(count_msfg, 11)))
                            ledger_str = Replace(MSFgTrialBal.TextMatrix(count_msfg, 11), ".", "")
                            Len_sing = Len(ledger_str)
                            If Len_tot - Len_sing = 2 Then
                                Min_Opening = count_msfg
                            End If
                        Next

                        ' The last child number is read back and increased. For '3.2.4' the text
                        ' after the first dot is '2.4', Val gives 2.4, and the part after its dot
                        ' is 4, so the new index is the group index plus '.5'.
                        If Min_Opening <> 0 Then
                            Len_tot = Len(Trim(MSFgTrialBal.TextMatrix(Min_Opening, 11)))
                            count_msfg = InStr(1, MSFgTrialBal.TextMatrix(Min_Opening, 11), ".")
                            Min_Opening = Val(Mid(MSFgTrialBal.TextMatrix(Min_Opening, 11), count_msfg + 1, (Len_tot) - count_msfg))
                            Len_tot = Len(Trim(Min_Opening))
                            count_msfg = InStr(1, CStr(Min_Opening), ".")
                            Min_Opening = Val(Mid(Min_Opening, count_msfg + 1, (Len_tot) - count_msfg))
                            Min_Opening = Min_Opening + 1
                            nature = MSFgTrialBal.TextMatrix(Index_sundryCr, 11)
                            Temp_Sundry = nature + "." + Trim(Min_Opening)
                            MSFgTrialBal.TextMatrix(i, 11) = Temp_Sundry
                        End If
                    End If
                Else
                    repeatflag = 0
                    ' The master block is searched for a row with the same name,
                    ' case-insensitively. correct_repeat can move inte1 to another master row, and
                    ' that row decides the branch taken below.
                    For inte1 = STRTLines + 1 To StrEndLine
                        repeatflag = 0
                        If UCase(MSFgTrialBal.TextMatrix(i, 6)) = UCase(msfgmainsdf.TextMatrix(inte1, Index_Name)) Then
                            inte1 = correct_repeat(i, col_master_FLAGS, Index_Name, col_forumila, inte1, StrEndLine, ColNum_grptype, "", False)

                            ' Rows under a primary group. A group gets Y and a ledger gets N,
                            ' except the Profit & Loss ledger, whose flag is left unset here so
                            ' the balance handling after this search deals with it.
                            If ISPrimaryGroup(inte1, ColNum_grptype, ColNum_PARENT) = True Then
                                plntme = UCase(Trim(MSFgTrialBal.TextMatrix(i, 6)))
                                If UCase(msfgmainsdf.TextMatrix(inte1, ColNum_grptype)) = "LED" Then
                                    If plntme = UCase(talyCurName("Profit & Loss A/c", col_master_FLAGS, Index_Name)) Then
                                        repeatflag = 0
                                    Else
                                        MSFgTrialBal.TextMatrix(i, 18) = "N"
                                    End If
                                Else
                                    MSFgTrialBal.TextMatrix(i, 18) = "Y"
                                End If

                                If Trim(MSFgTrialBal.TextMatrix(i, 18)) <> "" Then
                                    PreCredit = 0
                                    MSFgTrialBal.TextMatrix(i, 19) = msfgmainsdf.TextMatrix(inte1, col_master_FLAGS)
                                    MSFgTrialBal.TextMatrix(i, 20) = msfgmainsdf.TextMatrix(inte1, ColNumNature)
                                    prev_result = MSFgTrialBal.TextMatrix(i, 20)

                                    Select Case prev_result
                                        Case "A"
                                            PL_rslt = 3
                                            Pr_A = Pr_A + 1
                                            ind = Pr_A
                                        Case "L"
                                            PL_rslt = 4
                                            Pr_L = Pr_L + 1
                                            ind = Pr_L
                                        Case "I"
                                            PL_rslt = 5
                                            D_P = D_P + 1
                                            ind = D_P
                                        Case "E"
                                            PL_rslt = 6
                                            temp_nature = temp_nature + 1
                                            ind = temp_nature
                                    End Select

                                    MSFgTrialBal.TextMatrix(i, 11) = PL_rslt & "." & ind
                                    repeatflag = 1
                                End If
                            ElseIf ISSubGroup(inte1, ColNum_grptype, ColNum_PARENT) Then
                                changes_ledger = ""
                                Index_Stock_Cr = ""
                                If UCase(msfgmainsdf.TextMatrix(inte1, ColNum_PARENT)) = UCase(const_resStock) Then
                                    PreCredit = 1
                                End If

                                If UCase(msfgmainsdf.TextMatrix(inte1, ColNum_PARENT)) = UCase(const_ResSundryDebtor) Then
                                    PreCredit = 0
                                End If

                                If PreCredit = 1 Then
                                    ' After the removal, i steps back so that the row which moved
                                    ' up is processed next.
                                    MSFgTrialBal.RemoveItem(i)
                                    i = i - 1
                                    Exit For
                                End If

                                ' getIndex_frmTB derives the index from the parent name.
                                ' changes_ledger, Index_Stock_Cr and Index_Stock carry the last
                                ' sub-group's name, index and row between calls.
                                MSFgTrialBal.TextMatrix(i, 11) = getIndex_frmTB(msfgmainsdf.TextMatrix(inte1, ColNum_PARENT), changes_ledger, Index_Stock_Cr, Index_Stock)

                                ' An index starting with a dot has an empty leading part. In a
                                ' single-company import a blank row is then appended, moved to
                                ' position i with RowPosition, and given the parent's name and a
                                ' #CREATEDROW$YES| flag. L_Temp makes the loop revisit position i
                                ' so the parent is indexed before its child. The check on row i-1
                                ' prevents a second insert right under a created row.
                                If Strings.Left(MSFgTrialBal.TextMatrix(i, 11), 1) = "." And IsgrpComp = 0 Then
                                    If InStr(1, MSFgTrialBal.TextMatrix(i - 1, 21), "#CREATEDROW$YES|", vbTextCompare) = 0 Then
                                        MSFgTrialBal.Rows = MSFgTrialBal.Rows + 1
                                        MSFgTrialBal.RowPosition(MSFgTrialBal.Rows - 1) = i

                                        MSFgTrialBal.TextMatrix(i, 6) = msfgmainsdf.TextMatrix(inte1, ColNum_PARENT)
                                        MSFgTrialBal.TextMatrix(i, 21) = MSFgTrialBal.TextMatrix(i, 21) & "#CREATEDROW$YES|"
                                        L_Temp = 1
                                        Exit For
                                    End If
                                End If

                                ' The sub-group is marked as a group with its reserved name and
                                ' inherits the nature of the row processed before it. Its name,
                                ' index and row are kept for the ledgers that follow.
                                MSFgTrialBal.TextMatrix(i, 18) = "Y"
                                MSFgTrialBal.TextMatrix(i, 19) = msfgmainsdf.TextMatrix(inte1, col_master_FLAGS)
                                changes_ledger = MSFgTrialBal.TextMatrix(i, 6)
                                Index_Stock_Cr = MSFgTrialBal.TextMatrix(i, 11)
                                MSFgTrialBal.TextMatrix(i, 20) = prev_result
                                Index_Stock = i
                                repeatflag = 1
                            Else
                                If UCase(msfgmainsdf.TextMatrix(inte1, ColNum_PARENT)) = UCase(const_resStock) Then
                                    PreCredit = 1
                                End If

                                ' A ledger with no parent is left unresolved here (repeatflag 0),
                                ' so the search goes on to any other master row of that name.
                                If msfgmainsdf.TextMatrix(inte1, ColNum_PARENT) = "" And UCase(msfgmainsdf.TextMatrix(inte1, ColNum_grptype)) = "LED" Then
                                    repeatflag = 0
                                Else
                                    If UCase(msfgmainsdf.TextMatrix(inte1, ColNum_PARENT)) = UCase(const_ResSundryDebtor) Then
                                        PreCredit = 0
                                    End If

                                    If PreCredit = 1 Then
                                        MSFgTrialBal.RemoveItem(i)
                                        i = i - 1
                                        Exit For
                                    End If

                                    MSFgTrialBal.TextMatrix(i, 11) = getIndex_frmTB(msfgmainsdf.TextMatrix(inte1, ColNum_PARENT), changes_ledger, Index_Stock_Cr, Index_Stock)
                                    ' This is the same parent insertion as for sub-groups, with
                                    ' two exceptions: it is skipped on the pass right after an
                                    ' insert (flg 2) and when the master row's extra column holds
                                    ' R. flg 1 makes the loop revisit position i.
                                    If Strings.Left(MSFgTrialBal.TextMatrix(i, 11), 1) = "." And flg <> 2 And IsgrpComp = 0 And msfgmainsdf.TextMatrix(inte1, col_forumila) <> "R" Then
                                        If InStr(1, MSFgTrialBal.TextMatrix(i - 1, 21), "#CREATEDROW$YES|", vbTextCompare) = 0 Then
                                            MSFgTrialBal.Rows = MSFgTrialBal.Rows + 1
                                            MSFgTrialBal.RowPosition(MSFgTrialBal.Rows - 1) = i

                                            MSFgTrialBal.TextMatrix(i, 6) = msfgmainsdf.TextMatrix(inte1, ColNum_PARENT)
                                            MSFgTrialBal.TextMatrix(i, 21) = MSFgTrialBal.TextMatrix(i, 21) & "#CREATEDROW$YES|"
                                            flg = 1
                                            Exit For
                                        End If
                                    End If

                                    ' Ledger rows are flagged N and take their nature from
                                    ' prev_result through find_nature, then go to
                                    ' filling_msfgroundoff. The last argument is True only on the
                                    ' pass right after a parent insert.
                                    MSFgTrialBal.TextMatrix(i, 18) = "N"
                                    MSFgTrialBal.TextMatrix(i, 19) = msfgmainsdf.TextMatrix(inte1, col_master_FLAGS)

                                    find_nature(prev_result, i, MSFgTrialBal)
                                    repeatflag = 0
                                    If flg = 2 Then
                                        flg = 0
                                        filling_msfgroundoff(MSFgTrialBal.TextMatrix(i, 8), MSFgTrialBal.TextMatrix(i, 9), MSFgTrialBal.TextMatrix(i, 11), False, True)
                                    Else
                                        filling_msfgroundoff(MSFgTrialBal.TextMatrix(i, 8), MSFgTrialBal.TextMatrix(i, 9), MSFgTrialBal.TextMatrix(i, 11), False, False)
                                    End If
                                    repeatflag = 1
                                End If
                            End If

                            ' Only group rows get schedule flags. The capital-account reserved
                            ' group gets #SCHCUSTNOPRINT$YES| when CurStatus_Char is B, F or M,
                            ' and the fixed-asset reserved group gets #CUSTSCH$YES|.
                            If MSFgTrialBal.TextMatrix(i, 18) = "Y" Then
                                If UCase(Trim(MSFgTrialBal.TextMatrix(i, 19))) = UCase(fix) Then
                                    If CurStatus_Char = "B" Or CurStatus_Char = "F" Or CurStatus_Char = "M" Then
                                        MSFgTrialBal.TextMatrix(i, 21) = MSFgTrialBal.TextMatrix(i, 21) & "#SCHCUSTNOPRINT$YES|"
                                    End If
                                ElseIf UCase(Trim(MSFgTrialBal.TextMatrix(i, 19))) = UCase(resFixed_Asset) Then
                                    MSFgTrialBal.TextMatrix(i, 21) = MSFgTrialBal.TextMatrix(i, 21) & "#CUSTSCH$YES|"
                                End If
                            End If

                            ' This runs for every master row matched by name, including rows that
                            ' left repeatflag at 0. Column 21 therefore gains one #AffectGP$ entry
                            ' per match.
                            MSFgTrialBal.TextMatrix(i, 21) = MSFgTrialBal.TextMatrix(i, 21) & TBname & UCase(Trim(msfgmainsdf.TextMatrix(inte1, ColNum_aftgroup))) & "|"
                            PreCredit = 0

                            ' The search stops at the first master row that resolved; otherwise it
                            ' keeps looking for another row with the same name.
                            If repeatflag = 1 Then
                                Exit For
                            End If
                        End If
                    Next
                End If

                ' flg 1 and L_Temp 1 both mean a parent row was just inserted at i. Stepping i
                ' back makes the increment land on that inserted parent, and flg moves to 2 so the
                ' child below is not given a second parent.
                If flg = 1 Then
                    flg = 2
                    i = i - 1
                ElseIf L_Temp = 1 Then
                    L_Temp = 0
                    i = i - 1
                Else
                    ' A row still without an index that was not removed is classified by its
                    ' balance.
                    If PreCredit <> 1 Then
                        If Trim(MSFgTrialBal.TextMatrix(i, 11)) = "" Then

                            Direct_Indirect = False
                            ' The Profit & Loss ledger is classified only when it is the last row;
                            ' anywhere else it is moved to the end first.
                            If UCase(Trim(MSFgTrialBal.TextMatrix(i, 6))) = UCase(talyCurName("Profit & Loss A/c", col_master_FLAGS, Index_Name)) Then
                                Direct_Indirect = True
                            End If

                            If Direct_Indirect = False Or (Direct_Indirect = True And i = MSFgTrialBal.Rows - 1) Then
                                MSFgTrialBal.TextMatrix(i, 18) = "N"

                                ' A positive column 8 makes the row an expense '6.n', and a
                                ' positive column 9 makes it income '5.n'. ISIndex names the
                                ' balance column, ISOutdex the other, and balrowNature records the
                                ' digit. With both amounts zero the row keeps no index.
                                If Val(MSFgTrialBal.TextMatrix(i, 8)) > 0 Then
                                    MSFgTrialBal.TextMatrix(i, 20) = "E"
                                    temp_nature = temp_nature + 1
                                    ind = temp_nature
                                    MSFgTrialBal.TextMatrix(i, 11) = "6." & ind
                                    balrowNature = 6
                                    prev_result = "E"
                                    ISIndex = 8
                                    ISOutdex = 9
                                ElseIf Val(MSFgTrialBal.TextMatrix(i, 9)) > 0 Then
                                    MSFgTrialBal.TextMatrix(i, 20) = "I"
                                    D_P = D_P + 1
                                    ind = D_P
                                    MSFgTrialBal.TextMatrix(i, 11) = "5." & ind
                                    balrowNature = 5
                                    prev_result = "I"
                                    ISIndex = 9
                                    ISOutdex = 8
                                End If

                                prev_result = MSFgTrialBal.TextMatrix(i, 20)
                            End If

                            ' RowPosition moves the P&L row to the bottom, and i steps back so the
                            ' row that moved up into i is processed next. The P&L row is therefore
                            ' reached again as the last row.
                            If Direct_Indirect = True Then
                                If i <> MSFgTrialBal.Rows - 1 Then
                                    MSFgTrialBal.RowPosition(i) = MSFgTrialBal.Rows - 1
                                    i = i - 1
                                End If
                            End If

                            If Direct_Indirect = True Then
                                If i = MSFgTrialBal.Rows - 1 Then
                                    ' The last row is relabelled as the appropriation line for
                                    ' vertical or horizontal layouts. The P&L ledger's vouchers
                                    ' are then read into msfgmainsdf, from the other members too
                                    ' for a group company.
                                    If IsTBvertical() Then
                                        MSFgTrialBal.TextMatrix(i, 6) = "P&L appropriation"
                                    Else
                                        MSFgTrialBal.TextMatrix(i, 6) = "P&L appropriation entries"
                                    End If

                                    xmlread("LEDGER", col_master_FLAGS, Index_Name, "#LedName$" + "Profit & Loss A/c" + "|")
                                    If IsgrpComp = 1 Then
                                        IsgrpComp = 2
                                        XmlreadOtherCmpny("LEDGER", col_master_FLAGS, Index_Name, "#LedName$" + "Profit & Loss A/c" + "|", 1, 0, 0)
                                        IsgrpComp = 1
                                    End If
                                    ' Bounds are found, prior-year P&L entries are deleted, and
                                    ' the bounds are found again because the deletion shifts rows.
                                    ' Equal bounds mean no entries remain.
                                    findstartend_subgrid("Profit & Loss A/c", startsubindex, endsubindex, "LEDGER", find_xmlColNum("LEDGER"))
                                    deletePrevYearPLentries(startsubindex, endsubindex)
                                    findstartend_subgrid("Profit & Loss A/c", startsubindex, endsubindex, "LEDGER", find_xmlColNum("LEDGER"))

                                    If startsubindex <> endsubindex Then
                                        If IsgrpComp = 1 Then
                                            removeDuplicatePL(endsubindex, startsubindex)
                                        End If
                                        ' When appropriations are shown, the P&L row becomes a Y
                                        ' group. One child row is appended for the opening balance
                                        ' and one for each voucher line. With the P&L row at
                                        ' '5.3', these become '5.3.1', '5.3.2' and so on.
                                        If Appr = True Then
                                            MSFgTrialBal.TextMatrix(i, 18) = "Y"
                                            MSFgTrialBal.TextMatrix(i, 19) = "Profit & Loss A/c"
                                            inc_lib = 1
                                            newly_rows += 1

                                            MSFgTrialBal.AddItem("")
                                            MSFgTrialBal.TextMatrix(MSFgTrialBal.Rows - 1, 6) = "P&L A/c (Opening Balance)"
                                            MSFgTrialBal.TextMatrix(MSFgTrialBal.Rows - 1, 11) = balrowNature & "." & ind & "." & inc_lib
                                            MSFgTrialBal.TextMatrix(MSFgTrialBal.Rows - 1, 18) = "N"
                                            Count_ind = 0

                                            For count_msfg = startsubindex + 1 To endsubindex
                                                Count_ind = Count_ind + 1
                                                ColNum_DSPVCHEXPLACCOUNT = getcolnum("<DSPVCHEXPLACCOUNT>", msfgmainsdf, startsubindex, "True", False)
                                                ColNum_DspVchExpCrAmt = getcolnum("<DSPVCHEXPLCRAMTEXCELEXPORT>", msfgmainsdf, startsubindex, "True", False)
                                                ColNum_DspVchExpDrAmt = getcolnum("<DSPVCHEXPLDRAMTEXCELEXPORT>", msfgmainsdf, startsubindex, "True", False)
                                                newly_rows += 1
                                                MSFgTrialBal.AddItem("")
                                                inc_lib = inc_lib + 1
                                                MSFgTrialBal.TextMatrix(MSFgTrialBal.Rows - 1, 6) = msfgmainsdf.TextMatrix(count_msfg, ColNum_DSPVCHEXPLACCOUNT)
                                                MSFgTrialBal.TextMatrix(MSFgTrialBal.Rows - 1, 11) = balrowNature & "." & ind & "." & inc_lib
                                                MSFgTrialBal.TextMatrix(MSFgTrialBal.Rows - 1, 18) = "N"

                                                ' Export credit amounts go to column 8 and export
                                                ' debit amounts to column 9, as absolute values. A
                                                ' zero amount leaves the cell blank.
                                                Amount = Math.Abs(Val(msfgmainsdf.TextMatrix(count_msfg, ColNum_DspVchExpCrAmt)))
                                                If Amount <> 0 Then
                                                    MSFgTrialBal.TextMatrix(MSFgTrialBal.Rows - 1, 8) = Amount
                                                End If

                                                Amount = Math.Abs(Val(msfgmainsdf.TextMatrix(count_msfg, ColNum_DspVchExpDrAmt)))
                                                If Amount <> 0 Then
                                                    MSFgTrialBal.TextMatrix(MSFgTrialBal.Rows - 1, 9) = Amount
                                                End If

                                                ' When there is no explanation account name, the
                                                ' ledger account name is used instead, with the
                                                ' plain debit amount in column 8 and the plain
                                                ' credit amount in column 9.
                                                If MSFgTrialBal.TextMatrix(MSFgTrialBal.Rows - 1, 6) = "" Then
                                                    ColNum_DSPVCHLEDACCOUNT = getcolnum("<DSPVCHLEDACCOUNT>", msfgmainsdf, startsubindex, "True", False)
                                                    MSFgTrialBal.TextMatrix(MSFgTrialBal.Rows - 1, 6) = msfgmainsdf.TextMatrix(count_msfg, ColNum_DSPVCHLEDACCOUNT)
                                                    ColNum_DspVchDrAmt = getcolnum("<DSPVCHDRAMT>", msfgmainsdf, startsubindex, "True", False)
                                                    Amount = Math.Abs(Val(msfgmainsdf.TextMatrix(count_msfg, ColNum_DspVchDrAmt)))
                                                    If Amount <> 0 Then
                                                        MSFgTrialBal.TextMatrix(MSFgTrialBal.Rows - 1, 8) = Amount
                                                    End If
                                                    ColNum_DspVchCrAmt = getcolnum("<DSPVCHCRAMT>", msfgmainsdf, startsubindex, "True", False)
                                                    Amount = Math.Abs(Val(msfgmainsdf.TextMatrix(count_msfg, ColNum_DspVchCrAmt)))
                                                    If Amount <> 0 Then
                                                        MSFgTrialBal.TextMatrix(MSFgTrialBal.Rows - 1, 9) = Amount
                                                    End If
                                                End If
                                            Next
                                            ' The opening balance is the P&L balance plus the
                                            ' entry rows' other-column amounts minus their
                                            ' balance-column amounts; the entries are rows i+2
                                            ' onward. A 1000 balance in column 8 with entries of
                                            ' 300 in column 9 and 200 in column 8 gives 1100 in
                                            ' column 8 of row i+1. A negative result goes,
                                            ' unsigned, to the other column.
                                            Total_notused1 = 0
                                            For inc_lib = i + 2 To MSFgTrialBal.Rows - 1
                                                lntemp_bs = Replace(MSFgTrialBal.TextMatrix(inc_lib, ISOutdex), ",", "")
                                                lntemp_bs = Math.Abs(Val(lntemp_bs))

                                                If RoundOffToRs = True Then
                                                    lntemp_bs = Int(Val(lntemp_bs) + 0.5)
                                                End If

                                                If lntemp_bs <> "0" Then
                                                    MSFgTrialBal.TextMatrix(inc_lib, ISOutdex) = lntemp_bs
                                                End If

                                                Total_notused1 = Total_notused1 + Val(MSFgTrialBal.TextMatrix(inc_lib, ISOutdex))
                                            Next

                                            Total_notused2 = Val(MSFgTrialBal.TextMatrix(i, ISIndex)) + Total_notused1
                                            Total_notused1 = 0

                                            For inc_lib = i + 2 To MSFgTrialBal.Rows - 1
                                                lntemp_bs = Replace(MSFgTrialBal.TextMatrix(inc_lib, ISIndex), ",", "")
                                                lntemp_bs = Math.Abs(Val(lntemp_bs))

                                                If RoundOffToRs = True Then
                                                    lntemp_bs = Int(Val(lntemp_bs) + 0.5)
                                                End If

                                                If lntemp_bs <> "0" Then
                                                    MSFgTrialBal.TextMatrix(inc_lib, ISIndex) = lntemp_bs
                                                End If

                                                Total_notused1 = Total_notused1 + Val(MSFgTrialBal.TextMatrix(inc_lib, ISIndex))
                                            Next

                                            Total_notused2 = Total_notused2 - Total_notused1
                                            If Total_notused2 > 0 Then
                                                lntemp_bs = Total_notused2
                                                lntemp_bs = Math.Abs(Val(lntemp_bs))

                                                If RoundOffToRs = True Then
                                                    lntemp_bs = Int(Val(lntemp_bs) + 0.5)
                                                End If

                                                MSFgTrialBal.TextMatrix(i + 1, ISIndex) = lntemp_bs
                                            ElseIf Total_notused2 < 0 Then
                                                lntemp_bs = Total_notused2
                                                lntemp_bs = Math.Abs(Val(lntemp_bs))

                                                If RoundOffToRs = True Then
                                                    lntemp_bs = Int(Val(lntemp_bs) + 0.5)
                                                End If

                                                MSFgTrialBal.TextMatrix(i + 1, ISOutdex) = lntemp_bs
                                            End If

                                            ' balrowNature is set to a nonzero row count so that
                                            ' the check after this block ends the main loop.
                                            balrowNature = MSFgTrialBal.Rows - 1
                                            prev_result = UCase(prev_result)
                                            ' Column 21 of every row from the opening balance down
                                            ' is replaced by iscreated, and each row gets its
                                            ' nature. Entry rows from i+2 get a prefix. For A or
                                            ' E, a filled column 9 gives 'By ' and otherwise 'To
                                            ' '. For L or I, a filled column 8 gives 'To ' and
                                            ' otherwise 'By '.
                                            For inc_lib = i + 1 To MSFgTrialBal.Rows - 1
                                                MSFgTrialBal.TextMatrix(inc_lib, 21) = iscreated
                                                find_nature(prev_result, inc_lib, MSFgTrialBal)
                                                If prev_result = "A" Or prev_result = "E" Then
                                                    If Trim(MSFgTrialBal.TextMatrix(inc_lib, 9)) <> "" Then
                                                        If inc_lib >= i + 2 Then  'Added To avid appending The "BY"
                                                            MSFgTrialBal.TextMatrix(inc_lib, 6) = "By " & MSFgTrialBal.TextMatrix(inc_lib, 6)
                                                        End If
                                                    Else
                                                        If inc_lib >= i + 2 Then
                                                            MSFgTrialBal.TextMatrix(inc_lib, 6) = "To " & MSFgTrialBal.TextMatrix(inc_lib, 6)
                                                        End If
                                                    End If
                                                ElseIf prev_result = "L" Or prev_result = "I" Then
                                                    If Trim(MSFgTrialBal.TextMatrix(inc_lib, 8)) <> "" Then
                                                        If inc_lib >= i + 2 Then
                                                            MSFgTrialBal.TextMatrix(inc_lib, 6) = "To " & MSFgTrialBal.TextMatrix(inc_lib, 6)
                                                        End If
                                                    Else
                                                        If inc_lib >= i + 2 Then
                                                            MSFgTrialBal.TextMatrix(inc_lib, 6) = "By " & MSFgTrialBal.TextMatrix(inc_lib, 6)
                                                        End If
                                                    End If
                                                End If
                                            Next
                                        Else
                                            ' Without appropriations, the P&L row itself becomes
                                            ' the opening balance. D sums the export credit (or
                                            ' plain debit) amounts and F the export debit (or
                                            ' plain credit) amounts. The net is balance + D - F
                                            ' for an income row and balance + F - D for an expense
                                            ' row. An income balance of 800 with D 100 and F 300
                                            ' gives 600.
                                            MSFgTrialBal.TextMatrix(i, 6) = "P&L A/c (Opening Balance)"
                                            MSFgTrialBal.TextMatrix(i, 19) = "Profit & Loss A/c"

                                            D = 0
                                            F = 0
                                            ColNum_DSPVCHEXPLACCOUNT = getcolnum("<DSPVCHEXPLACCOUNT>", msfgmainsdf, startsubindex, "True", False)
                                            ColNum_DspVchExpCrAmt = getcolnum("<DSPVCHEXPLCRAMTEXCELEXPORT>", msfgmainsdf, startsubindex, "True", False)
                                            ColNum_DspVchExpDrAmt = getcolnum("<DSPVCHEXPLDRAMTEXCELEXPORT>", msfgmainsdf, startsubindex, "True", False)

                                            For count_msfg = startsubindex + 1 To endsubindex
                                                lntemp_bs = Math.Abs(Val(msfgmainsdf.TextMatrix(count_msfg, ColNum_DspVchExpCrAmt)))
                                                If RoundOffToRs = True Then
                                                    lntemp_bs = Int(Val(lntemp_bs) + 0.5)
                                                End If
                                                D = D + CDbl(lntemp_bs)

                                                lntemp_bs = Math.Abs(Val(msfgmainsdf.TextMatrix(count_msfg, ColNum_DspVchExpDrAmt)))
                                                If RoundOffToRs = True Then
                                                    lntemp_bs = Int(Val(lntemp_bs) + 0.5)
                                                End If
                                                F = F + CDbl(lntemp_bs)

                                                If msfgmainsdf.TextMatrix(count_msfg, ColNum_DSPVCHEXPLACCOUNT) = "" Then
                                                    ColNum_DspVchDrAmt = getcolnum("<DSPVCHDRAMT>", msfgmainsdf, startsubindex, "True", False)
                                                    lntemp_bs = Math.Abs(Val(msfgmainsdf.TextMatrix(count_msfg, ColNum_DspVchDrAmt)))
                                                    If RoundOffToRs = True Then
                                                        lntemp_bs = Int(Val(lntemp_bs) + 0.5)
                                                    End If
                                                    D = D + CDbl(lntemp_bs)

                                                    ColNum_DspVchCrAmt = getcolnum("<DSPVCHCRAMT>", msfgmainsdf, startsubindex, "True", False)
                                                    lntemp_bs = Math.Abs(Val(msfgmainsdf.TextMatrix(count_msfg, ColNum_DspVchCrAmt)))
                                                    If RoundOffToRs = True Then
                                                        lntemp_bs = Int(Val(lntemp_bs) + 0.5)
                                                    End If
                                                    F = F + CDbl(lntemp_bs)
                                                End If
                                            Next

                                            If ISIndex = 9 Then
                                                Total_notused2 = Val(MSFgTrialBal.TextMatrix(i, 9)) + D - F
                                            ElseIf ISIndex = 8 Then
                                                Total_notused2 = Val(MSFgTrialBal.TextMatrix(i, 8)) + F - D
                                            End If

                                            ' A positive net goes to the balance column with 0 in
                                            ' the other column. A negative net goes, unsigned, to
                                            ' the other column with 0 in the balance column. A
                                            ' zero net blanks both.
                                            If Total_notused2 > 0 Then
                                                lntemp_bs = Total_notused2
                                                lntemp_bs = Math.Abs(Val(lntemp_bs))

                                                If RoundOffToRs = True Then
                                                    lntemp_bs = Int(Val(lntemp_bs) + 0.5)
                                                End If

                                                MSFgTrialBal.TextMatrix(i, ISIndex) = lntemp_bs
                                                MSFgTrialBal.TextMatrix(i, ISOutdex) = 0
                                            Else
                                                If Total_notused2 < 0 Then
                                                    lntemp_bs = Total_notused2
                                                    lntemp_bs = Math.Abs(Val(lntemp_bs))

                                                    If RoundOffToRs = True Then
                                                        lntemp_bs = Int(Val(lntemp_bs) + 0.5)
                                                    End If

                                                    MSFgTrialBal.TextMatrix(i, ISOutdex) = lntemp_bs
                                                    MSFgTrialBal.TextMatrix(i, ISIndex) = 0
                                                Else
                                                    MSFgTrialBal.TextMatrix(i, ISIndex) = ""
                                                    MSFgTrialBal.TextMatrix(i, ISOutdex) = ""
                                                End If
                                            End If

                                            find_nature(MSFgTrialBal.TextMatrix(i, 20), i, MSFgTrialBal)
                                        End If
                                    Else
                                        ' When no P&L entries exist, the row is only renamed and
                                        ' given its reserved name and nature.
                                        MSFgTrialBal.TextMatrix(i, 6) = "P&L A/c (Opening Balance)"
                                        MSFgTrialBal.TextMatrix(i, 19) = "Profit & Loss A/c"

                                        find_nature(MSFgTrialBal.TextMatrix(i, 20), i, MSFgTrialBal)
                                    End If
                                End If
                            End If
                        End If
                    End If

                    ' The main loop ends at the last row or once balrowNature is set by a balance
                    ' classification. For a group company, stopping while rows remain beyond those
                    ' just added is treated as an incomplete member selection: the user is told,
                    ' the grid is cleared and the import stops.
                    If i = MSFgTrialBal.Rows - 1 Or balrowNature <> 0 Then
                        If balrowNature <> 0 And i + newly_rows < MSFgTrialBal.Rows - 1 And IsgrpComp = 1 Then
                            MsgBoxvb6("To import Group Company '" & MSFgTrialBal.TextMatrix(0, 6) & "', please select all group members.", MsgBoxStyle.OkOnly, ProductTitle)
                            MSFgTrialBal.Rows = 0
                            entry_REPEAT = True
                            Exit Function
                        End If

                        balrowNature = 0
                        Exit Do
                    End If
                End If
            End If

            i = i + 1
        Loop

        IncrmtProgressBar(pb1, 2, Nothing)

        ' Without appropriations, each P&L entry is folded into the N row of the same name. The
        ' net is column 8 - Amount1 + Amount - column 9, where Amount is the export credit (or
        ' plain debit) and Amount1 the export debit (or plain credit). A ledger with 500 in column
        ' 8, Amount 0 and Amount1 200 becomes 300 in column 8, and a negative net moves to column
        ' 9.
        If Appr = False And startsubindex <> endsubindex Then
            ColNum_DSPVCHEXPLACCOUNT = getcolnum("<DSPVCHEXPLACCOUNT>", msfgmainsdf, startsubindex, "True", False)
            ColNum_DspVchExpCrAmt = getcolnum("<DSPVCHEXPLCRAMTEXCELEXPORT>", msfgmainsdf, startsubindex, "True", False)
            ColNum_DspVchExpDrAmt = getcolnum("<DSPVCHEXPLDRAMTEXCELEXPORT>", msfgmainsdf, startsubindex, "True", False)

            For LoopVar = startsubindex + 1 To endsubindex
                TB_Name = Trim(msfgmainsdf.TextMatrix(LoopVar, ColNum_DSPVCHEXPLACCOUNT))

                Amount = Math.Abs(Val(msfgmainsdf.TextMatrix(LoopVar, ColNum_DspVchExpCrAmt)))
                If RoundOffToRs = True Then
                    Amount = Int(Val(Amount) + 0.5)
                End If

                Amount1 = Math.Abs(Val(msfgmainsdf.TextMatrix(LoopVar, ColNum_DspVchExpDrAmt)))
                If RoundOffToRs = True Then
                    Amount1 = Int(Val(Amount1) + 0.5)
                End If

                If TB_Name = "" Then
                    ColNum_DSPVCHLEDACCOUNT = getcolnum("<DSPVCHLEDACCOUNT>", msfgmainsdf, startsubindex, "True", False)
                    TB_Name = Trim(msfgmainsdf.TextMatrix(LoopVar, ColNum_DSPVCHLEDACCOUNT))

                    ColNum_DspVchDrAmt = getcolnum("<DSPVCHDRAMT>", msfgmainsdf, startsubindex, "True", False)
                    Amount = Math.Abs(Val(msfgmainsdf.TextMatrix(LoopVar, ColNum_DspVchDrAmt)))
                    If RoundOffToRs = True Then
                        Amount = Int(Val(Amount) + 0.5)
                    End If

                    ColNum_DspVchCrAmt = getcolnum("<DSPVCHCRAMT>", msfgmainsdf, startsubindex, "True", False)
                    Amount1 = Math.Abs(Val(msfgmainsdf.TextMatrix(LoopVar, ColNum_DspVchCrAmt)))
                    If RoundOffToRs = True Then
                        Amount1 = Int(Val(Amount1) + 0.5)
                    End If
                End If

                appropriate = False

                For count_msfg = 8 To MSFgTrialBal.Rows - 1
                    If UCase(Trim(MSFgTrialBal.TextMatrix(count_msfg, 6))) = UCase(TB_Name) And UCase(Trim(MSFgTrialBal.TextMatrix(count_msfg, 18))) = "N" Then
                        Amount = Val(Replace(MSFgTrialBal.TextMatrix(count_msfg, 8), ",", "")) - Amount1 + Amount - Val(Replace(MSFgTrialBal.TextMatrix(count_msfg, 9), ",", ""))
                        If Amount < 0 Then

                            If RoundOffToRs = True Then
                                Amount = Int(Math.Abs(Val(Amount)) + 0.5)
                            End If

                            MSFgTrialBal.TextMatrix(count_msfg, 9) = Math.Abs(Val(Amount))
                            MSFgTrialBal.TextMatrix(count_msfg, 8) = ""
                        ElseIf Amount = 0 Then
                            MSFgTrialBal.TextMatrix(count_msfg, 9) = ""
                            MSFgTrialBal.TextMatrix(count_msfg, 8) = ""
                        Else

                            If RoundOffToRs = True Then
                                Amount = Int(Val(Amount) + 0.5)
                            End If

                            MSFgTrialBal.TextMatrix(count_msfg, 8) = Amount
                            MSFgTrialBal.TextMatrix(count_msfg, 9) = ""
                        End If

                        filling_msfgroundoff(MSFgTrialBal.TextMatrix(count_msfg, 8), MSFgTrialBal.TextMatrix(count_msfg, 9), MSFgTrialBal.TextMatrix(count_msfg, 11), True, False)
                        appropriate = True
                        Exit For
                    End If
                Next

                ' An entry with no matching ledger row is inserted through
                ' InsertLedgerUnderSpecifiedGroup. Rounding totals are redone once all entries are
                ' applied.
                If appropriate = False Then
                    InsertLedgerUnderSpecifiedGroup(STRTLines, StrEndLine, TB_Name, Amount, Amount1, "N", ColNumNature)
                End If
            Next

            trial_msfgroundoff(MSFgTrialBal, RoundOffToRs, False)
        End If

        Index_sundryCr = 0
        Index_Expense = 0

        ' After the main loop, the current-asset group row (flag Y) and the first Opening Stock
        ' row after it are located.
        For count_msfg = 8 To MSFgTrialBal.Rows - 1
            If UCase(Trim(MSFgTrialBal.TextMatrix(count_msfg, 6))) = UCase(const_ResSundryDebtor) And UCase(Trim(MSFgTrialBal.TextMatrix(count_msfg, 18))) = "Y" Then
                Index_sundryCr = count_msfg
                FLAG_STOCK = 1
                Exit For
            End If
        Next

        For i1 = Index_sundryCr + 1 To MSFgTrialBal.Rows - 1
            If UCase(MSFgTrialBal.TextMatrix(i1, 6)) = "OPENING STOCK" Then
                Index_Expense = i1
                FLAG_STOCK = 2
                Exit For
            End If
        Next

        ' When both exist, a new expense row '6.1' takes the Opening Stock amounts; it is named
        ' with the trading-account label unless the layout is vertical. Those amounts are
        ' subtracted from the group row and the original row is removed. FLAG_STOCK 3 records the
        ' move.
        If Index_sundryCr <> 0 And Index_sundryCr <> i Then
            If Index_Expense <> 0 Then
                MSFgTrialBal.AddItem("")
                If IsTBvertical() = False Then
                    MSFgTrialBal.TextMatrix(MSFgTrialBal.Rows - 1, 6) = sOpStkTradACresName
                Else
                    MSFgTrialBal.TextMatrix(MSFgTrialBal.Rows - 1, 6) = sOpStkresName
                End If
                MSFgTrialBal.TextMatrix(MSFgTrialBal.Rows - 1, 8) = MSFgTrialBal.TextMatrix(Index_Expense, 8)
                MSFgTrialBal.TextMatrix(MSFgTrialBal.Rows - 1, 9) = MSFgTrialBal.TextMatrix(Index_Expense, 9)
                MSFgTrialBal.TextMatrix(MSFgTrialBal.Rows - 1, 20) = "E"
                MSFgTrialBal.TextMatrix(MSFgTrialBal.Rows - 1, 18) = "N"
                MSFgTrialBal.TextMatrix(MSFgTrialBal.Rows - 1, 19) = sOpStkresName
                MSFgTrialBal.TextMatrix(MSFgTrialBal.Rows - 1, 11) = "6" & "." & "1"
                MSFgTrialBal.TextMatrix(Index_sundryCr, 8) = Val(MSFgTrialBal.TextMatrix(Index_sundryCr, 8)) - Val(MSFgTrialBal.TextMatrix(Index_Expense, 8))
                MSFgTrialBal.TextMatrix(Index_sundryCr, 9) = Val(MSFgTrialBal.TextMatrix(Index_sundryCr, 9)) - Val(MSFgTrialBal.TextMatrix(Index_Expense, 9))
                MSFgTrialBal.RemoveItem(Index_Expense)
                FLAG_STOCK = 3
            End If
        End If

        Pr_Dr_temp = 0
        Pr_Cr_temp = 0

        ' For a group company, duplicate rows are merged. If opening stock was moved,
        ' Index_Expense is set to the row after the current-asset group so the stock block is
        ' inserted there.
        If IsgrpComp = 1 Then
            deleteDuplicateTBGrpcmp("", 0)
            If FLAG_STOCK = 3 Then
                Index_sundryCr = 0
                Index_Expense = 0
                For i1 = 8 To MSFgTrialBal.Rows - 1
                    If UCase(Trim(MSFgTrialBal.TextMatrix(i1, 6))) = UCase(const_ResSundryDebtor) And UCase(Trim(MSFgTrialBal.TextMatrix(i1, 18))) = "Y" Then
                        Index_Expense = i1 + 1
                        Exit For
                    End If
                Next
            End If
        End If

        ' Only top-level rows, with exactly one dot such as '3.2', are summed so that child
        ' amounts are not counted twice. Column 8 goes into Pr_Cr_temp and column 9 into
        ' Pr_Dr_temp.
        For inc_lib = 8 To MSFgTrialBal.Rows - 1
            Len_tot = Len(MSFgTrialBal.TextMatrix(inc_lib, 11))
            Get_Ind_Dot = Replace(MSFgTrialBal.TextMatrix(inc_lib, 11), ".", "")
            Len_sing = Len(Get_Ind_Dot)
            If Len_tot - Len_sing = 1 Then
                Pr_Cr_temp = Pr_Cr_temp + Val(val_clear_coma(MSFgTrialBal.TextMatrix(inc_lib, 8)))
                Pr_Dr_temp = Pr_Dr_temp + Val(val_clear_coma(MSFgTrialBal.TextMatrix(inc_lib, 9)))
            End If
        Next

        trial_msfgroundoff(MSFgTrialBal, RoundOffToRs, False)
        PLgrpTotal(MSFgTrialBal, False, False, -1)
        Index_sundryCr = 0
        Temp_sundry_gr = 0
        PreCredit = 0

        ' A value of 1 in msfg1 row 1 column 19 reads the inventory masters and an inventory
        ' summary. Any other value takes the stock-group summary path below.
        If Val(frmmain.msfg1.TextMatrix(1, 19)) = 1 Then
            If IsTallyPrime = True Then

                ' The same trimming of the company list is done as for the masters, and the full
                ' list is restored after both reads.
                If IsgrpComp = 1 Then
                    tmpComp = frmmain.msfg1.TextMatrix(1, 15)
                    tmpGrpComp = tmpComp
                    tmpComp = Mid(tmpComp, InStr(1, tmpComp, "<SEPG>", vbBinaryCompare) + 6)
                    frmmain.msfg1.TextMatrix(1, 15) = tmpComp

                End If
                xmlread("MASTERINVENTORYGROUP", 0, 0, "")
                xmlread("MASTERINVENTORYLEDGER", 0, 0, "")

                If IsgrpComp = 1 Then
                    frmmain.msfg1.TextMatrix(1, 15) = tmpGrpComp

                End If
            Else
                xmlread("MASTERINVENTORY", 0, 0, "")
            End If
            findstartend_subgrid("MASTERINVENTORY", STRTLines, StrEndLine, "", 0)
            'For Stock Inventory
            If IsgrpComp = 1 Then
                IsgrpComp = 2
                If IsTallyPrime = True Then
                    TmpGrpcmp = "MASTERINVENTORYGROUP|MASTERINVENTORYLEDGER"
                Else
                    TmpGrpcmp = "MASTERINVENTORY"
                End If
                XmlreadOtherCmpny(TmpGrpcmp, 0, 0, "", 0, STRTLines, StrEndLine)
                IsgrpComp = 1
                findstartend_subgrid("MASTERINVENTORY", STRTLines, StrEndLine, "", 0)
            End If

            ' The inventory block's PARENT column is found by the exact tag, and its last column
            ' is used as the type column. Items with no parent are placed under the stock reserved
            ' group.
            ColNum_PARENT = getcolnum("<PARENT>", msfgmainsdf, STRTLines, "True", False)
            Index_Name = getcolnum("NAME=", msfgmainsdf, STRTLines, "True", False)

            ColNum_grptype = msfgmainsdf.Cols - 1

            If Not StrEndLine = STRTLines Then
                For RowIndx = STRTLines + 1 To StrEndLine
                    If Trim(msfgmainsdf.TextMatrix(RowIndx, ColNum_PARENT)) = "" Then
                        msfgmainsdf.TextMatrix(RowIndx, ColNum_PARENT) = const_resStock
                    End If
                Next
            End If

            ' A fresh column is appended for find_repeat over the inventory block. A repeat it
            ' reports stops the import here.
            msfgmainsdf.Cols = msfgmainsdf.Cols + 1
            col_forumila = msfgmainsdf.Cols - 1
            find_repeat(STRTLines, StrEndLine, Index_Name, col_forumila, ColNum_grptype, 0, 0, 0)

            If entry_REPEAT = True Then
                Exit Function
            End If

            ' STKNAME's value in these arguments names the subgrid that holds the summary rows.
            ObjSaveQry = ObjSaveQry + "#STKTYPE$STOCKSUMMARYINVENTORY|#STKNAME$STOCKINVENTORY|"
            xmlread("GRPSUMMARYINVENTORY", 0, 0, ObjSaveQry)
            findstartend_subgrid(GetArgColVal("STKNAME", ObjSaveQry), startsubindex_inventory, endsubindex_inventory, "STOCKSUMMARYINVENTORY", find_xmlColNum("GRPSUMMARYINVENTORY"))
            RemoveBlankItems(startsubindex_inventory, endsubindex_inventory, True)

        Else
            ObjSaveQry = const_resStock
            ' The group summary is requested for the stock reserved group. Both the from and to
            ' arguments are built from the first four characters of txtname(2) followed by 0401.
            ObjSaveQry = "#GrpName$" & ObjSaveQry & "|#FRMDT$" & Val(Mid(frmmain.txtname(2).Text, 1, 4)) & "0401|#TODT$" & Val(Mid(frmmain.txtname(2).Text, 1, 4)) & "0401" & "|"
            ObjSaveQry = ObjSaveQry + "#STKTYPE$STOCKSUMMARY|"
            xmlread("GRPSUMMARY", col_master_FLAGS, Index_Name, ObjSaveQry)
            findstartend_subgrid(const_resStock, startsubindex_inventory, endsubindex_inventory, "STOCKSUMMARY", find_xmlColNum("GRPSUMMARY"))
            RemoveBlankItems(startsubindex_inventory, endsubindex_inventory, False)
        End If
        ' When summary rows exist, a stock group row and one row per item are inserted into the
        ' trial balance.
        If endsubindex_inventory <> startsubindex_inventory Then
            SplChar_Correction_TB(msfgmainsdf, startsubindex_inventory + 1, endsubindex_inventory, Index_Name, msfgmainsdf, STRTLines + 1, StrEndLine, Index_Name)

            ' Without a moved opening stock, the stock group goes after the last child of the
            ' current-asset group. For a last child '3.2.4' the index is the group index plus
            ' '.5', and the row is inserted where the scan met the next top-level index, or at the
            ' end. With no current-asset group it becomes a new top-level asset '3.n' appended at
            ' the end.
            If Index_Expense = 0 Then
                For inc_lib = 8 To MSFgTrialBal.Rows - 1
                    If UCase(Trim(MSFgTrialBal.TextMatrix(inc_lib, 6))) = UCase(const_ResSundryDebtor) And UCase(Trim(MSFgTrialBal.TextMatrix(inc_lib, 18))) = "Y" Then
                        Index_sundryCr = inc_lib
                        Exit For
                    End If
                Next

                If Index_sundryCr <> 0 Then
                    For inc_lib = Index_sundryCr + 1 To MSFgTrialBal.Rows - 1
                        Len_tot = Len(Trim(MSFgTrialBal.TextMatrix(inc_lib, 11)))
                        Get_Ind_Dot = Replace(MSFgTrialBal.TextMatrix(inc_lib, 11), ".", "")
                        Len_sing = Len(Get_Ind_Dot)
                        If Len_tot - Len_sing = 2 Then
                            Min_Opening = inc_lib
                        ElseIf Len_tot - Len_sing = 1 Then
                            Exit For
                        End If
                    Next

                    Get_Ind_Dot = Mid(MSFgTrialBal.TextMatrix(Min_Opening, 11), InStr(1, MSFgTrialBal.TextMatrix(Min_Opening, 11), ".") + 1)
                    Get_Ind_Dot = Mid(Get_Ind_Dot, InStr(1, Get_Ind_Dot, ".") + 1)

                    Get_Ind_Dot = Val(Get_Ind_Dot) + 1
                    Temp_Sundry = MSFgTrialBal.TextMatrix(Index_sundryCr, 11) & "." & Get_Ind_Dot
                    Temp_sundry_gr = inc_lib
                Else
                    Pr_A = Pr_A + 1
                    ind = Pr_A
                    Temp_Sundry = "3" & "." & ind
                    Temp_sundry_gr = MSFgTrialBal.Rows
                End If
            Else
                ' With opening stock moved, the stock group takes Index_Expense as its position
                ' and reuses Temp_Sundry, the index computed for Opening Stock in the main loop.
                Temp_sundry_gr = Index_Expense
            End If

            parent_filling = const_resStock

            ' The stock group row carries the stock group's name, reserved name sStkResName,
            ' nature A and flag Y, and is marked as created.
            MSFgTrialBal.AddItem("", Temp_sundry_gr)
            MSFgTrialBal.TextMatrix(Temp_sundry_gr, 6) = parent_filling
            MSFgTrialBal.TextMatrix(Temp_sundry_gr, 11) = Temp_Sundry
            MSFgTrialBal.TextMatrix(Temp_sundry_gr, 19) = sStkResName
            MSFgTrialBal.TextMatrix(Temp_sundry_gr, 20) = "A"
            prev_result = MSFgTrialBal.TextMatrix(Temp_sundry_gr, 20)
            MSFgTrialBal.TextMatrix(Temp_sundry_gr, 18) = "Y"
            MSFgTrialBal.TextMatrix(Temp_sundry_gr, 21) = MSFgTrialBal.TextMatrix(Temp_sundry_gr, 21) & iscreated

            msfgroundoff.Rows = 0
            Count_ind = 0
            ' In mode 0, column 8 takes the absolute closing debit and any closing credit sets
            ' PreCredit. In mode 1, a negative closing amount goes unsigned to column 8 and a
            ' positive one only sets PreCredit.
            ColNum_DSPDISPNAME = getcolnum("<DSPDISPNAME>", msfgmainsdf, startsubindex_inventory, "True", False)

            If Val(frmmain.msfg1.TextMatrix(1, 19)) = 0 Then
                ColNum_DspClCrAmtA = getcolnum("<DSPCLCRAMTA>", msfgmainsdf, startsubindex_inventory, "True", False)
                ColNum_DspClDrAmtA = getcolnum("<DSPCLDRAMTA>", msfgmainsdf, startsubindex_inventory, "True", False)
            ElseIf Val(frmmain.msfg1.TextMatrix(1, 19)) = 1 Then
                ColNum_DspClAmtA = getcolnum("<DSPCLAMTA>", msfgmainsdf, startsubindex_inventory, "True", False)
            End If

            For inc_lib = startsubindex_inventory + 1 To endsubindex_inventory
                Count_ind = Count_ind + 1
                MSFgTrialBal.AddItem("", Temp_sundry_gr + Count_ind)
                MSFgTrialBal.TextMatrix(Temp_sundry_gr + Count_ind, 6) = msfgmainsdf.TextMatrix(inc_lib, ColNum_DSPDISPNAME)

                If Val(frmmain.msfg1.TextMatrix(1, 19)) = 0 Then
                    MSFgTrialBal.TextMatrix(Temp_sundry_gr + Count_ind, 8) = Math.Abs(Val(msfgmainsdf.TextMatrix(inc_lib, ColNum_DspClDrAmtA)))
                    If Trim(msfgmainsdf.TextMatrix(inc_lib, ColNum_DspClCrAmtA)) <> "" Then
                        PreCredit = 1
                    End If
                ElseIf Val(frmmain.msfg1.TextMatrix(1, 19)) = 1 Then

                    If Val(msfgmainsdf.TextMatrix(inc_lib, ColNum_DspClAmtA)) > 0 Then
                        PreCredit = 1
                    ElseIf Val(msfgmainsdf.TextMatrix(inc_lib, ColNum_DspClAmtA)) < 0 Then
                        MSFgTrialBal.TextMatrix(Temp_sundry_gr + Count_ind, 8) = Math.Abs(Val(msfgmainsdf.TextMatrix(inc_lib, ColNum_DspClAmtA)))
                    End If
                End If
            Next

            ' Each inserted item is matched to the inventory masters as in the main pass.
            ' Sub-groups become Y rows that later items hang under, and ledgers become N rows that
            ' take the stock group's nature.
            For inc_lib = Temp_sundry_gr + 1 To Temp_sundry_gr + (endsubindex_inventory - startsubindex_inventory)
                repeatflag = 0
                MSFgTrialBal.TextMatrix(inc_lib, 21) = MSFgTrialBal.TextMatrix(inc_lib, 21) & iscreated
                For inte1 = STRTLines + 1 To StrEndLine
                    repeatflag = 0
                    If UCase(MSFgTrialBal.TextMatrix(inc_lib, 6)) = UCase(msfgmainsdf.TextMatrix(inte1, Index_Name)) Then
                        If Val(frmmain.msfg1.TextMatrix(1, 19)) = 0 Then
                            inte1 = correct_repeat(inc_lib, col_master_FLAGS, Index_Name, col_forumila, inte1, StrEndLine, ColNum_grptype, "STOCK", True)
                        Else
                            inte1 = correct_repeat(inc_lib, col_master_FLAGS, Index_Name, col_forumila, inte1, StrEndLine, ColNum_grptype, "INVENTORY", True)
                        End If
                        If ISSubGroup(inte1, ColNum_grptype, ColNum_PARENT) Then
                            changes_ledger = ""
                            Index_Stock_Cr = ""
                            MSFgTrialBal.TextMatrix(inc_lib, 11) = getIndex_frmTB(msfgmainsdf.TextMatrix(inte1, ColNum_PARENT), changes_ledger, Index_Stock_Cr, Index_Stock)
                            MSFgTrialBal.TextMatrix(inc_lib, 18) = "Y"
                            MSFgTrialBal.TextMatrix(inc_lib, 19) = msfgmainsdf.TextMatrix(inte1, col_master_FLAGS)
                            changes_ledger = MSFgTrialBal.TextMatrix(inc_lib, 6)
                            Index_Stock_Cr = MSFgTrialBal.TextMatrix(inc_lib, 11)
                            MSFgTrialBal.TextMatrix(inc_lib, 20) = prev_result
                            Index_Stock = inc_lib
                            repeatflag = 1
                        ElseIf Trim(msfgmainsdf.TextMatrix(inte1, ColNum_PARENT)) = "" And UCase(Trim(msfgmainsdf.TextMatrix(inte1, ColNum_grptype))) = "LED" Then
                            repeatflag = 0
                        Else
                            MSFgTrialBal.TextMatrix(inc_lib, 11) = getIndex_frmTB(msfgmainsdf.TextMatrix(inte1, ColNum_PARENT), changes_ledger, Index_Stock_Cr, Index_Stock)

                            MSFgTrialBal.TextMatrix(inc_lib, 18) = "N"
                            MSFgTrialBal.TextMatrix(inc_lib, 19) = msfgmainsdf.TextMatrix(inte1, col_master_FLAGS)

                            find_nature(prev_result, inc_lib, MSFgTrialBal)
                            repeatflag = 0
                            filling_msfgroundoff(MSFgTrialBal.TextMatrix(inc_lib, 8), MSFgTrialBal.TextMatrix(inc_lib, 9), MSFgTrialBal.TextMatrix(inc_lib, 11), True, False)
                            repeatflag = 1
                        End If

                        If repeatflag = 1 Then
                            Exit For
                        End If
                    End If
                Next
            Next
        End If

        If blnAsAsset Then

            GetOpeningBalance(PreCredit)

        End If

        ' For a group company, duplicates are merged by the stock group's index. The stock group
        ' row is then found again by reserved name because rows may have moved.
        If IsgrpComp = 1 And Temp_sundry_gr <> 0 Then
            deleteDuplicateTBGrpcmp(MSFgTrialBal.TextMatrix(Temp_sundry_gr, 11), 0)
            For inc_lib = 8 To MSFgTrialBal.Rows - 1
                If UCase(Trim(MSFgTrialBal.TextMatrix(inc_lib, 19))) = UCase(const_resStock) Then
                    Temp_sundry_gr = inc_lib
                    Exit For
                End If
            Next
        End If

        ' If only the header rows remain, message 316 is shown and the function ends without the
        ' finishing steps.
        If 8 = MSFgTrialBal.Rows Then
            MsgWelrezo("316", "", "", "")
            Exit Function
        End If
        tempSaleVal = 0
        tempClosVal = 0
        If Temp_sundry_gr <> 0 Then
            Len_tot = Len(MSFgTrialBal.TextMatrix(Temp_sundry_gr, 11))
            Get_Ind_Dot = Replace(MSFgTrialBal.TextMatrix(Temp_sundry_gr, 11), ".", "")
            Len_sing = Len(Get_Ind_Dot)
            Len_tot = Len_tot - Len_sing
            DotCount = Len_tot + 1
            For RowIndx = Temp_sundry_gr + 1 To Temp_sundry_gr + (endsubindex_inventory - startsubindex_inventory)
                Len_tot = Len(MSFgTrialBal.TextMatrix(RowIndx, 11))
                Get_Ind_Dot = Replace(MSFgTrialBal.TextMatrix(RowIndx, 11), ".", "")
                Len_sing = Len(Get_Ind_Dot)
                If Len_tot - Len_sing = DotCount Then
                    tempSaleVal = tempSaleVal + Val(val_clear_coma(MSFgTrialBal.TextMatrix(RowIndx, 8)))
                    tempClosVal = tempClosVal + Val(val_clear_coma(MSFgTrialBal.TextMatrix(RowIndx, 9)))
                End If
            Next
            Subtract = tempSaleVal - tempClosVal

            ' With rows in msfgroundoff, totals are rolled up and the stock value is read from the
            ' group row. Otherwise a positive net is written to the group and added to its parent,
            ' found by dropping the last index part ('3.2.5' gives '3.2'). A top-level group
            ' leaves no dot, so no parent is updated.
            If msfgroundoff.Rows > 0 Then
                trial_msfgroundoff(MSFgTrialBal, RoundOffToRs, False)
                Open_Stock = Val(val_clear_coma(MSFgTrialBal.TextMatrix(Temp_sundry_gr, 8)))
            Else
                Get_Ind_Dot = Mid(MSFgTrialBal.TextMatrix(Temp_sundry_gr, 11), 1, InStrRev(MSFgTrialBal.TextMatrix(Temp_sundry_gr, 11), ".") - 1)
                If Subtract > 0 Then
                    MSFgTrialBal.TextMatrix(Temp_sundry_gr, 8) = Subtract
                End If
                Open_Stock = Subtract
                If InStr(1, Get_Ind_Dot, ".") Then
                    For inc_lib = 8 To MSFgTrialBal.Rows - 1
                        If Get_Ind_Dot = Trim(MSFgTrialBal.TextMatrix(inc_lib, 11)) Then
                            MSFgTrialBal.TextMatrix(inc_lib, 8) = Val(MSFgTrialBal.TextMatrix(inc_lib, 8)) + Val(MSFgTrialBal.TextMatrix(Temp_sundry_gr, 8))
                            Exit For
                        End If
                    Next
                End If
            End If
            ' A nonzero stock value adds a closing stock income row '5.n' holding the value in
            ' column 9. It is flagged Y and marked as affecting gross profit.
            If Open_Stock <> 0 Then

                D_P = D_P + 1
                ind = D_P
                MSFgTrialBal.AddItem("")
                If IsTBvertical() = False Then
                    MSFgTrialBal.TextMatrix(MSFgTrialBal.Rows - 1, 6) = sClStkTradACResName
                Else
                    MSFgTrialBal.TextMatrix(MSFgTrialBal.Rows - 1, 6) = sClStkResName
                End If

                MSFgTrialBal.TextMatrix(MSFgTrialBal.Rows - 1, 9) = Open_Stock
                MSFgTrialBal.TextMatrix(MSFgTrialBal.Rows - 1, 11) = "5" & "." & ind

                If blnAsAsset Then
                    MSFgTrialBal.TextMatrix(MSFgTrialBal.Rows - 1, 18) = "Y"
                Else
                    MSFgTrialBal.TextMatrix(MSFgTrialBal.Rows - 1, 18) = "N"
                End If

                MSFgTrialBal.TextMatrix(MSFgTrialBal.Rows - 1, 20) = "I"
                MSFgTrialBal.TextMatrix(MSFgTrialBal.Rows - 1, 19) = sClStkResName
                MSFgTrialBal.TextMatrix(MSFgTrialBal.Rows - 1, 21) = iscreated & TBname & "YES|"
                If blnAsAsset Then
                    For inc_lib = Temp_sundry_gr + 1 To Temp_sundry_gr + (endsubindex_inventory - startsubindex_inventory)
                        MSFgTrialBal.AddItem("")
                        MSFgTrialBal.TextMatrix(MSFgTrialBal.Rows - 1, 6) = MSFgTrialBal.TextMatrix(inc_lib, 6)
                        MSFgTrialBal.TextMatrix(MSFgTrialBal.Rows - 1, 9) = MSFgTrialBal.TextMatrix(inc_lib, 8)
                        MSFgTrialBal.TextMatrix(MSFgTrialBal.Rows - 1, 8) = MSFgTrialBal.TextMatrix(inc_lib, 9)
                        MSFgTrialBal.TextMatrix(MSFgTrialBal.Rows - 1, 18) = MSFgTrialBal.TextMatrix(inc_lib, 18)
                        MSFgTrialBal.TextMatrix(MSFgTrialBal.Rows - 1, 21) = MSFgTrialBal.TextMatrix(inc_lib, 21)
                        If MSFgTrialBal.TextMatrix(inc_lib, 20) = "A" Then
                            MSFgTrialBal.TextMatrix(MSFgTrialBal.Rows - 1, 20) = "I"
                        Else
                            MSFgTrialBal.TextMatrix(MSFgTrialBal.Rows - 1, 20) = "E"
                        End If
                        MSFgTrialBal.TextMatrix(MSFgTrialBal.Rows - 1, 11) = Replace(MSFgTrialBal.TextMatrix(inc_lib, 11), MSFgTrialBal.TextMatrix(Temp_sundry_gr, 11), "5." & ind, 1, 1, vbBinaryCompare)
                    Next
                End If
            End If
        End If

        ' Stock totals are added to both sides. With items summing 500 in column 8 and 100 in
        ' column 9, Subtract is 400, so Pr_Cr_temp gains 500 and Pr_Dr_temp gains 100 + 400 = 500,
        ' which leaves the difference unchanged.
        Pr_Cr_temp = Pr_Cr_temp + tempSaleVal
        Pr_Dr_temp = Pr_Dr_temp + tempClosVal + Subtract
        tempNM = CStr(Pr_Cr_temp)
        tempNM = CheckForDecimal(tempNM, False, "")
        Pr_Cr_temp = CDbl(tempNM)
        tempNM = CStr(Pr_Dr_temp)
        tempNM = CheckForDecimal(tempNM, False, "")
        Pr_Dr_temp = CDbl(tempNM)
        ' The opening difference is the column-8 total minus the column-9 total. It is rounded
        ' half up when rounding to rupees is on; otherwise a value smaller than 1 in size is
        ' converted to Single precision.
        If RoundOffToRs = True Then
            tempValue = Pr_Cr_temp - Pr_Dr_temp
            tempValue = Int(tempValue + 0.5)
        Else
            tempValue = Val(CStr(Pr_Cr_temp)) - Val(CStr(Pr_Dr_temp))

            If Math.Abs(tempValue) < 1 Then
                tempValue = CSng(tempValue)
            End If
        End If

        ' A positive difference adds a liability row '4.n' with the amount in column 9, and a
        ' negative one adds an asset row '3.n' with the amount in column 8. AdjName keeps the new
        ' index so the row can be found and removed after the tree is built.
        If tempValue <> 0 Then
            MSFgTrialBal.AddItem("")
            MSFgTrialBal.TextMatrix(MSFgTrialBal.Rows - 1, 6) = "Difference in opening balance"
            MSFgTrialBal.TextMatrix(MSFgTrialBal.Rows - 1, 21) = iscreated
            MSFgTrialBal.TextMatrix(MSFgTrialBal.Rows - 1, 18) = "N"
            If tempValue > 0 Then
                MSFgTrialBal.TextMatrix(MSFgTrialBal.Rows - 1, 20) = "L"
                tempNM = CStr(Math.Abs(tempValue))
                tempNM = CheckForDecimal(tempNM, True, "")
                tempValue = Val(tempNM)
                MSFgTrialBal.TextMatrix(MSFgTrialBal.Rows - 1, 9) = Math.Abs(tempValue)
                Pr_L = Pr_L + 1
                ind = Pr_L
                MSFgTrialBal.TextMatrix(MSFgTrialBal.Rows - 1, 11) = "4." & ind
                AdjName = MSFgTrialBal.TextMatrix(MSFgTrialBal.Rows - 1, 11)
            Else
                MSFgTrialBal.TextMatrix(MSFgTrialBal.Rows - 1, 20) = "A"
                tempNM = CStr(Math.Abs(tempValue))
                tempNM = CheckForDecimal(tempNM, True, "")
                tempValue = Val(tempNM)
                MSFgTrialBal.TextMatrix(MSFgTrialBal.Rows - 1, 8) = Math.Abs(tempValue)
                Pr_A = Pr_A + 1
                ind = Pr_A
                MSFgTrialBal.TextMatrix(MSFgTrialBal.Rows - 1, 11) = "3." & ind
                AdjName = MSFgTrialBal.TextMatrix(MSFgTrialBal.Rows - 1, 11)
            End If
        End If

        tempIn_Val = 0
        tempOut_Val = 0

        ' With rounding on, each top-level row's columns 8 and 9 are made non-negative and rounded
        ' half up, and tempIn_Val and tempOut_Val collect the totals. A result of zero leaves the
        ' cell as it was.
        If RoundOffToRs = True Then
            For inc_lib = 8 To MSFgTrialBal.Rows - 1
                Len_tot = Len(MSFgTrialBal.TextMatrix(inc_lib, 11))
                Get_Ind_Dot = MSFgTrialBal.TextMatrix(inc_lib, 11)
                Len_sing = Len(Replace(Get_Ind_Dot, ".", ""))

                If Len_tot - Len_sing = 1 Then
                    tempin_frm_msfgrdf = val_clear_coma(MSFgTrialBal.TextMatrix(inc_lib, 8))
                    tempin_frm_msfgrdf = Math.Abs(Val(tempin_frm_msfgrdf))
                    tempin_frm_msfgrdf = Int(Val(tempin_frm_msfgrdf) + 0.5)
                    tempIn_Val = tempIn_Val + Val(tempin_frm_msfgrdf)
                    If tempin_frm_msfgrdf <> "0" Then
                        MSFgTrialBal.TextMatrix(inc_lib, 8) = tempin_frm_msfgrdf
                    End If

                    tempin_frm_msfgrdf = val_clear_coma(MSFgTrialBal.TextMatrix(inc_lib, 9))
                    tempin_frm_msfgrdf = Math.Abs(Val(tempin_frm_msfgrdf))
                    tempin_frm_msfgrdf = Int(Val(tempin_frm_msfgrdf) + 0.5)
                    tempOut_Val = tempOut_Val + Val(tempin_frm_msfgrdf)
                    If tempin_frm_msfgrdf <> "0" Then
                        MSFgTrialBal.TextMatrix(inc_lib, 9) = tempin_frm_msfgrdf
                    End If
                End If
            Next
        End If

        sorting_trailbal("ALIE")

        ' Rows with both amounts empty are dropped unless they are headings or rows marked
        ' #CREATEDROW$YES|.
        inc_lib = 8
        Do While Not inc_lib > MSFgTrialBal.Rows - 1
            If Trim(MSFgTrialBal.TextMatrix(inc_lib, 8)) = "" And Trim(MSFgTrialBal.TextMatrix(inc_lib, 9)) = "" And Not UCase(Trim(MSFgTrialBal.TextMatrix(inc_lib, 18))) = "H" Then
                If InStr(1, MSFgTrialBal.TextMatrix(inc_lib, 21), "#CREATEDROW$YES|", vbTextCompare) = 0 Then
                    MSFgTrialBal.RemoveItem(inc_lib)
                    inc_lib = inc_lib - 1
                End If
            End If
            inc_lib = inc_lib + 1
        Loop
        ' The return value of trailbal_total sets how many bottom rows the next scan leaves alone.
        ' Column 4 gets a copy of each row's name.
        Open_Stock = trailbal_total(MSFgTrialBal, True)
        For inc_lib = 8 To MSFgTrialBal.Rows - 1
            MSFgTrialBal.TextMatrix(inc_lib, 4) = MSFgTrialBal.TextMatrix(inc_lib, 6)
        Next

        MergePandL(MSFgTrialBal)

        ' A row whose index has no dot is removed when the next row's index has no dot either, so
        ' an undotted row with nothing dotted under it is dropped.
        inc_lib = 8
        Do While inc_lib <= MSFgTrialBal.Rows - 2 - Open_Stock
            If InStr(1, Trim(MSFgTrialBal.TextMatrix(inc_lib, 11)), ".", vbBinaryCompare) = 0 Then
                If InStr(1, Trim(MSFgTrialBal.TextMatrix(inc_lib + 1, 11)), ".", vbBinaryCompare) = 0 Then
                    MSFgTrialBal.RemoveItem(inc_lib)
                    inc_lib = inc_lib - 1
                End If
            End If
            inc_lib = inc_lib + 1
        Loop

        If PreCredit = 1 Then
            MsgWelrezo("317", "", "", "")
        End If
        ' Header rows 2 to 7 get indexes '1.2' to '1.7', and the last row gets 8.
        For inc_lib = 2 To 7
            MSFgTrialBal.TextMatrix(inc_lib, 11) = 1 & "." & inc_lib
        Next
        MSFgTrialBal.TextMatrix(MSFgTrialBal.Rows - 1, 11) = 8
        AddSpecialIndexRows_TB(re_import)
        splitSubLedgers()
        CopyReservedNameToMapReservedName(MSFgTrialBal)
        NumberResName(False)
        writeTreeSrtucture(MSFgTrialBal)
        FillStockArg(MSFgTrialBal, 8, MSFgTrialBal.Rows - 1, False)

        If re_import = True Then
            createRenameReorderReimportedRows()
        End If
        UpdateTreeView(MSFgTrialBal, 8, 0, False)

        ' The difference row is found by its index and removed; FlagDifference then tells the
        ' caller that the opening balances did not agree.
        If AdjName <> "" Then
            Dim Indexrt As Integer = FindIndexInTB(MSFgTrialBal, Trim(AdjName), "")
            If Indexrt <> -1 Then
                MSFgTrialBal.RemoveItem(Indexrt)
                FlagDifference = True
            End If
        End If
        trailbal_total(MSFgTrialBal, False)

        CopyReservedNameToMapReservedName(MSFgTrialBal)
        FillGrpNature(MSFgTrialBal, True)
        setFocusToTop()
        saveTBImportBatch()
        StoreUsedFeatureInFile("Tally Import", False)
        ShowBSToolTipIcon()

        ' When ay_First_part is 2019 or later and the layout is vertical, the fixed-asset row is
        ' relabelled sPropPlantEquipResName. The label goes into columns 4 and 27, and into column
        ' 6 after the prefix held in column 3.
        If filemodule.ay_First_part >= 2019 Then
            If IsTBvertical() Then
                Dim PropPlant As Integer = GetRowWithReservename(sFxdAsstResName, -1, False)
                If PropPlant <> -1 Then
                    MSFgTrialBal.TextMatrix(PropPlant, 4) = sPropPlantEquipResName
                    MSFgTrialBal.TextMatrix(PropPlant, 6) = MSFgTrialBal.TextMatrix(PropPlant, 3) & sPropPlantEquipResName
                    MSFgTrialBal.TextMatrix(PropPlant, 27) = sPropPlantEquipResName
                End If
            End If
        End If
        Exit Function


L0:

        ' The error is only logged with this function's name; no message is shown to the user and
        ' the grids are left as they are.
        msglog(Err.Description & Space(10) & "master_outgrid", False, True)

    End Function

#End Region


End Class
