' Compares two files through late-bound Word automation and returns True only when Word's
' comparison finds no revisions. On any error it logs the message and returns the default False.
Option Strict Off
Option Explicit On

Imports ADODB
Imports Microsoft.VisualBasic.Compatibility
Partial Module modFunction2

    Public Function FileComparison_MSWord(ByVal File1 As String, ByVal file2 As String) As Boolean
        On Error GoTo ErrHand
        Dim rev As Object
        Dim newCurrentDocument As Object
        Dim oldCurrentDocument As Object
        Dim wordDocument As Object
        Dim NewWord As Object
        NewWord = CreateObject("Word.Application")
        oldCurrentDocument = NewWord.Documents.add(File1)
        newCurrentDocument = NewWord.Documents.add(file2)
        ' CompareFormatting:=False keeps formatting-only differences out of the revision count.
        rev = NewWord.CompareDocuments(oldCurrentDocument, newCurrentDocument, CompareFormatting:=False)
        ' When revisions exist, the comparison document stays open in visible Word so the
        ' differences can be seen.
        If rev.Revisions.count > 0 Then
            FileComparison_MSWord = False
            oldCurrentDocument.Close(savechanges:=False)
            newCurrentDocument.Close(savechanges:=False)
            NewWord.Visible = True
        Else
            FileComparison_MSWord = True
            oldCurrentDocument.Close(savechanges:=False)
            ' With no differences, the comparison document is discarded unsaved.
            rev.Close(savechanges:=False)
            NewWord.Visible = True
        End If
        wordDocument = Nothing
        oldCurrentDocument = Nothing
        newCurrentDocument = Nothing
        rev = Nothing
        NewWord = Nothing

        Exit Function
ErrHand:
        ' The function name is appended after ten spaces to locate the logged error.
        Call msglog(Err.Description & Space(10) & "FileComparison_MSWord", False, True)

        Exit Function
    End Function
End Module
