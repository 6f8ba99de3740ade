' Sets up this multi-purpose form when it is first shown, choosing what to display from the shared
' mode value impcon. Each pass clears the one-shot flag frmblankforms_loadcompleted, so the body
' runs again only after that flag is set back to a non-zero value. Most branches arrange tab order
' and focus, fill a grid from a database recordset, copy name or address parts out of frmmain's
' grid, or lay out a frame in twips and centre the form on the primary screen. Several branches
' return early when FormActivateDone is already 1, and every branch that falls through sets it to
' 1 at the end. When there is nothing to show, the form hides or closes itself with
' form_closed_in_code set. Any runtime error jumps to errHandler, which logs it, closes the
' recordset and undoes form_closed_in_code if a close was under way.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class frmblankforms
    Inherits System.Windows.Forms.Form

    Private Sub frmblankforms_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown
        ' Any runtime error skips the rest of the branch and jumps to errHandler, so
        ' FormActivateDone is not set to 1 on that path.
        On Error GoTo errHandler
        Dim rssearch1 As ADODB.Recordset
        Dim closingInCode As Boolean
        Dim DoorNo As String = ""
        Dim BuildingName As String = ""
        Dim vartrimstr As String
        Dim RoadName As String = ""
        Dim AreaName As String = ""
        Dim auto_arr(2) As String
        Dim FYear As String = ""
        Dim finyear As String = ""
        Dim i As Integer

        ' A zero flag means this pass has already run or the load did not finish, so nothing is
        ' redone.
        If frmblankforms_loadcompleted = 0 Then
            Exit Sub
        End If
        ' Cleared at once, so later Shown events do nothing until the flag is set to non-zero
        ' again.
        frmblankforms_loadcompleted = 0
        ' Mode 2 closes the form only when lstnew is empty and impc is Nothing; with an empty list
        ' and impc set, no branch matches and the method simply reaches FormActivateDone = 1.
        If lstnew.Items.Count = 0 And impcon = 2 Then
            If impc Is Nothing Then
                ' closingInCode is true only while Close runs, so the error handler knows it must
                ' reset form_closed_in_code to False if Close throws.
                closingInCode = True
                form_closed_in_code = True
                If Not Me.IsHandleCreated Then Me.Select()
                Me.Close()
                closingInCode = False
                Exit Sub
            End If
        ElseIf impcon = 9 Then
            ' Mode 9 orders tabbing as the two import buttons, then browse, then the folder path
            ' box, and focuses the first button.
            CmdPYImportAll(0).TabIndex = 1
            CmdPYImportAll(1).TabIndex = 2
            cmdbrowse.TabIndex = 3
            TxtPYFolderPath.TabIndex = 4
            CmdPYImportAll(0).Focus()
        ElseIf impcon = 10 Then
            ' Mode 10 overwrites txtpan only when the argument string has a non-empty PAN value,
            ' so any existing text stays when none is found.
            vartrimstr = ModProcessFormula.getArgColVal("PAN", argumentStr_ITRv)
            If vartrimstr <> "" Then
                txtpan.Text = vartrimstr
            End If
        ElseIf impcon = 11 Or impcon = 40 Or impcon = 50 Then
            ' Modes 11, 40 and 50 list saved logins so their passwords can be picked for deletion.
            rssearch1 = New ADODB.Recordset
            ' For GST the password column depends on the mode: 40 uses eway_password, 50 uses
            ' einvoice_password and 11 uses password_enc; otherwise static_mis is read. Rows with
            ' an empty or NULL password are left out. The cursor is forward-only and read-only, so
            ' the rows can be read in one pass only.
            If GST_Software = 1 Then

                If impcon = 40 Then
                    rssearch1.Open("select * from LoginDetails where eway_password<>'' and eway_password is not null order by Assessee_Name", ConStaticMIS, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
                ElseIf impcon = 50 Then
                    rssearch1.Open("select * from LoginDetails where einvoice_password<>'' and einvoice_password is not null order by Assessee_Name", ConStaticMIS, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
                Else
                    rssearch1.Open("select * from LoginDetails where password_enc<>'' and password_enc is not null order by Assessee_Name", ConStaticMIS, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
                End If
            Else
                rssearch1.Open("select * from static_mis where password_enc<>'' and password_enc is not null order by name", ConStaticMIS, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
            End If


            ' Checking both EOF and BOF treats only a recordset with at least one row as
            ' non-empty; an empty result goes to the hide-and-close path below.
            If Not rssearch1.EOF And Not rssearch1.BOF Then
                If GST_Software = 1 Then
                    If impcon = 40 Then
                        Me.Text = "Delete saved Password of e-Way bill website"
                        lblDeleteEfilingPassword(1).Text = "List of Registered users, whose login details are saved in software database, is given below. Tick the checkbox of respective GSTIN and then click 'Delete Password'."
                    ElseIf impcon = 50 Then
                        Me.Text = "Delete saved Password of GST e-Invoice website"
                        lblDeleteEfilingPassword(1).Text = "List of Registered users, whose login details are saved in software database, is given below. Tick the checkbox of respective GSTIN and then click 'Delete Password'."
                    Else
                        Me.Text = "Delete saved Password of GST website"
                        lblDeleteEfilingPassword(1).Text = "List of Taxpayers, whose login details are saved in software database, is given below. Tick the checkbox of respective GSTIN and then click 'Delete Password'. "
                    End If

                Else
                    Me.Text = "Delete e-Filing website login Passwords"
                    lblDeleteEfilingPassword(1).Text = "List of Assessees whose login passwords of e-filing website have been saved."

                End If


                ' Column 0 holds the checkbox icon, 1 the name, 2 the formatted ID, and 3 is later
                ' given width 0. Rows = 1 keeps only the header, so each AddItem puts a data row
                ' at index Rows - 1.
                msfgDeletePassword.Cols = 4
                msfgDeletePassword.Rows = 1
                If GST_Software = 1 Then
                    msfgDeletePassword.TextMatrix(0, 1) = "Legal name"
                    msfgDeletePassword.TextMatrix(0, 2) = "GSTIN"
                Else
                    msfgDeletePassword.TextMatrix(0, 1) = "Assessee name"
                    msfgDeletePassword.TextMatrix(0, 2) = "PAN"
                End If

                msfgDeletePassword.Col = 0
                ' Repainting stays off while rows are added and is switched back on once the grid
                ' is fully built.
                msfgDeletePassword.Redraw = False
                ' Makes cmdDeletePassword the form's default button, so pressing Enter triggers
                ' it.
                VB6.SetDefault(cmdDeletePassword, True)

                Do While Not rssearch1.EOF
                    msfgDeletePassword.AddItem("")
                    If GST_Software = 1 Then

                        ' A NULL name leaves the cell blank, while the ID cell below is always
                        ' written.
                        If Not IsDBNull(rssearch1.Fields("assessee_name").Value) Then
                            msfgDeletePassword.TextMatrix(msfgDeletePassword.Rows - 1, 1) = rssearch1.Fields("assessee_name").Value
                        End If

                        ' The GSTIN is split into 2, 10 and the remaining characters with spaces,
                        ' for example "27ABCDE1234F1Z5" becomes "27 ABCDE1234F 1Z5".
                        msfgDeletePassword.TextMatrix(msfgDeletePassword.Rows - 1, 2) = Mid(rssearch1.Fields("GSTIN").Value.ToString, 1, 2) & " " & Mid(rssearch1.Fields("GSTIN").Value.ToString, 3, 10) & " " & Mid(rssearch1.Fields("GSTIN").Value.ToString, 13)

                    Else
                        If Not IsDBNull(rssearch1.Fields("Name").Value) Then
                            msfgDeletePassword.TextMatrix(msfgDeletePassword.Rows - 1, 1) = rssearch1.Fields("Name").Value
                        End If

                        ' The PAN is split as 5, 4 and the rest, for example "ABCDE1234F" becomes
                        ' "ABCDE 1234 F".
                        msfgDeletePassword.TextMatrix(msfgDeletePassword.Rows - 1, 2) = Mid(rssearch1.Fields("PAN").Value.ToString, 1, 5) & " " & Mid(rssearch1.Fields("PAN").Value.ToString, 6, 4) & " " & Mid(rssearch1.Fields("PAN").Value.ToString, 10)
                    End If


                    ' Row must point at the new row before CellPicture is set, because the picture
                    ' goes to the current cell (column 0, chosen before the loop); each row starts
                    ' with the unticked check0 icon.
                    msfgDeletePassword.Row = msfgDeletePassword.Rows - 1
                    msfgDeletePassword.CellPicture = WingridCellPicture((curdir1 & "\Icons\check0.ico"), 0, 0, 0, 0)
                    msfgDeletePassword.CellPictureAlignment = wingridCAERPV1.FlexPictureAlignmentConstants.flexAlignCenterCenter

                    rssearch1.MoveNext()
                Loop
                msfgDeletePassword.ColWidth(0) = 500
                msfgDeletePassword.ColWidth(1) = 5200
                msfgDeletePassword.ColWidth(2) = 2100
                msfgDeletePassword.ColWidth(3) = 0


                msfgDeletePassword.RowHeight(-1) = 340
                ' Keeps the header row fixed above the data rows.
                msfgDeletePassword.FixedRows = 1
                cmdDeletePassword.Focus()
                cmdDeletePassword.Font = VB6.FontChangeBold(cmdDeletePassword.Font, True)

                msfgDeletePassword.Redraw = True
            Else

                ' No saved passwords: the form is hidden first, so only the message shows, and
                ' then it goes through the same close sequence as mode 2.
                Me.Visible = False
                Me.Select()

                If GST_Software = 1 Then
                    If impcon = 50 Then
                        ' The message depends on the mode, with one message for e-invoice, one for
                        ' other GST modes and one for non-GST.
                        MsgWelrezo("2565", "", "", "")
                    Else
                        MsgWelrezo("1790", "", "", "")
                    End If
                Else
                    MsgWelrezo("241", "", "", "")
                End If

                If rssearch1.State = 1 Then rssearch1.Close()
                rssearch1 = Nothing
                closingInCode = True
                form_closed_in_code = True
                If Not Me.IsHandleCreated Then Me.Select()
                Me.Close()
                closingInCode = False
                Exit Sub
            End If

            ' State 1 is adStateOpen, so the recordset is closed only if it is still open.
            If rssearch1.State = 1 Then rssearch1.Close()
            rssearch1 = Nothing


        ElseIf impcon = 12 Then

            cmdCustCareOk.Focus()
        ElseIf impcon = 13 Then
            ' Mode 13 orders the two buttons, the path box and browse, then shows the XML-to-TDS
            ' frame and focuses the first button.
            CmdXMLToTDS(0).TabIndex = 1
            CmdXMLToTDS(1).TabIndex = 2
            txtPathXMLToTDS.TabIndex = 3
            cmdbrowse_XMLToTDS.TabIndex = 4
            fraXMLToTDS.Visible = True
            CmdXMLToTDS(0).Focus()
        ElseIf impcon = 15 Or impcon = 35 Or impcon = 41 Or impcon = 43 Then
            ' Modes 15, 35, 41 and 43 share the PDF import layout: import, cancel, browse, then
            ' the folder path.
            CmdPdfImportAll.TabIndex = 1
            CmdPdfImportCancel.TabIndex = 2
            cmdbrowse.TabIndex = 3
            TxtPdfFolderPath.TabIndex = 4
            CmdPdfImportAll.Focus()
        ElseIf impcon = 17 Or impcon = 18 Or impcon = 19 Or impcon = 24 Or impcon = 42 Or impcon = 46 Then
            ' These login modes run loadCALogin only on the first completed pass; FormActivateDone
            ' = 1 means it has already run.
            If FormActivateDone = 1 Then Exit Sub
            loadCALogin()
        ElseIf impcon = 21 Then
            Me.Text = "Escalation of Query"
            ' Mode 21 loads Escalation.htm from the ref folder under curdir1 into the browser
            ' control.
            WbEscalation.Navigate(New Uri(curdir1 & "\ref\Escalation.htm"))
        ElseIf impcon = 22 Then
            If FormActivateDone = 1 Then Exit Sub
            ' isNamedit stays 1 only while the name and file-detail boxes are filled; it is reset
            ' below and in errHandler.
            isNamedit = 1
            If ay_First_part >= 2018 Then
                imgfiledet.Image = ImageFromFile(curdir1 & "/icons/cellHelp.ico")
                ToolTip1.SetToolTip(imgfiledet, "Click to know more")
            End If
            LbLHelpPan.Text = "Note: Name entered here will be taken to ITR."

            ImgClickhere.Visible = False
            lblNamePanDb.Visible = False

            ' The JSON image and its label are shown only for the INDIVIDUAL status and assessment
            ' years from 2021 onward.
            If UCase(Trim(select_status)) = "INDIVIDUAL" Then
                If ay_First_part >= 2021 Then
                    lblNamePanDb.Visible = True
                    ImgClickhere.Image = ImageFromFile(curdir1 & "\Icons\json.bmp")
                    ImgClickhere.Visible = True
                End If
            End If


            ' A "1" in row 3, column 24 means name parts are stored in columns 21 to 23.
            ' Non-individuals get them joined into the last box. For example, "", "" and "ABC Ltd"
            ' join to "  ABC Ltd"; the Replace turns this into " ABC Ltd", and Trim leaves "ABC
            ' Ltd".
            If frmmain.msfg1.TextMatrix(3, 24) = "1" Then
                If UCase(Trim(select_status)) = "INDIVIDUAL" Then
                    TxtMainName(0).Text = frmmain.msfg1.TextMatrix(3, 21)
                    TxtMainName(1).Text = frmmain.msfg1.TextMatrix(3, 22)
                    TxtMainName(2).Text = frmmain.msfg1.TextMatrix(3, 23)
                Else
                    TxtMainName(2).Text = Trim(Replace(Trim(frmmain.msfg1.TextMatrix(3, 21)) & Space(1) & Trim(frmmain.msfg1.TextMatrix(3, 22)) & Space(1) & Trim(frmmain.msfg1.TextMatrix(3, 23)), Space(2), Space(1)))
                End If
            End If

            ' For non-individuals only the last-name box is kept, and it is moved to where
            ' LblMainName(1) sits.
            If UCase(Trim(select_status)) <> "INDIVIDUAL" Then
                TxtMainName(0).Visible = False
                TxtMainName(1).Visible = False
                LblMainName(0).Visible = False
                LblMainName(1).Visible = False
                LblMainName(2).Visible = False
                TxtMainName(2).Top = LblMainName(1).Top
                TxtMainName(2).Left = LblMainName(1).Left
            End If

            ' The values shown at open time are recorded after all filling is done, including the
            ' join above.
            Old_Fname = TxtMainName(0).Text
            Old_Mname = TxtMainName(1).Text
            Old_Lname = TxtMainName(2).Text


            If ay_First_part >= 2018 Then
                ' For 2018 onward the three file-detail boxes take row 7, columns 5 to 7 of
                ' frmmain's grid, and lstsearch is hidden.
                txtfiledetails(0).Text = frmmain.msfg1.TextMatrix(7, 5)
                txtfiledetails(1).Text = frmmain.msfg1.TextMatrix(7, 6)
                txtfiledetails(2).Text = frmmain.msfg1.TextMatrix(7, 7)
                lstsearch.Visible = False
            End If

            isNamedit = 0

            ' When islocked is true every filled box becomes read-only, including the file-detail
            ' boxes for 2018 onward.
            If islocked = True Then

                TxtMainName(0).ReadOnly = True
                TxtMainName(1).ReadOnly = True
                TxtMainName(2).ReadOnly = True
                If ay_First_part >= 2018 Then
                    txtfiledetails(0).ReadOnly = True
                    txtfiledetails(1).ReadOnly = True
                    txtfiledetails(2).ReadOnly = True
                End If
            End If

            ' The message appears once, and the flag is then cleared so it does not repeat.
            If EditnameWindow = True Then
                MsgWelrezo("1401", "", "", "")
                EditnameWindow = False
            End If
        ElseIf impcon = 23 Then
            ' Mode 23 uses the stored address parts in columns 25 to 28 when row 3, column 29 is
            ' "1". Otherwise it splits the free-text address in frmmain.txtname(4), and if that is
            ' also empty the boxes are left as they are.
            If frmmain.msfg1.TextMatrix(3, 29) = "1" Then

                TxtMainName(3).Text = frmmain.msfg1.TextMatrix(3, 25)
                TxtMainName(4).Text = frmmain.msfg1.TextMatrix(3, 26)
                TxtMainName(5).Text = frmmain.msfg1.TextMatrix(3, 27)
                ' From 2024 there is no area part, so TxtMainName(6) is not filled, recorded or
                ' locked. For four-digit years the string and numeric comparisons give the same
                ' order.
                If ay_First_part < "2024" Then
                    TxtMainName(6).Text = frmmain.msfg1.TextMatrix(3, 28)
                End If

            ElseIf frmmain.txtname(4).Text <> "" Then

                If ay_First_part >= "2024" Then
                    ' The parts start as empty strings, so any part the split does not fill ends
                    ' as empty text after Trim.
                    Newusr_AddressSplit(frmmain.txtname(4).Text, DoorNo, BuildingName, RoadName, 1)
                Else
                    Newusr_AddressSplit_Upto2324(frmmain.txtname(4).Text, DoorNo, BuildingName, RoadName, AreaName, 1)
                End If

                TxtMainName(3).Text = Trim(DoorNo)
                TxtMainName(4).Text = Trim(BuildingName)
                TxtMainName(5).Text = Trim(RoadName)
                If ay_First_part < "2024" Then
                    TxtMainName(6).Text = Trim(AreaName)
                End If
            End If

            Old_DoorNo = TxtMainName(3).Text
            Old_Building = TxtMainName(4).Text
            Old_Road = TxtMainName(5).Text
            If ay_First_part < "2024" Then
                Old_Area = TxtMainName(6).Text
            End If

            If islocked = True Then

                TxtMainName(3).ReadOnly = True
                TxtMainName(4).ReadOnly = True
                TxtMainName(5).ReadOnly = True
                If ay_First_part < "2024" Then
                    TxtMainName(6).ReadOnly = True
                End If
            End If

            ' For FORM29C, FORM29B and FORM10BB, when the selected row of the visible XML error
            ' grid names AREALOCALITY or AREA in column 2, the tooltip text from column 37 is
            ' shown next to the area box.
            If ay_First_part >= "2050" Then
                If UCase(frmmain.FrmXML.Tag) = "FORM29C" Or UCase(frmmain.FrmXML.Tag) = "FORM29B" Or UCase(frmmain.FrmXML.Tag) = "FORM10BB" Then
                    If frmmain.msfgxmlerr.Rows > 0 And frmmain.msfgxmlerr.Visible = True Then
                        If UCase(frmmain.msfgxmlerr.TextMatrix(frmmain.msfgxmlerr.Row, 2)) = "AREALOCALITY" Or UCase(frmmain.msfgxmlerr.TextMatrix(frmmain.msfgxmlerr.Row, 2)) = "AREA" Then
                            frmmain.showXmltooltip(frmmain.msfgxmlerr.TextMatrix(frmmain.msfgxmlerr.Row, 37), pictooltip, lbltooltip, TxtMainName(6), Nothing, Nothing, Nothing, 1, VB6.PixelsToTwipsY(FraMainName(1).Top))
                        End If
                    End If
                End If
            End If
        ElseIf impcon = 25 Then


            If FormActivateDone = 1 Then Exit Sub
            ' Mode 25 builds the data-path frame, with one row per path: a label, a text box, an
            ' open icon and a change button.
            Me.Text = "Data-path"
            fraDataPath.Visible = True
            fraDataPath.BackColor = ColorTranslator.FromOle(15790320)

            If GST_Software = 1 Then
                txtpath(0).Text = GSTdata_folder_path
            Else
                txtpath(0).Text = data_folder_path
            End If

            txtpath(1).Text = GetBackUpFolderPath()
            txtpath(2).Text = ServiceTax_data_folder_path
            txtpath(3).Text = curdir1



            Dim ht As Integer
            Dim wd As Integer

            ' ht is the running top position in twips. Each shown row adds the box height of 500
            ' plus a gap of 300, so rows sit at about 800, 1600, 2400 and so on.
            ht = 800

            ' Every path box gets this same width: the frame width minus the width of the first
            ' label, in twips.
            wd = VB6.PixelsToTwipsX(fraDataPath.Width) - VB6.PixelsToTwipsX(lblDataPath(0).Width)

            ' The frame is widened by a change button's width plus 2440 twips, leaving room for
            ' the buttons placed to the right later.
            fraDataPath.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(fraDataPath.Width) + VB6.PixelsToTwipsX(cmdchangedatapath(0).Width) + 2440)

            ' Row 2 is hidden for GST, and for non-GST from assessment year 2018 onward.
            If GST_Software = 1 Then
                lblDataPath(2).Visible = False
                txtpath(2).Visible = False
                PcOpen(2).Visible = False

                lblDataPath(4).Text = "(Gst Files, e-Returns)"
            Else
                If ay_First_part > 2017 Then
                    lblDataPath(2).Visible = False
                    txtpath(2).Visible = False
                    PcOpen(2).Visible = False
                End If
                lblDataPath(4).Text = "(Tax Files, ITR-V, JSON/XML, Intimations)"
                lblDataPath(4).Width = 120
                SetlblHeight_Wordwrap(lblDataPath(4))
            End If

            ' When row 2 is hidden, i is bumped from 2 to 3 so that row takes no vertical space.
            ' With four boxes, rows 0, 1 and 3 then sit at 800, 1600 and 2400.
            For i = 0 To txtpath.Count - 1

                If i = 2 Then
                    If GST_Software = 1 Then
                        i = i + 1
                    Else
                        If ay_First_part > 2017 Then
                            i = i + 1
                        End If
                    End If
                End If

                lblDataPath(i).Left = VB6.TwipsToPixelsX(750)
                lblDataPath(i).Top = VB6.TwipsToPixelsY(ht)

                txtpath(i).Top = lblDataPath(i).Top
                txtpath(i).Left = lblDataPath(i).Left + lblDataPath(i).Width + VB6.TwipsToPixelsX(100)
                txtpath(i).Width = VB6.TwipsToPixelsX(wd)
                txtpath(i).Height = VB6.TwipsToPixelsY(500)
                txtpath(i).BackColor = Color.White

                ' Each open icon sits 350 twips to the right of its text box, on the same line.
                PcOpen(i).Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(txtpath(i).Left) + VB6.PixelsToTwipsX(txtpath(i).Width) + 350)
                PcOpen(i).Top = txtpath(i).Top
                ht = ht + VB6.PixelsToTwipsY(txtpath(i).Height) + 300

            Next

            ' The two extra rows are laid out only when txtDMpath is visible, and then the frame
            ' gets 2100 twips of bottom space instead of 1000.
            If txtDMpath.Visible Then

                lblDMpath.Top = VB6.TwipsToPixelsY(ht)
                lblDMpath.Left = VB6.TwipsToPixelsX(750)

                txtDMpath.Left = lblDMpath.Left + lblDMpath.Width + VB6.TwipsToPixelsX(100)
                txtDMpath.Top = lblDMpath.Top
                txtDMpath.Width = VB6.TwipsToPixelsX(wd)
                txtDMpath.Height = VB6.TwipsToPixelsY(500)
                txtDMpath.BackColor = Color.White

                pic_DmApp.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(txtDMpath.Left) + VB6.PixelsToTwipsX(txtDMpath.Width) + 350)
                pic_DmApp.Top = txtDMpath.Top
                pic_DmApp.Image = ImageFromFile(curdir1 & "\Icons\openPath.ico")


                ht = ht + VB6.PixelsToTwipsY(txtDMpath.Height) + 300

                lblDM_Datapath.Top = VB6.TwipsToPixelsY(ht)
                lblDM_Datapath.Left = VB6.TwipsToPixelsX(750)

                txtdmDatapath.Left = lblDM_Datapath.Left + lblDM_Datapath.Width + VB6.TwipsToPixelsX(100)
                txtdmDatapath.Top = lblDM_Datapath.Top
                txtdmDatapath.Width = VB6.TwipsToPixelsX(wd)
                txtdmDatapath.Height = VB6.TwipsToPixelsY(500)
                txtdmDatapath.BackColor = Color.White

                picDMdatapath.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(txtdmDatapath.Left) + VB6.PixelsToTwipsX(txtdmDatapath.Width) + 350)
                picDMdatapath.Top = txtdmDatapath.Top
                picDMdatapath.Image = ImageFromFile(curdir1 & "\Icons\openPath.ico")

                fraDataPath.Height = VB6.TwipsToPixelsY(ht + 2100)
            Else
                fraDataPath.Height = VB6.TwipsToPixelsY(ht + 1000)
            End If


            ' The frame is shifted 200 twips up and left, and the form is made 400 twips smaller
            ' than the frame in each direction.
            fraDataPath.Left = VB6.TwipsToPixelsX(-200)
            fraDataPath.Top = VB6.TwipsToPixelsY(-200)

            Me.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(fraDataPath.Width) - 400)
            Me.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(fraDataPath.Height) - 400)

            ' The form is centred with (screen size minus form size) / 2, worked out in twips and
            ' converted back to pixels.
            Me.Left = VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(Screen.PrimaryScreen.Bounds.Width) - VB6.PixelsToTwipsX(Me.Width)) / 2)
            Me.Top = VB6.TwipsToPixelsY((VB6.PixelsToTwipsY(Screen.PrimaryScreen.Bounds.Height) - VB6.PixelsToTwipsY(Me.Height)) / 2)

            ' The note label is placed 20 twips under the first label, at the same left edge.
            lblDataPath(4).Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(lblDataPath(0).Top) + VB6.PixelsToTwipsY(lblDataPath(0).Height) + 20)
            lblDataPath(4).Left = lblDataPath(0).Left

            ' Each change button takes its label's top and sits 350 twips right of its open icon.
            For i = cmdchangedatapath.LBound To cmdchangedatapath.UBound


                cmdchangedatapath(i).Top = lblDataPath(i).Top
                cmdchangedatapath(i).Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(PcOpen(i).Left) + VB6.PixelsToTwipsX(PcOpen(i).Width) + 350)
                cmdchangedatapath(i).AutoSize = True
                cmdchangedatapath(i).Visible = True
            Next


            ' The open icon is loaded into every PcOpen box, including hidden ones.
            For i = PcOpen.LBound To PcOpen.UBound
                LoadPictureToPicturebox(PcOpen(i), curdir1 & "\Icons\openPath.ico")
            Next
        ElseIf impcon = 27 Then
            ' Mode 27 sizes the form to the secondary-contact frame, centres it, sets the texts
            ' and fills the e-mail choices.
            Me.Text = "Secondary Contact details"
            fraSecInfo.Visible = True
            fraSecInfo.BringToFront()
            fraSecInfo.Left = 0
            fraSecInfo.Top = 0
            Me.Width = fraSecInfo.Width
            Me.Height = fraSecInfo.Height

            Me.Left = VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(Screen.PrimaryScreen.Bounds.Width) - VB6.PixelsToTwipsX(Me.Width)) / 2)
            Me.Top = VB6.TwipsToPixelsY((VB6.PixelsToTwipsY(Screen.PrimaryScreen.Bounds.Height) - VB6.PixelsToTwipsY(Me.Height)) / 2)

            ' The note is 700 twips narrower than the frame, and the checkbox is given the same
            ' width.
            lblNoteSec.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(fraSecInfo.Width) - 700)
            chkSecinfo.Width = lblNoteSec.Width


            lblNoteSec.Text = "Select an e-mail ID which will be automatically entered in 'Secondary Contact details' of 'New User registration' page of IT e-filing website. Please note that all e-mails from IT Department will be sent to both primary and secondary e-mails."

            lblSecEmail.Text = "CA e-mail ID"
            chkSecinfo.Text = "For every new user registration, use this e-mail ID and don't show this window again."
            LoadSecondary_EmailIds()

        ElseIf impcon = 29 Then

            If FormActivateDone = 1 Then Exit Sub
            ' Mode 29 stacks the merge button 300 twips below the path box, then sizes the frame
            ' to end 300 twips below the button.
            Me.Text = "MIS Merge"
            fraMISMerge.Visible = True
            fraMISMerge.BringToFront()
            fraMISMerge.Left = 0
            fraMISMerge.Top = 0

            cmdMerge.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(txtMISPath.Top) + VB6.PixelsToTwipsY(txtMISPath.Height) + 300)
            fraMISMerge.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(cmdMerge.Top) + VB6.PixelsToTwipsY(cmdMerge.Height) + 300)
            Me.Width = fraMISMerge.Width
            Me.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(fraMISMerge.Height) + 300)

            Me.Left = VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(Screen.PrimaryScreen.Bounds.Width) - VB6.PixelsToTwipsX(Me.Width)) / 2)
            Me.Top = VB6.TwipsToPixelsY((VB6.PixelsToTwipsY(Screen.PrimaryScreen.Bounds.Height) - VB6.PixelsToTwipsY(Me.Height)) / 2)

            Opt_ACCESS.Checked = True
            CMBAUTHENTICATION.Items.Add("SQL")
            CMBAUTHENTICATION.Items.Add("WINDOWS")
            CMBAUTHENTICATION.Text = "SQL"
            ' Slot 0 of auto_arr is never assigned, and Trim of Nothing gives "", so only
            ' non-blank database names from slots 1 and 2 are added.
            auto_arr(1) = MIS_SQLDbName
            auto_arr(2) = StaticMIS_SQLDbName

            For i = LBound(auto_arr) To UBound(auto_arr)
                If Trim(auto_arr(i)) <> "" Then
                    cmbdbname.Items.Add(Trim(auto_arr(i)))
                End If
            Next
        ElseIf impcon = 30 Then
            If FormActivateDone = 1 Then Exit Sub
            ' Modes 30, 31 and 39 hand setup to loader routines; 31 and 39 share one loader and
            ' differ only in its Boolean argument.
            LoadPasswordImport_LoadFrame()

        ElseIf impcon = 31 Then
            If FormActivateDone = 1 Then Exit Sub
            LoadMassXML_LoadFrame(False)
        ElseIf impcon = 39 Then
            If FormActivateDone = 1 Then Exit Sub
            LoadMassXML_LoadFrame(True)
        ElseIf impcon = 32 Then
            If FormActivateDone = 1 Then Exit Sub
            ' Modes 32 and 33 share loadGSTRegisterNlogin; only mode 32 changes the captions to
            ' register wording.
            Me.Text = "GST Register"
            lblGST.Text = "Register to GST website"
            LblGSTlogintxt.Text = "Do you want to register for "
            loadGSTRegisterNlogin()
        ElseIf impcon = 33 Then
            If FormActivateDone = 1 Then Exit Sub
            Me.Text = "GST Login"
            loadGSTRegisterNlogin()
        ElseIf impcon = 34 Then
            If FormActivateDone = 1 Then Exit Sub
            Me.Text = "User name"
            TxtGSTUsername.Focus()
            TxtGSTUsername.SelectionLength = 0
        ElseIf impcon = 36 Then

            ' Unlike the other guarded modes, mode 36 acts on every Shown. The first pass logs the
            ' call, sets FormActivateDone early and calls the status window with 2; later passes
            ' call it with 3.
            If FormActivateDone = 1 Then
                showGST_Upload_StatusWindow(3)
                Exit Sub
            Else
                GSTEreturnLog("", "", "showGST_Upload_StatusWindow(2)", "activate", "-")
                FormActivateDone = 1
                showGST_Upload_StatusWindow(2)
            End If

        ElseIf impcon = 37 Then

            If FormActivateDone = 1 Then Exit Sub
            Me.Text = "Show Desktop to Welrezo"
            lstShwDsktp.Focus()

        ElseIf impcon = 44 Or impcon = 45 Or impcon = 48 Or impcon = 51 Then

            If FormActivateDone = 1 Then Exit Sub
            ' Mode 44 imports sales; modes 45, 48 and 51 change the caption and label to
            ' purchases.
            Me.Text = "Import Sales data - Step 1"
            If impcon = 45 Or impcon = 48 Or impcon = 51 Then
                Me.Text = "Import Purchases data - Step 1"
                lbltally3.Text = "Purchase Register (Excel file)"
            End If
            fratallyXl.Visible = True
            fratallyXl.BringToFront()
            fratallyXl.Left = 0
            fratallyXl.Top = 0
            Me.Width = fratallyXl.Width
            Me.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(fratallyXl.Height) + 300)

            Me.Left = VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(Screen.PrimaryScreen.Bounds.Width) - VB6.PixelsToTwipsX(Me.Width)) / 2)
            Me.Top = VB6.TwipsToPixelsY((VB6.PixelsToTwipsY(Screen.PrimaryScreen.Bounds.Height) - VB6.PixelsToTwipsY(Me.Height)) / 2)

            imghelp.Image = ImageFromFile(curdir1 & "/icons/cellHelp.ico")

            txtmonth.Height = VB6.TwipsToPixelsY(300)
            txtxlpath.Height = VB6.TwipsToPixelsY(300)
            txtrw.Height = VB6.TwipsToPixelsY(300)

            ' Modes 48 and 51 drop the month row and shrink the frame by 600 twips. The row box
            ' takes the path box's old top before the path box moves up to the month slot; doing
            ' it the other way round would lose the old position.
            If impcon = 48 Or impcon = 51 Then

                txtmonth.Visible = False
                lbltally2.Visible = False
                fratallyXl.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(fratallyXl.Height) - 600)
                Me.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(fratallyXl.Height) + 300)
                txtrw.Top = txtxlpath.Top
                txtxlpath.Top = txtmonth.Top
                ' Labels are centred on their box: box top + box height / 2 - label height / 2.
                ' For example, a box at 1000 twips, 300 high, with a 200-high label puts the label
                ' at 1050.
                lbltally3.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(txtxlpath.Top) + VB6.PixelsToTwipsY(txtxlpath.Height) / 2 - VB6.PixelsToTwipsY(lbltally3.Height) / 2)
                imghelp.Top = lbltally3.Top
                cmdbrwse.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(txtxlpath.Top) + VB6.PixelsToTwipsY(txtxlpath.Height) / 2 - VB6.PixelsToTwipsY(cmdbrwse.Height) / 2)

                lbltally4.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(txtrw.Top) + VB6.PixelsToTwipsY(txtrw.Height) / 2 - VB6.PixelsToTwipsY(lbltally4.Height) / 2)

                cmdmapping.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(lbltally4.Top) + VB6.PixelsToTwipsY(lbltally4.Height) + 600)
                cmdcncl.Top = cmdmapping.Top
            Else

                ' The month box is filled with the current return-filing period only in the modes
                ' that keep the month row.
                txtmonth.Text = GST_CurRetFilingPeriod()

                lbltally2.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(txtmonth.Top) + VB6.PixelsToTwipsY(txtmonth.Height) / 2 - VB6.PixelsToTwipsY(lbltally2.Height) / 2)

                lbltally3.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(txtxlpath.Top) + VB6.PixelsToTwipsY(txtxlpath.Height) / 2 - VB6.PixelsToTwipsY(lbltally3.Height) / 2)

                lbltally4.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(txtrw.Top) + VB6.PixelsToTwipsY(txtrw.Height) / 2 - VB6.PixelsToTwipsY(lbltally4.Height) / 2)

            End If

            set_tallyimprtbtnpos()

            ' The row label and box are hidden in all of these import modes, even though they were
            ' positioned above.
            lbltally4.Visible = False
            txtrw.Visible = False

        End If

        ' Reached by every branch that does not return early, marking setup as done for the
        ' guarded modes.
        FormActivateDone = 1
        Exit Sub
errHandler:
        ' The error handler clears isNamedit, logs the message with this method's name, and closes
        ' rssearch1, which is Nothing outside modes 11, 40 and 50.
        isNamedit = 0
        msglog(Err.Description & Space(10) & "frmblankforms_Shown", False, True)
        close_recordsetcommon(rssearch1, 0, 0, False)
        ' form_closed_in_code is reset only when the error came from inside a close sequence.
        If closingInCode Then
            form_closed_in_code = False
        End If
    End Sub
End Class
