' Decides whether a GST return group shown in the main grid is already uploaded or locked, finds
' related cell values by key, and swaps the Excel import menu items to match. Grid rows carry
' encoded strings read through getSpaceColSpecialStringValues and getArgColVal: column 27 holds a
' DATFILE entry with File and Category arguments, column 35 holds JSONSTATUS, JSONSTATUS_HISTORY,
' LOCKTIME and AFTRDUEDT_LOCK_AVOID. The two check functions first resolve a group's category from
' DATFILE rows above the first row with "+" in column 0. They then walk that category's run of
' rows from the row returned by searchforcategory. The menu routine applies the same status tests
' to the current row, and every routine logs errors through msglog instead of raising them.
Imports VB = Microsoft.VisualBasic
Imports Scripting
Imports System.IO
Imports ADODB
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports System.Data.OleDb
Imports Microsoft.VisualBasic.PowerPacks

Partial Friend Class frmfbt
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
#End Region

    ''' <summary>
    ''' Returns True when the group is marked uploaded, meaning status token P or PE. GSTR3B, GSTR9,
    ''' GSTR9C and GSTR9A are judged only by the group status from SetAndGetGST_EreturnStatus. Other
    ''' groups are judged by column 35 of each category row. With CheckForLockedSW, LOCKTIME also
    ''' counts, and AFTRDUEDT_LOCK_AVOID sets the ByRef Duedatelock. When msfg is omitted, msfg1 is
    ''' searched.
    ''' </summary>
    Function IsGSTRAlreadyUploaded(GSTRGroupID As String, Optional GSTRCategory As String = "", Optional CheckForLockedSW As Boolean = False, Optional ByRef Duedatelock As Boolean = False, Optional ByVal msfg As AxwingridCAERPV1.Axwingrid = Nothing) As Boolean
        Dim i As Integer
        Dim DatFileRow As Integer
        Dim DatFileValue As String
        Dim ti As String
        Dim swstats As String
        Dim IsAnySWLocked As Boolean
        On Error GoTo L0
        If GSTRGroupID <> "" Then
            ' The prefix is removed case-insensitively, so "Form_GSTR1" and "GSTR1" both become
            ' "GSTR1".
            GSTRGroupID = Replace(GSTRGroupID, "Form_", "", 1, -1, CompareMethod.Text)
        End If
        Dim msfg_Chk As AxwingridCAERPV1.Axwingrid
        If msfg Is Nothing Then
            msfg_Chk = msfg1
        Else
            msfg_Chk = msfg
        End If
        ' The File argument is wrapped in backslashes and matched against "\Form_<id>\", so only
        ' whole path segments match. For example, "GSTR9" does not match "\Form_GSTR9C\" because
        ' the closing backslash is required.
        If GSTRCategory = "" Then
            For i = 0 To msfg_Chk.Rows - 1
                If InStr(1, msfg_Chk.get_TextMatrix(i, 0), "+") > 0 Then
                    Exit For
                ElseIf InStr(1, msfg_Chk.get_TextMatrix(i, 27), "$%DATFILE$%", CompareMethod.Text) > 0 Then
                    DatFileValue = getSpaceColSpecialStringValues(Trim(msfg_Chk.get_TextMatrix(i, 27)), "DATFILE", 0)
                    ti = "\" & getArgColVal("File", DatFileValue) & "\"
                    If InStr(1, ti, "\Form_" & GSTRGroupID & "\", CompareMethod.Text) > 0 Then
                        GSTRCategory = getArgColVal("Category", DatFileValue)
                        DatFileRow = i
                        Exit For
                    End If
                End If
            Next
        End If
        ' DatFileRow stays 0 unless the scan above set it, so when a category was passed in, the
        ' group id comes from row 0's DATFILE entry.
        If GSTRGroupID = "" Then
            GSTRGroupID = Trim(Replace(getArgColVal("File", getSpaceColSpecialStringValues(msfg_Chk.get_TextMatrix(DatFileRow, 27), "DATFILE", 0)), "FORM_", "", 1, -1, CompareMethod.Text))
        End If
        If GSTRGroupID <> "" Then
            ' These four groups return here whether or not a status matched, so their category
            ' rows are never examined and the result stays False without P or PE.
            If UCase(GSTRGroupID) = "GSTR3B" Or UCase(GSTRGroupID) = "GSTR9" Or UCase(GSTRGroupID) = "GSTR9C" Or UCase(GSTRGroupID) = "GSTR9A" Then
                swstats = UCase(SetAndGetGST_EreturnStatus("R", GSTRGroupID, "JSONSTATUS", "", -1, "", Nothing, 0, False))
                swstats = swstats & ";" & UCase(SetAndGetGST_EreturnStatus("R", GSTRGroupID, "JSONSTATUS_HISTORY", "", -1, "", Nothing, 0, False))
                ' Current status and history are joined by ";" and the whole is wrapped in ";" so
                ' each token matches whole. For example, "F;P" becomes ";F;P;", which contains
                ' ";P;", while ";PE;" is tested separately because it does not contain ";P;".
                If InStr(1, ";" & swstats & ";", ";P;", CompareMethod.Text) > 0 Or InStr(1, ";" & swstats & ";", ";PE;", CompareMethod.Text) > 0 Then
                    IsGSTRAlreadyUploaded = True
                End If
                Exit Function
            End If
        End If
        If GSTRCategory <> "" Then
            ' The loop continues only while column 14 equals the category and stops at the first
            ' other row, so the category's rows must be contiguous from the start row.
            i = searchforcategory(msfg_Chk, GSTRCategory, i, 0, "")
            For i = i To msfg_Chk.Rows - 1
                If Trim(msfg_Chk.get_TextMatrix(i, 14)) = GSTRCategory Then
                    swstats = UCase(Trim(getSpaceColSpecialStringValues(msfg_Chk.get_TextMatrix(i, 35), "JSONSTATUS", 0)))
                    swstats = swstats & ";" & UCase(Trim(getSpaceColSpecialStringValues(msfg_Chk.get_TextMatrix(i, 35), "JSONSTATUS_HISTORY", 0)))
                    ' An upload status ends the scan at once, whether or not CheckForLockedSW is
                    ' set.
                    If InStr(1, ";" & swstats & ";", ";P;", CompareMethod.Text) > 0 Or InStr(1, ";" & swstats & ";", ";PE;", CompareMethod.Text) > 0 Then
                        IsAnySWLocked = True
                        Exit For
                    End If
                    If CheckForLockedSW = True Then
                        ' The first row holding either value ends the scan. LOCKTIME makes the
                        ' result True, while AFTRDUEDT_LOCK_AVOID alone only sets Duedatelock and
                        ' leaves the result False.
                        If Trim(getSpaceColSpecialStringValues(msfg_Chk.get_TextMatrix(i, 35), "LOCKTIME", 0)) <> "" Or Trim(getSpaceColSpecialStringValues(msfg_Chk.get_TextMatrix(i, 35), "AFTRDUEDT_LOCK_AVOID", 0)) <> "" Then
                            If Trim(getSpaceColSpecialStringValues(msfg_Chk.get_TextMatrix(i, 35), "LOCKTIME", 0)) <> "" Then _
                                IsAnySWLocked = True
                            If Trim(getSpaceColSpecialStringValues(msfg_Chk.get_TextMatrix(i, 35), "AFTRDUEDT_LOCK_AVOID", 0)) <> "" Then
                                Duedatelock = True
                            End If
                            Exit For
                        End If
                    End If
                Else
                    Exit For
                End If
            Next
        End If
        IsGSTRAlreadyUploaded = IsAnySWLocked
        Exit Function
' No assignment to the result precedes this path, so after logging the function returns False.
L0:
        Call msglog(Err.Description & Space(10) & "IsGSTRAlreadyUploaded", False, True)
    End Function

    ''' <summary>
    ''' Swaps import menu items for a row that is uploaded or locked. IsRightClickmnu selects the
    ''' right-click items; otherwise the main-menu items are used.
    ''' </summary>
    Sub SetExcelVisibilityForUploadedSW(Optional IsRightClickmnu As Boolean = False)
        Dim gstCurrRow As Integer
        Dim swstats As String
        On Error GoTo ErrHandler
        Dim GST_Avoid_MenuUnderXLXPort As String
        Dim ImportOptionAllowed As Byte
        ' The alternative items of the chosen menu set start hidden, so only the logic below can
        ' show them again.
        If IsRightClickmnu = True Then mnuRCaddtoex.Visible = False
        If IsRightClickmnu = True Then mnuOtherAddtoex.Visible = False
        If IsRightClickmnu = False Then mnuSWpasteaddex.Visible = False
        If IsRightClickmnu = False Then mnuImportoverwriteSW.Visible = False
        If IsRightClickmnu = True Then mnuImportoverwriteother.Visible = False
        If IsRightClickmnu = True Then mnuImportandoverwriteRC.Visible = False
        ' In a child window whose header row has the XLFXD marker, only the overwrite import item
        ' stays shown and the routine ends here. Outside a child window, the 92E case from 2020
        ' makes the same swap but continues.
        If IsRightClickmnu = False Then
            If inchildwindow = True Then
                If InStr(1, msfg_fbt.get_TextMatrix(0, 27), "$%XLFXD$%", CompareMethod.Text) > 0 Then
                    mnuImportData.Visible = False
                    mnuImportoverwriteSW.Visible = True
                    Exit Sub
                End If
            ElseIf special_sw_name = "92E" And ay_First_part >= 2020 Then
                mnuImportData.Visible = False
                mnuImportoverwriteSW.Visible = True
            End If
        End If
        ' ImportOptionAllowed becomes 1 when the header's comma list names ADDTOEXISTINGDATA. The
        ' list is wrapped in commas so the name matches only as a whole entry.
        If inchildwindow = True Then
            GST_Avoid_MenuUnderXLXPort = UCase(Trim(getSpaceColSpecialStringValues(msfg_fbt.get_TextMatrix(0, 27), "GST_AVOID_MENUUNDERXLXPORT", 0)))
            If InStr(1, "," & GST_Avoid_MenuUnderXLXPort & ",", ",ADDTOEXISTINGDATA,", CompareMethod.Text) > 0 Then
                ImportOptionAllowed = 1
            Else
                If IsRightClickmnu = False Then _
                    mnuImportData.Visible = True
            End If
        End If
        ' The row comes from rowselsub in a child window, but its status is still read from msfg1
        ' in both cases.
        If inchildwindow = True Then
            gstCurrRow = rowselsub
        Else
            gstCurrRow = msfg1.Row
        End If
        swstats = UCase(Trim(getSpaceColSpecialStringValues(msfg1.get_TextMatrix(gstCurrRow, 35), "JSONSTATUS", 0)))
        swstats = swstats & ";" & UCase(Trim(getSpaceColSpecialStringValues(msfg1.get_TextMatrix(gstCurrRow, 35), "JSONSTATUS_HISTORY", 0)))
        ' Either upload status or either lock key with a value marks the row as restricted.
        If InStr(1, ";" & swstats & ";", ";P;", CompareMethod.Text) > 0 Or
            InStr(1, ";" & swstats & ";", ";PE;", CompareMethod.Text) > 0 Or
               Trim(getSpaceColSpecialStringValues(msfg1.get_TextMatrix(gstCurrRow, 35), "LOCKTIME", 0)) <> "" Or
                Trim(getSpaceColSpecialStringValues(msfg1.get_TextMatrix(gstCurrRow, 35), "AFTRDUEDT_LOCK_AVOID", 0)) <> "" Then
            ' Unless findidentification_fromgstgrouprow, given the $%AvoidLock$% marker, returns
            ' True, the restriction raises the option: 0 becomes 2 and 1 becomes 3.
            If findidentification_fromgstgrouprow(msfg1, gstCurrRow, "$%AvoidLock$%", 27, "$%DATFILE$%", 27) = False Then
                If ImportOptionAllowed = 0 Then
                    ImportOptionAllowed = 2
                Else
                    ImportOptionAllowed = 3
                End If
            End If
        End If
        ' A value of 3 hides the import items with no replacement. A value of 1 shows the
        ' overwrite item, and 2 shows the add-to-existing item, each only where the original item
        ' is Available.
        If ImportOptionAllowed = 3 Then
            mnuExcelImportRC1.Visible = False
            mnuExcelImportRC.Visible = False
            mnuImportData.Visible = False
        ElseIf ImportOptionAllowed > 0 Then
            If IsRightClickmnu = True Then
                If mnuExcelImportRC1.Available = True Then
                    mnuExcelImportRC1.Visible = False
                    If ImportOptionAllowed = 1 Then
                        mnuImportoverwriteother.Visible = True
                    End If
                    If ImportOptionAllowed = 2 Then mnuOtherAddtoex.Visible = True
                End If
                If mnuExcelImportRC.Available = True Then
                    mnuExcelImportRC.Visible = False
                    If ImportOptionAllowed = 1 Then
                        mnuImportandoverwriteRC.Visible = True
                    End If
                    If ImportOptionAllowed = 2 Then mnuRCaddtoex.Visible = True
                End If
            Else
                If mnuImportData.Available = True Then
                    mnuImportData.Visible = False
                    If ImportOptionAllowed = 1 Then
                        mnuImportoverwriteSW.Visible = True
                    End If
                    If ImportOptionAllowed = 2 Then mnuSWpasteaddex.Visible = True
                End If
            End If
        End If
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "SetExcelVisibilityForUploadedSW", False, True)
    End Sub

#Region " GST"
    ''' <summary>
    ''' Returns the trimmed colnum value from the nearest other row that CheckMatchedRowFound
    ''' reports as matching SrcRowForMatch on the key columns, or "" when none is found.
    ''' ExtraColToMatch requires equal trimmed values in that column. ColValFormatch requires the
    ''' value to equal it case-insensitively. ColToCheckNonempty requires that column to be
    ''' non-blank.
    ''' </summary>
    Function GetcolvalBasedonPK _
                    (ByVal msfg As AxwingridCAERPV1.Axwingrid, ByRef PKColsArr() As String, _
                      ByVal SrcRowForMatch As Integer, ByVal colnum As Integer, ByRef ColTypeArr() As String _
                     , ByVal PKColsArr_Ubound As Integer, Optional ByVal IsSorted As Boolean = False _
                     , Optional ByVal ExtraColToMatch As Integer = -1 _
                     , Optional ByVal ColValFormatch As String = "" _
                     , Optional ByVal ColToCheckNonempty As Integer = -1) As String
        Dim rowIter As Integer
        On Error GoTo ErrHandler
        Dim ResultVal As String = ""
        ' Rows above are scanned nearest first. For SrcRowForMatch 5, rows 4 down to 0 are
        ' checked, and rows 6 onward are checked only when nothing was found above. Without
        ' ColValFormatch, blank candidate values are skipped.
        For rowIter = SrcRowForMatch - 1 To 0 Step -1
            If CheckMatchedRowFound(PKColsArr, SrcRowForMatch, rowIter, msfg, ColTypeArr, PKColsArr_Ubound) = True Then
                If ExtraColToMatch <> -1 Then
                    If Trim(msfg.get_TextMatrix(SrcRowForMatch, ExtraColToMatch)) = Trim(msfg.get_TextMatrix(rowIter, ExtraColToMatch)) Then
                        If Trim(ColValFormatch) <> "" Then
                            If StrComp(Trim(msfg.get_TextMatrix(rowIter, colnum)), Trim(ColValFormatch), CompareMethod.Text) = 0 Then
                                If ColToCheckNonempty = -1 Then
                                    ResultVal = Trim(msfg.get_TextMatrix(rowIter, colnum))
                                    Exit For
                                ElseIf Trim(msfg.get_TextMatrix(rowIter, ColToCheckNonempty)) <> "" Then
                                    ResultVal = Trim(msfg.get_TextMatrix(rowIter, colnum))
                                    Exit For
                                End If
                            End If
                        Else
                            If Trim(msfg.get_TextMatrix(rowIter, colnum)) <> "" Then
                                If ColToCheckNonempty = -1 Then
                                    ResultVal = Trim(msfg.get_TextMatrix(rowIter, colnum))
                                    Exit For
                                ElseIf Trim(msfg.get_TextMatrix(rowIter, ColToCheckNonempty)) <> "" Then
                                    ResultVal = Trim(msfg.get_TextMatrix(rowIter, colnum))
                                    Exit For
                                End If
                            End If
                        End If
                    End If
                Else

                    If Trim(ColValFormatch) <> "" Then
                        If StrComp(Trim(msfg.get_TextMatrix(rowIter, colnum)), Trim(ColValFormatch), CompareMethod.Text) = 0 Then
                            If ColToCheckNonempty = -1 Then
                                ResultVal = Trim(msfg.get_TextMatrix(rowIter, colnum))
                                Exit For
                            ElseIf Trim(msfg.get_TextMatrix(rowIter, ColToCheckNonempty)) <> "" Then
                                ResultVal = Trim(msfg.get_TextMatrix(rowIter, colnum))
                                Exit For
                            End If
                        End If
                    Else
                        If Trim(msfg.get_TextMatrix(rowIter, colnum)) <> "" Then
                            ResultVal = Trim(msfg.get_TextMatrix(rowIter, colnum))
                            Exit For
                        End If
                    End If
                End If
            Else
                ' With IsSorted, the first non-matching row ends the scan in that direction, so
                ' only the block of equal-key rows next to the source row is searched.
                If IsSorted = True Then Exit For
            End If
        Next
        ' The downward pass repeats the upward tests exactly, so a match above always takes
        ' precedence over one below.
        If ResultVal = "" Then
            For rowIter = SrcRowForMatch + 1 To msfg.Rows - 1
                If CheckMatchedRowFound(PKColsArr, SrcRowForMatch, rowIter, msfg, ColTypeArr, PKColsArr_Ubound) = True Then
                    If ExtraColToMatch <> -1 Then
                        If Trim(msfg.get_TextMatrix(SrcRowForMatch, ExtraColToMatch)) = Trim(msfg.get_TextMatrix(rowIter, ExtraColToMatch)) Then
                            If Trim(ColValFormatch) <> "" Then
                                If StrComp(Trim(msfg.get_TextMatrix(rowIter, colnum)), Trim(ColValFormatch), CompareMethod.Text) = 0 Then
                                    If ColToCheckNonempty = -1 Then
                                        ResultVal = Trim(msfg.get_TextMatrix(rowIter, colnum))
                                        Exit For
                                    ElseIf Trim(msfg.get_TextMatrix(rowIter, ColToCheckNonempty)) <> "" Then
                                        ResultVal = Trim(msfg.get_TextMatrix(rowIter, colnum))
                                        Exit For
                                    End If
                                End If
                            Else
                                If Trim(msfg.get_TextMatrix(rowIter, colnum)) <> "" Then
                                    If ColToCheckNonempty = -1 Then
                                        ResultVal = Trim(msfg.get_TextMatrix(rowIter, colnum))
                                        Exit For
                                    ElseIf Trim(msfg.get_TextMatrix(rowIter, ColToCheckNonempty)) <> "" Then
                                        ResultVal = Trim(msfg.get_TextMatrix(rowIter, colnum))
                                        Exit For
                                    End If
                                End If
                            End If
                        End If
                    Else
                        If Trim(ColValFormatch) <> "" Then
                            If StrComp(Trim(msfg.get_TextMatrix(rowIter, colnum)), Trim(ColValFormatch), CompareMethod.Text) = 0 Then
                                If ColToCheckNonempty = -1 Then
                                    ResultVal = Trim(msfg.get_TextMatrix(rowIter, colnum))
                                    Exit For
                                ElseIf Trim(msfg.get_TextMatrix(rowIter, ColToCheckNonempty)) <> "" Then
                                    ResultVal = Trim(msfg.get_TextMatrix(rowIter, colnum))
                                    Exit For
                                End If
                            End If
                        Else
                            If Trim(msfg.get_TextMatrix(rowIter, colnum)) <> "" Then
                                ResultVal = Trim(msfg.get_TextMatrix(rowIter, colnum))
                                Exit For
                            End If
                        End If
                    End If
                Else
                    If IsSorted = True Then Exit For
                End If
            Next
        End If
        Return ResultVal
' Error path: the message is logged and ResultVal is not returned.
ErrHandler:
        Call msglog(Err.Description & Space(10) & "GetcolvalBasedonPK", False, True)
    End Function

    ''' <summary>
    ''' Returns True when any row of the group's category carries LOCKTIME or AFTRDUEDT_LOCK_AVOID
    ''' in column 35. It always searches msfg1 and ignores upload status. GSTRGroupHeaderRow lets a
    ''' caller skip the category search by naming the group's header row.
    ''' </summary>
    Function IsAnySWLockedInGSTR(GSTRGroupID As String, Optional GSTRCategory As String = "", Optional GSTRGroupHeaderRow As Integer = -1 _
                                  , Optional ByRef Duedatelock As Boolean = False) As Boolean
        Dim i As Integer
        Dim DatFileValue As String
        Dim ti As String
        Dim IsAnySWLocked As Boolean
        On Error GoTo L0
        If GSTRGroupID <> "" Then
            GSTRGroupID = Replace(GSTRGroupID, "Form_", "", 1, -1, CompareMethod.Text)
        End If
        If GSTRGroupHeaderRow = -1 Then
            If GSTRCategory = "" Then
                For i = 0 To msfg1.Rows - 1
                    If InStr(1, msfg1.get_TextMatrix(i, 0), "+") > 0 Then
                        Exit For
                    ElseIf InStr(1, msfg1.get_TextMatrix(i, 27), "$%DATFILE$%", CompareMethod.Text) > 0 Then
                        DatFileValue = getSpaceColSpecialStringValues(Trim(msfg1.get_TextMatrix(i, 27)), "DATFILE", 0)
                        ' "FORM_" is removed from the File value before matching "\<id>\". For
                        ' example, File "X\Form_GSTR1" becomes "\X\GSTR1\", which matches id
                        ' "GSTR1".
                        ti = "\" & Trim(Replace(getArgColVal("File", DatFileValue), "FORM_", "", 1, -1, CompareMethod.Text)) & "\"
                        If InStr(1, ti, "\" & GSTRGroupID & "\", CompareMethod.Text) > 0 Then
                            GSTRCategory = getArgColVal("Category", DatFileValue)
                            Exit For
                        End If
                    End If
                Next
            End If
        Else
            ' The category is read straight from the given header row. If that row has no DATFILE
            ' marker, the category stays as passed.
            If InStr(1, msfg1.get_TextMatrix(GSTRGroupHeaderRow, 27), "$%DATFILE$%", CompareMethod.Text) > 0 Then
                DatFileValue = getSpaceColSpecialStringValues(Trim(msfg1.get_TextMatrix(GSTRGroupHeaderRow, 27)), "DATFILE", 0)
                GSTRCategory = getArgColVal("Category", DatFileValue)
            End If
        End If
        If GSTRCategory <> "" Then
            ' When a category was passed and no header row was given, i is still 0 here. When the
            ' scan above found nothing, i holds the row where that scan stopped.
            i = searchforcategory(msfg1, GSTRCategory, i, 0, "")
            For i = i To msfg1.Rows - 1
                If Trim(msfg1.get_TextMatrix(i, 14)) = GSTRCategory Then
                    ' This is a substring test, so the key name alone counts even with an empty
                    ' value. That differs from IsGSTRAlreadyUploaded, which requires a non-blank
                    ' value. Here AFTRDUEDT_LOCK_AVOID makes the result True as well as setting
                    ' Duedatelock.
                    If InStr(1, msfg1.get_TextMatrix(i, 35), "LOCKTIME", CompareMethod.Text) > 0 Or InStr(1, msfg1.get_TextMatrix(i, 35), "AFTRDUEDT_LOCK_AVOID", CompareMethod.Text) > 0 Then
                        IsAnySWLocked = True
                        If InStr(1, msfg1.get_TextMatrix(i, 35), "AFTRDUEDT_LOCK_AVOID", CompareMethod.Text) > 0 Then Duedatelock = True
                        Exit For
                    End If
                Else
                    Exit For
                End If
            Next
        End If
        Return IsAnySWLocked
' After logging, the flag is returned as set so far, so an error after a lock was found still
' yields True.
L0:
        Call msglog(Err.Description & Space(10) & "IsAnySWLockedInGSTR", False, True)
        Return IsAnySWLocked
    End Function

#End Region

End Class
