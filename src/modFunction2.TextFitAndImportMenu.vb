' Decides whether typed text fits its input box, and which right-click menu items to show for a
' grid on three forms. InputTextFitWithinTxtBox uses txtsettings to measure the text with the
' textbox's font. It compares that width with the box and with the space left on the form, and
' returns False on overflow. Set_XlImport_RightClickMnu_Visibility hides the Excel-import items
' and shows them again from marker strings in grid cells. It also sets the shared rowsel, and on
' frmfbt it uses ShowFilter to gate the filter and sort items. Errors are logged through msglog.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Imports VB = Microsoft.VisualBasic
Partial Module modFunction2

    Public Function InputTextFitWithinTxtBox(ByRef Form1 As Object, ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef txtinput As System.Windows.Forms.TextBox, ByRef InputText As String, ByRef pictooltip As System.Windows.Forms.PictureBox, ByRef dtype As String) As Boolean
        On Error GoTo err_handler
        ' The default is True, so every early exit below reports that the text fits.
        InputTextFitWithinTxtBox = True

        ' m_frmfbt is always skipped, and m_frmforms only when GST_Software is 0; both return True
        ' without measuring anything.
        If ((Form1 Is My.Forms.m_frmforms Or Form1 Is My.Forms.m_frmfbt) And GST_Software = 0) Or Form1 Is My.Forms.m_frmfbt And GST_Software = 1 Then
            Exit Function
        End If
        Dim i As Integer
        ' A trimmed dtype starting with M, N, K, J, D or B sets i to 0, which skips measurement
        ' and returns True. For example, " N12" gives i = 0.
        If (VB.Mid(VB.Trim(dtype), 1, 1) = "M" OrElse VB.Mid(VB.Trim(dtype), 1, 1) = "N" OrElse VB.Mid(VB.Trim(dtype), 1, 1) = "K" OrElse VB.Mid(VB.Trim(dtype), 1, 1) = "J" OrElse VB.Mid(VB.Trim(dtype), 1, 1) = "D" OrElse VB.Mid(VB.Trim(dtype), 1, 1) = "B") Then i = 0 Else i = 1

        'Change font to that of txtinput

        If i <> 0 Then
            ' The tooltip picture gets the textbox's font name, size, bold and italic, so
            ' txtsettings measures with the font the user actually sees.
            pictooltip.Font = VB6.FontChangeName(pictooltip.Font, txtinput.Font.Name)
            pictooltip.Font = VB6.FontChangeSize(pictooltip.Font, txtinput.Font.SizeInPoints)
            pictooltip.Font = VB6.FontChangeBold(pictooltip.Font, txtinput.Font.Bold)
            pictooltip.Font = VB6.FontChangeItalic(pictooltip.Font, txtinput.Font.Italic)

            'Calculate and set the appropriate width for tooltip
            If txtsettings(VB.LTrim(VB.Mid(InputText, 1, Len(InputText) - 1)), pictooltip, False, True) > VB6.PixelsToTwipsX(txtinput.Width) - 200 Then
                ' This is reached when InputText, minus its last character, is wider than the box
                ' less 200 twips. An empty InputText makes Mid's length -1, which raises an error
                ' and returns False. An empty or "-" column 17 in rowsel, or a grid on FRMFBT,
                ' allows a second check against form space; otherwise the text does not fit.
                If Trim(msfg1.get_TextMatrix(rowsel, 17)) = "" Or Trim(msfg1.get_TextMatrix(rowsel, 17)) = "-" Or UCase(msfg1.FindForm.Name) = "FRMFBT" Then
                    ' The available space is the form width minus the textbox's left edge minus
                    ' 600 twips, all converted to twips.
                    If txtsettings(VB.LTrim(VB.Mid(InputText, 1, Len(InputText) - 1)), pictooltip, False, True) >= VB6.PixelsToTwipsX(Form1.Width) - VB6.PixelsToTwipsX(txtinput.Left) - 600 Then
                        If Form1 Is My.Forms.m_frmSal1 Then
                            ' And binds tighter than Or. On m_frmSal1 the text fails when dtype
                            ' starts with neither A nor P, or when it is longer than 254
                            ' characters; an A or P type of up to 254 characters is allowed to
                            ' overflow.
                            If (Not VB.Mid(dtype, 1, 1) = "A") And (Not VB.Mid(dtype, 1, 1) = "P") Or Len(InputText) > 254 Then
                                InputTextFitWithinTxtBox = False
                                Exit Function
                            End If
                        Else
                            InputTextFitWithinTxtBox = False
                            Exit Function
                        End If
                    End If
                Else
                    InputTextFitWithinTxtBox = False
                    Exit Function
                End If
            End If
        End If
        Exit Function
err_handler:
        ' Any runtime error, including a grid read failure, counts as not fitting.
        InputTextFitWithinTxtBox = False
        Call msglog(Err.Description & Space(10) & "InputTextFitWithinTxtBox", False, True)
    End Function

    Public Sub Set_XlImport_RightClickMnu_Visibility(ByRef Form1 As Object, ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef sRow As Integer)
        On Error GoTo err_handler
        Dim ssdetstr As String
        Dim enable_for_transpone_loaded_doc As Boolean
        ' For each form the import item is hidden first, so it stays hidden unless every condition
        ' below holds.
        If Form1 Is My.Forms.m_frmSal1 Then
            frmSal1.mnuPasteExcel2.Visible = False
            frmSal1.mnuExcelImportRC1.Visible = False
            ' The item is offered only for a row whose column 9 is "0" or whose column 27 carries
            ' the PSEUDOFLEX marker; rowsel records that row for later handlers.
            If msfg1.get_TextMatrix(sRow, 9) = "0" Or InStr(1, msfg1.get_TextMatrix(sRow, 27), "$%PSEUDOFLEX$%", CompareMethod.Text) > 0 Then
                rowsel = sRow
                ' The header cell in column 20 is passed through remove_imported_sw_identity
                ' before the "±E±" marker is searched for.
                If InStr(1, remove_imported_sw_identity(msfg1.get_TextMatrix(0, 20)), "±E±", CompareMethod.Text) > 0 Then
                    frmSal1.mnuExcelImportRC1.Visible = True
                End If
            End If
        ElseIf Form1 Is My.Forms.m_frmforms Then
            frmforms.mnuExcelImportRC1.Visible = False
            If msfg1.get_TextMatrix(sRow, 9) = "0" Or InStr(1, msfg1.get_TextMatrix(sRow, 27), "$%PSEUDOFLEX$%", CompareMethod.Text) > 0 Then
                rowsel = sRow
                ' On frmforms, row 0 of column 20 holds the marker when in a child window with
                ' msfg_fbt visible; otherwise row 1 is read.
                If inchildwindow And frmforms.msfg_fbt.Visible = True Then
                    If InStr(1, remove_imported_sw_identity(msfg1.get_TextMatrix(0, 20)), "±E±", CompareMethod.Text) > 0 Then
                        Form1.mnuExcelImportRC1.Visible() = True
                    End If

                Else
                    If InStr(1, remove_imported_sw_identity(msfg1.get_TextMatrix(1, 20)), "±E±", CompareMethod.Text) > 0 Then
                        Form1.mnuExcelImportRC1.Visible() = True
                    End If
                End If
            End If
        ElseIf Form1 Is My.Forms.m_frmfbt Then
            If GST_Software = 1 Then
                If inchildwindow Then
                    ' This reads frmfbt.msfg1 at rowselsub, not the msfg1 parameter at sRow; a
                    ' NOEDIT marker there keeps the import item hidden.
                    If InStr(1, frmfbt.msfg1.get_TextMatrix(rowselsub, 27), "$%NOEDIT$%", CompareMethod.Text) > 0 Then enable_for_transpone_loaded_doc = True

                End If
            End If
            frmfbt.mnuExcelImportRC1.Visible = False
            If msfg1.get_TextMatrix(sRow, 9) = "0" Or InStr(1, msfg1.get_TextMatrix(sRow, 27), "$%PSEUDOFLEX$%", CompareMethod.Text) > 0 Then
                If Not enable_for_transpone_loaded_doc Then
                    rowsel = sRow
                    If inchildwindow And frmfbt.msfg_fbt.Visible Then
                        If InStr(1, remove_imported_sw_identity(msfg1.get_TextMatrix(0, 20)), "±E±", CompareMethod.Text) > 0 Then
                            Form1.mnuExcelImportRC1.Visible() = True
                        End If
                    Else
                        If InStr(1, remove_imported_sw_identity(msfg1.get_TextMatrix(1, 20)), "±E±", CompareMethod.Text) > 0 Then
                            Form1.mnuExcelImportRC1.Visible() = True
                        End If
                    End If
                End If
            End If
            ' Under GST the filter, sort and name items are hidden first, then individually shown
            ' again.
            If GST_Software = 1 Then
                frmfbt.SetExcelVisibilityForUploadedSW(True)
                frmfbt.mnuFilterRC.Visible = False
                frmfbt.mnuFilterCurValRC.Visible = False
                frmfbt.mnuRemFilterRC.Visible = False
                frmfbt.mnusort.Visible = False
                frmfbt.mnuRemSort.Visible = False
                frmfbt.mnugetsinglename.Visible = False

                If msfg1.get_TextMatrix(sRow, 9) = "0" Then
                    ' GETFRMSUPLST is tested first, so when both flags are YES the caption reads
                    ' "Get Supplier name".
                    If UCase(Trim(getSpaceColSpecialStringValues(Trim(msfg1.get_TextMatrix(0, 27)), "GETFRMSUPLST", 0))) = "YES" Or UCase(Trim(getSpaceColSpecialStringValues(Trim(msfg1.get_TextMatrix(0, 27)), "GETCUSTMRLST", 0))) = "YES" Then
                        If UCase(Trim(getSpaceColSpecialStringValues(Trim(msfg1.get_TextMatrix(0, 27)), "GETFRMSUPLST", 0))) = "YES" Then
                            frmfbt.mnugetsinglename.Text = "Get Supplier name"
                        ElseIf UCase(Trim(getSpaceColSpecialStringValues(Trim(msfg1.get_TextMatrix(0, 27)), "GETCUSTMRLST", 0))) = "YES" Then
                            frmfbt.mnugetsinglename.Text = "Get Customer name"
                        End If
                        frmfbt.mnugetsinglename.Visible = True
                    End If
                End If
                If ShowFilter(msfg1) And inchildwindow And GST_Software = 1 Then
                    ' Filter and sort items appear only when the category string for all rows is
                    ' non-empty and contains no semicolon.
                    ssdetstr = Trim(modFunction4.GetFlexRowCategories(msfg1, 0, msfg1.Rows - 1, ""))
                    If ssdetstr <> "" And InStr(1, ssdetstr, ";") = 0 Then
                        frmfbt.mnuFilterRC.Visible = True
                        frmfbt.mnuRemFilterRC.Visible = True
                        frmfbt.mnusort.Visible = True
                        frmfbt.mnuRemSort.Visible = True
                        If msfg1.get_TextMatrix(sRow, 9) = "0" Then
                            If Trim(msfg1.get_TextMatrix(sRow, msfg1.Col)) <> "" Then
                                frmfbt.mnuFilterCurValRC.Visible = True
                                ' The caption uses msfg1.Row, while the emptiness test above used
                                ' sRow, so both rely on the grid's current row being sRow.
                                frmfbt.mnuFilterCurValRC.Text = "Filter for '" & msfg1.get_TextMatrix(msfg1.Row, msfg1.Col) & "'"
                            End If
                        End If
                    End If

                End If
            End If
        End If
        Exit Sub
err_handler:
        Call msglog(Err.Description & Space(10) & "Set_XlImport_RightClickMnu_Visibility", False, True)
    End Sub
    ''' <summary>
    ''' Returns True unless row 0 column 27 holds the NOFILTER marker with value YES; an error also
    ''' returns False, which hides the filter items.
    ''' </summary>
    Public Function ShowFilter(ByVal msfg As AxwingridCAERPV1.Axwingrid) As Boolean
        On Error GoTo err_handler
        ShowFilter = True
        If InStr(1, msfg.get_TextMatrix(0, 27), "$%NOFILTER$%", CompareMethod.Text) > 0 Then
            If UCase(Trim(getSpaceColSpecialStringValues(msfg.get_TextMatrix(0, 27), "NOFILTER", 0))) = "YES" Then
                ShowFilter = False
            End If
        End If
        Exit Function
err_handler:
        ShowFilter = False
        Call msglog(Err.Description & Space(10) & "ShowFilter", False, True)
    End Function
End Module
