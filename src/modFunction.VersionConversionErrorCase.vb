' Repairs data in the main tax-return grid and its sub-grids for files that passed through earlier
' program versions. DoVersionconversionErrCase is the public entry point. It reads the version
' history stored in the main grid and decides, from the return type, filing dates and the presence
' or shape of certain rows, whether a range of minor conversions must be re-run. It hands that
' range to versionminorconversion and then stamps a marker in the grid. The private helpers
' recalculate one head block, unload a sub-grid, fix conveyance captions, check that a year
' database exists and map a sub-grid's build number to a version string; every routine logs its
' errors through msglog instead of raising them.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Imports System.Runtime.InteropServices
Imports saral.TdsCalculator
Imports taxation
Imports BasicsII.Parser

Partial Module modFunction


    ''' <summary>
    ''' Recalculates formulas for the first block of grid rows, at or after row 20, whose column 8
    ''' starts with the two-character headstart code. The heading row itself is skipped; only the
    ''' following rows whose prefix still matches are processed. Later blocks are never touched
    ''' because of the Exit For after the inner loop.
    ''' </summary>
    Private Sub VChead_Prcoessformula(ByVal headstart As String)
        On Error GoTo ErrHandler
        ' Processformula_calledproc holds this routine's name while processformula runs. It is
        ' cleared only on the normal exit path, so after an error it keeps this name.
        Processformula_calledproc = "VChead_Prcoessformula"

        Dim rowcnt As Integer = 20
        Dim fldind As String
        Dim temprow As Integer
        Dim tempcol As Short, r As Integer

        For temprow = rowcnt To frmmain.msfg1.Rows - 1
            If Trim(Mid(Trim(frmmain.msfg1.get_TextMatrix(temprow, 8)), 1, 2)) = headstart Then
                For r = temprow + 1 To frmmain.msfg1.Rows - 1
                    If Trim(Mid(Trim(frmmain.msfg1.get_TextMatrix(r, 8)), 1, 2)) <> headstart Then Exit For
                    ' The target column is the text after the last comma in column 11, e.g.
                    ' "a,b,7" gives 7. Empty or dash-only text is skipped; any other non-numeric
                    ' text makes CShort fail and ends the routine through the handler.
                    fldind = Mid(frmmain.msfg1.get_TextMatrix(r, 11), InStrRev(frmmain.msfg1.get_TextMatrix(r, 11), ",") + 1)
                    If Replace(fldind, "-", "") <> "" Then
                        tempcol = CShort(fldind)
                        ' rowsel, colsel and the grid's current Row and Col are set before
                        ' processformula so that it works on this cell.
                        rowsel = r
                        colsel = tempcol
                        frmmain.msfg1.Row = r
                        frmmain.msfg1.Col = tempcol
                        Call processformula(frmmain.msfg1, rowsel, False, False, False, False, False, False, "", 0)
                        ' A row with "0" in column 9 leads a run of following rows that also have
                        ' "0" there and the same column 14 value. r is advanced over that run and
                        ' Next then moves past it, so only the run's first row is recalculated.
                        ' E.g. r=25 with rows 26 and 27 matching leaves r=27, and row 28 is
                        ' processed next.
                        If frmmain.msfg1.get_TextMatrix(r, 9) = "0" Then
                            While r < frmmain.msfg1.Rows - 1 AndAlso (frmmain.msfg1.get_TextMatrix(r + 1, 9) = "0" And frmmain.msfg1.get_TextMatrix(r, 14) = frmmain.msfg1.get_TextMatrix(r + 1, 14))
                                r = r + 1
                                If r = frmmain.msfg1.Rows - 1 Then Exit While
                            End While
                        End If
                    End If
                Next
                Exit For
            End If
        Next

        Processformula_calledproc = ""
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "VCheadPrcoessformula", False, True)
    End Sub
    ''' <summary>
    ''' Unloads the member of the MSFGsw control array whose index is num; a failure is only logged.
    ''' </summary>
    Private Sub UNLOAD_SUBGRID(ByVal num As Integer)
        On Error GoTo ErrHandler

        frmmain.MSFGsw.Unload(CShort(num))
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "UNLOAD_SUBGRID", False, True)
    End Sub

    Private Sub FBT_Import_error_correction(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef VersionCon_FileSave As Byte)
        On Error GoTo ErrHandler

        Dim fld As String, secondind() As String, rowind As Integer, ytext() As String, ltext() As String, i As Integer, ind2 As Integer, flag1 As Boolean, row As Integer
        ' The three arrays are parallel: index i pairs a row key, the keyword its caption should
        ' contain and the replacement caption.
        ReDim secondind(3), ltext(3), ytext(3)

        secondind(0) = "1.02.01.07.00.00"
        ltext(0) = "construction"
        ytext(0) = "Conveyance - construction:"

        secondind(1) = "1.02.01.10.00.00"
        ltext(1) = "pharma"
        ytext(1) = "Conveyance - pharma:"

        secondind(2) = "1.02.01.13.00.00"
        ltext(2) = "software"
        ytext(2) = "Conveyance -software:"

        secondind(3) = "1.02.01.16.00.00"
        ltext(3) = "others"
        ytext(3) = "Conveyance - others:"

        ' The first conveyance key also serves as the trigger row. A search result that is not
        ' above 0 is treated as not found, and the caption pass is then skipped.
        fld = "1.02.01.07.00.00"
        ind2 = 2
        rowind = searchforindex(msfg1, fld, 0, 0, False, 0, "")

        If rowind > 0 Then
            ' When the trigger row has "5" in column 2, each conveyance row whose column 1 caption
            ' lacks its keyword (case-sensitive) gets the replacement caption, and flag1 records
            ' that something changed.
            If Trim(msfg1.get_TextMatrix(rowind, ind2)) = "5" Then
                For i = 0 To 3
                    row = searchforindex(msfg1, secondind(i), 0, 0, False, 0, "")

                    If row > 0 Then
                        If InStr(1, msfg1.get_TextMatrix(row, 1), ltext(i)) = 0 Then
                            msfg1.set_TextMatrix(row, 1, ytext(i))
                            flag1 = True
                        End If
                    End If
                Next
            End If
        End If

        ' Row 1.00.00.01.00.00 column 2 gives a count. For each i from 1 to that count the key
        ' 1.01.0i.07.00.00 is built, e.g. i=3 gives "1.01.03.07.00.00". A caption there containing
        ' "Travel" in any case becomes "Conveyance :". These renames do not set flag1.
        fld = "1.00.00.01.00.00"
        row = searchforindex(msfg1, fld, 0, 0, False, 0, "")

        If row > 0 Then

            Dim tempval As Integer
            tempval = CInt(Val(msfg1.get_TextMatrix(row, 2)))

            For i = 1 To tempval
                fld = "1.01.0" & i & ".07.00.00"
                rowind = searchforindex(msfg1, fld, 0, 0, False, 0, "")
                If rowind > 0 Then
                    If InStr(1, msfg1.get_TextMatrix(rowind, 1), "Travel", CompareMethod.Text) > 0 Then
                        msfg1.set_TextMatrix(rowind, 1, "Conveyance :")
                    End If
                End If
            Next
        End If

        System.Array.Clear(secondind, 0, secondind.Length)
        System.Array.Clear(ltext, 0, ltext.Length)
        System.Array.Clear(ytext, 0, ytext.Length)

        ' Only the first caption pass can request a save: VersionCon_FileSave becomes 1 and
        ' message 715 is shown when that pass changed a caption and row 0 column 6 holds "1".
        If msfg1.get_TextMatrix(0, 6) = "1" Then
            If flag1 Then
                VersionCon_FileSave = 1
                MsgWelrezo("715", "", "", "")
            End If
        End If


        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "FBT_Import_error_correction", False, True)
    End Sub

    ''' <summary>
    ''' Returns True only when the main database file for the assessment year exists. Otherwise
    ''' message 716 shows the expected path and the result stays False.
    ''' </summary>
    Private Function chk_ayear_folder_db_exist(ByRef cur_ayear As String, ByRef cur_status As String) As Boolean
        On Error GoTo ErrHandler

        Dim fn As New Scripting.FileSystemObject, dbfullname As String

        ' The name is built from characters 3–4 of cur_ayear and its last two characters; e.g.
        ' "AB12-CD34" gives "\dbmain\main1234.mdb" under curdir1.
        dbfullname = curdir1 & "\dbmain\main" & Mid(cur_ayear, 3, 2) & Mid(cur_ayear, Len(cur_ayear) - 1, 2) & ".mdb"
        If fn.FileExists(dbfullname) = False Then
            MsgWelrezo("716", "mdbpath", dbfullname, "")
        Else
            chk_ayear_folder_db_exist = True
        End If
        fn = Nothing
        Exit Function
ErrHandler:
        Call msglog(Err.Description & Space(10) & "chk_ayear_folder_db_exist", False, True)
    End Function

    ''' <summary>
    ''' Derives a version string from the build number stored in row 0 column 20 of a sub-grid.
    ''' </summary>
    Private Function GetSubwindowversion(ByRef MSFGsw As AxwingridCAERPV1.Axwingrid) As String
        On Error GoTo ErrHandler

        GetSubwindowversion = ""
        Dim cur_version As String, temp1 As String = MSFGsw.get_TextMatrix(0, 20)
        cur_version = ""

        ' With "±N±" markers, the text between the first two markers is kept, then the part after
        ' the last "\VC", then the part up to the next backslash. E.g. "x±N±C:\p\VC578.2\s±N±"
        ' gives "578.2". With no second marker the Mid length becomes -1, which raises an error;
        ' the handler logs it and the result stays "".
        If InStr(1, temp1, "±N±", vbTextCompare) > 0 Then
            temp1 = Mid$(temp1, InStr(1, temp1, "±N±", vbTextCompare) + 3)
            temp1 = Mid$(temp1, 1, InStr(1, temp1, "±N±", vbTextCompare) - 1)
            If InStr(1, temp1, "\VC", vbTextCompare) > 0 Then
                temp1 = Mid$(temp1, InStrRev(temp1, "\VC", -1, vbTextCompare) + 3)
            End If
            If InStr(1, temp1, "\", CompareMethod.Binary) > 0 Then
                temp1 = Mid$(temp1, 1, InStr(1, temp1, "\", CompareMethod.Binary) - 1)
            End If
        End If

        cur_version = temp1

        ' Only the part before the first dot counts, so "578.2" becomes "578".
        If InStr(1, cur_version, ".", vbBinaryCompare) > 0 Then
            cur_version = Mid$(cur_version, 1, InStr(1, cur_version, ".", vbBinaryCompare) - 1)
        End If

        ' Builds of 580 and above return "". A cell with no number gives Val 0 and therefore
        ' "3.9.0". Builds 555–579 are matched as exact text, and consecutive builds can share a
        ' version; e.g. 571 through 575 all give "4.0.0".
        If Val(cur_version) < 580 Then

            If Val(cur_version) <= 554 Then
                GetSubwindowversion = "3.9.0"

            ElseIf cur_version = "555" Or cur_version = "556" Then
                GetSubwindowversion = "3.9.2"

            ElseIf cur_version = "557" Then
                GetSubwindowversion = "3.9.3"
            ElseIf cur_version = "558" Then
                GetSubwindowversion = "3.9.4"
            ElseIf cur_version = "559" Then
                GetSubwindowversion = "3.9.4"
            ElseIf cur_version = "560" Then
                GetSubwindowversion = "3.9.4"

            ElseIf cur_version = "561" Then
                GetSubwindowversion = "3.9.5"

            ElseIf cur_version = "562" Then
                GetSubwindowversion = "3.9.6"

            ElseIf cur_version = "563" Then
                GetSubwindowversion = "3.9.7"
            ElseIf cur_version = "564" Then
                GetSubwindowversion = "3.9.7"


            ElseIf cur_version = "565" Then
                GetSubwindowversion = "3.9.8"
            ElseIf cur_version = "566" Then
                GetSubwindowversion = "3.9.8"
            ElseIf cur_version = "567" Then
                GetSubwindowversion = "3.9.8"

            ElseIf cur_version = "568" Then
                GetSubwindowversion = "3.9.9"
            ElseIf cur_version = "569" Then
                GetSubwindowversion = "3.9.9"
            ElseIf cur_version = "570" Then
                GetSubwindowversion = "3.9.9"

            ElseIf cur_version = "571" Then
                GetSubwindowversion = "4.0.0"
            ElseIf cur_version = "572" Then
                GetSubwindowversion = "4.0.0"
            ElseIf cur_version = "573" Then
                GetSubwindowversion = "4.0.0"
            ElseIf cur_version = "574" Then
                GetSubwindowversion = "4.0.0"
            ElseIf cur_version = "575" Then
                GetSubwindowversion = "4.0.0"

            ElseIf cur_version = "576" Then
                GetSubwindowversion = "4.0.1"
            ElseIf cur_version = "577" Then
                GetSubwindowversion = "4.0.1"

            ElseIf cur_version = "578" Then
                GetSubwindowversion = "4.0.2"
            ElseIf cur_version = "579" Then
                GetSubwindowversion = "4.0.2"
            End If
        End If

        Exit Function
ErrHandler:
        Call msglog(Err.Description & Space(10) & "subGetSubwindowversion", False, True)
    End Function


    ''' <summary>
    ''' Re-runs minor version conversion over a range of versions for individual and HUF returns
    ''' whose history shows they passed through the affected versions. VersionCon_FileSave and
    ''' ErrWhileMinorVerConv are handed on to versionminorconversion.
    ''' </summary>
    Public Sub DoVersionconversionErrCase(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByRef VersionCon_FileSave As Byte, _
                                            ByRef ErrWhileMinorVerConv As Byte)
        On Error GoTo ErrHandler

        Dim ind, i As Integer
        Dim whereto_run, currversion, prevversion As String
        Dim runerrcorr As Byte, dateinmsfg1c19, tempstr, WithinCarryFwd As String
        currversion = "3.9.5"

        ' Any other status returns without touching the grid.
        If UCase(select_status) = "INDIVIDUAL" Or UCase(select_status) = "HUF" Then

        Else
            Exit Sub
        End If

        ' Continues only when row 5 column 19 of msfg1 is non-zero and below 3, or when row 6
        ' column 22 of the main grid carries a %M%…%E% tag built from 0.5, 1 or 2.
        If Val(msfg1.get_TextMatrix(5, 19)) < 3 And Val(msfg1.get_TextMatrix(5, 19)) <> 0 Then

        ElseIf InStr(1, frmmain.msfg1.get_TextMatrix(6, 22), "%M%" & 0.5 & "%E%", vbTextCompare) > 0 Then

        ElseIf InStr(1, frmmain.msfg1.get_TextMatrix(6, 22), "%M%" & CByte(1) & "%E%", vbTextCompare) > 0 Then

        ElseIf InStr(1, frmmain.msfg1.get_TextMatrix(6, 22), "%M%" & CByte(2) & "%E%", vbTextCompare) > 0 Then

        Else
            Exit Sub
        End If

        ' Row 1 column 30 holds the version history separated by "/". ubb is -1 for an empty cell
        ' so the loop does not run. Element 0 is never examined.
        Dim testver() As String = Split(Trim(frmmain.msfg1.get_TextMatrix(1, 30)), "/")
        Dim ubb As Integer

        If Trim(frmmain.msfg1.get_TextMatrix(1, 30)) = "" Then
            ubb = -1
        Else
            ubb = UBound(testver)
        End If

        prevversion = ""

        ' Versions are compared as text. The loop stops at the first entry above "4.0.2" and needs
        ' two entries at or above currversion before that point; prevversion keeps the first such
        ' entry. E.g. "3.9.0/3.9.5/3.9.8/4.0.3" stops at "3.9.8" with runerrcorr 2 and prevversion
        ' "3.9.5". With fewer than two such entries the routine returns.
        For i = 1 To ubb
            If testver(i) > "4.0.2" Then
                Exit For
            ElseIf testver(i) >= currversion Then

                If runerrcorr = 1 Then
                    runerrcorr = 2
                    Exit For
                Else
                    runerrcorr = 1
                    prevversion = testver(i)
                End If

            End If
        Next
        If runerrcorr <> 2 Then Exit Sub

        runerrcorr = 0

        ' A non-empty row 0 column 24 replaces prevversion and bypasses the return-type and row
        ' checks below.
        If Trim(frmmain.msfg1.get_TextMatrix(0, 24)) <> "" Then
            prevversion = Trim(frmmain.msfg1.get_TextMatrix(0, 24))
            runerrcorr = 1
        End If

        Dim lastchar As String

        ' The last history entry becomes the top of the range and is reduced by one version below.
        lastchar = testver(ubb)
        Erase testver

        If runerrcorr = 0 Then
            ' The formula yields the return type, e.g. "Original", "Revised" or "Updated Return".
            ' Only an original return goes through the checks below. Any other type leaves
            ' runerrcorr 0, and conversion still runs from the history's prevversion.
            tempstr = Trim(get_result_from_formula(frmmain.msfg1, "S#$X={[GETVALF(@0.03.00.00.00.00IN3)]},$Y={[GETVALF(@0.03.00.00.00.00IN4)]},$Z={[GETVALF(@0.07.00.00.00.00IN9)]}E#[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]<2013)?[IF($X=Revised)?[IF($Y=Rectified)?3:2]:[IF($Y=Rectified)?1:0]]:[IF($X=Updated Return)?Updated Return:[IF([FORM1GETVALF(@1.04.01.00.00.00IN2)]=139(8A) - Updated return)?Updated Return:[IF($X=Revised)?[IF($Z=Defective)?Revised_Defective:[IF($Y=Rectified)?Revised_Rectified:Revised]]:[IF($Z=Defective)?Defective:[IF($Y=Rectified)?Rectified:Original]]]]]]"))

            If UCase(Trim(tempstr)) = "ORIGINAL" Then

                runerrcorr = 0

                ' The filing date is the text between the first two "#" in row 5 column 21. A date
                ' on or before the fixed cutoff in the code lets conversion run without narrowing
                ' prevversion.
                dateinmsfg1c19 = msfg1.get_TextMatrix(5, 21)

                If dateinmsfg1c19 <> "" Then
                    dateinmsfg1c19 = Mid(dateinmsfg1c19, InStr(1, dateinmsfg1c19, "#") + 1)
                    dateinmsfg1c19 = Mid(dateinmsfg1c19, 1, InStr(1, dateinmsfg1c19, "#") - 1)

                    If Not DateDiff(DateInterval.Day, CDate(dateinmsfg1c19), CDate("16-Jul-2014")) < 0 Then
                        runerrcorr = 1
                    End If
                End If

                If runerrcorr = 0 Then
                    ' The same cutoff test is applied to the date tagged %S%ORIGINAL%M% in row 5
                    ' column 25.
                    WithinCarryFwd = GetOrSetArgValue(frmmain.msfg1.get_TextMatrix(5, 25), "%S%ORIGINAL%M%", "%E%", "", False, "")
                    If WithinCarryFwd <> "" Then
                        If Not DateDiff(DateInterval.Day, CDate(WithinCarryFwd), CDate("16-Jul-2014")) < 0 Then
                            runerrcorr = 1
                        End If
                    End If
                End If

                If runerrcorr = 0 Then

                    ' Otherwise the grid's shape decides. Each failed check caps prevversion and
                    ' runs conversion: "3.9.5" when row 7.07 column 27 is not "5", "3.9.9" when
                    ' row 7.05.00.00.00.01 is missing, and "4.0.0" when row 8.07's column 13
                    ' formula differs from the expected text. If every check passes, nothing is
                    ' converted.
                    ind = searchforindex(msfg1, "7.07.00.00.00.00", 20, 1, False, 0, "")

                    If Trim(msfg1.get_TextMatrix(ind, 27)) <> "5" Then
                        runerrcorr = 1
                        If prevversion > "3.9.5" Then prevversion = "3.9.5"

                    Else
                        ind = 0

                        ind = searchforindex(msfg1, "7.05.00.00.00.01", 20, 1, False, 0, "")

                        If ind = 0 Then
                            If prevversion > "3.9.9" Then prevversion = "3.9.9"
                            runerrcorr = 1

                        Else

                            ind = 0
                            ind = searchforindex(msfg1, "8.07.00.00.00.00", 20, 1, False, 0, "")

                            If Trim(msfg1.get_TextMatrix(ind, 13)) <> "[GETVALF(@8.02.00.00.00.00IN5)]\[IF(@0.01.00.00.00.00IN14=Domestic Company)?[IF(@8.07.00.00.00.00IN2>[GETVALF(@0.16.00.00.00.00IN17)])?[GETVALF(@0.16.00.00.00.00IN17)]:[GETVALF(@0.12.00.00.00.00IN17)]]:[GETVALF(@0.12.00.00.00.00IN17)]]\[IF(@0.01.00.00.00.00IN14=Domestic Company)?[IF([ADD(@8.07.00.00.00.00IN2,-[ADD([MSGETVALF(Income&tax,@2.03.01.01.00.00IN3)],-[MSGETVALF(Income&tax,@2.03.01.01.00.00IN6)])])]>[GETVALF(@0.16.00.00.00.00IN17)])?[GETVALF(@0.16.00.00.00.00IN17)]:[GETVALF(@0.12.00.00.00.00IN17)]]:[GETVALF(@0.12.00.00.00.00IN17)]]\[ADD(@~8.04.00.00.00.00IN5,-@8.06.00.00.00.00IN5)]" Then
                                If prevversion > "4.0.0" Then prevversion = "4.0.0"
                                runerrcorr = 1
                            End If
                        End If

                        If runerrcorr = 0 Then Exit Sub
                    End If
                End If
            End If
        End If

        ' Steps the last history version back by one, e.g. "4.0.2" → 402 → 401 → "4.0.1", so the
        ' range ends just before the version last recorded.
        lastchar = CStr(CDbl(Replace$(lastchar, ".", "")) - 1)

        lastchar = Mid(lastchar, 1, 1) & "." & Mid(lastchar, 2, 1) & "." & Mid(lastchar, 3, 1)
        ' The range becomes a fileversion filter, inclusive at both ends, e.g. " and
        ' (fileversion>='3.9.5' and fileversion<='4.0.1')".
        whereto_run = " and (fileversion>='" & prevversion & "' and fileversion<='" & lastchar & "')"
        versionminorconversion(msfg1, prevversion, VersionCon_FileSave, False, ErrWhileMinorVerConv, True, whereto_run, False)

        ' After conversion returns, a "#VCFianliseErrCorDone$" marker with both range bounds is
        ' appended to row 5 in the column numbered by WM_CLOSE.
        msfg1.set_TextMatrix(5, WM_CLOSE, msfg1.get_TextMatrix(5, WM_CLOSE) & "#VCFianliseErrCorDone$" & prevversion & "," & lastchar & "|")

        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "DoVersionconversionErrCase", False, True)
    End Sub
End Module
