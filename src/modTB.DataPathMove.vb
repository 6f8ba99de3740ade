Option Strict Off
Option Explicit On

' Members of the options window that only its own pieces call.
Partial Friend Class frmOptions
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' After the data path has moved, takes the all-files settings of the new path: the server
    ''' settings are read again, each option's saved all-files value (column 5) goes back to its
    ''' default (column 7) and then to the value kept under TBOpt, and is shown (column 3).
    ''' </summary>
    Private Sub ReloadAllFileSettings(ByVal MsfgOptionsGrid As AxwingridCAERPV1.Axwingrid)
        On Error GoTo ErrHandler
        Dim i, r As Integer, stored As String = ""
        Dim saved As New winhidegrid
        LoadCompInfoFileToGrid(MDIItax.Msfg_ServerSetting, 1)
        For i = 3 To MsfgOptionsGrid.Rows - 1
            MsfgOptionsGrid.TextMatrix(i, OptAllFilesSavedCol) = MsfgOptionsGrid.TextMatrix(i, OptDefaultCol)
        Next
        GetCompInfoFromGrid(MDIItax.Msfg_ServerSetting, "TBOpt", stored, "", Nothing)
        saved.Rows = 0
        saved.Cols = 0
        If stored <> "" Then StringToGrid(saved, stored, ">", "#", "/", True)
        If saved.Cols >= 2 Then
            For i = 0 To saved.Rows - 1
                r = getrownum(UCase(Trim(saved.TextMatrix(i, 0))), OptIDCol, MsfgOptionsGrid, 1)
                If r <> -1 Then MsfgOptionsGrid.TextMatrix(r, OptAllFilesSavedCol) = saved.TextMatrix(i, 1)
            Next
        End If
        For i = 3 To MsfgOptionsGrid.Rows - 1
            MsfgOptionsGrid.TextMatrix(i, OptAllFilesCol) = MsfgOptionsGrid.TextMatrix(i, OptAllFilesSavedCol)
        Next
        saved = Nothing
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "ReloadAllFileSettings", False, True)
    End Sub

End Class

' The table merge of a data path move, which the MIS update also calls unqualified.
Partial Module modTB

    ''' <summary>
    ''' Merges the rows of SrcTable (source database) into DestTable (destination database).
    ''' Rows are matched on KeyCols (column names separated by "|", "," or blanks; none means no
    ''' row matches). A source row without a match is added when AddNewRows, counted in NewRecs.
    ''' For a matched row OnConflict decides: "OVERWRITE" takes the source values,
    ''' "COMPAREDATE_TIME!column" takes them when the source's date in that column is later, and
    ''' any other ("SKIP") keeps the destination row, whose blank fields are still filled from the
    ''' source when FillBlanks. Source rows that were not taken are listed on the first sheet of
    ''' ConflictBook, when one is given. Only the columns both tables have are written. Returns
    ''' False when the merge failed.
    ''' </summary>
    Public Function MergeTwoMdbTable(ByVal SrcCon As ADODB.Connection, ByVal DestCon As ADODB.Connection, ByVal SrcPath As String, ByVal DestPath As String, ByVal SrcTable As String, ByVal DestTable As String, ByVal SrcDBMSType As Byte, ByVal DestDBMSType As Byte, ByVal KeyCols As String, ByVal OnConflict As String, ByVal AddNewRows As Boolean, ByVal ConflictBook As Object, ByRef NewRecs As Integer, ByVal FillBlanks As Boolean) As Boolean
        On Error GoTo ErrHandler
        Dim rsSrc As New ADODB.Recordset, rsDest As New ADODB.Recordset
        Dim keyList As New List(Of String), names As New List(Of String), destNames As New List(Of String)
        Dim rows As New List(Of Object()), firstOfKey As New Dictionary(Of String, Integer), taken As New HashSet(Of Integer), kept As New List(Of Object())
        Dim k, mode, dateCol, key As String, row As Object(), i, r As Integer, overwrite As Boolean
        Dim sheet As Object
        For Each k In Split(Replace(Replace(KeyCols, "|", " "), ",", " "), " ")
            If Trim(k) <> "" Then keyList.Add(UCase(Trim(k)))
        Next
        mode = UCase(Trim(Split(OnConflict & "!", "!")(0)))
        dateCol = Trim(Mid(OnConflict, InStr(1, OnConflict & "!", "!") + 1))

        rsSrc.Open("select * from [" & SrcTable & "]", SrcCon, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
        For i = 0 To rsSrc.Fields.Count - 1
            names.Add(rsSrc.Fields(i).Name)
        Next
        Do While Not rsSrc.EOF
            row = New Object(names.Count - 1) {}
            For i = 0 To names.Count - 1
                row(i) = rsSrc.Fields(i).Value
            Next
            rows.Add(row)
            If keyList.Count > 0 Then
                key = ""
                For Each k In keyList
                    key = key & "|" & UCase(Trim("" & rsSrc.Fields(k).Value))
                Next
                If Not firstOfKey.ContainsKey(key) Then firstOfKey.Add(key, rows.Count - 1)
            End If
            rsSrc.MoveNext()
        Loop
        rsSrc.Close()

        rsDest.Open("select * from [" & DestTable & "]", DestCon, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
        For i = 0 To rsDest.Fields.Count - 1
            destNames.Add(UCase(rsDest.Fields(i).Name))
        Next
        If keyList.Count > 0 Then
            Do While Not rsDest.EOF
                key = ""
                For Each k In keyList
                    key = key & "|" & UCase(Trim("" & rsDest.Fields(k).Value))
                Next
                If firstOfKey.ContainsKey(key) AndAlso Not taken.Contains(firstOfKey(key)) Then
                    r = firstOfKey(key)
                    taken.Add(r)
                    row = rows(r)
                    overwrite = (mode = "OVERWRITE")
                    If mode = "COMPAREDATE_TIME" AndAlso dateCol <> "" Then
                        i = names.Count - 1
                        Do While i >= 0 AndAlso UCase(names(i)) <> UCase(dateCol)
                            i = i - 1
                        Loop
                        overwrite = i >= 0 AndAlso IsDate(row(i)) AndAlso IsDate(rsDest.Fields(names(i)).Value) AndAlso CDate(row(i)) > CDate(rsDest.Fields(names(i)).Value)
                    End If
                    For i = 0 To names.Count - 1
                        If destNames.Contains(UCase(names(i))) AndAlso Not keyList.Contains(UCase(names(i))) Then
                            If overwrite OrElse (FillBlanks AndAlso Trim("" & rsDest.Fields(names(i)).Value) = "" AndAlso Trim("" & row(i)) <> "") Then
                                rsDest.Fields(names(i)).Value = row(i)
                            End If
                        End If
                    Next
                    rsDest.Update()
                    If Not overwrite Then kept.Add(row)
                End If
                rsDest.MoveNext()
            Loop
        End If
        If AddNewRows Then
            For r = 0 To rows.Count - 1
                If Not taken.Contains(r) Then
                    rsDest.AddNew()
                    For i = 0 To names.Count - 1
                        If destNames.Contains(UCase(names(i))) AndAlso Not IsDBNull(rows(r)(i)) Then rsDest.Fields(names(i)).Value = rows(r)(i)
                    Next
                    rsDest.Update()
                    NewRecs = NewRecs + 1
                End If
            Next
        End If
        rsDest.Close()

        If Not ConflictBook Is Nothing AndAlso kept.Count > 0 Then
            sheet = ConflictBook.Worksheets(1)
            r = 1
            Do While Trim("" & sheet.Cells(r, 1).Value) <> ""
                r = r + 1
            Loop
            For i = 0 To names.Count - 1
                sheet.Cells(r, i + 1).Value = names(i)
            Next
            For Each row In kept
                r = r + 1
                For i = 0 To names.Count - 1
                    sheet.Cells(r, i + 1).Value = "" & row(i)
                Next
            Next
        End If
        Return True
ErrHandler:
        msglog(Err.Description & Space(10) & "MergeTwoMdbTable " & SrcTable & " (" & SrcPath & " to " & DestPath & ")", False, True)
        close_recordsetcommon(rsSrc, 0, 0, True)
        close_recordsetcommon(rsDest, 0, 0, True)
        Return False
    End Function

End Module
