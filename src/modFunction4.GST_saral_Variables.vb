Option Strict Off
Option Explicit On

' The data-file names and settings keys of the MIS jobs, read under the name the callers use
' (frmmain.loadInitialize calls it as modFunction4.GST_saral_Variables).
Partial Module modFunction4

    ''' <summary>
    ''' The same lookup as GST_dorlavan_Variables: "SQLRecreation", "dpBatch", "ConRecMisLock",
    ''' "RecreateMISList", "SQL_DBNAME" and "efiling", with the GST suffix for the GST product.
    ''' </summary>
    Public Function GST_saral_Variables(ByVal argument As String) As String
        Return GST_dorlavan_Variables(argument)
    End Function

End Module
