' Stand-in for SHDocVw.InternetExplorer, the Internet Explorer browser object, a Windows COM host
' that does not exist here: a plain object with the members the program calls, showing nothing.

Namespace SHDocVw

    Public Enum OLECMDID
        OLECMDID_CLOSE = 45
    End Enum

    Public Enum OLECMDEXECOPT
        OLECMDEXECOPT_DODEFAULT = 0
        OLECMDEXECOPT_PROMPTUSER = 1
        OLECMDEXECOPT_DONTPROMPTUSER = 2
        OLECMDEXECOPT_SHOWHELP = 3
    End Enum

    Public Class InternetExplorer
        ''' <summary>Whether the browser window would be shown; there is no window.</summary>
        Public Property Visible As Boolean

        ''' <summary>Runs a browser command; with no browser window there is nothing to do.</summary>
        Public Sub ExecWB(ByVal cmdID As OLECMDID, ByVal cmdexecopt As OLECMDEXECOPT, Optional ByRef pvaIn As Object = Nothing, Optional ByRef pvaOut As Object = Nothing)
        End Sub
    End Class

End Namespace
