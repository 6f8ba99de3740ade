Option Strict Off
Option Explicit On
Imports AxwingridCAERPV1

Partial Friend Class frmTB
    Inherits System.Windows.Forms.Form

    ''' <summary>Trial balance columns by their meaning (see MainParticulars and the rest in filemodule).</summary>
    Private Enum TBmaincols
        IndexNo = 3
        Particulars = 4
        selResName = 4
        IndexResName = 6
        ChildResName = 6
        CurDrAmt = 8
        CurCrAmt = 9
        ResName = 11
        Parent = 18
        fxdasstorgresname = 27
    End Enum
    ''' <summary>Column of the group flag (Y, N or H).</summary>
    Private Enum rcol
        GROUPNO = 18
    End Enum
    ''' <summary>The total row's index, and the column holding indexes.</summary>
    Private Enum tb
        IndexTypPrvnt = 8
        AutoHeadIndex = 11
    End Enum
    Private Enum DescTitle
        TotalIndex = 8
    End Enum
    ''' <summary>Rows 0 to 7 are heading rows; ledgers start at row 8.</summary>
    Private Const FIXED_ROWS As Integer = 8

    ''' <summary>Set when the selected Tally company runs under TallyPrime.</summary>
    Private IsTallyPrime As Boolean
    ''' <summary>True while the settings in use are the form's initial ones.</summary>
    Private IsSettingsTemp As Boolean
    ''' <summary>True while a horizontal trial balance is being turned vertical.</summary>
    Private ConvertHorztoVertic As Boolean

    Private Const TallyDefaultPort As String = "9000"

    ''' <summary>"YES" when trial balance amounts keep their decimals (setting TB_DECIMAL).</summary>
    Private Function getTBDecimal_SettingVal() As String
        getTBDecimal_SettingVal = UCase(Trim(GetOptionsGridValue("TB_DECIMAL")))
    End Function

#Region "Adjustment entries"
    ''' <summary>
    ''' Whether an adjustment entry uses the ledger of trial balance row TBRow. Entries name a
    ''' ledger carrying an ALTNAME argument by that name.
    ''' </summary>
    Private Function LedgerPresentInAdjustEntry(ByVal LedgerName As String, ByVal TBRow As Integer) As Boolean
        On Error GoTo ErrHandler
        Dim i As Integer, AltName As String
        AltName = getArgColVal("ALTNAME", MSFgTrialBal.TextMatrix(TBRow, 21))
        If Trim(AltName) <> "" Then LedgerName = AltName
        LedgerName = UCase(Trim(LedgerName))
        If LedgerName = "" Then Exit Function
        For i = AdjFirstDataRow To MsfgClosingEntry.Rows - 1
            If MsfgClosingEntry.TextMatrix(i, AdjType) = "E" Then
                If UCase(Trim(MsfgClosingEntry.TextMatrix(i, AdjDebit))) = LedgerName Or UCase(Trim(MsfgClosingEntry.TextMatrix(i, AdjCredit))) = LedgerName Then
                    LedgerPresentInAdjustEntry = True
                    Exit Function
                End If
            End If
        Next
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "LedgerPresentInAdjustEntry", False, True)
    End Function

    ''' <summary>
    ''' Renames ledger OldName to NewName in every adjustment entry. With IsAltName, NewName is the
    ''' alternate name of trial balance row TBRow, and the entry also keeps that row's index
    ''' (column 11 for the debit ledger, 12 for the credit ledger).
    ''' </summary>
    Private Sub ReplaceLedgerAdjustEntry(ByRef msfgMain As Axwingrid, ByVal OldName As String, ByVal NewName As String, ByVal TBRow As Integer, ByVal IsAltName As Boolean)
        On Error GoTo ErrHandler
        Dim i As Integer
        If Trim(OldName) = "" Then Exit Sub
        For i = AdjFirstDataRow To msfgMain.Rows - 1
            If msfgMain.TextMatrix(i, AdjType) = "E" Then
                If UCase(Trim(msfgMain.TextMatrix(i, AdjDebit))) = UCase(Trim(OldName)) Then
                    msfgMain.TextMatrix(i, AdjDebit) = NewName
                    If IsAltName Then msfgMain.TextMatrix(i, AdjDbtArg) = Trim(MSFgTrialBal.TextMatrix(TBRow, 11))
                End If
                If UCase(Trim(msfgMain.TextMatrix(i, AdjCredit))) = UCase(Trim(OldName)) Then
                    msfgMain.TextMatrix(i, AdjCredit) = NewName
                    If IsAltName Then msfgMain.TextMatrix(i, AdjCrtArg) = Trim(MSFgTrialBal.TextMatrix(TBRow, 11))
                End If
            End If
        Next
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "ReplaceLedgerAdjustEntry", False, True)
    End Sub

    ''' <summary>
    ''' Puts the ledger picked in the list into the entry cell being edited, with the index of the
    ''' ledger when it is an alternate name, and moves on to the next input.
    ''' </summary>
    Private Sub AdjustmentEntryListToGrid(ByRef msfgMain As Axwingrid, ByRef lstview As System.Windows.Forms.ListBox, ByRef txtinput As System.Windows.Forms.TextBox)
        On Error GoTo ErrHandler
        Dim Ledger As String, ArgCol, i As Integer
        If lstview.SelectedIndex < 0 Then Exit Sub
        Ledger = CStr(lstview.SelectedItem)
        AdjListTextEvent = False
        AdjLostFocusFlg = False
        lstview.Visible = False
        txtinput.Text = ""
        txtinput.Visible = False
        msfgMain.TextMatrix(oldrow, oldcol) = Ledger
        ArgCol = IIf(oldcol = AdjDebit, AdjDbtArg, AdjCrtArg)
        msfgMain.TextMatrix(oldrow, ArgCol) = ""
        For i = 8 To MSFgTrialBal.Rows - 1
            If UCase(Trim(getArgColVal("ALTNAME", MSFgTrialBal.TextMatrix(i, 21)))) = UCase(Trim(Ledger)) Then
                msfgMain.TextMatrix(oldrow, ArgCol) = Trim(MSFgTrialBal.TextMatrix(i, 11))
                Exit For
            End If
        Next
        AdjustEntryNextInputEvent(msfgMain, oldrow, oldcol, "")
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "AdjustmentEntryListToGrid", False, True)
    End Sub

    ''' <summary>
    ''' Whether a row has, in each column of the comma list SearchCols, the matching value of the
    ''' comma list SearchValues (case and spaces ignored). Only the last values are split off, so
    ''' the first may hold commas. FoundRow gets the row.
    ''' </summary>
    Private Function CheckForLedgerName(ByRef grid As Axwingrid, ByVal SearchValues As String, ByVal SearchCols As String, ByRef FoundRow As Integer) As Boolean
        On Error GoTo ErrHandler
        Dim Cols() As String = Split(SearchCols, ",")
        Dim Values(UBound(Cols)) As String
        Dim i, k As Integer, Match As Boolean
        For k = UBound(Cols) To 1 Step -1
            Values(k) = Mid(SearchValues, InStrRev(SearchValues, ",") + 1)
            SearchValues = Mid(SearchValues, 1, InStrRev(SearchValues, ",") - 1)
        Next
        Values(0) = SearchValues
        For i = 0 To grid.Rows - 1
            Match = True
            For k = 0 To UBound(Cols)
                If UCase(Trim(grid.TextMatrix(i, CInt(Val(Cols(k)))))) <> UCase(Trim(Values(k))) Then Match = False : Exit For
            Next
            If Match Then
                FoundRow = i
                CheckForLedgerName = True
                Exit Function
            End If
        Next
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "CheckForLedgerName", False, True)
    End Function
#End Region

#Region "Excel export"
    ''' <summary>
    ''' The "|" list that maps sheet columns to grid columns (entry n is sheet column n), with
    ''' GrdCol put in at sheet column XlCol; later entries move one column right.
    ''' </summary>
    Private Function InsertColOrder(ByVal OrderStr As String, ByVal GrdCol As String, ByVal XlCol As Integer) As String
        Dim Parts As New List(Of String)
        If OrderStr <> "" Then Parts.AddRange(Split(OrderStr, "|"))
        Do While Parts.Count < XlCol - 1
            Parts.Add("")
        Loop
        Parts.Insert(Math.Max(XlCol - 1, 0), GrdCol)
        InsertColOrder = Join(Parts.ToArray(), "|")
    End Function

    ''' <summary>
    ''' Applies the rules of a settings file (a grid with the headings Type, SpecialFormat, Format,
    ''' Column, Row and Value) whose Type list holds typestr. A rule with a Value writes it (a
    ''' formula in [..] is worked out first) at sheet row XLRowCount + Row, column Column, and
    ''' formats it; any other rule is passed to SearchTargetCell. XLRowCount and XLColCount are the
    ''' sheet's used rows and columns, 0 when not known yet.
    ''' </summary>
    Private Sub FormatXlUsingSettingsTxt(ByRef xlSH As Object, ByVal XLRowCount As Integer, ByVal XLColCount As Integer, ByVal typestr As String, ByVal SettingsFile As String, ByRef g1 As Axwingrid, ByVal FirstGridRow As Integer, ByVal LastGridRow As Integer, ByRef ExcelOrderStr As String, ByVal HeadingString As String)
        On Error GoTo ErrHandler
        Dim Rules As New winhidegrid
        Dim FileData(25) As String
        Dim i, ColType, ColSpecial, ColFormat, ColTarget, ColRow, ColValue As Integer
        Dim CellValue As String, XlRow, XlCol As Integer
        Rules.Rows = 0
        FileReadWrite(SettingsFile, True, 25, "", "RA", FileData, "", Rules, "", "", False, False, "FormatXlUsingSettingsTxt", False, Nothing)
        ColType = getcolnum("Type", Rules, 0, "", False)
        ColSpecial = getcolnum("SpecialFormat", Rules, 0, "", False)
        ColFormat = getcolnum("Format", Rules, 0, "", False)
        ColTarget = getcolnum("Column", Rules, 0, "", False)
        ColRow = getcolnum("Row", Rules, 0, "", False)
        ColValue = getcolnum("Value", Rules, 0, "", False)
        If ColType = -1 Or ColFormat = -1 Or ColTarget = -1 Then Exit Sub
        For i = 1 To Rules.Rows - 1
            If InStr(1, "," & Replace(Rules.TextMatrix(i, ColType), " ", "") & ",", "," & typestr & ",", CompareMethod.Text) > 0 Then
                CellValue = ""
                If ColValue <> -1 Then CellValue = Trim(Rules.TextMatrix(i, ColValue))
                If CellValue <> "" Then
                    If InStr(1, CellValue, "[") > 0 Then CellValue = get_result_from_formula(frmmain.msfg1, CellValue)
                    XlRow = XLRowCount + IIf(ColRow = -1, 1, Val(Rules.TextMatrix(i, Math.Max(ColRow, 0))))
                    XlCol = Math.Max(CInt(Val(Rules.TextMatrix(i, ColTarget))), 1)
                    xlSH.Cells(XlRow, XlCol).value = CellValue
                    ApplyFormatOn(xlSH, XlRow, XlCol, Rules.TextMatrix(i, ColFormat), "", 0, 0)
                ElseIf ColSpecial <> -1 Then
                    SearchTargetCell(xlSH, XLRowCount, XLColCount, Rules.TextMatrix(i, ColFormat), Rules.TextMatrix(i, ColTarget), g1, Rules.TextMatrix(i, ColSpecial), typestr, XLColCount, XLRowCount, ExcelOrderStr, HeadingString)
                End If
            End If
        Next
        Rules = Nothing
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "FormatXlUsingSettingsTxt", False, True)
    End Sub
#End Region

    ''' <summary>
    ''' Under the P&amp;L appropriation row (reserved name "Profit &amp; Loss A/c"), entries to the
    ''' same account are merged into the first one, netted to one side, and the rows after the
    ''' opening balance row are numbered again.
    ''' </summary>
    Private Sub MergePandL(ByRef msfgTB As Axwingrid)
        On Error GoTo ErrHandler
        Dim PLRow, i, j, n As Integer, Prefix As String
        Dim Amt As Double
        PLRow = -1
        For i = 8 To msfgTB.Rows - 1
            If UCase(Trim(msfgTB.TextMatrix(i, 19))) = UCase("Profit & Loss A/c") And Trim(msfgTB.TextMatrix(i, 18)) = "Y" Then PLRow = i : Exit For
        Next
        If PLRow = -1 Then Exit Sub
        Prefix = Trim(msfgTB.TextMatrix(PLRow, 11)) & "."
        ' The first row under it is the opening balance and is left alone.
        i = PLRow + 2
        Do While i < msfgTB.Rows AndAlso InStr(1, Trim(msfgTB.TextMatrix(i, 11)), Prefix) = 1
            j = i + 1
            Amt = Val(Replace(msfgTB.TextMatrix(i, 8), ",", "")) - Val(Replace(msfgTB.TextMatrix(i, 9), ",", ""))
            n = 0
            Do While j < msfgTB.Rows AndAlso InStr(1, Trim(msfgTB.TextMatrix(j, 11)), Prefix) = 1
                If UCase(Trim(msfgTB.TextMatrix(j, 6))) = UCase(Trim(msfgTB.TextMatrix(i, 6))) Then
                    Amt += Val(Replace(msfgTB.TextMatrix(j, 8), ",", "")) - Val(Replace(msfgTB.TextMatrix(j, 9), ",", ""))
                    msfgTB.RemoveItem(j)
                    n += 1
                Else
                    j += 1
                End If
            Loop
            If n > 0 Then
                msfgTB.TextMatrix(i, 8) = IIf(Amt > 0, CStr(Amt), "")
                msfgTB.TextMatrix(i, 9) = IIf(Amt < 0, CStr(-Amt), "")
            End If
            i += 1
        Loop
        For j = PLRow + 2 To i - 1
            msfgTB.TextMatrix(j, 11) = Prefix & CStr(j - PLRow)
        Next
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "MergePandL", False, True)
    End Sub

#Region "Tally link"
    ' Tally answers XML requests over HTTP on the port set in its Tally.ini. msfgTally lists the
    ' Tally programs found: 0 program, 1 PC name, 2 program file, 3 port, 4 folder, 7 "LS" for a
    ' licence server. msfgCompany lists their open companies: 0 name, 1 PC name, 2 program file,
    ' 3 port, 4 "#IsTallyPrime$YES|" for TallyPrime.

    ''' <summary>
    ''' Sends RequestStr to Tally on HostName (this PC when blank or its own name) at PortNo and
    ''' returns the reply, or "#±ERROR±#" and the reason. The send waits for the reply.
    ''' </summary>
    Private Function RequestXML(ByVal RequestStr As String, ByVal Requirement As String, ByVal HostName As String, ByVal PortNo As String, ByVal ShowMsg As Boolean) As String
        On Error GoTo ErrHandler
        If Trim(HostName) = "" OrElse UCase(Trim(HostName)) = UCase(Trim(pcname())) Then HostName = "localhost"
        If Trim(PortNo) = "" Then PortNo = TallyDefaultPort
        objtally = New MSXML2.ServerXMLHTTP
        objtally.open("POST", "http://" & Trim(HostName) & ":" & Trim(PortNo), False)
        objtally.send(RequestStr)
        If objtally.status = 200 Then
            RequestXML = objtally.responseText
        Else
            RequestXML = "#±ERROR±#" & "Tally did not answer the " & Requirement & " request (" & objtally.status & ")"
        End If
        Exit Function
ErrHandler:
        RequestXML = "#±ERROR±#" & Err.Description
        If ShowMsg Then msglog(Err.Description & Space(10) & "RequestXML " & Requirement, False, True)
    End Function

    ''' <summary>Value of Key in the Tally.ini of TallyFolder ("Key = Value" lines), "" when absent.</summary>
    Private Function GetTallyIniValue(ByVal TallyFolder As String, ByVal Key As String) As String
        GetTallyIniValue = ""
        If Not System.IO.File.Exists(TallyFolder & "\Tally.ini") Then Exit Function
        For Each IniLine As String In System.IO.File.ReadAllLines(TallyFolder & "\Tally.ini")
            If InStr(IniLine, "=") > 0 AndAlso UCase(Trim(Mid(IniLine, 1, InStr(IniLine, "=") - 1))) = UCase(Key) Then
                Return Trim(Mid(IniLine, InStr(IniLine, "=") + 1))
            End If
        Next
    End Function

    ''' <summary>Sets Key to Value in the Tally.ini of TallyFolder, adding the line when absent.</summary>
    Private Sub SetTallyIniValue(ByVal TallyFolder As String, ByVal Key As String, ByVal Value As String)
        Dim IniLines As New List(Of String)(System.IO.File.ReadAllLines(TallyFolder & "\Tally.ini"))
        Dim i As Integer
        For i = 0 To IniLines.Count - 1
            If InStr(IniLines(i), "=") > 0 AndAlso UCase(Trim(Mid(IniLines(i), 1, InStr(IniLines(i), "=") - 1))) = UCase(Key) Then
                IniLines(i) = Key & "=" & Value
                System.IO.File.WriteAllLines(TallyFolder & "\Tally.ini", IniLines.ToArray())
                Exit Sub
            End If
        Next
        IniLines.Add(Key & "=" & Value)
        System.IO.File.WriteAllLines(TallyFolder & "\Tally.ini", IniLines.ToArray())
    End Sub

    ''' <summary>Keeps a copy of Tally.ini as Tally.ini.bak before it is changed.</summary>
    Private Sub CreateIniBackup(ByVal TallyFolder As String)
        On Error GoTo ErrHandler
        System.IO.File.Copy(TallyFolder & "\Tally.ini", TallyFolder & "\Tally.ini.bak", True)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "CreateIniBackup", False, True)
    End Sub

    ''' <summary>Lets Tally answer other programs ("Client Server" set to Both).</summary>
    Private Sub SetClientServer(ByVal TallyFolder As String)
        On Error GoTo ErrHandler
        SetTallyIniValue(TallyFolder, "Client Server", "Both")
        TallyActNone = 0
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "SetClientServer", False, True)
    End Sub

    ''' <summary>Sets the port Tally answers on.</summary>
    Private Sub ChangePortNo(ByVal TallyFolder As String, ByVal PortNo As String)
        On Error GoTo ErrHandler
        SetTallyIniValue(TallyFolder, "Port", PortNo)
        PortNoChange = 0
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "ChangePortNo", False, True)
    End Sub

    Private Sub AddTallyRow(ByRef msfgTally As Axwingrid, ByVal ExePath As String, ByVal TallyFolder As String, ByVal PortNo As String)
        msfgTally.Rows = msfgTally.Rows + 1
        msfgTally.TextMatrix(msfgTally.Rows - 1, 0) = "Tally"
        msfgTally.TextMatrix(msfgTally.Rows - 1, 1) = pcname()
        msfgTally.TextMatrix(msfgTally.Rows - 1, 2) = ExePath
        msfgTally.TextMatrix(msfgTally.Rows - 1, 3) = PortNo
        msfgTally.TextMatrix(msfgTally.Rows - 1, 4) = TallyFolder
        If UCase(GetTallyIniValue(TallyFolder, "Licence Server")) = "YES" Then msfgTally.TextMatrix(msfgTally.Rows - 1, 7) = "LS"
    End Sub

    ''' <summary>Tally programs running on this PC, as "program file" entries.</summary>
    Private Function RunningTallyPrograms() As List(Of String)
        RunningTallyPrograms = New List(Of String)
        For Each p As System.Diagnostics.Process In System.Diagnostics.Process.GetProcesses()
            Try
                If LCase(p.ProcessName).StartsWith("tally") Then RunningTallyPrograms.Add(p.MainModule.FileName)
            Catch ex As Exception
                ' A process that ends or cannot be read while listing is passed over.
            End Try
        Next
    End Function

    ''' <summary>
    ''' Lists the Tally programs (running on this PC, at the typed path when WithManualPath, and on
    ''' the ports used before) and asks each for its open companies.
    ''' </summary>
    Private Sub CmdRefresh_Click_Event(ByVal frm As frmTB, ByRef msfgTally As Axwingrid, ByRef msfgCompany As Axwingrid, ByRef pb As System.Windows.Forms.ProgressBar, Optional ByVal UsedPorts As String = "", Optional ByVal WithManualPath As Boolean = False)
        On Error GoTo ErrHandler
        Dim i As Integer, Folder, Reply, Companies, CompName, PrimeArg, UsedPort As String
        Const ListRequest As String = "<ENVELOPE><HEADER><TALLYREQUEST>Export Data</TALLYREQUEST></HEADER><BODY><EXPORTDATA><REQUESTDESC><REPORTNAME>List of Companies</REPORTNAME><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES></REQUESTDESC></EXPORTDATA></BODY></ENVELOPE>"

        msfgTally.Rows = 0
        msfgTally.Cols = 8
        For Each ExePath As String In RunningTallyPrograms()
            Folder = Mid(ExePath, 1, InStrRev(ExePath, "\") - 1)
            AddTallyRow(msfgTally, ExePath, Folder, IIf(GetTallyIniValue(Folder, "Port") = "", TallyDefaultPort, GetTallyIniValue(Folder, "Port")))
        Next
        Folder = Trim(frm.txtTlyPath.Text)
        If WithManualPath AndAlso Folder <> "" AndAlso getTallyRow(msfgTally, "", Folder) = -1 Then
            AddTallyRow(msfgTally, Folder & "\tally.exe", Folder, IIf(GetTallyIniValue(Folder, "Port") = "", TallyDefaultPort, GetTallyIniValue(Folder, "Port")))
        End If
        For Each UsedPort In Split(UsedPorts, ",")
            If Trim(UsedPort) <> "" AndAlso getrownum(Trim(UsedPort), 3, msfgTally, 1) = -1 Then AddTallyRow(msfgTally, "", "", Trim(UsedPort))
        Next
        If msfgTally.Rows = 0 Then AddTallyRow(msfgTally, "", "", TallyDefaultPort)

        msfgCompany.Rows = 1
        For i = 0 To msfgTally.Rows - 1
            IncrmtProgressBar(pb, 1, Nothing)
            If Trim(msfgTally.TextMatrix(i, 7)) <> "LS" Then
                Reply = RequestXML(ListRequest, "COMPANYLIST", msfgTally.TextMatrix(i, 1), msfgTally.TextMatrix(i, 3), False)
                If InStr(1, Reply, "#±ERROR±#") = 0 Then
                    PrimeArg = IIf(InStr(1, msfgTally.TextMatrix(i, 2), "PRIME", CompareMethod.Text) > 0, "#IsTallyPrime$YES|", "")
                    Companies = Reply
                    CompName = GetXmlKeyVal(Companies, "COMPANYNAME")
                    Do While Trim(CompName) <> ""
                        msfgCompany.Rows = msfgCompany.Rows + 1
                        msfgCompany.TextMatrix(msfgCompany.Rows - 1, 0) = Replace_str(CompName, "xml to normal", False)
                        msfgCompany.TextMatrix(msfgCompany.Rows - 1, 1) = msfgTally.TextMatrix(i, 1)
                        msfgCompany.TextMatrix(msfgCompany.Rows - 1, 2) = msfgTally.TextMatrix(i, 2)
                        msfgCompany.TextMatrix(msfgCompany.Rows - 1, 3) = msfgTally.TextMatrix(i, 3)
                        msfgCompany.TextMatrix(msfgCompany.Rows - 1, 4) = PrimeArg
                        ' The name read is taken out so the next one is found.
                        Companies = Replace(Companies, "<COMPANYNAME>" & CompName & "</COMPANYNAME>", "", 1, 1)
                        CompName = GetXmlKeyVal(Companies, "COMPANYNAME")
                    Loop
                End If
            End If
        Next
        frm.SetLablCaption()
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "CmdRefresh_Click_Event", False, True)
    End Sub

    ''' <summary>Row of msfgTally for the Tally program ExePath, or in TallyFolder; -1 when not listed.</summary>
    Private Function getTallyRow(ByRef msfgTally As Axwingrid, ByVal ExePath As String, ByVal TallyFolder As String) As Integer
        Dim i As Integer
        getTallyRow = -1
        For i = 0 To msfgTally.Rows - 1
            If (Trim(ExePath) <> "" AndAlso UCase(Trim(msfgTally.TextMatrix(i, 2))) = UCase(Trim(ExePath))) OrElse (Trim(TallyFolder) <> "" AndAlso UCase(Trim(msfgTally.TextMatrix(i, 4))) = UCase(Trim(TallyFolder))) Then
                Return i
            End If
        Next
    End Function

    ''' <summary>Whether a company was found from the Tally at the typed path.</summary>
    Private Function checkCompanyAdded(ByVal frm As frmTB, ByRef msfgCompany As Axwingrid, ByRef msfgTally As Axwingrid) As Boolean
        Dim i As Integer
        Dim TallyRow As Integer = getTallyRow(msfgTally, "", Trim(frm.txtTlyPath.Text))
        If TallyRow = -1 Then Exit Function
        For i = 1 To msfgCompany.Rows - 1
            If UCase(Trim(msfgCompany.TextMatrix(i, 2))) = UCase(Trim(msfgTally.TextMatrix(TallyRow, 2))) Then Return True
        Next
    End Function

    ''' <summary>
    ''' Prepares the repair of the Tally at row TallyRow: notes whether Tally.ini keeps it from
    ''' answering (TallyActNone) or its port is taken by another Tally (PortNoChange, with a free
    ''' port chosen and added to UsedPorts), keeps "folder#program#port" in TallyArgs and shows the
    ''' repair frame, which asks to close Tally first.
    ''' </summary>
    Private Sub PrepareTallyRepair(ByVal frm As frmTB, ByVal TallyRow As Integer, ByRef msfgTally As Axwingrid, ByRef UsedPorts As String, ByVal Manual As Boolean)
        Dim Folder As String = Trim(msfgTally.TextMatrix(TallyRow, 4))
        Dim PortNo As String = GetTallyIniValue(Folder, "Port")
        Dim i, FreePort As Integer
        TallyActNone = IIf(UCase(GetTallyIniValue(Folder, "Client Server")) = "NONE" Or GetTallyIniValue(Folder, "Client Server") = "", 1, 0)
        PortNoChange = 0
        For i = 0 To msfgTally.Rows - 1
            If i <> TallyRow AndAlso Trim(msfgTally.TextMatrix(i, 2)) <> "" AndAlso Trim(msfgTally.TextMatrix(i, 3)) = PortNo Then PortNoChange = 1
        Next
        If PortNo = "" Then PortNoChange = 1
        If PortNoChange = 1 Then
            FreePort = CInt(TallyDefaultPort)
            Do While InStr(1, "," & UsedPorts & ",", "," & FreePort & ",") > 0 Or getrownum(CStr(FreePort), 3, msfgTally, 1) <> -1
                FreePort += 1
            Loop
            PortNo = CStr(FreePort)
            UsedPorts = UsedPorts & IIf(UsedPorts = "" Or Strings.Right(UsedPorts, 1) = ",", "", ",") & PortNo & ","
        End If
        frm.TallyArgs = Folder & "#" & Trim(msfgTally.TextMatrix(TallyRow, 2)) & "#" & PortNo
        frm.lblRepair.Tag = IIf(TallyActNone = 1 Or PortNoChange = 1, "CLOSE", "CLOSEANDSHIFT") & IIf(Manual, "MANUAL", "")
        frm.lblRepair.Text = "The link to 'Tally' (" & Folder & ") has to be set right." & vbNewLine & "Close 'Tally' and then click 'OK'."
        frm.FraRepair.Visible = True
        frm.FraRepair.BringToFront()
    End Sub

    ''' <summary>Repairs the link to the first Tally program found running on this PC.</summary>
    Private Sub cmdRepair_Click_Event(ByVal frm As frmTB, ByRef msfgTally As Axwingrid, ByRef pb As System.Windows.Forms.ProgressBar, ByRef UsedPorts As String)
        On Error GoTo ErrHandler
        Dim i As Integer
        For i = 0 To msfgTally.Rows - 1
            IncrmtProgressBar(pb, 1, Nothing)
            If Trim(msfgTally.TextMatrix(i, 2)) <> "" AndAlso Trim(msfgTally.TextMatrix(i, 7)) <> "LS" AndAlso UCase(Trim(msfgTally.TextMatrix(i, 1))) = UCase(Trim(pcname())) Then
                PrepareTallyRepair(frm, i, msfgTally, UsedPorts, False)
                Exit Sub
            End If
        Next
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "cmdRepair_Click_Event", False, True)
    End Sub

    ''' <summary>Repairs the link to the Tally at the typed path, row TallyRow of msfgTally.</summary>
    Private Sub TallyLinkRepairManual(ByVal frm As frmTB, ByVal TallyRow As Integer, ByRef msfgTally As Axwingrid, ByRef pb As System.Windows.Forms.ProgressBar, ByRef UsedPorts As String)
        On Error GoTo ErrHandler
        IncrmtProgressBar(pb, 1, Nothing)
        If TallyRow < 0 Then Exit Sub
        PrepareTallyRepair(frm, TallyRow, msfgTally, UsedPorts, True)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "TallyLinkRepairManual", False, True)
    End Sub
#End Region

End Class
