' Holds several helpers and event handlers of the frmTB form. SplChar_Correction_TB reconciles
' grid texts that differ only in escape sequences. saveTBImportBatch keeps a rolling "/"-separated
' list of batch numbers in a cell of frmmain.msfg1. getIndex_frmTB works out the next dotted child
' index under a parent row of MSFgTrialBal. The click and tick handlers send picture buttons and
' toolbar buttons to the form's other routines, and they share form state such as fraAdjEntry,
' IdentifySheet and LostFocusFlag. Each routine sends any runtime error to msglog, tagged with its
' own name, and does not raise it further.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class frmTB
    Inherits System.Windows.Forms.Form
#Region "Declaration"
    ''' <summary>
    ''' Hidden at the start of every toolbar click, together with the other tooltip controls.
    ''' </summary>
    Public WithEvents lblgtooltip As System.Windows.Forms.Label
#End Region

#Region "Splchar_correction_TB"
    ''' <summary>
    ''' For each source row whose text in SCmprCol contains a backslash, finds one target row in
    ''' TStartRow..TEndRow whose TRplcCol text becomes the same as the source once its raw special
    ''' characters are written as escapes, and then overwrites that target cell with the source
    ''' text. Each target row is matched at most once.
    ''' </summary>
    Private Sub SplChar_Correction_TB(ByRef TargetGrid As AxwingridCAERPV1.Axwingrid, ByVal TStartRow As Integer, ByVal TEndRow As Integer, _
                                      ByVal TRplcCol As Integer, ByRef SourceGrid As AxwingridCAERPV1.Axwingrid, ByVal SStartRow As Integer, _
                                      ByVal SendRow As Integer, ByVal SCmprCol As Integer)

        On Error GoTo ErrHandler
        Dim symarr() As String
        Dim usedarr As String
        Dim j As Integer, i As Integer, ubnd As Integer, ubound2 As Integer, m As Integer
        Dim UsedFlag As Boolean
        Dim Used As String
        Dim SpeicalCharArr() As String
        Dim charArrUbnd As Integer
        Dim commdelimiter As String

        commdelimiter = ","
        ' symarr and SpeicalCharArr are paired by position, so the raw form at index n must belong
        ' to the escape at index n. Carriage return and line feed appear as the entity text
        ' "&#13;" and "&#10;".
        symarr = Split("?|\|""|'|" & vbVerticalTab & "|&#13;|&#10;|" & vbTab & "|" & vbBack & "|" & Chr(7), "|")
        ubnd = UBound(symarr)
        SpeicalCharArr = Split("\?|\\|\""|\'|\v|\r|\n|\t|\b|\a", "|")
        charArrUbnd = UBound(SpeicalCharArr)

        For i = SStartRow To SendRow


            ' Guards SendRow against running past the real row count of the source grid.
            If SourceGrid.Rows <= i Then Exit For

            ' Only source texts containing a backslash can hold escapes, so the other rows are
            ' skipped.
            If InStr(1, SourceGrid.TextMatrix(i, SCmprCol), "\") > 0 Then
                UsedFlag = False
                ' If an unused target row already matches the source exactly, ignoring case,
                ' nothing needs correcting and the source row is skipped.
                For m = TStartRow To TEndRow
                    If StrComp(TargetGrid.TextMatrix(m, TRplcCol), SourceGrid.TextMatrix(i, SCmprCol), vbTextCompare) = 0 Then
                        If InStr(1, commdelimiter, "," & m & ",") = 0 Then
                            UsedFlag = True
                            Exit For
                        End If
                    End If
                Next

                If Not UsedFlag Then

                    Used = SourceGrid.TextMatrix(i, SCmprCol)

                    For m = TStartRow To TEndRow
                        If InStr(1, commdelimiter, "," & m & ",") = 0 Then
                            UsedFlag = False
                            ' Works on a copy, so a target row that fails to match keeps its
                            ' original text.
                            usedarr = TargetGrid.TextMatrix(m, TRplcCol)

                            j = InStr(1, Used, "\")

                            ' Walks the backslashes of the source from left to right. Each
                            ' replacement makes the target copy line up with the source up to that
                            ' position, so the next backslash index j applies to both strings.
                            Do While j > 0

                                ' The text before the current backslash must already agree.
                                ' Otherwise this target row cannot match and the walk stops.
                                If Mid(Used, 1, j - 1) = Mid(usedarr, 1, j - 1) Then
                                    For ubound2 = LBound(symarr) To ubnd
                                        ' Identifies the escape at j by its two characters. An
                                        ' unknown escape such as "\x" leaves the copy unchanged
                                        ' for this position.
                                        If StrComp(Mid(Used, j, 2), SpeicalCharArr(ubound2)) = 0 Then
                                            If StrComp(Mid(usedarr, j, Len(symarr(ubound2))), symarr(ubound2)) = 0 Then
                                                ' Example: source "Cash\tBox" against target "Cash"
                                                ' & vbTab & "Box" gives usedarr "Cash\tBox", which
                                                ' then equals the source. The five-character "&#13;"
                                                ' shrinks to the two-character "\r".
                                                usedarr = Mid(usedarr, 1, j - 1) & SpeicalCharArr(ubound2) & Mid(usedarr, j + Len(symarr(ubound2)))
                                            End If

                                            ' Only one escape can match a given two-character
                                            ' sequence, so the search ends at the first hit,
                                            ' whether or not the raw form was found in the target.
                                            Exit For
                                        End If
                                    Next
                                    'charArray loop.........

                                    If StrComp(usedarr, Used, vbTextCompare) = 0 Then
                                        ' The whole string is compared after every replacement, so
                                        ' a match is found as soon as enough escapes have been
                                        ' applied.
                                        UsedFlag = True
                                        Exit Do
                                    End If

                                Else
                                    Exit Do
                                End If
                                ' Resumes the search after the two-character escape, so for "\\"
                                ' the second backslash is not taken as the start of a new escape.
                                j = InStr(j + 2, Used, "\")
                            Loop

                            If UsedFlag Then
                                ' Writes the source text with its escapes into the target and
                                ' records the row as used, so later source rows cannot claim it.
                                TargetGrid.TextMatrix(m, TRplcCol) = SourceGrid.TextMatrix(i, SCmprCol)
                                commdelimiter = commdelimiter & m & ","
                                Exit For
                            End If
                        End If
                    Next
                End If
            End If
        Next
        symarr = Nothing
        SpeicalCharArr = Nothing
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "SplChar_Correction_TB", False, True)
    End Sub

#End Region

#Region "SaveTBImportBatch"
    ' to show information of current file in main form
    Private Sub saveTBImportBatch()
        On Error GoTo err_Handler
        Dim lastBatchPresent As String
        Dim secondLastBatch As String
        Dim moreThanTwentyflag As Integer
        ' Reads the batch history, such as "/3/7/12", with one "/"-prefixed entry per imported
        ' batch.
        lastBatchPresent = Trim(frmmain.msfg1.TextMatrix(5, 11))

        ' On an empty history the current batch starts the list, and the routine marks this as the
        ' first update.
        If lastBatchPresent = "" Then
            CY_TBUpdate_FirstTime = 1
            frmmain.msfg1.TextMatrix(5, 11) = "/" & batchno
            Exit Sub
        Else
            ' Takes the last entry with its slash. For "/3/7/12" this gives "/12".
            secondLastBatch = Mid(lastBatchPresent, InStrRev(lastBatchPresent, "/"))

            ' Importing the same batch again does not add a duplicate of the last entry.
            If Not Trim(secondLastBatch) = Trim("/" & batchno) Then
                ' Counts the slashes, which is the number of entries.
                moreThanTwentyflag = Len(lastBatchPresent) - Len(Replace(lastBatchPresent, "/", ""))
                If moreThanTwentyflag >= 20 Then
                    ' With 20 or more entries, the oldest is dropped by cutting everything before
                    ' the second slash, so "/3/7/12" would become "/7/12". The append below then
                    ' brings the count back to 20.
                    frmmain.msfg1.TextMatrix(5, 11) = Mid(lastBatchPresent, InStr(InStr(1, lastBatchPresent, "/") + 1, lastBatchPresent, "/"))
                End If
                frmmain.msfg1.TextMatrix(5, 11) = frmmain.msfg1.TextMatrix(5, 11) & "/" & batchno
            End If
        End If
        Exit Sub
err_Handler:
        msglog(Err.Description & Space(10) & "saveTBImportBatch", False, True)
    End Sub
#End Region

#Region "GetIndex_FrmTB"
    '/////////////////////////////////////////////////////
    'Global FUNCTIONS
    'If the current projects grid columns are to be referred
    'to GetIndex function

    Private Function getIndex_frmTB(ByRef parentname As String, ByRef last_parent As String, ByRef last_index As String, ByRef parent_row_no As Double) As String

        Dim maxIndex As Integer
        Dim last_parent_flag As Integer
        Dim k, m As Integer
        Dim srtsame As String
        Dim parentIndex As String
        On Error GoTo GetIndexErr

        parentIndex = ""

        ' Searches the trial balance from row 8 for the parent row. Column 6 holds the name,
        ' column 18 the "Y" flag and column 11 the dotted index.
        For k = 8 To MSFgTrialBal.Rows - 1
            last_parent_flag = 0
            ' When the caller passes the same parent as last time, the scan jumps straight to the
            ' remembered parent_row_no. If that row no longer matches, the loop ends without
            ' searching the others.
            If last_parent = parentname And last_parent <> "" Then
                k = parent_row_no
                last_parent_flag = 1
            End If

            If UCase(Trim(MSFgTrialBal.TextMatrix(k, 6))) = UCase(Trim(parentname)) And UCase(Trim(MSFgTrialBal.TextMatrix(k, 18))) = "Y" Then
                parentIndex = MSFgTrialBal.TextMatrix(k, 11)
                For m = k + 1 To MSFgTrialBal.Rows - 1
                    ' Children are read only while the preceding row has a non-empty index, so a
                    ' row with an empty index ends the parent's block.
                    If Trim(MSFgTrialBal.TextMatrix(m - 1, 11)) = "" Then
                        Exit For
                    Else
                        srtsame = MSFgTrialBal.TextMatrix(m, 11)
                    End If

                    If parentIndex & "." = VB.Left(srtsame, Len(parentIndex) + 1) Then
                        srtsame = Mid(srtsame, Len(parentIndex) + 2)

                        If InStr(1, srtsame, ".") > 0 Then
                            srtsame = Val(Mid(srtsame, 1, InStr(1, srtsame, ".") - 1))
                        Else
                            srtsame = Val(srtsame)
                        End If

                        If maxIndex < srtsame Then
                            maxIndex = Val(srtsame)
                        End If
                    End If
                Next
                Exit For
            Else
                If last_parent_flag = 1 Then
                    Exit For
                End If
            End If
        Next
        ' The maximum child segment plus one gives the new index. With children 1, 4 and 2 under
        ' "2.3" the result is "2.3.5". If the parent is not found, parentIndex stays empty and the
        ' result is ".1".
        Return parentIndex & "." & maxIndex + 1

GetIndexErr:
        msglog(Err.Description & Space(10) & "getIndex_frmTB", False, True)
    End Function
#End Region

#Region "Form Events"
    Private Sub PicBSvideo_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PicBSvideo.Click
        On Error GoTo PicBSClick_Err
        ' Records the click in the user-info grid with today's date before starting the external
        ' video downloader from curdir1.
        Call SaveCompInfoToGrid(MDIItax.Msfg_UserInfo, "BS_Icon_click", VB6.Format(VB.Today, "dd-mmm-yyyy"), "", Nothing, False, False, False)
        Call CheckAndShell(curdir1 & "\WebDownload.exe", "#Identity$Video|#Filename$Balance Sheet Tool|#RunAs$DIRECTPLAY|#GetDownloadDetailsFromGrid$YES|", False, AppWinStyle.NormalFocus, -1, "")
        ' The video icon is hidden once it has been used.
        PicBSvideo.Visible = False
        Exit Sub
PicBSClick_Err:
        msglog(Err.Description & Space(10) & "PicBSvideo_Click", False, True)
    End Sub

    Private Sub PicUserBtns_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PicUserBtns.Click
        ' PicUserBtns is a control array. The sender's position in the array picks the action, and
        ' it is also added to the error log entry.
        Dim Index As Short = PicUserBtns.GetIndex(eventSender)

        On Error GoTo PicUserBtns_Err_Handler

        ' Each index stands for one command button of the form and runs that button's click
        ' routine.
        Select Case Index
            Case 0 'import
                cmdImport_Click()
            Case 1 'reset
                CmdRefresh_Click()
            Case 2 'repair
                cmdRepair_Click()
            Case 3 'tlybrowse
                cmdTlyBrowse_Click()
            Case 4 'tlypathok
                cmdTlyPathOK_Click()
            Case 5 'tlyopen
                cmdTlyOpen_Click()
            Case 6 'cancel
                CmdCnclDel_Click()
            Case 7 'delete
                cmddelete_Click()
        End Select
        Exit Sub
PicUserBtns_Err_Handler:
        msglog(Err.Description & Space(10) & "frmTB-PicUserBtns_Click_" & Index, False, True)
    End Sub

    Private Sub timeruserbtns_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles timeruserbtns.Tick
        On Error GoTo timerBtnError
        ' Disabled before the work is done, so each Enabled = True produces only one tick.
        timeruserbtns.Enabled = False
        Dim i As Integer
        For i = 0 To PicUserBtns.Count - 1
            Call PicBtnTransform(PicUserBtns(i), 1)
        Next
        Exit Sub
timerBtnError:
        msglog(Err.Description & Space(10) & "frmTB-TimerUserBtns_Timer", False, True)
    End Sub
    Private Sub Toolbar1_ButtonClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Toolbar1_Button1.Click, _
        _Toolbar1_Button2.Click, _Toolbar1_Button3.Click, _Toolbar1_Button4.Click, _Toolbar1_Button5.Click, _Toolbar1_Button6.Click, _
        _Toolbar1_Button7.Click, _Toolbar1_Button8.Click, _Toolbar1_Button9.Click

        ' The sender is the clicked ToolStripItem. Its Tag, trimmed and upper-cased, picks the
        ' action below.
        Dim Button1 As System.Windows.Forms.ToolStripItem = CType(eventSender, System.Windows.Forms.ToolStripItem)
        On Error GoTo Err_Handler
        If lbltooltip.Visible Then
            pictooltip.Visible = False
            lbltooltip.Visible = False
        End If
        lblgtooltip.Visible = False
        frmTBMap.Visible = False
        MsfgParentLink.Visible = False
        ' Commits a pending edit in txtinput before any toolbar action reads the grid.
        If LostFocusFlag = True Then
            txtinput_Leave(txtinput, New System.EventArgs())
        End If
        Select Case Trim(UCase(Button1.Tag))
            Case Is <> "HOME"
                ' While the repair or Tally import panel is open, only HOME is handled.
                If FraRepair.Visible = True Then Exit Sub
                If FraTlyImport.Visible = True Then Exit Sub
        End Select
        ' Simulating Button State
        CType(Me.Toolbar1.Items.Item(Button1.Owner.Items.IndexOf(Button1)), ToolStripButton).Checked = True
        Select Case Trim(UCase(Button1.Tag))
            Case "SAVE"
                Call mnusave_Click()
            Case "PRINTPREV"
                Call mnuexporttoexcel_Click(True)
            Case "EXPORTEXCEL"
                If fraAdjEntry.Visible Then
                    Call cmdAdjExporttoxl_Click(False)
                Else
                    ' Which export runs depends on IdentifySheet. Value 0 runs the main export and
                    ' values 1 and 2 run the BS/PL export. Any other value exports nothing.
                    If IdentifySheet = 0 Then
                        Call mnuexporttoexcel_Click(False)
                    Else
                        If IdentifySheet = 1 Or IdentifySheet = 2 Then
                            Call mnuExptoExlBsPl_Click(False)
                        End If
                    End If
                End If
            Case "TALLYRE"
                If fraAdjEntry.Visible = True Then
                    ' With the adjustment panel open, the user must confirm, and the panel must
                    ' close successfully before the re-import starts.
                    If MsgWelrezo("318", "", "", "") = vbYes Then
                        If cmdadjclose_Click_Event(True) Then
                            Call reImport()
                            If entry_REPEAT Then Exit Sub
                        End If
                    End If
                Else
                    Call reImport()
                    If entry_REPEAT Then Exit Sub

                End If
            Case "EXPORTITR"
                If fraAdjEntry.Visible = True Then
                    If MsgWelrezo("319", "", "", "") = vbYes Then
                        If cmdadjclose_Click_Event(True) = True Then
                            If mnutoITR_Click() = True Then Exit Sub
                        End If
                    End If
                Else
                    If mnutoITR_Click() = True Then Exit Sub
                End If
            Case "NORMAL"
                Call mnuTbViewArray_Click_event("NORMALVIEW")
            Case "HOME"
                If fraAdjEntry.Visible = True Then
                    ' If the adjustment panel refuses to close, the pressed state is undone here,
                    ' because the early exit skips the restore at the end.
                    If cmdadjclose_Click_Event(True) = False Then
                        CType(Me.Toolbar1.Items.Item(Button1.Owner.Items.IndexOf(Button1)), ToolStripButton).Checked = False
                        Exit Sub
                    End If
                End If
                ' For IdentifySheet 1 or 2, imgclose is called twice, and for 0 it is called once.
                If IdentifySheet = 1 Or IdentifySheet = 2 Then
                    Call imgclose_Click(imgclose.Item(0), New System.EventArgs())
                    Call imgclose_Click(imgclose.Item(0), New System.EventArgs())
                Else
                    If IdentifySheet = 0 Then
                        Call imgclose_Click(imgclose.Item(0), New System.EventArgs())
                    End If
                End If
                ' Leaves full mode on the main form if it is active.
                If fullmode Then Call frmmain.modechange()
            Case "CALLMANAGER"
                Call frmmain.mnuWelrezoService_clickEvent(True, "", "", True, Nothing, False, "", False, "")
            Case "HELPFAQ"
                Call Show_TB_BS_PL_Help()
        End Select
        'Restoring Button State
        If IsFormLoaded("frmtb", "") AndAlso Not Me.Toolbar1.IsDisposed Then
            CType(Me.Toolbar1.Items.Item(Button1.Owner.Items.IndexOf(Button1)), ToolStripButton).Checked = False
        End If
        Exit Sub
Err_Handler:
        msglog(Err.Description & Space(10) & "Toolbar1_ButtonClick", False, True)
    End Sub
#End Region
End Class
