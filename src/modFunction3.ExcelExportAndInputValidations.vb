' Reads markers and settings from grid cells to drive an Excel export, enforce a file password,
' and work out which grid columns accept input. exportxl_with_data looks for an export marker in a
' grid cell, runs the export, then reruns formula processing with a done marker set.
' getinputvalidations fills a column/flag table from row text, and IsCellLocked reads that table,
' so the first must run before the second with the same align array and strcnt. Each routine logs
' errors through msglog instead of raising them.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports AxSHDocVw
Imports Microsoft
Imports Microsoft.VisualBasic.PowerPacks
Imports SarlFunction

Partial Module modFunction3

    '############# For export################ start
    'genrated by manual
    Public Sub exportxl_with_data(ByRef msfg1 As AxwingridCAERPV1.Axwingrid)
        On Error GoTo LABEL_ONERROR_handler
        ' Does nothing at all unless GST_Software is nonzero.
        If GST_Software = 0 Then
            Exit Sub
        End If
        Dim SPECIAL_KD As String
        Dim grpid As String
        Dim Rcnt As Integer
        Dim strError As String
        Dim spcl_exprtfmt_str As String
        Dim anycalledproc As Boolean
        Dim mdiv_folder_name As String
        Dim mdiv_root_location As Byte
        Dim calledprocmapped As Boolean
        Dim processedrowarray As String
        Dim maxprocessedrow As Integer
        Dim diffrowscntstr As String
        Dim counter As Integer
        Dim foundinarray As Boolean
        Dim alreadycalledcheck As Boolean
        Dim arrcounter As Integer
        Dim CP_SR As String
        Dim CP_SR_RCNT As Integer
        ' Cell (2,4) carries request markers; the export runs only when the with-data marker is
        ' present and the grid is MSFG1 on form FRMFBT.
        If InStr(1, msfg1.TextMatrix(2, 4), "$%XL_XPRT_WITHDATA$%", vbTextCompare) > 0 Then
            If UCase(Trim(getGridname(msfg1))) = "MSFG1" And UCase(Trim(msfg1.FindForm().Name)) = "FRMFBT" Then
                ' SPECIAL_KD is the text wrapped by the marker pair; an empty value or a row
                ' search returning -1 skips the export quietly.
                SPECIAL_KD = getSpaceColSpecialStringValues(msfg1.TextMatrix(2, 4), "XL_XPRT_WITHDATA", 0)
                If SPECIAL_KD <> "" Then
                    Rcnt = searchforindex(msfg1, SPECIAL_KD, 0, 0, False, 1, "")
                    If Rcnt <> -1 Then
                        ' Column 27 of the matched row supplies the group id and the export format
                        ' string passed to the export call.
                        grpid = getSpaceColSpecialStringValues(msfg1.TextMatrix(Rcnt, 27), "JSONGRPID", 0)
                        spcl_exprtfmt_str = getSpaceColSpecialStringValues(msfg1.TextMatrix(Rcnt, 27), "SHOWXLXPORT", 0)
                        Call frmfbt.ExportFormatToExcel_GST(True, spcl_exprtfmt_str, False, grpid, False, False, "", 0)
                        ' The marker is removed together with its value so the export is not
                        ' triggered again, and the done marker is added for the formula pass that
                        ' follows.
                        msfg1.TextMatrix(2, 4) = Replace(msfg1.TextMatrix(2, 4), "$%XL_XPRT_WITHDATA$%" & SPECIAL_KD & "$%XL_XPRT_WITHDATA$%", "", , , vbTextCompare)
                        msfg1.TextMatrix(2, 4) = msfg1.TextMatrix(2, 4) & "$%XL_XPRT_DONE$%"
                        ' Processformula_calledproc is set only around this processformula call
                        ' and is cleared afterwards, as is the done marker.
                        Processformula_calledproc = "exportxl_with_data"
                        processformula(msfg1, rowsel, False, False, False, False, False, False, "", 0)
                        Processformula_calledproc = ""
                        msfg1.TextMatrix(2, 4) = Replace(msfg1.TextMatrix(2, 4), "$%XL_XPRT_DONE$%", "", , , vbTextCompare)
                    End If
                End If
            End If
        End If
        Exit Sub
LABEL_ONERROR_handler:
        ' The error text is the error description, padded with Space(TokenStatistics), then the
        ' routine name.
        strError = Err.Description & Space(TokenStatistics) & "exportxl_with_data"
        Call msglog(strError, False, True)
    End Sub
    '############# For export################ end
    '################### this function is used with 2 different purpose so , please re-check(12/01/2006) ####
    Function password_compulsory() As Boolean
        On Error GoTo LABEL_ONERROR_handler
        Dim isproceed As String
        ' Returns False without checking when importall is 5, 2 or 3, or during a convertor
        ' import.
        If importall = 5 Or importall = 2 Or importall = 3 Or IsConvertorImport() Then Exit Function
        If UCase(Trim(GetCurSetting(frmmain.MsfgInter(0), "PASSWORD_PROTECT", 0, False, "", False))) = "YES" Then
            ' If the setting requires a password and the file has none, the password dialog is
            ' opened; True is returned only when the file is still unprotected afterwards.
            If Not is_file_password_protected() Then
                frmmain.mnusubtools_Click_event("PASSWORD_SECURITY")
                If Not is_file_password_protected() Then
                    password_compulsory = True
                End If
            End If
        End If
        Exit Function
LABEL_ONERROR_handler:
        isproceed = Err.Description & Space(TokenStatistics) & "password_compulsory"
        Call msglog(isproceed, False, True)
    End Function
    Public Sub getinputvalidations(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal rw As Integer, ByRef align(,) As String, ByRef strcnt As Integer)
        On Error GoTo LABEL_ONERROR_handler
        Dim i As Integer
        Dim Curpos As Integer
        Dim Nextpos As Integer
        Dim Pos As Integer
        Dim View_Col As String
        Dim Start As Integer, Stp As Integer
        Dim tmp As String
        Dim arr() As String
        Dim uniq_arr() As String
        Dim output_cols() As String
        Dim i_c As Integer
        Dim asdf() As String
        Dim UN_arr() As String
        Dim out_UN_arr() As String
        Dim dt_arr(,) As String
        Dim dtMask As String
        ' Column 11 holds a comma list of column numbers; a blank or "-" leaves align and strcnt
        ' untouched.
        If Trim(msfg1.TextMatrix(rw, 11)) <> "" And Trim(msfg1.TextMatrix(rw, 11)) <> "-" Then
            Start = 1
            ' The leading comma lets every entry, including the first, be read as the text after a
            ' comma. Example ",3,5": entries 3 and 5 go to align(1,1) and align(2,1).
            View_Col = "," & Trim(Trim(msfg1.TextMatrix(rw, 11)))
            Stp = Len(View_Col)
            strcnt = 1
            For i = Start To Stp
                Curpos = InStr(i, View_Col, ",", vbBinaryCompare) + 1
                Nextpos = InStr(Curpos, View_Col, ",", vbBinaryCompare)
                ' The last entry has no following comma, so it runs to the end of the string.
                If Nextpos = 0 Then Nextpos = Stp + 1
                align(strcnt, 1) = Val(Trim(Mid(View_Col, Curpos, Nextpos - Curpos)))
                If Nextpos = 0 Then Exit For
                ' i is moved to just before the next comma, so the loop's Next lands on that
                ' comma. strcnt ends one past the entry count, which gives 3 for two entries.
                Start = Nextpos - 1
                strcnt = strcnt + 1
                i = Start
            Next
            Start = 1
            Start = 1
            ' Column 15 entries are split by str_cut and stored in align(i,2) from index 1, so the
            ' nth flag belongs to the nth column number from column 11.
            View_Col = "," & Trim(Trim(msfg1.TextMatrix(rw, 15)))
            dt_arr = form_SepCutArgArr("SepCut", ",", "[", "]")
            out_UN_arr = str_cut(dt_arr, View_Col, -1)
            For i = 1 To UBound(out_UN_arr)
                align(i, 2) = out_UN_arr(i)
            Next
            out_UN_arr = Nothing
            dt_arr = Nothing
        End If
        Exit Sub
LABEL_ONERROR_handler:
        Dim strexcep As String
        strexcep = Err.Description & Space(TokenStatistics) & "getinputvalidations"
        Call msglog(strexcep, False, True)
    End Sub

    Public Function IsCellLocked(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal rw As Integer, ByVal cl As Integer, ByRef align(,) As String, ByVal strcnt As Integer) As Boolean
        On Error GoTo LABEL_ONERROR_handler

        Dim v As Integer
        Dim strexcep As String
        ' Loops only to strcnt - 1 because of the extra count from getinputvalidations; if nothing
        ' matches, v is left at strcnt and that slot's flag is tested.
        For v = 1 To strcnt - 1
            If CDbl(align(v, 1)) = cl Then
                Exit For
            End If
        Next
        ' Only flags starting with "L" or "W" can lock a cell.
        If Mid(Trim(align(v, 2)), 1, 1) = "L" Or Mid(Trim(align(v, 2)), 1, 1) = "W" Then
            ' When column 10's control text has a "P" entry for the grid's current column, only
            ' "W" locks; without it, both "L" and "W" lock.
            If ThisColHasControl(msfg1.TextMatrix(rw, 10), "P", msfg1.Col, "", False) Then
                If Mid(Trim(align(v, 2)), 1, 1) = "W" Then
                    IsCellLocked = True
                    Exit Function
                End If
            Else
                IsCellLocked = True
                Exit Function
            End If
        End If
        Exit Function
LABEL_ONERROR_handler:
        IsCellLocked = False
        strexcep = Err.Description & Space(TokenStatistics) & "IsCellLocked"
        Call msglog(strexcep, False, True)
    End Function

    Public Sub set_UnionRange(ByVal apply As String, ByVal row As Integer, ByVal col As Integer, ByRef unionCol_FirstCell As String, ByRef unionCol_otherCell As String)
        On Error GoTo LABEL_ONERROR_handler
        apply = UCase(Trim(apply))
        ' For row 1 the tag (upper-cased apply plus column number) is put in front of
        ' unionCol_FirstCell with a "$" separator, and duplicates are not checked.
        If row = 1 Then
            unionCol_FirstCell = apply & CStr(col) & "$" & Trim(unionCol_FirstCell)
        Else
            ' unionCol_otherCell gets one comma-closed tag per call, duplicates included, so row 2
            ' then row 3 for "a", 3 gives ",A3,A3,".
            If Trim(unionCol_otherCell) = "" Then
                unionCol_otherCell = "," & apply & CStr(col) & ","
            Else
                unionCol_otherCell = Trim(unionCol_otherCell) & apply & CStr(col) & ","
            End If

            ' Appending "," before searching lets a trailing tag match, so unionCol_FirstCell
            ' stays ",A3" after both of those calls.
            If InStr(1, Trim(unionCol_FirstCell) & ",", "," & apply & CStr(col) & ",", vbBinaryCompare) = 0 Then
                unionCol_FirstCell = Trim(unionCol_FirstCell) & "," & apply & CStr(col)
            End If

        End If

        Exit Sub
LABEL_ONERROR_handler:
        Dim strexcep As String
        strexcep = Err.Description & Space(TokenStatistics) & "set_UnionRange"
        Call msglog(strexcep, False, True)
    End Sub
End Module
