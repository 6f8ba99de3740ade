' Stand-in for WScript.Shell (Windows Script Host), which the program makes with
' CreateObject("WScript.Shell"): shortcuts, key strokes and special folders, done the way this
' system can. A shortcut is kept as a desktop-entry text file under the name the program gives.
Imports System.IO
Imports System.Runtime.InteropServices

Namespace OfficeHosts

    <ProgId("WScript.Shell")>
    Public Class WScriptShell

        ''' <summary>A shortcut at that path: the one stored there, or a new one to fill and Save.</summary>
        Public Function CreateShortcut(ByVal PathLink As String) As WshShortcut
            Return New WshShortcut(PathLink)
        End Function

        Public Sub SendKeys(ByVal Keys As String, Optional ByVal Wait As Boolean = False)
            If Wait Then
                System.Windows.Forms.SendKeys.SendWait(Keys)
            Else
                System.Windows.Forms.SendKeys.Send(Keys)
            End If
        End Sub

        ''' <summary>The folder of that name ("Desktop", "Programs", "Startup" …), "" if unknown.</summary>
        Public Function SpecialFolders(ByVal Name As String) As String
            Dim folder As Environment.SpecialFolder
            If [Enum].TryParse(Name, True, folder) Then Return Environment.GetFolderPath(folder)
            Return ""
        End Function
    End Class

    Public Class WshShortcut
        Private ReadOnly linkFile As String

        Public Property TargetPath As String = ""
        Public Property Arguments As String = ""
        Public Property Description As String = ""
        Public Property IconLocation As String = ""
        Public Property WorkingDirectory As String = ""

        Friend Sub New(ByVal pathLink As String)
            linkFile = If(Path.DirectorySeparatorChar = "/"c, pathLink.Replace("\"c, "/"c), pathLink)
            If Not File.Exists(linkFile) Then Exit Sub
            For Each line As String In File.ReadAllLines(linkFile)
                Dim eq As Integer = line.IndexOf("="c)
                If eq < 0 Then Continue For
                Dim value As String = line.Substring(eq + 1)
                Select Case line.Substring(0, eq)
                    Case "Exec"
                        Dim close As Integer = If(value.StartsWith(""""), value.IndexOf(""""c, 1), -1)
                        If close > 0 Then
                            TargetPath = value.Substring(1, close - 1)
                            Arguments = value.Substring(close + 1).Trim()
                        Else
                            TargetPath = value
                        End If
                    Case "Comment" : Description = value
                    Case "Icon" : IconLocation = value
                    Case "Path" : WorkingDirectory = value
                End Select
            Next
        End Sub

        Public Sub Save()
            File.WriteAllLines(linkFile, {
                "[Desktop Entry]",
                "Type=Application",
                "Name=" & Path.GetFileNameWithoutExtension(linkFile),
                "Comment=" & Description,
                "Exec=""" & TargetPath & """" & If(Arguments <> "", " " & Arguments, ""),
                "Path=" & WorkingDirectory,
                "Icon=" & IconLocation})
        End Sub
    End Class

End Namespace
