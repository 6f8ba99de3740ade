' Client-side WCF proxies and message contracts for three SOAP services, grouped into the
' OnlineSecondary, ServiceWelrezoSecondary and WinGSPSecondary namespaces. Each client class
' inherits ClientBase over its service contract and exposes each operation twice. One form is an
' interface implementation that takes a whole request message and hands it to the channel. The
' other is a convenience overload that takes plain values, builds the request and its body, copies
' the arguments in, calls the implementation through a cast of Me, and returns the single result
' field of the response body. The message and body classes fix element names, XML namespaces and
' element order on the wire, and the ReqResult data contracts carry the structured results.
Namespace OnlineSecondary
    
    ''' <summary>
    ''' Proxy for the GeneralWebServiceSoap contract. Every call is synchronous and blocks until the
    ''' service replies or the channel fails. As a ClientBase, an instance owns one channel that the
    ''' caller should close, or abort after a failure. Once that channel has faulted, further calls
    ''' on the same instance also fail, so a new client has to be created.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class GeneralWebServiceSoapClient
        Inherits System.ServiceModel.ClientBase(Of TelvaNix.OnlineSecondary.GeneralWebServiceSoap)
        Implements TelvaNix.OnlineSecondary.GeneralWebServiceSoap
        
        ''' <summary>
        ''' Uses the one client endpoint in the application configuration whose contract is
        ''' GeneralWebServiceSoap. ClientBase throws if there is no such endpoint or if there is
        ''' more than one.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Picks the configured endpoint whose name attribute equals endpointConfigurationName, and
        ''' takes both its address and its binding from configuration.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' Keeps the binding and behaviors of the named endpoint but replaces its address with
        ''' remoteAddress, which must parse as an absolute URI.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Same as the string overload, except the address is already an EndpointAddress, so any
        ''' identity or headers built into it go along with it.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Skips configuration entirely. Binding and address are both supplied in code, so no
        ''' config entry is needed for this contract.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Explicit contract member. ClientBase creates and opens Channel on first use, so the
        ''' first call through here also pays for opening it. Advanced browsability hides it from
        ''' IntelliSense, leaving the plain-value overload as the visible entry point.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function UpdateStatusColumn(ByVal request As TelvaNix.OnlineSecondary.UpdateStatusColumnRequest) As TelvaNix.OnlineSecondary.UpdateStatusColumnResponse Implements TelvaNix.OnlineSecondary.GeneralWebServiceSoap.UpdateStatusColumn
            Return MyBase.Channel.UpdateStatusColumn(request)
        End Function
        
        ''' <summary>
        ''' Wraps RequestId and BankUrl into a new request body, sends the message, and returns the
        ''' service's string result exactly as received. Both strings are copied into the body as
        ''' given, including Nothing.
        ''' </summary>
        Public Function UpdateStatusColumn(ByVal RequestId As String, ByVal BankUrl As String) As String
            Dim inValue As TelvaNix.OnlineSecondary.UpdateStatusColumnRequest = New TelvaNix.OnlineSecondary.UpdateStatusColumnRequest()
            inValue.Body = New TelvaNix.OnlineSecondary.UpdateStatusColumnRequestBody()
            inValue.Body.RequestId = RequestId
            inValue.Body.BankUrl = BankUrl
            ' Calling through the interface reaches the class member that carries the matching
            ' Implements clause, which is the message-contract overload above.
            Dim retVal As TelvaNix.OnlineSecondary.UpdateStatusColumnResponse = CType(Me,TelvaNix.OnlineSecondary.GeneralWebServiceSoap).UpdateStatusColumn(inValue)
            ' The result is read through retVal.Body, so a reply that arrives without a body
            ' raises NullReferenceException here instead of returning Nothing.
            Return retVal.Body.UpdateStatusColumnResult
        End Function
        
        ''' <summary>
        ''' Forwards the request message unchanged. Any communication error or SOAP fault surfaces
        ''' from this call as an exception thrown by the channel.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function isUserOK(ByVal request As TelvaNix.OnlineSecondary.isUserOKRequest) As TelvaNix.OnlineSecondary.isUserOKResponse Implements TelvaNix.OnlineSecondary.GeneralWebServiceSoap.isUserOK
            Return MyBase.Channel.isUserOK(request)
        End Function
        
        ''' <summary>
        ''' Copies UserNamestr, PWstr and dummy1 into the body as given. It returns the
        ''' OnlineSecondary ReqResult from the reply without inspecting any of its members, so
        ''' interpreting the result is left to the caller.
        ''' </summary>
        Public Function isUserOK(ByVal UserNamestr As String, ByVal PWstr As String, ByVal dummy1 As String) As TelvaNix.OnlineSecondary.ReqResult
            Dim inValue As TelvaNix.OnlineSecondary.isUserOKRequest = New TelvaNix.OnlineSecondary.isUserOKRequest()
            inValue.Body = New TelvaNix.OnlineSecondary.isUserOKRequestBody()
            inValue.Body.UserNamestr = UserNamestr
            inValue.Body.PWstr = PWstr
            inValue.Body.dummy1 = dummy1
            Dim retVal As TelvaNix.OnlineSecondary.isUserOKResponse = CType(Me,TelvaNix.OnlineSecondary.GeneralWebServiceSoap).isUserOK(inValue)
            Return retVal.Body.isUserOKResult
        End Function
        
        ''' <summary>
        ''' Forwards a returnCurrentDate message. The request carries a body object but no values.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function returnCurrentDate(ByVal request As TelvaNix.OnlineSecondary.returnCurrentDateRequest) As TelvaNix.OnlineSecondary.returnCurrentDateResponse Implements TelvaNix.OnlineSecondary.GeneralWebServiceSoap.returnCurrentDate
            Return MyBase.Channel.returnCurrentDate(request)
        End Function
        
        ''' <summary>
        ''' Sends a request whose body has no fields set and returns the answer as a string. No
        ''' conversion to Date happens here, so callers that need a date must parse the text
        ''' themselves.
        ''' </summary>
        Public Function returnCurrentDate() As String
            Dim inValue As TelvaNix.OnlineSecondary.returnCurrentDateRequest = New TelvaNix.OnlineSecondary.returnCurrentDateRequest()
            inValue.Body = New TelvaNix.OnlineSecondary.returnCurrentDateRequestBody()
            Dim retVal As TelvaNix.OnlineSecondary.returnCurrentDateResponse = CType(Me,TelvaNix.OnlineSecondary.GeneralWebServiceSoap).returnCurrentDate(inValue)
            Return retVal.Body.returnCurrentDateResult
        End Function
        
        ''' <summary>
        ''' Forwards the permission-check message unchanged. No argument validation happens on the
        ''' client side.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function isGST_Form_HvPerm(ByVal request As TelvaNix.OnlineSecondary.isGST_Form_HvPermRequest) As TelvaNix.OnlineSecondary.isGST_Form_HvPermResponse Implements TelvaNix.OnlineSecondary.GeneralWebServiceSoap.isGST_Form_HvPerm
            Return MyBase.Channel.isGST_Form_HvPerm(request)
        End Function
        
        ''' <summary>
        ''' Copies six strings into the body in the order emailID, FormName, GSTIN, dummy1,
        ''' IsSubmitFile, ReqID. IsSubmitFile is a String, not a Boolean, so whatever text the
        ''' caller passes is sent as is.
        ''' </summary>
        Public Function isGST_Form_HvPerm(ByVal emailID As String, ByVal FormName As String, ByVal GSTIN As String, ByVal dummy1 As String, ByVal IsSubmitFile As String, ByVal ReqID As String) As TelvaNix.OnlineSecondary.ReqResult
            Dim inValue As TelvaNix.OnlineSecondary.isGST_Form_HvPermRequest = New TelvaNix.OnlineSecondary.isGST_Form_HvPermRequest()
            inValue.Body = New TelvaNix.OnlineSecondary.isGST_Form_HvPermRequestBody()
            inValue.Body.emailID = emailID
            inValue.Body.FormName = FormName
            inValue.Body.GSTIN = GSTIN
            inValue.Body.dummy1 = dummy1
            inValue.Body.IsSubmitFile = IsSubmitFile
            inValue.Body.ReqID = ReqID
            Dim retVal As TelvaNix.OnlineSecondary.isGST_Form_HvPermResponse = CType(Me,TelvaNix.OnlineSecondary.GeneralWebServiceSoap).isGST_Form_HvPerm(inValue)
            Return retVal.Body.isGST_Form_HvPermResult
        End Function
        
        ''' <summary>
        ''' Forwards a ReturnUrl message on the GeneralWebServiceSoap contract.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function ReturnUrl(ByVal request As TelvaNix.OnlineSecondary.ReturnUrlRequest) As TelvaNix.OnlineSecondary.ReturnUrlResponse Implements TelvaNix.OnlineSecondary.GeneralWebServiceSoap.ReturnUrl
            Return MyBase.Channel.ReturnUrl(request)
        End Function
        
        ''' <summary>
        ''' Takes no arguments. The request carries an empty body, and the result comes back as the
        ''' structured OnlineSecondary ReqResult, not as a plain string.
        ''' </summary>
        Public Function ReturnUrl() As TelvaNix.OnlineSecondary.ReqResult
            Dim inValue As TelvaNix.OnlineSecondary.ReturnUrlRequest = New TelvaNix.OnlineSecondary.ReturnUrlRequest()
            inValue.Body = New TelvaNix.OnlineSecondary.ReturnUrlRequestBody()
            Dim retVal As TelvaNix.OnlineSecondary.ReturnUrlResponse = CType(Me,TelvaNix.OnlineSecondary.GeneralWebServiceSoap).ReturnUrl(inValue)
            Return retVal.Body.ReturnUrlResult
        End Function
        
        ''' <summary>
        ''' Forwards a CheckPayStatus message unchanged.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function CheckPayStatus(ByVal request As TelvaNix.OnlineSecondary.CheckPayStatusRequest) As TelvaNix.OnlineSecondary.CheckPayStatusResponse Implements TelvaNix.OnlineSecondary.GeneralWebServiceSoap.CheckPayStatus
            Return MyBase.Channel.CheckPayStatus(request)
        End Function
        
        ''' <summary>
        ''' Sends sl_no and Renewreg as text and returns the status string as received. This method
        ''' does not interpret the returned value in any way.
        ''' </summary>
        Public Function CheckPayStatus(ByVal sl_no As String, ByVal Renewreg As String) As String
            Dim inValue As TelvaNix.OnlineSecondary.CheckPayStatusRequest = New TelvaNix.OnlineSecondary.CheckPayStatusRequest()
            inValue.Body = New TelvaNix.OnlineSecondary.CheckPayStatusRequestBody()
            inValue.Body.sl_no = sl_no
            inValue.Body.Renewreg = Renewreg
            Dim retVal As TelvaNix.OnlineSecondary.CheckPayStatusResponse = CType(Me,TelvaNix.OnlineSecondary.GeneralWebServiceSoap).CheckPayStatus(inValue)
            Return retVal.Body.CheckPayStatusResult
        End Function
        
        ''' <summary>
        ''' Forwards a ReturnWebDetailsTolocal message unchanged.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function ReturnWebDetailsTolocal(ByVal request As TelvaNix.OnlineSecondary.ReturnWebDetailsTolocalRequest) As TelvaNix.OnlineSecondary.ReturnWebDetailsTolocalResponse Implements TelvaNix.OnlineSecondary.GeneralWebServiceSoap.ReturnWebDetailsTolocal
            Return MyBase.Channel.ReturnWebDetailsTolocal(request)
        End Function
        
        ''' <summary>
        ''' Sends RequestId and value and returns the reply's ReqResult as is.
        ''' </summary>
        Public Function ReturnWebDetailsTolocal(ByVal RequestId As String, ByVal value As String) As TelvaNix.OnlineSecondary.ReqResult
            Dim inValue As TelvaNix.OnlineSecondary.ReturnWebDetailsTolocalRequest = New TelvaNix.OnlineSecondary.ReturnWebDetailsTolocalRequest()
            inValue.Body = New TelvaNix.OnlineSecondary.ReturnWebDetailsTolocalRequestBody()
            inValue.Body.RequestId = RequestId
            inValue.Body.value = value
            Dim retVal As TelvaNix.OnlineSecondary.ReturnWebDetailsTolocalResponse = CType(Me,TelvaNix.OnlineSecondary.GeneralWebServiceSoap).ReturnWebDetailsTolocal(inValue)
            Return retVal.Body.ReturnWebDetailsTolocalResult
        End Function
        
        ''' <summary>
        ''' Forwards a GetUserDetailsToLocal message unchanged.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetUserDetailsToLocal(ByVal request As TelvaNix.OnlineSecondary.GetUserDetailsToLocalRequest) As TelvaNix.OnlineSecondary.GetUserDetailsToLocalResponse Implements TelvaNix.OnlineSecondary.GeneralWebServiceSoap.GetUserDetailsToLocal
            Return MyBase.Channel.GetUserDetailsToLocal(request)
        End Function
        
        ''' <summary>
        ''' Same shape as ReturnWebDetailsTolocal: RequestId and value go in and a ReqResult comes
        ''' out. Only the operation and its message types differ, so swapping one call for the other
        ''' still compiles but reaches a different service operation.
        ''' </summary>
        Public Function GetUserDetailsToLocal(ByVal RequestId As String, ByVal value As String) As TelvaNix.OnlineSecondary.ReqResult
            Dim inValue As TelvaNix.OnlineSecondary.GetUserDetailsToLocalRequest = New TelvaNix.OnlineSecondary.GetUserDetailsToLocalRequest()
            inValue.Body = New TelvaNix.OnlineSecondary.GetUserDetailsToLocalRequestBody()
            inValue.Body.RequestId = RequestId
            inValue.Body.value = value
            Dim retVal As TelvaNix.OnlineSecondary.GetUserDetailsToLocalResponse = CType(Me,TelvaNix.OnlineSecondary.GeneralWebServiceSoap).GetUserDetailsToLocal(inValue)
            Return retVal.Body.GetUserDetailsToLocalResult
        End Function
        
        ''' <summary>
        ''' Forwards a WEBfeatureBlockmsg message unchanged.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function WEBfeatureBlockmsg(ByVal request As TelvaNix.OnlineSecondary.WEBfeatureBlockmsgRequest) As TelvaNix.OnlineSecondary.WEBfeatureBlockmsgResponse Implements TelvaNix.OnlineSecondary.GeneralWebServiceSoap.WEBfeatureBlockmsg
            Return MyBase.Channel.WEBfeatureBlockmsg(request)
        End Function
        
        ''' <summary>
        ''' Parameterless. It sends an empty body and returns the text result exactly as received.
        ''' </summary>
        Public Function WEBfeatureBlockmsg() As String
            Dim inValue As TelvaNix.OnlineSecondary.WEBfeatureBlockmsgRequest = New TelvaNix.OnlineSecondary.WEBfeatureBlockmsgRequest()
            inValue.Body = New TelvaNix.OnlineSecondary.WEBfeatureBlockmsgRequestBody()
            Dim retVal As TelvaNix.OnlineSecondary.WEBfeatureBlockmsgResponse = CType(Me,TelvaNix.OnlineSecondary.GeneralWebServiceSoap).WEBfeatureBlockmsg(inValue)
            Return retVal.Body.WEBfeatureBlockmsgResult
        End Function
        
        ''' <summary>
        ''' Implements the contract's get_welrezo_webconfig_value under a prefixed name. The only
        ''' public member called get_welrezo_webconfig_value is the two-string overload below, so
        ''' the message form is reached either by this prefixed name or through the interface.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function OnlineSecondary_GeneralWebServiceSoap_get_welrezo_webconfig_value(ByVal request As TelvaNix.OnlineSecondary.get_welrezo_webconfig_valueRequest) As TelvaNix.OnlineSecondary.get_welrezo_webconfig_valueResponse Implements TelvaNix.OnlineSecondary.GeneralWebServiceSoap.get_welrezo_webconfig_value
            Return MyBase.Channel.get_welrezo_webconfig_value(request)
        End Function
        
        ''' <summary>
        ''' Sends webconfig_name together with dummy1 and returns the looked-up value as a string.
        ''' </summary>
        Public Function get_welrezo_webconfig_value(ByVal webconfig_name As String, ByVal dummy1 As String) As String
            Dim inValue As TelvaNix.OnlineSecondary.get_welrezo_webconfig_valueRequest = New TelvaNix.OnlineSecondary.get_welrezo_webconfig_valueRequest()
            inValue.Body = New TelvaNix.OnlineSecondary.get_welrezo_webconfig_valueRequestBody()
            inValue.Body.webconfig_name = webconfig_name
            inValue.Body.dummy1 = dummy1
            ' Because the names differ, this interface cast is the route from the plain overload
            ' to the prefixed implementation above.
            Dim retVal As TelvaNix.OnlineSecondary.get_welrezo_webconfig_valueResponse = CType(Me,TelvaNix.OnlineSecondary.GeneralWebServiceSoap).get_welrezo_webconfig_value(inValue)
            Return retVal.Body.get_welrezo_webconfig_valueResult
        End Function
    End Class
    
End Namespace

Namespace ServiceWelrezoSecondary
    
    ''' <summary>
    ''' Data contract for the structured results of NavigateServerSoap calls, carrying URL_QM and
    ''' RETURNVAL. On the wire it is named ReqResult in the namespace given here, and the service
    ''' must use that same name and namespace for either element to be read. Elements the class does
    ''' not declare are kept in ExtensionData and written back out if the object is serialized
    ''' again.
    ''' </summary>
    <Global.System.SerializableAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"), _
     Global.System.Runtime.Serialization.DataContractAttribute(Name:="ReqResult", [Namespace]:="https://service.welrezo.example"), _
     Global.System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Class ReqResult
        Inherits Object
        Implements Global.System.Runtime.Serialization.IExtensibleDataObject, Global.System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' NonSerialized keeps extension data out of formatters driven by SerializableAttribute.
        ''' DataContractSerializer handles this field through IExtensibleDataObject instead.
        ''' </summary>
        <Global.System.NonSerialized()> _
        Private extensionDataField As Global.System.Runtime.Serialization.ExtensionDataObject

        ''' <summary>
        ''' OptionalField lets formatters that honour SerializableAttribute read streams that lack
        ''' this field. In that case the field stays Nothing.
        ''' </summary>
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private URL_QMField As String

        ''' <summary>
        ''' Optional in the same way as URL_QMField, so a stream without it leaves the value
        ''' Nothing.
        ''' </summary>
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private RETURNVALField As String

        ''' <summary>
        ''' Browsable(false) hides this property from property grids. It exists only to round-trip
        ''' unknown elements.
        ''' </summary>
        <Global.System.ComponentModel.BrowsableAttribute(false)> _
        Public Property ExtensionData() As Global.System.Runtime.Serialization.ExtensionDataObject Implements Global.System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property

        ''' <summary>
        ''' Has no Order, so it is written before RETURNVAL, which has Order 1. With
        ''' EmitDefaultValue false, a Nothing value produces no element at all.
        ''' </summary>
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false)> _
        Public Property URL_QM() As String
            Get
                Return Me.URL_QMField
            End Get
            Set
                ' The check compares references, not text. Assigning the same String instance
                ' again is ignored. Assigning a different instance with equal text, for example
                ' "x" followed by New String("x"c, 1), still replaces the field and raises
                ' PropertyChanged.
                If (Object.ReferenceEquals(Me.URL_QMField, value) = false) Then
                    Me.URL_QMField = value
                    Me.RaisePropertyChanged("URL_QM")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Order 1 places this element after URL_QM. DataContractSerializer expects that sequence,
        ''' so an element arriving out of order is not bound to this property and ends up in
        ''' ExtensionData.
        ''' </summary>
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)> _
        Public Property RETURNVAL() As String
            Get
                Return Me.RETURNVALField
            End Get
            Set
                ' Uses the same reference-equality guard as URL_QM, so a new String with equal
                ' text still counts as a change.
                If (Object.ReferenceEquals(Me.RETURNVALField, value) = false) Then
                    Me.RETURNVALField = value
                    Me.RaisePropertyChanged("RETURNVAL")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Raised only from the two data-member setters, with the property name as its argument.
        ''' Changes to ExtensionData do not raise it.
        ''' </summary>
        Public Event PropertyChanged As Global.System.ComponentModel.PropertyChangedEventHandler Implements Global.System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' In VB, RaiseEvent does nothing when no handler is attached, so the setters need no
        ''' Nothing check. Because the method is Protected, a derived class can raise the event for
        ''' its own properties.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New Global.System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    ''' <summary>
    ''' Message contract for REturnQM_URL. IsWrapped false means no extra wrapper element is added:
    ''' the body element named REturnQM_URL, in the service namespace, sits directly in the SOAP
    ''' body and holds the dummy1 element.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class REturnQM_URLRequest
        
        '''<summary>
        '''The body of the message.
        '''</summary>
        <Global.System.ServiceModel.MessageBodyMemberAttribute(Name:="REturnQM_URL", [Namespace]:="https://service.welrezo.example", Order:=0)>  _
        Public Body As ServiceWelrezoSecondary.REturnQM_URLRequestBody
        
        ''' <summary>
        ''' Leaves Body as Nothing. The body must be set before sending, as REturnQM_URL on
        ''' NavigateServerSoapClient does.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Stores the given body by reference, so later changes to that object before sending are
        ''' what goes out.
        ''' </summary>
        Public Sub New(ByVal Body As ServiceWelrezoSecondary.REturnQM_URLRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    '''<summary>
    '''The body of the message.
    '''</summary>
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.Runtime.Serialization.DataContractAttribute([Namespace]:="https://service.welrezo.example")>  _
    Public Class REturnQM_URLRequestBody
        
        '''<summary>
        '''Original name: dummy1
        '''</summary>
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public dummy1 As String
        
        ''' <summary>
        ''' Leaves dummy1 as Nothing. Because EmitDefaultValue is false, such a body is sent as an
        ''' empty REturnQM_URL element with no dummy1 child.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Sets the body's only member, which has Order 0 in the service namespace.
        ''' </summary>
        Public Sub New(ByVal dummy1 As String)
            MyBase.New
            Me.dummy1 = dummy1
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply message for REturnQM_URL. Its body is read from the element REturnQM_URLResponse in
    ''' the service namespace, again with no extra wrapper.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class REturnQM_URLResponse
        
        '''<summary>
        '''The body of the message.
        '''</summary>
        <Global.System.ServiceModel.MessageBodyMemberAttribute(Name:="REturnQM_URLResponse", [Namespace]:="https://service.welrezo.example", Order:=0)>  _
        Public Body As ServiceWelrezoSecondary.REturnQM_URLResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Stores the body by reference. This is used by code that builds a reply itself rather
        ''' than receiving one.
        ''' </summary>
        Public Sub New(ByVal Body As ServiceWelrezoSecondary.REturnQM_URLResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    '''<summary>
    '''The body of the message.
    '''</summary>
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.Runtime.Serialization.DataContractAttribute([Namespace]:="https://service.welrezo.example")>  _
    Public Class REturnQM_URLResponseBody
        
        '''<summary>
        '''Original name: REturnQM_URLResult
        '''</summary>
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public REturnQM_URLResult As TelvaNix.ServiceWelrezoSecondary.ReqResult
        
        ''' <summary>
        ''' DataContractSerializer does not call constructors when it reads a reply. This one
        ''' therefore matters only for code that builds a response body itself, and it leaves the
        ''' result Nothing.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Holds the same ServiceWelrezoSecondary ReqResult class that ReturnUrlResponseBody uses,
        ''' so both NavigateServerSoap operations return URL_QM and RETURNVAL in one shape.
        ''' </summary>
        Public Sub New(ByVal REturnQM_URLResult As TelvaNix.ServiceWelrezoSecondary.ReqResult)
            MyBase.New
            Me.REturnQM_URLResult = REturnQM_URLResult
        End Sub
    End Class
    
    ''' <summary>
    ''' Unwrapped request message for ReturnUrl. Its body element is ReturnUrl in the service
    ''' namespace.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class ReturnUrlRequest
        
        '''<summary>
        '''The body of the message.
        '''</summary>
        <Global.System.ServiceModel.MessageBodyMemberAttribute(Name:="ReturnUrl", [Namespace]:="https://service.welrezo.example", Order:=0)>  _
        Public Body As ServiceWelrezoSecondary.ReturnUrlRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Stores the body by reference. An empty body object is enough, because the body has no
        ''' members.
        ''' </summary>
        Public Sub New(ByVal Body As ServiceWelrezoSecondary.ReturnUrlRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    '''<summary>
    '''The body of the message.
    '''</summary>
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.Runtime.Serialization.DataContractAttribute()>  _
    Public Class ReturnUrlRequestBody
        
        ''' <summary>
        ''' Has no data members, so the ReturnUrl element goes out empty. Its element name and
        ''' namespace come from the MessageBodyMember on ReturnUrlRequest.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
    End Class
    
    ''' <summary>
    ''' Unwrapped reply message for ReturnUrl. Its body element is ReturnUrlResponse in the service
    ''' namespace.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class ReturnUrlResponse
        
        '''<summary>
        '''The body of the message.
        '''</summary>
        <Global.System.ServiceModel.MessageBodyMemberAttribute(Name:="ReturnUrlResponse", [Namespace]:="https://service.welrezo.example", Order:=0)>  _
        Public Body As ServiceWelrezoSecondary.ReturnUrlResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Stores the body by reference for code that builds a reply itself.
        ''' </summary>
        Public Sub New(ByVal Body As ServiceWelrezoSecondary.ReturnUrlResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    '''<summary>
    '''The body of the message.
    '''</summary>
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.Runtime.Serialization.DataContractAttribute([Namespace]:="https://service.welrezo.example")>  _
    Public Class ReturnUrlResponseBody
        
        '''<summary>
        '''Original name: ReturnUrlResult
        '''</summary>
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public ReturnUrlResult As ReqResult
        
        ''' <summary>
        ''' Leaves ReturnUrlResult as Nothing. As with the other body classes, the serializer does
        ''' not call this constructor when reading a reply.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' The unqualified ReqResult resolves to the class declared in this namespace, not to the
        ''' OnlineSecondary or WinGSPSecondary class of the same name.
        ''' </summary>
        Public Sub New(ByVal ReturnUrlResult As ReqResult)
            MyBase.New
            Me.ReturnUrlResult = ReturnUrlResult
        End Sub
    End Class
    
    ''' <summary>
    ''' Proxy for NavigateServerSoap, built the same way as GeneralWebServiceSoapClient. It has five
    ''' constructors for choosing how the endpoint is configured. For each of its two operations it
    ''' offers a message-contract implementation and a plain-value overload.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class NavigateServerSoapClient
        Inherits Global.System.ServiceModel.ClientBase(Of ServiceWelrezoSecondary.NavigateServerSoap)
        Implements ServiceWelrezoSecondary.NavigateServerSoap
        
        ''' <summary>
        ''' Needs exactly one configured client endpoint for the NavigateServerSoap contract.
        ''' Otherwise ClientBase throws.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Selects the endpoint by its configured name and takes both address and binding from it.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' remoteAddress replaces only the address of the named endpoint. The binding still comes
        ''' from configuration.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As Global.System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Binding and address are given in code, so this overload works without any configuration
        ''' entry.
        ''' </summary>
        Public Sub New(ByVal binding As Global.System.ServiceModel.Channels.Binding, ByVal remoteAddress As Global.System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Implements REturnQM_URL under a prefixed name, which leaves the plain-value overload
        ''' below as the only public member called REturnQM_URL.
        ''' </summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function ServiceWelrezoSecondary_NavigateServerSoap_REturnQM_URL(ByVal request As ServiceWelrezoSecondary.REturnQM_URLRequest) As ServiceWelrezoSecondary.REturnQM_URLResponse Implements ServiceWelrezoSecondary.NavigateServerSoap.REturnQM_URL
            Return MyBase.Channel.REturnQM_URL(request)
        End Function
        
        ''' <summary>
        ''' Sends dummy1 as the body's only value and returns the reply's ReqResult as it was
        ''' deserialized. Because of EmitDefaultValue false, URL_QM or RETURNVAL is Nothing when the
        ''' service omits that element.
        ''' </summary>
        Public Function REturnQM_URL(ByVal dummy1 As String) As ServiceWelrezoSecondary.ReqResult
            Dim inValue As ServiceWelrezoSecondary.REturnQM_URLRequest = New ServiceWelrezoSecondary.REturnQM_URLRequest
            inValue.Body = New ServiceWelrezoSecondary.REturnQM_URLRequestBody
            inValue.Body.dummy1 = dummy1
            ' The interface member REturnQM_URL maps to the prefixed implementation above, so this
            ' cast is how the plain overload reaches it.
            Dim retVal As ServiceWelrezoSecondary.REturnQM_URLResponse = CType(Me,ServiceWelrezoSecondary.NavigateServerSoap).REturnQM_URL(inValue)
            Return retVal.Body.REturnQM_URLResult
        End Function
        
        ''' <summary>
        ''' Forwards a ReturnUrl message on the NavigateServerSoap contract through this client's
        ''' own channel.
        ''' </summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function ReturnUrl(ByVal request As ServiceWelrezoSecondary.ReturnUrlRequest) As ServiceWelrezoSecondary.ReturnUrlResponse Implements ServiceWelrezoSecondary.NavigateServerSoap.ReturnUrl
            Return MyBase.Channel.ReturnUrl(request)
        End Function
        
        ''' <summary>
        ''' Returns ServiceWelrezoSecondary.ReqResult, not the ReqResult returned by
        ''' GeneralWebServiceSoapClient.ReturnUrl. The two calls share a name, but they are separate
        ''' operations on different clients with unrelated result types.
        ''' </summary>
        Public Function ReturnUrl() As ServiceWelrezoSecondary.ReqResult
            Dim inValue As ServiceWelrezoSecondary.ReturnUrlRequest = New ServiceWelrezoSecondary.ReturnUrlRequest
            inValue.Body = New ServiceWelrezoSecondary.ReturnUrlRequestBody
            ' Goes through the NavigateServerSoap interface, so the call lands on the Implements
            ' member of this class.
            Dim retVal As ServiceWelrezoSecondary.ReturnUrlResponse = CType(Me,ServiceWelrezoSecondary.NavigateServerSoap).ReturnUrl(inValue)
            ' Returns the result exactly as deserialized. There is no fallback value when the
            ' reply omits ReturnUrlResult.
            Return retVal.Body.ReturnUrlResult
        End Function
    End Class
    
End Namespace

Namespace WinGSPSecondary
    
    ''' <summary>
    ''' Carries only RETURNVAL, with no URL_QM, unlike the ReqResult in ServiceWelrezoSecondary. It
    ''' is bound to the namespace given in this attribute, and that namespace must match the
    ''' service's for any element to be read.
    ''' </summary>
    <Global.System.SerializableAttribute(), _
     Global.System.Runtime.Serialization.DataContractAttribute(Name:="ReqResult", [Namespace]:="GSTupdatetoSQL.welrezo.example"), _
     Global.System.Diagnostics.DebuggerStepThroughAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")> _
    Public Class ReqResult
        Inherits Object
        Implements Global.System.Runtime.Serialization.IExtensibleDataObject, Global.System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' Kept out of formatters driven by SerializableAttribute. DataContractSerializer fills it
        ''' through ExtensionData whenever a reply carries elements this class does not declare,
        ''' such as a URL_QM element.
        ''' </summary>
        <Global.System.NonSerialized()> _
        Private extensionDataField As Global.System.Runtime.Serialization.ExtensionDataObject

        ''' <summary>
        ''' OptionalField keeps SerializableAttribute streams that lack this field readable. In that
        ''' case the field stays Nothing.
        ''' </summary>
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private RETURNVALField As String

        ''' <summary>
        ''' Hidden from property grids. It exists only so that undeclared elements survive a read
        ''' and a later write.
        ''' </summary>
        <Global.System.ComponentModel.BrowsableAttribute(false)> _
        Public Property ExtensionData() As Global.System.Runtime.Serialization.ExtensionDataObject Implements Global.System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property

        ''' <summary>
        ''' This is the only data member and it has no Order, so element position cannot be a
        ''' problem. A Nothing value is left out of the XML.
        ''' </summary>
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false)> _
        Public Property RETURNVAL() As String
            Get
                Return Me.RETURNVALField
            End Get
            Set
                ' Compares references, so a new String with the same text still counts as a change
                ' and raises PropertyChanged for RETURNVAL.
                If (Object.ReferenceEquals(Me.RETURNVALField, value) = false) Then
                    Me.RETURNVALField = value
                    Me.RaisePropertyChanged("RETURNVAL")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Raised only by the RETURNVAL setter.
        ''' </summary>
        Public Event PropertyChanged As Global.System.ComponentModel.PropertyChangedEventHandler Implements Global.System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' RaiseEvent does nothing when no handler is attached, so this can be called at any time.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New Global.System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Unwrapped request message for GSTupdate. Its body element GSTupdate is in the GSTupdatetoSQL
    ''' namespace. The child elements take their namespace from the body class's DataContract, which
    ''' here is the same one.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class GSTupdateRequest
        
        '''<summary>
        '''The body of the message.
        '''</summary>
        <Global.System.ServiceModel.MessageBodyMemberAttribute(Name:="GSTupdate", [Namespace]:="GSTupdatetoSQL.welrezo.example", Order:=0)>  _
        Public Body As TelvaNix.WinGSPSecondary.GSTupdateRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Stores the body by reference. Its byte array is not copied either, so edits the caller
        ''' makes before sending are what goes out.
        ''' </summary>
        Public Sub New(ByVal Body As TelvaNix.WinGSPSecondary.GSTupdateRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    '''<summary>
    '''The body of the message.
    '''</summary>
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.Runtime.Serialization.DataContractAttribute([Namespace]:="GSTupdatetoSQL.welrezo.example")>  _
    Public Class GSTupdateRequestBody
        
        '''<summary>
        '''Original name: Details
        '''</summary>
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public Details As String
        
        '''<summary>
        '''Original name: filecontent
        '''</summary>
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public filecontent() As Byte
        
        '''<summary>
        '''Original name: dummy1
        '''</summary>
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public dummy1 As String
        
        '''<summary>
        '''Original name: ack
        '''</summary>
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
        Public ack As String
        
        '''<summary>
        '''Original name: ReturnKey
        '''</summary>
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=4)>  _
        Public ReturnKey As String
        
        '''<summary>
        '''Original name: DetailsFromWeb
        '''</summary>
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=5)>  _
        Public DetailsFromWeb As String
        
        ''' <summary>
        ''' Leaves all six members Nothing. With EmitDefaultValue false each Nothing member is
        ''' omitted, so a default body sends an empty GSTupdate element.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Members go out in Order 0 to 5: Details, filecontent, dummy1, ack, ReturnKey,
        ''' DetailsFromWeb. DataContractSerializer writes filecontent as base64, so a 3-byte array
        ''' becomes 4 characters. A Nothing array is left out entirely, while a zero-length array is
        ''' still sent as an empty element.
        ''' </summary>
        Public Sub New(ByVal Details As String, ByVal filecontent() As Byte, ByVal dummy1 As String, ByVal ack As String, ByVal ReturnKey As String, ByVal DetailsFromWeb As String)
            MyBase.New
            Me.Details = Details
            Me.filecontent = filecontent
            Me.dummy1 = dummy1
            Me.ack = ack
            Me.ReturnKey = ReturnKey
            Me.DetailsFromWeb = DetailsFromWeb
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply message for GSTupdate. Its body element GSTupdateResponse is read from the same
    ''' namespace as the request.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class GSTupdateResponse
        
        '''<summary>
        '''The body of the message.
        '''</summary>
        <Global.System.ServiceModel.MessageBodyMemberAttribute(Name:="GSTupdateResponse", [Namespace]:="GSTupdatetoSQL.welrezo.example", Order:=0)>  _
        Public Body As TelvaNix.WinGSPSecondary.GSTupdateResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Stores the body by reference for code that builds a reply itself.
        ''' </summary>
        Public Sub New(ByVal Body As TelvaNix.WinGSPSecondary.GSTupdateResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    '''<summary>
    '''The body of the message.
    '''</summary>
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.Runtime.Serialization.DataContractAttribute([Namespace]:="GSTupdatetoSQL.welrezo.example")>  _
    Public Class GSTupdateResponseBody
        
        '''<summary>
        '''Original name: GSTupdateResult
        '''</summary>
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public GSTupdateResult As String
        
        '''<summary>
        '''Original name: ack
        '''</summary>
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public ack As String
        
        '''<summary>
        '''Original name: ReturnKey
        '''</summary>
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public ReturnKey As String
        
        '''<summary>
        '''Original name: DetailsFromWeb
        '''</summary>
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
        Public DetailsFromWeb As String
        
        ''' <summary>
        ''' ack, ReturnKey and DetailsFromWeb appear here at Orders 1 to 3, and in the request at
        ''' Orders 3 to 5. Values the service sends for them arrive only in this response body. The
        ''' request body object is never updated by the call.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' GSTupdateResult is first at Order 0, followed by ack, ReturnKey and DetailsFromWeb in
        ''' that order. This sequence must match the reply for each element to bind.
        ''' </summary>
        Public Sub New(ByVal GSTupdateResult As String, ByVal ack As String, ByVal ReturnKey As String, ByVal DetailsFromWeb As String)
            MyBase.New
            Me.GSTupdateResult = GSTupdateResult
            Me.ack = ack
            Me.ReturnKey = ReturnKey
            Me.DetailsFromWeb = DetailsFromWeb
        End Sub
    End Class
    
    ''' <summary>
    ''' Unwrapped request message for Request_OTP. Its body element Request_OTP is in the
    ''' GSTupdatetoSQL namespace.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class Request_OTPRequest
        
        '''<summary>
        '''The body of the message.
        '''</summary>
        <Global.System.ServiceModel.MessageBodyMemberAttribute(Name:="Request_OTP", [Namespace]:="GSTupdatetoSQL.welrezo.example", Order:=0)>  _
        Public Body As TelvaNix.WinGSPSecondary.Request_OTPRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Stores the body by reference. The body must be set before sending, or no Request_OTP
        ''' element is produced.
        ''' </summary>
        Public Sub New(ByVal Body As TelvaNix.WinGSPSecondary.Request_OTPRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    '''<summary>
    '''The body of the message.
    '''</summary>
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.Runtime.Serialization.DataContractAttribute([Namespace]:="GSTupdatetoSQL.welrezo.example")>  _
    Public Class Request_OTPRequestBody
        
        '''<summary>
        '''Original name: Details
        '''</summary>
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public Details As String
        
        '''<summary>
        '''Original name: appkeyl
        '''</summary>
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public appkeyl As String
        
        '''<summary>
        '''Original name: dummy1
        '''</summary>
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public dummy1 As String
        
        ''' <summary>
        ''' Leaves Details, appkeyl and dummy1 Nothing. Each of them is omitted from the Request_OTP
        ''' element until it is set.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' The Order values 0 to 2 fix the wire sequence as Details, appkeyl, dummy1, which matches
        ''' the parameter order here. Renaming a parameter changes nothing on the wire, because the
        ''' element names come from the field names.
        ''' </summary>
        Public Sub New(ByVal Details As String, ByVal appkeyl As String, ByVal dummy1 As String)
            MyBase.New
            Me.Details = Details
            Me.appkeyl = appkeyl
            Me.dummy1 = dummy1
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply message for Request_OTP. Its body element Request_OTPResponse is read from the same
    ''' GSTupdatetoSQL namespace, with no extra wrapper.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class Request_OTPResponse
        
        '''<summary>
        '''The body of the message.
        '''</summary>
        <Global.System.ServiceModel.MessageBodyMemberAttribute(Name:="Request_OTPResponse", [Namespace]:="GSTupdatetoSQL.welrezo.example", Order:=0)>  _
        Public Body As TelvaNix.WinGSPSecondary.Request_OTPResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Stores the body by reference for code that builds a reply itself.
        ''' </summary>
        Public Sub New(ByVal Body As TelvaNix.WinGSPSecondary.Request_OTPResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
End Namespace
