' Turns the form into a centred message window with an upgrade notice whose wording depends on
' today's date, and provides a components accessor and a Tab key handler for the number entry box.
' show_msg sizes the form first, then lays out the frame and labels from those sizes, so that
' order must be kept.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class frmblankforms
    Inherits System.Windows.Forms.Form

    Sub show_msg()
        On Error GoTo PROC_ERR
        Me.Text = "Welrezo's messages"
        Me.Font = VB6.FontChangeName(Me.Font, "Arial")
        Me.Font = VB6.FontChangeSize(Me.Font, 10)
        Me.Height = 400
        Me.Width = 850
        ' The frame is sized from the form's Height and Width, so it must come after the form is
        ' resized to 850 by 400.
        FraUpgradeExcelVer.Height = Me.Height
        FraUpgradeExcelVer.Width = Me.Width
        FraUpgradeExcelVer.Visible = True
        FraUpgradeExcelVer.BringToFront()
        ' The labels are stacked in twips: label 0 sits 500 twips below the bottom of label 3, and
        ' labels 1 and 2 each sit 300 twips below the one before. At 96 DPI (15 twips per pixel),
        ' 500 twips is about 33 pixels.
        LblUpgrdExl_msg(0).Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(LblUpgrdExl_msg(3).Top) + VB6.PixelsToTwipsY(LblUpgrdExl_msg(3).Height) + 500)
        LblUpgrdExl_msg(1).Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(LblUpgrdExl_msg(0).Top) + VB6.PixelsToTwipsY(LblUpgrdExl_msg(0).Height) + 300)
        LblUpgrdExl_msg(2).Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(LblUpgrdExl_msg(1).Top) + VB6.PixelsToTwipsY(LblUpgrdExl_msg(1).Height) + 300)
        ' Centres label 3 horizontally by placing its left edge at half the frame width minus half
        ' its own width.
        LblUpgrdExl_msg(3).Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(FraUpgradeExcelVer.Width) / 2 - VB6.PixelsToTwipsX(LblUpgrdExl_msg(3).Width) / 2)
        ' On a 1920-pixel-wide primary screen, Left becomes 960 − 425 = 535 pixels. Top is
        ' computed the same way from the screen height.
        Me.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width) / 2 - VB6.PixelsToTwipsX(Me.Width) / 2)
        Me.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height) / 2 - VB6.PixelsToTwipsY(Me.Height) / 2)
        ' DateDiff must be strictly positive, so on the cutoff day itself the Else text, which
        ' still states the deadline, is shown.
        If DateDiff(DateInterval.Day, CDate("01-Mar-2022"), CDate(VB6.Format(Now(), "dd-MMM-yyyy"))) > 0 Then
            ' Chr(160) is a non-breaking space, which keeps the joined phrases together when the
            ' label wraps.
            LblUpgrdExl_msg(0).Text = "To ensure proper working of " & Chr(160) & "Excel export/import feature" & Chr(160) & "of the software, " & Chr(160) & "Microsoft Excel version has to be upgraded to Microsoft Excel 2010" & Chr(160) & "or" & Chr(160) & "above.  " & vbCrLf & vbCrLf & "Please note, this upgradation has to be done in all the PCs in which Excel import feature of the software is used and also in all PCs in which that Excel is opened.  " & vbCrLf & vbCrLf & "Above upgradation is required as, henceforth, all Excel macro files provided by Welrezo will be " & Chr(160) & "digitally signed" & Chr(160) & "using " & Chr(160) & "SHA-2 certificates" & Chr(160) & "as SHA-1 digital certificates are no longer available in view of security issues.  You may refer below links for more details:"
        Else
            LblUpgrdExl_msg(0).Text = "To ensure proper working of " & Chr(160) & "Excel export/import feature" & Chr(160) & "of the software, " & Chr(160) & "Microsoft Excel version has to be upgraded to Microsoft Excel 2010" & Chr(160) & "or" & Chr(160) & "above by " & Chr(160) & "01-Mar-2022.  " & vbCrLf & vbCrLf & "Please note, this upgradation has to be done in all the PCs in which Excel import feature of the software is used and also in all PCs in which that Excel is opened.  " & vbCrLf & vbCrLf & "Above upgradation is required as, henceforth, all Excel macro files provided by Welrezo will be " & Chr(160) & "digitally signed" & Chr(160) & "using " & Chr(160) & "SHA-2 certificates" & Chr(160) & "as SHA-1 digital certificates are no longer available in view of security issues.  You may refer below links for more details:"
        End If
        ' Exit Sub stops a successful run from falling into the error handler.
        Exit Sub
PROC_ERR:
        msglog(Err.Description & Space(10) & "show_msg", False, True)


    End Sub
    ''' <summary>
    ''' Returns the designer's component collection so other code can enumerate this form's
    ''' components.
    ''' </summary>
    Public Function FormComponents() As ComponentModel.ComponentCollection
        Return components.Components
    End Function

    Private Sub txtentermno_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles txtentermno.PreviewKeyDown
        Try
            ' Setting IsInputKey to False for Tab leaves Tab as a focus-moving key rather than
            ' passing it to the text box.
            If e.KeyData = Keys.Tab Then
                e.IsInputKey = False
                Dim keyValue As Integer = e.KeyData
                ' Removing the KeyPress handler before adding it again leaves exactly one
                ' subscription, however many times Tab is pressed.
                RemoveHandler txtentermno.KeyPress, AddressOf txtentermno_KeyPress
                AddHandler txtentermno.KeyPress, AddressOf txtentermno_KeyPress
                If keyValue = 0 Then e.IsInputKey = True

            End If
        Catch ex As Exception
            ' Errors are logged with the handler's name and are not rethrown.
            msglog(Err.Description & Space(10) & "txtentermno_PreviewKeyDown", False, True)

        End Try
    End Sub

End Class
