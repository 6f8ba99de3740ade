' Records grid cell edits as rows in a shared undo grid, sets cell and picture alignment on a grid
' row from a coded string, and applies a border color to every KTS file in the docs folder.
' AddToUndoGrid depends on module-level state set before the edit: the flags UndoEventFlag and
' UndoEventInProgress, the captured selection, and the captured old value. It drops any redo rows
' before it appends, so a new edit always cuts off the redo history. ApplyBorderColorForFiles
' collects the matching paths first, then hands each one to ApplyBorderColor along with a derived
' temporary file name.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.FileIO
Imports System.IO
Partial Module ModFilter

    ''' <summary>
    ''' Appends one row to MDIItax.MsfgUndo holding the document id (source column 8), client name
    ''' (column 14), column, old and new values, "UNDO", the operation, the form name, and a YES/NO
    ''' undo flag. Any of the suppression flags ends it without recording.
    ''' </summary>
    Public Sub AddToUndoGrid(ByRef frm As Object, ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef Rownum As Integer, ByRef colnum As Integer, ByRef Old_value As String, ByRef new_Value As String, ByRef strOperation As String, ByRef StrAllow_undo As Boolean)
        'if user is undoing or actually doing undo then donot add

        On Error GoTo ErrHandler

        If UndoEventInProgress = 1 Then
            Exit Sub
        End If

        If IsBilling = 1 Then
            Exit Sub
        End If

        If flg_avoid_list Then
            Exit Sub
        End If

        If UndoEventAvoidMassProcess = 1 Then
            Exit Sub
        End If


        ' With no edit armed, the captured values are cleared so stale text cannot be saved later.
        If (UndoEventFlag = 0) Then
            NewValue_forUndoSave = ""
            OldValue_forUndoSave = ""
            OldValue_forUndoCheck = ""
            Exit Sub

        End If

        ' For ordinary edits, an unchanged cell at the captured selection means there is nothing
        ' to record, so the pending capture is discarded. IOCONVERSION and CHKBOX skip this check.
        If (strOperation <> "IOCONVERSION") And (strOperation <> "CHKBOX") Then

            If msfg1.get_TextMatrix(UndoEvent_RowSel, UndoEvent_ColSel) = OldValue_forUndoCheck Then

                NewValue_forUndoSave = ""
                OldValue_forUndoSave = ""
                OldValue_forUndoCheck = ""

                UndoEventFlag = 0
                Exit Sub
            End If

        End If

        Dim rw_cnt As Integer

        Dim docidstr As String
        Dim clIentnameStr As String
        ' The undo grid holds history for one form at a time, so switching forms clears it and
        ' retags it.
        If MDIItax.MsfgUndo.Tag <> frm.Name Then
            modTB.ClearUndoGrid(frm, True, Nothing)
            MDIItax.MsfgUndo.Tag = frm.Name

        End If

        With MDIItax.MsfgUndo

            'Clear the more Undo Rows,
            'i.e. The Rows Below First Row of Redo in Grid.

            rw_cnt = -1
            Dim i As Integer
            ' rw_cnt ends at the index of the first REDO row, or at Rows when there is none. For
            ' example, with UNDO, UNDO, REDO, REDO the loop exits at i=2 with rw_cnt=1, which is
            ' then incremented to 2. Rows 2 and 3 are removed and the new entry goes at index 2.
            For i = 0 To .Rows - 1

                If .get_TextMatrix(i, 5) = "REDO" Then Exit For
                rw_cnt = i


            Next
            rw_cnt = rw_cnt + 1
            ' An empty grid, or one whose first row is REDO, is reset completely.
            If rw_cnt = 0 Then
                .Rows = 0
                .Clear()
            Else
                Do While Not rw_cnt > .Rows - 1
                    .RemoveItem(rw_cnt)
                Loop
            End If

            ' A flag value of 2 stores the entry as not undoable and also changes the caller's
            ' ByRef argument.
            If UndoEventFlag = 2 Then

                StrAllow_undo = False

            End If


            docidstr = msfg1.get_TextMatrix(Rownum, 8)
            clIentnameStr = msfg1.get_TextMatrix(Rownum, 14)

            'Disable the redo buttons.
            modTB.UndoEnableDisable(frm, False, False)

            .AddItem(rw_cnt)
            .set_TextMatrix(rw_cnt, 0, docidstr)
            .set_TextMatrix(rw_cnt, 1, clIentnameStr)
            .set_TextMatrix(rw_cnt, 2, colnum)
            .set_TextMatrix(rw_cnt, 3, Old_value)
            .set_TextMatrix(rw_cnt, 4, new_Value)
            .set_TextMatrix(rw_cnt, 5, "UNDO")
            .set_TextMatrix(rw_cnt, 6, strOperation)
            .set_TextMatrix(rw_cnt, 7, frm.Name)
            If StrAllow_undo Then
                .set_TextMatrix(rw_cnt, 8, "YES")
            Else
                .set_TextMatrix(rw_cnt, 8, "NO")
            End If

            modTB.UndoEnableDisable(frm, True, True)

            ' The capture state is reset, so the next edit must arm it again.
            NewValue_forUndoSave = ""
            OldValue_forUndoSave = ""
            OldValue_forUndoCheck = ""
            UndoEventFlag = 0
        End With
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "AddToUndoGrid", False, True)
    End Sub

    ''' <summary>
    ''' The part of ValueStr before the first '#' or '|' (or the whole string) is upper-cased and
    ''' split on commas into tokens. Each token is an alignment prefix followed by a column number.
    ''' An empty part before the separator becomes "-", which matches no prefix.
    ''' </summary>
    Public Sub aligning(msfg1 As AxwingridCAERPV1.Axwingrid, rw As Integer, ByRef ValueStr As String, Optional RangeLastRow As Integer = -1)
        On Error GoTo ErrHandler
        'IF RANGE SELECTED THEN RangeLastRow WOULD BE OTHER THAN -1 AND THE ALIGNMENT GOES TO THE WHOLE RANGE
        Dim FilterType As String
        Dim rangestr As String
        Dim i As Integer

        Dim str As String
        Dim j As Integer
        Dim ArrayAlign(6) As String

        'start Aligning Set By Default
        ArrayAlign(0) = "L1"
        ArrayAlign(1) = "M4"
        ArrayAlign(2) = "R7"
        ArrayAlign(3) = "PL1"
        ArrayAlign(4) = "PM4"
        ArrayAlign(5) = "PR7"

        msfg1.Row = rw
        If InStr(1, ValueStr, "#", 0) > 0 Then
            If Mid(ValueStr, 1, InStr(1, ValueStr, "#", CompareMethod.Binary) - 1) = "" Then
                FilterType = "-"
            Else
                FilterType = UCase(Mid(ValueStr, 1, InStr(1, ValueStr, "#", CompareMethod.Binary) - 1))
            End If

        Else
            If InStr(1, ValueStr, "|", 0) > 0 Then
                If Mid(ValueStr, 1, InStr(1, ValueStr, "|", CompareMethod.Binary) - 1) = "" Then
                    FilterType = "-"
                Else
                    FilterType = UCase(Mid(ValueStr, 1, InStr(1, ValueStr, "|", CompareMethod.Binary) - 1))
                End If

            Else
                FilterType = UCase(ValueStr)

            End If


        End If


        Dim arValue() As String = Split(FilterType, ",", , CompareMethod.Binary)
        Dim rangeUboundValue As Integer

        If FilterType = "" Then
            rangeUboundValue = -1
        Else
            rangeUboundValue = UBound(arValue)
        End If


        ' Example: "l1,pr7#x" gives the tokens "L1" and "PR7". Prefix "L" matches "L1", so column
        ' 1 gets CellAlignment 1. Prefix "PR" matches "PR7", so column 7 gets CellPictureAlignment
        ' 7. A non-numeric column jumps to ErrHandler.
        For i = 0 To 5

            rangestr = Mid(ArrayAlign(i), 1, Len(ArrayAlign(i)) - 1)
            For j = 0 To rangeUboundValue

                If (Mid(arValue(j), 1, Len(rangestr)) = rangestr) Then
                    str = Mid(arValue(j), Len(rangestr) + 1)
                    msfg1.Col = CShort(str)
                    ' Setting RowSel extends the alignment over rows rw through RangeLastRow.
                    If RangeLastRow <> -1 Then msfg1.RowSel = RangeLastRow
                    If Mid(rangestr, 1, 1) = "P" Then
                        msfg1.CellPictureAlignment = CInt(Val(Mid(ArrayAlign(i), Len(ArrayAlign(i)))))
                    Else
                        msfg1.CellAlignment = CInt(Val(Mid(ArrayAlign(i), Len(ArrayAlign(i)))))
                    End If


                End If

            Next
        Next
        Erase arValue
        Array.Clear(ArrayAlign, 0, ArrayAlign.Length)

        Exit Sub

ErrHandler:
        msglog(Err.Description & " aligning ", False, True)
        Array.Clear(ArrayAlign, 0, ArrayAlign.Length)

    End Sub
    Public Sub ApplyBorderColorForFiles(ByRef ColorStr As String, ByRef pBar As ProgressBar)
        On Error GoTo ErrHandler
        Dim fso As New Scripting.FileSystemObject
        Dim mfile As Object
        Dim files As Object
        Dim arfiles() As String = Nothing
        Dim arfilescount As Integer
        Dim i As Integer

        ' The maximum counts every file in the folder, but only KTS files advance the bar. The
        ' guards keep Value within Maximum.
        files = fso.GetFolder(curdir1 & "\docs").Files
        pBar.Maximum = files.count * 3
        pBar.Value = 0
        For Each mfile In files
            If UCase(Trim(fso.GetExtensionName(mfile.path))) = "KTS" Then
                ReDim Preserve arfiles(arfilescount)

                arfiles(arfilescount) = mfile.path

                arfilescount = arfilescount + 1
            End If
        Next
        For i = 0 To arfilescount - 1
            If pBar.Value < pBar.Maximum Then pBar.Value += 1
            ' The temporary path keeps the folder and the base name between the last backslash and
            ' the last dot, so docs\x.kts becomes docs\x.tmp.
            Dim tmpFileName As String = fso.GetParentFolderName(arfiles(i)) & "\" & Mid(arfiles(i), InStrRev(arfiles(i), "\") + 1, InStrRev(arfiles(i), ".") - InStrRev(arfiles(i), "\") - 1) & ".tmp"
            ApplyBorderColor(arfiles(i), tmpFileName, ColorStr, pBar)
            If pBar.Value < pBar.Maximum Then pBar.Value += 1
        Next
        files = Nothing
        mfile = Nothing
        fso = Nothing
        Exit Sub
ErrHandler:
        ' An error logs a message and skips the files that remain.
        msglog(Err.Description & Space(10) & "ApplyBorderColorForFiles", False, True)
    End Sub
End Module
