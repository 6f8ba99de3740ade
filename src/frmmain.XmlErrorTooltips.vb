' Builds and places a tooltip that shows one row's error or warning text from the msfgxmlerr grid
' next to an input control, and handles the link and buttons that open and close the error panel
' Fraerr. set_xml_err_tooltip reads the message and breaks it into pieces that fit the grid's
' width. It then hands the text to showXmltooltip, which fills lbltooltip, puts pictooltip below
' the control and sizes both. set_xml_err_tooltip then resizes them again and moves the box above
' the control. The tooltip controls, the Frame3 and fradetail offsets, xml_err_view and fbtflag
' are form state shared with other code, and each routine logs any runtime error to msglog under
' its own name.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports ADODB

Imports System.Math
Partial Friend Class frmmain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Grids and panels declared WithEvents so that Handles clauses on this form can receive their
    ''' events; msfgxmlerr is the grid whose header row names an ERROR or WARNING column.
    ''' </summary>
    Public WithEvents msfgWarning As AxwingridCAERPV1.Axwingrid
    Public WithEvents msfgxml As AxwingridCAERPV1.Axwingrid
    Public WithEvents FrmXML As System.Windows.Forms.Panel
    Public WithEvents msfgxmlerr As AxwingridCAERPV1.Axwingrid
    Public WithEvents Fraerr As System.Windows.Forms.Panel

    ''' <summary>
    ''' Only the first non-Nothing control among txtxmlerr, cmbxmlerr, lstxmlerr and chkxmlerr,
    ''' checked in that order, decides the alignment, width and position; if all are Nothing, the
    ''' text is still set but the box keeps its previous position.
    ''' </summary>
    Public Sub set_xml_err_tooltip(ByRef frm As Object, ByRef row As Integer, Optional ByVal txtxmlerr As System.Windows.Forms.TextBox = Nothing, Optional ByVal cmbxmlerr As Object = Nothing, Optional ByVal lstxmlerr As WinListBox = Nothing, Optional ByVal chkxmlerr As System.Windows.Forms.CheckBox = Nothing)
        On Error GoTo ErrHandler
        ' cnt is used twice: first as the grid column index, later as the number of text lines in
        ' the tooltip.
        Dim cnt As Double
        Dim wordlen As Integer
        Dim tooltip2 As String
        Dim tooltipline As String
        Dim ind As Integer
        Dim i As Integer
        Dim n As Integer
        Dim errmsg As String = ""
        Dim tooltip As String = ""

        ' Hides any tooltip left from an earlier call before a new one is built.
        If lbltooltip.Visible Then
            pictooltip.Visible = False
            lbltooltip.Visible = False
        End If

        Dim start As Integer = 0
        ' Scans header row 0 for the first column titled ERROR or WARNING, in any case; if there
        ' is none, errmsg stays empty and nothing is shown.
        For cnt = 0 To msfgxmlerr.Cols - 1
            If VB.UCase(msfgxmlerr.TextMatrix(0, cnt)) = "ERROR" Or VB.UCase(msfgxmlerr.TextMatrix(0, cnt)) = "WARNING" Then
                errmsg = Trim(msfgxmlerr.TextMatrix(row, cnt))
                Exit For
            End If
        Next


        If errmsg <> "" Then
            tooltip2 = errmsg

            ' Counts the spaces in the message; adding one afterwards gives the number of words n,
            ' so "a b c" gives two spaces and n = 3.
            While tooltip2 <> ""

                start = InStr(start + 1, errmsg, " ")
                If start <> 0 Then
                    tooltip2 = Mid(errmsg, start)
                    n = n + 1
                Else
                    tooltip2 = ""
                End If

            End While

            n = n + 1
            tooltip2 = ""
            ' Sets lbltooltip to Verdana 9.75 and copies that font onto pictooltip, because
            ' txtsettings measures text with pictooltip's font and the measurements must match
            ' what the label draws.
            lbltooltip.Font = VB6.FontChangeSize(lbltooltip.Font, 9.75!)
            lbltooltip.Font = VB6.FontChangeName(lbltooltip.Font, "Verdana")
            pictooltip.Font = VB6.FontChangeSize(pictooltip.Font, lbltooltip.Font.SizeInPoints)
            pictooltip.Font = VB6.FontChangeName(pictooltip.Font, lbltooltip.Font.Name)
            start = 0

            For i = 1 To n
                tooltipline = ""
                ' Takes the next word between position ind and the following space, or the end of
                ' the message; two spaces in a row give an empty word, which comes out as a single
                ' space.
                start = InStr(ind + 1, errmsg, Space(1))

                If start = 0 Then
                    start = Len(errmsg) + 1
                End If
                tooltip2 = Mid(errmsg, ind + 1, start - ind - 1)
                '16.03.2004
                wordlen = Len(tooltip2) + 1

                ' Shortens the word one character at a time until the prefix fits, then appends
                ' that prefix and a space and starts again on the rest; for example, if only four
                ' characters of "abcdef" fit, the output is "abcd ef ". A prefix of one character
                ' is always taken, so the loop always finishes.
                Do
                    wordlen = wordlen - 1
                    ' The available width, in twips, is the grid width minus the grid's left
                    ' position and the current cell's left offset.
                    If wordlen <= 1 OrElse txtsettings(Mid(tooltip2, 1, wordlen), pictooltip, False, True) < VB6.PixelsToTwipsX(msfgxmlerr.Width) - (VB6.PixelsToTwipsX(msfgxmlerr.Left) + msfgxmlerr.CellLeft) Then
                        tooltipline = tooltipline & Mid(tooltip2, 1, wordlen) & Space(1)
                        tooltip2 = Mid(tooltip2, wordlen + 1)
                        If Len(tooltip2) = 0 Then Exit Do
                        wordlen = Len(tooltip2) + 1
                    End If
                Loop

                ind = start
                tooltip = tooltip & tooltipline
            Next

            errmsg = tooltip

            showXmltooltip(errmsg, Me.pictooltip, Me.lbltooltip, txtxmlerr, cmbxmlerr, lstxmlerr, chkxmlerr)

            ' After showXmltooltip has auto-sized the label, AutoSize is turned off so the width
            ' and height set below stay as set.
            lbltooltip.AutoSize = False
            pictooltip.Font = VB6.FontChangeName(pictooltip.Font, lbltooltip.Font.Name)
            If txtxmlerr IsNot Nothing Then
                lbltooltip.TextAlign = textbox_to_label_alignment_convertion(txtxmlerr)
            ElseIf cmbxmlerr IsNot Nothing Then
                'Do Nothing
            ElseIf lstxmlerr IsNot Nothing Then
                'Do Nothing
            ElseIf chkxmlerr IsNot Nothing Then
                lbltooltip.TextAlign = chkxmlerr.CheckAlign
            End If

            pictooltip.Dock = System.Windows.Forms.DockStyle.None
            pictooltip.Font = VB6.FontChangeBold(pictooltip.Font, lbltooltip.Font.Bold)
            pictooltip.Font = VB6.FontChangeItalic(pictooltip.Font, lbltooltip.Font.Italic)

            ' If the text is wider than the space from the box's left edge to the form's right
            ' edge, less 100 twips, the label gets a fixed width and is made taller by a line
            ' count.
            If txtsettings(LTrim(lbltooltip.Text), pictooltip, False, True) > VB6.PixelsToTwipsX(Me.Width) - VB6.PixelsToTwipsX(pictooltip.Left) - 100 Then
                lbltooltip.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.Width) - VB6.PixelsToTwipsX(pictooltip.Left) - 400)
                pictooltip.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(lbltooltip.Width) + 50)
                ' Line count is the text width divided by the label width less 200 twips; for 9000
                ' twips of text and a 4200-twip label, 9000 / 4000 = 2.25, Round(2.75) = 3, plus
                ' one gives 4 times the single-line height.
                cnt = txtsettings(LTrim(lbltooltip.Text), pictooltip, False, True) / (VB6.PixelsToTwipsX(lbltooltip.Width) - 200)
                ' Math.Round rounds a midpoint to the even number, so an exact 2.0 becomes
                ' Round(2.5) = 2 and then 3.
                cnt = Round(cnt + 0.5) + 1
                lbltooltip.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(lbltooltip.Height) * cnt)
            Else
                ' If the text fits but the box still runs past the form edge, the label is set to
                ' the control's width plus the box's left position.
                If VB6.PixelsToTwipsX(pictooltip.Width) > VB6.PixelsToTwipsX(Me.Width) - VB6.PixelsToTwipsX(pictooltip.Left) - 100 Then
                    If txtxmlerr IsNot Nothing Then
                        lbltooltip.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(txtxmlerr.Width) + VB6.PixelsToTwipsX(pictooltip.Left))
                    ElseIf cmbxmlerr IsNot Nothing Then
                        lbltooltip.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(cmbxmlerr.Width) + VB6.PixelsToTwipsX(pictooltip.Left))
                    ElseIf lstxmlerr IsNot Nothing Then
                        lbltooltip.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(lstxmlerr.Width) + VB6.PixelsToTwipsX(pictooltip.Left))
                    ElseIf chkxmlerr IsNot Nothing Then
                        lbltooltip.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(chkxmlerr.Width) + VB6.PixelsToTwipsX(pictooltip.Left))
                    End If
                End If
            End If

            ' The box is kept 50 twips wider and taller than the label so that it shows as a
            ' border around the label.
            pictooltip.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(lbltooltip.Width) + 50)
            pictooltip.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(lbltooltip.Height) + 50)

            ' Moves the box so its bottom edge meets the control's top, adding the Frame3 and
            ' fradetail offsets; this replaces the position below the control set by
            ' showXmltooltip.
            If txtxmlerr IsNot Nothing Then
                pictooltip.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Frame3.Top) + VB6.PixelsToTwipsY(txtxmlerr.Top) - VB6.PixelsToTwipsY(pictooltip.Height) + VB6.PixelsToTwipsY(fradetail.Top))
            ElseIf cmbxmlerr IsNot Nothing Then
                pictooltip.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Frame3.Top) + VB6.PixelsToTwipsY(cmbxmlerr.Top) - VB6.PixelsToTwipsY(pictooltip.Height) + VB6.PixelsToTwipsY(fradetail.Top))
            ElseIf lstxmlerr IsNot Nothing Then
                pictooltip.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Frame3.Top) + VB6.PixelsToTwipsY(lstxmlerr.Top) - VB6.PixelsToTwipsY(pictooltip.Height) + VB6.PixelsToTwipsY(fradetail.Top))
            ElseIf chkxmlerr IsNot Nothing Then
                pictooltip.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Frame3.Top) + VB6.PixelsToTwipsY(chkxmlerr.Top) - VB6.PixelsToTwipsY(pictooltip.Height) + VB6.PixelsToTwipsY(fradetail.Top))
            End If
            pictooltip.BringToFront()
        End If
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "set_xml_err_tooltip", False, True)
    End Sub

    'added to handle activex control tooltip
    Public Sub showXmltooltip(ByVal tooltip As String, ByVal pictooltip As System.Windows.Forms.PictureBox, ByVal lbltooltip As System.Windows.Forms.Label, Optional ByVal txt As System.Windows.Forms.TextBox = Nothing, Optional ByVal cmbxmlerr As Object = Nothing, Optional ByVal lstxmlerr As WinListBox = Nothing, Optional ByVal chkxmlerr As System.Windows.Forms.CheckBox = Nothing, Optional ByRef OtherThanMainwindow As Byte = 0, Optional ByVal frametop As Integer = 0)
        On Error GoTo ErrHandler
        ' An empty tooltip changes nothing on screen.
        If VB.UCase(tooltip) <> "" Then
            '23.09.03 / to remove the '&' char / to display the correct message
            If InStr(1, tooltip, "&") > 0 Then
                ' A Label treats a single ampersand as a mnemonic prefix and hides it, so each one
                ' is doubled to show it as text.
                tooltip = Replace(tooltip, "&", "&&")
            End If

            ' The two leading spaces pad the text away from the box's left edge.
            lbltooltip.Text = Space(2) & tooltip
            If txt IsNot Nothing Then
                If OtherThanMainwindow <> 0 Then
                    ' frametop is added before the pixel conversion, so callers must pass it in
                    ' twips.
                    pictooltip.Top = VB6.TwipsToPixelsY(frametop + VB6.PixelsToTwipsY(txt.Top) + VB6.PixelsToTwipsY(txt.Height) + 10)
                Else
                    pictooltip.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(fradetail.Top) + VB6.PixelsToTwipsY(Frame3.Top) + VB6.PixelsToTwipsY(txt.Top) + VB6.PixelsToTwipsY(txt.Height) + 10)
                End If
                pictooltip.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(txt.Left))
            ElseIf cmbxmlerr IsNot Nothing Then
                ' Unlike the text box case, no frame offsets are added for these controls.
                pictooltip.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(cmbxmlerr.Top) + VB6.PixelsToTwipsY(cmbxmlerr.Height) + 10)
                pictooltip.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(cmbxmlerr.Left))
            ElseIf lstxmlerr IsNot Nothing Then
                pictooltip.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(lstxmlerr.Top) + VB6.PixelsToTwipsY(lstxmlerr.Height) + 10)
                pictooltip.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(lstxmlerr.Left))
            ElseIf chkxmlerr IsNot Nothing Then
                pictooltip.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(chkxmlerr.Top) + VB6.PixelsToTwipsY(chkxmlerr.Height) + 10)
                pictooltip.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(chkxmlerr.Left))
            End If
            ' AutoSize first makes the label fit the text, so its width and height can be
            ' measured; the box then gets 200 twips more width and 50 more height, and the label
            ' is stretched to fill the box.
            lbltooltip.AutoSize = True
            lbltooltip.Top = pictooltip.Top
            lbltooltip.Left = pictooltip.Left
            pictooltip.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(lbltooltip.Width) + 200)
            pictooltip.BackColor = lbltooltip.BackColor
            pictooltip.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(lbltooltip.Height) + 50)
            lbltooltip.Width = pictooltip.Width
            lbltooltip.Height = pictooltip.Height
            lbltooltip.Visible = True
            lbltooltip.BringToFront()
        End If

        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & " showXmltooltip ", False, True)
    End Sub

    Private Sub lblerrlist_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblerrlist.Click
        On Error GoTo ErrHandler
        ' Opens the error panel on top of the other controls and hides the link that opened it.
        Fraerr.Visible = True
        Fraerr.BringToFront()
        lblerrlist.Visible = False
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "lblerrlist_Click", False, True)
    End Sub
    Private Sub cmdErrorWindow_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdErrorWindow.Click
        ' The handler serves a control array, so the index of the clicked button picks the action.
        Dim Index As Integer = cmdErrorWindow.GetIndex(eventSender)
        On Error GoTo ErrHandler
        Dim processflag As Byte
        Select Case Index
            ' Back closes the panel and shows the error-list link again so the panel can be
            ' reopened.
            Case 0, 4
                'click back button
                Fraerr.Visible = False
                lblerrlist.Visible = True
                lblerrlist.BringToFront()
                pictooltip.Visible = False
                lbltooltip.Visible = False

                'clicked on changes
            Case 1

                Fraerr.Visible = False
                pictooltip.Visible = False
                lbltooltip.Visible = False
                '13.10.03 / changes / end of msfgxmlerr
                xml_err_view = 15 * (xml_err_view \ 15)

                'clicked on return button
            Case 2
                Fraerr.Visible = False
                FrmXML.Visible = True
                pictooltip.Visible = False
                lbltooltip.Visible = False

                '13.10.03 / returns / end of msfgxml/msfgwarning
                xml_err_view = 15 * (xml_err_view \ 15)

                ' The quotient picks the grid to return to: 0 is msfgxml and 1 is msfgWarning; any
                ' other value calls neither.
                If xml_err_view \ 15 = 0 Then
                    Me.cmdErrorWindow_backclick_event(msfgxml)
                ElseIf xml_err_view \ 15 = 1 Then
                    Me.cmdErrorWindow_backclick_event(msfgWarning)
                End If

                'clicked on oerror 2 bank
            Case 3
                Fraerr.Visible = False
                ' The tag of FrmXML decides which form's e-return routine runs; the text is
                ' trimmed and uppercased, so tag case and spacing do not matter.
                Dim VALUE As String = UCase(Trim(FrmXML.Tag))
                Select Case VALUE
                    Case "FORM3CD" 'form 3cd
                        processflag = 2
                        ' If ProcessBeforeToolBarClick returns False the handler leaves without
                        ' running the e-return; if it returns True, fbtflag is reset to 0 first.
                        If ProcessBeforeToolBarClick(processflag) = True Then fbtflag = 0 Else Exit Sub
                        mnuform3CDeR_Click(mnuform3CDeR, New System.EventArgs())
                    Case "FORM29B", "FORM29C"
                        processflag = 2
                        If ProcessBeforeToolBarClick(processflag) = True Then fbtflag = 0 Else Exit Sub
                        mnuform29bcereturn_Click(mnuform29bcereturn, New System.EventArgs())
                    Case "FORM10B"
                        processflag = 2
                        If ProcessBeforeToolBarClick(processflag) = True Then fbtflag = 0 Else Exit Sub
                        mnuform10beReturn_Click(mnuform10beReturn, New System.EventArgs())

                    Case "FORM10BB"
                        processflag = 2
                        If ProcessBeforeToolBarClick(processflag) = True Then fbtflag = 0 Else Exit Sub
                        mnuform10bbeReturn_Click(mnuform10bbeReturn, New System.EventArgs())
                    Case "FORM3CEB"
                        processflag = 2
                        If ProcessBeforeToolBarClick(processflag) = True Then fbtflag = 0 Else Exit Sub
                        mnuForm3CEB_eReturn()
                    Case "FORMBB"
                        processflag = 2
                        If ProcessBeforeToolBarClick(processflag) = True Then fbtflag = 0 Else Exit Sub
                        mnuformBA_ereturn("", 0)

                    Case Else
                        ' Any other tag raises the toolbar's ERETURN button as if it had been
                        ' clicked.
                        Toolbar1_ButtonClick(Toolbar(1).Items(toolbar_index(Toolbar(1), "ERETURN")), False, False)
                        '18.04.06 - release 11.3
                End Select
        End Select
        Exit Sub
ErrHandler:
        ' Errors are logged, and the click ends without opening a message box.
        msglog(Err.Description & Space(10) & "cmdErroWindow_Click", False, True)
    End Sub
End Class
