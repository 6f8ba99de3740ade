' Handles startup checks tied to a batch marker file and to per-year settings databases.
' ISDP_oneTimeProcess reads the marker's stored batch numbers, sets DP_onetimeproc and
' DP_OneTimeProc_Sucesss, and can leave the marker open under a write lock through its ByRef file
' number. checkAndclose_DPOneTimeTxt must run afterwards: it closes that handle, rewrites the
' marker with the current batchno when the run was flagged successful, and resets DP_onetimeproc
' to 0. The other routines copy files into sibling user folders, replace an outdated default
' assessment year, push date or 234 settings rows from condue into each year's main database, and
' read Word's version through automation.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System
Imports System.IO
Imports Microsoft.Win32
Imports AxwingridCAERPV1.AxwingridEvents_Event
Imports ADODB
Imports MSXML2
Imports TelvaNix.frmmain
Imports System.ServiceModel
Imports System.Security.Cryptography
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Linq
Imports System.Runtime.InteropServices
Imports System.Drawing.Printing
Imports Microsoft.VisualBasic.ApplicationServices
Imports Microsoft.VisualBasic.Compatibility
Imports System.Runtime.CompilerServices
Imports Microsoft.Office.Interop
Imports VBScript_RegExp_55


Partial Friend Class frmmain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' DP_BatchTxtFileNum is returned to the caller, so a handle left open here keeps the LockWrite
    ''' lock until checkAndclose_DPOneTimeTxt closes it. ibatch receives the stored batch number
    ''' when the marker exists.
    ''' </summary>
    Private Sub ISDP_oneTimeProcess(ByRef DP_BatchTxtFileNum As Integer, Optional ByRef ibatch As String = "")
        On Error GoTo errHandler
        Dim sharedOpen As Byte
        Dim Arr(10) As String
        Dim fno As Integer
        Dim DPBatchNo As String
        Dim dpSoftwar As String
        Dim fpath As String
        Dim oFSO As New Scripting.FileSystemObject

        fpath = data_folder_path & GST_saral_Variables("dpBatch")
        DP_BatchTxtFileNum = FreeFile

        ' A missing marker counts as a first run: opening it ReadWrite in Binary mode creates it,
        ' and it stays locked for the later rewrite.
        If oFSO.FileExists(fpath) = False Then
            DP_onetimeproc = 1
            FileOpen(DP_BatchTxtFileNum, fpath, OpenMode.Binary, OpenAccess.ReadWrite, OpenShare.LockWrite)
        Else
            ' Resume Next lets the Err.Number test below see why the locked open failed. Runtime
            ' errors such as 70 (permission denied) occur when another process already holds the
            ' write lock; the file is then reopened read-only and shared so it can still be read.
            On Error Resume Next
            FileOpen(DP_BatchTxtFileNum, fpath, OpenMode.Binary, OpenAccess.ReadWrite, OpenShare.LockWrite)
            If Err.Number = 55 OrElse Err.Number = 70 OrElse Err.Number = 75 OrElse Err.Number = 5 Then
                sharedOpen = 1
                FileOpen(DP_BatchTxtFileNum, fpath, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)
            End If
            ' fno mirrors the handle that errHandler must close; it is zeroed wherever the handle
            ' is either closed or deliberately kept open.
            fno = DP_BatchTxtFileNum
            On Error GoTo errHandler
            ' FileGet fills the array from the start of the file: element 1 holds the batch number
            ' written by checkAndclose_DPOneTimeTxt, and element 2 holds the second value written
            ' there.
            FileGet(DP_BatchTxtFileNum, Arr)
            DPBatchNo = Arr(1)
            ibatch = Val(DPBatchNo)
            ' An older stored batch means the one-time work is due. With the exclusive lock held,
            ' the handle is kept open and DP_onetimeproc becomes 1; under a shared open another
            ' process owns the marker, so this one closes it and may only get state 2.
            If Val(DPBatchNo) < Val(batchno) Then
                If sharedOpen = 1 Then
                    FileClose(DP_BatchTxtFileNum)
                    fno = 0
                    ' And binds tighter than Or, so this reads as (GST_Software = 0 And
                    ' OneTimeProc_saral = 1) Or (GST_Software = 1 And OneTimeProc_gst = 1).
                    If GST_Software = 0 And OneTimeProc_saral = 1 Or GST_Software = 1 And OneTimeProc_gst = 1 Then
                        DP_onetimeproc = 2
                    End If
                Else
                    fno = 0
                    DP_onetimeproc = 1
                End If
            ElseIf Val(DPBatchNo) > Val(batchno) Then
                FileClose(DP_BatchTxtFileNum)
                fno = 0
                dpSoftwar = Arr(2)
                If Val(dpSoftwar) > Val(batchno) Then
                    FileClose(DP_BatchTxtFileNum)
                    Call MsgWelrezo("1213", "", "", "")
                    Call endProg("ISDP_oneTimeProcess", False, False)
                End If
            Else
                ' Equal batch numbers mean nothing is pending, so the handle is released.
                FileClose(DP_BatchTxtFileNum)
                fno = 0
            End If
        End If
        ' Hidden mode 7 forces the one-time work whatever the marker said.
        If ExeRunningInHiddenMode = 7 Then
            DP_onetimeproc = 1
        End If
        If DP_onetimeproc = 1 Then
            DP_OneTimeProc_Sucesss = 1
        End If
        oFSO = Nothing
        Exit Sub
errHandler:
        msglog(Err.Description & Space(10) & "DP_oneTimeProcess", False, True)
        If fno <> 0 Then
            FileClose(fno)
        End If
        Exit Sub
    End Sub

    ''' <summary>
    ''' Acts only when DP_onetimeproc is 1, and resets it to 0 afterwards in every case, so calling
    ''' it twice writes the marker at most once per ISDP_oneTimeProcess run.
    ''' </summary>
    Private Sub checkAndclose_DPOneTimeTxt(ByRef DP_BatchTxtFileNum As Integer)
        On Error GoTo errHandler

        Dim fpath As String
        Dim Arr(10) As String

        fpath = data_folder_path & GST_saral_Variables("dpBatch")
        If DP_onetimeproc = 1 Then
            If Not DP_BatchTxtFileNum <= 0 Then
                FileClose(DP_BatchTxtFileNum)
            End If
            If DP_OneTimeProc_Sucesss = 1 Then
                ' The record mirrors what ISDP_oneTimeProcess reads back: element 1 becomes the
                ' current batchno, and element 2 receives the same value in both branches.
                Arr(0) = "DP_BATCH"
                Arr(1) = batchno
                If GST_Software = 0 Then
                    Arr(2) = "1361"
                Else
                    Arr(2) = "1361"
                End If
                Call FileReadWrite(fpath, False, 10, "DP_BATCH", "W", Arr, "", Nothing, 0, "", False, False, "checkAndclose_DPOneTimeTxt", False, Nothing)
            End If
        End If
        DP_onetimeproc = 0
        Exit Sub
errHandler:
        msglog(Err.Description & Space(10) & "checkAndclose_DPOneTimeTxt", False, True)
        Exit Sub
    End Sub

    Private Sub create_OTP_inAllUsers()
        On Error GoTo errHandler
        Dim eachf As Object
        Dim oFSO As New Scripting.FileSystemObject
        Dim alluserfolder_with_path As String

        alluserfolder_with_path = Mid(CurUserAPPpath, 1, InStrRev(CurUserAPPpath, "\") - 1)
        ' Every sibling subfolder of that parent gets the files; an error on any folder stops the
        ' loop for the remaining folders.
        For Each eachf In oFSO.GetFolder(alluserfolder_with_path).SubFolders

            ' OTP.txt is copied only if present, while RptTemplate.mdb is always attempted.
            If oFSO.FileExists(curdir1 & "\OTP.txt") Then
                Call CopyFileNew(curdir1 & "\OTP.txt", eachf.path & "\OTP.txt", True, "create_OTP_inAllUsers", 0)
            End If

            Call CopyFileNew(curdir1 & "\miscdb\RptTemplate.mdb", eachf.path & "\RptTemplate.mdb", True, "create_OTP_inAllUsers", 0)
        Next

        oFSO = Nothing
        eachf = Nothing
        Exit Sub
errHandler:
        msglog(Err.Description & Space(10) & "create_OTP_inAllUsers", False, True)
    End Sub

    ''' <summary>
    ''' GST_Software picks both the stored key and the threshold year. Only the first four
    ''' characters are compared, e.g. Mid("2023-2024", 1, 4) gives "2023". When check_condition_cdbl
    ''' reports GREATERTHAN, GetDefaultAsstYear's value replaces the setting and is saved back.
    ''' </summary>
    Private Sub set_latest_asst_yr_default()
        On Error GoTo errHandler
        Dim loccurr_selAsstyr As String = ""
        If GST_Software = 1 Then
            Call modTB.GetCompInfoFromGrid(MDIItax.Msfg_ServerSetting, "DefaultAYGSTNew", loccurr_selAsstyr, "", Nothing)
            If check_condition_cdbl(Mid("2023-2024", 1, 4), Mid(loccurr_selAsstyr, 1, 4), "GREATERTHAN") = True Then
                loccurr_selAsstyr = GetDefaultAsstYear()
                Call SaveCompInfoToGrid(MDIItax.Msfg_ServerSetting, "DefaultAYGSTNew", loccurr_selAsstyr, "", Nothing, False, False, False)
            End If
        Else
            Call modTB.GetCompInfoFromGrid(MDIItax.Msfg_ServerSetting, "DefaultAY", loccurr_selAsstyr, "", Nothing)
            If check_condition_cdbl(Mid("2024-2025", 1, 4), Mid(loccurr_selAsstyr, 1, 4), "GREATERTHAN") = True Then
                loccurr_selAsstyr = GetDefaultAsstYear()
                Call SaveCompInfoToGrid(MDIItax.Msfg_ServerSetting, "DefaultAY", loccurr_selAsstyr, "", Nothing, False, False, False)
            End If
        End If
        Exit Sub
errHandler:
        msglog(Err.Description & Space(10) & "set_latest_asst_yr_default", False, True)
    End Sub

    Private Sub user_datesettings_update_to_db(Optional ByRef IO234flag As Boolean = False, Optional ByVal filePath As String = "")
        On Error GoTo errHandler
        Dim is_dbupdated As Boolean
        Dim oADOConnection As New ADODB.Connection
        Dim filenamewopath As String
        Dim oFSO As New Scripting.FileSystemObject
        Dim rowUpdated As Boolean
        Dim oRs As New ADODB.Recordset
        Dim oRs1 As New ADODB.Recordset
        Dim oCmd As ADODB.Command
        Dim filestring As String
        Dim dbasstyr As String, tblnameused As String
        Dim dbtaxfolder As String = ""

        ' dbtaxfolder is only used under the same dbmainInLocalAppdata test further down, so the
        ' empty value is never compared.
        If dbmainInLocalAppdata = True Then
            dbtaxfolder = "2024-2025"
        End If

        condue.Close()
        condue.Open()

        ' IO234flag selects the source table in condue and which helpers write the rows;
        ' DeleteUnwated_DateSettings runs only for the date_setting table.
        If IO234flag = True Then
            tblnameused = "234setting"
        Else
            tblnameused = "date_setting"
            DeleteUnwated_DateSettings()
        End If

        oRs.Open("select distinct asstyear from " & tblnameused, condue, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
        If oRs.EOF = False And oRs.BOF = False Then
            oRs.MoveFirst()
            Do While oRs.EOF = False
                If Not IsDBNull(oRs.Fields("Asstyear").Value) Then
                    filestring = oRs.Fields("Asstyear").Value
                    ' Val stops at the first non-digit, so years starting 2020 or 2021 are
                    ' skipped.
                    If Val(filestring) <> 2020 And Val(filestring) <> 2021 Then
                        dbasstyr = Mid(filestring, 1, 4)
                        ' Builds the two-digit pair for the file name. For "2022", CShort gives
                        ' 2022, plus 1 is 2023, and "22" & "23" gives main2223.mdb. CShort needs a
                        ' bare year, so a value like "2022-2023" raises an error and ends in
                        ' errHandler.
                        filestring = Mid(filestring, 3, 2) & Mid(CStr(CShort(filestring) + 1), 3, 2)
                        filenamewopath = curdir1 & "\dbmain\main" & filestring & ".mdb"
                        ' Reset per year so that only databases actually changed are copied to the
                        ' local path.
                        is_dbupdated = False
                        ' An empty filePath processes every year's database; otherwise only the
                        ' matching file is processed, and the loop stops after it.
                        If filePath = "" Or UCase(Trim(filePath)) = UCase(Trim(filenamewopath)) Then
                            If oFSO.FileExists(filenamewopath) Then
                                ' A failed open abandons every remaining year, not just this one.
                                If OpenDBConnection_Common(oADOConnection, filenamewopath, False, False, -1, True, 0, False, False, "user_datesettings_update_to_db") = False Then
                                    If oRs.State = ADODB.ObjectStateEnum.adStateOpen Then oRs.Close()
                                    Exit Sub
                                End If
                                ' A new Command per year keeps exactly one parameter. The rows are
                                ' read from condue and written through oADOConnection, the
                                ' per-year database.
                                oCmd = New ADODB.Command
                                oCmd.ActiveConnection = condue
                                oCmd.CommandText = "select * from " & tblnameused & " where asstyear=?"
                                oCmd.Parameters.Append(oCmd.CreateParameter("asstyear", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 255, oRs.Fields("Asstyear").Value))
                                oRs1.Open(oCmd, , ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
                                If oRs1.EOF = False And oRs1.BOF = False Then
                                    oRs1.MoveFirst()
                                    Do While oRs1.EOF = False
                                        ' Rows with a null window name, index, column or status
                                        ' are skipped.
                                        If IsDBNull(oRs1.Fields("windowname").Value) = False AndAlso IsDBNull(oRs1.Fields("in_dex").Value) = False AndAlso IsDBNull(oRs1.Fields("colnum").Value) = False AndAlso IsDBNull(oRs1.Fields("Status").Value) = False Then
                                            If IO234flag = True Then
                                                ' For 234 rows, a value that is "INPUT" after
                                                ' trimming, in any case, goes to convert_to_input;
                                                ' every other value, including null, goes to
                                                ' convert_to_input_set_back.
                                                If IsDBNull(oRs1.Fields("values").Value) = False AndAlso UCase(Trim(oRs1.Fields("values").Value)) = "INPUT" Then
                                                    rowUpdated = convert_to_input(oRs1.Fields("windowname").Value, oRs1.Fields("in_dex").Value, oRs1.Fields("colnum").Value, oRs1.Fields("Status").Value, oADOConnection)
                                                    If rowUpdated Then
                                                        is_dbupdated = True
                                                    End If
                                                Else
                                                    rowUpdated = convert_to_input_set_back(oRs1.Fields("windowname").Value, oRs1.Fields("in_dex").Value, oRs1.Fields("colnum").Value, oRs1.Fields("Status").Value, oADOConnection)

                                                    If rowUpdated Then
                                                        is_dbupdated = True
                                                    End If
                                                End If
                                            Else
                                                rowUpdated = settings_update_to_db(oADOConnection, oRs1.Fields("windowname").Value, oRs1.Fields("in_dex").Value, oRs1.Fields("colnum").Value, oRs1.Fields("Status").Value, oRs1.Fields("values").Value, True)
                                                If rowUpdated Then
                                                    is_dbupdated = True
                                                End If
                                            End If
                                        End If
                                        oRs1.MoveNext()
                                    Loop
                                End If
                                oRs1.Close()
                                oADOConnection.Close()

                                If dbmainInLocalAppdata Then
                                    If is_dbupdated Then
                                        ' With dbtaxfolder "2024-2025" the bound is 2024 - 2 =
                                        ' 2022, so only changed databases for 2022 or later are
                                        ' copied to LocalAppdataFolderPath.
                                        If Val(dbasstyr) >= Val(Mid(dbtaxfolder, 1, 4)) - 2 Then
                                            If CopyMDBToLocalPath(dbasstyr, 1, "") = False Then
                                                msglog(filenamewopath & " could not be copied to " & LocalAppdataFolderPath & Space(10) & "user_datesettings_update_to_db", False, True)
                                            End If
                                        End If
                                    End If
                                End If

                                ' Exit Do is reached only when the requested file existed and was
                                ' processed.
                                If UCase(Trim(filePath)) = UCase(Trim(filenamewopath)) Then
                                    Exit Do
                                End If

                            End If
                        End If
                    End If
                End If
                oRs.MoveNext()
            Loop
        End If

        If oRs.State = ADODB.ObjectStateEnum.adStateOpen Then oRs.Close()
        oRs = Nothing

        If oRs1.State = ADODB.ObjectStateEnum.adStateOpen Then oRs1.Close()
        oRs1 = Nothing

        If oADOConnection.State = ADODB.ObjectStateEnum.adStateOpen Then oADOConnection.Close()
        oADOConnection = Nothing

        oFSO = Nothing

        Exit Sub
errHandler:
        msglog(Err.Description & Space(10) & "user_datesettings_update_to_db", False, True)
        ' The shared close helpers release whatever was open when the error occurred.
        close_recordsetcommon(oRs, 0, 0, False)
        close_recordsetcommon(oRs1, 0, 0, False)
        close_adodbconnection_common(oADOConnection, True)
        Exit Sub
    End Sub

    ''' <summary>
    ''' Starts Word through late binding and returns its Version string. On any error the result
    ''' stays Nothing and only a log entry is made.
    ''' </summary>
    Private Function get_doc_version() As String
        On Error GoTo errHandler
        Dim wordapplication As Object
        wordapplication = CreateObject("Word.Application")
        get_doc_version = wordapplication.version
        ' Quit(0) closes Word without saving changes.
        wordapplication.Quit(0)

        wordapplication = Nothing

        Exit Function
errHandler:
        msglog(Err.Description & Space(10) & "get_doc_version", False, True)
        Exit Function
    End Function
End Class
