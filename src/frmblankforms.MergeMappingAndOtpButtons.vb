' Handles the form's MIS merge, source browsing, secondary-detail saving, import mapping and OTP
' verification buttons. The merge handler checks the inputs and opens an ADODB connection to the
' chosen Access file or SQL Server database. It then either merges straight into the shared MIS
' connection, or locks the live store file, merges into its temporary copy, renames it back and
' copies it to the Miscdb folder. The browse handler fills the path the merge handler reads.
' Problems are shown through MsgWelrezo with a message code, and runtime errors are logged with
' msglog.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class frmblankforms
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Merges an MIS source chosen on the form into the program's own MIS store. The Access radio
    ''' button decides whether txtMISPath holds a file path or a SQL Server name. Either branch must
    ''' end with ConGenOpen True, ConMis open and ImportTypeSQL set (2 for Access, 1 for SQL), or
    ''' the merge block below is skipped and only ConMis is released.
    ''' </summary>
    Private Sub cmdMerge_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdMerge.Click
		On Error GoTo ErrHand
		Dim Authentication, ConstringSQL As String
		Dim MISPath As String
		Dim ServerName As String
		Dim fs As Scripting.FileSystemObject
		Dim issuccess As Boolean
		Dim ConMis As ADODB.Connection
		Dim msg As String
		Dim Mismdb_name As String
		Dim t_mismdb_name As String
        Dim renametxt_name As String
		Dim ConMis_new As ADODB.Connection
		' isStaticMIS picks between the two stores: the StaticMIS file names and ConStaticMIS, or
		' the regular MIS names and ConCommonMIS.
		Dim isStaticMIS As Boolean
		' ConGenOpen records that a source connection was opened and gates the whole merge block.
		Dim ConGenOpen As Boolean
		Dim ImportTypeSQL As Byte
		Dim appname, STRMESSAGE, IDfordisp As String
		Dim opencon As Boolean

		' The three store names start empty and are filled only when the source name matches a
		' known MIS or StaticMIS name; the file-mode merge later builds otherdata paths from them.
		t_mismdb_name = ""
        renametxt_name = ""
        Mismdb_name = ""
        MISPath = ""
        Dim dbname As String
        dbname = ""
		If Opt_ACCESS.Checked = True Then
			If Trim(txtMISPath.Text) = "" Then
                ' With an empty path, GST_Software = 1 picks a different message code; in both
                ' calls the code is passed as the first argument even though the variables differ.
                If GST_Software = 1 Then
                    STRMESSAGE = "1700"
                    appname = ""
                    msg = ""
                    IDfordisp = ""
                    MsgWelrezo(STRMESSAGE, appname, msg, IDfordisp)
                Else
                    IDfordisp = "1472"
                    appname = ""
                    msg = ""
                    STRMESSAGE = ""
                    MsgWelrezo(IDfordisp, appname, msg, STRMESSAGE)
                End If
			Else
				fs = New Scripting.FileSystemObject
				' The match is case-insensitive and by substring, so a path such as C:\data\Copy
				' of StaticMIS.mdb selects the static store. A path naming neither file leaves
				' MISPath empty, so the existence check below fails and the not-found message
				' appears.
				If InStr(1, txtMISPath.Text, MISMDBname, CompareMethod.Text) > 0 Then
					MISPath = txtMISPath.Text
					t_mismdb_name = TempMISMDBname
	                renametxt_name = MISRenameTxt
	                Mismdb_name = MISMDBname
				ElseIf InStr(1, txtMISPath.Text, "StaticMIS.mdb", CompareMethod.Text) > 0 Then 
					MISPath = txtMISPath.Text
					isStaticMIS = True
					t_mismdb_name = "TempStaticMIS.mdb"
	                renametxt_name = "StaticMISRename.txt"
					Mismdb_name = "StaticMIS.mdb"
	            End If

	            ' Only the static flag chooses between the not-found messages; for the regular
	            ' store the GST_Software setting then picks the code.
	            If Not fs.FileExists(MISPath) Then
	                If Not isStaticMIS Then
	                    If GST_Software = 1 Then
	                        IDfordisp = "1701"
	                        appname = ""
	                        msg = ""
	                        STRMESSAGE = ""
	                        MsgWelrezo(IDfordisp, appname, msg, STRMESSAGE)
	                    Else
	                        IDfordisp = "1473"
	                        appname = ""
	                        msg = ""
	                        STRMESSAGE = ""
	                        MsgWelrezo(IDfordisp, appname, msg, STRMESSAGE)
	                    End If
	                Else
	                    IDfordisp = "2586"
	                    appname = ""
	                    msg = ""
	                    STRMESSAGE = ""
	                    MsgWelrezo(IDfordisp, appname, msg, STRMESSAGE)
	                End If

	                Exit Sub
	            End If
				ConMis = New ADODB.Connection
	            ' The Access source is opened with the same connection helper that later opens the
	            ' temporary copy of the live store.
	            OpenDBConnection_Common(ConMis, MISPath, True, False, -1, True, 0, False, False, "cmdMerge_Click")
				ConGenOpen = True
	            ImportTypeSQL = 2
			End If
        Else
			' The SQL branch reuses txtMISPath as the server name and requires both server and
			' database; login and password are demanded only when the authentication box reads
			' SQL, compared without case.
			fs = New Scripting.FileSystemObject
			If Trim(txtMISPath.Text) = "" Then
				IDfordisp = "1510"
				appname = ""
				msg = ""
				STRMESSAGE = ""
				MsgWelrezo(IDfordisp, appname, msg, STRMESSAGE)
				Exit Sub
			End If

			If Trim(cmbdbname.Text) = "" Then
				IDfordisp = "1511"
				appname = ""
				msg = ""
				STRMESSAGE = ""
				MsgWelrezo(IDfordisp, appname, msg, STRMESSAGE)
				Exit Sub
			End If
			
			If UCase(CMBAUTHENTICATION.Text) = "SQL" Then
				If Trim(TXTSQLLOGIN.Text) = "" Then
					IDfordisp = "1512"
					appname = ""
					msg = ""
					STRMESSAGE = ""
					MsgWelrezo(IDfordisp, appname, msg, STRMESSAGE)
					Exit Sub
				End If
				
				If Trim(TXT_sqlPWD.Text) = "" Then
					IDfordisp = "1513"
					appname = ""
					msg = ""
					STRMESSAGE = ""
					MsgWelrezo(IDfordisp, appname, msg, STRMESSAGE)
					Exit Sub
				End If
			End If
			Authentication = CMBAUTHENTICATION.Text
			ServerName = txtMISPath.Text
            dbname = cmbdbname.Text
			If UCase(Trim(Authentication)) = "SQL" Then
                ' Example: server SRV1 and database XYZ_GST_MIS with SQL authentication give
                ' "driver={SQL Server};server=SRV1;uid=<login>;pwd=<password>;Initial
                ' Catalog=XYZ_GST_MIS;". Any other authentication text uses the SQLOLEDB provider
                ' with integrated Windows security instead.
                ConstringSQL = "driver={SQL Server};" & "server=" & ServerName & ";uid=" & TXTSQLLOGIN.Text & ";pwd=" & TXT_sqlPWD.Text & ";Initial Catalog=" & dbname & ";"
            Else
                ConstringSQL = "Provider=SQLOLEDB.1;Integrated Security=SSPI;Persist Security Info=False;Initial Catalog=" & dbname & ";server=" & ServerName & ";"
            End If
			ConMis = New ADODB.Connection

            ' openSqlConnection on the main form opens ConMis from the string; a False result
            ' stops the merge before anything is written.
            opencon = frmmain.openSqlConnection(ConstringSQL, ConMis, "cmdMerge_Click", False)

            If Not opencon Then
                IDfordisp = "1514"
                appname = ""
                msg = ""
                STRMESSAGE = ""
                MsgWelrezo(IDfordisp, appname, msg, STRMESSAGE)
                Exit Sub
			End If
			
			' The static flag is set from the database name whatever DatabaseType holds, so the
			' direct-merge branch below can route a STATIC_MIS database to ConStaticMIS.
			If InStr(1, dbname, "STATIC_MIS", CompareMethod.Text) > 0 Then
				isStaticMIS = True
			End If
			
			' When bit 0 of DatabaseType is clear the merge works on store files, so their names
			' must be derived from the database name here. A name matching none of the three
			' patterns leaves them empty.
			If (DatabaseType And 1) <> 1 Then
                If InStr(1, dbname, "CA-ERP_MIS", CompareMethod.Text) > 0 Or InStr(1, dbname, "GST_MIS", CompareMethod.Text) > 0 Then
                    t_mismdb_name = TempMISMDBname
                    renametxt_name = MISRenameTxt
                    Mismdb_name = MISMDBname
                ElseIf InStr(1, dbname, "STATIC_MIS", CompareMethod.Text) > 0 Then
                    isStaticMIS = True
                    t_mismdb_name = "TempStaticMIS.mdb"
                    renametxt_name = "StaticMISRename.txt"
                    Mismdb_name = "StaticMIS.mdb"
                End If
            End If

            ' Reaching here means the SQL connection is open; ImportTypeSQL 1 tells the merge
            ' routine the source is SQL Server.
            ConGenOpen = True
            ImportTypeSQL = 1
        End If
		Dim succ As Boolean
        Dim ret As Boolean
        Dim setdatapath As Boolean
        Dim status_changed As Boolean
		Dim locationConcatenated As String
		' ConGenOpen is False only when the Access branch met an empty path and showed its message
		' without leaving; then nothing is merged and the form stays open.
		If ConGenOpen Then
			' With bit 0 of DatabaseType set, the merge writes straight through the already open
			' shared connection, ConCommonMIS or ConStaticMIS, passing mode 1 and no temporary
			' file path.
			If (DatabaseType And 1) = 1 Then
                ' For a SQL source the target store is chosen from the database name. For an Access
                ' source it follows the file name matched above.
                If InStr(1, dbname, "CA-ERP_MIS", CompareMethod.Text) > 0 Or InStr(1, dbname, "GST_MIS", CompareMethod.Text) > 0 Or (ImportTypeSQL = 2 And Not isStaticMIS) Then
                    ' A False result shows the failure code and closes ConMis before leaving, so
                    ' the form stays open for another try.
                    ret = MISDataUpdate_FromDifferentDB(ImportTypeSQL, 1, ConMis, ConCommonMIS, MISPath, "")
                    If Not ret Then
                        If GST_Software = 1 Then
                            IDfordisp = "1702"
                            appname = ""
                            msg = ""
                            STRMESSAGE = ""
                            MsgWelrezo(IDfordisp, appname, msg, STRMESSAGE)   
      					Else
                            IDfordisp = "1474"
                            appname = ""
                            msg = ""
                            STRMESSAGE = ""
                            MsgWelrezo(IDfordisp, appname, msg, STRMESSAGE)   
      					End If
                        ConMis.Close()
                        Exit Sub
                    End If
                ElseIf isStaticMIS Then
                    ' Static merges go to ConStaticMIS and use one failure code whatever
                    ' GST_Software holds.
                    ret = MISDataUpdate_FromDifferentDB(ImportTypeSQL, 1, ConMis, ConStaticMIS, MISPath, "")
                    If ret = False Then
                        IDfordisp = "2587"
                        appname = ""
                        msg = ""
                        STRMESSAGE = ""
                        MsgWelrezo(IDfordisp, appname, msg, STRMESSAGE)
                        ConMis.Close()
                        Exit Sub
                    End If
                Else
                    If GST_Software = 1 Then
                        IDfordisp = "1702"
                    Else
                        IDfordisp = "1474"
                    End If
                    appname = ""
                    msg = ""
                    STRMESSAGE = ""
                    MsgWelrezo(IDfordisp, appname, msg, STRMESSAGE)
                    ConMis.Close()
                    Exit Sub
                End If

                ' Reached only after a successful direct merge; the success code matches the store
                ' that was written.
                If Not isStaticMIS Then
                    If GST_Software = 1 Then
                        IDfordisp = "1703"
                        appname = ""
                        msg = ""
                        STRMESSAGE = ""
                        MsgWelrezo(IDfordisp, appname, msg, STRMESSAGE)
                    Else
                        IDfordisp = "1475"
                        appname = ""
                        msg = ""
                        STRMESSAGE = ""
                        MsgWelrezo(IDfordisp, appname, msg, STRMESSAGE)
                    End If
                Else
                    IDfordisp = "2594"
                    appname = ""
                    msg = ""
                    STRMESSAGE = ""
                    MsgWelrezo(IDfordisp, appname, msg, STRMESSAGE)
                End If
             Else
                'Applicationwise
                If UCase(Trim(MISPath)) = UCase(Trim(data_folder_path & "\otherdata\" & Mismdb_name)) Then
                    If isStaticMIS Then
                        IDfordisp = "2591"
                        appname = ""
                        msg = ""
                        STRMESSAGE = ""
                        MsgWelrezo(IDfordisp, appname, msg, STRMESSAGE)
                    Else
                        If GST_Software = 1 Then
                            IDfordisp = "1704"
                            appname = ""
                            msg = ""
                            STRMESSAGE = ""
                            MsgWelrezo(IDfordisp, appname, msg, STRMESSAGE)
                   		Else
                            IDfordisp = "1476"
                            appname = ""
                            msg = ""
                            STRMESSAGE = ""
                            MsgWelrezo(IDfordisp, appname, msg, STRMESSAGE)
                   		End If
                    End If
                    ConMis.Close()
                    Exit Sub
                Else
                    ' The store must not already be busy. UpdateDatapathMisData runs with
                    ' setdatapath True before MakeCommonMISBusy marks the store busy, and a failed
                    ' marking ends the merge with code 5, the same as a busy store.
                    If ISCommonMISBusy(data_folder_path, isStaticMIS) = False Then
                        setdatapath = True
                        status_changed = False
                        succ = False
                        UpdateDatapathMisData(setdatapath, status_changed, isStaticMIS, succ)
                        If MakeCommonMISBusy(data_folder_path, True, isStaticMIS) = False Then
                            IDfordisp = "5"
                            appname = ""
                            msg = ""
                            STRMESSAGE = ""
                            MsgWelrezo(IDfordisp, appname, msg, STRMESSAGE)
                            ConMis.Close()
                            Exit Sub
                        End If
                    Else
                        IDfordisp = "5"
                        appname = ""
                        msg = ""
                        STRMESSAGE = ""
                        MsgWelrezo(IDfordisp, appname, msg, STRMESSAGE)
                        ConMis.Close()
                        Exit Sub
                    End If
                    ' The merge writes into the live file, which MakeCommonMISBusy renamed to the
                    ' temporary name in otherdata. It gets the live name back, also after a failed
                    ' merge, and is copied to the Miscdb folder.
                    ConMis_new = New ADODB.Connection
                    ' The temporary copy is opened as the merge target, and its full path is also
                    ' passed to the merge together with mode 2.
                    locationConcatenated = data_folder_path & "\otherdata\" & t_mismdb_name
                    OpenDBConnection_Common(ConMis_new, locationConcatenated, False, False, -1, True, 0, False, False, "cmdMerge_Click")
                    ret = MISDataUpdate_FromDifferentDB(ImportTypeSQL, 2, ConMis, ConMis_new, MISPath, data_folder_path & "\otherdata\" & t_mismdb_name)
                    ' Only the message depends on ret. The connection close, rename, text-file
                    ' cleanup and copy below run after both success and failure.
                    If Not ret Then
                        If isStaticMIS Then
                            IDfordisp = "2587"
                            appname = ""
                            msg = ""
                            STRMESSAGE = ""
                            MsgWelrezo(IDfordisp, appname, msg, STRMESSAGE)
                        Else
                            If GST_Software = 1 Then
                                IDfordisp = "1702"
                                appname = ""
                                msg = ""
                                STRMESSAGE = ""
                                MsgWelrezo(IDfordisp, appname, msg, STRMESSAGE)
       						Else
                                IDfordisp = "1474"
                                appname = ""
                                msg = ""
                                STRMESSAGE = ""
                                MsgWelrezo(IDfordisp, appname, msg, STRMESSAGE)
       						End If
                        End If
                    Else
                        If isStaticMIS Then
                            IDfordisp = "2592"
                            appname = ""
                            msg = ""
                            STRMESSAGE = ""
                            MsgWelrezo(IDfordisp, appname, msg, STRMESSAGE)
                        Else
                            If GST_Software = 1 Then
                                IDfordisp = "1703"
                                appname = ""
                                msg = ""
                                STRMESSAGE = ""
                                MsgWelrezo(IDfordisp, appname, msg, STRMESSAGE)
                            Else
                                IDfordisp = "1475"
                                appname = ""
                                msg = ""
                                STRMESSAGE = ""
                                MsgWelrezo(IDfordisp, appname, msg, STRMESSAGE)
                            End If
                        End If
                    End If
                    ' ConMis_new is closed first because it holds the temporary file that is about
                    ' to be renamed back to Mismdb_name; the rename text file in OtherData is then
                    ' deleted.
                    ConMis_new.Close()
                    ConMis_new = Nothing
                    Rename(data_folder_path & "\otherdata\" & t_mismdb_name, data_folder_path & "\otherdata\" & Mismdb_name)
                    DeleteFileNew(data_folder_path & "\OtherData\" & renametxt_name, "cmdMerge_Click", "")
                    ' The matching shared connection is closed while the live file is copied to
                    ' the Miscdb folder, with overwrite passed as True, and reopened afterwards so
                    ' the rest of the program can keep using it.
                    If isStaticMIS = False Then
                        ConCommonMIS.Close()
                    Else
                        ConStaticMIS.Close()
                    End If
                    CopyFileNew(data_folder_path & "\otherdata\" & Mismdb_name, Miscdb_Folder_Path & "\" & Mismdb_name, True, "cmdMerge_Click", 0)
                    If isStaticMIS = False Then
                        ConCommonMIS.Open()
                    Else
                        ConStaticMIS.Open()
                    End If
                End If

            End If

			' issuccess is raised before form_closed_in_code so that, if Close raises, the error
			' handler can clear that flag again; after a normal close issuccess is lowered.
			fs = Nothing
			issuccess = True
			form_closed_in_code = True
            If Me.IsHandleCreated Then
            Else
                Me.Select()
            End If
            Me.Close()
            issuccess = False
        End If
        ' This common exit serves both the closed-form case and the nothing-merged case; in the
        ' empty-path Access case ConMis was never created.
        fs = Nothing
        close_adodbconnection_common(ConMis, True)
        Exit Sub
' Any runtime error lands here: the description is logged with the routine name after ten spaces,
' and both connections are handed to the closing helper.
ErrHand: 
		fs = Nothing
		msglog(VB.Err.Description & Space(10) & "cmdMerge_Click", False, True)
		If issuccess Then form_closed_in_code = False
        close_adodbconnection_common(ConMis, True)
        close_adodbconnection_common(ConMis_new, True)
    End Sub
	''' <summary>
	''' Lets the user pick an existing .mdb file as the Access source; the chosen path goes into
	''' txtMISPath, which cmdMerge_Click reads.
	''' </summary>
	Private Sub cmdMISBrws_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdMISBrws.Click
		On Error GoTo ErrHand
		CommonDialog1Open.Filter = "mdb Files(*.mdb)|*.mdb"
		CommonDialog1Open.ShowReadOnly = False
		CommonDialog1Open.CheckFileExists = True
		CommonDialog1Open.CheckPathExists = True
		CommonDialog1Open.RestoreDirectory = False
		If CommonDialog1Open.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub
		' A cancelled dialog leaves the path as it is.
		If Trim(CommonDialog1Open.FileName) <> "" Then
			txtMISPath.Text = CommonDialog1Open.FileName
			' FromOle turns the OLE system-colour value into a Color for the picked path's text.
			txtMISPath.ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
		End If
		Exit Sub
ErrHand: 
		msglog(VB.Err.Description & Space(10) & "cmdMISBrws_Click", False, True)
	End Sub
	''' <summary>
	''' Acts only when impcon is 27: secUpdation is set to 1 before save_SecondaryDetails runs and
	''' the form closes. For any other impcon the button does nothing.
	''' </summary>
	Private Sub Cmdok_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdok.Click
		On Error GoTo ErrHand
		Dim issuccess As Boolean
		If impcon = 27 Then
			secUpdation = 1
			save_SecondaryDetails()
			' Uses the same issuccess guard as the merge: if Close raises, the handler clears
			' form_closed_in_code again.
			issuccess = True
			form_closed_in_code = True
            If Me.IsHandleCreated Then
            Else
                Me.Select()
            End If
            Me.Close()
            issuccess = False
		End If
		Exit Sub
ErrHand: 
		msglog(VB.Err.Description & Space(10) & "cmdOk_Click", False, True)
        If issuccess Then form_closed_in_code = False
    End Sub
	''' <summary>
	''' Checks a spreadsheet chosen for import and finds or validates its header row. It then opens
	''' the GST mapping window for the import type or, when an existing mapping is unchanged, offers
	''' to run export_tally_inwmformat on that mapping's sub-grid.
	''' </summary>
	Private Sub cmdmapping_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdmapping.Click
		On Error GoTo ErrHand
		Dim fs As Scripting.FileSystemObject
		Dim XlPath As String
		Dim msg As String
		Dim strmessage, strfirstline, strsecondline As String
        Dim FileMappingId As Byte
        Dim lenRtn As Byte
		Dim show_msg_box As Boolean
        Dim IDfordisp As String
		Dim header_row As Integer
        Dim top_scr As Integer
        Dim issuccess As Boolean
		XlPath = Trim(txtxlpath.Text)
		fs = New Scripting.FileSystemObject
		' impcon chooses the mapping: 44 gives 1 (sales wording), 45 and 48 give 2, and 51 gives
		' 3. Any other value leaves 0, which gets the purchase wording in the not-found message
		' and skips both mapping branches, though the form still closes.
		If impcon = 44 Then
			FileMappingId = 1
		ElseIf impcon = 45 Or impcon = 48 Then 
			FileMappingId = 2
        ElseIf impcon = 51 Then
            FileMappingId = 3
        End If
		If Not fs.FileExists(XlPath) Then
			IDfordisp = "1964"
			strmessage = "importType"
            strfirstline = CStr(IIf(FileMappingId = 1, "Sales", "Purchase"))
            strsecondline = ""
            MsgWelrezo(IDfordisp, strmessage, strfirstline, strsecondline)
			Exit Sub
		End If
		' A row box that is not a positive number triggers a header search. For example, txtrw
		' "abc" gives Val 0, so findHeaderRow runs; a result of 7 writes "7" back and keeps the
		' box visible, while 0 clears the box and hides it with its label. A typed "3" skips the
		' search.
		msg = Val(Trim(txtrw.Text))
		show_msg_box = True
		If msg <= 0 Or Not IsNumeric(txtrw.Text) Then
			header_row = findHeaderRow(txtxlpath.Text, False, False, FileMappingId)
            If header_row = 0 Then txtrw.Text = "" Else txtrw.Text = CStr(header_row)
			msg = Val(Trim(txtrw.Text))
			
			If txtrw.Text <> "" Then
				lbltally4.Visible = True
				txtrw.Visible = True
			Else
				lbltally4.Visible = False
				txtrw.Visible = False
			End If
		End If
		
		' The validation receives the header row in msg, the month text and the mapping id; the
		' handler stops if show_msg_box is False afterwards.
		validatexln_rtnheader(XlPath, show_msg_box, msg, txtmonth.Text, FileMappingId)
		If show_msg_box = False Then Exit Sub
		Dim tmp As Short
		' For sales, column 17 of the frmmain.msfg1 row keyed "9.90.45.00.00.00" is read. Text
		' without "+" goes straight to the mapping window; otherwise getsubindex turns that text
		' into the sub-grid index used below.
		If FileMappingId = 1 Then
			'Validation For Bills in 'GST_MAPPING
			If InStr(1, frmmain.msfg1.get_TextMatrix(searchforindex(frmmain.msfg1, "9.90.45.00.00.00", 0, 0, False, 0, ""), 17), "+") = 0 Then
				OpenGST_SubWindow("GST_MAPPING", 0, False)
			Else
				tmp = getsubindex(frmmain.msfg1.get_TextMatrix(searchforindex(frmmain.msfg1, "9.90.45.00.00.00", 0, 0, False, 0, ""), 17))
				' A changed mapping also reopens the mapping window; only an unchanged one offers
				' the choice below.
				If whetherMappingchanged(tmp, FileMappingId) Then
					OpenGST_SubWindow("GST_MAPPING", 0, False)
				Else
                    ' The form is moved below the screen while the message is up. At 15 twips per
                    ' pixel, a 1080-pixel screen is 16200 twips; adding 1000 gives 17200 twips,
                    ' about 1147 pixels. The old top, kept in twips, is restored only when the
                    ' choice ends the handler.
                    top_scr = VB6.PixelsToTwipsY(Me.Top)
                    Me.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height) + 1000)
                    IDfordisp = "2083"
                    strmessage = "importType"
                    strfirstline = "Sales"
                    strsecondline = ""
					lenRtn = MsgWelrezo(IDfordisp, strmessage, strfirstline, strsecondline)
                    ' A return of 6 opens the mapping window, and 7 sets IsTallyImport to 1 while
                    ' export_tally_inwmformat runs on the sub-grid. Any other value puts the form
                    ' back and leaves it open.
                    If lenRtn = 6 Then
                        OpenGST_SubWindow("GST_MAPPING", 0, False)
                    ElseIf lenRtn = 7 Then
                        IsTallyImport = 1
                        export_tally_inwmformat(frmmain.MSFGsw(tmp), True, pb1)
                    Else
                        Me.Top = VB6.TwipsToPixelsY(top_scr)
                        Exit Sub
                    End If
				End If
				
				' IsTallyImport is reset after whichever branch ran, and the error handler resets
				' it too, so it never stays set once this handler ends.
				IsTallyImport = 0
			End If
		ElseIf FileMappingId = 2 Or FileMappingId = 3 Then 
			'Validation For Bills in 'GST_MAPPING
			If InStr(1, frmmain.msfg1.get_TextMatrix(searchforindex(frmmain.msfg1, "9.90.50.00.00.00", 0, 0, False, 0, ""), 17), "+") = 0 Then
                OpenGST_SubWindow(CStr(IIf(FileMappingId = 2, "GST_MAPPING_PURCHASE_2A", "GST_MAPPING_PURCHASE_2B")), 0, False)
            Else
				tmp = getsubindex(frmmain.msfg1.get_TextMatrix(searchforindex(frmmain.msfg1, "9.90.50.00.00.00", 0, 0, False, 0, ""), 17))
				If whetherMappingchanged(tmp, FileMappingId) Then
                    OpenGST_SubWindow(CStr(IIf(FileMappingId = 2, "GST_MAPPING_PURCHASE_2A", "GST_MAPPING_PURCHASE_2B")), 0, False)
				Else
                    top_scr = VB6.PixelsToTwipsY(Me.Top)
                    Me.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height) + 1000)
                    IDfordisp = "2083"
                    strmessage = "importType"
                    strfirstline = "Purchase"
                    strsecondline = ""
                    lenRtn = MsgWelrezo(IDfordisp, strmessage, strfirstline, strsecondline)
					If lenRtn = 6 Then
                        OpenGST_SubWindow(CStr(IIf(FileMappingId = 2, "GST_MAPPING_PURCHASE_2A", "GST_MAPPING_PURCHASE_2B")), 0, False)
                    ElseIf lenRtn = 7 Then 
                        If FileMappingId = 2 Then
                            IsTallyImport = 2
                        ElseIf FileMappingId = 3 Then
                            IsTallyImport = 3
                        End If
                        export_tally_inwmformat(frmmain.MSFGsw(tmp), True, pb1)
                    Else
                        Me.Top = VB6.TwipsToPixelsY(top_scr)
                        Exit Sub
                    End If
				End If
				
				IsTallyImport = 0
			End If
        End If
        ' Every path that reaches here closes the form, with the issuccess guard restoring
        ' form_closed_in_code if Close fails.
        issuccess = True
			form_closed_in_code = True
            If Me.IsHandleCreated Then
            Else
                Me.Select()
            End If
            Me.Close()
            issuccess = False
        Exit Sub
ErrHand: 
		IsTallyImport = 0
        msglog(VB.Err.Description & Space(10) & "cmdmapping", False, True)
        If issuccess Then form_closed_in_code = False
    End Sub
	''' <summary>
	''' Verifies an OTP typed by the user; only a box with no characters at all is rejected, so
	''' spaces pass. The OTP mobile number is read from the server-settings grid under GSP_OTP_MOBNO
	''' and sent with the OTP in VERIFY mode.
	''' </summary>
	Private Sub cmdvalotp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdvalotp.Click
		On Error GoTo ErrHand
		Dim mobile_No As String
		Dim IDfordisp, appname, msg, STRMESSAGE As String
		If txtenterotp.Text = "" Then
			IDfordisp = "1757"
			appname = ""
			msg = ""
			STRMESSAGE = ""
			MsgWelrezo(IDfordisp, appname, msg, STRMESSAGE)
			Exit Sub
		End If
		mobile_No = ""
		GetCompInfoFromGrid(MDIItax.Msfg_ServerSetting, "GSP_OTP_MOBNO", mobile_No, "", Nothing)
		SendOTP_ForGSP("VERIFY", txtenterotp.Text, mobile_No)
		Exit Sub
ErrHand: 
		msglog(VB.Err.Description & Space(10) & "cmdvalotp_Click", False, True)
	End Sub
End Class
