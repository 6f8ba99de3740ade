' Request and reply classes of GSTWebServiceSoap that GSTWebServiceSoap.vb and
' GSTWebServiceSoapClient.vb name and OnlineSecondary/Reference.vb does not hold, in its form.
Namespace WinGSPSecondary
    
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.Runtime.Serialization.DataContractAttribute([Namespace]:="GSTupdatetoSQL.welrezo.example")>  _
    Public Class Request_OTPResponseBody
        
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public Request_OTPResult As String
    End Class
    
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class submit_OTPRequest
        
        <Global.System.ServiceModel.MessageBodyMemberAttribute(Name:="submit_OTP", [Namespace]:="GSTupdatetoSQL.welrezo.example", Order:=0)>  _
        Public Body As TelvaNix.WinGSPSecondary.submit_OTPRequestBody
    End Class
    
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.Runtime.Serialization.DataContractAttribute([Namespace]:="GSTupdatetoSQL.welrezo.example")>  _
    Public Class submit_OTPRequestBody
        
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public Details As String
        
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public appkeyl As String
        
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public dummy1 As String
    End Class
    
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class submit_OTPResponse
        
        <Global.System.ServiceModel.MessageBodyMemberAttribute(Name:="submit_OTPResponse", [Namespace]:="GSTupdatetoSQL.welrezo.example", Order:=0)>  _
        Public Body As TelvaNix.WinGSPSecondary.submit_OTPResponseBody
    End Class
    
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.Runtime.Serialization.DataContractAttribute([Namespace]:="GSTupdatetoSQL.welrezo.example")>  _
    Public Class submit_OTPResponseBody
        
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public submit_OTPResult As String
    End Class
    
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class UpdateDelStatusRequest
        
        <Global.System.ServiceModel.MessageBodyMemberAttribute(Name:="UpdateDelStatus", [Namespace]:="GSTupdatetoSQL.welrezo.example", Order:=0)>  _
        Public Body As TelvaNix.WinGSPSecondary.UpdateDelStatusRequestBody
    End Class
    
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.Runtime.Serialization.DataContractAttribute([Namespace]:="GSTupdatetoSQL.welrezo.example")>  _
    Public Class UpdateDelStatusRequestBody
        
        <Global.System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true, Order:=0)>  _
        Public rowID As Long
        
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public dummy1 As String
    End Class
    
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class UpdateDelStatusResponse
        
        <Global.System.ServiceModel.MessageBodyMemberAttribute(Name:="UpdateDelStatusResponse", [Namespace]:="GSTupdatetoSQL.welrezo.example", Order:=0)>  _
        Public Body As TelvaNix.WinGSPSecondary.UpdateDelStatusResponseBody
    End Class
    
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.Runtime.Serialization.DataContractAttribute()>  _
    Public Class UpdateDelStatusResponseBody
    End Class
    
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class CheckAuthExpiryRequest
        
        <Global.System.ServiceModel.MessageBodyMemberAttribute(Name:="CheckAuthExpiry", [Namespace]:="GSTupdatetoSQL.welrezo.example", Order:=0)>  _
        Public Body As TelvaNix.WinGSPSecondary.CheckAuthExpiryRequestBody
    End Class
    
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.Runtime.Serialization.DataContractAttribute([Namespace]:="GSTupdatetoSQL.welrezo.example")>  _
    Public Class CheckAuthExpiryRequestBody
        
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public GSTIN As String
        
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public AuthToken As String
    End Class
    
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class CheckAuthExpiryResponse
        
        <Global.System.ServiceModel.MessageBodyMemberAttribute(Name:="CheckAuthExpiryResponse", [Namespace]:="GSTupdatetoSQL.welrezo.example", Order:=0)>  _
        Public Body As TelvaNix.WinGSPSecondary.CheckAuthExpiryResponseBody
    End Class
    
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.Runtime.Serialization.DataContractAttribute([Namespace]:="GSTupdatetoSQL.welrezo.example")>  _
    Public Class CheckAuthExpiryResponseBody
        
        <Global.System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true, Order:=0)>  _
        Public CheckAuthExpiryResult As Boolean
    End Class
    
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class Generate_UniqueKeyRequest
        
        <Global.System.ServiceModel.MessageBodyMemberAttribute(Name:="Generate_UniqueKey", [Namespace]:="GSTupdatetoSQL.welrezo.example", Order:=0)>  _
        Public Body As TelvaNix.WinGSPSecondary.Generate_UniqueKeyRequestBody
    End Class
    
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.Runtime.Serialization.DataContractAttribute([Namespace]:="GSTupdatetoSQL.welrezo.example")>  _
    Public Class Generate_UniqueKeyRequestBody
        
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public ReqUnqKey As String
        
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public RespID As String
        
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public UnqkeyEnc As String
        
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
        Public ASP_ID As String
    End Class
    
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class Generate_UniqueKeyResponse
        
        <Global.System.ServiceModel.MessageBodyMemberAttribute(Name:="Generate_UniqueKeyResponse", [Namespace]:="GSTupdatetoSQL.welrezo.example", Order:=0)>  _
        Public Body As TelvaNix.WinGSPSecondary.Generate_UniqueKeyResponseBody
    End Class
    
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.Runtime.Serialization.DataContractAttribute([Namespace]:="GSTupdatetoSQL.welrezo.example")>  _
    Public Class Generate_UniqueKeyResponseBody
        
        <Global.System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true, Order:=0)>  _
        Public Generate_UniqueKeyResult As Boolean
        
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public RespID As String
        
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public UnqkeyEnc As String
    End Class
    
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class Process_OTPRequest
        
        <Global.System.ServiceModel.MessageBodyMemberAttribute(Name:="Process_OTP", [Namespace]:="GSTupdatetoSQL.welrezo.example", Order:=0)>  _
        Public Body As TelvaNix.WinGSPSecondary.Process_OTPRequestBody
    End Class
    
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.Runtime.Serialization.DataContractAttribute([Namespace]:="GSTupdatetoSQL.welrezo.example")>  _
    Public Class Process_OTPRequestBody
        
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public ArgVal As String
        
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public type As String
        
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public dummy1 As String
    End Class
    
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class Process_OTPResponse
        
        <Global.System.ServiceModel.MessageBodyMemberAttribute(Name:="Process_OTPResponse", [Namespace]:="GSTupdatetoSQL.welrezo.example", Order:=0)>  _
        Public Body As TelvaNix.WinGSPSecondary.Process_OTPResponseBody
    End Class
    
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.Runtime.Serialization.DataContractAttribute([Namespace]:="GSTupdatetoSQL.welrezo.example")>  _
    Public Class Process_OTPResponseBody
        
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public Process_OTPResult As TelvaNix.WinGSPSecondary.ReqResult
    End Class
    
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class ReturnUrlRequest
        
        <Global.System.ServiceModel.MessageBodyMemberAttribute(Name:="ReturnUrl", [Namespace]:="GSTupdatetoSQL.welrezo.example", Order:=0)>  _
        Public Body As TelvaNix.WinGSPSecondary.ReturnUrlRequestBody
    End Class
    
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.Runtime.Serialization.DataContractAttribute()>  _
    Public Class ReturnUrlRequestBody
    End Class
    
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class ReturnUrlResponse
        
        <Global.System.ServiceModel.MessageBodyMemberAttribute(Name:="ReturnUrlResponse", [Namespace]:="GSTupdatetoSQL.welrezo.example", Order:=0)>  _
        Public Body As TelvaNix.WinGSPSecondary.ReturnUrlResponseBody
    End Class
    
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.Runtime.Serialization.DataContractAttribute([Namespace]:="GSTupdatetoSQL.welrezo.example")>  _
    Public Class ReturnUrlResponseBody
        
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public ReturnUrlResult As TelvaNix.WinGSPSecondary.ReqResult
    End Class
    
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class Get_TAXpayer_DetailsRequest
        
        <Global.System.ServiceModel.MessageBodyMemberAttribute(Name:="Get_TAXpayer_Details", [Namespace]:="GSTupdatetoSQL.welrezo.example", Order:=0)>  _
        Public Body As TelvaNix.WinGSPSecondary.Get_TAXpayer_DetailsRequestBody
    End Class
    
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.Runtime.Serialization.DataContractAttribute([Namespace]:="GSTupdatetoSQL.welrezo.example")>  _
    Public Class Get_TAXpayer_DetailsRequestBody
        
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public Details As String
        
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public dummy1 As String
        
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public DetailsFromWeb As String
    End Class
    
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class Get_TAXpayer_DetailsResponse
        
        <Global.System.ServiceModel.MessageBodyMemberAttribute(Name:="Get_TAXpayer_DetailsResponse", [Namespace]:="GSTupdatetoSQL.welrezo.example", Order:=0)>  _
        Public Body As TelvaNix.WinGSPSecondary.Get_TAXpayer_DetailsResponseBody
    End Class
    
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.Runtime.Serialization.DataContractAttribute([Namespace]:="GSTupdatetoSQL.welrezo.example")>  _
    Public Class Get_TAXpayer_DetailsResponseBody
        
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public Get_TAXpayer_DetailsResult As String
        
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public DetailsFromWeb As String
    End Class
    
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class Request_OTP_EVCRequest
        
        <Global.System.ServiceModel.MessageBodyMemberAttribute(Name:="Request_OTP_EVC", [Namespace]:="GSTupdatetoSQL.welrezo.example", Order:=0)>  _
        Public Body As TelvaNix.WinGSPSecondary.Request_OTP_EVCRequestBody
    End Class
    
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.Runtime.Serialization.DataContractAttribute([Namespace]:="GSTupdatetoSQL.welrezo.example")>  _
    Public Class Request_OTP_EVCRequestBody
        
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public Details As String
        
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public appkeyl As String
        
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public dummy1 As String
    End Class
    
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class Request_OTP_EVCResponse
        
        <Global.System.ServiceModel.MessageBodyMemberAttribute(Name:="Request_OTP_EVCResponse", [Namespace]:="GSTupdatetoSQL.welrezo.example", Order:=0)>  _
        Public Body As TelvaNix.WinGSPSecondary.Request_OTP_EVCResponseBody
    End Class
    
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.Runtime.Serialization.DataContractAttribute([Namespace]:="GSTupdatetoSQL.welrezo.example")>  _
    Public Class Request_OTP_EVCResponseBody
        
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public Request_OTP_EVCResult As String
    End Class
    
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class getprefereneRequest
        
        <Global.System.ServiceModel.MessageBodyMemberAttribute(Name:="getpreferene", [Namespace]:="GSTupdatetoSQL.welrezo.example", Order:=0)>  _
        Public Body As TelvaNix.WinGSPSecondary.getprefereneRequestBody
    End Class
    
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.Runtime.Serialization.DataContractAttribute([Namespace]:="GSTupdatetoSQL.welrezo.example")>  _
    Public Class getprefereneRequestBody
        
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public Details As String
        
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public dummy1 As String
    End Class
    
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class getprefereneResponse
        
        <Global.System.ServiceModel.MessageBodyMemberAttribute(Name:="getprefereneResponse", [Namespace]:="GSTupdatetoSQL.welrezo.example", Order:=0)>  _
        Public Body As TelvaNix.WinGSPSecondary.getprefereneResponseBody
    End Class
    
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.Runtime.Serialization.DataContractAttribute([Namespace]:="GSTupdatetoSQL.welrezo.example")>  _
    Public Class getprefereneResponseBody
        
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public getprefereneResult As String
    End Class
    
End Namespace
