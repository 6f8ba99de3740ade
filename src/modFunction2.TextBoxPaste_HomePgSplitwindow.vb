Imports Microsoft.VisualBasic.Compatibility

Partial Module modFunction2
    'pressing cntrl+V gives text from clipboard and displays it in text box
    'where the cursor is placed
    Public Sub TextBoxPaste_HomePgSplitwindow(ByRef frm As Object, ByRef txtinput As TextBox)
        ' Any error is logged and the paste is dropped.
        On Error GoTo ErrHand
        Dim clipboardText As String, clipboardTextLen As Integer
        Dim sMssg As String, txtSelStrt As Integer
        Dim nxtp As Integer
        Dim unwantedchars As String

        sMssg = ""
        clipboardText = My.Computer.Clipboard.GetText(TextDataFormat.Text)
        clipboardText = Replace(clipboardText, vbTab, Space(1))
        ' CRLF pairs must be replaced before lone CR and LF, so that each pair becomes one space,
        ' not two.
        clipboardText = Replace(clipboardText, vbCrLf, Space(1))
        clipboardText = Replace(clipboardText, vbCr, Space(1))
        clipboardText = Replace(clipboardText, vbLf, Space(1))
        clipboardText = ModFilter.removeAccents(clipboardText, False)

        ' Nothing is left to paste after the cleanup, so the text box is left unchanged.
        If clipboardText = "" Then
            Exit Sub
        End If
        'Don't check for valid chars in the text pasted by user as in some places (to save the details)
        'we are placing '*' to indicate blanks,as blanks if placed in beginning are being trimmed.
        'So, remove all not allowed characters before placing it in text box from clipboard
        If filemodule.impcon = 23 Then
            unwantedchars = ":^$?"
        Else
            unwantedchars = ":^$?[]|"
            If UCase(Trim(gettxtboxname(txtinput))) = "TXTFILEDETAILS" Then
                unwantedchars = unwantedchars & "\/*" & Chr(34) & "<>"
            End If
        End If
        If ModFilter.achpres(clipboardText, unwantedchars, 0) > 0 Then
            nxtp = 1
            Do Until nxtp > Len(unwantedchars)
                ' Each character grows to itself plus two spaces, so the next original character
                ' is three positions on. Example: ":^$?" becomes ":  ^  $  ?  ", and the Trim
                ' below drops the trailing spaces.
                unwantedchars = Replace(unwantedchars, Mid(unwantedchars, nxtp, 1), Mid(unwantedchars, nxtp, 1) & Space(2), 1, -1, CompareMethod.Text)
                nxtp = nxtp + 3
            Loop
            sMssg = "Following characters are not allowed in the text" & vbCrLf & Space(10) & Trim(unwantedchars)
            If UCase(Trim(gettxtboxname(txtinput))) = "TXTFILEDETAILS" Then
                'to show tooltip over setup master details form, file details textbox
                'if tooltip is cut-off on the left side of screen then move the tooltip to the top of textbox
                frmmain.showXmltooltip(sMssg, frm.pictooltip, frm.lbltooltip, txtinput, Nothing, Nothing, Nothing, 5, CInt(VB6.PixelsToTwipsY(frm.fraadditionaldetails(1).Top)))
            Else
                frmmain.showXmltooltip(sMssg, frm.pictooltip, frm.lbltooltip, txtinput, Nothing, Nothing, Nothing, 5, 0)
            End If
            ' A refused paste leaves the text box unchanged.
            Exit Sub
        End If
        ' The caret start is saved before Text is replaced, so the caret can be put back after the
        ' pasted text.
        txtSelStrt = txtinput.SelectionStart
        clipboardTextLen = Len(clipboardText)
        ' This builds the whole resulting text, with the pasted text in place of the selection, so
        ' the length checks below apply to the final field value. Mid is 1-based and
        ' SelectionStart is 0-based. Example: "abcdef", start 2, length 2, paste "XY" gives
        ' "abXYef".
        clipboardText = Mid(txtinput.Text, 1, txtinput.SelectionStart) & clipboardText & Mid(txtinput.Text, txtinput.SelectionStart + txtinput.SelectionLength + 1)
        'In PTR form,length of the doorno, building name, road name and area name in
        'transaction details has to be less or equal to 50 characters.
        If filemodule.impcon = 23 Then
            If GetTxtIndex(txtinput, "", "") = 3 Then
                frm.CheckLenAndRetMsg("", clipboardText, CShort(50), sMssg, 0, "Door number", Rgt_paste:=True)
            ElseIf GetTxtIndex(txtinput, "", "") = 4 Then
                frm.CheckLenAndRetMsg("", clipboardText, CShort(50), sMssg, 0, "Building name", Rgt_paste:=True)
            ElseIf GetTxtIndex(txtinput, "", "") = 5 Then
                frm.CheckLenAndRetMsg("", clipboardText, CShort(50), sMssg, 0, "Road name", Rgt_paste:=True)
            ElseIf filemodule.ay_First_part < "2024" Then
                frm.CheckLenAndRetMsg("", clipboardText, CShort(50), sMssg, 0, "Area name", Rgt_paste:=True)
            End If
        Else
            If UCase(Trim(gettxtboxname(txtinput))) = "TXTFILEDETAILS" Then
                If GetTxtIndex(txtinput, "", "") = 0 Then
                    frm.CheckLenAndRetMsg("", clipboardText, 25, sMssg, 0, "File Number", Rgt_paste:=True)
                ElseIf GetTxtIndex(txtinput, "", "") = 1 Then
                    frm.CheckLenAndRetMsg("", clipboardText, 25, sMssg, 0, "Group", Rgt_paste:=True)
                ElseIf GetTxtIndex(txtinput, "", "") = 2 Then
                    ' A sub-group paste is refused while the group box is blank.
                    If frm.txtfiledetails(1).Text = "" Then
                        sMssg = "Please enter Group first and then enter Sub-group."
                    Else
                        frm.CheckLenAndRetMsg("", clipboardText, 25, sMssg, 0, "Sub Group", Rgt_paste:=True)
                    End If
                End If
            Else
                Dim iHostLen As Integer
                iHostLen = 125
                If GetTxtIndex(txtinput, "", "") = 0 Then
                    frm.CheckLenAndRetMsg("", clipboardText, iHostLen, sMssg, 0, "First name", Rgt_paste:=True)
                ElseIf GetTxtIndex(txtinput, "", "") = 1 Then
                    frm.CheckLenAndRetMsg("", clipboardText, iHostLen, sMssg, 0, "Middle name", Rgt_paste:=True)
                Else
                    frm.CheckLenAndRetMsg("", clipboardText, iHostLen, sMssg, 0, "Last name", Rgt_paste:=True)
                End If
            End If
        End If
        ' The text box changes only when no check above set a message.
        If sMssg = "" Then
            txtinput.Text = clipboardText
            ' Example: start 2 plus pasted length 2 puts the caret at 4, just after "XY".
            txtinput.SelectionStart = txtSelStrt + clipboardTextLen
            txtinput.SelectionLength = 0
        Else
            If UCase(Trim(gettxtboxname(txtinput))) = "TXTFILEDETAILS" Then
                frmmain.showXmltooltip(sMssg, frm.pictooltip, frm.lbltooltip, txtinput, Nothing, Nothing, Nothing, 5, CInt(VB6.PixelsToTwipsY(frm.fraadditionaldetails(1).Top)))
            Else
                frmmain.showXmltooltip(sMssg, frm.pictooltip, frm.lbltooltip, txtinput, Nothing, Nothing, Nothing, 5, 0)
            End If
        End If
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "TextBoxPaste_HomePgSplitwindow", False, True)

    End Sub

End Module
