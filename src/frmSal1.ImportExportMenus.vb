' Sizes and lays out the salary sub-window form for the screen and connects its Excel import and
' export menu items to shared routines in ModFunction2. SetSubWindowResNew adds up the grid's row
' heights to choose between a tall layout and Resolution1024. It then places toolbar images and
' buttons relative to one another, so the order of its steps matters. The import handlers differ
' only in the overwrite flag and in whether rowsel is passed. Each routine logs its error and
' routine name through msglog and does not raise it.
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports Microsoft.VisualBasic.PowerPacks
Imports ADODB
Imports System.Data.Common
Imports System
Partial Friend Class frmSal1
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Lays out the form in a fixed order: the grid and picok first, then the toolbar anchored on
    ''' picExcelImport, then the mode-specific buttons, and last the title-bar controls. All
    ''' arithmetic is done in twips and converted back to pixels.
    ''' </summary>
    Public Sub SetSubWindowResNew()
        On Error GoTo errhandle
Dim i As Integer
Dim hgt As Integer
' Adds up every row height so that it can be compared, in twips, with the grid's visible height.
For i = 0 To Me.msfg1.Rows - 1
hgt = hgt + Me.msfg1.RowHeight(i)
Next i
With Me
.Width = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width
.Left = 0
.Top = (TwipsToPixelsY(20))
End With
picok.Height = TwipsToPixelsY(495)
picok.Width = TwipsToPixelsX(615)

' The tall layout is used when the rows overflow the grid, or when the form is in Tally import
' mode 1, 2 or 3.
If hgt > PixelsToTwipsY(msfg1.Height) Or IsTallyImport = 1 Or IsTallyImport = 2 Or IsTallyImport = 3 Then
' The form is made 2000 twips shorter than the main form; the grid is then inset 1300 twips in
' height and 550 in width.
Me.Height = TwipsToPixelsY(PixelsToTwipsY(frmmain.Height) - 2000)
Me.msfg1.Top = TwipsToPixelsY(390)
Me.msfg1.Left = TwipsToPixelsX(250)
Me.msfg1.Height = TwipsToPixelsY(PixelsToTwipsY(Me.Height) - 1300)
Me.msfg1.Width = TwipsToPixelsX(PixelsToTwipsX(Me.Width) - 550)
' Centres picok horizontally. For example, with a form 15360 twips wide and picok 615 wide, Left =
' 7680 − 307.5 = 7372.5 twips.
picok.Left = TwipsToPixelsX(PixelsToTwipsX(Me.Width) / 2 - PixelsToTwipsX(picok.Width) / 2)
lblerrlist.Top = TwipsToPixelsY(PixelsToTwipsY(picprint.Top) + 100)
lblerrlist.Left = TwipsToPixelsX(PixelsToTwipsX(picExcelImport.Left) - PixelsToTwipsX(lblerrlist.Width) - 100)
Else
Call Resolution1024
End If
' Adds 800 twips to the form height whichever branch was taken, including after Resolution1024.
Me.Height = TwipsToPixelsY(PixelsToTwipsY(Me.Height) + 800)

' picdelete must read the grid's Top before the grid moves down below it by picdelete's height
' plus 200. picok is then set 200 twips under the grid's new bottom.
picdelete.Top = msfg1.Top
msfg1.Top = TwipsToPixelsY(PixelsToTwipsY(picdelete.Top) + PixelsToTwipsY(picdelete.Height) + 200)
picok.Top = TwipsToPixelsY(PixelsToTwipsY(msfg1.Top) + PixelsToTwipsY(msfg1.Height) + 200)

' The edge images are anchored 240 twips in from the right and bottom edges of the final form
' size, so this must follow the height change.
picFormedgeright.Left = TwipsToPixelsX(PixelsToTwipsX(Me.Width) - PixelsToTwipsX(picFormedgeright.Width) - 240)
picFormedgeleft.Top = TwipsToPixelsY(PixelsToTwipsY(Me.Height) - PixelsToTwipsY(picFormedgeleft.Height) - 240)
picFormedgeright.Top = picFormedgeleft.Top
' In Tally import modes the toolbar keeps its designer positions.
If IsTallyImport = 1 Or IsTallyImport = 2 Or IsTallyImport = 3 Then
Else


   ' Centres picExcelImport vertically on ImgHelp and places it 1000 twips to its left. ImgHelp is
   ' moved further down, so it has to serve as the anchor first.
   picExcelImport.Top = TwipsToPixelsY(PixelsToTwipsY(Me.ImgHelp.Top) + PixelsToTwipsY(Me.ImgHelp.Height) / 2 - PixelsToTwipsY(picExcelImport.Height) / 2)
    picExcelImport.Left = TwipsToPixelsX((PixelsToTwipsX(Me.ImgHelp.Left)) - PixelsToTwipsX(picExcelImport.Width) - 1000)
    

    ' Undo shares picExcelImport's position. Redo and Print sit 1000 and 500 twips to its left.
    ImgUndo.Left = picExcelImport.Left
    ImgUndo.Top = picExcelImport.Top
    
    ImgRedo.Left = TwipsToPixelsX(PixelsToTwipsX(picExcelImport.Left) - 1000)
    ImgRedo.Top = picExcelImport.Top

    ImgPrint.Left = TwipsToPixelsX(PixelsToTwipsX(picExcelImport.Left) - 500)
    ImgPrint.Top = picExcelImport.Top

    ImgHelp.Top = picExcelImport.Top
    ' ImgHelp is placed two picExcelImport widths to the right. Pic_QM and picdelete then follow
    ' it, each with a 300-twip gap.
    ImgHelp.Left = TwipsToPixelsX(PixelsToTwipsX(picExcelImport.Left) + 2 * PixelsToTwipsX(picExcelImport.Width))

    Pic_QM.Left = TwipsToPixelsX(PixelsToTwipsX(ImgHelp.Left) + PixelsToTwipsX(Me.ImgHelp.Width) + 300)
    Pic_QM.Top = ImgHelp.Top

    picdelete.Top = picExcelImport.Top
    picdelete.Left = TwipsToPixelsX(PixelsToTwipsX(Me.Pic_QM.Left) + PixelsToTwipsX(Me.Pic_QM.Width) + 300)
   
End If


If IsBilling = 1 Then
ImgUndo.Visible = False
ImgRedo.Visible = False
End If
' picprint takes picok's row, size and form colour, so the buttons placed after it line up with
' picok.
picprint.Top = picok.Top
picprint.Height = picok.Height
picprint.Width = picok.Width
picprint.BackColor = Me.BackColor
' In billing mode a row is built from left to right: cmdNew, then cmdsave over picok, then
' picprint, then cmdExit, with 500-twip gaps. cmdViewAll sits on the toolbar row to the left of
' picok.
If IsBilling = 1 Then
picprint.Left = TwipsToPixelsX(PixelsToTwipsX(picok.Left) + PixelsToTwipsX(picok.Width) + 500)
cmdExit.Top = picok.Top
cmdExit.Left = TwipsToPixelsX(PixelsToTwipsX(picprint.Left) + PixelsToTwipsX(picprint.Width) + 500)
cmdExit.Height = picok.Height
cmdExit.Width = picok.Width
cmdExit.BackColor = Me.BackColor
cmdExit.Visible = True
cmdsave.Left = picok.Left
cmdsave.Top = picprint.Top
cmdsave.Height = picprint.Height
cmdsave.Width = (picprint.Width + 10)
cmdNew.Left = TwipsToPixelsX(PixelsToTwipsX(cmdsave.Left) - PixelsToTwipsX(cmdNew.Width) - 500)
cmdNew.Top = cmdsave.Top
cmdNew.Height = cmdsave.Height
cmdNew.Width = cmdsave.Width
' The save and new buttons copy picprint's font name and point size.
cmdsave.Font = FontChangeName(cmdsave.Font, picprint.Font.Name)
cmdNew.Font = FontChangeName(cmdNew.Font, picprint.Font.Name)
cmdNew.BackColor = Me.BackColor
cmdsave.BackColor = Me.BackColor
cmdsave.Font = FontChangeSize(cmdsave.Font, picprint.Font.SizeInPoints)
cmdNew.Font = FontChangeSize(cmdNew.Font, picprint.Font.SizeInPoints)
'cmdViewAll
cmdViewAll.Top = picdelete.Top
cmdViewAll.Left = TwipsToPixelsX(PixelsToTwipsX(picok.Left) - PixelsToTwipsX(cmdViewAll.Width) - 500)
cmdViewAll.Height = picprint.Height
cmdViewAll.Width = picprint.Width
cmdViewAll.BackColor = Me.BackColor
Else
If IsTallyImport = 1 Or IsTallyImport = 2 Or IsTallyImport = 3 Then
cmdExit.Top = picok.Top
cmdsave.Width = (TwipsToPixelsX(PixelsToTwipsX(picprint.Width) * 2))
cmdExit.Width = (TwipsToPixelsX(PixelsToTwipsX(picok.Width) * 2))
cmdsave.Left = TwipsToPixelsX((PixelsToTwipsX(Me.Width) - (PixelsToTwipsX(cmdExit.Width) + PixelsToTwipsX(cmdsave.Width) + 500)) / 2)
cmdExit.Left = TwipsToPixelsX(PixelsToTwipsX(cmdsave.Left) + PixelsToTwipsX(cmdsave.Width) + 500)
cmdExit.Height = picok.Height
cmdsave.Top = picok.Top
cmdsave.Height = picok.Height
cmdsave.Visible = True


' Tally import leaves only save and exit as actions.
picdelete.Visible = False
picok.Visible = False
ImgPrint.Visible = False
picok.Visible = False
Pic_QM.Visible = False
ImgUndo.Visible = False
ImgRedo.Visible = False
End If
End If
' The close button is placed from the screen width, not the form width, with a margin of one 85th
' of the screen plus 80 twips.
PicClose.Left = TwipsToPixelsX((PixelsToTwipsX(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width)) - PixelsToTwipsX(PicClose.Width) - (PixelsToTwipsX(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width) / 85) - 80)
PicMinimize.Left = TwipsToPixelsX(PixelsToTwipsX(PicClose.Left) - PixelsToTwipsX(PicMinimize.Width) - 50)
PicClose.Top = TwipsToPixelsY(15)
PicMinimize.Top = PicClose.Top


' The caption spans from the end of the icon to the right edge of the close button.
lblCaption.Left = PicSWIcon.Width
lblCaption.Width = TwipsToPixelsX(PixelsToTwipsX(PicClose.Left) + PixelsToTwipsX(PicClose.Width) - PixelsToTwipsX(PicSWIcon.Width))
lblCaption.Top = 0

    ' These tags are reset before ShowNote is called for the grid.
    Pic_Note.Tag = "READY"
    lbl_Note.Tag = ""
    ShowNote(msfg1)


        Exit Sub
errhandle:
msglog(Err.Description & Space(10) & "SetSubWindowResnew")
    End Sub


    ''' <summary>
    ''' Imports from Excel into the whole grid with overwrite False.
    ''' </summary>
    Public Sub mnuImportAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuImportAdd.Click

        On Error GoTo errhandle

        ModFunction2.ImportFromXl_mnuClick(Me, msfg1, txtinput, txtdummy, lstsalaryitems, Prg1, False)


        Exit Sub
errhandle:
        msglog(Err.Description & Space(10) & "mnuImportAdd_Click")

    End Sub
    ''' <summary>
    ''' Same import, but rowsel, the currently selected row, is also passed to the shared routine.
    ''' </summary>
    Public Sub mnuImportAdd_rc_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuImportAdd_rc.Click

        On Error GoTo errhandle

        ModFunction2.ImportFromXl_mnuClick(Me, msfg1, txtinput, txtdummy, lstsalaryitems, Prg1, False, rowsel)


        Exit Sub
errhandle:
        msglog(Err.Description & Space(10) & "mnuImportAdd_rc_Click")

    End Sub
    ''' <summary>
    ''' Makes exactly the same call as mnuImportAdd_rc_Click.
    ''' </summary>
    Public Sub mnuImportAdd_rc2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuImportAdd_rc2.Click

        On Error GoTo errhandle

        ModFunction2.ImportFromXl_mnuClick(Me, msfg1, txtinput, txtdummy, lstsalaryitems, Prg1, False, rowsel)


        Exit Sub
errhandle:
        msglog(Err.Description & Space(10) & "mnuImportAdd_rc2_Click")

    End Sub
    ''' <summary>
    ''' Shows message "194" through MsgWelrezo instead of running an import.
    ''' </summary>
    Public Sub mnuImportData_1011B_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuImportData_1011B.Click

        On Error GoTo errhandle
        MsgWelrezo("194")

        Exit Sub
errhandle:
        msglog(Err.Description & Space(10) & "mnuImportData_1011B_Click")


    End Sub
   
    ''' <summary>
    ''' Same import as mnuImportAdd_Click, but with overwrite True.
    ''' </summary>
    Public Sub mnuImportOverwrite_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuImportOverwrite.Click

        On Error GoTo errhandle

        ModFunction2.ImportFromXl_mnuClick(Me, msfg1, txtinput, txtdummy, lstsalaryitems, Prg1, True)


        Exit Sub
errhandle:
        msglog(Err.Description & Space(10) & "mnuImportOverwrite_Click")

    End Sub
    Public Sub mnuImportOverwrite_rc_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuImportOverwrite_rc.Click

        On Error GoTo errhandle

        ModFunction2.ImportFromXl_mnuClick(Me, msfg1, txtinput, txtdummy, lstsalaryitems, Prg1, True, rowsel)


        Exit Sub
errhandle:
        msglog(Err.Description & Space(10) & "mnuImportOverwrite_rc_Click")

    End Sub
    Public Sub mnuImportOverwrite_rc2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuImportOverwrite_rc2.Click

        On Error GoTo errhandle

        ModFunction2.ImportFromXl_mnuClick(Me, msfg1, txtinput, txtdummy, lstsalaryitems, Prg1, True, rowsel)


        Exit Sub
errhandle:
        msglog(Err.Description & Space(10) & "mnuImportOverwrite_rc2_Click")

    End Sub


    ''' <summary>
    ''' Makes the same call as mnuExportWithoutData_Click. The sub-window name is read from the main
    ''' form's grid at rowselmain.
    ''' </summary>
    Public Sub mnuExportFormat_1011B_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuExportFormat_1011B.Click
        On Error GoTo errhandle
        '1011b 5.0.4
        ModFunction2.ExportSubWindowFormatToExcel(Me, msfg1, txtinput, lstsalaryitems, CommonDialog1Save, Me.PBExportDesign, ModFilter.GetCurrentSubwindowName(frmmain.msfg1, rowselmain), False)
        Exit Sub
errhandle:
        msglog(Err.Description & Space(10) & "mnuExportFormat_1011B_Click")
    End Sub
    ''' <summary>
    ''' The final True asks the shared export to include the grid's data as well as its format.
    ''' </summary>
    Public Sub mnuExportWithData_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuExportWithData.Click
        On Error GoTo errhandle

        ModFunction2.ExportSubWindowFormatToExcel(Me, msfg1, txtinput, lstsalaryitems, CommonDialog1Save, PBExportDesign, ModFilter.GetCurrentSubwindowName(frmmain.msfg1, rowselmain), True)

        Exit Sub
errhandle:
        msglog(Err.Description & Space(10) & "mnuExportWithData_Click")
    End Sub

    Public Sub mnuExportWithoutData_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuExportWithoutData.Click
        On Error GoTo errhandle

        ModFunction2.ExportSubWindowFormatToExcel(Me, msfg1, txtinput, lstsalaryitems, CommonDialog1Save, Me.PBExportDesign, ModFilter.GetCurrentSubwindowName(frmmain.msfg1, rowselmain), False)


        Exit Sub
errhandle:
        msglog(Err.Description & Space(10) & "mnuExportWithoutData_Click")

    End Sub


    ''' <summary>
    ''' Opens the import menu just under the button, 9 units below its bottom edge.
    ''' </summary>
    Private Sub picExcelImport_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles picExcelImport.Click
        On Error GoTo errhandle

        ShowPopupMenu(picExcelImport.Left, (picExcelImport.Top + picExcelImport.Height + 9), Me, mnuXLImport)

        Exit Sub
errhandle:
        msglog(Err.Description & Space(10) & "picExcelImport_Click")
    End Sub


    ''' <summary>
    ''' Shows the 1011B import and export items in place of the standard ones and also shows both
    ''' paste-from-Excel items.
    ''' </summary>
    Private Sub XL_import_menu_settings_1011B()
        On Error GoTo errhandle

        picExcelImport.Visible = True
        mnuExportFormat_1011B.Visible = True
        mnuExportFormat.Visible = False
        mnuImportData_1011B.Visible = True
        mnuImportData.Visible = False
        mnuPasteExcel.Visible = True
        mnuPasteExcel2.Visible = True

        Exit Sub
errhandle:
        msglog(Err.Description & Space(10) & "XL_import_menu_settings_1011B")

    End Sub


    ''' <summary>
    ''' Prepares the error window when the form becomes active. It fills the sub-window name into
    ''' the label, draws the error frame, and replays a double-click on the matching error row when
    ''' there is one.
    ''' </summary>
    Private Sub formActivate_forErrorWindow(ByRef msfgError_warning As Object)
        On Error GoTo errhandle

        Dim _SearchWindowErrRow As Integer
        ' Keeps only the text before the first colon, so "Allowance: March" becomes "Allowance". A
        ' caption with no colon is kept whole.
        Dim s As String = sSubtableCaption
        If InStr(s, ":") > 0 Then
            s = Mid(s, 1, InStr(1, s, ":") - 1)
        End If
        Lblerr.Text = Replace(Lblerr.Text, "~subname~", s)
        ' The returned row is -1 when there is no row to select. Only otherwise are the row and
        ' column 2 set and the double-click handler run on that cell.
        _SearchWindowErrRow = returnDblClkRow(msfgxmlerr, msfgError_warning)

        set_error_frame(Me, Shape1)
        If _SearchWindowErrRow <> -1 Then
            msfgxmlerr.Row = _SearchWindowErrRow
            msfgxmlerr.Col = 2
            msfgerr_doubleclickevent(Me, msfgxmlerr)
        End If
        ' Hides the tooltip picture and label, whatever row was found.
        pictooltip.Visible = False
        lbltooltip.Visible = False

        Exit Sub
errhandle:
        msglog(Err.Description & Space(10) & "formActivate_forErrorWindow_eh")


    End Sub

End Class
