' Loads the layout rows for the challan type shown in frmchallan0021 into the given grid, then
' passes the filled grid to AddmsfgformsToDictnry. The challan title picks one of three tables in
' conOthers: FbtChallan, WtaxChallan, or SelfChallan for any other title. Rows are re-sorted by
' slno and copied field by field into grid rows starting at 1. The online_challan flag selects a
' twelve-column layout that also carries slNo and the control fields.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Diagnostics.CodeAnalysis
Imports System
Imports System.Resources
Imports System.Runtime.InteropServices

Partial Module modFunction
    ''' <summary>
    ''' MSFGforms is filled in place; when online_challan is omitted it is False, giving the shorter
    ''' layout where sortcol lands in column 6.
    ''' </summary>
    Public Sub dataforchallan(ByVal MSFGforms As AxwingridCAERPV1.Axwingrid, ByRef AdvSelf As Integer, Optional ByRef online_challan As Boolean = False)
        On Error GoTo ErrHandler
        Dim rsForm As New ADODB.Recordset
        ' A client-side cursor is needed so that RecordCount returns the real row count used to
        ' size the grid, and so that the Sort property can be applied.
        rsForm.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        Dim existFlag As Boolean
        Dim ctr As Integer
        Dim tableName As String
        ' The title is trimmed and upper-cased before comparing, so " fbt self assessment tax
        ' challan " still selects FbtChallan.
        If UCase(Trim(frmchallan0021.Text)) = "FBT - ADVANCE - CHALLAN" Or UCase(Trim(frmchallan0021.Text)) = "FBT SELF ASSESSMENT TAX CHALLAN" Then
            tableName = "FbtChallan"
            rsForm.Open("select * from " & tableName & " order by r", conOthers, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CommandTypeEnum.adCmdText)
            existFlag = True
        ElseIf UCase(Trim(frmchallan0021.Text)) = "WEALTH TAX SELF ASSESSMENT TAX CHALLAN" Then
            rsForm.Open("select * from WtaxChallan order by r", conOthers, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CommandTypeEnum.adCmdText)
            existFlag = True
        Else
            rsForm.Open("select * from SelfChallan order by r", conOthers, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CommandTypeEnum.adCmdText)
            existFlag = True
        End If

        ' Sorting and MoveFirst run only when the table has rows, since MoveFirst on an empty
        ' recordset raises an error. The slno sort overrides the SQL "order by r", so the grid
        ' follows slno order.
        If rsForm.BOF = False And rsForm.EOF = False Then
            rsForm.Sort = "slno asc"
            rsForm.MoveFirst()
        End If


        ModFilter.cleargrid(MSFGforms)
        ' Row 0 is left for the header, so 5 records give Rows = 6 with data in rows 1 to 5. An
        ' empty table gives Rows = 1.
        MSFGforms.Rows = rsForm.RecordCount + 1    ' + 1 because Starts 1
        ctr = 1
        MSFGforms.Cols = rsForm.Fields.Count + 1

        If online_challan Then
            ' This overrides the field-based column count so that columns 1 to 11 exist. Column 6
            ' is never written in this layout.
            MSFGforms.Cols = 12
            Do While Not rsForm.EOF
                ' A Null field leaves its cell unwritten rather than storing an empty value.
                If Not IsDBNull(rsForm.Fields("label2d").Value) Then
                    MSFGforms.set_TextMatrix(ctr, 1, rsForm.Fields("label2d").Value)
                End If
                If Not IsDBNull(rsForm.Fields("formula2d").Value) Then
                    MSFGforms.set_TextMatrix(ctr, 2, rsForm.Fields("formula2d").Value)
                End If
                If Not IsDBNull(rsForm.Fields("replaceforzero").Value) Then
                    MSFGforms.set_TextMatrix(ctr, 3, rsForm.Fields("replaceforzero").Value)
                End If
                If Not IsDBNull(rsForm.Fields("textname").Value) Then
                    MSFGforms.set_TextMatrix(ctr, 4, rsForm.Fields("textname").Value)
                End If
                If Not IsDBNull(rsForm.Fields("textnameformula").Value) Then
                    MSFGforms.set_TextMatrix(ctr, 5, rsForm.Fields("textnameformula").Value)
                End If
                If Not IsDBNull(rsForm.Fields("slNo").Value) Then
                    ' In this layout slNo goes to column 7 and sortcol to column 8. Code reading
                    ' the grid must use the positions that match the flag.
                    MSFGforms.set_TextMatrix(ctr, 7, rsForm.Fields("slNo").Value)
                End If
                If Not IsDBNull(rsForm.Fields("sortcol").Value) Then
                    MSFGforms.set_TextMatrix(ctr, 8, rsForm.Fields("sortcol").Value)
                End If
                If Not IsDBNull(rsForm.Fields("ControlName").Value) Then
                    MSFGforms.set_TextMatrix(ctr, 9, rsForm.Fields("ControlName").Value)
                End If
                If Not IsDBNull(rsForm.Fields("controlType").Value) Then
                    MSFGforms.set_TextMatrix(ctr, 10, rsForm.Fields("controlType").Value)
                End If
                If Not IsDBNull(rsForm.Fields("ControlValue").Value) Then
                    MSFGforms.set_TextMatrix(ctr, 11, rsForm.Fields("ControlValue").Value)
                End If
                ctr = ctr + 1
                rsForm.MoveNext()
            Loop
        Else

            Do While Not rsForm.EOF
                If Not IsDBNull(rsForm.Fields("label2d").Value) Then
                    MSFGforms.set_TextMatrix(ctr, 1, rsForm.Fields("label2d").Value)
                End If
                If Not IsDBNull(rsForm.Fields("formula2d").Value) Then
                    MSFGforms.set_TextMatrix(ctr, 2, rsForm.Fields("formula2d").Value)
                End If
                If Not IsDBNull(rsForm.Fields("replaceforzero").Value) Then
                    MSFGforms.set_TextMatrix(ctr, 3, rsForm.Fields("replaceforzero").Value)
                End If
                If Not IsDBNull(rsForm.Fields("textname").Value) Then
                    MSFGforms.set_TextMatrix(ctr, 4, rsForm.Fields("textname").Value)
                End If
                If Not IsDBNull(rsForm.Fields("textnameformula").Value) Then
                    MSFGforms.set_TextMatrix(ctr, 5, rsForm.Fields("textnameformula").Value)
                End If
                If Not IsDBNull(rsForm.Fields("sortcol").Value) Then
                    MSFGforms.set_TextMatrix(ctr, 6, rsForm.Fields("sortcol").Value)
                End If
                ctr = ctr + 1
                rsForm.MoveNext()
            Loop
        End If

        rsForm.Close()
        ' This is reached only on the success path; an error jumps past it, so a failed load never
        ' hands the grid on.
        AddmsfgformsToDictnry(MSFGforms, "", -1)
        Exit Sub
ErrHandler:
        ' The routine name is appended to the error text for the log. close_recordsetcommon is
        ' then given the recordset in whatever state the error left it.
        msglog(Err.Description & " dataforchallan ", False, True)
        close_recordsetcommon(rsForm, 0, 0, True)
    End Sub


End Module
