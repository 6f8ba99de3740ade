' Wraps the SOAP service contract GSTWebServiceSoap in a WCF client, offering two overloads for
' each operation. The overload marked Implements takes a message-contract request object and hands
' it unchanged to the channel that ClientBase opens from the chosen endpoint or binding. The other
' overload takes plain values and builds the request and its Body. It calls the first overload
' through the interface, then copies any in-out values and the result back out of the response
' Body. The channel is the only state the calls share, so the constructor choice fixes where every
' later call is sent.
Imports System.ServiceModel
Imports System.ServiceModel.Channels

Namespace WinGSPSecondary
    
    ''' <summary>
    ''' Client proxy whose channel, binding and address all come from ClientBase. Each instance owns
    ''' one channel, and every operation below goes through it.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class GSTWebServiceSoapClient
        Inherits System.ServiceModel.ClientBase(Of TelvaNix.WinGSPSecondary.GSTWebServiceSoap)
        Implements TelvaNix.WinGSPSecondary.GSTWebServiceSoap
        
        ''' <summary>
        ''' Takes the endpoint from the application's configuration. This relies on the
        ''' configuration holding a single usable endpoint for this contract.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Selects a named endpoint element from configuration and uses its binding and address as
        ''' they stand.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' Keeps the binding from the named configuration endpoint but sends to the given address
        ''' string in place of the configured one.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Same as the string form, but the caller supplies an EndpointAddress object, so identity
        ''' and headers can be set on it.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Builds the client entirely in code, with no configuration lookup, from the supplied
        ''' binding and address.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Low-level form of the operation, hidden from ordinary IntelliSense. It passes the
        ''' request straight to the channel, so any communication error or SOAP fault from the
        ''' service reaches the caller unchanged.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GSTupdate(ByVal request As TelvaNix.WinGSPSecondary.GSTupdateRequest) As TelvaNix.WinGSPSecondary.GSTupdateResponse Implements TelvaNix.WinGSPSecondary.GSTWebServiceSoap.GSTupdate
            Return MyBase.Channel.GSTupdate(request)
        End Function
        
        ''' <summary>
        ''' The three ByRef strings travel both ways: their current values go into the request, and
        ''' after the reply they are overwritten with the response's values. For example, if the
        ''' caller passes ack as "A" and the service answers "B", ack holds "B" on return. The
        ''' string result is GSTupdateResult.
        ''' </summary>
        Public Function GSTupdate(ByVal Details As String, ByVal filecontent() As Byte, ByVal dummy1 As String, ByRef ack As String, ByRef ReturnKey As String, ByRef DetailsFromWeb As String) As String
            Dim inValue As TelvaNix.WinGSPSecondary.GSTupdateRequest = New TelvaNix.WinGSPSecondary.GSTupdateRequest()
            ' The Body must exist before any field is set; skipping this line would make the next
            ' assignment throw a NullReferenceException.
            inValue.Body = New TelvaNix.WinGSPSecondary.GSTupdateRequestBody()
            inValue.Body.Details = Details
            inValue.Body.filecontent = filecontent
            inValue.Body.dummy1 = dummy1
            inValue.Body.ack = ack
            inValue.Body.ReturnKey = ReturnKey
            inValue.Body.DetailsFromWeb = DetailsFromWeb
            ' The cast to the interface makes the call go to the Implements overload above, which
            ' forwards to the channel, rather than to this value-based overload.
            Dim retVal As TelvaNix.WinGSPSecondary.GSTupdateResponse = CType(Me,TelvaNix.WinGSPSecondary.GSTWebServiceSoap).GSTupdate(inValue)
            ' Reading retVal.Body assumes the reply carried a body element; if it deserialized as
            ' Nothing, this line throws before any ByRef value is updated.
            ack = retVal.Body.ack
            ReturnKey = retVal.Body.ReturnKey
            DetailsFromWeb = retVal.Body.DetailsFromWeb
            Return retVal.Body.GSTupdateResult
        End Function
        
        ''' <summary>
        ''' Passes the request object straight to the channel, with no extra handling.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function Request_OTP(ByVal request As TelvaNix.WinGSPSecondary.Request_OTPRequest) As TelvaNix.WinGSPSecondary.Request_OTPResponse Implements TelvaNix.WinGSPSecondary.GSTWebServiceSoap.Request_OTP
            Return MyBase.Channel.Request_OTP(request)
        End Function
        
        ''' <summary>
        ''' Sends three inputs and returns only Request_OTPResult. Nothing is written back to the
        ''' caller's arguments.
        ''' </summary>
        Public Function Request_OTP(ByVal Details As String, ByVal appkeyl As String, ByVal dummy1 As String) As String
            Dim inValue As TelvaNix.WinGSPSecondary.Request_OTPRequest = New TelvaNix.WinGSPSecondary.Request_OTPRequest()
            inValue.Body = New TelvaNix.WinGSPSecondary.Request_OTPRequestBody()
            inValue.Body.Details = Details
            inValue.Body.appkeyl = appkeyl
            inValue.Body.dummy1 = dummy1
            ' Goes through the interface so the call reaches the channel by the same path as the
            ' request-object overload.
            Dim retVal As TelvaNix.WinGSPSecondary.Request_OTPResponse = CType(Me,TelvaNix.WinGSPSecondary.GSTWebServiceSoap).Request_OTP(inValue)
            Return retVal.Body.Request_OTPResult
        End Function
        
        ''' <summary>
        ''' Passes the request object straight to the channel.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function submit_OTP(ByVal request As TelvaNix.WinGSPSecondary.submit_OTPRequest) As TelvaNix.WinGSPSecondary.submit_OTPResponse Implements TelvaNix.WinGSPSecondary.GSTWebServiceSoap.submit_OTP
            Return MyBase.Channel.submit_OTP(request)
        End Function
        
        ''' <summary>
        ''' Has the same parameter shape as Request_OTP but calls the submit_OTP operation, and it
        ''' returns submit_OTPResult.
        ''' </summary>
        Public Function submit_OTP(ByVal Details As String, ByVal appkeyl As String, ByVal dummy1 As String) As String
            Dim inValue As TelvaNix.WinGSPSecondary.submit_OTPRequest = New TelvaNix.WinGSPSecondary.submit_OTPRequest()
            inValue.Body = New TelvaNix.WinGSPSecondary.submit_OTPRequestBody()
            inValue.Body.Details = Details
            inValue.Body.appkeyl = appkeyl
            inValue.Body.dummy1 = dummy1
            Dim retVal As TelvaNix.WinGSPSecondary.submit_OTPResponse = CType(Me,TelvaNix.WinGSPSecondary.GSTWebServiceSoap).submit_OTP(inValue)
            Return retVal.Body.submit_OTPResult
        End Function
        
        ''' <summary>
        ''' Returns the full response message even though the value-based overload below ignores it.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function UpdateDelStatus(ByVal request As TelvaNix.WinGSPSecondary.UpdateDelStatusRequest) As TelvaNix.WinGSPSecondary.UpdateDelStatusResponse Implements TelvaNix.WinGSPSecondary.GSTWebServiceSoap.UpdateDelStatus
            Return MyBase.Channel.UpdateDelStatus(request)
        End Function
        
        ''' <summary>
        ''' A Sub, so the response is read from the channel and then dropped. The call still blocks
        ''' until the reply arrives, and faults from the service still surface here as exceptions.
        ''' </summary>
        Public Sub UpdateDelStatus(ByVal rowID As Long, ByVal dummy1 As String)
            Dim inValue As TelvaNix.WinGSPSecondary.UpdateDelStatusRequest = New TelvaNix.WinGSPSecondary.UpdateDelStatusRequest()
            inValue.Body = New TelvaNix.WinGSPSecondary.UpdateDelStatusRequestBody()
            inValue.Body.rowID = rowID
            inValue.Body.dummy1 = dummy1
            ' retVal is assigned only to finish the request-reply exchange; none of its fields are
            ' used.
            Dim retVal As TelvaNix.WinGSPSecondary.UpdateDelStatusResponse = CType(Me,TelvaNix.WinGSPSecondary.GSTWebServiceSoap).UpdateDelStatus(inValue)
        End Sub
        
        ''' <summary>
        ''' Passes the request object straight to the channel.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function CheckAuthExpiry(ByVal request As TelvaNix.WinGSPSecondary.CheckAuthExpiryRequest) As TelvaNix.WinGSPSecondary.CheckAuthExpiryResponse Implements TelvaNix.WinGSPSecondary.GSTWebServiceSoap.CheckAuthExpiry
            Return MyBase.Channel.CheckAuthExpiry(request)
        End Function
        
        ''' <summary>
        ''' Sends the GSTIN and token and returns the Boolean the service puts in
        ''' CheckAuthExpiryResult. What True means is set by the service.
        ''' </summary>
        Public Function CheckAuthExpiry(ByVal GSTIN As String, ByVal AuthToken As String) As Boolean
            Dim inValue As TelvaNix.WinGSPSecondary.CheckAuthExpiryRequest = New TelvaNix.WinGSPSecondary.CheckAuthExpiryRequest()
            inValue.Body = New TelvaNix.WinGSPSecondary.CheckAuthExpiryRequestBody()
            inValue.Body.GSTIN = GSTIN
            inValue.Body.AuthToken = AuthToken
            Dim retVal As TelvaNix.WinGSPSecondary.CheckAuthExpiryResponse = CType(Me,TelvaNix.WinGSPSecondary.GSTWebServiceSoap).CheckAuthExpiry(inValue)
            Return retVal.Body.CheckAuthExpiryResult
        End Function
        
        ''' <summary>
        ''' Passes the request object straight to the channel.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function Generate_UniqueKey(ByVal request As TelvaNix.WinGSPSecondary.Generate_UniqueKeyRequest) As TelvaNix.WinGSPSecondary.Generate_UniqueKeyResponse Implements TelvaNix.WinGSPSecondary.GSTWebServiceSoap.Generate_UniqueKey
            Return MyBase.Channel.Generate_UniqueKey(request)
        End Function
        
        ''' <summary>
        ''' ReqUnqKey and ASP_ID are inputs only. RespID and UnqkeyEnc are sent with their current
        ''' values and replaced by the reply's values, and the Boolean result is
        ''' Generate_UniqueKeyResult.
        ''' </summary>
        Public Function Generate_UniqueKey(ByVal ReqUnqKey As String, ByRef RespID As String, ByRef UnqkeyEnc As String, ByVal ASP_ID As String) As Boolean
            Dim inValue As TelvaNix.WinGSPSecondary.Generate_UniqueKeyRequest = New TelvaNix.WinGSPSecondary.Generate_UniqueKeyRequest()
            inValue.Body = New TelvaNix.WinGSPSecondary.Generate_UniqueKeyRequestBody()
            inValue.Body.ReqUnqKey = ReqUnqKey
            inValue.Body.RespID = RespID
            inValue.Body.UnqkeyEnc = UnqkeyEnc
            inValue.Body.ASP_ID = ASP_ID
            Dim retVal As TelvaNix.WinGSPSecondary.Generate_UniqueKeyResponse = CType(Me,TelvaNix.WinGSPSecondary.GSTWebServiceSoap).Generate_UniqueKey(inValue)
            ' The ByRef updates happen only after a successful reply. If the call throws, RespID
            ' and UnqkeyEnc keep the values the caller passed in.
            RespID = retVal.Body.RespID
            UnqkeyEnc = retVal.Body.UnqkeyEnc
            Return retVal.Body.Generate_UniqueKeyResult
        End Function
        
        ''' <summary>
        ''' Passes the request object straight to the channel.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function Process_OTP(ByVal request As TelvaNix.WinGSPSecondary.Process_OTPRequest) As TelvaNix.WinGSPSecondary.Process_OTPResponse Implements TelvaNix.WinGSPSecondary.GSTWebServiceSoap.Process_OTP
            Return MyBase.Channel.Process_OTP(request)
        End Function
        
        ''' <summary>
        ''' Returns TelvaNix.WinGSPSecondary.ReqResult. That is a different type from the ReqResult in
        ''' TelvaNix.winInSecondary, even though the names match, and one cannot be assigned to the
        ''' other.
        ''' </summary>
        Public Function Process_OTP(ByVal ArgVal As String, ByVal type As String, ByVal dummy1 As String) As TelvaNix.WinGSPSecondary.ReqResult
            Dim inValue As TelvaNix.WinGSPSecondary.Process_OTPRequest = New TelvaNix.WinGSPSecondary.Process_OTPRequest()
            inValue.Body = New TelvaNix.WinGSPSecondary.Process_OTPRequestBody()
            inValue.Body.ArgVal = ArgVal
            inValue.Body.type = type
            inValue.Body.dummy1 = dummy1
            ' The result is passed through as the service's ReqResult object, with no copy or
            ' checks.
            Dim retVal As TelvaNix.WinGSPSecondary.Process_OTPResponse = CType(Me,TelvaNix.WinGSPSecondary.GSTWebServiceSoap).Process_OTP(inValue)
            Return retVal.Body.Process_OTPResult
        End Function
        
        ''' <summary>
        ''' Passes the request object straight to the channel.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function ReturnUrl(ByVal request As TelvaNix.WinGSPSecondary.ReturnUrlRequest) As TelvaNix.WinGSPSecondary.ReturnUrlResponse Implements TelvaNix.WinGSPSecondary.GSTWebServiceSoap.ReturnUrl
            Return MyBase.Channel.ReturnUrl(request)
        End Function
        
        ''' <summary>
        ''' Takes no inputs, yet still builds an empty Body, because the message contract always
        ''' writes its body member.
        ''' </summary>
        Public Function ReturnUrl() As TelvaNix.WinGSPSecondary.ReqResult
            Dim inValue As TelvaNix.WinGSPSecondary.ReturnUrlRequest = New TelvaNix.WinGSPSecondary.ReturnUrlRequest()
            inValue.Body = New TelvaNix.WinGSPSecondary.ReturnUrlRequestBody()
            Dim retVal As TelvaNix.WinGSPSecondary.ReturnUrlResponse = CType(Me,TelvaNix.WinGSPSecondary.GSTWebServiceSoap).ReturnUrl(inValue)
            Return retVal.Body.ReturnUrlResult
        End Function
        
        ''' <summary>
        ''' Passes the request object straight to the channel.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function Get_TAXpayer_Details(ByVal request As TelvaNix.WinGSPSecondary.Get_TAXpayer_DetailsRequest) As TelvaNix.WinGSPSecondary.Get_TAXpayer_DetailsResponse Implements TelvaNix.WinGSPSecondary.GSTWebServiceSoap.Get_TAXpayer_Details
            Return MyBase.Channel.Get_TAXpayer_Details(request)
        End Function
        
        ''' <summary>
        ''' Details and dummy1 are inputs only. DetailsFromWeb goes both ways, so the caller's value
        ''' is sent and then replaced by the service's.
        ''' </summary>
        Public Function Get_TAXpayer_Details(ByVal Details As String, ByVal dummy1 As String, ByRef DetailsFromWeb As String) As String
            Dim inValue As TelvaNix.WinGSPSecondary.Get_TAXpayer_DetailsRequest = New TelvaNix.WinGSPSecondary.Get_TAXpayer_DetailsRequest()
            inValue.Body = New TelvaNix.WinGSPSecondary.Get_TAXpayer_DetailsRequestBody()
            inValue.Body.Details = Details
            inValue.Body.dummy1 = dummy1
            inValue.Body.DetailsFromWeb = DetailsFromWeb
            Dim retVal As TelvaNix.WinGSPSecondary.Get_TAXpayer_DetailsResponse = CType(Me,TelvaNix.WinGSPSecondary.GSTWebServiceSoap).Get_TAXpayer_Details(inValue)
            DetailsFromWeb = retVal.Body.DetailsFromWeb
            Return retVal.Body.Get_TAXpayer_DetailsResult
        End Function
        
        ''' <summary>
        ''' Passes the request object straight to the channel.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function Request_OTP_EVC(ByVal request As TelvaNix.WinGSPSecondary.Request_OTP_EVCRequest) As TelvaNix.WinGSPSecondary.Request_OTP_EVCResponse Implements TelvaNix.WinGSPSecondary.GSTWebServiceSoap.Request_OTP_EVC
            Return MyBase.Channel.Request_OTP_EVC(request)
        End Function
        
        ''' <summary>
        ''' Has the same parameter shape as Request_OTP but calls the separate Request_OTP_EVC
        ''' operation and returns its own result field.
        ''' </summary>
        Public Function Request_OTP_EVC(ByVal Details As String, ByVal appkeyl As String, ByVal dummy1 As String) As String
            Dim inValue As TelvaNix.WinGSPSecondary.Request_OTP_EVCRequest = New TelvaNix.WinGSPSecondary.Request_OTP_EVCRequest()
            inValue.Body = New TelvaNix.WinGSPSecondary.Request_OTP_EVCRequestBody()
            inValue.Body.Details = Details
            inValue.Body.appkeyl = appkeyl
            inValue.Body.dummy1 = dummy1
            Dim retVal As TelvaNix.WinGSPSecondary.Request_OTP_EVCResponse = CType(Me,TelvaNix.WinGSPSecondary.GSTWebServiceSoap).Request_OTP_EVC(inValue)
            Return retVal.Body.Request_OTP_EVCResult
        End Function
        
        ''' <summary>
        ''' Passes the request object straight to the channel.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function getpreferene(ByVal request As TelvaNix.WinGSPSecondary.getprefereneRequest) As TelvaNix.WinGSPSecondary.getprefereneResponse Implements TelvaNix.WinGSPSecondary.GSTWebServiceSoap.getpreferene
            Return MyBase.Channel.getpreferene(request)
        End Function
        
        ''' <summary>
        ''' Sends two strings and returns getprefereneResult; nothing else from the reply is kept.
        ''' </summary>
        Public Function getpreferene(ByVal Details As String, ByVal dummy1 As String) As String
            Dim inValue As TelvaNix.WinGSPSecondary.getprefereneRequest = New TelvaNix.WinGSPSecondary.getprefereneRequest()
            inValue.Body = New TelvaNix.WinGSPSecondary.getprefereneRequestBody()
            inValue.Body.Details = Details
            inValue.Body.dummy1 = dummy1
            Dim retVal As TelvaNix.WinGSPSecondary.getprefereneResponse = CType(Me,TelvaNix.WinGSPSecondary.GSTWebServiceSoap).getpreferene(inValue)
            Return retVal.Body.getprefereneResult
        End Function
    End Class
End Namespace
