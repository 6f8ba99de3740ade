' Code behind the options form for shifting a data path: it sets up side folders for files that
' could not be moved or were overwritten, decides whether one folder lies inside another, loads
' the merge list into a grid, and merges database tables from an old data path into a new one.
' Folder helpers use the form's shared `fs` object. `Get_TblLst_Merge` opens both databases, walks
' the old schema's tables and hands each matching table to `MergeTwoMdbTable`, or copies it when
' the new database lacks it. The shared `PrimaryKey` value is switched around each MIS merge and
' switched back afterwards. Every routine logs its errors through `msglog` instead of raising
' them.
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Win32
Imports Microsoft.VisualBasic.PowerPacks
Imports System.Security.Cryptography
Imports Microsoft.VisualBasic.ApplicationServices

Partial Friend Class frmOptions
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds and creates two side folders, one for source files that were not shifted and one for
    ''' destination files that were overwritten, and returns their paths through the first two ByRef
    ''' arguments.
    ''' </summary>
    Private Sub GetOldSourceAndDestDataPath(ByRef src_old_data As String, ByRef dest_old_data As String, ByRef Old_Data_Path As String, ByRef New_Data_Path As String, ByVal Win_FolderShrtcutpath As String, ByRef PathisDesktop As Boolean)

        On Error GoTo ErrHandler

        Dim CounterForFolder As Integer
        Dim folderCreated As Boolean

        Dim chkSpaceavilStr As String
        ' A non-blank result becomes the base folder. `PathisDesktop` is passed ByRef and tested
        ' only after the call, so the call decides whether the shortcut folder is used instead.
        chkSpaceavilStr = checkSpaceAvailableReturnPath(Old_Data_Path, PathisDesktop)
        If Trim(chkSpaceavilStr) <> "" Then
            If PathisDesktop = False Then
                src_old_data = chkSpaceavilStr & "\" & "Files_not_shifted(Source)"
                dest_old_data = chkSpaceavilStr & "\" & "Files_over_written(destination)"
            Else
                src_old_data = Win_FolderShrtcutpath & "\" & "Files_not_shifted(Source)"
                dest_old_data = Win_FolderShrtcutpath & "\" & "Files_over_written(destination)"
            End If
        Else
            ' With no base folder, each side folder goes next to its data folder. For example,
            ' "C:\App\Data" keeps "C:\App\" through its last backslash and becomes
            ' "C:\App\Files_not_shifted(Source)".
            src_old_data = Mid(Old_Data_Path, 1, InStrRev(Old_Data_Path, "\")) & "Files_not_shifted(Source)"
            dest_old_data = Mid(New_Data_Path, 1, InStrRev(New_Data_Path, "\")) & "Files_over_written(destination)"
        End If


        ' If the plain name is taken, suffixes (1) to (10) are tried in order and the first free
        ' one is created.
        If fs.FolderExists(src_old_data) = False Then
            fs.CreateFolder(src_old_data)

        Else
            folderCreated = False
            For CounterForFolder = 1 To 10
                If fs.FolderExists(src_old_data & "(" & CounterForFolder & ")") = False Then
                    src_old_data = src_old_data & "(" & CounterForFolder & ")"
                    fs.CreateFolder(src_old_data)
                    folderCreated = True
                    Exit For
                End If
            Next
            ' When all ten suffixes exist, the loop has finished with the counter at 11. A folder
            ' ending "(11)" is then deleted along with its contents if present, and created fresh.
            If folderCreated = False Then
                src_old_data = src_old_data & "(" & CounterForFolder & ")"
                If fs.FolderExists(src_old_data) = True Then
                    fs.DeleteFolder(src_old_data, True)
                End If
                fs.CreateFolder(src_old_data)
            End If
        End If

        ' The destination folder follows the same naming and numbering rules as the source folder
        ' above.
        If fs.FolderExists(dest_old_data) = False Then
            fs.CreateFolder(dest_old_data)
        Else
            folderCreated = False
            For CounterForFolder = 1 To 10
                If fs.FolderExists(dest_old_data & "(" & CounterForFolder & ")") = False Then
                    dest_old_data = dest_old_data & "(" & CounterForFolder & ")"
                    fs.CreateFolder(dest_old_data)
                    folderCreated = True
                    Exit For
                End If
            Next
            If folderCreated = False Then
                dest_old_data = dest_old_data & "(" & CounterForFolder & ")"
                If fs.FolderExists(dest_old_data) = True Then
                    fs.DeleteFolder(dest_old_data, True)
                End If
                fs.CreateFolder(dest_old_data)
            End If
        End If
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "GetOldSourceAndDestDataPath", False, True)
    End Sub

    ''' <summary>
    ''' Returns 0 when the folder is missing or was deleted. It stays 1 if `DeleteFolder` raises an
    ''' error, because the handler returns without resetting it.
    ''' </summary>
    Private Function DelFolder(ByRef FoldName As String) As Byte

        On Error GoTo ErrHandler

        Dim fs1 As Scripting.FileSystemObject

        fs1 = New Scripting.FileSystemObject
        'check for folder Existancy

        If fs1.FolderExists(FoldName) = True Then
            DelFolder = 1
            fs1.DeleteFolder(FoldName, True)
            DelFolder = 0
        End If
        fs1 = Nothing
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "DelFolder", False, True)
    End Function



    ''' <summary>
    ''' Returns True when `destpath` equals `SrcPath` or lies beneath it, ignoring case, and False
    ''' when `SrcPath` does not exist. On an exact match it either adopts the path as the current
    ''' data path or, with `AvoidMerge`, only flags `bSameDPDiffFormat`.
    ''' </summary>
    Private Function Check_DestPath_Within_SrcPath(ByVal SrcPath As String, ByVal destpath As String, Optional ByVal AvoidMerge As Boolean = False, Optional ByRef bSameDPDiffFormat As Byte = 0) As Boolean


        On Error GoTo ErrHandler

        Dim SrcPathNetWorkName As String
        Dim DestPathNetWorkName As String
        Dim Networkfold As Boolean
        Dim strPcName As String
        Dim destpathTemp As String
        Dim fs As New Scripting.FileSystemObject

        If fs.FolderExists(SrcPath) = False Then
            Check_DestPath_Within_SrcPath = False
            Exit Function
        End If


        ' The results are compared with each other and with "NETWORK" and "". Matching kinds allow
        ' a direct prefix test; otherwise a local path may be rewritten into a share form first.
        SrcPathNetWorkName = isNetworkfold(SrcPath)
        DestPathNetWorkName = isNetworkfold(destpath)

        SrcPath = Trim(SrcPath)

        ' The trailing backslash keeps the prefix test from matching sibling folders. "C:\Data\"
        ' is not a prefix of "C:\Data2\", whereas "C:\Data" would be.
        If VB.Right(SrcPath, 1) <> "\" Then
            SrcPath = SrcPath + "\"
        End If

        destpath = Trim(destpath)

        If VB.Right(destpath, 1) <> "\" Then
            destpath = destpath + "\"
        End If

        'Get temporary destpath In This variable

        destpathTemp = destpath


        ' When the two kinds differ and no PC name is available, `Networkfold` stays False and the
        ' function returns False.
        If (SrcPathNetWorkName = DestPathNetWorkName) Then

            Networkfold = True

        Else

            strPcName = pcname()
            If strPcName = "" Then GoTo Skip

            ' A share path on this PC and a local path are made comparable by turning the local
            ' path into share form. With PC name "PC1", "D:\Data\" becomes "\\PC1\D\Data\".
            If SrcPathNetWorkName = "NETWORK" And InStr(1, SrcPath, "\\" & strPcName, vbTextCompare) = 1 And DestPathNetWorkName = "" Then

                destpath = "\\" & strPcName & "\" & Replace(destpath, ":", "")
                Networkfold = True

            ElseIf DestPathNetWorkName = "NETWORK" And InStr(1, destpath, "\\" & strPcName, vbTextCompare) = 1 And SrcPathNetWorkName = "" Then

                SrcPath = "\\" & strPcName & "\" & Replace(SrcPath, ":", "")
                Networkfold = True

            End If

        End If
Skip:

        If Networkfold = True Then

            ' A match only at position 1 means the source is a leading prefix of the destination.
            If InStr(1, destpath, SrcPath, vbTextCompare) = 1 Then

                Check_DestPath_Within_SrcPath = True

                If AvoidMerge = False Then
                    'For check destination Folder is equal to source Folder or not.
                    If StrComp(destpath, SrcPath, vbTextCompare) = 0 Then
                        'Replace Current Data Path
                        data_folder_path = VB.Left(destpathTemp, Len(destpathTemp) - 1)
                        ' `destpathTemp` holds the trimmed destination before any share rewriting,
                        ' with its trailing backslash cut, so the saved path keeps the form the
                        ' user typed.
                        Old_Data_Path = data_folder_path
                        save_Data_Path(False, True)
                        NewDpGiven = True
                    End If
                Else
                    If StrComp(destpath, SrcPath, vbTextCompare) = 0 Then
                        'check for both data paths are same but different formats.
                        bSameDPDiffFormat = 1
                    End If
                End If

            End If

        End If

        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "Check_DestPath_Within_SrcPath", False, True)
    End Function

    ''' <summary>
    ''' Fills `MsfgMergeDP` only when it is empty, so repeat calls leave an already loaded grid as
    ''' it is.
    ''' </summary>
    Private Sub LoadDataPathMergelstToGrd(ByVal OldDataPath As String)

        On Error GoTo ErrHandler

        Dim ctr As Integer
        Dim Currentfoldername As String

        If MsfgMergeDP.Rows = 0 Then
            LoadGrid(MsfgMergeDP, True)

            ' Rows are walked from the bottom up so that `RemoveItem` never shifts a row still to
            ' be visited. Row 0 is not visited.
            For ctr = MsfgMergeDP.Rows - 1 To 1 Step -1

                ' Column 3 placeholders are expanded to real paths. `%STDATAPATH%` maps to the
                ' ServiceTaxData subfolder of the old path, and rows with neither placeholder are
                ' dropped.
                If InStr(1, MsfgMergeDP.TextMatrix(ctr, 3), "%DATAPATH%", vbTextCompare) > 0 Then
                    MsfgMergeDP.TextMatrix(ctr, 3) = Replace(Trim(MsfgMergeDP.TextMatrix(ctr, 3)), "%DATAPATH%", OldDataPath, 1, -1, vbTextCompare)

                ElseIf InStr(1, MsfgMergeDP.TextMatrix(ctr, 3), "%STDATAPATH%", vbTextCompare) > 0 Then
                    Currentfoldername = fs.BuildPath(OldDataPath, "ServiceTaxData")
                    MsfgMergeDP.TextMatrix(ctr, 3) = Replace(Trim(MsfgMergeDP.TextMatrix(ctr, 3)), "%STDATAPATH%", Currentfoldername, 1, -1, vbTextCompare)

                Else

                    MsfgMergeDP.RemoveItem(ctr)

                End If

            Next

        End If
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "LoadDataPathMergelstToGrd", False, True)
    End Sub

    ''' <summary>
    ''' `TblnamesStr`, `primaryColStr` and `OnConflictStr` are "!"-separated lists that line up by
    ''' index. The index of the table pattern that matches also picks that table's key column and
    ''' conflict setting.
    ''' </summary>
    Private Sub Get_TblLst_Merge(ByVal oldMDBPath As String, ByVal NewMDBPath As String, ByVal TblnamesStr As String, ByVal primaryColStr As String, ByVal OnConflictStr As String, ByVal shortcutpath As String, ByRef msgStr As String)


        On Error GoTo ErrHandler

        Dim NewTbl As String
        Dim OldCon As ADODB.Connection
        Dim NewCon As ADODB.Connection
        Dim MergedTbl As Boolean
        Dim TblVer As String
        Dim NewRecs As Integer
        Dim CntrFldnew As Integer
        Dim TblnamesNew() As String
        Dim TotalTblNew As Integer
        Dim RsTables As New ADODB.Recordset
        Dim fieldsLst() As String
        Dim TblnamesList() As String
        Dim CounterOfTblsOld As Integer
        Dim TotalTblOld As Integer
        Dim oExcel As Object = Nothing
        Dim oBook As Object = Nothing
        ' Saved so the error handler can restore the shared `PrimaryKey` if a merge fails midway.
        Dim PrevPrimaryKey As String = PrimaryKey

        TblnamesList = Split(TblnamesStr, "!")
        If TblnamesStr = "" Then TotalTblOld = -1 Else TotalTblOld = UBound(TblnamesList)

        ' A blank list becomes a single space, so `Split` yields one element and index 0 can still
        ' be read.
        If primaryColStr = "" Then primaryColStr = " "
        fieldsLst = Split(primaryColStr, "!")
        If primaryColStr = "" Then TotalTblNew = -1 Else TotalTblNew = UBound(fieldsLst)

        If OnConflictStr = "" Then OnConflictStr = " "
        TblnamesNew = Split(OnConflictStr, "!")
        If OnConflictStr = "" Then CntrFldnew = -1 Else CntrFldnew = UBound(TblnamesNew)

        OldCon = New ADODB.Connection
        NewCon = New ADODB.Connection


        ' If the new database cannot be opened, the already open old connection is closed before
        ' leaving.
        If OpenDBConnection_Common(OldCon, oldMDBPath, False, False, -1, True, 0, False, False, "Get_TblLst_Merge") = False Then Exit Sub
        If OpenDBConnection_Common(NewCon, NewMDBPath, False, False, -1, True, 0, False, False, "Get_TblLst_Merge") = False Then
            Call close_adodbconnection_common(OldCon, True)
            Exit Sub
        End If

        If InStr(1, NewMDBPath, "ST_MIS.mdb", vbTextCompare) > 0 Then
            If CheckTableExist(NewCon, "LoginDetails", 0) = True Then
                Call My.Forms.frmmain.CreateFieldToGivenTable("LoginDetails", "oldPassword", NewCon, False, 0, False)
            End If
        End If

        ' When merging billing data, an Excel workbook with one sheet is created and passed to
        ' each merge so that rows which could not be overwritten can be written into it.
        If InStr(1, oldMDBPath, "Billinfo.mdb", vbTextCompare) > 0 Then
            CreateExcelappObject(oExcel)
            oExcel.SheetsInNewWorkbook = 1
            oBook = oExcel.Workbooks.add
        End If


        RsTables = OldCon.OpenSchema(ADODB.SchemaEnum.adSchemaTables)
        Do While Not RsTables.EOF

            ' System tables (prefix MSYS), "Paste Errors" and OTHERS_EFILING are skipped. Every
            ' other table goes on to pattern matching.
            If Not IsDBNull(RsTables.Fields("Table_Name").Value) Then
                If UCase(Mid(RsTables.Fields("Table_Name").Value, 1, 4)) <> "MSYS" Then
                    If UCase(RsTables.Fields("Table_Name").Value) <> UCase("Paste Errors") Then
                        If UCase(RsTables.Fields("Table_Name").Value) <> "OTHERS_EFILING" Then
                            GoTo ProcessTbl
                        End If
                    End If
                End If
            End If
            GoTo Nextrec
ProcessTbl:
            ' Patterns are tested in list order with `Like`, and `Exit For` stops at the first
            ' match, so each table is merged at most once.
            For CounterOfTblsOld = LBound(TblnamesList) To TotalTblOld
                If RsTables.Fields("Table_Name").Value Like Trim(TblnamesList(CounterOfTblsOld)) Then
                    If RsTables.Fields("Table_Name").Value <> "MIS_Duplicate" Then

                        NewTbl = RsTables.Fields("Table_Name").Value

                        ' An existing table is merged row by row. A table that is missing in the
                        ' new database is copied whole by the `SELECT INTO` below.
                        If CheckTableExist(NewCon, NewTbl, 0) = True Then
                            MergedTbl = False

                            'Compare both tables and merge data In NewMDB
                            'Here Function just merge Data In New Table Against Old Table's Data.

                            'TblVer Variable cotains Only Version Of Table.
                            If UCase(Mid(Trim(NewTbl), 1, 3)) = "MIS" And Not UCase(Trim(NewTbl)) = "MISUPDATIONLOG" Then
                                ' With the year literal shown, 2024 >= 2023 holds, so every MIS
                                ' table except MISUPDATIONLOG gets `MergedTbl` = True and the
                                ' version test is not reached.
                                If Val(Mid("2024-2025", 1, 4)) >= 2023 Then
                                    MergedTbl = True
                                Else
                                    TblVer = Mid(NewTbl, 4)

                                    If TblVer <> "34" Then
                                        MergedTbl = True
                                    End If
                                End If


                                ' For MIS merges, `PrimaryKey` is switched to the key the target
                                ' file uses: PAN for CommonMIS.mdb under GST_Software 1, otherwise
                                ' GSTIN for GSTMIS.mdb. It is switched back right after the merge.
                                If MergedTbl = True Then
                                    If GST_Software = 1 Then
                                        If InStr(1, NewCon.ConnectionString, "CommonMIS.mdb", vbTextCompare) > 0 And PrimaryKey = "GSTIN" Then
                                            PrimaryKey = "PAN"
                                        End If
                                    Else
                                        If InStr(1, NewCon.ConnectionString, "GSTMIS.mdb", vbTextCompare) > 0 And PrimaryKey = "PAN" Then
                                            PrimaryKey = "GSTIN"
                                        End If
                                    End If

                                End If

                            End If


                            ' The table name is passed as both source and target. `fieldsLst` and
                            ' `TblnamesNew` are read at the matched pattern's index.
                            Call MergeTwoMdbTable(OldCon, NewCon, oldMDBPath, NewMDBPath, RsTables.Fields("Table_Name").Value, RsTables.Fields("Table_Name").Value, 2, 2, fieldsLst(CounterOfTblsOld), TblnamesNew(CounterOfTblsOld), True, oBook, NewRecs, MergedTbl)
                            If MergedTbl = True Then
                                If GST_Software = 1 Then
                                    If InStr(1, NewCon.ConnectionString, "CommonMIS.mdb", vbTextCompare) > 0 And PrimaryKey = "PAN" Then
                                        PrimaryKey = "GSTIN"
                                    End If
                                Else
                                    If InStr(1, NewCon.ConnectionString, "GSTMIS.mdb", vbTextCompare) > 0 And PrimaryKey = "GSTIN" Then
                                        PrimaryKey = "PAN"
                                    End If
                                End If
                            End If
                        Else
                            ' Reads the table from the old file through an inline
                            ' path-and-password source and creates it in the new database.
                            NewCon.Execute("SELECT [" & NewTbl & "].* INTO [" & NewTbl & "] FROM [" & oldMDBPath & ";pwd=" & db_password & "].[" & NewTbl & "]")

                        End If
                    End If
                    Exit For
                End If
            Next
Nextrec:    RsTables.MoveNext()
        Loop

        If InStr(1, oldMDBPath, "Billinfo.mdb", vbTextCompare) > 0 Then

            ' The workbook is saved only if cell A1 of the first sheet has content, meaning a
            ' merge wrote something to it.
            If Trim(oBook.Worksheets(1).Cells(1, 1).value) <> "" Then

                oBook.Worksheets(1).Activate()

                oBook.Worksheets(1).Cells(1, 1).Select()

                'To save Workbook
                oBook.SaveAs(filename:=shortcutpath & "\Welrezo_BillInfo.xls", FileFormat:=IIf(oExcel.version > 11, 56, -4143))


                ' `msgStr` returns a note naming only the last folder segment of `shortcutpath`.
                ' The `$` sequences are inline formatting markers for the text.
                msgStr = "2) Billing details which was saved in old data path but could not be overwritten is exported to an Excel file `$`bold=true`$`'Welrezo_BillInfo.xls'`$` `$` and is saved in `$`bold=true`$`'" & Mid(shortcutpath, InStrRev(shortcutpath, "\") + 1) & "'`$` `$` folder for your reference."

            End If

            ' Excel is quit whether or not the workbook was saved, so no hidden instance is left
            ' running.
            oExcel.Quit()
            oExcel = Nothing
            oBook = Nothing
        End If

        If RsTables.State = 1 Then
            RsTables.Close()
        End If
        If OldCon.State = 1 Then
            OldCon.Close()
        End If
        If NewCon.State = 1 Then
            NewCon.Close()
        End If
        RsTables = Nothing
        OldCon = Nothing
        NewCon = Nothing
        Exit Sub

' On failure the shared `PrimaryKey` is restored, and the workbook, Excel, recordset and both
' connections are released.
ErrHandler:
        msglog(Err.Description & Space(10) & "Get_TblLst_Merge", False, True)
        PrimaryKey = PrevPrimaryKey
        If oBook IsNot Nothing Then oBook.Close(False)
        If oExcel IsNot Nothing Then oExcel.Quit()
        oBook = Nothing
        oExcel = Nothing
        Call close_recordsetcommon(RsTables, 0, 0, False)
        Call close_adodbconnection_common(OldCon, True)
        Call close_adodbconnection_common(NewCon, True)


    End Sub
    ''' <summary>
    ''' Shows the data-path merge help picture only while the first tab is selected.
    ''' </summary>
    Private Sub SSTaboption_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SSTaboption.SelectedIndexChanged

        Static OldIndex As Integer = SSTaboption.SelectedIndex

        On Error GoTo ErrHandler

        If SSTaboption.SelectedIndex = 0 Then
            picDataPathMergeHelp.Visible = True
        Else
            picDataPathMergeHelp.Visible = False
        End If

        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "SSTaboption_Click", False, True)
        ' `OldIndex` is static, so this value persists across calls, but it is assigned only on
        ' error.
        OldIndex = SSTaboption.SelectedIndex
    End Sub


    Private Sub picDataPathMergeHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles picDataPathMergeHelp.Click
        On Error GoTo ErrHandler

        ' Starts the bundled help program from the application folder, passing a help topic read
        ' from the global constant "DataPathShift_Help".
        CheckAndShell(curdir1 & "\ST Help\WinHelp.exe", GetGlobalConstantValue("DataPathShift_Help", ""), False, AppWinStyle.NormalFocus, -1, "")
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "picDataPathMergeHelp_Click", False, True)
    End Sub

End Class
