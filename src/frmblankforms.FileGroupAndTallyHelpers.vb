' Helper members of the form cover several tasks: showing a text-box context menu, moving the open
' tax file into a folder built from the group and subgroup fields, removing a stored CA login
' entry, finding an Excel header row, laying out the Tally import buttons, showing the progress
' frame, and loading blocked-import notices into a grid. They share form-level state such as
' curfile, openfnumber, impcon and data_folder_path. openfnumber holds the handle of the current
' file, which is kept open with LockWrite; -120 marks that no handle is held. The move routine
' therefore closes that handle before moving the file and reopens a handle whether the move
' succeeds or fails.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.Win32
Imports System.ServiceModel
Imports System.ServiceModel.Channels
Imports System.ServiceModel.Description
Imports Microsoft.VisualBasic.FileIO.FileSystem
Partial Friend Class frmblankforms
    Inherits System.Windows.Forms.Form

    Private Sub TxtFileDetails_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles txtfiledetails.MouseDown
        ' Dividing the MouseButtons flag by &H100000 turns Left (&H100000) into 1 and Right
        ' (&H200000) into 2. Dividing the modifier keys by &H10000 gives 1 for Shift alone.
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim x As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim y As Single = VB6.PixelsToTwipsY(eventArgs.Y)
        Dim Index As Short = txtfiledetails.GetIndex(eventSender)
        On Error GoTo FileDeatilBoxMouseDown_Error
        ' The tooltip is hidden and the context menu offered only while impcon is 22; in any other
        ' mode a right-click does nothing here.
        If impcon = 22 Then
            pictooltip.Visible = False
            lbltooltip.Visible = False
            If Button = 2 Then
                ' Passes the single text box of the control array that raised the event, found
                ' through its index, so the menu acts on that box.
                Call ShowPopUpMnu_TxtBoxRytClk(Me, Nothing, txtfiledetails(Index), 0, 0, False, False, True)
            End If
        End If
        Exit Sub
FileDeatilBoxMouseDown_Error:
        Call MsgLog(Err.Description & Space(10) & "TxtFileDetails_MouseDown", False, True)
    End Sub
    ''' <summary>
    ''' Returns True when nothing needs moving, when the path is unchanged or when the move
    ''' succeeds. It returns False when the user answers No or Cancel, when the existing target
    ''' cannot be read, when the move fails, or when an error occurs.
    ''' </summary>
    Public Function Check_MoveTaxFileOnGroupChange() As Boolean
        'Old file is not deleted,on changing Category the group in the general tab
        '(Same File is created under the Proper category)
        On Error GoTo ErrHandler
        Dim strmsg As String = ""
        Dim SearchedFileData As client_info
        Dim newfilepath As String
        Dim revisedfilepath As String
        Dim res As MsgBoxResult
        Dim filenum As Short
        Dim cFilenameOnly As String
        Dim ff As Scripting.FileSystemObject
        SearchedFileData = New client_info
        Check_MoveTaxFileOnGroupChange = True
        If curfile <> "" Then
            ' Grid cells (7,6) and (7,7) hold the group and subgroup last stored for the file, and
            ' text boxes 1 and 2 hold the edited values. A move is considered only when either of
            ' them differs.
            If frmmain.msfg1.get_TextMatrix(7, 6) <> txtfiledetails.Item(1).Text Or frmmain.msfg1.get_TextMatrix(7, 7) <> txtfiledetails.Item(2).Text Then
                ff = New Scripting.FileSystemObject
                revisedfilepath = data_folder_path & "\" & Trim(frmmain.txtname.Item(2).Text)
                ' The subgroup is appended only under a non-empty group, giving
                ' data_folder_path\name\group\subgroup, or data_folder_path\name alone when the
                ' group is blank.
                If (txtfiledetails.Item(1).Text <> "") Then
                    revisedfilepath = revisedfilepath & "\" & txtfiledetails.Item(1).Text
                    If (txtfiledetails.Item(2).Text <> "") Then
                        revisedfilepath = revisedfilepath & "\" & txtfiledetails.Item(2).Text
                    End If
                End If
                newfilepath = revisedfilepath & "\" & ff.GetFileName(curfile)
                'Now check if file with same name exist. If it exist show warnning else overwrite it.
                If ff.FileExists(newfilepath) Then
                    Dim fileOpenFlag As Byte
                    fileOpenFlag = 1
                    'auvc-187
                    Dim scannedfnameOnly As String = OpnFileToGetPan(newfilepath, "", False)
                    ' "ERR1" and "ERR" are the failure results of OpnFileToGetPan; each shows its
                    ' own message and aborts without moving anything.
                    If (scannedfnameOnly = "ERR1") Then
                        MsgWelrezo("1570", "newfilepath", newfilepath, "")
                        Return False
                    ElseIf scannedfnameOnly = "ERR" Then
                        MsgWelrezo("1804", "newfilepath", newfilepath, "")
                        Return False
                    End If
                    ' When the file already at the target has a different value from grid cell
                    ' (0,9), and that cell is not blank, the moved file gets a distinct name
                    ' instead of colliding with it.
                    If UCase(Trim(scannedfnameOnly)) <> UCase(Trim(frmmain.msfg1.get_TextMatrix(0, 9))) And Trim(frmmain.msfg1.get_TextMatrix(0, 9)) <> "" Then
                        Dim scannedFName As String
                        ' The name is cut just before the last ".tax", found without regard to
                        ' case; the cell value with its spaces removed and the assessment-year tag
                        ' are then appended only if each is not already present.
                        scannedFName = Mid(ff.GetFileName(curfile), 1, InStrRev(ff.GetFileName(curfile), ".tax", , CompareMethod.Text) - 1)
                        If InStr(1, scannedFName, Replace(Trim(frmmain.msfg1.get_TextMatrix(0, 9)), " ", ""), CompareMethod.Text) = 0 Then
                            scannedFName = scannedFName & "_" & Replace(Trim(frmmain.msfg1.get_TextMatrix(0, 9)), " ", "") 'auvc-187
                        End If
                        ' For an AssYear such as 2016-2017, characters 3–4 give "16" and the text
                        ' from position 8 gives "17", so the tag is "16-17". A file client.tax
                        ' with cell value "AB 12" becomes client_AB12_16-17.tax.
                        If InStr(1, scannedFName, Mid(AssYear, 3, 2) & "-" & Mid(AssYear, 8), CompareMethod.Text) = 0 Then
                            scannedFName = scannedFName & "_" & Mid(AssYear, 3, 2) & "-" & Mid(AssYear, 8)
                        End If
                        newfilepath = revisedfilepath & "\" & scannedFName & ".tax"
                    End If

                    ' If even the adjusted name exists, a note is appended to the confirmation
                    ' text warning that the file there will be overwritten.
                    If ff.FileExists(newfilepath) Then
                        If Trim(frmmain.msfg1.get_TextMatrix(0, 9)) = "" Then
                            strmsg = vbCrLf & vbCrLf & "Please note that a file having same File name already exists in the new path and it will be overwritten."
                        Else
                            strmsg = vbCrLf & vbCrLf & "Please note that a file having same File name and PAN already exists in the new path and it will be overwritten."
                        End If
                    End If
                End If
                'If file already on selected path Then don't move it
                If UCase(newfilepath) <> UCase(curfile) Then
                    ' The second argument names the placeholders and the third supplies their
                    ' pipe-separated values in the same order. The reply may be Yes, No or Cancel.
                    res = MsgWelrezo("1402", "newfilepath|newfilename|msgstr_Note", ff.GetParentFolderName(newfilepath) & "|\" & ff.GetFileName(newfilepath) & "|" & strmsg, "")
                    If res = MsgBoxResult.Yes Then
                        If newfilepath <> "" Then
                            ' The current file is held open with LockWrite, so its handle must be
                            ' released before the file can be moved.
                            If openfnumber <> -120 Then
                                FileClose(openfnumber)
                                openfnumber = -120
                            End If
                            ' Create folder(if not exist) Now as file is going to move to new path. So one required to create new path.
                            revisedfilepath = data_folder_path & "\" & Trim(frmmain.txtname.Item(2).Text)
                            If txtfiledetails.Item(1).Text <> "" Then
                                revisedfilepath = revisedfilepath & "\" & txtfiledetails.Item(1).Text
                                ' Each folder level is created separately, because the subgroup
                                ' folder can only be made once its group folder exists.
                                Call check_folder_create_if_not(revisedfilepath, True, "Nothing")
                                If txtfiledetails.Item(2).Text <> "" Then
                                    revisedfilepath = revisedfilepath & "\" & txtfiledetails.Item(2).Text
                                    Call check_folder_create_if_not(revisedfilepath, True, "Nothing")
                                End If
                            End If
                            cFilenameOnly = ""
                            ' Any file already at the target is first renamed to a temporary name
                            ' in the same folder. The move can then proceed, and the old file can
                            ' be restored if the move fails.
                            cFilenameOnly = getTempFilename(revisedfilepath, ff.GetFileName(curfile))
                            If ff.FileExists(newfilepath) Then
                                Rename(newfilepath, revisedfilepath & "\" & cFilenameOnly)
                            End If
                            If MoveFileNew(curfile, newfilepath, "Check_MoveTaxFileOnGroupChange") = False Then
                                MsgWelrezo("1571", "oldfilepath|newfilepath", curfile & "|" & newfilepath, "")
                                filenum = FreeFile()
                                ' On failure the original file is reopened with the same locking
                                ' and record length, so the form keeps holding the file it started
                                ' with.
                                FileOpen(filenum, curfile, OpenMode.Binary, OpenAccess.Default, OpenShare.LockWrite, Len(SearchedFileData))
                                openfnumber = filenum
                                Check_MoveTaxFileOnGroupChange = False
                                ' Puts the previously existing target file back under its own
                                ' name.
                                If ff.FileExists(revisedfilepath & "\" & cFilenameOnly) Then
                                    Rename(revisedfilepath & "\" & cFilenameOnly, newfilepath)
                                End If
                            Else
                                filenum = FreeFile()
                                ' On success the handle and curfile are switched to the new path,
                                ' so later saves write to the moved file.
                                FileOpen(filenum, newfilepath, OpenMode.Binary, OpenAccess.Default, OpenShare.LockWrite, Len(SearchedFileData))
                                openfnumber = filenum
                                curfile = newfilepath
                                ' Strips the folder and the extension to get the display name;
                                ' with File_Extnsn "tax", ...\client.tax gives client.
                                strmsg = Mid(newfilepath, InStrRev(newfilepath, "\") + 1)
                                strmsg = Mid(strmsg, 1, (InStrRev(strmsg, "." & File_Extnsn, , CompareMethod.Text) - 1))
                                'after selecting the no of files and closing the screen the files is updating to below of recent list box-28/07/2016
                                frmmain.SaveToRecentGrid(strmsg, newfilepath, MDIItax.MsfgRecent)
                                ' Once the move succeeds, the temporary copy of the overwritten
                                ' file is no longer needed.
                                DeleteFileNew(revisedfilepath & "\" & cFilenameOnly, "Check_MoveTaxFileOnGroupChange", "")
                            End If
                        End If
                    ElseIf res = MsgBoxResult.No Then
                        Check_MoveTaxFileOnGroupChange = False ' Do not continue further process and maintain field values as it is.
                    ElseIf res = MsgBoxResult.Cancel Then
                        'Reset the controls
                        txtfiledetails.Item(1).Text = frmmain.msfg1.get_TextMatrix(7, 6)
                        ' Cancel restores both fields from the stored grid values and hides the
                        ' search list, leaving the file where it is.
                        txtfiledetails.Item(2).Text = frmmain.msfg1.get_TextMatrix(7, 7)
                        Me.lstsearch.Visible = False
                        Check_MoveTaxFileOnGroupChange = False
                    End If
                End If
            End If
        End If
        ff = Nothing
        Exit Function
ErrHandler:
        ff = Nothing
        ' Any error reports failure so the caller stops; ff is released before the error is
        ' logged.
        Check_MoveTaxFileOnGroupChange = False
        Call MsgLog(Err.Description & Space(10) & "Check_MoveTaxFileOnGroupChange", False, True)
        Exit Function
    End Function
    ''' <summary>
    ''' Asks for confirmation (message section 1496), then removes one membership entry from
    ''' CALogin_details.txt and confirms with section 1497.
    ''' </summary>
    Private Sub DeleteCAPassword(ByVal sMembershipnum As String)
        On Error GoTo DeleteCAPassword_err
        Dim strmsg1 As String
        Dim fileLines() As String
        Dim csectionName As String
        Dim strmsg As String
        Dim strmsg2 As String
        Dim MSFArray As String
        Dim FilePath As String
        ReDim fileLines(25)
        csectionName = 1496
        strmsg = ""
        strmsg1 = ""
        strmsg2 = ""
        If MsgWelrezo(csectionName, strmsg, strmsg1, strmsg2) = MsgBoxResult.Yes Then
            ' With only one row in the grid, the whole file is deleted and the loop below is not
            ' used, so sMembershipnum is not compared in this case. The success message appears
            ' only if the delete reports True.
            If Me.MSF_CADestailsFromFile.Rows = 1 Then
                FilePath = data_folder_path & "\OtherData\CALogin_details.txt"
                If DeleteFileNew(FilePath, "DeleteCAPassword", "") Then
                    csectionName = 1497
                    MsgWelrezo(csectionName, "", "", "")
                End If

            Else
                ' Only the first row whose trimmed first column equals the membership number is
                ' removed. If none matches, the grid is unchanged but is still written back and
                ' the success message still shows.
                For intcount As Integer = 0 To Me.MSF_CADestailsFromFile.Rows - 1
                    If Trim(Me.MSF_CADestailsFromFile.get_TextMatrix(intcount, 0)) = sMembershipnum Then
                        Me.MSF_CADestailsFromFile.RemoveItem(intcount)
                        Exit For
                    End If
                Next intcount
                MSFArray = data_folder_path & "\OtherData\CALogin_details.txt"
                ' Rewrites the file from the remaining grid rows; the same 25-slot fileLines
                ' buffer is passed along.
                FileReadWrite(MSFArray, True, 25, "", "WA", fileLines, "", Me.MSF_CADestailsFromFile, "", "", False, False, "DeleteCAPassword", False, Nothing)
                csectionName = 1497
                MsgWelrezo(csectionName, "", "", "")
            End If
        End If
        Exit Sub
DeleteCAPassword_err:
        Call MsgLog(Err.Description & Space(10) & "DeleteCAPassword", False, True)
    End Sub

    Private Sub txtrw_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtrw.TextChanged
        On Error GoTo txtrw_Change_err
        If IsInitializing = True Then Exit Sub
        ' Keeps the caret after the last character whenever the row number is changed, including
        ' by code, but not during form initialization.
        txtrw.SelectionStart = Len(txtrw.Text)
        Exit Sub
txtrw_Change_err:
        Call MsgLog(Err.Description & Space(10) & "txtrw_Change", False, True)
    End Sub

    Private Sub txtxlpath_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtxlpath.TextChanged
        On Error GoTo txtxlpath_Change_err
        If IsInitializing = True Then Exit Sub
        ' The Tag is marked on every user change, so other code can tell the path was edited.
        txtxlpath.Tag = "PATHCHANGED"
        Dim file_ext As String
        Dim tempPath As String
        Dim ff As New Scripting.FileSystemObject
        Dim exlheaderRow As Integer
        Dim ImportExlType As Byte
        ' impcon selects the import layout passed to findHeaderRow: 44 gives 1, 45 or 48 gives 2,
        ' and 51 gives 3. Any other value leaves 0.
        If impcon = 44 Then
            ImportExlType = 1
        ElseIf impcon = 45 Or impcon = 48 Then
            ImportExlType = 2
        ElseIf impcon = 51 Then
            ImportExlType = 3
        End If
        tempPath = Trim(txtxlpath.Text)
        ' The old row number is cleared first, so an empty, missing or non-Excel path leaves the
        ' field blank and hidden.
        txtrw.Text = ""
        If tempPath <> "" Then
            If ff.FileExists(tempPath) Then
                file_ext = ff.GetExtensionName(tempPath)
                ' Like "XLS*" after UCase accepts xls, xlsx, xlsm and similar extensions in any
                ' case.
                If UCase(file_ext) Like "XLS*" Then
                    exlheaderRow = findHeaderRow(tempPath, False, False, ImportExlType)
                    ' A result of 0 means no header row was found, shown as an empty field rather
                    ' than "0".
                    If exlheaderRow = 0 Then
                        txtrw.Text = ""
                    Else
                        txtrw.Text = exlheaderRow
                    End If
                End If
            End If
        End If
        ' The label and the row box are visible only when a header row was detected.
        If txtrw.Text <> "" Then
            Me.lbltally4.Visible = True
            Me.txtrw.Visible = True
        Else
            Me.lbltally4.Visible = False
            Me.txtrw.Visible = False
        End If
        Exit Sub

txtxlpath_Change_err:
        Call MsgLog(Err.Description & Space(10) & "txtxlpath_Change", False, True)
    End Sub
    'Set position of mapping and cancel buttons according to the form's width
    Private Sub set_tallyimprtbtnpos()
        On Error GoTo tallypos_clcerr
        ' Centres the pair of buttons with a 250-twip gap. For a 6000-twip form and two 1200-twip
        ' buttons, mapping goes at (6000 − 2650) / 2 = 1675 and cancel at 1675 + 1200 + 250 =
        ' 3125.
        cmdmapping.Left = VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(Me.Width) - (VB6.PixelsToTwipsX(cmdmapping.Width) + VB6.PixelsToTwipsX(cmdcncl.Width) + 250)) / 2)
        cmdcncl.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(cmdmapping.Left) + VB6.PixelsToTwipsX(cmdmapping.Width) + 250)
        Exit Sub
tallypos_clcerr:
        Call MsgLog(Err.Description & Space(10) & "txtxlpath_LostFocus", False, True)
    End Sub
    Sub show_pbtally(Optional ByVal fra As System.Windows.Forms.GroupBox = Nothing)
        'Purpose : To show progress bar window and to set its position

        On Error GoTo showprgbar_err
        fratallyXl.Visible = False
        ' The form shrinks to the progress frame's width and its height plus 300 twips, which
        ' leaves room for the title bar.
        Me.Width = fra_prgbar.Width
        Me.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(fra_prgbar.Height) + 300)
        ' Centres the resized form on the primary screen, converting to twips and back to pixels.
        Me.Left = VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(Screen.PrimaryScreen.Bounds.Width) - VB6.PixelsToTwipsX(Me.Width)) / 2)
        Me.Top = VB6.TwipsToPixelsY((VB6.PixelsToTwipsY(Screen.PrimaryScreen.Bounds.Height) - VB6.PixelsToTwipsY(Me.Height)) / 2)
        fra_prgbar.Visible = True
        fra_prgbar.BringToFront()
        ' The frame is moved to the form's top-left corner so it fills the shrunken form.
        fra_prgbar.Left = 0
        fra_prgbar.Top = 0
        Me.Text = "Importing data to Welrezo's Excel format..."
        Exit Sub
showprgbar_err:
        Call MsgLog(Err.Description & Space(10) & "show_pbtally", False, True)
    End Sub
    ''' <summary>
    ''' Reads the first line of XMLBlockDetail.txt into msfgImported, one row per record, then
    ''' deletes the file. It returns True only when that line held content.
    ''' </summary>
    Private Function GetBlockedXMLDetails() As Boolean
        On Error GoTo ErrHandler
        Dim filecontent As String
        Dim arraySplit() As String
        Dim LoopBound As Integer
        Dim filnum As Integer
        Dim ff As New Scripting.FileSystemObject
        Dim Outerloop As Integer
        Dim openedFileNum As Integer
        Dim startrow As Integer
        Dim subsplitArray() As String
        Dim subsplitArrayBound As Integer
        Dim NexYear As String


        If ff.FileExists(Miscdb_Folder_Path & "\XMLBlockDetail.txt") Then
            filnum = FreeFile
            FileOpen(filnum, Miscdb_Folder_Path & "\XMLBlockDetail.txt", OpenMode.Input)
            ' The open handle is remembered so the error handler can close it if reading fails.
            openedFileNum = filnum
            filecontent = LineInput(filnum)
            FileClose(filnum)
            openedFileNum = 0
            If Trim(filecontent) <> "" Then
                ' Records are separated by "?" and fields by "|". Empty records, such as the one
                ' after a trailing "?", are skipped.
                arraySplit = Split(filecontent, "?")
                If filecontent = "" Then
                    LoopBound = -1
                Else
                    LoopBound = UBound(arraySplit)
                End If
                For Outerloop = LBound(arraySplit) To LoopBound
                    subsplitArray = Split(arraySplit(Outerloop), "|")
                    If arraySplit(Outerloop) = "" Then
                        subsplitArrayBound = -1
                    Else
                        subsplitArrayBound = UBound(subsplitArray)
                    End If
                    If subsplitArrayBound <> -1 Then
                        Me.msfgImported.AddItem("")
                        startrow = msfgImported.Rows - 1
                        Me.msfgImported.set_TextMatrix(startrow, 0, subsplitArray(0))
                        ' Field 0 goes to column 0. Field 1 is shown as a year range, so "2019"
                        ' becomes "2019-2020" in column 2, while NexYear takes characters 3–4 plus
                        ' one to give "2019-20" for the message.
                        Me.msfgImported.set_TextMatrix(startrow, 2, subsplitArray(1) & "-" & Val(subsplitArray(1)) + 1)
                        NexYear = subsplitArray(1) & "-" & Val(Mid(subsplitArray(1), 3, 2)) + 1
                        Me.msfgImported.set_TextMatrix(startrow, 3, "Import of data from ITR-" & subsplitArray(2) & " e-return file of AY " & NexYear & " is not yet enabled.")
                    End If
                    subsplitArray = Nothing
                Next Outerloop
                GetBlockedXMLDetails = True
                arraySplit = Nothing
            End If
            ' The file is deleted even when its first line is blank, so each notice is shown only
            ' once.
            DeleteFileNew(Miscdb_Folder_Path & "\XMLBlockDetail.txt", "GetBlockedXMLDetails", "")
        End If
        ff = Nothing
        Exit Function
ErrHandler:
        GetBlockedXMLDetails = False
        ' Zero means the file was already closed, so only a handle still open at the time of the
        ' error is closed here.
        If openedFileNum <> 0 Then
            FileClose(openedFileNum)
        End If
        ff = Nothing
        Call MsgLog(Err.Description & Space(10) & "GetBlockedXMLDetails", False, True)
    End Function
End Class
