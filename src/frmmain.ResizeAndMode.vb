' Lays out the main form whenever it is resized and switches its data-entry mode. The resize
' handler sizes the form to fill the MDIItax client area and calls ResizeWindow for the detail
' frames. It then places each helper picture, label and toolbar next to the control it belongs to,
' and draws the text-box border shapes. changemode validates the input and, outside full mode,
' hides the grid's first 20 rows and copies the form into the grid. It then runs processformula
' from the proper row and calls modechange.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class frmmain
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Help label declared with events; frmmain_Resize centres it above cmdProc.
    ''' </summary>
    Public WithEvents lblerrlinkhelp As System.Windows.Forms.Label

    ''' <summary>
    ''' Positions are converted to twips, offset and converted back, so every constant offset in
    ''' this handler is in twips.
    ''' </summary>
    Private Sub frmmain_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
        On Error GoTo errHandler
        ' Setting Width and Height below raises Resize again, so this static flag and the RUNNING
        ' tag on fradetail turn the nested call into an immediate exit.
        Static IsResizing As Boolean

        If Frmmain_Loaded = False Then Exit Sub
        If IsInitializing = True Then Exit Sub
        If allowfrmmainresize = 0 Then Exit Sub 'Stop form resize
        If fradetail.Tag = "RUNNING" Then Exit Sub
        If IsResizing Then Exit Sub 'the form is being resized by code, exit
        IsResizing = True 'set the flag to indicate that we are running

        ' PixelsToTwipsX and then integer division by TwipsPerPixelX give back the primary
        ' screen's width in pixels, so X is compared with pixel widths such as 640 and 800.
        X = (PixelsToTwipsX(Screen.PrimaryScreen.Bounds.Width)) \ (TwipsPerPixelX)
        fradetail.Tag = "RUNNING"

        If GST_Software = 1 Then Me.fraGSTdetail.BringToFront()

        If Not WindowState = System.Windows.Forms.FormWindowState.Minimized Then
            ' The form fills the MDI client area less 4 pixels at each edge, unless it is
            ' minimized.
            Me.Top = 0
            Me.Left = 0
            Me.Width = MDIItax.ClientSize.Width - 4
            Me.Height = MDIItax.ClientSize.Height - 4
        End If

        If GST_Software = 1 Then
            ' Each frame is hidden while ResizeWindow runs and shown again afterwards.
            Me.fraGSTdetail.Visible = False
            ResizeWindow()
            Me.fraGSTdetail.Visible = True
        End If

        Me.fradetail.Visible = False
        ResizeWindow()
        Me.fradetail.Visible = True

        ' resolutionsetings is skipped when the screen is 640 pixels wide.
        If X <> 640 Then
            resolutionsetings("FrmMain", Me, False)
            resolutionsetings("frmmain", Me, True)
        End If

        Lines(0).X2 = TwipsToPixelsX(PixelsToTwipsX(frapanel.Width))

        fradetail.Tag = ""
        fradetail.Refresh()
        If GST_Software = 1 Then Me.fraGSTdetail.Refresh()
        ' At 800 pixels the panel is placed by screen height less its own height and 750 twips.
        ' Any other width uses the MDI client height further down.
        If X = 800 Then
            frapanel.Top = TwipsToPixelsY(PixelsToTwipsY(Screen.PrimaryScreen.Bounds.Height) - _
                                               PixelsToTwipsY(frapanel.Height) - 750)
        End If


        If X <> 640 Then
            ' The highlight shape is 25 twips left of and 10 twips above its label and 55 twips
            ' wider and 50 twips taller, so it frames the label. The XML shape uses the same
            ' offsets.
            ShReg.Left = TwipsToPixelsX(PixelsToTwipsX(lbl78reg.Left) - 25)
            ShReg.Top = TwipsToPixelsY(PixelsToTwipsY(lbl78reg.Top) - 10)
            ShReg.Width = TwipsToPixelsX(PixelsToTwipsX(lbl78reg.Width) + 55)
            ShReg.Height = TwipsToPixelsY(PixelsToTwipsY(lbl78reg.Height) + 50)
        End If

        ShXml.Left = TwipsToPixelsX(PixelsToTwipsX(lblxmlhelp.Left) - 25)
        ShXml.Top = TwipsToPixelsY(PixelsToTwipsY(lblxmlhelp.Top) - 10)
        ShXml.Width = TwipsToPixelsX(PixelsToTwipsX(lblxmlhelp.Width) + 55)
        ShXml.Height = TwipsToPixelsY(PixelsToTwipsY(lblxmlhelp.Height) + 50)

        PicDownloadUpdate.Left = TwipsToPixelsX(PixelsToTwipsX(Frame2.Left) + _
                                    PixelsToTwipsX(cmbArray.Item(0).Left) + _
                                    PixelsToTwipsX(cmbArray.Item(0).Width) - _
                                    PixelsToTwipsX(PicDownloadUpdate.Width) - 30)

        PicDownloadUpdate.Top = TwipsToPixelsY(PixelsToTwipsY(shpassessborder.Top) + 50)

        ' The label is centred over cmdProc, for example Left 1000, Width 1200 and label width 800
        ' give 1000 + 200 = 1200 twips, and it sits 300 twips above the button.
        lblerrlinkhelp.Left = TwipsToPixelsX(PixelsToTwipsX(cmdProc.Left) + _
                                  (PixelsToTwipsX(cmdProc.Width) - _
                                  PixelsToTwipsX(lblerrlinkhelp.Width)) / 2)

        lblerrlinkhelp.Top = TwipsToPixelsY(PixelsToTwipsY(cmdProc.Top) - 300)

        PicPANvalidation.Height = txtname.Item(6).Height
        PicPANvalidation.Top = txtname.Item(6).Top
        ' The picture is right-aligned inside txtname(6). When the PANNAME value read from grid
        ' cell (5,4) is blank it moves a further 35 twips left.
        PicPANvalidation.Left = TwipsToPixelsX( _
                                    PixelsToTwipsX(txtname.Item(6).Left) + _
                                    PixelsToTwipsX(txtname.Item(6).Width) - _
                                    PixelsToTwipsX(PicPANvalidation.Width))
        If Trim(getArgColVal("PANNAME", msfg1.TextMatrix(5, 4))) = "" Then PicPANvalidation.Left = TwipsToPixelsX(PixelsToTwipsX(PicPANvalidation.Left) - 35)

        PicPANvalidation.BringToFront()


        PicState.Left = TwipsToPixelsX(PixelsToTwipsX(txtname.Item(19).Left) + _
                                    PixelsToTwipsX(txtname.Item(19).Width) - _
                                    PixelsToTwipsX(PicState.Width) - 25)
        PicState.Height = txtname.Item(19).Height
        If GST_Software = 0 Then
            ' ay_First_part is compared with "2024" and "2050" as strings here and with numbers
            ' further down.
            If ay_First_part >= "2024" Then
                PicCmb.Item(0).Left = TwipsToPixelsX(PixelsToTwipsX(txtname.Item(22).Left) + _
                        PixelsToTwipsX(txtname.Item(22).Width) - _
                        PixelsToTwipsX(PicCmb.Item(0).Width) - 25)
                PicCmb.Item(0).Height = txtname.Item(22).Height
                If ay_First_part >= "2050" Then
                    PicCmb.Item(1).Left = TwipsToPixelsX(PixelsToTwipsX(txtname.Item(21).Left) + _
                            PixelsToTwipsX(txtname.Item(21).Width) - _
                            PixelsToTwipsX(PicCmb.Item(0).Width) - 25)
                    PicCmb.Item(1).Height = txtname.Item(21).Height
                End If
            End If
        End If


        ' For example, a 9000-twip client height and a 1500-twip panel give Top 7500 twips, so the
        ' panel sits on the bottom edge.
        If X <> 800 Then Me.frapanel.Top = TwipsToPixelsY(PixelsToTwipsY(MDIItax.ClientRectangle.Height) - PixelsToTwipsY(frapanel.Height))


        If GST_Software = 0 Then
            Me.Picasstyear1.Item(1).Left = TwipsToPixelsX(PixelsToTwipsX(lblchangestatus.Left) + _
                                        PixelsToTwipsX(lblchangestatus.Width) + 200)

        End If
        PicSeparateWindow(0).Top = txtname.Item(0).Top
        PicSeparateWindow(1).Top = txtname.Item(4).Top

        PicSeparateWindow(0).Left = TwipsToPixelsX(PixelsToTwipsX(txtname.Item(0).Left) + _
                                        PixelsToTwipsX(txtname.Item(0).Width) + 50)

        PicSeparateWindow(1).Left = TwipsToPixelsX(PixelsToTwipsX(txtname.Item(4).Left) + _
                                        PixelsToTwipsX(txtname.Item(4).Width) + 50)


        ' Toolbar 0 starts one and a quarter item widths after toolbar 4. If that overlaps toolbar
        ' 1's extent (item count times its first item's width), it moves 100 past it instead.
        ' Example: 10+40+10=60 against 0+3×24=72, so Left becomes 172.
        Toolbar.Item(0).Left = Toolbar.Item(4).Left + Toolbar.Item(4).Items(0).Width + Toolbar.Item(4).Items(0).Width / 4
        If Toolbar.Item(0).Left <= Toolbar.Item(1).Left + Toolbar.Item(1).Items.Count * Toolbar.Item(1).Items(0).Width Then Toolbar.Item(0).Left = Toolbar.Item(1).Left + Toolbar.Item(1).Items(0).Width * Toolbar.Item(1).Items.Count + 100

        'Textbox Border Position on resize

        Dim i As Integer
        ' The shape's border width in pixels times TwipsPerPixelX gives the border thickness in
        ' twips. Each box is moved up and left and grown by that amount.
        Dim txtBord As Integer = shpTxtBorder(0).BorderWidth * TwipsPerPixelX
        For i = 0 To txtname.Count - 1
            If txtname.Item(i).Parent.Name <> "fraGSTdetail" Then
                ' Index 2's border wraps txtfildate, but its visibility still follows txtname(2).
                If i = 2 Then 'Financial year
                    shpTxtBorder(i).SetBounds(TwipsToPixelsX(PixelsToTwipsX(txtfildate.Left) - txtBord), TwipsToPixelsY(PixelsToTwipsY(txtfildate.Top) - txtBord), TwipsToPixelsX(PixelsToTwipsX(txtfildate.Width) + txtBord), TwipsToPixelsY(PixelsToTwipsY(txtfildate.Height) + txtBord))
                    ' Visibility copies the result of the non-public Control.GetState with flag 2,
                    ' called by reflection on the matching text box.
                    shpTxtBorder(i).Visible = CBool(GetType(System.Windows.Forms.Control).GetMethod("GetState", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic).Invoke(txtname.Item(i), New Object() {2}))
                Else
                    shpTxtBorder(i).SetBounds(TwipsToPixelsX(PixelsToTwipsX(txtname.Item(i).Left) - txtBord), TwipsToPixelsY(PixelsToTwipsY(txtname.Item(i).Top) - txtBord), TwipsToPixelsX(PixelsToTwipsX(txtname.Item(i).Width) + txtBord), TwipsToPixelsY(PixelsToTwipsY(txtname.Item(i).Height) + txtBord))
                    shpTxtBorder(i).Visible = CBool(GetType(System.Windows.Forms.Control).GetMethod("GetState", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic).Invoke(txtname.Item(i), New Object() {2}))
                End If
            End If
        Next

        If GST_Software = 1 Then
            txtBord = ShpGSTTXTBorder(0).BorderWidth * TwipsPerPixelX
            ' GST borders are only drawn for text boxes from index 11 upward whose parent is
            ' fraGSTdetail. They use their own shape array and border width.
            For i = 11 To txtname.Count - 1
                If txtname.Item(i).Parent.Name = "fraGSTdetail" Then
                    ShpGSTTXTBorder(i).SetBounds(TwipsToPixelsX(PixelsToTwipsX(txtname.Item(i).Left) - txtBord), TwipsToPixelsY(PixelsToTwipsY(txtname.Item(i).Top) - txtBord), TwipsToPixelsX(PixelsToTwipsX(txtname.Item(i).Width) + txtBord), TwipsToPixelsY(PixelsToTwipsY(txtname.Item(i).Height) + txtBord))
                    ShpGSTTXTBorder(i).Visible = CBool(GetType(System.Windows.Forms.Control).GetMethod("GetState", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic).Invoke(txtname.Item(i), New Object() {2}))

                End If
            Next

            Me.lblchangestatus.Visible = False

            Label1.Item(15).Visible = False
            Label1.Item(20).Visible = True
            Label1.Item(28).Visible = True

            Label1.Item(20).Left = Label1.Item(11).Left
            Label1.Item(28).Left = TwipsToPixelsX(PixelsToTwipsX(Label1.Item(20).Left) + PixelsToTwipsX(Label1.Item(20).Width) + 200)
            Label1.Item(28).Width = TwipsToPixelsX(1730)

            Picasstyear1.Item(1).Left = TwipsToPixelsX(PixelsToTwipsX(Label1.Item(28).Left) + PixelsToTwipsX(Label1.Item(28).Width) + 450)

            ' In GST mode Label1(11) is relabelled and moved to Label1(15)'s place, which is
            ' hidden above. txtname(2) and its picture then follow 200 and 450 twips to its right.
            Label1.Item(11).Text = "Financial Year"
            Label1.Item(11).Left = Label1.Item(15).Left
            txtname.Item(2).Left = TwipsToPixelsX(PixelsToTwipsX(Label1.Item(11).Left) + PixelsToTwipsX(Label1.Item(11).Width) + 200)
            Picasstyear1.Item(0).Left = TwipsToPixelsX(PixelsToTwipsX(txtname.Item(2).Left) + PixelsToTwipsX(txtname.Item(2).Width) / 2 + 450)


            If ay_First_part >= 2018 Then
                Me.HideTurnoverInGST(False)
            End If

            Call hide_unhide_customer_goods_list()
        End If

        lbldemo.Left = Label1.Item(7).Left
        ' lbldemo is centred vertically between Label1(34) and Label1(5), for example tops of 1000
        ' and 2000 twips give 1500.
        lbldemo.Top = TwipsToPixelsY(PixelsToTwipsY(Label1.Item(34).Top) + (PixelsToTwipsY(Label1.Item(5).Top) - PixelsToTwipsY(Label1.Item(34).Top)) / 2)

        PicfreeOffer.BringToFront()
        Fraoffer.BringToFront()

        Fraoffer.Width = PicfreeOffer.Width
        Fraoffer.Height = PicfreeOffer.Height
        ' The offer frame takes the free-offer picture's size and sits one pixel below item 6 of
        ' toolbar 4.
        Fraoffer.Top = Toolbar.Item(4).Top + Toolbar.Item(4).Items(6).Height + 1



        lblunregcopy.Left = txtname.Item(17).Left
        lblunregcopy.Top = TwipsToPixelsY(PixelsToTwipsY(txtname.Item(17).Top) - 350)

        ' The flag is cleared only at the end, and the error handler also clears it and the
        ' RUNNING tag. If they stayed set, every later resize would exit at once.
        IsResizing = False 'clear the resize flag
        Exit Sub

errHandler:
        msglog(Err.Description & Space(10) & "frmmain_Resize", False, True)
        IsResizing = False
        fradetail.Tag = ""

    End Sub
    ''' <summary>
    ''' The width comes from CommonObj.setcontentwidth_fromDll using the grid's current cell font
    ''' name, size, bold and italic. On an error it is logged and the function returns 0, the
    ''' Integer default.
    ''' </summary>
    Public Function contentwidth(ByRef cellText As String, ByVal msfg1 As AxwingridCAERPV1.Axwingrid) As Integer
        On Error GoTo errHandler

        Return CommonObj.setcontentwidth_fromDll(cellText, msfg1.CellFontName, msfg1.CellFontSize, msfg1.CellFontBold, msfg1.CellFontItalic)
errHandler:
        msglog(Err.Description & Space(10) & "contentwidth_EH", False, True)
    End Function
    ''' <summary>
    ''' The call to cmdclose_Click_Event(False) comes first. If inputvalidations fails, nothing else
    ''' runs.
    ''' </summary>
    Public Sub changemode()
        On Error GoTo ErrHandler

        cmdclose_Click_Event(False)

        Dim ret As Boolean = True
        ret = inputvalidations()
        If ret = False Then
            Exit Sub
        End If
        ' Outside full mode, the first 20 grid rows are hidden and the form's fields are written
        ' into the grid before formulas are recalculated.
        If fullmode = False Then
            hidetoprows()
            formtogrid(Me, msfg1, -1, -1)
        End If

        ' processformula starts at row 20 when not in full mode and ay_First_part is 2015 or
        ' later. Otherwise it starts at row 20 if rowsel is above it, after checkforaddrow, or
        ' else at rowsel.
        If ay_First_part >= 2015 And fullmode = False Then
            ' Processformula_calledproc records which branch made the call and is set back to
            ' empty once the call returns normally.
            Processformula_calledproc = "changemode1"
            Call processformula(msfg1, 20, False, False, False, False, False, False, "", 0)
        Else
            If rowsel < 20 Then
                checkforaddrow(msfg1, 0)
                Processformula_calledproc = "changemode2"
                Call processformula(msfg1, 20, False, False, False, False, False, False, "", 0)
            Else
                Processformula_calledproc = "changemode3"
                Call processformula(msfg1, rowsel, False, False, False, False, False, False, "", 0)
            End If
        End If
        Processformula_calledproc = ""

        modechange()

        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "changemode", False, True)

    End Sub
    ''' <summary>
    ''' Row heights 0 to 19 become zero, which matches the rows that changemode skips by starting
    ''' processformula at row 20.
    ''' </summary>
    Private Sub hidetoprows()
        On Error GoTo ErrHandler
        Dim i As Short
        For i = 0 To 19
            msfg1.RowHeight(i) = 0
        Next i
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "hidetoprows", False, True)

    End Sub
End Class
