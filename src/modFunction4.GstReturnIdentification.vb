' Helpers for grid-based GST return data: reading and writing return grid cells, stamping or
' clearing an eReturnGen marker on category rows, choosing which return's web status to check,
' appending grid rows, building a percent-delimited command line from the forms grid, and laying
' out an import progress overlay. Routines that change a grid edit cells through the
' SetSpaceColSpecialStringValues or RemoveSpaceColSpecialStringValues helpers, then call GSTSave
' and setflags_forfile_edit(False) in that order. Every routine traps its own errors and logs them
' through msglog instead of raising them.
Option Strict Off
Option Explicit On

Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Module modFunction4

    ''' <summary>
    ''' Reads or writes one cell of a return grid and returns the read value, or "" after a write,
    ''' for an unknown RWType, or on error. When no grid is passed, it uses frmfbt.msfg1 if that
    ''' form is loaded and otherwise picks a frmmain.MSFGsw grid.
    ''' </summary>
    Public Function readwrite_GSTcomp(ByVal RWType As String, ByVal row As Integer, ByVal col As Integer, _
                                 Optional ByVal key As String = "", Optional ByVal keyval As String = "", _
                                 Optional ByRef Indexstr As String = "", Optional ByRef fbtRowNo As Integer = 0, _
                                 Optional ByVal tmpgrid As AxwingridCAERPV1.Axwingrid = Nothing, Optional ByVal FormName As String = "") As String
        '-------------------------------------------------------------------------------------
        ' PURPOSE: Read and write from/into comp0 string
        ' ARGUMENTS: RWType as R or W for reading and writing
        '            Row of row to read/write on
        '            Col of row to read/write on
        '            Key to look for
        '            keyval as value to write
        ' RETURNS: read/write result
        '-------------------------------------------------------------------------------------
        Dim part_value As Byte
        Dim sform As String
        Dim msfgIndex As Integer
        Dim i As Integer
        readwrite_GSTcomp = ""
        On Error GoTo ErrHandler
        If tmpgrid Is Nothing Then
            If IsFormLoaded("frmfbt", "") = True Then  ' to pass correct comp0 string to search in
                tmpgrid = frmfbt.msfg1
            Else
                ' Finds the frmmain.msfg1 row whose column 10 matches the value held at row 7,
                ' column 29.
                msfgIndex = searchforindex(frmmain.msfg1, Trim(frmmain.msfg1.TextMatrix(7, 29)), frmmain.msfg1.Rows - 1, 10, False, 0, "")
                ' Takes the number after "+" in column 17 as the MSFGsw index, so "X+3" gives 3.
                ' With no "+", InStr returns 0, so Val reads the whole string.
                i = Val(Mid(Trim(frmmain.msfg1.TextMatrix(msfgIndex, 17)), InStr(1, Trim(frmmain.msfg1.TextMatrix(msfgIndex, 17)), "+") + 1))
                tmpgrid = frmmain.MSFGsw(i)
            End If
        End If
        If RWType = "R" Then    'READ
            readwrite_GSTcomp = tmpgrid.TextMatrix(row, col)
        ElseIf RWType = "W" Then    'WRITE
            ' An empty or blank key overwrites the whole cell, while a key updates only that keyed
            ' value inside the cell.
            If Trim(key) = "" Then  'If key is "" replace content of the cell with keyval
                tmpgrid.TextMatrix(row, col) = keyval
            Else
                If FormName = "" Then
                    tmpgrid.TextMatrix(row, col) = SetSpaceColSpecialStringValues(tmpgrid.TextMatrix(row, col), key, keyval, 0)
                Else
                    ' The part index comes from the row's column 27 group id, JSONGRPID first and
                    ' PARENTGRPID second. If both are empty, part_value stays 0, the same as
                    ' calling without FormName.
                    sform = getSpaceColSpecialStringValues(tmpgrid.TextMatrix(row, 27), "JSONGRPID", 3)
                    If sform <> "" Then
                        part_value = return_part_value(sform, FormName)
                    Else    'to avoid selection of / incase of parent form group id
                        sform = getSpaceColSpecialStringValues(tmpgrid.TextMatrix(row, 27), "PARENTGRPID", 3)
                        If sform <> "" Then
                            part_value = return_part_value(sform, FormName)
                        End If
                    End If
                    tmpgrid.TextMatrix(row, col) = SetSpaceColSpecialStringValues(tmpgrid.TextMatrix(row, col), key, keyval, part_value)
                End If
            End If
            ' Only writes are saved and clear the edit flags; reads leave the grid and flags
            ' untouched.
            GSTSave()
            setflags_forfile_edit(False)
        End If
        Exit Function
ErrHandler:
        Call msglog(Err.Description & Space(10) & "readwrite_GSTcomp" & Space(10), False, True)
    End Function

    Public Sub UpdateAndRemove_eReturnIdentification(ByVal msfgSrc As AxwingridCAERPV1.Axwingrid, Optional ByVal msfgDest As AxwingridCAERPV1.Axwingrid = Nothing, _
                                                 Optional ByVal RemoveIdentification As Boolean = False, Optional ByVal GSTRGroupID As String = "", Optional ByVal GSTRGroupCategory As String = "")
        ' GrpId starts as "" so that the first source row is never skipped as a repeat.
        Dim i, jj As Integer, datfile, FormGroupID As String, GrpId As String = ""
        On Error GoTo ErrHandler
        If Trim(GSTRGroupID) <> "" Then
            'to be on parent Group ID(as only parent GSTRGroup id set)
            GSTRGroupID = Replace(GSTRGroupID, "_OF", "")
        End If
        If msfgDest Is Nothing Then msfgDest = msfgSrc
        If RemoveIdentification = False Then
            'update Categories
            For i = msfgSrc.Rows - 1 To 0 Step -1   'used for TnC (unique categories only)
                If InStr(1, msfgSrc.TextMatrix(i, 0), "+", CompareMethod.Text) = 0 Then Exit For
                If Trim(msfgSrc.TextMatrix(i, 0)) = GrpId Then Continue For
                GrpId = Trim(msfgSrc.TextMatrix(i, 0))
                ' Category rows sit above the form rows, so the scan stops at the first row whose
                ' column 0 contains "+".
                For jj = 0 To msfgDest.Rows - 1
                    ' check to avoid traversing forms as cat is first thing on top of forms
                    If InStr(1, msfgDest.TextMatrix(jj, 0), "+") > 0 Then Exit For
                    If Trim(msfgDest.TextMatrix(jj, 17)) = GrpId Then
                        ' Stamps the current date and time under the eReturnGen key in column 35
                        ' of the first category row whose column 17 matches the group.
                        msfgDest.TextMatrix(jj, 35) = SetSpaceColSpecialStringValues(msfgDest.TextMatrix(jj, 35), "eReturnGen", Format(Now, "dd-MMM-yyyy hh:mm:ss tt"), 0)
                        Exit For
                    End If
                Next
            Next
        Else
            'update form in same group to remove
            If GSTRGroupCategory = "" And GSTRGroupID <> "" Then
                'below snippet to set arg grid if category not passed and if loading and remove
                For jj = 0 To msfgDest.Rows - 1
                    ' check to avoid traversing forms as cat is first thing on top of forms
                    If InStr(1, msfgDest.TextMatrix(jj, 0), "+") > 0 Then Exit For
                    If InStr(1, msfgDest.TextMatrix(jj, 27), "$%DATFILE$%", CompareMethod.Text) > 0 Then
                        datfile = getSpaceColSpecialStringValues(Trim(msfgDest.TextMatrix(jj, 27)), "DATFILE", 0)
                        ' Wrapping the path in backslashes gives whole-segment matching: File
                        ' "FORM_A\B" becomes "\A\B\", which matches group "B" but not "A\B"
                        ' fragments such as "\AB\".
                        FormGroupID = "\" & Trim(Replace(getArgColVal("File", datfile), "FORM_", "", , , vbTextCompare)) & "\"
                        If InStr(1, FormGroupID, "\" & GSTRGroupID & "\", CompareMethod.Text) > 0 Then
                            GSTRGroupCategory = Trim(getArgColVal("Category", datfile))
                            Exit For    'exit on getting cat
                        End If
                    End If
                Next
            End If
            If GSTRGroupCategory <> "" Then ' So that blank("") category is ignored
                ' jj still holds the index where the scan above ended and is passed to
                ' searchforcategory together with the category.
                jj = searchforcategory(msfgDest, GSTRGroupCategory, jj, 0, "")
                ' Clears eReturnGen from the run of consecutive rows whose column 14 equals the
                ' category and stops at the first row that differs.
                For i = jj To msfgDest.Rows - 1
                    If Trim(msfgDest.TextMatrix(i, 14)) = GSTRGroupCategory Then
                        msfgDest.TextMatrix(i, 35) = RemoveSpaceColSpecialStringValues(msfgDest.TextMatrix(i, 35), "eReturnGen")
                    Else
                        Exit For
                    End If
                Next
            End If
        End If
        GSTSave()
        setflags_forfile_edit(False)
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "UpdateAndRemove_eReturnIdentification", False, True)  '-- don't erase msg
    End Sub

    ''' <summary>
    ''' Finds the first GSTR return, in listed order, that is not completed and has a web-method
    ''' JSON status other than blank, P or PE, and then runs one web status check for it.
    ''' </summary>
    Public Sub GST_CheckAllRetstatus(Optional ByRef avoid_nxt_process As Byte = 0)
        Dim arrStr() As String, GSTRId, indexstr As String, sts_dt_tm As Date, str As String = "", i, jj As Integer
        On Error GoTo ErrHandler
        Call FormIn_FormsTextbox("GSTR", True, str)
        ' For the annual return, the caption formula adds "9A" or "9" to the comma list. Any other
        ' caption adds nothing.
        If special_sw_name = "GSTANNUAL" Then
            If get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GC_GSTR9_9A_CAPTION", "")) = "GSTR-9A" Then
                If Trim(str) = "" Then
                    str = "9A"
                Else
                    str = str & "," & "9A"
                End If
            ElseIf get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GC_GSTR9_9A_CAPTION", "")) = "GSTR-9/9C" Then
                If Trim(str) = "" Then
                    str = "9"
                Else
                    str = str & "," & "9"
                End If
            End If
        End If
        arrStr = Split(Trim(str), ",")
        ' Split of an empty string still yields one empty element, so jj = -1 keeps the loop from
        ' checking a bare "GSTR".
        If Trim(str) = "" Then
            jj = -1
        Else
            jj = UBound(arrStr)
        End If
        For i = 0 To jj
            GSTRId = "GSTR" & arrStr(i)
            ' Completed returns are skipped through the nextret label at the bottom of the loop.
            If is_gst_return_completed(GSTRId, False) = True Then GoTo nextret

            indexstr = SetAndGetGST_EreturnStatus("R", GSTRId, "", "", -1, "", Nothing, 0, False)
            If UCase(Trim(getSpaceColSpecialStringValues(indexstr, "JSONSTATUS", 0))) <> "" And _
               UCase(Trim(getSpaceColSpecialStringValues(indexstr, "JSONSTATUS", 0))) <> "P" And _
               UCase(Trim(getSpaceColSpecialStringValues(indexstr, "JSONSTATUS", 0))) <> "PE" And _
               UCase(Trim(getSpaceColSpecialStringValues(indexstr, "METHOD", 0))) = "WEB" Then
                If Trim(getSpaceColSpecialStringValues(indexstr, "STS_CK_DT_TM", 0)) <> "" Then
                    sts_dt_tm = getSpaceColSpecialStringValues(indexstr, "STS_CK_DT_TM", 0)
                    ' If the last status check was less than 15 minute boundaries ago, the whole
                    ' sub exits without checking later returns. For example, last 10:00 and now
                    ' 10:14 gives 14 and exits, while 10:15 gives 15 and runs the check.
                    If DateDiff("n", CDate(Format(sts_dt_tm, "dd-MMM-yyyy HH:mm:ss")), CDate(Format(Now, "dd-MMM-yyyy HH:mm:ss"))) < 15 Then
                        Exit Sub
                    End If
                End If
                GST_CheckEreturnStatusweb("TAXFILEOPEN", GSTRId, avoid_nxt_process, False)
                ' At most one web status check is made per call.
                Exit For
            End If
nextret:
        Next
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "GST_CheckAllRetstatus", False, True)  '-- don't erase msg
    End Sub


    ''' <summary>
    ''' Appends source rows StartRow through EndRow to the end of the destination grid. The -1
    ''' defaults select every source row.
    ''' </summary>
    Public Sub CopyRowsFrmSrcToDestGrd(ByVal msfgSrc As AxwingridCAERPV1.Axwingrid, ByVal msfgDest As AxwingridCAERPV1.Axwingrid, Optional ByVal StartRow As Integer = -1, Optional ByVal EndRow As Integer = -1)
        'old frmfbt code created this function to copy frm frmfbt grid TO frmmain grid
        Dim i, J, K, SrcNoOfCols As Integer
        On Error GoTo ErrHandler
        If StartRow = -1 Then StartRow = 0
        If EndRow = -1 Then EndRow = msfgSrc.Rows - 1
        SrcNoOfCols = msfgSrc.Cols
        For J = StartRow To EndRow
            msfgDest.Rows = msfgDest.Rows + 1
            i = msfgDest.Rows - 1
            ' Copies only the columns both grids share: with 40 source columns and 36 destination
            ' columns, columns 0 to 35 are copied.
            For K = 0 To msfgDest.Cols - 1
                If K >= SrcNoOfCols Then Exit For
                msfgDest.TextMatrix(i, K) = msfgSrc.TextMatrix(J, K)
            Next
        Next
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "CopyRowsFrmSrcToDestGrd", False, True)  '-- don't erase msg
    End Sub

    ''' <summary>
    ''' Builds Commandline as %label%value%label% for each forms-grid row from row 1 on, with the
    ''' label taken from column 1 and the value from column 6.
    ''' </summary>
    Public Sub PrepareCmndlneFormsLable(ByRef Commandline As String)
        'retrieve command lne forms and labels
        Dim i As Integer
        Dim s, fval1, fval As String
        Dim sCmd As String = ""
        On Error GoTo ErrHandlercommandline
            For i = 1 To MDIItax.MSFGforms.Rows - 1
                fval = ""
                ' For a "^"-separated value, each piece before a "^" is kept. Numeric pieces lose
                ' their commas and ".00", so "1,000.00^abc^" becomes "1000^abc^", and the trailing
                ' "^" is trimmed afterwards.
                If InStr(1, MDIItax.MSFGforms.TextMatrix(i, 6), "^", CompareMethod.Binary) > 0 Then
                    s = Trim(MDIItax.MSFGforms.TextMatrix(i, 6))
                    While InStr(1, s, "^", CompareMethod.Binary) > 0
                        'extract value from the string
                        fval1 = Mid(s, 1, InStr(1, s, "^", CompareMethod.Binary) - 1)
                        If IsNumeric(fval1) Then
                            fval1 = Replace(fval1, ",", "")
                            fval1 = Replace(fval1, ".00", "")
                        End If
                        fval = fval & fval1 & "^"
                        s = Mid(s, InStr(1, s, "^", CompareMethod.Binary) + 1)
                    End While
                    If Mid(fval, Len(fval)) = "^" Then fval = Mid(fval, 1, Len(fval) - 1)

                Else
                    If IsNumeric(MDIItax.MSFGforms.TextMatrix(i, 6)) Then
                        fval = Replace(MDIItax.MSFGforms.TextMatrix(i, 6), ",", "")
                        fval = Replace(fval, ".00", "")
                    Else : fval = MDIItax.MSFGforms.TextMatrix(i, 6)
                    End If
                End If
                ' A single space counts as an empty value, so the entry becomes %label%%label%.
                If fval = " " Then fval = ""
                sCmd = sCmd & "%" & MDIItax.MSFGforms.TextMatrix(i, 1) & "%" & _
                fval & "%" & MDIItax.MSFGforms.TextMatrix(i, 1) & "%"
            Next i
            Commandline = sCmd
        Exit Sub
ErrHandlercommandline:
        Call msglog(Err.Description & Space(10) & "PrepareCmndlneFormsLable", False, True)
    End Sub

    ''' <summary>
    ''' Sizes the progress frame to frmfbt, sets the message for a JSON import or a paper-return
    ''' download, and shows a marquee progress bar above it.
    ''' </summary>
    Private Sub SetDesignForJsonImport(Optional ByVal GetPaperreturn As Boolean = False)
        On Error GoTo ErrHandler
        Dim strText As String
        With frmfbt
            .fraprogress.Height = .Height
            .fraprogress.Width = .Width
            .fraprogress.Top = .Top
            .fraprogress.Left = .Left
            If GetPaperreturn = False Then
                strText = "Importing data from JSON file..."
            Else
                strText = "Process of downloading data and generating MS Word file is in progress.  It may take a few minutes. Please wait..."
            End If
            .lblimporttext.Text = strText
            .Progressbar_import.Width = .lblimporttext.Width
            'below code id to set Progressbar in middle. but only prg width (left)
            .Progressbar_import.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Screen.PrimaryScreen.Bounds.Width) / 2 - VB6.PixelsToTwipsX(.Progressbar_import.Width) / 2)

            'below code id to set Progressbar in middle. (top)
            .Progressbar_import.Top = VB6.TwipsToPixelsY((VB6.PixelsToTwipsY(Screen.PrimaryScreen.Bounds.Height) / 2) - (VB6.PixelsToTwipsY(.Progressbar_import.Height) / 2) - 1000)

            .Progressbar_import.Maximum = 100
            .Progressbar_import.Value = 0
            .Progressbar_import.Style = ProgressBarStyle.Marquee
            'position label above progress bar
            .lblimporttext.Left = .Progressbar_import.Left
            ' Places the label one bar height plus 10 twips above the bar's top.
            .lblimporttext.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(.Progressbar_import.Top) - VB6.PixelsToTwipsY(.Progressbar_import.Height) - 10)
            .Progressbar_import.Visible = True
            .fraprogress.Visible = True
            .fraprogress.BringToFront()
            ' After BringToFront, the frame is hidden and shown again, and Refresh repaints the
            ' form straight away.
            .fraprogress.Visible = False
            .fraprogress.Visible = True
            .Refresh()
        End With
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "SetDesignForJsonImport", False, True)
    End Sub

End Module
