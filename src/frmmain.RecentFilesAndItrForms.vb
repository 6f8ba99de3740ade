' Keeps the Billinfo.mdb bill tables in step with the column list in Bill_formula, manages a
' five-entry recent-files list shown in a grid and in the File menu, and routes ITR form requests
' through the shared show and enter-details handlers. createfieldsbillinfo relies on
' CREATE_TABLE_BILLINFO to make any missing year table before it adds columns.
' LoadRecentFileToGrid and SaveToRecentGrid both finish by rebuilding the menu from
' MDIItax.MsfgRecent. The ITR routines pass their choice of form through the shared
' frmforms_form_name and ref_table_name values, which must be set before the handlers are called.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.Runtime.InteropServices
Imports AxwingridCAERPV1
Imports System.Windows.Forms
Partial Friend Class frmmain
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Each non-null first field of a Bill_formula row names a column that must exist. This is
	''' checked for ten yearly Bill tables and then for DeletedBills, and every table gets one ALTER
	''' TABLE that adds all of its missing columns as text(255).
	''' </summary>
	Private Sub createfieldsbillinfo()


		On Error GoTo ErrHandler
		Dim tblName As String
		Dim difyear As String

		Dim index As Integer

		Dim cforfield As Byte

		Dim billinfocon As New ADODB.Connection
		Dim rsSrc As New ADODB.Recordset
		Dim rsDes As New ADODB.Recordset
		Dim objFSO As New Scripting.FileSystemObject
		Dim j As Integer

		Dim fieldtypestring As String

		If objFSO.FileExists(filemodule.data_folder_path & "\OtherData\Billinfo.mdb") Then


			' If the connection cannot be opened, the routine leaves through Proc_Exit without
			' changing anything.
			If OpenDBConnection_Common(billinfocon, (filemodule.data_folder_path & "\OtherData\Billinfo.mdb"), False, False, -1, True, 0, False, False, "createfieldsbillinfo") = False Then

				GoTo Proc_Exit
			End If

			rsDes.CursorLocation = 3
			rsSrc.CursorLocation = 3

			' Bill_formula is read through the shared conothers connection, not through
			' billinfocon.
			rsSrc.Open("Bill_formula", conothers, ADODB.CursorTypeEnum.adOpenStatic, 1, 2)
			If rsSrc.EOF = False Then
				difyear = Mid("2024-2025", 1, 4)

				' The loop takes the first four characters of the year label and runs j over that
				' year and the nine before it.
				For j = Val(difyear) - 9 To Val(difyear)

					fieldtypestring = ""
					tblName = CStr(j + 1)
					' The table suffix joins the last two digits of j and of j+1, so j = 2015
					' gives "1516" and the table Bill1516.
					tblName = Mid(CStr(j), 3, 2) & Mid(tblName, 3, 2)
					' CREATE_TABLE_BILLINFO must run first so the Open below finds the table. It
					' may close and reopen billinfocon, which it receives ByRef.
					Call CREATE_TABLE_BILLINFO("Bill" & tblName, billinfocon)

					rsDes.Open("Bill" & tblName, billinfocon, 2, 1, 2)

					rsSrc.MoveFirst()

					Do While rsSrc.EOF = False


						cforfield = 0
						' This is a linear search of the destination's field names against the
						' trimmed formula name. cforfield stays 0 only when no field matches.
						For index = 0 To rsDes.Fields.Count - 1

							If IsDBNull(rsSrc.Fields(0).Value) = False Then


								If Trim(rsDes.Fields(index).Name) = Trim(rsSrc.Fields(0).Value) Then
									cforfield = 1
									Exit For
								End If
							End If

						Next index


						If cforfield = 0 And IsDBNull(rsSrc.Fields(0).Value) = False Then
							fieldtypestring = fieldtypestring & Trim(rsSrc.Fields(0).Value.ToString) & " text(255),"
						End If
						rsSrc.MoveNext()
					Loop


					If fieldtypestring <> "" Then
						' The trailing comma is cut off, so "A text(255),B text(255)," becomes "A
						' text(255),B text(255)".
						fieldtypestring = Mid(fieldtypestring, 1, InStrRev(fieldtypestring, ",") - 1)
						billinfocon.Execute("alter table Bill" & tblName & " add " & fieldtypestring)
					End If

					If rsDes.State = 1 Then rsDes.Close()


				Next

				' The list is reset and the source rewound, so the DeletedBills pass starts from a
				' clean state.
				fieldtypestring = ""
				rsSrc.MoveFirst()


				rsDes.Open("DeletedBills", billinfocon, 2, 3, 2)


				Do While rsSrc.EOF = False

					cforfield = 0
					For index = 0 To rsDes.Fields.Count - 1
						If IsDBNull(rsSrc.Fields(0).Value) = False Then
							If Trim(rsDes.Fields(index).Name) = Trim(rsSrc.Fields(0).Value) Then

								cforfield = 1
								Exit For
							End If
						End If
					Next index

					If cforfield = 0 And IsDBNull(rsSrc.Fields(0).Value) = False Then
						fieldtypestring = fieldtypestring & Trim(rsSrc.Fields(0).Value.ToString) & " text(255),"

					End If
					rsSrc.MoveNext()
				Loop

				If fieldtypestring <> "" Then
					fieldtypestring = Mid(fieldtypestring, 1, InStrRev(fieldtypestring, ",") - 1)
					billinfocon.Execute("alter table DeletedBills add " & fieldtypestring)
				End If
				If rsDes.State = 1 Then rsDes.Close()
			End If

			rsSrc.Close()
			rsSrc = Nothing
			If rsDes.State = 1 Then rsDes.Close()
			rsDes = Nothing
			billinfocon.Close()
			billinfocon = Nothing
			objFSO = Nothing
		End If

		Exit Sub

ErrHandler:
		msglog((Err.Description & Space(10) & "createfieldsbillinfo"), False, True)
		modFunction3.close_recordsetcommon(rsSrc, 0, 0, False)
		modFunction3.close_recordsetcommon(rsDes, 0, 0, False)
		modFunction3.close_adodbconnection_common(billinfocon, True)
		Exit Sub
Proc_Exit:
	End Sub


	''' <summary>
	''' The function returns a status text. If the table can be selected, it already exists. If not,
	''' the error handler builds the table from Bill0809.
	''' </summary>
	Private Function CREATE_TABLE_BILLINFO(ByRef Table_name As String, ByRef conbillinfo As ADODB.Connection) As String

		On Error GoTo ErrHandler
		Dim Rs_qry As New ADODB.Recordset

		Rs_qry.Open("select * from " & Table_name, conbillinfo, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
		CREATE_TABLE_BILLINFO = "Table " & Table_name & " already exist"

		Rs_qry.Close()
		Rs_qry = Nothing
		Exit Function
ErrHandler:
		' The table is created only when this error number comes with a Jet "cannot find the input
		' table" message. Any other error is logged and reported as "Database error".
		If Err.Number = -2147217865 Then 'For Table invalid
			If InStr(1, Err.Description, "The Microsoft Jet database engine cannot find the input table or query") > 0 Or InStr(1, Err.Description, "Make sure it exists and that its name is spelled correctly.") > 0 Then
				' SELECT INTO copies both the columns and the rows of Bill0809, so the delete
				' below is needed to leave the new table empty.
				conbillinfo.Execute("SELECT [Bill0809].* INTO " & Table_name & " FROM Bill0809")

				Dim i As Integer


				For i = 0 To 1000

				Next i

				If conbillinfo.State = 1 Then conbillinfo.Close()
				conbillinfo.Open("")
				conbillinfo.Execute(" delete * from " & Table_name)
				CREATE_TABLE_BILLINFO = "Table " & Table_name & " created successfully"
			End If
		Else
			CREATE_TABLE_BILLINFO = "Database error"

			msglog((Err.Description & Space(10) & "CREATE_TABLE_BILLINFO"), False, True)

		End If

		modFunction3.close_recordsetcommon(Rs_qry, 0, 0, False)

	End Function

	''' <summary>
	''' Each FileGet reads the next record into str. A record is listed only when its element 1, the
	''' file name, is not empty, and at most five are listed. Row 0 stays as the header, and columns
	''' 0 to 2 get the number, the name and the path.
	''' </summary>
	Private Sub LoadRecentFileToGrid(ByRef RecentFile As String, ByRef msfgMain As AxwingridCAERPV1.Axwingrid)
		On Error GoTo ErrHandler
		Dim FileNo As Integer
		Dim OpenFileNo As Integer
		Dim i As Integer
		Dim str(9) As String
		msfgMain.Cols = 3
		msfgMain.Rows = 1
		FileNo = FreeFile()
		FileOpen(FileNo, RecentFile, OpenMode.Binary, OpenAccess.Read, OpenShare.LockWrite)
		OpenFileNo = FileNo

		Do While Not EOF(FileNo)
			FileGet(FileNo, str)
			If str(1) <> "" Then
				msfgMain.Rows = msfgMain.Rows + 1
				msfgMain.set_TextMatrix(msfgMain.Rows - 1, 0, str(0))
				msfgMain.set_TextMatrix(msfgMain.Rows - 1, 1, str(1))
				msfgMain.set_TextMatrix(msfgMain.Rows - 1, 2, str(2))
				i = i + 1
			End If
			If i >= 5 Then Exit Do
		Loop

		FileClose(FileNo)
		OpenFileNo = 0
		' The menu is rebuilt from MDIItax.MsfgRecent, whichever grid was passed in.
		Call AddToRecentMenu(MDIItax.MsfgRecent)
		Array.Clear(str, 0, str.Length)
		Exit Sub
ErrHandler:
		msglog((Err.Description & Space(10) & "LoadRecentFileToGrid"), False, True)
		If OpenFileNo <> 0 Then
			FileClose(OpenFileNo)
		End If
	End Sub

	''' <summary>
	''' Menu item i shows grid row i, and the item after the last row becomes a separator. That is
	''' why the control array is grown to hold the row count plus two items.
	''' </summary>
	Private Sub AddToRecentMenu(ByRef msfgMain As AxwingridCAERPV1.Axwingrid)

		On Error GoTo ErrHandler

		Dim CountMe As Integer
		Dim i As Integer
		Dim VisBool As Boolean
		CountMe = msfgMain.Rows - 1
		If CountMe > 0 Then
			Do While mnuRecentList.Count < CountMe + 2
				i = mnuRecentList.UBound + 1
				mnuRecentList.Load(i)
			Loop
			' The items are shown when GST_Software is 0, or when it is 1 and the active form is
			' not FRMFBT. Any other value leaves them hidden.
			If GST_Software = 0 Then
				VisBool = True
			Else
				If GST_Software = 1 And CurActiveForm <> "FRMFBT" Then
					VisBool = True
				End If
			End If

			For i = 1 To msfgMain.Rows - 1
				mnuRecentList(i).Text = "&" & msfgMain.get_TextMatrix(i, 0) & " " & msfgMain.get_TextMatrix(i, 1)
				If VisBool = True Then

					mnuRecentList(i).Visible = True
					' Each item goes in just before the last two entries of the File menu.
					mnufile.DropDownItems.Insert(mnufile.DropDownItems.Count - 2, mnuRecentList.Item(i))
				End If

			Next i

			' When the loop ends, i equals Rows, so this is the item after the last file entry.
			mnuRecentList(i).Text = "-"
			If VisBool = True Then mnuRecentList(i).Visible = True
		Else
			For i = 1 To mnuRecentList.Count - 1

				mnuRecentList(i).Visible = False
			Next i
		End If

		Exit Sub
ErrHandler:
		msglog((Err.Description & Space(10) & "AddToRecentMenu"), False, True)

	End Sub

	''' <summary>
	''' The new file goes in at row 1 and any older row with the same name is removed. The rows are
	''' then renumbered and the list is capped at the header plus five files.
	''' </summary>
	Public Sub SaveToRecentGrid(ByRef filename As String, ByRef filePath As String, ByRef msfgMain As AxwingridCAERPV1.Axwingrid)
		On Error GoTo ErrHandler

		Dim i As Integer

		' Nothing is recorded during these import and export modes.
		If (importall = 5 Or IsConvertorImport() = True) Or ExportDataToTDS = 1 Or importall = 9 Then
			Exit Sub
		End If

		msfgMain.AddItem("", 1)
		msfgMain.set_TextMatrix(1, 1, filename)
		msfgMain.set_TextMatrix(1, 2, filePath)
		' A blank row is added so that the loop below, which stops before the last row, still
		' checks every real row. For example, saving "a" over header,a,b gives header,a,a,b plus a
		' blank row. The old "a" is removed, the blank row is dropped, and header,a,b is left.
		msfgMain.Rows = msfgMain.Rows + 1
		i = 2
		Do While i < msfgMain.Rows - 1
			' The names are compared with CompareMethod.Text, so names that differ only in case
			' count as duplicates.
			If StrComp(msfgMain.get_TextMatrix(i, 1), filename, CompareMethod.Text) = 0 Then
				msfgMain.RemoveItem(i)
				i = i - 1
			End If
			i = i + 1
		Loop
		msfgMain.Rows = msfgMain.Rows - 1


		For i = 1 To msfgMain.Rows - 1
			msfgMain.set_TextMatrix(i, 0, CStr(i))
		Next i
		If msfgMain.Rows > 6 Then msfgMain.Rows = 6
		Call AddToRecentMenu(MDIItax.MsfgRecent)

		Exit Sub
ErrHandler:
		msglog((Err.Description & Space(10) & "SaveToRecentGrid"), False, True)


	End Sub

	''' <summary>
	''' ref_table_name is set only for the XML show call and is cleared afterwards. EnterITRForms
	''' then sets it again itself.
	''' </summary>
	Public Sub XMLITRForms(ByVal sFormname As String, Optional ByRef advrecreate As Boolean = False, Optional ByRef AssNamPAN As String = "")
		On Error GoTo ErrHandler

		Dim ReuturnType As Byte
		frmforms_form_name = sFormname
		FrmXML.Visible = False

		ref_table_name = get_ref_table_name("")
		ReuturnType = form1_type_forms_show_click_event("XML", 0, 0, advrecreate, AssNamPAN, False, "", 0, 0)
		ref_table_name = ""
		' A return value of 1 enables the ERETURN online menu item and clears its check mark
		' before data entry starts.
		If ReuturnType = 1 Then
			MDIItax.mnuOnlineArray_Chrome(menu_index(MDIItax.mnuOnlineArray_Chrome, "ERETURN")).Enabled = True
			MDIItax.mnuOnlineArray_Chrome(menu_index(MDIItax.mnuOnlineArray_Chrome, "ERETURN")).Checked = False
			' On the previous-year import path, data entry opens only when ShowEnterDetailsMsg is
			' vbYes. Otherwise a note is added to the frmmisrestore grid, and either way the
			' routine returns early.
			If advrecreate = True Then
				If ShowEnterDetailsMsg = vbYes Then

					EnterITRForms(sFormname, False, False, False)
					Call toolbar_enterdetailsclick(advrecreate, False, AssNamPAN)
				Else
					frmmisrestore.MSFG_dele_Rows.AddItem("")
					frmmisrestore.MSFG_dele_Rows.set_TextMatrix(frmmisrestore.MSFG_dele_Rows.Rows - 1, 1, "ITR data entry window not opened after import from previous year file.")

				End If


				Exit Sub

			End If
			EnterITRForms(sFormname, True, False, False)

		End If


		Exit Sub
ErrHandler:
		msglog((Err.Description & Space(10) & "XMLITRForms"), False, True)
	End Sub


	''' <summary>
	''' If AvoidRefTableName is True, ref_table_name is left as the caller set it.
	''' </summary>
	Public Sub EnterITRForms(ByVal sFormname As String, ByVal ItrInvalidMsg As Boolean, Optional ByRef AvoidRefTableName As Boolean = False, Optional ByRef FromConvertedData As Boolean = False)

		On Error GoTo ErrHandler

		frmforms_form_name = sFormname

		If AvoidRefTableName = False Then ref_table_name = get_ref_table_name("")
		Call form1_type_forms_enterdetails_click_event(ItrInvalidMsg, FromConvertedData)
		Exit Sub

ErrHandler:
		msglog((Err.Description & Space(10) & "EnterITRForms"), False, True)
	End Sub


	Public Sub ShowITRForms(ByVal sFormname As String, Optional ByRef AvoidRefTableName As Boolean = False, Optional ByRef Normal_Show As Byte = 0, Optional ByRef FormType As String = "DOC", Optional ByRef Specialxmlflag As Byte = 0, Optional ByVal from3cddataentry As Boolean = False, Optional ByRef RefTblName As String = "", Optional ByRef frm3cdunloaddone As Byte = 0, Optional ByRef AvoidDepreciationPF As Byte = 0)

		Dim retflag As Byte
		On Error GoTo ErrHandler
		frmforms_form_name = sFormname
		If AvoidRefTableName = False Then ref_table_name = get_ref_table_name("")
		retflag = form1_type_forms_show_click_event(FormType, Normal_Show, Specialxmlflag, False, "", from3cddataentry, RefTblName, frm3cdunloaddone, AvoidDepreciationPF)
		ref_table_name = ""
		' Data entry follows only when the show handler returns vbOK. AvoidRefTableName is passed
		' on, so if it is True, EnterITRForms keeps the empty ref_table_name set just above.
		If retflag = vbOK Then
			EnterITRForms(sFormname, True, AvoidRefTableName, False)
		End If

		Exit Sub

ErrHandler:
		msglog((Err.Description & Space(10) & "ShowITRForms"), False, True)
	End Sub
	''' <summary>
	''' EndPrgFor is 3 while the exit handler runs. It goes back to 0 if that handler returns, for
	''' example when the program does not close. A non-empty filetoopen is written to
	''' lastopenfileinfotxt before exit.
	''' </summary>
	Private Sub B4InstallingSaralTax(ByRef MessageString As String, Optional ByVal filetoopen As String = "")
		On Error GoTo ErrHandler
		If MsgBoxvb6(MessageString, MsgBoxStyle.YesNo Or MsgBoxStyle.Information, "Welrezo's Update") = MsgBoxResult.Yes Then
			EndPrgFor = 3
			If filetoopen <> "" Then WriteContentToFile(lastopenfileinfotxt, filetoopen)
			Me.mnuexit_Click(Me.mnuexit, New System.EventArgs())
			EndPrgFor = 0
		End If
		Exit Sub
ErrHandler:
		msglog((Err.Description & Space(10) & "B4InstallingSaralTax"), False, True)

	End Sub

End Class
