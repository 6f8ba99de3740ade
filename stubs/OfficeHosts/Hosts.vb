' Stand-ins for the Windows host programs the program drives through CreateObject: Word,
' PowerPoint and Access (Microsoft Office) and TBRepair (a repair tool for the Tally link); Excel
' is in Excel.vb. None of them exists here. Each is a plain object under the ProgId the program
' names, with the members the creating code calls, so that code runs on; it opens, shows and saves
' nothing, and its Version is "0.0". Further members the program reaches for (slide shows) are not
' there and end in the caller's own error handling.
Imports System.IO
Imports System.Runtime.InteropServices

Namespace OfficeHosts

    <ProgId("Word.Application")>
    Public Class WordApplication
        Public Property Visible As Boolean
        Public ReadOnly Property Version As String = "0.0"
        Public ReadOnly Property Documents As New WordDocuments()

        ''' <summary>A comparison with one revision when the two files differ, none when they are equal.</summary>
        Public Function CompareDocuments(ByVal OriginalDocument As WordDocument, ByVal RevisedDocument As WordDocument, Optional ByVal CompareFormatting As Boolean = True) As WordDocument
            Dim same As Boolean = File.ReadAllBytes(OriginalDocument.FullName).SequenceEqual(File.ReadAllBytes(RevisedDocument.FullName))
            Return New WordDocument("", If(same, 0, 1))
        End Function

        Public Sub Quit(Optional ByVal SaveChanges As Object = Nothing)
        End Sub
    End Class

    Public Class WordDocuments
        Public Function Add(Optional ByVal Template As String = "") As WordDocument
            Return New WordDocument(Template, 0)
        End Function
    End Class

    Public Class WordDocument
        Public ReadOnly Property FullName As String
        Public ReadOnly Property Revisions As ICollection

        Friend Sub New(ByVal file As String, ByVal revisionCount As Integer)
            FullName = If(Path.DirectorySeparatorChar = "/"c, file.Replace("\"c, "/"c), file)
            Revisions = New ArrayList(New Object(revisionCount - 1) {})
        End Sub

        Public Sub Close(Optional ByVal SaveChanges As Object = Nothing)
        End Sub
    End Class

    <ProgId("PowerPoint.Application")>
    Public Class PowerPointApplication
        Public ReadOnly Property Presentations As New PowerPointPresentations()

        Public Sub Quit()
        End Sub
    End Class

    Public Class PowerPointPresentations
        Public Function Open(ByVal FileName As String, Optional ByVal [ReadOnly] As Boolean = False, Optional ByVal Untitled As Boolean = False, Optional ByVal WithWindow As Boolean = True) As PowerPointPresentation
            Return New PowerPointPresentation()
        End Function
    End Class

    Public Class PowerPointPresentation
        Public Sub Close()
        End Sub
    End Class

    <ProgId("Access.Application")>
    Public Class AccessApplication
        Public ReadOnly Property Version As String = "0.0"

        Public Sub Quit()
        End Sub
    End Class

    ''' <summary>The Tally-link repair: no repair is made, so the result never holds the "?" of success.</summary>
    <ProgId("TBRepair.TlyPath")>
    Public Class TlyPath
        Public Function RepairStart(ByVal Mode As Integer, ByVal TallyPath As String) As String
            Return ""
        End Function
    End Class

End Namespace
