' Builds the launch parameters for an external file-search program, exports a list of PC names to
' a new Excel workbook, drives next/previous navigation between 3CD linked-window rows, and sets
' the file-edit save flags. Rows of the main grid that carry the marker "$%LW$%" in column 27 are
' copied into a newly loaded control-array grid whose index is kept in grd3CD, and navigation
' later reads that grid through grd3CD, so load3cdlinkwindowrows has to run first. The navigation
' routines scan forward or backward from a row. They skip hidden rows, and they skip rows whose
' linked sub-table is already the one shown in MDIItax.MsfgLinkedwindow. Every routine catches its
' own errors and reports them through msglog, adding its own name.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Module modFunction3
	
	
	''' <summary>
	''' Builds a string of "#Key$value|" pairs and passes it to FindFiles.exe. The keys are appended
	''' in this order: Datapath, Backuppath, Product, userdata, then the optional Filename, then
	''' Highest_asst_year and AdvanceSearch, then the optional Asst_year, PanSearch and
	''' InBackupOnly.
	''' </summary>
	Public Sub runfindfilesexe(Optional ByVal filename As String = "", Optional ByVal PanSrchRqd As Boolean = False, Optional ByVal InBackupOnly As Boolean = False)
		On Error GoTo Errorhandler
		Dim exclusivebkup_path As String
		Dim Org_periodic_bkp_path As String
		Dim FS As New Scripting.FileSystemObject
		
		Dim i As Integer
		
		Dim Param As String
		Dim DB_path As String
		Dim Dp_path As Integer
		Dim compname As String
        Dim Highest_year As String
        Dim productname As String
		exclusivebkup_path = ""
		Org_periodic_bkp_path = ""

        modTB.GetCompInfoFromGrid(MDIItax.Msfg_ServerSetting, "PeriodicBackupPath", Org_periodic_bkp_path, "", Nothing)

        Org_periodic_bkp_path = retutnbackUpPath(Org_periodic_bkp_path, False, "", "")


        modTB.GetCompInfoFromGrid(MDIItax.Msfg_ServerSetting, "EXTRNL_BKP_PATH", exclusivebkup_path, "", Nothing)

		' Removes only one trailing backslash, so "D:\Bkp\" becomes "D:\Bkp". The length check
		' keeps an empty path from being cut.
		If VB.Len(exclusivebkup_path) > 0 AndAlso VB.InStrRev(exclusivebkup_path, "\") = VB.Len(exclusivebkup_path) Then
			exclusivebkup_path = VB.Mid(exclusivebkup_path, 1, Len(exclusivebkup_path) - 1)
		End If
		
		
		If VB.Len(Org_periodic_bkp_path) > 0 AndAlso VB.InStrRev(Org_periodic_bkp_path, "\") = VB.Len(Org_periodic_bkp_path) Then
			Org_periodic_bkp_path = VB.Mid(Org_periodic_bkp_path, 1, Len(Org_periodic_bkp_path) - 1)
		End If
		
		' Unless InBackupOnly is set, the backup list has three comma-separated entries: the
		' periodic path, a fixed folder with "\tax" under the drive that get_available_drives
		' returns, and the external path. An empty external path leaves a trailing comma before
		' the "|".
		If InBackupOnly = False Then
			Org_periodic_bkp_path = "#Backuppath$" & Org_periodic_bkp_path & "," & FS.BuildPath(get_available_drives(curdir1), "Welrezo's mir bkup") & "\tax," & exclusivebkup_path & "|"
		Else
			Org_periodic_bkp_path = "#Backuppath$" & Org_periodic_bkp_path & "|"
		End If

		compname = modTB.pcname
        DB_path = data_folder_path

        ' Only rows whose column 0 reads DP are used. Column 1 supplies the path when column 6
        ' names this PC; otherwise column 4 does.
        For i = 0 To MDIItax.MSFG_DPList.Rows - 1
            If UCase(Trim(MDIItax.MSFG_DPList.TextMatrix(i, 0))) = "DP" Then
                If UCase(MDIItax.MSFG_DPList.TextMatrix(i, 6)) = UCase(compname) Then
                    Dp_path = 1
                Else
                    Dp_path = 4
                End If
                ' A path is added only if it is not already a whole entry in the comma
                ' list, so repeated DP rows add nothing.
                If InStr(1, "," & DB_path & ",", "," & MDIItax.MSFG_DPList.TextMatrix(i, Dp_path) & ",") = 0 Then
                    DB_path = DB_path & "," & MDIItax.MSFG_DPList.TextMatrix(i, Dp_path)
                End If
            End If
        Next

        If GST_Software = 0 Then
            productname = "CA-ERP"
        Else
            productname = "GST"
        End If

        ' For example, with data folder "C:\Data" and one extra DP path "D:\X", the string starts
        ' "#Datapath$C:\Data,D:\X|#Backuppath$...".
        Param = "#Datapath$" & DB_path & "|" & Org_periodic_bkp_path & "#Product$" & productname & "|#userdata$" & Miscdb_Folder_Path & "|"

		If filename <> "" Then
			Param = Param & "#Filename$" & filename & "|" ' Applying filter of file name if passed with the function.
		End If
		If GST_Software = 0 Then
			Param = Param & "#Highest_asst_year$2024-2025|"
		Else
			Param = Param & "#Highest_asst_year$2024-2025|"
		End If
		Param = Param & "#AdvanceSearch$YES|"

		' Derives an assessment year from the file name. For "ABCDE1234F_24-25.tax", the text
		' before the last ".tax" is "ABCDE1234F_24-25", the part after the last "_" is "24-25",
		' and since "24" is numeric it becomes "2024-2025". Characters 4 and 5 supply the second
		' year. Without an underscore or leading digits, no Asst_year is added.
		If PanSrchRqd Or InBackupOnly Then ' Opning Find file in Search by PAN mode as reqd
			If filename <> "" Then ' Appling filter of assesment year according to assesment year of the file which calles this function
				' The text compare also matches ".TAX". The cut uses the last occurrence.
				If InStr(filename, ".tax", VB.CompareMethod.Text) > 0 Then
					Highest_year = VB.Mid(filename, 1, InStrRev(filename, ".tax", , VB.CompareMethod.Text) - 1)
					If InStr(Highest_year, "_") > 0 Then
						Highest_year = VB.Mid(Highest_year, InStrRev(Highest_year, "_", , VB.CompareMethod.Text) + 1)
						If IsNumeric(VB.Mid(Highest_year, 1, 2)) = True Then
							Highest_year = "20" & VB.Mid(Highest_year, 1, 2) & "-" & "20" & VB.Mid(Highest_year, 4, 2)
							Param = Param & "#Asst_year$" & Highest_year & "|"
						End If
					End If
				End If
			End If
		End If
		If PanSrchRqd Then
			Param = Param & "#PanSearch$YES|"
		End If
		If InBackupOnly Then
			Param = Param & "#InBackupOnly$YES|"
		End If
        CheckAndShell(curdir1 & "\SupportPrg\FindFiles\FindFiles.exe", Param, False, AppWinStyle.NormalFocus, -1, "")
		Exit Sub
		
Errorhandler: 
		
		msglog((Err.Description & Space(TokenStatistics)) & "runfindfilesexe", False, True)
		
	End Sub
	
	''' <summary>
	''' Writes a bold heading in A1 and then one PC name per row from A2 down, splitting the
	''' comma-separated input. It then shows Excel to the user and drops the references, leaving the
	''' workbook open and unsaved.
	''' </summary>
	Public Sub Export_SoftwareOpenedPCNameList(ByVal pcnames As String)
		' Desc - Export Software opend PCName List In User List
		On Error GoTo Errorhandler
		
		Dim sIndex As Integer
        Dim xlSheet As Object
        Dim xlBook As Object
        Dim xlAppOpr As Object
        Dim arrsplit() As String
		Dim eind As Integer
		Dim rowNo As Integer

		CreateExcelappObject(xlAppOpr)
		xlAppOpr.Workbooks.add()
		xlBook = xlAppOpr.Workbooks(1)
		xlSheet = xlBook.Worksheets(1)
		' Adjusting column width and inserting Heading in Excel Sheet
		xlSheet.Cells(1, 1).columnwidth = 30
		xlSheet.Cells(1, 1).value = "Software currently running in below User PCs"
		xlSheet.Cells(1, 1).Font.Bold = True


        arrsplit = Split(pcnames, ",")
        ' Split of an empty string yields one empty element, so setting eind to -1 keeps an empty
        ' input from writing a blank row.
        If pcnames = "" Then
            eind = -1
        Else
            eind = UBound(arrsplit)
        End If

        rowNo = 2
        For sIndex = LBound(arrsplit) To eind
            xlSheet.Cells(rowNo, 1).value = arrsplit(sIndex)
            rowNo = rowNo + 1
        Next sIndex
		Erase arrsplit
		
		xlAppOpr.Visible = True
		xlAppOpr = Nothing
		xlSheet = Nothing
		xlBook = Nothing
		Exit Sub
		
Errorhandler: 
		Erase arrsplit
		
		msglog((Err.Description & Space(TokenStatistics)) & "Export_SoftwareOpenedPCNameList", False, True)
		
	End Sub
	
	'This function will add rows into cell for linkedwindow(3CD table) which data will be added in the particular row.
	Public Sub load3cdlinkwindowrows(ByVal msfg As AxwingridCAERPV1.Axwingrid)
		
		On Error GoTo Errorhandler
		
		Dim Grd_lnk As AxwingridCAERPV1.Axwingrid
		Dim a, i, rwNo As Integer

		' Loads a new grid into the MsfgInter control array at the next free index. It stores that
		' index in grd3CD, which the navigation routines later rely on, and empties the grid
		' before sizing it one column wider than the source.
		grd3CD = frmmain.MsfgInter.UBound + 1
		frmmain.MsfgInter.Load(CShort(grd3CD))
		frmmain.MsfgInter(grd3CD).Name = getArrayGridname(frmmain.MsfgInter(grd3CD).Name, grd3CD)
		frmmain.MsfgInter(grd3CD).Rows = 0
		frmmain.MsfgInter(grd3CD).Cols = 0
		
		Grd_lnk = frmmain.MsfgInter(grd3CD)
		Grd_lnk.Cols = msfg.Cols + 1
		
		' Copies only visible rows (nonzero height) that carry the linked-window marker, trimming
		' each cell. Skipped rows make copy indexes differ from source indexes. The source's
		' current row becomes the copy's current row.
		For a = 0 To msfg.Rows - 1
			If InStr(1, msfg.TextMatrix(a, 27), "$%LW$%", VB.CompareMethod.Text) > 0 Then
				If msfg.RowHeight(a) > 0 Then
					Grd_lnk.AddItem("")
					rwNo = Grd_lnk.Rows - 1
					
					For i = 0 To msfg.Cols - 1
						Grd_lnk.TextMatrix(rwNo, i) = Trim(msfg.TextMatrix(a, i))
					Next i
					If a = msfg.Row Then
						
						Grd_lnk.Row = rwNo
					End If
					
				End If
			End If
		Next a
		
		Exit Sub
		
Errorhandler: 
		msglog((Err.Description & Space(TokenStatistics)) & "load3cdlinkwindowrows", False, True)
		
	End Sub
	
	Public Sub NavigateTo_3cdlinkSubtbl(ByVal linkrw As Integer, Optional ByVal CheckDiffHead As Boolean = False)
		On Error GoTo Errorhandler
		
		Dim var_grid As AxwingridCAERPV1.Axwingrid
		
		' A value of -1 means there is no target, and nothing happens. Otherwise the linked window
		' is prepared from the row's column 27 text, DelNotenterdSubtbl is set, the row is located
		' in MsfgLinkedwindow, and the details are cleared, in that order. The ">ev" and ">ew"
		' markers trace the path in proc_stack.
		If linkrw <> -1 Then
			var_grid = frmmain.MsfgInter(grd3CD)
			var_grid.Row = linkrw
			var_grid.Col = 1
			proc_stack = proc_stack & ">ev"

            LinkdedWindow_PrepareGridToLocate(Trim(var_grid.TextMatrix(linkrw, 27)), CheckDiffHead)
			
			DelNotenterdSubtbl = True
			
			proc_stack = proc_stack & ">ew"
            Linkedwindow_LocateRow("Main", MDIItax.MsfgLinkedwindow)


            clearLinkedwindowDetails()
		End If
		
		Exit Sub
		
Errorhandler: 
		msglog((Err.Description & Space(TokenStatistics)) & "NavigateTo_3cdlinkSubtbl", False, True)
		
	End Sub
	
	' This function will check whether next or previous 3cd child table is accesible for the linked window which is passed into function
	' to check previous table it needs to pass linkrow as argument. For the next table it needs to pass bycklink row no.
	Public Sub getNextLinkrw(ByVal linkrw As String, ByVal msfg As AxwingridCAERPV1.Axwingrid, Optional ByVal CheckDiffHead As Boolean = False)
		' Frm3cdnavigation value for - '1' --->   Move to the next linkwindow if it exists
		'                              '2' --->   Move to the previous linkwindow if it exists
		On Error GoTo Errorhandler
		Dim count As Integer
		Dim k As Integer
		Dim endval As Integer
		Dim incval As Integer
		' Zero is treated as 1, so by default the search moves forward. With Option Strict Off,
		' the text linkrw is converted to a number by the arithmetic below.
		If Frm3cdnavigation = 0 Then Frm3cdnavigation = 1
		
		If Frm3cdnavigation = 1 Then
			k = linkrw + 1
			endval = msfg.Rows - 1
			incval = 1
		Else
			If Frm3cdnavigation = 2 Then
				k = linkrw - 1
				endval = 0
				incval = -1
			End If
		End If
		
		' Stops at the first visible marked row whose sub-table differs from the one shown. That
		' row index is applied directly to the grid at grd3CD. If no row qualifies, the view is
		' left unchanged.
		For count = k To endval Step incval
			If msfg.RowHeight(count) > 0 Then
				If InStr(1, msfg.TextMatrix(count, 27), "$%LW$%", VB.CompareMethod.Text) > 0 Then
                    If CheckNextLinkedSubtblIsSame(msfg.TextMatrix(count, 27), MDIItax.MsfgLinkedwindow) = False Then
                        frmmain.MsfgInter(grd3CD).Row = count
                        proc_stack = proc_stack & ">ex"

                        NavigateTo_3cdlinkSubtbl(count, CheckDiffHead)
                        Exit Sub
                    End If
				End If
			End If
		Next count
		Exit Sub
		
Errorhandler: 
		
		msglog((Err.Description & Space(TokenStatistics)) & "getNextLinkrw", False, True)
		
	End Sub
	
    ''' <summary>
    ''' Returns True when any entry of the marked data matches a row of msfgLink. The data is the
    ''' text between the first two "$%LW$%" markers; entries are split on "|&amp;&amp;|" and fields
    ''' on "|". A match needs trimmed field 3 to equal column 3 and field 4 to equal column 4 of the
    ''' same row. For "a|b|c|S1|T1", fields 3 and 4 are "S1" and "T1".
    ''' </summary>
    Public Function CheckNextLinkedSubtblIsSame(ByVal LinkedWindw_data As String, ByVal msfgLink As AxwingridCAERPV1.Axwingrid) As Boolean
        On Error GoTo Errorhandler
        Dim c1 As Integer
        Dim c As Integer
        Dim eind As Integer
        Dim eind1 As Integer
        Dim arr() As String
        Dim Str_arry() As String


        CheckNextLinkedSubtblIsSame = False
        LinkedWindw_data = Mid(LinkedWindw_data, InStr(1, LinkedWindw_data, "$%LW$%", VB.CompareMethod.Text) + Len("$%LW$%"))
        ' When the closing marker is missing, the length becomes -1, Mid raises an error, and the
        ' handler returns False.
        LinkedWindw_data = Mid(LinkedWindw_data, 1, InStr(1, LinkedWindw_data, "$%LW$%", VB.CompareMethod.Text) - 1)
        arr = Split(LinkedWindw_data, "|&&|")
        If LinkedWindw_data = "" Then
            eind = -1
        Else
            eind = UBound(arr)
        End If

        For c1 = LBound(arr) To eind
            If arr(c1) <> "" Then
                Str_arry = Split(arr(c1), "|")
                If arr(c1) = "" Then
                    eind1 = -1
                Else
                    eind1 = UBound(Str_arry)
                End If

                For c = 0 To msfgLink.Rows - 1
                    ' Entries with fewer than five fields can never match.
                    If eind1 >= 3 Then
                        If Trim(Str_arry(3)) = msfgLink.TextMatrix(c, 3) Then
                            If eind1 >= 4 Then
                                If Trim(Str_arry(4)) = msfgLink.TextMatrix(c, 4) Then
                                    CheckNextLinkedSubtblIsSame = True
                                    arr = Nothing
                                    Str_arry = Nothing
                                    Exit Function
                                End If
                            End If
                        End If
                    End If
                Next c
            End If
        Next c1

        arr = Nothing
        Str_arry = Nothing

        Exit Function
Errorhandler:
        CheckNextLinkedSubtblIsSame = False
        msglog((Err.Description & Space(TokenStatistics)) & "CheckNextLinkedSubtblIsSame", False, True)
    End Function
	
	''' <summary>
	''' Uses the same scan rule as getNextLinkrw in each direction. Because the rule is shared, the
	''' Next or Prev picture is shown only when a navigation target exists, and the matching tooltip
	''' is set with it.
	''' </summary>
	Public Sub Disable_NextPrev_3CD(ByVal linkrw As String, ByVal msfg As AxwingridCAERPV1.Axwingrid)
		'Purpose - The Purpose of this function is to activate the Next and Previos table Windows(If reqd) of 3CD
		' and disable them if not required.
		
		On Error GoTo Errorhandler

        Dim count As Integer
        Dim k As Integer
        Dim endval As Integer
        Dim incval As Integer
		Dim NextExists, PrevExists As Boolean
		
		' The forward scan starts just after linkrw and runs to the last row.
		k = linkrw + 1
		endval = msfg.Rows - 1
		incval = 1
		
		For count = k To endval Step incval
			If msfg.RowHeight(count) > 0 Then
				If InStr(1, msfg.TextMatrix(count, 27), "$%LW$%", VB.CompareMethod.Text) > 0 Then
                    If CheckNextLinkedSubtblIsSame(msfg.TextMatrix(count, 27), MDIItax.MsfgLinkedwindow) = False Then
                        NextExists = True
                        Exit For
                    End If
				End If
			End If
		Next count
		If NextExists = False Then
			frmSal1.picNext.Visible = False
		Else
            frmSal1.picNext.Visible = True
            frmSal1.ToolTip1.SetToolTip(frmSal1.picNext, "Next table of 3CD")


            NextExists = False
		End If
		
		'Check if previous table exists
		k = linkrw - 1
		endval = 0
		incval = -1
		
		For count = k To endval Step incval
			If msfg.RowHeight(count) > 0 Then
				If InStr(1, msfg.TextMatrix(count, 27), "$%LW$%", VB.CompareMethod.Text) > 0 Then
                    If CheckNextLinkedSubtblIsSame(msfg.TextMatrix(count, 27), MDIItax.MsfgLinkedwindow) = False Then
                        PrevExists = True
                        Exit For
                    End If
				End If
			End If
		Next count
		If PrevExists = False Then
			frmSal1.picPrev.Visible = False
		Else
            frmSal1.picPrev.Visible = True
            frmSal1.ToolTip1.SetToolTip(frmSal1.picPrev, "Previous table of 3CD")

        End If
		
		Exit Sub
		
Errorhandler: 
		
		msglog((Err.Description & Space(TokenStatistics)) & "Disable_NextPrev_3CD", False, True)
		
	End Sub
	
	Public Sub setflags_forfile_edit(Optional ByVal value_to_set As Boolean = False)
		On Error GoTo Errorhandler
		
        ' Sets both save flags to the given value. For assessment years from 2020 on, passing
        ' False also sets is_subtable_edited to 1. Passing True never resets that flag.
        changes_saved = value_to_set
		auto_changes_saved = value_to_set
		If ay_First_part >= 2020 Then
			If value_to_set = False Then
				is_subtable_edited = 1
			End If
		End If
		
		Exit Sub
		
Errorhandler: 
		
		msglog((Err.Description & Space(TokenStatistics)) & "setflags_forfile_edit", False, True)
		
	End Sub
End Module
