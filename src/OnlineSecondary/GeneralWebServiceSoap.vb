' Declares the SOAP contract a client uses to call the GeneralWebService service. Every operation
' is a synchronous request/response call. Each one takes a single TelvaNix.OnlineSecondary request
' wrapper and returns the matching response wrapper, so the message fields live in those wrapper
' types rather than in method parameters. Callers reach the operations through a WCF channel or
' client bound to an endpoint chosen from configuration. The interface keeps no state between
' calls and imposes no call order.
Namespace OnlineSecondary
    
    ''' <summary>
    ''' ConfigurationName must equal the contract value of an endpoint in the application
    ''' configuration, so renaming it breaks endpoint lookup. Namespace qualifies the XML element
    ''' names in every message, so it has to match what the service expects.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(Namespace:="GeneralWebService.vendor.example", ConfigurationName:="OnlineSecondary.GeneralWebServiceSoap")>  _
    Public Interface GeneralWebServiceSoap
        
        ''' <summary>
        ''' Each Action is the contract namespace plus "/" plus the operation name, for example
        ''' "GeneralWebService.vendor.example" + "/" + "UpdateStatusColumn". The service dispatches
        ''' on this exact string, and ReplyAction "*" lets the client accept a reply with any
        ''' action.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="GeneralWebService.vendor.example/UpdateStatusColumn", ReplyAction:="*")>  _
        Function UpdateStatusColumn(ByVal request As TelvaNix.OnlineSecondary.UpdateStatusColumnRequest) As TelvaNix.OnlineSecondary.UpdateStatusColumnResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="GeneralWebService.vendor.example/isUserOK", ReplyAction:="*")>  _
        Function isUserOK(ByVal request As TelvaNix.OnlineSecondary.isUserOKRequest) As TelvaNix.OnlineSecondary.isUserOKResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="GeneralWebService.vendor.example/returnCurrentDate", ReplyAction:="*")>  _
        Function returnCurrentDate(ByVal request As TelvaNix.OnlineSecondary.returnCurrentDateRequest) As TelvaNix.OnlineSecondary.returnCurrentDateResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="GeneralWebService.vendor.example/isGST_Form_HvPerm", ReplyAction:="*")>  _
        Function isGST_Form_HvPerm(ByVal request As TelvaNix.OnlineSecondary.isGST_Form_HvPermRequest) As TelvaNix.OnlineSecondary.isGST_Form_HvPermResponse
        
        ''' <summary>
        ''' This ReturnUrl sends and receives OnlineSecondary wrapper types. The same-named
        ''' operations in the other contracts use their own namespaces, types and actions, so they
        ''' are not interchangeable.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="GeneralWebService.vendor.example/ReturnUrl", ReplyAction:="*")>  _
        Function ReturnUrl(ByVal request As TelvaNix.OnlineSecondary.ReturnUrlRequest) As TelvaNix.OnlineSecondary.ReturnUrlResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="GeneralWebService.vendor.example/CheckPayStatus", ReplyAction:="*")>  _
        Function CheckPayStatus(ByVal request As TelvaNix.OnlineSecondary.CheckPayStatusRequest) As TelvaNix.OnlineSecondary.CheckPayStatusResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="GeneralWebService.vendor.example/ReturnWebDetailsTolocal", ReplyAction:="*")>  _
        Function ReturnWebDetailsTolocal(ByVal request As TelvaNix.OnlineSecondary.ReturnWebDetailsTolocalRequest) As TelvaNix.OnlineSecondary.ReturnWebDetailsTolocalResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="GeneralWebService.vendor.example/GetUserDetailsToLocal", ReplyAction:="*")>  _
        Function GetUserDetailsToLocal(ByVal request As TelvaNix.OnlineSecondary.GetUserDetailsToLocalRequest) As TelvaNix.OnlineSecondary.GetUserDetailsToLocalResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="GeneralWebService.vendor.example/WEBfeatureBlockmsg", ReplyAction:="*")>  _
        Function WEBfeatureBlockmsg(ByVal request As TelvaNix.OnlineSecondary.WEBfeatureBlockmsgRequest) As TelvaNix.OnlineSecondary.WEBfeatureBlockmsgResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="GeneralWebService.vendor.example/get_welrezo_webconfig_value", ReplyAction:="*")>  _
        Function get_welrezo_webconfig_value(ByVal request As TelvaNix.OnlineSecondary.get_welrezo_webconfig_valueRequest) As TelvaNix.OnlineSecondary.get_welrezo_webconfig_valueResponse
        
    End Interface
    
End Namespace
