' Re-arranges the trial balance grid to suit the vertical balance-sheet layout. It reads a rule
' table from a text file chosen by balance-sheet type into a temporary grid and applies the rule
' rows one by one. ChangeTBAccordingToVerticalBS creates that grid as a new element of
' frmmain.MsfgInter, then loads and filters it. It hands the block between the TBRulesHeader and
' TBRulesEnd rows to ApplyVerticalBSPrepareRulesOnTB, recomputes totals and unloads the grid. Each
' rule row whose condition holds finds an account row and renames, inserts under, moves, negates,
' re-tags or prunes it, addressing rows by the dotted index in column 11, where a child's index
' starts with its parent's index and a dot.
Option Strict Off
Option Explicit On

Partial Friend Class frmTB
	Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Builds the rule grid, narrows it to the rows that apply, runs them against MSFgTrialBal and
    ''' recomputes totals; the temporary grid is unloaded on both the normal and the error path.
    ''' </summary>
    Private Sub ChangeTBAccordingToVerticalBS(ByVal windowname As String)
        On Error GoTo err_
        Dim ws(25) As String
        Dim im As Integer
        Dim xform As Boolean
        ' The next free control-array index, so the temporary grid never reuses an element that is
        ' already loaded.
        im = frmmain.MsfgInter.UBound + 1
        frmmain.MsfgInter.Load(im)
        frmmain.MsfgInter(im).Name = getArrayGridname(frmmain.MsfgInter(im).Name, im)
        ' Starting from zero rows and columns leaves only the file's contents in the new grid.
        frmmain.MsfgInter(im).Rows = 0
        frmmain.MsfgInter(im).Cols = 0
        ' caniE is forced to False only around the file read and put back straight after; the
        ' error handler also puts it back if the failure left it False.
        xform = caniE
        caniE = False
        ' The file name includes getCurBStype(), so each balance-sheet type reads its own rule
        ' file into the temporary grid.
        FileReadWrite(curdir1 & "\trialBal\Balsheet" & getCurBStype() & ".txt", True, 25, "", "RA", ws, "", frmmain.MsfgInter(im), "", "", False, False, "ChangeTBAccordingToVerticalBS", False, Nothing)
        caniE = xform
        ' Apply rules on the tb
        ' get all the rules for the given AY for login company
        FilterRulesgridBasedOnAY(frmmain.MsfgInter(im), getrownum("TBRulesHeader", 0, frmmain.MsfgInter(im), 1), getrownum("TBRulesEnd", 0, frmmain.MsfgInter(im), 1))

        'get all the rules for the given current status, then apply rules
        FilterRulesgridBasedCurstatus(frmmain.MsfgInter(im), getrownum("TBRulesHeader", 0, frmmain.MsfgInter(im), 1), getrownum("TBRulesEnd", 0, frmmain.MsfgInter(im), 1))

        ' The PREVYEAR argument in column 23 of row 1 of frmmain.msfg1 decides whether re_import
        ' is passed on; when it is True, the rename and insert operations are skipped and only
        ' moves and edits are applied.
        If UCase(getArgColVal("PREVYEAR", Trim(frmmain.msfg1.get_TextMatrix(1, 23)))) = "YES" Then
            'Old file
            ApplyVerticalBSPrepareRulesOnTB(MSFgTrialBal, frmmain.MsfgInter(im), getrownum("TBRulesHeader", 0, frmmain.MsfgInter(im), 1), getrownum("TBRulesEnd", 0, frmmain.MsfgInter(im), 1), re_import)
        Else
            ' Header and end rows are looked up again for every call instead of being cached, so
            ' each call sees the grid as the filter steps left it.
            ApplyVerticalBSPrepareRulesOnTB(MSFgTrialBal, frmmain.MsfgInter(im), getrownum("TBRulesHeader", 0, frmmain.MsfgInter(im), 1), getrownum("TBRulesEnd", 0, frmmain.MsfgInter(im), 1), False)
        End If
        ' Totals are recomputed only after all rules have run, because the rules add, move, negate
        ' and delete rows.
        trailbal_total(MSFgTrialBal, False)
        OldTotalYRCH(MSFgTrialBal)
        ' Only the element loaded above is released, so the control array goes back to the size it
        ' had on entry.
        frmmain.MsfgInter.Unload(im)
        Exit Sub
err_:
        msglog(Err.Description & Space(10) & "ChangeTBAccordingToVerticalBS", False, True)
        If Not caniE Then caniE = xform
        ' GoTo -1 clears the active error so that the Resume Next below takes effect inside the
        ' handler, and a failing Unload cannot loop back here.
        On Error GoTo -1
        On Error Resume Next
        ' im is still 0 if the failure came before it was set, and the guard keeps element 0
        ' loaded.
        If im > 0 Then frmmain.MsfgInter.Unload(im)
    End Sub
    ''' <summary>
    ''' Walks the rule rows strictly between headrow and EndRow in order, so a later rule sees the
    ''' grid as earlier rules left it. Any error ends the loop, and the remaining rules are not
    ''' applied.
    ''' </summary>
    Private Sub ApplyVerticalBSPrepareRulesOnTB(ByRef msfgTB As AxwingridCAERPV1.Axwingrid, ByRef msfgrules As AxwingridCAERPV1.Axwingrid, ByVal headrow As Integer, ByVal EndRow As Integer, Optional ByVal AvoidOnReimport As Boolean = False)
        On Error GoTo err_
        Dim AcirowOrig, FirstFormal, Arguments As String
        Dim OrigArgCol As Integer
        Dim OldArgValue, destsearchval As String
        Dim DestinationIndx As Integer
        Dim targetsearchval, ColF As String
        Dim FormulaColno As Integer
        Dim resulDestinSearch, formula As String
        Dim OrigNatureCol, xrow, ParentRow As Integer
        Dim OperationCol As Integer
        Dim ParentAcoutIndex As String = ""
        Dim DestnLevl_no, DestinationSearchlevel As Integer
        Dim ActionOnRow As String
        Dim MappingRow As Object
        Dim Acirow As Integer
        Dim NewGrpNature, DestinationSearchingAttributes_ As String
        Dim SourceRowtoFill, AccodeSource, DestinationRow As Integer
        ' Rule columns are found by their header text in headrow; Acirow is a column number here,
        ' not a row.
        OrigArgCol = getcolnum("Arguments", msfgrules, headrow, "", False)
        DestinationIndx = getcolnum("Destination", msfgrules, headrow, "", False)
        OrigNatureCol = getcolnum("GrpNature", msfgrules, headrow, "", False)
        DestinationSearchlevel = getcolnum("SearchINlevel", msfgrules, headrow, "", False)
        Acirow = getcolnum("Search", msfgrules, headrow, "", False)
        OperationCol = getcolnum("Operation", msfgrules, headrow, "", False)
        FormulaColno = getcolnum("Formula", msfgrules, headrow, "", False)
        For xrow = headrow + 1 To EndRow - 1
            ' The FORMULA entry in the Arguments cell is the rule's condition, and an empty one
            ' makes the rule unconditional.
            formula = UCase(Trim(getArgColVal("FORMULA", msfgrules.get_TextMatrix(xrow, OrigArgCol))))
            If formula <> "" Then
                ' From assessment year 2020 on, the condition is evaluated on the grid passed in;
                ' for earlier years it is evaluated on the form's MSFgTrialBal.
                If ay_First_part >= 2020 Then
                    resulDestinSearch = UCase(Trim(get_result_from_formula(msfgTB, formula)))
                Else
                    resulDestinSearch = UCase(Trim(get_result_from_formula(MSFgTrialBal, formula)))
                End If
            Else
                resulDestinSearch = TrueVal
            End If
            ' Only rules whose result matches TrueVal are applied; any other result skips the row.
            If resulDestinSearch = TrueVal Then

                ActionOnRow = UCase(Trim(msfgrules.get_TextMatrix(xrow, OperationCol)))

                AcirowOrig = UCase(Trim(msfgrules.get_TextMatrix(xrow, Acirow)))
                NewGrpNature = UCase(Trim(msfgrules.get_TextMatrix(xrow, OrigNatureCol)))
                DestinationSearchingAttributes_ = Trim(msfgrules.get_TextMatrix(xrow, DestinationSearchlevel))
                ' GrpNature may hold "source|destination": with "A|B", NewGrpNature becomes "A"
                ' for finding the source row and destsearchval becomes "B" for finding the
                ' destination. Without a pipe, both use the same value.
                If InStr(1, NewGrpNature, "|") > 0 Then
                    destsearchval = Mid$(NewGrpNature, InStr(1, NewGrpNature, "|") + 1)
                    NewGrpNature = Mid$(NewGrpNature, 1, InStr(1, NewGrpNature, "|") - 1)
                Else
                    destsearchval = NewGrpNature
                End If

                Arguments = Trim(msfgrules.get_TextMatrix(xrow, OrigArgCol))
                ColF = Trim(msfgrules.get_TextMatrix(xrow, FormulaColno))
                ' SearchINlevel is split the same way: the part before the pipe searches the
                ' source row, and the part after it searches the destination.
                If InStr(1, Trim(msfgrules.get_TextMatrix(xrow, DestinationSearchlevel)), "|") > 0 Then
                    DestinationSearchingAttributes_ = Mid$(Trim(msfgrules.get_TextMatrix(xrow, DestinationSearchlevel)), 1, InStr(1, Trim(msfgrules.get_TextMatrix(xrow, DestinationSearchlevel)), "|") - 1)
                    targetsearchval = Mid$(Trim(msfgrules.get_TextMatrix(xrow, DestinationSearchlevel)), InStr(1, Trim(msfgrules.get_TextMatrix(xrow, DestinationSearchlevel)), "|") + 1)
                Else
                    targetsearchval = DestinationSearchingAttributes_
                End If

                'find the accode row
                SourceRowtoFill = GetAcountRow(msfgTB, AcirowOrig, NewGrpNature, DestinationSearchingAttributes_, False, False)
                Dim ShiftBelowRowth As String
                ' SHIFTBELOW and MOVEATTHEEND here are arguments read from the Arguments cell,
                ' separate from the Operation values handled below.
                ShiftBelowRowth = getArgColVal("SHIFTBELOW", Arguments)
                Dim movetoend As String
                movetoend = UCase(Trim(getArgColVal("MOVEATTHEEND", Arguments)))
                If SourceRowtoFill <> -1 Then
                    DestnLevl_no = Len(msfgTB.get_TextMatrix(SourceRowtoFill, 11)) - Len(Replace(msfgTB.get_TextMatrix(SourceRowtoFill, 11), ".", ""))
                    Select Case ActionOnRow
                        Case "RENAME"
                            If AvoidOnReimport = False Then
                                ' Column 4 takes the Destination text and column 6 is rebuilt as
                                ' column 3 followed by column 4.
                                msfgTB.set_TextMatrix(SourceRowtoFill, 4, msfgrules.get_TextMatrix(xrow, DestinationIndx))
                                msfgTB.set_TextMatrix(SourceRowtoFill, 6, msfgTB.get_TextMatrix(SourceRowtoFill, 3) & "" & msfgTB.get_TextMatrix(SourceRowtoFill, 4))
                            End If

                        Case "INSERTSUBGROUP"
                            If AvoidOnReimport = False Then
                                InsertNewSubGrp(msfgTB, SourceRowtoFill, msfgrules.get_TextMatrix(xrow, DestinationIndx), Arguments)
                            End If
                        Case "INSERTSUBLEDGER"
                            If AvoidOnReimport = False Then
                                InsertNewSubLdgr(msfgTB, SourceRowtoFill, msfgrules.get_TextMatrix(xrow, DestinationIndx), ColF, NewGrpNature, Arguments, False)
                            End If
                        Case "INSERTSUBLEDGERX"
                            If AvoidOnReimport = False Then
                                ' The True flag is the only difference from INSERTSUBLEDGER.
                                ' Afterwards column 8 is set to "0" on the row that GetParentRow
                                ' returns for the row just below the source.
                                InsertNewSubLdgr(msfgTB, SourceRowtoFill, msfgrules.get_TextMatrix(xrow, DestinationIndx), ColF, NewGrpNature, Arguments, True)
                                msfgTB.set_TextMatrix(GetParentRow(msfgTB, SourceRowtoFill + 1, 8), 8, "0")
                            End If
                        Case "SHIFTASSUBGROUP"
                            'search with source row
                            AccodeSource = GetAcountRow(msfgTB, UCase(Trim(msfgrules.get_TextMatrix(xrow, DestinationIndx))), destsearchval, targetsearchval, False, False)
                            If AccodeSource <> -1 Then
                                'get the row to move and  paste
                                ShiftRow = AccodeSource
                                ' ShiftRow, ShiftIndex and the grid's current Row are all set
                                ' right before PasteRowTB, and none of its arguments names a row.
                                ShiftIndex = msfgTB.get_TextMatrix(AccodeSource, 11)
                                msfgTB.Row = SourceRowtoFill
                                ' When the moved account's column 18 is "N", PasteRowTB gets True
                                ' as its second argument; otherwise it gets False.
                                If msfgTB.get_TextMatrix(AccodeSource, 18) = "N" Then
                                    ' do not disturbe the current instance.
                                    PasteRowTB(True, True, False, 0, False, msfgTB)
                                Else
                                    PasteRowTB(True, False, False, 0, False, msfgTB)

                                End If

                                ' Any value but "NO", including an empty one, also moves the
                                ' pasted account to the end of the target's children.
                                If movetoend <> "NO" Then

                                    ' The pasted account is searched again by its own code under
                                    ' the source-side nature, because the paste has changed row
                                    ' positions.
                                    SourceRowtoFill = GetAcountRow(msfgTB, msfgrules.get_TextMatrix(xrow, DestinationIndx), NewGrpNature, "", False, False)
                                    If Trim(ShiftBelowRowth) = "" Then
                                        DestinationRow = GetAcountRow(msfgTB, AcirowOrig, NewGrpNature, DestinationSearchingAttributes_, False, False)
                                    Else
                                        DestinationRow = GetAcountRow(msfgTB, UCase(Trim(ShiftBelowRowth)), NewGrpNature, DestinationSearchingAttributes_, False, False)
                                        ' If the SHIFTBELOW account is not found, the rule's
                                        ' original search account is used instead.
                                        If DestinationRow = -1 Then DestinationRow = GetAcountRow(msfgTB, AcirowOrig, NewGrpNature, DestinationSearchingAttributes_, False, False)
                                    End If
                                    ParentAcoutIndex = Trim(msfgTB.get_TextMatrix(DestinationRow, 11)) 'indexof acirow
                                    For ParentRow = DestinationRow + 1 To msfgTB.Rows - 1
                                        If Mid$(Trim(msfgTB.get_TextMatrix(ParentRow, 11)), 1, Len(ParentAcoutIndex & ".")) <> ParentAcoutIndex & "." Then
                                            Exit For
                                        End If
                                    Next ParentRow
                                    MoveToGivenRow(msfgTB, SourceRowtoFill, "", "", False, ParentRow)

                                End If

                            End If
                        Case "SHIFTBELOW"
                            DestinationRow = GetAcountRow(msfgTB, UCase(Trim(msfgrules.get_TextMatrix(xrow, DestinationIndx))), destsearchval, targetsearchval, False, False)
                            If DestinationRow <> -1 Then
                                'search with destination row
                                If GetParentRow(msfgTB, SourceRowtoFill, 8) = GetParentRow(msfgTB, DestinationRow, 8) Then
                                    ParentAcoutIndex = Trim(msfgTB.get_TextMatrix(DestinationRow, 11)) 'indexof destination

                                    ' Same subtree-end search as above, so the source lands after
                                    ' the destination's last descendant rather than between it and
                                    ' its children.
                                    For ParentRow = DestinationRow + 1 To msfgTB.Rows - 1
                                        If Mid$(Trim(msfgTB.get_TextMatrix(ParentRow, 11)), 1, Len(ParentAcoutIndex & ".")) <> ParentAcoutIndex & "." Then
                                            Exit For
                                        End If
                                    Next ParentRow
                                    MoveToGivenRow(msfgTB, SourceRowtoFill, "", "", False, ParentRow)
                                End If
                            End If

                        Case "SHIFTABOVE"
                            DestinationRow = GetAcountRow(msfgTB, UCase(Trim(msfgrules.get_TextMatrix(xrow, DestinationIndx))), destsearchval, targetsearchval, False, False)
                            If DestinationRow <> -1 Then
                                'search with destination row
                                If GetParentRow(msfgTB, SourceRowtoFill, 8) = GetParentRow(msfgTB, DestinationRow, 8) Then
                                    ' Moving to DestinationRow itself puts the source directly
                                    ' above the destination.
                                    MoveToGivenRow(msfgTB, SourceRowtoFill, "", "", False, DestinationRow)
                                End If
                            End If
                        Case "NEGATE"
                            NegateAcount(msfgTB, SourceRowtoFill, Arguments)
                        Case "ADDARG"
                            ' midstr takes the part of Arguments marked by '#' and '$', and it
                            ' serves as the argument's name.
                            FirstFormal = midstr("MIDSTR(" & Arguments & ",,#,,$,,1")
                            OldArgValue = getArgColVal(FirstFormal, msfgTB.get_TextMatrix(SourceRowtoFill, 21))
                            ' Removes any existing "#name$value|" entry from column 21, ignoring
                            ' case, then appends the new Arguments. For example, with name "B" and
                            ' column 21 "#A$1|#B$2|", it leaves "#A$1|" plus the new text. An
                            ' entry without a trailing pipe is not removed.
                            msfgTB.set_TextMatrix(SourceRowtoFill, 21, Replace(msfgTB.get_TextMatrix(SourceRowtoFill, 21), "#" & FirstFormal & "$" & OldArgValue & "|", "", , , vbTextCompare) & Arguments)

                        Case "CHANGERESNAME"
                            ' The printed name is copied to column 22, and column 27 takes column
                            ' 7 of the matching MsfgMappingRes row, or column 22 when there is no
                            ' match.
                            msfgTB.set_TextMatrix(SourceRowtoFill, 19, Trim(msfgrules.get_TextMatrix(xrow, DestinationIndx))) 'printed row name
                            msfgTB.set_TextMatrix(SourceRowtoFill, 22, msfgTB.get_TextMatrix(SourceRowtoFill, 19))
                            MappingRow = getrownum(msfgTB.get_TextMatrix(SourceRowtoFill, 19), 0, MsfgMappingRes, 1)
                            If MappingRow <> -1 Then
                                msfgTB.set_TextMatrix(SourceRowtoFill, 27, Trim(MsfgMappingRes.get_TextMatrix(MappingRow, 7)))
                            Else
                                msfgTB.set_TextMatrix(SourceRowtoFill, 27, Trim(msfgTB.get_TextMatrix(SourceRowtoFill, 22)))
                            End If
                        Case "SETRESNAMETMP"
                            ' Same as CHANGERESNAME, except that the Destination text is stored
                            ' without trimming.
                            msfgTB.set_TextMatrix(SourceRowtoFill, 19, msfgrules.get_TextMatrix(xrow, DestinationIndx))  'printed row name

                            msfgTB.set_TextMatrix(SourceRowtoFill, 22, msfgTB.get_TextMatrix(SourceRowtoFill, 19))
                            MappingRow = getrownum(msfgTB.get_TextMatrix(SourceRowtoFill, 19), 0, MsfgMappingRes, 1)
                            If MappingRow <> -1 Then
                                msfgTB.set_TextMatrix(SourceRowtoFill, 27, Trim(MsfgMappingRes.get_TextMatrix(MappingRow, 7)))
                            Else
                                msfgTB.set_TextMatrix(SourceRowtoFill, 27, Trim(msfgTB.get_TextMatrix(SourceRowtoFill, 22)))
                            End If

                        Case "CHANGEGROUPTYPE"
                            ' Column 18 is the value that SHIFTASSUBGROUP compares with "N" when
                            ' it chooses how to paste.
                            msfgTB.set_TextMatrix(SourceRowtoFill, 18, UCase(Trim(msfgrules.get_TextMatrix(xrow, DestinationIndx))))
                        Case "DELETECHILDREN"
                            ParentAcoutIndex = msfgTB.get_TextMatrix(SourceRowtoFill, 11)
                            ' deletes every instance of children - what if child is deleted & a new child is added in the AY.
                            ParentRow = SourceRowtoFill + 1
                            ' Removing a row shifts the next row up into ParentRow, so the index
                            ' stays the same and the loop stops at the first row whose column 11
                            ' does not contain the parent index and a dot. InStr matches anywhere
                            ' in the index, not only at its start.
                            Do While ParentRow < msfgTB.Rows AndAlso InStr(1, msfgTB.get_TextMatrix(ParentRow, 11), ParentAcoutIndex & ".") > 0
                                If ParentRow < msfgTB.Rows Then
                                    msfgTB.RemoveItem(ParentRow)
                                Else
                                    Exit Do
                                End If
                            Loop

                    End Select
                End If

            End If

        Next xrow
        Exit Sub
err_:
        msglog(Err.Description & Space(10) & "ApplyVerticalBSPrepareRulesOnTB", False, True)
    End Sub
End Class
