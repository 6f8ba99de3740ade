' Declares the data and message types that carry requests and replies for a SOAP service under one
' XML namespace. ReqResult is the shared result record: one optional string plus extension data,
' so unknown elements survive a read-then-write. Each operation has a Request and a Response
' message class with IsWrapped false. Each holds a single Body member whose element is named after
' the operation, or the operation plus "Response". The Body classes list the parameters or the
' ReqResult result in a fixed Order, and a client serializes the Request Body and deserializes the
' Response Body in that order.
Imports System.Runtime.Serialization
Imports System.ServiceModel

Namespace winInSecondary
	
	''' <summary>
	''' Result record that most response bodies in this namespace hold. Its data-contract name and
	''' namespace must match what the service sends, or the result comes back as Nothing.
	''' </summary>
	<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
	 System.Diagnostics.DebuggerStepThroughAttribute(),  _
	 System.Runtime.Serialization.DataContractAttribute(Name:="ReqResult", [Namespace]:="returnuploadcnt.welrezo.in"),  _
	 System.SerializableAttribute()>  _
	Public Class ReqResult
		Inherits Object
		Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
		
		''' <summary>
		''' Kept out of [Serializable]-style serialization; the DataContractSerializer fills it
		''' instead, with any elements this class does not declare, and writes them back out on the
		''' next serialization.
		''' </summary>
		<System.NonSerializedAttribute()>  _
		Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
		
		''' <summary>
		''' Marked optional so that binary-formatter streams without this field still deserialize,
		''' leaving RETURNVAL as Nothing.
		''' </summary>
		<System.Runtime.Serialization.OptionalFieldAttribute()>  _
		Private RETURNVALField As String
		
		''' <summary>
		''' Hidden from property grids, since it holds raw serializer data rather than a value to
		''' edit.
		''' </summary>
		<Global.System.ComponentModel.BrowsableAttribute(false)>  _
		Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
			Get
				Return Me.extensionDataField
			End Get
			Set
				Me.extensionDataField = value
			End Set
		End Property
		
		''' <summary>
		''' With EmitDefaultValue false, a Nothing RETURNVAL produces no element at all. An absent
		''' element on read likewise leaves the property Nothing.
		''' </summary>
		<System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false)>  _
		Public Property RETURNVAL() As String
			Get
				Return Me.RETURNVALField
			End Get
			Set
				' Compares references, not text. Setting a separately built string with the same
				' characters still raises PropertyChanged, while setting Nothing over Nothing
				' raises nothing.
				If (Object.ReferenceEquals(Me.RETURNVALField, value) <> true) Then
					Me.RETURNVALField = value
					Me.RaisePropertyChanged("RETURNVAL")
				End If
			End Set
		End Property
		
		''' <summary>
		''' Raised only from the RETURNVAL setter when the reference actually changes.
		''' </summary>
		Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
		
		''' <summary>
		''' Protected so derived classes can raise the event for their own properties. With no
		''' handler attached, RaiseEvent does nothing.
		''' </summary>
		Protected Sub RaisePropertyChanged(ByVal propertyName As String)
			RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
		End Sub
	End Class
	
	
	''' <summary>
	''' Request message for EretrunUpCnt. Because IsWrapped is false, the Body element goes directly
	''' under the SOAP body with no extra wrapper element.
	''' </summary>
	<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
	 System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
	 System.ServiceModel.MessageContractAttribute(IsWrapped:=false),  _
	 System.Diagnostics.DebuggerStepThroughAttribute()>  _
	Public Class EretrunUpCntRequest
		Inherits Object
		
		''' <summary>
		''' The element name EretrunUpCnt is what the service matches the incoming message against,
		''' so it must not be renamed.
		''' </summary>
		<System.ServiceModel.MessageBodyMemberAttribute(Name:="EretrunUpCnt", [Namespace]:="returnuploadcnt.welrezo.in", Order:=0)>  _
		Public Body As EretrunUpCntRequestBody
		
		Public Sub New()
			MyBase.New
		End Sub
		
		''' <summary>
		''' Lets a caller build the message and its body in one step; the body is stored as given,
		''' without checks.
		''' </summary>
		Public Sub New(ByVal Body As EretrunUpCntRequestBody)
			MyBase.New
			Me.Body = Body
		End Sub
	End Class
	
	
	''' <summary>
	''' Parameters of EretrunUpCnt, written in Order: Details, then dummy1.
	''' </summary>
	<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
	 System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
	 System.Runtime.Serialization.DataContractAttribute([Namespace]:="returnuploadcnt.welrezo.in"),  _
	 System.Diagnostics.DebuggerStepThroughAttribute()>  _
	Public Class EretrunUpCntRequestBody
		
		''' <summary>
		''' With EmitDefaultValue false, a Details of Nothing is left out of the XML rather than
		''' sent as an empty element.
		''' </summary>
		<System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
		Public Details As String
		
		''' <summary>
		''' Follows Details in the element sequence; Nothing is left out the same way.
		''' </summary>
		<System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
		Public dummy1 As String
		
		Public Sub New()
			MyBase.New
		End Sub
		
		Public Sub New(ByVal Details As String, ByVal dummy1 As String)
			MyBase.New
			Me.Details = Details
			Me.dummy1 = dummy1
		End Sub
	End Class
	
	
	''' <summary>
	''' Reply message for EretrunUpCnt, read from an unwrapped body element named
	''' EretrunUpCntResponse.
	''' </summary>
	<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
	 System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
	 System.ServiceModel.MessageContractAttribute(IsWrapped:=false),  _
	 System.Diagnostics.DebuggerStepThroughAttribute()>  _
	Public Class EretrunUpCntResponse
		Inherits Object
		
		<System.ServiceModel.MessageBodyMemberAttribute(Name:="EretrunUpCntResponse", [Namespace]:="returnuploadcnt.welrezo.in", Order:=0)>  _
		Public Body As EretrunUpCntResponseBody
		
		Public Sub New()
			MyBase.New
		End Sub
		
		Public Sub New(ByVal Body As EretrunUpCntResponseBody)
			MyBase.New
			Me.Body = Body
		End Sub
	End Class
	
	
	''' <summary>
	''' Holds the one result of EretrunUpCnt.
	''' </summary>
	<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
	 System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
	 System.Runtime.Serialization.DataContractAttribute([Namespace]:="returnuploadcnt.welrezo.in"),  _
	 System.Diagnostics.DebuggerStepThroughAttribute()>  _
	Public Class EretrunUpCntResponseBody
		
		''' <summary>
		''' Left out of the XML when Nothing. If the reply has no such element, this field stays
		''' Nothing after reading.
		''' </summary>
		<System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
		Public EretrunUpCntResult As ReqResult
		
		Public Sub New()
			MyBase.New
		End Sub
		
		Public Sub New(ByVal EretrunUpCntResult As ReqResult)
			MyBase.New
			Me.EretrunUpCntResult = EretrunUpCntResult
		End Sub
	End Class
	
	
	''' <summary>
	''' Request message for SendWebDetailsTolocal, sent unwrapped under the element
	''' SendWebDetailsTolocal.
	''' </summary>
	<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
	 System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
	 System.ServiceModel.MessageContractAttribute(IsWrapped:=false),  _
	 System.Diagnostics.DebuggerStepThroughAttribute()>  _
	Public Class SendWebDetailsTolocalRequest
		Inherits Object
		
		<System.ServiceModel.MessageBodyMemberAttribute(Name:="SendWebDetailsTolocal", [Namespace]:="returnuploadcnt.welrezo.in", Order:=0)>  _
		Public Body As SendWebDetailsTolocalRequestBody
		
		Public Sub New()
			MyBase.New
		End Sub
		
		Public Sub New(ByVal Body As SendWebDetailsTolocalRequestBody)
			MyBase.New
			Me.Body = Body
		End Sub
	End Class
	
	
	''' <summary>
	''' Carries the single Requestid parameter.
	''' </summary>
	<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
	 System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
	 System.Runtime.Serialization.DataContractAttribute([Namespace]:="returnuploadcnt.welrezo.in"),  _
	 System.Diagnostics.DebuggerStepThroughAttribute()>  _
	Public Class SendWebDetailsTolocalRequestBody
		
		''' <summary>
		''' A Nothing Requestid is left out of the XML entirely.
		''' </summary>
		<System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
		Public Requestid As String
		
		Public Sub New()
			MyBase.New
		End Sub
		
		Public Sub New(ByVal Requestid As String)
			MyBase.New
			Me.Requestid = Requestid
		End Sub
	End Class
	
	
	''' <summary>
	''' Reply message for SendWebDetailsTolocal.
	''' </summary>
	<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
	 System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
	 System.ServiceModel.MessageContractAttribute(IsWrapped:=false),  _
	 System.Diagnostics.DebuggerStepThroughAttribute()>  _
	Public Class SendWebDetailsTolocalResponse
		Inherits Object
		
		<System.ServiceModel.MessageBodyMemberAttribute(Name:="SendWebDetailsTolocalResponse", [Namespace]:="returnuploadcnt.welrezo.in", Order:=0)>  _
		Public Body As SendWebDetailsTolocalResponseBody
		
		Public Sub New()
			MyBase.New
		End Sub
		
		Public Sub New(ByVal Body As SendWebDetailsTolocalResponseBody)
			MyBase.New
			Me.Body = Body
		End Sub
	End Class
	
	
	''' <summary>
	''' Holds the ReqResult result of SendWebDetailsTolocal.
	''' </summary>
	<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
	 System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
	 System.Runtime.Serialization.DataContractAttribute([Namespace]:="returnuploadcnt.welrezo.in"),  _
	 System.Diagnostics.DebuggerStepThroughAttribute()>  _
	Public Class SendWebDetailsTolocalResponseBody
		
		''' <summary>
		''' Stays Nothing if the reply lacks the result element.
		''' </summary>
		<System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
		Public SendWebDetailsTolocalResult As ReqResult
		
		Public Sub New()
			MyBase.New
		End Sub
		
		Public Sub New(ByVal SendWebDetailsTolocalResult As ReqResult)
			MyBase.New
			Me.SendWebDetailsTolocalResult = SendWebDetailsTolocalResult
		End Sub
	End Class
	
	
	''' <summary>
	''' Request message for ereturnSendWebDetailsTolocal, sent unwrapped under an element of the
	''' same name.
	''' </summary>
	<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
	 System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
	 System.ServiceModel.MessageContractAttribute(IsWrapped:=false),  _
	 System.Diagnostics.DebuggerStepThroughAttribute()>  _
	Public Class ereturnSendWebDetailsTolocalRequest
		Inherits Object
		
		<System.ServiceModel.MessageBodyMemberAttribute(Name:="ereturnSendWebDetailsTolocal", [Namespace]:="returnuploadcnt.welrezo.in", Order:=0)>  _
		Public Body As ereturnSendWebDetailsTolocalRequestBody
		
		Public Sub New()
			MyBase.New
		End Sub
		
		Public Sub New(ByVal Body As ereturnSendWebDetailsTolocalRequestBody)
			MyBase.New
			Me.Body = Body
		End Sub
	End Class
	
	
	''' <summary>
	''' Three string parameters, written in the order sFormName, sYear, batchNumber. batchNumber
	''' travels as text here, not as a number.
	''' </summary>
	<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
	 System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
	 System.Runtime.Serialization.DataContractAttribute([Namespace]:="returnuploadcnt.welrezo.in"),  _
	 System.Diagnostics.DebuggerStepThroughAttribute()>  _
	Public Class ereturnSendWebDetailsTolocalRequestBody
		
		''' <summary>
		''' Each of the three fields is left out when Nothing, so the service may get fewer than
		''' three elements.
		''' </summary>
		<System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
		Public sFormName As String
		
		<System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
		Public sYear As String
		
		<System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
		Public batchNumber As String
		
		''' <summary>
		''' Leaves all three parameters as Nothing, so a body sent without setting them carries no
		''' child elements.
		''' </summary>
		Public Sub New()
			MyBase.New
		End Sub
		
		Public Sub New(ByVal sFormName As String, ByVal sYear As String, ByVal batchNumber As String)
			MyBase.New
			Me.sFormName = sFormName
			Me.sYear = sYear
			Me.batchNumber = batchNumber
		End Sub
	End Class
	
	
	''' <summary>
	''' Reply message for ereturnSendWebDetailsTolocal.
	''' </summary>
	<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
	 System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
	 System.ServiceModel.MessageContractAttribute(IsWrapped:=false),  _
	 System.Diagnostics.DebuggerStepThroughAttribute()>  _
	Public Class ereturnSendWebDetailsTolocalResponse
		Inherits Object
		
		<System.ServiceModel.MessageBodyMemberAttribute(Name:="ereturnSendWebDetailsTolocalResponse", [Namespace]:="returnuploadcnt.welrezo.in", Order:=0)>  _
		Public Body As ereturnSendWebDetailsTolocalResponseBody
		
		Public Sub New()
			MyBase.New
		End Sub
		
		Public Sub New(ByVal Body As ereturnSendWebDetailsTolocalResponseBody)
			MyBase.New
			Me.Body = Body
		End Sub
	End Class
	
	
	''' <summary>
	''' Holds the ReqResult result of ereturnSendWebDetailsTolocal.
	''' </summary>
	<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
	 System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
	 System.Runtime.Serialization.DataContractAttribute([Namespace]:="returnuploadcnt.welrezo.in"),  _
	 System.Diagnostics.DebuggerStepThroughAttribute()>  _
	Public Class ereturnSendWebDetailsTolocalResponseBody
		
		''' <summary>
		''' Stays Nothing if the reply lacks the result element.
		''' </summary>
		<System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
		Public ereturnSendWebDetailsTolocalResult As ReqResult
		
		Public Sub New()
			MyBase.New
		End Sub
		
		Public Sub New(ByVal ereturnSendWebDetailsTolocalResult As ReqResult)
			MyBase.New
			Me.ereturnSendWebDetailsTolocalResult = ereturnSendWebDetailsTolocalResult
		End Sub
	End Class
	
	
	''' <summary>
	''' Request message for send_gstr3berror_gstinlist_str, an operation that takes no parameters.
	''' </summary>
	<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
	 System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
	 System.ServiceModel.MessageContractAttribute(IsWrapped:=false),  _
	 System.Diagnostics.DebuggerStepThroughAttribute()>  _
	Public Class send_gstr3berror_gstinlist_strRequest
		Inherits Object
		
		<System.ServiceModel.MessageBodyMemberAttribute(Name:="send_gstr3berror_gstinlist_str", [Namespace]:="returnuploadcnt.welrezo.in", Order:=0)>  _
		Public Body As send_gstr3berror_gstinlist_strRequestBody
		
		Public Sub New()
			MyBase.New
		End Sub
		
		Public Sub New(ByVal Body As send_gstr3berror_gstinlist_strRequestBody)
			MyBase.New
			Me.Body = Body
		End Sub
	End Class
	
	
	''' <summary>
	''' Has no members, so the request element is empty. Its DataContract sets no namespace, so it
	''' takes the serializer's default rather than the service namespace used by the other bodies.
	''' </summary>
	<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
	 System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
	 System.Runtime.Serialization.DataContractAttribute(),  _
	 System.Diagnostics.DebuggerStepThroughAttribute()>  _
	Public Class send_gstr3berror_gstinlist_strRequestBody
		
		Public Sub New()
			MyBase.New
		End Sub
	End Class
	
	
	''' <summary>
	''' Reply message for send_gstr3berror_gstinlist_str.
	''' </summary>
	<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
	 System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
	 System.ServiceModel.MessageContractAttribute(IsWrapped:=false),  _
	 System.Diagnostics.DebuggerStepThroughAttribute()>  _
	Public Class send_gstr3berror_gstinlist_strResponse
		Inherits Object
		
		<System.ServiceModel.MessageBodyMemberAttribute(Name:="send_gstr3berror_gstinlist_strResponse", [Namespace]:="returnuploadcnt.welrezo.in", Order:=0)>  _
		Public Body As send_gstr3berror_gstinlist_strResponseBody
		
		Public Sub New()
			MyBase.New
		End Sub
		
		Public Sub New(ByVal Body As send_gstr3berror_gstinlist_strResponseBody)
			MyBase.New
			Me.Body = Body
		End Sub
	End Class
	
	
	''' <summary>
	''' Holds the ReqResult result of send_gstr3berror_gstinlist_str.
	''' </summary>
	<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
	 System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
	 System.Runtime.Serialization.DataContractAttribute([Namespace]:="returnuploadcnt.welrezo.in"),  _
	 System.Diagnostics.DebuggerStepThroughAttribute()>  _
	Public Class send_gstr3berror_gstinlist_strResponseBody
		
		''' <summary>
		''' Stays Nothing if the reply lacks the result element.
		''' </summary>
		<System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
		Public send_gstr3berror_gstinlist_strResult As ReqResult
		
		Public Sub New()
			MyBase.New
		End Sub
		
		Public Sub New(ByVal send_gstr3berror_gstinlist_strResult As ReqResult)
			MyBase.New
			Me.send_gstr3berror_gstinlist_strResult = send_gstr3berror_gstinlist_strResult
		End Sub
	End Class
	
	
	''' <summary>
	''' Distinct from the ReturnUrlRequest used by GSTWebServiceSoapClient, which lives in
	''' TelvaNix.WinGSPSecondary. The shared name does not make the two types interchangeable.
	''' </summary>
	<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
	 System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
	 System.ServiceModel.MessageContractAttribute(IsWrapped:=false),  _
	 System.Diagnostics.DebuggerStepThroughAttribute()>  _
	Public Class ReturnUrlRequest
		Inherits Object
		
		''' <summary>
		''' The request element is named ReturnUrl, which the service uses to pick the operation.
		''' </summary>
		<System.ServiceModel.MessageBodyMemberAttribute(Name:="ReturnUrl", [Namespace]:="returnuploadcnt.welrezo.in", Order:=0)>  _
		Public Body As ReturnUrlRequestBody
		
		Public Sub New()
			MyBase.New
		End Sub
		
		Public Sub New(ByVal Body As ReturnUrlRequestBody)
			MyBase.New
			Me.Body = Body
		End Sub
	End Class
	
	
	''' <summary>
	''' Has no members, so the ReturnUrl request carries an empty element. Like the other empty
	''' body, its DataContract names no namespace.
	''' </summary>
	<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
	 System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
	 System.Runtime.Serialization.DataContractAttribute(),  _
	 System.Diagnostics.DebuggerStepThroughAttribute()>  _
	Public Class ReturnUrlRequestBody
		
		Public Sub New()
			MyBase.New
		End Sub
	End Class
	
	
	''' <summary>
	''' Reply message for ReturnUrl in this namespace.
	''' </summary>
	<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
	 System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
	 System.ServiceModel.MessageContractAttribute(IsWrapped:=false),  _
	 System.Diagnostics.DebuggerStepThroughAttribute()>  _
	Public Class ReturnUrlResponse
		Inherits Object
		
		<System.ServiceModel.MessageBodyMemberAttribute(Name:="ReturnUrlResponse", [Namespace]:="returnuploadcnt.welrezo.in", Order:=0)>  _
		Public Body As ReturnUrlResponseBody
		
		Public Sub New()
			MyBase.New
		End Sub
		
		Public Sub New(ByVal Body As ReturnUrlResponseBody)
			MyBase.New
			Me.Body = Body
		End Sub
	End Class
	
	
	''' <summary>
	''' Holds the ReqResult result of ReturnUrl.
	''' </summary>
	<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
	 System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
	 System.Runtime.Serialization.DataContractAttribute([Namespace]:="returnuploadcnt.welrezo.in"),  _
	 System.Diagnostics.DebuggerStepThroughAttribute()>  _
	Public Class ReturnUrlResponseBody
		
		''' <summary>
		''' Stays Nothing if the reply lacks the result element.
		''' </summary>
		<System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
		Public ReturnUrlResult As ReqResult
		
		Public Sub New()
			MyBase.New
		End Sub
		
		Public Sub New(ByVal ReturnUrlResult As ReqResult)
			MyBase.New
			Me.ReturnUrlResult = ReturnUrlResult
		End Sub
	End Class
	
	
	''' <summary>
	''' Request message for ChecKBatch_GiveFVUmsg, sent unwrapped under an element of the same name.
	''' </summary>
	<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
	 System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
	 System.ServiceModel.MessageContractAttribute(IsWrapped:=false),  _
	 System.Diagnostics.DebuggerStepThroughAttribute()>  _
	Public Class ChecKBatch_GiveFVUmsgRequest
		Inherits Object
		
		<System.ServiceModel.MessageBodyMemberAttribute(Name:="ChecKBatch_GiveFVUmsg", [Namespace]:="returnuploadcnt.welrezo.in", Order:=0)>  _
		Public Body As ChecKBatch_GiveFVUmsgRequestBody
		
		Public Sub New()
			MyBase.New
		End Sub
		
		Public Sub New(ByVal Body As ChecKBatch_GiveFVUmsgRequestBody)
			MyBase.New
			Me.Body = Body
		End Sub
	End Class
	
	
	''' <summary>
	''' Carries one Integer parameter, unlike the string-only bodies in this namespace.
	''' </summary>
	<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
	 System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
	 System.Runtime.Serialization.DataContractAttribute([Namespace]:="returnuploadcnt.welrezo.in"),  _
	 System.Diagnostics.DebuggerStepThroughAttribute()>  _
	Public Class ChecKBatch_GiveFVUmsgRequestBody
		
		''' <summary>
		''' EmitDefaultValue is not turned off here, so BatchNo is always written, even when it is
		''' 0. A body made with the default constructor therefore sends BatchNo as 0 rather than
		''' leaving it out.
		''' </summary>
		<System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
		Public BatchNo As Integer
		
		Public Sub New()
			MyBase.New
		End Sub
		
		Public Sub New(ByVal BatchNo As Integer)
			MyBase.New
			Me.BatchNo = BatchNo
		End Sub
	End Class
	
	
	''' <summary>
	''' Reply message for ChecKBatch_GiveFVUmsg.
	''' </summary>
	<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
	 System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
	 System.ServiceModel.MessageContractAttribute(IsWrapped:=false),  _
	 System.Diagnostics.DebuggerStepThroughAttribute()>  _
	Public Class ChecKBatch_GiveFVUmsgResponse
		Inherits Object
		
		''' <summary>
		''' Read from the unwrapped ChecKBatch_GiveFVUmsgResponse element; if that element is
		''' absent, Body stays Nothing.
		''' </summary>
		<System.ServiceModel.MessageBodyMemberAttribute(Name:="ChecKBatch_GiveFVUmsgResponse", [Namespace]:="returnuploadcnt.welrezo.in", Order:=0)>  _
		Public Body As ChecKBatch_GiveFVUmsgResponseBody
		
		Public Sub New()
			MyBase.New
		End Sub
		
		Public Sub New(ByVal Body As ChecKBatch_GiveFVUmsgResponseBody)
			MyBase.New
			Me.Body = Body
		End Sub
	End Class
End Namespace
