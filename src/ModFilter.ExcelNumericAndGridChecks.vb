' Helpers for grids and Excel export: cell or column number formats chosen from a type code, a
' check that accepted rows have an ITC value, removal of a special-input mark from one grid cell,
' dialog button captions chosen by a type number, and a test of whether the mouse lies inside the
' grid selection. The grid routines read and write the passed grid through TextMatrix, Row, Col
' and the selection properties. Every routine traps its own errors and reports them to msglog with
' its own name instead of raising them.
Option Strict Off
Option Explicit On

Imports ADODB
Partial Module ModFilter

    ''' <summary>
    ''' Picks an Excel NumberFormat from the leading characters of the trimmed dtype. It sets one
    ''' cell when xlrow is given, otherwise the whole column xlcol.
    ''' </summary>
    Public Sub FormatExcelNumeric(ByVal msfg1 As Object, ByVal xlSheet As Object, ByVal xlcol As Integer, ByVal dtype As String, Optional ByVal xlrow As Integer = -1)
        On Error GoTo ErrHandler
        Dim m As Integer
        ' Codes starting N, M or B get the whole-number format "0".
        If Mid(Trim(dtype), 1, 1) = "N" OrElse Mid(Trim(dtype), 1, 1) = "M" Then
            m = 1
        ElseIf Mid(Trim(dtype), 1, 1) = "B" Then
            m = 1
        Else
            m = 0
        End If
        If m Then
            If xlrow <> -1 Then
                xlSheet.Cells(xlrow, xlcol).NumberFormat = "0"
            Else
                xlSheet.columns(xlcol).NumberFormat = "0"
            End If
        Else
            ' The two-character prefixes are tested before the single "K" branch. So "KA1" gets
            ' "#,##0.0000", while "KX" falls through to "0.00". If the "K" test came first, KS,
            ' KC, KA and KT could never be reached.
            If Mid(Trim(dtype), 1, 2) = "KS" Or Mid(Trim(dtype), 1, 2) = "KC" Then
                If xlrow <> -1 Then
                    xlSheet.Cells(xlrow, xlcol).NumberFormat = "#,##0.00"
                Else
                    xlSheet.columns(xlcol).NumberFormat = "#,##0.00"
                End If
            ElseIf Mid(Trim(dtype), 1, 2) = "KA" Then
                If xlrow <> -1 Then
                    xlSheet.Cells(xlrow, xlcol).NumberFormat = "#,##0.0000"
                Else
                    xlSheet.columns(xlcol).NumberFormat = "#,##0.0000"
                End If
            ElseIf Mid(Trim(dtype), 1, 2) = "KT" Then
                If xlrow <> -1 Then
                    xlSheet.Cells(xlrow, xlcol).NumberFormat = "@"
                Else
                    xlSheet.columns(xlcol).NumberFormat = "@"
                End If
            ElseIf Mid(Trim(dtype), 1, 1) = "K" Or Mid(Trim(dtype), 1, 1) = "Z" Then
                If xlrow <> -1 Then
                    xlSheet.Cells(xlrow, xlcol).NumberFormat = "0.00"
                Else
                    xlSheet.columns(xlcol).NumberFormat = "0.00"
                End If
            ElseIf Mid(Trim(dtype), 1, 1) = "J" Then
                If xlrow <> -1 Then
                    xlSheet.Cells(xlrow, xlcol).NumberFormat = "#,##0"
                Else
                    xlSheet.columns(xlcol).NumberFormat = "#,##0"
                End If
            ElseIf Mid(Trim(dtype), 1, 1) = "D" Then     ' Date
                If xlrow <> -1 Then
                    xlSheet.Cells(xlrow, xlcol).NumberFormat = "dd-MMM-yy"
                Else
                    xlSheet.columns(xlcol).NumberFormat = "dd-MMM-yy"
                End If
            Else
                If xlrow <> -1 Then
                    xlSheet.Cells(xlrow, xlcol).NumberFormat = "@"
                Else
                    xlSheet.columns(xlcol).NumberFormat = "@"
                End If
            End If
        End If

        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "FormatExcelNumeric", False, True)
    End Sub

    ''' <summary>
    ''' Returns True unless some row in the range has Action "ACCEPT" (trimmed, any case) and a
    ''' blank ITC cell. The ITC column is found from column 14 of the first row in the range. An
    ''' error also returns False.
    ''' </summary>
    Public Function Check_ITCColsFilledForAcceptRows(ByVal msfg As AxwingridCAERPV1.Axwingrid, ByVal catStartRw As Integer, ByVal CatEndRw As Integer, ByVal ActionCol As Integer) As Boolean
        On Error GoTo ErrHandler
        Dim tmCol, TaxC, i As Integer
        Check_ITCColsFilledForAcceptRows = True
        tmCol = GetGSTColnum(msfg, msfg.TextMatrix(catStartRw, 14), "ITC", -1, -1)
        ' The range is inclusive. If catStartRw is greater than CatEndRw, the loop never runs and
        ' the result stays True.
        For i = catStartRw To CatEndRw
            If UCase(Trim(msfg.TextMatrix(i, ActionCol))) = "ACCEPT" Then
                If Trim(msfg.TextMatrix(i, tmCol)) = "" Then
                    Check_ITCColsFilledForAcceptRows = False
                    Exit Function
                End If
            End If
        Next
        Exit Function
ErrHandler:
        Check_ITCColsFilledForAcceptRows = False
        Call msglog(Err.Description & Space(10) & "Check_ITCColsFilledForAcceptRows", False, True)
    End Function
    ''' <summary>
    ''' Reverts a special input for column ColNo on a sibling row, found by replacing two characters
    ''' of headindex at empchangepos.
    ''' </summary>
    Sub Spcl_inputRemove(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal headindex As String, ByVal nextidx As Integer, ByVal empchangepos As Integer, ByVal ColNo As Integer)
        On Error GoTo ErrHandler
        Dim Retstr As String
        Dim nextidxstr As String
        Dim k As Integer
        Dim idxstr2 As String
        Dim cnt2 As Byte
        Dim actionstr As String
        nextidxstr = CStr(nextidx)
        If Len(Trim(nextidxstr)) < 2 Then nextidxstr = "0" & Trim(nextidxstr)
        ' Example: headindex "A01B", empchangepos 2, nextidx 3 gives "A" & "03" & "B" = "A03B".
        ' Only a single digit is zero-padded.
        idxstr2 = Mid(headindex, 1, empchangepos - 1) & nextidxstr & Mid(headindex, empchangepos + 2, Len(headindex))

        k = searchforindex(msfg1, idxstr2, 0, 0, False, 0, "")
        ' Nothing is changed unless searchforindex returns a row above 0.
        If k > 0 Then
            ' Wrapping both lists and ColNo in commas makes the match exact, so column 1 does not
            ' match inside "11". ColNo must appear in both column 11 and column 12.
            If InStr(1, "," & Trim(msfg1.TextMatrix(k, 11)) & ",", "," & ColNo & ",") > 0 And InStr(1, "," & Trim(msfg1.TextMatrix(k, 12)) & ",", "," & ColNo & ",") > 0 Then
                Retstr = checkfordatavalidity(Trim(msfg1.TextMatrix(k, 11)), Trim(msfg1.TextMatrix(k, 15)), ColNo)
                ' Strips "?" only from the fragment that checkfordatavalidity returns, not from
                ' all of column 15. The next line then drops this column's marker text from column
                ' 20.
                msfg1.TextMatrix(k, 15) = Replace(msfg1.TextMatrix(k, 15), Trim(Retstr), Replace(Trim(Retstr), "?", ""), 1, -1, CompareMethod.Text)
                msfg1.TextMatrix(k, 20) = Replace(msfg1.TextMatrix(k, 20), "±I±^" & ColNo & "|I^±I±", "", 1, -1, CompareMethod.Text)
                Call makeinputfinal(msfg1, k, ColNo, "Spcl_inputRemove")
                ' no_rwcl_chg is saved and set to 1 while Row and Col are moved to colour the
                ' cell, then restored. Its value after the call is therefore the same as before.
                cnt2 = no_rwcl_chg
                no_rwcl_chg = 1
                msfg1.Row = k
                msfg1.Col = ColNo
                msfg1.CellBackColor = System.Drawing.Color.White
                no_rwcl_chg = cnt2
            End If
        End If
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "Spcl_inputRemove", False, True)
    End Sub
    ''' <summary>
    ''' Maps mtype to a pipe-separated list of button captions. For a value not listed, CaptionName
    ''' keeps whatever the caller passed in.
    ''' </summary>
    Public Sub FindCaption(ByVal mtype As Integer, ByRef CaptionName As String)
        On Error GoTo ErrHandler
        Select Case mtype
            Case 8
                CaptionName = "Install Now|Install Later"
            Case 9
                CaptionName = "Update Now|Update Later |Cancel Update"
            Case 10 'How to share
                CaptionName = "How to share?|Cancel"
            Case 11 'mapping purpose
                CaptionName = "Verify mappings|Export to Excel|Cancel"
            Case 12 'Business profession
                CaptionName = "Business|Profession|Cancel"
            Case 13 'permission
                CaptionName = "How to set permission?|Cancel"
            Case 14
                CaptionName = "File|Cancel"
            Case 15 'Proceed Cancel
                CaptionName = "Proceed|Cancel"
            Case 16
                CaptionName = "Ok|How to share?"
            Case 17
                CaptionName = "Yes|No|Remind me later"
        End Select
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "FindCaption" & Space(10), False, True)
    End Sub

    ''' <summary>
    ''' True only when MouseRow and MouseCol both lie between the anchor (Row/Col) and the extent
    ''' (RowSel/ColSel), inclusive, whichever way the selection was dragged. Example: Row 5, RowSel
    ''' 2, MouseRow 3 takes the else branch, where 3 &lt;= 5 and 3 &gt;= 2.
    ''' </summary>
    Public Function CheckMouseWithinSelectedGrid(ByVal msfg1 As AxwingridCAERPV1.Axwingrid) As Boolean
        On Error GoTo ErrHandler
        Dim boolRow, boolCol As Boolean
        CheckMouseWithinSelectedGrid = False
        If msfg1.Row < msfg1.RowSel Then
            If msfg1.MouseRow >= msfg1.Row And msfg1.MouseRow <= msfg1.RowSel Then
                boolRow = True
            End If
        Else
            If msfg1.MouseRow <= msfg1.Row And msfg1.MouseRow >= msfg1.RowSel Then
                boolRow = True
            End If
        End If
        ' boolRow starts False, so the column test only runs when the row test passed.
        If boolRow Then
            If msfg1.Col < msfg1.ColSel Then
                If msfg1.MouseCol >= msfg1.Col And msfg1.MouseCol <= msfg1.ColSel Then
                    CheckMouseWithinSelectedGrid = True
                End If
            Else
                If msfg1.MouseCol <= msfg1.Col And msfg1.MouseCol >= msfg1.ColSel Then
                    CheckMouseWithinSelectedGrid = True
                End If
            End If
        End If
        Exit Function
ErrHandler:
        Call msglog(Err.Description & Space(10) & "CheckMouseWithinSelectedGrid" & Space(10), False, True)
    End Function

End Module
