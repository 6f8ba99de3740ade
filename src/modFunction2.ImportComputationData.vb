' Copies imported computation rows from a hidden grid into the main grid frmmain.msfg1, one
' category at a time. Before writing, it clears target rows. For importall 13 it calls
' delete_selected_empdata. Otherwise, for an existing file, it reads the categories listed in
' DeleteAndImport and deletes each one's msfg1 rows once, when that category is first met. Each
' source row is matched to a main-grid row by searchforindex or searchforcategory and written with
' checkAndInputData. Formula handling follows, either through a simulated key event or through
' processformula. The globals importall, rowsel, colsel, proc_stack and versionopenflag steer and
' record the work.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports AxwingridCAERPV1
Imports ADODB
Partial Module modFunction2
    ''' <summary>
    ''' ValCol is the source column holding the value. In versioned rows it holds "|"-separated
    ''' parts and is consumed in place. The extra column added below keeps the main-grid row found
    ''' for the first value of each variable category, so that later values can reuse it.
    ''' </summary>
    Public Sub ImportComputationData(ByRef MsfgComputationDet As winhidegrid, ByRef IsNewFile As Byte, ByRef ValCol As Integer, ByRef pgBar As System.Windows.Forms.ProgressBar, Optional ByRef MsfgConvrtFormula As Axwingrid = Nothing)
        Dim result As Boolean
        On Error GoTo ErrHandler
        Dim val_of_categ As String
        Dim val_val As String
        Dim rsdeletion As ADODB.Recordset
        Dim Params As String
        Dim i As Integer
        Dim row_cnt As Integer
        Dim val_avl As Boolean
        Dim isvarval As Boolean
        Dim isversion As Boolean
        Dim count_of_vals As Integer
        Dim k As Integer
        Dim convfml_col As Integer
        Dim row_sel As Integer
        Dim old_val As Integer
        Dim total_version_to_import As Integer
        Dim fml_flag As Byte
        Dim deletecategory As String
        Dim del_categ As String

        deletecategory = ""
        del_categ = ""
        MsfgComputationDet.Cols = MsfgComputationDet.Cols + 1
        convfml_col = MsfgComputationDet.Cols - 1
        ' importall picks the Params tag passed to checkAndInputData; any other mode keeps the TDS
        ' XML tag.
        Params = "$%TDSXMLIMPORT$%"
        If importall = 6 Then Params = "$%PYConvertor$%"
        If importall = 7 Then Params = "$%OYConvertor$%"
        If importall = 1 Then Params = "$%CYConvertor$%"
        If importall = 15 Then Params = "$%CY3CDConvertor$%"
        If importall = 13 Then Params = "$%ImpForm16$%"
        ' rowsel and colsel are saved and restored around the deletion so that the deletion cannot
        ' change the selection used later.
        If importall = 13 Then
            row_sel = rowsel
            old_val = colsel
            proc_stack = proc_stack & ">fi"
            delete_selected_empdata(MsfgConvrtFormula)
            rowsel = row_sel
            colsel = old_val
        Else
            If IsNewFile = 0 Then
                rsdeletion = New ADODB.Recordset
                ' This builds a comma-terminated list such as "A,B,". The list is matched below by
                ' wrapping both sides in commas, so one category never matches as part of another.
                rsdeletion.Open("Select Category from DeleteAndImport where ucase(del_type)='GRID' and ucase([Window_SW Name])='MAIN'", ConConvrtFormula, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                Do While rsdeletion.EOF = False
                    deletecategory = deletecategory & rsdeletion.Fields("category").Value.ToString() & ","
                    rsdeletion.MoveNext()
                Loop
                rsdeletion.Close()
            End If
        End If
        For row_cnt = 0 To MsfgComputationDet.Rows - 1
            val_of_categ = MsfgComputationDet.TextMatrix(row_cnt, 2)
            If val_of_categ <> "" Then
                If InStr(1, "," & deletecategory & ",", "," & val_of_categ & ",", CompareMethod.Text) > 0 Then
                    ' del_categ records the categories already cleared, so each category's
                    ' main-grid rows are deleted at most once, before its first row is written.
                    If InStr(1, "," & del_categ & ",", "," & val_of_categ & ",", CompareMethod.Text) = 0 Then
                        DeleteRowsForTDSImport(frmmain.msfg1, val_of_categ)
                        del_categ = del_categ & val_of_categ & ","
                    End If
                End If
                ' In the modes listed, categories starting with 1, 2, 5.01.01 or 5.06.01 may carry
                ' several versions in one cell.
                If (Mid(val_of_categ, 1, 1) = "2" Or Mid(val_of_categ, 1, 1) = "1" Or Mid(val_of_categ, 1, 7) = "5.01.01" Or Mid(val_of_categ, 1, 7) = "5.06.01") And (importall = 6 Or importall = 7 Or importall = 1 Or importall = 15) Then
                    ' The version count is the number of "|" characters, so "a|b|c|" gives 3. A
                    ' cell with no "|" gives 0, which skips the inner loop and the duplicate-row
                    ' handling for that row.
                    total_version_to_import = Len(MsfgComputationDet.TextMatrix(row_cnt, ValCol)) - Len(Replace(MsfgComputationDet.TextMatrix(row_cnt, ValCol), "|", ""))
                    isversion = True
                Else
                    total_version_to_import = 1
                    isversion = False
                End If
                For i = 1 To total_version_to_import
                    val_val = ""
                    ' Column 5, once trimmed and stripped of dashes, takes priority as the value.
                    ' The grid value is used only when columns 7 and 8 are also blank. Otherwise
                    ' val_val stays empty and nothing is written.
                    If Replace(Trim(MsfgComputationDet.TextMatrix(row_cnt, 5)), "-", "") = "" Then
                        If Replace(Trim(MsfgComputationDet.TextMatrix(row_cnt, 7)), "-", "") = "" And Replace(Trim(MsfgComputationDet.TextMatrix(row_cnt, 8)), "-", "") = "" Then
                            If isversion Then
                                val_val = Mid(MsfgComputationDet.TextMatrix(row_cnt, ValCol), 1, VB.InStr(1, MsfgComputationDet.TextMatrix(row_cnt, ValCol), "|") - 1)
                            Else
                                val_val = MsfgComputationDet.TextMatrix(row_cnt, ValCol)
                            End If
                        End If
                    Else
                        val_val = Trim(MsfgComputationDet.TextMatrix(row_cnt, 5))
                    End If
                    If isversion Then
                        If i > 1 Then
                            If Mid(val_of_categ, 1, 7) = "5.01.01" OrElse Mid(val_of_categ, 1, 7) = "5.06.01" Then
                                If i > 9 Then
                                    val_of_categ = Mid(val_of_categ, 1, 8) & CStr(i) & Mid(val_of_categ, 11)
                                Else
                                    val_of_categ = Mid(val_of_categ, 1, 8) & "0" & CStr(i) & Mid(val_of_categ, 11)
                                End If
                            Else
                                If i > 9 Then
                                    val_of_categ = Mid(val_of_categ, 1, 5) & CStr(i) & Mid(val_of_categ, 8)
                                Else
                                    val_of_categ = Mid(val_of_categ, 1, 5) & "0" & CStr(i) & Mid(val_of_categ, 8)
                                End If
                            End If
                        End If
                    End If
                    ' A category containing "*" is a variable category, so it is looked up by
                    ' category rather than by exact index. A row_sel of 0 means no main-grid row
                    ' was found.
                    If InStr(1, val_of_categ, "*", CompareMethod.Binary) = 0 Then
                        row_sel = searchforindex(frmmain.msfg1, val_of_categ, 20, 0, False, 0, "")
                        isvarval = False
                        result = True
                    Else
                        isvarval = True
                        row_sel = searchforcategory(frmmain.msfg1, val_of_categ, 20, 0, "")
                    End If

                    If row_sel <> 0 Then
                        If val_val <> "" Then
                            count_of_vals = CInt(MsfgComputationDet.TextMatrix(row_cnt, 3))
                            If isvarval Then
                                ' For the first value, the code scans downward past the category
                                ' header for the first row of the same category with an empty
                                ' column 1. The scan stops at the first row of another category.
                                ' The chosen row is stored in the extra column for later values.
                                If count_of_vals = 1 Then
                                    For k = row_sel + 1 To frmmain.msfg1.Rows - 1
                                        If Trim(frmmain.msfg1.TextMatrix(k, 14)) = val_of_categ And Trim(frmmain.msfg1.TextMatrix(k, 1)) = "" Then
                                            row_sel = k
                                            Exit For
                                        Else
                                            If Trim(frmmain.msfg1.TextMatrix(k, 14)) <> val_of_categ Then Exit For
                                        End If
                                    Next k
                                    MsfgComputationDet.TextMatrix(row_cnt, convfml_col) = row_sel
                                Else
                                    ' Later values find the nearest earlier source row with count
                                    ' 1 whose column 0 equals this row's column 12, then reuse the
                                    ' main-grid row stored for that row.
                                    For k = row_cnt - 1 To 0 Step -1
                                        If MsfgComputationDet.TextMatrix(k, 3) = 1 And UCase(Trim(MsfgComputationDet.TextMatrix(k, 0))) = UCase(Trim(MsfgComputationDet.TextMatrix(row_cnt, 12))) Then
                                            row_sel = CInt(MsfgComputationDet.TextMatrix(k, convfml_col))
                                            Exit For
                                        End If
                                    Next k
                                End If
                            End If
                            fml_flag = 0
                            ' A non-empty column 6 marks a formula. It sets the flag passed to
                            ' checkAndInputData and decides the post-write step below.
                            If MsfgComputationDet.TextMatrix(row_cnt, 6) <> "" Then
                                fml_flag = 1
                            End If
                            result = checkAndInputData(frmmain.msfg1, val_val, row_sel, count_of_vals, frmmain.txtinput, isvarval, "MAIN", Params, 0, fml_flag, True, -1, False, "")
                        End If
                        ' A formula row puts the selection on column 1 of the target row and
                        ' replays key 122 through the main grid's key handler. In Form16 mode,
                        ' processformula instead runs on the column named after the last comma in
                        ' column 11.
                        If result Then
                            If MsfgComputationDet.TextMatrix(row_cnt, 6) <> "" Then
                                MsfgComputationDet.Row = row_cnt
                                colsel = 1
                                rowsel = row_sel
                                frmmain.msfg1.Col = 1
                                frmmain.msfg1.Row = row_sel
                                proc_stack = proc_stack & ">fj"
                                frmmain.MSFG1_KeyDownEvent_proc(Nothing, New AxwingridCAERPV1.__wingrid_KeyDownEvent(122, 0))
                            ElseIf importall = 13 Then
                                Processformula_calledproc = "ImportComputationData"
                                colsel = VB.Mid(frmmain.msfg1.TextMatrix(row_sel, 11), InStrRev(frmmain.msfg1.TextMatrix(row_sel, 11), ",") + 1)
                                rowsel = row_sel
                                ' versionopenflag is forced True only for the duration of
                                ' processformula and is then restored.
                                val_avl = versionopenflag
                                versionopenflag = True
                                processformula(frmmain.msfg1, rowsel, False, False, False, False, False, False, "", 0)
                                versionopenflag = val_avl
                                Processformula_calledproc = ""
                            End If
                        End If
                    End If
                    ' For non-versioned rows, the following rows with the same category, count and
                    ' column 5 are skipped by advancing row_cnt. The For loop's Next then moves
                    ' past them.
                    If Not isversion Then
                        For k = row_cnt + 1 To MsfgComputationDet.Rows - 1
                            If Trim(VB.UCase(MsfgComputationDet.TextMatrix(row_cnt, 2))) <> Trim(VB.UCase(MsfgComputationDet.TextMatrix(k, 2))) Or Trim(VB.UCase(MsfgComputationDet.TextMatrix(row_cnt, 3))) <> Trim(VB.UCase(MsfgComputationDet.TextMatrix(k, 3))) Or Trim(VB.UCase(MsfgComputationDet.TextMatrix(row_cnt, 5))) <> Trim(VB.UCase(MsfgComputationDet.TextMatrix(k, 5))) Then Exit For
                            row_cnt = k
                        Next
                    Else
                        ' Before the next version, the first "|" part is cut from this row and
                        ' from each matching following row. The next pass then reads the next
                        ' part. Matching rows are skipped only after the last version.
                        If i <> total_version_to_import Then
                            MsfgComputationDet.TextMatrix(row_cnt, ValCol) = Mid(MsfgComputationDet.TextMatrix(row_cnt, ValCol), VB.InStr(1, MsfgComputationDet.TextMatrix(row_cnt, ValCol), "|") + 1)
                        End If
                        For k = row_cnt + 1 To MsfgComputationDet.Rows - 1
                            If Trim(VB.UCase(MsfgComputationDet.TextMatrix(row_cnt, 2))) <> Trim(VB.UCase(MsfgComputationDet.TextMatrix(k, 2))) Or Trim(VB.UCase(MsfgComputationDet.TextMatrix(row_cnt, 3))) <> Trim(VB.UCase(MsfgComputationDet.TextMatrix(k, 3))) Or Trim(VB.UCase(MsfgComputationDet.TextMatrix(row_cnt, 5))) <> Trim(VB.UCase(MsfgComputationDet.TextMatrix(k, 5))) Then Exit For
                            If i = total_version_to_import Then
                                row_cnt = k
                            Else
                                MsfgComputationDet.TextMatrix(k, ValCol) = Mid(MsfgComputationDet.TextMatrix(k, ValCol), VB.InStr(1, MsfgComputationDet.TextMatrix(k, ValCol), "|") + 1)
                            End If
                        Next
                    End If
                Next
            End If
            ' The progress bar advances once per outer pass, including rows with an empty
            ' category. Rows skipped as duplicates do not advance it.
            IncrmtProgressBar(pgBar, 1, Nothing)
        Next
        Exit Sub
' Any runtime error, including a non-numeric count in column 3, ends the import at that row. It is
' logged, and the deletion recordset is closed.
ErrHandler:
        msglog(Err.Description & Space(10) & "ImportComputationData", False, True)
        close_recordsetcommon(rsdeletion, 0, 0, True)
    End Sub
End Module
