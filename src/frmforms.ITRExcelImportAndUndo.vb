' Imports per-table values from a marker-delimited string into the frmforms grids, runs undo and
' redo of grid edits, and passes several menu, button and grid events on to shared routines.
' ITR_ImportFromExcelMain checks the string's form name and year against frmforms_form_name and
' AssYear. It then collects the item names the string carries and offers to clear earlier data
' through anyValueExist and deleteOldValues. Finally it walks MSFGform1 and hands each matching
' section to import_from_excel. Undo and redo share one pattern: disable the button and raise
' UndoEventInProgress, restore the pending text or call UndoEvent/RedoEvent on the active grid,
' then commit with a simulated Enter. The active grid is msfg_fbt when inchildwindow is set and it
' is visible, otherwise MSFGform1(gridid).
#Region "Imports"
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports System.Data.SqlTypes
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports System.Drawing.Printing
Imports System.Math
Imports System.DateTime
#End Region

Partial Friend Class frmforms
    Inherits System.Windows.Forms.Form

#Region "X as y "


    ''' <summary>
    ''' Each section of idamount reads »form«year â item à values, and sections follow one another.
    ''' idamount is ByRef and is consumed section by section as grids match, so the caller sees only
    ''' what is left over.
    ''' </summary>
    Private Sub ITR_ImportFromExcelMain(ByRef idamount As String, ByVal XlFlexImport As Boolean, ByRef xlWB As Object)
        On Error GoTo errhandler
        Dim ID_formName As String

        Dim repStr As Boolean
        Dim xlRepAll As Boolean
        Dim formName, ID_Ayear, IDvalueStr As String
        Dim a, j As Integer
        Dim V_ItemName As String
        Dim ID_string As String


        ' The year is the text between the first « and the first â. For
        ' "»ITR1«2020âSalaryà100|200", « is at 6 and â at 11, so Mid(s, 7, 4) gives "2020".
        ID_Ayear = Mid(idamount, InStr(1, idamount, "«", vbBinaryCompare) + 1, InStr(1, idamount, "â", vbBinaryCompare) - InStr(1, idamount, "«", vbBinaryCompare) - 1)
        ' The length argument is the position of « minus 2, which yields the whole name only when
        ' » is the first character. In the example that is Mid(s, 2, 4) = "ITR1".
        ID_formName = Mid(idamount, InStr(1, idamount, "»", vbBinaryCompare) + 1, InStr(1, idamount, "«", vbBinaryCompare) - 2)

        ' The expected name is the form name with "Form" replaced by "ITR". When both name and
        ' year differ, message 297 reports all four values and the import stops.
        If ID_Ayear <> AssYear And ID_formName <> Replace(frmforms_form_name, "Form", "ITR", , , vbTextCompare) Then
            MsgWelrezo("297", "frmname | Ayear | Replace | assyear", ID_formName & "|" & ID_Ayear & "|" & Replace(frmforms_form_name, "Form", "ITR") & "|" & AssYear, "") : Exit Sub
        End If

        If ID_formName <> Replace(frmforms_form_name, "Form", "ITR", , , vbTextCompare) Then
            MsgWelrezo("298", "frmname | Replace", ID_formName & "|" & Replace(frmforms_form_name, "Form", "ITR"), "") : Exit Sub
        End If


        ' This year-only mismatch reuses message 298, but passes the two years in place of the
        ' form names.
        If ID_Ayear <> AssYear Then
            MsgWelrezo("298", "frmname | Replace", ID_Ayear & "|" & AssYear, "") : Exit Sub
        End If

        ID_string = ""


        ' Visits every » and gathers the trimmed text between the next â and à into a
        ' comma-separated list of item names. This list tells anyValueExist and deleteOldValues
        ' which tables the import touches.
        j = InStr(1, idamount, "»", vbBinaryCompare)
        Do While j > 0

            ' A section is counted only if â, à and ¥ all still occur somewhere at or after this
            ' ».
            If InStr(j, idamount, "â", vbBinaryCompare) > 0 And InStr(j, idamount, "à", vbBinaryCompare) > 0 And InStr(j, idamount, "¥", vbBinaryCompare) > 0 Then

                ID_string = ID_string & Trim(Mid(idamount, InStr(j, idamount, "â", vbBinaryCompare) + 1, InStr(j, idamount, "à", vbBinaryCompare) - InStr(j, idamount, "â", vbBinaryCompare) - 1)) & ","
            End If
            j = InStr(j + 1, idamount, "»", vbBinaryCompare)
        Loop

        ' Drops the trailing comma that the loop adds after the last name.
        ID_string = Mid(ID_string, 1, Len(ID_string) - 1)
        Dim lmsg As String
        Dim wMsgFlag As Boolean
        lmsg = ""
        ' anyValueExist reports whether the listed tables already hold data. It can fill lmsg with
        ' tables that will be skipped, and it sets wMsgFlag to choose which prompt is shown.
        If anyValueExist(ID_string, True, lmsg, False, XlFlexImport, wMsgFlag) Then

            If Trim(lmsg) <> "" Then
                ' When some tables are skipped, lmsg is wrapped in a notice that the P&L net
                ' profit and the B/S totals may not agree after the import.
                lmsg = "However, the data will not be imported for the following inside tables of the P&L A/c and B/S and data entered earlier in these tables will be retained." & vbCrLf & vbCrLf & lmsg & vbCrLf & "Therefore, the amount for 'Balance carried to B/S' (i.e., net profit) in P&L A/c may not be correct and B/S may not tally. Please check these items for accuracy after import."
            End If

            ' On this branch the user only confirms with message 678, and no old values are
            ' deleted; answering anything other than Yes cancels the import.
            If wMsgFlag Then
                If Trim(lmsg) <> "" Then
                    lmsg = vbCrLf & "Note: " & lmsg
                End If
                If MsgWelrezo("678", "msgStr", lmsg, "") = MsgBoxResult.Yes Then
                Else
                    Exit Sub
                End If

            Else

                ' Message 300 asks whether to replace the data. Only on Yes are the old values for
                ' every listed table cleared before importing, with the progress bar shown.
                If MsgWelrezo("300", "msgStr", lmsg, "") = MsgBoxResult.Yes Then
                    Progressbar.Visible = True
                    deleteOldValues(ID_string, Progressbar, 0, False, XlFlexImport)
                Else
                    Exit Sub
                End If
            End If

        End If

        ' Grids are tried in index order against the head of idamount, so sections must appear in
        ' the same order as their grids. A section whose grid lies below an already-matched one is
        ' passed over.
        For a = 0 To MSFGform1.Count - 1

            ' Reads the item name of the section now at the head of idamount, which is the text
            ' between its first â and à.
            V_ItemName = Mid(idamount, InStr(1, idamount, "â", vbBinaryCompare) + 1, InStr(1, idamount, "à", vbBinaryCompare) - InStr(1, idamount, "â", vbBinaryCompare) - 1)

            ' The grid's table name sits in cell (1, 16). The comparison is trimmed and
            ' case-insensitive.
            If UCase(Trim(MSFGform1(a).TextMatrix(1, 16))) = UCase(Trim(V_ItemName)) Then
                ' Strips the leading », takes everything after the first à as the value text, and
                ' cuts it at the next ». In the example IDvalueStr becomes "100|200".
                idamount = Mid(idamount, InStr(1, idamount, "»", vbBinaryCompare) + 1)
                IDvalueStr = Mid(idamount, InStr(1, idamount, "à", vbBinaryCompare) + 1)
                If InStr(1, IDvalueStr, "»", vbBinaryCompare) > 0 Then
                    IDvalueStr = Mid(IDvalueStr, 1, InStr(1, IDvalueStr, "»", vbBinaryCompare) - 1)
                End If

                        MSFGform1(a).Row = 1


                        ' Grids other than the current gridid are reset to their initial values
                        ' first.
                        If a <> gridid Then
                            set_initial_values_in_grid(a)
                        End If
                        import_from_excel(MSFGform1(a), txtinput, Progressbar, IDvalueStr, lstsalaryitems, xlRepAll, xlWB, False, False)

                        ' Leaves idamount starting at the next section's », so the item name for
                        ' the next grid is read from that section.
                        If InStr(1, idamount, "»", vbBinaryCompare) > 0 Then
                            idamount = Mid(idamount, InStr(1, idamount, "»", vbBinaryCompare))
                        End If
                    End If
                Next

        Progressbar.Visible = False

        ' xlRepAll starts False; whatever value it holds after the loop picks the closing message,
        ' 301 for True and 302 otherwise.
        If xlRepAll = True Then
            MsgWelrezo("301", "", "", "")
        Else
            MsgWelrezo("302", "", "", "")
        End If
        Exit Sub

' Hides the progress bar so a failed import does not leave it showing, then logs the error with
' the routine name.
errhandler:
        Progressbar.Visible = False


        msglog(Err.Description & Space(10) & "ITR_ImportFromExcelMain", False, True)
    End Sub
    ''' <summary>
    ''' Performs the form and year checks for each matching section instead of once up front. Here a
    ''' reply equal to 1 (MsgBoxResult.Ok) ends the loop, and any other reply imports that section
    ''' despite the mismatch.
    ''' </summary>
    Private Sub ITR_ImportFromExcelMain_old(ByRef idamount As String)

        On Error GoTo errhandler
        Dim ID_formName As String

        Dim repStr As Boolean
        Dim xlRepAll As Boolean
        Dim formName, ID_Ayear, IDvalueStr As String
        Dim a, j As Integer
        Dim V_ItemName As String
        Dim importFlag As Byte

        For a = 0 To MSFGform1.Count - 1

            V_ItemName = Mid(idamount, InStr(1, idamount, "â", vbBinaryCompare) + 1, InStr(1, idamount, "à", vbBinaryCompare) - InStr(1, idamount, "â", vbBinaryCompare) - 1)

            If UCase(Trim(MSFGform1(a).TextMatrix(1, 16))) = UCase(Trim(V_ItemName)) Then
                ID_Ayear = Mid(idamount, InStr(1, idamount, "«", vbBinaryCompare) + 1, InStr(1, idamount, "â", vbBinaryCompare) - InStr(1, idamount, "«", vbBinaryCompare) - 1)
                ID_formName = Mid(idamount, InStr(1, idamount, "»", vbBinaryCompare) + 1, InStr(1, idamount, "«", vbBinaryCompare) - 2)

                If ID_Ayear <> AssYear And ID_formName <> Replace(frmforms_form_name, "Form", "ITR", , , vbTextCompare) Then
                    If MsgWelrezo("297", "frmname | Ayear | Replace | assyear", ID_formName & "|" & ID_Ayear & "|" & Replace(frmforms_form_name, "Form", "ITR") & "|" & AssYear, "") = 1 Then Exit For
                Else

                    If ID_formName <> Replace(frmforms_form_name, "Form", "ITR", , , vbTextCompare) Then
                        If MsgWelrezo("298", "frmname | Replace", ID_formName & "|" & Replace(frmforms_form_name, "Form", "ITR"), "") = 1 Then Exit For
                    Else

                        If ID_Ayear <> AssYear Then
                            If MsgWelrezo("298", "frmname | Replace", ID_Ayear & "|" & AssYear, "") = 1 Then Exit For
                        End If
                    End If
                    End If

                    ' Uses the same slicing as ITR_ImportFromExcelMain: it drops the leading » and
                    ' takes the values after à, up to the next ».
                    idamount = Mid(idamount, InStr(1, idamount, "»", vbBinaryCompare) + 1)
                    IDvalueStr = Mid(idamount, InStr(1, idamount, "à", vbBinaryCompare) + 1)
                    If InStr(1, IDvalueStr, "»", vbBinaryCompare) > 0 Then
                        IDvalueStr = Mid(IDvalueStr, 1, InStr(1, IDvalueStr, "»", vbBinaryCompare) - 1)
                    End If

                MSFGform1(a).Row = 1


                If a <> gridid Then
                    set_initial_values_in_grid(a)
                End If
                ' Calls import_from_excel_old, which takes an importFlag byte and none of the
                ' workbook or replace-prompt arguments.
                import_from_excel_old(MSFGform1(a), txtinput, Progressbar, IDvalueStr, xlRepAll, lstsalaryitems, importFlag)

                If InStr(1, idamount, "»", vbBinaryCompare) > 0 Then
                    idamount = Mid(idamount, InStr(1, idamount, "»", vbBinaryCompare))
                End If
            End If
        Next

Exit Sub

errhandler:
        Dim wMsgstr As String
        wMsgstr = Err.Description & Space(10) & "ITR_ImportFromExcelMain_old"
        msglog(wMsgstr, False, True)
    End Sub

    ''' <summary>
    ''' The only tag handled is CREATEBILLS. It is passed to frmmain's handler with the frmmain menu
    ''' item that menu_index finds for that tag.
    ''' </summary>
    Public Sub mnumiscsub_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnumiscsub.Click
        Dim Index As Integer = mnumiscsub.GetIndex(eventSender)

        On Error GoTo errhandler
        Dim subwinname As String


        subwinname = Trim(UCase(mnumiscsub(Index).Tag))
        If subwinname = "CREATEBILLS" Then
            frmmain.mnuMiscSub_Click(frmmain.mnumiscsub.Item(menu_index(frmmain.mnumiscsub, "CREATEBILLS")), New System.EventArgs())
        End If
        Exit Sub

errhandler:
        Dim wMsgstr As String

        wMsgstr = Err.Description & Space(10) & "mnumiscsub_Click"
        msglog(wMsgstr, False, True)
    End Sub
    ''' <summary>
    ''' The button's enabled state is saved first so it can be restored on the text-box path. The
    ''' button is disabled at once so that repeated clicks cannot start a second undo.
    ''' </summary>
    Private Sub frmFormsUndoEvent()
        On Error GoTo errhandlerx
        Dim a As Boolean
        a = ImgUndo.Enabled
        ImgUndo.Enabled = False
        ImgUndo.Image = ImageFromFile(curdir1 & "\Icons\Undo_Disabled.ico")
        ' UndoEventInProgress stays 1 for the whole undo, and both exit paths reset it to 0.
        UndoEventInProgress = 1


        AddToLast100EventsGrid("FrmU")

        If txtinput.Visible = True Then
            ' WinForms raises TextChanged only when Text actually changes. So when both values are
            ' empty the handler is called directly; otherwise Text is blanked first so that the
            ' restore counts as a change.
            If txtinput.Text = "" And OldValue_forUndoSave = "" Then
                txtinput_TextChanged(txtinput, New System.EventArgs())
            Else
                txtinput.Text = ""
                txtinput.Text = OldValue_forUndoSave
            End If
            ' A simulated Enter commits the restored value through the normal key handler.
            ' previousinputbox then places the input box back on the active grid's current cell.
            txtinput_KeyPress(txtinput, New System.Windows.Forms.KeyPressEventArgs(Chr(13)))

            If inchildwindow And msfg_fbt.Visible = True Then
                previousinputbox(msfg_fbt, txtinput, msfg_fbt.Row, msfg_fbt.Col)
            Else
                previousinputbox(MSFGform1(gridid), txtinput, MSFGform1(gridid).Row, MSFGform1(gridid).Col)
            End If
            ' Only the text-box path restores the saved button state and icon. On the grid path
            ' the button stays disabled here.
            ImgUndo.Enabled = a
            If a = False Then
                ImgUndo.Image = ImageFromFile(curdir1 & "\Icons\Undo_Disabled.ico")
            Else
                ImgUndo.Image = ImageFromFile(curdir1 & "\Icons\Undo_enabled.ico")
            End If
        Else
            If inchildwindow And msfg_fbt.Visible = True Then
                If UndoEvent(Me, msfg_fbt, txtinput, False, False) = True Then
                    txtinput_KeyPress(txtinput, New System.Windows.Forms.KeyPressEventArgs(Chr(13)))
                    previousinputbox(msfg_fbt, txtinput, msfg_fbt.Row, msfg_fbt.Col)
                End If
            Else
                ' Scrolls the form to the current grid before UndoEvent changes it. The commit and
                ' reposition run only when UndoEvent returns True.
                setVscrollvalue(gridid)
                If UndoEvent(Me, MSFGform1(gridid), txtinput, False, False) = True Then
                    txtinput_KeyPress(txtinput, New System.Windows.Forms.KeyPressEventArgs(Chr(13)))
                    previousinputbox(MSFGform1(gridid), txtinput, MSFGform1(gridid).Row, MSFGform1(gridid).Col)
                End If
            End If
        End If

        UndoEventInProgress = 0
        Exit Sub
errhandlerx:
        UndoEventInProgress = 0
        Dim wMsgstr As String
        wMsgstr = Err.Description & Space(10) & "frmFormsUndoEvent"
        msglog(wMsgstr, False, True)
    End Sub
    ''' <summary>
    ''' Mirrors frmFormsUndoEvent, using ImgRedo, RedoEvent and the "FrmR" event tag. Here the event
    ''' is logged before UndoEventInProgress is raised.
    ''' </summary>
    Private Sub frmFormsRedoEvent()
        On Error GoTo errhandlerx
        Dim a As Boolean
        a = ImgRedo.Enabled
        ImgRedo.Enabled = False ' disable on click for redo more than one time
        ImgRedo.Image = ImageFromFile(curdir1 & "\Icons\Redo_Disabled.ico")
        AddToLast100EventsGrid("FrmR")
        UndoEventInProgress = 1

        If txtinput.Visible Then
            If txtinput.Text = "" And OldValue_forUndoSave = "" Then
                txtinput_TextChanged(txtinput, New System.EventArgs())
            Else
                txtinput.Text = ""
                txtinput.Text = OldValue_forUndoSave
            End If
            txtinput_KeyPress(txtinput, New System.Windows.Forms.KeyPressEventArgs(Chr(13)))


            If inchildwindow And msfg_fbt.Visible = True Then
                previousinputbox(msfg_fbt, txtinput, msfg_fbt.Row, msfg_fbt.Col)
            Else
                previousinputbox(MSFGform1(gridid), txtinput, MSFGform1(gridid).Row, MSFGform1(gridid).Col)
            End If
            ImgRedo.Enabled = a
            If a = False Then
                ImgRedo.Image = ImageFromFile(curdir1 & "\Icons\Redo_Disabled.ico")
            Else
                ImgRedo.Image = ImageFromFile(curdir1 & "\Icons\Redo_enabled.ico")
            End If
        Else
            If inchildwindow And msfg_fbt.Visible = True Then

                If RedoEvent(Me, msfg_fbt, txtinput) = True Then
                    txtinput_KeyPress(txtinput, New System.Windows.Forms.KeyPressEventArgs(Chr(13)))
                    previousinputbox(msfg_fbt, txtinput, msfg_fbt.Row, msfg_fbt.Col)
                End If
            Else
                setVscrollvalue(gridid)
                If RedoEvent(Me, MSFGform1(gridid), txtinput) = True Then
                    txtinput_KeyPress(txtinput, New System.Windows.Forms.KeyPressEventArgs(Chr(13)))
                    previousinputbox(MSFGform1(gridid), txtinput, MSFGform1(gridid).Row, MSFGform1(gridid).Col)
                End If
            End If
        End If


        UndoEventInProgress = 0
        Exit Sub
errhandlerx:
        UndoEventInProgress = 0
        Dim wMsgstr As String
        wMsgstr = Err.Description & Space(10) & "frmFormsRedoEvent"
        msglog(wMsgstr, False, True)
    End Sub

    ''' <summary>
    ''' Sets VScroll1 so that the grid numbered gridnum comes into view. For gridnum 0 the loop does
    ''' not run and the value is 0.
    ''' </summary>
    Private Sub setVscrollvalue(ByVal gridnum As Integer)
        On Error GoTo errhandler


        Dim rowheights As Integer, i As Integer
        rowheights = 0
        ' Adds up the heights, in twips, of every grid above gridnum.
        For i = 0 To (Val(CStr(gridnum)) - 1)
            rowheights = rowheights + VB6.PixelsToTwipsY(MSFGform1(i).Height)
        Next
        ' Each scroll unit stands for three rows of rowheight. For example, two grids of 1500
        ' twips with rowheight 250 give Int(3000 / 750) = 4.
        rowheights = Int(rowheights / (3 * rowheight))

        ' Maximum - LargeChange + 1 is the highest value a WinForms scrollbar reaches by user
        ' scrolling. Larger results leave the scroll position unchanged.
        If rowheights <= (VScroll1.Maximum - VScroll1.LargeChange + 1) Then VScroll1.Value = rowheights
        Exit Sub
errhandler:
        Dim wMsgstr As String

        wMsgstr = Err.Description & Space(10) & "setVscrollvalue"
        msglog(wMsgstr, False, True)
    End Sub

    ''' <summary>
    ''' Passes the click on to cmdminimize_Click.
    ''' </summary>
    Private Sub CmdMinimizeButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdMinimizeButton.Click
        On Error GoTo errhandler

        cmdminimize_Click(cmdminimize, New System.EventArgs())
        Exit Sub
errhandler:
        Dim wMsgstr As String
        wMsgstr = Err.Description & Space(10) & "CmdMinimizeButton_Click"
        msglog(wMsgstr, False, True)
    End Sub


    ''' <summary>
    ''' The shared MSFGXMLerr_EnterCellevent handles the cell entry, with this form and grid passed
    ''' in.
    ''' </summary>
    Private Sub msfgxmlerr_EnterCell(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles msfgxmlerr.EnterCell
        On Error GoTo errhandler
        MSFGXMLerr_EnterCellevent(Me, msfgxmlerr)

        Exit Sub
errhandler:
        Dim wMsgstr As String
        wMsgstr = Err.Description & Space(10) & "MSFGXmlerr_EnterCell"
        msglog(wMsgstr, False, True)
    End Sub

    ''' <summary>
    ''' Runs the redo and logs any error under this handler's name.
    ''' </summary>
    Private Sub ImgRedo_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles ImgRedo.Click
        On Error GoTo errhandler

        frmFormsRedoEvent()
        Exit Sub
errhandler:
        Dim wMsgstr As String
        wMsgstr = Err.Description & Space(10) & "ImgRedo_Click"
        msglog(wMsgstr, False, True)
    End Sub


    ''' <summary>
    ''' Runs the undo and logs any error under this handler's name.
    ''' </summary>
    Private Sub ImgUndo_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles ImgUndo.Click
        On Error GoTo errhandler

        frmFormsUndoEvent()
        Exit Sub
errhandler:
        Dim wMsgstr As String
        wMsgstr = Err.Description & Space(10) & "ImgUndo_Click"
        msglog(wMsgstr, False, True)
    End Sub

    ''' <summary>
    ''' Exports the active grid's layout with its data to Excel. For a sub-window the name comes
    ''' from GetCurrentSubwindowName with rowselsub; otherwise it is the grid's cell (1, 16). The
    ''' two paths also differ in one flag.
    ''' </summary>
    Public Sub mnuExportWithData_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuExportWithData.Click
        On Error GoTo errhandler

        If inchildwindow = True And msfg_fbt.Visible = True Then
            ExportSubWindowFormatToExcel(Me, msfg_fbt, txtinput, lstsalaryitems, CommonDialog1Save, PBExportDesign, GetCurrentSubwindowName(MSFGform1(gridid), rowselsub), True, False, 0, True)
        Else
            ExportSubWindowFormatToExcel(Me, MSFGform1(gridid), txtinput, lstsalaryitems, CommonDialog1Save, PBExportDesign, MSFGform1(gridid).TextMatrix(1, 16), True, True, 0, True)
        End If
        Exit Sub
errhandler:
        Dim wMsgstr As String
        wMsgstr = Err.Description & Space(10) & "mnuExportWithData_Click"
        msglog(wMsgstr, False, True)
    End Sub


#End Region


End Class
