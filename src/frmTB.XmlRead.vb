' Fills display grids from exported tag text, using a profile held in MsfgXmlRead. Each profile
' row gives a name (column 0), a backslash-separated tag path (column 2), a level (column 4), a
' target grid name (column 5), a marker (column 6) and an occurrence flag (column 8).
' Loadxmlcolumn has to run first, because it appends two columns to the profile and records, for
' each row, the output column index that xmltogrid later reads from the profile's last column.
' xmlread finds the profile block for a name, fetches the text through TlyRead and passes it to
' xmltogrid. xmltogrid splits the text into records at the repeating tag and writes one grid row
' per record. All three routines log runtime errors through msglog instead of raising them.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports System.xml

Partial Friend Class frmTB
    Inherits System.Windows.Forms.Form

    '*******************************************************************************************************************
    Private Function xmlread(ByVal str_name As String, Optional ByRef reservedname_col As Integer = 0, Optional ByRef namecol As Integer = 0, Optional ByRef strArg As String = "") As String
        ' The result is "" when no block matches or the grid was filled. A bracketed message comes
        ' back only when TlyRead's text carries the error marker, and a runtime error is logged
        ' with "" returned.
        On Error GoTo errHandler
        'this function is searching for xml column to fetch the table name on which it can run ex.
        '1. Ledger name is not passed in Bitwise formulae as argument
        '2. Maincondition is appplied on ledger name entered in ARG column
        'this function mainly used for data filtration
        Dim str_id As String
        ' str_lvl_starrow and str_lvl_lastrow bound the run of consecutive profile rows whose
        ' column 0 equals str_name, compared trimmed and case-insensitively.
        Dim i, j As Integer, str_lvl_starrow, str_lvl_lastrow As Integer
        Dim Flag As Integer, flag_atagsearch As Integer
        Dim Checkcol As Integer
        Dim str_arrname As String
        xmlread = ""
        str_id = ""
        Dim FndGName As String
        FndGName = ""
        ' Only the first matching block is processed, because the Exit For after the xmltogrid
        ' call leaves this loop.
        For j = 1 To MsfgXmlRead.Rows - 1
            IncrmtProgressBar(pb1, 1, Nothing)
            If UCase(Trim(MsfgXmlRead.get_TextMatrix(j, 0))) = UCase(Trim(str_name)) Then
                str_lvl_starrow = j
                str_lvl_lastrow = MsfgXmlRead.Rows - 1
                ' If the block runs to the end of the profile, str_lvl_lastrow keeps the last grid
                ' row set just above.
                For i = str_lvl_starrow + 1 To MsfgXmlRead.Rows - 1
                    If UCase(Trim(MsfgXmlRead.get_TextMatrix(i, 0))) <> UCase(Trim(str_name)) Then
                        str_lvl_lastrow = i - 1
                        Exit For
                    End If
                    IncrmtProgressBar(pb1, 1, Nothing)
                Next
                ' The first row from the block start whose column 8 contains UNBOUNDED supplies
                ' str_id, the tag xmltogrid splits records on. If no such row exists, str_id stays
                ' "" and the start stays at j.
                For i = str_lvl_starrow To MsfgXmlRead.Rows - 1
                    If InStr(1, UCase(Trim(MsfgXmlRead.get_TextMatrix(i, 8))), "UNBOUNDED") > 0 Then
                        str_id = Trim(MsfgXmlRead.get_TextMatrix(i, 2))
                        ' A "Y" in column 6 means the repeating row is itself a data column, so
                        ' the data range starts on it rather than on the row after.
                        If UCase(Trim(MsfgXmlRead.get_TextMatrix(i, 6))) = "Y" Then
                            str_lvl_starrow = i
                        Else
                            str_lvl_starrow = i + 1
                        End If

                        Exit For
                    End If
                    IncrmtProgressBar(pb1, 1, Nothing)
                Next
                'This loop run for all the columns in xml profile
                Checkcol = InStr(1, MsfgXmlRead.get_TextMatrix(j, 5), "#")
                If Checkcol = 0 Then
                    Flag = 0
                    str_arrname = TlyRead(str_name, reservedname_col, namecol, strArg)
                    If InStr(1, Trim(str_arrname), "#±ERROR±#") > 0 Then
                        ' The text after the marker is returned in brackets; for example
                        ' "x#±ERROR±#timeout" yields "(timeout)".
                        Return "(" & Mid(Trim(str_arrname), InStr(1, str_arrname, "#±ERROR±#") + Len("#±ERROR±#")) & ")"
                    End If
                    flag_atagsearch = 1
                    ' Only one argument name is used, in the order GrpName, LedName, StkName.
                    ' xmltogrid writes its value into column Checkcol of the header and data rows.
                    If InStr(1, strArg, "GrpName", VB.CompareMethod.Text) > 0 Then
                        FndGName = getArgColVal("GrpName", strArg)
                    ElseIf InStr(1, strArg, "LedName", VB.CompareMethod.Text) > 0 Then
                        FndGName = getArgColVal("LedName", strArg)
                    ElseIf InStr(1, strArg, "StkName", VB.CompareMethod.Text) > 0 Then
                        FndGName = getArgColVal("StkName", strArg)
                    End If
                    ' find_xmlColNum receives the original str_name before any StkType value
                    ' replaces it. str_name is ByVal, so the replacement only changes what is
                    ' passed on.
                    Checkcol = find_xmlColNum(str_name)
                    If InStr(1, strArg, "StkType", VB.CompareMethod.Text) > 0 Then
                        str_name = getArgColVal("StkType", strArg)
                    End If
                    ' These two names turn off flag_atagsearch, so xmltogrid adds no header row
                    ' and does not split the block by level.
                    If UCase(str_name) = "MASTERLEDGER" Or UCase(str_name) = "MASTERINVENTORYLEDGER" Then
                        flag_atagsearch = 0
                    End If
                    xmltogrid(str_arrname, str_id, str_lvl_starrow, str_lvl_lastrow, CType(Me.Controls(MsfgXmlRead.get_TextMatrix(j, 5)), AxwingridCAERPV1.Axwingrid), Flag, flag_atagsearch, j, str_name, FndGName, Checkcol)
                Else
                    Flag = 1
                    str_arrname = TlyRead(str_name, reservedname_col, namecol, strArg)
                    If InStr(1, Trim(str_arrname), "#±ERROR±#") > 0 Then
                        Return "(" & Mid(Trim(str_arrname), InStr(1, str_arrname, "#±ERROR±#") + Len("#±ERROR±#")) & ")"
                    End If
                    ' In hash mode no argument value or column is passed, and flag_atagsearch is
                    ' still at its default of 0.
                    xmltogrid(str_arrname, str_id, str_lvl_starrow, str_lvl_lastrow, CType(Me.Controls(Trim(Mid(MsfgXmlRead.get_TextMatrix(j, 5), 1, Checkcol - 1))), AxwingridCAERPV1.Axwingrid), Flag, flag_atagsearch, j, str_name)
                End If
                'seaching data in ARG
                Exit For
            End If
        Next
        Exit Function
errHandler:
        msglog(Err.Description & Space(10) & "xmlread", False, True)
    End Function

    ''' <summary>
    ''' row_no_start and flag_first are ByRef, so the recursive call at the end also moves the
    ''' caller's start row and clears its first-pass flag.
    ''' </summary>
    Private Function xmltogrid(ByRef str_tally As String, ByRef str_seperator As String, ByRef row_no_start As Integer, ByRef row_no_end As Integer, ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef flag_hash As Integer, ByRef flag_first As Integer, ByRef grid_row As Integer, ByRef str_name As String, Optional ByRef Str_Type As String = "", Optional ByRef xml_col As Integer = 0)
        On Error GoTo errHandler

        Dim arr_str() As String
        Dim arr_lastind As Integer
        Dim tally_start_pos, tally_start_pos2 As Integer
        Dim tally_last_pos, tlly_lastpos_with_id As Integer
        Dim tally_start_row, tally_end_row, tally_start_col As Integer, str_eg_tag As String, flag_next As Integer
        Dim SecRetval, LvlStar, Lvllast As Integer, colcnt As Integer
        Dim lngSecRetVal As Integer
        Dim chk_tallyid As String

        Dim Subrwcnt, XMRwCnt As Integer
        Dim NmCol As Integer
        Dim str_name_temp As String, Checkcol As Integer, FglvlRtsrt As String, intSecLvlRts As Integer
        Dim CnColForC As String

        str_name_temp = ""
        FglvlRtsrt = ""

        IncrmtProgressBar(pb1, 1, Nothing)
        'for hash type
        If flag_hash = 0 Then
            'get same length in all the phase means clearing the previous data from msflex grid for same level
            If flag_first = 1 Then
                ' When IsgrpComp is 2, no header row is added; only the level of the first profile
                ' row is noted, for bounding the level below.
                If IsgrpComp = 2 Then
                    LvlStar = msfg1.Rows
                    FglvlRtsrt = UCase(Trim(MsfgXmlRead.get_TextMatrix(row_no_start, 4)))
                Else
                    msfg1.AddItem("")
                    LvlStar = msfg1.Rows
                    If msfg1.Cols = 0 Then
                        msfg1.Cols = 1
                    End If
                    ' The header row carries the common name in column 0, and the argument value
                    ' in column xml_col, widening the grid first if that column does not exist
                    ' yet.
                    msfg1.set_TextMatrix(msfg1.Rows - 1, 0, set_commonStrname(str_name))
                    If Str_Type <> "" Then
                        If xml_col >= msfg1.Cols Then
                            msfg1.Cols = xml_col + 1
                        End If
                        msfg1.set_TextMatrix(msfg1.Rows - 1, xml_col, Str_Type)
                    End If
                    If msfg1.Cols = 1 Then msfg1.Cols = msfg1.Cols + 1
                    ' Header names start at column 2, which matches Loadxmlcolumn's per-level
                    ' counters that also start at 2.
                    colcnt = 2
                    FglvlRtsrt = UCase(Trim(MsfgXmlRead.get_TextMatrix(row_no_start, 4)))

                    For XMRwCnt = row_no_start To row_no_end
                        If Trim(MsfgXmlRead.get_TextMatrix(XMRwCnt, 6)) <> "" Then
                            If UCase(Trim(MsfgXmlRead.get_TextMatrix(XMRwCnt, 4))) = UCase(FglvlRtsrt) Then
                                If colcnt > msfg1.Cols - 1 Then msfg1.Cols = msfg1.Cols + 1
                                ' Only the last path segment is used as the header text; for
                                ' example "LEDGER\NAME" gives "NAME".
                                CnColForC = Mid(Trim(MsfgXmlRead.get_TextMatrix(XMRwCnt, 2)), InStrRev(Trim(MsfgXmlRead.get_TextMatrix(XMRwCnt, 2)), "\") + 1)

                                msfg1.set_TextMatrix(msfg1.Rows - 1, colcnt, CnColForC)
                                colcnt = colcnt + 1
                            End If
                        End If
                    Next
                    ' When the names filled every column, one extra column is added to hold the
                    ' profile's header text at row 0, column 4.
                    If colcnt > msfg1.Cols - 1 Then
                        If MsfgXmlRead.get_TextMatrix(0, 4) <> "" Then
                            msfg1.Cols = msfg1.Cols + 1
                            msfg1.set_TextMatrix(msfg1.Rows - 1, colcnt, MsfgXmlRead.get_TextMatrix(0, 4))
                        End If
                    End If
                End If
            Else
                LvlStar = msfg1.Rows
            End If

            If FglvlRtsrt <> "" Then
                ' Lvllast becomes the row before the first row whose level differs from the first
                ' row's level, so only the first level is read in this pass.
                If IsTallyPrime Then Lvllast = row_no_end
                For XMRwCnt = row_no_start To row_no_end
                    If UCase(Trim(MsfgXmlRead.get_TextMatrix(XMRwCnt, 4))) <> FglvlRtsrt Then
                        Lvllast = XMRwCnt - 1
                        Exit For
                    End If
                Next
            Else
                ' On the recursive call flag_first is 0, so FglvlRtsrt stays "" and the whole
                ' remaining range is handled in one pass.
                Lvllast = row_no_end
            End If
        Else
            Lvllast = row_no_end
        End If
        tally_start_row = row_no_start
        tally_end_row = Lvllast
        ' Element 0 is the text before the first separator and is skipped; each later element is
        ' one record. For example, "x<A>1<A>2" split on "<A>" gives UBound 2, so there are two
        ' records.
        arr_str = Split(str_tally, str_seperator, , CompareMethod.Text)
        If str_tally = "" Then
            arr_lastind = -1
        Else
            arr_lastind = UBound(arr_str)
        End If
        Checkcol = 1

        If arr_lastind > 0 Then
            ' Despite its name, tally_start_col is the index of the next output row. Rows are
            ' preallocated one per record and trimmed after the loop.
            tally_start_col = msfg1.Rows            'this is header column
            msfg1.Rows = msfg1.Rows + (arr_lastind)
            For colcnt = 1 To arr_lastind       'repeat this loop for every new element in an array
                ' The separator is put back so that tag searches can match the record's own
                ' opening tag.
                arr_str(colcnt) = str_seperator & arr_str(colcnt) 'assign start string to element
                Subrwcnt = 0
                For XMRwCnt = tally_start_row To tally_end_row 'row of profile
                    If Trim(MsfgXmlRead.get_TextMatrix(XMRwCnt, 6)) <> "" Then
                        tally_last_pos = 1
                        ' SecRetval 0 means the top-level repetition, so searches start at
                        ' position 1. When it is 1, a nested repeating group is being read and
                        ' searches start from Checkcol, the position of its current occurrence.
                        If SecRetval = 0 Then
                            lngSecRetVal = 1
                        Else
                            If InStr(1, MsfgXmlRead.get_TextMatrix(XMRwCnt, 2), "\") > 0 Then lngSecRetVal = Checkcol
                            If lngSecRetVal = 0 Then
                                lngSecRetVal = Checkcol
                            End If
                        End If
                        tlly_lastpos_with_id = 0
                        flag_next = 0
                        ' Each path segment before a backslash is a parent tag. It must be found
                        ' in the record before the closing tag of the previous parent.
                        tally_start_pos = InStr(1, MsfgXmlRead.get_TextMatrix(XMRwCnt, 2), "\")
                        If tally_start_pos = 0 Then
                            Subrwcnt = 1
                        End If
                        Do While tally_start_pos
                            If tally_start_pos > 0 Then
                                str_eg_tag = Trim(Mid(Trim(MsfgXmlRead.get_TextMatrix(XMRwCnt, 2)), tally_last_pos, tally_start_pos - tally_last_pos))
                                If lngSecRetVal Then
                                    tally_last_pos = tally_start_pos + 1
                                    Checkcol = lngSecRetVal
                                    If Checkcol = 0 Then
                                        SecRetval = 0
                                        tally_start_row = row_no_start
                                        tally_end_row = Lvllast
                                        GoTo XMToGrd999
                                    End If
                                    lngSecRetVal = InStr(Checkcol, arr_str(colcnt), str_eg_tag, VB.CompareMethod.Text) 'because of filter apply few condition
                                    If lngSecRetVal Then
                                        If tlly_lastpos_with_id Then
                                            ' A parent found beyond the previous parent's closing
                                            ' tag is not nested inside it, so flag_next skips
                                            ' reading a value for this profile row.
                                            If lngSecRetVal > tlly_lastpos_with_id Then
                                                flag_next = 1
                                                Exit Do
                                            End If
                                        End If
                                        ' The closing tag is built from the segment: "<NAME>"
                                        ' becomes "</NAME>", and "<NAME" becomes "</NAME>" once
                                        ' ">" is appended.
                                        chk_tallyid = Replace(str_eg_tag, "<", "/") 'checking tag
                                        chk_tallyid = "<" & chk_tallyid
                                        If InStr(1, chk_tallyid, ">") = 0 Then
                                            chk_tallyid = chk_tallyid & ">"
                                        End If
                                        tlly_lastpos_with_id = InStr(Checkcol, arr_str(colcnt), chk_tallyid, VB.CompareMethod.Text) 'because first rep apply one condition
                                        'and second rep apply second condition
                                        tally_start_pos = InStr(tally_start_pos + 1, MsfgXmlRead.get_TextMatrix(XMRwCnt, 2), "\")
                                    Else
                                        ' A parent tag missing from the record ends work on this
                                        ' record and goes to the row keep-or-reuse step.
                                        GoTo XMToGrd999
                                    End If
                                End If
                            End If
                        Loop
                        If flag_next = 0 Then
                            ' And binds tighter than Or here. The value is read when the last
                            ' parent was found before its closing tag, or when the path had no
                            ' backslash at all.
                            If lngSecRetVal <> 0 And lngSecRetVal < tlly_lastpos_with_id Or Subrwcnt = 1 Then
                                'seaching the without \
                                tally_start_pos = Len(MsfgXmlRead.get_TextMatrix(XMRwCnt, 2))
                                str_eg_tag = Trim(Mid(MsfgXmlRead.get_TextMatrix(XMRwCnt, 2), tally_last_pos, tally_start_pos - tally_last_pos + 1))
                                Checkcol = lngSecRetVal
                                If Checkcol = 0 Then
                                    SecRetval = 0
                                    tally_start_row = row_no_start
                                    tally_end_row = Lvllast
                                    Exit For
                                End If
                                lngSecRetVal = InStr(Checkcol, arr_str(colcnt), str_eg_tag, VB.CompareMethod.Text) 'because of filter apply few condition
                                chk_tallyid = Replace(str_eg_tag, "<", "/") 'checking tag
                                chk_tallyid = "<" & chk_tallyid
                                tally_start_pos = InStr(1, chk_tallyid, "=")
                                ' A segment without "=" is an element whose value lies between its
                                ' tags. A segment with "=" is an attribute, whose value is read
                                ' between the next two double quotes.
                                If tally_start_pos = 0 And lngSecRetVal <> 0 Then
                                    If InStr(1, chk_tallyid, ">") = 0 And IsTallyPrime Then
                                        chk_tallyid = chk_tallyid & ">"
                                    End If
                                    tlly_lastpos_with_id = InStr(Checkcol, arr_str(colcnt), chk_tallyid, VB.CompareMethod.Text)
                                    ' An opening match found after the closing tag means the
                                    ' element is absent from this parent, so the value is blank.
                                    If lngSecRetVal > tlly_lastpos_with_id Then
                                        str_name_temp = ""
                                    Else
                                        If IsTallyPrime Then 'For TallyPrime using "<" ">"
                                            intSecLvlRts = InStr(lngSecRetVal + 1, arr_str(colcnt), ">")
                                            ' For TallyPrime the opening tag may carry attributes,
                                            ' so the value starts after the first ">" that follows
                                            ' the match.
                                            str_name_temp = Trim(Mid(arr_str(colcnt), intSecLvlRts + 1, tlly_lastpos_with_id - (intSecLvlRts + 1)))
                                        Else
                                            ' Worked example: in "<NAME>Cash</NAME>" the match is
                                            ' at 1, so the start is 1+6=7. The closing tag is at
                                            ' 11, giving length 4 and the value "Cash".
                                            str_name_temp = Trim(Mid(arr_str(colcnt), lngSecRetVal + Len(str_eg_tag), tlly_lastpos_with_id - (lngSecRetVal + Len(str_eg_tag))))
                                        End If
                                    End If
                                    ' The output column is the index Loadxmlcolumn stored in the
                                    ' profile's last column; an empty cell reads as 0.
                                    NmCol = Val(MsfgXmlRead.get_TextMatrix(XMRwCnt, MsfgXmlRead.Cols - 1))
                                    str_name_temp = Replace_str(str_name_temp, "xml to normal", False)
                                Else
                                    NmCol = Val(MsfgXmlRead.get_TextMatrix(XMRwCnt, MsfgXmlRead.Cols - 1)) 'From Cols -1(col), FilterName is picked and put in last column of xml grd
                                    If lngSecRetVal Then
                                        ' For example, NAME="Cash" yields the text between the two
                                        ' quotes, Cash.
                                        tlly_lastpos_with_id = InStr(lngSecRetVal, arr_str(colcnt), """", VB.CompareMethod.Binary)
                                        tally_start_pos2 = InStr(tlly_lastpos_with_id + 1, arr_str(colcnt), """", VB.CompareMethod.Binary)
                                        str_name_temp = Trim(Mid(arr_str(colcnt), tlly_lastpos_with_id + 1, tally_start_pos2 - tlly_lastpos_with_id - 1))
                                        str_name_temp = Replace_str(str_name_temp, "xml to normal", False)

                                    End If
                                End If
                                ' For TallyPrime the literal parent "&#4; Primary" is stored as an
                                ' empty parent.
                                If IsTallyPrime And UCase(chk_tallyid) = "</PARENT>" Then
                                    If UCase(Trim(str_name_temp)) = UCase(Trim("&#4; Primary")) Then
                                        str_name_temp = ""
                                    End If
                                End If

                                ' The value lands in the current output row, which only advances
                                ' after the record if some cell in the row is filled.
                                msfg1.set_TextMatrix(tally_start_col, NmCol, str_name_temp) 'filter name put in last column of this grid. taken previously into consideration while fetching xml columns
                                str_name_temp = ""
                            End If
                        End If
                    End If

                    ' Every profile row overwrites the output row's last column with its level, so
                    ' the last row processed decides the stored level.
                    msfg1.set_TextMatrix(tally_start_col, msfg1.Cols - 1, MsfgXmlRead.get_TextMatrix(XMRwCnt, 4))

                    ' An UNBOUNDED row whose tag was found starts a nested repetition, and later
                    ' passes re-read from this profile row onward.
                    If InStr(1, UCase(Trim(MsfgXmlRead.get_TextMatrix(XMRwCnt, 8))), "UNBOUNDED") <> 0 Then
                        If lngSecRetVal Then
                            SecRetval = 1
                            tally_start_row = XMRwCnt
                            tally_end_row = Lvllast
                        Else
                            SecRetval = 0
                            tally_start_row = row_no_start
                            tally_end_row = Lvllast
                        End If
                    End If
                Next

XMToGrd999:
                'clear the row if no data exist, if data exist in row then increament row
                For XMRwCnt = 0 To msfg1.Cols - 1
                    If Trim(msfg1.get_TextMatrix(tally_start_col, XMRwCnt)) <> "" Then
                        flag_next = 1
                        If flag_hash = 0 Then
                            msfg1.set_TextMatrix(tally_start_col, 0, set_commonStrname(str_name))
                            If Str_Type <> "" Then
                                If xml_col >= msfg1.Cols Then
                                    msfg1.Cols = xml_col + 1
                                End If
                                msfg1.set_TextMatrix(tally_start_col, xml_col, Str_Type)
                            End If
                            Exit For
                        End If
                    End If
                Next
                If flag_next Then
                    tally_start_col = tally_start_col + 1
                End If
                flag_next = 0
                If SecRetval = 1 Then
                    ' If the nested repeating path occurs again later in the record, Checkcol
                    ' jumps to it and colcnt is decremented so the same record is read again. A
                    ' row is added because the preallocation counted only records.
                    If InStr(Checkcol, arr_str(colcnt), MsfgXmlRead.get_TextMatrix(tally_start_row, 2), VB.CompareMethod.Text) > 0 Then
                        Checkcol = InStr(Checkcol, arr_str(colcnt), MsfgXmlRead.get_TextMatrix(tally_start_row, 2), VB.CompareMethod.Text)
                        colcnt = colcnt - 1
                        msfg1.AddItem("")
                    Else
                        SecRetval = 0
                        tally_start_row = row_no_start
                        tally_end_row = Lvllast
                    End If
                Else
                    SecRetval = 0
                    tally_start_row = row_no_start
                    tally_end_row = Lvllast
                End If
            Next 'loopfor col
            IncrmtProgressBar(pb1, 1, Nothing)
            ' Any preallocated rows left unused by skipped records are removed here.
            If tally_start_col < msfg1.Rows Then
                msfg1.Rows = tally_start_col
            End If
        End If

        ' When the first level ended before row_no_end, the remaining profile rows are read by one
        ' further call with flag_first 0.
        If Not Lvllast = row_no_end Then
            flag_first = 0
            row_no_start = Lvllast + 1
            ' The target grid is looked up again from column 5 of the profile row that matched in
            ' xmlread.
            xmltogrid(str_tally, str_seperator, row_no_start, row_no_end, CType(Me.Controls(MsfgXmlRead.get_TextMatrix(grid_row, 5)), AxwingridCAERPV1.Axwingrid), flag_hash, flag_first, grid_row, str_name, "", 0)
        End If
        Exit Function
errHandler:
        msglog(Err.Description & Space(10) & "xmltogrid", False, True)
    End Function
    ''' <summary>
    ''' This must run before xmlread. It appends two profile columns: Cols-2 holds a column name and
    ''' Cols-1 holds the output column index that xmltogrid reads.
    ''' </summary>
    Private Function Loadxmlcolumn()
        On Error GoTo errHandler
        Dim lngMaxRows, col, a As Integer, i As Integer, j, lngCntDupName As Integer
        Dim strDupValue, strDUpColName As String
        MsfgXmlRead.Cols = MsfgXmlRead.Cols + 2

        For a = 1 To MsfgXmlRead.Rows - 1
            If Trim(MsfgXmlRead.get_TextMatrix(a, 5)) <> "" Then
                ' A block ends at the next row with a non-empty column 5. If there is none, the
                ' loop leaves lngMaxRows at Rows, so the block runs to the last row.
                For lngMaxRows = a + 1 To MsfgXmlRead.Rows - 1
                    If Trim(MsfgXmlRead.get_TextMatrix(lngMaxRows, 5)) <> "" Then Exit For
                Next lngMaxRows

                col = InStr(1, Trim(MsfgXmlRead.get_TextMatrix(a, 5)), "#")

                If col <> 0 Then
                    For i = a + 1 To lngMaxRows - 1
                        If Trim(MsfgXmlRead.get_TextMatrix(i, 6)) <> "" Then
                            ' In hash blocks a row maps to the MSFgTrialBal column whose header
                            ' text in row 0 equals column 6. Rows with no match keep empty cells.
                            For j = 0 To MSFgTrialBal.Cols - 1
                                'Code added to compare only name instead of the whole path (For External Display)
                                'so that xml column is displayed in the xml grid
                                If UCase(Trim(MsfgXmlRead.get_TextMatrix(i, 6))) = UCase(Trim(MSFgTrialBal.get_TextMatrix(0, j))) Then
                                    MsfgXmlRead.set_TextMatrix(i, MsfgXmlRead.Cols - 2, Trim(MsfgXmlRead.get_TextMatrix(i, 6)))
                                    MsfgXmlRead.set_TextMatrix(i, MsfgXmlRead.Cols - 1, j)
                                    Exit For
                                End If
                            Next
                        End If
                    Next
                Else
                    'Code added to identify the duplicate names in the XML coloumn and generate unique name
                    lngCntDupName = 1
                    ' The counter runs per consecutive stretch of one level, and the first column
                    ' of each stretch gets 2. For example, levels A,A,B give 2,3,2, while A,B,A
                    ' give 2,2,2.
                    strDupValue = ""
                    For i = a + 1 To lngMaxRows - 1
                        If UCase(Trim(MsfgXmlRead.get_TextMatrix(i, 6))) = "Y" Then
                            If strDupValue = "" Then strDupValue = Trim(MsfgXmlRead.get_TextMatrix(i, 4))
                            If UCase(strDupValue) = UCase(Trim(MsfgXmlRead.get_TextMatrix(i, 4))) Then
                                lngCntDupName = lngCntDupName + 1
                                strDUpColName = Mid(Trim(MsfgXmlRead.get_TextMatrix(i, 2)), InStrRev(Trim(MsfgXmlRead.get_TextMatrix(i, 2)), "\") + 1)
                                'Here we are adding counter sign "0" to the xml coloumn name and save it in the xml coloumn list
                                'in the name list. This will ensure that the coloumn name present in the ledger master can also be accepted along with
                                'duplicate coloumns fetched from the tally table, separated by '\' symbol
                                MsfgXmlRead.set_TextMatrix(i, MsfgXmlRead.Cols - 2, strDUpColName)
                                MsfgXmlRead.set_TextMatrix(i, MsfgXmlRead.Cols - 1, lngCntDupName)
                            Else
                                strDupValue = Trim(MsfgXmlRead.get_TextMatrix(i, 4))
                                ' Resetting to 1 and then adding 1 gives a new level's first
                                ' column the index 2, the same start the header uses in xmltogrid.
                                lngCntDupName = 1 : lngCntDupName = lngCntDupName + 1
                                strDUpColName = Mid(Trim(MsfgXmlRead.get_TextMatrix(i, 2)), InStrRev(Trim(MsfgXmlRead.get_TextMatrix(i, 2)), "\") + 1)
                                MsfgXmlRead.set_TextMatrix(i, MsfgXmlRead.Cols - 2, strDUpColName)
                                MsfgXmlRead.set_TextMatrix(i, MsfgXmlRead.Cols - 1, lngCntDupName)
                            End If
                        End If
                    Next
                End If
            End If
        Next
        Exit Function
errHandler:
        msglog(Err.Description & Space(10) & "Loadxmlcolumn", False, True)
    End Function
End Class
