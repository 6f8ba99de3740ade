' The modechange method switches the form between two layouts, chosen by the shared flag fullmode.
' When fullmode is true, it hides the grid msfg1 and shows the entry frames. Otherwise it first
' checks that the name and filing date are filled in, then shows the grid, places it and
' recomputes its formulas. Each branch also resets the window caption, menu items, hot label and
' toolbar button to suit the new layout, and sets fullmode for a moment around helper calls. At
' the end the flag is inverted, the undo history is cleared and printflag is set.
Partial Class frmmain
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Any error jumps to ErrorHandler, which logs the message with this method's name and still
	''' sets printflag.
	''' </summary>
	Sub modechange()
        On Error GoTo ErrorHandler
        makeinvisible()

        ' When fullmode is true the grid is showing; this branch returns to the frames, and the
        ' inversion near the end leaves fullmode False.
        If fullmode Then
            checkforaddrow(msfg1, 0)
            removeblankrow(msfg1, False, False, 0, False)

            txtdummy.Visible = False
            pictooltip.Visible = False
            lbltooltip.Visible = False


            Frame2.Visible = True
            Frame3.Visible = True
            picNext(0).Visible = True
            fradetail.Visible = True
            frastatusdetails.Visible = True

            ' A non-empty ReadOnlyFile names the caption. Otherwise the caption uses the text
            ' after the last backslash in curfile, e.g. "C:\data\a.itx" gives "a.itx - Tax
            ' Computation - Home Page". With no backslash, InStrRev returns 0 and the whole of
            ' curfile is used.
            If ReadOnlyFile = "" Then

                If Trim(curfile) = "" Then
                    If GST_Software = 1 Then
                        MDIItax.Text = "Welrezo GST - Home Page"
                    Else
                        MDIItax.Text = "Welrezo - Tax Computation - Home Page"
                    End If
                Else
                    If GST_Software = 1 Then
                        MDIItax.Text = Mid(curfile, InStrRev(curfile, "\", Len(curfile)) + 1) & " - GST - Home Page"
                    Else
                        MDIItax.Text = Mid(curfile, InStrRev(curfile, "\", Len(curfile)) + 1) & " - Tax Computation - Home Page"
                    End If
                End If
            Else
                If GST_Software = 1 Then
                    MDIItax.Text = ReadOnlyFile & " - GST - Home Page"
                Else
                    MDIItax.Text = ReadOnlyFile & " - Tax Computation - Home Page"
                End If
            End If

            MDIItax.mnusubviews(menu_index(MDIItax.mnusubviews, "COMP")).Enabled = True
            MDIItax.mnusubviews(menu_index(MDIItax.mnusubviews, "ASSESSEE")).Enabled = False

            lblhot(6).Text = "Compute"
            Toolbar(3).Items(0).Image = ImageFromFile(curdir1 & "\Icons\compute.ico")
            Toolbar(3).Items(0).ToolTipText = "Income Tax [F5]"
            MDIItax.mnuToolsOthers(menu_index(MDIItax.mnuToolsOthers, "COLORSET")).Enabled = False
            MDIItax.mnusubtools(menu_index(MDIItax.mnusubtools, "FIND_TEXT")).Enabled = False
            ' Errors from setting focus are ignored.
            On Error Resume Next
            txtname(0).Focus()
            txtname(0).SelectionLength = 0
            On Error GoTo 0
            msfg1.Visible = False
            Me.Refresh()
            ' fullmode is cleared only for the panelvisible call, then restored so that the final
            ' inversion yields False.
            fullmode = False

            panelvisible(MDIItax.mnusubviews(menu_index(MDIItax.mnusubviews, "SHORTC")).Checked)
            fullmode = True
            ' rowsel is reset to 20 in both branches, the same row later passed to nextinputbox
            ' and processformula.
            rowsel = 20
            Toolbar(1).Items(toolbar_index(Toolbar(1), "HOME")).Enabled = False

        Else
            ' Each failed check below exits before any control or flag changes, so the form stays
            ' in its current layout.
            CanGiveFormulaMsg()

            If Trim(txtname(0).Text) = "" Then
                MsgWelrezo("1027", "", "", "")
                txtname(0).Focus()
                Exit Sub
            End If

            If Trim(txtfildate.Text) = "" Then
                MsgWelrezo("584", "", "", "")
                txtfildate.Focus()
                txtfildate.SelectionLength = 0
                Exit Sub
            End If
            If popupmsg() Then Exit Sub

            msfg1.Visible = True

            picNext(0).BackgroundImageLayout = ImageLayout.None
            picNext(0).BackgroundImage = ImageFromFile(curdir1 & "\Icons\change.ico")
            If GST_Software = 1 Then
                picNext(1).BackgroundImageLayout = ImageLayout.None
                picNext(1).BackgroundImage = ImageFromFile(curdir1 & "\Icons\change.ico")
            End If
            Frame2.Visible = False
            Frame3.Visible = False
            picNext(0).Visible = False
            frastatusdetails.Visible = False


            ' Sizes are worked in twips. The grid top is the toolbar bottom plus 30 twips; e.g. at
            ' 15 twips per pixel, a toolbar at 0 with height 30 px gives 450 + 30 = 480 twips,
            ' which is 32 px. The height reaches the bottom of frapanel plus 20 twips.
            msfg1.Top = CInt(Microsoft.VisualBasic.Compatibility.VB6.TwipsToPixelsY(Microsoft.VisualBasic.Compatibility.VB6.PixelsToTwipsY(Toolbar(1).Top) + Microsoft.VisualBasic.Compatibility.VB6.PixelsToTwipsY(Toolbar(1).Height) + 30))
            msfg1.Height = CInt(Microsoft.VisualBasic.Compatibility.VB6.TwipsToPixelsY(Microsoft.VisualBasic.Compatibility.VB6.PixelsToTwipsY(frapanel.Top) - Microsoft.VisualBasic.Compatibility.VB6.PixelsToTwipsY(msfg1.Top) + Microsoft.VisualBasic.Compatibility.VB6.PixelsToTwipsY(frapanel.Height) + 20))


            MDIItax.mnusubviews(menu_index(MDIItax.mnusubviews, "ASSESSEE")).Enabled = True
            MDIItax.mnusubviews(menu_index(MDIItax.mnusubviews, "COMP")).Enabled = False
            lblhot(6).Text = "Home"

            Toolbar(3).Items(0).Image = ImageFromFile(curdir1 & "\Icons\assinfo.ico")
            Toolbar(3).Items(0).ToolTipText = "Back [F5] "

            ' Cell (1,10) holds "#key$value|" pairs. The ITSHEET entry is appended, and
            ' setflags_forfile_edit called, only when it is not already TRUE, so repeated switches
            ' add no duplicates.
            If getArgColVal("ITSHEET", msfg1.get_TextMatrix(1, 10)) <> "TRUE" Then
                msfg1.set_TextMatrix(1, 10, msfg1.get_TextMatrix(1, 10) & "#ITSHEET$TRUE|")
                setflags_forfile_edit(False)
            End If

            MDIItax.mnuToolsOthers(menu_index(MDIItax.mnuToolsOthers, "COLORSET")).Enabled = True
            MDIItax.mnusubtools(menu_index(MDIItax.mnusubtools, "FIND_TEXT")).Enabled = True
            avoid_change_list = False
            If ReadOnlyFile = "" Then
                If Trim(curfile) = "" Then
                    ' GST captions show the F.Y. and txtname(12); other captions show the A.Y.,
                    ' lblchangestatus and txtname(0). In both, the name is passed to
                    ' NameWordWiseTrim with a limit of 30.
                    If GST_Software = 1 Then
                        MDIItax.Text = "Welrezo GST - " & Space(10) & "F.Y. : " & Trim(txtname(2).Text) & Space(5) & NameWordWiseTrim(Trim(txtname(12).Text), 30)
                    Else
                        MDIItax.Text = "Welrezo - Tax Computation - " & Space(10) & "A.Y. : " & Trim(txtname(2).Text) & Space(5) & lblchangestatus.Text & Space(20) & NameWordWiseTrim(Trim(txtname(0).Text), 30)
                    End If
                Else
                    If GST_Software = 1 Then
                        MDIItax.Text = Mid(curfile, InStrRev(curfile, "\", Len(curfile)) + 1) & " - GST - " & Space(10) & "F.Y. : " & Trim(txtname(2).Text) & Space(20) & NameWordWiseTrim(Trim(txtname(12).Text), 30)
                    Else
                        MDIItax.Text = Mid(curfile, InStrRev(curfile, "\", Len(curfile)) + 1) & " - Tax Computation - " & Space(10) & "A.Y. : " & Trim(txtname(2).Text) & Space(5) & lblchangestatus.Text & Space(20) & NameWordWiseTrim(Trim(txtname(0).Text), 30)
                    End If
                End If
            Else
                If GST_Software = 1 Then
                    MDIItax.Text = ReadOnlyFile & " - GST - " & Space(10) & "F.Y. : " & Trim(txtname(2).Text) & Space(20) & NameWordWiseTrim(Trim(txtname(12).Text), 30)
                Else
                    MDIItax.Text = ReadOnlyFile & " - Tax Computation - " & Space(10) & "A.Y. : " & Trim(txtname(2).Text) & Space(5) & lblchangestatus.Text & Space(20) & NameWordWiseTrim(Trim(txtname(0).Text), 30)
                End If
            End If

            ChangeMDIcaption()

            ' fullmode is set true only around panelvisible, with frapanel already hidden.
            fullmode = True

            frapanel.Visible = False
            panelvisible(MDIItax.mnusubviews(menu_index(MDIItax.mnusubviews, "SHORTC")).Checked)

            fullmode = False

            Toolbar(1).Items(toolbar_index(Toolbar(1), "HOME")).Enabled = True

            placetxtflag = True
            txtinput.Text = ""
            placetxtflag = False
            rowsel = 20
            nextinputbox(msfg1, txtinput, 20, 1, False, False, False)
            ' formtogrid copies the form into the grid before the formulas are processed from row
            ' 20. fullmode is true during that call, and Processformula_calledproc names this
            ' method only for its duration.
            formtogrid(Me, msfg1, -1, -1)
            fullmode = True
            Processformula_calledproc = "modechange"
            processformula(msfg1, 20, False, False, False, False, False, False, "", 0)
            Processformula_calledproc = ""
            fullmode = False
        End If
        ' After the inversion, the IT toolbar item is enabled only when the form ends up on the
        ' grid, i.e. when fullmode is False.
        fullmode = (Not (fullmode))
        ClearUndoGrid(Me, False, Nothing)
        If fullmode = False Then
            Toolbar(4).Items(toolbar_index(Toolbar(4), "IT")).Enabled = True
        Else
            Toolbar(4).Items(toolbar_index(Toolbar(4), "IT")).Enabled = False

        End If

        ' printflag is set to 1 on both the normal exit and the error exit.
        printflag = 1
        Exit Sub
ErrorHandler:
        msglog(Err.Description & Space(10) & "modechange", False, True)
        printflag = 1
    End Sub
End Class
