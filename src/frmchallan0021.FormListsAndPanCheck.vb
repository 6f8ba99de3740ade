Option Strict Off
Option Explicit On

' Members of the challan window that only its own pieces call.
Partial Friend Class frmchallan0021
    Inherits System.Windows.Forms.Form

    ' True while Resize is laying the window out, so the Resize events that raises return at once.
    Private resizing As Boolean

    ''' <summary>
    ''' Fills the lists of the window from the list items (listitems of the year database) that
    ''' name one of its controls in textname ("prefix_control"), for the current status: each
    ''' item is added once to that control's list.
    ''' </summary>
    Private Sub SetFormList(ByVal frm As Object)
        On Error GoTo ErrHandler
        Dim rs As New ADODB.Recordset, target, status As String
        rs.Open("select fieldname, textname, status from listitems", con, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
        Do While Not rs.EOF
            target = Trim("" & rs.Fields("textname").Value)
            status = "" & rs.Fields("status").Value
            If target <> "" And target <> "-" And ((CurStatus_Char <> "" And InStr(1, status, CurStatus_Char) > 0) Or (CurStatus_List_Char <> "" And InStr(1, status, CurStatus_List_Char) > 0)) Then
                SetFormList_new(frm, target, Trim("" & rs.Fields("fieldname").Value))
            End If
            rs.MoveNext()
        Loop
        rs.Close()
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "SetFormList", False, True)
        close_recordsetcommon(rs, 0, 0, True)
    End Sub

    ''' <summary>
    ''' Puts the values of the challan layout (dataforchallan) into the window: each row naming a
    ''' control in column 4 ("txtname" or an array element "_txtname_3") gets the result of its
    ''' formula in column 5.
    ''' </summary>
    Private Sub set_form_txt(ByVal frm As Object, ByVal msfg As AxwingridCAERPV1.Axwingrid)
        On Error GoTo ErrHandler
        Dim i As Integer, txt, Index As String, Ctrlfound As Boolean
        For i = 1 To msfg.Rows - 1
            txt = Trim(msfg.TextMatrix(i, 4))
            If txt <> "" Then
                Index = ""
                If Mid(txt, 1, 1) = "_" And InStrRev(txt, "_") > 1 Then
                    Index = Mid(txt, InStrRev(txt, "_") + 1)
                    txt = Mid(txt, 2, InStrRev(txt, "_") - 2)
                End If
                Ctrlfound = False
                set_form_txt_new(frm, msfg, txt, Index, Ctrlfound, i)
            End If
        Next
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "set_form_txt", False, True)
    End Sub

End Class

' A PAN check that other windows and modules also call unqualified.
Partial Module modTB

    ''' <summary>
    ''' True when pan (spaces ignored) is blank or a valid PAN: 5 letters, 4 digits and a letter,
    ''' with a fourth letter that names a kind of holder. Otherwise False, after message 996
    ''' unless AvoidMsg.
    ''' </summary>
    Public Function panvalid(ByVal pan As String, Optional ByVal AvoidMsg As Boolean = False) As Boolean
        On Error GoTo ErrHandler
        pan = UCase(Replace(Trim(pan), " ", ""))
        If pan = "" Then Return True
        If pan Like PAN_pattern AndAlso PANcharCheck(pan, False) = "" Then Return True
        If Not AvoidMsg Then MsgWelrezo("996", "", "", "")
        Return False
ErrHandler:
        msglog(Err.Description & Space(10) & "panvalid", False, True)
        Return False
    End Function

End Module
