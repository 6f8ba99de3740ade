' Hands the string to CommonObj.GetUTF8EncodedString_fromdotnet and returns its result, logging
' runtime errors with the function name instead of raising them.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports System.Xml.XPath


Imports System.Security.Cryptography

Partial Module ModXML
    Public Function GetUTF8EncodedString(ByVal svalue As String) As String
        On Error GoTo L0

        Return CommonObj.GetUTF8EncodedString_fromdotnet(svalue)

' Reached only after an error; Exit Function then returns Nothing because no result was assigned.
L0:
        msglog(Err.Description & Space(10) & "GetUTF8EncodedString", False, True)
        Exit Function
    End Function
End Module
