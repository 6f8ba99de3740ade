' Decides which e-return entries of the GST return menu to show, based on which GST forms and
' their SAVE menus are available, and acts on the result. It resets the entries, then builds a
' comma-separated list of the returns that qualify (numbered GSTR forms, composition forms, 3B, 1A
' and, under the annual setting, 9A, 9/9C or 4). With one entry it opens that return's save action
' directly, and with several it pops up the menu under the toolbar. A caller can pass True to only
' ask, through the same ByRef flag, whether any return qualifies.
Partial Module modFunction4
    ''' <summary>
    ''' When chkiconvsbleonly is True no menu or action is triggered, and on exit the flag is True
    ''' only if at least one return qualified.
    ''' </summary>
    Public Sub E_RTN_Icon_Mnus(Optional ByRef chkiconvsbleonly As Boolean = False)
        On Error GoTo ErrHandler
        Dim ctr As Integer
        Dim mymnu As Object
        Dim Gstrcount As String
        Dim cmpno As String
        Dim TaxCalStu As String
        cmpno = ""
        mymnu = Nothing
        Gstrcount = ""
        ' GSTR1 starts visible and every other entry starts hidden, so only entries that pass the
        ' checks below end up shown.
        frmmain.mnusubGSTErtrn.Item(menu_index(frmmain.mnusubGSTErtrn, "GSTR1")).Visible = True
        For ctr = 2 To 7
            frmmain.mnusubGSTErtrn.Item(menu_index(frmmain.mnusubGSTErtrn, "GSTR" & ctr)).Visible = False
        Next
        For ctr = 1 To 4
            frmmain.mnusubGSTErtrn.Item(menu_index(frmmain.mnusubGSTErtrn, "GSTRCMP" & ctr)).Visible = False
        Next
        frmmain.mnusubGSTErtrn.Item(menu_index(frmmain.mnusubGSTErtrn, "GSTR3B")).Visible = False
        frmmain.mnusubGSTErtrn.Item(menu_index(frmmain.mnusubGSTErtrn, "GSTR1A")).Visible = False
        For ctr = 1 To 7
            If frmmain.mnusubGstForms.Item(menu_index(frmmain.mnusubGstForms, "GSTR" & ctr & "_ERET_WEB")).Available Then
                ' Returnmenuname fills mymnu with the menu array for this form number, and that
                ' array's SAVE item decides whether the form counts.
                Returnmenuname(ctr, mymnu)
                If mymnu(menu_index(mymnu, "SAVE")).Available = True Then
                    ' Each qualifying form adds a leading comma plus its number, so forms 1 and 3
                    ' give ",1,3".
                    Gstrcount = Gstrcount & "," & ctr
                    frmmain.mnusubGSTErtrn.Item(menu_index(frmmain.mnusubGSTErtrn, "GSTR" & ctr)).Visible = True
                End If
            End If
        Next
        For ctr = 1 To 4
            If frmmain.mnusubGstForms.Item(menu_index(frmmain.mnusubGstForms, "GSTRCMP" & ctr & "_ERET_WEB")).Available Then
                Returnmenuname("CMP" & ctr, mymnu)
                If mymnu(menu_index(mymnu, "SAVE")).Available = True Then
                    Gstrcount = Gstrcount & ",CMP"
                    ' Only the last qualifying composition number is kept, and the list itself
                    ' gets just ",CMP" without the number.
                    cmpno = ctr
                    frmmain.mnusubGSTErtrn.Item(menu_index(frmmain.mnusubGSTErtrn, "GSTRCMP" & ctr)).Visible = True
                End If
            End If

        Next
        'GSTR 3B EPREPARE ONLINE
        If frmmain.mnusubGstForms.Item(menu_index(frmmain.mnusubGstForms, "GSTR3B_PREPAREONLINE")).Available Then
            If frmmain.mnuGST3B_Web.Item(menu_index(frmmain.mnuGST3B_Web, "SAVE")).Available = True Then
                frmmain.mnusubGSTErtrn.Item(menu_index(frmmain.mnusubGSTErtrn, "GSTR3B")).Visible = True
                Gstrcount = Gstrcount & ",3B"
            End If
        End If
        'GSTR1A array
        If frmmain.mnusubGstForms.Item(menu_index(frmmain.mnusubGstForms, "GSTR1A_ERET_WEB")).Available Then
            frmmain.mnusubGSTErtrn.Item(menu_index(frmmain.mnusubGSTErtrn, "GSTR1A")).Visible = True
            Gstrcount = Gstrcount & ",1A"
        End If
        'GSTR9A return
        frmmain.mnusubGSTErtrn.Item(menu_index(frmmain.mnusubGSTErtrn, "GSTR9A")).Visible = False
        frmmain.mnusubGSTErtrn.Item(menu_index(frmmain.mnusubGSTErtrn, "GSTR9")).Visible = False
        frmmain.mnusubGSTErtrn.Item(menu_index(frmmain.mnusubGSTErtrn, "GSTR9C")).Visible = False
        frmmain.mnusubGSTErtrn.Item(menu_index(frmmain.mnusubGSTErtrn, "GSTR4ANNUAL")).Visible = False
        ' The annual branch uses plain assignment rather than appending, so a qualifying annual
        ' return replaces whatever list was built above.
        If special_sw_name = "GSTANNUAL" Then
            TaxCalStu = get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GC_GSTR9_9A_CAPTION", ""))
            If TaxCalStu = "GSTR-9A" Then 'GSTR-9A form button
                If frmmain.mnusubGSTR9.Item(menu_index(frmmain.mnusubGSTR9, "SAVE")).Available = True Then
                    frmmain.mnusubGSTErtrn.Item(menu_index(frmmain.mnusubGSTErtrn, "GSTR9A")).Visible = True
                    Gstrcount = ",9A"
                End If
            ElseIf TaxCalStu = "GSTR-9/9C" Then
                If frmmain.mnusubGSTR9.Item(menu_index(frmmain.mnusubGSTR9, "SAVE")).Available = True Then
                    frmmain.mnusubGSTErtrn.Item(menu_index(frmmain.mnusubGSTErtrn, "GSTR9")).Visible = True
                    Gstrcount = ",9"
                End If
                If frmmain.mnusubGSTR9C.Item(menu_index(frmmain.mnusubGSTR9C, "SAVE")).Available = True Then
                    frmmain.mnusubGSTErtrn.Item(menu_index(frmmain.mnusubGSTErtrn, "GSTR9C")).Visible = True
                    Gstrcount = Gstrcount & ",9C"
                End If
            ElseIf TaxCalStu = "GSTR-4" Then
                If frmmain.mnusubGSTR4Annual_Arr.Item(menu_index(frmmain.mnusubGSTR4Annual_Arr, "SAVE")).Available = True Then
                    frmmain.mnusubGSTErtrn.Item(menu_index(frmmain.mnusubGSTErtrn, "GSTR4ANNUAL")).Visible = True
                    Gstrcount = ",4"
                End If

            End If
        End If
        ' Drops the leading comma, so ",1,3B" becomes "1,3B".
        Gstrcount = Mid(Gstrcount, 2)


        ' GSTR1 stays visible when nothing else qualified, and is hidden only when another return
        ' qualified and GSTR1's own form or SAVE is unavailable.
        If (frmmain.mnusubGstForms.Item(menu_index(frmmain.mnusubGstForms, "GSTR1_ERET_WEB")).Available = False Or frmmain.mnuGSTR1ereturnArr.Item(menu_index(frmmain.mnuGSTR1ereturnArr, "SAVE")).Available = False) And Trim(Gstrcount) <> "" Then
            'GSTR1 array
            frmmain.mnusubGSTErtrn.Item(menu_index(frmmain.mnusubGSTErtrn, "GSTR1")).Visible = False
        End If


        If chkiconvsbleonly = False Then

            ' A comma remains only when two or more returns qualified, and in that case the user
            ' chooses from the popup menu.
            If InStr(1, Gstrcount, ",") > 0 Then
                'FBT form also uses these buttons so there should be a check that which one is active.
                'When Fbt form is active call for this macro then we have to show Fbt toolbar not the frmmain toolbar
                'if that dont check it will give object refrence error for Toolbar by exceeding value
                If UCase(Trim(CurActiveForm)) = "FRMFBT" Then
                    ' The popup is placed below the FBT form's toolbar, offset by setleftpos for
                    ' button 7, because that form reuses these buttons.
                    ShowPopupMenu(frmfbt.Toolbar1.Left + setleftpos(frmfbt.Toolbar1, 7), frmfbt.Toolbar1.Top + frmfbt.Toolbar1.Height + 24, frmmain, frmmain.mnuGST_RETURN.Item(1), False)
                Else
                    ShowPopupMenu(frmmain.Toolbar.Item(1).Left + setleftpos(frmmain.Toolbar.Item(1), 8), frmmain.Toolbar.Item(1).Top + frmmain.Toolbar.Item(1).Height + 24, frmmain, frmmain.mnuGST_RETURN.Item(1), False)
                End If
            Else
                ' A single entry goes straight to the save handler, for example "3B" becomes
                ' "GSTR3B", and "CMP" with cmpno "2" targets composition form 2.
                mnuGSTRereturnArr_Click_Event("GSTR" & Trim(Gstrcount), "SAVE", cmpno, False)
            End If
        Else
            ' In check-only mode the result is reported back through the ByRef flag instead of
            ' acting on it.
            If Trim(Gstrcount) <> "" Then
                chkiconvsbleonly = True
            Else
                chkiconvsbleonly = False

            End If
        End If
        Exit Sub
ErrHandler:
        ' Any runtime error in the menu lookups ends the routine here and is logged with its
        ' description and the routine name.
        msglog(Err.Description & Space(10) & "E_RTN_Icon_Mnus", False, True)
    End Sub

End Module
