' Performs the one-time setup of frmMIS. It registers the form as loaded, sizes and decorates its
' input boxes, fills the assessment-year combo, selects the current AssYear, and applies
' resolution and colour settings. When GST_Software is 1, the year label becomes Financial Year
' and the status controls are hidden.
Option Strict Off
Option Explicit On

Imports ADODB
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class frmMIS
    Inherits System.Windows.Forms.Form
    Public Sub form_load_manual()
        On Error GoTo Err_Handler
        set_loadedformslist(Me.Name)
        ' Registration above runs on every call, but the rest runs only the first time, guarded by
        ' the shared IsfrmMISLoad flag.
        If IsfrmMISLoad = 1 Then Exit Sub
        IsfrmMISLoad = 1
        ' AutoSize is turned off so the heights set below take effect; at 96 DPI (15 twips per
        ' pixel), 360 twips is 24 pixels and 285 twips is 19 pixels.
        Txt_Assesedet_1.AutoSize = False
        Txt_compDet_1.AutoSize = False
        txt_Satus_1.AutoSize = False
        txtNamesearch.AutoSize = False
        Txt_Assesedet_1.Height = VB6.TwipsToPixelsY(360)
        Txt_compDet_1.Height = VB6.TwipsToPixelsY(360)
        txt_Satus_1.Height = VB6.TwipsToPixelsY(360)
        txtNamesearch.Height = VB6.TwipsToPixelsY(285)
        Call Set_Itemdata()
        load_asst_yr_combo(cmbAssessmentyr, False, "", "")
        cmbAssessmentyr.Text = AssYear
        Pic_Assess_Det.Image = ImageFromFile(curdir1 & "\icons\cmb3.ico")
        Pic_compDet.Image = ImageFromFile(curdir1 & "\icons\cmb3.ico")
        Pic_satatus.Image = ImageFromFile(curdir1 & "\icons\cmb3.ico")
        Pic_Assess_Det.BringToFront()
        Pic_compDet.BringToFront()
        Pic_satatus.BringToFront()
        resolution_settings()
        set_colors()
        cmbAssessmentyr.Text = AssYear
        If GST_Software = 1 Then
            LblAY.Text = "Financial Year"
            LblStat.Visible = False
            txt_Satus_1.Visible = False
            lststatus.Visible = False
            Pic_satatus.Visible = False
        End If
        Me.CenterToScreen()
        Me.Icon = New System.Drawing.Icon(curdir1 & "\icons\ico7ico.ico")
        Exit Sub
Err_Handler:
        msglog(Err.Description & Space(10) & "frmMIS_form_load_manual", False, True)
        ' A State of 1 means an open ADODB recordset, so the shared rst is closed only if the
        ' error left it open.
        If rst.State = 1 Then rst.Close()
    End Sub
    Public Sub Set_Itemdata()
        Try
            ' Attaches data values to the first four combo entries; entries 0 and 1 both carry 1.
            SetItemData(cmbAssessmentyr, 0, "1")
            SetItemData(cmbAssessmentyr, 1, "1")
            SetItemData(cmbAssessmentyr, 2, "2")
            SetItemData(cmbAssessmentyr, 3, "3")
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "Set_Itemdata", False, True)
        End Try
    End Sub
End Class
