' Handles clicks for the form's toolbars and its ITR menu items, plus a few file-system helpers.
' Toolbar_ButtonClick receives every toolbar button click, finds which toolbar owns the button and
' hands it to that toolbar's handler. Toolbar4_ButtonClick acts on the button's Tag: it checks the
' button while the action runs and unchecks it at label L. It shares form-level state such as
' fbtflag, plflag, specialFBT_flag, special_sw_name and proc_stack with the routines it calls.
' Second_Time_Process clears leftover folders through the recursive delete_folder, and the menu
' handlers disable their item while the ITR form opens.
Option Strict Off
Option Explicit On
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class frmmain
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' NotThismenu left False marks the clicked button as checked. The index comes from the
	''' button's own owner, so it only lines up with Toolbar(4) when the button sits on that
	''' toolbar.
	''' </summary>
	Public Sub Toolbar4_ButtonClick(ByVal Button As System.Windows.Forms.ToolStripButton, Optional ByRef NotThismenu As Boolean = False)
        On Error GoTo merror
        ' Stops before any state changes if the pre-click check for toolbar 4 refuses the click.
        If Not ProcessBeforeToolBarClick(4) Then Exit Sub
        Toolbar(4).Refresh()
        If NotThismenu = False Then
            CType(Toolbar(4).Items(Button.Owner.Items.IndexOf(Button)), System.Windows.Forms.ToolStripButton).Checked = True
        End If
        ' Reset before dispatch because fbt() and the MISC popup menu set fbtflag, and the code
        ' below reads it to choose a branch.
        fbtflag = 0
        Select Case UCase(Trim(Button.Tag))
            Case "ITR"
                ITRDataEntry(True)
            Case "TB"
                If Not ThisFeatureApplicable("TRIALBAL") Then GoTo L
                ' When ITR_To_TB is 1 the TB button does nothing. Otherwise the trial-balance
                ' submenu pops up just under the TB button, 24 pixels below the toolbar's bottom
                ' edge, or the trial balance loads directly if no submenu is needed.
                If Not ITR_To_TB = 1 Then
                    If ShowTBsubMenu() Then
                        ShowPopupMenu(Toolbar(4).Left + setleftpos(Toolbar(4), toolbar_index(Toolbar(4), "TB")), Toolbar(4).Top + Toolbar(4).Height + 24, Me, mnuTrialBalanceMain)
                    Else
                        LoadTrailBalance(0)
                    End If

                End If
            Case "FBT"
                If Not ThisFeatureApplicable("FBT") Then GoTo L
                ' fbt() sets fbtflag. Only the value 3 goes on to the save with the special window
                ' settings, which are then put back to their normal values (empty name, 5 columns,
                ' flag 0).
                fbt()
                If fbtflag = 3 Then
                    specialFBT_flag = 1
                    special_sw_name = "FBR"
                    If menu_sw_save("9.12.00.00.00.00") Then GoTo L
                    special_sw_name = ""
                    totalsubwindowcolumns = 5
                    specialFBT_flag = 0
                End If
            Case "3CD"
                Show3cdDetails()
            Case "IT"
                If Not fullmode Then
                    modechange()
                End If
            Case "PL"
                If Not ThisFeatureApplicable("BALSHEET") Then GoTo L
                If CheckIfFeatureAvailableForCurStatus("PL") Then
                    If ShowTBsubMenu() Then
                        MsgWelrezo("620")
                    Else
                        ' plflag tells LoadTrailBalance which statement to build: 1 here for PL, 2
                        ' in the BS case below. It is set only when no submenu is pending, so
                        ' message 620 shows instead of loading.
                        plflag = 1
                        LoadTrailBalance(0)
                    End If
                End If
            Case "BS"
                If Not ThisFeatureApplicable("BALSHEET") Then GoTo L
                If CheckIfFeatureAvailableForCurStatus("BS") Then
                    If ShowTBsubMenu() Then
                        MsgWelrezo("620")
                    Else
                        plflag = 2
                        LoadTrailBalance(0)
                    End If
                End If
            Case "MISC"
                ' The Tag is cleared before the popup because the lines after ShowPopupMenu read
                ' fbtflag and mnuview.Tag. They rely on those values being set by the menu choice
                ' by the time the popup returns.
                MDIItax.mnuview.Tag = ""
                ShowPopupMenu(Toolbar(4).Left + setleftpos(Toolbar(4), toolbar_index(Toolbar(4), "MISC")), Toolbar(4).Top + Toolbar(4).Height + 24, Me, mnumiscmain)
                ' fbtflag 4 follows the same path as the FBT case, but saves under the WTX window
                ' name and code.
                If fbtflag = 4 Then
                    If Not ThisFeatureApplicable("WTX") Then GoTo L
                    fbt()
                    If fbtflag = 3 Then
                        specialFBT_flag = 1
                        special_sw_name = "WTX"
                        If menu_sw_save("9.14.00.00.00.00") Then GoTo L
                        special_sw_name = ""
                        totalsubwindowcolumns = 5
                        specialFBT_flag = 0
                    End If
                Else
                    If MDIItax.mnuview.Tag <> "" Then
                        ' Adds a marker to the proc_stack trail, then opens the view named in the
                        ' Tag and clears it so a later popup starts empty.
                        proc_stack = proc_stack & ">u"
                        mnusubviews_Click_event(CStr(MDIItax.mnuview.Tag))
                        MDIItax.mnuview.Tag = ""
                    End If
                End If
            Case "GST"
                Dim fulldate As String
                ' Formatting Today and parsing it back with CDate drops the time part. The stored
                ' value is the date six days before today, in dd-mmm-yyyy form.
                fulldate = VB6.Format(DateAdd(DateInterval.Day, -6, CDate(VB6.Format(Today, "dd-mmm-yyyy"))), "dd-mmm-yyyy")
                SaveCompInfoToGrid(MDIItax.Msfg_UserInfo, "GST_OFFER_SHOWN", fulldate)

                Fraoffer.Visible = False

                OpenGST_EXE()
            Case "ANNUALRETURN"
                ' Each early exit in this case unchecks the button itself, because Exit Sub skips
                ' the unchecking done at label L.
                If Gstr9_Blck_Proc() Then
                    CType(Toolbar(4).Items(Button.Owner.Items.IndexOf(Button)), System.Windows.Forms.ToolStripButton).Checked = False
                    Exit Sub
                ElseIf Trim(txtname(12).Text) = "" Then
                    MsgWelrezo("1670")
                    txtname(12).Focus()
                    CType(Toolbar(4).Items(Button.Owner.Items.IndexOf(Button)), System.Windows.Forms.ToolStripButton).Checked = False
                    Exit Sub
                ElseIf Trim(txtname(11).Text) = "" Then
                    MsgWelrezo("1678")
                    txtname(11).Focus()
                    CType(Toolbar(4).Items(Button.Owner.Items.IndexOf(Button)), System.Windows.Forms.ToolStripButton).Checked = False
                    Exit Sub

                Else
                    ' hasblocks and Dispjson start as False. The branches below act on whatever
                    ' GSTR9_visible leaves in them, and Avoidformloadforvarref is 1 only for the
                    ' duration of that call.
                    Dim hasblocks, Dispjson As Boolean
                    Avoidformloadforvarref = 1
                    GSTR9_visible(hasblocks, Dispjson, frmfbt)
                    Avoidformloadforvarref = 0
                    If hasblocks Then
                        MsgWelrezo("1983")
                        If Not Toolbar(4).IsDisposed Then
                            CType(Toolbar(4).Items(Button.Owner.Items.IndexOf(Button)), System.Windows.Forms.ToolStripButton).Checked = False
                        End If

                        Exit Sub
                    End If
                    If Dispjson Then
                        Open_GSTR_Prvfile()
                    Else
                        OpenGST_SubWindow("GST_ANNUALRETURN")
                    End If
                    ' After the annual return opens, toolbar 1's EXCELEXPORT button shows the
                    ' GST_SUM icon from the Icons folder.
                    Toolbar(1).Items(toolbar_index(Toolbar(1), "EXCELEXPORT")).Image = ImageFromFile(curdir1 & "\Icons\GST_SUM.ico")
                End If

        End Select
' Cases that finish normally or jump here with GoTo L end here. The button is unchecked only while
' the ADODB connection is open and the toolbar still exists.
L:
        fbtflag = 0
        If con.State = ADODB.ObjectStateEnum.adStateOpen Then
            If Not Toolbar(4).IsDisposed Then
                CType(Toolbar(4).Items(Button.Owner.Items.IndexOf(Button)), System.Windows.Forms.ToolStripButton).Checked = False
            End If
        End If
        Exit Sub
' Errors are logged without the unchecking at L, so the button can stay checked.
merror:
        msglog(Err.Description & Space(10) & "Toolbar4_ButtonClick", False, True)
    End Sub
	Private Sub Toolbar_ButtonClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _
        __Toolbar_0_Button1.Click, __Toolbar_0_Button2.Click, __Toolbar_0_Button3.Click, _
        __Toolbar_1_Button1.Click, __Toolbar_1_Button2.Click, __Toolbar_1_Button3.Click, __Toolbar_1_Button4.Click, _
        __Toolbar_1_Button5.Click, __Toolbar_1_Button6.Click, __Toolbar_1_Button7.Click, __Toolbar_1_Button8.Click, _
        __Toolbar_1_Button9.Click, __Toolbar_1_Button10.Click, __Toolbar_1_Button11.Click, __Toolbar_1_Button12.Click, _
        __Toolbar_1_Button13.Click, __Toolbar_1_Button14.Click, __Toolbar_1_Button15.Click, __Toolbar_1_Button16.Click, _
        __Toolbar_1_Button17.Click, __Toolbar_1_Button18.Click, _
        __Toolbar_2_Button1.Click, __Toolbar_2_Button2.Click, __Toolbar_2_Button3.Click, __Toolbar_2_Button4.Click, _
        __Toolbar_2_Button5.Click, __Toolbar_2_Button6.Click, __Toolbar_2_Button7.Click, _
        __Toolbar_3_Button1.Click, _
        __Toolbar_4_Button1.Click, __Toolbar_4_Button2.Click, __Toolbar_4_Button3.Click, __Toolbar_4_Button4.Click, _
        __Toolbar_4_Button5.Click, __Toolbar_4_Button6.Click, __Toolbar_4_Button7.Click, __Toolbar_4_Button8.Click, _
        __Toolbar_4_Button9.Click, __Toolbar_4_Button10.Click, _
        __Toolbar_5_Button1.Click
        
        ' Index is computed before On Error is set, so a failure while finding the owner is not
        ' caught by merror.
        Dim Index As Integer = Toolbar.GetIndex(CType(eventSender, System.Windows.Forms.ToolStripItem).Owner)
        On Error GoTo merror
        ' avoiduser_action can veto any toolbar click before it is routed.
        If avoiduser_action("Toolbar_ButtonClick") Then Exit Sub
        Select Case Index
            Case 0
                Toolbar0_ButtonClick(eventSender)
            Case 1
                ' Toolbars 1 and 2 add their own marker to proc_stack before dispatching; the
                ' other toolbars add none.
                proc_stack = proc_stack & ">ce"
                Toolbar1_ButtonClick(eventSender)
            Case 2
                proc_stack = proc_stack & ">cf"
                Toolbar2_ButtonClick(eventSender)
            Case 3
                Toolbar3_ButtonClick(eventSender)
            Case 4
                ' eventSender is an Object; with Option Strict Off it is converted to
                ' ToolStripButton at run time.
                Toolbar4_ButtonClick(eventSender)
            Case 5
                Toolbar5_ButtonClick(eventSender)
        End Select
        Exit Sub
merror:
        msglog(Err.Description & Space(10) & "Toolbar_ButtonClick")
    End Sub


    ''' <summary>
    ''' Returns True only when asstyr is not blank and the derived main*.mdb file is absent. A blank
    ''' value, an existing file or an error all return the default False.
    ''' </summary>
    Private Function DbMainIsMissing(ByRef asstyr As String) As Boolean
        On Error GoTo ErrHandler
        Dim dbfilename As String
        Dim fso As New Scripting.FileSystemObject
        If Trim(asstyr) <> "" Then
            ' The file name takes characters 3–4 and the last two characters of asstyr. For
            ' "abcd-ef" that gives "cd" and "ef", so the file is mainCDEF-style "maincdef.mdb". A
            ' value shorter than two characters makes Mid start at 0 or below, which raises an
            ' error that is logged.
            dbfilename = curdir1 & "\dbmain\main" & Mid(asstyr, 3, 2) & Mid(asstyr, Len(asstyr) - 1, 2) & ".mdb"
            If Not fso.FileExists(dbfilename) Then Return True
        End If
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "DbMainIsMissing")
    End Function
	
	''' <summary>
	''' Removes folders whose names extend the 6-character prefixes "Sample" (in curdir1) and
	''' "Blanks" (in docs). Mid(Filename, 7) is the part after the prefix, so "Sample" itself is
	''' kept while "Sample2" is deleted.
	''' </summary>
	Private Sub Second_Time_Process()
		
		Dim Filename As String
		Dim Temp As String
		On Error GoTo merror
		Filename = Dir(curdir1 & "\Sample*", FileAttribute.Directory)
		Do While Filename <> ""
			Temp = Mid(Filename, 7)
			If Trim(Temp) <> "" Then delete_folder(curdir1 & "\" & Filename)
            ' delete_folder works through FileSystemObject, not Dir, so calling Dir() here still
            ' continues the same enumeration.
            Filename = Dir()
		Loop 
		
		Filename = Dir(curdir1 & "\docs\Blanks*", FileAttribute.Directory)
		Do While Filename <> ""
			Temp = Mid(Filename, 7)
			If Trim(Temp) <> "" Then delete_folder(curdir1 & "\docs\" & Filename)
			Filename = Dir()
		Loop 
		
		Exit Sub
merror: 
		msglog(Err.Description & Space(10) & "Second_Time_Process")
	End Sub
	''' <summary>
	''' Deletes the files first, then recurses into each subfolder, and removes a folder only once
	''' its size is 0. A folder that still holds an undeletable file stays in place along with its
	''' parents.
	''' </summary>
	Public Sub delete_folder(ByVal FolderPath As String)
		
		Dim Fol As Object
		Dim Fil As Object
		Dim objFSO As Scripting.FileSystemObject
		Dim objFolder As Object
		Dim objSubfolders As Object
		Dim objFiles As Object
		
		On Error GoTo ERR_HANDLER
		objFSO = New Scripting.FileSystemObject
		objFolder = objFSO.GetFolder(FolderPath)
		objSubfolders = objFolder.SubFolders
		objFiles = objFolder.Files
		
		For	Each Fil In objFiles
            ' DeleteFileNew receives the caller name "delete_folder" along with the full path
            ' built by BuildPath.
            DeleteFileNew(objFSO.BuildPath(FolderPath, Fil.Name), "delete_folder")
		Next Fil
		
		For	Each Fol In objSubfolders
			
			Call delete_folder(Fol.path)
			
		Next Fol
        If CType(objFSO.GetFolder(FolderPath), Scripting.IFolder).Size = 0 Then
            CType(objFSO, Scripting.IFileSystem3).DeleteFolder(FolderPath)
        End If
        Fol = Nothing
		Fil = Nothing
		objFSO = Nothing
		objFolder = Nothing
		objSubfolders = Nothing
		objFiles = Nothing
		Exit Sub
		
		
ERR_HANDLER: 
		' VB errors 5, 70 and 75 (invalid call, permission denied, path/file access) skip the
		' failing statement and carry on. Any other error releases the objects and is logged under
		' "DeleteFolder".
		If Err.Number = 5 Or Err.Number = 70 Or Err.Number = 75 Then
			Resume Next
		End If
		Fol = Nothing
		Fil = Nothing
		objFSO = Nothing
		objFolder = Nothing
		objSubfolders = Nothing
		objFiles = Nothing
		msglog(Err.Description & Space(10) & "DeleteFolder")
	End Sub
	
	Public Sub mnuItrdata_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuItrdata.Click
		' The menu is a control array, and the item's Tag supplies the number appended to "Form"
		' to pick the ITR form.
		Dim index As Integer = mnuItrdata.GetIndex(eventSender)
		On Error GoTo merror
		
		' The item is disabled while EnterITRForms runs so it cannot be clicked again before the
		' form opens.
		mnuItrdata(index).Enabled = False
		EnterITRForms("Form" & mnuItrdata(index).Tag, True)
		mnuItrdata(index).Enabled = True
		Exit Sub
		
merror: 
		msglog(Err.Description & Space(10) & "mnuItrdata")
	End Sub

    Public Sub mnuItrPaperReturn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuItrPaperReturn.Click
        On Error GoTo merror
        mnuItrPaperReturn.Enabled = False
        ' Opens the form whose name is "Form" plus the item's Tag, passing "DOC" as the last
        ' argument and leaving the two middle optional arguments at their defaults.
        ShowITRForms("Form" & mnuItrPaperReturn.Tag,,, "DOC")
        mnuItrPaperReturn.Enabled = True
        Exit Sub
merror:
        msglog(Err.Description & Space(10) & "mnuItrPaperReturn_Click")
    End Sub

    Public Sub mnuItrEReturn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuItrEReturn.Click
        On Error GoTo merror
        ' The e-return is refused for a read-only file, and refused with message 3060 when
        ' e_return_block reports a block.
        If CheckReadOnlyFile() Then Exit Sub
        If e_return_block() Then
            MsgWelrezo("3060")
            Exit Sub
        End If
        mnuItrEReturn.Enabled = False
        XMLITRForms("Form" & mnuItrEReturn.Tag)
        mnuItrEReturn.Enabled = True

        Exit Sub
merror:
        msglog(Err.Description & Space(10) & "mnuItrEReturn_Click")
    End Sub

    Public Sub mnuheadingdataentry_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuheadingdataentry.Click
        On Error GoTo merror
        ' Both heading items only show message 622 and set Showagain to 1.
        MsgWelrezo("622")
        Showagain = 1
        Exit Sub
merror:
        msglog(Err.Description & Space(10) & "mnuheadingdataentry_Click")
    End Sub

    Public Sub mnuheadingtoolbarbutton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuheadingtoolbarbutton.Click
        On Error GoTo merror
        MsgWelrezo("622")
        Showagain = 1
        Exit Sub
merror:
        msglog(Err.Description & Space(10) & "mnuheadingtoolbarbutton_Click")
    End Sub

    Public Sub mnuItrFilled_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuItrFilled.Click
        On Error GoTo merror
        mnuItrFilled.Enabled = False
        EnterITRForms("Form" & mnuItrFilled.Tag, True)
        mnuItrFilled.Enabled = True
        Exit Sub
merror:
        msglog(Err.Description & Space(10) & "mnuItrFilled_Click")
    End Sub

    Public Sub mnuitrrecommended_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuItrRecommended.Click
        On Error GoTo merror
        mnuItrRecommended.Enabled = False
        ' Unlike the data, filled and other-ITR items, the recommended item passes False to
        ' EnterITRForms.
        EnterITRForms("Form" & mnuItrRecommended.Tag, False)
        mnuItrRecommended.Enabled = True
        Exit Sub
merror:
        msglog(Err.Description & Space(10) & "mnuitrrecommended_Click")
    End Sub

    Public Sub mnusubotherItrdata_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnusubotherItrdata.Click
        ' Same control-array pattern as mnuItrdata_Click: the index selects the item, and the
        ' item's Tag names the form.
        Dim index As Integer = mnusubotherItrdata.GetIndex(eventSender)

        On Error GoTo merror
        mnusubotherItrdata(index).Enabled = False
        EnterITRForms("Form" & mnusubotherItrdata(index).Tag, True)
        mnusubotherItrdata(index).Enabled = True
        Exit Sub
merror:
        msglog(Err.Description & Space(10) & "mnusubotherItrdata")
    End Sub
End Class
