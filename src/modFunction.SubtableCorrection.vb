' Reads and rewrites cells of the main grid frmmain.msfg1, where column 17 of a row holds a
' subtable reference of the form Name+Index. delete_ITR_updated_details works out a return-type
' label from a formula and writes label-keyed values into fixed cells.
' Match_SubTableName_FrmArrayIndex checks the selected row's reference against a subgrid header
' tag or the global frmArrayIndex, and ends the program on a mismatch. DoSubtablesCorrection walks
' a list of references and re-runs the item change for flagged rows, then reports each one.
' CreateDesktopFolderByGivenName builds a per-file folder on the desktop.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.ControlChars
Imports Microsoft.VisualBasic.Compatibility
Imports System.IO
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Module modFunction


    Public Sub delete_ITR_updated_details()
        Try

            Dim ret_val2 As String = ""
            ' The formula branches on the first four characters of one value. Below 2013 it yields
            ' a numeric code, for example Revised with Rectified gives 3. Otherwise it yields a
            ' text label, for example Revised with a non-Defective status and Rectified gives
            ' Revised_Rectified.
            ret_val2 = Trim(get_result_from_formula(frmmain.msfg1, "S#$X={[GETVALF(@0.03.00.00.00.00IN3)]},$Y={[GETVALF(@0.03.00.00.00.00IN4)]},$Z={[GETVALF(@0.07.00.00.00.00IN9)]}E#[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]<2013)?[IF($X=Revised)?[IF($Y=Rectified)?3:2]:[IF($Y=Rectified)?1:0]]:[IF($X=Updated Return)?Updated Return:[IF([FORM1GETVALF(@1.04.01.00.00.00IN2)]=139(8A) - Updated return)?Updated Return:[IF($X=Revised)?[IF($Z=Defective)?Revised_Defective:[IF($Y=Rectified)?Revised_Rectified:Revised]]:[IF($Z=Defective)?Defective:[IF($Y=Rectified)?Rectified:Original]]]]]]"))

            ' From 2024 on, the current (9,11) value is first appended to (7,10) after a $@$
            ' separator, so the older text is kept before (9,11) is rewritten under a key built
            ' from the label plus _VERDATE.
            If ay_First_part >= 2024 Then
                frmmain.msfg1.TextMatrix(7, 10) = frmmain.msfg1.TextMatrix(7, 10) & "$@$" & frmmain.msfg1.TextMatrix(9, 11)
                frmmain.msfg1.TextMatrix(9, 11) = GetOrSetArgValue(frmmain.msfg1.TextMatrix(9, 11), "%S%" & ret_val2 & "_VERDATE%M%", "%E%")
            End If
            ' The key includes the label, so each return type keeps its own entry inside the
            ' cell's tagged text.
            frmmain.msfg1.TextMatrix(5, 25) = GetOrSetArgValue(frmmain.msfg1.TextMatrix(5, 25), "%S%" & ret_val2 & "%M%", "%E%")
            frmmain.msfg1.TextMatrix(5, 19) = ""
            frmmain.msfg1.TextMatrix(9, 10) = "TRUE"
        Catch ex As Exception
            ' Errors are only logged with the routine name and not raised, so the caller carries
            ' on with whatever cells were already changed.
            msglog(Err.Description & Space(10) & "delete_ITR_updated_details", False, True)
        End Try
    End Sub


    ''' <summary>
    ''' ChkArryaIndex chooses the check: False compares subtable names, True compares the array
    ''' index against the global frmArrayIndex.
    ''' </summary>
    Public Sub Match_SubTableName_FrmArrayIndex(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal ChkArryaIndex As Boolean)
        Try
            Dim MainGridText As String = ""
            Dim SubGridText As String = ""
            Dim subtablename As String = ""
            Dim frmArrayIndexInMainGrid As Integer = -1
            Dim notmatched As Boolean = False
            ' The reference comes from the row given by the global rowselmain, not from the grid's
            ' current Row.
            MainGridText = Trim(frmmain.msfg1.TextMatrix(rowselmain, 17))
            SubGridText = MainGridText
            If InStr(1, MainGridText, "+") > 0 Then
                SubGridText = Trim(Mid(MainGridText, 1, InStr(1, MainGridText, "+") - 1))
                ' For "Schedule A+3", SubGridText becomes "Schedule A" and frmArrayIndexInMainGrid
                ' becomes 3.
                frmArrayIndexInMainGrid = Val(VB.Mid(MainGridText, InStr(1, MainGridText, "+") + 1))
                ' The expected name is read between ±W± markers in header cell (0,20). If the
                ' marker is absent, subtablename stays empty and the name check passes.
                If InStr(1, msfg1.TextMatrix(0, 20), "±W±", CompareMethod.Text) > 0 Then subtablename = Trim(GetOrSetArgValue(msfg1.TextMatrix(0, 20), "±W±", "±W±"))
                If ChkArryaIndex = False Then
                    If subtablename = "" OrElse UCase(Trim(SubGridText)) = UCase(Trim(subtablename)) Then
                    Else
                        notmatched = True
                    End If
                Else
                    If frmArrayIndex <> frmArrayIndexInMainGrid Then
                        notmatched = True
                    End If
                End If
                ' A mismatch logs the full selection and flag state, shows message 3143 and calls
                ' endProg. Each branch uses its own tag, so logs show which path failed.
                If notmatched = True Then
                    Dim msg As String = "Subtable Name Mismatch"
                    Dim hed As String = "Match_SubTableName_FrmArrayIndex"
                    Dim pmsg As String = "Maingrid : " & SubGridText & " Subgrid : " & subtablename & ", rowselmain= " & rowselmain & ", colselmain= " & colselmain & ", rowsel= " & rowsel & ", colsel= " & colsel & ", msfg1.row= " & msfg1.Row & ", msfg1.col= " & msfg1.Col & ", frmArrayIndexInMainGrid : " & frmArrayIndexInMainGrid & ", frmArrayIndex : " & frmArrayIndex & ", importall= " & importall & ",ChkArryaIndex:" & ChkArryaIndex & ", LinkedwindowOpen= " & LinkedwindowOpen & ", Firm2ParterImport_SubtblnavgnFlg= " & Firm2ParterImport_SubtblnavgnFlg & ", Ais_export= " & Ais_export & ", ExportSWtoExcel= " & ExportSWtoExcel & ", frm26_import_clk_avoid= " & frm26_import_clk_avoid
                    SpecialErrorMsgLog(msg, hed, pmsg, msfg1, True, False)
                    MsgWelrezo("3143")
                    endProg("backtomainwindow1")
                End If
            Else
                ' Without a + there is no index, so only the name check can run. When
                ' ChkArryaIndex is True, nothing is checked.
                If ChkArryaIndex = False Then
                    If InStr(1, msfg1.TextMatrix(0, 20), "±W±", CompareMethod.Text) > 0 Then subtablename = Trim(GetOrSetArgValue(msfg1.TextMatrix(0, 20), "±W±", "±W±"))
                    If subtablename = "" OrElse UCase(Trim(SubGridText)) = UCase(Trim(subtablename)) Then
                    Else
                        Dim msg As String = "Subtable Name Mismatch-3"
                        Dim hed As String = "Match_SubTableName_FrmArrayIndex"
                        Dim pmsg As String = "Maingrid : " & SubGridText & " Subgrid : " & subtablename & ", rowselmain= " & rowselmain & ", colselmain= " & colselmain & ", rowsel= " & rowsel & ", colsel= " & colsel & ", msfg1.row= " & msfg1.Row & ", msfg1.col= " & msfg1.Col & ", frmArrayIndexInMainGrid : " & frmArrayIndexInMainGrid & ", frmArrayIndex : " & frmArrayIndex & ", importall= " & importall & ",ChkArryaIndex:" & ChkArryaIndex & ", LinkedwindowOpen= " & LinkedwindowOpen & ", Firm2ParterImport_SubtblnavgnFlg= " & Firm2ParterImport_SubtblnavgnFlg
                        SpecialErrorMsgLog(msg, hed, pmsg, msfg1, True, False)
                        MsgWelrezo("3143")
                        endProg("backtomainwindow2")
                    End If
                End If
            End If
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "Match_SubTableName_FrmArrayIndex", False, True)
        End Try
    End Sub


    ''' <summary>
    ''' filename is only used to take its bare name. The work is driven by subtable_list, one
    ''' Name+Index reference per CRLF-separated line.
    ''' </summary>
    Public Sub DoSubtablesCorrection(ByVal filename As String, ByVal subtable_list As String)
        Try
            Dim subtable_arr() As String = Nothing
            Dim MainGridText As String = ""
            Dim result1(25) As String
            Dim rowWinHideGridsub As Integer
            Dim rowWinHideGridmain As Integer
            Dim msfg1 As New winhidegrid
            Dim winhidegrid1 As New winhidegrid
            Dim subtablename As String = ""
            Dim SubGridText As String = ""
            Dim i As Integer
            Dim colsel_new As Integer = 0
            Dim rowsel_new As Integer = 0
            Dim col_prv As Integer = 0
            Dim row_prv As Integer = 0
            Dim fso As New Scripting.FileSystemObject
            Dim testfilename As String
            testfilename = fso.GetFileName(filename)
            Corpted_ITcomp_xl = ""

            subtable_arr = VB.Split(subtable_list, vbCrLf)
            For i = 0 To subtable_arr.Length - 1
                If Trim(subtable_arr(i)) <> "" Then
                    MainGridText = subtable_arr(i)
                    ' An entry without + makes Mid receive a length of -1. That throws, and the
                    ' Catch ends the whole loop.
                    SubGridText = Trim(VB.Mid(MainGridText, 1, InStr(MainGridText, "+") - 1))
                    ' Lookup grid columns: 0 holds the name (matched case-insensitively), 1 an
                    ' optional display name, 3 a YES flag and 4 a value copied into the report.
                    For rowWinHideGridsub = 0 To msfg1.Rows - 1
                        If UCase(Trim(SubGridText)) = UCase(Trim(msfg1.TextMatrix(rowWinHideGridsub, 0))) Then
                            ' Main-grid rows are searched from row 20 on, and the whole reference,
                            ' index included, must match column 17.
                            For rowWinHideGridmain = 20 To frmmain.msfg1.Rows - 1
                                If InStr(1, frmmain.msfg1.TextMatrix(rowWinHideGridmain, 17), "+") > 0 Then
                                    If UCase(Trim(frmmain.msfg1.TextMatrix(rowWinHideGridmain, 17))) = UCase(Trim(MainGridText)) Then
                                        'Sub table explode corrpondent changes
                                        If UCase(Trim(msfg1.TextMatrix(rowWinHideGridsub, 3))) = "YES" Then
                                            ' Rows with an empty column 11 are matched but not
                                            ' re-processed.
                                            If Trim(frmmain.msfg1.TextMatrix(rowWinHideGridmain, 11)) <> "" Then
                                                ' The global selection and the grid position are
                                                ' saved here and restored after the change, so the
                                                ' caller's selection is unchanged.
                                                colsel_new = colsel
                                                rowsel_new = rowsel
                                                col_prv = frmmain.msfg1.Col
                                                row_prv = frmmain.msfg1.Row
                                                rowsel = rowWinHideGridmain
                                                ' Only the last character of column 11 is taken as
                                                ' the column, so "…5" selects column 5.
                                                colsel = VB.Mid(frmmain.msfg1.TextMatrix(rowsel, 11), Len(frmmain.msfg1.TextMatrix(rowsel, 11)))
                                                frmmain.msfg1.Row = rowsel
                                                frmmain.msfg1.Col = colsel
                                                frmmain.textitemchange(49)
                                                ' createAutoSubtables runs only if column 17 no
                                                ' longer contains + after textitemchange(49) has
                                                ' run.
                                                If InStr(1, frmmain.msfg1.TextMatrix(rowWinHideGridmain, 17), "+") = 0 Then
                                                    createAutoSubtables(0, 0, "", SubGridText & "," & rowWinHideGridmain)
                                                Else
                                                    MsgWelrezo("2535") 'Subtable array out of range.If can, kindly send us back up of this tax file with necessary information, to help us fix it.
                                                End If
                                                frmmain.msfg1.Col = col_prv
                                                frmmain.msfg1.Row = row_prv
                                                colsel = colsel_new
                                                rowsel = rowsel_new
                                            End If
                                        End If
                                        ' Only the first matching main-grid row is handled for
                                        ' each reference.
                                        Exit For
                                    End If
                                End If
                            Next rowWinHideGridmain
                            winhidegrid1.Rows = winhidegrid1.Rows + 1
                            ' After Exit For, rowWinHideGridmain is the matched row. If nothing
                            ' matched, it holds Rows, one past the last row.
                            winhidegrid1.TextMatrix(winhidegrid1.Rows - 1, 0) = getSourceName(frmmain.msfg1, rowWinHideGridmain)
                            winhidegrid1.TextMatrix(winhidegrid1.Rows - 1, 1) = Trim(msfg1.TextMatrix(rowWinHideGridsub, 0))
                            ' When the lookup grid has no display name, the main-grid row's column
                            ' 1 text is used instead.
                            If Trim(msfg1.TextMatrix(rowWinHideGridsub, 1)) = "" Then
                                winhidegrid1.TextMatrix(winhidegrid1.Rows - 1, 2) = Trim(frmmain.msfg1.TextMatrix(rowWinHideGridmain, 1))
                            Else
                                winhidegrid1.TextMatrix(winhidegrid1.Rows - 1, 2) = Trim(msfg1.TextMatrix(rowWinHideGridsub, 1))
                            End If
                            winhidegrid1.TextMatrix(winhidegrid1.Rows - 1, 3) = Trim(msfg1.TextMatrix(rowWinHideGridsub, 4))
                            ' Only the first matching lookup row is used for each entry.
                            Exit For
                        End If
                    Next rowWinHideGridsub
                End If
            Next i
            'Added on 20230329 for SubTable Report
            If winhidegrid1.Rows > 0 Then
                ' The report and message 3144 appear only when at least one reference was found in
                ' the lookup grid.
                PrepareSubtableReport(winhidegrid1, "", "")
                MsgWelrezo("3144")
            End If
            ' Corpted_ITcomp_xl is cleared on both the normal and the error path.
            Corpted_ITcomp_xl = ""
            winhidegrid1 = Nothing
            msfg1 = Nothing
            result1 = Nothing
            subtable_arr = Nothing
        Catch ex As Exception
            Corpted_ITcomp_xl = ""
            msglog(Err.Description & Space(10) & "DoSubtablesCorrection", False, True)
        End Try
    End Sub

    ''' <summary>
    ''' Returns "&lt;desktop&gt;\Tax file details\&lt;name&gt;" and creates both levels if missing.
    ''' Through the ByRef tfile it also hands back the bare name, for example "C:\data\AB12.tax"
    ''' gives "AB12".
    ''' </summary>
    Public Function CreateDesktopFolderByGivenName(ByVal Filepath As String, ByRef tfile As String) As String
        CreateDesktopFolderByGivenName = ""
        Dim folder As String
        Dim fso As Scripting.FileSystemObject
        Try
            fso = New Scripting.FileSystemObject
            ' The base path is whatever fGetSpecialFolder returns for these arguments.
            Dim Desktop = fGetSpecialFolder(0, frmmain)
            folder = Desktop & "\Tax file details"
            If (fso.FolderExists(folder) = False) Then fso.CreateFolder(folder)
            tfile = fso.GetFileName(Filepath)
            ' Replace removes every ".tax" in the name, ignoring case, not just the extension.
            tfile = Replace(tfile, ".tax", "", , , CompareMethod.Text)
            folder = folder & "\" & tfile
            If (fso.FolderExists(folder) = False) Then fso.CreateFolder(folder)
            CreateDesktopFolderByGivenName = folder
            fso = Nothing
        Catch ex As Exception
            ' On failure the function returns "", as set at entry, and the log entry names
            ' BackupFileToDesktop.
            msglog(Err.Description & Space(10) & "BackupFileToDesktop", False, True)
        End Try
    End Function

End Module
