' Reduces parenthesised TRUE/FALSE strings to one value, records trial balance groups whose
' amounts are not in whole rupees, styles the rows of the MSFgTrialBal grid, copies the trial
' balance into the main window's grids for saving, and filters that grid from a menu. RtrnExistVal
' drives evaluate, splicing each inner result back into the string until the outermost group is
' reduced. trailbal_appearence and mnuAssets_Click use the same column layout of MSFgTrialBal:
' column 11 holds the dotted group index and column 18 the row type. filling_msfgroundoff takes
' such a dotted index as an argument. Shared flags such as RoundOffToRs, ExitTrialBalAppearance
' and ExitRowColChange change how these routines behave. Each procedure traps its own errors and
' logs them through msglog with its name instead of raising to the caller.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports AxwingridCAERPV1
Partial Friend Class frmTB
	Inherits System.Windows.Forms.Form
    'Constants for True and False Value
	
	Function RtrnExistVal(ByVal mergstr As String) As String
		' Reduces a parenthesised logical string to one value by repeatedly evaluating the
		' innermost group and splicing its result back in place of that group. The last "(" found
		' from the current position always opens a group with no nested parentheses, so each pass
		' handles a leaf group. Only text inside the outermost pair counts. Trace for "(A AND (B
		' OR C))": the outer "(" is at 1 and the inner at 8, so i ends at 9. "B OR C" is evaluated
		' and spliced in as "(A AND v)", and i goes back to 2. The second pass then evaluates "A
		' AND v" and clears mergstr, ending the loop.
		On Error GoTo err_trap
		
		Dim firstParenPos, closeParenPos, StartPos As Integer
		Dim evalstr, tempevalstr As String
		
		evalstr = ""
		tempevalstr = ""
        Dim i As Integer = 1
        closeParenPos = 0
		
		'record the first appearance of datatype
		firstParenPos = InStr(1, mergstr, "(")
        While Trim(mergstr) <> ""

            ''slice atring only if first '(' is found
            If InStr(i, mergstr, "(") > 0 Then
                ' Stepping i past each "(" in turn leaves it just after the last opening
                ' parenthesis at or beyond the current position.
                i = InStr(i, mergstr, "(") + 1
            Else
                closeParenPos = InStr(i, mergstr, ")")
                ' This is the text between the innermost "(" and the next ")", with neither
                ' bracket included.
                tempevalstr = Mid(mergstr, i, closeParenPos - i)
                evalstr = evaluate(tempevalstr)
                ' When i sits right after the first "(", the group just evaluated is the outermost
                ' one, so its value is the final result.
                If i <> firstParenPos + 1 Then
                    'code to handle replacement of coloumn string
                    mergstr = Mid(mergstr, 1, i - 2) & evalstr & Mid(mergstr, closeParenPos + 1)
                    ' Restarting from the outermost group lets the next pass find whichever nested
                    ' group is now innermost.
                    i = firstParenPos + 1
                Else
                    mergstr = ""
                End If
            End If
        End While
        RtrnExistVal = evalstr
        Exit Function
' On any error the message is logged with the procedure name, and the function returns its default
' value instead of raising.
err_trap:
        msglog(Err.Description & Space(10) & "RtrnExistVal", False, True)
	End Function
	
    ''' <summary>
    ''' Evaluates one parenthesis-free group cut out by RtrnExistVal. It searches for the TrueVal
    ''' and FalseVal tokens as substrings rather than parsing operands. Its single-token output is
    ''' what RtrnExistVal splices back into the enclosing group.
    ''' </summary>
    Function evaluate(ByVal inmoststr As String) As String
        On Error GoTo evaluate_eh
        Dim logicstr As String
        ' A group holding OR is split at each OR and is true if any part has a TRUE and no FALSE,
        ' so AND binds before OR. A group with neither word is returned unchanged.
        If InStr(1, inmoststr, "OR") > 0 Then
            logicstr = FalseVal
            For Each orpart As String In Split(inmoststr, "OR")
                ' Take two pieces, one holding TrueVal and one holding both TrueVal and FalseVal.
                ' The first piece alone sets the result to TrueVal; the second cannot, because it
                ' also contains FalseVal.
                If InStr(1, orpart, TrueVal) > 0 And InStr(1, orpart, FalseVal) = 0 Then
                    logicstr = TrueVal
                End If
            Next
        ElseIf InStr(1, inmoststr, "AND") > 0 Then
            ' An AND group is false as soon as FalseVal appears anywhere in it, whatever else it
            ' holds.
            If InStr(1, inmoststr, FalseVal) > 0 Then
                logicstr = FalseVal
            Else
                logicstr = TrueVal
            End If
        Else
            logicstr = inmoststr
        End If
        Return logicstr
' This is reached only through an error, since the normal path returns above. After logging, the
' function returns its default value.
evaluate_eh:
        Call msglog(Err.Description & Space(10) & "evaluate_eh", False, True)
    End Function

    ' ''' filling_msfgroundoff:  to fill the grid having list of group and index if value in drcr fields is not rounded off.
    ''' </summary>
    ''' <param name="dr_value"></param>
    ''' <param name="cr_value"></param>
    ''' <param name="indx"></param>
    ''' <param name="flag_total"></param>
    ''' <param name="fill_SubGroup"></param>
    ''' <remarks></remarks>
    Private Function filling_msfgroundoff(ByRef dr_value As String, ByRef cr_value As String, ByRef indx As String,
                                 Optional ByRef flag_total As Boolean = False, Optional ByVal fill_SubGroup As Boolean = False)
        'This code will run when saving files from trial balance To SaveFileType8. If the values entered by user in trial balance are not rounded in to rupees then log will display the lists of
        'group and index for those values were not rounded. Message will prompt and code will jump on tab control adjustments.
        'Detemines gruops whose values are not rounded to rupees.
        'called from SaveFileType8()
        'calls none
        'modifies on 9/4/2012
        On Error GoTo err_trap

        ' Records in msfgroundoff the group prefixes of an index whose debit or credit amount is
        ' not in whole rupees. Column 0 holds one row per group name, and column 1 is tagged "dr"
        ' and/or "cr". A name already present is not added again; its row gets the tag appended
        ' instead. flag_total and fill_SubGroup force recording whatever the amounts are.
        ' RoundOffToRs makes any fractional amount count, not only those with three or more
        ' decimals.
        Dim count As Integer
        Dim k, j As Integer
        Dim grp_name As String
        Dim k1 As Double
        Dim no_paise_flag As Integer
        Dim fill_add As Integer

        ' Empty amounts become "0" so the CDbl conversions below get numeric text. Both arguments
        ' are ByRef, so the caller sees this change.
        If dr_value = "" Then dr_value = "0"
        If cr_value = "" Then cr_value = "0"

        If Trim(dr_value) <> "" Or flag_total = True Or fill_SubGroup = True Then
            ' Int(CDbl(...)) against Val(...) detects a fractional part; for "12.50" this compares
            ' 12 with 12.5. VB Or does not short-circuit, so CDbl still runs when flag_total or
            ' fill_SubGroup is set, and non-numeric text takes the error path.
            If Int(CDbl(dr_value)) <> Val(dr_value) Or flag_total = True Or fill_SubGroup = True Then
                no_paise_flag = 0
                ' Counts the characters after the decimal point. "12.345" leaves "345", three
                ' characters, so it is flagged. "12.50" leaves "50" and is recorded only through
                ' RoundOffToRs or the forcing arguments.
                If flag_total = False Then
                    ' if decimal value is in paise then it s not rounded up to rupees
                    If Len(Mid(dr_value, InStr(1, dr_value, ".") + 1)) >= 3 Then no_paise_flag = 1
                End If
                If no_paise_flag = 1 Or flag_total = True Or RoundOffToRs = True Or fill_SubGroup = True Then
                    no_paise_flag = 0
                    fill_add = 0
                    ' Each "." in indx ends one group prefix, so "3.1.2" yields "3" and then
                    ' "3.1". Text after the last dot is never taken as a group.
                    count = InStr(1, indx, ".")
                    While count <> 0
                        no_paise_flag = 0
                        ' pick up the group name from col no 0.
                        grp_name = Mid(indx, 1, count - 1)
                        ' With a single row the search is skipped and the prefix is added. When a
                        ' match is found, k1 keeps its row for the tagging step below.
                        If Not msfgroundoff.Rows = 1 Then
                            For k1 = 0 To msfgroundoff.Rows - 1
                                If grp_name = msfgroundoff.get_TextMatrix(k1, 0) Then
                                    no_paise_flag = 1
                                    Exit For
                                End If
                            Next k1
                        End If
                        If no_paise_flag = 0 Then
                            msfgroundoff.AddItem("")
                            msfgroundoff.set_TextMatrix(msfgroundoff.Rows - 1, 0, grp_name)
                            fill_add = 1
                        End If
                        count = InStr(count + 1, indx, ".")
                    End While
                    ' If any prefix was added in this loop, the tag goes on the last added row.
                    ' Otherwise it goes on row k1 from the final search, and only if that cell
                    ' does not already contain "dr"; compare mode 1 makes the test
                    ' case-insensitive.
                    If fill_add = 1 Then
                        msfgroundoff.set_TextMatrix(msfgroundoff.Rows - 1, 1, "dr")
                    Else
                        If Not InStr(1, msfgroundoff.get_TextMatrix(k1, 1), "dr", 1) <> 0 Then
                            msfgroundoff.set_TextMatrix(k1, 1, msfgroundoff.get_TextMatrix(k1, 1) & "dr")
                        End If
                    End If
                    ' From here no_paise_flag means the debit side was tagged, and that decides
                    ' how the credit side is handled below.
                    no_paise_flag = 1
                End If
            End If
        End If
        If Trim(cr_value) <> "" Or flag_total = True Or fill_SubGroup Then
            If Val(CStr(Int(CDbl(cr_value)))) <> Val(cr_value) Or flag_total = True Or fill_SubGroup = True Then
                ' The credit side runs its own prefix search only when the debit side tagged
                ' nothing. Otherwise it appends "cr" to the last grid row, turning "dr" into
                ' "drcr".
                If no_paise_flag = 0 Then
                    no_paise_flag = 0
                    If flag_total = False Then
                        If Len(Mid(cr_value, InStr(1, cr_value, ".") + 1)) >= 3 Then no_paise_flag = 1
                    End If
                    If no_paise_flag = 1 Or flag_total = True Or RoundOffToRs = True Or fill_SubGroup = True Then
                        count = InStr(1, indx, ".")
                        While count <> 0
                            no_paise_flag = 0
                            ' fill_add is reset for every prefix here. So only whether the last
                            ' prefix was new decides between tagging the last row and tagging row
                            ' k1.
                            fill_add = 0
                            grp_name = Mid(indx, 1, count - 1)
                            If Not msfgroundoff.Rows = 1 Then
                                For k1 = 0 To msfgroundoff.Rows - 1
                                    If grp_name = msfgroundoff.get_TextMatrix(k1, 0) Then
                                        no_paise_flag = 1
                                        Exit For
                                    End If
                                Next k1
                            End If
                            If no_paise_flag = 0 Then
                                msfgroundoff.AddItem("")
                                msfgroundoff.set_TextMatrix(msfgroundoff.Rows - 1, 0, grp_name)
                                fill_add = 1
                            End If
                            count = InStr(count + 1, indx, ".")
                        End While
                        If fill_add = 1 Then
                            msfgroundoff.set_TextMatrix(msfgroundoff.Rows - 1, 1, "cr")
                        Else
                            If Not InStr(1, msfgroundoff.get_TextMatrix(k1, 1), "cr", 1) <> 0 Then
                                msfgroundoff.set_TextMatrix(k1, 1, msfgroundoff.get_TextMatrix(k1, 1) & "cr")
                            End If
                        End If
                    End If
                Else
                    msfgroundoff.set_TextMatrix(msfgroundoff.Rows - 1, 1, msfgroundoff.get_TextMatrix(msfgroundoff.Rows - 1, 1) & "cr")
                End If
            End If
        End If
        Exit Function
err_trap:
        msglog(Err.Description & Space(10) & "filling_msfgroundoff", False, True)
    End Function

    ' ''' trailbal_appearence:  to converge the trial balance rows in to groups
    ''' </summary>
    ''' <param name="singleRow"></param>
    ''' <param name="TureColor"></param>
    ''' <remarks></remarks>
    Private Function trailbal_appearence(Optional ByVal singleRow As Integer = 0, Optional ByRef TureColor As Boolean = False)
        ' In the Function Grid Setting is changed, to differentiate between Headings and
        ' Normal in the Trailbal grid
        'Called - marrange
        'BlankGrpLdgr is used the original code.
        On Error GoTo err_trap
        ' Styles rows of MSFgTrialBal from their codes. Column 18 gives the row type (H, N or Y),
        ' column 6 may read TOTAL, column 11 holds the dotted index, column 20 holds L or A, and
        ' column 21 holds named arguments read through getArgColVal. With singleRow above zero
        ' only that row is styled; otherwise rows 8 to the last are styled and rows 0 to 7 are
        ' left as they are. TureColor True bypasses GetParentRowTrailBal and, for Y rows, the grey
        ' amount cells.
        Dim k, j, i As Integer
        Dim redrawflg As Boolean
        Dim celllock, decstr As String
        Dim Str_decor, linkcolor As String
        Dim exitval As Boolean
        Dim respos As Integer
        ' Setting ExitTrialBalAppearance to 1 turns the whole routine into a no-op.
        If ExitTrialBalAppearance = 1 Then Exit Function
        If singleRow > 0 Then
            j = singleRow
            i = singleRow
        Else
            j = 8
            i = MSFgTrialBal.Rows - 1
        End If


        ' ExitRowColChange is saved, held True while the loop moves Row and Col, then restored.
        ' Redraw is handled the same way so that cell-by-cell changes are not painted one at a
        ' time.
        exitval = ExitRowColChange
        ExitRowColChange = True
        redrawflg = MSFgTrialBal.Redraw
        MSFgTrialBal.Redraw = False
        For k = j To i
            ' With flexFillRepeat, Cell* properties apply to the whole Row..RowSel by Col..ColSel
            ' range; flexFillSingle limits them to the current cell. Each row first gets the
            ' system window colour across all columns, which clears earlier styling before its
            ' type is applied.
            MSFgTrialBal.FillStyle = wingridCAERPV1.FlexFillStyleConstants.flexFillRepeat
            MSFgTrialBal.Row = k
            MSFgTrialBal.RowSel = k
            MSFgTrialBal.Col = 0
            MSFgTrialBal.ColSel = MSFgTrialBal.Cols - 1
            MSFgTrialBal.CellBackColor = ColorTranslator.FromOle(&H80000005)
            MSFgTrialBal.FillStyle = wingridCAERPV1.FlexFillStyleConstants.flexFillSingle
            ' Heading and total rows are shown bold, on light grey, with the system window-text
            ' colour.
            If UCase(Trim(MSFgTrialBal.get_TextMatrix(k, 18))) = "H" Or UCase(Trim(MSFgTrialBal.get_TextMatrix(k, 6))) = "TOTAL" Then
                MSFgTrialBal.Col = 0
                MSFgTrialBal.Row = k
                MSFgTrialBal.RowSel = k
                MSFgTrialBal.ColSel = MSFgTrialBal.Cols - 1
                MSFgTrialBal.FillStyle = wingridCAERPV1.FlexFillStyleConstants.flexFillRepeat
                MSFgTrialBal.CellFontBold = True
                MSFgTrialBal.CellBackColor = ColorTranslator.FromOle(&HF0F0F0)
                MSFgTrialBal.CellForeColor = ColorTranslator.FromOle(&H80000008)
            ElseIf UCase(Trim(MSFgTrialBal.get_TextMatrix(k, 18))) = "N" Then
                celllock = "BLNKGRPLDGR"
                ' When the row's BLNKGRPLDGR argument is YES, styling of this row is handed to
                ' GetParentRowTrailBal.
                If getArgColVal(celllock, MSFgTrialBal.get_TextMatrix(k, 21)) = "YES" And TureColor = False Then
                    GetParentRowTrailBal(MSFgTrialBal, k, True)
                Else
                    MSFgTrialBal.Col = 0
                    MSFgTrialBal.Row = k
                    MSFgTrialBal.RowSel = k
                    MSFgTrialBal.ColSel = MSFgTrialBal.Cols - 1
                    MSFgTrialBal.FillStyle = wingridCAERPV1.FlexFillStyleConstants.flexFillRepeat
                    MSFgTrialBal.CellForeColor = ColorTranslator.FromOle(0)
                End If
            ElseIf UCase(Trim(MSFgTrialBal.get_TextMatrix(k, 18))) = "Y" Then
                celllock = "BLNKGRPLDGR"
                If getArgColVal(celllock, MSFgTrialBal.get_TextMatrix(k, 21)) = "YES" And TureColor = False Then
                    GetParentRowTrailBal(MSFgTrialBal, k, True)
                Else
                    MSFgTrialBal.Col = 0
                    MSFgTrialBal.Row = k
                    MSFgTrialBal.RowSel = k
                    MSFgTrialBal.ColSel = MSFgTrialBal.Cols - 1
                    MSFgTrialBal.FillStyle = wingridCAERPV1.FlexFillStyleConstants.flexFillRepeat
                    MSFgTrialBal.CellForeColor = ColorTranslator.FromOle(&H80000008)
                    MSFgTrialBal.FillStyle = wingridCAERPV1.FlexFillStyleConstants.flexFillSingle
                End If
                ' Filled amount cells 8, 9, 1 and 2 of a Y row get a grey background. They are
                ' made bold when the index in column 11 has at most one dot. For "3.1" the search
                ' for a second dot from position 3 finds none, so it is bold; "3.1.2" is not.
                If TureColor = False And MSFgTrialBal.get_TextMatrix(k, 8) <> "" Then
                    MSFgTrialBal.Col = 8
                    MSFgTrialBal.Row = k
                    MSFgTrialBal.RowSel = k
                    MSFgTrialBal.ColSel = 8
                    MSFgTrialBal.FillStyle = wingridCAERPV1.FlexFillStyleConstants.flexFillRepeat
                    MSFgTrialBal.CellBackColor = ColorTranslator.FromOle(&HF0F0F0)
                    respos = InStr(1, MSFgTrialBal.get_TextMatrix(k, 11), ".")
                    If InStr(respos + 1, MSFgTrialBal.get_TextMatrix(k, 11), ".") = 0 Then MSFgTrialBal.CellFontBold = True
                End If
                If TureColor = False And MSFgTrialBal.get_TextMatrix(k, 9) <> "" Then
                    MSFgTrialBal.Col = 9
                    MSFgTrialBal.Row = k
                    MSFgTrialBal.RowSel = k
                    MSFgTrialBal.ColSel = 9
                    MSFgTrialBal.FillStyle = wingridCAERPV1.FlexFillStyleConstants.flexFillRepeat
                    MSFgTrialBal.CellBackColor = ColorTranslator.FromOle(&HF0F0F0)
                    respos = InStr(1, MSFgTrialBal.get_TextMatrix(k, 11), ".")
                    If InStr(respos + 1, MSFgTrialBal.get_TextMatrix(k, 11), ".") = 0 Then MSFgTrialBal.CellFontBold = True
                End If
                ' for presentation 15/5/2008
                If TureColor = False And MSFgTrialBal.get_TextMatrix(k, 1) <> "" Then
                    MSFgTrialBal.Col = 1
                    MSFgTrialBal.Row = k
                    MSFgTrialBal.RowSel = k
                    MSFgTrialBal.ColSel = 1
                    MSFgTrialBal.FillStyle = wingridCAERPV1.FlexFillStyleConstants.flexFillRepeat
                    MSFgTrialBal.CellBackColor = ColorTranslator.FromOle(&HF0F0F0)
                    respos = InStr(1, MSFgTrialBal.get_TextMatrix(k, 11), ".")
                    If InStr(respos + 1, MSFgTrialBal.get_TextMatrix(k, 11), ".") = 0 Then MSFgTrialBal.CellFontBold = True
                End If
                If TureColor = False And MSFgTrialBal.get_TextMatrix(k, 2) <> "" Then
                    MSFgTrialBal.Col = 2
                    MSFgTrialBal.Row = k
                    MSFgTrialBal.RowSel = k
                    MSFgTrialBal.ColSel = 2
                    MSFgTrialBal.FillStyle = wingridCAERPV1.FlexFillStyleConstants.flexFillRepeat
                    MSFgTrialBal.CellBackColor = ColorTranslator.FromOle(&HF0F0F0)
                    If InStr(respos + 1, MSFgTrialBal.get_TextMatrix(k, 11), ".") = 0 Then MSFgTrialBal.CellFontBold = True
                End If
            End If
            ' Every styled row has its four amount columns rewritten through CheckForDecimal,
            ' whatever its type.
            Str_decor = CheckForDecimal(MSFgTrialBal.get_TextMatrix(k, 8), False, "")
            MSFgTrialBal.set_TextMatrix(k, 8, Str_decor)
            Str_decor = CheckForDecimal(MSFgTrialBal.get_TextMatrix(k, 9), False, "")
            MSFgTrialBal.set_TextMatrix(k, 9, Str_decor)
            Str_decor = CheckForDecimal(MSFgTrialBal.get_TextMatrix(k, 1), False, "")
            MSFgTrialBal.set_TextMatrix(k, 1, Str_decor)
            Str_decor = CheckForDecimal(MSFgTrialBal.get_TextMatrix(k, 2), False, "")
            MSFgTrialBal.set_TextMatrix(k, 2, Str_decor)
            ' Indexes starting with "9" form a grey block. Column 20 then picks the pair of amount
            ' cells that get OLE colour 0 instead: 9 and 2 for L, or 8 and 1 for A.
            If InStr(1, Trim(MSFgTrialBal.get_TextMatrix(k, 11)), "9") = 1 Then
                MSFgTrialBal.Row = k
                MSFgTrialBal.RowSel = k
                MSFgTrialBal.Col = 0
                MSFgTrialBal.ColSel = MSFgTrialBal.Cols - 1
                MSFgTrialBal.FillStyle = wingridCAERPV1.FlexFillStyleConstants.flexFillRepeat
                MSFgTrialBal.CellBackColor = ColorTranslator.FromOle(&HF0F0F0)
                If MSFgTrialBal.get_TextMatrix(k, 20) = "L" Then
                    MSFgTrialBal.Col = 9
                    MSFgTrialBal.FillStyle = wingridCAERPV1.FlexFillStyleConstants.flexFillSingle
                    MSFgTrialBal.CellBackColor = ColorTranslator.FromOle(0)
                    MSFgTrialBal.Col = 2
                    MSFgTrialBal.CellBackColor = ColorTranslator.FromOle(0)
                ElseIf MSFgTrialBal.get_TextMatrix(k, 20) = "A" Then
                    MSFgTrialBal.Col = 8
                    MSFgTrialBal.FillStyle = wingridCAERPV1.FlexFillStyleConstants.flexFillSingle
                    MSFgTrialBal.CellBackColor = ColorTranslator.FromOle(0)
                    MSFgTrialBal.Col = 1
                    MSFgTrialBal.CellBackColor = ColorTranslator.FromOle(0)
                End If
                'code to paint the last total that is "DIFFERENCE IN TRIAL BALANCE"  in red colour in case of diffrence
                If UCase(Trim(MSFgTrialBal.get_TextMatrix(k, 4))) = "DIFFERENCE IN TRIAL BALANCE" And Trim(MSFgTrialBal.get_TextMatrix(k, 11)) = "9.4" Then
                    ' The row is painted red only when at least one of the four amount cells has
                    ' text, so an empty difference row keeps the plain grey styling.
                    If Trim(MSFgTrialBal.get_TextMatrix(k, 8)) <> "" Or Trim(MSFgTrialBal.get_TextMatrix(k, 9)) <> "" Or _
                    Trim(MSFgTrialBal.get_TextMatrix(k, 1)) <> "" Or Trim(MSFgTrialBal.get_TextMatrix(k, 2)) <> "" Then
                        MSFgTrialBal.Row = k
                        MSFgTrialBal.Col = 0
                        MSFgTrialBal.ColSel = MSFgTrialBal.Cols - 1
                        MSFgTrialBal.FillStyle = wingridCAERPV1.FlexFillStyleConstants.flexFillRepeat
                        MSFgTrialBal.CellForeColor = System.Drawing.Color.Red
                        MSFgTrialBal.CellBackColor = ColorTranslator.FromOle(&HF0F0F0)
                    End If
                End If
                'end of mymodification
            End If
            ' to disable layer header and heading  with forecolor d3d3d3 when all row get disabled in ie grid row which has linkcolor =red color.
            linkcolor = "linkcolor"
            ' For rows outside the 9 block, column 10 gets colour &HF0F5FF when the row's
            ' linkcolor argument is RED. Otherwise N rows get colour 0, H rows get grey, and Y
            ' rows keep what was set above.
            decstr = getArgColVal(linkcolor, MSFgTrialBal.get_TextMatrix(k, 21))
            If Not InStr(1, Trim(MSFgTrialBal.get_TextMatrix(k, 11)), "9") = 1 Then
                If UCase(decstr) = "RED" Then
                    MSFgTrialBal.Row = k
                    MSFgTrialBal.Col = 10
                    MSFgTrialBal.CellBackColor = ColorTranslator.FromOle(&HF0F5FF)
                Else
                    MSFgTrialBal.Row = k
                    MSFgTrialBal.Col = 10
                    If MSFgTrialBal.get_TextMatrix(k, 18) = "N" Then
                        MSFgTrialBal.CellBackColor = ColorTranslator.FromOle(0)
                    ElseIf MSFgTrialBal.get_TextMatrix(k, 18) = "H" Then
                        MSFgTrialBal.CellBackColor = ColorTranslator.FromOle(&HF0F0F0)
                    End If
                End If
            End If
        Next
        ' Puts back the values saved before the loop.
        ExitRowColChange = exitval
        MSFgTrialBal.Redraw = redrawflg
        Exit Function
err_trap:
        Call msglog(Err.Description & Space(10) & "trailbal_appearence", False, True)
    End Function

    '''
    ''' SaveTrialBal: to converge the multirow into single rows
    ''' </summary>
    ''' <param name="SaveToFile"></param>
    ''' <remarks></remarks>
    Public Sub SaveTrialBal(ByRef SaveToFile As Byte)
        'Purpose: To converge the multirow into single rows
        'Output:    Normalise the group for grid
        'Called:    marrange and SaveFileType8
        On Error GoTo err_trap
        ' Copies the trial balance grid and the closing-entry grid cell by cell into
        ' MDIItax.GrdTrBalMain(0) and (1). It then stores the file settings and a "TB" history
        ' entry. Nothing happens unless MSFgTrialBal has more than its 8 top rows.
        Dim k, i, j As Integer
        If MSFgTrialBal.Rows > 8 Then
            ' Setting Rows to 0 first discards the previous contents before the grid is resized to
            ' match the source.
            MDIItax.GrdTrBalMain(0).Rows = 0
            ' frmmain.Timer1 stays disabled for the whole copy and is re-enabled on both the
            ' normal path and the error path.
            frmmain.Timer1.Enabled = False
            MDIItax.GrdTrBalMain(0).Rows = MSFgTrialBal.Rows
            MDIItax.GrdTrBalMain(0).Cols = MSFgTrialBal.Cols
            setflags_forfile_edit(False)
            For k = 0 To MSFgTrialBal.Rows - 1
                For j = 0 To MSFgTrialBal.Cols - 1
                    MDIItax.GrdTrBalMain(0).set_TextMatrix(k, j, MSFgTrialBal.get_TextMatrix(k, j))
                Next j
            Next k
            ' The second target grid takes its size from MsfgClosingEntry, not from the trial
            ' balance.
            MDIItax.GrdTrBalMain(1).Rows = MsfgClosingEntry.Rows
            MDIItax.GrdTrBalMain(1).Cols = MsfgClosingEntry.Cols
            For k = 0 To MsfgClosingEntry.Rows - 1
                For j = 0 To MsfgClosingEntry.Cols - 1
                    MDIItax.GrdTrBalMain(1).set_TextMatrix(k, j, MsfgClosingEntry.get_TextMatrix(k, j))
                Next j
            Next k

            Call SaveCurFileSettings(frmmain.MsfgInter(0), "")
            Call BatchEXEHistorySaveToGrid("TB", 0, "", "")

            ' Any other value refreshes the in-memory grids without calling process_save.
            If SaveToFile = 1 Then
                process_save(frmmain.CommonDialog1Save, frmmain.msfg1, False, "", "")
            End If
            frmmain.Timer1.Enabled = True
        End If
        Exit Sub
err_trap:
        frmmain.Timer1.Enabled = True
        Call msglog(Err.Description & Space(10) & "SaveTrialBal_frmTB", False, True)
    End Sub
    '''mnuAssets_Click: calls to function RECS_HIDES_FROM_DESC
    '''</summary>
    ''' <remarks></remarks>
    Private Sub mnuAssets_Click()
        ' Builds a condition grid with StringToGrid, using "#" between rows and "/" between
        ' fields. The first row names the fields. The next three rows select rows whose column 11
        ' begins with 3, whose column 18 equals H, or whose column 11 equals 8, joined by OR.
        ' RsltToGrid applies this to MSFgTrialBal in mode 7, using the total row found by
        ' FindTotalRowInTB. The column pictures are then set again.
        Dim TotalRowIndex As Integer
        On Error GoTo err_trap
        ' hide_grid is a local grid created on each click and released at the end of the normal
        ' path.
        Dim hide_grid As New winhidegrid
        Dim SearchExpr As String
        hide_grid.Rows = 0
        StringToGrid(hide_grid, _
                    "conjunction/colname/condition/value/colnum/datatype/Exist#(/Index/BEGINS WITH/" & "3" & "/" & "11" & "/A#OR/" & _
                                                "Group/EQUALS/H/" & "18" & "/A#OR/" & _
                                                "Index/EQUALS/" & "8" & "/" & "11" & "/A", "<", "#", "/", False)
        TotalRowIndex = FindTotalRowInTB(MSFgTrialBal)
        RsltToGrid("", "", MSFgTrialBal, hide_grid, 7, True, TotalRowIndex)
        MSFgTrialBal.Row = 0
        SetPicturesToCol(MSFgTrialBal, picL, picT, picB, picR)
        hide_grid = Nothing
        Exit Sub
err_trap:
        Call msglog(Err.Description & Space(10) & "mnuAssets_Click", False, True)
    End Sub
End Class
