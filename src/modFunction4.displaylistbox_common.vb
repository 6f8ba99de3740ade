' Places a list box as a drop-down under the grid's current cell, or above it when there is too
' little room below, then widens it to fit its longest item and shows it with focus. Positions are
' converted to twips for the arithmetic, because the grid reports CellTop, CellLeft and CellWidth
' in twips, and converted back to pixels when assigned. When the list is named lstFBT and the form
' has a Fralstfbt frame, that frame, with its OK button and three border lines, is sized and
' placed flush under the list. ScreenTopOf supplies screen positions for the fit test on FRMFORMS.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility.VB6

Partial Module modFunction4
    Public Sub displaylistbox_common(ByRef msfg As AxwingridCAERPV1.Axwingrid, ByRef lst As ListBox, ByRef txtinput As TextBox, ByRef pictooltip As PictureBox, Optional ByRef avoid_txt_visible As Byte = 0, Optional ByRef frm As Object = Nothing)
        ' Any error is logged with this routine's name, and the list stays wherever it had been
        ' placed by then.
        On Error GoTo LocalErr
        Dim chktop As Object
        Dim tops As Integer
        Dim lsttop As Boolean

        ' While importall is non-zero, nothing is moved or shown.
        If importall <> 0 Then
            Exit Sub
        End If

        ' A hidden column or row, with a width or height of zero, gets no list.
        If msfg.ColWidth(msfg.Col) = 0 Or msfg.RowHeight(msfg.Row) = 0 Then
            Exit Sub
        End If


        If (UCase(msfg.FindForm.Name) = UCase("FRMFORMS")) = True Then
            ' On FRMFORMS the list opens only when the current column equals colsel.
            If colsel <> msfg.Col Then
                Exit Sub
            End If
        End If


        ' Default placement puts the list's top at the cell's bottom edge and its left edge on the
        ' cell's left edge, with the same width as the cell.
        lst.Top = TwipsToPixelsY(PixelsToTwipsY(msfg.Top) + msfg.CellTop + msfg.CellHeight)
        lst.Left = TwipsToPixelsX(PixelsToTwipsX(msfg.Left) + msfg.CellLeft)
        lst.Width = TwipsToPixelsX(msfg.CellWidth)

        If UCase(Trim(lst.Name)) = UCase("lstFBT") Then
            If is_object_available(frm) = True Then
                chktop = frm.Fralstfbt
                If is_object_available(chktop) = True Then
                    ' The frame height is the OK button height plus 80%, so a 20-pixel button
                    ' gives about 36 pixels. tops holds that height in twips so the fit tests
                    ' below leave room for the frame under the list, and it stays 0 when there is
                    ' no frame.
                    frm.Fralstfbt.Height = TwipsToPixelsY(PixelsToTwipsY(frm.cmbokbutton.Height) + PixelsToTwipsY(frm.cmbokbutton.Height) * 0.8)
                    tops = PixelsToTwipsY(frm.Fralstfbt.Height)
                End If
            End If
        End If

        If (UCase(msfg.FindForm.Name) = UCase("FRMFORMS")) = True Then
            ' On FRMFORMS, screen positions are compared: the list plus frame must end at least
            ' 250 twips above the form's bottom edge, or the list flips above the cell without
            ' being shrunk.
            If PixelsToTwipsY(ScreenTopOf(lst)) + PixelsToTwipsY(lst.Height) + tops > PixelsToTwipsY(ScreenTopOf(msfg.FindForm) + msfg.FindForm.Height) - 250 Then
                lsttop = True
                ' Above the cell, the list ends 25 twips above the cell's top edge, with room left
                ' for the frame.
                lst.Top = TwipsToPixelsY(PixelsToTwipsY(msfg.Top) + msfg.CellTop - PixelsToTwipsY(lst.Height) - tops - 25)
                lst.Left = TwipsToPixelsX(PixelsToTwipsX(msfg.Left) + msfg.CellLeft)
            End If
        Else
            ' On other forms, the bound is the grid's own bottom edge.
            If PixelsToTwipsY(lst.Top) + PixelsToTwipsY(lst.Height) + tops > PixelsToTwipsY(msfg.Top) + PixelsToTwipsY(msfg.Height) Then
                ' If the list and frame fit in the space above the cell, the list is flipped up
                ' unchanged.
                If PixelsToTwipsY(lst.Height) + tops <= msfg.CellTop Then
                    lsttop = True
                    lst.Top = TwipsToPixelsY(PixelsToTwipsY(msfg.Top) + msfg.CellTop - PixelsToTwipsY(lst.Height) - tops - 25)
                    lst.Left = TwipsToPixelsX(PixelsToTwipsX(msfg.Left) + msfg.CellLeft)
                Else
                    ' Otherwise the larger side wins. If the space above the cell is at least the
                    ' space below it, the list shrinks in 100-twip steps until it fits above. If
                    ' not, it stays below and shrinks until it ends at the grid's bottom.
                    If msfg.CellTop >= (PixelsToTwipsY(msfg.Height) - (msfg.CellTop + msfg.CellHeight)) Then
                        Do Until PixelsToTwipsY(lst.Height) + tops <= msfg.CellTop
                            lst.Height = TwipsToPixelsY(PixelsToTwipsY(lst.Height) - 100)
                        Loop
                        lsttop = True
                        lst.Top = TwipsToPixelsY(PixelsToTwipsY(msfg.Top) + msfg.CellTop - PixelsToTwipsY(lst.Height) - tops - 25)
                    Else
                        Do Until PixelsToTwipsY(lst.Height) + tops <= PixelsToTwipsY(msfg.Top) + PixelsToTwipsY(msfg.Height) - PixelsToTwipsY(lst.Top)
                            lst.Height = TwipsToPixelsY(PixelsToTwipsY(lst.Height) - 100)
                        Loop
                    End If
                End If
            End If
        End If

        ' An empty list is positioned but never shown.
        If lst.Items.Count > 0 Then
            If (UCase(msfg.FindForm.Name) = UCase("FRMFORMS")) = True Then
                ' On FRMFORMS, an editor that is visible and holds more than one line of text
                ' suppresses the list.
                If txtinput.Visible = True AndAlso getLineCount(txtinput) > 1 Then
                    Exit Sub
                End If
            End If
            ' The picture box takes the list's font so that txtsettings measures each item with
            ' the font the list draws it in.
            pictooltip.Font = FontChangeName(pictooltip.Font, lst.Font.Name)
            pictooltip.Font = FontChangeSize(pictooltip.Font, lst.Font.SizeInPoints)
            pictooltip.Font = FontChangeBold(pictooltip.Font, lst.Font.Bold)
            pictooltip.Font = FontChangeItalic(pictooltip.Font, lst.Font.Italic)
            pictooltip.Font = FontChangeName(pictooltip.Font, lst.Font.Name)

            Dim xx As Integer

            Dim fittoform As Integer
            fittoform = PixelsToTwipsX(lst.Width)
            ' fittoform ends as the larger of the list's current width and the widest item, both
            ' in twips.
            For xx = 0 To lst.Items.Count - 1
                If txtsettings(lst.Items.Item(xx).ToString, pictooltip, False, True) > fittoform Then
                    fittoform = txtsettings(lst.Items.Item(xx).ToString, pictooltip, False, True)
                End If
            Next
            If fittoform > PixelsToTwipsX(lst.Width) Then
                ' A list with more than nine items gets 350 twips of extra width, and a shorter
                ' one gets 100.
                If lst.Items.Count > 9 Then
                    fittoform = fittoform + 350
                Else
                    fittoform = fittoform + 100
                End If
                lst.Width = TwipsToPixelsX(fittoform)
                ' If the wider list passes the grid's right edge, it moves left by its excess over
                ' the cell width. For example, a 2400-twip list on a 1500-twip cell moves 900
                ' twips left, so its right edge meets the cell's right edge. If that passes the
                ' grid's left edge, the list is pinned there and clipped to the grid width.
                If (PixelsToTwipsX(lst.Left) + PixelsToTwipsX(lst.Width)) > PixelsToTwipsX(msfg.Left) + PixelsToTwipsX(msfg.Width) Then
                    lst.Left = TwipsToPixelsX(PixelsToTwipsX(lst.Left) - (PixelsToTwipsX(lst.Width) - msfg.CellWidth))
                    If PixelsToTwipsX(lst.Left) < PixelsToTwipsX(msfg.Left) Then
                        lst.Left = TwipsToPixelsX(PixelsToTwipsX(msfg.Left))
                        If PixelsToTwipsX(lst.Width) > PixelsToTwipsX(msfg.Width) Then
                            lst.Width = TwipsToPixelsX(PixelsToTwipsX(msfg.Width))
                        End If
                    End If
                End If
            End If

            ' A non-zero avoid_txt_visible keeps the editor hidden, except on FRMFORMS, where the
            ' editor is always shown.
            If avoid_txt_visible = 0 Or (UCase(msfg.FindForm.Name) = UCase("FRMFORMS")) = True Then
                txtinput.Visible = True
            End If
            lst.BringToFront()

            If UCase(Trim(lst.Name)) = UCase("lstFBT") Then
                If is_object_available(frm) = True Then
                    chktop = frm.Fralstfbt
                    If is_object_available(chktop) = True Then
                        lst.Visible = True
                        ' The frame matches the list's left edge and width, and the OK button is
                        ' centred inside it.
                        frm.Fralstfbt.Top = TwipsToPixelsY(PixelsToTwipsY(lst.Top) + PixelsToTwipsY(lst.Height))
                        frm.Fralstfbt.Left = TwipsToPixelsX(PixelsToTwipsX(lst.Left))
                        frm.Fralstfbt.Width = TwipsToPixelsX(PixelsToTwipsX(lst.Width))

                        frm.cmbokbutton.Top = TwipsToPixelsY(PixelsToTwipsY(frm.Fralstfbt.Height) / 2 - PixelsToTwipsY(frm.cmbokbutton.Height) / 2)
                        frm.cmbokbutton.Left = TwipsToPixelsX(PixelsToTwipsX(frm.Fralstfbt.Width) / 2 - PixelsToTwipsX(frm.cmbokbutton.Width) / 2)

                        ' The three lines draw the left, right and bottom borders, inset 20 twips
                        ' from the frame's right side and 10 twips from its bottom.
                        frm.Line_left.X1 = 0
                        frm.Line_left.X2 = 0
                        frm.Line_left.Y1 = 0
                        frm.Line_left.Y2 = TwipsToPixelsY(PixelsToTwipsY(frm.Fralstfbt.Height) - 10)

                        frm.Line_right.X1 = TwipsToPixelsX(PixelsToTwipsX(frm.Fralstfbt.Width) - 20)
                        frm.Line_right.X2 = TwipsToPixelsX(PixelsToTwipsX(frm.Fralstfbt.Width) - 20)
                        frm.Line_right.Y1 = 0
                        frm.Line_right.Y2 = TwipsToPixelsY(PixelsToTwipsY(frm.Fralstfbt.Height) - 10)

                        frm.Line_bottom.X1 = TwipsToPixelsX(PixelsToTwipsX(frm.Fralstfbt.Width) - 20)
                        frm.Line_bottom.X2 = 0
                        frm.Line_bottom.Y1 = TwipsToPixelsY(PixelsToTwipsY(frm.Fralstfbt.Height) - 10)
                        frm.Line_bottom.Y2 = TwipsToPixelsY(PixelsToTwipsY(frm.Fralstfbt.Height) - 10)

                        frm.Fralstfbt.BringToFront()
                        frm.Fralstfbt.Visible = True
                    End If
                End If
            End If
            lst.Visible = True
            ' The shared flag dontgolostfocus is set just before focus moves to the list.
            dontgolostfocus = True
            lst.Focus()
        End If
        Exit Sub
LocalErr:
        msglog(Err.Description & Space(10) & "displaylistbox_common", False, True)
    End Sub
    ''' <summary>
    ''' The screen Y of a control's top edge, in pixels. A form with no parent is already placed
    ''' on the screen; an MDI child or a control is placed within its parent.
    ''' </summary>
    Public Function ScreenTopOf(ByVal ctl As System.Windows.Forms.Control) As Integer
        If ctl.Parent Is Nothing Then Return ctl.Top
        Return ctl.Parent.PointToScreen(New System.Drawing.Point(0, ctl.Top)).Y
    End Function
End Module
