' Turns spreadsheet cells, database rows and text files into values for the application's grid,
' toolbar, message and feature-list features. The Excel routines take late-bound sheet objects and
' locate their data with marker cells. The RTF routine rewrites a file's colour table through a
' temporary file. The folder routines use shell calls plus a browse-dialog callback. Every routine
' catches its own errors and reports them through msglog. The file routines keep each open handle
' in a separate variable so the error handler can close it.
Imports ADODB
Imports Microsoft.VisualBasic.FileSystem

Partial Module ModFilter



    ''' <summary>
    ''' Copies the block above and left of two marker cells into the grid. The LastCol_str marker is
    ''' looked for in row 1 and the LastRow_str marker in column 1. The result stays False when a
    ''' marker is missing or an error occurs. Example: markers at F1 and A10 give range A1:E9, a
    ''' 9-row by 5-column grid and TextMatrix(0,0) = A1.
    ''' </summary>
    Public Function XlRangetoGrd_New(ByRef xlSH As Object, ByRef msfg As AxwingridCAERPV1.Axwingrid, Optional ByRef LastRow_str As String = "LASTROW", Optional ByRef LastCol_str As String = "LASTCOL", Optional ByRef xlFlexRows As Boolean = False) As Boolean
        On Error GoTo ErrHand
        Dim row1 As Integer, col1 As Integer, Lastrow As Integer, Lastcol As Integer
        Dim row As Integer, col As Integer
        Dim Sally1(,) As Object
        Dim xlRange1 As Object
        Lastcol = -1
        ' The loop bound is the difference of two TextUsedRangeRowCol results plus one, so the
        ' search for the marker stops at that column count.
        For col = 1 To (TextUsedRangeRowCol(xlSH, False, False, False, True) - TextUsedRangeRowCol(xlSH, False, True, False, False) + 1)
            If UCase(Trim(xlSH.Cells(1, col).Value)) = UCase(Trim(LastCol_str)) Then
                Lastcol = col
                Exit For
            End If
        Next col
        ' No column marker means the grid is left untouched.
        If Lastcol = -1 Then Exit Function
        If xlFlexRows Then
            ' Without a row marker, the value is set one past the reported row count so that the
            ' minus-one below still keeps every row.
            Lastrow = TextUsedRangeRowCol(xlSH, False, False, True, False) + 1
        Else
            Lastrow = -1
            For row = 1 To TextUsedRangeRowCol(xlSH, False, False, True, False)
                If UCase(Trim(xlSH.Cells(row, 1).Value)) = UCase(Trim(LastRow_str)) Then
                    Lastrow = row
                    Exit For
                End If
            Next row
            If Lastrow = -1 Then Exit Function
        End If

        ' Subtracting one keeps the marker row and marker column themselves out of the copied
        ' range.
        xlRange1 = xlSH.Range(xlSH.Cells(1, 1), xlSH.Cells(Lastrow - 1, Lastcol - 1))
        ' Reading .Value from a multi-cell range gives a 1-based two-dimensional array, hence the
        ' row1 - 1 and col1 - 1 when writing the 0-based grid.
        Sally1 = xlRange1.value
        msfg.Clear()
        msfg.Cols = Lastcol - 1
        msfg.Rows = Lastrow - 1
        For row1 = 1 To Lastrow - 1
            For col1 = 1 To Lastcol - 1
                ' Line feeds inside a cell are stripped so that each grid cell shows a single
                ' line.
                If InStr(1, Sally1(row1, col1), Chr(10)) > 0 Then
                    msfg.TextMatrix(row1 - 1, col1 - 1) = Replace(Sally1(row1, col1), Chr(10), "")
                Else
                    msfg.TextMatrix(row1 - 1, col1 - 1) = Sally1(row1, col1)
                End If
            Next
        Next

        XlRangetoGrd_New = True
        Exit Function
ErrHand:
        Call msglog(Err.Description & Space(10) & "XlRangetoGrd_New", False, True)
    End Function
    ''' <summary>
    ''' When SetSheet is True, the found worksheet is returned through xlSH. Otherwise only its Name
    ''' is read, to make a missing sheet raise. Any error jumps past the True assignment, so an
    ''' absent sheet yields False without a log entry.
    ''' </summary>
    Function XlSheetExists(ByRef xlSH As Object, ByVal xlWB As Object, ByVal xlSheetName As String, Optional ByVal SetSheet As Boolean = True) As Boolean
        On Error GoTo SubErr
        Dim xlSH_name As String

        If SetSheet = True Then
            xlSH = xlWB.Worksheets(xlSheetName)
        Else
            xlSH_name = xlWB.Worksheets(xlSheetName).Name
        End If
        XlSheetExists = True
        Exit Function
SubErr:

    End Function
    ''' <summary>
    ''' "2010-2015" gives True only for years 2010 through 2015. A plain "2010" leaves TYear at 0,
    ''' so the check becomes year &gt;= 2010. A non-numeric part such as "x-2015" makes CShort
    ''' raise, which is logged and returns False.
    ''' </summary>
    Function YearRangeValied(ByRef TempAsstYear As Integer, ByVal TempYearRange As String) As Boolean
        On Error GoTo SubErr
        Dim Arr() As String, iPos2 As Integer
        Dim FYear As Integer, TYear As Integer
        If InStr(1, TempYearRange, "-") > 0 Then
            Arr = Split(TempYearRange, "-")
            If TempYearRange = "" Then
                iPos2 = -1
            Else
                iPos2 = UBound(Arr)
            End If
            FYear = CShort(Arr(0))
            TYear = CShort(Arr(1))
        Else
            FYear = CInt(Val(TempYearRange))
        End If
        If FYear > 0 And TYear > 0 Then
            If FYear <= TempAsstYear And TYear >= TempAsstYear Then
                YearRangeValied = True
            End If
        Else
            If TempAsstYear >= FYear Then
                YearRangeValied = True
            End If
        End If
        Arr = Nothing
        Exit Function
SubErr:
        Call msglog(Err.Description & " YearRangeValied", False, True)
    End Function
    ''' <summary>
    ''' Returns the index of the first item whose Tag equals strtag, or -1 when none match or an
    ''' error is logged.
    ''' </summary>
    Function toolbar_index(ByRef Toolbar As ToolStrip, ByVal strtag As String) As Integer
        On Error GoTo SubErr
        Dim i As Integer
        For i = 0 To Toolbar.Items.Count - 1
            If Toolbar.Items(i).Tag = strtag Then
                toolbar_index = i
                Exit Function
            End If
        Next
        toolbar_index = -1
        Exit Function
SubErr:
        Call msglog(Err.Description & Space(10) & "toolbar_index", False, True)
    End Function
    ''' <summary>
    ''' Runs the workbook macro by name on the given Excel application. A failure, such as the macro
    ''' being absent, is only logged.
    ''' </summary>
    Sub WorkBookUnhideSheet_Macro(ByRef xlapp As Object)
        On Error GoTo ErrHand
        Call xlapp.Run("WorkBook_UnhideSheets")
        Exit Sub
ErrHand:
        Call msglog(Err.Description & Space(10) & "WorkBookUnhideSheet_Macro", False, True)
    End Sub

    ''' <summary>
    ''' Adds a From_Year filter to the caller's query. A year of 0 is treated as 2003, and 2003 also
    ''' matches rows whose From_Year is 0, null or blank. On a match, VCdone becomes "YES" and
    ''' lstToYear takes to_year from the first row. With no row, both outputs keep the caller's
    ''' values.
    ''' </summary>
    Private Sub VersionconversionForF3item(ByVal qry As String, ByVal lstfromyear As Integer, ByRef lstToYear As Integer, ByRef VCdone As String)
        On Error GoTo ErrHand
        Dim rs As Recordset
        If lstfromyear = 0 Then lstfromyear = 2003
        qry = qry & " AND (From_Year =" & lstfromyear & " OR (" & lstfromyear & "=2003 AND (From_Year=0 OR isnull(From_Year)=true OR trim(From_Year)='')))"
        rs = New Recordset

        rs.Open(qry, conothers, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
        If Not rs.EOF Then
            VCdone = "YES"
            lstToYear = rs.Fields("to_year").Value
        End If
        rs.Close()
        rs = Nothing
        Exit Sub
ErrHand:
        Call msglog(Err.Description & Space(10) & "VersionconversionForF3item", False, True)
        ' On failure the recordset is released through the shared helper because it may still be
        ' open.
        Call close_recordsetcommon(rs, 0, 0, True)
    End Sub

    ''' <summary>
    ''' Rewrites only the first line of the RTF file, replacing colour-table entries with ColorStr,
    ''' and copies every other line unchanged into tempfile. The temp file then replaces the
    ''' original: delete first, then move. The progress bar is advanced up to three times but never
    ''' past Maximum.
    ''' </summary>
    Private Sub ApplyBorderColor(ByRef targetfile As String, ByRef tempfile As String, ByRef ColorStr As String, ByRef pBar As ProgressBar)
        On Error GoTo ErrHandler
        Dim strdata, TempColorArr() As String, colors As String
        Dim arrRowRead As Integer, Arraylast As Integer
        Dim filenumtargetfile As Integer, filenumtempfile As Integer
        Dim openTargetFile As Integer, openTempFile As Integer

        Dim fs As New Scripting.FileSystemObject

        filenumtargetfile = FreeFile()
        FileOpen(filenumtargetfile, targetfile, OpenMode.Input, OpenAccess.Default, OpenShare.Shared)
        openTargetFile = filenumtargetfile

        filenumtempfile = FreeFile()
        FileOpen(filenumtempfile, tempfile, OpenMode.Output, OpenAccess.Write, OpenShare.Shared)
        openTempFile = filenumtempfile

        If pBar.Value < pBar.Maximum Then
            pBar.Value = pBar.Value + 1
        End If
        Do While Not EOF(filenumtargetfile)
            arrRowRead = arrRowRead + 1
            strdata = LineInput(filenumtargetfile)
            If arrRowRead = 1 Then
                Dim ST1 As Integer
                ST1 = InStr(1, strdata, "{\colortbl;", CompareMethod.Text)
                Dim END1 As Integer
                END1 = InStr(ST1 + 1, strdata, "}")
                ' colors spans from "{\colortbl;" to its closing brace.
                colors = Mid(strdata, ST1, END1 - ST1 + 1)
                ' Splitting on ";" puts "{\colortbl" in element 0 and the closing "}" in the last
                ' element. The loop therefore touches only the colour entries from index 16 onward
                ' and leaves that final brace element intact.
                TempColorArr = Split(colors, ";")
                If colors = "" Then
                    Arraylast = -1
                Else
                    Arraylast = UBound(TempColorArr)
                End If
                Dim i1 As Integer
                For i1 = 16 To Arraylast - 1
                    TempColorArr(i1) = ColorStr
                Next
                colors = Join(TempColorArr, ";")
                ' The edited table is spliced back between the untouched text before and after it.
                strdata = Mid(strdata, 1, ST1 - 1) & colors & Mid(strdata, END1 + 1)
            End If
            PrintLine(filenumtempfile, strdata)
        Loop

        FileClose(filenumtargetfile)
        openTargetFile = 0

        FileClose(filenumtempfile)
        openTempFile = 0

        If pBar.Value < pBar.Maximum Then
            pBar.Value = pBar.Value + 1
        End If
        fs.DeleteFile(targetfile, True)
        TempColorArr = Nothing
        fs.MoveFile(tempfile, targetfile)
        If pBar.Value < pBar.Maximum Then
            pBar.Value = pBar.Value + 1
        End If
        fs = Nothing
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "ApplyBorderColor", False, True)
        ' Only handles still recorded as open are closed, because the normal path zeroes each one
        ' right after closing it.
        If openTargetFile <> 0 Then
            FileClose(openTargetFile)
        End If

        If openTempFile <> 0 Then
            FileClose(openTempFile)
        End If
    End Sub

    ''' <summary>
    ''' Finds this form's block entry in the comma-separated list by searching for ",FormName|P". It
    ''' keeps the text after that match up to the next comma, then passes the extracted MSGID and
    ''' enable dates to MsgWelrezo. Example: strBlockForms "A|Px,B|Py" with FormName "B" leaves "y".
    ''' With flgSingleForm the search is for ",P" and the whole remainder is kept.
    ''' </summary>
    Private Sub DisplayPendingBlockMsg(ByVal strBlockForms As String, ByVal FormName As String, ByVal DefaultMsgID As String, ByVal strAction As String, ByVal asstyr As String, Optional ByVal flgSingleForm As Boolean = False)
        On Error GoTo SubError
        Dim strDeptDate As String, SoftEnblDate As String
        Dim strOtherattr As String
        Dim tempBlockForms, msgid As String
        tempBlockForms = "," & IIf(flgSingleForm = False, FormName & "|", "") & "P"
        tempBlockForms = Mid(("," & strBlockForms), InStr(1, ("," & strBlockForms), tempBlockForms, CompareMethod.Text) + Len(tempBlockForms))
        If InStr(1, tempBlockForms, ",") > 0 And flgSingleForm = False Then
            tempBlockForms = Mid(tempBlockForms, 1, InStr(1, tempBlockForms, ",") - 1)
        End If
        msgid = getArgColVal("MSGID", tempBlockForms)
        If msgid = "" Then msgid = DefaultMsgID
        strDeptDate = getArgColVal("DEPTENBLDATE", tempBlockForms)
        SoftEnblDate = getArgColVal("SOFTENBLDATE", tempBlockForms)
        ' Attribute names and values are pipe-separated and must stay in the same order, because
        ' they are paired by position.
        strOtherattr = "sForm|action|DeptEnblDate|SoftEnblDate|AsstYr"
        Dim strValSets As String
        ' Example of the values string, assuming strAction "Save" and assessment year "2020": form
        ' "B" with empty dates gives "B|Save|||2020".
        strValSets = FormName & "|" & strAction & "|" & strDeptDate & "|" & SoftEnblDate & "|" & asstyr
        Call MsgWelrezo(msgid, strOtherattr, strValSets, "")
        Exit Sub
SubError:
        Call msglog(Err.Description & Space(10) & "DisplayPendingBlockMsg", False, True)
    End Sub
    ''' <summary>
    ''' Resolves the CSIDL folder to a path, using the main form's handle when none is given. The
    ''' result is "" when the shell call fails or the path cannot be read.
    ''' </summary>
    Function fGetSpecialFolder(ByRef CSIDL As Integer, ByRef frm As Object) As String

        Dim sPath As String
        Dim IDL As ITEMIDLIST
        On Error GoTo SubError
        fGetSpecialFolder = ""
        If frm Is Nothing Then frm = frmmain
        If SHGetSpecialFolderLocation(frm.Handle.ToInt32(), CSIDL, IDL) = 0 Then

            sPath = Space(260)
            If SHGetPathFromIDList(IDL.mkid.cb, sPath) Then
                ' The API fills a 260-character buffer. The result is cut at the first NUL so that
                ' the trailing padding is dropped.
                fGetSpecialFolder = Left(sPath, InStr(sPath, Chr(0)) - 1) & ""
            End If

        End If
        Exit Function
SubError:
        Call msglog(Err.Description & Space(10) & "fGetSpecialFolder", False, True)
    End Function

    ''' <summary>
    ''' On initialisation it sends StartFolder to the dialog. On each selection change it shows the
    ''' selected path as status text when that path can be read. It always returns 0.
    ''' </summary>
    Private Function BrowseCallbackProc(ByVal hwnd As Integer, ByVal uMsg As Integer, ByVal lp As Integer, ByVal pData As Integer) As Integer
        Dim ret As Integer
        Dim sPath As String
        On Error GoTo SubError
        Const BFFM_INITIALIZED As Short = 1
        Const BFFM_SELCHANGED As Short = 2
        Const WM_USER As Short = &H400
        Const BFFM_SETSTATUSTEXT As Integer = WM_USER + 100

        Select Case uMsg
            Case BFFM_INITIALIZED
                SendMessageAsString(hwnd, 1126, 1, StartFolder)

            Case BFFM_SELCHANGED
                sPath = Space(260)
                ret = SHGetPathFromIDList(lp, sPath)
                If (ret = 1) Then
                    SendMessageAsString(hwnd, BFFM_SETSTATUSTEXT, 0, sPath)
                End If

        End Select
        BrowseCallbackProc = 0
        Exit Function
SubError:
        Call msglog(Err.Description & Space(10) & "BrowseCallbackProc", False, True)
    End Function

    ''' <summary>
    ''' Returns its argument unchanged.
    ''' </summary>
    Private Function GetAddressofFunction(ByRef add As Integer) As Integer
        On Error GoTo Errhand
        GetAddressofFunction = add
        Exit Function
Errhand:
        Call msglog(Err.Description & Space(10) & "GetAddressofFunction", False, True)
    End Function

    ''' <summary>
    ''' FileReadWrite is called twice with the same arrData, first in mode "R" on the features list
    ''' and then in mode "W" on the download list, both keyed by feature name. The order matters
    ''' because the second call uses what the first leaves in arrData.
    ''' </summary>
    Private Sub AddFeatureToDownloadList(ByRef FeatureName As String, Optional ByRef DownloadFile As String = "", Optional ByRef FeaturesListFile As String = "")
        On Error GoTo ErrHand
        Dim arrData(25) As String
        If FeaturesListFile = "" Then
            FeaturesListFile = curdir1 & "\Update\Features.txt"
        End If
        If DownloadFile = "" Then
            DownloadFile = curdir1 & "\feat_temp\FeatDlods.txt"
        End If
        Call FileReadWrite(FeaturesListFile, False, 25, FeatureName, "R", arrData, "", Nothing, "PRYKEY:FEATURENAME", "", False, False, "AddFeatureToDownloadList", False, Nothing)
        Call FileReadWrite(DownloadFile, False, 25, FeatureName, "W", arrData, "", Nothing, "PRYKEY:FEATURENAME", "", False, False, "AddFeatureToDownloadList1", False, Nothing)
        Exit Sub
ErrHand:
        Call msglog(Err.Description & Space(10) & "AddFeatureToDownloadList", False, True)
    End Sub

    ''' <summary>
    ''' Appends Feature as one line unless a line already equals it, ignoring case and surrounding
    ''' spaces. The parent folder is created when missing. CreateFolder adds only that last folder
    ''' level.
    ''' </summary>
    Private Sub AddFeatureToMsgFile(ByRef Feature As String, Optional ByRef MsgFilePath As String = "")
        Dim filenum As Integer
        Dim openFileNum As Integer
        Dim readdata As String
        Dim dataAlreadyExists As Boolean
        Dim fs As New Scripting.FileSystemObject
        On Error GoTo ErrHand

        If MsgFilePath = "" Then
            MsgFilePath = curdir1 & "\Feat_temp\msg.txt"
        End If


        If fs.FileExists(MsgFilePath) = True Then
            filenum = FreeFile()
            FileOpen(filenum, MsgFilePath, OpenMode.Input, , OpenShare.Shared)
            openFileNum = filenum
            Do While Not EOF(filenum)
                readdata = LineInput(filenum)
                If UCase(Trim(readdata)) = UCase(Trim(Feature)) Then
                    dataAlreadyExists = True
                    Exit Do
                End If
            Loop

            FileClose(filenum)
            openFileNum = 0
        End If

        If Not dataAlreadyExists Then
            If Not fs.FolderExists(fs.GetParentFolderName(MsgFilePath)) Then
                fs.CreateFolder(fs.GetParentFolderName(MsgFilePath))
            End If
            filenum = FreeFile()
            FileOpen(filenum, MsgFilePath, OpenMode.Append, OpenAccess.Write, OpenShare.Shared)
            openFileNum = filenum
            PrintLine(filenum, Feature)
            FileClose(filenum)
            openFileNum = 0
        End If
        Exit Sub
ErrHand:
        Call msglog(Err.Description & Space(10) & "AddFeatureToMsgFile", False, True)
        ' openFileNum holds whichever handle is open at the moment of failure, the read handle or
        ' the append handle, so that one is closed.
        If openFileNum <> 0 Then
            FileClose(openFileNum)
        End If
    End Sub
End Module
