' Stand-in for FileListBox and DirListBox of Microsoft.VisualBasic.Compatibility.VB6 (VB6 upgrade
' library, not to be had here): list boxes showing the files / folders of Path.
Imports System.IO

Namespace Microsoft.VisualBasic.Compatibility.VB6

    ' The program writes Windows paths ("\"); the disk is reached with this machine's separator.
    Friend Module PathOnDisk
        Friend Function OnDisk(ByVal Path As String) As String
            Return Path.Replace("\"c, IO.Path.DirectorySeparatorChar)
        End Function

        Friend Function Trimmed(ByVal Path As String) As String
            ' No closing separator, except on a root ("\", "C:\").
            Dim t As String = Path.TrimEnd("\"c, "/"c)
            If (t = "" OrElse t.EndsWith(":")) AndAlso Path.Length > t.Length Then Return Path.Substring(0, t.Length + 1)
            Return t
        End Function
    End Module

    ''' <summary>The names of the files in Path that match Pattern ("*.bmp;*.jpg"), sorted.</summary>
    Public Class FileListBox
        Inherits ListBox
        Private folder As String = Directory.GetCurrentDirectory()
        Private filePattern As String = "*.*"

        Public Property Path As String
            Get
                Return folder
            End Get
            Set(ByVal value As String)
                folder = Trimmed(value)
                Refresh()
            End Set
        End Property

        Public Property Pattern As String
            Get
                Return filePattern
            End Get
            Set(ByVal value As String)
                filePattern = value
                Refresh()
            End Set
        End Property

        Public Overrides Sub Refresh()
            Dim names As New List(Of String)
            For Each p As String In filePattern.Split(";"c)
                For Each f As String In Directory.GetFiles(OnDisk(folder), p.Trim())
                    Dim name As String = IO.Path.GetFileName(f)
                    If Not names.Contains(name) Then names.Add(name)
                Next
            Next
            names.Sort(StringComparer.OrdinalIgnoreCase)
            Items.Clear()
            Items.AddRange(names.ToArray())
            MyBase.Refresh()
        End Sub
    End Class

    ''' <summary>The folder Path, the folders above it and those in it; a double-click opens one.
    ''' Change is raised when Path changes.</summary>
    Public Class DirListBox
        Inherits ListBox
        Private folder As String
        Public Event Change As EventHandler

        Public Sub New()
            Path = Directory.GetCurrentDirectory()
        End Sub

        Public Property Path As String
            Get
                Return folder
            End Get
            Set(ByVal value As String)
                Dim newPath As String = Trimmed(value)
                ' One folder a name, letter case ignored, as on Windows: a link that spells a
                ' sibling folder's name in another case (the build's case-alias links) is left out.
                Dim all As String() = Directory.GetDirectories(OnDisk(newPath))
                Dim isLink = Function(f As String) (File.GetAttributes(f) And FileAttributes.ReparsePoint) <> 0
                Dim subFolders As String() = all.Where(Function(f) Not (isLink(f) AndAlso all.Any(Function(o) Not isLink(o) AndAlso String.Equals(o, f, StringComparison.OrdinalIgnoreCase)))).ToArray()
                Items.Clear()
                Dim above As New List(Of String)
                Dim d As DirectoryInfo = New DirectoryInfo(OnDisk(newPath)).Parent
                While d IsNot Nothing
                    above.Insert(0, d.FullName)
                    d = d.Parent
                End While
                Items.AddRange(above.ToArray())
                Items.Add(newPath)
                Array.Sort(subFolders, StringComparer.OrdinalIgnoreCase)
                Items.AddRange(subFolders)
                Dim changed As Boolean = folder IsNot Nothing AndAlso folder <> newPath
                folder = newPath
                If changed Then RaiseEvent Change(Me, EventArgs.Empty)
            End Set
        End Property

        Protected Overrides Sub OnDoubleClick(ByVal e As EventArgs)
            MyBase.OnDoubleClick(e)
            If SelectedItem IsNot Nothing Then Path = CStr(SelectedItem)
        End Sub
    End Class

End Namespace
