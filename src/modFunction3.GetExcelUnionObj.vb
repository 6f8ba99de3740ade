' Builds one Excel range over repeated calls: the first call sets unionobj to a row span or a
' single cell, and later calls merge more into it with Union, while isobjset records whether a
' range exists yet.
Partial Module modFunction3
    Public Sub GetExcelUnionObj(ByVal xlSH As Object, ByVal Rownum As Integer, ByRef unionobj As Object, ByRef isobjset As Boolean, Optional ByVal xlcol As Integer = -1, Optional ByVal selectuptocol As Integer = -1)
        On Error GoTo ErrHandler
        ' The caller must pass isobjset as False the first time, because Union needs an existing
        ' range.
        If isobjset = False Then
            If xlcol = -1 Then
                If selectuptocol = -1 Then
                    ' With no column limits, the span runs from column 1 to the column returned by
                    ' get_TextUsedRangeRowCol; for example, row 4 with a result of 6 gives A4:F4.
                    unionobj = xlSH.Range(xlSH.Cells(Rownum, 1), xlSH.Cells(Rownum, get_TextUsedRangeRowCol(xlSH, False, False, False, True)))
                Else
                    unionobj = xlSH.Range(xlSH.Cells(Rownum, 1), xlSH.Cells(Rownum, selectuptocol))
                End If
            Else
                ' Any xlcol other than -1 takes precedence over selectuptocol and selects one
                ' cell.
                unionobj = xlSH.Cells(Rownum, xlcol)
            End If
            isobjset = True
        Else
            ' Union is an Application method, so it is reached through the sheet's parent
            ' workbook.
            Dim xlOLEObj As Object = xlSH.Parent.Application
            If xlcol = -1 Then
                If selectuptocol = -1 Then
                    unionobj = xlOLEObj.Union(unionobj, xlSH.Range(xlSH.Cells(Rownum, 1), xlSH.Cells(Rownum, get_TextUsedRangeRowCol(xlSH, False, False, False, True))))
                Else
                    unionobj = xlOLEObj.Union(unionobj, xlSH.Range(xlSH.Cells(Rownum, 1), xlSH.Cells(Rownum, selectuptocol)))
                End If
            Else
                unionobj = xlOLEObj.Union(unionobj, xlSH.Cells(Rownum, xlcol))
            End If
        End If
        Exit Sub
ErrHandler:
        ' Errors are only logged, so unionobj and isobjset keep whatever values they had reached.
        msglog(Err.Description & Space(TokenStatistics) & "GetExcelUnionObj", False, True)
    End Sub
End Module
