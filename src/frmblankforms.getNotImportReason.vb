' Looks up the year's formula row for a target column and, if IsFormulaRowApplicable accepts its
' applicability text, passes back the row's default and description through the ByRef arguments
' and returns True; otherwise, or on error, it returns False.
Imports ADODB
Partial Class frmblankforms
    Inherits System.Windows.Forms.Form

    Private Function getNotImportReason(ByVal ItemName As String, ByRef Reason As String, ByRef defaultItem As String, ByVal Conditionstr As String) As Boolean
        On Error GoTo ErrHandler

        Dim tempstr As String
        getNotImportReason = False
        Dim rs As ADODB.Recordset
        Dim Formulatable As String
        Dim reason1 As String = ""
        rs = New ADODB.Recordset
        ' For example, an AssYear of "2016-2017" gives "16" & "17" = "1617", so the table becomes
        ' Formula_1617.
        tempstr = Mid(AssYear, 3, 2) & Mid(AssYear, 8, 2)
        ' Every year before 2016 shares the one Formula_1516B table.
        If ay_First_part >= 2016 Then Formulatable = "Formula_" & tempstr Else Formulatable = "Formula_1516B"
        ' Quotes in ItemName are doubled, but Conditionstr is appended exactly as the caller
        ' passed it.
        rs.Open("Select Default,Item_description,Year_applicable from " & Formulatable & " where target_col='" & Replace(ItemName, "'", "''") & "' and " & Conditionstr & "", impc)
        ' Only the first matching row is read.
        If Not rs.EOF Then
            If Not IsDBNull(rs.Fields(2).Value) Then reason1 = CStr(rs.Fields(2).Value)
            If IsFormulaRowApplicable(reason1) Then
                ' When a column is null, the matching ByRef argument keeps the caller's value.
                If Not IsDBNull(rs.Fields(0).Value) Then defaultItem = CStr(rs.Fields(0).Value)
                If Not IsDBNull(rs.Fields(1).Value) Then Reason = CStr(rs.Fields(1).Value)
                getNotImportReason = True
            End If
        End If
        close_recordsetcommon(rs)
        rs = Nothing
        Exit Function
ErrHandler:
        getNotImportReason = False
        msglog(Err.Description & Space(10) & "getNotImportReason", False, True)
        close_recordsetcommon(rs, 0, 0, False)
    End Function
End Class
