' Restores grid cell values that were stored inside XML-style fragments, reads or rewrites a value
' between named tags, and handles grid focus and help for this form. putDeletedArgBack scans every
' row from a start row across a comma-separated list of columns. It relies on get_putXMLArgVal to
' read the DELETED, COL and VALUE parts of each <DELETE> fragment. Every routine logs its errors
' through msglog with its own name instead of raising them.
Option Strict Off
Option Explicit On
Partial Friend Class frmTB
	Inherits System.Windows.Forms.Form

    Private Sub putDeletedArgBack(ByRef msfGrd As AxwingridCAERPV1.Axwingrid, ByRef argCols As String, ByRef StrtRow As Integer)

        On Error GoTo ErrHandler
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim strval As Integer
        Dim argVal As String
        Dim argCol() As String
        Dim UpperBnd As Integer
        argCol = Split(argCols, ",")
        ' Split of an empty list still yields one element, so the bound is forced to -1 and no
        ' column is visited.
        If argCols = "" Then
            UpperBnd = -1
        Else
            UpperBnd = UBound(argCol)
        End If
        For i = StrtRow To msfGrd.Rows - 1
            For k = 0 To UpperBnd
                argVal = msfGrd.TextMatrix(i, argCol(k))
                ' The search ignores case, and j marks where the fragment starts.
                j = InStr(1, argVal, "<DELETE>", 1)
                If j > 0 Then
                    ' The DELETED text is converted to a Boolean, so only fragments marked true
                    ' are restored.
                    If get_putXMLArgVal("DELETED", argVal) Then
                        ' strval points just past the closing tag, so the length strval - j covers
                        ' the whole fragment; for a fragment at 5 whose closing tag starts at 40,
                        ' that gives 49 - 5 = 44 characters.
                        strval = InStr(j, argVal, "</DELETE>", 1) + Len("</DELETE>")
                        argVal = Mid(msfGrd.TextMatrix(i, argCol(k)), j, strval - j)
                        ' The fragment is removed from the cell before its VALUE is written into
                        ' the column named by COL.
                        msfGrd.TextMatrix(i, argCol(k)) = Replace(msfGrd.TextMatrix(i, argCol(k)), argVal, "", 1, -1, 1)
                        msfGrd.TextMatrix(i, Me.get_putXMLArgVal("COL", argVal)) = Me.get_putXMLArgVal("VALUE", argVal)
                    End If
                End If
            Next k
        Next i
        Erase argCol
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "putDeletedArgBack", False, True)

    End Sub

    Private Function get_putXMLArgVal(ByRef argument As String, ByRef argStr As String, Optional ByRef writeFlg As Boolean = False, Optional ByRef writeValue As String = "") As String
        'This function either gets value or writes value to a XML string passed
        'The XML must be in this formate <Node>value</Node>
        On Error GoTo ErrHandler
        Dim strt As Integer
        Dim endr As Integer
        ' strt lands just after the opening tag; for "<COL>3</COL>", strt = 1 + 5 = 6, endr = 7,
        ' and a read returns "3".
        strt = InStr(1, argStr, "<" & argument & ">", CompareMethod.Text) + Len("<" & argument & ">")
        endr = InStr(strt, argStr, "</" & argument & ">", CompareMethod.Text)
        If writeFlg = False Then
            get_putXMLArgVal = Mid(argStr, strt, endr - strt)
        Else
            ' A write keeps the text up to the opening tag and from the closing tag onward, so
            ' only the inner value changes.
            get_putXMLArgVal = Mid(argStr, 1, strt - 1) & writeValue & Mid(argStr, endr)
        End If
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "get_putXMLArgVal", False, True)
    End Function
	
    Private Sub MsfgClosingEntry_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MsfgClosingEntry.Enter
        On Error GoTo ErrHandler
        If lstAdjentry.Visible = True Or txtAdjentry.Visible = True Then
            ' While the adjustment list or textbox is shown, entering the grid replays its
            ' mouse-down handler with button 1 at 0,0.
            MsfgClosingEntry_MouseDownEvent(MsfgClosingEntry, New AxwingridCAERPV1.__wingrid_MouseDownEvent(1, 0, 0, 0))
        End If

        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "MsfgClosingEntry_GotFocus", False, True)
    End Sub

    Private Sub setFocusToGrid_basedOnFlag(ByRef bIdentifySheet As Byte)
        On Error GoTo ErrHandler
        ' The adjustment frame takes priority; otherwise 0, 1 and 2 select the trial balance, PL
        ' and BS grids, and any other value moves no focus.
        If fraAdjEntry.Visible = True Then
            MsfgClosingEntry.Focus()
        Else
            If bIdentifySheet = 0 Then
                MSFgTrialBal.Focus()
            ElseIf bIdentifySheet = 1 Then
                MsfgPL.Focus()
            ElseIf bIdentifySheet = 2 Then
                MsfgBS.Focus()
            End If
        End If
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "setFocusToGrid_basedOnFlag", False, True)
    End Sub

    Private Sub picTallyHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles picTallyHelp.Click
        Dim Index As Integer = picTallyHelp.GetIndex(eventSender)
        On Error GoTo ErrHandler
        ' Index 0 opens the Tally import help topic; any other index opens the network PC topic.
        If Index = 0 Then
            Call Show_help(Me, "", "", "", GetGlobalConstantValue("TBTallyimport_help", ""))
        Else
            Call Show_help(Me, "", "", "", GetGlobalConstantValue("TBNetworkPC_help", ""))
        End If

        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "picTallyHelp_Click", False, True)
    End Sub
End Class
