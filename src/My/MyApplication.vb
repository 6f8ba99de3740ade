' Writes any exception the application leaves unhandled, with its stack trace and the current
' time, to a log file in the executable's folder.
Namespace My
    Partial Class MyApplication

        Private Sub MyApplication_UnhandledException(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs) Handles Me.UnhandledException
            app_err_handle_msglog(e.Exception.ToString() + Space(10) + e.Exception.StackTrace.ToString() + Space(10) & "MyApplication_UnhandledException datetime:" & Now)
        End Sub
        Public Sub app_err_handle_msglog(ByVal msgstr As String)
            ' Errors while appending are ignored, so a failed log write cannot raise a second
            ' exception.
            On Error Resume Next
            System.IO.File.AppendAllText(My.Application.Info.DirectoryPath & "\SARAL_APPeventErr.log", msgstr)
            On Error GoTo 0
        End Sub
    End Class

End Namespace
