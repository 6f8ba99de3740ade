Option Strict Off
Option Explicit On

' Members of ModProcessFormula that its pieces call: the Windows functions it
' calls (done with .NET), the marker scan of str_cut and GetFirstSepPos, the matching-row search
' of getGridVal, the quarter dates of FRM16TDS, the Form 26AS "AllCols" copy and the form
' details lookups.
Partial Module ModProcessFormula

    ' Platform id of Windows 95/98/Me in GetVersionEx, and the GetSystemMetrics index that is
    ' nonzero on Windows Server 2003 R2 (get_OS_Version).
    Private Const VER_PLATFORM_WIN32_WINDOWS As Integer = 1
    Private Const SM_SERVERR2 As Integer = 89

    ' The Windows functions the pieces call, done with .NET: the culture of this machine stands
    ' for its locale. As in Windows, a buffer too small (cchData 0 asks the size) gets nothing and
    ' the size needed, null included, is returned; a filled buffer ends in a null.
    Private Function GetLocaleInfo(ByVal Locale As Integer, ByVal LCType As Integer, ByRef lpLCData As String, ByVal cchData As Integer) As Integer
        Dim culture As New System.Globalization.CultureInfo(Locale)
        Dim value As String
        Select Case LCType
            Case 2 ' LOCALE_SLANGUAGE
                value = culture.DisplayName
            Case &H1F ' LOCALE_SSHORTDATE
                value = culture.DateTimeFormat.ShortDatePattern
            Case Else
                Return 0
        End Select
        If cchData < Len(value) + 1 Then Return Len(value) + 1
        lpLCData = value & vbNullChar & Mid(lpLCData, Len(value) + 2)
        Return Len(value) + 1
    End Function

    Private Function GetUserDefaultLCID() As Integer
        Return System.Globalization.CultureInfo.CurrentCulture.LCID
    End Function

    Private Function GetSystemDefaultLCID() As Integer
        Return System.Globalization.CultureInfo.InstalledUICulture.LCID
    End Function

    ' The path with each part named as it stands on disk; 0, and the buffer left, for a path
    ' that does not exist.
    Private Function GetLongPathName(ByVal lpszShortPath As String, ByRef lpszLongPath As String, ByVal cchBuffer As Integer) As Integer
        Dim part As System.IO.FileSystemInfo = New System.IO.FileInfo(lpszShortPath)
        Dim parent As System.IO.DirectoryInfo, found() As System.IO.FileSystemInfo
        Dim longPath As String = ""
        If Not part.Exists Then part = New System.IO.DirectoryInfo(lpszShortPath)
        If Not part.Exists Then Return 0
        Do
            parent = If(TypeOf part Is System.IO.FileInfo, CType(part, System.IO.FileInfo).Directory, CType(part, System.IO.DirectoryInfo).Parent)
            If parent Is Nothing Then Exit Do
            found = parent.GetFileSystemInfos(part.Name)
            longPath = System.IO.Path.DirectorySeparatorChar & If(found.Length > 0, found(0).Name, part.Name) & longPath
            part = parent
        Loop
        longPath = If(longPath = "", part.FullName, part.FullName.TrimEnd(System.IO.Path.DirectorySeparatorChar) & longPath)
        If cchBuffer < Len(longPath) + 1 Then Return Len(longPath) + 1
        lpszLongPath = longPath & vbNullChar & Mid(lpszLongPath, Len(longPath) + 2)
        Return Len(longPath)
    End Function

    ' Platform, version and service pack of this machine; the product type (1 workstation, 2
    ' domain controller, 3 server) as Windows keeps it in its registry.
    Private Function GetVersionExOS(ByRef lpVersionInformation As OSVERSIONINFOEX) As Integer
        Dim os As OperatingSystem = Environment.OSVersion
        With lpVersionInformation
            .dwPlatformId = os.Platform
            .dwMajorVersion = os.Version.Major
            .dwMinorVersion = os.Version.Minor
            .dwBuildNumber = os.Version.Build
            .szCSDVersion = (os.ServicePack & vbNullChar).ToCharArray()
            Select Case CStr(Microsoft.Win32.Registry.GetValue("HKEY_LOCAL_MACHINE\SYSTEM\CurrentControlSet\Control\ProductOptions", "ProductType", ""))
                Case "WinNT" : .wProductType = 1
                Case "LanmanNT" : .wProductType = 2
                Case "ServerNT" : .wProductType = 3
            End Select
        End With
        Return 1
    End Function

    ' EM_GETLINECOUNT (&HBA): the lines of the text box, wrapped ones counted, 1 when empty;
    ' counted from the first line's number, which is 0 on Windows and 1 under Mono.
    Private Function SendMessageAsLong(ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
        Dim box As System.Windows.Forms.TextBoxBase = TryCast(System.Windows.Forms.Control.FromHandle(New IntPtr(hwnd)), System.Windows.Forms.TextBoxBase)
        If box Is Nothing OrElse wMsg <> &HBA Then Return 0
        Return box.GetLineFromCharIndex(box.TextLength) - box.GetLineFromCharIndex(0) + 1
    End Function

    ''' <summary>
    ''' Position of the last character of the IgEndVar that closes the first IgStrtVar found from
    ''' StrtPos on, counting nested pairs, so separators up to it belong to the marked section.
    ''' Without a start marker, or without its closing one, the whole rest of InptStr is ignored.
    ''' </summary>
    Public Function ignore_func(ByVal InptStr As String, ByVal StrtPos As Integer, ByVal IgStrtVar As String, ByVal IgEndVar As String) As Integer
        Dim pos As Integer, depth As Integer, nxtStrt As Integer, nxtEnd As Integer
        On Error GoTo ErrHand
        ignore_func = Len(InptStr)
        pos = InStr(StrtPos, InptStr, IgStrtVar, CompareMethod.Binary)
        If pos = 0 Then Exit Function
        depth = 1
        pos = pos + Len(IgStrtVar)
        Do
            nxtEnd = InStr(pos, InptStr, IgEndVar, CompareMethod.Binary)
            If nxtEnd = 0 Then Exit Function
            nxtStrt = InStr(pos, InptStr, IgStrtVar, CompareMethod.Binary)
            If nxtStrt > 0 And nxtStrt < nxtEnd Then
                depth = depth + 1
                pos = nxtStrt + Len(IgStrtVar)
            Else
                depth = depth - 1
                pos = nxtEnd + Len(IgEndVar)
            End If
        Loop Until depth = 0
        ignore_func = pos - 1
        Exit Function
ErrHand:
        msglog(Err.Description & Space(10) & "ignore_func", False, True)
    End Function

    ''' <summary>
    ''' Finds, below header row HeadRow, the first row (of sub-grid SubGridname when given) whose
    ''' columns named in MatchCol ("A|B") hold the values in MatchVal ("x|y"), trimmed and case
    ''' ignored. Names with no header column are passed over. Returns True with the row in
    ''' foundRow.
    ''' </summary>
    Public Function CompareDataStringInGrid(ByVal MatchVal As String, ByVal MatchCol As String, ByRef grid As AxwingridCAERPV1.Axwingrid, ByRef foundRow As Integer, ByVal HeadRow As Integer, ByVal SubGridname As String) As Boolean
        Dim ColArr() As String, ValArr() As String
        Dim ColNums() As Integer
        Dim i As Integer, r As Integer, Compared As Boolean, RowMatches As Boolean
        On Error GoTo ErrHand
        ColArr = Split(MatchCol, "|")
        ValArr = Split(MatchVal, "|")
        ReDim ColNums(UBound(ColArr))
        For i = 0 To UBound(ColArr)
            ColNums(i) = -1
            If i <= UBound(ValArr) Then ColNums(i) = getcolnum(ColArr(i), grid, HeadRow, SubGridname, False)
        Next
        For r = HeadRow + 1 To grid.Rows - 1
            If Trim(SubGridname) = "" Or UCase(Trim(grid.get_TextMatrix(r, 0))) = UCase(Trim(SubGridname)) Then
                Compared = False
                RowMatches = True
                For i = 0 To UBound(ColNums)
                    If ColNums(i) <> -1 Then
                        Compared = True
                        If UCase(Trim(grid.get_TextMatrix(r, ColNums(i)))) <> UCase(Trim(ValArr(i))) Then RowMatches = False : Exit For
                    End If
                Next
                If Compared And RowMatches Then
                    foundRow = r
                    Return True
                End If
            End If
        Next
        Exit Function
ErrHand:
        msglog(Err.Description & Space(10) & "CompareDataStringInGrid", False, True)
    End Function

    ''' <summary>
    ''' First and last day of quarter Quarter ("1" to "4", April to March) of the financial year
    ''' before the assessment year; any other value gives the whole financial year.
    ''' </summary>
    Public Sub get_date(ByVal Quarter As String, ByRef sDate As String, ByRef pDate As String)
        Dim fy As Integer
        On Error GoTo ErrHand
        fy = ay_First_part - 1
        Select Case Val(Quarter)
            Case 1 : sDate = "01-Apr-" & fy : pDate = "30-Jun-" & fy
            Case 2 : sDate = "01-Jul-" & fy : pDate = "30-Sep-" & fy
            Case 3 : sDate = "01-Oct-" & fy : pDate = "31-Dec-" & fy
            Case 4 : sDate = "01-Jan-" & (fy + 1) : pDate = "31-Mar-" & (fy + 1)
            Case Else : sDate = "01-Apr-" & fy : pDate = "31-Mar-" & (fy + 1)
        End Select
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "get_date", False, True)
    End Sub

    ''' <summary>
    ''' The "AllCols" case of GetSwValueFrm26As: copies every column of the rows below heading row
    ''' StrtRow up to EndRow into the export grid, leaving out rows whose serial-number column
    ''' (SLNOCOL) is blank, as the column-by-column case does.
    ''' </summary>
    Public Sub CopyForm26ToDetailedsheet(ByVal Frm26ASArg As String, ByRef MsfgSrc As AxwingridCAERPV1.Axwingrid, ByRef MsfgDest As AxwingridCAERPV1.Axwingrid, ByVal StrtRow As Integer, ByVal EndRow As Integer)
        Dim r As Integer, c As Integer, SlCol As Integer
        On Error GoTo ErrHand
        SlCol = getcolnum(getArgColVal("SLNOCOL", Frm26ASArg), MsfgSrc, StrtRow, "", True)
        MsfgDest.Cols = MsfgSrc.Cols
        For r = StrtRow + 1 To EndRow
            If SlCol = -1 OrElse Trim(MsfgSrc.get_TextMatrix(r, SlCol)) <> "" Then
                MsfgDest.Rows = MsfgDest.Rows + 1
                For c = 0 To MsfgSrc.Cols - 1
                    MsfgDest.set_TextMatrix(MsfgDest.Rows - 1, c, MsfgSrc.get_TextMatrix(r, c))
                Next
            End If
        Next
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "CopyForm26ToDetailedsheet", False, True)
    End Sub

    ''' <summary>
    ''' Setting FieldName ("REF_TABLE", ...) of form sFormname, read as frmforms_table_get reads it
    ''' for the open form; DefaultVal when blank.
    ''' </summary>
    Public Function details_get_from_table(ByVal sFormname As String, ByVal FieldName As String, Optional ByVal DefaultVal As String = "") As String
        Dim CurForm As String
        CurForm = frmforms_form_name
        On Error GoTo ErrHand
        frmforms_form_name = sFormname
        details_get_from_table = frmforms_table_get(FieldName, False)
        frmforms_form_name = CurForm
        If Trim(details_get_from_table) = "" Then details_get_from_table = DefaultVal
        Exit Function
ErrHand:
        frmforms_form_name = CurForm
        msglog(Err.Description & Space(10) & "details_get_from_table", False, True)
    End Function

    ''' <summary>
    ''' Cuts the entered details of form FormName out of the year-change grid (the rows between
    ''' "START form" and "END form", sr to er) into MsfgTmp below a blank header row, and tags
    ''' MsfgTmp with the form. A grid already tagged with the form is reused unless ReCut. False
    ''' when the file holds no details of the form.
    ''' </summary>
    Public Function enter_details_cut(ByRef MsfgTmp As AxwingridCAERPV1.Axwingrid, ByVal FormName As String, ByRef sr As Integer, ByRef er As Integer, Optional ByVal ReCut As Boolean = False) As Boolean
        Dim i As Integer, c As Integer
        On Error GoTo ErrHand
        sr = 0 : er = 0
        With MDIItax.MSFGYRCH
            For i = .Rows - 1 To 0 Step -1
                If UCase(Trim(.get_TextMatrix(i, 0))) = "START " & UCase(FormName) Then
                    sr = i + 1
                    Exit For
                ElseIf UCase(Trim(.get_TextMatrix(i, 0))) = "END " & UCase(FormName) Then
                    er = i - 1
                End If
            Next
            If sr = 0 Or er < sr Then Exit Function
            If ReCut Or MsfgTmp.Tag <> "#FORM$" & UCase(FormName) & "|" Then
                MsfgTmp.Rows = 0
                MsfgTmp.Cols = .Cols
                MsfgTmp.Rows = 1
                For i = sr To er
                    MsfgTmp.Rows = MsfgTmp.Rows + 1
                    For c = 0 To .Cols - 1
                        MsfgTmp.set_TextMatrix(MsfgTmp.Rows - 1, c, .get_TextMatrix(i, c))
                    Next
                Next
                MsfgTmp.Tag = "#FORM$" & UCase(FormName) & "|"
            End If
        End With
        Return True
ErrHand:
        msglog(Err.Description & Space(10) & "enter_details_cut", False, True)
    End Function

End Module
