' Edits argument strings made of "#Name$Value|" segments, opens Excel workbooks from a template
' and trims their Help sheet to the current product, and creates or resets a named grid control on
' a form. Both argument editors ask getArgColVal for the name's current value, remove that exact
' segment and, unless deleting, append the new segment at the end. Each routine reports its errors
' through msglog, tagged with its own name, and does not raise them to the caller.
Option Strict Off
Option Explicit On
Imports ADODB
Imports Microsoft.VisualBasic.FileIO
Imports System.IO
Imports Scripting


Partial Module ModFilter

    ''' <summary>
    ''' If getArgColVal returns "2" for B, then "#A$1|#B$2|" with B and 5 becomes "#A$1|#B$5|": the
    ''' old segment is removed and the new one goes last, so the order can change. On error the
    ''' function returns no string.
    ''' </summary>
    Public Function Add_OR_Remove_Arg(ByRef ArgumentName As String, ByRef ArgumentVal As String, ByRef ArgumentString As String, Optional ByRef delete As Boolean = False) As String
        On Error GoTo ErrHandler
        Dim ls_temp_arg_string As String

        ls_temp_arg_string = ArgumentString
        Dim ls_col_with_delim_val As String
        ls_col_with_delim_val = getArgColVal(ArgumentName, ls_temp_arg_string)

        ls_col_with_delim_val = "#" & ArgumentName & "$" & ls_col_with_delim_val & "|"
        ' A count of -1 removes every copy of the segment, and text comparison ignores case, so
        ' duplicate pairs are all dropped.
        ls_temp_arg_string = Replace(ls_temp_arg_string, ls_col_with_delim_val, "", 1, -1, CompareMethod.Text)

        If Not delete Then
            ls_temp_arg_string = ls_temp_arg_string & "#" & ArgumentName & "$" & ArgumentVal & "|"
        End If
        Add_OR_Remove_Arg = ls_temp_arg_string
        Exit Function
ErrHandler:
        Call msglog(Err.Description & Space(10) & "Add_OR_Remove_Arg", False, True)
    End Function

    Public Sub AddExcelWorkBook(ByVal xlt_Path As String, ByRef xlapp As Object, ByRef xlWB As Object, ByVal xlFileName As String, ByVal strSuffix As String, Optional ByRef no_dsc_xlt As Boolean = False)
        On Error GoTo ErrHandler
        ' Both values go into a file path, so the characters Windows forbids in file names are
        ' stripped from them.
        xlFileName = findall_and_replace(xlFileName, "/\:?*""<>|", "")
        strSuffix = findall_and_replace(strSuffix, "/\:?*""<>|", "")
        Dim irow As Integer
        Dim lcol As Integer
        Dim WrkBk As Object
        Dim fso As New FileSystemObject
        Dim fy_temp_path As String = ""
        ' With a name, the template is first copied to a temporary .xlt under that name, so the
        ' new workbook takes its name from the copy and not from the source template.
        If xlFileName <> "" Then
            If no_dsc_xlt Then
                fy_temp_path = Miscdb_Folder_Path & "\xlt_temp"
                CreateFolderRecursive(fy_temp_path)
                xlFileName = fy_temp_path & "\" & GetXlFileName(xlFileName, strSuffix, True) & ".xlt"
            Else
                ' GetSpecialFolder(2) is the Windows temporary folder.
                xlFileName = fso.GetSpecialFolder(2).Path & "\" & GetXlFileName(xlFileName, strSuffix, True) & ".xlt"
            End If
            fso.CopyFile(xlt_Path, xlFileName, True)
            ' The add error is held here so the temporary copy is deleted before the error is
            ' raised again below.
            On Error Resume Next
            xlWB = xlapp.Workbooks.add(xlFileName)
            Dim lngAddErr As Integer = Err.Number
            Dim strAddErr As String = Err.Description
            On Error GoTo ErrHandler
            If no_dsc_xlt Then
                Call deleteFolderNew(fy_temp_path, "AddExcelWorkBook")
            Else
                fso.DeleteFile(xlFileName, True)
            End If
            If lngAddErr <> 0 Then Err.Raise(lngAddErr, , strAddErr)
        Else
            xlWB = xlapp.Workbooks.add(xlt_Path)
        End If
        ' After XlSheetExists returns True, the code uses WrkBk as the Help sheet.
        WrkBk = Nothing
        If (XlSheetExists(WrkBk, xlWB, "Help", True) = True) Then
            lcol = get_TextUsedRangeRowCol(WrkBk, False, False, False, True)
            ' Columns are scanned from right to left for the marker in row 1. Only the rightmost
            ' marked column is handled, and then the scan stops.
            Do While lcol >= 1
                If InStr(1, Trim(WrkBk.Cells(1, lcol).value), "$%ApplicableFor$%", CompareMethod.Text) > 0 Then
                    If GST_Software = 1 Then
                        irow = get_TextUsedRangeRowCol(WrkBk, False, False, True, False)
                        ' Rows are deleted from the bottom up so that each deletion shifts only
                        ' rows already checked. Rows with a blank cell in the marker column are
                        ' kept. Row 1 holds the marker and lacks "GST", so it is removed too.
                        Do While irow >= 1
                            If Trim(WrkBk.Cells(irow, lcol).value) <> "" AndAlso InStr(1, Trim(WrkBk.Cells(irow, lcol).value), "GST", CompareMethod.Text) = 0 Then
                                WrkBk.rows(irow).delete
                            End If
                            irow = irow - 1
                        Loop
                    Else
                        irow = get_TextUsedRangeRowCol(WrkBk, False, False, True, False)
                        Do While irow >= 1
                            ' In every other case, rows whose cell lacks "CA ERP" are removed.
                            If Trim(WrkBk.Cells(irow, lcol).value) <> "" AndAlso InStr(1, Trim(WrkBk.Cells(irow, lcol).value), "CA ERP", CompareMethod.Text) = 0 Then
                                WrkBk.rows(irow).delete
                            End If
                            irow = irow - 1
                        Loop
                    End If
                    ' After filtering, the marker column itself is removed from the sheet.
                    WrkBk.columns(lcol).delete
                    Exit Do
                End If
                lcol = lcol - 1
            Loop
        End If
        WrkBk = Nothing
        fso = Nothing
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "AddExcelWorkBook", False, True)
    End Sub

    Public Function addGridControl(ByRef frmname As Object, ByRef GRidName As String) As Boolean

        On Error GoTo ErrHandler
        Dim vsgrname As String
        Dim GRid As New AxwingridCAERPV1.Axwingrid
        Dim blnMadeVsVis As Boolean
        ' The name lookup is tried with errors suppressed. If it succeeds, a grid with that name
        ' already exists and is only emptied.
        On Error Resume Next
        vsgrname = frmname.Controls(GRidName).Name
        If Err.Number = 0 Then
            On Error GoTo ErrHandler
            GRid = frmname.Controls(GRidName)
            GRid.Rows = 0
            GRid.Cols = 0
            addGridControl = True
            Exit Function
        Else
            Err.Clear()
            On Error GoTo ErrHandler
            frmname.Controls.add(GRid)
            GRid.Name = GRidName

            ' The form is shown only while Rows and Cols are set, and it is hidden again
            ' afterwards. For frmmain, AvoidMainActv stays True during that time.
            If frmname.visible = False Then
                Select Case frmname.Name.ToString.Trim.ToUpper
                    Case "FRMMAIN"
                        AvoidMainActv = True
                End Select

                frmname.visible = True
                blnMadeVsVis = True
            End If

            frmname.Controls(GRidName).rows = 0
            frmname.Controls(GRidName).cols = 0
            GRid.Visible = False

            If blnMadeVsVis Then
                frmname.visible = False
                Select Case frmname.Name.ToString.Trim.ToUpper
                    Case "FRMMAIN"
                        AvoidMainActv = False
                End Select
            End If
            addGridControl = True
            Exit Function
        End If
ErrHandler:
        ' Error 727 counts as success: the grid already on the form under that name is emptied,
        ' and the function returns True.
        If Err.Number = 727 Then
            Err.Clear()
            frmname.Controls(GRidName).rows = 0
            frmname.Controls(GRidName).cols = 0
            addGridControl = True
        Else
            Call msglog(Err.Description & Space(10) & "addGridControl" & GRidName, False, True)
        End If

    End Function

    ' Takes a grid that addGridControl put on frmmain off it again and frees it; a name that is
    ' not there is left alone.
    Public Sub RemoveGridControl(ByVal ctlName As String)
        Dim ctl As System.Windows.Forms.Control = frmmain.Controls(ctlName)
        If ctl IsNot Nothing Then
            frmmain.Controls.Remove(ctl)
            ctl.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Unlike Add_OR_Remove_Arg, a blank value without delete leaves the string alone and returns
    ''' vbNullString, not the input. Callers must therefore handle a null result.
    ''' </summary>
    Public Function AddOrDeleteArg(ByRef argument As String, ByRef ArgumentName As String, ByRef ArgumentVal As String, Optional ByRef delete As Boolean = False) As Object
        On Error GoTo ErrHandler
        Dim ls_temp_arg_string As String
        Dim ls_col_with_delim_val As String
        AddOrDeleteArg = vbNullString

        If Trim(ArgumentVal) <> "" Or delete Then
            ls_temp_arg_string = argument
            ls_col_with_delim_val = getArgColVal(ArgumentName, ls_temp_arg_string)
            ls_col_with_delim_val = "#" & ArgumentName & "$" & ls_col_with_delim_val & "|"
            ls_temp_arg_string = Replace(ls_temp_arg_string, ls_col_with_delim_val, "", 1, -1, CompareMethod.Text)
            If Not delete Then
                ls_temp_arg_string = ls_temp_arg_string & "#" & ArgumentName & "$" & ArgumentVal & "|"
            End If
            AddOrDeleteArg = ls_temp_arg_string
        End If
        Exit Function
ErrHandler:
        Call msglog(Err.Description & Space(10) & "AddOrDeleteArg", False, True)
    End Function

End Module
