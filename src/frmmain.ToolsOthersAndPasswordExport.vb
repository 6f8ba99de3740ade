' Runs several tools-menu actions on the main form, chosen by the Tag of the clicked menu item:
' opening an external image converter, colour settings, bulk validation, a database merge,
' refreshing the shared MIS databases and rebuilding MIS data. Also here: a senior-citizen formula
' trigger whose path depends on the assessment year, a launch of a repair helper once a day or on
' a batch change, and an export of the latest stored login password into a new, visible
' spreadsheet. These routines read and replace shared form-level state such as data_folder_path,
' DatabaseType, isTempDP and the MIS connections. Each routine catches its own errors and writes
' them to the log.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class frmmain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Index picks the menu item, and that item's Tag picks the branch. A Tag matching no Case does
    ''' nothing. AvoidMsg silences result messages only in the UPDATMIS branch; the prompts in
    ''' MERGEDB and MISDATA still show.
    ''' </summary>
    Public Sub mnuToolsOthers_Click(ByRef Index As Integer, Optional ByRef AvoidMsg As Boolean = False)


        Dim fso As Scripting.FileSystemObject
        Dim tagval_Others As String
        On Error GoTo Err_
        fso = New Scripting.FileSystemObject

        tagval_Others = CStr(MDIItax.mnuToolsOthers(Index).Tag)

        Select Case tagval_Others

            Case "IMAGETOPDF"
                ' The feature check runs only when InstalledSetupOption is 2. Any other setup
                ' opens the converter directly.
                If InstalledSetupOption = 2 Then
                    If Not ChkFeatureAvailable(Me, "OTHERS", True, False) Then
                        Exit Sub
                    End If
                End If

                Open_Dotnet_Exe(Me, "\SupportPrg\Mails\ImageToPdf.exe")

            Case "COLORSET"
                mnucolset_Click()

            Case "MASSPAN"
                RunMassPANValidator()

            Case "MERGEDB"
                ' When bit 0 of DatabaseType is clear and isTempDP is 1, the user is asked before
                ' the data path is saved. Declining cancels the merge.
                If ((DatabaseType And 1) <> 1) And isTempDP = 1 Then
                    If MsgWelrezo("27", "MIS", "MIS") = MsgBoxResult.Yes Then
                        save_Data_Path() 'Modify 2
                    Else
                        Exit Sub
                    End If
                End If
                impcon = 29 'mdb to mdb

                frmblankforms.ShowDialog()
                ' The dialog form is disposed only if it is no longer loaded after ShowDialog
                ' returns.
                If Not IsFormLoaded("frmblankforms") Then Disposeforms(frmblankforms)

            Case "UPDATMIS"
                'below procedure is for CQ13281
                Dim CM_Reason As Byte
                Dim CanBeUpdatedCM As Object = Nothing
                Dim CanBeUpdatedSM As Byte
                Dim strCompaniesList As Object = Nothing
                ' CM_Reason is a bit mask. 1 means the common MIS is busy, 2 means the static MIS
                ' is busy, and 3 means both. It picks the database names shown in the busy
                ' message.
                CM_Reason = 0
                ' With bit 0 of DatabaseType clear, the grid is saved first. The shared databases
                ' are refreshed only when isTempDP is 0.
                If ((DatabaseType And 1) <> 1) Then
                    MIS_UpdateFromGrdToDB(False, Nothing, Nothing, False)
                    If isTempDP = 0 Then  'on server side
                        'Verification for last update from TCS was sucessful or not
                        '2014/02/28 modified for GST related changes
                        '2014/02/28 added chk for ISCommonMISBusy
                        '2014/03/03 instad of chk for CanBeUpdatedCM and CanBeUpdatedSM each time, we need to chk for respective 
                        '           updation we are going to perform

                        ' also added chk for is_commonmisbusy within UpdateDatapath procedure
                        '2014/03/05 added lib.BeforeDB modified chk for if database is busy beetween clicks on Up btn and menitem
                        'now from middle of up_msfg proc we can not go into another updation of any commonmisBusy and staticMisBusy chk. we need to pass refvar when prev chk is updated inproc of 1 part not earlier
                        If Not (ISCommonMISBusy(data_folder_path)) Then 'DP code is added to work even client DP and server DP are different No.
                            UpdateDatapathMisData(True, False)
                            SetMisConnection()
                            CanBeUpdatedCM = CommonMIS_CanBe_Updated(ConCommonMIS)
                            ' A status of 2 triggers a refresh: the connection is closed so the
                            ' local file is not held open, the copy in the data path's otherdata
                            ' folder overwrites it, and the connection is reopened on the new
                            ' file.
                            If CanBeUpdatedCM = 2 Then
                                ConCommonMIS.Close()
                                CopyFileNew(data_folder_path & "\otherdata\" & MISMDBname, Miscdb_Folder_Path & "\" & MISMDBname, True, "mnuRecentList_Click", 5)
                                'following chks are added bec only in that place sm and cm opening time path is defined so if that clrd then u can not know for which db this needed to be openeed
                                OpenMdbConnection(ConCommonMIS, Miscdb_Folder_Path & "\" & MISMDBname, , , False)
                            Else

                            End If
                        Else
                            CM_Reason = 1
                        End If
                        If Not (ISCommonMISBusy(data_folder_path, True)) Then
                            UpdateDatapathMisData(False, True)
                            ' Same refresh sequence as for the common MIS, here for StaticMIS.mdb,
                            ' with its own busy check.
                            CanBeUpdatedSM = CommonMIS_CanBe_Updated(ConStaticMIS, , True)
                            If CanBeUpdatedSM = 2 Then
                                ConStaticMIS.Close()
                                CopyFileNew(data_folder_path & "\otherdata\StaticMIS.mdb", Miscdb_Folder_Path & "\StaticMIS.mdb", True, "mnuRecentList_Click", 5)
                                OpenMdbConnection(ConStaticMIS, Miscdb_Folder_Path & "\StaticMIS.mdb")
                            Else

                            End If
                        Else
                            CM_Reason = CM_Reason + 2
                        End If
                        ' Example: common busy and static free gives CM_Reason 1, so the message
                        ' names CommonMIS.mdb alone. Both busy gives 3 and names both files.
                        If CM_Reason <> 0 Then
                            If CM_Reason = 1 Then strCompaniesList = "CommonMIS.mdb"
                            If CM_Reason = 2 Then strCompaniesList = "StaticMIS.mdb"
                            If CM_Reason = 3 Then strCompaniesList = " CommonMIS.mdb" & " & " & "StaticMIS.mdb"
                            If Not (AvoidMsg) Then
                                MsgWelrezo("2598", "MIS", strCompaniesList)
                            End If
                        Else
                            ' This point is reached only when neither database was busy, so both
                            ' statuses are set. The four messages cover which of the two were
                            ' actually refreshed.
                            If CanBeUpdatedCM = 2 Then
                                If CanBeUpdatedSM = 2 Then
                                    If Not (AvoidMsg) Then
                                        MsgWelrezo("1806")
                                    End If
                                Else
                                    If Not (AvoidMsg) Then MsgWelrezo("2595")
                                End If
                            Else
                                If CanBeUpdatedSM = 2 Then
                                    If Not (AvoidMsg) Then MsgWelrezo("2596")
                                Else
                                    If Not (AvoidMsg) Then MsgWelrezo("1831")
                                End If
                            End If
                        End If

                    Else
                        If Not (AvoidMsg) Then MsgWelrezo(1826)
                    End If
                Else
                    ' When bit 0 of DatabaseType is set, only the grid-to-database save happens.
                    ' It needs an open file and at least one grid row.
                    If Not (curfile = "") And Not (MDIItax.msfgMISData.Rows = 0) Then
                        MIS_UpdateFromGrdToDB(False, Nothing, Nothing, False) ' here actually upate happens from grid to data base. write code in that function for mis data

                        If Not (AvoidMsg) Then MsgWelrezo(1832)
                    Else
                        If Not (AvoidMsg) Then MsgWelrezo(1827)
                    End If
                End If

            Case "MISDATA"

                ' An unregistered copy stops here with a message, whatever AvoidMsg says.
                If UnRegister = True Then
                    MsgWelrezo(250)
                    Exit Sub
                End If

                If GST_Software = 1 Then

                    ' If the FBT form is active, its exit handler is called. If that form is still
                    ' active afterwards, the rebuild is abandoned.
                    If UCase(Trim(CurActiveForm)) = "FRMFBT" Then
                        If frmfbt.msfg_fbt.Visible = True Then
                            frmfbt.Picexit_Click(Nothing, New System.EventArgs())
                        End If

                        frmfbt.Picexit_Click(Nothing, New System.EventArgs())
                        If UCase(Trim(CurActiveForm)) = "FRMFBT" Then
                            Exit Sub
                        End If
                    End If

                End If

                If CanEditInserverCopy("RECREATEMIS") Then
                    ' recreateMISFast is held at 2 only for the restore call and reset to 0
                    ' afterwards. A marker is appended to proc_stack before the call.
                    recreateMISFast = 2
                    proc_stack = proc_stack & ">ak"
                    mnurestoremis_Click()
                    recreateMISFast = 0
                End If
        End Select
        fso = Nothing

        Exit Sub
Err_:
        msglog(Err.Description & Space(10) & "mnuRecentList_Click")
    End Sub
    ''' <summary>
    ''' For assessment years after 2016, the work is handed to ChkandCallProcessIndexes. Earlier
    ''' years read row 11, column 10 of msfg1 and run its formulas only when the cell is neither
    ''' blank nor "-". formtogrid first pushes the current form values into the grid, so the
    ''' formulas see them.
    ''' </summary>
    Public Sub SeniorCitizendAutoclick__Formulaprocess()
        On Error GoTo Err_
        Dim valarriv As String

        If ay_First_part > 2016 Then
            ChkandCallProcessIndexes("SENIORCITIZEN")
            Exit Sub
        End If

        valarriv = Trim(msfg1.get_TextMatrix(11, 10))

        If Not (valarriv = "") And Not (valarriv = "-") Then
            formtogrid(Me, msfg1, -1)

            CALL_processIndexes(valarriv, msfg1)

        End If

        Exit Sub
Err_:
        msglog(Err.Description & Space(10) & "SeniorCitizendAutoclick__Formulaprocess")
    End Sub
    ''' <summary>
    ''' Builds a "#key$value|" argument string for the repair helper. Example: data path D:\Data
    ''' with no alternate path gives "#DataPath$D:\Data|", and the .NET version entry is then
    ''' appended.
    ''' </summary>
    Private Sub ChkandCallSystemOTP()
        On Error GoTo Err_
        Dim fso As New Scripting.FileSystemObject
        Dim XMLFolder As String
        Dim getnetworksp As String
        Dim StrAnotherDP As String
        Dim strOTP As String
        Dim DOTNETVERSION As String

        DOTNETVERSION = ""

        ' The alternate path is the local form of a network data path, or the UNC form of a local
        ' one.
        getnetworksp = isNetworkfold(data_folder_path)
        If getnetworksp = "NETWORK" Then
            StrAnotherDP = GetLocalPath(data_folder_path, 0)
        Else
            StrAnotherDP = CStr(CommonObj.GetGivenPathUNCname_InDll(data_folder_path))
        End If

        If Trim(StrAnotherDP) = "" Then
            strOTP = "#DataPath$" & data_folder_path & "|"
        Else
            strOTP = "#DataPath$" & data_folder_path & "|#AnotherDP$" & StrAnotherDP & "|"
        End If


        DOTNETVERSION = Getdotnetversion()
        strOTP = strOTP & "#DOTNETVER_SARAL$" & DOTNETVERSION & "|"
        Dim DeletedOtpXml As Boolean = False
        ' Counts the days between the stored daily date (01-JAN-1901 if none is stored) and today.
        ' Any nonzero difference is treated as True, so the helper runs whenever the stored date
        ' is not today.
        If DateDiff(DateInterval.Day, CDate(datevalidity(CStr(Getsetting_Value("TelvaNix", "SysOTP", "Daily", "01-JAN-1901")), 0, 0)), CDate(VB6.Format(Today, "dd-MMM-yyyy"))) Then
            CheckAndShell(curdir1 & "\AutoRepair.exe", "#`AR`OTP$" & batchno & "|" & strOTP)
            ' The filed-report notices appear only in the daily branch, and only when GST_Software
            ' is not 1, the installation is not new, OneTimeProc_saral is not 1 and BigFirmLic is
            ' 0.
            If (GST_Software <> 1) Then
                If NewinstallationCheck(1) = False Then
                    If OneTimeProc_saral <> 1 Then
                        If BigFirmLic = 0 Then
                            CheckAndShowEfiledReport()
                            CheckAndShow3CDEfiledReport()
                        End If
                    End If
                End If
            End If
            DeletedOtpXml = True
        Else
            ' On a day when the date matches, the helper still runs if the stored batch number
            ' differs from batchno.
            If batchno <> Trim(GetSetting("TelvaNix", "SysOTP", "Batch_Num")) Then
                CheckAndShell(curdir1 & "\AutoRepair.exe", "#`AR`OTP$" & batchno & "|" & strOTP)
                DeletedOtpXml = True
            End If
        End If
        If DeletedOtpXml = True Then
            ' GetSpecialFolder(2) is the temporary folder. Its XML_ZIP subfolder is removed after
            ' any helper launch.
            XMLFolder = fso.GetSpecialFolder(2).Path & "\XML_ZIP"
            If fso.FolderExists(XMLFolder) Then
                deleteFolderNew(XMLFolder, "ChkandCallSystemOTP")
            End If
        End If
        fso = Nothing
        Exit Sub
Err_:
        msglog(Err.Description & Space(10) & "ChkandCallSystemOTP")
    End Sub

    ''' <summary>
    ''' Returns True only after the sheet is shown and the export log is updated. A blank user ID, a
    ''' blank password or an error leaves the default False. The "not found" message is suppressed
    ''' when for_exportanddelete is set.
    ''' </summary>
    Public Function PassworExportToXl(Optional ByVal for_exportanddelete As Boolean = False) As Boolean
        On Error GoTo Err_
        Dim ApplObj As Object
        Dim Assname As String
        Dim PanNo, DateOfBirth As String
        Dim Pass As String
        PanNo = ""
        DateOfBirth = ""
        ' The user ID is text field 6, upper-cased with all spaces removed.
        Assname = Trim(UCase(Replace(Me.txtname(6).Text, " ", "")))

        If Trim(Assname) = "" Then
            If for_exportanddelete = False Then
                MsgWelrezo(1086)
            End If
            Exit Function
        End If

        Pass = GetlatestLoginPW(Assname, PanNo, AsDOB:=DateOfBirth, for_exportanddelete:=for_exportanddelete)

        ' If the lookup leaves the PAN empty, text field 0 is used instead.
        If PanNo = "" Then PanNo = Me.txtname(0).Text
        If Trim(Pass) = "" Then
            If for_exportanddelete = False Then
                MsgWelrezo(1086)
            End If
            Exit Function
        End If

        CreateExcelappObject(ApplObj)
        ApplObj.Workbooks.add()
        Dim ApplWbObj, ApplWsObj As Object
        ApplWbObj = ApplObj.Workbooks(1)
        ApplWsObj = ApplWbObj.Worksheets(1)

        ' Builds four label/value rows, with column widths 15 and 18 for the label and value
        ' columns.
        ApplWsObj.Cells(1, 1).columnwidth = 15
        ApplWsObj.Cells(1, 2).columnwidth = 18

        ApplWsObj.Cells(1, 1).value = "Assessee Name"
        ApplWsObj.Cells(1, 1).Font.Bold = True

        ApplWsObj.Cells(1, 2).value = PanNo

        ApplWsObj.Cells(2, 1).value = "User ID"
        ApplWsObj.Cells(2, 1).Font.Bold = True

        ApplWsObj.Cells(2, 2).value = Assname

        ApplWsObj.Cells(3, 1).value = "Password"
        ApplWsObj.Cells(3, 1).Font.Bold = True

        ' The leading apostrophe makes the spreadsheet keep the password as literal text, so
        ' numeric-looking passwords are not reformatted.
        ApplWsObj.Cells(3, 2).value = "'" & Pass

        'CQ12942
        ApplWsObj.Cells(4, 1).value = "Date Of Birth"
        ApplWsObj.Cells(4, 1).Font.Bold = True

        ApplWsObj.Cells(4, 2).value = DateOfBirth


        ' The application is shown and its references released without closing it, so the workbook
        ' stays open for the user.
        ApplObj.Visible = True

        ApplObj = Nothing
        ApplWbObj = Nothing
        ApplWsObj = Nothing

        ' The export is logged only after the sheet is displayed. An earlier error jumps to the
        ' handler and skips the log.
        UpdatePW_Export_Log()

        Return True

Err_:
        msglog(Err.Description & Space(10) & "PassworExportToXl")
    End Function

End Class
