' Request and reply classes of GeneralWebServiceSoap that the client in Reference.vb and the
' contract in GeneralWebServiceSoap.vb name, in the form of the generated ones in Reference.vb.
Namespace OnlineSecondary
    
    <Global.System.SerializableAttribute(), _
     Global.System.Runtime.Serialization.DataContractAttribute(Name:="ReqResult", [Namespace]:="GeneralWebService.welrezo.example"), _
     Global.System.Diagnostics.DebuggerStepThroughAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")> _
    Public Class ReqResult
        Inherits Object
        Implements Global.System.Runtime.Serialization.IExtensibleDataObject, Global.System.ComponentModel.INotifyPropertyChanged

        <Global.System.NonSerialized()> _
        Private extensionDataField As Global.System.Runtime.Serialization.ExtensionDataObject

        <Global.System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private RETURNVALField As String

        <Global.System.ComponentModel.BrowsableAttribute(false)> _
        Public Property ExtensionData() As Global.System.Runtime.Serialization.ExtensionDataObject Implements Global.System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false)> _
        Public Property RETURNVAL() As String
            Get
                Return Me.RETURNVALField
            End Get
            Set
                If (Object.ReferenceEquals(Me.RETURNVALField, value) = false) Then
                    Me.RETURNVALField = value
                    Me.RaisePropertyChanged("RETURNVAL")
                End If
            End Set
        End Property

        Public Event PropertyChanged As Global.System.ComponentModel.PropertyChangedEventHandler Implements Global.System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New Global.System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class UpdateStatusColumnRequest
        
        <Global.System.ServiceModel.MessageBodyMemberAttribute(Name:="UpdateStatusColumn", [Namespace]:="GeneralWebService.welrezo.example", Order:=0)>  _
        Public Body As TelvaNix.OnlineSecondary.UpdateStatusColumnRequestBody
    End Class
    
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.Runtime.Serialization.DataContractAttribute([Namespace]:="GeneralWebService.welrezo.example")>  _
    Public Class UpdateStatusColumnRequestBody
        
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public RequestId As String
        
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public BankUrl As String
    End Class
    
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class UpdateStatusColumnResponse
        
        <Global.System.ServiceModel.MessageBodyMemberAttribute(Name:="UpdateStatusColumnResponse", [Namespace]:="GeneralWebService.welrezo.example", Order:=0)>  _
        Public Body As TelvaNix.OnlineSecondary.UpdateStatusColumnResponseBody
    End Class
    
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.Runtime.Serialization.DataContractAttribute([Namespace]:="GeneralWebService.welrezo.example")>  _
    Public Class UpdateStatusColumnResponseBody
        
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public UpdateStatusColumnResult As String
    End Class
    
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class isUserOKRequest
        
        <Global.System.ServiceModel.MessageBodyMemberAttribute(Name:="isUserOK", [Namespace]:="GeneralWebService.welrezo.example", Order:=0)>  _
        Public Body As TelvaNix.OnlineSecondary.isUserOKRequestBody
    End Class
    
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.Runtime.Serialization.DataContractAttribute([Namespace]:="GeneralWebService.welrezo.example")>  _
    Public Class isUserOKRequestBody
        
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public UserNamestr As String
        
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public PWstr As String
        
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public dummy1 As String
    End Class
    
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class isUserOKResponse
        
        <Global.System.ServiceModel.MessageBodyMemberAttribute(Name:="isUserOKResponse", [Namespace]:="GeneralWebService.welrezo.example", Order:=0)>  _
        Public Body As TelvaNix.OnlineSecondary.isUserOKResponseBody
    End Class
    
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.Runtime.Serialization.DataContractAttribute([Namespace]:="GeneralWebService.welrezo.example")>  _
    Public Class isUserOKResponseBody
        
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public isUserOKResult As TelvaNix.OnlineSecondary.ReqResult
    End Class
    
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class returnCurrentDateRequest
        
        <Global.System.ServiceModel.MessageBodyMemberAttribute(Name:="returnCurrentDate", [Namespace]:="GeneralWebService.welrezo.example", Order:=0)>  _
        Public Body As TelvaNix.OnlineSecondary.returnCurrentDateRequestBody
    End Class
    
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.Runtime.Serialization.DataContractAttribute()>  _
    Public Class returnCurrentDateRequestBody
    End Class
    
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class returnCurrentDateResponse
        
        <Global.System.ServiceModel.MessageBodyMemberAttribute(Name:="returnCurrentDateResponse", [Namespace]:="GeneralWebService.welrezo.example", Order:=0)>  _
        Public Body As TelvaNix.OnlineSecondary.returnCurrentDateResponseBody
    End Class
    
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.Runtime.Serialization.DataContractAttribute([Namespace]:="GeneralWebService.welrezo.example")>  _
    Public Class returnCurrentDateResponseBody
        
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public returnCurrentDateResult As String
    End Class
    
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class isGST_Form_HvPermRequest
        
        <Global.System.ServiceModel.MessageBodyMemberAttribute(Name:="isGST_Form_HvPerm", [Namespace]:="GeneralWebService.welrezo.example", Order:=0)>  _
        Public Body As TelvaNix.OnlineSecondary.isGST_Form_HvPermRequestBody
    End Class
    
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.Runtime.Serialization.DataContractAttribute([Namespace]:="GeneralWebService.welrezo.example")>  _
    Public Class isGST_Form_HvPermRequestBody
        
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public emailID As String
        
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public FormName As String
        
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public GSTIN As String
        
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
        Public dummy1 As String
        
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=4)>  _
        Public IsSubmitFile As String
        
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=5)>  _
        Public ReqID As String
    End Class
    
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class isGST_Form_HvPermResponse
        
        <Global.System.ServiceModel.MessageBodyMemberAttribute(Name:="isGST_Form_HvPermResponse", [Namespace]:="GeneralWebService.welrezo.example", Order:=0)>  _
        Public Body As TelvaNix.OnlineSecondary.isGST_Form_HvPermResponseBody
    End Class
    
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.Runtime.Serialization.DataContractAttribute([Namespace]:="GeneralWebService.welrezo.example")>  _
    Public Class isGST_Form_HvPermResponseBody
        
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public isGST_Form_HvPermResult As TelvaNix.OnlineSecondary.ReqResult
    End Class
    
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class ReturnUrlRequest
        
        <Global.System.ServiceModel.MessageBodyMemberAttribute(Name:="ReturnUrl", [Namespace]:="GeneralWebService.welrezo.example", Order:=0)>  _
        Public Body As TelvaNix.OnlineSecondary.ReturnUrlRequestBody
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
        
        <Global.System.ServiceModel.MessageBodyMemberAttribute(Name:="ReturnUrlResponse", [Namespace]:="GeneralWebService.welrezo.example", Order:=0)>  _
        Public Body As TelvaNix.OnlineSecondary.ReturnUrlResponseBody
    End Class
    
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.Runtime.Serialization.DataContractAttribute([Namespace]:="GeneralWebService.welrezo.example")>  _
    Public Class ReturnUrlResponseBody
        
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public ReturnUrlResult As TelvaNix.OnlineSecondary.ReqResult
    End Class
    
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class CheckPayStatusRequest
        
        <Global.System.ServiceModel.MessageBodyMemberAttribute(Name:="CheckPayStatus", [Namespace]:="GeneralWebService.welrezo.example", Order:=0)>  _
        Public Body As TelvaNix.OnlineSecondary.CheckPayStatusRequestBody
    End Class
    
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.Runtime.Serialization.DataContractAttribute([Namespace]:="GeneralWebService.welrezo.example")>  _
    Public Class CheckPayStatusRequestBody
        
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public sl_no As String
        
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public Renewreg As String
    End Class
    
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class CheckPayStatusResponse
        
        <Global.System.ServiceModel.MessageBodyMemberAttribute(Name:="CheckPayStatusResponse", [Namespace]:="GeneralWebService.welrezo.example", Order:=0)>  _
        Public Body As TelvaNix.OnlineSecondary.CheckPayStatusResponseBody
    End Class
    
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.Runtime.Serialization.DataContractAttribute([Namespace]:="GeneralWebService.welrezo.example")>  _
    Public Class CheckPayStatusResponseBody
        
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public CheckPayStatusResult As String
    End Class
    
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class ReturnWebDetailsTolocalRequest
        
        <Global.System.ServiceModel.MessageBodyMemberAttribute(Name:="ReturnWebDetailsTolocal", [Namespace]:="GeneralWebService.welrezo.example", Order:=0)>  _
        Public Body As TelvaNix.OnlineSecondary.ReturnWebDetailsTolocalRequestBody
    End Class
    
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.Runtime.Serialization.DataContractAttribute([Namespace]:="GeneralWebService.welrezo.example")>  _
    Public Class ReturnWebDetailsTolocalRequestBody
        
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public RequestId As String
        
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public value As String
    End Class
    
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class ReturnWebDetailsTolocalResponse
        
        <Global.System.ServiceModel.MessageBodyMemberAttribute(Name:="ReturnWebDetailsTolocalResponse", [Namespace]:="GeneralWebService.welrezo.example", Order:=0)>  _
        Public Body As TelvaNix.OnlineSecondary.ReturnWebDetailsTolocalResponseBody
    End Class
    
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.Runtime.Serialization.DataContractAttribute([Namespace]:="GeneralWebService.welrezo.example")>  _
    Public Class ReturnWebDetailsTolocalResponseBody
        
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public ReturnWebDetailsTolocalResult As TelvaNix.OnlineSecondary.ReqResult
    End Class
    
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class GetUserDetailsToLocalRequest
        
        <Global.System.ServiceModel.MessageBodyMemberAttribute(Name:="GetUserDetailsToLocal", [Namespace]:="GeneralWebService.welrezo.example", Order:=0)>  _
        Public Body As TelvaNix.OnlineSecondary.GetUserDetailsToLocalRequestBody
    End Class
    
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.Runtime.Serialization.DataContractAttribute([Namespace]:="GeneralWebService.welrezo.example")>  _
    Public Class GetUserDetailsToLocalRequestBody
        
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public RequestId As String
        
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public value As String
    End Class
    
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class GetUserDetailsToLocalResponse
        
        <Global.System.ServiceModel.MessageBodyMemberAttribute(Name:="GetUserDetailsToLocalResponse", [Namespace]:="GeneralWebService.welrezo.example", Order:=0)>  _
        Public Body As TelvaNix.OnlineSecondary.GetUserDetailsToLocalResponseBody
    End Class
    
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.Runtime.Serialization.DataContractAttribute([Namespace]:="GeneralWebService.welrezo.example")>  _
    Public Class GetUserDetailsToLocalResponseBody
        
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public GetUserDetailsToLocalResult As TelvaNix.OnlineSecondary.ReqResult
    End Class
    
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class WEBfeatureBlockmsgRequest
        
        <Global.System.ServiceModel.MessageBodyMemberAttribute(Name:="WEBfeatureBlockmsg", [Namespace]:="GeneralWebService.welrezo.example", Order:=0)>  _
        Public Body As TelvaNix.OnlineSecondary.WEBfeatureBlockmsgRequestBody
    End Class
    
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.Runtime.Serialization.DataContractAttribute()>  _
    Public Class WEBfeatureBlockmsgRequestBody
    End Class
    
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class WEBfeatureBlockmsgResponse
        
        <Global.System.ServiceModel.MessageBodyMemberAttribute(Name:="WEBfeatureBlockmsgResponse", [Namespace]:="GeneralWebService.welrezo.example", Order:=0)>  _
        Public Body As TelvaNix.OnlineSecondary.WEBfeatureBlockmsgResponseBody
    End Class
    
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.Runtime.Serialization.DataContractAttribute([Namespace]:="GeneralWebService.welrezo.example")>  _
    Public Class WEBfeatureBlockmsgResponseBody
        
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public WEBfeatureBlockmsgResult As String
    End Class
    
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class get_welrezo_webconfig_valueRequest
        
        <Global.System.ServiceModel.MessageBodyMemberAttribute(Name:="get_welrezo_webconfig_value", [Namespace]:="GeneralWebService.welrezo.example", Order:=0)>  _
        Public Body As TelvaNix.OnlineSecondary.get_welrezo_webconfig_valueRequestBody
    End Class
    
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.Runtime.Serialization.DataContractAttribute([Namespace]:="GeneralWebService.welrezo.example")>  _
    Public Class get_welrezo_webconfig_valueRequestBody
        
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public webconfig_name As String
        
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public dummy1 As String
    End Class
    
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class get_welrezo_webconfig_valueResponse
        
        <Global.System.ServiceModel.MessageBodyMemberAttribute(Name:="get_welrezo_webconfig_valueResponse", [Namespace]:="GeneralWebService.welrezo.example", Order:=0)>  _
        Public Body As TelvaNix.OnlineSecondary.get_welrezo_webconfig_valueResponseBody
    End Class
    
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.Runtime.Serialization.DataContractAttribute([Namespace]:="GeneralWebService.welrezo.example")>  _
    Public Class get_welrezo_webconfig_valueResponseBody
        
        <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public get_welrezo_webconfig_valueResult As String
    End Class
    
End Namespace
