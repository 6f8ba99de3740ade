' Checks the late-fee amounts in a GST summary JSON against the form grids, and records a return
' stage as completed for the current GSTIN, year and month. The late-fee check runs an external
' converter to turn the JSON into a text file. It loads that file into a temporary grid on frmmain
' and reads the camt and samt values. It then compares them with a row of frmfbt.msfg_fbt that it
' opens through frmfbt.msfg1. The late-fee check and the subtable cleanup both move the
' frmfbt.msfg1 selection and the shared colsel/rowsel, and put them back afterwards; their error
' paths do not restore them.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices.Marshal
Imports System.Security.Cryptography

Imports VB = Microsoft.VisualBasic

Partial Module modFunction4

    ''' <summary>
    ''' Returns True only when the JSON amounts had to be filled into the grid or did not match it;
    ''' it returns False when they match, when a step is missing, or when an error is logged before
    ''' the flag is set.
    ''' </summary>
    Public Function latefee_amt_notproper(summary_json_path As String) As Boolean
        On Error GoTo ehand
        Dim imp_json_daa_path As String = "", rowcnt As Integer, samt As String = "", camt As String = "", tamt As String = "", latefee As String, pos_changed As Boolean, Itc_unreversal, Itc_reversal As Integer
        Dim totrows As Integer, fs As New Scripting.FileSystemObject, sp As String, custominputdata As Dictionary(Of String, String) = Nothing, colno As Integer, Count As Byte
        Dim rowsel1 As Integer, colsel1 As Integer, rowsel2 As Integer, colsel2 As Integer
        If fs.FileExists(summary_json_path) = False Then
            fs = Nothing
            Exit Function
        End If

        ' Any Json.txt left from an earlier run is deleted first, so that the existence check
        ' after the converter shows only this run's output.
        imp_json_daa_path = Miscdb_Folder_Path & "\Json.txt"
        If fs.FileExists(imp_json_daa_path) Then
            Call DeleteFileNew(imp_json_daa_path, "GeneratePaperRetrunForJSON", "")
        End If

        sp = summary_json_path & "|" & imp_json_daa_path
        ' The converter takes one argument: the input and output paths joined by a pipe. It runs
        ' hidden with a wait limit of 300000.
        CheckAndShell(curdir1 & "\SupportPrg\JsonToDat\JsonToDat.exe", sp, False, AppWinStyle.Hide, 300000, "")

        If fs.FileExists(imp_json_daa_path) = False Then
            fs = Nothing
            Exit Function
        End If

        If addGridControl(frmmain, "Msfg_JSONFILEDATA") = False Then
            fs = Nothing
            Exit Function
        End If

        FileReadWrite(imp_json_daa_path, False, 25, "", "RA", Nothing, "", frmmain.Controls("Msfg_JSONFILEDATA"), "", "", False, True, "latefee_amt_notproper", False, custominputdata)
        ' In each converted row, column 0 holds the key path and column 2 holds a count. The
        ' values sit in columns 3 to count+3, and the first non-blank one is taken. For example, a
        ' row with count 2 whose column 4 holds "1,500" gives camt "1500".
        For totrows = 1 To CObj(frmmain.Controls("Msfg_JSONFILEDATA")).rows - 1
            If UCase(Trim(CObj(frmmain.Controls("Msfg_JSONFILEDATA")).get_TextMatrix(totrows, 0))) = UCase(Trim("<{>\<intr_ltfee>\<{>\<ltfee_details>\<{>\<camt>")) Then
                rowcnt = Val(CObj(frmmain.Controls("Msfg_JSONFILEDATA")).get_TextMatrix(totrows, 2)) + 3
                For colno = 3 To rowcnt
                    If Trim(CObj(frmmain.Controls("Msfg_JSONFILEDATA")).get_TextMatrix(totrows, colno)) <> "" Then
                        camt = Replace(CObj(frmmain.Controls("Msfg_JSONFILEDATA")).get_TextMatrix(totrows, colno), ",", "")
                        Count = Count + 1
                        Exit For
                    End If
                Next
            ElseIf UCase(Trim(CObj(frmmain.Controls("Msfg_JSONFILEDATA")).get_TextMatrix(totrows, 0))) = UCase(Trim("<{>\<intr_ltfee>\<{>\<ltfee_details>\<{>\<samt>")) Then
                rowcnt = Val(CObj(frmmain.Controls("Msfg_JSONFILEDATA")).get_TextMatrix(totrows, 2)) + 3
                For colno = 3 To rowcnt
                    If Trim(CObj(frmmain.Controls("Msfg_JSONFILEDATA")).get_TextMatrix(totrows, colno)) <> "" Then
                        samt = Replace(CObj(frmmain.Controls("Msfg_JSONFILEDATA")).get_TextMatrix(totrows, colno), ",", "")
                        Count = Count + 1
                        Exit For
                    End If
                Next
            End If
            ' Count goes up once per value found, so the scan stops after both camt and samt have
            ' been read.
            If Count = 2 Then Exit For
        Next totrows

        ' The temporary grid is removed before the form rows are touched; it is not removed on the
        ' error path.
        frmmain.Controls.Remove(frmmain.Controls("Msfg_JSONFILEDATA"))
        importall = 11
        Itc_unreversal = -1
        ' While importall is 11, the form row is found and opened. If that row is absent, the
        ' function resets importall and returns False without comparing anything.
        Itc_unreversal = searchforindex(frmfbt.msfg1, "1.03.25.00.00.00", 0, 1, False, 255, "")

        ' The current selection is saved here so it can be restored once the subtable has been
        ' processed.
        If Itc_unreversal <> -1 Then
            pos_changed = True
            rowsel1 = frmfbt.msfg1.Row
            colsel1 = frmfbt.msfg1.Col
            colsel2 = colsel
            rowsel2 = rowsel
            frmfbt.msfg1.Row = Itc_unreversal
            frmfbt.msfg1.Col = 1
            colsel = frmfbt.msfg1.Col
            rowsel = frmfbt.msfg1.Row
            grid_keydown_event(122, 0, frmfbt, frmfbt.msfg1, frmfbt.txtinput)
        Else
            importall = 0
            fs = Nothing
            Exit Function
        End If

        Itc_reversal = -1
        Itc_reversal = searchforindex(frmfbt.msfg_fbt, "7.56.47.00.00.00", 0, 1, False, 255, "")

        If Itc_reversal <> -1 Then
            ' Column 5 is compared with samt and column 4 with camt. Commas are stripped so that
            ' Val reads the whole number.
            tamt = Replace(frmfbt.msfg_fbt.get_TextMatrix(Itc_reversal, 5), ",", "")
            latefee = Replace(frmfbt.msfg_fbt.get_TextMatrix(Itc_reversal, 4), ",", "")
            ' Val of a blank string is 0, so a blank JSON amount matches a grid value of 0.
            If (Val(samt) = Val(tamt)) And (Val(camt) = Val(latefee)) Then
                called_from_code = 1
                frmfbt.picok_Click(Nothing, New System.EventArgs())
            ElseIf Trim(tamt) = "" Or Trim(latefee) = "" Then
                ' If either grid cell is blank, both JSON amounts are written in import mode,
                ' which flgExcelImport marks during the writes. The row's formulas are then
                ' recomputed before the subtable is confirmed.
                latefee_amt_notproper = True
                flgExcelImport = 3
                checkAndInputData(frmfbt.msfg_fbt, Val(camt), Itc_reversal, 4, frmfbt.txtinput, False, "GST_SW", "$%JSONIMPORT$%", 0, 0, True, -1, False, "")
                checkAndInputData(frmfbt.msfg_fbt, Val(samt), Itc_reversal, 5, frmfbt.txtinput, False, "GST_SW", "$%JSONIMPORT$%", 0, 0, True, -1, False, "")
                flgExcelImport = 0

                processformula(frmfbt.msfg_fbt, Itc_reversal, False, True, False, False, False, False, "", 0)
                called_from_code = 1
                frmfbt.picok_Click(Nothing, New System.EventArgs())
                MsgWelrezo("2232", "", "", "")
            Else
                ' If both cells hold values that differ from the JSON, the grid is left unchanged
                ' and the message shows the JSON amounts.
                latefee_amt_notproper = True
                called_from_code = 1
                frmfbt.picok_Click(Nothing, New System.EventArgs())
                MsgWelrezo("2231", "CAMT|SAMT", Val(camt) & "|" & Val(samt), "")
            End If
        Else
            ' When the late-fee row is missing from the subtable, the subtable is only confirmed
            ' and the function returns False.
            called_from_code = 1
            frmfbt.picok_Click(Nothing, New System.EventArgs())
        End If

        importall = 0

        If pos_changed Then
            frmfbt.msfg1.Row = rowsel1
            frmfbt.msfg1.Col = colsel1
            colsel = colsel2
            rowsel = rowsel2
        End If

        fs = Nothing
        Exit Function
' Resetting both flags here keeps later grid input from running in import mode after a failure.
ehand:
        importall = 0
        flgExcelImport = 0
        msglog(Err.Description & Space(10) & "latefee_amt_notproper", False, True)
    End Function

    ''' <summary>
    ''' For fixed msfg1 codes that are not already in the pipe-separated list, the matching msfg_fbt
    ''' rows are deleted. A code matches only when it has a pipe on both sides, so the first name in
    ''' the list needs a leading pipe; the appended pipe covers the last one.
    ''' </summary>
    Sub delete_remaing_subtable(alreadydeleted_subtable_namelist As String, Parent_row As Integer, GrpID As String, Optional gstrform As String = "")
        Dim strArray() As String, strarray1() As String, i As Integer, Itc_reversal As Integer, rowsel2 As Integer, colsel2 As Integer, delchk As Boolean
        On Error GoTo errHand
        Dim strnew As String = alreadydeleted_subtable_namelist & "|", rowsel1, colsel1 As Integer, sp_mapping As Boolean

        ' All work is skipped unless importall equals xlFilterNoFill and gstrform is "2".
        sp_mapping = If((importall = xlFilterNoFill) And (gstrform = "2"), 1, 0)

        If sp_mapping Then
            rowsel1 = frmfbt.msfg1.Row
            colsel1 = frmfbt.msfg1.Col

            colsel2 = colsel
            rowsel2 = rowsel
            ' Each entry pairs an msfg1 code with the subtable name passed to the row deletion.
            ' The leading and trailing pipes create empty entries, which the Trim test skips.
            strArray = Split("|1.10.10.00.00.00,7.05.01.*.00.00" & "|" & _
                                "1.10.12.00.00.00,7.05.01.*.00.00" & "|" & _
                                "1.10.30.00.00.00,7.07.01.*.00.00" & "|", "|")

            For i = LBound(strArray) To UBound(strArray)
                If Trim(strArray(i)) <> "" Then
                    strarray1 = Split(Trim(strArray(i)), ",")
                    If InStr(1, strnew, "|" & Trim(strarray1(0)) & "|", vbTextCompare) = 0 Then
                        Itc_reversal = searchforindex(frmfbt.msfg1, Trim(strarray1(0)), 0, 1, False, 255, "")
                        If Itc_reversal <> -1 Then
                            Dim fbt_subtable_mapped_name As String
                            fbt_subtable_mapped_name = ""
                            frmfbt.msfg1.Row = Itc_reversal
                            frmfbt.msfg1.Col = 1
                            colsel = frmfbt.msfg1.Col
                            rowsel = frmfbt.msfg1.Row

                            ' A row is opened and cleared only when its column 17 contains "+".
                            If InStr(1, frmfbt.msfg1.get_TextMatrix(frmfbt.msfg1.Row, 17), "+") > 0 Then
                                grid_keydown_event(122, 0, frmfbt, frmfbt.msfg1, frmfbt.txtinput)
                                ' delchk is reset for each row, so it reflects only the current
                                ' subtable.
                                delchk = False
                                ' The header marker in column 27 of the opened subtable decides
                                ' the delete flag passed on for this subtable.
                                If InStr(1, frmfbt.msfg_fbt.get_TextMatrix(0, 27), "$%DONT_DEL_OTHERS$%", vbTextCompare) > 0 Then
                                    delchk = True
                                End If

                                fbt_subtable_mapped_name = Trim(strarray1(1))
                                DeleteFlexRowsForExcelImport(frmfbt.msfg_fbt, fbt_subtable_mapped_name, False, delchk, gstrform)
                                called_from_code = 1
                                frmfbt.picok_Click(Nothing, New System.EventArgs())
                            End If
                        End If
                    End If
                End If
            Next

            ' The selection is restored only after every entry has been processed.
            frmfbt.msfg1.Row = rowsel1
            frmfbt.msfg1.Col = colsel1
            colsel = colsel2
            rowsel = rowsel2
        Else
            Exit Sub
        End If
        Exit Sub
errHand:
        msglog(Err.Description & Space(10) & "delete_remaing_subtable", False, True)
    End Sub

    ''' <summary>
    ''' DDEstring carries named arguments read through getArgColVal. The method returns silently
    ''' unless both the GSTIN and the financial year match the open data.
    ''' </summary>
    Sub gst_return_stageupdate(DDEstring As String)
        Dim fCol_Name As String, newvalue, GSTIN_no As String, fCol_FinYear, selfy_Month As String
        On Error GoTo errHand
        GSTIN_no = "GST_GSTIN"

        ' The GSTIN from the formula has all its spaces removed, and both sides are compared
        ' case-insensitively.
        If UCase(Trim(getArgColVal(GSTIN_no, DDEstring))) <> UCase(Trim(Replace(get_result_from_formula(frmmain.msfg1, "[GETVALF(@0.08.00.00.00.00IN22)]"), " ", ""))) Then
            Exit Sub
        End If

        fCol_FinYear = "GST_FINYEAR"

        ' The expected year is ay_First_part, a hyphen, then the two characters of AssYear
        ' starting at position 8.
        If Trim(getArgColVal(fCol_FinYear, DDEstring)) <> ay_First_part & "-" & Mid(AssYear, 8, 2) Then
            Exit Sub
        End If

        ' Cell (7,31) of frmmain.msfg1 holds the status strings. The value is read under the key
        ' "<upper-case form name>_RETURN_STATUSES".
        selfy_Month = frmmain.msfg1.get_TextMatrix(7, 31)
        fCol_Name = "GST_FORMNAME"
        newvalue = getSpaceColSpecialStringValues(selfy_Month, UCase(Trim(getArgColVal(fCol_Name, DDEstring))) & "_RETURN_STATUSES", 0)
        ' Inside that value, the pipe-separated entry "#<month>$" is set to COMPLETED, so
        ' repeating a month overwrites its status instead of adding a new entry.
        newvalue = GetOrSetArgValue(newvalue, "#" & Trim(getArgColVal("GST_MONTH", DDEstring)) & "$", "|", "", True, "COMPLETED")

        frmmain.msfg1.set_TextMatrix(7, 31, SetSpaceColSpecialStringValues(selfy_Month, UCase(Trim(getArgColVal(fCol_Name, DDEstring))) & "_RETURN_STATUSES", newvalue, 0))
        ' The cell is written back before saving, so the save includes the new status.
        GSTSave()
        Exit Sub
errHand:
        msglog(Err.Description & Space(10) & "gst_return_stageupdate", False, True)
    End Sub

End Module
