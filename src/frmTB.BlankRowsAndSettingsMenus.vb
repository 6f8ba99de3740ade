' Inserts or removes blank placeholder rows in the trial-balance grid, reacts to the settings
' dialog, strips empty group and ledger rows from a grid, and writes each row's tree path. Grid
' rows start at index 8, and rows are matched by a dotted code in column 11 and a row type in
' column 18 ("N", "Y" or "H"). The blank-ledger and blank-group modes exclude each other:
' switching one on first switches the other off through the menu captions, which act as the on/off
' state. Insertions and removals walk the grid from the bottom up, so adding or deleting a row
' does not shift the rows still to be visited. ExitRowColChange is set to True during these edits
' and then put back to the caller's value.
Option Strict Off
Option Explicit On
Partial Friend Class frmTB
    Inherits System.Windows.Forms.Form

#Region "Constants"
#End Region

    'to know that ExitRowColChange has fired


    Private Sub InsertBlankLedger()
        ' Toggles blank ledger rows. When the menu caption reads "insert", it adds one blank "N"
        ' row per distinct parent prefix and flips the caption. When it reads "remove", it deletes
        ' the blank "N" rows marked in the arg column and flips the caption back.
        On Error GoTo ErrHandler
        
        Dim x As Integer
        Dim ParentCount As Integer
        Dim i As Integer
        Dim CheckVal As String
        Dim fillflag As Boolean
        Dim ArrParentCode() As String
        Dim ParentCode As String
        Dim FirstString As String
        Dim ParentString As String
        Dim nextParentCode As String
        Dim PrListKey As String
        Dim PrList As String

        Dim bRtn As Boolean

        ' The caller's flag is kept so the normal exit can restore it; it stays True while rows
        ' are being added and removed.
        bRtn = ExitRowColChange
        ExitRowColChange = True

        ' Blank groups are on, so calling InsertBlankGroup toggles them off before ledgers are
        ' handled. That call does not come back here, because the ledger caption still reads
        ' "insert".
        If mnuTbEditArray(menu_index(mnuTbEditArray, "AUTOINSRTBLNKGRPS")).Text = RemoveBlnkGrp_Cap Then
            InsertBlankGroup()
        End If

        mnuviewall_Click()

        ParentCode = ""
        ' ParentCount is 0 here, so the array holds one empty slot. The first ReDim Preserve below
        ' reuses that slot before ParentCount grows.
        ReDim ArrParentCode(ParentCount)

        FirstString = ""
        PrListKey = UCase(GetResNamePLApp())

        ' Finds the code of the first row whose column 19 matches the P&L application name,
        ' case-insensitively. Rows under that code are skipped below; if none matches, FirstString
        ' stays empty and nothing is skipped.
        For i = 8 To MSFgTrialBal.Rows - 1
            If IsNormalIndex(MSFgTrialBal.get_TextMatrix(i, 11)) Then
                If UCase(Me.MSFgTrialBal.get_TextMatrix(i, 19)) = PrListKey Then
                    FirstString = Me.MSFgTrialBal.get_TextMatrix(i, 11)
                    Exit For
                End If
            End If
        Next

        ' Records AUTOINSERT=LEDGER in the arg column of frmmain.msfg1 so the mode is stored with
        ' the data.
        If mnuTbEditArray(menu_index(mnuTbEditArray, "AUTOINSRTBLNKLDGR")).Text = InsertBlnkLedg_Cap Then
            mnuTbEditArray(menu_index(mnuTbEditArray, "AUTOINSRTBLNKLDGR")).Text = RemoveBlnkLedg_Cap
            Call AddToArgCol("AUTOINSERT", "LEDGER", frmmain.msfg1, 1, 27, False)

            For i = MSFgTrialBal.Rows - 1 To 8 Step -1
                If IsNormalIndex(MSFgTrialBal.get_TextMatrix(i, 11)) Then
                    fillflag = True

                    ' A prefix match skips the row. For example, with FirstString "4", the codes
                    ' "4.1" and "4.1.2" are skipped.
                    If InStr(1, MSFgTrialBal.get_TextMatrix(i, 11), FirstString, CompareMethod.Text) = 1 And Trim(FirstString) <> "" Then GoTo nextRow

                    ' For a ledger row the key is its code up to and including the last dot, so
                    ' "1.2.3" gives "1.2.". ParentCode catches runs of siblings with the same key,
                    ' and the array catches keys met earlier.
                    If MSFgTrialBal.get_TextMatrix(i, 18) = "N" Then
                        fillflag = False

                        'finds first grand parent
                        If Trim(ParentCode) <> "" Then
                            nextParentCode = MSFgTrialBal.get_TextMatrix(i, 11)

                            'grand parent code is equal to the first two number to find grand parent
                            If ParentCode = Mid(nextParentCode, 1, InStrRev(nextParentCode, ".")) Then
                                fillflag = True
                            End If
                        End If

                        If Not fillflag Then
                            ParentCode = MSFgTrialBal.get_TextMatrix(i, 11)
                            ParentCode = Mid(ParentCode, 1, InStrRev(ParentCode, "."))

                            For x = 0 To UBound(ArrParentCode)
                                If ArrParentCode(x) = ParentCode Then
                                    fillflag = True
                                    Exit For
                                End If
                            Next
                        End If

                        If Not fillflag Then
                            ReDim Preserve ArrParentCode(ParentCount)
                            ArrParentCode(ParentCount) = MSFgTrialBal.get_TextMatrix(i, 11)
                            ArrParentCode(ParentCount) = Mid(ArrParentCode(ParentCount), 1, InStrRev(ArrParentCode(ParentCount), "."))
                            ParentCount = ParentCount + 1
                        End If
                    ElseIf MSFgTrialBal.get_TextMatrix(i, 18) = "Y" Or MSFgTrialBal.get_TextMatrix(i, 18) = "H" Then
                        fillflag = False

                        'finds first grand parent
                        If Trim(ParentCode) <> "" Then
                            nextParentCode = MSFgTrialBal.get_TextMatrix(i, 11) & "."

                            'grand parent code is equal to the first two number to find grand parent
                            If ParentCode = nextParentCode Then
                                fillflag = True
                            End If
                        End If

                        If Not fillflag Then
                            ParentCode = MSFgTrialBal.get_TextMatrix(i, 11) & "."

                            For x = 0 To UBound(ArrParentCode)
                                If ArrParentCode(x) = ParentCode Then
                                    fillflag = True
                                    Exit For
                                End If
                            Next
                        End If

                        If Not fillflag Then
                            ReDim Preserve ArrParentCode(ParentCount)
                            ArrParentCode(ParentCount) = MSFgTrialBal.get_TextMatrix(i, 11) & "."
                            ParentCount = ParentCount + 1
                        End If

                    End If

                    ' Only the first row met (from the bottom) for each new key gets a blank row.
                    If Not fillflag Then
                        '& Indicates that we are adding a parent node N is for 'NO'- no sub nodes for the parent
                        Call GetEmptyRow(i, "N")

                        ' Raising i cancels the loop's -1 step, so index i is visited again after
                        ' GetEmptyRow has changed the grid.
                        i = i + 1
                    End If

nextRow:
                End If
            Next
        ElseIf mnuTbEditArray(menu_index(mnuTbEditArray, "AUTOINSRTBLNKLDGR")).Text = RemoveBlnkLedg_Cap Then
            mnuTbEditArray(menu_index(mnuTbEditArray, "AUTOINSRTBLNKLDGR")).Text = InsertBlnkLedg_Cap
            Call AddToArgCol("AUTOINSERT", "", frmmain.msfg1, 1, 27, True)

            ' Only "N" rows whose BLNKGRPLDGR arg value is YES are deleted, so real ledgers stay.
            ' Walking upward keeps RemoveItem from shifting rows not yet checked.
            For i = MSFgTrialBal.Rows - 1 To 8 Step -1
                If MSFgTrialBal.get_TextMatrix(i, 18) = "N" Then
                    If GetArgColVal("BLNKGRPLDGR", MSFgTrialBal.get_TextMatrix(i, 21)) = "YES" Then
                        MSFgTrialBal.RemoveItem(i)
                    End If
                End If
            Next

            ' A visible column 26 sets LoadParentGrid to 1 so the parent grid is reloaded.
            If MSFgTrialBal.get_ColWidth(26) > 0 Then
                LoadParentGrid = 1
            End If
        End If

        Call trailbal_appearence(0, False)
        ExitRowColChange = bRtn

        ShiftRow = 0

        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "InsertBlankLedger", False, True)
    End Sub

    ''' <summary>
    ''' Toggles blank group rows in the same way as InsertBlankLedger, but keys only on "Y" and "H"
    ''' rows and marks the inserted rows "Y". The off path deletes blank "Y" rows and does not
    ''' redraw through trailbal_appearence.
    ''' </summary>
    Private Sub InsertBlankGroup()
        On Error GoTo ErrHandler
        Dim PrList As String

        Dim x As Integer
        Dim ParentCount As Integer
        Dim i As Integer
        Dim CheckVal As String
        Dim fillflag As Boolean
        Dim ArrParentCode() As String
        Dim ParentCode As String
        Dim FirstString As String
        Dim ParentString As String
        Dim nextParentCode As String
        Dim PrListKey As String

        Dim bRtn As Boolean

        bRtn = ExitRowColChange
        ExitRowColChange = True

        ParentCode = ""
        ReDim ArrParentCode(ParentCount)
        FirstString = ""
        PrListKey = UCase(GetResNamePLApp())

        For i = 8 To MSFgTrialBal.Rows - 1
            If IsNormalIndex(MSFgTrialBal.get_TextMatrix(i, 11)) Then
                If UCase(MSFgTrialBal.get_TextMatrix(i, 19)) = PrListKey Then
                    FirstString = MSFgTrialBal.get_TextMatrix(i, 11)
                    Exit For
                End If
            End If
        Next

        ' Blank ledgers are on, so they are removed first. InsertBlankLedger does not call back
        ' here, because the group caption still reads "insert".
        If mnuTbEditArray(menu_index(mnuTbEditArray, "AUTOINSRTBLNKLDGR")).Text = RemoveBlnkLedg_Cap Then
            InsertBlankLedger()
        End If

        mnuLockGroup_Click()

        If mnuTbEditArray(menu_index(mnuTbEditArray, "AUTOINSRTBLNKGRPS")).Text = InsertBlnkGrp_Cap Then
            mnuTbEditArray(menu_index(mnuTbEditArray, "AUTOINSRTBLNKGRPS")).Text = RemoveBlnkGrp_Cap
            Call AddToArgCol("AUTOINSERT", "GROUP", frmmain.msfg1, 1, 27, False)

            For i = MSFgTrialBal.Rows - 1 To 8 Step -1
                If IsNormalIndex(MSFgTrialBal.get_TextMatrix(i, 11)) Then
                    fillflag = True

                    If InStr(1, MSFgTrialBal.get_TextMatrix(i, 11), FirstString, CompareMethod.Text) = 1 And Trim(FirstString) <> "" Then GoTo nextRow

                    ' For a "Y" row the key is the code up to its last dot, so "2.3.1" gives
                    ' "2.3.".
                    If MSFgTrialBal.get_TextMatrix(i, 18) = "Y" Then
                        fillflag = False

                        'finds first parent
                        If Trim(ParentCode) <> "" Then
                            nextParentCode = MSFgTrialBal.get_TextMatrix(i, 11)

                            'parent code is equal to the first two number to find its parent
                            If ParentCode = Mid(nextParentCode, 1, InStrRev(nextParentCode, ".")) Then
                                fillflag = True
                            End If
                        End If

                        ' The loop has no Exit For and recomputes the same ParentCode on each
                        ' pass. A match anywhere in the array sets fillflag, and ParentCode ends
                        ' up holding this row's key.
                        If Not fillflag Then
                            For x = 0 To UBound(ArrParentCode)
                                ParentCode = MSFgTrialBal.get_TextMatrix(i, 11)
                                ParentCode = Mid(ParentCode, 1, InStrRev(ParentCode, "."))
                                If ArrParentCode(x) = ParentCode Then
                                    fillflag = True
                                End If
                            Next
                        End If

                        If Not fillflag Then
                            ReDim Preserve ArrParentCode(ParentCount)
                            ArrParentCode(ParentCount) = MSFgTrialBal.get_TextMatrix(i, 11)
                            ArrParentCode(ParentCount) = Mid(ArrParentCode(ParentCount), 1, InStrRev(ArrParentCode(ParentCount), "."))
                            ParentCount = ParentCount + 1

                            ' Unlike the ledger path, i is not adjusted after the insert.
                            Call GetEmptyRow(i, "Y")
                        End If
                    ElseIf MSFgTrialBal.get_TextMatrix(i, 18) = "H" Then
                        fillflag = False

                        'finds first parent
                        If Trim(ParentCode) <> "" Then
                            nextParentCode = MSFgTrialBal.get_TextMatrix(i, 11)

                            'parent code is equal to the first two number to find its parent
                            If ParentCode = Mid(nextParentCode, 1, InStrRev(nextParentCode, ".")) Then
                                fillflag = True
                            End If
                        End If

                        If Not fillflag Then
                            For x = 0 To UBound(ArrParentCode)
                                ParentCode = MSFgTrialBal.get_TextMatrix(i, 11) & "."
                                If ArrParentCode(x) = ParentCode Then
                                    fillflag = True
                                End If
                            Next
                        End If

                        If Not fillflag Then
                            ReDim Preserve ArrParentCode(ParentCount)
                            ArrParentCode(ParentCount) = MSFgTrialBal.get_TextMatrix(i, 11) & "."
                            ParentCount = ParentCount + 1

                            Call GetEmptyRow(i, "Y")
                        End If

                    End If
nextRow:
                End If
            Next
        ElseIf mnuTbEditArray(menu_index(mnuTbEditArray, "AUTOINSRTBLNKGRPS")).Text = RemoveBlnkGrp_Cap Then
            mnuTbEditArray(menu_index(mnuTbEditArray, "AUTOINSRTBLNKGRPS")).Text = InsertBlnkGrp_Cap
            Call AddToArgCol("AUTOINSERT", "", frmmain.msfg1, 1, 27, True)

            ' Deletes only "Y" rows flagged YES for BLNKGRPLDGR, walking upward so removals do not
            ' shift pending rows.
            For i = MSFgTrialBal.Rows - 1 To 8 Step -1
                If MSFgTrialBal.get_TextMatrix(i, 18) = "Y" Then
                    If GetArgColVal("BLNKGRPLDGR", MSFgTrialBal.get_TextMatrix(i, 21)) = "YES" Then
                        MSFgTrialBal.RemoveItem(i)
                    End If
                End If
            Next

            If MSFgTrialBal.get_ColWidth(26) > 0 Then
                LoadParentGrid = 1
            End If

        End If


        ExitRowColChange = bRtn
        ShiftRow = 0

        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "InsertBlankGroup", False, True)
    End Sub

    Private Sub msfgCompany_KeyPressEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_KeyPressEvent) Handles msfgCompany.KeyPressEvent
        On Error GoTo ErrHandler
        ' Pressing Enter in the company grid acts as a click on the first user button.
        If eventArgs.keyAscii = System.Windows.Forms.Keys.Return Then
            Call PicUserBtns_Click(PicUserBtns.Item(0), New System.EventArgs())
            If entry_REPEAT Then Exit Sub
        End If
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "msfgCompany_KeyPress", False, True)
    End Sub

    ''' <summary>
    ''' Opens the settings dialog and compares frmmain.MsfgInter(0) before and after it. Nothing is
    ''' rebuilt unless the dialog changed that grid.
    ''' </summary>
    Private Sub mnuSettings_click()
        On Error GoTo ErrHandler
        Dim IsTbVer As String
        Dim IsTbVerNow As Boolean
        Dim MsfgInter0 As String
        Dim MsfgInter1 As String
        Dim SwitchHide As Boolean

        IsTbVer = IsTBvertical()

        ' The grid is flattened into a string before and after the dialog, so any change to its
        ' cells shows up as a string difference.
        MsfgInter0 = gridToString(frmmain.MsfgInter(0), ">", "#", "/", 0, 0)

        'MENU_SETTNG_TBPL_FLAG: Only For Setting Hidden Columns in PL
        Call MnuSettings_Click_Event(1, "", SwitchHide, 0)

        MsfgInter1 = gridToString(frmmain.MsfgInter(0), ">", "#", "/", 0, 0)
        IsTbVerNow = IsTBvertical()

        ' The comparison ignores case and surrounding spaces.
        If UCase(Trim(MsfgInter0)) <> UCase(Trim(MsfgInter1)) Then
            If IdentifySheet = 1 Or IdentifySheet = 2 Then
                'PL/BS Setting Perform

                If ay_First_part >= 2024 Then
                    ' When ay_First_part is at least 2024 and the vertical/horizontal TB choice
                    ' has changed, the default TB layout is reloaded first.
                    If IsTbVer <> IsTbVerNow Then

                        Call load_msfgDefaultTbt()

                        ' Entered data is converted only when the new layout is vertical. With no
                        ' data, msfg1 is marked as a manual TB and reinitialised. When the new
                        ' layout is horizontal and data exists, nothing further happens here.
                        If IsTbVerNow AndAlso IsTBdataEntered() Then
                            Call ConvertHorizontalToVertical_Click()
                        Else
                            If Not IsTBdataEntered() Then
                                frmmain.msfg1.set_TextMatrix(1, 23, "#MANUALTB$YES|")
                                Call loadInitialise(True)
                            End If
                        End If
                    End If
                End If

                ' Whichever statement grid is showing is hidden and rebuilt, so it picks up the
                ' new settings.
                If MsfgPL.Visible Then
                    MsfgPL.Visible = False
                    Call PreparePL(False, False)
                ElseIf MsfgBS.Visible Then
                    MsfgBS.Visible = False
                    Call PrepareBS(False, False)
                End If

            ElseIf IdentifySheet = 0 Then
                'CASE OF TB Setting Perform

                If MSFgTrialBal.Visible Then
                    ' On the TB sheet the layout switch runs only while the TB grid is visible,
                    ' and no statement grid is rebuilt.
                    If ay_First_part >= 2024 Then
                        If IsTbVer <> IsTbVerNow Then

                            Call load_msfgDefaultTbt()

                            If IsTbVerNow AndAlso IsTBdataEntered() Then
                                Call ConvertHorizontalToVertical_Click()
                            Else
                                If Not IsTBdataEntered() Then
                                    frmmain.msfg1.set_TextMatrix(1, 23, "#MANUALTB$YES|")
                                    Call loadInitialise(True)
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

Err_Hand:
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "mnuSettings_click", False, True)
    End Sub

    Private Sub mnuSettingsBsPL_click()
        On Error GoTo ErrHandler

        ' Errors raised inside mnuSettings_click are logged by its own handler, not this one.
        mnuSettings_click()


Err_Hand:
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "mnuSettingsBsPL_click", False, True)
    End Sub


    ''' <summary>
    ''' Deletes rows from the bottom up to index 8 when they carry no protected flag and no balance,
    ''' and are not directly followed by a child row. Because children below are removed first, a
    ''' group left with no children is removed when the walk reaches it.
    ''' </summary>
    Private Sub RemoveBlankGroupsAndLedgers(ByRef msfg As AxwingridCAERPV1.Axwingrid)
        On Error GoTo ErrHandler
        Dim l As Integer
        With msfg
            l = .Rows - 1
            Do While l >= 8
                ' Val of the code keeps only its leading number, and Left takes its first
                ' character. For example, "9.4" gives "9" and is kept, while "12.1" gives "1" and
                ' goes on to the checks below.
                If Strings.Left(Val(Trim(.get_TextMatrix(l, 11))), 1) >= 8 Then l = l - 1 : GoTo nextRow

                ' A row is kept untouched if it is an "H" row, is reserved as CREATED, is marked
                ' DONTDELETE, or has a positive value in column 8 or 9.
                If Trim(.get_TextMatrix(l, 18)) = "H" Or UCase(Trim(GetArgColVal("RESERVED", Trim(.get_TextMatrix(l, 21))))) = "CREATED" Or UCase(Trim(GetArgColVal("DONTDELETE", Trim(.get_TextMatrix(l, 21))))) = TrueVal Or Val(.get_TextMatrix(l, 9)) > 0 Or Val(.get_TextMatrix(l, 8)) > 0 Then
                    l = l - 1
                    GoTo nextRow
                End If

                ' Rows with a value in column 1 or 2 are removed only when the previous-year view
                ' option is "NO". Otherwise they are kept whatever follows them.
                If Val(.get_TextMatrix(l, 2)) > 0 Or Val(.get_TextMatrix(l, 1)) > 0 Then
                    If UCase(Trim(GetOptionsGridValue(OptGrdPrevYrView))) = "NO" Then
                        ' The last row, or a row followed by a one-character code, has no child
                        ' below and is deleted.
                        If l = .Rows - 1 OrElse Len(Trim(.get_TextMatrix(l + 1, 11))) = 1 Then
                            .RemoveItem(l)
                            l = l - 1
                        Else
                            ' The next row's code is cut before its last dot to get its parent.
                            ' For example, "3.1.4" gives "3.1", so row "3.1" is kept, while next
                            ' row "3.2" gives "3", so row "3.1" is deleted.
                            If Trim(.get_TextMatrix(l, 11)) <> Mid(Trim(.get_TextMatrix(l + 1, 11)), 1, InStrRev(Trim(.get_TextMatrix(l + 1, 11)), ".") - 1) Then
                                .RemoveItem(l)
                                l = l - 1
                            Else
                                l = l - 1
                            End If
                        End If
                    Else
                        l = l - 1
                    End If
                    GoTo nextRow
                End If

                ' Rows with no values at all go through the same child-below test as the valued
                ' rows above.
                If l = .Rows - 1 OrElse Len(Trim(.get_TextMatrix(l + 1, 11))) = 1 Then
                    .RemoveItem(l)
                    l = l - 1
                    GoTo nextRow
                Else
                    If Trim(.get_TextMatrix(l, 11)) <> Mid(Trim(.get_TextMatrix(l + 1, 11)), 1, InStrRev(Trim(.get_TextMatrix(l + 1, 11)), ".") - 1) Then
                        .RemoveItem(l)
                        l = l - 1
                        GoTo nextRow
                    Else
                        l = l - 1
                    End If
                End If

nextRow:
            Loop
        End With
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "RemoveBlankGroupsAndLedgers", False, True)
    End Sub

    ''' <summary>
    ''' Builds each row's tree id in column 24 by joining its parent's column 24 path and its own
    ''' label with "±". It also copies column 4 into column 25.
    ''' </summary>
    Public Sub writeTreeSrtucture(ByRef msfg As AxwingridCAERPV1.Axwingrid)
        On Error GoTo ErrHandler
        Dim ParentRow As Integer
        Dim ParentTree As String
        Dim CurrentRow As Integer
        Dim GroupTree As String

        'GroupTree is the id field of the treeview control; id will be unique for each treeview node.

        GroupTree = ""
        ' Rows are walked top-down, so a parent above its child already has its column 24 path
        ' written when the child reads it.
        For CurrentRow = 8 To msfg.Rows - 1
            If ModTB.IsNormalIndex(msfg.get_TextMatrix(CurrentRow, 11)) Then

                ' When GetParentRow returns a negative value the row has no parent. GroupTree is
                ' cleared, so the row's id becomes just its own label.
                ParentRow = GetParentRow(msfg, CurrentRow, 8)
                If ParentRow >= 0 Then
                    ParentTree = msfg.get_TextMatrix(ParentRow, 24)
                Else
                    ParentTree = ""
                    GroupTree = ""
                End If

                ' This test uses GroupTree left over from the previous row, not the current parent
                ' lookup. A child right after a root row gets the joined path, while the first row
                ' processed gets only its label.
                If GroupTree <> "" Then
                    If msfg.get_TextMatrix(CurrentRow, 19) = "" Then
                        ' The label is column 19 when it is filled and column 4 otherwise. For
                        ' example, parent path "A" and label "B" give "A±B".
                        GroupTree = ParentTree & "±" & msfg.get_TextMatrix(CurrentRow, 4)
                    Else
                        GroupTree = ParentTree & "±" & msfg.get_TextMatrix(CurrentRow, 19)
                    End If
                Else
                    If msfg.get_TextMatrix(CurrentRow, 19) = "" Then
                        GroupTree = msfg.get_TextMatrix(CurrentRow, 4)
                    Else
                        GroupTree = msfg.get_TextMatrix(CurrentRow, 19)
                    End If
                End If

                msfg.set_TextMatrix(CurrentRow, 24, GroupTree)
                msfg.set_TextMatrix(CurrentRow, 25, msfg.get_TextMatrix(CurrentRow, 4))
            End If
        Next CurrentRow
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "writeTreeSrtucture", False, True)
    End Sub
End Class
