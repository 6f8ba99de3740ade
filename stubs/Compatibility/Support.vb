' Stand-in for the Support module, enums and FixedLengthString of Microsoft.VisualBasic.Compatibility.VB6
' (the VB6 upgrade library, not to be had here): only the members this program calls, worked out
' from its callers.
Imports System.Globalization
Imports System.Runtime.CompilerServices
Imports System.Text

Namespace Microsoft.VisualBasic.Compatibility.VB6

    Public Enum MouseButtonConstants
        LeftButton = 1
        RightButton = 2
    End Enum

    Public Enum ShiftConstants
        CtrlMask = 2
        AltMask = 4
    End Enum

    Public Enum KeyCodeConstants
        vbKeyF4 = 115
    End Enum

    ''' <summary>A VB6 "String * n": always n characters, padded with spaces or cut.</summary>
    Public Class FixedLengthString
        Private ReadOnly length As Integer
        Private text As String

        Public Sub New(ByVal MaxChars As Integer)
            length = MaxChars
            text = New String(ChrW(0), MaxChars)
        End Sub

        Public Sub New(ByVal MaxChars As Integer, ByVal InitialValue As String)
            Me.New(MaxChars)
            Value = InitialValue
        End Sub

        Public Property Value As String
            Get
                Return text
            End Get
            Set(ByVal v As String)
                If v Is Nothing Then v = ""
                text = If(v.Length >= length, v.Substring(0, length), v.PadRight(length))
            End Set
        End Property
    End Class

    Public Module Support
        Private dpi As SizeF

        ' Twips are 1/1440 inch; a pixel is 1/DPI inch of the screen (15 twips at 96 DPI).
        Private Function ScreenDpi() As SizeF
            If dpi.IsEmpty Then
                Using g As Graphics = Graphics.FromHwnd(IntPtr.Zero)
                    dpi = New SizeF(g.DpiX, g.DpiY)
                End Using
            End If
            Return dpi
        End Function

        Public Function TwipsPerPixelX() As Single
            Return 1440 / ScreenDpi().Width
        End Function

        Public Function TwipsPerPixelY() As Single
            Return 1440 / ScreenDpi().Height
        End Function

        Public Function TwipsToPixelsX(ByVal X As Double) As Double
            Return X / TwipsPerPixelX()
        End Function

        Public Function TwipsToPixelsY(ByVal Y As Double) As Double
            Return Y / TwipsPerPixelY()
        End Function

        Public Function PixelsToTwipsX(ByVal X As Double) As Double
            Return X * TwipsPerPixelX()
        End Function

        Public Function PixelsToTwipsY(ByVal Y As Double) As Double
            Return Y * TwipsPerPixelY()
        End Function

        ' A VB6 ScaleMode=User form: ScaleLeft/ScaleTop .. +ScaleWidth/ScaleHeight span the
        ' client area, whose size in pixels was OriginalWidth/HeightInPixels.
        Public Function FromPixelsUserX(ByVal X As Double, ByVal ScaleLeft As Double, ByVal ScaleWidth As Double, ByVal OriginalWidthInPixels As Integer) As Double
            Return ScaleLeft + X * ScaleWidth / OriginalWidthInPixels
        End Function

        Public Function FromPixelsUserY(ByVal Y As Double, ByVal ScaleTop As Double, ByVal ScaleHeight As Double, ByVal OriginalHeightInPixels As Integer) As Double
            Return ScaleTop + Y * ScaleHeight / OriginalHeightInPixels
        End Function

        Public Function FromPixelsUserWidth(ByVal Width As Double, ByVal ScaleWidth As Double, ByVal OriginalWidthInPixels As Integer) As Double
            Return Width * ScaleWidth / OriginalWidthInPixels
        End Function

        Public Function FromPixelsUserHeight(ByVal Height As Double, ByVal ScaleHeight As Double, ByVal OriginalHeightInPixels As Integer) As Double
            Return Height * ScaleHeight / OriginalHeightInPixels
        End Function

        Public Function ToPixelsUserX(ByVal X As Double, ByVal ScaleLeft As Double, ByVal ScaleWidth As Double, ByVal OriginalWidthInPixels As Integer) As Double
            Return (X - ScaleLeft) * OriginalWidthInPixels / ScaleWidth
        End Function

        Public Function ToPixelsUserY(ByVal Y As Double, ByVal ScaleTop As Double, ByVal ScaleHeight As Double, ByVal OriginalHeightInPixels As Integer) As Double
            Return (Y - ScaleTop) * OriginalHeightInPixels / ScaleHeight
        End Function

        Public Function ToPixelsUserWidth(ByVal Width As Double, ByVal ScaleWidth As Double, ByVal OriginalWidthInPixels As Integer) As Double
            Return Width * OriginalWidthInPixels / ScaleWidth
        End Function

        Public Function ToPixelsUserHeight(ByVal Height As Double, ByVal ScaleHeight As Double, ByVal OriginalHeightInPixels As Integer) As Double
            Return Height * OriginalHeightInPixels / ScaleHeight
        End Function

        Public Function FontChangeName(ByVal CurrentFont As Font, ByVal Name As String) As Font
            Return New Font(Name, CurrentFont.SizeInPoints, CurrentFont.Style, GraphicsUnit.Point, CurrentFont.GdiCharSet)
        End Function

        Public Function FontChangeSize(ByVal CurrentFont As Font, ByVal Size As Single) As Font
            Return New Font(CurrentFont.FontFamily, Size, CurrentFont.Style, GraphicsUnit.Point, CurrentFont.GdiCharSet)
        End Function

        Public Function FontChangeBold(ByVal CurrentFont As Font, ByVal Bold As Boolean) As Font
            Return FontChangeStyle(CurrentFont, FontStyle.Bold, Bold)
        End Function

        Public Function FontChangeItalic(ByVal CurrentFont As Font, ByVal Italic As Boolean) As Font
            Return FontChangeStyle(CurrentFont, FontStyle.Italic, Italic)
        End Function

        Public Function FontChangeUnderline(ByVal CurrentFont As Font, ByVal Underline As Boolean) As Font
            Return FontChangeStyle(CurrentFont, FontStyle.Underline, Underline)
        End Function

        Private Function FontChangeStyle(ByVal CurrentFont As Font, ByVal Style As FontStyle, ByVal Value As Boolean) As Font
            Return New Font(CurrentFont, If(Value, CurrentFont.Style Or Style, CurrentFont.Style And Not Style))
        End Function

        ' &H800000nn is Windows system colour nn (5 = window background); others are &HBBGGRR.
        Private ReadOnly systemColors As KnownColor() = {KnownColor.ScrollBar, KnownColor.Desktop, KnownColor.ActiveCaption,
            KnownColor.InactiveCaption, KnownColor.Menu, KnownColor.Window, KnownColor.WindowFrame, KnownColor.MenuText,
            KnownColor.WindowText, KnownColor.ActiveCaptionText, KnownColor.ActiveBorder, KnownColor.InactiveBorder,
            KnownColor.AppWorkspace, KnownColor.Highlight, KnownColor.HighlightText, KnownColor.Control, KnownColor.ControlDark,
            KnownColor.GrayText, KnownColor.ControlText, KnownColor.InactiveCaptionText, KnownColor.ControlLightLight,
            KnownColor.ControlDarkDark, KnownColor.ControlLight, KnownColor.InfoText, KnownColor.Info}

        Public Function TranslateColor(ByVal OleColor As Integer) As Color
            If OleColor < 0 Then Return Color.FromKnownColor(systemColors(OleColor And &HFF))
            Return ColorTranslator.FromOle(OleColor)
        End Function

        ' VB6 arrays are values: assigning one copies it.
        Public Function CopyArray(ByVal SourceArray As Array) As Array
            If SourceArray Is Nothing Then Return Nothing
            Return DirectCast(SourceArray.Clone(), Array)
        End Function

        Public Sub SetDefault(ByVal Button As Button, ByVal [Default] As Boolean)
            Dim f As Form = Button.FindForm()
            If f Is Nothing Then Return
            If [Default] Then
                f.AcceptButton = Button
            ElseIf f.AcceptButton Is Button Then
                f.AcceptButton = Nothing
            End If
        End Sub

        Public Sub SendKeys(ByVal Keys As String, Optional ByVal Wait As Boolean = False)
            If Wait Then
                System.Windows.Forms.SendKeys.SendWait(Keys)
            Else
                System.Windows.Forms.SendKeys.Send(Keys)
            End If
        End Sub

        ' VB6 ItemData: a number kept with each item of a list or combo box. The items themselves
        ' stay as they are (the callers compare and CStr them); the number rides on the item.
        Private ReadOnly itemDataOf As New ConditionalWeakTable(Of Control, ConditionalWeakTable(Of Object, StrongBox(Of Integer)))

        Private Function ItemsOf(ByVal List As Control) As IList
            If TypeOf List Is ComboBox Then Return DirectCast(List, ComboBox).Items
            Return DirectCast(List, ListBox).Items
        End Function

        Public Function GetItemData(ByVal List As Control, ByVal Index As Integer) As Integer
            Dim data As StrongBox(Of Integer) = Nothing
            If itemDataOf.GetOrCreateValue(List).TryGetValue(ItemsOf(List)(Index), data) Then Return data.Value
            Return 0
        End Function

        Public Sub SetItemData(ByVal List As Control, ByVal Index As Integer, ByVal ItemData As Integer)
            Dim table As ConditionalWeakTable(Of Object, StrongBox(Of Integer)) = itemDataOf.GetOrCreateValue(List)
            Dim item As Object = ItemsOf(List)(Index)
            table.Remove(item)
            table.Add(item, New StrongBox(Of Integer)(ItemData))
        End Sub

        ' Sets the text of item Index; Index = the item count adds a new item.
        Public Sub SetItemString(ByVal List As Control, ByVal Index As Integer, ByVal Item As String)
            Dim items As IList = ItemsOf(List)
            If Index = items.Count Then
                items.Add(Item)
            Else
                Dim data As Integer = GetItemData(List, Index)
                items(Index) = Item
                SetItemData(List, Index, data)
            End If
        End Sub

        ''' <summary>VB6 Format: the style's letters are VB6's (d, m, y, h, n, s, AM/PM; m after h is
        ''' minutes), digits as in .NET; a string that reads as a number or date is formatted as one.</summary>
        Public Function Format(ByVal Expression As Object, Optional ByVal Style As String = "") As String
            If Expression Is Nothing OrElse IsDBNull(Expression) Then Return ""
            If TypeOf Expression Is String Then
                Dim s As String = DirectCast(Expression, String)
                If Style = "" Then Return s
                If IsNumeric(s) Then
                    Expression = CDbl(s)
                ElseIf IsDate(s) Then
                    Expression = CDate(s)
                Else
                    Return s
                End If
            End If
            If Style = "" Then Return CStr(Expression)
            Dim dateStyle As String = DateStyleOf(Style)
            If dateStyle IsNot Nothing Then
                Dim d As Date = If(TypeOf Expression Is Date, CDate(Expression), Date.FromOADate(CDbl(Expression)))
                Return d.ToString(dateStyle, CultureInfo.CurrentCulture)
            End If
            Dim result As String = Strings.Format(Expression, Style)
            ' VB6 keeps a decimal point that ends the style ("0." gives "5."); .NET drops it.
            If Style.EndsWith(".") AndAlso Not result.EndsWith(".") Then result &= "."
            Return result
        End Function

        ' The .NET date format for a VB6 date style, or Nothing when Style has no date letter.
        Private Function DateStyleOf(ByVal Style As String) As String
            Dim lower As String = Style.ToLowerInvariant()
            Dim twelveHour As Boolean = lower.Contains("am/pm") OrElse lower.Contains("a/p") OrElse lower.Contains("ampm")
            Dim net As New StringBuilder()
            Dim isDate As Boolean = False
            Dim lastToken As Char = " "c
            Dim i As Integer = 0
            While i < lower.Length
                Dim c As Char = lower(i)
                Dim run As Integer = 1
                While i + run < lower.Length AndAlso lower(i + run) = c
                    run += 1
                End While
                If lower.Substring(i).StartsWith("am/pm") OrElse lower.Substring(i).StartsWith("ampm") Then
                    net.Append("tt")
                    i += If(lower(i + 2) = "/"c, 5, 4)
                    Continue While
                ElseIf lower.Substring(i).StartsWith("a/p") Then
                    net.Append("t")
                    i += 3
                    Continue While
                End If
                Select Case c
                    Case "d"c, "y"c, "s"c
                        net.Append(c, run)
                    Case "m"c
                        Dim nextToken As Char = NextLetter(lower, i + run)
                        If run <= 2 AndAlso (lastToken = "h"c OrElse nextToken = "s"c) Then
                            net.Append("m"c, run)
                        Else
                            net.Append("M"c, run)
                        End If
                    Case "n"c
                        net.Append("m"c, run)
                    Case "h"c
                        net.Append(If(twelveHour, "h"c, "H"c), run)
                    Case "/"c, ":"c, " "c, "-"c, ","c
                        net.Append(c, run)
                    Case "\"c
                        net.Append(Style, i, Math.Min(2, Style.Length - i))
                        run = Math.Min(2, Style.Length - i)
                    Case Else
                        For k As Integer = i To i + run - 1
                            net.Append("\"c).Append(Style(k))
                        Next
                End Select
                If "dmynhs".IndexOf(c) >= 0 Then
                    isDate = True
                    lastToken = c
                End If
                i += run
            End While
            If Not isDate Then Return Nothing
            If net.Length = 1 Then net.Insert(0, "%"c)
            Return net.ToString()
        End Function

        Private Function NextLetter(ByVal Style As String, ByVal From As Integer) As Char
            For k As Integer = From To Style.Length - 1
                If Char.IsLetter(Style(k)) Then Return Style(k)
            Next
            Return " "c
        End Function
    End Module

End Namespace
