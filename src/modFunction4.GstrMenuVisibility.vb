' Controls which menu items are shown, captioned and tagged. GSTR_mnuVISIBLITY fills a grid of
' menu definitions from Menulist.txt on first use. It then filters each row's comma-separated form
' list against the annual return type and passes the surviving entries to per-year visibility
' logic, before applying the JSON, CMP-08 and settings rules. Menuvisibltybasedontag finds one
' item in a menu control array by its tag and changes it, and PaprRTN_ChngsMnuVisble uses it to
' switch the paper-return change menus for GSTR-1 and GSTR-2. Each procedure logs a runtime error
' with its own name instead of raising it.
Partial Module modFunction4

    ''' <summary>
    ''' Caption and tag change only when non-blank values are passed, so the defaults leave both as
    ''' they are.
    ''' </summary>
    Public Sub Menuvisibltybasedontag(ByVal menuname As Object, ByVal TagName As String, Optional ByVal Flgvisible As Boolean = True, Optional ByVal Settag As String = "", Optional ByVal MnuCaption As String = "")
        On Error GoTo ErrHandler
        Dim objP
        Dim c_num As Integer
        Dim mnuno As System.Windows.Forms.ToolStripMenuItem
        c_num = menu_index(menuname, TagName)
        ' When no array element has the tag, the tag is looked up under the array's parent menu,
        ' and only a separator found there has its visibility set.
        If c_num = -1 Then
            mnuno = menuname(TryCast(menuname, Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray).LBound())
            objP = return_mnuobject(TagName, mnuno.OwnerItem)
            If TypeName(objP) = "ToolStripSeparator" Then
                objP.visible = Flgvisible
            End If
            Exit Sub
        End If
        menuname(c_num).Visible = Flgvisible
        If Trim(MnuCaption) <> "" Then menuname(c_num).text = MnuCaption
        If Settag <> "" Then menuname(c_num).Tag = Settag
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "Menuvisibltybasedontag", False, True)
    End Sub

    Public Sub GSTR_mnuVISIBLITY(Optional ByVal avoidformsCol As Boolean = False, Optional ByVal frm As Object = Nothing)
        On Error GoTo ErrHandler
        Dim appr_frm As String = "" 'approved form indication
        Dim newarrcount As Integer, i As Integer
        Dim Str_Temp_arg As String = ""
        Dim FlgSame As Boolean, FlgOtherthan As Boolean
        Dim ArrYear(25) As String
        Dim ttype_Colseparte As Integer = 3, form_col As Integer = 2, may1_related_col As Integer = 1
        Dim col_gstyear As Integer = 0, Col_anncofgst_form_pur_as As Integer = 9
        Dim Col_Arg_caption As Integer = 4, Col_filename_ As Integer = 5, navi_No_ As Integer = 6
        Dim arrtemp() As String
        Dim i_reg As Integer, Col_Temp As Integer = 7
        Iswebmethod = 0
        ' The file is read only once; the LOADED tag makes later calls reuse the grid rows already
        ' loaded.
        If MDIItax.msfg_menulist.Tag <> "LOADED" Then
            Call FileReadWrite(curdir1 & "\Miscdb\Menulist.txt", True, 25, "", "RA", ArrYear, "", MDIItax.msfg_menulist, "", "", False, False, "GSTR_mnuVISIBLITY", False, Nothing)
        End If
        MDIItax.msfg_menulist.Tag = "LOADED"
        ' appr_frm stays empty outside the GSTANNUAL build, or when the caption formula gives
        ' neither value, so every 9, 9A and 9C entry is then filtered out below.
        If special_sw_name = "GSTANNUAL" Then
            If get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GC_GSTR9_9A_CAPTION", "")) = "GSTR-9/9C" Then
                appr_frm = "9"
            ElseIf get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GC_GSTR9_9A_CAPTION", "")) = "GSTR-9A" Then
                appr_frm = "9A"
            End If
        End If
        For i = 1 To MDIItax.msfg_menulist.Rows - 1
            If Not avoidformsCol Then
                arrtemp = Split(MDIItax.msfg_menulist.TextMatrix(i, may1_related_col), ",")
                ' Split of an empty string still returns one element, so the count is forced to -1
                ' to skip the inner loop for rows with no form list.
                If MDIItax.msfg_menulist.TextMatrix(i, may1_related_col) = "" Then
                    newarrcount = -1
                Else
                    newarrcount = UBound(arrtemp)
                End If
                Str_Temp_arg = ""
                For i_reg = LBound(arrtemp) To newarrcount
                    FlgOtherthan = True : FlgSame = False
                    ' Entries 9, 9A and 9C pass only when they equal the chosen annual form, and
                    ' 9C also passes under GSTR-9; for example, with appr_frm = "9A" an entry "9C"
                    ' is skipped, while "3B" always passes.
                    If Trim(arrtemp(i_reg)) = "9" Or UCase(Trim(arrtemp(i_reg))) = "9A" Or UCase(Trim(arrtemp(i_reg))) = "9C" Then
                        If appr_frm <> UCase(Trim(arrtemp(i_reg))) Then
                            FlgOtherthan = False
                        End If
                        If appr_frm = "9" And UCase(Trim(arrtemp(i_reg))) = "9C" Then
                            FlgOtherthan = True
                        End If
                    End If
                    If FlgOtherthan = True Then
                        setmnuvisibility_basedonYear(arrtemp(i_reg), i, Str_Temp_arg)
                    End If
                Next


            Else
                ' With avoidformsCol set, only rows that have no form list but do have a
                ' navigation number are processed, and they use an empty form value.
                If Trim(MDIItax.msfg_menulist.TextMatrix(i, may1_related_col)) = "" And Trim(MDIItax.msfg_menulist.TextMatrix(i, navi_No_)) <> "" Then
                    setmnuvisibility_basedonYear("", i, Str_Temp_arg)
                End If
            End If
            ' Column 9 stores the row's year column followed by whatever Str_Temp_arg holds after
            ' the calls above.
            MDIItax.msfg_menulist.TextMatrix(i, Col_anncofgst_form_pur_as) = MDIItax.msfg_menulist.TextMatrix(i, col_gstyear) & Str_Temp_arg
            FlgOtherthan = False : FlgSame = False
        Next
        Call MenuvisibilitybasedOnJson(frm)
        If FormIn_FormsTextbox("CMP-08", False, "") Then
            SetCMPQuarterMenuVisibility()
        End If

        If Not avoidformsCol Then Call menu_visibilitybasedon_settings()

        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "GSTR_mnuVISIBLITY", False, True)
    End Sub

    Public Sub PaprRTN_ChngsMnuVisble(ByVal GSTRtag As String, ByVal PaprrtnCApton As String, ByVal Flgvisible As Boolean)
        'Procedure written to change the menu name for Paper return changes menu based on Format
        On Error GoTo ErrHandler

        ' GSTR-3B and GSTR-7 menus are left untouched.
        If UCase(Trim(GSTRtag)) = "GSTR3B" Or UCase(Trim(GSTRtag)) = "GSTR7" Then Exit Sub

        Select Case UCase(Trim(GSTRtag))

            Case "GSTR1"
                Menuvisibltybasedontag(frmmain.mnuGSTR1ereturnArr, "PAPR_RTRN_CHANGS", Flgvisible)
                frmmain.mnuGSTR1ereturnArr(menu_index(frmmain.mnuGSTR1ereturnArr, "PAPR_RTRN_FULL")).Text = PaprrtnCApton
                Menuvisibltybasedontag(frmmain.mnusubGSTPapertrn, "GSTR1_CHNGS", Flgvisible)
                ' Replace is case-insensitive and covers every occurrence, so a caption such as
                ' "Paper Return Full" becomes "GSTR-1 Full" in the paper-return submenu.
                frmmain.mnusubGSTPapertrn(menu_index(frmmain.mnusubGSTPapertrn, "GSTR1_FULL")).Text = Replace(PaprrtnCApton, "PAPER RETURN", "GSTR-1", 1, -1, CompareMethod.Text)
                frmmain._mnusubGSTPapertrn_2.Visible = Flgvisible
            Case "GSTR2"
                Menuvisibltybasedontag(frmmain.mnuGSTR2ereturnArr, "PAPR_RTRN_CHANGS", Flgvisible)
                frmmain.mnuGSTR2ereturnArr(menu_index(frmmain.mnuGSTR2ereturnArr, "PAPR_RTRN_FULL")).Text = PaprrtnCApton
                Menuvisibltybasedontag(frmmain.mnusubGSTPapertrn, "GSTR2_CHNGS", Flgvisible)
                ' Element _5 follows the flag only for GSTR-2, while _2 follows it for both
                ' returns.
                frmmain.mnusubGSTPapertrn(menu_index(frmmain.mnusubGSTPapertrn, "GSTR2_FULL")).Text = Replace(PaprrtnCApton, "PAPER RETURN", "GSTR-2/2A", 1, -1, CompareMethod.Text)
                frmmain._mnusubGSTPapertrn_2.Visible = Flgvisible
                frmmain._mnusubGSTPapertrn_5.Visible = Flgvisible
        End Select
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "PaprRTN_ChngsMnuVisble", False, True)
    End Sub

End Module
