Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

' Members of the main window's work that forms and modules call unqualified, so they live in
' modules: the cell and text box checks, the warning view, the data path and MIS updates, the
' settings window, the text box pop-up menu, and (in modFunction, below) the form-to-grid copy.
Partial Module modTB

    Public Const SW_NORMAL As Integer = 1
    Public Const SW_SHOWNORMAL As Integer = 1

    ''' <summary>
    ''' The checks run when a value leaves its box or cell, picked by the first letters of the
    ''' validation code. Returns "" when the value is accepted, otherwise the message to show. A
    ''' blank value is accepted. SpaceRemove 1 drops spaces first. A date is handed back in
    ''' ReturnValue in its full form.
    ''' </summary>
    Public Function special_lostfocus_validations(ByVal msfg1 As Object, ByVal InputStr As String, ByVal ValidType As String, Optional ByVal FromTextBox As Boolean = False, Optional ByVal FromMainWindow As Boolean = True, Optional ByRef ReturnValue As String = "", Optional ByVal SpaceRemove As Byte = 0, Optional ByVal AvoidToolTipMsg As Boolean = False) As String
        On Error GoTo ErrHandler
        Dim code As String, value As String, msg As String = ""
        special_lostfocus_validations = ""
        code = UCase(Trim(ValidType))
        value = Trim(InputStr)
        If SpaceRemove = 1 Then value = Replace(value, " ", "")
        If value = "" Or code = "" Then Exit Function
        Select Case Left(code, 1)
            Case "M", "N", "J", "K", "B"
                If Left(code, 2) <> "KT" Then msg = common_MNJK_validation(msfg1, code, value, Nothing)
            Case "D"
                ReturnValue = datevalidity(value, 0, 0)
                If CommonObj.is_date_fromDLL(ReturnValue) = False Then msg = "Invalid Date! Format-dd/mm/yy "
            Case "E"
                value = UCase(Replace(value, " ", ""))
                If Not value Like PAN_pattern Then
                    msg = "Invalid PAN. PAN should be of 5 letters, 4 digits and 1 letter (e.g. ABCDE1234F)."
                Else
                    msg = PANcharCheck(value, False)
                End If
            Case "G"
                value = Replace(value, " ", "")
                If Not value Like "[1-9][0-9][0-9][0-9][0-9][0-9]" Then msg = "Invalid PIN code. PIN code should be of 6 digits."
            Case "I"
                value = Replace(value, " ", "")
                If Not IsNumeric(value) Or InStr(1, value, ".") > 0 Or InStr(1, value, "-") > 0 Or InStr(1, value, ",") > 0 Then msg = "Please enter digits only."
            Case "T"
                If Len(code) = 1 Then
                    If Not value Like "[0-2][0-9]:[0-5][0-9]" OrElse Val(Left(value, 2)) > 23 Then msg = "Invalid time! Format-hh:mm "
                Else
                    msg = validate_GSTIN(code, UCase(Replace(value, " ", "")))
                End If
        End Select
        ' In a grid cell the row's own help text, where given, replaces the general message.
        If msg <> "" And Not FromTextBox And Not AvoidToolTipMsg And ay_First_part >= 2018 And Not msfg1 Is Nothing Then
            Dim own As String = ReturnToolTipText_Spacescolumn(msfg1, -1, -1)
            If Trim(own) <> "" Then msg = own
        End If
        special_lostfocus_validations = msg
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "special_lostfocus_validations", False, True)
    End Function

    ''' <summary>
    ''' The check for the numeric codes M, N, J, K and B: the entry, after any sum in it is worked
    ''' out, must be a number no larger than the code's limit. Returns "" or the message.
    ''' </summary>
    Public Function common_MNJK_validation(ByVal msfg1 As Object, ByVal ValidType As String, ByVal InputStr As String, ByVal txtinput As System.Windows.Forms.TextBox) As String
        On Error GoTo ErrHandler
        Dim value, maxlimit As String
        common_MNJK_validation = ""
        If Trim(InputStr) = "" Then Exit Function
        ' evalrs works on a text box, so the scratch box takes the entry and txtinput is left alone.
        frmmain.txtdummy.Text = Trim(InputStr)
        frmmain.evalrs(frmmain.txtdummy)
        value = Replace(Trim(frmmain.txtdummy.Text), ",", "")
        If Not IsNumeric(value) Then
            common_MNJK_validation = "Please enter a numeric value."
        ElseIf Not msfg1 Is Nothing Then
            maxlimit = get_maxlimit(msfg1, ValidType)
            If InStr(1, maxlimit, "&") > 0 Then maxlimit = Mid(maxlimit, 1, InStr(1, maxlimit, "&") - 1)
            If Trim(maxlimit) <> "" AndAlso IsNumeric(maxlimit) AndAlso Val(value) > Val(maxlimit) Then
                common_MNJK_validation = "Value should be lesser than or equal to " & maxlimit & "."
            End If
        End If
        If common_MNJK_validation <> "" And ay_First_part >= 2018 And Not msfg1 Is Nothing Then
            Dim own As String = ReturnToolTipText_Spacescolumn(msfg1, -1, -1)
            If Trim(own) <> "" Then common_MNJK_validation = own
        End If
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "common_MNJK_validation", False, True)
    End Function

    ''' <summary>
    ''' The fourth letter of a PAN gives the holder's kind. Returns "" when the first four letters
    ''' fit, otherwise the message.
    ''' </summary>
    Public Function PANcharCheck(ByVal pan As String, Optional ByVal FromGSTIN As Boolean = False) As String
        On Error GoTo ErrHandler
        PANcharCheck = ""
        pan = UCase(Replace(Trim(pan), " ", ""))
        If Len(pan) < 4 Then Exit Function
        If Not Left(pan, 4) Like "[A-Z][A-Z][A-Z][A-Z]" Then
            PANcharCheck = "Invalid PAN. The first five characters of PAN should be letters."
        ElseIf InStr(1, "ABCEFGHJLPT", Mid(pan, 4, 1)) = 0 Then
            PANcharCheck = "Invalid PAN. The 4th character of PAN should be one of A, B, C, E, F, G, H, J, L, P or T."
        End If
        If PANcharCheck <> "" And FromGSTIN Then PANcharCheck = "Invalid GSTIN. " & PANcharCheck
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "PANcharCheck", False, True)
    End Function

    ''' <summary>
    ''' Completes a date typed with the month as text or digits: when the key finishes the month
    ''' ("15-Ma" + "r", "15/0" + "3") it returns True, sets MonthPos to the separator before the
    ''' month and DateSep to that separator, and the caller adds the year.
    ''' </summary>
    Public Function checkMonth_TofillYear(ByRef KeyAscii As Integer, ByVal frm As Object, ByVal txtinput As System.Windows.Forms.TextBox, ByRef MonthPos As Integer, ByRef DateSep As String, ByVal msfg1 As Object, Optional ByVal FromHomePage As Boolean = False) As Boolean
        On Error GoTo ErrHandler
        Dim s, monthtext As String
        Dim i As Integer
        checkMonth_TofillYear = False
        If KeyAscii < 32 Then Exit Function
        If txtinput.SelectionStart <> Len(txtinput.Text) Then Exit Function
        s = txtinput.Text & Chr(KeyAscii)
        For i = 1 To Len(s)
            If InStr(1, "./- ", Mid(s, i, 1)) > 0 Then Exit For
        Next
        ' One or two day digits, then the only separator so far.
        If i < 2 Or i > 3 Or i >= Len(s) Then Exit Function
        If Not IsNumeric(Left(s, i - 1)) Then Exit Function
        monthtext = Mid(s, i + 1)
        If (monthtext Like "[A-Za-z][A-Za-z][A-Za-z]" And Not IsNumeric(monthtext)) Or (monthtext Like "[0-1][0-9]" AndAlso Val(monthtext) >= 1 AndAlso Val(monthtext) <= 12) Then
            If Not IsDate("24-" & monthtext & "-2004") Then Exit Function
            MonthPos = i
            DateSep = Mid(s, i, 1)
            checkMonth_TofillYear = True
        End If
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "checkMonth_TofillYear", False, True)
    End Function

    ''' <summary>
    ''' Turns a grid check box: ChkValue -1 flips the value kept for the column in column 20 of the
    ''' row, 0 or 1 sets it. The cell shows check1.ico or check0.ico. UpdateValue False only
    ''' redraws a value already stored; True stores it and recalculates from the row.
    ''' </summary>
    Public Sub SwtchChkBox(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal row As Integer, ByVal col As Integer, Optional ByVal ChkValue As Integer = -1, Optional ByVal UpdateValue As Boolean = True)
        On Error GoTo ErrHandler
        Dim newval As Integer, oldRow, oldCol As Integer, oldfocus As Boolean
        If ChkValue = -1 Then
            newval = IIf(Val(GetOrSetArgValue(UCase(msfg1.TextMatrix(row, 20)), "^" & col & "|", "^", ChkBxTypeSep, False, "")) = 1, 0, 1)
        Else
            newval = IIf(ChkValue = 1, 1, 0)
        End If
        If UpdateValue Then msfg1.TextMatrix(row, 20) = GetOrSetArgValue(msfg1.TextMatrix(row, 20), "^" & col & "|", "^", ChkBxTypeSep, True, CStr(newval))
        oldfocus = Gridfocus
        Gridfocus = True
        oldRow = msfg1.Row : oldCol = msfg1.Col
        msfg1.Row = row : msfg1.Col = col
        msfg1.CellPicture = WingridCellPicture(curdir1 & "\Icons\check" & newval & ".ico", 0, 0, 0, 0)
        msfg1.Row = oldRow : msfg1.Col = oldCol
        Gridfocus = oldfocus
        If UpdateValue Then processformula(msfg1, row, False, False, False, False, False, False, "", 0)
        Exit Sub
ErrHandler:
        Gridfocus = oldfocus
        msglog(Err.Description & Space(10) & "SwtchChkBox", False, True)
    End Sub

    ''' <summary>
    ''' Runs the recalculation for a list of grid indexes such as "%%F%%2.04.01,2.05%%F%%" (the
    ''' markers are optional): each index that names a row is processed from that row.
    ''' </summary>
    Public Sub CALL_processIndexes(ByVal strIndexes As String, ByVal msfg1 As AxwingridCAERPV1.Axwingrid, Optional ByVal OnlyCurRow As Boolean = False)
        On Error GoTo ErrHandler
        Dim idx As String, r As Integer
        strIndexes = Replace(Trim(strIndexes), "%%F%%", "", , , vbTextCompare)
        If strIndexes = "" Or strIndexes = "-" Then Exit Sub
        For Each idx In Split(strIndexes, ",")
            If Trim(idx) <> "" Then
                r = searchforindex(msfg1, Trim(idx), 0, 1, False, 0, "")
                If r > 0 Then processformula(msfg1, r, OnlyCurRow, False, False, False, False, False, "", 0)
            End If
        Next
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "CALL_processIndexes", False, True)
    End Sub

    ''' <summary>
    ''' Counts the rows still shown in the error and warning grids and puts the counts on the two
    ''' buttons of the error window.
    ''' </summary>
    Public Sub SetErrandWarningCount()
        On Error GoTo ErrHandler
        frmmain.lblErrWarningButton(0).Text = "Errors (" & VisibleRowCount(frmmain.msfgxml) & ")"
        frmmain.lblErrWarningButton(1).Text = "Warnings (" & VisibleRowCount(frmmain.msfgWarning) & ")"
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "SetErrandWarningCount", False, True)
    End Sub

    Private Function VisibleRowCount(ByVal msfg As AxwingridCAERPV1.Axwingrid) As Integer
        Dim i As Integer
        For i = 1 To msfg.Rows - 1
            If msfg.RowHeight(i) <> 0 Then VisibleRowCount += 1
        Next
    End Function

    ''' <summary>
    ''' Switches the error window to its warnings. Warnings the user deleted for this form (the
    ''' list in main grid cell (5,17)) stay hidden unless "Show deleted" is ticked. Returns True
    ''' when warnings are left to show, and False when there are none, so the caller goes on.
    ''' </summary>
    Public Function showWarnings(ByVal msfgWarning As AxwingridCAERPV1.Axwingrid, ByVal FromBackClick As Boolean, Optional ByVal FormTag As String = "", Optional ByVal FromButton As Boolean = False) As Boolean
        On Error GoTo ErrHandler
        Dim ignored As String, i As Integer
        showWarnings = False
        If Trim(FormTag) <> "" Then
            ignored = GetOrSetArgValue(UCase(frmmain.msfg1.TextMatrix(5, 17)), "%S%" & UCase(get_FormName_ForWarningDeletion(FormTag)) & "%M%", "%E%", "", False, "")
            If ignored <> "" And frmmain.chkShowAll(2).CheckState = System.Windows.Forms.CheckState.Unchecked Then
                For i = 1 To msfgWarning.Rows - 1
                    If InStr(1, "," & ignored & ",", "," & UCase(Trim(msfgWarning.TextMatrix(i, 25))) & ",") > 0 Then msfgWarning.RowHeight(i) = 0
                Next
            End If
        End If
        If frmmain.checkAllErrorsCleared(msfgWarning) Then
            If FromButton Then MsgWelrezo("639", "errors", "warnings", "")
            SetErrandWarningCount()
            Exit Function
        End If
        With frmmain
            .chkShowAll(0).Visible = False
            .chkShowAll(1).Visible = True
            .chkShowAll(1).BringToFront()
            .chkShowAll(2).Visible = True
            msfgWarning.Visible = True
            msfgWarning.BringToFront()
            ' xml_err_view \ 15 = 1 is the warning view for the grid handlers.
            xml_err_view = 15
            .cmdChange.Visible = False
            .lblErrWarningButton(1).BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            .lblErrWarningButton(0).BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            .lblErrWarningButton(0).ForeColor = System.Drawing.ColorTranslator.FromOle(&HC00000)
            .lblErrWarningButton(1).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80)
            .FrmXML.Visible = True
        End With
        ShowHelpPicInWarningWindow(msfgWarning)
        SetErrandWarningCount()
        If msfgWarning.Visible Then msfgWarning.Focus()
        showWarnings = True
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "showWarnings", False, True)
    End Function

    ''' <summary>
    ''' Opens the tax audit (3CD) data entry from a toolbar, unless the return is filed without
    ''' 3CD.
    ''' </summary>
    Public Sub Show3cdDetails()
        On Error GoTo ErrHandler
        If UCase(Trim(GetCurSetting(frmmain.MsfgInter(0), "ITRwithout3CD", 0, False, "", False))) = "YES" Then
            MsgWelrezo("1144", "", "", "")
            Exit Sub
        End If
        frmmain.Form3CDToolBarMenuClick()
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "Show3cdDetails", False, True)
    End Sub

    ''' <summary>
    ''' Shows the PAN check mark beside the PAN box: Tick.bmp once the PAN was found valid, a plain
    ''' button while it is unchecked, nothing when there is no PAN.
    ''' </summary>
    Public Sub PANimageshow(ByVal WindowName As String, ByVal pan As String)
        On Error GoTo ErrHandler
        If UCase(WindowName) <> "MAIN" Then Exit Sub
        With frmmain
            .PicPANvalidation.Visible = (Trim(pan) <> "" And GST_Software = 0)
            If UCase(Trim(getArgColVal("PANNAME", .msfg1.TextMatrix(5, 4)))) = "VALID PAN" Then
                .PicPANvalidation.Image = ImageFromFile(curdir1 & "\icons\Tick.bmp")
            Else
                .PicPANvalidation.Image = Nothing
            End If
        End With
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "PANimageshow", False, True)
    End Sub

    ''' <summary>
    ''' Whether a "don't show again" message may be shown: not when the user ticked "never" for it,
    ''' nor within TimePeriod days of the date stored with it. GridType 0 reads the user's info, 1
    ''' the data path's settings, 2 the all-user info.
    ''' </summary>
    Public Function CanShowMessage(ByVal RowNameInCompInfo As String, Optional ByVal TimePeriod As Integer = 0, Optional ByVal GridType As Byte = 0) As Boolean
        On Error GoTo ErrHandler
        Dim lastdate As String = "", never As String = ""
        Dim grid As AxwingridCAERPV1.Axwingrid
        CanShowMessage = True
        Select Case GridType
            Case 1 : grid = MDIItax.Msfg_ServerSetting
            Case 2 : grid = MDIItax.Msfg_AllUser
            Case Else : grid = MDIItax.Msfg_UserInfo
        End Select
        GetCompInfoFromGrid(grid, RowNameInCompInfo, lastdate, never, Nothing)
        If Trim(never) = "1" Then
            CanShowMessage = False
        ElseIf TimePeriod > 0 AndAlso CommonObj.is_date_fromDLL(lastdate) AndAlso DateDiff(DateInterval.Day, CDate(datevalidity(lastdate, 0, 0)), Today) < TimePeriod Then
            CanShowMessage = False
        End If
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "CanShowMessage", False, True)
    End Function

    ''' <summary>
    ''' True when the open file was saved with settings that differ from the ones now in force: the
    ''' same test the settings window makes when it lists them (saved list in main grid cell
    ''' (1,22), rows for computation, window name within column 9).
    ''' </summary>
    Public Function SettingsChanged(ByVal MsfgOptionsGrid As AxwingridCAERPV1.Axwingrid, Optional ByVal windowname As String = "") As Boolean
        On Error GoTo ErrHandler
        Dim saved As winhidegrid, i, r As Integer
        SettingsChanged = False
        If Trim(frmmain.msfg1.TextMatrix(1, 22)) = "" Then Exit Function
        saved = New winhidegrid
        saved.Rows = 0
        saved.Cols = 0
        StringToGrid(saved, frmmain.msfg1.TextMatrix(1, 22), ">", "#", "/", True)
        If saved.Cols < 3 Then saved.Cols = 3
        For i = 0 To saved.Rows - 1
            r = getrownum(UCase(Trim(saved.TextMatrix(i, 0))), 15, MsfgOptionsGrid, 1)
            If r <> -1 AndAlso Trim(saved.TextMatrix(i, 1)) = "" Then
                If UCase(Trim(MsfgOptionsGrid.TextMatrix(r, 10))) = "Y" And InStr(1, MsfgOptionsGrid.TextMatrix(r, 9), windowname, CompareMethod.Text) > 0 Then
                    If UCase(Trim(MsfgOptionsGrid.TextMatrix(r, 20))) = "M" And Trim(MsfgOptionsGrid.TextMatrix(r, 8)) = "" Then
                        If UCase(Trim(MsfgOptionsGrid.TextMatrix(r, 3))) <> UCase(Trim(saved.TextMatrix(i, 2))) Then
                            SettingsChanged = True
                            Exit For
                        End If
                    End If
                End If
            End If
        Next
        saved = Nothing
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "SettingsChanged", False, True)
    End Function

    ''' <summary>
    ''' Opens the settings window. SettingGrp picks the group shown; -1 shows only the settings that
    ''' differ from the ones saved in the file (for windowname), and only when there are such.
    ''' </summary>
    Public Sub MnuSettings_Click_Event(Optional ByVal SettingGrp As Integer = -1, Optional ByVal windowname As String = "", Optional ByRef FromFileOpen As Boolean = False, Optional ByRef flgBigFirmServerSettings As Byte = 0)
        On Error GoTo ErrHandler
        Dim askuser As Byte
        If SettingGrp = -1 And SettingsChanged(frmmain.MsfgInter(0), windowname) = False Then Exit Sub
        frmSettings.flgBigFirmSettings = flgBigFirmServerSettings
        frmSettings.form_load_manual()
        frmSettings.filterRows(SettingGrp, windowname, askuser)
        ' With nothing left to show, the window closes itself when it is activated.
        frmSettings.ShowDialog()
        If IsFormLoaded("frmSettings", "") = False Then Disposeforms(frmSettings)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "MnuSettings_Click_Event", False, True)
    End Sub

    ''' <summary>
    ''' Fits a form to the screen: a window larger than the working area is cut to it and brought
    ''' back onto the screen; with FontOnly the grids' fonts are sized to the screen width instead.
    ''' </summary>
    Public Sub resolutionsetings(ByVal FormName As String, ByVal frm As Object, Optional ByVal FontOnly As Boolean = False)
        On Error GoTo ErrHandler
        Dim area As System.Drawing.Rectangle = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea
        Dim f As System.Windows.Forms.Form = frm
        If FontOnly Then
            Dim size As Single = IIf(area.Width >= 1280, 9.75!, 8.25!)
            For Each c As System.Windows.Forms.Control In f.Controls
                If TypeOf c Is AxwingridCAERPV1.Axwingrid AndAlso c.Font.Size <> size Then c.Font = VB6.FontChangeSize(c.Font, size)
            Next
        ElseIf f.WindowState = System.Windows.Forms.FormWindowState.Normal And Not f.IsMdiChild Then
            If f.Width > area.Width Then f.Width = area.Width
            If f.Height > area.Height Then f.Height = area.Height
            If f.Left < area.Left Or f.Right > area.Right Then f.Left = area.Left + (area.Width - f.Width) \ 2
            If f.Top < area.Top Or f.Bottom > area.Bottom Then f.Top = area.Top + (area.Height - f.Height) \ 2
        End If
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "resolutionsetings " & FormName, False, True)
    End Sub

    ''' <summary>
    ''' The right-click menu of a text box: Undo, Cut, Copy, Paste, Delete and Select All. Paste
    ''' goes through the same checks as a typed paste (TextBoxPaste in grid cells,
    ''' TextBoxPaste_HomePage in the main window's boxes).
    ''' </summary>
    Public Sub ShowPopUpMnu_TxtBoxRytClk(ByVal frm As Object, ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal txtinput As System.Windows.Forms.TextBox, ByVal row As Integer, ByVal col As Integer, Optional ByVal FromMenuKey As Boolean = False, Optional ByVal HomePage As Boolean = False, Optional ByVal OtherForm As Boolean = False)
        Try
            Dim mnu As New System.Windows.Forms.ContextMenuStrip
            Dim editable As Boolean = Not txtinput.ReadOnly And txtinput.Enabled
            Dim hasSel As Boolean = txtinput.SelectionLength > 0
            mnu.Items.Add("&Undo", Nothing, Sub() txtinput.Undo()).Enabled = editable And txtinput.CanUndo
            mnu.Items.Add(New System.Windows.Forms.ToolStripSeparator)
            mnu.Items.Add("Cu&t", Nothing, Sub() txtinput.Cut()).Enabled = editable And hasSel
            mnu.Items.Add("&Copy", Nothing, Sub() txtinput.Copy()).Enabled = hasSel
            mnu.Items.Add("&Paste", Nothing, Sub()
                                                  If HomePage Then
                                                      TextBoxPaste_HomePage(frm, txtinput)
                                                  ElseIf Not msfg1 Is Nothing Then
                                                      TextBoxPaste(frm, msfg1, txtinput, frm.pictooltip, frm.lbltooltip, False, False)
                                                  Else
                                                      txtinput.Paste()
                                                  End If
                                              End Sub).Enabled = editable And System.Windows.Forms.Clipboard.ContainsText()
            mnu.Items.Add("&Delete", Nothing, Sub() txtinput.SelectedText = "").Enabled = editable And hasSel
            mnu.Items.Add(New System.Windows.Forms.ToolStripSeparator)
            mnu.Items.Add("Select &All", Nothing, Sub() txtinput.SelectAll()).Enabled = txtinput.TextLength > 0
            If FromMenuKey Then
                mnu.Show(txtinput, New System.Drawing.Point(0, txtinput.Height))
            Else
                mnu.Show(System.Windows.Forms.Control.MousePosition)
            End If
        Catch ex As Exception
            msglog(ex.Message & Space(10) & "ShowPopUpMnu_TxtBoxRytClk", False, True)
        End Try
    End Sub

    ''' <summary>
    ''' Makes the data folder in data_folder_path the lasting one: its DP entry (UNC path, owning
    ''' PC, the installs that use it) is written to the data-path list, where this install moves
    ''' to it from the entries of other paths, the temporary-path state ends and the year folders
    ''' are set up. ShowMsg tells when done.
    ''' </summary>
    Public Sub save_Data_Path(Optional ByVal ShowMsg As Boolean = False, Optional ByVal SetYearPaths As Boolean = False)
        On Error GoTo ErrHandler
        Dim dpInfo As New Collection, uncpath As String, apps As String = "", r As Integer
        uncpath = data_folder_path
        If isNetworkfold(data_folder_path) <> "NETWORK" Then uncpath = CommonObj.GetGivenPathUNCname_InDll(data_folder_path)
        If Trim(uncpath) = "" Then uncpath = data_folder_path
        dpInfo.Add(uncpath)
        dpInfo.Add("")
        dpInfo.Add(pcname())
        With MDIItax.MSFG_DPList
            If .Rows = 0 Then LoadCompInfoFileToGrid(MDIItax.MSFG_DPList, 4)
            For r = 0 To .Rows - 1
                If UCase(Trim(.get_TextMatrix(r, 0))) = "DP" AndAlso .Cols > 7 Then
                    If UCase(Trim(.get_TextMatrix(r, 1))) = UCase(Trim(data_folder_path)) Then apps = .get_TextMatrix(r, 7) Else .set_TextMatrix(r, 7, UpdateAppPathInDPList(.get_TextMatrix(r, 7), 0))
                End If
            Next
        End With
        dpInfo.Add(UpdateAppPathInDPList(apps, 1))
        SaveCompInfoToGrid(MDIItax.MSFG_DPList, "DP", data_folder_path, ReadDP_ID(), dpInfo, False, False, False)
        isTempDP = 0
        If SetYearPaths Then
            datapathsetting(data_folder_path, IIf(GST_Software = 1, "2023-2024", "2024-2025"), True)
        End If
        If ShowMsg Then MsgBoxvb6("Data path saved: " & data_folder_path, MsgBoxStyle.Information, ProductTitle)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "save_Data_Path", False, True)
    End Sub

    ''' <summary>
    ''' Carries the MIS kept in this user's folder over to the shared one in the data path
    ''' (OtherData), for the common MIS or, with IsStatic, the static one, then clears the
    ''' updation log that was waiting for it. With SetDataPathFirst the data path is made lasting
    ''' first. Nothing is copied while the shared MIS is busy. The local MIS connection is open
    ''' again afterwards, whoever calls (the close passes FromClose, as does the menu's static
    ''' step, which goes on to use the connections).
    ''' </summary>
    Public Sub UpdateDatapathMisData(Optional ByVal SetDataPathFirst As Boolean = False, Optional ByVal FromClose As Boolean = False, Optional ByVal IsStatic As Boolean = False, Optional ByVal ForStatic As Boolean = False)
        On Error GoTo ErrHandler
        Dim mdbname, localdb, sharedb As String
        Dim con As ADODB.Connection
        If isTempDP = 1 Then
            If Not SetDataPathFirst Then Exit Sub
            save_Data_Path(False, False)
        End If
        If (DatabaseType And 1) = 1 Then Exit Sub
        IsStatic = IsStatic Or ForStatic
        If ISCommonMISBusy(data_folder_path, IsStatic) Then Exit Sub
        mdbname = IIf(IsStatic, "StaticMIS.mdb", MISMDBname)
        localdb = Miscdb_Folder_Path & "\" & mdbname
        sharedb = data_folder_path & "\OtherData\" & mdbname
        If Not System.IO.File.Exists(localdb) Then Exit Sub
        con = IIf(IsStatic, ConStaticMIS, ConCommonMIS)
        If Not con Is Nothing AndAlso con.State = 1 Then con.Close()
        If CopyFileNew(localdb, sharedb, True, "UpdateDatapathMisData", 5) Then
            If OpenMdbConnection(con, localdb) Then con.Execute("Delete * From MISUpdationLog")
        Else
            OpenMdbConnection(con, localdb)
        End If
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "UpdateDatapathMisData", False, True)
    End Sub

    ''' <summary>
    ''' Writes the open return's MIS row (the results kept in row 2 of MDIItax.msfgMISData, keyed by
    ''' AssesseeKey) into the year's MIS table. ConMIS is the database to write, the common MIS when
    ''' not given. During MIS recreation a failed row is listed with its reason and counted in
    ''' RejectCount.
    ''' </summary>
    Public Sub MIS_UpdateFromGrdToDB(Optional ByVal FromRecreate As Boolean = False, Optional ByVal ConMIS As ADODB.Connection = Nothing, Optional ByRef RejectCount As Object = 0, Optional ByVal FromFileClose As Boolean = False)
        On Error GoTo ErrHandler
        Dim rs As ADODB.Recordset, cmd As ADODB.Command
        Dim tbl, key As String, i As Integer
        If ConMIS Is Nothing Then ConMIS = ConCommonMIS
        If ConMIS Is Nothing OrElse ConMIS.State <> 1 Then Exit Sub
        If Not FromRecreate And Trim(curfile) = "" Then Exit Sub
        If MDIItax.msfgMISData.Rows < 3 Then Save_Details_for_MIS(frmmain.msfg1)
        If MDIItax.msfgMISData.Rows < 3 Then Exit Sub
        key = Trim(MDIItax.msfgMISData.TextMatrix(2, 0))
        If key = "" Then Exit Sub
        tbl = "MIS" & Mid(AssYear, 4, 1) & Mid(AssYear, 9, 1)
        cmd = New ADODB.Command
        cmd.ActiveConnection = ConMIS
        cmd.CommandText = "Select * from [" & tbl & "] where [" & MisTblPrimaryKey & "] = ?"
        cmd.Parameters.Append(cmd.CreateParameter("key", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 255, key))
        rs = New ADODB.Recordset
        rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        rs.Open(cmd, , ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockOptimistic)
        If rs.EOF Then
            rs.AddNew()
            rs.Fields(MisTblPrimaryKey).Value = key
        End If
        For i = 1 To MDIItax.msfgMISData.Cols - 1
            SetMisField(rs, MDIItax.msfgMISData.TextMatrix(0, i), Trim(MDIItax.msfgMISData.TextMatrix(2, i)))
        Next
        rs.Update()
        rs.Close()
        If Not FromRecreate And (DatabaseType And 1) <> 1 Then SaveMisUpdationINUpdationLog(tbl, key, "UPDATE", "MISUpdate", False, False)
        Exit Sub
ErrHandler:
        If FromRecreate Then
            frmmisrestore.MSFG_dele_Rows.AddItem("")
            frmmisrestore.MSFG_dele_Rows.TextMatrix(frmmisrestore.MSFG_dele_Rows.Rows - 1, 1) = "MIS not updated: " & Err.Description
            RejectCount = Val(RejectCount) + 1
        End If
        msglog(Err.Description & Space(10) & "MIS_UpdateFromGrdToDB", False, True)
    End Sub

    ' A grid column with no field of that name in the table is passed over.
    Private Sub SetMisField(ByVal rs As ADODB.Recordset, ByVal FieldName As String, ByVal value As String)
        On Error Resume Next
        If Trim(FieldName) = "" Or UCase(FieldName) = UCase(MisTblPrimaryKey) Then Exit Sub
        rs.Fields(FieldName).Value = IIf(value = "", DBNull.Value, value)
    End Sub

End Module

' formtogrid sits with gridtoform, its reverse, in modFunction (a caller names it modFunction.formtogrid).
Partial Module modFunction

    ''' <summary>
    ''' Copies the assessee details from the form's text boxes into the grid's header cells: the
    ''' reverse of gridtoform, cell for cell. A row and column other than -1 copy only the box that
    ''' fills that cell.
    ''' </summary>
    Public Sub formtogrid(ByVal thisform As Object, ByVal msfg1 As AxwingridCAERPV1.Axwingrid, Optional ByVal rw As Integer = -1, Optional ByVal cl As Integer = -1)
        On Error GoTo formtogriderror
        Dim cells As New List(Of Object())
        Dim senior As Integer
        If GST_Software = 0 Then
            cells.Add({0, 1, thisform.txtname(0).Text})
            cells.Add({0, 2, thisform.txtname(1).Text})
            cells.Add({0, 3, thisform.txtname(2).Text})
            cells.Add({0, 4, thisform.txtname(3).Text})
            cells.Add({0, 5, thisform.txtname(4).Text})
            ' 0 plain, 1 senior (box 0), 2 very senior (box 1), the codes the grid keeps in (0,6).
            If thisform.chkSenior_new(1).CheckState = System.Windows.Forms.CheckState.Checked Then
                senior = 2
            ElseIf thisform.chkSenior_new(0).CheckState = System.Windows.Forms.CheckState.Checked Then
                senior = 1
            End If
            cells.Add({0, 6, CStr(senior)})
            cells.Add({0, 7, thisform.txtname(5).Text})
            If UCase(thisform.txtname(19).Text) <> STATE_OUTSIDE_INDIA Then cells.Add({0, 21, thisform.txtname(8).Text})
            If Val(Mid(thisform.txtname(2).Text, 1, 4)) >= 2024 Then
                cells.Add({3, 28, thisform.txtname(22).Text})
                If Val(Mid(thisform.txtname(2).Text, 1, 4)) >= 2050 Then cells.Add({0, 17, thisform.txtname(21).Text})
            End If
            cells.Add({0, 9, thisform.txtname(6).Text})
            If ay_First_part >= 2019 Then
                cells.Add({0, 10, thisform.txtname(19).Text})
            Else
                cells.Add({0, 10, thisform.txtname(7).Text})
            End If
            If thisform.Name = frmmain.Name Then cells.Add({0, 11, thisform.txtname(9).Text})
            cells.Add({0, 13, thisform.txtfildate.Text})
        Else
            cells.Add({0, 3, thisform.txtname(2).Text})
            cells.Add({7, 19, thisform.Label1(28).Text})
            cells.Add({7, 22, thisform.txtname(11).Text})
            cells.Add({7, 15, thisform.txtname(18).Text})
            If ay_First_part <= 2020 Then cells.Add({7, 23, CStr(CInt(thisform.ChkArray(9).CheckState))})
            cells.Add({8, 23, CStr(CInt(thisform.ChkArray(10).CheckState))})
            If Val(Mid(thisform.txtname(2).Text, 1, 4)) = 2017 Then
                cells.Add({7, 26, thisform.txtname(15).Text})
                cells.Add({7, 21, thisform.txtname(WM_CLOSE).Text})
            End If
            cells.Add({7, 27, thisform.txtname(17).Text})
            cells.Add({0, 1, thisform.txtname(12).Text})
            cells.Add({0, 11, thisform.txtname(14).Text})
        End If
        For Each c As Object() In cells
            If (rw = -1 And cl = -1) Or (c(0) = rw And c(1) = cl) Then msfg1.TextMatrix(c(0), c(1)) = c(2)
        Next
        Exit Sub
formtogriderror:
        msglog(Err.Description & Space(10) & "formtogrid", False, True)
    End Sub

End Module
