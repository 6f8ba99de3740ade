' Keeps mouse-wheel input from scrolling certain list and combo controls, and checks the record
' counts of an external run in the background. CheckAndShellThreadstart starts a worker thread
' that calls CheckAndShell to launch a program with a hidden window. When that call returns, the
' worker uses Me.Invoke to run ReportB2BEretCountMismatchErrFinal on the UI thread through the
' ReportB2BEretCountMismatchErrFinalarg delegate. That method compares the record and
' deleted-record counts in a text file with three software counts for each and logs any
' difference. decide_browser_or_block separately picks a browser name from a setting, which a
' menu-block value can override.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports System.IO
Imports Microsoft.Win32
Imports Microsoft.VisualBasic.Compatibility
Imports System.Threading
Imports AxwingridCAERPV1.Axwingrid
Imports Scripting


Partial Friend Class frmmain
Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sends the wheel event to the shared combo handler, passing the control itself as well as the
    ''' sender; any failure is logged with this handler's name.
    ''' </summary>
    Private Sub _cmbArray_6_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _cmbArray_6.MouseWheel
        Try

            cmb_mousewheel_event(_cmbArray_6, sender, e)


        Catch ex As Exception
            msglog(Err.Description & Space(10) & "_cmbArray_6_MouseWheel", False, True)
        End Try
    End Sub

    Private Sub lstDuedate_MouseWheel(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles lstDuedate.MouseWheel
        Try
            ' Under Option Strict Off this is an implicit narrowing cast; if the args are not
            ' HandledMouseEventArgs, the InvalidCastException is caught and logged. Setting
            ' Handled stops the control from acting on the wheel itself.
            Dim handledMouseEvent As HandledMouseEventArgs = e
            handledMouseEvent.Handled = True
        Catch exexcep As Exception
            msglog(Err.Description & Space(10) & "lstDuedate_MouseWheel", False, True)
        End Try
    End Sub

    Private Sub cmbResStatus_MouseWheel(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles cmbResStatus.MouseWheel
        Try
            Dim handledMouseEvent As HandledMouseEventArgs = e
            handledMouseEvent.Handled = True
        Catch exexcep As Exception
            msglog(Err.Description & Space(10) & "cmbResStatus_MouseWheel", False, True)
        End Try
    End Sub

    Public Sub CheckAndShellThreadstart(ByVal tempcmdstr As String, ByVal jsonReadExePath As String, ByVal JsonData_txtfile As String, ByVal gst_b2b_eret_rec_count_sw_lblarg As Integer, ByVal gst_b2b_eret_rec_count_sw_upldarg As Integer, ByVal gst_b2b_eret_rec_count_sw_retgrdarg As Integer, ByVal gst_b2b_eret_delrec_count_sw_lblarg As Integer, ByVal gst_b2b_eret_delrec_count_sw_upldarg As Integer, ByVal gst_b2b_eret_delrec_count_sw_retgrdarg As Integer)
        Try
            ' The lambda captures every argument, so the worker sees these values rather than form
            ' state. The AddressOf target becomes the callback used later through Me.Invoke. A new
            ' Thread is a foreground thread by default, so the process stays alive until the
            ' worker ends.
            Dim th2 As New Thread(New ThreadStart(Sub() CheckAndShellThreadend(tempcmdstr, jsonReadExePath, JsonData_txtfile, gst_b2b_eret_rec_count_sw_lblarg, gst_b2b_eret_rec_count_sw_upldarg, gst_b2b_eret_rec_count_sw_retgrdarg, gst_b2b_eret_delrec_count_sw_lblarg, gst_b2b_eret_delrec_count_sw_upldarg, gst_b2b_eret_delrec_count_sw_retgrdarg, AddressOf ReportB2BEretCountMismatchErrFinal)))
            th2.Name = "AddXMLConverterCodeToDictnryOledb Thread"
            th2.Start()
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "CheckAndShellThreadstart", False, True)
        End Try
    End Sub

    Private Sub CheckAndShellThreadend(ByVal tempcmdstr As String, ByVal jsonReadExePath As String, ByVal JsonData_txtfile As String, ByVal gst_b2b_eret_rec_count_sw_lblarg As Integer, ByVal gst_b2b_eret_rec_count_sw_upldarg As Integer, ByVal gst_b2b_eret_rec_count_sw_retgrdarg As Integer, ByVal gst_b2b_eret_delrec_count_sw_lblarg As Integer, ByVal gst_b2b_eret_delrec_count_sw_upldarg As Integer, ByVal gst_b2b_eret_delrec_count_sw_retgrdarg As Integer, ByVal ReportB2BEretCountMismatchErrFinaltemp As ReportB2BEretCountMismatchErrFinalarg)
        Try
            ' The count file is read only after this call returns, so the comparison never starts
            ' while the launched program is still being waited on here.
            CheckAndShell(jsonReadExePath, tempcmdstr, False, AppWinStyle.Hide, 300000, "")
            ' The seven slots (0 to 6) must follow the delegate's parameter order: the file path,
            ' then label, upload and grid counts for records, then the same three for deletions.
            Dim objArgsReportB2BEretCountMismatchErrFinal(6) As Object
            objArgsReportB2BEretCountMismatchErrFinal(0) = JsonData_txtfile
            objArgsReportB2BEretCountMismatchErrFinal(1) = gst_b2b_eret_rec_count_sw_lblarg
            objArgsReportB2BEretCountMismatchErrFinal(2) = gst_b2b_eret_rec_count_sw_upldarg
            objArgsReportB2BEretCountMismatchErrFinal(3) = gst_b2b_eret_rec_count_sw_retgrdarg
            objArgsReportB2BEretCountMismatchErrFinal(4) = gst_b2b_eret_delrec_count_sw_lblarg
            objArgsReportB2BEretCountMismatchErrFinal(5) = gst_b2b_eret_delrec_count_sw_upldarg
            objArgsReportB2BEretCountMismatchErrFinal(6) = gst_b2b_eret_delrec_count_sw_retgrdarg
            ' Invoke is synchronous, so the worker blocks until the UI-thread report finishes. If
            ' the form's handle is gone, Invoke throws, and the exception is logged by the catch
            ' below.
            Me.Invoke(ReportB2BEretCountMismatchErrFinaltemp, objArgsReportB2BEretCountMismatchErrFinal)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "CheckAndShellThreadend", False, True)
        End Try
    End Sub

    ''' <summary>
    ''' Expects the file to hold "records|deletions". Val reads the leading number of each part, so
    ''' "10|2" gives 10 and 2, and text with no digits gives 0. Content with no "|" makes index 1
    ''' fail and jumps to the error handler. A mismatch against any of the six software counts logs
    ''' all eight numbers. For example, file "10|2" with grid 10, label 10 and upload 9 is logged,
    ''' while all-equal counts log nothing.
    ''' </summary>
    Private Sub ReportB2BEretCountMismatchErrFinal(ByVal JsonData_txtfile As String, ByVal gst_b2b_eret_rec_count_sw_lblarg As Integer, ByVal gst_b2b_eret_rec_count_sw_upldarg As Integer, ByVal gst_b2b_eret_rec_count_sw_retgrdarg As Integer, ByVal gst_b2b_eret_delrec_count_sw_lblarg As Integer, ByVal gst_b2b_eret_delrec_count_sw_upldarg As Integer, ByVal gst_b2b_eret_delrec_count_sw_retgrdarg As Integer)
        On Error GoTo ReportB2BEretCountMismatchErrFinal_EH
        Dim fso As New FileSystemObject
        Dim txtdata As String
        Dim b2b_count_from_jsonstr As Integer
        Dim b2b_count_from_jsondelrecstr As Integer
        If fso.FileExists(JsonData_txtfile) Then

            txtdata = My.Computer.FileSystem.ReadAllText(JsonData_txtfile)
            b2b_count_from_jsonstr = Val(txtdata.Split("|")(0))

            b2b_count_from_jsondelrecstr = Val(txtdata.Split("|")(1))
            If ((b2b_count_from_jsonstr <> gst_b2b_eret_rec_count_sw_retgrdarg) OrElse (
                b2b_count_from_jsonstr <> gst_b2b_eret_rec_count_sw_lblarg)) OrElse (
                b2b_count_from_jsonstr <> gst_b2b_eret_rec_count_sw_upldarg) OrElse (
                b2b_count_from_jsondelrecstr <> gst_b2b_eret_delrec_count_sw_retgrdarg) OrElse (
                b2b_count_from_jsondelrecstr <> gst_b2b_eret_delrec_count_sw_lblarg) OrElse (
                b2b_count_from_jsondelrecstr <> gst_b2b_eret_delrec_count_sw_upldarg) Then
                SpecialErrorMsgLog("B2B Record Count Mismatch in JSON and Software", "DDEeventExcecute", "JSONCount=" & b2b_count_from_jsonstr & "," & "RetGridCount=" & gst_b2b_eret_rec_count_sw_retgrdarg & "," & "LblBasedCount=" & gst_b2b_eret_rec_count_sw_lblarg _
                    & "," & "UploadedCount=" & gst_b2b_eret_rec_count_sw_upldarg & "," & "JSONDelCount=" & b2b_count_from_jsondelrecstr & "," & "RetGridDelCount=" & gst_b2b_eret_delrec_count_sw_retgrdarg & "," & "LblBasedDelCount=" & gst_b2b_eret_delrec_count_sw_lblarg & "," & "UploadedDelCount=" & gst_b2b_eret_delrec_count_sw_upldarg, Nothing, True, True, False, False, -1)
            Else
            End If
        Else
            ' A missing file is only logged; no comparison happens.
            msglog("B2B count not written in file!", False, True)
        End If
        Exit Sub

ReportB2BEretCountMismatchErrFinal_EH:
        msglog(Err.Description & Space(10) & "ReportB2BEretCountMismatchErrFinal_EH", False, True)

    End Sub

    ''' <summary>
    ''' Returns True only when CheckWebfeatureBlocked_new reports the task blocked; otherwise,
    ''' including on exception, it returns the default False. selected_browser is filled from the
    ''' setting before the block check, so it is already set even when True is returned. A non-blank
    ''' block value clears it and maps WEB, WEBVIEW or CEFGLUE to a browser name; any other
    ''' non-blank value leaves it empty.
    ''' </summary>
    Function decide_browser_or_block(ByVal Setting_ID As String, ByVal Cur_task As String, ByRef selected_browser As String) As Boolean
        Try
            Dim menu_block_val As String
            menu_block_val = ""
            selected_browser = UCase(Trim(GetCurSetting(MsfgInter.Item(0), Setting_ID, 0, False, "", False)))
            If CheckWebfeatureBlocked_new("CAERP_MENU_BLOCK", Cur_task, False, menu_block_val) Then
                decide_browser_or_block = True
                Exit Function
            End If
            If Not (Trim(menu_block_val) = "") Then
                selected_browser = ""
                If UCase(Trim(menu_block_val)) = "WEB" Then
                    selected_browser = "CHROME"
                ElseIf UCase(Trim(menu_block_val)) = "WEBVIEW" Then
                    selected_browser = "WELREZO BROWSER 2.0"
                ElseIf UCase(Trim(menu_block_val)) = "CEFGLUE" Then
                    selected_browser = "WELREZO BROWSER"
                End If
            End If
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "decide_browser", False, True)
        End Try
    End Function

    Private Structure DownloadDet
        Dim File As String
        Dim RunYN As Boolean
        Dim SerialNo As Integer
    End Structure

    ''' <summary>
    ''' Needed so Me.Invoke can marshal the report call with an Object array. Its signature must
    ''' match ReportB2BEretCountMismatchErrFinal exactly, or the argument array will not bind.
    ''' </summary>
    Private Delegate Sub ReportB2BEretCountMismatchErrFinalarg(ByVal JsonData_txtfile As String, ByVal gst_b2b_eret_rec_count_sw_lblarg As Integer, ByVal gst_b2b_eret_rec_count_sw_upldarg As Integer, ByVal gst_b2b_eret_rec_count_sw_retgrdarg As Integer, ByVal gst_b2b_eret_delrec_count_sw_lblarg As Integer, ByVal gst_b2b_eret_delrec_count_sw_upldarg As Integer, ByVal gst_b2b_eret_delrec_count_sw_retgrdarg As Integer)


End Class
