' Adds missing columns to year-specific e-filing tables, using a column list that is read from
' EfilingMIS.txt into a temporary grid control. The grid is loaded and pruned to the rows for the
' requested table identity. For each year entry, those rows are then compared with the fields of
' the matching table, and any names not found are gathered into one ALTER TABLE ... ADD statement.
' The temporary grid is removed at the end, or by the error handler if something fails.
Imports ADODB
Imports VB = Microsoft.VisualBasic

Partial Module ModFilter
  'Constants
  '-- Special Folder (shell) constants
#Region "For Init NOC Report"
  Private Sub CreateFiledsInEfilingTable(ByVal TempCon As ADODB.Connection, ByVal MISPath As String, ByVal AddFiledsYear As String, ByVal TblIdentity As String)
    On Error GoTo err_handler
    Dim flg As Byte
    Dim rs As New ADODB.Recordset
    Dim USQL As String = ""
    Dim TableName As String = ""
    Dim FiledType, FiledName As String
    Dim RowId As Integer
    Dim AdditionalFields() As String = Split(AddFiledsYear, "|")
    Dim AddFieldsCount As Integer
    Dim AddMemoFields As String = ""
    Dim IsMemoFields As Boolean
    Dim FieldCount As String
    Dim SrCol, AllAmtCol As String
    ' An empty year list gives a count of -1, so the per-year loop below never runs.
    If AddFiledsYear = "" Then
      AddFieldsCount = -1
    Else
      AddFieldsCount = UBound(AdditionalFields)
    End If
    If Not addGridControl(frmmain, "MsfgEfilingDetails") Then Exit Sub
    Dim AddYearPath As String = curdir1 & "\miscdb\EfilingMIS.txt"
    Dim CollectArr(25) As String
    ' Fills the temporary grid from EfilingMIS.txt; every later step reads column names, types and
    ' year ranges from this grid.
    Call FileReadWrite(AddYearPath, True, CSIDL_ALLUSER_DESKTOP, "", "RA", CollectArr, "", frmmain.Controls("MsfgEfilingDetails"), "", "", False, False, "CreateFiledsInEfilingTable", False, Nothing)
    Dim idx As Integer
    Dim ltids As Byte
    SrCol = getcolnum("YearRange", frmmain.Controls("MsfgEfilingDetails"), 0, "", False)
    AllAmtCol = getcolnum("tableIdentity", frmmain.Controls("MsfgEfilingDetails"), 0, "", False)
    ' Walks backward so RemoveItem does not shift rows not yet visited; row 0 and the last row are
    ' never examined.
    For i As Integer = CObj(frmmain.Controls("MsfgEfilingDetails")).rows - 2 To 1 Step -1

      If UCase(Trim(CObj(frmmain.Controls("MsfgEfilingDetails")).get_TextMatrix(i, AllAmtCol))) <> UCase(Trim(TblIdentity)) Then
        CObj(frmmain.Controls("MsfgEfilingDetails")).RemoveItem(i)
      End If
    Next
    For k1 As Integer = LBound(AdditionalFields) To (AddFieldsCount)
      If AdditionalFields(k1) <> "" Then
        IsMemoFields = False
        If TblIdentity = Trim("Othersefiling") Then
          ' For an entry such as 2023-2024, Mid(...,3,2) gives 23 and Mid(...,8) gives 24, naming
          ' the table Others_Efiling2324; the other two branches follow the same pattern.
          TableName = "Others_Efiling" & Mid(AdditionalFields(k1), 3, 2) & Mid(AdditionalFields(k1), 8)
        ElseIf TblIdentity = Trim("efiling") Or TblIdentity = Trim("efilingGST") Then
          TableName = "Efiling" & Mid(AdditionalFields(k1), 3, 2) & Mid(AdditionalFields(k1), 8)
        ElseIf TblIdentity = Trim("MISadditional") Then
          TableName = "MISAddlData" & Mid(AdditionalFields(k1), 3, 2) & Mid(AdditionalFields(k1), 8)
        End If

        ' The first four characters, 2023 in that example, are the year passed to YearRangeValied.
        FieldCount = Mid(AdditionalFields(k1), 1, 4)
        rs.Open("select * from [" & Replace(TableName, "]", "]]") & "]", TempCon, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
        For i As Integer = 1 To CObj(frmmain.Controls("MsfgEfilingDetails")).rows - 2
          ltids = 1
          ' A row with an empty YearRange applies to every year; otherwise it is kept only if
          ' YearRangeValied accepts the year.
          If CObj(frmmain.Controls("MsfgEfilingDetails")).get_TextMatrix(i, SrCol) <> "" Then
            If Not YearRangeValied(CShort(Val(FieldCount)), Trim(CObj(frmmain.Controls("MsfgEfilingDetails")).get_TextMatrix(i, SrCol))) Then
              ltids = 0
            End If
          End If
          If ltids = 1 Then
            For idx = 0 To rs.Fields.Count - 1
              ' Table field names are trimmed before comparison, but the grid's column-0 name is
              ' not.
              If Trim(rs.Fields(idx).Name) = CObj(frmmain.Controls("MsfgEfilingDetails")).get_TextMatrix(i, 0) Then
                If IsMemoFields = True Then
                  If rs.Fields(idx).Type = DataTypeEnum.adLongVarWChar Then
                    AddMemoFields = AddMemoFields & rs.Fields(idx).Name & ","
                  End If
                End If
                flg = 1
                Exit For
              End If
            Next

            ' flg stays 0 only when no table field matched, so only missing columns are added; it
            ' is reset after each kept row.
            If flg = 0 Then
              With CType(frmmain.Controls("MsfgEfilingDetails"), AxwingridCAERPV1.Axwingrid)
                ' Bit 1 of DatabaseType selects the type text from grid column 7 instead of column
                ' 1. Each definition is prepended with a trailing " ,", so the columns come out in
                ' reverse grid order.
                If (DatabaseType And 1) = 1 Then
                  USQL = "[" & Replace(Trim(.get_TextMatrix(i, 0)), "]", "]]") & "]" & Space(1) & .get_TextMatrix(i, 7) + " ," & USQL
                Else
                  USQL = "[" & Replace(Trim(.get_TextMatrix(i, 0)), "]", "]]") & "]" & Space(1) & .get_TextMatrix(i, 1) + " ," & USQL
                End If
              End With
            End If

            flg = 0
          End If
        Next
        If rs.State = ObjectStateEnum.adStateOpen Then
          rs.Close()
        End If
        If IsMemoFields = True And AddMemoFields <> "" Then
          Call ConvertMemoColumnInMDB(TempCon, MISPath, AddMemoFields, TableName, False)
        End If
        If USQL <> "" Then
          ' For rows A then B this turns "[B] t ,[A] t ," into "[B] t ,[A] t " by cutting at the
          ' last comma.
          USQL = Mid(USQL, 1, (InStrRev(USQL, ",") - 1))
          ' All missing columns for this table are added by a single statement.
          TempCon.Execute("alter table [" & Replace(TableName, "]", "]]") & "] add " & USQL)
        End If
        USQL = ""
      End If
    Next
    frmmain.Controls.Remove(frmmain.Controls("MsfgEfilingDetails"))

    If rs.State = ObjectStateEnum.adStateOpen Then
      rs.Close()
    End If
    rs = Nothing
    AdditionalFields = Nothing
    Exit Sub
err_handler:
    ' Logs the error with the routine name, then removes the grid and closes the recordset so
    ' neither is left behind.
    msglog(Err.Description & Space(10) & "CreateFiledsInEfilingTable", False, True)
    RemoveGridControl("MsfgEfilingDetails")
    close_recordsetcommon(rs, 0, 0, True)
  End Sub
#End Region

End Module
