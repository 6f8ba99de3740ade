''' <summary>
''' Returns the checksum that CommonObj.GetCRC_fromDll gives for a file, or an empty string after
''' logging any failure.
''' </summary>
Class MD5Hash
    Public Function GetCRC(ByVal filename As String) As String
        Dim funcname As String = ""
        Try
            funcname = CommonObj.GetCRC_fromDll(filename)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "GetCRC", False, True)
        End Try
        Return funcname

    End Function
End Class
