' Helpers for grid screens and workbooks: copying one category's block of rows from a secondary
' grid into the main grid, mapping a value to a reconciliation type by pattern or list match,
' posting a SOAP request and reading one key from the reply, handling a locked linked window, and
' making a named sheet take over the "Sales" or "Exports" role. The members do not call each
' other. They share only module-level state such as islocked and frmmain, plus the grids or
' workbook passed in. Every member logs failures through msglog rather than raising them.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Imports System.Reflection
Imports System.Data.SqlClient
Imports System.Xml
Imports TelvaNix.ModFilter
Partial Module modFunction2
    ''' <summary>
    ''' Finds the first msfgtemp2 row whose column 8 equals SubwindowIndex. If its column 17 holds a
    ''' "+" key, it finds the first later row whose column 0 equals that key. From there it takes
    ''' the contiguous run whose column 0 still matches, whose column 14 equals CurCategory and
    ''' whose column 20 lacks the empty marker. Rows that fail before the run begins are skipped,
    ''' and the first failure after it ends the run. Example: rows 5–8 with row 5 in another
    ''' category and row 8 failing give StartI 6 and EndI 7.
    ''' </summary>
    Private Sub add_few_rows_to_main_grid(ByRef msfgtemp As AxwingridCAERPV1.Axwingrid, ByVal msfgtemp2 As AxwingridCAERPV1.Axwingrid, ByVal SubwindowIndex As String, ByVal CurCategory As String, ByRef maingrdcatendrow As Integer)
        On Error GoTo ErrHand
        Dim t As Integer
        Dim t1 As Integer
        Dim s As Integer
        Dim s2 As Integer
        Dim s3 As Integer
        Dim EndI As Integer
        Dim StartI As Integer
        StartI = -1
        EndI = -1
        If Not msfgtemp2 Is Nothing Then
            For s = 0 To msfgtemp2.Rows - 1
                If StrComp(Trim(msfgtemp2.TextMatrix(s, 8)), Trim(SubwindowIndex), CompareMethod.Text) = 0 Then
                    If InStr(1, msfgtemp2.TextMatrix(s, 17), "+", CompareMethod.Binary) > 0 Then
                        For s2 = s + 1 To msfgtemp2.Rows - 1
                            If StrComp(Trim(msfgtemp2.TextMatrix(s2, 0)), Trim(msfgtemp2.TextMatrix(s, 17)), CompareMethod.Text) = 0 Then
                                For s3 = s2 To msfgtemp2.Rows - 1
                                    If StrComp(Trim(msfgtemp2.TextMatrix(s3, 0)), Trim(msfgtemp2.TextMatrix(s, 17)), CompareMethod.Text) = 0 And StrComp(Trim(msfgtemp2.TextMatrix(s3, 14)), Trim(CurCategory), CompareMethod.Text) = 0 And InStr(1, Trim(msfgtemp2.TextMatrix(s3, 20)), "±A±EMPTY±A±", CompareMethod.Text) = 0 Then
                                        If StartI = -1 Then StartI = s3
                                        EndI = s3
                                    Else
                                        If StartI <> -1 Then Exit For
                                    End If
                                Next s3
                                ' Only the first row carrying the key is used as the scan start.
                                Exit For
                            End If
                        Next s2
                    End If
                    ' Only the first SubwindowIndex match is examined, even when it has no "+"
                    ' key.
                    Exit For
                End If
            Next s
            If StartI <> -1 And EndI <> -1 Then
                For t = StartI To EndI
                    ' maingrdcatendrow is ByRef and is advanced per row, so the caller gets the
                    ' new end of the category. An end row of 10 inserts the copies at 11, 12 and
                    ' so on.
                    maingrdcatendrow = maingrdcatendrow + 1
                    msfgtemp.AddItem("", maingrdcatendrow)
                    ' msfgtemp.Cols drives the copy, so msfgtemp2 needs at least that many
                    ' columns.
                    For t1 = 0 To msfgtemp.Cols - 1
                        msfgtemp.TextMatrix(maingrdcatendrow, t1) = msfgtemp2.TextMatrix(t, t1)
                    Next t1
                Next t
            End If

        End If


        Exit Sub
ErrHand:
        Call msglog(Err.Description & Space(10) & "add_few_rows_to_main_grid", False, True)
    End Sub
    ''' <summary>
    ''' Returns column 1 of the first ReconType row whose column 2 accepts rVal, or "" when no row
    ''' matches or the array is Nothing. With logic_id 1, column 2 is a comma list of Like patterns.
    ''' Otherwise it is a comma list of literal values, compared without regard to case.
    ''' </summary>
    Private Function GetReconTypeGivenVal(ByRef ReconType(,) As String, ByVal rVal As String, ByRef logic_id As Byte) As String
        GetReconTypeGivenVal = ""
        On Error GoTo ErrHand
        If Not ReconType Is Nothing Then
            Dim t As Integer, t1 As Integer
            Dim Arr() As String
            Dim AMax_t1 As Integer

            If logic_id = 1 Then
                For t = LBound(ReconType, 1) To UBound(ReconType, 1)
                    Arr = Split(ReconType(t, 2), ",")
                    ' Forcing the bound to -1 skips the loop, so an empty list cannot match
                    ' anything.
                    If ReconType(t, 2) = "" Then
                        AMax_t1 = -1
                    Else
                        AMax_t1 = UBound(Arr)
                    End If
                    For t1 = LBound(Arr) To AMax_t1
                        If rVal Like Arr(t1) Then
                            GetReconTypeGivenVal = ReconType(t, 1)
                            Exit Function
                        End If
                    Next t1
                Next t
            Else
                For t = LBound(ReconType, 1) To UBound(ReconType, 1)
                    ' Comma-wrapping both sides makes the match whole-item. For "A1,B2", the value
                    ' "B2" is found as ",B2,", but "B" is not found.
                    If InStr(1, "," & ReconType(t, 2) & ",", "," & rVal & ",", CompareMethod.Text) > 0 Then
                        GetReconTypeGivenVal = ReconType(t, 1)
                        Exit Function
                    End If
                Next t
            End If

        End If

        Exit Function
ErrHand:
        Call msglog(Err.Description & Space(10) & "GetReconTypeGivenVal", False, True)
    End Function
    ''' <summary>
    ''' Gets an HTTP object from IsServerXmlHttp. When that reports type 2, the call either gives up
    ''' with err_occured (when dotnet_methd_check is set) or falls back to a new XMLHTTP object. It
    ''' then returns the text of the RETURNVAL key, or of the ReturnValue key when one is given. Any
    ''' runtime error sets err_occured and returns "".
    ''' </summary>
    Public Function PostWebservice_2(ByVal AsmxUrl As String, ByVal SoapActionUrl As String, ByVal XmlBody As String, ByRef req_0res_1 As Byte, Optional ByRef id As Integer = 0, Optional ByVal ReturnValue As String = "", Optional ByRef err_occured As Boolean = False, Optional ByVal dotnet_methd_check As Boolean = False, Optional ByVal timeout As Integer = 10000) As String
        Dim xmlHttp As Object
        Dim xmlDoc As Object
        Dim ResponseText As String
        Dim HttpType As Byte
        PostWebservice_2 = ""
        On Error GoTo ErrHand
        xmlHttp = Nothing
        xmlDoc = New MSXML2.DOMDocumentClass
        HttpType = modFunction4.IsServerXmlHttp(xmlHttp, timeout, "")
        If HttpType = 2 And dotnet_methd_check Then
            err_occured = True
            Exit Function
        End If
        If HttpType = 2 Then
            xmlHttp = New MSXML2.XMLHTTPClass
        End If

        xmlDoc.async = False
        ' A malformed body is rejected before anything is sent. What is sent is the parsed
        ' document's serialised form.
        If Not xmlDoc.loadXML(XmlBody) Then
            err_occured = True
            Exit Function
        End If

        ' The False argument makes the request synchronous, so responseText is complete on the
        ' following line.
        xmlHttp.open("POST", AsmxUrl, False)
        xmlHttp.setRequestHeader("Content-Type", "text/xml; charset=utf-8")
        xmlHttp.setRequestHeader("SOAPAction", SoapActionUrl)
        xmlHttp.sEnd(xmlDoc.xml)
        ResponseText = xmlHttp.responseText

        If ReturnValue = "" Then
            PostWebservice_2 = modFunction4.GetXmlKeyVal(ResponseText, "RETURNVAL")
        Else
            PostWebservice_2 = modFunction4.GetXmlKeyVal(ResponseText, ReturnValue)
        End If

        xmlDoc = Nothing
        xmlHttp = Nothing

        Exit Function
ErrHand:
        err_occured = True
        Call msglog(Err.Description & Space(10) & "FrmEret_PostWebservice_2", False, True)
    End Function
    ''' <summary>
    ''' Returns True only when islocked is set and UnlockWithMsg fails. In that case it clears the
    ''' linked-window details and fires the toolbar 4 item found by "3CD", as if it had been
    ''' clicked.
    ''' </summary>
    Private Function LinkedWindowlockedFilesProcess() As Boolean
        On Error GoTo ErrHand
        LinkedWindowlockedFilesProcess = False
        If islocked Then
            If UnlockWithMsg(frmmain, 3, False, False) = False Then
                clearLinkedwindowDetails()
                frmmain.Toolbar4_ButtonClick(frmmain.Toolbar(4).Items(toolbar_index(frmmain.Toolbar(4), "3CD")), False)
                LinkedWindowlockedFilesProcess = True
            End If
        End If

        Exit Function
ErrHand:
        Call msglog(Err.Description & Space(10) & "LinkedWindowlockedFilesProcess", False, True)
    End Function
    ''' <summary>
    ''' The old Sales sheet is renamed to "&lt;&amp;Sales&amp;&gt;" before the new sheet takes
    ''' "Sales", because two sheets cannot share a name. Cell A1 moves to the new sheet, the old
    ''' sheet gets visibility 2 and the new one -1, and xlshSales is repointed for the caller.
    ''' </summary>
    Public Sub decide_SalesShBasedOnMonth(ByVal NewSales_SheetName As String, ByVal xlWB As Object, ByRef xlshSales As Object)
        On Error GoTo ErrHand

        Dim xlsheet As Object
        Dim SHDATA As String = ""
        Dim currentval As String
        Dim mth As Integer
        Dim CurShVisibelVar As Integer

        ' Alerts stay off during the renames and replaces, and are restored both at the end and in
        ' the error handler.
        Dim alerts As Boolean = xlWB.Application.DisplayAlerts
        If alerts Then xlWB.Application.DisplayAlerts = (False)

        For Each xlsheet In xlWB.Worksheets
            If UCase(Trim(xlsheet.Name)) = UCase(Trim(NewSales_SheetName)) Then
                xlshSales.Name = "<&Sales&>"
                xlsheet.Name = "Sales"
                SHDATA = xlsheet.codename
                xlsheet.Cells(1, 1) = xlshSales.Cells(1, 1).value
                xlshSales.Cells(1, 1) = ""
                CurShVisibelVar = 2 : SetXlSheetVisibility(xlshSales, CurShVisibelVar)
                CurShVisibelVar = -1 : SetXlSheetVisibility(xlsheet, CurShVisibelVar)
                xlshSales = xlWB.Worksheets("SALES")
                Exit For
            End If
        Next


        ' Excel rewrites formulas to follow a renamed sheet. Replacing "<&Sales&>" with "Sales" on
        ' the data sheets redirects them to the new sheet.
        For Each xlsheet In xlWB.Worksheets
            If InStr(1, xlsheet.codename, "SHDATA", CompareMethod.Text) = 1 Then
                If Trim(xlsheet.Cells(1, 1).value) <> "" Then
                    ' The visibility is remembered so a hidden sheet can be shown for editing and
                    ' then restored.
                    mth = xlsheet.Visible
                    If mth <> -1 Then CurShVisibelVar = -1 : SetXlSheetVisibility(xlsheet, CurShVisibelVar)

                    xlsheet.Cells.Replace(What:="<&Sales&>", Replacement:="Sales", LookAt:=CByte(2), SearchOrder:=CByte(1), MatchCase:=False, SearchFormat:=True, ReplaceFormat:=True)
                    currentval = Trim(xlsheet.Cells(1, 11).value)
                    If currentval <> "" Then
                        ' Strips two characters from each end of K1. An 11-character value whose
                        ' middle is SHSALES gives Mid from position 3 for length 7. K1 then takes
                        ' the new sheet's code name with the same "$#" wrapping, but only when a
                        ' swap set SHDATA.
                        currentval = Mid(Trim(xlsheet.Cells(1, 11).value), 3, Len(Trim(xlsheet.Cells(1, 11).value)) - 4)
                        If UCase(currentval) = "SHSALES" And SHDATA <> "" Then
                            xlsheet.Cells(1, 11) = "$#" & SHDATA & "$#"
                        End If
                    End If
                    SetXlSheetVisibility(xlsheet, mth)
                End If
            End If
        Next xlsheet

        xlWB.Application.DisplayAlerts = alerts

        Exit Sub
ErrHand:
        xlWB.Application.DisplayAlerts = alerts
        Call msglog(Err.Description & Space(10) & "decide_SalesShBasedOnMonth", False, True)
    End Sub
    ''' <summary>
    ''' Same swap as the Sales routine for the "EXPORTS" sheet, but it carries over both A1 and B1.
    ''' It does not touch dependent sheets, alerts or the caller's sheet reference. A workbook
    ''' without an "EXPORTS" sheet goes to the handler and is only logged.
    ''' </summary>
    Public Sub decide_ExportsShBasedOnMonth(ByVal NewExports_SheetName As String, ByVal xlWB As Object)
        On Error GoTo ErrHand

        Dim xlsheet As Object, xlshExports As Object

        xlshExports = xlWB.Worksheets("EXPORTS")
        For Each xlsheet In xlWB.Worksheets
            If UCase(Trim(xlsheet.Name)) = UCase(Trim(NewExports_SheetName)) Then
                xlshExports.Name = "<&Exports&>"
                xlsheet.Name = "Exports"
                xlsheet.Cells(1, 1) = xlshExports.Cells(1, 1).value
                xlsheet.Cells(1, 2) = xlshExports.Cells(1, 2).value
                xlshExports.Cells(1, 1) = ""
                xlshExports.Cells(1, 2) = ""
                SetXlSheetVisibility(xlshExports, 2)
                SetXlSheetVisibility(xlsheet, -1)
                Exit For
            End If
        Next

        Exit Sub
ErrHand:
        Call msglog(Err.Description & Space(10) & "decide_ExportsShBasedOnMonth", False, True)
    End Sub


End Module
