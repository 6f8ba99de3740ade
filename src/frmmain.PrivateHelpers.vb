Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

' Members of the main window that only its own pieces call.
Partial Friend Class frmmain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Bits of DatabaseType. Bit 0 set means the MIS lives in SQL Server, clear means Access.
    ''' </summary>
    Enum DatabaseTypes As Byte
        IsSQLdatabase = 1
    End Enum

    ''' <summary>
    ''' Indexes of txtname boxes that some features name: in GST mode box 12 holds the TAN of a
    ''' TAN-based registration.
    ''' </summary>
    Enum EFCTextBoxIndex
        TanNo = 12
    End Enum

    ' Online logins to the income-tax portal go through Chrome as for an ITR task.
    Private Const VP_DIRECT_LOGIN As Byte = CChromeCompulsory.CITR

    ' Set True to leave out the date range checks of the grid's date cells.
    Private FlagDateControl As Boolean

    ''' <summary>
    ''' The text of message MsgId from the message table, without showing it.
    ''' </summary>
    Private Function ReadMsg(ByVal MsgId As Integer) As String
        Dim msgtext As String = "YES"
        On Error GoTo ErrHandler
        MsgWelrezo(CStr(MsgId), "", "", msgtext)
        Return msgtext
ErrHandler:
        msglog(Err.Description & Space(10) & "ReadMsg", False, True)
        Return ""
    End Function

    ''' <summary>
    ''' Jumps the grid to the first row of income head HeadNo (1 salary, 2 house property, ...)
    ''' and puts the input box on its first input cell.
    ''' </summary>
    Private Sub searchhead(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal HeadNo As Short)
        On Error GoTo ErrHandler
        Dim row As Integer
        If HeadNo < 0 Or HeadNo > UBound(arrindexposition) Then Exit Sub
        row = arrindexposition(HeadNo)
        If row <= 0 Or row >= msfg1.Rows Then Exit Sub
        msfg1.TopRow = row
        rowsel = row
        nextinputbox(msfg1, txtinput, row, 1, False, False, False)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "searchhead", False, True)
    End Sub

    ''' <summary>
    ''' Checks that an opened return loaded whole: data rows start at row 20, so the grid must
    ''' have more than 20 rows and the first data row an index. When it did not, the message is
    ''' shown (or added to MsgString during imports) and the file is left unnamed so that it
    ''' cannot be saved over the original.
    ''' </summary>
    Private Function ChkTop20Index(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, Optional ByVal FromAutoRecover As Boolean = False, Optional ByRef tflag As Boolean = False, Optional ByRef MsgString As String = "") As Boolean
        On Error GoTo ErrHandler
        Dim msg As String
        ChkTop20Index = True
        If msfg1.Rows > 20 AndAlso msfg1.Cols > 8 AndAlso IsNumeric(VB.Left(Trim(msfg1.TextMatrix(20, 8)), 1)) Then Exit Function
        ChkTop20Index = False
        msg = IIf(FromAutoRecover, "The auto-recovered data", "The file") & " could not be opened completely, its data is damaged."
        If importall <> 0 Or ExeRunningInHiddenMode <> 0 Then
            MsgString = MsgString & msg & vbCrLf
            msglog(msg & Space(10) & "ChkTop20Index", False, True)
        Else
            MsgBoxvb6(msg, MsgBoxStyle.Critical, ProductTitle)
        End If
        curfile = ""
        ReadOnlyFile = ""
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "ChkTop20Index", False, True)
    End Function

    ''' <summary>
    ''' Expands or collapses grid groups. EXPAND_COLLAPSE turns the group whose heading is the
    ''' selected row ("+" collapsed, "-" expanded in column 0); EXPANDALL and COLLAPSEALL turn every
    ''' group. Returns True when a group was turned.
    ''' </summary>
    Private Function mnuexpndCollapse_Click_event(ByVal MenuTag As String, ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal col As Integer) As Boolean
        On Error GoTo ErrHandler
        Dim i As Integer, mark As String
        If col <> 0 Then Exit Function
        Select Case UCase(Trim(MenuTag))
            Case "EXPAND_COLLAPSE"
                If rowsel < 1 Or rowsel >= msfg1.Rows - 1 Then Exit Function
                mark = Trim(msfg1.TextMatrix(rowsel, 0))
                If mark = "+" Or mark = "-" Then
                    TurnGroup(msfg1, rowsel, mark = "-")
                    mnuexpndCollapse_Click_event = True
                End If
            Case "EXPANDALL", "COLLAPSEALL"
                msfg1.Redraw = False
                ' Bottom up, so a group inside another is turned before the one around it.
                For i = msfg1.Rows - 2 To 1 Step -1
                    mark = Trim(msfg1.TextMatrix(i, 0))
                    If (mark = "+" And UCase(MenuTag) = "EXPANDALL") Or (mark = "-" And UCase(MenuTag) = "COLLAPSEALL") Then
                        TurnGroup(msfg1, i, mark = "-")
                        mnuexpndCollapse_Click_event = True
                    End If
                Next
                msfg1.Redraw = True
        End Select
        Exit Function
ErrHandler:
        msfg1.Redraw = True
        msglog(Err.Description & Space(10) & "mnuexpndCollapse_Click_event", False, True)
    End Function

    Private Sub TurnGroup(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal headrow As Integer, ByVal collapse As Boolean)
        txtinput.Visible = False
        lstsalaryitems.Visible = False
        foldunfold(msfg1, headrow + 1, IIf(collapse, "-", "+"), 1)
        msfg1.TextMatrix(headrow, 0) = IIf(collapse, "+", "-")
    End Sub

    ''' <summary>
    ''' The row of grid whose column ColNo holds KeyStr (ignoring case and outer spaces), looked for
    ''' from FromRow to ToRow; NotFound when there is none.
    ''' </summary>
    Private Function SearchKeyStr3(ByVal KeyStr As String, ByVal grid As AxwingridCAERPV1.Axwingrid, ByVal FromRow As Integer, ByVal ToRow As Integer, ByVal NotFound As Integer, ByVal ColNo As Integer) As Integer
        On Error GoTo ErrHandler
        Dim i As Integer
        SearchKeyStr3 = NotFound
        KeyStr = UCase(Trim(KeyStr))
        If grid Is Nothing Then Exit Function
        If ToRow > grid.Rows - 1 Then ToRow = grid.Rows - 1
        For i = FromRow To ToRow
            If UCase(Trim(grid.TextMatrix(i, ColNo))) = KeyStr Then Return i
        Next
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "SearchKeyStr3", False, True)
    End Function

    ''' <summary>
    ''' Thread body started at load: works out the hard-disk key once, so that the first save or
    ''' e-return does not wait for it.
    ''' </summary>
    Private Sub RetriveHarddiskSLNo()
        Try
            If Trim(HDkeyValue_XMLcomment) = "" Then
                If Trim(CommonObj.get_regFilePath_fromDll()) <> "" Then
                    HDkeyValue_XMLcomment = "HDKey:" & RetHD_SlNo(1, 0, "")
                Else
                    HDkeyValue_XMLcomment = "HDKey:" & GetWindowsDrive_HDKey()
                End If
            End If
        Catch ex As Exception
            msglog(ex.Message & Space(10) & "RetriveHarddiskSLNo", False, True)
        End Try
    End Sub

    ''' <summary>
    ''' Puts what was entered in the permanent-info window back into the permanent-info grid, row
    ''' for row by index, and keeps it in OtherData\PermanentInfo.txt of the data path.
    ''' </summary>
    Private Sub save_Permanent_info(ByVal subgrid As AxwingridCAERPV1.Axwingrid, ByVal pinfo As AxwingridCAERPV1.Axwingrid, Optional ByVal AvoidFileSave As Boolean = False)
        On Error GoTo ErrHandler
        Dim r, p, c, lastc, start As Integer, idx As String, prevIdx As String = ""
        lastc = totalsubwindowcolumns
        If lastc > subgrid.Cols - 1 Then lastc = subgrid.Cols - 1
        If lastc > pinfo.Cols - 1 Then lastc = pinfo.Cols - 1
        For r = 1 To subgrid.Rows - 1
            ' Rows of a repeating group share the code in column 14 and fill consecutive rows.
            idx = Trim(subgrid.TextMatrix(r, IIf(subgrid.TextMatrix(r, 9) = "0", 14, 8)))
            If idx <> "" Then
                start = IIf(idx = prevIdx, p + 1, 0)
                For p = start To pinfo.Rows - 1
                    If Trim(pinfo.TextMatrix(p, IIf(pinfo.TextMatrix(p, 9) = "0", 14, 8))) = idx Then Exit For
                Next
                If p < pinfo.Rows Then
                    For c = 1 To lastc
                        pinfo.TextMatrix(p, c) = subgrid.TextMatrix(r, c)
                    Next
                End If
                prevIdx = idx
            End If
        Next
        If Not AvoidFileSave And Trim(data_folder_path) <> "" Then
            System.IO.File.WriteAllText(data_folder_path & "\OtherData\PermanentInfo.txt", gridToString(pinfo, ">", "#", "/", 0, 0))
        End If
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "save_Permanent_info", False, True)
    End Sub

    ''' <summary>
    ''' Online registration or renewal from the Help menu: the registration window of the support
    ''' library does the work; afterwards the registration state is read again.
    ''' </summary>
    Private Sub RenwalOnlineRegistrationClick(ByVal FromRenewal As Boolean, ByVal ShowForm As Boolean)
        On Error GoTo ErrHandler
        If BlockOnlineFeatures(IIf(FromRenewal, "RENEWAL", "REGONLINE"), "") Then Exit Sub
        If ShowForm Then CommonObj.ShowfrmAutoRegistration_fromDll()
        is_registered(Me, False)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "RenwalOnlineRegistrationClick", False, True)
    End Sub

    ''' <summary>
    ''' Loads the settings grid from its design file (miscdb\Options.txt).
    ''' </summary>
    Private Sub LoadDesignSettingsGrid(ByVal MsfgOptionsGrid As AxwingridCAERPV1.Axwingrid, ByVal DesignFile As String)
        On Error GoTo ErrHandler
        Dim rows(25) As String
        FileReadWrite(DesignFile, True, 25, "", "RA", rows, "", MsfgOptionsGrid, "", "", False, False, "LoadDesignSettingsGrid", False, Nothing)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "LoadDesignSettingsGrid", False, True)
    End Sub

    ' Rows 0 to 2 of the settings grid are its headings.
    Private Sub moveDefaultToSavedCol(ByVal MsfgOptionsGrid As AxwingridCAERPV1.Axwingrid)
        On Error GoTo ErrHandler
        Dim i As Integer
        For i = 3 To MsfgOptionsGrid.Rows - 1
            MsfgOptionsGrid.TextMatrix(i, OptAllFilesSavedCol) = MsfgOptionsGrid.TextMatrix(i, OptDefaultCol)
            MsfgOptionsGrid.TextMatrix(i, OptCurFileOnlySavedCol) = MsfgOptionsGrid.TextMatrix(i, OptDefaultCol)
            MsfgOptionsGrid.TextMatrix(i, OptCurUserOnlySavedCol) = MsfgOptionsGrid.TextMatrix(i, OptDefaultCol)
        Next
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "moveDefaultToSavedCol", False, True)
    End Sub

    ''' <summary>
    ''' Puts the "all files" values kept for the data path (TBOpt of the server settings, option
    ''' name and value) into the saved all-files column.
    ''' </summary>
    Private Sub OverrideAllFileUserSettings(ByVal MsfgOptionsGrid As AxwingridCAERPV1.Axwingrid)
        On Error GoTo ErrHandler
        Dim stored As String = "", TmpGrid As winhidegrid, i, r As Integer
        GetCompInfoFromGrid(MDIItax.Msfg_ServerSetting, "TBOpt", stored, "", Nothing)
        If stored = "" Then Exit Sub
        TmpGrid = New winhidegrid
        TmpGrid.Rows = 0
        TmpGrid.Cols = 0
        StringToGrid(TmpGrid, stored, ">", "#", "/", True)
        If TmpGrid.Cols >= 2 Then
            For i = 0 To TmpGrid.Rows - 1
                r = getrownum(UCase(Trim(TmpGrid.TextMatrix(i, 0))), 15, MsfgOptionsGrid, 1)
                If r <> -1 Then MsfgOptionsGrid.TextMatrix(r, OptAllFilesSavedCol) = TmpGrid.TextMatrix(i, 1)
            Next
        End If
        TmpGrid = Nothing
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "OverrideAllFileUserSettings", False, True)
    End Sub

    Private Sub MoveSavedToDisplayCol(ByVal MsfgOptionsGrid As AxwingridCAERPV1.Axwingrid)
        On Error GoTo ErrHandler
        Dim i As Integer
        For i = 3 To MsfgOptionsGrid.Rows - 1
            MsfgOptionsGrid.TextMatrix(i, OptAllFilesCol) = MsfgOptionsGrid.TextMatrix(i, OptAllFilesSavedCol)
            MsfgOptionsGrid.TextMatrix(i, OptCurrentFileOnlyCol) = MsfgOptionsGrid.TextMatrix(i, OptCurFileOnlySavedCol)
            MsfgOptionsGrid.TextMatrix(i, OptCurrentUserOnlyCol) = MsfgOptionsGrid.TextMatrix(i, OptCurUserOnlySavedCol)
        Next
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "MoveSavedToDisplayCol", False, True)
    End Sub

    ''' <summary>
    ''' After a year change has copied Form 1 / 3CD data into msfgDest, brings each input cell to
    ''' the new year's form (amounts in currency form, dates in full) and recalculates.
    ''' </summary>
    Private Sub versionconversion_dataentry_yrch(ByVal msfgDest As AxwingridCAERPV1.Axwingrid)
        On Error GoTo ErrHandler
        Dim r, k, c As Integer, code, cols, v As String
        For r = 1 To msfgDest.Rows - 1
            cols = Trim(msfgDest.TextMatrix(r, 11))
            For k = 1 To Len(cols)
                If IsNumeric(Mid(cols, k, 1)) Then
                    c = CInt(Mid(cols, k, 1))
                    v = Trim(msfgDest.TextMatrix(r, c))
                    If v <> "" Then
                        code = UCase(Trim(checkfordatavalidity(cols, Trim(msfgDest.TextMatrix(r, 15)), c)))
                        If InStr(1, "MNJB", VB.Left(code, 1)) > 0 Or VB.Left(code, 2) = "KS" Or VB.Left(code, 2) = "KC" Or VB.Left(code, 2) = "KA" Then
                            If IsNumeric(Replace(v, ",", "")) Then msfgDest.TextMatrix(r, c) = currformat(v, True, code, False, False)
                        ElseIf VB.Left(code, 1) = "D" Then
                            If CommonObj.is_date_fromDLL(datevalidity(v, 0, 0)) Then msfgDest.TextMatrix(r, c) = datevalidity(v, 0, 0)
                        End If
                    End If
                End If
            Next
        Next
        processformula(msfgDest, 1, False, False, False, False, False, False, "", 0)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "versionconversion_dataentry_yrch", False, True)
    End Sub

    ''' <summary>
    ''' True for an assessment year written "yyyy-yyyy" whose second year follows the first.
    ''' </summary>
    Private Function checkAYformat(ByVal ay As String) As Boolean
        ay = Trim(ay)
        Return ay Like "####-####" AndAlso Val(Mid(ay, 6, 4)) = Val(Mid(ay, 1, 4)) + 1
    End Function

    ''' <summary>
    ''' Whether bit bitposition (0 to 7) of variable is set; the reading side of setBitsTo_1_or_0.
    ''' </summary>
    Private Function isBitSet(ByVal variable As Byte, ByVal bitposition As Byte) As Boolean
        Return (variable And CByte(2 ^ bitposition)) <> 0
    End Function

    ''' <summary>
    ''' User list items made before years were kept apply from the first year: their new From_Year
    ''' is set to 0.
    ''' </summary>
    Private Sub SetUserListFromyear_Zero(ByVal ModCon As ADODB.Connection)
        Dim tbl As String
        For Each tbl In {"ulistitem", "listitemsfrm", "ulistitemsub"}
            Try
                ModCon.Execute("Update [" & tbl & "] Set [From_Year] = 0 Where [From_Year] Is Null")
            Catch ex As Exception
                msglog(ex.Message & Space(10) & "SetUserListFromyear_Zero " & tbl, False, True)
            End Try
        Next
    End Sub

    ' The assessee detail boxes (txtname): the text is selected on entry, keys are filtered as the
    ' box needs (PAN, GSTIN, PIN code, paste through the paste checks), a typed change marks the
    ' file as changed, and on leaving an edited box the entries are checked and copied to the grid.
    Private Sub txtname_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtname.Enter
        Dim Index As Integer = txtname.GetIndex(eventSender)
        On Error GoTo ErrHandler
        pictooltip.Visible = False
        lbltooltip.Visible = False
        ' The address (4) has several lines, so the caret stays where it is put.
        If Index <> 4 Then
            txtname(Index).SelectionStart = 0
            txtname(Index).SelectionLength = Len(txtname(Index).Text)
        End If
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "txtname_GotFocus", False, True)
    End Sub

    Private Sub txtname_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtname.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        Dim Index As Integer = txtname.GetIndex(eventSender)
        Dim msg As String = ""
        On Error GoTo ErrHandler
        ' Enter moves on, except in the address, where it starts a new line.
        If KeyAscii = System.Windows.Forms.Keys.Return Then
            If Index <> 4 Then
                KeyAscii = 0
                SendKeysNew("{tab}", False)
            End If
            GoTo EventExitSub
        End If
        If txtname(Index).ReadOnly Then GoTo EventExitSub
        If ReadOnlyFile <> "" Then
            showXmltooltip("Data cannot be edited as the File is in 'Read-Only' mode. Another user has kept the file open for editing." & vbNewLine & " To open the file in edit mode, please request the other user to close the file.", pictooltip, lbltooltip, txtname(Index), Nothing, Nothing, Nothing, 0, 0)
            KeyAscii = 0
            GoTo EventExitSub
        End If
        If UnlockWithMsg(Me, 1, False, False) = False Then
            KeyAscii = 0
            GoTo EventExitSub
        End If
        ' 22 is Ctrl+V: the paste goes through the same checks as the other boxes of this window.
        If KeyAscii = 22 Then
            TextBoxPaste_HomePage(Me, txtname(Index))
            KeyAscii = 0
            GoTo EventExitSub
        End If
        Select Case Index
            Case 6
                If Edit_PAN() = False Then
                    msg = "Can't edit PAN. Either e-return has already been uploaded or data is imported from last year's finalised file. Still, if you want to edit the PAN, press 'Shift + Ctrl + Alt + P'."
                    KeyAscii = 0
                Else
                    msg = pankeypress(txtname(6), KeyAscii)
                End If
            Case 11
                msg = special_keypress_validations(txtname(11), KeyAscii, "TZ", Nothing, True)
            Case 8
                If Not ((KeyAscii >= 48 And KeyAscii <= 57) Or KeyAscii = System.Windows.Forms.Keys.Back Or KeyAscii = System.Windows.Forms.Keys.Space) Then KeyAscii = 0
        End Select
        If msg <> "" Then showXmltooltip(msg, pictooltip, lbltooltip, txtname(Index), Nothing, Nothing, Nothing, 0, 0)
        GoTo EventExitSub
ErrHandler:
        msglog(Err.Description & Space(10) & "txtname_KeyPress", False, True)
EventExitSub:
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then eventArgs.Handled = True
    End Sub

    Private Sub txtname_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtname.TextChanged
        Dim Index As Integer = txtname.GetIndex(eventSender)
        On Error GoTo ErrHandler
        ' Text put in by code (file loading, gridtoform, dialogs) is not an edit by the user.
        If IsInitializing Or Gridfocus Or bAvoid_Name_Address <> 0 Then Exit Sub
        If Not txtname(Index).Focused Then Exit Sub
        setflags_forfile_edit(False)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "txtname_Change", False, True)
    End Sub

    Private Sub txtname_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtname.Leave
        Static inLeave As Boolean
        Dim Index As Integer = txtname.GetIndex(eventSender)
        On Error GoTo ErrHandler
        pictooltip.Visible = False
        lbltooltip.Visible = False
        If inLeave Or dontgolostfocus Or IsInitializing Then Exit Sub
        If Not txtname(Index).Modified Then Exit Sub
        ' Moving into the box's pick list keeps the entry open, and so does focus that stays in the
        ' box (Mono validates it again each time the main window is activated, as after a message).
        If Me.ActiveControl Is txtname(Index) Or Me.ActiveControl Is lstsalaryitems Or Me.ActiveControl Is lstPin(0) Or Me.ActiveControl Is lstPin(1) Then Exit Sub
        inLeave = True
        If inputvalidations() Then
            txtname(Index).Modified = False
            formtogrid(Me, msfg1, -1, -1)
            If Index = 19 Then ChkandCallProcessIndexes("STATE", True, "", False)
        End If
        inLeave = False
        Exit Sub
ErrHandler:
        inLeave = False
        msglog(Err.Description & Space(10) & "txtname_LostFocus", False, True)
    End Sub

End Class
