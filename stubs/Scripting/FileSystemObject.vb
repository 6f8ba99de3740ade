' Stand-in for the Scripting runtime (scrrun.dll: FileSystemObject, Folder, File, Drive,
' TextStream), which Windows alone has. It works on System.IO. The program writes Windows paths
' ("C:\x", "curdir1 & "\Icons""); on Linux every path it hands in is mapped by PathMap.Native.
' Errors are raised with the numbers the Scripting runtime gives (53, 58, 68, 70, 76), because
' callers test Err.Number.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Text.RegularExpressions

Namespace Scripting

    Public Enum SpecialFolderConst
        WindowsFolder = 0
        SystemFolder = 1
        TemporaryFolder = 2
    End Enum

    Public Enum DriveTypeConst
        UnknownType = 0
        Removable = 1
        Fixed = 2
        Remote = 3
        CDRom = 4
        RamDisk = 5
    End Enum

    Public Enum FileAttribute
        Normal = 0
        [ReadOnly] = 1
        Hidden = 2
        System = 4
        Directory = 16
        Archive = 32
    End Enum

    Public Enum IOMode
        ForReading = 1
        ForWriting = 2
        ForAppending = 8
    End Enum

    Public Interface IFileSystem3
        Sub DeleteFolder(ByVal FolderSpec As String, Optional ByVal Force As Boolean = False)
    End Interface

    Public Interface IFolder
        ReadOnly Property Size As Double
    End Interface

    ''' <summary>What Folder.Files, Folder.SubFolders and Drives give: For Each and Count.</summary>
    Public Interface IFolderCollection
        Inherits IEnumerable
        ReadOnly Property Count As Integer
    End Interface

    Friend Class ItemList
        Implements IFolderCollection
        Private ReadOnly items As New List(Of Object)
        Friend Sub New(ByVal list As IEnumerable(Of Object))
            items.AddRange(list)
        End Sub
        Public ReadOnly Property Count As Integer Implements IFolderCollection.Count
            Get
                Return items.Count
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return items.GetEnumerator()
        End Function
    End Class

    Friend Module PathMap
        Private ReadOnly OnWindows As Boolean = Path.DirectorySeparatorChar = "\"c

        ''' <summary>
        ''' The program's path as this system names it: on Linux "\" becomes "/", separators in a
        ''' row are one, as Windows takes them (the drive "/" and "\welrezo_backup" make
        ''' "/\welrezo_backup", which Mono would take for a network path), and a part that matches
        ''' a name on disk only when letter case is ignored takes that name.
        ''' </summary>
        Friend Function Native(ByVal p As String) As String
            If p Is Nothing Then Return ""
            If OnWindows Then Return p
            p = Regex.Replace(p.Replace("\"c, "/"c), "/{2,}", "/")
            If p = "" OrElse IO.File.Exists(p) OrElse Directory.Exists(p) Then Return p
            Try
                Dim parts() As String = p.Split("/"c)
                Dim cur As String = parts(0)
                For i As Integer = 1 To parts.Length - 1
                    Dim parent As String = If(cur = "", "/", cur)
                    Dim nxt As String = cur & "/" & parts(i)
                    If parts(i) <> "" AndAlso Not IO.File.Exists(nxt) AndAlso Not Directory.Exists(nxt) AndAlso Directory.Exists(parent) Then
                        For Each entry As String In Directory.EnumerateFileSystemEntries(parent)
                            If String.Equals(Path.GetFileName(entry), parts(i), StringComparison.OrdinalIgnoreCase) Then
                                nxt = cur & "/" & Path.GetFileName(entry)
                                Exit For
                            End If
                        Next
                    End If
                    cur = nxt
                Next
                Return cur
            Catch ex As Exception
                Return p
            End Try
        End Function

        Friend Function IsSeparator(ByVal c As Char) As Boolean
            Return c = "\"c OrElse c = "/"c
        End Function

        Friend Function HasWildcard(ByVal name As String) As Boolean
            Return name.IndexOfAny({"*"c, "?"c}) >= 0
        End Function

        ''' <summary>Full native path without a trailing separator (a root keeps its own).</summary>
        Friend Function FullPath(ByVal nativePath As String) As String
            Dim full As String = Path.GetFullPath(nativePath)
            Dim root As String = Path.GetPathRoot(full)
            If full.Length > root.Length Then full = full.TrimEnd(Path.DirectorySeparatorChar)
            Return full
        End Function
    End Module

    <ProgId("Scripting.FileSystemObject")>
    Public Class FileSystemObject
        Implements IFileSystem3

        Public Function FileExists(ByVal FileSpec As String) As Boolean
            Return IO.File.Exists(Native(FileSpec))
        End Function

        Public Function FolderExists(ByVal FolderSpec As String) As Boolean
            Return Directory.Exists(Native(FolderSpec))
        End Function

        ''' <summary>DriveSpec is a drive letter or the path of a drive's root ("C", "C:", "C:\", "\\server\share", "/"); a folder below the root names no drive.</summary>
        Public Function DriveExists(ByVal DriveSpec As String) As Boolean
            Dim d As String = DriveOf(DriveSpec)
            Return d <> "" AndAlso DriveSpec.TrimEnd("\"c, "/"c).Length <= d.Length AndAlso Directory.Exists(Native(d & If(d.EndsWith(":"), "\", "")))
        End Function

        Public Function BuildPath(ByVal Path As String, ByVal Name As String) As String
            If Path = "" Then Return Name
            If Name = "" Then Return Path
            Dim endsSep As Boolean = IsSeparator(Path(Path.Length - 1))
            Dim startsSep As Boolean = IsSeparator(Name(0))
            If endsSep AndAlso startsSep Then Return Path & Name.Substring(1)
            If endsSep OrElse startsSep OrElse Path.EndsWith(":") Then Return Path & Name
            Return Path & "\" & Name
        End Function

        Public Function GetParentFolderName(ByVal Path As String) As String
            Dim p As String = TrimSeparators(Path)
            Dim i As Integer = LastSeparator(p)
            If i < 0 OrElse i = p.Length - 1 Then Return ""
            If i = 0 Then Return p.Substring(0, 1)
            Dim parent As String = p.Substring(0, i)
            If parent.EndsWith(":") Then parent &= p(i)
            Return parent
        End Function

        Public Function GetFileName(ByVal Path As String) As String
            Dim p As String = TrimSeparators(Path)
            If p.EndsWith(":") Then Return ""
            Return p.Substring(LastSeparator(p) + 1)
        End Function

        Public Function GetBaseName(ByVal Path As String) As String
            Dim name As String = GetFileName(Path)
            Dim dot As Integer = name.LastIndexOf("."c)
            Return If(dot < 0, name, name.Substring(0, dot))
        End Function

        Public Function GetExtensionName(ByVal Path As String) As String
            Dim name As String = GetFileName(Path)
            Dim dot As Integer = name.LastIndexOf("."c)
            Return If(dot < 0, "", name.Substring(dot + 1))
        End Function

        ''' <summary>"C:" for a drive path, "\\server\share" for a UNC path, "/" for a Linux path.</summary>
        Public Function GetDriveName(ByVal Path As String) As String
            Return DriveOf(Path)
        End Function

        Public Function GetFileVersion(ByVal FileName As String) As String
            Dim p As String = Native(FileName)
            If Not IO.File.Exists(p) Then Err.Raise(53)
            Dim v As FileVersionInfo = FileVersionInfo.GetVersionInfo(p)
            If v.FileMajorPart = 0 AndAlso v.FileMinorPart = 0 AndAlso v.FileBuildPart = 0 AndAlso v.FilePrivatePart = 0 Then Return ""
            Return v.FileMajorPart & "." & v.FileMinorPart & "." & v.FileBuildPart & "." & v.FilePrivatePart
        End Function

        Public Function GetFolder(ByVal FolderPath As String) As Folder
            Dim p As String = Native(FolderPath)
            If Not Directory.Exists(p) Then Err.Raise(76)
            Return New Folder(p)
        End Function

        Public Function GetFile(ByVal FilePath As String) As File
            Dim p As String = Native(FilePath)
            If Not IO.File.Exists(p) Then Err.Raise(53)
            Return New File(p)
        End Function

        Public Function GetDrive(ByVal DriveSpec As String) As Drive
            If Not DriveExists(DriveSpec) Then Err.Raise(68)
            Dim d As String = DriveOf(DriveSpec)
            Return New Drive(New DriveInfo(Native(d & If(d.EndsWith(":"), "\", ""))))
        End Function

        Public ReadOnly Property Drives As IFolderCollection
            Get
                If Path.DirectorySeparatorChar = "\"c Then Return New ItemList(DriveInfo.GetDrives().Select(Function(d) CObj(New Drive(d))))
                Return New ItemList({New Drive(New DriveInfo("/"))})
            End Get
        End Property

        Public Function GetSpecialFolder(ByVal SpecialFolder As SpecialFolderConst) As Folder
            Dim p As String
            Select Case SpecialFolder
                Case SpecialFolderConst.WindowsFolder
                    p = Environment.GetFolderPath(Environment.SpecialFolder.Windows)
                    If p = "" Then p = "/"
                Case SpecialFolderConst.SystemFolder
                    p = Environment.SystemDirectory
                    If p = "" Then p = "/usr/lib"
                Case Else
                    p = Path.GetTempPath()
            End Select
            Return New Folder(p)
        End Function

        Public Function CreateFolder(ByVal Path As String) As Folder
            Dim p As String = Native(Path)
            If Directory.Exists(p) OrElse IO.File.Exists(p) Then Err.Raise(58)
            Dim parent As String = IO.Path.GetDirectoryName(IO.Path.GetFullPath(p))
            If parent IsNot Nothing AndAlso Not Directory.Exists(parent) Then Err.Raise(76)
            Directory.CreateDirectory(p)
            Return New Folder(p)
        End Function

        Public Sub CopyFile(ByVal Source As String, ByVal Destination As String, Optional ByVal OverWriteFiles As Boolean = True)
            Dim found As List(Of String) = Matches(Source, False)
            If found.Count = 0 Then Err.Raise(53)
            Dim intoFolder As Boolean = HasWildcard(GetFileName(Source)) OrElse IsSeparator(Destination(Destination.Length - 1))
            Dim dest As String = Native(Destination)
            If intoFolder AndAlso Not Directory.Exists(dest) Then Err.Raise(76)
            For Each f As String In found
                Dim target As String = If(intoFolder, IO.Path.Combine(dest, IO.Path.GetFileName(f)), dest)
                If IO.File.Exists(target) AndAlso Not OverWriteFiles Then Err.Raise(58)
                IO.File.Copy(f, target, True)
            Next
        End Sub

        Public Sub MoveFile(ByVal Source As String, ByVal Destination As String)
            Dim found As List(Of String) = Matches(Source, False)
            If found.Count = 0 Then Err.Raise(53)
            Dim intoFolder As Boolean = HasWildcard(GetFileName(Source)) OrElse IsSeparator(Destination(Destination.Length - 1))
            Dim dest As String = Native(Destination)
            For Each f As String In found
                Dim target As String = If(intoFolder, IO.Path.Combine(dest, IO.Path.GetFileName(f)), dest)
                If IO.File.Exists(target) OrElse Directory.Exists(target) Then Err.Raise(58)
                IO.File.Move(f, target)
            Next
        End Sub

        Public Sub DeleteFile(ByVal FileSpec As String, Optional ByVal Force As Boolean = False)
            Dim found As List(Of String) = Matches(FileSpec, False)
            If found.Count = 0 Then Err.Raise(53)
            For Each f As String In found
                If (IO.File.GetAttributes(f) And FileAttributes.ReadOnly) <> 0 Then
                    If Not Force Then Err.Raise(70)
                    IO.File.SetAttributes(f, FileAttributes.Normal)
                End If
                IO.File.Delete(f)
            Next
        End Sub

        Public Sub DeleteFolder(ByVal FolderSpec As String, Optional ByVal Force As Boolean = False) Implements IFileSystem3.DeleteFolder
            Dim found As List(Of String) = Matches(FolderSpec, True)
            If found.Count = 0 Then Err.Raise(76)
            For Each d As String In found
                Directory.Delete(d, True)
            Next
        End Sub

        Public Sub CopyFolder(ByVal Source As String, ByVal Destination As String, Optional ByVal OverWriteFiles As Boolean = True)
            Dim found As List(Of String) = Matches(Source, True)
            If found.Count = 0 Then Err.Raise(76)
            Dim intoFolder As Boolean = HasWildcard(GetFileName(Source)) OrElse IsSeparator(Destination(Destination.Length - 1))
            Dim dest As String = Native(Destination)
            For Each d As String In found
                CopyTree(d, If(intoFolder, IO.Path.Combine(dest, IO.Path.GetFileName(d)), dest), OverWriteFiles)
            Next
        End Sub

        Public Function CreateTextFile(ByVal FileName As String, Optional ByVal Overwrite As Boolean = True, Optional ByVal Unicode As Boolean = False) As TextStream
            Dim p As String = Native(FileName)
            If IO.File.Exists(p) AndAlso Not Overwrite Then Err.Raise(58)
            Return New TextStream(p, If(Unicode, Encoding.Unicode, Encoding.Default), True)
        End Function

        ''' <summary>Format: 0 ANSI, -1 Unicode, -2 system default (the Tristate values).</summary>
        Public Function OpenTextFile(ByVal FileName As String, Optional ByVal IOMode As IOMode = IOMode.ForReading, Optional ByVal Create As Boolean = False, Optional ByVal Format As Integer = 0) As TextStream
            Dim p As String = Native(FileName)
            If Not IO.File.Exists(p) AndAlso Not (Create AndAlso IOMode <> IOMode.ForReading) Then Err.Raise(53)
            Return New TextStream(p, If(Format = -1, Encoding.Unicode, Encoding.Default), IOMode = IOMode.ForWriting OrElse Not IO.File.Exists(p))
        End Function

        Private Shared Function TrimSeparators(ByVal p As String) As String
            If p Is Nothing Then Return ""
            Do While p.Length > 1 AndAlso IsSeparator(p(p.Length - 1)) AndAlso Not p.EndsWith(":\") AndAlso Not p.EndsWith(":/")
                p = p.Substring(0, p.Length - 1)
            Loop
            Return p
        End Function

        Private Shared Function LastSeparator(ByVal p As String) As Integer
            Return Math.Max(p.LastIndexOf("\"c), p.LastIndexOf("/"c))
        End Function

        Private Shared Function DriveOf(ByVal p As String) As String
            If p Is Nothing Then Return ""
            If p.Length >= 2 AndAlso p(1) = ":"c AndAlso Char.IsLetter(p(0)) Then Return p.Substring(0, 2)
            If p.Length = 1 AndAlso Char.IsLetter(p(0)) Then Return p & ":"
            If p.StartsWith("\\") OrElse p.StartsWith("//") Then
                Dim parts() As String = p.Substring(2).Split({"\"c, "/"c})
                If parts.Length >= 2 Then Return p.Substring(0, 2) & parts(0) & "\" & parts(1)
                Return ""
            End If
            If p.StartsWith("/") AndAlso Path.DirectorySeparatorChar = "/"c Then Return "/"
            Return ""
        End Function

        ''' <summary>The files (or folders) that FileSpec names; its last part may hold * and ?.</summary>
        Private Function Matches(ByVal Spec As String, ByVal folders As Boolean) As List(Of String)
            Dim result As New List(Of String)
            Dim name As String = GetFileName(Spec)
            If Not HasWildcard(name) Then
                Dim p As String = Native(Spec)
                If If(folders, Directory.Exists(p), IO.File.Exists(p)) Then result.Add(p)
                Return result
            End If
            Dim dir As String = Native(GetParentFolderName(Spec))
            If dir = "" Then dir = "."
            If Not Directory.Exists(dir) Then Return result
            Dim pattern As New Regex("^" & Regex.Escape(name).Replace("\*", ".*").Replace("\?", ".") & "$", RegexOptions.IgnoreCase)
            For Each entry As String In If(folders, Directory.GetDirectories(dir), Directory.GetFiles(dir))
                If pattern.IsMatch(IO.Path.GetFileName(entry)) Then result.Add(entry)
            Next
            Return result
        End Function

        Private Shared Sub CopyTree(ByVal source As String, ByVal target As String, ByVal overwrite As Boolean)
            Directory.CreateDirectory(target)
            For Each f As String In Directory.GetFiles(source)
                Dim t As String = IO.Path.Combine(target, IO.Path.GetFileName(f))
                If IO.File.Exists(t) AndAlso Not overwrite Then Err.Raise(58)
                IO.File.Copy(f, t, True)
            Next
            For Each d As String In Directory.GetDirectories(source)
                CopyTree(d, IO.Path.Combine(target, IO.Path.GetFileName(d)), overwrite)
            Next
        End Sub
    End Class

    ''' <summary>The interop library's class name for the same object.</summary>
    Public Class FileSystemObjectClass
        Inherits FileSystemObject
    End Class

    Public Class Folder
        Implements IFolder
        Private ReadOnly full As String

        Friend Sub New(ByVal nativePath As String)
            full = FullPath(nativePath)
        End Sub

        Public ReadOnly Property Path As String
            Get
                Return full
            End Get
        End Property

        Public ReadOnly Property Name As String
            Get
                Return IO.Path.GetFileName(full)
            End Get
        End Property

        ''' <summary>Bytes in all files below the folder.</summary>
        Public ReadOnly Property Size As Double Implements IFolder.Size
            Get
                Return Directory.EnumerateFiles(full, "*", SearchOption.AllDirectories).Sum(Function(f) CDbl(New FileInfo(f).Length))
            End Get
        End Property

        Public Property Attributes As FileAttribute
            Get
                Return ToScripting(IO.File.GetAttributes(full))
            End Get
            Set(ByVal value As FileAttribute)
                IO.File.SetAttributes(full, ToSystem(value) Or FileAttributes.Directory)
            End Set
        End Property

        Public ReadOnly Property Files As IFolderCollection
            Get
                Return New ItemList(Directory.GetFiles(full).Select(Function(f) CObj(New File(f))))
            End Get
        End Property

        ''' <summary>One folder a name, letter case ignored, as on Windows: a link that spells a
        ''' listed folder's name in another case (the case-alias links) is left out.</summary>
        Public ReadOnly Property SubFolders As IFolderCollection
            Get
                Dim dirs() As String = Directory.GetDirectories(full)
                Dim isLink = Function(d As String) (IO.File.GetAttributes(d) And FileAttributes.ReparsePoint) <> 0
                Return New ItemList(dirs.Where(Function(d) Not (isLink(d) AndAlso dirs.Any(Function(o) Not isLink(o) AndAlso String.Equals(o, d, StringComparison.OrdinalIgnoreCase)))).Select(Function(d) CObj(New Folder(d))))
            End Get
        End Property

        Public Function CreateTextFile(ByVal FileName As String, Optional ByVal Overwrite As Boolean = True, Optional ByVal Unicode As Boolean = False) As TextStream
            Return New FileSystemObject().CreateTextFile(IO.Path.Combine(full, Native(FileName)), Overwrite, Unicode)
        End Function

        Friend Shared Function ToScripting(ByVal a As FileAttributes) As FileAttribute
            Return CType(a And (FileAttributes.ReadOnly Or FileAttributes.Hidden Or FileAttributes.System Or FileAttributes.Directory Or FileAttributes.Archive), FileAttribute)
        End Function

        Friend Shared Function ToSystem(ByVal a As FileAttribute) As FileAttributes
            Dim s As FileAttributes = CType(a And (FileAttribute.ReadOnly Or FileAttribute.Hidden Or FileAttribute.System Or FileAttribute.Archive), FileAttributes)
            Return If(s = 0, FileAttributes.Normal, s)
        End Function
    End Class

    Public Class File
        Private ReadOnly full As String

        Friend Sub New(ByVal nativePath As String)
            full = FullPath(nativePath)
        End Sub

        Public ReadOnly Property Path As String
            Get
                Return full
            End Get
        End Property

        ''' <summary>No 8.3 names here: the full path.</summary>
        Public ReadOnly Property ShortPath As String
            Get
                Return full
            End Get
        End Property

        Public ReadOnly Property Name As String
            Get
                Return IO.Path.GetFileName(full)
            End Get
        End Property

        Public ReadOnly Property Size As Double
            Get
                Return New FileInfo(full).Length
            End Get
        End Property

        Public ReadOnly Property DateLastModified As Date
            Get
                Return IO.File.GetLastWriteTime(full)
            End Get
        End Property

        Public Property Attributes As FileAttribute
            Get
                Return Folder.ToScripting(IO.File.GetAttributes(full))
            End Get
            Set(ByVal value As FileAttribute)
                IO.File.SetAttributes(full, Folder.ToSystem(value))
            End Set
        End Property
    End Class

    Public Class Drive
        Private ReadOnly info As DriveInfo

        Friend Sub New(ByVal d As DriveInfo)
            info = d
        End Sub

        ''' <summary>"C:" on Windows, "/" on Linux.</summary>
        Public ReadOnly Property Path As String
            Get
                Return If(info.Name.Length > 1, info.Name.TrimEnd("\"c, "/"c), info.Name)
            End Get
        End Property

        Public ReadOnly Property DriveType As DriveTypeConst
            Get
                Select Case info.DriveType
                    Case IO.DriveType.Removable : Return DriveTypeConst.Removable
                    Case IO.DriveType.Fixed : Return DriveTypeConst.Fixed
                    Case IO.DriveType.Network : Return DriveTypeConst.Remote
                    Case IO.DriveType.CDRom : Return DriveTypeConst.CDRom
                    Case IO.DriveType.Ram : Return DriveTypeConst.RamDisk
                    Case Else : Return DriveTypeConst.UnknownType
                End Select
            End Get
        End Property

        Public ReadOnly Property FreeSpace As Double
            Get
                Return info.AvailableFreeSpace
            End Get
        End Property

        Public ReadOnly Property TotalSize As Double
            Get
                Return info.TotalSize
            End Get
        End Property

        Public ReadOnly Property FileSystem As String
            Get
                Return info.DriveFormat
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A text file opened for writing. Each Write goes to disk at once and no handle stays open,
    ''' so a stream the program never closes (CreateTextFile(...).Write(x)) still leaves its text.
    ''' </summary>
    Public Class TextStream
        Private ReadOnly full As String
        Private ReadOnly enc As Encoding

        Friend Sub New(ByVal nativePath As String, ByVal textEncoding As Encoding, ByVal truncate As Boolean)
            full = nativePath
            enc = textEncoding
            If truncate Then IO.File.WriteAllText(full, "", enc)
        End Sub

        Public Sub Write(ByVal Text As String)
            IO.File.AppendAllText(full, Text, enc)
        End Sub

        Public Sub Close()
        End Sub
    End Class

End Namespace
