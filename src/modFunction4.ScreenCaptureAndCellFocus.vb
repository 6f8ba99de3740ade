' Keeps a database-level access stamp in SQL Server extended properties. Sets a toolbar icon from
' a formula result, and saves a screen or form capture as a bitmap. Also decides whether a grid
' cell should be skipped for focus, aligns grid rows from markers held in hidden columns, starts
' an external PAN validator, shortens names at word boundaries, and reads clipboard text with
' retries. Methods read their grid rules from fixed columns (10, 11, 15, 17, 19, 27) of msfg1
' rows. Every method logs failures through msglog instead of raising them, so callers get a
' default result (False, Nothing or an unchanged state) on error.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Module modFunction4
    Public Sub CheckSQLExtendedProperty(ByVal sqlcon As ADODB.Connection)
        On Error GoTo ErrHandler
        Dim sqlstr As String, rsview As ADODB.Recordset
        Dim dpIDENTTY As String, ExistingExndProp As String
        Dim LastAccessdate As String, KeyDatec As String
        dpIDENTTY = ""
        KeyDatec = ""
        ' dpIDENTTY and KeyDatec start empty and are passed here first; whatever dpIDENTTY holds
        ' afterwards is the value stored as the 'dpIDENTTY' property when it is first created.
        Merge_DP_Detail_FIles(dpIDENTTY, KeyDatec)
        rsview = New ADODB.Recordset()
        ' With every level argument left as default, fn_listextendedproperty lists properties
        ' attached to the database itself, so this finds the stamp for the whole database, not for
        ' a table or column.
        sqlstr = "SELECT cast(value as varchar) FROM fn_listextendedproperty(default, default, default, default, default, default, default) where name='LastAccesseddate'"
        rsview.Open(sqlstr, sqlcon, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
        If rsview.EOF = False Then
            LastAccessdate = rsview.Fields(0).Value
            ' Both sides are cut to day precision by formatting and reparsing. The stamp is
            ' rewritten on the first day of any month, or when more than 32 days have passed; e.g.
            ' a stored value 35 days old gives 35 > 32 and triggers the update.
            If DateAndTime.Day(CDate(VB6.Format(Today, "DD-MMM-YYYY"))) = 1 Or DateDiff(Microsoft.VisualBasic.DateInterval.Day, CDate(VB6.Format(LastAccessdate, "DD-MMM-YYYY")), CDate(VB6.Format(Today, "DD-MMM-YYYY"))) > 32 Then
                ' The stamp is written with dots as time separators; the same format is used when
                ' the property is first added.
                sqlstr = "EXEC sp_updateextendedproperty 'LastAccesseddate','" & Format(Now, "dd-MM-yy hh.mm.ss") & "'"
                sqlcon.Execute(sqlstr)
            End If
        Else
            ' Single quotes are doubled so the value cannot end the SQL string literal early.
            sqlstr = "EXEC sp_addextendedproperty @name = 'dpIDENTTY',@value = '" & Replace(dpIDENTTY, "'", "''") & "'"
            sqlcon.Execute(sqlstr)
            sqlstr = "EXEC sp_addextendedproperty @name = 'LastAccesseddate',@value = '" & Format(Now, "dd-MM-yy hh.mm.ss") & "'"
            sqlcon.Execute(sqlstr)
        End If
        rsview.Close()
        Exit Sub
ErrHandler:
        ' A failed Open or Execute lands here, and close_recordsetcommon releases rsview, which
        ' the normal path closes itself.
        msglog(Err.Description & Space(10) & "CheckSQLExtendedProperty")
        close_recordsetcommon(rsview)
    End Sub
    Public Sub ChangePaperReturnIcon(ByRef Toolbar As System.Windows.Forms.ToolStrip, ByVal default_pprReturn_image As String, ByVal new_pprReturn_image As String, ByVal strtag As String, Optional ByRef Ereturn As Boolean = False)
        Dim pprItrFormula As String, ArgAry() As Object, save_frow As Int32
        Dim subprocname As String
        On Error GoTo Err_
        ' frow is shared module state; it is zeroed while the formula is evaluated and restored on
        ' both the normal and the error path, so callers see it unchanged.
        save_frow = frow : frow = 0
        ' The default image and tooltip are always applied first, so the button falls back to the
        ' plain state whenever the later checks do not pass.
        Toolbar.Items(toolbar_index(Toolbar, strtag)).Image = ImageFromFile(curdir1 & "\Icons\" & default_pprReturn_image)
        Toolbar.Items(toolbar_index(Toolbar, strtag)).ToolTipText = "Paper Return[F8]"

        If itr_alreadyentered <> "" Then
            ' The constant name takes two pairs of characters from AssYear; for an AssYear shaped
            ' like 2015-2016, positions 3-4 give 15 and 8-9 give 16, so the name ends in 1516.
            pprItrFormula = "ITR_eRetCompulsoryFormula_" & Mid(AssYear, 3, 2) & Mid(AssYear, 8, 2)
            subprocname = "" : pprItrFormula = GetGlobalConstantValue(pprItrFormula, subprocname)
            ' The formula result is trimmed and upper-cased, so any casing of true switches the
            ' icon and tooltip to the mandatory-e-return state.
            If Trim(UCase(get_result_from_formula(frmmain.msfg1, pprItrFormula))) = "TRUE" Then
                Toolbar.Items(toolbar_index(Toolbar, strtag)).Image = ImageFromFile(curdir1 & "\Icons\" & new_pprReturn_image)
                Toolbar.Items(toolbar_index(Toolbar, strtag)).ToolTipText = "Paper return [F8]. e-Return is mandatory(Rule 12)"
            End If
        End If
        frow = save_frow
        Exit Sub
Err_:
        frow = save_frow
        msglog(Err.Description & Space(10) & "ChangePaperReturnIcon")
    End Sub
    ''' <summary>
    ''' Copies the button's Tag into its Text. CurAction is only used in the error log.
    ''' </summary>
    Public Sub PicBtnTransform(ByVal picCur As System.Windows.Forms.Button, ByRef CurAction As Byte)
        On Error GoTo Err_
        Dim picCurTag As String : picCurTag = picCur.Tag
        ' Removing ampersands shortens the text by exactly one only when the tag holds a single &;
        ' that one is doubled so it shows literally (e.g. "Save & Exit" becomes "Save && Exit").
        ' Tags with two or more ampersands pass through unchanged.
        If Len(Replace(picCurTag, "&", "", , , vbTextCompare)) = Len(picCurTag) - 1 Then picCurTag = Replace(picCurTag, "&", "&&", , , vbTextCompare)
        picCur.Text = picCurTag
        Exit Sub
Err_:
        msglog(Err.Description & Space(10) & "PicBtnTransform CurAction=" & CurAction & " form=" & picCur.FindForm.Name)
    End Sub

    ''' <summary>
    ''' Returns True when the text after the last "|||" parses as a date within 3 minutes of now.
    ''' DateDiff counts minute boundaries, and a time in the future gives a negative difference,
    ''' which also passes. No separator, or an unparsable tail that is logged here, leaves the
    ''' result False.
    ''' </summary>
    Public Function TimeDiffWithinThreeMinutes(ByVal msgStr As String) As Boolean
        On Error GoTo Err_
        Dim tmpStr As String
        If InStr(1, msgStr, "|||") > 0 Then
            tmpStr = Mid(msgStr, InStrRev(msgStr, "|||") + 3)
            If DateDiff(Microsoft.VisualBasic.DateInterval.Minute, CDate(tmpStr), CDate(Format(Now, "dd-MMM-yyyy hh:mm:ss tt"))) <= 3 Then
                TimeDiffWithinThreeMinutes = True
            End If
        End If
        Exit Function
Err_:
        msglog(Err.Description & Space(10) & "TimeDiffWithinThreeMinutes")
    End Function
    ''' <summary>
    ''' Returns Nothing after logging if CaptureWindow fails.
    ''' </summary>
    Public Function CaptureForm(ByRef FrmSrc As Object) As System.Drawing.Image
        On Error GoTo Err_
        CaptureForm = CaptureWindow(FrmSrc)
        Exit Function
Err_:
        msglog(Err.Description & Space(10) & "CaptureForm")
    End Function

    ''' <summary>
    ''' Because SavePath is ByRef, a caller that passes an empty variable gets CurUserAPPpath
    ''' written back into it.
    ''' </summary>
    Public Sub currentWindowPrintScreen(ByVal FullScreen As Boolean, Optional ByRef SavePath As String = "", Optional ByRef FrmSrc As Object = Nothing)
        On Error GoTo Err_
        Dim oFSO As New Scripting.FileSystemObject
        Dim img As System.Drawing.Image
        If SavePath = "" Then
            SavePath = CurUserAPPpath
        End If
        ' The old bitmap is deleted before capturing, so a failed capture leaves no stale file at
        ' that path.
        If oFSO.FileExists(SavePath & "\QM_Printscreen.bmp") Then
            oFSO.DeleteFile(SavePath & "\QM_Printscreen.bmp", False)
        End If
        If FullScreen = True Then
            img = CaptureScreen()
            img.Save(SavePath & "\QM_Printscreen.bmp")
        Else
            ' If CaptureForm returned Nothing, the Save call raises and the handler logs it, so no
            ' file is written.
            img = CaptureForm(FrmSrc)
            img.Save(SavePath & "\QM_Printscreen.bmp")
        End If
        oFSO = Nothing
        Exit Sub
Err_:
        oFSO = Nothing
        msglog(Err.Description & Space(10) & "currentWindowPrintScreen")
    End Sub
    ''' <summary>
    ''' A cell counts as locked when the validity code from columns 11 and 15 starts with W. It also
    ''' counts when the code starts with L and column 10 has no "P" control for this column. A third
    ''' case is a row whose column 17 contains "+", where the locked column is the one numbered
    ''' after the last comma in column 11.
    ''' </summary>
    Public Function IsCellLocked_ForSetFocus(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByRef RowNo As Integer, ByRef ClNo As Integer) As Boolean
        Dim lngtmp As String, locktmp As String
        Dim co_N As Integer
        On Error GoTo ErrHandler
        IsCellLocked_ForSetFocus = False
        lngtmp = UCase(Trim(checkfordatavalidity(Trim(msfg1.TextMatrix(RowNo, 11)), Trim(msfg1.TextMatrix(RowNo, 15)), ClNo)))
        If Mid(lngtmp, 1, 1) = "W" Then
            IsCellLocked_ForSetFocus = True
        ElseIf Mid(lngtmp, 1, 1) = "L" Then
            If Not ThisColHasControl(msfg1.TextMatrix(RowNo, 10), "P", ClNo) Then
                IsCellLocked_ForSetFocus = True
            End If
        End If
        If IsCellLocked_ForSetFocus = False Then
            If InStr(1, Trim(msfg1.TextMatrix(RowNo, 17)), "+") > 0 Then
                ' The column number is the text after the last comma; e.g. column 11 holding
                ' "a,b,7" gives 7, and a non-numeric tail raises into the handler, which returns
                ' the value set so far.
                co_N = CShort(Mid(msfg1.TextMatrix(RowNo, 11), InStrRev(msfg1.TextMatrix(RowNo, 11), ",") + 1))
                If ClNo = co_N Then IsCellLocked_ForSetFocus = True
            End If
        End If
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "IsCellLocked_ForSetFocus")
    End Function
    ''' <summary>
    ''' Only column 1 can return True. When column 17 is neither empty nor "-", the target column is
    ''' the number after the last comma in column 11. It returns True when column 17 has a "+", or
    ''' the target column has zero width, or its validity code starts with L or W. Otherwise the
    ''' "$%LW$%" marker in column 27 decides.
    ''' </summary>
    Public Function SetFocusToFieldNameCell(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal rw As Integer, ByVal cl As Integer) As Boolean
        Dim lngtmp As String, ctmp As Integer
        On Error GoTo ErrHandler
        SetFocusToFieldNameCell = False
        If cl = 1 Then
            If Trim(msfg1.TextMatrix(rw, 17)) <> "-" And Trim(msfg1.TextMatrix(rw, 17)) <> "" Then
                ctmp = CShort(Mid(msfg1.TextMatrix(rw, 11), InStrRev(msfg1.TextMatrix(rw, 11), ",") + 1))
                If InStr(1, Trim(msfg1.TextMatrix(rw, 17)), "+") = 0 Then
                    ' A zero-width target column is hidden, so focus stays on the name cell.
                    If check_condition_cdbl(0, Trim(msfg1.ColWidth(ctmp)), "EQUAL") = True Then SetFocusToFieldNameCell = True : Exit Function
                    lngtmp = checkfordatavalidity(Trim(msfg1.TextMatrix(rw, 11)), Trim(msfg1.TextMatrix(rw, 15)), ctmp)
                    If UCase(Trim(Mid(lngtmp, 1, 1))) = "L" Or UCase(Trim(Mid(lngtmp, 1, 1))) = "W" Then SetFocusToFieldNameCell = True : Exit Function
                Else
                    SetFocusToFieldNameCell = True : Exit Function
                End If
            ElseIf InStr(1, Trim(msfg1.TextMatrix(rw, 27)), "$%LW$%", vbTextCompare) > 0 Then
                SetFocusToFieldNameCell = True : Exit Function
            End If
        End If
        Exit Function
ErrHandler:
        msglog(Err.Description & " SetFocusToFieldNameCell ")
    End Function

    ''' <summary>
    ''' Alignment depends on a marker in SpacesColVal, which defaults to column 27, and on whether
    ''' column 19 contains "F" (frmindex 1). Visible data columns are 1-5 and then 36 upward.
    ''' RangeLastRow -1 aligns only row rw, one cell at a time; any other value aligns the block
    ''' from rw down to RangeLastRow through Col, ColSel and RowSel.
    ''' </summary>
    Public Sub AlignMiddleRight(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal rw As Integer, Optional ByVal RangeLastRow As Integer = -1, Optional ByVal SpacesColVal As String = "")
        Dim ctr1 As Integer, maxcol As Integer, frmindex As Byte, sqlstr As String
        On Error GoTo ErrHandler
        If InStr(1, msfg1.TextMatrix(rw, 19), "F") > 0 Then frmindex = 1
        maxcol = totalsubwindowcolumns
        ' Row must be set before Col/RowSel so that the selection and per-cell alignment are
        ' anchored on rw.
        msfg1.Row = rw
        If SpacesColVal = "" Then SpacesColVal = msfg1.TextMatrix(rw, 27)
        ' Right marker: column 1 is left-aligned (centred when frmindex is 1), column 3 is
        ' left-aligned when frmindex is 1, and the rest are right-aligned. If neither marker is
        ' present, nothing is realigned.
        If InStr(1, SpacesColVal, "$%ALIGN_R$%", vbTextCompare) > 0 Then
            If frmindex = 0 Then
                If RangeLastRow <> -1 Then
                    msfg1.Col = 1
                    msfg1.RowSel = RangeLastRow
                    msfg1.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignLeftCenter
                    msfg1.Col = 2 : msfg1.ColSel = 5
                    msfg1.RowSel = RangeLastRow
                    msfg1.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignRightCenter
                    ' The block from column 36 is touched only when the grid is wider than 35
                    ' columns.
                    If msfg1.Cols > 35 Then
                        msfg1.Col = 36 : msfg1.ColSel = 36 + maxcol
                        msfg1.RowSel = RangeLastRow
                        msfg1.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignRightCenter
                    End If
                Else
                    ' Counters above 5 map to grid column 30+ctr1; e.g. maxcol 8 aligns columns
                    ' 1-5, then 36, 37 and 38.
                    For ctr1 = 1 To maxcol
                        If ctr1 = 1 Then
                            msfg1.Col = ctr1 : msfg1.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignLeftCenter
                        ElseIf ctr1 > 5 Then
                            msfg1.Col = 30 + ctr1 : msfg1.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignRightCenter
                        Else
                            msfg1.Col = ctr1 : msfg1.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignRightCenter
                        End If
                    Next

                End If
            Else
                If RangeLastRow <> -1 Then
                    msfg1.Col = 1
                    msfg1.RowSel = RangeLastRow
                    msfg1.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignCenterCenter
                    msfg1.Col = 2
                    msfg1.RowSel = RangeLastRow
                    msfg1.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignRightCenter
                    msfg1.Col = 3
                    msfg1.RowSel = RangeLastRow
                    msfg1.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignLeftCenter
                    msfg1.Col = 4 : msfg1.ColSel = 5
                    msfg1.RowSel = RangeLastRow
                    msfg1.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignRightCenter
                    If msfg1.Cols > 35 Then
                        msfg1.Col = 36 : msfg1.ColSel = 36 + maxcol
                        msfg1.RowSel = RangeLastRow
                        msfg1.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignRightCenter
                    End If
                Else
                    For ctr1 = 1 To maxcol
                        If ctr1 = 1 Then
                            msfg1.Col = ctr1 : msfg1.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignCenterCenter
                        ElseIf ctr1 = 3 Then
                            msfg1.Col = ctr1 : msfg1.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignLeftCenter
                        ElseIf ctr1 > 5 Then
                            msfg1.Col = 30 + ctr1 : msfg1.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignRightCenter
                        Else
                            msfg1.Col = ctr1 : msfg1.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignRightCenter
                        End If
                    Next
                End If
            End If
        ElseIf InStr(1, SpacesColVal, "$%ALIGN_M$%", vbTextCompare) > 0 Then
            If frmindex = 0 Then
                If RangeLastRow <> -1 Then
                    msfg1.Col = 1
                    msfg1.RowSel = RangeLastRow
                    msfg1.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignLeftCenter
                    msfg1.Col = 2 : msfg1.ColSel = 5
                    msfg1.RowSel = RangeLastRow
                    msfg1.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignCenterCenter
                    If msfg1.Cols > 35 Then
                        msfg1.Col = 36 : msfg1.ColSel = 36 + maxcol
                        msfg1.RowSel = RangeLastRow
                        msfg1.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignCenterCenter
                    End If
                Else

                    For ctr1 = 1 To maxcol
                        If ctr1 = 1 Then
                            msfg1.Col = ctr1 : msfg1.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignLeftCenter
                        ElseIf ctr1 > 5 Then
                            msfg1.Col = 30 + ctr1 : msfg1.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignCenterCenter
                        Else
                            msfg1.Col = ctr1 : msfg1.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignCenterCenter
                        End If
                    Next
                End If
            Else
                If RangeLastRow <> -1 Then
                    msfg1.Col = 3
                    msfg1.RowSel = RangeLastRow
                    msfg1.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignLeftCenter
                    msfg1.Col = 1 : msfg1.ColSel = 2
                    msfg1.RowSel = RangeLastRow
                    msfg1.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignCenterCenter
                    msfg1.Col = 4 : msfg1.ColSel = 5
                    msfg1.RowSel = RangeLastRow
                    msfg1.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignCenterCenter
                    If msfg1.Cols > 35 Then
                        msfg1.Col = 36 : msfg1.ColSel = 36 + maxcol
                        msfg1.RowSel = RangeLastRow
                        msfg1.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignCenterCenter
                    End If
                Else
                    For ctr1 = 1 To maxcol
                        If ctr1 = 3 Then
                            msfg1.Col = ctr1 : msfg1.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignLeftCenter
                        ElseIf ctr1 > 5 Then
                            msfg1.Col = 30 + ctr1 : msfg1.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignCenterCenter
                        Else
                            msfg1.Col = ctr1 : msfg1.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignCenterCenter
                        End If
                    Next
                End If
            End If
        End If
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "AlignMiddleRight" & Space(10))
    End Sub
    ''' <summary>
    ''' Works only when ay_First_part is 2015 or later. It stops if the bill is open by another
    ''' user, or, when InstalledSetupOption is 2, if the feature check fails; otherwise it shows a
    ''' message and starts the validator.
    ''' </summary>
    Public Sub RunMassPANValidator()
        On Error GoTo Err_
        If ay_First_part >= 2015 Then
            If frmmain.BillInfoOpenedByOtherUser(False, "", False, False, False, 1) Then Exit Sub
            ' Both conditions must hold for this early exit; the nested single-line If acts as an
            ' And.
            If InstalledSetupOption = 2 Then If Not ChkFeatureAvailable(frmmain, "OTHERS", True, False) Then Exit Sub
            MsgWelrezo("1380")
            ' The validator receives one pipe-separated argument: assessment year, data folder and
            ' the PANvalidStr constant.
            CheckAndShell(curdir1 & "\SupportPrg\MassPANValidator\PANValidation.exe", AssYear & "|" & data_folder_path & "|" & GetGlobalConstantValue("PANvalidStr"), False, AppWinStyle.NormalFocus, -1, "")
        Else
            ' Earlier years get message 585 with its pipe-separated parameter names and values.
            MsgWelrezo("585", "FromYear | Mid", "2015|2016")
        End If
        Exit Sub
Err_:
        msglog(Err.Description & Space(10) & "RunMassPANValidator")
    End Sub

    ''' <summary>
    ''' Shortens a name to at most imax characters without splitting a word. Names already within
    ''' imax are returned as they are; imax is read but never changed.
    ''' </summary>
    Public Function NameWordWiseTrim(ByRef sCustName As String, ByRef imax As Integer) As String
        Dim spos2 As Integer, spos1 As Integer, NameTmp As String, PosToTake As Integer
        On Error GoTo Err_
        NameWordWiseTrim = sCustName
        If Len(sCustName) > imax Then
            ' Taking one extra character lets the check below see whether the cut falls exactly at
            ' a word end.
            NameTmp = Mid(sCustName, 1, imax + 1)
            ' Because NameTmp has imax+1 characters, these searches look only at the last
            ' character; a space or dot there means the first imax characters end on a word
            ' boundary.
            If InStr(imax + 1, NameTmp, " ") = 0 Then
                If InStr(imax + 1, NameTmp, ".") = 0 Then
                    spos2 = InStrRev(NameTmp, " ")
                    spos1 = InStrRev(NameTmp, ".")
                    ' Cuts before the last space or dot; e.g. "ALPHA BETA" with imax 8 gives
                    ' "ALPHA BET", the last space is at 6, and the result is "ALPHA". With neither
                    ' present, the first imax characters are kept. Equal non-zero positions cannot
                    ' occur, so these cases cover every input.
                    If spos2 > spos1 Then
                        PosToTake = spos2
                    ElseIf spos2 < spos1 Then
                        PosToTake = spos1
                    ElseIf spos2 = 0 And spos1 = 0 Then
                        PosToTake = imax + 1
                    End If
                    NameTmp = Mid(NameTmp, 1, PosToTake - 1)
                Else
                    NameTmp = Mid(NameTmp, 1, imax)
                End If
            Else
                NameTmp = Mid(NameTmp, 1, imax)
            End If
            NameWordWiseTrim = NameTmp
        End If
        Exit Function
Err_:
        msglog(Err.Description & Space(10) & "NameWordWiseTrim")
    End Function

    ''' <summary>
    ''' With LinkFormat 0 it reads plain text; otherwise it reads that TextDataFormat. When that
    ''' text holds a file SourceURL, the source file path is extracted instead. Proc_name is used
    ''' only in the error log.
    ''' </summary>
    Public Function ClipBoardText(ByVal Proc_name As String, Optional ByRef LinkFormat As Integer = 0, _
                                    Optional ByVal Retrycount_if_val_empty As Int32 = 0) As String
        Dim ClipBoTxt As String, retrycount As Int32, OleObj_ As String
        Dim errRetryCount As Byte
        On Error GoTo Err_
        OleObj_ = "" : ClipBoTxt = ""
Retry:
        If LinkFormat = 0 Then
            ClipBoTxt = My.Computer.Clipboard.GetText(TextDataFormat.Text)
        Else
            ClipBoTxt = My.Computer.Clipboard.GetText(LinkFormat)
            ' The ProgId marker only records a prefix; it is applied only when a SourceURL is also
            ' found.
            If InStr(ClipBoTxt, "<meta name=ProgId content=Excel.Sheet>", vbTextCompare) > 0 Then
                OleObj_ = "Excel"
            End If
            If InStr(ClipBoTxt, "SourceURL:file:///", vbTextCompare) > 0 Then
                ClipBoTxt = Mid(ClipBoTxt, InStr(ClipBoTxt, "SourceURL:file:///", vbTextCompare) + Len("SourceURL:file:///"))
                If InStr(ClipBoTxt, " ", vbTextCompare) > 0 Then ClipBoTxt = Mid(ClipBoTxt, 1, InStr(ClipBoTxt, " ", vbTextCompare) - 1)
                If InStr(ClipBoTxt, "<html", vbTextCompare) > 0 Then ClipBoTxt = Mid(ClipBoTxt, 1, InStr(ClipBoTxt, "<html", vbTextCompare) - 1)
                ClipBoTxt = ClipBoTxt.Replace(vbCrLf, "").Replace(vbCr, "").Replace(vbLf, "")
                ClipBoTxt = ClipBoTxt.Trim
                getEncoded_character(ClipBoTxt)
                If System.IO.File.Exists(ClipBoTxt) Then
                    ClipBoTxt = System.IO.Path.GetDirectoryName(ClipBoTxt) & "\[" & System.IO.Path.GetFileName(ClipBoTxt) & "]"
                End If
                If OleObj_ <> "" Then
                    ClipBoTxt = OleObj_ & "|" & ClipBoTxt
                End If
            End If
        End If
        retrycount = retrycount + 1
        ' An empty read is repeated every 500 ms; e.g. Retrycount_if_val_empty 2 allows up to
        ' three reads in total.
        If ClipBoTxt = "" And retrycount <= Retrycount_if_val_empty Then
            Sleep(500)
            GoTo Retry
        End If
        ClipBoardText = ClipBoTxt
        Exit Function
Err_:
        ' Resume reruns the failing statement, at most five times per call with 500 ms pauses; the
        ' count is shared by all errors in the call, and after that the error is logged and no
        ' text is returned.
        If errRetryCount < 5 Then
            errRetryCount = errRetryCount + 1
            Sleep(500)
            Resume
        End If
        msglog(Err.Description & Space(10) & "Called ProcName:" & Proc_name & " ClipBoardText")
    End Function
End Module
