' Writes flagged rows of the GST source grid on MDIItax into an error grid, and checks source rows
' for blank key cells and for duplicate rows. Key columns are passed as strings holding column
' numbers. Each method logs any runtime error through MsgLog with its own name and then returns.
Option Strict Off
Option Explicit On

Partial Friend Class frmfbt
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Error-grid layout: column 0 holds source column 0 and column 1 holds source column 14. Key
    ''' values start at column 2. An Origin column follows when GetGSTColnum returns something other
    ''' than -1, and the description comes last. A PkArr_Ubound of -2 means UBound(PkArr) is the
    ''' last key index.
    ''' </summary>
    Public Sub AddRowsToErrGrid(ByVal SrcRow As Integer, ByRef PkArr() As String, ByVal Origin As String, ByVal ErrDesc As String, ByRef msfg_err As AxwingridCAERPV1.Axwingrid, ByVal StartRow_cat As Integer, ByVal PkArr_Ubound As Integer, Optional ByVal AvoidIfAlreadyAdded As Boolean = False)
        On Error GoTo ErrHand
        Dim RowStr, NewRowStr As String
        Dim InsRow, j, Col_GSTOrigin, ColCount As Integer
        Dim AddRowInErrGrid As Boolean
        RowStr = MDIItax.MSFG_GSTOrg.TextMatrix(SrcRow, 0)
        Col_GSTOrigin = GetGSTColnum(MDIItax.MSFG_GSTOrg, MDIItax.MSFG_GSTOrg.TextMatrix(SrcRow, 14), "Origin", StartRow_cat, -1)
        ' When repeats are to be avoided, the call ends without adding anything if an existing row
        ' matches column 0 and the value in any one key column.
        If AvoidIfAlreadyAdded And (msfg_err.Rows > 0) Then
            For InsRow = msfg_err.Rows - 1 To 0 Step -1
                For j = LBound(PkArr) To IIf(PkArr_Ubound <> -2, PkArr_Ubound, UBound(PkArr))
                    If Trim(msfg_err.TextMatrix(InsRow, 0)) = RowStr And Trim(msfg_err.TextMatrix(InsRow, j + 2)) = Trim(MDIItax.MSFG_GSTOrg.TextMatrix(SrcRow, CInt(PkArr(j)))) Then
                        Exit Sub
                    End If
                Next
            Next
        End If
        AddRowInErrGrid = True
        ' The header row is skipped when the error grid's last row already holds this column-14
        ' value. An empty grid always gets a header.
        For InsRow = 0 To msfg_err.Rows - 1
            If msfg_err.TextMatrix(msfg_err.Rows - 1, 1) = MDIItax.MSFG_GSTOrg.TextMatrix(SrcRow, 14) Then
                AddRowInErrGrid = False : Exit For
            End If
        Next

        InsRow = 0
        If AddRowInErrGrid Then
            ' With keys at indices 0..2, columns 0-1, keys 2-4 and Description 5 need 6 columns
            ' (2+4). Adding Origin at column 5 pushes Description to 6, so 7 columns are needed
            ' (2+5).
            If Col_GSTOrigin = -1 Then
                ColCount = IIf(PkArr_Ubound <> -2, PkArr_Ubound, UBound(PkArr)) + 4
            Else
                ColCount = IIf(PkArr_Ubound <> -2, PkArr_Ubound, UBound(PkArr)) + 5
            End If
            If msfg_err.Cols < ColCount Then msfg_err.Cols = ColCount

            ' Header captions come from the row above StartRow_cat. j ends at the last key column,
            ' so the labels follow it.
            msfg_err.AddItem("") : msfg_err.TextMatrix(msfg_err.Rows - 1, 0) = RowStr : msfg_err.TextMatrix(msfg_err.Rows - 1, 1) = MDIItax.MSFG_GSTOrg.TextMatrix(SrcRow, 14)
            For InsRow = LBound(PkArr) To IIf(PkArr_Ubound <> -2, PkArr_Ubound, UBound(PkArr))
                msfg_err.TextMatrix(msfg_err.Rows - 1, InsRow + 2) = MDIItax.MSFG_GSTOrg.TextMatrix(StartRow_cat - 1, CInt(PkArr(InsRow)))
                j = InsRow + 2
            Next
            If Col_GSTOrigin = -1 Then
                msfg_err.TextMatrix(msfg_err.Rows - 1, j + 1) = "Description"
            Else
                msfg_err.TextMatrix(msfg_err.Rows - 1, j + 1) = "Origin"
                msfg_err.TextMatrix(msfg_err.Rows - 1, j + 2) = "Description"
            End If
        End If
        InsRow = 0
        ' The data row uses the same layout, filled from SrcRow with Origin and ErrDesc.
        msfg_err.AddItem("") : msfg_err.TextMatrix(msfg_err.Rows - 1, 0) = RowStr : msfg_err.TextMatrix(msfg_err.Rows - 1, 1) = MDIItax.MSFG_GSTOrg.TextMatrix(SrcRow, 14)
        For InsRow = LBound(PkArr) To IIf(PkArr_Ubound <> -2, PkArr_Ubound, UBound(PkArr))
            msfg_err.TextMatrix(msfg_err.Rows - 1, InsRow + 2) = MDIItax.MSFG_GSTOrg.TextMatrix(SrcRow, CInt(PkArr(InsRow)))
            j = InsRow + 2
        Next
        If Col_GSTOrigin = -1 Then
            msfg_err.TextMatrix(msfg_err.Rows - 1, j + 1) = ErrDesc
        Else
            msfg_err.TextMatrix(msfg_err.Rows - 1, j + 1) = Origin
            msfg_err.TextMatrix(msfg_err.Rows - 1, j + 2) = ErrDesc
        End If
        Exit Sub
ErrHand:
        MsgLog(Err.Description & Space(10) & "AddRowsToErrGrid", False, True)
    End Sub

    ''' <summary>
    ''' An entry containing "!" marks a formula column; the "!" is stripped to get its number. With
    ''' AllCols False, the result is True only if every non-formula key cell in SrcRow is non-blank.
    ''' With AllCols True, it is True once any key cell is non-blank or any entry is a formula.
    ''' </summary>
    Public Function CheckPKColNotEmpty(ByRef PkArr() As String, ByVal SrcRow As Integer, ByVal msfg1 As AxwingridCAERPV1.Axwingrid, Optional ByVal AllCols As Boolean = False) As Boolean
        On Error GoTo ErrHand
        Dim ColNo, j As Integer
        Dim VarInPKArr As Short
        Dim fncetpk, flgFormulaExists As Boolean
        If Not AllCols Then
            CheckPKColNotEmpty = True
            For j = LBound(PkArr) To UBound(PkArr)
                flgFormulaExists = False
                If InStr(1, PkArr(j), "!") > 0 Then
                    VarInPKArr = CShort(Replace(PkArr(j), "!", ""))
                    flgFormulaExists = True
                Else
                    VarInPKArr = CShort(PkArr(j))
                End If
                If Not flgFormulaExists Then
                    If Trim(msfg1.TextMatrix(SrcRow, VarInPKArr)) = "" Then
                        Return False
                    End If
                End If
            Next
        Else
            CheckPKColNotEmpty = False
            For j = LBound(PkArr) To UBound(PkArr)
                flgFormulaExists = False
                If InStr(1, PkArr(j), "!") > 0 Then
                    VarInPKArr = CShort(Replace(PkArr(j), "!", ""))
                    flgFormulaExists = True
                Else
                    VarInPKArr = CShort(PkArr(j))
                End If
                If Trim(msfg1.TextMatrix(SrcRow, VarInPKArr)) <> "" Or flgFormulaExists Then
                    Return True
                End If
            Next
        End If
        Exit Function
ErrHand:
        ' A non-numeric entry fails CShort and lands here. The function then returns the value it
        ' already held: True in the first branch, False in the second.
        MsgLog(Err.Description & Space(10) & "CheckPKColNotEmpty", False, True)
    End Function
    ''' <summary>
    ''' Colstr lists column numbers separated by commas. Rows after SrcRow through EndRow are
    ''' compared with SrcRow on those columns, trimmed and case-insensitive. The scan stops at the
    ''' first row that differs. For example, with SrcRow 5, if rows 6 and 7 match and row 8 differs,
    ''' DupRw is "6,7" and the result is True; if row 6 differs, the result is False.
    ''' </summary>
    Public Function CheckDuplicateRowFound(ByVal Colstr As String, ByVal SrcRow As Integer, ByVal StartRow As Integer, ByRef DupRw As String, ByVal EndRow As Integer, ByVal msfgSrc As AxwingridCAERPV1.Axwingrid) As Boolean
        On Error GoTo ErrHand
        'Purpose : To check the row(s)(Dupikcated) against the Source Row Passed
        Dim i, ColRw As Integer
        Dim strcolarry() As String
        Dim UbndColStr As Integer
        DupRw = ""
        strcolarry = Split(Colstr, ",")
        ' Splitting an empty string still yields one element, so the bound is forced to -1. The
        ' column loop is then skipped and every row counts as a match.
        If Colstr = "" Then
            UbndColStr = -1
        Else
            UbndColStr = UBound(strcolarry)
        End If
        For i = SrcRow + 1 To EndRow 'loop for rows
            CheckDuplicateRowFound = True
            For ColRw = LBound(strcolarry) To UbndColStr 'loop for columns
                If StrComp(Trim(msfgSrc.TextMatrix(i, strcolarry(ColRw))), Trim(msfgSrc.TextMatrix(SrcRow, strcolarry(ColRw))), CompareMethod.Text) <> 0 Then
                    If DupRw = "" Then
                        CheckDuplicateRowFound = False
                    End If
                    ' Each match is appended with a leading comma, which is removed here.
                    If Mid(DupRw, 1, 1) = "," Then DupRw = Mid(DupRw, 2)
                    Erase strcolarry
                    Exit Function
                End If
            Next
            If CheckDuplicateRowFound Then
                DupRw = DupRw & "," & i
            Else
                Exit For
            End If
        Next i
        ' This is reached when all rows through EndRow matched. If EndRow is not past SrcRow, no
        ' row is scanned and the result stays False.
        If Mid(DupRw, 1, 1) = "," Then DupRw = Mid(DupRw, 2)
        Erase strcolarry
        Exit Function
ErrHand:
        MsgLog(Err.Description & Space(10) & "CheckDuplicateRowFound", False, True)

    End Function
End Class
