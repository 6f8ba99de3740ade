' Stand-in for MSXML2 (XMLHTTP, ServerXMLHTTP, DOMDocument), a Windows COM library: the HTTP
' objects send their request with System.Net, the document parses with System.Xml. Requests are
' always answered synchronously, as every caller opens them with async False.
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Xml

Namespace MSXML2

    Public Class XMLHTTP
        Private method As String
        Private url As String
        Private ReadOnly headers As New List(Of KeyValuePair(Of String, String))
        Protected proxy As IWebProxy
        Protected timeoutMs As Integer = 0

        Private statusCode As Integer
        Private text As String = ""

        Public Sub open(ByVal bstrMethod As String, ByVal bstrUrl As String, Optional ByVal varAsync As Object = Nothing, Optional ByVal bstrUser As Object = Nothing, Optional ByVal bstrPassword As Object = Nothing)
            method = bstrMethod
            url = bstrUrl
            headers.Clear()
            statusCode = 0
            text = ""
        End Sub

        Public Sub setRequestHeader(ByVal bstrHeader As String, ByVal bstrValue As String)
            headers.Add(New KeyValuePair(Of String, String)(bstrHeader, bstrValue))
        End Sub

        Public Sub send(Optional ByVal varBody As Object = Nothing)
            Dim req As HttpWebRequest = CType(WebRequest.Create(url), HttpWebRequest)
            req.Method = method
            If proxy IsNot Nothing Then req.Proxy = proxy
            If timeoutMs > 0 Then
                req.Timeout = timeoutMs
                req.ReadWriteTimeout = timeoutMs
            End If
            For Each h As KeyValuePair(Of String, String) In headers
                If String.Equals(h.Key, "Content-Type", StringComparison.OrdinalIgnoreCase) Then
                    req.ContentType = h.Value
                Else
                    req.Headers.Set(h.Key, h.Value)
                End If
            Next
            If varBody IsNot Nothing AndAlso Not TypeOf varBody Is System.Reflection.Missing Then
                Dim body() As Byte = If(TypeOf varBody Is Byte(), CType(varBody, Byte()), Encoding.UTF8.GetBytes(CStr(varBody)))
                Using s As Stream = req.GetRequestStream()
                    s.Write(body, 0, body.Length)
                End Using
            End If
            Dim resp As HttpWebResponse
            Try
                resp = CType(req.GetResponse(), HttpWebResponse)
            Catch ex As WebException When ex.Response IsNot Nothing
                resp = CType(ex.Response, HttpWebResponse)
            End Try
            Using resp
                statusCode = CInt(resp.StatusCode)
                Dim enc As Encoding = Encoding.UTF8
                If resp.CharacterSet <> "" Then
                    Try
                        enc = Encoding.GetEncoding(resp.CharacterSet)
                    Catch ex As ArgumentException
                    End Try
                End If
                Using r As New StreamReader(resp.GetResponseStream(), enc)
                    text = r.ReadToEnd()
                End Using
            End Using
        End Sub

        Public ReadOnly Property status As Integer
            Get
                Return statusCode
            End Get
        End Property

        Public ReadOnly Property responseText As String
            Get
                Return text
            End Get
        End Property
    End Class

    ''' <summary>The interop library's class name for the same object.</summary>
    Public Class XMLHTTPClass
        Inherits XMLHTTP
    End Class

    Public Class ServerXMLHTTP
        Inherits XMLHTTP

        ''' <summary>
        ''' proxySetting 2 uses the given proxy ("http=host:port", "https=host:port" or
        ''' "host:port"), 1 goes direct, 0 keeps the system default.
        ''' </summary>
        Public Sub setProxy(ByVal proxySetting As Integer, Optional ByVal varProxyServer As Object = Nothing, Optional ByVal varBypassList As Object = Nothing)
            Select Case proxySetting
                Case 2
                    Dim server As String = CStr(varProxyServer)
                    If server.Contains("=") Then server = server.Substring(server.IndexOf("="c) + 1)
                    proxy = New WebProxy("http://" & server)
                Case 1
                    proxy = New WebProxy()
                Case Else
                    proxy = Nothing
            End Select
        End Sub

        ''' <summary>Milliseconds; the longest of the four bounds the whole request (0 = no limit).</summary>
        Public Sub setTimeouts(ByVal resolveTimeout As Integer, ByVal connectTimeout As Integer, ByVal sendTimeout As Integer, ByVal receiveTimeout As Integer)
            timeoutMs = Math.Max(Math.Max(resolveTimeout, connectTimeout), Math.Max(sendTimeout, receiveTimeout))
        End Sub
    End Class

    Public Class DOMDocument
        Private ReadOnly doc As New XmlDocument()

        Public Property async As Boolean = True

        ''' <summary>False (and an empty document) when the text is not well-formed XML.</summary>
        Public Function loadXML(ByVal bstrXML As String) As Boolean
            Try
                doc.LoadXml(bstrXML)
                Return True
            Catch ex As XmlException
                doc.RemoveAll()
                Return False
            End Try
        End Function

        Public ReadOnly Property xml As String
            Get
                Return doc.OuterXml
            End Get
        End Property
    End Class

    ''' <summary>The interop library's class name for the same object.</summary>
    Public Class DOMDocumentClass
        Inherits DOMDocument
    End Class

End Namespace
