''' <summary>
''' Suppresses the base ListBox sort whenever avoidlist_sort_flag is true.
''' </summary>
Public Class WinListBox
    Inherits System.Windows.Forms.ListBox

    Protected Overrides Sub Sort()
        If avoidlist_sort_flag Then Return
        MyBase.Sort()
    End Sub

End Class
