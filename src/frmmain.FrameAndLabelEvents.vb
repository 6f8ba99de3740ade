' Handles mouse-move and click events for the main form's frames, labels, show-all check boxes and
' the column-change button. Moving the pointer over lbl78reg or lblxmlhelp gives it a Fixed3D
' border, and moving over the surrounding frames sets that border back to 0, so each label looks
' raised only while the pointer is on it. Clicks on the frames and on most Label1 items hide the
' list grid through LSTGridVisibility(False), while particular labels open help, a PDF or the
' price calculator. The chkShowAll handler hides or shows msfgxml rows and writes warning-display
' markers into msfg1. Every handler sends errors through On Error to msglog with its own name
' appended.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class frmmain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Hidden together with the other tooltip controls whenever chkShowAll or cmdChange changes
    ''' what the grid shows.
    ''' </summary>
    Public WithEvents TxtTooltip As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Built on first use in label1_MouseMove and then reused for every later hover, so the icon
    ''' file is read only once.
    ''' </summary>
    Private linkCursor As System.Windows.Forms.Cursor

    Private Sub fradetail_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles fradetail.MouseMove
        Dim Button As Integer = eventArgs.Button \ &H100000
        Dim Shift As Integer = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = Microsoft.VisualBasic.Compatibility.VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = Microsoft.VisualBasic.Compatibility.VB6.PixelsToTwipsY(eventArgs.Y)
        ' From here on, any runtime error jumps to ErrHandler, is logged with the handler's name
        ' and ends the sub without being raised to the caller.
        On Error GoTo ErrHandler
        ' Setting the border to 0 here is what turns off the Fixed3D highlight that
        ' lbl78reg_MouseMove sets when the pointer leaves the label for this frame.
        lbl78reg.BorderStyle = 0
        Exit Sub
ErrHandler:
        modFunction.msglog(Err.Description & Space(10) & "fraDetail_MouseMove", False, True)
    End Sub

    Private Sub fraGSTdetail_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles fraGSTdetail.Click
        On Error GoTo ErrHandler
        LSTGridVisibility(False)
        ' Besides the grids, the qrmp list is also collapsed when this frame is clicked.
        If lst_qrmp.Visible Then
            lst_qrmp.Visible = False
        End If
        Exit Sub
ErrHandler:
        modFunction.msglog(Err.Description & Space(10) & "fraGSTdetail_Click", False, True)
    End Sub

    Private Sub Frame2_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Frame2.MouseMove
        Dim Button As Integer = eventArgs.Button \ &H100000
        Dim Shift As Integer = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = Microsoft.VisualBasic.Compatibility.VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = Microsoft.VisualBasic.Compatibility.VB6.PixelsToTwipsY(eventArgs.Y)
        On Error GoTo ErrHandler
        lbl78reg.BorderStyle = 0
        Exit Sub
ErrHandler:
        modFunction.msglog(Err.Description & Space(10) & "frame2_MouseMove", False, True)
    End Sub

    Private Sub Frame3_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Frame3.MouseMove
        Dim Button As Integer = eventArgs.Button \ &H100000
        Dim Shift As Integer = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = Microsoft.VisualBasic.Compatibility.VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = Microsoft.VisualBasic.Compatibility.VB6.PixelsToTwipsY(eventArgs.Y)
        On Error GoTo ErrHandler
        ' Frame3 clears the highlight of both hover labels, because either one can sit inside it.
        lblxmlhelp.BorderStyle = 0
        lbl78reg.BorderStyle = 0
        Exit Sub
ErrHandler:
        modFunction.msglog(Err.Description & Space(10) & "frame3_MouseMove", False, True)
    End Sub

    Private Sub frastatusdetails_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles frastatusdetails.Click
        On Error GoTo ErrHandler

        LSTGridVisibility(False)
        Exit Sub
ErrHandler:
        modFunction.msglog(Err.Description & Space(10) & "frastatusdetails_Click", False, True)
    End Sub

    Private Sub frastatusdetails_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles frastatusdetails.MouseMove
        Dim Button As Integer = eventArgs.Button \ &H100000
        Dim Shift As Integer = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = Microsoft.VisualBasic.Compatibility.VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = Microsoft.VisualBasic.Compatibility.VB6.PixelsToTwipsY(eventArgs.Y)
        On Error GoTo ErrHandler
        lbl78reg.BorderStyle = 0
        lblxmlhelp.BorderStyle = 0
        Exit Sub
ErrHandler:
        modFunction.msglog(Err.Description & Space(10) & "frastatusDetails_MouseMove", False, True)
    End Sub

    Private Sub Label1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Label1.Click
        ' Label1 is a control array, and GetIndex turns the sender into its position so one
        ' handler can serve every element.
        Dim Index As Integer = Label1.GetIndex(eventSender)
        On Error GoTo ErrHandler
        Select Case Index
            ' Clicking element 32 runs PicSeparateWindow_Click with element 0 of that array and a
            ' new EventArgs, so it behaves exactly like clicking that picture.
            Case 32
                PicSeparateWindow_Click(PicSeparateWindow.Item(0), New System.EventArgs())
            Case Else
                LSTGridVisibility(False)
        End Select
        Exit Sub
ErrHandler:
        modFunction.msglog(Err.Description & Space(10) & "Label1_Click", False, True)
    End Sub

    Private Sub label1_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Label1.MouseMove
        Dim Button As Integer = eventArgs.Button \ &H100000
        Dim Shift As Integer = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = Microsoft.VisualBasic.Compatibility.VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = Microsoft.VisualBasic.Compatibility.VB6.PixelsToTwipsY(eventArgs.Y)
        Dim Index As Integer = Label1.GetIndex(eventSender)
        On Error GoTo ErrHandler
        Select Case Index
            ' Only element 32 gets the link cursor; every other Label1 element keeps its normal
            ' pointer.
            Case 32
                ' The cursor is loaded from the icon file once and then reused. A missing
                ' file raises an error that only gets logged.
                If linkCursor Is Nothing Then linkCursor = New System.Windows.Forms.Cursor(curdir1 & "\Icons\link.ico")
                Label1(Index).Cursor = linkCursor
        End Select
        Exit Sub
ErrHandler:
        modFunction.msglog(Err.Description & Space(10) & "Label1_MouseMove", False, True)
    End Sub

    Private Sub lbl78reg_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lbl78reg.MouseMove
        Dim Button As Integer = eventArgs.Button \ &H100000
        Dim Shift As Integer = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = Microsoft.VisualBasic.Compatibility.VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = Microsoft.VisualBasic.Compatibility.VB6.PixelsToTwipsY(eventArgs.Y)
        On Error GoTo ErrHandler
        ' This sets the raised border that the frame MouseMove handlers reset to 0.
        lbl78reg.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Exit Sub
ErrHandler:
        modFunction.msglog(Err.Description & Space(10) & "lbl78Reg_MouseMove", False, True)
    End Sub

    Private Sub lblreg_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblreg.Click
        Dim Index As Integer = lblreg.GetIndex(eventSender)
        On Error GoTo ErrHandler
        ' Only element 1 of lblreg opens help; the topic comes from the global constant
        ' "SWUnreg_Help", with an empty default.
        If Index = 1 Then
            Show_help(Me, "", "", "", GetGlobalConstantValue("SWUnreg_Help", ""))
        End If
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "lblreg_Click", False, True)
    End Sub

    Private Sub lblunregcopy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblunregcopy.Click
        On Error GoTo ErrHandler
        ' The caption is compared case-sensitively against the exact text, so any other caption
        ' makes the click do nothing.
        If lblunregcopy.Text = "Unregistered Copy" Then
            Show_help(Me, "", "", "", GetGlobalConstantValue("SWUnreg_Help", ""))
        End If
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "lblunregcopy_Click", False, True)
    End Sub

    Private Sub lblxmlhelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblxmlhelp.Click
        On Error GoTo ErrHandler
        ' When InstalledSetupOption is 2, the "OTHERS" feature must pass ChkFeatureAvailable, or
        ' the handler returns without opening anything.
        If InstalledSetupOption = 2 Then
            If ChkFeatureAvailable(Me, "OTHERS", True, False) = False Then
                Exit Sub
            End If
        End If
        ' GST_Software = 1 selects the GST edition of the PDF; both files are looked for under
        ' curdir1\Price.
        If GST_Software = 1 Then
            CheckAndShellExecute(Me, "Open", curdir1 & "\Price\NewFeatures_GST.pdf", "", "", 1, True, 0)
        Else
            CheckAndShellExecute(Me, "Open", curdir1 & "\Price\NewFeatures.pdf", "", "", 1, True, 0)
        End If
        Exit Sub
ErrHandler:
        msglog(Err.Description & "lblXmlHelp", False, True)
    End Sub

    Private Sub lblxmlhelp_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lblxmlhelp.MouseMove
        Dim Button As Integer = eventArgs.Button \ &H100000
        Dim Shift As Integer = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = Microsoft.VisualBasic.Compatibility.VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = Microsoft.VisualBasic.Compatibility.VB6.PixelsToTwipsY(eventArgs.Y)
        On Error GoTo ErrHandler
        lblxmlhelp.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Exit Sub
ErrHandler:
        msglog(Err.Description & "lblXmlHelp_MouseMove", False, True)
    End Sub
    Sub lbl78reg_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lbl78reg.Click
        Dim OutStr As Boolean
        On Error GoTo Err_Renamed
        ' The calculator runs only when IsRenewal_applicable returns 1 and OutStr is still False
        ' after that call.
        If IsRenewal_applicable(False, OutStr) = 1 Then
            If OutStr Then Return
            ' PriceCalExe is set before RunPriceCalculator so the flag is already 1 while the
            ' calculator runs.
            PriceCalExe = 1

            RunPriceCalculator(False, True)
        End If


        Exit Sub
Err_Renamed:
        msglog(Err.Description & Space(10) & "lbl78Reg_Click", False, True)
    End Sub

    Private Sub chkShowAll_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkShowAll.CheckStateChanged
        ' Element 0 filters msfgxml rows, element 1 handles warnings for years before 2015, and
        ' element 2 handles them for 2015 onward.
        Dim Index As Integer = chkShowAll.GetIndex(eventSender)
        On Error GoTo ErrHandler
        ' Stops check-state changes made while the form is loading from running any of the logic
        ' below.
        If IsInitializing Then Exit Sub
        Dim rws As Integer
        If Index = 0 Then
            ' formType starts at 0 and stays 0 for tags that match nothing. For example, the tag
            ' "formgstr3b" becomes "|FORMGSTR3B|", which is found in the list, giving 4. The pipes
            ' on both sides stop "|FORMGSTR3|" from matching inside it.
            Dim formType As Byte
            Select Case UCase(FrmXML.Tag)
                Case "FORM3CD"
                    formType = 3
                Case "FORM29B", "FORM10B", "FORM3CEB", "FORMBB"
                    formType = 4
                Case Else
                    If InStr(1, "|FORM10BB|FORMGSTR1|FORMGSTR2|FORMGSTR3|FORMGSTR3B|FORMGSTR4|FORMGSTR5|FORMGSTR6|FORMGSTR7|FORMGSTR8|FORM29C|FORMGSTR1A|FORMGSTR9|FORMGSTR9A|FORMGSTR9C|FORMGSTRCMP|", "|" & UCase(FrmXML.Tag) & "|", CompareMethod.Text) > 0 Then formType = 4
            End Select
            rws = XMLMSFGXMLRows(msfgxml, formType)
            ' When unchecked, every row is first hidden and then shown at rowheight + 110 only if
            ' column Cols-3 holds something besides dashes and spaces. For example, "--" becomes
            ' "" after Replace and Trim, so that row stays hidden.
            If chkShowAll(0).CheckState = System.Windows.Forms.CheckState.Unchecked Then
                For i As Integer = 1 To rws
                    msfgxml.set_RowHeight(i, 0)
                    If Trim(Replace(msfgxml.get_TextMatrix(i, msfgxml.Cols - 3), "-", "")) <> "" Then
                        msfgxml.set_RowHeight(i, rowheight + 110)
                    End If
                Next
            Else
                ' When checked, a row is shown if either column 2 or column Cols-3 is non-blank
                ' after dashes are removed.
                For i As Integer = 1 To rws
                    msfgxml.set_RowHeight(i, 0)
                    If Trim(Replace(msfgxml.get_TextMatrix(i, 2), "-", "")) <> "" Then
                        msfgxml.set_RowHeight(i, rowheight + 110)
                    ElseIf Trim(Replace(msfgxml.get_TextMatrix(i, msfgxml.Cols - 3), "-", "")) <> "" Then
                        msfgxml.set_RowHeight(i, rowheight + 110)
                    End If
                Next
            End If
            ' The tooltips are closed because the rows they were placed against may now be hidden
            ' or moved.
            If lbltooltip.Visible Then
                pictooltip.Visible = False
                lbltooltip.Visible = False
            End If
            If lblgtooltip.Visible Then
                lblgtooltip.Visible = False
            End If
            If TxtTooltip.Visible Then
                TxtTooltip.Visible = False
            End If
            ' Message 467 appears only when the box is ticked, not when it is cleared.
            If chkShowAll(Index).CheckState = System.Windows.Forms.CheckState.Checked Then
                MsgWelrezo("467", "", "", "")
            End If
        ElseIf Index = 1 Then ' for warnings
            ''show warnings without ticker(with 'show all' tick)
            If ay_First_part < 2015 Then
                Dim DocName As String = "WARNINGS"
                ' The document name defaults to "WARNINGS" and is changed only for XML filing of
                ' FORM29B or FORM3CD.
                If Form_E_or_Paper = "XML" Then
                    Select Case UCase(FrmXML.Tag)
                        Case "FORM29B"
                            DocName = "29BWARNINGS"
                        Case "FORM3CD"
                            DocName = "3CDWARNINGS"
                    End Select
                End If
                ' Ticking overwrites the whole of msfg1 cell (5,5) with a DONTSHOW marker, while
                ' clearing passes the document name with an empty value to AddToArgCol on the same
                ' cell.
                If chkShowAll(1).CheckState = System.Windows.Forms.CheckState.Checked Then
                    msfg1.set_TextMatrix(5, 5, "#" & DocName & "$DONTSHOW|")
                Else
                    Call AddToArgCol(DocName, "", msfg1, 5, 5, True)
                End If
                ' This runs after either branch, so both ticking and clearing the box pass False
                ' to setflags_forfile_edit.
                modFunction3.setflags_forfile_edit(False)
            End If
        ElseIf Index = 2 Then 'for 2015 onwards
            ''show warnings without ticker(with 'show all' tick)
            If ay_First_part >= 2015 Then
                ' Only ticking has an effect here; clearing box 2 changes nothing except the count
                ' refresh below.
                If chkShowAll(2).CheckState = System.Windows.Forms.CheckState.Checked Then
                    Dim DocName As String = get_FormName_ForWarningDeletion(FrmXML.Tag)
                    ' Cell (5,17) is rewritten through GetOrSetArgValue, using the upper-cased
                    ' document name wrapped in "%S%" and "%M%" as the key and "%E%" as the end
                    ' marker.
                    msfg1.set_TextMatrix(5, 17, GetOrSetArgValue(UCase(msfg1.get_TextMatrix(5, 17)), "%S%" & UCase(DocName) & "%M%", "%E%", "", True, ""))
                    ' The row heights are set with row -1 first, and then
                    ' SET_Error_WarningGridRowheight works them out again from column Cols-3.
                    msfgWarning.set_RowHeight(-1, rowheight + 110)
                    SET_Error_WarningGridRowheight(msfgWarning, msfgWarning.Cols - 3)
                    ShowHelpPicInWarningWindow(msfgWarning)
                    If msfgWarning.Visible Then msfgWarning.Focus()
                End If
            End If
        End If
        ' Reached for every index, including when no branch changed anything, unless the sub left
        ' early through IsInitializing or an error.
        SetErrandWarningCount()
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "chkShowAll_Click", False, True)
    End Sub

    Private Sub cmdChange_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdChange.Click
        On Error GoTo cmdChange_Click_EH
        pictooltip.Visible = False
        lbltooltip.Visible = False
        If TxtTooltip.Visible Then TxtTooltip.Visible = False

        ' The button acts only when the last column is collapsed to zero width or less; otherwise
        ' it just closes the tooltips and returns.
        If msfgxml.get_ColWidth(msfgxml.Cols - 1) <= 0 Then
            MsgWelrezo("468", "", "", "")
        Else
            Exit Sub
        End If
        ' Widths come from the primary screen's width in twips. For example, 1920 pixels at 96 DPI
        ' gives 28800 twips, so the last column and column Cols-2 each get 3000 twips and column
        ' Cols-3 gets about 8494.
        msfgxml.set_ColWidth(msfgxml.Cols - 1, Microsoft.VisualBasic.Compatibility.VB6.PixelsToTwipsX(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width) / 9.6)
        msfgxml.set_ColWidth(msfgxml.Cols - 3, Microsoft.VisualBasic.Compatibility.VB6.PixelsToTwipsX(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width) / 3.390728)
        msfgxml.set_ColWidth(msfgxml.Cols - 2, Microsoft.VisualBasic.Compatibility.VB6.PixelsToTwipsX(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width) / 9.6)
        Exit Sub
cmdChange_Click_EH:
        msglog(Err.Description & Space(10) & "cmdChange_Click_EH", False, True)
    End Sub

End Class
