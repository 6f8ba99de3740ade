' Loads a saved data file of fixed-length client_info records into several grids. After the first
' record is read and set aside, each later record is checked for the ENDOFFILE marker, passed
' through fileencrypt, and sent by its window name to one of these grids: a subtable grid in
' MSFGSWB4YRCH, the main MSFGYRCH grid, frmmain.msfgfocus for TRLBAL, or one of the two
' MSFGFRM1B4YRCH grids. Grid Tags carry state across records: an empty subtable Tag makes the next
' record size that grid's columns, and an empty ITR grid Tag makes the next record set the Tag
' instead of adding a row. The file number kept in the module-level openfnumber is closed before
' the new file is opened. Once the marker is found, SubtableMatchedForPY checks the main grid, and
' a failure on any path clears every grid again.
Option Strict Off
Option Explicit On


Imports VB = Microsoft.VisualBasic
Partial Module modFunction

    ''' <summary>
    ''' Loads the prior-year data file into MSFGYRCH, the subtable grids, msfgfocus and the
    ''' MSFGFRM1B4YRCH grids. Returns True only when the ENDOFFILE record is reached and
    ''' SubtableMatchedForPY accepts the subtables. Other outcomes clear the grids and return False,
    ''' except a runtime error, which is logged and returns False but leaves the grids. SubtableErrFound is passed to
    ''' SubtableMatchedForPY and not set here.
    ''' </summary>
    Function store_values_in_grid(ByRef filename As String, ByRef SubtableErrFound As Boolean) As Boolean
        ' Any runtime error from here on jumps to getcerror, where the error is logged and the
        ' file is closed if fnumber is non-zero.
        On Error GoTo getcerror
        ' The record buffer; its length, Len(store), is given to FileOpen as the record length, so
        ' each FileGet reads one whole record into it.
        Dim store As client_info
        Dim fixedheader As String
        Dim headerlist() As String
        Dim maxheadercol As Integer
        Dim index As Integer
        Dim rowcount As Integer
        Dim colindex As Integer
        Dim notavailable As Boolean
        Dim comps As String
        Dim reusestore As client_info
        Dim winprefix As String
        Dim SubtableNbr As Integer
        ' Starts empty, is passed to Get_FRM1GrdIndx_GivenWindowYRCH, and whatever it holds after
        ' that call becomes the subtable grid's Tag when the grid is first sized.
        Dim PrevSeqStr As String = ""
        Dim MoreColStr As String
        Dim PrevLen As Integer
        Dim PrevSeqStart As Integer
        Dim SeqStart, SeqEnd, subcolcount As Integer
        Dim f_number, fnumber As Integer

        ' The grids are emptied before loading so that rows from an earlier file never mix with
        ' this one; the failure block near the end clears the same set, and the two lists must be
        ' kept in step.
        cleargrid(MDIItax.MSFGYRCH)
        cleargrid(frmmain.msfgfocus)
        cleargrid(MDIItax.MSFG_TMP_Forms)
        MDIItax.MSFG_TMP_Forms.Tag = ""

        'Clear forms which are open.
        Unload_Forms_forNewFile()

        'Cleared FRM_1 and FRM3CD grid.
        ClearITRGrid(MDIItax.MSFGFRM1(1))
        ' Both the MSFGFRM1 and the MSFGFRM1B4YRCH pairs are cleared, although only the B4YRCH
        ' pair is filled below.
        ClearITRGrid(MDIItax.MSFGFRM1(2))
        ' The Tags of these two grids decide below whether a FRMITR or FRM3CD record becomes a row
        ' or only sets the Tag.
        ClearITRGrid(MDIItax.MSFGFRM1B4YRCH(1))
        ClearITRGrid(MDIItax.MSFGFRM1B4YRCH(2))

        ''Cleared subtables.
        For index = 1 To MDIItax.MSFGSWB4YRCH.UBound
            ' Every subtable grid from index 1 up to the control array's UBound is cleared, so
            ' each one can be sized again by the first record that reaches it.
            Cleargrid_OthersYrch(MDIItax.MSFGSWB4YRCH(index))
        Next index
        ' When GST_Software is 0, labels 32 and 33 on frmmain are hidden and label 32's text is
        ' blanked; the failure block repeats the same three steps.
        If GST_Software = 0 Then
            frmmain.Label1(32).Visible = False
            frmmain.Label1(32).Text = ""
            frmmain.Label1(33).Visible = False
        End If
        ' openfnumber is set back to -120 once it is closed, and a value of -120 is skipped here,
        ' so a file number left open by other code is closed only once.
        If openfnumber <> -120 Then
            FileClose(openfnumber)
            openfnumber = -120
        End If
        ' FreeFile gives a file number that is not in use, so this file does not clash with any
        ' other open file.
        f_number = FreeFile()
        ' The file is opened read-only in Binary mode, and other processes cannot write to it
        ' while it is open; with no record number given, each FileGet reads the next record at the
        ' current position.
        FileOpen(f_number, filename, OpenMode.Binary, OpenAccess.Read, OpenShare.LockWrite, Len(store))
        ' The error handler closes fnumber and not f_number; it stays non-zero only while the file
        ' is open, because it starts at 0 and is set back to 0 after the normal close.
        fnumber = f_number
        ' The loop runs once, so exactly one record is read and only copied into reusestore; the
        ' main loop therefore starts at the second record.
        For index = 1 To 1
            FileGet(f_number, store)
        Next

        ' The labels are tab-separated and fill indices 0 to 35 in the order the rows below use:
        ' column 18 is labelled "0" to match the "0" those rows write there, and columns 32 and 33
        ' have blank labels.
        fixedheader = "windowname" + Chr(9) + "fieldname" + Chr(9) + "col2" + Chr(9) + "col3" + Chr(9) + "col4" + Chr(9) + "col5" + Chr(9) + "subwindowvalue1" + Chr(9) + "subwindowvalue2" + Chr(9) + "in_dex" + Chr(9) + "display" + Chr(9) + "fieldtype" + Chr(9) + "in_put" + Chr(9) + "output" + Chr(9) + "formula" + Chr(9) + "category" + Chr(9) + "inputvalidation" + Chr(9) + "subwindowformulaflow" + Chr(9) + "subwindow" + Chr(9) + "0" + Chr(9) + "condition" + Chr(9) + "value" + Chr(9) + "formulaflow" + Chr(9) + "rowhide" + Chr(9) + "showoutput" + Chr(9) + "messages" + Chr(9) + "reportcolumnorder" + Chr(9) + "underline" + Chr(9) + "spaces" + Chr(9) + "changedtext" + Chr(9) + "subinmain" + Chr(9) + "reportrowhide" + Chr(9) + "subtomain" + Chr(9) + "" + Chr(9) + "" + Chr(9) + "priority" + Chr(9) + "morecolumns"

        ' reusestore is set to a copy of the record most recently placed in a grid.
        reusestore = store
        ' The header row is appended after any rows cleargrid leaves, and rowcount points at this
        ' new last row.
        MDIItax.MSFGYRCH.Rows = MDIItax.MSFGYRCH.Rows + 1
        rowcount = MDIItax.MSFGYRCH.Rows - 1
        ' Splitting the fixed literal on Chr(9) gives 36 labels, so UBound(headerlist) is 35.
        headerlist = Split(fixedheader, Chr(9))

        ' The empty-string case sets maxheadercol to -1, so the header loop writes nothing; with
        ' the literal above this branch is not taken.
        If fixedheader = "" Then
            maxheadercol = -1
        Else
            maxheadercol = UBound(headerlist)
        End If

        For index = 0 To maxheadercol
            ' Columns 0 to 35 are written without setting Cols, so MSFGYRCH must already have at
            ' least 36 columns; an out-of-range column raises an error that goes to getcerror.
            MDIItax.MSFGYRCH.set_TextMatrix(rowcount, index, headerlist(index))
        Next index
        ' From here on rowcount is scratch: each branch sets it to the row it writes and then sets
        ' it back to 0.
        rowcount = 0
        ' The end marker is compared with the raw record before fileencrypt runs, so it is matched
        ' in the form it has in the file.
        comps = "ENDOFFILE"
        ' Set before the loop; the failure block and the error handler below turn it back to False.
        store_values_in_grid = True
        ' This flag becomes True only when the marker record is read; if EOF comes first it stays
        ' False and the failure block runs.
        notavailable = False

        ' The loop ends either at EOF or at the marker record; only the marker counts as a
        ' complete file.
        Do While Not EOF(f_number)

            ' Each call reads the next fixed-length record; fields are compared below as they are,
            ' with Trim used only where shown.
            FileGet(f_number, store)
            ' The match is exact and case-sensitive, with no Trim, so only a fieldname equal to
            ' "ENDOFFILE" ends the loop.
            If store.fieldname = comps Then
                notavailable = True
                Exit Do
            End If
            ' Every record after the marker check goes through fileencrypt with argument 1 before
            ' any of its fields are used.
            store = fileencrypt(store, 1)

            ' Names outside these eight go to the subtable or main-grid path. Only ADJENRTY is
            ' trimmed before the comparison, so a padded form of any other listed name does not
            ' match it. Of the eight, ADJENRTY, FRM1, FRM1YRCH, FRMITRYRCH and FRM3CDYRCH have
            ' empty branches, so their records are read and dropped.
            If ((UCase(store.windowname)) <> "FRM1") And
(UCase(store.windowname)) <> "TRLBAL" And
UCase(Trim(store.windowname)) <> "ADJENRTY" And
(UCase(store.windowname)) <> "FRM1YRCH" And
(UCase(store.windowname)) <> "FRMITR" And
(UCase(store.windowname)) <> "FRMITRYRCH" And
(UCase(store.windowname)) <> "FRM3CD" And
(UCase(store.windowname)) <> "FRM3CDYRCH" Then

                ''Get Subtable Grid Index for a given window name through grid.

                If Get_FRM1GrdIndx_GivenWindowYRCH(store.windowname, SubtableNbr, False, PrevSeqStr) Then
                    ' An empty Tag means no record has reached this subtable grid yet during this
                    ' load. Its column count is set once, from the number before the first
                    ' backslash in subtomain, and then the Tag is filled so later records skip
                    ' this step.
                    If MDIItax.MSFGSWB4YRCH(SubtableNbr).Tag = "" Then
                        ' Val takes the text before the first backslash in the trimmed subtomain,
                        ' so "7\..." gives 7 and non-numeric text gives 0. With no backslash, the
                        ' length passed to Mid is -1, which raises an error and goes to getcerror.
                        index = Val(Trim(Mid(Trim(store.subtomain), 1, InStr(1, Trim(store.subtomain), "\") - 1)))
                        ''Set columns for the subtable grid which are going to be filled now.
                        If ay_First_part >= 2015 Then
                            ' For years from 2015 on, a value up to 5 gives 35 columns; for
                            ' example, 3 gives 35.
                            If index <= 5 Then
                                MDIItax.MSFGSWB4YRCH(SubtableNbr).Cols = 35
                            Else
                                ' For years from 2015 on, a value above 5 adds one column per unit
                                ' over 5 to 36; for example, 7 gives 36 + 7 - 5 = 38.
                                MDIItax.MSFGSWB4YRCH(SubtableNbr).Cols = 36 + index - 5
                            End If
                        Else
                            ' Before 2015 the count is 35 plus the value minus 3; for example, 4
                            ' gives 36 and 3 gives 35.
                            MDIItax.MSFGSWB4YRCH(SubtableNbr).Cols = 35 + index - 3
                        End If
                        ' If the lookup left PrevSeqStr empty, the Tag stays empty and the next
                        ' record for this grid sizes it again.
                        MDIItax.MSFGSWB4YRCH(SubtableNbr).Tag = PrevSeqStr
                    End If
                    ' MoreColStr holds the backslash-separated extra values for this row;
                    ' PrevSeqStart and PrevLen bound the loop that writes them.
                    PrevSeqStart = 1
                    MoreColStr = Trim(store.morecolumns)
                    PrevLen = Len(MoreColStr)
                    ' Every record sent to a subtable adds exactly one row to that grid.
                    MDIItax.MSFGSWB4YRCH(SubtableNbr).Rows = MDIItax.MSFGSWB4YRCH(SubtableNbr).Rows + 1
                    colindex = 0

                    ' From 2016 on, a grid with more than 35 columns takes mergeflag in column 35,
                    ' so the extra values start at column 36.
                    If ay_First_part >= 2016 And MDIItax.MSFGSWB4YRCH(SubtableNbr).Cols > 35 Then
                        With MDIItax.MSFGSWB4YRCH(SubtableNbr)
                            rowcount = .Rows - 1
                            ' Column 0 holds foldsign and not the window name, because in a
                            ' subtable grid the grid itself identifies the window.
                            .set_TextMatrix(rowcount, 0, store.foldsign)
                            .set_TextMatrix(rowcount, 1, store.fieldname)
                            .set_TextMatrix(rowcount, 2, store.col2)
                            .set_TextMatrix(rowcount, 3, store.col3)
                            .set_TextMatrix(rowcount, 4, store.col4)
                            .set_TextMatrix(rowcount, 5, store.col5)
                            .set_TextMatrix(rowcount, 6, store.subwindowvalue1)
                            .set_TextMatrix(rowcount, 7, store.subwindowvalue2)
                            .set_TextMatrix(rowcount, 8, store.in_dex)
                            .set_TextMatrix(rowcount, 9, store.display)
                            .set_TextMatrix(rowcount, 10, store.fieldtype)
                            .set_TextMatrix(rowcount, 11, store.in_put)
                            .set_TextMatrix(rowcount, 12, store.output)
                            .set_TextMatrix(rowcount, 13, store.formula)
                            .set_TextMatrix(rowcount, 14, store.category)
                            .set_TextMatrix(rowcount, 15, store.inputvalidation)
                            .set_TextMatrix(rowcount, 16, store.subwindowformulaflow)
                            .set_TextMatrix(rowcount, 17, store.subwindow)
                            ' Column 18 is always written as "0", matching the "0" label in the
                            ' header.
                            .set_TextMatrix(rowcount, 18, "0")
                            .set_TextMatrix(rowcount, 19, store.condition)
                            .set_TextMatrix(rowcount, 20, store.value)
                            .set_TextMatrix(rowcount, 21, store.formulaflow)
                            .set_TextMatrix(rowcount, 22, store.rowhide)
                            .set_TextMatrix(rowcount, 23, store.showoutput)
                            .set_TextMatrix(rowcount, 24, store.messages)
                            .set_TextMatrix(rowcount, 25, store.reportcolumnorder)
                            .set_TextMatrix(rowcount, 26, store.underline)
                            .set_TextMatrix(rowcount, 27, store.spaces)
                            .set_TextMatrix(rowcount, 28, store.changedtext)
                            .set_TextMatrix(rowcount, 29, store.subinmain)
                            .set_TextMatrix(rowcount, 30, store.reportrowhide)
                            .set_TextMatrix(rowcount, 31, store.subtomain)
                            .set_TextMatrix(rowcount, 32, "")
                            .set_TextMatrix(rowcount, 33, "")
                            .set_TextMatrix(rowcount, 34, store.priority)
                            ' Column 35 is written only in this branch, which needs Cols above 35;
                            ' the other subtable branches leave it empty.
                            .set_TextMatrix(rowcount, 35, store.mergeflag)
                            ' colindex is the last fixed column; the loop below adds 1 before each
                            ' write, so the first extra value goes to 36.
                            colindex = 35
                            rowcount = 0
                        End With
                    Else
                        ' From 2016 on with exactly 35 columns, there is no room for mergeflag and
                        ' the fixed fields end at column 34.
                        If ay_First_part >= 2016 Then
                            With MDIItax.MSFGSWB4YRCH(SubtableNbr)
                                rowcount = .Rows - 1
                                .set_TextMatrix(rowcount, 0, store.foldsign)
                                .set_TextMatrix(rowcount, 1, store.fieldname)
                                .set_TextMatrix(rowcount, 2, store.col2)
                                .set_TextMatrix(rowcount, 3, store.col3)
                                .set_TextMatrix(rowcount, 4, store.col4)
                                .set_TextMatrix(rowcount, 5, store.col5)
                                .set_TextMatrix(rowcount, 6, store.subwindowvalue1)
                                .set_TextMatrix(rowcount, 7, store.subwindowvalue2)
                                .set_TextMatrix(rowcount, 8, store.in_dex)
                                .set_TextMatrix(rowcount, 9, store.display)
                                .set_TextMatrix(rowcount, 10, store.fieldtype)
                                .set_TextMatrix(rowcount, 11, store.in_put)
                                .set_TextMatrix(rowcount, 12, store.output)
                                .set_TextMatrix(rowcount, 13, store.formula)
                                .set_TextMatrix(rowcount, 14, store.category)
                                .set_TextMatrix(rowcount, 15, store.inputvalidation)
                                .set_TextMatrix(rowcount, 16, store.subwindowformulaflow)
                                .set_TextMatrix(rowcount, 17, store.subwindow)
                                .set_TextMatrix(rowcount, 18, "0")
                                .set_TextMatrix(rowcount, 19, store.condition)
                                .set_TextMatrix(rowcount, 20, store.value)
                                .set_TextMatrix(rowcount, 21, store.formulaflow)
                                .set_TextMatrix(rowcount, 22, store.rowhide)
                                .set_TextMatrix(rowcount, 23, store.showoutput)
                                .set_TextMatrix(rowcount, 24, store.messages)
                                .set_TextMatrix(rowcount, 25, store.reportcolumnorder)
                                .set_TextMatrix(rowcount, 26, store.underline)
                                .set_TextMatrix(rowcount, 27, store.spaces)
                                .set_TextMatrix(rowcount, 28, store.changedtext)
                                .set_TextMatrix(rowcount, 29, store.subinmain)
                                .set_TextMatrix(rowcount, 30, store.reportrowhide)
                                .set_TextMatrix(rowcount, 31, store.subtomain)
                                .set_TextMatrix(rowcount, 32, "")
                                .set_TextMatrix(rowcount, 33, "")
                                .set_TextMatrix(rowcount, 34, store.priority)
                                ' With 35 columns the first extra value would go to column 35, but
                                ' subcolcount (35) is not greater than 35, so no extra values are
                                ' written.
                                colindex = 34
                                rowcount = 0
                            End With
                        Else
                            ' Before 2016 every field is trimmed before it is written, unlike the
                            ' branches above.
                            With MDIItax.MSFGSWB4YRCH(SubtableNbr)
                                rowcount = .Rows - 1
                                ' Column 0 again holds foldsign; priority ends the fixed fields at
                                ' column 34, and mergeflag is not written in this layout.
                                .set_TextMatrix(rowcount, 0, Trim(store.foldsign))
                                .set_TextMatrix(rowcount, 1, Trim(store.fieldname))
                                .set_TextMatrix(rowcount, 2, Trim(store.col2))
                                .set_TextMatrix(rowcount, 3, Trim(store.col3))
                                .set_TextMatrix(rowcount, 4, Trim(store.col4))
                                .set_TextMatrix(rowcount, 5, Trim(store.col5))
                                .set_TextMatrix(rowcount, 6, Trim(store.subwindowvalue1))
                                .set_TextMatrix(rowcount, 7, Trim(store.subwindowvalue2))
                                .set_TextMatrix(rowcount, 8, Trim(store.in_dex))
                                .set_TextMatrix(rowcount, 9, Trim(store.display))
                                .set_TextMatrix(rowcount, 10, Trim(store.fieldtype))
                                .set_TextMatrix(rowcount, 11, Trim(store.in_put))
                                .set_TextMatrix(rowcount, 12, Trim(store.output))
                                .set_TextMatrix(rowcount, 13, Trim(store.formula))
                                .set_TextMatrix(rowcount, 14, Trim(store.category))
                                .set_TextMatrix(rowcount, 15, Trim(store.inputvalidation))
                                .set_TextMatrix(rowcount, 16, Trim(store.subwindowformulaflow))
                                .set_TextMatrix(rowcount, 17, Trim(store.subwindow))
                                .set_TextMatrix(rowcount, 18, "0")
                                .set_TextMatrix(rowcount, 19, Trim(store.condition))
                                .set_TextMatrix(rowcount, 20, Trim(store.value))
                                .set_TextMatrix(rowcount, 21, Trim(store.formulaflow))
                                .set_TextMatrix(rowcount, 22, Trim(store.rowhide))
                                .set_TextMatrix(rowcount, 23, Trim(store.showoutput))
                                .set_TextMatrix(rowcount, 24, Trim(store.messages))
                                .set_TextMatrix(rowcount, 25, Trim(store.reportcolumnorder))
                                .set_TextMatrix(rowcount, 26, Trim(store.underline))
                                .set_TextMatrix(rowcount, 27, Trim(store.spaces))
                                .set_TextMatrix(rowcount, 28, Trim(store.changedtext))
                                .set_TextMatrix(rowcount, 29, Trim(store.subinmain))
                                .set_TextMatrix(rowcount, 30, Trim(store.reportrowhide))
                                .set_TextMatrix(rowcount, 31, Trim(store.subtomain))
                                .set_TextMatrix(rowcount, 32, "")
                                .set_TextMatrix(rowcount, 33, "")
                                .set_TextMatrix(rowcount, 34, Trim(store.priority))
                                colindex = 34
                                ' When the grid is wider than 35 columns, column 35 is left empty
                                ' and the extra values start at 36, just as in the 2016 layout,
                                ' where mergeflag fills 35.
                                If .Cols > 35 Then
                                    colindex = 35
                                End If
                                rowcount = 0
                            End With
                        End If
                    End If
                    ' subcolcount caps the extra-value writes at the grid's width; any value that
                    ' would fall past the last column is dropped.
                    subcolcount = MDIItax.MSFGSWB4YRCH(SubtableNbr).Cols
                    ' rowcount is read again from the grid because every branch above set it back
                    ' to 0.
                    rowcount = MDIItax.MSFGSWB4YRCH(SubtableNbr).Rows - 1
                    ' The loop reads values that follow backslashes. For "\a\b", the first pass
                    ' finds the backslash at 1 and the next at 3 and writes "a"; then index
                    ' becomes 2, Next makes it 3, and the second pass writes "b" up to the end.
                    ' Text before the first backslash is never written. A string with no backslash
                    ' is written whole as one value, and an empty string skips the loop.
                    For index = PrevSeqStart To PrevLen
                        SeqStart = InStr(index, MoreColStr, "\") + 1
                        SeqEnd = InStr(SeqStart, MoreColStr, "\")
                        ' A zero from InStr means this is the last value, so SeqEnd is moved one
                        ' past the end and Mid takes the rest of the string.
                        If SeqEnd = 0 Then
                            SeqEnd = PrevLen + 1
                        End If
                        ''First column will be sr.No. So fill another values from 2nd column.
                        colindex = colindex + 1
                        ' Each value goes one column to the right of the last; the loop stops at
                        ' the first value that would not fit.
                        If subcolcount > colindex Then
                            MDIItax.MSFGSWB4YRCH(SubtableNbr).set_TextMatrix(rowcount, colindex, Trim(Mid(MoreColStr, SeqStart, SeqEnd - SeqStart)))
                            If SeqEnd = 0 Then
                                Exit For
                            End If
                            ' Setting index to SeqEnd - 1 makes Next move it onto the backslash at
                            ' SeqEnd, so the next pass starts its search on that backslash.
                            PrevSeqStart = SeqEnd - 1
                            index = PrevSeqStart
                        Else
                            Exit For
                        End If
                    Next
                    ' Both values are set back to 0 so that no later branch uses this grid's width
                    ' or row.
                    subcolcount = 0
                    rowcount = 0
                    ' reusestore is refreshed after every record written to a subtable grid.
                    reusestore = store
                Else

                    ' The lookup found no subtable for this window. These three names are dropped
                    ' before a row is added; the surrounding commas make only whole names match,
                    ' and vbTextCompare ignores case, so "wtx_yrch" is skipped but "WTX_YRCH2" is
                    ' not.
                    If InStr(1, ",WTX_YRCH,92E_YRCH,GST_YRCH,", "," & store.windowname & ",", vbTextCompare) > 0 Then
                        GoTo SetNext
                    End If
                    ' The first three letters, uppercased, decide whether foldsign is kept in
                    ' column 32; for example, "GSTR1" gives "GST".
                    winprefix = UCase(Mid(store.windowname, 1, 3))
                    ' The row is added before the layout is chosen, so all four branches below
                    ' write to the new last row.
                    MDIItax.MSFGYRCH.Rows = MDIItax.MSFGYRCH.Rows + 1
                    ' The two groups differ only in column 32: FBR, WTX, 92E and GST rows keep
                    ' foldsign there, while all other windows leave it blank and do not store
                    ' foldsign at all.
                    If winprefix <> "FBR" And winprefix <> "WTX" And winprefix <> "92E" And winprefix <> "GST" Then
                        ' From 2016 on, fields are stored untrimmed in 37 columns, with mergeflag
                        ' at 35 and morecolumns at 36; earlier years trim every field and end with
                        ' morecolumns at 35.
                        If ay_First_part >= 2016 Then
                            With MDIItax.MSFGYRCH
                                rowcount = .Rows - 1
                                ' Unlike subtable rows, main-grid rows keep the window name in
                                ' column 0, so later code can tell rows from different windows
                                ' apart.
                                .set_TextMatrix(rowcount, 0, store.windowname)
                                .set_TextMatrix(rowcount, 1, store.fieldname)
                                .set_TextMatrix(rowcount, 2, store.col2)
                                .set_TextMatrix(rowcount, 3, store.col3)
                                .set_TextMatrix(rowcount, 4, store.col4)
                                .set_TextMatrix(rowcount, 5, store.col5)
                                .set_TextMatrix(rowcount, 6, store.subwindowvalue1)
                                .set_TextMatrix(rowcount, 7, store.subwindowvalue2)
                                .set_TextMatrix(rowcount, 8, store.in_dex)
                                .set_TextMatrix(rowcount, 9, store.display)
                                .set_TextMatrix(rowcount, 10, store.fieldtype)
                                .set_TextMatrix(rowcount, 11, store.in_put)
                                .set_TextMatrix(rowcount, 12, store.output)
                                .set_TextMatrix(rowcount, 13, store.formula)
                                .set_TextMatrix(rowcount, 14, store.category)
                                .set_TextMatrix(rowcount, 15, store.inputvalidation)
                                .set_TextMatrix(rowcount, 16, store.subwindowformulaflow)
                                .set_TextMatrix(rowcount, 17, store.subwindow)
                                .set_TextMatrix(rowcount, 18, "0")
                                .set_TextMatrix(rowcount, 19, store.condition)
                                .set_TextMatrix(rowcount, 20, store.value)
                                .set_TextMatrix(rowcount, 21, store.formulaflow)
                                .set_TextMatrix(rowcount, 22, store.rowhide)
                                .set_TextMatrix(rowcount, 23, store.showoutput)
                                .set_TextMatrix(rowcount, 24, store.messages)
                                .set_TextMatrix(rowcount, 25, store.reportcolumnorder)
                                .set_TextMatrix(rowcount, 26, store.underline)
                                .set_TextMatrix(rowcount, 27, store.spaces)
                                .set_TextMatrix(rowcount, 28, store.changedtext)
                                .set_TextMatrix(rowcount, 29, store.subinmain)
                                .set_TextMatrix(rowcount, 30, store.reportrowhide)
                                .set_TextMatrix(rowcount, 31, store.subtomain)
                                .set_TextMatrix(rowcount, 32, "")
                                .set_TextMatrix(rowcount, 33, "")
                                .set_TextMatrix(rowcount, 34, store.priority)
                                .set_TextMatrix(rowcount, 35, store.mergeflag)
                                ' Column 36 is written only by the 2016 branches, so for those
                                ' years MSFGYRCH needs at least 37 columns.
                                .set_TextMatrix(rowcount, 36, store.morecolumns)
                                rowcount = 0
                            End With
                        Else
                            With MDIItax.MSFGYRCH
                                rowcount = .Rows - 1
                                ' Before 2016 there is no mergeflag column, and the raw
                                ' morecolumns text goes in column 35, not split into separate
                                ' columns.
                                .set_TextMatrix(rowcount, 0, Trim(store.windowname))
                                .set_TextMatrix(rowcount, 1, Trim(store.fieldname))
                                .set_TextMatrix(rowcount, 2, Trim(store.col2))
                                .set_TextMatrix(rowcount, 3, Trim(store.col3))
                                .set_TextMatrix(rowcount, 4, Trim(store.col4))
                                .set_TextMatrix(rowcount, 5, Trim(store.col5))
                                .set_TextMatrix(rowcount, 6, Trim(store.subwindowvalue1))
                                .set_TextMatrix(rowcount, 7, Trim(store.subwindowvalue2))
                                .set_TextMatrix(rowcount, 8, Trim(store.in_dex))
                                .set_TextMatrix(rowcount, 9, Trim(store.display))
                                .set_TextMatrix(rowcount, 10, Trim(store.fieldtype))
                                .set_TextMatrix(rowcount, 11, Trim(store.in_put))
                                .set_TextMatrix(rowcount, 12, Trim(store.output))
                                .set_TextMatrix(rowcount, 13, Trim(store.formula))
                                .set_TextMatrix(rowcount, 14, Trim(store.category))
                                .set_TextMatrix(rowcount, 15, Trim(store.inputvalidation))
                                .set_TextMatrix(rowcount, 16, Trim(store.subwindowformulaflow))
                                .set_TextMatrix(rowcount, 17, Trim(store.subwindow))
                                .set_TextMatrix(rowcount, 18, "0")
                                .set_TextMatrix(rowcount, 19, Trim(store.condition))
                                .set_TextMatrix(rowcount, 20, Trim(store.value))
                                .set_TextMatrix(rowcount, 21, Trim(store.formulaflow))
                                .set_TextMatrix(rowcount, 22, Trim(store.rowhide))
                                .set_TextMatrix(rowcount, 23, Trim(store.showoutput))
                                .set_TextMatrix(rowcount, 24, Trim(store.messages))
                                .set_TextMatrix(rowcount, 25, Trim(store.reportcolumnorder))
                                .set_TextMatrix(rowcount, 26, Trim(store.underline))
                                .set_TextMatrix(rowcount, 27, Trim(store.spaces))
                                .set_TextMatrix(rowcount, 28, Trim(store.changedtext))
                                .set_TextMatrix(rowcount, 29, Trim(store.subinmain))
                                .set_TextMatrix(rowcount, 30, Trim(store.reportrowhide))
                                .set_TextMatrix(rowcount, 31, Trim(store.subtomain))
                                .set_TextMatrix(rowcount, 32, "")
                                .set_TextMatrix(rowcount, 33, "")
                                .set_TextMatrix(rowcount, 34, Trim(store.priority))
                                ' morecolumns stays a single backslash-separated string in the
                                ' main grid; only subtable rows split it into columns.
                                .set_TextMatrix(rowcount, 35, Trim(store.morecolumns))
                                rowcount = 0
                            End With
                        End If
                    Else
                        ' Same year split as the other group, with foldsign added in column 32.
                        If ay_First_part >= 2016 Then
                            With MDIItax.MSFGYRCH
                                rowcount = .Rows - 1
                                .set_TextMatrix(rowcount, 0, store.windowname)
                                .set_TextMatrix(rowcount, 1, store.fieldname)
                                .set_TextMatrix(rowcount, 2, store.col2)
                                .set_TextMatrix(rowcount, 3, store.col3)
                                .set_TextMatrix(rowcount, 4, store.col4)
                                .set_TextMatrix(rowcount, 5, store.col5)
                                .set_TextMatrix(rowcount, 6, store.subwindowvalue1)
                                .set_TextMatrix(rowcount, 7, store.subwindowvalue2)
                                .set_TextMatrix(rowcount, 8, store.in_dex)
                                .set_TextMatrix(rowcount, 9, store.display)
                                .set_TextMatrix(rowcount, 10, store.fieldtype)
                                .set_TextMatrix(rowcount, 11, store.in_put)
                                .set_TextMatrix(rowcount, 12, store.output)
                                .set_TextMatrix(rowcount, 13, store.formula)
                                .set_TextMatrix(rowcount, 14, store.category)
                                .set_TextMatrix(rowcount, 15, store.inputvalidation)
                                .set_TextMatrix(rowcount, 16, store.subwindowformulaflow)
                                .set_TextMatrix(rowcount, 17, store.subwindow)
                                .set_TextMatrix(rowcount, 18, "0")
                                .set_TextMatrix(rowcount, 19, store.condition)
                                .set_TextMatrix(rowcount, 20, store.value)
                                .set_TextMatrix(rowcount, 21, store.formulaflow)
                                .set_TextMatrix(rowcount, 22, store.rowhide)
                                .set_TextMatrix(rowcount, 23, store.showoutput)
                                .set_TextMatrix(rowcount, 24, store.messages)
                                .set_TextMatrix(rowcount, 25, store.reportcolumnorder)
                                .set_TextMatrix(rowcount, 26, store.underline)
                                .set_TextMatrix(rowcount, 27, store.spaces)
                                .set_TextMatrix(rowcount, 28, store.changedtext)
                                .set_TextMatrix(rowcount, 29, store.subinmain)
                                .set_TextMatrix(rowcount, 30, store.reportrowhide)
                                .set_TextMatrix(rowcount, 31, store.subtomain)
                                ' foldsign takes column 32 only for the FBR, WTX, 92E and GST
                                ' prefixes.
                                .set_TextMatrix(rowcount, 32, store.foldsign)
                                .set_TextMatrix(rowcount, 33, "")
                                .set_TextMatrix(rowcount, 34, store.priority)
                                .set_TextMatrix(rowcount, 35, store.mergeflag)
                                .set_TextMatrix(rowcount, 36, store.morecolumns)
                                rowcount = 0
                            End With
                        Else
                            With MDIItax.MSFGYRCH
                                rowcount = .Rows - 1
                                .set_TextMatrix(rowcount, 0, Trim(store.windowname))
                                .set_TextMatrix(rowcount, 1, Trim(store.fieldname))
                                .set_TextMatrix(rowcount, 2, Trim(store.col2))
                                .set_TextMatrix(rowcount, 3, Trim(store.col3))
                                .set_TextMatrix(rowcount, 4, Trim(store.col4))
                                .set_TextMatrix(rowcount, 5, Trim(store.col5))
                                .set_TextMatrix(rowcount, 6, Trim(store.subwindowvalue1))
                                .set_TextMatrix(rowcount, 7, Trim(store.subwindowvalue2))
                                .set_TextMatrix(rowcount, 8, Trim(store.in_dex))
                                .set_TextMatrix(rowcount, 9, Trim(store.display))
                                .set_TextMatrix(rowcount, 10, Trim(store.fieldtype))
                                .set_TextMatrix(rowcount, 11, Trim(store.in_put))
                                .set_TextMatrix(rowcount, 12, Trim(store.output))
                                .set_TextMatrix(rowcount, 13, Trim(store.formula))
                                .set_TextMatrix(rowcount, 14, Trim(store.category))
                                .set_TextMatrix(rowcount, 15, Trim(store.inputvalidation))
                                .set_TextMatrix(rowcount, 16, Trim(store.subwindowformulaflow))
                                .set_TextMatrix(rowcount, 17, Trim(store.subwindow))
                                .set_TextMatrix(rowcount, 18, "0")
                                .set_TextMatrix(rowcount, 19, Trim(store.condition))
                                .set_TextMatrix(rowcount, 20, Trim(store.value))
                                .set_TextMatrix(rowcount, 21, Trim(store.formulaflow))
                                .set_TextMatrix(rowcount, 22, Trim(store.rowhide))
                                .set_TextMatrix(rowcount, 23, Trim(store.showoutput))
                                .set_TextMatrix(rowcount, 24, Trim(store.messages))
                                .set_TextMatrix(rowcount, 25, Trim(store.reportcolumnorder))
                                .set_TextMatrix(rowcount, 26, Trim(store.underline))
                                .set_TextMatrix(rowcount, 27, Trim(store.spaces))
                                .set_TextMatrix(rowcount, 28, Trim(store.changedtext))
                                .set_TextMatrix(rowcount, 29, Trim(store.subinmain))
                                .set_TextMatrix(rowcount, 30, Trim(store.reportrowhide))
                                .set_TextMatrix(rowcount, 31, Trim(store.subtomain))
                                ' The trimmed foldsign fills column 32 in the pre-2016 layout as
                                ' well.
                                .set_TextMatrix(rowcount, 32, Trim(store.foldsign))
                                .set_TextMatrix(rowcount, 33, "")
                                .set_TextMatrix(rowcount, 34, Trim(store.priority))
                                .set_TextMatrix(rowcount, 35, Trim(store.morecolumns))
                                rowcount = 0
                            End With
                        End If
                    End If
                    ' Records skipped by GoTo SetNext do not reach this line, so reusestore keeps
                    ' the last record actually written.
                    reusestore = store
' The three skipped names land here with no row added, since the jump comes before Rows is
' increased.
SetNext:
                End If
            Else
                ' TRLBAL records go to msfgfocus whatever the year. Each field moves one column
                ' right to make room for the trimmed window name in column 0 and foldsign in
                ' column 1, and there is no "0" column.
                If UCase(store.windowname) = "TRLBAL" Then
                    With frmmain.msfgfocus
                        .Rows = .Rows + 1
                        rowcount = .Rows - 1
                        ' Only the window name is trimmed; all other TRLBAL fields are stored as
                        ' read.
                        .set_TextMatrix(rowcount, 0, Trim(store.windowname))
                        .set_TextMatrix(rowcount, 1, store.foldsign)
                        .set_TextMatrix(rowcount, 2, store.fieldname)
                        .set_TextMatrix(rowcount, 3, store.col2)
                        .set_TextMatrix(rowcount, 4, store.col3)
                        .set_TextMatrix(rowcount, 5, store.col4)
                        .set_TextMatrix(rowcount, 6, store.col5)
                        .set_TextMatrix(rowcount, 7, store.subwindowvalue1)
                        .set_TextMatrix(rowcount, 8, store.subwindowvalue2)
                        .set_TextMatrix(rowcount, 9, store.in_dex)
                        .set_TextMatrix(rowcount, 10, store.display)
                        .set_TextMatrix(rowcount, 11, store.fieldtype)
                        .set_TextMatrix(rowcount, 12, store.in_put)
                        .set_TextMatrix(rowcount, 13, store.output)
                        .set_TextMatrix(rowcount, 14, store.formula)
                        .set_TextMatrix(rowcount, 15, store.category)
                        .set_TextMatrix(rowcount, 16, store.inputvalidation)
                        .set_TextMatrix(rowcount, 17, store.subwindowformulaflow)
                        .set_TextMatrix(rowcount, 18, store.subwindow)
                        .set_TextMatrix(rowcount, 19, store.condition)
                        .set_TextMatrix(rowcount, 20, store.value)
                        .set_TextMatrix(rowcount, 21, store.formulaflow)
                        .set_TextMatrix(rowcount, 22, store.rowhide)
                        .set_TextMatrix(rowcount, 23, store.showoutput)
                        .set_TextMatrix(rowcount, 24, store.messages)
                        .set_TextMatrix(rowcount, 25, store.reportcolumnorder)
                        .set_TextMatrix(rowcount, 26, store.underline)
                        .set_TextMatrix(rowcount, 27, store.spaces)
                        .set_TextMatrix(rowcount, 28, store.changedtext)
                        .set_TextMatrix(rowcount, 29, store.subinmain)
                        .set_TextMatrix(rowcount, 30, store.reportrowhide)
                        .set_TextMatrix(rowcount, 31, store.subtomain)
                        ' The tail order here is morecolumns at 32, mergeflag at 33 and priority
                        ' at 34, unlike the main grid.
                        .set_TextMatrix(rowcount, 32, store.morecolumns)
                        .set_TextMatrix(rowcount, 33, store.mergeflag)
                        .set_TextMatrix(rowcount, 34, store.priority)
                        rowcount = 0
                    End With
                    reusestore = store
                ElseIf UCase(Trim(store.windowname)) = "ADJENRTY" Then
                    'This window is Balance- PL Obj of AY 09-10.
                ElseIf UCase(Trim(store.windowname)) = "FRM1" Then
                ElseIf UCase(Trim(store.windowname)) = "FRMITR" Then
                    ''FRMITR grid.
                    If MDIItax.MSFGFRM1B4YRCH(1).Tag <> "" Then
                        reusestore = store
                        ' Once the Tag is set, each FRMITR record adds a row: foldsign at 0,
                        ' column 18 blank, and the same tail order as msfgfocus (morecolumns,
                        ' mergeflag, priority at 32 to 34).
                        With MDIItax.MSFGFRM1B4YRCH(1)
                            .Rows = .Rows + 1
                            rowcount = .Rows - 1
                            .set_TextMatrix(rowcount, 0, store.foldsign)
                            .set_TextMatrix(rowcount, 1, store.fieldname)
                            .set_TextMatrix(rowcount, 2, store.col2)
                            .set_TextMatrix(rowcount, 3, store.col3)
                            .set_TextMatrix(rowcount, 4, store.col4)
                            .set_TextMatrix(rowcount, 5, store.col5)
                            .set_TextMatrix(rowcount, 6, store.subwindowvalue1)
                            .set_TextMatrix(rowcount, 7, store.subwindowvalue2)
                            .set_TextMatrix(rowcount, 8, store.in_dex)
                            .set_TextMatrix(rowcount, 9, store.display)
                            .set_TextMatrix(rowcount, 10, store.fieldtype)
                            .set_TextMatrix(rowcount, 11, store.in_put)
                            .set_TextMatrix(rowcount, 12, store.output)
                            .set_TextMatrix(rowcount, 13, store.formula)
                            .set_TextMatrix(rowcount, 14, store.category)
                            .set_TextMatrix(rowcount, 15, store.inputvalidation)
                            .set_TextMatrix(rowcount, 16, store.subwindowformulaflow)
                            .set_TextMatrix(rowcount, 17, store.subwindow)
                            ' Column 18 is written blank here, where the subtable and main grids
                            ' write "0".
                            .set_TextMatrix(rowcount, 18, "")
                            .set_TextMatrix(rowcount, 19, store.condition)
                            .set_TextMatrix(rowcount, 20, store.value)
                            .set_TextMatrix(rowcount, 21, store.formulaflow)
                            .set_TextMatrix(rowcount, 22, store.rowhide)
                            .set_TextMatrix(rowcount, 23, store.showoutput)
                            .set_TextMatrix(rowcount, 24, store.messages)
                            .set_TextMatrix(rowcount, 25, store.reportcolumnorder)
                            .set_TextMatrix(rowcount, 26, store.underline)
                            .set_TextMatrix(rowcount, 27, store.spaces)
                            .set_TextMatrix(rowcount, 28, store.changedtext)
                            .set_TextMatrix(rowcount, 29, store.subinmain)
                            .set_TextMatrix(rowcount, 30, store.reportrowhide)
                            .set_TextMatrix(rowcount, 31, store.subtomain)
                            .set_TextMatrix(rowcount, 32, store.morecolumns)
                            .set_TextMatrix(rowcount, 33, store.mergeflag)
                            .set_TextMatrix(rowcount, 34, store.priority)
                            ' rowcount goes back to 0 like every other branch; the next write
                            ' reads the row number from the grid again.
                            rowcount = 0
                        End With
                    Else
                        ' While the Tag is empty, a FRMITR record sets the Tag from
                        ' GetChangedITR_1617To1718 and adds no row. A blank fieldname, or an empty
                        ' result, leaves the Tag empty, so the next FRMITR record is tried again.
                        If Trim(store.fieldname) <> "" Then
                            MDIItax.MSFGFRM1B4YRCH(1).Tag = GetChangedITR_1617To1718(store.fieldname, 0)
                        End If
                    End If
                ElseIf UCase(Trim(store.windowname)) = "FRM3CD" Then
                    ' FRM3CD follows the same pattern as FRMITR: while the Tag is empty, the
                    ' record only sets it; after that, each record adds a row in the same column
                    ' layout.
                    If MDIItax.MSFGFRM1B4YRCH(2).Tag <> "" Then
                        reusestore = store
                        With MDIItax.MSFGFRM1B4YRCH(2)
                            .Rows = .Rows + 1
                            rowcount = .Rows - 1
                            .set_TextMatrix(rowcount, 0, store.foldsign)
                            .set_TextMatrix(rowcount, 1, store.fieldname)
                            .set_TextMatrix(rowcount, 2, store.col2)
                            .set_TextMatrix(rowcount, 3, store.col3)
                            .set_TextMatrix(rowcount, 4, store.col4)
                            .set_TextMatrix(rowcount, 5, store.col5)
                            .set_TextMatrix(rowcount, 6, store.subwindowvalue1)
                            .set_TextMatrix(rowcount, 7, store.subwindowvalue2)
                            .set_TextMatrix(rowcount, 8, store.in_dex)
                            .set_TextMatrix(rowcount, 9, store.display)
                            .set_TextMatrix(rowcount, 10, store.fieldtype)
                            .set_TextMatrix(rowcount, 11, store.in_put)
                            .set_TextMatrix(rowcount, 12, store.output)
                            .set_TextMatrix(rowcount, 13, store.formula)
                            .set_TextMatrix(rowcount, 14, store.category)
                            .set_TextMatrix(rowcount, 15, store.inputvalidation)
                            .set_TextMatrix(rowcount, 16, store.subwindowformulaflow)
                            .set_TextMatrix(rowcount, 17, store.subwindow)
                            ' Column 18 is left blank, as in the FRMITR grid.
                            .set_TextMatrix(rowcount, 18, "")
                            .set_TextMatrix(rowcount, 19, store.condition)
                            .set_TextMatrix(rowcount, 20, store.value)
                            .set_TextMatrix(rowcount, 21, store.formulaflow)
                            .set_TextMatrix(rowcount, 22, store.rowhide)
                            .set_TextMatrix(rowcount, 23, store.showoutput)
                            .set_TextMatrix(rowcount, 24, store.messages)
                            .set_TextMatrix(rowcount, 25, store.reportcolumnorder)
                            .set_TextMatrix(rowcount, 26, store.underline)
                            .set_TextMatrix(rowcount, 27, store.spaces)
                            .set_TextMatrix(rowcount, 28, store.changedtext)
                            .set_TextMatrix(rowcount, 29, store.subinmain)
                            .set_TextMatrix(rowcount, 30, store.reportrowhide)
                            .set_TextMatrix(rowcount, 31, store.subtomain)
                            .set_TextMatrix(rowcount, 32, store.morecolumns)
                            .set_TextMatrix(rowcount, 33, store.mergeflag)
                            .set_TextMatrix(rowcount, 34, store.priority)
                            rowcount = 0
                        End With

                    Else
                        ' Here the raw fieldname is used as the Tag, with no blank check and no
                        ' conversion; an empty fieldname leaves the Tag empty for the next FRM3CD
                        ' record.
                        MDIItax.MSFGFRM1B4YRCH(2).Tag = store.fieldname
                    End If
                ElseIf UCase(store.windowname) = "FRM1YRCH" Or UCase(store.windowname) = "FRMITRYRCH" Or UCase(store.windowname) = "FRM3CDYRCH" Then
                Else
                End If
            End If
        Loop
        ' Normal close; fnumber is then set to 0 so the error handler does not try to close the
        ' same number again.
        FileClose(f_number)
        fnumber = 0

        ''Get the subtable CANNOT be null.
        If notavailable Then
            ' Runs only when the marker was found. SubtableMatchedForPY checks the filled main
            ' grid; a False result jumps to the shared clearing code below.
            If SubtableMatchedForPY(MDIItax.MSFGYRCH, SubtableErrFound) = False Then
                GoTo setunloadfalse
            End If

        Else
' Reached when EOF came before the marker, or through the GoTo above when the subtable check
' fails; both paths share this cleanup.
setunloadfalse:
            ' The return value is set to False first, and then every grid filled above is cleared,
            ' so no partial data from this file stays behind.
            store_values_in_grid = False
            cleargrid(MDIItax.MSFGYRCH)
            cleargrid(frmmain.msfgfocus)
            cleargrid(MDIItax.MSFG_TMP_Forms)
            ' Clearing MSFG_TMP_Forms alone would keep its Tag, so the Tag is blanked on its own
            ' line, as at the start.
            MDIItax.MSFG_TMP_Forms.Tag = ""

            ''Cleared FRM_1 and FRM3CD grid.
            ClearITRGrid(MDIItax.MSFGFRM1(1))
            ClearITRGrid(MDIItax.MSFGFRM1(2))
            ClearITRGrid(MDIItax.MSFGFRM1B4YRCH(1))
            ClearITRGrid(MDIItax.MSFGFRM1B4YRCH(2))

            ''Cleared subtables.
            For index = 1 To MDIItax.MSFGSWB4YRCH.UBound
                ' The subtable grids are cleared the same way as at the start, so the first record
                ' of the next load sizes each one again.
                Cleargrid_OthersYrch(MDIItax.MSFGSWB4YRCH(index))
            Next index
            ' The GST label reset is repeated so the labels match the emptied grids.
            If GST_Software = 0 Then
                frmmain.Label1(32).Visible = False
                frmmain.Label1(32).Text = ""
                frmmain.Label1(33).Visible = False
            End If
            ' Leaves here, so the success exit below is never reached after a failure.
            Exit Function

        End If
        ' Success exit; the file is already closed and the return value is still the True set
        ' before the loop.
        Exit Function

' Error handler; it does not clear grids, so rows written before the error remain.
getcerror:
        ' The log entry is the error text, ten spaces and the function name, passed to msglog with
        ' False and True.
        Call msglog(Err.Description & Space(10) & "store_values_in_grid", False, True)
        store_values_in_grid = False
        ' fnumber is non-zero only between FileOpen and the normal close, so an error before the
        ' open, or after the close, does not close a file number here.
        If fnumber <> 0 Then
            FileClose(fnumber)
        End If
        ' The file number is not reset after this close; the function returns False straight away.
        Exit Function
    End Function

End Module
