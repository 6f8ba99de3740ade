' Decides which return-step items of the frmfbt context menu are shown for one row of
' frmfbt.msfg1. It first hides every step item and then shows again only those whose same-keyed
' item is Available in the menu that Returnmenuname gives for the row's form. The row's step text
' in column 4 chooses the items. The local enbl records whether any step item was re-shown, and
' the closing block uses it with column 4 to set the copy and paste items and the caller's
' ShowMenu flag. Any runtime error goes to a handler that shows and logs the message.
Imports System.Data.OleDb
Imports System.IO

Partial Module modFunction4

 ''' <summary>
 ''' ShowMenu is set to False only when column 4 reads "Completed"; on every other path the caller's
 ''' value is left as it came in.
 ''' </summary>
 Public Sub MEnuVisibltyBasdOnRTNstp(ByVal row As Integer, Optional ByRef ShowMenu As Boolean = True)
        ' Assigning Nothing to a Boolean gives False, so enbl stays False until some branch
        ' re-shows a step item.
        Dim enbl As Boolean = Nothing
        ' Any runtime error jumps to ErrHandler, for example a row outside the grid or a failed
        ' late-bound lookup on menu_item. Items already hidden by then stay hidden.
        On Error GoTo ErrHandler
        Dim frm As String
        Dim frm_statementa As String = ""
        Dim frm1 As String = ""
        ' Declared as Object so that the later menu_item(...).Available lookups bind at run time.
        ' They work only once Returnmenuname has put an indexable menu into it.
        Dim menu_item As Object = ""


        ' Every step item is hidden first, so nothing shown for a previously selected row carries
        ' over. The branches below only ever set Visible to True.
        frmfbt.mnuRetunstps(menu_index(frmfbt.mnuRetunstps, "SAVE")).Visible = False
        frmfbt.mnuRetunstps(menu_index(frmfbt.mnuRetunstps, "SUBMIT")).Visible = False

        frmfbt.mnuRetunstps(menu_index(frmfbt.mnuRetunstps, "FILE")).Visible = False
        frmfbt.mnuRetunstps(menu_index(frmfbt.mnuRetunstps, "RECONCILE")).Visible = False

        frmfbt.mnuRetunstps(menu_index(frmfbt.mnuRetunstps, "GETDATAGSTN")).Visible = False
        frmfbt.mnuRetunstps(menu_index(frmfbt.mnuRetunstps, "PAYMENT")).Visible = False
        frmfbt.mnuRetunstps(menu_index(frmfbt.mnuRetunstps, "OFFSET")).Visible = False
        frmfbt.mnuRetunstps(menu_index(frmfbt.mnuRetunstps, "OFFSET_GSP")).Visible = False
        frmfbt.mnuRetunstps(menu_index(frmfbt.mnuRetunstps, "OFFSET_WEB")).Visible = False
        frmfbt.mnuRetunstps(menu_index(frmfbt.mnuRetunstps, "2BGETDATAGSTN")).Visible = False
        frmfbt.mnuRetunstps(menu_index(frmfbt.mnuRetunstps, "2BQRTR_GETDATAGSTN")).Visible = False

        ' Restores the default caption, because the "Save/ e-Pay/ Set-off/ File" branch renames
        ' this item to "e-Payment / Set-off Liability".
        frmfbt.mnuRetunstps(menu_index(frmfbt.mnuRetunstps, "OFFSET")).Text = "Set-off Liability"
        frmfbt.mnuRetunstps(menu_index(frmfbt.mnuRetunstps, "Prepareonline")).Visible = False
        frmfbt.mnu_gstr2A_data.Visible = False
        frmfbt.mnu_gstr2B_data.Visible = False
        ' When GST_Software is 0 everything stays hidden, and the copy and paste items and
        ' ShowMenu are left unchanged.
        If GST_Software = 0 Then Exit Sub

        Dim ret1 As String
        ' In a child window the step logic is skipped entirely, enbl stays False, and only the
        ' closing copy and paste block runs.
        If inchildwindow = False Then
            ret1 = "File"
            ' Column 27 text goes through getSpaceColSpecialStringValues with key "DATFILE" and
            ' then getArgColVal with "File". A "Form_" prefix is then removed in any letter case,
            ' so "form_GSTR3B" becomes "GSTR3B".
            frm1 = Trim(Replace(getArgColVal(ret1, getSpaceColSpecialStringValues(Trim(frmfbt.msfg1.get_TextMatrix(row, 27)), "DATFILE", 0)), "Form_", "", 1, -1, CompareMethod.Text))
            ' An empty form code returns before the closing block, so the copy and paste items
            ' keep whatever state they had.
            If Trim(frm1) = "" Then Exit Sub
            ' Step items are offered only while the grid's current column is 4.
            If frmfbt.msfg1.Col = 4 Then
                frm_statementa = GetAplcbleFormsList()
                If frm_statementa <> "" Then
                    ' Mid from position 5 drops the first four characters, so "GSTR3B" gives "3B".
                    ' "2B" is then folded into "2" so that it is looked up as form 2.
                    frm = Mid(frm1, 5)
                    If frm = "2B" Then frm = "2"
                    ' Both the list and the code are wrapped in commas, so only whole entries
                    ' match. With the list "1,3B,9", ",1,3B,9," contains ",3B," but a code of "3"
                    ' finds no ",3," and returns.
                    If InStr(1, "," & frm_statementa & ",", "," & frm & ",") = 0 Then Exit Sub
                    Returnmenuname(frm, menu_item)
                    ' A GSTR3B row still at "e-Return Upload/Submit" is renamed to "Save/ e-Pay/
                    ' Set-off/ File" before the branch chain runs. It therefore takes the last
                    ' branch below, after GSTSave and setflags_forfile_edit(False) have been
                    ' called.
                    If UCase(Trim(frm1)) = "GSTR3B" And UCase(Trim(frmfbt.msfg1.get_TextMatrix(row, 4))) = UCase(Trim("e-Return Upload/Submit")) Then
                        If row >= 0 Then frmfbt.msfg1.set_TextMatrix(row, 4, "Save/ e-Pay/ Set-off/ File")
                        GSTSave()
                        setflags_forfile_edit(False)
                    End If
                    ' The branches compare column 4 with the step captions case-insensitively, and
                    ' only the first match runs. Each item shown mirrors the Available flag of the
                    ' item with the same key in menu_item.
                    If UCase(Trim(frmfbt.msfg1.get_TextMatrix(row, 4))) = UCase(Trim("e-Return Upload")) Then
                        ' GSTR9C takes its own branch only when GST_Software is 1; otherwise it
                        ' falls to the Else, which applies the same Save check.
                        If UCase(Trim(frm1)) = "GSTR9A" Or UCase(Trim(frm1)) = "GSTR9" Then
                            If menu_item(menu_index(menu_item, "SAVE")).Available = True Then
                                frmfbt.mnuRetunstps(menu_index(frmfbt.mnuRetunstps, "SAVE")).Visible = True
                                enbl = True
                            End If
                        ElseIf UCase(Trim(frm1)) = "GSTR9C" And GST_Software = 1 Then
                            If menu_item(menu_index(menu_item, "SAVE")).Available = True Then
                                frmfbt.mnuRetunstps(menu_index(frmfbt.mnuRetunstps, "SAVE")).Visible = True
                                enbl = True
                            End If
                        Else
                            If menu_item(menu_index(menu_item, "SAVE")).Available = True Then
                                frmfbt.mnuRetunstps(menu_index(frmfbt.mnuRetunstps, "SAVE")).Visible = True
                                enbl = True
                            End If
                        End If
                    ElseIf UCase(Trim(frmfbt.msfg1.get_TextMatrix(row, 4))) = UCase(Trim("Prepare online")) Then
                        ' The Prepareonline item is shown when the form's SAVE item is Available;
                        ' the form menu has no separate key checked for it.
                        If menu_item(menu_index(menu_item, "SAVE")).Available = True Then
                            frmfbt.mnuRetunstps(menu_index(frmfbt.mnuRetunstps, "Prepareonline")).Visible = True
                            enbl = True
                        End If
                    ElseIf UCase(Trim(frmfbt.msfg1.get_TextMatrix(row, 4))) = UCase(Trim("e-Return Upload/Submit")) Then
                        If menu_item(menu_index(menu_item, "SAVE")).Available = True Then
                            frmfbt.mnuRetunstps(menu_index(frmfbt.mnuRetunstps, "SAVE")).Visible = True
                            enbl = True
                        End If
                        If menu_item(menu_index(menu_item, "SUBMIT")).Available = True Then
                            frmfbt.mnuRetunstps(menu_index(frmfbt.mnuRetunstps, "SUBMIT")).Visible = True
                            enbl = True
                        End If
                    ElseIf UCase(Trim(frmfbt.msfg1.get_TextMatrix(row, 4))) = UCase(Trim("Download GSTR-2A")) Then
                        ' For the "GSTANNUAL" setup the decision comes from frmmain's mnusubGSTR9
                        ' item "GETDATA2A_ANNUAL", and the separate mnu_gstr2A_data item is shown
                        ' instead of a step-list item.
                        If special_sw_name = "GSTANNUAL" And frmmain.mnusubGSTR9.Item(menu_index(frmmain.mnusubGSTR9, "GETDATA2A_ANNUAL")).Available Then
                            frmfbt.mnu_gstr2A_data.Text = "Download GSTR-2A data"
                            frmfbt.mnu_gstr2A_data.Visible = True
                            enbl = True
                        Else
                            If menu_item(menu_index(menu_item, "GETDATAGSTN")).Available = True Then
                                frmfbt.mnuRetunstps(menu_index(frmfbt.mnuRetunstps, "GETDATAGSTN")).Text = "Download GSTR-2A data"
                                frmfbt.mnuRetunstps(menu_index(frmfbt.mnuRetunstps, "GETDATAGSTN")).Visible = True
                                enbl = True
                            End If
                        End If
                    ElseIf UCase(Trim(frmfbt.msfg1.get_TextMatrix(row, 4))) = UCase(Trim("Download GSTR-2A/2B")) Then
                        If menu_item(menu_index(menu_item, "GETDATAGSTN")).Available = True Then
                            ' A doubled ampersand shows as one literal "&" in a menu caption
                            ' rather than marking an access key.
                            frmfbt.mnuRetunstps(menu_index(frmfbt.mnuRetunstps, "GETDATAGSTN")).Text = "Download && import to software -  GSTR-2A"
                            frmfbt.mnuRetunstps(menu_index(frmfbt.mnuRetunstps, "GETDATAGSTN")).Visible = True
                            enbl = True
                        End If
                        If menu_item(menu_index(menu_item, "2BGETDATAGSTN")).Available = True Then
                            frmfbt.mnuRetunstps(menu_index(frmfbt.mnuRetunstps, "2BGETDATAGSTN")).Visible = True
                            enbl = True
                        End If
                        If menu_item(menu_index(menu_item, "2BQRTR_GETDATAGSTN")).Available = True Then
                            frmfbt.mnuRetunstps(menu_index(frmfbt.mnuRetunstps, "2BQRTR_GETDATAGSTN")).Visible = True
                            enbl = True
                        End If
                    ElseIf UCase(Trim(frmfbt.msfg1.get_TextMatrix(row, 4))) = UCase(Trim("Download GSTR-2B")) Then
                        ' AndAlso means the frmmain item is read only for the "GSTANNUAL" setup.
                        If special_sw_name = "GSTANNUAL" AndAlso frmmain._mnusubGSTR9_26.Available Then
                            frmfbt.mnu_gstr2B_data.Text = "Download GSTR-2B data"
                            frmfbt.mnu_gstr2B_data.Visible = True
                            enbl = True
                        Else
                            If menu_item(menu_index(menu_item, "2BGETDATAGSTN")).Available = True Then
                                frmfbt.mnuRetunstps(menu_index(frmfbt.mnuRetunstps, "2BGETDATAGSTN")).Visible = True
                                frmfbt.mnuRetunstps(menu_index(frmfbt.mnuRetunstps, "2BGETDATAGSTN")).Text = "Download && import - GSTR-2B"
                                enbl = True
                            End If
                        End If
                        ' The quarterly item is checked after either branch above, so it can
                        ' appear next to the annual mnu_gstr2B_data item too.
                        If menu_item(menu_index(menu_item, "2BQRTR_GETDATAGSTN")).Available = True Then
                            frmfbt.mnuRetunstps(menu_index(frmfbt.mnuRetunstps, "2BQRTR_GETDATAGSTN")).Visible = True
                            ' Space(36) indents the caption by 36 spaces ahead of "- GSTR-2B
                            ' Quarterly".
                            frmfbt.mnuRetunstps(menu_index(frmfbt.mnuRetunstps, "2BQRTR_GETDATAGSTN")).Text = Space(36) & "- GSTR-2B Quarterly"
                            enbl = True
                        End If
                    ElseIf UCase(Trim(frmfbt.msfg1.get_TextMatrix(row, 4))) = UCase(Trim("Reconcile/e-Return Upload")) Then
                        If menu_item(menu_index(menu_item, "RECONCILE")).Available = True Then
                            frmfbt.mnuRetunstps(menu_index(frmfbt.mnuRetunstps, "RECONCILE")).Visible = True
                            enbl = True
                        End If
                        If menu_item(menu_index(menu_item, "SAVE")).Available = True Then
                            frmfbt.mnuRetunstps(menu_index(frmfbt.mnuRetunstps, "SAVE")).Visible = True
                            enbl = True
                        End If
                    ElseIf UCase(Trim(frmfbt.msfg1.get_TextMatrix(row, 4))) = UCase(Trim("Reconcile")) Then
                        If menu_item(menu_index(menu_item, "RECONCILE")).Available = True Then
                            frmfbt.mnuRetunstps(menu_index(frmfbt.mnuRetunstps, "RECONCILE")).Visible = True
                            enbl = True
                        End If
                    ElseIf UCase(Trim(frmfbt.msfg1.get_TextMatrix(row, 4))) = UCase(Trim("e-Payment/Set-off Liability")) Then
                        If menu_item(menu_index(menu_item, "PAYMENT")).Available = True Then
                            frmfbt.mnuRetunstps(menu_index(frmfbt.mnuRetunstps, "PAYMENT")).Visible = True
                            enbl = True
                        End If
                        If menu_item(menu_index(menu_item, "OFFSET")).Available = True Then
                            frmfbt.mnuRetunstps(menu_index(frmfbt.mnuRetunstps, "OFFSET")).Visible = True
                            enbl = True
                        End If
                    ElseIf UCase(Trim(frmfbt.msfg1.get_TextMatrix(row, 4))) = UCase(Trim("File")) Then
                        If menu_item(menu_index(menu_item, "FILE")).Available = True Then
                            frmfbt.mnuRetunstps(menu_index(frmfbt.mnuRetunstps, "FILE")).Visible = True
                            enbl = True
                        End If
                    ElseIf UCase(Trim(frmfbt.msfg1.get_TextMatrix(row, 4))) = UCase(Trim("e-Return Upload/File")) Then
                        ' Save and File are each decided through the same three-way form split as
                        ' the "e-Return Upload" step.
                        If UCase(Trim(frm1)) = "GSTR9A" Or UCase(Trim(frm1)) = "GSTR9" Then
                            If menu_item(menu_index(menu_item, "SAVE")).Available = True Then
                                frmfbt.mnuRetunstps(menu_index(frmfbt.mnuRetunstps, "SAVE")).Visible = True
                                enbl = True
                            End If
                        ElseIf UCase(Trim(frm1)) = "GSTR9C" And GST_Software = 1 Then
                            If menu_item(menu_index(menu_item, "SAVE")).Available = True Then
                                frmfbt.mnuRetunstps(menu_index(frmfbt.mnuRetunstps, "SAVE")).Visible = True
                                enbl = True
                            End If
                        Else
                            If menu_item(menu_index(menu_item, "SAVE")).Available = True Then
                                frmfbt.mnuRetunstps(menu_index(frmfbt.mnuRetunstps, "SAVE")).Visible = True
                                enbl = True
                            End If
                        End If
                        If UCase(Trim(frm1)) = "GSTR9A" Or UCase(Trim(frm1)) = "GSTR9" Then
                            If menu_item(menu_index(menu_item, "FILE")).Available = True Then
                                frmfbt.mnuRetunstps(menu_index(frmfbt.mnuRetunstps, "FILE")).Visible = True
                                enbl = True
                            End If
                        ElseIf UCase(Trim(frm1)) = "GSTR9C" And GST_Software = 1 Then
                            If menu_item(menu_index(menu_item, "FILE")).Available = True Then
                                frmfbt.mnuRetunstps(menu_index(frmfbt.mnuRetunstps, "FILE")).Visible = True
                                enbl = True
                            End If
                        Else
                            If menu_item(menu_index(menu_item, "FILE")).Available = True Then
                                frmfbt.mnuRetunstps(menu_index(frmfbt.mnuRetunstps, "FILE")).Visible = True
                                enbl = True
                            End If
                        End If
                    ElseIf UCase(Trim(frmfbt.msfg1.get_TextMatrix(row, 4))) = UCase(Trim("Save/ e-Pay/ Set-off/ File")) Then
                        If menu_item(menu_index(menu_item, "SAVE")).Available = True Then
                            frmfbt.mnuRetunstps(menu_index(frmfbt.mnuRetunstps, "SAVE")).Visible = True
                            enbl = True
                        End If
                        ' Called after Save is decided and before the set-off and File items. The
                        ' lines that follow only set items visible, so they can add to what it
                        ' leaves but never hide it.
                        menu_visibilitybasedon_settings()
                        If menu_item(menu_index(menu_item, "OFFSET")).Available = True Then
                            frmfbt.mnuRetunstps(menu_index(frmfbt.mnuRetunstps, "OFFSET")).Visible = True
                            ' This caption change lasts until the next call, which puts back
                            ' "Set-off Liability" near the top.
                            frmfbt.mnuRetunstps(menu_index(frmfbt.mnuRetunstps, "OFFSET")).Text = "e-Payment / Set-off Liability"
                            enbl = True
                        End If
                        If menu_item(menu_index(menu_item, "OFFSET_GSP")).Available = True Then
                            frmfbt.mnuRetunstps(menu_index(frmfbt.mnuRetunstps, "OFFSET_GSP")).Visible = True
                            enbl = True
                        End If
                        If menu_item(menu_index(menu_item, "OFFSET_WEB")).Available = True Then
                            frmfbt.mnuRetunstps(menu_index(frmfbt.mnuRetunstps, "OFFSET_WEB")).Visible = True
                            enbl = True
                        End If
                        If menu_item(menu_index(menu_item, "FILE")).Available = True Then
                            frmfbt.mnuRetunstps(menu_index(frmfbt.mnuRetunstps, "FILE")).Visible = True
                            enbl = True
                        End If
                    End If
                End If
            End If
        End If

        ' An empty step shows copy and paste. This is also reached when the step block was
        ' skipped, for instance in a child window or when column 4 is not current.
        If Trim(frmfbt.msfg1.get_TextMatrix(row, 4)) = "" Then
            frmfbt.mnucpy.Visible = True
            frmfbt.mnupst.Visible = True
        Else
            ' A "Completed" row tells the caller not to show the menu and leaves copy and paste as
            ' they were.
            If UCase(Trim(frmfbt.msfg1.get_TextMatrix(row, 4))) = UCase(Trim("Completed")) Then
                ShowMenu = False
            Else
                ' Copy and paste are hidden only when some step item was re-shown; otherwise their
                ' previous state is kept.
                If enbl Then
                    frmfbt.mnucpy.Visible = False
                    frmfbt.mnupst.Visible = False
                End If
            End If
        End If

        ' Stops the normal path from running on into the handler.
        Exit Sub
ErrHandler:
        ' The message shows the error text followed by ten spaces and the procedure name. The same
        ' text is passed to msglog, and the sub then ends without Resume, so the remaining steps
        ' do not run.
        MsgBox(Err.Description & Space(10) & "MEnuVisibltyBasdOnRTNstp")
        msglog(Err.Description & Space(10) & "MEnuVisibltyBasdOnRTNstp", False, True)
    End Sub

End Module
