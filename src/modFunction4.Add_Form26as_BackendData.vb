' Copies rows from a staging grid on the main form into one of two target grids, choosing each row
' by the tag in its first column. Rows tagged for import or export go to the control named
' rulesGrid. Rows tagged for reading go to the MsfgInter grid at index read26AS. Each chosen row
' is then filtered by a transaction type (quarterly, annual or an AIS import type) and by an
' assessment-year rule, and its data cells are appended to the target. The targets are form-level
' grids, so rows pile up across calls.
Partial Module modFunction4

    ''' <summary>
    ''' Returns True once every staging row is processed. On any runtime error it logs the message
    ''' and returns the default False, and rows already appended stay in the targets. dummyGrid and
    ''' read26AS are indexes into frmmain.MsfgInter.
    ''' </summary>
    Function Add_Form26as_BackendData(FromERI As Boolean, dummyGrid As Integer, read26AS As Integer, bQuaterlyImport As Boolean, Optional from_ais As Boolean = False, Optional Ais_import_type As String = "") As Boolean
        On Error GoTo ErrorHandler
        Dim flgBack As Boolean
        Dim strAssYear As String
        Dim strGrid As String = ""
        ' Builds a four-character year key from characters 3–4 and everything from character 8 on;
        ' for an AssYear of "2024-2025" this gives "24" & "25" = "2425".
        strAssYear = Mid(AssYear, 3, 2) & Mid(AssYear, 8)
        Dim strtran As String
        Dim strQuaterMonth As String
        Dim Tempcnt As Integer, i As Integer
        Dim Iltemp As AxwingridCAERPV1.Axwingrid
        Dim bValidtran As Boolean
        Dim Addflag As Byte

        For i = 0 To frmmain.MsfgInter(dummyGrid).Rows - 1
            flgBack = False
            If FromERI = True Then
                ' And binds tighter than Or, so ERI_EXPORT matches only when ExportSWtoExcel is
                ' above zero and ERI_IMPORT only when it is zero, while the other two tags match
                ' either way.
                If UCase(Trim(frmmain.MsfgInter(dummyGrid).get_TextMatrix(i, 0))) = "IMPORTANDEXPORT_HEAD" Or UCase(Trim(frmmain.MsfgInter(dummyGrid).get_TextMatrix(i, 0))) = "ERI_IMPORTANDEXPORT" Or UCase(Trim(frmmain.MsfgInter(dummyGrid).get_TextMatrix(i, 0))) = "ERI_EXPORT" And ExportSWtoExcel > 0 Or UCase(Trim(frmmain.MsfgInter(dummyGrid).get_TextMatrix(i, 0))) = "ERI_IMPORT" And ExportSWtoExcel = 0 Then
                    flgBack = True
                    strGrid = "rulesGrid"
                Else

                    If UCase(Trim(frmmain.MsfgInter(dummyGrid).get_TextMatrix(i, 0))) = "READ_HEAD" Or UCase(Trim(frmmain.MsfgInter(dummyGrid).get_TextMatrix(i, 0))) = "ERI_READ" Or UCase(Trim(frmmain.MsfgInter(dummyGrid).get_TextMatrix(i, 0))) = "ERI_READEXPORT" And ExportSWtoExcel > 0 Or UCase(Trim(frmmain.MsfgInter(dummyGrid).get_TextMatrix(i, 0))) = "ERI_READIMPORT" And ExportSWtoExcel = 0 Then
                        flgBack = True
                        ' The integer index is stored as text; it only has to differ from
                        ' "rulesGrid" to send the row to the read26AS branch below.
                        strGrid = read26AS
                    End If
                End If
            Else
                If UCase(Trim(frmmain.MsfgInter(dummyGrid).get_TextMatrix(i, 0))) = "IMPORTANDEXPORT_HEAD" Or UCase(Trim(frmmain.MsfgInter(dummyGrid).get_TextMatrix(i, 0))) = "IMPORTANDEXPORT" Or UCase(Trim(frmmain.MsfgInter(dummyGrid).get_TextMatrix(i, 0))) = "EXCELEXPORT" And ExportSWtoExcel > 0 Or UCase(Trim(frmmain.MsfgInter(dummyGrid).get_TextMatrix(i, 0))) = "IMPORT" And ExportSWtoExcel = 0 Then
                    flgBack = True
                    strGrid = "rulesGrid"
                    strtran = UCase(Trim(frmmain.MsfgInter(dummyGrid).get_TextMatrix(i, 11)))
                Else

                    If UCase(Trim(frmmain.MsfgInter(dummyGrid).get_TextMatrix(i, 0))) = "READ_HEAD" Or UCase(Trim(frmmain.MsfgInter(dummyGrid).get_TextMatrix(i, 0))) = "READ" Or UCase(Trim(frmmain.MsfgInter(dummyGrid).get_TextMatrix(i, 0))) = "READEXPORT" And ExportSWtoExcel > 0 Or UCase(Trim(frmmain.MsfgInter(dummyGrid).get_TextMatrix(i, 0))) = "READIMPORT" And ExportSWtoExcel = 0 Then
                        flgBack = True
                        strGrid = read26AS
                    End If
                End If
            End If
            If flgBack = True Then
                If strGrid = "rulesGrid" Then
                    ' An empty target takes its column count from column 1 of the first row routed
                    ' to it, and later rows reuse that width.
                    If CObj(frmmain.Controls(strGrid)).cols = 0 Then
                        CObj(frmmain.Controls(strGrid)).cols = Trim(frmmain.MsfgInter(dummyGrid).get_TextMatrix(i, 1))

                    End If
                    ' Column 11 holds the transaction type for rows bound for rulesGrid.
                    strtran = UCase(Trim(frmmain.MsfgInter(dummyGrid).get_TextMatrix(i, 11)))
                    Addflag = 0
                    ' For AIS input, row 0 is always taken; the type "AISEXCEL" takes every row,
                    ' and any other type takes only rows whose transaction type matches it,
                    ' ignoring case and spaces.
                    If from_ais = True Then
                        If i = 0 Then
                            Addflag = 1
                        ElseIf Ais_import_type = "AISEXCEL" Then
                            Addflag = 1
                        Else
                            If UCase(Trim(strtran)) = UCase(Trim(Ais_import_type)) Then
                                Addflag = 1
                            End If
                        End If
                    Else
                        ' Without AIS, row 0 and untyped rows are always kept, and typed rows are
                        ' kept only when QUARTER matches a quarterly import or ANNUAL matches an
                        ' annual one.
                        If (i = 0 Or strtran = "" Or (bQuaterlyImport = True And strtran = "QUARTER") Or (bQuaterlyImport = False And strtran = "ANNUAL")) Then
                            Addflag = 1
                        End If
                    End If

                    If Addflag = 1 Then
                        bValidtran = True
                        If i <> 0 Then
                            ' Column 10 holds a year filter; row 0 skips it. An empty filter or
                            ' one equal to the key keeps the row.
                            strQuaterMonth = frmmain.MsfgInter(dummyGrid).get_TextMatrix(i, 10)
                            If strQuaterMonth <> "" And strAssYear <> strQuaterMonth Then
                                ' A row passes if its filter is a comma list holding the key (for
                                ' example "2324,2425" for "2425"), or contains "A" with the key at
                                ' or above its first four characters ("2324A" keeps "2425"), or
                                ' contains "B" or "b" with the key at or below them. The
                                ' comparisons are string comparisons.
                                If InStr(1, "," & strQuaterMonth & ",", "," & strAssYear & ",") > 0 Or (InStr(1, strQuaterMonth, "A") > 0 And strAssYear >= Mid(strQuaterMonth, 1, 4)) Or (InStr(1, UCase(strQuaterMonth), "B") > 0 And strAssYear <= Mid(strQuaterMonth, 1, 4)) Then
                                    bValidtran = True
                                Else
                                    bValidtran = False
                                End If
                            End If
                        End If

                        If bValidtran = True Then
                            CObj(frmmain.Controls(strGrid)).AddItem("")
                            ' Source columns 0 and 1 hold the tag and the column count, so target
                            ' column n is filled from source column n + 2.
                            For Tempcnt = 0 To CInt(CObj(frmmain.Controls(strGrid)).cols - 1)
                                Iltemp = CType(frmmain.Controls(strGrid), AxwingridCAERPV1.Axwingrid)
                                Iltemp.set_TextMatrix(Iltemp.Rows - 1, Tempcnt, frmmain.MsfgInter(dummyGrid).get_TextMatrix(i, Tempcnt + 2))
                            Next
                        End If
                    End If
                Else
                    If frmmain.MsfgInter(read26AS).Cols = 0 Then
                        frmmain.MsfgInter(read26AS).Cols = Trim(frmmain.MsfgInter(dummyGrid).get_TextMatrix(i, 1))
                    End If
                    ' Read rows keep their transaction type one column earlier, in column 10.
                    strtran = UCase(Trim(frmmain.MsfgInter(dummyGrid).get_TextMatrix(i, 10)))
                    Addflag = 0

                    If from_ais = True Then
                        ' For AIS input, only the first row into an empty grid and untyped rows
                        ' are taken, and the QUARTER/ANNUAL test is not applied.
                        If frmmain.MsfgInter(read26AS).Rows = 0 Or strtran = "" Then
                            Addflag = 1
                        End If
                    Else
                        If (frmmain.MsfgInter(read26AS).Rows = 0 Or strtran = "" Or (bQuaterlyImport = True And strtran = "QUARTER") Or (bQuaterlyImport = False And strtran = "ANNUAL")) Then
                            Addflag = 1
                        End If
                    End If

                    If Addflag = 1 Then
                        strQuaterMonth = ""
                        ' The year filter, in column 9 here, is read only once the target already
                        ' has rows, so the first row into an empty grid always passes.
                        If frmmain.MsfgInter(read26AS).Rows > 0 Then
                            strQuaterMonth = frmmain.MsfgInter(dummyGrid).get_TextMatrix(i, 9)
                        End If
                        bValidtran = True
                        If strQuaterMonth <> "" And strAssYear <> strQuaterMonth Then
                            If InStr(1, "," & strQuaterMonth & ",", "," & strAssYear & ",") > 0 Or (InStr(1, strQuaterMonth, "A") > 0 And strAssYear >= Mid(strQuaterMonth, 1, 4)) Or (InStr(1, UCase(strQuaterMonth), "B") > 0 And strAssYear <= Mid(strQuaterMonth, 1, 4)) Then
                                bValidtran = True
                            Else
                                bValidtran = False
                            End If
                        End If
                        If bValidtran = True Then
                            frmmain.MsfgInter(read26AS).AddItem("")
                            For Tempcnt = 0 To frmmain.MsfgInter(read26AS).Cols - 1
                                frmmain.MsfgInter(read26AS).set_TextMatrix(frmmain.MsfgInter(read26AS).Rows - 1, Tempcnt, frmmain.MsfgInter(dummyGrid).get_TextMatrix(i, Tempcnt + 2))
                            Next
                        End If
                    End If
                End If
            End If
        Next
        Add_Form26as_BackendData = True
        Exit Function
ErrorHandler:
        ' The log text is the error description, ten spaces and the function name.
        Call msglog(Err.Description & Space(10) & "Add_Form26as_BackendData", False, True)
    End Function
End Module
