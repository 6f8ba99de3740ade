' Handles keyboard, scroll and button events for an error/warning grid on the main form, plus two
' intimation menu helpers. The grid is passed in as a late-bound Object, and only its last column
' is editable. Hidden rows (row height 0) count as cleared items. checkAllErrorsCleared drives
' both the back-button flow and the tab switch. The shared xml_err_view value, integer-divided by
' 15, selects between two view modes: 0 for values 0–14 and 1 for values 15–29.
Option Strict Off
Option Explicit On
Partial Friend Class frmmain

    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Hidden by lblErrWarningButton_Click when the errors grid is brought forward.
    ''' </summary>
    Public WithEvents cmdChange As System.Windows.Forms.Button

    Private Sub msfgError_warning_KeyDown_event(ByRef msfgError_warning As Object, ByRef KeyCode As Integer, ByRef Shift As Integer)
        On Error GoTo msgerr
        ' F2 on a data cell of the last column opens the text input, but only in view mode 0; row
        ' 0 is the header and is excluded.
        If KeyCode = System.Windows.Forms.Keys.F2 And msfgError_warning.col = msfgError_warning.cols - 1 And msfgError_warning.row > 0 Then  'F2 key pressed display datails.
            If (xml_err_view \ 15) = 0 Then
                Call PlaceXMLTxtInput()
            End If
            Exit Sub
        End If

        ' Enter moves down to the next row with a positive height, skipping hidden ones. For
        ' example, with 5 rows and the cursor on row 2, if row 3 is hidden and row 4 is visible it
        ' lands on 4; if rows 3 and 4 are both hidden it returns to row 2.
        If KeyCode = System.Windows.Forms.Keys.Enter And Shift = 0 Then
            If msfgError_warning.row < (msfgError_warning.rows - 1) Then
                Dim tempRowValue As Integer
                tempRowValue = msfgError_warning.row
                msfgError_warning.row = msfgError_warning.row + 1
                Do While True
                    If msfgError_warning.get_rowheight(msfgError_warning.row) <= 0 Then
                        'dont do anything
                    Else
                        Exit Do
                    End If
                    ' This check runs only after the current row proved hidden, so a visible last
                    ' row is still selectable while a hidden one restores the start row.
                    If msfgError_warning.row = msfgError_warning.rows - 1 Then
                        msfgError_warning.row = tempRowValue
                        Exit Do
                    End If
                    msfgError_warning.row = msfgError_warning.row + 1
                Loop
                msfgError_warning.Focus()
            End If
        ElseIf KeyCode = System.Windows.Forms.Keys.Enter And Shift = 1 Then
            ' Shift+Enter moves up one row without skipping hidden rows and never goes above row
            ' 1, the first row under the header.
            If msfgError_warning.row > 1 Then
                msfgError_warning.row = msfgError_warning.row - 1
                msfgError_warning.Focus()
            End If
        ElseIf KeyCode = System.Windows.Forms.Keys.Delete And msfgError_warning.col = msfgError_warning.cols - 1 And msfgError_warning.row > 0 Then  'del key
            ' Delete empties the cell first; in mode 0 the input is then shown over the now-blank
            ' cell.
            msfgError_warning.set_TextMatrix(msfgError_warning.row, msfgError_warning.col, "")
            If (xml_err_view \ 15) = 0 Then
                Call PlaceXMLTxtInput()
            End If

        ElseIf Shift = 2 And KeyCode = Asc("C") Then
            ' Shift value 2 is the Ctrl mask, so this is Ctrl+C copying the current cell text. If
            ' the clipboard call reports failure, the key is left unconsumed.
            If CommonObj.SetClipboardText(msfgError_warning.get_TextMatrix(msfgError_warning.row, msfgError_warning.col)) = False Then
                Exit Sub
            End If
            ' KeyCode and Shift are ByRef, so zeroing them passes back to the caller that the
            ' keystroke was handled.
            KeyCode = 0
            Shift = 0
        End If
        Exit Sub
msgerr:
        Call msglog(Err.Description & Space(10) & "msfgError_warning_KeyDown_event", False, True)
    End Sub

    Private Sub msfgError_warning_KeyPress_event(ByRef msfgError_warning As Object, ByRef KeyAscii As Integer)
        On Error GoTo msgerr
        ' Typing is accepted only in the last column.
        If msfgError_warning.Col <> msfgError_warning.Cols - 1 Then Exit Sub
        ' Printable ASCII (32–126) starts a fresh edit: the cell is blanked, the input is shown,
        ' and it is seeded with the typed character with the caret after it.
        If KeyAscii >= 32 And KeyAscii <= 126 Then
            If (xml_err_view \ 15) = 0 Then
                msfgError_warning.set_TextMatrix(msfgError_warning.Row, msfgError_warning.Col, "")
                Call PlaceXMLTxtInput()
                txtXmlInput.Text = Chr(KeyAscii)
                txtXmlInput.SelectionStart = Len(txtXmlInput.Text)
            End If
        End If

        Exit Sub
msgerr:
        Call msglog(Err.Description & Space(10) & "msfgError_warning_KeyPress_event", False, True)
    End Sub

    Private Sub msfgError_Warning_Scroll()
        On Error GoTo msgerr
        ' Hides the text input and tooltip whenever the grid scrolls.
        txtXmlInput.Visible = False
        If TxtTooltip.Visible Then TxtTooltip.Visible = False

        Exit Sub
msgerr:
        Call msglog(Err.Description & Space(10) & "msfgError_Warning_Scroll", False, True)
    End Sub

    Private Sub msfgError_Warning_RowColChange_event(ByRef msfgError_warning As Object)

        On Error GoTo msgerr
        Dim tempCellTop As Integer
        ' Reading CellTop goes through the error handler, so a failure here is logged rather than
        ' raised.
        tempCellTop = msfgError_warning.CellTop

        Exit Sub
msgerr:
        Call msglog(Err.Description & Space(10) & "msfgError_Warning_RowColChange", False, True)
    End Sub
    Private Sub cmdErrorWindow_backclick_event(ByRef msfgError_warning As Object)
        On Error GoTo msgerr

        ' When every data row of this grid is hidden, the flow moves on; otherwise it stays and
        ' refreshes the counts.
        If checkAllErrorsCleared(msfgError_warning) Then
            If (xml_err_view \ 15) = 0 Then
                Call cmdErrorWindow_Click(cmdErrorWindow.Item(3), New System.EventArgs())
            ElseIf (xml_err_view \ 15) = 1 Then

                If Form_E_or_Paper = "XML" Then
                    ' In mode 1 for XML, a True result from showWarnings stops here. Otherwise it
                    ' closes via button 3 if the XML grid is also cleared, or switches to the
                    ' errors tab.
                    If showWarnings(msfgWarning, True, "", False) Then
                        Exit Sub
                    Else
                        If checkAllErrorsCleared(msfgxml) Then
                            Call cmdErrorWindow_Click(cmdErrorWindow.Item(3), New System.EventArgs())
                        Else
                            Call lblErrWarningButton_Click(lblErrWarningButton.Item(0), New System.EventArgs())
                        End If
                    End If
                Else
                    Call ReGeneratePaperRetrun()
                End If
            End If
        Else
            If (xml_err_view \ 15) = 1 Then
                ' Rows remain, so in mode 1 the help picture is shown for this grid before the
                ' counts are updated.
                ShowHelpPicInWarningWindow(msfgError_warning)
            End If
            SetErrandWarningCount()
        End If

        Exit Sub
msgerr:
        Call msglog(Err.Description & Space(10) & "cmdErrorWindow_backclick_event", False, True)
    End Sub
    ''' <summary>
    ''' Starts as True and turns False at the first data row (from 1) with a nonzero height. A grid
    ''' with only the header row therefore returns True. On an error the value found so far is
    ''' returned after logging.
    ''' </summary>
    Function checkAllErrorsCleared(ByRef msfgError_warning As Object) As Boolean
        On Error GoTo msgerr
        checkAllErrorsCleared = True
        Dim cnt As Integer
        For cnt = 1 To msfgError_warning.Rows - 1
            If msfgError_warning.get_RowHeight(cnt) <> 0 Then
                checkAllErrorsCleared = False
                Exit Function
            End If
        Next
        Exit Function
msgerr:
        Call msglog(Err.Description & Space(10) & "checkAllErrorsCleared", False, True)
    End Function

    Public Sub lblErrWarningButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblErrWarningButton.Click
        ' The index identifies which label in the control array was clicked: 0 selects errors, 1
        ' selects warnings.
        Dim Index As Integer = lblErrWarningButton.GetIndex(eventSender)
        On Error GoTo msgerr

        pictooltip.Visible = False
        lbltooltip.Visible = False
        If TxtTooltip.Visible Then TxtTooltip.Visible = False

        Select Case Index
            Case 0
                ' Shows message 639 instead of switching when the XML grid has no visible errors
                ' or the form type is DOC.
                If checkAllErrorsCleared(msfgxml) Or Form_E_or_Paper = "DOC" Then
                    Call MsgWelrezo("639", "errors", "errors", "")
                Else
                    chkShowAll.Item(1).Visible = False
                    chkShowAll.Item(0).Visible = True
                    chkShowAll.Item(0).FlatStyle = System.Windows.Forms.FlatStyle.Flat
                    chkShowAll.Item(0).BringToFront()
                    chkShowAll.Item(2).Visible = False
                    msfgxml.BringToFront()
                    ' Resetting to 0 puts later integer-division checks (value \ 15) in mode 0,
                    ' which enables F2, Delete and typing edits.
                    xml_err_view = 0
                    cmdChange.Visible = False
                    ' The sunken border and colour change mark label 0 as the active tab and label
                    ' 1 as inactive.
                    lblErrWarningButton.Item(0).BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
                    lblErrWarningButton.Item(1).BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
                    lblErrWarningButton.Item(1).ForeColor = System.Drawing.ColorTranslator.FromOle(&HC00000)

                    lblErrWarningButton.Item(0).Enabled = True
                    lblErrWarningButton.Item(0).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80)

                    If msfgxml.Visible = True Then msfgxml.Focus()
                End If
                ' Counts are refreshed in both branches, whether or not the view switched.
                Call SetErrandWarningCount()
            Case 1
                Call showWarnings(msfgWarning, False, Me.FrmXML.Tag, True)
        End Select
        Exit Sub
msgerr:
        Call msglog(Err.Description & Space(10) & "lblErrWarningButton_Click", False, True)
    End Sub
    'Required to create Intimation folder before definding it starts.
    Private Function CheckAndCreateIntimationFolder(ByVal Source As String)
        On Error GoTo msgerr
        Dim NewShortFolderName As String
        Dim NewFolderName As String
        Dim m As Integer
        Dim objFileSys As Scripting.FileSystemObject
        objFileSys = New Scripting.FileSystemObject
        Dim Currentyear As String

        ' Val turns the first four characters of the literal into a number. Subtracting 9 makes
        ' the loop below cover ten consecutive start years, ending at that number.
        Currentyear = Val(Mid("2024-2025", 1, 4)) - 9
        For m = Val(Currentyear) To Val(Mid("2024-2025", 1, 4))
            ' Folder names take the form start-year, a dash, then the next year.
            NewShortFolderName = m & "-" & m + 1
            If objFileSys.FolderExists(Source & "\" & NewShortFolderName) Then
                ' Start years below this threshold get their copy under Intimations, and later
                ' ones under Dept Intimations. A copy is made only when the matching year folder
                ' exists directly under Source.
                If Val(Mid(NewShortFolderName, 1, 4)) < 2021 Then
                    If Not objFileSys.FolderExists(Source & "\Intimations\" & NewShortFolderName) Then
                        NewFolderName = objFileSys.BuildPath(Source & "\Intimations", NewShortFolderName)
                        ' FileSystemObject.CreateFolder raises an error if the parent folder is
                        ' absent. That jumps to the handler, and the remaining years are skipped.
                        objFileSys.CreateFolder(NewFolderName)
                    End If
                Else
                    If Not objFileSys.FolderExists(Source & "\Dept Intimations\" & NewShortFolderName) Then
                        NewFolderName = objFileSys.BuildPath(Source & "\Dept Intimations", NewShortFolderName)
                        objFileSys.CreateFolder(NewFolderName)
                    End If
                End If
            End If
        Next
        objFileSys = Nothing
        Exit Function
msgerr:
        Call msglog(Err.Description & Space(10) & "CheckAndCreateIntimationFolder", False, True)

    End Function
    Public Sub mnuintimations_Click(ByRef Index As Integer)
        On Error GoTo msgerr
        Dim Amnuname As String
        ' The menu item's Tag, trimmed and upper-cased, selects the action; the Index refers to
        ' the MDI parent's menu array.
        Amnuname = UCase(Trim(My.Forms.MDIItax.mnuintimations(Index).Tag))

        ' Nothing happens unless the INTIMATIONS feature is applicable.
        If Not ThisFeatureApplicable("INTIMATIONS", False, "") Then
            Exit Sub
        End If

        If Amnuname = "DOWNLOAD" Or Amnuname = "MAILSETTINGS" Or Amnuname = "AUTODOWNLOADMAILS" Then
            ' These three actions need the framework check to return nonzero. When it returns 0,
            ' the framework download is offered instead and the action is not run.
            If CheckDotnetFrameworkVersion(False, False) = 0 Then
                Call CheckAndDownloadOtherfeature(Me, "DOTNET4Full", False, False, False)
                Exit Sub
            End If
        End If
        ' The tag is read and normalised again here rather than reusing Amnuname; both give the
        ' same string.
        Call mnuintimations_ClickEvent(UCase(Trim(My.Forms.MDIItax.mnuintimations(Index).Tag)), False, "")
        Exit Sub
msgerr:
        Call msglog(Err.Description & Space(10) & "mnuintimations_Click", False, True)
    End Sub
End Class
