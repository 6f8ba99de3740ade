' Builds a comma-led string from a late-bound Excel object's version and its International(1) and
' International(2) values.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.ServiceModel
Partial Module modFunction2
    Public Function GetXLCountrySettingInfo(ByRef xlapp As Object) As String
        ' Preset so a Nothing object or a failed call returns an empty string.
        GetXLCountrySettingInfo = ""
        On Error GoTo ErrorHandler
        If Not (xlapp Is Nothing) Then
            GetXLCountrySettingInfo = ",XLVersion:" & xlapp.version & _
                ",XlCountryCode:" & xlapp.International(1) & _
                ",XlCountrySetting:" & xlapp.International(2)
        End If
        Exit Function
ErrorHandler:
        ' Logs the error text followed by this function's name.
        msglog((Err.Description & Space(10) & "GetXLCountrySettingInfo"), False, True)
    End Function
End Module
