' Adds GST helpers to the module: building Chrome command-line fragments for GSTR-1/IFF or GSTR-3B
' uploads, picking the return forms allowed for a taxpayer type and assessment year, reading or
' saving a skin colour number, loading the grid background colour for that number, and numbering
' and showing GSTR-3B web menu items by upload method. The routines share module-level state,
' chiefly ay_First_part and controls on frmmain, plus the gridbkcolor, rstcolor and conothers
' globals for colours. Each routine sends errors to msglog tagged with its own name and then
' returns whatever it had set so far.
Partial Module modFunction4

    ''' <summary>
    ''' Only appends to ComndLinStr, never clears it, and appends nothing unless GST_Software is 1,
    ''' ay_First_part is at least 2020, the supplier cell reads REGULAR SUPPLIER and sWork starts
    ''' with GSTR1_ (or GSTR3B_ when is_gsp is True). Without is_gsp it adds one IS_GSTR1_OR_IFF
    ''' flag; with is_gsp it adds QUARTER_STR and PREFERENCE_STR.
    ''' </summary>
    Private Sub is_gstr1_or_iff_for_chrome(ByVal sWork As String, ByRef ComndLinStr As String, Optional ByVal is_gsp As Boolean = False)
        ' On an error, ComndLinStr keeps whatever fragments were appended before the failure.
        On Error GoTo lastline
        Dim SelectedMonth As String, iptperiod_monthormonthly As String, IptPeriod_qtr As String

        ' Both start blank, so a month that no branch below handles leaves an empty preference or
        ' quarter.
        iptperiod_monthormonthly = ""
        IptPeriod_qtr = ""

        '1. check if file type is gstr1//iff/gstr3b//vat summary
        '2. If GSTR1, check for monthly/quarterly payment option
        '3. Send cmd line based on monthly/quarterly option

        If GST_Software = 1 Then
            '1. check if file type is gstr1
            If ay_First_part >= 2020 Then
                ' Trimmed and upper-cased, so case and spacing in grid cell (7,19) don't matter;
                ' any other supplier type leaves the command line unchanged.
                If UCase(Trim(frmmain.msfg1.TextMatrix(7, 19))) <> "REGULAR SUPPLIER" Then Exit Sub

                '1. check if file type is gstr1
                If Not (UCase(Trim(Mid(sWork, 1, 6))) = "GSTR1_" Or (is_gsp And UCase(Trim(Mid(sWork, 1, 7))) = "GSTR3B_")) Then Exit Sub

                ' The month is the upper-cased result of a formula run on msfg1, so the Select
                ' Case tests below expect full English month names.
                SelectedMonth = UCase(Trim(get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GetGSTCurMonth", ""))))

                ' A blank month stops here, before any fragment is added.
                If Trim(SelectedMonth) = "" Then Exit Sub

                ' In 2020 only ChkArray(10) decides between Q and M, and only for January and
                ' February; lst_qrmp is not read.
                If ay_First_part = 2020 Then
                    If UCase(Trim(SelectedMonth)) = "JANUARY" Or UCase(Trim(SelectedMonth)) = "FEBRUARY" Then
                        If frmmain.ChkArray(10).CheckState = System.Windows.Forms.CheckState.Checked Then
                            iptperiod_monthormonthly = "Q"
                        Else
                            iptperiod_monthormonthly = "M"
                        End If
                    End If
                    ' In this year the GSP quarter is always Q4. March also gets a preference, so
                    ' DECEMBER sends QUARTER_STR Q4 with an empty PREFERENCE_STR.
                    If is_gsp Then
                        If UCase(Trim(SelectedMonth)) = "MARCH" Then
                            If frmmain.ChkArray(10).CheckState = System.Windows.Forms.CheckState.Checked Then
                                iptperiod_monthormonthly = "Q"
                            Else
                                iptperiod_monthormonthly = "M"
                            End If
                        End If
                        ComndLinStr = ComndLinStr & ChromeCmdlineformat("Q4", "QUARTER_STR", "")
                        ComndLinStr = ComndLinStr & ChromeCmdlineformat(iptperiod_monthormonthly, "PREFERENCE_STR", "")
                    Else
                        ' A blank preference, meaning any month other than January or February,
                        ' appends no flag at all.
                        If UCase(Trim(iptperiod_monthormonthly)) = "Q" Then
                            ComndLinStr = ComndLinStr & ChromeCmdlineformat("IFF", "IS_GSTR1_OR_IFF", "")
                        ElseIf UCase(Trim(iptperiod_monthormonthly)) = "M" Then
                            ComndLinStr = ComndLinStr & ChromeCmdlineformat("GSTR1", "IS_GSTR1_OR_IFF", "")
                        End If

                    End If
                ElseIf ay_First_part > 2020 Then

                    If is_gsp Then
                        ' When preference_checkreq returns False the routine leaves before
                        ' appending anything.
                        If Not preference_checkreq() Then Exit Sub
                        ' Quarters count from April, so JANUARY maps to Q4. An unrecognised name
                        ' leaves IptPeriod_qtr blank.
                        Select Case UCase(Trim(SelectedMonth))
                            Case "APRIL", "MAY", "JUNE"
                                IptPeriod_qtr = "Q1"
                            Case "JULY", "AUGUST", "SEPTEMBER"
                                IptPeriod_qtr = "Q2"
                            Case "OCTOBER", "NOVEMBER", "DECEMBER"
                                IptPeriod_qtr = "Q3"
                            Case "JANUARY", "FEBRUARY", "MARCH"
                                IptPeriod_qtr = "Q4"
                        End Select
                    End If

                    '2. If GSTR1, check for monthly/quarterly payment option
                    ''ay_first part>2020 , 3rd,6th,9th 12th mmth is quarterly and rest are monthly files
                    If UCase(Trim(SelectedMonth)) = "MARCH" Or UCase(Trim(SelectedMonth)) = "JUNE" Or
                    UCase(Trim(SelectedMonth)) = "SEPTEMBER" Or UCase(Trim(SelectedMonth)) = "DECEMBER" Then

                        ' For the quarter-end months outside GSP mode the preference stays blank,
                        ' which later yields GSTR1. With is_gsp it defaults to M and becomes Q
                        ' only when ChkArray(10) is checked and the lst_qrmp item for that quarter
                        ' is checked (0 for June through 3 for March).
                        iptperiod_monthormonthly = ""
                        If is_gsp Then
                            iptperiod_monthormonthly = "M"
                            If frmmain.ChkArray(10).CheckState = System.Windows.Forms.CheckState.Checked Then
                                Select Case UCase(Trim(SelectedMonth))
                                    Case "JUNE"
                                        If frmmain.lst_qrmp.GetItemChecked(0) Then iptperiod_monthormonthly = "Q"
                                    Case "SEPTEMBER"
                                        If frmmain.lst_qrmp.GetItemChecked(1) Then iptperiod_monthormonthly = "Q"
                                    Case "DECEMBER"
                                        If frmmain.lst_qrmp.GetItemChecked(2) Then iptperiod_monthormonthly = "Q"
                                    Case "MARCH"
                                        If frmmain.lst_qrmp.GetItemChecked(3) Then iptperiod_monthormonthly = "Q"
                                End Select
                            End If
                        End If
                    Else
                        ' Other months are M unless ChkArray(10) is checked and the lst_qrmp item
                        ' for their quarter is checked. If ChkArray(10) is checked but the month
                        ' matches no case, the preference stays blank.
                        If frmmain.ChkArray(10).CheckState = System.Windows.Forms.CheckState.Checked Then
                            Select Case UCase(Trim(SelectedMonth))
                                Case "APRIL", "MAY"
                                    If frmmain.lst_qrmp.GetItemChecked(0) Then
                                        iptperiod_monthormonthly = "Q"
                                    Else
                                        iptperiod_monthormonthly = "M"
                                    End If
                                Case "JULY", "AUGUST"
                                    If frmmain.lst_qrmp.GetItemChecked(1) Then
                                        iptperiod_monthormonthly = "Q"
                                    Else
                                        iptperiod_monthormonthly = "M"
                                    End If
                                Case "OCTOBER", "NOVEMBER"
                                    If frmmain.lst_qrmp.GetItemChecked(2) Then
                                        iptperiod_monthormonthly = "Q"
                                    Else
                                        iptperiod_monthormonthly = "M"
                                    End If
                                Case "JANUARY", "FEBRUARY"
                                    If frmmain.lst_qrmp.GetItemChecked(3) Then
                                        iptperiod_monthormonthly = "Q"
                                    Else
                                        iptperiod_monthormonthly = "M"
                                    End If
                            End Select
                        Else
                            iptperiod_monthormonthly = "M"
                        End If
                    End If

                    ' Example: AUGUST, with ChkArray(10) and lst_qrmp item 1 both checked, appends
                    ' QUARTER_STR Q2 and PREFERENCE_STR Q.
                    If is_gsp Then
                        ComndLinStr = ComndLinStr & ChromeCmdlineformat(IptPeriod_qtr, "QUARTER_STR", "")
                        ComndLinStr = ComndLinStr & ChromeCmdlineformat(iptperiod_monthormonthly, "PREFERENCE_STR", "")
                    Else
                        ' Blank or M gives GSTR1 and anything else gives IFF. For example, MAY
                        ' with lst_qrmp item 0 checked sends IFF, while JUNE always sends GSTR1
                        ' here.
                        If Trim(iptperiod_monthormonthly) = "" Or UCase(Trim(iptperiod_monthormonthly)) = "M" Then
                            ComndLinStr = ComndLinStr & ChromeCmdlineformat("GSTR1", "IS_GSTR1_OR_IFF", "")
                        Else
                            ComndLinStr = ComndLinStr & ChromeCmdlineformat("IFF", "IS_GSTR1_OR_IFF", "")

                        End If
                    End If

                End If
            End If
        End If
        Exit Sub
lastline:
        msglog(Err.Description & Space(10) & "is_gstr1_or_iff_for_chrome", False, True)
    End Sub

    ''' <summary>
    ''' Reads a table from the GC_gstreturnformslist constant. Column 0 is the taxpayer type,
    ''' matched against Label1(28), column 1 is the start year, column 2 is the end year or DFY, and
    ''' column 3 holds the forms. It returns column 3 of the first matching row whose year range
    ''' covers ay_First_part, or an empty string when no row matches or an error occurs.
    ''' </summary>
    Public Function gst_getapplformsbasedontaxpayertype() As String
        On Error GoTo lastline

        Dim FoundAt As Integer
        Dim Prd_start As String


        gst_getapplformsbasedontaxpayertype = ""
        Dim MStructForms As New winhidegrid
        ' The grid starts with no rows or columns, so every row comes from the constant parsed on
        ' the next call.
        MStructForms.Rows = 0
        MStructForms.Cols = 0


        StringToGrid(MStructForms, GetGlobalConstantValue("GC_gstreturnformslist", ""), ">", "|", "^", True)

        For FoundAt = 0 To MStructForms.Rows - 1
            If UCase(Trim(MStructForms.TextMatrix(FoundAt, 0))) = UCase(Trim(frmmain.Label1(28).Text)) Then
                Prd_start = MStructForms.TextMatrix(FoundAt, 2)
                If UCase(Trim(Prd_start)) = "DFY" Then
                    ' DFY has no end year, so it takes ay_First_part. A row with 2017 and DFY
                    ' matches any ay_First_part from 2017 on.
                    Prd_start = CStr(ay_First_part)
                End If

                ' Example: a row with 2018 and 2020 matches when ay_First_part is 2019 but is
                ' skipped at 2021, and the search moves to the next row. Val turns a blank or
                ' non-numeric start year into 0, which passes this lower bound.
                If Val(MStructForms.TextMatrix(FoundAt, 1)) <= ay_First_part Then
                    If Val(Prd_start) >= ay_First_part Then
                        gst_getapplformsbasedontaxpayertype = Trim(MStructForms.TextMatrix(FoundAt, 3))
                        Exit Function
                    End If
                End If

            End If
        Next FoundAt

        Exit Function
lastline:
        msglog(Err.Description & Space(10) & "gst_getapplformsbasedontaxpayertype", False, True)
    End Function

    ''' <summary>
    ''' Works in two modes. With save_clrnum False it returns the SKIN_COLOR value stored in
    ''' MDIItax.Msfg_UserInfo. With save_clrnum True it stores selected_clrnum under that key and
    ''' returns 2.
    ''' </summary>
    Public Function gridclr_selected_inskinbook(ByVal save_clrnum As Boolean, Optional ByVal selected_clrnum As Integer = 0) As Integer
        On Error GoTo lastline

        Dim name_info_str As String = ""
        ' 2 is returned when saving, when no colour is stored, or when an error happens before the
        ' read value is assigned.
        gridclr_selected_inskinbook = 2

        If save_clrnum = False Then
            '1. Get gridcolor
            GetCompInfoFromGrid(MDIItax.Msfg_UserInfo, "SKIN_COLOR", name_info_str, "", Nothing)


            If Trim(name_info_str) <> "" Then
                ' Val reads only the leading numeric part of the text, so a non-numeric stored
                ' value gives 0.
                gridclr_selected_inskinbook = Val(name_info_str)
            End If
        Else
            SaveCompInfoToGrid(MDIItax.Msfg_UserInfo, "SKIN_COLOR", CStr(selected_clrnum), "", Nothing, False, False, False)
        End If

        Exit Function
lastline:
        msglog(Err.Description & Space(10) & "gridclr_selected_inskinbook", False, True)
    End Function

    ''' <summary>
    ''' Looks up the colors row whose default column equals clr_num and sets gridbkcolor from that
    ''' row's cellbackcolor. When no row matches, gridbkcolor keeps its previous value. The shared
    ''' rstcolor recordset is opened and closed within this call, so it must be closed on entry.
    ''' </summary>
    Public Sub set_gridbkcolor_var_forskinclr(ByVal clr_num As String)
        On Error GoTo lastline

        ' Single quotes in clr_num are doubled so the value stays inside the SQL string literal.
        ' Only the first returned row is used.
        rstcolor.Open("select * from colors where default ='" & Replace(clr_num, "'", "''") & "'", conothers, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic, -1)
        If Not rstcolor.EOF Then
            gridbkcolor = getcolor(rstcolor.Fields("cellbackcolor").Value)
        End If
        rstcolor.Close()

        Exit Sub
lastline:
        msglog(Err.Description & Space(10) & "set_gridbkcolor_var_forskinclr", False, True)
    End Sub

    Public Sub menu_visibilitybasedon_settings()
        On Error GoTo lastline
        ' The comparison ignores case. Any method other than GSP, including an empty one, takes
        ' the second branch, which shows OFFSET instead of the GSP and web set-off items.
        If UCase(Trim(GST_EretrunUploadMethod("GSTR3B", False))) = "GSP" Then
            frmmain.mnuGST3B_Web(modTB.menu_index(frmmain.mnuGST3B_Web, "TAX_LIABILITY_BREAKUP")).Visible = False
            frmmain.mnuGST3B_Web(modTB.menu_index(frmmain.mnuGST3B_Web, "OFFSET_GSP")).Visible = True
            frmmain.mnuGST3B_Web(modTB.menu_index(frmmain.mnuGST3B_Web, "OFFSET_WEB")).Visible = True
            ' Step numbers shift with whichever optional items are available. For example, with
            ' GSTR3BCASH_GET available and TAX_LIABILITY_BREAKUP not, set-off becomes step 5 and
            ' File step 6.
            If frmmain.mnuGST3B_Web(modTB.menu_index(frmmain.mnuGST3B_Web, "GSTR3BCASH_GET")).Available Then
                If frmmain.mnuGST3B_Web(modTB.menu_index(frmmain.mnuGST3B_Web, "TAX_LIABILITY_BREAKUP")).Available Then
                    frmmain.mnuGST3B_Web(modTB.menu_index(frmmain.mnuGST3B_Web, "FILE")).Text = "7. File"
                    frmmain.mnuGST3B_Web(modTB.menu_index(frmmain.mnuGST3B_Web, "TAX_LIABILITY_BREAKUP")).Text = "6. Tax Liability breakup (optional)"
                Else
                    frmmain.mnuGST3B_Web(modTB.menu_index(frmmain.mnuGST3B_Web, "FILE")).Text = "6. File"
                End If
                frmmain.mnuGST3B_Web(modTB.menu_index(frmmain.mnuGST3B_Web, "OFFSET_GSP")).Text = "5. Set-off Liability"
            Else
                If frmmain.mnuGST3B_Web(modTB.menu_index(frmmain.mnuGST3B_Web, "TAX_LIABILITY_BREAKUP")).Available Then
                    frmmain.mnuGST3B_Web(modTB.menu_index(frmmain.mnuGST3B_Web, "FILE")).Text = "6. File"
                    frmmain.mnuGST3B_Web(modTB.menu_index(frmmain.mnuGST3B_Web, "TAX_LIABILITY_BREAKUP")).Text = "5. Tax Liability breakup (optional)"
                Else
                    frmmain.mnuGST3B_Web(modTB.menu_index(frmmain.mnuGST3B_Web, "FILE")).Text = "5. File"
                End If
                frmmain.mnuGST3B_Web(modTB.menu_index(frmmain.mnuGST3B_Web, "OFFSET_GSP")).Text = "4. Set-off Liability"
            End If

            ' In GSP mode the plain OFFSET item is hidden; OFFSET_GSP and OFFSET_WEB take its
            ' place.
            frmmain.mnuGST3B_Web(modTB.menu_index(frmmain.mnuGST3B_Web, "OFFSET")).Visible = False

        Else
            frmmain.mnuGST3B_Web(modTB.menu_index(frmmain.mnuGST3B_Web, "OFFSET")).Visible = True
            frmmain.mnuGST3B_Web(modTB.menu_index(frmmain.mnuGST3B_Web, "OFFSET_GSP")).Visible = False
            frmmain.mnuGST3B_Web(modTB.menu_index(frmmain.mnuGST3B_Web, "OFFSET_WEB")).Visible = False

            If frmmain.mnuGST3B_Web(modTB.menu_index(frmmain.mnuGST3B_Web, "TAX_LIABILITY_BREAKUP")).Available Then
                frmmain.mnuGST3B_Web(modTB.menu_index(frmmain.mnuGST3B_Web, "TAX_LIABILITY_BREAKUP")).Text = "4. Tax Liability breakup (optional)"
                frmmain.mnuGST3B_Web(modTB.menu_index(frmmain.mnuGST3B_Web, "FILE")).Text = "5. File"
            Else
                ' Without the breakup item, File is step 4 from 2020 on and step 3 before that.
                If ay_First_part >= 2020 Then
                    frmmain.mnuGST3B_Web(modTB.menu_index(frmmain.mnuGST3B_Web, "FILE")).Text = "4. File"
                Else
                    frmmain.mnuGST3B_Web(modTB.menu_index(frmmain.mnuGST3B_Web, "FILE")).Text = "3. File"
                End If

            End If

            ' GSTR3BCASH_GET is hidden only in this branch. The GSP branch reads its availability
            ' but does not change it.
            frmmain.mnuGST3B_Web(modTB.menu_index(frmmain.mnuGST3B_Web, "GSTR3BCASH_GET")).Visible = False
        End If

        Exit Sub
lastline:
        msglog(Err.Description & Space(10) & "menu_visibilitybasedon_settings", False, True)
    End Sub

End Module
