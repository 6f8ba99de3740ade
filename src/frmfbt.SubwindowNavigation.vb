' Lays out a floating error panel over a grid around a chosen row, copies qualifying rows from one
' grid into another, and cancels a running import by stopping its helper processes. It also draws
' a four-line border around the active grid cell and shows an edit frame on wide screens. Its last
' routine moves the msfg1 selection to the next or previous sub-table row. The routines read and
' write form-level state such as rowselsub, rowsel, colsel and the import flags. Each one sends
' any runtime error to msglog, tagged with its own name.
Option Strict Off
Option Explicit On


Imports VB = Microsoft.VisualBasic
Imports stdole
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class frmfbt
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sums row heights in twips from the first visible row down to the target row to find how far
    ''' down the row sits. The panel is dropped just below the grid top when that distance passes
    ''' half the grid height, and is anchored to the grid bottom otherwise.
    ''' </summary>
    Private Sub XmlError_grd_location_set_ForChild(ByRef msfg As AxwingridCAERPV1.Axwingrid, ByRef row As Integer, ByRef col As Integer)
        Dim HorzScrollHt, i, tmpheight As Integer
        On Error GoTo displayhandler
        With msfg
            tmpheight = 0
            ' When row is at or above TopRow the loop does not run, tmpheight stays 0 and the Else
            ' layout is used.
            For i = .TopRow To row - 1
                tmpheight = tmpheight + .RowHeight(i)
            Next
            ' This is half the grid height in twips; it serves both as the threshold and as the
            ' size cap for the panel.
            HorzScrollHt = VB6.PixelsToTwipsY(msfg.Height) / 2
            If tmpheight > HorzScrollHt Then
                ' Example: with a 4000-twip grid the half is 2000; with a 300-twip row,
                ' 2000-300-100=1600 is not above 2000. With tmpheight 2400 the panel then becomes
                ' 2400-300-500=1600 twips.
                If HorzScrollHt - .RowHeight(row) - 100 > 2000 Then
                    Fraerr.Height = VB6.TwipsToPixelsY(HorzScrollHt - .RowHeight(row) - 100)
                Else
                    Fraerr.Height = VB6.TwipsToPixelsY(tmpheight - .RowHeight(row) - 500)
                End If
                ' This depends on Fraerr.Height just set. The inner grid gets the frame height
                ' less the button height, its own top offset and a 100-twip margin.
                msfgxmlerr.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Fraerr.Height) - VB6.PixelsToTwipsY(Cmdbck2XML.Height) - VB6.PixelsToTwipsY(msfgxmlerr.Top) - 100)
                Cmdbck2XML.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Fraerr.Height) - VB6.PixelsToTwipsY(Cmdbck2XML.Height) - 50)
                CmderrValid.Top = Cmdbck2XML.Top
                CmderrValid.Top = Cmdbck2XML.Top
                Fraerr.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(msfg.Width))
                Fraerr.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(msfg.Left))
                ' The panel top is offset from the grid top by the target row's height, not by the
                ' header row.
                Fraerr.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(msfg.Top) + msfg.RowHeight(row))
                msfgxmlerr.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Fraerr.Width) - 200)
                msfgxmlerr.Left = VB6.TwipsToPixelsX(100)
                Cmdbck2XML.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Fraerr.Width) - VB6.PixelsToTwipsX(Cmdbck2XML.Width) - 100)
                CmderrValid.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Cmdbck2XML.Left) - VB6.PixelsToTwipsX(CmderrValid.Width) - 100)
                ' Centres the label: half the frame width minus half the label width.
                Lblerr.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Fraerr.Width) / 2 - VB6.PixelsToTwipsX(Lblerr.Width) * 0.5)
                cmdcls.Top = Lblerr.Top
                cmdcls.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Fraerr.Width) - VB6.PixelsToTwipsX(cmdcls.Width) - 100)
                cmdminimize.Top = Lblerr.Top
                cmdminimize.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(cmdcls.Left) - 300)
                CmdMinimizeButton.Top = CmderrValid.Top
                CmdMinimizeButton.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(CmderrValid.Left) - VB6.PixelsToTwipsX(CmdMinimizeButton.Width) - 100)
                Fraerr.Visible = True
            Else
                If HorzScrollHt - .RowHeight(row) - 100 > 2000 Then
                    Fraerr.Height = VB6.TwipsToPixelsY(HorzScrollHt - .RowHeight(row) - 100)
                Else
                    ' Uses the grid height left below the target row. For a 6000-twip grid,
                    ' tmpheight 1000 and a 300-twip row the half is 3000, and 3000-300-100=2600 is
                    ' above 2000, so this line is skipped and the panel is 2600 twips.
                    Fraerr.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(msfg.Height) - tmpheight - .RowHeight(row) - 500)
                End If
                Fraerr.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(msfg.Width))
                Fraerr.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(msfg.Left))
                ' Bottom-aligns the panel: grid top plus grid height minus panel height.
                Fraerr.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(msfg.Top) + VB6.PixelsToTwipsY(CDbl(msfg.Height)) - VB6.PixelsToTwipsY(CDbl(Fraerr.Height)))
                msfgxmlerr.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Fraerr.Height) - VB6.PixelsToTwipsY(Cmdbck2XML.Height) - VB6.PixelsToTwipsY(cmdminimize.Height) - 100)
                msfgxmlerr.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Fraerr.Width) - 200)
                msfgxmlerr.Left = VB6.TwipsToPixelsX(100)
                Cmdbck2XML.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Fraerr.Height) - VB6.PixelsToTwipsY(Cmdbck2XML.Height) - 50)
                CmderrValid.Top = Cmdbck2XML.Top
                Cmdbck2XML.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Fraerr.Width) - VB6.PixelsToTwipsX(Cmdbck2XML.Width) - 100)
                CmderrValid.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Cmdbck2XML.Left) - VB6.PixelsToTwipsX(CmderrValid.Width) - 100)
                Lblerr.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Fraerr.Width) / 2 - VB6.PixelsToTwipsX(Lblerr.Width) * 0.5)
                CmderrValid.Top = Cmdbck2XML.Top
                cmdcls.Top = Lblerr.Top
                cmdcls.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Fraerr.Width) - VB6.PixelsToTwipsX(cmdcls.Width) - 100)
                cmdminimize.Top = Lblerr.Top
                cmdminimize.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(cmdcls.Left) - 300)
                CmdMinimizeButton.Top = CmderrValid.Top
                CmdMinimizeButton.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(CmderrValid.Left) - VB6.PixelsToTwipsX(CmdMinimizeButton.Width) - 100)
                Fraerr.Visible = True
            End If
        End With
        ' These steps run after either branch, so the shape always matches the final frame size.
        Fraerr.BringToFront()
        cmdcls.Height = cmdminimize.Height
        Shape1.Left = 0
        Shape1.Width = Fraerr.Width
        Shape1.Top = 0
        Shape1.Height = Fraerr.Height
        Fraerr.BringToFront()
        Exit Sub
displayhandler:
        Call msglog(Err.Description & Space(10) & "XmlError_grd_location_set_ForChild", False, True)
    End Sub

    ''' <summary>
    ''' Appends copies of source rows StartRow..EndRow to the end of the destination grid; -1 for
    ''' either bound means the first or last row. A row is copied when its column-14 category is not
    ''' in the category list, or when it is in the list but column 20 holds the EMPTY marker.
    ''' </summary>
    Public Sub createblanksubwindow_Flex(ByVal msfgSrc As AxwingridCAERPV1.Axwingrid, ByRef msfgDest As AxwingridCAERPV1.Axwingrid, Optional ByVal StartRow As Integer = -1, Optional ByVal EndRow As Integer = -1, Optional ByVal subwindownamein0thcol As String = "")
        Dim row As Integer, col As Integer
        On Error GoTo ErrHandler
        If StartRow = -1 Then StartRow = 0
        If EndRow = -1 Then EndRow = msfgSrc.Rows - 1
        ' The match is case-insensitive (CompareMethod.Text). A marker on the start row cancels
        ' the whole copy.
        If InStr(1, msfgSrc.TextMatrix(StartRow, 27), "$%XLFXD$%", CompareMethod.Text) > 0 Then Exit Sub
        Dim CategoryStr As String
        CategoryStr = GetFlexRowCategories(msfgSrc, StartRow, EndRow, "")
        For row = StartRow To EndRow
            If subwindownamein0thcol <> "" Then
                ' This stops the copy at the first row whose column 0 differs from the given name;
                ' it does not just skip that row.
                If msfgSrc.TextMatrix(row, 0) <> subwindownamein0thcol Then Exit Sub
            End If
            ' Wrapping both sides in semicolons forces whole-token matches: ";A;" is not found in
            ' ";AB;C;", so category A does not match AB.
            If (InStr(1, (";") & CategoryStr & (";"), (";") & msfgSrc.TextMatrix(row, 14) & (";")) > 0 And _
                    (InStr(1, msfgSrc.TextMatrix(row, 20), "±A±EMPTY±A±")) > 0) Or _
                (InStr(1, (";") & CategoryStr & (";"), (";") & msfgSrc.TextMatrix(row, 14) & (";")) = 0) Then
                ' Every source column is written into the new row, so the destination needs at
                ' least as many columns as the source.
                msfgDest.AddItem("")
                For col = 0 To msfgSrc.Cols - 1
                    msfgDest.TextMatrix(msfgDest.Rows - 1, col) = msfgSrc.TextMatrix(row, col)
                Next col
            End If
        Next row
        Exit Sub
ErrHandler:  ' Error-handling routine.
        Call msglog(Err.Description & Space(10) & "createblanksubwindow_Flex", False, True)
    End Sub

    ''' <summary>
    ''' The button Tag picks the path. GSP_MASS stops the helper exe and then flips the Tag to
    ''' GSP_CANCEL, so the next call takes the other branch.
    ''' </summary>
    Public Sub cmd_getcancel_click_event()
        On Error GoTo displayhandler
        If cmd_getcancel.Tag = "GSP_MASS" Then
            Dim ExeName As String, exePath As String, pid As Integer
            ExeName = "WinGST_SendReq.exe" : exePath = curdir1 & "\SupportPrg\WinGST_SendReq"
            ' The process is terminated only if it is running from the SupportPrg path under
            ' curdir1.
            If IsExeRunning(ExeName, exePath, False, pid, False, False) Then
                TerminateProcess("WinGST_SendReq.exe")
            End If

            fragetimport.Visible = False
            cmd_getcancel.Tag = "GSP_CANCEL"
        Else
            ' Here the import frame is hidden only when the helper kill routine reports success.
            If KillChromeRelatedExes("GST_MASS_GET_IMPORT", False) Then
                fragetimport.Visible = False
            End If
        End If
        Exit Sub
displayhandler:
        Call msglog(Err.Description & Space(10) & "cmd_getcancel_click_event", False, True)
    End Sub

    ''' <summary>
    ''' Draws a border around the current cell with four picture controls. It acts only outside
    ''' imports, in the child window of GST_Software 1, and when the grid header's column 27 sets
    ''' RECONCILE_BTN to YES.
    ''' </summary>
    Sub setborder4activecell(ByVal msfg As AxwingridCAERPV1.Axwingrid, Optional ByVal UnSet As Boolean = False)
        On Error GoTo displayhandler
        If importall <> 0 Then Exit Sub
        If no_rwcl_chg = 1 Then Exit Sub
        If (flgExcelImport > 0 And special_sw_name = "92E") Then Exit Sub
        If flgExcelImport > 0 And GST_Software = 1 Then
            Exit Sub
        End If
        If GST_Software = 1 Then
            If inchildwindow Then
                If UCase(Trim(getSpaceColSpecialStringValues(Trim(msfg.TextMatrix(0, 27)), "RECONCILE_BTN", 0))) = "YES" Then
                    If UnSet Then
                        Pictureleft.Visible = False
                        Pictureright.Visible = False
                        Picturetop.Visible = False
                        PictureBOT.Visible = False
                    Else
                        ' A zero cell height or width skips the drawing and leaves the pictures as
                        ' they were.
                        If msfg.CellHeight > 0 And msfg.CellWidth > 0 Then
                            Pictureleft.Visible = True
                            Pictureright.Visible = True
                            Picturetop.Visible = True
                            PictureBOT.Visible = True
                            ' CellTop and CellLeft are twips relative to the grid. Adding the
                            ' grid's own Top and Left in twips gives form coordinates before
                            ' converting back to pixels.
                            Pictureleft.Top = VB6.TwipsToPixelsY(msfg.CellTop + VB6.PixelsToTwipsY(msfg.Top))
                            Pictureleft.Height = VB6.TwipsToPixelsY(msfg.CellHeight - 15)
                            Pictureleft.Left = VB6.TwipsToPixelsX(msfg.CellLeft + VB6.PixelsToTwipsX(msfg.Left))
                            Pictureleft.BringToFront()
                            Pictureright.Top = VB6.TwipsToPixelsY(msfg.CellTop + VB6.PixelsToTwipsY(msfg.Top))
                            Pictureright.Height = VB6.TwipsToPixelsY(msfg.CellHeight - 15)
                            ' The 15-twip inset keeps the right and bottom lines inside the cell
                            ' edge.
                            Pictureright.Left = VB6.TwipsToPixelsX(msfg.CellLeft + VB6.PixelsToTwipsX(msfg.Left) + msfg.CellWidth - 15)
                            Pictureright.BringToFront()
                            Picturetop.Left = VB6.TwipsToPixelsX(msfg.CellLeft + VB6.PixelsToTwipsX(msfg.Left))
                            Picturetop.Width = VB6.TwipsToPixelsX(msfg.CellWidth - 15)
                            Picturetop.Top = VB6.TwipsToPixelsY(msfg.CellTop + VB6.PixelsToTwipsY(msfg.Top))
                            Picturetop.BringToFront()
                            PictureBOT.Left = VB6.TwipsToPixelsX(msfg.CellLeft + VB6.PixelsToTwipsX(msfg.Left))
                            PictureBOT.Width = VB6.TwipsToPixelsX(msfg.CellWidth - 15)
                            PictureBOT.Top = VB6.TwipsToPixelsY(msfg.CellTop + VB6.PixelsToTwipsY(msfg.Top) + msfg.CellHeight - 15)
                            PictureBOT.BringToFront()
                        End If
                    End If
                End If
            End If
        End If
        Exit Sub
displayhandler:
        Call msglog(Err.Description & Space(10) & "setborder4activecell", False, True)
    End Sub
    Sub editinofc_fra_pos()
        On Error GoTo displayhandler
        If frmmain.frabetaedit.Visible = True Then
            Dim srectPerMonScreen As Rectangle
            srectPerMonScreen = Screen.PrimaryScreen.Bounds
            ' Pixels are turned into twips and divided by twips per pixel, which gives the width
            ' in pixels again. A 1366-pixel screen shows the frame; a 1024-pixel one does not.
            If CLng(VB6.PixelsToTwipsX(srectPerMonScreen.Width)) \ CLng(VB6.TwipsPerPixelX) > 1024 Then
                fragstbetaedit.Visible = True
                fragstbetaedit.BackColor = Me.BackColor
                fragstbetaedit.Width = lblgstedit.Width
            End If
        End If
        Exit Sub
displayhandler:
        Call msglog(Err.Description & Space(10) & "editinofc_fra_pos", False, True)
    End Sub
    ''' <summary>
    ''' Scans msfg1 one step away from rowselsub for a visible row with both columns 11 and 17
    ''' filled. Rows carrying the $%SW$% marker count only if column 17 has "+" and the child
    ''' sub-table has data entered.
    ''' </summary>
    Sub NavigateTo_Subtbl(ByVal NextSubtbl As Boolean)
        On Error GoTo displayhandler
        Dim rowselsubnew As Integer, i As Integer, NextSubtblFound As Boolean, startrow As Integer, steprow As Integer
        If NextSubtbl Then
            rowselsubnew = rowselsub + 1
            ' If rowselsub is already at the last row, or is 0 when moving back, the loop runs
            ' zero times and nothing moves.
            startrow = msfg1.Rows - 1 : steprow = 1
        Else
            rowselsubnew = rowselsub - 1
            startrow = 0 : steprow = -1
        End If
        For i = rowselsubnew To startrow Step steprow
            ' Only forward scans stop at a row with "+" in column 0; backward scans pass over such
            ' rows.
            If (NextSubtbl) AndAlso InStr(1, Trim(msfg1.TextMatrix(i, 0)), "+") > 0 Then
                Exit For
            Else
                If msfg1.RowHeight(i) > 0 Then
                    If Not Trim(msfg1.TextMatrix(i, 11)) = "" And Not Trim(msfg1.TextMatrix(i, 17)) = "" Then
                        If InStr(1, msfg1.TextMatrix(i, 20), "$%SW$%") > 0 Then
                            If InStr(1, msfg1.TextMatrix(i, 17), "+") > 0 Then
                                If CheckAutocreatedChildSubtbls_dataEntered(msfg1, i) Then
                                    NextSubtblFound = True : Exit For
                                End If
                            End If
                        Else
                            NextSubtblFound = True : Exit For
                        End If
                    End If
                End If
            End If

        Next i
        ' After Exit For, i still holds the found row. The move happens only if backtosubwindow
        ' succeeds.
        If NextSubtblFound Then
            If backtosubwindow(False, False) Then
                msfg1.Row = i : msfg1.Col = 1 : rowsel = i : colsel = 1
                ' Selects column 1 of the found row, syncs rowsel and colsel, and feeds key code
                ' 122 into the grid's own key handler.
                msfg1_KeyDownEvent(msfg1, New AxwingridCAERPV1.__wingrid_KeyDownEvent(122, 0))
            End If
        End If
        Exit Sub
displayhandler:
        Call msglog(Err.Description & Space(10) & "NavigateTo_Subtbl", False, True)
    End Sub
End Class
