' Declares a two-operation SOAP contract for the navigation service. Each call sends one
' TelvaNix.ServiceWelrezoSecondary request wrapper and blocks until its response wrapper returns.
Namespace ServiceWelrezoSecondary
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(Namespace:="https://service.vendor.example", ConfigurationName:="ServiceWelrezoSecondary.NavigateServerSoap")>  _
    Public Interface NavigateServerSoap
        
        ''' <summary>
        ''' The action keeps the casing "REturnQM_URL" exactly. Action matching is an ordinal string
        ''' comparison, so changing the casing here alone would stop the service from recognising
        ''' the call.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="https://service.vendor.example/REturnQM_URL", ReplyAction:="*")>  _
        Function REturnQM_URL(ByVal request As TelvaNix.ServiceWelrezoSecondary.REturnQM_URLRequest) As TelvaNix.ServiceWelrezoSecondary.REturnQM_URLResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="https://service.vendor.example/ReturnUrl", ReplyAction:="*")>  _
        Function ReturnUrl(ByVal request As TelvaNix.ServiceWelrezoSecondary.ReturnUrlRequest) As TelvaNix.ServiceWelrezoSecondary.ReturnUrlResponse
        
    End Interface
    
End Namespace
