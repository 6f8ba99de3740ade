' Declares the SOAP contract for the returnuploadcnt service, with ten synchronous operations.
' Each operation passes one TelvaNix.winInSecondary request wrapper and returns the matching
' response wrapper. Implementations come from a WCF channel or client bound to an endpoint whose
' contract is named winInSecondary.ReturnUploadCountSoap. Nothing here keeps state between calls
' or requires a particular order of calls.
Namespace winInSecondary
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(Namespace:="returnuploadcnt.vendor.example", ConfigurationName:="winInSecondary.ReturnUploadCountSoap")>  _
    Public Interface ReturnUploadCountSoap
        
        ''' <summary>
        ''' The spelling "EretrunUpCnt" is part of the action string the service dispatches on.
        ''' Changing the method name without keeping the action unchanged would break the call.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="returnuploadcnt.vendor.example/EretrunUpCnt", ReplyAction:="*")>  _
        Function EretrunUpCnt(ByVal request As TelvaNix.winInSecondary.EretrunUpCntRequest) As TelvaNix.winInSecondary.EretrunUpCntResponse
        
        ''' <summary>
        ''' SendWebDetailsTolocal and ereturnSendWebDetailsTolocal differ only by a prefix. They are
        ''' distinct actions with distinct wrapper types, so choosing the wrong one reaches a
        ''' different service operation.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="returnuploadcnt.vendor.example/SendWebDetailsTolocal", ReplyAction:="*")>  _
        Function SendWebDetailsTolocal(ByVal request As TelvaNix.winInSecondary.SendWebDetailsTolocalRequest) As TelvaNix.winInSecondary.SendWebDetailsTolocalResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="returnuploadcnt.vendor.example/ereturnSendWebDetailsTolocal", ReplyAction:="*")>  _
        Function ereturnSendWebDetailsTolocal(ByVal request As TelvaNix.winInSecondary.ereturnSendWebDetailsTolocalRequest) As TelvaNix.winInSecondary.ereturnSendWebDetailsTolocalResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="returnuploadcnt.vendor.example/send_gstr3berror_gstinlist_str", ReplyAction:="*")>  _
        Function send_gstr3berror_gstinlist_str(ByVal request As TelvaNix.winInSecondary.send_gstr3berror_gstinlist_strRequest) As TelvaNix.winInSecondary.send_gstr3berror_gstinlist_strResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="returnuploadcnt.vendor.example/ReturnUrl", ReplyAction:="*")>  _
        Function ReturnUrl(ByVal request As TelvaNix.winInSecondary.ReturnUrlRequest) As TelvaNix.winInSecondary.ReturnUrlResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="returnuploadcnt.vendor.example/ChecKBatch_GiveFVUmsg", ReplyAction:="*")>  _
        Function ChecKBatch_GiveFVUmsg(ByVal request As TelvaNix.winInSecondary.ChecKBatch_GiveFVUmsgRequest) As TelvaNix.winInSecondary.ChecKBatch_GiveFVUmsgResponse
        
        ''' <summary>
        ''' This contract sets no ProtectionLevel. Any signing or encryption of this request
        ''' therefore comes only from the binding configured for the endpoint.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="returnuploadcnt.vendor.example/verify_rep_password", ReplyAction:="*")>  _
        Function verify_rep_password(ByVal request As TelvaNix.winInSecondary.verify_rep_passwordRequest) As TelvaNix.winInSecondary.verify_rep_passwordResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="returnuploadcnt.vendor.example/GetRepNameList", ReplyAction:="*")>  _
        Function GetRepNameList(ByVal request As TelvaNix.winInSecondary.GetRepNameListRequest) As TelvaNix.winInSecondary.GetRepNameListResponse
        
        ''' <summary>
        ''' No FaultContract is declared on any operation here. A fault returned by the service
        ''' therefore surfaces as a general FaultException or communication exception thrown from
        ''' the call.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="returnuploadcnt.vendor.example/DownloadWebConfig", ReplyAction:="*")>  _
        Function DownloadWebConfig(ByVal request As TelvaNix.winInSecondary.DownloadWebConfigRequest) As TelvaNix.winInSecondary.DownloadWebConfigResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="returnuploadcnt.vendor.example/UpdateDigestlogtxt_toweb", ReplyAction:="*")>  _
        Function UpdateDigestlogtxt_toweb(ByVal request As TelvaNix.winInSecondary.UpdateDigestlogtxt_towebRequest) As TelvaNix.winInSecondary.UpdateDigestlogtxt_towebResponse
        
    End Interface
    
End Namespace
