' Shows the application's About box and, on request, a diagnostics panel, and builds the support
' report sent from that panel. On load, form_load_manual styles and positions the labels and
' derives the registration, license and evaluation text from shared module state and the common
' helper object. Pressing F5 or double-clicking the icon runs imgicon_DblClick_Event, which
' enlarges the form, fills txtUserdata with paths, version and drive keys, and calls filecount.
' filecount uses num_to_alpha to produce a two-character code that becomes the version suffix.
' PrepareUserReport turns that panel text, several logs and machine details into a tagged payload,
' writes it to UserReport.txt and launches an external uploader with the file. Unless
' ForOtherInfoUPdate is set, the report body starts from txtUserdata.Text, so the panel should be
' filled first.
#Enable Warning BC42105, BC42105, BC42104, BC42104, BC42105, BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105, BC42105, BC42104, BC42104 ' Function doesn't return a value on all code paths
Option Strict Off
Option Explicit On
Imports ADODB
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class frmAbout
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' When nonzero, imgicon_DblClick_Event skips filecount, so the MIS counters keep their earlier
	''' values and the version suffix is whatever lblfilecount already holds.
	''' </summary>
	Public ForSplErrReport As Byte
	''' <summary>
	''' Form height and top in twips, saved by imgicon_DblClick_Event before it enlarges the form;
	''' cmdUserclose_Click converts them back to pixels to restore the compact layout.
	''' </summary>
	Dim iPrevHeight As Integer
	Dim iPrevTop As Integer
	
	''' <summary>
	''' Raw row counts from the current-year and previous-year MIS tables, set by filecount before
	''' they are compared with folder file counts; PrepareUserReport sends them as IT_CY_MIS and
	''' IT_PY_MIS when reporting to the web.
	''' </summary>
	Dim CurYrTaxFile_MIS As Integer
	Dim PrevYrTaxFile_MIS As Integer

	''' <summary>
	''' Service-tax counterparts, reported as ST_CY_MIS and ST_PY_MIS; filecount does not set them.
	''' </summary>
	Dim CurYrServTaxFile_MIS As Integer
	Dim PrevYrServTaxFile_MIS As Integer
	
	''' <summary>
	''' Closes the About box; like every handler here, it logs errors through msglog instead of
	''' raising them.
	''' </summary>
	Private Sub Cmdok_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdok.Click

        On Error GoTo ErrHandler
        If Not Me.IsHandleCreated Then Me.Select()
        Me.Close()

        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "frmAbout_cmdOK_Click")
    End Sub
	
	''' <summary>
	''' Sends a manual registration report to the web. The button is disabled for the duration to
	''' block repeat clicks, and it is re-enabled on both the normal path and the error path.
	''' </summary>
	Private Sub cmdRepToWeb_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRepToWeb.Click
		On Error GoTo ErrHandler
		cmdRepToWeb.enabled = False
		' ToWeb is True and the request is not automatic, with no important-error or
		' payment-reminder section. bForXMLErr is 0, so the uploader is launched. The caller is
		' "Registration" with no upload list, and REPORTWEB_REQUEST is MANUAL.
		PrepareUserReport(True, False, False, False, 0, False, "Registration", "", False, False, "MANUAL") 'Report to web...

		cmdRepToWeb.enabled = True
		
		Exit Sub
ErrHandler: 
		cmdRepToWeb.enabled = True
		msglog(Err.Description & Space(10) & "cmdRepToWeb_Click")
	End Sub
	
	Private Sub frmAbout_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
		Dim KeyCode As Integer = eventArgs.KeyCode
		Dim Shift As Integer = eventArgs.KeyData \ &H10000
		On Error GoTo ErrHandler
		
		' F5 opens the panel the same way a double-click on the icon does, but only while the
		' panel is hidden. This matters because filecount appends to lblfilecount, so a second run
		' without closing the panel would add a second code.
		If KeyCode = System.Windows.Forms.Keys.F5 Then
			If Not fraUserdata.Visible Then imgicon_DoubleClick(imgicon, New System.EventArgs())
		End If
		
		If KeyCode = 0 Then eventArgs.Handled = True
		
		Exit Sub
ErrHandler: 
		msglog(Err.Description & Space(10) & "frmAbout_KeyDown")
	End Sub
	
	Public Sub frmAbout_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		On Error GoTo ErrHandler


        ' form_load_manual is public and has its own re-entry guard, so running it from here and
        ' also calling it directly performs the setup once while IsfrmAboutLoad stays 1.
        form_load_manual()


		Exit Sub
ErrHandler: 
		msglog(Err.Description & Space(10) & "frmAbout_Load")
	End Sub
	
	''' <summary>
	''' Builds the two-character count code shown after the version. For the current year and then
	''' the previous year, it takes the larger of two counts: the files in that year's data folder
	''' and the rows in the matching MIS table. Each result goes to num_to_alpha, which appends one
	''' character to lblfilecount. With MISCountOnly True, the folder counts are skipped and stay
	''' zero, so only the table counts matter. lblfilecount is only appended to, so it has to be
	''' cleared between runs; form_load_manual and cmdUserclose_Click do that.
	''' </summary>
	Private Sub filecount(Optional ByRef MISCountOnly As Boolean = False)
		Dim CurYrMISCount, CurYrFileCount, PrevYrFileCount, PrevYrMISCount As Integer
		On Error GoTo ErrHandler
		
		Dim CurPath As String
		
		Dim FileCount1, FileCount3, CurYear, PrevYear As String
        Dim fso As Scripting.FileSystemObject
		Dim rsFilecacu As ADODB.Recordset
		
		rsFilecacu = New ADODB.Recordset
        fso = New Scripting.FileSystemObject
		' For a product year such as 2024-2025, the first four characters give 2024, so CurYear
		' becomes 2023-2024, which is the previous year's folder name despite the variable's name.
		CurYear = CStr(Val(Mid(defeault_ay_current_product, 1, 4)) - 1) & "-" & Mid(defeault_ay_current_product, 1, 4)
		PrevYear = "MIS"
		
		' The 4th and 9th characters are the last digits of both years. For example, 2024-2025
		' gives 45, so the current table is MIS45; the same step on CurYear gives 34 and table
		' MIS34.
		FileCount1 = Mid(defeault_ay_current_product, 4, 1) & Mid(defeault_ay_current_product, 9, 1)
		' GST builds read from a separate data root. In both cases the folder name is the year
		' string itself.
		If GST_Software = 1 Then
			CurPath = fso.BuildPath(GSTdata_folder_path, defeault_ay_current_product)
		Else
			CurPath = fso.BuildPath(data_folder_path, defeault_ay_current_product)
		End If
		If fso.FolderExists(CurPath) And Not MISCountOnly Then
			' CShort raises on counts above 32767, which sends control to the handler before any
			' code character is appended.
			CurYrFileCount = CShort(Ret_File_Count(CurPath))
		End If
		
		FileCount3 = Mid(CurYear, 4, 1) & Mid(CurYear, 9, 1)
		If GST_Software = 1 Then
			CurPath = fso.BuildPath(GSTdata_folder_path, CurYear)
		Else
			CurPath = fso.BuildPath(data_folder_path, CurYear)
		End If
		If fso.FolderExists(CurPath) And Not MISCountOnly Then
			PrevYrFileCount = CShort(Ret_File_Count(CurPath))
		End If
		
		' The table name is built by concatenating the MIS prefix with the two digits. Count(*)
		' returns a single row, so the EOF check normally passes.
		rsFilecacu.Open("Select Count(*) from " & PrevYear & FileCount1, ConCommonMIS, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
		If Not rsFilecacu.EOF Then
			CurYrMISCount = rsFilecacu.Fields(0).Value
		End If
		
		
		' The raw table count is stored before the comparison further down, so the reported MIS
		' figure never includes folder files.
		CurYrTaxFile_MIS = CurYrMISCount
		rsFilecacu.Close()
		
		' The previous-year table is read for non-GST builds, and for GST builds only when CurYear
		' starts at 2017 or later. Otherwise PrevYrMISCount stays 0 and PrevYrTaxFile_MIS keeps
		' its earlier value.
		If GST_Software = 0 Or (GST_Software = 1 And Val(Mid(CurYear, 1, 4)) >= 2017) Then
			
			rsFilecacu.Open("Select count(*) from " & PrevYear & FileCount3, ConCommonMIS, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
			If Not rsFilecacu.EOF Then
				PrevYrMISCount = rsFilecacu.Fields(0).Value
			End If
			
			PrevYrTaxFile_MIS = PrevYrMISCount
			rsFilecacu.Close()
		End If

		' The current-year character is appended first and the previous-year character second. For
		' example, counts of 120 and 15 give "C2".
		If CurYrFileCount > CurYrMISCount Then CurYrMISCount = CurYrFileCount

		num_to_alpha(CurYrMISCount)

		If PrevYrFileCount > PrevYrMISCount Then PrevYrMISCount = PrevYrFileCount
        
        num_to_alpha(PrevYrMISCount)

		' Places lblfilecount just right of lblexeversion and 22 units lower, converting through
		' the form's user scale in both directions.
		lblfilecount.Left = VB6.ToPixelsUserX(VB6.FromPixelsUserX(lblexeversion.Left, 0, 7071.06, 502) + VB6.FromPixelsUserWidth(lblexeversion.Width, 7071.06, 502), 0, 7071.06, 502)
		lblfilecount.Top = VB6.ToPixelsUserY(VB6.FromPixelsUserY(lblexeversion.Top, 0, 3116.33, 301) + 22, 0, 3116.33, 301)
		
		rsFilecacu = Nothing
		fso = Nothing

		Exit Sub
ErrHandler: 
		msglog(Err.Description & Space(10) & "filecount")
		' close_recordsetcommon closes the recordset if the error left it open.
		close_recordsetcommon(rsFilecacu, 0, 0, False)
	End Sub
	
	''' <summary>
	''' Appends one character for a count. From 0 to 40, the count is banded in tens as digits: 0
	''' gives "0", 1–10 give "1", and so on up to 31–40, which give "4". Above 4000, the result is
	''' always "Z". A negative count matches no case and appends nothing. The parameter is ByRef but
	''' is never changed here.
	''' </summary>
	Private Sub num_to_alpha(ByRef filecount As Integer)
		Dim i As Integer
		Dim fcount As Double
		
		On Error GoTo ErrHandler
		
		If filecount <= 40 Then
			Select Case filecount
				Case 0
					lblfilecount.Text = lblfilecount.Text & "0"
				Case 1 To 10
					lblfilecount.Text = lblfilecount.Text & "1"
				Case 11 To 20
					lblfilecount.Text = lblfilecount.Text & "2"
				Case 21 To 30
					lblfilecount.Text = lblfilecount.Text & "3"
				Case 31 To 40
					lblfilecount.Text = lblfilecount.Text & "4"
			End Select
		Else
			
			If filecount > 40 And filecount <= 1000 Then
				' For 41–1000, the loop picks the first i where count/50 is at most i and appends
				' Chr(64+i), giving A through T. For example, 41 gives 0.82, so "A"; 120 gives
				' 2.4, so i=3 and "C"; 1000 gives 20, so "T".
				fcount = filecount / 50
				For i = 1 To 20
					If fcount <= i Then
						lblfilecount.Text = lblfilecount.Text & CStr(Chr(64 + i))
						Exit For
					End If
				Next 
			Else
				
				If filecount <= 4000 Then
					' For 1001–4000, the first i where count/500 is at most i gives Chr(82+i). Any
					' count here is above 2*500, so i starts at 3 and the letters run U through Z.
					' For example, 1200 gives 2.4 and "U", 2600 gives 5.2 and "X", and 4000 gives
					' 8 and "Z".
					fcount = filecount / 500
					For i = 1 To 8
						If fcount <= i Then
							lblfilecount.Text = lblfilecount.Text & CStr(Chr(82 + i))
							Exit For
						End If
					Next 
				Else
					lblfilecount.Text = lblfilecount.Text & "Z"
				End If
			End If
		End If
		
		Exit Sub
ErrHandler: 
		msglog(Err.Description & Space(10) & "num_to_alpha")
	End Sub
	
	Private Sub frmAbout_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		On Error GoTo ErrHandler
		
		' Resetting the flag lets the next form_load_manual run fully, and the form is removed
		' from the list that form_load_manual added it to.
		IsfrmAboutLoad = 0
		
		Unset_loadedformslist(Me.Name)
		
		Exit Sub
ErrHandler: 
		msglog(Err.Description & Space(10) & "frmAbout_Unload")
	End Sub
	
	''' <summary>
	''' Prepares the report without the web parts. With ToWeb False, no query URL, MIS counts or
	''' data-path details are added, but the payload is still written and the uploader still
	''' launched because bForXMLErr defaults to 0. The extra parentheses pass False by value into
	''' the ByRef parameter.
	''' </summary>
	Private Sub cmdCopy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCopy.Click
		On Error GoTo ErrHandler
		cmdCopy.enabled = False
		PrepareUserReport((False))
		cmdCopy.enabled = True
		
		Exit Sub
ErrHandler: 
		cmdCopy.enabled = True
		msglog(Err.Description & Space(10) & "frmAbout_cmdCopy_Click")
	End Sub
	
	''' <summary>
	''' Reverses imgicon_DblClick_Event. It restores the saved height and top, hides the panel,
	''' shows the short version label again, re-enables OK, and clears lblfilecount so the next
	''' opening starts a fresh code.
	''' </summary>
	Private Sub cmdUserclose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdUserclose.Click
		On Error GoTo ErrHandler
		cmdok.enabled = True
		Me.Height = VB6.TwipsToPixelsY(iPrevHeight)
		Me.Top = VB6.TwipsToPixelsY(iPrevTop)
		lblfilecount.Text = ""
		fraUserdata.Visible = False
		lblexeversion.Visible = True

		Exit Sub
ErrHandler: 
		msglog(Err.Description & Space(10) & "cmdUserclose_Click")
	End Sub
	
	Private Sub imgicon_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles imgicon.DoubleClick
		On Error GoTo ErrHandler
		
		' True makes filecount use both folder and table counts. The short version label is then
		' hidden because the panel shows the full version line.
		imgicon_DblClick_Event((True))
		
		lblexeversion.Visible = False

		Exit Sub
ErrHandler: 
		msglog(Err.Description & Space(10) & "imgicon_DblClick")
	End Sub
	
	''' <summary>
	''' Lays out the panel, then builds txtUserdata.Text from top to bottom as label-colon-value
	''' lines. The lines cover registration file paths, app path, version with count code, batch
	''' number, release, data and user paths with their network names, backup path, drive keys and,
	''' for non-GST builds, a section added by the helper object. Each step rewrites the whole text,
	''' so statement order is line order. caniE is saved at the start and restored only in the error
	''' handler.
	''' </summary>
	Public Sub imgicon_DblClick_Event(Optional ByRef FileCountinEXEVer As Boolean = False)
		Dim RetParam2 As Integer
		On Error GoTo ErrHandler
		Dim Str1Array() As String
		Dim UBoundstr1Array, iFileNum As Integer
		Dim tempstr As String
		Dim fso As Scripting.FileSystemObject
		Dim RetParam1, num2fopen, file_open_for_key As Integer
		Dim param2 As String

        Dim sTemp() As String = New String(10) {}

		Dim STR, param1, CurUserFilePath, regCount, CursorString As String
		Dim niswth As Integer
		Dim bPrevCaniE As Boolean

        ' Sizes are handled in twips; the form grows by 3000 twips to make room for the panel.
        iPrevHeight = VB6.PixelsToTwipsY(Me.Height)
		iPrevTop = VB6.PixelsToTwipsY(Me.Top)
		Me.Height = VB6.TwipsToPixelsY(iPrevHeight + 3000)
		
		bPrevCaniE = caniE
		cmdok.enabled = False
		
		fraUserdata.Left = 0
		fraUserdata.Top = 0
		' The panel fills the form except for 450 twips of height and 75 of width, converted into
		' the form's user scale.
		fraUserdata.Height = VB6.ToPixelsUserHeight(VB6.PixelsToTwipsY(Me.Height) - 450, 3116.33, 301)
		fraUserdata.Width = VB6.ToPixelsUserWidth(VB6.PixelsToTwipsX(Me.Width) - 75, 7071.06, 502)
		txtUserdata.Left = VB6.TwipsToPixelsX(200)
		txtUserdata.Top = VB6.TwipsToPixelsY(200)
		txtUserdata.Width = VB6.TwipsToPixelsX(VB6.FromPixelsUserWidth(fraUserdata.Width, 7071.06, 502) - 400)
		cmdCopy.Top = VB6.TwipsToPixelsY(VB6.FromPixelsUserHeight(fraUserdata.Height, 3116.33, 301) - (200 + VB6.PixelsToTwipsY(cmdCopy.Height)))
		cmdUserclose.Top = cmdCopy.Top
		txtUserdata.Height = VB6.TwipsToPixelsY((VB6.PixelsToTwipsY(cmdCopy.Top) - 400))
		
		' cmdUserclose starts two thirds of the way through the width left after both buttons,
		' offset by cmdCopy's width. For example, a 6000-twip panel with two 1200-twip buttons
		' gives 2*3600/3 + 1200 = 3600 twips.
		cmdUserclose.Left = VB6.TwipsToPixelsX(((2 * (VB6.FromPixelsUserWidth(fraUserdata.Width, 7071.06, 502) - VB6.PixelsToTwipsX(cmdCopy.Width) - VB6.PixelsToTwipsX(cmdUserclose.Width))) / 3) + VB6.PixelsToTwipsX(cmdCopy.Width))
		cmdRepToWeb.Top = cmdCopy.Top
		cmdRepToWeb.Left = txtUserdata.Left
		' cmdRepToWeb lines up with the text box, and cmdCopy sits 500 twips to its right.
		cmdCopy.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(cmdRepToWeb.Left) + VB6.PixelsToTwipsX(cmdRepToWeb.Width) + 500)
		
		' Centres the enlarged form vertically within the main form's height.
		Me.Top = VB6.TwipsToPixelsY(((VB6.PixelsToTwipsY(frmmain.Height) - VB6.PixelsToTwipsY(Me.Height)) / 2))
		fso = New Scripting.FileSystemObject
		
		txtUserdata.Text = ""
        fraUserdata.Visible = True
        ' filecount has to run before the Exe Version line further down, which reads
        ' lblfilecount.Text.
        If ForSplErrReport = 0 Then
            If FileCountinEXEVer = True Then
                Me.filecount(False)
            Else
                Me.filecount(True)
            End If
        End If

        ' If Ulist.txt exists, it is read in binary into an 11-element string array. Entries 1 to
        ' 4 are passed through Encrypt with mode 1 before they are shown or checked.
        tempstr = curdir1 & "\Ulist.txt"
        txtUserdata.Text = "Ofniger Path" & Space(3) & ":" & Space(2)

        If fso.FileExists(tempstr) Then
            iFileNum = FreeFile()
            FileOpen(iFileNum, tempstr, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)
            ' The handle is kept in file_open_for_key so the error handler can close the file if
            ' reading fails.
            file_open_for_key = iFileNum
            FileGet(iFileNum, sTemp)
            CursorString = sTemp(1)
            niswth = 1
            regCount = Encrypt(CursorString, niswth)

            ' A path missing on disk gets a (Missing) suffix. For entry 1, this check runs only
            ' when not working over the network.
            If STaxRunInNW = False Then
                If Not fso.FileExists(regCount) Then
                    regCount = regCount & " (Missing)"
                End If
            End If

            ' The helper's registry folder and file name are removed from the shown path, compared
            ' case-insensitively.
            txtUserdata.Text = txtUserdata.Text & Replace(regCount, CommonObj.get_WinRegFoldName_fromDll & "\" & CommonObj.get_regFileName_fromDll, "", 1, -1, CompareMethod.Text) & vbCrLf

            CursorString = sTemp(2)
            niswth = 1
            regCount = Encrypt(CursorString, niswth)
            ' A non-blank entry 2 is shown; a blank one makes entry 3 show instead. In network
            ' mode, entry 2 is the primary path and entry 4 is a "|"-separated list of further
            ' paths. Each list item gets its own indented line unless it is blank, contains "?",
            ' or equals the primary path ignoring case, so "P|Q?|R" with primary P adds only R.
            If Not Trim(regCount) = "" Then
                If STaxRunInNW = True Then
                    param2 = Trim(regCount)

                    If Not fso.FileExists(regCount) Then
                        regCount = regCount & " (Missing)"
                    End If

                    CursorString = sTemp(4)
                    niswth = 1
                    param1 = Encrypt(CursorString, niswth)
                    If Not Trim(param1) = "" Then
                        Str1Array = Split(param1, "|")

                        If param1 = "" Then
                            UBoundstr1Array = -1
                        Else
                            UBoundstr1Array = UBound(Str1Array)
                        End If

                        For num2fopen = LBound(Str1Array) To UBoundstr1Array
                            If Not Trim(Str1Array(num2fopen)) = "" And InStr(1, Str1Array(num2fopen), "?") = 0 Then
                                If UCase(Trim(Str1Array(num2fopen))) <> UCase(Trim(param2)) Then
                                    If fso.FileExists(Trim(Str1Array(num2fopen))) Then
                                        regCount = regCount & vbCrLf & Space(20) & Trim(Str1Array(num2fopen))
                                    Else
                                        regCount = regCount & vbCrLf & Space(20) & Trim(Str1Array(num2fopen)) & " (Missing)"
                                    End If
                                End If
                            End If
                        Next

                    End If
                End If
                ' Removes the helper's registry folder followed by a fixed file name,
                ' case-insensitively, from the combined path text.
                txtUserdata.Text = txtUserdata.Text & Space(20) & Replace(regCount, CommonObj.get_WinRegFoldName_fromDll & "\" & "CAERP_RF.txt", "", 1, -1, CompareMethod.Text) & vbCrLf & vbCrLf
            Else
                CursorString = sTemp(3)
                niswth = 1
                regCount = Encrypt(CursorString, niswth)
                txtUserdata.Text = txtUserdata.Text & Space(20) & regCount & vbCrLf & vbCrLf
            End If

            FileClose(iFileNum)
            file_open_for_key = 0
        Else
            txtUserdata.Text = txtUserdata.Text & vbCrLf & vbCrLf
		End If
		CurUserFilePath = curdir1
		If STaxRunInNW = True Then CurUserFilePath = CurUserFilePath & " (Network)"
		
		txtUserdata.Text = txtUserdata.Text & "App Path" & Space(7) & ":" & Space(2) & CurUserFilePath & vbCrLf
		
		' A local app path gets a second line with its UNC form from the helper, which also fills
		' param1; param1 is shown in parentheses when it is not empty. A path already starting
		' with \\ gets only a blank line.
		If Mid(curdir1, 1, 2) <> "\\" Then
			param1 = ""
			param2 = ""
			
			param2 = CommonObj.GetGivenPathUNCname_InDll(curdir1, param1)
			If Not param1 = "" Then
				txtUserdata.Text = txtUserdata.Text & Space(20) & param2 & " (" & param1 & ")" & vbCrLf & vbCrLf
			Else
				txtUserdata.Text = txtUserdata.Text & Space(20) & param2 & vbCrLf & vbCrLf
			End If
		Else
			txtUserdata.Text = txtUserdata.Text & vbCrLf
		End If

		txtUserdata.Text = txtUserdata.Text & "Exe Version" & Space(4) & ":" & Space(2)
		' The shown version is the file version, a dot and the count code, so it ends in something
		' like .C2. PrepareUserReport sends the same composition as EXEVersion.
		CurUserFilePath = Fileversion_Info & "." & lblfilecount.Text
		
		txtUserdata.Text = txtUserdata.Text & CurUserFilePath & vbCrLf & vbCrLf
		
		txtUserdata.Text = txtUserdata.Text & "Batch No" & Space(7) & ":" & Space(2) & batchno & vbCrLf & vbCrLf
		
		txtUserdata.Text = txtUserdata.Text & "Release" & Space(9) & ":" & Space(2)
		
		tempstr = curdir1 & "\miscdb\BatchNum.txt"
		STR = ""
		' Only the release value is wanted; the other ByRef slots receive empty strings.
		GetBatchNumNExeNumFromFile(tempstr, "", "", STR, "") 'Curbatchno, CurExeno - they are not so urgent infos, so no more effort to get these info.
		txtUserdata.Text = txtUserdata.Text & STR & vbCrLf & vbCrLf
		
		If Not GST_Software = 1 Then
			txtUserdata.Text = txtUserdata.Text & "Tax Data" & Space(7) & ":" & Space(2)
			txtUserdata.Text = txtUserdata.Text & data_folder_path & vbCrLf
		Else
			txtUserdata.Text = txtUserdata.Text & "GST Data" & Space(7) & ":" & Space(2)
			txtUserdata.Text = txtUserdata.Text & data_folder_path & "\GstData" & vbCrLf
		End If
		
		txtUserdata.Text = txtUserdata.Text & Space(22)
		
		param1 = ""
		param2 = ""
		' For GST builds, GstData is appended after the UNC lookup of the data root, matching the
		' local path shown just above.
		If GST_Software = 1 Then
			param2 = CommonObj.GetGivenPathUNCname_InDll(data_folder_path, param1) & "\GstData"
		Else
			param2 = CommonObj.GetGivenPathUNCname_InDll(data_folder_path, param1)
		End If
		
		If Not param1 = "" Then
			txtUserdata.Text = txtUserdata.Text & param2 & " (" & param1 & ")" & vbCrLf & vbCrLf
		Else
			txtUserdata.Text = txtUserdata.Text & param2 & vbCrLf & vbCrLf
		End If
		
		txtUserdata.Text = txtUserdata.Text & "User Data" & Space(6) & ":" & Space(2)
		param1 = ""
		' Only the param1 output is used here; the returned UNC name is discarded.
		CommonObj.GetGivenPathUNCname_InDll(Miscdb_Folder_Path, param1)
		If Not param1 = "" Then
			txtUserdata.Text = txtUserdata.Text & Miscdb_Folder_Path & " (" & param1 & ")" & vbCrLf & vbCrLf
		Else
			txtUserdata.Text = txtUserdata.Text & Miscdb_Folder_Path & vbCrLf & vbCrLf
		End If
		
		txtUserdata.Text = txtUserdata.Text & "APP User Data" & Space(2) & ":" & Space(2)
		txtUserdata.Text = txtUserdata.Text & CurUserAPPpath & vbCrLf & vbCrLf
		
		txtUserdata.Text = txtUserdata.Text & "Backup Path" & Space(3) & ":" & Space(2)
		' Reads the periodic backup path from the server-settings grid into tempstr, reusing the
		' variable that held the Ulist path.
		GetCompInfoFromGrid(MDIItax.Msfg_ServerSetting, "PeriodicBackupPath", tempstr, "", Nothing)
		If Not tempstr = "" Then
			txtUserdata.Text = txtUserdata.Text & tempstr & vbCrLf & vbCrLf
		Else
			txtUserdata.Text = txtUserdata.Text & vbCrLf & vbCrLf
		End If

		' The drive-key block is added only when at least one fixed drive was listed.
		CursorString = GetAllDriveComputerKey()
		If CursorString <> "" Then txtUserdata.Text = txtUserdata.Text & CursorString & vbCrLf & vbCrLf
		
		If Not GST_Software = 1 Then
			txtUserdata.Text = txtUserdata.Text & "Welrezo CA-ERP Path" & Space(1) & ":" & Space(2)
			RetParam1 = 0
			' For non-GST builds, the helper receives the whole text and returns it with its own
			' section added, so this has to remain the last append.
			txtUserdata.Text = CommonObj.txtuserdata_fromDll(txtUserdata.Text, CByte(1), CByte(2), CByte(0), RetParam1, RetParam2)
		End If

        fso = Nothing
		Exit Sub
ErrHandler: 
        ' caniE is restored only on this error path.
        caniE = bPrevCaniE
        msglog(Err.Description & Space(10) & "imgicon_DblClick_Event")
        ' file_open_for_key is nonzero only while Ulist.txt is open, so only a failure during that
        ' read closes a file here.
        If file_open_for_key Then FileClose(file_open_for_key)

    End Sub
	
	''' <summary>
	''' Builds a support payload of tagged elements and passes it to ReportToWeb.exe through
	''' UserReport.txt. Unless ForOtherInfoUPdate is set, the body holds the panel text, CA details,
	''' optional payment-reminder details, settings, identifiers, the error log and the tails of two
	''' log files, and it goes through Encrypt mode 0 as one string. Machine, browser, antivirus,
	''' SQL and registration details follow. ToWeb adds a query URL, MIS counts and data-path
	''' details. A nonzero bForXMLErr writes the file without launching the uploader.
	''' </summary>
	Public Sub PrepareUserReport(ByRef ToWeb As Boolean, Optional ByRef autoRequest As Boolean = False, Optional ByRef ReportImpErr As Boolean = False, Optional ByVal ReportPayRemCount As Boolean = False, Optional ByVal bForXMLErr As Byte = 0, Optional ByVal ForOtherInfoUPdate As Boolean = False, Optional ByVal calledfrom As String = "Registration", Optional ByVal UploadfileList As String = "", Optional ByVal immediate_response As Boolean = False, Optional ByVal no_error_case As Boolean = False, Optional ByVal reportweb_rqrdFor As String = "", Optional ByRef avoid_reporttocol As Boolean = False)
		Dim bChrome As Boolean
		On Error GoTo ErrHandler
		
		Dim Addl As String = ""
		Dim ReportColFlag As String = ""
		Dim CursorString As String = ""
		Dim ReportString As String = ""
		Dim ErrLogData As String = ""
		Dim fso As Scripting.FileSystemObject = New Scripting.FileSystemObject
		Dim ReportData As String = ""
		Dim DP_Detail_File_Name As String = ""
		Dim Sharestring As String = ""
		Dim AntiVirusInfo As String = ""
		Dim rwidtoweb As String = ""
		Dim server_type As String = ""
		Dim Server_name As String = ""
		Dim ssql_username As String = ""
		Dim sqlsrvdb As String = ""
		Dim BuildURL As String = ""
		Dim curCptKey As String = ""
		
		Dim STR As String
		Dim URL As String
		Dim CurregParam1, curReg_KEY As String
		Dim Serialno, CompanyKey, filepath As String
        Dim LinexeAndAntivirus, IEVersion, NoAutoUpdate, Auto_or_Manual As String
		Dim No_of_Anti_Virus As String
		Dim rcdcount As String
		Dim i, FileopenNo, iOpenFileNo, pcname As Integer
		Dim name_version As Integer
		Dim Err_data_report As Boolean
		
		' Automatic requests are dropped entirely when BigFirmLic is positive.
		If BigFirmLic > 0 And autoRequest = True Then Exit Sub
        URL = getURL(False, False, True, 10000, "")

        If Not ForOtherInfoUPdate Then
			ReportString = txtUserdata.Text & vbCrLf & vbCrLf & CADetailsRep2web() & vbCrLf
			If ReportPayRemCount Then ReportString = ReportString & vbCrLf & GetPayRemDetails() & vbCrLf
			
			' "$?$" is appended after each opening bracket tag in the body, and it is also passed
			' to the helper together with the body.
			CursorString = "$?$"
			ReportString = ReportString & vbCrLf & "[OFNIGER]" & CursorString
			Call CommonObj.get_reportString_fromDll(ReportString, CursorString)
			ReportString = ReportString & vbCrLf & "[/OFNIGER]"
		End If

		Serialno = frmmain.Label1(13).Text
        CompanyKey = lblckey.Text
        ' The key is padded with A to eight characters and split 4-4. A short key XY12 becomes
        ' XY12-AAAA, and anything beyond eight characters is cut off.
        CurregParam1 = CommonObj.REG_KEY_CRYPT_InDll(CommonObj.get_pccode_InDLL(True), 0)

        CurregParam1 = Mid(CurregParam1 & "AAAAAAAA", 1, 8)
        CurregParam1 = Mid(CurregParam1, 1, 4) & "-" & Mid(CurregParam1, 5)
		curReg_KEY = CurregParam1

        ' Each query value goes through AsciiEncrypt with its own tag string. The EXEVersion value
        ' uses the same version-plus-code composition as the panel.
        If ToWeb Then
			BuildURL = URL & "/reporterror.aspx?"
			STR = "Serial=" & AsciiEncrypt(Serialno, 0, "PrepareUserReport_1")
			STR = STR & "&SaralRegCode=" & AsciiEncrypt(curCptKey, 0, "PrepareUserReport_2")
			STR = STR & "&CompKey=" & AsciiEncrypt(CompanyKey, 0, "PrepareUserReport_3")
			STR = STR & "&oldKey=" & AsciiEncrypt(curReg_KEY, 0, "PrepareUserReport_4")
			STR = STR & "&Addl=" & AsciiEncrypt(Addl, 0, "PrepareUserReport_5")
			STR = STR & "&APPCODE=" & AsciiEncrypt("SARAL", 0, "PrepareUserReport_6")
			STR = STR & "&batch_no=" & AsciiEncrypt(batchno, 0, "PrepareUserReport_7")
			STR = STR & "&EXEVersion=" & AsciiEncrypt(Fileversion_Info & "." & lblfilecount.Text, 0, "PrepareUserReport_8")
			STR = STR & "&REPORTENCRYPT=" & AsciiEncrypt("ASCII", 0, "PrepareUserReport_9")
			STR = STR & "&pcname=" & AsciiEncrypt(GetAppPCName(), 0, "PrepareUserReport_10")
			BuildURL = BuildURL & STR
		End If
		If Not ForOtherInfoUPdate Then
			ReportString = ReportString & vbCrLf & "[DEMOSETTING]Date: " & Encrypt(regQuery_A_Key(&H80000000, "od3bc", "Address", ""), 0) & vbCrLf & "dBaseAddress: " & Encrypt(regQuery_A_Key(&H80000000, "od3bc", "dBaseAddress", ""), 0) & vbCrLf & "pBaseAddress: " & Encrypt(regQuery_A_Key(&H80000000, "od3bc", "pBaseAddress", ""), 0) & vbCrLf & "eBaseAddress: " & Encrypt(regQuery_A_Key(&H80000000, "od3bc", "eBaseAddress", ""), 0)
			
			ReportString = ReportString & vbCrLf & "dateformat: " & getSystemDateFormat() & "[/DEMOSETTING]"
			ReportString = ReportString & vbCrLf & "[YOURINF]" & CursorString
			
			' The same identifiers are repeated in plain form inside the body, which is encrypted
			' as a whole further down.
			STR = ""
			STR = " Serial=" & Serialno
			STR = STR & "& SaralRegCode=" & curCptKey
			STR = STR & "& CompKey=" & CompanyKey
			STR = STR & "& oldKey=" & curReg_KEY
			STR = STR & "& Addl=" & Addl
			STR = STR & "& APPCODE=SARAL"
			STR = STR & "& batch_no=" & batchno
			ReportString = ReportString & STR
			ReportString = ReportString & vbCrLf & "[/YOURINF]"
			
			If Not ReportPayRemCount Then
				filepath = CurUserAPPpath & "\ErrReport.log"

                ' When ErrReport.log exists, automatic requests that are not important-error
                ' reports include it only if CanShowMessage allows IMP_ERR_REPORT. Manual and
                ' important-error requests always include it. Including it stores today's date
                ' under IMP_ERR_REPORT in the all-user grid and queues a DelErrReport element
                ' naming the log path.
                If fso.FileExists(filepath) Then
                    If ReportImpErr = False And autoRequest = True Then
                        If CanShowMessage("IMP_ERR_REPORT", 1, 2) = False Then
                            Err_data_report = False
                        Else
                            Err_data_report = True
                        End If
                    Else
                        Err_data_report = True
                    End If

                    If Err_data_report = True Then
                        ErrLogData = ""
                        ReportString = ReportString & vbCrLf & "[importantError]" & CursorString
                        ErrLogData = ModFilter.GetTop50SpecialErrors()
                        ReportString = ReportString & vbCrLf & ErrLogData & "[/importantError]"
                        SaveCompInfoToGrid(MDIItax.Msfg_AllUser, "IMP_ERR_REPORT", VB6.Format(Today, "dd-mmm-yyyy"), "", Nothing, False, False, False)
                        ReportData = ReportData + "<DelErrReport>" + filepath + "</DelErrReport>"
                    End If
                End If

                ErrLogData = ""

                ' Any open special log handle is closed and reset before the report goes out.
                If SpecialLOGNUM <> 0 Then
                    FileClose((SpecialLOGNUM))
                    SpecialLOGNUM = 0
                End If
            End If
			
			' The tails of ReadPdf.LOG and DownloadMail.log are left out of important-error and
			' payment-reminder reports.
			If Not ReportImpErr And Not ReportPayRemCount Then
                filepath = fso.BuildPath(curdir1, "ReadPdf.LOG")
                If fso.FileExists(filepath) Then
                    ReportString = ReportString & vbCrLf & "[READPDFLOG]" & CursorString
                    Lstlog.Items.Clear()
                    Lstlog.ResetText()
                    FileopenNo = FreeFile()
                    FileOpen(FileopenNo, filepath, OpenMode.Input, OpenAccess.Default, OpenShare.Shared, -1)
                    iOpenFileNo = FileopenNo

                    ' Non-blank lines are collected in the list box Lstlog, which is cleared
                    ' before each file.
                    Do While Not EOF(FileopenNo)
                        rcdcount = LineInput(FileopenNo)
                        If Not Trim(rcdcount) = "" Then
                            Lstlog.Items.Add(rcdcount)
                        End If
                    Loop
                    ' Keeps the last 51 lines, using pcname as the start index. With 80 lines, the
                    ' start is 80-1-50=29, so indices 29 to 79 are included; with 51 or fewer
                    ' lines, all are included.
                    If Lstlog.Items.Count - 1 <= 50 Then
                        pcname = 0
                    Else
                        pcname = Lstlog.Items.Count - 1 - 50
                    End If

                    For i = (pcname) To Lstlog.Items.Count - 1
                        ErrLogData = ErrLogData & Lstlog.Items.Item(i) & vbCrLf
                    Next

                    ReportString = ReportString & vbCrLf & ErrLogData & "[/READPDFLOG]"

                    ' iOpenFileNo tracks the open handle for the error handler and is reset after
                    ' each close.
                    FileClose(FileopenNo)
                    iOpenFileNo = 0
				End If
				
				filepath = fso.BuildPath(curdir1 & "\SupportPrg\Mails", "DownloadMail.log")
				If fso.FileExists(filepath) Then 
					
					ReportString = ReportString & vbCrLf & "[DownloadMail]" & CursorString
					Lstlog.Items.Clear()
					Lstlog.ResetText()
					FileopenNo = FreeFile()
					FileOpen(FileopenNo, filepath, OpenMode.Input, OpenAccess.Default, OpenShare.Shared, -1)
					iOpenFileNo = FileopenNo
					
					Do While Not EOF(FileopenNo)
						rcdcount = LineInput(FileopenNo)
						If Not Trim(rcdcount) = "" Then 
							Lstlog.Items.Add((rcdcount))
						End If
					Loop 
					
					If Lstlog.Items.Count - 1 <= 50 Then 
						pcname = 0
					Else
						pcname = Lstlog.Items.Count - 1 - 50
					End If
					
					ErrLogData = ""
					For i = (pcname) To Lstlog.Items.Count - 1
						ErrLogData = ErrLogData & Lstlog.Items.Item(i) & vbCrLf
					Next 
					
					ReportString = ReportString & vbCrLf & ErrLogData & "[/DownloadMail]"
					
					FileClose(FileopenNo)
					iOpenFileNo = 0
				End If
			End If
			' Encrypt mode 0 is applied once to the finished body, so anything appended to
			' ReportString after this point would be left out of it.
			ReportString = Encrypt(ReportString, 0)
		End If
        ' From here on, the elements are added as plain text; only the reportString element
        ' carries the encrypted body.
        NoAutoUpdate = gridToString(MDIItax.Msfg_UserInfo, ">", "#", "/", 0, 0)
        If autoRequest = True Then
            Auto_or_Manual = "AUTO"
        Else
            Auto_or_Manual = "MANUAL"
        End If

        ' Manual requests pass 0 and automatic ones pass 1. The call fills AntiVirusInfo and
        ' returns the installed-programs text.
        If Not autoRequest Then
            No_of_Anti_Virus = Split_java_AntiVirus_And_Report(0, AntiVirusInfo)
        Else
            No_of_Anti_Virus = Split_java_AntiVirus_And_Report(1, AntiVirusInfo)
        End If


        LinexeAndAntivirus = "<reportString>" & ReportString & "</reportString>" & "<UnreginfoPath>" & CommonObj.get_UnreginfoPath_fromDll & "</UnreginfoPath>" & "<ExtentFilePath>" & CommonObj.get_ExtentFilePath_fromDll & "</ExtentFilePath>" & "<HDKEYS>" & RetHD_SlNo(1, 0, "") & "</HDKEYS>" & "<COMPINFOFILECONTENT>" & NoAutoUpdate & "</COMPINFOFILECONTENT>" & "<REQUEST>" & Auto_or_Manual & "</REQUEST>" & "<Installed_Programs>" & No_of_Anti_Virus & "</Installed_Programs>"
        LinexeAndAntivirus = LinexeAndAntivirus & "<REPORTWEB_REQUEST>" & reportweb_rqrdFor & "</REPORTWEB_REQUEST>"

        ' GetChromeVersion sets bChrome, and when it is True the version is labelled as Chrome.
        IEVersion = GetChromeVersion(bChrome, False, "")
        If bChrome Then IEVersion = "Chrome - " & IEVersion
        Dim PINFO_FOR_REPORTWEB As String = Ret_PINFO_for_RptWeb()
        LinexeAndAntivirus = LinexeAndAntivirus & "<PINFO_Details>" & PINFO_FOR_REPORTWEB & "</PINFO_Details>"
        LinexeAndAntivirus = LinexeAndAntivirus & "<AntiVirus>" & AntiVirusInfo & "</AntiVirus>"

        Dim Sql_Installed As String = Report_SQL_Installed()
        LinexeAndAntivirus = LinexeAndAntivirus & "<sql_server>" & Sql_Installed & "</sql_server>"
        name_version = netwrk_path_count()
        LinexeAndAntivirus = LinexeAndAntivirus & "<nw_path_count>" & CStr(name_version) & "</nw_path_count>"

        LinexeAndAntivirus = LinexeAndAntivirus & "<ChromeVersion>" & IEVersion & "</ChromeVersion>"
        LinexeAndAntivirus = LinexeAndAntivirus & "<DefaultBrowser>" & GetDefaultBrowserof_PC_and_Software() & "</DefaultBrowser>"
        LinexeAndAntivirus = LinexeAndAntivirus & "<Apppcname>" & GetAppPCName() & "</Apppcname>"
        If ForOtherInfoUPdate Then
            LinexeAndAntivirus = LinexeAndAntivirus & "<CalledFrom>" & calledfrom & "</CalledFrom>"
        End If
        ' ReportData holds the DelErrReport element only when the error log was included.
        If Not Trim(ReportData) = "" Then
            LinexeAndAntivirus = LinexeAndAntivirus + ReportData
        End If

        If Not ReportImpErr And Not ReportPayRemCount Then
            ' Feature-count elements and path details are added for general reports, not for
            ' important-error or payment-reminder ones.
            LinexeAndAntivirus = LinexeAndAntivirus & "<ReportFeatureCount>TRUE</ReportFeatureCount><MiscPath>" & Miscdb_Folder_Path & "</MiscPath><HighAY>2024-2025</HighAY><DataPath>" & data_folder_path & "</DataPath><ServiceTax>" & ServiceTax_data_folder_path & "</ServiceTax><MisFeatureCountConst>" & GetGlobalConstantValue("FeatureIdentity", "") & "</MisFeatureCountConst><nonMisFeatureCountConst>" & GetGlobalConstantValue("NonMIS_FeatureIdentity", "") & "</nonMisFeatureCountConst>"
        End If

        If UnRegister = True Then
            LinexeAndAntivirus = LinexeAndAntivirus & "<IsRegistered>UnRegistered</IsRegistered>"
        Else
            LinexeAndAntivirus = LinexeAndAntivirus & "<IsRegistered>Registered - " & CommonObj.get_HighestRegYear_fromDll & "</IsRegistered>"
        End If
        If ToWeb = True Then
            LinexeAndAntivirus = LinexeAndAntivirus & "<BuildURL>" & BuildURL & "</BuildURL>"
        End If

        If ToWeb = True Then
            If Not ForOtherInfoUPdate Then
                LinexeAndAntivirus = LinexeAndAntivirus & "<IT_CY_MIS>" & CurYrTaxFile_MIS & "</IT_CY_MIS>"
                LinexeAndAntivirus = LinexeAndAntivirus & "<IT_PY_MIS>" & PrevYrTaxFile_MIS & "</IT_PY_MIS>"
                LinexeAndAntivirus = LinexeAndAntivirus & "<ST_CY_MIS>" & CurYrServTaxFile_MIS & "</ST_CY_MIS>"
                LinexeAndAntivirus = LinexeAndAntivirus & "<ST_PY_MIS>" & PrevYrServTaxFile_MIS & "</ST_PY_MIS>"
            End If
            Dim NetWorkState As String = isNetworkfold(data_folder_path)
            Dim local_folder_path, network_folder_path As String
            ' Derives local and network forms of the data path. A NETWORK path is already the
            ' network form, a MAP_NET path is first resolved to its UNC name, and any other path
            ' is taken as local with its UNC form looked up.
            If UCase(NetWorkState) = "NETWORK" Then
                local_folder_path = GetLocalPath(data_folder_path, 1)
                network_folder_path = data_folder_path
            ElseIf UCase(NetWorkState) = "MAP_NET" Then
                network_folder_path = CommonObj.GetGivenPathUNCname_InDll(data_folder_path)
                local_folder_path = GetLocalPath(network_folder_path, 1)
            Else
                local_folder_path = data_folder_path
                network_folder_path = CommonObj.GetGivenPathUNCname_InDll(data_folder_path)
            End If
            LinexeAndAntivirus = LinexeAndAntivirus & "<Datapath_Local>" & local_folder_path & "</Datapath_Local>"
            LinexeAndAntivirus = LinexeAndAntivirus & "<Datapath_Network>" & network_folder_path & "</Datapath_Network>"
            LinexeAndAntivirus = LinexeAndAntivirus & "<Def_AY>" & "2024-2025" & "</Def_AY>"
            LinexeAndAntivirus = LinexeAndAntivirus & "<Def_AYGST>" & "2023-2024" & "</Def_AYGST>"

            Call Merge_DP_Detail_FIles(DP_Detail_File_Name, Sharestring)
            ' The merged data-path details have #, $ and | rewritten to ~, ` and ^^ before being
            ' embedded.
            Sharestring = Replace(Sharestring, "#", "~")
            Sharestring = Replace(Sharestring, "$", "`")
            Sharestring = Replace(Sharestring, "|", "^^")

            LinexeAndAntivirus = LinexeAndAntivirus & "<DataPath_ID>" & DP_Detail_File_Name & "</DataPath_ID>"
            LinexeAndAntivirus = LinexeAndAntivirus & "<Old_DataPath_Details>" & Sharestring & "</Old_DataPath_Details>"

            LinexeAndAntivirus = LinexeAndAntivirus & "<UploadfileList>" & UploadfileList & "</Uploadfilelist>"
		End If
		
		If immediate_response = True Then LinexeAndAntivirus = LinexeAndAntivirus & "<immediate_response>" & "YES" & "</immediate_response>"
		
        ' custinforowid takes precedence with the SARAL prefix. Tdscustinforowid is used only when
        ' that is blank, and the element is empty when both are blank.
        If Trim(custinforowid) = "" Then
            If Not Trim(Tdscustinforowid) = "" Then
                rwidtoweb = "TDS :" & Tdscustinforowid
			End If
		Else
			rwidtoweb = "SARAL :" & custinforowid
		End If
		LinexeAndAntivirus = LinexeAndAntivirus & "<rwidtoweb>" & rwidtoweb & "</rwidtoweb>"

        If no_error_case = True Then
            LinexeAndAntivirus = LinexeAndAntivirus & "<NO_ERROR_CASE>" & "YES" & "</NO_ERROR_CASE>"
        End If

        Call Get_Dmfo(server_type, Server_name, ssql_username, sqlsrvdb)

        LinexeAndAntivirus = LinexeAndAntivirus & "<Dminfo>server_type :" + server_type + vbCrLf + "Server_name :" + Server_name + vbCrLf + "Sql_Username :" + ssql_username + vbCrLf + "Datapath :" + sqlsrvdb + "</Dminfo>"

        ' The whole payload is written as a single line, replacing any earlier UserReport.txt.
        filepath = CurUserAPPpath & "\UserReport.txt"
        FileopenNo = FreeFile()
        FileOpen(FileopenNo, filepath, OpenMode.Output, OpenAccess.Write, OpenShare.Shared)
        iOpenFileNo = FileopenNo

        PrintLine(FileopenNo, LinexeAndAntivirus)
        FileClose(FileopenNo)
        iOpenFileNo = 0

        ' Flags travel as suffixes on the file-path argument: $REPORTCOL_NOTREQ$ when
        ' avoid_reporttocol is set, followed by $FOROTHERINFOUPDATE$ for other-info updates. The
        ' uploader is launched only when bForXMLErr is 0.
        If avoid_reporttocol = True Then
            ReportColFlag = "$REPORTCOL_NOTREQ$"
        End If
        filepath = filepath & ReportColFlag
        If Not ForOtherInfoUPdate Then
            If bForXMLErr = 0 Then
                CheckAndShell(curdir1 & "\SupportPrg\ReportToWeb\ReportToWeb.exe", filepath, False, AppWinStyle.NormalFocus, -1, "")
            End If
        Else
            If bForXMLErr = 0 Then
                CheckAndShell(curdir1 & "\SupportPrg\ReportToWeb\ReportToWeb.exe", filepath & "$FOROTHERINFOUPDATE$", False, AppWinStyle.NormalFocus, -1, "")
            End If
        End If

        ' After a web report, the main form runs its internet-related process check.
        If ToWeb Then frmmain.CheckAndCallInternetRelatedProcess(False)

        fso = Nothing
		Exit Sub
ErrHandler: 
		msglog(Err.Description & Space(10) & "PrepareUserReport")

        ' Closes the log or output file if the error happened while it was open.
        If iOpenFileNo <> 0 Then FileClose(iOpenFileNo)
    End Sub
    ''' <summary>
    ''' Lists each fixed drive with an eight-character key. The helper's key for the drive letter is
    ''' passed through its key encoding, padded with A and cut to eight characters, giving lines of
    ''' drive name, five spaces and key. A header naming the PC and whether it is the network or
    ''' installed PC is added. Returns "" when no fixed drive is found or when an error occurs.
    ''' </summary>
    Private Function GetAllDriveComputerKey() As String
        Dim curdrive As String
        Dim objdrv As Scripting.Drive
        Dim sMsg As String
        GetAllDriveComputerKey = ""
        On Error GoTo ER
        sMsg = ""

        Dim fso As Scripting.FileSystemObject = New Scripting.FileSystemObject
        For Each objdrv In fso.Drives
            If objdrv.DriveType = Scripting.DriveTypeConst.Fixed Then
                curdrive = fso.GetDriveName(objdrv.Path)
                sMsg += vbCrLf & curdrive & Space(5) & Mid(CommonObj.REG_KEY_CRYPT_InDll(CommonObj.GetDriveKey_InDLL(Mid(curdrive, 1, 1)), 0) & "AAAAAAAA", 1, 8)
            End If
        Next
        If sMsg <> "" Then GetAllDriveComputerKey = "All drives available(" & pcname() & IIf(STaxRunInNW = True, ") Network PC", ") Installed PC") & ":" & sMsg
        fso = Nothing
        Exit Function
ER:
        msglog(Err.Description & Space(10) & "GetAllDriveComputerKey")
    End Function
    ''' <summary>
    ''' Reads the CA login file into MSFCAdetails2web, validates it and drops a trailing row whose
    ''' first column is blank. It then returns a header followed by name (column 5), membership
    ''' number (column 0) and email (column 6) for each row. Returns "" when the file is missing or
    ''' the grid has no rows; after an error the result is Nothing, which concatenates as empty.
    ''' </summary>
    Public Function CADetailsRep2web() As String
        On Error GoTo ercd
        Dim fso As Scripting.FileSystemObject

        Dim Str1Array(25) As String
        Dim i As Integer
        Dim sCADetailsString As String
        fso = New Scripting.FileSystemObject
        If fso.FileExists(data_folder_path & "\OtherData\CALogin_details.txt") Then
            Call FileReadWrite(data_folder_path & "\OtherData\CALogin_details.txt", True, 25, "", "RA", Str1Array, "", MSFCAdetails2web, "", "", False, False, "CADetailsRep2web", False, Nothing)
            Call ValidateCALoginFile(MSFCAdetails2web)
            If MSFCAdetails2web.Rows > 0 Then
                If (Trim(MSFCAdetails2web.TextMatrix(MSFCAdetails2web.Rows - 1, 0)) = "") Then MSFCAdetails2web.Rows = MSFCAdetails2web.Rows - 1
            Else
                Return ""
            End If
        Else
            Return "" : Exit Function
        End If
        sCADetailsString = "CA DETAILS" & Space(7) & ":" & Space(2)

        With MSFCAdetails2web
            For i = 0 To .Rows - 1
                sCADetailsString = sCADetailsString & vbCrLf & "Name - " & Trim(.TextMatrix(i, 5)) & vbCrLf & "Membership No - " & Trim(.TextMatrix(i, 0)) & vbCrLf & "eMial ID - " & Trim(.TextMatrix(i, 6))
            Next
        End With
        Return sCADetailsString : Exit Function
ercd:
        msglog(Err.Description & Space(10) & "CADetailsRep2web")
    End Function

    ''' <summary>
    ''' Expects a value of the form count|year and splits it at the last "|", so "7|abc" shows 7 as
    ''' the message count and abc as the renewal year. A non-empty value without "|" makes the Mid
    ''' length -1, which raises; the handler then logs it and the result is Nothing.
    ''' </summary>
    Private Function GetPayRemDetails() As String
        On Error GoTo ErrHandler
        Dim sPayRemCount As String = ""
        Dim sResult As String
        sResult = ""
        Call GetCompInfoFromGrid(MDIItax.Msfg_AppInfo, "ExtendPayBlock", sPayRemCount, "", Nothing)
        Call frmmain.GetDailyMsgCount(sPayRemCount)
        If sPayRemCount <> "" Then sResult = "Payment Reminder Details:" & vbCrLf & "    Daily Message Count     =   " & Mid(sPayRemCount, 1, InStrRev(sPayRemCount, "|") - 1) & vbCrLf & "    Renewal Assessment Year =   " & Mid(sPayRemCount, InStrRev(sPayRemCount, "|") + 1)
        Return sResult

        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "GetPayRemDetails")
    End Function

    Private Function DecideRegType(ByVal sReg As String, Optional ByVal isGST As Boolean = False) As String

        On Error GoTo ErrHandler
        DecideRegType = ""
        If UCase(Trim(sReg)) = "A" Then
            If Not isGST Then Return "  (Premium Edition)"
        ElseIf UCase(Trim(sReg)) = "B" Then
            If Not isGST Then Return "  (Standard Edition)"
        ElseIf UCase(Trim(sReg)) = "G" Then
            If isGST Then Return "  (Full Edition)" Else Return "  (Premium Edition)"
        ElseIf UCase(Trim(sReg)) = "H" Then
            If isGST Then Return "  (Full Edition)" Else Return "  (Standard Edition)"
        ElseIf UCase(Trim(sReg)) = "I" Or UCase(Trim(sReg)) = "T" Then
            If isGST Then Return "  (Full Edition)" Else Return "  (Basic Edition)"
        End If

        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "DecideregType")
    End Function

    ''' <summary>
    ''' IsServerLic 0 gives Desktop and any other value gives Server. A positive BigFirmType adds "
    ''' - B" and the number, so a server licence with type 3 reads "Server - B3".
    ''' </summary>
    Private Function Getlictype() As String
        On Error GoTo ErrHandler
        If IsServerLic = 0 Then
            If BigFirmType > 0 Then
                Getlictype = "Desktop - B" & CStr(BigFirmType)
            Else
                Getlictype = "Desktop"
            End If
        Else
            If BigFirmType > 0 Then
                Getlictype = "Server - B" & CStr(BigFirmType)
            Else
                Getlictype = "Server"
            End If
        End If
        Exit Function

ErrHandler:
        msglog(Err.Description & Space(10) & "Getlictype")
    End Function
    Public Function FormComponents() As System.ComponentModel.ComponentCollection
        FormComponents = components.Components
    End Function
    ''' <summary>
    ''' Sets up the About box once per opening. It registers the form, applies the re-entry guard,
    ''' sets colours and positions in the form's user scale, and fills the company key, license
    ''' lines, icons and titles. It then derives the registration and evaluation text and finally
    ''' sizes and centres the form. ForDemotempCnt together with lbldemo's text decides whether the
    ''' form grows to show the evaluation line.
    ''' </summary>
    Public Sub form_load_manual()
        Dim ChngdGSTCount, PrvsYrGSTCount As Integer

        On Error GoTo ErrH
        Dim fso As Scripting.FileSystemObject
        Dim clr1 As Integer
        Dim RegistrationCount_No_Ay As String
        Dim HghYrCurReg As Integer
        Dim RegType As String
        Dim miGetState As System.Reflection.MethodInfo

        Dim ForDemotempCnt As Boolean

        ForDemotempCnt = True

        ' The form is added to the loaded-forms list before the guard, so a repeated call still
        ' records it but does nothing else.
        Call set_loadedformslist(Me.Name)
        If IsfrmAboutLoad = 1 Then Exit Sub
        IsfrmAboutLoad = 1

        txtUserdata.AutoSize = False
        ' Gives the text box a fixed height, because imgicon_DblClick_Event sizes it explicitly
        ' later.
        txtUserdata.Height = VB6.TwipsToPixelsY(2895)


        fso = New Scripting.FileSystemObject

        RegType = ""

        clr1 = RGB(0, 0, 100)

        Me.BackColor = System.Drawing.ColorTranslator.FromOle(RGB(231, 227, 232))
        cmdok.BackColor = Me.BackColor

        lblexeversion.ForeColor = System.Drawing.ColorTranslator.FromOle(clr1)
        lblbatchno.ForeColor = System.Drawing.ColorTranslator.FromOle(clr1)
        lblTitle.ForeColor = System.Drawing.ColorTranslator.FromOle(clr1)
        lblDescription.ForeColor = System.Drawing.ColorTranslator.FromOle(clr1)
        lblckeyhead.ForeColor = System.Drawing.ColorTranslator.FromOle(clr1)
        lblckey.ForeColor = System.Drawing.ColorTranslator.FromOle(clr1)
        lblreg.ForeColor = System.Drawing.Color.Red

        If UnRegister Then
            lbllicense.Visible = False
            lbllicense_users.Visible = False
        End If

        ' These positions are converted to pixels from the form's user coordinate scale, the same
        ' 7071.06/502 and 3116.33/301 pairs used throughout the form.
        lblckeyhead.Top = VB6.ToPixelsUserY(1242, 0, 3116.33, 301)
        lblckey.Top = VB6.ToPixelsUserY(1242, 0, 3116.33, 301)
        lbllicense.Top = VB6.ToPixelsUserY(1035, 0, 3116.33, 301)
        lbllicense.ForeColor = System.Drawing.ColorTranslator.FromOle(clr1)
        lbllicense_users.Top = VB6.ToPixelsUserY(1035, 0, 3116.33, 301)
        lbllicense_users.ForeColor = System.Drawing.ColorTranslator.FromOle(clr1)
        lblDescription.Height = VB6.ToPixelsUserHeight(400, 3116.33, 301)
        lblDescription.Top = VB6.ToPixelsUserY(1507, 0, 3116.33, 301)
        lblDescription.Width = VB6.ToPixelsUserWidth(4670, 7071.06, 502)
        lblDescription.Left = VB6.ToPixelsUserX(VB6.FromPixelsUserX(lblbatchno.Left, 0, 7071.06, 502), 0, 7071.06, 502)

        lblmail.Height = VB6.ToPixelsUserHeight(300, 3116.33, 301)
        lblmail.Width = VB6.ToPixelsUserWidth(6000, 7071.06, 502)
        lblmail.Top = VB6.ToPixelsUserY(VB6.FromPixelsUserY(lblDescription.Top, 0, 3116.33, 301) + VB6.FromPixelsUserHeight(lblDescription.Height, 3116.33, 301), 0, 3116.33, 301)
        lblmail.Left = VB6.ToPixelsUserX(VB6.FromPixelsUserX(lblDescription.Left, 0, 7071.06, 502), 0, 7071.06, 502)
        lblmail.ForeColor = System.Drawing.ColorTranslator.FromOle(clr1)

        ' return_CompKey also fills RegType, which DecideRegType uses further down.
        lblckey.Text = return_CompKey("", "", "", 0, "", "", 0, RegType)

        ' The license lines are filled for non-GST builds, and for GST builds only when the
        ' current-year or previous-year GST registration option is positive.
        If (GST_Software = 1 And (CommonObj.get_GST_reg_option_fromDll > 0 Or CommonObj.get_PrevYearGST_reg_option_fromDll > 0)) Or Not GST_Software = 1 Then
            lbllicense.Text = "License Type: " & Getlictype()
            lbllicense_users.Text = "Licensed Users: " & CommonObj.get_ServerLicCount_InDll
        End If

        imgicon.Image = ImageFromFile(curdir1 & "\Icons\ico7ico.ico")
        If GST_Software = 1 Then
            Me.Icon = New System.Drawing.Icon(curdir1 & "\Icons\GST_win.ico")
            Me.Text = "About Welrezo GST"
            imgicon.Image = ImageFromFile(curdir1 & "\Icons\GST_About.bmp")
        Else
            Me.Icon = New System.Drawing.Icon(curdir1 & "\Icons\ico7ico.ico")
            Me.Text = "About Welrezo CA-ERP"
        End If

        fso = Nothing


        If GST_Software = 1 Then
            Me.lblTitle.Text = "Welrezo GST"
        Else
            Me.lblTitle.Text = "Welrezo CA-ERP" & vbCrLf & "Income Tax Computation Application"
        End If
        Me.lblTitle.AutoSize = True

        Me.lblDescription.Text = "Northwind Tax Systems" & vbCrLf & "12 Example Road, Sample Town - 000 000"
        Me.lblmail.Text = "info@northwind.example" & vbCrLf & "www.northwind.example"

        Me.lblbatchno.Text = Me.lblbatchno.Text & batchno
        cmdok.Top = VB6.ToPixelsUserY(2207, 0, 3116.33, 301)
        Me.Height = VB6.TwipsToPixelsY(4207)

        Me.Width = VB6.TwipsToPixelsX(7000)
        lbldemo.Top = VB6.ToPixelsUserY(VB6.FromPixelsUserY(lblmail.Top, 0, 3116.33, 301) + VB6.FromPixelsUserHeight(lblmail.Height, 3116.33, 301) + 100, 0, 3116.33, 301)
        HghYrCurReg = CommonObj.get_HighestRegYear_curProduct_fromDll
        ' A highest registered year N is shown as N-(N+1), for example 100 becomes 100-101.
        ' Non-GST builds also require a registration option other than 4. GST builds show FY,
        ' while non-GST builds show AY plus the edition from DecideRegType.
        If (GST_Software = 0 And CommonObj.get_reg_option_fromDll <> CByte(4) And HghYrCurReg > 0) Or (GST_Software = 1 And HghYrCurReg > 0) Then

            RegistrationCount_No_Ay = CStr(HghYrCurReg) & "-" & CStr(HghYrCurReg + 1)

            If GST_Software = 1 Then
                lblreg.Text = "Registered for FY " & RegistrationCount_No_Ay
            Else
                lblreg.Text = "Registered for AY " & RegistrationCount_No_Ay
                lblreg.Text = lblreg.Text & DecideRegType(RegType)
            End If
            lblreg.ForeColor = System.Drawing.ColorTranslator.FromOle(clr1)
            lblreg.Font = VB6.FontChangeBold(lblreg.Font, True)
            lblreg.Font = VB6.FontChangeSize(lblreg.Font, 10)
            lblreg.ForeColor = System.Drawing.ColorTranslator.FromOle(3279488)
        Else
            lblreg.Text = "Unregistered Copy"
        End If

        lblreg.Left = VB6.ToPixelsUserX(VB6.FromPixelsUserX(lblbatchno.Left, 0, 7071.06, 502), 0, 7071.06, 502)


        If GST_Software = 0 Then
            If UnRegister Then
                ' An unregistered non-GST copy with demo headroom qualifies here, meaning a save
                ' or e-return limit that is positive and above its count. For such a copy,
                ' Control.GetState with argument 2 is invoked through reflection on the main
                ' form's lblreg(1), and its result chooses between Unregistered and Temporarily
                ' Registered.
                If (CommonObj.get_DemoExtentSavingLimit_fromDll > 0 And CommonObj.get_DemoExtentSavingLimit_fromDll > CommonObj.get_DemoExtentSavingCount_fromDll) _
                            Or (CommonObj.get_DemoExtentEreturnLimit_fromDll > 0 And CommonObj.get_DemoExtentEreturnLimit_fromDll > CommonObj.get_DemoExtentEreturnCount_fromDll) Then

                    miGetState = GetType(System.Windows.Forms.Control).GetMethod("GetState", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic)
                    If miGetState.Invoke(frmmain.lblreg(1), New Object() {2}) = True Then
                        lblreg.Text = "Unregistered Copy"
                    Else
                        lblreg.Text = "Temporarily Registered"
                        lblreg.Font = VB6.FontChangeBold(lblreg.Font, True)
                        lblreg.Font = VB6.FontChangeSize(lblreg.Font, 10)
                        lblreg.ForeColor = System.Drawing.ColorTranslator.FromOle(3279488)
                        Setdemotempcounttolbl(False, True, "", Me)
                    End If
                Else
                    ' Otherwise demoremaindate drives lbldemo. Values 6–14 show 15 minus the value
                    ' as the remaining count, so 10 shows 5. A value of 15 or more shows expired.
                    ' A value of 5 or less hides the label and stops the form from growing for it.
                    If demoremaindate < 15 And demoremaindate > 5 Then
                        lbldemo.Text = CStr(15 - demoremaindate) & " Computation remaining...! Register quickly."
                    ElseIf demoremaindate >= 15 Then
                        lbldemo.Text = "Evaluation copy Expired. Register quickly."
                    ElseIf demoremaindate <= 5 Then
                        lbldemo.Visible = False
                        ForDemotempCnt = False
                    End If
                End If
            Else
                ' When Setdemotempcounttolbl returns False, the demo line is blanked, set to
                ' normal weight and moved up 60 units.
                If Setdemotempcounttolbl(False, True, "", Me) = False Then
                    lbldemo.Text = ""
                    lbldemo.ForeColor = System.Drawing.ColorTranslator.FromOle(clr1)
                    lbldemo.Font = VB6.FontChangeBold(lbldemo.Font, False)
                    lbldemo.Top = VB6.ToPixelsUserY(VB6.FromPixelsUserY(lbldemo.Top, 0, 3116.33, 301) - 60, 0, 3116.33, 301)
                End If
            End If
        Else
            ' A GST copy with no registration option in either year but a positive demo limit is
            ' shown as Temporarily Registered when ValidateGSTFileCount reports any nonzero
            ' changed or previous-year count.
            If (CommonObj.get_GST_reg_option_fromDll = 0 And CommonObj.get_PrevYearGST_reg_option_fromDll = 0 And CommonObj.get_DemoExtentSavingLimit_fromDll > 0) Then
                Call ValidateGSTFileCount("", "", True, False, False, ChngdGSTCount, -1, PrvsYrGSTCount, -1)
                If Not ChngdGSTCount = 0 Or Not PrvsYrGSTCount = 0 Then
                    lblreg.Text = "Temporarily Registered"
                End If
            End If
            If Setdemotempcounttolbl(False, True, "", Me) = False Then
                lbldemo.Text = ""
                lbldemo.ForeColor = System.Drawing.ColorTranslator.FromOle(clr1)
                lbldemo.Font = VB6.FontChangeBold(lbldemo.Font, False)
                lbldemo.Top = VB6.ToPixelsUserY(VB6.FromPixelsUserY(lbldemo.Top, 0, 3116.33, 301) - 60, 0, 3116.33, 301)
            End If

        End If

        lblexeversion.Text = "Exe Version:" & Fileversion_Info
        lblexeversion.BringToFront()
        lblfilecount.ForeColor = System.Drawing.ColorTranslator.FromOle(clr1)
        ' Clears the code so the panel's filecount starts from an empty label.
        lblfilecount.Text = ""

        ' Places OK 1000 twips in from the form's right edge.
        cmdok.Left = VB6.ToPixelsUserX(VB6.PixelsToTwipsX(Me.Width) - VB6.FromPixelsUserWidth(cmdok.Width, 7071.06, 502) - 1000, 0, 7071.06, 502)

        ' When the evaluation line is shown, the form grows by its height plus 300 and OK moves
        ' down by its height plus 150.
        If ForDemotempCnt = True And lbldemo.Text <> "" Then
            Me.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Me.Height) + VB6.FromPixelsUserHeight(lbldemo.Height, 3116.33, 301) + 300)
            cmdok.Top = VB6.ToPixelsUserY(VB6.FromPixelsUserY(cmdok.Top, 0, 3116.33, 301) + VB6.FromPixelsUserHeight(lbldemo.Height, 3116.33, 301) + 150, 0, 3116.33, 301)
        End If
        ' Centring comes last so it uses the final size.
        Me.CenterToScreen()
        Exit Sub
ErrH:
        msglog(Err.Description & Space(10) & "frmabout_form_load_manual")
    End Sub

   
End Class
