' Adapts the main form for GST work and holds several GST helpers. It hides income-tax toolbar
' buttons and menus and relabels the year controls, and fills a taxpayer-type combo whose choices
' depend on the year. It also shows or clears a list grid, renames an older GST data file, counts
' data files across a folder tree, and checks grid rows whose column 17 holds a "name+index" link
' to a sub-grid in MSFGsw. The routines that have bodies send errors to msglog instead of raising
' them.
Option Strict Off
Option Explicit On

imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports System.Data.OleDb
Imports Microsoft.VisualBasic.ApplicationServices
Imports System
Imports System.IO
Imports Microsoft.VisualBasic
Partial Friend Class frmmain
	Inherits System.Windows.Forms.Form

    '================================================================================================================================================

    Private Sub ToolbarButtons_Visibility_ForGST()

        ' Each button is found by key through toolbar_index, and the first failed lookup jumps to
        ' the handler, so every line after it is skipped.
        On Error GoTo err_handler
        Toolbar.Item(1).Items(toolbar_index(Toolbar.Item(1), "ITRV")).Visible = False
        Toolbar.Item(1).Items(toolbar_index(Toolbar.Item(1), "26AS")).Visible = False
        Toolbar.Item(1).Items(toolbar_index(Toolbar.Item(1), "COMPAREPY")).Visible = False

        Toolbar.Item(4).Items(toolbar_index(Toolbar.Item(4), "IT")).Visible = False
        Toolbar.Item(4).Items(toolbar_index(Toolbar.Item(4), "ITR")).Visible = False
        Toolbar.Item(4).Items(toolbar_index(Toolbar.Item(4), "3CD")).Visible = False
        Toolbar.Item(4).Items(toolbar_index(Toolbar.Item(4), "TB")).Visible = False
        Toolbar.Item(4).Items(toolbar_index(Toolbar.Item(4), "PL")).Visible = False
        Toolbar.Item(4).Items(toolbar_index(Toolbar.Item(4), "BS")).Visible = False
        Toolbar.Item(4).Items(toolbar_index(Toolbar.Item(4), "MISC")).Visible = False

        ' Hiding and disabling are separate steps, so these buttons stay disabled even if only
        ' their Visible flag is set back later.
        Toolbar.Item(1).Items(toolbar_index(Toolbar.Item(1), "ITRV")).Enabled = False
        Toolbar.Item(1).Items(toolbar_index(Toolbar.Item(1), "26AS")).Enabled = False
        Toolbar.Item(1).Items(toolbar_index(Toolbar.Item(1), "COMPAREPY")).Enabled = False

        Toolbar.Item(4).Items(toolbar_index(Toolbar.Item(4), "IT")).Enabled = False
        Toolbar.Item(4).Items(toolbar_index(Toolbar.Item(4), "ITR")).Enabled = False
        Toolbar.Item(4).Items(toolbar_index(Toolbar.Item(4), "3CD")).Enabled = False
        Toolbar.Item(4).Items(toolbar_index(Toolbar.Item(4), "TB")).Enabled = False
        Toolbar.Item(4).Items(toolbar_index(Toolbar.Item(4), "PL")).Enabled = False
        Toolbar.Item(4).Items(toolbar_index(Toolbar.Item(4), "BS")).Enabled = False
        Toolbar.Item(4).Items(toolbar_index(Toolbar.Item(4), "MISC")).Enabled = False

        Toolbar.Item(4).Items(toolbar_index(Toolbar.Item(4), "GST")).Visible = False


        MDIItax.mnusubviews(menu_index(MDIItax.mnusubviews, "GST")).Visible = False

        ' The year label and the Tools menu caption are reworded to refer to a financial year.
        lblhot(4).Text = "Financial Year" 'Asst. year
        MDIItax.mnusubtools(menu_index(MDIItax.mnusubtools, "STATUS_ASSTYEAR")).Text = "Change Fin. &Year "
        Toolbar.Item(1).Items(toolbar_index(Toolbar.Item(1), "PRINTPREV")).Visible = False
        Toolbar.Item(1).Items(toolbar_index(Toolbar.Item(1), "LOCK")).Visible = False

        Exit Sub
err_handler:
        msglog(Err.Description & Space(10) & "ToolbarButtons_Visibility_ForGST", False, True)
    End Sub

    ''' <summary>
    ''' The choices depend on ay_First_part. Before 2019 there are two items, from 2019 to 2023
    ''' there are four, and from 2024 on there are three. For example, 2023 adds "Tax Deductor" and
    ''' the 6% entry, while 2024 adds only "Tax Deductor".
    ''' </summary>
    Sub load_taxPayer_combo(ByRef cmb_passed_stat As Object, Optional ByRef avoidfocus As Boolean = False)

        On Error GoTo LoadCombo_Err
        ' The list is cleared first, so repeated calls do not add the same items again.
        cmb_passed_stat.items.clear

        cmb_passed_stat.ResetText()

        cmb_passed_stat.items.Add("Regular Supplier")

        cmb_passed_stat.items.Add("Composition Supplier")
        If ay_First_part >= 2019 Then
            cmb_passed_stat.items.Add("Tax Deductor")

            If ay_First_part < 2024 Then
                cmb_passed_stat.items.Add("Supplier taxable at 6%") '20190324
            End If
        End If

        ' When avoidfocus is True, the combo is left with no selection and empty text after
        ' ResetText.
        If Not avoidfocus Then
            cmb_passed_stat.Text = cmb_passed_stat.Items(0).ToString
            cmb_passed_stat.Selectedindex = 0
            cmb_passed_stat.Focus()
        End If
        Exit Sub
LoadCombo_Err:
        MsgLog(Err.Description & Space(10) & "load_taxPayer_combo", False, True)
    End Sub

    '================================================================================================================================================
    '================================================================================================================================================

    Sub LstGrid_OfficeGridExport()

    End Sub

    ''' <summary>
    ''' Hiding also clears the Tag, items and text, so the next time the grid is shown it starts
    ''' empty. Showing loads nothing and only raises the grid above its sibling controls.
    ''' </summary>
    Sub LSTGridVisibility(ByVal makevisible As Boolean)
        On Error GoTo LSTGridVisibility_err
        If makevisible = False Then
            lstGrids.Visible = False
            lstGrids.Tag = ""
            lstGrids.Items.Clear()
            lstGrids.ResetText()
        Else
            lstGrids.Visible = True
            lstGrids.BringToFront()
        End If

        Exit Sub
LSTGridVisibility_err:
        msglog(Err.Description & space(10) & "LSTGridVisibility", False, True)
    End Sub
    ''' <summary>
    ''' The file is renamed only when GSTDetails.mdb exists and GSTMIS.mdb does not, so an existing
    ''' GSTMIS.mdb is never overwritten and later calls do nothing.
    ''' </summary>
    Sub checkAndRenameGST_DetailsMDB()
        Dim other_dataFilename As String
        Dim FSO As Scripting.FileSystemObject

        On Error GoTo err_
        other_dataFilename = "GSTMIS.mdb"
        FSO = New Scripting.FileSystemObject

        If FSO.FolderExists(data_folder_path) Then
            If FSO.FileExists(data_folder_path & "\OtherData\GSTDetails.mdb") Then
                If Not FSO.FileExists(data_folder_path & "\OtherData\" & other_dataFilename) Then
                    Rename(data_folder_path & "\OtherData\GSTDetails.mdb", data_folder_path & "\otherdata\" & other_dataFilename)
                End If
            End If
        End If
        Exit Sub
err_:
        msglog(Err.Description & space(10) & "checkAndRenameGST_DetailsMDB", False, True)
    End Sub
	''' <summary>
	''' The clicked item's index in the menu control array selects it. Its trimmed, upper-cased Tag
	''' is passed as the form tag to the shared GSTR handler, and the item stays disabled while that
	''' handler runs.
	''' </summary>
	Public Sub mnuGSTR1ereturnArr_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuGSTR1ereturnArr.Click
		Dim Index As Integer = mnuGSTR1ereturnArr.GetIndex(eventSender)
		
		Dim frmtag As String
		On Error GoTo mnuGSTR1ereturnArr_Click_Error
		
		
		frmtag = UCase(Trim(mnuGSTR1ereturnArr(Index).Tag))
		mnuGSTR1ereturnArr(Index).Enabled = False
		Call mnuGSTRereturnArr_Click_Event("GSTR1", frmtag, "", False)
		mnuGSTR1ereturnArr(Index).Enabled = True
		
		Exit Sub
mnuGSTR1ereturnArr_Click_Error: 
		
		msglog(Err.Description & Space(10) & "mnuGSTR1ereturnArr_Click", False, True)
		
	End Sub
	''' <summary>
	''' filecount is passed ByRef and keeps growing through the recursion, so callers should start
	''' it at 0. The scan stops once the count passes 1, so it only tells apart none, one, or more
	''' than one file. The function's own return value is never set. For example, with one .WGST
	''' file at the top and two in a subfolder, the count reaches 2 inside the subfolder and both
	''' loops exit.
	''' </summary>
	Function GetgstFileCount(ByVal FolderPath As String, ByRef filecount As Integer, Optional ByRef Extension As String = "WGST") As Object
		Dim GSTdatFS As Scripting.FileSystemObject
		Dim CounterFile As Object
		
		On Error GoTo GetgstFileCount_Err
		
		GSTdatFS = New Scripting.FileSystemObject
		Dim SubFolders As Scripting.IFolderCollection
		Dim ChildFolder As Object
		If GSTdatFS.FolderExists(FolderPath) Then
			For	Each CounterFile In GSTdatFS.GetFolder(FolderPath).Files
				' GetExtensionName returns the extension without the dot, so Extension is given
				' without one. Both sides are upper-cased, so the match ignores case.
				If UCase(Trim(GSTdatFS.GetExtensionName(CounterFile.path))) = UCase(Extension) Then
					filecount = filecount + 1
					If filecount > 1 Then Exit For
				End If
			Next CounterFile
			
			SubFolders = GSTdatFS.GetFolder(FolderPath).SubFolders
			For	Each ChildFolder In SubFolders
				GetgstFileCount(ChildFolder.path, filecount, Extension)
				If filecount > 1 Then Exit For
			Next ChildFolder
			
		End If
		Exit Function
GetgstFileCount_Err: 
		msglog(Err.Description & Space(10) & "GetgstFileCount", False, True)
	End Function
	
	''' <summary>
	''' Returns True when any GST summary row has a linked sub-table, which is marked by a "+" in
	''' column 17.
	''' </summary>
	Function CheckMonthlySubtbl_Entered() As Boolean '20160301
		Dim frow As Integer
		Dim mm As Integer
		Dim gstr1mnthlysubtotalcpy As String
		Dim srchstr As String
		Dim i As Integer
		Dim firstmnthentrd As Boolean
		Dim rw As Integer
		
		
		On Error GoTo CheckMonthlySubtbl_Entered_Err
		
		frow = -1
		firstmnthentrd = False
		CheckMonthlySubtbl_Entered = False
		
		
		gstr1mnthlysubtotalcpy = Replace("9.80.$M$.00.00.00", "$M$", "01")
		i = searchforindex(msfg1, gstr1mnthlysubtotalcpy, 0, 0, False, 0, "")
		mm = 1
		' Rows are expected in month order from the row found for month 01. The loop exits at the
		' first row whose code is not the expected next month. For example, if row i holds 9.80.01
		' and row i+1 holds 9.80.02, then row i+2 must hold 9.80.03.
		For rw = i To msfg1.Rows - 1
			If msfg1.get_TextMatrix(rw, 8) = gstr1mnthlysubtotalcpy Then
				If InStr(1, msfg1.get_TextMatrix(rw, 17), "+") > 0 Then
					CheckMonthlySubtbl_Entered = True
					firstmnthentrd = True
					Exit For
				End If
			Else
				Exit For
			End If
			mm = mm + 1
			' Months below 10 get a leading zero, so month 9 gives "09" and month 10 gives "10".
			If mm < 10 Then
				srchstr = "0" & mm
			Else
				srchstr = mm
			End If
			gstr1mnthlysubtotalcpy = Replace("9.80.$M$.00.00.00", "$M$", srchstr)
		Next rw
		
		' When no monthly row is linked, the 9.90.35 row is checked, and after it the 9.90.40 row,
		' which is used only if it was found (its index is not -1).
		If firstmnthentrd = False Then
			frow = searchforindex(msfg1, "9.90.35.00.00.00", 0, 0, False, 0, "")
			If msfg1.get_TextMatrix(frow, 8) = "9.90.35.00.00.00" Then
				If InStr(1, msfg1.get_TextMatrix(frow, 17), "+") > 0 Then
					CheckMonthlySubtbl_Entered = True
					firstmnthentrd = True
				End If
			End If
		End If
		
		If firstmnthentrd = False Then
			frow = searchforindex(msfg1, "9.90.40.00.00.00", 0, 0, False, 1, "")
			If frow <> -1 Then
				If msfg1.get_TextMatrix(frow, 8) = "9.90.40.00.00.00" Then
					If InStr(1, msfg1.get_TextMatrix(frow, 17), "+") > 0 Then
						CheckMonthlySubtbl_Entered = True
						Exit Function
					End If
				End If
			End If
		End If
		
		
		Exit Function
CheckMonthlySubtbl_Entered_Err: 
		CheckMonthlySubtbl_Entered = False
		MsgLog(Err.Description & Space(10) & "CheckMonthlySubtbl_Entered", False, True)
	End Function
	
	''' <summary>
	''' Returns False only when a linked GST data file is reported as already uploaded. The early
	''' exit and the error path both return True.
	''' </summary>
	Private Function Edit_GSTIN() As Boolean
		Dim tempFBTGrdIndx As Short
		Dim tempFBTGrid As AxwingridCAERPV1.Axwingrid
		Dim strGrdvalToChk As String
		Dim rw As Integer
		Dim rowcnt As Integer
		
		
		On Error GoTo Edit_GSTIN_Err
		Edit_GSTIN = True
		If Gridfocus Or GSTINStrBeforeEdit = "" Then '20150506
			Exit Function
		Else
			' Scanning starts at row 20 of msfg1. A column 17 value such as "GST+3" is split at
			' the "+" into the prefix "GST" and the sub-grid index 3.
			For rwIndex As Integer = 20 To msfg1.Rows - 1
				strGrdvalToChk = msfg1.get_TextMatrix(rwIndex, 17)
				If InStr(1, strGrdvalToChk, "+") > 0 Then
					If (UCase(Trim(Mid(strGrdvalToChk, 1, InStr(1, strGrdvalToChk, "+") - 1))) = "GST" Or UCase(Trim(Mid(strGrdvalToChk, 1, InStr(1, strGrdvalToChk, "+") - 1))) = "GSTANNUAL") Or UCase(Trim(Mid(strGrdvalToChk, 1, InStr(1, strGrdvalToChk, "+") - 1))) = "GSTCOMPOSITION" Then
						tempFBTGrdIndx = CShort(Mid(strGrdvalToChk, InStr(1, strGrdvalToChk, "+") + 1))
						tempFBTGrid = MSFGsw(tempFBTGrdIndx)
						' Each sub-grid is read until its first row with a "+" in column 0. Only
						' rows whose column 27 holds the DATFILE marker, matched without regard to
						' case, are passed with their Category to IsGSTRAlreadyUploaded.
						For rw = 0 To tempFBTGrid.Rows - 1
							If InStr(1, tempFBTGrid.get_TextMatrix(rw, 0), "+") > 0 Then Exit For
							If InStr(1, tempFBTGrid.get_TextMatrix(rw, 27), "$%DATFILE$%", vbTextCompare) > 0 Then
								If frmfbt.IsGSTRAlreadyUploaded("", getArgColVal("Category", getSpaceColSpecialStringValues(Trim(tempFBTGrid.get_TextMatrix(rw, 27)), "DATFILE", 0)), True, False, tempFBTGrid) = True Then
									Edit_GSTIN = False
									Exit Function
								End If
							End If
						Next rw
					End If
				End If
			Next rwIndex
			
			
		End If
		Exit Function
Edit_GSTIN_Err: 
		Edit_GSTIN = True
		MsgLog(Err.Description & Space(10) & "Edit_GSTIN", False, True)
	End Function
End Class
