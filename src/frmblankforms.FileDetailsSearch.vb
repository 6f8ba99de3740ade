' Runs the three file-details text boxes (file number, group, subgroup) on this form, which share
' one suggestion list, lstsearch. Typing, F4 or Down in a box records the box's role in
' lstsearch.Tag and calls ShowAdditionalDetailsList. That method fills the list from a database
' table for the file number, or from subfolder names on disk for group and subgroup; subgroup
' folders sit under the folder named by the group. Enter or a mouse click in the list copies the
' chosen item back into the box the Tag names. Key presses are checked for length and forbidden
' characters, and the isNamedit flag stops a clear of the subgroup from starting a search of its
' own.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports ADODB
Partial Friend Class frmblankforms
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Index picks the box and the source of suggestions. With an empty box the list is filled only
	''' when keyf4 is True, which lists every candidate; otherwise it stays empty and hidden.
	''' </summary>
	Public Sub ShowAdditionalDetailsList(ByVal Index As Integer, ByRef keyf4 As Boolean)
		'keyf4 used when user mistakingly press F4 key from FILE NO.
		'if he does and presses Enter, list should show all directories
		On Error GoTo ErrHandler
		Dim folders As Object
		Dim rs As ADODB.Recordset
		Dim cmd As ADODB.Command
		Dim tablenam As String
		Dim sql As String
		Dim FsO As New Scripting.FileSystemObject
		
		' Hiding and clearing first means a search with no matches leaves the list hidden, because
		' it is shown again only when items were added.
		lstsearch.Visible = False
		lstsearch.Items.Clear()
		lstsearch.ResetText()
		
		If Index = 1 Then
			If Trim(txtfiledetails(Index).Text) <> "" Then
				' Group suggestions are the subfolders of data_folder_path\AssYear whose names
				' contain the typed text anywhere, ignoring case. Leading spaces are trimmed but
				' trailing ones are kept, so typing "ban" matches both "Bank" and "Urban".
				For Each folders In FsO.GetFolder(data_folder_path & "\" & AssYear).SubFolders
					If InStr(1, folders.Name, LTrim((txtfiledetails(Index).Text)), CompareMethod.Text) > 0 Then
						lstsearch.Items.Add((folders.Name))
					End If
				Next 
			Else
				If keyf4 = True Then
					For Each folders In FsO.GetFolder(data_folder_path & "\" & AssYear).SubFolders
						lstsearch.Items.Add((folders.Name))
					Next 
				End If
			End If
		ElseIf Index = 2 Then 
			If Trim(txtfiledetails(Index).Text) <> "" Then
				' Subgroups live under the folder named by the group box's raw text. The
				' FolderExists check keeps an unknown group from raising an error; the list just
				' stays empty.
				If FsO.FolderExists(data_folder_path & "\" & AssYear & "\" & txtfiledetails(1).Text) Then
					For Each folders In FsO.GetFolder(data_folder_path & "\" & AssYear & "\" & txtfiledetails(1).Text).SubFolders
						If InStr(1, folders.Name, LTrim((txtfiledetails(Index).Text)), CompareMethod.Text) > 0 Then
							lstsearch.Items.Add((folders.Name))
						End If
					Next 
				End If
			Else
				If keyf4 = True Then
					If FsO.FolderExists(data_folder_path & "\" & AssYear & "\" & txtfiledetails(1).Text) Then
						For Each folders In FsO.GetFolder(data_folder_path & "\" & AssYear & "\" & txtfiledetails(1).Text).SubFolders
							lstsearch.Items.Add((folders.Name))
						Next 
					End If
				End If
			End If
		ElseIf Index = 0 Then 
			' The table name is "MIS" plus the 4th character and the last character of the trimmed
			' frmmain.txtname(2). For example, "ABCDE12" gives "MISD2".
			tablenam = "MIS" & Mid(Trim(frmmain.txtname(2).Text), 4, 1) & Mid(Trim(frmmain.txtname(2).Text), Len(Trim(frmmain.txtname(2).Text)), 1)
			rs = New ADODB.Recordset
			' State 1 is an open connection. When conmis is not open, nothing is queried and the
			' list stays empty.
			If conmis.State = 1 Then
				sql = "select distinct [File_No] from " & tablenam & " where [File_No] like ?"
				cmd = New ADODB.Command
				cmd.ActiveConnection = conmis
				cmd.CommandText = sql
				' The typed text is sent as a parameter with "%" appended, so this is a prefix
				' match: "AB" becomes "AB%" and finds file numbers starting with AB. The size is
				' the text length plus one to fit the "%".
				cmd.Parameters.Append(cmd.CreateParameter("File_No", DataTypeEnum.adVarWChar, ParameterDirectionEnum.adParamInput, Len(txtfiledetails(0).Text) + 1, txtfiledetails(0).Text & "%"))
				rs.Open(cmd, , CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockReadOnly)
				If Not rs.BOF And Not rs.EOF Then
					rs.MoveFirst()
					Do While Not rs.EOF
						' Null and blank file numbers are skipped so the list holds only usable
						' values.
						If Not IsDBNull(rs.Fields(0).Value) Then
							If Trim(rs.Fields(0).Value) <> "" Then
								lstsearch.Items.Add((rs.Fields(0).Value))
							End If
						End If
						rs.MoveNext()
					Loop 
				End If
				rs.Close()
			End If
			rs = Nothing
		End If
		
		If lstsearch.Items.Count > 0 Then
			' The text box coordinates are relative to the frame fraadditionaldetails(1). Adding
			' the frame's offset places the list directly under the active box, level with its
			' left edge.
			lstsearch.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(fraadditionaldetails(1).Left) + VB6.PixelsToTwipsX(txtfiledetails(Index).Left))
			lstsearch.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(fraadditionaldetails(1).Top) + VB6.PixelsToTwipsY(txtfiledetails(Index).Top) + VB6.PixelsToTwipsY(txtfiledetails(Index).Height))
			lstsearch.Visible = True
			lstsearch.BringToFront()
			' The first item is preselected so that Enter in the list picks it without any arrow
			' key.
			lstsearch.SetSelected(0, True)
			' The TabIndex is moved to the box's index, or just after it, so tab order runs from
			' the box to the list.
			If lstsearch.TabIndex < txtfiledetails(Index).TabIndex Then
				lstsearch.TabIndex = txtfiledetails(Index).TabIndex
			Else
				lstsearch.TabIndex = txtfiledetails(Index).TabIndex + 1
			End If
		End If
		
		Exit Sub
ErrHandler: 
		' On error the message is logged, and the recordset is passed to close_recordsetcommon
		' before being released.
		msglog(Err.Description & Space(10) & "ShowAdditionalDetailsList", False, True)
		Call close_recordsetcommon(rs, 0, 0, False)
		rs = Nothing
	End Sub
	
    Private Sub imgfiledet_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles imgfiledet.Click
        On Error GoTo ErrHandler

        ' The help content comes from the global constant "FileDetails_Help".
        Call Show_help(Me, "", "", "", GetGlobalConstantValue("FileDetails_Help", ""))

        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "imgfiledet_Click", False, True)
    End Sub

    Private Sub LstSearch_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles lstsearch.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        Dim textindex As Integer
        On Error GoTo ErrHandler
        ' The Tag set by the text box handlers tells which box receives the choice. Any other Tag
        ' leaves textindex at 0, the file number box.
        If lstsearch.Tag = "FILENUM" Then
            textindex = 0
        ElseIf lstsearch.Tag = "GROUP" Then 
            textindex = 1
        ElseIf lstsearch.Tag = "SUBGROUP" Then 
            textindex = 2
        End If
        ' Escape closes the list and returns to the box unchanged, with the caret at the end.
        If KeyAscii = Keys.Escape Then
            lstsearch.Visible = False
            txtfiledetails(textindex).Focus()
            txtfiledetails(textindex).SelectionStart = Len(txtfiledetails(textindex).Text)
        ElseIf KeyAscii = Keys.Return Then 
            ' Setting Text fires TextChanged, which runs the search again and can show the list
            ' again. That is why the list is hidden only after this assignment.
            txtfiledetails(textindex).Text = lstsearch.Items.Item((lstsearch.SelectedIndex))
            txtfiledetails(textindex).Focus()
            txtfiledetails(textindex).SelectionStart = Len(txtfiledetails(textindex).Text)
            lstsearch.Visible = False
        Else
            ' Any other key goes back to the box and is re-sent there, so the user keeps typing
            ' while the list is open. SelectionLength = 0 makes the sent character land at the
            ' caret instead of replacing selected text.
            txtfiledetails(textindex).Focus()
            txtfiledetails(textindex).SelectionLength = 0
            If KeyAscii <> Keys.Back Then
                SendKeysNew(Chr(KeyAscii), False) 'type into the textbox.
            Else
                SendKeysNew("{BS}", False) 'this simulates the backspace if pressed
            End If
            ' Zero marks the key as handled so the list box does not act on it as well.
            KeyAscii = 0
        End If
        GoTo EventExitSub
ErrHandler:
        msglog(Err.Description & Space(10) & "LstSearch_KeyPress", False, True)
EventExitSub:
        ' The possibly changed KeyAscii is written back. A value of 0 sets Handled so the key is
        ' swallowed.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub LstSearch_Leave(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles lstsearch.Leave
        On Error GoTo ErrHandler
        If lstsearch.Visible = True Then
            lstsearch.Visible = False
        End If
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "LstSearch_LostFocus", False, True)
    End Sub

    Private Sub LstSearch_MouseUp(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lstsearch.MouseUp
        Dim Button As Integer = eventArgs.Button \ &H100000
        Dim Shift As Integer = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim x As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim y As Single = VB6.PixelsToTwipsY(eventArgs.Y)
        Dim textindex As Integer
        On Error GoTo ErrHandler
        If lstsearch.Tag = "FILENUM" Then
            textindex = 0
        ElseIf lstsearch.Tag = "GROUP" Then 
            textindex = 1
        ElseIf lstsearch.Tag = "SUBGROUP" Then 
            textindex = 2
        End If
        ' As with Enter, the list is hidden after the text is set, because setting it reruns the
        ' search.
        txtfiledetails(textindex).Text = lstsearch.Items.Item((lstsearch.SelectedIndex))
        lstsearch.Visible = False
        txtfiledetails(textindex).Focus()
        txtfiledetails(textindex).SelectionStart = Len(txtfiledetails(textindex).Text)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "LstSearch_MouseUp", False, True)
    End Sub

    Private Sub TxtFileDetails_TextChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles txtfiledetails.TextChanged
        Dim Index As Integer = txtfiledetails.GetIndex(eventSender)
        On Error GoTo ErrHandler
        ' No searching while the form is initializing, or while the handler below is clearing the
        ' subgroup.
        If IsInitializing = True Then
            Exit Sub
        End If
        If isNamedit = 1 Then
            Exit Sub
        End If
        ' The Tag is stored before the search so the list's key and mouse handlers know which box
        ' to fill.
        If Index = 0 Then
            lstsearch.Tag = "FILENUM"
        ElseIf Index = 1 Then 
            lstsearch.Tag = "GROUP"
        ElseIf Index = 2 Then 
            lstsearch.Tag = "SUBGROUP"
        End If

        ShowAdditionalDetailsList(Index, False)
        ' Emptying the group also empties the subgroup. isNamedit is 1 during that clear, so the
        ' subgroup's own TextChanged exits early instead of running a search that would replace
        ' the group list just built.
        If txtfiledetails(1).Text = "" Then
            isNamedit = 1
            txtfiledetails(2).Text = ""
            isNamedit = 0
        End If
        Exit Sub
ErrHandler:
        ' Resetting the flag here keeps an error from leaving it at 1, which would block every
        ' later search.
        isNamedit = 0
        msglog(Err.Description & Space(10) & "TxtFileDetails_Change", False, True)
    End Sub

    Private Sub TxtFileDetails_KeyDown(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtfiledetails.KeyDown
        Dim KeyCode As Integer = eventArgs.KeyCode
        Dim Shift As Integer = eventArgs.KeyData \ &H10000
        Dim Index As Integer = txtfiledetails.GetIndex(eventSender)
        On Error GoTo ErrHandler
        ' Shortcuts work only when impcon is 22. Any open tooltip is hidden on each key.
        If impcon = 22 Then
            pictooltip.Visible = False
            lbltooltip.Visible = False
            If KeyCode = Keys.Apps Then
                ShowPopUpMnu_TxtBoxRytClk(Me, Nothing, txtfiledetails(Index), 0, 0, True, False, True)
            ElseIf (KeyCode = Keys.F4 Or KeyCode = Keys.Down) And Shift = 0 Then 'f4
                If Index = 0 Then
                    lstsearch.Tag = "FILENUM"
                ElseIf Index = 1 Then 
                    lstsearch.Tag = "GROUP"
                ElseIf Index = 2 Then 
                    ' A subgroup can only be chosen inside a group, so focus is sent to the group
                    ' box with a tooltip instead.
                    If txtfiledetails(1).Text = "" Then
                        txtfiledetails(1).Focus()
                        txtfiledetails(1).SelectionLength = 0
                        KeyCode = 0
                        frmmain.showXmltooltip("Please enter Group first and then enter Sub-group.", pictooltip, lbltooltip, txtfiledetails(1), Nothing, Nothing, Nothing, 5, VB6.PixelsToTwipsY(fraadditionaldetails(1).Top))
                        Exit Sub
                    End If
                    lstsearch.Tag = "SUBGROUP"
                End If

                ShowAdditionalDetailsList(Index, True)
                ' Focus moves into the list only if the search found something and made it
                ' visible.
                If lstsearch.Visible = True Then
                    lstsearch.Focus()
                End If
            End If
        End If
        ' A KeyCode of 0 suppresses the key so the text box does not also act on it.
        If KeyCode = 0 Then
            eventArgs.SuppressKeyPress = True
        End If
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "TxtFileDetails_KeyDown", False, True)
    End Sub

    Private Sub TxtFileDetails_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtfiledetails.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        Dim i As Integer
        Dim Index As Integer = txtfiledetails.GetIndex(eventSender)
        Dim char_not_permitted As String
        Dim message As String = ""
        On Error GoTo ErrHandler
        If impcon = 22 Then
            pictooltip.Visible = False
            lbltooltip.Visible = False
            Dim ok_unlock As Boolean = False
            ' For assessment years from 2022 onward, a non-empty cell (1, 26) of frmmain.msfg1
            ' makes the box editable directly. Otherwise UnlockWithMsg has to succeed before any
            ' checks below run.
            If ay_First_part >= 2022 Then
                If Trim(frmmain.msfg1.get_TextMatrix(1, 26)) <> "" Then
                    txtfiledetails(Index).ReadOnly = False
                    ok_unlock = True
                End If
            End If

            If ok_unlock = False Then
                If Not UnlockWithMsg(Me, 1, False, False) Then
                    GoTo EventExitSub
                End If
            End If
            If Index = 0 Then
                ' ASCII 22 is Ctrl+V. The paste goes through TextBoxPaste_HomePgSplitwindow and
                ' the key is dropped so the default paste does not also run.
                If KeyAscii = 22 Then 'ctrl+v
                    TextBoxPaste_HomePgSplitwindow(Me, txtfiledetails(Index))
                    KeyAscii = 0
                    GoTo EventExitSub
                End If
                'If customer paste then keyascii = 0 is not taking care in this case
                If KeyAscii <> Keys.Back And KeyAscii <> 3 Then 'ctrl+c
                    CheckLenAndRetMsg("", txtfiledetails(Index).Text, 25, message, 0, "File Number", True)
                    If message <> "" Then
                        KeyAscii = 0
                        frmmain.showXmltooltip(message, pictooltip, lbltooltip, txtfiledetails(Index), Nothing, Nothing, Nothing, 5, VB6.PixelsToTwipsY(fraadditionaldetails(1).Top))
                        GoTo EventExitSub
                    End If
                End If

                ' The set includes the characters Windows forbids in file and folder names. That
                ' matters here because group and subgroup values are folder names.
                char_not_permitted = ":^$?\/*""<>|[]"
                If InStr(1, char_not_permitted, Chr(KeyAscii), CompareMethod.Text) > 0 Then
                    KeyAscii = 0
                    i = 1
                    ' Each character gets two spaces after it, which is why i steps by 3 to reach
                    ' the next original character. For example ":^$" becomes ":  ^  $  " for the
                    ' tooltip.
                    Do While i <= Len(char_not_permitted)
                        char_not_permitted = Replace(char_not_permitted, Mid(char_not_permitted, i, 1), Mid(char_not_permitted, i, 1) & Space(2), 1, , CompareMethod.Text)
                        i = i + 3
                    Loop
                    message = "Following characters are not allowed:" & vbNewLine & Space(10) & char_not_permitted
                    frmmain.showXmltooltip(message, pictooltip, lbltooltip, txtfiledetails(Index), Nothing, Nothing, Nothing, 5, VB6.PixelsToTwipsY(fraadditionaldetails(1).Top))
                    GoTo EventExitSub
                End If
            ElseIf Index = 1 Or Index = 2 Then 
                ' Typing in the subgroup box is refused until the group box has text.
                If Index = 2 Then
                    If txtfiledetails(1).Text = "" Then
                        KeyAscii = 0
                        message = "Please enter Group first and then enter Sub-group."
                        frmmain.showXmltooltip(message, pictooltip, lbltooltip, txtfiledetails(2), Nothing, Nothing, Nothing, 5, VB6.PixelsToTwipsY(fraadditionaldetails(1).Top))
                        GoTo EventExitSub
                    End If
                End If
                If KeyAscii = 22 Then 'ctrl+v
                    TextBoxPaste_HomePgSplitwindow(Me, txtfiledetails(Index))
                    KeyAscii = 0
                    GoTo EventExitSub
                End If
                'If customer paste then keyascii = 0 is not taking care in this case
                If KeyAscii <> Keys.Back And KeyAscii <> 3 Then 'ctrl+c
                    If Index = 1 Then
                        CheckLenAndRetMsg("", txtfiledetails(Index).Text, 25, message, 0, "Group", True)
                    Else
                        CheckLenAndRetMsg("", txtfiledetails(Index).Text, 25, message, 0, "Sub Group", True)
                    End If
                    If message <> "" Then
                        KeyAscii = 0
                        frmmain.showXmltooltip(message, pictooltip, lbltooltip, txtfiledetails(Index), Nothing, Nothing, Nothing, 5, VB6.PixelsToTwipsY(fraadditionaldetails(1).Top))
                        GoTo EventExitSub
                    End If
                End If

                ' Same forbidden-character check and tooltip as for the file number box.
                char_not_permitted = ":^$?\/*""<>|[]"
                If InStr(1, char_not_permitted, Chr(KeyAscii), CompareMethod.Text) > 0 Then
                    KeyAscii = 0
                    i = 1
                    Do While i <= Len(char_not_permitted)
                        char_not_permitted = Replace(char_not_permitted, Mid(char_not_permitted, i, 1), Mid(char_not_permitted, i, 1) & Space(2), 1, , CompareMethod.Text)
                        i = i + 3
                    Loop
                    message = "Following characters are not allowed:" & vbNewLine & Space(10) & char_not_permitted
                    frmmain.showXmltooltip(message, pictooltip, lbltooltip, txtfiledetails(Index), Nothing, Nothing, Nothing, 5, VB6.PixelsToTwipsY(fraadditionaldetails(1).Top))
                    GoTo EventExitSub
                End If
            End If
        End If
        GoTo EventExitSub
ErrHandler:
        msglog(Err.Description & Space(10) & "TxtFileDetails_KeyPress", False, True)
EventExitSub:
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub TxtFileDetails_Leave(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles txtfiledetails.Leave
        Dim Index As Integer = txtfiledetails.GetIndex(eventSender)

        On Error GoTo ErrHandler
        ' The list stays visible only when both CheckISActiveControl calls return True, for
        ' "ListBox" and for "WinListBox". In every other case it is hidden when the box loses
        ' focus.
        If CheckISActiveControl(Me, "ListBox", "", -1) AndAlso CheckISActiveControl(Me, "WinListBox", "", -1) Then

        Else
            lstsearch.Visible = False
        End If
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "TxtFileDetails_LostFocus", False, True)
    End Sub

End Class
