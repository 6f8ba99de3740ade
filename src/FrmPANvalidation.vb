Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class FrmPANvalidation
    Inherits System.Windows.Forms.Form


    Dim wbUID As Integer
    Dim web_error As Integer
    Public cur_url As String
    Public task As String
    Dim timerwork As Byte
    'check if wait timer completed
    Dim timerFlg As Byte

    'set false when we rewrite back any information into the soft
    Dim consider_msg As Boolean

    Const HTMLtag As String = "<HTML>\<BODY>\<FORM>\<DIV>µ|2µ~\<BR>\<BR>\<P>\<B>\<FONT>"
    Const ErrorStr As String = "ERROR FOUND WHILE ACCESSING THIS PAGE"
    Const Main_url As String = "https://onlineservices.tin.egov-nsdl.com/etaxnew/tdsnontds.jsp"
    Const sec_url As String = "https://onlineservices.tin.egov-nsdl.com/etaxnew/PopServlet?rKey="
    Const error_url As String = "res://C:\WINDOWS\system\shdoclc.dll/dnserror.htm#http://"
    Const validation_url As String = "https://onlineservices.tin.egov-nsdl.com/etaxnew/SubmitTdsn"

    Public PANvalu As String
    Const sec_url2 As String = "https://onlineservices.tin.egov-nsdl.com/etaxnew/SubmitTdsn?rKey="
    Dim flg_TxtBoxFocus As Byte

    Dim bUrlInB4navigate As Boolean

    Dim iValidPANCount As Integer

    Const SucessStr As String = "Jurisdiction Details for"
    Const SucessStr2 As String = ">First Name<"
    Const PAN_NotExistsStr As String = "PAN does not exist."
    Const InvalidCapcha As String = "Invalid Code"
    Dim FirstTime As Byte

	'frame that displays the bank name with net banking as option for payment
	Const BankWebMsg As String = "Payment can be made using the Debit Card of selected Bank"

    Dim new_echallan_site As Boolean

    Public last_doc_url As String

    Dim pan_urlstr As String
    Dim pan_urlcnt As Integer

    'closes the form on Cancel
    Private Sub cmdCancelPAN_Click()
        On Error GoTo err1

        If Not IsHandleCreated Then Me.Select()
        Me.Close()
        Exit Sub
' Errors are only logged; the form stays open.
err1:
        Call msglog(Err.Description & Space(10) & "FrmPANval_cmdCancelPAN_Click", False)

    End Sub

    'closes the form on OK
    Private Sub cmdOkPAN_Click()
        On Error GoTo err1

        If Not IsHandleCreated Then Me.Select()
        Me.Close()
        Exit Sub
err1:
        Call msglog(Err.Description & Space(10) & "FrmPANval_cmdOkPAN_Click", False)

    End Sub

    'shows the name of the PAN holder after a successful PAN validation
    'and updates the related cells with the name parts
    Function ReadHTML_Climax(ByVal Txt_InPath As String, _
                      Optional ByVal NameSplit As String = "", _
                      Optional ByVal FirstName As String = "", _
                      Optional ByVal MiddleName As String = "", _
                      Optional ByVal SurName As String = "") As Boolean

        On Error GoTo err1

        ' Case-insensitive; for any other task the method changes nothing.
        If UCase(task) = "PANVALIDATION" Then

            ' PAN_url holds the trimmed, proper-cased holder name, not an address.
            Dim PAN_url As String
            'Label showing PAN verified msg
            lblPANvalid.TextAlign = System.Drawing.ContentAlignment.TopLeft
            ' Converting out of and back into the same 7410-by-494 user scale (15 units per pixel)
            ' cancels out, so this puts the label's left edge at lblpanname's left, 24 pixels,
            ' give or take rounding.
            lblPANvalid.Left = VB6.ToPixelsUserX(VB6.FromPixelsUserX(lblpanname.Left, 0, 7410, 494), 0, 7410, 494)
            lblPANvalid.Text = "As per NSDL records, this is a valid PAN."

            'Label showing Name of PAN holder
            PAN_url = StrConv(Trim(Txt_InPath), vbProperCase)
            ' NameSplit is appended with no separator, so it must carry its own leading space if
            ' it needs one. A name such as "RAMESH KUMAR" shows as "Ramesh Kumar". The form then
            ' grows by 800 twips, about 53 pixels at 96 DPI, and the OK button and this label move
            ' and grow to fit the text.
            lblpanname.Text = "Name of the PAN holder as per NSDL database is:  " & PAN_url & NameSplit & vbNewLine & vbNewLine & "Note: The Name is shown as appearing in NSDL website and the same cannot be decrypted by the software. To know assessee's name as per IT site profile, go to 'Online' menu in software --> 'Others' --> 'e-Filing Profile update'."
            'Increase the form height
            Me.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Me.Height) + 800)
            'Increase the Finish Proceed button Top
            PicUserBtns(0).Top = VB6.ToPixelsUserY(VB6.FromPixelsUserY(PicUserBtns(0).Top, 0, 2295, 153) + 800, 0, 2295, 153)

            'Increase the name of PAN holder height for long names
            lblpanname.Height = VB6.ToPixelsUserHeight(VB6.FromPixelsUserHeight(lblpanname.Height, 2295, 153) + 1100, 2295, 153)

            'Clearing the extra cells created in case the responsible persons are more than 3 in MSFGmain
            Call UpdatePANRelatedCells(0, "", "", "", "", "", True, False)
            'Call the Search in data rows procedure with the Updated Sl no. to update corresponding data
            'rows in the MSFGmain grid
            Call UpdatePANRelatedCells(1, FirstName, MiddleName, SurName, _
                                            PAN_url, Trim(frmmain.txtname(6).Text), False, False)
            Call setflags_forfile_edit(False)
            ' Hidden only after both grid updates return; an error above leaves it showing.
            ProgressBar1.Visible = False

        End If

        ReadHTML_Climax = True
        Exit Function

' Any error above lands here and the function returns False; with any other task it returns True
' without touching the form.
err1:
        Call msglog(Err.Description & Space(10) & "FrmPANval_ReadHTML_Climax", False)

    End Function

    'code to be executed while mouse is pressed down on the refresh button
    'change the border style to fixed3d as if button is clicked down
    Private Sub PicRefresh_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles PicRefresh.MouseDown
        Dim Button As Integer = eventArgs.Button \ &H100000
        Dim Shift As Integer = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)

        On Error GoTo err1

        PicRefresh.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Exit Sub
err1:
        Call msglog(Err.Description & Space(10) & "frmPanValidation_PicRefresh_MouseDown", False)

    End Sub

    'code to be executed while mouse is moved off the refresh button
    'change the border style to none as button is no longer clicked
    Private Sub PicRefresh_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles PicRefresh.MouseUp
        Dim Button As Integer = eventArgs.Button \ &H100000
        Dim Shift As Integer = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)

        On Error GoTo err1
        PicRefresh.BorderStyle = System.Windows.Forms.BorderStyle.None
        Exit Sub
err1:
        Call msglog(Err.Description & Space(10) & "frmPanValidation_PicRefresh_MouseUp", False)

    End Sub

    'on clicking the OK / Cancel button, close the form
    Private Sub PicUserBtns_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PicUserBtns.Click
        ' Index follows the designer's SetIndex: 0 is the button tagged OK, 1 the one tagged
        ' Cancel; both close the form.
        Dim Index As Integer = PicUserBtns.GetIndex(eventSender)

        On Error GoTo err1

        If Index = 0 Then
            Call cmdOkPAN_Click()
        ElseIf Index = 1 Then
            Call cmdCancelPAN_Click()
        End If
        Exit Sub

err1:
        Call msglog(Err.Description & Space(10) & "frmPanValidation-PicUserBtns_Click_" & CStr(Index), False)
    End Sub

    'to unload the form because of focus error ie. msgbox asking to correct A/Y style error
    Private Sub timer_unloadForm_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles timer_unloadForm.Tick
        On Error GoTo err1

        ' Disabled first so the 10 ms timer acts once instead of calling Close again while the
        ' form shuts.
        timer_unloadForm.Enabled = False

        If Not IsHandleCreated Then Me.Select()
        Me.Close()
        Exit Sub
err1:
        Call msglog(Err.Description & Space(10) & "timer_unloadForm_Timer", False)

    End Sub

    'to change the appearence of the caption button if the user wants to change
    Private Sub TimerUserBtns_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles timeruserbtns.Tick
        Dim i As Integer
        On Error GoTo err1

        ' Same one-shot pattern: each button is restyled once and the timer stays off.
        timeruserbtns.Enabled = False
        For i = 0 To PicUserBtns.Count() - 1
            Call PicBtnTransform(PicUserBtns.Item(i), 1)
        Next
        Exit Sub
err1:
        Call msglog(Err.Description & Space(10) & "TimerUserBtns_Timer", False)

    End Sub


    'disables the timer and checks the URL change when the navigation started before the timer elapsed
    Private Sub TmrURLchange_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TmrURLchange.Tick
        On Error GoTo err1
        ' Enabled at design time with 20000 ms, this fires once about 20 seconds after the form is
        ' created. The URL is checked only when a navigation was flagged, and the flag is cleared
        ' so the check is not repeated if the timer is enabled again.
        TmrURLchange.Enabled = False
        If bUrlInB4navigate Then
            Call URLchangeCheck(Me, cur_url, True, TmrURLchange, "Before navigate error", "TmrURLchange")
            bUrlInB4navigate = False
        End If
        Exit Sub

err1:
        Call msglog(Err.Description & Space(10) & "FrmPANval_TmrURLchange_Timer", False)

    End Sub

    'To hide the note when the textbox is clicked
    Private Sub TxtCaptcha_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TxtCaptcha.Click
        On Error GoTo err1
        lblnote.Visible = False
        Exit Sub

err1:
        Call msglog(Err.Description & Space(10) & "TxtCaptcha_Click", False)
    End Sub

    ''' <summary>
    ''' The form disposes itself once closed, so an instance cannot be shown again; callers need a
    ''' new one each time.
    ''' </summary>
    Private Sub FrmPANvalidation_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error GoTo err1
        Me.Dispose()
        Exit Sub
err1:
        msglog(Err.Description & Space(10) & "Form_Unload", False)
    End Sub

    ''' <summary>
    ''' Returns the contents of the designer's components container: the tooltip, the five timers
    ''' and the button array.
    ''' </summary>
    Public Function FormComponents() As System.ComponentModel.ComponentCollection
        Return components.Components
    End Function
End Class
