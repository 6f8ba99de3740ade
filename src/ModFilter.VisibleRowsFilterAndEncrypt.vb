Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility

Partial Module ModFilter


    ''' <summary>
    ''' 21-Feb-2014
    ''' Multi Row Issue: and  Row And Column Freezing
    ''' </summary>
    ''' <param name="EndRow">EndRow</param>
    ''' <param name="StartRow">StartRow</param>
    ''' <param name="HideSrcRw">HideSrcRw</param>
    ''' <param name="msfgMain">msfgMain</param>
    ''' <param name="MsfgCondition">MsfgCondition</param>
    ''' <returns>Number of visible rows</returns>
    Public Function ApplyFilter_VisibleRws(ByVal EndRow As Integer, ByVal StartRow As Integer, ByVal HideSrcRw As Byte, ByVal msfgMain As AxwingridCAERPV1.Axwingrid, ByVal MsfgCondition As AxwingridCAERPV1.Axwingrid, Optional ByVal msfgtemp As AxwingridCAERPV1.Axwingrid = Nothing, Optional ByRef MsfgMsg As AxwingridCAERPV1.Axwingrid = Nothing, Optional ByRef show_msg As Boolean = False) As Integer
        On Error GoTo ErrHandler
        Dim r As Integer
        Dim ShwMsg As Byte
        If StartRow = EndRow Then
            If Not Flex_row_hasInput(msfgMain, EndRow, False) Then
                Exit Function
            End If
        End If

        ApplyFilter_VisibleRws = EndRow - StartRow + 1

        If MsfgMsg IsNot Nothing AndAlso MsfgMsg.Rows > 1 Then
            ShwMsg = 1
        End If
        For r = EndRow To StartRow Step -1
            If msfgMain.RowHeight(r) > 0 Then

                If ChkCondition_GST(msfgMain, MsfgCondition, r, StartRow, EndRow, HideSrcRw, msfgtemp, False) = 0 Then
                    ApplyFilter_VisibleRws = ApplyFilter_VisibleRws - 1
                End If
            Else
                ApplyFilter_VisibleRws = ApplyFilter_VisibleRws - 1
            End If
            If ShwMsg = 1 Then
                If ChkCondition_GST(msfgMain, MsfgMsg, r, 0, 0, 0, Nothing, True) = 1 Then
                    ShwMsg = 2
                End If
            End If
        Next
        If ShwMsg = 2 Then
            show_msg = True
        End If
        r = EndRow + 2

        If r <= msfgMain.Rows - 1 Then
            If Trim(msfgMain.TextMatrix(r, 22)) <> "" And Trim(msfgMain.TextMatrix(r, 22)) <> "-" Then
                modTB.showrowswhilefromulaprocess(msfgMain, r, r, False, False, False)
            End If
        End If
        msfgMain.Row = StartRow
        msfgMain.Col = 1
        If GST_Software = 1 Then
            msfgMain.TopRow = msfgMain.FixedRows
        Else
            msfgMain.TopRow = 0
        End If
        msfgMain.Focus()
        r = msfgMain.CellTop
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "ApplyFilter_VisibleRws", False, True)
    End Function

    Public Function Encrypt(ByVal str_Renamed As String, Optional ByRef ed As Integer = 0) As String
        Dim p As Char()
        Dim i As Integer
        Dim c As Char
        Dim ei As String = ""
        Dim x As Integer
        Encrypt = ""
        On Error GoTo error_Renamed
        If caniE Then Return str_Renamed

        sb.Remove(0, sb.Length)
        x = Len(str_Renamed)
        If x = 0 Then Return Encrypt

        sb.EnsureCapacity(x)
        p = str_Renamed.ToCharArray
        sb.EnsureCapacity(Len(str_Renamed))

        If ed = 1 Then
            For i = 0 To x - 1
                If edt.TryGetValue(p(i), c) Then
                    sb.Append(c)
                Else
                    sb.Append(p(i))
                End If
            Next
            Encrypt = sb.ToString
        Else
            For i = 0 To x - 1
                If edt2.TryGetValue(p(i), c) Then
                    sb.Append(c)
                Else
                    sb.Append(p(i))
                End If
            Next
            Encrypt = sb.ToString
        End If
        Exit Function
error_Renamed:
        SpecialErrorMsgLog(Err.Description, "Encrypt", "string:" & str_Renamed & " ed" & CStr(ed), Nothing, True, False, False, False, -1)
    End Function
    Public Function achpres(ByRef sou As String, ByRef ach As String, Optional ByRef revstr As Byte = 0) As Integer
        Dim i As Integer
        On Error GoTo ErrHandler
        For i = 1 To Len(ach)
            If revstr = 0 Then
                achpres = InStr(1, sou, Mid(ach, i, 1), CompareMethod.Binary)
            Else
                achpres = InStrRev(sou, Mid(ach, i, 1), , CompareMethod.Binary)
            End If
            If achpres > 0 Then
                Exit Function
            End If
        Next
        Exit Function
ErrHandler:
        msglog(Err.Description & " achpres ", False, True)
    End Function
End Module
