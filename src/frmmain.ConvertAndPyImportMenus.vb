' Provides the main form's handlers for the convert, prior-year import, year change and template
' menus, plus helpers that launch the WinWebMsg program, delete fixed date_setting rows and add
' missing columns to tables. CreateFieldToGivenTable adds any missing columns to one table, and
' CheckAndCreateFieldToDBMain uses it across the per-year dbmain databases. The import menu
' handler first rebuilds the yearChange table in conRpt from the Others database for AssYear and
' then dispatches by menu index. The mass import runs only after registration, year, block-flag,
' feature and file-lock checks pass, and it sets impcon to 9 while the dialog is open.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports System.Math
Imports System.Runtime.InteropServices.Marshal
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports Microsoft.VisualBasic.Compatibility
Imports System.IO.Path
Imports System.IO.Directory

Partial Friend Class frmmain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Launches WinWebMsg.exe from SupportPrg with a command line from retCmndLineForWINWEBMSG;
    ''' flgEmrgncChk is only passed through to that builder.
    ''' </summary>
    Private Sub RunWinWebMsgExe(Optional ByVal flgEmrgncChk As Boolean = False)
40:

        On Error GoTo RunWinWebMsgExe_Error

        Dim curCmdLine As String = ""

50:
        ' Hidden modes 4 and 8 suppress the launch entirely.
        If ExeRunningInHiddenMode = 4 Or ExeRunningInHiddenMode = 8 Then Exit Sub

60:     If InstalledSetupOption = 2 Then

70:         If ChkFeatureAvailable(Me, "REF1", False, False) Then
80:             retCmndLineForWINWEBMSG(curCmdLine, False, False, "", flgEmrgncChk, "")
90:             CheckAndShell(curdir1 & "\SupportPrg\WinWebMsg\WinWebMsg.exe", curCmdLine, False, AppWinStyle.NormalFocus, -1, "")
100:         End If
110:     Else

120:         retCmndLineForWINWEBMSG(curCmdLine, False, False, "", flgEmrgncChk, "")
130:         CheckAndShell(curdir1 & "\SupportPrg\WinWebMsg\WinWebMsg.exe", curCmdLine, False, AppWinStyle.NormalFocus, -1, "")
140:     End If

        Exit Sub

RunWinWebMsgExe_Error:

150:     msglog(Err.Description & Space(10) & "RunWinWebMsgExe", False, True)

    End Sub

    ''' <summary>
    ''' Removes date_setting rows for window MAIN, index 0.14.00.00.00.00 and column space in
    ''' assessment years 2007 to 2010; Trim on each column lets padded values still match.
    ''' </summary>
    Private Sub DeleteUnwated_DateSettings()

290:    On Error GoTo DeleteUnwated_DateSettings_Err

300:    conDue.Execute("delete from [date_setting] where trim(in_dex)='0.14.00.00.00.00' and trim(colnum)='space' and trim(windowname) ='MAIN' and trim(asstyear) in('2007','2008','2009','2010')")

        Exit Sub

DeleteUnwated_DateSettings_Err:

310:    msglog(Err.Description & Space(10) & "DeleteUnwated_DateSettings", False, True)
    End Sub

    ''' <summary>
    ''' Only sets can_pro while importall is nonzero or ExportDataToTDS is 1; at other times the
    ''' click has no effect.
    ''' </summary>
    Private Sub CmdCancelMI_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdCancelMI.Click
        On Error GoTo Err1
270:
        If Not importall = 0 Or ExportDataToTDS = 1 Then can_pro = True

        Exit Sub
Err1:
310:
        msglog(Err.Description & Space(10) & "CmdCancelMI_Click", False, True)
    End Sub

    Public Sub mnu_convert_input_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnu_convert_input.Click
        On Error GoTo err1

        ' The "I" argument selects input conversion for the grid cell at rowsel/colsel; the output
        ' handler below differs only by passing "O".
        convert_IO_Click_event(msfg1, rowsel, colsel, "I", False, "")

        Exit Sub
err1:
        msglog(Err.Description & Space(10) & "mnu_convert_input_Click", False, True)
    End Sub

    Public Sub mnu_convert_output_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnu_convert_output.Click
        On Error GoTo err1

        convert_IO_Click_event(msfg1, rowsel, colsel, "O", False, "")

        Exit Sub
err1:
        msglog(Err.Description & Space(10) & "mnu_convert_output_Click", False, True)
    End Sub

    ''' <summary>
    ''' Adds to tablename each column in the comma list StrNewCols that the table lacks, in one
    ''' ALTER TABLE. An entry "name!type" uses the text after "!" as the type; a bare name gets
    ''' text(255). ExitLoopOnSingleCol 1 stops at the first listed column that already exists, and 2
    ''' skips the existence check and handles only the first entry. TblUpdated is set True only when
    ''' an ALTER runs.
    ''' </summary>
    Public Function CreateFieldToGivenTable(ByVal tablename As String, ByVal StrNewCols As String, ByRef dbconnection As ADODB.Connection, Optional ByRef ExitON_NoTbl As Boolean = False, Optional ByVal ExitLoopOnSingleCol As Byte = 0, Optional ByRef TblUpdated As Boolean = False) As Boolean

        On Error GoTo err1
        Dim i As Integer, n As Integer, colnumb As String
        Dim testrst As Boolean = True, updfield As Boolean, split1() As String
        Dim strcol As String = "", rssub As New ADODB.Recordset


        rssub.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        ' Option 2 opens the table directly by name, so the client-side recordset exposes the
        ' table's field list for the name comparison below.
        rssub.Open(tablename, dbconnection, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly, 2)

        ' The trailing comma guarantees the last entry is followed by an empty element, which the
        ' loop bound UBound - 1 skips.
        split1 = Split(StrNewCols & ",", ",")
        For n = 0 To UBound(split1) - 1
            If Trim(split1(n)) <> "" Then
                updfield = False
                colnumb = ""
                If InStr(1, split1(n), "!") > 0 Then
                    colnumb = Mid(split1(n), InStr(1, split1(n), "!") + 1)
                    split1(n) = Mid(split1(n), 1, InStr(1, split1(n), "!") - 1)
                End If
                If Not (ExitLoopOnSingleCol = 2) Then
                    For i = rssub.Fields.Count - 1 To 0 Step -1
                        If Trim(rssub.Fields(i).Name) = Trim(split1(n)) Then
                            updfield = True
                            ' Turning 1 into 2 makes the check after this block leave the outer
                            ' loop, so later entries are neither checked nor added.
                            If ExitLoopOnSingleCol = 1 Then ExitLoopOnSingleCol = 2
                            Exit For
                        End If
                    Next
                End If
                If updfield = False Then
                    If colnumb = "" Then
                        strcol = strcol & Trim(split1(n)) & " text(255),"
                    Else
                        strcol = strcol & Trim(split1(n)) & " " & colnumb & ","
                    End If
                End If
            End If
            If ExitLoopOnSingleCol = 2 Then Exit For
        Next
        If strcol <> "" Then
            ' Drops the final comma; e.g. "Amt!double,Remark" with Remark already present yields
            ' "alter table T add Amt double".
            strcol = Mid(strcol, 1, InStrRev(strcol, ",") - 1)
            dbconnection.Execute("alter table " & tablename & " add " & strcol)
            TblUpdated = True
        End If

        If rssub.State = ObjectStateEnum.adStateOpen Then rssub.Close()
        rssub = Nothing
        Return testrst
err1:
        ' With ExitON_NoTbl set, this one error number returns False without logging; every other
        ' error is logged and testrst stays True.
        If (ExitON_NoTbl = True) And (Err.Number = -2147217865) Then
            testrst = False
            GoTo 10
        End If
        msglog(Err.Description & Space(10) & "CreateFieldToGivenTable", False, True)
10:

        close_recordsetcommon(rssub, 0, 0, False)
        Return testrst
    End Function

    ''' <summary>
    ''' Looks for missing listitemssub columns in the dbmain year databases and adds them to
    ''' listitemssub and listitems in that year and later ones. With filePath set, only the matching
    ''' database is considered.
    ''' </summary>
    Private Sub CheckAndCreateFieldToDBMain(ByRef StrNewCols As String, Optional ByVal filePath As String = "")

        On Error GoTo mnueraser_Click_Error
        Dim j As Integer, k As Integer, colnumb As String
        Dim updfield As Boolean, split1() As String
        Dim scon As ADODB.Connection
        scon = New ADODB.Connection
        Dim dbchkcon As Boolean, actIndexCntr As Integer
        Dim fyear As Integer
        Dim DbPath As String
        Dim rssub As ADODB.Recordset
        rssub = New ADODB.Recordset
        Dim fso As New Scripting.FileSystemObject
        Dim tmpCurYear As String = ""

        If dbmainInLocalAppdata = True Then 'For local copy of backup year database update
            tmpCurYear = "2024-2025"
        End If
        ' fyear is 2024 - 9 = 2015, so the scan covers main1516.mdb through main2425.mdb, built
        ' from the last two digits of each year and the next.
        fyear = Val(Mid("2024-2025", 1, 4)) - 9
        For j = fyear To Val(Mid("2024-2025", 1, 4))
            DbPath = curdir1 & "\dbmain\main" & Mid(j, 3, 2) & Mid(CStr(j + 1), 3, 2) & ".mdb"
            If (filePath = "") Or (UCase(Trim(filePath)) = UCase(Trim(DbPath))) Then


                If fso.FileExists(DbPath) = True Then
                    split1 = Split(StrNewCols & ",", ",")
                    If ModFilter.OpenDBConnection_Common(scon, DbPath, False, False, -1, True, 0, False, False, "CheckAndCreateFieldToDBMain") Then
                        rssub.CursorLocation = ADODB.CursorLocationEnum.adUseClient
                        rssub.Open("listitemssub", scon, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly, 2)

                        For actIndexCntr = 0 To UBound(split1) - 1
                            If Trim(split1(actIndexCntr)) <> "" Then
                                colnumb = ""
                                If InStr(1, split1(actIndexCntr), "!") > 0 Then
                                    colnumb = Mid(split1(actIndexCntr), InStr(1, split1(actIndexCntr), "!") + 1)
                                    split1(actIndexCntr) = Mid(split1(actIndexCntr), 1, InStr(1, split1(actIndexCntr), "!") - 1)
                                End If
                                ' updfield becomes True as soon as one listed column is absent,
                                ' which ends the scan with the columns still to add.
                                updfield = True
                                For k = rssub.Fields.Count - 1 To 0 Step -1
                                    If Trim(rssub.Fields(k).Name) = Trim(split1(actIndexCntr)) Then
                                        updfield = False
                                        Exit For
                                    End If
                                Next
                                If updfield Then
                                    Exit For
                                End If
                            End If
                        Next

                        ' The scan stops at the first year database that exists and opens, so only
                        ' that database's listitemssub decides whether anything is added.
                        Exit For
                    End If
                End If
                If (UCase(Trim(filePath)) = UCase(Trim(DbPath))) Then Exit For
            End If
        Next

        ' j still holds the year where the scan stopped, so the update loop starts there; if the
        ' scan loop ran to its end, j is 2025 and this loop does not run.
        If updfield Then
            For fyear = j To Val(Mid("2024-2025", 1, 4))
                DbPath = curdir1 & "\dbmain\main" & Mid(fyear, 3, 2) & Mid(CStr(fyear + 1), 3, 2) & ".mdb"
                dbchkcon = False
                If (filePath = "") Or (UCase(Trim(filePath)) = UCase(Trim(DbPath))) Then


                    If fso.FileExists(DbPath) Then
                        split1 = Split(StrNewCols & ",", ",")
22:
                        ' The connection from the scan or the previous year is closed before
                        ' reopening on the next DbPath.
                        If scon.State = ADODB.ObjectStateEnum.adStateOpen Then scon.Close()
                        If ModFilter.OpenDBConnection_Common(scon, DbPath, False, False, -1, True, 0, False, False, "CheckAndCreateFieldToDBMain") Then
                            If CreateFieldToGivenTable("listitemssub", StrNewCols, scon, False, 0, False) Then
                                dbchkcon = True
                            End If


                            If CreateFieldToGivenTable("listitems", StrNewCols, scon, False, 0, False) Then
                                dbchkcon = True
                            End If


                            If dbmainInLocalAppdata = True Then 'For local copy 
                                If dbchkcon = True Then
                                    ' Only databases from two years before the current year onward
                                    ' are copied to the local application data folder; e.g. with
                                    ' 2024-2025 that is 2022 and later.
                                    If fyear >= (Val(Mid(tmpCurYear, 1, 4)) - 2) Then
                                        'do not copy all the backup years database in local appdata
                                        If Not CopyMDBToLocalPath(fyear, 1, "") Then
                                            msglog(DbPath & " could not be copied to " & LocalAppdataFolderPath & Space(10) & "CheckAndCreateFieldToDBMain", False, True)
                                        End If

                                    End If
                                End If
                            End If
                        End If
                    End If
                    If (UCase(Trim(filePath)) = UCase(Trim(DbPath))) Then Exit For
                End If
            Next
        End If


        If rssub.State = ADODB.ObjectStateEnum.adStateOpen Then rssub.Close()
        rssub = Nothing

        If scon.State = ADODB.ObjectStateEnum.adStateOpen Then scon.Close()
        scon = Nothing
        fso = Nothing
        Exit Sub
mnueraser_Click_Error:
        msglog(Err.Description & Space(10) & "CheckAndCreateFieldToDBMain", False, True)

        close_recordsetcommon(rssub, 0, 0, False)
        close_adodbconnection_common(scon, True)
    End Sub

    ''' <summary>
    ''' Runs the prior-year mass import; each failed check shows a message and returns before any
    ''' import state is changed.
    ''' </summary>
    Private Sub mnuPyMassImport_Click()
        On Error GoTo err
        If UnRegister = True Then
            Call MsgWelrezo("250", "", "", "")
            Exit Sub

        Else
            If GST_Software = 0 Then
                If ay_First_part < Val(Mid("2024-2025", 1, 4)) Then
                    ' The year text passed is "2024-" plus the characters from position 8, giving
                    ' "2024-25"; the GST branch passes the full "2024-2025".
                    Call MsgWelrezo("15", "sHAY", Mid("2024-2025", 1, 5) & Mid("2024-2025", 8), "")
                    Exit Sub
                End If
            Else
                If ay_First_part < Val(Mid("2024-2025", 1, 4)) Then
                    Call MsgWelrezo("1837", "sHAY", "2024-2025", "")
                    Exit Sub
                End If
            End If
        End If

        If GST_Software = 0 Then
            ' A global constant of 1 blocks this import; the GST build reads a separate constant.
            If Val(GetGlobalConstantValue("PYMassImport_Block", "")) = 1 Then Call MsgWelrezo("1187", "", "", "") : Exit Sub
        Else
            If Val(GetGlobalConstantValue("GST_PYMassImport_Block", "")) = 1 Then Call MsgWelrezo("1187", "", "", "") : Exit Sub
        End If


        If Not ThisFeatureApplicable("IMPORT", False, "") Then Exit Sub
        If Not ThisFeatureApplicable("SAVE", False, "") Then Exit Sub

        ' A return value of 1 from the close-file routine cancels the import.
        If imgclosefile_ClickEvent() = 1 Then Exit Sub
        ' impcon stays 9 while frmblankforms is shown and is reset to 0 after
        ' after_blankform_close_process.
        impcon = 9


        If CheckFileLock(1, False, False, "") Then
            Exit Sub
        End If



        frmblankforms.ShowDialog()
        If IsFormLoaded("frmblankforms", "") = False Then
            Disposeforms(frmblankforms)
        End If
        proc_stack = proc_stack & ">v"
        after_blankform_close_process()
        impcon = 0

        ' Closes the lock-file handle taken by CheckFileLock if one is held, then deletes
        ' ConPYmassImpo.txt from OtherData.
        If ifreeLockfile(1) Then
            FileClose(ifreeLockfile(1))
        End If
        DeleteFileNew(data_folder_path & "\OtherData\ConPYmassImpo.txt", "mnuPyMassImport", "")
        Exit Sub
err:
        msglog(Err.Description & Space(10) & "mnuPyMassImport", False, True)
    End Sub

    ''' <summary>
    ''' Handles the prior-year menu array: index 0 starts the mass import and index 1 the year
    ''' change, after yearChange is refreshed.
    ''' </summary>
    Public Sub MnuPyImportArr_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuPyImportArr.Click
        Dim Index As Integer = MnuPyImportArr.GetIndex(eventSender)
        On Error GoTo err1
        Dim asyr As String
        asyr = ""
        If dbmainInLocalAppdata = True Then
            asyr = "2024-2025"
        End If

        If GST_Software = 1 Then
            ' In the GST build an open FBT form is exited first, twice when its grid is visible;
            ' if it is still the active form afterwards, nothing else runs.
            If UCase(Trim(CurActiveForm)) = "FRMFBT" Then
                If frmfbt.msfg_fbt.Visible Then
                    frmfbt.Picexit_Click(Nothing, New System.EventArgs())

                End If
                frmfbt.Picexit_Click(Nothing, New System.EventArgs())
                If UCase(Trim(CurActiveForm)) = "FRMFBT" Then Exit Sub

            End If
        End If

        ' yearChange is dropped and recreated with SELECT INTO so conRpt holds a fresh copy from
        ' the password-protected Others database.
        If CheckTableExist(conRpt, "yearChange", 0) = True Then
            conRpt.Execute("Drop table yearChange")
        End If

        If dbmainInLocalAppdata = True Then 'For local copy 
            ' Years from two before the current one are read from the local application data copy
            ' and older years from dbmain; e.g. AssYear "2024-2025" opens Others_2425.mdb.
            If ay_First_part >= Val(Mid(asyr, 1, 4)) - 2 Then
                conRpt.Execute("select * into yearChange from [" & LocalAppdataFolderPath & "\Others_" & Mid(AssYear, 3, 2) _
                               & Mid(AssYear, 8) & ".mdb;PWD=" & db_password & "].yearChange")
            Else

                conRpt.Execute("select * into yearChange from [" & curdir1 & "\dbmain\Others_" & Mid(AssYear, 3, 2) _
                               & Mid(AssYear, 8) & ".mdb;PWD=" & db_password & "].yearChange")

            End If
        Else
            conRpt.Execute("select * into yearChange from [" & curdir1 & "\dbmain\Others_" & Mid(AssYear, 3, 2) _
                           & Mid(AssYear, 8) & ".mdb;PWD=" & db_password & "].yearChange")
        End If


        Select Case Index
            Case 0
                ' The mass import runs only when CanEditInserverCopy allows it, and ">cg" is
                ' appended to proc_stack before the call.
                If CanEditInserverCopy("PYMASSIMPORT", False) Then
                    proc_stack = proc_stack & ">cg"
                    mnuPyMassImport_Click()
                End If
            Case 1
                mnuyrchange_Click()
        End Select

        Exit Sub
err1:
        msglog(Err.Description & Space(10) & "MnuPyImportArr_Click", False, True)
    End Sub

    ''' <summary>
    ''' Dispatches on the clicked item's Tag instead of its index; the template feature use is
    ''' recorded before any tag is checked, so unknown tags are also counted.
    ''' </summary>
    Public Sub mnutemplateArray_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnutemplateArray.Click
        Dim Index As Integer = mnutemplateArray.GetIndex(eventSender)
        On Error GoTo mnutemplateArray_Click_Error
        write_featurecount_inuserdata("TEMPLATE", True, "")
        Select Case mnutemplateArray(Index).Tag
            Case "OPEN"
                proc_stack = proc_stack & ">ch"
                Call mnuopentemplate_Click()

            Case "SAVEAS"
                Call mnusavetemplate_Click()
            Case "DEFINED"
                Call mnudefindtemp_Click()
        End Select
        Exit Sub
mnutemplateArray_Click_Error:
        msglog(Err.Description & Space(10) & "mnutemplateArray_Click", False, True)
    End Sub

End Class
