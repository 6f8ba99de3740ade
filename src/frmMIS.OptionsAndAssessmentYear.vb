' Handles the MIS form's options dialog button, its cancel button and its assessment-year combo.
' Choosing a year closes any open frmmisadop and makes sure the combo shows a listed year. It then
' rebuilds lststatus with two leading select entries and restores saved checks or checks
' everything. Last, it switches the MIS connection to the start of the year and clears the detail
' lists and arrays before ListBoxLoad refills them. Every handler sends errors to msglog with its
' own name attached.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class frmMIS
	Inherits System.Windows.Forms.Form

	Private Sub cmdadop1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdadop1.Click
		On Error GoTo LABEL1
		frmmisadop.ShowDialog()
        ' The dialog is disposed after it returns only when IsFormLoaded reports it is no longer
        ' loaded.
        If IsFormLoaded("frmmisadop", "") = False Then
            frmmisadop.Dispose()
        End If
		
		Exit Sub
LABEL1: 
		
		msglog(Err.Description & Space(10) & "cmdadop1_Click", False, True)
	End Sub
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdcancel.Click
		
		On Error GoTo LABEL1
        If Not IsHandleCreated Then
            Me.Select()
        End If
		Close()
		Exit Sub
LABEL1: 
		msglog(Err.Description & Space(10) & "cmdCancel_Click", False, True)
	End Sub



    Private Sub cmbAssessmentyr_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmbAssessmentyr.MouseWheel
        Try
            cmb_mousewheel_event(Me.cmbAssessmentyr, sender, e)
        Catch ex As Exception

            msglog(Err.Description & Space(10) & "cmbAssessmentyr_MouseWheel", False, True)

        End Try
    End Sub

    Private Sub cmbAssessmentyr_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbAssessmentyr.SelectedIndexChanged
        On Error GoTo LABEL1
        Dim intCounter As Integer, intBuff As Integer
        Dim strstatusid As String = ""

        If cmbAssessmentyr.Items.Count = 0 Then
            Exit Sub
        End If
        ' AvoidfrmActivated is set to 1 only while frmmisadop is selected and is reset before
        ' Close. The FormClosed handler is then called directly with Nothing arguments.
        If IsFormLoaded("frmmisadop", "") = True Then
            AvoidfrmActivated = 1
            If frmmisadop.IsHandleCreated = False Then
                frmmisadop.Select()
            End If
            AvoidfrmActivated = 0
            frmmisadop.Close()
            frmmisadop.frmmisadop_FormClosed(Nothing, Nothing)
        End If

        ' intBuff stays 0 when the typed text matches no item. The text then falls back to
        ' Items(0), which exists because an empty combo exited earlier.
        For intCounter = 0 To cmbAssessmentyr.Items.Count - 1
            If cmbAssessmentyr.Text = cmbAssessmentyr.Items(intCounter) Then
                intBuff = 1
                Exit For
            End If
        Next

        If intBuff = 0 Then cmbAssessmentyr.Text = cmbAssessmentyr.Items(0)

        If GST_Software = 1 Then
            Call frmMain.load_taxPayer_combo(lststatus, True)
        Else
            Call load_status_combo(lststatus, False)

            'when checking lstcleared remove all status matched with assessment year..(except, o-cleared, d-default, r-settled, q-arrears)

            intCounter = 0
            ' The index advances only when an item is kept, because RemoveAt shifts later items
            ' down. For example, removing index 3 moves the old index 4 to 3, which is tested
            ' next.
            Do While intCounter <= lststatus.Items.Count - 1
                If stat_as_yr_block(lststatus.Items(intCounter), cmbAssessmentyr.Text, True) = True Then
                    Call lststatus.Items.RemoveAt(intCounter)
                Else
                    intCounter = intCounter + 1
                End If
            Loop
        End If

        ' These two entries take indexes 0 and 1, so the checking loops below start at 2.
        lststatus.Items.Insert(0, "[Select All]")
        lststatus.Items.Insert(1, "[Select None]")

        If GST_Software = 0 Then
            ' Saved status IDs are read from the user info grid under "MISStatusList". An empty
            ' result checks every real status; otherwise SelectMISListBasedCompInfo applies the
            ' saved IDs.
            Call GetCompInfoFromGrid(MDIItax.Msfg_UserInfo, "MISStatusList", strstatusid, "", Nothing)
            If Trim(strstatusid) = vbNullString Then

                If lststatus.Items.Count > 0 Then
                    For intCounter = 2 To lststatus.Items.Count - 1
                        lststatus.SetItemChecked(intCounter, True)
                    Next intCounter
                End If
            Else
                Call SelectMISListBasedCompInfo(strstatusid, lststatus)
            End If

            ' The Leave handler is called by hand so the new checks are processed at once.
            Call lststatus_Leave(lststatus, New System.EventArgs())
        Else
            If lststatus.Items.Count > 0 Then
                For intCounter = 2 To lststatus.Items.Count - 1
                    lststatus.SetItemChecked(intCounter, True)
                Next intCounter
            End If
        End If

        Dim strAssessyr As String

        ' Takes the text before the first hyphen, so "2023-24" gives "2023". With no hyphen, Mid
        ' gets a length of -1 and the error goes to LABEL1.
        strAssessyr = Mid(Trim(cmbAssessmentyr.Text), 1, InStr(1, Trim(cmbAssessmentyr.Text), "-") - 1)

        Call SetMisConnection(strAssessyr)

        Dim i As Integer
        ' The arrays are blanked only while the list still holds items.
        If Lst_AssessDetail.Items.Count <> 0 Then
            For i = LBound(ARR_AssessDetail) To UBound(ARR_AssessDetail)
                ARR_AssessDetail(i) = ""
            Next
        End If

        If Lst_CompDetail.Items.Count <> 0 Then
            For i = LBound(ARR_CompDetail) To UBound(ARR_CompDetail)
                ARR_CompDetail(i) = ""
            Next
        End If

        Call Lst_AssessDetail.Items.Clear()
        Call Lst_AssessDetail.ResetText()

        Call Lst_CompDetail.Items.Clear()
        Call Lst_CompDetail.ResetText()

        ' The lists reload only after the connection has moved to the chosen year.
        Call ListBoxLoad()

        Exit Sub
LABEL1:
        msglog(Err.Description & Space(10) & "cmbAssessmentyr_Click", False, True)
    End Sub

End Class
