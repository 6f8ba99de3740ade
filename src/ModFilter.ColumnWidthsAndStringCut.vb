Option Strict Off
Option Explicit On

Imports ADODB
Imports TelvaNix.modFunction
Imports TelvaNix.modFunction3
Partial Module ModFilter

    Public Function Save_Excel_File_As(ByRef CommonDialog1 As Object, ByRef file_name As String, ByRef xlapp As Object, ByRef xlWB As Object, ByRef xlSH As Object, ByRef str_extension As String, ByRef init_dir As String, ByRef file_format As Integer, Optional ByVal frm As System.Windows.Forms.Form = Nothing) As Boolean

        On Error GoTo ErrHand
        Dim fso As New Scripting.FileSystemObject
        'UPGRADE_WARNING: Add property Filter was upgraded to Filter and has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="93ED64B1-BD62-472A-A301-3A7A1903B4D1"'
        CommonDialog1.Filter = "*." & str_extension & "|*." & str_extension
        CommonDialog1.CheckPathExists = False
        CommonDialog1.OverwritePrompt = True
        CommonDialog1.RestoreDirectory = False
        CommonDialog1.InitialDirectory = init_dir
        'UPGRADE_WARNING: Add property FileName was upgraded to FileName and has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="93ED64B1-BD62-472A-A301-3A7A1903B4D1"'
        CommonDialog1.filename = file_name
        'UPGRADE_WARNING: Add property Action was upgraded to Action and has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="93ED64B1-BD62-472A-A301-3A7A1903B4D1"'
        Dim CommonDialogActionValue As System.Windows.Forms.DialogResult = CommonDialog1.ShowDialog(frm)

        ' Cancelling closes the workbook without saving, quits Excel, clears the caller's
        ' references and returns False.
        If CommonDialogActionValue = System.Windows.Forms.DialogResult.Cancel Then
            On Error GoTo ErrHand
            ExcelWorkBookClose(xlWB, False)
            xlapp.Quit()
            xlWB = Nothing
            xlapp = Nothing
            xlSH = Nothing
            fso = Nothing
            Exit Function
        End If

        On Error GoTo ErrHand
        'UPGRADE_WARNING: Couldn't resolve default property of object CommonDialog1.FileName. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        If UCase(Right(Trim(CommonDialog1.filename), Len(str_extension) + 1)) <> "." & UCase(str_extension) Then
            'UPGRADE_WARNING: Couldn't resolve default property of object CommonDialog1.FileName. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            CommonDialog1.filename = CommonDialog1.filename & "." & str_extension
        End If
        'UPGRADE_WARNING: Couldn't resolve default property of object CommonDialog1.FileName. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        If fso.FileExists(CommonDialog1.filename) Then
            ' The dialog has already confirmed the overwrite through OverwritePrompt, so the old
            ' file is removed before SaveAs.
            On Error Resume Next
            'UPGRADE_WARNING: Couldn't resolve default property of object CommonDialog1.FileName. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            fso.DeleteFile(CommonDialog1.filename, True)
            ' If the delete fails with error 5, 70 or 75, the message is shown with the bare file
            ' name, Excel is closed unsaved and False is returned.
            If Err.Number = 5 OrElse Err.Number = 70 OrElse Err.Number = 75 Then
                On Error GoTo ErrHand
                'UPGRADE_WARNING: Couldn't resolve default property of object CommonDialog1.FileName. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                MsgWelrezo("831", "Mid", Mid(CommonDialog1.filename, InStrRev(CommonDialog1.filename, "\") + 1), "")
                ExcelWorkBookClose(xlWB, False)
                xlapp.Quit()
                xlWB = Nothing
                xlapp = Nothing
                xlSH = Nothing
                fso = Nothing
                Exit Function
            End If
            On Error GoTo ErrHand
        End If

        'UPGRADE_WARNING: Couldn't resolve default property of object CommonDialog1.FileName. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        xlWB.SaveAs(filename:=CommonDialog1.filename, FileFormat:=file_format, CreateBackup:=False)
        ' True is returned only after SaveAs completes; any error is logged and False is returned.
        Save_Excel_File_As = True
        fso = Nothing
        Exit Function
ErrHand:
        fso = Nothing
        msglog(Err.Description & Space(10) & "Save_Excel_File_As", False, True)
    End Function

    Public Sub SetBackFocus(ByRef oGrid As AxwingridCAERPV1.Axwingrid)
        On Error GoTo ErrHand
        oGrid.Focus()
        Exit Sub

ErrHand:
        msglog(Err.Description & Space(10) & "SetBackFocus", False, True)
    End Sub

    Public Sub setBitsTo_1_or_0(ByRef variable As Byte, ByRef bitposition As Byte, ByRef setBitTo_1 As Boolean)
        On Error GoTo ErrHand

        'If you want to set a bit on, i.e. to '1',
        'the bit mask is generated by left-shifting 1 by the required no. of bits.

        'If you want to set a '0' then you need to invert the bitmask (using the '~' unary operator),
        'and & (logical AND) it with the original.
        If setBitTo_1 = True Then
            ' bitposition must be 0 to 7, since a larger value overflows the Byte and is logged
            ' with variable unchanged. Example: setting bit 1 of 5 gives 7, and clearing bit 0 of
            ' 5 gives 4.
            variable = variable Or (2 ^ bitposition)
        Else
            variable = variable And Not (2 ^ bitposition)
        End If
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "setBitsTo_1_or_0", False, True)
    End Sub

    Public Function SetColWidth(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, Optional ByVal iWidthColNum As Integer = 0, Optional ByVal Subtomainstr As String = "", Optional ByVal for_3ceb_xlimport As Boolean = False) As Boolean
        Dim i, k, strt_pos, char_pos, end_pos, l As Integer
        Dim originalstrtocheck As String
        Dim bSubtomainNotBlnk As Boolean
        On Error GoTo ErrHand
        Dim iColWidth As Integer

        ' Column 0's width is read before set_ColWidth(-1, 0) and written back after it, so that
        ' call leaves column 0 as it was.
        If GST_Software = 1 Or for_3ceb_xlimport Then
            iColWidth = msfg1.get_ColWidth(0)
            msfg1.set_ColWidth(-1, 0)
            msfg1.set_ColWidth(0, iColWidth)
        End If

        ' With no text given, the widths come from row 1 + iWidthColNum, column 31. A "-" or blank
        ' value leaves every width as it is.
        If Trim(Subtomainstr) = "" Then
            Subtomainstr = msfg1.get_TextMatrix(1 + iWidthColNum, 31)
        Else
            bSubtomainNotBlnk = True
        End If
        If Not (Trim(Subtomainstr) = "-") And Not (Trim(Subtomainstr) = "") Then
            strt_pos = 1
            ' The added leading backslash lets every field, the first included, be found as the
            ' text after a backslash.
            originalstrtocheck = "\" & Trim(Subtomainstr)
            l = Len(originalstrtocheck)
            k = 1
            For i = strt_pos To l
                char_pos = InStr(i, originalstrtocheck, "\", CompareMethod.Binary) + 1
                end_pos = InStr(char_pos, originalstrtocheck, "\", CompareMethod.Binary)
                If end_pos = 0 Then
                    end_pos = l + 1
                End If
                ' Each backslash-separated field is one width, and an empty field reads as 0.
                ' Example: "1200\800" sets column 1 to 1200 and column 2 to 800.
                iColWidth = Val(Trim(Mid(originalstrtocheck, char_pos, end_pos - char_pos)))
                ' Fields one to five map to columns 1 to 5. The sixth field onward goes to column
                ' 30 + k, so field 6 sets column 36, the first column setSWColWidths widens.
                If k > 5 Then
                    If msfg1.get_ColWidth(30 + k) <> iColWidth Then
                        msfg1.set_ColWidth(30 + k, iColWidth)
                    End If
                Else
                    If Not (msfg1.get_ColWidth(k) = iColWidth) Then
                        msfg1.set_ColWidth(k, iColWidth)
                    End If
                End If
                If end_pos = 0 Then
                    Exit For
                End If
                ' The scan resumes on the backslash that ends this field, because Next adds one to
                ' i.
                strt_pos = end_pos - 1
                k = k + 1 ' rather than this will be the column number
                'in the row 31 and hidden column
                'from the rows($ seperated text of row 31)
                i = strt_pos
            Next i
        End If
        SetColWidth = True
        Exit Function
ErrHand:
        msglog(Err.Description & Space(10) & "SetColWidth", False, True)
    End Function

    Public Sub SetMainCaption()

        On Error GoTo ErrHand
        If curfile <> "" Then
            ' A caption that already names the open file is used as is. Otherwise the file name
            ' goes in front of the caption text after ".ttm", or from the first "-". Example:
            ' "C:\x\new.ttm" with "old.ttm - Title" gives "new.ttm  - Title".
            If InStr(1, MainCaption, Mid(curfile, InStrRev(curfile, "\", Len(curfile)) + 1), CompareMethod.Text) > 0 Then
                MDIItax.Text = MainCaption
            Else
                If InStr(1, MainCaption, ".ttm", CompareMethod.Text) > 0 Then
                    MDIItax.Text = Mid(curfile, InStrRev(curfile, "\", Len(curfile)) + 1) & Space(2) & Trim(Mid(MainCaption, InStr(1, MainCaption, ".ttm", CompareMethod.Text) + Len(".ttm")))
                Else
                    MDIItax.Text = Mid(curfile, InStrRev(curfile, "\", Len(curfile)) + 1) & Space(2) & Mid(MainCaption, InStr(1, MainCaption, "-", CompareMethod.Binary))
                End If
            End If
        Else
            MDIItax.Text = MainCaption
        End If
        Call ChangeMDIcaption()
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "SetMainCaption", False, True)
    End Sub

    Public Sub setSWColWidths(ByRef MSFGarr As AxwingridCAERPV1.Axwingrid)
        'MCP-74(Column Better freeze) and MCP-68(Mail and Freeze column)
        On Error GoTo ErrHand
        Dim i As Integer

        ' The defaults are set first and SetColWidth runs last, so widths stored in the grid
        ' override them.
        MSFGarr.set_ColWidth(-1, 0)
        MSFGarr.set_ColWidth(0, 200)

        If totalsubwindowcolumns > 5 Then
            ' Example: totalsubwindowcolumns = 8 widens columns 36, 37 and 38.
            For i = 1 To totalsubwindowcolumns - 5
                'COMMENTED ON 28 SEP 2004 AND AFTER THIS THE COLUMN MAPPING TO INVOICE/BILL WILL
                'BE 0 1 2 3 4 30 31 32 33 34 35 36 , CHANGED SO TO SHOW PROPER WIDTHS
                MSFGarr.set_ColWidth(35 + i, 1150)
            Next i
        End If
        SetColWidth(MSFGarr)
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "setSWColWidths", False, True)
    End Sub

    Public Sub SpaceForTan(ByRef msfg As AxwingridCAERPV1.Axwingrid, ByRef TanColNum As Integer, ByRef StrtRow As Integer, ByRef EndRow As Integer)
        Dim i As Integer
        Dim tansr As String

        On Error GoTo ErrHand
        For i = StrtRow To EndRow
            tansr = Replace(msfg.get_TextMatrix(i, TanColNum), " ", "")
            If Len(tansr) = 10 Then
                ' Example: "abcd 12345e" becomes "ABCD 12345 E". Values that are not ten
                ' characters once spaces are removed are left as they are.
                tansr = UCase(Mid(tansr, 1, 4) & " " & Mid(tansr, 5, 5) & " " & Mid(tansr, 10, 1))
                msfg.set_TextMatrix(i, TanColNum, tansr)
            End If
        Next
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "SpaceForTan", False, True)
    End Sub

    Public Function splitvalu(ByRef valu As String, ByRef labl As String) As String
        Dim i, j, idx As Integer
        splitvalu = ""

        On Error GoTo ErrHand
        If InStr(1, labl, "L", CompareMethod.Binary) > 0 Then
            ' The text between the first "L" and the last "~" is the line number, so "L3~" gives
            ' 3. If there is no "~" or the number is not numeric, an error is raised, logged, and
            ' "" is returned.
            idx = CShort(Mid(labl, InStr(1, labl, "L", CompareMethod.Binary) + 1, InStrRev(labl, "~", -1, CompareMethod.Binary) - InStr(1, labl, "L", CompareMethod.Binary) - 1))
        ElseIf InStr(1, labl, "A", CompareMethod.Binary) > 0 Then
            idx = 1
        ElseIf InStr(1, labl, "B", CompareMethod.Binary) > 0 Then
            idx = 2
        ElseIf InStr(1, labl, "C", CompareMethod.Binary) > 0 Then
            idx = 3
        ElseIf InStr(1, labl, "D", CompareMethod.Binary) > 0 Then
            idx = 4
        ElseIf InStr(1, labl, "E", CompareMethod.Binary) > 0 Then
            idx = 5
        ElseIf InStr(1, labl, "F", CompareMethod.Binary) > 0 Then
            idx = 6
        End If

        ' A label holding none of these letters returns the whole value.
        If idx = 0 Then
            splitvalu = valu
            Exit Function
        End If

        j = 1
        For i = 1 To idx
            splitvalu = Mid(valu, j)
            ' j moves to the start of the next line. When no CRLF remains it becomes 2, and
            ' running out before line idx returns "". Example: "x" CRLF "y" CRLF "z" gives "y" for
            ' idx 2 and "" for idx 4.
            j = InStr(j, valu, vbCrLf, CompareMethod.Binary) + 2
            If j = 2 And Not (i = idx) Then
                splitvalu = ""
                Exit For
            End If
        Next
        If InStr(1, splitvalu, vbCrLf, CompareMethod.Binary) > 0 Then
            splitvalu = Mid(splitvalu, 1, InStr(1, splitvalu, vbCrLf, CompareMethod.Binary) - 1)
        End If
        Exit Function
ErrHand:
        msglog(Err.Description & Space(10) & "splitvalu", False, True)
    End Function

    Public Function stat_as_yr_block(ByVal sta_tus As String, ByVal as_yr As String, Optional ByRef no_msg As Boolean = False) As Boolean
        On Error GoTo ErrHand
        Dim l_recordset As New ADODB.Recordset
        ' Display_status is tried first, and Actual_Status only when no row matched.
        l_recordset.Open("select FromYear from status_chr where Display_status='" & Replace(sta_tus, "'", "''") & "'", conothers, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
        If l_recordset.EOF Then
            l_recordset.Close()
            l_recordset.Open("select FromYear from status_chr where Actual_Status='" & Replace(sta_tus, "'", "''") & "'", conothers, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
        End If
        If Not l_recordset.EOF Then
            If Not IsDBNull(l_recordset.Fields("FromYear").Value) Then
                If l_recordset.Fields("FromYear").Value <> "" Then
                    ' Only the first four characters of as_yr count. "1234-35" reads as 1234 and
                    ' is blocked when FromYear is 1235 or more. An unknown status, an empty or
                    ' null FromYear, or an error all return False.
                    If Val(Mid(as_yr, 1, 4)) < Val(l_recordset.Fields("FromYear").Value) Then
                        ' no_msg suppresses only the message; the result is the same.
                        If Not no_msg Then MsgWelrezo("764", "sta_tus | as_yr", sta_tus & "|" & as_yr, "")
                        stat_as_yr_block = True
                        l_recordset.Close()
                        l_recordset = Nothing
                        Exit Function
                    End If
                End If
            End If
        End If
        l_recordset.Close()
        l_recordset = Nothing
        Exit Function
ErrHand:
        msglog(Err.Description & Space(10) & "stat_as_yr_block", False, True)

        close_recordsetcommon(l_recordset, 0, 0, True)

    End Function

    Public Sub StoreUsedFeatureInFile(ByRef FeatureName As String, Optional ByRef Itr_Return As Boolean = False)
        On Error GoTo ErrHand
        If Itr_Return Then
            ' This cell is overwritten only while it holds no "*".
            If InStr(1, frmmain.msfg1.get_TextMatrix(3, 17), "*", CompareMethod.Binary) = 0 Then
                ' setflags_forfile_edit runs only when a cell actually changes.
                frmmain.msfg1.set_TextMatrix(3, 17, FeatureName)
                'MCP-74(Column Better freeze) and MCP-68(Mail and Freeze column)
                setflags_forfile_edit(False)
            End If
        Else
            ' Appending "`FC`" to the stored list lets its last entry match too, so each name is
            ' added only once, compared without case. Example: the list "`FCA`FCB" already holds
            ' "B".
            If InStr(1, frmmain.msfg1.get_TextMatrix(3, 16) & "`FC`", "`FC`" & Trim(FeatureName) & "`FC`", CompareMethod.Text) = 0 Then
                frmmain.msfg1.set_TextMatrix(3, 16, frmmain.msfg1.get_TextMatrix(3, 16) & "`FC`" & Trim(FeatureName))
                'MCP-74(Column Better freeze) and MCP-68(Mail and Freeze column)
                setflags_forfile_edit(False)
            End If
        End If
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "StoreUsedFeatureInFile", False, True)
    End Sub

    Public Function str_cut(ByRef arg_arr As String(,), ByVal StrTobeCut As String, Optional ByVal iCol As Integer = -1) As String()

        Dim strt_pos As Integer
        Dim word_pos As Integer
        Dim word_pos_BAK As Integer
        Dim ignore_pos As Integer
        Dim end_pos As Integer
        Dim start_ignore As String
        Dim end_ignore As String
        Dim seperator As String
        Dim iRetCol As Integer
        Dim UB As Integer
        Dim [Type] As String
        Dim s_t_r() As String

        On Error GoTo ErrHand
        [Type] = read_StrCutargs(arg_arr, "Type")
        ' Only the "SEPCUT" type is handled; any other type returns Nothing.
        Select Case UCase(Trim([Type]))
            Case "SEPCUT"
                seperator = read_StrCutargs(arg_arr, "Seperator")
                start_ignore = read_StrCutargs(arg_arr, "IgStrtvar")
                end_ignore = read_StrCutargs(arg_arr, "IgEndvar")
                ignore_pos = InStr(1, StrTobeCut, start_ignore, CompareMethod.Binary)
                ' Without the start-ignore marker, the string is cut with a plain Split.
                If ignore_pos = 0 Then
                    s_t_r = Split(StrTobeCut, seperator, , CompareMethod.Binary)
                    If StrTobeCut = "" Then
                        UB = -1
                    Else
                        UB = UBound(s_t_r)
                    End If
                    str_cut = s_t_r
                    Exit Function
                End If
                'this if loop  is to ignore the seperator inbetween igstart and igend.
                strt_pos = 1
                end_pos = InStr(1, StrTobeCut, seperator, CompareMethod.Binary)
                Do Until end_pos = 0
                    ignore_pos = InStr(strt_pos, StrTobeCut, start_ignore, CompareMethod.Binary)
                    'end of ignore char is found before an ignchar is true
                    If (ignore_pos < end_pos) And Not (ignore_pos = 0) Then
                        ' Cutting resumes after the position ignore_func returns, so separators
                        ' before it do not end a field.
                        iRetCol = ignore_func(StrTobeCut, strt_pos, start_ignore, end_ignore)
                        strt_pos = iRetCol + 1
                        GoTo Iterate
                        'end of the if condition--ignorechar is true
                    End If
                    'extend the str_cut() and assign the substring .
                    ReDim Preserve s_t_r(word_pos)
                    s_t_r(word_pos) = Mid(StrTobeCut, word_pos_BAK + 1, end_pos - word_pos_BAK - 1)
                    ' When iCol is set, cutting stops once field iCol is filled and fields 0 to
                    ' iCol are returned.
                    If word_pos = iCol And Not (iCol = -1) Then
                        str_cut = CType(Microsoft.VisualBasic.Compatibility.VB6.CopyArray(s_t_r), String())
                        Exit Function
                    End If
                    word_pos = word_pos + 1
                    word_pos_BAK = end_pos
                    strt_pos = end_pos + 1
Iterate:
                    end_pos = InStr(strt_pos, StrTobeCut, seperator, CompareMethod.Binary)
                Loop

                'the last substring of the string who is more than one will be
                'the part retrived after the seperator.
                ReDim Preserve s_t_r(word_pos)
                ' The text after the last separator used becomes the final field.
                s_t_r(word_pos) = Mid(StrTobeCut, word_pos_BAK + 1)
                str_cut = CType(Microsoft.VisualBasic.Compatibility.VB6.CopyArray(s_t_r), String())
        End Select
        Exit Function
ErrHand:
        msglog(Err.Description & Space(10) & "str_cut", False, True)
    End Function

End Module
