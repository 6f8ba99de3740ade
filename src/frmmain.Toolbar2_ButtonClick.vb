' Handles clicks on the buttons of the second toolbar strip, where each button index from 0 to 6
' either opens a popup menu just below the strip or opens a web page. After a menu closes, the
' code acts on shared flags that the menu item handlers set while the menu was open: fbtflag, the
' For…Return flags, MDIItax.mnuview.Tag and Showagain. Before the forms menu opens, the visibility
' and captions of its ITR items are rebuilt from str_forms, the already entered form and the
' recommended form. While the click is handled, the clicked button is disabled and shown checked.
' If the strip still exists, the button is enabled again on every way out, including the error
' handler.
Partial Friend Class frmmain
	Inherits System.Windows.Forms.Form
	
    ''' <summary>
    ''' The index is read from Button's own strip but used to index Toolbar(2).Items, so Button must
    ''' belong to Toolbar(2).
    ''' </summary>
    Sub Toolbar2_ButtonClick(ByVal Button As System.Windows.Forms.ToolStripButton)
        Dim i As Integer
        Dim response As Object
        Dim str_string As String
        Dim str_ITR As String
		
        ' Stays Nothing unless the status is individual or HUF, or a partnership firm from 2016
        ' onward. That status test decides whether items 1 to 7 are hidden below.
        Dim temp_str_enable As Object
        Dim wtx_disabled As Boolean
        ' Stays Nothing unless a recommended form comes back from itr_form_validation_new. Later
        ' tests against "" choose which menu layout applies.
        Dim recommended_exist As Object
		
        temp_str_enable = Nothing
        ' Any runtime error in the menus or handlers below jumps to ErrHandler, which clears the
        ' special flags and enables the button again.
        On Error GoTo ErrHandler

        ' Disabling the button first stops a second click from starting another run while this
        ' one's menu or action is still open.
        Toolbar(2).Items(Button.Owner.Items.IndexOf(CType(Button, System.Windows.Forms.ToolStripItem))).Enabled = False

        ' If the pre-click check fails, the button is enabled again and nothing else happens, so
        ' it is never left checked.
        If ProcessBeforeToolBarClick(2) = False Then
            Toolbar(2).Items(Button.Owner.Items.IndexOf(CType(Button, System.Windows.Forms.ToolStripItem))).Enabled = True
            Exit Sub
        End If
        ' The strip is redrawn so the disabled state shows before the button is drawn as pressed
        ' while its menu is open.
        Toolbar(2).Refresh()
        CType(Toolbar(2).Items(Button.Owner.Items.IndexOf(CType(Button, System.Windows.Forms.ToolStripItem))), System.Windows.Forms.ToolStripButton).Checked = True

        ' fbtflag is cleared so that after a menu closes, the only value acted on is one set by an
        ' item chosen in that menu.
        fbtflag = 0
        ' Each case opens its menu at an x offset of index × Items(0).Width, so all buttons are
        ' assumed to be as wide as the first. For example, with width 60, button 3's menu opens at
        ' Left + 180.
        Select Case Button.Owner.Items.IndexOf(CType(Button, System.Windows.Forms.ToolStripItem))
            Case 0
                ' These flags are cleared before the file menu opens, so a nonzero value
                ' afterwards means a file menu item set it.
                ForRevisedReturn = 0
                ForRectifiedReturn = 0
                ForupdatedReturn = 0
                modFunction3.ShowPopupMenu(Toolbar(2).Left, Toolbar(2).Top + Toolbar(2).Height + 24, Me, mnufile, False)
                ' Data entry opens for a revised or updated return, or for a rectified return only
                ' from 2015 onward. For example, ay_First_part 2014 with ForRectifiedReturn 1 does
                ' not open it.
                If ForRevisedReturn = 1 Or (ay_First_part >= 2015 And ForRectifiedReturn > 0) Or ForupdatedReturn = 1 Then
                    ITRDataEntry(True, False)
                End If
                ForRevisedReturn = 0
                ForupdatedReturn = 0
                ' When the previous year's permanent info has been loaded, the permanent info view
                ' is shown again after the menu closes.
                If PrevYear_PermInfo_Loaded = 1 Then
                    mnusubviews_Click_event("PERMANENT INFO")
                End If
            Case 1

                ' Exactly one of TRIAL1 and TRIAL0 is made visible, chosen by ShowTBsubMenu. The
                ' caption of TRIAL0 is set even when GST_Software is 1.
                If GST_Software <> 1 Then
                    If ShowTBsubMenu(True) = True Then
                        MDIItax.mnusubviews(modTB.menu_index(MDIItax.mnusubviews, "TRIAL1")).Visible = True
                        MDIItax.mnusubviews(modTB.menu_index(MDIItax.mnusubviews, "TRIAL0")).Visible = False
                    Else
                        MDIItax.mnusubviews(modTB.menu_index(MDIItax.mnusubviews, "TRIAL1")).Visible = False
                        MDIItax.mnusubviews(modTB.menu_index(MDIItax.mnusubviews, "TRIAL0")).Visible = True
                    End If
                End If
                MDIItax.mnusubviews(modTB.menu_index(MDIItax.mnusubviews, "TRIAL0")).Text = "&Trial Balance/ Balance Sheet"
                ' The caption depends on the year. From 2019 the "&&" shows a literal ampersand
                ' instead of setting an access key.
                If ay_First_part < 2019 Then
                    MDIItax.mnusubviews(modTB.menu_index(MDIItax.mnusubviews, "CITY_PIN_WARD")).Text = "City, &Pin, Ward list"
                Else
                    MDIItax.mnusubviews(modTB.menu_index(MDIItax.mnusubviews, "CITY_PIN_WARD")).Text = "City && Pin List"
                End If
                ' The tag is cleared so that a non-empty tag after the menu closes means an item
                ' asked for a view to be opened.
                MDIItax.mnuview.Tag = ""
                modFunction3.ShowPopupMenu(Toolbar(2).Left + Toolbar(2).Items(0).Width, Toolbar(2).Top + Toolbar(2).Height + 24, MDIItax, MDIItax.mnuview, False)

                ' The ElseIf chain acts on the flag the chosen item left behind. Values 2 and 13
                ' save a menu switch, 3 reuses toolbar 4's FBT click, and 4 runs fbt(). A view
                ' named in mnuview.Tag is opened only when fbtflag matches none of these values.
                If fbtflag = 2 Then
                    modTB.menu_sw_save("9.10.00.00.00.00", Nothing, False, False)
                ElseIf fbtflag = 3 Then
                    Toolbar4_ButtonClick(CType(Toolbar(4).Items(ModFilter.toolbar_index(Toolbar(4), "FBT")), System.Windows.Forms.ToolStripButton), True)
                ElseIf fbtflag = 4 Then
                    ' Wealth tax is reached only when the WTX feature applies and fbt() itself
                    ' leaves fbtflag at 3.
                    If Not modTB.ThisFeatureApplicable("WTX", False, "") Then
                        wtx_disabled = True

                    End If
                    If wtx_disabled = False Then
                        fbt()
                        If fbtflag = 3 Then
                            OpenWealthTax()
                        End If
                    End If
                ElseIf fbtflag = 13 Then
                    ' The switch code for value 13 is looked up as a global constant rather than
                    ' written inline like the one for value 2.
                    str_string = ModProcessFormula.GetGlobalConstantValue("ComparePYIncomeIndex", "")
                    modTB.menu_sw_save(str_string, Nothing, False, False)
                ElseIf MDIItax.mnuview.Tag <> "" Then
                    'check when last tool bar menu item selected specific special form selected from previously selected form
                    modFunction3.proc_stack &= ">o1"
                    mnusubviews_Click_event(CStr(MDIItax.mnuview.Tag))
                    MDIItax.mnuview.Tag = ""
                End If

            Case 2
                If GST_Software <> 1 Then
                    ' The tools menu opens two button widths to the right of the strip's left
                    ' edge, whatever the value of GST_Software.
                    modFunction3.ShowPopupMenu(Toolbar(2).Left + 2 * Toolbar(2).Items(0).Width, Toolbar(2).Top + Toolbar(2).Height + 24, MDIItax, MDIItax.mnutools, False)
               
                Else
                    modFunction3.ShowPopupMenu(Toolbar(2).Left + 2 * Toolbar(2).Items(0).Width, Toolbar(2).Top + Toolbar(2).Height + 24, MDIItax, MDIItax.mnutools, False)
               
                End If
            Case 3
                If GST_Software <> 1 Then
                    ' Items 1 to 10 of the four ITR menu arrays are handled as parallel lists,
                    ' where item i refers to the same form through its Tag. First every item is
                    ' shown and its caption is set from its Tag, mapped through
                    ' GetNewITRNumCaption_1718 for 2017.
                    For i = 1 To 10
                        mnusubotherItrdata.Item(i).Visible = True
                        mnusubEReturn.Item(i).Visible = True
                        mnusubPaperReturn.Item(i).Visible = True
                        mnuItrdata.Item(i).Visible = True
                        If ay_First_part = 2017 Then
                            mnusubotherItrdata.Item(i).Text = GetNewITRNumCaption_1718(CStr(mnusubotherItrdata.Item(i).Tag))
                            mnusubEReturn.Item(i).Text = GetNewITRNumCaption_1718(CStr(mnusubEReturn.Item(i).Tag))
                            mnusubPaperReturn.Item(i).Text = GetNewITRNumCaption_1718(CStr(mnusubPaperReturn.Item(i).Tag))
                            ' The leading spaces indent the caption and the "&" makes the form
                            ' number its access key.
                            mnuItrdata.Item(i).Text = "                  &" & GetNewITRNumCaption_1718(CStr(mnuItrdata.Item(i).Tag))
                        Else
                            mnusubotherItrdata.Item(i).Text = CStr(mnusubotherItrdata.Item(i).Tag)
                            mnusubEReturn.Item(i).Text = CStr(mnusubEReturn.Item(i).Tag)
                            mnusubPaperReturn.Item(i).Text = CStr(mnusubPaperReturn.Item(i).Tag)
                            mnuItrdata.Item(i).Text = "                  &" & mnuItrdata.Item(i).Tag
                        End If
                    Next i
                    For i = 1 To 10
                        ' Adding a comma in front of str_forms and wrapping the Tag in commas
                        ' matches whole entries only. For example, "1,4," becomes ",1,4,", which
                        ' matches ",4," but not ",2,". The last entry therefore needs a trailing
                        ' comma.
                        If InStr(1, "," & str_forms, "," & mnuItrdata.Item(i).Tag & ",") = 0 Then
                            mnuItrdata.Item(i).Visible = False
                            mnusubotherItrdata.Item(i).Visible = False
                            mnusubEReturn.Item(i).Visible = False
                            mnusubPaperReturn.Item(i).Visible = False
                        End If
                    Next i
                    ' Every heading and special item is hidden here. The branches below show again
                    ' only the ones that apply.
                    mnuheadingdataentry.Visible = False
                    mnuItrFilled.Visible = False
                    mnuItrRecommended.Visible = False
                    mnuotherItrdata.Visible = False
                    mnuallEReturns.Visible = False
                    mnuallPaperReturns.Visible = False
                    mnuItrEReturn.Visible = False
                    mnuItrPaperReturn.Visible = False
                    mnusubEReturn.Item(0).Visible = False
                    mnusubPaperReturn.Item(0).Visible = False
                    _mnuformlineITR_0.Visible = True
                    str_ITR = itr_form_validation_new("", "", "")
                    If UCase(select_status) = "INDIVIDUAL" Or UCase(select_status) = "HUF" Then
                        temp_str_enable = True
                    ElseIf UCase(Trim(lblchangestatus.Text)) = "PARTNERSHIP FIRM" And ay_First_part >= 2016 Then
                        temp_str_enable = True
                    End If
                    If itr_alreadyentered = "" And str_ITR <> "" Then
                        ' The text "ITR" is removed without regard to case. For example, a result
                        ' of "ITR4" leaves "4", which can then be matched against menu Tags.
                        recommended_exist = Trim(Replace(str_ITR, "ITR", "", 1, -1, CompareMethod.Text))
                    ElseIf itr_alreadyentered <> "" And str_ITR = "" Then
                        ' "FORM" is removed in the same way, so an already entered "FORM 2" gives
                        ' "2".
                        response = Trim(Replace(itr_alreadyentered, "FORM", "", 1, -1, CompareMethod.Text))
                    ElseIf itr_alreadyentered <> "" And str_ITR <> "" Then
                        recommended_exist = Trim(Replace(str_ITR, "ITR", "", 1, -1, CompareMethod.Text))
                        response = Trim(Replace(itr_alreadyentered, "FORM", "", 1, -1, CompareMethod.Text))
                    End If
                    ' A form has already been entered, so its caption is set. For other statuses
                    ' with two or more listed forms, items 7 to 10 other than that form are
                    ' hidden, and the form is also hidden from the "other" list.
                    If response <> "" Then
                        set_ret_visible_caption(response)
                        ' The number of commas is the number of forms, since each entry ends with
                        ' a comma. For example, "1,2,4," has 3.
                        If temp_str_enable = False And Len(str_forms) - Len(Replace(str_forms, ",", "")) > 1 Then
                            For i = 7 To 10
                                If mnuItrdata.Item(i).Tag <> response Then
                                    mnuItrdata.Item(i).Visible = False
                                End If
                                If mnusubotherItrdata.Item(i).Tag = response Then
                                    mnusubotherItrdata.Item(i).Visible = False
                                End If
                            Next i
                            mnuotherItrdata.Visible = True
                        End If
                        If ay_First_part = 2017 Then
                            mnuItrdata.Item(modTB.menu_index(mnuItrdata, CStr(response))).Text = "Data Entry - ITR &" & GetNewITRNumCaption_1718(CStr(response))
                        Else
                            mnuItrdata.Item(modTB.menu_index(mnuItrdata, CStr(response))).Text = "Data Entry - ITR &" & response
                        End If
                    ElseIf Len(str_forms) - Len(Replace(str_forms, ",", "")) = 1 Then
                        set_ret_visible_caption((Mid(Trim(str_forms), 1, InStr(1, Trim(str_forms), ",") - 1)))
                        If ay_First_part = 2017 Then
                            mnuItrdata.Item(modTB.menu_index(mnuItrdata, Mid(Trim(str_forms), 1, InStr(1, Trim(str_forms), ",") - 1))).Text = "Data Entry - ITR &" & GetNewITRNumCaption_1718(Trim(Mid(Trim(str_forms), 1, InStr(1, Trim(str_forms), ",") - 1)))
                        Else
                            mnuItrdata.Item(modTB.menu_index(mnuItrdata, Mid(Trim(str_forms), 1, InStr(1, Trim(str_forms), ",") - 1))).Text = "Data Entry - ITR &" & Trim(Mid(Trim(str_forms), 1, InStr(1, Trim(str_forms), ",") - 1))
                        End If
                    Else
                        ' Several forms are listed and none is entered yet. The data entry heading
                        ' shows only when no form is recommended, and the lists of all e-returns
                        ' and paper returns are shown.
                        If recommended_exist = "" Then
                            mnuheadingdataentry.Visible = True
                        End If
                        mnuallEReturns.Visible = True
                        mnuallPaperReturns.Visible = True
                    End If
                    ' For the statuses checked above, items 1 to 7 are hidden and the filled or
                    ' recommended form is shown instead, with the other forms under
                    ' mnuotherItrdata.
                    If temp_str_enable = True And (recommended_exist <> "" Or response <> "") Then
                        For i = 1 To 7
                            mnuItrdata.Item(i).Visible = False
                        Next i
                        mnuotherItrdata.Visible = True
                        If recommended_exist <> "" And response <> "" Then
                            ' When the filled and recommended forms differ, each gets its own
                            ' tagged item, and both are removed from the "other" list so neither
                            ' shows twice.
                            If recommended_exist <> response Then
                                mnuheadingdataentry.Visible = True
                                mnuItrFilled.Visible = True
                                mnuItrFilled.Tag = response
                                If ay_First_part = 2017 Then
                                    mnuItrFilled.Text = "                  &" & GetNewITRNumCaption_1718(CStr(response)) & " - filled"
                                Else
                                    mnuItrFilled.Text = "                  &" & response & " - filled"
                                End If

                                ' The "other" list shows only with more than two commas, meaning
                                ' three or more forms, so at least one form is left once the two
                                ' shown forms are hidden.
                                If Len(str_forms) - Len(Replace(str_forms, ",", "")) > 2 Then
                                    mnuotherItrdata.Visible = True
                                Else
                                    mnuotherItrdata.Visible = False
                                End If
                                ' Available is tested rather than Visible because Visible reads
                                ' False while the parent menu is not on screen, even after it was
                                ' set to True.
                                If mnuotherItrdata.Available = True Then
                                    mnusubotherItrdata.Item(modTB.menu_index(mnusubotherItrdata, CStr(response))).Visible = False
                                End If
                                mnuItrRecommended.Visible = True
                                mnuItrRecommended.Tag = recommended_exist
                                If ay_First_part = 2017 Then
                                    mnuItrRecommended.Text = "                  &" & GetNewITRNumCaption_1718(CStr(recommended_exist)) & " - recommended"
                                Else
                                    mnuItrRecommended.Text = "                  &" & recommended_exist & " - recommended"
                                End If


                                If mnuotherItrdata.Available = True Then
                                    mnusubotherItrdata.Item(modTB.menu_index(mnusubotherItrdata, CStr(recommended_exist))).Visible = False
                                End If
                            Else
                                ' The filled form is also the recommended one, so it shows once as
                                ' a data entry item and is hidden from the "other" list.
                                mnuItrdata.Item(modTB.menu_index(mnuItrdata, CStr(response))).Visible = True
                                mnusubotherItrdata.Item(modTB.menu_index(mnusubotherItrdata, CStr(response))).Visible = False
                            End If
                        ElseIf recommended_exist <> "" Then
                            ' Only a recommendation exists. Item 0 of the e-return and
                            ' paper-return lists becomes a "recommended" entry tagged with that
                            ' form, and the form's regular item is hidden so it appears only once.
                            mnusubotherItrdata.Item(modTB.menu_index(mnusubotherItrdata, CStr(recommended_exist))).Visible = False
                            mnuItrdata.Item(modTB.menu_index(mnuItrdata, CStr(recommended_exist))).Visible = True
                            If ay_First_part = 2017 Then
                                mnuItrdata.Item(modTB.menu_index(mnuItrdata, CStr(recommended_exist))).Text = "Data Entry - ITR &" & GetNewITRNumCaption_1718(CStr(recommended_exist))
                            Else
                                mnuItrdata.Item(modTB.menu_index(mnuItrdata, CStr(recommended_exist))).Text = "Data Entry - ITR &" & recommended_exist
                            End If
                            mnusubEReturn.Item(0).Visible = True
                            mnusubPaperReturn.Item(0).Visible = True
                            mnusubEReturn.Item(0).Tag = ""
                            mnusubPaperReturn.Item(0).Tag = ""
                            mnusubEReturn.Item(modTB.menu_index(mnusubEReturn, CStr(recommended_exist))).Visible = False
                            mnusubPaperReturn.Item(modTB.menu_index(mnusubPaperReturn, CStr(recommended_exist))).Visible = False
                            If ay_First_part = 2017 Then
                                mnusubEReturn.Item(0).Text = "&" & GetNewITRNumCaption_1718(CStr(recommended_exist)) & " - recommended"
                                mnusubPaperReturn.Item(0).Text = "&" & GetNewITRNumCaption_1718(CStr(recommended_exist)) & " - recommended"
                            Else
                                mnusubEReturn.Item(0).Text = "&" & recommended_exist & " - recommended"
                                mnusubPaperReturn.Item(0).Text = "&" & recommended_exist & " - recommended"
                            End If
                            mnusubEReturn.Item(0).Tag = recommended_exist
                            mnusubPaperReturn.Item(0).Tag = recommended_exist
                        Else
                            ' Only an entered form exists. It moves from the "other" list to its
                            ' own data entry item.
                            mnusubotherItrdata.Item(modTB.menu_index(mnusubotherItrdata, CStr(response))).Visible = False
                            mnuItrdata.Item(modTB.menu_index(mnuItrdata, CStr(response))).Visible = True
                        End If
                    End If
                    ' From 2024 onward, Form 10IE is enabled only when the formula for
                    ' 115BAC_APPLICABLE, evaluated on msfg1, gives exactly "Yes" after trimming.
                    If ay_First_part > 2023 Then
                        If Trim(ModProcessFormula.get_result_from_formula(msfg1, ModProcessFormula.GetGlobalConstantValue("115BAC_APPLICABLE", ""))) = "Yes" Then
                            mnuform10IE.Enabled = True
                        Else
                            mnuform10IE.Enabled = False
                        End If
                    End If
                End If
                ' A forms menu item handler can set Showagain to 1 to ask for the menu to be
                ' rebuilt and opened again.
                Showagain = 0
                If GST_Software <> 1 Then

                    modFunction3.ShowPopupMenu(Toolbar(2).Left + 3 * Toolbar(2).Items(0).Width, Toolbar(2).Top + Toolbar(2).Height + 24, Me, mnuforms, False)
                Else

                    modFunction3.ShowPopupMenu(Toolbar(2).Left + 3 * Toolbar(2).Items(0).Width, Toolbar(2).Top + Toolbar(2).Height + 24, Me, mnuforms, False)
                End If
                ' Before reopening, the button is enabled again and the method calls itself with
                ' button 3. That call handles its own clean-up, so Exit Sub skips the rest here.
                If Showagain = 1 Then
                    If Toolbar(2).IsDisposed = False Then

                        Toolbar(2).Items(Button.Owner.Items.IndexOf(CType(Button, System.Windows.Forms.ToolStripItem))).Enabled = True
                    End If
                    modFunction3.proc_stack &= ">o2"
                    Toolbar2_ButtonClick(CType(Toolbar(2).Items(3), System.Windows.Forms.ToolStripButton))
                    Exit Sub
                Else
                    ' A flag value of 14 runs fbt() and opens 3CEB only if fbt() leaves the flag
                    ' at 3. Any other value goes to the normal enter-details action.
                    If fbtflag <> 14 Then
                        toolbar_enterdetailsclick(False, False, "")
                    Else
                        fbt()
                        If fbtflag = 3 Then
                            Open3CEB()
                        Else
                            fbtflag = 0
                        End If
                    End If

                End If
            Case 4
                ' For a read-only file the online menu is skipped, but Exit Select still reaches
                ' the clean-up below.
                If CheckReadOnlyFile = True Then Exit Select
                If GST_Software <> 1 Then
                    modFunction3.ShowPopupMenu(Toolbar(2).Left + 4 * Toolbar(2).Items(0).Width, Toolbar(2).Top + Toolbar(2).Height + 24, MDIItax, MDIItax.mnuonline, False)
                Else
                    modFunction3.ShowPopupMenu(Toolbar(2).Left + 4 * Toolbar(2).Items(0).Width, Toolbar(2).Top + Toolbar(2).Height + 24, MDIItax, MDIItax.mnuonline, False)
                End If
                If PrevYear_PermInfo_Loaded = 1 Then
                    mnusubviews_Click_event("PERMANENT INFO")
                End If

            Case 5
                If GST_Software <> 1 Then
                    modFunction3.ShowPopupMenu(Toolbar(2).Left + 5 * Toolbar(2).Items(0).Width, Toolbar(2).Top + Toolbar(2).Height + 24, MDIItax, MDIItax.mnuhelp, False)
                Else
                    modFunction3.ShowPopupMenu(Toolbar(2).Left + 5 * Toolbar(2).Items(0).Width, Toolbar(2).Top + Toolbar(2).Height + 24, MDIItax, MDIItax.mnuhelp, False)
                End If
                If PrevYear_PermInfo_Loaded = 1 Then
                    mnusubviews_Click_event("PERMANENT INFO")
                End If
            Case 6
                ' This button opens a web page through the shell instead of a menu.
                modTB.CheckAndShellExecute(MDIItax, "open", "https://taxportal.example/redirect/", "", "", 3, True, 0)
        End Select

        ' fbtflag is cleared again so a value set by this click cannot affect a later one.
        fbtflag = 0
        ' The checked look is cleared only while con reports state 1.
        If con.State = 1 Then
            If Not Toolbar(2).IsDisposed Then

                CType(Toolbar(2).Items(Button.Owner.Items.IndexOf(CType(Button, System.Windows.Forms.ToolStripItem))), System.Windows.Forms.ToolStripButton).Checked = False
            End If
        End If
        ' A menu action may have closed the form, so the strip is checked for disposal before its
        ' button is touched.
        If Toolbar(2).IsDisposed = False Then

            Toolbar(2).Items(Button.Owner.Items.IndexOf(CType(Button, System.Windows.Forms.ToolStripItem))).Enabled = True
        End If
        Exit Sub
ErrHandler: 
        ' Clearing these flags stops a half-finished action from carrying over into the next
        ' click. The error is then logged with this method's name.
        specialFBT_flag = 0
        special_sw_name = ""
        fbtflag = 0
        msglog(Err.Description & Space(10) & "Toolbar2_ButtonClick", False, True)
        If Toolbar(2).IsDisposed = False Then

            Toolbar(2).Items(Button.Owner.Items.IndexOf(CType(Button, System.Windows.Forms.ToolStripItem))).Enabled = True
        End If
    End Sub
End Class
