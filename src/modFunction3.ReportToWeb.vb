' Collects error-report material for the report-to-web feature and checks payment status online.
' FilePathTaxErrorReporToweb loads a list of error IDs into a temporary grid, renames each
' matching error text file under the data folder's OtherData directory to a _Report name, and
' returns those paths joined by pipes. BigFirm_ReportToWeb builds an encrypted report URL plus
' error-log and data-path details as tagged text, writes it to UserReport.txt and launches
' ReportToWeb.exe with that file's path. return_part_value tells which side of a slash-separated
' pair matches a form name. CheckPaystatus asks a SOAP web service for the pay status of the
' current key.
Option Strict Off
Option Explicit On

Imports System.ServiceModel
Imports Microsoft.Win32
Imports System.IO
Imports Scripting
Partial Module modFunction3

    Public Function FilePathTaxErrorReporToweb(ByVal reqd_data_folder_path As String) As String
        ' Desc: when click view button in report to web form, its path of error report txt file
        On Error GoTo ErrHandler

        ' Each found path is added with a leading "|", so two files give
        ' "|a_Report.txt|b_Report.txt" and no files give "".
        Dim arrReqFiles As String

        Dim FilterReq As Integer
        Dim ReqFileName As String
        Dim TaxErrReportFilePath As String
        Dim fs1 As Scripting.FileSystemObject
        Dim rowno As Integer

        Dim PArr() As String
        fs1 = New Scripting.FileSystemObject

        Dim tmpvar1 As String

        arrReqFiles = ""

        ' A fresh grid instance is loaded at the next index to parse the ID list, so other grids
        ' are untouched. It is unloaded on both the normal path and the error path.
        Dim gridIndex As Integer = frmmain.MsfgInter.UBound + 1
        frmmain.MsfgInter.Load(gridIndex)

        frmmain.MsfgInter(gridIndex).Name = getArrayGridname(frmmain.MsfgInter(gridIndex).Name, gridIndex)
        frmmain.MsfgInter(gridIndex).Rows = 0
        frmmain.MsfgInter(gridIndex).Cols = 0

        ' The ID list is read from the program folder, not the data folder. If the list is absent,
        ' the result is an empty string.
        ReqFileName = filemodule.curdir1 & "\miscdb\ReportWebErrFileCount.txt"
        If (fs1.FileExists(ReqFileName)) Then
            FileReadWrite(ReqFileName, True, 25, "", "RA", PArr, "", frmmain.MsfgInter(gridIndex), "", "", False, False, "FilePathTaxErrorReporToweb", False, Nothing)
            ' Row 0 holds the column headers that getcolnum searches for Error_ID, so more than
            ' one row means at least one ID.
            If (frmmain.MsfgInter(gridIndex).Rows > 1) Then
                FilterReq = getcolnum("Error_ID", frmmain.MsfgInter(gridIndex), 0, "", False)
                For rowno = 1 To frmmain.MsfgInter(gridIndex).Rows - 1
                    ' For example, ID E12 is looked for as <data>\OtherData\E12.txt.
                    TaxErrReportFilePath = reqd_data_folder_path & "\OtherData\" & frmmain.MsfgInter(gridIndex).get_TextMatrix(rowno, FilterReq) & ".txt"
                    ' An old _Report copy is deleted first so the rename has a free target name.
                    ' The renamed file is then added to the result.
                    If (fs1.FileExists(TaxErrReportFilePath)) Then
                        tmpvar1 = reqd_data_folder_path & "\OtherData\" & frmmain.MsfgInter(gridIndex).get_TextMatrix(rowno, FilterReq) & "_Report.txt"
                        If fs1.FileExists(tmpvar1) Then
                            DeleteFileNew(tmpvar1, "FilePathTaxErrorReporToweb", "")
                        End If
                        RenameFile(TaxErrReportFilePath, tmpvar1, "FilePathTaxErrorReporToweb", 2)
                        arrReqFiles = arrReqFiles & "|" & tmpvar1
                    Else
                        ' Without the plain ID file, an _ReportToWeb marker file means an existing
                        ' _Report_Excel.txt is reported instead. The marker is deleted whether or
                        ' not the Excel file exists.
                        If (fs1.FileExists(reqd_data_folder_path & "\OtherData\" & frmmain.MsfgInter(gridIndex).get_TextMatrix(rowno, FilterReq) & "_ReportToWeb.txt")) Then
                            tmpvar1 = reqd_data_folder_path & "\OtherData\" & frmmain.MsfgInter(gridIndex).get_TextMatrix(rowno, FilterReq) & "_Report_Excel.txt"
                            If fs1.FileExists(tmpvar1) Then
                                arrReqFiles = arrReqFiles & "|" & tmpvar1
                            End If
                            DeleteFileNew(reqd_data_folder_path & "\OtherData\" & frmmain.MsfgInter(gridIndex).get_TextMatrix(rowno, FilterReq) & "_ReportToWeb.txt", "FilePathTaxErrorReporToweb", "")
                        End If
                    End If
                Next

                ' FormulaBlankDupPAN gets the same delete-rename-add treatment once per call, but
                ' only when the list had data rows.
                If fs1.FileExists(reqd_data_folder_path & "\OtherData\FormulaBlankDupPAN.txt") = True Then
                    If fs1.FileExists(reqd_data_folder_path & "\OtherData\FormulaBlankDupPAN_Report.txt") Then
                        DeleteFileNew(reqd_data_folder_path & "\OtherData\FormulaBlankDupPAN_Report.txt", "FilePathTaxErrorReporToweb", "")
                    End If
                    RenameFile(reqd_data_folder_path & "\OtherData\FormulaBlankDupPAN.txt", reqd_data_folder_path & "\OtherData\FormulaBlankDupPAN_Report.txt", "FilePathTaxErrorReporToweb", 2)
                    arrReqFiles = arrReqFiles & "|" & reqd_data_folder_path & "\OtherData\FormulaBlankDupPAN_Report.txt"
                End If
            End If
        End If

        ' The result is assigned only here, so an earlier error returns Nothing rather than
        ' partial paths.
        FilePathTaxErrorReporToweb = arrReqFiles
        Call UnloadInterGrids(gridIndex)
        fs1 = Nothing
        Exit Function
ErrHandler:
        Call msglog(Err.Description & Space(10) & "FilePathTaxErrorReporToweb", False, True)
        ' The grid is unloaded only if it was actually loaded before the failure.
        If gridIndex > 0 AndAlso frmmain.MsfgInter.UBound >= gridIndex Then Call UnloadInterGrids(gridIndex)
    End Function
    ''' <summary>
    ''' The return value stays an empty string on every path. The useful output is UserReport.txt
    ''' and the launched ReportToWeb.exe.
    ''' </summary>
    Public Function BigFirm_ReportToWeb(ByVal HD_Errolog_path As String, Optional ByRef avoid_reporttocol As Boolean = False) As String
        Dim key As String
        Dim j As Integer, FileNum As Integer
        Dim Datapath_Local, Datapath_Network As String
        Dim strresult, esql_file As String
        Dim fs1 As New Scripting.FileSystemObject
        Dim esql_all As String
        Dim res As String

        BigFirm_ReportToWeb = ""
        On Error GoTo ErrHandler


        Dim URL As String
        Dim ReportURL As String
        Dim URLParams As String
        Dim ReportColFlag As String = ""




        ' The key shown on the main form becomes the Serial parameter.
        key = frmmain.Label1(13).Text

        URL = getURL(False, False, True, 10000, "")
        ReportURL = URL + "/reporterror.aspx?"
        ' Each query value goes through AsciiEncrypt with its own tag string, which identifies the
        ' call site.
        URLParams = "Serial=" + AsciiEncrypt(key, 0, "BigFirm_ReportToWeb_1")

        URLParams = URLParams + "&batch_no=" + AsciiEncrypt(batchno, 0, "BigFirm_ReportToWeb_2")
        URLParams = URLParams + "&pcname=" + AsciiEncrypt(GetAppPCName, 0, "BigFirm_ReportToWeb_3")


        '**************************************************************
        'These parameter came for make entry of BigFirm in Online Error Repot file change lost handole 

        URLParams = URLParams + "&Bigfirm=" + AsciiEncrypt("YES", 0, "BigFirm_ReportToWeb_4")
        '*************************************************************

        ReportURL += URLParams

        ' strresult starts unassigned, and concatenation treats that as empty. The file content is
        ' a run of tag pairs.
        strresult = strresult + "<BuildURL>" & ReportURL & "</BuildURL>"

        ' The special-errors text and the log path for deletion are sent only when ErrReport.log
        ' exists. The text is wrapped in importantError markers behind a fixed prefix.
        esql_file = filemodule.CurUserAPPpath & "\ErrReport.log"
        If (fs1.FileExists(esql_file)) = True Then
            Dim secretpwd As String
            secretpwd = "$?$"
            esql_all = GetTop50SpecialErrors()

            esql_all = "[importantError]" & secretpwd & esql_all & "[/importantError]"  ' this will help decrypt at web server end
            strresult = strresult + "<RTWfile>" & esql_all & "</RTWfile>"
            strresult = strresult + "<DelErrReport>" & esql_file & "</DelErrReport>"

            ' The special log handle is closed and zeroed so the log is no longer held open by
            ' this program.
            If SpecialLOGNUM Then
                FileClose(SpecialLOGNUM)
                SpecialLOGNUM = 0
            End If
        End If

        ' The extra error log is listed for deletion only if it exists.
        If (fs1.FileExists(HD_Errolog_path)) = True Then
            strresult = strresult + "<DelErrReport_bigfirm>" & HD_Errolog_path & "</DelErrReport_bigfirm>"
        End If


        ' NETWORK means the given path is already a network path and the local path is derived
        ' from it. MAP_NET resolves the mapped drive to UNC first. Any other result treats the
        ' given path as local and derives its UNC form.
        res = isNetworkfold(data_folder_path)

        If UCase(res) = "NETWORK" Then
            Datapath_Local = GetLocalPath(data_folder_path, 1)
            Datapath_Network = data_folder_path

        ElseIf UCase(res) = "MAP_NET" Then

            Datapath_Network = CommonObj.GetGivenPathUNCname_InDll(data_folder_path)
            Datapath_Local = GetLocalPath(Datapath_Network, 1)

        Else
            Datapath_Local = data_folder_path
            Datapath_Network = CommonObj.GetGivenPathUNCname_InDll(data_folder_path)

        End If

        'also pass Datapath_Local,Datapath_Network
        strresult = strresult + "<Datapath_Local>" & Datapath_Local & "</Datapath_Local>"
        strresult = strresult + "<Datapath_Network>" & Datapath_Network & "</Datapath_Network>"


        esql_file = filemodule.CurUserAPPpath & "\UserReport.txt"

        FileNum = FreeFile()

        ' Output mode replaces any previous UserReport.txt. j mirrors the handle so the error
        ' handler can close it.
        FileOpen(FileNum, esql_file, OpenMode.Output, OpenAccess.Write, OpenShare.Shared, -1)
        j = FileNum

        ' The whole tagged text is written as a single line.
        PrintLine(FileNum, strresult)

        FileClose(FileNum)
        j = 0   'not-inusing


        'when clicked on yes to pop up of reporter column, it is not required to call LogAccess function in CommonUtils.dll
        '(because if avoid_reporttocol is true, RTW.exe shows GetAccess form and waits until it gets values from user)
        'for large no of returns, key will exceed 3000 characters and fails when SendKeys is used (through VB program).
        'So reporttoweb.exe runs in a loop that reads esql_file and inserts reporter column after entering Proc key to access
        'Proc key can only be got from DB and DB update has to happen before adding columns here
        'to ensure that the changes in DB are effected, CAS is closed before running reporttoweb.exe

        If avoid_reporttocol = True Then
            ReportColFlag = "$REPORTCOL_NOTREQ$"
        End If


        ' Flags are glued straight onto the path. With avoid_reporttocol true, the argument
        ' becomes "...\UserReport.txt$REPORTCOL_NOTREQ$$BIGFIRMREPORTTOWEB$".
        esql_file = esql_file & ReportColFlag

        CheckAndShell(filemodule.curdir1 + "\SupportPrg\ReportToWeb\ReportToWeb.exe", esql_file & "$BIGFIRMREPORTTOWEB$", False, AppWinStyle.NormalFocus, -1, "")

        fs1 = Nothing
        Exit Function
ErrHandler:
        Call msglog(Err.Description & Space(10) & "BigFirm_ReportToWeb", False, True)

        ' j is nonzero only between opening and closing the file, so only a still-open file is
        ' closed here.
        If j Then FileClose(j)
    End Function

    ''' <summary>
    ''' Matching is trimmed and case-insensitive. For example, "Sales/Purchase" with "purchase"
    ''' gives 2, "Sales" with no slash gives 0, and no matching side gives 0.
    ''' </summary>
    Public Function return_part_value(ByVal Jsongrpval As String, ByVal FormName As String) As Byte
        'JSON is stored in database as right now Json in 1 function only has provision for 2 groups
        'function will return integer value acc to group
        On Error GoTo ErrHandler
        If (InStr(1, Jsongrpval, "/", CompareMethod.Text) = 0) Or (Jsongrpval = "") Or (FormName = "") Then
            'if Jsongrpval has no number
            return_part_value = 0
            Exit Function
        End If

        ' The left part ends before the first slash, and the right part is everything after it, so
        ' "A/B/C" compares "B/C" on the right.
        If UCase(Trim(Mid(Jsongrpval, 1, InStr(1, Jsongrpval, "/", CompareMethod.Text) - 1))) = UCase(Trim(FormName)) Then
            'check which part of Json contains FormName
            return_part_value = 1
            Exit Function
        ElseIf UCase(Trim(Mid(Jsongrpval, InStr(1, Jsongrpval, "/", CompareMethod.Text) + 1))) = UCase(Trim(FormName)) Then
            return_part_value = 2
            Exit Function
        End If

        ' No match falls through with the Byte default of 0.
        Exit Function
ErrHandler:
        Call msglog(Err.Description & Space(10) & "return_part_value", False, True)
    End Function

    ''' <summary>
    ''' The result is "" when the key is blank or any exception occurs.
    ''' </summary>
    Public Function CheckPaystatus() As String
        Dim tmppankey As String
        CheckPaystatus = ""
        Try
            tmppankey = frmmain.Label1(13).Text
            If Trim(tmppankey) <> "" Then
                Dim URL As String
                URL = getURL_onlinepay(False, False)
                Dim client As OnlineSecondary.GeneralWebServiceSoapClient
                Try
                    ' If building the client with an explicit endpoint fails, the default
                    ' configured client is used instead.
                    client = New OnlineSecondary.GeneralWebServiceSoapClient("GeneralWebServiceSoap", New EndpointAddress(URL & "/GeneralWebService.asmx"))
                Catch ex As Exception
                    client = New OnlineSecondary.GeneralWebServiceSoapClient()
                End Try
                Try
                    ' A 10-second limit bounds the call. Finally closes the client even when the
                    ' call throws, and the outer Catch then logs the error, leaving the result "".
                    client.InnerChannel.OperationTimeout = New TimeSpan(0, 0, 10)
                    CheckPaystatus = client.CheckPayStatus(tmppankey, "YES")
                Finally
                    CloseServiceClient(client)
                End Try
            End If
        Catch ex As Exception
            Call msglog(Err.Description & Space(10) & "CheckPaystatus", False, True)
        End Try
    End Function

End Module
