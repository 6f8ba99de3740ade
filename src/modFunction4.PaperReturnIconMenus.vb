' Decides which entries of the GST paper return submenu are shown. It checks whether each return's
' web menu and that return's full paper return entry are available, then shows a popup, opens the
' single qualifying return, or only reports whether any entry qualified. A second routine switches
' the paper return menu caption according to the saved e-return status. A third unloads
' intermediate grids listed by index. Each routine logs any error together with its own name
' through msglog.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Partial Module modFunction4


    Public Sub PAPER_RTN_Icon_Mnus(Optional ByRef chkiconvsbleonly As Boolean = False)
        On Error GoTo 1000

        Dim aplcbletype, i As String
        Dim Counter As Integer
        Dim Aplctmp As String = ""
        Dim MNUNAME As Object = Nothing
        Dim UsrTyp As String = ""
        ' GSTR1 starts visible and is hidden again further down only under a specific condition;
        ' the other entries are reset to hidden so that only qualifying ones reappear.
        TelvaNix.frmmain.mnusubGSTPapertrn.Item(menu_index(TelvaNix.frmmain.mnusubGSTPapertrn, "GSTR1_FULL")).Visible = True
        For Counter = 2 To 7
            TelvaNix.frmmain.mnusubGSTPapertrn.Item(menu_index(TelvaNix.frmmain.mnusubGSTPapertrn, "GSTR" & Counter & "_FULL")).Visible = False
        Next
        For Counter = 1 To 4
            TelvaNix.frmmain.mnusubGSTPapertrn.Item(menu_index(TelvaNix.frmmain.mnusubGSTPapertrn, "GSTRCMP_FULL" & Counter)).Visible = False
        Next
        TelvaNix.frmmain.mnusubGSTPapertrn.Item(menu_index(TelvaNix.frmmain.mnusubGSTPapertrn, "GSTR3B_FULL")).Visible = False
        ' Returnmenuname fills MNUNAME with the menu array of form Counter, and its full paper
        ' return entry decides whether the form qualifies. For example, if forms 1 and 3 qualify,
        ' Aplctmp becomes ",1,3".
        For Counter = 1 To 7
            If TelvaNix.frmmain.mnusubGstForms.Item(menu_index(TelvaNix.frmmain.mnusubGstForms, "GSTR" & Counter & "_ERET_WEB")).Available Then
                Call Returnmenuname(CStr(Counter), MNUNAME)
                If MNUNAME(menu_index(MNUNAME, "PAPR_RTRN_FULL")).Available = True Then
                    Aplctmp = Aplctmp & "," & Counter
                    TelvaNix.frmmain.mnusubGSTPapertrn.Item(menu_index(TelvaNix.frmmain.mnusubGSTPapertrn, "GSTR" & Counter & "_FULL")).Visible = True
                End If
            End If
        Next
        ' A qualifying composition type adds the bare token "CMP" without its number. UsrTyp keeps
        ' the last qualifying Counter and is later passed on to the click handler.
        For Counter = 1 To 4
            If TelvaNix.frmmain.mnusubGstForms.Item(menu_index(TelvaNix.frmmain.mnusubGstForms, "GSTRCMP" & Counter & "_ERET_WEB")).Available Then
                Call Returnmenuname("CMP" & Counter, MNUNAME)
                If MNUNAME(menu_index(MNUNAME, "PAPR_RTRN_FULL")).Available = True Then
                    UsrTyp = Counter
                    Aplctmp = Aplctmp & ",CMP"
                    TelvaNix.frmmain.mnusubGSTPapertrn.Item(menu_index(TelvaNix.frmmain.mnusubGSTPapertrn, "GSTRCMP_FULL" & Counter)).Visible = True
                End If
            End If
        Next
        If TelvaNix.frmmain.mnusubGstForms.Item(menu_index(TelvaNix.frmmain.mnusubGstForms, "GSTR3B_PREPAREONLINE")).Available Then
            If TelvaNix.frmmain.mnuGST3B_Web.Item(menu_index(TelvaNix.frmmain.mnuGST3B_Web, "PAPR_RTRN_FULL")).Available Then
                TelvaNix.frmmain.mnusubGSTPapertrn.Item(menu_index(TelvaNix.frmmain.mnusubGSTPapertrn, "GSTR3B_FULL")).Visible = True
                Aplctmp = Aplctmp & ",3B"
            End If
        End If
        TelvaNix.frmmain.mnusubGSTPapertrn.Item(menu_index(TelvaNix.frmmain.mnusubGSTPapertrn, "GSTR9A")).Visible = False
        TelvaNix.frmmain.mnusubGSTPapertrn.Item(menu_index(TelvaNix.frmmain.mnusubGSTPapertrn, "GSTR9_FULL")).Visible = False
        TelvaNix.frmmain.mnusubGSTPapertrn.Item(menu_index(TelvaNix.frmmain.mnusubGSTPapertrn, "GSTR9C_FULL")).Visible = False
        TelvaNix.frmmain.mnusubGSTPapertrn.Item(menu_index(TelvaNix.frmmain.mnusubGSTPapertrn, "GSTR4ANNUAL_FULL")).Visible = False

        ' Annual forms are considered only in this mode. The caption evaluated from msfg1 selects
        ' which annual group is checked.
        If special_sw_name = "GSTANNUAL" Then
            aplcbletype = get_result_from_formula(TelvaNix.frmmain.msfg1, GetGlobalConstantValue("GC_GSTR9_9A_CAPTION", ""))

            If aplcbletype = "GSTR-9A" Then
                If TelvaNix.frmmain.mnusubGSTR9.Item(menu_index(TelvaNix.frmmain.mnusubGSTR9, "PAPR_RTRN_FULL")).Available Then
                    TelvaNix.frmmain.mnusubGSTPapertrn.Item(menu_index(TelvaNix.frmmain.mnusubGSTPapertrn, "GSTR9A")).Visible = True
                    Aplctmp = Aplctmp & ",9A"
                End If
            ElseIf aplcbletype = "GSTR-9/9C" Then
                If TelvaNix.frmmain.mnusubGSTR9.Item(menu_index(TelvaNix.frmmain.mnusubGSTR9, "PAPR_RTRN_FULL")).Available Then
                    TelvaNix.frmmain.mnusubGSTPapertrn.Item(menu_index(TelvaNix.frmmain.mnusubGSTPapertrn, "GSTR9_FULL")).Visible = True
                    Aplctmp = Aplctmp & ",9"
                End If
                If TelvaNix.frmmain.mnusubGSTR9C.Item(menu_index(TelvaNix.frmmain.mnusubGSTR9C, "PAPR_RTRN_FULL")).Available Then
                    TelvaNix.frmmain.mnusubGSTPapertrn.Item(menu_index(TelvaNix.frmmain.mnusubGSTPapertrn, "GSTR9C_FULL")).Visible = True
                    Aplctmp = Aplctmp & ",9C"
                End If
            ElseIf aplcbletype = "GSTR-4" Then
                If TelvaNix.frmmain.mnusubGSTR4Annual_Arr.Item(menu_index(TelvaNix.frmmain.mnusubGSTR4Annual_Arr, "PAPR_RTRN_FULL")).Available Then
                    TelvaNix.frmmain.mnusubGSTPapertrn.Item(menu_index(TelvaNix.frmmain.mnusubGSTPapertrn, "GSTR4ANNUAL_FULL")).Visible = True
                    Aplctmp = Aplctmp & ",4"
                End If
            End If
        End If


        ' Drops the leading comma, so ",1,3" becomes "1,3"; an empty string stays empty.
        Aplctmp = Mid(Aplctmp, 2)
        ' GSTR1 is hidden when either its web menu or its full paper return entry is unavailable,
        ' but only if some other entry qualified. When nothing qualified, the GSTR1 entry stays
        ' visible.
        If (Not TelvaNix.frmmain.mnusubGstForms.Item(menu_index(TelvaNix.frmmain.mnusubGstForms, "GSTR1_ERET_WEB")).Available Or Not TelvaNix.frmmain.mnuGSTR1ereturnArr.Item(menu_index(TelvaNix.frmmain.mnuGSTR1ereturnArr, "PAPR_RTRN_FULL")).Available) And Not Trim(Aplctmp) = "" Then
            TelvaNix.frmmain.mnusubGSTPapertrn.Item(menu_index(TelvaNix.frmmain.mnusubGSTPapertrn, "GSTR1_FULL")).Visible = False
        End If
        If chkiconvsbleonly = False Then
            ' A comma means two or more qualifying entries, so the GST return popup opens just
            ' below the toolbar. The FBT form's toolbar is used when that form is active, and the
            ' main toolbar otherwise.
            If InStr(1, Aplctmp, ",") > 0 Then
                If UCase(Trim(CurActiveForm)) = "FRMFBT" Then
                    ShowPopupMenu(frmfbt.Toolbar1.Left + setleftpos(frmfbt.Toolbar1, 6), frmfbt.Toolbar1.Top + frmfbt.Toolbar1.Height + 24, TelvaNix.frmmain, TelvaNix.frmmain.mnuGST_RETURN.Item(0), False)
                Else
                    ShowPopupMenu(TelvaNix.frmmain.Toolbar(1).Left + setleftpos(TelvaNix.frmmain.Toolbar(1), 9), TelvaNix.frmmain.Toolbar(1).Top + TelvaNix.frmmain.Toolbar(1).Height + 24, TelvaNix.frmmain, TelvaNix.frmmain.mnuGST_RETURN.Item(0), False)
                End If
            Else
                ' A single token is turned into a form name, for example "3B" gives "GSTR3B" and
                ' "CMP" gives "GSTRCMP" together with UsrTyp. An empty Aplctmp passes just "GSTR".
                Call mnuPaperReturn_Click_Event("GSTR" & Trim(Aplctmp), True, UsrTyp)
            End If
        Else
            ' In check-only mode the ByRef flag is overwritten, so the caller learns whether any
            ' paper return entry qualified.
            If Trim(Aplctmp) <> "" Then
                chkiconvsbleonly = True
            Else
                chkiconvsbleonly = False
            End If
        End If
        Exit Sub
1000:
        msglog(Err.Description & Space(10) & "PAPER_RTN_Icon_Mnus", False, True)
    End Sub

    Public Sub Papr_RTN_ChngsMnuBasdOnSts(ByVal FormName As String)
        On Error GoTo 1000
        ' A saved status of "P" or "PE" gives the "Paper Return - All data" caption with True; any
        ' other status gives "Paper return" with False. The status is fetched twice with the same
        ' arguments.
        If CheckGST_EreturnStatus(FormName, "SAVE", -1) = "P" Or CheckGST_EreturnStatus(FormName, "SAVE", -1) = "PE" Then
            PaprRTN_ChngsMnuVisble(FormName, "Paper Return - All data", True)
        Else
            PaprRTN_ChngsMnuVisble(FormName, "Paper return", False)
        End If

        Exit Sub
1000:
        msglog(Err.Description & Space(10) & "Papr_RTN_ChngsMnuBasdOnSts", False, True)
    End Sub
    Public Sub UnloadInterGrids(ByVal GridIndexStr As String)
        On Error GoTo 1000
        Dim GridIndexArr() As String
        Dim i As Integer
        GridIndexArr = Split(GridIndexStr, ",")
        'ubound,lbound error occurs when the GridIndexStr is empty

        For i = LBound(GridIndexArr) To If(GridIndexStr = "", -1, UBound(GridIndexArr))
            ' Blank or whitespace-only items, such as those produced by ",," in the list, are
            ' skipped. Each remaining item is passed to Unload as a string index.
            If Trim(GridIndexArr(i)) <> "" Then
                TelvaNix.frmmain.MsfgInter.Unload(GridIndexArr(i))
            End If
        Next
        Erase GridIndexArr
        Exit Sub
1000:
        msglog(Err.Description & Space(10) & "UnloadInterGrids", False, True)
    End Sub

End Module
