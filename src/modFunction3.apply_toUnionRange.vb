' Applies a formatting effect, chosen by a style code, to cells in the columns left of a code
' column on an Excel worksheet. The header cell of that column holds tokens made of a code and a
' column number. For each column named in a comma-bounded token, the code column is AutoFiltered
' to rows containing that token and the effect is applied to the visible data cells. A token
' written as "$code#$" formats the row-1 header cell instead. Hidden columns, zero row heights and
' filters are changed during the work and restored afterwards.
Imports VB = Microsoft.VisualBasic
Imports ADODB

Partial Module modFunction3
    Public Sub apply_toUnionRange(ByVal sheet As Object, ByVal unionCol As Integer, ByVal apply As String, Optional ByVal which_effect As Integer = -1)
        On Error GoTo ErrHandler
        Dim f As Object
        Dim isHidden As Boolean
        Dim mrange As Object
        Dim rowh(2) As Double
        Dim aa As Integer
        Dim st1 As Integer
        Dim apply_array As String

        apply = UCase(Trim(apply))

        ' Wrapping the header in "$" and "," lets tokens be matched with delimiters on both sides,
        ' e.g. header "x,FB5" becomes "$x,FB5,", which contains ",FB5,".
        apply_array = "$" & sheet.Cells(1, unionCol).value & ","

        ' "#" matches one digit, so the routine continues only when some data or header code is
        ' this style followed by a column number.
        If Not apply_array Like "*[,$]" & apply & "#*" Then Exit Sub


        'First celllula
        st1 = sheet.columns(unionCol).find(What:="*", After:=sheet.Cells(1, unionCol), LookAt:=2, LookIn:=-4123, SearchOrder:=1, SearchDirection:=2, MatchCase:=False).row

        ' Find searches backwards from row 1, so it wraps to the last non-empty cell of the code
        ' column; if none is found, reading .row fails and control goes to the error handler.
        mrange = sheet.Range(sheet.Cells(1, unionCol), sheet.Cells(st1, unionCol))

        ' Original heights are kept so they can be restored at the end, unless an RH effect
        ' changes a row (marked by -1).
        rowh(1) = sheet.rows(1).rowheight
        rowh(2) = sheet.rows(2).rowheight

        'hidden rows
        If rowh(1) = 0 Then sheet.rows(1).rowheight = 12
        If rowh(2) = 0 Then sheet.rows(2).rowheight = 12

        If sheet.filtermode = True Then
            sheet.ShowAllData()
        End If

        For aa = 1 To unionCol - 1

            ' Only columns left of the code column are checked; with unionCol = 6, aa runs 1 to 5.
            If InStr(1, apply_array, "," & apply & CStr(aa) & ",") > 0 Then
                '>>> da qui

                'Show columns that are hidden
                isHidden = sheet.columns(aa).Hidden
                ' Unhidden first, since SpecialCells(12) takes only visible cells and would skip a
                ' hidden column.
                If isHidden Then sheet.columns(aa).Hidden = False

                mrange.AutoFilter(Field:=1, Criteria1:="*," & apply & CStr(aa) & ",*")

                f = sheet.Range(sheet.Cells(2, aa), sheet.Cells(st1, aa))


                ' SpecialCells raises an error when the filter leaves no visible cells, so such
                ' errors are ignored for this block.
                On Error Resume Next
                Select Case UCase(Trim(apply))
                    Case "OC", "IOC", "LCK"
                        If which_effect <> -1 Then f.SpecialCells(12).Interior.color = which_effect
                    Case "FB"
                        f.SpecialCells(12).Font.Bold = True
                    Case "RA"
                        ' -4152, -4131 and -4108 are Excel's right, left and center alignment
                        ' constants.
                        f.SpecialCells(12).HorizontalAlignment = -4152
                    Case "LA"
                        f.SpecialCells(12).HorizontalAlignment = -4131
                    Case "CA"
                        f.SpecialCells(12).HorizontalAlignment = -4108
                    Case "HAL"
                        If which_effect <> -1 Then f.SpecialCells(12).HorizontalAlignment = which_effect
                    Case "RH", "RHT"
                        If which_effect <> -1 Then
                            f.SpecialCells(12).rowheight = which_effect
                            Dim newRange1 As Object
                            newRange1 = sheet.Application.intersect(sheet.rows(2), f.SpecialCells(12))
                            ' Row 2 received the new height, so the final restore must not
                            ' overwrite it.
                            If Not newRange1 Is Nothing Then rowh(2) = -1
                        End If
                End Select
                On Error GoTo ErrHandler

                'restore columns that was visible
                If sheet.columns(aa).Hidden <> isHidden Then sheet.columns(aa).Hidden = isHidden

            End If


            If InStr(1, apply_array, "$" & apply & CStr(aa) & "$") > 0 Then
                Select Case UCase(Trim(apply))
                    Case "OC", "IOC", "LCK"
                        If which_effect <> -1 Then sheet.Cells(1, aa).Interior.color = which_effect
                    Case "FB"
                        sheet.Cells(1, aa).Font.Bold = True
                    Case "RA"
                        sheet.Cells(1, aa).HorizontalAlignment = -4152
                    Case "LA"
                        sheet.Cells(1, aa).HorizontalAlignment = -4131
                    Case "CA"
                        sheet.Cells(1, aa).HorizontalAlignment = -4108
                    Case "HAL"
                        If which_effect <> -1 Then sheet.Cells(1, aa).HorizontalAlignment = which_effect
                    Case "RH", "RHT"
                        If which_effect <> -1 Then
                            sheet.rows(1).rowheight = which_effect
                            rowh(1) = -1
                        End If
                End Select

            End If
        Next

        ' The filter is cleared before heights are restored so that all rows are shown again.
        If sheet.filtermode = True Then
            sheet.ShowAllData()
        End If

        If rowh(1) <> -1 Then sheet.rows(1).rowheight = rowh(1)
        If rowh(2) <> -1 Then sheet.rows(2).rowheight = rowh(2)


        Array.Clear(rowh, 0, rowh.Length)

        Exit Sub

ErrHandler:
        ' The error is logged with the routine name appended; no change made before the error is
        ' undone.
        msglog((Err.Description & Space$(10) & "apply_toUnionRange"), False, True)
    End Sub

End Module
