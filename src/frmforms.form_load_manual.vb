' Runs the one-time setup of the data-entry form. It records the form name, then uses the
' IsfrmformsLoad flag so the setup runs only once. It resets shared selection and scroll state,
' loads images from the icons folder under curdir1, calls loadform1 and writes the main window
' caption. The importall value decides how much toolbar and frame setup runs: 0 gets all of it and
' 8 gets most of it. A conversion import then recomputes every grid and may pass the details on to
' ITRdetailsFromConvertor. Any runtime error goes to a handler that logs the message and leaves
' the method.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class frmforms
    Inherits System.Windows.Forms.Form

    '06 dec
    Public Sub form_load_manual()

        ' From here on, any runtime error skips the remaining setup steps and jumps to the logging
        ' handler at the end.
        On Error GoTo form_load_manual_Err


        ' The form name is registered before the guard check, so it is recorded on every call,
        ' including calls that return at once.
        Call set_loadedformslist(Me.Name)
        If IsfrmformsLoad = 1 Then
            Exit Sub
        End If
        ' The flag is set before any other setup, so every later call returns at once, whatever
        ' happened in this first run.
        IsfrmformsLoad = 1



        txtinput.AutoSize = False
        txtdummy.AutoSize = False

        ' Both heights are given in twips and turned into pixels for the current screen; at 96 DPI
        ' there are 15 twips per pixel, so 495 gives 33 pixels and 375 gives 25.
        txtdummy.Height = VB6.TwipsToPixelsY(495)
        txtinput.Height = VB6.TwipsToPixelsY(375)

        load_val = 0
        gridid = 0
        movehere = 0

        previous_scroll_val = 0
        scrolltype = ""
        txtinput.Visible = False

        ' The caller's grid selection is saved into rowselmain and colselmain before the shared
        ' selection is reset to the first cell.
        rowselmain = rowsel
        colselmain = colsel
        colsel = 0
        rowsel = 0

        cmdcloseframe.BackgroundImage = ImageFromFile(curdir1 & "\icons\x.ico")
        cmdcls.BackgroundImage = ImageFromFile(curdir1 & "\icons\x.ico")
        cmdminimize.BackgroundImage = ImageFromFile(curdir1 & "\icons\minimize.ico")
        'for 1314 OI Powerusers
        CHKListbox = New Dictionary(Of String, String)
        CHKListbox.Clear()
        Pic_QM.Image = ImageFromFile(curdir1 & "\Icons\Callback_subtable.ico")
        Cmdbck2XML.Image = ImageFromFile(curdir1 & "\Icons\assinfo2.bmp")
        Pic_Note.Image = ImageFromFile(curdir1 & "\Icons\vbInformation_Note.ico")
        ImgRedo.Image = ImageFromFile(curdir1 & "\Icons\Redo_Disabled.ico")
        ImgUndo.Image = ImageFromFile(curdir1 & "\Icons\Undo_Disabled.ico")
        picExcelImport.Image = ImageFromFile(curdir1 & "\Icons\ExcelNew.bmp")

        ' Ordinary entry (importall 0) hides the mass import frame and shrinks the header so the
        ' first grid sits just below it; any other value only brings the mass import frame to the
        ' front.
        If importall = 0 Then
            FraMassImport.Visible = False
            mswheel(Me)
            frahead.Height = VB6.TwipsToPixelsY(380)
            MSFGform1(0).Top = frahead.Height + 1
        Else
            FraMassImport.BringToFront()
        End If
        Dim caption As String

        ' For years after 2018 the form name is stored before loadform1 runs, so loadform1 can
        ' already see it; for earlier years the same assignment is made after the toolbar setup
        ' further down.
        If ay_First_part > 2018 Then
            If UCase(frmforms_form_name) <> "FORM3CD" Then
                itr_alreadyentered = frmforms_form_name
            End If
        End If

        loadform1()

        Call ClearUndoGrid(Me, False, Nothing)

        If importall = 0 Then
            Me.BackColor = ColorTranslator.FromOle(form2dcolorin)
        End If

        ' This only switches into full mode; if fullmode is already True, modeval keeps its
        ' current value.
        If fullmode = False Then
            fullmode = True
            modeval = 1
        End If

        With Me
            If UCase(frmforms_form_name) <> "FORM3CD" Then
                ' The caption begins with either a fixed title or the current file's name.
                ' InStrRev finds the last backslash, so curfile "C:\data\abc.xyz" gives "abc.xyz".
                ' For 2017 the form name has "Form" removed before it goes to
                ' GetNewITRNumCaption_1718. Otherwise "Form" is replaced with "ITR" ignoring case,
                ' so "Form4" becomes "ITR4".
                If Trim(curfile) = "" Then
                    If ay_First_part = 2017 Then
                        caption = "Welrezo - ITR" & modFunction4.GetNewITRNumCaption_1718(Replace(frmforms_form_name, "Form", "", , , CompareMethod.Text)) & " data entry - " & Space(10) & "A.Y. : " & Trim(frmmain.txtname(2).Text) & Space(5) & frmmain.lblchangestatus.Text & Space(20) & modFunction4.NameWordWiseTrim(Trim(frmmain.txtname(0).Text), 30)
                    Else
                        caption = "Welrezo - " & Replace(frmforms_form_name, "Form", "ITR", , , CompareMethod.Text) & " data entry - " & Space(10) & "A.Y. : " & Trim(frmmain.txtname(2).Text) & Space(5) & frmmain.lblchangestatus.Text & Space(20) & modFunction4.NameWordWiseTrim(Trim(frmmain.txtname(0).Text), 30)
                    End If

                Else
                    If ay_First_part = 2017 Then
                        caption = Mid$(curfile, InStrRev(curfile, "\", Len(curfile)) + 1) & " - ITR" & modFunction4.GetNewITRNumCaption_1718(Replace(frmforms_form_name, "Form", "", , , CompareMethod.Text)) & " data entry - " & Space(10) & "A.Y. : " & Trim(frmmain.txtname(2).Text) & Space(5) & frmmain.lblchangestatus.Text & Space(20) & modFunction4.NameWordWiseTrim(Trim(frmmain.txtname(0).Text), 30)
                    Else
                        caption = Mid$(curfile, InStrRev(curfile, "\", Len(curfile)) + 1) & " - " & Replace(frmforms_form_name, "Form", "ITR", , , CompareMethod.Text) & " data entry - " & Space(10) & "A.Y. : " & Trim(frmmain.txtname(2).Text) & Space(5) & frmmain.lblchangestatus.Text & Space(20) & modFunction4.NameWordWiseTrim(Trim(frmmain.txtname(0).Text), 30)
                    End If

                End If
                mnuexportvalues.Text = "Export ITR Info"
            Else
                If Trim$(curfile) = "" Then
                    ' The ITRwithout3CD setting, compared after trimming and ignoring case,
                    ' switches the caption, the export menu text and the toolbar icon between the
                    ' "Tax Audit"/"OI" wording and the "3CD" wording.
                    If UCase(Trim(GetCurSetting(frmmain.MsfgInter(0), "ITRwithout3CD", 0, False, "", False))) = "YES" Then
                        caption = "Welrezo - Tax Audit data entry - " & Space(10) & "A.Y. : " & Trim(frmmain.txtname(2).Text) & Space(5) & frmmain.lblchangestatus.Text & Space(20) & modFunction4.NameWordWiseTrim(Trim(frmmain.txtname(0).Text), 30)
                    Else
                        caption = "Welrezo - 3CD data entry - " & Space(10) & "A.Y. : " & Trim(frmmain.txtname(2).Text) & Space(5) & frmmain.lblchangestatus.Text & Space(20) & modFunction4.NameWordWiseTrim(Trim(frmmain.txtname(0).Text), 30)
                    End If
                Else
                    If UCase(Trim(GetCurSetting(frmmain.MsfgInter(0), "ITRwithout3CD", 0, False, "", False))) = "YES" Then
                        caption = Mid$(curfile, InStrRev(curfile, "\", Len(curfile)) + 1) & " - Tax Audit data entry - " & Space(10) & "A.Y. : " & Trim(frmmain.txtname(2).Text) & Space(5) & frmmain.lblchangestatus.Text & Space(20) & modFunction4.NameWordWiseTrim(Trim(frmmain.txtname(0).Text), 30)
                    Else
                        caption = Mid$(curfile, InStrRev(curfile, "\", Len(curfile)) + 1) & " - 3CD data entry - " & Space(10) & "A.Y. : " & Trim(frmmain.txtname(2).Text) & Space(5) & frmmain.lblchangestatus.Text & Space(20) & modFunction4.NameWordWiseTrim(Trim(frmmain.txtname(0).Text), 30)
                    End If
                End If
                If UCase(Trim(GetCurSetting(frmmain.MsfgInter(0), "ITRwithout3CD", 0, False, "", False))) = "YES" Then
                    mnuexportvalues.Text = "Export OI data"
                Else
                    mnuexportvalues.Text = "Export 3CD data"
                End If
            End If
            ' The main window's current caption is kept in MainCaption before it is overwritten,
            ' and only then is ChangeMDIcaption called.
            MainCaption = MDIItax.Text
            MDIItax.Text = caption

            Call ChangeMDIcaption()
        End With

        ' Value 8 gets the navigation images, toolbars and error list, but not the ok, delete,
        ' edge and help images.
        If importall = 0 Or importall = 8 Then
            If (importall <> 8) Then
                'Show image at design time for GUI disc
                Me.picok.BackgroundImageLayout = ImageLayout.None
                Me.picok.BackgroundImage = ImageFromFile(curdir1 & "\icons\ok.ico")
                Me.picdelete.Image = ImageFromFile(curdir1 & "\icons\DelSubWin.ico")
                Me.picLeftedge.Image = ImageFromFile(curdir1 & "\icons\leftedge.bmp")
                Me.picRightedge.Image = ImageFromFile(curdir1 & "\icons\rightedge.bmp")
                Me.cmdTooltip.Image = ImageFromFile(curdir1 & "\Icons\Help.ico")
            End If
            dataenteredinchildgrid = False

            'For GUI disc
            Me.picNext.BackgroundImageLayout = ImageLayout.None
            Me.picNext.BackgroundImage = ImageFromFile(curdir1 & "\icons\NextSubtbl.bmp")
            Me.picPrev.BackgroundImageLayout = ImageLayout.None
            Me.picPrev.BackgroundImage = ImageFromFile(curdir1 & "\icons\PrevSubtbl.bmp")
            'code to enable the toolbar button of callmanager , home , FAQ and paper
            Toolbar1.Items.Item(0).Visible = False
            Toolbar1.Items.Item(0).Visible = True
            ' Import stays tagged "Disable" unless some grid has row 1, column 16 equal to one of
            ' the two names. Wrapping both the list and the cell in commas means only a whole-name
            ' match counts, so "BalanceSheet" matches but "Sheet" does not. The loop stops at the
            ' first match, and for FORM4S the tag stays "Disable" even then.
            mnuimport.Tag = "Disable"
            For i As Integer = 0 To MSFGform1.Count - 1
                If InStr(1, "," & Trim(("BalanceSheet,ProfitAndLossAccount")) & ",", "," & Trim(MSFGform1(i).TextMatrix(1, 16)) & ",", CompareMethod.Text) > 0 Then 'Balance sheet export
                    If UCase(frmforms_form_name) <> "FORM4S" Then
                        mnuimport.Tag = ""
                    End If
                    Exit For
                End If
            Next
            If UCase(frmforms_form_name) = "FORM8" Then
                mnuexport.Visible = False
                mnuimport.Visible = False
            End If
            'Toolbar code
            Toolbar1.Items(toolbar_index(Toolbar1, "EXPORT")).Image = ImageFromFile(curdir1 & "\Icons\Excel.ico")
            Toolbar1.Items(toolbar_index(Toolbar1, "SAVE")).Image = ImageFromFile(curdir1 & "\Icons\SAVE.ico")
            Toolbar1.Items(toolbar_index(Toolbar1, "HOME")).Image = ImageFromFile(curdir1 & "\Icons\Home.ico")
            Toolbar1.Items(toolbar_index(Toolbar1, "PAPER")).Image = ImageFromFile(curdir1 & "\Icons\paper.ico")
            Toolbar1.Items(toolbar_index(Toolbar1, "ERET")).Image = ImageFromFile(curdir1 & "\Icons\xml.ico")
            Toolbar1.Items(toolbar_index(Toolbar1, "UNDO")).Image = ImageFromFile(curdir1 & "\Icons\UNDO.ico")
            Toolbar1.Items(toolbar_index(Toolbar1, "REDO")).Image = ImageFromFile(curdir1 & "\Icons\REDO.ico")
            Toolbar1.Items(toolbar_index(Toolbar1, "CALLMANAGER")).Image = ImageFromFile(curdir1 & "\Icons\callback.ico")
            Toolbar1.Items(toolbar_index(Toolbar1, "HELPFAQ")).Image = ImageFromFile(curdir1 & "\Icons\Help_New.ico")
            Toolbar3.Items(0).Image = ImageFromFile(curdir1 & "\Icons\assinfo.ico")
            Toolbar3.Items(1).Image = ImageFromFile(curdir1 & "\Icons\x.ico")

            Toolbar1.BringToFront()
            Toolbar2.Items(toolbar_index(Toolbar2, "IT")).Image = ImageFromFile(curdir1 & "\Icons\it.ico")
            Toolbar2.Items(toolbar_index(Toolbar2, "ITR")).Image = ImageFromFile(curdir1 & "\Icons\itr.ico")
            If UCase(Trim(GetCurSetting(frmmain.MsfgInter(0), "ITRwithout3CD", 0, False, "", False))) = "YES" Then
                Toolbar2.Items(toolbar_index(Toolbar2, "3CD")).Image = ImageFromFile(curdir1 & "\Icons\OI.ico")
            Else
                Toolbar2.Items(toolbar_index(Toolbar2, "3CD")).Image = ImageFromFile(curdir1 & "\Icons\3cd.ico")
            End If
            Toolbar2.Items(toolbar_index(Toolbar2, "TB")).Image = ImageFromFile(curdir1 & "\Icons\TB.ico")
            Toolbar2.Items(toolbar_index(Toolbar2, "PL")).Image = ImageFromFile(curdir1 & "\Icons\PL.ico")
            Toolbar2.Items(toolbar_index(Toolbar2, "BS")).Image = ImageFromFile(curdir1 & "\Icons\BS.ico")
            Fraerr.Visible = False
            ' A version conversion shows no error list. Otherwise, mode 1 fills it from the main
            ' error grid, and mode 16 fills it from the warning grid, relabels the texts from
            ' "Error" to "Warning" and hides the validate button.
            If b3CDOpenForVersionConv = 1 Then
                'Do not open error frame on version conversion
            ElseIf xml_err_view = 1 Then
                Call fill_xml_error_grid(msfgxmlerr, frmmain.msfgxml, CmderrValid)
            ElseIf xml_err_view = 16 Then 'warning
                Call fill_xml_error_grid(msfgxmlerr, frmmain.msfgWarning, CmderrValid)
                lblerrlist.Text = Replace(lblerrlist.Text, "Error", "Warning")
                ToolTip1.SetToolTip(lblerrlist, Replace(ToolTip1.GetToolTip(lblerrlist), "Error", "Warning"))
                CmderrValid.Visible = False
                Lblerr.Text = Replace(Lblerr.Text, "Error", "Warning")
            End If
        End If

        If ay_First_part <= 2018 Then
            If UCase(frmforms_form_name) <> "FORM3CD" Then
                itr_alreadyentered = frmforms_form_name
            End If
        End If


        ' Each grid is hidden, the mass import progress bar moves forward by 10, and
        ' processformula recomputes the grid starting from row 1.
        If IsConvertorImport() Then
            For i As Integer = 0 To MSFGform1.Count - 1
                rowsel = 1 'Set Cursor to first field
                MSFGform1(i).Visible = False
                pBarIncrement(frmmain.PbarMassImport(1), 10)
                processformula(MSFGform1(i), rowsel, False, False, False, False, False, False, "", 0)
            Next
            'Export to ITR after mass import completes 
            If converterToITR = 1 Then '----- Form conversion for ITR

                ' The marker is added to proc_stack before the transfer. Value 1 takes the details
                ' grid from frmblankforms, and value 2 looks up the "Msfg3cdDet" control on
                ' frmmain by name.
                proc_stack = proc_stack & ">db"
                Me.ITRdetailsFromConvertor(frmblankforms.msfgDet, lstsalaryitems)
                pBarIncrement(frmmain.PbarMassImport(1), 10)
            End If
            If converterToITR = 2 Then '----- Form conversion for ITR
                proc_stack = proc_stack & ">dc"
                Me.ITRdetailsFromConvertor(frmmain.Controls("Msfg3cdDet"), lstsalaryitems)
                pBarIncrement(frmmain.PbarMassImport(1), 10)
            End If

        End If
        ' The window icon is set last, so a failure here still reaches the handler only after all
        ' earlier setup is done.
        Me.Icon = New System.Drawing.Icon(curdir1 & "\icons\ico4.ico")


        Exit Sub

form_load_manual_Err:
        ' The handler logs the error text followed by this procedure's name, with the flags set
        ' for all data files but not all users. The method then ends without running any step that
        ' was still left.
        Dim put_procname As String
        put_procname = (Err.Description & Space(10) & "frmforms_form_load_manual")
        Dim putAllUsers As Boolean = False
        Dim putAllDataFiles As Boolean = True
        msglog(put_procname, putAllUsers, putAllDataFiles)

    End Sub


End Class
