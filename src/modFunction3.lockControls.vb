' Locks or unlocks the input controls of a form or container, recursing into every child that has
' children of its own. Text boxes toggle ReadOnly. Combo, check and radio boxes are disabled and
' tagged with a marker property, so unlocking re-enables only the ones this routine disabled.
Imports Microsoft.VisualBasic.PowerPacks
Imports AxwingridCAERPV1

Partial Module modFunction3
    Public Sub lockControls(ByRef mine As Object, ByRef lk As Boolean)
        On Error GoTo ErrHandler
        Dim x As Integer
        Dim ctl As Control
        For x = 0 To mine.Controls.Count - 1
            ' These display and container types are left unchanged, but the recursion below still
            ' visits their children.
            If TypeOf mine.controls(x) Is Button Or TypeOf mine.controls(x) Is Label Or TypeOf mine.controls(x) Is GroupBox Or TypeOf mine.controls(x) Is ToolStripMenuItem Or TypeOf mine.controls(x) Is ToolStrip Or TypeOf mine.controls(x) Is ProgressBar Or TypeOf mine.controls(x) Is TabControl Or TypeOf mine.controls(x) Is Shape Or TypeOf mine.controls(x) Is LineShape Or TypeOf mine.controls(x) Is Axwingrid Or TypeOf mine.controls(x) Is Panel Then
            ElseIf InStr(1, mine.controls(x).Name, "Toolbar") = 0 Then
                If TypeOf mine.controls(x) Is TextBox Then
                    mine.controls(x).readonly = lk
                ElseIf TypeOf mine.controls(x) Is ComboBox Then
                    If lk = False Then
                        ' MaxLength 1000 is the marker set when locking, so combo boxes disabled
                        ' elsewhere stay disabled.
                        If mine.controls(x).maxlength = 1000 Then
                            mine.controls(x).enabled = Not lk
                            mine.controls(x).maxlength = 0
                        End If
                    Else
                        ' Only enabled combo boxes are disabled and marked, so one that was
                        ' already disabled is not re-enabled later.
                        If mine.controls(x).enabled = True Then
                            mine.controls(x).enabled = Not lk
                            mine.controls(x).maxlength = 1000
                        End If
                    End If
                ElseIf TypeOf mine.controls(x) Is CheckBox Or TypeOf mine.controls(x) Is RadioButton Then
                    If lk = False Then
                        ' TopLeft alignment is the same marker for check and radio buttons, and
                        ' unlocking resets it to MiddleCenter.
                        If mine.controls(x).ImageAlign = ContentAlignment.TopLeft Then
                            mine.controls(x).Enabled = Not lk
                            mine.controls(x).ImageAlign = ContentAlignment.MiddleCenter
                        End If
                    Else
                        If mine.controls(x).Enabled = True Then
                            mine.controls(x).Enabled = Not lk
                            mine.controls(x).ImageAlign = ContentAlignment.TopLeft
                        End If
                    End If
                End If
            End If
            ctl = mine.controls(x)
            If ctl.HasChildren = True Then
                ' Passing the same flag locks nested panels, group boxes and tab pages.
                lockControls(ctl, lk)
            End If
        Next
        Exit Sub
ErrHandler:
        ' An error ends the walk of this container only, and the caller one level up continues
        ' with its next control.
        msglog(Err.Description & Space(TokenStatistics) & "lockControls", False, True)
    End Sub
End Module
