' Fills a tax-payment challan form from the main grid and lays it out by assessment year and by
' the challan type shown in the form caption. form_load_manual runs its setup once per load flag
' and calls gridtochallan to copy assessee and payment details from frmmain.msfg1 rows 0 and 3
' into the fields. The activation routine places the e-challan note on every activation. On its
' first pass only, while Tag is empty, it also builds the assessment-year list and shows or hides
' the fee, father-name and area fields by year. Closing is refused while the progress frame is
' visible or the PAN fails validation.
Imports AxwingridCAERPV1
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class frmchallan0021
    Inherits System.Windows.Forms.Form
    'Required by the Windows Form Designer
    Public WithEvents lblnote As System.Windows.Forms.Label
    Public WithEvents Label1 As Microsoft.VisualBasic.Compatibility.VB6.LabelArray

    ' TypeOf Variable is Object
    Private Sub gridtochallan(ByRef thisform As Object, ByVal msfg1 As AxWinGrid)
        On Error GoTo errhandler
        thisform.txtname(0).Text = msfg1.get_TextMatrix(0, 1) ' manually assesse name '
        thisform.txtname(1).Text = msfg1.get_TextMatrix(0, 5) 'father name
        ' The area value in column 28 is copied only when the year part compares at or above
        ' "2024", matching the visibility rule in the activation routine.
        If ay_First_part >= "2024" Then
            thisform.txtarea.Text = msfg1.get_TextMatrix(3, 28)
        End If
        thisform.txtname(2).Text = msfg1.get_TextMatrix(0, 7) 'street
        thisform.txtname(3).Text = msfg1.get_TextMatrix(0, 21) ' pin code '
        thisform.txtname(6).Text = msfg1.get_TextMatrix(0, 9) ' PAN '
        ' The column 10 value is copied only before 2019; from 2019 on, the activation routine
        ' hides txtname(7).
        If ay_First_part < 2019 Then thisform.txtname(7).Text = msfg1.get_TextMatrix(0, 10)
        thisform.txtname(8).Text = frmmain.lblchangestatus.Text ' ward number
        thisform.txtname(5).Text = msfg1.get_TextMatrix(3, 2) 'bank name
        thisform.cmbpaidin.Text = msfg1.get_TextMatrix(3, 9) 'paid in
        thisform.txtdated.Text = msfg1.get_TextMatrix(3, 10) 'dated
        thisform.cmbdrawnon.Text = msfg1.get_TextMatrix(3, 11)
        ' The payment date is always reset to today, for example "05-Jan-2024", rather than read
        ' from the grid.
        thisform.txtpaymentdate.Text = VB6.Format(Today, "dd-mmm-yyyy")
        Exit Sub
errhandler:
        msglog(Err.Description & " gridtochallan ", False, True)
    End Sub
    Private Sub croptdefault_DblClick()
        On Error GoTo errhandler
        ' A double-click runs the same handler as the challan button, so both paths share one code
        ' path.
        Call cmdchallan_Click(cmdchallan, New System.EventArgs())
        Exit Sub
errhandler:
        msglog(Err.Description & Space(10) & "croptdefault_DblClick", False, True)
    End Sub
    Private Sub croptword_DblClick()
        On Error GoTo errhandler
        Call cmdchallan_Click(cmdchallan, New System.EventArgs())
        Exit Sub
errhandler:
        msglog(Err.Description & Space(10) & "croptword_DblClick", False, True)
    End Sub
    Private Sub cmbastyear_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbastyear.SelectedIndexChanged
        On Error GoTo errhandler
        ' The year is the first four characters of the selection, so "2017-2018" gives 2017 and
        ' hides the fee. The fee text is cleared only when the box or its label was visible; any
        ' year from 2018 shows both again.
        If Val(Mid(cmbastyear.Text, 1, 4)) < 2018 Then
            If txtfee.Visible = True Or Label1(18).Visible = True Then
                txtfee.Text = ""
                txtfee.Visible = False
                Label1(18).Visible = False
            End If
        Else
            txtfee.Visible = True
            Label1(18).Visible = True
        End If
        Exit Sub
errhandler:
        msglog(Err.Description & Space(10) & "cmbastyear_Click", False, True)
    End Sub
    Public Function FormComponents() As System.ComponentModel.ComponentCollection
        Return components.Components
    End Function
    Private Sub frmchallan0021_FormClosing(ByVal sender As System.Object, ByVal EventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim Cancel As Boolean = EventArgs.Cancel
        Dim UnloadMode As System.Windows.Forms.CloseReason = EventArgs.CloseReason
        On Error GoTo errhandler
        If fraprogress.Visible Then
            ' This flips the incoming flag, so a close that was not already cancelled is stopped
            ' while the progress frame is showing.
            EventArgs.Cancel = Not Cancel
            Exit Sub
        Else
            ' The PAN in txtname(6) must pass panvalid before the form may close; otherwise the
            ' close is cancelled the same way.
            If panvalid((txtname(6).Text), False) = False Then
                EventArgs.Cancel = Not Cancel
                Exit Sub
            End If
        End If
        Exit Sub
errhandler:
        msglog(Err.Description & Space(10) & "frmchallan0021_FormClosing", False, True)
    End Sub
    Public Sub form_load_manual()
        On Error GoTo errhandler
        ' The form name is registered on every call. The flag check below stops the remaining
        ' setup from running a second time.
        set_loadedformslist(Me.Name)
        If Isfrmchallan0021Load = 1 Then Exit Sub
        Isfrmchallan0021Load = 1

        txtfee.AutoSize = False
        txtSc.AutoSize = False
        _txtname_2.AutoSize = False
        txtdated.AutoSize = False
        txtpaymentdate.AutoSize = False
        _txtname_3.AutoSize = False
        _txtname_5.AutoSize = False
        txtinterest.AutoSize = False
        txttax.AutoSize = False
        txttotal.AutoSize = False
        _txtname_8.AutoSize = False
        _txtname_0.AutoSize = False
        _txtname_7.AutoSize = False
        _txtname_6.AutoSize = False
        txtArea.AutoSize = False

        Me.picselfasttaxhelp.Image = ImageFromFile(curdir1 & "\Icons\cellHelp.ico")
        ' Integer-dividing the twips width by twips-per-pixel gives the screen width in pixels, so
        ' resolution scaling is skipped only at exactly 640 pixels wide.
        If VB6.PixelsToTwipsX(Screen.PrimaryScreen.Bounds.Width) \ VB6.TwipsPerPixelX <> 640 Then
            SetResForform("FormChallan", Me)
        End If

        SetFormList(Me)


        ' The fields are filled only after sizing and form registration, and before colorset
        ' applies colours.
        gridtochallan(Me, frmmain.msfg1)

        colorset()
        Me.CenterToScreen()
        Me.Icon = New System.Drawing.Icon(curdir1 & "\icons\ico7ico.ico")
        Exit Sub
errhandler:
        msglog(Err.Description & Space(10) & "frmchallan0021_form_load_manual", False, True)
    End Sub

    Public Sub frmchallan0021_Activated_event_proc()

        On Error GoTo errorhandler

        If ay_First_part < 2022 Then
            lbl_paychlln1.Visible = False
        Else
            ' Widens the form by 100 twips to fit the note, on the first pass only.
            If Me.Tag = "" Then Me.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.Width) + 100)
            lbl_paychlln1.Text = "Note: This challan cannot be used for payment. Challan has to be generated in IT e-filing website. Go to 'Forms' menu --> 'e-Challans'."
            lbl_paychlln1.ForeColor = Color.Maroon
            lbl_paychlln1.Left = lblnote.Left
            lbl_paychlln1.AutoSize = True
            ' The note sits 1000 twips below the challan button, and the form height extends 1100
            ' twips past the note's top so that lblnote fits beneath it.
            lbl_paychlln1.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(cmdchallan.Top) + 1000)
            Me.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(lbl_paychlln1.Top) + 1100)

            If lblnote.Visible = True Then
                lblnote.AutoSize = True
                lblnote.Left = lbl_paychlln1.Left + 35
                lblnote.Top = lbl_paychlln1.Top + lbl_paychlln1.Height + 5

            End If
            lbl_paychlln1.Visible = True
            lbl_paychlln1.BringToFront()
            Shape1.Height = Me.Height
        End If

        ' An empty Tag marks the first activation. Setting it here keeps the year list from being
        ' appended to again on later activations.
        If Me.Tag = "" Then
            Me.Tag = "Challan Activated"
            ' The caption is written back to grid cell (3,4), recording which challan type was
            ' opened.
            frmmain.msfg1.set_TextMatrix(3, 4, Me.Text)
            Dim ayval As Integer, progval As Byte
            ' progval and ayval are the loop bounds, as offsets from the base year in grid cell
            ' (0,3). A caption matching none of these leaves both at 0, which adds the base year
            ' alone.
            If Me.Text = "Advance Tax Challan" Or Me.Text = "Dividend Tax Challan" Or Me.Text = "FBT - Advance - Challan" Then
                progval = 1
                ayval = 0
            ElseIf Me.Text = "Self Assessment Tax Challan" Or Me.Text = "FBT Self Assessment Tax Challan" Or Me.Text = "Wealth Tax Self Assessment Tax Challan" Then

                If Me.Text = "Wealth Tax Self Assessment Tax Challan" Then
                    txtname(7).Visible = False
                    Label1(6).Visible = False
                    txtSc.Visible = False
                    Label1(17).Visible = False
                    Label1(14).Text = "Tax"
                ElseIf Me.Text = "Self Assessment Tax Challan" Then
                    picselfasttaxhelp.Visible = True
                End If
                progval = 0
                ayval = -1
            ElseIf Me.Text = "Regular Assessment Tax Challan" Then
                progval = 0
                ayval = -9
            End If
            If Me.Text = "Advance Tax Challan" Then
                set_ADvanceTaxAYLst(cmbastyear, False, "")
            Else
                ' The loop counts down from progval to ayval. With a base of "2023-2024", self
                ' assessment (0 to -1) adds "2023-2024" and "2022-2023", while regular assessment
                ' (0 to -9) adds ten years ending at "2014-2015".
                For i As Integer = progval To ayval Step -1
                    cmbastyear.Items.Add(Val(Mid$(frmmain.msfg1.get_TextMatrix(0, 3), 1, 4)) + i & "-" & Val(Mid$(frmmain.msfg1.get_TextMatrix(0, 3), 1, 4)) + i + 1)
                Next
                If Me.Text = "Advance Tax Challan" Or Me.Text = "Dividend Tax Challan" Or Me.Text = "FBT - Advance - Challan" Then
                    ' After 31 March of the base year, the following year is selected. For
                    ' example, "2023-2024" becomes "2024-2025": the text from position 6 is
                    ' followed by that value plus 1.
                    If Today > DateSerial(Mid$(frmmain.msfg1.get_TextMatrix(0, 3), 1, 4), 3, 31) Then
                        cmbastyear.Text = Mid$(frmmain.msfg1.get_TextMatrix(0, 3), 6) & "-" & Val(Mid$(frmmain.msfg1.get_TextMatrix(0, 3), 6)) + 1
                    Else
                        cmbastyear.Text = frmmain.msfg1.get_TextMatrix(0, 3)
                    End If
                Else
                    cmbastyear.Text = frmmain.msfg1.get_TextMatrix(0, 3)
                End If
            End If

            ' The fee field stays visible only for self or regular assessment challans from 2018
            ' onward. This mirrors the rule in cmbastyear_SelectedIndexChanged.
            If ay_First_part < 2018 Or (UCase(Trim(Me.Text)) <> "SELF ASSESSMENT TAX CHALLAN" And UCase(Trim(Me.Text)) <> "REGULAR ASSESSMENT TAX CHALLAN") Then
                Label1(18).Visible = False
                txtfee.Visible = False
            End If

            If ay_First_part >= 2019 Then
                Label1(6).Visible = False
                txtname(7).Visible = False
            Else
                Label1(6).Visible = True
                txtname(7).Visible = True
            End If
            ' This is a string comparison with "2024", the same form as the area check in
            ' gridtochallan.
            If ay_First_part < "2024" Then
                txtArea.Visible = False
                lblArea.Visible = False
            Else
                txtArea.Visible = True
                lblArea.Visible = True
            End If
            set_form_txt(Me, MDIItax.MSFGforms)
        End If
        Exit Sub
errorhandler:
        msglog(Err.Description & Space(10) & "frmchallan0021_Activated event", False, True)
    End Sub
    Private Sub cmbastyear_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmbastyear.MouseWheel
        Try
            ' All three mouse-wheel handlers delegate to cmb_mousewheel_event and only log
            ' failures.
            cmb_mousewheel_event(Me.cmbastyear, sender, e)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "cmbastyear_MouseWheel", False, True)
        End Try
    End Sub
    Private Sub cmbpaidin_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmbpaidin.MouseWheel
        Try
            cmb_mousewheel_event(Me.cmbpaidin, sender, e)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "cmbpaidin_MouseWheel", False, True)
        End Try
    End Sub
    Private Sub cmbdrawnon_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmbdrawnon.MouseWheel
        Try
            cmb_mousewheel_event(Me.cmbdrawnon, sender, e)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "cmbdrawnon_MouseWheel", False, True)
        End Try
    End Sub
End Class
