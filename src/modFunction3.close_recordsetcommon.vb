' Releases an ADO recordset: optionally cancels a pending edit, closes it if open, optionally
' clears the caller's variable, and logs errors instead of raising them.
Option Strict Off
Option Explicit On

Imports ADODB
Partial Module modFunction3

	Public Sub close_recordsetcommon(ByRef rs As ADODB.Recordset, Optional ByVal updatepending As Byte = 0, Optional ByVal avoidclose As Byte = 0, Optional ByVal SetNothing As Boolean = False)
        'this function close the command generated recordset
        On Error GoTo ErrStep
        If Not rs Is Nothing Then
            ' The pending edit is discarded before Close.
            If updatepending = 1 Then rs.CancelUpdate()
            If avoidclose = 0 Then
                ' State 1 means open; Close is skipped on an already closed recordset.
                If rs.State = 1 Then rs.Close()
            End If
            ' Because rs is ByRef, this clears the caller's variable.
            If SetNothing = True Then rs = Nothing
        End If
        Exit Sub
ErrStep: 
        modFunction.msglog(Err.Description & Space(TokenStatistics) & "close_recordsetcommon", False, True)
    End Sub
End Module
