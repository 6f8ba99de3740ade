' Defines the SOAP client for a remote return-upload service, along with the message classes it
' exchanges. Each operation has a Request/Response pair of unwrapped message contracts, and each
' of those holds one Body member that names the SOAP body element. Each Body class is serialized
' by DataContractSerializer, with its fields written in Order sequence.
' ReturnUploadCountSoapClient exposes every operation twice: an interface implementation that
' hands the whole message to the WCF channel, and a public convenience method. The convenience
' method fills a new Body from plain arguments, calls through the interface, then unpacks the
' result and any in/out values. Calls are synchronous, so each one blocks until the reply arrives
' or the channel throws.
Namespace winInSecondary
''' <summary>
''' Response body for ChecKBatch_GiveFVUmsg. DebuggerStepThrough makes the debugger step over its
''' members, and EditorBrowsable Advanced can hide it from IntelliSense.
''' </summary>
<System.ComponentModel.EditorBrowsableAttribute(ComponentModel.EditorBrowsableState.Advanced), System.Runtime.Serialization.DataContractAttribute([Namespace]:="returnuploadcnt.welrezo.in"), System.Diagnostics.DebuggerStepThrough(), System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")> _
Public Class ChecKBatch_GiveFVUmsgResponseBody

    ''' <summary>
    ''' EmitDefaultValue:=false leaves the element out when the result is Nothing, and a reply
    ''' without the element deserializes back to Nothing.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)> _
    Public ChecKBatch_GiveFVUmsgResult As ReqResult

    ''' <summary>
    ''' Empty constructor for callers who set the result field afterwards.
    ''' </summary>
    Public Sub New()
        MyBase.New
    End Sub

    ''' <summary>
    ''' Fills the single result field in one step.
    ''' </summary>
    Public Sub New(ByVal ChecKBatch_GiveFVUmsgResult As ReqResult)
        MyBase.New
        Me.ChecKBatch_GiveFVUmsgResult = ChecKBatch_GiveFVUmsgResult
    End Sub
End Class
''' <summary>
''' IsWrapped:=false puts the Body element directly inside the SOAP body, with no extra wrapper
''' element around it.
''' </summary>
<System.ServiceModel.MessageContractAttribute(IsWrapped:=false), System.Diagnostics.DebuggerStepThrough(), System.ComponentModel.EditorBrowsableAttribute(ComponentModel.EditorBrowsableState.Advanced), System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")> _
Public Class verify_rep_passwordRequest

    ''' <summary>
    ''' The Name verify_rep_password becomes the body element name, so it has to match the operation
    ''' element the service expects.
    ''' </summary>
    <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="returnuploadcnt.welrezo.in", Name:="verify_rep_password", Order:=0)> _
    Public Body As verify_rep_passwordRequestBody

    Public Sub New()
        MyBase.New
    End Sub

    ''' <summary>
    ''' Wraps an already built body, whereas the convenience method sets Body after using the empty
    ''' constructor.
    ''' </summary>
    Public Sub New(ByVal Body As verify_rep_passwordRequestBody)
        MyBase.New
        Me.Body = Body
    End Sub
End Class
''' <summary>
''' Request parameters for verify_rep_password, written as child elements in Order 0, 1, 2.
''' </summary>
<System.Diagnostics.DebuggerStepThrough(), System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), System.Runtime.Serialization.DataContractAttribute([Namespace]:="returnuploadcnt.welrezo.in"), System.ComponentModel.EditorBrowsableAttribute(ComponentModel.EditorBrowsableState.Advanced)> _
Public Class verify_rep_passwordRequestBody

    ''' <summary>
    ''' Sent as a plain string field; when it is Nothing, EmitDefaultValue:=false drops the element.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)> _
    Public repPW As String

    ''' <summary>
    ''' repname and typeofsale also come back in the response, which is how the client hands new
    ''' values back through its ByRef arguments.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)> _
    Public repname As String

    <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)> _
    Public typeofsale As String

    Public Sub New()
        MyBase.New
    End Sub

    ''' <summary>
    ''' Argument order matches the Order values of the fields.
    ''' </summary>
    Public Sub New(ByVal repPW As String, ByVal repname As String, ByVal typeofsale As String)
        MyBase.New
        Me.repPW = repPW
        Me.repname = repname
        Me.typeofsale = typeofsale
    End Sub
End Class
''' <summary>
''' Reply message for verify_rep_password, unwrapped in the same way as its request.
''' </summary>
<System.ServiceModel.MessageContractAttribute(IsWrapped:=false), System.Diagnostics.DebuggerStepThrough(), System.ComponentModel.EditorBrowsableAttribute(ComponentModel.EditorBrowsableState.Advanced), System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")> _
Public Class verify_rep_passwordResponse

    ''' <summary>
    ''' The reply's body element has to carry the name verify_rep_passwordResponse to bind to this
    ''' member.
    ''' </summary>
    <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="returnuploadcnt.welrezo.in", Name:="verify_rep_passwordResponse", Order:=0)> _
    Public Body As verify_rep_passwordResponseBody

    Public Sub New()
        MyBase.New
    End Sub

    Public Sub New(ByVal Body As verify_rep_passwordResponseBody)
        MyBase.New
        Me.Body = Body
    End Sub
End Class
<System.Diagnostics.DebuggerStepThrough(), System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), System.Runtime.Serialization.DataContractAttribute([Namespace]:="returnuploadcnt.welrezo.in"), System.ComponentModel.EditorBrowsableAttribute(ComponentModel.EditorBrowsableState.Advanced)> _
Public Class verify_rep_passwordResponseBody

    ''' <summary>
    ''' Order:=0 places the result ahead of the echoed repname and typeofsale values.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)> _
    Public verify_rep_passwordResult As String

    <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)> _
    Public repname As String

    <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)> _
    Public typeofsale As String

    Public Sub New()
        MyBase.New
    End Sub

    ''' <summary>
    ''' Fills the result and both returned values in field order.
    ''' </summary>
    Public Sub New(ByVal verify_rep_passwordResult As String, ByVal repname As String, ByVal typeofsale As String)
        MyBase.New
        Me.verify_rep_passwordResult = verify_rep_passwordResult
        Me.repname = repname
        Me.typeofsale = typeofsale
    End Sub
End Class
''' <summary>
''' Request for GetRepNameList, which carries no parameters.
''' </summary>
<System.Diagnostics.DebuggerStepThrough(), System.ComponentModel.EditorBrowsableAttribute(ComponentModel.EditorBrowsableState.Advanced), System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), System.ServiceModel.MessageContractAttribute(IsWrapped:=false)> _
Public Class GetRepNameListRequest

    ''' <summary>
    ''' The GetRepNameList body element is still written, even though its class has no members.
    ''' </summary>
    <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="returnuploadcnt.welrezo.in", Name:="GetRepNameList", Order:=0)> _
    Public Body As GetRepNameListRequestBody

    Public Sub New()
        MyBase.New
    End Sub

    Public Sub New(ByVal Body As GetRepNameListRequestBody)
        MyBase.New
        Me.Body = Body
    End Sub
End Class
''' <summary>
''' DataContractAttribute has no Namespace here, so this class takes the serializer's default
''' namespace, derived from its CLR namespace, instead of the one the other body classes declare.
''' </summary>
<System.Diagnostics.DebuggerStepThrough(), System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), System.Runtime.Serialization.DataContractAttribute(), System.ComponentModel.EditorBrowsableAttribute(ComponentModel.EditorBrowsableState.Advanced)> _
Public Class GetRepNameListRequestBody

    Public Sub New()
        MyBase.New
    End Sub
End Class
''' <summary>
''' Reply for GetRepNameList; its only content is the result string.
''' </summary>
<System.Diagnostics.DebuggerStepThrough(), System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), System.ServiceModel.MessageContractAttribute(IsWrapped:=false), System.ComponentModel.EditorBrowsableAttribute(ComponentModel.EditorBrowsableState.Advanced)> _
Public Class GetRepNameListResponse

    <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="returnuploadcnt.welrezo.in", Name:="GetRepNameListResponse", Order:=0)> _
    Public Body As GetRepNameListResponseBody

    Public Sub New()
        MyBase.New
    End Sub

    Public Sub New(ByVal Body As GetRepNameListResponseBody)
        MyBase.New
        Me.Body = Body
    End Sub
End Class
<System.Diagnostics.DebuggerStepThrough(), System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), System.Runtime.Serialization.DataContractAttribute([Namespace]:="returnuploadcnt.welrezo.in"), System.ComponentModel.EditorBrowsableAttribute(ComponentModel.EditorBrowsableState.Advanced)> _
Public Class GetRepNameListResponseBody

    ''' <summary>
    ''' A missing element deserializes to Nothing, and the convenience method returns that
    ''' unchanged.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)> _
    Public GetRepNameListResult As String

    Public Sub New()
        MyBase.New
    End Sub

    Public Sub New(ByVal GetRepNameListResult As String)
        MyBase.New
        Me.GetRepNameListResult = GetRepNameListResult
    End Sub
End Class
''' <summary>
''' Request for DownloadWebConfig, carrying a version number, product name, overwrite flag and extra
''' details.
''' </summary>
<System.Diagnostics.DebuggerStepThrough(), System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), System.ServiceModel.MessageContractAttribute(IsWrapped:=false), System.ComponentModel.EditorBrowsableAttribute(ComponentModel.EditorBrowsableState.Advanced)> _
Public Class DownloadWebConfigRequest

    <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="returnuploadcnt.welrezo.in", Name:="DownloadWebConfig", Order:=0)> _
    Public Body As DownloadWebConfigRequestBody

    Public Sub New()
        MyBase.New
    End Sub

    Public Sub New(ByVal Body As DownloadWebConfigRequestBody)
        MyBase.New
        Me.Body = Body
    End Sub
End Class
<System.Diagnostics.DebuggerStepThrough(), System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), System.Runtime.Serialization.DataContractAttribute([Namespace]:="returnuploadcnt.welrezo.in"), System.ComponentModel.EditorBrowsableAttribute(ComponentModel.EditorBrowsableState.Advanced)> _
Public Class DownloadWebConfigRequestBody

    ''' <summary>
    ''' Has no EmitDefaultValue:=false, so version is always written, even when it is 0.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute(Order:=0)> _
    Public version As Integer

    ''' <summary>
    ''' product is omitted from the message when it is Nothing.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)> _
    Public product As String

    ''' <summary>
    ''' Always written, so False is sent explicitly rather than dropped.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute(Order:=2)> _
    Public Overwrite As Boolean

    ''' <summary>
    ''' Dropped when Nothing, like product.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)> _
    Public Extradetails As String

    Public Sub New()
        MyBase.New
    End Sub

    ''' <summary>
    ''' Parameters follow the Order values 0 to 3.
    ''' </summary>
    Public Sub New(ByVal version As Integer, ByVal product As String, ByVal Overwrite As Boolean, ByVal Extradetails As String)
        MyBase.New
        Me.version = version
        Me.product = product
        Me.Overwrite = Overwrite
        Me.Extradetails = Extradetails
    End Sub
End Class
''' <summary>
''' Reply for DownloadWebConfig, with the result text and an Overwrite flag handed back to the
''' caller.
''' </summary>
<System.Diagnostics.DebuggerStepThrough(), System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), System.ServiceModel.MessageContractAttribute(IsWrapped:=false), System.ComponentModel.EditorBrowsableAttribute(ComponentModel.EditorBrowsableState.Advanced)> _
Public Class DownloadWebConfigResponse

    <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="returnuploadcnt.welrezo.in", Name:="DownloadWebConfigResponse", Order:=0)> _
    Public Body As DownloadWebConfigResponseBody

    Public Sub New()
        MyBase.New
    End Sub

    Public Sub New(ByVal Body As DownloadWebConfigResponseBody)
        MyBase.New
        Me.Body = Body
    End Sub
End Class
<System.Diagnostics.DebuggerStepThrough(), System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), System.Runtime.Serialization.DataContractAttribute([Namespace]:="returnuploadcnt.welrezo.in"), System.ComponentModel.EditorBrowsableAttribute(ComponentModel.EditorBrowsableState.Advanced)> _
Public Class DownloadWebConfigResponseBody

    ''' <summary>
    ''' Result text; Nothing when the reply does not contain it.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)> _
    Public DownloadWebConfigResult As String

    ''' <summary>
    ''' Always serialized; the client copies it into the caller's ByRef Overwrite argument.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute(Order:=1)> _
    Public Overwrite As Boolean

    Public Sub New()
        MyBase.New
    End Sub

    Public Sub New(ByVal DownloadWebConfigResult As String, ByVal Overwrite As Boolean)
        MyBase.New
        Me.DownloadWebConfigResult = DownloadWebConfigResult
        Me.Overwrite = Overwrite
    End Sub
End Class
''' <summary>
''' Request for UpdateDigestlogtxt_toweb, sending a byte payload and a details string.
''' </summary>
<System.Diagnostics.DebuggerStepThrough(), System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), System.ServiceModel.MessageContractAttribute(IsWrapped:=false), System.ComponentModel.EditorBrowsableAttribute(ComponentModel.EditorBrowsableState.Advanced)> _
Public Class UpdateDigestlogtxt_towebRequest

    <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="returnuploadcnt.welrezo.in", Name:="UpdateDigestlogtxt_toweb", Order:=0)> _
    Public Body As UpdateDigestlogtxt_towebRequestBody

    Public Sub New()
        MyBase.New
    End Sub

    Public Sub New(ByVal Body As UpdateDigestlogtxt_towebRequestBody)
        MyBase.New
        Me.Body = Body
    End Sub
End Class
<System.Diagnostics.DebuggerStepThrough(), System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), System.Runtime.Serialization.DataContractAttribute([Namespace]:="returnuploadcnt.welrezo.in"), System.ComponentModel.EditorBrowsableAttribute(ComponentModel.EditorBrowsableState.Advanced)> _
Public Class UpdateDigestlogtxt_towebRequestBody

    ''' <summary>
    ''' DataContractSerializer writes a byte array as base64 text; a Nothing array is left out of
    ''' the message entirely.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)> _
    Public zipstring() As Byte

    ''' <summary>
    ''' Omitted when Nothing.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)> _
    Public extra_details As String

    Public Sub New()
        MyBase.New
    End Sub

    ''' <summary>
    ''' Stores the given array reference without copying it, so changing the array before the call
    ''' changes what is sent.
    ''' </summary>
    Public Sub New(ByVal zipstring() As Byte, ByVal extra_details As String)
        MyBase.New
        Me.zipstring = zipstring
        Me.extra_details = extra_details
    End Sub
End Class
<System.Diagnostics.DebuggerStepThrough(), System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), System.ServiceModel.MessageContractAttribute(IsWrapped:=false), System.ComponentModel.EditorBrowsableAttribute(ComponentModel.EditorBrowsableState.Advanced)> _
Public Class UpdateDigestlogtxt_towebResponse

    <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="returnuploadcnt.welrezo.in", Name:="UpdateDigestlogtxt_towebResponse", Order:=0)> _
    Public Body As UpdateDigestlogtxt_towebResponseBody

    Public Sub New()
        MyBase.New
    End Sub

    Public Sub New(ByVal Body As UpdateDigestlogtxt_towebResponseBody)
        MyBase.New
        Me.Body = Body
    End Sub
End Class
''' <summary>
''' Reply body for UpdateDigestlogtxt_toweb, holding one result string.
''' </summary>
<System.Diagnostics.DebuggerStepThrough(), System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), System.Runtime.Serialization.DataContractAttribute([Namespace]:="returnuploadcnt.welrezo.in"), System.ComponentModel.EditorBrowsableAttribute(ComponentModel.EditorBrowsableState.Advanced)> _
Public Class UpdateDigestlogtxt_towebResponseBody

    <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)> _
    Public UpdateDigestlogtxt_towebResult As String

    Public Sub New()
        MyBase.New
    End Sub

    Public Sub New(ByVal UpdateDigestlogtxt_towebResult As String)
        MyBase.New
        Me.UpdateDigestlogtxt_towebResult = UpdateDigestlogtxt_towebResult
    End Sub
End Class
''' <summary>
''' WCF client for the ReturnUploadCountSoap contract. ClientBase supplies the channel, its lifetime
''' and Close/Abort, and this class adds one pair of methods per operation.
''' </summary>
<System.Diagnostics.DebuggerStepThrough(), System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")> _
Public Class ReturnUploadCountSoapClient
    Inherits System.ServiceModel.ClientBase(Of ReturnUploadCountSoap)
    Implements ReturnUploadCountSoap

    ''' <summary>
    ''' Uses the endpoint configured for this contract in the application configuration file.
    ''' ClientBase throws InvalidOperationException if there is no matching endpoint or more than
    ''' one.
    ''' </summary>
    Public Sub New()
        MyBase.New
    End Sub

    ''' <summary>
    ''' Picks the named endpoint element from configuration.
    ''' </summary>
    Public Sub New(ByVal endpointConfigurationName As String)
        MyBase.New(endpointConfigurationName)
    End Sub

    ''' <summary>
    ''' Uses the named endpoint configuration but replaces its address with remoteAddress.
    ''' </summary>
    Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
        MyBase.New(endpointConfigurationName, remoteAddress)
    End Sub

    Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
        MyBase.New(endpointConfigurationName, remoteAddress)
    End Sub

    ''' <summary>
    ''' Builds the client from code alone, without reading endpoint configuration.
    ''' </summary>
    Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
        MyBase.New(binding, remoteAddress)
    End Sub

    ''' <summary>
    ''' Interface implementation for EretrunUpCnt. It passes the full request message to the
    ''' channel, which ClientBase creates on first use, and returns the reply message as is.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(ComponentModel.EditorBrowsableState.Advanced)> _
    Function EretrunUpCnt(ByVal request As EretrunUpCntRequest) As EretrunUpCntResponse Implements ReturnUploadCountSoap.EretrunUpCnt
        ' Communication failures and SOAP faults surface here as exceptions; nothing in this class
        ' catches them.
        Return MyBase.Channel.EretrunUpCnt(request)
    End Function

    ''' <summary>
    ''' Builds an EretrunUpCnt body from the two strings, sends it, and returns only the ReqResult
    ''' from the reply body.
    ''' </summary>
    Public Function EretrunUpCnt(ByVal Details As String, ByVal dummy1 As String) As ReqResult
        Dim inValue As EretrunUpCntRequest = New EretrunUpCntRequest()
        inValue.Body = New EretrunUpCntRequestBody()
        inValue.Body.Details = Details
        inValue.Body.dummy1 = dummy1
        ' Casting Me to the interface calls the method bound to the interface member, here the
        ' request-typed EretrunUpCnt above, rather than resolving to this overload.
        Dim retVal As EretrunUpCntResponse = CType(Me, ReturnUploadCountSoap).EretrunUpCnt(inValue)
        Return retVal.Body.EretrunUpCntResult
    End Function

    ''' <summary>
    ''' Implements SendWebDetailsTolocal under a different method name; the Implements clause binds
    ''' it to the interface member regardless of that name.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(ComponentModel.EditorBrowsableState.Advanced)> _
    Function winInSecondary_ReturnUploadCountSoap_SendWebDetailsTolocal(ByVal request As SendWebDetailsTolocalRequest) As SendWebDetailsTolocalResponse Implements ReturnUploadCountSoap.SendWebDetailsTolocal
        Return MyBase.Channel.SendWebDetailsTolocal(request)
    End Function

    Public Function SendWebDetailsTolocal(ByVal Requestid As String) As ReqResult
        Dim inValue As SendWebDetailsTolocalRequest = New SendWebDetailsTolocalRequest()
        inValue.Body = New SendWebDetailsTolocalRequestBody()
        inValue.Body.Requestid = Requestid
        ' This interface call reaches winInSecondary_ReturnUploadCountSoap_SendWebDetailsTolocal,
        ' because that is the method bound to the interface member.
        Dim retVal As SendWebDetailsTolocalResponse = CType(Me, ReturnUploadCountSoap).SendWebDetailsTolocal(inValue)
        Return retVal.Body.SendWebDetailsTolocalResult
    End Function

    ''' <summary>
    ''' Forwards the ereturnSendWebDetailsTolocal message to the channel unchanged.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(ComponentModel.EditorBrowsableState.Advanced)> _
    Function ereturnSendWebDetailsTolocal(ByVal request As ereturnSendWebDetailsTolocalRequest) As ereturnSendWebDetailsTolocalResponse Implements ReturnUploadCountSoap.ereturnSendWebDetailsTolocal
        Return MyBase.Channel.ereturnSendWebDetailsTolocal(request)
    End Function

    ''' <summary>
    ''' Sends form name, year and batch number as strings and returns the ReqResult from the reply.
    ''' </summary>
    Public Function ereturnSendWebDetailsTolocal(ByVal sFormName As String, ByVal sYear As String, ByVal batchNumber As String) As ReqResult
        Dim inValue As ereturnSendWebDetailsTolocalRequest = New ereturnSendWebDetailsTolocalRequest()
        inValue.Body = New ereturnSendWebDetailsTolocalRequestBody()
        inValue.Body.sFormName = sFormName
        inValue.Body.sYear = sYear
        inValue.Body.batchNumber = batchNumber
        Dim retVal As ereturnSendWebDetailsTolocalResponse = CType(Me, ReturnUploadCountSoap).ereturnSendWebDetailsTolocal(inValue)
        Return retVal.Body.ereturnSendWebDetailsTolocalResult
    End Function

    ''' <summary>
    ''' Forwards the send_gstr3berror_gstinlist_str message unchanged.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(ComponentModel.EditorBrowsableState.Advanced)> _
    Function send_gstr3berror_gstinlist_str(ByVal request As send_gstr3berror_gstinlist_strRequest) As send_gstr3berror_gstinlist_strResponse Implements ReturnUploadCountSoap.send_gstr3berror_gstinlist_str
        Return MyBase.Channel.send_gstr3berror_gstinlist_str(request)
    End Function

    ''' <summary>
    ''' Takes no arguments; the body is still created empty so the request has a body object before
    ''' it is sent.
    ''' </summary>
    Public Function send_gstr3berror_gstinlist_str() As ReqResult
        Dim inValue As send_gstr3berror_gstinlist_strRequest = New send_gstr3berror_gstinlist_strRequest()
        inValue.Body = New send_gstr3berror_gstinlist_strRequestBody()
        Dim retVal As send_gstr3berror_gstinlist_strResponse = CType(Me, ReturnUploadCountSoap).send_gstr3berror_gstinlist_str(inValue)
        Return retVal.Body.send_gstr3berror_gstinlist_strResult
    End Function

    <System.ComponentModel.EditorBrowsableAttribute(ComponentModel.EditorBrowsableState.Advanced)> _
    Function ReturnUrl(ByVal request As ReturnUrlRequest) As ReturnUrlResponse Implements ReturnUploadCountSoap.ReturnUrl
        Return MyBase.Channel.ReturnUrl(request)
    End Function

    ''' <summary>
    ''' Sends an empty ReturnUrlRequestBody and returns the reply's ReqResult.
    ''' </summary>
    Public Function ReturnUrl() As ReqResult
        Dim inValue As ReturnUrlRequest = New ReturnUrlRequest()
        inValue.Body = New ReturnUrlRequestBody()
        Dim retVal As ReturnUrlResponse = CType(Me, ReturnUploadCountSoap).ReturnUrl(inValue)
        Return retVal.Body.ReturnUrlResult
    End Function

    ''' <summary>
    ''' Renamed implementation; the interface cast in the convenience method below routes to it.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(ComponentModel.EditorBrowsableState.Advanced)> _
    Function winInSecondary_ReturnUploadCountSoap_ChecKBatch_GiveFVUmsg(ByVal request As ChecKBatch_GiveFVUmsgRequest) As ChecKBatch_GiveFVUmsgResponse Implements ReturnUploadCountSoap.ChecKBatch_GiveFVUmsg
        Return MyBase.Channel.ChecKBatch_GiveFVUmsg(request)
    End Function

    ''' <summary>
    ''' Puts the Integer batch number into the body and returns the reply's ReqResult.
    ''' </summary>
    Public Function ChecKBatch_GiveFVUmsg(ByVal BatchNo As Integer) As ReqResult
        Dim inValue As ChecKBatch_GiveFVUmsgRequest = New ChecKBatch_GiveFVUmsgRequest()
        inValue.Body = New ChecKBatch_GiveFVUmsgRequestBody()
        inValue.Body.BatchNo = BatchNo
        Dim retVal As ChecKBatch_GiveFVUmsgResponse = CType(Me, ReturnUploadCountSoap).ChecKBatch_GiveFVUmsg(inValue)
        Return retVal.Body.ChecKBatch_GiveFVUmsgResult
    End Function

    ''' <summary>
    ''' Forwards the verify_rep_password message to the channel.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(ComponentModel.EditorBrowsableState.Advanced)> _
    Function verify_rep_password(ByVal request As verify_rep_passwordRequest) As verify_rep_passwordResponse Implements ReturnUploadCountSoap.verify_rep_password
        Return MyBase.Channel.verify_rep_password(request)
    End Function

    ''' <summary>
    ''' repname and typeofsale are in/out: their current values are sent, then replaced by what the
    ''' reply carries. The return value is the result string.
    ''' </summary>
    Public Function verify_rep_password(ByVal repPW As String, ByRef repname As String, ByRef typeofsale As String) As String
        Dim inValue As verify_rep_passwordRequest = New verify_rep_passwordRequest()
        inValue.Body = New verify_rep_passwordRequestBody()
        inValue.Body.repPW = repPW
        inValue.Body.repname = repname
        inValue.Body.typeofsale = typeofsale
        Dim retVal As verify_rep_passwordResponse = CType(Me, ReturnUploadCountSoap).verify_rep_password(inValue)
        ' Overwrites the caller's variables after the call, and a reply that omits an element sets
        ' the variable to Nothing. For example, calling with repname "A" and getting a reply
        ' carrying "B" leaves "B" in the caller's variable.
        repname = retVal.Body.repname
        typeofsale = retVal.Body.typeofsale
        Return retVal.Body.verify_rep_passwordResult
    End Function

    ''' <summary>
    ''' Forwards the GetRepNameList message unchanged.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(ComponentModel.EditorBrowsableState.Advanced)> _
    Function GetRepNameList(ByVal request As GetRepNameListRequest) As GetRepNameListResponse Implements ReturnUploadCountSoap.GetRepNameList
        Return MyBase.Channel.GetRepNameList(request)
    End Function

    ''' <summary>
    ''' Sends an empty body and returns the result string directly, not a ReqResult.
    ''' </summary>
    Public Function GetRepNameList() As String
        Dim inValue As GetRepNameListRequest = New GetRepNameListRequest()
        inValue.Body = New GetRepNameListRequestBody()
        Dim retVal As GetRepNameListResponse = CType(Me, ReturnUploadCountSoap).GetRepNameList(inValue)
        Return retVal.Body.GetRepNameListResult
    End Function

    ''' <summary>
    ''' Forwards the DownloadWebConfig message unchanged.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(ComponentModel.EditorBrowsableState.Advanced)> _
    Function DownloadWebConfig(ByVal request As DownloadWebConfigRequest) As DownloadWebConfigResponse Implements ReturnUploadCountSoap.DownloadWebConfig
        Return MyBase.Channel.DownloadWebConfig(request)
    End Function

    ''' <summary>
    ''' Overwrite is in/out, the other arguments only go out, and the result string is returned.
    ''' </summary>
    Public Function DownloadWebConfig(ByVal version As Integer, ByVal product As String, ByRef Overwrite As Boolean, ByVal Extradetails As String) As String
        Dim inValue As DownloadWebConfigRequest = New DownloadWebConfigRequest()
        inValue.Body = New DownloadWebConfigRequestBody()
        inValue.Body.version = version
        inValue.Body.product = product
        ' Sends the caller's current Overwrite value; because the field lacks
        ' EmitDefaultValue:=false, False is sent explicitly.
        inValue.Body.Overwrite = Overwrite
        inValue.Body.Extradetails = Extradetails
        Dim retVal As DownloadWebConfigResponse = CType(Me, ReturnUploadCountSoap).DownloadWebConfig(inValue)
        ' Replaces the caller's flag with the reply's value. A reply without the element leaves
        ' False, since a Boolean field defaults to False.
        Overwrite = retVal.Body.Overwrite
        Return retVal.Body.DownloadWebConfigResult
    End Function

    ''' <summary>
    ''' Forwards the UpdateDigestlogtxt_toweb message unchanged.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(ComponentModel.EditorBrowsableState.Advanced)> _
    Function UpdateDigestlogtxt_toweb(ByVal request As UpdateDigestlogtxt_towebRequest) As UpdateDigestlogtxt_towebResponse Implements ReturnUploadCountSoap.UpdateDigestlogtxt_toweb
        Return MyBase.Channel.UpdateDigestlogtxt_toweb(request)
    End Function

    ''' <summary>
    ''' Sends the byte payload and details string and returns the reply's result string.
    ''' </summary>
    Public Function UpdateDigestlogtxt_toweb(ByVal zipstring() As Byte, ByVal extra_details As String) As String
        Dim inValue As UpdateDigestlogtxt_towebRequest = New UpdateDigestlogtxt_towebRequest()
        inValue.Body = New UpdateDigestlogtxt_towebRequestBody()
        inValue.Body.zipstring = zipstring
        inValue.Body.extra_details = extra_details
        ' Blocks until the reply arrives; the payload grows by about a third once encoded as
        ' base64, so 3000 bytes travel as 4000 characters.
        Dim retVal As UpdateDigestlogtxt_towebResponse = CType(Me, ReturnUploadCountSoap).UpdateDigestlogtxt_toweb(inValue)
        Return retVal.Body.UpdateDigestlogtxt_towebResult
    End Function
End Class
End Namespace
