Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports Xunit

''' <summary>The program's web-service clients, against a service on this machine.</summary>
Public Class WebServiceTests

    <Fact>
    Public Sub CheckPaystatus_AsksTheConfiguredServiceAboutThePAN()
        InstallFolder.Prepare()
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Dim listener As New HttpListener
        listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
        listener.Start()
        Dim request As String = Nothing, path As String = Nothing
        Dim service = Threading.Tasks.Task.Run(
            Sub()
                Dim ctx As HttpListenerContext = listener.GetContext()
                path = ctx.Request.Url.AbsolutePath
                request = New StreamReader(ctx.Request.InputStream).ReadToEnd()
                Dim reply As Byte() = Text.Encoding.UTF8.GetBytes(
                    "<s:Envelope xmlns:s=""http://schemas.xmlsoap.org/soap/envelope/""><s:Body>" &
                    "<CheckPayStatusResponse xmlns=""GeneralWebService.welrezo.example""><CheckPayStatusResult>PAID</CheckPayStatusResult></CheckPayStatusResponse>" &
                    "</s:Body></s:Envelope>")
                ctx.Response.ContentType = "text/xml; charset=utf-8"
                ctx.Response.OutputStream.Write(reply, 0, reply.Length)
                ctx.Response.Close()
            End Sub)
        ' The service address is the program's own global constant, pointed at this machine (the
        ' constants the install gives are put back after).
        Dim installed As TelvaNix.winhidegrid = TelvaNix.My.MyProject.Forms.MDIItax.msfgGlobalConstants
        Try
            Dim constants As New TelvaNix.winhidegrid
            constants.Rows = 2
            constants.Cols = 2
            constants.set_TextMatrix(1, 0, "Online_Primary_Webname")
            constants.set_TextMatrix(1, 1, "http://127.0.0.1:" & port)
            TelvaNix.My.MyProject.Forms.MDIItax.msfgGlobalConstants = constants
            TelvaNix.My.MyProject.Forms.frmmain.Label1(13).Text = "ABCDE1234F"

            Assert.Equal("PAID", TelvaNix.modFunction3.CheckPaystatus())
            Assert.True(service.Wait(10000))
            Assert.Equal("/GeneralWebService.asmx", path)
            Assert.Contains("<sl_no>ABCDE1234F</sl_no>", request)
        Finally
            listener.Close()
            TelvaNix.My.MyProject.Forms.MDIItax.msfgGlobalConstants = installed
        End Try
    End Sub

    <Fact>
    Public Sub GetURL_AServiceThatNeverAnswersFallsBackToThePrimaryAddressAfterTheMillisecondsGiven()
        InstallFolder.Prepare()
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        ' The service takes the request and never answers it.
        Dim listener As New HttpListener
        listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
        listener.Start()
        Dim asked As New Threading.ManualResetEventSlim(False)
        Threading.Tasks.Task.Run(
            Sub()
                listener.GetContext()
                asked.Set()
            End Sub)
        Dim installed As TelvaNix.winhidegrid = TelvaNix.My.MyProject.Forms.MDIItax.msfgGlobalConstants
        Try
            Dim constants As New TelvaNix.winhidegrid
            constants.Rows = 3
            constants.Cols = 2
            constants.set_TextMatrix(1, 0, "Price_Secondary_Webname")
            constants.set_TextMatrix(1, 1, "http://127.0.0.1:" & port)
            constants.set_TextMatrix(2, 0, "Price_Primary_Webname")
            constants.set_TextMatrix(2, 1, "https://primary.example")
            TelvaNix.My.MyProject.Forms.MDIItax.msfgGlobalConstants = constants

            ' The GST save asks with 5000, the milliseconds its availability check is given too.
            ' Were the service's wait not kept to them, the service ends the call after 40 seconds.
            Dim failed As Boolean = False
            Dim clock = Diagnostics.Stopwatch.StartNew()
            Using giveUp As New Threading.Timer(Sub(state) listener.Close(), Nothing, 40000, Threading.Timeout.Infinite)
                Assert.Equal("https://primary.example", TelvaNix.modFunction3.getURL(False, failed, False, 5000, ""))
            End Using
            Assert.InRange(clock.ElapsedMilliseconds, 5000, 30000)
            Assert.True(asked.IsSet)
            Assert.True(failed)
        Finally
            listener.Close()
            TelvaNix.My.MyProject.Forms.MDIItax.msfgGlobalConstants = installed
        End Try
    End Sub

    <Fact>
    Public Sub GetXmlKeyVal_ReadsTheTaggedValue_NothingWithoutItsOpeningTag()
        Assert.Equal("OK", TelvaNix.modFunction4.GetXmlKeyVal("<a>1</a><RETURNVAL>OK</RETURNVAL>", "RETURNVAL"))
        Assert.Equal("", TelvaNix.modFunction4.GetXmlKeyVal("<a>1</a><RETURNVAL xmlns=""x"">OK</RETURNVAL>", "RETURNVAL"))
    End Sub
End Class
