' Holds module-level helpers. One archives a generated ITR PDF into a folder for its assessment
' year. Another removes 2014-2015 rows from the MIS45 table, after first copying the MIS database
' aside. A third shows an ITR amount-mismatch notice once, driven by a details text file, a
' server-setting grid flag and a marker file. Others record a manual GSTR3B submission and scan a
' JSON grid for "E" flags. Most routines report errors by passing the message and their own name
' to msglog.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.Object
Imports System.Array
Imports ADODB
Partial Module modFunction4

    ''' <summary>
    ''' The source file is deleted only when CopyFileNew returns True, so a failed copy leaves the
    ''' original in place.
    ''' </summary>
    Public Sub MoveFileToOrgPath_ITRPDF(ByVal filename As String, ByVal asses_yr As String, ByVal FormName As String)
        Dim fs As New Scripting.FileSystemObject
        Dim DestSourcefolderpath As String
        Dim result As Boolean
        Dim ITR_asstyr_CommonfolderPath As String

        On Error GoTo LocalError

        ' The assessment-year folder under data_folder_path\ITR_PDF is created if it is missing,
        ' before the copy that needs it.
        ITR_asstyr_CommonfolderPath = data_folder_path & "\" & "ITR_PDF" & "\" & asses_yr

        If fs.FolderExists(ITR_asstyr_CommonfolderPath) = False Then
            CreateFolderRecursive(ITR_asstyr_CommonfolderPath)
        End If

        ' The name is built from frmmain.txtname(0) with the listed filename-illegal characters
        ' handed to findall_and_replace for removal, then FormName, then the current time. The
        ' time uses dots instead of colons, which Windows filenames do not allow. Because it only
        ' goes down to the second, two calls within the same second build the same name.
        DestSourcefolderpath = ITR_asstyr_CommonfolderPath & "\" & findall_and_replace(frmmain.txtname(0).Text, ("/\:?*""<>|[]"), "") & "_" & FormName & "_" & VB.Format(Now, "dd-MMM-yyyy hh.mm.ss tt") & ".pdf"
        result = modTB.CopyFileNew(filename, DestSourcefolderpath,, "MoveFileToOrgPath_ITRPDF")

        If result = True Then
            result = ModFilter.DeleteFileNew(filename, "MoveFileToOrgPath_XMLorPDF")
        End If


        fs = Nothing
        Exit Sub
LocalError:
        msglog((Err.Description + Space(10) + "MoveFileToOrgPath_ITRPDF"))
    End Sub

    ''' <summary>
    ''' Only acts when Val(ibatch) is strictly between 0 and 1428. For example, "1427" proceeds,
    ''' while "1428" or a non-numeric value (Val gives 0) does nothing. A read-only probe returns
    ''' early when no 2014-2015 rows exist, so no backup or delete happens.
    ''' </summary>
    Public Sub VC_DeleteNARowsFromMIS_1415(ByVal ibatch As String, ByVal MISPath As String, ByVal TempConMIS As Connection)
        Dim RsTemp As New Recordset
        Dim fs As New Scripting.FileSystemObject
        Dim buckup_common_folder As String
        Dim user_info_folderpath As String
        Dim bresult As Boolean

        On Error GoTo LocalError

        If (Val(ibatch) > 0 And Val(ibatch) < 1428) Then
            RsTemp.Open("select * from MIS45 where Asstyear= '2014-2015'", TempConMIS, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockReadOnly)
            If RsTemp.EOF = False Then
                ' Jumps past the early exit so the probe recordset is closed on both paths before
                ' the delete branch continues.
                GoTo continuedelete
            End If
            RsTemp.Close()
            RsTemp = Nothing
            Exit Sub
continuedelete:
            RsTemp.Close()
            RsTemp = Nothing
            ' The backup copy runs only when bit 0 of DatabaseType is clear. For example, 2 backs
            ' up and 3 skips, yet the delete still runs for both.
            If (DatabaseType And 1) <> 1 Then
                buckup_common_folder = GetBackUpFolderPath()
                If fs.FileExists(MISPath) = True Then
                    user_info_folderpath = fs.GetParentFolderName(MISPath)
                    'copy common folder file to buck folder
                    If Trim(buckup_common_folder) <> "" Then
                        If fs.FolderExists(buckup_common_folder & "\buck1\user_info") = True Then
                            bresult = modTB.CopyFileNew(MISPath, buckup_common_folder & "\buck1\user_info\CommonMIS_1415Removed_" & VB.Format(Now, "dd-MMM-yyyy hh.mm.ss tt") & ".mdb",, "VC_DeleteNARowsFromMIS_1415")
                        End If
                    End If
                    'copy common folder file to local  folder
                    If bresult = False Then
                        modTB.CopyFileNew(MISPath, user_info_folderpath & "\" & "CommonMIS_1415Removed_" & VB.Format(Now, "dd-MMM-yyyy hh.mm.ss tt") & ".mdb",, "VC_DeleteNARowsFromMIS_1415")
                    End If
                End If
            End If

            ' Runs whenever the probe found rows, whether or not either backup copy succeeded or
            ' the MIS file was found.
            TempConMIS.Execute("delete from MIS45 where Asstyear= '2014-2015'")
        End If
        fs = Nothing
        RsTemp = Nothing
        Exit Sub
LocalError:
        fs = Nothing
        msglog((Err.Description + Space(10) + "VC_DeleteNARowsFromMIS_1415"))
        ' Closes the probe recordset in case the error occurred while it was still open.
        close_recordsetcommon(RsTemp)
    End Sub
    '----------------ITR assment year amt mismatch msg -----------------------
    Public Sub show_itr_amount_error_msg_to_cust()
        ' The notice needs four things: the web config flag set to YES, a details file (the plain
        ' one preferred over the _Report one), a grid setting not yet YES, and no marker file.
        ' Each non-blank line counts as one corrupted entry, so a file with three text lines and
        ' two blank lines reports a count of 3.
        On Error GoTo LocalError

        Dim fs As New Scripting.FileSystemObject
        Dim fno As Integer
        Dim FNF As Integer
        Dim ActSearch As String
        Dim Act_Separted As String
        Dim textline As String
        Dim corrupted_data_flag As Boolean
        Dim corrupt_data_count As Integer

        ActSearch = ""
        Act_Separted = ""
        textline = ""
        corrupted_data_flag = False
        corrupt_data_count = 0


        If UCase(Trim(GetWebConfigValue("ITR_AMT_MISMATCH_MSG_SHOW"))) = "YES" Then
            If fs.FileExists(data_folder_path & "\OtherData\ITR_subtomain_Details.txt") = True Then
                Act_Separted = data_folder_path & "\OtherData\ITR_subtomain_Details.txt"
            ElseIf fs.FileExists(data_folder_path & "\OtherData\ITR_subtomain_Details_Report.txt") = True Then
                Act_Separted = data_folder_path & "\OtherData\ITR_subtomain_Details_Report.txt"
            End If
            If Trim(Act_Separted) <> "" Then

                Call GetCompInfoFromGrid(MDIItax.Msfg_ServerSetting, "ITR_AMT_MISMATCH_MSG_SHOWN", ActSearch)

                If UCase(Trim(ActSearch)) <> "YES" Then

                    If fs.FileExists(data_folder_path & "\OtherData\ITR_subtomain_Details_Msg_shown.txt") = False Then


                        fno = FreeFile()
                        FileOpen(fno, Act_Separted, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)
                        ' FNF records that a handle is open, so the error handler knows to close
                        ' it.
                        FNF = fno
                        Do While Not EOF(fno)
                            textline = LineInput(fno)
                            If Trim(textline) <> "" Then
                                corrupt_data_count = corrupt_data_count + 1
                                corrupted_data_flag = True
                            End If
                        Loop
                        If corrupted_data_flag = True Then
                            Call MsgWelrezo("3151", "count", corrupt_data_count)
                            Call frmmain.mnuWelrezoService_clickEvent(True, "", "", False, Nothing, False, "", True, "Corrupted data has been detected in ITR window of some of CA-ERP files")

                        End If
                        FileClose(fno)
                        FNF = Nothing
                        ' The marker is created even when no non-blank lines were found, so the
                        ' file is not scanned again.
                        fs.CreateTextFile(data_folder_path & "\OtherData\ITR_subtomain_Details_Msg_shown.txt", True).Close()
                    End If
                    ' Saved whenever this point is reached, including when the marker already
                    ' existed, which keeps the grid flag and the marker in step.
                    Call SaveCompInfoToGrid(MDIItax.Msfg_ServerSetting, "ITR_AMT_MISMATCH_MSG_SHOWN", "YES")
                End If
            End If
        End If
        Exit Sub
LocalError:
        msglog((Err.Description + Space(10) + "show_itr_amount_error_msg_to_cust"))
        If FNF <> 0 Then
            FileClose(fno)
        End If
    End Sub

    ''' <summary>
    ''' If frmblankforms is loaded it is closed, and it is selected first when its handle has not
    ''' been created. Message 3121 is then shown with FormName.
    ''' </summary>
    Private Sub gsp_alreadyfiledcase(ByVal FormName As String)
        On Error GoTo LocalError
        If IsFormLoaded("frmblankforms") = True Then
            If frmblankforms.IsHandleCreated = False Then
                frmblankforms.Select()
            End If
            frmblankforms.Close()
        End If
        Call MsgWelrezo("3121", "Formname", FormName)
        Exit Sub
LocalError:
        msglog((Err.Description + Space(10) + "gsp_alreadyfiledcase"))
    End Sub

    Private Sub web_manual_submit_status_received(ByVal FormName As String, ByVal row As Integer, ByVal GroupRow As Integer, ByVal upload_method As String)
        '------------------------------------------
        On Error GoTo LocalError
        ' Only GSTR3B is recorded. The row argument is overwritten with 2, and the three column-39
        ' values are written before GSTSave persists them.
        If UCase(FormName) = "GSTR3B" Then
            row = 2
            readwrite_GSTcomp("W", row, 39, "MANUAL_SUBMITSTS", "P")
            readwrite_GSTcomp("W", row, 39, "METHOD", upload_method)
            readwrite_GSTcomp("W", row, 39, "MANUAL_SUB_DT_TM", VB6.Format(Now, "dd-mmm-yyyy hh:mm:ss"))
            GSTSave()
        End If
        Exit Sub
LocalError:
        msglog((Err.Description + Space(10) + "web_manual_submit_status_received"))
    End Sub

    Public Function chk_req_typ_exist_inJson(ByVal msfgtemp1 As winhidegrid) As Boolean
        ' Starts False so that a missing key, no "E" flag or a caught exception all return False.
        chk_req_typ_exist_inJson = False
        Dim foundisb2csrows_ind, foundArCd As Integer
        Dim Actdet() As String
        Dim i, colm As Integer
        Try
            foundisb2csrows_ind = -1
            foundArCd = -1
            Actdet = Nothing
            ' Splitting on "$%SEP$%" yields the two key paths searched in column 0: index 0 for
            ' b2cs and index 1 for b2csa.
            Actdet = Split("<{>\<b2cs>\<{>\<typ>$%SEP$%<{>\<b2csa>\<{>\<typ>", "$%SEP$%")
            For i = 0 To msfgtemp1.Rows - 1
                If UCase(Trim(msfgtemp1.TextMatrix(i, 0))) = UCase(Trim(Actdet(0))) Then
                    foundisb2csrows_ind = i 'row index of b2cs json string
                ElseIf UCase(Trim(msfgtemp1.TextMatrix(i, 0))) = UCase(Trim(Actdet(1))) Then
                    foundArCd = i
                End If
                ' The scan stops once both rows are found. Otherwise the last matching row for
                ' each key is kept.
                If foundisb2csrows_ind <> -1 AndAlso foundArCd <> -1 Then
                    Exit For
                End If
            Next i
            If foundisb2csrows_ind <> -1 OrElse foundArCd <> -1 Then
                ' Columns from 3 onward of whichever rows were found are checked for a trimmed,
                ' case-insensitive "E". For example, "e" in column 5 of the b2cs row returns True
                ' at once.
                For colm = 3 To msfgtemp1.Cols - 1
                    If (foundisb2csrows_ind <> -1 AndAlso UCase(Trim(msfgtemp1.TextMatrix(foundisb2csrows_ind, colm))) = "E") OrElse (foundArCd <> -1 AndAlso UCase(Trim(msfgtemp1.TextMatrix(foundArCd, colm))) = "E") Then
                        chk_req_typ_exist_inJson = True
                        Actdet = Nothing
                        Exit Function
                    End If
                Next
            End If
            Actdet = Nothing
            Exit Function
        Catch ex As Exception
            msglog(Err.Description + Space(10) + "chk_req_typ_exist_inJson")
        End Try
    End Function
End Module
