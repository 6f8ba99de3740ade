' Runs the trial-balance form's load, activate, resize and key-up events and several of its menu
' commands. Load runs the manual setup, sizes the form and sets frmTB_loadcompleted, which
' Activated clears on entry, so its activation work runs only after a fresh load. Activated sets
' the MDI parent and caption, may close the form, positions toolbars and the grid, and carries out
' requests that other code leaves in shared flags (plflag, ITR_To_TB, setFocusToGrid), resetting
' each one. Resize fits the form to frmmain's bounds behind a reentrancy guard. The menu handlers
' copy, paste, filter grid rows, toggle inventory import and clear previous-year columns; all of
' them treat grid rows from 8 upward as data rows.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class frmTB
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' With eight rows or fewer the grid holds no data rows, so the import frame is hidden and the
    ''' form closes; otherwise only the frame is hidden. AvoidfrmActivated is 1 around Select so
    ''' that frmTB_Activated returns at once instead of redoing its work.
    ''' </summary>
    Private Sub cmdclose_Click()
        On Error GoTo ErrHandler
        If MSFgTrialBal.Rows <= 8 Then
            FraTlyImport.Visible = False
            AvoidfrmActivated = 1
            If Not Me.IsHandleCreated Then Me.Select()
            AvoidfrmActivated = 0
            Me.Close()
        Else
            FraTlyImport.Visible = False
        End If
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "Cmdclose_Click", False, True)
    End Sub
    Private Sub frmTB_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
        On Error GoTo ErrHandler
        ' frmTB_loadcompleted is cleared before frmTBactivated is tested, so any later activation
        ' without a new Load exits at the next line.
        If AvoidfrmActivated = 1 Then Exit Sub
        If frmTB_loadcompleted = 0 Then Exit Sub
        frmTB_loadcompleted = 0
        If frmTBactivated = 1 Then Exit Sub
        frmTBactivated = 1
        CurActiveForm = "FRMTB"
        Me.MdiParent = MDIItax
        Me.Refresh()
        Dim caption$
        ' With no current file the caption starts with a fixed product name; otherwise it uses the
        ' text after the last backslash, so "C:\data\abc.tb" gives "abc.tb".
        If Trim(curfile) = "" Then
            caption$ = "Welrezo - Trial Balance - " & Space(10) & "A.Y. : " _
             & Trim(frmmain.txtname(2).Text) & Space(5) & frmmain.lblchangestatus.Text & Space(20) & NameWordWiseTrim(Trim(frmmain.txtname(0).Text), 30)
        Else
            caption$ = Mid(curfile, InStrRev(curfile, "\") + 1) & " - Trial Balance - " & Space(10) & "A.Y. : " _
           & Trim(frmmain.txtname(2).Text) & Space(5) & frmmain.lblchangestatus.Text & Space(20) & NameWordWiseTrim(Trim(frmmain.txtname(0).Text), 30)
        End If
        MDIItax.Text = caption$
        ChangeMDIcaption()
        ' Each close path sets AvoidfrmActivated around Select, as cmdclose_Click does, and
        ' returns so nothing below runs on a closing form.
        If frmTbUnload = True Then
            AvoidfrmActivated = 1
            If Not Me.IsHandleCreated Then Me.Select()
            AvoidfrmActivated = 0
            Me.Close()
            Exit Sub
        End If
        If frmTbloaded = True Then
            frmTbloaded = False
            loadInitialise(False)
        End If

        If OSNotCompatible = True Then
            AvoidfrmActivated = 1
            If Not Me.IsHandleCreated Then Me.Select()
            AvoidfrmActivated = 0
            Me.Close()
            Exit Sub
        End If
        Activate()
        Toolbar1.Height = 23
        Toolbar2.Height = 23
        Toolbar3.Height = 23
        Toolbar3.BringToFront()
        PicBack.BringToFront()
        ' Puts the grid's top at Toolbar2's bottom by summing the two values in twips and
        ' converting back to pixels.
        MSFgTrialBal.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Toolbar2.Top) + VB6.PixelsToTwipsY(Toolbar2.Height))
        ' ExitRowColChange is cleared so the row-change handler called next does its work, but
        ' only when data rows exist beyond the first eight.
        ExitRowColChange = False
        If MSFgTrialBal.Rows > 8 Then
            MSFgTrialBal_RowColChange(MSFgTrialBal, New System.EventArgs())
        End If
        If setFocusToGrid = True Then
            setFocusToTop()
            setFocusToGrid = False
        End If
        MSFgTrialBal.BringToFront()
        frapanel.Refresh()
        ' plflag 1 replays a click on the PL toolbar button and 2 on BS; it is reset so the click
        ' happens once.
        If plflag = 1 Then
            Toolbar3_ButtonClick(Toolbar3.Items(toolbar_index(Toolbar3, "PL")), New System.EventArgs())
            plflag = 0
        ElseIf plflag = 2 Then
            Toolbar3_ButtonClick(Toolbar3.Items(toolbar_index(Toolbar3, "BS")), New System.EventArgs())
            plflag = 0
        End If

        ' When UnlockWithMsg returns False, the form is locked using the islocked state.
        If UnlockWithMsg(Me, 0, True, False) = False Then
            lockform(Me, islocked)
        End If
        Call ShowBSToolTipIcon()
        ' A value of 1 takes no action and 2 runs mnutoITR_Click; either way the flag returns to
        ' 0.
        If ITR_To_TB = 1 Then
        ElseIf ITR_To_TB = 2 Then
            mnutoITR_Click()
        End If
        ITR_To_TB = 0
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "Form_Activate", False, True)
    End Sub

    Private Sub frmTB_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        Dim KeyCode As Integer = eventArgs.KeyCode
        ' Dividing KeyData by &H10000 moves the modifier bits down: Shift gives 1, Control 2, Alt
        ' 4, and Ctrl+Shift gives 3.
        Dim Shift As Integer = eventArgs.KeyData \ &H10000
        On Error GoTo ErrHandler
        FormKeyUpEvent(KeyCode, Shift)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "Form_KeyUp", False, True)
    End Sub

    Public Sub frmTB_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error GoTo ErrHandler
        form_load_manual()
        ' Resize is called directly after setup, and only then is frmTB_loadcompleted set, which
        ' lets the next Activated event proceed.
        frmTB_Resize(eventSender, eventArgs)
        frmTB_loadcompleted = 1
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "Form_Load_frmTB", False, True)
    End Sub
    ''' <summary>
    ''' Reentrancy guard for frmTB_Resize: True while its body runs, so nested Resize events raised
    ''' by its own size changes return at once.
    ''' </summary>
    Dim aw As Boolean
    Private Sub frmTB_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
        On Error GoTo ErrHandler
        If IsfrmTBLoad = 0 Then Exit Sub
        If IsInitializing = True Then Exit Sub
        If avoidTBresize = True Then Exit Sub

        If aw = True Then Exit Sub
        aw = True
        Dim i As Integer, X As Integer
        ' While the MDI parent is under 400 twips tall, waits up to 200 × 10 ms (about two
        ' seconds), pumping messages, for it to grow.
        If VB6.PixelsToTwipsY(MDIItax.Height) < 400 Then
            For X = 1 To 200
                Sleep(10)
                If VB6.PixelsToTwipsY(MDIItax.Height) > 400 Then Exit For
                Application.DoEvents()
            Next
        End If
        Me.Height = frmmain.Height
        Me.Width = frmmain.Width
        Me.Top = frmmain.Top
        If VB6.PixelsToTwipsY(Me.Top) > VB6.PixelsToTwipsY(frmmain.Top) Then Me.Top = frmmain.Top
        Me.Left = frmmain.Left

        ' If the parent is still small, falls back to the primary screen's full width and its
        ' height less 300 twips.
        If VB6.PixelsToTwipsY(MDIItax.Height) < 400 Then
            Me.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height) - 300)
            Me.Width = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width
        End If

        resolutionsetings("frmTB", Me, False)
        fraImport800_600Setting()
        Dim resoup As Integer
        ' Twips divided by twips-per-pixel gives the screen width in pixels; at 800 the grid loses
        ' frapanel's height and the panel is placed directly under the grid.
        resoup = VB6.PixelsToTwipsX(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width) / VB6.TwipsPerPixelX()
        If resoup = 800 Then
            MSFgTrialBal.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(MSFgTrialBal.Height) - VB6.PixelsToTwipsY(frapanel.Height))
            frapanel.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(MSFgTrialBal.Height) + VB6.PixelsToTwipsY(MSFgTrialBal.Top))

        End If

        For i = 0 To lblalt.Count - 1
            ' Each lblalt label gets a new cursor loaded from the Icons folder under curdir1, on
            ' every resize.
            lblalt(i).Cursor = New Cursor(curdir1 & "\Icons\link.ico")
        Next i

        frapanel.Refresh()
        PicBSvideo.Top = Toolbar3.Top + Toolbar3.Height + VB6.TwipsToPixelsY(50)
        ' Sets PicBSvideo 50 twips below Toolbar3, horizontally at setleftpos(Toolbar3, 3) plus
        ' half the width of the toolbar's first item.
        PicBSvideo.Left = Toolbar3.Left + setleftpos(Toolbar3, 3) + (Toolbar3.Items(0).Width / 2)

        aw = False

        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "Form_Resize", False, True)

    End Sub
    Private Sub mnuchngcmpny_Click(Optional ByVal TlyReimport As Boolean = False)
        On Error GoTo ErrHandler
        ' The trial balance is saved before the company grids are refreshed and the import frame
        ' is shown with the TlyReimport choice.
        SaveTrialBal(0)
        CmdRefresh_Click_Event(Me, msfgTally, msfgCompany, pb1, "", True)
        showImportFrame(TlyReimport)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "mnuchngcmpny_Click", False, True)
    End Sub

    Private Sub mnucopy_Click()
        On Error GoTo ErrHandler
        TB_copy(MSFgTrialBal.Text)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "frmTB_mnucopy_Click", False, True)
    End Sub

    Private Sub mnudelPrevVal_Click()
        Dim ShowPY As Boolean
        On Error GoTo ErrHandler

        ' If the view menu caption equals ShowPYStr, SHOWHIDEPYFIG is toggled before the prompt
        ' and toggled back after it, whatever the answer.
        If mnuTbViewArray(menu_index(mnuTbViewArray, "SHOWHIDEPYFIG")).Text = ShowPYStr Then
            ShowPY = True
        End If
        If ShowPY = True Then mnuTbViewArray_Click_event("SHOWHIDEPYFIG")
        Dim msg As MsgBoxResult
        msg = MsgWelrezo("311", "GetMnuCaption", GetMnuCaptionWithoutAmp(ShowPYStr), "")
        If ShowPY = True Then mnuTbViewArray_Click_event("SHOWHIDEPYFIG")
        If msg = vbNo Then Exit Sub

        Dim del As Boolean, ExitInPreviousStat As Boolean
        Dim i As Integer, j As Integer
        ' Row-change handling is suppressed and the grid hidden while rows are removed; both are
        ' restored after the loop.
        ExitInPreviousStat = ExitRowColChange
        ExitRowColChange = True
        MSFgTrialBal.Visible = False
        ' Walks from the last row down to row 8 so RemoveItem never shifts a row not yet visited;
        ' rows 0 to 7 are never touched.
        For i = MSFgTrialBal.Rows - 1 To 8 Step -1
            del = True
            ' Rows are removed outright when column 1 or 2 has text, columns 8 and 9 are empty,
            ' and IsNormalIndex accepts the column 11 index.
            If (Trim(MSFgTrialBal.get_TextMatrix(i, 1)) <> "" Or Trim(MSFgTrialBal.get_TextMatrix(i, 2)) <> "") And Trim(MSFgTrialBal.get_TextMatrix(i, 8)) = "" And Trim(MSFgTrialBal.get_TextMatrix(i, 9)) = "" And IsNormalIndex(MSFgTrialBal.get_TextMatrix(i, 11)) Then
                MSFgTrialBal.RemoveItem(i)
                If MSFgTrialBal.ColWidth(26) > 0 Then LoadParentGrid = 1
            Else
                ' An "H" row whose index is not "8" survives only if a later row's index begins
                ' with its own; for index "12", a later "1203" keeps it. InStr = 1 is a plain
                ' prefix test, so "120" also counts.
                If UCase(Trim(MSFgTrialBal.get_TextMatrix(i, 18))) = "H" And Trim(MSFgTrialBal.get_TextMatrix(i, 11)) <> "8" Then
                    For j = i + 1 To MSFgTrialBal.Rows - 1
                        If InStr(1, Trim(MSFgTrialBal.get_TextMatrix(j, 11)), Trim(MSFgTrialBal.get_TextMatrix(i, 11))) = 1 Then
                            del = False
                            Exit For
                        End If
                    Next j
                Else
                    del = False
                End If
                If del = True Then
                    MSFgTrialBal.RemoveItem(i)
                    If MSFgTrialBal.ColWidth(26) > 0 Then LoadParentGrid = 1
                Else
                    ' Rows that are kept have only columns 1 and 2 cleared.
                    MSFgTrialBal.set_TextMatrix(i, 1, "")
                    MSFgTrialBal.set_TextMatrix(i, 2, "")
                End If
            End If
        Next i
        OldTotalYRCH(MSFgTrialBal)
        trailbal_appearence(0, False)
        MSFgTrialBal.Visible = True
        ExitRowColChange = ExitInPreviousStat
        setFocusToTop()

        Call SetPicturesToCol(MSFgTrialBal, picL, picT, picB, picR)

        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "mnudelPrevVal_Click", False, True)
    End Sub

    Private Sub mnuInventory_Click()
        On Error GoTo ErrHandler
        ' Cell (1, 19) of frmmain.msfg1 toggles between 0 and 1, the menu caption changes to offer
        ' the opposite choice, and data is re-imported; any other value does nothing, and
        ' non-numeric text reads as 0.
        If Val(frmmain.msfg1.get_TextMatrix(1, 19)) = 0 Then
            frmmain.msfg1.set_TextMatrix(1, 19, "1")
            mnuTallyImportArray(menu_index(mnuTallyImportArray, "INVENTORY")).Text = "&Without Inventory"
            reImport()
            If entry_REPEAT = True Then Exit Sub
        ElseIf Val(frmmain.msfg1.get_TextMatrix(1, 19)) = 1 Then
            frmmain.msfg1.set_TextMatrix(1, 19, "0")
            mnuTallyImportArray(menu_index(mnuTallyImportArray, "INVENTORY")).Text = "&With Inventory"
            reImport()
            If entry_REPEAT = True Then Exit Sub
        End If
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "mnuInventory_Click", False, True)
    End Sub

    Private Sub mnupaste_Click()
        On Error GoTo ErrHandler
        TB_paste()
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "frmTB_mnupaste_Click", False, True)
    End Sub

    Private Sub mnuGrp_Click()
        On Error GoTo ErrHandler
        RowViews = 2
        Dim hideGrid As New winhidegrid
        Dim resRow As Integer
        hideGrid.Rows = 0
        ' Builds a filter table from text split into rows at "#" and fields at "/": a header row,
        ' then the conditions Group = Y, OR Group = H, OR Index = tb.IndexTypPrvnt, each on its
        ' column number with type A.
        StringToGrid(hideGrid, "conjunction/colname/condition/value/colnum/datatype/Exist#(/Group/EQUALS/Y/" & rcol.GROUPNO & "/A#OR/Group/EQUALS/H/" & rcol.GROUPNO & "/A#OR/Index/EQUALS/" & tb.IndexTypPrvnt & "/" & tb.AutoHeadIndex & "/A", "<", "#", "/", False)
        resRow = FindTotalRowInTB(MSFgTrialBal)
        ' Applies the filter to the grid using the total row found above, then resets the grid to
        ' row 0 and redraws column pictures.
        RsltToGrid("", "", MSFgTrialBal, hideGrid, 7, True, resRow)
        MSFgTrialBal.Row = 0
        Call SetPicturesToCol(MSFgTrialBal, picL, picT, picB, picR)
        hideGrid = Nothing
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "mnuGrp_Click", False, True)
    End Sub

    Private Sub mnuLdgr_Click()
        On Error GoTo ErrHandler
        RowViews = 1
        Dim hideGrid As New winhidegrid
        Dim resRow As Integer
        hideGrid.Rows = 0
        ' Same filter as mnuGrp_Click except Group = N, with RowViews 1.
        StringToGrid(hideGrid, "conjunction/colname/condition/value/colnum/datatype/Exist#(/Group/EQUALS/N/" & rcol.GROUPNO & "/A#OR/Group/EQUALS/H/" & rcol.GROUPNO & "/A#OR/Index/EQUALS/" & tb.IndexTypPrvnt & "/" & tb.AutoHeadIndex & "/A", "<", "#", "/", False)
        resRow = FindTotalRowInTB(MSFgTrialBal)
        RsltToGrid("", "", MSFgTrialBal, hideGrid, 7, True, resRow)
        MSFgTrialBal.Row = 0
        Call SetPicturesToCol(MSFgTrialBal, picL, picT, picB, picR)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "mnuLdgr_Click", False, True)
    End Sub

#Region "Windows Form Designer generated code "
	Public WithEvents lblcompanystatus As System.Windows.Forms.Label
    Public WithEvents cmbtlycompnyStatus As System.Windows.Forms.ComboBox
#End Region
End Class
