' Holds shared helpers for four jobs: checking that a folder or file exists, testing leap years,
' placing tooltips over a grid, and reacting when a header combo's number grows. Each routine
' sends runtime errors to a handler that logs the message and the routine's name through msglog.
' After such an error, functions return False. tooltiphelpselect hides the tooltip label and
' picture box, lets displaytooltip fill them, and then widens them to fit the text. showtooltip
' places the label under the current cell and keeps it inside the grid and the screen. comboclick
' calls expandthehidden before changetoemp.
Option Strict Off
Option Explicit On
Imports ADODB
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Module modFunction
	
	' ************************************************************************************************
	' Returns true if the specified path exists.
	' ************************************************************************************************
	Public Function check_folder_create_if_not(ByRef FolderName As String, ByRef if_not_create As Boolean, Optional ByRef filename As String = "Nothing") As Boolean
		' On any error the result stays False, because nothing has assigned it yet.
		On Error GoTo check_folder_create_if_not_err
		Dim fs As Scripting.FileSystemObject
		fs = CreateObject("Scripting.FileSystemObject")
		
		If Not fs.FolderExists(FolderName) Then
			check_folder_create_if_not = False
			If if_not_create Then
				fs.CreateFolder(FolderName)
				check_folder_create_if_not = True
			End If
			
		Else
			check_folder_create_if_not = True
		End If
		
		' The literal "Nothing" is the default filename and means "folder only". With a real
		' filename, the result is True only if the folder exists (or was just created) and that
		' file exists in it. A folder created just now always has no file, so that case returns
		' False.
		If check_folder_create_if_not And filename <> "Nothing" Then
			If Not fs.FileExists(FolderName & "\" & filename) Then
				check_folder_create_if_not = False
			End If
		End If
		
		fs = Nothing
		Exit Function
check_folder_create_if_not_err: 
		Call msglog((Err.Description & Space(10) & "check_folder_create_if_not"), False, True)
	End Function
	
	' ************************************************************************************************
	'   Returns true if specified year is leap year
	' ************************************************************************************************
	Public Function isleapyear(ByRef yy As Integer) As Boolean
		On Error GoTo isleapyear_Error
		
		' Worked examples: 2024 is divisible by 4 but not by 100, so True. 1900 is divisible by 4
		' and 100 but not 400, so False. 2000 is divisible by 400, so True.
		If yy Mod 4 = 0 Then
			isleapyear = True
			' The empty Then branch keeps the True already set for years divisible by 400.
			If yy Mod 400 = 0 Then
			Else
				If yy Mod 100 = 0 Then Return False
			End If
		Else
			isleapyear = False
		End If
		Exit Function
isleapyear_Error: 
		Call msglog((Err.Description & Space(10) & "isleapyear"), False, True)
	End Function
	
	' ************************************************************************************************
	'   Shows the tooltip of the selected row
	' ************************************************************************************************
	Public Sub tooltiphelpselect(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByRef pictooltip As System.Windows.Forms.PictureBox, ByRef lbltooltip As System.Windows.Forms.Label) 'TO avoid duplicated tooltip
		On Error GoTo tooltiphelpselect_Error
		
		pictooltip.Visible = False
		lbltooltip.Visible = False
		' Both controls are hidden first, so the tooltip can only show when fullmode is set.
		If Not fullmode Then Exit Sub
		' Column 24 holds the row's tooltip text. A blank cell or "-" means there is no tooltip.
		If Trim(msfg1.TextMatrix(msfg1.Row, 24)) <> "" And Trim(msfg1.TextMatrix(msfg1.Row, 24)) <> "-" Then 
			
			Call displaytooltip(msfg1, msfg1.Row, pictooltip, lbltooltip, False)
			' Width is the text width from txtsettings in twips, plus 250 twips of padding,
			' converted to pixels. The label then gets the same width.
			pictooltip.Width = VB6.TwipsToPixelsX(txtsettings(Trim(lbltooltip.Text), frmmain, False, True) + 250)
			lbltooltip.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(pictooltip.Width))
		End If
		Exit Sub
tooltiphelpselect_Error: 
		Call msglog((Err.Description & Space(10) & "tooltiphelpselect"), False, True)
	End Sub
	
	Public Sub showtooltip(ByVal msfg1 As Object, ByVal tooltip As String, ByVal pictooltip As System.Windows.Forms.PictureBox, ByVal lbltooltip As System.Windows.Forms.Label, Optional ByVal fAvoidTooltip As Boolean = False)
		On Error GoTo showtooltip_Error
		
		If tooltip <> "" Then
			' WinForms labels treat a single & as a mnemonic prefix, so it is doubled to show it
			' literally.
			If InStr(1, tooltip, "&") > 0 Then
				tooltip = Replace(tooltip, "&", "&&")
			End If
			lbltooltip.Text = "  " & tooltip
			' msfgxmlerr sits inside a container, so the parent's top offset is added to reach
			' form coordinates.
			If msfg1.name = "msfgxmlerr" Then
				' Cell positions are in twips. Grid top plus cell top plus cell height places the
				' label just below the current cell.
				lbltooltip.Top = VB6.TwipsToPixelsY(msfg1.CellTop + VB6.PixelsToTwipsY(msfg1.Top) + msfg1.CellHeight) + msfg1.parent.top
			Else
				lbltooltip.Top = VB6.TwipsToPixelsY(msfg1.CellTop + VB6.PixelsToTwipsY(msfg1.Top) + msfg1.CellHeight)
			End If
			lbltooltip.Left = VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(msfg1.Left) + msfg1.CellLeft))
			
			lbltooltip.AutoSize = True
			lbltooltip.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(lbltooltip.Width) + 200) 'Padding
			' First the label is clamped to the grid's right edge, then to the screen width. The
			' check against 0 comes last because those shifts can push Left negative.
			If (VB6.PixelsToTwipsX(lbltooltip.Left) + VB6.PixelsToTwipsX(lbltooltip.Width)) > (VB6.PixelsToTwipsX(msfg1.Left) + VB6.PixelsToTwipsX(msfg1.Width)) Then
				lbltooltip.Left = VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(msfg1.Left) + VB6.PixelsToTwipsX(msfg1.Width) - VB6.PixelsToTwipsX(lbltooltip.Width)))
			End If
			lbltooltip.Height = VB6.TwipsToPixelsY((VB6.PixelsToTwipsY(lbltooltip.Height) + 50))
			If Not fAvoidTooltip Then
				lbltooltip.Visible = True
			End If
			
			If VB6.PixelsToTwipsX(lbltooltip.Left) + VB6.PixelsToTwipsX(lbltooltip.Width) > VB6.PixelsToTwipsX(Screen.PrimaryScreen.Bounds.Width) Then
				lbltooltip.Left = VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(Screen.PrimaryScreen.Bounds.Width) - VB6.PixelsToTwipsX(lbltooltip.Width)))
			End If
			If lbltooltip.Left < 0 Then lbltooltip.Left = 0
			lbltooltip.BringToFront()
			If Not fAvoidTooltip Then lbltooltip.Visible = True
			' The picture box takes the label's final bounds and acts as its backdrop.
			pictooltip.SetBounds(lbltooltip.Left, lbltooltip.Top, lbltooltip.Width, lbltooltip.Height)
			Call lstsalaryitems_position(1, lbltooltip)
		End If
		Exit Sub
showtooltip_Error: 
		Call msglog((Err.Description & " showtooltip "), False, True)
	End Sub
	
	''' <summary>
	''' oldvalue is only updated when the count rises. A lower value shows message 570 and leaves
	''' oldvalue unchanged. An equal value does nothing.
	''' </summary>
	Public Sub comboclick(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal cmbHead As System.Windows.Forms.ComboBox, ByRef oldvalue As Integer, ByVal hindex As String)
		'to decrease number of employees
		On Error GoTo comboclick_Error
		
		Dim value As Integer
		value = Val(cmbHead.Text)
		If value < oldvalue Then
			Call MsgWelrezo("570", "", "", "")
		End If
		If value > oldvalue Then
			
			Call expandthehidden(msfg1, hindex)
			
			Call changetoemp(msfg1, oldvalue, value, hindex, cmbHead)
			oldvalue = Val(cmbHead.Text)
		End If
		Exit Sub
comboclick_Error: 
		Call msglog((Err.Description & " comboclick "), False, True)
	End Sub
	
	Private Sub expandthehidden(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal hindex As String)
		On Error GoTo expandthehidden_Error
		
		Dim j As Integer
		' If no row's column 8 starts with hindex, the loop ends with j = Rows - 1, so the last
		' row is the one tested below.
		For j = 0 To msfg1.Rows - 2
			
			If Trim(Mid(Trim(msfg1.TextMatrix(j, 8)), 1, 1)) = hindex Then
				Exit For
			End If
		Next 
		' A "+" in column 0 marks a folded group, which is unfolded before rows are added.
		If Trim(msfg1.TextMatrix(j, 0)) = "+" Then
			
			Call unfoldwhenaddemployers(msfg1, j)
		End If
		Exit Sub
expandthehidden_Error: 
		Call msglog((Err.Description & " expandthehidden "), False, True)
	End Sub
End Module
