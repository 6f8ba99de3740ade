' Part of the form that shows and lays out the frame for downloading JSON/XML files and importing
' them into data files, in either a single-file mode or a many-files mode driven by an Excel list
' of login details. LoadMassXML_LoadFrame sizes and centres the form around that frame, shows the
' controls for the chosen mode and fills the two assessment-year combos. BrowseExcelFile lets the
' user pick the filled Excel file and writes its path into a given text box. Both methods send any
' runtime error to msglog with their own name appended.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class frmblankforms
	Inherits System.Windows.Forms.Form

	Private Sub LoadMassXML_LoadFrame(Optional ByVal single_xml_import As Boolean = False)
		On Error GoTo ErrHand
		timeruserbtns.Enabled = True

		Me.Text = "ITR download & import"
		FraMassXMLdownload.Visible = True
		FraMassXMLdownload.BringToFront()
		FraMassXMLdownload.Left = 0
		FraMassXMLdownload.Top = 0

        ' Single mode trims 2500 twips from each side of the frame, about 167 pixels at 15 twips
        ' per pixel, because it shows fewer controls; mass mode uses the frame's full size.
        If single_xml_import = True Then
            Me.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(FraMassXMLdownload.Width) - 2500)
            Me.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(FraMassXMLdownload.Height) - 2500)

        Else
            Me.Width = FraMassXMLdownload.Width
            Me.Height = FraMassXMLdownload.Height
        End If

        ' Centres the form on the primary screen by halving the spare space; for example, a
        ' 1920-pixel-wide screen and an 800-pixel form give Left = 560.
        Me.Left = VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(Screen.PrimaryScreen.Bounds.Width) - VB6.PixelsToTwipsX(Me.Width)) / 2)
		Me.Top = VB6.TwipsToPixelsY((VB6.PixelsToTwipsY(Screen.PrimaryScreen.Bounds.Height) - VB6.PixelsToTwipsY(Me.Height)) / 2)

		If single_xml_import = True Then
			lblExcelTemplate.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.Width) - 500)
			lblExcelTemplate.Text = "The JSON/XML file will be downloaded from IT website, imported into a CA-ERP file and it will be stored in the data-path of the software."
			' Stacks each label directly below the one above it by adding top and height, so the
			' layout follows the description label's size.
			lblXMLay.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(lblExcelTemplate.Top) + VB6.PixelsToTwipsY(lblExcelTemplate.Height))
			lblXMLay.Text = "1. A.Y of JSON/XML file to be downloaded"

            lblImportAY.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(lblXMLay.Top) + VB6.PixelsToTwipsY(lblXMLay.Height))
            lblImportAY.Text = "2. Import to A.Y"

            cmbXMLay.Top = lblXMLay.Top
            cmbImportAY.Top = lblImportAY.Top

            lblExcelTemplate.Visible = True
            lblXMLay.Visible = True
            lblImportAY.Visible = True
            cmbXMLay.Visible = True
            cmbImportAY.Visible = True


            ' Only buttons 2 and 4 are placed and shown in single mode; mass mode shows buttons 2
            ' to 5 at their designer positions.
            PicUserBtns(2).Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(lblXMLay.Left) + 400)
            PicUserBtns(4).Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(cmbImportAY.Left) - 200)

            PicUserBtns(2).Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(lblImportAY.Top) + VB6.PixelsToTwipsY(lblImportAY.Height) + 400)
            PicUserBtns(4).Top = PicUserBtns(2).Top
            PicUserBtns(2).Width = VB6.TwipsToPixelsX(2130)
            PicUserBtns(4).Width = VB6.TwipsToPixelsX(2100)

            PicUserBtns(2).Visible = True
            PicUserBtns(4).Visible = True

        Else

            ' The doubled ampersand makes the label show a literal "&" instead of treating it as a
            ' mnemonic marker.
            lblExcelTemplate.Text = "You can download && import data from many e-return files at once. The JSON/XML file of each Assessee will be downloaded and imported into a separate CA-ERP file and will be stored in the data-path of the software."

            lblEXLdownld.Text = "1. Export Excel Format"
            lblFillLoginDetails.Text = "2. Fill the IT login details in the Excel file"

            lblExcelFile.Text = "3. Browse the filled Excel file"
            lblXMLay.Text = "4. A.Y of JSON/XML file to be downloaded"
            lblImportAY.Text = "5. Import to A.Y"

            Call SetlblHeight_Wordwrap(lblExcelTemplate)


            lblXMLay.Visible = True
            lblExcelFile.Visible = True
            txtLoginDetails.Visible = True
            lblExcelTemplate.Visible = True
            lblEXLdownld.Visible = True
            lblSteps.Visible = True
            lblFillLoginDetails.Visible = True
            cmbXMLay.Visible = True
            lblImportAY.Visible = True
            cmbImportAY.Visible = True

            PicUserBtns(4).Width = VB6.TwipsToPixelsX(2100)
            PicUserBtns(5).Width = VB6.TwipsToPixelsX(2100)

            PicUserBtns(2).Visible = True
            PicUserBtns(3).Visible = True
            PicUserBtns(4).Visible = True
            PicUserBtns(5).Visible = True
        End If

        ' These offsets are added to the current values, so every call of this method widens the
        ' label and shifts the combos a little further.
        lblXMLay.Width = lblXMLay.Width + 40
        cmbXMLay.Left = cmbXMLay.Left + 20
        cmbImportAY.Left = cmbXMLay.Left

        Call load_asst_yr_combo(cmbXMLay, False, Val(GetGlobalConstantValue("lowestEnabledYearXMLimport", "")), "")

		' Val stops at the first non-digit, so both sides compare as 2024; the first year entry is
		' dropped only when it starts with 2024 and the BlockConvertorImport constant equals 1.
		If Val(Mid(cmbXMLay.Items.Item(0), 1, 4)) = Val("2024-2025") Then
			If Val(GetGlobalConstantValue("BlockConvertorImport", "")) = 1 Then
				cmbXMLay.Items.RemoveAt(0)
			End If
		End If

		' If the combo holds no items, reading item 0 raises an error that jumps to ErrHand and
		' skips the rest of the setup.
		cmbXMLay.Text = cmbXMLay.Items.Item(0).ToString
		cmbXMLay.SelectedIndex = 0



        Call load_asst_yr_combo(cmbImportAY, False, Val(GetGlobalConstantValue("lowestEnabledYearXMLimport", "")), "")

        If Val(Mid(cmbImportAY.Items.Item(0), 1, 4)) = Val("2024-2025") Then
            If Val(GetGlobalConstantValue("BlockConvertorImport", "")) = 1 Then
                cmbImportAY.Items.RemoveAt(0)
            End If
        End If

        cmbImportAY.Text = cmbImportAY.Items.Item(0).ToString
        cmbImportAY.SelectedIndex = 0
		Exit Sub

ErrHand:
		Call msglog(Err.Description & Space(10) & ("LoadMassXML_LoadFrame"), False, True)
	End Sub
	Private Sub BrowseExcelFile(ByVal txtname As System.Windows.Forms.TextBox)
		On Error GoTo ErrHand
		' Clearing the name first means a cancelled dialog leaves it blank, and the check below
		' then leaves the text box unchanged, since the dialog result itself is not checked.
		CommonDialog1Open.FileName = ""

		CommonDialog1Open.Filter = "Excel (*.xls;*.xlsx;*.xlsm)|*.xls;*.xlsx;*.xlsm"
		CommonDialog1Open.ShowReadOnly = False
		CommonDialog1Open.CheckFileExists = True
		CommonDialog1Open.CheckPathExists = True
		CommonDialog1Open.RestoreDirectory = False
		CommonDialog1Open.Title = "Browse e-filing login details Excel"
		CommonDialog1Open.ShowDialog()
		
		If Trim(CommonDialog1Open.FileName) <> "" Then
			txtname.Text = CommonDialog1Open.FileName
		End If
		
		Exit Sub
ErrHand: 
		Call msglog(Err.Description & Space(10) & ("BrowseExcelFile"), False, True)
	End Sub
End Class
