' Manages re-importing a trial balance from Tally and the panel used to pick the company to
' import. reImport refreshes the list of open companies into msfgCompany and finds the company
' recorded in row 1 of frmmain.msfg1, first by name and then, if the name repeats, by the code and
' first field kept in column 20. It then starts the import through cmd_master_outgrid_Click. If no
' company matches, showImportFrame brings up the import panel instead, and SetLablCaption sets its
' message from whether any company was found. AskMessageBeforeEdit asks for one confirmation
' before amount columns of a Tally trial balance are edited, and records the answer as an ISEDITED
' flag in column 27.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class frmTB
    Inherits System.Windows.Forms.Form
    Private Sub reImport()
        On Error GoTo errHandler
        Dim CompCount, i As Integer
        Dim TempForIT, TempCode As String
        TempForIT = ""
        TempCode = ""
        Dim FldName As Integer
        Dim AmtEdited As Boolean
        Dim TempSelectedRow As String = ""
        Dim CompName As Integer
        Dim TempCompName As String = ""
        Dim TempHBG As String
        Dim TempLog As String = ""
        Dim MsgType As Byte
        If UnlockWithMsg(Me, 1, ) = False Then Exit Sub
        ' A non-zero width for column 4 is remembered here so that the tree view is switched on
        ' again after the import finishes.
        If MSFgTrialBal.ColWidth(4) > 0 Then AmtEdited = True
        ' A trial balance marked as manual is not looked up in Tally; the grids are refreshed and
        ' the import panel is shown instead.
        If UCase(Trim(frmmain.msfg1.TextMatrix(1, 15))) = "#MANUALTB$YES|" Then
            CmdRefresh_Click_Event(Me, msfgTally, msfgCompany, pb1, , True)
            showImportFrame()
            Exit Sub
        End If
        If UCase(getArgColVal("AMOUNTEDITED", Trim(frmmain.msfg1.TextMatrix(1, 27)))) = "YES" Then
            MsgType = 4
            TempLog = "You have altered the balances of some of the ledgers. If you re-import from Tally, the changes made by you will be lost." & vbCrLf & "Do you want to continue?"
        End If
        ' MsgType 4 plus 256 gives Yes/No buttons with No as the default. The prompt appears only
        ' when the AMOUNTEDITED flag set TempLog.
        If TempLog <> "" Then If MsgBoxvb6(TempLog, MsgType + 256, ProductTitle) = MsgBoxResult.No Then Exit Sub
        TempCompName = UCase(Trim(frmmain.msfg1.TextMatrix(1, 15))) 'Company Name from frmmain.msfg1 for importing in frmTB
        ' A name may carry a "<SEPG>" suffix; only the text before it is compared against column 0
        ' of msfgCompany.
        If InStr(1, TempCompName, "<SEPG>", vbTextCompare) > 0 Then
            TempCompName = Mid(TempCompName, 1, InStr(1, TempCompName, "<SEPG>") - 1) 'If MultiGex this is used..not neccessary when reimport in frmTB
        End If
        ' Column 20 holds three fields separated by "?", written at the later steps from
        ' msfgCompany columns 2, 3 and 1. For "AB?CD?EF", TempForIT becomes "AB", TempHBG becomes
        ' "CD?EF" and TempCode becomes "EF".
        TempHBG = frmmain.msfg1.TextMatrix(1, 20)
        If Trim(TempHBG) <> "" Then
            TempForIT = UCase(Trim(Mid(TempHBG, 1, InStr(1, TempHBG, "?") - 1)))
            TempHBG = Mid(TempHBG, InStr(1, TempHBG, "?") + 1)
            TempCode = Mid(TempHBG, InStr(1, TempHBG, "?") + 1)
        End If
        FldName = -1
        ' The company grid must be refreshed before it is scanned, so that the row indexes
        ' collected below are current.
        CmdRefresh_Click_Event(Me, msfgTally, msfgCompany, pb1, , True)
        ' Matching row indexes build up as a comma-terminated list. For example, matches in rows 2
        ' and 5 give "2,5," with CompCount 2.
        For i = 1 To msfgCompany.Rows - 1
            If UCase(Trim(msfgCompany.TextMatrix(i, 0))) = TempCompName Then
                CompCount = CompCount + 1
                TempSelectedRow = TempSelectedRow & i & ","
            End If
        Next
        ' The Prime and aggregate flags are cleared so that values from an earlier import do not
        ' carry into this one.
        SaveTrialBal(0)
        IsTallyPrime = False
        IsgrpComp = 0
        If CompCount = 1 Then
            ' The trailing comma is dropped, so "3," becomes row 3.
            CompName = Val(Mid(TempSelectedRow, 1, Len(TempSelectedRow) - 1))
            ' Column 20 is rewritten from the chosen row so that a later reImport can tell apart
            ' companies with the same name.
            frmmain.msfg1.TextMatrix(1, 20) = msfgCompany.TextMatrix(CompName, 2) & "?" & msfgCompany.TextMatrix(CompName, 3) & "?" & msfgCompany.TextMatrix(CompName, 1)

            If InStr(1, msfgCompany.TextMatrix(CompName, 4), "#IsTallyPrime$YES|", vbTextCompare) > 0 Then
                IsTallyPrime = True
                If InStr(1, msfgCompany.TextMatrix(CompName, 5), "#ISAGGREGATE$YES|", vbTextCompare) > 0 Then
                    IsgrpComp = 1
                End If
            End If
            Call cmd_master_outgrid_Click(cmd_master_outgrid, New System.EventArgs())
            ' When the shared entry_REPEAT flag is set after the import, the routine exits before
            ' the tree view is restored.
            If entry_REPEAT Then Exit Sub
            If AmtEdited = True Then
                mnuTbViewArray_Click_event("TREEVIEW")
            End If
            Exit Sub
        ElseIf CompCount > 1 Then
            ' Each pass reads the head of the list and then drops it: "2,5," gives row 2, then
            ' "5,". A row is taken only if both column 1 and column 2 match the stored values.
            For CompName = 0 To CompCount - 1
                FldName = Val(Mid(TempSelectedRow, 1, InStr(1, TempSelectedRow, ",") - 1))
                If UCase(Trim(msfgCompany.TextMatrix(FldName, 1))) = UCase(Trim(TempCode)) Then
                    If UCase(Trim(msfgCompany.TextMatrix(FldName, 2))) = UCase(Trim(TempForIT)) Then
                        frmmain.msfg1.TextMatrix(1, 20) = msfgCompany.TextMatrix(FldName, 2) & "?" & msfgCompany.TextMatrix(FldName, 3) & "?" & msfgCompany.TextMatrix(FldName, 1)
                        If InStr(1, msfgCompany.TextMatrix(FldName, 4), "#IsTallyPrime$YES|", vbTextCompare) > 0 Then
                            IsTallyPrime = True
                            If InStr(1, msfgCompany.TextMatrix(FldName, 5), "#ISAGGREGATE$YES|", vbTextCompare) > 0 Then
                                IsgrpComp = 1
                            End If
                        End If
                        Call cmd_master_outgrid_Click(cmd_master_outgrid, New System.EventArgs())
                        If entry_REPEAT Then Exit Sub
                        If AmtEdited = True Then
                            mnuTbViewArray_Click_event("TREEVIEW")
                        End If
                        Exit Sub
                    End If
                End If
                TempSelectedRow = Mid(TempSelectedRow, InStr(1, TempSelectedRow, ",") + 1)
            Next CompName
            ' None of the rows with the same name matched the stored code. Message 411 names the
            ' company, and the panel opens with the status choice hidden.
            MsgWelrezo("411", "CompanyName", TempCompName)
            showImportFrame(True)
        Else
            MsgWelrezo("411", "CompanyName", TempCompName)
            showImportFrame(True)
        End If

        Exit Sub
' Errors are logged with the routine name and are not raised again, so the caller continues as if
' reImport had finished.
errHandler:
        TempCompName = Err.Description & Space(10) & "reImport"
        msglog(TempCompName)
    End Sub
    ''' <summary>
    ''' A double click behaves like clicking PicUserBtns(0), the button that is shown only while the
    ''' company grid is visible.
    ''' </summary>
    Private Sub msfgCompany_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles msfgCompany.DblClick
        On Error GoTo errHandler
        Call PicUserBtns_Click(PicUserBtns.Item(0), New System.EventArgs())
        If entry_REPEAT = True Then Exit Sub
        Exit Sub
errHandler:
        Dim TempError As String
        TempError = Err.Description & Space(10) & "msfgCompany_DblClick"
        msglog(TempError)
    End Sub

    Private Sub msfgCompany_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles msfgCompany.ClickEvent
        On Error GoTo errHandler
        lblgtooltip.Visible = False
        Exit Sub
errHandler:
        Dim TempError As String
        TempError = Err.Description & Space(10) & "msfgCompany_Click"
        msglog(TempError)
    End Sub

    ''' <summary>
    ''' A tooltip for the cell under the mouse is shown only inside the grid's rows and columns and
    ''' when CanshowTooltip allows it. The position is taken relative to the form's Left and Top.
    ''' </summary>
    Private Sub msfgCompany_MouseMoveEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_MouseMoveEvent) Handles msfgCompany.MouseMoveEvent
        On Error GoTo errHandler
        Dim temprow As Integer
        Dim TempXvalue As Single
        Dim TempYvalue As Single
        With msfgCompany
            If .MouseRow < .Rows And .MouseCol < .Cols Then
                If CanshowTooltip(eventSender.mouseposition.x, eventSender.mouseposition.y, msfgCompany, FraTlyImport) = True Then
                    TempXvalue = Val(eventSender.MousePosition.X) - Me.Left
                    TempYvalue = Val(eventSender.MousePosition.y) - Me.Top
                    temprow = .MouseRow
                    showtooltip_new(lblgtooltip, msfgCompany, .TextMatrix(.MouseRow, .MouseCol), temprow, TempXvalue, TempYvalue)
                Else
                    lblgtooltip.Visible = False
                End If
            Else
                lblgtooltip.Visible = False
            End If

        End With

        Exit Sub
errHandler:
        Dim TempError As String
        TempError = Err.Description & Space(10) & "msfgCompany_MouseMove"
        msglog(TempError)
    End Sub
    ''' <summary>
    ''' The Tally path is saved only when it differs from the stored value, ignoring case and outer
    ''' spaces.
    ''' </summary>
    Private Sub SaveTlyPath()
        On Error GoTo Errorline
        Dim TempTlypath As String
        Dim AlreadySavedPath As Boolean
        TempTlypath = ""
        Call GetCompInfoFromGrid(MDIItax.Msfg_UserInfo, "TLYPATH", TempTlypath)
        If UCase(Trim(txtTlyPath.Text)) = UCase(Trim(TempTlypath)) Then
            AlreadySavedPath = True
        End If
        If AlreadySavedPath = False Then
            Call SaveCompInfoToGrid(MDIItax.Msfg_UserInfo, "TLYPATH", txtTlyPath.Text)
        End If
        Exit Sub
Errorline:
        Dim TempError As String
        TempError = Err.Description & Space(10) & "SaveTlyPath"
        msglog(TempError)
    End Sub
    ''' <summary>
    ''' Rows of msfgTally whose column 7 is "LS" are skipped. A match of column 1 with pcname() only
    ''' selects which of the two "not found" messages is shown.
    ''' </summary>
    Public Sub SetLablCaption()
        On Error GoTo Errorline
        Dim i As Integer
        Dim Tempmatch As Boolean
        For i = 0 To msfgTally.Rows - 1
            If Trim(msfgTally.TextMatrix(i, 7)) = "LS" Then
            Else
                If (UCase(Trim(msfgTally.TextMatrix(i, 1))) = UCase(Trim(pcname()))) Then
                    Tempmatch = True
                    Exit For
                End If
            End If
        Next i
        ' Row 0 is not scanned as a company in reImport, so more than one row means at least one
        ' company is listed.
        If msfgCompany.Rows > 1 Then
            msfgCompany.Visible = True
            PicUserBtns(0).Visible = True
            PicUserBtns(1).Top = PicUserBtns(0).Top
            Lblimport.Text = "The list of companies, which are kept open in 'Tally' program, is given below. Double click the relevant Company to import."
        Else
            msfgCompany.Visible = False
            PicUserBtns(0).Visible = False
            ' With the grid and import button hidden, the remaining button moves up to the label's
            ' position.
            PicUserBtns(1).Top = Lblimport.Top
            If Tempmatch Then
                Lblimport.Text = "No Company is open in 'Tally'." & vbCrLf & "Open relevant Company in 'Tally' and then click 'Refresh'."
            Else
                Lblimport.Text = "'Tally' program is not running in your PC." & vbCrLf & "Please run 'Tally' program and then click 'Refresh'."
            End If
        End If
        Exit Sub
Errorline:
        Dim TempError As String
        TempError = Err.Description & Space(10) & "SetLablCaption"
        msglog(TempError)

    End Sub
    ''' <summary>
    ''' Leaving the path box recalculates the panel message and the grid's visibility.
    ''' </summary>
    Private Sub txtTlyPath_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtTlyPath.Leave
        On Error GoTo errHandler
        Call SetLablCaption()
        Exit Sub
errHandler:
        Dim TempError As String
        TempError = Err.Description & Space(10) & "txtTlyPath_LostFocus"
        msglog(TempError)
    End Sub
    ''' <summary>
    ''' Control positions are fixed multiples of FraTlyImport.Top. For example, a Top of 100 places
    ''' chkBrowse at about 323.6, txtTlyPath at about 377.4 and lblcompanystatus at about 417.0.
    ''' </summary>
    Private Sub showImportFrame(Optional ByVal Reimport As Boolean = False)
        On Error GoTo Erstro
        chkBrowse.Top = FraTlyImport.Top * 3.2358490566037736#
        txtTlyPath.Top = FraTlyImport.Top * 3.7735849056603774#
        PicUserBtns(4).Top = txtTlyPath.Top
        PicUserBtns(3).Top = txtTlyPath.Top
        _picTallyHelp_1.Top = chkBrowse.Top + (chkBrowse.Height / 2) - (_picTallyHelp_1.Height / 2)
        lblcompanystatus.Top = FraTlyImport.Top * 4.169811320754717#
        cmbtlycompnyStatus.Top = lblcompanystatus.Top
        cmbtlycompnyStatus.Left = FraTlyImport.Width / 2
        cmbtlycompnyStatus.Text = UCase(Trim(GetOptionsGridValue("TB_FORMAT")))
        'If domestic company then status of company is domestic only
        If (ay_First_part < 2024 OrElse UCase(select_status) = "DOMESTIC COMPANY" OrElse Reimport = True) Then
            cmbtlycompnyStatus.Visible = False
            lblcompanystatus.Visible = False
        Else
            lblcompanystatus.Visible = True
            cmbtlycompnyStatus.Visible = True
        End If

        If Trim(txtTlyPath.Text) <> "" Then
            txtTlyPath.Visible = True
            PicUserBtns(4).Visible = True
        End If
        FraTlyImport.Visible = True
        FraTlyImport.BringToFront()
        ' When the company grid is visible, the first cell gets focus so that the keyboard can be
        ' used to pick a company.
        If msfgCompany.Visible = True Then
            msfgCompany.Row = 0
            msfgCompany.Col = 0
            msfgCompany.Focus()
        End If
        Exit Sub
Erstro:
        Dim TempError As String
        TempError = Err.Description & Space(10) & "showImportFrame"
        msglog(TempError)
    End Sub
    ''' <summary>
    ''' Returns True to allow the edit and False when the user declines or an error occurs. A
    ''' tempIndex of "9", columns outside the listed set, an ISEDITED flag already set to YES, or
    ''' TallyTB being False all return True without a prompt.
    ''' </summary>
    Private Function AskMessageBeforeEdit(ByVal TempRow As Integer, ByVal TempCol As Integer, Optional ByRef tempIndex As String = "") As Boolean
        On Error GoTo errHand
        Dim TempEdited As String
        AskMessageBeforeEdit = True
        If Not tempIndex = CStr(9) Then
            If TempCol = 6 Or TempCol = 8 Or TempCol = 9 Or TempCol = 10 Or TempCol = 27 Or TempCol = 26 Or TempCol = 4 Then
                TempEdited = getArgColVal("ISEDITED", Trim(frmmain.msfg1.TextMatrix(1, 27)))
                If UCase(Trim(TempEdited)) = "YES" Then GoTo L3
                If TallyTB = True Then
                    If MsgWelrezo("413") = MsgBoxResult.Yes Then

                        ' An existing flag value is replaced, for example "#ISEDITED$NO|" becomes
                        ' "#ISEDITED$YES|"; otherwise the flag is appended.
                        If InStr(1, frmmain.msfg1.TextMatrix(1, 27), "#ISEDITED$", vbTextCompare) > 0 Then
                            frmmain.msfg1.TextMatrix(1, 27) = Replace(frmmain.msfg1.TextMatrix(1, 27), "#ISEDITED$" & TempEdited & "|", "#ISEDITED$YES|")
                        Else
                            frmmain.msfg1.TextMatrix(1, 27) = frmmain.msfg1.TextMatrix(1, 27) & "#ISEDITED$" & "YES|"
                        End If
                        SetBackFocus(Me.MSFgTrialBal)

                        ' When column 1 or 2 is hidden, the argument column is rebuilt and level 1
                        ' is collapsed with redraw turned off. The earlier redraw state and row
                        ' are then restored.
                        If MSFgTrialBal.ColWidth(2) = 0 Or MSFgTrialBal.ColWidth(1) = 0 Then
                            updateArgumentCol(False)
                            Dim RedrawStatus As Boolean = Me.MSFgTrialBal.Redraw
                            Dim RowNoLocal As Integer
                            Me.MSFgTrialBal.Redraw = False
                            RowNoLocal = Me.MSFgTrialBal.Row
                            CollapseExpandLevel1()
                            Me.MSFgTrialBal.Redraw = RedrawStatus
                            Me.MSFgTrialBal.Row = RowNoLocal
                        End If
                        Return True
                    Else
                        AskMessageBeforeEdit = False
                        SetBackFocus(Me.MSFgTrialBal)
                        Return AskMessageBeforeEdit
                    End If
                End If
            End If
        End If
        Exit Function
errHand:
        AskMessageBeforeEdit = False
        Dim TempError As String
        TempError = Err.Description & Space(10) & "AskMessageBeforeEdit"
        msglog(TempError)
' Reached directly from the ISEDITED check, leaving the True set at the start as the result.
L3:

    End Function
End Class
