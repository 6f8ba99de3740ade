' Lays out the reconcile option strip, reports changed subwindow entries after a GST upload, and
' answers row lookups on the grids. Grid columns carry fixed roles throughout: column 27 holds
' `$%KEY$%`-tagged values such as DATFILE and FixCat, column 14 the category, and column 17 a
' subwindow key that contains "+". InitReconcileOptions rebuilds the `optReconcile` control array
' from filter rows and positions the combo, help picture and button after it. The GST and
' subwindow checks find a category block with searchforcategory and scan forward only while column
' 14 still matches. The three sort menu handlers just store the chosen menu's Name in
' `mnuOther.Tag`.
Imports Microsoft.VisualBasic.PowerPacks
Imports System.Drawing.Printing
Imports System.IO
Imports System.Windows.Forms.Screen
Imports System.Data.SqlClient
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class frmfbt
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds one option button per filter row tagged "&lt;matchfield&gt;OPT", plus an "Others"
    ''' button when the combo got items, then lays everything out left to right in twips. Passing
    ''' True keeps the frame colour and the horizontal place of the first option and label
    ''' unchanged. Any error is logged with the procedure name and the layout stops where it failed.
    ''' </summary>
    Public Sub InitReconcileOptions(Optional ByVal AvoidDsgnchngs As Boolean = False)
        On Error GoTo L0
        '''''20191008
        If AvoidDsgnchngs = True Then GoTo prcsslblreconcl

        FraReconcile.BackColor = fradummy.BackColor
        optReconcile.Item(0).Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(FraReconcile.Left) + 200)
        lblreconcile.Left = optReconcile.Item(0).Left
        '''''20191008
prcsslblreconcl:
        lblreconcile.AutoSize = True
        lblreconcile.Visible = True
        cmbreconcile.Width = VB6.TwipsToPixelsX(2800)
        cmbreconcile.Text = ""
        FraReconcile.Visible = True

        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim lstrmatchfield As String

        ' The match field comes from column 8 of the row in `rowselsub`, and the same key plus
        ' "CMB" selects the combo's filter text.
        lstrmatchfield = msfg1.get_TextMatrix(rowselsub, 8)
        cmbreconcile.Tag = lstrmatchfield & "CMB"
        cmbreconcile.Items.Clear()
        cmbreconcile.ResetText()
        ' The three grids are emptied first, so the loop below sees only rows filled by this call.
        MSFGFilter.Rows = 0
        MsfgLstCond.Rows = 0
        MsfgLstMsg.Rows = 0

        ModFilter.GetfilterTextForCombo(cmbreconcile, MSFGFilter, MsfgLstCond, lstrmatchfield & "CMB", Nothing, MsfgLstMsg, Nothing)
        '''''''''''''''''
        k = 0
        ' Element 0 of the control array is never unloaded. It is reused, so after this only it
        ' exists.
        For i = 1 To optReconcile.UBound()
            optReconcile.Unload(i)
        Next i
        For i = 0 To MSFGFilter.Rows - 1
            ' Column 0 may hold a comma list, so both sides are wrapped in commas and compared
            ' without case. For example, "ABC, XOPT" matches the field "X" because ",XOPT," occurs
            ' in ",ABC, XOPT,".
            If InStr(1, "," & Trim(UCase(MSFGFilter.get_TextMatrix(i, 0))) & ",", "," & UCase(Trim(lstrmatchfield)) & "OPT," & "", CompareMethod.Text) > 0 Then

                ' Elements are loaded only past the current upper bound; element 0 already exists.
                If k > optReconcile.UBound() Then
                    optReconcile.Load(k)
                End If
                optReconcile.Item(k).Text = MSFGFilter.get_TextMatrix(i, 2)
                optReconcile.Item(k).Visible = True
                optReconcile.Item(k).Tag = lstrmatchfield & "OPT" & "|" & MSFGFilter.get_TextMatrix(i, 2)
                Call setwidthfor_optbutton(k)
                If k > 0 Then
                    ' Each later option starts 300 twips right of the previous option's right
                    ' edge.
                    optReconcile.Item(k).Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(optReconcile.Item(k - 1).Left) + VB6.PixelsToTwipsX(optReconcile.Item(k - 1).Width) + 300)
                End If
                optReconcile.Item(k).BackColor = fradummy.BackColor
                k = k + 1
            End If
        Next i
        ' After the loop k equals the number of matches, so element k becomes a spare for
        ' "Others". With no match, element 0 itself is the spare.
        If k > 0 Then
            optReconcile.Load(k)
        End If

        If cmbreconcile.Items.Count > 0 Then
            optReconcile.Item(k).Text = "Others"
            optReconcile.Item(k).Visible = True
            Call setwidthfor_optbutton(k)
            If k > 0 Then
                ' "Others" gets a wider 450 twip gap than the 300 between matched options.
                optReconcile.Item(k).Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(optReconcile.Item(k - 1).Left) + VB6.PixelsToTwipsX(optReconcile.Item(k - 1).Width) + 450)
            End If
            optReconcile.Item(k).BackColor = fradummy.BackColor
        Else
            ' With no combo items the spare element is hidden, and the combo follows the last
            ' matched option instead, or element 0 when no option matched.
            optReconcile.Item(k).Visible = False
        End If
        ' Example: two matches and a filled combo put the combo after element 2 ("Others"). With
        ' two matches and an empty combo it goes after element 1.
        With optReconcile.Item(IIf(cmbreconcile.Items.Count > 0 Or k = 0, k, k - 1))
            cmbreconcile.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(.Left) + VB6.PixelsToTwipsX(.Width))
        End With

        picRecosileHelp.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(cmbreconcile.Left) + VB6.PixelsToTwipsX(cmbreconcile.Width) + 300)
        cmdReconcile.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(picRecosileHelp.Left) + VB6.PixelsToTwipsX(picRecosileHelp.Width) + 300)
        piccomnHelp_Reconcile.Visible = True


        FraReconcile.Width = fradummy.Width
        ' The frame is three option heights tall and every option sits at one third of it. An
        ' option 300 twips high gives a 900 twip frame with tops at 300.
        FraReconcile.Height = VB6.TwipsToPixelsY(3 * VB6.PixelsToTwipsY(optReconcile.Item(0).Height))
        FraReconcile.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(fradummy.Left) + 0)

        For j = optReconcile.LBound To optReconcile.UBound()
            optReconcile.Item(j).Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(FraReconcile.Height) / 3)
        Next
        cmbreconcile.Top = optReconcile.Item(0).Top
        picRecosileHelp.Top = cmbreconcile.Top
        ' The label goes directly under the first option.
        lblreconcile.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(optReconcile.Item(0).Top) + VB6.PixelsToTwipsY(optReconcile.Item(0).Height))
        cmdReconcile.Top = optReconcile.Item(0).Top
        ' The button height is set in pixels, unlike the twip-based values around it.
        cmdReconcile.Height = 23
        Exit Sub

L0:
        Call msglog(Err.Description & Space(10) & "InitReconcileOptions", False, True)

    End Sub


    ''' <summary>
    ''' Returns the column 1 values of subwindows whose uploaded data shows changes, one per line,
    ''' or "" when nothing qualifies. It also returns "" for GSTR3B, when no category is found, or
    ''' on error. The group and category can each be derived from the grid when not passed. A
    ''' missing grid argument falls back to the form's own grid.
    ''' </summary>
    Public Function GST_GetModifiedSWAfterUpload(ByVal GSTRGroupID As String, Optional ByVal GSTRCategory As String = "", Optional ByVal msfg1 As AxwingridCAERPV1.Axwingrid = Nothing) As String
        Dim i, K, L, Z, Tmpkind, N, Tmpkind1 As Integer
        Dim DatFile, PrevSws, GettingObservations, strFixCat, TmpCategory As String
        GST_GetModifiedSWAfterUpload = ""
        On Error GoTo L0
        Dim CheckMails() As String
        Dim UB As Integer
        Dim Mailstring As String

        PrevSws = ""
        Mailstring = ""
        strFixCat = ""
        GettingObservations = ""

        If msfg1 Is Nothing Then
            msfg1 = Me.msfg1
        End If
        If GSTRGroupID <> "" Then
            GSTRGroupID = Replace(GSTRGroupID, "Form_", "", , , CompareMethod.Text)
        End If
        ' Only rows before the first row with "+" in column 0 are searched. The first DATFILE
        ' whose File argument equals "Form_<group>" supplies the category, and `i` remembers that
        ' row.
        If GSTRCategory = "" Then
            For Z = 0 To msfg1.Rows - 1
                If InStr(1, msfg1.get_TextMatrix(Z, 0), "+") > 0 Then
                    Exit For
                End If
                If InStr(1, msfg1.get_TextMatrix(Z, 27), "$%DATFILE$%", 1) > 0 Then
                    DatFile = getSpaceColSpecialStringValues(Trim(msfg1.get_TextMatrix(Z, 27)), "DATFILE", 0)
                    TmpCategory = "\" & getArgColVal("File", DatFile) & "\"
                    If InStr(1, TmpCategory, "\Form_" & GSTRGroupID & "\", 1) > 0 Then
                        GSTRCategory = getArgColVal("Category", DatFile)
                        i = Z
                        Exit For
                    End If
                End If
            Next Z
        End If
        If GSTRGroupID = "" Then
            ' When no group was passed, it is taken from row `i`'s DATFILE File argument with
            ' "FORM_" removed. If a category was passed, `i` is still 0.
            GSTRGroupID = Trim(Replace(getArgColVal("File", getSpaceColSpecialStringValues(msfg1.get_TextMatrix(i, 27), "DATFILE", 0)), "FORM_", "", , , CompareMethod.Text))
        End If
        If GSTRGroupID <> "" Then
            If UCase(GSTRGroupID) = "GSTR3B" Then
                Exit Function
            End If
        End If


        If GSTRCategory <> "" Then
            If GSTRGroupID = "GSTR3B" Then Exit Function

            If GSTRGroupID = "" Then
                ' The scan walks back from Z to the nearest DATFILE row and stops there. The
                ' function exits only if that row's File is Form_GSTR3B.
                For Z = Z To 0 Step -1
                    If InStr(1, msfg1.get_TextMatrix(Z, 27), "$%DATFILE$%", 1) > 0 Then
                        DatFile = getSpaceColSpecialStringValues(Trim(msfg1.get_TextMatrix(Z, 27)), "DATFILE", 0)
                        TmpCategory = "\" & getArgColVal("File", DatFile) & "\"
                        If InStr(1, TmpCategory, "\Form_GSTR3B\", 1) > 0 Then
                            Exit Function
                        Else
                            Exit For
                        End If
                    End If
                Next Z
            End If
            ' The scan continues while column 14 equals the category. Rows keyed with "+" in
            ' column 17 go into two "#key$value|" lists, which getArgColVal later reads by key.
            ' GettingObservations maps each key to its row number, and PrevSws maps it to the
            ' column 1 value.
            Z = searchforcategory(msfg1, GSTRCategory, Z, 0, "")
            For Z = Z To msfg1.Rows - 1
                If Trim(msfg1.get_TextMatrix(Z, 14)) = GSTRCategory Then
                    If InStr(1, msfg1.get_TextMatrix(Z, 17), "+") > 0 Then

                        GettingObservations = GettingObservations & "#" & Trim(msfg1.get_TextMatrix(Z, 17)) & "$" & CStr(Z) & "|"
                        PrevSws = PrevSws & "#" & Trim(msfg1.get_TextMatrix(Z, 17)) & "$" & Trim(msfg1.get_TextMatrix(Z, 1)) & "|"

                    End If
                Else
                    Exit For
                End If
            Next Z
            ' L is the number of collected keys, counted by "|". For example, "#A+$x|#B+$y|" gives
            ' 2.
            L = Len(PrevSws) - Len(Replace(PrevSws, "|", ""))
            TmpCategory = ""
            For Z = Z + 1 To msfg1.Rows - 1
                ' K counts the header blocks passed. It starts at 0 as an Integer. The scan ends
                ' once K exceeds L.
                If K > L Then
                    Exit For

                End If

                ' A row whose column 0 has "+" and differs from the current header starts a new
                ' block. This resets the cached column indexes and FixCat, so the lookups below
                ' run again for each block.
                If InStr(1, msfg1.get_TextMatrix(Z, 0), "+") > 0 Then
                    If Trim(msfg1.get_TextMatrix(Z, 0)) <> TmpCategory Then

                        N = -1
                        Tmpkind = -1
                        Tmpkind1 = -1
                        strFixCat = ""
                        If InStr(1, msfg1.get_TextMatrix(Z, 27), "$%FixCat$%", 1) > 0 Then

                            strFixCat = Trim(getSpaceColSpecialStringValues(Trim(msfg1.get_TextMatrix(Z, 27)), "FixCat", 0))
                            'mailing Changes
                            If UCase(Trim(getSpaceColSpecialStringValues(Trim(msfg1.get_TextMatrix(Val(getArgColVal(Trim(msfg1.get_TextMatrix(Z, 0)), GettingObservations)), 35)), "JSONSTATUS", 0))) = "ER" Then
                                ''mailing changes
                                Mailstring = Mailstring & ";" & Trim(msfg1.get_TextMatrix(Z, 0))
                            End If

                        End If
                        TmpCategory = Trim(msfg1.get_TextMatrix(Z, 0))
                        ' A listed header advances K. The first unlisted header after all L listed
                        ' ones pushes K past L, so the next row ends the scan.
                        If InStr(1, PrevSws, Trim(msfg1.get_TextMatrix(Z, 0)), CompareMethod.Text) > 0 Then
                            K = K + 1
                        Else
                            If K = L Then
                                K = K + 1
                            End If
                        End If
                    Else
                        ' The check stops a block from being added twice to Mailstring.
                        If InStr(1, ";" & Mailstring & ";", ";" & TmpCategory & ";", 1) = 0 Then 'Mailing changes
                            If strFixCat = "" Then
                                ' Without FixCat, only rows with column 9 "0" and no EMPTY marker
                                ' in column 20 are checked. Such a row flags the block when both
                                ' its Uploaded and chksum columns are blank, or when Modified
                                ' holds text.
                                If Trim(msfg1.get_TextMatrix(Z, 9)) = "0" Then
                                    If InStr(1, msfg1.get_TextMatrix(Z, 20), "±A±EMPTY±A±", CompareMethod.Text) = 0 Then
                                        If N = -1 Then
                                            ' The column indexes are looked up once per block and
                                            ' cached until the next header. A value of -1 means
                                            ' not found and blocks the test.
                                            N = GetGSTColnum(msfg1, msfg1.get_TextMatrix(Z, 14), "Uploaded", Z, -1)
                                        End If
                                        If Tmpkind = -1 Then
                                            Tmpkind = GetGSTColnum(msfg1, msfg1.get_TextMatrix(Z, 14), "Modified", Z, -1)
                                        End If
                                        If Tmpkind1 = -1 Then
                                            Tmpkind1 = GetGSTColnum(msfg1, msfg1.get_TextMatrix(Z, 14), "chksum", Z, -1)
                                        End If
                                        If N <> -1 And Tmpkind <> -1 And Tmpkind1 <> -1 Then
                                            If (Trim(msfg1.get_TextMatrix(Z, N)) = "" And Trim(msfg1.get_TextMatrix(Z, Tmpkind1)) = "") Or Trim(msfg1.get_TextMatrix(Z, Tmpkind)) <> "" Then
                                                Mailstring = Mailstring & ";" & TmpCategory
                                            End If
                                        End If
                                    End If
                                End If
                            Else
                                ' With FixCat, only rows of that category are checked, and chksum
                                ' is not used. A blank Uploaded or a filled Modified flags the
                                ' block.
                                If Trim(msfg1.get_TextMatrix(Z, 14)) = strFixCat Then
                                    If N = -1 Then
                                        N = GetGSTColnum(msfg1, msfg1.get_TextMatrix(Z, 14), "Uploaded", Z, -1)
                                    End If
                                    If Tmpkind = -1 Then
                                        Tmpkind = GetGSTColnum(msfg1, msfg1.get_TextMatrix(Z, 14), "Modified", Z, -1)
                                    End If
                                    If N <> -1 And Tmpkind <> -1 Then
                                        If Trim(msfg1.get_TextMatrix(Z, N)) = "" Or Trim(msfg1.get_TextMatrix(Z, Tmpkind)) <> "" Then
                                            Mailstring = Mailstring & ";" & TmpCategory
                                        End If
                                    End If
                                End If

                            End If
                        End If
                    End If
                End If
            Next Z
            ' Entries were added with a leading ";", so the first one is removed before splitting.
            If Mid(Mailstring, 1, 1) = ";" Then
                Mailstring = Mid(Mailstring, 2)
            End If


            If Trim(Mailstring) <> "" Then

                'Mailing changes
                'mailing string
                CheckMails = Split(Mailstring, ";")
                If Mailstring = "" Then
                    UB = -1
                Else
                    UB = UBound(CheckMails)
                End If
                Mailstring = ""
                ' Each flagged header is mapped through PrevSws to its column 1 value, and the
                ' results are joined with vbCrLf.
                For K = LBound(CheckMails) To UB
                    If Mailstring = "" Then
                        Mailstring = Trim(getArgColVal(CheckMails(K), PrevSws))
                    Else
                        Mailstring = Mailstring & vbCrLf & Trim(getArgColVal(CheckMails(K), PrevSws))
                    End If
                Next

            End If
            GST_GetModifiedSWAfterUpload = Mailstring
        Else
            Exit Function
        End If
        Exit Function
L0:
        Call msglog(Err.Description & Space(10) & "GST_GetModifiedSWAfterUpload", False, True)
    End Function

    ''' <summary>
    ''' Looks for a row whose `originCol` equals `OriginStr`, trimmed and without case. The search
    ''' covers the contiguous run of rows that CheckMatchedRowFound accepts against SrcRow's keys.
    ''' It scans upward from SrcRow to StartRow first, then downward to EndRow. Each direction stops
    ''' at the first row that does not match. Errors are logged and give False.
    ''' </summary>
    Public Function IsOriginRowExists(ByVal msfg As AxwingridCAERPV1.Axwingrid, ByRef PkArr() As String, ByVal SrcRow As Integer, ByVal OriginStr As String, ByVal originCol As Integer, ByRef ColTypeArr() As String, ByVal PkArr_Ubound As Integer, Optional ByRef StartRow As Integer = -1, Optional ByVal EndRow As Integer = -1) As Boolean
        Dim i As Integer
        IsOriginRowExists = False
        On Error GoTo L0
        ' StartRow is ByRef, so a caller passing -1 gets back 0.
        If StartRow = -1 Then StartRow = 0
        If EndRow = -1 Then EndRow = msfg.Rows - 1

        If SrcRow > StartRow Then
            For i = SrcRow To StartRow Step -1
                If CheckMatchedRowFound(PkArr, SrcRow, i, msfg, ColTypeArr, PkArr_Ubound) Then
                    If StrComp(Trim(msfg.get_TextMatrix(i, originCol)), OriginStr, CompareMethod.Text) = 0 Then
                        IsOriginRowExists = True
                        Exit For
                    End If
                Else
                    Exit For
                End If
            Next i
        End If
        If IsOriginRowExists = False Then
            ' SrcRow itself is checked again here when the upward pass found nothing.
            For i = SrcRow To EndRow
                If CheckMatchedRowFound(PkArr, SrcRow, i, msfg, ColTypeArr, PkArr_Ubound) Then
                    If StrComp(Trim(msfg.get_TextMatrix(i, originCol)), OriginStr, CompareMethod.Text) = 0 Then
                        Return True
                    End If
                Else
                    Exit For
                End If
            Next i
        End If

        Exit Function
L0:
        Call msglog(Err.Description & Space(10) & "IsOriginRowExists", False, True)
    End Function

    ''' <summary>
    ''' Like the two handlers below, this only records the menu's Name in `mnuOther.Tag`; no sorting
    ''' happens here.
    ''' </summary>
    Public Sub mnuRemSort_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuRemSort.Click
        On Error GoTo L0
        mnuOther.Tag = mnuRemSort.Name
        Exit Sub
L0:
        Call msglog(Err.Description & Space(10) & "mnuRemSort_Click", False, True)
    End Sub
    Public Sub mnusortdesc_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnusortdesc.Click
        On Error GoTo L0
        mnuOther.Tag = mnusortdesc.Name
        Exit Sub
L0:
        Call msglog(Err.Description & Space(10) & "mnusortdesc_Click", False, True)
    End Sub
    Public Sub mnuSortAsc_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuSortAsc.Click
        On Error GoTo L0
        mnuOther.Tag = mnuSortAsc.Name
        Exit Sub
L0:
        Call msglog(Err.Description & Space(10) & "mnuSortAsc_Click", False, True)
    End Sub
    ''' <summary>
    ''' Returns True if any row of the group's category block has a "+" key in column 17. With no
    ''' group row, it checks only `subwindowindexrow`. It returns False when both are -1, when the
    ''' block ends without a key, or on error.
    ''' </summary>
    Public Function IsAnySubwindowEntered(ByVal GSTRGroupRow As Integer, Optional ByVal subwindowindexrow As Integer = -1) As Boolean
        On Error GoTo L0

        Dim strValue As String
        Dim rowNumber As Integer
        If GSTRGroupRow <> -1 Then
            ' The category comes from the Category argument of the group row's DATFILE value.
            strValue = getArgColVal("Category", getSpaceColSpecialStringValues(Trim(msfg1.get_TextMatrix(GSTRGroupRow, 27)), "DATFILE", 0))
            rowNumber = searchforcategory(msfg1, strValue, GSTRGroupRow, 0, "")
            For rowNumber = rowNumber To msfg1.Rows - 1
                ' The first row outside the category ends the scan with False.
                If msfg1.get_TextMatrix(rowNumber, 14) <> strValue Then
                    Exit Function
                End If
                If InStr(1, msfg1.get_TextMatrix(rowNumber, 17), "+") > 0 Then
                    Return True
                End If
            Next rowNumber
        Else
            If subwindowindexrow <> -1 Then
                If InStr(1, msfg1.get_TextMatrix(subwindowindexrow, 17), "+") > 0 Then
                    Return True
                End If
            End If
        End If
        Exit Function
L0:
        strValue = Err.Description & Space(10) & "IsAnySubwindowEntered"
        Call msglog(strValue, False, True)
    End Function
End Class
