' Spreads a long address value across a group of consecutive grid rows, loads a sub-window's rows
' from the subwindow table into a child grid and optionally into a parent grid, and edits
' name/value entries packed into an argument column. address_split depends on two grid
' conventions. In column 1, the label text between "A" and the last "~" is "start#length". Column
' 4 carries each row's address piece after a "#*" marker. The group's first row (start 1) splits
' the value and stores the later pieces, and later rows read their piece back, so the first row
' must be handled before the others. Each routine logs its errors instead of raising them.
Imports ADODB
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileIO.FileSystem
Partial Module ModFilter

    'extended 25 sep 07 for up to 5 caf
    Public Function address_split(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByVal rw As Integer, ByVal valu As String, ByVal labl As String, Optional ByRef source_flag As Boolean = False) As String
        'this function splits the passed value (read from rrdf) into the appropriate number of lines
        'and returns the first line to be put in the ucurval field, the second goes to rw1, third
        'bnto rw2 and so on, depending on the format for that column in the window
        Dim tott As Boolean
        ' The function returns an empty string if it fails before a piece is assigned.
        address_split = ""
        On Error GoTo errdesc
        Dim st_pos As Integer
        Dim ind As Integer
        Dim red_lns As Integer
        Dim prcr_lab As String
        Dim ln_len As Integer
        Dim o_srt As Integer
        Dim o_end As Integer
        Dim ut_ln As String
        Dim tl As String
        Dim j As Integer
        Dim last_row As Integer
        Dim tl1 As String
        Dim pre As Integer
        Dim curln_ln_len As Integer
        Dim prev_row_threshold As Integer
        ' Line breaks become backtick markers so that the split below can prefer the original line
        ' ends. Doubled commas left by empty lines are collapsed. The ", , " replacement runs
        ' three times because one pass can leave new adjacent pairs. A trailing comma is dropped.
        If InStr(valu, vbCrLf) > 0 Then
            valu = Replace(valu, vbCrLf, "`")
            valu = Replace(valu, ",,", ",")
            valu = Replace(valu, ", , ", ", ")
            valu = Replace(valu, ", , ", ", ")
            valu = Replace(valu, ", , ", ", ")
            If Len(Trim(valu)) Then
                If Mid(Trim(valu), Len(Trim(valu)), 1) = "," Then
                    valu = Mid(Trim(valu), 1, Len(Trim(valu)) - 1)
                End If
            End If
        End If
        pre = 1
        ' A label containing "R" turns tott on. Otherwise tott is set only when source_flag is
        ' True and column 6 of the row is numerically above 6. For rows after the first, tott
        ' decides whether the stored piece is consumed or only read.
        If InStr(1, labl, "R") > 0 Then
            tl1 = valu
            pre = 1
            tott = True
        Else
            If source_flag = True Then
                If Val(msfg1.TextMatrix(rw, 6)) > 6 Then
                    tott = source_flag
                End If
            End If
        End If
        ' prcr_lab is the label up to and including the first "A" and marks rows of the same
        ' group. For example, label "P2A1#40~x" gives prcr_lab "P2A", o_srt 1 and o_end 40. If
        ' "A", "#" or "~" is missing, the Mid or CShort calls fail and the error handler logs the
        ' error.
        ind = InStr(1, labl, "A")
        prcr_lab = Mid(labl, 1, ind)
        tl1 = Mid(labl, ind + 1, InStrRev(labl, "~") - ind - 1)
        ind = InStr(1, tl1, "#")
        o_srt = CShort(Mid(tl1, 1, ind - 1))
        o_end = CShort(Mid(tl1, ind + 1))
        If o_srt = 1 Then
            'Case 1 what it is saying is that the first address field starts
            'from the beginning  of the MSFG1 row
            curln_ln_len = o_end
            ' Adds up the group's capacity: this row's length plus the length of each following
            ' row whose column 1 still contains prcr_lab. The loop stops at another group or at
            ' the grid end, and last_row is the group's final row in both cases. Lengths 40, 40
            ' and 30 give 110.
            For j = rw + 1 To msfg1.Rows - 1
                tl1 = msfg1.TextMatrix(j, 1)
                If InStr(1, tl1, prcr_lab) = 0 Then Exit For
                ind = InStr(1, tl1, "A")
                tl1 = Mid(tl1, ind + 1, InStrRev(tl1, "~") - ind - 1)
                ind = InStr(1, tl1, "#")
                curln_ln_len = curln_ln_len + Val(Mid(tl1, ind + 1))
            Next j
            last_row = j - 1
            tl = valu
            prev_row_threshold = curln_ln_len
            valu = tl
            For j = rw To last_row
                tl1 = msfg1.TextMatrix(j, 1)
                If InStr(1, tl1, prcr_lab) = 0 Then Exit For
                ind = InStr(1, tl1, "A")
                tl1 = Mid(tl1, ind + 1, InStrRev(tl1, "~") - ind - 1)
                ind = InStr(1, tl1, "#")
                red_lns = CShort(Mid(tl1, 1, ind - 1))
                ln_len = CShort(Mid(tl1, ind + 1))
                ' prev_row_threshold becomes the space left in the rows after this one. With
                ' 40/40/30 it is 70, then 30, then 0. On the last row the remaining text is simply
                ' cut to that row's length.
                prev_row_threshold = prev_row_threshold - ln_len
                tl1 = ""
                tl = ""
                If prev_row_threshold = 0 Then
                    tl = VB.Mid(valu, 1, ln_len)
                Else
                    ' With line-break markers, whole lines are added one at a time, each up to and
                    ' including its backtick. The first prefix that fits this row, while leaving
                    ' no more text than the later rows can hold, is taken.
                    If InStr(1, valu, "`") > 0 Then
                        ut_ln = valu
                        Do While InStr(1, ut_ln, "`") > 0
                            tl1 = tl1 & VB.Mid(ut_ln, 1, InStr(1, ut_ln, "`"))
                            ut_ln = Mid(ut_ln, InStr(1, ut_ln, "`") + 1)
                            If Len(valu) - Len(tl1) <= prev_row_threshold And Len(tl1) <= ln_len Then
                                tl = tl1
                                Exit Do
                            End If
                        Loop
                        ' When no line boundary fits, the row takes its length in characters. If
                        ' that cut falls inside a word, it backs up to the last space, provided
                        ' the leftover still fits the later rows.
                        If tl = "" Then
                            tl = VB.LTrim(VB.Mid(valu, 1, ln_len))
                            If VB.Mid(tl, ln_len, 1) <> " " Then
                                If InStr(1, tl, " ") > 0 Then
                                    tl1 = VB.Mid(tl, 1, InStrRev(tl, " "))
                                    If Len(valu) - Len(tl1) <= prev_row_threshold Then
                                        tl = tl1
                                    End If
                                End If
                            End If
                        End If
                    Else
                        'check if the value has a , (comma)
                        If InStr(1, valu, ",") > 0 Then
                            ' Works like the line-break search but breaks at commas; each piece
                            ' keeps its trailing comma until the trim below.
                            ut_ln = valu
                            Do While InStr(1, ut_ln, ",") > 0
                                tl1 = tl1 & VB.Mid(ut_ln, 1, InStr(1, ut_ln, ","))
                                ut_ln = Mid(ut_ln, InStr(1, ut_ln, ",") + 1)
                                If Len(valu) - Len(tl1) <= prev_row_threshold And Len(tl1) <= ln_len Then
                                    tl = tl1
                                    Exit Do
                                End If
                            Loop
                            If tl = "" Then
                                tl = VB.LTrim(VB.Mid(valu, 1, ln_len))
                                If VB.Mid(tl, ln_len, 1) <> " " Then
                                    If InStr(1, tl, " ") > 0 Then
                                        tl1 = VB.Mid(tl, 1, InStrRev(tl, " "))
                                        If Len(valu) - Len(tl1) <= prev_row_threshold Then
                                            tl = tl1
                                        End If
                                    End If
                                End If
                            End If
                        Else
                            ' Without line breaks or commas, text that fits stays whole on this
                            ' row; longer text is cut to length with the same backoff to a space.
                            If Len(valu) > ln_len Then
                                tl = VB.LTrim(VB.Mid(valu, 1, ln_len))
                                If VB.Mid(tl, ln_len, 1) <> " " Then
                                    If InStr(1, tl, " ") > 0 Then
                                        tl1 = VB.Mid(tl, 1, InStrRev(tl, " "))
                                        If Len(valu) - Len(tl1) <= prev_row_threshold Then
                                            tl = tl1
                                        End If
                                    End If
                                End If
                            Else
                                tl = valu
                            End If
                        End If
                    End If
                End If
                ' The taken piece is removed from the front of valu for the next row. Backticks
                ' are then dropped from the piece, along with one trailing comma.
                valu = VB.LTrim(VB.Mid(valu, Len(tl) + 1))
                tl = Replace(tl, "`", "")
                If InStr(1, tl, ",") > 0 Then
                    If VB.Mid(tl, Len(tl)) = "," Then
                        tl = VB.Mid(tl, 1, Len(tl) - 1)
                    End If
                End If
                ' The first row's piece is returned to the caller. Each later row gets its piece
                ' appended to column 4 after a "#*" marker, which the branch for rows after the
                ' first reads back.
                If j = rw Then
                    address_split = tl
                Else
                    msfg1.TextMatrix(j, 4) = msfg1.TextMatrix(j, 4) & "#*" & tl
                End If
            Next j
            ' For XML forms, when the last row's piece is empty, the code searches upward from the
            ' row above it, stopping before the first row. The nearest row with a non-empty piece
            ' moves that piece to the last row and keeps only its "#*" marker.
            If Form_E_or_Paper = "XML" Then
                'in case of xml theres no slot for address columns in size sheet columns so
                If (Mid(msfg1.TextMatrix(last_row, 4), InStr(1, msfg1.TextMatrix(last_row, 4), "#*") + 2) = "") Then
                    For j = last_row - 1 To rw + 1 Step -1
                        If (Mid(msfg1.TextMatrix(j, 4), InStr(1, msfg1.TextMatrix(j, 4), "#*") + 2) <> "") Then
                            msfg1.TextMatrix(last_row, 4) = msfg1.TextMatrix(last_row, 4) & Mid(msfg1.TextMatrix(j, 4), InStr(1, msfg1.TextMatrix(j, 4), "#*") + 2)
                            msfg1.TextMatrix(j, 4) = Mid(msfg1.TextMatrix(j, 4), 1, InStr(1, msfg1.TextMatrix(j, 4), "#*") + 1)
                            Exit For
                        End If
                    Next j
                End If
            End If
        Else
            ' Rows after the first read back what the first row stored in column 4.
            tl1 = msfg1.TextMatrix(rw, 4)
            If tott = True Then
                ' With tott set, the first two characters (the leading marker) are skipped and the
                ' text up to the next "#*" is returned. A "#*" appended to the copy makes sure
                ' that search finds an end. Column 4 is then cut to start at the next marker, or
                ' cleared. For example, "#*12 Main St#*Flat 4" returns "12 Main St" and leaves
                ' "#*Flat 4".
                If InStr(1, tl1, "#*") > 0 Then
                    tl1 = tl1 & "#*"
                    address_split = Mid(tl1, 3, InStr(3, tl1, "#*") - 3)
                    st_pos = InStr(3, msfg1.TextMatrix(rw, 4), "#*")
                    If st_pos Then
                        msfg1.TextMatrix(rw, 4) = Mid(msfg1.TextMatrix(rw, 4), InStr(3, msfg1.TextMatrix(rw, 4), "#*"))
                    Else
                        msfg1.TextMatrix(rw, 4) = ""
                    End If
                End If
            Else
                ' Without tott, everything after the first "#*" is returned and column 4 is left
                ' unchanged.
                If InStr(1, tl1, "#*") > 0 Then
                    address_split = Mid(tl1, InStr(1, tl1, "#*") + 2)
                    Exit Function
                End If
            End If
        End If
        Exit Function
errdesc:
        msglog(Err.Description & Space(10) & "address_split", False, True)
        Exit Function

    End Function
    Public Sub AddSubWindowRows(ByRef strsubwinname As String, ByRef MSFG_sub As AxwingridCAERPV1.Axwingrid, ByVal rw As Integer, ByRef MSFG_child As AxwingridCAERPV1.Axwingrid, Optional ByRef AvoidStoreToMW As Boolean = False)
        ' retryCount and rsopen are handed to set_var_forcon_reopen and close_and_open_con_again,
        ' and the error handler reads them to decide whether to reopen and retry.
        Dim retryCount As Byte
        Dim rsopen As Byte 'This is set to True or False according to variable strRSCheck to store the status of RS i.e either its open or not
        On Error GoTo errdesc
        Dim tempcaption As String
        Dim i As Integer
        Dim msg As String
        Dim j As Integer
        Dim rssub As ADODB.Recordset
        tempcaption = strsubwinname
        rssub = New ADODB.Recordset
        ' A cursor location of 3 is adUseClient, a client-side cursor.
        rssub.CursorLocation = 3

        '27.03.2018 filtering GSTR Monthly cet from sub window of monthly window in gst software 
        If (filemodule.GST_Software = 1) Then
            'This check is used to check whether the chil window opened is monthly caf of GSTR3B
            If VB.InStr(1, frmmain.msfg1.TextMatrix(filemodule.rowselmain, 27), "$%GST_MNTH$%", CompareMethod.Text) Or VB.InStr(1, frmmain.msfg1.TextMatrix(filemodule.rowselmain, 27), "$%GST_MNTH_ANNUAL$%", CompareMethod.Text) Then
                'This function is used to get the gst RMonth value from from index of xml and formname.
                Dim CurRmonth As String = modFunction4.GetGSTRmonthFromIndex(frmmain.msfg1.TextMatrix(filemodule.rowselmain, 8), frmmain.msfg1.TextMatrix(filemodule.rowselmain, 27))
                'This set_var_forcon_reopen is used to set the variables of open_dir and if it is not opening new,First set it open.
                set_var_forcon_reopen(True, rsopen, retryCount, 0, 0)

                'prepare string query for extracting computerised fields only.
                rssub.Open("select * from subwindow where ucase(trim(fieldname))='" & Replace(tempcaption, "'", "''") & "' and instr(1,status,'" & Encrypt(CurStatus_Char, 0) & "')>0 and (instr(1, Month,'" & Encrypt("," & CurRmonth & ",", 0) & "')>0 or trim(Month)='' or isnull(Month)=True or trim(Month)='" & Encrypt("-", 0) & "' )", filemodule.con, 2, 3, 1)
                ' For monthly GST windows, the query just opened also accepts a row whose Month
                ' field contains the encrypted ",month," token or is blank, null or the encrypted
                ' "-". Every open is followed by set_var_forcon_reopen with False.
                set_var_forcon_reopen(False, rsopen, retryCount, 0, 0)
            Else
                set_var_forcon_reopen(True, rsopen, retryCount, 0, 0)
                ' Rows match on field name, with quotes in the caption doubled, and on a status
                ' that contains the encrypted current status character. Arguments 2, 3, 1 are
                ' adOpenDynamic, adLockOptimistic and adCmdText.
                rssub.Open("select * from subwindow where ucase(trim(fieldname))='" & Replace(tempcaption, "'", "''") & "' and instr(1,status,'" & Encrypt(CurStatus_Char, 0) & "')>0", filemodule.con, 2, 3, 1)
                set_var_forcon_reopen(False, rsopen, retryCount, 0, 0)
            End If
        Else
            'prepare string query for extracting computerised fields only.
            set_var_forcon_reopen(True, rsopen, retryCount, 0, 0)
            rssub.Open("select * from subwindow where ucase(trim(fieldname))='" & Replace(tempcaption, "'", "''") & "' and instr(1,status,'" & Encrypt(CurStatus_Char, 0) & "')>0", filemodule.con, 2, 3, 1)
            set_var_forcon_reopen(False, rsopen, retryCount, 0, 0)
        End If
        ' When nothing matches and AvoidStoreToMW is off, the user sees message 310. When it is
        ' on, a log entry is written only if ay_First_part is 2024 or later. Either way, no rows
        ' are added.
        If rssub.EOF = True And rssub.BOF = True Then
            If AvoidStoreToMW = False Then
                MsgWelrezo("310", "caption", frmmain.lblchangestatus.Text, "")
            Else
                If filemodule.ay_First_part >= 2024 Then
                    SpecialErrorMsgLog("AddSubWindowRw  If rssub.EOF = True And rssub.BOF = True Then If AvoidStoreToMW = True Then  ", "AddSubWindowRw2", "windowname=" & tempcaption & ",CurStatus_Char=" & CurStatus_Char, Nothing, True, False, False, False, -1)
                End If
            End If
            rssub.Close()
            rssub = Nothing
            Exit Sub
        End If
        ' The child grid is emptied and takes the parent's column count when a parent is given.
        ' subformdetails then fills it; its fifth argument is True only when rows will also be
        ' copied into the parent.
        MSFG_child.Rows = 0
        If MSFG_sub IsNot Nothing Then
            MSFG_child.Cols = MSFG_sub.Cols
        End If
        If AvoidStoreToMW = False Then
            Call subformdetails(MSFG_child, rssub, 0, True, True, False, False)
        Else
            Call subformdetails(MSFG_child, rssub, 0, True, False, False, False)
        End If
        MSFG_child.Tag = strsubwinname
        Dim noofcol, noofcol1 As Integer
        If MSFG_sub IsNot Nothing Then noofcol = MSFG_sub.Cols
        noofcol1 = MSFG_child.Cols
        ' Child rows are inserted into the parent starting at rw, which pushes existing rows down.
        ' The loop ends at Rows - 2, so the child's last row is not copied. Column 0 gets the
        ' window name, and copying stops at the smaller column count.
        If AvoidStoreToMW = False AndAlso MSFG_sub IsNot Nothing Then
            If rssub.State = 1 Then rssub.Close()
            For i = 0 To MSFG_child.Rows - 2
                MSFG_sub.AddItem("", rw + i)
                If noofcol > 0 Then
                    MSFG_sub.TextMatrix(rw + i, 0) = MSFG_child.Tag
                End If
                For j = 1 To noofcol - 1
                    If j >= noofcol1 Then
                        Exit For
                    End If
                    MSFG_sub.TextMatrix(rw + i, j) = MSFG_child.TextMatrix(i, j)
                Next j

            Next i
            ' A RowHeight index of -1 applies rowheight to every row.
            MSFG_sub.RowHeight(-1) = rowheight
        End If

        If rssub.State = 1 Then rssub.Close()

        rssub = Nothing
        Exit Sub
errdesc:
        ' A reconnect is tried only when AvoidStoreToMW is on and rsopen is 1. If
        ' close_and_open_con_again returns True, Resume re-runs the failed statement; otherwise
        ' the error is logged and the recordset closed.
        msg = Err.Description
        If AvoidStoreToMW And rsopen = 1 Then
            SpecialErrorMsgLog(msg, "AddSubWindowRows", "RSopen=" & CType(rsopen, String) & ",RetryCount=" & CType(retryCount, String), MSFG_sub, True, False, False, False, -1)
            If close_and_open_con_again("AddSubWindowRows", msg, rsopen, retryCount, con, False, True, True, "") Then
                Resume
            End If
        Else
            msglog(msg & Space(10) & "AddSubWindowRows", False, True)
        End If
        close_recordsetcommon(rssub, 0, 0, True)
    End Sub
    Public Sub AddToArgCol(ByRef ArgumentName As String, ByRef ArgumentVal As String, ByRef CurGrid As AxwingridCAERPV1.Axwingrid, ByRef Rownum As Integer, ByRef ArgColNum As Integer, Optional ByRef delete As Boolean = False)
        On Error GoTo errdesc
        Dim existingArgCol As String ' variable for fetching existing Arg Col
        Dim existingArgVal As String
        Dim NewargColstr, NewargColstr1 As String
        ' The argument column holds entries of the form "#name$value|". A blank value without
        ' delete changes nothing.
        If Trim(ArgumentVal) <> "" Or delete = True Then
            ' get value of ArgCol
            existingArgCol = CurGrid.TextMatrix(Rownum, ArgColNum)
            'condition according to situation
            existingArgVal = getArgColVal(ArgumentName, existingArgCol)
            'delete argument variable value from existing value
            NewargColstr1 = "#" & ArgumentName & "$" & existingArgVal & "|"
            ' Every occurrence of the entry built from the current value is removed, compared
            ' without case (Compare = 1). Unless deleting, the new entry is then appended at the
            ' end. If getArgColVal returns "1", then "#A$1|#B$2|" with A=7 becomes "#B$2|#A$7|".
            NewargColstr = Replace(existingArgCol, NewargColstr1, "", , , 1)
            If delete = False Then
                'Add argument variable New and Value to ArgCol new 15092011
                NewargColstr = NewargColstr & "#" & ArgumentName & "$" & ArgumentVal & "|"
            End If
            'assign value to ArgCol
            CurGrid.TextMatrix(Rownum, ArgColNum) = NewargColstr
        End If
        Exit Sub
errdesc:
        ' On failure the error is logged and the column may be left unchanged.
        msglog(Err.Description & Space(10) & "AddToArgCol", False, True)
        Exit Sub
    End Sub

End Module
