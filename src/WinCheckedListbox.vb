''' <summary>
''' CheckedListBox that skips sorting while avoidlist_sort_flag is True and otherwise uses the base
''' sort.
''' </summary>
Public Class WinCheckedListbox
    Inherits System.Windows.Forms.CheckedListBox
    Protected Overrides Sub Sort()
        If avoidlist_sort_flag = True Then Exit Sub
        MyBase.Sort()
    End Sub
End Class
