' Handles keyboard, mouse and focus events for the picNext picture-button array and the
' PicPANvalidation picture, plus a paste handler on the same form. Focus events draw and hide a
' focus rectangle from the Shape array, choosing item 4 or item 0 by GST_Software, so both focus
' handlers must make the same choice. Space and Enter are routed to the mouse-down and click
' handlers so the keyboard behaves like a mouse press. PAN validation reads its state from
' key/value text in grid cell (5, 4) of msfg1, and the tooltip handler reads the same keys to
' describe that state. Every handler logs failures through msglog with its own name appended.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class frmmain
    Inherits System.Windows.Forms.Form

    Private Sub picNext_GotFocus(ByRef Index As Integer)

        On Error GoTo err_piNNext

        ' The rectangle is inset 50 twips on each side, which is why 100 twips come off width and
        ' height; at 96 DPI, where 15 twips make a pixel, a 40-pixel button (600 twips) gets a
        ' 500-twip, about 33-pixel, rectangle starting about 3 pixels in.
        If GST_Software = 1 Then
            Me.Shape.Item(4).Left = VB6.TwipsToPixelsX(50)
            Me.Shape.Item(4).Top = VB6.TwipsToPixelsY(50)
            Me.Shape.Item(4).Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(picNext.Item(Index).Width) - 100)
            Me.Shape.Item(4).Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(picNext.Item(Index).Height) - 100)
            Me.Shape.Item(4).Visible = True
        Else
            Me.Shape.Item(0).Left = VB6.TwipsToPixelsX(50)
            Me.Shape.Item(0).Top = VB6.TwipsToPixelsY(50)
            Me.Shape.Item(0).Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(picNext.Item(Index).Width) - 100)
            Me.Shape.Item(0).Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(picNext.Item(Index).Height) - 100)
            Me.Shape.Item(0).Visible = True
        End If

        Exit Sub
err_piNNext:
        ' Errors are only logged, so a failed focus change leaves the rectangle as it was rather
        ' than stopping the form.
        msglog(Err.Description & Space(10) & "picNext_GotFocus", False, True)

    End Sub

    Private Sub picNext_KeyDown(ByRef Index As Integer, ByRef KeyCode As Integer, ByRef Shift As Integer)
        On Error GoTo picNext_KeyDown_Err
        If Shift = 0 And KeyCode = Keys.Space Then
            ' An unmodified Space press shows the pressed icon through the mouse-down handler, and
            ' the matching KeyUp then performs the click, so holding Space looks like holding the
            ' mouse button.
            picNext_MouseDown(picNext.Item(CShort(Index)), New System.Windows.Forms.MouseEventArgs(System.Windows.Forms.MouseButtons.Left, 0, 0, 0, 0))
        End If
        Exit Sub
picNext_KeyDown_Err:
        msglog(Err.Description & Space(10) & "picNext_KeyDown", False, True)
    End Sub

    Private Sub picNext_KeyPress(ByRef Index As Integer, ByRef KeyAscii As Integer)
        On Error GoTo picNext_KeyPress_Err
        ' Keys.Return has the value 13, the carriage-return character code, so Enter clicks at
        ' once without showing the pressed icon.
        If KeyAscii = System.Windows.Forms.Keys.Return Then
            picNext_Click(picNext.Item(CShort(Index)), New System.EventArgs())
        End If
        Exit Sub
picNext_KeyPress_Err:
        msglog(Err.Description & Space(10) & "picNext_KeyPress", False, True)
    End Sub

    Private Sub picNext_KeyUp(ByRef Index As Integer, ByRef KeyCode As Integer, ByRef Shift As Integer)
        On Error GoTo picNext_KeyUp_Err
        ' The click fires on release of an unmodified Space, completing the press started in
        ' KeyDown.
        If Shift = 0 And KeyCode = Keys.Space Then
            picNext_Click(picNext.Item(CShort(Index)), New System.EventArgs())
        End If
        Exit Sub
picNext_KeyUp_Err:
        msglog(Err.Description & Space(10) & "picNext_KeyUp", False, True)
    End Sub

    Private Sub picNext_LostFocus(ByRef Index As Integer)

        On Error GoTo err_picNext
        ' This test must match the one in GotFocus, otherwise the rectangle that was shown is not
        ' the one hidden.
        If GST_Software = 1 Then
            Me.Shape.Item(4).Visible = False
        Else
            Me.Shape.Item(0).Visible = False
        End If
        Exit Sub
err_picNext:
        msglog(Err.Description & Space(10) & "picNext_LostFocus", False, True)
    End Sub

    Private Sub picNext_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles picNext.MouseDown
        ' Converts .NET flags to VB6-style numbers: Left (&H100000) gives 1, Right (&H200000)
        ' gives 2, Middle (&H400000) gives 4; ModifierKeys divided by &H10000 likewise gives Shift
        ' 1, Control 2, Alt 4.
        Dim Button As Integer = eventArgs.Button \ &H100000
        Dim Shift As Integer = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)
        ' GetIndex maps the sending control back to its position in the array, so one handler
        ' serves every button.
        Dim Index As Integer = picNext.GetIndex(eventSender)
        On Error GoTo err_picNext

        ' Layout None draws the icon at its natural size from the top-left corner; change1.ico,
        ' loaded from the Icons folder under curdir1, is the pressed look that MouseUp swaps back
        ' to change.ico.
        picNext.Item(Index).BackgroundImageLayout = ImageLayout.None
        picNext.Item(Index).BackgroundImage = ImageFromFile(curdir1 & "\Icons\change1.ico")


        Exit Sub
err_picNext:
        msglog(Err.Description & Space(10) & "picNext_MouseDown", False, True)
    End Sub

    Private Sub picNext_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles picNext.MouseMove
        Dim Button As Integer = eventArgs.Button \ &H100000
        Dim Shift As Integer = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)
        Dim Index As Integer = picNext.GetIndex(eventSender)
        On Error GoTo err_picNext

        Exit Sub
err_picNext:
        msglog(Err.Description & Space(10) & "picNext_MouseMove", False, True)
    End Sub

    Private Sub picNext_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles picNext.MouseUp
        Dim Button As Integer = eventArgs.Button \ &H100000
        Dim Shift As Integer = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)
        Dim Index As Integer = picNext.GetIndex(eventSender)
        On Error GoTo err_picNext

        picNext.Item(Index).BackgroundImageLayout = ImageLayout.None
        picNext.Item(Index).BackgroundImage = ImageFromFile(curdir1 & "\Icons\change.ico")

        Exit Sub
err_picNext:
        msglog(Err.Description & Space(10) & "picNext_MouseUp", False, True)
    End Sub

    ''' <summary>
    ''' Validates the PAN held in grid cell (5, 4) of msfg1, parsed by getArgColVal into keys such
    ''' as PANNAME, PAN4THCHAR and VALIDATION_FROM_IT_SITE. A non-empty PANNAME means an earlier
    ''' check exists: INVALID PAN only shows message 515, otherwise the user is asked (message 1379)
    ''' before validating again. An empty PANNAME goes straight to validation after the
    ''' status-mismatch prompt.
    ''' </summary>
    Public Sub PicPANvalidation_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PicPANvalidation.Click
        On Error GoTo err_PicPANvalidation
        Dim pan As String
        Dim Message4, messagefname, messagembname, messagesurname, Surname As String
        Dim fname, midname As String
        Dim retval, retcopy, MsgResult As Integer
        Dim Message3 As String = ""
        Dim retntran As String = ""

        ' Leaves before the button is disabled, so this exit needs no re-enable.
        If Trim(txtname.Item(6).Text) = "" Then
            Exit Sub
        End If
        ' Work happens only when CheckReadOnlyFile returns False; the button stays disabled
        ' meanwhile to block repeat clicks, and every later exit, including the error handler,
        ' re-enables it.
        If Not CheckReadOnlyFile() Then
            PicPANvalidation.Enabled = False


            pan = Trim(getArgColVal("PANNAME", msfg1.get_TextMatrix(5, 4)))
            If pan <> "" Then
                If UCase(pan) = "INVALID PAN" Then
                    retval = MsgWelrezo("515", "", "", "")
                Else
                    If UCase(Trim(getArgColVal("PAN4THCHAR", msfg1.get_TextMatrix(5, 4)))) = "NOTMATCH" Then
                        Message3 = "This PAN does not match with Status." & vbNewLine & vbNewLine
                    End If

                    ' When the earlier check came from the IT site, the name parts are read and
                    ' CopyPANNameToClipboard is called before any prompt appears.
                    If UCase(Trim(getArgColVal("VALIDATION_FROM_IT_SITE", msfg1.get_TextMatrix(5, 4)))) = "YES" Then
                        fname = Trim(getArgColVal("FIRSTNAME", msfg1.get_TextMatrix(5, 4)))
                        midname = Trim(getArgColVal("MIDDLENAME", msfg1.get_TextMatrix(5, 4)))
                        Surname = Trim(getArgColVal("SURNMAE", msfg1.get_TextMatrix(5, 4)))

                        If UCase(Trim(select_status)) = "INDIVIDUAL" Then
                            retntran = vbNewLine & vbNewLine & "First Name    :   " & Trim(fname) & vbNewLine
                            retntran = retntran & "Middle Name :   " & Trim(midname) & vbNewLine
                            retntran = retntran & "Last Name    :   " & Trim(Surname)
                        Else
                            retntran = vbNewLine
                        End If
                        CopyPANNameToClipboard()
                    End If

                    ' The same BlockOnlineFeatures check guards the empty-PAN branch, so online
                    ' validation is gated on both paths.
                    If BlockOnlineFeatures("PANVALIDATION", "") Then
                        PicPANvalidation.Enabled = True
                        Exit Sub
                    End If

                    retval = MsgWelrezo("1379", "", "", "")

                    ' Only a Yes answer proceeds; any other result falls through to the final
                    ' re-enable, and both outcomes of pan_validation_in_chrome also end with the
                    ' button enabled.
                    If retval = MsgBoxResult.Yes Then
                        If pan_validation_in_chrome() Then
                            PicPANvalidation.Enabled = True
                            Exit Sub
                        End If
                    End If

                End If
            Else
                ' The value is compared as is, without Trim or UCase, so only an exact NOTMATCH
                ' raises prompt 517; answering No abandons validation.
                If getArgColVal("PAN4THCHAR", msfg1.get_TextMatrix(5, 4)) = "NOTMATCH" Then
                    retval = MsgWelrezo("517", "", "", "")
                    If retval = MsgBoxResult.No Then
                        PicPANvalidation.Enabled = True
                        Exit Sub
                    End If
                End If

                If BlockOnlineFeatures("PANVALIDATION", "") Then
                    PicPANvalidation.Enabled = True
                    Exit Sub
                End If

                If pan_validation_in_chrome() Then
                    PicPANvalidation.Enabled = True
                    Exit Sub
                End If

            End If
            PicPANvalidation.Enabled = True
        End If
        Exit Sub
err_PicPANvalidation:
        ' Re-enabling first means an error never leaves the button disabled; this log also carries
        ' Err.Number.
        PicPANvalidation.Enabled = True
        msglog(Err.Description & Space(10) & Err.Number & Space(10) & "PicPANvalidation_Click", False, True)
    End Sub

    Private Sub PicPANvalidation_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles PicPANvalidation.MouseMove
        Dim Button2 As Integer = eventArgs.Button \ &H100000
        Dim ToolTipText As String
        Dim Shift As Integer = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim Pan As String
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)
        Dim retval As String
        On Error GoTo err_PicPANvalidation_MouseMove
        ' Mirrors the click handler's checks: an empty PANNAME gives the click prompt, INVALID PAN
        ' the invalid text, and a set PANNAME with PAN4THCHAR exactly NOTMATCH the mismatch text;
        ' the tooltip is reset on every move.
        pan = Trim(getArgColVal("PANNAME", msfg1.get_TextMatrix(5, 4)))
        If pan <> "" Then
            If UCase(pan) = "INVALID PAN" Then
                ToolTipText = "This is not a valid PAN."
            Else
                retval = Trim(getArgColVal("PAN4THCHAR", msfg1.get_TextMatrix(5, 4)))
                If retval = "NOTMATCH" Then
                    ToolTipText = "PAN exists but does not match with Status."
                Else
                    ToolTipText = "PAN has been verified online and found correct."
                End If
            End If
        Else
            ToolTipText = "Click here to validate the PAN online."
        End If
        ToolTip1.SetToolTip(PicPANvalidation, ToolTipText)
        Exit Sub
err_PicPANvalidation_MouseMove:
        msglog(Err.Description & Space(10) & "PicPANvalidation_MouseMove", False, True)
    End Sub

    Private Sub pst_Click()
        On Error GoTo pste_click_Err
        ' The text returned by ClipBoardText, called with this handler's name and two zeros,
        ' replaces the whole contents of txtinput.
        txtinput.Text = ClipBoardText("pst_Click", 0, 0)
        Exit Sub
pste_click_Err:
        msglog(Err.Description & Space(10) & "pst_Click", False, True)
        Exit Sub
    End Sub
End Class
