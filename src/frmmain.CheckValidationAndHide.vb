' Normalises the case and spacing of the edited grid cell at rowsel/colsel, using a validation
' code looked up from that row's columns 11 and 15, and hides the editing overlays on the grid.
' checkforValidation reads the shared selection, and for P codes it also rewrites txtinput. Both
' routines send any runtime error to msglog with their own name appended.
Option Strict Off
Option Explicit On
Partial Friend Class frmmain
	Inherits System.Windows.Forms.Form
	
	Sub checkforValidation()
		On Error GoTo ErrHandler
Dim validationtype As String
		
		
		' Only the first one or two characters of this code pick a rule below; a code with any
		' other first letter leaves the cell unchanged.
		validationtype = checkfordatavalidity(Trim(msfg1.get_TextMatrix(rowsel, 11)), Trim(msfg1.get_TextMatrix(rowsel, 15)), -1)
		
        ' A cell with a colon is treated as label and value: text up to the first colon is kept,
        ' one space is added, and only the part after the colon is transformed.
        If InStr(1, msfg1.get_TextMatrix(rowsel, colsel), ":") > 0 Then


            ' P codes pass the trimmed input box text through TextConvert and put the result back
            ' in the box, then capitalise the cell value.
            If Mid(Trim(validationtype), 1, 1) = "P" Then
                Dim convertedText As String = Trim(txtinput.Text)
                TextConvert(convertedText)
                txtinput.Text = convertedText
                ' The character right after the colon is trimmed and uppercased. For example,
                ' "Name:john" becomes "Name: John", but "Name: john" only gains an extra space,
                ' because the character after the colon is a space.
                msfg1.set_TextMatrix(rowsel, colsel, Mid(msfg1.get_TextMatrix(rowsel, colsel), 1, InStr(1, msfg1.get_TextMatrix(rowsel, colsel), ":")) & " " & UCase(Trim(Mid(msfg1.get_TextMatrix(rowsel, colsel), InStr(1, msfg1.get_TextMatrix(rowsel, colsel), ":") + 1, 1))) & Mid(msfg1.get_TextMatrix(rowsel, colsel), InStr(1, msfg1.get_TextMatrix(rowsel, colsel), ":") + 2))
            ElseIf (Mid(Trim(validationtype), 1, 1) = "A" AndAlso Mid(validationtype, 1, 2) <> "AE") OrElse Mid(Trim(validationtype), 1, 1) = "N" OrElse Mid(Trim(validationtype), 1, 1) = "M" OrElse Mid(Trim(validationtype), 1, 1) = "B" Then
                ' AU uppercases the whole value after the colon, while other A, N, M and B codes
                ' capitalise only its first character.
                If Mid(Trim(validationtype), 1, 2) = "AU" Then
                    msfg1.set_TextMatrix(rowsel, colsel, Mid(msfg1.get_TextMatrix(rowsel, colsel), 1, InStr(1, msfg1.get_TextMatrix(rowsel, colsel), ":")) & " " & UCase(Trim(Mid(msfg1.get_TextMatrix(rowsel, colsel), InStr(1, msfg1.get_TextMatrix(rowsel, colsel), ":") + 1))))
                Else
                    msfg1.set_TextMatrix(rowsel, colsel, Mid(msfg1.get_TextMatrix(rowsel, colsel), 1, InStr(1, msfg1.get_TextMatrix(rowsel, colsel), ":")) & " " & UCase(Trim((Mid(msfg1.get_TextMatrix(rowsel, colsel), InStr(1, msfg1.get_TextMatrix(rowsel, colsel), ":") + 1, 1)))) & Mid(msfg1.get_TextMatrix(rowsel, colsel), InStr(1, msfg1.get_TextMatrix(rowsel, colsel), ":") + 2))
                End If
            ElseIf Mid(Trim(validationtype), 1, 1) = "X" Then
                ' XR only trims the value and keeps its case; other X codes uppercase it.
                If Mid(Trim(validationtype), 1, 2) = "XR" Then
                    msfg1.set_TextMatrix(rowsel, colsel, Mid(msfg1.get_TextMatrix(rowsel, colsel), 1, InStr(1, msfg1.get_TextMatrix(rowsel, colsel), ":")) & " " & Trim(Mid(msfg1.get_TextMatrix(rowsel, colsel), InStr(1, msfg1.get_TextMatrix(rowsel, colsel), ":") + 1)))
                Else
                    msfg1.set_TextMatrix(rowsel, colsel, Mid(msfg1.get_TextMatrix(rowsel, colsel), 1, InStr(1, msfg1.get_TextMatrix(rowsel, colsel), ":")) & " " & UCase(Trim(Mid(msfg1.get_TextMatrix(rowsel, colsel), InStr(1, msfg1.get_TextMatrix(rowsel, colsel), ":") + 1))))
                End If
            End If
        ElseIf Mid(Trim(validationtype), 1, 1) = "P" Then
            Dim convertedText As String = Trim(txtinput.Text)
            TextConvert(convertedText)
            txtinput.Text = convertedText
            ' Without a colon, the same rules apply to the whole trimmed cell, so " abc" becomes
            ' "Abc".
            msfg1.set_TextMatrix(rowsel, colsel, UCase(Strings.Left(Trim(msfg1.get_TextMatrix(rowsel, colsel)), 1)) & Mid(Trim(msfg1.get_TextMatrix(rowsel, colsel)), 2))
        ElseIf (Mid(Trim(validationtype), 1, 1) = "A" AndAlso Mid(validationtype, 1, 2) <> "AE") OrElse Mid(Trim(validationtype), 1, 1) = "N" OrElse Mid(Trim(validationtype), 1, 1) = "M" OrElse Mid(Trim(validationtype), 1, 1) = "B" Then
            If Mid(Trim(validationtype), 1, 2) = "AU" Then
                msfg1.set_TextMatrix(rowsel, colsel, UCase(Trim(msfg1.get_TextMatrix(rowsel, colsel))))
            Else
                msfg1.set_TextMatrix(rowsel, colsel, UCase(Strings.Left(Trim(msfg1.get_TextMatrix(rowsel, colsel)), 1)) & Mid(Trim(msfg1.get_TextMatrix(rowsel, colsel)), 2))
            End If
        ElseIf Mid(Trim(validationtype), 1, 1) = "X" Then
            If Mid(Trim(validationtype), 1, 2) = "XR" Then
                msfg1.set_TextMatrix(rowsel, colsel, Trim(msfg1.get_TextMatrix(rowsel, colsel)))
            Else
                msfg1.set_TextMatrix(rowsel, colsel, UCase(Trim(msfg1.get_TextMatrix(rowsel, colsel))))
            End If
        End If
        ' Exit Sub keeps the normal path from falling into the error handler.
        Exit Sub
ErrHandler:
		 
msglog(Err.Description & Space(10) & "checkforValidation", False, True)
    End Sub

        ''' <summary>
        ''' Hides the input box, salary item list and tooltip picture and label together.
        ''' </summary>
        Sub makeinvisible()
		On Error GoTo merr
		txtinput.Visible = False
		lstsalaryitems.Visible = False
		pictooltip.Visible = False
		lbltooltip.Visible = False


		Exit Sub
merr: 
		 
msglog(Err.Description & Space(10) & "makeinvisible", False, True)
	End Sub
End Class
