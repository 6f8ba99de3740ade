' Gathers main-form handlers that show the login dialog, route online menu items by their Tag and
' pick which stored section string to run when a grid field changes. ChkandCallProcessIndexes
' reads that string from a fixed cell of msfg1, may sync the form into the grid first, evaluates a
' bracketed formula, and hands the result to CALL_processIndexes. openSqlConnection opens an ADODB
' connection and retries on failure. convertAccToSqlForGST and ChkAndOpenSqlDbConnection build on
' it to copy Access MIS data into SQL connections and to rename a database and reconnect. The
' shared impcon flag is set before the modal login dialog opens and reset to 0 after it closes.
#If Not CASE_RTN Then
Imports System.ServiceModel
#If Not MUVAT_64 Then
#If Not CASE_ERI_EXE Then
Imports Microsoft.Office
Imports CommonUpdate.ServiceReferenceUP
#End If
#Else
Imports Microsoft.Office.Interop
#End If
#End If
Partial Friend Class frmmain
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' impcon carries the caller's flag only while the modal dialog is open and is set back to 0
    ''' once it closes.
    ''' </summary>
    Private Sub CA_LoginToIncomeTax(ByVal impcon_flag As Integer)
        On Error GoTo ErrHandler

        impcon = impcon_flag
        frmblankforms.ShowDialog()

        ' The dialog is disposed only when it is no longer loaded after ShowDialog returns.
        If IsFormLoaded("frmblankforms", "") = False Then
            Disposeforms(frmblankforms)
        End If

        ' The ">al" marker is appended to proc_stack before the post-close processing runs.
        proc_stack = proc_stack & ">al"
        after_blankform_close_process()
        impcon = 0
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "CA_LoginToIncomeTax", False, True)
    End Sub

    ''' <summary>
    ''' Same sequence as CA_LoginToIncomeTax, but with no proc_stack marker and no post-close
    ''' processing.
    ''' </summary>
    Private Sub GSTShowLoginWindow(ByVal impcon_flag As Integer)
        On Error GoTo ErrHandler

        impcon = impcon_flag
        frmblankforms.ShowDialog()

        If IsFormLoaded("frmblankforms", "") = False Then
            Disposeforms(frmblankforms)
        End If

        impcon = 0
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "GSTShowLoginWindow", False, True)
    End Sub

    Public Sub mnucpy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnucpy.Click

        On Error GoTo ErrHandler
        ' Only records which item was chosen, by storing its Name in mnuOther.Tag; nothing is
        ' copied or pasted here.
        mnuOther.Tag = mnucpy.Name
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "mnucpy_Click", False, True)
    End Sub

    Public Sub mnupst_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnupst.Click

        On Error GoTo ErrHandler
        mnuOther.Tag = mnupst.Name
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "mnupst_Click", False, True)
    End Sub

    Private Sub Show_Assessee_IT_Help()

        On Error GoTo ErrHandler
        ' In full mode, help comes from the IT_Help global constant; otherwise the HELPTOPIC help
        ' event is raised.
        If fullmode Then
            Show_help(Me, "", "", "", GetGlobalConstantValue("IT_Help", ""))
        Else
            mnuHelpArray_Click_event("HELPTOPIC")
        End If
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "Show_Assessee_IT_Help", False, True)
    End Sub

    Private Function GetShCodeName_GivenSrvcNum(ByRef SrvcNum As Integer) As String

        On Error GoTo ErrHandler
        ' The sheet name is the trimmed STCodeSheetName constant with the number appended, e.g.
        ' "ST" and 3 give "ST3". If an error occurs, the function returns Nothing.
        GetShCodeName_GivenSrvcNum = Trim(GetGlobalConstantValue("STCodeSheetName", "")) & CStr(SrvcNum)
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "GetShCodeName_GivenSrvcNum", False, True)
    End Function


    Public Sub ChkandCallProcessIndexes(ByRef Input_Name As String, Optional ByRef RequiredFormtogrid As Boolean = True, Optional ByRef sChkBoxIndex As String = "", Optional ByRef avoid_formtogrid As Boolean = False)
        On Error GoTo ErrHandler
        Dim divided() As String, last_index As Integer, i As Integer
        Dim RequiredFormtogridss As Boolean, Name_Sect As String, ExtractedArr As String, FlowSect As String

        Name_Sect = ""
        ExtractedArr = ""
        ' Each Input_Name maps to one fixed msfg1 cell that holds the section string to run. An
        ' empty cell, a "-" cell or an unlisted name runs nothing.
        Select Case UCase(Input_Name)
            Case "BACKFROMITR"
                Name_Sect = Trim(msfg1.get_TextMatrix(16, 13))
            Case "BACKFROM3CD"
                Name_Sect = Trim(msfg1.get_TextMatrix(11, 13))
            Case "DOB"
                ' For these personal fields, when the assessment year's first part is above 2017
                ' and the caller has not set avoid_formtogrid, the form is copied into the grid
                ' before the sections run.
                If ay_First_part > 2017 And avoid_formtogrid = False Then
                    RequiredFormtogridss = True
                End If
                Name_Sect = Trim(msfg1.get_TextMatrix(10, 10))
            Case "FILING_DATE"
                If ay_First_part > 2017 And avoid_formtogrid = False Then
                    RequiredFormtogridss = True
                End If
                Name_Sect = Trim(msfg1.get_TextMatrix(10, 11))
            Case "DUE_DATE"
                If ay_First_part > 2017 And avoid_formtogrid = False Then
                    RequiredFormtogridss = True
                End If
                Name_Sect = Trim(msfg1.get_TextMatrix(10, 12))
            Case "GENDER"
                If ay_First_part > 2017 And avoid_formtogrid = False Then
                    RequiredFormtogridss = True
                End If
                Name_Sect = Trim(msfg1.get_TextMatrix(10, 13))
            Case "CHECKBOXFLOW"
                ' Cell (16,20) holds comma-separated entries between "%%F%%" markers. Only the
                ' entries that begin with sChkBoxIndex are kept.
                FlowSect = Trim(msfg1.get_TextMatrix(16, 20))
                'Pass sChkBoxIndex= "2.4"

                If sChkBoxIndex <> "" And FlowSect <> "" And FlowSect <> "-" Then
                    ' sChkBoxIndex is ByRef, so the caller's variable is changed too, e.g. "2%4"
                    ' becomes "2.4".
                    sChkBoxIndex = Replace(sChkBoxIndex, "%", ".")
                    ' Trace: "%%F%%2.4a,2.5,2.4b%%F%%" becomes "2.4a,2.5,2.4b%%F%%" here and
                    ' "2.4a,2.5,2.4b" on the next line.
                    FlowSect = Mid(FlowSect, InStr(1, FlowSect, "%%F%%", vbTextCompare) + Len("%%F%%"))
                    FlowSect = Mid(FlowSect, 1, InStr(1, FlowSect, "%%F%%", vbTextCompare) - 1)
                    divided = Split(FlowSect, ",")

                    ' Split of an empty string still returns one element, so last_index -1 makes
                    ' the loop run zero times.
                    If FlowSect = "" Then
                        last_index = -1
                    Else
                        last_index = UBound(divided)
                    End If

                    For i = LBound(divided) To last_index
                        ' This is a case-insensitive prefix test. With "2.4", the entries "2.4a"
                        ' and "2.4b" are kept and "2.5" is dropped, giving "%%F%%2.4a,2.4b%%F%%"
                        ' after re-wrapping.
                        If InStr(1, Trim(divided(i)), Trim(sChkBoxIndex), vbTextCompare) = 1 Then
                            ExtractedArr = ExtractedArr & divided(i) & ","
                        End If
                    Next
                    ' When no entry matches, Name_Sect stays empty and nothing is processed.
                    If ExtractedArr <> "" Then
                        ExtractedArr = Mid(ExtractedArr, 1, Len(ExtractedArr) - 1)
                        ExtractedArr = "%%F%%" & ExtractedArr & "%%F%%"
                        Name_Sect = ExtractedArr
                    End If
                    divided = Nothing
                End If
            Case "ERETUPLOAD"
                Name_Sect = Trim(msfg1.get_TextMatrix(17, 13))
            Case "FINALIZEFILE"
                Name_Sect = Trim(msfg1.get_TextMatrix(18, 13))
            Case "RESSTATUS"
                ' Residential status and senior-citizen changes use a lower threshold, forcing the
                ' form-to-grid copy from the first part above 2016.
                If ay_First_part > 2016 And avoid_formtogrid = False Then
                    RequiredFormtogridss = True
                End If
                Name_Sect = Trim(msfg1.get_TextMatrix(10, 15))
            Case "SENIORCITIZEN"
                If ay_First_part > 2016 And avoid_formtogrid = False Then
                    RequiredFormtogridss = True
                End If
                Name_Sect = Trim(msfg1.get_TextMatrix(11, 10))
            Case "FORM_3CD_UPLOAD"
                Name_Sect = Trim(msfg1.get_TextMatrix(16, 12))
            Case "STATE"
                Name_Sect = Trim(msfg1.get_TextMatrix(16, 21))
        End Select

        If Name_Sect <> "" And Name_Sect <> "-" Then
            ' The form is copied into msfg1 before the sections run, so they read the values just
            ' entered.
            If RequiredFormtogridss Then
                formtogrid(Me, msfg1, -1, -1)
            End If

            ' A leading "[" marks a formula. frow is saved, set to 0 while the formula is
            ' evaluated, and restored so the caller's frow is unchanged.
            If InStr(1, Name_Sect, "[") = 1 Then
                Dim vframe As Integer
                vframe = frow
                frow = 0
                Name_Sect = get_result_from_formula(msfg1, Name_Sect)
                frow = vframe
            End If

            CALL_processIndexes(Name_Sect, msfg1, False)
        End If

        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "ChkandCallProcessIndexes", False, True)
    End Sub


    Public Sub mnuOnlineArray26AS_Click(ByRef Index As Integer)
        On Error GoTo ErrHandler
        ' The menu item's Tag, upper-cased, is used as the key for the help-array event.
        mnuHelpArray_Click_event(UCase(MDIItax.mnuOnlineArray26AS(Index).Tag))
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "mnuOnlineArray26AS_Click", False, True)
    End Sub

    Public Sub mnuOnlineArrayAis_Click(ByRef Index As Integer)
        On Error GoTo ErrHandler
        mnuHelpArray_Click_event(UCase(MDIItax.mnuOnlineArrayAis(Index).Tag))
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "mnuOnlineArrayAis_Click", False, True)
    End Sub

    Public Sub mnuOnlineArray_download_XML_PDF_Click(ByRef Index As Integer)
        On Error GoTo ErrHandler
        ' The Tag selects PDF or XML download; any other Tag does nothing.
        Select Case UCase(MDIItax.mnuOnlineArray_download_XML_PDF(Index).Tag)
            Case "PDF"
                If itr_xml_pdf_download_chrome("PDF", "", False) = True Then
                    Exit Sub
                End If
            Case "XML"
                itr_xml_pdf_download_chrome("XML", "", False)
                Exit Sub
        End Select
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "mnuOnlineArray_download_XML_PDF_Click", False, True)
    End Sub

    ''' <summary>
    ''' Returns True only after Open succeeds; on final failure it returns the default False. The
    ''' caller's connection variable is replaced with a new object on every call.
    ''' </summary>
    Public Function openSqlConnection(ByRef connectingstr As String, ByRef connection As ADODB.Connection, Optional ByRef ProcName As String = "", Optional ByRef avoidRetry As Boolean = False) As Boolean

        On Error GoTo ErrHandler
        Dim fso As New Scripting.FileSystemObject
        Dim sqlconnstr As String
        Dim RetryCount As Byte
        Dim pcname1 As String
        Dim FolderName As String, arg As String

        connection = New ADODB.Connection
        connection.ConnectionString = connectingstr
        connection.Open()
        openSqlConnection = True
        fso = Nothing
        Exit Function
ErrHandler:
        ' Each failed attempt is logged with the current retry count and the calling procedure's
        ' name.
        msglog(Err.Description & Space(10) & "RetryCount: " & RetryCount & Space(10) _
            & "avoidRetry: " & avoidRetry & Space(10) & "Called ProcName: " & ProcName & Space(10) & "openSqlConnection", False, True)
        ' If the diagnostic executable exists, it is launched on every failure. It receives
        ' "|"-separated "#Key$value" pairs; UserData is the last folder of CurUserAPPpath, e.g.
        ' "C:\Data\App" gives "App".
        If fso.FileExists(curdir1 & "\miscdb\SqlConnectionChk.exe") = True Then
            pcname1 = pcname()
            FolderName = Mid(CurUserAPPpath, InStrRev(CurUserAPPpath, "\") + 1)
            arg = "#PC_Name$" & pcname1 & "|" & "#UserData$" & FolderName & "|" & "#RetryCount$" & RetryCount & "|" & "#CallingProcedure$" & ProcName & "|"
            CheckAndShell(curdir1 & "\miscdb\SqlConnectionChk.exe", arg, False, AppWinStyle.NormalFocus, -1, "")
        End If

        ' Resume re-runs the statement that failed, and RetryCount survives the jump. Failures at
        ' counts 0 and 1 retry after a 3-second wait, so there are at most three attempts, or one
        ' when avoidRetry is True.
        If avoidRetry = False Then
            If RetryCount < 2 Then
                RetryCount = RetryCount + 1
                Sleep(3000)
                Resume
            End If
        End If
    End Function

    Public Sub Form3CDToolBarImageLoad()
        On Error GoTo ErrHandler
        If GST_Software = 1 Then
            ' GST builds always hide the tax-audit data-entry menu.
            mnuformlineITR(menu_index(mnuformlineITR, "TAXAUDITDATAENTRY")).Visible = False
        Else
            ' A trimmed, case-insensitive "YES" for ITRwithout3CD switches the 3CD toolbar icon to
            ' OI.ico and shows the tax-audit menu; any other value restores 3cd.ico and hides it.
            If UCase(Trim(GetCurSetting(MsfgInter(0), "ITRwithout3CD", 0, False, "", False))) = "YES" Then
                Toolbar(4).Items(toolbar_index(Toolbar(4), "3CD")).Image = ImageFromFile(curdir1 & "\Icons\OI.ico")
                mnuformlineITR(menu_index(mnuformlineITR, "TAXAUDITDATAENTRY")).Visible = True
            Else
                Toolbar(4).Items(toolbar_index(Toolbar(4), "3CD")).Image = ImageFromFile(curdir1 & "\Icons\3cd.ico")
                mnuformlineITR(menu_index(mnuformlineITR, "TAXAUDITDATAENTRY")).Visible = False
            End If
        End If

        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "Form3CDToolBarImageLoad", False, True)
    End Sub

    Public Sub Form3CDToolBarMenuClick()
        On Error GoTo ErrHandler

        ' ref_table_name is cleared before Form3CD is entered.
        ref_table_name = ""

        EnterITRForms("Form3CD", False, True, False)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "Form3CDToolBarMenuClick", False, True)
    End Sub

    Public Sub convertAccToSqlForGST(ByVal ibatch As String)
        On Error GoTo ErrHandler
        Dim sqlconnstr As String
        Dim NewMisDb As ADODB.Connection
        Dim MISSERVICECODEDir_dbP_mis As ADODB.Connection
        Dim dorunMis As Boolean, GstMisCreateYesNo As String

        GstMisCreateYesNo = ""
        ' In the one-time process, only a batch whose Val is 1 to 848 runs; a non-numeric batch
        ' gives 0 and is skipped. Otherwise the GSTMISCREATE server setting must be "YES".
        If DP_onetimeproc = 1 Then
            If Val(ibatch) > 0 And Val(ibatch) < 849 Then
                dorunMis = True
            End If
        Else
            Call GetCompInfoFromGrid(MDIItax.Msfg_ServerSetting, "GSTMISCREATE", GstMisCreateYesNo, "", Nothing)
            If GstMisCreateYesNo = "YES" Then
                dorunMis = True
            End If
        End If

        If dorunMis Then
            ' If creating the SQL database fails, GSTMISCREATE is saved as "YES", so a later call
            ' on the settings path tries again.
            If createSQL_db() = False Then
                Call SaveCompInfoToGrid(MDIItax.Msfg_ServerSetting, "GSTMISCREATE", "YES", "", Nothing, False, False, False)
                Exit Sub
            End If
            ' The flag is cleared only after creation succeeds, and only when it had been "YES".
            If GstMisCreateYesNo = "YES" Then
                Call SaveCompInfoToGrid(MDIItax.Msfg_ServerSetting, "GSTMISCREATE", "", "", Nothing, False, False, False)
            End If
            sqlconnstr = GetSQLConstrFrmSettingValues("", False, Nothing, False)
            ' The connection result is not checked, so the copy steps below still run.
            Call openSqlConnection(sqlconnstr, ConCommonMIS, "convertAccToSqlForGST", False)

            NewMisDb = New ADODB.Connection
            Call OpenDBConnection_Common(NewMisDb, data_folder_path & "\otherdata\" & MISMDBname, True, False, -1, True, 0, False, False, "convertAccToSqlForGST")
            ' The MIS Access file is copied into ConCommonMIS, then StaticMIS.mdb into
            ' ConStaticMIS; both temporary Access connections are closed afterwards.
            MISDataUpdate_FromDifferentDB(2, 1, NewMisDb, ConCommonMIS, data_folder_path & "\OtherData\" & MISMDBname, "")

            MISSERVICECODEDir_dbP_mis = New ADODB.Connection
            Call OpenDBConnection_Common(MISSERVICECODEDir_dbP_mis, data_folder_path & "\otherdata\" & "StaticMIS.mdb", True, False, -1, True, 0, False, False, "convertAccToSqlForGST")
            MISDataUpdate_FromDifferentDB(2, 1, MISSERVICECODEDir_dbP_mis, ConStaticMIS, data_folder_path & "\OtherData\" & "StaticMIS.mdb", "")
            close_adodbconnection_common(MISSERVICECODEDir_dbP_mis, True)
            close_adodbconnection_common(NewMisDb, True)
        Else
            Exit Sub
        End If
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "convertAccToSqlForGST", False, True)
        close_adodbconnection_common(MISSERVICECODEDir_dbP_mis, True)
        close_adodbconnection_common(NewMisDb, True)
    End Sub

    Public Sub ChkAndOpenSqlDbConnection(ByVal connectingstr As String, ByRef connection As ADODB.Connection, ByRef ForRecreation As Boolean, ByRef dbname As String, ByRef renameDbNm As String, ByRef CallingProc As String)
        On Error GoTo ErrHandler
        Dim fso As New Scripting.FileSystemObject
        Dim sqlconnstr As String
        Dim Retry As Boolean, error_occ As Boolean, query As String

        ' Retry is read only when ForRecreation is set. When it comes back True, a message is
        ' shown and no connection is attempted.
        If ForRecreation Then Call CheckOrRead_SQlRenametext(0, Retry)
        If Retry Then
            Call MsgWelrezo("1145", "", "", "")  'Retry to clear the Sql DB
        Else
            ' The code first connects to dbname, renames that database to renameDbNm, then reopens
            ' connection with connectingstr.
            sqlconnstr = GetConStr(dbname)
            If openSqlConnection(sqlconnstr, connection, CallingProc & " -> ChkAndOpenSqlDbConnection", False) Then
                ' Any "]" is doubled so a name stays inside its bracket quotes, e.g. "a]b" becomes
                ' [a]]b].
                query = "ALTER DATABASE [" & Replace(dbname, "]", "]]") & "] MODIFY NAME = [" & Replace(renameDbNm, "]", "]]") & "]"
                If Sqlretry(query, connection, CallingProc, Nothing, 5) Then
                    connection.Close()
                    ' The result of this reopen is not checked. error_occ covers only a failed
                    ' first open or a failed rename.
                    Call openSqlConnection(connectingstr, connection, CallingProc & " -> ChkAndOpenSqlDbConnection", False)
                Else
                    connection.Close()
                    error_occ = True
                End If
            Else
                error_occ = True
            End If
            If error_occ Then
                ' The failure message number depends on whether this is the GST build.
                If GST_Software = 1 Then
                    Call MsgWelrezo("1705", "", "", "")
                Else
                    Call MsgWelrezo("1147", "", "", "")
                End If
            End If
        End If
        fso = Nothing
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "ChkAndOpenSqlDbConnection", False, True)
    End Sub
End Class
