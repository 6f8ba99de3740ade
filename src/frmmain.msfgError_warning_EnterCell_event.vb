' When a cell of the grid passed as msfgError_warning is entered, shows that cell's text in a
' read-only bordered text box if the text looks too long for the cell. The method hides any
' tooltip still showing and leaves early for invalid rows, column cols-3 and text judged to fit.
' It then word-wraps the text against the space right of the cell and hands it to showtooltip with
' pictooltip and lbltooltip. Those two controls are resized against FrmXML's width, hidden, and
' their text, size and position are copied into TxtTooltip, the only one left visible.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class frmmain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The grid arrives as a late-bound Object, so every member used on it is resolved at run time
    ''' under Option Strict Off.
    ''' </summary>
    Private Sub msfgError_warning_EnterCell_event(ByRef msfgError_warning As Object)
        On Error GoTo L0
        Dim ltexthgt As Integer ' newly added for new grid added for textbox
        Dim lsptext As String
        Dim ix As Integer
        Dim lstr As String
        Dim lopr As Integer
        Dim i As Integer
        Dim lgsttotal As Double
        Dim letxtdata As String
        Dim lstext As String = ""
        Dim lgcell As Integer
        Dim lcwidth As Integer
        Dim illoop As Integer
        Dim lrefcol As Byte
        Dim retval As Boolean
        Dim lctrl_format As String
        Dim lphysical As Integer
        Dim lbltooltip_new As Integer
        Dim ls_text As String
        Dim ltooltip_multiplier As Double
        Dim lreplace As String 'manage "&" during display tooltip.

        ' The grid's current Redraw state is saved before anything changes, so both the normal
        ' exit and the error handler can put it back.
        retval = msfgError_warning.Redraw

        If TxtTooltip.Visible = True Then
            TxtTooltip.Visible = False
        End If

        'suppress tooltip for any invalid cell
        If msfgError_warning.row > (msfgError_warning.rows - 1) Or msfgError_warning.row < 1 Then
            Exit Sub
        End If

        'To remove tooltip if any other cell got the focus
        If lbltooltip.Visible = True Then
            pictooltip.Visible = False
            lbltooltip.Visible = False
        End If

        If lblgtooltip.Visible = True Then
            lblgtooltip.Visible = False
        End If

        If msfgError_warning.col = msfgError_warning.cols - 3 Then Exit Sub

        ' Fit test: the cell width per character must reach 70 when the text has spaces, or 120
        ' when it has none. For example, width 2400 over 30 characters gives 80: spaced text exits
        ' here, while a single 30-character word goes on to the tooltip.
        lrefcol = 70

        If InStr(Trim(msfgError_warning.Text), " ") = 0 Then
            lrefcol = 120
        End If
        lcwidth = Len(msfgError_warning.get_TextMatrix(msfgError_warning.row, msfgError_warning.col)) 'c width of prod nm
        lgcell = msfgError_warning.CellWidth
        If lgcell > 0 And lcwidth > 0 Then
            If lgcell / lcwidth >= lrefcol Then
                Exit Sub
            End If
        End If
        ' From here on every path ends at the restore below or at L0, so redraw is never left
        ' switched off.
        msfgError_warning.Redraw = False
        ' lrefcol is reused to hold the index of column cols-4, which never gets a tooltip.
        lrefcol = msfgError_warning.cols - 4
        ltexthgt = 0
        If msfgError_warning.col <> lrefcol And msfgError_warning.row <> 0 Then 'to prevent execution when mouse is on col and header row
            If msfgError_warning.get_rowheight(msfgError_warning.row) > 0 Then
                If msfgError_warning.get_ColWidth(msfgError_warning.col) <> 0 Then
                    lsptext = Trim(msfgError_warning.Text)
                Else
                    lsptext = Trim(msfgError_warning.get_TextMatrix(msfgError_warning.row, msfgError_warning.cols - 3))
                End If
                If lsptext <> "" Then
                    lstr = lsptext
                    ' Each space found adds one to lopr, and the +1 after the loop turns that into
                    ' a piece count. "ab cd ef" has spaces at 3 and 6, giving 3 pieces. Two spaces
                    ' in a row give an empty piece.
                    While lstr <> ""
                        ltexthgt = InStr((ltexthgt + 1), lsptext, " ")
                        If ltexthgt <> 0 Then
                            lstr = Mid(lsptext, ltexthgt)
                            lopr = lopr + 1
                        Else
                            lstr = ""
                        End If
                    End While
                    lopr = lopr + 1
                    lstr = ""
                    lbltooltip.Font = VB6.FontChangeSize(lbltooltip.Font, 9.75)
                    lbltooltip.Font = VB6.FontChangeName(lbltooltip.Font, "Verdana")
                    pictooltip.Font = VB6.FontChangeSize(pictooltip.Font, lbltooltip.Font.SizeInPoints)
                    pictooltip.Font = VB6.FontChangeName(pictooltip.Font, lbltooltip.Font.Name)
                    ltexthgt = 0
                    ' i holds the position of the previous space, starting at the Integer default
                    ' of zero. Each pass takes the text between i+1 and the next space, or the end
                    ' of the string.
                    For ix = 1 To lopr
                        letxtdata = ""
                        ltexthgt = InStr((i + 1), lsptext, Space(1))
                        If ltexthgt = 0 Then
                            ltexthgt = Len(lsptext) + 1
                        End If
                        lstr = Mid(lsptext, i + 1, ltexthgt - i - 1)
                        ' Starting one past the length means the first decrement tests the whole
                        ' piece. An empty piece drops to 0 and adds just a space.
                        lgcell = Len(lstr) + 1
                        ' Shrinks the prefix one character at a time until it fits between the
                        ' cell's left edge and the grid's right edge, or is one character where
                        ' not even that fits. Fitting pieces are appended with a trailing space,
                        ' so an over-long word is split across lines.
                        While True
                            lgcell = lgcell - 1
                            If lgcell <= 1 OrElse ((txtsettings(Mid(lstr, 1, lgcell), pictooltip, False, True)) < (VB6.PixelsToTwipsX(msfgError_warning.Width) - msfgError_warning.CellLeft)) Then
                                letxtdata = letxtdata & Mid(lstr, 1, lgcell) & Space(1)
                                lstr = Mid(lstr, lgcell + 1)
                                If Len(lstr) = 0 Then
                                    Exit While
                                End If
                                lgcell = Len(lstr) + 1
                            End If
                        End While
                        ' The next piece starts after this space.
                        i = ltexthgt
                        lstext = lstext & letxtdata
                    Next        'get line by line data from msfgError_warning control corrosponding to given row and col.
                    ' Every piece ends with a space, so the wrapped text has a trailing space. The
                    ' LTrim used below removes only leading blanks.
                    lsptext = lstext
                    showtooltip(msfgError_warning, lsptext, pictooltip, lbltooltip, True)

                    lbltooltip.AutoSize = False

                    ' Moves the picture box down by FrmXML's top, going through twips both ways.
                    pictooltip.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(pictooltip.Top) + VB6.PixelsToTwipsY(FrmXML.Top))

                    pictooltip.Font = VB6.FontChangeName(pictooltip.Font, lbltooltip.Font.Name)
                    pictooltip.Dock = System.Windows.Forms.DockStyle.None
                    pictooltip.Font = VB6.FontChangeBold(pictooltip.Font, lbltooltip.Font.Bold)
                    pictooltip.Font = VB6.FontChangeItalic(pictooltip.Font, lbltooltip.Font.Italic)

                    lbltooltip_new = txtsettings(LTrim(lsptext), pictooltip, False, True) 'getting image length in twips for linear tooltip from text in cell.
                    ' Text as wide as msfg1 or wider starts at the far left.
                    If lbltooltip_new >= VB6.PixelsToTwipsX(msfg1.Width) Then
                        pictooltip.Left = 0
                    End If
                    ' Text wider than the room from pictooltip.Left to FrmXML's right edge gets a
                    ' label clamped to that room less 100 twips. The box is 50 twips larger, and
                    ' the height grows by a line multiplier.
                    If lbltooltip_new > VB6.PixelsToTwipsX(Me.FrmXML.Width) - VB6.PixelsToTwipsX(pictooltip.Left) Then
                        lbltooltip.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(FrmXML.Width) - VB6.PixelsToTwipsX(pictooltip.Left) - 100)
                        pictooltip.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(lbltooltip.Width) + 50)
                        ' The multiplier is the text width over the label width less 200 twips. It
                        ' is rounded by its first decimal digit: 2.7 becomes Round(2.7)=3, while
                        ' 2.3 becomes Round(2.8)+1=4.
                        ltooltip_multiplier = lbltooltip_new / (VB6.PixelsToTwipsX(lbltooltip.Width) - 200)
                        If CDbl(Mid(ltooltip_multiplier, InStr(1, CStr(ltooltip_multiplier), ".") + 1, 1)) >= 5 Then
                            ltooltip_multiplier = Math.Round(ltooltip_multiplier)
                        Else
                            ltooltip_multiplier = Math.Round(ltooltip_multiplier + 0.5) + 1
                        End If
                        lbltooltip.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(lbltooltip.Height) * ltooltip_multiplier)
                        pictooltip.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(lbltooltip.Height) + 50)
                    Else

                        ' Text that fits still has its box clamped if the box itself overhangs
                        ' FrmXML.
                        If VB6.PixelsToTwipsX(pictooltip.Width) > VB6.PixelsToTwipsX(Me.FrmXML.Width) - VB6.PixelsToTwipsX(pictooltip.Left) Then
                            lbltooltip.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(FrmXML.Width) - VB6.PixelsToTwipsX(pictooltip.Left))
                            pictooltip.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(lbltooltip.Width) + 50)
                        End If
                    End If

                    ' Both controls stay hidden. Only their text, size, position and font are
                    ' carried into TxtTooltip.
                    pictooltip.Visible = False
                    lbltooltip.Visible = False

                    ' Added on 7th Aug 2008
                    If InStr(1, lbltooltip.Text, "&") > 0 Then
                        lreplace = Replace(lbltooltip.Text, "&&", "&")
                        TxtTooltip.Text = lreplace
                    Else
                        TxtTooltip.Text = lbltooltip.Text
                    End If
                    ' new txt pos will be in middle n down of msfgError_warning cell


                    TxtTooltip.Width = pictooltip.Width
                    TxtTooltip.Height = pictooltip.Height

                    ' The text box sits 300 twips above the picture box's top, at the same left
                    ' edge.
                    TxtTooltip.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(pictooltip.Top) - 300)
                    TxtTooltip.Left = (pictooltip.Left)
                    TxtTooltip.Font = VB6.FontChangeName(TxtTooltip.Font, pictooltip.Font.Name)
                    TxtTooltip.Font = VB6.FontChangeSize(TxtTooltip.Font, 10)
                    TxtTooltip.TextAlign = label_to_textbox_alignment_convertion(lbltooltip)
                    TxtTooltip.Font = VB6.FontChangeBold(TxtTooltip.Font, pictooltip.Font.Bold)
                    TxtTooltip.Font = VB6.FontChangeItalic(TxtTooltip.Font, pictooltip.Font.Italic)
                    TxtTooltip.ReadOnly = True
                    TxtTooltip.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
                    TxtTooltip.Visible = True
                    TxtTooltip.BringToFront()

                End If
            End If
        End If
        msfgError_warning.Redraw = retval
        Exit Sub

' Any run-time error lands here. Redraw is restored first, then the message is logged with the
' method name.
L0:
        msfgError_warning.Redraw = retval
        Call msglog(Err.Description & Space(10) & "msfgError_warning_EnterCell", False, True)

    End Sub

End Class
