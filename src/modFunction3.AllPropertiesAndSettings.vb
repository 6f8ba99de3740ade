' Writes a layout description of a form to a spreadsheet, resolves a grid's base name from its
' control name, and reads stored application settings with a fallback. All_Properties walks a
' control tree recursively, writing one row per control (or one per shape inside a shape
' container) with its form name, name, parent path and screen-to-position ratios. The ByRef
' RowCounter is the only state shared across the recursion and is the next row to write.
Option Strict Off
Option Explicit On

Partial Module modFunction3

    ''' <summary>
    ''' RowCounter is advanced before each control, so callers pass the row just above the first one
    ''' to fill.
    ''' </summary>
    Public Sub All_Properties(ByRef xlSH As Object, ByRef RowCounter As Integer, ByVal container As Control, ByVal parent_path As String, ByVal form_name As String, ByVal FontSizeExportReq As Byte)
        On Error GoTo L1
        Dim oSha As Object
        For Each b As Control In container.Controls
            RowCounter = RowCounter + 1
            ' Controls whose names contain these words get no cells written but still use up a row
            ' and are still recursed into.
            If InStr(1, b.Name, "Timer") <= 0 And InStr(1, b.Name, "MenuStrip") <= 0 And InStr(1, b.Name, "Line") <= 0 And InStr(1, b.Name, "Msg") <= 0 Then
                ' From here on, a failing property or cell access moves to the next statement
                ' instead of jumping to L1, for the rest of the loop.
                On Error Resume Next
                If TypeName(b) = "ShapeContainer" Then
                    oSha = b
                    Dim i As Integer
                    ' Each shape takes its own row; the counter is not advanced after the last
                    ' shape because the outer loop does that. For example, three shapes starting
                    ' at row 10 fill rows 10 to 12.
                    For i = 0 To oSha.shapes.count - 1
                        xlSH.Cells._Default(RowCounter, 1).Value = form_name
                        xlSH.Cells._Default(RowCounter, 2).Value = oSha.shapes.item(i).Name
                        xlSH.Cells._Default(RowCounter, 3) = parent_path & "." & b.Name
                        xlSH.Cells._Default(RowCounter, 4).Value = My.Computer.Screen.Bounds.Width / oSha.shapes.item(i).Left
                        xlSH.Cells._Default(RowCounter, 5).Value = My.Computer.Screen.WorkingArea.Height / (oSha.shapes.item(i).Top - Conv_TwipsToPixelsY(25))
                        xlSH.Cells._Default(RowCounter, 6).Value = My.Computer.Screen.Bounds.Width / oSha.shapes.item(i).Width
                        xlSH.Cells._Default(RowCounter, 7).Value = My.Computer.Screen.WorkingArea.Height / oSha.shapes.item(i).Height
                        If i <> oSha.shapes.count - 1 Then
                            RowCounter = RowCounter + 1
                        End If
                    Next
                Else
                    xlSH.Cells._Default(RowCounter, 1).Value = form_name
                    xlSH.Cells._Default(RowCounter, 2).Value = b.Name
                    xlSH.Cells._Default(RowCounter, 3) = parent_path
                    ' Columns 4 to 7 hold screen width or working-area height divided by position
                    ' or size; a screen width of 1920 with Left 480 gives 4.
                    xlSH.Cells._Default(RowCounter, 4).Value = My.Computer.Screen.Bounds.Width / b.Left
                    xlSH.Cells._Default(RowCounter, 5).Value = My.Computer.Screen.WorkingArea.Height / (b.Top - Conv_TwipsToPixelsY(25))
                    xlSH.Cells._Default(RowCounter, 6).Value = My.Computer.Screen.Bounds.Width / b.Width
                    xlSH.Cells._Default(RowCounter, 7).Value = My.Computer.Screen.WorkingArea.Height / b.Height
                End If
                If FontSizeExportReq = 1 Then
                    ' Labels qualify only when AutoSize is off; progress bars, combo boxes and
                    ' toolbars never do.
                    If (InStr(1, b.Name, "Label") <> 0 AndAlso b.AutoSize = False) OrElse (InStr(1, b.Name, "Label") = 0 AndAlso InStr(1, b.Name, "ProgressBar") = 0 AndAlso InStr(1, b.Name, "ComboBox") = 0 AndAlso InStr(1, b.Name, "Toolbar") = 0) Then
                        ' The font-size ratio is 1 for a nonzero size, so column 7 becomes 9000 /
                        ' (1.07 × Height). A height of 30 gives about 280.4.
                        xlSH.Cells(RowCounter, 7).value = (My.Computer.Screen.WorkingArea.Height / b.Height) / (My.Computer.Screen.WorkingArea.Height / 9000 / Val(Val(b.Font.Size) / Val(b.Font.Size)) * 1.07)
                        xlSH.Cells(RowCounter, 8).value = b.Font.Size
                    End If
                End If
            End If
            ' The extended path means descendants show "parent.child" in column 3.
            If b.HasChildren = True Then
                All_Properties(xlSH, RowCounter, b, parent_path & "." & b.Name, form_name, FontSizeExportReq)
            End If
        Next
        Exit Sub
L1:
        MsgBoxvb6(Err.Description & Err.Number & "ModMainAll_Properties", MsgBoxStyle.OkOnly, Nothing)
    End Sub


    Public Function getGridname(ByVal msfg1 As AxwingridCAERPV1.Axwingrid) As String
        On Error GoTo ErrHand
        Dim keyvalue As String
        keyvalue = msfg1.Name
        ' "_grdItems_3" becomes "grdItems". If no second underscore exists, the negative Mid
        ' length raises an error and ErrHand returns the full name.
        If InStr(keyvalue, "_", CompareMethod.Text) = 1 Then
            keyvalue = Mid(keyvalue, 2)
            getGridname = Mid(keyvalue, 1, InStrRev(keyvalue, "_", , CompareMethod.Text) - 1)
        Else
            getGridname = keyvalue
        End If
        Exit Function
ErrHand:
        keyvalue = msfg1.Name
        modFunction.msglog(Err.Description & Space(TokenStatistics) & "getGridname", False, True)
        getGridname = keyvalue
    End Function

    Public Function Getsetting_Value(ByVal App_name As String, ByVal section_name As String, ByVal key_name As String, ByVal default_Value As String, Optional ByRef schema_error As String = "") As String
        Dim reading_value As String = ""
        Try
            ' A missing key and a stored empty string both read as "", so either way the default
            ' is returned.
            reading_value = GetSetting(App_name, section_name, key_name, "")
            If reading_value = "" Then
                reading_value = default_Value
            End If

        Catch ex As Exception
            ' The note is appended to the caller's ByRef schema_error. The function then returns
            ' "" rather than the default.
            schema_error = schema_error & Space(TokenStatistics) & "$%$ Proc: Getsetting_Value   Error :" & Err.Description & " $%$"
            modFunction.msglog(Err.Description & Space(TokenStatistics) & "Getsetting_Value", False, True)
        End Try
        Return reading_value
    End Function

End Module
