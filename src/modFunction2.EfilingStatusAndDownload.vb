' Builds an e-filing table from a column list read from a text file, and picks a save path when
' the embedded browser starts a file download. The table builder works out the table name from the
' identity and year. It loads EfilingMIS.txt into a temporary grid on frmmain and keeps only the
' rows that match the identity and year. It then joins their names and types into a CREATE TABLE
' statement. The download handler reads a FileName= value from the extra headers and returns the
' chosen path through its ByRef arguments. The path is either a temporary folder or one picked in
' the passed dialog.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Module modFunction2
    ''' <summary>
    ''' Returns the created table name, or "" if the grid can't be added, the database reports an
    ''' error or any step raises one. An empty tablename is filled in here and passed back to the
    ''' caller.
    ''' </summary>
    Public Function createFilesForEfilingProcessingStatusCheck(ByRef Db_name As String, ByVal TblIdentity As String, Optional ByRef tablename As String = "", Optional ByRef sYear As String = "") As String
        '**********************************************************
        'DESCRIPTION: This function creates the table for the EfilingProcessingStatusCheck form within the database
        'PASS: DB_name
        'EXIT: name of the created table
        '**********************************************************
        Dim Query As String
        Dim FieldDefn_Tbl() As String
        Dim Ctr As Integer
        Dim datatyp As String
        Dim Rowcount As Integer
        Dim IsFixedLenField As Boolean
        Dim Ret_Status As Byte
        Dim EfEmailYear As String
        Dim TextFile As String
        Dim RowVal As String
        createFilesForEfilingProcessingStatusCheck = ""
        On Error GoTo debugerror
        ReDim FieldDefn_Tbl(25)
        Dim field_string As String
        field_string = ""
        EfEmailYear = ""
        Dim dtEfilingDetail As String
        dtEfilingDetail = "MsfgEfilingDetails"

        If tablename = "" Then


            If (TblIdentity = VB.Trim("Othersefiling")) Then
                ' With sYear "2023-2024", Mid(sYear, 3, 2) is "23" and Mid(sYear, 8) is "24",
                ' giving "Others_Efiling2324". If TblIdentity matches no branch, tablename stays
                ' "".
                tablename = "Others_Efiling" & VB.Mid(sYear, 3, 2) & VB.Mid(sYear, 8)
            ElseIf (TblIdentity = VB.Trim("efiling") Or TblIdentity = VB.Trim("efilingGST")) Then
                tablename = "Efiling" & VB.Mid(sYear, 3, 2) & VB.Mid(sYear, 8)

            ElseIf TblIdentity = VB.Trim("MISadditional") Then
                tablename = "MISAddlData" & VB.Mid(sYear, 3, 2) & VB.Mid(sYear, 8)

            End If

        End If

        Dim RowVal1 As String

        ' The grid must exist before FileReadWrite can load the column definitions into it.
        If AddGridControl(frmmain, dtEfilingDetail) = False Then
            Exit Function
        End If

        TextFile = curdir1 & "\miscdb\" & "EfilingMIS.txt"
        FileReadWrite(TextFile, True, 25, "", "RA", FieldDefn_Tbl, "", frmmain.Controls(dtEfilingDetail), "", "", False, False, "createFilesForEfilingProcessingStatusCheck", False, Nothing)

        ' These are the column indexes of the YearRange and tableIdentity headers, used as
        ' TextMatrix columns below.
        RowVal1 = getcolnum("YearRange", frmmain.Controls(dtEfilingDetail), 0, "", False)
        RowVal = getcolnum("tableIdentity", frmmain.Controls(dtEfilingDetail), 0, "", False)

        ' The walk starts at rows - 2 and counts down to 1, so row 0 is never tested. Going
        ' bottom-up means RemoveItem never shifts a row that has not been visited yet.
        Rowcount = CInt(CObj(frmmain.Controls(dtEfilingDetail)).rows - 2)


        While Rowcount >= 1

            If UCase(VB.Trim(CObj(frmmain.Controls(dtEfilingDetail)).get_TextMatrix(Rowcount, RowVal))) <> UCase(VB.Trim(TblIdentity)) Then

                CObj(frmmain.Controls(dtEfilingDetail)).RemoveItem(Rowcount)
            End If

            Rowcount = Rowcount - 1
        End While

        If (TblIdentity = VB.Trim("Othersefiling")) Then
            ' "Others_Efiling2324" has "23" at characters 15-16, and "Efiling2324" has it at 8-9,
            ' so both give "2023". For MISadditional this stays "", and Val gives 0.
            EfEmailYear = "20" & VB.Mid(tablename, 15, 2)
        ElseIf (TblIdentity = VB.Trim("efiling") Or TblIdentity = VB.Trim("efilingGST")) Then
            EfEmailYear = "20" & VB.Mid(tablename, 8, 2)
        End If

        Dim advcnt As Integer

        For Ctr = 1 To CInt(CObj(frmmain.Controls(dtEfilingDetail)).rows - 2)
            Ret_Status = 1
            ' A row with an empty YearRange is always included. Only a filled range is checked
            ' against the year.
            If CObj(frmmain.Controls(dtEfilingDetail)).get_TextMatrix(Ctr, RowVal1) <> "" Then
                advcnt = CType(VB.Val(EfEmailYear), Short)
                If YearRangeValied(advcnt, Trim(CStr(CObj(frmmain.Controls(dtEfilingDetail)).get_TextMatrix(Ctr, RowVal1)))) = False Then
                    Ret_Status = 0
                End If

            End If


            If Ret_Status = 1 Then
                If field_string <> "" Then

                    field_string = field_string & ", "
                End If
                ' Bit 1 of DatabaseType picks the Access type from grid column 7. Otherwise the
                ' SQL type comes from column 1.
                If (DatabaseType And 1) = 1 Then  'Access query
                    datatyp = CObj(frmmain.Controls(dtEfilingDetail)).get_TextMatrix(Ctr, 7)

                Else    'sql query
                    datatyp = CObj(frmmain.Controls(dtEfilingDetail)).get_TextMatrix(Ctr, 1)
                End If

                ' Column 0 holds the field name. It is bracketed so names with spaces or reserved
                ' words stay valid.
                field_string = field_string & "[" & CObj(frmmain.Controls(dtEfilingDetail)).get_TextMatrix(Ctr, 0) & "] " & datatyp

            End If
        Next

        If (DatabaseType And 1) = 1 Then
            IsFixedLenField = True
        End If
        ' The return value is set only when CREATE_TABLE_PCW does not return the "Database error"
        ' marker.
        Query = CREATE_TABLE_PCW(tablename, "create table " & tablename & " (" & field_string & ");", Db_name, IsFixedLenField)
        If Query <> "Database error" Then
            createFilesForEfilingProcessingStatusCheck = tablename
        End If

        ' The temporary grid is removed on success here, and on failure through RemoveGridControl.
        frmmain.Controls.Remove(frmmain.Controls(dtEfilingDetail))

        Exit Function
debugerror:
        Call msglog(VB.Err.Description & Space(10) & "createFilesForEfilingProcessingStatusCheck", False, True)
        RemoveGridControl(dtEfilingDetail)
    End Function
    ''' <summary>
    ''' Any nonzero AvoidDialogBoxFor26AS saves silently into a fresh temporary folder. Otherwise
    ''' the user picks a path in cmnDialog.
    ''' </summary>
    Public Sub MyWeb_FileDownloadEx_Event(ByRef shellExecFileName As String, ByRef cmnDialog As Object, ByVal wbUID As Integer, ByVal FileDlUID As Integer, ByVal sURL As String, ByVal sFilename As String, ByVal sExt As String, ByVal sExtraHeaders As String, ByVal sRedirURL As String, ByRef SendProgressEvents As Boolean, ByRef bStopDownload As Boolean, ByRef sPathToSave As String, Optional ByVal AvoidDialogBoxFor26AS As Byte = 0)
        Dim p As Integer
        Dim lp As String
        Dim fso As New Scripting.FileSystemObject
        Dim HTMLFolder As String
        Dim ret As System.Windows.Forms.DialogResult
        On Error GoTo debugerror
        If AvoidDialogBoxFor26AS Then

            HTMLFolder = CreateTempPath_ForZipExtraction()
            ' The search ignores case and stops at the first line break. For example,
            ' "FileName=abc.zip" followed by a newline yields "abc.zip".
            p = InStr(1, sExtraHeaders, "FileName=", 1)
            If p > 0 Then
                sFilename = VB.Mid(sExtraHeaders, p)
                lp = InStr(1, sFilename, vbNewLine) - 1
                If lp > 0 Then sFilename = VB.Mid(sFilename, 1, lp)
                sFilename = VB.Trim(VB.Mid(sFilename, VB.Len("FileName=") + 1))
            End If
            ' GetFileName drops any directory part in the header value, so the file lands directly
            ' in the temporary folder.
            sFilename = System.IO.Path.GetFileName(sFilename)
            sPathToSave = HTMLFolder & "\" & sFilename
            shellExecFileName = sPathToSave
            fso = Nothing
            Exit Sub
        End If
        cmnDialog.Filter = "All Files(*.*)|*.*"
        cmnDialog.InitialDirectory = fGetSpecialFolder(0, cmnDialog.FindForm)

        cmnDialog.Title = "Save As"

        p = InStr(1, sExtraHeaders, "FileName=", 1)
        If p > 0 Then
            sFilename = VB.Mid(sExtraHeaders, p)
            lp = InStr(1, sFilename, vbNewLine) - 1
            If lp > 0 Then sFilename = VB.Mid(sFilename, 1, lp)
            sFilename = VB.Trim(VB.Mid(sFilename, VB.Len("FileName=") + 1))
        End If
        cmnDialog.filename = sFilename
        ret = cmnDialog.ShowDialog()

        ' A cancelled dialog or an error sets bStopDownload, so the download is aborted and
        ' sPathToSave is left unchanged.
        If Err.Number <> 0 Or ret <> System.Windows.Forms.DialogResult.OK Then
            bStopDownload = True
            Exit Sub
        Else
            On Error GoTo debugerror
        End If

        ' The save path and shell file name are set only when the dialog returned a name.
        If cmnDialog.filename <> "" Then
            sPathToSave = cmnDialog.filename
            shellExecFileName = sPathToSave
        End If


        Exit Sub

debugerror:
        ' After an error is logged, the ByRef outputs keep whatever values they had reached.
        Call msglog(VB.Err.Description & Space(10) & "MyWeb_FileDownloadEx_Event", False, True)

    End Sub

End Module
