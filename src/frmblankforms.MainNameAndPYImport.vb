' Runs the event handlers of a form that takes a prior-year mass-import folder, name fields, a
' PAN, a mobile number and a signing-certificate choice. The main path starts in
' CmdPYImportAll_Click: it checks the folder and loads a new grid into frmmain.MsfgInter.
' GetTaxFileCount then fills that grid with the paths of TAX or WGST files, picked by
' GST_Software. The folder, count and grid index go into frmblankforms_closedfor, and the form
' closes. Handlers share globals such as impcon, GST_Software and form_closed_in_code. On error,
' each logs its own name through msglog and returns.
Option Strict Off
Option Explicit On
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports TelvaNix.modFunction
Imports TelvaNix.modFunction2
Imports TelvaNix.modProcessFormula
Imports TelvaNix.modTB
Imports TelvaNix.modFunction3
Imports TelvaNix.filemodule
Imports TelvaNix.modFilter
Imports TelvaNix.modFunction4
Partial Friend Class frmblankforms
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Cursor loaded on first hover in PcOpen_MouseMove and then shared by every PcOpen element, so
    ''' the icon file is read once per form instance.
    ''' </summary>
    Private linkCursor As Cursor

    Private Sub FraPYMassImport_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles FraPYMassImport.MouseMove
        ' MouseButtons.Left is &H100000, so this division gives 1 for left, 2 for right and 4 for
        ' middle, matching the old VB6 button codes.
        Dim Button As Integer = eventArgs.Button \ &H100000
        Dim Shift As Integer = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)

        On Error GoTo PROC_ERR

        ' Hovering over the import frame gives cmdbrowse a single-line border.
        cmdbrowse.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle

PROC_EXIT:
        Exit Sub

PROC_ERR:
        Dim msg As String
        msg = Err.Description & Space(10) & "FraPYMassImport_MouseMove"
        msglog(msg, False, True)
        GoTo PROC_EXIT

    End Sub

    Private Sub CmdPYImportAll_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdPYImportAll.Click
        ' Index within the CmdPYImportAll control array: element 0 runs the import and element 1
        ' closes the frame without importing.
        Dim i As Integer = CmdPYImportAll.GetIndex(eventSender)
        Dim fsobj As Scripting.FileSystemObject
        Dim gridno As Integer
        Dim tfilecount As Integer
        Dim pywind As Boolean

        On Error GoTo PROC_ERR

        fsobj = New Scripting.FileSystemObject
        Select Case i

            Case 0
                If Trim(TxtPYFolderPath.Text) = "" Then
                    If GST_Software = 0 Then
                        ' The message arguments are the previous year part (ay_First_part - 1) and
                        ' characters 3 and 4 of AssYear; Val drops a leading zero, so "09" is
                        ' passed as 9.
                        MsgWelrezo("242", "val1 | val2", (ay_First_part - 1) & "|" & Val(Mid(LTrim(AssYear), 3, 2)), "")
                    Else
                        MsgWelrezo("1833", "val1 | val2", (ay_First_part - 1) & "|" & Val(Mid(LTrim(AssYear), 3, 2)), "")
                    End If
                    Exit Sub
                End If
                If Not fsobj.FolderExists(TxtPYFolderPath.Text) Then
                    If GST_Software = 0 Then
                        MsgWelrezo("243", "val1 | val2", (ay_First_part - 1) & "|" & Val(Mid(LTrim(AssYear), 3, 2)), "")
                    Else
                        MsgWelrezo("1834", "val1 | val2", (ay_First_part - 1) & "|" & Val(Mid(LTrim(AssYear), 3, 2)), "")
                    End If
                    Exit Sub
                End If
                ' The button stays disabled while subfolders are scanned and is re-enabled on both
                ' the empty-result exit and the success path.
                CmdPYImportAll(0).Enabled = False
                ' A new grid element is appended at UBound + 1 and cleared to zero rows and one
                ' column, so GetTaxFileCount can append exactly one row per file found.
                gridno = frmmain.MsfgInter.UBound + 1
                frmmain.MsfgInter.Load(gridno)
                frmmain.MsfgInter(gridno).Name = getArrayGridname(frmmain.MsfgInter(gridno).Name, gridno)
                frmmain.MsfgInter(gridno).Rows = 0
                frmmain.MsfgInter(gridno).Cols = 1
                If GST_Software = 0 Then
                    Me.GetTaxFileCount(TxtPYFolderPath.Text, tfilecount, frmmain.MsfgInter(gridno), "TAX")
                Else
                    Me.GetTaxFileCount(TxtPYFolderPath.Text, tfilecount, frmmain.MsfgInter(gridno), "WGST")
                End If

                ' No matching files gives the same message as a missing folder, and the new grid
                ' is unloaded so no empty element stays in the array.
                If tfilecount = 0 Then
                    If GST_Software = 0 Then
                        MsgWelrezo("243", "val1 | val2", (ay_First_part - 1) & "|" & Val(Mid(LTrim(AssYear), 3, 2)), "")
                    Else
                        MsgWelrezo("1834", "val1 | val2", (ay_First_part - 1) & "|" & Val(Mid(LTrim(AssYear), 3, 2)), "")
                    End If
                    frmmain.MsfgInter.Unload(gridno)
                    CmdPYImportAll(0).Enabled = True
                    Exit Sub
                End If
                Dim folderstr As String
                folderstr = TxtPYFolderPath.Text
                ' A trailing backslash is removed, so "C:\PY\" is stored as "C:\PY".
                If Mid(folderstr, Len(folderstr)) = "\" Then
                    folderstr = Mid(folderstr, 1, Len(folderstr) - 1)
                End If
                CmdPYImportAll(0).Enabled = True
                ' Result is passed as "#key$value|" pairs. For folder C:\PY, 12 files and grid 3
                ' it reads "#Closedfor$4|#PYMassImportPath$C:\PY|#filecount$12|#grdFileList$3|".
                ' The grid stays loaded so its rows can be read by that index.
                frmblankforms_closedfor = "#Closedfor$4|#PYMassImportPath$" & folderstr & "|#filecount$" & tfilecount & "|#grdFileList$" & gridno & "|"
                If Not Me.IsHandleCreated Then Me.Select()
                Me.Close()

            Case 1
                FraPYMassImport.Visible = False
                ' pywind records that form_closed_in_code was raised, so if Close throws, the
                ' error handler lowers the flag again.
                pywind = True
                form_closed_in_code = True
                If Not Me.IsHandleCreated Then Me.Select()
                Me.Close()

                pywind = False

        End Select

PROC_EXIT:
        Exit Sub

PROC_ERR:
        Dim msg As String
        msg = Err.Description & Space(10) & "CmdPYImportAll_Click"
        msglog(msg, False, True)

        If pywind Then
            form_closed_in_code = False
        End If
        GoTo PROC_EXIT

    End Sub

    Private Sub PcOpen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PcOpen.Click
        Dim Index As Integer = PcOpen.GetIndex(eventSender)
        Dim fsobj As Scripting.FileSystemObject
        Dim t As System.IntPtr

        On Error GoTo PROC_ERR

        fsobj = New Scripting.FileSystemObject
        ' Index picks the txtpath element. An existing folder is opened with the shell "Open" verb
        ' and show command 1 (normal window); otherwise message 1364 is shown.
        If fsobj.FolderExists(txtpath(Index).Text) Then
            t = Me.Handle
            ShellExecute(t.ToInt32, "Open", txtpath(Index).Text, "", "", 1)
        Else
            MsgWelrezo("1364", "", "", "")
        End If

        fsobj = Nothing

PROC_EXIT:
        Exit Sub

PROC_ERR:
        Dim msg As String
        msg = Err.Description & Space(10) & "PcOpen_Click"
        msglog(msg, False, True)
        GoTo PROC_EXIT

    End Sub

    Private Sub PcOpen_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles PcOpen.MouseMove
        Dim Button As Integer = eventArgs.Button \ &H100000
        Dim Shift As Integer = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)
        Dim Index As Integer = PcOpen.GetIndex(eventSender)

        On Error GoTo PROC_ERR

        ' The cursor file is read once and then reused. If Icons\link.ico is missing under curdir1,
        ' the error is logged and the cursor is left as it was.
        If linkCursor Is Nothing Then linkCursor = New Cursor(curdir1 & "\Icons\link.ico")
        PcOpen(Index).Cursor = linkCursor

PROC_EXIT:
        Exit Sub

PROC_ERR:
        Dim msg As String
        msg = Err.Description & Space(10) & "PcOpen_MouseMove"
        msglog(msg, False, True)
        GoTo PROC_EXIT

    End Sub

    Private Sub rdPfx_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles rdPfx.CheckedChanged
        ' CheckedChanged fires when a radio is both checked and unchecked, so only the newly
        ' checked one changes the layout, and nothing happens while IsInitializing is set.
        If eventSender.Checked Then

            On Error GoTo PROC_ERR

            If IsInitializing Then Return

            ' The PFX mode shows the file box, password and browse button and hides the device
            ' list and its refresh button. The file box gets placeholder text drawn in a system
            ' colour.
            txtpfx.Visible = True
            txtpw.Visible = True
            cmdbrow.Visible = True
            cmbDSC.Visible = False
            lblPW.Visible = True
            cmdRefresh.Visible = False
            txtpfx.Text = "Select certificate file (.PFX/P12)"
            txtpfx.ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000011)

PROC_EXIT:
            Exit Sub

PROC_ERR:
            Dim msg As String
            msg = Err.Description & Space(10) & "rdPfx_Click"
            msglog(msg, False, True)
            GoTo PROC_EXIT
        End If
    End Sub

    Private Sub rdUSB_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles rdUSB.CheckedChanged
        ' Mirror of rdPfx: the device list and refresh button are shown and the file and password
        ' inputs hidden.
        If eventSender.Checked Then

            On Error GoTo PROC_ERR

            If IsInitializing Then Return

            cmbDSC.Visible = True
            txtpw.Visible = False
            txtpfx.Visible = False
            cmdbrow.Visible = False
            lblPW.Visible = False
            cmdRefresh.Visible = True

PROC_EXIT:
            Exit Sub

PROC_ERR:
            Dim msg As String
            msg = Err.Description & Space(10) & "rdUSB_Click"
            msglog(msg, False, True)
            GoTo PROC_EXIT
        End If
    End Sub


    Private Sub TimerUserBtns_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles timeruserbtns.Tick
        Dim i As Integer
        On Error GoTo PROC_ERR


        ' Disabling first makes each Enable produce a single tick. PicBtnTransform is then applied
        ' with 1 to each PicUserBtns element.
        timeruserbtns.Enabled = False
        For i = 0 To PicUserBtns.Count() - 1
            PicBtnTransform(PicUserBtns(i), 1)
        Next i

PROC_EXIT:
        Exit Sub

PROC_ERR:
        Dim msg As String
        msg = Err.Description & Space(10) & "frmblankforms-TimerUserbtns_Timer"
        msglog(msg, False, True)
        GoTo PROC_EXIT
    End Sub
    Private Sub txtentermno_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtentermno.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        On Error GoTo PROC_ERR


        ' The tooltip is re-shown on every keystroke; KeyAscii is never changed here, so the typed
        ' character always goes through.
        frmmain.showXmltooltip("Do not prefix the number with '91' or '+91'", pictooltip, lbltooltip, txtentermno, Nothing, Nothing, Nothing, 1, 0)

        ' Jumps to PROC_EXIT rather than exiting, because the write-back of KeyChar sits there and
        ' the error path must reach it too.
        GoTo PROC_EXIT
PROC_ERR:
        Dim msg As String
        msg = Err.Description & Space(10) & "frmblankforms-txtentermno_KeyPress"
        msglog(msg, False, True)
        GoTo PROC_EXIT
PROC_EXIT:
        eventArgs.KeyChar = Chr(KeyAscii)
        If (KeyAscii = 0) Then eventArgs.Handled = True
    End Sub
    Private Sub txtentermno_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtentermno.Leave
        On Error GoTo PROC_ERR


        pictooltip.Visible = False
        lbltooltip.Visible = False

PROC_EXIT:
        Exit Sub

PROC_ERR:
        Dim msg As String
        msg = Err.Description & Space(10) & "frmblankforms-txtentermno_LostFocus"
        msglog(msg, False, True)
        GoTo PROC_EXIT

    End Sub

    Private Sub TxtMainName_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles TxtMainName.KeyDown
        Dim Index As Integer = TxtMainName.GetIndex(eventSender)
        Dim KeyCode As Integer = eventArgs.KeyCode
        Dim Shift As Integer = eventArgs.KeyData \ &H10000

        On Error GoTo PROC_ERR

        ' Only in modes 22 and 23 does a key hide the tooltip, and the context-menu key opens the
        ' text-box popup menu for this element.
        If impcon = 22 Or impcon = 23 Then
            pictooltip.Visible = False
            lbltooltip.Visible = False
            If KeyCode = Keys.Apps Then
                ShowPopUpMnu_TxtBoxRytClk(Me, Nothing, TxtMainName(Index), 0, 0, True, False, True)
            End If
        End If
        If KeyCode = 0 Then eventArgs.SuppressKeyPress = True

PROC_EXIT:
        Exit Sub

PROC_ERR:
        Dim msg As String
        msg = Err.Description & Space(10) & "TxtMainName_KeyDown"
        msglog(msg, False, True)
        GoTo PROC_EXIT

    End Sub
    Private Sub TxtMainName_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TxtMainName.KeyPress
        Dim Index As Integer = TxtMainName.GetIndex(eventSender)
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        On Error GoTo PROC_ERR

        If (impcon = 22 Or impcon = 23) Then
            ' When UnlockWithMsg returns False the key is passed through unchanged and none of the
            ' filtering below runs.
            If Not UnlockWithMsg(Me, 1, False, False) Then GoTo PROC_EXIT
            If impcon = 22 Then ' Home Page Screen
                If Index = 0 Or Index = 1 Or Index = 2 Then ' Assessee Name, Father's Name, Spouses Name
                    ' Cell (8, 26) of frmmain.msfg1 holds "#key$value|" arguments. While
                    ' NAME_FILLED_FROM_JSON is YES, any key except 3 (Ctrl+C) asks for
                    ' confirmation, and answering No discards the key.
                    If UCase(Trim(getArgColVal("NAME_FILLED_FROM_JSON", frmmain.msfg1.get_TextMatrix(8, 26)))) = "YES" Then
                        If KeyAscii <> 3 Then
                            If MsgWelrezo("2225", "", "", "") = MsgBoxResult.No Then

                                KeyAscii = 0
                                GoTo PROC_EXIT
                            End If

                            ' After a Yes, the key is rewritten through GetOrSetArgValue with an
                            ' empty value, so later keystrokes no longer find YES and are not
                            ' asked again.
                            frmmain.msfg1.set_TextMatrix(8, 26, GetOrSetArgValue(frmmain.msfg1.get_TextMatrix(8, 26), "#NAME_FILLED_FROM_JSON$", "|", "", True, ""))
                            setflags_forfile_edit(False)
                        End If
                    End If
                End If
            End If

            ' Character 22 is Ctrl+V. The custom paste runs and the key is then zeroed so the
            ' TextBox does not paste a second time.
            If KeyAscii = 22 Then 'CTRL+V
                TextBoxPaste_HomePgSplitwindow(Me, TxtMainName(Index))
                KeyAscii = 0
                GoTo PROC_EXIT
            End If

            If impcon = 22 Then
                If KeyAscii = 91 Or KeyAscii = 93 Or KeyAscii = 94 Or KeyAscii = 124 Then  '[,],^,|,
                    KeyAscii = 0
                    GoTo PROC_EXIT
                End If
            End If
            ' In both modes ':', '^', '$' and '?' are dropped; InStr with text comparison finds
            ' the typed character anywhere in that list.
            If InStr(1, ":^$?", Chr(KeyAscii), CompareMethod.Text) > 0 Then
                KeyAscii = 0
            End If
        End If

PROC_EXIT:
        ' KeyChar is written back from KeyAscii, and a zero marks the event handled so the
        ' character never reaches the box.
        eventArgs.KeyChar = Chr(KeyAscii)
        If (KeyAscii = 0) Then eventArgs.Handled = True
        Exit Sub

PROC_ERR:
        Dim msg As String
        msg = Err.Description & Space(10) & "TxtMainName_KeyPress"
        msglog(msg, False, True)

        GoTo PROC_EXIT
    End Sub
    Public Sub mnucpy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnucpy.Click
        On Error GoTo PROC_ERR

        ' The menu item does not act itself; it leaves its own name in mnuOther.Tag. mnupst_Click
        ' does the same for paste.
        mnuOther.Tag = mnucpy.Name

PROC_EXIT:
        Exit Sub

PROC_ERR:
        Dim msg As String
        msg = Err.Description & Space(10) & "mnucpy_Click"
        msglog(msg, False, True)
        GoTo PROC_EXIT

    End Sub

    Public Sub mnupst_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnupst.Click
        On Error GoTo PROC_ERR

        mnuOther.Tag = mnupst.Name

PROC_EXIT:
        Exit Sub

PROC_ERR:
        Dim msg As String
        msg = Err.Description & Space(10) & "mnupst_Click"
        msglog(msg, False, True)
        GoTo PROC_EXIT

    End Sub
    Private Sub TxtMainName_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TxtMainName.Leave
        Dim Index As Integer = TxtMainName.GetIndex(eventSender)
        On Error GoTo PROC_ERR


        ' While dontgolostfocus is set, leaving the box skips both hiding the tooltip and
        ' rewriting the text.
        If dontgolostfocus Then Return
        pictooltip.Visible = False
        lbltooltip.Visible = False


        TxtMainName(Index).Text = makestartupper(TxtMainName(Index).Text)
PROC_EXIT:
        Exit Sub

PROC_ERR:
        Dim msg As String
        msg = Err.Description & Space(10) & "TxtMainName_LostFocus"
        msglog(msg, False, True)
        GoTo PROC_EXIT
    End Sub
    Private Sub TxtMainName_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles TxtMainName.MouseDown
        Dim Button As Integer = eventArgs.Button \ &H100000
        Dim Shift As Integer = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)
        Dim Index As Integer = TxtMainName.GetIndex(eventSender)
        On Error GoTo PROC_ERR

        If impcon = 22 Or impcon = 23 Then

            ' Button 2 is the right mouse button (see the division above). It opens the same popup
            ' menu as the context-menu key, with the first flag False instead of True.
            If Button = 2 Then

                ShowPopUpMnu_TxtBoxRytClk(Me, Nothing, TxtMainName(Index), 0, 0, False, False, True)

            End If
        End If

PROC_EXIT:
        Exit Sub

PROC_ERR:
        Dim msg As String
        msg = Err.Description & Space(10) & "TxtMainName_KeyDown"
        msglog(msg, False, True)
        GoTo PROC_EXIT

    End Sub

    Private Sub txtPANnum_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtPANnum.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        On Error GoTo PROC_ERR


        If GST_Software = 1 Then 'GST

            ' In GST mode lowercase a–z (97–122) is shifted by 32 to uppercase, e.g. 'b' 98
            ' becomes 'B' 66.
            If KeyAscii >= 97 And KeyAscii <= 122 Then
                KeyAscii = KeyAscii - 32
            End If
        End If


PROC_EXIT:
        eventArgs.KeyChar = Chr(KeyAscii)
        If (KeyAscii = 0) Then eventArgs.Handled = True
        Exit Sub

PROC_ERR:
        Dim msg As String
        msg = Err.Description & Space(10) & "txtPANnum_KeyPress"
        msglog(msg, False, True)
        GoTo PROC_EXIT
    End Sub

    Private Sub txtPANnum_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtPANnum.Leave
        On Error GoTo PROC_ERR

        If GST_Software = 1 Then 'GST
            ' Pasted text does not raise KeyPress, so the box is uppercased again on leave to
            ' cover it.
            txtPANnum.Text = UCase(txtPANnum.Text)
        End If

PROC_EXIT:
        Exit Sub

PROC_ERR:
        Dim msg As String
        msg = Err.Description & Space(10) & "txtPANnum_LostFocus"
        msglog(msg, False, True)
        GoTo PROC_EXIT

    End Sub

    Private Sub TxtPYFolderPath_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TxtPYFolderPath.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)

        On Error GoTo PROC_ERR

        ' Enter runs the import exactly as a click on element 0 would; the key itself is not
        ' suppressed.
        If KeyAscii = Keys.Return Then
            Call CmdPYImportAll_Click(CmdPYImportAll.Item(0), New System.EventArgs())
        End If

PROC_EXIT:
        eventArgs.KeyChar = Chr(KeyAscii)
        If (KeyAscii = 0) Then eventArgs.Handled = True
        Exit Sub

PROC_ERR:
        Dim msg As String
        msg = Err.Description & Space(10) & "CmdPYImportAll_Click"
        msglog(msg, False, True)
        GoTo PROC_EXIT
    End Sub
    ''' <summary>
    ''' Walks FolderPath depth first, listing its own files before recursing into each subfolder.
    ''' Extensions are compared trimmed and case-insensitively, so "tax" matches "TAX". filecount is
    ''' ByRef and only incremented, so the caller must start it at zero. Each match adds one row
    ''' holding the full path in column 0. Every recursive call has its own error handler, so a
    ''' failing subfolder is logged and its parent goes on with the next one.
    ''' </summary>
    Sub GetTaxFileCount(ByVal FolderPath As String, ByRef filecount As Integer, ByRef msfg As AxwingridCAERPV1.Axwingrid, Optional ByRef Extension As String = "TAX")
        On Error GoTo PROC_ERR

        Dim fsobj As New Scripting.FileSystemObject
        Dim fsfol As Object

        For Each fsfol In fsobj.GetFolder(FolderPath).Files()

            If UCase(Trim(fsobj.GetExtensionName(fsfol.path))) = UCase(Extension) Then
                filecount = filecount + 1
                msfg.Rows += 1
                msfg.set_TextMatrix(msfg.Rows - 1, 0, fsfol.path)
            End If
        Next fsfol
        For Each fsfol In fsobj.GetFolder(FolderPath).SubFolders
            GetTaxFileCount(fsfol.path, filecount, msfg, Extension)
        Next fsfol

PROC_EXIT:
        Exit Sub

PROC_ERR:
        Dim msg As String
        msg = Err.Description & Space(10) & "GetTaxFileCount"
        msglog(msg, False, True)
        GoTo PROC_EXIT
    End Sub

    Private Sub cmdclose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdclose.Click
        Dim yesclose As Boolean

        On Error GoTo PROC_ERR
        yesclose = True
        ' As in case 1 of CmdPYImportAll_Click, yesclose lets the error handler lower
        ' form_closed_in_code if Close throws.
        form_closed_in_code = True
        If Not Me.IsHandleCreated Then Me.Select()
        Me.Close()
        yesclose = False

PROC_EXIT:
        Exit Sub

PROC_ERR:
        Dim msg As String
        msg = Err.Description & Space(10) & "cmdclose_Click"
        msglog(msg, False, True)

        If yesclose Then
            form_closed_in_code = False
        End If
        GoTo PROC_EXIT

    End Sub

End Class
