' Loads a binary template file of fixed-length records into the main form's msfgxml grid, one
' hidden row per record, and returns True only when the whole file has been read. Specialxmlflag 3
' or 4 selects the xmltemplatedata_3cdOther record layout; any other value uses xmltemplatedata.
' Each field goes through Encrypt with ed before it lands in its column. When TotServicesSelected
' is above 1, runs of rows that share a column 28 value are handed to AddAndcopyRows as each run
' ends. The global caniE is saved on entry and put back on every exit path, including the error
' handler.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Module ModXML

    Function xmlTeplateFileToGridd(ByRef sFile As String, ByRef ed As Integer, Optional ByRef Specialxmlflag As Byte = Nothing, Optional ByRef TotServicesSelected As Integer = -1, Optional ByRef ImprtMultShtArryMthd As Boolean = False) As Boolean
        On Error GoTo ErrHand
        Dim LastCm As Boolean
        Dim fs As Scripting.FileSystemObject
        ' ra keeps the open file number so the error handler closes the file only when it was
        ' actually opened; it stays 0 until FileOpen succeeds.
        Dim i, fn, ra, r As Integer
        ' PrvOr is the first grid row of the current column 28 run, or -1 when no run is open;
        ' PrvRs holds that run's column 28 text.
        Dim PrvOr As Integer
        Dim rt As Integer
        Dim rem_PH_data As xmltemplatedata
        Dim Rem_PH_data3 As xmltemplatedata_3cdOther
        Dim ForceAdder As Boolean
        Dim Rs, PrvRs As String
        '.........
        Rem_PH_data = Nothing : Rem_PH_data3 = Nothing
        Rs = "" : PrvRs = "" : PrvOr = -1
        ' caniE is switched off for the duration of the load and restored from LastCm before each
        ' exit.
        LastCm = caniE
        caniE = False
        fs = New Scripting.FileSystemObject

        fn = FreeFile()
        ' The result stays False on the missing-file exit and in the error handler, so callers
        ' only see True after a full read.
        xmlTeplateFileToGridd = False
        If fs.FileExists(sFile) = False Then
            MsgWelrezo("2056", "", "", "")
            fs = Nothing
            caniE = LastCm
            msglog(sFile & " not found for further processing in xmlTeplateFileToGridd proc.", False, True)
            Exit Function
        End If
        If Specialxmlflag = 3 Or Specialxmlflag = 4 Then
            ' The record length given to FileOpen is the size of the chosen structure, so each
            ' FileGet reads exactly one record; a file written with the other layout would be read
            ' out of step.
            FileOpen(fn, sFile, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared, Len(Rem_PH_data3))
            ra = fn
            ' The first record is read before the loop, and each pass reads the next one at its
            ' end, so the EOF test always refers to the record about to be written.
            FileGet(fn, Rem_PH_data3)
        Else
            FileOpen(fn, sFile, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared, Len(rem_PH_data))
            ra = fn
            FileGet(fn, rem_PH_data)
        End If

        With frmmain.msfgxml
            Error_WarningGridFormatting(frmmain.msfgxml)
            .ColWidth(-1) = 0
            frmmain.chkShowAll.Item(0).CheckState = System.Windows.Forms.CheckState.Unchecked
            ' Widths scale with the primary screen. Assuming 15 twips per pixel, a 1920-pixel
            ' screen is 28800 twips, so column 1 gets 28800/15 = 1920 and column 2 about 4320.
            .ColWidth(1) = VB6.PixelsToTwipsX(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width) / 15
            .ColWidth(2) = VB6.PixelsToTwipsX(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width) / 6.666667
            .ColWidth(.Cols - 4) = VB6.PixelsToTwipsX(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width) / 14.22223
            .ColWidth(9) = (VB6.PixelsToTwipsX(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width) / 6.059172)
            .ColAlignment(9) = wingridCAERPV1.FlexAlignmentConstants.flexAlignLeftCenter
            .ColWidth(.Cols - 3) = (VB6.PixelsToTwipsX(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width) / 2.65974)
            .ColWidth(.Cols - 2) = (VB6.PixelsToTwipsX(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width) / 7.796954)
            If Specialxmlflag = 3 Or Specialxmlflag = 4 Then
                ' New rows start after any rows already in the grid. Rows are added 10000 at a
                ' time so the grid is not resized once per record.
                r = .Rows
                .Rows = .Rows + 10000
                rt = .Rows
                Do Until EOF(fn)
                    ' Every loaded row is created with zero height, so it is hidden.
                    .RowHeight(r) = 0
                    .TextMatrix(r, 0) = Encrypt(Rem_PH_data3.FirstCol, ed)
                    .TextMatrix(r, 1) = Encrypt(Rem_PH_data3.path, ed)
                    .TextMatrix(r, 2) = Encrypt(Rem_PH_data3.Element, ed)
                    .TextMatrix(r, 3) = Encrypt(Rem_PH_data3.Labels, ed)
                    .TextMatrix(r, 4) = Encrypt(Rem_PH_data3.Reference, ed)
                    .TextMatrix(r, 5) = Encrypt(Rem_PH_data3.Input, ed)
                    .TextMatrix(r, 6) = Encrypt(Rem_PH_data3.Attributes, ed)
                    .TextMatrix(r, 7) = Encrypt(Rem_PH_data3.xmlfiledata, ed)
                    .TextMatrix(r, 8) = Encrypt(Rem_PH_data3.StaticValue, ed)
                    .TextMatrix(r, 9) = Encrypt(Rem_PH_data3.Description, ed)
                    .TextMatrix(r, 10) = Encrypt(Rem_PH_data3.xmlconvertionFormula, ed)
                    .TextMatrix(r, 11) = Encrypt(Rem_PH_data3.GroupName, ed)
                    .TextMatrix(r, 12) = Encrypt(Rem_PH_data3.DataType, ed)
                    .TextMatrix(r, 13) = Encrypt(Rem_PH_data3.DefaultValue, ed)
                    .TextMatrix(r, 14) = Encrypt(Rem_PH_data3.Enumeration, ed)
                    .TextMatrix(r, 15) = Encrypt(Rem_PH_data3.Fixed, ed)
                    .TextMatrix(r, 16) = Encrypt(Rem_PH_data3.Length, ed)
                    .TextMatrix(r, 17) = Encrypt(Rem_PH_data3.MaxLength, ed)
                    .TextMatrix(r, 18) = Encrypt(Rem_PH_data3.MaxOccurs, ed)
                    .TextMatrix(r, 19) = Encrypt(Rem_PH_data3.MinOccurs, ed)
                    .TextMatrix(r, 20) = Encrypt(Rem_PH_data3.Pattern, ed)
                    .TextMatrix(r, 21) = Encrypt(Rem_PH_data3.TotalDigits, ed)
                    .TextMatrix(r, 22) = Encrypt(Rem_PH_data3.MaxInclusve, ed)
                    .TextMatrix(r, 23) = Encrypt(Rem_PH_data3.MinInclusive, ed)
                    .TextMatrix(r, 24) = Encrypt(Rem_PH_data3.Documentation, ed)
                    .TextMatrix(r, 25) = Encrypt(Rem_PH_data3.id, ed)
                    .TextMatrix(r, 26) = Encrypt(Rem_PH_data3.ErrorMessage, ed)
                    .TextMatrix(r, 27) = Encrypt(Rem_PH_data3.InputValid, ed)
                    .TextMatrix(r, 28) = Encrypt(Rem_PH_data3.ValidCoding, ed)
                    .TextMatrix(r, 29) = Encrypt(Rem_PH_data3.MinLength, ed)
                    .TextMatrix(r, 30) = Encrypt(Rem_PH_data3.WhiteSP, ed)
                    .TextMatrix(r, 31) = Encrypt(Rem_PH_data3.Fraction, ed)
                    .TextMatrix(r, 32) = Encrypt(Rem_PH_data3.Errwindowname, ed)
                    .TextMatrix(r, 33) = Encrypt(Rem_PH_data3.ErrIndex, ed)
                    .TextMatrix(r, 34) = Encrypt(Rem_PH_data3.Errcolnum, ed)
                    ' Only this layout fills column 35; the other branch stops at column 34.
                    .TextMatrix(r, 35) = Encrypt(Rem_PH_data3.Nillable, ed)
                    FileGet(fn, Rem_PH_data3)
                    r = r + 1
                    If r >= rt Then
                        .Rows = .Rows + 10000
                        rt = .Rows
                    End If
                Loop
                ' The row after the last record is also hidden, and .Rows = r then cuts off the
                ' unused part of the last 10000-row block, leaving that one extra row.
                .RowHeight(r) = 0
                r = r + 1
                .Rows = r
            Else
                r = .Rows
                .Rows = .Rows + 10000
                rt = .Rows
                Do Until EOF(fn)
                    ForceAdder = True
                    ' With more than one service selected, a change in column 28 value closes the
                    ' open run. Rows PrvOr to r-1 go to AddAndcopyRows before the new record is
                    ' written.
                    If TotServicesSelected > 1 Then
                        If PrvOr <> -1 Then
                            If PrvRs <> Encrypt(Rem_PH_data.ValidCoding, ed) Then
                                AddAndcopyRows(frmmain.msfgxml, PrvOr, r - 1, TotServicesSelected, PrvRs)
                                ' r moves forward by the run length times (TotServicesSelected -
                                ' 1). For example, PrvOr = 5, r = 9 and 3 services gives r = 9 +
                                ' 4*2 = 17. rt is refreshed because AddAndcopyRows may have
                                ' changed .Rows.
                                r = r + (r - PrvOr) * (TotServicesSelected - 1) : rt = .Rows
                                PrvOr = -1
                            End If
                        End If
                    Else
                        If Rs <> "" Then
                            Dim RemRs As String
                            ' Blank or "-" values never exclude a record; only a concrete code
                            ' missing from the comma-separated Rs list does. The list is wrapped
                            ' in commas so that partial matches are not counted.
                            RemRs = Trim(Encrypt(Rem_PH_data.ValidCoding, ed))
                            If RemRs <> "" And RemRs <> "-" Then
                                If InStr(1, "," & Rs & ",", "," & RemRs & ",") = False Then ForceAdder = False
                            End If
                        End If
                    End If

                    If ForceAdder = True Then
                        .RowHeight(r) = 0
                        .TextMatrix(r, 0) = Encrypt(Rem_PH_data.FirstCol, ed)
                        .TextMatrix(r, 1) = Encrypt(Rem_PH_data.path, ed)
                        .TextMatrix(r, 2) = Encrypt(Rem_PH_data.Element, ed)
                        .TextMatrix(r, 3) = Encrypt(Rem_PH_data.Labels, ed)
                        .TextMatrix(r, 4) = Encrypt(Rem_PH_data.Reference, ed)
                        .TextMatrix(r, 5) = Encrypt(Rem_PH_data.Input, ed)
                        .TextMatrix(r, 6) = Encrypt(Rem_PH_data.Attributes, ed)
                        .TextMatrix(r, 7) = Encrypt(Rem_PH_data.xmlfiledata, ed)
                        .TextMatrix(r, 8) = Encrypt(Rem_PH_data.StaticValue, ed)
                        .TextMatrix(r, 9) = Encrypt(Rem_PH_data.Description, ed)
                        .TextMatrix(r, 10) = Encrypt(Rem_PH_data.xmlconvertionFormula, ed)
                        .TextMatrix(r, 11) = Encrypt(Rem_PH_data.GroupName, ed)
                        .TextMatrix(r, 12) = Encrypt(Rem_PH_data.DataType, ed)
                        .TextMatrix(r, 13) = Encrypt(Rem_PH_data.DefaultValue, ed)
                        .TextMatrix(r, 14) = Encrypt(Rem_PH_data.Enumeration, ed)
                        .TextMatrix(r, 15) = Encrypt(Rem_PH_data.Fixed, ed)
                        .TextMatrix(r, 16) = Encrypt(Rem_PH_data.Length, ed)
                        .TextMatrix(r, 17) = Encrypt(Rem_PH_data.MaxLength, ed)
                        .TextMatrix(r, 18) = Encrypt(Rem_PH_data.MaxOccurs, ed)
                        .TextMatrix(r, 19) = Encrypt(Rem_PH_data.MinOccurs, ed)
                        .TextMatrix(r, 20) = Encrypt(Rem_PH_data.Pattern, ed)
                        .TextMatrix(r, 21) = Encrypt(Rem_PH_data.TotalDigits, ed)
                        .TextMatrix(r, 22) = Encrypt(Rem_PH_data.MaxInclusve, ed)
                        .TextMatrix(r, 23) = Encrypt(Rem_PH_data.MinInclusive, ed)
                        .TextMatrix(r, 24) = Encrypt(Rem_PH_data.Documentation, ed)
                        .TextMatrix(r, 25) = Encrypt(Rem_PH_data.id, ed)
                        .TextMatrix(r, 26) = Encrypt(Rem_PH_data.ErrorMessage, ed)
                        .TextMatrix(r, 27) = Encrypt(Rem_PH_data.InputValid, ed)
                        .TextMatrix(r, 28) = Encrypt(Rem_PH_data.ValidCoding, ed)
                        .TextMatrix(r, 29) = Encrypt(Rem_PH_data.MinLength, ed)
                        .TextMatrix(r, 30) = Encrypt(Rem_PH_data.WhiteSP, ed)
                        .TextMatrix(r, 31) = Encrypt(Rem_PH_data.Fraction, ed)
                        .TextMatrix(r, 32) = Encrypt(Rem_PH_data.Errwindowname, ed)
                        .TextMatrix(r, 33) = Encrypt(Rem_PH_data.ErrIndex, ed)
                        .TextMatrix(r, 34) = Encrypt(Rem_PH_data.Errcolnum, ed)
                        If TotServicesSelected > 1 Then
                            ' A run opens only on the first row with a real code (not blank, not
                            ' "-") while no run is open. Later rows with the same code extend the
                            ' run implicitly until the comparison above sees a different value.
                            If Trim(.TextMatrix(r, 28)) <> "-" And Trim(.TextMatrix(r, 28)) <> "" And PrvOr = -1 Then PrvRs = .TextMatrix(r, 28) : PrvOr = r
                        End If
                    End If
                    FileGet(fn, rem_PH_data)

                    ' r advances for every record read, whether or not ForceAdder allowed it to be
                    ' written.
                    r = r + 1
                    If r >= rt Then
                        .Rows = .Rows + 10000
                        rt = .Rows
                    End If
                Loop
                ' The last run is still open when EOF is reached, so it is flushed here with the
                ' same arithmetic as inside the loop.
                If TotServicesSelected > 1 And PrvOr <> -1 Then
                    AddAndcopyRows(frmmain.msfgxml, PrvOr, r - 1, TotServicesSelected, PrvRs)
                    r = r + (r - PrvOr) * (TotServicesSelected - 1)
                    PrvOr = -1
                End If
                .RowHeight(r) = 0
                r = r + 1
                .Rows = r
            End If
            .Col = .Cols - 1
            ' no_rwcl_chg is set to 1 while .Row is moved through every row to paint it white,
            ' then restored to its earlier value rather than to 0.
            Dim prvNoRow As Byte = no_rwcl_chg
            no_rwcl_chg = 1
            For i = 1 To .Rows - 1
                .Row = i
                .CellBackColor = System.Drawing.Color.White
            Next
            no_rwcl_chg = prvNoRow

        End With
        ' Close the file.
        FileClose(fn)
        ra = 0
        caniE = LastCm
        ' The header row is fixed only when at least one data row exists, since FixedRows cannot
        ' reach .Rows.
        If frmmain.msfgxml.Rows > 1 Then frmmain.msfgxml.FixedRows = 1
        xmlTeplateFileToGridd = True
        fs = Nothing
        Exit Function

ErrHand:
        ' The handler restores caniE, logs the error text with the procedure name, and closes the
        ' file if it was opened; the function returns False.
        caniE = LastCm
        msglog(Err.Description & Space(10) & "xmlTeplateFileToGridd", False, True)
        If ra <> 0 Then
            FileClose(ra)
        End If
        fs = Nothing
    End Function
End Module
