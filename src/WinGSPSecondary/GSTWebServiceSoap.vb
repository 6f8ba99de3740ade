' Declares the SOAP contract for the GSTupdatetoSQL service, which has eleven synchronous
' operations. Each operation takes one TelvaNix.WinGSPSecondary request wrapper and returns its
' own response wrapper. The interface holds no state and fixes no sequence. Any ordering between
' related calls, such as Request_OTP, submit_OTP and Process_OTP, is not enforced here and rests
' with the caller and the service. Failures reach the caller as exceptions thrown from the call
' itself, because no FaultContract is declared.
Namespace WinGSPSecondary
    
    ''' <summary>
    ''' The endpoint is found by the ConfigurationName string, not by the .NET type name. The type
    ''' can therefore be renamed freely, but the configuration entry must follow the attribute
    ''' value.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(Namespace:="GSTupdatetoSQL.vendor.example", ConfigurationName:="WinGSPSecondary.GSTWebServiceSoap")>  _
    Public Interface GSTWebServiceSoap
        
        <System.ServiceModel.OperationContractAttribute(Action:="GSTupdatetoSQL.vendor.example/GSTupdate", ReplyAction:="*")>  _
        Function GSTupdate(ByVal request As TelvaNix.WinGSPSecondary.GSTupdateRequest) As TelvaNix.WinGSPSecondary.GSTupdateResponse
        
        ''' <summary>
        ''' Request_OTP and Request_OTP_EVC are separate actions with separate wrapper types. A
        ''' caller moving from one to the other must build the other request type, not just call a
        ''' different method.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="GSTupdatetoSQL.vendor.example/Request_OTP", ReplyAction:="*")>  _
        Function Request_OTP(ByVal request As TelvaNix.WinGSPSecondary.Request_OTPRequest) As TelvaNix.WinGSPSecondary.Request_OTPResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="GSTupdatetoSQL.vendor.example/submit_OTP", ReplyAction:="*")>  _
        Function submit_OTP(ByVal request As TelvaNix.WinGSPSecondary.submit_OTPRequest) As TelvaNix.WinGSPSecondary.submit_OTPResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="GSTupdatetoSQL.vendor.example/UpdateDelStatus", ReplyAction:="*")>  _
        Function UpdateDelStatus(ByVal request As TelvaNix.WinGSPSecondary.UpdateDelStatusRequest) As TelvaNix.WinGSPSecondary.UpdateDelStatusResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="GSTupdatetoSQL.vendor.example/CheckAuthExpiry", ReplyAction:="*")>  _
        Function CheckAuthExpiry(ByVal request As TelvaNix.WinGSPSecondary.CheckAuthExpiryRequest) As TelvaNix.WinGSPSecondary.CheckAuthExpiryResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="GSTupdatetoSQL.vendor.example/Generate_UniqueKey", ReplyAction:="*")>  _
        Function Generate_UniqueKey(ByVal request As TelvaNix.WinGSPSecondary.Generate_UniqueKeyRequest) As TelvaNix.WinGSPSecondary.Generate_UniqueKeyResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="GSTupdatetoSQL.vendor.example/Process_OTP", ReplyAction:="*")>  _
        Function Process_OTP(ByVal request As TelvaNix.WinGSPSecondary.Process_OTPRequest) As TelvaNix.WinGSPSecondary.Process_OTPResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="GSTupdatetoSQL.vendor.example/ReturnUrl", ReplyAction:="*")>  _
        Function ReturnUrl(ByVal request As TelvaNix.WinGSPSecondary.ReturnUrlRequest) As TelvaNix.WinGSPSecondary.ReturnUrlResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="GSTupdatetoSQL.vendor.example/Get_TAXpayer_Details", ReplyAction:="*")>  _
        Function Get_TAXpayer_Details(ByVal request As TelvaNix.WinGSPSecondary.Get_TAXpayer_DetailsRequest) As TelvaNix.WinGSPSecondary.Get_TAXpayer_DetailsResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="GSTupdatetoSQL.vendor.example/Request_OTP_EVC", ReplyAction:="*")>  _
        Function Request_OTP_EVC(ByVal request As TelvaNix.WinGSPSecondary.Request_OTP_EVCRequest) As TelvaNix.WinGSPSecondary.Request_OTP_EVCResponse
        
        ''' <summary>
        ''' The method name and action both use the spelling "getpreferene". Because the action is
        ''' matched exactly, changing the spelling on this side alone would break dispatch.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="GSTupdatetoSQL.vendor.example/getpreferene", ReplyAction:="*")>  _
        Function getpreferene(ByVal request As TelvaNix.WinGSPSecondary.getprefereneRequest) As TelvaNix.WinGSPSecondary.getprefereneResponse
        
    End Interface
    
End Namespace
