' Brings the ten per-year Intimations tables and the OtherMailDownloads table in ITR.mdb into line
' with a column list held in grid rows, then asks ExecuteReadPdfExe to reimport the years that
' need it. Rows of msfgImport are copied into msfgOthersDownload or trimmed to IMPORT rows. In
' each row, column 1 is a field name, column 2 its SQL type and column 10 an optional default.
' Each table gets its missing fields in one ALTER TABLE and its blanks filled with defaults. Three
' probe queries then build comma lists of years. CreateFolderRecursive builds a folder path one
' missing level at a time.
Option Strict Off
Option Explicit On

Imports ADODB

Partial Module ModFilter
    'common vars

    Public Function CreateFieldsInIntimationsTable() As String
        CreateFieldsInIntimationsTable = ""
        On Error GoTo ErrorHandler
        Dim rsrc As AxwingridCAERPV1.Axwingrid
        Dim rsdest As AxwingridCAERPV1.Axwingrid
        Dim ArrThead(25) As String
        Dim i As Integer, j As Integer, k As Integer
        Dim conn As New ADODB.Connection
        Dim fieldsinserted As String = ""
        Dim colname As String
        Dim ErrMsg As String
        Dim rstmain As New ADODB.Recordset
        Dim lngRecCount As Byte
        Dim TblName As String
        Dim RAY As String
        Dim InFormsRequired As String
        Dim VC_For_MailNotProperlyRead As Byte
        Dim MailRAY As String
        Dim MailBalloonStart As String
        Dim MailRAYFolderNameNotProperlyRead As String
        Dim CreateMemoFields As String
        MailRAY = ""
        CreateMemoFields = ""
        MailBalloonStart = ""
        RAY = ""
        MailRAYFolderNameNotProperlyRead = ""


        ' Both grids are made sure to exist on frmmain before anything reads them, because every
        ' later step works on these two controls.
        If Not addGridControl(frmmain, "msfgImport") Then
            Return False
        End If


        If Not addGridControl(frmmain, "msfgOthersDownload") Then
            Return False
        End If


        ' Clearing both grids keeps rows from an earlier run out of this run's column lists.
        CObj(frmmain.Controls("msfgOthersDownload")).Clear()
        CObj(frmmain.Controls("msfgImport")).Clear()

        'For Other mail download
        FileReadWrite(
            filemodule.curdir1 & "\Miscdb" & "\Intimations.txt", True, 25, "", "RA", ArrThead,
            "", frmmain.Controls("msfgImport"), "", "", False, False, "CreateFieldsInIntimationsTable", False, Nothing)

        ' rsdest takes the same column count as msfgImport, so each cell of a copied row has a
        ' column to land in.
        rsdest = frmmain.Controls("msfgOthersDownload")
        rsdest.Cols = CObj(frmmain.Controls("msfgImport")).cols
        k = CObj(frmmain.Controls("msfgImport")).rows - 1
        ' The loop walks from the last row up, so RemoveItem(k) only shifts rows that have already
        ' been visited.
        While k >= 0
            ' Rows tagged OTHERMAILDOWNLOADS in column 0 are copied into msfgOthersDownload. Those
            ' rows are not IMPORT, so the next test then deletes them from msfgImport, which
            ' leaves only IMPORT rows there.
            If UCase(Trim(CObj(frmmain.Controls("msfgImport")).get_TextMatrix(k, 0))) = "OTHERMAILDOWNLOADS" Then
                Call CObj(frmmain.Controls("msfgOthersDownload")).AddItem("")

                For i = 0 To CObj(frmmain.Controls("msfgImport")).cols - 1
                    rsdest.set_TextMatrix(rsdest.Rows - 1, i, CObj(frmmain.Controls("msfgImport")).get_TextMatrix(k, i))
                Next
            End If

            If UCase(Trim(CObj(frmmain.Controls("msfgImport")).get_TextMatrix(k, 0))) <> "IMPORT" Then
                Call CObj(frmmain.Controls("msfgImport")).RemoveItem(k)
            End If

            k = k - 1
        End While

        Dim strCurrentYear As String
        Dim strNextYear As String
        ' With the literal shown, strCurrentYear is "2024" and strNextYear is "2025", so the first
        ' table checked is Intimations_2425.
        strCurrentYear = Mid("2024-2025", 1, 4)
        strNextYear = Val(strCurrentYear) + 1

        Dim objfs As New Scripting.FileSystemObject
        If objfs.FileExists(filemodule.data_folder_path & "\OtherData\MailUserPwd.txt") = True Or objfs.FileExists(filemodule.data_folder_path & "\OtherData\MailId.xml") = True Then
            VC_For_MailNotProperlyRead = 1
        End If

        If conn.State = ObjectStateEnum.adStateOpen Then
            conn.Close()
        End If
        If OpenDBConnection_Common(conn, filemodule.data_folder_path & "\OtherData\ITR.mdb", False, False, -1, True, 0, False, False, "CreateFieldsInIntimationsTable") = False Then
            Exit Function
        End If
        rsrc = Nothing

        ' Each pass moves both years back by one. Pass 1 checks Intimations_2425, pass 2
        ' Intimations_2324, and pass 10 Intimations_1516. A year whose table does not exist is
        ' skipped.
        For j = 1 To 10
            TblName = "Intimations_" & Mid(strCurrentYear, 3, 2) & Mid(strNextYear, 3, 2)
            If CheckTableExist(conn, TblName, 0) Then
                If rstmain.State = ObjectStateEnum.adStateOpen Then
                    rstmain.Close()
                End If
                rstmain.Open("select * from " & TblName, conn, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)

                ' For every IMPORT row, lngRecCount becomes 1 if any table field has that row's
                ' column-1 name. Only names that are not found get added to fieldsinserted, as "
                ' name type,".
                For k = 0 To CObj(frmmain.Controls("msfgImport")).rows - 1
                    For i = 0 To rstmain.Fields.Count - 1
                        colname = Trim(rstmain.Fields(i).Name)
                        If colname = CObj(frmmain.Controls("msfgImport")).get_TextMatrix(k, 1) Then
                            lngRecCount = 1
                            Exit For
                        End If
                    Next
                    If lngRecCount = 0 Then
                        rsrc = frmmain.Controls("msfgImport")
                        fieldsinserted = fieldsinserted & Space(1) & Trim(rsrc.get_TextMatrix(k, 1)) & Space(1) & rsrc.get_TextMatrix(k, 2) & ","
                    End If
                    ' The flag is reset after each row so that one match does not hide later
                    ' missing fields.
                    lngRecCount = 0
                Next
                If fieldsinserted <> "" Then
                    ' Dropping the trailing comma turns " A TEXT(50), B MEMO," into " A TEXT(50),
                    ' B MEMO", so one ALTER TABLE adds every missing column.
                    fieldsinserted = Mid(fieldsinserted, 1, InStrRev(fieldsinserted, ",") - 1)
                    If conn.State = ObjectStateEnum.adStateOpen Then
                        conn.Close()
                    End If
                    If OpenDBConnection_Common(conn, filemodule.data_folder_path & "\OtherData\ITR.mdb", False, False, -1, True, 0, False, False, "CreateFieldsInIntimationsTable") = False Then
                        modFunction3.close_recordsetcommon(rstmain, 0, 0, True)
                        Exit Function
                    Else
                        conn.Execute("alter table " & TblName & " add " & fieldsinserted)
                    End If
                End If

                fieldsinserted = ""

                ' A row with a non-blank column 10 supplies a default. Each record whose field is
                ' null or empty gets that value, and records that already have a value keep it.
                For k = 0 To CObj(frmmain.Controls("msfgImport")).rows - 1
                    If Trim(CObj(frmmain.Controls("msfgImport")).get_TextMatrix(k, 10)) <> "" Then
                        rsrc = frmmain.Controls("msfgImport")
                        If rstmain.State = ObjectStateEnum.adStateOpen Then
                            rstmain.Close()
                        End If
                        rstmain.Open("select * from " & TblName, conn, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                        Do While rstmain.EOF = False
                            If Not IsDBNull(rstmain.Fields(rsrc.get_TextMatrix(k, 1)).Value) AndAlso rstmain.Fields(rsrc.get_TextMatrix(k, 1)).Value <> "" Then

                            Else
                                rstmain.Fields(rsrc.get_TextMatrix(k, 1)).Value = rsrc.get_TextMatrix(k, 10)
                            End If
                            rstmain.MoveNext()
                        Loop
                    End If
                Next

                If rstmain.State = ObjectStateEnum.adStateOpen Then
                    rstmain.Close()
                End If
                ' Single quotes in the data path are doubled so the LIKE literal stays intact.
                ' Only rows whose pdf_file_path contains the current data folder are opened.
                rstmain.Open("select * from " & TblName & " where pdf_file_path like '%" & Replace(filemodule.data_folder_path, "'", "''") & "%'", conn, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                Do While rstmain.EOF = False
                    If Not IsDBNull(rstmain.Fields("pdf_file_path").Value) Then
                        fieldsinserted = rstmain.Fields("pdf_file_path").Value
                        ' Only the first occurrence is replaced (start 1, count 1). For example, a
                        ' data folder of D:\Data turns D:\Data\x.pdf into $DataPath$\x.pdf.
                        rstmain.Fields("pdf_file_path").Value = Replace(fieldsinserted, filemodule.data_folder_path, "$DataPath$", 1, 1)
                        rstmain.Update()
                    End If
                    rstmain.MoveNext()
                Loop

                fieldsinserted = ""
                rstmain.Close()
                ' If any row of this year points at a .zip file, the year is appended as
                ' ",2024-2025" to MailBalloonStart. In that text, + binds tighter than &, so the
                ' second year is computed before it is joined.
                rstmain.Open("select * from " & TblName & " where (instr(1,Pdf_file_Path,'.zip')> 0)", conn, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                If rstmain.EOF = False Then
                    MailBalloonStart = MailBalloonStart & "," & strCurrentYear & "-" & Val(strCurrentYear) + 1
                End If
                rstmain.Close()
                ' This selects rows with a real PAN (not masked with *****), a blank CPC_No, a
                ' blank Loss_Carry_Forward_diff and a blank EFiling_Ack_No, whose version sorts
                ' below the IntimationVCBatchNo constant. If any such row exists, the year is
                ' added to RAY. The version test compares text, not numbers.
                rstmain.Open("select * from " & TblName & " where (instr(1,pan,'*****')=0 and isnull(pan)=false and pan<>'') and (isnull(CPC_No)=true or CPC_No='') and (isnull(Loss_Carry_Forward_diff)=true or Loss_Carry_Forward_diff='') and ( isnull(EFiling_Ack_No)=true or EFiling_Ack_No='') and version < '" & Replace(ModProcessFormula.GetGlobalConstantValue("IntimationVCBatchNo", ""), "'", "''") & "'", conn, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                If rstmain.EOF = False Then
                    RAY = RAY & "," & strCurrentYear & "-" & Val(strCurrentYear) + 1
                End If
                rstmain.Close()
                ' Rows with a real PAN but a blank name, and a version below
                ' IntimationVCBatchNoForNameBlank, put the year into
                ' MailRAYFolderNameNotProperlyRead.
                rstmain.Open("select * from " & TblName & " where (instr(1,pan,'*****')=0 and isnull(pan)=false and pan<>'') and (isnull(name)=true or name='') and version < '" & Replace(ModProcessFormula.GetGlobalConstantValue("IntimationVCBatchNoForNameBlank", ""), "'", "''") & "'", conn, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                If rstmain.EOF = False Then
                    MailRAYFolderNameNotProperlyRead = MailRAYFolderNameNotProperlyRead & "," & strCurrentYear & "-" & Val(strCurrentYear) + 1
                End If
                rstmain.Close()
            End If

            strNextYear = Val(strCurrentYear)
            strCurrentYear = Val(strCurrentYear) - 1
        Next




        TblName = "OtherMailDownloads"
        If modTB.CheckTableExist(conn, TblName, 0) Then
            ' Rows that have neither a PDF path nor a mail body path are deleted before the
            ' columns are compared.
            conn.Execute("Delete * from " & TblName & " where (isnull(Pdf_file_Path)=true or trim(Pdf_file_Path)='') and (isnull(Mail_Body_Path)=true or trim(Mail_Body_Path)='')")
            fieldsinserted = ""
            lngRecCount = 0

            If rstmain.State = ObjectStateEnum.adStateOpen Then
                rstmain.Close()
            End If
            rstmain.Open("select * from " & TblName, conn, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
            ' The grid columns are matched against OtherMailDownloads in the same way as above.
            ' Existing matches whose type is 203 are collected as "Name," for
            ' ReplaceMemoFieldsInDB.
            For k = 0 To CObj(frmmain.Controls("msfgOthersDownload")).rows - 2
                For i = 0 To rstmain.Fields.Count - 1
                    colname = Trim(rstmain.Fields(i).Name)
                    If colname = CObj(frmmain.Controls("msfgOthersDownload")).get_TextMatrix(k, 1) Then
                        If rstmain.Fields(i).Type = 203 Then 'adLongVarWChar
                            CreateMemoFields = CreateMemoFields & rstmain.Fields(i).Name & ","
                        End If
                        lngRecCount = 1
                        Exit For
                    End If
                Next i
                If lngRecCount = 0 Then
                    ' New definitions are added to the front as "name type ,". The last comma is
                    ' then cut, so one ALTER TABLE adds them all.
                    fieldsinserted = Trim(rsdest.get_TextMatrix(k, 1)) & Space(1) & rsdest.get_TextMatrix(k, 2) & " ," & fieldsinserted
                End If
                lngRecCount = 0
            Next k

            If fieldsinserted <> "" Then
                fieldsinserted = Mid(fieldsinserted, 1, InStrRev(fieldsinserted, ",") - 1)
                If conn.State = ObjectStateEnum.adStateOpen Then
                    conn.Close()
                End If
                If OpenDBConnection_Common(conn, filemodule.data_folder_path & "\OtherData\ITR.mdb", False, False, -1, True, 0, False, False, "CreateFieldsInIntimationsTable") = False Then
                    modFunction3.close_recordsetcommon(rstmain, 0, 0, True)
                    Exit Function
                Else
                    conn.Execute("alter table " & TblName & " add " & fieldsinserted)
                End If
            End If
            If rstmain.State = ObjectStateEnum.adStateOpen Then
                rstmain.Close()
            End If
            If CreateMemoFields <> "" Then
                ReplaceMemoFieldsInDB(conn, "ITR.MDB", filemodule.data_folder_path & "\OtherData\ITR.mdb", "OtherMailDownloads", CreateMemoFields, False)
            End If
        End If

        If rstmain.State = ObjectStateEnum.adStateOpen Then
            rstmain.Close()
        End If
        rstmain = Nothing
        If conn.State = ObjectStateEnum.adStateOpen Then
            conn.Close()
        End If
        conn = Nothing
        ' If any year list is non-empty, a tagged request is built. For example, RAY
        ' ",2024-2025,2023-2024" alone gives "#WS$1|#NF_RAY$,2024-2025,2023-2024|". Each list
        ' keeps its leading comma.
        If RAY = "" = False Or MailRAY = "" = False Or MailBalloonStart = "" = False Or MailRAYFolderNameNotProperlyRead = "" = False Then
            InFormsRequired = "#WS$1|"
            If MailRAY = "" = False Then
                InFormsRequired = InFormsRequired & "#RAY$" & MailRAY & "|"
            End If
            If MailBalloonStart = "" = False Then
                InFormsRequired = InFormsRequired & "#ZIP_RAY$" & MailBalloonStart & "|"
            End If
            If RAY = "" = False Then
                InFormsRequired = InFormsRequired & "#NF_RAY$" & RAY & "|"
            End If
            If MailRAYFolderNameNotProperlyRead = "" = False Then
                InFormsRequired = InFormsRequired & "#BN_RAY$" & MailRAYFolderNameNotProperlyRead & "|"
            End If
            ' The request string is handed to the external reader in REIMPORT mode, and only after
            ' the connection and recordset are closed.
            Call ExecuteReadPdfExe(frmmain, "REIMPORT", "", "", InFormsRequired, True)
        End If
        Exit Function

' The error is logged with the function name, and the connection and recordset are closed so that
' a failure part way through leaves neither open.
ErrorHandler:
        ErrMsg = Err.Description & Space(10) & "CreateFieldsInIntimationsTable"
        msglog(ErrMsg, False, True)
        close_adodbconnection_common(conn, True)
        modFunction3.close_recordsetcommon(rstmain, 0, 0, True)

        Exit Function

    End Function
#Region " Folder "

    ''' <summary>
    ''' Returns True when the folder exists or was created, and False on a blank path or any error.
    ''' </summary>
    Public Function CreateFolderRecursive(ByVal path As String) As Boolean
        On Error GoTo ErrorHandler
        Dim fso As New Scripting.FileSystemObject
        ' A blank path returns Nothing, which as a Boolean is False.
        If Trim(path) = "" Then
            CreateFolderRecursive = Nothing
            Exit Function
        End If
        If Not fso.FolderExists(path) Then
            ' Missing ancestors are created first through recursion. For example, if only C:\a
            ' exists, a request for C:\a\b\c creates C:\a\b and then C:\a\b\c.
            If Not fso.FolderExists(fso.GetParentFolderName(path)) Then
                If Not CreateFolderRecursive(fso.GetParentFolderName(path)) Then CreateFolderRecursive = False : Exit Function
            End If
            fso.CreateFolder(path)
        End If
        CreateFolderRecursive = True
        Exit Function
' Any error, such as a path that cannot be created, is logged together with the path and returns
' False, which also stops the recursive callers.
ErrorHandler:
        CreateFolderRecursive = False
        msglog(Err.Description & Space(1) & path & Space(10) & "CreateFolderRecursive", False, True)
        Exit Function
    End Function

#End Region


End Module
