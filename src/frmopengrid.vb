Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
''' <summary>
''' Column 0 holds the display name, column 1 holds the full path with width 0, and column 2 holds
''' the file number or the search rank.
''' </summary>
Partial Friend Class frmopengrid
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Set to 1 by every type-ahead key. TimerFind clears the type-ahead buffer at the first 1800
    ''' ms tick that finds no key typed since the tick before.
    ''' </summary>
    Dim bTyping As Byte
    Private AvoidCmbClick As Boolean
    ''' <summary>
    ''' The search box counts as empty whenever its text contains any of these placeholders.
    ''' </summary>
    Const DefaultSrchTxt As String = "Type search text here"
    Const DefaultGstsrchtxt As String = "Type here folder name or file name or GSTIN (refer Help)"
    Const DefaultPanSrchTxt As String = "Type here folder name or file name or file no. or PAN (refer Help)"
    ''' <summary>
    ''' An OLE colour with the high bit set names a Windows system colour, so the placeholder grey
    ''' follows the colour scheme.
    ''' </summary>
    Const DefaultTxtForColor As Integer = &H80000010
    Dim deleteflag As Byte
    ''' <summary>
    ''' When True, and only outside GST mode, column 2 shows file numbers and column 0 is made 1500
    ''' twips narrower.
    ''' </summary>
    Dim shwfilenumcol As Boolean
    ''' <summary>
    ''' Set at the end of Load and cleared by the first Activated, so the import summary is shown
    ''' only once per load.
    ''' </summary>
    Dim frmopengrid_loadcompleted As Byte = 0
    ''' <summary>
    ''' FormClosed cleanup runs only while this is 0, and it sets the value to 1, so the cleanup
    ''' runs once.
    ''' </summary>
    Dim isfilesformclosed_forcefully As Byte
    Private Sub cmdCancel_Click()
        On Error GoTo ErrHandler
        ' AvoidfrmActivated is held at 1 around Select, so the Activated handler does not run
        ' while the form is being closed.
        AvoidfrmActivated = 1
        If Not Me.IsHandleCreated Then Me.Select()
        AvoidfrmActivated = 0
        Me.Close()
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "cmdcancel_Click", False, True)
    End Sub

    Private Sub cmdopen_Click()
        On Error GoTo ErrHandler
        ' The Open button, the Enter key and a double click all go through one handler.
        MSFG1_DblClick(msfg1, New System.EventArgs())
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "cmdopen_Click", False, True)
    End Sub

    Private Sub cmdadvancesearch_Click()
        On Error GoTo ErrHandler
        Call runfindfilesexe("", False, False)
        Exit Sub
ErrHandler:
		Call msglog(Err.Description & Space(10) & "cmdadvancesearch_Click" & 7 + 1, False, True)
	End Sub
	
	''' <summary>
	''' The index follows the button tags: 0 Open, 1 Cancel, 2 Browse, 3 Advanced Search. The button
	''' stays disabled while its action runs, and the error path enables it again.
	''' </summary>
	Private Sub PicUserBtns_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PicUserbtns.Click
		Dim Index As Integer = PicUserbtns.GetIndex(eventSender)
		On Error GoTo ErrHandler
		PicUserbtns(Index).Enabled = False
		If Index = 0 Then
			cmdopen_Click()
		ElseIf Index = 1 Then 
			cmdCancel_Click()
		ElseIf Index = 2 Then 
            cmdbrowse_Click()
        ElseIf Index = 3 Then
            cmdadvancesearch_Click()
        End If
        PicUserbtns(Index).Enabled = True
        Exit Sub
ErrHandler:
        PicUserbtns(Index).Enabled = True
        Call msglog(Err.Description & Space(10) & "frmopengrid-PicUserBtns_Click_" & Index, False, True)
    End Sub

    Private Sub cmdup_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdup.Click
        Dim str As String
        On Error GoTo ErrHandler
        Dim fs As New Scripting.FileSystemObject
        cmdup.Enabled = False
        ' With no search active, "up" goes to the parent folder. While search results are shown,
        ' it lists txtpath itself again.
        If Trim(TxtSearch.Text) = "" Or VB.InStr(1, TxtSearch.Text, DefaultSrchTxt, CompareMethod.Text) > 0 Or VB.InStr(1, TxtSearch.Text, DefaultPanSrchTxt, CompareMethod.Text) > 0 Or VB.InStr(1, TxtSearch.Text, DefaultGstsrchtxt, CompareMethod.Text) > 0 Then
            str = fs.GetParentFolderName(txtpath.Text)
        Else
            str = txtpath.Text
        End If
        TxtSearch.Text = DefaultPanSrchTxt
        PicHelp.Visible = True
        ' The PAN placeholder is set first and is replaced when GST_Software = 1, so this order
        ' must be kept.
        If GST_Software = 1 Then TxtSearch.Text = DefaultGstsrchtxt
        TxtSearch.ForeColor = System.Drawing.ColorTranslator.FromOle(DefaultTxtForColor)
        TxtSearch.SelectionStart = 0
        lblmsg.Visible = False
        ' GetParentFolderName returns an empty string at a drive root, and then the list is left
        ' as it is.
        If str <> "" Then Call add_files_folders_to_list(str)
        msfg1.Focus()
        cmdup.Enabled = True
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "cmdup_Click", False, True)
        cmdup.Enabled = True
    End Sub

    Private Sub frmopengrid_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        '----------------------------------------------------------------------
        On Error GoTo ErrHandler
        Call FormKeyPressEvent(KeyAscii)
        GoTo EventExitSub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "frmopengrid_KeyPress", False, True)
EventExitSub:
        eventArgs.KeyChar = Chr(KeyAscii)
        ' A KeyAscii of 0 cancels the key, as in VB6.
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Public Sub frmopengrid_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        '----------------------------------------------------------------------
        '--this procedure is occured when the form is loaded
        '----------------------------------------------------------------------
        On Error GoTo ErrHandler
        ' form_load_manual also runs from the constructor. Its isfrmopengridLoad guard makes this
        ' second call return right after set_loadedformslist.
        Call form_load_manual()
        ' Resize is called here because earlier Resize events returned early while
        ' Frmopengrid_Loaded was still False.
        Call frmopengrid_Resize(eventSender, eventArgs)
        frmopengrid_loadcompleted = 1
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "frmopengrid_Load", False, True)
    End Sub

    ''--------------------------------------------------------------------------
    ''--called from form_load event in this form..it is used to show the file
    ''--list within the directory...
    '' This function is called in 'FrmOpenGrid_Load', 'cmdbrowse_Click' and 'CmbYear_Click'. If you modify code in this function, also check and modify other functions where this function is called
    ''--------------------------------------------------------------------------
    Private Sub add_files_folders_to_list(ByRef FolderPath As String)
        Dim pathnam_year As Short
        Dim i As Integer
        Dim pathnam_year1 As String
        Dim string1, prev_fn As String
        Dim AvoidLoadkeepPath As Boolean
        '----------------------------------------------------------------------
        On Error GoTo ErrHandler
        Dim val_yr As String = ""
        Dim rdr_flag As Boolean = msfg1.Redraw
        ' Redraw is switched off while the grid fills. Both the normal exit and the error exit
        ' restore the earlier state.
        msfg1.Redraw = False
        ' Only paths inside the data folder set the year combo.
        If InStr(1, FolderPath, data_folder_path, CompareMethod.Text) > 0 Then
            AvoidLoadkeepPath = True
        End If
        Call subfolder_list(FolderPath)
        '-to load the files with the matching extension in the file box
        File1.Pattern = "*." & File_Extnsn
        'to set the path of the file list box to the function parameter values
        File1.Path = FolderPath
        'for updating the list box in the form
        File1.Refresh()
        txtpath.Text = File1.Path
        If AvoidLoadkeepPath Then
            If GST_Software = 1 Then
                ' The year is the nine characters after the data folder path and its "\". With
                ' "D:\Data" (length 7) and "D:\Data\2024-2025\X", Mid starts at position 9 and
                ' gives "2024-2025".
                val_yr = Mid(File1.Path, Len(GSTdata_folder_path) + 2, 9)
            Else
                val_yr = Mid(File1.Path, Len(data_folder_path) + 2, 9)
            End If
        End If
        ' AvoidCmbClick keeps this change of CmbYear.Text from raising
        ' CmbYear_SelectedIndexChanged, which would reload the list again.
        AvoidCmbClick = True
        If val_yr <> "" Then CmbYear.Text = val_yr
        AvoidCmbClick = False

        '-to set the number of rows in grid...which is equal to total number of
        '-files and sub directory present
        msfg1.Rows = List1.Items.Count + File1.Items.Count
        If List1.Items.Count > 0 Then
            For i = 0 To List1.Items.Count - 1
                ' Six spaces leave room for the folder icon, which is drawn left-centred in the
                ' same cell.
                msfg1.set_TextMatrix(i, 0, Space(6) & List1.Items(i))
                msfg1.Row = i
                msfg1.Col = 0
                msfg1.CellPictureAlignment = WingridCAERPV1.FlexPictureAlignmentConstants.flexAlignLeftCenter
                msfg1.CellPicture = WingridCellPicture(curdir1 & "\Icons\folder.ico", 0, 0, 0, 0)
                ' The separator is added only when the path does not already end in "\", as a
                ' drive root does.
                If Mid(Trim(FolderPath), Len(Trim(FolderPath)), 1) <> "\" Then
                    msfg1.set_TextMatrix(i, 1, FolderPath & "\" & List1.Items(i))
                Else
                    msfg1.set_TextMatrix(i, 1, FolderPath & List1.Items(i))
                End If
                msfg1.set_TextMatrix(i, 2, "")
            Next
        End If

        If File1.Items.Count > 0 Then
            prev_fn = Mid(Trim(frmmain.txtname(2).Text), 3, 2)
            prev_fn = "_" & prev_fn & "-0" & Val(prev_fn) + 1
            For i = 0 To File1.Items.Count - 1
                pathnam_year1 = Mid(File1.Items(i), 1, InStr(1, File1.Items(i), ".", CompareMethod.Binary) - 1)
                msfg1.set_TextMatrix(i + List1.Items.Count, 0, Replace(Replace(File1.Items(i), prev_fn, ""), "." & File_Extnsn, ""))
                msfg1.set_TextMatrix(i + List1.Items.Count, 0, Replace(msfg1.get_TextMatrix(i + List1.Items.Count, 0), "." & File_Extnsn, ""))
                ' If removing the suffix and extension leaves nothing, the name with only its
                ' extension removed is shown instead.
                If Trim(msfg1.get_TextMatrix(i + List1.Items.Count, 0)) = "" Then
                    msfg1.set_TextMatrix(i + List1.Items.Count, 0, Replace(File1.Items(i), "." & File_Extnsn, ""))
                End If

                If Mid(Trim(FolderPath), Len(Trim(FolderPath)), 1) <> "\" Then
                    msfg1.set_TextMatrix(i + List1.Items.Count, 1, FolderPath & "\" & File1.Items(i))
                Else
                    msfg1.set_TextMatrix(i + List1.Items.Count, 1, FolderPath & File1.Items(i))
                End If


                If GST_Software = 0 And shwfilenumcol Then
                    string1 = ""
                    ' When the file-number column is shown, every listed file is opened to read
                    ' its number, so large folders list more slowly.
                    Call OpnFileToGetPan(Trim(msfg1.get_TextMatrix(i + List1.Items.Count, 1)), string1, True)
                    msfg1.set_TextMatrix(i + List1.Items.Count, 2, string1)
                End If
                msfg1.Row = List1.Items.Count + i
                msfg1.Col = 0
                ' An empty CellPicture in column 0 marks a file row, and the folder icon marks a
                ' folder row. MSFG1_DblClick and MSFG1_KeyDownEvent tell the two kinds apart only
                ' this way.
                msfg1.CellPicture = ""
            Next
        End If

        ' Row is set only when rows exist.
        If File1.Items.Count + List1.Items.Count > 0 Then msfg1.Row = 0

        lblcount.Text = List1.Items.Count & Space(2) & "Folders" & vbLf & File1.Items.Count & Space(2) & "Files"

        msfg1.Redraw = rdr_flag
        Exit Sub
ErrHandler:
        msfg1.Redraw = rdr_flag
        Call msglog(Err.Description & Space(10) & "add_files_folders_to_list", False, True)
    End Sub


    ''--------------------------------------------------------------------------
    ''--fills List1 with the sub folders of the given path; in the data folder
    ''--itself only the assessment year folders are listed.
    ''--------------------------------------------------------------------------
    Private Sub subfolder_list(ByRef pathnam As String)
        Dim pathnam_year As Integer
        Dim AvoidLoadkeepPath As Boolean
        '----------------------------------------------------------------------
        On Error GoTo ErrHandler
        Dim fs As New Scripting.FileSystemObject
        Dim f, sf, GetFolder1
        AvoidLoadkeepPath = False
        ' The year filter applies only when the path equals the data folder itself, compared
        ' trimmed and without regard to case. Any other folder lists all of its subfolders.
        If Trim(UCase(pathnam)) = Trim(UCase(data_folder_path)) Then
            AvoidLoadkeepPath = True
        End If
        ' Val(Mid("2024-2025", 6)) gives 2025, so the data folder lists only year folders
        ' "2015-2016" through "2025-2026".
        pathnam_year = Val(Mid("2024-2025", 6))

        List1.Items.Clear()
        List1.ResetText()
        ' GetFolder raises an error for a missing folder. The handler only logs it, so List1 stays
        ' empty and the grid shows no folders.
        f = fs.GetFolder(pathnam)
        sf = f.SubFolders
        Dim i As Integer
        For Each GetFolder1 In sf
            If AvoidLoadkeepPath Then
                If Len(Trim(GetFolder1.Name)) = 9 Then
                    For i = pathnam_year - 10 To pathnam_year
                        If GetFolder1.Name = i & "-" & i + 1 Then
                            List1.Items.Add(GetFolder1.Name)
                            Exit For
                        End If
                    Next
                End If
            Else
                List1.Items.Add(GetFolder1.Name)
            End If

        Next
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "subfolder_list", False, True)
    End Sub
	
	Private Sub frmopengrid_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
        Static inresoresizeform As Boolean
        '----------------------------------------------------------------------
        '--this procedure is occured when the form is resized...
        '----------------------------------------------------------------------
        On Error GoTo ErrHandler
        If isfrmopengridLoad = 0 Then Exit Sub
        If Frmopengrid_Loaded = False Then Exit Sub
		If IsInitializing Then Exit Sub
		If inresoresizeform Then Exit Sub
		inresoresizeform = True
		Call resolutionsetings("frmopengrid", Me, False)
        If GST_Software = 0 And shwfilenumcol Then
            ' At 96 DPI a 400 px grid is 6000 twips, giving column 0 a width of 4500 with the
            ' file-number column or 5750 without it.
            msfg1.set_ColWidth(0, VB6.PixelsToTwipsX(msfg1.Width) - 1500)
        Else
            msfg1.set_ColWidth(0, VB6.PixelsToTwipsX(msfg1.Width) - 250)
        End If
		inresoresizeform = False
		Exit Sub
ErrHandler:
        inresoresizeform = False
        Call msglog(Err.Description & Space(10) & "frmopengrid_Resize", False, True)
    End Sub
	
	''' <summary>
	''' This only raises deleteflag. MSFg1_MouseDownEvent does the delete once the popup has closed.
	''' </summary>
	Sub MnuDeleteFile_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuDeleteFile.Click
		'Delete key should be presssed
        On Error GoTo ErrHandler
        deleteflag = 1
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "MnuDeleteFile_Click", False, True)
    End Sub

    Private Sub MSFG1_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles msfg1.DblClick
        Dim filenam As String
        '--it is caled when we double click the file path which we have
        '--selected.
        '----------------------------------------------------------------------
        On Error GoTo ErrHandler

        TxtSearch.Text = DefaultPanSrchTxt
        PicHelp.Visible = True
        If GST_Software = 1 Then TxtSearch.Text = DefaultGstsrchtxt
        TxtSearch.ForeColor = System.Drawing.ColorTranslator.FromOle(DefaultTxtForColor)
        TxtSearch.SelectionStart = 0
        ' When nothing is listed, only the placeholder is reset.
        If File1.Items.Count + List1.Items.Count = 0 Then Exit Sub
        If msfg1.Rows = 0 Then
            MsgBoxvb6("File not found!", MsgBoxStyle.Exclamation, ProductTitle)
            Exit Sub
        End If
        msfg1.Col = 0
        ' This is a file row (no picture), so it is opened. A row with the folder icon is entered
        ' instead.
        If msfg1.CellPicture = "" Then
            filenam = msfg1.get_TextMatrix(msfg1.Row, 1)
            '--if the file is opened currently by you...
            If UCase(filenam) = UCase(curfile) Then
                Call MsgWelrezo("964", "curfile", curfile, "")
                Exit Sub
            Else
                ' Setting this to 0 lets FormClosed run its cleanup for this close.
                isfilesformclosed_forcefully = 0
                AvoidfrmActivated = 1
                If Not Me.IsHandleCreated Then Me.Select()
                AvoidfrmActivated = 0
                Me.Close()
                filetoopen = filenam
            End If
        Else
            ' Column 1 of a folder row holds its full path, so the grid moves into that folder.
            add_files_folders_to_list(msfg1.get_TextMatrix(msfg1.Row, 1))
            If msfg1.Rows = 0 Then
                lblmsg.Text = "File/Folder not found..!"
                lblmsg.ForeColor = System.Drawing.Color.Red
                lblmsg.Font = VB6.FontChangeBold(lblmsg.Font, True)
                TxtSearch.Focus()
                TxtSearch.SelectionLength = 0
            End If
        End If
        Exit Sub
ErrHandler:

        Me.Cursor = System.Windows.Forms.Cursors.Default
        Call msglog(Err.Description & Space(10) & "msfg1_DblClick", False, True)
    End Sub

    Private Sub MSFG1_KeyDownEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_KeyDownEvent) Handles msfg1.KeyDownEvent
        '----------------------------------------------------------------------
        '--checks for the delete key and deletes the file if the file is not
        '--opened.
        '----------------------------------------------------------------------
        On Error GoTo ErrHandler
        Dim str1, str4 As String
        If eventArgs.keyCode = System.Windows.Forms.Keys.Delete Then
            ' Only file rows can be deleted. Folder rows carry the folder icon.
            If msfg1.CellPicture = "" Then
                str1 = msfg1.get_TextMatrix(msfg1.Row, 1)
                ' True here means the open with a write lock succeeded, so the delete is offered.
                If CheckFileAlreadyOpen(str1) Then
                    ' A result of 6 is Yes in the MsgBox result codes.
                    If MsgWelrezo("1235", "sFileName", str1, "") = 6 Then
                        Call copy_like_windows(str1, "", 3)
                        'TO REMOVE THE ITEM FROM THE GRID.
                        If msfg1.Rows > 1 Then
                            msfg1.RemoveItem(msfg1.Row)
                        Else
                            msfg1.Rows = 0
                        End If
                    End If
                Else
                    Call MsgWelrezo("1234", "", "", "")
                End If
            Else
                Call MsgWelrezo("1233", "", "", "")
            End If
        End If
        Exit Sub
ErrHandler:
        str4 = Err.Description & Space(10) & "msfg1_KeyDown"
        Call msglog(str4, False, True)
    End Sub

    '--------------------------------------------------------------------------
    '--KEEP THE RECORD OF KEYPRESS AT THE MSFG1 EVENT
    '--
    '--------------------------------------------------------------------------
    Private Sub msfg1_KeyPressEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_KeyPressEvent) Handles msfg1.KeyPressEvent
        '----------------------------------------------------------------------
        '--checks the form when the key is pressed at the msfg1 event
        '----------------------------------------------------------------------
        On Error GoTo ErrHandler
        Call FormKeyPressEvent(eventArgs.keyAscii)
        ' Enter opens the selected row in the same way as a double click.
        If eventArgs.keyAscii = System.Windows.Forms.Keys.Return Then
            MSFG1_DblClick(msfg1, New System.EventArgs())
        End If
        If eventArgs.keyAscii = System.Windows.Forms.Keys.Back Then
            If TxtFind.Text <> "" Then
                bTyping = 1
                TxtFind.Text = Mid(TxtFind.Text, 1, Len(TxtFind.Text) - 1)
            End If
            Exit Sub
        End If
        ' The bracket list accepts letters, digits, comma and space.
        If Chr(eventArgs.keyAscii) Like "[A-Z, a-z,0-9]" Then
            bTyping = 1
            TxtFind.Text = TxtFind.Text & Chr(eventArgs.keyAscii)
        End If
        Exit Sub
ErrHandler:

        Call msglog(Err.Description & Space(10) & "msfg1_KeyPress", False, True)
    End Sub
	
	Private Sub MSFg1_MouseDownEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_MouseDownEvent) Handles msfg1.MouseDownEvent
        '----------------------------------------------------------------------
        On Error GoTo ErrHandler

        If eventArgs.button = 2 Then
            If msfg1.Rows > 0 Then
                ' The cell under the pointer is selected first, so a Delete from the popup acts on
                ' the row that was right-clicked.
                msfg1.Row = msfg1.MouseRow
                msfg1.Col = msfg1.MouseCol
                Call ShowPopupMenu(System.Windows.Forms.Control.MousePosition.X, System.Windows.Forms.Control.MousePosition.Y, Me, mnuRightClick, False)
                ' deleteflag is read right after ShowPopupMenu returns. The delete runs here, with
                ' the row under the mouse already selected, and not in the menu handler.
                If deleteflag = 1 Then
                    deleteflag = 0
                    ' Key code 46 is the Delete key, so the popup delete follows the same checks
                    ' as pressing Delete.
                    Call MSFG1_KeyDownEvent(msfg1, New AxwingridCAERPV1.__wingrid_KeyDownEvent(46, 0))
                End If
            End If
        End If
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "msfg1_MouseDown", False, True)
    End Sub
	
	Private Sub frmopengrid_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        '----------------------------------------------------------------------
        On Error GoTo ErrHandler
        ' used for un setting the form load variable..
        If isfilesformclosed_forcefully = 1 Then Exit Sub
        isfilesformclosed_forcefully = 1
        ' Clearing these lets the next instance run form_load_manual again and makes Resize ignore
        ' this form.
        isfrmopengridLoad = 0

        Call Unset_loadedformslist(Me.Name)
        frmmain.txtname(2).Refresh()
        Frmopengrid_Loaded = False
        Exit Sub
ErrHandler:

        Call msglog(Err.Description & Space(10) & "frmopengrid_Unload", False, True)
    End Sub

    Private Sub frmopengrid_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
        Dim formsmallname As String
        '----------------------------------------------------------------------
        '--calls when form frmopengrid is fully or partially exposed.
        '----------------------------------------------------------------------
        On Error GoTo ErrHandler
        Dim str_msg, file_det, impfiles_det, notimpfiles_det, rev_upd_files_det, str_act_rec_not_imp As String
        str_msg = ""
        ' AvoidfrmActivated is set by code that is closing the form, so no summary is shown then.
        If AvoidfrmActivated = 1 Then Exit Sub

        file_det = ""
        impfiles_det = ""
        notimpfiles_det = ""

        If frmopengrid_loadcompleted = 0 Then Exit Sub
        frmopengrid_loadcompleted = 0
        If importall Then
            ' Codes 2, 3 and 4 report both imported and skipped files, and 4 adds the abort note.
            ' Any other non-zero code reports only imported_count.
            If importall = 3 Or importall = 2 Or importall = 4 Then
                If imported_count > 1 Then
                    file_det = "s"
                End If
                If FileSameName > 1 Then
                    notimpfiles_det = "s"
                End If
                If importall = 4 Then
                    str_msg = "Importing process aborted. Either it is due to no space in the disk partition to save the files or it is due to the User having no permission to save files in the folder." & Chr(13)
                End If
                If imported_count > 0 Then
                    str_msg = str_msg & imported_count & " file" & file_det & " have been imported successfully. The imported files are saved in the path " & txtpath.Text & ". To open the imported files, go to 'File' menu -> 'Search / Open files' or 'Open'. Alternatively, you can click 'Open' picture in menu bar." & Chr(13) & Chr(13)
                End If
                If FileSameName > 0 Then
                    If GST_Software = 1 Then
                        If FileSameName = 1 Then
                            str_msg = str_msg & "1 file cannot be imported as the same is already imported."
                        Else
                            str_msg = str_msg & FileSameName & " files cannot be imported as the same is already imported."
                        End If
                    Else
                        str_msg = str_msg & FileSameName & " file" & notimpfiles_det & " could not be imported because of any one of the following reasons:" & vbCrLf & " a) Latest Revised/Rectified/Defect - rectified file has been imported and therefore, other files of the same Assessee have not been imported or " & vbCrLf & " b) File has been imported earlier."
                    End If
                End If
            Else
                If imported_count = 1 Then
                    If ExcelReportShown Then
                        str_msg = imported_count & " file imported successfully. The imported file is saved in the path " & txtpath.Text & ". To open the imported file, go to 'File' menu -> 'Search / Open files' or 'Open'. Alternatively, you can click 'Open' picture in menu bar." & vbCrLf & "Note: A Excel report containing details of imported / not imported JSON/XML files is kept open. Please check."
                    Else
                        str_msg = imported_count & " file imported successfully. The imported file is saved in the path " & txtpath.Text & ". To open the imported file, go to 'File' menu -> 'Search / Open files' or 'Open'. Alternatively, you can click 'Open' picture in menu bar."
                    End If
                Else
                    If ExcelReportShown Then
                        str_msg = imported_count & " files have been imported successfully. Imported files are saved in the path " & txtpath.Text & ". To open the imported files, go to 'File' menu -> 'Search / Open files' or 'Open'. Alternatively, you can click 'Open' picture in menu bar." & vbCrLf & "Note: A Excel report containing details of imported / not imported JSON/XML files is kept open. Please check."
                    Else
                        str_msg = imported_count & " files have been imported successfully. Imported files are saved in the path " & txtpath.Text & ". To open the imported files, go to 'File' menu -> 'Search / Open files' or 'Open'. Alternatively, you can click 'Open' picture in menu bar."
                    End If
                End If
            End If
            ExcelReportShown = False
            If UCase(Trim(ModProcessFormula.GetCurSetting(frmmain.MsfgInter(0), "PASSWORD_PROTECT", 0, False, "", False))) = "YES" Then
                ' The word "Note:" is added only when the message does not already contain one.
                If InStr(1, str_msg, "Note:", CompareMethod.Text) = 0 Then
                    str_msg = str_msg & vbCrLf & "Note: In 'Tools' -> 'Settings' , 'Yes' is selected for 'Compulsory Password protection for files'.  Therefore, password is compulsory for imported files. Set a password for each file separately. If password is not required for the files, change setting to 'No'."
                Else
                    str_msg = str_msg & vbCrLf & "In 'Tools' -> 'Settings' , 'Yes' is selected for 'Compulsory Password protection for files'.  Therefore, password is compulsory for imported files. Set a password for each file separately. If password is not required for the files, change setting to 'No'."
                End If
            End If
            If GST_Software = 0 Then
                MsgBoxvb6(str_msg, MsgBoxStyle.Information, "Welrezo CA-ERP")
            Else
                MsgBoxvb6(str_msg, MsgBoxStyle.Information, "Welrezo GST")
            End If
            If bImportNotUpldFiles = 1 Then
                bImportNotUpldFiles = 0
                Call MsgWelrezo("1342", "sPath", data_folder_path & "\" & AssYear & "\Last 2 years return not filed", "")
            End If
            ' importall is reset so the summary is not repeated on the next activation.
            importall = 0
        End If
        TxtSearch.Focus()
        TxtSearch.SelectionLength = 0
        Exit Sub
ErrHandler:

        Call msglog(Err.Description & Space(10) & "Form_Activate", False, True)
    End Sub


    '====================================================
    '==to search the pan based folder / files starts
    Private Sub CmbYear_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmbYear.SelectedIndexChanged
        '----------------------------------------------------------------------
        '--it is occured when we select an assessment year in the combo ..
        '--lists the files and folders of the selected year.
        '----------------------------------------------------------------------
        On Error GoTo ErrHandler
        If AvoidCmbClick Then Exit Sub
        Dim fs As New Scripting.FileSystemObject
        TxtSearch.Text = DefaultPanSrchTxt
        PicHelp.Visible = True
        TxtSearch.ForeColor = System.Drawing.ColorTranslator.FromOle(DefaultTxtForColor)
        lblmsg.Visible = False
        If GST_Software = 1 Then
            TxtSearch.Text = DefaultGstsrchtxt
            txtpath.Text = GSTdata_folder_path & "\" & CmbYear.Text
        Else
            txtpath.Text = data_folder_path & "\" & CmbYear.Text
        End If
        TxtSearch.SelectionStart = 0

        ' A missing year folder gives an empty grid and the "Files not found" message, not an
        ' error.
        If fs.FolderExists(txtpath.Text) Then
            add_files_folders_to_list((txtpath.Text))
        Else
            msfg1.Rows = 0
        End If
        If msfg1.Rows = 0 Then
            lblmsg.Text = "Files not found in this AY."
            lblmsg.ForeColor = System.Drawing.Color.Red
            lblmsg.Font = VB6.FontChangeBold(lblmsg.Font, False)
            lblmsg.Visible = True
            lblcount.Text = "0" & Space(2) & "Files" & vbLf & "0" & Space(2) & "Folders"
        End If
        If msfg1.Visible Then msfg1.Focus()
        fs = Nothing
        Exit Sub
ErrHandler:

        Call msglog(Err.Description & Space(10) & "CmbYear_Click", False, True)
    End Sub

    Private Sub CmbYear_DropDown(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmbYear.DropDown
        On Error GoTo ErrHandler
        TimerYearScroll.Enabled = True
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "CmbYear_DropDown", False, True)
    End Sub

    Private Sub cmdbrowse_Click()
        On Error GoTo ErrHandler
        Dim strtemppath As String
        strtemppath = txtpath.Text
        txtpath.Text = BrowseFolder(Me.fdbrowse, "Browse for data folder", "", "", 0)
        ' BrowseFolder returns an empty string on cancel, and then the earlier path is put back.
        If txtpath.Text <> "" Then
            add_files_folders_to_list((txtpath.Text))
        Else
            txtpath.Text = strtemppath
        End If
        Exit Sub
ErrHandler:
		Call msglog(Err.Description & Space(10) & "cmdbrowse_Click", False, True)
	End Sub
    Private Sub ImgSearch_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ImgSearch.Click
        On Error GoTo ErrHandler
        Dim hfile1, i As Integer
        Dim k() As String
        Dim tempstr, filenam, fun_path, key_searched, data_path, file_paths As String
        Dim fun_len As Integer
        Dim dblclicked_line As Boolean
        Dim fs As New Scripting.FileSystemObject
        Dim colfile As Object
        Dim countfile As Integer
        Dim file_fld_found As Boolean
        Dim grid_filled As Boolean
        Dim schtyp As String
        Dim srch_paths As String = ""
        File1.Refresh()
        List1.Refresh()

        ImgSearch.Enabled = False
        ' When the box is empty or holds a placeholder, the current folder is simply listed again.
        If Trim(TxtSearch.Text) = "" Or VB.InStr(1, TxtSearch.Text, DefaultSrchTxt, CompareMethod.Text) > 0 Or VB.InStr(1, TxtSearch.Text, DefaultPanSrchTxt, CompareMethod.Text) > 0 Or VB.InStr(1, TxtSearch.Text, DefaultGstsrchtxt, CompareMethod.Text) > 0 Then
            Call add_files_folders_to_list((txtpath.Text))
            ImgSearch.Enabled = True
            TxtSearch.Text = DefaultPanSrchTxt
            PicHelp.Visible = True
            If GST_Software = 1 Then TxtSearch.Text = DefaultGstsrchtxt
            TxtSearch.ForeColor = System.Drawing.ColorTranslator.FromOle(DefaultTxtForColor)
            Exit Sub
        End If
        TxtSearch.SelectionStart = 0
        ' Spaces are removed and the key is upper-cased before it is classified, so "abcde 1234 f"
        ' becomes "ABCDE1234F".
        key_searched = UCase(Trim(Replace(TxtSearch.Text, Space(1), "")))


        ' A key of five letters, four digits and one letter is a full PAN. It is tested before
        ' GSTIN, so such a key is a PAN search even when GST_Software = 1.
        If key_searched Like "[A-Z][A-Z][A-Z][A-Z][A-Z][0-9][0-9][0-9][0-9][A-Z]" Then 'FULL PAN card entry
            schtyp = "FULLPAN"
        ElseIf GST_Software = 1 And special_lostfocus_validations(frmmain.msfg1, UCase(key_searched), "TZ", True, True, "", 1, False) = "" Then
            schtyp = "FULLGSTIN"
        Else
            ' A "*" makes the key a Like pattern, applied in SearchFiles. The key is already upper
            ' case there, so it matches the upper-cased PAN or GSTIN.
            If InStr(1, key_searched, "*") > 0 Then ' PARTIAL PAN card entry
                If GST_Software = 1 Then
                    schtyp = "PARTIALGSTIN"
                Else
                    schtyp = "PARTIALPAN"
                End If
            ElseIf GST_Software = 1 Then
                schtyp = "FILE"
            ElseIf Mid(Trim(CmbYear.Text), 1, 4) >= 2018 Then 'FILE NUMBER ENTRY
                For i = 1 To Len(key_searched)
                    filenam = Mid(key_searched, i, 1)
                    If filenam Like "[0-9]" Then
                        countfile = countfile + 1
                    End If
                    If countfile = 2 Then Exit For
                Next
                If countfile = 2 Then
                    schtyp = "FILENUM"
                ElseIf Len(key_searched) <= 3 And countfile = 1 Then
                    schtyp = "FILENUM"
                Else
                    schtyp = "FILE"
                End If
            Else
                schtyp = "FILE"
            End If
        End If

        lblmsg.Visible = False
        msfg1.Focus()
        msfg1.Clear()
        msfg1.Rows = 0

        ' Open and Cancel stay disabled while the grid is being rebuilt. Both the normal exit and
        ' the error handler enable them again.
        PicUserbtns(0).Enabled = False
        PicUserbtns(1).Enabled = False
        ' The raw text is kept for the advanced search, because key_searched has been stripped and
        ' upper-cased.
        tempstr = TxtSearch.Text

        If schtyp = "FULLPAN" Or schtyp = "PARTIALPAN" Or schtyp = "FULLGSTIN" Or schtyp = "PARTIALGSTIN" Or schtyp = "FILENUM" Then
            fun_path = CommonObj.GetGivenPathUNCname_InDll(txtpath.Text)
            If fun_path = "" Then fun_path = txtpath.Text
            If GST_Software = 1 Then
                data_path = CommonObj.GetGivenPathUNCname_InDll(GSTdata_folder_path)
                If data_path = "" Then data_path = GSTdata_folder_path & "\" & CmbYear.Text
            Else
                data_path = CommonObj.GetGivenPathUNCname_InDll(data_folder_path)
                If data_path = "" Then data_path = data_folder_path & "\" & CmbYear.Text
            End If
            dblclicked_line = False
            ' The index lookup runs only when the current folder lies under the data folder. Both
            ' paths are turned into UNC names first, so a mapped drive and its share path compare
            ' equal.
            If InStr(1, fun_path, data_path, CompareMethod.Text) = 1 Then
                If schtyp = "FULLPAN" Then
                    file_paths = GetFirmFilePathFromMISGivenPAN(key_searched, True, False, CmbYear.Text, False)
                    ' Results come back "?"-separated. hfile1 is the last index, or -1 when there
                    ' are none.
                    k = Split(file_paths, "?")
                    If file_paths = "" Then
                        hfile1 = -1
                    Else
                        hfile1 = UBound(k)
                    End If
                    dblclicked_line = True
                ElseIf schtyp = "PARTIALPAN" Then
                    file_paths = GetFirmFilePathFromMISGivenPAN(key_searched, True, True, CmbYear.Text, False)
                    k = Split(file_paths, "?")
                    If file_paths = "" Then
                        hfile1 = -1
                    Else
                        hfile1 = UBound(k)
                    End If
                    dblclicked_line = True
                ElseIf schtyp = "FULLGSTIN" Then
                    file_paths = GetFilePathFromMISGivenTIN(key_searched, False, CmbYear.Text)
                    k = Split(file_paths, "?")
                    If file_paths = "" Then
                        hfile1 = -1
                    Else
                        hfile1 = UBound(k)
                    End If
                    dblclicked_line = True
                ElseIf schtyp = "PARTIALGSTIN" Then
                    file_paths = GetFilePathFromMISGivenTIN(key_searched, True, CmbYear.Text)
                    k = Split(file_paths, "?")
                    If file_paths = "" Then
                        hfile1 = -1
                    Else
                        hfile1 = UBound(k)
                    End If
                    dblclicked_line = True
                ElseIf schtyp = "FILENUM" Then
                    file_paths = GetFirmFilePathFromMISGivenPAN(TxtSearch.Text, True, False, CmbYear.Text, True)
                    k = Split(file_paths, "?")
                    If file_paths = "" Then
                        hfile1 = -1
                    Else
                        hfile1 = UBound(k)
                    End If
                    dblclicked_line = True
                End If
            End If

            If dblclicked_line Then
                If Not hfile1 = -1 Then
                    file_fld_found = True
                Else
                    file_fld_found = False
                End If
            Else
                file_fld_found = False
            End If
            ' When the index finds no file number, the folder tree is scanned by name. grid_filled
            ' stops the same scan from running a second time below.
            If file_fld_found = False Then
                If schtyp = "FILENUM" Then
                    Call FilesToGrid(txtpath.Text, msfg1, File_Extnsn, schtyp)
                    If msfg1.Rows > 0 Then
                        file_fld_found = True
                        hfile1 = -1
                        k = New String() {}
                    End If
                    grid_filled = True
                End If
            End If
            ' If nothing has been found yet, every subfolder is read file by file. srch_paths
            ' collects entries of the form path or path|filenumber.
            If Not file_fld_found Then
                If fs.FolderExists(txtpath.Text) Then
                    colfile = fs.GetFolder(txtpath.Text).Files
                    file_fld_found = False
                    Call SearchFiles(txtpath.Text, schtyp, key_searched, srch_paths, file_fld_found)
                    k = Split(srch_paths, "?")
                    If srch_paths = "" Then
                        hfile1 = -1
                    Else
                        hfile1 = UBound(k)
                    End If
                End If
            End If
        End If


        If file_fld_found Then
            For i = LBound(k) To IIf(hfile1 = -2, UBound(k), hfile1)
                ' For an entry such as "D:\Data\2024-2025\ABC.tax|12", column 0 gets "ABC", column
                ' 1 gets "D:\Data\2024-2025\ABC.tax" and column 2 gets "12".
                filenam = Mid(k(i), InStrRev(k(i), "\") + 1)
                fun_path = ""
                If InStr(1, filenam, "|", CompareMethod.Binary) > 0 Then
                    fun_path = Mid(filenam, InStr(1, filenam, "|", CompareMethod.Binary) + 1)
                    filenam = Mid(filenam, 1, InStr(1, filenam, "|", CompareMethod.Binary) - 1)
                End If
                msfg1.AddItem("")
                msfg1.set_TextMatrix(msfg1.Rows - 1, 0, Mid(filenam, 1, InStrRev(filenam, ".", -1, CompareMethod.Binary) - 1))
                If InStr(1, k(i), "|", CompareMethod.Binary) > 0 Then
                    msfg1.set_TextMatrix(msfg1.Rows - 1, 1, Mid(k(i), 1, InStrRev(k(i), "|", -1, CompareMethod.Binary) - 1))
                Else
                    msfg1.set_TextMatrix(msfg1.Rows - 1, 1, k(i))
                End If
                msfg1.set_TextMatrix(msfg1.Rows - 1, 2, fun_path)
            Next i
        End If
        If fs.FolderExists(txtpath.Text) Or fs.FileExists(txtpath.Text) Then
            TxtSearch.Enabled = False
            ' The progress panel must be visible during FilesToGrid, because FormKeyPressEvent
            ' sets can_pro for Esc only while it is shown.
            FraSearch.Visible = True
            FraSearch.Refresh()
            FraSearch.BringToFront()
            If (msfg1.Rows = 0 And grid_filled = False) Then Call FilesToGrid(txtpath.Text, msfg1, File_Extnsn, schtyp)
            TxtSearch.Enabled = True
            msfg1.Focus()
            ' can_pro is cleared after every search. Otherwise an Esc from this run would stop the
            ' next one at once.
            can_pro = False
            FraSearch.Visible = False
            lblmsg.Visible = True
            If msfg1.Rows = 0 Then
                lblmsg.Text = "File/Folder not found..!"
                lblmsg.ForeColor = System.Drawing.Color.Red
                lblmsg.Font = VB6.FontChangeBold(lblmsg.Font, True)
                TxtSearch.Focus()
                TxtSearch.SelectionLength = 0
                ' On Yes, the advanced search is started with the raw text the user typed, which
                ' was kept in tempstr.
                If MsgWelrezo("2123", "folderpath", (txtpath.Text), "") = 6 Then
                    Call runfindfilesexe(tempstr, False, False)
                End If
            Else
                lblmsg.Text = "List of files/folders with searched text.."
                lblmsg.ForeColor = System.Drawing.Color.Blue
                lblmsg.Font = VB6.FontChangeBold(lblmsg.Font, False)
            End If
        Else
            lblmsg.Text = "Files not found in this AY."
            lblmsg.ForeColor = System.Drawing.Color.Red
            lblmsg.Font = VB6.FontChangeBold(lblmsg.Font, False)
            lblmsg.Visible = True
        End If
        If msfg1.Rows > 1 Then Call sort_file_names(msfg1)
        Dim filecount, foldercount As Integer
        filecount = 0
        foldercount = 0
        For i = 0 To msfg1.Rows - 1
            ' Rows whose column-1 path ends in the data file extension count as files. Every other
            ' row counts as a folder.
            If UCase(VB.Right(msfg1.get_TextMatrix(i, 1), Len(File_Extnsn) + 1)) = "." & UCase(File_Extnsn) Then
                filecount = filecount + 1
            Else
                foldercount = foldercount + 1
            End If
        Next
        lblcount.Text = filecount & Space(2) & "Files" & vbLf & foldercount & Space(2) & "Folders"

        PicUserbtns(0).Enabled = True
        PicUserbtns(1).Enabled = True
        ImgSearch.Enabled = True
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "ImgSearch_Click", False, True)
        PicUserbtns(0).Enabled = True
        PicUserbtns(1).Enabled = True
        ImgSearch.Enabled = True
    End Sub

    Private Sub MSFG1_MouseMoveEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_MouseMoveEvent) Handles msfg1.MouseMoveEvent
        '----------------------------------------------------------------------
        '--this procedure is used to display option
        '----------------------------------------------------------------------
        On Error GoTo ErrHandler
        If msfg1.Rows = 0 Then lbltooltip.Visible = False : Exit Sub
        If Trim(msfg1.get_TextMatrix(msfg1.MouseRow, 1)) <> "" Then
            If CanshowTooltip(Val(eventSender.mouseposition.x), Val(eventSender.MousePosition.y), msfg1, Me) Then
                showtooltip_new(lbltooltip, msfg1, msfg1.get_TextMatrix(msfg1.MouseRow, 1), msfg1.MouseRow, Val(eventSender.MousePosition.X) - Me.Left, Val(eventSender.MousePosition.y) - Me.Top)
            Else
                lbltooltip.Visible = False
            End If
        Else
            lbltooltip.Visible = False
        End If
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "msfg1_MouseMove", False, True)
    End Sub

    Private Sub PicHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PicHelp.Click
        On Error GoTo ErrHandler
        CheckAndShell(curdir1 & "\ST Help\WinHelp.exe", GetGlobalConstantValue("Help_PANBasedFileSearch", ""), False, AppWinStyle.NormalFocus, -1, "")
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "TimerYearScroll_Timer", False, True)
    End Sub

    Private Sub TimerUserBtns_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles timeruserbtns.Tick
        '----------------------------------------------------------------------
        On Error GoTo ErrHandler
        Dim i As Integer
        ' This timer fires once, 10 ms after it is enabled, and restyles the buttons after the
        ' form is shown.
        timeruserbtns.Enabled = False
        For i = 0 To PicUserbtns.Count - 1
            Call PicBtnTransform(PicUserbtns.Item(i), 1)
        Next
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "frmopengrid-TimerUserbtns_Timer", False, True)
    End Sub

    Private Sub TimerYearScroll_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TimerYearScroll.Tick
        On Error GoTo ErrHandler
        TimerYearScroll.Enabled = False
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "TimerYearScroll_Timer", False, True)
    End Sub

    Private Sub TxtSearch_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TxtSearch.Click

        Dim i, slen As Integer

        ' -- to clear the default text in the given text box on the mouse click event
        On Error GoTo ErrHandler
        If InStr(1, TxtSearch.Text, DefaultSrchTxt, CompareMethod.Text) <> 0 Or InStr(1, TxtSearch.Text, DefaultPanSrchTxt, CompareMethod.Text) <> 0 Or InStr(1, TxtSearch.Text, DefaultGstsrchtxt, CompareMethod.Text) <> 0 Then
            TxtSearch.Text = "" 'clear the text in the searchbox on clicking
            TxtSearch.ForeColor = System.Drawing.Color.Black
        End If
        ' -- to close the message label which appears on top of form
        lblmsg.Visible = False
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "TxtSearch_Click", False, True)
    End Sub
    Private Sub txtfind_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TxtFind.TextChanged
        Dim i, y As Integer
        On Error GoTo ErrHandler

        If IsInitializing Then Exit Sub
        '--to check for the text box to find the value in file list if it is empty..
        If Trim(TxtFind.Text) = "" Then
            LblFind.Visible = False
            Exit Sub
        End If
        LblFind.Visible = True

        LblFind.Text = "Searching - '" & TxtFind.Text & "'"
        '--loop to determine that if the first letter of the file name starts with the string entered in the txtfind text box..
        For i = 0 To msfg1.Rows - 1
            ' Column 0 is trimmed so the Space(6) padding of folder rows does not block a prefix
            ' match. The first matching row is selected.
            If UCase(TxtFind.Text) = UCase(Mid(Trim(msfg1.get_TextMatrix(i, 0)), 1, Len(TxtFind.Text))) Then
                msfg1.Row = i
                msfg1.Col = 0
                y = msfg1.CellTop
                Exit For ' if the condition is got satisfied then the loop is exited
            End If
        Next
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "txtfind_Change", False, True)
    End Sub
	
	Private Sub TimerFind_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TimerFind.Tick
		On Error GoTo ErrHandler
		' bTyping holds a Byte, and False compares equal to 0.
		If (bTyping = False) Then TxtFind.Text = "": LblFind.Visible = False
		bTyping = False
		Exit Sub
ErrHandler: 
		Call msglog(Err.Description & Space(10) & "TimerFind_Timer", False, True)
	End Sub

    Private Sub TxtSearch_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles TxtSearch.KeyDown
        Dim KeyCode As Integer = eventArgs.KeyCode
        Dim Shift As Integer = eventArgs.KeyData \ &H10000
        '----------------------------------------------------------------------
        On Error GoTo ErrHandler

        If KeyCode = System.Windows.Forms.Keys.Enter Then
            ImgSearch_Click(ImgSearch, New System.EventArgs())
        ElseIf KeyCode = System.Windows.Forms.Keys.Escape Then
            TxtSearch.ForeColor = System.Drawing.ColorTranslator.FromOle(DefaultTxtForColor)
            TxtSearch.Text = DefaultPanSrchTxt
            PicHelp.Visible = True
            If GST_Software = 1 Then TxtSearch.Text = DefaultGstsrchtxt
            TxtSearch.SelectionStart = 0
            KeyCode = 0
            Shift = 0
            msfg1.Focus()
        Else
            ' The placeholder is cleared on the first key down, before the typed character is
            ' inserted.
            If InStr(1, TxtSearch.Text, DefaultSrchTxt, CompareMethod.Text) <> 0 Or InStr(1, TxtSearch.Text, DefaultPanSrchTxt, CompareMethod.Text) <> 0 Or InStr(1, TxtSearch.Text, DefaultGstsrchtxt, CompareMethod.Text) <> 0 Then
                TxtSearch.Text = ""
            End If
            TxtSearch.ForeColor = System.Drawing.Color.Black
            TxtSearch.Focus()
        End If
        ' SuppressKeyPress stops the Escape key press from reaching the box after the placeholder
        ' has been restored.
        If KeyCode = 0 Then eventArgs.SuppressKeyPress = True
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "TxtSearch_KeyDown", False, True)
    End Sub

    Private Sub TxtSearch_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TxtSearch.Leave
        On Error GoTo ErrHandler
        If TxtSearch.Text = "" Then
            TxtSearch.Text = DefaultPanSrchTxt
            PicHelp.Visible = True
            If GST_Software = 1 Then TxtSearch.Text = DefaultGstsrchtxt
            TxtSearch.ForeColor = System.Drawing.ColorTranslator.FromOle(DefaultTxtForColor)
            TxtSearch.SelectionStart = 0
        End If
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "TxtSearch_LostFocus", False, True)
    End Sub

    '==to search the folder /files ends
    Function FilesToGrid(ByVal FolderPath As String, ByRef msfg As AxwingridCAERPV1.Axwingrid, Optional ByRef Extension As String = "", Optional ByRef searchType As String = "") As Object

        Dim f, sf, subf As Object
        Dim fs As Scripting.FileSystemObject
        Dim thefolder As String
        Dim rdr_flag As Boolean
        On Error GoTo errHandler

        rdr_flag = msfg1.Redraw
        msfg1.Redraw = False

        fs = New Scripting.FileSystemObject
        f = fs.GetFolder(FolderPath)
        sf = f.SubFolders
        If Trim(Extension) = "" Then Extension = "*"

        ' A "\" or "/" in the search text would act as a path inside the Dir pattern, so such text
        ' lists nothing and the progress panel is hidden.
        If InStr(1, TxtSearch.Text, "\", CompareMethod.Binary) > 0 Or InStr(1, TxtSearch.Text, "/", CompareMethod.Binary) > 0 Then
            FraSearch.Visible = False

            fs = Nothing
            f = Nothing
            sf = Nothing
            msfg1.Redraw = rdr_flag
            Exit Function
        End If
        If UCase(Trim(searchType)) = "FILE" Then
            ' A FILE search uses "*text*" so that folders match as well. Files of other extensions
            ' are then dropped by the check below.
            thefolder = Dir(FolderPath & "\*" & TxtSearch.Text & "*", FileAttribute.Directory)
        Else
            thefolder = Dir(FolderPath & "\*" & TxtSearch.Text & "*." & Trim(Extension), FileAttribute.Directory)
        End If
        Dim fln_opn As String
        Do While thefolder <> ""
            Call IncrmtProgressBar(PBSearch, 1, Nothing)

            ' DoEvents lets the Esc key press be processed during the scan. Without it can_pro
            ' would never change while the loop runs.
            Call System.Windows.Forms.Application.DoEvents()
            If can_pro Then
                FraSearch.Visible = False
                Exit Do
            Else
                ' Dir may also match on a name part outside the base name, so the base name itself
                ' must contain the text, compared without regard to case.
                If InStr(1, fs.GetBaseName(thefolder), TxtSearch.Text, CompareMethod.Text) > 0 Then
                    If (searchType = "FILE" And (UCase(fs.GetExtensionName(thefolder)) = UCase(Extension) Or fs.FolderExists(FolderPath & "\" & thefolder))) Or searchType <> "FILE" Then
                        msfg.AddItem("")
                        msfg.set_TextMatrix(msfg.Rows - 1, 0, fs.GetBaseName(thefolder))
                        If InStrRev(FolderPath, "\", -1, CompareMethod.Binary) = Len(FolderPath) Then
                            msfg.set_TextMatrix(msfg.Rows - 1, 1, FolderPath & thefolder)
                        Else
                            msfg.set_TextMatrix(msfg.Rows - 1, 1, FolderPath & "\" & thefolder)
                        End If
                        ' Folder hits from a FILE search get the same Space(6) padding and folder
                        ' icon as in add_files_folders_to_list. The double-click handler then
                        ' opens them as folders.
                        If UCase(Trim(searchType)) = "FILE" And fs.FolderExists(FolderPath & "\" & thefolder) Then
                            msfg.set_TextMatrix(msfg.Rows - 1, 0, Space(6) & msfg.get_TextMatrix(msfg.Rows - 1, 0))
                            msfg.Row = msfg.Rows - 1
                            msfg.CellPictureAlignment = WingridCAERPV1.FlexPictureAlignmentConstants.flexAlignLeftCenter
                            msfg.CellPicture = WingridCellPicture(curdir1 & "\Icons\folder.ico", 0, 0, 0, 0)
                        End If
                        ' to show the file number of the first assessee
                        If GST_Software = 0 And shwfilenumcol Then
                            fln_opn = ""
                            Call OpnFileToGetPan(FolderPath & "\" & thefolder, fln_opn, True)
                            msfg.set_TextMatrix(msfg.Rows - 1, 2, fln_opn)
                        End If
                    End If
                End If
                ' Dir() keeps one shared enumeration. The subfolder recursion below therefore
                ' starts only after this loop has drained it, so a nested Dir call cannot cut the
                ' outer listing short.
                thefolder = Dir()
            End If
        Loop
        If (Not can_pro) Then
            ' --for searcing the subfolders
            For Each subf In sf
                ' Recursion covers every subfolder depth. can_pro, which is set by Esc through
                ' FormKeyPressEvent, stops both this level and all deeper ones.
                FilesToGrid(subf.Path, msfg, Extension, searchType)
            Next subf
        End If
        f = Nothing
        sf = Nothing
        subf = Nothing
        msfg1.Redraw = rdr_flag
        Exit Function
errHandler:
        f = Nothing
        sf = Nothing
        subf = Nothing
        msfg1.Redraw = rdr_flag
        Call msglog(Err.Description & Space(10) & "FilesToGrid", False, True)
        Exit Function
    End Function
    ''' <summary>
    ''' This returns True when the file can be opened in Binary mode with a write-lock share. It
    ''' returns False on any error, including a missing file. The delete handler goes ahead only on
    ''' True.
    ''' </summary>
    Private Function CheckFileAlreadyOpen(ByVal filename As String) As Boolean
        Dim nn As Integer
        Dim info As client_info
        On Error GoTo err_handler
        nn = FreeFile()
        FileOpen(nn, filename, OpenMode.Binary, OpenAccess.Default, OpenShare.LockWrite, Len(info))
        FileClose(nn)
        Return True ' no Err so file is not opened
err_handler:
        Return False ' error, file is opened
    End Function
    Private Sub TxtSearch_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles TxtSearch.MouseDown
        Dim Button As Integer = eventArgs.Button \ &H100000
        Dim Shift As Integer = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)
        '    ' to clear the default text in the given text box on the mouse down event
        On Error GoTo ErrHandler
        If InStr(1, TxtSearch.Text, DefaultSrchTxt, CompareMethod.Text) <> 0 Or InStr(1, TxtSearch.Text, DefaultPanSrchTxt, CompareMethod.Text) <> 0 Or InStr(1, TxtSearch.Text, DefaultGstsrchtxt, CompareMethod.Text) <> 0 Then
            TxtSearch.Text = "" 'clear the text in the searchbox on clicking
            TxtSearch.ForeColor = System.Drawing.Color.Black
        End If
        '     ' to close the message label which appears on top of form
        lblmsg.Visible = False
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "TxtSearch_MouseDown", False, True)
    End Sub

    ''' <summary>
    ''' This walks FolderPath and all its subfolders. Hits are appended to SearchFilePath, which is
    ''' passed ByRef, so results from different levels add up in one string.
    ''' </summary>
    Function SearchFiles(ByVal FolderPath As String, ByVal searchType As String, ByVal SearchText As String, ByRef SearchFilePath As String, ByRef file_found As Boolean) As String
        Dim f As Object
        Dim fln_opn As String
        Dim fs As Scripting.FileSystemObject

        SearchFiles = ""
        On Error GoTo errHandler

        fs = New Scripting.FileSystemObject
        If searchType = "FULLPAN" Or searchType = "FULLGSTIN" Then
            For Each f In fs.GetFolder(FolderPath).Files
                If UCase(Trim(fs.GetExtensionName(f.Path))) = UCase(Trim(File_Extnsn)) Then
                    Dim short_filepath As String = ""
                    fln_opn = ""
                    short_filepath = OpnFileToGetPan(f.Path, fln_opn, True)
                    ' A return value from OpnFileToGetPan that starts with "ERR" means the file
                    ' could not be read, and the file is skipped.
                    If Mid(short_filepath, 1, 3) <> "ERR" Then
                        short_filepath = Replace(short_filepath, " ", "")
                        If UCase(Trim(SearchText)) = UCase(Trim(short_filepath)) Then
                            If SearchFilePath = "" Then
                                SearchFilePath = f.Path
                            Else
                                SearchFilePath = SearchFilePath & "?" & f.Path
                            End If
                            ' to show the file number of the first assessee
                            If Trim(fln_opn) <> "" Then SearchFilePath = SearchFilePath & "|" & fln_opn

                            file_found = True
                        End If
                    End If
                End If
            Next
        ElseIf searchType = "PARTIALPAN" Or searchType = "PARTIALGSTIN" Then
            For Each f In fs.GetFolder(FolderPath).Files
                If UCase(Trim(fs.GetExtensionName(f.Path))) = UCase(Trim(File_Extnsn)) Then
                    Dim short_filepath As String = ""
                    fln_opn = ""
                    short_filepath = OpnFileToGetPan(f.Path, fln_opn, True)
                    If Mid(short_filepath, 1, 3) <> "ERR" Then
                        short_filepath = Replace(short_filepath, " ", "")
                        ' SearchText is used as a Like pattern, so "*" and "?" act as wildcards.
                        If UCase(Trim(short_filepath)) Like SearchText Then
                            If SearchFilePath = "" Then
                                SearchFilePath = f.Path
                            Else
                                SearchFilePath = SearchFilePath & "?" & f.Path
                            End If
                            ' to show the file number of the first assessee
                            If Trim(fln_opn) <> "" Then SearchFilePath = SearchFilePath & "|" & fln_opn

                            file_found = True
                        End If
                    End If
                End If
            Next
        ElseIf searchType = "FILENUM" Then

            For Each f In fs.GetFolder(FolderPath).Files
                If UCase(Trim(fs.GetExtensionName(f.Path))) = UCase(Trim(File_Extnsn)) Then
                    Dim short_filepath As String = ""
                    fln_opn = ""
                    short_filepath = OpnFileToGetPan(f.Path, fln_opn, True)
                    If Mid(short_filepath, 1, 3) <> "ERR" Then
                        ' The file number is compared upper-cased and trimmed with a key that has
                        ' already had its spaces removed and been upper-cased.
                        If SearchText = UCase(Trim(fln_opn)) Then
                            If SearchFilePath = "" Then
                                SearchFilePath = f.Path
                            Else
                                SearchFilePath = SearchFilePath & "?" & f.Path
                            End If
                            ' to show the file number of the first assessee
                            If Trim(fln_opn) <> "" Then SearchFilePath = SearchFilePath & "|" & fln_opn

                            file_found = True
                        End If
                    End If
                End If
            Next
        End If
        For Each f In fs.GetFolder(FolderPath).SubFolders
            SearchFiles(f.Path, searchType, SearchText, SearchFilePath, file_found)
        Next f
        f = Nothing
        fs = Nothing
        Exit Function
' An error in one folder ends only that call. Paths collected before it stay in SearchFilePath.
errHandler:
        f = Nothing
        fs = Nothing
        Call msglog(Err.Description & Space(10) & "SearchFiles", False, True)
        Exit Function
    End Function

    Public Function FormComponents() As System.ComponentModel.ComponentCollection
        Return components.Components
    End Function

    Public Sub form_load_manual()
        '--this procedure is occured when the form is loaded first time.
        '----------------------------------------------------------------------
        Dim asstyr_str As String
        '----------------------------------------------------------------------
        On Error GoTo ErrHandler
        Call set_loadedformslist(Me.Name)
        ' isfrmopengridLoad makes the rest of this method run once per open form.
        If isfrmopengridLoad = 1 Then Exit Sub
        isfrmopengridLoad = 1
        txtpath.AutoSize = False
        TxtSearch.AutoSize = False
        TxtFind.AutoSize = False
        txtpath.Height = VB6.TwipsToPixelsY(375)
        TxtSearch.Height = VB6.TwipsToPixelsY(285)
        TxtFind.Height = VB6.TwipsToPixelsY(285)
        Dim fs As New Scripting.FileSystemObject
        If GST_Software = 0 Then
            Me.Icon = (New System.Drawing.Icon(curdir1 & "\Icons\Tax.ico"))
        Else
            Me.Icon = (New System.Drawing.Icon(curdir1 & "\Icons\GST_win.ico"))
        End If
        Call formtogrid(frmmain, frmmain.msfg1, -1, -1)
        'setting the background color of the form
        Me.BackColor = System.Drawing.ColorTranslator.FromOle(15000804)
        Me.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(MDIItax.Left) + 4060)
        Me.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(MDIItax.Top) + 1260)

        msfg1.BackColorBkg = System.Drawing.ColorTranslator.FromOle(15000804)
        PicUserbtns(0).BackColor = System.Drawing.ColorTranslator.FromOle(form2dcolorin)
        PicUserbtns(1).BackColor = System.Drawing.ColorTranslator.FromOle(form2dcolorin)
        PicUserbtns(3).BackColor = System.Drawing.ColorTranslator.FromOle(form2dcolorin)


        Call msfg1.Clear()
        msfg1.Rows = 0
        msfg1.Cols = 3
        LblFind.BackColor = System.Drawing.ColorTranslator.FromOle(15000804)
        FraSearch.BackColor = System.Drawing.ColorTranslator.FromOle(13883874)
        ImgSearch.Image = ImageFromFile(curdir1 & "\Icons\search.ico")
        cmdup.Image = ImageFromFile(curdir1 & "\Icons\Up_Folder.ico")
        PicHelp.Image = ImageFromFile(curdir1 & "\Icons\CellhelpNew.ico")
        txtpath.BackColor = System.Drawing.ColorTranslator.FromOle(15000804)
        msfg1.RowHeightMin = 300
        If System.Drawing.ColorTranslator.ToOle(msfg1.BackColorSel) <> 16769505 Then msfg1.BackColorSel = System.Drawing.ColorTranslator.FromOle(16769505)
        If System.Drawing.ColorTranslator.ToOle(msfg1.ForeColorSel) <> 225 Then msfg1.ForeColorSel = System.Drawing.ColorTranslator.FromOle(225)
        PicUserbtns(2).Font = VB6.FontChangeSize(PicUserbtns(2).Font, 8.25)
        PicUserbtns(0).Font = VB6.FontChangeBold(PicUserbtns(0).Font, True)
        PicUserbtns(0).BackColor = System.Drawing.ColorTranslator.FromOle(15000804)
        PicUserbtns(1).BackColor = System.Drawing.ColorTranslator.FromOle(15000804)
        PicUserbtns(2).BackColor = System.Drawing.ColorTranslator.FromOle(15000804)
        PicUserbtns(3).BackColor = System.Drawing.ColorTranslator.FromOle(15000804)

        Call SetResForform("frmopengrid", Me)
        Me.Text = "File List/Open/Search"
        timeruserbtns.Enabled = True
        TxtSearch.Text = DefaultPanSrchTxt
        TxtSearch.SelectionStart = 0
        PicHelp.Visible = True
        If GST_Software = 1 Then TxtSearch.Text = DefaultGstsrchtxt
        TxtSearch.SelectionStart = 0
        ' Without an import, the fixed default year folder is listed. After an import, the AssYear
        ' folder is listed, except in GST mode. Code 5 is cleared here so that no summary follows.
        If importall = 0 Then
            If GST_Software = 1 Then
                asstyr_str = fs.BuildPath(GSTdata_folder_path, "2023-2024")
            Else
                asstyr_str = fs.BuildPath(data_folder_path, "2024-2025")
            End If
        Else
            If GST_Software = 1 Then
                asstyr_str = fs.BuildPath(GSTdata_folder_path, "2023-2024")
            Else
                asstyr_str = fs.BuildPath(data_folder_path, AssYear)
            End If
            If importall = 5 Then importall = 0
        End If

        ' With setup option 2, a missing year folder falls back to the data folder, or for GST to
        ' its fixed year.
        If InstalledSetupOption = 2 Then
            If fs.FolderExists(asstyr_str) = False Then
                If GST_Software = 1 Then
                    asstyr_str = fs.BuildPath(GSTdata_folder_path, "2023-2024")
                Else
                    asstyr_str = data_folder_path
                End If
            End If
        End If
        Call load_asst_yr_combo(CmbYear, False, "", "")
        Call add_files_folders_to_list(asstyr_str)

        msfg1.CellFontSize = 10
        msfg1.set_ColAlignment(0, WingridCAERPV1.FlexAlignmentConstants.flexAlignLeftCenter)
        ' A column 1 width of 0 hides the full path that opening and deleting rely on.
        msfg1.set_ColWidth(1, 0)
        If GST_Software = 1 Or shwfilenumcol = False Then
            msfg1.set_ColWidth(2, 0)
        Else
            msfg1.set_ColAlignment(2, WingridCAERPV1.FlexAlignmentConstants.flexAlignLeftCenter)
        End If
        msfg1.ScrollBars = WingridCAERPV1.ScrollBarsSettings.flexScrollBarVertical
        ' to center the form in the screen
        Me.CenterToScreen()
        Frmopengrid_Loaded = True
        Exit Sub
ErrHandler:
        no_rwcl_chg = 0
        Call msglog(Err.Description & Space(10) & "frmopengrid_form_load_manual", False, True)
    End Sub


    Sub FormKeyPressEvent(ByRef KeyAscii As Integer)
        '----------------------------------------------------------
        On Error GoTo ErrHandler
        Dim upper_key As String = VB.UCase(VB.Chr(KeyAscii)) ' toChange Case of a Char
        '--returns the value of that character entered in the above line and
        ' then it checks if the ASCII value is 27=ESCAPE key.
        If KeyAscii = System.Windows.Forms.Keys.Escape Then
            ' Esc only requests a cancel, and only while the progress panel is visible.
            ' FilesToGrid checks can_pro.
            If FraSearch.Visible Then
                can_pro = True
            End If
            Exit Sub
        End If
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "frmopengrid_FormKeyPressEvent", False, True)
    End Sub

    Private Sub frmopengrid_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        Try
            lbltooltip.Visible = False
        Catch ex As Exception
            Call msglog(Err.Description & Space(10) & "frmopengrid_MouseMove", False, True)
        End Try
    End Sub

    ''' <summary>
    ''' Column 2 gets a match rank and the grid is then string-sorted on it. 0 means the first word
    ''' equals the text and is alone or followed by an "NN-NN" word. 1 means the first word equals
    ''' the text otherwise. 2 means the first word starts with it. 3 means a later word equals it. 4
    ''' means a later word starts with it. 5 means the first word contains it. 6 means a later word
    ''' contains it.
    ''' </summary>
    Sub sort_file_names(ByRef msfg As AxwingridCAERPV1.Axwingrid)
        Dim i, j, ind As Integer
        Dim str, strary() As String
        Dim file_found As Boolean
        Try
            For i = 0 To msfg.Rows - 1
                file_found = False
                ' A row whose column 2 already holds a file number keeps that value and is sorted
                ' by it together with the ranks.
                If msfg.get_TextMatrix(i, 2) = "" Then
                    str = Trim(msfg.get_TextMatrix(i, 0))
                    ' Underscores count as word breaks, so for the text "abc", "ABC_Traders" ranks
                    ' 1 and "ABC 24-25" ranks 0.
                    str = Replace(str, "_", " ")
                    strary = Split(str, " ")
                    If UCase(Trim(strary(0))) = UCase(Trim(TxtSearch.Text)) Then 'full match or begining of a word match
                        If UBound(strary) = 0 OrElse (UBound(strary) = 1 AndAlso strary(1) Like "[0-9][0-9]-[0-9][0-9]") Then
                            ind = 1
                        Else
                            ind = 0
                        End If
                        If ind Then
                            msfg.set_TextMatrix(i, 2, 0) 'full word match except file number
                        Else
                            msfg.set_TextMatrix(i, 2, 1)
                        End If
                    ElseIf Mid(UCase(Trim(strary(0))), 1, Len(UCase(Trim(TxtSearch.Text)))) = UCase(Trim(TxtSearch.Text)) Then 'beginning of a word match
                        msfg.set_TextMatrix(i, 2, 2)
                    Else
                        For j = 1 To UBound(strary)
                            If UCase(Trim(strary(j))) = UCase(Trim(TxtSearch.Text)) Then 'full match of a word
                                msfg.set_TextMatrix(i, 2, 3)
                                file_found = True
                                Exit For
                            End If
                        Next
                        If file_found Then Continue For
                        For j = 1 To UBound(strary)
                            If Mid(UCase(Trim(strary(j))), 1, Len(UCase(Trim(TxtSearch.Text)))) = UCase(Trim(TxtSearch.Text)) Then 'beginning of a word match
                                msfg.set_TextMatrix(i, 2, 4)
                                file_found = True
                                Exit For
                            End If
                        Next
                        If file_found Then Continue For
                        If InStr(1, UCase(Trim(strary(0))), UCase(Trim(TxtSearch.Text)), CompareMethod.Binary) > 0 Then 'any part match of the first word
                            msfg.set_TextMatrix(i, 2, 5)
                        Else
                            For j = 1 To UBound(strary)
                                If InStr(1, UCase(Trim(strary(j))), UCase(Trim(TxtSearch.Text)), CompareMethod.Binary) > 0 Then 'any part match of a word
                                    msfg.set_TextMatrix(i, 2, 6)
                                    file_found = True
                                    Exit For
                                End If
                            Next
                            If file_found Then Continue For
                        End If
                    End If
                End If
            Next
            msfg.Col = 2
            ' The sort is by string and ascending, so rows left without a rank (empty column 2)
            ' come before rank 0.
            msfg.Sort = WingridCAERPV1.FlexSortConstants.flexSortStringAscending
            Exit Sub
        Catch ex As Exception
            Dim errmsg As String
            errmsg = Err.Description & Space(10) & "sort_file_names"
            Call msglog(errmsg, False, True)
        End Try
    End Sub
    Private Sub CmbYear_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles CmbYear.MouseWheel
        Try
            Call cmb_mousewheel_event(CmbYear, sender, e)
            Exit Sub
        Catch ex As Exception
            Call msglog(Err.Description & Space(10) & "CmbYear_MouseWheel", False, True)
        End Try
    End Sub
End Class
