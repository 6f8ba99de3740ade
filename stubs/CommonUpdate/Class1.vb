' Stand-in for CommonUpdate.dll, the maker's own updater (Class1), which is not in this
' repository: it would look for program updates on the maker's server, download and install them.
' There is no update source here, so every check finds nothing to do and the program goes on as
' it does when no update is pending.

Namespace CommonUpdate

    Public Class Class1

        ''' <summary>Hands the updater the form whose label it talks through; nothing to keep.</summary>
        Public Sub loadReqdforms(ByVal lbl As Object)
        End Sub

        ''' <summary>The product, batch, paths and controls the updater reports progress on.</summary>
        Public Sub SetGlobalVariables(ByVal ProductTitle As String, ByVal ProductName As String, ByVal BatchNo As String, ByVal DownloadsXml As String, ByVal UserAppPath As String, ByVal MainForm As Object, ByVal HelpMenuItem As Object, ByVal DownloadPicture As Object, ByVal IconPath As String, ByVal HiddenMode As Integer)
        End Sub

        ''' <summary>The window handle of the text box used to signal the program.</summary>
        Public Sub SetInterCommtxtHandle(ByVal TextHandle As Long)
        End Sub

        ''' <summary>No update source: nothing is found, downloaded or installed.</summary>
        Public Sub CheckForUpdate(ByVal CheckType As Integer, Optional ByVal Silent As Boolean = False, Optional ByVal Source As Integer = 0, Optional ByVal Owner As Object = Nothing, Optional ByVal Flags As Integer = 0)
        End Sub

        ''' <summary>No download has run, so there is no status to read.</summary>
        Public Sub ReadUpdateStatus()
        End Sub

        ''' <summary>No download has run, so there is no status to record.</summary>
        Public Sub UpdateDownloadStatus()
        End Sub

    End Class

    ' Namespaces the program imports (frmmain.OnlineLoginAndSqlConnection.vb, modFunction.SqlConversionAndSubtableChecks.vb); it uses no type in them.
    Namespace ServiceReferenceUP
    End Namespace

    Namespace CommonPayrollTaxUpdate
    End Namespace

End Namespace
